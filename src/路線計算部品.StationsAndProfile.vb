' Places station points on a plan route and builds a vertical profile for that route.
' Line_Cal_From_NSok and Merge_NSok put station labels or elevation stations onto the route. They
' either interpolate a new point between the IPs that IPSet_Get returns, or tag a route point that
' already sits at the station, using NSok_Set and HSok_Set. DivSok_Get makes evenly spaced
' intermediate stations. HLine_Make turns vertical IPs into begin, middle and end curve points
' that carry grades and curve length, and HPla_Line then gives each route point its elevation
' through Line_Cal_Verti. Chainage everywhere is Sokt(0)*StenLen + Sokt(1), and a point with r of
' 100 or more is treated as a profile point.
Imports IxleVan.初期設定
Partial Module 路線計算部品

    ''' <summary>
    ''' Returns only the points that had to be newly interpolated between route points, in NSokData
    ''' order. Stations that land exactly on an existing route point are written into InData in
    ''' place, so the caller must use both the return value and the updated InData.
    ''' </summary>
    Public Function Line_Cal_From_NSok(ByVal LineP() As Point3D, ByRef InData() As Point3D, _
                                       ByVal NSokData As Point3D(), ByVal StenLen As Double, ByVal SokPat As LineCurveFlag) As Point3D()
        Line_Cal_From_NSok = Nothing
        If NSokData Is Nothing = False Then
            If InData Is Nothing = False Then
                Dim SetStCase As Operation
                ' Converts only the first station, with a length of 1, to check that the station
                ' format is usable; the converted value is discarded. If it reports NG the
                ' function returns Nothing.
                StenLen_Get(NSokData(0).sten, 1, Operation.ALL, SetStCase)
                If SetStCase <> Operation.NG Then
                    ' The first and last route points set the chainage range, rounded to HMenKeta
                    ' decimals in the same way as each station, so an equality test later can
                    ' match exactly.
                    Dim NSokF As Double = Math.Round(InData(0).Sokt(0) * StenLen + InData(0).Sokt(1), HMenKeta, MidpointRounding.AwayFromZero)
                    Dim NSokT As Double = Math.Round(InData(InData.Length - 1).Sokt(0) * StenLen + InData(InData.Length - 1).Sokt(1), HMenKeta, MidpointRounding.AwayFromZero)
                    Dim NSok As Double
                    Dim SetCase As Operation
                    Dim Dst As Double
                    Dim kasokuL As Double
                    Dim JissokuL As Double
                    Dim Setsu As Point3D()
                    ' At most one new point per station is possible, so RData is sized to the
                    ' station count and trimmed to k at the end.
                    Dim RData(NSokData.Length - 1) As Point3D
                    Dim k As Integer = 0
                    Try
                        Dim i As Integer
                        Dim j As Integer
                        Dim m As Integer
                        Dim n As Integer
                        For i = 0 To NSokData.Length - 1
                            NSok = Math.Round(StenLen_Get(NSokData(i).sten, StenLen, Operation.ALL, SetCase), HMenKeta, MidpointRounding.AwayFromZero)
                            ' Stations outside the route's chainage range are silently skipped.
                            If NSok >= NSokF And NSok <= NSokT Then
                                '範囲内である場合
                                JissokuL = InData(0).Sokt(0) * StenLen + InData(0).Sokt(1)
                                kasokuL = Math.Round(JissokuL, HMenKeta, MidpointRounding.AwayFromZero)
                                For j = 0 To InData.Length - 1
                                    Setsu = Nothing
                                    If InData(j).ctrl1 > 0 Then
                                        Setsu = IPSet_Get(InData, j)
                                        JissokuL += Setsu(1).Data(3)
                                        kasokuL = Math.Round(JissokuL, HMenKeta, MidpointRounding.AwayFromZero)
                                    End If
                                    ' The first IP whose running chainage passes the station
                                    ' closes the segment that holds it. Setsu is Nothing until an
                                    ' IP has been reached, so non-IP points can never trigger
                                    ' interpolation.
                                    If kasokuL > NSok And Setsu Is Nothing = False Then
                                        '内挿座標計算
                                        Dst = NSok - (kasokuL - Setsu(1).Data(3))
                                        ' The point calculator is chosen from the element flags of
                                        ' this IP and the previous IP. The Ke cases pass 順転 or 逆転
                                        ' to tell CalcCurvePoint which direction to measure in.
                                        Select Case Get_Poi_Case(Setsu(1))
                                            Case LineCurveFlag.L
                                                Select Case Get_Poi_Case(Setsu(0))
                                                    Case LineCurveFlag.L, LineCurveFlag.Ka
                                                        RData(k) = CalcLeftPoint(LineP, Setsu, 1, Dst, StenLen)
                                                    Case LineCurveFlag.R
                                                        RData(k) = CalcRightPoint(LineP, Setsu, 1, Dst, StenLen)
                                                    Case LineCurveFlag.Ke
                                                End Select
                                            Case LineCurveFlag.R
                                                RData(k) = CalcRightPoint(LineP, Setsu, 1, Dst, StenLen)
                                            Case LineCurveFlag.Ka
                                                Select Case Get_Poi_Case(Setsu(0))
                                                    Case LineCurveFlag.L, LineCurveFlag.Ka
                                                        RData(k) = CalcLeftPoint(LineP, Setsu, 1, Dst, StenLen)
                                                    Case LineCurveFlag.R
                                                        RData(k) = CalcRightPoint(LineP, Setsu, 1, Dst, StenLen)
                                                    Case LineCurveFlag.Ke
                                                        RData(k) = CalcCurvePoint(LineP, Setsu, 1, 定数.逆転, Dst, StenLen)
                                                End Select
                                            Case LineCurveFlag.Ke
                                                Select Case Get_Poi_Case(Setsu(0))
                                                    Case LineCurveFlag.Ka
                                                        RData(k) = CalcCurvePoint(LineP, Setsu, 1, 定数.順転, Dst, StenLen)
                                                    Case LineCurveFlag.R
                                                        RData(k) = CalcRightPoint(LineP, Setsu, 1, Dst, StenLen)
                                                    Case LineCurveFlag.L, LineCurveFlag.Ke
                                                        RData(k) = CalcCurvePoint(LineP, Setsu, 1, 定数.逆転, Dst, StenLen)
                                                End Select
                                            Case LineCurveFlag.NG
                                        End Select
                                        ' The new point takes the station's display station number
                                        ' and offset, so it reads with the station's labels rather
                                        ' than the route's.
                                        Para_Set(RData(k), SokPat, 0)
                                        RData(k).DsPSokt(0) = NSokData(i).DsPSokt(0)
                                        RData(k).DsPSokt(1) = NSokData(i).DsPSokt(1)
                                        With RData(k)
                                            Select Case SokPat
                                                Case LineCurveFlag.任意測点, LineCurveFlag.幅員測点
                                                    ' Finds the first empty label slot. If none is
                                                    ' empty, the loop leaves m one past the end, and the
                                                    ' ReDim then adds exactly one slot.
                                                    For m = 0 To .NSok.Length - 1
                                                        If .NSok(m) Is Nothing Then Exit For
                                                    Next
                                                    If m > .NSok.Length - 1 Then
                                                        ReDim Preserve .NSok(m) '任意測点はNoをリセット
                                                    End If
                                                    .NSok(m) = NSokData(i).NSok(0)
                                                    ' A point with no ctl text gets ctrl1 cleared, so
                                                    ' the inserted point is not counted as an IP by
                                                    ' later walks such as IPSet_Get.
                                                    If .ctl = Nothing Then .ctrl1 = 0
                                                Case LineCurveFlag.標高測点
                                                    .ctl += NSokData(i).ctl
                                                    ' Stores the station's index plus 100.
                                                    ' Line_Cal_Verti subtracts 100 to find this station
                                                    ' again in the profile list, so NSokData must be
                                                    ' that profile list for 標高測点.
                                                    .r = i + 100
                                                    .z = NSokData(i).z
                                                    .Sokt(2) = NSokData(i).Sokt(2)
                                                    .Sokt(3) = NSokData(i).Sokt(3)
                                                    .Sokt(4) = NSokData(i).Sokt(4)
                                            End Select
                                        End With
                                        k += 1
                                        Exit For
                                    ElseIf kasokuL = NSok Then
                                        With InData(j)
                                            Select Case SokPat
                                                Case LineCurveFlag.任意測点, LineCurveFlag.幅員測点
                                                    For n = 0 To .NSok.Length - 1
                                                        If .NSok(n) Is Nothing Then Exit For
                                                    Next
                                                    If n > .NSok.Length - 1 Then
                                                        ReDim Preserve .NSok(n) '任意測点はNoをリセット
                                                    End If
                                                    .NSok(n) = NSokData(i).NSok(0)
                                                Case LineCurveFlag.標高測点
                                                    .ctl += NSokData(i).ctl
                                                    .r = i + 100
                                                    .z = NSokData(i).z
                                                    .Sokt(2) = NSokData(i).Sokt(2)
                                                    .Sokt(3) = NSokData(i).Sokt(3)
                                                    .Sokt(4) = NSokData(i).Sokt(4)
                                            End Select
                                        End With
                                        Para_Set(InData(j), SokPat, 0)
                                        InData(j).DsPSokt(0) = NSokData(i).DsPSokt(0)
                                        InData(j).DsPSokt(1) = NSokData(i).DsPSokt(1)
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                        ' k counts the interpolated points only, so points tagged in place do not
                        ' take up room in the result.
                        ReDim Preserve RData(0 To k - 1)
                        Line_Cal_From_NSok = RData
                    Catch ex As Exception
                        MsgBox(ex.Message & " Line_Cal_From_NSok")
                    End Try
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns three entries: the nearest IP at or before Idx (or point 0), the point at Idx, and
    ''' the next IP after it. For example, with IPs at 2 and 8 and Idx 5, the result is {InData(2),
    ''' InData(5), InData(8)}.
    ''' </summary>
    Public Function IPSet_Get(ByVal InData As Point3D(), ByVal Idx As Integer) As Point3D()
        IPSet_Get = Nothing
        ' An entry that is not found stays at the default Point3D. Idx 0 leaves slot 0 empty, and
        ' the last index leaves slot 2 empty.
        Dim RData(2) As Point3D
        RData(1) = InData(Idx)
        Try
            Dim i As Integer
            Dim j As Integer
            For i = Idx - 1 To 0 Step -1
                If InData(i).ctrl1 > 0 Or i = 0 Then
                    RData(0) = InData(i)
                    Exit For
                End If
            Next
            If Idx <> InData.Length - 1 Then
                For j = Idx + 1 To InData.Length - 1
                    ' When Idx is 0, the Idx = 0 test takes the very next point even if it is not
                    ' an IP.
                    If InData(j).ctrl1 > 0 Or Idx = 0 Then
                        RData(2) = InData(j)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " IPSet_Get")
        End Try
        IPSet_Get = RData
    End Function

    'InData:結果を出力したい路線
    'NSokP:管理測点
    '管理測点を路線に結果出力する場合
    Public Function Merge_NSok(ByVal InData As Point3D(), ByVal NSokP As Point3D(), _
                               ByVal StenLen As Double, ByVal SokPat As LineCurveFlag) As Point3D()
        ' A missing or empty station list, or a missing route, returns InData unchanged.
        If NSokP Is Nothing = True Then
            Merge_NSok = InData
            Exit Function
        ElseIf InData Is Nothing = True Then
            Merge_NSok = InData
            Exit Function
        ElseIf NSokP.Length = 0 Then
            Merge_NSok = InData
            Exit Function
        End If
        Merge_NSok = Nothing
        ' Each route point and each station can add at most one entry, so the combined length is
        ' an upper bound; it is trimmed to k at the end.
        Dim RData(InData.Length + NSokP.Length - 1) As Point3D
        Dim k As Integer = 0
        Try
            Dim i As Integer
            Dim j As Integer
            Dim SetCase As Operation
            ' DtC is the route index the next scan resumes from. RepatJ holds the last route index
            ' already written, so the same route point is never copied twice when a scan restarts
            ' there.
            Dim DtC As Integer = 0  '計算する管データ数（初期値は0）
            Dim RepatJ As Integer '未割り当ての管の重なりを判断する変数
            Dim p As Integer = 0
            Dim KanTao As Integer
            RepatJ = -9

            SetCase = Operation.RUN
            Do While SetCase = Operation.RUN
                KanTao = -9                                                         '管をセットした場合は道をセットするためにKantaoのカウンタを初期化
                ' For 任意測点 each pass picks the unprocessed station with the smallest chainage and
                ' marks it with ctrl3 = 9. This sorts the stations without reordering the array,
                ' and the mark stays on the caller's array. Other patterns take stations in their
                ' given order through p.
                If SokPat = LineCurveFlag.任意測点 Then
                    For i = 0 To NSokP.Length - 1                       '検索してすでにセットされている管は除く
                        If NSokP(i).ctrl3 <> 9 Then
                            KanTao = i                                  '管の計算が終わっているものは除外したループカウンター代入
                            For j = 0 To NSokP.Length - 1
                                If NSokP(j).ctrl3 <> 9 Then
                                    If NSokP(j).Sokt(0) * StenLen + NSokP(j).Sokt(1) < NSokP(KanTao).Sokt(0) * StenLen + NSokP(KanTao).Sokt(1) Then
                                        '並び替え及び既に登場している管を除く
                                        KanTao = j                      '最小の管の記憶
                                    End If
                                End If
                            Next
                            NSokP(KanTao).ctrl3 = 9                                 '既にセットされている管
                            Exit For
                        End If
                    Next
                Else
                    If NSokP.Length > p Then
                        KanTao = p
                        p += 1
                    Else
                        KanTao = -9
                    End If
                End If

                '結果出力データが１つでもあった場合の繰り返し
                For j = DtC To InData.Length - 1
                    ' KanTao -9 means every station has been placed, so the rest of the route is
                    ' copied as it is and the outer loop then finishes.
                    If KanTao = -9 Then
                        If RepatJ <> j Then
                            k += 1
                            RData(k - 1) = InData(j)                                '管がない場合は道路のみの座標を書き込む
                        End If
                    Else
                        ' The station coincides with route point j when they are closer than 100
                        ' times the CAD tolerance.
                        If cal_lng(NSokP(KanTao), InData(j), False) < CadParameters.精度 * 100 Then             '管と道路の距離の計算がゼロに近い場合
                            If k > 0 Then                                               '最初以外
                                ' If the previous output entry is already at this station's
                                ' position, k is not advanced, so the station's data merges into
                                ' that entry instead of creating a duplicate.
                                If (cal_lng(RData(k - 1), NSokP(KanTao), False)) < CadParameters.精度 * 100 Then   '最初以外の場合は同じ管の重複を見つけ次第とばす
                                    GoTo Tobasu
                                Else
                                    k += 1
                                End If
                            Else
                                k += 1
                            End If
