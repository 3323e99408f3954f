Partial Class 斜距離作図
#Region " Windows フォーム デザイナで生成されたコード "

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Lb_基点1 = New System.Windows.Forms.Label()
        Me.CommentLabel = New System.Windows.Forms.Label()
        Me.LabelX = New System.Windows.Forms.Label()
        Me.LabelY = New System.Windows.Forms.Label()
        Me.LabelZ = New System.Windows.Forms.Label()
        Me.Lb_勾配 = New System.Windows.Forms.Label()
        Me.Bt_中止 = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.Lb_測点 = New System.Windows.Forms.Label()
        Me.Cb_基点１ = New System.Windows.Forms.ComboBox()
        Me.Lb_Fm1_x = New System.Windows.Forms.Label()
        Me.Lb_Fm1_y = New System.Windows.Forms.Label()
        Me.Lb_Fm1_z = New System.Windows.Forms.Label()
        Me.Lb_Fm2_z = New System.Windows.Forms.Label()
        Me.Lb_Fm2_y = New System.Windows.Forms.Label()
        Me.Lb_Fm2_x = New System.Windows.Forms.Label()
        Me.Cb_基点２ = New System.Windows.Forms.ComboBox()
        Me.Lb_基点２ = New System.Windows.Forms.Label()
        Me.Lbb_勾配 = New System.Windows.Forms.Label()
        Me.Lb_距離 = New System.Windows.Forms.Label()
        Me.Lbb_斜距離 = New System.Windows.Forms.Label()
        Me.Lb_斜距離 = New System.Windows.Forms.Label()
        Me.Lbb_距離 = New System.Windows.Forms.Label()
        Me.TBox_Keta = New System.Windows.Forms.TextBox()
        Me.LB_S_Keta = New System.Windows.Forms.Label()
        Me.Lb_Msg = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Lb_基点1
        '
        Me.Lb_基点1.Location = New System.Drawing.Point(0, 24)
        Me.Lb_基点1.Name = "Lb_基点1"
        Me.Lb_基点1.Size = New System.Drawing.Size(48, 19)
        Me.Lb_基点1.TabIndex = 18
        Me.Lb_基点1.Text = "基点１ : "
        Me.Lb_基点1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CommentLabel
        '
        Me.CommentLabel.Location = New System.Drawing.Point(104, 112)
        Me.CommentLabel.Name = "Lb_ｺﾒﾝﾄ"
        Me.CommentLabel.Size = New System.Drawing.Size(216, 24)
        Me.CommentLabel.TabIndex = 19
        Me.CommentLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelX
        '
        Me.LabelX.Location = New System.Drawing.Point(176, 8)
        Me.LabelX.Name = "Lb_x"
        Me.LabelX.Size = New System.Drawing.Size(40, 19)
        Me.LabelX.TabIndex = 15
        Me.LabelX.Text = "x"
        Me.LabelX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelY
        '
        Me.LabelY.Location = New System.Drawing.Point(264, 8)
        Me.LabelY.Name = "Lb_y"
        Me.LabelY.Size = New System.Drawing.Size(40, 19)
        Me.LabelY.TabIndex = 16
        Me.LabelY.Text = "y"
        Me.LabelY.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelZ
        '
        Me.LabelZ.Location = New System.Drawing.Point(352, 8)
        Me.LabelZ.Name = "Lb_z"
        Me.LabelZ.Size = New System.Drawing.Size(40, 19)
        Me.LabelZ.TabIndex = 17
        Me.LabelZ.Text = "z"
        Me.LabelZ.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_勾配
        '
        Me.Lb_勾配.Location = New System.Drawing.Point(328, 72)
        Me.Lb_勾配.Name = "Lb_勾配"
        Me.Lb_勾配.Size = New System.Drawing.Size(88, 19)
        Me.Lb_勾配.TabIndex = 21
        Me.Lb_勾配.Text = "勾配(%)"
        Me.Lb_勾配.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_中止
        '
        Me.Bt_中止.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_中止.Location = New System.Drawing.Point(8, 112)
        Me.Bt_中止.Name = "Bt_中止"
        Me.Bt_中止.Size = New System.Drawing.Size(88, 24)
        Me.Bt_中止.TabIndex = 4
        Me.Bt_中止.Text = "中止"
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.CancelButton.Location = New System.Drawing.Point(328, 112)
        Me.CancelButton.Name = "Bt_NG"
        Me.CancelButton.Size = New System.Drawing.Size(88, 24)
        Me.CancelButton.TabIndex = 3
        Me.CancelButton.Text = "キャンセル"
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
        Me.Cb_基点１.Location = New System.Drawing.Point(48, 24)
        Me.Cb_基点１.Name = "Cb_基点１"
        Me.Cb_基点１.Size = New System.Drawing.Size(104, 20)
        Me.Cb_基点１.TabIndex = 6
        '
        'Lb_Fm1_x
        '
        Me.Lb_Fm1_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm1_x.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm1_x.Enabled = False
        Me.Lb_Fm1_x.Location = New System.Drawing.Point(152, 24)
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
        Me.Lb_Fm1_y.Location = New System.Drawing.Point(240, 24)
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
        Me.Lb_Fm1_z.Location = New System.Drawing.Point(328, 24)
        Me.Lb_Fm1_z.Name = "Lb_Fm1_z"
        Me.Lb_Fm1_z.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm1_z.TabIndex = 25
        Me.Lb_Fm1_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm2_z
        '
        Me.Lb_Fm2_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Fm2_z.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Fm2_z.Enabled = False
        Me.Lb_Fm2_z.Location = New System.Drawing.Point(328, 48)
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
        Me.Lb_Fm2_y.Location = New System.Drawing.Point(240, 48)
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
        Me.Lb_Fm2_x.Location = New System.Drawing.Point(152, 48)
        Me.Lb_Fm2_x.Name = "Lb_Fm2_x"
        Me.Lb_Fm2_x.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm2_x.TabIndex = 30
        Me.Lb_Fm2_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Cb_基点２
        '
        Me.Cb_基点２.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Cb_基点２.Location = New System.Drawing.Point(48, 48)
        Me.Cb_基点２.Name = "Cb_基点２"
        Me.Cb_基点２.Size = New System.Drawing.Size(104, 20)
        Me.Cb_基点２.TabIndex = 28
        '
        'Lb_基点２
        '
        Me.Lb_基点２.Location = New System.Drawing.Point(0, 48)
        Me.Lb_基点２.Name = "Lb_基点２"
        Me.Lb_基点２.Size = New System.Drawing.Size(48, 19)
        Me.Lb_基点２.TabIndex = 29
        Me.Lb_基点２.Text = "基点２ : "
        Me.Lb_基点２.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbb_勾配
        '
        Me.Lbb_勾配.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.Lbb_勾配.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lbb_勾配.Enabled = False
        Me.Lbb_勾配.Location = New System.Drawing.Point(328, 88)
        Me.Lbb_勾配.Name = "Lbb_勾配"
        Me.Lbb_勾配.Size = New System.Drawing.Size(88, 19)
        Me.Lbb_勾配.TabIndex = 34
        Me.Lbb_勾配.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_距離
        '
        Me.Lb_距離.Location = New System.Drawing.Point(152, 72)
        Me.Lb_距離.Name = "Lb_距離"
        Me.Lb_距離.Size = New System.Drawing.Size(88, 16)
        Me.Lb_距離.TabIndex = 35
        Me.Lb_距離.Text = "水平距離"
        Me.Lb_距離.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbb_斜距離
        '
        Me.Lbb_斜距離.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.Lbb_斜距離.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lbb_斜距離.Enabled = False
        Me.Lbb_斜距離.Location = New System.Drawing.Point(240, 88)
        Me.Lbb_斜距離.Name = "Lbb_斜距離"
        Me.Lbb_斜距離.Size = New System.Drawing.Size(88, 19)
        Me.Lbb_斜距離.TabIndex = 38
        Me.Lbb_斜距離.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_斜距離
        '
        Me.Lb_斜距離.Location = New System.Drawing.Point(240, 72)
        Me.Lb_斜距離.Name = "Lb_斜距離"
        Me.Lb_斜距離.Size = New System.Drawing.Size(88, 19)
        Me.Lb_斜距離.TabIndex = 37
        Me.Lb_斜距離.Text = "斜距離"
        Me.Lb_斜距離.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbb_距離
        '
        Me.Lbb_距離.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.Lbb_距離.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lbb_距離.Enabled = False
        Me.Lbb_距離.Location = New System.Drawing.Point(152, 88)
        Me.Lbb_距離.Name = "Lbb_距離"
        Me.Lbb_距離.Size = New System.Drawing.Size(88, 19)
        Me.Lbb_距離.TabIndex = 42
        Me.Lbb_距離.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TBox_Keta
        '
        Me.TBox_Keta.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TBox_Keta.Location = New System.Drawing.Point(8, 88)
        Me.TBox_Keta.MaxLength = 1
        Me.TBox_Keta.Name = "TBox_Keta"
        Me.TBox_Keta.Size = New System.Drawing.Size(24, 19)
        Me.TBox_Keta.TabIndex = 43
        Me.TBox_Keta.Text = ""
        Me.TBox_Keta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LB_S_Keta
        '
        Me.LB_S_Keta.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LB_S_Keta.Location = New System.Drawing.Point(32, 87)
        Me.LB_S_Keta.Name = "LB_S_Keta"
        Me.LB_S_Keta.Size = New System.Drawing.Size(104, 20)
        Me.LB_S_Keta.TabIndex = 44
        Me.LB_S_Keta.Text = "CAD出力小数桁数"
        Me.LB_S_Keta.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.Lb_Msg.Size = New System.Drawing.Size(424, 144)
        Me.Lb_Msg.TabIndex = 45
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '斜距離作図
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(424, 142)
        Me.Controls.Add(Me.TBox_Keta)
        Me.Controls.Add(Me.LB_S_Keta)
        Me.Controls.Add(Me.Lbb_距離)
        Me.Controls.Add(Me.Lbb_斜距離)
        Me.Controls.Add(Me.Lb_斜距離)
        Me.Controls.Add(Me.Lb_距離)
        Me.Controls.Add(Me.Lbb_勾配)
        Me.Controls.Add(Me.Lb_Fm2_z)
        Me.Controls.Add(Me.Lb_Fm2_y)
        Me.Controls.Add(Me.Lb_Fm2_x)
        Me.Controls.Add(Me.Cb_基点２)
        Me.Controls.Add(Me.Lb_基点２)
        Me.Controls.Add(Me.Lb_Fm1_z)
        Me.Controls.Add(Me.Lb_Fm1_y)
        Me.Controls.Add(Me.Lb_Fm1_x)
        Me.Controls.Add(Me.Cb_基点１)
        Me.Controls.Add(Me.Lb_測点)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.Bt_中止)
        Me.Controls.Add(Me.Lb_勾配)
        Me.Controls.Add(Me.LabelZ)
        Me.Controls.Add(Me.LabelY)
        Me.Controls.Add(Me.LabelX)
        Me.Controls.Add(Me.CommentLabel)
        Me.Controls.Add(Me.Lb_基点1)
        Me.Controls.Add(Me.Lb_Msg)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(432, 176)
        Me.Name = "斜距離作図"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "斜距離作図"
        Me.ResumeLayout(False)

    End Sub
