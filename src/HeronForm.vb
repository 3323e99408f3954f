' Lets the user pick three surveyed stations by clicking in the CAD drawing, looks each click up
' in the active Excel data sheet, and computes the triangle's side lengths and Heron area,
' collecting each confirmed triangle as a row of workTable with a running total. InpStep drives
' the picking: clicks at steps 1 to 3 fill Cbox_P0 to Cbox_P2 from the candidate points kept in
' H_GetPoi and draw a preview group whose id is held in Answer.CadDbId, OK at step 4 stores the
' triangle, and a later click at step 4 chains the next triangle from the previous one. Cancel
' steps back one stage and removes what that stage drew. F_End_Flg and Ten_OUT_Flg turn the
' message label into a prompt that a left click accepts and a right click cancels. The finished
' table can be discarded, exported to the sheet, edited through RowMoveDeleteForm or drawn as a
' development figure.
Imports zwDrawCAD
Imports Excel

Public Class HeronForm : Inherits CommonForm
    ''' <summary>
    ''' Main form; End_Ope and Activated make it visible and activate it again when this form ends
    ''' or loses its CAD or Excel side.
    ''' </summary>
    Friend M_form As fm_main
    Friend ExcelApplication As Excel.Application
    Friend CadDocument As zwDrawCAD.Document
    Friend WithEvents cad_get As zwDrawCAD.Tool
    ''' <summary>
    ''' Sheet lookup result for the last CAD click, built by cdget_xldat and passed on to
    ''' xls_sten_get or to ten_OUT_Dra.
    ''' </summary>
    Friend ChangedXlData As 初期設定.spacsv
    ''' <summary>
    ''' Picking stage: 1 to 3 while the corners are clicked, 4 once a full triangle is shown and OK
    ''' may run, 5 after a click at step 4 has chained a triangle; clicks at 5 and above are ignored
    ''' unless a development drawing is being placed.
    ''' </summary>
    Friend InpStep As Integer
    ''' <summary>
    ''' Three slots, one per corner; each slot holds every candidate point found for that corner's
    ''' click, and the matching combo's SelectedIndex picks the candidate used.
    ''' </summary>
    Friend H_GetPoi()() As 初期設定.Point3D
    ''' <summary>
    ''' Two alternative corner sets of three, filled by H_PPP_Set at step 4; set 0 is shown first,
    ''' and Cancel at step 5 switches to set 1, marking its first point's ctrl0 with -100 so that
    ''' the next Cancel goes back instead.
    ''' </summary>
    Friend H_Tmp_GetP()()() As 初期設定.Point3D
    ''' <summary>
    ''' Passed to cal_lng and to the CAD writers; it mirrors CadParameters.he_Z, where 0 gives False
    ''' and any other value gives True.
    ''' </summary>
    Friend Z_Check As Boolean = True
    ''' <summary>
    ''' Grid row last clicked; the station move and delete menus act on it only while it is below
    ''' workTable.Rows.Count.
    ''' </summary>
    Friend DBG_Slct_Row As Integer
    Friend CTextMenu As ContextMenu
    ''' <summary>
    ''' Copies of the station move and delete menu items, shown as the grid's context menu and
    ''' disposed in End_Ope.
    ''' </summary>
    Friend CTxtMn_Clone() As MenuItem
    Friend WithEvents workTable As DataTable
    Friend dsp_Data As DataSet
    Friend Answer As HeronFormParts.H_Anser
    Friend ThreePoints() As 初期設定.Point3D
    ''' <summary>
    ''' Scratch positions of the two tail entities that Cancel at step 4 removes from the preview
    ''' group.
    ''' </summary>
    Friend TmpCadDb(1) As Integer
    ''' <summary>
    ''' -9 in normal use, 9 while the discard prompt waits for an answer, -100 to end without asking
    ''' (set by the prompt's left click, by closing the form and after export).
    ''' </summary>
    Friend F_End_Flg As Integer
    Friend CadConnected As Boolean = False
    ''' <summary>
    ''' Grid margins measured at load, used by SizeChanged to stretch the grid with the form.
    ''' </summary>
    Friend G_Size_Ctl As HeronFormParts.Grd_Size
    Friend H_Row_Ope As RowMoveDeleteForm
    ''' <summary>
    ''' Entity ids filled when the table is drawn to CAD; CAD_WrkTbl_Del erases them when the start
    ''' station changes.
    ''' </summary>
    Friend CadDbIds(2) As Integer
    ''' <summary>
    ''' -9 after an invalid start-station entry, which keeps Calc_Sten editable; 9 once an Enter was
    ''' processed without error.
    ''' </summary>
    Friend Keta_NG_Flg As Integer
    ''' <summary>
    ''' 9 while waiting for the click that places the development drawing; -9 once it is placed or
    ''' cancelled.
    ''' </summary>
    Friend Ten_OUT_Flg As Integer
    ''' <summary>
    ''' Code sets -9 while it refills the combo boxes so their SelectedIndexChanged handlers return
    ''' early, and 9 just before the last selection so that handler recomputes the lengths once.
    ''' </summary>
    Friend Combo_Cal_Flg As Integer '-9でｺﾝﾎﾞ未対応

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "フォームロード"
    Private Sub ﾍﾛﾝﾌｫｰﾑ_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0

        With Me
            .Calc_Sten.Text = "1"
            .InpStep = 1
            .Cbox_P0.DropDownStyle = ComboBoxStyle.DropDownList
            .Cbox_P1.DropDownStyle = ComboBoxStyle.DropDownList
            .Cbox_P2.DropDownStyle = ComboBoxStyle.DropDownList
            .Z_Check = (CadParameters.he_Z <> 0)
            Me.Calc_Chk_Z.Checked = (CadParameters.he_Z <> 0)  '0ならFalse/-1（ｵﾌﾟｼｮﾝ指定なし）はTrue
            .TBox_Keta.Text = Format(CadParameters.桁数)
            .F_End_Flg = -9
            .Lb_Msg.Visible = False
            ' Three corner slots, and two alternative sets of three corners for chaining.
            ReDim .H_GetPoi(2)
            ReDim .H_Tmp_GetP(1)
            ReDim .H_Tmp_GetP(0)(2)
            ReDim .H_Tmp_GetP(1)(2)
        End With

        ' Combos and coordinate labels start blank, with zeros.
        Call H_Form_Clear()

        Answer = New HeronFormParts.H_Anser
        Answer.ID = 0

        ' The working table is bound to the grid through dsp_Data by Gri_Pro_Set.
        workTable = New DataTable("H_Table")
        Call HeronFormParts.make_table(workTable)
        dsp_Data = New DataSet
        Call HeronFormParts.Gri_Pro_Set(Calc_DtGrid, dsp_Data, workTable)

        CTextMenu = New ContextMenu
        ReDim CTxtMn_Clone(1)
        CTxtMn_Clone(0) = New MenuItem
        CTxtMn_Clone(1) = New MenuItem
        ' CloneMenu copies keep the originals' Click handlers, so the grid's right-click menu runs
        ' M_Sten_Mov_Click and M_Sten_Del_Click.
        CTxtMn_Clone(0) = M_Sten_Mov.CloneMenu
        CTxtMn_Clone(1) = M_Sten_Del.CloneMenu
        CTxtMn_Clone(0).Text = "測点移動"
        CTxtMn_Clone(1).Text = "測点削除"
        CTextMenu.MenuItems.Add(CTxtMn_Clone(0))
        CTextMenu.MenuItems.Add(CTxtMn_Clone(1))
        Calc_DtGrid.ContextMenu = CTextMenu

        DBG_Slct_Row = 0

        ' Index 0 holds the grid's left and top offsets, index 1 the right and bottom gaps; e.g. a
        ' form 800 wide with the grid at X 10 and 700 wide leaves a right gap of 90.
        G_Size_Ctl = New HeronFormParts.Grd_Size
        G_Size_Ctl.XValues(0) = Calc_DtGrid.Location.X
        G_Size_Ctl.YValues(0) = Calc_DtGrid.Location.Y
        G_Size_Ctl.XValues(1) = Me.Width - Calc_DtGrid.Location.X - Calc_DtGrid.Width
        G_Size_Ctl.YValues(1) = Me.Height - Calc_DtGrid.Location.Y - Calc_DtGrid.Height

        Call Fm_Color_Ctl(Me)

        Exit Sub
L0:
        Call Msg_Box(Me.Lb_Msg, "Error ﾍﾛﾝﾌｫｰﾑ_Load", 1)
    End Sub
#End Region
#Region "自変数終了処理"
    ''' <summary>
    ''' Releases the table, menus and helpers, clears CAD point marks and disconnects the CAD tool;
    ''' the main form is shown again even when a step fails, because L0 falls through to L1.
    ''' </summary>
    Private Sub End_Ope()
        On Error GoTo L0
        With Me
            .CTextMenu.Dispose()
            .workTable.Dispose()
            .dsp_Data.Dispose()
            .CTxtMn_Clone(0).Dispose()
            .CTxtMn_Clone(1).Dispose()
            .Answer.Dispose()
            .G_Size_Ctl.Dispose()
            .CTextMenu = Nothing
            .workTable = Nothing
            .dsp_Data = Nothing
            .CTxtMn_Clone(0) = Nothing
            .CTxtMn_Clone(1) = Nothing
            .Answer = Nothing
            .G_Size_Ctl = Nothing
            ' Point marks are cleared while the tool is still connected, before DisConnect.
            .cad_get.RemoveAllPointMark()
            .CadConnected = False
            .cad_get.DisConnect()
        End With
        GoTo L1
L0:
        Call Msg_Box(Lb_Msg, "Error End_Ope(ﾍﾛﾝﾌｫｰﾑ)", 1)
L1:
        M_form.Visible = True
        M_form.Activate()
    End Sub
#End Region
#Region "終了"
    Private Sub Menu_Calc_End_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Calc_End.Click
        On Error GoTo L0

        ' With rows to lose and nothing confirmed yet, only the prompt is shown and the menus
        ' locked; a left click on the message re-enters here through Lb_Msg_Click with F_End_Flg
        ' -100, a right click restores -9.
        If F_End_Flg = -9 AndAlso workTable.Rows.Count <> 0 Then
            Call Msg_Box(Lb_Msg, "計算ﾃﾞｰﾀを破棄終了します。OK?" & vbCrLf & "（破棄終了しても作図ﾃﾞｰﾀは残ります。）" & vbCrLf & vbCrLf & "ｷｬﾝｾﾙは右ｸﾘｯｸ", 0)
            Menu_Calc_End.Enabled = False
            Menu_Calc_Get.Enabled = False
            Menu_Sten.Enabled = False
            F_End_Flg = 9
            Exit Sub
        End If

        ' Only the uncommitted preview group is removed; drawings already written for table rows
        ' stay, as the prompt says.
        Answer.CadDbId = CadPartDrawing.CADRemoveAt(CadDocument, Answer.CadDbId)
        Call HeronFormParts.Hold_Ctrl(200)
        Call ExcelPartsB.DMY_Write(ExcelApplication, M_form)
        Call End_Ope()
        Exit Sub
L0:
        Call Msg_Box(Lb_Msg, "Error Menu_Calc_End_Click", 1)
    End Sub
#End Region
#Region "取込終了"
    ''' <summary>
    ''' An empty table does nothing; otherwise the rows go to the Excel sheet, the sheet index is
    ''' rebuilt and the form ends.
    ''' </summary>
    Private Sub Menu_Calc_Get_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Calc_Get.Click
        On Error GoTo L0

        If workTable.Rows.Count = 0 Then Exit Sub
        Answer.CadDbId = CadPartDrawing.CADRemoveAt(CadDocument, Answer.CadDbId)
        Call HeronFormParts.Hold_Ctrl(200)

        ' IntStep stays -100 if the index rebuild returns -9, since that jumps to L0 and leaves
        ' the form open; it becomes 100 only after success.
        M_form.IntStep = -100
        Call HeronFormParts.Out_Xls_Sheet(ExcelApplication, workTable)

        Public_Timer_Msg.Label = Lb_Msg
        ' The timer delegates let the Excel helpers show progress in Lb_Msg during the long call.
        DeleTimerON = New 初期設定.Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New 初期設定.Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
        If DAO関係.XLS_idx_add(DeleTimerON, DeleTimerOFF, ExcelApplication) = -9 Then GoTo L0

        M_form.IntStep = 100
        F_End_Flg = -100
        Call End_Ope()
        Exit Sub
L0:
        Call Msg_Box(Lb_Msg, "Error Menu_Calc_Get_Click(ﾍﾛﾝﾌｫｰﾑ)" & JmpErrMsg.ErrMsg, 1)
    End Sub
#End Region
#Region "frame Clear"
    Private Sub H_Form_Clear()
        On Error GoTo L0
        With Me
            .Cbox_P0.Text = ""
            .Cbox_P1.Text = ""
            .Cbox_P2.Text = ""
            .Point0XLabel.Text = "0.0000"
            .Point0YLabel.Text = "0.0000"
            .Point0ZLabel.Text = "0.0000"
            .Point1XLabel.Text = "0.0000"
            .Point1YLabel.Text = "0.0000"
            .Point1ZLabel.Text = "0.0000"
            .Point2XLabel.Text = "0.0000"
            .Point2YLabel.Text = "0.0000"
            .Point2ZLabel.Text = "0.0000"
        End With
        Exit Sub
L0:
    End Sub
#End Region
#Region "左クリック"
    ''' <summary>
    ''' Handles one CAD click on the UI thread: either places the development drawing or adds the
    ''' next corner, depending on Ten_OUT_Flg and InpStep.
    ''' </summary>
    Private Sub LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)
        ' At step 5 and above only a pending development placement is still accepted.
        If InpStep > 4 And Ten_OUT_Flg <> 9 Then Exit Sub
        On Error GoTo L2
        Public_Timer_Msg.Label = Lb_Msg
        DeleTimerON = New 初期設定.Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New 初期設定.Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
        If ExcelParts.CheckLineState(DeleTimerON, DeleTimerOFF, ExcelApplication) = -9 Then
            Call Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            Exit Sub
        End If
        Dim Get_ActId As Integer = ExcelParts.Get_ActId(ExcelApplication)
        ' The click is used only while the active sheet is marked as a data sheet (ctrl(1) = 1).
        If XLIdx(Get_ActId).ctrl(1) <> 1 Then
            Me.Activate()
            Call Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If
        cad_get.RemoveAllPointMark()
        ' A click that does not snap to a CAD object is dropped silently.
        If vw.Document.Snap.Snapping(DownPoint, vw) = False Then Exit Sub
        cad_get.AddPointMark(ZwPointMarkType.zwPointMarkType_Cross, DownPoint, CadDocument)
        Me.ChangedXlData = 関数.cdget_xldat(DownPoint, Get_ActId)
        Dim str As String = 関数.MakeFormatPattern(初期設定.XlsSettings.桁数)

        ' Ten_OUT_Flg must be reset before Lb_Msg_Click, because that handler returns early while
        ' it is 9 and the message would stay up.
        If Ten_OUT_Flg = 9 Then
            Ten_OUT_Flg = -9
            cad_get.RemoveAllPointMark()
            Call Lb_Msg_Click(Nothing, Nothing)
            Call ten_OUT_Dra(ChangedXlData, DownPoint)
            Exit Sub
        End If

        With Me
            Public_Timer_Msg.Label = Lb_Msg
            ' A return of 9 means the clicked object matched the sheet, and Tmp_Data_xyz then
            ' holds its candidate points.
            If ExcelParts.xls_sten_get(DeleTimerON, DeleTimerOFF, .ExcelApplication, .ChangedXlData, 初期設定.Tmp_Data_xyz) = 9 Then
                ' A -9 from Same_P_Chk, which compares the new candidates with the corners already
                ' held up to InpStep, drops the click without advancing.
                If Same_P_Chk(H_GetPoi, 初期設定.Tmp_Data_xyz, InpStep) = -9 Then Exit Sub
                Select Case InpStep
                    ' The first corner is only displayed; nothing is drawn until a second corner
                    ' exists.
                    Case Is = 1 '始めの1点
                        Call Dsp_Fm_Data(初期設定.Tmp_Data_xyz, .Cbox_P0, .Point0XLabel, .Point0YLabel, .Point0ZLabel, str, True, 0)
                        H_GetPoi(0) = 初期設定.Tmp_Data_xyz
                        .Cbox_P0.SelectedIndex = 0
                        InpStep = InpStep + 1
                    Case Is = 2 '次の1点
                        Call Dsp_Fm_Data(初期設定.Tmp_Data_xyz, .Cbox_P1, .Point1XLabel, .Point1YLabel, .Point1ZLabel, str, True, 0)
                        H_GetPoi(1) = 初期設定.Tmp_Data_xyz
                        .Cbox_P1.SelectedIndex = 0
                        InpStep = InpStep + 1
                        ' The second corner starts a new CAD group for the preview and draws the
                        ' first side into it.
                        Answer.CadDbId = CAD部品.Ret_Grp_DB(CadDocument)
                        ReDim ThreePoints(1)
                        ThreePoints(0) = H_GetPoi(0)(Cbox_P0.SelectedIndex)
                        ThreePoints(0).ctrl0 = 10
                        ThreePoints(1) = H_GetPoi(1)(Cbox_P1.SelectedIndex)
                        ThreePoints(1).ctrl0 = 10
                        Call CAD部品.L_Wrt_PP(CadDocument, Me.Answer.CadDbId, ThreePoints, Get_ActId)
                    Case Is = 3 '次の1点
                        Call Dsp_Fm_Data(初期設定.Tmp_Data_xyz, .Cbox_P2, .Point2XLabel, .Point2YLabel, .Point2ZLabel, str, True, 0)
                        H_GetPoi(2) = 初期設定.Tmp_Data_xyz
                        .Cbox_P2.SelectedIndex = 0
                        InpStep = InpStep + 1
                        ' Preserve keeps the two corners already set from step 2.
                        ReDim Preserve ThreePoints(2)
                        ThreePoints(2) = H_GetPoi(2)(Cbox_P2.SelectedIndex)
                        ThreePoints(2).ctrl0 = 10
                        ' Answer.CadDbId is 0 here when step 3 is reached after a Cancel from step
                        ' 5 reset it and a further Cancel stepped back, so the group is created
                        ' and the first two corners refilled.
                        If Answer.CadDbId = 0 Then
                            Answer.CadDbId = CAD部品.Ret_Grp_DB(CadDocument)
                            ThreePoints(0) = H_GetPoi(0)(Cbox_P0.SelectedIndex)
                            ThreePoints(0).ctrl0 = 10
                            ThreePoints(1) = H_GetPoi(1)(Cbox_P1.SelectedIndex)
                            ThreePoints(1).ctrl0 = 10
                        End If
                        Call CAD部品.L_Wrt_PP(CadDocument, Me.Answer.CadDbId, ThreePoints, Get_ActId)
                    Case Is = 4
                        ' Chaining happens only while Answer.CadDbId is 0, as OK and a Cancel at
                        ' step 5 leave it; a click at step 4 with a preview still pending is
                        ' ignored.
                        If Answer.CadDbId = 0 AndAlso H_PPP_Set(H_GetPoi, 初期設定.Tmp_Data_xyz, H_Tmp_GetP) <> -9 Then '<> -9の条件は、Insｐが３つとも同じ場合、「戻る」をしたときにインスｐを見つけない。
                            Combo_Cal_Flg = -9
                            Answer.CadDbId = CAD部品.Ret_Grp_DB(CadDocument)
                            ' Set 0 from H_PPP_Set replaces all three corners, each becoming a
                            ' single-candidate slot.
                            H_GetPoi(0) = H_Tmp_GetP(0)(0)
                            Call Dsp_Fm_Data(H_Tmp_GetP(0)(0), .Cbox_P0, .Point0XLabel, .Point0YLabel, .Point0ZLabel, str, True, 0)
                            .Cbox_P0.SelectedIndex = 0
                            H_GetPoi(1) = H_Tmp_GetP(0)(1)
                            Call Dsp_Fm_Data(H_Tmp_GetP(0)(1), .Cbox_P1, .Point1XLabel, .Point1YLabel, .Point1ZLabel, str, True, 0)
                            .Cbox_P1.SelectedIndex = 0
                            H_GetPoi(2) = H_Tmp_GetP(0)(2)
                            Call Dsp_Fm_Data(H_Tmp_GetP(0)(2), .Cbox_P2, .Point2XLabel, .Point2YLabel, .Point2ZLabel, str, True, 0)
                            Combo_Cal_Flg = 9
                            .Cbox_P2.SelectedIndex = 0
                            .Cbox_P2.Refresh()
                            ThreePoints(0) = H_GetPoi(0)(Cbox_P0.SelectedIndex)
                            ThreePoints(0).ctrl0 = 10
                            ThreePoints(1) = H_GetPoi(1)(Cbox_P1.SelectedIndex)
                            ThreePoints(1).ctrl0 = 10
                            ThreePoints(2) = H_GetPoi(2)(Cbox_P2.SelectedIndex)
                            ThreePoints(2).ctrl0 = 10
                            Call CAD部品.L_Wrt_PP(CadDocument, Me.Answer.CadDbId, ThreePoints, Get_ActId)
                            ' Step 5 marks a chained triangle that can be accepted with OK or
                            ' switched to set 1 with Cancel.
                            InpStep = InpStep + 1
                        End If
                    Case Else
                End Select
            Else
                ' ErrNo -100 is ignored silently; other failures are reported at L2.
                If JmpErrMsg.ErrNo = -100 Then
                Else
                    GoTo L2 '-9の場合は無条件に抜ける・-8は全抜け
                End If
            End If
        End With
        Exit Sub
L2:
        If JmpErrMsg.ErrMsg = "" Then
            Call Msg_Box(Lb_Msg, "Error cad_get_LButtonDown(ﾍﾛﾝﾌｫｰﾑ)", 1)
        Else
            Call Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        End If
    End Sub
    ''' <summary>
    ''' The CAD tool raises this event outside the UI thread, so the work is marshalled onto the
    ''' form's thread with Invoke.
    ''' </summary>
    Private Sub cad_get_LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDown
        Me.Invoke(New Dele_LButtonDown(AddressOf LButtonDown), New Object() {vw, DownPoint})
    End Sub
#End Region
#Region "1つ戻る"
    ''' <summary>
    ''' Undoes the last stage: steps 2 to 4 clear one corner and its drawing and drop InpStep by
    ''' one, step 5 swaps or restores corners, and step 1 does nothing.
    ''' </summary>
    Private Sub ﾍﾛﾝ_NG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        On Error GoTo L0
        Dim str As String
        Dim Cancel_Flg As Integer
        With Me
            Select Case InpStep
                Case Is = 1
                Case Is = 2
                    .Cbox_P0.Items.Clear()
                    .Cbox_P0.Text = ""
                    .Point0XLabel.Text = "0.0000"
                    .Point0YLabel.Text = "0.0000"
                    .Point0ZLabel.Text = "0.0000"
                    .Cbox_P0.Enabled = False
                    InpStep = InpStep - 1
                ' At step 3 only two corners exist, so the whole preview group is removed.
                Case Is = 3
                    .Cbox_P1.Items.Clear()
                    .Cbox_P1.Text = ""
                    .Point1XLabel.Text = "0.0000"
                    .Point1YLabel.Text = "0.0000"
                    .Point1ZLabel.Text = "0.0000"
                    .Cbox_P1.Enabled = False
                    InpStep = InpStep - 1
                    Answer.CadDbId = CadPartDrawing.CADRemoveAt(CadDocument, Answer.CadDbId)
                    Call CadDocument.Redraw()
                Case Is = 4
                    .Cbox_P2.Items.Clear()
                    .Cbox_P2.Text = ""
                    .Point2XLabel.Text = "0.0000"
                    .Point2YLabel.Text = "0.0000"
                    .Point2ZLabel.Text = "0.0000"
                    .Cbox_P2.Enabled = False
                    InpStep = InpStep - 1
                    ' Deleting the group's tail entity and the one before it takes back the
                    ' drawing added with the third corner; the guard skips this when no group is
                    ' held.
                    If CadDocument.GetGroupCount(Answer.CadDbId) > 0 Then
                        TmpCadDb(1) = CadDocument.GetGroupTailPosition(Answer.CadDbId)
                        TmpCadDb(0) = CadDocument.GetGroupPrevPosition(Answer.CadDbId, TmpCadDb(1))
                        CadDocument.Activate()
                        CadDocument.RemoveAt(TmpCadDb(1))
                        CadDocument.RemoveAt(TmpCadDb(0))
                        Call CadDocument.Redraw()
                    End If
                ' Step 5 always discards the chained preview first.
                Case Is = 5
                    str = MakeFormatPattern(初期設定.XlsSettings.桁数)
                    Answer.CadDbId = CadPartDrawing.CADRemoveAt(CadDocument, Answer.CadDbId)
                    Call CadDocument.Redraw()
                    ' Once set 1 has been shown (-100), or H_PPP_Set marked it -9, Cancel returns
                    ' to the previous triangle instead of showing another set.
                    If H_Tmp_GetP(1)(0)(0).ctrl0 = -9 OrElse H_Tmp_GetP(1)(0)(0).ctrl0 = -100 Then
                        ' H_Back_HGP restores the corners from workTable; on 9 they are
                        ' redisplayed with no preview group, so the next click at step 4 chains
                        ' again.
                        Cancel_Flg = H_Back_HGP(H_GetPoi, workTable)
                        If Cancel_Flg = 9 Then
                            Answer.CadDbId = 0
                            Combo_Cal_Flg = -9
                            Call Dsp_Fm_Data(H_GetPoi(0), .Cbox_P0, .Point0XLabel, .Point0YLabel, .Point0ZLabel, str, True, 0)
                            .Cbox_P0.SelectedIndex = 0
                            Call Dsp_Fm_Data(H_GetPoi(1), .Cbox_P1, .Point1XLabel, .Point1YLabel, .Point1ZLabel, str, True, 0)
                            .Cbox_P1.SelectedIndex = 0
                            Call Dsp_Fm_Data(H_GetPoi(2), .Cbox_P2, .Point2XLabel, .Point2YLabel, .Point2ZLabel, str, True, 0)
                            Combo_Cal_Flg = 9
                            .Cbox_P2.SelectedIndex = 0
                        End If
                        ' InpStep returns to 4 whether or not the restore succeeded.
                        InpStep = InpStep - 1
                    Else
                        Combo_Cal_Flg = -9
                        ' Marks set 1 as used so the next Cancel takes the branch above.
                        H_Tmp_GetP(1)(0)(0).ctrl0 = -100
                        Answer.CadDbId = CAD部品.Ret_Grp_DB(CadDocument)
                        H_GetPoi(0) = H_Tmp_GetP(1)(0)
                        Call Dsp_Fm_Data(H_Tmp_GetP(1)(0), .Cbox_P0, .Point0XLabel, .Point0YLabel, .Point0ZLabel, str, True, 0)
                        .Cbox_P0.SelectedIndex = 0
                        H_GetPoi(1) = H_Tmp_GetP(1)(1)
                        Call Dsp_Fm_Data(H_Tmp_GetP(1)(1), .Cbox_P1, .Point1XLabel, .Point1YLabel, .Point1ZLabel, str, True, 0)
                        .Cbox_P1.SelectedIndex = 0
                        H_GetPoi(2) = H_Tmp_GetP(1)(2)
                        Call Dsp_Fm_Data(H_Tmp_GetP(1)(2), .Cbox_P2, .Point2XLabel, .Point2YLabel, .Point2ZLabel, str, True, 0)
                        Combo_Cal_Flg = 9
                        .Cbox_P2.SelectedIndex = 0
                        ThreePoints(0) = H_GetPoi(0)(Cbox_P0.SelectedIndex)
                        ThreePoints(1) = H_GetPoi(1)(Cbox_P1.SelectedIndex)
                        ThreePoints(2) = H_GetPoi(2)(Cbox_P2.SelectedIndex)
                        ThreePoints(0).ctrl0 = 10
                        ThreePoints(1).ctrl0 = 10
                        ThreePoints(2).ctrl0 = 10
                        Call CAD部品.L_Wrt_PP(CadDocument, Answer.CadDbId, ThreePoints, ExcelParts.Get_ActId(ExcelApplication))
                    End If
            End Select
        End With
        Exit Sub
L0:
        Call Msg_Box(Lb_Msg, "Error ﾍﾛﾝ_NG_Click(ﾍﾛﾝﾌｫｰﾑ)", 1)
    End Sub
#End Region
#Region "計算"
    ''' <summary>
    ''' Stores the shown triangle as a new table row, redraws it as a final CAD group and prepares
    ''' the corners for chaining; it needs all three corners (InpStep 4 or more).
    ''' </summary>
    Private Sub ﾍﾛﾝ_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        If InpStep < 4 Then Exit Sub
        On Error GoTo L0
        Dim Rtn_Ans As Double
        cad_get.RemoveAllPointMark()
        Answer.ID_Name = Calc_Sten.Text
        Answer.H_Sten(0) = H_GetPoi(0)(Cbox_P0.SelectedIndex)
        Answer.H_Sten(1) = H_GetPoi(1)(Cbox_P1.SelectedIndex)
        Answer.H_Sten(2) = H_GetPoi(2)(Cbox_P2.SelectedIndex)
        ' A triangle already in the table with the same corners is refused with a message.
        If HeronFormParts.Same_PSet_Chk(workTable, Answer) = -9 Then
            Me.Activate()
            Call Msg_Box(Lb_Msg, "同一三角形があります。OK?", 0)
            Exit Sub
        End If
        Call CAD操作.CAD_getdat(CadDocument, CadDocument.Application)
        ReDim ThreePoints(2)
        ThreePoints(0) = H_GetPoi(0)(Cbox_P0.SelectedIndex)
        ThreePoints(1) = H_GetPoi(1)(Cbox_P1.SelectedIndex)
        ThreePoints(2) = H_GetPoi(2)(Cbox_P2.SelectedIndex)
        ' The preview group is replaced by a new group for the final drawing.
        Answer.CadDbId = CadPartDrawing.CADRemoveAt(CadDocument, Answer.CadDbId)
        Answer.CadDbId = CAD部品.Ret_Grp_DB(CadDocument)
        Call HeronFormParts.CAD_GRP_Write_CLC(CadDbIds, workTable, ThreePoints, CadDocument, ExcelApplication.ActiveSheet.index, Answer.ID_Name, Z_Check, Integer.Parse(TBox_Keta.Text))
        Call CAD部品.set_propa(CadDocument.Application)
        Call CadDocument.Redraw()
        ' ID is the row count before make_data adds the row, e.g. 2 existing rows give ID 2 to the
        ' third row.
        Answer.ID = workTable.Rows.Count
        Call HeronFormParts.make_data(workTable, Answer)

        ' The next station is the last row's column 1 plus one, e.g. 7 gives "8".
        Me.Calc_Sten.Text = Format(Integer.Parse(workTable.Rows(workTable.Rows.Count - 1).ItemArray(1) + 1))
        ' A zero group id with InpStep 4 lets the next click chain a triangle from the corners
        ' kept below.
        Answer.CadDbId = 0
        InpStep = 4
        Rtn_Ans = HeronFormParts.Get_All_Area(workTable)
        Calc_AllArea.Text = Format(Rtn_Ans, MakeFormatPattern(初期設定.XlsSettings.桁数))

        ' Each corner keeps only a copy of its chosen point, and its combo is disabled, so
        ' chaining starts from exactly this triangle.
        ReDim H_GetPoi(0)(0)
        H_GetPoi(0)(0) = 関数.XYZ_Copy(ThreePoints(0))
        Cbox_P0.Enabled = False

        ReDim H_GetPoi(1)(0)
        H_GetPoi(1)(0) = 関数.XYZ_Copy(ThreePoints(1))
        Cbox_P1.Enabled = False

        ReDim H_GetPoi(2)(0)
        H_GetPoi(2)(0) = 関数.XYZ_Copy(ThreePoints(2))
        Cbox_P2.Enabled = False
        Exit Sub
L0:
        Call Msg_Box(Lb_Msg, "Error ﾍﾛﾝ_OK_Click(ﾍﾛﾝﾌｫｰﾑ)", 1)
    End Sub
#End Region
#Region "展開図出力処理"
    ''' <summary>
    ''' Arms the development output: the next CAD click sets the drawing position, and the menus
    ''' stay locked until it is placed or a right click on the message cancels.
    ''' </summary>
    Private Sub Bt_ten_OUT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_ten_OUT.Click
        If workTable.Rows.Count < 1 Then Exit Sub
        Ten_OUT_Flg = 9
        Call Msg_Box(Lb_Msg, "展開図出力をします。" & vbCrLf & "作図位置をｸﾘｯｸして下さい。" & vbCrLf & vbCrLf & "ｷｬﾝｾﾙは右ｸﾘｯｸ", 0)
        Menu_Calc_End.Enabled = False
        Menu_Calc_Get.Enabled = False
        Menu_Sten.Enabled = False
    End Sub

    ''' <summary>
    ''' Builds a development drawing of every table row and writes it to CAD at the clicked point,
    ''' through a temporary table that is disposed afterwards.
    ''' </summary>
    Private Sub ten_OUT_Dra(ByVal chgxldt As 初期設定.spacsv, ByVal DownPoint As zwDrawCAD.DPoint)
        If workTable.Rows.Count < 1 Then Exit Sub
        Dim TmpTable As DataTable = New DataTable("TMP_Table")
        Call make_table(TmpTable)
        Dim TenCadDb(2) As Integer
        Try

            Dim Cal_ive_M As Double  'm表示用
            Dim Get_DtMDx As Integer '変化先のモデル用
            Dim Act_Rw_Max As Integer = workTable.Rows.Count
            Dim cc_a As Integer
            ' Per row, two sets of three points, filled by the transform steps below.
            Dim tenkai_tbl(Act_Rw_Max - 1)()() As 初期設定.Point3D

            For cc_a = 0 To Act_Rw_Max - 1
                ReDim tenkai_tbl(cc_a)(1)
                ReDim tenkai_tbl(cc_a)(0)(2)
                ReDim tenkai_tbl(cc_a)(1)(2)
            Next
            ' The returned value is passed on to Conv_LBtn_Tbl together with the click position
            ' and the active sheet id.
            Cal_ive_M = Make_Local_Tra(workTable, tenkai_tbl)
            Call Conv_Local_to_ABS(workTable, tenkai_tbl)
            Get_DtMDx = ExcelParts.Get_ActId(ExcelApplication)
            Call Conv_LBtn_Tbl(tenkai_tbl, DownPoint, Cal_ive_M, Get_DtMDx)
            Call Make_Local_TraTable(workTable, TmpTable, tenkai_tbl)
            Call GetTbl_CAD_Wrt(TmpTable, CadDocument, Get_DtMDx, Z_Check, Integer.Parse(TBox_Keta.Text), TenCadDb) '反映図出力
        Catch ex As Exception
            Call Msg_Box(Lb_Msg, ex.Message & " ten_OUT_Dra(ﾍﾛﾝﾌｫｰﾑ)", 1)
        End Try
        TmpTable.Dispose()
        TmpTable = Nothing
        ' The menus are re-enabled even when a step above threw, since the Catch only reports.
        Menu_Calc_End.Enabled = True
        Menu_Calc_Get.Enabled = True
        Menu_Sten.Enabled = True
    End Sub
#End Region

    ''' <summary>
    ''' Shows the chosen candidate's name and coordinates for corner 0 and, once all three corners
    ''' have text, recomputes the sides (0 = P0 to P1, 1 = P1 to P2, 2 = P2 to P0) and shows
    ''' Answer.Get_H_Ans in Calc_ZArea.
    ''' </summary>
    Private Sub Cbox_P0_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbox_P0.SelectedIndexChanged
        Try
            Dim cplace As Integer = Cbox_P0.SelectedIndex
            Dim str As String

            ' SelectedIndex is -1 after the items are cleared, which would fail as an index.
            If cplace < 0 Then Exit Sub
            If Combo_Cal_Flg = -9 Then Exit Sub '初期設定中ｲﾍﾞﾝﾄ中はﾊﾟｽ
            str = MakeFormatPattern(初期設定.XlsSettings.桁数)
            Cbox_P0.Text = H_GetPoi(0)(cplace).sten
            Point0XLabel.Text = Format(H_GetPoi(0)(cplace).x, str)
            Point0YLabel.Text = Format(H_GetPoi(0)(cplace).y, str)
            Point0ZLabel.Text = Format(H_GetPoi(0)(cplace).z, str)

            If Cbox_P0.Text = "" Or Cbox_P1.Text = "" Or Cbox_P2.Text = "" Then Exit Sub
            Answer.H_length(0) = cal_lng(H_GetPoi(0)(Cbox_P0.SelectedIndex), H_GetPoi(1)(Cbox_P1.SelectedIndex), Z_Check)
            Answer.H_length(1) = cal_lng(H_GetPoi(1)(Cbox_P1.SelectedIndex), H_GetPoi(2)(Cbox_P2.SelectedIndex), Z_Check)
            Answer.H_length(2) = cal_lng(H_GetPoi(2)(Cbox_P2.SelectedIndex), H_GetPoi(0)(Cbox_P0.SelectedIndex), Z_Check)
            Answer.Get_S = 0
            Answer.Get_H_Ans = 0
            Calc_ZArea.Text = Format(Answer.Get_H_Ans, str)
        Catch ex As Exception
            Call Msg_Box(Lb_Msg, ex.Message & " Cbox_P0_SelectedIndexChanged(ﾍﾛﾝﾌｫｰﾑ)", 1)
        End Try
    End Sub
    ''' <summary>
    ''' Same as the corner 0 handler, for corner 1.
    ''' </summary>
    Private Sub Cbox_P1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbox_P1.SelectedIndexChanged
        Try
            Dim cplace As Integer = Cbox_P1.SelectedIndex
            Dim str As String

            If cplace < 0 Then Exit Sub
            If Combo_Cal_Flg = -9 Then Exit Sub '初期設定中ｲﾍﾞﾝﾄ中はﾊﾟｽ
            str = MakeFormatPattern(初期設定.XlsSettings.桁数)
            Cbox_P1.Text = H_GetPoi(1)(cplace).sten
            Point1XLabel.Text = Format(H_GetPoi(1)(cplace).x, str)
            Point1YLabel.Text = Format(H_GetPoi(1)(cplace).y, str)
            Point1ZLabel.Text = Format(H_GetPoi(1)(cplace).z, str)

            If Cbox_P0.Text = "" Or Cbox_P1.Text = "" Or Cbox_P2.Text = "" Then Exit Sub
            Answer.H_length(0) = cal_lng(H_GetPoi(0)(Cbox_P0.SelectedIndex), H_GetPoi(1)(Cbox_P1.SelectedIndex), Z_Check)
            Answer.H_length(1) = cal_lng(H_GetPoi(1)(Cbox_P1.SelectedIndex), H_GetPoi(2)(Cbox_P2.SelectedIndex), Z_Check)
            Answer.H_length(2) = cal_lng(H_GetPoi(2)(Cbox_P2.SelectedIndex), H_GetPoi(0)(Cbox_P0.SelectedIndex), Z_Check)
            Answer.Get_S = 0
            Answer.Get_H_Ans = 0
            Calc_ZArea.Text = Format(Answer.Get_H_Ans, str)

        Catch ex As Exception
            Call Msg_Box(Lb_Msg, ex.Message & " Cbox_P1_SelectedIndexChanged(ﾍﾛﾝﾌｫｰﾑ)", 1)
        End Try
    End Sub
    ''' <summary>
    ''' Same as the corner 0 handler, for corner 2.
    ''' </summary>
    Private Sub Cbox_P2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbox_P2.SelectedIndexChanged
        Try
            Dim cplace As Integer = Cbox_P2.SelectedIndex
            Dim str As String

            If cplace < 0 Then Exit Sub
            If Combo_Cal_Flg = -9 Then Exit Sub '初期設定中ｲﾍﾞﾝﾄ中はﾊﾟｽ
            str = MakeFormatPattern(初期設定.XlsSettings.桁数)
            Cbox_P2.Text = H_GetPoi(2)(cplace).sten
            Point2XLabel.Text = Format(H_GetPoi(2)(cplace).x, str)
            Point2YLabel.Text = Format(H_GetPoi(2)(cplace).y, str)
            Point2ZLabel.Text = Format(H_GetPoi(2)(cplace).z, str)

            Answer.H_length(0) = cal_lng(H_GetPoi(0)(Cbox_P0.SelectedIndex), H_GetPoi(1)(Cbox_P1.SelectedIndex), Z_Check)
            Answer.H_length(1) = cal_lng(H_GetPoi(1)(Cbox_P1.SelectedIndex), H_GetPoi(2)(Cbox_P2.SelectedIndex), Z_Check)
            Answer.H_length(2) = cal_lng(H_GetPoi(2)(Cbox_P2.SelectedIndex), H_GetPoi(0)(Cbox_P0.SelectedIndex), Z_Check)
            Answer.Get_S = 0
            Answer.Get_H_Ans = 0
            Calc_ZArea.Text = Format(Answer.Get_H_Ans, str)

        Catch ex As Exception
            Call Msg_Box(Lb_Msg, ex.Message & " Cbox_P2_SelectedIndexChanged(ﾍﾛﾝﾌｫｰﾑ)", 1)
        End Try
    End Sub

