' Converts survey points of the active Excel data sheet from one coordinate frame to another,
' using two base points and two matching target points. The user confirms four point names with
' Enter in four text boxes in turn, and each lookup fills one slot of H_GetPoi. Filling the last
' slot triggers a preview of the length difference, the angle difference and both base points as
' they would be transformed. The convert button applies the same transform to every flagged row of
' the sheet, marks the sheet as set aside with a new top row, and writes the results through
' Out_KDT_Xls_Sheet, then returns to the main form.
Option Strict Off
Option Explicit On
Public Class 座標変換

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' When xlHld is -100 this does nothing; otherwise it points the shared timer message at Lb_Msg
    ''' and registers the index timer delegates before checking the Excel link.
    ''' </summary>
    Private Sub 座標変換_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If runapp.xlHld = -100 Then Exit Sub
        Public_Timer_Msg.Label = Lb_Msg
        DeleTimerON = AddressOf Idx_Make_Timer_ON
        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
        ' The error is shown only when a document is open and CheckLineState reports -9; the form
        ' stays open in that case.
        If runapp.xldoc <> -9 And CheckLineState(DeleTimerON, DeleTimerOFF, xlapp) = -9 Then Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo) : Exit Sub
        ' With no document or no Excel application, control goes back to the main form.
        If runapp.xldoc = -9 Or runapp.xlapp = -9 Then 座標変換終了処理() : Exit Sub
    End Sub

#Region " Form "
    '-------- Form Addin --------
    Friend M_form As fm_main
    Friend xlapp As Excel.Application
    ''' <summary>
    ''' Slots 0 and 1 hold the base pair and slots 2 and 3 the target pair; every calculation below
    ''' reads them by these fixed indices.
    ''' </summary>
    Friend H_GetPoi() As Point3D
    '-------- FomrSubs Addin --------
    Private Sub 座標変換_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'On Error GoTo L0
        Lb_Msg.Visible = False
        ' Allocates indices 0 to 3, one per entry box; each stays a default Point3D until its box
        ' is confirmed.
        ReDim H_GetPoi(3) '構造体配列の割り当て
        TB_基点0.Select()
        Exit Sub
L0:     Msg_Box(Lb_Msg, "Error 座標変換_Load(座標変換)", 1)
    End Sub

    ''' <summary>
    ''' Used both by the close button and after a conversion finishes.
    ''' </summary>
    Private Sub 座標変換終了処理()
        'On Error GoTo L0
        M_form.Visible = True : M_form.Activate()
        Exit Sub
L0:     Msg_Box(Lb_Msg, "Error 座標変換終了処理(座標変換)", 1)
    End Sub

    Private Sub Bt_終了_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_終了.Click
        Call 座標変換終了処理()
    End Sub

#End Region
#Region " KeyPress "
    ''' <summary>
    ''' Enter looks up the typed name; on success it stores the point in slot 0, shows its
    ''' coordinates and moves focus on, while an unknown name clears the box and keeps focus there.
    ''' Other keys pass through untouched.
    ''' </summary>
    Private Sub Tb_基点0_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_基点0.KeyPress
        'On Error GoTo L0
        Dim In_Text As String
        Dim ReData As Point3D
        If e.KeyChar = ControlChars.Cr Then
            e.Handled = True
            In_Text = TB_基点0.Text
            If In_Text = "" Then Exit Sub
            ' Base points are searched with the active sheet's id from Get_ActId, while the target
            ' handlers call Same_Sten_Get without one.
            ReData = Same_Sten_Get_Sheet(xlapp, In_Text, Get_ActId(xlapp))
            If ReData.ctrl0 = 9 Then '頭出し成功の場合
                H_GetPoi(0) = ReData
                Call Dsp_DZFm_Data(H_GetPoi(0), TB_基点0, Lb_In_x0, Lb_In_y0, Lb_In_z0, MakeFormatPattern(XlsSettings.桁数))
                TB_基点1.Select()
            Else : Activate()
                Msg_Box(Lb_Msg, "入力された測点は存在しません。OK?", 0)
                TB_基点0.Text = "" : TB_基点0.Select()
            End If
        End If
        Exit Sub
