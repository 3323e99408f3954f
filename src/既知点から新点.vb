' Runs a dialog that computes a new point from two or three base points picked in the CAD view and
' writes the result into the active Excel data sheet. Each double-click is snapped, matched
' against the sheet by xls_sten_get, and stored in one of the three candidate lists of H_GetPoi,
' with 基点_Get_Pos deciding which slot comes next. CAD_Line_Wrt and the Enter handlers pass those
' lists to 標高計算部品, together with the shape code from Get_RBtn, the chosen base index KiJyun and
' the numeric boxes. They mark the result in CAD and build KTN, whose slot 0 is the computed point
' and whose later slots are rows the sheet returns for it. Key_EnableCtrl holds the baseline
' enable flags, which GotFocus handlers narrow and Enter handlers restore. Bt_上取込み and Bt_新取込み
' write KTN to the sheet, and closing or 中止 disconnects CAD and shows M_form again.
Imports zwDrawCAD
Imports IxleVan.初期設定
Imports IxleVan.関数

Public Class 既知点から新点

    ''' <summary>
    ''' Main form that is shown and activated again whenever this dialog quits or finds a required
    ''' application gone; its IntStep is set to -100 around sheet writes and back to 100 afterwards.
    ''' </summary>
    Friend M_form As fm_main

    Friend Z1xlapp As Excel.Application
    Friend Z1cddoc As Document
    ''' <summary>
    ''' CAD event source; its LButtonDblck and DisConnect events are marshalled onto the form's
    ''' thread by the handlers below, and it also owns the point marks added and removed throughout.
    ''' </summary>
    Friend WithEvents cad_get As Tool
    ''' <summary>
    ''' Three candidate lists, one per base point; slot n holds the array of rows found for the nth
    ''' pick, and element (n)(0) doubles as a carrier for the chosen index (ctrl0) and as the "is
    ''' filled" test via its sten.
    ''' </summary>
    Friend H_GetPoi As Point3D()()
    ''' <summary>
    ''' Point most recently passed to the sheet helpers; CAD_Line_Wrt and the Enter handlers set it
    ''' before the xls_sten_get lookup, so Sten_Get_Dsp_Fm depends on it being current.
    ''' </summary>
    Friend chgxldata As spacsv
    ''' <summary>
    ''' Index into KTN whose name is put back into Cb_求点 when a typed name collides with an existing
    ''' one; it is reset to 0 on load and on clear.
    ''' </summary>
    Friend Select_ID_求点 As Integer
    ''' <summary>
    ''' Target sheet row for Bt_新取込み, advanced by one after a successful append.
    ''' </summary>
    Friend SetLineNo As Integer

    ''' <summary>
    ''' Which base slot the next CAD double-click fills: 0 restarts at the first, 1 fills the
    ''' second, 2 fills the third.
    ''' </summary>
    Friend 基点_Get_Pos As Integer  '2005/11/17 add

    ''' <summary>
    ''' Baseline enable flags in KeyNo order, e.g. "0,0,1,1,1,1,1" disables both import buttons and
    ''' enables Cb_求点 and all four number boxes.
    ''' </summary>
    Friend Key_EnableCtrl As String  '2005/11/26 add
    ''' <summary>
    ''' True while cad_get is connected; Activated connects only when this is False and the
    ''' disconnect paths check it, so the connection is not made or torn down twice.
    ''' </summary>
    Friend CAD_Con_Flg As Boolean = False  ' 2022/05/11 CAD_Con_Flg add

    ''' <summary>
    ''' Index (1 to 3) of the base point the calculation measures from; Calc_Btn_Ctrl highlights the
    ''' matching button, and two-point modes pull 3 back to 2.
    ''' </summary>
    Friend KiJyun As Integer
    ''' <summary>
    ''' Last computed point; its r field is shown in whichever distance box the user did not type
    ''' into.
    ''' </summary>
    Friend KyuTen As Point3D
    ''' <summary>
    ''' Candidate list for Cb_求点: element 0 is KyuTen and elements 1 onward are copies of the rows
    ''' xls_sten_get returned for it.
    ''' </summary>
    Friend KTN() As Point3D
    ''' <summary>
    ''' CAD-space position of KyuTen used for the point mark.
    ''' </summary>
    Friend CADDownP As zwDrawCAD.DPoint

    ''' <summary>
    ''' Field positions inside an Enable_Ctrl flag string; each value is the index after splitting
    ''' on commas.
    ''' </summary>
    Public Enum KeyNo As Integer
        上取込み = 0
        新取込み = 1
        Cb_求点 = 2
        Tb_比高 = 3
        Tb_距離 = 4
        Tb_to_z = 5
        Tb_斜距離 = 6
    End Enum

    ''' <summary>
    ''' Runs InitializeComponent so the designer controls exist before Load touches them.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Sets up the controls and empty base-point storage; any error routes to L0 and shows a
    ''' message in Lb_Msg instead of aborting the form.
    ''' </summary>
    Private Sub 既知点から新点_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        With Me
            '基点とｴｸｾﾙ取込み
            .Cb_基点１.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            .Cb_基点２.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            .Cb_基点３.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            ' The 求点 box stays editable so a new name can be typed and confirmed with Enter in
            ' Cb_求点_KeyPress, while the three base lists accept only picked entries.
            .Cb_求点.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            .Select_ID_求点 = 0
            .基点_Get_Pos = 0
        End With

        'メッセージボックス初期値
        With Me
            .Bt_中止.Focus()
            .Bt_新取込み.BringToFront()
            .Bt_上取込み.BringToFront()
            .Bt_中止.BringToFront()
            .Bt_クリア.BringToFront()
            .Lb_Msg.Visible = False     'メッセージは不可視
            .Rb_直線.Checked = True
            ' Starts measuring from the second base point, which matches the default straight-line
            ' mode where only two base points are used.
            KiJyun = 2
            Calc_Btn_Ctrl()
            ' All seven controls start disabled because nothing can be calculated until base
            ' points are picked.
            Key_EnableCtrl = "0,0,0,0,0,0,0"
            Enable_Ctrl(Key_EnableCtrl)
            ' Each base slot gets one element up front, because Form_Clear and LC_InP_Ctrl read
            ' H_GetPoi(n)(0).sten before any pick and would fail on an empty array.
            ReDim H_GetPoi(2)
            ReDim .H_GetPoi(0)(0)
            ReDim .H_GetPoi(1)(0)
            ReDim .H_GetPoi(2)(0)
        End With
        ' Applies the shared colour scheme after the buttons have been given their own states.
        Fm_Color_Ctl(Me)
        Return
' Reached from any runtime error in the body; the form stays open with only the message shown.
L0:
        With Me
            Msg_Box(.Lb_Msg, "Error 既知点から新点_Load(既知点から新点)", 1)
        End With
    End Sub

    'Bt_中止
    Private Sub Bt_中止_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_中止.Click
        ' Tears down in order: erase drawn base lines, pause via Hold_Ctrl(200), write through
        ' DMY_Write, then drop point marks and the CAD connection before showing M_form. An error
        ' anywhere still reaches L1, so the main form is always re-shown.
        On Error GoTo L0
        ' The -9 argument is passed the same way in every call to L_Del_HGP here, deleting the
        ' lines drawn for all H_GetPoi slots.
        CAD部品.L_Del_HGP(Z1cddoc, H_GetPoi, -9)    ' 2022/05/10 mod
        HeronFormParts.Hold_Ctrl(200)
        ExcelPartsB.DMY_Write(Z1xlapp, M_form)
        With Me
            ' Point marks are removed while cad_get is still connected, and only then is the
            ' connection dropped and the reference cleared.
            .cad_get.RemoveAllPointMark()
            .CAD_Con_Flg = False
            .cad_get.DisConnect()
            .cad_get = Nothing
        End With
        GoTo L1
L0:
        With Me
            Msg_Box(.Lb_Msg, "Error Bt_中止_Click(既知点から新点)", 1)
        End With
' Shared exit so both the normal and the error path hand control back to the main form.
L1:
        M_form.Visible = True
        M_form.Activate()
    End Sub

    ''' <summary>
    ''' Empties all base and target displays, resets the three number boxes to "0", and blanks the
    ''' sten of each slot's first element. LC_InP_Ctrl reads those blank names as "slot not filled",
    ''' so they must be cleared along with the labels.
    ''' </summary>
    Private Sub Form_Clear()        '2005/11/30 change
        With Me
            .Cb_基点１.Text = ""
            .Cb_基点１.Items.Clear()
            .Lb_Fm1_x.Text = ""
            .Lb_Fm1_y.Text = ""
            .Lb_Fm1_z.Text = ""
            '
            .Cb_基点２.Text = ""
            .Cb_基点２.Items.Clear()
            .Lb_Fm2_x.Text = ""
            .Lb_Fm2_y.Text = ""
            .Lb_Fm2_z.Text = ""
            '
            .Cb_基点３.Text = ""
            .Cb_基点３.Items.Clear()
            .Lb_Fm3_x.Text = ""
            .Lb_Fm3_y.Text = ""
            .Lb_Fm3_z.Text = ""
            '
            .Cb_求点.Text = ""
            .Cb_求点.Items.Clear()
            .Lb_To_x.Text = ""
            .Lb_To_y.Text = ""
            .Tb_to_z.Text = ""
            .Tb_比高.Text = "0"
            .Tb_距離.Text = "0"
            .Tb_斜距離.Text = "0"
            ' Needs the one-element arrays created in Load or by a pick; an empty inner array here
            ' would raise an error.
            .H_GetPoi(0)(0).sten = ""
            .H_GetPoi(1)(0).sten = ""
            .H_GetPoi(2)(0).sten = ""
        End With
    End Sub

    ''' <summary>
    ''' Clears only the target point list and its coordinates, leaving base points and number boxes
    ''' intact, so a recalculation can refill them.
    ''' </summary>
    Private Sub KTen_Clear()
        With Me
            .Cb_求点.Text = ""
            .Cb_求点.Items.Clear()
            .Lb_To_x.Text = ""
            .Lb_To_y.Text = ""
            .Tb_to_z.Text = ""
        End With
    End Sub

    'Bt_クリア
    Private Sub Bt_クリア_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_クリア.Click
        ' Resets pick sequencing and drawing together: marks and base lines go first, then
        ' 基点_Get_Pos returns to 0 so the next double-click becomes the first base point again.
        cad_get.RemoveAllPointMark()
        CAD部品.L_Del_HGP(Z1cddoc, H_GetPoi, -9)
        Me.Select_ID_求点 = 0
        Me.基点_Get_Pos = 0
        With Me
            .Bt_中止.Focus()
        End With
        Calc_Btn_Ctrl()
        Key_EnableCtrl = "0,0,0,0,0,0,0"
        Enable_Ctrl(Key_EnableCtrl)
        Form_Clear()
    End Sub     'Bt_クリア

    ''' <summary>
    ''' Checks on each activation whether CAD or Excel has gone away. If so it disconnects and
    ''' returns to the main form; otherwise it keeps the dialog on top, reconnects CAD when needed
    ''' and forces the window to the foreground by title.
    ''' </summary>
    Private Sub 既知点から新点_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' A hold value of -100 skips all activation work, including reconnecting.
        If runapp.xlHld = -100 Then Exit Sub
        ' Any of the four application handles at -9 ends the dialog's work.
        If runapp.cdapp = -9 Or runapp.cddoc = -9 Or runapp.xldoc = -9 Or runapp.xlapp = -9 Then '2005/11/18 runapp.ddoc => runapp.xldoc
            ' 終　了　時　処　理
            If CAD_Con_Flg = True Then
                CAD_Con_Flg = False
                cad_get.DisConnect()
                cad_get = Nothing
            End If
            M_form.Visible = True
            M_form.Activate()
            Exit Sub
        End If
        With Me
            ' TopMost is set here and cleared again on a title-bar double-click in WndProc.
            If .TopMost = False Then
                .TopMost = True
            End If
            ' Connect's return value becomes the flag, so a failed connect leaves it False and the
            ' next activation tries again.
            If CAD_Con_Flg = False Then
                CAD_Con_Flg = .cad_get.Connect()
            End If
        End With
        Dim Form_Text As String = "既知点から新点"
        Dim RTN_HD As Long
        Dim Ret_Val As Long
        ' The window is found by its title text, so this depends on the form's caption matching
        ' Form_Text exactly.
        RTN_HD = API関係.FindWindow(vbNullString, Form_Text)

        Ret_Val = API関係.SetForegroundWindow(RTN_HD)
    End Sub

    ''' <summary>
    ''' Raised by cad_get; it ignores repeats once the flag is False, and runs the DisConnect
    ''' routine on the form's thread through Invoke with the view and this form's caption.
    ''' </summary>
    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect
        If CAD_Con_Flg = False Then Exit Sub
        Me.Invoke(New Dele_DisConnect(AddressOf DisConnect), vw, Me.Text)
        CAD_Con_Flg = False
    End Sub

    ''' <summary>
    ''' Intercepts only message &amp;HA3: the default processing runs first, then TopMost is dropped
    ''' and the window found by its caption is minimised through CloseWindow; every other message is
    ''' passed straight through.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim RTN_HD As Long
        Dim Form_Text As String
        Select Case m.Msg
            Case &HA3   'タイトルバーがダブルクリックされた
                MyBase.WndProc(m)
                Form_Text = Me.Text
                RTN_HD = API関係.FindWindow(vbNullString, Form_Text)
                Me.TopMost = False
                ' The Win32 CloseWindow call minimises the window rather than closing it.
                API関係.CloseWindow(RTN_HD)
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

    ''' <summary>
    ''' Closing the form runs the same teardown as the 中止 button, passing Nothing for sender and
    ''' arguments because the handler does not use them.
    ''' </summary>
    Private Sub Ctl_Box_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Call Bt_中止_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Handles one CAD double-click. It checks the sheet state, snaps the click, fetches matching
    ''' sheet rows for it, and stores them in the base slot chosen by 基点_Get_Pos. Errors from the
    ''' sheet helpers come back through JmpErrMsg and are shown at L2.
    ''' </summary>
    Private Sub LButtonDblck(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)
        On Error GoTo L2

        'Maru_Timerの初期設定
        Public_Timer_Msg.Label = Me.Lb_Msg
        ' Timer delegates passed to the Excel helpers; they are rebuilt before each call that
        ' takes them.
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)

        ' A -9 result means the sheet is not in a usable state; the message text and number then
        ' come from JmpErrMsg.
        If ExcelParts.CheckLineState(DeleTimerON, DeleTimerOFF, Z1xlapp) = -9 Then
            With Me
                Call Msg_Box(.Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            End With
        Else
            Dim Id As Integer
            Dim aab As String
            Id = ExcelParts.Get_ActId(Z1xlapp)
            ' Flag ctrl(1) of the active sheet's XLIdx entry must be 1, otherwise the click is
            ' refused with a message.
            If XLIdx(Id).ctrl(1) <> 1 Then
                Me.Activate()
                Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Else
                ' Only one pick mark is shown at a time; it is added only if the snap succeeds.
                cad_get.RemoveAllPointMark()
                ' Snapping adjusts DownPoint in place, and that adjusted point is what gets marked
                ' and converted to sheet coordinates.
                If vw.Document.Snap.Snapping(DownPoint, vw) Then
                    cad_get.AddPointMark(ZwPointMarkType.zcDot, DownPoint, Z1cddoc)
                    ' Converts the snapped CAD point into the sheet-side point used for the row
                    ' lookup below.
                    chgxldata = cdget_xldat(DownPoint, Id)
                    aab = MakeFormatPattern(XlsSettings.桁数)
                    With Me
                        Public_Timer_Msg.Label = .Lb_Msg
                        ' Result 9 means rows were found and Tmp_Data_xyz now holds them; any
                        ' other result with ErrNo -100 is ignored quietly, and any other error
                        ' goes to L2.
                        If ExcelParts.xls_sten_get(DeleTimerON, DeleTimerOFF, .Z1xlapp, .chgxldata, Tmp_Data_xyz) = 9 Then
                            ' Pick sequence: 0 starts over and fills slot 0; 1 fills slot 1 and
                            ' either finishes (straight line, not vertical) or moves to 2; 2 fills
                            ' slot 2 and finishes.
                            Select Case Me.基点_Get_Pos
                                ' A first pick wipes earlier lines, flags and displays, so
                                ' re-picking after a finished set starts a fresh calculation.
                                Case 0
                                    CAD部品.L_Del_HGP(Z1cddoc, H_GetPoi, -9)
                                    Key_EnableCtrl = "0,0,0,0,0,0,0"
                                    Enable_Ctrl(Key_EnableCtrl)
                                    Form_Clear()
                                    Dsp_Fm_Data(Tmp_Data_xyz, .Cb_基点１, .Lb_Fm1_x, .Lb_Fm1_y, .Lb_Fm1_z, aab, True, 0)
                                    .H_GetPoi(0) = Tmp_Data_xyz
                                    .Cb_基点１.SelectedIndex = 0
                                    .基点_Get_Pos = 1
                                ' A second pick is rejected if its first row lies within
                                ' CadParameters.精度 of slot 0 in both x and y. With a tolerance of
                                ' 0.001, (100.0004, 50.0) against (100.0, 50.0) is rejected, while
                                ' (100.002, 50.0) is accepted.
                                Case 1
                                    If Math.Abs(.H_GetPoi(0)(0).x - Tmp_Data_xyz(0).x) < CadParameters.精度 And Math.Abs(.H_GetPoi(0)(0).y - Tmp_Data_xyz(0).y) < CadParameters.精度 Then
                                        Me.Activate()
                                        Msg_Box(.Lb_Msg, "同一基点は選べません。OK?", 0)
                                    Else
                                        Dsp_Fm_Data(Tmp_Data_xyz, .Cb_基点２, .Lb_Fm2_x, .Lb_Fm2_y, .Lb_Fm2_z, aab, True, 0)
                                        .H_GetPoi(1) = Tmp_Data_xyz
                                        .Cb_基点２.SelectedIndex = 0
                                        ' Straight-line mode without vertical needs only two base
                                        ' points, so it enables the inputs at once and returns to
                                        ' 0; every other mode waits for a third pick.
                                        If .Rb_直線.Checked = True And .RB_Verti.Checked = False Then
                                            .基点_Get_Pos = 0
                                            .Key_EnableCtrl = "0,0,1,1,1,1,1"
                                            Enable_Ctrl(.Key_EnableCtrl)
                                            Form_Activate_Timer("既知点から新点", 初期設定.ActTime)
                                            .Tb_距離.Select()
                                        Else
                                            .基点_Get_Pos = 2
                                        End If
                                    End If
                                ' VB's And binds tighter than Or, so the pick is rejected when it
                                ' matches slot 0 in both x and y, or matches slot 1 in both x and
                                ' y.
                                Case 2
                                    If _
                                    Math.Abs(.H_GetPoi(0)(0).x - Tmp_Data_xyz(0).x) < CadParameters.精度 And Math.Abs(.H_GetPoi(0)(0).y - Tmp_Data_xyz(0).y) < CadParameters.精度 _
                                    Or _
                                    Math.Abs(.H_GetPoi(1)(0).x - Tmp_Data_xyz(0).x) < CadParameters.精度 And Math.Abs(.H_GetPoi(1)(0).y - Tmp_Data_xyz(0).y) < CadParameters.精度 _
                                    Then
                                        Me.Activate()
                                        Msg_Box(.Lb_Msg, "同一基点は選べません。OK?", 0)
                                    Else
                                        ' Third slot filled: inputs are enabled, focus moves to
                                        ' the distance box, and the sequence returns to 0 for the
                                        ' next set.
                                        Dsp_Fm_Data(Tmp_Data_xyz, .Cb_基点３, .Lb_Fm3_x, .Lb_Fm3_y, .Lb_Fm3_z, aab, True, 0)
                                        .H_GetPoi(2) = Tmp_Data_xyz
                                        .Cb_基点３.SelectedIndex = 0
                                        .Key_EnableCtrl = "0,0,1,1,1,1,1"
                                        Enable_Ctrl(.Key_EnableCtrl)
                                        Form_Activate_Timer("既知点から新点", 初期設定.ActTime)
                                        .Tb_距離.Select()
                                        .基点_Get_Pos = 0
                                    End If
                                Case Else
                            End Select
                        ElseIf JmpErrMsg.ErrNo <> -100 Then
                            ' Sheet lookup failures other than -100 are reported at L2 with
                            ' JmpErrMsg's text when it has any.
                            GoTo L2
                        End If
                    End With
                End If
            End If
        End If
        Exit Sub
L2:
        ' An empty JmpErrMsg means the error came from this routine rather than a sheet helper, so
        ' a generic message is shown instead.
        If JmpErrMsg.ErrMsg = "" Then
            With Me
                Msg_Box(.Lb_Msg, "Error cad_get_LButtonDblck(既知点から新点)", 1)
            End With
        Else
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        End If
    End Sub

    ''' <summary>
    ''' CAD raises this event, and Invoke runs LButtonDblck on the thread that owns the form so it
    ''' can update controls.
    ''' </summary>
    Private Sub cad_get_LButtonDblck(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDblck
        Me.Invoke(New Dele_LButtonDown(AddressOf LButtonDblck), vw, DownPoint)
    End Sub

    ''' <summary>
    ''' Shows the row chosen in the first base list and records that index in H_GetPoi(0)(0).ctrl0.
    ''' The line and target are then redrawn and recalculated, but those two steps return early
    ''' until the base labels they need are filled.
    ''' </summary>
    Private Sub Cb_基点１_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_基点１.SelectedIndexChanged
        On Error GoTo L0

        Dim s As Integer
        Dim B As Integer
        Dim k As Integer
        s = Cb_基点１.SelectedIndex
        B = Cb_基点２.SelectedIndex
        k = Cb_基点３.SelectedIndex
        ' SelectedIndex is -1 while the list is being cleared or refilled, and that change is
        ' ignored.
        If s < 0 Then Exit Sub
        Dim Fm_Dt_001 As String
        Fm_Dt_001 = MakeFormatPattern(XlsSettings.桁数)
        With Me
            ' Text and coordinates are taken from the chosen row, formatted with the pattern built
            ' from XlsSettings.桁数.
            .Cb_基点１.Text = .H_GetPoi(0)(s).sten
            .Lb_Fm1_x.Text = Format(.H_GetPoi(0)(s).x, Fm_Dt_001)
            .Lb_Fm1_y.Text = Format(.H_GetPoi(0)(s).y, Fm_Dt_001)
            .Lb_Fm1_z.Text = Format(.H_GetPoi(0)(s).z, Fm_Dt_001)
            ' The chosen index is written into element 0 of the list, the same element whose sten
            ' marks the slot as filled.
            .H_GetPoi(0)(0).ctrl0 = s
            If .H_GetPoi(0)(0).ctrl0 >= 0 Then
                ' CAD_Line_Wrt must run first because it computes KyuTen and chgxldata, which
                ' Sten_Get_Dsp_Fm then looks up.
                CAD_Line_Wrt()
                Sten_Get_Dsp_Fm()
            End If
        End With
        Exit Sub
L0:
        With Me
            Msg_Box(.Lb_Msg, "Error Cb_基点１_SelectedIndexChanged(既知点から新点)", 1)
        End With
    End Sub

    ''' <summary>
    ''' Same as the first list, but for slot 1: the chosen index goes into H_GetPoi(1)(0).ctrl0
    ''' before redraw and recalculation.
    ''' </summary>
    Private Sub Cb_基点２_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_基点２.SelectedIndexChanged
        On Error GoTo L0
        Dim s As Integer
        Dim B As Integer
        Dim k As Integer
        s = Cb_基点１.SelectedIndex
        B = Cb_基点２.SelectedIndex
        k = Cb_基点３.SelectedIndex
        If B < 0 Then Exit Sub
        Dim Fm_Dt_001 As String
        Fm_Dt_001 = MakeFormatPattern(XlsSettings.桁数)
        With Me
            .Cb_基点２.Text = .H_GetPoi(1)(B).sten
            .Lb_Fm2_x.Text = Format(.H_GetPoi(1)(B).x, Fm_Dt_001)
            .Lb_Fm2_y.Text = Format(.H_GetPoi(1)(B).y, Fm_Dt_001)
            .Lb_Fm2_z.Text = Format(.H_GetPoi(1)(B).z, Fm_Dt_001)
            .H_GetPoi(1)(0).ctrl0 = B
            If .H_GetPoi(1)(0).ctrl0 >= 0 Then
                CAD_Line_Wrt()
                Sten_Get_Dsp_Fm()
            End If
        End With
        Exit Sub
L0:
        With Me
            Msg_Box(.Lb_Msg, "Error Cb_基点２_SelectedIndexChanged(既知点から新点)", 1)
        End With
    End Sub

    ''' <summary>
    ''' Same as the first list, but for slot 2; Calc_Btn_Ctrl keeps this list disabled in
    ''' straight-line mode without vertical.
    ''' </summary>
    Private Sub Cb_基点３_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_基点３.SelectedIndexChanged
        On Error GoTo L0
        Dim s As Integer
        Dim B As Integer
        Dim k As Integer
        s = Cb_基点１.SelectedIndex
        B = Cb_基点２.SelectedIndex
        k = Cb_基点３.SelectedIndex
        If k < 0 Then Exit Sub
        Dim Fm_Dt_001 As String
        Fm_Dt_001 = MakeFormatPattern(XlsSettings.桁数)
        With Me
            .Cb_基点３.Text = .H_GetPoi(2)(k).sten
            .Lb_Fm3_x.Text = Format(.H_GetPoi(2)(k).x, Fm_Dt_001)
            .Lb_Fm3_y.Text = Format(.H_GetPoi(2)(k).y, Fm_Dt_001)
            .Lb_Fm3_z.Text = Format(.H_GetPoi(2)(k).z, Fm_Dt_001)
            .H_GetPoi(2)(0).ctrl0 = k
            If .H_GetPoi(2)(0).ctrl0 >= 0 Then
                CAD_Line_Wrt()
                Sten_Get_Dsp_Fm()
            End If
        End With
        Exit Sub
L0:
        With Me
            Msg_Box(.Lb_Msg, "Error Cb_基点３_SelectedIndexChanged(既知点から新点)", 1)
        End With
    End Sub

    ''' <summary>
    ''' Shows the chosen target candidate and sets the import buttons. Index 0 is the computed
    ''' point, which can be appended as new only when its name is not already on the sheet. A higher
    ''' index is an existing sheet row and can only be overwritten.
    ''' </summary>
    Private Sub Cb_求点_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_求点.SelectedIndexChanged
        On Error GoTo L0
        Dim s As Integer
        s = Cb_求点.SelectedIndex
        If s < 0 Then Exit Sub

        ' The reset flag string is applied only by a later Enable_Ctrl call, and the branches
        ' below replace it whenever the chosen entry has a name.
        If Cb_求点.Text = "" Then Key_EnableCtrl = "0,0,1,1,1,1,1"

        ' Setting Text to the candidate's name comes before the checks below, so an unnamed
        ' candidate skips the button logic entirely.
        Cb_求点.Text = KTN(s).sten
        Lb_To_x.Text = Format(KTN(s).x, MakeFormatPattern(XlsSettings.桁数))
        Lb_To_y.Text = Format(KTN(s).y, MakeFormatPattern(XlsSettings.桁数))
        Tb_to_z.Text = Format(KTN(s).z, MakeFormatPattern(XlsSettings.桁数))
        Dim Rtn As Integer
        If Cb_求点.Text <> "" Then
            ' Same_Sten_Chk returning -9 means the name already exists, so only 上取込み is enabled;
            ' otherwise only 新取込み is.
            If Cb_求点.SelectedIndex = 0 Then
                Rtn = ExcelParts.Same_Sten_Chk(Z1xlapp, Cb_求点.Text)
                If Rtn = -9 Then
                    Key_EnableCtrl = "1,0,1,1,1,1,1"
                    Enable_Ctrl(Key_EnableCtrl)
                    Me.Bt_上取込み.[Select]()
                Else
                    Key_EnableCtrl = "0,1,1,1,1,1,1"
                    Enable_Ctrl(Key_EnableCtrl)
                    Me.Bt_新取込み.Focus()
                End If
            Else
                ' Candidates after index 0 came from the sheet, so overwriting is the only import
                ' offered.
                Key_EnableCtrl = "1,0,1,1,1,1,1"
                Enable_Ctrl(Key_EnableCtrl)
                Me.Bt_上取込み.[Select]()
            End If
        End If
        Exit Sub
L0:
        With Me
            Msg_Box(.Lb_Msg, "Error Cb_求点_SelectedIndexChanged(既知点から新点)", 1)
        End With
    End Sub

    ''' <summary>
    ''' Redraws the base lines and recomputes KyuTen from the distance and offset boxes, then marks
    ''' KyuTen in CAD. It exits without changes until every base label needed by the current mode is
    ''' filled. A box that will not parse as Double jumps to L0.
    ''' </summary>
    Private Sub CAD_Line_Wrt()
        On Error GoTo L0
        Dim Id1 As Integer
        Dim TMP_H_GetPoi As Point3D()()
        ' The copy shares the inner arrays. ReDim Preserve below gives only TMP_H_GetPoi a new
        ' two-element outer array, so H_GetPoi keeps all three slots for the delete call.
        TMP_H_GetPoi = H_GetPoi
        If Rb_直線.Checked = True And RB_Verti.Checked = False Then
            If Lb_Fm1_x.Text = "" Or Lb_Fm2_x.Text = "" Then
                Exit Sub
            End If
            ' Two-point modes pass only slots 0 and 1, so an old third pick does not affect the
            ' drawing or the result.
            ReDim Preserve TMP_H_GetPoi(1)
        Else
            If Lb_Fm1_x.Text = "" Or Lb_Fm2_x.Text = "" Or Lb_Fm3_x.Text = "" Then
                Exit Sub
            End If
        End If
        ' Old marks and all previously drawn base lines are removed before drawing, so switching
        ' modes leaves no stale geometry.
        cad_get.RemoveAllPointMark()
        CAD部品.L_Del_HGP(Z1cddoc, H_GetPoi, -9)    ' 2022/09/25 mod
        Id1 = ExcelParts.Get_ActId(Z1xlapp)
        CAD部品.L_Wrt_HGPall(Z1cddoc, TMP_H_GetPoi, Id1, Get_RBtn, False)
        ' Shape code, base index, distance, offset and the vertical flag together fix the computed
        ' point; Double.Parse fails on empty or non-numeric text and sends control to L0.
        KyuTen = 標高計算部品.Get_XYZ_K_to_S(TMP_H_GetPoi, Get_RBtn, KiJyun, Double.Parse(Me.Tb_距離.Text), Double.Parse(Me.Tb_比高.Text), Me.RB_Verti.Checked)
        ' chgxldata is set here for Sten_Get_Dsp_Fm, which every caller runs right after this
        ' method.
        chgxldata = ToSpatialPoint(KyuTen)
        CADDownP = DPoint_CVT(chgxldata, Id1)  '2005/12/10 Id => Id1
        cad_get.AddPointMark(ZwPointMarkType.zcDot, CADDownP, Z1cddoc)
        Exit Sub
L0:
        With Me
            Msg_Box(.Lb_Msg, "Error CAD_Line_Wrt(既知点から新点)", 1)
        End With
    End Sub

    ''' <summary>
    ''' Builds the target candidate list for the current chgxldata and shows it, along with KyuTen.r
    ''' in Tb_斜距離. It uses the same readiness guard as CAD_Line_Wrt, so neither acts on a partial
    ''' set of base points.
    ''' </summary>
    Private Sub Sten_Get_Dsp_Fm()
        On Error GoTo L1
        If Rb_直線.Checked = True And RB_Verti.Checked = False Then
            If Lb_Fm1_x.Text = "" Or Lb_Fm2_x.Text = "" Then
                Exit Sub
            End If
        Else
            If Lb_Fm1_x.Text = "" Or Lb_Fm2_x.Text = "" Or Lb_Fm3_x.Text = "" Then
                Exit Sub
            End If
        End If
        Public_Timer_Msg.Label = Me.Lb_Msg
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
        ' On result 9, KTN gets the computed point at 0 and the returned rows after it.
        If ExcelParts.xls_sten_get(DeleTimerON, DeleTimerOFF, Z1xlapp, chgxldata, Tmp_Data_xyz) = 9 Then     ' 2022/09/26 mod
            ' KTN is one element longer than Tmp_Data_xyz: three returned rows (UBound 2) give
            ' KTN(0 To 3), with rows copied into 1 to 3.
            ReDim KTN(UBound(Tmp_Data_xyz) + 1)
            KTN(0) = KyuTen
            Copy_Matrix(KTN, 1, Tmp_Data_xyz)
        ElseIf JmpErrMsg.ErrNo <> -100 Then
            ' A -100 error number means nothing was found, which the final branch handles by
            ' listing only the computed point.
            GoTo L1
        Else
            ReDim KTN(0)
            KTN(0) = KyuTen
        End If
        ' Fills Cb_求点 and the target coordinate fields from KTN.
        Dsp_Fm_Dt_ZTx(KTN, Cb_求点, Lb_To_x, Lb_To_y, Tb_to_z, MakeFormatPattern(XlsSettings.桁数))
        Tb_斜距離.Text = Format(KyuTen.r, MakeFormatPattern(XlsSettings.桁数))
        Me.Enable_Ctrl(Me.Key_EnableCtrl)
        Me.Tb_距離.[Select]()   ' 2022/05/02 change
        Exit Sub
L1:
        With Me
            If JmpErrMsg.ErrMsg = "" Then
                Msg_Box(Lb_Msg, "Error Sten_Get_Dsp_Fm(既知点から新点)", 1)
            Else
                Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            End If
        End With
    End Sub

    'Cb_求点_KeyPress
    Private Sub Cb_求点_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Cb_求点.KeyPress
        ' On Enter, the flags narrowed by GotFocus are restored and a typed target name is checked
        ' against the sheet. A duplicate puts back a name from KTN; a new name enables 新取込み.
        On Error GoTo L0
        Dim KeyPressAct As Integer
        Dim JitenName As String
        Dim rtn_tenmei As Integer
        ' Marking the key handled keeps the carriage return out of the box.
        If e.KeyChar = vbCr Then
            Enable_Ctrl(Me.Key_EnableCtrl)
            e.Handled = True
            KeyPressAct = 1
            JitenName = Cb_求点.Text

            If JitenName = "" Then Exit Sub
            ' -9 from Same_Sten_Chk means the name is already on the sheet.
            rtn_tenmei = ExcelParts.Same_Sten_Chk(Z1xlapp, JitenName)
            If rtn_tenmei = -9 Then
                Msg_Box(Me.Lb_Msg, "同一測点名が存在します。OK?", 0)
                ' Puts back the name of KTN(Select_ID_求点); if KTN has not been built yet this
                ' raises an error and L0 reports it.
                Cb_求点.Text = KTN(Me.Select_ID_求点).sten
            Else
                Key_EnableCtrl = "0,1,1,1,1,1,1"
                Enable_Ctrl(Key_EnableCtrl)
                Me.Bt_新取込み.Focus()
            End If
            KeyPressAct = 2
        End If
        Exit Sub
L0:
        Select Case KeyPressAct
            Case 1
            Case 2
        End Select
        With Me
            Msg_Box(.Lb_Msg, "Error Cb_求点_KeyPress(既知点から新点)", 1)
        End With
    End Sub

    ''' <summary>
    ''' On Enter, recomputes the target from the distance box and the current offset, marks it in
    ''' CAD, and rebuilds KTN. It then shows KyuTen.r in Tb_斜距離 and moves focus to Cb_求点. Base lines
    ''' are not redrawn.
    ''' </summary>
    Private Sub Tb_距離_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_距離.KeyPress
        Dim Id As Integer
        Dim Kyuri As Double
        Dim chgxyz As Point3D()()
        Dim D_000 As Integer
        On Error GoTo L1
        ' Other keys fall straight through to normal text entry.
        If e.KeyChar = vbCr Then
            e.Handled = True
            ' D_000 records the stage reached, so L1 can tell a bad distance entry (1) from a
            ' later failure (2).
            D_000 = 1
            Kyuri = Double.Parse(Tb_距離.Text)
            D_000 = 2
            KTen_Clear()
            cad_get.RemoveAllPointMark()
            ' Shares H_GetPoi's inner arrays; trimming below replaces only this variable's outer
            ' array.
            chgxyz = H_GetPoi
            ' In straight mode without vertical, only slots 0 and 1 go into the calculation.
            If Rb_直線.Checked = True And RB_Verti.Checked = False Then ReDim Preserve chgxyz(1)
            ' The offset box is parsed here at stage 2, so bad offset text gets the generic
            ' message rather than the distance one.
            KyuTen = 標高計算部品.Get_XYZ_K_to_S(chgxyz, Get_RBtn, KiJyun, Kyuri, Double.Parse(Tb_比高.Text), Me.RB_Verti.Checked)
            chgxldata = ToSpatialPoint(KyuTen)
            Id = ExcelParts.Get_ActId(Z1xlapp)
            CADDownP = DPoint_CVT(chgxldata, Id)
            cad_get.AddPointMark(ZwPointMarkType.zcDot, CADDownP, Z1cddoc)
            Public_Timer_Msg.Label = Me.Lb_Msg
            DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
            DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
            ' Same KTN construction as in Sten_Get_Dsp_Fm: computed point first, then returned
            ' rows, or the computed point alone when ErrNo is -100.
            If ExcelParts.xls_sten_get(DeleTimerON, DeleTimerOFF, Z1xlapp, chgxldata, Tmp_Data_xyz) = 9 Then     ' 2022/09/26 mod
                ReDim KTN(UBound(Tmp_Data_xyz) + 1)
                KTN(0) = KyuTen
                Copy_Matrix(KTN, 1, Tmp_Data_xyz)
            ElseIf JmpErrMsg.ErrNo <> -100 Then
                GoTo L1
            Else
                ReDim KTN(0)
                KTN(0) = KyuTen
            End If
            Dsp_Fm_Dt_ZTx(KTN, Cb_求点, Lb_To_x, Lb_To_y, Tb_to_z, MakeFormatPattern(XlsSettings.桁数))
            Tb_斜距離.Text = Format(KyuTen.r, MakeFormatPattern(XlsSettings.桁数))
            Me.Enable_Ctrl(Me.Key_EnableCtrl)
            ' Focus moves to the target name so the next Enter can confirm or rename the point.
            Me.Cb_求点.[Select]()  ' 2022/05/02 change
        End If
        Exit Sub
L1:
        ' Stage 1 means the distance text would not parse, so the box is reset to "0"; otherwise
        ' the message comes from JmpErrMsg when it has text.
        Select Case D_000
            Case 1
                With Me
                    Msg_Box(.Lb_Msg, "距離の入力に誤りがあります。OK?", 0)
                    .Tb_距離.Text = "0"
                End With
            Case Else
                If JmpErrMsg.ErrMsg = "" Then
                    With Me
                        Msg_Box(.Lb_Msg, "Error Tb_距離_KeyPress(既知点から新点)", 1)
                    End With
                Else
                    Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Mirror of the distance handler: the value typed here goes to Get_XYZ_S_to_S instead of
    ''' Get_XYZ_K_to_S. The computed KyuTen.r is then written to Tb_距離 rather than to this box.
    ''' </summary>
    Private Sub Tb_斜距離_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_斜距離.KeyPress
        On Error GoTo L1
        Dim Id As Integer
        Dim Kyuri As Double
        Dim chgxyz As Point3D()()
        Dim D_000 As Integer
        If e.KeyChar = vbCr Then
            e.Handled = True
            D_000 = 1
            Kyuri = Double.Parse(Tb_斜距離.Text)
            ' The comparison is textual, so any text other than exactly "0" (such as "0.000") also
            ' triggers the notice.
            If Tb_比高.Text <> "0" Then
                Msg_Box(Me.Lb_Msg, "斜距離はｵﾌｾｯﾄ""0""で計算されます。OK?", 0)
            End If
            D_000 = 2
            KTen_Clear()
            cad_get.RemoveAllPointMark()
            chgxyz = H_GetPoi
            If Rb_直線.Checked = True And RB_Verti.Checked = False Then ReDim Preserve chgxyz(1)
            ' The offset text is still passed here, even though the notice above speaks of a zero
            ' offset.
            KyuTen = 標高計算部品.Get_XYZ_S_to_S(chgxyz, Get_RBtn, KiJyun, Kyuri, Double.Parse(Me.Tb_比高.Text), Me.RB_Verti.Checked)
            chgxldata = ToSpatialPoint(KyuTen)
            Id = ExcelParts.Get_ActId(Z1xlapp)
            CADDownP = DPoint_CVT(chgxldata, Id)

            cad_get.AddPointMark(ZwPointMarkType.zcDot, CADDownP, Z1cddoc)
            Public_Timer_Msg.Label = Me.Lb_Msg
            DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
            DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
            If ExcelParts.xls_sten_get(DeleTimerON, DeleTimerOFF, Z1xlapp, chgxldata, Tmp_Data_xyz) = 9 Then     ' 2022/09/26 mod
                ReDim KTN(UBound(Tmp_Data_xyz) + 1)
                KTN(0) = KyuTen
                Copy_Matrix(KTN, 1, Tmp_Data_xyz)
            ElseIf JmpErrMsg.ErrNo <> -100 Then
                GoTo L1
            Else
                ReDim KTN(0)
                KTN(0) = KyuTen
            End If
            Dsp_Fm_Dt_ZTx(KTN, Cb_求点, Lb_To_x, Lb_To_y, Tb_to_z, MakeFormatPattern(XlsSettings.桁数))
            ' The result's r fills the distance box, keeping the two distance boxes consistent
            ' with the last calculation.
            Tb_距離.Text = Format(KyuTen.r, MakeFormatPattern(XlsSettings.桁数))
            Me.Enable_Ctrl(Me.Key_EnableCtrl)
            Me.Cb_求点.Select() ' 2022/04/28 Focus => Select chenge
        End If
        Exit Sub
L1:
        Select Case D_000
            Case 1
                With Me
                    Msg_Box(.Lb_Msg, "斜距離の入力に誤りがあります。OK?", 0)
                    .Tb_斜距離.Text = "0"
                End With
            Case Else
                If JmpErrMsg.ErrMsg = "" Then
                    With Me
                        Msg_Box(.Lb_Msg, "Error Tb_斜距離_KeyPress(既知点から新点)", 1)
                    End With
                Else
                    Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' On Enter, re-reads the offset and distance, keeps the current target name, and recomputes.
    ''' It then reselects the computed point and moves focus according to the import flags the
    ''' reselection produces.
    ''' </summary>
    Private Sub Tb_比高_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_比高.KeyPress
        On Error GoTo L1
        Dim Id As Integer
        Dim OffSet As Double
        Dim Kyuri As Double
        Dim chgxyz As Point3D()()
        Dim D_000 As Integer
        Dim Tenmei As String
        If e.KeyChar = vbCr Then
            Enable_Ctrl(Me.Key_EnableCtrl)
            e.Handled = True
            D_000 = 1
            ' Stage 1 covers only the offset parse; a bad distance box falls under stage 2 and
            ' gets the generic message.
            OffSet = Double.Parse(Tb_比高.Text)
            D_000 = 2
            Kyuri = Double.Parse(Tb_距離.Text)
            ' The name is saved before KTen_Clear empties the box, so a name the user already
            ' typed survives the recalculation.
            Tenmei = Cb_求点.Text
            KTen_Clear()
            If OffSet <> 0 Then
                Msg_Box(Me.Lb_Msg, "斜距離はｵﾌｾｯﾄ""0""で計算されます。OK?", 0)
            End If
            cad_get.RemoveAllPointMark()
            chgxyz = H_GetPoi
            If Rb_直線.Checked = True And RB_Verti.Checked = False Then ReDim Preserve chgxyz(1)
            KyuTen = 標高計算部品.Get_XYZ_K_to_S(chgxyz, Get_RBtn, KiJyun, Kyuri, Double.Parse(Tb_比高.Text), Me.RB_Verti.Checked)
            chgxldata = ToSpatialPoint(KyuTen)
            Id = ExcelParts.Get_ActId(Z1xlapp)
            CADDownP = DPoint_CVT(chgxldata, Id)
            cad_get.AddPointMark(ZwPointMarkType.zcDot, CADDownP, Z1cddoc)
            Public_Timer_Msg.Label = Me.Lb_Msg
            DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
            DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
            If ExcelParts.xls_sten_get(DeleTimerON, DeleTimerOFF, Z1xlapp, chgxldata, Tmp_Data_xyz) = 9 Then     ' 2022/09/26 mod
                ReDim KTN(UBound(Tmp_Data_xyz) + 1)
                KTN(0) = KyuTen
                Copy_Matrix(KTN, 1, Tmp_Data_xyz)
            ElseIf JmpErrMsg.ErrNo <> -100 Then
                GoTo L1
            Else
                ReDim KTN(0)
                KTN(0) = KyuTen
            End If
            ' Restores the saved name onto the computed point so Cb_求点 shows it after refilling.
            KTN(0).sten = Tenmei

            Dsp_Fm_Dt_ZTx(KTN, Cb_求点, Lb_To_x, Lb_To_y, Tb_to_z, MakeFormatPattern(XlsSettings.桁数))
            ' Setting SelectedIndex to 0 can raise Cb_求点_SelectedIndexChanged, which checks the
            ' name against the sheet and rewrites Key_EnableCtrl before the Select Case below
            ' reads it.
            Cb_求点.SelectedIndex = 0
            Tb_斜距離.Text = Format(KyuTen.r, MakeFormatPattern(XlsSettings.桁数))
            Me.Enable_Ctrl(Me.Key_EnableCtrl)
            ' Focus follows the flag string: overwrite-only goes to 上取込み, append-only goes to
            ' 新取込み, and no import goes to the name box.
            Select Case Me.Key_EnableCtrl
                Case "1,0,1,1,1,1,1"
                    Me.Bt_上取込み.Focus()
                Case "0,1,1,1,1,1,1"
                    Me.Bt_新取込み.Focus()
                Case "0,0,1,1,1,1,1"
                    Me.Cb_求点.Select() ' 2022/04/28 Focus => Select chenge
            End Select
        End If
        Exit Sub
L1:
        Select Case D_000
            Case 1
                With Me
                    Msg_Box(.Lb_Msg, "比高の入力に誤りがあります。OK?", 0)
                    .Tb_比高.Text = "0"
                End With
            Case Else
                If JmpErrMsg.ErrMsg = "" Then
                    With Me
                        Msg_Box(.Lb_Msg, "Error Tb_比高_KeyPress(既知点から新点)", 1)
                    End With
                Else
                    Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' On Enter, works out the offset needed for a typed target z, writes it to Tb_比高, and
    ''' recomputes with that offset. The computed point is then shown with exactly the typed z.
    ''' </summary>
    Private Sub Tb_to_z_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_to_z.KeyPress
        On Error GoTo L1
        Dim Id As Integer
        Dim Tenmei As String
        Dim ToZ As Double
        Dim Kyuri As Double
        Dim chgxyz As Point3D()()
        Dim D_000 As Integer
        If e.KeyChar = vbCr Then
            Enable_Ctrl(Me.Key_EnableCtrl)
            e.Handled = True
            D_000 = 1
            ' Stage 1 covers only the z parse; the distance box is parsed later at stage 2.
            ToZ = Double.Parse(Tb_to_z.Text)
            D_000 = 2
            Kyuri = Double.Parse(Tb_距離.Text)
            Tenmei = Cb_求点.Text
            KTen_Clear()
            cad_get.RemoveAllPointMark()
            chgxyz = H_GetPoi
            If Rb_直線.Checked = True And RB_Verti.Checked = False Then ReDim Preserve chgxyz(1)
            ' First pass with offset 0 gives the base height at this position.
            KyuTen = 標高計算部品.Get_XYZ_K_to_S(chgxyz, Get_RBtn, KiJyun, Kyuri, 0, Me.RB_Verti.Checked)
            ' Offset = typed z minus base z; for example, a base z of 12.300 and a typed 15.000
            ' give 2.700, formatted to XlsSettings.桁数 decimals.
            Tb_比高.Text = Format(ToZ - KyuTen.z, MakeFormatPattern(XlsSettings.桁数))
            ' Second pass parses the formatted text back, so the point is computed with the
            ' rounded offset.
            KyuTen = 標高計算部品.Get_XYZ_K_to_S(chgxyz, Get_RBtn, KiJyun, Kyuri, Double.Parse(Tb_比高.Text), Me.RB_Verti.Checked)
            chgxldata = ToSpatialPoint(KyuTen)
            Id = ExcelParts.Get_ActId(Z1xlapp)
            CADDownP = DPoint_CVT(chgxldata, Id)
            cad_get.AddPointMark(ZwPointMarkType.zcDot, CADDownP, Z1cddoc)
            Public_Timer_Msg.Label = Me.Lb_Msg
            DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
            DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
            If ExcelParts.xls_sten_get(DeleTimerON, DeleTimerOFF, Z1xlapp, chgxldata, Tmp_Data_xyz) = 9 Then     ' 2022/09/26 mod
                ReDim KTN(UBound(Tmp_Data_xyz) + 1)
                KTN(0) = KyuTen
                Copy_Matrix(KTN, 1, Tmp_Data_xyz)
            ElseIf JmpErrMsg.ErrNo <> -100 Then
                GoTo L1
            Else
                ReDim KTN(0)
                KTN(0) = KyuTen
            End If
            KTN(0).sten = Tenmei
            ' The typed z overwrites the computed z so the value shown and imported is exactly
            ' what was entered, not the rounded recomputation.
            KTN(0).z = ToZ
            Dsp_Fm_Dt_ZTx(KTN, Cb_求点, Lb_To_x, Lb_To_y, Tb_to_z, MakeFormatPattern(XlsSettings.桁数))
            Cb_求点.SelectedIndex = 0
            Tb_斜距離.Text = Format(KyuTen.r, MakeFormatPattern(XlsSettings.桁数))
            Me.Enable_Ctrl(Me.Key_EnableCtrl)
            Select Case Me.Key_EnableCtrl
                Case "1,0,1,1,1,1,1"
                    Me.Bt_上取込み.Focus()
                Case "0,1,1,1,1,1,1"
                    Me.Bt_新取込み.Focus()
                Case "0,0,1,1,1,1,1"
                    Me.Cb_求点.Select() ' 2022/04/28 Focus => Select chenge
            End Select
        End If
        Exit Sub
L1:
        Select Case D_000
            Case 1
                With Me
                    Msg_Box(.Lb_Msg, "zの入力に誤りがあります。OK?", 0)
                    .Tb_to_z.Text = "0"
                End With
            Case Else
                If JmpErrMsg.ErrMsg = "" Then
                    With Me
                        Msg_Box(.Lb_Msg, "Error Tb_to_z_KeyPress(既知点から新点)", 1)
                    End With
                Else
                    Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Maps the checked shape radio button to the code passed to the drawing and calculation
    ''' helpers (50 to 53). If none is checked it returns the default 0, and if several are checked
    ''' the last one tested wins.
    ''' </summary>
    Private Function Get_RBtn() As Integer
        If Me.Rb_直線.Checked = True Then Get_RBtn = 50
        If Me.Rb_単曲線.Checked = True Then Get_RBtn = 51
        If Me.Rb_直単.Checked = True Then Get_RBtn = 52
        If Me.Rb_単直.Checked = True Then Get_RBtn = 53
    End Function

    ''' <summary>
    ''' Runs only when this button was not already checked; it then sets the four shape buttons
    ''' exclusively by hand. Afterwards it adjusts pick sequencing and the base index, and redraws
    ''' with two or three base points depending on the vertical option.
    ''' </summary>
    Private Sub Rb_直線_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_直線.Click
        If Me.Rb_直線.Checked = False Then
            Rb_直線.Checked = True
            Rb_単曲線.Checked = False
            Rb_直単.Checked = False
            Rb_単直.Checked = False
            LC_InP_Ctrl(50)
            ' The third base point is unused without vertical, so a base index of 3 falls back to
            ' 2.
            If KiJyun = 3 And RB_Verti.Checked = False Then KiJyun = 2
            Calc_Btn_Ctrl()
            Dim Id1 As Integer  ' 2022/09/25 変数名重複 Id => Id1
            Dim TMP_H_GetPoi As Point3D()()
            ' Shares the inner arrays; only the outer array of the copy is trimmed below.
            TMP_H_GetPoi = H_GetPoi
            If RB_Verti.Checked = False Then
                If Lb_Fm1_x.Text = "" Or Lb_Fm2_x.Text = "" Then
                    Exit Sub
                End If
                ' Two base points are drawn; H_GetPoi itself keeps its third slot.
                ReDim Preserve TMP_H_GetPoi(1)
            Else
                If Lb_Fm1_x.Text = "" Or Lb_Fm2_x.Text = "" Or Lb_Fm3_x.Text = "" Then
                    Exit Sub
                End If
            End If
            CAD部品.L_Del_HGP(Z1cddoc, H_GetPoi, -9)    ' 2022/09/25 mod
            Id1 = ExcelParts.Get_ActId(Z1xlapp)
            CAD部品.L_Wrt_HGPall(Z1cddoc, TMP_H_GetPoi, Id1, Get_RBtn, False)
        End If
    End Sub

    ''' <summary>
    ''' Selects this shape exclusively; it redraws only once all three base labels are filled, since
    ''' this mode uses three points.
    ''' </summary>
    Private Sub Rb_単曲線_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_単曲線.Click
        If Me.Rb_単曲線.Checked = False Then
            Rb_直線.Checked = False
            Rb_単曲線.Checked = True
            Rb_直単.Checked = False
            Rb_単直.Checked = False
            LC_InP_Ctrl(51)
            Calc_Btn_Ctrl()
            ' Incomplete sets keep the new mode and button states but draw nothing until the third
            ' pick arrives.
            If Lb_Fm1_x.Text = "" Or Lb_Fm2_x.Text = "" Or Lb_Fm3_x.Text = "" Then
                Exit Sub
            End If
            CAD部品.L_Del_HGP(Z1cddoc, H_GetPoi, -9)    ' 2022/09/25 mod
            Dim Id As Integer
            Id = ExcelParts.Get_ActId(Z1xlapp)
            CAD部品.L_Wrt_HGPall(Z1cddoc, H_GetPoi, Id, Get_RBtn, False)
        End If
    End Sub

    Private Sub Rb_直単_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_直単.Click
        If Me.Rb_直単.Checked = False Then
            Rb_直線.Checked = False
            Rb_単曲線.Checked = False
            Rb_直単.Checked = True
            Rb_単直.Checked = False
            LC_InP_Ctrl(52)
            Calc_Btn_Ctrl()
            If Lb_Fm1_x.Text = "" Or Lb_Fm2_x.Text = "" Or Lb_Fm3_x.Text = "" Then
                Exit Sub
            End If
            CAD部品.L_Del_HGP(Z1cddoc, H_GetPoi, -9)    ' 2022/09/25 mod 
            Dim Id As Integer
            Id = ExcelParts.Get_ActId(Z1xlapp)
            CAD部品.L_Wrt_HGPall(Z1cddoc, H_GetPoi, Id, Get_RBtn, False)
        End If
    End Sub

    Private Sub Rb_単直_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_単直.Click
        If Me.Rb_単直.Checked = False Then
            Rb_直線.Checked = False
            Rb_単曲線.Checked = False
            Rb_直単.Checked = False
            Rb_単直.Checked = True
            LC_InP_Ctrl(53)
            Calc_Btn_Ctrl()
            If Lb_Fm1_x.Text = "" Or Lb_Fm2_x.Text = "" Or Lb_Fm3_x.Text = "" Then
                Exit Sub
            End If
            CAD部品.L_Del_HGP(Z1cddoc, H_GetPoi, -9)    ' 2022/09/25 mod
            Dim Id As Integer
            Id = ExcelParts.Get_ActId(Z1xlapp)
            CAD部品.L_Wrt_HGPall(Z1cddoc, H_GetPoi, Id, Get_RBtn, False)
        End If
    End Sub

    ''' <summary>
    ''' Toggles the vertical option by hand. Turning it on requires three base points and arranges
    ''' for the third pick; turning it off in straight mode drops back to two points and base index
    ''' 2. It then redraws and re-enables the inputs.
    ''' </summary>
    Private Sub Rb_Verti_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_Verti.Click
        Dim Id As Integer
        Dim TMP_H_GetPoi As Point3D()()
        TMP_H_GetPoi = H_GetPoi
        If RB_Verti.Checked = False Then
            ' When two bases are already filled and the third is empty, the next double-click is
            ' sent to slot 2.
            RB_Verti.Checked = True
            If Lb_Fm1_x.Text <> "" And Lb_Fm2_x.Text <> "" And Lb_Fm3_x.Text = "" Then
                基点_Get_Pos = 2        '2005/11/17 change  再作図時に
            End If
            If Lb_Fm1_x.Text = "" Or Lb_Fm2_x.Text = "" Or Lb_Fm3_x.Text = "" Then
                Exit Sub
            End If
        Else
            ' Vertical is turned off; straight mode then needs only two bases, while curved modes
            ' still need three.
            RB_Verti.Checked = False
            If Rb_直線.Checked = True Then
                If Lb_Fm1_x.Text = "" Or Lb_Fm2_x.Text = "" Then
                    Exit Sub
                End If
                ' The third base is no longer used, so a base index of 3 falls back to 2.
                If KiJyun = 3 Then KiJyun = 2
                ReDim Preserve TMP_H_GetPoi(1)
            Else
                If Lb_Fm1_x.Text = "" Or Lb_Fm2_x.Text = "" Or Lb_Fm3_x.Text = "" Then
                    Exit Sub
                End If
            End If
        End If
        ' Refreshes pick sequencing and button states for the new combination before redrawing.
        LC_InP_Ctrl(Me.Get_RBtn())
        Calc_Btn_Ctrl()
        CAD部品.L_Del_HGP(Z1cddoc, H_GetPoi, -9)    '2005/11/30  change(add)
        Id = ExcelParts.Get_ActId(Z1xlapp)
        CAD部品.L_Wrt_HGPall(Z1cddoc, TMP_H_GetPoi, Id, Get_RBtn, False)
        ' Inputs are enabled with both import buttons off, since the displayed target may no
        ' longer match the new drawing.
        Key_EnableCtrl = "0,0,1,1,1,1,1"
        Enable_Ctrl(Key_EnableCtrl)
    End Sub

    ''' <summary>
    ''' Focus on one input narrows the enabled set to that control; the Enter handlers later restore
    ''' the baseline from Key_EnableCtrl.
    ''' </summary>
    Private Sub Cb_求点_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cb_求点.GotFocus
        Enable_Ctrl("0,0,1,0,0,0,0")
    End Sub

    Private Sub Tb_比高_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_比高.GotFocus
        Enable_Ctrl("0,0,0,1,0,0,0")
    End Sub

    Private Sub Tb_距離_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_距離.GotFocus
        ' Both distance boxes stay enabled together while either has focus.
        Enable_Ctrl("0,0,0,0,1,0,1")
    End Sub

    Private Sub Tb_to_z_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_to_z.GotFocus
        Enable_Ctrl("0,0,0,0,0,1,0")
    End Sub

    Private Sub Tb_斜距離_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_斜距離.GotFocus
        Enable_Ctrl("0,0,0,0,1,0,1")
    End Sub

    ''' <summary>
    ''' Applies a seven-field flag string in KeyNo order; any field other than "0" enables its
    ''' control. A string with fewer fields raises an error at the first missing index, which L0
    ''' reports, and controls already handled keep their new state.
    ''' </summary>
    Private Sub Enable_Ctrl(ByVal ONFF As String)
        On Error GoTo L0
        Dim ONOFF_SP() As String
        ' For example, "1,0,1,1,1,1,1" enables 上取込み, disables 新取込み and enables the five inputs.
        ONOFF_SP = ONFF.Split(","c)
        Dim ONOFF As String
        ONOFF = ONOFF_SP(KeyNo.上取込み)
        If ONOFF = "0" Then
            Me.Bt_上取込み.Enabled = False
        Else
            Me.Bt_上取込み.Enabled = True
        End If

        ONOFF = ONOFF_SP(KeyNo.新取込み)
        If ONOFF = "0" Then
            Me.Bt_新取込み.Enabled = False
        Else
            Me.Bt_新取込み.Enabled = True
        End If

        ONOFF = ONOFF_SP(KeyNo.Cb_求点)
        If ONOFF = "0" Then
            Me.Cb_求点.Enabled = False
        Else
            Me.Cb_求点.Enabled = True
        End If

        ONOFF = ONOFF_SP(KeyNo.Tb_比高)
        If ONOFF = "0" Then
            Me.Tb_比高.Enabled = False
        Else
            Me.Tb_比高.Enabled = True
        End If

        ONOFF = ONOFF_SP(KeyNo.Tb_距離)
        If ONOFF = "0" Then
            Me.Tb_距離.Enabled = False
        Else
            Me.Tb_距離.Enabled = True
        End If

        ONOFF = ONOFF_SP(KeyNo.Tb_to_z)
        If ONOFF = "0" Then
            Me.Tb_to_z.Enabled = False
        Else
            Me.Tb_to_z.Enabled = True
        End If

        ONOFF = ONOFF_SP(KeyNo.Tb_斜距離)
        If ONOFF = "0" Then
            Me.Tb_斜距離.Enabled = False
        Else
            Me.Tb_斜距離.Enabled = True
        End If
        Exit Sub
L0:
        Msg_Box(Me.Lb_Msg, "Error Enable_Ctrl(既知点から新点)", 1)
    End Sub

    ''' <summary>
    ''' Makes the first base point the reference, repaints the three buttons, then redraws and
    ''' recalculates in the order Sten_Get_Dsp_Fm needs.
    ''' </summary>
    Private Sub Bt_基点１_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_基点１.Click
        KiJyun = 1
        Calc_Btn_Ctrl()
        CAD_Line_Wrt()
        Sten_Get_Dsp_Fm()
    End Sub

    Private Sub Bt_基点２_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_基点２.Click
        KiJyun = 2
        Calc_Btn_Ctrl()
        CAD_Line_Wrt()
        Sten_Get_Dsp_Fm()
    End Sub

    Private Sub Bt_基点３_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_基点３.Click
        KiJyun = 3
        Calc_Btn_Ctrl()
        CAD_Line_Wrt()
        Sten_Get_Dsp_Fm()
    End Sub

#Region "ﾎﾞﾀﾝをｸﾘｯｸした時"
    ''' <summary>
    ''' Highlights the button for the current KiJyun in (255,192,192) and paints the other two in
    ''' (205,255,215). In straight mode without vertical it disables the third base controls, since
    ''' only two points are used there.
    ''' </summary>
    Private Sub Calc_Btn_Ctrl()
        With Me
            Select Case KiJyun
                Case 1
                    .Bt_基点１.BackColor = Color.FromArgb(255, 255, 192, 192)
                    .Bt_基点２.BackColor = Color.FromArgb(255, 205, 255, 215)
                    .Bt_基点３.BackColor = Color.FromArgb(255, 205, 255, 215)
                Case 2
                    .Bt_基点１.BackColor = Color.FromArgb(255, 205, 255, 215)
                    .Bt_基点２.BackColor = Color.FromArgb(255, 255, 192, 192)
                    .Bt_基点３.BackColor = Color.FromArgb(255, 205, 255, 215)
                Case 3
                    .Bt_基点１.BackColor = Color.FromArgb(255, 205, 255, 215)
                    .Bt_基点２.BackColor = Color.FromArgb(255, 205, 255, 215)
                    .Bt_基点３.BackColor = Color.FromArgb(255, 255, 192, 192)
            End Select
            ' The third base list and button are enabled again in every other mode, including
            ' straight mode with vertical on.
            If Rb_直線.Checked = True And RB_Verti.Checked = False Then
                .Bt_基点３.Enabled = False
                .Cb_基点３.Enabled = False
            Else
                .Bt_基点３.Enabled = True
                .Cb_基点３.Enabled = True
            End If
        End With
    End Sub
#End Region

    ''' <summary>
    ''' Overwrites existing sheet data with the current target after checking that a data sheet is
    ''' open and active and that the user confirms.
    ''' </summary>
    Private Sub Bt_上取込み_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_上取込み.Click
        On Error GoTo L0
        If runapp.xldoc = -9 Then
            With Me
                Msg_Box(.Lb_Msg, "ｴﾗｰ　ﾃﾞｰﾀｼｰﾄがありません。OK?", 0)
            End With
            Exit Sub
        End If
        Dim Id As Integer
        Id = ExcelParts.Get_ActId(Z1xlapp)    '2005/11/18  add
        ' Same data-sheet test as in LButtonDblck: ctrl(1) of the active entry must be 1.
        If XLIdx(Id).ctrl(1) <> 1 Then
            With Me
                Msg_Box(.Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            End With
            Exit Sub
        End If
        Dim xlwda As MsgBoxResult
        xlwda = MsgBox("ﾃﾞｰﾀを上書き取込みします。", MsgBoxStyle.OkCancel)
        If xlwda = MsgBoxResult.Cancel Then Exit Sub
        Dim XYZ1 As Point3D()()
        ReDim XYZ1(0)
        ' KTN is wrapped as the single list that GetXYZ_GetP expects, together with the typed name
        ' and z text.
        XYZ1(0) = KTN
        chgxldata = GetXYZ_GetP(XYZ1, Cb_求点.Text, 0, Tb_to_z.Text, 0)
        ' IntStep stays at -100 during the sheet write and goes back to 100 once it returns.
        M_form.IntStep = -100
        Public_Timer_Msg.Label = Me.Lb_Msg
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
        ExcelParts.XLS_data_Set(DeleTimerON, DeleTimerOFF, Z1xlapp, chgxldata)
        M_form.IntStep = 100
        Exit Sub
L0:
        With Me
            Msg_Box(.Lb_Msg, "Error Bt_上取込み_Click(既知点から新点)", 1)
        End With
    End Sub

    ''' <summary>
    ''' Appends the target as a new sheet row. After the index update succeeds it draws a station
    ''' mark in CAD and switches the buttons so only overwriting remains.
    ''' </summary>
    Private Sub Bt_新取込み_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_新取込み.Click
        On Error GoTo L0
        If runapp.xldoc = -9 Then
            With Me
                Msg_Box(.Lb_Msg, "ｴﾗｰ　ﾃﾞｰﾀｼｰﾄがありません。OK?", 0)
            End With
            Exit Sub
        End If
        Dim Id As Integer
        Id = ExcelParts.Get_ActId(Z1xlapp)
        If XLIdx(Id).ctrl(1) <> 1 Then
            With Me
                Msg_Box(.Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            End With
            Exit Sub
        End If
        ' An empty name is refused, and focus returns to the name box.
        If Me.Cb_求点.Text = "" Then
            With Me
                Msg_Box(.Lb_Msg, "測点を入力して下さい。OK?", 0)
                .Cb_求点.[Select]()     ' 2022/05/02　change
            End With
            Exit Sub
        End If
        ' Targets the row two past XLIdx(Id).ctrl(0); for example, 10 gives row 12.
        SetLineNo = XLIdx(Id).ctrl(0) + 2
        Dim XYZ1 As Point3D()()
        ReDim XYZ1(0)
        XYZ1(0) = KTN
        chgxldata = GetXYZ_GetP(XYZ1, Me.Cb_求点.Text, 0, Me.Tb_to_z.Text, 0)
        M_form.IntStep = -100   '2005/11/29 add
        ExcelParts.WritePointCells(Z1xlapp, chgxldata, SetLineNo)
        ' Cells are written before the index entry is added; -9 from the index step sends control
        ' to L0.
        If DAO関係.XLS_shtidex_add(Id, chgxldata, SetLineNo) <> -9 Then
            SetLineNo = SetLineNo + 1
            M_form.IntStep = 100    '2005/11/29 add
            cad_get.RemoveAllPointMark()
            CAD部品.CAD_Wrt_MkStn(Z1cddoc, Id, chgxldata)
            ' After a successful append only 上取込み stays enabled of the two imports, so pressing
            ' again cannot append the same point a second time.
            Me.Key_EnableCtrl = "1,0,1,1,1,1,1"
            Enable_Ctrl(Me.Key_EnableCtrl)
        Else
            GoTo L0
        End If
        Exit Sub
L0:
        ' Restores IntStep if the failure happened while it was held at -100.
        If M_form.IntStep = -100 Then M_form.IntStep = 100
        With Me
            Msg_Box(.Lb_Msg, "Error Bt_新取込み_Click(既知点から新点)" & JmpErrMsg.ErrMsg, 1)
        End With
    End Sub

    ''' <summary>
    ''' Keeps 基点_Get_Pos consistent with the shape mode. Straight mode without vertical cancels a
    ''' pending third pick. Otherwise, when idle with slots 0 and 1 named and slot 2 unnamed, the
    ''' next pick goes to slot 2.
    ''' </summary>
    Private Sub LC_InP_Ctrl(ByVal LCF As Integer)

        ' Names in element 0 of each slot serve as the filled flags, which is why Form_Clear
        ' blanks them.
        If LCF = 50 And RB_Verti.Checked = False Then
            If 基点_Get_Pos = 2 Then 基点_Get_Pos = 0
        ElseIf 基点_Get_Pos = 0 And H_GetPoi(0)(0).sten <> "" And H_GetPoi(1)(0).sten <> "" And H_GetPoi(2)(0).sten = "" Then
            基点_Get_Pos = 2        '2005/11/18 change(add)
        End If
    End Sub

    ''' <summary>
    ''' Collects the rows chosen in the three base lists. Rtn(0).ctrl0 is set to 9 when every needed
    ''' list has a selection and to -9 otherwise.
    ''' </summary>
    Private Function H_GP_Get() As Point3D()
        On Error GoTo L1
        Dim ln_KTen As Integer
        Dim ln_KiJyun1 As Integer
        Dim ln_KiJyun3 As Integer
        Dim Rtn() As Point3D
        ReDim Rtn(2)
        ln_KTen = Cb_基点１.SelectedIndex
        ln_KiJyun1 = Cb_基点２.SelectedIndex
        ln_KiJyun3 = Cb_基点３.SelectedIndex
        ' Two-point mode requires only the first two lists; Rtn(2) is then left at its default
        ' value.
        If Me.Rb_直線.Checked = True And RB_Verti.Checked = False Then
            If ln_KTen < 0 Or ln_KiJyun1 < 0 Then GoTo ErrJmpound
        Else
            If ln_KTen < 0 Or ln_KiJyun1 < 0 Or ln_KiJyun3 < 0 Then GoTo ErrJmpound
            Rtn(2) = H_GetPoi(2)(ln_KiJyun3)
        End If
        Rtn(0) = H_GetPoi(0)(ln_KTen)
        Rtn(1) = H_GetPoi(1)(ln_KiJyun1)
        ' The marker is written after the copies, so it is carried on the returned point rather
        ' than on H_GetPoi.
        Rtn(0).ctrl0 = 9        '有効な基点が取得できた時(Seek_search用)
        Return Rtn
' After reporting the error, control falls through into ErrJmpound and returns the array marked
' invalid.
L1:
        With Me
            Msg_Box(.Lb_Msg, "Error H_GP_Get(既知点から新点)", 1)
        End With
ErrJmpound:
        Rtn(0).ctrl0 = -9        '無効な基点が取得できた時
        Return Rtn
    End Function

#Region " メッセージクリック"
    ''' <summary>
    ''' Hides the message label on click unless a timer message is still pending; a hold value of
    ''' -100 leaves it unchanged.
    ''' </summary>
    Friend Sub Lb_Msg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        If runapp.xlHld = -100 Then Exit Sub
        If Public_Timer_Msg.Msg = "" Then Me.Lb_Msg.Visible = False
    End Sub
#End Region
End Class