#Region "計算Zﾁｪｯｸ"
    ''' <summary>
    ''' Flips the check itself, stores it as he_Z 1 or 0, enables development output only with Z on,
    ''' and recomputes the lengths when all three corners are filled.
    ''' </summary>
    Private Sub Calc_Chk_Z_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Calc_Chk_Z.Click
        If Calc_Chk_Z.Checked = False Then
            Calc_Chk_Z.Checked = True
            Z_Check = True
            CadParameters.he_Z = 1
            Bt_ten_OUT.Enabled = True
        Else
            Calc_Chk_Z.Checked = False
            Z_Check = False
            CadParameters.he_Z = 0
            Bt_ten_OUT.Enabled = False
        End If
        If Cbox_P0.Text = "" Or Cbox_P1.Text = "" Or Cbox_P2.Text = "" Then Exit Sub
        Answer.H_length(0) = cal_lng(H_GetPoi(0)(Cbox_P0.SelectedIndex), H_GetPoi(1)(Cbox_P1.SelectedIndex), Z_Check)
        Answer.H_length(1) = cal_lng(H_GetPoi(1)(Cbox_P1.SelectedIndex), H_GetPoi(2)(Cbox_P2.SelectedIndex), Z_Check)
        Answer.H_length(2) = cal_lng(H_GetPoi(2)(Cbox_P2.SelectedIndex), H_GetPoi(0)(Cbox_P0.SelectedIndex), Z_Check)
        Answer.Get_S = 0
        Answer.Get_H_Ans = 0
        Calc_ZArea.Text = Format(Answer.Get_H_Ans, MakeFormatPattern(初期設定.XlsSettings.桁数))
    End Sub
