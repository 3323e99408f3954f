' Sets up the route-calculation form and checks its station combo boxes. On load it binds each
' data grid to an empty typed list, picks or creates the Excel route sheet to show, and points the
' delegates in 初期設定 at this form's handlers. CalcCenter turns the alignment grid into points, runs
' the clothoid centre calculation and numbers each result with its running distance. If the R/A
' checks fail, OutXYZ goes back to its prior value. The start, end and related-station combos
' check their text on Enter or on losing focus, and need OutXYZ and the brake grid to be filled
' first.
Option Explicit On
Option Strict Off

Partial Public Class 路線計算
    Inherits CommonForm

    ''' <summary>
    ''' Gives one grid an empty BindingSource whose DataSource is a row type, so the columns come
    ''' from that type's properties before any rows exist. If Pat matches no case, DVCtl stays
    ''' Nothing and the With block throws; the error is shown through Line_Lb_Msg. Row header widths
    ''' use CInt, which rounds halves to even: a 900-pixel grid gets 50 for elevation and
    ''' CInt(112.5) = 112 for brake.
    ''' </summary>
    Private Sub KmK_Set(ByVal Pat As 初期設定.LineCal)
        Try

            Dim BsSource As New BindingSource
            Dim DVCtl As DataGridView = Nothing
            Select Case Pat
                Case 初期設定.LineCal.線形
                    BsSource.DataSource = GetType(路線計算部品.C_LineData)
                    DVCtl = DGView_線形
                Case 初期設定.LineCal.標高
                    BsSource.DataSource = GetType(路線計算部品.C_HData)
                    DVCtl = DGView_標高
                Case 初期設定.LineCal.幅員
                    BsSource.DataSource = GetType(路線計算部品.C_WData)
                    DVCtl = DGView_幅員
                Case 初期設定.LineCal.任意
                    BsSource.DataSource = GetType(路線計算部品.C_FreeStenData)
                    DVCtl = DGView_任意
                Case 初期設定.LineCal.ﾌﾞﾚｰｷ
                    BsSource.DataSource = GetType(路線計算部品.C_Brake)
                    DVCtl = BrakeGrid
            End Select
            With DVCtl
                .DataSource = BsSource
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Select Case Pat
                    Case 初期設定.LineCal.線形
                    Case 初期設定.LineCal.標高
                        .RowHeadersWidth = CInt(.Width / 18)
                    Case 初期設定.LineCal.幅員
                    Case 初期設定.LineCal.任意
                    Case 初期設定.LineCal.ﾌﾞﾚｰｷ
                        .RowHeadersWidth = CInt(.Width / 8)
                End Select
            End With
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " KmK_Set", 初期設定.MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    ''' <summary>
    ''' Cancels every close request, so this handler keeps the form from being closed by the user or
    ''' by Close().
    ''' </summary>
    Private Sub 路線計算_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Order matters here. Controls and grids are built first, then the route sheet is chosen, and
    ''' only then are the combo boxes filled and the delegates wired. If any step throws, the rest
    ''' of the load is skipped and the message is shown.
    ''' </summary>
    Private Sub 路線計算_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim CelSheetIdx As Integer
            Dim ActSheetIdx As Integer
            Dim WorkSheet As Excel.Worksheet

            SaveFlg = False '計算結果の保存制御用
            Cont_Set()
            Cont_Set_Ans()

            KmK_Set(初期設定.LineCal.線形)
            KmK_Set(初期設定.LineCal.標高)
            KmK_Set(初期設定.LineCal.幅員)
            KmK_Set(初期設定.LineCal.任意)
            KmK_Set(初期設定.LineCal.ﾌﾞﾚｰｷ)

            ' The active sheet's Excel Index is 1-based, so it can be used directly as an XLIdx
            ' subscript.
            WorkSheet = CType(Z1xlapp.ActiveSheet, Excel.Worksheet)
            CelSheetIdx = WorkSheet.Index
            ActSheetIdx = CelSheetIdx 'Book開いた時は本来ｼﾌﾄの位置は0ｽﾀｰﾄだが、1ｽﾀｰﾄ用にして置く

            ' Only the worksheet's Index is needed, so the COM reference is released right away.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(WorkSheet)

            Dim RineSheet As Integer
            Dim FindFlg As Boolean = False
            ' -9 means no route sheet has been found yet. It is only used at the RineSheet choice
            ' below.
            Dim SetIdx As Integer = -9

            RineSheet = 0
            初期設定.DeleTimerON = New 初期設定.Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
            初期設定.DeleTimerOFF = New 初期設定.Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
            Dim MakeSheet As String = Nothing

            ' A positive IPGetLineShtId means another form asked for a particular sheet. It is
            ' used if its ctrl(1) marks it as a route sheet (5); otherwise a new route sheet is
            ' made.
            If 初期設定.IPGetLineShtId > 0 Then                 'Form間移動・起動制御ON
                SaveFlg = True

                If 初期設定.XLIdx(初期設定.IPGetLineShtId).ctrl(1) = 5 Then
                    FindFlg = True
                    CelSheetIdx = 初期設定.IPGetLineShtId
                Else
                    CelSheetIdx = ExcelParts.Make_Line_Sheet(M_form, Z1xlapp, Nothing, MakeSheet, 初期設定.DeleTimerON, 初期設定.DeleTimerOFF)
                    Line_Lb_Msg("ｼｰﾄ名　：　" & MakeSheet & "　で" & ControlChars.NewLine & _
                                "新規路線ｼｰﾄを作成しました。OK?", 初期設定.MessageControl.通常ｴﾗｰ)
                End If
            End If

            ' Walks every slot from 1 up. Each route sheet's name goes into the combo, and the
            ' first one found is kept in SetIdx as the fallback selection.
            For i As Integer = 1 To 初期設定.XLIdx.Length - 1  'Nullは有効でない
                If 初期設定.XLIdx(i).ctrl(1) = 5 Then
                    If FindFlg = False Then
                        FindFlg = True
                        SetIdx = i
                    End If
                    RouteSheetComboBox.Items.Add(初期設定.XLIdx(i).SheetName)
                End If
            Next

            ' No route sheet exists anywhere, so one is made and its name added, so the combo is
            ' never left without a route sheet.
            If FindFlg = False Then
                CelSheetIdx = ExcelParts.Make_Line_Sheet(M_form, Z1xlapp, Nothing, MakeSheet, 初期設定.DeleTimerON, 初期設定.DeleTimerOFF)
                Line_Lb_Msg("ｼｰﾄ名　：　" & MakeSheet & "　で" & ControlChars.NewLine & _
                            "新規路線ｼｰﾄを作成しました。OK?", 初期設定.MessageControl.通常ｴﾗｰ)
                RouteSheetComboBox.Items.Add(初期設定.XLIdx(CelSheetIdx).SheetName)
            End If

            ' Prefers CelSheetIdx (the active, requested or newly made sheet) when it is a route
            ' sheet, else the first one found. Example: active sheet 3 is plain and route sheets
            ' are 2 and 4, so SetIdx is 2 and RineSheet becomes 2.
            If 初期設定.XLIdx(CelSheetIdx).ctrl(1) = 5 Then
                RineSheet = CelSheetIdx
            Else
                RineSheet = SetIdx
            End If

            ' The shift position comes from the caller if one was handed over, else from the
            ' active sheet's index.
            If 初期設定.IPGetSftId > 0 Then
                ShiftId = 初期設定.IPGetSftId
            Else
                ShiftId = ActSheetIdx
            End If

            Ans_Btn_Ctl(ParaSet)
            Sft_Cb_Ctl()

            ' The new-sheet entry is added after all route sheet names, so it is always the last
            ' item.
            RouteSheetComboBox.Items.Add("新規ｼｰﾄ")
            RouteSheetComboBox.SelectedItem = 初期設定.XLIdx(RineSheet).SheetName
            Gp_測点距離関係.Select()
            _sheetOperation = 初期設定.Operation.NUN

            初期設定.CEndFlg = False

            初期設定.PatJudgeWriter = AddressOf Pat_Data_Chk

            初期設定.Dele_Dg_Cb_Set = AddressOf Dg_Cb_Set
            初期設定.Dele_Dg_Cb_Set_Line = AddressOf Dg_Cb_Set_Line
            初期設定.Dele_DG_EmtyLine_Add = AddressOf DG_EmtyLine_Add
            初期設定.Dele_DGView_Clear_one = AddressOf DGView_Clear_one
            初期設定.Dele_Pat_Data_Chk = AddressOf Pat_Data_Chk

            ' Lb_mmsg is laid exactly over Lb_msg_Sft and kept hidden and in front, so it can be
            ' shown in that place later without moving anything.
            Lb_mmsg.Location = Lb_msg_Sft.Location
            Lb_mmsg.Size = Lb_msg_Sft.Size
            Lb_mmsg.Visible = False
            Lb_mmsg.BringToFront()
            Bt_終了.BringToFront()
            Gp_ｼﾌﾄ.SendToBack()

            ' With no CAD document open, the CAD group and the IP-get button are disabled so
            ' nothing can reach Z1cddoc.
            If Z1cddoc Is Nothing = True Then
                Gp_CAD操作.Enabled = False
                Bt_IPGet.Enabled = False
            End If

            End_Btn_Set()

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " 路線計算_Load", 初期設定.MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    ''' <summary>
    ''' Pat chooses how much checking runs: ALL always checks, and other values check only when the
    ''' current alignment cell is past column 0.
    ''' </summary>
    Private Sub CalcCenter(ByVal Pat As 初期設定.Operation)
        Try
            ' The old result is kept so it can be put back if the R/A checks below reject the new
            ' one.
            TmpOutXYZ = OutXYZ

            Dim newds() As 初期設定.Point3D
            With New ClothoidHelpers.Calc_Center_Ctrl(初期設定.CloPric)
                初期設定.AddChrFlg = False
                Dim awd As BindingSource
                awd = CType(DGView_線形.DataSource, BindingSource)

                newds = 路線計算部品.BSource_to_xyz(awd, 初期設定.LineCal.線形)


                .InIP = newds
                ' Three or more IP rows use OtCt and exactly two use OtCt2. With fewer rows the
                ' method returns and OutXYZ is left as it was.
                If newds.Length > 2 Then
                    OutXYZ = .OtCt
                ElseIf newds.Length = 2 Then
                    OutXYZ = .OtCt2

                Else
                    Exit Sub

                End If

            End With
            Dim Len As Double = 0
            'IPの場所は結果としてはあらわされないので0番目は距離0
            OutXYZ(0).cmd = "0"

            ' Builds a running total of Data(3). For example, Data(3) values 10, 20 and 5 in
            ' elements 1 to 3 give cmd "10", "30" and "35", after "0" in element 0.
            For LineCnt As Integer = 1 To OutXYZ.Length - 1
                Len += OutXYZ(LineCnt).Data(3)
                OutXYZ(LineCnt).cmd = Len.ToString
            Next
            Try
                If Pat = 初期設定.Operation.ALL OrElse DGView_線形.CurrentCell.ColumnIndex > 0 _
                    Then
                    ' When a row is changed on the last IP row in column 0 or 1, the R/A checks
                    ' are skipped.
                    If Pat = 初期設定.Operation.CHG AndAlso _
                       DGView_線形.CurrentCell.RowIndex = newds.Length - 1 AndAlso _
                       DGView_線形.CurrentCell.ColumnIndex < 2 Then Exit Try
                    Dim BefLHAEr, BefLRDirEr As Integer
                    ' Either check can fail; each gives the row where it failed through its ByRef
                    ' argument, and LHA is reported first when both are set.
                    If RouteCalculation.Line_LHA_JG(newds, OutXYZ, BefLHAEr) = False OrElse _
                      RouteCalculation.Line_RDir_JG(newds, OutXYZ, BefLRDirEr) = False Then
                        Try
                            Dim EndStRow As Integer
                            Dim EndEdRow As Integer
                            ' Sets the row range shown to the user. With five IP rows, an error at
                            ' row 2 gives "2 to 4", and an error at the last row (4) gives "4 to
                            ' 5".
                            If BefLHAEr > 0 Then
                                EndStRow = BefLHAEr
                                If BefLHAEr < newds.Length - 1 Then
                                    EndEdRow = BefLHAEr + 2
                                Else
                                    EndEdRow = BefLHAEr + 1
                                End If
                            Else
                                EndStRow = BefLRDirEr
                                If BefLRDirEr < newds.Length - 1 Then
                                    EndEdRow = BefLRDirEr + 2
                                Else
                                    EndEdRow = BefLRDirEr + 1
                                End If

                            End If
                            Line_Lb_Msg("線形ﾃﾞｰﾀの入力に誤りがあります。" & ControlChars.NewLine & ControlChars.NewLine & _
                                                        EndStRow.ToString & " 行から " & EndEdRow.ToString & " 行の範囲内で" & ControlChars.NewLine & _
                                                        "RまたはAが大きすぎます。", 初期設定.MessageControl.通常ｴﾗｰ)
                            BrakeGrid.CurrentCell = Nothing
                            ' Puts the edited alignment cell back to the text saved in LVCell and
                            ' keeps focus on it, so the rejected R or A value is not left in the
                            ' grid.
                            DGView_線形.CurrentCell = DGView_線形.Item(LVCell.Cell.ColumnIndex, LVCell.Cell.RowIndex)
                            DGView_線形.CurrentCell.Value = LVCell.Text
                            'ESC押下後にその線形セルから動かないようにする。Tab or Enter押下制御
                            DGView_線形.Select()
                        Catch ex As Exception
                            Line_Lb_Msg("線形ﾃﾞｰﾀに誤りがあります。" & ControlChars.NewLine & _
                                        ControlChars.NewLine & _
                                        "RまたはAが大きすぎます。", 初期設定.MessageControl.通常ｴﾗｰ)
                        End Try
                        OutXYZ = TmpOutXYZ
                        Exit Try
                    End If
                End If
            Catch ex As Exception

            End Try


        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " CalcCenter", 初期設定.MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    ''' <summary>
    ''' Leaving the results page clears and hides any message still showing and resets the CAD draw
    ''' mode.
    ''' </summary>
    Private Sub Pg_結果_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pg_結果.Leave
        Try
            If Lb_mmsg.Text <> "" Then
                CadDrawMode = 初期設定.LineCurveFlag.NUN
                Lb_Msg_Set(Lb_mmsg, "")
                CadDrawMode = 初期設定.LineCurveFlag.NUN
                mmsg_Off()
            End If
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Pg_結果_Leave", 初期設定.MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the output-sheet list each time the results tab opens, with the new-sheet entry
    ''' first and selected. Sheet i in Excel is read against XLIdx(i), so XLIdx must follow the
    ''' workbook's sheet order.
    ''' </summary>
    Private Sub Pg_結果_Click()
        Try
            Dim i As Integer
            OutputSheetComboBox.Items.Clear()
            OutputSheetComboBox.Items.Add("新規ｼｰﾄ")

            For i = 1 To Z1xlapp.Sheets.Count
                'Blank以外をComboBoxに設定しない
                If 初期設定.XLIdx(i).ctrl(1) = 1 Then
                    OutputSheetComboBox.Items.Add(Z1xlapp.Sheets(i).name)
                End If
            Next
            OutputSheetComboBox.SelectedIndex = 0
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' DGVEvWorkFlg is held False while the current cells are moved, and is set back to True in
    ''' Finally even if an error occurs.
    ''' </summary>
    Private Sub Tb_Ctl_ﾃﾞｰﾀ_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataTabControl.SelectedIndexChanged
        Try
            DGVEvWorkFlg = False
            Select Case DataTabControl.SelectedTab.Name
                Case AlignmentDataTabPage.Name

                    ' Setting a cell and then clearing it moves the grid to its top and leaves
                    ' nothing selected. Only the alignment tab checks the row count first; on the
                    ' other tabs an empty grid makes Item(0,0) throw, and the message is reported.
                    If DGView_線形.Rows.Count <> 0 Then
                        DGView_線形.CurrentCell = DGView_線形.Item(0, 0)
                        DGView_線形.CurrentCell = Nothing
                        BrakeGrid.CurrentCell = BrakeGrid.Item(0, 0)
                        BrakeGrid.CurrentCell = Nothing
                        BrakeGrid.CurrentCell = Nothing
                    End If
                Case ElevationDataTabPage.Name
                    DGView_標高.CurrentCell = DGView_標高.Item(0, 0)
                    DGView_標高.CurrentCell = Nothing
                Case WidthDataTabPage.Name
                    DGView_幅員.CurrentCell = DGView_幅員.Item(0, 0)
                    DGView_幅員.CurrentCell = Nothing
                ' The last two pages are matched by their literal names, not through the page
                ' objects.
                Case "Pg_計算"
                    DGView_任意.CurrentCell = DGView_任意.Item(0, 0)
                    DGView_任意.CurrentCell = Nothing
                Case "Pg_結果"
                    Pg_結果_Click()
            End Select
            CadDrawMode = 初期設定.LineCurveFlag.NUN
            mmsg_Off()
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Tb_Ctl_ﾃﾞｰﾀ_SelectedIndexChanged", 初期設定.MessageControl.異常ｴﾗｰ)
        Finally
            DGVEvWorkFlg = True
        End Try
    End Sub

    ''' <summary>
    ''' Refills the start combo (TOP) or end combo (any other Pat) with each point's ctl name from
    ''' LineXYZ. A Nothing array leaves the combo unchanged.
    ''' </summary>
    Private Sub Calc_Sten_Set(ByVal LineXYZ() As 初期設定.Point3D, ByVal Pat As 初期設定.Operation)
        Try
            If LineXYZ Is Nothing = True Then Exit Sub

            Dim Ctrl_CbCtl As ComboBox
            If Pat = 初期設定.Operation.TOP Then
                Ctrl_CbCtl = Cb_StSten
            Else
                Ctrl_CbCtl = Cb_EdSten
            End If
            Dim BefComboSelt As String

            BefComboSelt = Ctrl_CbCtl.Text

            Ctrl_CbCtl.Items.Clear()
            With Ctrl_CbCtl
                For i As Integer = 0 To LineXYZ.Length - 1
                    .Items.Add(LineXYZ(i).ctl)
                Next
                ' When CalcStenENtFLg is set, text that is not a list item but still parses as a
                ' station is kept as before. Text that does not parse resets to the first point
                ' (start) or the last point (end). When the flag is clear, the combo always takes
                ' that first or last point.
                If CalcStenENtFLg = True Then
                    If .FindStringExact(.Text) < 0 Then
                        Dim CancelFlg As 初期設定.Operation
                        路線計算部品.StenLen_Get(.Text, 1.0, 初期設定.Operation.ALL, CancelFlg)
                        If CancelFlg = 初期設定.Operation.NG Then
                            If Pat = 初期設定.Operation.TOP Then
                                .Text = LineXYZ(0).ctl
                            Else
                                .Text = LineXYZ(LineXYZ.Length - 1).ctl
                            End If
                        Else
                            .Text = BefComboSelt
                        End If
                    Else
                        .Text = BefComboSelt
                    End If
                Else
                    If Pat = 初期設定.Operation.TOP Then
                        .Text = LineXYZ(0).ctl
                    Else
                        .Text = LineXYZ(LineXYZ.Length - 1).ctl
                    End If

                End If
            End With
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Calc_Sten_Set", 初期設定.MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the text on entry. Validating uses it to skip unchanged text, and the KeyPress
    ''' handlers restore it when the input is rejected.
    ''' </summary>
    Private Sub Cb_StEdSten_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cb_測点関係.Enter, Cb_StSten.Enter, Cb_EdSten.Enter
        Try
            Dim CbObj As ComboBox = CType(sender, ComboBox)
            TmpCbTex = CbObj.Text
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Cb_StEdSten_Enter", 初期設定.MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    Private Sub Cb_StEdSten_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Cb_StSten.KeyPress, Cb_EdSten.KeyPress
        Try

            Dim CbObj As ComboBox = CType(sender, ComboBox)
            ' Only Enter (13) does anything. It runs three checks in order: the text parses, it
            ' falls inside the alignment range, and the start comes before the end.
            Select Case Microsoft.VisualBasic.Asc(e.KeyChar)
                Case 13
                    If Cb_Dt_Chk(CbObj) = True Then
                        Dim LineLen As Double
                        ' Tb_StenLen must hold a number. If it does not, Double.Parse throws and
                        ' the outer Catch shows the message.
                        LineLen = Double.Parse(Tb_StenLen.Text)

                        Dim BsSource As BindingSource
                        BsSource = CType(BrakeGrid.DataSource, BindingSource)

                        Dim newds() As 初期設定.Point3D

                        newds = 路線計算部品.BSource_to_xyz(BsSource, 初期設定.LineCal.ﾌﾞﾚｰｷ)

                        If RouteCalculation.Calc_Seg_Chk(OutXYZ, CbObj.Text, LineLen, newds) = True Then


                            If Cb_Dir_Chk() = True Then
                                SaveFlg = True

                                ' On success, focus goes from the start combo to the end combo,
                                ' and from the end combo to the calculate button.
                                If CbObj.Name = "Cb_StSten" Then
                                    Cb_EdSten.Select()
                                Else
                                    Bt_calc.Select()
                                End If
                            Else
                                CancelDGV = ""
                                Line_Lb_Msg("測点の入力に誤りがあります。" & ControlChars.NewLine & ControlChars.NewLine & _
                                            Cb_StSten.Text & " の方が " & Cb_EdSten.Text & " より遠い測点です。" & ControlChars.NewLine & _
                                            "測点の順番を変えてください。OK?", 初期設定.MessageControl.通常ｴﾗｰ)
                                DGView_任意.CurrentCell = Nothing
                                CbObj.Text = TmpCbTex
                                CancelDGV = ""
                                ' MsgDspPat records which combo raised the message, the same way
                                ' in every failure branch.
                                MsgDspPat = CbObj.Name
                            End If
                        Else
                            CancelDGV = ""
                            Line_Lb_Msg("測点の入力に誤りがあります。" & ControlChars.NewLine & ControlChars.NewLine & _
                                        "入力された測点は、線形ﾃﾞｰﾀの始点～終点の範囲を超えています。" & ControlChars.NewLine & _
                                        "範囲内に入るように、測点を設定してください。OK?", 初期設定.MessageControl.通常ｴﾗｰ)
                            DGView_任意.CurrentCell = Nothing
                            CbObj.Text = TmpCbTex
                            CancelDGV = ""
                            MsgDspPat = CbObj.Name
                        End If
                    Else
                        CancelDGV = ""
                        Line_Lb_Msg("測点の入力に誤りがあります。OK?", 初期設定.MessageControl.通常ｴﾗｰ)
                        DGView_任意.CurrentCell = Nothing
                        CbObj.Text = TmpCbTex
                        CancelDGV = ""
                        MsgDspPat = CbObj.Name
                    End If
                    ' Marking Enter as handled stops the control from handling the key any
                    ' further.
                    e.Handled = True
            End Select
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Cb_StEdSten_KeyPress", 初期設定.MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    ''' <summary>
    ''' Treats losing focus like pressing Enter, unless the end button is taking focus or the text
    ''' has not changed. The Cancel flag is never set, so focus is allowed to leave either way.
    ''' </summary>
    Private Sub Cb_StEdSten_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Cb_StSten.Validating, Cb_EdSten.Validating
        If Bt_終了.Focused = True Then Exit Sub
        Dim CbObj As ComboBox = CType(sender, ComboBox)
        If TmpCbTex = CbObj.Text Then Exit Sub
        Try
            Dim e_Ch As New KeyPressEventArgs(Chr(13))
            Cb_StEdSten_KeyPress(sender, e_Ch)

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Cb_StEdSten_Validating", 初期設定.MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    ''' <summary>
    ''' Text that exactly matches a list item (FindStringExact ignores case) passes at once. Other
    ''' text passes unless StenLen_Get reports NG for it. If an exception occurs, it is reported and
    ''' the result stays True.
    ''' </summary>
    Private Function Cb_Dt_Chk(ByVal CB As ComboBox) As Boolean
        Cb_Dt_Chk = True
        Try
            If CB.FindStringExact(CB.Text) >= 0 Then
                Exit Function
            End If
            Dim tempope As 初期設定.Operation

            路線計算部品.StenLen_Get(CB.Text, 1.0, 初期設定.Operation.ALL, tempope)
            If tempope = 初期設定.Operation.NG Then
                Cb_Dt_Chk = False
            End If
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Cb_Dt_Chk", 初期設定.MessageControl.異常ｴﾗｰ)
        End Try
    End Function

    ''' <summary>
    ''' Turns both station texts into distances along the line, reusing one DspData, and returns
    ''' False only when the start is farther than the end. Equal distances pass.
    ''' </summary>
    Private Function Cb_Dir_Chk() As Boolean
        Cb_Dir_Chk = True
        Try
            Dim StIdx, EdIdx As Integer
            Dim StLen, EdLen As Double
            StIdx = Cb_StSten.SelectedIndex
            EdIdx = Cb_EdSten.SelectedIndex

            Dim LineLen As Double
            LineLen = Double.Parse(Tb_StenLen.Text)

            Dim BsSource As BindingSource
            BsSource = CType(BrakeGrid.DataSource, BindingSource)

            Dim newds() As 初期設定.Point3D

            newds = 路線計算部品.BSource_to_xyz(BsSource, 初期設定.LineCal.ﾌﾞﾚｰｷ)


            Dim DspData As New 初期設定.Point3D

            DspData.Line_New(初期設定.定数.ONN)
            DspData.sten = Cb_StSten.Text
            路線計算部品.DspSokt_Set(OutXYZ, DspData, LineLen, newds)

            StLen = 路線計算部品.PtenLen_Get(DspData, LineLen, 初期設定.Operation.ALL)
            DspData.sten = Cb_EdSten.Text
            路線計算部品.DspSokt_Set(OutXYZ, DspData, LineLen, newds)

            EdLen = 路線計算部品.PtenLen_Get(DspData, LineLen, 初期設定.Operation.ALL)
            If StLen > EdLen Then
                Cb_Dir_Chk = False
            End If
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Cb_Dir_Chk", 初期設定.MessageControl.異常ｴﾗｰ)
        End Try
    End Function

    Private Sub Cb_測点関係_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Cb_測点関係.Validating
        Try
            If Bt_終了.Focused = True Then Exit Sub
            If TmpCbTex = Cb_測点関係.Text Then Exit Sub
            Dim e_Ch As New KeyPressEventArgs(Chr(13))
            Cb_測点関係_KeyPress(sender, e_Ch)

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Cb_測点関係_Validating", 初期設定.MessageControl.異常ｴﾗｰ)
        End Try

    End Sub

    ''' <summary>
    ''' On Enter with a known station name, the distance stations are recalculated from Tb_距離測点 and
    ''' the chosen station's index, and the new values are passed to DGViewStock.
    ''' </summary>
    Private Sub Cb_測点関係_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Cb_測点関係.KeyPress
        Try
            If CStr(e.KeyChar) = vbCr Then

                If Chk_測点関係_Cb(Cb_測点関係.Text) = 初期設定.Operation.OK Then
                    SaveFlg = True
                    Tb_距離測点.Select()

                    Dim LineLen As Double
                    LineLen = Double.Parse(Tb_StenLen.Text)

                    Dim BsSource As BindingSource
                    BsSource = CType(BrakeGrid.DataSource, BindingSource)

                    Dim newds() As 初期設定.Point3D

                    newds = 路線計算部品.BSource_to_xyz(BsSource, 初期設定.LineCal.ﾌﾞﾚｰｷ)
                    路線計算部品.KSten_Set(OutXYZ, Tb_距離測点.Text, Cb_測点関係.SelectedIndex, LineLen, newds)

                    DGViewStock.Cange_Val_Set(OutXYZ, LineLen, newds)

                ElseIf Cb_測点関係.Items.Count < 1 Then
                    Line_Lb_Msg("先にIPﾃﾞｰﾀを設定してください。OK?", 初期設定.MessageControl.通常ｴﾗｰ)
                    Cb_測点関係.Text = ""
                    MsgDspPat = "Cb_測点関係0"
                Else
                    Line_Lb_Msg("線形測点名に誤りがあります。OK?", 初期設定.MessageControl.通常ｴﾗｰ)
                    Cb_測点関係.Text = TmpCbTex
                    CancelDGV = ""
                    MsgDspPat = "Cb_測点関係1"
                End If
                e.Handled = True
            End If
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Cb_測点関係_KeyPress", 初期設定.MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    ''' <summary>
    ''' Sok is ByRef. Because the caller passes Cb_測点関係.Text, VB copies the result back, so "BP 1"
    ''' becomes "BP1" in the combo. An empty list returns NG before any change is made.
    ''' </summary>
    Private Function Chk_測点関係_Cb(ByRef Sok As String) As 初期設定.Operation
        Chk_測点関係_Cb = 初期設定.Operation.NG

        If Cb_測点関係.Items.Count < 1 Then Exit Function
        Sok = Sok.Replace(" ", "")

        Try
            For i As Integer = 0 To Cb_測点関係.Items.Count - 1
                'string.compareを使い大小文字の違いによる不一致を避ける
                If String.Compare(Sok, Cb_測点関係.Items(i).ToString, True) = 0 Then
                    Return 初期設定.Operation.OK
                End If
            Next
        Catch ex As Exception
            Chk_測点関係_Cb = 初期設定.Operation.NG
            Line_Lb_Msg(ex.Message & " Chk_測点関係_Cb", 初期設定.MessageControl.異常ｴﾗｰ)
        End Try
    End Function

    ''' <summary>
    ''' SkData(0) holds the station name to select and SkData(1) its distance text.
    ''' </summary>
    Private Sub Set_測点関係(ByVal SkData As String())
        Try

            Cb_測点関係.Items.Clear()
            If OutXYZ Is Nothing = True Then Exit Sub

            Dim TxFind As Boolean = False

            ' The list is rebuilt from the ctl names in OutXYZ, and the loop also checks whether
            ' the saved name is still among them.
            For i As Integer = 0 To OutXYZ.Length - 1
                Cb_測点関係.Items.Add(OutXYZ(i).ctl)
                If OutXYZ(i).ctl = SkData(0) Then
                    TxFind = True
                End If
            Next
            Try
                ' A saved name that still exists is selected again with its distance. Otherwise
                ' the first station is chosen with distance "0", and the same fallback runs if
                ' selecting the saved name throws.
                If TxFind = True Then
                    Cb_測点関係.Text = SkData(0)
                    Cb_測点関係.SelectedItem = SkData(0)
                    Cb_測点関係.Text = SkData(0)
                    Tb_距離測点.Text = SkData(1)
                Else
                    Cb_測点関係.SelectedIndex = 0
                    Tb_距離測点.Text = "0"
                End If
            Catch ex As Exception
                Cb_測点関係.SelectedIndex = 0
                Tb_距離測点.Text = "0"
            End Try
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Set_測点関係", 初期設定.MessageControl.異常ｴﾗｰ)
        End Try
    End Sub
End Class
