' Holds the state shared across the partial 路線計算 form class, which derives from CommonForm: flags,
' context menus, point and split tables, and grid cell positions. It also releases the components
' container on dispose, and the constructor builds the controls.
Imports Microsoft.Win32

Partial Public Class 路線計算
    Inherits CommonForm

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing components throws.
        Try
            ' The container is released only on explicit disposal and only when it was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend chgxldata As 初期設定.spacsv

    '横断図自動作成フラグ（自動作成時true）
    Friend CAD_Con_Flg As Boolean = False

    '右クリックメニュー作成
    Friend ContMenu As New ContextMenuStrip

    Friend ContMenuAns As New ContextMenuStrip

    Friend TmpOutXYZ() As 初期設定.Point3D  'XAD出力測点用

    Friend BKSokTbl() As Double '分割点テーブル

    '任意入力ボタンの判定  'DC時に初期してOP起動時"99"
    ''' <summary>
    ''' This starts as NUN and keeps that value until an operation changes it.
    ''' </summary>
    Dim ErrFlg As 初期設定.Operation = 初期設定.Operation.NUN

    Dim SKCell As Size

    ''' <summary>
    ''' Upper bound 7 gives eight flags, indices 0 to 7.
    ''' </summary>
    Dim ParaSet(7) As Boolean 'パラレル図化

    Dim ShiftId As Integer = -9 ''図形移動を監視（-2移動マウスで決定、-3移動キーで決定、-4キーでもとに戻す）

    Friend FromEldatecMsg As Boolean = False 'メッセージ送信; 「メッセージ送信中」が出力される。

    Dim DGStockNm As Integer = 6 ''最低確保数 SavFlgもリセット

    Dim SaveFlg As Boolean = False '記録ファイルＣＳＶから取得

    Dim ErrMsgONFLg As Boolean = False
    Dim UndoEntFlg As Boolean = False
    Dim CalcStenENtFLg As Boolean = False

    Dim SelChanDGV As String = Nothing

    Dim CancelDGV As String = ""
    ''' <summary>
    ''' Upper bound 1 gives two elements, indices 0 and 1.
    ''' </summary>
    Dim LeaveCell(1) As Integer
    Dim TmpCbTex As String

    Dim CbSheetId(1) As Integer

    Dim TabChgFlg As Boolean = True

    Dim WCell(1) As Size

    Dim ContDGV As DataGridView
    ''' <summary>
    ''' This initializer binds the delegate when the instance is created, before InitializeComponent
    ''' runs in New.
    ''' </summary>
    Dim Ans_Btn_Dele As Ans_Btn_Ctl_Dele = New Ans_Btn_Ctl_Dele(AddressOf Ans_Btn_Ctl)

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
