''' <summary>
''' Holds the program-wide constants, enums, structures, delegate slots and shared state, plus the
''' code that sets, saves and reloads the settings and works out the licence level. 変数設定 resets the
''' run flags and allocates the shared arrays. PrPSet fills the persisted settings with defaults.
''' PrP_String writes them as four "$"-separated lines joined by CRLF, and PSet_File reads them back
''' by fixed field position, so the two must keep the same field order. Ver3_Set_ExEProp picks
''' between these paths using My.Settings. The key functions PName_Make, Serial_Get, Dsp_Serial_Get,
''' EldatecKey_Make, EldatecKey_Chk and Temp_Day_Chk turn the computer name, the stored serial and
''' KeyNo into the level kept in FullFLg.
''' </summary>
Module 初期設定
#Region "定数定義"
    ''' <summary>
    ''' ZData's value 1 is what XLTP.ﾃﾞｰﾀｰｼｰﾄ takes, so sheet kinds stored in XLIdx().ctrl(1) are
    ''' compared against these numbers.
    ''' </summary>
    Public Enum SheetType
        ZData = 1                   'Zﾃﾞｰﾀ
        RData = 5
        FData = -9
    End Enum
    ''' <summary>
    ''' Unrelated constants share this enum and several values repeat (一時停止, 精度補正 and Full are all
    ''' 100; 前 and ONL differ only by a few). A value therefore cannot be mapped back to a single
    ''' name, and comparisons work purely by number.
    ''' </summary>
    Public Enum 定数
        ''' <summary>
        ''' Wrk_Data_xyz is declared with this as its upper bound, so it holds 5001 elements (0 to
        ''' 5000), and Point3D.Line_New given mxdata allocates the same size.
        ''' </summary>
        mxdata = 5000               'DIM制限　可変ﾌﾟﾛｸﾞﾗﾑ組む時は使わない
        設定行数 = 4                'Zﾃﾞｰﾀ
        数学座標 = 1                'Zﾃﾞｰﾀ
        測量座標 = 2                'Zﾃﾞｰﾀ
        ONN = 10
        OFF = -10
        ONL = 7
        ONZON = 15
        ONZOF = -15
        単位m = 1000
        単位mm = 1
        順転 = 5
        逆転 = -5
        前 = 3
        後 = -3
        縦断 = 20
        横断 = -20
        基準平面 = 1
        ﾛｰｶﾙ平面 = -1
        一時停止 = 100
        精度補正 = 100
        ''' <summary>
        ''' Free, Temp, Small and Full are the levels that EldatecKey_Chk returns.
        ''' </summary>
        Free = -9
        ''' <summary>
        ''' EldatecKey_Chk returns the literals 25, 50, 100 and -9 rather than these members, so
        ''' these numbers must stay equal to those literals or the stored FullFLg will no longer
        ''' match.
        ''' </summary>
        Temp = 25
        Small = 50
        Full = 100
        PartsX = 150
        XLHldTime = 1000
        路線SokNSok = 10
    End Enum
    ''' <summary>
    ''' Message codes come in signed pairs (STT 1 and EDD -1), so the sign alone can tell start from
    ''' end.
    ''' </summary>
    Public Enum 通信定数
        STT = 1
        EDD = -1
        ACK = 2
        NAK = 3
        ALL = 10
        CHS = 11
    End Enum

    ''' <summary>
    ''' The line kinds use 50 to 57, the station kinds are powers of ten from 1 to 100000, and the
    ''' drawing kinds use 20s, 30s and 40s, so the ranges do not overlap except for the two -999
    ''' members.
    ''' </summary>
    Public Enum LineCurveFlag
        NG = -9
        直線 = 50
        単曲線 = 51
        直単 = 52
        単直 = 53
        曲単曲線 = 54
        ｸﾛｿｲﾄﾞ = 55
        ｸﾛｿｲﾄﾞR = 56
        Rｸﾛｿｲﾄﾞ = 57
        線形測点 = 100000
        No測点 = 10000
        分割測点 = 1000
        任意測点 = 100
        標高測点 = 10
        幅員測点 = 1
        ｾﾝﾀｰ高 = 20
        勾配高 = 21
        肩高 = 22
        IP平面 = 30
        平面 = 31
        縦断 = 32
        横断 = 33
        Cent = 40
        L = 41
        R = 42
        Ka = 43
        Ke = 44                     'L,Rと対にすること
        なし = 0                    'Cent以外（L/R付き測点名）
        NUN = -999                  '作図ﾓｰﾄﾞ無し
        ''' <summary>
        ''' Free and NUN are both -999, so a test against either name also matches the other.
        ''' </summary>
        Free = -999
    End Enum
    ''' <summary>
    ''' Each radio value is defined as the matching LineCurveFlag value, so a selection converts to
    ''' a line kind by a plain cast, and None 0 lines up with LineCurveFlag.なし.
    ''' </summary>
    Public Enum RadioNum            '線種ﾗｼﾞｵﾎﾞﾀﾝ（LnCFlg）
        None = 0                    '未選択（ｺﾝﾎﾞ先頭）
        RP_直線 = LineCurveFlag.直線
        RP_単曲線 = LineCurveFlag.単曲線
        RP_直単 = LineCurveFlag.直単
        RP_単直 = LineCurveFlag.単直
        RP_曲単曲線 = LineCurveFlag.曲単曲線
    End Enum
    ''' <summary>
    ''' IP点 takes the value of LineCal.線形, which is 100.
    ''' </summary>
    Public Enum 路線線種
        IP点 = LineCal.線形
    End Enum
    ''' <summary>
    ''' These numbers are array indexes into XLIndex.ctrl, so ctrl must be allocated with at least
    ''' two elements before either is read.
    ''' </summary>
    Public Enum Idx_KeyNo           'XLIdx().ctrl()の番号
        do_LNo = 0                  '最終行-1
        do_ID = 1                   'ｼｰﾄ種別
    End Enum
    Public Enum XLCTRL
        ｼｰﾄ種別ｲﾝﾃﾞｯｸｽ = Idx_KeyNo.do_ID
    End Enum
    Public Enum XLTP                'XLIdx().ctrl(1)の値
        ﾃﾞｰﾀｰｼｰﾄ = SheetType.ZData
    End Enum
    Public Enum Idx_xlKeyNo         'H_GetPoi()の番号
        sw_sten = 1                 '求点
    End Enum
    ''' <summary>
    ''' 処理続行 takes Operation.OK (9), so it can be compared directly with the 9/-9 results used
    ''' elsewhere in this module.
    ''' </summary>
    Public Enum ERR_処理コード
        処理続行 = Operation.OK                 'xls_sten_get 測点有り
        該当無し測点で終了 = -100               'JmpErrMsg.ErrNo 測点無し
    End Enum
    Public Enum MsgColor
        通常 = 1
    End Enum

    ''' <summary>
    ''' Row numbers (1, 4, 7) and column numbers (1 to 5, 8) share this enum, so 路線行 and 測点 are both
    ''' 1 and only the context says which axis is meant.
    ''' </summary>
    Public Enum Exlcell
        路線行 = 1
        CAD位置測点行 = 4
        開始行 = 7                      '標高、幅員データ行

        測点 = 1
        xdata = 2
        ydata = 3
        zdata = 4
        備考 = 5
        幅員勾配列 = 8
    End Enum
    ''' <summary>
    ''' Def_Abort below is defined as 異常ｴﾗｰ (1).
    ''' </summary>
    Public Enum MessageControl
        処理無 = -100
        作図 = 10
        選択作図 = 20
        通常ｴﾗｰ = 0
        異常ｴﾗｰ = 1
        停止ｴﾗｰ = 2
        通常Msg = 3
    End Enum

    Public Enum KjPoint
        基点１ = 1
        基点２ = 2
        基点３ = 3
    End Enum
    ''' <summary>
    ''' OK and Y are both 9 and NG is -9, the same pair as RET_OK and RET_NO. Several names
    ''' therefore compare equal.
    ''' </summary>
    Public Enum Operation
        OK = 9
        Y = 9
        NG = -9
        RUN = 100
        NEWW = 10
        OLDD = -10
        ADD = 1
        DEL = -1
        MOV = 3
        CHG = 5
        NMCG = -3
        PASS = -100
        NUN = -999
        MIN = -9999
        TOP = 99
        BOT = -99
        ALL = 0
    End Enum

    Public Enum XlRead
        処理無 = -9
        処理中 = 9
    End Enum

    ''' <summary>
    ''' Four groups share this enum: sheet layout numbers and item counts, data kinds 100 to 105,
    ''' setting kinds 200 to 210, and column numbers 1 to 27. The column runs match the counts:
    ''' LnSten to LnA2 span 6 (線形項目数), HSten to HV 3 (標高項目数), WSten to WRN 5 (幅員項目数), and ﾌﾞﾚｰｷｾﾙ to
    ''' BKLen 2 (ﾌﾞﾚｰｷ項目数). Values such as 6 recur across groups.
    ''' </summary>
    Public Enum LineCal
        LHW行 = 5
        LHW列 = 16
        路線ｼｰﾄ行 = 15
        路線ｼｰﾄ列 = 27
        各設定列数 = 2
        ﾃﾞｰﾀ種別行 = 3
        測点項目行 = 4
        線形ﾃﾞｰﾀ開始行 = 6
        任意測点開始行 = 16
        線形項目数 = 6
        標高項目数 = 3
        幅員項目数 = 5
        任意項目数 = 7
        ﾌﾞﾚｰｷ項目数 = 2

        線形 = 100
        標高 = 101
        幅員 = 102
        任意 = 103                   '計算値ﾃﾞｰﾀ
        結果 = 104
        ﾌﾞﾚｰｷ = 105

        測点間隔 = 200
        測点分割 = 201
        計算設定 = 202
        距離関係 = 203
        計算測点 = 204
        任意測点 = 205
        曲線部作図 = 206
        IP出力位置 = 207
        ﾃﾞｰﾀ並び順 = 208
        出力測点設定 = 209
        平面出力位置 = 210
        LnSten = 1
        Lnx = 2
        Lny = 3
        LnR = 4
        LnA1 = 5
        LnA2 = 6
        HSten = 8
        HH = 9
        HV = 10
        WSten = 12
        WLW = 13
        WLN = 14
        WRW = 15
        WRN = 16
        各設定 = 18
        LW = 19
        LP = 20
        LF = 21
        RW = 22
        RP = 23
        RF = 24
        ﾌﾞﾚｰｷｾﾙ = 26
        BKLen = 27
    End Enum

    ''' <summary>
    ''' Job codes are grouped by tens (10s for I/O, 20s for drawing, 30s and 40s for calculations,
    ''' 50s for parts). LineIPGetFlg holds one of them.
    ''' </summary>
    Public Enum 処理種別
        処理無 = 0
        CSV = 10
        通信 = 11
        座標変換 = 12
        ｼｰﾄ管理 = 13
        測点検索 = 14
        座標取得 = 20
        斜距離作図 = 21
        連続線 = 22
        縦断 = 23
        断面 = 24
        等高線 = 25
        ヘロン = 30
        標高1 = 31
        標高2 = 32
        標高3 = 33
        標高3V = 34
        座標1 = 35
        断面座標 = 36
        既知新点 = 37
        ヘロン新点 = 38
        ヘロン新クリ = 39
        路線計算 = 40
        測点取得 = 41
        部品配置 = 50
        部品削除 = 51
        部品拾い = 52
        数値ｶｳﾝﾄ = 53
        ﾃｷｽﾄ拾い = 54
        ﾃｷｽﾄ書き = 55
        部品作表 = 56
        作業平面 = 70
        ｷｰ解除 = 80
    End Enum
#End Region
#Region "定数設定"
    ''' <summary>
    ''' These are Excel number-format strings: "@" formats a cell as text, and "0_ " formats it as
    ''' an integer with trailing space padding.
    ''' </summary>
    Public Const XL文字列 = "@"
    Public Const XL数値 = "0_ "
    Public Const XL部品表 = "ｶﾞﾌﾞ部品表"
    '-----XLS_open: results and runapp states (9 = done / running, -9 = failed / not running)
    Public Const RET_OK As Integer = 9
    Public Const RET_NO As Integer = -9
    Public Const JMPNG As Integer = -9
    Public Const DISP_NONE As Integer = -9
    Public Const DISP_BLNK As Integer = 9
    Public Const DIAL_ｴｸｾﾙ選択読込 As Integer = -10     'xl_get_old: open a file chosen in the dialog
    Public Const Def_Abort As Integer = MessageControl.異常ｴﾗｰ
    Public LineIPGetFlg As 処理種別
#End Region

#Region "構造体定義"
    ''' <summary>
    ''' PrP_String stores ComNo, DtLen, Parity and StBits as one comma list in the ParaStr field,
    ''' and PSet_File splits that list back into the four fields.
    ''' </summary>
    Public Structure CONProp
        Public Port As Integer
        Public Speed As Integer
        Public ParaStr As String
        Public ComNo As Integer
        Public DtLen As Integer
        Public Parity As Integer
        Public StBits As Integer
    End Structure
    ''' <summary>
    ''' 桁数 and the four names are persisted. Pitch and Inch are set only in 変数設定 and are not written
    ''' by PrP_String.
    ''' </summary>
    Public Structure XlsParams
        Public 桁数 As Integer
        Public DBName As String
        Public ClsName As String
        Public AppName As String
        Public PrsName As String
        Public Pitch As Double
        Public Inch As Double
        Public UsedRow As Integer
        Public UsedShtIdx As Integer
    End Structure

    ''' <summary>
    ''' PrP_String persists the fields from 線描画 through he_Z, except X倍率 and Y倍率, which it always
    ''' writes as "1". The GP fields, PricChk, RGB, TxSize and DrawInfo live only in memory. RGB and
    ''' TxSize are Nothing until 変数設定 allocates them.
    ''' </summary>
    Public Structure cadppa
        Public 線描画 As Integer
        Public 測点描画 As Integer
        Public 単位 As Integer
        Public X倍率 As Double
        Public Y倍率 As Double
        Public 文字角 As Integer
        Public ﾏｰｸ As Integer
        Public 座標系 As Integer
        Public GPmode As Boolean
        Public GPDbIdx0 As Integer
        Public GPDbIdx1 As Integer
        Public GPDbIdx2 As Integer
        Public 精度 As Double
        Public 桁数 As Integer
        Public 矢印 As Integer
        Public CADName As String
        Public PricChk As Boolean                   'dll用
        Public RGB() As Short                       'dll用
        Public TxSize() As Double                   'dll用
        Public DrawInfo As zwDrawCAD.DrawInfo
        Public PtSetStd As Integer
        Public TxGetOutDir As Integer
        Public TxGetOutTI As Integer
        Public TxGetSpltChar As String
        Public TxOutReadDir As Integer
        Public TxOutTexAng As Integer
        Public TxOutTexPos As Integer
        Public cadpRv0 As Integer
        Public he_Z As Integer
    End Structure
    Public Structure CadPointInfo
        Public app As Object
        Public parent As Object
        Public x As Double
        Public y As Double
        Public data As Object
    End Structure
    ''' <summary>
    ''' XLIdx is not allocated in this module, so it must be ReDim'd before any entry is read.
    ''' </summary>
    Public XLIdx() As XLIndex
    Public Structure XLIndex
        Public SheetName As String
        Public SftSet() As ControlPoint
        Public ctrl() As Integer
        Public x() As Double
        Public y() As Double
    End Structure
    Public Structure XLPartsForm
        Public Name0 As String
        Public Name1 As String
        Public Detail0 As String
        Public Detail1 As String
        Public No0 As Double
        Public No1 As Double
    End Structure

    Public XlPoints() As Point3D
    ''' <summary>
    ''' As a structure, a Point3D stored in an array is changed in place by DtSet or Line_New called
    ''' on the element, but a call on a copy (for example a returned value) changes only that copy.
    ''' </summary>
    Public Structure Point3D
        Public sten As String
        Public x As Double
        Public y As Double
        Public z As Double
        Public cmd As String
        Public r As Double
        Public ctl As String
        Public ctrl0 As Integer
        Public ctrl1 As Integer
        Public ctrl2 As Integer
        Public ctrl3 As Integer
        Public Vec As Double
        ''' <summary>
        ''' Only x, y and z are set; sten, the control fields and the arrays keep their current
        ''' values.
        ''' </summary>
        Public Sub DtSet(ByVal Inx As Double, ByVal Iny As Double, ByVal Inz As Double)
            Me.x = Inx
            Me.y = Iny
            Me.z = Inz
        End Sub
        Public Data() As Double
        Public Sokt() As Double
        Public NSok() As String
        Public DsPSokt() As Double
        ''' <summary>
        ''' ReDim without Preserve replaces all four arrays with fresh ones of Num+1 elements, so
        ''' earlier contents are lost. Given 定数.mxdata, each holds 5001 entries.
        ''' </summary>
        Public Sub Line_New(ByVal Num As 定数)
            ReDim Sokt(Num)
            ReDim DsPSokt(Num)
            ReDim NSok(Num)
            ReDim Data(Num)
        End Sub
    End Structure
    ''' <summary>
    ''' Both jagged arrays stay Nothing until 変数設定 creates them as two rows of two ControlPoint
    ''' entries each.
    ''' </summary>
    Public SftLocal()() As ControlPoint
    Public SftSetLocal()() As ControlPoint
    Public Structure ControlPoint
        Public sten As String
        Public x As Double
        Public y As Double
        Public z As Double
        Public Vec As Double
        Public r As Double
    End Structure

    Public Structure maxin
        Public x() As Double
        Public y() As Double
    End Structure
    Public Structure Vector3D
        Public x As Double
        Public y As Double
        Public z As Double
        Public ctrl() As Integer
    End Structure
    Public Structure opechk
        Public sht As Integer
        Public ctl() As Integer
    End Structure
    Public Structure spacsv
        Public sten As String
        Public x As Double
        Public y As Double
        Public z As Double
        Public ctrl As Integer
    End Structure
    ''' <summary>
    ''' Each field is 9 when the app or document is active and -9 when it is not, and 変数設定 resets
    ''' all six to -9.
    ''' </summary>
    Public Structure RunFlags
        Public xlapp As Integer
        Public xldoc As Integer
        Public xlHld As Integer
        Public cdapp As Integer
        Public cddoc As Integer
        Public csvget As Integer
    End Structure
    ''' <summary>
    ''' JmpErrMsg.ErrNo is compared against ERR_処理コード values, for example -100 for a missing
    ''' station.
    ''' </summary>
    Public Structure ErrorMsgCtrl
        Public ErrMsg As String
        Public ErrNo As Integer
    End Structure

    Public runapp As RunFlags
    Public CadParameters As cadppa
    Public Structure CADChar
        Public CharBasePos As Integer
        Public CharBasePoi As zwDrawCAD.DPoint
    End Structure
    Public XlsSettings As XlsParams
    Public SerialPortSettings As CONProp
    Public ExeSettings As ExEProp
    ''' <summary>
    ''' These six fields form the fourth persisted line. EldatecKey is the serial that the licence
    ''' check works from.
    ''' </summary>
    Public Structure ExEProp
        Public FSFlg As Integer
        Public ExeFlg As Integer
        Public EldatecKey As String
        Public Resv0 As Integer
        Public Resv1 As Integer
        Public UserID As String
    End Structure

    Public Structure CadPara
        Public 文字0 As Integer
        Public 文字1 As Integer
    End Structure
    Public CAD_Para As CadPara
    Public Structure AddRedDtl
        Public CAD_DB As Integer
        Public No As Double
        Public AddFLg As Boolean
    End Structure
    Public Structure XLCellData
        Public Text As String
        Public TextHAlign As Excel.XlHAlign
        Public TextVAlign As Excel.XlVAlign
        Public FontSize As Double
        Public Width As Double
        Public Height As Double
        Public LineT As Excel.XlLineStyle
        Public LineB As Excel.XlLineStyle
        Public LineL As Excel.XlLineStyle
        Public LineR As Excel.XlLineStyle
        Public NumberFormatLocal As String
        Public MergeCells As Boolean
        Public MergeArea As String
        Public Area()() As Integer
        Public SetX As Double
        Public SetY As Double
    End Structure

#End Region
#Region "デリゲート定義"
    ''' <summary>
    ''' The delegate slots below are never assigned in this module; they stay Nothing until set, and
    ''' invoking one that is still Nothing throws.
    ''' </summary>
    Public Delegate Sub D_DGView_Clear_one(ByVal DGView As DataGridView)
    Public Delegate Sub D_DG_EmtyLine_Add(ByVal Pat As LineCal)
    Public Delegate Sub D_Dg_Cb_Set(ByVal LineXYZ() As Point3D, ByRef DgView As DataGridView, ByVal WTmpTbl() As Point3D, ByVal Pat As LineCal)
    Public Delegate Sub D_Dg_Cb_Set_Line(ByRef DgView As DataGridView, ByVal WTmpTbl() As Point3D, ByVal Pat As LineCal)
    Public Delegate Function D_Pat_Data_Chk(ByVal OutData As Point3D, ByVal Pat As LineCurveFlag, ByRef Opt As Integer) As Boolean
    Public Delegate Sub Dele_Form_Activate(ByVal sender As Object, ByVal e As EventArgs)
    Friend Delegate Sub Dele_OpenRead_Msg(ByVal Lb_Msg As Label, ByRef Msg As String, ByVal MsgCtl As Integer)
    Friend Delegate Sub Dele_StaEnd_ON_Timer()
    Friend Delegate Sub Dele_Timer_OFF()
    Friend Delegate Sub Dele_Timer_ON()
    Public Delegate Sub Dele_Wrt_Sft_Data()
    Friend Delegate Sub DspMsg(ByVal lb_msg As Label)
    Friend Delegate Sub ExlEvnt(ByVal EvSw As Boolean)
    Friend Delegate Sub ExlNewSheet_Make(ByVal ShtName As String)
    Friend Delegate Sub ExlSheet_Dsp(ByVal Id As Integer, ByVal Sn As String)
    Public Delegate Sub GateString(ByVal LbText As String)
    Public Delegate Function PatJudgeHandler(ByVal OutData As Point3D, ByVal Pat As LineCurveFlag, ByRef Opt As Integer) As Object
    Friend Delegate Sub WriteSftDataTypeHandler()

    Public DeleTimerON As Dele_Timer_ON
    Public DeleTimerOFF As Dele_Timer_OFF
    Public DeleOpenReadMsg As Dele_OpenRead_Msg
    Public DeleWrtSftData As Dele_Wrt_Sft_Data
    Public DeleFormActivate As Dele_Form_Activate
    Public Thread_Dsp_Msg As DspMsg
    Public ExlEvnt_ONF As ExlEvnt
    Public ExlSheetDsp As ExlSheet_Dsp
    Public ExlNewSheetMake As ExlNewSheet_Make
    Public Write_Sft_Data As WriteSftDataTypeHandler
    Public LocalAreaSetFlg As Boolean
    Public PatJudgeWriter As PatJudgeHandler
    Public CEndFlg As Boolean
    Public Dele_Dg_Cb_Set As D_Dg_Cb_Set
    Public Dele_Dg_Cb_Set_Line As D_Dg_Cb_Set_Line
    Public Dele_DG_EmtyLine_Add As D_DG_EmtyLine_Add
    Public Dele_DGView_Clear_one As D_DGView_Clear_one
    Public Dele_Pat_Data_Chk As D_Pat_Data_Chk
    Public AddChrFlg As Boolean
#End Region
    ''' <summary>
    ''' Tmp_Data_xyz starts with a single element, and Wrk_Data_xyz has the fixed 5001-element size
    ''' from 定数.mxdata. XYZ_Zero is cleared in 変数設定.
    ''' </summary>
    Public Tmp_Data_xyz(0) As Point3D
    Public Wrk_Data_xyz(定数.mxdata) As Point3D
    Public XYZ_Zero As Point3D

    Public JDNLineDB As Integer

    Public JmpErrMsg As ErrorMsgCtrl
    Public OperationNumber As Integer
    Public OperationHelpMenu As Integer
    Public FullFLg As 定数

    Public StaEndLabel As Label                 'STAに自動でENDに変わるラベル
    Public StaEndCtrl As Integer
    Public ActFormName As String

    Public TimerFlg As Boolean
    Public MsgTimer As Timers.Timer
    Public StaEndLabel_Hold As Label            'STAに自動でENDに変わるラベル
    Public Public_Timer_Msg As Public_T_Msg
    Public Structure Public_T_Msg
        Public Label As Label                                       '表示ラベル
        Public Msg As String                                        '表示メッセージ
    End Structure
    Public XlsTimer As Timers.Timer
    Public XlsCheckFlag As Boolean

    Public XLSExistFlg As Boolean
#Region "名称定数"
    ''' <summary>
    ''' TMPPName is a Char array made from the string, one Char per character. PName_Make reads it
    ''' by index to pad computer names shorter than PCNameLen.
    ''' </summary>
    Public exeName As String = "Eldatec2.exe"
    Public PrPFile As String = "Eldatec2.txt"
    Public HelpFile As String = "EldatecHelp.chm"
    Public HelpWindowName As String = "EldatecHelp"
    Public HelpOnline As String = "http://help.example/EldatecHelp/top.html"
    Public HelpExe As String = "Winhlp32.exe"
    Public Version As String = "3.08"
    Public KeyName As String = "Eldatec2.Key"
    Public SetVer As String = "08"
    Public PCNameLen As Integer = 5
    Public TMPPName() As Char = "Eldatec2"
#End Region
#Region "Key生成用定数"
    ''' <summary>
    ''' Serial_Get multiplies the month and day by these values when it builds a key, and
    ''' Temp_Day_Chk divides by them. Changing either makes existing keys decode to a different
    ''' start date.
    ''' </summary>
    Public MonthMultiplier As Integer = 7
    Public DayMultiplier As Integer = 3