#End Region

    Friend WithEvents LabelX As System.Windows.Forms.Label
    Friend WithEvents LabelY As System.Windows.Forms.Label
    Friend WithEvents LabelZ As System.Windows.Forms.Label
    Friend WithEvents Lb_勾配 As System.Windows.Forms.Label
    Friend WithEvents Bt_中止 As System.Windows.Forms.Button
    Friend WithEvents Lb_測点 As System.Windows.Forms.Label
    Friend WithEvents Lb_基点1 As System.Windows.Forms.Label
    Friend WithEvents Cb_基点１ As System.Windows.Forms.ComboBox
    Friend WithEvents Lb_Fm1_x As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm1_y As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm1_z As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm2_z As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm2_y As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm2_x As System.Windows.Forms.Label
    Friend WithEvents Cb_基点２ As System.Windows.Forms.ComboBox
    Friend WithEvents Lbb_勾配 As System.Windows.Forms.Label
    Friend WithEvents Lb_距離 As System.Windows.Forms.Label
    Friend WithEvents Lb_基点２ As System.Windows.Forms.Label
    Friend WithEvents Lbb_距離 As System.Windows.Forms.Label
    Friend WithEvents CommentLabel As System.Windows.Forms.Label
    Friend WithEvents Lb_斜距離 As System.Windows.Forms.Label
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents Lbb_斜距離 As System.Windows.Forms.Label
    Friend WithEvents TBox_Keta As System.Windows.Forms.TextBox
    Friend WithEvents LB_S_Keta As System.Windows.Forms.Label
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label

End Class
