Partial Class 断面出力
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Jyu_Menu As System.Windows.Forms.MainMenu
    Friend WithEvents M_Jyu_End As System.Windows.Forms.MenuItem
    Friend WithEvents LB_P2_z As System.Windows.Forms.Label
    Friend WithEvents LB_P2_y As System.Windows.Forms.Label
    Friend WithEvents LB_P2_x As System.Windows.Forms.Label
    Friend WithEvents LB_P1_z As System.Windows.Forms.Label
    Friend WithEvents LB_P1_y As System.Windows.Forms.Label
    Friend WithEvents LB_P1_x As System.Windows.Forms.Label
    Friend WithEvents LB_P0_z As System.Windows.Forms.Label
    Friend WithEvents LB_P0_y As System.Windows.Forms.Label
    Friend WithEvents LB_P0_x As System.Windows.Forms.Label
    Friend WithEvents Lb_z As System.Windows.Forms.Label
    Friend WithEvents Lb_y As System.Windows.Forms.Label
    Friend WithEvents Lb_x As System.Windows.Forms.Label
    Friend WithEvents Lb_P As System.Windows.Forms.Label
    Friend WithEvents Cbox_P2 As System.Windows.Forms.ComboBox
    Friend WithEvents Cbox_P1 As System.Windows.Forms.ComboBox
    Friend WithEvents Cbox_P0 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents VSBar As System.Windows.Forms.VScrollBar
    Friend WithEvents LB_P3_z As System.Windows.Forms.Label
    Friend WithEvents LB_P3_y As System.Windows.Forms.Label
    Friend WithEvents LB_P3_x As System.Windows.Forms.Label
    Friend WithEvents Cbox_P3 As System.Windows.Forms.ComboBox
    Friend WithEvents 断面出力_NG As System.Windows.Forms.Button
    Friend WithEvents CAD設定 As System.Windows.Forms.MenuItem
    Friend WithEvents 線描画 As System.Windows.Forms.MenuItem
    Friend WithEvents M_L_ON As System.Windows.Forms.MenuItem
    Friend WithEvents M_L_OFF As System.Windows.Forms.MenuItem
    Friend WithEvents 測点描画 As System.Windows.Forms.MenuItem
    Friend WithEvents M_C_DSP As System.Windows.Forms.MenuItem
    Friend WithEvents M_C_ZOF As System.Windows.Forms.MenuItem
    Friend WithEvents M_C_ZON As System.Windows.Forms.MenuItem
    Friend WithEvents M_C_OFF As System.Windows.Forms.MenuItem
    Friend WithEvents 測点表示角度 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Dsp_0 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Dsp_45 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Dsp_90 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMessageLabel As System.Windows.Forms.Label
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label
    Friend WithEvents WriteButton As System.Windows.Forms.Button

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows フォーム デザイナでは、このセクションの内容を変更しないでください。 "
    '************************************************************************
    '　機能：コントロール配置
    '　引数：なし
    '************************************************************************
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.断面出力_NG = New System.Windows.Forms.Button
        Me.Jyu_Menu = New System.Windows.Forms.MainMenu(Me.components)
        Me.M_Jyu_End = New System.Windows.Forms.MenuItem
        Me.CAD設定 = New System.Windows.Forms.MenuItem
        Me.線描画 = New System.Windows.Forms.MenuItem
        Me.M_L_ON = New System.Windows.Forms.MenuItem
        Me.M_L_OFF = New System.Windows.Forms.MenuItem
        Me.測点描画 = New System.Windows.Forms.MenuItem
        Me.M_C_DSP = New System.Windows.Forms.MenuItem
        Me.M_C_ZOF = New System.Windows.Forms.MenuItem
        Me.M_C_ZON = New System.Windows.Forms.MenuItem
        Me.M_C_OFF = New System.Windows.Forms.MenuItem
        Me.測点表示角度 = New System.Windows.Forms.MenuItem
        Me.M_Dsp_0 = New System.Windows.Forms.MenuItem
        Me.M_Dsp_45 = New System.Windows.Forms.MenuItem
        Me.M_Dsp_90 = New System.Windows.Forms.MenuItem
        Me.VSBar = New System.Windows.Forms.VScrollBar
        Me.LB_P2_z = New System.Windows.Forms.Label
        Me.LB_P2_y = New System.Windows.Forms.Label
        Me.LB_P2_x = New System.Windows.Forms.Label
        Me.LB_P1_z = New System.Windows.Forms.Label
        Me.LB_P1_y = New System.Windows.Forms.Label
        Me.LB_P1_x = New System.Windows.Forms.Label
        Me.LB_P0_z = New System.Windows.Forms.Label
        Me.LB_P0_y = New System.Windows.Forms.Label
        Me.LB_P0_x = New System.Windows.Forms.Label
        Me.Lb_z = New System.Windows.Forms.Label
        Me.Lb_y = New System.Windows.Forms.Label
        Me.Lb_x = New System.Windows.Forms.Label
        Me.Lb_P = New System.Windows.Forms.Label
        Me.Cbox_P2 = New System.Windows.Forms.ComboBox
        Me.Cbox_P1 = New System.Windows.Forms.ComboBox
        Me.Cbox_P0 = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.LB_P3_z = New System.Windows.Forms.Label
        Me.LB_P3_y = New System.Windows.Forms.Label
        Me.LB_P3_x = New System.Windows.Forms.Label
        Me.Cbox_P3 = New System.Windows.Forms.ComboBox
        Me.MainMessageLabel = New System.Windows.Forms.Label
        Me.Lb_Msg = New System.Windows.Forms.Label
        Me.WriteButton = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        '断面出力_NG
        '
        Me.断面出力_NG.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.断面出力_NG.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.断面出力_NG.Location = New System.Drawing.Point(297, 147)
        Me.断面出力_NG.Name = "断面出力_NG"
        Me.断面出力_NG.Size = New System.Drawing.Size(75, 23)
        Me.断面出力_NG.TabIndex = 3
        Me.断面出力_NG.Text = "キャンセル"
        Me.断面出力_NG.UseVisualStyleBackColor = False
        '
        'Jyu_Menu
        '
        Me.Jyu_Menu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.M_Jyu_End, Me.CAD設定})
        '
        'M_Jyu_End
        '
        Me.M_Jyu_End.Index = 0
        Me.M_Jyu_End.Text = "終了"
        '
        'CAD設定
        '
        Me.CAD設定.Index = 1
        Me.CAD設定.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.線描画, Me.測点描画, Me.測点表示角度})
        Me.CAD設定.Text = "CAD設定"
        '
        '線描画
        '
        Me.線描画.Index = 0
        Me.線描画.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.M_L_ON, Me.M_L_OFF})
        Me.線描画.Text = "線描画"
        '
        'M_L_ON
        '
        Me.M_L_ON.Checked = True
        Me.M_L_ON.Index = 0
        Me.M_L_ON.RadioCheck = True
        Me.M_L_ON.Text = "ON"
        '
        'M_L_OFF
        '
        Me.M_L_OFF.Index = 1
        Me.M_L_OFF.RadioCheck = True
        Me.M_L_OFF.Text = "OFF"
        '
        '測点描画
        '
        Me.測点描画.Index = 1
        Me.測点描画.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.M_C_DSP, Me.M_C_OFF})
        Me.測点描画.Text = "測点描画"
        '
        'M_C_DSP
        '
        Me.M_C_DSP.Index = 0
        Me.M_C_DSP.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.M_C_ZOF, Me.M_C_ZON})
        Me.M_C_DSP.RadioCheck = True
        Me.M_C_DSP.Text = "ON"
        '
        'M_C_ZOF
        '
        Me.M_C_ZOF.Checked = True
        Me.M_C_ZOF.Index = 0
        Me.M_C_ZOF.RadioCheck = True
        Me.M_C_ZOF.Text = "z座標　OFF"
        '
        'M_C_ZON
        '
        Me.M_C_ZON.Index = 1
        Me.M_C_ZON.RadioCheck = True
        Me.M_C_ZON.Text = "ｚ座標　ON"
        '
        'M_C_OFF
        '
        Me.M_C_OFF.Index = 1
        Me.M_C_OFF.RadioCheck = True
        Me.M_C_OFF.Text = "OFF"
        '
        '測点表示角度
        '
        Me.測点表示角度.Index = 2
        Me.測点表示角度.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.M_Dsp_0, Me.M_Dsp_45, Me.M_Dsp_90})
        Me.測点表示角度.Text = "測点表示角度"
        '
        'M_Dsp_0
        '
        Me.M_Dsp_0.Checked = True
        Me.M_Dsp_0.Index = 0
        Me.M_Dsp_0.RadioCheck = True
        Me.M_Dsp_0.Text = " 0度"
        '
        'M_Dsp_45
        '
        Me.M_Dsp_45.Index = 1
        Me.M_Dsp_45.RadioCheck = True
        Me.M_Dsp_45.Text = "45度"
        '
        'M_Dsp_90
        '
        Me.M_Dsp_90.Index = 2
        Me.M_Dsp_90.RadioCheck = True
        Me.M_Dsp_90.Text = "90度"
        '
        'VSBar
        '
        Me.VSBar.LargeChange = 1
        Me.VSBar.Location = New System.Drawing.Point(424, 16)
        Me.VSBar.Maximum = 0
        Me.VSBar.Name = "VSBar"
        Me.VSBar.Size = New System.Drawing.Size(17, 120)
        Me.VSBar.TabIndex = 5
        '
        'LB_P2_z
        '
        Me.LB_P2_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LB_P2_z.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P2_z.Location = New System.Drawing.Point(320, 88)
        Me.LB_P2_z.Name = "LB_P2_z"
        Me.LB_P2_z.Size = New System.Drawing.Size(96, 20)
        Me.LB_P2_z.TabIndex = 34
        Me.LB_P2_z.Text = "z"
        Me.LB_P2_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P2_y
        '
        Me.LB_P2_y.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LB_P2_y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P2_y.Location = New System.Drawing.Point(224, 88)
        Me.LB_P2_y.Name = "LB_P2_y"
        Me.LB_P2_y.Size = New System.Drawing.Size(96, 20)
        Me.LB_P2_y.TabIndex = 33
        Me.LB_P2_y.Text = "y"
        Me.LB_P2_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P2_x
        '
        Me.LB_P2_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LB_P2_x.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P2_x.Location = New System.Drawing.Point(128, 88)
        Me.LB_P2_x.Name = "LB_P2_x"
        Me.LB_P2_x.Size = New System.Drawing.Size(96, 20)
        Me.LB_P2_x.TabIndex = 32
        Me.LB_P2_x.Text = "x"
        Me.LB_P2_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P1_z
        '
        Me.LB_P1_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LB_P1_z.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P1_z.Location = New System.Drawing.Point(320, 64)
        Me.LB_P1_z.Name = "LB_P1_z"
        Me.LB_P1_z.Size = New System.Drawing.Size(96, 20)
        Me.LB_P1_z.TabIndex = 30
        Me.LB_P1_z.Text = "z"
        Me.LB_P1_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P1_y
        '
        Me.LB_P1_y.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LB_P1_y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P1_y.Location = New System.Drawing.Point(224, 64)
        Me.LB_P1_y.Name = "LB_P1_y"
        Me.LB_P1_y.Size = New System.Drawing.Size(96, 20)
        Me.LB_P1_y.TabIndex = 29
        Me.LB_P1_y.Text = "y"
        Me.LB_P1_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P1_x
        '
        Me.LB_P1_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LB_P1_x.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P1_x.Location = New System.Drawing.Point(128, 64)
        Me.LB_P1_x.Name = "LB_P1_x"
        Me.LB_P1_x.Size = New System.Drawing.Size(96, 20)
        Me.LB_P1_x.TabIndex = 28
        Me.LB_P1_x.Text = "x"
        Me.LB_P1_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P0_z
        '
        Me.LB_P0_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LB_P0_z.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P0_z.Location = New System.Drawing.Point(320, 40)
        Me.LB_P0_z.Name = "LB_P0_z"
        Me.LB_P0_z.Size = New System.Drawing.Size(96, 20)
        Me.LB_P0_z.TabIndex = 26
        Me.LB_P0_z.Text = "z"
        Me.LB_P0_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P0_y
        '
        Me.LB_P0_y.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LB_P0_y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P0_y.Location = New System.Drawing.Point(224, 40)
        Me.LB_P0_y.Name = "LB_P0_y"
        Me.LB_P0_y.Size = New System.Drawing.Size(96, 20)
        Me.LB_P0_y.TabIndex = 25
        Me.LB_P0_y.Text = "y"
        Me.LB_P0_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P0_x
        '
        Me.LB_P0_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LB_P0_x.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P0_x.Location = New System.Drawing.Point(128, 40)
        Me.LB_P0_x.Name = "LB_P0_x"
        Me.LB_P0_x.Size = New System.Drawing.Size(96, 20)
        Me.LB_P0_x.TabIndex = 24
        Me.LB_P0_x.Text = "x"
        Me.LB_P0_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_z
        '
        Me.Lb_z.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_z.Location = New System.Drawing.Point(320, 16)
        Me.Lb_z.Name = "Lb_z"
        Me.Lb_z.Size = New System.Drawing.Size(96, 16)
        Me.Lb_z.TabIndex = 38
        Me.Lb_z.Text = "z"
        Me.Lb_z.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_y
        '
        Me.Lb_y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_y.Location = New System.Drawing.Point(224, 16)
        Me.Lb_y.Name = "Lb_y"
        Me.Lb_y.Size = New System.Drawing.Size(96, 16)
        Me.Lb_y.TabIndex = 37
        Me.Lb_y.Text = "y"
        Me.Lb_y.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_x
        '
        Me.Lb_x.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_x.Location = New System.Drawing.Point(128, 16)
        Me.Lb_x.Name = "Lb_x"
        Me.Lb_x.Size = New System.Drawing.Size(96, 16)
        Me.Lb_x.TabIndex = 36
        Me.Lb_x.Text = "x"
        Me.Lb_x.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_P
        '
        Me.Lb_P.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_P.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Lb_P.Location = New System.Drawing.Point(16, 16)
        Me.Lb_P.Name = "Lb_P"
        Me.Lb_P.Size = New System.Drawing.Size(112, 16)
        Me.Lb_P.TabIndex = 35
        Me.Lb_P.Text = "測点"
        Me.Lb_P.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Cbox_P2
        '
        Me.Cbox_P2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Cbox_P2.Enabled = False
        Me.Cbox_P2.Location = New System.Drawing.Point(16, 88)
        Me.Cbox_P2.Name = "Cbox_P2"
        Me.Cbox_P2.Size = New System.Drawing.Size(112, 20)
        Me.Cbox_P2.TabIndex = 31
        Me.Cbox_P2.Text = "cp3"
        '
        'Cbox_P1
        '
        Me.Cbox_P1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Cbox_P1.Enabled = False
        Me.Cbox_P1.Location = New System.Drawing.Point(16, 64)
        Me.Cbox_P1.Name = "Cbox_P1"
        Me.Cbox_P1.Size = New System.Drawing.Size(112, 20)
        Me.Cbox_P1.TabIndex = 27
        Me.Cbox_P1.Text = "cp2"
        '
        'Cbox_P0
        '
        Me.Cbox_P0.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Cbox_P0.Enabled = False
        Me.Cbox_P0.Location = New System.Drawing.Point(16, 40)
        Me.Cbox_P0.Name = "Cbox_P0"
        Me.Cbox_P0.Size = New System.Drawing.Size(112, 20)
        Me.Cbox_P0.TabIndex = 23
        Me.Cbox_P0.Text = "cp1"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.GroupBox1.Controls.Add(Me.LB_P3_z)
        Me.GroupBox1.Controls.Add(Me.LB_P3_y)
        Me.GroupBox1.Controls.Add(Me.LB_P3_x)
        Me.GroupBox1.Controls.Add(Me.Cbox_P3)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(440, 136)
        Me.GroupBox1.TabIndex = 39
        Me.GroupBox1.TabStop = False
        '
        'LB_P3_z
        '
        Me.LB_P3_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LB_P3_z.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P3_z.Location = New System.Drawing.Point(312, 104)
        Me.LB_P3_z.Name = "LB_P3_z"
        Me.LB_P3_z.Size = New System.Drawing.Size(96, 20)
        Me.LB_P3_z.TabIndex = 38
        Me.LB_P3_z.Text = "z"
        Me.LB_P3_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P3_y
        '
        Me.LB_P3_y.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LB_P3_y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P3_y.Location = New System.Drawing.Point(216, 104)
        Me.LB_P3_y.Name = "LB_P3_y"
        Me.LB_P3_y.Size = New System.Drawing.Size(96, 20)
        Me.LB_P3_y.TabIndex = 37
        Me.LB_P3_y.Text = "y"
        Me.LB_P3_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P3_x
        '
        Me.LB_P3_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LB_P3_x.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P3_x.Location = New System.Drawing.Point(120, 104)
        Me.LB_P3_x.Name = "LB_P3_x"
        Me.LB_P3_x.Size = New System.Drawing.Size(96, 20)
        Me.LB_P3_x.TabIndex = 36
        Me.LB_P3_x.Text = "x"
        Me.LB_P3_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Cbox_P3
        '
        Me.Cbox_P3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Cbox_P3.Enabled = False
        Me.Cbox_P3.Location = New System.Drawing.Point(8, 104)
        Me.Cbox_P3.Name = "Cbox_P3"
        Me.Cbox_P3.Size = New System.Drawing.Size(112, 20)
        Me.Cbox_P3.TabIndex = 35
        Me.Cbox_P3.Text = "cp4"
        '
        'MainMessageLabel
        '
        Me.MainMessageLabel.Font = New System.Drawing.Font("ＭＳ 明朝", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MainMessageLabel.Location = New System.Drawing.Point(8, 144)
        Me.MainMessageLabel.Name = "MainMessageLabel"
        Me.MainMessageLabel.Size = New System.Drawing.Size(288, 23)
        Me.MainMessageLabel.TabIndex = 40
        Me.MainMessageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.Lb_Msg.Size = New System.Drawing.Size(456, 179)
        Me.Lb_Msg.TabIndex = 41
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'WriteButton
        '
        Me.WriteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WriteButton.BackColor = System.Drawing.SystemColors.Control
        Me.WriteButton.Location = New System.Drawing.Point(372, 147)
        Me.WriteButton.Name = "WriteButton"
        Me.WriteButton.Size = New System.Drawing.Size(75, 23)
        Me.WriteButton.TabIndex = 42
        Me.WriteButton.Text = "CAD出力"
        Me.WriteButton.UseVisualStyleBackColor = False
        '
        '断面出力
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(448, 172)
        Me.ControlBox = False
        Me.Controls.Add(Me.断面出力_NG)
        Me.Controls.Add(Me.WriteButton)
        Me.Controls.Add(Me.MainMessageLabel)
        Me.Controls.Add(Me.LB_P2_z)
        Me.Controls.Add(Me.LB_P2_y)
        Me.Controls.Add(Me.LB_P2_x)
        Me.Controls.Add(Me.LB_P1_z)
        Me.Controls.Add(Me.LB_P1_y)
        Me.Controls.Add(Me.LB_P1_x)
        Me.Controls.Add(Me.LB_P0_z)
        Me.Controls.Add(Me.LB_P0_y)
        Me.Controls.Add(Me.LB_P0_x)
        Me.Controls.Add(Me.Lb_z)
        Me.Controls.Add(Me.Lb_y)
        Me.Controls.Add(Me.Lb_x)
        Me.Controls.Add(Me.Lb_P)
        Me.Controls.Add(Me.Cbox_P2)
        Me.Controls.Add(Me.Cbox_P1)
        Me.Controls.Add(Me.Cbox_P0)
        Me.Controls.Add(Me.VSBar)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Lb_Msg)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(464, 232)
        Me.Menu = Me.Jyu_Menu
        Me.Name = "断面出力"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "断面出力"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
