' Routes a "wait until the data sheet cell is committed" message to whichever form the current
' OperationNo selects, and looks up that form's message label for shared use. It also starts or
' attaches to the CAD application through the zwDrawCAD automation objects, and clears those
' objects afterward. Startup gets one retry, which first ends a CAD process left running without a
' window. The shared runapp flags record whether the CAD application and document are live, and
' CadParameters holds the CAD process name and the drawing options set by the menu handlers. The
' coordinate-system menu items store their choice, then refresh the help button text from the
' active Excel sheet's shift settings.
Option Strict Off
Option Explicit On

Partial Public Class fm_main
	Inherits CommonForm

#Region "メッセージラベルジャンプ関数"
    ''' <summary>
    ''' Shows (True) or clears (False) the wait message on the label of the form chosen by
    ''' OperationNo. Both branches must list the same cases, because clearing only undoes what
    ''' showing did. Menus disabled on show (cases 23, 24, 30, 38, 39) stay disabled until the False
    ''' call reaches them. An OperationNo not listed does nothing in either branch.
    ''' </summary>
    Private Sub Lb_Jump_Msg_Dsp(ByVal ON_OFF_Flg As Boolean)

        On Error GoTo ErrorHandler

        ' Msg is the single-line text. Msg2 has the same words split by vbCrLf and goes to the
        ' forms of cases 13, 14, 38 and 39.
        Dim Msg As String = "ﾃﾞｰﾀｼｰﾄのｾﾙを確定(Enter)するまで、ガブガブは処理を待ちます。"
        Dim Msg2 As String = "ﾃﾞｰﾀｼｰﾄのｾﾙを確定(Enter)するまで、" & vbCrLf & "ガブガブは処理を待ちます。"

        If ON_OFF_Flg Then
            '飛ばし管理
            Select Case OperationNo
                Case 0, 10, 80
                    ' Cases 0, 10 and 80 use this form's own label rather than a child form's.
                    Msg_Box(Lb_Msg, Msg)
                Case 13
                    Msg_Box(SheetManagerForm.Lb_Msg, Msg2)
                Case 14
                    Msg_Box(StnSearch.Lb_Msg, Msg2)
                Case 11
                    Msg_Box(SndGet.Lb_Msg, Msg)
                Case 12
                    Msg_Box(ZConv.Lb_Msg, Msg)
                Case 20
                    Msg_Box(cad_clip.Lb_Msg, Msg)
                Case 21
                    Msg_Box(SLenDra.Lb_Msg, Msg)
                Case 22
                    Msg_Box(LCDraw.Lb_Msg, Msg)
                Case 23
                    Msg_Box(Jyu_Out.Lb_Msg, Msg)
                    ' These menu items are disabled while the wait message shows, so ending or
                    ' writing cannot start before the cell is committed. The False branch
                    ' re-enables the same items.
                    Jyu_Out.M_Jyu_End.Enabled = False
                    Jyu_Out.M_Xls_Wrt.Enabled = False
                    Jyu_Out.CAD設定.Enabled = False
                Case 24
                    Msg_Box(DM_Out.Lb_Msg, Msg)
                    DM_Out.M_Jyu_End.Enabled = False
                    DM_Out.CAD設定.Enabled = False
                Case 38
                    Msg_Box(HeronNewPointForm.Lb_Msg, Msg2)
                    HeronNewPointForm.Menu_Calc_End.Enabled = False
                    HeronNewPointForm.Menu_Calc_Get.Enabled = False
                    HeronNewPointForm.Menu_Sten.Enabled = False
                Case 39
                    Msg_Box(HNewCcalc.Lb_Msg, Msg2)
                    HNewCcalc.Menu_Calc_End.Enabled = False
                    HNewCcalc.Menu_Calc_Get.Enabled = False
                    HNewCcalc.Menu_Sten.Enabled = False
                Case 30
                    Msg_Box(HeronForm.Lb_Msg, Msg)
                    HeronForm.Menu_Calc_End.Enabled = False
                    HeronForm.Menu_Calc_Get.Enabled = False
                    HeronForm.Menu_Sten.Enabled = False
                Case 31
                    Msg_Box(Z1calc.Lb_Msg, Msg)
                Case 32
                    Msg_Box(Z2calc.Lb_Msg, Msg)
                Case 33
                    Msg_Box(Z3calc.Lb_Msg, Msg)
                Case 34
                    Msg_Box(Z3calcVer.Lb_Msg, Msg)
                Case 35
                    Msg_Box(OnePointDirectionForm.Lb_Msg, Msg)
                Case 37
                    Msg_Box(KnownPointForm.Lb_Msg, Msg)
                Case 36
                    Msg_Box(CrossSectionCalcForm.Lb_Msg, Msg)
                Case 40
                    ' RouteCalc shows the message through its own Line_Lb_Msg with the 通常ｴﾗｰ style
                    ' instead of Msg_Box.
                    RouteCalc.Line_Lb_Msg(Msg, MessageControl.通常ｴﾗｰ)
                Case 50
                    Msg_Box(PartsSt.Lb_Msg, Msg)
                Case 51
                    Msg_Box(PartsDl.Lb_Msg, Msg)
                Case 52
                    Msg_Box(PartsGt.Lb_Msg, Msg)
                Case 53
                    Msg_Box(NoAdd.Lb_Msg, Msg)
                Case 54
                    Msg_Box(TextGt.Lb_Msg, Msg)
                Case 55
                    Msg_Box(TextOt.Lb_Msg, Msg)
                Case 70
                    Msg_Box(WorkPlaneForm.Lb_Msg, Msg)
            End Select
        Else
            '飛ばし管理
            Select Case OperationNo
                Case 0, 10, 80
                    Lb_Msg_Off_Start(Lb_Msg)
                Case 13
                    SheetManagerForm.Lb_Msg_Off_Start(SheetManagerForm.Lb_Msg)
                Case 14
                    StnSearch.Lb_Msg_Off_Start(StnSearch.Lb_Msg)
                Case 11
                    SndGet.Lb_Msg_Off_Start(SndGet.Lb_Msg)
                Case 12
                    ZConv.Lb_Msg_Off_Start(ZConv.Lb_Msg)
                Case 20
                    cad_clip.Lb_Msg_Off_Start(cad_clip.Lb_Msg)
                Case 21
                    SLenDra.Lb_Msg_Off_Start(SLenDra.Lb_Msg)
                Case 22
                    LCDraw.Lb_Msg_Off_Start(LCDraw.Lb_Msg)
                Case 23
                    Jyu_Out.Lb_Msg_Off_Start(Jyu_Out.Lb_Msg)
                    Jyu_Out.M_Jyu_End.Enabled = True
                    Jyu_Out.M_Xls_Wrt.Enabled = True
                    Jyu_Out.CAD設定.Enabled = True
                Case 24
                    DM_Out.Lb_Msg_Off_Start(DM_Out.Lb_Msg)
                    DM_Out.M_Jyu_End.Enabled = True
                    DM_Out.CAD設定.Enabled = True
                Case 38
                    HeronNewPointForm.Lb_Msg_Off_Start(HeronNewPointForm.Lb_Msg)
                    HeronNewPointForm.Menu_Calc_End.Enabled = True
                    HeronNewPointForm.Menu_Calc_Get.Enabled = True
                    HeronNewPointForm.Menu_Sten.Enabled = True
                Case 39
                    HNewCcalc.Lb_Msg_Off_Start(HNewCcalc.Lb_Msg)
                    HNewCcalc.Menu_Calc_End.Enabled = True
                    HNewCcalc.Menu_Calc_Get.Enabled = True
                    HNewCcalc.Menu_Sten.Enabled = True
                Case 30
                    HeronForm.Lb_Msg_Off_Start(HeronForm.Lb_Msg)
                    HeronForm.Menu_Calc_End.Enabled = True
                    HeronForm.Menu_Calc_Get.Enabled = True
                    HeronForm.Menu_Sten.Enabled = True
                Case 31
                    Z1calc.Lb_Msg_Off_Start(Z1calc.Lb_Msg)
                Case 32
                    Z2calc.Lb_Msg_Off_Start(Z2calc.Lb_Msg)
                Case 33
                    Z3calc.Lb_Msg_Off_Start(Z3calc.Lb_Msg)
                Case 34
                    Z3calcVer.Lb_Msg_Off_Start(Z3calcVer.Lb_Msg)
                Case 35
                    OnePointDirectionForm.Lb_Msg_Off_Start(OnePointDirectionForm.Lb_Msg)
                Case 37
                    KnownPointForm.Lb_Msg_Off_Start(KnownPointForm.Lb_Msg)
                Case 36
                    CrossSectionCalcForm.Lb_Msg_Off_Start(CrossSectionCalcForm.Lb_Msg)
                Case 40
                    ' RouteCalc's label is cleared by calling its click handler directly, with no
                    ' sender or event args, rather than through Lb_Msg_Off_Start.
                    RouteCalc.Lb_Msg_Click(Nothing, Nothing)
                Case 50
                    PartsSt.Lb_Msg_Off_Start(PartsSt.Lb_Msg)
                Case 51
                    PartsDl.Lb_Msg_Off_Start(PartsDl.Lb_Msg)
                Case 52
                    PartsGt.Lb_Msg_Off_Start(PartsGt.Lb_Msg)
                Case 53
                    NoAdd.Lb_Msg_Off_Start(NoAdd.Lb_Msg)
                Case 54
                    TextGt.Lb_Msg_Off_Start(TextGt.Lb_Msg)
                Case 55
                    TextOt.Lb_Msg_Off_Start(TextOt.Lb_Msg)
                Case 70
                    WorkPlaneForm.Lb_Msg_Off_Start(WorkPlaneForm.Lb_Msg)
            End Select
        End If

        Exit Sub
