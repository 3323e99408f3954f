' Runs a CAD point-picking dialog for a cross-section output. Each snapped left click in the
' connected CAD view is looked up in the active Excel data sheet, and the candidate points it
' returns become one entry of the jagged array H_GetPoi. That entry is drawn as a work line in CAD
' and shown in one of four combo-box slots. InpStep counts the clicks, and Dsp_Dt_Index marks
' which four stored points the slots show; the scroll bar, the undo button and the combo boxes all
' move or edit that same window. The write button clears the temporary drawing and sets JyuSet to
' 10, so the next snapped click places the data. Ending goes through a confirm-by-label step
' tracked in EndFlg.
Option Explicit On 

Public Class 断面出力
    Inherits CommonForm
    Friend M_form As fm_main
    Friend xlapp As Excel.Application
    Friend cddoc As zwDrawCAD.Document
    Friend WithEvents cad_get As zwDrawCAD.Tool
    Friend chgxldata As spacsv
    ''' <summary>
    ''' Step of the next click. It starts at 1 with nothing picked and is n+1 after n points are
    ''' stored, so the newest point sits at H_GetPoi(InpStep - 2).
    ''' </summary>
    Friend InpStep As Int32
    ''' <summary>
    ''' Holds InpStep as it was just before the last click or undo changed it.
    ''' </summary>
    Friend P_IpStp As Int32
    ''' <summary>
    ''' One entry per picked point, each being the candidate list returned for that click; ctrl0 of
    ''' the entry's element 0 records which candidate is selected. With nothing picked it holds one
    ''' cleared placeholder entry, so Length &gt; 1 means at least two points.
    ''' </summary>
    Friend H_GetPoi()() As Point3D
    ''' <summary>
    ''' True while cad_get is connected; the DisConnect handler checks it so that a disconnect is
    ''' handled only once.
    ''' </summary>
    Friend CAD_Con_Flg As Boolean = False
    ''' <summary>
    ''' First and last H_GetPoi index shown in the four slots. Once the slots are full the span is
    ''' 3, e.g. (1,4) after five points.
    ''' </summary>
    Friend Dsp_Dt_Index(1) As Int32
    ''' <summary>
    ''' Scroll bar value at the last refresh, compared in VSBar_Scroll to tell the direction and
    ''' size of a move.
    ''' </summary>
    Friend ScBarVal As Integer
    ''' <summary>
    ''' Group handle of the arrow drawn at the second point; CADRemoveAt's return value is stored
    ''' back here when the arrow is removed.
    ''' </summary>
    Friend ArwDB As Integer
    ''' <summary>
    ''' 10 while waiting for the placement click after WriteButton; the full reset sets it to -10.
    ''' </summary>
    Friend JyuSet As Integer
    ''' <summary>
    ''' Set True once the placement click has written the data, and False when placement mode
    ''' starts.
    ''' </summary>
    Friend SetedFlg As Boolean

    Dim Pcddoc As zwDrawCAD.Document
    ''' <summary>
    ''' End state: -9 normal, 9 while the discard question is shown on Lb_Msg, -100 to end without
    ''' asking.
    ''' </summary>
    Dim EndFlg As Integer = -9

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    '************************************************************************
    '　機能：Form_Load処理
    '　引数：なし
    '************************************************************************
    Private Sub 断面出力_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandle

        With Me
            ' The slots only allow picking from the stored candidate lists, not typed text. The
            ' full reset below sets the step, point data and window to their start values.
            .Cbox_P0.DropDownStyle = ComboBoxStyle.DropDownList
            .Cbox_P1.DropDownStyle = ComboBoxStyle.DropDownList
            .Cbox_P2.DropDownStyle = ComboBoxStyle.DropDownList
            .Cbox_P3.DropDownStyle = ComboBoxStyle.DropDownList
            .断面出力_NG.BringToFront()
            .Lb_Msg.Visible = False
        End With

        Call Jyu_Form_Clear(10)
        Call Fm_Color_Ctl(Me)

        Exit Sub
ErrorHandle:
        Msg_Box(Lb_Msg, "Error 断面出力_Load(断面出力)", 1)
    End Sub

    '************************************************************************
    '　機能：終了処理
    '　引数：なし
    '************************************************************************
    Private Sub M_Jyu_End_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Jyu_End.Click
        ' With two or more points picked and EndFlg still -9, the first call only asks: it shows
        ' the question on Lb_Msg, disables the menus and sets EndFlg to 9. A left click on the
        ' label then sets -100 and calls this again, which takes the cleanup branch. Fewer points,
        ' or -100 from the Closed handler, go straight to cleanup.
        On Error GoTo ErrorHandle

        'CADﾃﾞｰﾀ採取中のとき
        If EndFlg = -9 AndAlso H_GetPoi.Length > 1 Then
            Msg_Box(Lb_Msg, "破棄終了します。OK?" & vbCrLf & vbCrLf & "ｷｬﾝｾﾙは右ｸﾘｯｸ", 0)
            WriteButton.Enabled = False
            M_Jyu_End.Enabled = False
            CAD設定.Enabled = False
            EndFlg = 9
        Else
            'LWORK層のクリアとH_GetPoiの解放
            Call L_Del_HGP(cddoc, H_GetPoi, -9)
            'HACHIMARK層のポリラインのクリア
            ArwDB = CADRemoveAt(cddoc, ArwDB)
            'Holdが解除されるまで待つ(0.2秒)
            Call Hold_Ctrl(200)
            'ダミー用ｼｰﾄを切り離し
            Call DMY_Write(xlapp, M_form)
            ' Runs last, after the CAD layers are cleared and the dummy sheet is detached, because
            ' it disconnects cad_get and hands control back to the main form.
            Call Jyu_End_Ope()
        End If

        Exit Sub
ErrorHandle:
        Msg_Box(Lb_Msg, "Error M_Jyu_End_Click(断面出力)", 1)
    End Sub

    ''' <summary>
    ''' Clears point marks, disconnects from CAD and shows the main form again.
    ''' </summary>
    Private Sub Jyu_End_Ope()
        '終了処理
        On Error GoTo ErrorHandle

        With Me
            .cad_get.RemoveAllPointMark()
            ' Cleared before DisConnect so that, if disconnecting raises cad_get's DisConnect
            ' event, cad_get_DisConnect sees False and returns early.
            .CAD_Con_Flg = False
            .cad_get.DisConnect()
        End With

        ' Skips the error message on success. The error path also falls through to JmpNext, so the
        ' main form is shown again even when the disconnect fails.
        GoTo JmpNext

