' Keeps the main form's menus in step with the Excel application and workbook it drives and with
' the CAD side. Each top menu's Popup handler runs CheckLineState with the index-timer delegates
' and then either rebuilds the menus through Main_Menu_Ctrl or ends the CAD process through
' Cad_Pro_Msg_Ctl. Main_Menu_Ctrl enables items from the runapp flags, mirrors CadParameters into
' check marks, syncs the control sheet through Sft_Set_Ctl, sets the form title and hides disabled
' items through Eldatec2_Mini_Ctrl. Excel workbook events clear the runapp flags and detach the
' book, while the open and sheet-building commands set the flags and rebuild the index. The runapp
' flags, TimerGoFlg, XlsCheckFlag and ExcelEventsSuppressed are the state these paths share.
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic

Partial Public Class fm_main
    Inherits CommonForm
    Private Sub cadpropa_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cadpropa.Popup
        Public_Timer_Msg.Label = Msg_Label_Get()
        ' The timer delegates must be assigned before CheckLineState, which receives them; a
        ' result of -9 shows whatever message and number are held in JmpErrMsg.
        DeleTimerON = AddressOf Idx_Make_Timer_ON
        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF

        If CheckLineState(DeleTimerON, DeleTimerOFF, xlapp) = -9 Then Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)

        ' Unlike the other three popup handlers, this one never ends the CAD process and runs the
        ' menu refresh even when the line check failed.
        Main_Menu_Ctrl()
        ' If the message label was left showing, it is hidden and EndFlg is set to -9.
        If Lb_Msg.Visible Then Lb_Msg.Visible = False : EndFlg = -9
    End Sub
    Private Sub cad_draw_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cad_draw.Popup
        Public_Timer_Msg.Label = Msg_Label_Get()
        DeleTimerON = AddressOf Idx_Make_Timer_ON
        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
        ' The CAD process is ended only when the line check passed; in both cases Main_Menu_Asist
        ' then settles the two Excel open items.
        If CheckLineState(DeleTimerON, DeleTimerOFF, xlapp) = -9 Then
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        Else
            If Cad_Pro_Msg_Ctl() = -9 Then Msg_Box(Lb_Msg, "Error cad_draw_Popup(Eldatec2)", 1)
        End If
        Main_Menu_Asist()
    End Sub
    ''' <summary>
    ''' Same sequence as cad_draw_Popup; only the error text differs.
    ''' </summary>
    Private Sub M_Calc_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles M_Calc.Popup
        Public_Timer_Msg.Label = Msg_Label_Get()
        DeleTimerON = AddressOf Idx_Make_Timer_ON
        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
        If CheckLineState(DeleTimerON, DeleTimerOFF, xlapp) = -9 Then
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        Else
            If Cad_Pro_Msg_Ctl() = -9 Then Msg_Box(Lb_Msg, "Error M_Calc_Popup(Eldatec2)", 1)
        End If
        Main_Menu_Asist()
    End Sub
    ''' <summary>
    ''' Same sequence as cad_draw_Popup; only the error text differs.
    ''' </summary>
    Private Sub Parts_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles Parts.Popup
        Public_Timer_Msg.Label = Msg_Label_Get()
        DeleTimerON = AddressOf Idx_Make_Timer_ON
        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF

        If CheckLineState(DeleTimerON, DeleTimerOFF, xlapp) = -9 Then
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        Else
            If Cad_Pro_Msg_Ctl() = -9 Then Msg_Box(Lb_Msg, "Error Parts_Popup(Eldatec2)", 1)
        End If
        Main_Menu_Asist()
    End Sub

    'ｴｸｾﾙ処理中・作表中でないなら、ＣＡＤプロセス終了 
    Private Function Cad_Pro_Msg_Ctl() As Integer
        On Error GoTo ErrTp
        ' An empty CADName means there is no CAD target, so EndProcess is skipped.
        If CadParameters.CADName <> "" Then '制御ＣＡＤ対象がある場合
            EndProcess()
        End If

        '-----現在ブックが制御ブックなら処理中ならセルにコメント表示----------
        If runapp.xldoc <> -9 Then
            ' XL_sheet_mvchk is called only for its effect on the active book; its result is
            ' discarded.
            Dim dmymv As Integer = XL_sheet_mvchk(xlapp)
        End If
        ' The enabled items are recomputed after the CAD process has been ended.
        Main_Menu_Ctrl()
        If Lb_Msg.Visible Then Lb_Msg.Visible = False : EndFlg = -9
        ' 9 reports success; a runtime error in any step above jumps to ErrTp and returns -9,
        ' which the popup handlers turn into an error message.
        Return 9