ErrorHandler:
        ' Any error while reaching a form is reported on the main form's label, not on the target
        ' form's.
        Msg_Box(Lb_Msg, "Error Lb_Jump_Msg_Dsp(Eldatec2)", 1)

    End Sub
#End Region

#Region "Msg_Box用ラベル取得関数"
    ''' <summary>
    ''' Returns the message label of the form for the current OperationNo; the coordinate menu
    ''' handlers store it in Public_Timer_Msg.Label. Case 56 falls back to the main form's label. A
    ''' value not listed leaves the Select and the function returns Nothing, so callers must allow
    ''' for a null label.
    ''' </summary>
    Private Function Msg_Label_Get() As Label

        Dim labeldata As Label = Nothing

        On Error GoTo ErrorHandler

        '登録フォーム対応
        Select Case OperationNo
            Case 0, 10, 80
                Return Lb_Msg
            Case 13 '測点追加メニュー画面
                Return SheetManagerForm.Lb_Msg
            Case 14 '測点選択用フォーム
                Return StnSearch.Lb_Msg
            Case 11 '発注データキャプチャーフォーム
                Return SndGet.Lb_Msg
            Case 12 'CSV→txt変換フォーム
                Return ZConv.Lb_Msg
            Case 20 'キャプチャーフォーム
                Return cad_clip.Lb_Msg
            Case 21 'スクールゾーン作図フォーム
                Return SLenDra.Lb_Msg
            Case 22 '埋設線描画フォーム
                Return LCDraw.Lb_Msg
            Case 23 '受注ファイル作成フォーム
                Return Jyu_Out.Lb_Msg
            Case 24 '杭心→土木移動
                Return DM_Out.Lb_Msg
            Case 38
                Return HeronNewPointForm.Lb_Msg
            Case 39
                Return HNewCcalc.Lb_Msg
            Case 30
                Return HeronForm.Lb_Msg
            Case 31
                Return Z1calc.Lb_Msg
            Case 32
                Return Z2calc.Lb_Msg
            Case 33
                Return Z3calc.Lb_Msg
            Case 34
                Return Z3calcVer.Lb_Msg
            Case 35
                Return OnePointDirectionForm.Lb_Msg
            Case 37
                Return KnownPointForm.Lb_Msg
            Case 36
                Return CrossSectionCalcForm.Lb_Msg
            Case 40
                Return RouteCalc.Lb_Msg
            Case 50
                Return PartsSt.Lb_Msg
            Case 51
                Return PartsDl.Lb_Msg
            Case 52
                Return PartsGt.Lb_Msg
            Case 53
                Return NoAdd.Lb_Msg
            Case 54
                Return TextGt.Lb_Msg
            Case 55
                Return TextOt.Lb_Msg
            Case 56
                Return Lb_Msg
            Case 70
                Return WorkPlaneForm.Lb_Msg
        End Select

        Exit Function
