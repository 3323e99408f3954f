Partial Class ThreePointCoordinateForm
    Inherits CommonForm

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
    Friend WithEvents Lb_To_z As System.Windows.Forms.Label

    'フォーム は、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
    Friend WithEvents Lb_基点1 As System.Windows.Forms.Label
    Friend WithEvents Cb_基点１ As System.Windows.Forms.ComboBox
    Friend WithEvents Lb_Fm1_x As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm1_y As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm1_z As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm2_z As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm2_y As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm2_x As System.Windows.Forms.Label
    Friend WithEvents Cb_基点２ As System.Windows.Forms.ComboBox
    Friend WithEvents Lb_基点２ As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm3_z As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm3_y As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm3_x As System.Windows.Forms.Label
    Friend WithEvents Lb_基点３ As System.Windows.Forms.Label
    Friend WithEvents Cb_基点３ As System.Windows.Forms.ComboBox
    Friend WithEvents Bt_NG As System.Windows.Forms.Button
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Lb_基点1 = New System.Windows.Forms.Label()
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
        Me.Lb_基点２ = New System.Windows.Forms.Label()
        Me.Lb_To_z = New System.Windows.Forms.Label()
        Me.Lb_Fm3_z = New System.Windows.Forms.Label()
        Me.Lb_Fm3_y = New System.Windows.Forms.Label()
        Me.Lb_Fm3_x = New System.Windows.Forms.Label()
        Me.Lb_基点３ = New System.Windows.Forms.Label()
        Me.Cb_基点３ = New System.Windows.Forms.ComboBox()
        Me.Bt_NG = New System.Windows.Forms.Button()
        Me.Lb_Msg = New System.Windows.Forms.Label()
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
        Me.Lb_求点.Location = New System.Drawing.Point(0, 104)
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
        'Tb_比高
        '
        Me.Tb_比高.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tb_比高.Location = New System.Drawing.Point(56, 128)
        Me.Tb_比高.Name = "Tb_比高"
        Me.Tb_比高.Size = New System.Drawing.Size(48, 19)
        Me.Tb_比高.TabIndex = 1
        Me.Tb_比高.Text = ""
        Me.Tb_比高.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lb_比高
        '
        Me.Lb_比高.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_比高.Location = New System.Drawing.Point(0, 128)
        Me.Lb_比高.Name = "Lb_比高"
        Me.Lb_比高.Size = New System.Drawing.Size(56, 19)
        Me.Lb_比高.TabIndex = 22
        Me.Lb_比高.Text = "オフセット : "
        Me.Lb_比高.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_中止
        '
        Me.Bt_中止.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_中止.Location = New System.Drawing.Point(112, 128)
        Me.Bt_中止.Name = "Bt_中止"
        Me.Bt_中止.Size = New System.Drawing.Size(64, 24)
        Me.Bt_中止.TabIndex = 4
        Me.Bt_中止.Text = "中止"
        '
        'Bt_上取込み
        '
        Me.Bt_上取込み.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_上取込み.Location = New System.Drawing.Point(256, 128)
        Me.Bt_上取込み.Name = "Bt_上取込み"
        Me.Bt_上取込み.Size = New System.Drawing.Size(88, 24)
        Me.Bt_上取込み.TabIndex = 3
        Me.Bt_上取込み.Text = "上書取り込み"
        '
        'Bt_新取込み
        '
        Me.Bt_新取込み.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_新取込み.Location = New System.Drawing.Point(352, 128)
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
        Me.Cb_求点.Location = New System.Drawing.Point(48, 104)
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
        Me.Lb_To_y.Location = New System.Drawing.Point(256, 104)
        Me.Lb_To_y.Name = "Lb_To_y"
        Me.Lb_To_y.Size = New System.Drawing.Size(88, 19)
        Me.Lb_To_y.TabIndex = 27
        Me.Lb_To_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_To_x
        '
        Me.Lb_To_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_To_x.Enabled = False
        Me.Lb_To_x.Location = New System.Drawing.Point(160, 104)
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
        Me.Lb_To_z.Location = New System.Drawing.Point(352, 104)
        Me.Lb_To_z.Name = "Lb_To_z"
        Me.Lb_To_z.Size = New System.Drawing.Size(88, 19)
        Me.Lb_To_z.TabIndex = 39
        Me.Lb_To_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm3_z
        '
        Me.Lb_Fm3_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm3_z.Enabled = False
        Me.Lb_Fm3_z.Location = New System.Drawing.Point(352, 80)
        Me.Lb_Fm3_z.Name = "Lb_Fm3_z"
        Me.Lb_Fm3_z.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm3_z.TabIndex = 44
        Me.Lb_Fm3_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm3_y
        '
        Me.Lb_Fm3_y.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm3_y.Enabled = False
        Me.Lb_Fm3_y.Location = New System.Drawing.Point(256, 80)
        Me.Lb_Fm3_y.Name = "Lb_Fm3_y"
        Me.Lb_Fm3_y.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm3_y.TabIndex = 43
        Me.Lb_Fm3_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm3_x
        '
        Me.Lb_Fm3_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm3_x.Enabled = False
        Me.Lb_Fm3_x.Location = New System.Drawing.Point(160, 80)
        Me.Lb_Fm3_x.Name = "Lb_Fm3_x"
        Me.Lb_Fm3_x.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm3_x.TabIndex = 42
        Me.Lb_Fm3_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_基点３
        '
        Me.Lb_基点３.Location = New System.Drawing.Point(0, 80)
        Me.Lb_基点３.Name = "Lb_基点３"
        Me.Lb_基点３.Size = New System.Drawing.Size(48, 19)
        Me.Lb_基点３.TabIndex = 41
        Me.Lb_基点３.Text = "基点３ : "
        Me.Lb_基点３.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Cb_基点３
        '
        Me.Cb_基点３.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Cb_基点３.Location = New System.Drawing.Point(48, 80)
        Me.Cb_基点３.Name = "Cb_基点３"
        Me.Cb_基点３.Size = New System.Drawing.Size(104, 20)
        Me.Cb_基点３.TabIndex = 45
        '
        'Bt_NG
        '
        Me.Bt_NG.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_NG.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Bt_NG.Location = New System.Drawing.Point(184, 128)
        Me.Bt_NG.Name = "Bt_NG"
        Me.Bt_NG.Size = New System.Drawing.Size(64, 24)
        Me.Bt_NG.TabIndex = 46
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
        Me.Lb_Msg.Size = New System.Drawing.Size(448, 160)
        Me.Lb_Msg.TabIndex = 47
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_３点から座標計算
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(448, 158)
        Me.Controls.Add(Me.Bt_NG)
        Me.Controls.Add(Me.Cb_基点３)
        Me.Controls.Add(Me.Lb_Fm3_z)
        Me.Controls.Add(Me.Lb_Fm3_y)
        Me.Controls.Add(Me.Lb_Fm3_x)
        Me.Controls.Add(Me.Lb_基点３)
        Me.Controls.Add(Me.Lb_To_z)
        Me.Controls.Add(Me.Tb_比高)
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
        Me.Controls.Add(Me.Lb_比高)
        Me.Controls.Add(Me.Lb_z)
        Me.Controls.Add(Me.Lb_y)
        Me.Controls.Add(Me.Lb_x)
        Me.Controls.Add(Me.Lb_求点)
        Me.Controls.Add(Me.Lb_基点1)
        Me.Controls.Add(Me.Lb_Msg)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(456, 192)
        Me.Name = "_３点から座標計算"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "_３点から座標計算"
        Me.ResumeLayout(False)

    End Sub

End Class
