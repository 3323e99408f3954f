' Event handlers and menu commands of the main form that keep the sheet index XLIdx and the form's
' controls in step with the Excel application, and that drive a CAD application and SIMA/CSV
' import and export. Excel events do nothing while ExcelEventsSuppressed is set, and most of the
' work runs only when IntStep is 100. ActivateSheetById and ExlSht_Make set IntStep to -100 while
' they change sheets themselves. Handlers rebuild the DeleTimerON/DeleTimerOFF delegates, update
' the index or run CheckLineState, and then refresh the form through Wrt_Sft_Data.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Runtime.InteropServices
Partial Public Class fm_main
	Inherits CommonForm
#Region " Windows フォーム デザイナで生成されたコード "

#End Region

    ''' <summary>
    ''' Runs after cell edits. It clears a pending runapp.xlHld of -100 before anything else, then
    ''' re-reads the index entry of the active sheet with Operation.CHG and re-checks the line
    ''' state.
    ''' </summary>
    Private Sub xlapp_SheetChange(ByVal Sh As Object, ByVal Target As Excel.Range) Handles xlapp.SheetChange

        Static myflg As Boolean

        Try
            If ExcelEventsSuppressed Then Exit Sub

            ' Only OperationNo 0 and 80 dismiss the message with Lb_Msg_Click here. Every other
            ' operation hides it with Lb_Jump_Msg_Dsp(False), so the two paths must stay in step
            ' when a new operation number is added.
            If runapp.xlHld = -100 Then
                runapp.xldoc = 9
                runapp.xlHld = -9
                If OperationNo = 0 Or OperationNo = 80 Then
                    Lb_Msg_Click(Nothing, Nothing)
                Else
                    Lb_Jump_Msg_Dsp(False)
                End If
            End If

            Dim sh_idx As Integer
            Dim sname As String
            Dim wksK As Excel.Worksheet

            ' Only the index and name are needed, so the worksheet's COM reference is released at
            ' once.
            wksK = xlapp.ActiveSheet
            sh_idx = wksK.Index
            sname = wksK.Name
            Marshal.ReleaseComObject(wksK)

            ' Editing the sheet with this fixed name during operation 50 raises PartsSt.ReadFlg.
            ' The flag is set before the index re-read below.
            If IntStep = 100 And OperationNo = 50 And sname = "ｶﾞﾌﾞ部品表" Then
                PartsSt.ReadFlg = 9
            End If
            If IntStep = 100 Then
                DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
                DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)

                Call XLS_shtidex_read(DeleTimerON, DeleTimerOFF, xlapp, sh_idx, Operation.CHG)
                Call Wrt_Sft_Data()
                Public_Timer_Msg.Label = Msg_Label_Get()
                ' The message text and number come from JmpErrMsg. The called routines must fill
                ' it before returning -9, because the handler does not build its own text.
                If CheckLineState(DeleTimerON, DeleTimerOFF, xlapp) = -9 Then
                    Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
                End If
            End If
        Catch oExcept As Exception
            ' Any exception shows whatever JmpErrMsg last held, not the exception's own message.
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike SheetChange, this handler exits at once unless IntStep is 100. When it clears the
    ''' pending hold, it also treats OperationNo 10 like 0 and 80.
    ''' </summary>
    Private Sub xlapp_SheetSelectionChange(ByVal Sh As Object, ByVal Target As Excel.Range) Handles xlapp.SheetSelectionChange

        If ExcelEventsSuppressed Then Exit Sub

        If IntStep <> 100 Then Exit Sub
        If runapp.xlHld = -100 Then
            runapp.xldoc = 9
            runapp.xlHld = -9
            If OperationNo = 0 Or OperationNo = 10 Or OperationNo = 80 Then
                Lb_Msg_Click(Nothing, Nothing)
            Else
                Lb_Jump_Msg_Dsp(False)
            End If
        End If

        ' In operation 55, each new selection sends the active cell's value to the TextOt control
        ' through XL_ReWrite.
        If OperationNo = 55 Then
            Call XL_ReWrite(TextOt, xlapp.ActiveCell.Value)
        End If

        Call Wrt_Sft_Data()

        ' ctrl(1) = 1 is the same test the drawing and export commands use to accept a sheet as a
        ' data sheet. Only on such sheets does moving the selection trigger XL_Line_INOUT.
        If XLIdx(Get_ActId(xlapp)).ctrl(1) = 1 Then XL_Line_INOUT(xlapp)

    End Sub
    ''' <summary>
    ''' A failed XLS_idx_add jumps to the error label, and the SIMA/CSV window-raise step is
    ''' skipped. On success the Excel window is brought forward unless OperationNo is 23, even when
    ''' IntStep is not 100.
    ''' </summary>
    Private Sub xlapp_WorkbookNewSheet(ByVal Wb As Excel.Workbook, ByVal Sh As Object) Handles xlapp.WorkbookNewSheet

        If ExcelEventsSuppressed Then Exit Sub

        If IntStep = 100 Then
            Public_Timer_Msg.Label = Msg_Label_Get()
            DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
            DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)

            If XLS_idx_add(DeleTimerON, DeleTimerOFF, xlapp) = -9 Then GoTo Err_xlapp_WorkbookNewSheet
            Call Wrt_Sft_Data()
        End If
        If OperationNo = 23 Then Exit Sub
        Call Dsp_Datap_Z_Data_Click()
        Exit Sub
