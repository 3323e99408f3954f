''' <summary>
''' Refreshes the picked-point display on two output forms and turns a chain of picked points into
''' profile or cross-section data for a CAD drawing or a spreadsheet. Every routine takes a jagged
''' array of Point3D in which each outer entry is a list of candidate points, and the ctrl0 of that
''' list's first element selects the candidate that is used. The two refresh routines fill up to
''' four combo and label slots, counting back from a given index, and ReQ_CBox_JG maps a slot number
''' back to a data index. The writer routines build a flat array from the chosen points and hand it
''' to CAD部品 or to the Excel helpers. Each routine except ReQ_CBox_JG catches runtime errors and
''' shows a message box naming itself.
''' </summary>
Module 縦断出力部品
    ''**************************************************************************************
    ''    機能      :断面出力フォームのデータを再表示する
    ''
    ''    返り値    :なし
    ''**************************************************************************************
    Public Sub Dsp_FmDt_Fresh_D(ByVal Jyu_Form As 断面出力,
                                ByVal H_GetP()() As 初期設定.Point3D,
                                ByVal Index As Integer)
        ' Any runtime error jumps to L0 and shows the message box, for example Index beyond H_GetP
        ' or a ctrl0 outside its candidate list. Slots filled before the error keep their new
        ' values.
        On Error GoTo L0

        Dim Pntidx As Integer
        Dim IdxN As Integer
        Dim i As Integer
        Dim wtrs0 As String
        Dim CBoxP As ComboBox
        Dim LBoxP_x As New Label
        Dim LBoxP_y As New Label
        Dim LBoxP_z As New Label

        CBoxP = New ComboBox
        wtrs0 = MakeFormatPattern(XlsSettings.桁数)

        ' Slots are filled from the highest down, and Index drops by one on each pass. With
        ' Index=5, slots 3, 2, 1 and 0 show entries 5, 4, 3 and 2. With Index=1, slots 1 and 0
        ' show entries 1 and 0, and slots 2 and 3 are left untouched. A negative Index runs no
        ' passes.
        For Pntidx = If(Index < 3, Index, 3) To 0 Step -1
            Select Case Pntidx
                Case 3
                    CBoxP = Jyu_Form.Cbox_P3
                    LBoxP_x = Jyu_Form.LB_P3_x
                    LBoxP_y = Jyu_Form.LB_P3_y
                    LBoxP_z = Jyu_Form.LB_P3_z

                Case 2
                    CBoxP = Jyu_Form.Cbox_P2
                    LBoxP_x = Jyu_Form.LB_P2_x
                    LBoxP_y = Jyu_Form.LB_P2_y
                    LBoxP_z = Jyu_Form.LB_P2_z

                Case 1
                    CBoxP = Jyu_Form.Cbox_P1
                    LBoxP_x = Jyu_Form.LB_P1_x
                    LBoxP_y = Jyu_Form.LB_P1_y
                    LBoxP_z = Jyu_Form.LB_P1_z

                Case 0
                    CBoxP = Jyu_Form.Cbox_P0
                    LBoxP_x = Jyu_Form.LB_P0_x
                    LBoxP_y = Jyu_Form.LB_P0_y
                    LBoxP_z = Jyu_Form.LB_P0_z
            End Select
            ' The labels show the coordinates of the candidate picked by ctrl0, formatted with the
            ' pattern built from XlsSettings.桁数.
            LBoxP_x.Text = Format(H_GetP(Index)(H_GetP(Index)(0).ctrl0).x, wtrs0)
            LBoxP_y.Text = Format(H_GetP(Index)(H_GetP(Index)(0).ctrl0).y, wtrs0)
            LBoxP_z.Text = Format(H_GetP(Index)(H_GetP(Index)(0).ctrl0).z, wtrs0)

            ' The item list is rebuilt from the candidate names, and the combo is enabled only
            ' when there is more than one candidate to choose from.
            CBoxP.Items.Clear()
            IdxN = H_GetP(Index).Length
            If IdxN > 1 Then
                CBoxP.Enabled = True
            Else
                CBoxP.Enabled = False
            End If

            For i = 0 To IdxN - 1
                CBoxP.Items.Add(H_GetP(Index)(i).sten)
            Next

            ' SelectedIndex is set after the items are added so that ctrl0 falls inside the list.
            ' A ctrl0 that is out of range raises an error and goes to L0.
            CBoxP.SelectedIndex = H_GetP(Index)(0).ctrl0
            CBoxP.Refresh()
            Index -= 1

        Next
        Exit Sub