#End Region

    ''' <summary>
    ''' A parse failure shows a message and restores the last valid digit count; a valid count is
    ''' stored and focus moves to OkButton.
    ''' </summary>
    Private Sub TBox_Keta_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBox_Keta.TextChanged
        On Error GoTo L0
        CadParameters.桁数 = Integer.Parse(TBox_Keta.Text)
        OkButton.Select()
        Exit Sub
L0:
        Call Msg_Box(Lb_Msg, "桁数の入力に誤りがあります。OK?", 0)
        TBox_Keta.Text = Format(CadParameters.桁数)
    End Sub

#Region "ﾃﾞｰﾀｸﾘｯｸ"
    ''' <summary>
    ''' Remembers the clicked row for the move and delete menus and removes the grid's highlight.
    ''' </summary>
    Private Sub Calc_DtGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Calc_DtGrid.Click
        On Error GoTo L0
        DBG_Slct_Row = Calc_DtGrid.CurrentRowIndex
        Calc_DtGrid.UnSelect(DBG_Slct_Row)
        Exit Sub
L0:
    End Sub
#End Region

#Region "測点操作-削除"
    ''' <summary>
    ''' Opens RowMoveDeleteForm in delete mode (-1) for the selected row's station, handing it the
    ''' shared table, CAD document, Excel application and this form.
    ''' </summary>
    Private Sub M_Sten_Del_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Sten_Del.Click
        On Error GoTo L0
        If workTable.Rows.Count = 0 Then Exit Sub
        If DBG_Slct_Row + 1 > workTable.Rows.Count Then Exit Sub
        ' TopMost is dropped so the dialog can sit above this form; Activated sets it back.
        Me.TopMost = False
        H_Row_Ope = New RowMoveDeleteForm
        With H_Row_Ope
            .Del_Mov_WkTbl = workTable
            .DM_cddoc = CadDocument
            .DM_xlapp = ExcelApplication
            .Del_Mov_Flg = -1
            .Act_StenNo.Text = Format(Integer.Parse(workTable.Rows(DBG_Slct_Row).ItemArray(1)))
            .Lb_ActTex.Text = "を削除します。"
            .Lb_RcvTex.Visible = False
            .Rcv_StenNo.Visible = False
            .H_Form = Me
            .HNew_Form = Nothing
            .Visible = True
        End With
        Calc_DtGrid.Refresh()
        Exit Sub
L0:
        Call Msg_Box(Lb_Msg, "Error M_Sten_Del_Click(ﾍﾛﾝﾌｫｰﾑ)", 1)
    End Sub
#End Region

#Region "測点操作-移動"
    ''' <summary>
    ''' Opens RowMoveDeleteForm in move mode (3), with the last row's station offered as the target.
    ''' </summary>
    Private Sub M_Sten_Mov_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Sten_Mov.Click
        On Error GoTo L0
        If workTable.Rows.Count = 0 Then Exit Sub
        If DBG_Slct_Row + 1 > workTable.Rows.Count Then Exit Sub

        Me.TopMost = False
        H_Row_Ope = New RowMoveDeleteForm
        With H_Row_Ope
            .Del_Mov_WkTbl = workTable
            .DM_cddoc = CadDocument
            .DM_xlapp = ExcelApplication
            .Del_Mov_Flg = 3
            .Act_StenNo.Text = Format(Integer.Parse(workTable.Rows(DBG_Slct_Row).ItemArray(1)))
            .Rcv_StenNo.Text = Format(Integer.Parse(workTable.Rows(workTable.Rows.Count - 1).ItemArray(1)))
            .Lb_ActTex.Text = "を"
            .Lb_RcvTex.Visible = True
            .Lb_RcvTex.Text = "に移動します。"
            .Rcv_StenNo.Visible = True
            .H_Form = Me
            .HNew_Form = Nothing
            .Visible = True
        End With
        Calc_DtGrid.Refresh()

        Exit Sub
