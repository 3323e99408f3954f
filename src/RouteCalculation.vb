''' <summary>
''' Provides the station checks, offset-point building, ordering and profile-distance helpers used
''' around a route alignment that is held as arrays of Point3D. Grid and combo-box checks turn
''' station names into a distance, mostly Sokt(0) * StenLen + Sokt(1) rounded to HMenKeta digits,
''' and compare those distances or the names themselves to refuse duplicates. Pla_NWSok_Data walks
''' the alignment and calls NW_Poi_Make, KaK_P_Make, Kak_WP_Make and sten_dtl_Set to insert left and
''' right offset points, naming corner triples with the suffixes "-1", "-0" and "-2"; Kak_P_Chk,
''' OudLine_Get and WL_Get later read those suffixes back. Line_Write_JG_Set and Line_Write_JG_Ver
''' write ctrl3 on every segment before Get_Cir_Line reads it to fill Vec, r and ctrl0, so ctrl3
''' must be set first. Each method catches its own exceptions, shows the message in a box and then
''' returns its default or partly built result.
''' </summary>
Module RouteCalculation
    ''*************************************
    ''   2017.02.09
    Public Function Get_Brake_Len(No As Integer, _
                             ByVal BKSok() As Point3D, _
                            ByVal StenLen As Double) As Double
        ' The break table is searched by number: the first entry whose sten parses to No supplies
        ' its x as the length, and StenLen is the fallback. For example, an entry with sten "3"
        ' and x 12.5 gives 12.5 for No = 3, while No = 4 finds nothing and returns StenLen.
        Try

            '****************************************
            '   変化点距離取得
            '****************************************
            If BKSok Is Nothing Then Return StenLen
            ' The entries are scanned in array order, so when two entries carry the same number,
            ' the earlier one wins.
            For i As Integer = 0 To BKSok.Length - 1
                If BKSok(i).sten IsNot Nothing Then
                    ' Integer.Parse throws on a non-numeric sten; the Catch then shows the message
                    ' and the function falls through to the default Double, 0, not to StenLen.
                    If Integer.Parse(BKSok(i).sten) = No Then
                        Return BKSok(i).x
                    End If
                End If
            Next

            ' This is reached both when no entry matches and when every entry has a Nothing sten.
            Return StenLen

        Catch ex As Exception
            MsgBox(ex.Message & " Get_Brake_Len")
        End Try
    End Function
    ''************************************************************
    ''  線形データグリッドビュー２測点同じ箇所時決定処理 : Mode2
    Public Function DGsameSok_Chk_SokLen_DG(ByVal DgView As DataGridView, _
                                            ByVal StenLen As Double, _
                             ByVal LineXYZ() As Point3D, ByRef ErrSten() As String) As Operation
        ' Each row is compared with every later row, and the first pair that resolves to the same
        ' location stops the scan with NG. The resolved array's element 0 must match exactly,
        ' while element 1 must match after rounding to HMenKeta digits.
        Dim MRet As Operation = Operation.OK
        Dim ErrStnS(1) As String

        Try
            ' The outer index stops at RowCount - 2 because the inner loop starts at i + 1, so the
            ' last row only ever appears as the second member of a pair.
            For i As Integer = 0 To DgView.RowCount - 2
                ' Comparing a VB String with Nothing treats Nothing as an empty string, so both
                ' empty and missing cells are skipped here.
                Dim SSten As String = DgView(0, i).Value
                Dim SSok() As Double = Nothing
                If SSten <> Nothing Then
                    ' A name that StenLen_Get_InDsp_Double cannot resolve gives Nothing, and that
                    ' row takes no part in the comparison.
                    SSok = StenLen_Get_InDsp_Double(LineXYZ, SSten)
                    If SSok Is Nothing Then Continue For
                    For j As Integer = i + 1 To DgView.RowCount - 1
                        Dim ESok() As Double = Nothing
                        Dim ESten As String = DgView(0, j).Value
                        If ESten <> Nothing Then
                            ESok = StenLen_Get_InDsp_Double(LineXYZ, ESten)
                            If ESok IsNot Nothing AndAlso SSok(0) = ESok(0) Then
                                ' Both values are rounded away from zero before comparing, so tiny
                                ' differences count as the same place. With HMenKeta of 3, for
                                ' example, 12.3456 and 12.3459 both become 12.346 and are reported
                                ' as duplicates.
                                If Math.Round(SSok(1), HMenKeta, _
                                    MidpointRounding.AwayFromZero) = Math.Round(ESok(1), HMenKeta, _
                                                MidpointRounding.AwayFromZero) Then
                                    ' ErrSten receives a fresh two-element array, earlier row
                                    ' first and later row second; it is only assigned when a
                                    ' duplicate is found.
                                    ErrStnS(0) = SSten
                                    ErrStnS(1) = ESten
                                    ErrSten = ErrStnS
                                    Return Operation.NG
                                End If
                            End If
                        End If
                    Next
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message & " DGsameSok_Chk_SokLen_DG")
        End Try

        ' OK is returned both when no duplicate exists and after an exception has been shown.
        Return MRet
    End Function
    ''************************************************************
    ''  線形データグリッドビュー編集時２測点同じ箇所時決定処理 : Mode2
    Public Function DGsameSok_Chk_SokLen(ByVal DgView As DataGridView, _
                             ByRef DGCbECtl As DataGridViewComboBoxEditingControl, _
                             ByVal StenLen As Double, _
                             ByVal LineXYZ() As Point3D, ByRef ErrSten() As String) As Operation
        Dim MRet As Operation = Operation.OK
        Dim ErrStnS(1) As String

        Try
            ' The row being edited is excluded by its index, so the typed value is never compared
            ' with its own stored cell.
            Dim CId As Integer = DgView.CurrentRow.Index
            ' The text currently shown in the combo editing control is checked, not the cell's
            ' stored value, so the check sees what the user is typing.
            Dim CSten As String = DGCbECtl.EditingControlFormattedValue

            ' An empty entry leaves the Try early and returns OK.
            If CSten = "" Then Exit Try

            Dim CSok() As Double = StenLen_Get_InDsp_Double(LineXYZ, CSten)

            ' A typed name that cannot be resolved gives NG at once, and ErrSten is left
            ' untouched.
            If CSok Is Nothing Then Return Operation.NG

            Dim TtSok() As Double
            Dim TtSten As String

            ' Unlike DGsameSok_Chk_SokLen_DG, every row including the last is visited, and
            ' unresolved rows are skipped by the Nothing test on the next lines.
            For j As Integer = 0 To DgView.RowCount - 1
                TtSten = DgView(0, j).Value
                TtSok = StenLen_Get_InDsp_Double(LineXYZ, TtSten)
                If TtSok Is Nothing = False Then
                    If j <> CId Then
                        If CSok(0) = TtSok(0) Then
                            If Math.Round(CSok(1), HMenKeta, _
                                MidpointRounding.AwayFromZero) = Math.Round(TtSok(1), HMenKeta, _
                                            MidpointRounding.AwayFromZero) Then
                                ' The error pair is ordered as the matching stored row first and
                                ' the typed name second, which is the reverse of the grid-wide
                                ' check.
                                ErrStnS(0) = TtSten
                                ErrStnS(1) = CSten
                                ErrSten = ErrStnS
                                Return Operation.NG
                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message & " DGsameSok_Chk_SokLen")
        End Try

        Return MRet
    End Function
    ''************************************************************
    ''  線形データグリッドビュー編集時同じ箇所時決定処理 : Mode2
    Public Function DGSameSok_Chk(ByVal DgView As DataGridView, _
                             ByRef DGCbECtl As DataGridViewComboBoxEditingControl) As Operation
        Dim MRet As Operation = Operation.OK
        Try

            ' Any other row whose first cell equals the typed text, ignoring case, gives NG; for
            ' example "no.5" typed against a stored "NO.5" is refused.
            Dim CId As Integer = DgView.CurrentRow.Index
            Dim CSten As String = DGCbECtl.EditingControlFormattedValue

            For j As Integer = 0 To DgView.RowCount - 1
                If j <> CId Then
                    ' The cell Value is an Object and is converted to a String for String.Compare;
                    ' the third argument True makes the comparison ignore case.
                    If String.Compare(CSten, _
                                    DgView(0, j).Value, True) = 0 Then
                        Return Operation.NG
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message & " DgSameSok_Chk")
        End Try
        Return MRet
    End Function
    ''************************************************************
    ''  線形データグリッドビュー２測点同じ箇所時決定処理
    Public Function DGSameSok_Chk_Line_DG(ByVal DgView As DataGridView) As Operation
        Dim MRet As Operation = Operation.OK

        Try
            Dim ChkSok, TtSok As String

            ' Every pair of rows is tested by name, ignoring case, and the first equal pair
            ' returns NG. Cells that are Nothing are skipped, but empty strings are compared, so
            ' two empty cells count as equal.
            For i As Integer = 0 To DgView.RowCount - 2
                ChkSok = DgView(0, i).Value
                If ChkSok IsNot Nothing Then
                    For j As Integer = i + 1 To DgView.RowCount - 1
                        TtSok = DgView(0, j).Value
                        If TtSok IsNot Nothing Then
                            If String.Compare(ChkSok, TtSok, True) = 0 Then
                                Return Operation.NG
                            End If
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message & " DGSameSok_Chk_Line_DG")
        End Try

        Return MRet
    End Function
    ''************************************************************
    ''  線形データグリッドビュー編集時同じ箇所時決定処理
    Public Function DGSameSok_Chk_Line(ByVal DgView As DataGridView, _
                                        ByVal chkSok As String) As Operation
        Dim MRet As Operation = Operation.OK

        Try

            ' A name that parses as a number is given the AddChr prefix so that it compares
            ' against stored names written with that prefix. For example "5" is compared as AddChr
            ' & "5". Non-numeric text throws inside the inner Try and is left unchanged.
            Try
                Dim TestVale As Double = Double.Parse(chkSok)
                chkSok = AddChr & chkSok
            Catch ex As Exception
            End Try
            ' The current row is skipped so the edited cell is not compared with itself.
            Dim CId As Integer = DgView.CurrentRow.Index

            For j As Integer = 0 To DgView.RowCount - 1
                If j <> CId Then
                    If String.Compare(chkSok, _
                                    DgView(0, j).Value, True) = 0 Then
                        Return Operation.NG
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message & " DGSameSok_Chk_Line")
        End Try
        Return MRet
    End Function
    ''***************************************************
    '   曲線編集のコンボボックスチェック	2012.12.18
    Public Function CbText_Chk(ByRef DGCbECtl As DataGridViewComboBoxEditingControl, _
                                cbc As DataGridViewComboBoxColumn) As Operation
        ' Mret starts as NG but is only returned after an exception; every normal path returns
        ' from inside the Try.
        Dim Mret As Operation = Operation.NG

        Try
            ''*************************************
            '  入力がない時ＯＫ
            If DGCbECtl.EditingControlFormattedValue = "" Then
                Return Operation.OK
            End If
            ''*************************************
            ''同じ文字がある時番号にする
            With cbc
                ' When the text matches an existing item, ignoring case, that item is selected so
                ' the cell keeps the item's exact spelling, and the input is accepted.
                For i As Integer = 0 To cbc.Items.Count - 1
                    If String.Compare(DGCbECtl.EditingControlFormattedValue, _
                                       .Items(i).ToString, True) = 0 Then
                        DGCbECtl.SelectedIndex = i
                        Return Operation.OK
                    End If
                Next
            End With
            ''***********************************************
            ''文字測点に変換出来る時可能に
            Dim Sok As Operation
            ' Only the status written into Sok is used here; the returned length is discarded, and
            ' 1 is passed in the StenLen position.
            StenLen_Get(DGCbECtl.EditingControlFormattedValue, _
                        1, _
                        Operation.ALL, _
                        Sok)
            If Sok = Operation.NG Then Return Operation.NG

            ' ADD tells the caller that the text is a valid station that is not yet in the item
            ' list.
            Return Operation.ADD
        Catch ex As Exception
            MsgBox(ex.Message & " CbText_Chk")
        End Try
        Return Mret
    End Function

    ''***************************************************************
    ''　幅員広がり設定　2017.01.18
    '''	<summary>
    '''	幅員広がり設定
    '''	</summary>
    '''	<param name="WLine">広がり有設定ウイング線形(ParamLine())</param>
    '''	<param name="InData">業務用線形１(LineXYZ())</param>
    '''	<returns>☆Integer()(,)  0=線形番号  1〜4=ウイング測点）</returns>
    '''	<remarks>
    '''	</remarks>
    Public Function WID_Set(ByVal WLine() As Point3D, _
                            ByRef InData() As Point3D) As Integer()()
        ' The result has four index lists, one for each wing field 0 to 3. Each list holds the
        ' InData positions of qualifying points whose wing field is non-empty. Only WLine's length
        ' is used: it caps how many qualifying points are examined.
        Dim MRet()() As Integer = Nothing
        Try
            ''*********************
            ''　宣言
            Dim InLen As Integer = InData.Length
            ' OutIntegra(3) declares four inner arrays, all Nothing at first; a field that never
            ' gets an entry stays Nothing in the result.
            Dim OutIntegra(3)() As Integer
            Dim InPSte() As String = Nothing
            Dim Len As Integer = WLine.Length
            Dim id As Integer = 0

            For i As Integer = 0 To InLen - 1
                ' Only points for which PatJudgeWriter(point, 1, 0) is True are examined, and
                ' Get_WN then fills the four-element InPSte read below.
                If PatJudgeWriter(InData(i), 1, 0) Then
                    '**************************************************
                    'Pathは線形：	WING設定が　W2, W3の時取得.
                    Get_WN(InData(i), InPSte)
                    For j As Integer = 0 To 3
                        If InPSte(j) <> "" Then
                            Try
                                ' While an inner array is still Nothing, reading its Length
                                ' throws; the Catch then allocates the first slot. Otherwise ReDim
                                ' Preserve grows the list by one.
                                ReDim Preserve OutIntegra(j)(OutIntegra(j).Length)
                            Catch ex As Exception
                                ReDim OutIntegra(j)(0)
                            End Try

                            ' The new last slot receives the InData index, so each list stays in
                            ' ascending index order.
                            OutIntegra(j)(OutIntegra(j).Length - 1) = i
                        End If
                    Next

                    ' id counts the qualifying points. With WLine of length 2, for example, the
                    ' scan stops right after the second qualifying point.
                    id += 1
                    If id < Len Then Continue For
                    Exit For
                End If
            Next

            MRet = OutIntegra

        Catch ex As Exception
            MsgBox(ex.Message & " WID_Set")
        End Try

        Return MRet
    End Function

    ''****************************************************
    ''　NSok文字列　WN設定
    Public Sub WN_Set(ByRef InData As Point3D, _
                      ByVal id As Integer, _
                      ByVal WN As Double)
        Try
            ' The value is rounded through RoundToDecimalPlaces to 3 places and stored as text in
            ' one comma-separated field.
            Dim S_WN As Double = RoundToDecimalPlaces(WN, 3)
            Dim ChkStr As String = S_WN.ToString

            Dim InPSte() As String = Nothing
            Dim i As Integer
            ' i is declared outside the loop because its value after the loop chooses the slot to
            ' write. It stops at the first entry that is Nothing or splits into exactly four
            ' fields.
            For i = 0 To InData.NSok.Length - 1

                ' Entries with any other field count, such as six-field records, are passed over
                ' and kept as they are.
                If InData.NSok(i) IsNot Nothing Then
                    InPSte = InData.NSok(i).Split(","c)
                    If InPSte.Length <> 4 Then Continue For
                Else
                    ' A Nothing entry is turned into the empty four-field record ",,," so the
                    ' single field can be written into it.
                    InData.NSok(i) = ",,,"
                    InPSte = InData.NSok(i).Split(","c)
                End If

                Exit For
            Next
            ' When the loop ran to the end without Exit For, i equals the length, and the array
            ' grows by one slot that holds an empty record.
            If i > InData.NSok.Length - 1 Then
                ReDim Preserve InData.NSok(i)

                InData.NSok(i) = ",,,"
                InPSte = InData.NSok(i).Split(","c)
            End If

            ' field id must be 0 to 3. For example, id 2 on an empty record gives ",,<value>,"
            ' where the value is the rounded WN.
            If InPSte.Length = 4 Then
                InPSte(id) = ChkStr
                InData.NSok(i) = InPSte(0) & "," & _
                                InPSte(1) & "," & _
                                InPSte(2) & "," & _
                                InPSte(3)
            End If

        Catch ex As Exception
            MsgBox(ex.Message & " WN_Set")
        End Try
    End Sub

    ''*************************************************************
    ''  曲線測点
    Public Function Clo_Jg(ByVal InData() As Point3D, _
                            ByVal StId As Integer, _
                            ByVal EdId As Integer) As 定数
        ' The direction change between two points is classified from the Data(0) and Data(1) of
        ' each point. A point with Data(1) > 0 is tagged "Ke" when Data(0) > 0 and "Ka" otherwise;
        ' Ka followed by Ke gives 順転, Ke followed by Ka gives 逆転, and anything else, including an
        ' untagged end, gives Free.
        Dim MRet As 定数 = 定数.Free
        Try

            Dim Stp, Edp As String
            Stp = "" : Edp = ""
            If InData(StId).Data(1) > 0 Then
                If InData(StId).Data(0) > 0 Then
                    Stp = "Ke"
                Else
                    Stp = "Ka"
                End If
            End If

            If InData(EdId).Data(1) > 0 Then
                If InData(EdId).Data(0) > 0 Then
                    Edp = "Ke"
                Else
                    Edp = "Ka"
                End If
            End If

            Select Case Stp & Edp
                Case "KaKe"
                    Return 定数.順転
                Case "KeKa"
                    Return 定数.逆転
            End Select

        Catch ex As Exception
            MsgBox(ex.Message & " Clo_Jg")
        End Try

        Return MRet
    End Function


    ''*********************************************************
    ''　NewWingライン作成
    Public Function Pla_NWSok_Data(ByVal InData() As Point3D) As Point3D()
        ' The result copies every input point and, after each point that has NSok records, appends
        ' the left and right offset points built from those records. At a qualifying corner each
        ' side gets three points (first offset, corner point, second offset) instead of one. The
        ' output array grows as needed and is trimmed to the used length at the end.
        Dim MRet() As Point3D = Nothing
        Dim ChkKind As Integer
        Try
            If InData Is Nothing Then Exit Try
            Dim Out_id As Integer
            Dim OutData() As Point3D = Nothing

            ' The first capacity is sized from the input count; for example 10 input points give
            ' (9 * 5) + 200 = 245 slots.
            ReDim OutData((InData.Length - 1) * 5 + 200)

            '  (入力ポインタ数-1)*5＋200　:5=L(3)+1+L(3)+1+R(5)	R=(4)+1
            '                              :200 = コントロールポイントの数（適当）
            Out_id = 0

            Dim mot_NSok() As String
            Dim WS() As Point3D
            Dim ang1, ang2 As Double
            Dim Prev_NSok() As String
            For i As Integer = 0 To InData.Length - 1

                Try
                    ' Each input point is copied first, so the offset points built from it follow
                    ' it in the output.
                    OutData(Out_id) = InData(i)

                    ' The array grows by 100 whenever fewer than 50 free slots remain, which
                    ' leaves room for the offset points written further down without per-write
                    ' checks.
                    If OutData.Length - Out_id < 50 Then
                        ReDim Preserve OutData(OutData.Length + 100)
                    End If
                Catch ex As Exception
                    ' If the copy ran past the end, the array is extended by exactly the one slot
                    ' needed and the copy is repeated.
                    ReDim Preserve OutData(Out_id)
                    OutData(Out_id) = InData(i)
                End Try

                Out_id += 1

                If InData(i).NSok Is Nothing = False Then

                    Dim _NsokIndex As Integer
                    ' _NsokIndex ends as the count of leading non-Nothing records; when none is
                    ' Nothing it equals the array length.
                    For _NsokIndex = 0 To InData(i).NSok.Length - 1
                        If InData(i).NSok(_NsokIndex) Is Nothing Then Exit For
                    Next

                    For j As Integer = 0 To _NsokIndex - 1

                        Dim _check As Boolean = False
                        ' _check marks a corner that needs the three-point treatment. Only
                        ' interior points qualify, because i - 1 and i + 1 are read. The point
                        ' must also have ctrl0 and Vec both -999 and must pass Dele_Pat_Data_Chk.
                        ' The test does not depend on j, so the same answer is recomputed for each
                        ' record.
                        If i > 0 AndAlso i < InData.Length - 1 AndAlso
                            InData(i).ctrl0 = -999 AndAlso
                            InData(i).Vec = -999 AndAlso
                            Dele_Pat_Data_Chk(InData(i), LineCurveFlag.線形測点, ChkKind) Then

                            ' The previous and current point are sent as a two-point segment to
                            ' Line_Write_JG_Set, and the ctrl3 that comes back for the second
                            ' point decides whether the bend is examined.
                            ReDim WS(1)
                            WS(0) = InData(i - 1)
                            WS(1) = InData(i)
                            WS = Line_Write_JG_Set(WS)

                            If WS(1).ctrl3 = 50 Then
                                ang1 = cal_ang(InData(i - 1), InData(i))
                                ang2 = cal_ang(InData(i), InData(i + 1))
                                ' IEEERemainder folds the difference of the two bearings into -π
                                ' to π, so a turn across the zero direction is measured the short
                                ' way. For example, bearings 0.1 and 0.3 give 0.2, which is
                                ' compared with ten times CadParameters.精度.
                                If Math.Abs(Math.IEEERemainder(ang1 - ang2, 2 * Math.PI)) > CadParameters.精度 * 10 Then
                                    _check = True
                                End If
                            End If
                        End If

                        mot_NSok = InData(i).NSok(j).Split(","c)
                        ' A six-field record holds both sides (left in fields 0 to 2, right in 3
                        ' to 5) and uses the last record as its four-field width data. A
                        ' four-field record holds width data only (left in 0 and 1, right in 2 and
                        ' 3). Any other length repeats the input point.
                        Select Case mot_NSok.Length
                            Case 6
                                ' The last non-Nothing record is taken as the width data; when it
                                ' does not have four fields it is replaced by Nothing, and
                                ' NW_Poi_Make's inner Try then ignores the width terms.
                                Prev_NSok = InData(i).NSok(_NsokIndex - 1).Split(","c)
                                If Prev_NSok.Length <> 4 Then Prev_NSok = Nothing

                                'Lの処理
                                If mot_NSok(0) <> "" Then
