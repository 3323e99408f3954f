' Converts route station data between forms: it builds two-dimensional object arrays for
' spreadsheet export of free-station and brake-station lists, and it converts between general
' distance (pitch count times StenLen plus an offset, held in Sokt) and display position (index
' plus offset, held in DsPSokt), which follows brake intervals whose lengths come from
' Get_Brake_Len. StenLen_Get and PtenLen_Get turn a station string or a point into a general
' distance. DspSokt_Set and NoSten_to_DspSokt map between the two forms by summing interval
' lengths from a reference point's display position, and KSten_Set rebuilds both forms for every
' point from a base station. Without brake stations, the display values are copied from the
' general ones. Errors are shown in a message box, and the routine then returns its default value.
Option Explicit On
Partial Module 路線計算部品

    ''' <summary>
    ''' Fills a (Count+2)×7 object array with two header rows for the left and right groups, then
    ''' one row per C_FreeStenData in list order. It shows a message and returns Nothing if any item
    ''' is not a C_FreeStenData or another error occurs.
    ''' </summary>
    Public Function Make_NSokData_Excel(ByVal NSokSource As BindingSource) As Array
        Make_NSokData_Excel = Nothing
        Try
            Dim NSD As C_FreeStenData
            Dim NSokData As Array
            Dim NC As Integer
            NSokData = Array.CreateInstance(GetType(Object), NSokSource.Count + 2, 7)
            NSokData(0, 0) = "任意測点"
            NSokData(0, 1) = "L"
            NSokData(0, 4) = "R"

            NSokData(1, 1) = "幅"
            NSokData(1, 2) = "高さﾊﾟﾀｰﾝ"
            NSokData(1, 3) = "上下ｵﾌｾｯﾄ"

            NSokData(1, 4) = "幅"
            NSokData(1, 5) = "高さﾊﾟﾀｰﾝ"
            NSokData(1, 6) = "上下ｵﾌｾｯﾄ"
            For NC = 0 To NSokSource.Count - 1
                NSD = CType(NSokSource.List(NC), C_FreeStenData)

                With NSD
                    ' A leading apostrophe makes a spreadsheet keep the station as text, so values
                    ' such as "12+5" are not read as numbers or formulas.
                    NSokData(NC + 2, 0) = "'" & .測点
                    ' An empty width is written as Operation.NUN instead of an empty string, while
                    ' height patterns and offsets are copied unchanged.
                    If .左幅 = "" Then
                        NSokData(NC + 2, 1) = Operation.NUN
                    Else
                        NSokData(NC + 2, 1) = .左幅
                    End If
                    NSokData(NC + 2, 2) = .左高ﾊﾟﾀｰﾝ
                    NSokData(NC + 2, 3) = .左ｵﾌｾｯﾄ高

                    If .右幅 = "" Then
                        NSokData(NC + 2, 4) = Operation.NUN
                    Else
                        NSokData(NC + 2, 4) = .右幅
                    End If
                    NSokData(NC + 2, 5) = .右高ﾊﾟﾀｰﾝ
                    NSokData(NC + 2, 6) = .右ｵﾌｾｯﾄ高

                End With
            Next
            Return NSokData
        Catch ex As Exception
            MsgBox(ex.Message & " Make_NSokData_Excel")
        End Try
    End Function
    ''' <summary>
    ''' Builds a (Count+2)×2 array with two header rows and one row per C_Brake. An item with an
    ''' empty No測点 leaves its row blank rather than being skipped, so each data row index stays
    ''' equal to the list index plus two.
    ''' </summary>
    Public Function Make_BKData_Excel(ByVal WSource As BindingSource) As Array
        Make_BKData_Excel = Nothing

        ''ﾌﾞﾚｰｷ測点,距離
        Try
            Dim BkSokData As Array
            Dim BKD As C_Brake
            Dim NC As Integer
            BkSokData = Array.CreateInstance(GetType(Object), WSource.Count + 2, 2)

            BkSokData(0, 0) = "ﾌﾞﾚｰｷ測点"
            BkSokData(1, 0) = "測点"
            BkSokData(1, 1) = "距離"

            For NC = 0 To WSource.Count - 1
                BKD = CType(WSource.List(NC), C_Brake)
                If BKD.No測点 <> "" Then
                    With BKD
                        BkSokData(NC + 2, 0) = .No測点
                        BkSokData(NC + 2, 1) = .測点間距離
                    End With
                End If
            Next
            Return BkSokData
        Catch ex As Exception
            MsgBox(ex.Message & " Make_BKData_Excel")
        End Try
    End Function

    ''' <summary>
    ''' Normalizes each point's display position in place. An offset below CloPric*100 is snapped to
    ''' zero. An offset that equals, after rounding to HMenKeta digits, the full length of the next
    ''' interval is carried over to the next index with zero offset; for example, (3, 25.0) with
    ''' interval 4 of length 25.0 becomes (4, 0).
    ''' </summary>
    Public Sub DspSokt_Chk(ByRef OutData() As Point3D, ByVal StenLen As Double, ByVal BKSok() As Point3D)

        '任意ｽﾃｰｼｮﾝの初期設定
        If OutData Is Nothing Then
            Exit Sub
        End If
        Dim I As Integer
        Try
            For I = 0 To OutData.Length - 1
                With OutData(I)
                    If .DsPSokt(1) < CloPric * 100 Then
                        .DsPSokt(1) = 0
                    Else
                        If Math.Round(.DsPSokt(1), HMenKeta, MidpointRounding.AwayFromZero) = _
                           Math.Round(RouteCalculation.Get_Brake_Len(.DsPSokt(0) + 1, BKSok, StenLen), HMenKeta, MidpointRounding.AwayFromZero) Then
                            .DsPSokt(0) += 1
                            .DsPSokt(1) = 0
                        End If
                    End If
                End With
            Next
        Catch ex As Exception
            MsgBox(ex.Message & " DspSokt_Chk")
        End Try
    End Sub
    ''' <summary>
    ''' Fills InData's Sokt and DsPSokt from its sten string. Without brake stations, the looked-up
    ''' distance is split into pitch count and offset, and both pairs receive the same values.
    ''' </summary>
    Public Sub DspSokt_Set(ByVal OutXYZ() As Point3D, ByRef InData As Point3D, ByVal StenLen As Double, ByVal BKSok() As Point3D)
        Try
            If BKSok Is Nothing OrElse (BKSok.Length = 1 AndAlso BKSok(0).sten Is Nothing) OrElse BKSok(0).sten = "" Then
                Dim BW As Double
                ' Passing Operation.ALL makes WStenLen_Get search names from the end, so the last
                ' matching point wins when sten is not a plain station.
                BW = WStenLen_Get(InData.sten, StenLen, OutXYZ, Operation.ALL)
                InData.sten = LenSten_Get(BW, StenLen)
                Dim Y As Double() = LenSten_Get_Double(BW, StenLen)
                InData.Sokt(0) = Y(0)
                InData.Sokt(1) = Y(1)
                InData.DsPSokt(0) = Y(0)
                InData.DsPSokt(1) = Y(1)
                Exit Sub
            End If
            ' With brake stations, OutXYZ(0) is the reference point, and A is the general distance
            ' of the display station where that point's interval starts.
            Dim BL As Double = PtenLen_Get(OutXYZ(0), StenLen, Operation.ALL)
            Dim BroSt As Double()
            BroSt = StenLen_Get_InDsp_Double(OutXYZ, InData.sten)
            Dim Tmp As Double
            Dim D As Integer = OutXYZ(0).DsPSokt(0)
            Dim A As Double = BL - OutXYZ(0).DsPSokt(1)
            Tmp = 0
            ' Tmp is the general length from display index D to BroSt(0): going forward adds
            ' intervals D+1 through BroSt(0), and going backward subtracts intervals BroSt(0)+1
            ' through D. Example: OutXYZ(0) at general 120 with display (2, 20) gives A = 100;
            ' BroSt = (4, 5) with intervals 3 and 4 of lengths 30 and 25 gives Tmp = 55 and a
            ' general distance of 100 + 55 + 5 = 160.
            If D < BroSt(0) Then
                While D < BroSt(0)
                    D += 1
                    Tmp += RouteCalculation.Get_Brake_Len(D, BKSok, StenLen)
                End While
            ElseIf D = BroSt(0) Then
                Tmp = 0
            Else
                While D > BroSt(0)
                    Tmp -= RouteCalculation.Get_Brake_Len(D, BKSok, StenLen)
                    D -= 1
                End While
            End If
            InData.DsPSokt(0) = BroSt(0)
            InData.DsPSokt(1) = BroSt(1)
            ' sten is replaced by the station string of the computed general distance, while
            ' DsPSokt keeps the display form that was read in.
            InData.sten = LenSten_Get(A + Tmp + InData.DsPSokt(1), StenLen)
            Dim xxx As Double() = LenSten_Get_Double(A + Tmp + InData.DsPSokt(1), StenLen)
            InData.Sokt(0) = xxx(0)
            InData.Sokt(1) = xxx(1)
        Catch ex As Exception
            MsgBox(ex.Message & " DspSokt_Set")
        End Try
    End Sub

    ''' <summary>
    ''' Does the reverse of DspSokt_Set: it returns {display index, offset} for a general station
    ''' string, measured from LineP's display position. It returns Nothing after a message on error.
    ''' </summary>
    Public Function NoSten_to_DspSokt(ByVal LineP As Point3D, ByVal sten As String, ByVal StenLen As Double, ByVal BKSok() As Point3D) As Double()
        Dim OkNg As Operation
        NoSten_to_DspSokt = Nothing
        Try
            Dim RetBreakS(1) As Double
            '任意ｽﾃｰｼｮﾝの初期設定
            If BKSok Is Nothing OrElse (BKSok.Length = 1 AndAlso BKSok(0).sten Is Nothing) OrElse BKSok(0).sten = "" Then
                ' Without brake stations, the display position is simply the general station split
                ' into pitch count and offset.
                NoSten_to_DspSokt = (LenSten_Get_Double(StenLen_Get(sten, StenLen, Operation.ALL, OkNg), StenLen))
            Else
                Dim General_Length As Double = PtenLen_Get(LineP, StenLen, Operation.ALL)
                ' StLen is the distance from LineP's display station (its DsPSokt index) to the
                ' target.
                Dim StLen As Double = StenLen_Get(sten, StenLen, Operation.ALL, Operation.OK) - (General_Length - LineP.DsPSokt(1))
                Dim Tmp As Double = 0
                Dim D As Integer = LineP.DsPSokt(0)
                ' Intervals are added until they reach the target, which then lies in interval D,
                ' so the result is index D-1 with the remaining part of that interval as offset.
                ' Example: StLen = 40 from index 2, with intervals 3 and 4 of lengths 30 and 25,
                ' stops at D = 4 with Tmp = 55 and gives (3, 25-15 = 10). If StLen is zero or
                ' less, the loop does not run and the offset becomes the length of interval D plus
                ' StLen.
                While Tmp < StLen
                    D += 1
                    Tmp += RouteCalculation.Get_Brake_Len(D, BKSok, StenLen)
                End While
                RetBreakS(0) = D - 1
                RetBreakS(1) = RouteCalculation.Get_Brake_Len(D, BKSok, StenLen) - (Tmp - StLen)
                NoSten_to_DspSokt = RetBreakS
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " NoSten_to_DspSokt")
        End Try
    End Function

    ''' <summary>
    ''' Converts a station string taken from a list into a general station string by running
    ''' DspSokt_Set on a scratch point. It returns Nothing for a Nothing input or on error.
    ''' </summary>
    Public Function GetDspSten_From_CB(ByVal OutXYZ() As Point3D, ByVal CbSten As String, ByVal StenLen As Double, ByVal BKSok() As Point3D) As String
        GetDspSten_From_CB = Nothing
        If CbSten Is Nothing Then Exit Function
        Try
            Dim tmp As New Point3D

            tmp.Line_New(定数.ONN)
            tmp.sten = CbSten
            DspSokt_Set(OutXYZ, tmp, StenLen, BKSok)
            Return tmp.sten
        Catch ex As Exception
            MsgBox(ex.Message & " GetDspSten_From_CB")
        End Try
    End Function

    ''' <summary>
    ''' Recomputes every point's general station from base station KSten at index SKId and then,
    ''' when brake stations exist, every point's display position. Data(3) is used as the length
    ''' from the previous point. cmd is parsed as a distance, and the difference between
    ''' neighbouring cmd values gives the span between them.
    ''' </summary>
    Public Sub KSten_Set(ByRef OutXYZ() As Point3D, ByVal KSten As String, ByVal SKId As Integer, ByVal StenLen As Double, ByVal BKSok() As Point3D)
        '*********************************************************************
        '新期計算時の基点測点の距離を現一覧の距離にとる
        '*********************************************************************
        If OutXYZ Is Nothing Then Exit Sub
        Dim OkNg As Operation
        Try
            ' Forward pass: the base point gets KSten itself, and each later point adds its own
            ' Data(3). If a point's update throws, that point keeps its old Sokt and the loop
            ' continues.
            Dim Y As Double = StenLen_Get(KSten, StenLen, Operation.ALL, OkNg)
            For I As Integer = SKId To OutXYZ.Length - 1
                If I = SKId Then
                    OutXYZ(I).Sokt(0) = LenSten_Get_Double(Y, StenLen)(0)
                    OutXYZ(I).Sokt(1) = LenSten_Get_Double(Y, StenLen)(1)
                Else
                    Try
                        Y += OutXYZ(I).Data(3)
                        OutXYZ(I).Sokt(0) = LenSten_Get_Double(Y, StenLen)(0)
                        OutXYZ(I).Sokt(1) = LenSten_Get_Double(Y, StenLen)(1)
                    Catch ex As Exception
                    End Try
                End If
                OutXYZ(I).DsPSokt(0) = OutXYZ(I).Sokt(0)
                OutXYZ(I).DsPSokt(1) = OutXYZ(I).Sokt(1)
            Next
            Y = StenLen_Get(KSten, StenLen, Operation.ALL, OkNg)
            For I As Integer = SKId To 0 Step -1
                If I = SKId Then
                    Y -= OutXYZ(I).Data(3)
                Else
                    Try
                        OutXYZ(I).Sokt(0) = LenSten_Get_Double(Y, StenLen)(0)
                        OutXYZ(I).Sokt(1) = LenSten_Get_Double(Y, StenLen)(1)
                        Y -= OutXYZ(I).Data(3)
                    Catch ex As Exception
                    End Try
                End If
                OutXYZ(I).DsPSokt(0) = OutXYZ(I).Sokt(0)
                OutXYZ(I).DsPSokt(1) = OutXYZ(I).Sokt(1)
            Next
            ' Without brake stations, the display values copied from Sokt above are the final
            ' result.
            If BKSok Is Nothing OrElse BKSok(0).sten Is Nothing Then Exit Sub
            OutXYZ(SKId).DsPSokt(0) = OutXYZ(SKId).Sokt(0)
            OutXYZ(SKId).DsPSokt(1) = OutXYZ(SKId).Sokt(1)
            Dim Nx, CPoint As Integer
            Dim BrkLen, Gap_Len, GapLen As Double
            ' GapLen carries the cmd distance of the neighbour already placed. A non-numeric cmd
            ' stops the rest with a message, and the Sokt values already written are kept.
            GapLen = Double.Parse(OutXYZ(SKId).cmd)
            CPoint = OutXYZ(SKId).DsPSokt(0)
            If SKId > 0 Then  '基点測点より前の測点処理
                For I As Integer = SKId - 1 To 0 Step -1
                    Gap_Len = GapLen - OutXYZ(I + 1).DsPSokt(1) - Double.Parse(OutXYZ(I).cmd)
                    BrkLen = 0.0
                    Nx = CPoint
                    ' Both sides are rounded to HMenKeta digits so that tiny floating-point
                    ' differences do not pull in one extra interval.
                    While Math.Round(BrkLen, HMenKeta, MidpointRounding.AwayFromZero) < Math.Round(Gap_Len, HMenKeta, MidpointRounding.AwayFromZero)
                        BrkLen += RouteCalculation.Get_Brake_Len(CPoint, BKSok, StenLen)
                        CPoint -= 1
                    End While
                    OutXYZ(I).DsPSokt(0) = CPoint
                    OutXYZ(I).DsPSokt(1) = BrkLen - Gap_Len
                    GapLen = Double.Parse(OutXYZ(I).cmd)
                Next
            End If
            ' CPoint carries over from each placed point to the next one, so every step starts
            ' from its neighbour's display index.
            CPoint = OutXYZ(SKId).DsPSokt(0)
            GapLen = Double.Parse(OutXYZ(SKId).cmd)
            For I As Integer = SKId + 1 To OutXYZ.Length - 1
                Gap_Len = Double.Parse(OutXYZ(I).cmd) - (GapLen - OutXYZ(I - 1).DsPSokt(1))
                BrkLen = 0.0
                Nx = CPoint
                While Math.Round(BrkLen, HMenKeta, MidpointRounding.AwayFromZero) < Math.Round(Gap_Len, HMenKeta, MidpointRounding.AwayFromZero)
                    CPoint += 1
                    BrkLen += RouteCalculation.Get_Brake_Len(CPoint, BKSok, StenLen)
                End While
                ' Stepping back one index makes CPoint the station at the start of the interval
                ' that holds point I.
                CPoint -= 1
                OutXYZ(I).DsPSokt(0) = CPoint
                OutXYZ(I).DsPSokt(1) = RouteCalculation.Get_Brake_Len(CPoint + 1, BKSok, StenLen) - (BrkLen - Gap_Len)
                GapLen = Double.Parse(OutXYZ(I).cmd)
            Next
        Catch ex As Exception
            MsgBox(ex.Message & " KSten_Set")
        End Try
    End Sub

    ''' <summary>
    ''' Reads ctrl2 as packed decimal flags: the value above 100000, then the ten-thousands,
    ''' thousands, hundreds, tens and ones digits, one for each pattern. If the digit for Pat is
    ''' zero, CInt(Pat) is added to ctrl2; a set digit, or a pattern not listed, leaves ctrl2
    ''' unchanged. Example: ctrl2 = 10100 has only SC and SKEI set.
    ''' </summary>
    Friend Sub Para_Set(ByRef GetCp As Point3D, ByVal Pat As LineCurveFlag, ByVal Opt As Integer)
        Dim LC, SC, TC, SKEI, Flg As Integer
        Dim no As Boolean = False

        ' LC is everything above the fifth digit rather than a single digit, so a value of 200000
        ' or more gives an LC above 1.
        LC = CInt(Fix(GetCp.ctrl2 / 100000))
        '１００位台     １０００位台     １００００位台      1000000
        SC = CInt(Fix((GetCp.ctrl2 Mod 100000) / 10000))
        TC = CInt(Fix(((GetCp.ctrl2 Mod 100000) Mod 10000) / 1000))
        SKEI = CInt(Fix((((GetCp.ctrl2 Mod 100000) Mod 10000) Mod 1000) / 100))
        Flg = CInt(Fix(((((GetCp.ctrl2 Mod 100000) Mod 10000) Mod 1000) Mod 100) / 10))
        Dim Soy As Integer = CInt((((((GetCp.ctrl2 Mod 100000) Mod 10000) Mod 1000) Mod 100) Mod 10) / 1)

        Try
            Select Case Pat
                Case LineCurveFlag.線形測点
                    If LC = 0 Then
                        no = True
                    End If
                Case LineCurveFlag.No測点
                    If SC = 0 Then
                        no = True
                    End If
                Case LineCurveFlag.分割測点
                    If TC = 0 Then
                        no = True
                    End If
                Case LineCurveFlag.任意測点
                    ' A non-zero Opt replaces the whole of ctrl2 with Pat * Opt, which drops every
                    ' other flag.
                    If Opt <> 0 Then
                        GetCp.ctrl2 = Pat * Opt
                    Else
                        If SKEI = 0 Then
                            no = True
                        End If
                    End If
                Case LineCurveFlag.標高測点
                    If Flg = 0 Then
                        no = True
                    End If
                Case LineCurveFlag.幅員測点
                    If Opt <> 0 Then
                        GetCp.ctrl2 = Pat * Opt
                    Else
                        If Soy = 0 Then
                            no = True
                        End If
                    End If
            End Select
            If no = True Then
                GetCp.ctrl2 = GetCp.ctrl2 + CInt(Pat)
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " Para_Set")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the general distance of Sten: directly if it parses as a station, otherwise from the
    ''' first (TOP) or last (any other Pat) point whose ctl contains Sten. It returns -9 when
    ''' LineXYZ is Nothing or no name matches.
    ''' </summary>
    Public Function WStenLen_Get(ByVal Sten As String, ByVal StenLen As Double, ByVal LineXYZ() As Point3D, ByVal Pat As Operation) As Double
        Dim OkNg As Operation
        WStenLen_Get = -9
        If LineXYZ Is Nothing Then Exit Function
        Try
            Dim len As Double = StenLen_Get(Sten, StenLen, Operation.ALL, OkNg)
            If OkNg = Operation.OK Then
                WStenLen_Get = len
                Exit Function
            End If
            If Pat = Operation.TOP Then
                For I As Integer = 0 To LineXYZ.Length - 1
                    ' Contains is a substring test, so a short name can match a longer one.
                    If LineXYZ(I).ctl.Contains(Sten) = True Then
                        WStenLen_Get = LineXYZ(I).Sokt(0) * StenLen + LineXYZ(I).Sokt(1)
                        Exit Function
                    End If
                Next
            Else
                For I As Integer = LineXYZ.Length - 1 To 0 Step -1
                    If LineXYZ(I).ctl.Contains(Sten) = True Then
                        WStenLen_Get = LineXYZ(I).Sokt(0) * StenLen + LineXYZ(I).Sokt(1)
                        Exit Function
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " WStenLen_Get")
        End Try
    End Function
    ''' <summary>
    ''' Like WStenLen_Get, but it matches ctl exactly and keeps scanning, so the last match wins. If
    ''' nothing matches, the result stays -9999.
    ''' </summary>
    Public Function WStenLen_Get_Line(ByVal Sten As String, ByVal StenLen As Double, ByVal LineXYZ() As Point3D) As Double
        Dim OkNg As Operation
        WStenLen_Get_Line = -9999
        Try
            Dim len As Double = StenLen_Get(Sten, StenLen, Operation.ALL, OkNg)
            If OkNg = Operation.OK Then
                WStenLen_Get_Line = len
                Exit Function
            End If
            For I As Integer = 0 To LineXYZ.Length - 1
                If Sten = LineXYZ(I).ctl Then
                    ' In Visual Basic, comparing a string with Nothing treats Nothing as an empty
                    ' string, so a match whose cmd is empty also gives 0.0.
                    If LineXYZ(I).cmd <> Nothing Then
                        WStenLen_Get_Line = LineXYZ(I).Sokt(0) * StenLen + LineXYZ(I).Sokt(1)
                    Else
                        WStenLen_Get_Line = 0.0
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message & " WStenLen_Get_Line")
        End Try
    End Function
    ''' <summary>
    ''' Reads a point's Sokt pair: TOP gives the pitch count without multiplying it, BOT gives the
    ''' offset, and ALL gives count * StenLen + offset. It returns 0 when Sokt is Nothing or Pat is
    ''' none of these.
    ''' </summary>
    Public Function PtenLen_Get(ByVal P As Point3D, ByVal StenLen As Double, ByVal Pat As Operation) As Double
        '*********************************************************************************************** 
        ' 線形の測点のStenから始点からの距離を求める、但し見通し計算なし
        '************************************************************************************************ 
        If P.Sokt Is Nothing Then Exit Function
        Try
            Select Case Pat
                Case Operation.TOP
                    Return P.Sokt(0)
                Case Operation.BOT
                    Return P.Sokt(1)
                Case Operation.ALL
                    Return P.Sokt(0) * StenLen + P.Sokt(1)
            End Select
        Catch ex As Exception
            MsgBox(ex.Message & " PtenLen_Get")
        End Try
    End Function

    ''' <summary>
    ''' Parses a station string of the form "N" or "N+offset". OKNG is set to OK only on success; on
    ''' failure the result stays -999.
    ''' </summary>
    Public Function StenLen_Get(ByVal Sten As String, ByVal StenLen As Double, ByVal Pat As Operation, ByRef OKNG As Operation) As Double
        '***************************************************************************************** 
        ' 測点の距離を求める
        ' Sten ..距離を求める測点
        ' StenLen ..標準測点間距離
        ' Pat  ..TOP 標準測点mピッチ距離  BOT  加減距離 ALL 距離 
        '***************************************************************************************** 
        Dim dtmp As String()
        Dim ParseOk As Operation
        Try
            StenLen_Get = -999.0
            OKNG = Operation.NG
            ' `Sten = Nothing` is also true for an empty string in Visual Basic.
            If Sten = Nothing Then Exit Function
            Dim TSten As Double
            Dim SK As Integer
            ' A plain number is accepted only if it is whole: "12" gives 12 * StenLen (or 0 for
            ' BOT), and "12.5" gives NG. Either way the function ends here, so only strings that
            ' fail to parse as a number reach the "+" form.
            Try
                SK = CInt(Fix(Double.Parse(Sten)))
                TSten = Double.Parse(Sten)
                If SK = TSten Then
                    If Pat = Operation.BOT Then
                        StenLen_Get = 0.0
                    Else
                        StenLen_Get = Double.Parse(Sten) * StenLen
                    End If
                    OKNG = Operation.OK
                Else
                    OKNG = Operation.NG
                End If
                Exit Function
            Catch ex As Exception
            End Try
            ParseOk = Operation.OK
            ' Example with StenLen 20: "12+5.3" gives 240 for TOP, 5.3 for BOT and 245.3 for ALL.
            ' Anything after a second "+" is ignored, and a part that will not parse gives NG with
            ' -999.
            dtmp = Sten.Split("+")
            Dim iFix_L As Double = 0.0
            Dim ilast_L As Double
            Try
                iFix_L = Double.Parse(dtmp(0))
            Catch ex As Exception
                ParseOk = Operation.NG
            End Try
            ilast_L = 0
            If dtmp.Length > 1 Then
                Try
                    ilast_L = Double.Parse(dtmp(1))
                Catch ex As Exception
                    ParseOk = Operation.NG
                End Try
            End If
            If ParseOk <> Operation.NG Then
                OKNG = Operation.OK
                Select Case Pat
                    Case Operation.TOP
                        StenLen_Get = iFix_L * StenLen
                    Case Operation.BOT
                        StenLen_Get = ilast_L
                    Case Operation.ALL
                        StenLen_Get = iFix_L * StenLen + ilast_L
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " StenLen_Get")
        End Try
    End Function


End Module
