' Lets the user click a text, dimension or multi-line text item in a CAD drawing and record it as
' a part in the "ｶﾞﾌﾞ部品表" sheet of an Excel workbook. Activating the form connects cad_get to the
' CAD document. Each tool StatusChange event is run on the UI thread through Invoke, and the
' clicked item's text is either matched against existing sheet rows (filling Cb_部品名) or parsed
' into a new-part record (filling Cb_Gt_部品名). Clicking Lb_Msg2 then writes through Parts_Get,
' using ChgNewFlg to choose between adding to a row and writing a new one. The item's CAD database
' position is stored so the same item is refused later. Ending or closing the form disconnects the
' tool and shows the main form again.
Imports System.Windows.Forms.Control

Public Class 部品拾い
    Inherits CommonForm

    Friend M_form As fm_main
    Friend Z1xlapp As Excel.Application
    Friend Z1cddoc As zwDrawCAD.Document
    Friend WithEvents cad_get As zwDrawCAD.Tool
    Friend ChangedPartData As 初期設定.spacsv
    Friend CadConnected As Boolean = False
    ''' <summary>
    ''' Activated ends the form when this equals 9; it starts at -9, so it has no effect until it is
    ''' set elsewhere.
    ''' </summary>
    Friend PartsEndFlg As Integer = -9
    ''' <summary>
    ''' Matches returned by Get_Set_Parts, indexed in the same order as the Cb_部品名 items. Element
    ''' 0's ctrl = -9 means no match. Element 0's x holds the quantity to add, and Parts_Get resets
    ''' it to 0 after a write.
    ''' </summary>
    Private XL_Parts() As 初期設定.spacsv

    ''' <summary>
    ''' Record being shown and written: Name0 feeds 部品名, Name1 feeds 規格, Detail0 feeds 単位 and No0
    ''' feeds 数量. No0 = -9 marks a failed parse or read.
    ''' </summary>
    Private XLParts As 初期設定.XLPartsForm

    ''' <summary>
    ''' Database position of the most recent selection. For a group, it is overwritten with the
    ''' position of the innermost selected member.
    ''' </summary>
    Private CAD_DB As Integer
    ''' <summary>
    ''' Positions already recorded by Parts_Get. It stays Nothing until the first write and then
    ''' grows by one entry per write.
    ''' </summary>
    Private CAD_DB_Tbl() As Integer
    Private CAD_Char As 初期設定.CADChar
    ''' <summary>
    ''' Passed to ChangeMode when the tool connects, and handed back to cad_get.ChangeMode when the
    ''' tool disconnects.
    ''' </summary>
    Private Tool_Mode As zwDrawCAD.ZwToolMode
    ''' <summary>
    ''' View of the last status change that arrived while Lb_Msg was hidden; used to reset the tool
    ''' mode after a pick is rejected or cancelled.
    ''' </summary>
    Private TMP_vw As zwDrawCAD.View
    ''' <summary>
    ''' 5 after an existing part is chosen and 10 after a new part is chosen; Parts_Get treats every
    ''' value other than 5 as a new part.
    ''' </summary>
    Private ChgNewFlg As Integer

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "フォーム定義"
#Region "コントロール初期設定"

    Private Sub 部品拾い_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sp As System.Type
        Dim ctrl As Control
        Dim ctrl_num As Integer
        Dim j As Integer
        Dim frmused As Boolean

        ' Hides all three message labels so that Activated, which shows the pick prompt only when
        ' both Lb_Msg2 and Lb_Msg3 are hidden, shows it on first activation.
        On Error GoTo ErrorHandler
        With Me
            .Bt_終了.Focus()
            .Bt_終了.BringToFront()
            .Lb_Msg.Visible = False
            .Lb_Msg2.Visible = False
            .Lb_Msg3.Visible = False
        End With
        Call Fm_Color_Ctl(Me)
        Exit Sub
ErrorHandler:
        Call Me.Msg_Box(Me.Lb_Msg, "Error 部品拾い_Load(部品拾い)", 1)
    End Sub

#End Region
#Region "コントロール操作"

    ''' <summary>
    ''' Returns the form to its waiting state: empties the new-part list, shows the text box instead
    ''' of it, and blanks the input boxes. Get_Parts_Show disables all four boxes because the
    ''' quantity passed is 0.
    ''' </summary>
    Private Sub Form_Clear()
        With Me
            .Cb_Gt_部品名.Items.Clear()
            If .Cb_Gt_部品名.Visible Then
                .Cb_Gt_部品名.Visible = False
            End If
            If Not .Tb_Gt_部品名.Visible Then
                .Tb_Gt_部品名.Visible = True
            End If
            Call .Get_Parts_Show("", "", "", 0.0#)
        End With
    End Sub
#End Region
#Region "フォーム操作"

    Private Sub Bt_終了_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_終了.Click
        On Error GoTo ErrorHandler
        ' Clearing the flag before DisConnect makes cad_get_DisConnect return early, so the
        ' DisConnect delegate is not invoked for a disconnect started by this form.
        Me.CadConnected = False
        Me.cad_get.DisConnect()
        Me.cad_get = Nothing
        GoTo RegetDocList
' After the error message, execution falls through to RegetDocList, so the main form is shown
' again whether or not disconnecting succeeded.
ErrorHandler:
        Call Me.Msg_Box(Me.Lb_Msg, "Error Bt_終了_Click(部品拾い)", 1)
RegetDocList:
        M_form.Visible = True
        M_form.Activate()
    End Sub

    Private Sub 部品拾い_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Dim hld_HWND As Long
        Dim txt As String
        Dim lng As Long
        On Error GoTo ErrorHandler
        ' An xlHld value of -100 makes activation do nothing. A -9 in any runapp handle, or
        ' PartsEndFlg = 9, closes the form through the end-button path.
        If 初期設定.runapp.xlHld = -100 Then
            Exit Sub
        End If
        If 初期設定.runapp.cdapp = -9 Or 初期設定.runapp.cddoc = -9 Or 初期設定.runapp.xldoc = -9 Or 初期設定.runapp.xlapp = -9 Or Me.PartsEndFlg = 9 Then
            Call Bt_終了_Click(Nothing, Nothing)
            Exit Sub
        End If

        With Me
            If Not (.TopMost) Then
                .TopMost = True
            End If
            ' Connects only while not already connected, then switches the tool on the document's
            ' first view to the mode that reports clicked items.
            If Not (CadConnected) Then
                CadConnected = .cad_get.Connect
                ' ChangeModeメソッドのModeプロパティに ZW_TOOL_MODE_LINETYPE (ﾀｲﾌﾟを取得)をｾｯﾄ
                Call ChangeMode(zwDrawCAD.ZwToolMode.ZW_TOOL_MODE_LINETYPE, Z1cddoc.Views.Item(0), cad_get, Tool_Mode)
            End If

            ' Brings the window titled "部品拾い込み" to the foreground.
            txt = "部品拾い込み"
            hld_HWND = FindWindow(Nothing, txt)
            lng = SetForegroundWindow(hld_HWND)

            ' The pick prompt is shown only when neither the confirmation label nor the prompt is
            ' already up, so a pending confirmation is not replaced.
            If .Lb_Msg3.Visible = False And .Lb_Msg2.Visible = False Then
                Call .Msg_Box(.Lb_Msg3, "拾い込む部品をｸﾘｯｸしてください。", 0)
            End If
        End With
        Exit Sub
ErrorHandler:
        Call Me.Msg_Box(Me.Lb_Msg, "Error 部品拾い_Activated", 1)
    End Sub

    ''' <summary>
    ''' set_propa always runs. The rest only runs for a disconnect that starts on the CAD side while
    ''' connected: it runs DisConnect on the UI thread with the form title, marks the form
    ''' disconnected, and restores Tool_Mode.
    ''' </summary>
    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect
        Dim str As String
        Try
            Call CAD部品.set_propa(Z1cddoc.Application)
            If Not (Me.CadConnected) Then
                Exit Sub
            End If
            str = Me.Text
            Me.Invoke(New Dele_DisConnect(AddressOf DisConnect), vw, str)
            Me.CadConnected = False
            Call Me.cad_get.ChangeMode(Me.Tool_Mode, vw)
        Catch ex As Exception
            MsgBox(ex.Message & " cad_get_DisConnect")
        End Try
    End Sub

    Private Sub cad_get_Connect(ByVal vw As zwDrawCAD.View) Handles cad_get.Connect
        Dim chatbox As MsgBoxResult
        Call CAD操作.CAD_getdat(Z1cddoc, Z1cddoc.Application)

        ' Group edit mode is switched off through a late-bound call after the user is told.
        If Z1cddoc.Application.GroupMode = True Then
            Call Msg_Box(Lb_Msg, "一時的にｸﾞﾙｰﾌﾟ編集ﾓｰﾄﾞを解除します。OK?", 0)
            CObj(Z1cddoc.Application).SetGroupMode(False)
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread through cad_get_StatusChange. The timer delegates are stored before
    ''' CheckLineState, which receives them; a -9 result shows the error stored in JmpErrMsg.
    ''' </summary>
    Private Sub StatusChange(ByVal vw As zwDrawCAD.View, ByVal lStatus As Integer)
        Dim p As zwDrawCAD.Primitive
        Dim i As Integer
        Dim rtData As Double
        Dim rtAngle As Double
        Dim tmp_txt As String
        Dim Tex As String
        On Error GoTo ErrorHandler
        初期設定.Public_Timer_Msg.Label = Lb_Msg
        初期設定.DeleTimerON = AddressOf Idx_Make_Timer_ON
        初期設定.DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
        If ExcelParts.CheckLineState(初期設定.DeleTimerON, 初期設定.DeleTimerOFF, Me.Z1xlapp) = -9 Then
            Call Me.Msg_Box(Me.Lb_Msg, 初期設定.JmpErrMsg.ErrMsg, 初期設定.JmpErrMsg.ErrNo)
            Exit Sub
        End If

        ' While an error is shown, clicks only reset the tool mode and TMP_vw keeps its earlier
        ' view; picking resumes after Lb_Msg_Click hides the label.
        If Me.Lb_Msg.Visible = True Then
            Call CadPartDrawing.Change_Mode(Me.cad_get, Me.TMP_vw, Z1cddoc)
            Exit Sub
        Else
            TMP_vw = vw
        End If

        ' Only status 1 is acted on. An empty selection, or an item whose position is already in
        ' CAD_DB_Tbl, resets the mode; the second case also warns the user.
        If lStatus = 1 Then
            p = Me.GetSelectPrimitive(vw)
            If p Is Nothing Then Call CadPartDrawing.Change_Mode(Me.cad_get, Me.TMP_vw, Z1cddoc) : Exit Sub
            If Me.CAD_DB_Chk = -9 Then
                Call CadPartDrawing.Change_Mode(Me.cad_get, Me.TMP_vw, Z1cddoc)
                Call Me.Msg_Box(Me.Lb_Msg, "拾い込み済みの部品です。OK?", 1)
            Else
                Select Case p.ClassType
                    Case zwDrawCAD.ZwClassType.ZW_CTYPE_TEXT, zwDrawCAD.ZwClassType.ZW_CTYPE_DIMENSION, zwDrawCAD.ZwClassType.ZW_CTYPE_MTEXT
                        ' Dimension text comes from Dim_Data_Get. Text and multi-line text are
                        ' read through the late-bound text property.
                        If p.ClassType = zwDrawCAD.ZwClassType.ZW_CTYPE_DIMENSION Then
                            Tex = CadPartDrawing.Dim_Data_Get(p)
                        Else
                            Tex = CObj(p).text
                        End If

                        Me.XL_Parts = ExcelPartsB.Get_Set_Parts(Tex, Me.Z1xlapp, "ｶﾞﾌﾞ部品表")

                        ' Clearing the list sets SelectedIndex to -1, so setting it to 0 always
                        ' raises Cb_部品名_SelectedIndexChanged for the first match.
                        If Me.XL_Parts(0).ctrl <> -9 Then
                            Me.Cb_部品名.Items.Clear()
                            Me.Cb_Gt_部品名.Items.Clear()

                            For i = 0 To Me.XL_Parts.Length - 1
                                Me.Cb_部品名.Items.Add(Me.XL_Parts(i).sten)
                            Next i
                            Me.Cb_部品名.SelectedIndex = 0
                        Else
                            Me.XLParts = ArcCalculator.Make_Parts_From_Tex(Tex)
                            If Me.XLParts.No0 = -9 Then
                                Call Me.Parts_Form_Error()
                            Else
                                Me.Cb_部品名.Items.Clear()
                                Me.Cb_Gt_部品名.Items.Clear()

                                Me.Cb_Gt_部品名.Items.Add(Me.XLParts.Name0)
                                ' When the parse gives no spec, a blank second entry is added,
                                ' which makes the list show as a combo box. For example, a parsed
                                ' Name0 "A" gives the items {"A", ""}; picking index 1 moves "A"
                                ' into Name1 and leaves Name0 empty for the user to type.
                                If Me.XLParts.Name1 = "" Then
                                    Me.Cb_Gt_部品名.Items.Add("")
                                End If
                                Me.Cb_Gt_部品名.SelectedIndex = 0
                            End If
                        End If
                    ' Any other item type is ignored, and the tool mode is reset.
                    Case Else
                        Call CadPartDrawing.Change_Mode(Me.cad_get, TMP_vw, Z1cddoc)
                End Select
            End If
        End If
        Exit Sub
ErrorHandler:
        Call Me.Msg_Box(Me.Lb_Msg, "Error cad_get_StatusChange(部品拾い)", 1)
    End Sub

    Private Sub cad_get_StatusChange(ByVal vw As zwDrawCAD.View, ByVal lStatus As Integer) Handles cad_get.StatusChange
        Dim grp As zwDrawCAD.GroupData
        Dim prop As zwDrawCAD.Property
        ' Events that arrive while disconnected are dropped. Invoke blocks until StatusChange has
        ' finished on the form's thread.
        If Me.CadConnected = False Then
            Exit Sub
        End If

        Me.Invoke(New Dele_StatusChange(AddressOf StatusChange), vw, lStatus)
    End Sub

    ''' <summary>
    ''' Looks only at the head of the selection list. A zero position returns Nothing and leaves
    ''' CAD_DB unchanged; otherwise CAD_DB stores the position.
    ''' </summary>
    Private Function GetSelectPrimitive(ByRef vw As zwDrawCAD.View) As zwDrawCAD.Primitive
        Dim db As zwDrawCAD.CADDB
        Dim Primitive As zwDrawCAD.Primitive
        Dim ret As Long
        Dim i As Integer
        Primitive = Nothing
        db = vw.Document.DataBase
        ret = db.GetSelectHeadPosition
        If ret Then
            Me.CAD_DB = ret
            Primitive = db.GetAt(ret)
            If Primitive.ClassType = zwDrawCAD.ZwClassType.ZW_CTYPE_GROUP Then
                'ｸﾞﾙｰﾌﾟの場合 ⇒ ｸﾞﾙｰﾌﾟの先頭図形を取得
                Primitive = GetSelectGroupPrimitive(Primitive)
            End If
        End If

        Return Primitive
    End Function

    ''' <summary>
    ''' Walks nested groups by recursion until it reaches an item that is not a group, updating
    ''' CAD_DB at each level. A group with no selected member returns Nothing.
    ''' </summary>
    Private Function GetSelectGroupPrimitive(ByRef grp As zwDrawCAD.GroupData) As zwDrawCAD.Primitive
        Dim Primitive As zwDrawCAD.Primitive
        Dim ret As Long
        Primitive = Nothing

        ret = grp.GetSelectHeadPosition
        If ret Then
            Me.CAD_DB = ret
            Primitive = grp.GetAt(ret)
            If Primitive.ClassType = zwDrawCAD.ZwClassType.ZW_CTYPE_GROUP Then
                ' ｸﾞﾙｰﾌﾟの場合 ⇒再帰処理によりｸﾞﾙｰﾌﾟの先頭図形を取得
                Primitive = GetSelectGroupPrimitive(Primitive)
            End If
        End If

        Return Primitive
    End Function
#End Region
#Region "メッセージウインドウ制御"

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim hld_HWND As Long
        Dim txt As String
        Dim lng As Long
        ' For message 163, default handling runs first; then the form drops TopMost and passes its
        ' own handle, found by title, to CloseWindow. Every other message gets default handling
        ' only.
        Select Case m.Msg
            Case 163
                MyBase.WndProc(m)

                txt = Me.Text
                hld_HWND = FindWindow(Nothing, txt)
                Me.TopMost = False
                Call CloseWindow(hld_HWND)
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

    ''' <summary>
    ''' Closing the form reuses the end-button path to disconnect and show the main form.
    ''' </summary>
    Private Sub Ctl_Box_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Call Me.Bt_終了_Click(Nothing, Nothing)
    End Sub

#End Region
#Region "コンボーボックス＆テキストボックス"

    Private Sub Cb_部品名_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_部品名.SelectedIndexChanged
        Dim i As Integer
        Dim str As String

        On Error GoTo ErrorHandler
        With Me
            i = .Cb_部品名.SelectedIndex
            ' An index of -1 comes from clearing the list and is ignored.
            If i < 0 Then
                Exit Sub
            End If

            ' Reads the chosen match's row and shows the values already stored there. The combo
            ' box is shown only when there are several matches; otherwise the label shows the
            ' single name.
            .XLParts = ExcelParts.XL_Line_Read(.Z1xlapp, "ｶﾞﾌﾞ部品表", .XL_Parts(i))
            Call .XL_Parts_Show("", .XLParts.Name1, .XLParts.Detail0, .XLParts.No0)
            If .Cb_部品名.Items.Count > 1 Then
                .Cb_部品名.Visible = True
                .Lb_Fm_部品名.Visible = False
            Else
                .Cb_部品名.Visible = False
                .Lb_Fm_部品名.Visible = True
                .Lb_Fm_部品名.Text = .Cb_部品名.Text
            End If

            .Cb_Gt_部品名.Visible = False
            .Tb_Gt_部品名.Visible = True

            ' The quantity to add comes from element 0's x. A positive value fills the input
            ' boxes, asks for confirmation and sets ChgNewFlg to 5; zero or a negative value is
            ' treated as a bad part name.
            If .XL_Parts(0).x > 0.0# Then
                Call .Get_Parts_Show(.Cb_部品名.Text, .XLParts.Name1, .XLParts.Detail0, .XL_Parts(0).x)
                Call .Msg_Box(.Lb_Msg2, "部品を拾い込みます。OK?" & vbCrLf & "ｷｬﾝｾﾙは右ｸﾘｯｸ", 3)
                .Lb_Msg3.Visible = False
                .ChgNewFlg = 5
            Else
                Call .Parts_Form_Error()
            End If
        End With
        Exit Sub
ErrorHandler:
        Call Me.Msg_Box(Me.Lb_Msg, "Error Cb_部品名_SelectedIndexChanged(部品拾い)", 1)
    End Sub

    Private Sub Cb_Gt_部品名_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_Gt_部品名.SelectedIndexChanged
        Dim i As Integer
        Dim Cnt As Integer
        Dim str As String

        On Error GoTo ErrorHandler
        With Me
            i = .Cb_Gt_部品名.SelectedIndex
            If i < 0 Then
                Exit Sub
            End If

            ' Shows the combo box only when there is a choice. The existing-part labels are
            ' blanked because a new part has no row to show.
            Cnt = .Cb_Gt_部品名.Items.Count
            If Cnt > 1 Then
                .Cb_Gt_部品名.Visible = True
                .Tb_Gt_部品名.Visible = False
            Else
                .Cb_Gt_部品名.Visible = False
                .Tb_Gt_部品名.Visible = True
                .Tb_Gt_部品名.Text = .Cb_部品名.Text
            End If

            Call .XL_Parts_Show("", "", "", 0)
            ' Index 1 is the blank entry added by StatusChange: the parsed name becomes the spec
            ' and Name0 is cleared. Index 0 in a two-entry list clears Name1.
            If i = 1 Then
                .XLParts.Name0 = ""
                .XLParts.Name1 = .Cb_Gt_部品名.Items.Item(0)
            ElseIf Cnt > 1 Then
                .XLParts.Name1 = ""
            End If

            ' Confirmation uses message style 2 and ChgNewFlg 10, which Parts_Get treats as a
            ' new-part write.
            If .XLParts.No0 <> -9 Then
                Call .Get_Parts_Show(.XLParts.Name0, .XLParts.Name1, .XLParts.Detail0, .XLParts.No0)
                Call .Msg_Box(.Lb_Msg2, "新規部品を拾い込みます。OK?" & vbCrLf & "ｷｬﾝｾﾙは右ｸﾘｯｸ", 2)

                .Lb_Msg3.Visible = False
                .ChgNewFlg = 10
            Else
                Call .Parts_Form_Error()
            End If
        End With
        Exit Sub
ErrorHandler:
        Call Me.Msg_Box(Me.Lb_Msg, "Error Cb_Gt_部品名_SelectedIndexChanged(部品拾い)", 1)
    End Sub

    Private Sub Cb_Gt_部品名_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Cb_Gt_部品名.KeyPress
        Dim str As String
        On Error GoTo ErrorHandler
        ' Only Enter is acted on: it marks the key handled, stores the typed name in Name0 and
        ' moves focus to the end button. The two handlers below follow the same pattern for Name1
        ' and Detail0.
        If e.KeyChar <> vbCr Then
            Exit Sub
        End If
        e.Handled = True
        Me.XLParts.Name0 = Me.Cb_Gt_部品名.Text
        Me.Bt_終了.Select()
        Exit Sub
ErrorHandler:
        Call Me.Msg_Box(Me.Lb_Msg, "Error Cb_Gt_部品名_KeyPress(部品拾い)", 1)
    End Sub

    Private Sub Tb_Gt_規格_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_Gt_規格.KeyPress
        Dim str As String
        On Error GoTo ErrorHandler
        If e.KeyChar <> vbCr Then
            Exit Sub
        End If
        e.Handled = True
        Me.XLParts.Name1 = Me.Tb_Gt_規格.Text
        Me.Bt_終了.Select()
        Exit Sub
ErrorHandler:
        Call Me.Msg_Box(Me.Lb_Msg, "Error Tb_Gt_規格_KeyPress(部品拾い)", 1)
    End Sub

    Private Sub Tb_Gt_単位_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_Gt_単位.KeyPress
        Dim str As String
        On Error GoTo ErrorHandler
        If e.KeyChar <> vbCr Then
            Exit Sub
        End If
        e.Handled = True
        Me.XLParts.Detail0 = Me.Tb_Gt_単位.Text
        Me.Bt_終了.Select()
        Exit Sub
ErrorHandler:
        Call Me.Msg_Box(Me.Lb_Msg, "Error Tb_Gt_単位_KeyPress(部品拾い)", 1)
    End Sub

    ''' <summary>
    ''' Returns 9 on success, -9 when the existing-row write reports No1 = -9, and 0 when an
    ''' exception is caught. IntStep on the main form is -100 while the sheet is written and is set
    ''' back to 100 afterwards.
    ''' </summary>
    Private Function Parts_Get() As Integer
        Dim CAD_DB_Tbl_Tmp() As Integer
        Parts_Get = Nothing
        Try
            With Me
                .M_form.IntStep = -100
                If .ChgNewFlg = 5 Then
                    ' Adds the pending quantity to the chosen row. The returned No0 is shown as
                    ' the new count, and x is zeroed so the same quantity cannot be added twice.
                    .XLParts = ExcelParts.XL_Line_Write(.Z1xlapp, "ｶﾞﾌﾞ部品表", .XL_Parts(.Cb_部品名.SelectedIndex), .XL_Parts(0).x, 1)
                    If .XLParts.No1 = -9 Then
                        Parts_Get = -9
                    Else
                        Parts_Get = 9
                        .Lb_Fm_数量.Text = Format(.XLParts.No0, "")
                        .XL_Parts(0).x = 0.0#
                    End If
                Else
                    Call ExcelParts.XL_Parts_New_Write(.Z1xlapp, "ｶﾞﾌﾞ部品表", .XLParts)
                    Parts_Get = 9
                    .Lb_Fm_部品名.Text = .XLParts.Name0
                    .Lb_Fm_規格.Text = .XLParts.Name1
                    .Lb_Fm_単位.Text = .XLParts.Detail0
                    .Lb_Fm_数量.Text = .XLParts.No0
                End If
                .M_form.IntStep = 100

                ' The position is appended after either kind of write. For example, a table {12}
                ' grows to length 2, with CAD_DB in slot 1.
                If .CAD_DB_Tbl Is Nothing Then
                    ReDim .CAD_DB_Tbl(0)
                    .CAD_DB_Tbl(0) = .CAD_DB
                Else
                    ReDim Preserve .CAD_DB_Tbl(.CAD_DB_Tbl.Length)
                    .CAD_DB_Tbl(.CAD_DB_Tbl.Length - 1) = .CAD_DB
                End If

                ' Clears the inputs and resets the tool mode on the document's first view, ready
                ' for the next pick.
                Call .Get_Parts_Show("", "", "", 0.0#)
                Call CadPartDrawing.Change_Mode(.cad_get, .Z1cddoc.Views.Item(0), .Z1cddoc)
            End With
        Catch ex As Exception
            MsgBox(ex.Message & " Parts_Get")
        End Try
    End Function
#End Region
#Region "部品データ表示"

    Private Sub XL_Parts_Show(ByVal Lb_Parts As String, ByVal Lb_Detail As String, ByVal Lb_Unit As String, ByVal Lb_No As Double)
        Try
            With Me
                .Lb_Fm_部品名.Text = Lb_Parts
                .Lb_Fm_規格.Text = Lb_Detail
                .Lb_Fm_単位.Text = Lb_Unit
                ' A quantity of 0 is shown as a blank label, not as "0".
                If Lb_No = 0.0# Then
                    .Lb_Fm_数量.Text = ""
                Else
                    .Lb_Fm_数量.Text = Lb_No.ToString
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message & " XL_Parts_Show")
        End Try
    End Sub

    ''' <summary>
    ''' A quantity of 0 disables all four boxes. Otherwise, only the 規格 and 単位 boxes are enabled,
    ''' and only when they are empty, so the user can fill in missing fields; the name and quantity
    ''' stay read-only.
    ''' </summary>
    Private Sub Get_Parts_Show(ByVal Tb_Parts As String, ByVal Tb_Detail As String, ByVal Tb_Unit As String, ByVal Tb_No As Double)
        Try
            Dim NullDetFlg As Boolean = False
            Dim NullUnitFlg As Boolean = False

            If Tb_Detail = "" Then
                NullDetFlg = True
            End If
            If Tb_Unit = "" Then
                NullUnitFlg = True
            End If

            With Me
                .Tb_Gt_部品名.Text = Tb_Parts
                .Tb_Gt_規格.Text = Tb_Detail
                .Tb_Gt_単位.Text = Tb_Unit
                If Tb_No = 0.0# Then
                    .Tb_Gt_数量.Text = ""
                    Call .Box_Enable_Ctrl(False, False, False, False)
                Else
                    .Tb_Gt_数量.Text = Tb_No.ToString
                    Call .Box_Enable_Ctrl(False, NullDetFlg, NullUnitFlg, False)
                End If

            End With
        Catch ex As Exception
            MsgBox(ex.Message & " Get_Parts_Show")
        End Try
    End Sub
    ''' <summary>
    ''' The four flags map in order to the name, spec, unit and quantity boxes. Each disabled box
    ''' gets a white background.
    ''' </summary>
    Private Sub Box_Enable_Ctrl(ByVal i As Boolean, ByVal j As Boolean, ByVal k As Boolean, ByVal l As Boolean)
        Dim ctrl As Control
        Dim str As String
        On Error GoTo ErrorHandler
        Me.Tb_Gt_部品名.Enabled = i
        Me.Tb_Gt_規格.Enabled = j
        Me.Tb_Gt_単位.Enabled = k
        Me.Tb_Gt_数量.Enabled = l
        If Not i Then
            Me.Tb_Gt_部品名.BackColor = Color.White
        End If
        If Not j Then
            Me.Tb_Gt_規格.BackColor = Color.White
        End If
        If Not k Then
            Me.Tb_Gt_単位.BackColor = Color.White
        End If
        If Not l Then
            Me.Tb_Gt_数量.BackColor = Color.White
        End If
        Exit Sub
ErrorHandler:
        Call Me.Msg_Box(Me.Lb_Msg, "Error Enable_Ctrl(部品拾い)", 1)
    End Sub

#End Region
#Region "ﾗﾍﾞﾙ設定"
    Friend Sub Lb_Msg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        ' The error can be dismissed unless xlHld is -100 or a timer message is still pending.
        ' Dismissing it resets the mode on TMP_vw so picking can resume.
        If 初期設定.runapp.xlHld = -100 Then
            Exit Sub
        End If
        If 初期設定.Public_Timer_Msg.Msg <> "" Then
            Exit Sub
        End If
        Me.Lb_Msg.Visible = False
        Call CadPartDrawing.Change_Mode(Me.cad_get, Me.TMP_vw, Me.Z1cddoc)
    End Sub

    Private Sub Lb_Msg2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lb_Msg2.Click
        ' -9 keeps the confirmation up and asks for a name, and -3 does nothing. Otherwise the
        ' confirmation is hidden and the part is written; the prompt returns and the form clears
        ' only when Parts_Get returns 9.
        Select Case Me.Data_Chk
            Case -9
                Call Me.Msg_Box(Me.Lb_Msg, "部品名を入力してください。", 0)
            Case -3
            Case Else
                Me.Lb_Msg2.Visible = False
                If Me.Parts_Get = 9 Then
                    Call Me.Msg_Box(Me.Lb_Msg3, "拾い込む部品をｸﾘｯｸしてください。", 0)
                    Me.Form_Clear()
                End If
        End Select
    End Sub

    Private Sub Lb_Msg2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Lb_Msg2.MouseDown
        ' A right click cancels the pending pick: it resets the tool mode, hides the confirmation,
        ' shows the prompt again and clears the inputs.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Call CadPartDrawing.Change_Mode(Me.cad_get, Me.TMP_vw, Me.Z1cddoc)
            Me.Lb_Msg2.Visible = False
            Call Me.Msg_Box(Me.Lb_Msg3, "拾い込む部品をｸﾘｯｸしてください。", 0)
            Call Me.Form_Clear()
        End If
    End Sub
#End Region
#End Region
#Region "処理の定義"
    ''' <summary>
    ''' Shows the error in Lb_Msg, which also blocks further picks until it is clicked, then blanks
    ''' the inputs and resets the tool mode.
    ''' </summary>
    Private Sub Parts_Form_Error()
        With Me
            Call .Msg_Box(.Lb_Msg, "部品名に誤りがあります。", 3)
            Call .Get_Parts_Show("", "", "", 0.0#)
            Call CadPartDrawing.Change_Mode(.cad_get, .TMP_vw, .Z1cddoc)
        End With
    End Sub

    Private Function Data_Chk() As Integer
        Data_Chk = 9
        If Me.XLParts.Name0 = "" Then
            Data_Chk = -9
        End If
        ' The quantity check runs second, so it takes priority: an empty Name0 together with No0 =
        ' -1 returns -3, not -9.
        If Me.XLParts.No0 < 0 Then
            Data_Chk = -3
        End If
    End Function

    ''' <summary>
    ''' Returns -9 when CAD_DB already appears in the table, found by a linear scan, and 9
    ''' otherwise, including when nothing has been recorded yet.
    ''' </summary>
    Private Function CAD_DB_Chk() As Integer
        Dim i As Integer
        CAD_DB_Chk = 9
        If Me.CAD_DB_Tbl Is Nothing Then
            Exit Function
        End If

        For i = 0 To Me.CAD_DB_Tbl.Length - 1
            If Me.CAD_DB = Me.CAD_DB_Tbl(i) Then
                Return (-9)
            End If
        Next i
    End Function
#End Region
End Class
