Partial Class 既知点から新点
    Inherits CommonForm

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Lb_求点 As System.Windows.Forms.Label
    Friend WithEvents Lb_x As System.Windows.Forms.Label
    Friend WithEvents Lb_y As System.Windows.Forms.Label
    Friend WithEvents Lb_z As System.Windows.Forms.Label
    Friend WithEvents Tb_比高 As System.Windows.Forms.TextBox
    Friend WithEvents Lb_比高 As System.Windows.Forms.Label
    Friend WithEvents Bt_中止 As System.Windows.Forms.Button
    Friend WithEvents Bt_上取込み As System.Windows.Forms.Button
    Friend WithEvents Bt_新取込み As System.Windows.Forms.Button
    Friend WithEvents Cb_求点 As System.Windows.Forms.ComboBox
    Friend WithEvents Lb_測点 As System.Windows.Forms.Label
    Friend WithEvents Lb_To_y As System.Windows.Forms.Label
    Friend WithEvents Lb_To_x As System.Windows.Forms.Label
    Friend WithEvents Cb_基点１ As System.Windows.Forms.ComboBox
    Friend WithEvents Lb_Fm1_x As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm1_y As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm1_z As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm2_z As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm2_y As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm2_x As System.Windows.Forms.Label
    Friend WithEvents Cb_基点２ As System.Windows.Forms.ComboBox
    Friend WithEvents Lb_Fm3_z As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm3_y As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm3_x As System.Windows.Forms.Label
    Friend WithEvents Cb_基点３ As System.Windows.Forms.ComboBox
    Friend WithEvents GB_設定 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Bt_基点１ As System.Windows.Forms.Button
    Friend WithEvents Bt_基点２ As System.Windows.Forms.Button
    Friend WithEvents Bt_基点３ As System.Windows.Forms.Button
    Friend WithEvents Tb_距離 As System.Windows.Forms.TextBox
    Friend WithEvents Lb_距離 As System.Windows.Forms.Label
    Friend WithEvents GB_基点 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_直線 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_直単 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_単直 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_単曲線 As System.Windows.Forms.RadioButton
    Friend WithEvents Tb_斜距離 As System.Windows.Forms.TextBox
    Friend WithEvents Lb_斜距離 As System.Windows.Forms.Label
    Friend WithEvents Tb_to_z As System.Windows.Forms.TextBox
    Friend WithEvents Bt_クリア As System.Windows.Forms.Button
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label
    Friend WithEvents RB_Verti As System.Windows.Forms.RadioButton

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Lb_求点 = New System.Windows.Forms.Label()
        Me.Lb_x = New System.Windows.Forms.Label()
        Me.Lb_y = New System.Windows.Forms.Label()
        Me.Lb_z = New System.Windows.Forms.Label()
        Me.Tb_比高 = New System.Windows.Forms.TextBox()
        Me.Lb_比高 = New System.Windows.Forms.Label()
        Me.Bt_中止 = New System.Windows.Forms.Button()
        Me.Bt_上取込み = New System.Windows.Forms.Button()
        Me.Bt_新取込み = New System.Windows.Forms.Button()
        Me.Lb_測点 = New System.Windows.Forms.Label()
        Me.Cb_基点１ = New System.Windows.Forms.ComboBox()
        Me.Cb_求点 = New System.Windows.Forms.ComboBox()
        Me.Lb_Fm1_x = New System.Windows.Forms.Label()
        Me.Lb_Fm1_y = New System.Windows.Forms.Label()
        Me.Lb_Fm1_z = New System.Windows.Forms.Label()
        Me.Lb_To_y = New System.Windows.Forms.Label()
        Me.Lb_To_x = New System.Windows.Forms.Label()
        Me.Lb_Fm2_z = New System.Windows.Forms.Label()
        Me.Lb_Fm2_y = New System.Windows.Forms.Label()
        Me.Lb_Fm2_x = New System.Windows.Forms.Label()
        Me.Cb_基点２ = New System.Windows.Forms.ComboBox()
        Me.Lb_Fm3_z = New System.Windows.Forms.Label()
        Me.Lb_Fm3_y = New System.Windows.Forms.Label()
        Me.Lb_Fm3_x = New System.Windows.Forms.Label()
        Me.Cb_基点３ = New System.Windows.Forms.ComboBox()
        Me.GB_設定 = New System.Windows.Forms.GroupBox()
        Me.Rb_直線 = New System.Windows.Forms.RadioButton()
        Me.Rb_直単 = New System.Windows.Forms.RadioButton()
        Me.Rb_単直 = New System.Windows.Forms.RadioButton()
        Me.Rb_単曲線 = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Bt_基点１ = New System.Windows.Forms.Button()
        Me.Bt_基点２ = New System.Windows.Forms.Button()
        Me.Bt_基点３ = New System.Windows.Forms.Button()
        Me.Tb_距離 = New System.Windows.Forms.TextBox()
        Me.Lb_距離 = New System.Windows.Forms.Label()
        Me.GB_基点 = New System.Windows.Forms.GroupBox()
        Me.Tb_斜距離 = New System.Windows.Forms.TextBox()
        Me.Lb_斜距離 = New System.Windows.Forms.Label()
        Me.Tb_to_z = New System.Windows.Forms.TextBox()
        Me.Bt_クリア = New System.Windows.Forms.Button()
        Me.Lb_Msg = New System.Windows.Forms.Label()
        Me.RB_Verti = New System.Windows.Forms.RadioButton()
        Me.GB_設定.SuspendLayout()
        Me.SuspendLayout()
        '
        'Lb_求点
        '
        Me.Lb_求点.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_求点.Location = New System.Drawing.Point(0, 168)
        Me.Lb_求点.Name = "Lb_求点"
        Me.Lb_求点.Size = New System.Drawing.Size(64, 19)
        Me.Lb_求点.TabIndex = 19
        Me.Lb_求点.Text = "求    点   : "
        Me.Lb_求点.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_x
        '
        Me.Lb_x.Location = New System.Drawing.Point(200, 40)
        Me.Lb_x.Name = "Lb_x"
        Me.Lb_x.Size = New System.Drawing.Size(40, 19)
        Me.Lb_x.TabIndex = 15
        Me.Lb_x.Text = "x"
        Me.Lb_x.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_y
        '
        Me.Lb_y.Location = New System.Drawing.Point(296, 40)
        Me.Lb_y.Name = "Lb_y"
        Me.Lb_y.Size = New System.Drawing.Size(40, 19)
        Me.Lb_y.TabIndex = 16
        Me.Lb_y.Text = "y"
        Me.Lb_y.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_z
        '
        Me.Lb_z.Location = New System.Drawing.Point(392, 40)
        Me.Lb_z.Name = "Lb_z"
        Me.Lb_z.Size = New System.Drawing.Size(40, 19)
        Me.Lb_z.TabIndex = 17
        Me.Lb_z.Text = "z"
        Me.Lb_z.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tb_比高
        '
        Me.Tb_比高.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tb_比高.Location = New System.Drawing.Point(296, 144)
        Me.Tb_比高.Name = "Tb_比高"
        Me.Tb_比高.Size = New System.Drawing.Size(56, 19)
        Me.Tb_比高.TabIndex = 1
        Me.Tb_比高.Text = ""
        Me.Tb_比高.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lb_比高
        '
        Me.Lb_比高.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_比高.Location = New System.Drawing.Point(240, 144)
        Me.Lb_比高.Name = "Lb_比高"
        Me.Lb_比高.Size = New System.Drawing.Size(56, 19)
        Me.Lb_比高.TabIndex = 22
        Me.Lb_比高.Text = "オフセット :"
        Me.Lb_比高.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_中止
        '
        Me.Bt_中止.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_中止.Location = New System.Drawing.Point(80, 192)
        Me.Bt_中止.Name = "Bt_中止"
        Me.Bt_中止.Size = New System.Drawing.Size(88, 24)
        Me.Bt_中止.TabIndex = 4
        Me.Bt_中止.Text = "中止"
        '
        'Bt_上取込み
        '
        Me.Bt_上取込み.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_上取込み.Location = New System.Drawing.Point(272, 192)
        Me.Bt_上取込み.Name = "Bt_上取込み"
        Me.Bt_上取込み.Size = New System.Drawing.Size(88, 24)
        Me.Bt_上取込み.TabIndex = 3
        Me.Bt_上取込み.Text = "上書取り込み"
        '
        'Bt_新取込み
        '
        Me.Bt_新取込み.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_新取込み.Location = New System.Drawing.Point(368, 192)
        Me.Bt_新取込み.Name = "Bt_新取込み"
        Me.Bt_新取込み.Size = New System.Drawing.Size(88, 24)
        Me.Bt_新取込み.TabIndex = 2
        Me.Bt_新取込み.Text = "新規取り込み"
        '
        'Lb_測点
        '
        Me.Lb_測点.Location = New System.Drawing.Point(88, 40)
        Me.Lb_測点.Name = "Lb_測点"
        Me.Lb_測点.Size = New System.Drawing.Size(40, 19)
        Me.Lb_測点.TabIndex = 14
        Me.Lb_測点.Text = "測点"
        Me.Lb_測点.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Cb_基点１
        '
        Me.Cb_基点１.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Cb_基点１.Location = New System.Drawing.Point(64, 64)
        Me.Cb_基点１.Name = "Cb_基点１"
        Me.Cb_基点１.Size = New System.Drawing.Size(104, 20)
        Me.Cb_基点１.TabIndex = 6
        '
        'Cb_求点
        '
        Me.Cb_求点.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cb_求点.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(202, Byte), Integer))
        Me.Cb_求点.Location = New System.Drawing.Point(64, 168)
        Me.Cb_求点.Name = "Cb_求点"
        Me.Cb_求点.Size = New System.Drawing.Size(104, 20)
        Me.Cb_求点.TabIndex = 10
        '
        'Lb_Fm1_x
        '
        Me.Lb_Fm1_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm1_x.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm1_x.Enabled = False
        Me.Lb_Fm1_x.Location = New System.Drawing.Point(176, 64)
        Me.Lb_Fm1_x.Name = "Lb_Fm1_x"
        Me.Lb_Fm1_x.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm1_x.TabIndex = 23
        Me.Lb_Fm1_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm1_y
        '
        Me.Lb_Fm1_y.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm1_y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm1_y.Enabled = False
        Me.Lb_Fm1_y.Location = New System.Drawing.Point(272, 64)
        Me.Lb_Fm1_y.Name = "Lb_Fm1_y"
        Me.Lb_Fm1_y.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm1_y.TabIndex = 24
        Me.Lb_Fm1_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm1_z
        '
        Me.Lb_Fm1_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm1_z.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm1_z.Enabled = False
        Me.Lb_Fm1_z.Location = New System.Drawing.Point(368, 64)
        Me.Lb_Fm1_z.Name = "Lb_Fm1_z"
        Me.Lb_Fm1_z.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm1_z.TabIndex = 25
        Me.Lb_Fm1_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_To_y
        '
        Me.Lb_To_y.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_To_y.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(202, Byte), Integer))
        Me.Lb_To_y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_To_y.Enabled = False
        Me.Lb_To_y.Location = New System.Drawing.Point(272, 168)
        Me.Lb_To_y.Name = "Lb_To_y"
        Me.Lb_To_y.Size = New System.Drawing.Size(88, 19)
        Me.Lb_To_y.TabIndex = 27
        Me.Lb_To_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_To_x
        '
        Me.Lb_To_x.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_To_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(202, Byte), Integer))
        Me.Lb_To_x.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_To_x.Enabled = False
        Me.Lb_To_x.Location = New System.Drawing.Point(176, 168)
        Me.Lb_To_x.Name = "Lb_To_x"
        Me.Lb_To_x.Size = New System.Drawing.Size(88, 19)
        Me.Lb_To_x.TabIndex = 26
        Me.Lb_To_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm2_z
        '
        Me.Lb_Fm2_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm2_z.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm2_z.Enabled = False
        Me.Lb_Fm2_z.Location = New System.Drawing.Point(368, 88)
        Me.Lb_Fm2_z.Name = "Lb_Fm2_z"
        Me.Lb_Fm2_z.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm2_z.TabIndex = 32
        Me.Lb_Fm2_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm2_y
        '
        Me.Lb_Fm2_y.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm2_y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm2_y.Enabled = False
        Me.Lb_Fm2_y.Location = New System.Drawing.Point(272, 88)
        Me.Lb_Fm2_y.Name = "Lb_Fm2_y"
        Me.Lb_Fm2_y.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm2_y.TabIndex = 31
        Me.Lb_Fm2_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm2_x
        '
        Me.Lb_Fm2_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm2_x.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm2_x.Enabled = False
        Me.Lb_Fm2_x.Location = New System.Drawing.Point(176, 88)
        Me.Lb_Fm2_x.Name = "Lb_Fm2_x"
        Me.Lb_Fm2_x.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm2_x.TabIndex = 30
        Me.Lb_Fm2_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Cb_基点２
        '
        Me.Cb_基点２.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Cb_基点２.Location = New System.Drawing.Point(64, 88)
        Me.Cb_基点２.Name = "Cb_基点２"
        Me.Cb_基点２.Size = New System.Drawing.Size(104, 20)
        Me.Cb_基点２.TabIndex = 28
        '
        'Lb_Fm3_z
        '
        Me.Lb_Fm3_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm3_z.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm3_z.Enabled = False
        Me.Lb_Fm3_z.Location = New System.Drawing.Point(368, 112)
        Me.Lb_Fm3_z.Name = "Lb_Fm3_z"
        Me.Lb_Fm3_z.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm3_z.TabIndex = 44
        Me.Lb_Fm3_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm3_y
        '
        Me.Lb_Fm3_y.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm3_y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm3_y.Enabled = False
        Me.Lb_Fm3_y.Location = New System.Drawing.Point(272, 112)
        Me.Lb_Fm3_y.Name = "Lb_Fm3_y"
        Me.Lb_Fm3_y.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm3_y.TabIndex = 43
        Me.Lb_Fm3_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm3_x
        '
        Me.Lb_Fm3_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm3_x.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm3_x.Enabled = False
        Me.Lb_Fm3_x.Location = New System.Drawing.Point(176, 112)
        Me.Lb_Fm3_x.Name = "Lb_Fm3_x"
        Me.Lb_Fm3_x.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm3_x.TabIndex = 42
        Me.Lb_Fm3_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Cb_基点３
        '
        Me.Cb_基点３.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Cb_基点３.Location = New System.Drawing.Point(64, 112)
        Me.Cb_基点３.Name = "Cb_基点３"
        Me.Cb_基点３.Size = New System.Drawing.Size(104, 20)
        Me.Cb_基点３.TabIndex = 45
        '
        'GB_設定
        '
        Me.GB_設定.BackColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.GB_設定.Controls.Add(Me.Rb_直線)
        Me.GB_設定.Controls.Add(Me.Rb_直単)
        Me.GB_設定.Controls.Add(Me.Rb_単直)
        Me.GB_設定.Controls.Add(Me.Rb_単曲線)
        Me.GB_設定.Location = New System.Drawing.Point(0, 0)
        Me.GB_設定.Name = "GB_設定"
        Me.GB_設定.Size = New System.Drawing.Size(464, 32)
        Me.GB_設定.TabIndex = 51
        Me.GB_設定.TabStop = False
        '
        'Rb_直線
        '
        Me.Rb_直線.AutoCheck = False
        Me.Rb_直線.Location = New System.Drawing.Point(16, 8)
        Me.Rb_直線.Name = "Rb_直線"
        Me.Rb_直線.Size = New System.Drawing.Size(104, 19)
        Me.Rb_直線.TabIndex = 0
        Me.Rb_直線.Text = "直線"
        '
        'Rb_直単
        '
        Me.Rb_直単.AutoCheck = False
        Me.Rb_直単.Location = New System.Drawing.Point(240, 8)
        Me.Rb_直単.Name = "Rb_直単"
        Me.Rb_直単.Size = New System.Drawing.Size(104, 19)
        Me.Rb_直単.TabIndex = 2
        Me.Rb_直単.Text = "直線->単曲線"
        '
        'Rb_単直
        '
        Me.Rb_単直.AutoCheck = False
        Me.Rb_単直.Location = New System.Drawing.Point(352, 8)
        Me.Rb_単直.Name = "Rb_単直"
        Me.Rb_単直.Size = New System.Drawing.Size(104, 19)
        Me.Rb_単直.TabIndex = 3
        Me.Rb_単直.Text = "単曲線->直線"
        '
        'Rb_単曲線
        '
        Me.Rb_単曲線.AutoCheck = False
        Me.Rb_単曲線.Location = New System.Drawing.Point(128, 8)
        Me.Rb_単曲線.Name = "Rb_単曲線"
        Me.Rb_単曲線.Size = New System.Drawing.Size(104, 19)
        Me.Rb_単曲線.TabIndex = 1
        Me.Rb_単曲線.Text = "単曲線"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 19)
        Me.Label1.TabIndex = 52
        Me.Label1.Text = "基準点"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_基点１
        '
        Me.Bt_基点１.BackColor = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(254, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.Bt_基点１.Location = New System.Drawing.Point(8, 64)
        Me.Bt_基点１.Name = "Bt_基点１"
        Me.Bt_基点１.Size = New System.Drawing.Size(48, 20)
        Me.Bt_基点１.TabIndex = 53
        Me.Bt_基点１.Text = "基点１"
        '
        'Bt_基点２
        '
        Me.Bt_基点２.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Bt_基点２.Location = New System.Drawing.Point(8, 88)
        Me.Bt_基点２.Name = "Bt_基点２"
        Me.Bt_基点２.Size = New System.Drawing.Size(48, 20)
        Me.Bt_基点２.TabIndex = 54
        Me.Bt_基点２.Text = "基点２"
        '
        'Bt_基点３
        '
        Me.Bt_基点３.BackColor = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(254, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.Bt_基点３.Location = New System.Drawing.Point(8, 112)
        Me.Bt_基点３.Name = "Bt_基点３"
        Me.Bt_基点３.Size = New System.Drawing.Size(48, 20)
        Me.Bt_基点３.TabIndex = 55
        Me.Bt_基点３.Text = "基点３"
        '
        'Tb_距離
        '
        Me.Tb_距離.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tb_距離.Location = New System.Drawing.Point(64, 144)
        Me.Tb_距離.Name = "Tb_距離"
        Me.Tb_距離.Size = New System.Drawing.Size(56, 19)
        Me.Tb_距離.TabIndex = 56
        Me.Tb_距離.Text = ""
        Me.Tb_距離.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lb_距離
        '
        Me.Lb_距離.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_距離.Location = New System.Drawing.Point(0, 144)
        Me.Lb_距離.Name = "Lb_距離"
        Me.Lb_距離.Size = New System.Drawing.Size(64, 19)
        Me.Lb_距離.TabIndex = 57
        Me.Lb_距離.Text = "水平距離 : "
        Me.Lb_距離.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GB_基点
        '
        Me.GB_基点.Location = New System.Drawing.Point(0, 32)
        Me.GB_基点.Name = "GB_基点"
        Me.GB_基点.Size = New System.Drawing.Size(464, 104)
        Me.GB_基点.TabIndex = 58
        Me.GB_基点.TabStop = False
        '
        'Tb_斜距離
        '
        Me.Tb_斜距離.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tb_斜距離.Location = New System.Drawing.Point(176, 144)
        Me.Tb_斜距離.Name = "Tb_斜距離"
        Me.Tb_斜距離.Size = New System.Drawing.Size(56, 19)
        Me.Tb_斜距離.TabIndex = 59
        Me.Tb_斜距離.Text = ""
        Me.Tb_斜距離.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lb_斜距離
        '
        Me.Lb_斜距離.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_斜距離.Location = New System.Drawing.Point(120, 144)
        Me.Lb_斜距離.Name = "Lb_斜距離"
        Me.Lb_斜距離.Size = New System.Drawing.Size(56, 19)
        Me.Lb_斜距離.TabIndex = 60
        Me.Lb_斜距離.Text = "斜距離 : "
        Me.Lb_斜距離.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tb_to_z
        '
        Me.Tb_to_z.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tb_to_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Tb_to_z.Location = New System.Drawing.Point(368, 168)
        Me.Tb_to_z.Name = "Tb_to_z"
        Me.Tb_to_z.Size = New System.Drawing.Size(88, 19)
        Me.Tb_to_z.TabIndex = 61
        Me.Tb_to_z.Text = ""
        Me.Tb_to_z.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Bt_クリア
        '
        Me.Bt_クリア.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_クリア.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Bt_クリア.Location = New System.Drawing.Point(176, 192)
        Me.Bt_クリア.Name = "Bt_クリア"
        Me.Bt_クリア.Size = New System.Drawing.Size(88, 24)
        Me.Bt_クリア.TabIndex = 62
        Me.Bt_クリア.Text = "クリア"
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
        Me.Lb_Msg.Size = New System.Drawing.Size(464, 224)
        Me.Lb_Msg.TabIndex = 63
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RB_Verti
        '
        Me.RB_Verti.AutoCheck = False
        Me.RB_Verti.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.RB_Verti.Location = New System.Drawing.Point(0, 192)
        Me.RB_Verti.Name = "RB_Verti"
        Me.RB_Verti.Size = New System.Drawing.Size(72, 24)
        Me.RB_Verti.TabIndex = 64
        Me.RB_Verti.Text = "縦断緩和"
        '
        '既知点から新点
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(464, 222)
        Me.Controls.Add(Me.RB_Verti)
        Me.Controls.Add(Me.Tb_to_z)
        Me.Controls.Add(Me.Tb_斜距離)
        Me.Controls.Add(Me.Tb_距離)
        Me.Controls.Add(Me.Tb_比高)
        Me.Controls.Add(Me.Bt_クリア)
        Me.Controls.Add(Me.Lb_斜距離)
        Me.Controls.Add(Me.Lb_距離)
        Me.Controls.Add(Me.Bt_基点３)
        Me.Controls.Add(Me.Bt_基点２)
        Me.Controls.Add(Me.Bt_基点１)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GB_設定)
        Me.Controls.Add(Me.Cb_基点３)
        Me.Controls.Add(Me.Lb_Fm3_z)
        Me.Controls.Add(Me.Lb_Fm3_y)
        Me.Controls.Add(Me.Lb_Fm3_x)
        Me.Controls.Add(Me.Lb_Fm2_z)
        Me.Controls.Add(Me.Lb_Fm2_y)
        Me.Controls.Add(Me.Lb_Fm2_x)
        Me.Controls.Add(Me.Cb_基点２)
        Me.Controls.Add(Me.Lb_To_y)
        Me.Controls.Add(Me.Lb_To_x)
        Me.Controls.Add(Me.Lb_Fm1_z)
        Me.Controls.Add(Me.Lb_Fm1_y)
        Me.Controls.Add(Me.Lb_Fm1_x)
        Me.Controls.Add(Me.Cb_求点)
        Me.Controls.Add(Me.Cb_基点１)
        Me.Controls.Add(Me.Lb_測点)
        Me.Controls.Add(Me.Bt_新取込み)
        Me.Controls.Add(Me.Bt_上取込み)
        Me.Controls.Add(Me.Bt_中止)
        Me.Controls.Add(Me.Lb_比高)
        Me.Controls.Add(Me.Lb_z)
        Me.Controls.Add(Me.Lb_y)
        Me.Controls.Add(Me.Lb_x)
        Me.Controls.Add(Me.Lb_求点)
        Me.Controls.Add(Me.GB_基点)
        Me.Controls.Add(Me.Lb_Msg)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(472, 256)
        Me.Name = "既知点から新点"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "既知点から新点"
        Me.GB_設定.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
