Partial Class HeronNewPointForm
    Inherits CommonForm

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents PointLabel As System.Windows.Forms.Label
    Friend WithEvents XLabel As System.Windows.Forms.Label
    Friend WithEvents YLabel As System.Windows.Forms.Label
    Friend WithEvents ZLabel As System.Windows.Forms.Label
    Friend WithEvents Lb_測点 As System.Windows.Forms.Label
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents H_Menu As System.Windows.Forms.MainMenu
    Friend WithEvents Menu_Calc_Get As System.Windows.Forms.MenuItem
    Friend WithEvents Menu_Calc_End As System.Windows.Forms.MenuItem
    Friend WithEvents Menu_Sten As System.Windows.Forms.MenuItem
    Friend WithEvents M_Sten_Del As System.Windows.Forms.MenuItem
    Friend WithEvents Calc_Sten As System.Windows.Forms.TextBox
    Friend WithEvents Calc_DtGrid As System.Windows.Forms.DataGrid
    Friend WithEvents Calc_ZArea As System.Windows.Forms.Label
    Friend WithEvents LB_P0_z As System.Windows.Forms.Label
    Friend WithEvents LB_P0_y As System.Windows.Forms.Label
    Friend WithEvents LB_P0_x As System.Windows.Forms.Label
    Friend WithEvents LB_P1_x As System.Windows.Forms.Label
    Friend WithEvents LB_P1_z As System.Windows.Forms.Label
    Friend WithEvents LB_P1_y As System.Windows.Forms.Label
    Friend WithEvents TBox_Keta As System.Windows.Forms.TextBox
    Friend WithEvents LB_S_Keta As System.Windows.Forms.Label
    Friend WithEvents M_Sten_Mov As System.Windows.Forms.MenuItem
    Friend WithEvents M_Stn_Bgn As System.Windows.Forms.MenuItem
    Friend WithEvents Tb_辺長0 As System.Windows.Forms.TextBox
    Friend WithEvents Lb_辺長 As System.Windows.Forms.Label
    Friend WithEvents Tb_辺長1 As System.Windows.Forms.TextBox
    Friend WithEvents Lb_P0 As System.Windows.Forms.Label
    Friend WithEvents Lb_P1 As System.Windows.Forms.Label
    Friend WithEvents Lb_部分面積 As System.Windows.Forms.Label
    Friend WithEvents Calc_AllArea As System.Windows.Forms.Label
    Friend WithEvents Lb_合計面積 As System.Windows.Forms.Label
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.PointLabel = New System.Windows.Forms.Label()
        Me.XLabel = New System.Windows.Forms.Label()
        Me.YLabel = New System.Windows.Forms.Label()
        Me.ZLabel = New System.Windows.Forms.Label()
        Me.LB_P0_z = New System.Windows.Forms.Label()
        Me.LB_P0_y = New System.Windows.Forms.Label()
        Me.LB_P0_x = New System.Windows.Forms.Label()
        Me.LB_P1_z = New System.Windows.Forms.Label()
        Me.LB_P1_y = New System.Windows.Forms.Label()
        Me.LB_P1_x = New System.Windows.Forms.Label()
        Me.Lb_測点 = New System.Windows.Forms.Label()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.H_Menu = New System.Windows.Forms.MainMenu(Me.components)
        Me.Menu_Calc_End = New System.Windows.Forms.MenuItem()
        Me.Menu_Calc_Get = New System.Windows.Forms.MenuItem()
        Me.Menu_Sten = New System.Windows.Forms.MenuItem()
        Me.M_Sten_Mov = New System.Windows.Forms.MenuItem()
        Me.M_Sten_Del = New System.Windows.Forms.MenuItem()
        Me.M_Stn_Bgn = New System.Windows.Forms.MenuItem()
        Me.Calc_Sten = New System.Windows.Forms.TextBox()
        Me.Calc_DtGrid = New System.Windows.Forms.DataGrid()
        Me.Lb_部分面積 = New System.Windows.Forms.Label()
        Me.Calc_ZArea = New System.Windows.Forms.Label()
        Me.TBox_Keta = New System.Windows.Forms.TextBox()
        Me.LB_S_Keta = New System.Windows.Forms.Label()
        Me.Tb_辺長0 = New System.Windows.Forms.TextBox()
        Me.Lb_辺長 = New System.Windows.Forms.Label()
        Me.Tb_辺長1 = New System.Windows.Forms.TextBox()
        Me.Lb_P0 = New System.Windows.Forms.Label()
        Me.Lb_P1 = New System.Windows.Forms.Label()
        Me.Calc_AllArea = New System.Windows.Forms.Label()
        Me.Lb_合計面積 = New System.Windows.Forms.Label()
        Me.Lb_Msg = New System.Windows.Forms.Label()
        CType(Me.Calc_DtGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Location = New System.Drawing.Point(152, 243)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(88, 24)
        Me.CancelButton.TabIndex = 2
        Me.CancelButton.Text = "キャンセル"
        '
        'PointLabel
        '
        Me.PointLabel.Location = New System.Drawing.Point(48, 8)
        Me.PointLabel.Name = "PointLabel"
        Me.PointLabel.Size = New System.Drawing.Size(48, 16)
        Me.PointLabel.TabIndex = 19
        Me.PointLabel.Text = "ポイント"
        Me.PointLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'XLabel
        '
        Me.XLabel.Location = New System.Drawing.Point(160, 8)
        Me.XLabel.Name = "XLabel"
        Me.XLabel.Size = New System.Drawing.Size(88, 16)
        Me.XLabel.TabIndex = 20
        Me.XLabel.Text = "x"
        Me.XLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'YLabel
        '
        Me.YLabel.Location = New System.Drawing.Point(248, 8)
        Me.YLabel.Name = "YLabel"
        Me.YLabel.Size = New System.Drawing.Size(88, 16)
        Me.YLabel.TabIndex = 21
        Me.YLabel.Text = "y"
        Me.YLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ZLabel
        '
        Me.ZLabel.Location = New System.Drawing.Point(-24, 248)
        Me.ZLabel.Name = "ZLabel"
        Me.ZLabel.Size = New System.Drawing.Size(96, 16)
        Me.ZLabel.TabIndex = 22
        Me.ZLabel.Text = "z"
        Me.ZLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LB_P0_z
        '
        Me.LB_P0_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LB_P0_z.Location = New System.Drawing.Point(-24, 272)
        Me.LB_P0_z.Name = "LB_P0_z"
        Me.LB_P0_z.Size = New System.Drawing.Size(96, 20)
        Me.LB_P0_z.TabIndex = 6
        Me.LB_P0_z.Text = "z"
        Me.LB_P0_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P0_y
        '
        Me.LB_P0_y.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LB_P0_y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P0_y.Location = New System.Drawing.Point(248, 32)
        Me.LB_P0_y.Name = "LB_P0_y"
        Me.LB_P0_y.Size = New System.Drawing.Size(88, 20)
        Me.LB_P0_y.TabIndex = 5
        Me.LB_P0_y.Text = "y"
        Me.LB_P0_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P0_x
        '
        Me.LB_P0_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LB_P0_x.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P0_x.Location = New System.Drawing.Point(160, 32)
        Me.LB_P0_x.Name = "LB_P0_x"
        Me.LB_P0_x.Size = New System.Drawing.Size(88, 20)
        Me.LB_P0_x.TabIndex = 4
        Me.LB_P0_x.Text = "x"
        Me.LB_P0_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P1_z
        '
        Me.LB_P1_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LB_P1_z.Location = New System.Drawing.Point(-24, 296)
        Me.LB_P1_z.Name = "LB_P1_z"
        Me.LB_P1_z.Size = New System.Drawing.Size(96, 20)
        Me.LB_P1_z.TabIndex = 10
        Me.LB_P1_z.Text = "z"
        Me.LB_P1_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P1_y
        '
        Me.LB_P1_y.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LB_P1_y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P1_y.Location = New System.Drawing.Point(248, 56)
        Me.LB_P1_y.Name = "LB_P1_y"
        Me.LB_P1_y.Size = New System.Drawing.Size(88, 20)
        Me.LB_P1_y.TabIndex = 9
        Me.LB_P1_y.Text = "y"
        Me.LB_P1_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P1_x
        '
        Me.LB_P1_x.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LB_P1_x.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P1_x.Location = New System.Drawing.Point(160, 56)
        Me.LB_P1_x.Name = "LB_P1_x"
        Me.LB_P1_x.Size = New System.Drawing.Size(88, 20)
        Me.LB_P1_x.TabIndex = 8
        Me.LB_P1_x.Text = "x"
        Me.LB_P1_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_測点
        '
        Me.Lb_測点.Location = New System.Drawing.Point(8, 8)
        Me.Lb_測点.Name = "Lb_測点"
        Me.Lb_測点.Size = New System.Drawing.Size(40, 16)
        Me.Lb_測点.TabIndex = 17
        Me.Lb_測点.Text = "測点"
        Me.Lb_測点.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.Location = New System.Drawing.Point(248, 243)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(88, 24)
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
        Me.Menu_Sten.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.M_Sten_Mov, Me.M_Sten_Del, Me.M_Stn_Bgn})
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
        'M_Stn_Bgn
        '
        Me.M_Stn_Bgn.Index = 2
        Me.M_Stn_Bgn.Text = "開始測点"
        '
        'Calc_Sten
        '
        Me.Calc_Sten.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Calc_Sten.Enabled = False
        Me.Calc_Sten.Location = New System.Drawing.Point(8, 32)
        Me.Calc_Sten.Name = "Calc_Sten"
        Me.Calc_Sten.Size = New System.Drawing.Size(40, 19)
        Me.Calc_Sten.TabIndex = 0
        Me.Calc_Sten.Text = "sten"
        Me.Calc_Sten.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Calc_DtGrid
        '
        Me.Calc_DtGrid.DataMember = ""
        Me.Calc_DtGrid.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.Calc_DtGrid.Location = New System.Drawing.Point(8, 104)
        Me.Calc_DtGrid.Name = "Calc_DtGrid"
        Me.Calc_DtGrid.Size = New System.Drawing.Size(328, 136)
        Me.Calc_DtGrid.TabIndex = 16
        '
        'Lb_部分面積
        '
        Me.Lb_部分面積.Location = New System.Drawing.Point(8, 80)
        Me.Lb_部分面積.Name = "Lb_部分面積"
        Me.Lb_部分面積.Size = New System.Drawing.Size(64, 20)
        Me.Lb_部分面積.TabIndex = 23
        Me.Lb_部分面積.Text = "部分面積 : "
        Me.Lb_部分面積.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Calc_ZArea
        '
        Me.Calc_ZArea.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Calc_ZArea.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Calc_ZArea.Location = New System.Drawing.Point(72, 80)
        Me.Calc_ZArea.Name = "Calc_ZArea"
        Me.Calc_ZArea.Size = New System.Drawing.Size(88, 20)
        Me.Calc_ZArea.TabIndex = 15
        Me.Calc_ZArea.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TBox_Keta
        '
        Me.TBox_Keta.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TBox_Keta.Location = New System.Drawing.Point(8, 243)
        Me.TBox_Keta.MaxLength = 1
        Me.TBox_Keta.Name = "TBox_Keta"
        Me.TBox_Keta.Size = New System.Drawing.Size(24, 19)
        Me.TBox_Keta.TabIndex = 24
        Me.TBox_Keta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LB_S_Keta
        '
        Me.LB_S_Keta.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LB_S_Keta.Location = New System.Drawing.Point(32, 243)
        Me.LB_S_Keta.Name = "LB_S_Keta"
        Me.LB_S_Keta.Size = New System.Drawing.Size(104, 20)
        Me.LB_S_Keta.TabIndex = 25
        Me.LB_S_Keta.Text = "CAD出力小数桁数"
        Me.LB_S_Keta.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tb_辺長0
        '
        Me.Tb_辺長0.Location = New System.Drawing.Point(96, 32)
        Me.Tb_辺長0.Name = "Tb_辺長0"
        Me.Tb_辺長0.Size = New System.Drawing.Size(64, 19)
        Me.Tb_辺長0.TabIndex = 60
        Me.Tb_辺長0.Text = "Tb_辺長0"
        Me.Tb_辺長0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lb_辺長
        '
        Me.Lb_辺長.Location = New System.Drawing.Point(96, 8)
        Me.Lb_辺長.Name = "Lb_辺長"
        Me.Lb_辺長.Size = New System.Drawing.Size(64, 16)
        Me.Lb_辺長.TabIndex = 61
        Me.Lb_辺長.Text = "辺長"
        Me.Lb_辺長.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tb_辺長1
        '
        Me.Tb_辺長1.Location = New System.Drawing.Point(96, 56)
        Me.Tb_辺長1.Name = "Tb_辺長1"
        Me.Tb_辺長1.Size = New System.Drawing.Size(64, 19)
        Me.Tb_辺長1.TabIndex = 62
        Me.Tb_辺長1.Text = "Tb_辺長1"
        Me.Tb_辺長1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lb_P0
        '
        Me.Lb_P0.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_P0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_P0.Location = New System.Drawing.Point(48, 32)
        Me.Lb_P0.Name = "Lb_P0"
        Me.Lb_P0.Size = New System.Drawing.Size(48, 19)
        Me.Lb_P0.TabIndex = 63
        Me.Lb_P0.Text = "Lb_P0"
        Me.Lb_P0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_P1
        '
        Me.Lb_P1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_P1.Location = New System.Drawing.Point(48, 56)
        Me.Lb_P1.Name = "Lb_P1"
        Me.Lb_P1.Size = New System.Drawing.Size(48, 19)
        Me.Lb_P1.TabIndex = 64
        Me.Lb_P1.Text = "Lb_P1"
        Me.Lb_P1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Calc_AllArea
        '
        Me.Calc_AllArea.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Calc_AllArea.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Calc_AllArea.Location = New System.Drawing.Point(248, 80)
        Me.Calc_AllArea.Name = "Calc_AllArea"
        Me.Calc_AllArea.Size = New System.Drawing.Size(88, 20)
        Me.Calc_AllArea.TabIndex = 65
        Me.Calc_AllArea.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_合計面積
        '
        Me.Lb_合計面積.Location = New System.Drawing.Point(176, 80)
        Me.Lb_合計面積.Name = "Lb_合計面積"
        Me.Lb_合計面積.Size = New System.Drawing.Size(72, 20)
        Me.Lb_合計面積.TabIndex = 66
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
        Me.Lb_Msg.Size = New System.Drawing.Size(344, 275)
        Me.Lb_Msg.TabIndex = 67
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HeronNewPointForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(336, 268)
        Me.ControlBox = False
        Me.Controls.Add(Me.Calc_AllArea)
        Me.Controls.Add(Me.Lb_合計面積)
        Me.Controls.Add(Me.Lb_P1)
        Me.Controls.Add(Me.Lb_P0)
        Me.Controls.Add(Me.Tb_辺長1)
        Me.Controls.Add(Me.Tb_辺長0)
        Me.Controls.Add(Me.TBox_Keta)
        Me.Controls.Add(Me.Calc_Sten)
        Me.Controls.Add(Me.Lb_辺長)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.LB_S_Keta)
        Me.Controls.Add(Me.Calc_ZArea)
        Me.Controls.Add(Me.Lb_部分面積)
        Me.Controls.Add(Me.Lb_測点)
        Me.Controls.Add(Me.LB_P1_z)
        Me.Controls.Add(Me.LB_P1_y)
        Me.Controls.Add(Me.LB_P1_x)
        Me.Controls.Add(Me.LB_P0_z)
        Me.Controls.Add(Me.LB_P0_y)
        Me.Controls.Add(Me.LB_P0_x)
        Me.Controls.Add(Me.ZLabel)
        Me.Controls.Add(Me.YLabel)
        Me.Controls.Add(Me.XLabel)
        Me.Controls.Add(Me.PointLabel)
        Me.Controls.Add(Me.Calc_DtGrid)
        Me.Controls.Add(Me.Lb_Msg)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(352, 328)
        Me.Menu = Me.H_Menu
        Me.Name = "HeronNewPointForm"
        Me.Text = "新点からヘロン面積計算"
        CType(Me.Calc_DtGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