#Region "WＰ作成"
                                    ' The first offset point on the left uses the point's
                                    ' direction from Data(0) or Vec.
                                    OutData(Out_id) = NW_Poi_Make(InData(i), _
                                                                  mot_NSok, Prev_NSok, _
                                                                  LineCurveFlag.L, _
                                                                  False)

                                    Out_id += 1
#End Region

                                    ' At a corner, the second offset (KakFlg True, taking
                                    ' direction from Data(1) when Vec is -999) is written one slot
                                    ' ahead. The corner point is then built into the slot between
                                    ' it and the first offset.
                                    If _check = True Then  '// カーブ用

                                        OutData(Out_id + 1) = NW_Poi_Make(InData(i), _
                                                                          mot_NSok, Prev_NSok, _
                                                                          LineCurveFlag.L, _
                                                                          True)
                                        ' KaK_P_Make places the corner point from the input point
                                        ' and the two offset points around it, so both offsets
                                        ' must be in place before this call.
                                        OutData(Out_id) = _
                                            KaK_P_Make(InData(i), _
                                                       OutData(Out_id - 1), _
                                                       OutData(Out_id + 1), _
                                                       LineCurveFlag.L)
                                        ' sten_dtl_Set renames the triple around Out_id to name-1,
                                        ' name-0 and name-2. For example, with the first offset at
                                        ' slot 10, the corner goes to 11, the second offset to 12,
                                        ' and Out_id moves on to 13.
                                        sten_dtl_Set(OutData, Out_id)
                                        Out_id += 2
                                    End If

                                End If

                                'Rの処理
                                If mot_NSok(3) <> "" Then
