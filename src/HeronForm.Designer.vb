Partial Class HeronForm
	Inherits IxleVan.CommonForm

	'フォームはコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private components As System.ComponentModel.IContainer
	Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
	Friend WithEvents PointLabel As System.Windows.Forms.Label
	Friend WithEvents XLabel As System.Windows.Forms.Label
	Friend WithEvents YLabel As System.Windows.Forms.Label
	Friend WithEvents ZLabel As System.Windows.Forms.Label
	Friend WithEvents Lb_測点 As System.Windows.Forms.Label
	Friend WithEvents OkButton As System.Windows.Forms.Button
	Friend WithEvents Calc_Chk_Z As System.Windows.Forms.RadioButton
	Friend WithEvents H_Menu As System.Windows.Forms.MainMenu
	Friend WithEvents Menu_Calc_Get As System.Windows.Forms.MenuItem
	Friend WithEvents Menu_Calc_End As System.Windows.Forms.MenuItem
	Friend WithEvents Menu_Sten As System.Windows.Forms.MenuItem
	Friend WithEvents M_Sten_Del As System.Windows.Forms.MenuItem
	Friend WithEvents Calc_Sten As System.Windows.Forms.TextBox
	Friend WithEvents Calc_DtGrid As System.Windows.Forms.DataGrid
	Friend WithEvents Calc_ZArea As System.Windows.Forms.Label
	Friend WithEvents Cbox_P0 As System.Windows.Forms.ComboBox
	Friend WithEvents Cbox_P1 As System.Windows.Forms.ComboBox
	Friend WithEvents Point0ZLabel As System.Windows.Forms.Label
	Friend WithEvents Point0YLabel As System.Windows.Forms.Label
	Friend WithEvents Point0XLabel As System.Windows.Forms.Label
	Friend WithEvents Point1XLabel As System.Windows.Forms.Label
	Friend WithEvents Cbox_P2 As System.Windows.Forms.ComboBox
	Friend WithEvents Point1ZLabel As System.Windows.Forms.Label
	Friend WithEvents Point1YLabel As System.Windows.Forms.Label
	Friend WithEvents Point2ZLabel As System.Windows.Forms.Label
	Friend WithEvents Point2YLabel As System.Windows.Forms.Label
	Friend WithEvents Point2XLabel As System.Windows.Forms.Label
	Friend WithEvents TBox_Keta As System.Windows.Forms.TextBox
	Friend WithEvents LB_S_Keta As System.Windows.Forms.Label
	Friend WithEvents M_Sten_Mov As System.Windows.Forms.MenuItem '測点移動
	Friend WithEvents StartStationMenuItem As System.Windows.Forms.MenuItem '開始測点
	Friend WithEvents Lb_部分面積 As System.Windows.Forms.Label
	Friend WithEvents Calc_AllArea As System.Windows.Forms.Label
	Friend WithEvents Lb_合計面積 As System.Windows.Forms.Label
	Friend WithEvents Lb_Msg As System.Windows.Forms.Label
	Friend WithEvents Bt_ten_OUT As System.Windows.Forms.Button

	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Cbox_P0 = New System.Windows.Forms.ComboBox
        Me.CancelButton = New System.Windows.Forms.Button
        Me.Cbox_P1 = New System.Windows.Forms.ComboBox
        Me.Cbox_P2 = New System.Windows.Forms.ComboBox
        Me.PointLabel = New System.Windows.Forms.Label
        Me.XLabel = New System.Windows.Forms.Label
        Me.YLabel = New System.Windows.Forms.Label
        Me.ZLabel = New System.Windows.Forms.Label
        Me.Point0ZLabel = New System.Windows.Forms.Label
        Me.Point0YLabel = New System.Windows.Forms.Label
        Me.Point0XLabel = New System.Windows.Forms.Label
        Me.Point1ZLabel = New System.Windows.Forms.Label
        Me.Point1YLabel = New System.Windows.Forms.Label
        Me.Point1XLabel = New System.Windows.Forms.Label
        Me.Point2ZLabel = New System.Windows.Forms.Label
        Me.Point2YLabel = New System.Windows.Forms.Label
        Me.Point2XLabel = New System.Windows.Forms.Label
        Me.Calc_Chk_Z = New System.Windows.Forms.RadioButton
        Me.Lb_測点 = New System.Windows.Forms.Label
        Me.OkButton = New System.Windows.Forms.Button
        Me.H_Menu = New System.Windows.Forms.MainMenu(Me.components)
        Me.Menu_Calc_End = New System.Windows.Forms.MenuItem
        Me.Menu_Calc_Get = New System.Windows.Forms.MenuItem
        Me.Menu_Sten = New System.Windows.Forms.MenuItem
        Me.M_Sten_Mov = New System.Windows.Forms.MenuItem
        Me.M_Sten_Del = New System.Windows.Forms.MenuItem
        Me.StartStationMenuItem = New System.Windows.Forms.MenuItem
        Me.Calc_Sten = New System.Windows.Forms.TextBox
        Me.Calc_DtGrid = New System.Windows.Forms.DataGrid
        Me.Lb_部分面積 = New System.Windows.Forms.Label
        Me.Calc_ZArea = New System.Windows.Forms.Label
        Me.TBox_Keta = New System.Windows.Forms.TextBox
        Me.LB_S_Keta = New System.Windows.Forms.Label
        Me.Calc_AllArea = New System.Windows.Forms.Label
        Me.Lb_合計面積 = New System.Windows.Forms.Label
        Me.Lb_Msg = New System.Windows.Forms.Label
        Me.Bt_ten_OUT = New System.Windows.Forms.Button
        CType(Me.Calc_DtGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Cbox_P0
        '
        Me.Cbox_P0.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Cbox_P0.Enabled = False
        Me.Cbox_P0.Location = New System.Drawing.Point(88, 32)
        Me.Cbox_P0.Name = "Cbox_P0"
        Me.Cbox_P0.Size = New System.Drawing.Size(112, 20)
        Me.Cbox_P0.TabIndex = 3
        Me.Cbox_P0.Text = "cp1"
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Location = New System.Drawing.Point(312, 273)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(96, 24)
        Me.CancelButton.TabIndex = 2
        Me.CancelButton.Text = "キャンセル"
        '
        'Cbox_P1
        '
        Me.Cbox_P1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Cbox_P1.Enabled = False
        Me.Cbox_P1.Location = New System.Drawing.Point(88, 56)
        Me.Cbox_P1.Name = "Cbox_P1"
        Me.Cbox_P1.Size = New System.Drawing.Size(112, 20)
        Me.Cbox_P1.TabIndex = 7
        Me.Cbox_P1.Text = "cp2"
        '
        'Cbox_P2
        '
        Me.Cbox_P2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Cbox_P2.Enabled = False
        Me.Cbox_P2.Location = New System.Drawing.Point(88, 80)
        Me.Cbox_P2.Name = "Cbox_P2"
        Me.Cbox_P2.Size = New System.Drawing.Size(112, 20)
        Me.Cbox_P2.TabIndex = 11
        Me.Cbox_P2.Text = "cp3"
        '
        'PointLabel
        '
        Me.PointLabel.Location = New System.Drawing.Point(96, 8)
        Me.PointLabel.Name = "PointLabel"
        Me.PointLabel.Size = New System.Drawing.Size(72, 16)
        Me.PointLabel.TabIndex = 19
        Me.PointLabel.Text = "ポイント"
        Me.PointLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'XLabel
        '
        Me.XLabel.Location = New System.Drawing.Point(208, 8)
        Me.XLabel.Name = "XLabel"
        Me.XLabel.Size = New System.Drawing.Size(96, 16)
        Me.XLabel.TabIndex = 20
        Me.XLabel.Text = "x"
        Me.XLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'YLabel
        '
        Me.YLabel.Location = New System.Drawing.Point(312, 8)
        Me.YLabel.Name = "YLabel"
        Me.YLabel.Size = New System.Drawing.Size(96, 16)
        Me.YLabel.TabIndex = 21
        Me.YLabel.Text = "y"
        Me.YLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ZLabel
        '
        Me.ZLabel.Location = New System.Drawing.Point(416, 8)
        Me.ZLabel.Name = "ZLabel"
        Me.ZLabel.Size = New System.Drawing.Size(96, 16)
        Me.ZLabel.TabIndex = 22
        Me.ZLabel.Text = "z"
        Me.ZLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Point0ZLabel
        '
        Me.Point0ZLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Point0ZLabel.Location = New System.Drawing.Point(416, 32)
        Me.Point0ZLabel.Name = "Point0ZLabel"
        Me.Point0ZLabel.Size = New System.Drawing.Size(96, 20)
        Me.Point0ZLabel.TabIndex = 6
        Me.Point0ZLabel.Text = "z"
        Me.Point0ZLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Point0YLabel
        '
        Me.Point0YLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Point0YLabel.Location = New System.Drawing.Point(312, 32)
        Me.Point0YLabel.Name = "Point0YLabel"
        Me.Point0YLabel.Size = New System.Drawing.Size(96, 20)
        Me.Point0YLabel.TabIndex = 5
        Me.Point0YLabel.Text = "y"
        Me.Point0YLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Point0XLabel
        '
        Me.Point0XLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Point0XLabel.Location = New System.Drawing.Point(208, 32)
        Me.Point0XLabel.Name = "Point0XLabel"
        Me.Point0XLabel.Size = New System.Drawing.Size(96, 20)
        Me.Point0XLabel.TabIndex = 4
        Me.Point0XLabel.Text = "x"
        Me.Point0XLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Point1ZLabel
        '
        Me.Point1ZLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Point1ZLabel.Location = New System.Drawing.Point(416, 56)
        Me.Point1ZLabel.Name = "Point1ZLabel"
        Me.Point1ZLabel.Size = New System.Drawing.Size(96, 20)
        Me.Point1ZLabel.TabIndex = 10
        Me.Point1ZLabel.Text = "z"
        Me.Point1ZLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Point1YLabel
        '
        Me.Point1YLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Point1YLabel.Location = New System.Drawing.Point(312, 56)
        Me.Point1YLabel.Name = "Point1YLabel"
        Me.Point1YLabel.Size = New System.Drawing.Size(96, 20)
        Me.Point1YLabel.TabIndex = 9
        Me.Point1YLabel.Text = "y"
        Me.Point1YLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Point1XLabel
        '
        Me.Point1XLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Point1XLabel.Location = New System.Drawing.Point(208, 56)
        Me.Point1XLabel.Name = "Point1XLabel"
        Me.Point1XLabel.Size = New System.Drawing.Size(96, 20)
        Me.Point1XLabel.TabIndex = 8
        Me.Point1XLabel.Text = "x"
        Me.Point1XLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Point2ZLabel
        '
        Me.Point2ZLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Point2ZLabel.Location = New System.Drawing.Point(416, 80)
        Me.Point2ZLabel.Name = "Point2ZLabel"
        Me.Point2ZLabel.Size = New System.Drawing.Size(96, 20)
        Me.Point2ZLabel.TabIndex = 14
        Me.Point2ZLabel.Text = "z"
        Me.Point2ZLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Point2YLabel
        '
        Me.Point2YLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Point2YLabel.Location = New System.Drawing.Point(312, 80)
        Me.Point2YLabel.Name = "Point2YLabel"
        Me.Point2YLabel.Size = New System.Drawing.Size(96, 20)
        Me.Point2YLabel.TabIndex = 13
        Me.Point2YLabel.Text = "y"
        Me.Point2YLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Point2XLabel
        '
        Me.Point2XLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Point2XLabel.Location = New System.Drawing.Point(208, 80)
        Me.Point2XLabel.Name = "Point2XLabel"
        Me.Point2XLabel.Size = New System.Drawing.Size(96, 20)
        Me.Point2XLabel.TabIndex = 12
        Me.Point2XLabel.Text = "x"
        Me.Point2XLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Calc_Chk_Z
        '
        Me.Calc_Chk_Z.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Calc_Chk_Z.AutoCheck = False
        Me.Calc_Chk_Z.Checked = True
        Me.Calc_Chk_Z.Location = New System.Drawing.Point(112, 276)
        Me.Calc_Chk_Z.Name = "Calc_Chk_Z"
        Me.Calc_Chk_Z.Size = New System.Drawing.Size(128, 19)
        Me.Calc_Chk_Z.TabIndex = 18
        Me.Calc_Chk_Z.Text = " 計算にｚ座標を使う"
        '
        'Lb_測点
        '
        Me.Lb_測点.Location = New System.Drawing.Point(16, 8)
        Me.Lb_測点.Name = "Lb_測点"
        Me.Lb_測点.Size = New System.Drawing.Size(40, 16)
        Me.Lb_測点.TabIndex = 17
        Me.Lb_測点.Text = "測点"
        Me.Lb_測点.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.Location = New System.Drawing.Point(416, 273)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(96, 24)
        Me.OkButton.TabIndex = 1
        Me.OkButton.Text = "OK"
        '
        'H_Menu
        '
        Me.H_Menu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Menu_Calc_End, Me.Menu_Calc_Get, Me.Menu_Sten})
        '
        'Menu_Calc_End
        '
        Me.Menu_Calc_End.Index = 0
        Me.Menu_Calc_End.Text = "破棄終了"
        '
        'Menu_Calc_Get
        '
        Me.Menu_Calc_Get.Index = 1
        Me.Menu_Calc_Get.Text = "取込終了"
        '
        'Menu_Sten
        '
        Me.Menu_Sten.Index = 2
        Me.Menu_Sten.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.M_Sten_Mov, Me.M_Sten_Del, Me.StartStationMenuItem})
        Me.Menu_Sten.Text = "測　点"
        '
        'M_Sten_Mov
        '
        Me.M_Sten_Mov.Index = 0
        Me.M_Sten_Mov.Text = "移　動"
        '
        'M_Sten_Del
        '
        Me.M_Sten_Del.Index = 1
        Me.M_Sten_Del.Text = "削　除"
        '
        'StartStationMenuItem
        '
        Me.StartStationMenuItem.Index = 2
        Me.StartStationMenuItem.Text = "開始測点"
        '
        'Calc_Sten
        '
        Me.Calc_Sten.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Calc_Sten.Enabled = False
        Me.Calc_Sten.Location = New System.Drawing.Point(8, 32)
        Me.Calc_Sten.Name = "Calc_Sten"
        Me.Calc_Sten.Size = New System.Drawing.Size(56, 19)
        Me.Calc_Sten.TabIndex = 0
        Me.Calc_Sten.Text = "sten"
        Me.Calc_Sten.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Calc_DtGrid
        '
        Me.Calc_DtGrid.DataMember = ""
        Me.Calc_DtGrid.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.Calc_DtGrid.Location = New System.Drawing.Point(8, 136)
        Me.Calc_DtGrid.Name = "Calc_DtGrid"
        Me.Calc_DtGrid.Size = New System.Drawing.Size(504, 136)
        Me.Calc_DtGrid.TabIndex = 16
        '
        'Lb_部分面積
        '
        Me.Lb_部分面積.Location = New System.Drawing.Point(184, 112)
        Me.Lb_部分面積.Name = "Lb_部分面積"
        Me.Lb_部分面積.Size = New System.Drawing.Size(64, 20)
        Me.Lb_部分面積.TabIndex = 23
        Me.Lb_部分面積.Text = "部分面積 : "
        Me.Lb_部分面積.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Calc_ZArea
        '
        Me.Calc_ZArea.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Calc_ZArea.Location = New System.Drawing.Point(248, 112)
        Me.Calc_ZArea.Name = "Calc_ZArea"
        Me.Calc_ZArea.Size = New System.Drawing.Size(96, 20)
        Me.Calc_ZArea.TabIndex = 15
        Me.Calc_ZArea.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TBox_Keta
        '
        Me.TBox_Keta.Location = New System.Drawing.Point(8, 113)
        Me.TBox_Keta.MaxLength = 1
        Me.TBox_Keta.Name = "TBox_Keta"
        Me.TBox_Keta.Size = New System.Drawing.Size(24, 19)
        Me.TBox_Keta.TabIndex = 24
        Me.TBox_Keta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LB_S_Keta
        '
        Me.LB_S_Keta.Location = New System.Drawing.Point(32, 112)
        Me.LB_S_Keta.Name = "LB_S_Keta"
        Me.LB_S_Keta.Size = New System.Drawing.Size(112, 20)
        Me.LB_S_Keta.TabIndex = 25
        Me.LB_S_Keta.Text = "CAD出力小数桁数"
        Me.LB_S_Keta.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Calc_AllArea
        '
        Me.Calc_AllArea.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Calc_AllArea.Location = New System.Drawing.Point(416, 112)
        Me.Calc_AllArea.Name = "Calc_AllArea"
        Me.Calc_AllArea.Size = New System.Drawing.Size(96, 20)
        Me.Calc_AllArea.TabIndex = 67
        Me.Calc_AllArea.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_合計面積
        '
        Me.Lb_合計面積.Location = New System.Drawing.Point(352, 112)
        Me.Lb_合計面積.Name = "Lb_合計面積"
        Me.Lb_合計面積.Size = New System.Drawing.Size(64, 20)
        Me.Lb_合計面積.TabIndex = 68
        Me.Lb_合計面積.Text = "合計面積 : "
        Me.Lb_合計面積.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.Lb_Msg.Size = New System.Drawing.Size(520, 305)
        Me.Lb_Msg.TabIndex = 69
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_ten_OUT
        '
        Me.Bt_ten_OUT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_ten_OUT.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Bt_ten_OUT.Location = New System.Drawing.Point(8, 274)
        Me.Bt_ten_OUT.Name = "Bt_ten_OUT"
        Me.Bt_ten_OUT.Size = New System.Drawing.Size(96, 23)
        Me.Bt_ten_OUT.TabIndex = 70
        Me.Bt_ten_OUT.Text = "展開図出力"
        Me.Bt_ten_OUT.UseVisualStyleBackColor = False
        '
        'HeronForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(512, 298)
        Me.ControlBox = False
        Me.Controls.Add(Me.Bt_ten_OUT)
        Me.Controls.Add(Me.Calc_AllArea)
        Me.Controls.Add(Me.Lb_合計面積)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.LB_S_Keta)
        Me.Controls.Add(Me.TBox_Keta)
        Me.Controls.Add(Me.Calc_Sten)
        Me.Controls.Add(Me.Calc_Chk_Z)
        Me.Controls.Add(Me.Calc_ZArea)
        Me.Controls.Add(Me.Lb_部分面積)
        Me.Controls.Add(Me.Lb_測点)
        Me.Controls.Add(Me.Point2ZLabel)
        Me.Controls.Add(Me.Point2YLabel)
        Me.Controls.Add(Me.Point2XLabel)
        Me.Controls.Add(Me.Point1ZLabel)
        Me.Controls.Add(Me.Point1YLabel)
        Me.Controls.Add(Me.Point1XLabel)
        Me.Controls.Add(Me.Point0ZLabel)
        Me.Controls.Add(Me.Point0YLabel)
        Me.Controls.Add(Me.Point0XLabel)
        Me.Controls.Add(Me.ZLabel)
        Me.Controls.Add(Me.YLabel)
        Me.Controls.Add(Me.XLabel)
        Me.Controls.Add(Me.PointLabel)
        Me.Controls.Add(Me.Cbox_P2)
        Me.Controls.Add(Me.Cbox_P1)
        Me.Controls.Add(Me.Cbox_P0)
        Me.Controls.Add(Me.Calc_DtGrid)
        Me.Controls.Add(Me.Lb_Msg)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(528, 358)
        Me.Menu = Me.H_Menu
        Me.Name = "HeronForm"
        Me.Text = "既知点からヘロン面積計算"
        CType(Me.Calc_DtGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
