<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class 断面から座標計算
    Inherits CommonForm

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Lb_求点 As System.Windows.Forms.Label
    Friend WithEvents Lb_x As System.Windows.Forms.Label
    Friend WithEvents Lb_y As System.Windows.Forms.Label
    Friend WithEvents Lb_z As System.Windows.Forms.Label
    Friend WithEvents Tb_比高 As System.Windows.Forms.TextBox
    Friend WithEvents Lb_比高 As System.Windows.Forms.Label
    Friend WithEvents Bt_中止 As System.Windows.Forms.Button
    Friend WithEvents Bt_新取込み As System.Windows.Forms.Button
    Friend WithEvents Cb_求点 As System.Windows.Forms.ComboBox
    Friend WithEvents Lb_測点 As System.Windows.Forms.Label
    Friend WithEvents Lb_To_y As System.Windows.Forms.Label
    Friend WithEvents Lb_To_x As System.Windows.Forms.Label
    Friend WithEvents Lb_基点1 As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm1_x As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm1_y As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm1_z As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm2_z As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm2_y As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm2_x As System.Windows.Forms.Label
    Friend WithEvents Lb_To_z As System.Windows.Forms.Label
    Friend WithEvents Lb_基点２ As System.Windows.Forms.Label
    Friend WithEvents Lb_CADZ As System.Windows.Forms.Label
    Friend WithEvents Lb_CADZ1 As System.Windows.Forms.Label
    Friend WithEvents Lb_CADZ2 As System.Windows.Forms.Label
    Friend WithEvents Lb_CAD_to As System.Windows.Forms.Label
    Friend WithEvents Bt_クリア As System.Windows.Forms.Button
    Friend WithEvents Cb_基点１ As System.Windows.Forms.ComboBox
    Friend WithEvents Cb_基点２ As System.Windows.Forms.ComboBox
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Lb_基点1 = New System.Windows.Forms.Label()
        Me.Lb_求点 = New System.Windows.Forms.Label()
        Me.Lb_x = New System.Windows.Forms.Label()
        Me.Lb_y = New System.Windows.Forms.Label()
        Me.Lb_z = New System.Windows.Forms.Label()
        Me.Tb_比高 = New System.Windows.Forms.TextBox()
        Me.Lb_比高 = New System.Windows.Forms.Label()
        Me.Bt_中止 = New System.Windows.Forms.Button()
        Me.Bt_新取込み = New System.Windows.Forms.Button()
        Me.Lb_測点 = New System.Windows.Forms.Label()
        Me.Cb_求点 = New System.Windows.Forms.ComboBox()
        Me.Lb_Fm1_x = New System.Windows.Forms.Label()
        Me.Lb_Fm1_y = New System.Windows.Forms.Label()
        Me.Lb_Fm1_z = New System.Windows.Forms.Label()
        Me.Lb_To_y = New System.Windows.Forms.Label()
        Me.Lb_To_x = New System.Windows.Forms.Label()
        Me.Lb_Fm2_z = New System.Windows.Forms.Label()
        Me.Lb_Fm2_y = New System.Windows.Forms.Label()
        Me.Lb_Fm2_x = New System.Windows.Forms.Label()
        Me.Lb_基点２ = New System.Windows.Forms.Label()
        Me.Lb_To_z = New System.Windows.Forms.Label()
        Me.Lb_CADZ = New System.Windows.Forms.Label()
        Me.Lb_CADZ1 = New System.Windows.Forms.Label()
        Me.Lb_CADZ2 = New System.Windows.Forms.Label()
        Me.Lb_CAD_to = New System.Windows.Forms.Label()
        Me.Bt_クリア = New System.Windows.Forms.Button()
        Me.Lb_Msg = New System.Windows.Forms.Label()
        Me.Cb_基点１ = New System.Windows.Forms.ComboBox()
        Me.Cb_基点２ = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'Lb_基点1
        '
        Me.Lb_基点1.Location = New System.Drawing.Point(8, 32)
        Me.Lb_基点1.Name = "Lb_基点1"
        Me.Lb_基点1.Size = New System.Drawing.Size(48, 19)
        Me.Lb_基点1.TabIndex = 18
        Me.Lb_基点1.Text = "基点１ : "
        Me.Lb_基点1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_求点
        '
        Me.Lb_求点.Location = New System.Drawing.Point(8, 80)
        Me.Lb_求点.Name = "Lb_求点"
        Me.Lb_求点.Size = New System.Drawing.Size(48, 19)
        Me.Lb_求点.TabIndex = 19
        Me.Lb_求点.Text = "求点   : "
        Me.Lb_求点.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_x
        '
        Me.Lb_x.Location = New System.Drawing.Point(320, 8)
        Me.Lb_x.Name = "Lb_x"
        Me.Lb_x.Size = New System.Drawing.Size(40, 19)
        Me.Lb_x.TabIndex = 15
        Me.Lb_x.Text = "x"
        Me.Lb_x.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_y
        '
        Me.Lb_y.Location = New System.Drawing.Point(416, 8)
        Me.Lb_y.Name = "Lb_y"
        Me.Lb_y.Size = New System.Drawing.Size(40, 19)
        Me.Lb_y.TabIndex = 16
        Me.Lb_y.Text = "y"
        Me.Lb_y.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_z
        '
        Me.Lb_z.Location = New System.Drawing.Point(512, 8)
        Me.Lb_z.Name = "Lb_z"
        Me.Lb_z.Size = New System.Drawing.Size(40, 19)
        Me.Lb_z.TabIndex = 17
        Me.Lb_z.Text = "z"
        Me.Lb_z.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tb_比高
        '
        Me.Tb_比高.Location = New System.Drawing.Point(120, 104)
        Me.Tb_比高.Name = "Tb_比高"
        Me.Tb_比高.Size = New System.Drawing.Size(56, 19)
        Me.Tb_比高.TabIndex = 3
        Me.Tb_比高.Text = "0"
        Me.Tb_比高.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lb_比高
        '
        Me.Lb_比高.Location = New System.Drawing.Point(64, 104)
        Me.Lb_比高.Name = "Lb_比高"
        Me.Lb_比高.Size = New System.Drawing.Size(56, 19)
        Me.Lb_比高.TabIndex = 22
        Me.Lb_比高.Text = "オフセット : "
        Me.Lb_比高.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_中止
        '
        Me.Bt_中止.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_中止.Location = New System.Drawing.Point(296, 104)
        Me.Bt_中止.Name = "Bt_中止"
        Me.Bt_中止.Size = New System.Drawing.Size(88, 24)
        Me.Bt_中止.TabIndex = 6
        Me.Bt_中止.Text = "中止"
        '
        'Bt_新取込み
        '
        Me.Bt_新取込み.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_新取込み.Location = New System.Drawing.Point(488, 104)
        Me.Bt_新取込み.Name = "Bt_新取込み"
        Me.Bt_新取込み.Size = New System.Drawing.Size(88, 24)
        Me.Bt_新取込み.TabIndex = 4
        Me.Bt_新取込み.Text = "取り込み"
        '
        'Lb_測点
        '
        Me.Lb_測点.Location = New System.Drawing.Point(208, 8)
        Me.Lb_測点.Name = "Lb_測点"
        Me.Lb_測点.Size = New System.Drawing.Size(40, 19)
        Me.Lb_測点.TabIndex = 14
        Me.Lb_測点.Text = "測点"
        Me.Lb_測点.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Cb_求点
        '
        Me.Cb_求点.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Cb_求点.Location = New System.Drawing.Point(184, 80)
        Me.Cb_求点.Name = "Cb_求点"
        Me.Cb_求点.Size = New System.Drawing.Size(104, 20)
        Me.Cb_求点.TabIndex = 2
        '
        'Lb_Fm1_x
        '
        Me.Lb_Fm1_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm1_x.Enabled = False
        Me.Lb_Fm1_x.Location = New System.Drawing.Point(296, 32)
        Me.Lb_Fm1_x.Name = "Lb_Fm1_x"
        Me.Lb_Fm1_x.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm1_x.TabIndex = 23
        Me.Lb_Fm1_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm1_y
        '
        Me.Lb_Fm1_y.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm1_y.Enabled = False
        Me.Lb_Fm1_y.Location = New System.Drawing.Point(392, 32)
        Me.Lb_Fm1_y.Name = "Lb_Fm1_y"
        Me.Lb_Fm1_y.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm1_y.TabIndex = 24
        Me.Lb_Fm1_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm1_z
        '
        Me.Lb_Fm1_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm1_z.Enabled = False
        Me.Lb_Fm1_z.Location = New System.Drawing.Point(488, 32)
        Me.Lb_Fm1_z.Name = "Lb_Fm1_z"
        Me.Lb_Fm1_z.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm1_z.TabIndex = 25
        Me.Lb_Fm1_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_To_y
        '
        Me.Lb_To_y.BackColor = System.Drawing.Color.FromArgb(CType(CType(173, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.Lb_To_y.Enabled = False
        Me.Lb_To_y.Location = New System.Drawing.Point(392, 80)
        Me.Lb_To_y.Name = "Lb_To_y"
        Me.Lb_To_y.Size = New System.Drawing.Size(88, 19)
        Me.Lb_To_y.TabIndex = 27
        Me.Lb_To_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_To_x
        '
        Me.Lb_To_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(173, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.Lb_To_x.Enabled = False
        Me.Lb_To_x.Location = New System.Drawing.Point(296, 80)
        Me.Lb_To_x.Name = "Lb_To_x"
        Me.Lb_To_x.Size = New System.Drawing.Size(88, 19)
        Me.Lb_To_x.TabIndex = 26
        Me.Lb_To_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm2_z
        '
        Me.Lb_Fm2_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm2_z.Enabled = False
        Me.Lb_Fm2_z.Location = New System.Drawing.Point(488, 56)
        Me.Lb_Fm2_z.Name = "Lb_Fm2_z"
        Me.Lb_Fm2_z.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm2_z.TabIndex = 32
        Me.Lb_Fm2_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm2_y
        '
        Me.Lb_Fm2_y.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm2_y.Enabled = False
        Me.Lb_Fm2_y.Location = New System.Drawing.Point(392, 56)
        Me.Lb_Fm2_y.Name = "Lb_Fm2_y"
        Me.Lb_Fm2_y.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm2_y.TabIndex = 31
        Me.Lb_Fm2_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm2_x
        '
        Me.Lb_Fm2_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm2_x.Enabled = False
        Me.Lb_Fm2_x.Location = New System.Drawing.Point(296, 56)
        Me.Lb_Fm2_x.Name = "Lb_Fm2_x"
        Me.Lb_Fm2_x.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm2_x.TabIndex = 30
        Me.Lb_Fm2_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_基点２
        '
        Me.Lb_基点２.Location = New System.Drawing.Point(8, 56)
        Me.Lb_基点２.Name = "Lb_基点２"
        Me.Lb_基点２.Size = New System.Drawing.Size(48, 19)
        Me.Lb_基点２.TabIndex = 29
        Me.Lb_基点２.Text = "基点２ : "
        Me.Lb_基点２.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_To_z
        '
        Me.Lb_To_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(173, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.Lb_To_z.Enabled = False
        Me.Lb_To_z.Location = New System.Drawing.Point(488, 80)
        Me.Lb_To_z.Name = "Lb_To_z"
        Me.Lb_To_z.Size = New System.Drawing.Size(88, 19)
        Me.Lb_To_z.TabIndex = 33
        Me.Lb_To_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_CADZ
        '
        Me.Lb_CADZ.Location = New System.Drawing.Point(80, 8)
        Me.Lb_CADZ.Name = "Lb_CADZ"
        Me.Lb_CADZ.Size = New System.Drawing.Size(64, 19)
        Me.Lb_CADZ.TabIndex = 36
        Me.Lb_CADZ.Text = "CAD座標"
        Me.Lb_CADZ.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_CADZ1
        '
        Me.Lb_CADZ1.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.Lb_CADZ1.Enabled = False
        Me.Lb_CADZ1.Location = New System.Drawing.Point(56, 32)
        Me.Lb_CADZ1.Name = "Lb_CADZ1"
        Me.Lb_CADZ1.Size = New System.Drawing.Size(120, 19)
        Me.Lb_CADZ1.TabIndex = 37
        Me.Lb_CADZ1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_CADZ2
        '
        Me.Lb_CADZ2.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.Lb_CADZ2.Enabled = False
        Me.Lb_CADZ2.Location = New System.Drawing.Point(56, 56)
        Me.Lb_CADZ2.Name = "Lb_CADZ2"
        Me.Lb_CADZ2.Size = New System.Drawing.Size(120, 19)
        Me.Lb_CADZ2.TabIndex = 38
        Me.Lb_CADZ2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_CAD_to
        '
        Me.Lb_CAD_to.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.Lb_CAD_to.Enabled = False
        Me.Lb_CAD_to.Location = New System.Drawing.Point(56, 80)
        Me.Lb_CAD_to.Name = "Lb_CAD_to"
        Me.Lb_CAD_to.Size = New System.Drawing.Size(120, 19)
        Me.Lb_CAD_to.TabIndex = 39
        Me.Lb_CAD_to.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_クリア
        '
        Me.Bt_クリア.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_クリア.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Bt_クリア.Location = New System.Drawing.Point(392, 104)
        Me.Bt_クリア.Name = "Bt_クリア"
        Me.Bt_クリア.Size = New System.Drawing.Size(88, 24)
        Me.Bt_クリア.TabIndex = 5
        Me.Bt_クリア.Text = "クリア"
        Me.Bt_クリア.UseVisualStyleBackColor = False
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
        Me.Lb_Msg.Size = New System.Drawing.Size(584, 136)
        Me.Lb_Msg.TabIndex = 41
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Cb_基点１
        '
        Me.Cb_基点１.FormattingEnabled = True
        Me.Cb_基点１.Location = New System.Drawing.Point(184, 31)
        Me.Cb_基点１.Name = "Cb_基点１"
        Me.Cb_基点１.Size = New System.Drawing.Size(104, 20)
        Me.Cb_基点１.TabIndex = 0
        '
        'Cb_基点２
        '
        Me.Cb_基点２.FormattingEnabled = True
        Me.Cb_基点２.Location = New System.Drawing.Point(184, 55)
        Me.Cb_基点２.Name = "Cb_基点２"
        Me.Cb_基点２.Size = New System.Drawing.Size(104, 20)
        Me.Cb_基点２.TabIndex = 1
        '
        '断面から座標計算
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(576, 130)
        Me.Controls.Add(Me.Cb_基点２)
        Me.Controls.Add(Me.Cb_基点１)
        Me.Controls.Add(Me.Bt_クリア)
        Me.Controls.Add(Me.Lb_CAD_to)
        Me.Controls.Add(Me.Lb_CADZ2)
        Me.Controls.Add(Me.Lb_CADZ1)
        Me.Controls.Add(Me.Lb_CADZ)
        Me.Controls.Add(Me.Lb_To_z)
        Me.Controls.Add(Me.Lb_Fm2_z)
        Me.Controls.Add(Me.Lb_Fm2_y)
        Me.Controls.Add(Me.Lb_Fm2_x)
        Me.Controls.Add(Me.Lb_基点２)
        Me.Controls.Add(Me.Lb_To_y)
        Me.Controls.Add(Me.Lb_To_x)
        Me.Controls.Add(Me.Lb_Fm1_z)
        Me.Controls.Add(Me.Lb_Fm1_y)
        Me.Controls.Add(Me.Lb_Fm1_x)
        Me.Controls.Add(Me.Cb_求点)
        Me.Controls.Add(Me.Lb_測点)
        Me.Controls.Add(Me.Bt_新取込み)
        Me.Controls.Add(Me.Bt_中止)
        Me.Controls.Add(Me.Tb_比高)
        Me.Controls.Add(Me.Lb_比高)
        Me.Controls.Add(Me.Lb_z)
        Me.Controls.Add(Me.Lb_y)
        Me.Controls.Add(Me.Lb_x)
        Me.Controls.Add(Me.Lb_求点)
        Me.Controls.Add(Me.Lb_基点1)
        Me.Controls.Add(Me.Lb_Msg)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(592, 168)
        Me.MinimizeBox = False
        Me.Name = "断面から座標計算"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "断面から座標計算"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
