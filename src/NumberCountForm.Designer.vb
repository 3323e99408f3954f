Partial Class NumberCountForm
    Inherits CommonForm

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使って変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Lb_合計 = New System.Windows.Forms.Label
        Me.Bt_終了 = New System.Windows.Forms.Button
        Me.Lb_数値 = New System.Windows.Forms.Label
        Me.Lb_Fm_合計 = New System.Windows.Forms.Label
        Me.Lb_Msg = New System.Windows.Forms.Label
        Me.Lb_Fm_数値 = New System.Windows.Forms.Label
        Me.Bt_Cancel = New System.Windows.Forms.Button
        Me.Bt_Clear = New System.Windows.Forms.Button
        Me.GB_処理 = New System.Windows.Forms.GroupBox
        Me.RB_Red = New System.Windows.Forms.RadioButton
        Me.RB_Add = New System.Windows.Forms.RadioButton
        Me.CountLabel = New System.Windows.Forms.Label
        Me.NoLabel = New System.Windows.Forms.Label
        Me.GB_処理.SuspendLayout()
        Me.SuspendLayout()
        '
        'Lb_合計
        '
        Me.Lb_合計.Location = New System.Drawing.Point(48, 40)
        Me.Lb_合計.Name = "Lb_合計"
        Me.Lb_合計.Size = New System.Drawing.Size(40, 19)
        Me.Lb_合計.TabIndex = 15
        Me.Lb_合計.Text = "合計 : "
        Me.Lb_合計.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_終了
        '
        Me.Bt_終了.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_終了.Location = New System.Drawing.Point(0, 72)
        Me.Bt_終了.Name = "Bt_終了"
        Me.Bt_終了.Size = New System.Drawing.Size(72, 23)
        Me.Bt_終了.TabIndex = 4
        Me.Bt_終了.Text = "終了"
        '
        'Lb_数値
        '
        Me.Lb_数値.Location = New System.Drawing.Point(48, 8)
        Me.Lb_数値.Name = "Lb_数値"
        Me.Lb_数値.Size = New System.Drawing.Size(40, 19)
        Me.Lb_数値.TabIndex = 14
        Me.Lb_数値.Text = "数値 : "
        Me.Lb_数値.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_Fm_合計
        '
        Me.Lb_Fm_合計.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm_合計.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm_合計.Enabled = False
        Me.Lb_Fm_合計.Location = New System.Drawing.Point(88, 40)
        Me.Lb_Fm_合計.Name = "Lb_Fm_合計"
        Me.Lb_Fm_合計.Size = New System.Drawing.Size(72, 19)
        Me.Lb_Fm_合計.TabIndex = 23
        Me.Lb_Fm_合計.Text = "123456.1234"
        Me.Lb_Fm_合計.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_Msg
        '
        Me.Lb_Msg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Lb_Msg.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_Msg.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_Msg.Location = New System.Drawing.Point(0, 0)
        Me.Lb_Msg.Name = "Lb_Msg"
        Me.Lb_Msg.Size = New System.Drawing.Size(240, 96)
        Me.Lb_Msg.TabIndex = 28
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_Fm_数値
        '
        Me.Lb_Fm_数値.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Lb_Fm_数値.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm_数値.Location = New System.Drawing.Point(88, 8)
        Me.Lb_Fm_数値.Name = "Lb_Fm_数値"
        Me.Lb_Fm_数値.Size = New System.Drawing.Size(72, 19)
        Me.Lb_Fm_数値.TabIndex = 42
        Me.Lb_Fm_数値.Text = "123456.1234"
        Me.Lb_Fm_数値.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_Cancel
        '
        Me.Bt_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_Cancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Bt_Cancel.Location = New System.Drawing.Point(152, 72)
        Me.Bt_Cancel.Name = "Bt_Cancel"
        Me.Bt_Cancel.Size = New System.Drawing.Size(80, 23)
        Me.Bt_Cancel.TabIndex = 43
        Me.Bt_Cancel.Text = "キャンセル"
        '
        'Bt_Clear
        '
        Me.Bt_Clear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_Clear.BackColor = System.Drawing.Color.White
        Me.Bt_Clear.Location = New System.Drawing.Point(72, 72)
        Me.Bt_Clear.Name = "Bt_Clear"
        Me.Bt_Clear.Size = New System.Drawing.Size(80, 23)
        Me.Bt_Clear.TabIndex = 44
        Me.Bt_Clear.Text = "クリア"
        '
        'GB_処理
        '
        Me.GB_処理.Controls.Add(Me.RB_Red)
        Me.GB_処理.Controls.Add(Me.RB_Add)
        Me.GB_処理.Location = New System.Drawing.Point(168, 0)
        Me.GB_処理.Name = "GB_処理"
        Me.GB_処理.Size = New System.Drawing.Size(64, 64)
        Me.GB_処理.TabIndex = 45
        Me.GB_処理.TabStop = False
        Me.GB_処理.Text = "処理"
        '
        'RB_Red
        '
        Me.RB_Red.AutoCheck = False
        Me.RB_Red.Location = New System.Drawing.Point(8, 40)
        Me.RB_Red.Name = "RB_Red"
        Me.RB_Red.Size = New System.Drawing.Size(48, 16)
        Me.RB_Red.TabIndex = 1
        Me.RB_Red.Text = "減算"
        '
        'RB_Add
        '
        Me.RB_Add.AutoCheck = False
        Me.RB_Add.Checked = True
        Me.RB_Add.Location = New System.Drawing.Point(8, 17)
        Me.RB_Add.Name = "RB_Add"
        Me.RB_Add.Size = New System.Drawing.Size(48, 16)
        Me.RB_Add.TabIndex = 0
        Me.RB_Add.TabStop = True
        Me.RB_Add.Text = "加算"
        '
        'CountLabel
        '
        Me.CountLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.CountLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CountLabel.Location = New System.Drawing.Point(24, 8)
        Me.CountLabel.Name = "CountLabel"
        Me.CountLabel.Size = New System.Drawing.Size(24, 19)
        Me.CountLabel.TabIndex = 46
        Me.CountLabel.Text = "0"
        Me.CountLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NoLabel
        '
        Me.NoLabel.Location = New System.Drawing.Point(0, 8)
        Me.NoLabel.Name = "NoLabel"
        Me.NoLabel.Size = New System.Drawing.Size(24, 19)
        Me.NoLabel.TabIndex = 47
        Me.NoLabel.Text = "No."
        Me.NoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NumberCountForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(234, 96)
        Me.Controls.Add(Me.NoLabel)
        Me.Controls.Add(Me.CountLabel)
        Me.Controls.Add(Me.GB_処理)
        Me.Controls.Add(Me.Bt_Clear)
        Me.Controls.Add(Me.Bt_Cancel)
        Me.Controls.Add(Me.Lb_Fm_数値)
        Me.Controls.Add(Me.Lb_Fm_合計)
        Me.Controls.Add(Me.Lb_数値)
        Me.Controls.Add(Me.Bt_終了)
        Me.Controls.Add(Me.Lb_合計)
        Me.Controls.Add(Me.Lb_Msg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(240, 128)
        Me.Name = "NumberCountForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "数値ｶｳﾝﾄ"
        Me.GB_処理.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Lb_Msg As System.Windows.Forms.Label
    Friend WithEvents Bt_終了 As System.Windows.Forms.Button
    Friend WithEvents Bt_Clear As System.Windows.Forms.Button
    Friend WithEvents Lb_合計 As System.Windows.Forms.Label
    Friend WithEvents Lb_数値 As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm_合計 As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm_数値 As System.Windows.Forms.Label
    Friend WithEvents Bt_Cancel As System.Windows.Forms.Button
    Friend WithEvents RB_Add As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Red As System.Windows.Forms.RadioButton
    Friend WithEvents CountLabel As System.Windows.Forms.Label
    Friend WithEvents NoLabel As System.Windows.Forms.Label
    Friend WithEvents GB_処理 As System.Windows.Forms.GroupBox
End Class