L0:
        MsgBox("Error Dsp_FmDt_Fresh_D(縦断出力部品)")
    End Sub
    ''**************************************************************************************
    ''    機能      :縦断計算出力フォームのデータを再表示する
    ''
    ''    返り値    :なし
    ''**************************************************************************************
    Public Sub Dsp_FmDt_Fresh(ByVal Jyu_Form As 縦断出力,
                              ByVal H_GetP()() As 初期設定.Point3D,
                              ByVal Index As Integer)
        ' The steps are identical to Dsp_FmDt_Fresh_D apart from the form type and the message
        ' text, so a change to one body is not reflected in the other.
        On Error GoTo L0

        Dim Pntidx As Integer
        Dim IdxN As Integer
        Dim i As Integer
        Dim wtrs0 As String
        Dim CBoxP As ComboBox
        Dim LBoxP_x As New Label
        Dim LBoxP_y As New Label
        Dim LBoxP_z As New Label

        CBoxP = New ComboBox
        wtrs0 = MakeFormatPattern(XlsSettings.桁数)

        For Pntidx = If(Index < 3, Index, 3) To 0 Step -1
            Select Case Pntidx
                Case 3
                    CBoxP = Jyu_Form.Cbox_P3
                    LBoxP_x = Jyu_Form.LB_P3_x
                    LBoxP_y = Jyu_Form.LB_P3_y
                    LBoxP_z = Jyu_Form.LB_P3_z

                Case 2
                    CBoxP = Jyu_Form.Cbox_P2
                    LBoxP_x = Jyu_Form.LB_P2_x
                    LBoxP_y = Jyu_Form.LB_P2_y
                    LBoxP_z = Jyu_Form.LB_P2_z

                Case 1
                    CBoxP = Jyu_Form.Cbox_P1
                    LBoxP_x = Jyu_Form.LB_P1_x
                    LBoxP_y = Jyu_Form.LB_P1_y
                    LBoxP_z = Jyu_Form.LB_P1_z

                Case 0
                    CBoxP = Jyu_Form.Cbox_P0
                    LBoxP_x = Jyu_Form.LB_P0_x
                    LBoxP_y = Jyu_Form.LB_P0_y
                    LBoxP_z = Jyu_Form.LB_P0_z
            End Select
            LBoxP_x.Text = Format(H_GetP(Index)(H_GetP(Index)(0).ctrl0).x, wtrs0)
            LBoxP_y.Text = Format(H_GetP(Index)(H_GetP(Index)(0).ctrl0).y, wtrs0)
            LBoxP_z.Text = Format(H_GetP(Index)(H_GetP(Index)(0).ctrl0).z, wtrs0)

            CBoxP.Items.Clear()
            IdxN = H_GetP(Index).Length
            If IdxN > 1 Then
                CBoxP.Enabled = True
            Else
                CBoxP.Enabled = False
            End If

            For i = 0 To IdxN - 1
                CBoxP.Items.Add(H_GetP(Index)(i).sten)
            Next

            CBoxP.SelectedIndex = H_GetP(Index)(0).ctrl0
            CBoxP.Refresh()
            Index -= 1

        Next
        Exit Sub
L0:
        MsgBox("Error Dsp_FmDt_Fresh(縦断出力部品)")
    End Sub

    ''' <summary>
    ''' Returns DspDtIdx(0)+CBoxNo when the span DspDtIdx(1)-DspDtIdx(0) reaches that slot, and -9
    ''' otherwise. With {2,5}, slots 0 to 3 give 2 to 5, the same mapping Dsp_FmDt_Fresh uses with
    ''' Index 5. With {4,6}, slot 3 gives -9. Slot 0 is never checked, and a CBoxNo outside 0 to 3
    ''' returns 0.
    ''' </summary>
    Public Function ReQ_CBox_JG(ByVal CBoxNo As Integer, ByVal DspDtIdx() As Integer) As Integer

        Dim Idx As Integer

        Select Case CBoxNo
            Case 0
                Idx = DspDtIdx(0)
            Case 1
                If DspDtIdx(1) - DspDtIdx(0) < 1 Then
                    Idx = -9
                Else
                    Idx = DspDtIdx(0) + 1
                End If

            Case 2
                If DspDtIdx(1) - DspDtIdx(0) < 2 Then
                    Idx = -9
                Else
                    Idx = DspDtIdx(0) + 2
                End If
            Case 3
                If DspDtIdx(1) - DspDtIdx(0) < 3 Then
                    Idx = -9
                Else
                    Idx = DspDtIdx(0) + 3
                End If
        End Select
        Return Idx
    End Function

    Public Sub Wrt_Jyu_DataP(ByVal cddoc As zwDrawCAD.Document,
                            ByVal H_GP()() As 初期設定.Point3D,
                            ByVal DPoint As zwDrawCAD.DPoint)
        On Error GoTo L0

        Dim HpN As Integer
        Dim i As Integer
        Dim T_H As Double
        Dim ST_EL As Double
        Dim T_HGP() As 初期設定.Point3D

        HpN = H_GP.Length
        ReDim T_HGP(HpN - 1)
        T_H = 0.0
        ' All heights are measured from this first chosen elevation. An empty H_GP fails here and
        ' ends in the message box.
        ST_EL = H_GP(0)(H_GP(0)(0).ctrl0).z
        For i = 0 To HpN - 1
            T_HGP(i) = H_GP(i)(H_GP(i)(0).ctrl0)

            ' The running distance adds r from each list's first element, not from the chosen
            ' candidate, so the first x is its own r. With r of 0, 10, 15 and z of 100, 102, 99, x
            ' becomes 0, 10, 25 and y becomes 0, 2, -1.
            T_HGP(i).x = H_GP(i)(0).r + T_H     ''累加距離
            T_H = T_HGP(i).x                    '' T_H  の更新

            T_HGP(i).y = H_GP(i)(H_GP(i)(0).ctrl0).z - ST_EL
            T_HGP(i).z = H_GP(i)(H_GP(i)(0).ctrl0).z
        Next

        ' The other fields of each row come from the chosen candidate, and CAD部品 draws the rows
        ' starting at DPoint.
        Call CAD部品.L_Wrt_Cur_PosP(cddoc, T_HGP, DPoint)

        Exit Sub