ErrTp:
        Return -9
    End Function

    ''' <summary>
    ''' The three angle items act as a radio group: each click checks one item, clears the other two
    ''' and stores the angle in CadParameters.文字角, which Main_Menu_Ctrl reads back to restore the
    ''' checks on every refresh.
    ''' </summary>
    Private Sub M_Dsp_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DspAngle0Item.Click
        DspAngle0Item.Checked = True
        DspAngle45Item.Checked = False
        DspAngle90Item.Checked = False
        CadParameters.文字角 = 0
    End Sub
    Private Sub M_Dsp_45_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DspAngle45Item.Click
        DspAngle0Item.Checked = False
        DspAngle45Item.Checked = True
        DspAngle90Item.Checked = False
        CadParameters.文字角 = 45
    End Sub
    Private Sub M_Dsp_90_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DspAngle90Item.Click
        DspAngle0Item.Checked = False
        DspAngle45Item.Checked = False
        DspAngle90Item.Checked = True
        CadParameters.文字角 = 90
    End Sub
    ''' <summary>
    ''' Recomputes the Enabled state of every item from scratch: all items are disabled first, then
    ''' exactly one branch enables a set chosen from the runapp flags. Example: Excel running with a
    ''' book open but the CAD flags not both 9 takes the last branch, which enables the sheet tools
    ''' and the CAD open items but none of the height or coordinate calculations.
    ''' </summary>
    Private Sub Main_Menu_Ctrl()
        Dim syoxlidx As Integer

        On Error GoTo ErrTp

        With Me
            .xl_get_new.Enabled = False
            .xl_get_old.Enabled = False
            .xl_make_sheet.Enabled = False
            .xl_make_Line_sheet.Enabled = False
            .xl_add_kansu.Enabled = False
            .xl_Ctrl_sheet.Enabled = False
            .xl_Stn_Search.Enabled = False
            .menu_csv_in.Enabled = False
            .ComData.Enabled = False
            .xl_Z_conv.Enabled = False
            .xl_sima.Enabled = False
            .xl_J_conv.Enabled = False
            .xl_J_conv_Range.Enabled = False
            .cad_dra_new.Enabled = False
            .cad_dra_old.Enabled = False
            .CAD_opn.Enabled = False
            .CadDrawMarkItem.Enabled = False
            .CAD_sz_get.Enabled = False
            .CAD_Slen_Draw.Enabled = False
            .CAD_LC_Draw.Enabled = False
            .CAD_JD_Out.Enabled = False
            .CAD_DM_Out.Enabled = False

            .M_Calc_He_New.Enabled = False
            .M_Calc_He_NewC.Enabled = False
            .M_Calc_He.Enabled = False
            .M_Calc_1標高.Enabled = False
            .M_Calc_2標高.Enabled = False
            .M_Calc_3標高.Enabled = False
            .M_Calc_3Ver.Enabled = False

            .M_Calc_1座標.Enabled = False
            .M_Calc_新点.Enabled = False
            .M_Calc_D座標.Enabled = False '座標取得確認付

            .M_Calc_路線計算.Enabled = False

            .PartsShowSheetItem.Enabled = False
            .Parts_配置.Enabled = False
            .Parts_削除.Enabled = False
            .Parts_拾い込み.Enabled = False
            .PartsValueCountItem.Enabled = False
            .Parts_TextGet.Enabled = False
            .Parts_TextOut.Enabled = False

            .Parts_部品作表.Enabled = False

            .HelpMenuButton.Enabled = False '測点ボタン

            ' The branches are tested in order, so the CAD test is reached only when Excel runs
            ' and a book is open; the first two branches enable just the two open items and clear
            ' the task's new-station text.
            If runapp.xlapp = -9 Then '-----エクセルが動いていない---------------
                .xl_get_new.Enabled = True
                .xl_get_old.Enabled = True
                SftLocal(NowTask)(0).sten = "" '新規測点無し
            ElseIf runapp.xldoc = -9 Then '-----Excel　動いているがブックオープンしていない
                .xl_get_new.Enabled = True
                .xl_get_old.Enabled = True
                SftLocal(NowTask)(0).sten = "" '新規測点無し
            ElseIf runapp.cdapp = 9 And runapp.cddoc = 9 Then '-----CAD動いていてブックオープン----
                ' With CAD and its document both flagged 9, the sheet, drawing, calculation and
                ' parts items are enabled, except cad_dra_new and CAD_opn, which stay disabled
                ' here.
                .xl_make_sheet.Enabled = True
                .xl_make_Line_sheet.Enabled = True
                .xl_add_kansu.Enabled = True
                .xl_Ctrl_sheet.Enabled = True
                .xl_Stn_Search.Enabled = True
                .menu_csv_in.Enabled = True
                .ComData.Enabled = True
                .xl_Z_conv.Enabled = True
                .xl_sima.Enabled = True
                .xl_J_conv.Enabled = True
                .xl_J_conv_Range.Enabled = True

                .cad_dra_old.Enabled = True
                .CadDrawMarkItem.Enabled = True
                .CAD_sz_get.Enabled = True

                .CAD_Slen_Draw.Enabled = True
                .CAD_LC_Draw.Enabled = True

                .M_Calc_He_New.Enabled = True
                .M_Calc_He_NewC.Enabled = True
                .M_Calc_1標高.Enabled = True
                .M_Calc_2標高.Enabled = True
                .M_Calc_3標高.Enabled = True

                .M_Calc_1座標.Enabled = True
                .M_Calc_新点.Enabled = True
                .M_Calc_路線計算.Enabled = True

                .PartsShowSheetItem.Enabled = True
                .Parts_配置.Enabled = True
                .Parts_削除.Enabled = True
                .Parts_拾い込み.Enabled = True
                .PartsValueCountItem.Enabled = True
                .Parts_TextGet.Enabled = True
                .Parts_TextOut.Enabled = True

                .Parts_部品作表.Enabled = True

                ' SheetChk gives -9 when the active sheet is not a data sheet; otherwise
                ' SftMenColor invokes Sft_Set_Ctl for it, and the value it returns is not used.
                syoxlidx = SheetChk()  '連続摂津ﾒﾆｭｰ用にコントロールシート検索&更新
                If syoxlidx <> -9 Then
                    Dim Genin As Integer = SftMenColor(syoxlidx)
                End If

                ' These six items are enabled only in the CAD branch and only when FullFLg is 一時停止
                ' or Temp.
                If FullFLg = 定数.一時停止 Or FullFLg = 定数.Temp Then '------一時停止追加----
                    .M_Calc_He.Enabled = True
                    .M_Calc_3Ver.Enabled = True
                    .CAD_JD_Out.Enabled = True
                    .CAD_DM_Out.Enabled = True
                    .M_Calc_D座標.Enabled = True
                    .HelpMenuButton.Enabled = True
                End If
            Else '-----------cad立ち上がっていなかったら-------------
                ' Taken when a book is open but the CAD flags are not both 9; from the calculation
                ' and parts menus only route calculation and the parts sheet item are enabled.
                .xl_make_sheet.Enabled = True
                .xl_make_Line_sheet.Enabled = True
                .xl_add_kansu.Enabled = True
                .xl_Ctrl_sheet.Enabled = True
                .xl_Stn_Search.Enabled = True
                .menu_csv_in.Enabled = True
                .ComData.Enabled = True
                .xl_Z_conv.Enabled = True
                .xl_sima.Enabled = True
                .xl_J_conv.Enabled = True
                .xl_J_conv_Range.Enabled = True

                .cad_dra_new.Enabled = True
                .cad_dra_old.Enabled = True
                .CAD_opn.Enabled = True

                .M_Calc_路線計算.Enabled = True

                .PartsShowSheetItem.Enabled = True

                SftLocal(NowTask)(0).sten = "" '新規測点無し
            End If

            '------CAD設定チェックON/OFF-----------
            Select Case CadParameters.測点描画
                ' Only -10, -15 and 15 change the three point-drawing checks; any other value
                ' leaves them as they were.
                Case -10
                    .cad_p_sk_ZON.Checked = False
                    .cad_p_sk_ZOF.Checked = False
                    .cad_p_sk_OFF.Checked = True
                Case -15
                    .cad_p_sk_ZOF.Checked = True
                    .cad_p_sk_ZON.Checked = False
                    .cad_p_sk_OFF.Checked = False
                Case 15
                    .cad_p_sk_ZOF.Checked = False
                    .cad_p_sk_ZON.Checked = True
                    .cad_p_sk_OFF.Checked = False
            End Select

            ' Any value other than -10 counts as lines on.
            If CadParameters.線描画 = -10 Then
                .cad_p_lin_ON.Checked = False
                .cad_p_lin_OFF.Checked = True
            Else
                .cad_p_lin_ON.Checked = True
                .cad_p_lin_OFF.Checked = False
            End If

            ' An angle other than 0, 45 or 90 leaves the three angle checks unchanged.
            Select Case CadParameters.文字角
                Case 0
                    .DspAngle0Item.Checked = True
                    .DspAngle45Item.Checked = False
                    .DspAngle90Item.Checked = False
                Case 45
                    .DspAngle0Item.Checked = False
                    .DspAngle45Item.Checked = True
                    .DspAngle90Item.Checked = False
                Case 90
                    .DspAngle0Item.Checked = False
                    .DspAngle45Item.Checked = False
                    .DspAngle90Item.Checked = True
            End Select

            ' A 座標系 of 2 checks the search item; every other value checks the calc item.
            If CadParameters.座標系 = 2 Then
                .CadPointCalcItem.Checked = False
                .CadPointSearchItem.Checked = True
            Else
                .CadPointCalcItem.Checked = True
                .CadPointSearchItem.Checked = False
            End If

        End With
        ' While a read is in progress, the Enabled states above are already set, but the sheet
        ' sync, the title and the menu visibility in Eldatec2_Mini_Ctrl are not refreshed.
        If XlReadThread = XlRead.処理中 Then Exit Sub

        Public_Timer_Msg.Label = Msg_Label_Get()
        '-----現在ブックが制御ブックならコントロールシートの内容表示  左上座標及びスケールのセット--
        If runapp.xldoc = 9 Then
            ' The active sheet's index is read and the COM reference released at once, so only an
            ' integer is handed to Sft_Set_Ctl.
            Dim xlct As Excel.Worksheet = CType(xlapp.ActiveSheet, Excel.Worksheet)
            syoxlidx = xlct.Index
            Marshal.ReleaseComObject(CObj(xlct))
            ' Sft_Set_Ctl works on the form's controls, so a call from another thread is
            ' marshalled to the UI thread with Invoke.
            If Me.InvokeRequired = True Then
                Dim Ddeleg As New Sft_Set_Delegate(AddressOf Sft_Set_Ctl)
                Me.Invoke(Ddeleg, (New Object() {syoxlidx, xlapp}))
            Else
                Call Sft_Set_Ctl(syoxlidx, xlapp)
            End If
        Else
            If Me.InvokeRequired = True Then
                Dim Ddeleg As New Sft_Set_Delegate(AddressOf Sft_Set_Ctl)
                ' Without an open book, Operation.NG is passed in place of a sheet index.
                Me.Invoke(Ddeleg, (New Object() {Operation.NG, xlapp}))
            Else
                Call Sft_Set_Ctl(Operation.NG, xlapp)
            End If
        End If

        ' The title set here is the text that xlapp_NewWorkbook and xlapp_WorkbookOpen pass to
        ' FindWindow to bring this form forward. If exeName is shorter than 5 characters,
        ' Substring throws, control jumps to ErrTp, and Eldatec2_Mini_Ctrl is skipped.
        Me.Text = exeName.Substring(0, 5) & " " & SetVerTex(FullFLg)
        Call Eldatec2_Mini_Ctrl()

        Exit Sub
' Errors end the method silently, leaving whatever Enabled and Checked states were already set.
ErrTp:
    End Sub
    ''' <summary>
    ''' The control sheet: the active sheet when the index marks it as a data sheet, else -9.
    ''' </summary>
    Private Function SheetChk() As Integer
        ' -9 is the default, so an exception from the COM calls or the XLIdx lookup also yields
        ' -9.
        SheetChk = -9
        Try
            Dim xlct As Excel.Worksheet = CType(xlapp.ActiveSheet, Excel.Worksheet)
            ' The sheet counts as the control sheet only when ctrl(1) of its XLIdx entry equals
            ' SheetType.ZData; otherwise -9 stays.
            If XLIdx(xlct.Index).ctrl(1) = SheetType.ZData Then SheetChk = xlct.Index
            Marshal.ReleaseComObject(CObj(xlct))
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Recolours the header button for the control sheet and gives back the plane it shows.
    ''' </summary>
    Private Function SftMenColor(ByVal XLIndex As Integer) As Integer
        ' The call always goes through Invoke, which runs synchronously, so OperationHelpMenu is
        ' read after Sft_Set_Ctl has finished.
        Me.Invoke(New Sft_Set_Delegate(AddressOf Sft_Set_Ctl), New Object() {XLIndex, xlapp})
        Return OperationHelpMenu
    End Function
    Private Sub ClipBoardSV()
        Try
            ' A failure to read the clipboard is swallowed and leaves ClipBoardData unchanged.
            ClipBoardData = Clipboard.GetDataObject()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Main_Menu_Asist()
        ' Only acts when no book is open: with xlHld at -100 the full refresh runs and then both
        ' open items are disabled again, overriding what Main_Menu_Ctrl enabled; with any other
        ' xlHld they are enabled. With a book open nothing changes.
        If runapp.xldoc = -9 Then '-----エクセルブックがオープンしていない---------------
            If runapp.xlHld = -100 Then
                Main_Menu_Ctrl()
                xl_get_new.Enabled = False
                xl_get_old.Enabled = False
            Else
                xl_get_new.Enabled = True
                xl_get_old.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Signature of Parts_作表_Menu_Ctrl, for calls through Invoke.
    ''' </summary>
    Private Delegate Sub Parts_作表_Menu_Ctrl_Delegate(ByVal ONOFF As Integer)
    Private Sub Parts_作表_Menu_Ctrl(ByVal ONOFF As Integer)
        Try
            With Me
                ' -9 disables all five top menus; any other value enables them.
                If ONOFF = -9 Then
                    .ﾌｧｲﾙ.Enabled = False
                    .cadpropa.Enabled = False
                    .cad_draw.Enabled = False
                    .M_Calc.Enabled = False
                    .Parts.Enabled = False
                Else
                    .ﾌｧｲﾙ.Enabled = True
                    .cadpropa.Enabled = True
                    .cad_draw.Enabled = True
                    .M_Calc.Enabled = True
                    .Parts.Enabled = True
                End If
            End With
        Catch ex As Exception
            Msg_Box(Lb_Msg, ex.Message & "Parts_作表_Menu_Ctrl", 1)
        End Try

    End Sub

    'トップメニュー縮小版への移行
    Private Sub Eldatec2_Mini_Ctrl()
        Dim ixcntr As Integer
        Try
            ' Each of the four top menus is walked in turn: an item is visible exactly when it is
            ' enabled and is not a "-" separator, so what the user sees follows the Enabled states
            ' set by Main_Menu_Ctrl.
            ixcntr = ﾌｧｲﾙ.MenuItems.Count
            With ﾌｧｲﾙ
                Dim ix As Integer
                For ix = 0 To ixcntr - 1
                    If .MenuItems(ix).Enabled = False Or .MenuItems(ix).Text = "-" Then
                        .MenuItems(ix).Visible = False
                    Else
                        .MenuItems(ix).Visible = True
                    End If
                Next ix
            End With
            '----2-------
            ixcntr = cad_draw.MenuItems.Count
            With cad_draw
                Dim ix As Integer
                For ix = 0 To ixcntr - 1
                    If .MenuItems(ix).Enabled = False Or .MenuItems(ix).Text = "-" Then
                        .MenuItems(ix).Visible = False
                    Else
                        .MenuItems(ix).Visible = True
                    End If
                Next ix
            End With
            '----3-------
            ixcntr = M_Calc.MenuItems.Count
            With M_Calc
                Dim ix As Integer
                For ix = 0 To ixcntr - 1
                    If .MenuItems(ix).Enabled = False Or .MenuItems(ix).Text = "-" Then
                        .MenuItems(ix).Visible = False
                    Else
                        .MenuItems(ix).Visible = True
                    End If
                Next ix
            End With
            '----4-------
            ixcntr = Parts.MenuItems.Count
            With Parts
                Dim ix As Integer
                For ix = 0 To ixcntr - 1
                    If .MenuItems(ix).Enabled = False Or .MenuItems(ix).Text = "-" Then
                        .MenuItems(ix).Visible = False
                    Else
                        .MenuItems(ix).Visible = True
                    End If
                Next ix
            End With
            '----6-------
            With M_Help
                ' Help items 0, 2 and 3 are hidden on every call; a Help menu with fewer than four
                ' items throws, and the message box reports it.
                .MenuItems(0).Visible = False
                .MenuItems(2).Visible = False
                .MenuItems(3).Visible = False
            End With

        Catch ex As Exception
            MsgBox(ex.Message & " Eldatec2_Mini_Ctrl")
        End Try
    End Sub

    '制御ＢＯＯＫブルの着脱にて画面更新のオン・オフ...イベントスレッドからの呼び出し
    Private Sub ExlEvnt_ONF_Ope(ByVal EvSw As Boolean)
        ' With no Excel object it returns before touching IntStep; True turns screen updating on
        ' and sets IntStep to 100, False turns it off and sets -100.
        If xlapp Is Nothing Then Exit Sub
        Try
            If EvSw = True Then
                xlapp.ScreenUpdating = True
                IntStep = 100
            Else
                xlapp.ScreenUpdating = False
                IntStep = -100
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " ExlEvnt_ONF_Ope")
        End Try
    End Sub

    '終了処理に進む
    Private Function Exl_End() As Integer
        ' Drops the cached cell and menu state, waits WaitTime milliseconds, drops xlapp and
        ' forces a garbage collection; no value is assigned, so callers receive 0.
        XL_Cell_Data = Nothing
        menustate = Nothing
        toolstate = Nothing
        System.Threading.Thread.Sleep(WaitTime)
        Try
            If xlapp Is Nothing = False Then
                xlapp = Nothing '-----エクセル終了--
            End If
        Catch ex As Exception

        End Try
        GC.Collect()
    End Function
    Private Sub xlapp_WorkbookDeactivate(ByVal Wb As Excel.Workbook) Handles xlapp.WorkbookDeactivate 'デリゲートの引数名合せ 
        Dim lngret As Long
        Dim nullstr As String = Nothing
        Dim HwndTmp As IntPtr
        ' FindWindow is given Nothing as class name, so it matches Excel's main window by caption
        ' alone.
        HwndTmp = FindWindow(nullstr, xlapp.Caption)
        lngret = SetForegroundWindow(HwndTmp)
        'udp20071030
        Try
            Dim Books As Excel.Workbooks = xlapp.Workbooks
            Dim cntr As Integer = Books.Count
            Marshal.ReleaseComObject(CObj(Books))
            ' With fewer than two books Excel is quit; a failed quit shows a message box but does
            ' not stop the reset below.
            If cntr < 2 Then
                xlapp.Quit()
            End If
        Catch ex As Exception
            MsgBox("quit error")
        Finally
        End Try

        ' The flags are cleared whether or not the quit succeeded, so Main_Menu_Ctrl below takes
        ' its no-Excel branch and enables only the open items.
        runapp.xldoc = -9
        runapp.xlapp = -9
        runapp.xlHld = -9
        LocalAreaSetFlg = False '--20090116追加  値外し
        Call Wrt_Sft_Data()
        Call Main_Menu_Ctrl()
        ' After the book thread is told to end, XlsCheckFlag and XlsTimer resume the periodic
        ' Excel check.
        Force_EndXLS() 'udp20071030 XLスレッド終了設定 
        XlsCheckFlag = True 'udp20071130
        XlsTimer.Start() 'udp20071211
        Try
            If Wb Is Nothing = False Then
                Marshal.ReleaseComObject(CObj(Wb))
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub xlapp_NewWorkbook(ByVal Wb As Excel.Workbook) Handles xlapp.NewWorkbook
        Dim rtnHwnd As Long, lngret As Long
        On Error GoTo Err
        ' A book opened while one is already attached detaches the current one: flags cleared,
        ' menus rebuilt, a message shown, this form brought forward, topmost turned off, and timer
        ' start and Excel events suppressed. With no attached book, only TimerGoFlg is set.
        If runapp.xldoc = 9 Then '-----ブックオープン中
            runapp.xldoc = -9
            runapp.xlapp = -9
            Call Main_Menu_Ctrl()
            Force_EndXLS() 'udp20071030 XLスレッド終了設定 
            Msg_Box(Lb_Msg, "ガブガブでは同時に２つのBOOKを操作できません。" & vbCrLf & "ガブガブと作業中のBOOKを切り離しました。OK?", 0)
            Dim nullstr As String = Nothing
            Dim fmname As String = Me.Text
            ' Me.Text was just set by Main_Menu_Ctrl, so FindWindow finds this form by its own
            ' title.
            Dim HwndTmp As IntPtr = FindWindow(nullstr, fmname)
            rtnHwnd = HwndTmp
            lngret = SetForegroundWindow(HwndTmp)
            ' IsIconic is nonzero for a minimised window, which OpenIcon then restores.
            lngret = IsIconic(HwndTmp)
            If lngret Then
                lngret = OpenIcon(HwndTmp)
            End If

            If RB_最前面表示.Checked = True Then RB_最前面表示.Checked = False
            If TopMost Then Me.TopMost = False
            TimerGoFlg = False 'through选択時の次BOOKアクティブでタイマーON抑止
            ExcelEventsSuppressed = True
            ' Wb is released only in the detach branch; in the other branch it is left untouched.
            If Wb Is Nothing = False Then
                Marshal.ReleaseComObject(CObj(Wb))
            End If
        Else
            TimerGoFlg = True
        End If
        Exit Sub