#End Region
#Region "通常定数"
    Public ActTime As Integer = 400
    Public ActOpeN As Integer = 4
    Public XlsChkTime As Integer = 2000
    Public WaitTime As Integer = 1000
    Public OpeWaitTime As Integer = 500
    ''' <summary>
    ''' PrP_String joins fields with G_SPLTStr and Ver3_Set_ExEProp splits them on SplitChar, so
    ''' both must hold the same character.
    ''' </summary>
    Public SplitChar As Char = "$"
    Public G_SPLTStr As String = "$"
    Public PointSplitChar As Char = "_"
    Public XLSID As Integer = -9
    Public HMenKeta As Integer = 4
#End Region
#Region "Msg背景色テーブル"
    ''' <summary>
    ''' The four entries are "R,G,B" strings filled by 変数設定 and read by index 0 to 3.
    ''' </summary>
    Public MessageColorTable(3) As String
#End Region
    Public XlReadThread As XlRead = XlRead.処理無
    Public CloPric As Double = 0.000001
    Public CloKeta As Double = 10
    Public DivLen As Double = 2
    Public StStenLen As Double = 20
    Public relaSten As Double = 0
    Public SokDivN As Double = 1

    Public AddChr As String = "IP"
    Public IPGetLineShtId As Integer = -9
    Public IPGetSftId As Integer = -9
    ''' <summary>
    ''' Resets the run flags and allocates the arrays that are otherwise Nothing, so it has to run
    ''' before anything touches CadParameters.RGB, CadParameters.TxSize, SftLocal or SftSetLocal. It
    ''' does not touch the persisted settings.
    ''' </summary>
    Public Sub 変数設定()
        runapp.xlapp = -9
        runapp.xldoc = -9
        runapp.xlHld = -9
        runapp.cdapp = -9
        runapp.cddoc = -9
        runapp.csvget = -9
        CadParameters.GPmode = True
        CadParameters.GPDbIdx0 = 0
        CadParameters.GPDbIdx1 = 0
        CadParameters.GPDbIdx2 = 0
        ' ReDim with upper bounds 2 and 3 gives three colour components and four text sizes.
        ReDim CadParameters.RGB(2)
        ReDim CadParameters.TxSize(3)
        OperationNumber = 0
        OperationHelpMenu = 1
        ' Each of the two rows gets upper bound 1, so both jagged arrays are 2 × 2.
        SftLocal = New ControlPoint(1)() {New ControlPoint(1) {}, New ControlPoint(1) {}}
        SftSetLocal = New ControlPoint(1)() {New ControlPoint(1) {}, New ControlPoint(1) {}}
        SftLocal(0)(0).sten = ""
        SftLocal(1)(0).sten = ""
        CAD_Para.文字0 = 0
        CAD_Para.文字1 = 1
        ' These two values are not persisted, so this is the only place they get set.
        XlsSettings.Pitch = 0.72
        XlsSettings.Inch = 254
        XYZ_Zero.sten = ""
        XYZ_Zero.x = 0
        XYZ_Zero.y = 0
        XYZ_Zero.z = 0
        TimerFlg = True
        ' MsgColor.通常 is 1, which selects the second entry here.
        MessageColorTable(0) = "200,200,250"
        MessageColorTable(1) = "250,120,200"
        MessageColorTable(2) = "255,170,160"
        MessageColorTable(3) = "250,165,240"
    End Sub
    ''' <summary>
    ''' Sets the default settings. ExeFlg receives a checksum of the computer name, and EldatecKey is
    ''' generated anew from the current date and time, so each call yields a different key.
    ''' </summary>
    Public Sub PrPSet()
        ' On any failure the message is shown, and the fields assigned before the error keep their
        ' new values.
        On Error GoTo ErrStep
        CadParameters.線描画 = 10
        CadParameters.測点描画 = -15
        CadParameters.X倍率 = 1
        CadParameters.Y倍率 = 1
        CadParameters.単位 = 1000
        CadParameters.文字角 = 0
        CadParameters.ﾏｰｸ = 8
        CadParameters.座標系 = 2
        CadParameters.精度 = 0.000001
        CadParameters.桁数 = 4
        CadParameters.矢印 = 4
        CadParameters.CADName = ""
        CadParameters.PtSetStd = 0
        CadParameters.TxGetOutDir = 0
        CadParameters.TxGetOutTI = 1
        CadParameters.TxGetSpltChar = "_"
        CadParameters.TxOutReadDir = 0
        CadParameters.TxOutTexAng = 0
        CadParameters.TxOutTexPos = 0
        CadParameters.cadpRv0 = 0
        CadParameters.he_Z = 1

        XlsSettings.桁数 = 4
        XlsSettings.DBName = "Excel 8.0"
        XlsSettings.ClsName = "XLMAIN"
        XlsSettings.AppName = "Excel.Application"
        XlsSettings.PrsName = "EXCEL"

        SerialPortSettings.Port = 1
        SerialPortSettings.Speed = 9600
        SerialPortSettings.ComNo = 0
        SerialPortSettings.DtLen = 8
        SerialPortSettings.Parity = 0
        SerialPortSettings.StBits = 1
        Dim CHK_SM As Integer
        ' ExeFlg holds the Set_CHK_SM checksum of the full computer name with 33 as the first
        ' argument, while PName_Make derives its own shorter code from the same name.
        Dim ComputerName As String = System.Windows.Forms.SystemInformation.ComputerName
        CHK_SM = 通信部品.Set_CHK_SM(33, ComputerName)
        Dim PName As String = PName_Make()
        ExeSettings.FSFlg = 0
        ExeSettings.ExeFlg = CHK_SM
        ' NewFlg 10 makes Serial_Get build a fresh 14-character serial instead of returning the
        ' empty KData.
        ExeSettings.EldatecKey = Serial_Get(PName, 10, "")
        ExeSettings.Resv0 = 9
        ExeSettings.Resv1 = 1
        ExeSettings.UserID = "101"
        Exit Sub