L0:
        Call Msg_Box(Lb_Msg, "Error M_Sten_Mov_Click（ﾍﾛﾝﾌｫｰﾑ)", 1)
    End Sub
#End Region

    ''' <summary>
    ''' Enters start-station editing: OK, Cancel and the grid stay disabled until Enter is pressed
    ''' in Calc_Sten.
    ''' </summary>
    Private Sub M_Stn_Bgn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartStationMenuItem.Click
        Calc_Sten.Enabled = True
        OkButton.Enabled = False
        CancelButton.Enabled = False
        Calc_DtGrid.Enabled = False
        Calc_Sten.Select()
    End Sub

    ''' <summary>
    ''' On Enter, applies a new start station: an empty table or an unchanged first-row station only
    ''' ends editing; otherwise the CAD drawing is erased, row 0 rewritten with the new name and the
    ''' table redrawn.
    ''' </summary>
    Private Sub Calc_Sten_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Calc_Sten.KeyPress
        On Error GoTo L0
        If e.KeyChar = vbCr Then
            e.Handled = True
            Keta_NG_Flg = 9
            If workTable.Rows.Count <= 0 Then GoTo L1
            Dim Act_ItmAry_Idx As Integer = Integer.Parse(workTable.Rows(0).ItemArray(1))
            ' Text that is not a number fails here and reaches L0.
            If Act_ItmAry_Idx = Integer.Parse(Calc_Sten.Text) Then GoTo L1

            Call CAD部品.CAD_WrkTbl_Del(CadDocument, CadDbIds) '測点が変わる場合、CADを消去
            Dim H_Ans_Chg As New HeronFormParts.H_Anser
            Call HeronFormParts.Get_Row_Data(workTable.Rows(0), H_Ans_Chg)
            H_Ans_Chg.ID_Name = Calc_Sten.Text
            Call HeronFormParts.Mk_Dt_WithIdx(workTable, H_Ans_Chg, 0, 5)
            Call HeronFormParts.GetTbl_CAD_Wrt(workTable, CadDocument, ExcelParts.Get_ActId(ExcelApplication), Z_Check, Integer.Parse(TBox_Keta.Text), CadDbIds) '反映図出力
            ' Shows the next free station, e.g. a start of 10 with 3 rows gives 13.
            Calc_Sten.Text = Integer.Parse(Calc_Sten.Text) + workTable.Rows.Count
            H_Ans_Chg.Dispose()
            GoTo L1
        End If
        Exit Sub
' Execution falls through to L1, where the -9 flag keeps Calc_Sten editable.
L0:
        Call Msg_Box(Lb_Msg, "開始測点の入力に誤りがあります。OK?", 0)
        Keta_NG_Flg = -9
L1:
        If Keta_NG_Flg <> -9 Then
            Calc_Sten.Enabled = False
            OkButton.Enabled = True
            CancelButton.Enabled = True
            Calc_DtGrid.Enabled = True
            Calc_AllArea.Select()
        End If
    End Sub

#Region "Activated"
    ''' <summary>
    ''' Checks the links to CAD and Excel on every activation: if any is lost (-9), the CAD tool is
    ''' torn down and the main form returns; otherwise the form goes back on top, reconnects the CAD
    ''' tool if needed and is brought to the foreground.
    ''' </summary>
    Private Sub ﾍﾛﾝﾌｫｰﾑ_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Returns at once while xlHld is -100.
        If runapp.xlHld = -100 Then Exit Sub
        If runapp.cdapp = -9 Or runapp.cddoc = -9 Or runapp.xldoc = -9 Or runapp.xlapp = -9 Then
            If Me.CadConnected = True Then
                Answer.CadDbId = CadPartDrawing.CADRemoveAt(CadDocument, Answer.CadDbId)
                cad_get.RemoveAllPointMark()
                CadConnected = False
                cad_get.DisConnect()
                cad_get = Nothing
            End If
            If H_Row_Ope Is Nothing Then
            Else
                H_Row_Ope.Dispose()
                H_Row_Ope = Nothing
            End If
            M_form.Visible = True
            M_form.Activate()
        Else
            ' Any row dialog is disposed when this form becomes active again.
            If H_Row_Ope Is Nothing Then
            Else
                H_Row_Ope.Dispose()
                H_Row_Ope = Nothing
            End If
            Dim M_Handle As Long
            Dim M_res As Long
            With Me
                If .TopMost = False Then .TopMost = True
                If .CadConnected = False Then .CadConnected = .cad_get.Connect()
            End With
            ' The window is found by its fixed title, so this lookup breaks if the title text
            ' changes.
            M_Handle = API関係.FindWindow(vbNullString, "既知点からヘロン面積計算")
            M_res = API関係.SetForegroundWindow(M_Handle)
        End If
    End Sub
    ''' <summary>
    ''' Runs only while connected, marshals the disconnect onto the UI thread with the form's title,
    ''' then marks the form disconnected.
    ''' </summary>
    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect
        If Me.CadConnected = False Then Exit Sub
        Dim WndName As String = Me.Text
        Me.Invoke(New Dele_DisConnect(AddressOf DisConnect), New Object() {vw, WndName})
        Me.CadConnected = False
    End Sub