Err:
        Msg_Box(Lb_Msg, "Error xlapp_NewWorkbook(Eldatec2)", 1)
    End Sub
    Private Sub xlapp_WorkbookOpen(ByVal Wb As Excel.Workbook) Handles xlapp.WorkbookOpen
        Dim rtnHwnd As Long, lngret As Long
        On Error GoTo Err
        ' Same detach logic as xlapp_NewWorkbook, except that Wb is released before the timer and
        ' event flags are set.
        If runapp.xldoc = 9 Then '-----ブックオープン中
            runapp.xldoc = -9
            runapp.xlapp = -9
            Call Main_Menu_Ctrl()
            Force_EndXLS() 'udp20071030 XLスレッド終了設定 
            Msg_Box(Lb_Msg, "ガブガブでは同時に２つのBOOKを操作できません。" & vbCrLf & "ガブガブと作業中のBOOKを切り離しました。OK?", 0)
            Dim nullstr As String = Nothing
            Dim fmname As String = Me.Text
            Dim HwndTmp As IntPtr = FindWindow(nullstr, fmname)
            rtnHwnd = HwndTmp
            lngret = SetForegroundWindow(HwndTmp)
            lngret = IsIconic(HwndTmp)
            If lngret Then
                lngret = OpenIcon(HwndTmp)
            End If

            If RB_最前面表示.Checked = True Then RB_最前面表示.Checked = False
            If TopMost Then Me.TopMost = False
            If Wb Is Nothing = False Then
                Marshal.ReleaseComObject(CObj(Wb))
            End If
            TimerGoFlg = False 'through選択時の次BOOKアクティブでタイマーON抑止
            ExcelEventsSuppressed = True
        Else
            TimerGoFlg = True
        End If

        Exit Sub