L0:     Msg_Box(Lb_Msg, "Error Tb_基点0_KeyPress(座標変換)", 1)
    End Sub
    Private Sub Tb_基点1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_基点1.KeyPress
        'On Error GoTo L0
        Dim In_Text As String
        Dim ReData As Point3D

        If e.KeyChar = ControlChars.Cr Then
            e.Handled = True
            In_Text = TB_基点1.Text
            If In_Text = "" Then Exit Sub
            ReData = Same_Sten_Get_Sheet(xlapp, In_Text, Get_ActId(xlapp))
            If ReData.ctrl0 = 9 Then '頭出し成功の場合
                ' The duplicate test compares typed names, not coordinates, so two names with
                ' equal coordinates are accepted.
                If TB_基点1.Text = TB_基点0.Text Then
                    Activate()
                    Msg_Box(Lb_Msg, "同一点は選べません。OK?", 0)
                    TB_基点1.Text = "" : TB_基点1.Select()
                    Exit Sub
                End If
                H_GetPoi(1) = ReData
                Call Dsp_DZFm_Data(H_GetPoi(1), TB_基点1, Lb_In_x1, Lb_In_y1, Lb_In_z1, MakeFormatPattern(XlsSettings.桁数))
                TB_Target0.Select()
            Else : Activate()
                Msg_Box(Lb_Msg, "入力された測点は存在しません。OK?", 0)
                TB_基点1.Text = "" : TB_基点1.Select()
            End If
        End If
        Exit Sub
L0:     Msg_Box(Lb_Msg, "Error Tb_基点1_KeyPress(座標変換)", 1)
    End Sub
    Private Sub Tb_target0_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_Target0.KeyPress
        'On Error GoTo L0
        Dim In_Text As String
        Dim ReData As Point3D
        If e.KeyChar = ControlChars.Cr Then
            e.Handled = True
            In_Text = TB_Target0.Text
            If In_Text = "" Then Exit Sub
            ReData = Same_Sten_Get(xlapp, In_Text)
            If ReData.ctrl0 = 9 Then '頭出し成功の場合
                H_GetPoi(2) = ReData
                Call Dsp_DZFm_Data(H_GetPoi(2), TB_Target0, Lb_target_x0, Lb_target_y0, Lb_target_z0, MakeFormatPattern(XlsSettings.桁数))
                TB_Target1.Select()
            Else : Activate()
                Msg_Box(Lb_Msg, "入力された測点は存在しません。OK?", 0)
                TB_Target0.Text = "" : TB_Target0.Select()
            End If
        End If
        Exit Sub
L0:     Msg_Box(Lb_Msg, "Error Tb_target0_KeyPress(座標変換)", 1)

    End Sub
    Private Sub Tb_target1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_Target1.KeyPress
        'On Error GoTo L0
        Dim In_Text As String
        Dim ReData As Point3D
        If e.KeyChar = ControlChars.Cr Then
            e.Handled = True
            In_Text = TB_Target1.Text
            If In_Text = "" Then Exit Sub
            ReData = Same_Sten_Get(xlapp, In_Text)
            If ReData.ctrl0 = 9 Then '頭出し成功の場合
                If TB_Target1.Text = TB_Target0.Text Then
                    Activate()
                    Msg_Box(Lb_Msg, "同一点は選べません。OK?", 0)
                    TB_Target1.Text = "" : TB_Target1.Select()
                    Exit Sub
                End If
                H_GetPoi(3) = ReData
                Call Dsp_DZFm_Data(H_GetPoi(3), TB_Target1, Lb_target_x1, Lb_target_y1, Lb_target_z1, MakeFormatPattern(XlsSettings.桁数))
                ' Only this handler runs the preview, so changing slots 0 to 2 afterwards does not
                ' refresh the output labels until this box is confirmed again.
                Call Len_Ang_Poi()
                Bt_変換.Select()
            Else : Activate()
                Msg_Box(Lb_Msg, "入力された測点は存在しません。OK?", 0)
                TB_Target1.Text = "" : TB_Target1.Select()
            End If
        End If
        Exit Sub