#End Region

    ''' <summary>
    ''' Keeps the load-time margins: with left 10 and right gap 90, a form widened to 1000 gives a
    ''' grid 900 wide.
    ''' </summary>
    Private Sub ﾍﾛﾝﾌｫｰﾑ_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error GoTo L0
        Calc_DtGrid.Width = Me.Width - G_Size_Ctl.XValues(0) - G_Size_Ctl.XValues(1)
        Calc_DtGrid.Height = Me.Height - G_Size_Ctl.YValues(0) - G_Size_Ctl.YValues(1)
        Exit Sub
L0:
    End Sub

#Region "処理追加品"
    ''' <summary>
    ''' Message &amp;HA3 (WM_NCLBUTTONDBLCLK, a double-click on the title bar) gets its default
    ''' handling first, then TopMost is dropped and the handle found by the form's own title goes to
    ''' API関係.CloseWindow.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case &HA3
                MyBase.WndProc(m)
                Dim wn As String = Me.Text
                Dim hd As Long
                hd = API関係.FindWindow(vbNullString, wn)
                Me.TopMost = False
                Call API関係.CloseWindow(hd)
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub
    Private Sub Ctl_Box_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Closing the form always goes through the discard path. Its confirmation is skipped,
        ' because a closed form cannot answer it.
        F_End_Flg = -100
        Menu_Calc_End_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Accepts the shown message, except while xlHld is -100, a timer message is active or a
    ''' development placement is pending; a pending discard then ends the form, otherwise
    ''' start-station editing resumes if it had failed.
    ''' </summary>
    Friend Sub Lb_Msg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        If runapp.xlHld = -100 Then Exit Sub
        If Public_Timer_Msg.Msg <> "" Then Exit Sub
        If Ten_OUT_Flg = 9 Then Exit Sub
        Lb_Msg.Visible = False
        If F_End_Flg = 9 Then
            F_End_Flg = -100
            Menu_Calc_End_Click(Nothing, Nothing)
        Else
            Call Keta_Ope()
        End If
    End Sub
    ''' <summary>
    ''' A right click cancels a pending discard or development placement, unlocks the menus and
    ''' resumes start-station editing if needed.
    ''' </summary>
    Private Sub Lb_Msg_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Lb_Msg.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Lb_Msg.Visible = False
            Menu_Calc_End.Enabled = True
            Menu_Calc_Get.Enabled = True
            Menu_Sten.Enabled = True
            F_End_Flg = -9
            Ten_OUT_Flg = -9
            Keta_Ope()
        End If
    End Sub
    ''' <summary>
    ''' After an invalid start station, focus goes back to Calc_Sten so it can be corrected.
    ''' </summary>
    Private Sub Keta_Ope()
        If Keta_NG_Flg = -9 Then
            Calc_Sten.Enabled = True
            Calc_Sten.Select()
        End If
    End Sub

#End Region

End Class