ErrorHandler:
        Msg_Box(Lb_Msg, "Error Msg_Label_Get(Eldatec2)", 1)

        ' On error, labeldata is still Nothing, so the caller gets no label.
        Return labeldata

    End Function
#End Region

#Region "CADの終了"
    ''' <summary>
    ''' Clears the caller's document and application references (both ByRef) and sets runapp.cddoc
    ''' and runapp.cdapp to NG, so other code treats the CAD as closed. Each release sits in its own
    ''' Try, so a failure on the document still lets the application be cleared. CADTl is not
    ''' touched, so callers disconnect it first, as CAD_open does.
    ''' </summary>
    Private Sub CAD_Relea(ByRef CADTl As zwDrawCAD.Tool, ByRef CADDc As zwDrawCAD.Document, ByRef CADAp As zwDrawCAD.Application)

        Try

            If CADDc Is Nothing = False Then
                CADDc = Nothing
                runapp.cddoc = Operation.NG
            End If

        Catch ex As Exception

        End Try

        Try

            If CADAp Is Nothing = False Then
                CADAp = Nothing
                runapp.cdapp = Operation.NG
            End If

        Catch ex As Exception

        End Try

        Exit Sub

    End Sub
#End Region

#Region "CADオープン"
    ''' <summary>
    ''' Returns the CAD document to work on, or Nothing. JmpFlg = -10 lets the user pick a drawing
    ''' file and either open it or reuse it if it is already the active document; any other value
    ''' starts the CAD and adds a blank document. Either path fails if a different drawing is
    ''' already active. Every exit, success included, passes through Exit_Err, so the status timer
    ''' is disposed and Lb_Timer is hidden.
    ''' </summary>
    Private Function CAD_open(ByRef CADDc As zwDrawCAD.Document, ByRef CADAp As zwDrawCAD.Application, ByRef CADTl As zwDrawCAD.Tool, ByVal JmpFlg As Integer) As zwDrawCAD.Document

        On Error GoTo ErrorHandler

        ' The timer is handed to CADNewTool for the startup status label. SynchronizingObject = Me
        ' makes StaEnd_OnTimer run on the form's thread, so the handler can touch controls.
        Dim aTimer As New System.Timers.Timer
        'Timerのｲﾍﾞﾝﾄが発生した時に呼ばれるメソッドを登録する
        AddHandler aTimer.Elapsed, AddressOf StaEnd_OnTimer
        aTimer.SynchronizingObject = Me

        If JmpFlg = -10 Then
            Dim OpenFileDialog As New System.Windows.Forms.OpenFileDialog
            Dim pflg As String
            Dim sFileName As String
            Dim lResult As Long
            Dim olResult As Double

            '戻り値用変数
            CAD_open = Nothing

            'CADファイル選択ＯＰＥＮ部分
            OpenFileDialog.Filter = "Rapid files (*.zrd,*.zfd,*.zsd)|*.zrd;*.zfd;*.zsd|all files (*.*)|*.*"
            ' FilterIndex 1 preselects the drawing-file filter. RestoreDirectory puts the
            ' process's current directory back after the dialog closes.
            OpenFileDialog.FilterIndex = 1
            OpenFileDialog.RestoreDirectory = True

            If OpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                sFileName = OpenFileDialog.FileName
                If sFileName Is Nothing Then GoTo Open_OK

                'CADオープン部分
                If CADNewTool(CADAp, CADTl, aTimer) = Operation.NG Then
                    OpenFileDialog.Dispose()
                    GoTo Exit_Err
                End If

                ' With no active document, the chosen file is opened by the application and the
                ' result is cast to Document.
                If CADAp.ActiveDocument Is Nothing Then
                    CADDc = CType(CADAp.open(sFileName), zwDrawCAD.Document)
                Else
                    ' The drawing is reused only when the chosen path equals the active document's
                    ' FullName exactly.
                    If sFileName = CADAp.ActiveDocument.FullName Then
                        Msg_Box(Lb_Msg, "現在編集中の図面により、作業を継続します。OK?")
                        '今編集している図面
                        CADDc = CADAp.ActiveDocument
                        'アプリケーションウィンドウアクティベイト
                        pflg = Nothing
                        ' FindWindow with no class name matches a top-level window by caption,
                        ' here the CAD application's caption. The window is then brought to the
                        ' foreground and restored if IsIconic reports it minimized.
                        lResult = FindWindow(pflg, CADAp.Caption)
                        SetForegroundWindow(lResult)
                        'アイコン化されている場合は展開する
                        olResult = IsIconic(lResult)
                        If olResult <> 0 Then olResult = OpenIcon(lResult)
                    Else
                        Msg_Box(Lb_Msg, "現在編集中の図面があります。編集中の図面を終了するか、" & vbCrLf & "編集中の図面を選び、立ち上げ操作を行ってください。OK?")
                        ' A different drawing is already open, so this session's connection is
                        ' dropped and the references are cleared instead of opening a second
                        ' drawing.
                        CADTl.DisConnect()
                        CAD_Relea(CADTl, CADDc, CADAp)
                        OpenFileDialog.Dispose()
                        GoTo Exit_Err
                    End If
                End If
                OpenFileDialog.Dispose()
            Else
                OpenFileDialog.Dispose()
                GoTo Exit_Err
            End If
        Else
            If CADNewTool(CADAp, CADTl, aTimer) = Operation.NG Then GoTo Exit_Err

            ' With no active document, a blank one is added and fetched through GetDoc. If one is
            ' active, the same refusal as in the dialog path applies.
            If CADAp.ActiveDocument Is Nothing Then
                CADAp.Documents.Add("")
                CADDc = CADAp.GetDoc
            Else
                Msg_Box(Lb_Msg, "現在編集中の図面があります。編集中の図面を終了するか、" & vbCrLf & "編集中の図面を選び、立ち上げ操作を行ってください。OK?")
                CADTl.DisConnect()
                CAD_Relea(CADTl, CADDc, CADAp)
                GoTo Exit_Err
            End If
        End If

' On success, both runapp flags become OK and the window is made visible, then control falls into
' the Exit_Err cleanup.
Open_OK:
        runapp.cdapp = Operation.OK
        CAD_open = CADDc
        CADAp.WindowState = 0
        CADAp.Visible = True
        runapp.cddoc = Operation.OK
        GoTo Exit_Err

' Errors fall through into Exit_Err, so the timer is disposed on this path too.
ErrorHandler:
        Msg_Box(Lb_Msg, "Error CAD_open()CAD操作", 1)
Exit_Err:
        aTimer.Dispose()
        aTimer = Nothing
        Lb_Timer.Text = ""
        Lb_Timer.Visible = False
    End Function

    ''' <summary>
    ''' Creates a new Tool, puts its Application into the caller's reference and returns OK. On the
    ''' first error it calls EndProcess to end a windowless CAD process, counts the retry and
    ''' resumes at RetryStart. A second error is reported and NG is returned. Example: retry 0,
    ''' error, EndProcess, retry becomes 1; next error shows the message and returns NG.
    ''' </summary>
    Private Function CADNewTool(ByRef CDAP As zwDrawCAD.Application, ByRef CDTL As zwDrawCAD.Tool, ByVal aTimer As System.Timers.Timer) As Operation

        On Error GoTo ErrorHandler
        Dim retry As Integer
        Dim ret As Operation = Operation.NG
        retry = 0
RetryStart:
        ' Puts the startup status text on the label driven by aTimer before the Tool is created,
        ' which may be slow.
        StaEnd_LB_Ctrl("図脳RAPID起動中", 500, aTimer)
        CDTL = New zwDrawCAD.Tool
        CDAP = CDTL.Application

        Return Operation.OK

ErrorHandler:
        If retry <= 0 Then
            EndProcess()
            retry += 1
            Resume RetryStart
        End If
        Msg_Box(Lb_Msg, "Error CADNewTool(Eldatec2)", 1)

        Return ret
    End Function

    ''' <summary>
    ''' Stores in CadParameters.CADName the process name of the first running process whose main
    ''' window title equals the CAD application's caption; EndProcess later looks processes up by
    ''' this name. If no title matches, CADName is left unchanged.
    ''' </summary>
    Private Sub GetProcess()
        On Error GoTo ErrorHandler
        AllProcess = System.Diagnostics.Process.GetProcesses()
        For Sft As Integer = 0 To AllProcess.Length - 1
            If cadapp.Caption = AllProcess(Sft).MainWindowTitle Then
                CadParameters.CADName = AllProcess(Sft).ProcessName
                Exit For
            End If
        Next
        Exit Sub
