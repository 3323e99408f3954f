Partial Class 部品配置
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
    Friend WithEvents Bt_取り消し As System.Windows.Forms.Button
    Friend WithEvents GB_配置設定 As System.Windows.Forms.GroupBox
    Friend WithEvents GB_TexAng As System.Windows.Forms.GroupBox
    Friend WithEvents RB_ang90 As System.Windows.Forms.RadioButton
    Friend WithEvents RB_ang45 As System.Windows.Forms.RadioButton
    Friend WithEvents RB_ang0 As System.Windows.Forms.RadioButton
    Friend WithEvents Lb_度 As System.Windows.Forms.Label
    Friend WithEvents TB_ang As System.Windows.Forms.TextBox
    Friend WithEvents Lb_plus As System.Windows.Forms.Label
    Friend WithEvents RB_単位 As System.Windows.Forms.RadioButton
    Friend WithEvents RB_規格 As System.Windows.Forms.RadioButton
    Friend WithEvents TB_配置数量 As System.Windows.Forms.TextBox
    Friend WithEvents Lb_配置数量 As System.Windows.Forms.Label
    Friend WithEvents GB_TexPos As System.Windows.Forms.GroupBox
    Friend WithEvents Bt_2 As System.Windows.Forms.Button
    Friend WithEvents Bt_1 As System.Windows.Forms.Button
    Friend WithEvents Bt_0 As System.Windows.Forms.Button
    Friend WithEvents Bt_5 As System.Windows.Forms.Button
    Friend WithEvents Bt_4 As System.Windows.Forms.Button
    Friend WithEvents Bt_3 As System.Windows.Forms.Button
    Friend WithEvents Bt_8 As System.Windows.Forms.Button
    Friend WithEvents Bt_7 As System.Windows.Forms.Button
    Friend WithEvents Bt_6 As System.Windows.Forms.Button
    Friend WithEvents Lb_設定部品名 As System.Windows.Forms.Label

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
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Lb_規格 = New System.Windows.Forms.Label()
        Me.Lb_単位 = New System.Windows.Forms.Label()
        Me.Bt_終了 = New System.Windows.Forms.Button()
        Me.Lb_部品名 = New System.Windows.Forms.Label()
        Me.Cb_部品名 = New System.Windows.Forms.ComboBox()
        Me.Lb_Fm_規格 = New System.Windows.Forms.Label()
        Me.Lb_Fm_単位 = New System.Windows.Forms.Label()
        Me.Lb_Msg = New System.Windows.Forms.Label()
        Me.Lb_Fm_数量 = New System.Windows.Forms.Label()
        Me.Lb_数量 = New System.Windows.Forms.Label()
        Me.Bt_取り消し = New System.Windows.Forms.Button()
        Me.GB_配置設定 = New System.Windows.Forms.GroupBox()
        Me.Lb_設定部品名 = New System.Windows.Forms.Label()
        Me.Lb_plus = New System.Windows.Forms.Label()
        Me.RB_単位 = New System.Windows.Forms.RadioButton()
        Me.RB_規格 = New System.Windows.Forms.RadioButton()
        Me.TB_配置数量 = New System.Windows.Forms.TextBox()
        Me.Lb_配置数量 = New System.Windows.Forms.Label()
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
        Me.GB_配置設定.SuspendLayout()
        Me.GB_TexAng.SuspendLayout()
        Me.GB_TexPos.SuspendLayout()
        Me.SuspendLayout()
        '
        'Lb_規格
        '
        Me.Lb_規格.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_規格.Location = New System.Drawing.Point(120, 0)
        Me.Lb_規格.Name = "Lb_規格"
        Me.Lb_規格.Size = New System.Drawing.Size(136, 19)
        Me.Lb_規格.TabIndex = 15
        Me.Lb_規格.Text = "規　　　　格"
        Me.Lb_規格.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_単位
        '
        Me.Lb_単位.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_単位.Location = New System.Drawing.Point(256, 0)
        Me.Lb_単位.Name = "Lb_単位"
        Me.Lb_単位.Size = New System.Drawing.Size(40, 19)
        Me.Lb_単位.TabIndex = 16
        Me.Lb_単位.Text = "単位"
        Me.Lb_単位.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_終了
        '
        Me.Bt_終了.Location = New System.Drawing.Point(128, 120)
        Me.Bt_終了.Name = "Bt_終了"
        Me.Bt_終了.Size = New System.Drawing.Size(80, 24)
        Me.Bt_終了.TabIndex = 4
        Me.Bt_終了.Text = "終了"
        '
        'Lb_部品名
        '
        Me.Lb_部品名.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_部品名.Location = New System.Drawing.Point(0, 0)
        Me.Lb_部品名.Name = "Lb_部品名"
        Me.Lb_部品名.Size = New System.Drawing.Size(120, 19)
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
        Me.Cb_部品名.Size = New System.Drawing.Size(120, 20)
        Me.Cb_部品名.TabIndex = 6
        '
        'Lb_Fm_規格
        '
        Me.Lb_Fm_規格.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm_規格.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm_規格.Enabled = False
        Me.Lb_Fm_規格.Location = New System.Drawing.Point(120, 16)
        Me.Lb_Fm_規格.Name = "Lb_Fm_規格"
        Me.Lb_Fm_規格.Size = New System.Drawing.Size(136, 19)
        Me.Lb_Fm_規格.TabIndex = 23
        Me.Lb_Fm_規格.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Lb_Fm_単位
        '
        Me.Lb_Fm_単位.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm_単位.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm_単位.Enabled = False
        Me.Lb_Fm_単位.Location = New System.Drawing.Point(256, 16)
        Me.Lb_Fm_単位.Name = "Lb_Fm_単位"
        Me.Lb_Fm_単位.Size = New System.Drawing.Size(40, 19)
        Me.Lb_Fm_単位.TabIndex = 24
        Me.Lb_Fm_単位.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_Msg
        '
        Me.Lb_Msg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Lb_Msg.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_Msg.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_Msg.Location = New System.Drawing.Point(0, 0)
        Me.Lb_Msg.Name = "Lb_Msg"
        Me.Lb_Msg.Size = New System.Drawing.Size(360, 144)
        Me.Lb_Msg.TabIndex = 28
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_Fm_数量
        '
        Me.Lb_Fm_数量.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm_数量.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm_数量.Enabled = False
        Me.Lb_Fm_数量.Location = New System.Drawing.Point(296, 16)
        Me.Lb_Fm_数量.Name = "Lb_Fm_数量"
        Me.Lb_Fm_数量.Size = New System.Drawing.Size(56, 19)
        Me.Lb_Fm_数量.TabIndex = 25
        Me.Lb_Fm_数量.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_数量
        '
        Me.Lb_数量.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_数量.Location = New System.Drawing.Point(296, 0)
        Me.Lb_数量.Name = "Lb_数量"
        Me.Lb_数量.Size = New System.Drawing.Size(56, 19)
        Me.Lb_数量.TabIndex = 17
        Me.Lb_数量.Text = "数　量"
        Me.Lb_数量.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_取り消し
        '
        Me.Bt_取り消し.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Bt_取り消し.Location = New System.Drawing.Point(272, 120)
        Me.Bt_取り消し.Name = "Bt_取り消し"
        Me.Bt_取り消し.Size = New System.Drawing.Size(80, 24)
        Me.Bt_取り消し.TabIndex = 40
        Me.Bt_取り消し.Text = "取り消し"
        '
        'GB_配置設定
        '
        Me.GB_配置設定.Controls.Add(Me.Lb_設定部品名)
        Me.GB_配置設定.Controls.Add(Me.Lb_plus)
        Me.GB_配置設定.Controls.Add(Me.RB_単位)
        Me.GB_配置設定.Controls.Add(Me.RB_規格)
        Me.GB_配置設定.Controls.Add(Me.TB_配置数量)
        Me.GB_配置設定.Controls.Add(Me.Lb_配置数量)
        Me.GB_配置設定.Location = New System.Drawing.Point(0, 40)
        Me.GB_配置設定.Name = "GB_配置設定"
        Me.GB_配置設定.Size = New System.Drawing.Size(352, 40)
        Me.GB_配置設定.TabIndex = 41
        Me.GB_配置設定.TabStop = False
        Me.GB_配置設定.Text = "部品配置設定"
        '
        'Lb_設定部品名
        '
        Me.Lb_設定部品名.Location = New System.Drawing.Point(16, 15)
        Me.Lb_設定部品名.Name = "Lb_設定部品名"
        Me.Lb_設定部品名.Size = New System.Drawing.Size(64, 16)
        Me.Lb_設定部品名.TabIndex = 45
        Me.Lb_設定部品名.Text = "部品名   +"
        Me.Lb_設定部品名.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_plus
        '
        Me.Lb_plus.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_plus.Location = New System.Drawing.Point(264, 15)
        Me.Lb_plus.Name = "Lb_plus"
        Me.Lb_plus.Size = New System.Drawing.Size(16, 16)
        Me.Lb_plus.TabIndex = 44
        Me.Lb_plus.Text = "+"
        Me.Lb_plus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RB_単位
        '
        Me.RB_単位.AutoCheck = False
        Me.RB_単位.Location = New System.Drawing.Point(280, 15)
        Me.RB_単位.Name = "RB_単位"
        Me.RB_単位.Size = New System.Drawing.Size(48, 16)
        Me.RB_単位.TabIndex = 43
        Me.RB_単位.Text = "単位"
        '
        'RB_規格
        '
        Me.RB_規格.AutoCheck = False
        Me.RB_規格.Location = New System.Drawing.Point(88, 15)
        Me.RB_規格.Name = "RB_規格"
        Me.RB_規格.Size = New System.Drawing.Size(64, 16)
        Me.RB_規格.TabIndex = 42
        Me.RB_規格.Text = "規格  +"
        '
        'TB_配置数量
        '
        Me.TB_配置数量.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TB_配置数量.Location = New System.Drawing.Point(208, 14)
        Me.TB_配置数量.Name = "TB_配置数量"
        Me.TB_配置数量.Size = New System.Drawing.Size(56, 19)
        Me.TB_配置数量.TabIndex = 40
        Me.TB_配置数量.Text = "1"
        Me.TB_配置数量.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lb_配置数量
        '
        Me.Lb_配置数量.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_配置数量.Location = New System.Drawing.Point(152, 15)
        Me.Lb_配置数量.Name = "Lb_配置数量"
        Me.Lb_配置数量.Size = New System.Drawing.Size(56, 16)
        Me.Lb_配置数量.TabIndex = 39
        Me.Lb_配置数量.Text = "配置数 ："
        Me.Lb_配置数量.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GB_TexAng
        '
        Me.GB_TexAng.Controls.Add(Me.RB_ang90)
        Me.GB_TexAng.Controls.Add(Me.RB_ang45)
        Me.GB_TexAng.Controls.Add(Me.RB_ang0)
        Me.GB_TexAng.Controls.Add(Me.Lb_度)
        Me.GB_TexAng.Controls.Add(Me.TB_ang)
        Me.GB_TexAng.Location = New System.Drawing.Point(128, 80)
        Me.GB_TexAng.Name = "GB_TexAng"
        Me.GB_TexAng.Size = New System.Drawing.Size(224, 40)
        Me.GB_TexAng.TabIndex = 54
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
        Me.TB_ang.Text = ""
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
        Me.GB_TexPos.Location = New System.Drawing.Point(0, 80)
        Me.GB_TexPos.Name = "GB_TexPos"
        Me.GB_TexPos.Size = New System.Drawing.Size(120, 64)
        Me.GB_TexPos.TabIndex = 55
        Me.GB_TexPos.TabStop = False
        Me.GB_TexPos.Text = "ﾃｷｽﾄ基準点設定"
        '
        'Bt_2
        '
        Me.Bt_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.Bt_2.Location = New System.Drawing.Point(80, 48)
        Me.Bt_2.Name = "Bt_2"
        Me.Bt_2.Size = New System.Drawing.Size(40, 16)
        Me.Bt_2.TabIndex = 8
        '
        'Bt_1
        '
        Me.Bt_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.Bt_1.Location = New System.Drawing.Point(40, 48)
        Me.Bt_1.Name = "Bt_1"
        Me.Bt_1.Size = New System.Drawing.Size(40, 16)
        Me.Bt_1.TabIndex = 7
        '
        'Bt_0
        '
        Me.Bt_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.Bt_0.Location = New System.Drawing.Point(0, 48)
        Me.Bt_0.Name = "Bt_0"
        Me.Bt_0.Size = New System.Drawing.Size(40, 16)
        Me.Bt_0.TabIndex = 6
        '
        'Bt_5
        '
        Me.Bt_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.Bt_5.Location = New System.Drawing.Point(80, 32)
        Me.Bt_5.Name = "Bt_5"
        Me.Bt_5.Size = New System.Drawing.Size(40, 16)
        Me.Bt_5.TabIndex = 5
        '
        'Bt_4
        '
        Me.Bt_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Bt_4.Location = New System.Drawing.Point(40, 32)
        Me.Bt_4.Name = "Bt_4"
        Me.Bt_4.Size = New System.Drawing.Size(40, 16)
        Me.Bt_4.TabIndex = 4
        '
        'Bt_3
        '
        Me.Bt_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.Bt_3.Location = New System.Drawing.Point(0, 32)
        Me.Bt_3.Name = "Bt_3"
        Me.Bt_3.Size = New System.Drawing.Size(40, 16)
        Me.Bt_3.TabIndex = 3
        '
        'Bt_8
        '
        Me.Bt_8.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.Bt_8.Location = New System.Drawing.Point(80, 16)
        Me.Bt_8.Name = "Bt_8"
        Me.Bt_8.Size = New System.Drawing.Size(40, 16)
        Me.Bt_8.TabIndex = 2
        '
        'Bt_7
        '
        Me.Bt_7.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.Bt_7.Location = New System.Drawing.Point(40, 16)
        Me.Bt_7.Name = "Bt_7"
        Me.Bt_7.Size = New System.Drawing.Size(40, 16)
        Me.Bt_7.TabIndex = 1
        '
        'Bt_6
        '
        Me.Bt_6.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.Bt_6.Location = New System.Drawing.Point(0, 16)
        Me.Bt_6.Name = "Bt_6"
        Me.Bt_6.Size = New System.Drawing.Size(40, 16)
        Me.Bt_6.TabIndex = 0
        '
        '部品配置
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(354, 144)
        Me.Controls.Add(Me.GB_TexPos)
        Me.Controls.Add(Me.GB_TexAng)
        Me.Controls.Add(Me.Bt_取り消し)
        Me.Controls.Add(Me.Lb_Fm_数量)
        Me.Controls.Add(Me.Lb_Fm_単位)
        Me.Controls.Add(Me.Lb_Fm_規格)
        Me.Controls.Add(Me.Cb_部品名)
        Me.Controls.Add(Me.Lb_部品名)
        Me.Controls.Add(Me.Bt_終了)
        Me.Controls.Add(Me.Lb_数量)
        Me.Controls.Add(Me.Lb_単位)
        Me.Controls.Add(Me.Lb_規格)
        Me.Controls.Add(Me.GB_配置設定)
        Me.Controls.Add(Me.Lb_Msg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(360, 176)
        Me.Name = "部品配置"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "部品配置"
        Me.GB_配置設定.ResumeLayout(False)
        Me.GB_TexAng.ResumeLayout(False)
        Me.GB_TexPos.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