Err_xlapp_WorkbookNewSheet:
        ' The text in JmpErrMsg, filled by XLS_idx_add, is appended to this handler's own prefix.
        Call Msg_Box(Lb_Msg, "Error xlapp_WorkbookNewSheet(Eldatec2)" & JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
    End Sub
    ''' <summary>
    ''' Excel raises Deactivate for the old sheet before Activate for the new one. DeActShtName
    ''' therefore holds the sheet just left when SheetActivate reads it. This handler ignores
    ''' ExcelEventsSuppressed, so the name is recorded even during suppressed operations.
    ''' </summary>
    Private Sub xlapp_SheetDeactivate(ByVal Sh As Object) Handles xlapp.SheetDeactivate

        Dim wksK As Excel.Worksheet

        wksK = Sh
        DeActShtName = wksK.Name
        Marshal.ReleaseComObject(wksK)

    End Sub
    Private Sub xlapp_SheetActivate(ByVal Sh As Object) Handles xlapp.SheetActivate
        Try
            If ExcelEventsSuppressed Then Exit Sub

            If IntStep <> 100 Then Exit Sub
            Public_Timer_Msg.Label = Msg_Label_Get()
            DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
            DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)

            Dim Chk As Integer

            Dim XlSts As Excel.Sheets
            Dim Scnt As Integer
            XlSts = xlapp.Sheets
            Scnt = XlSts.Count
            Marshal.ReleaseComObject(XlSts)

            ' XLIdx is addressed by Excel's 1-based sheet index, so it needs Length - 1 entries.
            ' With 3 sheets and XLIdx.Length 4, nothing is added. A fourth sheet gives 4 > 3, and
            ' the index is extended first so the lookups below do not run past the array.
            If Scnt > XLIdx.Length - 1 Then
                XLS_idx_add(DeleTimerON, DeleTimerOFF, xlapp)
            End If

            Chk = CheckLineState(DeleTimerON, DeleTimerOFF, xlapp)
            If Chk = -9 Then
                Call Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
                Exit Sub
            End If

            ' Caution!! End ﾎﾞﾀﾝ実行時 active string 使用
            Call Wrt_Sft_Data()

            ' Leaving the fixed-name sheet while CheckLineState returns -1 ends the current parts
            ' operation. Operation 50, 51 or 52 each raises its own PartsEndFlg, and any other
            ' operation is left alone.
            If DeActShtName = "ｶﾞﾌﾞ部品表" And Chk = -1 Then
                Select Case OperationNo
                    Case 50 '部品配置
                        PartsSt.PartsEndFlg = 9
                    Case 51 '部品削除
                        PartsDl.PartsEndFlg = 9
                    Case 52 '部品拾い
                        PartsGt.PartsEndFlg = 9
                End Select
            End If
        Catch oExcept As Exception
            ' Unlike the other Excel handlers, this one reports the exception's own message.
            Call Msg_Box(Lb_Msg, oExcept.Message & " xlapp_SheetActivate", 1)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the File menu opens. It starts the Excel watch timer and hides any visible
    ''' message, setting EndFlg to -9. It then decides whether a workbook may be opened before
    ''' refreshing the menu and the form.
    ''' </summary>
    Private Sub FileMenuPopup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ﾌｧｲﾙ.Popup
        On Error GoTo Err_FileMenuPopup

        Dim XLcnt As Integer = 0
        XlsCheckFlag = True
        XlsTimer.Start()

        If Lb_Msg.Visible Then
            Lb_Msg.Visible = False
            EndFlg = -9
        End If

        XLcnt = 1
        ' With no data sheet set, a pending cell edit only prompts the user to confirm the cell.
        ' Otherwise the handler looks for a running Excel instance.
        If runapp.xldoc = -9 Then
            If runapp.xlHld = -100 Then
                Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄのｾﾙを確定(Enter)して下さい。OK?", 0)
            Else
                Dim MyXLAppEX As Excel.Application
                ' GetObject raises an error when no instance is running. The error handler then
                ' sees XLcnt = 1, raises it to 2 and resumes at the next line, so the XLcnt > 1
                ' branch drops the empty reference. A successful call leaves XLcnt at 1, and the
                ' warning path runs, disabling both workbook-open items.
                MyXLAppEX = VB.GetObject(, XlsSettings.AppName)
                If XLcnt > 1 Then
                    MyXLAppEX = Nothing
                Else
                    Me.Activate()
                    Msg_Box(Lb_Msg, "ガブガブでは同時に２つのBOOKを開くことはできません。" & vbCrLf & _
                                    "現在編集中のBOOKを終了させて下さい。OK?", 0)
                    xl_get_new.Enabled = False
                    xl_get_old.Enabled = False
                    Marshal.ReleaseComObject(MyXLAppEX)
                    MyXLAppEX = Nothing
                    Exit Sub
                End If
            End If
        End If
        ' Resetting XLcnt to 0 sends any later error through the Case 0 branch to the generic
        ' message, instead of resuming.
        XLcnt = 0

        Public_Timer_Msg.Label = Msg_Label_Get()
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)

        If CheckLineState(DeleTimerON, DeleTimerOFF, xlapp) = -9 Then
            Call Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        End If

        Call Main_Menu_Asist()
        Call Wrt_Sft_Data()
        Exit Sub