ErrorHandler:
        Msg_Box(Lb_Msg, "Error GetProcess(Eldatec2)", 1)
    End Sub

    ''' <summary>
    ''' Kills at most one process named CADName: the first one found with an empty main window
    ''' title. Processes that have a titled window are left running.
    ''' </summary>
    Private Sub EndProcess()
        On Error GoTo ErrorHandler
        AllProcess = System.Diagnostics.Process.GetProcessesByName(CadParameters.CADName)
        For Sft As Integer = 0 To AllProcess.Length - 1
            If CadParameters.CADName = AllProcess(Sft).ProcessName Then
                If AllProcess(Sft).MainWindowTitle = "" Then
                    AllProcess(Sft).Kill()
                    Exit For
                End If
            End If
        Next
        Exit Sub
ErrorHandler:
        Msg_Box(Lb_Msg, "Error EndProcess(Eldatec2)", 1)
    End Sub
#End Region

    ''' <summary>
    ''' Signature used to call Sft_Set_Ctl through Me.Invoke with a sheet index and the Excel
    ''' application.
    ''' </summary>
    Private Delegate Sub Sft_Set_Delegate(ByVal XLIndex As Integer, ByVal XLAp As Excel.Application)
    ''' <summary>
    ''' Rewrites HelpMenuButton's text and colour to show the coordinate system and the shift
    ''' settings for the sheet at XLIndex, after LocalSet_Chk(XLIndex) has run. XLIndex =
    ''' Operation.NG shows only the coordinate-system name, or the version banner when 座標系 is
    ''' neither 1 nor 2. Nothing changes while xlapp is Nothing.
    ''' </summary>
    Private Sub Sft_Set_Ctl(ByVal XLIndex As Integer, ByVal XLAp As Excel.Application)
        Try

            If xlapp Is Nothing Then Exit Sub
            Call LocalSet_Chk(XLIndex)
            With Me.HelpMenuButton
                If XLIndex = Operation.NG Then
                    Select Case CadParameters.座標系
                        Case 2
                            .Text = "測量座標　：　基準平面"
                            .BackColor = System.Drawing.Color.FromArgb(255, 192, 255, 192)
                        Case 1
                            .Text = "数学座標　：　基準平面"
                            .BackColor = System.Drawing.Color.FromArgb(255, 125, 200, 220)
                        Case Else
                            .Text = "---  ---  ---  <  Eldatec2 Ver." & Version & " >  ---  ---  ---"
                            .BackColor = System.Drawing.Color.FromArgb(255, 230, 210, 110)
                    End Select
                    Exit Sub
                End If

                ' The number of digits for the local-setting values comes from 初期設定.HMenKeta
                ' through MakeFormatPattern.
                Dim FMat As String = MakeFormatPattern(初期設定.HMenKeta)

                ' OperationHelpMenu = 1 shows the base-plane form. When SftSet(1) has a station
                ' name, 基準平面 is replaced by that station and its CAD x, y.
                If OperationHelpMenu = 1 Then
                    If CadParameters.座標系 = 2 Then
                        .Text = "測量座標　：　基準平面"
                        .BackColor = System.Drawing.Color.FromArgb(255, 192, 255, 192)
                    Else
                        .Text = "数学座標　：　基準平面"
                        .BackColor = System.Drawing.Color.FromArgb(255, 125, 200, 220)
                    End If
                    If XLIdx(XLIndex).SftSet(1).sten = "" Then GoTo Exit_Line
                    .Text = .Text.Replace("基準平面", "測点 " & XLIdx(XLIndex).SftSet(1).sten & "  →  CAD座標 " & Format(XLIdx(XLIndex).SftSet(1).x, "") & _
                                             " , " & Format(XLIdx(XLIndex).SftSet(1).y, ""))
                ElseIf CadParameters.座標系 = 2 Then
                    ' The rotation held in SftLocal(0)(1).z is converted from radians to degrees
                    ' and negated; for example, z = π/6 shows -30度. SftLocal(0)(0).z is shown as
                    ' the scale, and the second line gives the station and its CAD point.
                    .Text = "測量座標 ： ﾛｰｶﾙ設定 [" & Format(-SftLocal(0)(1).z / Math.PI * 180, FMat) & "度]" & " " & _
                       "[" & Format(SftLocal(0)(0).z, FMat) & "倍]" & _
                        vbCrLf & "測点[" & SftLocal(0)(0).sten & "]" & "→CAD(" & Format(SftLocal(0)(1).x, FMat) & "," & Format(SftLocal(0)(1).y, FMat) & ")"
                    .BackColor = System.Drawing.Color.FromArgb(255, 255, 192, 255)

                    ' When LocalAreaSetFlg is False, the text says ﾛｰｶﾙｼｰﾄ instead of ﾛｰｶﾙ設定 and
                    ' gets its own colour, so the two states look different.
                    If LocalAreaSetFlg = False Then
                        .Text = .Text.Replace("ﾛｰｶﾙ設定", "ﾛｰｶﾙｼｰﾄ")
                        .BackColor = System.Drawing.Color.FromArgb(255, 250, 159, 50)
                    End If
                Else
                    .Text = "数学座標 ： ﾛｰｶﾙ設定 [" & Format(-SftLocal(0)(1).z / Math.PI * 180, FMat) & "度]" & " " & _
                       "[" & Format(SftLocal(0)(0).z, FMat) & "倍]" & _
                        vbCrLf & "測点[" & SftLocal(0)(0).sten & "]" & "→CAD(" & Format(SftLocal(0)(1).x, FMat) & "," & Format(SftLocal(0)(1).y, FMat) & ")"
                    .BackColor = System.Drawing.Color.FromArgb(255, 220, 160, 120)

                    If LocalAreaSetFlg = False Then
                        .Text = .Text.Replace("ﾛｰｶﾙ設定", "ﾛｰｶﾙｼｰﾄ")
                        .BackColor = System.Drawing.Color.FromArgb(255, 213, 96, 131)
                    End If
                End If