ErrorHandle:
        Msg_Box(Lb_Msg, "Error Jyu_End_Ope(断面出力)", 1)
JmpNext:

        'Form_Mainを表示する
        M_form.Visible = True
        M_form.Activate()

    End Sub

    '************************************************************************
    '　機能：各項目のデータクリア
    '　引数：［in］OpeFlg = 10     ：フォームロード時
    '************************************************************************
    Private Sub Jyu_Form_Clear(ByVal OpeFlg As Integer)
        ' Always empties the four slots, zeroes their coordinate labels and collapses the scroll
        ' bar to 0..0. Only OpeFlg 10 also resets the step to 1, H_GetPoi to one cleared
        ' placeholder entry, the window to (0,0) and JyuSet to -10. Undo passes -10 to clear the
        ' display while keeping the picked data.
        On Error GoTo ErrorHandle

        With Me
            .Cbox_P0.Items.Clear()
            .Cbox_P1.Items.Clear()
            .Cbox_P2.Items.Clear()
            .Cbox_P3.Items.Clear()
            .Cbox_P0.Text = ""
            .Cbox_P1.Text = ""
            .Cbox_P2.Text = ""
            .Cbox_P3.Text = ""
            .LB_P0_x.Text = "0.0000"
            .LB_P0_y.Text = "0.0000"
            .LB_P0_z.Text = "0.0000"
            .LB_P1_x.Text = "0.0000"
            .LB_P1_y.Text = "0.0000"
            .LB_P1_z.Text = "0.0000"
            .LB_P2_x.Text = "0.0000"
            .LB_P2_y.Text = "0.0000"
            .LB_P2_z.Text = "0.0000"
            .LB_P3_x.Text = "0.0000"
            .LB_P3_y.Text = "0.0000"
            .LB_P3_z.Text = "0.0000"
            .VSBar.LargeChange = 1
            .VSBar.SmallChange = 1
            .VSBar.Maximum = 0
            .VSBar.Minimum = 0
            If OpeFlg = 10 Then
                .InpStep = 1
                .H_GetPoi = New Point3D(0)() {New Point3D(0) {}}
                .Dsp_Dt_Index(0) = 0
                .Dsp_Dt_Index(1) = 0
                .JyuSet = -10
                .ScBarVal = 0
                Call XYZ_Clear(H_GetPoi(0), 0)
            End If
        End With
        Exit Sub