Tobasu:
                            ' An empty Data marks a slot that nothing has been written to yet, so
                            ' the route point is copied in only the first time.
                            If RData(k - 1).Data Is Nothing Then                                 'はじめて見つかる管
                                RData(k - 1) = InData(j)                                       '管と道路が重なっている場合は管を書き込む
                                RepatJ = j
                            End If
                            Select Case SokPat
                                Case LineCurveFlag.任意測点, LineCurveFlag.幅員測点
                                    NSok_Set(RData(k - 1), NSokP(KanTao))                 '管と道の測点書き込み
                                Case LineCurveFlag.標高測点
                                    HSok_Set(RData(k - 1), NSokP(KanTao))
                            End Select
                            Para_Set(RData(k - 1), SokPat, 0)                                 '管のパラメーター書き込み
                            DtC = j
                            Exit For
                        Else
                            ' The station lies before route point j but not on it. It is either
                            ' merged into the previous output entry, when that entry is at the
                            ' same position, or inserted as a point of its own. DtC = j keeps
                            ' point j for the next pass.
                            If NSokP(KanTao).Sokt(0) * StenLen + NSokP(KanTao).Sokt(1) < InData(j).Sokt(0) * StenLen + InData(j).Sokt(1) Then
                                If RData Is Nothing = False Then
                                    If cal_lng(RData(k - 1), NSokP(KanTao), False) < CadParameters.精度 * 100 Then
                                        Select Case SokPat
                                            Case LineCurveFlag.任意測点, LineCurveFlag.幅員測点
                                                NSok_Set(RData(k - 1), NSokP(KanTao))
                                            Case LineCurveFlag.標高測点
                                                HSok_Set(RData(k - 1), NSokP(KanTao))
                                        End Select
                                        Para_Set(RData(k - 1), SokPat, 0)
                                    Else
                                        k += 1
                                        RData(k - 1) = NSokP(KanTao)
                                    End If
                                Else
                                    k += 1
                                    RData(k - 1) = NSokP(KanTao)
                                End If
                                DtC = j
                                Exit For
                            Else
                                ' Route point j comes before the station, so it is copied out and
                                ' the scan moves on.
                                If RepatJ <> j Then
                                    k += 1
                                    RData(k - 1) = InData(j)                                        '管と道路が重なっていない場合は管を書き込む
                                    RepatJ = j
                                End If
                            End If
                        End If
                    End If
                Next
                ' The For loop ran to the end without an Exit For, which happens only when no
                ' station was placed in this pass. Any station that lies beyond the last route
                ' point is therefore never written.
                If j > InData.Length - 1 Then
                    SetCase = Operation.OK
                End If
            Loop
            ReDim Preserve RData(0 To k - 1)
        Catch ex As Exception
            MsgBox(ex.Message & " Merge_NSok")
            Exit Function
        End Try
        Merge_NSok = RData
    End Function

    ''' <summary>
    ''' Adds the station's ctl text and copies its profile values onto the route point: z, r, and
    ''' Sokt(2) to Sokt(4), which HLine_Make fills with curve length and incoming and outgoing
    ''' grade.
    ''' </summary>
    Private Sub HSok_Set(ByRef LineP As Point3D, ByVal NSokP As Point3D)
        Try
            LineP.ctl += NSokP.ctl
            LineP.r = NSokP.r
            LineP.z = NSokP.z
            LineP.Sokt(2) = NSokP.Sokt(2)
            LineP.Sokt(3) = NSokP.Sokt(3)
            LineP.Sokt(4) = NSokP.Sokt(4)
        Catch ex As Exception
            MsgBox(ex.Message & " HSok_Set")
        End Try
    End Sub

    ''' <summary>
    ''' Appends the station's first label to the route point's label list, growing the list by one
    ''' slot when every slot is already filled.
    ''' </summary>
    Private Sub NSok_Set(ByRef LineP As Point3D, ByVal NSokP As Point3D)
        Try
            Dim i As Integer
            For i = 0 To LineP.NSok.Length - 1
                If LineP.NSok(i) Is Nothing Then Exit For
            Next                            '空白の測点検索
            If i > LineP.NSok.Length - 1 Then
                ReDim Preserve LineP.NSok(i)
            End If
            LineP.NSok(i) = NSokP.NSok(0)
        Catch ex As Exception
            MsgBox(ex.Message & " NSok_Set")
        End Try
    End Sub

    ''' <summary>
    ''' Makes DivN - 1 intermediate stations inside each interval between consecutive display
    ''' stations of OutData. For example, with DivN 4 and a 20 m interval, points are placed at
    ''' offsets 5, 10 and 15. A DivN of 1 or less returns Nothing.
    ''' </summary>
    Public Function DivSok_Get(ByVal OutData As Point3D(), ByVal StenLen As Double, ByVal DivN As Integer, ByVal BKSok As Point3D()) As Point3D()
        DivSok_Get = Nothing
        Dim RData As Point3D() = Nothing
        If DivN > 1 Then
            If OutData Is Nothing = True Then Exit Function
            Dim S As Integer = OutData(0).DsPSokt(0)
            Dim E As Integer = OutData(OutData.Length - 1).DsPSokt(0)
            ' k is the chainage of the display station that holds the first point: the point's
            ' chainage minus its offset within that station.
            Dim k As Double = PtenLen_Get(OutData(0), StenLen, Operation.ALL) - OutData(0).DsPSokt(1)
            ReDim RData(OutData.Length + DivN * (E - S) * 2)
            Dim j As Integer = 0
            Try
                Dim i As Integer
                ' Get_Brake_Len supplies each interval's length with the break stations BKSok
                ' applied, so unequal intervals are divided correctly. k then moves forward by
                ' that length.
                For i = S + 1 To E
                    Dim Len As Double = RouteCalculation.Get_Brake_Len(i, BKSok, StenLen)
                    Dim Kyori As Double = Len / DivN
                    Dim DivI As Integer
                    For DivI = 2 To DivN
                        With RData(j)
                            .Line_New(定数.ONN)
                            .sten = LenSten_Get(k + Kyori * (DivI - 1), StenLen)
                            ' Each generated point is labelled with the station that opens its
                            ' interval and with its offset from that station.
                            .DsPSokt(0) = i - 1
                            .DsPSokt(1) = Kyori * (DivI - 1)
                        End With
                        j += 1
                    Next
                    k += Len
                Next
                ' If the first and last points share a display station, no point is produced and
                ' the result is empty.
                ReDim Preserve RData(j - 1)
            Catch ex As Exception
                MsgBox(ex.Message & " DivSok_Get")
            End Try
            DivSok_Get = RData
        End If
    End Function

    ''' <summary>
    ''' Returns the elevation at distance Len along a vertical curve. The curve is found through
    ''' InP(Idx).r - 100, which must point at the middle (VS) entry of HLine with VB just before it
    ''' and VE just after it.
    ''' </summary>
    Private Function Line_Cal_Verti(ByVal HLine As Point3D(), ByVal InP As Point3D(), ByVal Idx As Integer, _
                                    ByVal Len As Double, ByVal Dir As 定数) As Double
        Line_Cal_Verti = Nothing
        Try
            ' The neighbouring profile points are read at i - 1 and i + 1, so i must not be the
            ' first or last entry of HLine.
            Dim i As Integer = InP(Idx).r - 100
            Dim VLine(2) As Point3D
            ' The three elevations are laid out at x = 0, 1 and 2. The sign of the y from
            ' Cal_Zzrte decides whether the curve offset is added or subtracted.
            VLine(0).DtSet(0, HLine(i - 1).z, 0)
            VLine(1).DtSet(1, HLine(i).z, 0)
            VLine(2).DtSet(2, HLine(i + 1).z, 0)
            Dim Ang As Double = cal_ang(VLine(0), VLine(1))
            Dim Zzrte As Point3D = Cal_Zzrte(VLine(0), VLine(2), Ang)
            Dim Zero As Double
            Dim dnd As Integer = 1
            Dim h As Double
            If Zzrte.y < 0 Then dnd = -1
            ' Parabolic offset |g1 - g2| * L² / (2 * curve length). For example, grades 0.02 and
            ' -0.01 with curve length 60 and L 30 give 0.03 * 900 / 120 = 0.225.
            Zero = (100 * Math.Abs(InP(Idx).Sokt(3) - InP(Idx).Sokt(4)) * (Len ^ 2)) / (200 * InP(Idx).Sokt(2))
            ' 順転 measures from the VB point along the incoming grade, and 逆転 measures back from
            ' the VE point along the outgoing grade.
            If Dir = 定数.順転 Then
                h = HLine(i - 1).z + Len * InP(Idx).Sokt(3)
            Else
                h = HLine(i + 1).z - Len * InP(Idx).Sokt(4)
            End If
            ' On an exception the function returns 0.
            Line_Cal_Verti = h + Zero * dnd
        Catch ex As Exception
            MsgBox(ex.Message & " Line_Cal_Verti")
        End Try
    End Function

    ''' <summary>
    ''' Turns vertical IPs into profile points. Each interior IP with a curve length Vec &gt; 0
    ''' becomes three points, VB at half the curve length before it, VS at the IP and VE at half the
    ''' curve length after it; every other IP becomes one point with r = 100.
    ''' </summary>
    Public Function HLine_Make(ByVal OutXYZ() As Point3D, ByRef HData() As Point3D, ByVal StenLen As Double, ByVal BKSok() As Point3D) As Point3D()
        Dim RData As Point3D() = Nothing
        ' Returns Nothing when there is no profile data or no plan route.
        If HData(0).Data Is Nothing = True Then Exit Function
        If OutXYZ Is Nothing = True Then Exit Function
        ' Each IP produces at most three points, so HData.Length * 3 entries are always enough.
        ReDim RData(HData.Length * 3)
        Dim i As Integer = 0
        Dim VecNo As Integer = 1
        Dim scase As Operation
        ' HData is sorted by chainage in the caller's own array, because it is passed ByRef, so
        ' neighbouring grades are taken between consecutive IPs.
        HData = Sort_Sten_XYZ(HData, StenLen)
        Try
            Dim j As Integer
            Dim s0 As Double
            Dim s1 As Double
            Dim s2 As Double
            Dim Dnx1 As Double
            Dim Dnx2 As Double
            Dim dz1 As Double
            Dim dz2 As Double
            Dim dnp As Double()
            Dim ep As Double()
            Dim pp As Double()
            Dim sp As Double()
            Dim sx As Double()
            Dim dx As Double
            For j = 0 To HData.Length - 1
                s0 = StenLen_Get(HData(j).sten, StenLen, Operation.ALL, scase)
                ' The first and last IPs never get a curve, because a grade is needed on both
                ' sides of the IP.
                If HData(j).Vec > 0 And j > 0 And j < HData.Length - 1 Then
                    'VEH_SET
                    Dnx1 = StenLen_Get(HData(j).sten, StenLen, Operation.ALL, scase) - StenLen_Get(HData(j - 1).sten, StenLen, Operation.ALL, scase)
                    Dnx2 = StenLen_Get(HData(j + 1).sten, StenLen, Operation.ALL, scase) - StenLen_Get(HData(j).sten, StenLen, Operation.ALL, scase)
                    dz1 = (HData(j).z - HData(j - 1).z) / Dnx1
                    dz2 = (HData(j + 1).z - HData(j).z) / Dnx2

                    ' For an IP at 200 with Vec 60 and an incoming grade of 0.02, VB falls at 170
                    ' with z 0.6 below the IP.
                    s1 = s0 - (HData(j).Vec / 2)
                    With RData(i)
                        .Line_New(定数.ONN)
                        .sten = LenSten_Get(s1, StenLen)
                        .ctl = "VB" & VecNo.ToString
                        .r = j + 100
                        .z = HData(j).z - dz1 * (HData(j).Vec / 2)
                        ' The plan position along OutXYZ is stored as a station count and an
                        ' offset in Sokt(0) and Sokt(1), so that the chainage formula used
                        ' elsewhere works for profile points.
                        sp = StenLen_Get_InDsp_Double(OutXYZ, .sten)
                        .Sokt(0) = sp(0)
                        .Sokt(1) = sp(1)
                        .Sokt(3) = dz1
                        dnp = NoSten_to_DspSokt(OutXYZ(0), .sten, StenLen, BKSok)
                        .DsPSokt(0) = dnp(0)
                        .DsPSokt(1) = dnp(1)
                    End With
                    i += 1

                    With RData(i)
                        .Line_New(定数.ONN)
                        .sten = HData(j).sten
                        .ctl = "VS" & VecNo.ToString
                        .r = j + 100
                        .z = HData(j).z
                        .Sokt(0) = HData(j).Sokt(0)
                        .Sokt(1) = HData(j).Sokt(1)
                        ' VS carries the curve length and both grades. HSok_Set and Line_Cal_Verti
                        ' read Sokt(2) to Sokt(4) from this entry.
                        .Sokt(2) = HData(j).Vec
                        .Sokt(3) = dz1
                        .Sokt(4) = dz2
                        ep = NoSten_to_DspSokt(OutXYZ(0), .sten, StenLen, BKSok)
                        .DsPSokt(0) = ep(0)
                        .DsPSokt(1) = ep(1)
                    End With
                    i += 1

                    s2 = s0 + (HData(j).Vec / 2)
                    With RData(i)
                        .Line_New(定数.ONN)
                        .sten = LenSten_Get(s2, StenLen)
                        .ctl = "VE" & VecNo.ToString
                        .r = j + 100
                        .z = HData(j).z + dz2 * (HData(j).Vec / 2)
                        pp = StenLen_Get_InDsp_Double(OutXYZ, .sten)
                        .Sokt(0) = pp(0)
                        .Sokt(1) = pp(1)
                        .Sokt(4) = dz2
                        sp = NoSten_to_DspSokt(OutXYZ(0), .sten, StenLen, BKSok)
                        .DsPSokt(0) = sp(0)
                        .DsPSokt(1) = sp(1)
                    End With
                    i += 1
                    VecNo += 1
                Else
                    'VEH_SET以外
                    With RData(i)
                        .Line_New(定数.ONN)
                        .sten = HData(j).sten
                        .r = 100
                        .z = HData(j).z
                        sx = StenLen_Get_InDsp_Double(OutXYZ, .sten)
                        .Sokt(0) = sx(0)
                        .Sokt(1) = sx(1)
                        ' A plain point keeps the grade from the previous IP as its incoming grade
                        ' in Sokt(3). HPla_Line uses this grade for straight-line elevations.
                        If j > 0 Then
                            dx = StenLen_Get(HData(j).sten, StenLen, Operation.ALL, scase) - StenLen_Get(HData(j - 1).sten, StenLen, Operation.ALL, scase)
                            dz1 = (HData(j).z - HData(j - 1).z) / dx
                            .Sokt(3) = dz1
                        End If
                        sp = NoSten_to_DspSokt(OutXYZ(0), .sten, StenLen, BKSok)
                        .DsPSokt(0) = sp(0)
                        .DsPSokt(1) = sp(1)
                    End With
                    i += 1
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message & " HLine_Make")
        End Try
        ' i counts the points actually produced, so the array ends up exactly that long.
        ReDim Preserve RData(0 To i - 1)
        HLine_Make = RData
    End Function

    ''' <summary>
    ''' Sets z for every route point. Profile points (r &gt; 0) are used as anchors, and each point
    ''' between two anchors gets its elevation from the curve or the grade that applies there.
    ''' </summary>
    Public Sub HPla_Line(ByVal HLine As Point3D(), ByRef InData() As Point3D, ByVal StenLen As Double)
        If HLine Is Nothing Then Exit Sub
        If InData Is Nothing Then Exit Sub
        Dim RData As Point3D() = Nothing
        Try
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Dim Len1 As Double
            Dim Len2 As Double
            Dim ind As Integer = InData.Length
            For i = 0 To ind - 1
                If InData(i).r > 0 Then
                    ' A VS anchor sits half the curve length back from VE on the curve, so its own
                    ' elevation is recomputed to include the curve offset.
                    If InData(i).Sokt(2) > 0 Then
                        InData(i).z = Line_Cal_Verti(HLine, InData, i, InData(i).Sokt(2) / 2, 定数.逆転)
                    End If
                    ' Finds the next profile anchor j. Only the points strictly between i and j
                    ' are filled in here.
                    For j = i + 1 To ind - 1
                        Len2 = InData(i).Sokt(0) * StenLen + InData(i).Sokt(1)
                        If InData(j).r > 0 Then
                            If InData(j).Sokt(2) > 0 Then
                                InData(j).z = Line_Cal_Verti(HLine, InData, j, InData(i).Sokt(2) / 2, 定数.順転)
                            End If
                            For k = i + 1 To j - 1
                                Len1 = InData(k).Sokt(0) * StenLen + InData(k).Sokt(1) - Len2
                                ' Between VS and VE the distance is measured back from VE; for VB
                                ' to VS it is measured forward from VB. Otherwise the slope is
                                ' straight.
                                If InData(i).Sokt(2) > 0 Then
                                    InData(k).z = Line_Cal_Verti(HLine, InData, i, InData(i).Sokt(2) / 2 - Len1, 定数.逆転)
                                ElseIf InData(j).Sokt(2) > 0 Then
                                    InData(k).z = Line_Cal_Verti(HLine, InData, j, Len1, 定数.順転)
                                Else
                                    ' Straight grade from anchor i using j's incoming grade. For
                                    ' example, z 10, grade 0.02 and a distance of 25 give 10.5.
                                    InData(k).z = InData(i).z + InData(j).Sokt(3) * Len1
                                End If
                            Next
                            ' Setting i to j - 1 makes the outer loop's increment resume at anchor
                            ' j, so every pair of anchors is handled once.
                            i = j - 1
                            Exit For
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message & " HPla_Line")
        End Try
    End Sub

End Module