Err_FileMenuPopup:
        Select Case XLcnt
            Case 0

            Case 1
                XLcnt += 1
                Resume Next

        End Select
        Msg_Box(Lb_Msg, "Error ﾌｧｲﾙ_Popup(Eldatec2)", 1)
    End Sub

    Private Sub xlapp_SheetBeforeDoubleClick(ByVal Sh As Object, ByVal Target As Excel.Range, ByRef Cancel As Boolean) Handles xlapp.SheetBeforeDoubleClick
        If ExcelEventsSuppressed Then Exit Sub
    End Sub

    ''' <summary>
    ''' Passes the active sheet's index to Sft_Set_Ctl when runapp.xldoc is 9, and Operation.NG
    ''' otherwise. Through Me.Invoke the call runs on the form's thread when the caller is on
    ''' another thread, such as an Excel event thread.
    ''' </summary>
    Private Sub Wrt_Sft_Data()
        Try
            Public_Timer_Msg.Label = Msg_Label_Get()
            Dim AciveNum As Excel.Worksheet
            AciveNum = xlapp.ActiveSheet
            Try
                If runapp.xldoc = 9 Then
                    If Me.InvokeRequired Then
                        Dim d As New Sft_Set_Delegate(AddressOf Sft_Set_Ctl)
                        Dim objParam(1) As Object
                        objParam(0) = AciveNum.Index
                        objParam(1) = xlapp
                        Me.Invoke(d, objParam)
                    Else
                        Call Sft_Set_Ctl(AciveNum.Index, xlapp)
                    End If
                Else
                    If Me.InvokeRequired Then
                        Dim d As New Sft_Set_Delegate(AddressOf Sft_Set_Ctl)
                        Dim objParam(1) As Object
                        objParam(0) = Operation.NG
                        objParam(1) = xlapp
                        Me.Invoke(d, objParam)
                    Else
                        Call Sft_Set_Ctl(Operation.NG, xlapp)
                    End If
                End If
            Catch oExcept As Exception
                Call Msg_Box(Lb_Msg, oExcept.Message & " Wrt_Sft_Data1", 1)
            Finally
                ' The active sheet reference is released even when Sft_Set_Ctl throws. The outer
                ' Try discards errors from reading ActiveSheet itself.
                Marshal.ReleaseComObject(AciveNum)
            End Try
        Catch oExcept As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Finds the top-level window with the configured class name, puts it in the foreground, and
    ''' restores it when IsIconic reports it minimized.
    ''' </summary>
    Private Sub Dsp_Datap_Z_Data_Click()
        '   &&&&&&&&&&&   Dsp_Datap_Z_Data_Click   &&&&&&&&&&&  (°c°)

        Dim WndHandle As Long  '& ウィンドウのハンドル
        Dim retInt As Double   '& 戻り値(ウィンドウ修復確認用)

        WndHandle = FindWindow(XlsSettings.ClsName, Nothing)
        Call SetForegroundWindow(WndHandle)

        'ウィンドウの修復
        retInt = IsIconic(WndHandle)
        If retInt <> 0 Then
            retInt = OpenIcon(WndHandle)
        End If
    End Sub

    ''' <summary>
    ''' Selects a sheet by name when Sn is given and by index Id when Sn is Nothing. IntStep stays
    ''' -100 while Select fires Excel's activation events, so the handlers skip their index work.
    ''' Both exits set IntStep back to 100.
    ''' </summary>
    Private Sub ActivateSheetById(ByVal Id As Integer, ByVal Sn As String)
        '   &&&&&&&&&&&   ActivateSheetById   &&&&&&&&&&&  (°c°)
        Try
            IntStep = -100
            Call Dsp_Datap_Z_Data_Click()

            Dim XlWksht As New Excel.Worksheet
            If Sn Is Nothing Then
                XlWksht = xlapp.Sheets(Id)
            Else
                XlWksht = xlapp.Sheets(Sn)
            End If

            XlWksht.Select()
            Marshal.ReleaseComObject(XlWksht)
            IntStep = 100
        Catch oExcept As Exception
            IntStep = 100
            MsgBox(oExcept.Message & " ExlSht_Id_Dsp")
        End Try
    End Sub

    ''' <summary>
    ''' Adds a worksheet and moves it after the current last sheet, so the new sheet is always last.
    ''' Its name is set only when ShtName is neither Nothing nor empty, and Excel's default name is
    ''' kept otherwise.
    ''' </summary>
    Private Sub ExlSht_Make(ByVal ShtName As String)
        '   &&&&&&&&&&&   ExlSht_Make   &&&&&&&&&&&  (°c°)
        Try
            IntStep = -100
            xlapp.ScreenUpdating = False
            Dim XlSts As Excel.Sheets
            XlSts = xlapp.Sheets

            Dim XlWksht As Excel.Worksheet

            XlWksht = XlSts.Add(, , , )
            If ShtName Is Nothing Or ShtName = "" Then

            Else
                XlWksht.Name = ShtName
            End If

            ' XlSts.Count already includes the new sheet, and Move takes the After argument. For
            ' example, with 3 sheets before the call, the new sheet is placed after sheet 4 and
            ' ends in position 4.
            XlWksht.Move(, XlSts.Item(XlSts.Count))
            xlapp.ScreenUpdating = True
            IntStep = 100

            Marshal.ReleaseComObject(XlWksht)
            Marshal.ReleaseComObject(XlSts)
        Catch oExcept As Exception
            ' On failure, Excel events are switched back on through ExlEvnt_ONF_Ope(True) before
            ' the error is shown.
            ExlEvnt_ONF_Ope(True)
            MsgBox(oExcept.Message & " ExlSht_Make")
        End Try
    End Sub

    ''' <summary>
    ''' Scans processes named by XlsSettings.PrsName and kills only those without a main window
    ''' title. A negative ID kills every such process, while any other ID kills only the process
    ''' with that Id. The result is 9 after a kill and -9 when nothing matched, but -100 whenever a
    ''' titled process is met. Later processes overwrite it, so the last match decides. The watch
    ''' timer is stopped every time.
    ''' </summary>
    Private Function XLS_KillProcess(ByVal ID As Integer) As Integer
        'Excelの開放
        Dim Cnt As Integer
        AllProcess = Process.GetProcessesByName(XlsSettings.PrsName)
        XLS_KillProcess = -9
        For Cnt = 0 To AllProcess.Length - 1
            If AllProcess(Cnt).ProcessName = XlsSettings.PrsName Then
                If AllProcess(Cnt).MainWindowTitle = "" Then
                    If ID < 0 Then
                        Call Exl_End()
                        AllProcess(Cnt).Kill()
                        XLS_KillProcess = 9
                    ElseIf ID = AllProcess(Cnt).Id Then
                        Call Exl_End()
                        AllProcess(Cnt).Kill()
                        XLS_KillProcess = 9
                    End If
                Else
                    XLS_KillProcess = -100
                End If
            End If
        Next

        XlsTimer.Stop()

    End Function
    ''' <summary>
    ''' Records in XLSID the Id of the first process whose main window title equals the Excel
    ''' application's caption, and leaves XLSID unchanged when none matches.
    ''' </summary>
    Private Sub XLS_GetProcess()
        On Error GoTo XLS_GetProcess_Err

        Dim Cnt As Integer
        AllProcess = Process.GetProcesses
        For Cnt = 0 To AllProcess.Length - 1
            If xlapp.Caption = AllProcess(Cnt).MainWindowTitle Then
                XLSID = AllProcess(Cnt).Id
                Exit Sub
            End If
        Next
        Exit Sub
