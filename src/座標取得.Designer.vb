Partial Class 座標取得
    Inherits CommonForm

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents Lb_x As System.Windows.Forms.Label
    Friend WithEvents Lb_y As System.Windows.Forms.Label
    Friend WithEvents Lb_z As System.Windows.Forms.Label
    Friend WithEvents Tb_To_z As System.Windows.Forms.TextBox
    Friend WithEvents Bt_中止 As System.Windows.Forms.Button
    Friend WithEvents Cb_求点 As System.Windows.Forms.ComboBox
    Friend WithEvents Lb_測点 As System.Windows.Forms.Label
    Friend WithEvents Lb_To_y As System.Windows.Forms.Label
    Friend WithEvents Lb_To_x As System.Windows.Forms.Label
    Friend WithEvents Bt_取込み As System.Windows.Forms.Button
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Lb_x = New System.Windows.Forms.Label
        Me.Lb_y = New System.Windows.Forms.Label
        Me.Lb_z = New System.Windows.Forms.Label
        Me.Tb_To_z = New System.Windows.Forms.TextBox
        Me.Bt_中止 = New System.Windows.Forms.Button
        Me.Bt_取込み = New System.Windows.Forms.Button
        Me.Lb_測点 = New System.Windows.Forms.Label
        Me.Cb_求点 = New System.Windows.Forms.ComboBox
        Me.Lb_To_y = New System.Windows.Forms.Label
        Me.Lb_To_x = New System.Windows.Forms.Label
        Me.Lb_Msg = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Lb_x
        '
        Me.Lb_x.Location = New System.Drawing.Point(16, 32)
        Me.Lb_x.Name = "Lb_x"
        Me.Lb_x.Size = New System.Drawing.Size(40, 19)
        Me.Lb_x.TabIndex = 15
        Me.Lb_x.Text = "x : "
        Me.Lb_x.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_y
        '
        Me.Lb_y.Location = New System.Drawing.Point(16, 56)
        Me.Lb_y.Name = "Lb_y"
        Me.Lb_y.Size = New System.Drawing.Size(40, 19)
        Me.Lb_y.TabIndex = 16
        Me.Lb_y.Text = "y : "
        Me.Lb_y.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_z
        '
        Me.Lb_z.Location = New System.Drawing.Point(16, 80)
        Me.Lb_z.Name = "Lb_z"
        Me.Lb_z.Size = New System.Drawing.Size(40, 19)
        Me.Lb_z.TabIndex = 17
        Me.Lb_z.Text = "z : "
        Me.Lb_z.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tb_To_z
        '
        Me.Tb_To_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Tb_To_z.Location = New System.Drawing.Point(56, 80)
        Me.Tb_To_z.Name = "Tb_To_z"
        Me.Tb_To_z.Size = New System.Drawing.Size(88, 19)
        Me.Tb_To_z.TabIndex = 13
        Me.Tb_To_z.Text = ""
        Me.Tb_To_z.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Bt_中止
        '
        Me.Bt_中止.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_中止.Location = New System.Drawing.Point(0, 104)
        Me.Bt_中止.Name = "Bt_中止"
        Me.Bt_中止.Size = New System.Drawing.Size(72, 24)
        Me.Bt_中止.TabIndex = 4
        Me.Bt_中止.Text = "中止"
        '
        'Bt_取込み
        '
        Me.Bt_取込み.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_取込み.Location = New System.Drawing.Point(72, 104)
        Me.Bt_取込み.Name = "Bt_取込み"
        Me.Bt_取込み.Size = New System.Drawing.Size(72, 24)
        Me.Bt_取込み.TabIndex = 2
        Me.Bt_取込み.Text = "取り込み"
        '
        'Lb_測点
        '
        Me.Lb_測点.Location = New System.Drawing.Point(0, 8)
        Me.Lb_測点.Name = "Lb_測点"
        Me.Lb_測点.Size = New System.Drawing.Size(40, 19)
        Me.Lb_測点.TabIndex = 14
        Me.Lb_測点.Text = "測点 : "
        Me.Lb_測点.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Cb_求点
        '
        Me.Cb_求点.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Cb_求点.Location = New System.Drawing.Point(40, 8)
        Me.Cb_求点.Name = "Cb_求点"
        Me.Cb_求点.Size = New System.Drawing.Size(104, 20)
        Me.Cb_求点.TabIndex = 10
        '
        'Lb_To_y
        '
        Me.Lb_To_y.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_To_y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_To_y.Enabled = False
        Me.Lb_To_y.Location = New System.Drawing.Point(56, 56)
        Me.Lb_To_y.Name = "Lb_To_y"
        Me.Lb_To_y.Size = New System.Drawing.Size(88, 19)
        Me.Lb_To_y.TabIndex = 27
        Me.Lb_To_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_To_x
        '
        Me.Lb_To_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_To_x.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_To_x.Enabled = False
        Me.Lb_To_x.Location = New System.Drawing.Point(56, 32)
        Me.Lb_To_x.Name = "Lb_To_x"
        Me.Lb_To_x.Size = New System.Drawing.Size(88, 19)
        Me.Lb_To_x.TabIndex = 26
        Me.Lb_To_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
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
        Me.Lb_Msg.Size = New System.Drawing.Size(146, 130)
        Me.Lb_Msg.TabIndex = 29
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '座標取得
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(146, 128)
        Me.ControlBox = False
        Me.Controls.Add(Me.Lb_To_y)
        Me.Controls.Add(Me.Lb_To_x)
        Me.Controls.Add(Me.Cb_求点)
        Me.Controls.Add(Me.Lb_測点)
        Me.Controls.Add(Me.Bt_取込み)
        Me.Controls.Add(Me.Bt_中止)
        Me.Controls.Add(Me.Tb_To_z)
        Me.Controls.Add(Me.Lb_z)
        Me.Controls.Add(Me.Lb_y)
        Me.Controls.Add(Me.Lb_x)
        Me.Controls.Add(Me.Lb_Msg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(152, 160)
        Me.Name = "座標取得"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "座標取得"
        Me.ResumeLayout(False)

    End Sub

End Class
