''' <summary>
''' Works out elevations and 3D positions from surveyed control points, with no module-level state:
''' every value comes in through parameters and every result goes back through the return value or
''' ByRef arguments. ZZH_Calc_Jmp interpolates a height at an extra point from two end points by a
''' percent grade, and Make_Z1Z applies a horizontal-and-vertical offset to a base point.
''' Get_XYZ_K_to_S walks a given distance from the start, middle or end of a layout of straight and
''' circular legs, then passes the point to ArcCalculator for its height. Get_XYZ_S_to_S first turns
''' its S_Len, through ArcCalculator's conversions, into the distance Get_XYZ_K_to_S expects. Each
''' routine reports a runtime error in a message box.
''' </summary>
Module 標高計算部品
    ''' <summary>
    ''' Returns the height at H_GP_AN from the end points H_GP0 and H_GP1 plus OffSet. It hands back
    ''' the chord and the two distances to H_GP_AN through KLeng, K0Leng and K1Leng, and the percent
    ''' grade through Ang. L_Flg is in/out: True from the caller skips the collinearity test, and
    ''' False lets it be set here.
    ''' </summary>
    Public Function ZZH_Calc_Jmp(ByVal H_GP0 As Point3D, ByVal H_GP1 As Point3D, ByVal H_GP_AN As Point3D, _
        ByRef KLeng As Double, ByRef K0Leng As Double, ByRef K1Leng As Double, ByRef Ang As Double, _
        ByVal OffSet As Double, ByRef L_Flg As Boolean) As Double '標高を求める
        On Error GoTo L0

        Dim H_GPC As Point3D
        ' Preset so that an error raised before any branch assigns a height makes the function
        ' return -9 after the message box.
        ZZH_Calc_Jmp = -9
        KLeng = cal_lng(H_GP0, H_GP1, False) '始点終点直線距離
        If L_Flg = False Then
            L_Flg = ArcCalculator.ArePointsCollinear(H_GP0, H_GP1, H_GP_AN)
        End If
        K0Leng = cal_lng(H_GP0, H_GP_AN, False)
        K1Leng = cal_lng(H_GP1, H_GP_AN, False)
        Dim JSLen As Double
        ' Sum of both distances to H_GP_AN; it equals the run between the ends only when H_GP_AN
        ' sits between them on the line.
        JSLen = K0Leng + K1Leng
        If L_Flg = True Then
            ' KLeng at least as long as both side distances means H_GP_AN lies between the ends,
            ' so the grade is taken over K0Leng + K1Leng. For example, Z 10 to 12 with K0Leng 30
            ' and K1Leng 70 gives Ang 2 and a height of 10.6 plus OffSet.
            If KLeng >= K0Leng And KLeng >= K1Leng Then
                Ang = (H_GP1.Z - H_GP0.Z) / JSLen * 100
                ZZH_Calc_Jmp = (Ang / 100) * K0Leng + H_GP0.Z + OffSet
            Else
                ' H_GP_AN lies outside the ends, so the grade uses the chord and the height is
                ' extended from the nearer end. With Z 10 to 12, KLeng 100, K0Leng 120 and K1Leng
                ' 20, Ang is 2 and the height is 12 + 0.4 = 12.4 plus OffSet.
                Ang = (H_GP1.Z - H_GP0.Z) / KLeng * 100
                If K0Leng >= K1Leng Then
                    ZZH_Calc_Jmp = (Ang / 100) * K1Leng + H_GP1.Z + OffSet
                Else
                    ZZH_Calc_Jmp = H_GP0.Z - (Ang / 100) * K0Leng + OffSet
                End If
            End If
        Else
            ' Off the straight line, the same between/outside test picks which point goes in the
            ' middle of the three passed to Get_Cir_P and Set_Cir_P_Para: H_GP_AN when it lies
            ' between the ends, otherwise H_GP1 or H_GP0 in the two branches below.
            If KLeng >= K0Leng And KLeng >= K1Leng Then
                H_GPC = ArcCalculator.Get_Cir_P(H_GP0, H_GP_AN, H_GP1) '円の中心座標 + 半径
                ' The three length variables are passed to Set_Cir_P_Para before the grade and
                ' height are computed from them, so any values it writes back are the ones used
                ' and returned.
                ArcCalculator.Set_Cir_P_Para(H_GPC, H_GP0, H_GP_AN, H_GP1, KLeng, K0Leng, K1Leng)
                Ang = (H_GP1.Z - H_GP0.Z) / KLeng * 100
                ZZH_Calc_Jmp = H_GP0.Z + (K0Leng * Ang / 100) + OffSet
            Else
                If K0Leng >= K1Leng Then
                    H_GPC = ArcCalculator.Get_Cir_P(H_GP0, H_GP1, H_GP_AN) '円の中心座標 + 半径
                    ArcCalculator.Set_Cir_P_Para(H_GPC, H_GP0, H_GP1, H_GP_AN, KLeng, K0Leng, K1Leng)
                    Ang = (H_GP1.Z - H_GP0.Z) / K0Leng * 100
                    ZZH_Calc_Jmp = H_GP1.Z + (K1Leng * Ang / 100) + OffSet
                Else
                    H_GPC = ArcCalculator.Get_Cir_P(H_GP_AN, H_GP0, H_GP1) '円の中心座標 + 半径
                    ArcCalculator.Set_Cir_P_Para(H_GPC, H_GP_AN, H_GP0, H_GP1, KLeng, K0Leng, K1Leng)
                    Ang = (H_GP1.Z - H_GP0.Z) / K1Leng * 100
                    ZZH_Calc_Jmp = H_GP0.Z - (K0Leng * Ang / 100) + OffSet
                End If
            End If
        End If
        Exit Function