Exit_Line:
            End With

        Catch ex As Exception
            Msg_Box(Lb_Msg, ex.Message & " Sft_Set_Ctl(Eldatec2)", 1)
        End Try

    End Sub

    ''' <summary>
    ''' The two line-drawing items work as a pair: checking one unchecks the other, and 線描画 is set
    ''' to -10 here or 10 for the ON item.
    ''' </summary>
    Private Sub cad_p_lin_OFF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cad_p_lin_OFF.Click
        cad_p_lin_ON.Checked = False
        cad_p_lin_OFF.Checked = True
        CadParameters.線描画 = -10
    End Sub

    Private Sub cad_p_lin_ON_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cad_p_lin_ON.Click
        cad_p_lin_ON.Checked = True
        cad_p_lin_OFF.Checked = False
        CadParameters.線描画 = 10
    End Sub

    ''' <summary>
    ''' The three station-drawing items are mutually exclusive. Each click checks its own item,
    ''' unchecks the other two, and sets 測点描画 to -15, 15 or -10.
    ''' </summary>
    Private Sub cad_p_sk_ZOF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cad_p_sk_ZOF.Click
        cad_p_sk_ZOF.Checked = True
        cad_p_sk_ZON.Checked = False
        cad_p_sk_OFF.Checked = False
        CadParameters.測点描画 = -15
    End Sub

    Private Sub cad_p_sk_ZON_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cad_p_sk_ZON.Click
        cad_p_sk_ZOF.Checked = False
        cad_p_sk_ZON.Checked = True
        cad_p_sk_OFF.Checked = False
        CadParameters.測点描画 = 15
    End Sub

    Private Sub cad_p_sk_OFF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cad_p_sk_OFF.Click
        cad_p_sk_ZON.Checked = False
        cad_p_sk_ZOF.Checked = False
        cad_p_sk_OFF.Checked = True
        CadParameters.測点描画 = -10
    End Sub

    ''' <summary>
    ''' Sets 座標系 to 2, which Sft_Set_Ctl displays as 測量座標, refreshes the shared message label, then
    ''' updates the help button for the active sheet.
    ''' </summary>
    Private Sub cad_p_sok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CadPointSearchItem.Click
        With Me
            .CadPointCalcItem.Checked = False
            .CadPointSearchItem.Checked = True
            CadParameters.座標系 = 2
            Public_Timer_Msg.Label = Msg_Label_Get()

            If runapp.xldoc = Operation.OK Then
                ' Only the sheet's index is needed, so the COM reference to the worksheet is
                ' released right after reading it.
                Dim ActiveSheet As Excel.Worksheet = xlapp.ActiveSheet
                Dim bIndex As Integer = ActiveSheet.Index
                '後処理
                System.Runtime.InteropServices.Marshal.ReleaseComObject(ActiveSheet)
                ' Invoke runs Sft_Set_Ctl on the form's thread and waits for it. Operation.NG in
                ' the Else branch tells it that no workbook document is open.
                Me.Invoke(New Sft_Set_Delegate(AddressOf Sft_Set_Ctl), New Object() {bIndex, xlapp})
            Else
                Me.Invoke(New Sft_Set_Delegate(AddressOf Sft_Set_Ctl), New Object() {Operation.NG, xlapp})
            End If
        End With
    End Sub

    ''' <summary>
    ''' Works the same as the search item but sets 座標系 to 1, which is displayed as 数学座標.
    ''' </summary>
    Private Sub cad_p_cal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CadPointCalcItem.Click
        With Me
            .CadPointCalcItem.Checked = True
            .CadPointSearchItem.Checked = False
            CadParameters.座標系 = 1
            Public_Timer_Msg.Label = Msg_Label_Get()
            If runapp.xldoc = Operation.OK Then
                Dim ActiveSheet As Excel.Worksheet = xlapp.ActiveSheet
                Dim bIndex As Integer = ActiveSheet.Index
                '後処理
                System.Runtime.InteropServices.Marshal.ReleaseComObject(ActiveSheet)
                Me.Invoke(New Sft_Set_Delegate(AddressOf Sft_Set_Ctl), New Object() {bIndex, xlapp})
            Else
                Me.Invoke(New Sft_Set_Delegate(AddressOf Sft_Set_Ctl), New Object() {Operation.NG, xlapp})
            End If
        End With
    End Sub

End Class