L0:     Msg_Box(Lb_Msg, "Error Tb_target1_KeyPress(座標変換)", 1)
    End Sub
    ''' <summary>
    ''' Each base point is passed through Cal_Zzrte about the base-pair centre at the base angle,
    ''' raised by Z_Case, then through cal_Zrote about the target-pair centre at the target angle,
    ''' the same sequence Bt_変換_Click applies to each sheet row.
    ''' </summary>
    Private Sub Len_Ang_Poi()
        'On Error GoTo L0
        Dim in_Ang, target_Ang, In_Len, target_Len As Double
        Dim nm0, nm1 As Point3D
        In_Len = cal_lng(H_GetPoi(0), H_GetPoi(1), False)
        target_Len = cal_lng(H_GetPoi(2), H_GetPoi(3), False)
        ' The length mismatch is shown as an absolute value scaled by 1000; lengths 100.000 and
        ' 100.003 give 3.
        Lb_Len.Text = Format$(Math.Abs((In_Len - target_Len) * 1000), MakeFormatPattern(XlsSettings.桁数))
        in_Ang = cal_ang(H_GetPoi(0), H_GetPoi(1))
        target_Ang = cal_ang(H_GetPoi(2), H_GetPoi(3))
        ' Radians to degrees: in_Ang π/6 and target_Ang π/3 give 30.
        Lb_Ang.Text = Format$((target_Ang - in_Ang) / Math.PI * 180, MakeFormatPattern(XlsSettings.桁数))
        Dim cp_In, cp_ta As Point3D
        cp_In = cal_cntr(H_GetPoi(0), H_GetPoi(1)) : cp_ta = cal_cntr(H_GetPoi(2), H_GetPoi(3))
        ' Centres are flattened to z = 0 so the rotations use only their plan position; height is
        ' shifted separately by Z_Case.
        cp_In.z = 0 : cp_ta.z = 0
        Dim In_Znm As Double = Z_Case()
        nm0 = Cal_Zzrte(cp_In, H_GetPoi(0), in_Ang)
        nm0.z = nm0.z + In_Znm
        Call Dsp_DZFm_Data_LB(cal_Zrote(cp_ta, nm0, target_Ang), Lb_out_Nm0, Lb_out_x0, Lb_out_y0, Lb_out_z0, MakeFormatPattern(XlsSettings.桁数))
        nm1 = Cal_Zzrte(cp_In, H_GetPoi(1), in_Ang)
        nm1.z = nm1.z + In_Znm
        Call Dsp_DZFm_Data_LB(cal_Zrote(cp_ta, nm1, target_Ang), Lb_out_Nm1, Lb_out_x1, Lb_out_y1, Lb_out_z1, MakeFormatPattern(XlsSettings.桁数))
        Exit Sub
L0:     Msg_Box(Lb_Msg, "Error Len_Ang(座標変換)", 1)

    End Sub

    ''' <summary>
    ''' Returns the mean height shift between matching base and target points, or 0 when either pair
    ''' has both heights zero. Example: base z 10 and 12, target z 15 and 16 give
    ''' ((15−10)+(16−12))/2 = 4.5.
    ''' </summary>
    Private Function Z_Case() As Double
        If (H_GetPoi(0).z = 0 And H_GetPoi(1).z = 0) Or (H_GetPoi(2).z = 0 And H_GetPoi(3).z = 0) Then Return 0
        Return (((H_GetPoi(2).z - H_GetPoi(0).z) + (H_GetPoi(3).z - H_GetPoi(1).z)) / 2)
    End Function

    Private Sub Bt_変換_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_変換.Click
        ' These labels are filled only by a successful lookup, so an empty one means its H_GetPoi
        ' slot was never set.
        If Lb_In_x0.Text = "" Or Lb_In_x1.Text = "" Or Lb_target_x0.Text = "" Or Lb_target_x1.Text = "" Then
            Msg_Box(Lb_Msg, "入力されていない測点があります。" & vbCrLf & "全ての測点を入力して下さい。OK?", 0) : Exit Sub
        End If
        Dim XL_sht As Excel.Worksheet : XL_sht = xlapp.ActiveSheet
        Try

            Dim cp_In, cp_ta As Point3D
            cp_In = cal_cntr(H_GetPoi(0), H_GetPoi(1)) : cp_ta = cal_cntr(H_GetPoi(2), H_GetPoi(3))
            cp_In.z = 0 : cp_ta.z = 0
            Dim in_Ang, target_Ang As Double
            in_Ang = cal_ang(H_GetPoi(0), H_GetPoi(1))
            target_Ang = cal_ang(H_GetPoi(2), H_GetPoi(3))
            Dim before As Point3D, after As Point3D
            before = New Point3D
            after = New Point3D
            Dim In_Z_Nm As Double = Z_Case()
            Dim Index As Integer = XL_sht.Index

            ' ctrl(1) = 1 in the sheet's XLIdx entry marks a data sheet; any other value shows a
            ' message and still closes the form.
            If XLIdx(Index).ctrl(1) = 1 Then

                ' Data rows run from 7 to ctrl(0)+1 and land in slot o−7, so ctrl(0) = 10 sizes
                ' the buffer 0..4 for rows 7..11; Max keeps the bound from going negative.
                ReDim Tmp_Data_xyz(Math.Max(XLIdx(Index).ctrl(0) - 6, 0))
                cp_In.z = 0 : cp_ta.z = 0
                Dim o As Integer
                For o = 7 To XLIdx(Index).ctrl(0) + 1
                    ' Only rows flagged 9 are transformed; the rest get ctrl1 = -100.
                    If XLIdx(Index).ctrl(o) = 9 Then
                        Dim xlrng As Excel.Range, cell_Z As Excel.Range
                        xlrng = XL_sht.Cells(o, Exlcell.路線行)
                        cell_Z = XL_sht.Cells(o, Exlcell.CAD位置測点行)
                        ' Name and height are read from sheet cells, while x and y come from the
                        ' cached index.
                        before.sten = xlrng.Value
                        before.x = XLIdx(Index).x(o)
                        before.y = XLIdx(Index).y(o)
                        before.z = cell_Z.Value
                        after = Cal_Zzrte(cp_In, before, in_Ang)
                        after.z = after.z + In_Z_Nm
                        Tmp_Data_xyz(o - 7) = cal_Zrote(cp_ta, after, target_Ang)
                        Tmp_Data_xyz(o - 7).ctrl1 = 9
                        ' Each cell Range is released inside the loop so COM references do not
                        ' pile up across rows.
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(xlrng)
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(cell_Z)
                    Else : Tmp_Data_xyz(o - 7).ctrl1 = -100

                    End If
                Next o
                ' ctrl(0)−5 equals the number of buffer slots; with ctrl(0) at 5 or less it is not
                ' positive and nothing is written.
                Tmp_Data_xyz(0).ctrl0 = XLIdx(Index).ctrl(0) - 5
                If Tmp_Data_xyz(0).ctrl0 > 0 Then
                    Dim In_Timer As New System.Timers.Timer
                    AddHandler In_Timer.Elapsed, AddressOf StaEnd_OnTimer
                    Dim StaEnd_LabelHold As Label
                    ' The current status label is saved locally and in StaEndLabel_Hold before
                    ' status output is redirected to Lb_Msg; Finally restores it from the local
                    ' copy.
                    StaEnd_LabelHold = StaEndLabel
                    StaEndLabel_Hold = StaEndLabel
                    StaEndLabel = Lb_Msg
                    Call StaEnd_LB_Ctrl("座標変換中", 500, In_Timer)
                    Try
                        M_form.IntStep = -100
                        xlapp.ScreenUpdating = False
                        Dim xlrng As Excel.Range, xlrng1 As Excel.Range
                        Dim XlInt As Excel.Interior
                        ' A shaded row is inserted above row 1; its A1 text says the sheet is set
                        ' aside and that deleting the row restores it, and focus moves to A2.
                        xlrng = XL_sht.Rows(1)
                        xlrng.Insert(Excel.XlDirection.xlDown)
                        xlrng1 = CType(XL_sht.Rows(1), Excel.Range)
                        XlInt = xlrng1.Interior
                        XlInt.ColorIndex = 40
                        XlInt.Pattern = Excel.XlPattern.xlPatternSolid
                        XlInt.PatternColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                        Dim Xlrng00 As Excel.Range = XL_sht.Cells(1, 1)
                        Dim Xlrng01 As Excel.Range = XL_sht.Cells(2, 1)
                        Xlrng00.Value = "同一測点名の座標変換ｼｰﾄがあるため、ﾃﾞｰﾀｼｰﾄから退避中です。" & "(復帰させるには、この行を削除してください。)"
                        Xlrng00.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Xlrng01.Select()
                        DeleTimerON = AddressOf Idx_Make_Timer_ON
                        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
                        ' The index is re-read with Operation.CHG after the insert, so it sees the
                        ' sheet with its new top row.
                        Call DAO関係.XLS_shtidex_read(DeleTimerON, DeleTimerOFF, xlapp, XL_sht.Index, Operation.CHG)
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(Xlrng01)
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(Xlrng00)
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(XlInt)
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(xlrng1)
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(xlrng)
                        Call Out_KDT_Xls_Sheet(xlapp, Tmp_Data_xyz)
                        Public_Timer_Msg.Label = Lb_Msg
                        Call DAO関係.XLS_idx_add(DeleTimerON, DeleTimerOFF, xlapp)
                    Finally
                        ' Runs even if writing fails: re-enables Excel events, disposes the timer,
                        ' clears Lb_Msg and restores the original status label.
                        ExlEvnt_ONF(True)
                        In_Timer.Dispose() : In_Timer = Nothing
                        Lb_Msg.Text = ""
                        Lb_Msg.Visible = False
                        StaEndLabel = StaEnd_LabelHold
                    End Try
                End If
            Else
                Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません。OK?", 0)
            End If
            ' Skipped when an exception reaches the Catch below, so the form then stays open.
            Call 座標変換終了処理()
        Catch ex As Exception
            Msg_Box(Lb_Msg, ex.Message & " Bt_変換_Click", 1)

        Finally
            ' The worksheet from ActiveSheet is released in every case, including after an
            ' exception.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(XL_sht)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the message unless xlHld is -100 or a timed message in Public_Timer_Msg is still
    ''' showing.
    ''' </summary>
    Friend Sub Lb_Msg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        If runapp.xlHld = -100 Then Exit Sub
        If Public_Timer_Msg.Msg <> "" Then Exit Sub
        Lb_Msg.Visible = False
    End Sub
#End Region
End Class