XLS_GetProcess_Err:
        Call Msg_Box(Lb_Msg, "Error XLS_GetProcess(Eldatec2)", 1)
    End Sub
    ''' <summary>
    ''' Elapsed handler of the watch timer started from the File menu. It tries to kill the recorded
    ''' Excel process only while XlsCheckFlag is set and runapp.xlapp is -9, and it clears the flag
    ''' once a kill succeeds.
    ''' </summary>
    Private Sub Xls_KillTimer(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        On Error GoTo Xls_KillTimer_Err

        Dim Num As Integer
        If XlsCheckFlag And runapp.xlapp = -9 Then
            Num = XLS_KillProcess(XLSID)
            If Num = 9 Then
                XlsCheckFlag = False
            End If
        End If

        Exit Sub
Xls_KillTimer_Err:
        Call Msg_Box(Lb_Msg, "Error Xls_KillTimer(Eldatec2)", 1)
    End Sub
    ''' <summary>
    ''' ReleaseComObject returns the remaining reference count, so the loop repeats until it reaches
    ''' 0 and the runtime wrapper fully lets go. objCom is passed ByRef, so the caller's variable is
    ''' set to Nothing even when release throws.
    ''' </summary>
    Private Sub MRComObject(ByRef objCom As Object)
        Try
            Dim releaseCount As Integer
            If Not objCom Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(objCom) Then
                    Do
                        releaseCount = System.Runtime.InteropServices.Marshal.ReleaseComObject(objCom)
                    Loop While releaseCount > 0
                End If
            End If
        Catch ex As Exception
        Finally
            objCom = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' When the CAD application quits, its tool, document and application references are released
    ''' and the work is force-ended before the menus are refreshed.
    ''' </summary>
    Private Sub cadapp_Quit() Handles cadapp.Quit
        On Error GoTo Err_caddoc_close

        Call CAD_Relea(cadTool, cadDoc, cadapp)
        Call Force_End()
        Call Main_Menu_Ctrl()

        Exit Sub