' Reached only through On Error; the result keeps whatever it held when the error occurred.
L0:
        MsgBox("Error ZZH_Calc_Jmp(標高計算部品)")
    End Function

    ''' <summary>
    ''' Replaces chgxldata with a point built from H_GetP; the incoming chgxldata only supplies the
    ''' angle, via cal_ang from H_GetP to it.
    ''' </summary>
    Public Sub Make_Z1Z(ByRef chgxldata As spacsv, ByVal H_GetP As Point3D, ByVal Tb_Agl As Double, ByVal Tb_Hit As Double)
        On Error GoTo L0
        Dim GAng, HV_Len As Double
        Dim Ver_d1 As Point3D
        Ver_d1 = Nothing
        ' The horizontal run scales with the height's magnitude while Z keeps its sign. For
        ' example, Tb_Agl 15 and Tb_Hit -2 give HV_Len 15 / 10 × 2 = 3, so the offset is X 3, Z -2
        ' before cal_Zrote applies it to H_GetP with GAng.
        HV_Len = Tb_Agl / 10 * Math.Abs(Tb_Hit)
        Ver_d1.X = HV_Len
        Ver_d1.Y = 0
        Ver_d1.Z = Tb_Hit
        GAng = cal_ang(H_GetP, ToPoint3D(chgxldata))
        chgxldata = ToSpatialPoint(cal_Zrote(H_GetP, Ver_d1, GAng))
        Exit Sub