ErrStep:
        MsgBox("Error PrPSet(初期設定)")

    End Sub
    ''' <summary>
    ''' Applies settings already split into lines and fields. Any failure, such as a missing field
    ''' or text that does not convert to a number, resets everything through PrPSet and sets FullFLg
    ''' to Free. PrPSet also creates a fresh EldatecKey.
    ''' </summary>
    Public Sub PSet_File(ByVal PData()() As String)
        On Error GoTo ErrStep
        ' Row 0 is read by fixed position 0 to 20, in the same order PrP_String writes it.
        ' Positions 2 and 3 are skipped because the two scale factors are always forced to 1.
        CadParameters.線描画 = CInt(PData(0)(0))
        CadParameters.測点描画 = CInt(PData(0)(1))
        CadParameters.X倍率 = 1
        CadParameters.Y倍率 = 1
        CadParameters.単位 = CInt(PData(0)(4))
        CadParameters.文字角 = CInt(PData(0)(5))
        CadParameters.ﾏｰｸ = CInt(PData(0)(6))
        CadParameters.座標系 = CInt(PData(0)(7))
        CadParameters.精度 = CDbl(PData(0)(8))
        CadParameters.桁数 = CInt(PData(0)(9))
        CadParameters.矢印 = CInt(PData(0)(10))
        ' PrP_String writes "-" for an empty CAD name, so "-" is turned back into an empty string
        ' here.
        If PData(0)(11) = "-" Then
            CadParameters.CADName = ""
        Else
            CadParameters.CADName = PData(0)(11)
        End If
        CadParameters.PtSetStd = CInt(PData(0)(12))
        CadParameters.TxGetOutDir = CInt(PData(0)(13))
        CadParameters.TxGetOutTI = CInt(PData(0)(14))
        CadParameters.TxGetSpltChar = PData(0)(15)
        CadParameters.TxOutReadDir = CInt(PData(0)(16))
        CadParameters.TxOutTexAng = CInt(PData(0)(17))
        CadParameters.TxOutTexPos = CInt(PData(0)(18))
        CadParameters.cadpRv0 = CInt(PData(0)(19))
        CadParameters.he_Z = CInt(PData(0)(20))

        XlsSettings.桁数 = CInt(PData(1)(0))
        XlsSettings.DBName = PData(1)(1)
        XlsSettings.ClsName = PData(1)(2)
        XlsSettings.AppName = PData(1)(3)
        XlsSettings.PrsName = PData(1)(4)

        SerialPortSettings.Port = CInt(PData(2)(0))
        SerialPortSettings.Speed = CInt(PData(2)(1))
        SerialPortSettings.ParaStr = PData(2)(2)
        Dim PStr As String = SerialPortSettings.ParaStr
        ' Any count other than four comma parts falls back to 0, 8, 0, 1. A non-numeric part makes
        ' Integer.Parse throw, which jumps to ErrStep and resets every setting.
        Dim tmpStr() As String = PStr.Split(",")
        If tmpStr.Length <> 4 Then
            SerialPortSettings.ComNo = 0
            SerialPortSettings.DtLen = 8
            SerialPortSettings.Parity = 0
            SerialPortSettings.StBits = 1
        Else
            SerialPortSettings.ComNo = Integer.Parse(tmpStr(0))
            SerialPortSettings.DtLen = Integer.Parse(tmpStr(1))
            SerialPortSettings.Parity = Integer.Parse(tmpStr(2))
            SerialPortSettings.StBits = Integer.Parse(tmpStr(3))
        End If
        Dim Lkey As Integer = PData(3)(2).Length
        ExeSettings.FSFlg = CInt(PData(3)(0))
        ExeSettings.ExeFlg = CInt(PData(3)(1))
        ' NewFlg -10 makes Serial_Get return the stored serial PData(3)(2) unchanged.
        ExeSettings.EldatecKey = Serial_Get(PName_Make(), -10, PData(3)(2))
        ExeSettings.Resv0 = CInt(PData(3)(3))
        ExeSettings.Resv1 = CInt(PData(3)(4))
        ExeSettings.UserID = PData(3)(5)
        ' The licence level is recomputed from the loaded serial and the KeyNo stored in
        ' My.Settings.
        FullFLg = EldatecKey_Chk(ExeSettings.EldatecKey)
        Exit Sub
ErrStep:
        ' PrPSet overwrites every persisted field except SerialPortSettings.ParaStr, which keeps
        ' whatever was read before the failure.
        PrPSet()
        FullFLg = 定数.Free
    End Sub

    ''' <summary>
    ''' Builds four lines in the order PSet_File reads them: CAD, Excel, serial port, execution
    ''' settings.
    ''' </summary>
    Public Function PrP_String() As String
        On Error GoTo ErrStep
        Dim tmpStr(3) As String
        ' CADName is changed in place to "-", so after this call the shared field holds "-" rather
        ' than an empty string.
        If CadParameters.CADName = "" Then
            CadParameters.CADName = "-"
        End If
        ' Positions 2 and 3 are written as the literal "1", which matches PSet_File ignoring them.
        tmpStr(0) = Format$(CadParameters.線描画) _
                        & G_SPLTStr & Format$(CadParameters.測点描画) _
                        & G_SPLTStr & "1" _
                        & G_SPLTStr & "1" _
                        & G_SPLTStr & Format$(CadParameters.単位) _
                        & G_SPLTStr & Format$(CadParameters.文字角) _
                        & G_SPLTStr & Format$(CadParameters.ﾏｰｸ) _
                        & G_SPLTStr & Format$(CadParameters.座標系) _
                        & G_SPLTStr & Format$(CadParameters.精度) _
                        & G_SPLTStr & Format$(CadParameters.桁数) _
                        & G_SPLTStr & Format$(CadParameters.矢印) _
                        & G_SPLTStr & Format$(CadParameters.CADName) _
                        & G_SPLTStr & Format$(CadParameters.PtSetStd) _
                        & G_SPLTStr & Format$(CadParameters.TxGetOutDir) _
                        & G_SPLTStr & Format$(CadParameters.TxGetOutTI) _
                        & G_SPLTStr & Format$(CadParameters.TxGetSpltChar) _
                        & G_SPLTStr & Format$(CadParameters.TxOutReadDir) _
                        & G_SPLTStr & Format$(CadParameters.TxOutTexAng) _
                        & G_SPLTStr & Format$(CadParameters.TxOutTexPos) _
                        & G_SPLTStr & Format$(CadParameters.cadpRv0) _
                        & G_SPLTStr & Format$(CadParameters.he_Z)

        tmpStr(1) = Format$(XlsSettings.桁数) _
                        & G_SPLTStr & Format$(XlsSettings.DBName) _
                        & G_SPLTStr & Format$(XlsSettings.ClsName) _
                        & G_SPLTStr & Format$(XlsSettings.AppName) _
                        & G_SPLTStr & Format$(XlsSettings.PrsName)

        Dim tmpCon As String
        ' These four values make up the comma list that PSet_File later splits from ParaStr.
        tmpCon = SerialPortSettings.ComNo.ToString & "," & SerialPortSettings.DtLen & "," _
                & SerialPortSettings.Parity & "," & SerialPortSettings.StBits
        tmpStr(2) = Format$(SerialPortSettings.Port) _
                        & G_SPLTStr & Format$(SerialPortSettings.Speed) _
                        & G_SPLTStr & tmpCon

        tmpStr(3) = Format(ExeSettings.FSFlg) _
                        & G_SPLTStr & Format(ExeSettings.ExeFlg) _
                        & G_SPLTStr & Format(ExeSettings.EldatecKey) _
                        & G_SPLTStr & Format(ExeSettings.Resv0) _
                        & G_SPLTStr & Format(ExeSettings.Resv1) _
                        & G_SPLTStr & Format(ExeSettings.UserID)

        ' Lines are joined with CRLF, and Ver3_Set_ExEProp splits on that when loading.
        Return tmpStr(0) & vbCrLf & tmpStr(1) _
                    & vbCrLf & tmpStr(2) & vbCrLf & tmpStr(3)
' Execution reaches here only on an error; the function then ends without a Return, so the caller
' gets Nothing.
ErrStep:
        MsgBox("Error PrP_String(初期設定)")
    End Function
    Public Sub Ver3_Set_ExEProp()
        Try
            Dim ExEProp As String
            ExEProp = My.Settings.ExEProp
            Dim KeyNo As String
            KeyNo = My.Settings.KeyNo
            ' An empty stored string is treated as the first run: defaults are written, saved at
            ' once, and used for the level.
            If ExEProp = "" Then
                PrPSet()
                My.Settings.ExEProp = PrP_String()
                My.Settings.Save()
                FullFLg = EldatecKey_Chk(ExeSettings.EldatecKey)
            Else
                Dim tmpLine() As String
                ' Fewer than four lines makes tmpLine(LsL) throw, which the Catch below turns into
                ' a reset to defaults.
                tmpLine = ExEProp.Split(vbCrLf)
                Dim RetData(3)() As String
                Dim LsL As Integer
                For LsL = 0 To 3
                    RetData(LsL) = tmpLine(LsL).Split(SplitChar)
                Next
                ' PSet_File catches its own conversion errors and sets FullFLg, so this branch
                ' does not set FullFLg itself.
                PSet_File(RetData)
            End If
        Catch ex As Exception
            ' Defaults are rebuilt and stored in My.Settings. Unlike the first-run branch, this
            ' path does not call Save or recompute FullFLg.
            PrPSet()
            My.Settings.ExEProp = PrP_String()
            MsgBox("設定にｴﾗｰが見つかりました。" & vbCrLf _
                    & "設定を初期状態に戻します。")
        End Try
    End Sub

    ''' <summary>
    ''' Makes a 6-character numeric code from the computer name; Serial_Get places it between the
    ''' day and month digits of a new serial.
    ''' </summary>
    Public Function PName_Make() As String
        On Error GoTo ErrStep
        Dim ComputerName As String
        Dim CHK_SM As Integer
        Dim tmpName As String
        Dim SetName As String
        Dim RetName As String
        ComputerName = System.Windows.Forms.SystemInformation.ComputerName
        Dim lp_i As Integer
        ' PCNameLen / 2 is 2.5, and conversion to Integer rounds half to even, so Left is 2. A
        ' long name keeps 2 leading and 3 trailing characters, so "ABCDEFGH" becomes "ABFGH".
        Dim Left As Integer = PCNameLen / 2
        If ComputerName.Length = PCNameLen Then
            SetName = ComputerName
        ElseIf ComputerName.Length > PCNameLen Then
            SetName = ComputerName.Substring(0, Left) & ComputerName.Substring(ComputerName.Length - (PCNameLen - Left), PCNameLen - Left)
        Else
            ' A short name is filled from TMPPName at the same positions. A 3-character name gains
            ' TMPPName(3) and TMPPName(4).
            For lp_i = ComputerName.Length To PCNameLen - 1
                ComputerName += TMPPName(lp_i)
            Next
            SetName = ComputerName
        End If
        Dim lpi As Integer
        RetName = ""
        tmpName = ""
        ' Characters 2 to 4 are added one at a time, and the checksum of each growing prefix (1,
        ' 2, then 3 characters) is appended as decimal text.
        For lpi = 2 To PCNameLen - 1
            tmpName &= SetName.Chars(lpi)
            CHK_SM = 通信部品.Set_CHK_SM(33, tmpName)
            RetName = RetName & Format$(CHK_SM)
        Next
        ' The joined checksums vary in length, so they are cut to 6 or padded with "1" to keep the
        ' serial layout fixed.
        If RetName.Length <> 6 Then
            If RetName.Length > 6 Then
                RetName = RetName.Substring(0, 6)
            Else
                RetName = RetName.PadRight(6, "1")
            End If
        End If
        Return RetName
ErrStep:
        MsgBox("Error PName_Make(初期設定)")
    End Function
    Public Function Serial_Get(ByVal Pname As String, ByVal NewFlg As Integer, ByVal KData As String) As String
        On Error GoTo ErrStep
        ' The serial is day×3 (2 digits), the 6-character name code, month×7 (2 digits), the
        ' current seconds and SetVer, which makes 14 characters. Both codes stay within two digits
        ' because 31×3 = 93 and 12×7 = 84. Temp_Day_Chk reads the month code at offset 8 and the
        ' day code at offset 0.
        If NewFlg = 10 Then
            Dim tmpDay, MMX, ddX As String
            Dim tmpMSec As Date
            tmpMSec = Now()
            MMX = Format$(DateAndTime.Month(Today) * MonthMultiplier)
            MMX = MMX.PadLeft(2, "0")
            ddX = Format$(DateAndTime.Day(Today) * DayMultiplier)
            ddX = ddX.PadLeft(2, "0")
            tmpDay = ddX & Pname & MMX _
                    & Format$(tmpMSec, "ss") & SetVer
            Serial_Get = tmpDay
        Else
            ' Any other NewFlg returns KData as given; PSet_File uses -10 to keep a stored serial.
            Serial_Get = KData
        End If
        Exit Function
ErrStep:
        MsgBox("Error Serial_Get(初期設定)")
    End Function

    ''' <summary>
    ''' A UID of exactly 14 characters is returned as the derived key. Otherwise the key is built
    ''' from checksums over parts of Serial plus its last two characters, then forced to 14
    ''' characters by cutting or padding with "5". A Serial that is not 14 characters long is
    ''' replaced by a new one, which is used from then on.
    ''' </summary>
    Public Function Dsp_Serial_Get(ByVal Serial As String, ByVal UID As String) As String
        On Error GoTo ErrStep
        ' This replaces the stored ExeSettings.EldatecKey, and the rest of this call uses the new
        ' serial.
        If Serial.Length <> 14 Then
            ExeSettings.EldatecKey = Serial_Get(PName_Make(), 10, "")
            Serial = ExeSettings.EldatecKey
        End If
        Dim tmpKey As String
        ' ExeSettings.UserID defaults to "101", which is 3 characters, so by default the key is
        ' derived from Serial.
        If UID.Length = 14 Then
            tmpKey = UID
        Else
            ' With a 14-character Serial every Substring window stays in range, since the last one
            ' ends at offset 12 + 2 = 14.
            tmpKey = String.Format(通信部品.Set_CHK_SM(33, Serial.Substring(0, 8))) _
                    & String.Format(通信部品.Set_CHK_SM(33, Serial.Substring(4, 8)))
            tmpKey &= String.Format(通信部品.Set_CHK_SM(33, Serial.Substring(8, 4) _
                                                      & Serial.Substring(0, 4)))
            tmpKey &= String.Format(通信部品.Set_CHK_SM(33, Serial.Substring(0, 6)))
            tmpKey &= String.Format(通信部品.Set_CHK_SM(33, Serial.Substring(6, 6)))
            tmpKey &= String.Format(通信部品.Set_CHK_SM(33, Serial.Substring(0, 12))) _
                    & String.Format(Serial.Substring(12, 2))
            If tmpKey.Length <> 14 Then
                If tmpKey.Length > 14 Then
                    tmpKey = tmpKey.Substring(0, 14)
                Else
                    tmpKey = tmpKey.PadRight(14, "5")
                End If
            End If
        End If
        Return tmpKey
ErrStep:
        ' A Nothing result makes EldatecKey_Make fail in its first Substring, so EldatecKey_Chk
        ' then finds no match and returns -9.
        Dsp_Serial_Get = Nothing
        MsgBox("Error Dsp_Serial_Get(初期設定)")
    End Function
    ''' <summary>
    ''' Derives trial, small and full keys of exactly 6, 8 and 10 characters from a key of at least
    ''' 12 characters. Each result is cut or padded with "9", "7" or "5" to its fixed length so
    ''' EldatecKey_Chk can tell the kinds apart. Shorter input fails in Substring, shows a message and
    ''' returns False, leaving the ByRef outputs unchanged.
    ''' </summary>
    Public Function EldatecKey_Make(ByVal EldatecKey As String, ByRef GetTempKey As String, ByRef GetSmallKey As String, ByRef GetFullKey As String) As Boolean
        On Error GoTo ErrStep
        Dim tmpTmp As String
        ' The input here comes from Dsp_Serial_Get, which returns 14 characters when it succeeds,
        ' so the 12-character windows always fit.
        tmpTmp = String.Format(通信部品.Set_CHK_SM(33, EldatecKey.Substring(0, 6))) _
                & String.Format(通信部品.Set_CHK_SM(33, EldatecKey.Substring(6, 6))) _
                & String.Format(通信部品.Set_CHK_SM(33, EldatecKey.Substring(0, 12)))
        If tmpTmp.Length <> 6 Then
            If tmpTmp.Length > 6 Then
                tmpTmp = tmpTmp.Substring(0, 6)
            Else
                tmpTmp = tmpTmp.PadRight(6, "9")
            End If
        End If

        Dim tmpSmall As String
        tmpSmall = String.Format(通信部品.Set_CHK_SM(33, EldatecKey.Substring(0, 12))) _
                & String.Format(通信部品.Set_CHK_SM(33, EldatecKey.Substring(8, 4))) _
                & String.Format(通信部品.Set_CHK_SM(33, EldatecKey.Substring(0, 4) _
                & EldatecKey.Substring(8, 4))) _
                & String.Format(通信部品.Set_CHK_SM(33, EldatecKey.Substring(0, 4)))
        If tmpSmall.Length <> 8 Then
            If tmpSmall.Length > 8 Then
                tmpSmall = tmpSmall.Substring(0, 8)
            Else
                tmpSmall = tmpSmall.PadRight(8, "7")
            End If
        End If

        Dim tmpFull As String
        tmpFull = String.Format(通信部品.Set_CHK_SM(33, EldatecKey.Substring(0, 8))) _
                & String.Format(通信部品.Set_CHK_SM(33, EldatecKey.Substring(4, 8))) _
                & String.Format(通信部品.Set_CHK_SM(33, EldatecKey.Substring(8, 4) _
                & EldatecKey.Substring(0, 4))) _
                & String.Format(通信部品.Set_CHK_SM(33, EldatecKey.Substring(0, 6))) _
                & String.Format(通信部品.Set_CHK_SM(33, EldatecKey.Substring(0, 12)))
        If tmpFull.Length <> 10 Then
            If tmpFull.Length > 10 Then
                tmpFull = tmpFull.Substring(0, 10)
            Else
                tmpFull = tmpFull.PadRight(10, "5")
            End If
        End If

        ' All three outputs are assigned only after every checksum has been built, so an exception
        ' part-way leaves the caller's values untouched.
        GetTempKey = tmpTmp
        GetSmallKey = tmpSmall
        GetFullKey = tmpFull

        Return True
ErrStep:
        MsgBox("Error EldatecKey_Make(初期設定)")
        Return False
    End Function

    ''' <summary>
    ''' Returns 100, 50, 25 or -9, the values of 定数.Full, Small, Temp and Free, and the caller
    ''' stores the result in FullFLg. The stored KeyNo is compared with keys derived from EldatecKey
    ''' and ExeSettings.UserID.
    ''' </summary>
    Public Function EldatecKey_Chk(ByVal EldatecKey As String) As Integer
        On Error GoTo ErrStep
        Dim ChkDKey As String
        Dim TmpKey As String
        TmpKey = ""

        Dim SmallKey As String
        SmallKey = ""
        Dim FullKey As String
        FullKey = ""
        Dim KeyNo As String
        KeyNo = ""
        ' KeyNo is the key entered by the user and saved through Key_Set, or the value written
        ' back by this function.
        KeyNo = My.Settings.KeyNo
        ' Only lengths 6, 8 and 10 can match the trial, small and full keys that EldatecKey_Make
        ' produces, so any other length is rejected before deriving anything. FSFlg values 25 and
        ' 75 are kept; any other value becomes -9.
        If (KeyNo.Length <> 6) And (KeyNo.Length <> 8) And (KeyNo.Length <> 10) Then
            If (ExeSettings.FSFlg = 25) Or (ExeSettings.FSFlg = 75) Then
            Else
                ExeSettings.FSFlg = -9
            End If
            Return -9
        End If
        ' If the stored serial is not 14 characters, Dsp_Serial_Get replaces
        ' ExeSettings.EldatecKey as a side effect before deriving.
        ChkDKey = Dsp_Serial_Get(EldatecKey, ExeSettings.UserID)
        ' If this fails, the three keys stay empty; KeyNo is 6, 8 or 10 characters at this point,
        ' so it matches none of them and the Select returns -9.
        EldatecKey_Make(ChkDKey, TmpKey, SmallKey, FullKey)

        ' The three keys are 10, 8 and 6 characters long, so at most one Case can match a given
        ' KeyNo, and the order of the Cases does not matter.
        Select Case KeyNo
            Case FullKey
                Return 100
            Case SmallKey
                Return 50
            Case TmpKey
                ' Temp_Day_Chk gives -9 only when the trial is over or the serial cannot be read;
                ' a result of 0 days left still returns 25.
                If Temp_Day_Chk() = -9 Then
                    If (ExeSettings.FSFlg = 50) Or (ExeSettings.FSFlg = 75) Then
                        Dim NewTmpKey As String
                        NewTmpKey = ""
                        Dim NewSmallKey As String
                        NewSmallKey = ""
                        Dim NewFullKey As String
                        NewFullKey = ""
                        ' The same ChkDKey goes in again, so NewSmallKey equals SmallKey. Storing
                        ' it means the next call matches the small key directly.
                        EldatecKey_Make(ChkDKey, NewTmpKey, NewSmallKey, NewFullKey)
                        EldatecKey_Chk = 50
                        My.Settings.KeyNo = NewSmallKey
                        My.Settings.Save()
                        Exit Function
                    End If
                    EldatecKey_Chk = -9
                    ' A 4-character KeyNo fails the length test at the top, so every later call
                    ' returns -9 straight away without deriving keys.
                    My.Settings.KeyNo = EldatecKey.Substring(0, 4)
                    My.Settings.Save()
                    Exit Function
                Else
                    Return 25
                End If
            Case Else
                Return -9
        End Select