Err:
        Msg_Box(Lb_Msg, "Error xlapp_WorkbookOpen(Eldatec2)", 1)
    End Sub
    Private Sub xl_get_old_Click(ByVal sender As Object, _
                         ByVal e As System.EventArgs) Handles xl_get_old.Click

        On Error GoTo ErrTp

        ' XlsCheckFlag is cleared before opening and set back only on success, so a failed open
        ' leaves the periodic check off.
        XlsCheckFlag = False 'udp20071211
        ' xl_get_old passes -10 to XLS_open and xl_get_new passes 10; a result of -9 leaves every
        ' flag as it was.
        If XLS_open(Me, -10, xlapp) <> -9 Then
            ' Unlike xl_get_new_Click, the book flag is set only when runapp.xlapp is 9 after the
            ' open.
            If runapp.xlapp = 9 Then '-----エクセル動いている---------------
                runapp.xldoc = 9
                ' The clipboard is saved before xl_open and XLS_GetProcess run, and the menus are
                ' rebuilt only once the book flag is 9.
                ClipBoardSV() 'クリップボードを保存
                xl_open(xlapp)
                XLS_GetProcess()
                Call Main_Menu_Ctrl()
                XlsCheckFlag = True 'udp20071211
                ' TimerGoFlg and ExcelEventsSuppressed undo what the workbook open and new
                ' handlers set when they detached a book.
                TimerGoFlg = True 'udp20080221
                ExcelEventsSuppressed = False
            End If
        End If
        Exit Sub
