''**************************************************************
''  フォーム部品      : 部品削除(部品削除.vb)
''  機能              : 部品の削除を行う（部品表から数量を減らす)
''  使用バージョン    : VB ＶЕK Version 4.0 (32bit) 
''  備考              : なし
''**************************************************************
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports zwDrawCAD
Imports IxleVan.初期設定
Imports IxleVan.ExcelParts

Partial Public Class 部品削除
    Inherits CommonForm

    ''' <summary>
    ''' M_form, Z1xlapp, Z1cddoc and cad_get are read in this class but never assigned here, except
    ''' that cad_get is cleared on exit, so they must be set before the form is first activated.
    ''' </summary>
    Friend M_form As fm_main
    Friend Z1xlapp As Excel.Application
    Friend Z1cddoc As zwDrawCAD.Document
    Friend WithEvents cad_get As zwDrawCAD.Tool
    Friend chgxldata As spacsv
    ''' <summary>
    ''' Gates every CAD event handler below. Activated sets it from cad_get.Connect, and the exit
    ''' routine and the disconnect handler set it back to False.
    ''' </summary>
    Friend CAD_Con_Flg As Boolean = False '部品Tool Connect
    ''' <summary>
    ''' When this holds 9, the next activation of the form runs the exit routine instead of
    ''' reconnecting.
    ''' </summary>
    Friend PartsEndFlg As Integer = -9

    ''' <summary>
    ''' Holds the parts-list matches for the clicked text. Element 0 also carries the not-found
    ''' marker (ctrl = -9) and the quantity x used for every deletion, whichever entry is chosen in
    ''' the combo box.
    ''' </summary>
    Private XL_Parts() As spacsv '部品表の情報
    Private XLParts As XLPartsForm
    ''' <summary>
    ''' Selection head position of the picked primitive. Zero means no deletion is pending;
    ''' Parts_Dell selects and removes the entity at this position and then resets it to zero.
    ''' </summary>
    Private CAD_DB As Integer
    Private CAD_Char As CADChar
    ''' <summary>
    ''' Passed to ChangeMode when the tool connects in Activated, and handed back to
    ''' cad_get.ChangeMode when the tool disconnects.
    ''' </summary>
    Private Tool_Mode As ZwToolMode
    ''' <summary>
    ''' Last view reported by a status change. The cancel, error and message-click paths use it to
    ''' put the CAD tool back into its pick mode.
    ''' </summary>
    Private TMP_vw As zwDrawCAD.View
    ''---------------------------------------------------------------------
    ''  機能      : 初期設定
    ''  返り値    : なし
    ''  機能説明  : 初期処理を行う
    ''---------------------------------------------------------------------
    Private Sub 部品削除_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0

        With Me
            .Bt_終了.Focus()
            .Bt_終了.BringToFront()
            ' All three message labels start hidden, so the first Activated sees Lb_Msg2 and
            ' Lb_Msg3 both invisible and shows the click prompt.
            .Lb_Msg.Visible = False
            .Lb_Msg2.Visible = False
            .Lb_Msg3.Visible = False
        End With
        Call Fm_Color_Ctl(Me)

        Exit Sub
L0:     ''エラー処理
        Call Msg_Box(Lb_Msg, "Error 部品削除_Load(部品削除)", 1)
    End Sub
    ''---------------------------------------------------------------------------------------
    ''  機能      : 終　了
    ''  返り値    : なし
    ''  機能説明  : 終了処理を行う
    ''---------------------------------------------------------------------------------------
    Private Sub Bt_終了_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_終了.Click
        '------------終了処理開始
        On Error GoTo L0

        With Me
            .CAD_Con_Flg = False
            ' The flag is cleared before DisConnect, so cad_get_DisConnect only calls set_propa
            ' and then returns early, skipping the Invoke and the mode restore.
            .cad_get.DisConnect()
            .cad_get = Nothing
        End With

        ' Both the normal path and the error path reach L1, so the main form is shown and
        ' activated again even if disconnecting fails.
        GoTo L1
L0:     ''エラー処理
        Call Msg_Box(Lb_Msg, "Error Bt_終了_Click(部品削除)", 1)

L1:
        M_form.Visible = True
        M_form.Activate()
        '------------終了処理終了
    End Sub
    ''---------------------------------------------------------------------
    ''  機能      : フォームアクティブ処理
    ''  返り値    : なし
    ''  機能説明  : 部品削除アクティブ処理を行う
    ''---------------------------------------------------------------------
    Private Sub 部品削除_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        On Error GoTo L0

        ' Nothing is done while runapp.xlHld is -100; Lb_Msg_Click checks the same value.
        If runapp.xlHld = -100 Then Exit Sub

        ' If any runapp handle is -9, or PartsEndFlg is 9, the form runs its exit routine and
        ' stops here.
        If runapp.cdapp = -9 Or runapp.cddoc = -9 Or _
           runapp.xldoc = -9 Or runapp.xlapp = -9 Or _
           PartsEndFlg = 9 Then Call Bt_終了_Click(Nothing, Nothing) : Exit Sub

        Dim winname As String
        Dim hnd As Long
        Dim ret As Long
        With Me
            If .TopMost = False Then .TopMost = True
        End With

        ' The tool connects only once per session, and later activations skip this block.
        ' ChangeMode switches the first view to the angle-box tool and is passed Tool_Mode, which
        ' disconnect later restores.
        If CAD_Con_Flg = False Then
            CAD_Con_Flg = cad_get.Connect
            ChangeMode(ZwToolMode.zwtmAngBox, Z1cddoc.Views.Item(0), cad_get, Tool_Mode)
        End If

        ' Finds this form's own window by its caption, so the form text must stay "部品削除" for the
        ' foreground call to hit it.
        winname = "部品削除"
        hnd = FindWindow(Nothing, winname)
        ret = SetForegroundWindow(hnd)

        ' The click prompt is shown only when neither the prompt nor a pending delete confirmation
        ' is visible, so reactivating the form does not overwrite a confirmation.
        If Me.Lb_Msg3.Visible = False And Me.Lb_Msg2.Visible = False Then
            Call Msg_Box(Lb_Msg3, "削除する部品をｸﾘｯｸしてください。", 0)
        End If

        Exit Sub
L0:     ''エラー処理
        Call Msg_Box(Lb_Msg, "Error 部品削除_Activated", 1)

    End Sub

    ''---------------------------------------------------------------------
    ''  機能      : モードにコネクト
    ''  返り値    : なし
    ''  機能説明  : コネクト処理を行う
    ''---------------------------------------------------------------------
    Private Sub cad_get_Connect(ByVal vw As zwDrawCAD.View) Handles cad_get.Connect
        Try
            Call CAD操作.CAD_getdat(Z1cddoc, Z1cddoc.Application)
            ' If the CAD is in group-edit mode, a notice is shown and group mode is switched off
            ' through a late-bound call.
            If Z1cddoc.Application.GroupMode = True Then
                Call Msg_Box(Lb_Msg, "一時的にｸﾞﾙｰﾌﾟ編集ﾓｰﾄﾞを解除します。OK?", 0)
                Call CObj(Z1cddoc.Application).SetGroupMode(False)
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " cad_get_Connect")
        End Try
    End Sub
    ''----------------------------------------------------------------------------------------
    ''  機能      : モ－ドのディス コネクト (cad_get.Disconnect)
    ''  機能説明  : 部品削除中以外のモード（部品削除、部品、ハンドル図面出力）終了時
    ''----------------------------------------------------------------------------------------
    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect
        ' set_propa runs on every disconnect, even when the form has already marked itself
        ' disconnected.
        Call CAD部品.set_propa(Z1cddoc.Application)
        If CAD_Con_Flg = False Then Exit Sub
        ' Invoke runs DisConnect on the form's thread and waits for it. Only after that is the
        ' flag cleared and the saved tool mode restored.
        Me.Invoke(New Dele_DisConnect(AddressOf DisConnect), vw, Me.Text)
        CAD_Con_Flg = False
        cad_get.ChangeMode(Tool_Mode, vw)
    End Sub
    ''---------------------------------------------------------------------
    ''  機能      : CADからの値取得
    ''  返り値    : なし
    ''  機能説明  : CADからの値取得処理を行う
    ''---------------------------------------------------------------------
    Private Sub StatusChange(ByVal vw As zwDrawCAD.View, ByVal lStatus As Integer)
        Dim sx As String
        Dim U As Integer
        '-------------------------------------------------------------
        ''エラー時処理
        On Error GoTo L2
        '-------------------------------------------------------------
        ''通常時処理
        Public_Timer_Msg.Label = Lb_Msg

        DeleTimerON = AddressOf Idx_Make_Timer_ON
        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
        ' A result of -9 from CheckLineState shows the stored error message and skips the pick
        ' entirely.
        If ExcelParts.CheckLineState(DeleTimerON, DeleTimerOFF, Z1xlapp) = -9 Then Call Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo) : Exit Sub

        TMP_vw = vw
        ' Only status 1 is acted on; any other status value is ignored.
        If lStatus = 1 Then
            Dim gdat As Primitive
            gdat = Me.GetSelectPrimitive(vw)
            ' With nothing selected, the tool is reset to pick mode and the handler ends.
            If gdat Is Nothing Then Call CadPartDrawing.Change_Mode(Me.cad_get, TMP_vw, Z1cddoc) : Exit Sub
            Select Case gdat.ClassType
                Case ZwClassType.zwclShape, ZwClassType.zwclDimension, ZwClassType.zwclDbText
                    ' Dimensions give their text through Dim_Data_Get. Shapes and database texts
                    ' are read through a late-bound text property.
                    If gdat.ClassType = ZwClassType.zwclDimension Then
                        sx = CadPartDrawing.Dim_Data_Get(gdat)
                    Else
                        sx = CObj(gdat).text
                    End If

                    '部品表から文字列検索
                    XL_Parts = ExcelPartsB.Get_Set_Parts(sx, Z1xlapp, "ｶﾞﾌﾞ部品表")
                    If Not XL_Parts(0).ctrl = -9 Then
                        Cb_部品名.Items.Clear()
                        For U = 0 To XL_Parts.Length - 1
                            Cb_部品名.Items.Add(XL_Parts(U).sten)
                        Next
                        ' Clearing the items resets the index to -1, so setting it to 0 always
                        ' raises SelectedIndexChanged, which reads the row and shows the
                        ' confirmation.
                        Cb_部品名.SelectedIndex = 0
                    Else
                        Call Msg_Box(Lb_Msg, "選択した部品は存在しません。OK?", 0)
                    End If
                ' Any other entity type is not a part label, so the tool just returns to pick
                ' mode.
                Case Else
                    Call CadPartDrawing.Change_Mode(Me.cad_get, TMP_vw, Z1cddoc)
            End Select
        End If
        Exit Sub
L2:     ''エラー処理
        Call Msg_Box(Lb_Msg, "Error cad_get_StatusChange(部品削除)", 1)
    End Sub
    ''----------------------------------------------------------------------------------------
    ''  機能      : CADの状態変化
    ''----------------------------------------------------------------------------------------
    Private Sub cad_get_StatusChange(ByVal vw As zwDrawCAD.View, ByVal lStatus As Integer) Handles cad_get.StatusChange
        ' Events that arrive while disconnected are dropped. Otherwise Invoke runs StatusChange on
        ' the form's thread and waits for it to finish.
        If CAD_Con_Flg = False Then Exit Sub
        Me.Invoke(New Dele_StatusChange(AddressOf StatusChange), vw, lStatus)

    End Sub
    '----------------------------------------------------------------------------------------
    '部品名取得
    '----------------------------------------------------------------------------------------
    Private Function GetSelectPrimitive(ByRef vw As zwDrawCAD.View) As Primitive
        Dim Ret As Primitive = Nothing
        Dim drw As CADDB
        Dim drwtype As ZwClassType
        Dim drwhead As Long
        drw = CType(vw.Document, zwDrawCAD.IDocument).DataBase

        ' Zero means nothing is selected. Only the head of the selection is examined, so with
        ' several entities selected, only that first one is used.
        drwhead = drw.GetSelectHeadPosition

        If drwhead <> 0 Then
            CAD_DB = CInt(drwhead)
            Ret = drw.GetAt(drwhead)
            drwtype = Ret.ClassType
            ' A selected group is searched for its selected member. If that member's text is a
            ' label, CAD_DB ends at the text's position and the text is returned. A group with no
            ' selected member yields Nothing, and CAD_DB keeps the group's position.
            If drwtype = ZwClassType.zwclGroup Then
                Ret = GetSelectGroupPrimitive(Ret)
            End If
        End If
        Return Ret

    End Function
    '----------------------------------------------------------------------------------------
    'グループ内の選択プリミティブ取得
    '----------------------------------------------------------------------------------------
    Private Function GetSelectGroupPrimitive(ByRef grp As GroupData) As Primitive
        Dim Ret As Primitive = Nothing
        Dim drwtype As ZwClassType
        Dim drwhead As Long
        drwhead = grp.GetSelectHeadPosition
        If drwhead <> 0 Then
            CAD_DB = CInt(drwhead)
            Ret = grp.GetAt(drwhead)
            drwtype = Ret.ClassType
            ' Recurses through nested groups until a non-group primitive or an empty selection is
            ' reached; each level overwrites CAD_DB.
            If drwtype = ZwClassType.zwclGroup Then Ret = GetSelectGroupPrimitive(Ret)
        End If
        Return Ret

    End Function
    ''---------------------------------------------------------------------
    ''  機能      : フォームクローズ
    ''  返り値    : なし
    ''  機能説明  : フォームクローズ処理を行う
    ''---------------------------------------------------------------------
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim winname As String
        Dim hnd As Long
        Select Case m.Msg
            ' For window message 163, default handling runs first. The form then drops TopMost and
            ' minimizes its own window, located by its caption, with CloseWindow.
            Case 163
                MyBase.WndProc(m)
                winname = Me.Text
                hnd = FindWindow(Nothing, winname)
                Me.TopMost = False
                CloseWindow(hnd)
            Case Else
                MyBase.WndProc(m)
        End Select

    End Sub
    ''---------------------------------------------------------------------
    ''  機能      : フォームクローズ
    ''  返り値    : なし
    ''  機能説明  : フォームクローズ処理を行う
    ''---------------------------------------------------------------------
    Private Sub Ctl_Box_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Closing the form goes through the same exit routine as the exit button.
        Call Bt_終了_Click(Nothing, Nothing)
    End Sub
    ''---------------------------------------------------------------------
    ''  機能      : 部品名コンボボックス内容変更
    ''  返り値    : なし
    ''  機能説明  : 部品名コンボボックス内容変更処理を行う
    ''---------------------------------------------------------------------
    Private Sub Cb_部品名_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_部品名.SelectedIndexChanged
        Dim IDX As Integer
        On Error GoTo L0
        IDX = Cb_部品名.SelectedIndex()

        ' Index -1 occurs right after the list is cleared, and is ignored.
        If IDX < 0 Then Exit Sub

        ' Several matches keep the combo box visible for choosing. A single match is shown as a
        ' plain label instead.
        If Cb_部品名.Items.Count > 1 Then
            Cb_部品名.Visible = True
            Lb_Fm_部品名.Visible = False
        Else
            Cb_部品名.Visible = False
            Lb_Fm_部品名.Visible = True
            Lb_Fm_部品名.Text = Cb_部品名.Text
        End If
        ' Reads the chosen row and displays its spec, unit and current quantity.
        XLParts = ExcelParts.XL_Line_Read(Z1xlapp, "ｶﾞﾌﾞ部品表", XL_Parts(IDX))
        Lb_Fm_規格.Text = XLParts.Name1
        Lb_Fm_単位.Text = XLParts.Detail0
        Lb_Fm_数量.Text = VB.Format(XLParts.No0)

        ' The confirmation needs a non-negative quantity in element 0 and a pending selection. For
        ' example, x = 2 asks to delete 2 of the shown part; right-clicking the message cancels.
        If XL_Parts(0).x >= 0 And Not CAD_DB = 0 Then
            Call Msg_Box(Lb_Msg2, "[ " & Cb_部品名.Text & " ] を [ " & XL_Parts(0).x.ToString & " ] 個削除します。OK?" & vbCrLf & "ｷｬﾝｾﾙは右ｸﾘｯｸ", 3)
            Lb_Msg3.Visible = False
        Else
            Call Parts_Form_Error()
        End If
        Exit Sub
L0:     ''エラー処理
        Call Msg_Box(Lb_Msg, "Error Cb_部品名_SelectedIndexChanged(部品削除)", 1)
    End Sub
    ''---------------------------------------------------------------------
    ''  機能      : 部品削除数量設定
    ''  返り値    : 9 = 正常, -9 = 数量エラー
    ''------------------------------------------------------
    Private Function Parts_Dell() As Integer
        Try
            ' IntStep is -100 during the write and is set back to 100 on both the success path and
            ' the exception path.
            M_form.IntStep = -100
            ' Writes a change of x with sign -1 to the chosen row. A No1 of -9 reports that the
            ' quantity would go negative, and the drawing is left untouched.
            XLParts = ExcelParts.XL_Line_Write(Z1xlapp, "ｶﾞﾌﾞ部品表", XL_Parts(Cb_部品名.SelectedIndex), XL_Parts(0).x, -1)

            If XLParts.No1 = -9 Then
                Parts_Dell = -9
            Else
                ' Marks a delimiter, selects the stored entity and removes it through late-bound
                ' calls. CAD_DB is then cleared so a second click cannot delete again.
                Z1cddoc.DataBase.SetDelimitter("部品削除")
                Call CObj(Z1cddoc).selectat(CAD_DB, True)
                Call CObj(Z1cddoc).removesex()
                CAD_DB = 0
                Parts_Dell = 9
                Lb_Fm_数量.Text = VB.Format(XLParts.No0)
                Call CadPartDrawing.Change_Mode(Me.cad_get, Z1cddoc.Views.Item(0), Z1cddoc)
            End If
            M_form.IntStep = 100
        Catch ex As Exception
            ' On an exception the function value stays at its default of 0, so Lb_Msg2_Click shows
            ' neither follow-up message.
            M_form.IntStep = 100
            Call Msg_Box(Lb_Msg, ex.Message & " Parts_Dell(部品削除)", 1)
        End Try
    End Function
    ''---------------------------------------------------------------------
    ''  機能      : メッセージを押された時処理
    ''  返り値    : なし
    ''  機能説明  : メッセージを押された時処理を行う
    ''---------------------------------------------------------------------
    Friend Sub Lb_Msg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        If runapp.xlHld = -100 Then Exit Sub
        ' A message still pending from the shared timer keeps Lb_Msg visible.
        If Not Public_Timer_Msg.Msg = "" Then Exit Sub

        Me.Lb_Msg.Visible = False
        Call CadPartDrawing.Change_Mode(Me.cad_get, TMP_vw, Z1cddoc)
    End Sub
    ''----------------------------------------------------------------------------------------
    ''  機能      : 削除確認メッセージクリック時の処理
    ''  機能説明  : 部品の削除を実行する
    ''----------------------------------------------------------------------------------------
    Private Sub Lb_Msg2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lb_Msg2.Click
        ' The confirmation is hidden first. Success re-prompts for the next part; -9 reports the
        ' negative quantity.
        Me.Lb_Msg2.Visible = False
        Dim Rtn As Integer = Parts_Dell()
        If Rtn = 9 Then
            Call Msg_Box(Lb_Msg3, "削除する部品をｸﾘｯｸしてください。", 0)
        ElseIf Rtn = -9 Then
            Call Msg_Box(Lb_Msg, "[ " & Cb_部品名.Text & " ] の数量がﾏｲﾅｽになります。" & vbCrLf & _
            "部品表の数量に誤りがあります。OK?", 1)
        End If
    End Sub
    ''----------------------------------------------------------------------------------------
    ''  機能      : 削除確認メッセージ右クリック時の処理
    ''  機能説明  : 削除を取り消す
    ''----------------------------------------------------------------------------------------
    Private Sub Lb_Msg2_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Lb_Msg2.MouseDown

        ' A right click cancels the delete: the tool returns to pick mode, the stored position is
        ' cleared and the click prompt is shown again.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Call CadPartDrawing.Change_Mode(Me.cad_get, TMP_vw, Z1cddoc)
            CAD_DB = 0
            Me.Lb_Msg2.Visible = False
            Call Msg_Box(Lb_Msg3, "削除する部品をｸﾘｯｸしてください。", 0)
        End If
    End Sub
    ''' <summary>
    ''' Reports a bad part name and returns the CAD tool to pick mode, without touching CAD_DB.
    ''' </summary>
    Private Sub Parts_Form_Error()
        Call Msg_Box(Lb_Msg, "部品名に誤りがあります。OK?", 3)
        Call CadPartDrawing.Change_Mode(Me.cad_get, TMP_vw, Z1cddoc)
    End Sub

End Class
