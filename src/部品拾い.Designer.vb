Partial Class 部品拾い
    Inherits IxleVan.CommonForm

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label
    Friend WithEvents Lb_規格 As System.Windows.Forms.Label
    Friend WithEvents Lb_単位 As System.Windows.Forms.Label
    Friend WithEvents Bt_終了 As System.Windows.Forms.Button
    Friend WithEvents Lb_部品名 As System.Windows.Forms.Label
    Friend WithEvents Cb_部品名 As System.Windows.Forms.ComboBox
    Friend WithEvents Lb_Fm_規格 As System.Windows.Forms.Label
    Friend WithEvents Lb_数量 As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm_単位 As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm_数量 As System.Windows.Forms.Label
    Friend WithEvents Lb_Msg2 As System.Windows.Forms.Label
    Friend WithEvents Lb_Msg3 As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm_部品名 As System.Windows.Forms.Label
    Friend WithEvents Tb_Gt_規格 As System.Windows.Forms.TextBox
    Friend WithEvents Cb_Gt_部品名 As System.Windows.Forms.ComboBox
    Friend WithEvents Tb_Gt_単位 As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Gt_部品名 As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Gt_数量 As System.Windows.Forms.TextBox
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Lb_規格 = New System.Windows.Forms.Label
        Me.Lb_単位 = New System.Windows.Forms.Label
        Me.Bt_終了 = New System.Windows.Forms.Button
        Me.Lb_部品名 = New System.Windows.Forms.Label
        Me.Cb_部品名 = New System.Windows.Forms.ComboBox
        Me.Lb_Fm_規格 = New System.Windows.Forms.Label
        Me.Lb_Fm_単位 = New System.Windows.Forms.Label
        Me.Lb_Msg = New System.Windows.Forms.Label
        Me.Lb_Fm_数量 = New System.Windows.Forms.Label
        Me.Lb_数量 = New System.Windows.Forms.Label
        Me.Lb_Msg2 = New System.Windows.Forms.Label
        Me.Lb_Msg3 = New System.Windows.Forms.Label
        Me.Lb_Fm_部品名 = New System.Windows.Forms.Label
        Me.Tb_Gt_規格 = New System.Windows.Forms.TextBox
        Me.Cb_Gt_部品名 = New System.Windows.Forms.ComboBox
        Me.Tb_Gt_単位 = New System.Windows.Forms.TextBox
        Me.Tb_Gt_部品名 = New System.Windows.Forms.TextBox
        Me.Tb_Gt_数量 = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Lb_規格
        '
        Me.Lb_規格.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_規格.Location = New System.Drawing.Point(152, 0)
        Me.Lb_規格.Name = "Lb_規格"
        Me.Lb_規格.Size = New System.Drawing.Size(176, 19)
        Me.Lb_規格.TabIndex = 15
        Me.Lb_規格.Text = "規　　　　格"
        Me.Lb_規格.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_単位
        '
        Me.Lb_単位.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_単位.Location = New System.Drawing.Point(328, 0)
        Me.Lb_単位.Name = "Lb_単位"
        Me.Lb_単位.Size = New System.Drawing.Size(40, 19)
        Me.Lb_単位.TabIndex = 16
        Me.Lb_単位.Text = "単位"
        Me.Lb_単位.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_終了
        '
        Me.Bt_終了.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_終了.Location = New System.Drawing.Point(346, 55)
        Me.Bt_終了.Name = "Bt_終了"
        Me.Bt_終了.Size = New System.Drawing.Size(88, 30)
        Me.Bt_終了.TabIndex = 4
        Me.Bt_終了.Text = "終了"
        '
        'Lb_部品名
        '
        Me.Lb_部品名.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_部品名.Location = New System.Drawing.Point(0, 0)
        Me.Lb_部品名.Name = "Lb_部品名"
        Me.Lb_部品名.Size = New System.Drawing.Size(152, 19)
        Me.Lb_部品名.TabIndex = 14
        Me.Lb_部品名.Text = "部　品　名"
        Me.Lb_部品名.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Cb_部品名
        '
        Me.Cb_部品名.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Cb_部品名.Location = New System.Drawing.Point(0, 16)
        Me.Cb_部品名.MaxDropDownItems = 20
        Me.Cb_部品名.Name = "Cb_部品名"
        Me.Cb_部品名.Size = New System.Drawing.Size(152, 20)
        Me.Cb_部品名.TabIndex = 6
        '
        'Lb_Fm_規格
        '
        Me.Lb_Fm_規格.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm_規格.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm_規格.Enabled = False
        Me.Lb_Fm_規格.Location = New System.Drawing.Point(152, 16)
        Me.Lb_Fm_規格.Name = "Lb_Fm_規格"
        Me.Lb_Fm_規格.Size = New System.Drawing.Size(176, 19)
        Me.Lb_Fm_規格.TabIndex = 23
        Me.Lb_Fm_規格.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Lb_Fm_単位
        '
        Me.Lb_Fm_単位.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm_単位.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm_単位.Enabled = False
        Me.Lb_Fm_単位.Location = New System.Drawing.Point(328, 16)
        Me.Lb_Fm_単位.Name = "Lb_Fm_単位"
        Me.Lb_Fm_単位.Size = New System.Drawing.Size(40, 19)
        Me.Lb_Fm_単位.TabIndex = 24
        Me.Lb_Fm_単位.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_Msg
        '
        Me.Lb_Msg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_Msg.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_Msg.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_Msg.Location = New System.Drawing.Point(0, 0)
        Me.Lb_Msg.Name = "Lb_Msg"
        Me.Lb_Msg.Size = New System.Drawing.Size(434, 84)
        Me.Lb_Msg.TabIndex = 28
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_Fm_数量
        '
        Me.Lb_Fm_数量.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm_数量.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm_数量.Enabled = False
        Me.Lb_Fm_数量.Location = New System.Drawing.Point(368, 16)
        Me.Lb_Fm_数量.Name = "Lb_Fm_数量"
        Me.Lb_Fm_数量.Size = New System.Drawing.Size(64, 19)
        Me.Lb_Fm_数量.TabIndex = 25
        Me.Lb_Fm_数量.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_数量
        '
        Me.Lb_数量.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_数量.Location = New System.Drawing.Point(368, 0)
        Me.Lb_数量.Name = "Lb_数量"
        Me.Lb_数量.Size = New System.Drawing.Size(64, 19)
        Me.Lb_数量.TabIndex = 17
        Me.Lb_数量.Text = "数　量"
        Me.Lb_数量.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_Msg2
        '
        Me.Lb_Msg2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_Msg2.Location = New System.Drawing.Point(-4, 55)
        Me.Lb_Msg2.Name = "Lb_Msg2"
        Me.Lb_Msg2.Size = New System.Drawing.Size(438, 30)
        Me.Lb_Msg2.TabIndex = 39
        Me.Lb_Msg2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_Msg3
        '
        Me.Lb_Msg3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_Msg3.Location = New System.Drawing.Point(0, 55)
        Me.Lb_Msg3.Name = "Lb_Msg3"
        Me.Lb_Msg3.Size = New System.Drawing.Size(344, 30)
        Me.Lb_Msg3.TabIndex = 40
        Me.Lb_Msg3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_Fm_部品名
        '
        Me.Lb_Fm_部品名.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Lb_Fm_部品名.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm_部品名.Location = New System.Drawing.Point(0, 16)
        Me.Lb_Fm_部品名.Name = "Lb_Fm_部品名"
        Me.Lb_Fm_部品名.Size = New System.Drawing.Size(152, 19)
        Me.Lb_Fm_部品名.TabIndex = 42
        Me.Lb_Fm_部品名.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Tb_Gt_規格
        '
        Me.Tb_Gt_規格.Location = New System.Drawing.Point(152, 35)
        Me.Tb_Gt_規格.Name = "Tb_Gt_規格"
        Me.Tb_Gt_規格.Size = New System.Drawing.Size(176, 19)
        Me.Tb_Gt_規格.TabIndex = 43
        '
        'Cb_Gt_部品名
        '
        Me.Cb_Gt_部品名.Location = New System.Drawing.Point(0, 35)
        Me.Cb_Gt_部品名.Name = "Cb_Gt_部品名"
        Me.Cb_Gt_部品名.Size = New System.Drawing.Size(152, 20)
        Me.Cb_Gt_部品名.TabIndex = 44
        '
        'Tb_Gt_単位
        '
        Me.Tb_Gt_単位.Location = New System.Drawing.Point(328, 35)
        Me.Tb_Gt_単位.Name = "Tb_Gt_単位"
        Me.Tb_Gt_単位.Size = New System.Drawing.Size(40, 19)
        Me.Tb_Gt_単位.TabIndex = 46
        Me.Tb_Gt_単位.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Tb_Gt_部品名
        '
        Me.Tb_Gt_部品名.Location = New System.Drawing.Point(0, 35)
        Me.Tb_Gt_部品名.Name = "Tb_Gt_部品名"
        Me.Tb_Gt_部品名.Size = New System.Drawing.Size(152, 19)
        Me.Tb_Gt_部品名.TabIndex = 47
        '
        'Tb_Gt_数量
        '
        Me.Tb_Gt_数量.Location = New System.Drawing.Point(368, 35)
        Me.Tb_Gt_数量.Name = "Tb_Gt_数量"
        Me.Tb_Gt_数量.Size = New System.Drawing.Size(64, 19)
        Me.Tb_Gt_数量.TabIndex = 48
        Me.Tb_Gt_数量.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        '部品拾い
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(434, 84)
        Me.Controls.Add(Me.Tb_Gt_数量)
        Me.Controls.Add(Me.Tb_Gt_部品名)
        Me.Controls.Add(Me.Tb_Gt_単位)
        Me.Controls.Add(Me.Tb_Gt_規格)
        Me.Controls.Add(Me.Cb_Gt_部品名)
        Me.Controls.Add(Me.Lb_Fm_部品名)
        Me.Controls.Add(Me.Lb_Fm_数量)
        Me.Controls.Add(Me.Lb_Fm_単位)
        Me.Controls.Add(Me.Lb_Fm_規格)
        Me.Controls.Add(Me.Cb_部品名)
        Me.Controls.Add(Me.Lb_部品名)
        Me.Controls.Add(Me.Bt_終了)
        Me.Controls.Add(Me.Lb_数量)
        Me.Controls.Add(Me.Lb_単位)
        Me.Controls.Add(Me.Lb_規格)
        Me.Controls.Add(Me.Lb_Msg2)
        Me.Controls.Add(Me.Lb_Msg3)
        Me.Controls.Add(Me.Lb_Msg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(440, 112)
        Me.Name = "部品拾い"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "部品拾い込み"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
