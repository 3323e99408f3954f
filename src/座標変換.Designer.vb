Partial Class 座標変換
	Inherits CommonForm
#Region " Windows フォーム デザイナーで生成されたコード "
    Friend WithEvents Bt_終了 As System.Windows.Forms.Button
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label
    Friend WithEvents Bt_変換 As System.Windows.Forms.Button
    Friend WithEvents Gp_表示ｼｰﾄ As System.Windows.Forms.GroupBox
    Friend WithEvents Lb_In_y1 As System.Windows.Forms.Label
    Friend WithEvents Lb_In_x1 As System.Windows.Forms.Label
    Friend WithEvents Lb_In_y0 As System.Windows.Forms.Label
    Friend WithEvents Lb_In_x0 As System.Windows.Forms.Label
    Friend WithEvents Lb_y As System.Windows.Forms.Label
    Friend WithEvents Lb_x As System.Windows.Forms.Label
    Friend WithEvents Gp_ﾃﾞｰﾀｼｰﾄ As System.Windows.Forms.GroupBox
    Friend WithEvents Lb_度 As System.Windows.Forms.Label
    Friend WithEvents Lb_Ang As System.Windows.Forms.Label
    Friend WithEvents Lb_角度 As System.Windows.Forms.Label
    Friend WithEvents Lb_mm As System.Windows.Forms.Label
    Friend WithEvents Lb_Len As System.Windows.Forms.Label
    Friend WithEvents Lb_誤差 As System.Windows.Forms.Label
    Friend WithEvents Lb_測点 As System.Windows.Forms.Label
    Friend WithEvents Lb_目標 As System.Windows.Forms.Label
    Friend WithEvents Lb_target_y1 As System.Windows.Forms.Label
    Friend WithEvents Lb_target_x1 As System.Windows.Forms.Label
    Friend WithEvents Lb_target_y0 As System.Windows.Forms.Label
    Friend WithEvents Lb_target_x0 As System.Windows.Forms.Label
    Friend WithEvents Gp_出力ﾃﾞｰﾀ As System.Windows.Forms.GroupBox
    Friend WithEvents Lb_out_y1 As System.Windows.Forms.Label
    Friend WithEvents Lb_out_x1 As System.Windows.Forms.Label
    Friend WithEvents Lb_out_y0 As System.Windows.Forms.Label
    Friend WithEvents Lb_out_x0 As System.Windows.Forms.Label
    Friend WithEvents Lb_out_Nm1 As System.Windows.Forms.Label
    Friend WithEvents Lb_out_Nm0 As System.Windows.Forms.Label
    Friend WithEvents Lb_変換 As System.Windows.Forms.Label
    Friend WithEvents Lb＿Arrow1 As System.Windows.Forms.Label
    Friend WithEvents TB_基点0 As System.Windows.Forms.TextBox
    Friend WithEvents TB_基点1 As System.Windows.Forms.TextBox
    Friend WithEvents TB_Target1 As System.Windows.Forms.TextBox
    Friend WithEvents TB_Target0 As System.Windows.Forms.TextBox
    Friend WithEvents Lb_Arrow0 As System.Windows.Forms.Label
    Friend WithEvents Lb_Arrow00 As System.Windows.Forms.Label
    Friend WithEvents Lb_Arrow11 As System.Windows.Forms.Label
    Friend WithEvents Lb_In_z1 As System.Windows.Forms.Label
    Friend WithEvents Lb_In_z0 As System.Windows.Forms.Label
    Friend WithEvents Lb_z As System.Windows.Forms.Label
    Friend WithEvents Lb_target_z1 As System.Windows.Forms.Label
    Friend WithEvents Lb_target_z0 As System.Windows.Forms.Label
    Friend WithEvents Lb_out_z1 As System.Windows.Forms.Label
    Friend WithEvents Lb_out_z0 As System.Windows.Forms.Label
    Friend WithEvents Lb_元 As System.Windows.Forms.Label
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

    '注意: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Bt_終了 = New System.Windows.Forms.Button
        Me.Bt_変換 = New System.Windows.Forms.Button
        Me.Lb_Msg = New System.Windows.Forms.Label
        Me.Gp_表示ｼｰﾄ = New System.Windows.Forms.GroupBox
        Me.TB_基点1 = New System.Windows.Forms.TextBox
        Me.TB_基点0 = New System.Windows.Forms.TextBox
        Me.Lb_測点 = New System.Windows.Forms.Label
        Me.Lb_In_y1 = New System.Windows.Forms.Label
        Me.Lb_In_x1 = New System.Windows.Forms.Label
        Me.Lb_In_y0 = New System.Windows.Forms.Label
        Me.Lb_In_x0 = New System.Windows.Forms.Label
        Me.Lb_y = New System.Windows.Forms.Label
        Me.Lb_x = New System.Windows.Forms.Label
        Me.Lb_Arrow0 = New System.Windows.Forms.Label
        Me.Lb_目標 = New System.Windows.Forms.Label
        Me.Gp_ﾃﾞｰﾀｼｰﾄ = New System.Windows.Forms.GroupBox
        Me.TB_Target1 = New System.Windows.Forms.TextBox
        Me.TB_Target0 = New System.Windows.Forms.TextBox
        Me.Lb_target_y1 = New System.Windows.Forms.Label
        Me.Lb_target_x1 = New System.Windows.Forms.Label
        Me.Lb_target_y0 = New System.Windows.Forms.Label
        Me.Lb_target_x0 = New System.Windows.Forms.Label
        Me.Lb_度 = New System.Windows.Forms.Label
        Me.Lb_Ang = New System.Windows.Forms.Label
        Me.Lb_角度 = New System.Windows.Forms.Label
        Me.Lb_mm = New System.Windows.Forms.Label
        Me.Lb_Len = New System.Windows.Forms.Label
        Me.Lb_誤差 = New System.Windows.Forms.Label
        Me.Gp_出力ﾃﾞｰﾀ = New System.Windows.Forms.GroupBox
        Me.Lb_out_Nm1 = New System.Windows.Forms.Label
        Me.Lb_out_Nm0 = New System.Windows.Forms.Label
        Me.Lb_out_y1 = New System.Windows.Forms.Label
        Me.Lb_out_x1 = New System.Windows.Forms.Label
        Me.Lb_out_y0 = New System.Windows.Forms.Label
        Me.Lb_out_x0 = New System.Windows.Forms.Label
        Me.Lb_変換 = New System.Windows.Forms.Label
        Me.Lb＿Arrow1 = New System.Windows.Forms.Label
        Me.Lb_元 = New System.Windows.Forms.Label
        Me.Lb_Arrow00 = New System.Windows.Forms.Label
        Me.Lb_Arrow11 = New System.Windows.Forms.Label
        Me.Lb_In_z1 = New System.Windows.Forms.Label
        Me.Lb_In_z0 = New System.Windows.Forms.Label
        Me.Lb_z = New System.Windows.Forms.Label
        Me.Lb_target_z1 = New System.Windows.Forms.Label
        Me.Lb_target_z0 = New System.Windows.Forms.Label
        Me.Lb_out_z1 = New System.Windows.Forms.Label
        Me.Lb_out_z0 = New System.Windows.Forms.Label
        Me.Gp_表示ｼｰﾄ.SuspendLayout()
        Me.Gp_ﾃﾞｰﾀｼｰﾄ.SuspendLayout()
        Me.Gp_出力ﾃﾞｰﾀ.SuspendLayout()
        Me.SuspendLayout()
        '
        'Bt_終了
        '
        Me.Bt_終了.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_終了.Location = New System.Drawing.Point(312, 312)
        Me.Bt_終了.Name = "Bt_終了"
        Me.Bt_終了.Size = New System.Drawing.Size(72, 40)
        Me.Bt_終了.TabIndex = 1
        Me.Bt_終了.Text = "終了"
        '
        'Bt_変換
        '
        Me.Bt_変換.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_変換.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(134, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.Bt_変換.Location = New System.Drawing.Point(208, 312)
        Me.Bt_変換.Name = "Bt_変換"
        Me.Bt_変換.Size = New System.Drawing.Size(104, 40)
        Me.Bt_変換.TabIndex = 0
        Me.Bt_変換.Text = "変換実行"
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
        Me.Lb_Msg.Size = New System.Drawing.Size(392, 360)
        Me.Lb_Msg.TabIndex = 29
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Gp_表示ｼｰﾄ
        '
        Me.Gp_表示ｼｰﾄ.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.Gp_表示ｼｰﾄ.Controls.Add(Me.Lb_In_z1)
        Me.Gp_表示ｼｰﾄ.Controls.Add(Me.Lb_In_z0)
        Me.Gp_表示ｼｰﾄ.Controls.Add(Me.Lb_z)
        Me.Gp_表示ｼｰﾄ.Controls.Add(Me.TB_基点1)
        Me.Gp_表示ｼｰﾄ.Controls.Add(Me.TB_基点0)
        Me.Gp_表示ｼｰﾄ.Controls.Add(Me.Lb_測点)
        Me.Gp_表示ｼｰﾄ.Controls.Add(Me.Lb_In_y1)
        Me.Gp_表示ｼｰﾄ.Controls.Add(Me.Lb_In_x1)
        Me.Gp_表示ｼｰﾄ.Controls.Add(Me.Lb_In_y0)
        Me.Gp_表示ｼｰﾄ.Controls.Add(Me.Lb_In_x0)
        Me.Gp_表示ｼｰﾄ.Controls.Add(Me.Lb_y)
        Me.Gp_表示ｼｰﾄ.Controls.Add(Me.Lb_x)
        Me.Gp_表示ｼｰﾄ.Location = New System.Drawing.Point(0, 32)
        Me.Gp_表示ｼｰﾄ.Name = "Gp_表示ｼｰﾄ"
        Me.Gp_表示ｼｰﾄ.Size = New System.Drawing.Size(384, 80)
        Me.Gp_表示ｼｰﾄ.TabIndex = 30
        Me.Gp_表示ｼｰﾄ.TabStop = False
        Me.Gp_表示ｼｰﾄ.Text = "表示中ｼｰﾄ"
        '
        'TB_基点1
        '
        Me.TB_基点1.Location = New System.Drawing.Point(8, 56)
        Me.TB_基点1.Name = "TB_基点1"
        Me.TB_基点1.TabIndex = 1
        Me.TB_基点1.Text = ""
        '
        'TB_基点0
        '
        Me.TB_基点0.Location = New System.Drawing.Point(8, 31)
        Me.TB_基点0.Name = "TB_基点0"
        Me.TB_基点0.TabIndex = 0
        Me.TB_基点0.Text = ""
        '
        'Lb_測点
        '
        Me.Lb_測点.Location = New System.Drawing.Point(8, 16)
        Me.Lb_測点.Name = "Lb_測点"
        Me.Lb_測点.Size = New System.Drawing.Size(100, 16)
        Me.Lb_測点.TabIndex = 38
        Me.Lb_測点.Text = "測点"
        Me.Lb_測点.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_In_y1
        '
        Me.Lb_In_y1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_In_y1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_In_y1.Enabled = False
        Me.Lb_In_y1.Location = New System.Drawing.Point(200, 56)
        Me.Lb_In_y1.Name = "Lb_In_y1"
        Me.Lb_In_y1.Size = New System.Drawing.Size(88, 19)
        Me.Lb_In_y1.TabIndex = 37
        Me.Lb_In_y1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_In_x1
        '
        Me.Lb_In_x1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_In_x1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_In_x1.Enabled = False
        Me.Lb_In_x1.Location = New System.Drawing.Point(112, 56)
        Me.Lb_In_x1.Name = "Lb_In_x1"
        Me.Lb_In_x1.Size = New System.Drawing.Size(88, 19)
        Me.Lb_In_x1.TabIndex = 36
        Me.Lb_In_x1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_In_y0
        '
        Me.Lb_In_y0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_In_y0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_In_y0.Enabled = False
        Me.Lb_In_y0.Location = New System.Drawing.Point(200, 31)
        Me.Lb_In_y0.Name = "Lb_In_y0"
        Me.Lb_In_y0.Size = New System.Drawing.Size(88, 19)
        Me.Lb_In_y0.TabIndex = 35
        Me.Lb_In_y0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_In_x0
        '
        Me.Lb_In_x0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_In_x0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_In_x0.Enabled = False
        Me.Lb_In_x0.Location = New System.Drawing.Point(112, 31)
        Me.Lb_In_x0.Name = "Lb_In_x0"
        Me.Lb_In_x0.Size = New System.Drawing.Size(88, 19)
        Me.Lb_In_x0.TabIndex = 34
        Me.Lb_In_x0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_y
        '
        Me.Lb_y.Location = New System.Drawing.Point(200, 16)
        Me.Lb_y.Name = "Lb_y"
        Me.Lb_y.Size = New System.Drawing.Size(88, 16)
        Me.Lb_y.TabIndex = 2
        Me.Lb_y.Text = "y"
        Me.Lb_y.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_x
        '
        Me.Lb_x.Location = New System.Drawing.Point(112, 16)
        Me.Lb_x.Name = "Lb_x"
        Me.Lb_x.Size = New System.Drawing.Size(88, 16)
        Me.Lb_x.TabIndex = 1
        Me.Lb_x.Text = "x"
        Me.Lb_x.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_Arrow0
        '
        Me.Lb_Arrow0.Font = New System.Drawing.Font("MS UI Gothic", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_Arrow0.Location = New System.Drawing.Point(128, 120)
        Me.Lb_Arrow0.Name = "Lb_Arrow0"
        Me.Lb_Arrow0.Size = New System.Drawing.Size(24, 24)
        Me.Lb_Arrow0.TabIndex = 32
        Me.Lb_Arrow0.Text = "↓"
        Me.Lb_Arrow0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_目標
        '
        Me.Lb_目標.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_目標.Location = New System.Drawing.Point(152, 120)
        Me.Lb_目標.Name = "Lb_目標"
        Me.Lb_目標.Size = New System.Drawing.Size(88, 23)
        Me.Lb_目標.TabIndex = 33
        Me.Lb_目標.Text = "変換目標値"
        Me.Lb_目標.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Gp_ﾃﾞｰﾀｼｰﾄ
        '
        Me.Gp_ﾃﾞｰﾀｼｰﾄ.BackColor = System.Drawing.SystemColors.Control
        Me.Gp_ﾃﾞｰﾀｼｰﾄ.Controls.Add(Me.Lb_target_z1)
        Me.Gp_ﾃﾞｰﾀｼｰﾄ.Controls.Add(Me.Lb_target_z0)
        Me.Gp_ﾃﾞｰﾀｼｰﾄ.Controls.Add(Me.TB_Target1)
        Me.Gp_ﾃﾞｰﾀｼｰﾄ.Controls.Add(Me.TB_Target0)
        Me.Gp_ﾃﾞｰﾀｼｰﾄ.Controls.Add(Me.Lb_target_y1)
        Me.Gp_ﾃﾞｰﾀｼｰﾄ.Controls.Add(Me.Lb_target_x1)
        Me.Gp_ﾃﾞｰﾀｼｰﾄ.Controls.Add(Me.Lb_target_y0)
        Me.Gp_ﾃﾞｰﾀｼｰﾄ.Controls.Add(Me.Lb_target_x0)
        Me.Gp_ﾃﾞｰﾀｼｰﾄ.Location = New System.Drawing.Point(0, 144)
        Me.Gp_ﾃﾞｰﾀｼｰﾄ.Name = "Gp_ﾃﾞｰﾀｼｰﾄ"
        Me.Gp_ﾃﾞｰﾀｼｰﾄ.Size = New System.Drawing.Size(384, 64)
        Me.Gp_ﾃﾞｰﾀｼｰﾄ.TabIndex = 41
        Me.Gp_ﾃﾞｰﾀｼｰﾄ.TabStop = False
        Me.Gp_ﾃﾞｰﾀｼｰﾄ.Text = "ﾃﾞｰﾀｼｰﾄ"
        '
        'TB_Target1
        '
        Me.TB_Target1.Location = New System.Drawing.Point(8, 40)
        Me.TB_Target1.Name = "TB_Target1"
        Me.TB_Target1.TabIndex = 1
        Me.TB_Target1.Text = ""
        '
        'TB_Target0
        '
        Me.TB_Target0.Location = New System.Drawing.Point(8, 16)
        Me.TB_Target0.Name = "TB_Target0"
        Me.TB_Target0.TabIndex = 0
        Me.TB_Target0.Text = ""
        '
        'Lb_target_y1
        '
        Me.Lb_target_y1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_target_y1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_target_y1.Enabled = False
        Me.Lb_target_y1.Location = New System.Drawing.Point(200, 40)
        Me.Lb_target_y1.Name = "Lb_target_y1"
        Me.Lb_target_y1.Size = New System.Drawing.Size(88, 19)
        Me.Lb_target_y1.TabIndex = 37
        Me.Lb_target_y1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_target_x1
        '
        Me.Lb_target_x1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_target_x1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_target_x1.Enabled = False
        Me.Lb_target_x1.Location = New System.Drawing.Point(112, 40)
        Me.Lb_target_x1.Name = "Lb_target_x1"
        Me.Lb_target_x1.Size = New System.Drawing.Size(88, 19)
        Me.Lb_target_x1.TabIndex = 36
        Me.Lb_target_x1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_target_y0
        '
        Me.Lb_target_y0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_target_y0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_target_y0.Enabled = False
        Me.Lb_target_y0.Location = New System.Drawing.Point(200, 16)
        Me.Lb_target_y0.Name = "Lb_target_y0"
        Me.Lb_target_y0.Size = New System.Drawing.Size(88, 19)
        Me.Lb_target_y0.TabIndex = 35
        Me.Lb_target_y0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_target_x0
        '
        Me.Lb_target_x0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_target_x0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_target_x0.Enabled = False
        Me.Lb_target_x0.Location = New System.Drawing.Point(112, 16)
        Me.Lb_target_x0.Name = "Lb_target_x0"
        Me.Lb_target_x0.Size = New System.Drawing.Size(88, 19)
        Me.Lb_target_x0.TabIndex = 34
        Me.Lb_target_x0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_度
        '
        Me.Lb_度.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_度.Location = New System.Drawing.Point(184, 336)
        Me.Lb_度.Name = "Lb_度"
        Me.Lb_度.Size = New System.Drawing.Size(16, 19)
        Me.Lb_度.TabIndex = 51
        Me.Lb_度.Text = "度"
        Me.Lb_度.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_Ang
        '
        Me.Lb_Ang.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_Ang.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Ang.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Ang.Location = New System.Drawing.Point(96, 336)
        Me.Lb_Ang.Name = "Lb_Ang"
        Me.Lb_Ang.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Ang.TabIndex = 50
        Me.Lb_Ang.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_角度
        '
        Me.Lb_角度.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_角度.Location = New System.Drawing.Point(8, 336)
        Me.Lb_角度.Name = "Lb_角度"
        Me.Lb_角度.Size = New System.Drawing.Size(88, 19)
        Me.Lb_角度.TabIndex = 49
        Me.Lb_角度.Text = " 回転角度  　："
        Me.Lb_角度.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_mm
        '
        Me.Lb_mm.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_mm.Location = New System.Drawing.Point(184, 312)
        Me.Lb_mm.Name = "Lb_mm"
        Me.Lb_mm.Size = New System.Drawing.Size(24, 19)
        Me.Lb_mm.TabIndex = 48
        Me.Lb_mm.Text = "mm"
        Me.Lb_mm.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_Len
        '
        Me.Lb_Len.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_Len.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_Len.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Len.Location = New System.Drawing.Point(96, 312)
        Me.Lb_Len.Name = "Lb_Len"
        Me.Lb_Len.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Len.TabIndex = 47
        Me.Lb_Len.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_誤差
        '
        Me.Lb_誤差.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_誤差.Location = New System.Drawing.Point(8, 312)
        Me.Lb_誤差.Name = "Lb_誤差"
        Me.Lb_誤差.Size = New System.Drawing.Size(88, 19)
        Me.Lb_誤差.TabIndex = 46
        Me.Lb_誤差.Text = "測点間誤差　："
        Me.Lb_誤差.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Gp_出力ﾃﾞｰﾀ
        '
        Me.Gp_出力ﾃﾞｰﾀ.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.Gp_出力ﾃﾞｰﾀ.Controls.Add(Me.Lb_out_z1)
        Me.Gp_出力ﾃﾞｰﾀ.Controls.Add(Me.Lb_out_z0)
        Me.Gp_出力ﾃﾞｰﾀ.Controls.Add(Me.Lb_out_Nm1)
        Me.Gp_出力ﾃﾞｰﾀ.Controls.Add(Me.Lb_out_Nm0)
        Me.Gp_出力ﾃﾞｰﾀ.Controls.Add(Me.Lb_out_y1)
        Me.Gp_出力ﾃﾞｰﾀ.Controls.Add(Me.Lb_out_x1)
        Me.Gp_出力ﾃﾞｰﾀ.Controls.Add(Me.Lb_out_y0)
        Me.Gp_出力ﾃﾞｰﾀ.Controls.Add(Me.Lb_out_x0)
        Me.Gp_出力ﾃﾞｰﾀ.Location = New System.Drawing.Point(0, 240)
        Me.Gp_出力ﾃﾞｰﾀ.Name = "Gp_出力ﾃﾞｰﾀ"
        Me.Gp_出力ﾃﾞｰﾀ.Size = New System.Drawing.Size(384, 64)
        Me.Gp_出力ﾃﾞｰﾀ.TabIndex = 52
        Me.Gp_出力ﾃﾞｰﾀ.TabStop = False
        Me.Gp_出力ﾃﾞｰﾀ.Text = "出力ｼｰﾄ"
        '
        'Lb_out_Nm1
        '
        Me.Lb_out_Nm1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lb_out_Nm1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_out_Nm1.Enabled = False
        Me.Lb_out_Nm1.Location = New System.Drawing.Point(8, 40)
        Me.Lb_out_Nm1.Name = "Lb_out_Nm1"
        Me.Lb_out_Nm1.Size = New System.Drawing.Size(100, 19)
        Me.Lb_out_Nm1.TabIndex = 39
        Me.Lb_out_Nm1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Lb_out_Nm0
        '
        Me.Lb_out_Nm0.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lb_out_Nm0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_out_Nm0.Enabled = False
        Me.Lb_out_Nm0.Location = New System.Drawing.Point(8, 16)
        Me.Lb_out_Nm0.Name = "Lb_out_Nm0"
        Me.Lb_out_Nm0.Size = New System.Drawing.Size(100, 19)
        Me.Lb_out_Nm0.TabIndex = 38
        Me.Lb_out_Nm0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Lb_out_y1
        '
        Me.Lb_out_y1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_out_y1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_out_y1.Enabled = False
        Me.Lb_out_y1.Location = New System.Drawing.Point(200, 40)
        Me.Lb_out_y1.Name = "Lb_out_y1"
        Me.Lb_out_y1.Size = New System.Drawing.Size(88, 19)
        Me.Lb_out_y1.TabIndex = 37
        Me.Lb_out_y1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_out_x1
        '
        Me.Lb_out_x1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_out_x1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_out_x1.Enabled = False
        Me.Lb_out_x1.Location = New System.Drawing.Point(112, 40)
        Me.Lb_out_x1.Name = "Lb_out_x1"
        Me.Lb_out_x1.Size = New System.Drawing.Size(88, 19)
        Me.Lb_out_x1.TabIndex = 36
        Me.Lb_out_x1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_out_y0
        '
        Me.Lb_out_y0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_out_y0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_out_y0.Enabled = False
        Me.Lb_out_y0.Location = New System.Drawing.Point(200, 16)
        Me.Lb_out_y0.Name = "Lb_out_y0"
        Me.Lb_out_y0.Size = New System.Drawing.Size(88, 19)
        Me.Lb_out_y0.TabIndex = 35
        Me.Lb_out_y0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_out_x0
        '
        Me.Lb_out_x0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_out_x0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_out_x0.Enabled = False
        Me.Lb_out_x0.Location = New System.Drawing.Point(112, 16)
        Me.Lb_out_x0.Name = "Lb_out_x0"
        Me.Lb_out_x0.Size = New System.Drawing.Size(88, 19)
        Me.Lb_out_x0.TabIndex = 34
        Me.Lb_out_x0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_変換
        '
        Me.Lb_変換.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_変換.Location = New System.Drawing.Point(168, 216)
        Me.Lb_変換.Name = "Lb_変換"
        Me.Lb_変換.Size = New System.Drawing.Size(56, 23)
        Me.Lb_変換.TabIndex = 54
        Me.Lb_変換.Text = "変換後"
        Me.Lb_変換.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb＿Arrow1
        '
        Me.Lb＿Arrow1.BackColor = System.Drawing.SystemColors.Control
        Me.Lb＿Arrow1.Font = New System.Drawing.Font("MS UI Gothic", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb＿Arrow1.ForeColor = System.Drawing.Color.Blue
        Me.Lb＿Arrow1.Location = New System.Drawing.Point(128, 216)
        Me.Lb＿Arrow1.Name = "Lb＿Arrow1"
        Me.Lb＿Arrow1.Size = New System.Drawing.Size(24, 24)
        Me.Lb＿Arrow1.TabIndex = 53
        Me.Lb＿Arrow1.Text = "↓"
        Me.Lb＿Arrow1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_元
        '
        Me.Lb_元.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_元.Location = New System.Drawing.Point(152, 8)
        Me.Lb_元.Name = "Lb_元"
        Me.Lb_元.Size = New System.Drawing.Size(88, 23)
        Me.Lb_元.TabIndex = 62
        Me.Lb_元.Text = "変換元"
        Me.Lb_元.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_Arrow00
        '
        Me.Lb_Arrow00.Font = New System.Drawing.Font("MS UI Gothic", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_Arrow00.Location = New System.Drawing.Point(240, 120)
        Me.Lb_Arrow00.Name = "Lb_Arrow00"
        Me.Lb_Arrow00.Size = New System.Drawing.Size(24, 24)
        Me.Lb_Arrow00.TabIndex = 63
        Me.Lb_Arrow00.Text = "↓"
        Me.Lb_Arrow00.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_Arrow11
        '
        Me.Lb_Arrow11.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_Arrow11.Font = New System.Drawing.Font("MS UI Gothic", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_Arrow11.ForeColor = System.Drawing.Color.Blue
        Me.Lb_Arrow11.Location = New System.Drawing.Point(240, 216)
        Me.Lb_Arrow11.Name = "Lb_Arrow11"
        Me.Lb_Arrow11.Size = New System.Drawing.Size(24, 24)
        Me.Lb_Arrow11.TabIndex = 64
        Me.Lb_Arrow11.Text = "↓"
        Me.Lb_Arrow11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_In_z1
        '
        Me.Lb_In_z1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_In_z1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_In_z1.Enabled = False
        Me.Lb_In_z1.Location = New System.Drawing.Point(288, 56)
        Me.Lb_In_z1.Name = "Lb_In_z1"
        Me.Lb_In_z1.Size = New System.Drawing.Size(88, 19)
        Me.Lb_In_z1.TabIndex = 41
        Me.Lb_In_z1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_In_z0
        '
        Me.Lb_In_z0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_In_z0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_In_z0.Enabled = False
        Me.Lb_In_z0.Location = New System.Drawing.Point(288, 31)
        Me.Lb_In_z0.Name = "Lb_In_z0"
        Me.Lb_In_z0.Size = New System.Drawing.Size(88, 19)
        Me.Lb_In_z0.TabIndex = 40
        Me.Lb_In_z0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_z
        '
        Me.Lb_z.Location = New System.Drawing.Point(288, 16)
        Me.Lb_z.Name = "Lb_z"
        Me.Lb_z.Size = New System.Drawing.Size(88, 16)
        Me.Lb_z.TabIndex = 39
        Me.Lb_z.Text = "z"
        Me.Lb_z.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_target_z1
        '
        Me.Lb_target_z1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_target_z1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_target_z1.Enabled = False
        Me.Lb_target_z1.Location = New System.Drawing.Point(288, 40)
        Me.Lb_target_z1.Name = "Lb_target_z1"
        Me.Lb_target_z1.Size = New System.Drawing.Size(88, 19)
        Me.Lb_target_z1.TabIndex = 39
        Me.Lb_target_z1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_target_z0
        '
        Me.Lb_target_z0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_target_z0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_target_z0.Enabled = False
        Me.Lb_target_z0.Location = New System.Drawing.Point(288, 16)
        Me.Lb_target_z0.Name = "Lb_target_z0"
        Me.Lb_target_z0.Size = New System.Drawing.Size(88, 19)
        Me.Lb_target_z0.TabIndex = 38
        Me.Lb_target_z0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_out_z1
        '
        Me.Lb_out_z1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_out_z1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_out_z1.Enabled = False
        Me.Lb_out_z1.Location = New System.Drawing.Point(288, 40)
        Me.Lb_out_z1.Name = "Lb_out_z1"
        Me.Lb_out_z1.Size = New System.Drawing.Size(88, 19)
        Me.Lb_out_z1.TabIndex = 41
        Me.Lb_out_z1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_out_z0
        '
        Me.Lb_out_z0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_out_z0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_out_z0.Enabled = False
        Me.Lb_out_z0.Location = New System.Drawing.Point(288, 16)
        Me.Lb_out_z0.Name = "Lb_out_z0"
        Me.Lb_out_z0.Size = New System.Drawing.Size(88, 19)
        Me.Lb_out_z0.TabIndex = 40
        Me.Lb_out_z0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '座標変換
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(386, 360)
        Me.ControlBox = False
        Me.Controls.Add(Me.Lb_Arrow11)
        Me.Controls.Add(Me.Lb_Arrow00)
        Me.Controls.Add(Me.Lb_元)
        Me.Controls.Add(Me.Lb_変換)
        Me.Controls.Add(Me.Lb＿Arrow1)
        Me.Controls.Add(Me.Gp_出力ﾃﾞｰﾀ)
        Me.Controls.Add(Me.Lb_度)
        Me.Controls.Add(Me.Lb_Ang)
        Me.Controls.Add(Me.Lb_角度)
        Me.Controls.Add(Me.Lb_mm)
        Me.Controls.Add(Me.Lb_Len)
        Me.Controls.Add(Me.Lb_誤差)
        Me.Controls.Add(Me.Gp_ﾃﾞｰﾀｼｰﾄ)
        Me.Controls.Add(Me.Lb_目標)
        Me.Controls.Add(Me.Lb_Arrow0)
        Me.Controls.Add(Me.Gp_表示ｼｰﾄ)
        Me.Controls.Add(Me.Bt_変換)
        Me.Controls.Add(Me.Bt_終了)
        Me.Controls.Add(Me.Lb_Msg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "座標変換"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "座標変換"
        Me.Gp_表示ｼｰﾄ.ResumeLayout(False)
        Me.Gp_ﾃﾞｰﾀｼｰﾄ.ResumeLayout(False)
        Me.Gp_出力ﾃﾞｰﾀ.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