Err_caddoc_close:
        Call Msg_Box(Lb_Msg, "Error cadapp_Quit", 1)
    End Sub
    ''' <summary>
    ''' With more than one CAD document open, cadDoc is re-pointed to a document whose name differs
    ''' from the active one. The last such document in the loop wins, and runapp.cddoc stays 9. With
    ''' a single document, only the document reference is released. Any error runs EndProcess before
    ''' the message.
    ''' </summary>
    Private Sub cadDoc_Close() Handles cadDoc.Close
        On Error GoTo Err_caddoc_close

        Dim Cnt As Integer
        Dim XCadCnt As Integer
        Dim DocNam As String
        XCadCnt = cadapp.Documents.Count
        DocNam = cadapp.ActiveDocument.Name
        If XCadCnt > 1 Then
            For Cnt = 0 To XCadCnt - 1
                If DocNam <> cadapp.Documents(Cnt).Name Then
                    runapp.cddoc = 9
                    cadDoc = cadapp.Documents(Cnt)
                End If
            Next
        Else
            'cadTool被し
            CAD_Relea(Nothing, cadDoc, Nothing)
        End If

        Call Main_Menu_Ctrl()
        Exit Sub
Err_caddoc_close:
        Call EndProcess()
        Call Msg_Box(Lb_Msg, "Error cadDoc_Close(Eldatec2)", 1)
    End Sub

    ''' <summary>
    ''' Acts only while a CAD document is open (runapp.cddoc = 9), and requires a data sheet to be
    ''' set and active. The CAD data and print template are loaded before the marks are drawn from
    ''' Excel through CAD_Mrk_pdrw.
    ''' </summary>
    Private Sub cad_dra_mrk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CadDrawMarkItem.Click

        Dim ID As Integer

        If runapp.cddoc = 9 Then
            If runapp.xldoc = -9 Then
                Msg_Box(Lb_Msg, "データシートを設定して下さい。OK?", 0)
                Exit Sub
            Else
                ID = Get_ActId(xlapp)
                If XLIdx(ID).ctrl(1) <> 1 Then
                    Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & vbCrLf & _
                    "ﾃﾞｰﾀｼｰﾄを開いてから作図してください。OK?", 0)
                    Exit Sub
                End If
            End If

            cadDoc = cadapp.ActiveDocument
            Call CAD_getdat(cadDoc, cadapp)
            Call set_prtmp(cadDoc, cadapp)
            Call CAD_Mrk_pdrw(cadDoc, xlapp)
            Call set_propa(cadapp)
        End If

    End Sub

    ''' <summary>
    ''' The four open and draw items differ only in the jmp code (10 or -10) passed to CAD_open and
    ''' in whether drawing follows.
    ''' </summary>
    Private Sub cad_dra_new_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cad_dra_new.Click
        Call cad_open_jmp(10, True)
    End Sub

    Private Sub cad_dra_old_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cad_dra_old.Click
        Call cad_open_jmp(-10, True)
    End Sub

    Private Sub CAD_opn_new_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CAD_opn_new.Click
        Call cad_open_jmp(10, False)
    End Sub

    Private Sub CAD_opn_old_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CAD_opn_old.Click
        Call cad_open_jmp(-10, False)
    End Sub

    ''' <summary>
    ''' When drawflg is set, the active sheet must be a data sheet before anything is opened. When
    ''' no CAD document is open, all three CAD references are cleared and CAD_open creates them
    ''' again. A Nothing document ends the command, skipping the menu refresh.
    ''' </summary>
    Public Sub cad_open_jmp(ByVal jmp As Integer, ByVal drawflg As Boolean)
        On Error GoTo Err_cad_open_jmp

        If drawflg Then
            If XLIdx(Get_ActId(xlapp)).ctrl(1) <> 1 Then
                Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & vbCrLf & _
                "ﾃﾞｰﾀｼｰﾄを開いてから作図してください。OK?", 0)
                Exit Sub
            End If
        End If

        If runapp.cddoc <> 9 Then
            'ウィンドウが閉じてる
            cadDoc = Nothing

            cadTool = Nothing
            cadapp = Nothing

            cadDoc = CAD_open(cadDoc, cadapp, cadTool, jmp)
            If cadDoc Is Nothing Then Exit Sub
        End If

        ' runapp.cddoc is tested again because CAD_open decides whether a document is ready to
        ' draw on.
        If drawflg And runapp.cddoc = 9 Then
            cadDoc = cadapp.ActiveDocument
            Call CAD_getdat(cadDoc, cadapp)
            Call set_prtmp(cadDoc, cadapp)
            Call CAD_pdrw(cadDoc, xlapp)
            Call set_propa(cadapp)
        End If

        Call Main_Menu_Ctrl()
        Call GetProcess()

        Exit Sub
