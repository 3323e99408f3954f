' Declares the main form as a partial class of CommonForm. The designer region builds the form
' through InitializeComponent, frees designer-owned components on disposal, and declares the
' WithEvents menu items, buttons and labels that Handles clauses can bind to. Below that region,
' fields keep the live Excel and zwDrawCAD automation objects and the current CAD tool and menu
' state. Further fields hold references to secondary calculation, drawing and parts forms, help
' and other Process handles, and private flags shared by the form's methods. Every field is
' per-instance, so a second fm_main would hold its own Excel, CAD and child-form references.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports zwDrawCAD
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms
Partial Public Class fm_main
    Inherits CommonForm
#Region " Windows フォーム デザイナで生成されたコード "

    ''' <summary>
    ''' MyBase.New must come first. Field initializers such as EndFlg = -9 run right after it,
    ''' before the body continues, so those values are already set when InitializeComponent creates
    ''' the controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only for an explicit Dispose call; on the finalizer path it is False,
        ' and managed objects such as components must be left alone.
        If disposing Then
            ' components stays Nothing when the designer added no container-owned components, so
            ' the check prevents a NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs whatever the value of disposing, so CommonForm and the underlying Form always
        ' release their own resources.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' With WithEvents, assigning a new object to one of these fields moves its Handles-bound
    ''' handlers to that object. Setting a field to Nothing detaches them.
    ''' </summary>
    Friend WithEvents ﾌｧｲﾙ As System.Windows.Forms.MenuItem
    Friend WithEvents cadpropa As System.Windows.Forms.MenuItem
    Friend WithEvents cad_p_lin As System.Windows.Forms.MenuItem
    Friend WithEvents cad_p_lin_ON As System.Windows.Forms.MenuItem
    Friend WithEvents cad_p_lin_OFF As System.Windows.Forms.MenuItem
    Friend WithEvents cad_p_sk As System.Windows.Forms.MenuItem
    Friend WithEvents cad_p_sk_ON As System.Windows.Forms.MenuItem
    Friend WithEvents cad_p_sk_OFF As System.Windows.Forms.MenuItem
    Friend WithEvents paku_spa As System.Windows.Forms.MenuItem
    Friend WithEvents cad_draw As System.Windows.Forms.MenuItem
    Friend WithEvents cad_dra_new As System.Windows.Forms.MenuItem
    Friend WithEvents cad_dra_old As System.Windows.Forms.MenuItem
    Friend WithEvents xl_get_old As System.Windows.Forms.MenuItem
    Friend WithEvents xl_get_new As System.Windows.Forms.MenuItem
    Friend WithEvents CAD_sz_get As System.Windows.Forms.MenuItem
    Friend WithEvents menu_csv_in As System.Windows.Forms.MenuItem
    Friend WithEvents CAD_opn As System.Windows.Forms.MenuItem
    Friend WithEvents CAD_opn_new As System.Windows.Forms.MenuItem
    Friend WithEvents CAD_opn_old As System.Windows.Forms.MenuItem
    Friend WithEvents cad_p_sk_ZOF As System.Windows.Forms.MenuItem
    Friend WithEvents cad_p_sk_ZON As System.Windows.Forms.MenuItem
    Friend WithEvents M_Calc As System.Windows.Forms.MenuItem
    Friend WithEvents M_Calc_He As System.Windows.Forms.MenuItem
    Friend WithEvents M_Calc_1標高 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Calc_2標高 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Calc_3標高 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Calc_1座標 As System.Windows.Forms.MenuItem
    Friend WithEvents CAD_JD_Out As System.Windows.Forms.MenuItem
    Friend WithEvents CAD_DM_Out As System.Windows.Forms.MenuItem
    Friend WithEvents DspAngle0Item As System.Windows.Forms.MenuItem
    Friend WithEvents DspAngle45Item As System.Windows.Forms.MenuItem
    Friend WithEvents DspAngle90Item As System.Windows.Forms.MenuItem
    Friend WithEvents ComData As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The MenuItem fields above become visible only after they are placed in this MainMenu's item
    ''' tree.
    ''' </summary>
    Friend WithEvents GMainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents M_Calc_D座標 As System.Windows.Forms.MenuItem
    Friend WithEvents HelpMenuButton As System.Windows.Forms.Button
    Friend WithEvents M_Calc_新点 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Help As System.Windows.Forms.MenuItem
    Friend WithEvents CadDrawMarkItem As System.Windows.Forms.MenuItem
    Friend WithEvents Lb_Timer As System.Windows.Forms.Label
    Friend WithEvents M_Calc_He_New As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_F0 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_C0 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_C1 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_C2 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_K0 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_K1 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_K2 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_K3 As System.Windows.Forms.MenuItem
    Friend WithEvents CAD_Slen_Draw As System.Windows.Forms.MenuItem
    Friend WithEvents CadPointDspDegItem As System.Windows.Forms.MenuItem
    Friend WithEvents Help_目次 As System.Windows.Forms.MenuItem
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label
    Friend WithEvents M_End As System.Windows.Forms.MenuItem
    Friend WithEvents CAD_LC_Draw As System.Windows.Forms.MenuItem
    Friend WithEvents M_Calc_3Ver As System.Windows.Forms.MenuItem
    Friend WithEvents Parts As System.Windows.Forms.MenuItem
    Friend WithEvents Parts_配置 As System.Windows.Forms.MenuItem
    Friend WithEvents Parts_削除 As System.Windows.Forms.MenuItem
    Friend WithEvents PartsShowSheetItem As System.Windows.Forms.MenuItem
    Friend WithEvents Parts_拾い込み As System.Windows.Forms.MenuItem
    Friend WithEvents Parts_部品作表 As System.Windows.Forms.MenuItem
    Friend WithEvents CadPointSearchItem As System.Windows.Forms.MenuItem
    Friend WithEvents CadPointCalcItem As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_B0 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_B1 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_B2 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_CS0 As System.Windows.Forms.MenuItem
    Friend WithEvents xl_make_sheet As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_H0 As System.Windows.Forms.MenuItem
    Friend WithEvents Help_Opn_Key As System.Windows.Forms.MenuItem
    Friend WithEvents M_Calc_He_NewC As System.Windows.Forms.MenuItem
    Friend WithEvents PartsValueCountItem As System.Windows.Forms.MenuItem
    Friend WithEvents xl_Ctrl_sheet As System.Windows.Forms.MenuItem
    Friend WithEvents Parts_TextGet As System.Windows.Forms.MenuItem
    Friend WithEvents xl_add_k_Hlon As System.Windows.Forms.MenuItem
    Friend WithEvents xl_add_k_Co As System.Windows.Forms.MenuItem
    Friend WithEvents xl_add_k_Ho As System.Windows.Forms.MenuItem
    Friend WithEvents xl_add_k_Block As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_FF1 As System.Windows.Forms.MenuItem
    Friend WithEvents xl_add_kansu As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_B4 As System.Windows.Forms.MenuItem
    Friend WithEvents Parts_TextOut As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_B3 As System.Windows.Forms.MenuItem
    Friend WithEvents MI_ZSet As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_C3 As System.Windows.Forms.MenuItem
    Friend WithEvents M_Line_C4 As System.Windows.Forms.MenuItem
    Friend WithEvents xl_Stn_Search As System.Windows.Forms.MenuItem