ErrorHandle:
        Msg_Box(Lb_Msg, "Error Jyu_Form_Clear(断面出力)", 1)

    End Sub

    '************************************************************************
    '　機能：Activate処理
    '　引数：なし
    '************************************************************************
    Private Sub 断面出力_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        '前処理中は下記の動作をさせない（ループ防止）
        If runapp.xlHld = -100 Then Exit Sub

        ' If any CAD or Excel handle is marked -9, the session cannot go on. The CAD drawing is
        ' cleaned up if still connected, and control returns to the main form.
        If runapp.cdapp = -9 Or _
            runapp.cddoc = -9 Or _
            runapp.xldoc = -9 Or _
            runapp.xlapp = -9 Then

            If CAD_Con_Flg = True Then
                'LWORK層のクリアとH_GetPoiの解放
                Call L_Del_HGP(cddoc, H_GetPoi, -9)
                'HACHIMARK層のポリラインのクリア
                ArwDB = CADRemoveAt(cddoc, ArwDB)
                cad_get.RemoveAllPointMark()
                CAD_Con_Flg = False
                cad_get.DisConnect()
                cad_get = Nothing
            End If
            'Form_Mainを表示する
            M_form.Visible = True
            M_form.Activate()
            Exit Sub
        End If

        With Me
            ' Otherwise the form is kept above other windows and connects to CAD once. Connect's
            ' result becomes the connected flag, so a failed connect is tried again on the next
            ' activation.
            If .TopMost = False Then
                .TopMost = True
            End If

            If CAD_Con_Flg = False Then
                CAD_Con_Flg = .cad_get.Connect()
            End If
        End With

        Dim IwC As Long
        Dim RC As Long

        ' Finds this form's window by its caption text and brings it to the foreground.
        IwC = CLng(FindWindow(vbNullString, "断面出力"))
        RC = SetForegroundWindow(CType(IwC, IntPtr))

    End Sub

    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect
        ' Runs the shared DisConnect routine on the form's thread through Invoke, passing the view
        ' and this form's caption. The flag is then cleared so later disconnect events are
        ' ignored.
        If CAD_Con_Flg = False Then Exit Sub
        Me.Invoke(New Dele_DisConnect(AddressOf DisConnect), New Object() {vw, Me.Text})
        CAD_Con_Flg = False
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim IwC As Long
        Dim FmName As String

        ' A double-click on the non-client area (&HA3) is first handled normally. The form then
        ' drops TopMost, and its window, found by caption, is passed to CloseWindow. Other
        ' messages go straight to the base.
        Select Case m.Msg
            Case &HA3 'WM_NCLBUTTONDBLCLK
                MyBase.WndProc(m)
                FmName = Me.Text
                IwC = CLng(FindWindow(vbNullString, FmName))
                Me.TopMost = False
                Call CloseWindow(CType(IwC, IntPtr))
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

    '************************************************************************
    '　機能：Closed処理
    '　引数：[In]sender As system.object：呼び出し元オブジェクト
    '　　　　[In]e As system.EventArgs：イベント情報
    '************************************************************************
    Private Sub Ctl_Box_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Closing the form runs the same end path, without the question, since the form is gone.
        EndFlg = -100
        Call M_Jyu_End_Click(Nothing, Nothing)
    End Sub


    ''' <summary>
    ''' Handles one click on the form's thread. In placement mode (JyuSet 10) it writes the picked
    ''' data at the clicked point and resets the form. Otherwise it looks the point up in the active
    ''' data sheet and stores the returned candidates as the next point.
    ''' </summary>
    Private Sub LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)
        On Error GoTo ErrorHandle

        Public_Timer_Msg.Label = Lb_Msg
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
        ' CheckLineState returning -9 stops the click: its message is shown and the end and
        ' settings menus are disabled.
        If CheckLineState(DeleTimerON, DeleTimerOFF, xlapp) = -9 Then
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            M_Jyu_End.Enabled = False
            CAD設定.Enabled = False
            Exit Sub
        End If

        Dim ActId As Integer = Get_ActId(xlapp)
        ' The active sheet's index entry must have ctrl(1) = 1 to count as a data sheet. In
        ' placement mode such a click is dropped without the warning.
        If XLIdx(ActId).ctrl(1) <> 1 Then
            If JyuSet <> 10 Then
                Me.Activate()
                Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            End If
            Exit Sub
        End If

        With Me
            ' Clears the previous click's marker before snapping; a click that does not snap does
            ' nothing else.
            .cad_get.RemoveAllPointMark()

            'スナップ処理
            If CType(CType(vw.Document, zwDrawCAD.Document).Snap, zwDrawCAD.Snap).Snapping(DownPoint, vw) = True Then
                'CADデータが取得可か？
                Call CAD_getdat(cddoc, cddoc.Application)

                ' Placement click: after writing, the message label goes back to its normal color.
                ' The full reset sets JyuSet back to -10 and InpStep to 1, so the next click
                ' starts a new pick.
                If JyuSet = 10 Then
                    'ダミー用ｼｰﾄへ座標値を記述する
                    縦断出力部品.Wrt_DMN_DataP(cddoc, H_GetPoi, DownPoint)

                    .SetedFlg = True
                    .MainMessageLabel.Text = ""
                    If OperationHelpMenu = 1 Then
                        .MainMessageLabel.BackColor = Color.FromKnownColor(KnownColor.Control)
                    Else
                        .MainMessageLabel.BackColor = Color.FromArgb(255, 240, 210, 240)
                    End If
                    Call Jyu_Form_Clear(10)
                Else
                    'スナップマークを表示する
                    .cad_get.AddPointMark(CType(1, zwDrawCAD.ZwPointMarkType), DownPoint, cddoc)
                    ' cdget_xldat finds the sheet data for this point. xls_sten_get returns 9 on
                    ' success and fills Tmp_Data_xyz with the candidate list.
                    .chgxldata = cdget_xldat(DownPoint, ActId)

                    Dim z_Cell As String = MakeFormatPattern(XlsSettings.桁数)

                    Public_Timer_Msg.Label = Lb_Msg
                    If xls_sten_get(DeleTimerON, _
                                    DeleTimerOFF, _
                                    .xlapp, _
                                    .chgxldata, _
                                    Tmp_Data_xyz) = 9 Then
                        ' P_IpStp keeps the step from before this click. Each case stores
                        ' Tmp_Data_xyz as entry InpStep - 1, selects candidate 0 through ctrl0 and
                        ' advances InpStep.
                        .P_IpStp = .InpStep
                        Select Case .InpStep
                            Case 1
                                Call Dsp_Fm_Data(Tmp_Data_xyz, .Cbox_P0, .LB_P0_x, .LB_P0_y, .LB_P0_z, _
                                              z_Cell, True, 0)
                                ' The first point replaces the placeholder entry instead of
                                ' appending to it, so H_GetPoi then has exactly one entry.
                                .H_GetPoi = New Point3D(0)() {Tmp_Data_xyz}
                                .H_GetPoi(0)(0).ctrl0 = 0
                                .Cbox_P0.SelectedIndex = 0
                                .InpStep += 1
                            Case 2
                                Call Dsp_Fm_Data(Tmp_Data_xyz, .Cbox_P1, .LB_P1_x, .LB_P1_y, .LB_P1_z, _
                                             z_Cell, True, 0)
                                ReDim Preserve H_GetPoi(1)
                                .H_GetPoi(1) = Tmp_Data_xyz
                                .H_GetPoi(1)(0).ctrl0 = 0
                                .Cbox_P1.SelectedIndex = 0
                                Call L_Wrt_HGP(cddoc, .H_GetPoi, ActId, 50)
                                ' The arrow needs two points, so it is drawn only at the second
                                ' click. Its group handle is kept in ArwDB for undo and cleanup.
                                ArwDB = Ret_Grp_DB(cddoc)
                                Call Wrt_Arrow(cddoc, ArwDB, .H_GetPoi, ActId)
                                ' For slots 1 to 3 the window start stays 0, and its end follows
                                ' the newest point.
                                .Dsp_Dt_Index(1) = .InpStep - 1
                                .InpStep += 1
                            Case 3
                                Call Dsp_Fm_Data(Tmp_Data_xyz, .Cbox_P2, .LB_P2_x, .LB_P2_y, .LB_P2_z, _
                                             z_Cell, True, 0)
                                ReDim Preserve H_GetPoi(2)
                                .H_GetPoi(2) = Tmp_Data_xyz
                                .H_GetPoi(2)(0).ctrl0 = 0
                                .Cbox_P2.SelectedIndex = 0
                                Call L_Wrt_HGP(cddoc, .H_GetPoi, ActId, 50)
                                .Dsp_Dt_Index(1) = .InpStep - 1
                                .InpStep += 1
                            Case 4
                                Call Dsp_Fm_Data(Tmp_Data_xyz, .Cbox_P3, .LB_P3_x, .LB_P3_y, .LB_P3_z, _
                                             z_Cell, True, 0)
                                ReDim Preserve H_GetPoi(3)
                                .H_GetPoi(3) = Tmp_Data_xyz
                                .H_GetPoi(3)(0).ctrl0 = 0
                                .Cbox_P3.SelectedIndex = 0
                                Call L_Wrt_HGP(cddoc, .H_GetPoi, ActId, 50)
                                .Dsp_Dt_Index(1) = .InpStep - 1
                                .InpStep += 1
                            Case Else '.InpStep >= 5
                                ' From the fifth point on, the window slides to the newest four.
                                ' With InpStep 5 the entry goes to index 4 and the window becomes
                                ' (1,4); Dsp_FmDt_Fresh_D then refills the slots from it.
                                ReDim Preserve H_GetPoi(.InpStep - 1)
                                .H_GetPoi(.InpStep - 1) = Tmp_Data_xyz
                                .H_GetPoi(.InpStep - 1)(0).ctrl0 = 0
                                .Dsp_Dt_Index(0) = .InpStep - 4
                                .Dsp_Dt_Index(1) = .InpStep - 1
                                Call Dsp_FmDt_Fresh_D(Me, .H_GetPoi, .InpStep - 1)
                                Call L_Wrt_HGP(cddoc, .H_GetPoi, ActId, 50)
                                .InpStep += 1
                        End Select
                    ElseIf JmpErrMsg.ErrNo <> -100 Then
                        GoTo ErrorHandle
                    End If
                    ' The scroll bar is fitted to the new window and its value saved, so the next
                    ' Scroll event measures movement from here.
                    Call VS_Bar_Ctrl(.VSBar, Me.Dsp_Dt_Index)
                    .ScBarVal = .VSBar.Value
                End If
            End If
        End With
        Exit Sub

ErrorHandle:
        If JmpErrMsg.ErrMsg = "" Then
            Msg_Box(Lb_Msg, "Error cad_get_LButtonDown(断面出力)", 1)
        Else
            Call Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        End If

    End Sub

    Private Sub cad_get_LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDown
        '左クリックンされたときの処理を行う
        Try
            ' Invoke runs LButtonDown on the form's own thread so it can update controls. Any
            ' exception thrown through Invoke is shown in a message box instead of leaving the
            ' event.
            Me.Invoke(New Dele_LButtonDown(AddressOf LButtonDown), New Object() {vw, DownPoint})
        Catch ex As Exception
            MsgBox(ex.Message & " cad_get_LButtonDown")
        End Try
    End Sub

    Private Sub Cbox_P0_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbox_P0.SelectedIndexChanged
        On Error GoTo ErrorHandle

        ' Slot 0 of the four-slot window. ReQ_CBox_JG maps the slot to an H_GetPoi index,
        ' returning -9 when no point is there. The chosen candidate number goes into ctrl0 of that
        ' point's element 0, where the stored selection is kept. SelectedIndex -1, as after the
        ' slots are cleared, is ignored.
        Dim id As Int32 = Cbox_P0.SelectedIndex
        If id < 0 Then Exit Sub

        Dim z_Cell As String = MakeFormatPattern(XlsSettings.桁数)
        Dim chk As Int32 = ReQ_CBox_JG(0, Dsp_Dt_Index)
        If chk = -9 Then Exit Sub
        H_GetPoi(chk)(0).ctrl0 = id
        With Me
            .Cbox_P0.Text = H_GetPoi(chk)(id).sten
            .LB_P0_x.Text = Format(H_GetPoi(chk)(id).x, z_Cell)
            .LB_P0_y.Text = Format(H_GetPoi(chk)(id).y, z_Cell)
            .LB_P0_z.Text = Format(H_GetPoi(chk)(id).z, z_Cell)
        End With
        Exit Sub

ErrorHandle:
        Msg_Box(Lb_Msg, "Error Cbox_P0_SelectedIndexChanged(断面出力)", 1)
    End Sub

    Private Sub Cbox_P1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbox_P1.SelectedIndexChanged
        On Error GoTo ErrorHandle

        ' Same as slot 0, for slot 1 of the window.
        Dim id As Int32 = Cbox_P1.SelectedIndex
        If id < 0 Then Exit Sub

        Dim z_Cell As String = MakeFormatPattern(XlsSettings.桁数)
        Dim chk As Int32 = ReQ_CBox_JG(1, Dsp_Dt_Index)
        If chk = -9 Then Exit Sub
        H_GetPoi(chk)(0).ctrl0 = id
        With Me
            .Cbox_P1.Text = H_GetPoi(chk)(id).sten
            .LB_P1_x.Text = Format(H_GetPoi(chk)(id).x, z_Cell)
            .LB_P1_y.Text = Format(H_GetPoi(chk)(id).y, z_Cell)
            .LB_P1_z.Text = Format(H_GetPoi(chk)(id).z, z_Cell)
        End With
        Exit Sub

ErrorHandle:
        Msg_Box(Lb_Msg, "Error Cbox_P1_SelectedIndexChanged(断面出力)", 1)
    End Sub

    Private Sub Cbox_P2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbox_P2.SelectedIndexChanged
        On Error GoTo ErrorHandle

        ' Same as slot 0, for slot 2 of the window.
        Dim id As Int32 = Cbox_P2.SelectedIndex
        If id < 0 Then Exit Sub

        Dim z_Cell As String = MakeFormatPattern(XlsSettings.桁数)
        Dim chk As Int32 = ReQ_CBox_JG(2, Dsp_Dt_Index)
        If chk = -9 Then Exit Sub
        H_GetPoi(chk)(0).ctrl0 = id
        With Me
            .Cbox_P2.Text = H_GetPoi(chk)(id).sten
            .LB_P2_x.Text = Format(H_GetPoi(chk)(id).x, z_Cell)
            .LB_P2_y.Text = Format(H_GetPoi(chk)(id).y, z_Cell)
            .LB_P2_z.Text = Format(H_GetPoi(chk)(id).z, z_Cell)
        End With
        Exit Sub

ErrorHandle:
        Msg_Box(Lb_Msg, "Error Cbox_P2_SelectedIndexChanged(断面出力)", 1)
    End Sub

    Private Sub Cbox_P3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbox_P3.SelectedIndexChanged
        On Error GoTo ErrorHandle

        ' Same as slot 0, for slot 3 of the window.
        Dim id As Int32 = Cbox_P3.SelectedIndex
        If id < 0 Then Exit Sub

        Dim z_Cell As String = MakeFormatPattern(XlsSettings.桁数)
        Dim chk As Int32 = ReQ_CBox_JG(3, Dsp_Dt_Index)
        If chk = -9 Then Exit Sub
        H_GetPoi(chk)(0).ctrl0 = id
        With Me
            .Cbox_P3.Text = H_GetPoi(chk)(id).sten
            .LB_P3_x.Text = Format(H_GetPoi(chk)(id).x, z_Cell)
            .LB_P3_y.Text = Format(H_GetPoi(chk)(id).y, z_Cell)
            .LB_P3_z.Text = Format(H_GetPoi(chk)(id).z, z_Cell)
        End With
        Exit Sub

ErrorHandle:
        Msg_Box(Lb_Msg, "Error Cbox_P3_SelectedIndexChanged(断面出力)", 1)
    End Sub

    '************************************************************************
    '　機能：一つ前に戻る
    '　引数：なし
    '************************************************************************
    Private Sub 断面出力_NG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 断面出力_NG.Click
        Dim ArryNo As Int32

        On Error GoTo ErrorHandle
        If InpStep = 1 Then Exit Sub
        ' Undo is ignored while waiting for the placement click.
        If JyuSet = 10 Then Exit Sub

        With Me
            .cad_get.RemoveAllPointMark()
            ' InpStep - 2 is the index of the newest point, and its work line is removed from CAD.
            Call L_Del_HGP(cddoc, H_GetPoi, .InpStep - 2)
        End With

        ' At InpStep 3 the point being undone is the second one, the click that drew the arrow, so
        ' the arrow is removed too.
        If InpStep = 3 Then
            ArwDB = CADRemoveAt(cddoc, ArwDB)
        End If

        ' ArryNo is the index of the point that becomes newest: InpStep 6 (points 0 to 4) gives 3,
        ' and H_GetPoi is cut to entries 0 to 3. Undoing the only point (InpStep 2) gives -1, so
        ' the array is rebuilt as one cleared placeholder, as after a full reset.
        ArryNo = InpStep - 3

        If ArryNo < 0 Then
            ArryNo = 0
            ReDim H_GetPoi(0)
            ReDim H_GetPoi(0)(0)
            Call XYZ_Clear(H_GetPoi(0), 0)
        Else
            ReDim Preserve H_GetPoi(ArryNo)
        End If

        With Me
            ' The window ends at the new newest point and starts three earlier once more than four
            ' points remain, e.g. ArryNo 5 gives (2,5); otherwise it starts at 0.
            If ArryNo < 4 Then
                .Dsp_Dt_Index(0) = 0
            Else
                .Dsp_Dt_Index(0) = ArryNo - 3
            End If
            .Dsp_Dt_Index(1) = ArryNo
        End With

        ' -10 clears only the slots and scroll bar; the kept points are then written back into the
        ' slots.
        Call Jyu_Form_Clear(-10)
        Call Dsp_FmDt_Fresh_D(Me, H_GetPoi, ArryNo)

        Me.P_IpStp = Me.InpStep

        ' InpStep goes back by one after P_IpStp has recorded the old step, and the scroll bar is
        ' fitted to the new window.
        Me.InpStep -= 1
        Call VS_Bar_Ctrl(VSBar, Me.Dsp_Dt_Index)
        Me.ScBarVal = Me.VSBar.Value

        Exit Sub
ErrorHandle:
        Msg_Box(Lb_Msg, "Error 断面出力_NG_Click(断面出力)", 1)

    End Sub

    '************************************************************************
    '　機能：スクロールバー操作
    '　引数：[In]sender As System.Object：呼び出し元オブジェクト
    '　　　　[In]e As System.Windows.Forms.ScrollEventArgs：イベント情報
    '************************************************************************
    Private Sub VSBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VSBar.Scroll
        ' Moves the four-point window by comparing the new bar value with ScBarVal. A lower value
        ' moves the window back: by one, or, for a jump of more than one, to start at the bar
        ' value. A higher value moves only a full window with points beyond its end: by one, or,
        ' for a jump, to start at the bar value.
        On Error GoTo ErrorHandle

        Dim Dsp_Max_Index As Integer = H_GetPoi.Length
        If Me.ScBarVal = Me.VSBar.Value Then
            Exit Sub
        ElseIf Me.ScBarVal > Me.VSBar.Value Then
            '↓を押したとき
            If Me.Dsp_Dt_Index(0) > 0 Then
                If Me.ScBarVal - Me.VSBar.Value > 1 Then
                    Me.Dsp_Dt_Index(0) = Me.VSBar.Value
                    Me.Dsp_Dt_Index(1) = Me.Dsp_Dt_Index(0) + 3
                Else
                    Me.Dsp_Dt_Index(0) -= 1
                    Me.Dsp_Dt_Index(1) -= 1
                End If
            End If
        ElseIf Dsp_Max_Index - 1 > Me.Dsp_Dt_Index(1) Then
            If Me.Dsp_Dt_Index(1) - Me.Dsp_Dt_Index(0) = 3 Then
                '↑を押したとき
                If Me.ScBarVal - Me.VSBar.Value < -1 Then
                    ' For a jump, the window end is clamped to the last point. Example: 10 points,
                    ' window (2,5), bar jumps from 2 to 8; 8 + 3 is not below 10, so the window
                    ' becomes (6,9).
                    If Me.VSBar.Value + 3 < Dsp_Max_Index Then
                        Me.Dsp_Dt_Index(0) = Me.VSBar.Value
                        Me.Dsp_Dt_Index(1) = Me.Dsp_Dt_Index(0) + 3
                    Else
                        Me.Dsp_Dt_Index(1) = Dsp_Max_Index - 1
                        Me.Dsp_Dt_Index(0) = Me.Dsp_Dt_Index(1) - 3
                    End If
                Else
                    Me.Dsp_Dt_Index(0) += 1
                    Me.Dsp_Dt_Index(1) += 1
                End If
            End If
        End If

        '取得表示中のｲﾝﾃﾞｯｸｽ値を格納
        Me.ScBarVal = Me.VSBar.Value
        ' The slots are refilled using the window's end index.
        Call Dsp_FmDt_Fresh_D(Me, H_GetPoi, Dsp_Dt_Index(1))

        Exit Sub
ErrorHandle:
        Msg_Box(Lb_Msg, "Error VSBar_Scroll(断面出力)", 1)
    End Sub

    '************************************************************************
    '　機能：配置書込
    '　引数：[In]sender As System.Object：呼び出し元オブジェクト
    '　　　　[In]e As System.EventArgs：イベント情報
    '************************************************************************
    Private Sub M_Jyu_Wrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WriteButton.Click
        ' Needs the CAD document and at least two picked points. It removes the temporary work
        ' lines and arrow and switches to placement mode; LButtonDown writes the data itself on
        ' the next snapped click.
        On Error GoTo ErrorHandle
        If runapp.cddoc = -9 Then Exit Sub

        Call cad_get.RemoveAllPointMark()

        If H_GetPoi.Length > 1 Then
            'CADデータを削除
            Call L_Del_HGP(cddoc, H_GetPoi, -9)
            'HACHIMARK層のポリラインのクリア
            ArwDB = CADRemoveAt(cddoc, ArwDB)
            '配置点のクリック設定
            If H_GetPoi.Length > 1 Then
                ' JyuSet 10 makes the next snapped click write the data at that point. It also
                ' blocks undo and silences the not-a-data-sheet warning.
                JyuSet = 10
                SetedFlg = False
                MainMessageLabel.Text = "配置点をクリックして下さい。"
                MainMessageLabel.BackColor = Color.FromArgb(255, 115, 250, 120)
            End If
        End If

        Exit Sub
ErrorHandle:
        Msg_Box(Lb_Msg, "Error M_Jyu_Wrt(断面出力)", 1)
    End Sub

    ''' <summary>
    ''' Sets the settings menu checks from CadParameters when the menu opens. 測点描画 uses -10 for
    ''' M_C_OFF, -15 for M_C_ZOF and 15 for M_C_ZON, and 文字角 uses 0, 45 and 90; any other value
    ''' leaves those checks unchanged. 線描画 -10 means off, and any other value counts as on.
    ''' </summary>
    Private Sub Menu_Ctrl()
        With Me
            Select Case CadParameters.測点描画
                Case -10
                    .M_C_ZON.Checked = False
                    .M_C_ZOF.Checked = False
                    .M_C_OFF.Checked = True
                Case -15
                    .M_C_ZOF.Checked = True
                    .M_C_ZON.Checked = False
                    .M_C_OFF.Checked = False
                Case 15
                    .M_C_ZOF.Checked = False
                    .M_C_ZON.Checked = True
                    .M_C_OFF.Checked = False
            End Select

            If CadParameters.線描画 = -10 Then
                .M_L_ON.Checked = False
                .M_L_OFF.Checked = True
            Else
                .M_L_ON.Checked = True
                .M_L_OFF.Checked = False
            End If

            Select Case CadParameters.文字角
                Case 0
                    .M_Dsp_0.Checked = True
                    .M_Dsp_45.Checked = False
                    .M_Dsp_90.Checked = False
                Case 45
                    .M_Dsp_0.Checked = False
                    .M_Dsp_45.Checked = True
                    .M_Dsp_90.Checked = False
                Case 90
                    .M_Dsp_0.Checked = False
                    .M_Dsp_45.Checked = False
                    .M_Dsp_90.Checked = True
            End Select
        End With
    End Sub

    Private Sub CAD設定_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles CAD設定.Popup
        Call Menu_Ctrl()
    End Sub

    Private Sub M_L_ON_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_L_ON.Click
        ' Each menu handler from here on checks its own item, unchecks the others in its group and
        ' stores the matching code in CadParameters. These are the same codes Menu_Ctrl reads
        ' back.
        M_L_ON.Checked = True
        M_L_OFF.Checked = False
        CadParameters.線描画 = 10
    End Sub

    Private Sub M_L_OFF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_L_OFF.Click
        M_L_ON.Checked = False
        M_L_OFF.Checked = True
        CadParameters.線描画 = -10
    End Sub

    Private Sub M_C_ZOF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_C_ZOF.Click
        M_C_ZOF.Checked = True
        M_C_ZON.Checked = False
        M_C_OFF.Checked = False
        CadParameters.測点描画 = -15
    End Sub

    Private Sub M_C_ZON_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_C_ZON.Click
        M_C_ZOF.Checked = False
        M_C_ZON.Checked = True
        M_C_OFF.Checked = False
        CadParameters.測点描画 = 15
    End Sub

    Private Sub M_C_OFF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_C_OFF.Click
        M_C_ZON.Checked = False
        M_C_ZOF.Checked = False
        M_C_OFF.Checked = True
        CadParameters.測点描画 = -10
    End Sub

    Private Sub M_Dsp_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Dsp_0.Click
        M_Dsp_0.Checked = True
        M_Dsp_45.Checked = False
        M_Dsp_90.Checked = False
        CadParameters.文字角 = 0
    End Sub

    Private Sub M_Dsp_45_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Dsp_45.Click
        M_Dsp_0.Checked = False
        M_Dsp_45.Checked = True
        M_Dsp_90.Checked = False
        CadParameters.文字角 = 45
    End Sub

    Private Sub M_Dsp_90_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Dsp_90.Click
        M_Dsp_0.Checked = False
        M_Dsp_45.Checked = False
        M_Dsp_90.Checked = True
        CadParameters.文字角 = 90
    End Sub


    Friend Sub Lb_Msg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        '前処理中は右クリック（消去）操作を無効にする
        If runapp.xlHld = -100 Then Exit Sub

        ' A left click dismisses the label and re-enables the end and settings menus. It is
        ' ignored while Public_Timer_Msg still holds a message.
        If Public_Timer_Msg.Msg <> "" Then Exit Sub

        'ラベルを閉じる
        Lb_Msg.Visible = False

        'メニュー操作しない場合
        If M_Jyu_End.Enabled = False Then

            '各種のメニュー操作を有効にする
            M_Jyu_End.Enabled = True
            CAD設定.Enabled = True

        End If

        ' EndFlg 9 means the discard question is showing, so this click answers yes: -100 makes
        ' M_Jyu_End_Click run its cleanup branch.
        If EndFlg = 9 Then
            EndFlg = -100
            M_Jyu_End_Click(Nothing, Nothing)
        End If

    End Sub

    Private Sub Lb_Msg_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Lb_Msg.MouseDown
        ' A right click is the cancel answer. The label is hidden, the write, end and settings
        ' menus are re-enabled, and EndFlg returns to -9, so the next end request asks again.
        If e.Button = MouseButtons.Right Then
            Me.Lb_Msg.Visible = False
            WriteButton.Enabled = True
            M_Jyu_End.Enabled = True
            CAD設定.Enabled = True
            EndFlg = -9
        End If
    End Sub

End Class
