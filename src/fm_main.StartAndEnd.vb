' Starts, runs and shuts down the main menu form. On load it allows only one running instance of
' the executable, initialises shared state, sets up the Excel watch timer and wires up the
' delegates that other code calls back through. Closing the form is always cancelled. When CAD or
' Excel is running, an exit message appears in Lb_Msg: a left click on that label confirms and a
' right click cancels. End_Ope then saves settings, kills leftover CAD processes, starts XlsTimer
' and disposes the form. Each activation disposes the sub form recorded in OperationNo and
' refreshes the menu, while Force_End and Force_EndXLS instead call that sub form's D_Activate.
Option Explicit On


Imports System.Runtime.InteropServices.Marshal
Imports System.Reflection
Imports System.Math
Imports System.Data.OleDb

Partial Public Class fm_main

    Inherits CommonForm

    Private Sub fm_main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim xx As Integer
        Dim stArrayFileName() As String

        Try
            ' exeName is split on dots and its first part is used as the process name, so
            ' "menu.exe" gives "menu".
            stArrayFileName = exeName.Split("."c)
            xx = 0
            AllProcess = System.Diagnostics.Process.GetProcessesByName(stArrayFileName(0))
            xx = 1
            'ゴブ２起動処理
            Dim kai As Integer = 0
            ' GetProcessesByName also returns this process, so the first match is only counted. A
            ' second match means another instance is already running, and this one then disposes
            ' its form and ends.
            For i As Integer = 0 To AllProcess.Length - 1 'プロセスの数だけ繰り返す
                '実行ファイル名と一致するときは、EldatecMenu起動処理とする
                If AllProcess(i).ProcessName = stArrayFileName(0) Then
                    If kai > 0 Then
                        Me.Dispose()
                        End
                    End If
                    kai += 1
                End If
            Next
            変数設定()                 'ﾜｰｸ変数初期設定
            EndProcess()               'EXCEL受け渡し格納領域初期設定・アクティブなEXCELプロセスすべて強制終了
            Main_Menu_Ctrl()           'メニューコントロール

            Ver3_Set_ExEProp()

            ' Precision is set to 1 / 1000000, that is 0.000001.
            CadParameters.精度 = 1 / 1000000
            CadParameters.PricChk = False
            XlsCheckFlag = False
            With Me
                IntStep = 100       '目標ステップ数
                HelpProcess = Nothing   'ヘルプ起動用
                StaEndLabel = .Lb_Timer  '計測用ラベル
                .Lb_Timer.Visible = False
                .Lb_Msg.Visible = False
            End With
            ' SynchronizingObject = Me makes Elapsed run Xls_KillTimer on the form's UI thread
            ' rather than on a thread-pool thread. The timer is created stopped, and in this file
            ' only End_Ope starts it.
            XlsTimer = New System.Timers.Timer
            AddHandler XlsTimer.Elapsed, AddressOf Xls_KillTimer
            XlsTimer.SynchronizingObject = Me
            XlsTimer.Interval = XlsChkTime
            XlsTimer.Stop()            'タイマー停止
            XLSID = -9                 '初期ID    
            XLS_KillProcess(XLSID)     'EXCEL強制終了
            ' Start_Set runs last, so layout and delegates are set only after all the shared state
            ' above is initialised.
            Start_Set()
        Catch ex As Exception
            ' Any failure during load shows the message and then ends the whole program.
            MsgBox("Error fm_main_Load" & vbCrLf & ex.Message)
            End
        End Try
    End Sub

    Private Sub Start_Set()
        Dim no As System.Drawing.Point
        Try
            'メニュー本体の高さ
            Me.Height = 80
            Dim st As Integer
            With Me.RB_最前面表示
                ' The height is fixed at 80 first, so both controls get CInt(80 / 2.7) =
                ' CInt(29.63) = 30 pixels.
                st = CInt(Me.Height / 2.7)
                .Height = st
                no = New System.Drawing.Point
                '最前面表示スタート位置
                no.X = Me.Lb_Msg.Location.X + 2
                no.Y = Me.Lb_Msg.Location.Y
                .Location = no
            End With
            With Me.HelpMenuButton
                st = CInt(Me.Height / 2.7)
                .Height = st
                no = New System.Drawing.Point
                '最前面表示スタート位置
                no.X = Me.RB_最前面表示.Location.X + Me.RB_最前面表示.Size.Width + 2
                no.Y = Me.Lb_Msg.Location.Y
                .Location = no
            End With

            ' These delegates let other forms and threads reach these fm_main routines.
            ' Write_Sft_Data and DeleWrtSftData both point to Wrt_Sft_Data.
            ExlEvnt_ONF = AddressOf ExlEvnt_ONF_Ope         'エクセルのイベント発生時処理ON/OFFデリゲート
            Write_Sft_Data = AddressOf Wrt_Sft_Data         'エクセルシートへのデータ書込デリゲート
            ExlSheetDsp = AddressOf ActivateSheetById          'エクセルシートの表示処理デリゲート
            ExlNewSheetMake = AddressOf ExlSht_Make         'エクセルシートの作成処理デリゲート
            DeleOpenReadMsg = AddressOf Msg_Box             'メッセージ出力デリゲート
            DeleWrtSftData = AddressOf Wrt_Sft_Data         '測点シートへの書込処理
            ' DeleFormActivate lets other code run fm_main_Activated's sub-form cleanup directly.
            DeleFormActivate = AddressOf fm_main_Activated

            LocalAreaSetFlg = False
        Catch ex As Exception
            ' Errors here are only reported in Lb_Msg, and loading carries on.
            Msg_Box(Lb_Msg, ex.Message & " Start_Set", 1)
        End Try
    End Sub

    Private Sub fm_main_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        On Error GoTo err1
        e.Cancel = True                        'GN2での終了時にはキャンセル
        ' If runapp.cdapp and runapp.xldoc are both -9, End_Ope ends at once with EndFlg -100.
        ' Otherwise EndFlg becomes 9 and the exit message is shown, leaving the decision to the
        ' Lb_Msg click handlers.
        If runapp.cdapp = -9 And runapp.xldoc = -9 Then
            EndFlg = -100
            End_Ope()
            Exit Sub
        End If
        EndFlg = 9
        End_Message_Set()
        Msg_Box(Me.Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        Exit Sub
err1:
        Msg_Box(Me.Lb_Msg, "Error fm_main_Closing(Eldatec2)", 1)
    End Sub

    ''' <summary>
    ''' The Closed handler also runs End_Ope.
    ''' </summary>
    Private Sub fm_main_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        End_Ope()
    End Sub

    'メニュー終了処理
    Private Sub M_End_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_End.Click
        ' Applies the same two outcomes as fm_main_Closing, keyed on runapp.cdapp and runapp.xldoc
        ' both being -9.
        If runapp.cdapp = -9 And runapp.xldoc = -9 Then
            EndFlg = -100
            End_Ope()
        Else
            EndFlg = 9
            End_Message_Set()
            Msg_Box(Me.Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        End If

    End Sub

    Private Sub Lb_Msg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        ' Clicks are ignored while runapp.xlHld is -100 or Public_Timer_Msg.Msg is non-empty, so
        ' the exit message cannot be confirmed at those times.
        If runapp.xlHld = -100 Then Exit Sub
        If Public_Timer_Msg.Msg <> "" Then Exit Sub
        Lb_Msg.Visible = False
        ' A left click on the exit message confirms it: the menu ends and leaves CAD and Excel
        ' running.
        If EndFlg = 9 Then
            EndFlg = -100
            End_Ope()
        End If
    End Sub

    Private Sub Lb_Msg_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Lb_Msg.MouseDown
        ' A right click cancels the exit message; the Click that follows then finds EndFlg -9.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Lb_Msg.Visible = False
            EndFlg = -9
        End If
    End Sub

    Private Sub fm_main_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' The Thread_Dsp_Msg delegate is reassigned each time the form becomes visible; hiding the
        ' form leaves it unchanged.
        If Me.Visible = True Then
            Thread_Dsp_Msg = AddressOf Thread_Dsp_Msg_Ope
        End If
    End Sub

    ''' <summary>
    ''' Picks one of three messages depending on which of cdapp and xldoc is 9: both, CAD only, or
    ''' Excel only. Each message says that program will not be closed, asks the user to save before
    ''' continuing, and says right click cancels. If neither flag is 9, ErrMsg keeps its earlier
    ''' text, and ErrNo is reset to 0 in every case.
    ''' </summary>
    Private Sub End_Message_Set() '終了メッセージセット
        On Error GoTo err2
        If runapp.cdapp = 9 Then '立ち上がっていれば
            If runapp.xldoc = 9 Then
                JmpErrMsg.ErrMsg = "図脳RAPID、エクセルは終了しません。作業を続ける場合は、" & vbCrLf & "一度保存してから作業を継続してください。ｷｬﾝｾﾙは右ｸﾘｯｸ"
            Else
                JmpErrMsg.ErrMsg = "図脳RAPIDは終了しません。作業を続ける場合は、" & vbCrLf & "一度保存してから作業を継続してください。ｷｬﾝｾﾙは右ｸﾘｯｸ"
            End If
        ElseIf runapp.xldoc = 9 Then
            JmpErrMsg.ErrMsg = "エクセルは終了しません。作業を続ける場合は、" & vbCrLf & "一度保存してから作業を継続してください。ｷｬﾝｾﾙは右ｸﾘｯｸ"
        End If
        JmpErrMsg.ErrNo = 0
        Exit Sub
err2:
        Msg_Box(Me.Lb_Msg, "Error End_Message_Set(Eldatec2)", 1)

    End Sub

    '終了処理
    Private Sub End_Ope()
        On Error GoTo err1

        ' Removing exeName from the executable's full path leaves its folder, and PrPFile is
        ' appended to that.
        Dim s1 As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        Dim outf1 As String = s1.Replace(exeName, "")
        Dim stfilename As String = String.Concat(outf1, PrPFile)
        Dim IniEndFlg As Boolean = False

        ' The settings are saved first, so they persist even if a later step jumps to err1.
        My.Settings.ExEProp = PrP_String() '拡張プロパティセット
        My.Settings.Save()      '保存
        Dim stp As Integer = 0
        ' Processes named CADName are killed only when both the CAD application and the CAD
        ' document flags are -9. Even then, only processes with an empty MainWindowTitle are
        ' killed, so CAD windows with a title are kept.
        If runapp.cdapp = -9 And runapp.cddoc = -9 Then
            If CadParameters.CADName <> "" Then
                AllProcess = Process.GetProcessesByName(CadParameters.CADName) 'アクティブなプロセスを取得
                For i As Integer = 0 To AllProcess.Length - 1 'プロセスの数だけ繰り返す
                    '実行ファイル名と一致するプロセスを強制終了
                    If AllProcess(i).ProcessName = CadParameters.CADName Then
                        If AllProcess(i).MainWindowTitle = "" Then
                            AllProcess(i).Kill()  'プロセス強制終了
                        End If
                    End If
                Next
            End If
        End If

        ' When Excel is running it is maximised and Exl_End is called before the timer starts.
        ' Otherwise XlsCheckFlag is set first. Either way, XlsTimer is started before the form is
        ' disposed.
        If runapp.xlapp = 9 Then '立ち上がっていればまず最大化
            stp = 1
            DirectCast(xlapp, Excel._Application).WindowState = Excel.XlWindowState.xlMaximized
            Exl_End()
            XlsTimer.Start()
        Else                '図脳だけならそのまま終了
            stp = 2
            XlsCheckFlag = True
            XlsTimer.Start()
        End If
        ' Disposing the main form ends the message loop, and so the program. Closing it would not:
        ' fm_main_Closing always cancels.
        Me.Dispose()

        Exit Sub
err1:
        ' On any error the timer is disposed and cleared, and the program ends at once.
        XlsTimer.Dispose()
        XlsTimer = Nothing

        End
    End Sub

    ''' <summary>
    ''' Each case disposes the sub form matching OperationNo and sets its variable to Nothing,
    ''' clearing cad_get first where the form has one. Cases 0 and 10 dispose nothing.
    ''' </summary>
    Private Sub fm_main_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        Try
            '未だゴブナビが起動していない場合は処理スルー
            If AllProcess Is Nothing Then
                Exit Sub
            End If
            Dim MenuCno As Integer = -9
            Select Case OperationNo
                Case 0
                Case 10
                Case 80
                    OpnKey.Dispose()
                    OpnKey = Nothing
                Case 13
                    SheetManagerForm.Dispose()
                    SheetManagerForm = Nothing
                Case 14
                    StnSearch.Dispose()
                    StnSearch = Nothing
                Case 11
                    SndGet.Dispose()
                    SndGet = Nothing
                Case 12
                    ZConv.Dispose()
                    ZConv = Nothing
                Case 20
                    ' cad_clip is kept while a 座標取得 pickup is still under way, and disposed for
                    ' any other LineIPGetFlg.
                    If LineIPGetFlg <> 処理種別.座標取得 Then
                        If Not cad_clip Is Nothing Then
                            cad_clip.Dispose()
                            cad_clip = Nothing
                        End If
                    End If

                    ' If the pickup was started from 路線計算, that form is reopened when both an
                    ' Excel document and the Excel application are flagged. Otherwise the pickup
                    ' state goes back to 処理無 and both sheet ids to -9.
                    If LineIPGetFlg = 処理種別.路線計算 Then  '↓路線計算で座標取得終了時の元画面復帰処理
                        If runapp.xldoc <> -9 And runapp.xlapp <> -9 Then
                            M_Calc_路線計算_Click(Nothing, Nothing)
                        Else
                            LineIPGetFlg = 処理種別.処理無
                            IPGetLineShtId = -9
                            IPGetSftId = -9
                        End If
                    End If

                Case 21
                    SLenDra.cad_get = Nothing
                    SLenDra.Dispose()
                    SLenDra = Nothing
                Case 22
                    LCDraw.cad_get = Nothing
                    LCDraw.Dispose()
                    LCDraw = Nothing
                Case 23
                    Jyu_Out.cad_get = Nothing
                    Jyu_Out.Dispose()
                    Jyu_Out = Nothing
                Case 24
                    DM_Out.cad_get = Nothing
                    DM_Out.Dispose()
                    DM_Out = Nothing
                Case 38
                    HeronNewPointForm.cad_get = Nothing
                    HeronNewPointForm.Dispose()
                    HeronNewPointForm = Nothing
                Case 39
                    HNewCcalc.cad_get = Nothing
                    HNewCcalc.Dispose()
                    HNewCcalc = Nothing
                Case 30
                    HeronForm.cad_get = Nothing
                    HeronForm.Dispose()
                    HeronForm = Nothing
                Case 31
                    Z1calc.Dispose()
                    Z1calc = Nothing
                Case 32
                    Z2calc.Dispose()
                    Z2calc = Nothing
                Case 33
                    Z3calc.Dispose()
                    Z3calc = Nothing
                Case 34
                    Z3calcVer.cad_get = Nothing
                    Z3calcVer.Dispose()
                    Z3calcVer = Nothing
                Case 35
                    OnePointDirectionForm.Dispose()
                    OnePointDirectionForm = Nothing
                Case 37
                    KnownPointForm.Dispose()
                    KnownPointForm = Nothing
                Case 36
                    CrossSectionCalcForm.Dispose()
                    CrossSectionCalcForm = Nothing
                Case 40
                    RouteCalc.Dispose()
                    RouteCalc = Nothing
                    ' After 路線計算 closes with a pickup requested, the pickup is started directly
                    ' from here; CAD_sz_get_Click makes a 測点取得 for a station pickup.
                    If LineIPGetFlg = 処理種別.座標取得 Or LineIPGetFlg = 処理種別.測点取得 Then
                        CAD_sz_get_Click(Nothing, Nothing)
                    End If
                Case 50
                    PartsSt.cad_get = Nothing
                    PartsSt.Dispose()
                    PartsSt = Nothing
                Case 51
                    PartsDl.Dispose()
                    PartsDl = Nothing
                Case 52
                    PartsGt.Dispose()
                    PartsGt = Nothing
                Case 53
                    NoAdd.Dispose()
                    NoAdd = Nothing
                Case 54
                    TextGt.Dispose()
                    TextGt = Nothing
                Case 55
                    TextOt.cad_get = Nothing
                    TextOt.Dispose()
                    TextOt = Nothing
                Case 56
                    PartsTMk.cad_get = Nothing
                    PartsTMk.Dispose()
                    PartsTMk = Nothing
                    ' Case 56 resets OperationNo and calls Lb_Msg_Click itself to hide the label.
                    ' If the exit message was pending (EndFlg 9), that call also ends the program.
                    ' It then refreshes the 作表 menu, passing Operation.OK through Invoke when off
                    ' the UI thread, or 9 directly otherwise.
                    OperationNo = 0
                    Lb_Msg_Click(Nothing, Nothing)
                    If Me.InvokeRequired Then
                        Me.Invoke(New Parts_作表_Menu_Ctrl_Delegate(AddressOf Parts_作表_Menu_Ctrl), New Object() {Operation.OK})
                    Else
                        Parts_作表_Menu_Ctrl(9)
                    End If
                    ' MenuCno 100 records that a form was closed even though OperationNo is
                    ' already 0, so the wait and collection below still run.
                    MenuCno = 100
                Case 70
                    WorkPlaneForm.Dispose()
                    WorkPlaneForm = Nothing
            End Select

            ' This runs only when no pickup is pending. After a sub form closes it sleeps
            ' OpeWaitTime milliseconds and forces a garbage collection, resets OperationNo,
            ' restores TopMost if the checkbox is on, and refreshes the menu. While a pickup is
            ' pending, OperationNo is kept, so the next activation runs the same case again.
            If LineIPGetFlg = 処理種別.処理無 Then
                If OperationNo <> 0 Or MenuCno = 100 Then
                    System.Threading.Thread.Sleep(OpeWaitTime)
                    Call GC.Collect()
                End If
                OperationNo = 0
                If Me.RB_最前面表示.Checked = True Then
                    If Me.TopMost = False Then
                        Me.TopMost = True  '最前面ONに
                    End If
                End If
                Main_Menu_Ctrl()           'メニューコントロール
            End If
        Catch ex As Exception
            Msg_Box(Lb_Msg, ex.Message & " fm_main_Activated", 1)
        End Try
    End Sub

    ''' <summary>
    ''' Calls D_Activate on the sub form matching OperationNo. For 0, 10, 12, 13 and 80 it calls
    ''' fm_main's own D_Activate, and unlisted numbers do nothing. Unlike Force_EndXLS, cases 10, 12
    ''' and 13 go to fm_main, 14 is not handled, and 40 sets CEndFlg.
    ''' </summary>
    Private Sub Force_End()
        On Error GoTo err1

        Select Case OperationNo
            Case 0, 12, 13, 80
                D_Activate()
            Case 10
                D_Activate()
            Case 11
                SndGet.D_Activate()
            Case 20
                cad_clip.D_Activate()
            Case 21
                SLenDra.D_Activate()
            Case 22
                LCDraw.D_Activate()
            Case 23
                Jyu_Out.D_Activate()
            Case 24
                DM_Out.D_Activate()
            Case 38
                HeronNewPointForm.D_Activate()
            Case 39
                HNewCcalc.D_Activate()
            Case 30
                HeronForm.D_Activate()
            Case 31
                Z1calc.D_Activate()
            Case 32
                Z2calc.D_Activate()
            Case 33
                Z3calc.D_Activate()
            Case 34
                Z3calcVer.D_Activate()
            Case 35
                OnePointDirectionForm.D_Activate()
            Case 37
                KnownPointForm.D_Activate()
            Case 36
                CrossSectionCalcForm.D_Activate()
            Case 40
                ' CEndFlg is set before RouteCalc.D_Activate runs; Force_EndXLS does not set it.
                CEndFlg = True
                RouteCalc.D_Activate()
            Case 50
                PartsSt.D_Activate()
            Case 51
                PartsDl.D_Activate()
            Case 52
                PartsGt.D_Activate()
            Case 53
                NoAdd.D_Activate()
            Case 54
                TextGt.D_Activate()
            Case 55
                TextOt.D_Activate()
            Case 70
                WorkPlaneForm.D_Activate()
            Case Else
                Exit Sub
        End Select
        Exit Sub
err1:

        Msg_Box(Me.Lb_Msg, "Error Force_End(Eldatec2 処理中のCAD終了処理)", 1)

    End Sub

    ''' <summary>
    ''' Serves as the Excel counterpart of Force_End. Cases 0 and 80 do nothing, and each other
    ''' listed number reaches its own sub form's D_Activate, including CsvForm, SheetManagerForm,
    ''' StnSearch and ZConv. Errors are shown in Lb_Msg.
    ''' </summary>
    Private Sub Force_EndXLS()
        On Error GoTo err1

        Select Case OperationNo
            Case 0, 80
            Case 10
                CsvForm.D_Activate()
            Case 13
                SheetManagerForm.D_Activate()
            Case 14
                StnSearch.D_Activate()
            Case 11
                SndGet.D_Activate()
            Case 12
                ZConv.D_Activate()
            Case 20
                cad_clip.D_Activate()
            Case 21
                SLenDra.D_Activate()
            Case 22
                LCDraw.D_Activate()
            Case 23
                Jyu_Out.D_Activate()
            Case 24
                DM_Out.D_Activate()
            Case 38
                HeronNewPointForm.D_Activate()
            Case 39
                HNewCcalc.D_Activate()
            Case 30
                HeronForm.D_Activate()
            Case 31
                Z1calc.D_Activate()
            Case 32
                Z2calc.D_Activate()
            Case 33
                Z3calc.D_Activate()
            Case 34
                Z3calcVer.D_Activate()
            Case 35
                OnePointDirectionForm.D_Activate()
            Case 37
                KnownPointForm.D_Activate()
            Case 36
                CrossSectionCalcForm.D_Activate()
            Case 40
                RouteCalc.D_Activate()
            Case 50
                PartsSt.D_Activate()
            Case 51
                PartsDl.D_Activate()
            Case 52
                PartsGt.D_Activate()
            Case 53
                NoAdd.D_Activate()
            Case 54
                TextGt.D_Activate()
            Case 55
                TextOt.D_Activate()
            Case 70
                WorkPlaneForm.D_Activate()
            Case Else
                Exit Sub
        End Select
        Exit Sub
err1:

        Msg_Box(Me.Lb_Msg, "Error Force_EndXLS(Eldatec2 処理中のｴｸｾﾙ終了処理)", 1)

    End Sub


End Class
