Partial Class HeronNewPointForm2
    Inherits CommonForm

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    'Form は、コンポーネント一覧に後処理を実行するために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents Lb_x As System.Windows.Forms.Label
    Friend WithEvents Lb_y As System.Windows.Forms.Label
    Friend WithEvents Lb_z As System.Windows.Forms.Label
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
    Friend WithEvents LB_P2_z As System.Windows.Forms.Label
    Friend WithEvents LB_P2_y As System.Windows.Forms.Label
    Friend WithEvents LB_P2_x As System.Windows.Forms.Label
    Friend WithEvents TBox_Keta As System.Windows.Forms.TextBox
    Friend WithEvents LB_S_Keta As System.Windows.Forms.Label
    Friend WithEvents M_Sten_Mov As System.Windows.Forms.MenuItem
    Friend WithEvents M_Stn_Bgn As System.Windows.Forms.MenuItem
    Friend WithEvents Lb_部分面積 As System.Windows.Forms.Label
    Friend WithEvents Calc_AllArea As System.Windows.Forms.Label
    Friend WithEvents Lb_合計面積 As System.Windows.Forms.Label
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label
    Friend WithEvents Lb_p As System.Windows.Forms.Label
    Friend WithEvents Lb_P1 As System.Windows.Forms.Label
    Friend WithEvents Lb_P2 As System.Windows.Forms.Label
    Friend WithEvents Lb_P0 As System.Windows.Forms.Label

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.CancelButton = New System.Windows.Forms.Button
        Me.Lb_x = New System.Windows.Forms.Label
        Me.Lb_y = New System.Windows.Forms.Label
        Me.Lb_z = New System.Windows.Forms.Label
        Me.LB_P0_z = New System.Windows.Forms.Label
        Me.LB_P0_y = New System.Windows.Forms.Label
        Me.LB_P0_x = New System.Windows.Forms.Label
        Me.LB_P1_z = New System.Windows.Forms.Label
        Me.LB_P1_y = New System.Windows.Forms.Label
        Me.LB_P1_x = New System.Windows.Forms.Label
        Me.LB_P2_z = New System.Windows.Forms.Label
        Me.LB_P2_y = New System.Windows.Forms.Label
        Me.LB_P2_x = New System.Windows.Forms.Label
        Me.Lb_測点 = New System.Windows.Forms.Label
        Me.OkButton = New System.Windows.Forms.Button
        Me.H_Menu = New System.Windows.Forms.MainMenu(Me.components)
        Me.Menu_Calc_End = New System.Windows.Forms.MenuItem
        Me.Menu_Calc_Get = New System.Windows.Forms.MenuItem
        Me.Menu_Sten = New System.Windows.Forms.MenuItem
        Me.M_Sten_Mov = New System.Windows.Forms.MenuItem
        Me.M_Sten_Del = New System.Windows.Forms.MenuItem
        Me.M_Stn_Bgn = New System.Windows.Forms.MenuItem
        Me.Calc_Sten = New System.Windows.Forms.TextBox
        Me.Calc_DtGrid = New System.Windows.Forms.DataGrid
        Me.Lb_部分面積 = New System.Windows.Forms.Label
        Me.Calc_ZArea = New System.Windows.Forms.Label
        Me.TBox_Keta = New System.Windows.Forms.TextBox
        Me.LB_S_Keta = New System.Windows.Forms.Label
        Me.Calc_AllArea = New System.Windows.Forms.Label
        Me.Lb_合計面積 = New System.Windows.Forms.Label
        Me.Lb_Msg = New System.Windows.Forms.Label
        Me.Lb_P1 = New System.Windows.Forms.Label
        Me.Lb_P2 = New System.Windows.Forms.Label
        Me.Lb_P0 = New System.Windows.Forms.Label
        Me.Lb_p = New System.Windows.Forms.Label
        CType(Me.Calc_DtGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Location = New System.Drawing.Point(144, 259)
        Me.CancelButton.Name = "ﾍﾛﾝ_NG"
        Me.CancelButton.Size = New System.Drawing.Size(96, 24)
        Me.CancelButton.TabIndex = 2
        Me.CancelButton.Text = "キャンセル"
        '
        'Lb_x
        '
        Me.Lb_x.Location = New System.Drawing.Point(112, 8)
        Me.Lb_x.Name = "Lb_x"
        Me.Lb_x.Size = New System.Drawing.Size(96, 16)
        Me.Lb_x.TabIndex = 20
        Me.Lb_x.Text = "x"
        Me.Lb_x.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_y
        '
        Me.Lb_y.Location = New System.Drawing.Point(208, 8)
        Me.Lb_y.Name = "Lb_y"
        Me.Lb_y.Size = New System.Drawing.Size(96, 16)
        Me.Lb_y.TabIndex = 21
        Me.Lb_y.Text = "y"
        Me.Lb_y.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_z
        '
        Me.Lb_z.Location = New System.Drawing.Point(144, 280)
        Me.Lb_z.Name = "Lb_z"
        Me.Lb_z.Size = New System.Drawing.Size(96, 16)
        Me.Lb_z.TabIndex = 22
        Me.Lb_z.Text = "z"
        Me.Lb_z.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LB_P0_z
        '
        Me.LB_P0_z.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.LB_P0_z.Location = New System.Drawing.Point(144, 304)
        Me.LB_P0_z.Name = "LB_P0_z"
        Me.LB_P0_z.Size = New System.Drawing.Size(96, 20)
        Me.LB_P0_z.TabIndex = 6
        Me.LB_P0_z.Text = "z"
        Me.LB_P0_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P0_y
        '
        Me.LB_P0_y.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.LB_P0_y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P0_y.Location = New System.Drawing.Point(208, 24)
        Me.LB_P0_y.Name = "LB_P0_y"
        Me.LB_P0_y.Size = New System.Drawing.Size(96, 19)
        Me.LB_P0_y.TabIndex = 5
        Me.LB_P0_y.Text = "y"
        Me.LB_P0_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P0_x
        '
        Me.LB_P0_x.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.LB_P0_x.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P0_x.Location = New System.Drawing.Point(112, 24)
        Me.LB_P0_x.Name = "LB_P0_x"
        Me.LB_P0_x.Size = New System.Drawing.Size(96, 19)
        Me.LB_P0_x.TabIndex = 4
        Me.LB_P0_x.Text = "x"
        Me.LB_P0_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P1_z
        '
        Me.LB_P1_z.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.LB_P1_z.Location = New System.Drawing.Point(144, 328)
        Me.LB_P1_z.Name = "LB_P1_z"
        Me.LB_P1_z.Size = New System.Drawing.Size(96, 20)
        Me.LB_P1_z.TabIndex = 10
        Me.LB_P1_z.Text = "z"
        Me.LB_P1_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P1_y
        '
        Me.LB_P1_y.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.LB_P1_y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P1_y.Location = New System.Drawing.Point(208, 48)
        Me.LB_P1_y.Name = "LB_P1_y"
        Me.LB_P1_y.Size = New System.Drawing.Size(96, 19)
        Me.LB_P1_y.TabIndex = 9
        Me.LB_P1_y.Text = "y"
        Me.LB_P1_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P1_x
        '
        Me.LB_P1_x.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.LB_P1_x.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P1_x.Location = New System.Drawing.Point(112, 48)
        Me.LB_P1_x.Name = "LB_P1_x"
        Me.LB_P1_x.Size = New System.Drawing.Size(96, 19)
        Me.LB_P1_x.TabIndex = 8
        Me.LB_P1_x.Text = "x"
        Me.LB_P1_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P2_z
        '
        Me.LB_P2_z.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.LB_P2_z.Location = New System.Drawing.Point(144, 352)
        Me.LB_P2_z.Name = "LB_P2_z"
        Me.LB_P2_z.Size = New System.Drawing.Size(96, 20)
        Me.LB_P2_z.TabIndex = 14
        Me.LB_P2_z.Text = "z"
        Me.LB_P2_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P2_y
        '
        Me.LB_P2_y.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.LB_P2_y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P2_y.Location = New System.Drawing.Point(208, 72)
        Me.LB_P2_y.Name = "LB_P2_y"
        Me.LB_P2_y.Size = New System.Drawing.Size(96, 19)
        Me.LB_P2_y.TabIndex = 13
        Me.LB_P2_y.Text = "y"
        Me.LB_P2_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_P2_x
        '
        Me.LB_P2_x.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.LB_P2_x.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_P2_x.Location = New System.Drawing.Point(112, 72)
        Me.LB_P2_x.Name = "LB_P2_x"
        Me.LB_P2_x.Size = New System.Drawing.Size(96, 19)
        Me.LB_P2_x.TabIndex = 12
        Me.LB_P2_x.Text = "x"
        Me.LB_P2_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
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
        Me.OkButton.Location = New System.Drawing.Point(248, 259)
        Me.OkButton.Name = "ﾍﾛﾝ_OK"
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
        Me.Calc_Sten.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.Calc_Sten.Enabled = False
        Me.Calc_Sten.Location = New System.Drawing.Point(8, 24)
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
        Me.Calc_DtGrid.Location = New System.Drawing.Point(8, 120)
        Me.Calc_DtGrid.Name = "Calc_DtGrid"
        Me.Calc_DtGrid.Size = New System.Drawing.Size(336, 136)
        Me.Calc_DtGrid.TabIndex = 16
        '
        'Lb_部分面積
        '
        Me.Lb_部分面積.Location = New System.Drawing.Point(8, 96)
        Me.Lb_部分面積.Name = "Lb_部分面積"
        Me.Lb_部分面積.Size = New System.Drawing.Size(64, 20)
        Me.Lb_部分面積.TabIndex = 23
        Me.Lb_部分面積.Text = "部分面積 : "
        Me.Lb_部分面積.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Calc_ZArea
        '
        Me.Calc_ZArea.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(255, Byte), CType(192, Byte))
        Me.Calc_ZArea.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Calc_ZArea.Location = New System.Drawing.Point(72, 96)
        Me.Calc_ZArea.Name = "Calc_ZArea"
        Me.Calc_ZArea.Size = New System.Drawing.Size(96, 20)
        Me.Calc_ZArea.TabIndex = 15
        Me.Calc_ZArea.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TBox_Keta
        '
        Me.TBox_Keta.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TBox_Keta.Location = New System.Drawing.Point(11, 259)
        Me.TBox_Keta.MaxLength = 1
        Me.TBox_Keta.Name = "TBox_Keta"
        Me.TBox_Keta.Size = New System.Drawing.Size(24, 19)
        Me.TBox_Keta.TabIndex = 24
        Me.TBox_Keta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LB_S_Keta
        '
        Me.LB_S_Keta.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LB_S_Keta.Location = New System.Drawing.Point(27, 259)
        Me.LB_S_Keta.Name = "LB_S_Keta"
        Me.LB_S_Keta.Size = New System.Drawing.Size(112, 20)
        Me.LB_S_Keta.TabIndex = 25
        Me.LB_S_Keta.Text = "CAD出力小数桁数"
        Me.LB_S_Keta.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Calc_AllArea
        '
        Me.Calc_AllArea.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.Calc_AllArea.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Calc_AllArea.Location = New System.Drawing.Point(248, 96)
        Me.Calc_AllArea.Name = "Calc_AllArea"
        Me.Calc_AllArea.Size = New System.Drawing.Size(96, 20)
        Me.Calc_AllArea.TabIndex = 67
        Me.Calc_AllArea.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_合計面積
        '
        Me.Lb_合計面積.Location = New System.Drawing.Point(184, 96)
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
        Me.Lb_Msg.Size = New System.Drawing.Size(368, 299)
        Me.Lb_Msg.TabIndex = 69
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_P1
        '
        Me.Lb_P1.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_P1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_P1.Location = New System.Drawing.Point(72, 48)
        Me.Lb_P1.Name = "Lb_P1"
        Me.Lb_P1.Size = New System.Drawing.Size(32, 19)
        Me.Lb_P1.TabIndex = 70
        Me.Lb_P1.Text = "2"
        Me.Lb_P1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Lb_P2
        '
        Me.Lb_P2.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_P2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_P2.Location = New System.Drawing.Point(72, 72)
        Me.Lb_P2.Name = "Lb_P2"
        Me.Lb_P2.Size = New System.Drawing.Size(32, 19)
        Me.Lb_P2.TabIndex = 71
        Me.Lb_P2.Text = "3"
        Me.Lb_P2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Lb_P0
        '
        Me.Lb_P0.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_P0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_P0.Location = New System.Drawing.Point(72, 24)
        Me.Lb_P0.Name = "Lb_P0"
        Me.Lb_P0.Size = New System.Drawing.Size(32, 19)
        Me.Lb_P0.TabIndex = 19
        Me.Lb_P0.Text = "1"
        Me.Lb_P0.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Lb_p
        '
        Me.Lb_p.Location = New System.Drawing.Point(72, 8)
        Me.Lb_p.Name = "Lb_p"
        Me.Lb_p.Size = New System.Drawing.Size(32, 16)
        Me.Lb_p.TabIndex = 72
        Me.Lb_p.Text = "点番"
        Me.Lb_p.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HeronNewPointForm2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(344, 284)
        Me.ControlBox = False
        Me.Controls.Add(Me.Lb_p)
        Me.Controls.Add(Me.Lb_P2)
        Me.Controls.Add(Me.Lb_P1)
        Me.Controls.Add(Me.Calc_AllArea)
        Me.Controls.Add(Me.Lb_合計面積)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.LB_S_Keta)
        Me.Controls.Add(Me.TBox_Keta)
        Me.Controls.Add(Me.Calc_Sten)
        Me.Controls.Add(Me.Calc_ZArea)
        Me.Controls.Add(Me.Lb_部分面積)
        Me.Controls.Add(Me.Lb_測点)
        Me.Controls.Add(Me.LB_P2_y)
        Me.Controls.Add(Me.LB_P2_x)
        Me.Controls.Add(Me.LB_P1_y)
        Me.Controls.Add(Me.LB_P1_x)
        Me.Controls.Add(Me.LB_P0_y)
        Me.Controls.Add(Me.LB_P0_x)
        Me.Controls.Add(Me.Lb_y)
        Me.Controls.Add(Me.Lb_x)
        Me.Controls.Add(Me.Lb_P0)
        Me.Controls.Add(Me.Calc_DtGrid)
        Me.Controls.Add(Me.Lb_Msg)
        Me.Controls.Add(Me.LB_P2_z)
        Me.Controls.Add(Me.LB_P1_z)
        Me.Controls.Add(Me.LB_P0_z)
        Me.Controls.Add(Me.Lb_z)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(360, 344)
        Me.Menu = Me.H_Menu
        Me.Name = "ﾍﾛﾝﾌｫｰﾑ新ｸﾘ"
        Me.Text = "新点からヘロン面積計算(ｸﾘｯｸ)"
        CType(Me.Calc_DtGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