#Region "WＰ作成"
                                    ' The right side repeats the left-side steps with
                                    ' LineCurveFlag.R, so a record with both sides adds up to six
                                    ' points at a corner.
                                    OutData(Out_id) = NW_Poi_Make(InData(i), _
                                                                  mot_NSok, Prev_NSok, _
                                                                  LineCurveFlag.R, _
                                                                  False)
                                    Out_id += 1
#End Region

                                    If _check = True Then  '// カーブ用

                                        OutData(Out_id + 1) = NW_Poi_Make(InData(i), _
                                                                          mot_NSok, Prev_NSok, _
                                                                          LineCurveFlag.R, _
                                                                          True)
                                        OutData(Out_id) = _
                                            KaK_P_Make(InData(i), _
                                                       OutData(Out_id - 1), _
                                                       OutData(Out_id + 1), _
                                                       LineCurveFlag.R)
                                        sten_dtl_Set(OutData, Out_id)
                                        Out_id += 2
                                    End If

                                End If
                            Case 4
                                If mot_NSok(0) <> "" Then
#Region "WＰ作成"
                                    ' Here the width record itself is passed as WN and NSok is
                                    ' Nothing, which makes NW_Poi_Make take both offset and height
                                    ' from the width fields.
                                    OutData(Out_id) = NW_Poi_Make(InData(i), _
                                                                  Nothing, mot_NSok, _
                                                                  LineCurveFlag.L, _
                                                                  False)
                                    Out_id += 1
#End Region
                                    If _check = True Then  '// カーブ用

                                        OutData(Out_id + 1) = NW_Poi_Make(InData(i), _
                                                                          Nothing, mot_NSok, _
                                                                          LineCurveFlag.L, _
                                                                          True)
                                        ' The corner point for width-only records comes from
                                        ' Kak_WP_Make, which reads the width points of the
                                        ' previous and next input points; _check guarantees that
                                        ' both neighbours exist.
                                        OutData(Out_id) = _
                                            Kak_WP_Make(InData(i - 1), _
                                                        InData(i + 1), _
                                                        OutData(Out_id - 1), _
                                                        OutData(Out_id + 1), _
                                                        LineCurveFlag.L)
                                        sten_dtl_Set(OutData, Out_id)
                                        Out_id += 2
                                    End If

                                End If
                                ' Field 2 carries the right-side offset in the four-field layout,
                                ' against field 3 in the six-field layout.
                                If mot_NSok(2) <> "" Then
#Region "WＰ作成"
                                    OutData(Out_id) = NW_Poi_Make(InData(i), _
                                                                  Nothing, mot_NSok, _
                                                                  LineCurveFlag.R, _
                                                                  False)
                                    Out_id += 1