L0:
        MsgBox("Error Wrt_Jyu_DataP(縦断出力部品)")
    End Sub

    Public Sub Wrt_DMN_DataP(ByVal cddoc As zwDrawCAD.Document,
                              ByVal H_GP()() As 初期設定.Point3D,
                              ByVal DPoint As zwDrawCAD.DPoint)
        On Error GoTo L0

        Dim HpN As Integer
        Dim i As Integer
        Dim T_HGP() As 初期設定.Point3D
        Dim Theta As Double
        ' The angle comes from the chosen points of the first two entries. An H_GP with fewer than
        ' two entries raises an index error and goes to L0.
        Theta = 関数.cal_ang(H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0))

        HpN = H_GP.Length
        ReDim T_HGP(HpN - 1)
        For i = 0 To HpN - 1
            ' Each chosen point is placed relative to the first chosen point using Theta. The z
            ' that Cal_Zzrte returns becomes y, and z is reset to the point's own elevation, so
            ' the CAD routine receives a position paired with the elevation.
            T_HGP(i) = 関数.Cal_Zzrte(H_GP(0)(H_GP(0)(0).ctrl0), H_GP(i)(H_GP(i)(0).ctrl0), Theta)    ''Theta で計算した位置
            T_HGP(i).sten = H_GP(i)(H_GP(i)(0).ctrl0).sten
            T_HGP(i).y = T_HGP(i).z             ''z を y に入れ替え
            T_HGP(i).z = H_GP(i)(H_GP(i)(0).ctrl0).z    ''標高を z に設定

        Next

        Call CAD部品.LCM_Wrt_HGPP(cddoc, T_HGP, DPoint)

        Exit Sub
L0:
        MsgBox("Error Wrt_DMN_DataP(縦断出力部品)")
    End Sub

    ''' <summary>
    ''' Writes the profile table to a new data sheet, one row per picked point from row 7. Each row
    ''' is the chosen point with "_J" added, x the running distance and y the height above the
    ''' first row as in Wrt_Jyu_DataP, z its elevation, swapped for 座標系 like
    ''' ConvertHorizontalToVertical.
    ''' </summary>
    Public Sub Out_J_Xls_Sheet(ByVal xlapp As Excel.Application,
                               ByVal H_GP()() As 初期設定.Point3D)
        On Error GoTo L0

        Dim HpN As Integer
        Dim i As Integer
        Dim T_H As Double
        Dim ST_EL As Double
        Dim T_HGP() As 初期設定.Point3D

        HpN = H_GP.Length
        ReDim T_HGP(HpN - 1)
        T_H = 0.0
        ST_EL = H_GP(0)(H_GP(0)(0).ctrl0).z
        For i = 0 To HpN - 1
            T_HGP(i) = H_GP(i)(H_GP(i)(0).ctrl0)
            T_HGP(i).sten = T_HGP(i).sten & "_J"
            T_HGP(i).x = H_GP(i)(0).r + T_H     ''累加距離
            T_H = T_HGP(i).x
            ' The distance and height are set before SwapXY runs, so any reordering for 座標系
            ' applies to the finished row.
            T_HGP(i).y = T_HGP(i).z - ST_EL
            T_HGP(i) = 関数.SwapXY(T_HGP(i), 初期設定.CadParameters.座標系)
        Next

        ' A new sheet is created before writing. Excel events are turned off only around the range
        ' write.
        ExlNewSheetMake(Nothing)
        ExcelParts.ExlKmK_Write(xlapp, -999)
        ExlEvnt_ONF(False)
        ExcelOperations.xl_Range_Write(xlapp, T_HGP)
        ExlEvnt_ONF(True)

        Exit Sub
L0:
        ' Events are turned back on in the error path as well, so a failed write does not leave
        ' Excel events disabled.
        ExlEvnt_ONF(True)
        MsgBox("Error Out_J_Xls_Sheet(縦断出力部品)")
    End Sub


End Module
