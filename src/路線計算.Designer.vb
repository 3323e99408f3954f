Partial Class 路線計算
    Inherits CommonForm

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Bt_calc = New System.Windows.Forms.Button()
        Me.Bt_終了 = New System.Windows.Forms.Button()
        Me.RouteSheetComboBox = New System.Windows.Forms.ComboBox()
        Me.Gp_路線 = New System.Windows.Forms.GroupBox()
        Me.Lb_Msg = New System.Windows.Forms.Label()
        Me.DataTabControl = New System.Windows.Forms.TabControl()
        Me.AlignmentDataTabPage = New System.Windows.Forms.TabPage()
        Me.Lb_ﾌﾞﾚｰｷ = New System.Windows.Forms.Label()
        Me.BrakeGrid = New System.Windows.Forms.DataGridView()
        Me.Gp_測点距離関係 = New System.Windows.Forms.GroupBox()
        Me.Gp_距離関係 = New System.Windows.Forms.GroupBox()
        Me.Cb_測点関係 = New System.Windows.Forms.ComboBox()
        Me.Tb_距離測点 = New System.Windows.Forms.TextBox()
        Me.Lb_記号測点 = New System.Windows.Forms.Label()
        Me.Lb_ｲｺｰﾙ = New System.Windows.Forms.Label()
        Me.Lb_距離測点 = New System.Windows.Forms.Label()
        Me.Gp_測点間距離 = New System.Windows.Forms.GroupBox()
        Me.Lb_測点間距離 = New System.Windows.Forms.Label()
        Me.Tb_StenLen = New System.Windows.Forms.TextBox()
        Me.DGView_線形 = New System.Windows.Forms.DataGridView()
        Me.Gp_CAD操作 = New System.Windows.Forms.GroupBox()
        Me.Bt_SKGet = New System.Windows.Forms.Button()
        Me.Bt_IPGet = New System.Windows.Forms.Button()
        Me.Gb_CAD出力 = New System.Windows.Forms.GroupBox()
        Me.Gb_出力位置 = New System.Windows.Forms.GroupBox()
        Me.Rb_IP座標位置 = New System.Windows.Forms.RadioButton()
        Me.Rb_IPｸﾘｯｸ位置 = New System.Windows.Forms.RadioButton()
        Me.Bt_IP出力 = New System.Windows.Forms.Button()
        Me.ElevationDataTabPage = New System.Windows.Forms.TabPage()
        Me.DGView_標高 = New System.Windows.Forms.DataGridView()
        Me.WidthDataTabPage = New System.Windows.Forms.TabPage()
        Me.DGView_幅員 = New System.Windows.Forms.DataGridView()
        Me.Pg_計算 = New System.Windows.Forms.TabPage()
        Me.Lb_任意測点 = New System.Windows.Forms.Label()
        Me.DGView_任意 = New System.Windows.Forms.DataGridView()
        Me.Gp_測点 = New System.Windows.Forms.GroupBox()
        Me.Gp_測点間分割 = New System.Windows.Forms.GroupBox()
        Me.Tb_SokDivN = New System.Windows.Forms.TextBox()
        Me.Gp_出力測点 = New System.Windows.Forms.GroupBox()
        Me.Cb_EdSten = New System.Windows.Forms.ComboBox()
        Me.Cb_StSten = New System.Windows.Forms.ComboBox()
        Me.Lb_From = New System.Windows.Forms.Label()
        Me.Gp_計算設定 = New System.Windows.Forms.GroupBox()
        Me.Rb_幅員測点 = New System.Windows.Forms.RadioButton()
        Me.Rb_標高測点 = New System.Windows.Forms.RadioButton()
        Me.Rb_分割測点 = New System.Windows.Forms.RadioButton()
        Me.Rb_No測点 = New System.Windows.Forms.RadioButton()
        Me.Rb_任意測点 = New System.Windows.Forms.RadioButton()
        Me.Rb_線形測点 = New System.Windows.Forms.RadioButton()
        Me.Rb_右側 = New System.Windows.Forms.RadioButton()
        Me.Rb_左側 = New System.Windows.Forms.RadioButton()
        Me.Pg_結果 = New System.Windows.Forms.TabPage()
        Me.DGView_結果 = New System.Windows.Forms.DataGridView()
        Me.Gp_CadOut = New System.Windows.Forms.GroupBox()
        Me.Gp_曲線部 = New System.Windows.Forms.GroupBox()
        Me.Lb_曲線部 = New System.Windows.Forms.Label()
        Me.Rb_直線 = New System.Windows.Forms.RadioButton()
        Me.Rb_単曲線 = New System.Windows.Forms.RadioButton()
        Me.Gp_横断 = New System.Windows.Forms.GroupBox()
        Me.Cb_横断測点 = New System.Windows.Forms.ComboBox()
        Me.Bt_横断出力 = New System.Windows.Forms.Button()
        Me.Gp_縦断 = New System.Windows.Forms.GroupBox()
        Me.Bt_J右 = New System.Windows.Forms.Button()
        Me.Bt_Jｾﾝﾀｰ = New System.Windows.Forms.Button()
        Me.Bt_J左 = New System.Windows.Forms.Button()
        Me.Gp_平面 = New System.Windows.Forms.GroupBox()
        Me.Gp_出力位置 = New System.Windows.Forms.GroupBox()
        Me.Rb_座標位置 = New System.Windows.Forms.RadioButton()
        Me.Rb_ｸﾘｯｸ位置 = New System.Windows.Forms.RadioButton()
        Me.Bt_H任意 = New System.Windows.Forms.Button()
        Me.Bt_H右 = New System.Windows.Forms.Button()
        Me.Bt_Hｾﾝﾀｰ = New System.Windows.Forms.Button()
        Me.Bt_H左 = New System.Windows.Forms.Button()
        Me.ExcelOutputSettingsGroupBox = New System.Windows.Forms.GroupBox()
        Me.Gp_ｴｸｾﾙ出力 = New System.Windows.Forms.GroupBox()
        Me.Bt_幅員勾配 = New System.Windows.Forms.Button()
        Me.Bt_出力 = New System.Windows.Forms.Button()
        Me.Gb_出力測点設定 = New System.Windows.Forms.GroupBox()
        Me.Rb_線形No測点 = New System.Windows.Forms.RadioButton()
        Me.Rb_No測点優先 = New System.Windows.Forms.RadioButton()
        Me.Rb_線形測点優先 = New System.Windows.Forms.RadioButton()
        Me.Gp_出力ｼｰﾄ名 = New System.Windows.Forms.GroupBox()
        Me.OutputSheetComboBox = New System.Windows.Forms.ComboBox()
        Me.Gp_出力設定 = New System.Windows.Forms.GroupBox()
        Me.Rb_横断 = New System.Windows.Forms.RadioButton()
        Me.Rb_縦断 = New System.Windows.Forms.RadioButton()
        Me.Lb_mmsg = New System.Windows.Forms.Label()
        Me.Lb_msg_Sft = New System.Windows.Forms.Label()
        Me.Cb_ｼﾌﾄ = New System.Windows.Forms.ComboBox()
        Me.Gp_ｼﾌﾄ = New System.Windows.Forms.GroupBox()
        Me.Bt_EndNew = New System.Windows.Forms.Button()
        Me.Bt_EndCancel = New System.Windows.Forms.Button()
        Me.Bt_EndUsing = New System.Windows.Forms.Button()
        Me.Bt_EndNun = New System.Windows.Forms.Button()
        Me.Gp_路線.SuspendLayout()
        Me.DataTabControl.SuspendLayout()
        Me.AlignmentDataTabPage.SuspendLayout()
        CType(Me.BrakeGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Gp_測点距離関係.SuspendLayout()
        Me.Gp_距離関係.SuspendLayout()
        Me.Gp_測点間距離.SuspendLayout()
        CType(Me.DGView_線形, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Gp_CAD操作.SuspendLayout()
        Me.Gb_CAD出力.SuspendLayout()
        Me.Gb_出力位置.SuspendLayout()
        Me.ElevationDataTabPage.SuspendLayout()
        CType(Me.DGView_標高, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WidthDataTabPage.SuspendLayout()
        CType(Me.DGView_幅員, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pg_計算.SuspendLayout()
        CType(Me.DGView_任意, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Gp_測点.SuspendLayout()
        Me.Gp_測点間分割.SuspendLayout()
        Me.Gp_出力測点.SuspendLayout()
        Me.Gp_計算設定.SuspendLayout()
        Me.Pg_結果.SuspendLayout()
        CType(Me.DGView_結果, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Gp_CadOut.SuspendLayout()
        Me.Gp_曲線部.SuspendLayout()
        Me.Gp_横断.SuspendLayout()
        Me.Gp_縦断.SuspendLayout()
        Me.Gp_平面.SuspendLayout()
        Me.Gp_出力位置.SuspendLayout()
        Me.ExcelOutputSettingsGroupBox.SuspendLayout()
        Me.Gp_ｴｸｾﾙ出力.SuspendLayout()
        Me.Gb_出力測点設定.SuspendLayout()
        Me.Gp_出力ｼｰﾄ名.SuspendLayout()
        Me.Gp_出力設定.SuspendLayout()
        Me.Gp_ｼﾌﾄ.SuspendLayout()
        Me.SuspendLayout()
        '
        'Bt_calc
        '
        Me.Bt_calc.BackColor = System.Drawing.Color.LightGreen
        Me.Bt_calc.Location = New System.Drawing.Point(362, 27)
        Me.Bt_calc.Name = "Bt_calc"
        Me.Bt_calc.Size = New System.Drawing.Size(102, 39)
        Me.Bt_calc.TabIndex = 0
        Me.Bt_calc.Text = "計  算"
        Me.Bt_calc.UseVisualStyleBackColor = False
        '
        'Bt_終了
        '
        Me.Bt_終了.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_終了.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Bt_終了.Location = New System.Drawing.Point(620, 7)
        Me.Bt_終了.Name = "Bt_終了"
        Me.Bt_終了.Size = New System.Drawing.Size(102, 39)
        Me.Bt_終了.TabIndex = 1
        Me.Bt_終了.Text = "終了"
        Me.Bt_終了.UseVisualStyleBackColor = False
        '
        'RouteSheetComboBox
        '
        Me.RouteSheetComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.RouteSheetComboBox.FormattingEnabled = True
        Me.RouteSheetComboBox.Location = New System.Drawing.Point(6, 18)
        Me.RouteSheetComboBox.MaxDropDownItems = 20
        Me.RouteSheetComboBox.Name = "Cb_路線ｼｰﾄ"
        Me.RouteSheetComboBox.Size = New System.Drawing.Size(121, 20)
        Me.RouteSheetComboBox.TabIndex = 0
        '
        'Gp_路線
        '
        Me.Gp_路線.Controls.Add(Me.RouteSheetComboBox)
        Me.Gp_路線.Location = New System.Drawing.Point(5, 3)
        Me.Gp_路線.Name = "Gp_路線"
        Me.Gp_路線.Size = New System.Drawing.Size(133, 44)
        Me.Gp_路線.TabIndex = 4
        Me.Gp_路線.TabStop = False
        Me.Gp_路線.Text = "使用路線ｼｰﾄ"
        '
        'Lb_Msg
        '
        Me.Lb_Msg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Lb_Msg.Location = New System.Drawing.Point(0, 0)
        Me.Lb_Msg.Name = "Lb_Msg"
        Me.Lb_Msg.Size = New System.Drawing.Size(730, 379)
        Me.Lb_Msg.TabIndex = 1
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DataTabControl
        '
        Me.DataTabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataTabControl.Controls.Add(Me.AlignmentDataTabPage)
        Me.DataTabControl.Controls.Add(Me.ElevationDataTabPage)
        Me.DataTabControl.Controls.Add(Me.WidthDataTabPage)
        Me.DataTabControl.Controls.Add(Me.Pg_計算)
        Me.DataTabControl.Controls.Add(Me.Pg_結果)
        Me.DataTabControl.Location = New System.Drawing.Point(0, 55)
        Me.DataTabControl.Name = "Tb_Ctl_ﾃﾞｰﾀ"
        Me.DataTabControl.SelectedIndex = 0
        Me.DataTabControl.Size = New System.Drawing.Size(730, 324)
        Me.DataTabControl.TabIndex = 5
        '
        'AlignmentDataTabPage
        '
        Me.AlignmentDataTabPage.BackColor = System.Drawing.Color.Transparent
        Me.AlignmentDataTabPage.Controls.Add(Me.Lb_ﾌﾞﾚｰｷ)
        Me.AlignmentDataTabPage.Controls.Add(Me.BrakeGrid)
        Me.AlignmentDataTabPage.Controls.Add(Me.Gp_測点距離関係)
        Me.AlignmentDataTabPage.Controls.Add(Me.DGView_線形)
        Me.AlignmentDataTabPage.Controls.Add(Me.Gp_CAD操作)
        Me.AlignmentDataTabPage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AlignmentDataTabPage.Location = New System.Drawing.Point(4, 22)
        Me.AlignmentDataTabPage.Name = "Pg_線形ﾃﾞｰﾀ"
        Me.AlignmentDataTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.AlignmentDataTabPage.Size = New System.Drawing.Size(722, 298)
        Me.AlignmentDataTabPage.TabIndex = 0
        Me.AlignmentDataTabPage.Text = "線形ﾃﾞｰﾀ"
        Me.AlignmentDataTabPage.UseVisualStyleBackColor = True
        '
        'Lb_ﾌﾞﾚｰｷ
        '
        Me.Lb_ﾌﾞﾚｰｷ.AutoSize = True
        Me.Lb_ﾌﾞﾚｰｷ.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_ﾌﾞﾚｰｷ.Location = New System.Drawing.Point(270, 13)
        Me.Lb_ﾌﾞﾚｰｷ.Name = "Lb_ﾌﾞﾚｰｷ"
        Me.Lb_ﾌﾞﾚｰｷ.Size = New System.Drawing.Size(86, 12)
        Me.Lb_ﾌﾞﾚｰｷ.TabIndex = 12
        Me.Lb_ﾌﾞﾚｰｷ.Text = "ﾌﾞﾚｰｷ測点設定"
        '
        'BrakeGrid
        '
        Me.BrakeGrid.AllowUserToResizeColumns = False
        Me.BrakeGrid.AllowUserToResizeRows = False
        Me.BrakeGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.BrakeGrid.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.BrakeGrid.Location = New System.Drawing.Point(268, 30)
        Me.BrakeGrid.Name = "DGView_ﾌﾞﾚｰｷ"
        Me.BrakeGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.BrakeGrid.RowTemplate.Height = 21
        Me.BrakeGrid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.BrakeGrid.Size = New System.Drawing.Size(211, 108)
        Me.BrakeGrid.TabIndex = 0
        Me.BrakeGrid.VirtualMode = True
        '
        'Gp_測点距離関係
        '
        Me.Gp_測点距離関係.Controls.Add(Me.Gp_距離関係)
        Me.Gp_測点距離関係.Controls.Add(Me.Gp_測点間距離)
        Me.Gp_測点距離関係.Location = New System.Drawing.Point(6, 4)
        Me.Gp_測点距離関係.Name = "Gp_測点距離関係"
        Me.Gp_測点距離関係.Size = New System.Drawing.Size(258, 136)
        Me.Gp_測点距離関係.TabIndex = 1
        Me.Gp_測点距離関係.TabStop = False
        Me.Gp_測点距離関係.Text = "測点距離関係設定"
        '
        'Gp_距離関係
        '
        Me.Gp_距離関係.Controls.Add(Me.Cb_測点関係)
        Me.Gp_距離関係.Controls.Add(Me.Tb_距離測点)
        Me.Gp_距離関係.Controls.Add(Me.Lb_記号測点)
        Me.Gp_距離関係.Controls.Add(Me.Lb_ｲｺｰﾙ)
        Me.Gp_距離関係.Controls.Add(Me.Lb_距離測点)
        Me.Gp_距離関係.Location = New System.Drawing.Point(5, 73)
        Me.Gp_距離関係.Name = "Gp_距離関係"
        Me.Gp_距離関係.Size = New System.Drawing.Size(245, 58)
        Me.Gp_距離関係.TabIndex = 10
        Me.Gp_距離関係.TabStop = False
        Me.Gp_距離関係.Text = "距離関係設定"
        '
        'Cb_測点関係
        '
        Me.Cb_測点関係.FormattingEnabled = True
        Me.Cb_測点関係.Location = New System.Drawing.Point(6, 32)
        Me.Cb_測点関係.MaxDropDownItems = 15
        Me.Cb_測点関係.Name = "Cb_測点関係"
        Me.Cb_測点関係.Size = New System.Drawing.Size(105, 20)
        Me.Cb_測点関係.TabIndex = 1
        '
        'Tb_距離測点
        '
        Me.Tb_距離測点.Location = New System.Drawing.Point(138, 33)
        Me.Tb_距離測点.Name = "Tb_距離測点"
        Me.Tb_距離測点.Size = New System.Drawing.Size(101, 19)
        Me.Tb_距離測点.TabIndex = 2
        Me.Tb_距離測点.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lb_記号測点
        '
        Me.Lb_記号測点.AutoSize = True
        Me.Lb_記号測点.Location = New System.Drawing.Point(32, 16)
        Me.Lb_記号測点.Name = "Lb_記号測点"
        Me.Lb_記号測点.Size = New System.Drawing.Size(53, 12)
        Me.Lb_記号測点.TabIndex = 3
        Me.Lb_記号測点.Text = "線形測点"
        '
        'Lb_ｲｺｰﾙ
        '
        Me.Lb_ｲｺｰﾙ.AutoSize = True
        Me.Lb_ｲｺｰﾙ.Location = New System.Drawing.Point(119, 36)
        Me.Lb_ｲｺｰﾙ.Name = "Lb_ｲｺｰﾙ"
        Me.Lb_ｲｺｰﾙ.Size = New System.Drawing.Size(11, 12)
        Me.Lb_ｲｺｰﾙ.TabIndex = 5
        Me.Lb_ｲｺｰﾙ.Text = "="
        '
        'Lb_距離測点
        '
        Me.Lb_距離測点.AutoSize = True
        Me.Lb_距離測点.Location = New System.Drawing.Point(137, 16)
        Me.Lb_距離測点.Name = "Lb_距離測点"
        Me.Lb_距離測点.Size = New System.Drawing.Size(103, 12)
        Me.Lb_距離測点.TabIndex = 4
        Me.Lb_距離測点.Text = "No測点( **+**.** )"
        Me.Lb_距離測点.UseMnemonic = False
        '
        'Gp_測点間距離
        '
        Me.Gp_測点間距離.Controls.Add(Me.Lb_測点間距離)
        Me.Gp_測点間距離.Controls.Add(Me.Tb_StenLen)
        Me.Gp_測点間距離.Location = New System.Drawing.Point(5, 19)
        Me.Gp_測点間距離.Name = "Gp_測点間距離"
        Me.Gp_測点間距離.Size = New System.Drawing.Size(197, 49)
        Me.Gp_測点間距離.TabIndex = 11
        Me.Gp_測点間距離.TabStop = False
        Me.Gp_測点間距離.Text = "測点間距離設定"
        '
        'Lb_測点間距離
        '
        Me.Lb_測点間距離.AutoSize = True
        Me.Lb_測点間距離.Location = New System.Drawing.Point(22, 23)
        Me.Lb_測点間距離.Name = "Lb_測点間距離"
        Me.Lb_測点間距離.Size = New System.Drawing.Size(60, 12)
        Me.Lb_測点間距離.TabIndex = 8
        Me.Lb_測点間距離.Text = "距離(m)　："
        '
        'Tb_StenLen
        '
        Me.Tb_StenLen.Location = New System.Drawing.Point(88, 20)
        Me.Tb_StenLen.Name = "Tb_StenLen"
        Me.Tb_StenLen.Size = New System.Drawing.Size(88, 19)
        Me.Tb_StenLen.TabIndex = 0
        Me.Tb_StenLen.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DGView_線形
        '
        Me.DGView_線形.AllowUserToResizeRows = False
        Me.DGView_線形.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGView_線形.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Me.DGView_線形.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGView_線形.Location = New System.Drawing.Point(3, 144)
        Me.DGView_線形.Name = "DGView_線形"
        Me.DGView_線形.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGView_線形.RowTemplate.Height = 21
        Me.DGView_線形.Size = New System.Drawing.Size(716, 151)
        Me.DGView_線形.TabIndex = 0
        Me.DGView_線形.VirtualMode = True
        '
        'Gp_CAD操作
        '
        Me.Gp_CAD操作.Controls.Add(Me.Bt_SKGet)
        Me.Gp_CAD操作.Controls.Add(Me.Bt_IPGet)
        Me.Gp_CAD操作.Controls.Add(Me.Gb_CAD出力)
        Me.Gp_CAD操作.Location = New System.Drawing.Point(484, 4)
        Me.Gp_CAD操作.Name = "Gp_CAD操作"
        Me.Gp_CAD操作.Size = New System.Drawing.Size(233, 136)
        Me.Gp_CAD操作.TabIndex = 15
        Me.Gp_CAD操作.TabStop = False
        Me.Gp_CAD操作.Text = "CAD操作"
        '
        'Bt_SKGet
        '
        Me.Bt_SKGet.BackColor = System.Drawing.Color.SkyBlue
        Me.Bt_SKGet.Location = New System.Drawing.Point(10, 95)
        Me.Bt_SKGet.Name = "Bt_SKGet"
        Me.Bt_SKGet.Size = New System.Drawing.Size(102, 37)
        Me.Bt_SKGet.TabIndex = 15
        Me.Bt_SKGet.Text = "測点取得"
        Me.Bt_SKGet.UseVisualStyleBackColor = False
        '
        'Bt_IPGet
        '
        Me.Bt_IPGet.BackColor = System.Drawing.Color.Salmon
        Me.Bt_IPGet.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Bt_IPGet.Location = New System.Drawing.Point(119, 95)
        Me.Bt_IPGet.Name = "Bt_IPGet"
        Me.Bt_IPGet.Size = New System.Drawing.Size(102, 37)
        Me.Bt_IPGet.TabIndex = 14
        Me.Bt_IPGet.Text = "CADから" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "IP座標取得"
        Me.Bt_IPGet.UseVisualStyleBackColor = False
        '
        'Gb_CAD出力
        '
        Me.Gb_CAD出力.Controls.Add(Me.Gb_出力位置)
        Me.Gb_CAD出力.Controls.Add(Me.Bt_IP出力)
        Me.Gb_CAD出力.Location = New System.Drawing.Point(6, 17)
        Me.Gb_CAD出力.Name = "Gb_CAD出力"
        Me.Gb_CAD出力.Size = New System.Drawing.Size(220, 74)
        Me.Gb_CAD出力.TabIndex = 13
        Me.Gb_CAD出力.TabStop = False
        Me.Gb_CAD出力.Text = "IP座標CAD出力"
        '
        'Gb_出力位置
        '
        Me.Gb_出力位置.Controls.Add(Me.Rb_IP座標位置)
        Me.Gb_出力位置.Controls.Add(Me.Rb_IPｸﾘｯｸ位置)
        Me.Gb_出力位置.Location = New System.Drawing.Point(7, 15)
        Me.Gb_出力位置.Name = "Gb_出力位置"
        Me.Gb_出力位置.Size = New System.Drawing.Size(99, 53)
        Me.Gb_出力位置.TabIndex = 12
        Me.Gb_出力位置.TabStop = False
        Me.Gb_出力位置.Text = "出力位置"
        '
        'Rb_IP座標位置
        '
        Me.Rb_IP座標位置.AutoSize = True
        Me.Rb_IP座標位置.Checked = True
        Me.Rb_IP座標位置.Location = New System.Drawing.Point(12, 15)
        Me.Rb_IP座標位置.Name = "Rb_IP座標位置"
        Me.Rb_IP座標位置.Size = New System.Drawing.Size(71, 16)
        Me.Rb_IP座標位置.TabIndex = 0
        Me.Rb_IP座標位置.TabStop = True
        Me.Rb_IP座標位置.Text = "座標位置"
        Me.Rb_IP座標位置.UseVisualStyleBackColor = True
        '
        'Rb_IPｸﾘｯｸ位置
        '
        Me.Rb_IPｸﾘｯｸ位置.AutoSize = True
        Me.Rb_IPｸﾘｯｸ位置.Location = New System.Drawing.Point(12, 33)
        Me.Rb_IPｸﾘｯｸ位置.Name = "Rb_IPｸﾘｯｸ位置"
        Me.Rb_IPｸﾘｯｸ位置.Size = New System.Drawing.Size(71, 16)
        Me.Rb_IPｸﾘｯｸ位置.TabIndex = 1
        Me.Rb_IPｸﾘｯｸ位置.Text = "ｸﾘｯｸ位置"
        Me.Rb_IPｸﾘｯｸ位置.UseVisualStyleBackColor = True
        '
        'Bt_IP出力
        '
        Me.Bt_IP出力.Location = New System.Drawing.Point(112, 25)
        Me.Bt_IP出力.Name = "Bt_IP出力"
        Me.Bt_IP出力.Size = New System.Drawing.Size(102, 39)
        Me.Bt_IP出力.TabIndex = 0
        Me.Bt_IP出力.Text = "出力"
        Me.Bt_IP出力.UseVisualStyleBackColor = True
        '
        'ElevationDataTabPage
        '
        Me.ElevationDataTabPage.Controls.Add(Me.DGView_標高)
        Me.ElevationDataTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ElevationDataTabPage.Name = "Pg_標高ﾃﾞｰﾀ"
        Me.ElevationDataTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.ElevationDataTabPage.Size = New System.Drawing.Size(722, 298)
        Me.ElevationDataTabPage.TabIndex = 1
        Me.ElevationDataTabPage.Text = "標高ﾃﾞｰﾀ"
        Me.ElevationDataTabPage.UseVisualStyleBackColor = True
        '
        'DGView_標高
        '
        Me.DGView_標高.AllowUserToResizeRows = False
        Me.DGView_標高.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DGView_標高.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGView_標高.Location = New System.Drawing.Point(3, 3)
        Me.DGView_標高.Name = "DGView_標高"
        Me.DGView_標高.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGView_標高.RowTemplate.Height = 21
        Me.DGView_標高.Size = New System.Drawing.Size(716, 292)
        Me.DGView_標高.TabIndex = 0
        Me.DGView_標高.VirtualMode = True
        '
        'WidthDataTabPage
        '
        Me.WidthDataTabPage.Controls.Add(Me.DGView_幅員)
        Me.WidthDataTabPage.Location = New System.Drawing.Point(4, 22)
        Me.WidthDataTabPage.Name = "Pg_幅員ﾃﾞｰﾀ"
        Me.WidthDataTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.WidthDataTabPage.Size = New System.Drawing.Size(722, 298)
        Me.WidthDataTabPage.TabIndex = 4
        Me.WidthDataTabPage.Text = "幅員ﾃﾞｰﾀ"
        Me.WidthDataTabPage.UseVisualStyleBackColor = True
        '
        'DGView_幅員
        '
        Me.DGView_幅員.AllowUserToResizeRows = False
        Me.DGView_幅員.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGView_幅員.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGView_幅員.Location = New System.Drawing.Point(3, 3)
        Me.DGView_幅員.Name = "DGView_幅員"
        Me.DGView_幅員.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGView_幅員.RowTemplate.Height = 21
        Me.DGView_幅員.Size = New System.Drawing.Size(716, 292)
        Me.DGView_幅員.TabIndex = 1
        Me.DGView_幅員.VirtualMode = True
        '
        'Pg_計算
        '
        Me.Pg_計算.BackColor = System.Drawing.Color.Transparent
        Me.Pg_計算.Controls.Add(Me.Lb_任意測点)
        Me.Pg_計算.Controls.Add(Me.DGView_任意)
        Me.Pg_計算.Controls.Add(Me.Gp_測点)
        Me.Pg_計算.Controls.Add(Me.Bt_calc)
        Me.Pg_計算.Controls.Add(Me.Gp_計算設定)
        Me.Pg_計算.Location = New System.Drawing.Point(4, 22)
        Me.Pg_計算.Name = "Pg_計算"
        Me.Pg_計算.Padding = New System.Windows.Forms.Padding(3)
        Me.Pg_計算.Size = New System.Drawing.Size(722, 298)
        Me.Pg_計算.TabIndex = 3
        Me.Pg_計算.Text = "　計　　算　"
        Me.Pg_計算.UseVisualStyleBackColor = True
        '
        'Lb_任意測点
        '
        Me.Lb_任意測点.AutoSize = True
        Me.Lb_任意測点.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_任意測点.Location = New System.Drawing.Point(11, 123)
        Me.Lb_任意測点.Name = "Lb_任意測点"
        Me.Lb_任意測点.Size = New System.Drawing.Size(59, 13)
        Me.Lb_任意測点.TabIndex = 14
        Me.Lb_任意測点.Text = "任意測点"
        '
        'DGView_任意
        '
        Me.DGView_任意.AllowUserToOrderColumns = True
        Me.DGView_任意.AllowUserToResizeRows = False
        Me.DGView_任意.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGView_任意.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGView_任意.Location = New System.Drawing.Point(5, 141)
        Me.DGView_任意.Name = "DGView_任意"
        Me.DGView_任意.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGView_任意.RowTemplate.Height = 21
        Me.DGView_任意.Size = New System.Drawing.Size(712, 153)
        Me.DGView_任意.TabIndex = 0
        Me.DGView_任意.VirtualMode = True
        '
        'Gp_測点
        '
        Me.Gp_測点.Controls.Add(Me.Gp_測点間分割)
        Me.Gp_測点.Controls.Add(Me.Gp_出力測点)
        Me.Gp_測点.Location = New System.Drawing.Point(4, 6)
        Me.Gp_測点.Name = "Gp_測点"
        Me.Gp_測点.Size = New System.Drawing.Size(354, 63)
        Me.Gp_測点.TabIndex = 13
        Me.Gp_測点.TabStop = False
        Me.Gp_測点.Text = "測点設定"
        '
        'Gp_測点間分割
        '
        Me.Gp_測点間分割.Controls.Add(Me.Tb_SokDivN)
        Me.Gp_測点間分割.Location = New System.Drawing.Point(6, 16)
        Me.Gp_測点間分割.Name = "Gp_測点間分割"
        Me.Gp_測点間分割.Size = New System.Drawing.Size(102, 42)
        Me.Gp_測点間分割.TabIndex = 5
        Me.Gp_測点間分割.TabStop = False
        Me.Gp_測点間分割.Text = "測点間分割数"
        '
        'Tb_SokDivN
        '
        Me.Tb_SokDivN.Location = New System.Drawing.Point(7, 16)
        Me.Tb_SokDivN.Name = "Tb_SokDivN"
        Me.Tb_SokDivN.Size = New System.Drawing.Size(88, 19)
        Me.Tb_SokDivN.TabIndex = 0
        Me.Tb_SokDivN.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Gp_出力測点
        '
        Me.Gp_出力測点.Controls.Add(Me.Cb_EdSten)
        Me.Gp_出力測点.Controls.Add(Me.Cb_StSten)
        Me.Gp_出力測点.Controls.Add(Me.Lb_From)
        Me.Gp_出力測点.Location = New System.Drawing.Point(113, 16)
        Me.Gp_出力測点.Name = "Gp_出力測点"
        Me.Gp_出力測点.Size = New System.Drawing.Size(235, 42)
        Me.Gp_出力測点.TabIndex = 9
        Me.Gp_出力測点.TabStop = False
        Me.Gp_出力測点.Text = "計算測点"
        '
        'Cb_EdSten
        '
        Me.Cb_EdSten.FormattingEnabled = True
        Me.Cb_EdSten.Location = New System.Drawing.Point(132, 15)
        Me.Cb_EdSten.Name = "Cb_EdSten"
        Me.Cb_EdSten.Size = New System.Drawing.Size(97, 20)
        Me.Cb_EdSten.TabIndex = 1
        '
        'Cb_StSten
        '
        Me.Cb_StSten.FormattingEnabled = True
        Me.Cb_StSten.Location = New System.Drawing.Point(6, 15)
        Me.Cb_StSten.Name = "Cb_StSten"
        Me.Cb_StSten.Size = New System.Drawing.Size(98, 20)
        Me.Cb_StSten.TabIndex = 0
        '
        'Lb_From
        '
        Me.Lb_From.AutoSize = True
        Me.Lb_From.Location = New System.Drawing.Point(110, 19)
        Me.Lb_From.Name = "Lb_From"
        Me.Lb_From.Size = New System.Drawing.Size(17, 12)
        Me.Lb_From.TabIndex = 10
        Me.Lb_From.Text = "～"
        '
        'Gp_計算設定
        '
        Me.Gp_計算設定.Controls.Add(Me.Rb_幅員測点)
        Me.Gp_計算設定.Controls.Add(Me.Rb_標高測点)
        Me.Gp_計算設定.Controls.Add(Me.Rb_分割測点)
        Me.Gp_計算設定.Controls.Add(Me.Rb_No測点)
        Me.Gp_計算設定.Controls.Add(Me.Rb_任意測点)
        Me.Gp_計算設定.Controls.Add(Me.Rb_線形測点)
        Me.Gp_計算設定.Controls.Add(Me.Rb_右側)
        Me.Gp_計算設定.Controls.Add(Me.Rb_左側)
        Me.Gp_計算設定.Location = New System.Drawing.Point(4, 76)
        Me.Gp_計算設定.Name = "Gp_計算設定"
        Me.Gp_計算設定.Size = New System.Drawing.Size(641, 36)
        Me.Gp_計算設定.TabIndex = 11
        Me.Gp_計算設定.TabStop = False
        Me.Gp_計算設定.Text = "計算設定（出力計算値）"
        '
        'Rb_幅員測点
        '
        Me.Rb_幅員測点.AutoCheck = False
        Me.Rb_幅員測点.AutoSize = True
        Me.Rb_幅員測点.Location = New System.Drawing.Point(348, 16)
        Me.Rb_幅員測点.Name = "Rb_幅員測点"
        Me.Rb_幅員測点.Size = New System.Drawing.Size(71, 16)
        Me.Rb_幅員測点.TabIndex = 5
        Me.Rb_幅員測点.TabStop = True
        Me.Rb_幅員測点.Text = "幅員測点"
        Me.Rb_幅員測点.UseVisualStyleBackColor = True
        '
        'Rb_標高測点
        '
        Me.Rb_標高測点.AutoCheck = False
        Me.Rb_標高測点.AutoSize = True
        Me.Rb_標高測点.Location = New System.Drawing.Point(264, 16)
        Me.Rb_標高測点.Name = "Rb_標高測点"
        Me.Rb_標高測点.Size = New System.Drawing.Size(71, 16)
        Me.Rb_標高測点.TabIndex = 4
        Me.Rb_標高測点.TabStop = True
        Me.Rb_標高測点.Text = "標高測点"
        Me.Rb_標高測点.UseVisualStyleBackColor = True
        '
        'Rb_分割測点
        '
        Me.Rb_分割測点.AutoCheck = False
        Me.Rb_分割測点.AutoSize = True
        Me.Rb_分割測点.Location = New System.Drawing.Point(180, 16)
        Me.Rb_分割測点.Name = "Rb_分割測点"
        Me.Rb_分割測点.Size = New System.Drawing.Size(71, 16)
        Me.Rb_分割測点.TabIndex = 2
        Me.Rb_分割測点.TabStop = True
        Me.Rb_分割測点.Text = "分割測点"
        Me.Rb_分割測点.UseVisualStyleBackColor = True
        '
        'Rb_No測点
        '
        Me.Rb_No測点.AutoCheck = False
        Me.Rb_No測点.AutoSize = True
        Me.Rb_No測点.Location = New System.Drawing.Point(98, 16)
        Me.Rb_No測点.Name = "Rb_No測点"
        Me.Rb_No測点.Size = New System.Drawing.Size(61, 16)
        Me.Rb_No測点.TabIndex = 1
        Me.Rb_No測点.TabStop = True
        Me.Rb_No測点.Text = "No測点"
        Me.Rb_No測点.UseVisualStyleBackColor = True
        '
        'Rb_任意測点
        '
        Me.Rb_任意測点.AutoCheck = False
        Me.Rb_任意測点.AutoSize = True
        Me.Rb_任意測点.Location = New System.Drawing.Point(428, 16)
        Me.Rb_任意測点.Name = "Rb_任意測点"
        Me.Rb_任意測点.Size = New System.Drawing.Size(71, 16)
        Me.Rb_任意測点.TabIndex = 3
        Me.Rb_任意測点.TabStop = True
        Me.Rb_任意測点.Text = "任意測点"
        Me.Rb_任意測点.UseVisualStyleBackColor = True
        '
        'Rb_線形測点
        '
        Me.Rb_線形測点.AutoCheck = False
        Me.Rb_線形測点.AutoSize = True
        Me.Rb_線形測点.Location = New System.Drawing.Point(11, 16)
        Me.Rb_線形測点.Name = "Rb_線形測点"
        Me.Rb_線形測点.Size = New System.Drawing.Size(71, 16)
        Me.Rb_線形測点.TabIndex = 0
        Me.Rb_線形測点.TabStop = True
        Me.Rb_線形測点.Text = "線形測点"
        Me.Rb_線形測点.UseVisualStyleBackColor = True
        '
        'Rb_右側
        '
        Me.Rb_右側.AutoCheck = False
        Me.Rb_右側.AutoSize = True
        Me.Rb_右側.Location = New System.Drawing.Point(576, 16)
        Me.Rb_右側.Name = "Rb_右側"
        Me.Rb_右側.Size = New System.Drawing.Size(47, 16)
        Me.Rb_右側.TabIndex = 7
        Me.Rb_右側.TabStop = True
        Me.Rb_右側.Text = "右側"
        Me.Rb_右側.UseVisualStyleBackColor = True
        '
        'Rb_左側
        '
        Me.Rb_左側.AutoCheck = False
        Me.Rb_左側.AutoSize = True
        Me.Rb_左側.Location = New System.Drawing.Point(511, 16)
        Me.Rb_左側.Name = "Rb_左側"
        Me.Rb_左側.Size = New System.Drawing.Size(47, 16)
        Me.Rb_左側.TabIndex = 6
        Me.Rb_左側.TabStop = True
        Me.Rb_左側.Text = "左側"
        Me.Rb_左側.UseVisualStyleBackColor = True
        '
        'Pg_結果
        '
        Me.Pg_結果.Controls.Add(Me.DGView_結果)
        Me.Pg_結果.Controls.Add(Me.Gp_CadOut)
        Me.Pg_結果.Controls.Add(Me.ExcelOutputSettingsGroupBox)
        Me.Pg_結果.Location = New System.Drawing.Point(4, 22)
        Me.Pg_結果.Name = "Pg_結果"
        Me.Pg_結果.Padding = New System.Windows.Forms.Padding(3)
        Me.Pg_結果.Size = New System.Drawing.Size(722, 298)
        Me.Pg_結果.TabIndex = 2
        Me.Pg_結果.Text = "　結　　果　"
        Me.Pg_結果.UseVisualStyleBackColor = True
        '
        'DGView_結果
        '
        Me.DGView_結果.AllowUserToAddRows = False
        Me.DGView_結果.AllowUserToDeleteRows = False
        Me.DGView_結果.AllowUserToResizeRows = False
        Me.DGView_結果.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGView_結果.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGView_結果.Location = New System.Drawing.Point(3, 173)
        Me.DGView_結果.Name = "DGView_結果"
        Me.DGView_結果.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGView_結果.RowTemplate.Height = 21
        Me.DGView_結果.Size = New System.Drawing.Size(716, 122)
        Me.DGView_結果.TabIndex = 11
        '
        'Gp_CadOut
        '
        Me.Gp_CadOut.Controls.Add(Me.Gp_曲線部)
        Me.Gp_CadOut.Controls.Add(Me.Gp_横断)
        Me.Gp_CadOut.Controls.Add(Me.Gp_縦断)
        Me.Gp_CadOut.Controls.Add(Me.Gp_平面)
        Me.Gp_CadOut.Location = New System.Drawing.Point(7, 75)
        Me.Gp_CadOut.Name = "Gp_CadOut"
        Me.Gp_CadOut.Size = New System.Drawing.Size(707, 97)
        Me.Gp_CadOut.TabIndex = 6
        Me.Gp_CadOut.TabStop = False
        Me.Gp_CadOut.Text = "CAD作図"
        '
        'Gp_曲線部
        '
        Me.Gp_曲線部.Controls.Add(Me.Lb_曲線部)
        Me.Gp_曲線部.Controls.Add(Me.Rb_直線)
        Me.Gp_曲線部.Controls.Add(Me.Rb_単曲線)
        Me.Gp_曲線部.Location = New System.Drawing.Point(6, 17)
        Me.Gp_曲線部.Name = "Gp_曲線部"
        Me.Gp_曲線部.Size = New System.Drawing.Size(90, 74)
        Me.Gp_曲線部.TabIndex = 15
        Me.Gp_曲線部.TabStop = False
        Me.Gp_曲線部.Text = "曲線部作図"
        '
        'Lb_曲線部
        '
        Me.Lb_曲線部.AutoSize = True
        Me.Lb_曲線部.Location = New System.Drawing.Point(9, 18)
        Me.Lb_曲線部.Name = "Lb_曲線部"
        Me.Lb_曲線部.Size = New System.Drawing.Size(69, 12)
        Me.Lb_曲線部.TabIndex = 16
        Me.Lb_曲線部.Text = "(平面、縦断)"
        '
        'Rb_直線
        '
        Me.Rb_直線.AutoSize = True
        Me.Rb_直線.Checked = True
        Me.Rb_直線.Location = New System.Drawing.Point(10, 35)
        Me.Rb_直線.Name = "Rb_直線"
        Me.Rb_直線.Size = New System.Drawing.Size(47, 16)
        Me.Rb_直線.TabIndex = 0
        Me.Rb_直線.TabStop = True
        Me.Rb_直線.Text = "直線"
        Me.Rb_直線.UseVisualStyleBackColor = True
        '
        'Rb_単曲線
        '
        Me.Rb_単曲線.AutoSize = True
        Me.Rb_単曲線.Location = New System.Drawing.Point(10, 54)
        Me.Rb_単曲線.Name = "Rb_単曲線"
        Me.Rb_単曲線.Size = New System.Drawing.Size(59, 16)
        Me.Rb_単曲線.TabIndex = 1
        Me.Rb_単曲線.Text = "単曲線"
        Me.Rb_単曲線.UseVisualStyleBackColor = True
        '
        'Gp_横断
        '
        Me.Gp_横断.Controls.Add(Me.Cb_横断測点)
        Me.Gp_横断.Controls.Add(Me.Bt_横断出力)
        Me.Gp_横断.Location = New System.Drawing.Point(540, 17)
        Me.Gp_横断.Name = "Gp_横断"
        Me.Gp_横断.Size = New System.Drawing.Size(161, 74)
        Me.Gp_横断.TabIndex = 14
        Me.Gp_横断.TabStop = False
        Me.Gp_横断.Text = "横断（ｸﾘｯｸ位置へ作図）"
        '
        'Cb_横断測点
        '
        Me.Cb_横断測点.FormattingEnabled = True
        Me.Cb_横断測点.Location = New System.Drawing.Point(7, 23)
        Me.Cb_横断測点.MaxDropDownItems = 15
        Me.Cb_横断測点.Name = "Cb_横断測点"
        Me.Cb_横断測点.Size = New System.Drawing.Size(101, 20)
        Me.Cb_横断測点.TabIndex = 0
        '
        'Bt_横断出力
        '
        Me.Bt_横断出力.Location = New System.Drawing.Point(113, 20)
        Me.Bt_横断出力.Name = "Bt_横断出力"
        Me.Bt_横断出力.Size = New System.Drawing.Size(43, 48)
        Me.Bt_横断出力.TabIndex = 1
        Me.Bt_横断出力.Text = "作図"
        Me.Bt_横断出力.UseVisualStyleBackColor = True
        '
        'Gp_縦断
        '
        Me.Gp_縦断.Controls.Add(Me.Bt_J右)
        Me.Gp_縦断.Controls.Add(Me.Bt_Jｾﾝﾀｰ)
        Me.Gp_縦断.Controls.Add(Me.Bt_J左)
        Me.Gp_縦断.Location = New System.Drawing.Point(389, 17)
        Me.Gp_縦断.Name = "Gp_縦断"
        Me.Gp_縦断.Size = New System.Drawing.Size(146, 74)
        Me.Gp_縦断.TabIndex = 13
        Me.Gp_縦断.TabStop = False
        Me.Gp_縦断.Text = "縦断（ｸﾘｯｸ位置へ作図）"
        '
        'Bt_J右
        '
        Me.Bt_J右.Location = New System.Drawing.Point(98, 20)
        Me.Bt_J右.Name = "Bt_J右"
        Me.Bt_J右.Size = New System.Drawing.Size(43, 48)
        Me.Bt_J右.TabIndex = 2
        Me.Bt_J右.Text = "右"
        Me.Bt_J右.UseVisualStyleBackColor = True
        '
        'Bt_Jｾﾝﾀｰ
        '
        Me.Bt_Jｾﾝﾀｰ.Location = New System.Drawing.Point(6, 20)
        Me.Bt_Jｾﾝﾀｰ.Name = "Bt_Jｾﾝﾀｰ"
        Me.Bt_Jｾﾝﾀｰ.Size = New System.Drawing.Size(43, 48)
        Me.Bt_Jｾﾝﾀｰ.TabIndex = 0
        Me.Bt_Jｾﾝﾀｰ.Text = "ｾﾝﾀｰ"
        Me.Bt_Jｾﾝﾀｰ.UseVisualStyleBackColor = True
        '
        'Bt_J左
        '
        Me.Bt_J左.Location = New System.Drawing.Point(52, 20)
        Me.Bt_J左.Name = "Bt_J左"
        Me.Bt_J左.Size = New System.Drawing.Size(43, 48)
        Me.Bt_J左.TabIndex = 1
        Me.Bt_J左.Text = "左"
        Me.Bt_J左.UseVisualStyleBackColor = True
        '
        'Gp_平面
        '
        Me.Gp_平面.Controls.Add(Me.Gp_出力位置)
        Me.Gp_平面.Controls.Add(Me.Bt_H任意)
        Me.Gp_平面.Controls.Add(Me.Bt_H右)
        Me.Gp_平面.Controls.Add(Me.Bt_Hｾﾝﾀｰ)
        Me.Gp_平面.Controls.Add(Me.Bt_H左)
        Me.Gp_平面.Location = New System.Drawing.Point(101, 17)
        Me.Gp_平面.Name = "Gp_平面"
        Me.Gp_平面.Size = New System.Drawing.Size(283, 74)
        Me.Gp_平面.TabIndex = 12
        Me.Gp_平面.TabStop = False
        Me.Gp_平面.Text = "平面"
        '
        'Gp_出力位置
        '
        Me.Gp_出力位置.Controls.Add(Me.Rb_座標位置)
        Me.Gp_出力位置.Controls.Add(Me.Rb_ｸﾘｯｸ位置)
        Me.Gp_出力位置.Location = New System.Drawing.Point(7, 15)
        Me.Gp_出力位置.Name = "Gp_出力位置"
        Me.Gp_出力位置.Size = New System.Drawing.Size(85, 53)
        Me.Gp_出力位置.TabIndex = 12
        Me.Gp_出力位置.TabStop = False
        Me.Gp_出力位置.Text = "作図位置"
        '
        'Rb_座標位置
        '
        Me.Rb_座標位置.AutoSize = True
        Me.Rb_座標位置.Checked = True
        Me.Rb_座標位置.Location = New System.Drawing.Point(10, 15)
        Me.Rb_座標位置.Name = "Rb_座標位置"
        Me.Rb_座標位置.Size = New System.Drawing.Size(71, 16)
        Me.Rb_座標位置.TabIndex = 0
        Me.Rb_座標位置.TabStop = True
        Me.Rb_座標位置.Text = "座標位置"
        Me.Rb_座標位置.UseVisualStyleBackColor = True
        '
        'Rb_ｸﾘｯｸ位置
        '
        Me.Rb_ｸﾘｯｸ位置.AutoSize = True
        Me.Rb_ｸﾘｯｸ位置.Location = New System.Drawing.Point(10, 33)
        Me.Rb_ｸﾘｯｸ位置.Name = "Rb_ｸﾘｯｸ位置"
        Me.Rb_ｸﾘｯｸ位置.Size = New System.Drawing.Size(71, 16)
        Me.Rb_ｸﾘｯｸ位置.TabIndex = 1
        Me.Rb_ｸﾘｯｸ位置.Text = "ｸﾘｯｸ位置"
        Me.Rb_ｸﾘｯｸ位置.UseVisualStyleBackColor = True
        '
        'Bt_H任意
        '
        Me.Bt_H任意.Location = New System.Drawing.Point(234, 20)
        Me.Bt_H任意.Name = "Bt_H任意"
        Me.Bt_H任意.Size = New System.Drawing.Size(43, 48)
        Me.Bt_H任意.TabIndex = 3
        Me.Bt_H任意.Text = "任意" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "測点"
        Me.Bt_H任意.UseVisualStyleBackColor = True
        '
        'Bt_H右
        '
        Me.Bt_H右.Location = New System.Drawing.Point(188, 20)
        Me.Bt_H右.Name = "Bt_H右"
        Me.Bt_H右.Size = New System.Drawing.Size(43, 48)
        Me.Bt_H右.TabIndex = 2
        Me.Bt_H右.Text = "右"
        Me.Bt_H右.UseVisualStyleBackColor = True
        '
        'Bt_Hｾﾝﾀｰ
        '
        Me.Bt_Hｾﾝﾀｰ.Location = New System.Drawing.Point(96, 20)
        Me.Bt_Hｾﾝﾀｰ.Name = "Bt_Hｾﾝﾀｰ"
        Me.Bt_Hｾﾝﾀｰ.Size = New System.Drawing.Size(43, 48)
        Me.Bt_Hｾﾝﾀｰ.TabIndex = 0
        Me.Bt_Hｾﾝﾀｰ.Text = "ｾﾝﾀｰ"
        Me.Bt_Hｾﾝﾀｰ.UseVisualStyleBackColor = True
        '
        'Bt_H左
        '
        Me.Bt_H左.Location = New System.Drawing.Point(142, 20)
        Me.Bt_H左.Name = "Bt_H左"
        Me.Bt_H左.Size = New System.Drawing.Size(43, 48)
        Me.Bt_H左.TabIndex = 1
        Me.Bt_H左.Text = "左"
        Me.Bt_H左.UseVisualStyleBackColor = True
        '
        'ExcelOutputSettingsGroupBox
        '
        Me.ExcelOutputSettingsGroupBox.Controls.Add(Me.Gp_ｴｸｾﾙ出力)
        Me.ExcelOutputSettingsGroupBox.Controls.Add(Me.Gb_出力測点設定)
        Me.ExcelOutputSettingsGroupBox.Controls.Add(Me.Gp_出力ｼｰﾄ名)
        Me.ExcelOutputSettingsGroupBox.Controls.Add(Me.Gp_出力設定)
        Me.ExcelOutputSettingsGroupBox.Location = New System.Drawing.Point(8, 6)
        Me.ExcelOutputSettingsGroupBox.Name = "Gp_ｴｸｾﾙ出力設定"
        Me.ExcelOutputSettingsGroupBox.Size = New System.Drawing.Size(705, 66)
        Me.ExcelOutputSettingsGroupBox.TabIndex = 10
        Me.ExcelOutputSettingsGroupBox.TabStop = False
        Me.ExcelOutputSettingsGroupBox.Text = "ｴｸｾﾙ出力設定"
        '
        'Gp_ｴｸｾﾙ出力
        '
        Me.Gp_ｴｸｾﾙ出力.Controls.Add(Me.Bt_幅員勾配)
        Me.Gp_ｴｸｾﾙ出力.Controls.Add(Me.Bt_出力)
        Me.Gp_ｴｸｾﾙ出力.Location = New System.Drawing.Point(535, 18)
        Me.Gp_ｴｸｾﾙ出力.Name = "Gp_ｴｸｾﾙ出力"
        Me.Gp_ｴｸｾﾙ出力.Size = New System.Drawing.Size(166, 44)
        Me.Gp_ｴｸｾﾙ出力.TabIndex = 8
        Me.Gp_ｴｸｾﾙ出力.TabStop = False
        Me.Gp_ｴｸｾﾙ出力.Text = "ｴｸｾﾙ出力"
        '
        'Bt_幅員勾配
        '
        Me.Bt_幅員勾配.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Bt_幅員勾配.Location = New System.Drawing.Point(5, 13)
        Me.Bt_幅員勾配.Name = "Bt_幅員勾配"
        Me.Bt_幅員勾配.Size = New System.Drawing.Size(77, 27)
        Me.Bt_幅員勾配.TabIndex = 1
        Me.Bt_幅員勾配.Text = "幅員、勾配"
        Me.Bt_幅員勾配.UseVisualStyleBackColor = False
        '
        'Bt_出力
        '
        Me.Bt_出力.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Bt_出力.Location = New System.Drawing.Point(84, 13)
        Me.Bt_出力.Name = "Bt_出力"
        Me.Bt_出力.Size = New System.Drawing.Size(77, 27)
        Me.Bt_出力.TabIndex = 0
        Me.Bt_出力.Text = "座　標"
        Me.Bt_出力.UseVisualStyleBackColor = False
        '
        'Gb_出力測点設定
        '
        Me.Gb_出力測点設定.Controls.Add(Me.Rb_線形No測点)
        Me.Gb_出力測点設定.Controls.Add(Me.Rb_No測点優先)
        Me.Gb_出力測点設定.Controls.Add(Me.Rb_線形測点優先)
        Me.Gb_出力測点設定.Location = New System.Drawing.Point(225, 18)
        Me.Gb_出力測点設定.Name = "Gb_出力測点設定"
        Me.Gb_出力測点設定.Size = New System.Drawing.Size(306, 44)
        Me.Gb_出力測点設定.TabIndex = 7
        Me.Gb_出力測点設定.TabStop = False
        Me.Gb_出力測点設定.Text = "出力測点設定"
        '
        'Rb_線形No測点
        '
        Me.Rb_線形No測点.AutoSize = True
        Me.Rb_線形No測点.Location = New System.Drawing.Point(172, 18)
        Me.Rb_線形No測点.Name = "Rb_線形No測点"
        Me.Rb_線形No測点.Size = New System.Drawing.Size(129, 16)
        Me.Rb_線形No測点.TabIndex = 2
        Me.Rb_線形No測点.Text = "No測点 ＋ 線形測点"
        Me.Rb_線形No測点.UseVisualStyleBackColor = True
        '
        'Rb_No測点優先
        '
        Me.Rb_No測点優先.AutoSize = True
        Me.Rb_No測点優先.Location = New System.Drawing.Point(8, 18)
        Me.Rb_No測点優先.Name = "Rb_No測点優先"
        Me.Rb_No測点優先.Size = New System.Drawing.Size(61, 16)
        Me.Rb_No測点優先.TabIndex = 1
        Me.Rb_No測点優先.Text = "No測点"
        Me.Rb_No測点優先.UseVisualStyleBackColor = True
        '
        'Rb_線形測点優先
        '
        Me.Rb_線形測点優先.AutoSize = True
        Me.Rb_線形測点優先.Checked = True
        Me.Rb_線形測点優先.Location = New System.Drawing.Point(74, 18)
        Me.Rb_線形測点優先.Name = "Rb_線形測点優先"
        Me.Rb_線形測点優先.Size = New System.Drawing.Size(95, 16)
        Me.Rb_線形測点優先.TabIndex = 0
        Me.Rb_線形測点優先.TabStop = True
        Me.Rb_線形測点優先.Text = "線形測点優先"
        Me.Rb_線形測点優先.UseVisualStyleBackColor = True
        '
        'Gp_出力ｼｰﾄ名
        '
        Me.Gp_出力ｼｰﾄ名.Controls.Add(Me.OutputSheetComboBox)
        Me.Gp_出力ｼｰﾄ名.Location = New System.Drawing.Point(4, 18)
        Me.Gp_出力ｼｰﾄ名.Name = "Gp_出力ｼｰﾄ名"
        Me.Gp_出力ｼｰﾄ名.Size = New System.Drawing.Size(103, 44)
        Me.Gp_出力ｼｰﾄ名.TabIndex = 6
        Me.Gp_出力ｼｰﾄ名.TabStop = False
        Me.Gp_出力ｼｰﾄ名.Text = "座標出力ｼｰﾄ名"
        '
        'OutputSheetComboBox
        '
        Me.OutputSheetComboBox.FormattingEnabled = True
        Me.OutputSheetComboBox.Location = New System.Drawing.Point(4, 16)
        Me.OutputSheetComboBox.Name = "Cb_出力ｼｰﾄ"
        Me.OutputSheetComboBox.Size = New System.Drawing.Size(94, 20)
        Me.OutputSheetComboBox.TabIndex = 0
        '
        'Gp_出力設定
        '
        Me.Gp_出力設定.Controls.Add(Me.Rb_横断)
        Me.Gp_出力設定.Controls.Add(Me.Rb_縦断)
        Me.Gp_出力設定.Location = New System.Drawing.Point(111, 18)
        Me.Gp_出力設定.Name = "Gp_出力設定"
        Me.Gp_出力設定.Size = New System.Drawing.Size(110, 44)
        Me.Gp_出力設定.TabIndex = 5
        Me.Gp_出力設定.TabStop = False
        Me.Gp_出力設定.Text = "座標ﾃﾞｰﾀ並び順"
        '
        'Rb_横断
        '
        Me.Rb_横断.AutoSize = True
        Me.Rb_横断.Checked = True
        Me.Rb_横断.Location = New System.Drawing.Point(59, 18)
        Me.Rb_横断.Name = "Rb_横断"
        Me.Rb_横断.Size = New System.Drawing.Size(47, 16)
        Me.Rb_横断.TabIndex = 1
        Me.Rb_横断.TabStop = True
        Me.Rb_横断.Text = "横断"
        Me.Rb_横断.UseVisualStyleBackColor = True
        '
        'Rb_縦断
        '
        Me.Rb_縦断.AutoSize = True
        Me.Rb_縦断.Location = New System.Drawing.Point(8, 18)
        Me.Rb_縦断.Name = "Rb_縦断"
        Me.Rb_縦断.Size = New System.Drawing.Size(47, 16)
        Me.Rb_縦断.TabIndex = 0
        Me.Rb_縦断.Text = "縦断"
        Me.Rb_縦断.UseVisualStyleBackColor = True
        '
        'Lb_mmsg
        '
        Me.Lb_mmsg.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_mmsg.Location = New System.Drawing.Point(319, 27)
        Me.Lb_mmsg.Name = "Lb_mmsg"
        Me.Lb_mmsg.Size = New System.Drawing.Size(221, 28)
        Me.Lb_mmsg.TabIndex = 6
        Me.Lb_mmsg.Text = "CAD出力ﾒｯｾｰｼﾞ用ﾗﾍﾞﾙ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "使用時に位置、ｻｲｽﾞ、色調整"
        Me.Lb_mmsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_msg_Sft
        '
        Me.Lb_msg_Sft.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lb_msg_Sft.Location = New System.Drawing.Point(279, 7)
        Me.Lb_msg_Sft.Name = "Lb_msg_Sft"
        Me.Lb_msg_Sft.Size = New System.Drawing.Size(337, 39)
        Me.Lb_msg_Sft.TabIndex = 7
        Me.Lb_msg_Sft.Text = "座標、ｼﾌﾄ値表示"
        Me.Lb_msg_Sft.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Cb_ｼﾌﾄ
        '
        Me.Cb_ｼﾌﾄ.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.Cb_ｼﾌﾄ.FormattingEnabled = True
        Me.Cb_ｼﾌﾄ.Location = New System.Drawing.Point(6, 18)
        Me.Cb_ｼﾌﾄ.Name = "Cb_ｼﾌﾄ"
        Me.Cb_ｼﾌﾄ.Size = New System.Drawing.Size(121, 20)
        Me.Cb_ｼﾌﾄ.TabIndex = 8
        '
        'Gp_ｼﾌﾄ
        '
        Me.Gp_ｼﾌﾄ.Controls.Add(Me.Cb_ｼﾌﾄ)
        Me.Gp_ｼﾌﾄ.Location = New System.Drawing.Point(141, 3)
        Me.Gp_ｼﾌﾄ.Name = "Gp_ｼﾌﾄ"
        Me.Gp_ｼﾌﾄ.Size = New System.Drawing.Size(133, 44)
        Me.Gp_ｼﾌﾄ.TabIndex = 9
        Me.Gp_ｼﾌﾄ.TabStop = False
        Me.Gp_ｼﾌﾄ.Text = "CAD位置設定ｼｰﾄ"
        '
        'Bt_EndNew
        '
        Me.Bt_EndNew.Location = New System.Drawing.Point(359, 0)
        Me.Bt_EndNew.Name = "Bt_EndNew"
        Me.Bt_EndNew.Size = New System.Drawing.Size(61, 22)
        Me.Bt_EndNew.TabIndex = 15
        Me.Bt_EndNew.Text = "新規路線ｼｰﾄに書き込み"
        Me.Bt_EndNew.UseVisualStyleBackColor = True
        '
        'Bt_EndCancel
        '
        Me.Bt_EndCancel.Location = New System.Drawing.Point(485, 0)
        Me.Bt_EndCancel.Name = "Bt_EndCancel"
        Me.Bt_EndCancel.Size = New System.Drawing.Size(61, 22)
        Me.Bt_EndCancel.TabIndex = 16
        Me.Bt_EndCancel.Text = "キャンセル"
        Me.Bt_EndCancel.UseVisualStyleBackColor = True
        '
        'Bt_EndUsing
        '
        Me.Bt_EndUsing.Location = New System.Drawing.Point(295, 0)
        Me.Bt_EndUsing.Name = "Bt_EndUsing"
        Me.Bt_EndUsing.Size = New System.Drawing.Size(61, 22)
        Me.Bt_EndUsing.TabIndex = 17
        Me.Bt_EndUsing.Text = "使用中路線ｼｰﾄに書き込み"
        Me.Bt_EndUsing.UseVisualStyleBackColor = True
        '
        'Bt_EndNun
        '
        Me.Bt_EndNun.Location = New System.Drawing.Point(422, 0)
        Me.Bt_EndNun.Name = "Bt_EndNun"
        Me.Bt_EndNun.Size = New System.Drawing.Size(61, 22)
        Me.Bt_EndNun.TabIndex = 18
        Me.Bt_EndNun.Text = "書き込まずに終了"
        Me.Bt_EndNun.UseVisualStyleBackColor = True
        '
        '路線計算
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(730, 379)
        Me.Controls.Add(Me.Bt_EndNun)
        Me.Controls.Add(Me.Bt_EndUsing)
        Me.Controls.Add(Me.Bt_EndCancel)
        Me.Controls.Add(Me.Bt_EndNew)
        Me.Controls.Add(Me.Gp_ｼﾌﾄ)
        Me.Controls.Add(Me.Lb_msg_Sft)
        Me.Controls.Add(Me.Lb_mmsg)
        Me.Controls.Add(Me.DataTabControl)
        Me.Controls.Add(Me.Gp_路線)
        Me.Controls.Add(Me.Bt_終了)
        Me.Controls.Add(Me.Lb_Msg)
        Me.MaximizeBox = False
        Me.Name = "路線計算"
        Me.Text = "路線計算"
        Me.Gp_路線.ResumeLayout(False)
        Me.DataTabControl.ResumeLayout(False)
        Me.AlignmentDataTabPage.ResumeLayout(False)
        Me.AlignmentDataTabPage.PerformLayout()
        CType(Me.BrakeGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Gp_測点距離関係.ResumeLayout(False)
        Me.Gp_距離関係.ResumeLayout(False)
        Me.Gp_距離関係.PerformLayout()
        Me.Gp_測点間距離.ResumeLayout(False)
        Me.Gp_測点間距離.PerformLayout()
        CType(Me.DGView_線形, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Gp_CAD操作.ResumeLayout(False)
        Me.Gb_CAD出力.ResumeLayout(False)
        Me.Gb_出力位置.ResumeLayout(False)
        Me.Gb_出力位置.PerformLayout()
        Me.ElevationDataTabPage.ResumeLayout(False)
        CType(Me.DGView_標高, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WidthDataTabPage.ResumeLayout(False)
        CType(Me.DGView_幅員, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pg_計算.ResumeLayout(False)
        Me.Pg_計算.PerformLayout()
        CType(Me.DGView_任意, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Gp_測点.ResumeLayout(False)
        Me.Gp_測点間分割.ResumeLayout(False)
        Me.Gp_測点間分割.PerformLayout()
        Me.Gp_出力測点.ResumeLayout(False)
        Me.Gp_出力測点.PerformLayout()
        Me.Gp_計算設定.ResumeLayout(False)
        Me.Gp_計算設定.PerformLayout()
        Me.Pg_結果.ResumeLayout(False)
        CType(Me.DGView_結果, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Gp_CadOut.ResumeLayout(False)
        Me.Gp_曲線部.ResumeLayout(False)
        Me.Gp_曲線部.PerformLayout()
        Me.Gp_横断.ResumeLayout(False)
        Me.Gp_縦断.ResumeLayout(False)
        Me.Gp_平面.ResumeLayout(False)
        Me.Gp_出力位置.ResumeLayout(False)
        Me.Gp_出力位置.PerformLayout()
        Me.ExcelOutputSettingsGroupBox.ResumeLayout(False)
        Me.Gp_ｴｸｾﾙ出力.ResumeLayout(False)
        Me.Gb_出力測点設定.ResumeLayout(False)
        Me.Gb_出力測点設定.PerformLayout()
        Me.Gp_出力ｼｰﾄ名.ResumeLayout(False)
        Me.Gp_出力設定.ResumeLayout(False)
        Me.Gp_出力設定.PerformLayout()
        Me.Gp_ｼﾌﾄ.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