' After the message the function ends without a Return, so it yields 0, which matches none of the
' 25/50/100 levels.
ErrStep:
        MsgBox("Error EldatecKey_Chk(初期設定)")
    End Function
    ''' <summary>
    ''' Only saves the key; FullFLg changes only when EldatecKey_Chk runs again and its result is
    ''' stored.
    ''' </summary>
    Public Sub Key_Set(ByVal Key As String)
        Try
            My.Settings.KeyNo = Key
            My.Settings.Save()
        Catch ex As Exception
            MsgBox(ex.Message & " Key_Set")
        End Try
    End Sub
    ''' <summary>
    ''' Always returns "Mini Version " followed by Version, whatever FT_Flg holds.
    ''' </summary>
    Public Function SetVerTex(ByVal FT_Flg As Integer) As String
        Dim tmpVersion As String
        tmpVersion = "Mini" & " Version " & Version
        SetVerTex = tmpVersion
    End Function
    ''' <summary>
    ''' Returns the days left of a 90-day trial counted from the date coded in ExeSettings.EldatecKey.
    ''' It returns -9 when the trial is used up or the key cannot be read. Example: a key made 10
    ''' Jan, checked 5 Mar, gives 31+28 = 59 and 59 − 10 + 5 = 54 days used, so 36 are left.
    ''' </summary>
    Public Function Temp_Day_Chk() As Integer
        Dim SetKey As String
        Dim resultDay As Integer
        Dim DayTable() As Integer = {31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
        Dim loop_i As Integer
        Dim tmp_loop_i As Integer
        Dim SetMM As Integer        '再計算　月
        Dim SetDD As Integer        '再計算　日
        Dim tmpNow As Date          '再計算　現在時刻
        Dim NowMM As Integer        '再計算　現在月
        Dim NowDD As Integer        '再計算　現在日
        Dim tmpDay As Integer       '再計算　日加算
        Try
            SetKey = ExeSettings.EldatecKey
            ' The month code at offset 8 and the day code at offset 0 are divided by the
            ' multipliers used in Serial_Get, and CInt rounds the quotient to the nearest whole
            ' number.
            SetMM = CInt(Integer.Parse(SetKey.Substring(8, 2)) / MonthMultiplier)
            SetDD = CInt(Integer.Parse(SetKey.Substring(0, 2)) / DayMultiplier)
            tmpNow = Now()
            NowMM = DateAndTime.Month(tmpNow)
            NowDD = DateAndTime.Day(tmpNow)
            tmpDay = 0
            ' A current month earlier than the key month means the year has wrapped, so 12 is
            ' added and the loop below can run past December.
            If NowMM < SetMM Then
                NowMM += 12
            End If
            ' Adds the full lengths of every month from the key month up to the month before now,
            ' mapping 13 to 24 back to 1 to 12. Example: key month 11, current month 2 (becomes
            ' 14) adds 30 + 31 + 31 = 92.
            For loop_i = SetMM To NowMM - 1
                If loop_i > 12 Then
                    tmp_loop_i = loop_i - 12
                Else
                    tmp_loop_i = loop_i
                End If
                ' DayTable always gives February 28 days, so this count does not change in leap
                ' years.
                tmpDay += DayTable(tmp_loop_i - 1)
            Next
            ' Days used are the summed months minus the start day plus today. With 92, start day
            ' 20 and today 1, that is 73 days used and 17 left.
            resultDay = (90 - (tmpDay - SetDD + NowDD))
            ' Only a negative result is reported as -9; exactly 0 days left is returned as 0.
            If resultDay < 0 Then
                Return -9
            Else
                Return resultDay
            End If
        Catch ex As Exception
            MsgBox("Error Temp_Day_Chk(初期設定)")
            Return -9
        End Try
    End Function
End Module
