Partial Public Class fm_main
    Inherits CommonForm

#Region " Windows フォーム デザイナで生成されたコード "

    '注意: 以降のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fm_main))
        Me.GMainMenu = New System.Windows.Forms.MainMenu(Me.components)
        Me.ﾌｧｲﾙ = New System.Windows.Forms.MenuItem()
        Me.xl_get_new = New System.Windows.Forms.MenuItem()
        Me.xl_get_old = New System.Windows.Forms.MenuItem()
        Me.M_Line_F0 = New System.Windows.Forms.MenuItem()
        Me.xl_make_sheet = New System.Windows.Forms.MenuItem()
        Me.xl_make_Line_sheet = New System.Windows.Forms.MenuItem()
        Me.M_Line_F3 = New System.Windows.Forms.MenuItem()
        Me.xl_Ctrl_sheet = New System.Windows.Forms.MenuItem()
        Me.xl_Stn_Search = New System.Windows.Forms.MenuItem()
        Me.M_Line_F1 = New System.Windows.Forms.MenuItem()
        Me.menu_csv_in = New System.Windows.Forms.MenuItem()
        Me.paku_spa = New System.Windows.Forms.MenuItem()
        Me.xl_sima = New System.Windows.Forms.MenuItem()
        Me.xl_sima_In = New System.Windows.Forms.MenuItem()
        Me.xl_sima_Out = New System.Windows.Forms.MenuItem()
        Me.xl_sima_rangeOut = New System.Windows.Forms.MenuItem()
        Me.M_Line_F5 = New System.Windows.Forms.MenuItem()
        Me.ComData = New System.Windows.Forms.MenuItem()
        Me.M_Line_F6 = New System.Windows.Forms.MenuItem()
        Me.xl_add_kansu = New System.Windows.Forms.MenuItem()
        Me.xl_add_k_Hlon = New System.Windows.Forms.MenuItem()
        Me.xl_add_k_Ho = New System.Windows.Forms.MenuItem()
        Me.xl_add_k_Block = New System.Windows.Forms.MenuItem()
        Me.M_Line_FF1 = New System.Windows.Forms.MenuItem()
        Me.xl_add_k_Co = New System.Windows.Forms.MenuItem()
        Me.M_Line_F7 = New System.Windows.Forms.MenuItem()
        Me.xl_Z_conv = New System.Windows.Forms.MenuItem()
        Me.xl_J_conv = New System.Windows.Forms.MenuItem()
        Me.xl_J_conv_Range = New System.Windows.Forms.MenuItem()
        Me.M_Line_F2 = New System.Windows.Forms.MenuItem()
        Me.M_End = New System.Windows.Forms.MenuItem()
        Me.cadpropa = New System.Windows.Forms.MenuItem()
        Me.cad_p_lin = New System.Windows.Forms.MenuItem()
        Me.cad_p_lin_ON = New System.Windows.Forms.MenuItem()
        Me.cad_p_lin_OFF = New System.Windows.Forms.MenuItem()
        Me.cad_p_sk = New System.Windows.Forms.MenuItem()
        Me.cad_p_sk_ON = New System.Windows.Forms.MenuItem()
        Me.cad_p_sk_ZOF = New System.Windows.Forms.MenuItem()
        Me.cad_p_sk_ZON = New System.Windows.Forms.MenuItem()
        Me.cad_p_sk_OFF = New System.Windows.Forms.MenuItem()
        Me.CadPointDspDegItem = New System.Windows.Forms.MenuItem()
        Me.DspAngle0Item = New System.Windows.Forms.MenuItem()
        Me.DspAngle45Item = New System.Windows.Forms.MenuItem()
        Me.DspAngle90Item = New System.Windows.Forms.MenuItem()
        Me.M_Line_CS0 = New System.Windows.Forms.MenuItem()
        Me.MI_ZSet = New System.Windows.Forms.MenuItem()
        Me.CadPointSearchItem = New System.Windows.Forms.MenuItem()
        Me.CadPointCalcItem = New System.Windows.Forms.MenuItem()
        Me.cad_draw = New System.Windows.Forms.MenuItem()
        Me.CAD_opn = New System.Windows.Forms.MenuItem()
        Me.CAD_opn_new = New System.Windows.Forms.MenuItem()
        Me.CAD_opn_old = New System.Windows.Forms.MenuItem()
        Me.cad_dra_new = New System.Windows.Forms.MenuItem()
        Me.cad_dra_old = New System.Windows.Forms.MenuItem()
        Me.M_Line_C0 = New System.Windows.Forms.MenuItem()
        Me.CadDrawMarkItem = New System.Windows.Forms.MenuItem()
        Me.M_Line_C1 = New System.Windows.Forms.MenuItem()
        Me.CAD_sz_get = New System.Windows.Forms.MenuItem()
        Me.M_Line_C2 = New System.Windows.Forms.MenuItem()
        Me.CAD_Slen_Draw = New System.Windows.Forms.MenuItem()
        Me.M_Line_C3 = New System.Windows.Forms.MenuItem()
        Me.CAD_LC_Draw = New System.Windows.Forms.MenuItem()
        Me.M_Line_C4 = New System.Windows.Forms.MenuItem()
        Me.CAD_JD_Out = New System.Windows.Forms.MenuItem()
        Me.CAD_DM_Out = New System.Windows.Forms.MenuItem()
        Me.M_Calc = New System.Windows.Forms.MenuItem()
        Me.M_Calc_1標高 = New System.Windows.Forms.MenuItem()
        Me.M_Calc_2標高 = New System.Windows.Forms.MenuItem()
        Me.M_Calc_3標高 = New System.Windows.Forms.MenuItem()
        Me.M_Calc_3Ver = New System.Windows.Forms.MenuItem()
        Me.M_Line_K0 = New System.Windows.Forms.MenuItem()
        Me.M_Calc_1座標 = New System.Windows.Forms.MenuItem()
        Me.M_Line_K1 = New System.Windows.Forms.MenuItem()
        Me.M_Calc_新点 = New System.Windows.Forms.MenuItem()
        Me.M_Line_K2 = New System.Windows.Forms.MenuItem()
        Me.M_Calc_He_New = New System.Windows.Forms.MenuItem()
        Me.M_Calc_He_NewC = New System.Windows.Forms.MenuItem()
        Me.M_Calc_He = New System.Windows.Forms.MenuItem()
        Me.M_Line_K3 = New System.Windows.Forms.MenuItem()
        Me.M_Calc_D座標 = New System.Windows.Forms.MenuItem()
        Me.M_Line_K4 = New System.Windows.Forms.MenuItem()
        Me.M_Calc_路線計算 = New System.Windows.Forms.MenuItem()
        Me.Parts = New System.Windows.Forms.MenuItem()
        Me.PartsShowSheetItem = New System.Windows.Forms.MenuItem()
        Me.M_Line_B0 = New System.Windows.Forms.MenuItem()
        Me.Parts_配置 = New System.Windows.Forms.MenuItem()
        Me.Parts_拾い込み = New System.Windows.Forms.MenuItem()
        Me.M_Line_B1 = New System.Windows.Forms.MenuItem()
        Me.Parts_削除 = New System.Windows.Forms.MenuItem()
        Me.M_Line_B2 = New System.Windows.Forms.MenuItem()
        Me.Parts_TextOut = New System.Windows.Forms.MenuItem()
        Me.Parts_TextGet = New System.Windows.Forms.MenuItem()
        Me.M_Line_B3 = New System.Windows.Forms.MenuItem()
        Me.PartsValueCountItem = New System.Windows.Forms.MenuItem()
        Me.M_Line_B4 = New System.Windows.Forms.MenuItem()
        Me.Parts_部品作表 = New System.Windows.Forms.MenuItem()
        Me.M_Help = New System.Windows.Forms.MenuItem()
        Me.Help_目次 = New System.Windows.Forms.MenuItem()
        Me.Help_Online = New System.Windows.Forms.MenuItem()
        Me.M_Line_H0 = New System.Windows.Forms.MenuItem()
        Me.Help_Opn_Key = New System.Windows.Forms.MenuItem()
        Me.HelpMenuButton = New System.Windows.Forms.Button()
        Me.Lb_Timer = New System.Windows.Forms.Label()
        Me.Lb_Msg = New System.Windows.Forms.Label()
        Me.RB_最前面表示 = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'GMainMenu
        '
        Me.GMainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ﾌｧｲﾙ, Me.cadpropa, Me.cad_draw, Me.M_Calc, Me.Parts, Me.M_Help})
        '
        'ﾌｧｲﾙ
        '
        Me.ﾌｧｲﾙ.Index = 0
        Me.ﾌｧｲﾙ.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.xl_get_new, Me.xl_get_old, Me.M_Line_F0, Me.xl_make_sheet, Me.xl_make_Line_sheet, Me.M_Line_F3, Me.xl_Ctrl_sheet, Me.xl_Stn_Search, Me.M_Line_F1, Me.menu_csv_in, Me.xl_sima, Me.M_Line_F5, Me.ComData, Me.M_Line_F6, Me.xl_add_kansu, Me.M_Line_F7, Me.xl_Z_conv, Me.xl_J_conv, Me.xl_J_conv_Range, Me.M_Line_F2, Me.M_End})
        Me.ﾌｧｲﾙ.Text = "ファイル(&F)"
        '
        'xl_get_new
        '
        Me.xl_get_new.Index = 0
        Me.xl_get_new.Text = "新規ﾃﾞｰﾀﾌｧｲﾙを開く(&N)"
        '
        'xl_get_old
        '
        Me.xl_get_old.Index = 1
        Me.xl_get_old.Text = "既存ﾃﾞｰﾀﾌｧｲﾙを開く(&O)"
        '
        'M_Line_F0
        '
        Me.M_Line_F0.Index = 2
        Me.M_Line_F0.Text = "-"
        '
        'xl_make_sheet
        '
        Me.xl_make_sheet.Index = 3
        Me.xl_make_sheet.Text = "ﾃﾞｰﾀｼｰﾄ追加"
        '
        'xl_make_Line_sheet
        '
        Me.xl_make_Line_sheet.Index = 4
        Me.xl_make_Line_sheet.Text = "路線計算ｼｰﾄ作成"
        '
        'M_Line_F3
        '
        Me.M_Line_F3.Index = 5
        Me.M_Line_F3.Text = "-"
        '
        'xl_Ctrl_sheet
        '
        Me.xl_Ctrl_sheet.Index = 6
        Me.xl_Ctrl_sheet.Text = "ﾃﾞｰﾀｼｰﾄ管理"
        '
        'xl_Stn_Search
        '
        Me.xl_Stn_Search.Index = 7
        Me.xl_Stn_Search.Text = "測点検索(ﾃﾞｰﾀｼｰﾄ)"
        '
        'M_Line_F1
        '
        Me.M_Line_F1.Index = 8
        Me.M_Line_F1.Text = "-"
        '
        'menu_csv_in
        '
        Me.menu_csv_in.Index = 9
        Me.menu_csv_in.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.paku_spa})
        Me.menu_csv_in.Text = "csvﾌｧｲﾙ取り込み"
        '
        'paku_spa
        '
        Me.paku_spa.Index = 0
        Me.paku_spa.Text = "ﾃﾞｷｽﾊﾟｰﾄ->現場大将->座標入力->csv出力ﾃﾞｰﾀ"
        '
        'xl_sima
        '
        Me.xl_sima.Index = 10
        Me.xl_sima.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.xl_sima_In, Me.xl_sima_Out, Me.xl_sima_rangeOut})
        Me.xl_sima.Text = "SIMAﾌｧｲﾙ処理"
        '
        'xl_sima_In
        '
        Me.xl_sima_In.Index = 0
        Me.xl_sima_In.Text = "取り込み"
        '
        'xl_sima_Out
        '
        Me.xl_sima_Out.Index = 1
        Me.xl_sima_Out.Text = "書き出し"
        '
        'xl_sima_rangeOut
        '
        Me.xl_sima_rangeOut.Index = 2
        Me.xl_sima_rangeOut.Text = "選択範囲書き出し"
        '
        'M_Line_F5
        '
        Me.M_Line_F5.Index = 11
        Me.M_Line_F5.Text = "-"
        '
        'ComData
        '
        Me.ComData.Index = 12
        Me.ComData.Text = "APA通信(xyz)"
        '
        'M_Line_F6
        '
        Me.M_Line_F6.Index = 13
        Me.M_Line_F6.Text = "-"
        '
        'xl_add_kansu
        '
        Me.xl_add_kansu.Index = 14
        Me.xl_add_kansu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.xl_add_k_Hlon, Me.xl_add_k_Ho, Me.xl_add_k_Block, Me.M_Line_FF1, Me.xl_add_k_Co})
        Me.xl_add_kansu.Text = "関数書き込み"
        '
        'xl_add_k_Hlon
        '
        Me.xl_add_k_Hlon.Index = 0
        Me.xl_add_k_Hlon.Text = "ﾍﾛﾝ面積"
        '
        'xl_add_k_Ho
        '
        Me.xl_add_k_Ho.Index = 1
        Me.xl_add_k_Ho.Text = "舗装面積(幅員×距離)"
        '
        'xl_add_k_Block
        '
        Me.xl_add_k_Block.Index = 2
        Me.xl_add_k_Block.Text = "ﾌﾞﾛｯｸ積み面積"
        '
        'M_Line_FF1
        '
        Me.M_Line_FF1.Index = 3
        Me.M_Line_FF1.Text = "-"
        '
        'xl_add_k_Co
        '
        Me.xl_add_k_Co.Index = 4
        Me.xl_add_k_Co.Text = "ｺﾝｸﾘｰﾄ擁壁"
        '
        'M_Line_F7
        '
        Me.M_Line_F7.Index = 15
        Me.M_Line_F7.Text = "-"
        '
        'xl_Z_conv
        '
        Me.xl_Z_conv.Index = 16
        Me.xl_Z_conv.Text = "座標変換"
        '
        'xl_J_conv
        '
        Me.xl_J_conv.Index = 17
        Me.xl_J_conv.Text = "平面座標→縦断座標変換"
        '
        'xl_J_conv_Range
        '
        Me.xl_J_conv_Range.Index = 18
        Me.xl_J_conv_Range.Text = "選択範囲平面座標→縦断座標変換"
        '
        'M_Line_F2
        '
        Me.M_Line_F2.Index = 19
        Me.M_Line_F2.Text = "-"
        '
        'M_End
        '
        Me.M_End.Index = 20
        Me.M_End.Text = "終了(&X)"
        '
        'cadpropa
        '
        Me.cadpropa.Index = 1
        Me.cadpropa.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cad_p_lin, Me.cad_p_sk, Me.CadPointDspDegItem, Me.M_Line_CS0, Me.MI_ZSet})
        Me.cadpropa.Text = "設　　定"
        '
        'cad_p_lin
        '
        Me.cad_p_lin.Index = 0
        Me.cad_p_lin.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cad_p_lin_ON, Me.cad_p_lin_OFF})
        Me.cad_p_lin.Text = "線描画"
        '
        'cad_p_lin_ON
        '
        Me.cad_p_lin_ON.Index = 0
        Me.cad_p_lin_ON.RadioCheck = True
        Me.cad_p_lin_ON.Text = "ON"
        '
        'cad_p_lin_OFF
        '
        Me.cad_p_lin_OFF.Checked = True
        Me.cad_p_lin_OFF.Index = 1
        Me.cad_p_lin_OFF.RadioCheck = True
        Me.cad_p_lin_OFF.Text = "OFF"
        '
        'cad_p_sk
        '
        Me.cad_p_sk.Index = 1
        Me.cad_p_sk.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cad_p_sk_ON, Me.cad_p_sk_OFF})
        Me.cad_p_sk.Text = "測点描画"
        '
        'cad_p_sk_ON
        '
        Me.cad_p_sk_ON.Index = 0
        Me.cad_p_sk_ON.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cad_p_sk_ZOF, Me.cad_p_sk_ZON})
        Me.cad_p_sk_ON.RadioCheck = True
        Me.cad_p_sk_ON.Text = "ON"
        '
        'cad_p_sk_ZOF
        '
        Me.cad_p_sk_ZOF.Checked = True
        Me.cad_p_sk_ZOF.Index = 0
        Me.cad_p_sk_ZOF.RadioCheck = True
        Me.cad_p_sk_ZOF.Text = "z座標　OFF"
        '
        'cad_p_sk_ZON
        '
        Me.cad_p_sk_ZON.Index = 1
        Me.cad_p_sk_ZON.RadioCheck = True
        Me.cad_p_sk_ZON.Text = "ｚ座標　ON"
        '
        'cad_p_sk_OFF
        '
        Me.cad_p_sk_OFF.Index = 1
        Me.cad_p_sk_OFF.RadioCheck = True
        Me.cad_p_sk_OFF.Text = "OFF"
        '
        'CadPointDspDegItem
        '
        Me.CadPointDspDegItem.Index = 2
        Me.CadPointDspDegItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.DspAngle0Item, Me.DspAngle45Item, Me.DspAngle90Item})
        Me.CadPointDspDegItem.Text = "測点表示角度"
        '
        'DspAngle0Item
        '
        Me.DspAngle0Item.Checked = True
        Me.DspAngle0Item.Index = 0
        Me.DspAngle0Item.RadioCheck = True
        Me.DspAngle0Item.Text = " 0度"
        '
        'DspAngle45Item
        '
        Me.DspAngle45Item.Index = 1
        Me.DspAngle45Item.RadioCheck = True
        Me.DspAngle45Item.Text = "45度"
        '
        'DspAngle90Item
        '
        Me.DspAngle90Item.Index = 2
        Me.DspAngle90Item.RadioCheck = True
        Me.DspAngle90Item.Text = "90度"
        '
        'M_Line_CS0
        '
        Me.M_Line_CS0.Index = 3
        Me.M_Line_CS0.Text = "-"
        '
        'MI_ZSet
        '
        Me.MI_ZSet.Index = 4
        Me.MI_ZSet.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CadPointSearchItem, Me.CadPointCalcItem})
        Me.MI_ZSet.Text = "座標系"
        '
        'CadPointSearchItem
        '
        Me.CadPointSearchItem.Checked = True
        Me.CadPointSearchItem.Index = 0
        Me.CadPointSearchItem.RadioCheck = True
        Me.CadPointSearchItem.Text = "測量座標"
        '
        'CadPointCalcItem
        '
        Me.CadPointCalcItem.Index = 1
        Me.CadPointCalcItem.RadioCheck = True
        Me.CadPointCalcItem.Text = "数学座標"
        '
        'cad_draw
        '
        Me.cad_draw.Index = 2
        Me.cad_draw.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CAD_opn, Me.cad_dra_new, Me.cad_dra_old, Me.M_Line_C0, Me.CadDrawMarkItem, Me.M_Line_C1, Me.CAD_sz_get, Me.M_Line_C2, Me.CAD_Slen_Draw, Me.M_Line_C3, Me.CAD_LC_Draw, Me.M_Line_C4, Me.CAD_JD_Out, Me.CAD_DM_Out})
        Me.cad_draw.RadioCheck = True
        Me.cad_draw.Text = "CAD操作"
        '
        'CAD_opn
        '
        Me.CAD_opn.Index = 0
        Me.CAD_opn.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CAD_opn_new, Me.CAD_opn_old})
        Me.CAD_opn.Text = "図面を開く"
        '
        'CAD_opn_new
        '
        Me.CAD_opn_new.Index = 0
        Me.CAD_opn_new.Text = "新規図面を開く"
        '
        'CAD_opn_old
        '
        Me.CAD_opn_old.Index = 1
        Me.CAD_opn_old.Text = "既存図面を開く"
        '
        'cad_dra_new
        '
        Me.cad_dra_new.Index = 1
        Me.cad_dra_new.Text = "新規図面に作図"
        '
        'cad_dra_old
        '
        Me.cad_dra_old.Index = 2
        Me.cad_dra_old.Text = "既存図面に作図"
        '
        'M_Line_C0
        '
        Me.M_Line_C0.Index = 3
        Me.M_Line_C0.Text = "-"
        '
        'CadDrawMarkItem
        '
        Me.CadDrawMarkItem.Index = 4
        Me.CadDrawMarkItem.Text = "選択範囲を作図"
        '
        'M_Line_C1
        '
        Me.M_Line_C1.Index = 5
        Me.M_Line_C1.Text = "-"
        '
        'CAD_sz_get
        '
        Me.CAD_sz_get.Index = 6
        Me.CAD_sz_get.Text = "座標取込み"
        '
        'M_Line_C2
        '
        Me.M_Line_C2.Index = 7
        Me.M_Line_C2.Text = "-"
        '
        'CAD_Slen_Draw
        '
        Me.CAD_Slen_Draw.Index = 8
        Me.CAD_Slen_Draw.Text = "斜距離作図"
        '
        'M_Line_C3
        '
        Me.M_Line_C3.Index = 9
        Me.M_Line_C3.Text = "-"
        '
        'CAD_LC_Draw
        '
        Me.CAD_LC_Draw.Index = 10
        Me.CAD_LC_Draw.Text = "連続線(簡易法線)"
        '
        'M_Line_C4
        '
        Me.M_Line_C4.Index = 11
        Me.M_Line_C4.Text = "-"
        '
        'CAD_JD_Out
        '
        Me.CAD_JD_Out.Index = 12
        Me.CAD_JD_Out.Text = "縦断出力"
        '
        'CAD_DM_Out
        '
        Me.CAD_DM_Out.Index = 13
        Me.CAD_DM_Out.Text = "断面出力"
        '
        'M_Calc
        '
        Me.M_Calc.Index = 3
        Me.M_Calc.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.M_Calc_1標高, Me.M_Calc_2標高, Me.M_Calc_3標高, Me.M_Calc_3Ver, Me.M_Line_K0, Me.M_Calc_1座標, Me.M_Line_K1, Me.M_Calc_新点, Me.M_Line_K2, Me.M_Calc_He_New, Me.M_Calc_He_NewC, Me.M_Calc_He, Me.M_Line_K3, Me.M_Calc_D座標, Me.M_Line_K4, Me.M_Calc_路線計算})
        Me.M_Calc.Text = "計　　算"
        '
        'M_Calc_1標高
        '
        Me.M_Calc_1標高.Index = 0
        Me.M_Calc_1標高.Text = "１点から座標"
        '
        'M_Calc_2標高
        '
        Me.M_Calc_2標高.Index = 1
        Me.M_Calc_2標高.Text = "２点から座標"
        '
        'M_Calc_3標高
        '
        Me.M_Calc_3標高.Index = 2
        Me.M_Calc_3標高.Text = "３点から座標（３次元平面）"
        '
        'M_Calc_3Ver
        '
        Me.M_Calc_3Ver.Index = 3
        Me.M_Calc_3Ver.Text = "３点から座標（縦断緩和）"
        '
        'M_Line_K0
        '
        Me.M_Line_K0.Index = 4
        Me.M_Line_K0.Text = "-"
        '
        'M_Calc_1座標
        '
        Me.M_Calc_1座標.Index = 5
        Me.M_Calc_1座標.Text = "１点から座標(方向指示)"
        '
        'M_Line_K1
        '
        Me.M_Line_K1.Index = 6
        Me.M_Line_K1.Text = "-"
        '
        'M_Calc_新点
        '
        Me.M_Calc_新点.Index = 7
        Me.M_Calc_新点.Text = "既知点から新点"
        '
        'M_Line_K2
        '
        Me.M_Line_K2.Index = 8
        Me.M_Line_K2.Text = "-"
        '
        'M_Calc_He_New
        '
        Me.M_Calc_He_New.Index = 9
        Me.M_Calc_He_New.Text = "新点からﾍﾛﾝ面積（入力）"
        '
        'M_Calc_He_NewC
        '
        Me.M_Calc_He_NewC.Index = 10
        Me.M_Calc_He_NewC.Text = "新点からﾍﾛﾝ面積（ｸﾘｯｸ）"
        '
        'M_Calc_He
        '
        Me.M_Calc_He.Index = 11
        Me.M_Calc_He.Text = "既知点からﾍﾛﾝ面積"
        '
        'M_Line_K3
        '
        Me.M_Line_K3.Index = 12
        Me.M_Line_K3.Text = "-"
        '
        'M_Calc_D座標
        '
        Me.M_Calc_D座標.Index = 13
        Me.M_Calc_D座標.Text = "断面から座標"
        '
        'M_Line_K4
        '
        Me.M_Line_K4.Index = 14
        Me.M_Line_K4.Text = "-"
        '
        'M_Calc_路線計算
        '
        Me.M_Calc_路線計算.Index = 15
        Me.M_Calc_路線計算.Text = "路線計算"
        '
        'Parts
        '
        Me.Parts.Index = 4
        Me.Parts.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.PartsShowSheetItem, Me.M_Line_B0, Me.Parts_配置, Me.Parts_拾い込み, Me.M_Line_B1, Me.Parts_削除, Me.M_Line_B2, Me.Parts_TextOut, Me.Parts_TextGet, Me.M_Line_B3, Me.PartsValueCountItem, Me.M_Line_B4, Me.Parts_部品作表})
        Me.Parts.Text = "部 品 表"
        '
        'PartsShowSheetItem
        '
        Me.PartsShowSheetItem.Index = 0
        Me.PartsShowSheetItem.Text = "部品ｼｰﾄ表示"
        '
        'M_Line_B0
        '
        Me.M_Line_B0.Index = 1
        Me.M_Line_B0.Text = "-"
        '
        'Parts_配置
        '
        Me.Parts_配置.Index = 2
        Me.Parts_配置.Text = "部品配置"
        '
        'Parts_拾い込み
        '
        Me.Parts_拾い込み.Index = 3
        Me.Parts_拾い込み.Text = "部品拾い込み"
        '
        'M_Line_B1
        '
        Me.M_Line_B1.Index = 4
        Me.M_Line_B1.Text = "-"
        '
        'Parts_削除
        '
        Me.Parts_削除.Index = 5
        Me.Parts_削除.Text = "部品削除"
        '
        'M_Line_B2
        '
        Me.M_Line_B2.Index = 6
        Me.M_Line_B2.Text = "-"
        '
        'Parts_TextOut
        '
        Me.Parts_TextOut.Index = 7
        Me.Parts_TextOut.Text = "ﾃｷｽﾄ書き出し"
        '
        'Parts_TextGet
        '
        Me.Parts_TextGet.Index = 8
        Me.Parts_TextGet.Text = "ﾃｷｽﾄ拾い込み"
        '
        'M_Line_B3
        '
        Me.M_Line_B3.Index = 9
        Me.M_Line_B3.Text = "-"
        '
        'PartsValueCountItem
        '
        Me.PartsValueCountItem.Index = 10
        Me.PartsValueCountItem.Text = "数値ｶｳﾝﾄ"
        '
        'M_Line_B4
        '
        Me.M_Line_B4.Index = 11
        Me.M_Line_B4.Text = "-"
        '
        'Parts_部品作表
        '
        Me.Parts_部品作表.Index = 12
        Me.Parts_部品作表.Text = "選択範囲を作表"
        '
        'M_Help
        '
        Me.M_Help.Index = 5
        Me.M_Help.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Help_目次, Me.Help_Online, Me.M_Line_H0, Me.Help_Opn_Key})
        Me.M_Help.Text = "ヘルプ(&H)"
        '
        'Help_目次
        '
        Me.Help_目次.Index = 0
        Me.Help_目次.Text = "ヘルプ(&H)"
        '
        'Help_Online
        '
        Me.Help_Online.Index = 1
        Me.Help_Online.Text = "オンラインマニュアル"
        '
        'M_Line_H0
        '
        Me.M_Line_H0.Index = 2
        Me.M_Line_H0.Text = "-"
        '
        'Help_Opn_Key
        '
        Me.Help_Opn_Key.Index = 3
        Me.Help_Opn_Key.Text = "解除キー入力"
        '
        'HelpMenuButton
        '
        Me.HelpMenuButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpMenuButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.HelpMenuButton.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HelpMenuButton.Location = New System.Drawing.Point(111, -57)
        Me.HelpMenuButton.Name = "HelpMenuButton"
        Me.HelpMenuButton.Size = New System.Drawing.Size(289, 27)
        Me.HelpMenuButton.TabIndex = 3
        Me.HelpMenuButton.Text = "作業平面　：　基準平面"
        Me.HelpMenuButton.UseVisualStyleBackColor = False
        '
        'Lb_Timer
        '
        Me.Lb_Timer.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_Timer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Lb_Timer.Location = New System.Drawing.Point(0, 0)
        Me.Lb_Timer.Name = "Lb_Timer"
        Me.Lb_Timer.Size = New System.Drawing.Size(401, 0)
        Me.Lb_Timer.TabIndex = 8
        Me.Lb_Timer.Text = "Lb_Timer"
        Me.Lb_Timer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_Msg
        '
        Me.Lb_Msg.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_Msg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Lb_Msg.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_Msg.Location = New System.Drawing.Point(0, 0)
        Me.Lb_Msg.Name = "Lb_Msg"
        Me.Lb_Msg.Size = New System.Drawing.Size(401, 0)
        Me.Lb_Msg.TabIndex = 29
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RB_最前面表示
        '
        Me.RB_最前面表示.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RB_最前面表示.AutoCheck = False
        Me.RB_最前面表示.BackColor = System.Drawing.Color.FromArgb(CType(CType(174, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.RB_最前面表示.Checked = True
        Me.RB_最前面表示.Location = New System.Drawing.Point(2, -57)
        Me.RB_最前面表示.Name = "RB_最前面表示"
        Me.RB_最前面表示.Size = New System.Drawing.Size(108, 26)
        Me.RB_最前面表示.TabIndex = 30
        Me.RB_最前面表示.Text = "最前面に表示"
        Me.RB_最前面表示.UseVisualStyleBackColor = False
        '
        'fm_main
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(401, -28)
        Me.Controls.Add(Me.RB_最前面表示)
        Me.Controls.Add(Me.HelpMenuButton)
        Me.Controls.Add(Me.Lb_Timer)
        Me.Controls.Add(Me.Lb_Msg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.GMainMenu
        Me.Name = "fm_main"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Eldatec2 Mini"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
