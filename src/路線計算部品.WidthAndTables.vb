' Maps station and width data onto arrays of Point3D survey points, and turns those arrays into
' 2-D object arrays for an Excel sheet. KSten_Pla resolves each width point's station, either from
' a LineData point whose ctl matches the station text or through DspSokt_Set. WPla_Line fills in
' widths between width-bearing points by linear interpolation along the chainage, reading widths
' through Get_WN. Make_Out_Table and Make_Out_Table_WN build the output tables; the second merges
' points of equal chainage into one row. Chainage is computed throughout as Sokt(0) * StenLen +
' Sokt(1).
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic


Partial Module 路線計算部品
    ''' <summary>
    ''' Updates WData in place. When StenLen_Get reports NG for a point's sten text, that text is
    ''' treated as a control name and looked up in LineData; otherwise DspSokt_Set places the point
    ''' using LineData and BKSok.
    ''' </summary>
    Public Sub KSten_Pla(ByVal LineData() As Point3D, ByRef WData() As Point3D, ByVal StenLen As Double, ByVal BKSok() As Point3D)
        'LineDataにある左右勾配を持っているデータをWDataに適応させる

        Dim i, j As Integer
        Dim ope As Operation

        ' This check sits before the Try, so an empty or Nothing WData throws to the caller
        ' instead of reaching the message box.
        If WData(0).Sokt Is Nothing Then Exit Sub
        Try
            For i = 0 To WData.Length - 1
                'Stenの地図名が無い時
                StenLen_Get(WData(i).sten, 1.0#, 初期設定.Operation.ALL, ope)
                ' NG means the sten text did not resolve as a station. It is then matched against
                ' LineData control names, and when nothing matches the point stays unchanged.
                If ope = 初期設定.Operation.NG Then
                    'Labelの地図名を検索、
                    'コントロールの地図名＝名前の地図名があった時
                    '地図名、測点、が書き込まれる
                    '測点間は，どこか
                    For j = 0 To LineData.Length - 1
                        If LineData(j).ctl = WData(i).sten Then
                            WData(i).ctl = WData(i).sten
                            WData(i).Sokt(0) = LineData(j).Sokt(0)
                            WData(i).Sokt(1) = LineData(j).Sokt(1)
                            ' Rebuilds the station text from the chainage; for example Sokt (3,
                            ' 12.5) with StenLen 20 gives 72.5. Only the first matching LineData
                            ' point is used.
                            WData(i).sten = LenSten_Get((LineData(j).Sokt(0) * StenLen) + LineData(j).Sokt(1), StenLen)
                            WData(i).DsPSokt(0) = LineData(j).DsPSokt(0)
                            WData(i).DsPSokt(1) = LineData(j).DsPSokt(1)
                            Exit For
                        End If
                    Next
                Else
                    'Stenの地図名がある時
                    DspSokt_Set(LineData, WData(i), StenLen, BKSok)

                End If
            Next
        Catch ex As Exception
            ' Any exception ends the whole loop, so points after the failing one are left
            ' unprocessed.
            MsgBox(ex.Message & " KSten_Pla")
        End Try
    End Sub

    ''' <summary>
    ''' WID_Set gives, for each of four width columns, the InData indices that carry that column's
    ''' width. Each consecutive pair of indices forms a span whose intermediate points get
    ''' interpolated widths in two passes.
    ''' </summary>
    Public Sub WPla_Line(ByVal WLine() As Point3D, ByRef InData() As Point3D, ByVal StenLen As Double)
        Dim Ptw As String()
        Dim i, cnt As Integer
        Dim WID_Tbl As Integer()()
        Dim j, k2, I2 As Integer
        Dim Ed_SokD As Double
        Dim WID_Tbl2 As Integer()()

        Dim intmp As Point3D()
        Dim llflg As Boolean
        Dim St_sok, m1, ed_sok, m2 As Double
        Dim sflg As 定数
        Dim cha_sok, ln As Double
        Dim ii, jj As Integer

        If InData Is Nothing Or WLine Is Nothing Then Exit Sub

        Try
            WID_Tbl = RouteCalculation.WID_Set(WLine, InData)
            ' i selects both the WID_Tbl row and the field of the Get_WN array. A row needs at
            ' least two indices to form a span.
            For i = 0 To 3
                'Lineの幅員情報を１つずつ取り出し

                If Not WID_Tbl(i) Is Nothing AndAlso WID_Tbl(i).Length > 1 Then


                    cnt = WID_Tbl(i).Length

                    For j = 1 To cnt - 1
                        'Lineの幅員番号とPloy幅員番号を比較、一致すると、
                        'Ploy内の幅員測点を求める Line_IOの区間間隔を取り出す。
                        '取り出された冨成分に幅員計算を行う。

                        'WID_Tblに格納されている幅員と同じPoly幅員をもつ幅員測点を探し出す。
                        St_sok = InData(WID_Tbl(i)(j - 1)).Sokt(0) * StenLen + InData(WID_Tbl(i)(j - 1)).Sokt(1)

                        ed_sok = (InData(WID_Tbl(i)(j)).Sokt(0) * StenLen + InData(WID_Tbl(i)(j)).Sokt(1))
                        ln = ed_sok - St_sok
                        Get_WN(InData(WID_Tbl(i)(j - 1)), Ptw)
                        ' Ptw(i) is text converted implicitly to Double, which Option Strict Off
                        ' allows.
                        m1 = Ptw(i)
                        Get_WN(InData(WID_Tbl(i)(j)), Ptw)
                        m2 = Ptw(i)
                        ' Width change per unit chainage over the span; for example widths 3.0 and
                        ' 3.5 at chainages 100 and 140 give 0.5 / 40 = 0.0125.
                        cha_sok = (m2 - m1) / ln
                        Ed_SokD = 0.0#

                        k2 = 0

                        ' The outer array has room for every InData point, which covers the span's
                        ' ends and all points between. ReDim Preserve trims it once the anchors
                        ' are known.
                        ReDim WID_Tbl2(InData.Length - 1)

                        ReDim WID_Tbl2(k2)(1)
                        WID_Tbl2(k2)(0) = WID_Tbl(i)(j - 1)
                        ' Each entry holds an InData index in column 0 and 9 or -9 in column 1.
                        ' The span start is always entered with 9.
                        WID_Tbl2(k2)(1) = 9
                        k2 += 1
                        ' llflg records whether a 線形測点 point has been met yet in this span,
                        ' starting with the span start itself.
                        If PatJudgeWriter(InData(WID_Tbl(i)(j - 1)), LineCurveFlag.線形測点, 0) Then
                            llflg = True
                        Else
                            llflg = False
                        End If
                        ' First pass: only 線形測点 points strictly inside the span get a width here,
                        ' and each is recorded as an anchor for the second pass.
                        For I2 = WID_Tbl(i)(j - 1) + 1 To WID_Tbl(i)(j) - 1
                            If PatJudgeWriter(InData(I2), LineCurveFlag.線形測点, 0) Then
                                ReDim WID_Tbl2(k2)(1)
                                WID_Tbl2(k2)(0) = I2
                                ' The first such point after a non-線形測点 start takes its own
                                ' chainage offset from the start. Later ones add
                                ' InData(I2).Data(3) to the running offset rather than using their
                                ' own chainage.
                                If Not llflg Then
                                    llflg = True
                                    Ed_SokD = (InData(I2).Sokt(0) * StenLen + InData(I2).Sokt(1) - St_sok)
                                    WID_Tbl2(k2)(1) = -9
                                Else
                                    Ed_SokD += InData(I2).Data(3)
                                    WID_Tbl2(k2)(1) = 9
                                End If
                                ' Width is m1 plus gradient times offset; with gradient 0.0125 and
                                ' offset 20 that is 3.0 + 0.25 = 3.25.
                                RouteCalculation.WN_Set(InData(I2), i, m1 + (cha_sok * Ed_SokD))

                                k2 += 1
                            End If
                        Next

                        ReDim WID_Tbl2(k2)(1)

                        WID_Tbl2(k2)(0) = WID_Tbl(i)(j)
                        ' The span end closes the anchor list, marked 9 when it is a 線形測点 point
                        ' and -9 otherwise.
                        If PatJudgeWriter(InData(WID_Tbl(i)(j)), LineCurveFlag.線形測点, 0) Then
                            WID_Tbl2(k2)(1) = 9
                        Else
                            WID_Tbl2(k2)(1) = -9
                        End If


                        'WID_Tblに格納されている幅員と同じPoly幅員をもつ幅員測点を探し出す。
                        ReDim Preserve WID_Tbl2(k2)
                        ' Second pass: between each pair of adjacent anchors, every remaining
                        ' point gets a width interpolated on its own chainage from the widths
                        ' re-read at the two anchors.
                        For ii = 1 To WID_Tbl2.Length - 1
                            St_sok = InData(WID_Tbl2(ii - 1)(0)).Sokt(0) * StenLen + InData(WID_Tbl2(ii - 1)(0)).Sokt(1)

                            ed_sok = InData(WID_Tbl2(ii)(0)).Sokt(0) * StenLen + InData(WID_Tbl2(ii)(0)).Sokt(1)
                            ln = ed_sok - St_sok
                            Get_WN(InData(WID_Tbl2(ii - 1)(0)), Ptw)
                            ' Double.Parse needs the text at index i to be a number; otherwise the
                            ' exception ends the whole method through the Catch.
                            m1 = Double.Parse(Ptw(i))
                            Get_WN(InData(WID_Tbl2(ii)(0)), Ptw)
                            m2 = Double.Parse(Ptw(i))
                            cha_sok = (m2 - m1) / ln
                            Ed_SokD = 0.0#

                            sflg = RouteCalculation.Clo_Jg(InData, WID_Tbl2(ii - 1)(0), WID_Tbl2(ii)(0))
                            ' Only points strictly between the anchors are set, so the anchors
                            ' keep the widths they already had.
                            For jj = WID_Tbl2(ii - 1)(0) + 1 To WID_Tbl2(ii)(0) - 1
                                Ed_SokD = (InData(jj).Sokt(0) * StenLen + InData(jj).Sokt(1)) - St_sok
                                RouteCalculation.WN_Set(InData(jj), i, m1 + (cha_sok * Ed_SokD))
                            Next

                        Next
                    Next
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message & " WPla_Line")
        End Try

    End Sub

    ''' <summary>
    ''' Copies the four comma-separated fields of the last NSok entry with exactly four fields into
    ''' WNTbl and returns True. WNTbl is always reallocated, so with no such entry it holds four
    ''' Nothing values and the result is False.
    ''' </summary>
    Public Function Get_WN(ByVal InData As Point3D, ByRef WNTbl As String()) As Boolean
        Dim retflg As Boolean = False
        ReDim WNTbl(3)
        Dim i, st_wid As Integer
        Dim ptw As String()

        Try
            If Not InData.NSok Is Nothing Then
                '測点に幅員があった時
                'ptwの幅員データ形が  左,左測点,中心幅員,右,右測点
                st_wid = InData.NSok.Length
                ptw = Nothing
                For i = 0 To st_wid - 1
                    ' Entries are read in order only up to the first Nothing entry.
                    If InData.NSok(i) Is Nothing Then Exit For
                    ptw = InData.NSok(i).Split(","c)
                    ' Entries with any other field count are skipped, and a later four-field entry
                    ' overwrites an earlier one.
                    If ptw.Length = 4 Then
                        '幅員入力部分
                        WNTbl(0) = ptw(0)
                        WNTbl(1) = ptw(1)
                        WNTbl(2) = ptw(2)
                        WNTbl(3) = ptw(3)


                        retflg = True
                    End If

                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " Get_WN")
        End Try
        Return retflg

    End Function

    ''' <summary>
    ''' Builds an n×5 array of station text, x, y, z and optionally ctl, one row per point. On an
    ''' exception it shows a message and returns Nothing.
    ''' </summary>
    Public Function Make_Out_Table(ByVal inXYZ() As Point3D, ByVal AddFlg As Operation, ByVal xlapp As Excel.Application, ByVal Pat As String) As System.Array
        Dim objdata(,), objdata2(,) As Object
        Dim l, i As Integer
        Try
            ReDim objdata2(inXYZ.Length - 1, 4)
            For i = 0 To inXYZ.Length - 1
                '表作成のモード分け
                With inXYZ(i)
                    ' The leading apostrophe makes Excel keep the station as text instead of
                    ' converting it.
                    objdata2(i, 0) = "'" & .sten
                    objdata2(i, 1) = .x
                    objdata2(i, 2) = .y
                    objdata2(i, 3) = .z
                    ' Pat "0" and "1" both put a non-empty ctl in column 4; "2" or any other value
                    ' leaves it empty.
                    Select Case Pat
                        Case "0"
                            If .ctl <> "" Then
                                objdata2(i, 4) = .ctl
                            End If
                        Case "1"
                            If .ctl <> "" Then
                                objdata2(i, 4) = .ctl
                            End If

                        Case "2"
                    End Select
                End With
            Next

            l = inXYZ.Length

            ' The returned array is an element-by-element copy of objdata2 with the same shape.
            ReDim objdata(l - 1, 4)
            For i = 0 To l - 1
                objdata(i, 0) = objdata2(i, 0)
                objdata(i, 1) = objdata2(i, 1)
                objdata(i, 2) = objdata2(i, 2)
                objdata(i, 3) = objdata2(i, 3)
                objdata(i, 4) = objdata2(i, 4)
            Next
            Return objdata
        Catch ex As Exception
            MsgBox(ex.Message & " Make_Out_Table")
        End Try

    End Function

    ''' <summary>
    ''' Produces two header rows, then one row per chainage with the centre elevation and, for each
    ''' side, width, slope and edge elevation. Rows are packed from row 2, and unused rows at the
    ''' end stay Nothing.
    ''' </summary>
    Public Function Make_Out_Table_WN(ByVal inXYZ() As Point3D, ByVal xlapp As Excel.Application, ByVal StenLen As Double, ByVal Pat As String) As System.Array
        Dim Lcnt As Integer = 0
        Dim objdata(,) As Object 'Excel.Range
        Dim i, A As Integer
        Dim j, k, lflg As Integer
        Dim OutXYZ As Point3D()
        Dim Set_JOGA As Boolean
        Dim kyori As Double

        Try
            ' Two header rows plus one row per input point, the most rows the loop can produce.
            ReDim objdata(inXYZ.Length + 1, 7)

            j = 0

            objdata(0, 0) = "測点"
            objdata(0, 1) = "標高"
            objdata(0, 2) = "左"
            objdata(0, 5) = "右"
            objdata(1, 2) = "幅"
            objdata(1, 3) = "勾配"
            objdata(1, 4) = "標高"
            objdata(1, 5) = "幅"
            objdata(1, 6) = "勾配"
            objdata(1, 7) = "標高"
            j += 2

            ReDim OutXYZ(2)
            For i = 0 To inXYZ.Length - 1
                '幅員データを見て測点一致
                k = i
                Set_JOGA = False
                ' Consumes the run of consecutive points whose chainage exactly equals that of
                ' inXYZ(i), so points must be in chainage order for grouping.
                While inXYZ(i).Sokt(0) * StenLen + inXYZ(i).Sokt(1) = inXYZ(k).Sokt(0) * StenLen + inXYZ(k).Sokt(1)
                    A = 0
                    lflg = 0

                    ' The codes left in A and lflg decide the point's role: neither above 1 marks
                    ' the centre point, A = 2 the left edge and A = 3 the right edge.
                    PatJudgeWriter(inXYZ(k), LineCurveFlag.幅員測点, A)
                    PatJudgeWriter(inXYZ(k), LineCurveFlag.任意測点, lflg)


                    If A > 1 Or lflg > 1 Then

                    Else
                        Set_JOGA = True

                        OutXYZ(0) = inXYZ(k)

                        objdata(Lcnt + j, 0) = "'" & DspSten_Get_From_DspSokt(inXYZ(k), Pat, LineCurveFlag.Cent)

                        objdata(Lcnt + j, 1) = inXYZ(k).z

                    End If

                    Select Case A
                        Case 2
                            Set_JOGA = True
                            OutXYZ(1) = inXYZ(k)
                            '幅員判定部分,　
                            ReDim OutXYZ(1).NSok(0)

                            objdata(Lcnt + j, 4) = inXYZ(k).z
                        Case 3

                            Set_JOGA = True
                            OutXYZ(2) = inXYZ(k)
                            '幅員判定部分,　
                            ReDim OutXYZ(2).NSok(0)
                            objdata(Lcnt + j, 7) = inXYZ(k).z
                    End Select
                    k += 1
                    If k = inXYZ.Length Then Exit While
                End While
                ' Moves i to the group's last point so that Next continues at the first point of
                ' the next group.
                i = k - 1
                ' A side is written only when its point was found in this group. For example a
                ' drop of 0.1 over a width of 3.5 gives a slope of about -0.0286; widths below
                ' CadParameters.精度 get slope 0 instead of a division.
                If OutXYZ(1).Sokt Is Nothing = False Then
                    objdata(Lcnt + j, 2) = cal_lng(OutXYZ(0), OutXYZ(1), False)
                    kyori = cal_lng(OutXYZ(0), OutXYZ(1), False)
                    If kyori < CadParameters.精度 Then
                        objdata(Lcnt + j, 3) = 0
                    Else
                        objdata(Lcnt + j, 3) = (OutXYZ(1).z - OutXYZ(0).z) / kyori
                    End If
                End If
                If OutXYZ(2).Sokt Is Nothing = False Then
                    objdata(Lcnt + j, 5) = cal_lng(OutXYZ(0), OutXYZ(2), False)
                    kyori = cal_lng(OutXYZ(0), OutXYZ(2), False)
                    If kyori < CadParameters.精度 Then
                        objdata(Lcnt + j, 6) = 0
                    Else
                        objdata(Lcnt + j, 6) = (OutXYZ(2).z - OutXYZ(0).z) / kyori
                    End If
                End If

                ' Clearing the slots stops a side point of one group from being reused in the
                ' next.
                OutXYZ(0) = Nothing
                OutXYZ(1) = Nothing
                OutXYZ(2) = Nothing
                ' The row index advances only when the group produced a centre or edge point, so
                ' other groups leave no blank row.
                If Set_JOGA Then Lcnt += 1
            Next

            '最後の処理
            Return objdata

        Catch ex As Exception
            MsgBox(ex.Message & " Make_Out_Table_WN")
        End Try
    End Function
End Module
