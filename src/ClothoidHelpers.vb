' Cleans and builds lists of alignment points stored as 初期設定.Point3D, where ctl holds a text
' label, sten a station and Data(0) to Data(3) the per-point values. Out_SameP_Chk and
' Out_SameP_Chk_Sten drop points that repeat an earlier kept point, by position within each lane
' or by converted station, and fold the dropped label into the kept one; W_LineCtl_Chk then spots
' labels formed by such merges. Calc_Center_Ctrl walks the intersection points in windows of three
' and hands each window to C_Calc_Center. That class picks a straight, circle or clothoid
' construction, using C_Calc_Clo for clothoid coordinates, and Calc_Center_Ctrl joins the results
' with the start and end points. Every calculator keeps its input in fields, so its input property
' must be set before an output property is read.
Option Explicit On
Imports IxleVan.ArcCalculator
''2013/06/04
''' <summary>
''' Key-point calculation for road alignments: removes duplicate stations and builds the
''' KA/KE/SP/BC/EC points of straights, circular curves and clothoids from consecutive intersection
''' points.
''' </summary>
Module ClothoidHelpers
    '---------------------------
    Friend CloDataSize As Integer = 4
    '---------------------------
    Private Sub SameP_Id(ByVal LoopId As Integer, ByRef InP() As 初期設定.Point3D, ByRef LRId As Integer, ByRef DelTbl() As Integer, ByRef DelLen As Integer)
        ' Decides whether point LoopId duplicates the last kept point of its lane, given by LRId.
        ' If it does, LoopId is recorded in DelTbl at DelLen and its label moves onto the kept
        ' point. LRId, DelTbl and DelLen are caller state shared across the whole scan, and the
        ' label changes are written into the caller's array.
        Try
            ' Two points count as the same when cal_lng puts them closer than 精度 × 100. LRId = -9
            ' means the lane has no kept point yet, so the first point of each lane is always
            ' kept.
            If LRId <> -9 AndAlso cal_lng(InP(LRId), InP(LoopId), False) < 初期設定.CadParameters.精度 * 100 Then
                DelTbl(DelLen) = LoopId
                If InP(LRId).ctl IsNot Nothing AndAlso InP(LRId).ctl <> "" Then
                    If InP(LoopId).ctl IsNot Nothing AndAlso InP(LoopId).ctl <> "" Then
                        If InP(LRId).ctl <> InP(LoopId).ctl Then
                            ' Distinct labels are joined kept label first, so a kept "BC5" meeting
                            ' a dropped "KA5" becomes "BC5KA5"; equal labels stay single.
                            InP(LRId).ctl = InP(LRId).ctl & InP(LoopId).ctl
                        End If
                    End If
                ElseIf InP(LoopId).ctl IsNot Nothing And InP(LoopId).ctl <> "" Then
                    ' A kept point without a label takes the dropped point's label, so the label
                    ' is not lost when the labelled copy comes second.
                    InP(LRId).ctl = InP(LoopId).ctl
                End If
                ' DelTbl fills in scan order, so its indices ascend; the copy step in
                ' Out_SameP_Chk depends on that.
                DelLen += 1
            Else
                ' LRId moves on only when LoopId is kept, so each point is compared with the
                ' last kept point in its lane.
                LRId = LoopId
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " SameP_Id")
        End Try
    End Sub

    ''' <summary>
    ''' Returns InCp without the points that fall within tolerance of an earlier kept point of the
    ''' same lane. It scans once to collect indices and then copies the survivors. Nothing or fewer
    ''' than two points gives Nothing, and labels of dropped points are merged into InCp itself
    ''' through SameP_Id.
    ''' </summary>
    Public Function Out_SameP_Chk(ByVal InCp() As 初期設定.Point3D) As 初期設定.Point3D()
        Dim CenterId, CpLen As Integer
        Dim DelTbl() As Integer
        Dim DelLen, LeftId As Integer
        Dim PatNo As Integer
        Dim OutCp() As 初期設定.Point3D = Nothing
        If InCp IsNot Nothing AndAlso InCp.Length > 1 Then
            CpLen = InCp.Length
            ' -9 marks a lane with no kept point. The three lane markers are independent, so a
            ' left lane point is never merged with a centre or right point at the same place.
            LeftId = -9
            Dim RightId As Integer = -9
            CenterId = -9
            ReDim DelTbl(CpLen - 1)
            DelLen = 0
            Try
                For k As Integer = 0 To CpLen - 1
                    ' For 幅員測点 points the PatNo obtained here routes the point: 2 goes to the
                    ' LeftId lane, 3 to the RightId lane and any other value to the centre lane.
                    If CBool(初期設定.PatJudgeWriter.Invoke(InCp(k), 初期設定.LineCurveFlag.幅員測点, PatNo)) Then
                        Select Case PatNo
                            Case 2
                                SameP_Id(k, InCp, LeftId, DelTbl, DelLen)
                            Case 3
                                SameP_Id(k, InCp, RightId, DelTbl, DelLen)
                            Case Else
                                SameP_Id(k, InCp, CenterId, DelTbl, DelLen)
                        End Select
                    ElseIf CBool(初期設定.PatJudgeWriter.Invoke(InCp(k), 初期設定.LineCurveFlag.任意測点, PatNo)) Then
                        Select Case PatNo
                            ' 任意測点 points with PatNo 2 or 3 are not passed to SameP_Id, so they
                            ' are always kept and never become a lane's reference point.
                            Case 2, 3
                            Case Else
                                SameP_Id(k, InCp, CenterId, DelTbl, DelLen)
                        End Select
                    Else
                        SameP_Id(k, InCp, CenterId, DelTbl, DelLen)
                    End If
                Next
            Catch ex As Exception
                MsgBox(ex.Message & " Out_SameP_Chk_0")
            End Try
            If DelLen = 0 Then
                ' With nothing to delete, the input array itself is returned, not a copy.
                OutCp = InCp
            Else
                Dim WkCp(CpLen - 1) As 初期設定.Point3D
                Dim WkLen As Integer = 0
                Dim DelIdx As Integer = 0
                Dim p As Integer
                Try
                    For p = 0 To CpLen - 1
                        ' Worked example: CpLen 5 and DelTbl {1, 3}. Index 0 is copied, 1 is
                        ' skipped (DelIdx 1), 2 is copied and 3 is skipped (DelIdx 2 = DelLen),
                        ' and the loop exits; the loop below then copies index 4, giving 0, 2, 4.
                        If p = DelTbl(DelIdx) Then
                            DelIdx += 1
                            If DelIdx = DelLen Then Exit For
                        Else
                            WkCp(WkLen) = InCp(p)
                            WkLen += 1
                        End If
                    Next
                    ' After Exit For, p still holds the last deleted index, so the tail starts one
                    ' past it.
                    p += 1
                    For q As Integer = p To CpLen - 1
                        WkCp(WkLen) = InCp(q)
                        WkLen += 1
                    Next
                    ' WkCp was sized for all points; this trims it to the WkLen survivors.
                    ReDim Preserve WkCp(WkLen - 1)
                    OutCp = WkCp
                Catch ex As Exception
                    MsgBox(ex.Message & " Out_SameP_Chk_1")
                End Try
            End If
        End If
        Return OutCp
    End Function

    ''' <summary>
    ''' Drops each point whose station, converted by 路線計算部品.StenLen_Get with Stenlen, lies within 精度
    ''' × 100 of the last kept point. It compares against the kept entry rather than the previous
    ''' input, so a run of equal stations collapses to one entry. The first point is always kept.
    ''' </summary>
    Public Function Out_SameP_Chk_Sten(ByVal InCp() As 初期設定.Point3D, ByVal Stenlen As Double, ByVal Pat As 初期設定.Operation) As 初期設定.Point3D()
        Dim OutCp() As 初期設定.Point3D = Nothing
        Dim OutLen As Integer
        Dim StenPat As 初期設定.Operation
        If InCp IsNot Nothing Then
            Try
                Dim WkCp(InCp.Length - 1) As 初期設定.Point3D
                WkCp(0) = InCp(0)
                OutLen = 1
                For i As Integer = 1 To InCp.Length - 1
                    ' Both stations go through the same StenLen_Get call, so the test is on
                    ' converted lengths rather than on the station text.
                    If Math.Abs(路線計算部品.StenLen_Get(WkCp(OutLen - 1).sten, Stenlen, 初期設定.Operation.ALL, StenPat) - 路線計算部品.StenLen_Get(InCp(i).sten, Stenlen, 初期設定.Operation.ALL, StenPat)) < 初期設定.CadParameters.精度 * 100 Then
                        ' The label test and the concatenation use the kept entry WkCp(OutLen-1).
                        If WkCp(OutLen - 1).ctl IsNot Nothing And WkCp(OutLen - 1).ctl <> "" Then
                            If InCp(i).ctl IsNot Nothing And InCp(i).ctl <> "" Then
                                Dim KeptCtl As String = WkCp(OutLen - 1).ctl
                                ' When both have labels, the later point replaces the kept one but
                                ' carries the joined label, kept label first: a kept "KE7"
                                ' followed by "SP7" at the same station gives the later point
                                ' labelled "KE7SP7".
                                WkCp(OutLen - 1) = InCp(i)
                                WkCp(OutLen - 1).ctl = KeptCtl & InCp(i).ctl
                            End If
                        ElseIf InCp(i).ctl IsNot Nothing And InCp(i).ctl <> "" Then
                            ' An unlabelled kept point is replaced outright by a labelled
                            ' duplicate; an unlabelled duplicate is dropped and the kept entry
                            ' stays as it is.
                            WkCp(OutLen - 1) = InCp(i)
                        End If
                    Else
                        WkCp(OutLen) = InCp(i)
                        OutLen += 1
                    End If
                Next
                ReDim Preserve WkCp(OutLen - 1)
                OutCp = WkCp
            Catch ex As Exception
                MsgBox(ex.Message & " Cp_SameP_Chk")
            End Try
        End If
        Return OutCp
    End Function

    ''' <summary>
    ''' Returns True when a label holds two key point marks that arise from merging coincident
    ''' points: EC with BC, KA with BC, EC with KA, or KA twice. "EC3KA3" gives True and "BC3" gives
    ''' False; a merged "KA1PKA2P" also gives True because each part contains KA.
    ''' </summary>
    Public Function W_LineCtl_Chk(ByVal InXYZ As 初期設定.Point3D) As Boolean
        Dim Flg As Boolean = False
        Try
            ' In VB a Nothing label compares equal to "", so an unlabelled point gives False
            ' without reaching Contains.
            If InXYZ.ctl <> "" Then
                If InXYZ.ctl.Contains("EC") AndAlso InXYZ.ctl.Contains("BC") Then
                    Flg = True
                ElseIf InXYZ.ctl.Contains("KA") AndAlso InXYZ.ctl.Contains("BC") Then
                    Flg = True
                ElseIf InXYZ.ctl.Contains("EC") AndAlso InXYZ.ctl.Contains("KA") Then
                    Flg = True
                ElseIf InXYZ.ctl.Contains("KA") AndAlso InXYZ.ctl.IndexOf("KA") <> InXYZ.ctl.LastIndexOf("KA") Then
                    Flg = True
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " W_LineCtl_Chk")
        End Try
        Return Flg
    End Function
    '---------------------------
    Private Class C_Calc_Clo
        ''' <summary>
        ''' C_Calc_Clo computes the local end point and tangent angle of a clothoid from its
        ''' parameter A, radius R and length L, which obey A² = R·L; each setter keeps that relation
        ''' by recomputing the dependent value. Pric is the stopping tolerance of the series in
        ''' Calc_CloP.
        ''' </summary>
        Private Pric As Double              '精度
        Private CloA As Double              '注目点A
        Private CloR As Double              '注目点R
        Private CloL As Double              '注目点L
        Private CloTau As Double            '目接線角
        Private Otxyz As 初期設定.Point3D       'クロソイド座標点
        '----------------------------
        '　入力部
        '----------------------------
        Friend Sub New(ByVal P As Double)
            Pric = P
        End Sub
        '----------------------------
        Friend WriteOnly Property ArcParameter As Double
            Set(ByVal value As Double)
                CloA = value
                ' Setting A recomputes L with the current R, so callers set RadiusInput first and
                ' ArcParameter second: with R = 200, setting A = 60 gives L = 3600 / 200 = 18.
                ' Before any R is set, the Double division by zero yields Infinity or NaN until
                ' RadiusInput recomputes L.
                CloL = CloA ^ 2 / CloR
            End Set
        End Property
        '-----------------------------
        Friend WriteOnly Property RadiusInput As Double
            Set(ByVal value As Double)
                CloR = value
                CloL = CloA ^ 2 / CloR
            End Set
        End Property
        '-----------------------------
        Friend WriteOnly Property LengthInput As Double
            Set(ByVal value As Double)
                CloL = value
                ' LengthInput keeps A and derives R instead: A = 60 with L = 18 gives R = 200.
                CloR = CloA ^ 2 / CloL
            End Set
        End Property
        '――――――――――――――――――――――――――――
        '　出力部
        '――――――――――――――――――――――――――――
        Friend ReadOnly Property OutP()
            Get
                ' Each read recomputes the coordinates and CloTau from the current A, R and L, so
                ' OutTau is only current after OutP has been read.
                Calc_CloP()
                Return Otxyz
            End Get
        End Property
        '----------------------------
        Friend ReadOnly Property OutTau()
            Get
                Return CloTau
            End Get
        End Property
        '------------------------------------------------------------------------
        '    関数：Dim 戻り = Function Rund(引数,桁数)
        ' 　機能： 四捨五入
        '　戻り値：Double型
        ' 　引数１　：　InN 処理対象数値
        ' 　引数２　：　Ket 数値の小数点以下桁数
        '------------------------------------------------------------------------
        Private Function Rund(ByVal InN As Double, ByVal Ket As Integer) As Double
            ' Rounds half away from zero to Ket decimals by rounding the magnitude and then
            ' restoring the sign: Rund(-1.25, 1) floors 12.5 + 0.5 to 13 and returns -1.3.
            Try
                Dim SoG As Double
                If InN >= 0 Then
                    SoG = 1
                Else
                    SoG = -1
                End If
                Return (SoG * Math.Floor(Math.Abs(InN) * 10 ^ Ket + 0.5)) / 10 ^ Ket
            Catch ex As Exception
                MsgBox(ex.Message & " Rund")
            End Try
        End Function
        '------------------------------------------------------------------------
        ' 　機能： クロソイド座標点計算
        '------------------------------------------------------------------------
        Private Sub Calc_CloP()
            Dim Zwx As Double = 1
            Dim Wxyz As 初期設定.Point3D
            Try
                Dim skk As Double = 1
                Dim bo As Double = 1
                Dim k As Integer = 1
                Dim dum As Double

                ' τ = L / (2|R|) is the tangent angle at the clothoid end; with A = 60, R = 200
                ' and L = 18 it is 0.045 rad.
                CloTau = CloL / (2 * Math.Abs(CloR))
                ' Mt = A·√(2τ) is the factor in front of the x series and equals L when A² = R·L:
                ' 60 · 0.3 = 18.
                Dim Mt As Double = CloA * Math.Sqrt(2 * CloTau)
                Dim zwx0 As Double = 0
                Wxyz.x = Mt
                ' Terms are added until x changes by less than Pric; the first pass compares the
                ' leading value with zero.
                Do While Math.Abs(Wxyz.x - zwx0) >= Pric
                    zwx0 = Wxyz.x
                    k += 1
                    ' Each pass builds the next term from the previous one, giving x = Mt·(1 −
                    ' τ²/10 + τ⁴/216 − …); for the example x ≈ 18 · (1 − 0.0002025) ≈ 17.9964.
                    bo = -bo / ((2 * k - 2) * (2 * k - 3)) * CloTau ^ 2
                    dum = bo / (4 * k - 3)
                    skk += dum
                    Wxyz.x = Mt * skk
                Loop
                ' The value is rounded to 初期設定.CloKeta decimals, and this rounded value is what
                ' OutP returns.
                Otxyz.x = Rund(Wxyz.x, 初期設定.CloKeta)
            Catch ex As Exception
                MsgBox(ex.Message & " Calc_CloP x")
            End Try

            Try
                Dim skk As Double = 1 / 3
                Dim bo As Double = 1
                Dim k As Integer = 1
                Dim dum As Double

                ' The y series is Mt·(1/3 − τ²/42 + τ⁴/1320 − …) with Mt = A·τ·√(2τ); the example
                ' gives Mt = 0.81 and y ≈ 0.27 − 0.00004 ≈ 0.26996.
                Dim Mt As Double = CloA * CloTau * Math.Sqrt(2 * CloTau)
                Dim zwx0 As Double = 0
                Wxyz.y = Mt * skk
                Do While Math.Abs(Wxyz.y - zwx0) >= Pric
                    zwx0 = Wxyz.y
                    k += 1
                    bo = -bo / ((2 * k - 1) * (2 * k - 2)) * CloTau ^ 2
                    dum = bo / (4 * k - 1)
                    skk += dum
                    Wxyz.y = Mt * skk
                Loop
                Otxyz.y = Zwx * Rund(Wxyz.y, 初期設定.CloKeta)
            Catch ex As Exception
                MsgBox(ex.Message & " Calc_CloP y")
            End Try
        End Sub
        '--------------------------------------------------------------------------------
    End Class
    '--------------------------------------------------------------------------------
    Friend Class C_Calc_Center
        '------------------------------------------
        '―入力部
        Private Pric As Double          '精度
        ''' <summary>
        ''' C_Calc_Center builds the key points for one window IP(0), IP(1), IP(2). IP(1).Data(0) is
        ''' read as the radius R, Data(1) as A1 of the entry clothoid and Data(2) as A2 of the exit
        ''' clothoid, and a zero A means no clothoid on that side. In each output point, Data(3)
        ''' holds the length from the previous output point, or 0 where Calc_Center_Ctrl's L_Set
        ''' later fills in a distance.
        ''' </summary>
        Private CloA1 As Double         'クロソイド変化点1のA値
        Private CloA2 As Double         'クロソイド変化点2のＡ値
        Private CloR As Double
        Private CloL As Double
        Private CalPat As 初期設定.定数

        Private IP() As 初期設定.Point3D       '交点座標
        '―出力部
        Private CP() As 初期設定.Point3D       'クロソイドセンター座標
        '------------------------------------------
        '入力変数
        Friend Sub New(ByVal value As Double)
            Pric = value
        End Sub

        ''' <summary>
        ''' This constructor is used with OtCtAddP: Pat chooses the direction and Callen the
        ''' distance along the clothoid at which the extra point is wanted.
        ''' </summary>
        Friend Sub New(ByVal value As Double, ByVal Pat As 初期設定.定数, ByVal Callen As Double)
            Pric = value
            CalPat = Pat
            CloL = Callen
        End Sub

        ''' <summary>
        ''' Builds one unlabelled point at distance CloL along a clothoid of the window. With 順転 the
        ''' clothoid uses A1 = IP(1).Data(1). Otherwise it uses A2 = IP(1).Data(2), CloL becomes the
        ''' length remaining from IP(2).Data(3), and IP is reordered by Array_Turn. A read with 逆転
        ''' changes CloL and IP, so each instance yields one such point.
        ''' </summary>
        Public ReadOnly Property OtCtAddP() As Object
            Get
                Try
                    If CalPat = 初期設定.定数.順転 Then
                        CloA1 = IP(1).Data(1)
                    Else
                        CloA1 = IP(1).Data(2)
                        CloL = IP(2).Data(3) - CloL
                        IP = Array_Turn(IP)
                    End If
                    ' Here R is the radius of curvature at that distance, from A² = R·L: A1 = 60
                    ' and CloL = 9 give R = 400, and C_Calc_Clo then works with L = 3600 / 400 =
                    ' 9.
                    CloR = CloA1 ^ 2 / CloL
                    Calc_Center_Clo_Add()
                    If CalPat = 初期設定.定数.逆転 Then
                        ' In the reversed case ctrl0 is negated and Data(3) takes IP(0).Data(3)
                        ' minus the remaining length.
                        CP(0).ctrl0 = -CP(0).ctrl0
                        CP(0).Data(3) = IP(0).Data(3) - CloL
                    Else
                        CP(0).Data(3) = CloL
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message & " OtCtAddP")
                End Try
                Return CP
            End Get
        End Property

        Public WriteOnly Property InputCurve() As 初期設定.Point3D()
            Set(ByVal value As 初期設定.Point3D())
                Try
                    If value Is Nothing Then
                        IP = Nothing
                    Else
                        IP = value
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message & " C_Calc_Center InIP")
                End Try
            End Set
        End Property
        '------------------------------------------
        '出力変数
        Public ReadOnly Property CenterCurve() As 初期設定.Point3D()
            Get
                ' R, A1 and A2 are loaded from IP(1) on every read, so a read reflects the latest
                ' InputCurve; the result is the CP array of the chosen builder.
                Try
                    CloR = IP(1).Data(0)
                    CloA1 = IP(1).Data(1)
                    CloA2 = IP(1).Data(2)
                    Select Case Line_JG()
                        Case 初期設定.LineCurveFlag.直線
                            Calc_Center_L()
                        Case 初期設定.LineCurveFlag.単曲線
                            Calc_Center_R()
                        Case 初期設定.LineCurveFlag.ｸﾛｿｲﾄﾞ
                            Calc_Center_Clo()
                        Case 初期設定.LineCurveFlag.ｸﾛｿｲﾄﾞR
                            Calc_Center_Clo_R(初期設定.定数.順転)
                        Case 初期設定.LineCurveFlag.Rｸﾛｿｲﾄﾞ
                            ' An exit-only clothoid is built as an entry clothoid on the reordered
                            ' window. A2 moves into A1 and Calc_Center_Clo_R runs with 逆転, so its
                            ' last point is labelled BC. CP is then turned back before Turn_Tran
                            ' fixes directions and lengths.
                            IP = 関数.Array_Turn(IP)
                            CloA1 = CloA2
                            CloA2 = 0
                            Calc_Center_Clo_R(初期設定.定数.逆転)
                            CP = 関数.Array_Turn(CP)
                            Turn_Tran()
                    End Select
                    Return CP
                Catch ex As Exception
                    MsgBox(ex.Message & " C_Calc_Center OtCt")
                    Return Nothing
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Derives an A value from R = IP(1).Data(0) and the τ of the clothoid with A1: Kyo is the
        ''' angle at IP(1) between the legs, and A = √(R · 2R(π − Kyo − τ)). Taking R = 100, Kyo =
        ''' 2.8 and τ = 0.1 gives 2R · 0.24159 = 48.318 and A = √4831.8 ≈ 69.51.
        ''' </summary>
        Public ReadOnly Property TotalClothoidA() As Double
            Get
                Try
                    CloR = IP(1).Data(0)
                    CloA1 = IP(1).Data(1)
                    Dim WnG As New C_Calc_Clo(Pric)
                    Dim xyz As New 初期設定.Point3D
                    Dim Asig As Integer = 1
                    If Cal_Zzrte(IP(0), IP(2), cal_ang(IP(0), IP(1))).y < 0 Then Asig = -1

                    WnG.RadiusInput = CloR
                    WnG.ArcParameter = CloA1
                    xyz = WnG.OutP
                    Dim Tau As Double = WnG.OutTau

                    Dim Kyo As Double = Math.Abs(cal_kang(IP(1), IP(0), IP(2)))
                    ' Angles above π are folded, so Kyo is the smaller angle between the legs.
                    If Kyo > Math.PI Then Kyo = (Math.PI * 2) - Kyo
                    Dim kyoPict As Double = Math.PI - Kyo - Tau
                    Dim kyoPric As Double = 2.0 * CloR * kyoPict

                    Dim tstA As Double = System.Math.Sqrt(CloR * kyoPric)
                    Return tstA
                Catch ex As Exception
                    MsgBox(ex.Message & " TotCloA")
                End Try
            End Get
        End Property
        '------------------------------------------
        Private Sub Turn_Tran()
            ' Turn_Tran adapts a reversed CP to forward order. ctrl0 is negated on each point
            ' except those holding the -999 marker. Data(3), the length from the preceding point,
            ' moves one slot later: lengths [0, l1, l2, l3] reversed to [l3, l2, l1, 0] become [0,
            ' l3, l2, l1].
            Try
                Dim ix As Integer = 0
                For i As Integer = CP.Length - 1 To 0 Step -1
                    If CP(ix).ctrl0 <> -999 Then CP(ix).ctrl0 = -CP(ix).ctrl0
                    ix += 1
                Next
                ' The loop runs from the end down, so each slot copies its neighbour before that
                ' neighbour is overwritten.
                For i As Integer = CP.Length - 1 To 1 Step -1
                    CP(i).Data(3) = CP(i - 1).Data(3)
                Next
                CP(0).Data(3) = 0
            Catch ex As Exception
                MsgBox(ex.Message & " Turn_Tran")
            End Try

        End Sub

        Private Function Line_JG() As 初期設定.LineCurveFlag
            ' The tests run in this order. A collinear window or R = 0 therefore gives a straight
            ' point whatever the A values, and the single-clothoid tests only run once both A
            ' values being zero has been ruled out.
            If IP Is Nothing Then
                Return 初期設定.LineCurveFlag.NG
            ElseIf ArcCalculator.ArePointsCollinear(IP(0), IP(1), IP(2)) = True Then
                Return 初期設定.LineCurveFlag.直線
            ElseIf IP(1).Data(0) = 0 Then
                Return 初期設定.LineCurveFlag.直線
            ElseIf IP(1).Data(1) = 0 And IP(1).Data(2) = 0 Then
                Return 初期設定.LineCurveFlag.単曲線
            Else
                If IP(1).Data(1) = 0 Then Return 初期設定.LineCurveFlag.Rｸﾛｿｲﾄﾞ
                If IP(1).Data(2) = 0 Then Return 初期設定.LineCurveFlag.ｸﾛｿｲﾄﾞR
                If IP(1).Data(1) > 0 And IP(1).Data(2) > 0 Then Return 初期設定.LineCurveFlag.ｸﾛｿｲﾄﾞ
            End If
        End Function

        Private Sub Calc_Center_L()
            ' For a straight window only IP(1) is output, labelled with its station. Data(0) and
            ' Data(1) are the incoming and outgoing bearings turned by π/2, and Data(3) stays 0
            ' for L_Set to fill.
            Try
                Dim ang01 As Double = 関数.cal_ang(IP(0), IP(1))
                Dim ang12 As Double = 関数.cal_ang(IP(1), IP(2))
                Dim asg As Integer = 1
                If 関数.Cal_Zzrte(IP(0), IP(2), ang01).y < 0 Then asg = -1
                '-----------------------------------------------------------------------
                ReDim CP(0)
                CP(0) = IP(1)
                With CP(0)
                    .Line_New(初期設定.定数.ONN)
                    .ctl = IP(1).sten  '文字コード
                    ' -999 in Vec and ctrl0 marks a point without a curve direction; Turn_Tran and
                    ' BEP_Vec_Set use the same marker.
                    .Vec = -999
                    .ctrl0 = -999
                    '角度
                    .Data(0) = ang01 + Math.PI / 2
                    .Data(1) = ang12 + Math.PI / 2
                    .Data(2) = 0
                    .Data(3) = 0
                End With

            Catch ex As Exception
                MsgBox(ex.Message & " Calc_Center_L")
            End Try

        End Sub

        Private Sub Calc_Center_R()
            ' Builds BC, SP and EC of a circle of radius R tangent to both legs. The construction
            ' runs on the points Cal_Zzrte gives about IP(1) at bearing Ang01, and each result is
            ' mapped back with cal_Zrote about IP(1) by Ang01.
            Try
                Dim Ang01 As Double = 関数.cal_ang(IP(0), IP(1))
                Dim Ang12 As Double = 関数.cal_ang(IP(1), IP(2))

                Dim p1lu As 初期設定.Point3D
                p1lu.DtSet(0, 0, 0)

                Dim o10 As 初期設定.Point3D = 関数.Cal_Zzrte(IP(1), IP(0), Ang01)
                Dim o11 As 初期設定.Point3D = 関数.Cal_Zzrte(IP(1), IP(2), Ang01)

                Dim tkgr001 As Double = (関数.CalcAngleXY(o11) + Math.PI) / 2.0

                Dim sinkg As Double = 関数.cal_kang(p1lu, o11, o10)
                ' b1lug = |R / sin(θ/2)|, with θ the angle between the legs at IP(1), is the
                ' distance from IP(1) to pm0 on the bisector; for legs at a right angle and R =
                ' 100 it is 141.42.
                Dim b1lug As Double = Math.Abs(CloR / Math.Sin(sinkg / 2))
                Dim p1lg0 As 初期設定.Point3D
                p1lg0.DtSet(b1lug, 0, 0)
                Dim pm0 As 初期設定.Point3D = 関数.cal_Zrote(p1lu, p1lg0, tkgr001)

                Dim tnasg As Integer = 1
                If 関数.Cal_Zzrte(IP(0), IP(2), Ang01).y < 0 Then tnasg = -1
                ' tnasg is -1 when Cal_Zzrte gives IP(2) a negative y, which moves the R offset to
                ' the other side; O00, the offset point from pm0, is BC.
                p1lg0.DtSet(0, -tnasg * CloR, 0)
                Dim O00 As 初期設定.Point3D = 関数.cal_Zrote(pm0, p1lg0, 0)

                Dim tgkg002 As Double = 関数.CalcAngleXY(o11)
                ' pm00, the same offset turned by the direction of o11, is EC.
                Dim pm00 As 初期設定.Point3D = 関数.cal_Zrote(pm0, p1lg0, tgkg002)
                Dim O01 As 初期設定.Point3D = 関数.cal_cntr(O00, pm00)

                Dim Plg As 初期設定.Point3D
                Plg.DtSet(CloR, 0, 0)
                ' SP is the point R from pm0 toward the midpoint O01 of BC and EC, the middle of
                ' the arc.
                Dim Oc As 初期設定.Point3D = 関数.cal_Zrote(pm0, Plg, 関数.cal_ang(pm0, O01))

                '----------------------------------------------------------------------
                ReDim CP(2)

                CP(0) = 関数.cal_Zrote(IP(1), O00, Ang01)
                CP(1) = 関数.cal_Zrote(IP(1), Oc, Ang01)
                CP(2) = 関数.cal_Zrote(IP(1), pm00, Ang01)
                With CP(0)
                    .Line_New(初期設定.定数.ONN)
                    .ctl = "BC" & IP(1).sten
                    .Vec = -999
                    .ctrl0 = LDir_Jg(tnasg)
                    '角度
                    .Data(0) = Ang01 + Math.PI / 2
                    .Data(1) = 0
                    .Data(2) = 0
                    .Data(3) = 0
                End With

                With CP(1)
                    .Line_New(初期設定.定数.ONN)
                    .ctl = "SP" & IP(1).sten

                    .Vec = 関数.cal_ang(Oc, pm0) + Ang01
                    .ctrl0 = LDir_Jg(tnasg)
                    '角度
                    .Data(0) = CloR
                    .Data(1) = 0
                    .Data(2) = 0
                    ' Data(3) is half the arc length, R times the angle from cal_kangCir over 2: R
                    ' = 100 with a quarter turn gives 78.54, here and again on EC.
                    .Data(3) = Math.Abs(CloR * 関数.cal_kangCir(pm0, O00, Oc, pm00, .ctrl0) / 2)
                End With

                With CP(2)
                    .Line_New(初期設定.定数.ONN)
                    .ctl = "EC" & IP(1).sten
                    .Vec = -999
                    .ctrl0 = LDir_Jg(tnasg)
                    '角度
                    .Data(0) = Ang12 + Math.PI / 2
                    .Data(1) = 0
                    .Data(2) = 0
                    .Data(3) = CP(1).Data(3)
                End With

            Catch ex As Exception
                MsgBox(ex.Message & " Calc_Center_R")
            End Try
        End Sub

        Private Sub Calc_Center_Clo_R(ByVal JGFlg As 初期設定.定数)
            ' Builds KA, KE, SP and the curve end for an entry clothoid A1 followed by a circle of
            ' radius R. The clothoid is laid out in a local frame with KA at the origin, then
            ' shifted along x so its tangent crossing lands on IP(1). Finally it is placed from
            ' IP(0) at bearing Ad2dohan with cal_Zrote.
            Try
                Dim WnG As New C_Calc_Clo(Pric)
                Dim Mt As 初期設定.Point3D
                Dim Asig As Integer = 1
                ' Asig = -1 mirrors the local y values below, and LDir_Jg turns it into 逆転 for
                ' ctrl0.
                If Cal_Zzrte(IP(0), IP(2), cal_ang(IP(0), IP(1))).y < 0 Then Asig = -1

                ' R is set before A, so the setter derives L = A1² / R from the right radius.
                WnG.RadiusInput = CloR
                WnG.ArcParameter = CloA1
                Mt = WnG.OutP
                Dim Tau As Double = WnG.OutTau

                Dim PllCtr As 初期設定.Point3D
                Dim Pll As 初期設定.Point3D
                PllCtr.DtSet(0, CloR, 0)
                ' Pll, from cal_Zrote of (0, R) about Mt by Tau, serves as the circle centre: the
                ' curve end is R from it and SP is found R from it.
                Pll = cal_Zrote(Mt, PllCtr, Tau)
                Pll.y = Asig * Pll.y
                Mt.y = Asig * Mt.y

                Dim CurveCenter As 初期設定.Point3D = Cal_Zzrte(IP(1), IP(2), cal_ang(IP(0), IP(1)))
                Dim ang01 As Double = CalcAngleXY(CurveCenter)
                Dim pcenterg As 初期設定.Point3D
                pcenterg.DtSet(0, -Asig * CloR, 0)
                ' o00 is Pll offset by R and turned by ang01, the direction of the second leg in
                ' the local frame; it is the curve end.
                Dim o00 As 初期設定.Point3D = cal_Zrote(Pll, pcenterg, ang01)
                Dim Ad2dohan As Double = cal_ang(IP(0), IP(1))
                Dim Ad12 As Double = cal_ang(IP(1), IP(2))
                Dim Atheta As Double = Ad12 - Ad2dohan

                Dim Adjust As Double
                ' Adjust is where the line through o00 at the turn Atheta crosses the x axis, that
                ' is the local position of IP(1). Allen = |IP(0)IP(1)| − Adjust is then the
                ' distance from IP(0) to KA: with |IP(0)IP(1)| = 500 and Adjust = 120, KA lies 380
                ' from IP(0).
                Adjust = o00.x - o00.y / Math.Tan(Atheta)
                Dim PIP0P0 As Double = cal_lng(IP(0), IP(1), False)
                Dim Allen As Double = PIP0P0 - Adjust

                Dim p1lg0 As 初期設定.Point3D
                p1lg0.DtSet(Allen, 0, 0)
                ' Every local point moves by Allen, so the frame origin becomes IP(0) before
                ' cal_Zrote places the points.
                Mt.x = Mt.x + Allen
                Pll.x = Pll.x + Allen
                o00.x = o00.x + Allen

                ' SP is the point R from Pll toward the midpoint of KE and the curve end.
                Dim OC1 As 初期設定.Point3D = cal_cntr(Mt, o00)

                Dim plg00 As 初期設定.Point3D
                plg00.DtSet(CloR, 0, 0)
                Dim pm00 As 初期設定.Point3D = 関数.cal_Zrote(Pll, plg00, 関数.cal_ang(Pll, OC1))

                '----------------------------------------------------------------------
                ReDim CP(3)

                CP(0) = 関数.cal_Zrote(IP(0), p1lg0, Ad2dohan)
                CP(1) = 関数.cal_Zrote(IP(0), Mt, Ad2dohan)
                CP(2) = 関数.cal_Zrote(IP(0), pm00, Ad2dohan)
                CP(3) = 関数.cal_Zrote(IP(0), o00, Ad2dohan)

                With CP(0)
                    .Line_New(初期設定.定数.ONN)
                    .ctl = "KA" & IP(1).sten
                    .Vec = Ad2dohan + Asig * Math.PI / 2
                    .ctrl0 = LDir_Jg(Asig)
                    '角度
                    .Data(0) = 0
                    .Data(1) = CloA1
                    .Data(2) = 0
                    .Data(3) = 0
                End With

                With CP(1)
                    .Line_New(初期設定.定数.ONN)
                    .ctl = "KE" & IP(1).sten
                    .Vec = 関数.cal_ang(Mt, Pll) + Ad2dohan
                    .ctrl0 = LDir_Jg(Asig)
                    '角度
                    .Data(0) = CloR
                    .Data(1) = CloA1
                    ' Data(2) and Data(3) hold the clothoid length L = A1² / R, KE's distance from
                    ' KA: A1 = 60 and R = 200 give 18.
                    .Data(2) = CloA1 ^ 2 / CloR
                    .Data(3) = CloA1 ^ 2 / CloR
                End With

                With CP(2)
                    .Line_New(初期設定.定数.ONN)
                    .ctl = "SP" & IP(1).sten
                    .Vec = 関数.cal_ang(pm00, Pll) + Ad2dohan
                    .ctrl0 = LDir_Jg(Asig)
                    '角度
                    .Data(0) = CloR
                    .Data(1) = 0
                    .Data(2) = 0
                    .Data(3) = Math.Abs((CloR * 関数.cal_kangCir(Pll, Mt, pm00, o00, .ctrl0) / 2))
                End With

                With CP(3)
                    .Line_New(初期設定.定数.ONN)
                    .Vec = -999
                    .ctrl0 = LDir_Jg(Asig)
                    '角度
                    .Data(0) = 関数.cal_ang(o00, Pll) + Ad2dohan
                    .Data(1) = 0
                    .Data(2) = 0
                    .Data(3) = CP(2).Data(3)
                    ' With 逆転 the points run backwards, so the last point is BC and its direction
                    ' turns by π; CenterCurve turns the array back afterwards.
                    If JGFlg = 初期設定.定数.順転 Then
                        .ctl = "EC" & IP(1).sten
                    Else
                        .ctl = "BC" & IP(1).sten
                        .Data(0) += Math.PI
                    End If

                    ' When Asig = -1 another π is added, so a reversed build with Asig = -1 gets
                    ' 2π in total.
                    If LDir_Jg(Asig) = 初期設定.定数.逆転 Then .Data(0) += Math.PI
                End With
            Catch ex As Exception
                MsgBox(ex.Message & " Calc_Center_Clo_R")
            End Try

        End Sub

        Private Sub Calc_Center_Clo()
            ' Builds clothoid A1, circle R, clothoid A2. The entry clothoid is laid out as in
            ' Calc_Center_Clo_R. The exit clothoid is laid out from IP(2)'s side, turned by the
            ' angle between the legs and shifted so both circle centres coincide, and then the
            ' tangent crossing is moved onto IP(1).
            Try
                Dim WnG As New C_Calc_Clo(Pric)
                Dim Mt, Mtcloy As 初期設定.Point3D
                Dim Asig As Integer = 1
                If Cal_Zzrte(IP(0), IP(2), cal_ang(IP(0), IP(1))).y < 0 Then Asig = -1

                WnG.RadiusInput = CloR
                WnG.ArcParameter = CloA1
                Mt = WnG.OutP
                Dim Tau As Double = WnG.OutTau

                Dim PllCtr As 初期設定.Point3D
                Dim Pll As 初期設定.Point3D
                PllCtr.DtSet(0, CloR, 0)
                Pll = cal_Zrote(Mt, PllCtr, Tau)
                Pll.y = Asig * Pll.y
                Mt.y = Asig * Mt.y

                Dim Asig2 As Integer = 1
                ' Asig2 is the side test seen from IP(2) toward IP(1), used to mirror the exit
                ' clothoid.
                If Cal_Zzrte(IP(2), IP(0), cal_ang(IP(2), IP(1))).y < 0 Then Asig2 = -1

                ' Reusing WnG keeps R, and the ArcParameter setter recomputes L for A2, so OutP
                ' and OutTau now describe the exit clothoid.
                WnG.ArcParameter = CloA2
                Mtcloy = WnG.OutP
                Dim Tau2 As Double = WnG.OutTau

                Dim Pllcent As 初期設定.Point3D
                Dim Pllcloy As 初期設定.Point3D
                Pllcent.DtSet(0, CloR, 0)
                Pllcloy = cal_Zrote(Mtcloy, Pllcent, Tau2)
                Mtcloy.y = Asig2 * Mtcloy.y
                Pllcloy.y = Asig2 * Pllcloy.y
                ' Ad2dohan is the turn from the first leg's bearing to the bearing from IP(2) to
                ' IP(1), which carries the exit clothoid into the entry frame.
                Dim Ad2dohan As Double = cal_ang(IP(2), IP(1)) - cal_ang(IP(0), IP(1))

                Dim Pllclor As 初期設定.Point3D '座標系の原点
                Dim p1lg0 As 初期設定.Point3D   '作図域
                Dim o00 As 初期設定.Point3D
                Dim PllyPllr As Double      '中心座標の変化量
                Dim PllxPllr As Double      '中心座標の変化量

                o00 = cal_Zrote(Pllclor, Mtcloy, Ad2dohan)
                Dim Pllc As 初期設定.Point3D = cal_Zrote(Pllclor, Pllcloy, Ad2dohan)
                ' The difference between the two circle centres is subtracted from the exit
                ' clothoid's points, so Pllc lands on Pll and one circle joins both clothoids.
                PllxPllr = Pllc.x - Pll.x
                PllyPllr = Pllc.y - Pll.y
                o00.x = o00.x - PllxPllr
                o00.y = o00.y - PllyPllr
                Pllc.x = Pllc.x - PllxPllr
                Pllc.y = Pllc.y - PllyPllr

                Dim PAL As 初期設定.Point3D
                ' PAL, the exit clothoid origin after that shift, becomes KA2.
                PAL.x = -PllxPllr
                PAL.y = -PllyPllr

                Dim Ad01 As Double = cal_ang(IP(0), IP(1))
                Dim Ad12 As Double = cal_ang(IP(1), IP(2))
                Dim Atheta As Double = Ad12 - Ad01

                Dim Adjust As Double
                ' As in Calc_Center_Clo_R, Adjust is where the exit tangent through KA2 crosses
                ' the local x axis, and Allen is the distance from IP(0) to KA1.
                Adjust = PAL.x - PAL.y / Math.Tan(Atheta)
                Dim PIP0P0 As Double = cal_lng(IP(0), IP(1), False)
                Dim Allen As Double = PIP0P0 - Adjust

                p1lg0.DtSet(Allen, 0, 0)
                Mt.x = Mt.x + Allen
                PAL.x = PAL.x + Allen
                o00.x = o00.x + Allen
                Pll.x = Pll.x + Allen
                Pllc.x = Pllc.x + Allen

                Dim OC1 As 初期設定.Point3D '円弧部内での円形曲線SPの中心座標OC１
                Dim OC2 As 初期設定.Point3D '円弧部内での円形曲線SPの中心座標OC２

                Dim plg00 As 初期設定.Point3D
                Dim lngOC01 As Double
                lngOC01 = cal_lng(Mt, o00, False)

                ' When KE1 and KE2 are no more than CloPric × 100 apart the arc has no length, so
                ' only KA1, KE and KA2 are output; otherwise the output is KA1, KE1, SP, KE2 and
                ' KA2.
                If lngOC01 > 初期設定.CloPric * 100 Then
                    OC1 = cal_cntr(Mt, o00)
                    plg00.DtSet(CloR, 0, 0)
                    OC2 = cal_Zrote(Pll, plg00, cal_ang(Pll, OC1))

                    ReDim CP(4)
                    CP(0) = 関数.cal_Zrote(IP(0), p1lg0, Ad01)
                    CP(1) = 関数.cal_Zrote(IP(0), Mt, Ad01)
                    CP(2) = 関数.cal_Zrote(IP(0), OC2, Ad01)
                    CP(3) = 関数.cal_Zrote(IP(0), o00, Ad01)
                    CP(4) = 関数.cal_Zrote(IP(0), PAL, Ad01)
                Else
                    '----------------------------------------------------------------------
                    ReDim CP(2)

                    CP(0) = 関数.cal_Zrote(IP(0), p1lg0, Ad01)
                    CP(1) = 関数.cal_Zrote(IP(0), Mt, Ad01)
                    CP(2) = 関数.cal_Zrote(IP(0), PAL, Ad01)
                End If

                With CP(0)
                    .Line_New(初期設定.定数.ONN)
                    .ctl = "KA1" & IP(1).sten
                    .Vec = Ad01 + Asig * Math.PI / 2
                    .ctrl0 = LDir_Jg(Asig)
                    '角度
                    .Data(0) = 0
                    .Data(1) = CloA1
                    .Data(2) = 0
                    .Data(3) = 0
                End With

                If lngOC01 > 初期設定.CloPric * 100 Then
                    With CP(1)
                        .Line_New(初期設定.定数.ONN)
                        .ctl = "KE1" & IP(1).sten
                        .Vec = cal_ang(Mt, Pll) + Ad01
                        .ctrl0 = LDir_Jg(Asig)
                        '角度
                        .Data(0) = CloR
                        .Data(1) = CloA1
                        .Data(2) = CloA1 ^ 2 / CloR
                        .Data(3) = CloA1 ^ 2 / CloR
                    End With

                    With CP(2)
                        .Line_New(初期設定.定数.ONN)
                        .ctl = "SP" & IP(1).sten
                        .Vec = cal_ang(OC2, Pll) + Ad01
                        .ctrl0 = LDir_Jg(Asig)
                        '角度
                        .Data(0) = CloR
                        .Data(1) = 0
                        .Data(2) = 0
                        ' The angle at Pll between KE1 and KE2 is folded to at most π, and half
                        ' the arc goes on SP and half on KE2: R = 200 with 0.5 rad gives 50 each.
                        Dim kyo0 As Double = Math.Abs(cal_kang(Pll, Mt, o00))
                        If kyo0 > Math.PI Then kyo0 = (Math.PI * 2) - kyo0
                        .Data(3) = CloR * kyo0 / 2
                    End With

                    With CP(3)
                        .Line_New(初期設定.定数.ONN)
                        .ctl = "KE2" & IP(1).sten
                        .Vec = cal_ang(o00, Pll) + Ad01
                        .ctrl0 = LDir_Jg(Asig)
                        '角度
                        .Data(0) = CloR
                        .Data(1) = CloA2
                        .Data(2) = CloA2 ^ 2 / CloR
                        Dim Kyo2 As Double = Math.Abs(cal_kang(Pll, Mt, o00))
                        If Kyo2 > Math.PI Then Kyo2 = (Math.PI * 2) - Kyo2
                        .Data(3) = CloR * Kyo2 / 2
                    End With

                    With CP(4)
                        .Line_New(初期設定.定数.ONN)
                        .ctl = "KA2" & IP(1).sten
                        .Vec = cal_ang(IP(1), IP(2)) + Asig * Math.PI / 2
                        .ctrl0 = LDir_Jg(Asig)
                        '角度
                        .Data(0) = 0
                        .Data(1) = CloA2
                        .Data(2) = 0
                        ' KA2's Data(3) is the exit clothoid length A2² / R.
                        .Data(3) = CloA2 ^ 2 / CloR
                    End With
                Else
                    With CP(1)
                        .Line_New(初期設定.定数.ONN)
                        .ctl = "KE" & IP(1).sten
                        .Vec = 関数.cal_ang(Mt, Pll) + Ad01
                        .ctrl0 = LDir_Jg(Asig)
                        '角度
                        .Data(0) = CloR
                        .Data(1) = CloA1
                        .Data(2) = CloA1 ^ 2 / CloR
                        .Data(3) = CloA1 ^ 2 / CloR
                    End With
                    With CP(2)
                        .Line_New(初期設定.定数.ONN)
                        .ctl = "KA2" & IP(1).sten
                        .Vec = 関数.cal_ang(IP(1), IP(2)) + Asig * Math.PI / 2
                        .ctrl0 = LDir_Jg(Asig)
                        '角度
                        .Data(0) = 0
                        .Data(1) = CloA2
                        .Data(2) = 0
                        .Data(3) = CloA2 ^ 2 / CloR
                    End With
                End If
            Catch ex As Exception
                MsgBox(ex.Message & " Calc_Center_Clo")
            End Try
        End Sub

        Private Sub Calc_Center_Clo_Add()
            ' Lays out one point of the clothoid with A1 and R from IP(0) along the bearing to
            ' IP(1), without the Allen shift the other builders use. Vec is the direction from
            ' that point to Pll, and ctrl0 comes from the side test.
            Try
                Dim WnG As New C_Calc_Clo(Pric)
                Dim Mt As 初期設定.Point3D
                Dim Asig As Integer = 1
                If Cal_Zzrte(IP(0), IP(2), cal_ang(IP(0), IP(1))).y < 0 Then Asig = -1

                WnG.RadiusInput = CloR
                WnG.ArcParameter = CloA1
                Mt = WnG.OutP
                Dim Tau As Double = WnG.OutTau

                Dim PllCtr As 初期設定.Point3D
                Dim Pll As 初期設定.Point3D
                PllCtr.DtSet(0, CloR, 0)
                Pll = cal_Zrote(Mt, PllCtr, Tau)
                Pll.y = Asig * Pll.y
                Mt.y = Asig * Mt.y

                Dim Ad01 As Double = cal_ang(IP(0), IP(1))
                ReDim CP(0)
                CP(0) = cal_Zrote(IP(0), Mt, Ad01)
                With CP(0)
                    .Line_New(初期設定.定数.ONN)
                    .ctl = ""
                    .Vec = cal_ang(Mt, Pll) + Ad01
                    .ctrl0 = LDir_Jg(Asig)
                End With

            Catch ex As Exception
                MsgBox(ex.Message & " Calc_Center_Clo_Add")
            End Try
        End Sub

        Private Function LDir_Jg(ByVal Flg As Integer) As 初期設定.定数
            ' A negative side sign gives 逆転; zero or positive gives 順転.
            Dim top As 初期設定.定数 = 初期設定.定数.順転
            If Flg < 0 Then top = 初期設定.定数.逆転
            Return top
        End Function

    End Class
    '----------------------------------------
    Friend Class Calc_Center_Ctrl
        '------------------------------------------
        '―入力部
        Private IP() As 初期設定.Point3D
        ''' <summary>
        ''' Calc_Center_Ctrl turns a whole list of intersection points, set through InIP, into one
        ''' ordered list of key points. The list has start and end points, the source intersection
        ''' index in ctrl1 and lengths in Data(3); CP keeps the last result.
        ''' </summary>
        Private CP() As 初期設定.Point3D
        Private Pric As Double          '精度
        Private CloA1 As Double         'クロソイド変化点1のA値
        Private CloA2 As Double         'クロソイド変化点2のＡ値
        Private CloR As Double
        Private CloL As Double
        '------------------------------------------
        '入力変数
        Friend Sub New(ByVal value As Double)
            Pric = value
        End Sub

        Public WriteOnly Property InIP() As 初期設定.Point3D()
            Set(ByVal value As 初期設定.Point3D())
                Try
                    If value Is Nothing Then
                        IP = Nothing
                    Else
                        IP = value
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message & " C_Calc_Center InIP")
                End Try
            End Set
        End Property
        '------------------------------------------
        '出力変数
        Public ReadOnly Property OtCt() As 初期設定.Point3D()
            Get
                ' OtCt slides a window of three over IP, so each interior point i is computed with
                ' its neighbours i - 1 and i + 1; the end points only add their own entries.
                Dim CpG As 初期設定.Point3D()
                Try
                    If IP.Length < 2 Then Return Nothing
                    Dim CtrCal As New C_Calc_Center(初期設定.CloPric)
                    ' Each interior window yields at most five points, so IP.Length × 5 + 1 slots
                    ' always suffice.
                    Dim OutCp As 初期設定.Point3D() = New 初期設定.Point3D(IP.Length * 5) {}
                    OutCp(0) = IP(0)
                    OutCp(0).ctl = OutCp(0).sten
                    Dim InIP(2) As 初期設定.Point3D
                    Dim ix As Integer = 1
                    For i As Integer = 1 To IP.Length - 2
                        InIP(0) = IP(i - 1)
                        InIP(1) = IP(i)
                        InIP(2) = IP(i + 1)
                        ' The same InIP array and CtrCal are reused for every window, and
                        ' CenterCurve reads the window anew on each call.
                        CtrCal.InputCurve = InIP
                        CpG = CtrCal.CenterCurve
                        ' IP_Set tags each returned point with the index i of the intersection
                        ' that produced it.
                        IP_Set(CpG, i)
                        Copy_Matrix(OutCp, ix, CpG)
                        ix += CpG.Length
                    Next
                    ' ix now counts the points written, and keeping index ix leaves one slot for
                    ' the end point: 4 intersections whose windows give 3 and 5 points make ix = 9
                    ' and 10 entries.
                    ReDim Preserve OutCp(ix)
                    BEP_Vec_Set(IP, OutCp, 0, 初期設定.Operation.TOP)
                    ' The end point is written after the trim, tagged with the last intersection
                    ' index and labelled by its station.
                    OutCp(OutCp.Length - 1) = IP(IP.Length - 1)
                    OutCp(OutCp.Length - 1).ctrl1 = IP.Length - 1
                    OutCp(OutCp.Length - 1).ctl = OutCp(OutCp.Length - 1).sten
                    BEP_Vec_Set(IP, OutCp, OutCp.Length - 1, 初期設定.Operation.BOT)
                    ' L_Set runs after all points are placed, since it fills each zero Data(3)
                    ' from the previous output point.
                    L_Set(OutCp)

                    For i As Integer = 0 To OutCp.Length - 1
                        ' Every output point is marked 線形測点 through Para_Set.
                        Para_Set(OutCp(i), 初期設定.LineCurveFlag.線形測点, 0)
                    Next
                    CP = OutCp
                    Return CP
                Catch ex As Exception
                    MsgBox(ex.Message & " C_Calc_Center OtCt")
                End Try
            End Get
        End Property

        Public ReadOnly Property OtCt2() As 初期設定.Point3D()
            Get
                ' OtCt2 handles two points: it outputs only the start and end, with directions
                ' from the single leg IP(0) to IP(1).
                Try
                    Dim OutCp(1) As 初期設定.Point3D
                    OutCp(0) = IP(0)
                    OutCp(0).ctl = OutCp(0).sten
                    OutCp(1) = IP(1)
                    OutCp(1).ctrl1 = 1
                    OutCp(1).ctl = OutCp(1).sten
                    BEP_Vec_Set(IP, OutCp, 0, 初期設定.Operation.TOP)
                    BEP_Vec_Set(IP, OutCp, 1, 初期設定.Operation.BOT)
                    L_Set(OutCp)
                    For i As Integer = 0 To OutCp.Length - 1
                        Para_Set(OutCp(i), 初期設定.LineCurveFlag.線形測点, 0)
                    Next
                    CP = OutCp
                    Return CP
                Catch ex As Exception
                    MsgBox(ex.Message & " C_Calc_Center OtCt2")
                    Return Nothing
                End Try
            End Get
        End Property
        '------------------------------------------
        Private Sub BEP_Vec_Set(ByVal inIP() As 初期設定.Point3D, ByRef GetCp() As 初期設定.Point3D, ByVal Id As Integer, ByVal Pat As 初期設定.Operation)
            ' Gives an end point the form of a straight point: -999 markers, and Data(0) set to
            ' the first leg's bearing plus π/2 for TOP or the last leg's for any other Pat.
            Try
                Dim Ang As Double
                If Pat = 初期設定.Operation.TOP Then
                    Ang = 関数.cal_ang(inIP(0), inIP(1)) + (Math.PI / 2)
                Else
                    Ang = 関数.cal_ang(inIP(inIP.Length - 2), inIP(inIP.Length - 1)) + (Math.PI / 2)
                End If
                With GetCp(Id)
                    .Vec = -999
                    .ctrl0 = -999
                    .Data(0) = Ang
                End With
            Catch ex As Exception
                MsgBox(ex.Message & " BP_Vec_Set")
            End Try
        End Sub

        Private Sub IP_Set(ByVal Getxyz() As 初期設定.Point3D, ByVal idx As Integer)
            ' Getxyz is passed ByVal, but the array itself is shared with the caller, so the ctrl1
            ' values written here stay in CpG.
            Try
                For i As Integer = 0 To Getxyz.Length - 1
                    Getxyz(i).ctrl1 = idx
                Next
            Catch ex As Exception
                MsgBox(ex.Message & " IP_Set")
            End Try
        End Sub

        Private Sub L_Set(ByRef GetCp() As 初期設定.Point3D)
            ' Data(3) values already set by the curve builders, such as clothoid lengths and half
            ' arcs, are kept. Any zero is replaced by the cal_lng distance from the previous
            ' point, so an EC followed 40 away by the next window's KA gets 40 on the KA.
            Try
                GetCp(0).Data(3) = 0
                For i As Integer = 1 To GetCp.Length - 1
                    With GetCp(i)
                        If .Data(3) = 0 Then .Data(3) = cal_lng(GetCp(i - 1), GetCp(i), False)
                    End With
                Next
            Catch ex As Exception
                MsgBox(ex.Message & " L_Set")
            End Try
        End Sub

    End Class
End Module
'---------------------------------------------------------------------------------------
