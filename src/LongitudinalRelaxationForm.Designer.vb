Partial Class LongitudinalRelaxationForm
    Inherits CommonForm

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    Friend WithEvents Lb_求点 As System.Windows.Forms.Label
    Friend WithEvents XLabel As System.Windows.Forms.Label
    Friend WithEvents YLabel As System.Windows.Forms.Label
    Friend WithEvents ZLabel As System.Windows.Forms.Label
    Friend WithEvents Tb_比高 As System.Windows.Forms.TextBox
    Friend WithEvents Lb_比高 As System.Windows.Forms.Label
    Friend WithEvents Bt_中止 As System.Windows.Forms.Button
    Friend WithEvents Bt_上取込み As System.Windows.Forms.Button
    Friend WithEvents Bt_新取込み As System.Windows.Forms.Button
    Friend WithEvents Cb_求点 As System.Windows.Forms.ComboBox
    Friend WithEvents Lb_測点 As System.Windows.Forms.Label
    Friend WithEvents ToYLabel As System.Windows.Forms.Label
    Friend WithEvents ToXLabel As System.Windows.Forms.Label
    Friend WithEvents ToZLabel As System.Windows.Forms.Label
    Friend WithEvents Lb_基点1 As System.Windows.Forms.Label
    Friend WithEvents BasePoint1Combo As System.Windows.Forms.ComboBox
    Friend WithEvents BasePoint1XLabel As System.Windows.Forms.Label
    Friend WithEvents BasePoint1YLabel As System.Windows.Forms.Label
    Friend WithEvents BasePoint1ZLabel As System.Windows.Forms.Label
    Friend WithEvents BasePoint2ZLabel As System.Windows.Forms.Label
    Friend WithEvents BasePoint2YLabel As System.Windows.Forms.Label
    Friend WithEvents BasePoint2XLabel As System.Windows.Forms.Label
    Friend WithEvents BasePoint2Combo As System.Windows.Forms.ComboBox
    Friend WithEvents BasePoint2Label As System.Windows.Forms.Label
    Friend WithEvents BasePoint3ZLabel As System.Windows.Forms.Label
    Friend WithEvents BasePoint3YLabel As System.Windows.Forms.Label
    Friend WithEvents BasePoint3XLabel As System.Windows.Forms.Label
    Friend WithEvents BasePoint3Label As System.Windows.Forms.Label
    Friend WithEvents BasePoint3Combo As System.Windows.Forms.ComboBox
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label
    Friend WithEvents GB_設定 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_直線 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_直単 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_単直 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_単曲線 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_曲単曲線 As System.Windows.Forms.RadioButton

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Lb_基点1 = New System.Windows.Forms.Label
        Me.Lb_求点 = New System.Windows.Forms.Label
        Me.XLabel = New System.Windows.Forms.Label
        Me.YLabel = New System.Windows.Forms.Label
        Me.ZLabel = New System.Windows.Forms.Label
        Me.Tb_比高 = New System.Windows.Forms.TextBox
        Me.Lb_比高 = New System.Windows.Forms.Label
        Me.Bt_中止 = New System.Windows.Forms.Button
        Me.Bt_上取込み = New System.Windows.Forms.Button
        Me.Bt_新取込み = New System.Windows.Forms.Button
        Me.Lb_測点 = New System.Windows.Forms.Label
        Me.BasePoint1Combo = New System.Windows.Forms.ComboBox
        Me.Cb_求点 = New System.Windows.Forms.ComboBox
        Me.BasePoint1XLabel = New System.Windows.Forms.Label
        Me.BasePoint1YLabel = New System.Windows.Forms.Label
        Me.BasePoint1ZLabel = New System.Windows.Forms.Label
        Me.ToYLabel = New System.Windows.Forms.Label
        Me.ToXLabel = New System.Windows.Forms.Label
        Me.BasePoint2ZLabel = New System.Windows.Forms.Label
        Me.BasePoint2YLabel = New System.Windows.Forms.Label
        Me.BasePoint2XLabel = New System.Windows.Forms.Label
        Me.BasePoint2Combo = New System.Windows.Forms.ComboBox
        Me.BasePoint2Label = New System.Windows.Forms.Label
        Me.ToZLabel = New System.Windows.Forms.Label
        Me.BasePoint3ZLabel = New System.Windows.Forms.Label
        Me.BasePoint3YLabel = New System.Windows.Forms.Label
        Me.BasePoint3XLabel = New System.Windows.Forms.Label
        Me.BasePoint3Label = New System.Windows.Forms.Label
        Me.BasePoint3Combo = New System.Windows.Forms.ComboBox
        Me.CancelButton = New System.Windows.Forms.Button
        Me.Lb_Msg = New System.Windows.Forms.Label
        Me.GB_設定 = New System.Windows.Forms.GroupBox
        Me.Rb_曲単曲線 = New System.Windows.Forms.RadioButton
        Me.Rb_直線 = New System.Windows.Forms.RadioButton
        Me.Rb_直単 = New System.Windows.Forms.RadioButton
        Me.Rb_単直 = New System.Windows.Forms.RadioButton
        Me.Rb_単曲線 = New System.Windows.Forms.RadioButton
        Me.GB_設定.SuspendLayout()
        Me.SuspendLayout()
        '
        'Lb_基点1
        '
        Me.Lb_基点1.Location = New System.Drawing.Point(0, 56)
        Me.Lb_基点1.Name = "Lb_基点1"
        Me.Lb_基点1.Size = New System.Drawing.Size(48, 19)
        Me.Lb_基点1.TabIndex = 18
        Me.Lb_基点1.Text = "基点１ : "
        Me.Lb_基点1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_求点
        '
        Me.Lb_求点.Location = New System.Drawing.Point(0, 128)
        Me.Lb_求点.Name = "Lb_求点"
        Me.Lb_求点.Size = New System.Drawing.Size(48, 19)
        Me.Lb_求点.TabIndex = 19
        Me.Lb_求点.Text = "求点   : "
        Me.Lb_求点.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'XLabel
        '
        Me.XLabel.Location = New System.Drawing.Point(184, 32)
        Me.XLabel.Name = "Lb_x"
        Me.XLabel.Size = New System.Drawing.Size(40, 19)
        Me.XLabel.TabIndex = 15
        Me.XLabel.Text = "x"
        Me.XLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'YLabel
        '
        Me.YLabel.Location = New System.Drawing.Point(280, 32)
        Me.YLabel.Name = "Lb_y"
        Me.YLabel.Size = New System.Drawing.Size(40, 19)
        Me.YLabel.TabIndex = 16
        Me.YLabel.Text = "y"
        Me.YLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ZLabel
        '
        Me.ZLabel.Location = New System.Drawing.Point(376, 32)
        Me.ZLabel.Name = "Lb_z"
        Me.ZLabel.Size = New System.Drawing.Size(40, 19)
        Me.ZLabel.TabIndex = 17
        Me.ZLabel.Text = "z"
        Me.ZLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tb_比高
        '
        Me.Tb_比高.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tb_比高.Location = New System.Drawing.Point(56, 152)
        Me.Tb_比高.Name = "Tb_比高"
        Me.Tb_比高.Size = New System.Drawing.Size(48, 19)
        Me.Tb_比高.TabIndex = 1
        Me.Tb_比高.Text = ""
        Me.Tb_比高.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lb_比高
        '
        Me.Lb_比高.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_比高.Location = New System.Drawing.Point(0, 152)
        Me.Lb_比高.Name = "Lb_比高"
        Me.Lb_比高.Size = New System.Drawing.Size(56, 19)
        Me.Lb_比高.TabIndex = 22
        Me.Lb_比高.Text = "オフセット : "
        Me.Lb_比高.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_中止
        '
        Me.Bt_中止.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_中止.Location = New System.Drawing.Point(112, 152)
        Me.Bt_中止.Name = "Bt_中止"
        Me.Bt_中止.Size = New System.Drawing.Size(64, 24)
        Me.Bt_中止.TabIndex = 4
        Me.Bt_中止.Text = "中止"
        '
        'Bt_上取込み
        '
        Me.Bt_上取込み.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_上取込み.Location = New System.Drawing.Point(256, 152)
        Me.Bt_上取込み.Name = "Bt_上取込み"
        Me.Bt_上取込み.Size = New System.Drawing.Size(88, 24)
        Me.Bt_上取込み.TabIndex = 3
        Me.Bt_上取込み.Text = "上書取り込み"
        '
        'Bt_新取込み
        '
        Me.Bt_新取込み.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_新取込み.Location = New System.Drawing.Point(352, 152)
        Me.Bt_新取込み.Name = "Bt_新取込み"
        Me.Bt_新取込み.Size = New System.Drawing.Size(88, 24)
        Me.Bt_新取込み.TabIndex = 2
        Me.Bt_新取込み.Text = "新規取り込み"
        '
        'Lb_測点
        '
        Me.Lb_測点.Location = New System.Drawing.Point(72, 32)
        Me.Lb_測点.Name = "Lb_測点"
        Me.Lb_測点.Size = New System.Drawing.Size(40, 19)
        Me.Lb_測点.TabIndex = 14
        Me.Lb_測点.Text = "測点"
        Me.Lb_測点.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BasePoint1Combo
        '
        Me.BasePoint1Combo.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(255, Byte), CType(255, Byte))
        Me.BasePoint1Combo.Location = New System.Drawing.Point(48, 56)
        Me.BasePoint1Combo.Name = "Cb_基点１"
        Me.BasePoint1Combo.Size = New System.Drawing.Size(104, 20)
        Me.BasePoint1Combo.TabIndex = 6
        '
        'Cb_求点
        '
        Me.Cb_求点.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(255, Byte))
        Me.Cb_求点.Location = New System.Drawing.Point(48, 128)
        Me.Cb_求点.Name = "Cb_求点"
        Me.Cb_求点.Size = New System.Drawing.Size(104, 20)
        Me.Cb_求点.TabIndex = 10
        '
        'BasePoint1XLabel
        '
        Me.BasePoint1XLabel.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.BasePoint1XLabel.Enabled = False
        Me.BasePoint1XLabel.Location = New System.Drawing.Point(160, 56)
        Me.BasePoint1XLabel.Name = "Lb_Fm1_x"
        Me.BasePoint1XLabel.Size = New System.Drawing.Size(88, 19)
        Me.BasePoint1XLabel.TabIndex = 23
        Me.BasePoint1XLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BasePoint1YLabel
        '
        Me.BasePoint1YLabel.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.BasePoint1YLabel.Enabled = False
        Me.BasePoint1YLabel.Location = New System.Drawing.Point(256, 56)
        Me.BasePoint1YLabel.Name = "Lb_Fm1_y"
        Me.BasePoint1YLabel.Size = New System.Drawing.Size(88, 19)
        Me.BasePoint1YLabel.TabIndex = 24
        Me.BasePoint1YLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BasePoint1ZLabel
        '
        Me.BasePoint1ZLabel.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.BasePoint1ZLabel.Enabled = False
        Me.BasePoint1ZLabel.Location = New System.Drawing.Point(352, 56)
        Me.BasePoint1ZLabel.Name = "Lb_Fm1_z"
        Me.BasePoint1ZLabel.Size = New System.Drawing.Size(88, 19)
        Me.BasePoint1ZLabel.TabIndex = 25
        Me.BasePoint1ZLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ToYLabel
        '
        Me.ToYLabel.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.ToYLabel.Enabled = False
        Me.ToYLabel.Location = New System.Drawing.Point(256, 128)
        Me.ToYLabel.Name = "Lb_To_y"
        Me.ToYLabel.Size = New System.Drawing.Size(88, 19)
        Me.ToYLabel.TabIndex = 27
        Me.ToYLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ToXLabel
        '
        Me.ToXLabel.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.ToXLabel.Enabled = False
        Me.ToXLabel.Location = New System.Drawing.Point(160, 128)
        Me.ToXLabel.Name = "Lb_To_x"
        Me.ToXLabel.Size = New System.Drawing.Size(88, 19)
        Me.ToXLabel.TabIndex = 26
        Me.ToXLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BasePoint2ZLabel
        '
        Me.BasePoint2ZLabel.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.BasePoint2ZLabel.Enabled = False
        Me.BasePoint2ZLabel.Location = New System.Drawing.Point(352, 80)
        Me.BasePoint2ZLabel.Name = "Lb_Fm2_z"
        Me.BasePoint2ZLabel.Size = New System.Drawing.Size(88, 19)
        Me.BasePoint2ZLabel.TabIndex = 32
        Me.BasePoint2ZLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BasePoint2YLabel
        '
        Me.BasePoint2YLabel.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.BasePoint2YLabel.Enabled = False
        Me.BasePoint2YLabel.Location = New System.Drawing.Point(256, 80)
        Me.BasePoint2YLabel.Name = "Lb_Fm2_y"
        Me.BasePoint2YLabel.Size = New System.Drawing.Size(88, 19)
        Me.BasePoint2YLabel.TabIndex = 31
        Me.BasePoint2YLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BasePoint2XLabel
        '
        Me.BasePoint2XLabel.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.BasePoint2XLabel.Enabled = False
        Me.BasePoint2XLabel.Location = New System.Drawing.Point(160, 80)
        Me.BasePoint2XLabel.Name = "Lb_Fm2_x"
        Me.BasePoint2XLabel.Size = New System.Drawing.Size(88, 19)
        Me.BasePoint2XLabel.TabIndex = 30
        Me.BasePoint2XLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BasePoint2Combo
        '
        Me.BasePoint2Combo.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(255, Byte), CType(255, Byte))
        Me.BasePoint2Combo.Location = New System.Drawing.Point(48, 80)
        Me.BasePoint2Combo.Name = "Cb_基点２"
        Me.BasePoint2Combo.Size = New System.Drawing.Size(104, 20)
        Me.BasePoint2Combo.TabIndex = 28
        '
        'BasePoint2Label
        '
        Me.BasePoint2Label.Location = New System.Drawing.Point(0, 80)
        Me.BasePoint2Label.Name = "Lb_基点２"
        Me.BasePoint2Label.Size = New System.Drawing.Size(48, 19)
        Me.BasePoint2Label.TabIndex = 29
        Me.BasePoint2Label.Text = "基点２ : "
        Me.BasePoint2Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ToZLabel
        '
        Me.ToZLabel.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(192, Byte))
        Me.ToZLabel.Enabled = False
        Me.ToZLabel.Location = New System.Drawing.Point(352, 128)
        Me.ToZLabel.Name = "Lb_To_z"
        Me.ToZLabel.Size = New System.Drawing.Size(88, 19)
        Me.ToZLabel.TabIndex = 39
        Me.ToZLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BasePoint3ZLabel
        '
        Me.BasePoint3ZLabel.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.BasePoint3ZLabel.Enabled = False
        Me.BasePoint3ZLabel.Location = New System.Drawing.Point(352, 104)
        Me.BasePoint3ZLabel.Name = "Lb_Fm3_z"
        Me.BasePoint3ZLabel.Size = New System.Drawing.Size(88, 19)
        Me.BasePoint3ZLabel.TabIndex = 44
        Me.BasePoint3ZLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BasePoint3YLabel
        '
        Me.BasePoint3YLabel.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.BasePoint3YLabel.Enabled = False
        Me.BasePoint3YLabel.Location = New System.Drawing.Point(256, 104)
        Me.BasePoint3YLabel.Name = "Lb_Fm3_y"
        Me.BasePoint3YLabel.Size = New System.Drawing.Size(88, 19)
        Me.BasePoint3YLabel.TabIndex = 43
        Me.BasePoint3YLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BasePoint3XLabel
        '
        Me.BasePoint3XLabel.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.BasePoint3XLabel.Enabled = False
        Me.BasePoint3XLabel.Location = New System.Drawing.Point(160, 104)
        Me.BasePoint3XLabel.Name = "Lb_Fm3_x"
        Me.BasePoint3XLabel.Size = New System.Drawing.Size(88, 19)
        Me.BasePoint3XLabel.TabIndex = 42
        Me.BasePoint3XLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BasePoint3Label
        '
        Me.BasePoint3Label.Location = New System.Drawing.Point(0, 104)
        Me.BasePoint3Label.Name = "Lb_基点３"
        Me.BasePoint3Label.Size = New System.Drawing.Size(48, 19)
        Me.BasePoint3Label.TabIndex = 41
        Me.BasePoint3Label.Text = "基点３ : "
        Me.BasePoint3Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BasePoint3Combo
        '
        Me.BasePoint3Combo.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(255, Byte), CType(255, Byte))
        Me.BasePoint3Combo.Location = New System.Drawing.Point(48, 104)
        Me.BasePoint3Combo.Name = "Cb_基点３"
        Me.BasePoint3Combo.Size = New System.Drawing.Size(104, 20)
        Me.BasePoint3Combo.TabIndex = 45
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
        Me.CancelButton.Location = New System.Drawing.Point(184, 152)
        Me.CancelButton.Name = "Bt_NG"
        Me.CancelButton.Size = New System.Drawing.Size(64, 24)
        Me.CancelButton.TabIndex = 46
        Me.CancelButton.Text = "キャンセル"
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
        Me.Lb_Msg.Size = New System.Drawing.Size(448, 184)
        Me.Lb_Msg.TabIndex = 47
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GB_設定
        '
        Me.GB_設定.BackColor = System.Drawing.Color.FromArgb(CType(196, Byte), CType(255, Byte), CType(241, Byte))
        Me.GB_設定.Controls.Add(Me.Rb_曲単曲線)
        Me.GB_設定.Controls.Add(Me.Rb_直線)
        Me.GB_設定.Controls.Add(Me.Rb_直単)
        Me.GB_設定.Controls.Add(Me.Rb_単直)
        Me.GB_設定.Controls.Add(Me.Rb_単曲線)
        Me.GB_設定.Location = New System.Drawing.Point(0, 0)
        Me.GB_設定.Name = "GB_設定"
        Me.GB_設定.Size = New System.Drawing.Size(448, 32)
        Me.GB_設定.TabIndex = 53
        Me.GB_設定.TabStop = False
        '
        'Rb_曲単曲線
        '
        Me.Rb_曲単曲線.AutoCheck = False
        Me.Rb_曲単曲線.Checked = True
        Me.Rb_曲単曲線.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Rb_曲単曲線.Location = New System.Drawing.Point(56, 7)
        Me.Rb_曲単曲線.Name = "Rb_曲単曲線"
        Me.Rb_曲単曲線.Size = New System.Drawing.Size(96, 19)
        Me.Rb_曲単曲線.TabIndex = 4
        Me.Rb_曲単曲線.Text = "曲線->単曲線"
        '
        'Rb_直線
        '
        Me.Rb_直線.AutoCheck = False
        Me.Rb_直線.BackColor = System.Drawing.Color.FromArgb(CType(196, Byte), CType(255, Byte), CType(241, Byte))
        Me.Rb_直線.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Rb_直線.Location = New System.Drawing.Point(8, 8)
        Me.Rb_直線.Name = "Rb_直線"
        Me.Rb_直線.Size = New System.Drawing.Size(48, 19)
        Me.Rb_直線.TabIndex = 0
        Me.Rb_直線.Text = "直線"
        '
        'Rb_直単
        '
        Me.Rb_直単.AutoCheck = False
        Me.Rb_直単.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Rb_直単.Location = New System.Drawing.Point(248, 8)
        Me.Rb_直単.Name = "Rb_直単"
        Me.Rb_直単.Size = New System.Drawing.Size(96, 19)
        Me.Rb_直単.TabIndex = 2
        Me.Rb_直単.Text = "直線->単曲線"
        '
        'Rb_単直
        '
        Me.Rb_単直.AutoCheck = False
        Me.Rb_単直.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Rb_単直.Location = New System.Drawing.Point(344, 8)
        Me.Rb_単直.Name = "Rb_単直"
        Me.Rb_単直.Size = New System.Drawing.Size(96, 19)
        Me.Rb_単直.TabIndex = 3
        Me.Rb_単直.Text = "単曲線->直線"
        '
        'Rb_単曲線
        '
        Me.Rb_単曲線.AutoCheck = False
        Me.Rb_単曲線.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Rb_単曲線.Location = New System.Drawing.Point(152, 8)
        Me.Rb_単曲線.Name = "Rb_単曲線"
        Me.Rb_単曲線.Size = New System.Drawing.Size(96, 19)
        Me.Rb_単曲線.TabIndex = 1
        Me.Rb_単曲線.Text = "単曲線->曲線"
        '
        'LongitudinalRelaxationForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(448, 182)
        Me.Controls.Add(Me.GB_設定)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.BasePoint3Combo)
        Me.Controls.Add(Me.BasePoint3ZLabel)
        Me.Controls.Add(Me.BasePoint3YLabel)
        Me.Controls.Add(Me.BasePoint3XLabel)
        Me.Controls.Add(Me.BasePoint3Label)
        Me.Controls.Add(Me.ToZLabel)
        Me.Controls.Add(Me.Tb_比高)
        Me.Controls.Add(Me.BasePoint2ZLabel)
        Me.Controls.Add(Me.BasePoint2YLabel)
        Me.Controls.Add(Me.BasePoint2XLabel)
        Me.Controls.Add(Me.BasePoint2Combo)
        Me.Controls.Add(Me.BasePoint2Label)
        Me.Controls.Add(Me.ToYLabel)
        Me.Controls.Add(Me.ToXLabel)
        Me.Controls.Add(Me.BasePoint1ZLabel)
        Me.Controls.Add(Me.BasePoint1YLabel)
        Me.Controls.Add(Me.BasePoint1XLabel)
        Me.Controls.Add(Me.Cb_求点)
        Me.Controls.Add(Me.BasePoint1Combo)
        Me.Controls.Add(Me.Lb_測点)
        Me.Controls.Add(Me.Bt_新取込み)
        Me.Controls.Add(Me.Bt_上取込み)
        Me.Controls.Add(Me.Bt_中止)
        Me.Controls.Add(Me.Lb_比高)
        Me.Controls.Add(Me.ZLabel)
        Me.Controls.Add(Me.YLabel)
        Me.Controls.Add(Me.XLabel)
        Me.Controls.Add(Me.Lb_求点)
        Me.Controls.Add(Me.Lb_基点1)
        Me.Controls.Add(Me.Lb_Msg)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(456, 216)
        Me.Name = "_３点から座標_縦断緩和"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "_３点から座標_縦断緩和"
        Me.GB_設定.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
