Partial Class 縦断出力
    Inherits CommonForm

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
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
    Friend WithEvents VSBar As System.Windows.Forms.VScrollBar
    Friend WithEvents LB_P3_z As System.Windows.Forms.Label
    Friend WithEvents LB_P3_y As System.Windows.Forms.Label
    Friend WithEvents LB_P3_x As System.Windows.Forms.Label
    Friend WithEvents Cbox_P3 As System.Windows.Forms.ComboBox
    Friend WithEvents 縦断出力_NG As System.Windows.Forms.Button
    Friend WithEvents CAD設定 As System.Windows.Forms.MenuItem
    Friend WithEvents 線描画 As System.Windows.Forms.MenuItem
    Friend WithEvents 測点描画 As System.Windows.Forms.MenuItem
    Friend WithEvents 測点表示角度 As System.Windows.Forms.MenuItem
    Friend WithEvents M_L_ON As System.Windows.Forms.MenuItem
    Friend WithEvents M_L_OFF As System.Windows.Forms.MenuItem
    Friend WithEvents M_C_DSP As System.Windows.Forms.MenuItem
    Friend WithEvents M_C_ZOF As System.Windows.Forms.MenuItem
    Friend WithEvents M_C_ZON As System.Windows.Forms.MenuItem
    Friend WithEvents M_C_OFF As System.Windows.Forms.MenuItem
    Friend WithEvents M_DSP_0 As System.Windows.Forms.MenuItem
    Friend WithEvents M_DSP_45 As System.Windows.Forms.MenuItem
    Friend WithEvents M_DSP_90 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Xls_Wrt As System.Windows.Forms.MenuItem
    Friend WithEvents GB_設定 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_直単 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_単直 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_単曲線 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_直線 As System.Windows.Forms.RadioButton
    Friend WithEvents CB_KLine As System.Windows.Forms.CheckBox
    Friend WithEvents Lb_mmsg As System.Windows.Forms.Label
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label
    Friend WithEvents M_Jyu_Wrt As System.Windows.Forms.Button
    Friend WithEvents GB_測点 As System.Windows.Forms.GroupBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.縦断出力_NG = New System.Windows.Forms.Button
        Me.Jyu_Menu = New System.Windows.Forms.MainMenu(Me.components)
        Me.M_Jyu_End = New System.Windows.Forms.MenuItem
        Me.M_Xls_Wrt = New System.Windows.Forms.MenuItem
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
        Me.M_DSP_0 = New System.Windows.Forms.MenuItem
        Me.M_DSP_45 = New System.Windows.Forms.MenuItem
        Me.M_DSP_90 = New System.Windows.Forms.MenuItem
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
        Me.GB_測点 = New System.Windows.Forms.GroupBox
        Me.LB_P3_z = New System.Windows.Forms.Label
        Me.LB_P3_y = New System.Windows.Forms.Label
        Me.LB_P3_x = New System.Windows.Forms.Label
        Me.Cbox_P3 = New System.Windows.Forms.ComboBox
        Me.Lb_mmsg = New System.Windows.Forms.Label
        Me.GB_設定 = New System.Windows.Forms.GroupBox
        Me.Rb_直線 = New System.Windows.Forms.RadioButton
        Me.Rb_直単 = New System.Windows.Forms.RadioButton
        Me.Rb_単直 = New System.Windows.Forms.RadioButton
        Me.Rb_単曲線 = New System.Windows.Forms.RadioButton
        Me.CB_KLine = New System.Windows.Forms.CheckBox
        Me.Lb_Msg = New System.Windows.Forms.Label
        Me.M_Jyu_Wrt = New System.Windows.Forms.Button
        Me.GB_測点.SuspendLayout()
        Me.GB_設定.SuspendLayout()
        Me.SuspendLayout()
        '
        '縦断出力_NG
        '
        Me.縦断出力_NG.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.縦断出力_NG.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.縦断出力_NG.Location = New System.Drawing.Point(297, 177)
        Me.縦断出力_NG.Name = "縦断出力_NG"
        Me.縦断出力_NG.Size = New System.Drawing.Size(75, 23)
        Me.縦断出力_NG.TabIndex = 3
        Me.縦断出力_NG.Text = "キャンセル"
        Me.縦断出力_NG.UseVisualStyleBackColor = False
        '
        'Jyu_Menu
        '
        Me.Jyu_Menu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.M_Jyu_End, Me.M_Xls_Wrt, Me.CAD設定})
        '
        'M_Jyu_End
        '
        Me.M_Jyu_End.Index = 0
        Me.M_Jyu_End.Text = "終了"
        '
        'M_Xls_Wrt
        '
        Me.M_Xls_Wrt.Index = 1
        Me.M_Xls_Wrt.Text = "ｴｸｾﾙ出力"
        '
        'CAD設定
        '
        Me.CAD設定.Index = 2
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
        Me.測点表示角度.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.M_DSP_0, Me.M_DSP_45, Me.M_DSP_90})
        Me.測点表示角度.Text = "測点表示角度"
        '
        'M_DSP_0
        '
        Me.M_DSP_0.Checked = True
        Me.M_DSP_0.Index = 0
        Me.M_DSP_0.RadioCheck = True
        Me.M_DSP_0.Text = " 0度"
        '
        'M_DSP_45
        '
        Me.M_DSP_45.Index = 1
        Me.M_DSP_45.RadioCheck = True
        Me.M_DSP_45.Text = "45度"
        '
        'M_DSP_90
        '
        Me.M_DSP_90.Index = 2
        Me.M_DSP_90.RadioCheck = True
        Me.M_DSP_90.Text = "90度"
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
        Me.LB_P2_z.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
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
        Me.LB_P2_y.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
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
        Me.LB_P2_x.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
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
        Me.LB_P1_z.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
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
        Me.LB_P1_y.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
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
        Me.LB_P1_x.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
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
        Me.LB_P0_z.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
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
        Me.LB_P0_y.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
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
        Me.LB_P0_x.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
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
        Me.Cbox_P2.BackColor = System.Drawing.Color.FromArgb(192, 255, 255)
        Me.Cbox_P2.Enabled = False
        Me.Cbox_P2.Location = New System.Drawing.Point(16, 88)
        Me.Cbox_P2.Name = "Cbox_P2"
        Me.Cbox_P2.Size = New System.Drawing.Size(112, 20)
        Me.Cbox_P2.TabIndex = 31
        Me.Cbox_P2.Text = "cp3"
        '
        'Cbox_P1
        '
        Me.Cbox_P1.BackColor = System.Drawing.Color.FromArgb(192, 255, 255)
        Me.Cbox_P1.Enabled = False
        Me.Cbox_P1.Location = New System.Drawing.Point(16, 64)
        Me.Cbox_P1.Name = "Cbox_P1"
        Me.Cbox_P1.Size = New System.Drawing.Size(112, 20)
        Me.Cbox_P1.TabIndex = 27
        Me.Cbox_P1.Text = "cp2"
        '
        'Cbox_P0
        '
        Me.Cbox_P0.BackColor = System.Drawing.Color.FromArgb(192, 255, 255)
        Me.Cbox_P0.Enabled = False
        Me.Cbox_P0.Location = New System.Drawing.Point(16, 40)
        Me.Cbox_P0.Name = "Cbox_P0"
        Me.Cbox_P0.Size = New System.Drawing.Size(112, 20)
        Me.Cbox_P0.TabIndex = 23
        Me.Cbox_P0.Text = "cp1"
        '
        'GB_測点
        '
        Me.GB_測点.BackColor = System.Drawing.Color.FromArgb(136, 208, 172)
        Me.GB_測点.Controls.Add(Me.LB_P3_z)
        Me.GB_測点.Controls.Add(Me.LB_P3_y)
        Me.GB_測点.Controls.Add(Me.LB_P3_x)
        Me.GB_測点.Controls.Add(Me.Cbox_P3)
        Me.GB_測点.Location = New System.Drawing.Point(8, 8)
        Me.GB_測点.Name = "GB_測点"
        Me.GB_測点.Size = New System.Drawing.Size(440, 136)
        Me.GB_測点.TabIndex = 39
        Me.GB_測点.TabStop = False
        '
        'LB_P3_z
        '
        Me.LB_P3_z.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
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
        Me.LB_P3_y.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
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
        Me.LB_P3_x.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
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
        Me.Cbox_P3.BackColor = System.Drawing.Color.FromArgb(192, 255, 255)
        Me.Cbox_P3.Enabled = False
        Me.Cbox_P3.Location = New System.Drawing.Point(8, 104)
        Me.Cbox_P3.Name = "Cbox_P3"
        Me.Cbox_P3.Size = New System.Drawing.Size(112, 20)
        Me.Cbox_P3.TabIndex = 35
        Me.Cbox_P3.Text = "cp4"
        '
        'Lb_mmsg
        '
        Me.Lb_mmsg.Font = New System.Drawing.Font("ＭＳ 明朝", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_mmsg.Location = New System.Drawing.Point(104, 176)
        Me.Lb_mmsg.Name = "Lb_mmsg"
        Me.Lb_mmsg.Size = New System.Drawing.Size(192, 23)
        Me.Lb_mmsg.TabIndex = 41
        Me.Lb_mmsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GB_設定
        '
        Me.GB_設定.BackColor = System.Drawing.Color.FromArgb(196, 255, 241)
        Me.GB_設定.Controls.Add(Me.Rb_直線)
        Me.GB_設定.Controls.Add(Me.Rb_直単)
        Me.GB_設定.Controls.Add(Me.Rb_単直)
        Me.GB_設定.Controls.Add(Me.Rb_単曲線)
        Me.GB_設定.Location = New System.Drawing.Point(8, 144)
        Me.GB_設定.Name = "GB_設定"
        Me.GB_設定.Size = New System.Drawing.Size(440, 32)
        Me.GB_設定.TabIndex = 52
        Me.GB_設定.TabStop = False
        '
        'Rb_直線
        '
        Me.Rb_直線.AutoCheck = False
        Me.Rb_直線.BackColor = System.Drawing.Color.FromArgb(196, 255, 241)
        Me.Rb_直線.Checked = True
        Me.Rb_直線.Location = New System.Drawing.Point(8, 8)
        Me.Rb_直線.Name = "Rb_直線"
        Me.Rb_直線.Size = New System.Drawing.Size(96, 19)
        Me.Rb_直線.TabIndex = 0
        Me.Rb_直線.Text = "直線"
        Me.Rb_直線.UseVisualStyleBackColor = False
        '
        'Rb_直単
        '
        Me.Rb_直単.AutoCheck = False
        Me.Rb_直単.Location = New System.Drawing.Point(216, 8)
        Me.Rb_直単.Name = "Rb_直単"
        Me.Rb_直単.Size = New System.Drawing.Size(104, 19)
        Me.Rb_直単.TabIndex = 2
        Me.Rb_直単.Text = "直線->単曲線"
        '
        'Rb_単直
        '
        Me.Rb_単直.AutoCheck = False
        Me.Rb_単直.Location = New System.Drawing.Point(328, 8)
        Me.Rb_単直.Name = "Rb_単直"
        Me.Rb_単直.Size = New System.Drawing.Size(104, 19)
        Me.Rb_単直.TabIndex = 3
        Me.Rb_単直.Text = "単曲線->直線"
        '
        'Rb_単曲線
        '
        Me.Rb_単曲線.AutoCheck = False
        Me.Rb_単曲線.Location = New System.Drawing.Point(112, 8)
        Me.Rb_単曲線.Name = "Rb_単曲線"
        Me.Rb_単曲線.Size = New System.Drawing.Size(96, 19)
        Me.Rb_単曲線.TabIndex = 1
        Me.Rb_単曲線.Text = "単曲線"
        '
        'CB_KLine
        '
        Me.CB_KLine.Location = New System.Drawing.Point(8, 176)
        Me.CB_KLine.Name = "CB_KLine"
        Me.CB_KLine.Size = New System.Drawing.Size(93, 24)
        Me.CB_KLine.TabIndex = 53
        Me.CB_KLine.Text = "基準線を残す"
        '
        'Lb_Msg
        '
        Me.Lb_Msg.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Lb_Msg.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_Msg.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_Msg.Location = New System.Drawing.Point(0, 0)
        Me.Lb_Msg.Name = "Lb_Msg"
        Me.Lb_Msg.Size = New System.Drawing.Size(464, 209)
        Me.Lb_Msg.TabIndex = 54
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'M_Jyu_Wrt
        '
        Me.M_Jyu_Wrt.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.M_Jyu_Wrt.BackColor = System.Drawing.SystemColors.Control
        Me.M_Jyu_Wrt.Location = New System.Drawing.Point(372, 177)
        Me.M_Jyu_Wrt.Name = "M_Jyu_Wrt"
        Me.M_Jyu_Wrt.Size = New System.Drawing.Size(75, 23)
        Me.M_Jyu_Wrt.TabIndex = 55
        Me.M_Jyu_Wrt.Text = "CAD出力"
        Me.M_Jyu_Wrt.UseVisualStyleBackColor = False
        '
        '縦断出力
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(448, 202)
        Me.ControlBox = False
        Me.Controls.Add(Me.縦断出力_NG)
        Me.Controls.Add(Me.M_Jyu_Wrt)
        Me.Controls.Add(Me.CB_KLine)
        Me.Controls.Add(Me.GB_設定)
        Me.Controls.Add(Me.Lb_mmsg)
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
        Me.Controls.Add(Me.GB_測点)
        Me.Controls.Add(Me.Lb_Msg)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(464, 262)
        Me.Menu = Me.Jyu_Menu
        Me.Name = "縦断出力"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "縦断出力"
        Me.TopMost = True
        Me.GB_測点.ResumeLayout(False)
        Me.GB_設定.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