ErrTp:
        ' A message already placed in JmpErrMsg by a callee is kept; only an empty one is replaced
        ' with this handler's text, and the number is forced to 1.
        If JmpErrMsg.ErrMsg = "" Then JmpErrMsg.ErrMsg = "Error xl_get_old_Click(Eldatec2)"
        JmpErrMsg.ErrNo = 1
        Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
    End Sub

    Private Sub xl_get_new_Click(ByVal sender As Object, _
                         ByVal e As System.EventArgs) Handles xl_get_new.Click

        On Error GoTo ErrTp
        XlsCheckFlag = False 'udp20071211
        ' A result of -9 from XLS_open skips everything, leaving XlsCheckFlag False.
        If XLS_open(Me, 10, xlapp) <> -9 Then
            runapp.xldoc = 9
            ClipBoardSV()
            xl_open(xlapp)

            XLS_GetProcess()
            Call Main_Menu_Ctrl()
            XlsCheckFlag = True 'udp20071211
            TimerGoFlg = True 'udp20080221
            ExcelEventsSuppressed = False
        End If
        Exit Sub
ErrTp:
        ' A message already placed in JmpErrMsg by a callee is kept; only an empty one is
        ' replaced, and the number is forced to 1.
        If JmpErrMsg.ErrMsg = "" Then JmpErrMsg.ErrMsg = "Error xl_get_new_Click(Eldatec2)"
        JmpErrMsg.ErrNo = 1
        Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
    End Sub

    Private Sub xl_make_sheet_Click(ByVal sender As Object, _
                            ByVal e As System.EventArgs) Handles xl_make_sheet.Click
        Try
            ' The sheet is created and its functions written before the index is added, so
            ' XLS_idx_add sees the new sheet.
            Call ExlSht_Make(Nothing)
            Call ExlKmK_Write(xlapp, -999) '関数入力
            ' Excel event handling is switched off while the index is built and switched back on
            ' below, also when an exception occurs.
            ExlEvnt_ONF(False)
            Public_Timer_Msg.Label = Msg_Label_Get()

            DeleTimerON = AddressOf Idx_Make_Timer_ON
            DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
            ' XLS_idx_add receives the timer delegates assigned just above.
            XLS_idx_add(DeleTimerON, DeleTimerOFF, xlapp)

            '------ｼｰﾄ名変更がﾓｰﾄﾞレスなので、ここで保存　全シート処理できる
            Call Wrt_Sft_Data()
            ExlEvnt_ONF(True)

            Exit Sub
        Catch ex As Exception
            ExlEvnt_ONF(True)
            ' A message already set by a callee is kept together with its number; the exception
            ' text is placed before it.
            If JmpErrMsg.ErrMsg = "" Then
                JmpErrMsg.ErrMsg = " xl_make_sheet_Click"
                JmpErrMsg.ErrNo = 1
            End If
            Msg_Box(Lb_Msg, ex.Message & JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        End Try

    End Sub
    Private Sub xl_make_Line_sheet_Click(ByVal sender As Object, _
                             ByVal e As System.EventArgs) Handles xl_make_Line_sheet.Click
        Dim ErrMsg As String

        Try
            DeleTimerON = AddressOf Idx_Make_Timer_ON
            DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
            ErrMsg = Nothing
            ' Make_Line_Sheet gets the same timer delegates as the index build; once it returns,
            ' the data are saved and Excel events are switched on.
            Make_Line_Sheet(Me, xlapp, Nothing, ErrMsg, DeleTimerON, DeleTimerOFF)

            '------ｼｰﾄ名変更がﾓｰﾄﾞレスなので、ここで保存　全シート処理できる
            Call Wrt_Sft_Data()
            ExlEvnt_ONF(True)

            Exit Sub
        Catch ex As Exception
            ' The error text comes from the exception alone; JmpErrMsg is not consulted here.
            Msg_Box(Lb_Msg, ex.Message & " xl_make_Line_sheet_Click", 1)
        End Try

    End Sub
End Class
