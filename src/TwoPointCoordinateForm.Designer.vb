<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TwoPointCoordinateForm
    Inherits CommonForm

    'Form は Dispose をオーバーライドして、コンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    Friend WithEvents Lb_勾配 As System.Windows.Forms.Label
    Friend WithEvents Tb_比高 As System.Windows.Forms.TextBox
    Friend WithEvents Lb_比高 As System.Windows.Forms.Label
    Friend WithEvents Bt_中止 As System.Windows.Forms.Button
    Friend WithEvents Bt_上取込み As System.Windows.Forms.Button
    Friend WithEvents Bt_新取込み As System.Windows.Forms.Button
    Friend WithEvents Cb_求点 As System.Windows.Forms.ComboBox
    Friend WithEvents Lb_測点 As System.Windows.Forms.Label
    Friend WithEvents Lb_To_y As System.Windows.Forms.Label
    Friend WithEvents Lb_To_x As System.Windows.Forms.Label
    Friend WithEvents Lb_基点1 As System.Windows.Forms.Label
    Friend WithEvents Cb_基点１ As System.Windows.Forms.ComboBox
    Friend WithEvents Lb_Fm1_x As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm1_y As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm1_z As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm2_z As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm2_y As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm2_x As System.Windows.Forms.Label
    Friend WithEvents Cb_基点２ As System.Windows.Forms.ComboBox
    Friend WithEvents Lb_To_z As System.Windows.Forms.Label
    Friend WithEvents Lbb_勾配 As System.Windows.Forms.Label
    Friend WithEvents Lb_距離 As System.Windows.Forms.Label
    Friend WithEvents Lbb_基１距離 As System.Windows.Forms.Label
    Friend WithEvents Lb_基１距離 As System.Windows.Forms.Label
    Friend WithEvents Lbb_基２距離 As System.Windows.Forms.Label
    Friend WithEvents Lb_基２距離 As System.Windows.Forms.Label
    Friend WithEvents Lb_基点２ As System.Windows.Forms.Label
    Friend WithEvents Rb_直線 As System.Windows.Forms.RadioButton
    Friend WithEvents Lbb_距離 As System.Windows.Forms.Label
    Friend WithEvents Bt_NG As System.Windows.Forms.Button
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Lb_基点1 = New System.Windows.Forms.Label
        Me.Lb_求点 = New System.Windows.Forms.Label
        Me.Lb_x = New System.Windows.Forms.Label
        Me.Lb_y = New System.Windows.Forms.Label
        Me.Lb_z = New System.Windows.Forms.Label
        Me.Lb_勾配 = New System.Windows.Forms.Label
        Me.Tb_比高 = New System.Windows.Forms.TextBox
        Me.Lb_比高 = New System.Windows.Forms.Label
        Me.Bt_中止 = New System.Windows.Forms.Button
        Me.Bt_上取込み = New System.Windows.Forms.Button
        Me.Bt_新取込み = New System.Windows.Forms.Button
        Me.Lb_測点 = New System.Windows.Forms.Label
        Me.Cb_基点１ = New System.Windows.Forms.ComboBox
        Me.Cb_求点 = New System.Windows.Forms.ComboBox
        Me.Lb_Fm1_x = New System.Windows.Forms.Label
        Me.Lb_Fm1_y = New System.Windows.Forms.Label
        Me.Lb_Fm1_z = New System.Windows.Forms.Label
        Me.Lb_To_y = New System.Windows.Forms.Label
        Me.Lb_To_x = New System.Windows.Forms.Label
        Me.Lb_Fm2_z = New System.Windows.Forms.Label
        Me.Lb_Fm2_y = New System.Windows.Forms.Label
        Me.Lb_Fm2_x = New System.Windows.Forms.Label
        Me.Cb_基点２ = New System.Windows.Forms.ComboBox
        Me.Lb_基点２ = New System.Windows.Forms.Label
        Me.Lb_To_z = New System.Windows.Forms.Label
        Me.Lbb_勾配 = New System.Windows.Forms.Label
        Me.Lb_距離 = New System.Windows.Forms.Label
        Me.Lbb_基１距離 = New System.Windows.Forms.Label
        Me.Lb_基１距離 = New System.Windows.Forms.Label
        Me.Lbb_基２距離 = New System.Windows.Forms.Label
        Me.Lb_基２距離 = New System.Windows.Forms.Label
        Me.Rb_直線 = New System.Windows.Forms.RadioButton
        Me.Lbb_距離 = New System.Windows.Forms.Label
        Me.Bt_NG = New System.Windows.Forms.Button
        Me.Lb_Msg = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Lb_基点1
        '
        Me.Lb_基点1.Location = New System.Drawing.Point(0, 32)
        Me.Lb_基点1.Name = "Lb_基点1"
        Me.Lb_基点1.Size = New System.Drawing.Size(48, 19)
        Me.Lb_基点1.TabIndex = 18
        Me.Lb_基点1.Text = "基点１ : "
        Me.Lb_基点1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_求点
        '
        Me.Lb_求点.Location = New System.Drawing.Point(0, 80)
        Me.Lb_求点.Name = "Lb_求点"
        Me.Lb_求点.Size = New System.Drawing.Size(48, 19)
        Me.Lb_求点.TabIndex = 19
        Me.Lb_求点.Text = "求点   : "
        Me.Lb_求点.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_x
        '
        Me.Lb_x.Location = New System.Drawing.Point(184, 8)
        Me.Lb_x.Name = "Lb_x"
        Me.Lb_x.Size = New System.Drawing.Size(40, 19)
        Me.Lb_x.TabIndex = 15
        Me.Lb_x.Text = "x"
        Me.Lb_x.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_y
        '
        Me.Lb_y.Location = New System.Drawing.Point(280, 8)
        Me.Lb_y.Name = "Lb_y"
        Me.Lb_y.Size = New System.Drawing.Size(40, 19)
        Me.Lb_y.TabIndex = 16
        Me.Lb_y.Text = "y"
        Me.Lb_y.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_z
        '
        Me.Lb_z.Location = New System.Drawing.Point(376, 8)
        Me.Lb_z.Name = "Lb_z"
        Me.Lb_z.Size = New System.Drawing.Size(40, 19)
        Me.Lb_z.TabIndex = 17
        Me.Lb_z.Text = "z"
        Me.Lb_z.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_勾配
        '
        Me.Lb_勾配.Location = New System.Drawing.Point(304, 104)
        Me.Lb_勾配.Name = "Lb_勾配"
        Me.Lb_勾配.Size = New System.Drawing.Size(80, 19)
        Me.Lb_勾配.TabIndex = 21
        Me.Lb_勾配.Text = "基点間勾配(%)"
        Me.Lb_勾配.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tb_比高
        '
        Me.Tb_比高.Location = New System.Drawing.Point(384, 128)
        Me.Tb_比高.Name = "Tb_比高"
        Me.Tb_比高.Size = New System.Drawing.Size(56, 19)
        Me.Tb_比高.TabIndex = 1
        Me.Tb_比高.Text = ""
        Me.Tb_比高.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lb_比高
        '
        Me.Lb_比高.Location = New System.Drawing.Point(384, 104)
        Me.Lb_比高.Name = "Lb_比高"
        Me.Lb_比高.Size = New System.Drawing.Size(56, 19)
        Me.Lb_比高.TabIndex = 22
        Me.Lb_比高.Text = "オフセット"
        Me.Lb_比高.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_中止
        '
        Me.Bt_中止.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_中止.Location = New System.Drawing.Point(64, 152)
        Me.Bt_中止.Name = "Bt_中止"
        Me.Bt_中止.Size = New System.Drawing.Size(88, 24)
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
        Me.Lb_測点.Location = New System.Drawing.Point(72, 8)
        Me.Lb_測点.Name = "Lb_測点"
        Me.Lb_測点.Size = New System.Drawing.Size(40, 19)
        Me.Lb_測点.TabIndex = 14
        Me.Lb_測点.Text = "測点"
        Me.Lb_測点.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Cb_基点１
        '
        Me.Cb_基点１.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Cb_基点１.Location = New System.Drawing.Point(48, 32)
        Me.Cb_基点１.Name = "Cb_基点１"
        Me.Cb_基点１.Size = New System.Drawing.Size(104, 20)
        Me.Cb_基点１.TabIndex = 6
        '
        'Cb_求点
        '
        Me.Cb_求点.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Cb_求点.Location = New System.Drawing.Point(48, 80)
        Me.Cb_求点.Name = "Cb_求点"
        Me.Cb_求点.Size = New System.Drawing.Size(104, 20)
        Me.Cb_求点.TabIndex = 10
        '
        'Lb_Fm1_x
        '
        Me.Lb_Fm1_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm1_x.Enabled = False
        Me.Lb_Fm1_x.Location = New System.Drawing.Point(160, 32)
        Me.Lb_Fm1_x.Name = "Lb_Fm1_x"
        Me.Lb_Fm1_x.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm1_x.TabIndex = 23
        Me.Lb_Fm1_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm1_y
        '
        Me.Lb_Fm1_y.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm1_y.Enabled = False
        Me.Lb_Fm1_y.Location = New System.Drawing.Point(256, 32)
        Me.Lb_Fm1_y.Name = "Lb_Fm1_y"
        Me.Lb_Fm1_y.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm1_y.TabIndex = 24
        Me.Lb_Fm1_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm1_z
        '
        Me.Lb_Fm1_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm1_z.Enabled = False
        Me.Lb_Fm1_z.Location = New System.Drawing.Point(352, 32)
        Me.Lb_Fm1_z.Name = "Lb_Fm1_z"
        Me.Lb_Fm1_z.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm1_z.TabIndex = 25
        Me.Lb_Fm1_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_To_y
        '
        Me.Lb_To_y.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_To_y.Enabled = False
        Me.Lb_To_y.Location = New System.Drawing.Point(256, 80)
        Me.Lb_To_y.Name = "Lb_To_y"
        Me.Lb_To_y.Size = New System.Drawing.Size(88, 19)
        Me.Lb_To_y.TabIndex = 27
        Me.Lb_To_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_To_x
        '
        Me.Lb_To_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_To_x.Enabled = False
        Me.Lb_To_x.Location = New System.Drawing.Point(160, 80)
        Me.Lb_To_x.Name = "Lb_To_x"
        Me.Lb_To_x.Size = New System.Drawing.Size(88, 19)
        Me.Lb_To_x.TabIndex = 26
        Me.Lb_To_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm2_z
        '
        Me.Lb_Fm2_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm2_z.Enabled = False
        Me.Lb_Fm2_z.Location = New System.Drawing.Point(352, 56)
        Me.Lb_Fm2_z.Name = "Lb_Fm2_z"
        Me.Lb_Fm2_z.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm2_z.TabIndex = 32
        Me.Lb_Fm2_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm2_y
        '
        Me.Lb_Fm2_y.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm2_y.Enabled = False
        Me.Lb_Fm2_y.Location = New System.Drawing.Point(256, 56)
        Me.Lb_Fm2_y.Name = "Lb_Fm2_y"
        Me.Lb_Fm2_y.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm2_y.TabIndex = 31
        Me.Lb_Fm2_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm2_x
        '
        Me.Lb_Fm2_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm2_x.Enabled = False
        Me.Lb_Fm2_x.Location = New System.Drawing.Point(160, 56)
        Me.Lb_Fm2_x.Name = "Lb_Fm2_x"
        Me.Lb_Fm2_x.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm2_x.TabIndex = 30
        Me.Lb_Fm2_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Cb_基点２
        '
        Me.Cb_基点２.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Cb_基点２.Location = New System.Drawing.Point(48, 56)
        Me.Cb_基点２.Name = "Cb_基点２"
        Me.Cb_基点２.Size = New System.Drawing.Size(104, 20)
        Me.Cb_基点２.TabIndex = 28
        '
        'Lb_基点２
        '
        Me.Lb_基点２.Location = New System.Drawing.Point(0, 56)
        Me.Lb_基点２.Name = "Lb_基点２"
        Me.Lb_基点２.Size = New System.Drawing.Size(48, 19)
        Me.Lb_基点２.TabIndex = 29
        Me.Lb_基点２.Text = "基点２ : "
        Me.Lb_基点２.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_To_z
        '
        Me.Lb_To_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_To_z.Enabled = False
        Me.Lb_To_z.Location = New System.Drawing.Point(352, 80)
        Me.Lb_To_z.Name = "Lb_To_z"
        Me.Lb_To_z.Size = New System.Drawing.Size(88, 19)
        Me.Lb_To_z.TabIndex = 33
        Me.Lb_To_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lbb_勾配
        '
        Me.Lbb_勾配.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lbb_勾配.Enabled = False
        Me.Lbb_勾配.Location = New System.Drawing.Point(304, 128)
        Me.Lbb_勾配.Name = "Lbb_勾配"
        Me.Lbb_勾配.Size = New System.Drawing.Size(72, 19)
        Me.Lbb_勾配.TabIndex = 34
        Me.Lbb_勾配.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_距離
        '
        Me.Lb_距離.Location = New System.Drawing.Point(64, 104)
        Me.Lb_距離.Name = "Lb_距離"
        Me.Lb_距離.Size = New System.Drawing.Size(72, 19)
        Me.Lb_距離.TabIndex = 35
        Me.Lb_距離.Text = "基点間距離"
        Me.Lb_距離.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbb_基１距離
        '
        Me.Lbb_基１距離.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lbb_基１距離.Enabled = False
        Me.Lbb_基１距離.Location = New System.Drawing.Point(144, 128)
        Me.Lbb_基１距離.Name = "Lbb_基１距離"
        Me.Lbb_基１距離.Size = New System.Drawing.Size(72, 19)
        Me.Lbb_基１距離.TabIndex = 38
        Me.Lbb_基１距離.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_基１距離
        '
        Me.Lb_基１距離.Location = New System.Drawing.Point(136, 104)
        Me.Lb_基１距離.Name = "Lb_基１距離"
        Me.Lb_基１距離.Size = New System.Drawing.Size(80, 19)
        Me.Lb_基１距離.TabIndex = 37
        Me.Lb_基１距離.Text = "基点１-求点"
        Me.Lb_基１距離.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbb_基２距離
        '
        Me.Lbb_基２距離.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lbb_基２距離.Enabled = False
        Me.Lbb_基２距離.Location = New System.Drawing.Point(224, 128)
        Me.Lbb_基２距離.Name = "Lbb_基２距離"
        Me.Lbb_基２距離.Size = New System.Drawing.Size(72, 19)
        Me.Lbb_基２距離.TabIndex = 40
        Me.Lbb_基２距離.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_基２距離
        '
        Me.Lb_基２距離.Location = New System.Drawing.Point(216, 104)
        Me.Lb_基２距離.Name = "Lb_基２距離"
        Me.Lb_基２距離.Size = New System.Drawing.Size(80, 19)
        Me.Lb_基２距離.TabIndex = 39
        Me.Lb_基２距離.Text = "基点２-求点"
        Me.Lb_基２距離.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Rb_直線
        '
        Me.Rb_直線.AutoCheck = False
        Me.Rb_直線.Location = New System.Drawing.Point(8, 152)
        Me.Rb_直線.Name = "Rb_直線"
        Me.Rb_直線.Size = New System.Drawing.Size(56, 24)
        Me.Rb_直線.TabIndex = 41
        Me.Rb_直線.Text = "直線"
        '
        'Lbb_距離
        '
        Me.Lbb_距離.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lbb_距離.Enabled = False
        Me.Lbb_距離.Location = New System.Drawing.Point(64, 128)
        Me.Lbb_距離.Name = "Lbb_距離"
        Me.Lbb_距離.Size = New System.Drawing.Size(72, 19)
        Me.Lbb_距離.TabIndex = 42
        Me.Lbb_距離.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Bt_NG
        '
        Me.Bt_NG.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_NG.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Bt_NG.Location = New System.Drawing.Point(160, 152)
        Me.Bt_NG.Name = "Bt_NG"
        Me.Bt_NG.Size = New System.Drawing.Size(88, 24)
        Me.Bt_NG.TabIndex = 43
        Me.Bt_NG.Text = "キャンセル"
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
        Me.Lb_Msg.TabIndex = 44
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_２点から座標計算
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(448, 182)
        Me.Controls.Add(Me.Bt_NG)
        Me.Controls.Add(Me.Lbb_距離)
        Me.Controls.Add(Me.Rb_直線)
        Me.Controls.Add(Me.Lbb_基２距離)
        Me.Controls.Add(Me.Lb_基２距離)
        Me.Controls.Add(Me.Lbb_基１距離)
        Me.Controls.Add(Me.Lb_基１距離)
        Me.Controls.Add(Me.Lb_距離)
        Me.Controls.Add(Me.Lbb_勾配)
        Me.Controls.Add(Me.Lb_To_z)
        Me.Controls.Add(Me.Lb_Fm2_z)
        Me.Controls.Add(Me.Lb_Fm2_y)
        Me.Controls.Add(Me.Lb_Fm2_x)
        Me.Controls.Add(Me.Cb_基点２)
        Me.Controls.Add(Me.Lb_基点２)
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
        Me.Controls.Add(Me.Tb_比高)
        Me.Controls.Add(Me.Lb_比高)
        Me.Controls.Add(Me.Lb_勾配)
        Me.Controls.Add(Me.Lb_z)
        Me.Controls.Add(Me.Lb_y)
        Me.Controls.Add(Me.Lb_x)
        Me.Controls.Add(Me.Lb_求点)
        Me.Controls.Add(Me.Lb_基点1)
        Me.Controls.Add(Me.Lb_Msg)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(456, 216)
        Me.Name = "_２点から座標計算"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "_２点から座標計算"
        Me.ResumeLayout(False)

    End Sub

End Class