#End Region

                                    If _check = True Then  '// カーブ用
                                        OutData(Out_id + 1) = NW_Poi_Make(InData(i), _
                                                                          Nothing, mot_NSok, _
                                                                          LineCurveFlag.R, _
                                                                          True)
                                        OutData(Out_id) = _
                                            Kak_WP_Make(InData(i - 1), _
                                                        InData(i + 1), _
                                                        OutData(Out_id - 1), _
                                                        OutData(Out_id + 1), _
                                                        LineCurveFlag.R)
                                        sten_dtl_Set(OutData, Out_id)
                                        Out_id += 2
                                    End If

                                End If
                            ' Records that are neither six nor four fields long still add one
                            ' output slot, holding a copy of the input point.
                            Case Else
                                OutData(Out_id) = InData(i)
                                Out_id += 1
                        End Select

                    Next

                End If
            Next
            ' The array is trimmed to the Out_id points actually written; no input gives an empty
            ' array.
            ReDim Preserve OutData(Out_id - 1)
            MRet = OutData

        Catch ex As Exception
            MsgBox(ex.Message & " Pla_NWSok_Data")
        End Try
        Return MRet
    End Function

    ' ContrP_th  0.5m以上動く時　適用 
    Public Function NW_Poi_Make(ByVal InData As Point3D, _
                                ByVal NSok() As String, _
                                ByVal WN() As String, _
                                ByVal Pat As LineCurveFlag, _
                                ByVal KakFlg As Boolean) As Point3D
        ' One offset point is built beside InData at distance WClo, turned to the left or right of
        ' the alignment direction. Its height is InData.z plus WX and its name is "L" or "R" with
        ' the distance. If anything throws, the partly built MRet is returned.
        Dim MRet As New Point3D
        Try
            Dim WClo As Double = 0
            Dim kaku As Double = 0
            Dim WN_Y2 As Double = 0
            Dim WX As Double = 0
            Dim Group() As Integer = New Integer(1) {}
            ''データ描画の区分け１次元（１−８）（９−１６）
            ''1:用地  2:NEW線形   3:両用地  4:両NEW線形 5:用地及びNEW線形　６：法線オフセット（今から作る線形）
            If NSok IsNot Nothing Then
                Group(0) = 100
                If Pat = LineCurveFlag.L Then
                    Group(1) = 2
                    ' For the left side, field 0 is the offset and field 2 the base height, with
                    ' the type code in field 1.
                    WClo = Double.Parse(NSok(0))
                    WX = Double.Parse(NSok(2))
                    Try
                        Select Case Integer.Parse(NSok(1))
                            Case 0  ' 小段あり
                                WN_Y2 = Double.Parse(WN(1))
                                ' Type 0 adds WN(1) * WClo percent. For example, WClo 5, base 0.2
                                ' and WN(1) 2 give WX = 0.2 + 2 * 5 * 0.01 = 0.3.
                                WX += WN_Y2 * WClo * 0.01
                            Case 1  ' 法面型
                                ' Type 1 adds WN(0) * WN(1) percent and ignores the offset; type 2
                                ' adds nothing. A missing or unparsable WN throws inside the inner
                                ' Try, leaving only the base height.
                                WX += Double.Parse(WN(0)) * Double.Parse(WN(1)) * 0.01
                            Case 2  ' 擁壁型 
                        End Select
                    Catch ex As Exception
                    End Try
                Else
                    ' kaku adds π so the right-side point is laid off in the opposite direction to
                    ' the left one.
                    kaku = Math.PI
                    Group(1) = 3
                    WClo = Double.Parse(NSok(3))
                    WX = Double.Parse(NSok(5))
                    Try
                        Select Case Integer.Parse(NSok(4))
                            Case 0  ' 小段型
                                WN_Y2 = Double.Parse(WN(3))
                                WX += WN_Y2 * WClo * 0.01
                            Case 1  ' 法面型
                                WX += Double.Parse(WN(2)) * Double.Parse(WN(3)) * 0.01
                            Case 2  ' 擁壁型 
                        End Select
                    Catch ex As Exception
                    End Try
                End If
            Else
                Group(0) = 1
                If Pat = LineCurveFlag.L Then        '  LeftProp  左側
                    Group(1) = 2             ' 用地右
                    Try
                        ' Parse failures leave WClo or WN_Y2 at 0 and the point is still built, at
                        ' zero offset or zero height change.
                        WClo = Double.Parse(WN(0))
                        WN_Y2 = Double.Parse(WN(1))
                    Catch ex As Exception

                    End Try
                Else                         '  RightProp　右側
                    kaku = Math.PI

                    Group(1) = 3
                    Try
                        WClo = Double.Parse(WN(2))
                        WN_Y2 = Double.Parse(WN(3))
                    Catch ex As Exception

                    End Try
                End If
                ' Here the height change is WN_Y2 percent of the offset; for example WN "4,2.5"
                ' gives 2.5 * 4 * 0.01 = 0.1.
                WX = WN_Y2 * WClo * 0.01
            End If


            Dim para As Double = 0

            ' Vec = -999 marks a point without its own direction, and Data(0) or Data(1) is then
            ' used, chosen by KakFlg. Otherwise Vec is used, turned a further π when ctrl0 is -5.
            If InData.Vec = -999 Then
                If KakFlg = True Then
                    para = InData.Data(1) + kaku
                Else
                    para = InData.Data(0) + kaku
                End If
            Else
                para = InData.Vec + kaku
                If InData.ctrl0 = -5 Then
                    para += Math.PI
                End If
            End If

            ' When CadParameters.座標系 is 2, the angle is turned a further π.
            If CadParameters.座標系 = 2 Then
                para += Math.PI
            End If

            ' A point at (WClo, 0, 0) is passed to cal_Zrote with InData and the angle, and its
            ' result becomes the offset point.
            Dim strP As New Point3D
            strP.Line_New(定数.ONN)
            strP.DtSet(WClo, 0, 0)
            MRet = cal_Zrote(InData, _
                             strP, _
                             para)

            ' The height is always taken from InData plus WX, whatever z cal_Zrote returned.
            MRet.z = InData.z + WX

            ' The name is the side letter and the offset rounded to 3 places; for example WClo
            ' 5.25 on the left gives "L5.25". WL_Get later parses this name back into a signed
            ' offset.
            If Pat = LineCurveFlag.L Then
                MRet.sten = "L" & Math.Round(WClo, 3, MidpointRounding.AwayFromZero).ToString
            Else
                MRet.sten = "R" & Math.Round(WClo, 3, MidpointRounding.AwayFromZero).ToString
            End If

            ' Group(0) is 100 with a full record and 1 without, and Group(1) is 2 for left and 3
            ' for right; these pairs go to Para_Set.
            Para_Set(MRet, _
                    Group(0), _
                    Group(1))

        Catch ex As Exception
            MsgBox(ex.Message & " NW_Poi_Make")
        End Try

        Return MRet
    End Function

    Public Sub sten_dtl_Set(ByRef InData() As Point3D, _
                            ByVal Id As Integer)
        Try
            ' The base name is read before Id - 1 is renamed. For example, "L5" at Id - 1 gives
            ' "L5-1", "L5-0" and "L5-2" at Id - 1, Id and Id + 1, so both neighbours must exist.
            Dim Midii As String = InData(Id - 1).sten

            InData(Id - 1).sten = Midii & "-1"
            InData(Id).sten = Midii & "-0"
            InData(Id + 1).sten = Midii & "-2"
        Catch ex As Exception
            MsgBox(ex.Message & " sten_dtl_Set")
        End Try
    End Sub

    Public Function WP_Get(ByVal InData As Point3D, _
                           ByVal LR As LineCurveFlag) As Point3D
        ' The first four-field width record with a non-empty field for the requested side is
        ' turned into an offset point through NW_Poi_Make. When no such record exists, a default
        ' Point3D is returned.
        Dim MRet As New Point3D
        Try
            If InData.NSok IsNot Nothing Then
                Dim WI As Integer

                ' WI ends as the count of leading non-Nothing records, as in Pla_NWSok_Data.
                For WI = 0 To InData.NSok.Length - 1
                    If InData.NSok(WI) Is Nothing Then
                        Exit For
                    End If
                Next
                Dim mot_NSok() As String
                For i As Integer = 0 To WI - 1
                    mot_NSok = InData.NSok(i).Split(","c)
                    Select Case mot_NSok.Length
                        Case 6

                        ' Six-field records are passed over and only width records can supply the
                        ' point; left reads field 0 and right reads field 2.
                        Case 4
                            If LR = LineCurveFlag.L AndAlso
                                mot_NSok(0) <> "" Then
                                MRet = NW_Poi_Make(InData, _
                                                   Nothing,
                                                   mot_NSok, _
                                                   LineCurveFlag.L, False)
                                Return MRet
                            End If
                            If LR = LineCurveFlag.R AndAlso
                                mot_NSok(2) <> "" Then
                                MRet = NW_Poi_Make(InData, _
                                                   Nothing,
                                                   mot_NSok, _
                                                   LineCurveFlag.R, False)
                                Return MRet
                            End If

                    End Select
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message & " WP_Get")
        End Try
        Return MRet
    End Function
    Public Function Kak_WP_Make(ByVal PreP As Point3D, _
                                ByVal NexP As Point3D, _
                                ByVal PreKak As Point3D, _
                                ByVal NexKak As Point3D, _
                                ByVal LR As LineCurveFlag) As Point3D
        Dim MRet As New Point3D

        Try

            ' The neighbours' width points and this corner's two offsets define two lines, and
            ' their crossing from cal_2Line_X becomes the corner point.
            Dim PreW As Point3D = WP_Get(PreP, LR)
            Dim NexW As Point3D = WP_Get(NexP, LR)
            Dim P1 As Point3D = _
                cal_2Line_X(PreW, _
                            PreKak, _
                            NexW, _
                            NexKak)
            ' The station fields, control text and height are copied from PreKak so the new point
            ' sorts and displays with that offset point.
            P1.Sokt = PreKak.Sokt
            P1.DsPSokt = PreKak.DsPSokt
            P1.ctl = PreKak.ctl
            P1.z = PreKak.z
            Dim WN As Integer
            If LR = LineCurveFlag.L Then
                WN = 2
            Else
                WN = 3
            End If
            ' The point is tagged through Para_Set as a width point, with 2 for left and 3 for
            ' right, which Sort_Jyu and Ans_PCad_Make read back.
            Para_Set(P1, _
                     LineCurveFlag.幅員測点, _
                     WN)
            MRet = P1
        Catch ex As Exception
            MsgBox(ex.Message & " Kak_WP_Make")
        End Try

        Return MRet
    End Function
    Public Function KaK_P_Make(ByVal InData As Point3D, _
                          ByVal P1 As Point3D, _
                          ByVal P2 As Point3D, _
                         ByVal LR As LineCurveFlag) As Point3D
        ' The corner point is laid off from InData along the direction halfway between the
        ' directions to P1 and P2. Its distance is the distance to P1 divided by the cosine of
        ' half of cal_kang's angle, and it takes P1's height.
        Dim MRet As New Point3D
        Try

            Dim para, ang1, ang2 As Double
            ang1 = cal_ang(InData, P1)
            ang2 = cal_ang(InData, P2)
            ' The halfway direction is found with IEEERemainder so it follows the shorter turn.
            ' For example, ang1 0 and ang2 3π/2 give a remainder of -π/2 and para = -π/4.
            para = ang1 + Math.IEEERemainder(ang2 - ang1, 2 * Math.PI) / 2

            Dim P3 As Point3D

            Dim kaku As Double
            kaku = cal_kang(InData, P1, P2)

            Dim Len, Dly As Double
            Len = cal_lng(InData, P1, False)

            ' For example, Len 5 and kaku π/3 give 5 / cos(π/6), about 5.774. As kaku nears π the
            ' cosine nears 0 and the distance grows without bound.
            Dly = Math.Abs(Len / Math.Cos((kaku) / 2))
            Dim ppP As New Point3D
            ppP.DtSet(Dly, 0, 0)

            P3 = cal_Zrote(InData, _
                 ppP, _
                 para)
            Dim WN As Integer
            If LR = LineCurveFlag.L Then
                WN = 2
            Else
                WN = 3
            End If
            ' The point is tagged as an arbitrary station, with 2 for left and 3 for right.
            Para_Set(P3, _
                     LineCurveFlag.任意測点, _
                     WN)
            P3.z = P1.z
            MRet = P3

        Catch ex As Exception
            MsgBox(ex.Message & " KaK_P_Make")
        End Try
        Return MRet
    End Function


    '-------------------------------------------------------
    '   正式に計算するデータﾞの確認
    '	2017.03.06  1.ゼロ点で2つ組まないポイントとなって
    '                   2.前後に切り替わった時
    Public Sub Kak_P_Chk(ByRef ChkP() As Point3D)
        ' Points named with the -1, -0 and -2 suffixes are gathered into triples, and every other
        ' point lying on either leg of a triple, by JudgePointOnSegment, is removed from ChkP.
        ' ChkP is replaced only when at least one point is removed.
        If ChkP Is Nothing Then Exit Sub
        Try

            Dim PsLen As Integer
            Dim ChkId() As Integer
            Dim ChkCnt As Integer
            PsLen = ChkP.Length

            ' One group slot is reserved per point, which is more than the number of triples can
            ' reach.
            Dim PlP()() As Point3D = New Point3D(PsLen - 1)() {}

            Dim PlCnt As Integer
            PlCnt = 0
            For i As Integer = 0 To PsLen - 1
                ' Contains matches the suffix anywhere in the name, and a Nothing sten throws,
                ' which ends the check with ChkP unchanged.
                If ChkP(i).sten.Contains("-1") Then
                    ReDim PlP(PlCnt)(2)
                    PlP(PlCnt)(0) = ChkP(i)
                    PlP(PlCnt)(0).ctrl0 = i
                End If
                ' The -0 and -2 members are only accepted after a -1 has opened the group. Each
                ' stored member keeps its position in ChkP in ctrl0.
                If PlP(PlCnt) Is Nothing = False Then
                    If ChkP(i).sten.Contains("-0") Then
                        PlP(PlCnt)(1) = ChkP(i)
                        PlP(PlCnt)(1).ctrl0 = i
                    End If
                End If

                If PlP(PlCnt) Is Nothing = False Then
                    If ChkP(i).sten.Contains("-2") Then
                        PlP(PlCnt)(2) = ChkP(i)
                        PlP(PlCnt)(2).ctrl0 = i
                        ' A group closes at its -2 member; the next slot stays Nothing until
                        ' another -1 appears.
                        PlCnt += 1
                    End If
                End If
            Next
            ' Trimming to PlCnt drops a group opened by -1 that never received its -2.
            If PlCnt > 0 Then
                ReDim Preserve PlP(PlCnt - 1)
            Else
                Exit Sub
            End If

            ReDim ChkId(PsLen - 1)
            ChkCnt = 0
            For i As Integer = 0 To PsLen - 1
                For j As Integer = 0 To PlCnt - 1
                    ' The three group members are never tested against their own legs.
                    If PlP(j)(0).ctrl0 <> i AndAlso
                        PlP(j)(1).ctrl0 <> i AndAlso
                        PlP(j)(2).ctrl0 <> i Then
                        ' -9 from JudgePointOnSegment means the point is not on that leg; any
                        ' other result on either leg marks the point for removal, at most once.
                        If JudgePointOnSegment(PlP(j)(0), PlP(j)(1), ChkP(i)) <> -9 OrElse _
                            JudgePointOnSegment(PlP(j)(1), PlP(j)(2), ChkP(i)) <> -9 Then
                            ChkId(ChkCnt) = i
                            ChkCnt += 1
                            Exit For
                        End If
                    End If
                Next
            Next
            If ChkCnt > 0 Then
                Dim OudP(PsLen - 1) As Point3D
                Dim LoLen, ChCnt As Integer
                LoLen = 0 : ChCnt = 0
                ' ChkId is filled in ascending order, so a single cursor ChCnt walks it while
                ' copying and skips each marked index as it is reached.
                For i As Integer = 0 To PsLen - 1
                    If i <> ChkId(ChCnt) Then
                        OudP(LoLen) = ChkP(i)
                        LoLen += 1
                    Else
                        ChCnt += 1
                        If ChCnt > ChkCnt Then
                            OudP(LoLen) = ChkP(i)
                            LoLen += 1
                        End If
                    End If
                Next
                If LoLen > 0 Then
                    ReDim Preserve OudP(LoLen - 1)
                    ChkP = OudP
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " Kak_P_Chk")
        End Try
    End Sub

    ''''***********************************************
    ''''   横断管理から呼び出したものを距離順にする()
    '''	<param name="InXYZ">Point3D()</param>
    '''	<returns></returns>
    '''	<remarks>
    ''' 引数：      InXYZ():
    ''' 戻り値：    Sub_Sort_Jyu():
    ''' 機能説明：  
    ''' 備考：      -
    ''' 作成日時：  -
    ''' </remarks>
    Public Function Sort_Jyu(ByVal InXYZ() As Point3D) As Point3D()
        ' The points are regrouped into three blocks, keeping input order within each. Width or
        ' arbitrary points whose kind number is 2 go into the second block and those with 3 into
        ' the third. Points with kind 1 and all other points go into the first block.
        Dim MRet() As Point3D = Nothing

        If InXYZ Is Nothing Then Return MRet

        Dim Llen As Integer
        Llen = InXYZ.Length
        Dim WSokt() As Point3D = New Point3D(Llen - 1) {}
        Dim WCSokt() As Point3D = New Point3D(Llen - 1) {}
        Dim WRSokt() As Point3D = New Point3D(Llen - 1) {}
        Dim ORoS() As Point3D = New Point3D(Llen - 1) {}
        Dim Wcnt, WCcnt, WRcnt As Integer
        Wcnt = 0 : WCcnt = 0 : WRcnt = 0

        Dim Oid As Integer = 0

        Dim Tmp As Integer = 0
        Try
            For i As Integer = 0 To Llen - 1
                Tmp = 0
                ' Or, unlike OrElse, always runs both PatJudgeWriter calls before the branch is
                ' chosen.
                If PatJudgeWriter(InXYZ(i), LineCurveFlag.幅員測点, Tmp) Or _
                    PatJudgeWriter(InXYZ(i), LineCurveFlag.任意測点, Tmp) Then
                    ' A width or arbitrary point whose number is not 1, 2 or 3 joins no block, and
                    ' its slot at the end of ORoS stays default.
                    Select Case Tmp
                        Case 1
                            WSokt(Wcnt) = InXYZ(i)
                            Wcnt += 1

                        Case 2
                            WCSokt(WCcnt) = InXYZ(i)
                            WCcnt += 1

                        Case 3
                            WRSokt(WRcnt) = InXYZ(i)
                            WRcnt += 1
                    End Select
                Else
                    WSokt(Wcnt) = InXYZ(i)
                    Wcnt += 1
                End If
            Next
            ' The three blocks are joined in the order first, second, third into an array as long
            ' as the input.
            For i As Integer = 0 To Wcnt - 1
                ORoS(Oid) = WSokt(i)
                Oid += 1
            Next
            For i As Integer = 0 To WCcnt - 1
                ORoS(Oid) = WCSokt(i)
                Oid += 1
            Next
            For i As Integer = 0 To WRcnt - 1
                ORoS(Oid) = WRSokt(i)
                Oid += 1
            Next

        Catch ex As Exception
            MsgBox(ex.Message & " Sort_Jyu")
        End Try

        MRet = ORoS
        Return MRet
    End Function
    ''''***********************************************
    ''''   正式に計算したものを回答用に直す()
    '''	<param name="OutData">Point3D()</param>
    '''	<returns></returns>
    '''	<remarks>
    ''' 戻り値：    Sub_Ans_PCad_Make():
    ''' 機能説明：  
    ''' 備考：      -
    ''' 作成日時：  -
    ''' </remarks>
    Public Function Ans_PCad_Make(ByVal OutData() As Point3D, _
                              ByVal Pat As LineCurveFlag) As Point3D()
        ' Result points are filtered by Pat. Cent keeps kind-1 width and arbitrary points plus
        ' every other point. L keeps only kind-2 width points and R only kind-3 width points. 任意測点
        ' keeps arbitrary points of any kind and clears their Vec to -999.
        Dim MRet() As Point3D = Nothing

        Dim Tmp As Integer

        Dim WKaK(OutData.Length - 1) As Point3D
        Dim KakId As Integer = 0

        Try
            For i As Integer = 0 To OutData.Length - 1
                ' Width points are only tested when the arbitrary-point test fails, because of the
                ' ElseIf.
                Select Case Pat
                    Case LineCurveFlag.Cent
                        If PatJudgeWriter(OutData(i), LineCurveFlag.任意測点, Tmp) Then
                            '単独曲線表示
                            Select Case Tmp
                                Case 1
                                    WKaK(KakId) = OutData(i)
                                    KakId += 1
                                Case 2
                                    '省略
                                Case 3
                                    '省略
                            End Select
                        ElseIf PatJudgeWriter(OutData(i), LineCurveFlag.幅員測点, Tmp) Then
                            '幅員測点表示
                            Select Case Tmp
                                Case 1
                                    WKaK(KakId) = OutData(i)
                                    KakId += 1
                                Case 2
                                    '省略
                                Case 3
                                    '省略
                            End Select
                        Else
                            'NS線形表示用
                            WKaK(KakId) = OutData(i)
                            KakId += 1
                        End If
                    ' For L and R, points that are neither arbitrary nor width points are dropped,
                    ' unlike in the Cent case.
                    Case LineCurveFlag.L
                        If PatJudgeWriter(OutData(i), LineCurveFlag.任意測点, Tmp) Then
                            Select Case Tmp
                                Case 1
                                    '単独曲線表示
                                Case 2
                                    '省略
                                Case 3
                                    '省略
                            End Select
                        ElseIf PatJudgeWriter(OutData(i), LineCurveFlag.幅員測点, Tmp) Then
                            Select Case Tmp
                                Case 1
                                    '幅員測点表示
                                Case 2
                                    WKaK(KakId) = OutData(i)
                                    KakId += 1
                                Case 3
                                    '幅員測点表示
                            End Select
                        End If
                    Case LineCurveFlag.R
                        If PatJudgeWriter(OutData(i), LineCurveFlag.任意測点, Tmp) Then
                            Select Case Tmp
                                Case 1
                                    '単独曲線表示
                                Case 2
                                    '省略
                                Case 3
                                    '省略
                            End Select
                        ElseIf PatJudgeWriter(OutData(i), LineCurveFlag.幅員測点, Tmp) Then
                            Select Case Tmp
                                Case 1
                                    '幅員測点表示
                                Case 2
                                    '幅員測点表示
                                Case 3
                                    WKaK(KakId) = OutData(i)
                                    KakId += 1
                            End Select
                        End If
                    Case LineCurveFlag.任意測点
                        If PatJudgeWriter(OutData(i), LineCurveFlag.任意測点, Tmp) Then
                            WKaK(KakId) = OutData(i)
                            WKaK(KakId).Vec = -999
                            KakId += 1
                        End If
                End Select
            Next
        Catch ex As Exception
            MsgBox(ex.Message & " Ans_PCad_Make")
        End Try

        ' The array is trimmed to the kept count; keeping nothing gives an empty array.
        ReDim Preserve WKaK(KakId - 1)

        MRet = WKaK
        Return MRet
    End Function
    ''-----------------------------------------------
    ''　線形ラインポイントの累計値作成　2017.02.06
    Public Function Ans_PCad_Make_J(ByVal CentData() As Point3D, _
                                    ByVal InData() As Point3D, _
                                    ByVal StenLen As Double) As Point3D()
        ' Profile points are built for an offset line. X is the running distance along the line, Y
        ' is the height above the first point, and z is the height. The scaling values come from
        ' centre points matched by station as the walk goes on.
        Dim MRet() As Point3D = Nothing
        Dim KakId As Integer
        Dim WKaK(CentData.Length - 1) As Point3D
        Dim WKaK2(InData.Length - 1) As Point3D
        KakId = 0

        Try
            Dim WZ, SegLen As Double
            Dim SokId, SSokId As Integer
            Dim ChkPom As New Point3D
            Dim AHnai As Double
            Dim ChkP2 As Boolean
            Dim es, Xx, Zz As Double

            ' The first point's height is the reference for every Y value.
            WZ = InData(0).z
            SokId = 0 : SSokId = 0

            ' ChkPom only serves as a flag holder here: ctrl0 is 100 right after a point at a
            ' repeated station is written and 9 otherwise.
            ChkPom = Nothing
            ChkPom.ctrl0 = 9
            AHnai = 0
            Dim nxt As Integer = 0
            ChkP2 = False
            For i As Integer = 0 To InData.Length - 1
                ' The centre array is searched from SokId for the point with the same station as
                ' InData(i), and matches are appended to WKaK; a station equal to the last
                ' appended one is not appended again.
                For j As Integer = SokId To CentData.Length - 1
                    If CentData(j).Sokt(0) = InData(i).Sokt(0) AndAlso _
                        CentData(j).Sokt(1) = InData(i).Sokt(1) Then
                        SokId += 1
                        If SSokId <> 0 Then
                            If WKaK(SSokId - 1).Sokt(0) = InData(i).Sokt(0) Then
                                If WKaK(SSokId - 1).Sokt(1) = InData(i).Sokt(1) Then
                                    Exit For
                                End If
                            Else
                                '何もしない
                            End If
                        End If
                        WKaK(SSokId) = CentData(j)
                        SSokId += 1
                        Exit For
                    End If
                Next
                If i = 0 Then
                    WKaK2(0) = InData(0)
                    WKaK2(0).DtSet(0, _
                                   0, _
                                   InData(0).z)
                    KakId += 1
                Else
                    ' es is the difference in station distance from the previous point. For
                    ' example, with StenLen 20, stations (1, 5) and (2, 5) give es = 20.
                    es = (InData(i).Sokt(0) * StenLen) + InData(i).Sokt(1) - _
                            ((InData(i - 1).Sokt(0) * StenLen) + InData(i - 1).Sokt(1))

                    ' A rounded difference of zero means several points share one station, as the
                    ' inserted corner points do. There the true chord length is used, and nxt
                    ' counts the points in the run.
                    If Math.Round(es, HMenKeta, MidpointRounding.AwayFromZero) = 0 Then
                        ChkP2 = False
                        nxt += 1
                        ' When the bearing barely changes across the point, the chord length is
                        ' simply added and nxt rises by one more.
                        If Math.Abs(cal_ang(InData(i - 2), InData(i - 1)) - _
                                       cal_ang(InData(i - 1), InData(i))) < CadParameters.精度 * 100 Then
                            SegLen = cal_lng(InData(i - 1), InData(i), False)
                            AHnai += SegLen
                            nxt += 1
                        Else
                            ' Otherwise the action depends on nxt. At 1 the last chord is
                            ' subtracted and the previous output point is overwritten. At 2 the
                            ' chord is subtracted and this point is not written. At 3 the chord is
                            ' added.
                            Select Case nxt
                                Case 1
                                    AHnai -= cal_lng(InData(i - 1), InData(i), False)
                                    KakId -= 1
                                Case 2
                                    AHnai -= cal_lng(InData(i - 1), InData(i), False)
                                    ChkP2 = True
                                Case 3
                                    SegLen = cal_lng(InData(i - 1), InData(i), False)
                                    AHnai += SegLen
                            End Select
                        End If

                        ' ChkP2 skips writing this point but leaves AHnai already adjusted.
                        If ChkP2 = True Then Continue For
                        Xx = AHnai
                        Zz = InData(i).z - WZ
                        WKaK2(KakId) = InData(i)
                        WKaK2(KakId).DtSet(Xx, _
                                           Zz, _
                                           InData(i).z)
                        KakId += 1
                        ChkPom = InData(i)
                        ChkPom.ctrl0 = 100
                    Else

                        ' The first point past a run of equal stations adds its true chord length
                        ' and resets nxt.
                        If ChkPom.ctrl0 = 100 Then
                            ChkPom.ctrl0 = 9
                            SegLen = cal_lng(InData(i - 1), InData(i), False)
                            AHnai += SegLen
                            nxt = 0
                        Else
                            ' Elsewhere the station difference is scaled by the ratio of this
                            ' chord to the chord between the last two matched centre points. For
                            ' example, es 20, line chord 10.5 and centre chord 10 give 21. This
                            ' needs two matched centre points.
                            SegLen = es * (cal_lng(InData(i - 1), InData(i), False) / cal_lng(WKaK(SSokId - 2), WKaK(SSokId - 1), False))
                            AHnai += SegLen
                        End If

                        Xx = AHnai
                        Zz = InData(i).z - WZ
                        WKaK2(KakId) = InData(i)
                        WKaK2(KakId).DtSet(Xx, _
                                           Zz, _
                                           InData(i).z)
                        KakId += 1
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message & " Ans_PCad_Make_J")
        End Try

        ' The result is trimmed to the points written; on an exception it holds those written
        ' before it.
        ReDim Preserve WKaK2(KakId - 1)

        MRet = WKaK2
        Return MRet
    End Function

    Public Function Ans_PCad_Make_JCent(ByVal inData() As Point3D, _
                                    ByVal StenLen As Double) As Point3D()
        ' X is the station distance from the first point, and Y is the height above it. For
        ' example, with StenLen 20, a first station (1, 5) and a later one (2, 10), X = 50 - 25 =
        ' 25.
        Dim MRet() As Point3D = Nothing
        Dim KakId As Integer
        Dim WKaK2(inData.Length - 1) As Point3D
        KakId = 1

        Try
            WKaK2(0) = inData(0)
            WKaK2(0).DtSet(0, _
                           0, _
                           inData(0).z)
            Dim Wz, Wlen As Double
            Wz = inData(0).z
            Wlen = inData(0).Sokt(0) * StenLen + inData(0).Sokt(1)
            Dim WzX, WzZ As Double
            For i As Integer = 1 To inData.Length - 1
                WKaK2(i) = inData(i)
                WzX = (inData(i).Sokt(0) * StenLen + inData(i).Sokt(1)) - Wlen
                WzZ = inData(i).z - Wz
                WKaK2(i).DtSet(WzX, _
                               WzZ, _
                               inData(i).z)
                KakId += 1
            Next

        Catch ex As Exception
            MsgBox(ex.Message & " Ans_PCad_Make_JCent")
        End Try

        ' KakId counts the filled slots, so after an exception the result keeps only the points
        ' done so far.
        ReDim Preserve WKaK2(KakId - 1)

        MRet = WKaK2
        Return MRet
    End Function

    '----------------------------------------------
    '   旧線形から線形を取ってくる
    Public Function OudLine_Get(ByVal OudP() As Point3D, _
                                ByVal OudCBID() As Integer, _
                                ByVal CbId As Integer, _
                                ByRef CentP As Point3D, _
                                ByVal StenLen As Double) As Point3D()
        ' The points belonging to one combo entry are cut out of the sorted array using the end
        ' indices in OudCBID, and adjacent repeats of the same name are dropped. The points are
        ' then reordered when they are offsets, and X, Y and z are converted to cumulative chord
        ' length, height above the first point and height. CentP receives the first point that is
        ' neither left nor right.
        Dim MRet() As Point3D = Nothing
        Try
            Dim IdSt, IdEd As Integer
            ' For the first entry, the start is found by walking back from its end index while the
            ' rounded station distance stays the same. For example, indices 3 to 5 equal and 2
            ' different give cnt 3 and IdSt = 5 - 2 = 3.
            If CbId = 0 Then
                Dim KiSok As Double
                Dim WSok As Double
                KiSok = Math.Round(OudP(OudCBID(0)).Sokt(0) * _
                       StenLen + OudP(OudCBID(0)).Sokt(1), _
                       HMenKeta, MidpointRounding.AwayFromZero)
                Dim cnt As Integer = 0
                For sId As Integer = OudCBID(0) To 0 Step -1
                    WSok = Math.Round(OudP(sId).Sokt(0) * _
                       StenLen + OudP(sId).Sokt(1), _
                       HMenKeta, MidpointRounding.AwayFromZero)
                    If KiSok <> WSok Then
                        Exit For
                    Else
                        cnt += 1
                    End If
                Next

                IdSt = OudCBID(0) - (cnt - 1)
            Else
                ' Later entries start just after the previous entry's end index.
                IdSt = OudCBID(CbId - 1) + 1
            End If

            IdEd = OudCBID(CbId)

            Dim WAOu(IdEd - IdSt) As Point3D
            Dim OudAns() As Point3D = Nothing
            Dim OuCnt As Integer = 0
            For i As Integer = IdSt To IdEd
                If i = IdSt Then
                    WAOu(0) = OudP(IdSt)
                Else
                    ' A point is only compared with the last stored point, so only adjacent
                    ' repeats of a name are dropped; the loop counter is adjusted so the repeat is
                    ' not kept.
                    If OudP(i).sten <> WAOu(OuCnt - 1).sten Then
                        WAOu(OuCnt) = OudP(i)
                    Else
                        OuCnt -= 1
                    End If
                End If
                OuCnt += 1
            Next
            If OuCnt = 0 Then Exit Try
            ReDim Preserve WAOu(OuCnt - 1)

            Dim CnJG As Boolean
            CnJG = False
            '得られた線形に0.0のポイント追加
            If WAOu(0).sten Is Nothing = False Then
                If WAOu(0).sten.Contains("-") Then
                    Dim WkOu(OuCnt - 1) As Point3D
                    Dim WkOut(OuCnt - 1) As Point3D
                    Dim WkOuT2(OuCnt - 1) As Point3D
                    Dim WSCnt, WECnt, WS2Cnt As Integer
                    WSCnt = 0 : WECnt = 0 : WS2Cnt = 0
                    Dim Wk0, Wk1, WK2 As Boolean
                    Wk0 = False : Wk1 = False : WK2 = False
                    Dim BfPs As New Point3D
                    Dim str As String
                    For i As Integer = 0 To OuCnt - 1
                        ' The last two characters pick the list, so every name here must be at
                        ' least two characters long.
                        str = WAOu(i).sten.Substring(WAOu(i).sten.Length - 2)
                        Select Case str
                            Case "-1"
                                ' Before the first right-side entry of each list, the most recent
                                ' plain point, BfPs, is inserted.
                                If Wk0 = False AndAlso _
                                    WAOu(i).sten.Contains("R") = True Then
                                    Wk0 = True
                                    WkOu(WSCnt) = BfPs
                                    WSCnt += 1
                                End If
                                WkOu(WSCnt) = WAOu(i)
                                WSCnt += 1

                            Case "-0"
                                If Wk1 = False AndAlso _
                                    WAOu(i).sten.Contains("R") = True Then
                                    Wk1 = True
                                    WkOut(WECnt) = BfPs
                                    WECnt += 1
                                End If
                                WkOut(WECnt) = WAOu(i)
                                WECnt += 1

                            Case "-2"
                                If WK2 = False AndAlso _
                                    WAOu(i).sten.Contains("R") = True Then
                                    WK2 = True
                                    WkOuT2(WS2Cnt) = BfPs
                                    WS2Cnt += 1
                                End If
                                WkOuT2(WS2Cnt) = WAOu(i)
                                WS2Cnt += 1

                            ' Names without a suffix are not output in this branch; they only
                            ' update BfPs.
                            Case Else
                                BfPs = WAOu(i)
                        End Select

                    Next
                    Dim WkAOu(WSCnt + WECnt + WS2Cnt - 1) As Point3D
                    For i As Integer = 0 To WSCnt - 1
                        WkAOu(i) = WkOu(i)
                    Next
                    For i As Integer = 0 To WECnt - 1
                        WkAOu(i + WSCnt) = WkOut(i)
                    Next
                    For i As Integer = 0 To WS2Cnt - 1
                        WkAOu(i + WSCnt + WECnt) = WkOuT2(i)
                    Next
                    OudAns = WkAOu
                Else
                    ' Without corner triples, the order becomes left names, then names with
                    ' neither L nor R, then right names. Appending "" makes a Nothing name count
                    ' as containing neither letter.
                    OudAns = WAOu.Where(Function(p) (p.sten & "").Contains("L")).Concat(WAOu.Where(Function(p) Not (p.sten & "").Contains("L") AndAlso Not (p.sten & "").Contains("R"))).Concat(WAOu.Where(Function(p) (p.sten & "").Contains("R"))).ToArray()    '上の枝と同じく 左→中心→右の順
                End If
            Else
                OudAns = WAOu
            End If

            ' X accumulates cal_lng chord lengths between neighbouring points. For example, chords
            ' 2 and 3 give X values 0, 2 and 5.
            Dim AnsP(OudAns.Length - 1) As Point3D
            For i As Integer = 0 To OudAns.Length - 1
                AnsP(i) = OudAns(i)

                If i = 0 Then
                    AnsP(0).DtSet(0, _
                                0, _
                                OudAns(0).z)
                Else
                    With AnsP(i)
                        .x = cal_lng(OudAns(i - 1), _
                                     OudAns(i), _
                                       False) + _
                        AnsP(i - 1).x
                        .y = OudAns(i).z - OudAns(0).z
                        .z = OudAns(i).z
                    End With
                End If

                ' When no point qualifies as centre, CentP keeps the value the caller passed in.
                If CnJG = False Then
                    If AnsP(i).sten Is Nothing OrElse _
                        (AnsP(i).sten.Contains("L") = False AndAlso _
                            AnsP(i).sten.Contains("R") = False) Then
                        CentP = AnsP(i)
                        CnJG = True
                    End If
                End If
            Next

            MRet = AnsP

        Catch ex As Exception
            MsgBox(ex.Message & " OudLine_Get")
        End Try
        Return MRet
    End Function


    Private Function Verti_JG(ByVal Sok As String) As Boolean
        Dim MRet As Boolean = False
        ' An empty Sok returns False; in VB a Nothing string also equals "".
        If Sok = "" Then Exit Function
        Try
            '数値を求める
            Dim Rep As String = Nothing

            ' Each Replace works on what the previous one left, so every VB, VS and VE found is
            ' removed, and the result is True only when what remains is a number. Example: VB12.5
            ' gives True. A plain 12.5 gives False, because Rep stays Nothing and Double.Parse
            ' throws.
            If Sok.Contains("VB") Then
                Rep = If(Rep, Sok).Replace("VB", "")
            End If
            If Sok.Contains("VS") Then
                Rep = If(Rep, Sok).Replace("VS", "")
            End If
            If Sok.Contains("VE") Then
                Rep = If(Rep, Sok).Replace("VE", "")
            End If

            Try
                Dim TEST As Double = Double.Parse(Rep)
                Return True
            Catch ex As Exception

            End Try
        Catch ex As Exception
            MsgBox(ex.Message & " Verti_JG")
        End Try
        Return MRet
    End Function

    ' 2018.03.12 '----------------------------
    ' データ描画を行う場合、タイプ番号「ctrl3」を設定する
    ''---------------------------------------------
    ''   線形JG書き込み 
    ''   2017.02.08
    Public Function Line_Write_JG_Set(ByVal InXYZ() As Point3D) As Point3D()
        Dim MRet() As Point3D = Nothing
        Try

            Dim Len As Integer
            Dim LoopV, NextV As LineCurveFlag
            Dim CurType As LineCurveFlag

            Len = 0
            ' The start point is set to 50 and every later point with control text is examined in
            ' turn. The points after the previous control point, up to and including this one, all
            ' get one type: curve when either end of the stretch is a curve, straight otherwise.
            ' The elements are written in place, so the caller's array sees the new ctrl3 values.
            InXYZ(0).ctrl3 = 50
            LoopV = LineCurveFlag.直線
            For i As Integer = 1 To InXYZ.Length - 1
                ' Points without control text, and vertical markers accepted by Verti_JG, are not
                ' boundaries; they take their type from the next boundary's stretch.
                If InXYZ(i).ctl = "" OrElse Verti_JG(InXYZ(i).ctl) = True Then
                    Continue For
                End If

                ' A boundary counts as straight when Vec is -999, or when Data(0) is 0 and Data(1)
                ' is positive; otherwise it counts as a curve.
                If InXYZ(i).Vec = -999 OrElse (InXYZ(i).Data(0) = 0 AndAlso InXYZ(i).Data(1) > 0) Then
                    NextV = LineCurveFlag.直線
                Else
                    NextV = LineCurveFlag.単曲線
                End If

                If LoopV = LineCurveFlag.単曲線 OrElse NextV = LineCurveFlag.単曲線 Then
                    CurType = LineCurveFlag.単曲線
                Else
                    CurType = LineCurveFlag.直線
                End If
                ' For example, with boundaries at 3 (straight) and 6 (curve), points 1 to 3 become
                ' straight and 4 to 6 curve, because the stretch ending at 6 touches a curve.
                For j As Integer = Len + 1 To i
                    InXYZ(j).ctrl3 = CurType
                Next

                LoopV = NextV
                Len = i

            Next
            ' Get_Cir_Line needs ctrl3 already written on the whole array, which is why it runs
            ' last.
            MRet = Get_Cir_Line(InXYZ)

        Catch ex As Exception
            MsgBox(ex.Message & " Line_Write_JG_Set")
        End Try

        Return MRet
    End Function
    ''---------------------------------------------
    ''   線形JG書き込み　寸法線用
    ''   2017.02.08
    Public Function Line_Write_JG_Ver(ByVal InXYZ() As Point3D) As Point3D()
        Dim MRet() As Point3D = Nothing
        Try

            Dim Len As Integer
            Dim CurType As LineCurveFlag

            Len = 0
            ' The start point is set to 50 with no direction. Points accepted by Verti_JG close a
            ' stretch: straight when their text has VB without VE, a curve otherwise. Other points
            ' are first set to 50 and Vec -999, but a later boundary overwrites the ctrl3 of the
            ' points before it.
            InXYZ(0).ctrl3 = 50
            InXYZ(0).Vec = -999
            For i As Integer = 1 To InXYZ.Length - 1
                ' Contains is only reached when Verti_JG is True, so ctl is non-empty there.
                If Verti_JG(InXYZ(i).ctl) = True Then
                    If InXYZ(i).ctl.Contains("VB") AndAlso _
                        InXYZ(i).ctl.Contains("VE") = False Then
                        CurType = LineCurveFlag.直線

                    Else
                        CurType = LineCurveFlag.単曲線
                    End If

                    For j As Integer = Len + 1 To i
                        InXYZ(j).ctrl3 = CurType
                    Next
                    Len = i
                Else
                    InXYZ(i).ctrl3 = 50
                    InXYZ(i).Vec = -999
                End If
            Next

            MRet = Get_Cir_Line(InXYZ)

        Catch ex As Exception
            MsgBox(ex.Message & " Line_Write_JG_Ver0")
        End Try

        Return MRet
    End Function

    Private Function Get_Cir_Line(ByVal InXYZ() As Point3D) As Point3D()
        ' The incoming direction Vec is carried along the points. Each point with ctrl3 = 51
        ' becomes an arc point with Vec, r and ctrl0 from Get_Cir_P_CVec. Every other point gets
        ' Vec -999 and passes on its chord direction. At least two points are needed, and three
        ' when point 1 is not 50.
        Dim MRet() As Point3D = Nothing
        Try
            Dim OXYZ(InXYZ.Length - 1) As Point3D
            OXYZ(0) = InXYZ(0)
            Dim Vec As Double
            If InXYZ(1).ctrl3 = 50 Then
                Vec = cal_ang(InXYZ(0), InXYZ(1))
            Else
                ' When the first stretch is not 50, the start direction comes from the three-point
                ' circle through the first three points, passed back in Vec.
                Get_Cir_3P(InXYZ(0), _
                           InXYZ(1), _
                           InXYZ(2), _
                           Vec)
            End If
            For i As Integer = 1 To InXYZ.Length - 1
                OXYZ(i) = InXYZ(i)
                ' OXYZ(i - 1) is the already updated previous point, so each arc uses its
                ' predecessor's result.
                If InXYZ(i).ctrl3 = 51 Then
                    Dim RotP As Point3D = _
                    Get_Cir_P_CVec(OXYZ(i - 1), _
                                   OXYZ(i), _
                                   Vec)
                    OXYZ(i).Vec = RotP.Vec
                    OXYZ(i).r = RotP.r
                    OXYZ(i).ctrl0 = RotP.ctrl0
                    ' The new direction is taken at right angles to the line from RotP to the
                    ' point: +π/2 when ctrl0 is 5 and -π/2 otherwise.
                    Vec = cal_ang(RotP, OXYZ(i))
                    If OXYZ(i).ctrl0 = 5 Then
                        Vec = Vec + Math.PI / 2
                    Else
                        Vec = Vec - Math.PI / 2
                    End If
                Else
                    OXYZ(i).Vec = -999
                    Vec = cal_ang(OXYZ(i - 1), OXYZ(i))
                End If
            Next

            MRet = OXYZ
        Catch ex As Exception
            MsgBox(ex.Message & " Get_Cir_Line")
        End Try

        Return MRet
    End Function

    Public Function Cb_OudP_Set(ByVal LineXYZ() As Point3D, _
                                ByVal OudP() As Point3D, _
                                ByRef Cb_O測点 As ComboBox, _
                                ByRef CBID() As Integer, _
                                ByVal StenLen As Double, _
                       ByVal Pat As String, _
                       ByVal StSten As String, _
                       ByVal EdSten As String, _
                       ByVal BKSok() As Point3D) As Point3D()
        ' The old points are sorted with OudP_sort, and the combo box is filled with one display
        ' name per run of equal names between the start and end stations. CBID receives the last
        ' sorted index of each run, and the sorted array is returned, so CBID indexes that array.
        Dim MRet() As Point3D = Nothing
        If OudP Is Nothing Then Exit Function
        Try
            MRet = OudP_sort(OudP)
            Dim OPoi() As Point3D = MRet
            Dim IdX(OudP.Length - 1) As Integer

            Dim WSten, WSSten As String
            WSten = Nothing : WSSten = Nothing
            Dim LpP As New Point3D
            LpP.Line_New(定数.ONN)
            LpP.sten = StSten

            ' The start and end names are resolved to stations through DspSokt_Set and turned into
            ' rounded distances, so the old points are filtered by distance, not by name.
            DspSokt_Set(LineXYZ, LpP, StenLen, BKSok)
            Dim StDou As Double = _
            Math.Round(PtenLen_Get(LpP, StenLen, Operation.ALL), HMenKeta, MidpointRounding.AwayFromZero)
            Dim EdP As New Point3D
            EdP.Line_New(定数.ONN)
            EdP.sten = EdSten

            DspSokt_Set(LineXYZ, EdP, StenLen, BKSok)
            Dim EdSo As Double = _
                Math.Round(PtenLen_Get(EdP, StenLen, Operation.ALL), HMenKeta, MidpointRounding.AwayFromZero)

            Dim Ookesu As Double
            Dim Jog As Boolean = False
            Cb_O測点.Items.Clear()
            Dim i As Integer
            For i = 0 To OPoi.Length - 1
                Ookesu = Math.Round(OPoi(i).Sokt(0) * StenLen + OPoi(i).Sokt(1), HMenKeta, MidpointRounding.AwayFromZero)
                ' The points are taken as sorted by distance: the loop stops at the first point
                ' past the end.
                If Ookesu >= StDou Then
                    If Ookesu > EdSo Then Exit For
                    If Jog = False Then
                        WSten = DspSten_Get_From_DspSokt(OPoi(i), Pat, LineCurveFlag.Cent)
                        Jog = True
                    Else
                        WSSten = DspSten_Get_From_DspSokt(OPoi(i), Pat, LineCurveFlag.Cent)
                        ' A run ends when the display name changes, and its last index, i - 1, is
                        ' stored. For example, names A, A, B, B, B from index 0 give A with index
                        ' 1 and B with index 4.
                        If WSten <> WSSten Then
                            Cb_O測点.Items.Add(WSten)
                            IdX(Cb_O測点.Items.Count - 1) = i - 1
                            WSten = WSSten
                        End If
                    End If
                End If
            Next
            ' The final run is added after the loop; i - 1 is its last index both when Exit For
            ' stopped the loop and when it ran out.
            Cb_O測点.Items.Add(WSten)
            IdX(Cb_O測点.Items.Count - 1) = i - 1
            ' IdX is as long as OudP, and the slots past the item count stay 0.
            CBID = IdX

            Cb_O測点.SelectedIndex = 0

        Catch ex As Exception
            MsgBox(ex.Message & " Cb_OudP_Set")
        End Try
        Return MRet
    End Function

    Public Function OudP_sort(ByVal OudP() As Point3D) As Point3D()
        ' Runs of consecutive points with the same station pair are reordered by signed offset
        ' from WL_Get: left (negative) first, centre 0, then right. Ties keep input order, and the
        ' runs themselves keep their order.
        Dim MRet() As Point3D = Nothing
        Dim WOr(), WReX() As Integer
        Dim WReOudP() As Point3D
        Dim Dan As Double
        Dim WRCnt, WORCnt, Dcnt, W2 As Integer
        Try
            If OudP Is Nothing Then Exit Try

            ReDim WReOudP(OudP.Length - 1)
            ReDim WReX(OudP.Length - 1)
            WRCnt = 0
            ReDim WOr(OudP.Length - 1)
            WORCnt = 0
            WOr(WORCnt) = 0
            WORCnt = 1
            ' The loop runs one past the end so the last run is flushed when i equals the length.
            For i As Integer = 1 To OudP.Length
                If i <> OudP.Length Then
                    ' Each point is compared with the last member of the current run; a match
                    ' jumps to NextP and joins the run.
                    If OudP(WOr(WORCnt - 1)).Sokt(1) = OudP(i).Sokt(1) Then
                        If OudP(WOr(WORCnt - 1)).Sokt(0) = OudP(i).Sokt(0) Then
                            GoTo NextP
                        End If
                    End If
                End If

                If i = OudP.Length Then
                    W2 = 0
                End If
                ' Each member's place is the number of run members with a smaller offset, or the
                ' same offset and a smaller index. This gives a stable sort. For example, a run
                ' [centre, R3, L5] has offsets 0, 3, -5 and becomes L5, centre, R3.
                For j As Integer = 0 To WORCnt - 1
                    Dan = WL_Get(OudP(WOr(j)))

                    Dcnt = 0
                    For k As Integer = 0 To WORCnt - 1
                        If Dan > WL_Get(OudP(WOr(k))) Then
                            Dcnt += 1
                        ElseIf Dan = WL_Get(OudP(WOr(k))) AndAlso _
                            WOr(j) > WOr(k) Then
                            Dcnt += 1
                        End If
                    Next
                    WReX(WRCnt + Dcnt) = WOr(j)
                Next

                ' WRCnt moves past the flushed run, and the point that ended it starts the next
                ' run.
                WRCnt = WRCnt + WORCnt

                WOr(0) = i
                WORCnt = 1
                Continue For
NextP:
                WOr(WORCnt) = i
                WORCnt += 1
            Next

            For i As Integer = 0 To WReX.Length - 1
                WReOudP(i) = OudP(WReX(i))
            Next
            MRet = WReOudP
        Catch ex As Exception
            MsgBox(ex.Message & " OudP_sort")
        End Try
        Return MRet
    End Function

    Private Function WL_Get(ByVal InXYZ As Point3D) As Double
        ' A name starting with "L" or "R" is read as a negative or positive offset, and a trailing
        ' two-character "-x" suffix is dropped first. For example, "L5.25-1" gives -5.25 and "R3"
        ' gives 3; other names give 0, and a parse failure shows a message and gives 0.
        Dim MRet As Double
        Try
            If InXYZ.sten = "" Then
                Return 0
            End If
            If InXYZ.sten.Substring(0, 1) = "L" Then
                Dim st As String = InXYZ.sten.Remove(0, 1)
                Dim mojicount As Integer
                mojicount = st.Length
                ' The suffix is only removed when more than two characters remain and the
                ' second-to-last one is a dash, so "L5-1" gives -5.
                If mojicount > 2 Then
                    If st.Substring(mojicount - 2, 1) = "-" Then
                        Dim En_st As String = st.Remove(mojicount - 2, 2)
                        Return -Double.Parse(En_st)
                    End If
                End If
                Return -Double.Parse(st)

            ElseIf InXYZ.sten.Substring(0, 1) = "R" Then
                Dim st As String = InXYZ.sten.Remove(0, 1)
                Dim mojicount As Integer
                mojicount = st.Length
                If mojicount > 2 Then
                    If st.Substring(mojicount - 2, 1) = "-" Then
                        Dim En_st As String = st.Remove(mojicount - 2, 2)
                        Return Double.Parse(En_st)
                    End If
                End If
                Return Double.Parse(st)
            Else
                Return 0
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " WL_Get")
        End Try
        Return MRet
    End Function

    Public Sub OutXYZ_Clear(ByRef OutXYZ() As Point3D)
        If OutXYZ Is Nothing Then Exit Sub
        Try
            For i As Integer = 0 To OutXYZ.Length - 1
                ' NSok entries 0 to 9 are cleared, so each point's NSok must have at least 10
                ' entries.
                For j As Integer = 0 To 9
                    OutXYZ(i).NSok(j) = Nothing
                Next
            Next

        Catch ex As Exception
            MsgBox(ex.Message & " OutXYZ_Clear")
        End Try
    End Sub
    ''******************************************************
    ''　線形描画の為の必要行確保
    Public Function Get_Set_LineNo(ByVal LineData() As Point3D) As Integer
        ' The row count is 6 plus the number of leading points with ctrl0 100 and a non-empty
        ' name, counting up to the first point that fails. For example, ctrl0 values 100, 100, 9
        ' give 8.
        Dim MRet As Integer = 6         ' default用地２線形１WS,L,R

        Try
            If LineData Is Nothing Then Exit Try
            Dim PCnt As Integer
            PCnt = 0

            For i As Integer = 0 To LineData.Length - 1
                If LineData(i).ctrl0 <> 100 OrElse LineData(i).sten = "" Then Exit For
                PCnt += 1
            Next

            MRet = MRet + PCnt

        Catch ex As Exception
            MsgBox(ex.Message & " Get_Set_LineNo")
        End Try

        Return MRet

    End Function


    '''
    '''	<summary>
    '''	2016.12.01 追加
    '''	</summary>
    '''	<param name="StenLen"></param>
    '''	<returns></returns>
    '''	<remarks>
    '''	</remarks>
    Public Function CntPCad_Get(ByVal LineXYZ() As Point3D, _
                                ByVal AllData() As Point3D, _
                                ByVal StSten As String, _
                                ByVal EdSten As String, _
                                ByVal StenLen As Double) As Point3D
        ' Only the first point in the start-to-end distance range is examined. It is returned
        ' unless it is an arbitrary or width point of kind 2 or 3. A point past the end, or a
        ' refused point, gives a default Point3D.
        Dim MRet As New Point3D
        Try
            Dim LSokt, LEdId, WSokt As Double

            WSokt = Math.Round(WStenLen_Get_Line(StSten, StenLen, LineXYZ), HMenKeta, MidpointRounding.AwayFromZero)
            LEdId = Math.Round(WStenLen_Get_Line(EdSten, StenLen, LineXYZ), HMenKeta, MidpointRounding.AwayFromZero)

            Dim Cnt1, Cnt2 As Integer
            For i As Integer = 0 To AllData.Length - 1
                LSokt = Math.Round(AllData(i).Sokt(0) * StenLen + AllData(i).Sokt(1), HMenKeta, MidpointRounding.AwayFromZero)
                ' The data is taken as ordered by distance, because the loop stops at the first
                ' point beyond the end.
                If LSokt >= WSokt Then
                    If LSokt > LEdId Then
                        Exit For
                    Else
                        If PatJudgeWriter(AllData(i), LineCurveFlag.任意測点, Cnt1) OrElse _
                            PatJudgeWriter(AllData(i), LineCurveFlag.幅員測点, Cnt2) Then
                            If Cnt1 <> 2 AndAlso _
                                Cnt1 <> 3 AndAlso _
                                Cnt2 <> 2 AndAlso _
                                Cnt2 <> 3 Then
                                MRet = AllData(i)
                                Exit For
                            Else
                                Exit For
                            End If
                        Else
                            MRet = AllData(i)
                            Exit For
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message & " Sok_Segment_Chk")
        End Try
        Return MRet
    End Function
    Public Function Sok_Segment_Chk(ByVal LineXYZ() As Point3D, _
                                     ByVal AnsPCad() As Point3D, _
                                     ByVal StSten As String, _
                                     ByVal EdSten As String, _
                                     ByVal StenLen As Double) As Point3D()
        ' The points whose rounded station distance lies between the start and end distances are
        ' kept, in input order. When nothing is in range the result is empty, and on an exception
        ' the input array is returned unchanged.
        Dim MRet() As Point3D = AnsPCad
        Try
            Dim WAns(AnsPCad.Length - 1) As Point3D
            Dim StId As Integer
            StId = 0
            Dim LSokt, LEdId, WSokt As Double

            WSokt = Math.Round(WStenLen_Get_Line(StSten, StenLen, LineXYZ), HMenKeta, MidpointRounding.AwayFromZero)
            LEdId = Math.Round(WStenLen_Get_Line(EdSten, StenLen, LineXYZ), HMenKeta, MidpointRounding.AwayFromZero)


            For i As Integer = 0 To AnsPCad.Length - 1
                LSokt = Math.Round(AnsPCad(i).Sokt(0) * StenLen + AnsPCad(i).Sokt(1), HMenKeta, MidpointRounding.AwayFromZero)
                If LSokt >= WSokt Then
                    If LSokt > LEdId Then
                        Exit For
                    Else
                        WAns(StId) = AnsPCad(i)
                        StId += 1
                    End If
                End If
            Next

            ' StId counts the kept points, so ReDim Preserve trims to exactly those.
            ReDim Preserve WAns(StId - 1)

            MRet = WAns
        Catch ex As Exception
            MsgBox(ex.Message & " Sok_Segment_Chk")
        End Try
        Return MRet
    End Function
    ''****************************************************
    '''	<summary>
    '''	「座標点合わせを行い測点が昇順もしくは降順になっているかを判定する」処理
    '''	</summary>
    '''	<param name="LineIP">座標点合わせを行う対象の座標サーバポイントの配列。</param>
    '''	<param name="LineXYZ">当該線形の3次元の座標の配列 </param>
    '''	<returns>
    ''' 戻り値：    合わせ可能：=True,合わせ可能：=False
    ''' </returns>
    Public Function Line_LHA_JG(ByVal LineIP() As Point3D, ByVal LineXYZ() As Point3D, ByRef ErrIP As Integer) As Boolean
        ' Each pair of consecutive IPs is checked against the straight-type points of LineXYZ,
        ' starting after the points consumed by the previous pair. ErrIP stays -9 on success and
        ' receives the IP number i on the first failure.
        Dim MRet As Boolean = True
        ErrIP = -9
        Try
            Dim Cp() As Point3D = New Point3D(1) {}
            Cp(0) = LineIP(0)
            Dim Dcnt As Integer = 0
            Dim Chkd(1) As Double
            For i As Integer = 1 To LineIP.Length - 1
                Dim CId As Integer = 0
                Cp(1) = LineIP(i)

                Dim j As Integer
                For j = Dcnt To LineXYZ.Length - 1
                    ' Only straight-type points are tested, with the same rule as
                    ' Line_Write_JG_Set: Vec -999, or Data(0) = 0 with Data(1) > 0.
                    If LineXYZ(j).Vec = -999 OrElse (LineXYZ(j).Data(0) = 0 AndAlso LineXYZ(j).Data(1) > 0) Then
                        ' ctrl1 holds the IP number; reaching the next IP's number ends the scan
                        ' for this pair.
                        If i + 1 = LineXYZ(j).ctrl1 Then Exit For
                        If i = LineXYZ(j).ctrl1 Then
                            Chkd(1) = Math.Abs(Math.Round(JudgePointOnLine(Cp, LineXYZ(j)), HMenKeta + 1, MidpointRounding.AwayFromZero))
                            ' At the point numbered i, the rounded absolute result of
                            ' JudgePointOnLine must be at least the previous point's value. For
                            ' example, 3.5 after 3.2 passes, while 3.0 after 3.2 fails with ErrIP
                            ' = i.
                            If Chkd(1) >= Chkd(0) Then
                                Exit For
                            Else
                                MRet = False
                                ErrIP = i
                                Exit Try
                            End If
                        End If
                        Chkd(0) = Math.Round(JudgePointOnLine(Cp, LineXYZ(j)), HMenKeta + 1, MidpointRounding.AwayFromZero)
                        ' -9 from JudgePointOnLine fails the check for this pair.
                        If Chkd(0) = -9 Then
                            MRet = False
                            ErrIP = i
                            Exit Try
                        End If
                        Chkd(0) = Math.Abs(Chkd(0))
                        If W_LineCtl_Chk(LineXYZ(j)) = True Then
                            Exit For
                        End If
                    End If
                Next
                ' The next pair continues after the last point examined, and both stored values
                ' are reset.
                Dcnt = j + 1
                Cp(0) = LineIP(i)
                Chkd(0) = 0
                Chkd(1) = 0
            Next

        Catch ex As Exception
            MsgBox(ex.Message & " Line_LHA_JG")
        End Try
        Return MRet
    End Function

    ''****************************************************
    '''	<summary>
    '''	線形回転チェック
    '''	</summary>
    '''	<param name="LineIP"></param>
    '''	<param name="LineXYZ"></param>
    '''	<param name="ErrIP"></param>
    '''	<returns></returns>
    '''	<remarks>
    '''	</remarks>
    Public Function Line_RDir_JG(ByVal LineIP() As Point3D, ByVal LineXYZ() As Point3D, ByRef ErrIP As Integer) As Boolean
        ' For each interior point whose control text contains "SP", the circle through it and its
        ' neighbours gives a turning sense, which is compared with the sense stored in ctrl0.
        ' Every mismatch sets the result to False, and the loop goes on, so ErrIP ends as the
        ' ctrl1 of the last mismatch.
        Dim MRet As Boolean = True
        ErrIP = -9
        Dim Jogao As Point3D
        Dim Zpp, Elll As Double
        Try
            Dim Cp(2) As Point3D
            Dim KekaJog, WKeKa As 定数

            For i As Integer = 0 To LineXYZ.Length - 1
                If i > 0 AndAlso _
                    i < LineXYZ.Length - 1 Then
                    If LineXYZ(i).ctl.Contains("SP") = True Then
                        Cp(0) = LineXYZ(i - 1)
                        Cp(1) = LineXYZ(i)
                        Cp(2) = LineXYZ(i + 1)
                        KekaJog = LineXYZ(i).ctrl0
                        ' Get_Cir_3P returns the circle's centre and passes a direction back in
                        ' Zpp; Elll is the bearing from that centre to the first point.
                        Jogao = Get_Cir_3P(Cp(0), _
                                           Cp(1), _
                                           Cp(2), _
                                           Zpp)
                        Elll = cal_ang(Jogao, Cp(0))
                        ' When Zpp equals that bearing plus π/2 after rounding, the turn counts as
                        ' 順転; anything else counts as 逆転.
                        If Math.Round(Zpp, HMenKeta, MidpointRounding.AwayFromZero) = _
                        Math.Round(Elll + (Math.PI / 2), HMenKeta, MidpointRounding.AwayFromZero) Then
                            WKeKa = 定数.順転
                        Else
                            WKeKa = 定数.逆転
                        End If
                        If KekaJog <> WKeKa Then
                            MRet = False
                            ErrIP = LineXYZ(i).ctrl1
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message & " Line_RDir_JG")
        End Try

        Return MRet
    End Function

    ''*****************************************************
    '''	<summary>
    '''	GOOD!! : 2017.08.07
    '''	</summary>
    '''	<param name="LineXYZ"></param>
    '''	<param name="StEdSok"></param>
    '''	<param name="StenLen"></param>
    '''	<returns></returns>
    '''	<remarks></remarks>
    Public Function Calc_Seg_Chk(ByVal LineXYZ() As Point3D, _
                                 ByVal StEdSok As String, _
                                 ByVal StenLen As Double, _
                                 ByVal BKSok() As Point3D) As Boolean
        ' The station picked in the combo box must lie between the first and last points of the
        ' alignment. For example, ends at 0 and 500 and a picked distance of 520 give False. An
        ' exception leaves the result True.
        Dim MRet As Boolean = True
        Dim OpeRet As Operation
        Try
            Dim WGetSten As String
            Dim Solen, ESolen As Double

            WGetSten = GetDspSten_From_CB(LineXYZ, _
                                            StEdSok, _
                                            StenLen, _
                                            BKSok)

            ' The status from StenLen_Get is not examined; only the rounded distance is compared.
            Solen = Math.Round(StenLen_Get(WGetSten, _
                        StenLen, Operation.ALL, OpeRet), HMenKeta, MidpointRounding.AwayFromZero)
            '---開始測点、終点測点処理
            Dim StSolen, EdSolen As Double
            StSolen = Math.Round(PtenLen_Get(LineXYZ(0), StenLen, Operation.ALL), HMenKeta, MidpointRounding.AwayFromZero)
            EdSolen = Math.Round(PtenLen_Get(LineXYZ(LineXYZ.Length - 1), StenLen, Operation.ALL), HMenKeta, MidpointRounding.AwayFromZero)

            If Solen < StSolen OrElse Solen > EdSolen Then
                MRet = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " Calc_Seg_Chk")
        End Try
        Return MRet
    End Function

    Public Function LenDiv_Chk(ByVal chkS As String, _
                               ByVal stDoub As Double) As String
        ' A text that parses to a positive number is returned unchanged. Zero, negatives and text
        ' that does not parse are replaced by stDoub as text. For example, "12" stays "12", while
        ' "0" or "abc" becomes stDoub.
        Dim MRet As String = chkS
        Try
            Try
                Dim TOk As Double = Double.Parse(chkS)
                If TOk <= 0 Then
                    MRet = stDoub.ToString
                End If
            Catch ex As Exception
                MRet = stDoub.ToString
            End Try

        Catch ex As Exception
            MsgBox(ex.Message & " LenDiv_Chk")
        End Try

        Return MRet
    End Function

End Module