L0:
        MsgBox("Error Make_Z1Z(標高計算部品)")
    End Sub

    ''' <summary>
    ''' Returns the point H_Len along the layout from the start (KJ 1), middle (KJ 2) or end (KJ 3)
    ''' control point, with LCF choosing how the legs are built. For control point k, the point used
    ''' is H_GP(k)(H_GP(k)(0).ctrl0), the index being kept in element 0.
    ''' </summary>
    Public Function Get_XYZ_K_to_S(ByVal H_GP As Point3D()(), ByVal LCF As Integer, ByVal KJ As Integer, _
                                   ByVal H_Len As Double, ByVal OFFSet As Double, _
                                   ByVal Verti As Boolean) As Point3D
        '任意点を始点(KJ=1)、交点(KJ=2)、終点(KJ=3)から任意位置(H_Len)まで求める
        Dim BD_Len, BD_Len0, Ang, Araig, Ang0, Ang1 As Double
        Dim PGC As Point3D
        Dim PG As Point3D
        Dim i As Integer
        Dim PKC As Integer
        Dim Get_XYZ As Point3D
        Get_XYZ = Nothing

        On Error GoTo L1
        PG.Y = 0 : PG.Z = 0
        BD_Len = 0
        BD_Len0 = 0
        ' Number of control points: the 50 case works with two or three, while the other cases
        ' read H_GP(2) and so need three.
        i = H_GP.Length
        Select Case LCF
            Case 50
                ' An empty sten on H_GP(1) here, or on H_GP(2) in the arc cases, returns the
                ' default Point3D at once, without the height step at L0.
                If H_GP(1)(0).sten = "" Then Exit Function
                ' With two points the end is point 2, so the end reference is measured as point 2.
                If i = 2 And KJ = 3 Then KJ = 2
                ' BD_Len is the first leg and BD_Len0 the second; both are also passed to the
                ' height routines at L0.
                BD_Len = cal_lng(H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0), False)
                PG.X = H_Len
                If i = 3 Then
                    BD_Len0 = cal_lng(H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0), False)
                End If
                If KJ = 1 Then
                    ' Measured from the start past the end of the first leg, the remainder is laid
                    ' from H_GP(1) along the second leg: BD_Len 50 and H_Len 70 give 20 from
                    ' H_GP(1) toward H_GP(2).
                    If H_Len > BD_Len And i = 3 Then
                        PG.X = PG.X - BD_Len
                        Get_XYZ = cal_Zrote(H_GP(1)(H_GP(1)(0).ctrl0), PG, cal_ang(H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0)))
                    Else
                        Get_XYZ = cal_Zrote(H_GP(0)(H_GP(0)(0).ctrl0), PG, cal_ang(H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0)))
                    End If
                ElseIf KJ = 2 Then
                    ' From the middle, a negative distance or a two-point layout uses the first
                    ' leg's direction; otherwise the second leg's is used.
                    If i = 2 Or H_Len < 0 Then
                        Get_XYZ = cal_Zrote(H_GP(1)(H_GP(1)(0).ctrl0), PG, cal_ang(H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0)))
                    Else
                        Get_XYZ = cal_Zrote(H_GP(1)(H_GP(1)(0).ctrl0), PG, cal_ang(H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0)))
                    End If
                ElseIf KJ = 3 Then
                    ' H_Len > 0 also satisfies the second test, so the first leg is used only when
                    ' H_Len is below -BD_Len0, with the excess measured from H_GP(1). For example,
                    ' BD_Len0 40 and H_Len -60 give -20 from H_GP(1) along the first leg's
                    ' direction.
                    If H_Len > 0 Or H_Len >= -BD_Len0 Then
                        Get_XYZ = cal_Zrote(H_GP(2)(H_GP(2)(0).ctrl0), PG, cal_ang(H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0)))
                    Else
                        PG.X = PG.X + BD_Len0
                        Get_XYZ = cal_Zrote(H_GP(1)(H_GP(1)(0).ctrl0), PG, cal_ang(H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0)))
                    End If
                End If
            Case 51
                If H_GP(2)(0).sten = "" Then Exit Function
                ' The circle through the three points gives the centre in PGC and the radius in
                ' PGC.R; Get_C_CDDt then fills Ang0, Ang1, Ang and the flag PKC.
                PGC = ArcCalculator.Get_Cir_P(H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0)) '円の中心座標 + 半径
                Call CadPartDrawing.Get_C_CDDt(PGC, H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0), Ang0, Ang1, Ang, PKC)
                ' PKC 5 keeps the sign of H_Len in the swept angle and takes the first piece as
                ' Ang - Ang0; any other value negates the swept angle and swaps the two angle
                ' differences.
                If PKC = 5 Then
                    Araig = H_Len / PGC.R
                    BD_Len = Ang - Ang0
                    BD_Len0 = Ang1 - Ang
                Else
                    Araig = -H_Len / PGC.R
                    BD_Len = Ang1 - Ang
                    BD_Len0 = Ang - Ang0
                End If
                ' Angle differences times the radius become the lengths of the two arc pieces,
                ' e.g. R 100 and a difference of 0.3 give 30.
                BD_Len = PGC.R * BD_Len : BD_Len0 = PGC.R * BD_Len0
                Select Case KJ
                    Case 1
                        Ang0 = cal_ang(PGC, H_GP(0)(H_GP(0)(0).ctrl0))
                    Case 2
                        Ang0 = cal_ang(PGC, H_GP(1)(H_GP(1)(0).ctrl0))
                    Case 3
                        Ang0 = cal_ang(PGC, H_GP(2)(H_GP(2)(0).ctrl0))
                End Select
                ' Ang0 now holds the chosen control point's angle from the centre, and Araig adds
                ' H_Len / R to it, e.g. R 100 and H_Len 25 add 0.25; PG sits at distance R.
                PG.X = PGC.R
                Get_XYZ = cal_Zrote(PGC, PG, Araig + Ang0)
            Case 52 'H_GP(0)J 始点 H_GP(1)J 中点 H_GP(2)J 終点
                If H_GP(2)(0).sten = "" Then Exit Function
                ' Here the first leg is straight (BD_Len, a chord). The second is an arc on the
                ' circle Get_Cir_PL builds with 3, and its length BD_Len0 is R times the angle
                ' from Ang0 to Ang.
                BD_Len = cal_lng(H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0), False)
                PGC = ArcCalculator.Get_Cir_PL(H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0), 3)
                Call CadPartDrawing.Get_C_CDDt2(PGC, H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0), 3, Ang0, Ang, PKC)
                BD_Len0 = PGC.R * (Ang - Ang0)
                Select Case KJ
                    Case 1
                        ' From the start, anything past the straight leg continues on the arc from
                        ' H_GP(1): BD_Len 40, R 100 and H_Len 55 sweep 0.15 from H_GP(1)'s angle,
                        ' with the sign set by PKC.
                        If H_Len > BD_Len Then
                            If PKC = 5 Then
                                Araig = (H_Len - BD_Len) / PGC.R
                            Else
                                Araig = -(H_Len - BD_Len) / PGC.R
                            End If
                            Ang0 = cal_ang(PGC, H_GP(1)(H_GP(1)(0).ctrl0))
                            PG.X = PGC.R
                            Get_XYZ = cal_Zrote(PGC, PG, Araig + Ang0)
                        Else
                            PG.X = H_Len
                            Get_XYZ = cal_Zrote(H_GP(0)(H_GP(0)(0).ctrl0), PG, cal_ang(H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0)))
                        End If
                    Case 2
                        ' From the middle, zero or forward lies on the arc, while backwards runs
                        ' along the straight leg's direction from H_GP(1).
                        If H_Len >= 0 Then
                            If PKC = 5 Then
                                Araig = (H_Len) / PGC.R
                            Else
                                Araig = -(H_Len) / PGC.R
                            End If
                            Ang0 = cal_ang(PGC, H_GP(1)(H_GP(1)(0).ctrl0))
                            PG.X = PGC.R
                            Get_XYZ = cal_Zrote(PGC, PG, Araig + Ang0)
                        Else
                            PG.X = H_Len
                            Get_XYZ = cal_Zrote(H_GP(1)(H_GP(1)(0).ctrl0), PG, cal_ang(H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0)))
                        End If
                    Case 3
                        ' From the end, forward and short backward distances both stay on the arc
                        ' from H_GP(2). Only a backward distance of at least BD_Len0 moves onto
                        ' the straight leg, measured from H_GP(1) with H_Len + BD_Len0.
                        If H_Len >= 0 Then
                            If PKC = 5 Then
                                Araig = (H_Len) / PGC.R
                            Else
                                Araig = -(H_Len) / PGC.R
                            End If
                            Ang0 = cal_ang(PGC, H_GP(2)(H_GP(2)(0).ctrl0))
                            PG.X = PGC.R
                            Get_XYZ = cal_Zrote(PGC, PG, Araig + Ang0)
                        ElseIf -H_Len < BD_Len0 Then
                            If PKC = 5 Then
                                Araig = (H_Len) / PGC.R
                            Else
                                Araig = -(H_Len) / PGC.R
                            End If
                            Ang0 = cal_ang(PGC, H_GP(2)(H_GP(2)(0).ctrl0))
                            PG.X = PGC.R
                            Get_XYZ = cal_Zrote(PGC, PG, Araig + Ang0)
                        Else
                            PG.X = H_Len + BD_Len0
                            Get_XYZ = cal_Zrote(H_GP(1)(H_GP(1)(0).ctrl0), PG, cal_ang(H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0)))
                        End If
                End Select
            Case 53
                If H_GP(2)(0).sten = "" Then Exit Function
                PGC = ArcCalculator.Get_Cir_PL(H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0), -3)
                Call CadPartDrawing.Get_C_CDDt2(PGC, H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0), -3, Ang0, Ang, PKC)
                ' The order is reversed from the 52 case: the arc from Get_Cir_PL with -3 comes
                ' first (BD_Len), and the straight leg from H_GP(1) to H_GP(2) comes second
                ' (BD_Len0).
                BD_Len = PGC.R * (Ang - Ang0)
                BD_Len0 = cal_lng(H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0), False)
                Select Case KJ
                    Case 1
                        Ang0 = cal_ang(PGC, H_GP(0)(H_GP(0)(0).ctrl0))
                        ' From the start, backward and within-arc distances use the same swept
                        ' angle from H_GP(0). Only H_Len of at least BD_Len moves onto the
                        ' straight leg, e.g. BD_Len 30 and H_Len 45 give 15 from H_GP(1).
                        If H_Len < 0 Then
                            If PKC = 5 Then
                                Araig = (H_Len) / PGC.R
                            Else
                                Araig = -(H_Len) / PGC.R
                            End If
                            PG.X = PGC.R
                            Get_XYZ = cal_Zrote(PGC, PG, Araig + Ang0)
                        ElseIf H_Len < BD_Len Then
                            If PKC = 5 Then
                                Araig = H_Len / PGC.R
                            Else
                                Araig = -H_Len / PGC.R
                            End If
                            PG.X = PGC.R
                            Get_XYZ = cal_Zrote(PGC, PG, Araig + Ang0)
                        Else
                            PG.X = H_Len - BD_Len
                            Get_XYZ = cal_Zrote(H_GP(1)(H_GP(1)(0).ctrl0), PG, cal_ang(H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0)))
                        End If
                    Case 2
                        ' From the middle, backwards goes onto the arc from H_GP(1), and forwards
                        ' runs along the straight leg.
                        If H_Len < 0 Then
                            Ang0 = cal_ang(PGC, H_GP(1)(H_GP(1)(0).ctrl0))
                            If PKC = 5 Then
                                Araig = (H_Len) / PGC.R
                            Else
                                Araig = -(H_Len) / PGC.R
                            End If
                            PG.X = PGC.R
                            Get_XYZ = cal_Zrote(PGC, PG, Araig + Ang0)
                        Else
                            PG.X = H_Len
                            Get_XYZ = cal_Zrote(H_GP(1)(H_GP(1)(0).ctrl0), PG, cal_ang(H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0)))
                        End If
                    Case 3
                        ' From the end, a backward distance shorter than the straight leg stays on
                        ' it. Longer ones go onto the arc from H_GP(1) by H_Len + BD_Len0, e.g.
                        ' BD_Len0 20 and H_Len -35 sweep -15 / R before the PKC sign.
                        If H_Len < 0 Then
                            If -H_Len < BD_Len0 Then
                                PG.X = H_Len
                                Get_XYZ = cal_Zrote(H_GP(2)(H_GP(2)(0).ctrl0), PG, cal_ang(H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0)))
                            Else
                                If PKC = 5 Then
                                    Araig = (H_Len + BD_Len0) / PGC.R
                                Else
                                    Araig = -(H_Len + BD_Len0) / PGC.R
                                End If
                                Ang0 = cal_ang(PGC, H_GP(1)(H_GP(1)(0).ctrl0))
                                PG.X = PGC.R
                                Get_XYZ = cal_Zrote(PGC, PG, Araig + Ang0)
                            End If
                        Else
                            PG.X = H_Len
                            Get_XYZ = cal_Zrote(H_GP(2)(H_GP(2)(0).ctrl0), PG, cal_ang(H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0)))
                        End If
                End Select
        End Select
' Reached by falling out of the Select Case, since this label is not the error target, so each
' path that did not exit early gets its height here; sten is cleared first.
L0:
        Get_XYZ.sten = ""
        Get_XYZ = ArcCalculator.CAL_Verti(H_GP, OFFSet, Get_XYZ, BD_Len, BD_Len0, H_Len, KJ, Verti)
        ' CAL_Verti is tried first; a ctrl0 of -9 from it, or Verti False, sends the point through
        ' CalcHeightPoint with the same lengths instead.
        If Get_XYZ.ctrl0 = -9 Or Verti = False Then
            Get_XYZ = ArcCalculator.CalcHeightPoint(H_GP, OFFSet, Get_XYZ, BD_Len, BD_Len0, H_Len, KJ, False)
        End If

        Return Get_XYZ
' Only the error path reaches here, and the function name was never assigned, so the caller gets
' the default Point3D.
L1:
        MsgBox("Error Get_XYZ_K_to_S(標高計算部品)")
    End Function

    ''' <summary>
    ''' Turns S_Len into the distance along the same legs, then returns Get_XYZ_K_to_S's point for
    ''' it, with that converted distance stored in R.
    ''' </summary>
    Public Function Get_XYZ_S_to_S(ByVal H_GP As Point3D()(), ByVal LCF As Integer, ByVal KJ As Integer, _
                                   ByVal S_Len As Double, ByVal OFFSet As Double, _
                                   ByVal Verti As Boolean) As Point3D
        '任意点の開始点(KJ=1)、交点(KJ=2)、終点(KJ=3)からの距離を元に始点(KJ=1)、交点(KJ=2)、終点(KJ=3)から任意位置までの座標
        Dim Len As Double
        Dim BD_Len, BD_Len0, AngL, AngR, Ang, Ang0, Ang1 As Double
        Dim PG As Point3D
        Dim PGC As Point3D
        Dim PKC As Integer
        Dim Get_XYZ As Point3D
        Get_XYZ = Nothing

        On Error GoTo L0

        PG.Y = 0 : PG.Z = 0
        Dim i As Integer
        i = H_GP.Length
        Select Case LCF
            Case 50
                If H_GP(1)(0).sten = "" Then Exit Function
                ' The same two-point remap as in Get_XYZ_K_to_S is done before the conversion, so
                ' the conversion also sees KJ 2.
                If i = 2 And KJ = 3 Then KJ = 2
                BD_Len = cal_lng(H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0), False)
                If i = 3 Then
                    BD_Len0 = cal_lng(H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0), False)
                End If
            Case 51
                If H_GP(2)(0).sten = "" Then Exit Function
                PGC = ArcCalculator.Get_Cir_P(H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0)) '円の中心座標 + 半径
                Call CadPartDrawing.Get_C_CDDt(PGC, H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0), Ang0, Ang1, Ang, PKC)
                If PKC = 5 Then
                    AngL = Ang - Ang0
                    AngR = Ang1 - Ang
                Else
                    AngL = Ang1 - Ang
                    AngR = Ang - Ang0
                End If
                ' These leg lengths repeat the ones Get_XYZ_K_to_S works out for each LCF; they
                ' have to stay matched so the converted distance is measured on the legs the point
                ' is then placed on.
                BD_Len = PGC.R * AngL : BD_Len0 = PGC.R * AngR
            Case 52
                If H_GP(2)(0).sten = "" Then Exit Function
                BD_Len = cal_lng(H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0), False)
                PGC = ArcCalculator.Get_Cir_PL(H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0), 3)
                Call CadPartDrawing.Get_C_CDDt2(PGC, H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0), 3, Ang0, Ang, PKC)
                BD_Len0 = PGC.R * (Ang - Ang0)
            Case 53
                If H_GP(2)(0).sten = "" Then Exit Function
                PGC = ArcCalculator.Get_Cir_PL(H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0), -3)
                Call CadPartDrawing.Get_C_CDDt2(PGC, H_GP(0)(H_GP(0)(0).ctrl0), H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0), -3, Ang0, Ang, PKC)
                BD_Len = PGC.R * (Ang - Ang0)
                BD_Len0 = cal_lng(H_GP(1)(H_GP(1)(0).ctrl0), H_GP(2)(H_GP(2)(0).ctrl0), False)
        End Select
        Len = ArcCalculator.ConvertSlantToVertical(H_GP, BD_Len, BD_Len0, S_Len, KJ, Verti)
        ' A result of exactly 0 is treated as no answer and the horizontal conversion is used
        ' instead, so a true distance of zero goes through both.
        If Len = 0 Then
            Len = ArcCalculator.ConvertSlantToHorizontal(H_GP, BD_Len, BD_Len0, S_Len, KJ, False)
        End If
        ' LCF and KJ are passed on, with KJ already remapped for two points, so Get_XYZ_K_to_S
        ' rebuilds the same legs and applies the height step itself.
        Get_XYZ = Get_XYZ_K_to_S(H_GP, LCF, KJ, Len, OFFSet, Verti)
        Get_XYZ.sten = ""
        ' R carries the converted distance back to the caller; sten is cleared again after the
        ' inner call.
        Get_XYZ.R = Len
        Return Get_XYZ
' On an error the message is shown and the default Point3D is returned, since the function name is
' never assigned.
L0:
        MsgBox("Error Get_XYZ_S_to_S(標高計算部品)")
    End Function

End Module
