' Closes the route calculation form. On the way it checks the Excel link and the route sheet, may
' write the grid data back to a worksheet, drops the CAD connection and returns to M_form.
' Bt_終了_Click picks the path: it finishes at once, shows the four end-choice buttons, or ends
' without writing (-999). Each end button leads to End_Ope, which updates the shared pick state
' (LineIPGetFlg, IPGetLineShtId, IPGetSftId) and shows the main form. Bt_IPGet and Bt_SKGet select
' the route sheet, set LineIPGetFlg, then call Bt_終了_Click. End_Btn_Set must place the hidden end
' buttons before EndEnd_Btn_Set shows them.
Imports MSForms = System.Windows.Forms
Imports System.Reflection
Imports System.Runtime.InteropServices

Partial Public Class 路線計算
    Inherits CommonForm

    ''' <summary>
    ''' Main form that End_Ope makes visible and activates again when this form finishes.
    ''' </summary>
    Friend M_form As fm_main
    ''' <summary>
    ''' Excel application used for every sheet lookup, selection and write in this class.
    ''' </summary>
    Friend Z1xlapp As Excel.Application

    Private Sub Bt_終了_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_終了.Click
        Try
            ' Both delegates are set just before use, because CheckLineState receives them as
            ' arguments.
            DeleTimerON = AddressOf Idx_Make_Timer_ON
            DeleTimerOFF = AddressOf Idx_Make_Timer_OFF

            ' A result of -9 means Excel cannot be reached, so the close stops. Any other value
            ' lets the close go on.
            Select Case CheckLineState(DeleTimerON, DeleTimerOFF, Z1xlapp)
                Case -9
                    Line_Lb_Msg("ｴｸｾﾙが通信できない状態になっています。" & vbCrLf & _
                                "すぐにｴｸｾﾙを通信可能な状態にしてください。", MessageControl.異常ｴﾗｰ)
                    Exit Sub
                Case Else
            End Select

            ' ShtExist_Chk returning -9 is treated as a bad route sheet name in the combo box.
            Dim LineSheetIdx As Integer = ShtExist_Chk(Z1xlapp, RouteSheetComboBox.Text)
            If LineSheetIdx = -9 Then
                Line_Lb_Msg("使用路線ｼｰﾄ名に誤りがあります。" & vbCrLf & _
                            "ｼｰﾄ名を訂正してください。" & vbCrLf & vbCrLf & _
                            "強制終了する場合は、ｴｸｾﾙを終了してください。", MessageControl.通常ｴﾗｰ)
                Exit Sub
            End If

            ' In coordinate-pick mode no choice is offered. End_Ope writes to the found sheet and
            ' records its index as IPGetLineShtId. 測点取得 mode does not take this exit and goes on
            ' to the SaveFlg test.
            If LineIPGetFlg = 処理種別.座標取得 Then
                End_Ope(LineSheetIdx)
                Exit Sub
            End If

            ' When SaveFlg is set, the form stays open and the end-choice buttons appear.
            ' Otherwise End_Ope gets -999 and the workbook is not touched.
            If SaveFlg = True Then
                Line_Lb_Msg("路線計算を終了します。", MessageControl.通常ｴﾗｰ)
                EndEnd_Btn_Set()
            Else
                End_Ope(-999) '線形ﾃﾞｰﾀの保存無し←エクセルシートは作らない
            End If
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " " & "Bt_終了_Click", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    ''' <summary>
    ''' The work is split into two Try blocks. A failure while writing to Excel or disconnecting CAD
    ''' is reported, but the menu handlers are still removed, the pick state is still set and the
    ''' main form is still shown.
    ''' </summary>
    Private Sub End_Ope(ByVal LineSheetIdx As Integer)
        Try
            If LineSheetIdx <> -999 Then
                Out_Line_Data_to_Excel(LineSheetIdx)
            End If
            With Me
                ' cad_get is set to Nothing after DisConnect, so a later End_Ope call skips the
                ' disconnect.
                If .cad_get IsNot Nothing Then
                    .CAD_Con_Flg = False
                    .cad_get.DisConnect()
                    .cad_get = Nothing
                End If
            End With
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " " & "End_Ope0", MessageControl.異常ｴﾗｰ)
        End Try

        Try
            ' Items 0 to 5 must exist. A missing item throws into the End_Ope1 handler, which
            ' skips showing the main form.
            With ContMenu.Items
                RemoveHandler .Item(0).Click, AddressOf Cont_Ope
                RemoveHandler .Item(1).Click, AddressOf Cont_Ope
                RemoveHandler .Item(2).Click, AddressOf Cont_Ope
                RemoveHandler .Item(3).Click, AddressOf Cont_Ope
                RemoveHandler .Item(4).Click, AddressOf Cont_Ope
                RemoveHandler .Item(5).Click, AddressOf Cont_Ope
            End With
            With ContMenuAns.Items
                RemoveHandler .Item(0).Click, AddressOf Cont_Ope_Ans
            End With

            ' Outside the two pick modes, the pick state is reset to 処理無 with sheet and shift ids
            ' of -9. In a pick mode the ids are kept for later use, and -999 is replaced by a
            ' fresh sheet lookup, since no sheet index was passed in.
            If LineIPGetFlg <> 処理種別.座標取得 AndAlso LineIPGetFlg <> 処理種別.測点取得 Then
                LineIPGetFlg = 処理種別.処理無
                IPGetLineShtId = -9
                IPGetSftId = -9
            Else
                If LineSheetIdx = -999 Then LineSheetIdx = ShtExist_Chk(Z1xlapp, RouteSheetComboBox.Text)
                IPGetLineShtId = LineSheetIdx
                IPGetSftId = ShiftId
                Dim o As BindingSource = CType(Me.DGView_線形.DataSource, BindingSource)
            End If

            ' The main form is shown and activated before DeleWrtSftData runs.
            M_form.Visible = True
            M_form.Activate()
            DeleWrtSftData()

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " " & "End_Ope1", MessageControl.異常ｴﾗｰ)
        End Try

    End Sub
    ''' <summary>
    ''' Writes to the sheet currently named in RouteSheetComboBox, then finishes.
    ''' </summary>
    Private Sub Bt_EndUsing_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_EndUsing.Click
        Dim LineSheetIdx As Integer = ShtExist_Chk(Z1xlapp, RouteSheetComboBox.Text)
        End_Ope(LineSheetIdx)
    End Sub
    ''' <summary>
    ''' Make_Line_Sheet is expected to leave the new sheet active, because its index is read from
    ''' ActiveSheet. The COM reference is released before End_Ope writes into that index.
    ''' </summary>
    Private Sub Bt_EndNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_EndNew.Click
        Try
            DeleTimerON = AddressOf Idx_Make_Timer_ON
            DeleTimerOFF = AddressOf Idx_Make_Timer_OFF

            Make_Line_Sheet(Me.M_form, Me.Z1xlapp, Nothing, Nothing, DeleTimerON, DeleTimerOFF)
            Dim Sheet As Excel.Worksheet = CType(Z1xlapp.ActiveSheet, Excel.Worksheet)
            Dim Idx As Integer = Sheet.Index
            Marshal.ReleaseComObject(Sheet)
            End_Ope(Idx)
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " " & "Bt_EndNew_Click", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub
    ''' <summary>
    ''' Passes -999, so End_Ope writes nothing and only closes down.
    ''' </summary>
    Private Sub Bt_EndNun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_EndNun.Click
        End_Ope(-999)
    End Sub
    ''' <summary>
    ''' Undoes EndEnd_Btn_Set: the end buttons hide, the grids and close button return, and
    ''' LineIPGetFlg goes back to 処理無 so a pending pick request is dropped.
    ''' </summary>
    Private Sub Bt_EndCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_EndCancel.Click
        Bt_EndUsing.Visible = False
        Bt_EndNew.Visible = False
        Bt_EndNun.Visible = False
        Bt_EndCancel.Visible = False
        Lb_Msg.Visible = False
        Bt_終了.Visible = True
        DataTabControl.Visible = True
        Me.ControlBox = True
        LineIPGetFlg = 処理種別.処理無
    End Sub
    ''' <summary>
    ''' Stacks four hidden buttons under Bt_終了. Each is twice its width and moved left by one width
    ''' so the right edges line up. Example: left 500, width 80, height 30, top 10 gives left 420,
    ''' width 160, and tops 10, 45, 80, 115. The top-right anchor keeps the stack aligned when the
    ''' form is resized.
    ''' </summary>
    Private Sub End_Btn_Set()
        Try
            With Bt_終了
                Bt_EndUsing.Width = .Width * 2
                Bt_EndUsing.Height = .Height
                Bt_EndUsing.Left = .Left - .Width
                Bt_EndUsing.Top = .Top
                Bt_EndUsing.Anchor = (MSForms.AnchorStyles.Top Or MSForms.AnchorStyles.Right)
                Bt_EndUsing.Visible = False

                Bt_EndNew.Width = .Width * 2
                Bt_EndNew.Height = .Height
                Bt_EndNew.Left = .Left - .Width
                Bt_EndNew.Top = .Top + .Height + 5
                Bt_EndNew.Anchor = (MSForms.AnchorStyles.Top Or MSForms.AnchorStyles.Right)
                Bt_EndNew.Visible = False

                Bt_EndNun.Width = .Width * 2
                Bt_EndNun.Height = .Height
                Bt_EndNun.Left = .Left - .Width
                Bt_EndNun.Top = .Top + (.Height + 5) * 2
                Bt_EndNun.Anchor = (MSForms.AnchorStyles.Top Or MSForms.AnchorStyles.Right)
                Bt_EndNun.Visible = False

                Bt_EndCancel.Width = .Width * 2
                Bt_EndCancel.Height = .Height
                Bt_EndCancel.Left = .Left - .Width
                Bt_EndCancel.Top = .Top + (.Height + 5) * 3
                Bt_EndCancel.Anchor = (MSForms.AnchorStyles.Top Or MSForms.AnchorStyles.Right)
                Bt_EndCancel.Visible = False
            End With
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " " & "End_Btn_Set", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub
    ''' <summary>
    ''' ControlBox is turned off, so the form can only leave through one of the four buttons.
    ''' BringToFront lifts them above the grid controls, and Bt_EndUsing gets focus as the default
    ''' choice.
    ''' </summary>
    Private Sub EndEnd_Btn_Set()
        Try
            Me.ControlBox = False
            Bt_EndUsing.Visible = True
            Bt_EndNew.Visible = True
            Bt_EndNun.Visible = True
            Bt_EndCancel.Visible = True
            Bt_EndUsing.BringToFront()
            Bt_EndNew.BringToFront()
            Bt_EndNun.BringToFront()
            Bt_EndCancel.BringToFront()
            Bt_EndUsing.Select()
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " " & "EndEnd_Btn_Set", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub
    ''' <summary>
    ''' A result of 0 or less rejects both -9 and zero before the sheet is used as an index.
    ''' </summary>
    Private Sub Bt_IPGet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_IPGet.Click
        Try
            Dim LineSheetIdx As Integer = ShtExist_Chk(Z1xlapp, RouteSheetComboBox.Text)
            If LineSheetIdx <= 0 Then
                Line_Lb_Msg(RouteSheetComboBox.Text & "の路線ｼｰﾄがありません。" & vbCrLf & vbCrLf & _
                            "強制終了する場合は、ｴｸｾﾙを終了してください。", MessageControl.通常ｴﾗｰ)
                Exit Sub
            End If

            ' Excel events are off while the sheet is selected, and Finally turns them back on
            ' even if Select throws.
            ExlEvnt_ONF(False)
            Try
                Dim Sheets As Excel.Sheets = CType(Z1xlapp.Sheets, Excel.Sheets)
                Dim Sheet As Excel.Worksheet = CType(Sheets.Item(LineSheetIdx), Excel.Worksheet)
                Sheet.Select(Missing.Value)
                Marshal.ReleaseComObject(Sheet)
                Marshal.ReleaseComObject(Sheets)
            Finally
                ExlEvnt_ONF(True)
            End Try

            ' With 座標取得 set, the Bt_終了_Click call below takes its early path straight into
            ' End_Ope.
            LineIPGetFlg = 処理種別.座標取得
            Dim o As BindingSource = CType(Me.DGView_線形.DataSource, BindingSource)
            Dim IPs() As Point3D = BSource_to_xyz(o, LineCal.線形)
            Bt_終了_Click(Nothing, Nothing)
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " " & "Bt_IPGet_Click", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub
    ''' <summary>
    ''' Same as Bt_IPGet_Click, but with 測点取得. Bt_終了_Click has no early exit for that mode, so it
    ''' follows the SaveFlg branch.
    ''' </summary>
    Private Sub Bt_SKGet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_SKGet.Click
        Try
            Dim LineSheetIdx As Integer = ShtExist_Chk(Z1xlapp, RouteSheetComboBox.Text)
            If LineSheetIdx <= 0 Then
                Line_Lb_Msg(RouteSheetComboBox.Text & "の路線ｼｰﾄがありません。" & vbCrLf & vbCrLf & _
                            "強制終了する場合は、ｴｸｾﾙを終了してください。", MessageControl.通常ｴﾗｰ)
                Exit Sub
            End If

            ExlEvnt_ONF(False)
            Try
                Dim Sheets As Excel.Sheets = CType(Z1xlapp.Sheets, Excel.Sheets)
                Dim Sheet As Excel.Worksheet = CType(Sheets.Item(LineSheetIdx), Excel.Worksheet)
                Sheet.Select(Missing.Value)
                Marshal.ReleaseComObject(Sheet)
                Marshal.ReleaseComObject(Sheets)
            Finally
                ExlEvnt_ONF(True)
            End Try

            ' This mode makes End_Ope keep IPGetLineShtId and IPGetSftId instead of resetting them
            ' to -9.
            LineIPGetFlg = 処理種別.測点取得
            Dim o As BindingSource = CType(Me.DGView_線形.DataSource, BindingSource)
            Dim IPs() As Point3D = BSource_to_xyz(o, LineCal.線形)
            Bt_終了_Click(Nothing, Nothing)
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " " & "Bt_SKGet_Click", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub
    ''' <summary>
    ''' All arrays are built from the grids and settings controls before the sheet is touched. A
    ''' failure while building them leaves the old sheet contents in place.
    ''' </summary>
    Private Sub Out_Line_Data_to_Excel(ByVal Idx As Integer)

        Dim Sheet As Excel.Worksheet = CType(Z1xlapp.Sheets(Idx), Excel.Worksheet)
        Dim Cll As Excel.Range = Sheet.Cells
        Try
            Dim LKmKArry As Array = New_LKmK_Set(False)

            Dim o As BindingSource = CType(Me.DGView_線形.DataSource, BindingSource)
            Dim p As BindingSource = CType(Me.DGView_標高.DataSource, BindingSource)
            Dim q As BindingSource = CType(Me.DGView_幅員.DataSource, BindingSource)
            Dim r As BindingSource = CType(Me.DGView_任意.DataSource, BindingSource)
            Dim s As BindingSource = CType(Me.BrakeGrid.DataSource, BindingSource)

            Dim BK_Arry As Array = Make_LineData_Excel(o)
            Dim H_Arry As Array = Make_HData_Excel(p)
            Dim W_Arry As Array = Make_WData_Excel(q)
            Dim Range_Arry As Array = Make_SetData_Excel(Tb_StenLen.Text, Tb_SokDivN.Text, Cal_Pat_Get(), Out_Pat_Get_R(), Out_Pat_Get_IP(), Out_Pat_Get_JDOD(), Out_Pat_Get_SokPat(), Out_Pat_Get_HOutPat(), (Cb_測点関係.Text & "#" & Tb_距離測点.Text), Cb_StSten.Text, Cb_EdSten.Text)
            Dim N_Sok_Arry As Array = Make_NSokData_Excel(r)
            Dim BK_Ins_Arry As Array = Make_BKData_Excel(s)

            ' IntStep is set to -100 during the write and to 100 only after success. On an
            ' exception it stays at -100.
            M_form.IntStep = -100
            Z1xlapp.ScreenUpdating = False

            ' The used range's row and column counts serve as the far corner of the area to clear.
            ' Old data is erased before the new blocks are written, so shorter data leaves no
            ' stale rows.
            Dim OUsedR As Integer = Sheet.UsedRange.Rows.Count
            Dim OUsedC As Integer = Sheet.UsedRange.Columns.Count
            Dim ClrRng As Excel.Range = Sheet.Range(Cll(Exlcell.路線行, Exlcell.路線行), Cll(OUsedR, OUsedC))
            ClrRng.Clear() : Marshal.ReleaseComObject(ClrRng)

            Dim TopRng As Excel.Range = Sheet.Range(Cll(Exlcell.路線行, Exlcell.路線行), Cll(LineCal.LHW行, LineCal.LHW列))
            TopRng.Value = LKmKArry : Marshal.ReleaseComObject(TopRng)

            ' GetUpperBound(0) is -1 for an empty block, so nothing is written. The last row is 6
            ' plus the upper bound: an upper bound of 2 ends at row 8.
            If BK_Arry.GetUpperBound(0) >= 0 Then
                Dim BKRng As Excel.Range = Sheet.Range(Cll(LineCal.線形ﾃﾞｰﾀ開始行, Exlcell.路線行), Cll(6 + BK_Arry.GetUpperBound(0), 6))
                BKRng.Value = BK_Arry : Marshal.ReleaseComObject(BKRng)
            End If

            If H_Arry.GetUpperBound(0) >= 0 Then
                Dim HRng As Excel.Range = Sheet.Range(Cll(LineCal.線形ﾃﾞｰﾀ開始行, LineCal.HSten), Cll(6 + H_Arry.GetUpperBound(0), 10))
                HRng.Value = H_Arry : Marshal.ReleaseComObject(HRng)
            End If

            If W_Arry.GetUpperBound(0) >= 0 Then
                Dim WRng As Excel.Range = Sheet.Range(Cll(LineCal.線形ﾃﾞｰﾀ開始行, LineCal.WSten), Cll(6 + W_Arry.GetUpperBound(0), 16))
                WRng.Value = W_Arry : Marshal.ReleaseComObject(WRng)
            End If

            ' The settings block always goes into a range ending at cell (13, 19), with no size
            ' check.
            Dim SetRng As Excel.Range = Sheet.Range(Cll(LineCal.ﾃﾞｰﾀ種別行, LineCal.各設定), Cll(13, 19))
            SetRng.Value = Range_Arry : Marshal.ReleaseComObject(SetRng)

            ' Starts at row 14 and ends at 16 + upper bound - 2. An upper bound of 4 ends at row
            ' 18.
            Dim NSokRng As Excel.Range = Sheet.Range(Cll(14, LineCal.各設定), Cll(16 + N_Sok_Arry.GetUpperBound(0) - 2, LineCal.RF))
            NSokRng.Value = N_Sok_Arry : Marshal.ReleaseComObject(NSokRng)

            ' The brake block ends at row 3 plus its upper bound.
            Dim BKInsRng As Excel.Range = Sheet.Range(Cll(LineCal.ﾃﾞｰﾀ種別行, LineCal.ﾌﾞﾚｰｷｾﾙ), Cll(3 + BK_Ins_Arry.GetUpperBound(0), LineCal.路線ｼｰﾄ列))
            BKInsRng.Value = BK_Ins_Arry : Marshal.ReleaseComObject(BKInsRng)

            ' New_Layout_Set runs after the values are written, and screen updating resumes only
            ' after it.
            New_Layout_Set(Z1xlapp, Idx)
            Z1xlapp.ScreenUpdating = True
            M_form.IntStep = 100
        Catch ex As Exception
            ExlEvnt_ONF(True)
            Line_Lb_Msg(ex.Message & " " & "Out_Line_Data_to_Excel", MessageControl.異常ｴﾗｰ)
        End Try
        ' The range and sheet references are released outside the Try, so they are freed on both
        ' success and failure.
        Marshal.ReleaseComObject(Cll) : Marshal.ReleaseComObject(Sheet)
    End Sub
    ''' <summary>
    ''' Swaps in a new BindingSource over the same underlying data and disposes the old one after
    ''' the swap, so the grid is never bound to a disposed source.
    ''' </summary>
    Private Sub DGView_Clear_one(ByVal DGView As MSForms.DataGridView)
        Try
            With DGView
                Dim a0 As BindingSource = CType(.DataSource, BindingSource)
                .DataSource = New BindingSource(a0.DataSource, Nothing) : a0.Dispose()
            End With
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " " & "DGView_Clear_one", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub
    Private Sub DGView_Clear(ByVal Pat As Operation)
        Try
            ' Only Operation.ALL rebinds the 線形 and brake grids. The 任意, 標高 and 幅員 grids are
            ' rebound every time.
            If Pat = Operation.ALL Then
                With DGView_線形
                    Dim a1 As BindingSource = CType(.DataSource, BindingSource)
                    .DataSource = New BindingSource(a1.DataSource, Nothing) : a1.Dispose()
                End With
                With BrakeGrid
                    Dim a6 As BindingSource = CType(.DataSource, BindingSource)
                    .DataSource = New BindingSource(a6.DataSource, Nothing) : a6.Dispose()
                End With
            End If
            With DGView_任意
                Dim a2 As BindingSource = CType(.DataSource, BindingSource)
                .DataSource = New BindingSource(a2.DataSource, Nothing) : a2.Dispose()
            End With
            With DGView_標高
                Dim a3 As BindingSource = CType(.DataSource, BindingSource)
                .DataSource = New BindingSource(a3.DataSource, Nothing) : a3.Dispose()
            End With
            With DGView_幅員
                Dim a4 As BindingSource = CType(.DataSource, BindingSource)
                .DataSource = New BindingSource(a4.DataSource, Nothing) : a4.Dispose()
            End With
            With DGView_結果
                ' The result grid's list is cleared in place. Any error there, such as a missing
                ' BindingSource, is ignored so the text boxes below are still reset.
                Try
                    Dim a5 As BindingSource = CType(.DataSource, BindingSource) : a5.Clear()
                Catch ex As Exception
                End Try
            End With
            ' The text boxes return to relaSten, StStenLen and SokDivN, which are defined outside
            ' this file.
            Cb_測点関係.Items.Clear() : Cb_測点関係.Text = ""
            Tb_距離測点.Text = relaSten.ToString
            Tb_StenLen.Text = StStenLen.ToString
            Tb_SokDivN.Text = SokDivN.ToString

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " " & "DGView_Clear", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub
    ''' <summary>
    ''' Appends one blank row, built with a Nothing point, to the grid matching Pat, then reapplies
    ''' column formatting.
    ''' </summary>
    Private Sub DG_EmtyLine_Add(ByVal Pat As LineCal)
        Try
            Dim a1 As BindingSource = CType(DGView_線形.DataSource, BindingSource)
            Dim H1 As BindingSource = CType(DGView_標高.DataSource, BindingSource)
            Dim W1 As BindingSource = CType(DGView_幅員.DataSource, BindingSource)
            Dim F1 As BindingSource = CType(DGView_任意.DataSource, BindingSource)
            Dim b1 As BindingSource = CType(BrakeGrid.DataSource, BindingSource)
            Dim NXY As Point3D = Nothing
            Select Case Pat
                Case LineCal.線形
                    a1.Add(New C_LineData(NXY))
                    DGView_Align(DGView_線形)
                Case LineCal.標高
                    H1.Add(New C_HData(NXY))
                    DGView_Align(DGView_標高)
                Case LineCal.幅員
                    W1.Add(New C_WData(NXY))
                    DGView_Align(DGView_幅員)
                Case LineCal.任意
                    F1.Add(New C_FreeStenData(NXY))
                    DGView_Align(DGView_任意)
                Case LineCal.ﾌﾞﾚｰｷ
                    b1.Add(New C_Brake(NXY))
                    DGView_Align(BrakeGrid)
                ' Case Nothing compares against the enum's zero value. Select Case takes the first
                ' match, so this branch runs only if no earlier LineCal member equals zero.
                Case Nothing
                    a1.Add(New C_LineData(NXY))
                    H1.Add(New C_HData(NXY))
                    W1.Add(New C_WData(NXY))
                    F1.Add(New C_FreeStenData(NXY))
                    b1.Add(New C_Brake(NXY))
                    DGView_Align(DGView_線形)
                    DGView_Align(DGView_標高)
                    DGView_Align(DGView_幅員)
                    DGView_Align(DGView_任意)
                    DGView_Align(BrakeGrid)
                Case Else
            End Select
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " " & "DG_EmtyLine_Add", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub
    ''' <summary>
    ''' Column 0 is left-aligned and the rest are centred. Per-grid settings are then chosen by the
    ''' control's Name string.
    ''' </summary>
    Private Sub DGView_Align(ByRef DgView As MSForms.DataGridView)
        Try
            For i As Integer = 0 To DgView.ColumnCount - 1
                With DgView.Columns(i)
                    If i = 0 Then
                        .DefaultCellStyle.Alignment = MSForms.DataGridViewContentAlignment.MiddleLeft
                    Else
                        .DefaultCellStyle.Alignment = MSForms.DataGridViewContentAlignment.MiddleCenter
                    End If
                    Select Case DgView.Name
                        Case "DGView_線形"
                            If i = 0 Then .ToolTipText = "IP点名入力、または図面ｸﾘｯｸ"
                            If i = 4 OrElse i = 5 Then .ToolTipText = "凸型ｸﾛｿｲﾄﾞは * を入力"
                            ' "f4" shows four decimals, so 12.3 displays as 12.3000.
                            If i >= 1 Then .DefaultCellStyle.Format = "f4"
                        Case "DGView_標高"
                            If i >= 1 Then .DefaultCellStyle.Format = "f4"
                            If i = 1 Then .HeaderText = "標高(折れ点高)"
                        Case "DGView_幅員"
                            If i = 2 Then .HeaderText = "左勾配(%)"
                            If i = 4 Then .HeaderText = "右勾配(%)"
                        Case "DGView_任意"
                            If i = 3 Or i = 6 Then .DefaultCellStyle.Format = "f3"
                            DgView.AutoSizeColumnsMode = MSForms.DataGridViewAutoSizeColumnsMode.Fill
                        Case "DGView_ﾌﾞﾚｰｷ"
                            ' Column 0 gets three eighths of the grid width. A width of 400 gives
                            ' 150, and the division result is rounded to an integer width.
                            If i = 0 Then .Width = DgView.Width / 8 * 3
                            If i = 1 Then
                                .DefaultCellStyle.Format = "f3"
                                DgView.AutoSizeColumnsMode = MSForms.DataGridViewAutoSizeColumnsMode.Fill
                            End If
                            ' Centring here applies to column 0 as well, overriding the left
                            ' alignment set above.
                            .DefaultCellStyle.Alignment = MSForms.DataGridViewContentAlignment.MiddleCenter
                    End Select
                End With
            Next
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " " & "DGView_Align", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub
End Class