Err_cad_open_jmp:
        Call Msg_Box(Lb_Msg, "Error cad_open_jmp", 1)

    End Sub

    ''' <summary>
    ''' Imports a SIMA file into a new sheet added at the end. The Japanese comment below requires
    ''' that sheet to be made before the Excel add routine runs. Events are off while cells are
    ''' written, and the Finally block turns them back on and disposes the dialog on every path.
    ''' </summary>
    Private Sub xl_sima_In_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xl_sima_In.Click
        Dim ofInExl As New System.Windows.Forms.OpenFileDialog

        Try
            ofInExl.Filter = "SIMA files (*.sim)|*.sim"
            ofInExl.FilterIndex = 1
            ofInExl.RestoreDirectory = True

            If ofInExl.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim FileNamae As String = ofInExl.FileName
                If FileNamae Is Nothing Then
                Else
                    Call ExlSht_Make(Nothing)
                    Call ExlKmK_Write(xlapp, -999)

                    ' Add Data Sheet Make Hide_Idx (Excel add(EldatecExl.bas)の直前にして下さい)
                    ExlEvnt_ONF.Invoke(False)


                    Public_Timer_Msg.Label = Msg_Label_Get()
                    DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
                    DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)

                    ' Only a successful import registers the new sheet in XLIdx and refreshes the
                    ' form. A rejected file leaves the added sheet in place without an index
                    ' entry.
                    If xl_sima_Get(xlapp, FileNamae) = Operation.NG Then

                        Msg_Box(Lb_Msg, "有効な入力ﾃﾞｰﾀではありません。", 0)

                    Else
                        Call XLS_idx_add(DeleTimerON, DeleTimerOFF, xlapp)
                        Call Wrt_Sft_Data()
                    End If
                End If
            End If
        Catch oExcept As Exception
            ' Any exception during import is reported as unreadable or missing data, whatever its
            ' real cause.
            JmpErrMsg.ErrMsg = "ﾃﾞｰﾀが取り込めません。" & vbCrLf & "ﾃﾞｰﾀが無いか、ﾃﾞｰﾀﾌｫｰﾏｯﾄが違います。"
            JmpErrMsg.ErrNo = 0
            Call Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        Finally
            ofInExl.Dispose()
            ExlEvnt_ONF.Invoke(True)
        End Try

    End Sub

    ''' <summary>
    ''' One handler serves both export items. The clicked item's caption picks Operation.ALL for the
    ''' whole sheet or Operation.ADD for the selected range, and the same value goes to both the
    ''' read and the write.
    ''' </summary>
    Private Sub xl_sima_Out_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xl_sima_Out.Click, xl_sima_rangeOut.Click
        Dim Sht_rng() As 初期設定.Point3D


        If XLIdx(Get_ActId(xlapp)).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & vbCrLf & _
            "ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        Dim xlSht1 As Excel.Worksheet
        Dim Idx As Integer
        Dim rngcnt As Integer

        Dim mnv As System.Windows.Forms.MenuItem

        xlSht1 = xlapp.ActiveSheet
        Idx = xlSht1.Index
        Marshal.ReleaseComObject(xlSht1)

        Dim tmproutrng As Operation
        mnv = CType(sender, System.Windows.Forms.MenuItem)
        Select Case mnv.Text
            Case "書き出し"
                tmproutrng = Operation.ALL
            Case "選択範囲書き出し"
                tmproutrng = Operation.ADD
        End Select

        ' A Nothing result means the sheet gave no usable points, and the save dialog is never
        ' opened.
        Sht_rng = XLS_Sht_Rng_Read(xlapp, Idx, rngcnt, tmproutrng)
        If Sht_rng Is Nothing Then
            Msg_Box(Lb_Msg, "有効なﾃﾞｰﾀがありません。", 0)
            Exit Sub
        End If

        Dim ofOutExl As New System.Windows.Forms.SaveFileDialog
        Dim File_Name As String
        Try
            ofOutExl.Filter = "SIMA files (*.sim)|*.sim"
            ofOutExl.FilterIndex = 1
            ofOutExl.RestoreDirectory = True

            If ofOutExl.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                File_Name = ofOutExl.FileName
                If File_Name Is Nothing Then
                Else
                    If xl_sima_FOut(Sht_rng, File_Name, tmproutrng) = Operation.NG Then
                        Msg_Box(Lb_Msg, "有効な出力ﾃﾞｰﾀではありません。", 0)
                    Else
                        Msg_Box(Lb_Msg, "ﾃﾞｰﾀを出力しました。", 0)
                    End If
                End If
            End If
        Catch oExcept As Exception

        Finally
            ofOutExl.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Imports a CSV file only after the spa_csv options dialog leaves runapp.csvget at 100. It is
    ''' set to -9 first, so closing the dialog any other way cancels. The new sheet is indexed on
    ''' both failure and success.
    ''' </summary>
    Private Sub paku_spa_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles paku_spa.Click
        On Error GoTo Err_paku_spa_csvget

        Dim ofOutcsv As New System.Windows.Forms.OpenFileDialog
        Dim file As String
        ofOutcsv.Filter = "csv files (*.csv)|*.csv"
        ofOutcsv.FilterIndex = 1
        ofOutcsv.RestoreDirectory = True

        If ofOutcsv.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            file = ofOutcsv.FileName
            If file Is Nothing Then
            Else
                runapp.csvget = -9
                CsvForm = New spa_csv
                Call CsvForm.ShowDialog(Me)
                If runapp.csvget = 100 Then

                    ' Add Data Sheet Make Hide_Idx (Excel add(EldatecExl.bas)の直前にして下さい)

                    Call ExlSht_Make(Nothing)
                    Call ExlKmK_Write(xlapp, -999)

                    ExlEvnt_ONF.Invoke(False)

                    Public_Timer_Msg.Label = Msg_Label_Get()
                    DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
                    DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)

                    If xl_spa_csv(xlapp, file, CsvForm, CsvForm.set_snm12.Checked) = Operation.NG Then
                        Call XLS_idx_add(DeleTimerON, DeleTimerOFF, xlapp)
                        ' Both the error label and the normal path fall through to Cancel_catch.
                        ' The options form and file dialog are disposed, and Excel events are
                        ' re-enabled, on every exit, including runtime errors caught by On Error.
                        GoTo Err_paku_spa_csvget
                    End If
                    Call XLS_idx_add(DeleTimerON, DeleTimerOFF, xlapp)
                End If
            End If
        End If
        GoTo Cancel_catch

Err_paku_spa_csvget:
        JmpErrMsg.ErrMsg = "ﾃﾞｰﾀが取り込めません。" & vbCrLf & "ﾃﾞｰﾀが無いか、ﾃﾞｰﾀﾌｫｰﾏｯﾄが違います。"
        JmpErrMsg.ErrNo = 0
        Call Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
Cancel_catch:
        If Not CsvForm Is Nothing Then CsvForm.Dispose()
        ofOutcsv.Dispose()
        ExlEvnt_ONF.Invoke(True)
    End Sub

    ''' <summary>
    ''' Hides the main form and shows the KeyRelease form on top. It sets OperationNo to 80, which
    ''' the sheet handlers treat like 0 when clearing a pending message.
    ''' </summary>
    Private Sub Help_Opn_Key_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Help_Opn_Key.Click

        Me.TopMost = False
        Me.Visible = False

        OpnKey = New KeyRelease
        OpnKey.M_form = Me
        OpnKey.Visible = True
        OpnKey.TopMost = True
        OperationNo = 80
    End Sub

    ''' <summary>
    ''' Checks the line state first and runs the CAD message check only when that passes.
    ''' Main_Menu_Asist runs in every case.
    ''' </summary>
    Private Sub M_Help_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles M_Help.Popup
        Public_Timer_Msg.Label = Msg_Label_Get()
        DeleTimerON = AddressOf Idx_Make_Timer_ON
        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF

        If CheckLineState(DeleTimerON, DeleTimerOFF, xlapp) = -9 Then
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        Else
            If Cad_Pro_Msg_Ctl() = -9 Then Msg_Box(Lb_Msg, "Error M_Help_Popup(Eldatec2)", 1)
        End If
        Main_Menu_Asist()
    End Sub

    Private Sub Help_目次_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Help_目次.Click
        Try
            ' A viewer started here that is still running is brought forward instead of starting
            ' a second one.
            If HelpProcess IsNot Nothing AndAlso Not HelpProcess.HasExited Then
                SetForegroundWindow(FindWindow(Nothing, HelpWindowName))
                Exit Sub
            End If
            HelpProcess = Process.Start(HelpExe, HelpFile)
            ' The process Id is kept in HelpID alongside the HelpProcess reference.
            HelpID = HelpProcess.Id
        Catch ex As Exception
            Msg_Box(Lb_Msg, ex.Message & " Help_目次_Click", 1)
        End Try
    End Sub

    Private Sub Help_Online_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Help_Online.Click
        Try
            ' HelpOnline is started through the shell, so the program it opens depends on what the
            ' system associates with that value.
            Process.Start(HelpOnline)
        Catch ex As Exception
            Msg_Box(Lb_Msg, ex.Message & " Help_Online_Click", 1)
        End Try
    End Sub

    ''' <summary>
    ''' AutoCheck is off, so the click itself toggles the check, and TopMost follows it.
    ''' </summary>
    Private Sub RB_最前面表示_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_最前面表示.Click
        RB_最前面表示.Checked = Not RB_最前面表示.Checked
        Me.TopMost = RB_最前面表示.Checked
    End Sub

    ''' <summary>
    ''' One handler for the four 関数書き込み items. The caption picks the headings; the
    ''' second-to-last heading selects xl_kan_wrt's formula set and the last column holds its result.
    ''' The headings go in the active row and two rows of formulas below them, so that block must
    ''' be empty.
    ''' </summary>
    Private Sub xl_add_k_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xl_add_k_Hlon.Click, xl_add_k_Ho.Click, xl_add_k_Block.Click, xl_add_k_Co.Click
        Dim komok() As String
        Try
            ' Any caption not matched by the first three cases gets the longest heading set.
            Select Case CType(sender, System.Windows.Forms.MenuItem).Text
                Case "ﾍﾛﾝ面積"
                    komok = New String() {"測点", "辺長1", "辺長2", "辺長3", "S", "面積"}
                Case "舗装面積(幅員×距離)"
                    komok = New String() {"測点", "距離", "幅員", "平均幅員", "面積"}
                Case "ﾌﾞﾛｯｸ積み面積"
                    komok = New String() {"測点", "上端延長", "下端延長", "平均延長", "法長", "平均法長", "勾配", "直高", "面積", _
                                          "天端高", "基礎高", "裏込長", "平均裏込長", "裏込面積"}
                Case Else
                    komok = New String() {"測点", "上端延長", "下端延長", "平均延長", "高さ", "勾配", "天端幅", "底幅", "断面積", "平均断面積", "体積", _
                                          "法長", "型枠高", "平均型枠高", "型枠面積", "砕石余幅", "砕石幅", "平均砕石幅", "砕石面積"}
            End Select

            ' x stays 0 when the block is not empty.
            Dim SetPos As 初期設定.Point3D = Get_XL_Set_Cell_Range(xlapp, komok.Length, 3)
            If SetPos.x = 0 Then
                Msg_Box(Lb_Msg, "書き込み先のｾﾙにﾃﾞｰﾀがあります。" & vbCrLf & "空いているｾﾙを選択してください。OK?", 0)
                Exit Sub
            End If

            ' Events stay off while the headings and formulas are written. This keeps the cell
            ' writes from running the change handlers, and the Catch turns them back on if writing
            ' fails.
            ExlEvnt_ONF.Invoke(False)
            WriteKomokuRowAt(xlapp, komok, SetPos.y, SetPos.x)
            xl_kan_wrt(xlapp, komok, SetPos.y + 1, SetPos.x, 2)
            ExlEvnt_ONF.Invoke(True)
        Catch ex As Exception
            ExlEvnt_ONF.Invoke(True)
            Msg_Box(Lb_Msg, ex.Message & " xl_add_k_Click", 1)
        End Try
    End Sub

End Class