#End Region

    ''' <summary>
    ''' Has no initializer, so it reads 0 until some method assigns it.
    ''' </summary>
    Friend OperationNo As Integer

    ''' <summary>
    ''' Because Option Strict is Off, members of these COM objects can be late-bound. WithEvents
    ''' lets the form handle Excel and CAD application or document events, and assigning a different
    ''' document to cadDoc re-targets those handlers.
    ''' </summary>
    Friend WithEvents xlapp As Excel.Application
    Friend WithEvents cadapp As zwDrawCAD.Application
    Friend WithEvents cadDoc As zwDrawCAD.Document
    ''' <summary>
    ''' Unlike cadapp and cadDoc, cadTool is not declared WithEvents, so Handles clauses cannot
    ''' subscribe to its events.
    ''' </summary>
    Friend cadTool As zwDrawCAD.Tool
    ''' <summary>
    ''' toolstate and menustate start as Nothing, not an empty string, so a comparison such as = ""
    ''' treats both as equal under VB string rules but a .Length call would fail.
    ''' </summary>
    Friend toolstate As String
    Friend menustate As String
    Friend IntStep As Integer

    ''' <summary>
    ''' All child-form references start as Nothing. A method that shows one must create it first, or
    ''' reuse it only after checking that it exists and has not been disposed.
    ''' </summary>
    Friend CsvForm As spa_csv

    Friend cad_clip As 座標取得
    Friend SLenDra As 斜距離作図
    Friend LCDraw As 連続線
    Friend Jyu_Out As 縦断出力
    Friend DM_Out As 断面出力
    Friend HeronNewPointForm As HeronNewPointForm
    Friend HNewCcalc As HeronNewPointForm2
    Friend HeronForm As HeronForm
    Friend Z1calc As OnePointCoordinateForm
    Friend Z2calc As TwoPointCoordinateForm
    Friend Z3calc As ThreePointCoordinateForm
    Friend Z3calcVer As LongitudinalRelaxationForm
    Friend OnePointDirectionForm As SinglePointDirectionForm
    Friend CrossSectionCalcForm As 断面から座標計算
    Friend SndGet As 通信
    Friend ZConv As 座標変換
    Friend SheetManagerForm As SheetManager
    Friend StnSearch As 測点検索
    Friend WorkPlaneForm As 作業平面設定
    Friend KnownPointForm As 既知点から新点
    Friend RouteCalc As 路線計算
    Friend PartsSt As 部品配置
    Friend PartsDl As 部品削除
    Friend PartsGt As 部品拾い
    Friend NoAdd As NumberCountForm
    Friend TextGt As TextPickupForm
    Friend TextOt As TextOutputForm
    Friend PartsTMk As 部品作表
    Friend OpnKey As KeyRelease
    ''' <summary>
    ''' AllProcess stays Nothing until a method assigns an array, so looping over it first needs a
    ''' Nothing check.
    ''' </summary>
    Friend AllProcess() As Process
    Friend HelpProcess As Process
    ''' <summary>
    ''' HelpID defaults to 0 until assigned.
    ''' </summary>
    Friend HelpID As Integer
    ''' <summary>
    ''' Starts at -9 instead of the Integer default of 0, so any code testing for 0 does not match
    ''' before a method assigns it.
    ''' </summary>
    Dim EndFlg As Integer = -9
    ''' <summary>
    ''' The SftLocal set in use; every drawing and calc path reads SftLocal(0).
    ''' </summary>
    Dim NowTask As Integer = 0
    ''' <summary>
    ''' Declared with Dim, so, like the fields below, it is Private to fm_main, unlike the Friend
    ''' fields that other types in the assembly can read.
    ''' </summary>
    Dim ClipBoardData As IDataObject

    ''' <summary>
    ''' A jagged array: the outer array and each inner row are allocated separately, so
    ''' XL_Cell_Data(i) can still be Nothing after the outer array exists.
    ''' </summary>
    Dim XL_Cell_Data()() As 初期設定.XLCellData

    ''' <summary>
    ''' Both flags start False and keep their value between calls, so any method that sets one must
    ''' reset it on every exit path.
    ''' </summary>
    Dim TimerGoFlg As Boolean = False
    Dim ExcelEventsSuppressed As Boolean = False
    ''' <summary>
    ''' Nothing until a method stores a sheet name in it.
    ''' </summary>
    Dim DeActShtName As String
End Class
