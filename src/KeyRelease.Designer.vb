Partial Class KeyRelease
    Inherits CommonForm

#Region " Windows フォーム デザイナで生成されたコード "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

	Friend WithEvents Bt_終了 As System.Windows.Forms.Button
	Friend WithEvents Lb_Msg As System.Windows.Forms.Label
	Friend WithEvents Bt_IN As System.Windows.Forms.Button
	Friend WithEvents Lb_No0 As System.Windows.Forms.Label
	Friend WithEvents GB_ｼﾘｱﾙ As System.Windows.Forms.GroupBox
	Friend WithEvents Lb_No2 As System.Windows.Forms.Label
	Friend WithEvents Lb_No1 As System.Windows.Forms.Label
	Friend WithEvents GB_Key As System.Windows.Forms.GroupBox
	Friend WithEvents Lb_Ver As System.Windows.Forms.Label
	Friend WithEvents Tb_Ky0 As System.Windows.Forms.TextBox
	Friend WithEvents Tb_Ky1 As System.Windows.Forms.TextBox
	Friend WithEvents Lb_NoV As System.Windows.Forms.Label
	Friend WithEvents Tb_Ky2 As System.Windows.Forms.TextBox
    Friend WithEvents Lb_hf2 As System.Windows.Forms.Label
    Friend WithEvents Lb_hf1 As System.Windows.Forms.Label
    Friend WithEvents Lb_hf0 As System.Windows.Forms.Label
    Friend WithEvents Lb_hf4 As System.Windows.Forms.Label
    Friend WithEvents Lb_hf3 As System.Windows.Forms.Label
    Friend WithEvents Tb_UID0 As System.Windows.Forms.TextBox
    Friend WithEvents Tb_UIDV As System.Windows.Forms.TextBox
    Friend WithEvents Tb_UID1 As System.Windows.Forms.TextBox
    Friend WithEvents Tb_UID2 As System.Windows.Forms.TextBox
    'メモ : 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Bt_終了 = New System.Windows.Forms.Button()
        Me.Bt_IN = New System.Windows.Forms.Button()
        Me.Lb_Msg = New System.Windows.Forms.Label()
        Me.Tb_Ky0 = New System.Windows.Forms.TextBox()
        Me.Lb_No0 = New System.Windows.Forms.Label()
        Me.GB_ｼﾘｱﾙ = New System.Windows.Forms.GroupBox()
        Me.Lb_hf2 = New System.Windows.Forms.Label()
        Me.Lb_NoV = New System.Windows.Forms.Label()
        Me.Lb_hf1 = New System.Windows.Forms.Label()
        Me.Lb_hf0 = New System.Windows.Forms.Label()
        Me.Lb_No2 = New System.Windows.Forms.Label()
        Me.Lb_No1 = New System.Windows.Forms.Label()
        Me.GB_Key = New System.Windows.Forms.GroupBox()
        Me.Tb_Ky2 = New System.Windows.Forms.TextBox()
        Me.Lb_hf4 = New System.Windows.Forms.Label()
        Me.Lb_hf3 = New System.Windows.Forms.Label()
        Me.Tb_Ky1 = New System.Windows.Forms.TextBox()
        Me.Lb_Ver = New System.Windows.Forms.Label()
        Me.Tb_UIDV = New System.Windows.Forms.TextBox()
        Me.Tb_UID1 = New System.Windows.Forms.TextBox()
        Me.Tb_UID0 = New System.Windows.Forms.TextBox()
        Me.Tb_UID2 = New System.Windows.Forms.TextBox()
        Me.GB_ｼﾘｱﾙ.SuspendLayout()
        Me.GB_Key.SuspendLayout()
        Me.SuspendLayout()
        '
        'Bt_終了
        '
        Me.Bt_終了.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_終了.Location = New System.Drawing.Point(8, 136)
        Me.Bt_終了.Name = "Bt_終了"
        Me.Bt_終了.Size = New System.Drawing.Size(184, 24)
        Me.Bt_終了.TabIndex = 0
        Me.Bt_終了.Text = "終  了"
        '
        'Bt_IN
        '
        Me.Bt_IN.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Bt_IN.Location = New System.Drawing.Point(152, 96)
        Me.Bt_IN.Name = "Bt_IN"
        Me.Bt_IN.Size = New System.Drawing.Size(40, 32)
        Me.Bt_IN.TabIndex = 2
        Me.Bt_IN.Text = "入力"
        '
        'Lb_Msg
        '
        Me.Lb_Msg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_Msg.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_Msg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Lb_Msg.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_Msg.Location = New System.Drawing.Point(0, 0)
        Me.Lb_Msg.Name = "Lb_Msg"
        Me.Lb_Msg.Size = New System.Drawing.Size(208, 168)
        Me.Lb_Msg.TabIndex = 5
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tb_Ky0
        '
        Me.Tb_Ky0.Location = New System.Drawing.Point(8, 16)
        Me.Tb_Ky0.Name = "Tb_Ky0"
        Me.Tb_Ky0.Size = New System.Drawing.Size(32, 19)
        Me.Tb_Ky0.TabIndex = 0
        Me.Tb_Ky0.Text = ""
        Me.Tb_Ky0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lb_No0
        '
        Me.Lb_No0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_No0.Location = New System.Drawing.Point(8, 16)
        Me.Lb_No0.Name = "Lb_No0"
        Me.Lb_No0.Size = New System.Drawing.Size(32, 16)
        Me.Lb_No0.TabIndex = 0
        Me.Lb_No0.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'GB_ｼﾘｱﾙ
        '
        Me.GB_ｼﾘｱﾙ.BackColor = System.Drawing.SystemColors.Control
        Me.GB_ｼﾘｱﾙ.Controls.Add(Me.Lb_hf2)
        Me.GB_ｼﾘｱﾙ.Controls.Add(Me.Lb_NoV)
        Me.GB_ｼﾘｱﾙ.Controls.Add(Me.Lb_hf1)
        Me.GB_ｼﾘｱﾙ.Controls.Add(Me.Lb_hf0)
        Me.GB_ｼﾘｱﾙ.Controls.Add(Me.Lb_No2)
        Me.GB_ｼﾘｱﾙ.Controls.Add(Me.Lb_No1)
        Me.GB_ｼﾘｱﾙ.Controls.Add(Me.Lb_No0)
        Me.GB_ｼﾘｱﾙ.Location = New System.Drawing.Point(8, 40)
        Me.GB_ｼﾘｱﾙ.Name = "GB_ｼﾘｱﾙ"
        Me.GB_ｼﾘｱﾙ.Size = New System.Drawing.Size(184, 40)
        Me.GB_ｼﾘｱﾙ.TabIndex = 3
        Me.GB_ｼﾘｱﾙ.TabStop = False
        Me.GB_ｼﾘｱﾙ.Text = "ユーザーID"
        '
        'Lb_hf2
        '
        Me.Lb_hf2.Location = New System.Drawing.Point(136, 16)
        Me.Lb_hf2.Name = "Lb_hf2"
        Me.Lb_hf2.Size = New System.Drawing.Size(16, 16)
        Me.Lb_hf2.TabIndex = 5
        Me.Lb_hf2.Text = "-"
        Me.Lb_hf2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_NoV
        '
        Me.Lb_NoV.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_NoV.Location = New System.Drawing.Point(152, 16)
        Me.Lb_NoV.Name = "Lb_NoV"
        Me.Lb_NoV.Size = New System.Drawing.Size(24, 16)
        Me.Lb_NoV.TabIndex = 6
        Me.Lb_NoV.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Lb_hf1
        '
        Me.Lb_hf1.Location = New System.Drawing.Point(88, 16)
        Me.Lb_hf1.Name = "Lb_hf1"
        Me.Lb_hf1.Size = New System.Drawing.Size(16, 16)
        Me.Lb_hf1.TabIndex = 3
        Me.Lb_hf1.Text = "-"
        Me.Lb_hf1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_hf0
        '
        Me.Lb_hf0.Location = New System.Drawing.Point(40, 16)
        Me.Lb_hf0.Name = "Lb_hf0"
        Me.Lb_hf0.Size = New System.Drawing.Size(16, 16)
        Me.Lb_hf0.TabIndex = 1
        Me.Lb_hf0.Text = "-"
        Me.Lb_hf0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_No2
        '
        Me.Lb_No2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_No2.Location = New System.Drawing.Point(104, 16)
        Me.Lb_No2.Name = "Lb_No2"
        Me.Lb_No2.Size = New System.Drawing.Size(32, 16)
        Me.Lb_No2.TabIndex = 4
        Me.Lb_No2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Lb_No1
        '
        Me.Lb_No1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_No1.Location = New System.Drawing.Point(56, 16)
        Me.Lb_No1.Name = "Lb_No1"
        Me.Lb_No1.Size = New System.Drawing.Size(32, 16)
        Me.Lb_No1.TabIndex = 2
        Me.Lb_No1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'GB_Key
        '
        Me.GB_Key.Controls.Add(Me.Tb_Ky2)
        Me.GB_Key.Controls.Add(Me.Lb_hf4)
        Me.GB_Key.Controls.Add(Me.Lb_hf3)
        Me.GB_Key.Controls.Add(Me.Tb_Ky1)
        Me.GB_Key.Controls.Add(Me.Tb_Ky0)
        Me.GB_Key.Location = New System.Drawing.Point(8, 88)
        Me.GB_Key.Name = "GB_Key"
        Me.GB_Key.Size = New System.Drawing.Size(136, 40)
        Me.GB_Key.TabIndex = 1
        Me.GB_Key.TabStop = False
        Me.GB_Key.Text = "解除ｷｰ"
        '
        'Tb_Ky2
        '
        Me.Tb_Ky2.Location = New System.Drawing.Point(104, 16)
        Me.Tb_Ky2.Name = "Tb_Ky2"
        Me.Tb_Ky2.Size = New System.Drawing.Size(24, 19)
        Me.Tb_Ky2.TabIndex = 4
        Me.Tb_Ky2.Text = ""
        Me.Tb_Ky2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lb_hf4
        '
        Me.Lb_hf4.Location = New System.Drawing.Point(88, 16)
        Me.Lb_hf4.Name = "Lb_hf4"
        Me.Lb_hf4.Size = New System.Drawing.Size(16, 19)
        Me.Lb_hf4.TabIndex = 3
        Me.Lb_hf4.Text = "-"
        Me.Lb_hf4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_hf3
        '
        Me.Lb_hf3.Location = New System.Drawing.Point(40, 16)
        Me.Lb_hf3.Name = "Lb_hf3"
        Me.Lb_hf3.Size = New System.Drawing.Size(16, 19)
        Me.Lb_hf3.TabIndex = 2
        Me.Lb_hf3.Text = "-"
        Me.Lb_hf3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tb_Ky1
        '
        Me.Tb_Ky1.Location = New System.Drawing.Point(56, 16)
        Me.Tb_Ky1.Name = "Tb_Ky1"
        Me.Tb_Ky1.Size = New System.Drawing.Size(32, 19)
        Me.Tb_Ky1.TabIndex = 1
        Me.Tb_Ky1.Text = ""
        Me.Tb_Ky1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lb_Ver
        '
        Me.Lb_Ver.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Ver.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_Ver.Location = New System.Drawing.Point(8, 8)
        Me.Lb_Ver.Name = "Lb_Ver"
        Me.Lb_Ver.Size = New System.Drawing.Size(184, 24)
        Me.Lb_Ver.TabIndex = 4
        Me.Lb_Ver.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tb_UIDV
        '
        Me.Tb_UIDV.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.Tb_UIDV.Location = New System.Drawing.Point(160, 56)
        Me.Tb_UIDV.Name = "Tb_UIDV"
        Me.Tb_UIDV.Size = New System.Drawing.Size(24, 19)
        Me.Tb_UIDV.TabIndex = 8
        Me.Tb_UIDV.Text = ""
        Me.Tb_UIDV.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Tb_UID1
        '
        Me.Tb_UID1.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.Tb_UID1.Location = New System.Drawing.Point(64, 56)
        Me.Tb_UID1.Name = "Tb_UID1"
        Me.Tb_UID1.Size = New System.Drawing.Size(32, 19)
        Me.Tb_UID1.TabIndex = 7
        Me.Tb_UID1.Text = ""
        Me.Tb_UID1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Tb_UID0
        '
        Me.Tb_UID0.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.Tb_UID0.Location = New System.Drawing.Point(16, 56)
        Me.Tb_UID0.Name = "Tb_UID0"
        Me.Tb_UID0.Size = New System.Drawing.Size(32, 19)
        Me.Tb_UID0.TabIndex = 6
        Me.Tb_UID0.Text = ""
        Me.Tb_UID0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Tb_UID2
        '
        Me.Tb_UID2.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.Tb_UID2.Location = New System.Drawing.Point(112, 56)
        Me.Tb_UID2.Name = "Tb_UID2"
        Me.Tb_UID2.Size = New System.Drawing.Size(32, 19)
        Me.Tb_UID2.TabIndex = 9
        Me.Tb_UID2.Text = ""
        Me.Tb_UID2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ｷｰ解除
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(202, 168)
        Me.ControlBox = False
        Me.Controls.Add(Me.Tb_UID2)
        Me.Controls.Add(Me.Tb_UIDV)
        Me.Controls.Add(Me.Tb_UID1)
        Me.Controls.Add(Me.Tb_UID0)
        Me.Controls.Add(Me.Lb_Ver)
        Me.Controls.Add(Me.GB_ｼﾘｱﾙ)
        Me.Controls.Add(Me.Bt_IN)
        Me.Controls.Add(Me.Bt_終了)
        Me.Controls.Add(Me.GB_Key)
        Me.Controls.Add(Me.Lb_Msg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ｷｰ解除"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "ｷｰ解除"
        Me.GB_ｼﾘｱﾙ.ResumeLayout(False)
        Me.GB_Key.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
