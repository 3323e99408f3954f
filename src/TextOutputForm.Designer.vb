Partial Class TextOutputForm
    Inherits CommonForm

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Lb_Msg As System.Windows.Forms.Label
    Friend WithEvents Bt_終了 As System.Windows.Forms.Button
    Friend WithEvents Lb_No As System.Windows.Forms.Label
    Friend WithEvents Bt_Cancel As System.Windows.Forms.Button
    Friend WithEvents Lb_GtText As System.Windows.Forms.Label
    Friend WithEvents GB_GetDir As System.Windows.Forms.GroupBox
    Friend WithEvents Lb_Fm_ﾃｷｽﾄ As System.Windows.Forms.Label
    Friend WithEvents Lb_書き出し数 As System.Windows.Forms.Label
    Friend WithEvents RB_R As System.Windows.Forms.RadioButton
    Friend WithEvents RB_D As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Fix As System.Windows.Forms.RadioButton
    Friend WithEvents Bt_6 As System.Windows.Forms.Button
    Friend WithEvents Bt_7 As System.Windows.Forms.Button
    Friend WithEvents Bt_8 As System.Windows.Forms.Button
    Friend WithEvents Bt_5 As System.Windows.Forms.Button
    Friend WithEvents Bt_4 As System.Windows.Forms.Button
    Friend WithEvents Bt_3 As System.Windows.Forms.Button
    Friend WithEvents Bt_2 As System.Windows.Forms.Button
    Friend WithEvents Bt_1 As System.Windows.Forms.Button
    Friend WithEvents Bt_0 As System.Windows.Forms.Button
    Friend WithEvents GB_TexAng As System.Windows.Forms.GroupBox
    Friend WithEvents RB_ang90 As System.Windows.Forms.RadioButton
    Friend WithEvents RB_ang45 As System.Windows.Forms.RadioButton
    Friend WithEvents RB_ang0 As System.Windows.Forms.RadioButton
    Friend WithEvents TB_ang As System.Windows.Forms.TextBox
    Friend WithEvents GB_TexPos As System.Windows.Forms.GroupBox
    Friend WithEvents Lb_度 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Bt_終了 = New System.Windows.Forms.Button()
        Me.Lb_書き出し数 = New System.Windows.Forms.Label()
        Me.Lb_Msg = New System.Windows.Forms.Label()
        Me.Bt_Cancel = New System.Windows.Forms.Button()
        Me.Lb_No = New System.Windows.Forms.Label()
        Me.Lb_GtText = New System.Windows.Forms.Label()
        Me.GB_GetDir = New System.Windows.Forms.GroupBox()
        Me.RB_Fix = New System.Windows.Forms.RadioButton()
        Me.RB_D = New System.Windows.Forms.RadioButton()
        Me.RB_R = New System.Windows.Forms.RadioButton()
        Me.Lb_Fm_ﾃｷｽﾄ = New System.Windows.Forms.Label()
        Me.GB_TexAng = New System.Windows.Forms.GroupBox()
        Me.RB_ang90 = New System.Windows.Forms.RadioButton()
        Me.RB_ang45 = New System.Windows.Forms.RadioButton()
        Me.RB_ang0 = New System.Windows.Forms.RadioButton()
        Me.Lb_度 = New System.Windows.Forms.Label()
        Me.TB_ang = New System.Windows.Forms.TextBox()
        Me.GB_TexPos = New System.Windows.Forms.GroupBox()
        Me.Bt_2 = New System.Windows.Forms.Button()
        Me.Bt_1 = New System.Windows.Forms.Button()
        Me.Bt_0 = New System.Windows.Forms.Button()
        Me.Bt_5 = New System.Windows.Forms.Button()
        Me.Bt_4 = New System.Windows.Forms.Button()
        Me.Bt_3 = New System.Windows.Forms.Button()
        Me.Bt_8 = New System.Windows.Forms.Button()
        Me.Bt_7 = New System.Windows.Forms.Button()
        Me.Bt_6 = New System.Windows.Forms.Button()
        Me.GB_GetDir.SuspendLayout()
        Me.GB_TexAng.SuspendLayout()
        Me.GB_TexPos.SuspendLayout()
        Me.SuspendLayout()
        '
        'Bt_終了
        '
        Me.Bt_終了.Location = New System.Drawing.Point(152, 144)
        Me.Bt_終了.Name = "Bt_終了"
        Me.Bt_終了.Size = New System.Drawing.Size(72, 24)
        Me.Bt_終了.TabIndex = 4
        Me.Bt_終了.Text = "終了"
        '
        'Lb_書き出し数
        '
        Me.Lb_書き出し数.Location = New System.Drawing.Point(0, 7)
        Me.Lb_書き出し数.Name = "Lb_書き出し数"
        Me.Lb_書き出し数.Size = New System.Drawing.Size(72, 19)
        Me.Lb_書き出し数.TabIndex = 14
        Me.Lb_書き出し数.Text = "書き出し数 : "
        Me.Lb_書き出し数.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Lb_Msg
        '
        Me.Lb_Msg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_Msg.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_Msg.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_Msg.Location = New System.Drawing.Point(0, 0)
        Me.Lb_Msg.Name = "Lb_Msg"
        Me.Lb_Msg.Size = New System.Drawing.Size(224, 216)
        Me.Lb_Msg.TabIndex = 28
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_Cancel
        '
        Me.Bt_Cancel.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.Bt_Cancel.Location = New System.Drawing.Point(152, 112)
        Me.Bt_Cancel.Name = "Bt_Cancel"
        Me.Bt_Cancel.Size = New System.Drawing.Size(72, 24)
        Me.Bt_Cancel.TabIndex = 43
        Me.Bt_Cancel.Text = "キャンセル"
        Me.Bt_Cancel.UseVisualStyleBackColor = False
        '
        'Lb_No
        '
        Me.Lb_No.BackColor = System.Drawing.Color.FromArgb(201, 243, 231)
        Me.Lb_No.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_No.Location = New System.Drawing.Point(72, 8)
        Me.Lb_No.Name = "Lb_No"
        Me.Lb_No.Size = New System.Drawing.Size(32, 16)
        Me.Lb_No.TabIndex = 46
        Me.Lb_No.Text = "0"
        Me.Lb_No.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Lb_GtText
        '
        Me.Lb_GtText.Location = New System.Drawing.Point(0, 32)
        Me.Lb_GtText.Name = "Lb_GtText"
        Me.Lb_GtText.Size = New System.Drawing.Size(40, 16)
        Me.Lb_GtText.TabIndex = 47
        Me.Lb_GtText.Text = "ﾃｷｽﾄ : "
        Me.Lb_GtText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GB_GetDir
        '
        Me.GB_GetDir.Controls.Add(Me.RB_Fix)
        Me.GB_GetDir.Controls.Add(Me.RB_D)
        Me.GB_GetDir.Controls.Add(Me.RB_R)
        Me.GB_GetDir.Location = New System.Drawing.Point(0, 56)
        Me.GB_GetDir.Name = "GB_GetDir"
        Me.GB_GetDir.Size = New System.Drawing.Size(144, 40)
        Me.GB_GetDir.TabIndex = 48
        Me.GB_GetDir.TabStop = False
        Me.GB_GetDir.Text = "ﾃﾞｰﾀ読み込み方向設定"
        '
        'RB_Fix
        '
        Me.RB_Fix.Checked = True
        Me.RB_Fix.Location = New System.Drawing.Point(8, 16)
        Me.RB_Fix.Name = "RB_Fix"
        Me.RB_Fix.Size = New System.Drawing.Size(48, 16)
        Me.RB_Fix.TabIndex = 4
        Me.RB_Fix.TabStop = True
        Me.RB_Fix.Text = "固定"
        '
        'RB_D
        '
        Me.RB_D.Location = New System.Drawing.Point(64, 16)
        Me.RB_D.Name = "RB_D"
        Me.RB_D.Size = New System.Drawing.Size(32, 16)
        Me.RB_D.TabIndex = 3
        Me.RB_D.Text = "下"
        '
        'RB_R
        '
        Me.RB_R.Location = New System.Drawing.Point(104, 16)
        Me.RB_R.Name = "RB_R"
        Me.RB_R.Size = New System.Drawing.Size(32, 16)
        Me.RB_R.TabIndex = 0
        Me.RB_R.Text = "右"
        '
        'Lb_Fm_ﾃｷｽﾄ
        '
        Me.Lb_Fm_ﾃｷｽﾄ.BackColor = System.Drawing.Color.FromArgb(192, 255, 255)
        Me.Lb_Fm_ﾃｷｽﾄ.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm_ﾃｷｽﾄ.Location = New System.Drawing.Point(40, 32)
        Me.Lb_Fm_ﾃｷｽﾄ.Name = "Lb_Fm_ﾃｷｽﾄ"
        Me.Lb_Fm_ﾃｷｽﾄ.Size = New System.Drawing.Size(184, 16)
        Me.Lb_Fm_ﾃｷｽﾄ.TabIndex = 51
        Me.Lb_Fm_ﾃｷｽﾄ.Text = "123456789012345678901234567"
        Me.Lb_Fm_ﾃｷｽﾄ.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'GB_TexAng
        '
        Me.GB_TexAng.Controls.Add(Me.RB_ang90)
        Me.GB_TexAng.Controls.Add(Me.RB_ang45)
        Me.GB_TexAng.Controls.Add(Me.RB_ang0)
        Me.GB_TexAng.Controls.Add(Me.Lb_度)
        Me.GB_TexAng.Controls.Add(Me.TB_ang)
        Me.GB_TexAng.Location = New System.Drawing.Point(0, 176)
        Me.GB_TexAng.Name = "GB_TexAng"
        Me.GB_TexAng.Size = New System.Drawing.Size(224, 40)
        Me.GB_TexAng.TabIndex = 53
        Me.GB_TexAng.TabStop = False
        Me.GB_TexAng.Text = "描画角度設定"
        '
        'RB_ang90
        '
        Me.RB_ang90.AutoCheck = False
        Me.RB_ang90.Location = New System.Drawing.Point(168, 17)
        Me.RB_ang90.Name = "RB_ang90"
        Me.RB_ang90.Size = New System.Drawing.Size(48, 16)
        Me.RB_ang90.TabIndex = 4
        Me.RB_ang90.Text = "90度"
        '
        'RB_ang45
        '
        Me.RB_ang45.AutoCheck = False
        Me.RB_ang45.Location = New System.Drawing.Point(116, 17)
        Me.RB_ang45.Name = "RB_ang45"
        Me.RB_ang45.Size = New System.Drawing.Size(48, 16)
        Me.RB_ang45.TabIndex = 3
        Me.RB_ang45.Text = "45度"
        '
        'RB_ang0
        '
        Me.RB_ang0.AutoCheck = False
        Me.RB_ang0.Location = New System.Drawing.Point(64, 17)
        Me.RB_ang0.Name = "RB_ang0"
        Me.RB_ang0.Size = New System.Drawing.Size(48, 16)
        Me.RB_ang0.TabIndex = 2
        Me.RB_ang0.TabStop = True
        Me.RB_ang0.Text = " 0度"
        '
        'Lb_度
        '
        Me.Lb_度.Location = New System.Drawing.Point(40, 17)
        Me.Lb_度.Name = "Lb_度"
        Me.Lb_度.Size = New System.Drawing.Size(16, 16)
        Me.Lb_度.TabIndex = 1
        Me.Lb_度.Text = "度"
        Me.Lb_度.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TB_ang
        '
        Me.TB_ang.Location = New System.Drawing.Point(8, 16)
        Me.TB_ang.Name = "TB_ang"
        Me.TB_ang.Size = New System.Drawing.Size(32, 19)
        Me.TB_ang.TabIndex = 0
        Me.TB_ang.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'GB_TexPos
        '
        Me.GB_TexPos.Controls.Add(Me.Bt_2)
        Me.GB_TexPos.Controls.Add(Me.Bt_1)
        Me.GB_TexPos.Controls.Add(Me.Bt_0)
        Me.GB_TexPos.Controls.Add(Me.Bt_5)
        Me.GB_TexPos.Controls.Add(Me.Bt_4)
        Me.GB_TexPos.Controls.Add(Me.Bt_3)
        Me.GB_TexPos.Controls.Add(Me.Bt_8)
        Me.GB_TexPos.Controls.Add(Me.Bt_7)
        Me.GB_TexPos.Controls.Add(Me.Bt_6)
        Me.GB_TexPos.Location = New System.Drawing.Point(0, 104)
        Me.GB_TexPos.Name = "GB_TexPos"
        Me.GB_TexPos.Size = New System.Drawing.Size(144, 64)
        Me.GB_TexPos.TabIndex = 54
        Me.GB_TexPos.TabStop = False
        Me.GB_TexPos.Text = "ﾃｷｽﾄ配置基準点設定"
        '
        'Bt_2
        '
        Me.Bt_2.BackColor = System.Drawing.Color.FromArgb(228, 202, 244)
        Me.Bt_2.Location = New System.Drawing.Point(96, 48)
        Me.Bt_2.Name = "Bt_2"
        Me.Bt_2.Size = New System.Drawing.Size(48, 16)
        Me.Bt_2.TabIndex = 8
        Me.Bt_2.UseVisualStyleBackColor = False
        '
        'Bt_1
        '
        Me.Bt_1.BackColor = System.Drawing.Color.FromArgb(228, 202, 244)
        Me.Bt_1.Location = New System.Drawing.Point(48, 48)
        Me.Bt_1.Name = "Bt_1"
        Me.Bt_1.Size = New System.Drawing.Size(48, 16)
        Me.Bt_1.TabIndex = 7
        Me.Bt_1.UseVisualStyleBackColor = False
        '
        'Bt_0
        '
        Me.Bt_0.BackColor = System.Drawing.Color.FromArgb(228, 202, 244)
        Me.Bt_0.Location = New System.Drawing.Point(0, 48)
        Me.Bt_0.Name = "Bt_0"
        Me.Bt_0.Size = New System.Drawing.Size(48, 16)
        Me.Bt_0.TabIndex = 6
        Me.Bt_0.UseVisualStyleBackColor = False
        '
        'Bt_5
        '
        Me.Bt_5.BackColor = System.Drawing.Color.FromArgb(228, 202, 244)
        Me.Bt_5.Location = New System.Drawing.Point(96, 32)
        Me.Bt_5.Name = "Bt_5"
        Me.Bt_5.Size = New System.Drawing.Size(48, 16)
        Me.Bt_5.TabIndex = 5
        Me.Bt_5.UseVisualStyleBackColor = False
        '
        'Bt_4
        '
        Me.Bt_4.BackColor = System.Drawing.Color.FromArgb(225, 160, 80)
        Me.Bt_4.Location = New System.Drawing.Point(48, 32)
        Me.Bt_4.Name = "Bt_4"
        Me.Bt_4.Size = New System.Drawing.Size(48, 16)
        Me.Bt_4.TabIndex = 4
        Me.Bt_4.UseVisualStyleBackColor = False
        '
        'Bt_3
        '
        Me.Bt_3.BackColor = System.Drawing.Color.FromArgb(228, 202, 244)
        Me.Bt_3.Location = New System.Drawing.Point(0, 32)
        Me.Bt_3.Name = "Bt_3"
        Me.Bt_3.Size = New System.Drawing.Size(48, 16)
        Me.Bt_3.TabIndex = 3
        Me.Bt_3.UseVisualStyleBackColor = False
        '
        'Bt_8
        '
        Me.Bt_8.BackColor = System.Drawing.Color.FromArgb(228, 202, 244)
        Me.Bt_8.Location = New System.Drawing.Point(96, 16)
        Me.Bt_8.Name = "Bt_8"
        Me.Bt_8.Size = New System.Drawing.Size(48, 16)
        Me.Bt_8.TabIndex = 2
        Me.Bt_8.UseVisualStyleBackColor = False
        '
        'Bt_7
        '
        Me.Bt_7.BackColor = System.Drawing.Color.FromArgb(228, 202, 244)
        Me.Bt_7.Location = New System.Drawing.Point(48, 16)
        Me.Bt_7.Name = "Bt_7"
        Me.Bt_7.Size = New System.Drawing.Size(48, 16)
        Me.Bt_7.TabIndex = 1
        Me.Bt_7.UseVisualStyleBackColor = False
        '
        'Bt_6
        '
        Me.Bt_6.BackColor = System.Drawing.Color.FromArgb(228, 202, 244)
        Me.Bt_6.Location = New System.Drawing.Point(0, 16)
        Me.Bt_6.Name = "Bt_6"
        Me.Bt_6.Size = New System.Drawing.Size(48, 16)
        Me.Bt_6.TabIndex = 0
        Me.Bt_6.UseVisualStyleBackColor = False
        '
        'TextOutputForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(226, 216)
        Me.Controls.Add(Me.GB_TexPos)
        Me.Controls.Add(Me.GB_TexAng)
        Me.Controls.Add(Me.Lb_Fm_ﾃｷｽﾄ)
        Me.Controls.Add(Me.GB_GetDir)
        Me.Controls.Add(Me.Lb_GtText)
        Me.Controls.Add(Me.Lb_No)
        Me.Controls.Add(Me.Bt_Cancel)
        Me.Controls.Add(Me.Lb_書き出し数)
        Me.Controls.Add(Me.Bt_終了)
        Me.Controls.Add(Me.Lb_Msg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(232, 248)
        Me.Name = "TextOutputForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "テキスト書き出し"
        Me.GB_GetDir.ResumeLayout(False)
        Me.GB_TexAng.ResumeLayout(False)
        Me.GB_TexAng.PerformLayout()
        Me.GB_TexPos.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
