''' <summary>
''' Computes circle centres and radii from picked points, tangent directions and chords in the
''' plane. It tests whether points lie on a line, a segment or an arc, and derives heights and
''' distances along a vertical profile of up to three points. Point lists arrive as jagged Point3D
''' arrays, and each row's element 0 carries in ctrl0 the index of that row's active point. Results
''' come back in Point3D fields: r holds a radius or length, ctrl0 a turning direction or the -9
''' failure mark, and ctrl2 a ±5 side flag. The 5 written to ctrl2 by Get_Cir_PVec is what
''' Get_Cir_PC, Cir_ONOFF_Chk and Set_Vec read as BFFlg to turn the radius angle by +π/2 instead of
''' −π/2. Get_XYZ_To_F_Ver drives the profile path: CAL_Verti fits a circle through the profile with
''' Get_Cir_P, and CalcHeightPoint's straight grades are used when that fit returns -9.
''' </summary>
Module ArcCalculator
    ''' <summary>
    ''' Finds the centre of an arc that leaves p0 at direction BVec and ends at p1. The side test
    ''' turns BVec a quarter turn toward p1. The radius is half the chord over the cosine of the
    ''' angle between that turned direction and the chord, and the centre is placed KRadius along
    ''' the turned direction from p0. Example: a chord of 10 and a 60° gap give |5 / 0.5| = 10.
    ''' </summary>
    Public Function Get_Cir_P_CVec(ByVal p0 As Point3D, ByVal p1 As Point3D, ByVal BVec As Double) As Point3D
        Get_Cir_P_CVec = New Point3D
        Try
            Dim Lvec As Double, RCent As Point3D, Vec As Double        '中心点 Cal_Zrote
            Dim Jug As 定数, KLeng As Double, KRadius As Double  'Cal_Zzrte
            Dim WKP As Point3D
            Lvec = cal_ang(p0, p1)                  'BVec :弧の始点への角度
            KLeng = cal_lng(p0, p1, False)                  'BWPP :弧の終点座標
            ' The sign of y from Cal_Zzrte tells on which side of the start direction p1 lies;
            ' zero counts as 順転.
            If Cal_Zzrte(p0, p1, BVec).y >= 0 Then
                Jug = 定数.順転	'距離が正ならば順転
                BVec += 1.5707963267948966    '90°プラス
            Else
                Jug = 定数.逆転         '距離が負ならば逆転
                BVec -= 1.5707963267948966   '90°マイナス
            End If
            ' Math.Abs keeps the radius positive whichever way BVec was turned.
            KRadius = Math.Abs(KLeng / 2 / Math.Cos(BVec - Lvec))
            WKP = New Point3D
            WKP.DtSet(KRadius, 0, 0)
            RCent = cal_Zrote(p0, WKP, BVec)
            ' On the result, Vec is the angle from p1 toward the centre, ctrl0 the turning
            ' direction and r the radius. After a caught exception the caller gets the new Point3D
            ' created at the start.
            Vec = cal_ang(p1, RCent)
            RCent.Vec = Vec
            RCent.r = KRadius
            RCent.ctrl0 = Jug
            Return RCent
        Catch ex As Exception
            MsgBox(ex.Message & " Get_Cir_P_CVec")
        End Try
    End Function

    ''' <summary>
    ''' Builds the arc that ends at row Index's active point with end direction wrtpp(Index)(0).Vec
    ''' and starts at row Index - 1's active point, so Index must be at least 1. The radius uses the
    ''' tangent-chord relation chord = 2R·sin(angle between tangent and chord). With a chord of 10
    ''' and a 30° difference, R = 10 / 2 / 0.5 = 10.
    ''' </summary>
    Public Function Get_Cir_PVec(ByVal wrtpp As Point3D()(), ByVal Index As Integer) As Point3D
        On Error GoTo L0
        Dim R_Vec0 As Double, R_Vec1 As Double, R_Vec As Double    '角度変数の宣言
        Dim ang As Double, Ttlen As Double, KRadius As Double
        Dim AA As Point3D, TT As Double, ppp As Point3D
        R_Vec0 = wrtpp(Index)(0).Vec
        R_Vec1 = cal_ang(wrtpp(Index - 1)(wrtpp(Index - 1)(0).ctrl0), wrtpp(Index)(wrtpp(Index)(0).ctrl0))
        Ttlen = cal_lng(wrtpp(Index - 1)(wrtpp(Index - 1)(0).ctrl0), wrtpp(Index)(wrtpp(Index)(0).ctrl0), False)
        ' The absolute difference of two angles in 0..2π can approach 2π; subtracting π keeps ang
        ' within 0..π so the sine, and therefore the radius, is not negative.
        ang = Math.Abs(R_Vec0 - R_Vec1) '２つの線分の角度の差（複接続)
        If ang > Math.PI Then ang -= Math.PI
        KRadius = Ttlen / 2 / Math.Sin(ang)
        ppp = New Point3D : AA = New Point3D
        ' The side on which the previous point lies relative to the end tangent picks whether the
        ' centre is offset by +KRadius or −KRadius across that tangent.
        If Cal_Zzrte(wrtpp(Index - 0)(wrtpp(Index - 0)(0).ctrl0), wrtpp(Index - 1)(wrtpp(Index - 1)(0).ctrl0), R_Vec0).y >= 0 Then
            ppp.y = KRadius
        Else
            ppp.y = -KRadius
        End If
        ppp.x = 0 : ppp.z = 0
        AA = cal_Zrote(wrtpp(Index - 0)(wrtpp(Index - 0)(0).ctrl0), ppp, R_Vec0) '中心座標を求める
        AA.r = KRadius                                         '半径を求める。
        ' The direction perpendicular to the centre-to-end ray (+π/2, wrapped below 2π) is
        ' compared with the end tangent. A match within 100 times 精度 sets ctrl2 to 5, otherwise
        ' −5, recording which way the arc runs for later BFFlg arguments.
        TT = cal_ang(AA, wrtpp(Index - 0)(wrtpp(Index - 0)(0).ctrl0))
        TT += Math.PI / 2
        If TT >= 2 * Math.PI Then TT -= 2 * Math.PI
        If Math.Abs(TT - R_Vec0) < 初期設定.CadParameters.精度 * 100 Then
            AA.ctrl2 = 5
        Else
            AA.ctrl2 = -5
        End If
        Return AA
L0:     MsgBox("Error Ger_Cir_PVec(関数１)")
    End Function

    ''' <summary>
    ''' Fits the next arc between the last two active points of wrtpp so that it is tangent at the
    ''' second-last point to the circle around R_Cent; wrtpp needs at least two rows. With BFFlg 5
    ''' the tangent is the centre-to-point angle plus π/2; with any other value it is minus π/2.
    ''' Either way it is wrapped into 0..2π.
    ''' </summary>
    Public Function Get_Cir_PC(ByVal wrtpp As Point3D()(), ByVal R_Cent As Point3D, ByVal BFFlg As Integer) As Point3D
        On Error GoTo L0
        Dim New_R_Vec As Double, New_R_Cent As Point3D
        Dim KR_Angle As Double, S_Vec As Double, TLeng As Double
        Dim KR_Leng_11 As Double, KR_Radius1 As Double, KR_Ang As Double
        Dim jug As Integer                                         '中心点 Cal_Zrote
        Dim Ug As Point3D
        Dim Ml_End As Integer = wrtpp.Length - 1
        TLeng = cal_lng(wrtpp(Ml_End - 1)(wrtpp(Ml_End - 1)(0).ctrl0), wrtpp(Ml_End - 0)(wrtpp(Ml_End - 0)(0).ctrl0), False)
        KR_Angle = cal_ang(wrtpp(Ml_End - 1)(wrtpp(Ml_End - 1)(0).ctrl0), wrtpp(Ml_End - 0)(wrtpp(Ml_End - 0)(0).ctrl0))
        New_R_Cent = New Point3D : Ug = New Point3D
        '終点の内か外か判定し、半径方向の角度を算出
        If BFFlg = 5 Then
            New_R_Vec = cal_ang(R_Cent, wrtpp(Ml_End - 1)(wrtpp(Ml_End - 1)(0).ctrl0)) + Math.PI / 2 '外回り
            If New_R_Vec > 2 * Math.PI Then New_R_Vec -= 2 * Math.PI
        Else
            New_R_Vec = cal_ang(R_Cent, wrtpp(Ml_End - 1)(wrtpp(Ml_End - 1)(0).ctrl0)) - Math.PI / 2 '内回り
            If New_R_Vec < 0 Then New_R_Vec += 2 * Math.PI
        End If
        ' Same tangent-chord radius as Get_Cir_PVec: chord / 2 / sin(angle between tangent and
        ' chord), with that angle folded into 0..π.
        KR_Ang = Math.Abs(New_R_Vec - KR_Angle)         '２つの線分の角度の差（複接続)
        If KR_Ang > Math.PI Then KR_Ang -= Math.PI
        KR_Radius1 = TLeng / 2 / Math.Sin(KR_Ang)    '半径
        ' The side of the last point relative to the tangent decides the sign of the offset, and
        ' cal_Zrote then places the centre from the second-last point using the tangent angle.
        Ug = Cal_Zzrte(wrtpp(Ml_End - 1)(wrtpp(Ml_End - 1)(0).ctrl0), wrtpp(Ml_End - 0)(wrtpp(Ml_End - 0)(0).ctrl0), New_R_Vec)
        If Ug.y >= 0 Then
            New_R_Cent.y = KR_Radius1
        Else
            New_R_Cent.y = -KR_Radius1
        End If
        New_R_Cent.x = 0 : New_R_Cent.z = 0
        '中心座標を求める
        Get_Cir_PC = cal_Zrote(wrtpp(Ml_End - 1)(wrtpp(Ml_End - 1)(0).ctrl0), New_R_Cent, New_R_Vec)
        Get_Cir_PC.r = KR_Radius1
        Exit Function
L0:     MsgBox("Error Get_Cir_PL(関数１)")
    End Function

    ''' <summary>
    ''' Finds an arc with P1 as the shared end. With BEFlg 3 it spans chord P1–P2 and takes its
    ''' reference direction from P0→P1; otherwise it spans chord P0–P1 with direction P1→P2. Mkang1,
    ''' the cal_kang(p1, P0, P2) angle folded into 0..π, is reduced by π/2 and used as radius =
    ''' chord / 2 / cos(Mkang1). Example: 120° becomes 30°, so a chord of 10 gives 5 / 0.866 ≈ 5.77.
    ''' </summary>
    Public Function Get_Cir_PL(ByVal P0 As Point3D, ByVal P1 As Point3D, ByVal P2 As Point3D, ByVal BEFlg As Integer) As Point3D
        On Error GoTo L0
        Dim New_R_Vec As Double, New_R_Cent As Point3D
        Dim KR_Angle As Double, S_Vec As Double, TLeng As Double
        Dim KR_Leng_11 As Double, KR_Radius1 As Double, KR_Ang As Double
        Dim jug As Integer                                         '中心点 Cal_Zrote
        Dim Ug As Point3D
        Dim MP01 As Double, MP12 As Double, MP02 As Double 'Get_Pointの1,2,3に入力された角度
        Dim Mkang1 As Double, Mkang2 As Double, Mkang3 As Double 'Get_Pointの1,2,3に入力された角度
        MP01 = cal_lng(P0, p1, False)
        MP12 = cal_lng(p1, P2, False)
        MP02 = cal_lng(P2, P0, False)
        Mkang1 = Math.Abs(cal_kang(p1, P0, P2))
        ' Folding keeps each angle within 0..π, so the later cosine works on the interior angle
        ' whichever way cal_kang measured it.
        If Mkang1 > Math.PI Then Mkang1 = 2 * Math.PI - Mkang1
        Mkang2 = Math.Abs(cal_kang(P2, p1, P0))
        If Mkang2 > Math.PI Then Mkang2 = 2 * Math.PI - Mkang2
        Mkang3 = Math.Abs(cal_kang(P0, P2, p1))
        If Mkang3 > Math.PI Then Mkang3 = 2 * Math.PI - Mkang3
        S_Vec = cal_ang(P0, p1)
        New_R_Vec = cal_ang(P1, P2)
        Dim QPP As New Point3D : Ug = New Point3D
        Dim Lvec As Double        '弧の終点角度
        QPP.x = 0 : QPP.z = 0
        Mkang1 -= Math.PI / 2
        If BEFlg = 3 Then           'Index_no点の角度min
            KR_Radius1 = MP12 / 2 / Math.Cos(Mkang1)
            Ug = Cal_Zzrte(p1, P2, S_Vec)
            Lvec = S_Vec
        Else
            KR_Radius1 = MP01 / 2 / Math.Cos(Mkang1)
            Ug = Cal_Zzrte(p1, P0, New_R_Vec)
            Lvec = New_R_Vec
        End If
        ' The y sign of the far chord end against the reference direction chooses the side of P1
        ' for the centre; the offset is perpendicular because QPP has only a y part.
        If Ug.y >= 0 Then
            QPP.y = KR_Radius1
        Else
            QPP.y = -KR_Radius1
        End If
        Get_Cir_PL = cal_Zrote(p1, QPP, Lvec)
        Get_Cir_PL.r = KR_Radius1
        Exit Function
L0:     MsgBox("Error Get_Cir_PL(関数１)")
    End Function

    ''' <summary>
    ''' Computes the circumscribed circle of three points. The radius follows the law of sines, side
    ''' / (2·sin of the opposite angle). The centre is placed H_Len across from the cal_cntr point
    ''' of the chosen side, where H_Len = √(R² − (side/2)²) is a circumcentre's distance from a
    ''' chord's midpoint. Example: a side of 10 opposite 30° gives R = 10 and H_Len = √75 ≈ 8.66.
    ''' </summary>
    Public Function Get_Cir_P(ByVal P0 As Point3D, ByVal P1 As Point3D, ByVal P2 As Point3D) As Point3D
        On Error GoTo L0
        Dim BVec As Double, Len As Double, H_Len As Double     '視点 作成した弧の終点座標
        Dim wrtp1 As Point3D, wrtp2 As Point3D, RCent As Point3D        '中心座標
        Dim WKP1 As Point3D, WKP2 As Point3D
        Dim MP01 As Double, MP12 As Double, MP02 As Double 'Get_Pointの1,2,3に入力された角度
        Dim Mkang1 As Double, Mkang2 As Double, Mkang3 As Double 'Get_Pointの1,2,3に入力された角度
        Dim jug As Integer
        MP01 = cal_lng(P0, p1, False)
        MP12 = cal_lng(p1, P2, False)
        MP02 = cal_lng(P2, P0, False)
        Mkang1 = Math.Abs(cal_kang(p1, P0, P2))
        If Mkang1 > Math.PI Then Mkang1 = 2 * Math.PI - Mkang1
        Mkang2 = Math.Abs(cal_kang(P2, p1, P0))
        If Mkang2 > Math.PI Then Mkang2 = 2 * Math.PI - Mkang2
        Mkang3 = Math.Abs(cal_kang(P0, P2, p1))
        If Mkang3 > Math.PI Then Mkang3 = 2 * Math.PI - Mkang3
        Dim TTA1 As Double, BB As Double, xxx As Double, ggg As Double
        Dim jug1 As Point3D, chka1 As Point3D
        RCent = New Point3D : jug1 = New Point3D
        jug = CirP_INOUT(P0, p1, P2)
        ' For a -10 result the longest side is used, and sin(TTA1/2) = sin(π − opposite angle),
        ' which equals the sine of that angle.
        If jug = -10 Then
            If MP01 > MP12 And MP01 > MP02 Then
                TTA1 = 2 * (Math.PI - Mkang2)
                BB = MP01 / 2 / Math.Sin(TTA1 / 2)
                H_Len = Math.Sqrt(BB * BB - MP01 / 2 * (MP01 / 2))
                BVec = cal_ang(P0, p1)
                RCent = cal_cntr(P0, p1)
                jug1 = Cal_Zzrte(RCent, P2, BVec)
            End If
            If MP12 > MP01 And MP12 > MP02 Then
                TTA1 = 2 * (Math.PI - Mkang3)
                BB = MP12 / 2 / Math.Sin(TTA1 / 2)
                H_Len = Math.Sqrt(BB * BB - MP12 / 2 * (MP12 / 2))
                BVec = cal_ang(p1, P2)
                RCent = cal_cntr(p1, P2)
                jug1 = Cal_Zzrte(RCent, P0, BVec)
            End If
            If MP02 > MP12 And MP02 > MP01 Then
                TTA1 = 2 * (Math.PI - Mkang1)
                BB = MP02 / 2 / Math.Sin(TTA1 / 2)
                H_Len = Math.Sqrt(BB * BB - MP02 / 2 * (MP02 / 2))
                BVec = cal_ang(P2, P0)
                RCent = cal_cntr(P2, P0)
                jug1 = Cal_Zzrte(RCent, p1, BVec)
            End If
        Else
            ' Otherwise side P2–P0 and its opposite angle Mkang1 are used; (2π − TTA1)/2 reduces
            ' to Mkang1, giving the same law-of-sines radius.
            TTA1 = 2 * (Math.PI - Mkang1)
            BB = MP02 / 2 / Math.Sin((2 * Math.PI - TTA1) / 2)
            H_Len = Math.Sqrt(BB * BB - MP02 / 2 * (MP02 / 2))
            BVec = cal_ang(P2, P0)
            RCent = cal_cntr(P2, P0)
            jug1 = Cal_Zzrte(RCent, p1, BVec)
        End If
        chka1 = New Point3D
        chka1.x = 0 : chka1.z = 0
        ' With -10 the centre goes to the side of the chord opposite the third point, otherwise to
        ' the same side; jug1.y tells where that third point lies. The opposite placement matches
        ' a triangle whose angle facing that side is obtuse.
        If jug = -10 Then
            If jug1.y < 0 Then
                chka1.y = H_Len
            Else
                chka1.y = -H_Len
            End If
        Else
            If jug1.y < 0 Then
                chka1.y = -H_Len
            Else
                chka1.y = H_Len
            End If
        End If
        Get_Cir_P = cal_Zrote(RCent, chka1, BVec)
        Get_Cir_P.r = BB
        Exit Function
L0:     MsgBox("Error Get_Cir_P(関数１)")
    End Function
    ''' <summary>
    ''' Finds the centre of the circle through p0, p1 and p2, working from chord p0–p1. Angl is the
    ''' turn at p1 between the direction back to p0 and the direction to p2, normalised into 0..2π.
    ''' AbangL is the angle at the centre between the perpendicular and the half chord, so the
    ''' radius is the half chord over its sine and the centre lies R·cos(AbangL) from cal_cntr(p0,
    ''' p1) along Lvec ± π/2. Vec returns ByRef the centre-to-p0 direction turned by Cang.
    ''' </summary>
    Public Function Get_Cir_3P(ByVal p0 As Point3D, ByVal p1 As Point3D, ByVal p2 As Point3D, ByRef Vec As Double) As Point3D
        Get_Cir_3P = New Point3D
        Try
            Dim Lvec As Double, BVec As Double, EVec As Double, KangLvect As Double, MRCVec As Double '始点の角度
            Dim jug As 定数, Abang As Point3D, RCent As Point3D, Angl As Double, Len01 As Double, Len02 As Double
            Dim ADang As Double, Cang As Double, BC_Len As Double, RCent_V As Double '中心点 Cal_Zrote
            Dim YPP As Point3D, Ln02 As Double, AbangL As Double, AbangH As Double, MoveLen As Double
            Dim RCentLen As Double, KRadius As Double, XYPP As Point3D
            KangLvect = cal_lng(p0, p1, False) / 2
            Len01 = cal_lng(p1, p2, False) / 2
            Lvec = cal_ang(p0, p1)                  'BVec :弧の始点への角度
            BVec = cal_ang(p1, p0)                   'BWPP :弧の終点座標
            EVec = cal_ang(p1, p2)                   'BWPP :弧の終点座標
            RCentLen = KangLvect
            ' The side of p2 relative to direction p0→p1 sets the turning direction, which
            ' perpendicular of the chord the centre moves along, and the sign of the quarter turn
            ' added to Vec.
            If Cal_Zzrte(p1, p2, Lvec).y >= 0 Then
                jug = 定数.順転	'距離が正ならば順転
                Angl = BVec - EVec
                ADang = Lvec + Math.PI / 2
                Cang = Math.PI / 2
            Else
                jug = 定数.逆転         '距離が負ならば逆転
                Angl = EVec - BVec
                ADang = Lvec - Math.PI / 2
                Cang = -Math.PI / 2
            End If
            If Angl < 0 Then
                Angl += 2 * Math.PI
            End If
            Try
                Ln02 = Len01
                ' Example: p0 (0,0), p1 (2,0), p2 (2,2) give RCentLen = Ln02 = 1 and a
                ' quarter-turn Angl, so AbangL = atan(1/1) = π/4, KRadius = √2 and MoveLen = 1.
                AbangL = Math.Atan(RCentLen * Math.Sin(Math.PI - Angl) / (Ln02 + RCentLen * Math.Cos(Math.PI - Angl)))
            Catch ex As Exception
                AbangL = 180
            End Try
            Abang = cal_cntr(p0, p1)               'cal_Arot用傾斜位置
            KRadius = Math.Abs(RCentLen / Math.Sin(AbangL))
            MoveLen = Math.Abs(KRadius * Math.Cos(AbangL))
            XYPP = New Point3D
            XYPP.DtSet(MoveLen, 0, 0)
            Get_Cir_3P = cal_Zrote(Abang, XYPP, ADang)  '中心座標を求める
            Vec = cal_ang(Get_Cir_3P, p0) + Cang
        Catch ex As Exception
            MsgBox(ex.Message & " Get_Cir_3P")
        End Try
    End Function


    ''' <summary>
    ''' Returns the tangent direction at PP on a circle around R_Cent: the centre-to-PP angle plus
    ''' π/2 when RLFlg is 5, minus π/2 otherwise, wrapped back into 0..2π. Example: 350° with RLFlg
    ''' 5 gives 440°, reduced to 80°.
    ''' </summary>
    Public Function Set_Vec(ByVal R_Cent As Point3D, ByVal PP As Point3D, ByVal RLFlg As Integer) As Double  'Get_Pointの1,2,3に入力された角度
        Dim RVEX As Double
        RVEX = cal_ang(R_Cent, PP)
        If RLFlg = 5 Then
            RVEX += Math.PI / 2
            If RVEX > 2 * Math.PI Then RVEX -= 2 * Math.PI
        Else
            RVEX -= Math.PI / 2
            If RVEX < 0 Then RVEX += 2 * Math.PI
        End If
        Set_Vec = RVEX
    End Function

    ''' <summary>
    ''' Returns through its ByRef arguments the arc lengths P0→P1 and P1→P2 on circle R_Cent, each
    ''' R_Cent.r times the central angle folded to at most π, plus their sum in KLeng. Example: r 5
    ''' with angles 0.5 and 1.0 rad gives 2.5, 5.0 and 7.5. Because of the folding, a piece longer
    ''' than a half circle is measured the short way.
    ''' </summary>
    Public Sub Set_Cir_P_Para(ByVal R_Cent As Point3D, ByVal P0 As Point3D, ByVal P1 As Point3D, ByVal P2 As Point3D, _
            ByRef KLeng As Double, ByRef K01Leng As Double, ByRef K12Leng As Double)    'Get_Pointの1,2,3に入力された角度
        On Error GoTo L0
        Dim Mkang1 As Double, Mkang2 As Double
        Mkang1 = Math.Abs(cal_kang(R_Cent, P0, p1))
        If Mkang1 > Math.PI Then Mkang1 = 2 * Math.PI - Mkang1
        Mkang2 = Math.Abs(cal_kang(R_Cent, p1, P2))
        If Mkang2 > Math.PI Then Mkang2 = 2 * Math.PI - Mkang2
        K01Leng = R_Cent.r * Mkang1
        K12Leng = R_Cent.r * Mkang2
        KLeng = K01Leng + K12Leng
        Exit Sub
L0:  MsgBox("Error Set_Cir_P_Para(関数１)")
    End Sub

    ''' <summary>
    ''' Starts at 10 and returns -10 when any of the three vertex tests, each taken against the
    ''' direction of one side, gives a negative x. Get_Cir_P reads -10 as the case that uses the
    ''' longest side and puts the centre opposite the third point.
    ''' </summary>
    Public Function CirP_INOUT(ByVal p0 As Point3D, ByVal p1 As Point3D, ByVal p2 As Point3D) As Integer
        On Error GoTo L0
        Dim Vc As Point3D
        CirP_INOUT = 10
        Vc = Cal_Zzrte(p0, p2, cal_ang(p0, p1))
        If Vc.x < 0 Then CirP_INOUT = -10
        Vc = Cal_Zzrte(p1, p0, cal_ang(p1, p2))
        If Vc.x < 0 Then CirP_INOUT = -10
        Vc = Cal_Zzrte(p2, p1, cal_ang(p2, p0))
        If Vc.x < 0 Then Return -10
        Exit Function
L0: MsgBox("Error CirP_INOUT(関数１)")
    End Function

    ''' <summary>
    ''' Compares directions P0→P1 and P1→P2 after folding both into 0..π, so a reversal counts as
    ''' collinear: 10° and 190° both become 10°. The second test catches directions just either side
    ''' of the fold, such as 0.0001 and π − 0.0001, whose difference is close to π. The tolerance is
    ''' 100 times 初期設定.CadParameters.精度.
    ''' </summary>
    Public Function ArePointsCollinear(ByVal P0 As Point3D, ByVal P1 As Point3D, ByVal P2 As Point3D) As Boolean
        Dim avmin As Double, avmaX As Double, AAA As Double
        ArePointsCollinear = False
        avmin = cal_ang(P0, p1)
        If avmin >= Math.PI Then avmin -= Math.PI
        avmaX = cal_ang(p1, P2)
        If avmaX >= Math.PI Then avmaX -= Math.PI
        If Math.Abs(avmin - avmaX) < 初期設定.CadParameters.精度 * 100 Or Math.PI - Math.Abs(avmin - avmaX) < 初期設定.CadParameters.精度 * 100 Then  '2000130inserted
            Return True
        End If
        Exit Function
    End Function

    ''' <summary>
    ''' Tests the active points of the last three rows, so WrtPP needs at least three rows. 7 means
    ''' collinear and -10 means not, and -10 is also returned after an error message.
    ''' </summary>
    Public Function Line_ONOFF_Chk(ByVal WrtPP As Point3D()()) As Integer
        On Error GoTo L0
        Dim TmpFlg As Integer = -10
        Dim KEnd As Integer = WrtPP.Length - 1
        If ArePointsCollinear(WrtPP(KEnd - 2)(WrtPP(KEnd - 2)(0).ctrl0), _
            WrtPP(KEnd - 1)(WrtPP(KEnd - 1)(0).ctrl0), _
            WrtPP(KEnd - 0)(WrtPP(KEnd - 0)(0).ctrl0)) Then
            Return 7
        End If
        Return TmpFlg
L0:     MsgBox("Error Line_ONOFF_Chk(関数１)")
        Return TmpFlg
    End Function

    ''' <summary>
    ''' Classifies the last two active points against circle RCent. It returns 10 when both lie at
    ''' the same distance from the centre within 精度, and this check comes first. It returns 7 when
    ''' the tangent at the second-last point, chosen by BFFlg as in Get_Cir_PC, runs along the chord
    ''' to the last point, and -10 otherwise.
    ''' </summary>
    Public Function Cir_ONOFF_Chk(ByVal wrtpp As Point3D()(), ByVal RCent As Point3D, ByVal BFFlg As Integer) As Integer
        On Error GoTo L0
        Dim R_Vec As Double
        Dim Ml_End As Integer
        Ml_End = wrtpp.Length - 1
        Dim TLeng As Double                                     '始点
        Dim R_Angle As Double                                     '始点
        Dim R_Leng_01 As Double, R_Leng_02 As Double
        R_Angle = cal_ang(wrtpp(Ml_End - 1)(wrtpp(Ml_End - 1)(0).ctrl0), wrtpp(Ml_End - 0)(wrtpp(Ml_End - 0)(0).ctrl0))
        R_Leng_01 = cal_lng(wrtpp(Ml_End - 1)(wrtpp(Ml_End - 1)(0).ctrl0), RCent, False)
        R_Leng_02 = cal_lng(wrtpp(Ml_End - 0)(wrtpp(Ml_End - 0)(0).ctrl0), RCent, False)
        If Math.Abs(R_Leng_01 - R_Leng_02) < 初期設定.CadParameters.精度 Then
            Return 10
        End If
        If BFFlg = 5 Then
            R_Vec = cal_ang(RCent, wrtpp(Ml_End - 1)(wrtpp(Ml_End - 1)(0).ctrl0)) + Math.PI / 2 '外回り
            If R_Vec > 2 * Math.PI Then R_Vec -= 2 * Math.PI
        Else
            R_Vec = cal_ang(RCent, wrtpp(Ml_End - 1)(wrtpp(Ml_End - 1)(0).ctrl0)) - Math.PI / 2 '内回り
            If R_Vec < 0 Then R_Vec += 2 * Math.PI
        End If
        ' The tolerance here is 精度 itself, not the 100-times value used by ArePointsCollinear.
        If Math.Abs(R_Vec - R_Angle) < 初期設定.CadParameters.精度 Then
            Return 7
        End If
        Return -10
L0:     MsgBox("Error Cir_ONOFF_Chk(関数１)")
    End Function

    ''' <summary>
    ''' Returns the distance from DivP(0) to ChkP, or -9 when ChkP is off the ray from DivP(0)
    ''' toward DivP(1). A point passes when x from Cal_Zzrte along that direction is not negative
    ''' and y rounds to zero at HMenKeta + 1 decimals, away from zero. Example with HMenKeta 3: y
    ''' 0.00004 rounds to 0 and passes, while 0.00005 rounds to 0.0001 and fails. A caught exception
    ''' also leaves -9.
    ''' </summary>
    Public Function JudgePointOnLine(ByVal DivP() As Point3D, ByVal ChkP As Point3D) As Double
        JudgePointOnLine = -9   '任意の値を入力する
        Try
            Dim Ln_V As Double, ChkLng As Point3D
            Ln_V = cal_ang(DivP(0), DivP(1))
            ChkLng = Cal_Zzrte(DivP(0), ChkP, Ln_V)
            If ChkLng.x >= 0 AndAlso Math.Abs(Math.Round(ChkLng.y, 初期設定.HMenKeta + 1, MidpointRounding.AwayFromZero)) = 0 Then
                JudgePointOnLine = cal_lng(DivP(0), ChkP, False)
            Else
                JudgePointOnLine = -9
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " InPL_JG")
        End Try
    End Function

    ''' <summary>
    ''' Same test as JudgePointOnLine plus the bound x ≤ segment length, so a point past DivP1
    ''' returns -9; points at either end pass and return 0 or the full length.
    ''' </summary>
    Public Function JudgePointOnSegment(ByVal DivP0 As Point3D, ByVal DivP1 As Point3D, ByVal ChkP As Point3D) As Double
        JudgePointOnSegment = -9   '任意の値を入力する
        Try
            Dim Ln_V As Double, ChkLng As Point3D
            Dim Ll_Leng As Double
            Ln_V = cal_ang(DivP0, DivP1)
            Ll_Leng = cal_lng(DivP0, DivP1, False)
            ChkLng = Cal_Zzrte(DivP0, ChkP, Ln_V)
            If ChkLng.x >= 0 AndAlso ChkLng.x <= Ll_Leng AndAlso _
                Math.Abs(Math.Round(ChkLng.y, 初期設定.HMenKeta + 1, MidpointRounding.AwayFromZero)) = 0 Then
                JudgePointOnSegment = cal_lng(DivP0, ChkP, False)
            Else
                JudgePointOnSegment = -9
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " InPL_JG_2")
        End Try
    End Function
    ''' <summary>
    ''' With Verti set, finds the height at horizontal distance H_Len from point KTen on the circle
    ''' through the three profile points of H_GP. Stations 0, Len01 and Len01 + Len12, with heights
    ''' relative to row 0, form a 2D profile whose circle comes from Get_Cir_P. z becomes row 0's z
    ''' + curve height + OFFSet, and r the arc length from base to target, signed like H_Len. ctrl0
    ''' -9 marks a straight profile or an out-of-reach station.
    ''' </summary>
    Public Function CAL_Verti(ByVal H_GP()() As Point3D, ByVal OFFSet As Double, ByVal TmpP As Point3D, ByVal Len01 As Double _
                                , ByVal Len12 As Double, ByVal H_Len As Double, ByVal KTen As Integer, ByVal Verti As Boolean) As Point3D

        On Error GoTo L0
        Dim TmpFlg As Integer, TmpP0 As Double, TmpP1 As Double, TmpP2 As Double
        Dim ADTPP0 As Point3D, H_Flg As Integer
        Dim STen As Double, ETen As Double, VTen As Double, CFlg As Integer
        Dim Lxyz(2) As Point3D, Abcd As Point3D, ABCD0 As Point3D, ABCD1 As Point3D
        Dim YY0 As Double
        Dim YY1 As Double
        If Verti = True Then
            Abcd = New Point3D : ABCD0 = New Point3D
            関数.XYZ_Clear(Lxyz, 0) : 関数.XYZ_Clear(Lxyz, 1) : 関数.XYZ_Clear(Lxyz, 2)
            Lxyz(1).x = Len01
            Lxyz(1).y = H_GP(1)(H_GP(1)(0).ctrl0).z - H_GP(0)(H_GP(0)(0).ctrl0).z
            Lxyz(1).z = 0
            Lxyz(2).x = Len01 + Len12
            Lxyz(2).y = H_GP(2)(H_GP(2)(0).ctrl0).z - H_GP(0)(H_GP(0)(0).ctrl0).z
            Lxyz(2).z = 0
            If ArePointsCollinear(Lxyz(0), Lxyz(1), Lxyz(2)) Then
                TmpP.ctrl0 = -9
                Return TmpP
            End If
            ADTPP0 = Get_Cir_P(Lxyz(0), Lxyz(1), Lxyz(2))
            ' KTen 1, 2 or 3 sets the base station to 0, Len01 or Len01 + Len12, with ABCD0.x
            ' staying 0 for KTen 1. Any other KTen leaves both stations at 0.
            Select Case KTen
                Case 1
                    Abcd.x = H_Len
                Case 2
                    Abcd.x = Len01 + H_Len : ABCD0.x = Len01
                Case 3
                    Abcd.x = Len01 + Len12 + H_Len : ABCD0.x = Len01 + Len12
            End Select
            YY0 = Abcd.x - ADTPP0.x : YY1 = ABCD0.x - ADTPP0.x
            ' A station farther from the centre's x than the radius has no point on the circle, so
            ' -9 sends the caller to its fallback.
            If ADTPP0.r < Math.Abs(YY0) Or ADTPP0.r < Math.Abs(YY1) Then
                TmpP.ctrl0 = -9
                Return TmpP
            End If
            TmpP1 = Math.Sqrt(ADTPP0.r ^ 2 - YY0 ^ 2)
            TmpP2 = Math.Sqrt(ADTPP0.r ^ 2 - YY1 ^ 2)
            ' With the centre above the profile the lower half of the circle is used, otherwise
            ' the upper half. Example: centre y 100, r 100, target 60 from the centre's x gives
            ' √(10000 − 3600) = 80, so height 100 − 80 = 20.
            If ADTPP0.y >= 0 Then
                Abcd.y = ADTPP0.y - TmpP1
                ABCD0.y = ADTPP0.y - TmpP2
            Else
                Abcd.y = ADTPP0.y + TmpP1
                ABCD0.y = ADTPP0.y + TmpP2
            End If
            TmpP.z = H_GP(0)(H_GP(0)(0).ctrl0).z + Abcd.y + OFFSet
            If H_Len >= 0 Then
                ' The arc length is the central angle between target and base, from cal_kang,
                ' times the radius.
                TmpP.r = Math.Abs(cal_kang(ADTPP0, Abcd, ABCD0) * ADTPP0.r)
            Else
                TmpP.r = -Math.Abs(cal_kang(ADTPP0, Abcd, ABCD0) * ADTPP0.r)
            End If
        End If

        Return TmpP
L0:     MsgBox("Error CAL_Verti(関数１)")
        Return TmpP
    End Function

    ''' <summary>
    ''' Linear counterpart of CAL_Verti. TmpP gets z at horizontal distance H_Len from point KTen on
    ''' the straight grades plus OFFSet, and r the matching slope distance, negative for negative
    ''' H_Len; with Verti True TmpP returns untouched. VV5 and VV6 are rise/run of the first and
    ''' second segments, and with two rows VV6 is 0. Example: Len01 100 and rise 2 give VV5 0.02, so
    ''' H_Len 50 from row 0 gives z0 + 1 and r √2501 ≈ 50.01.
    ''' </summary>
    Public Function CalcHeightPoint(ByVal H_GP()() As Point3D, ByVal OFFSet As Double, ByVal TmpP As Point3D, ByVal Len01 As Double _
                                , ByVal Len12 As Double, ByVal H_Len As Double, ByVal KTen As Integer, ByVal Verti As Boolean) As Point3D

        On Error GoTo L0
        Dim VV5 As Double, VV6 As Double
        Dim VLen01 As Double, VLen02 As Double, VH_Len As Double, VTJG As Integer, LLL As Double
        If Verti = True Then Return TmpP
        VLen01 = Math.Sqrt(Len01 ^ 2 + (H_GP(1)(H_GP(1)(0).ctrl0).z - H_GP(0)(H_GP(0)(0).ctrl0).z) ^ 2)
        VV5 = (H_GP(1)(H_GP(1)(0).ctrl0).z - H_GP(0)(H_GP(0)(0).ctrl0).z) / Len01
        VTJG = H_GP.Length
        If VTJG = 3 Then
            VLen02 = Math.Sqrt(Len12 ^ 2 + (H_GP(2)(H_GP(2)(0).ctrl0).z - H_GP(1)(H_GP(1)(0).ctrl0).z) ^ 2)
            VV6 = (H_GP(2)(H_GP(2)(0).ctrl0).z - H_GP(1)(H_GP(1)(0).ctrl0).z) / Len12
        Else
            VLen02 = 0 : VV6 = 0
        End If
        Select Case KTen
            Case 1
                If H_Len >= 0 Then
                    ' Past row 1 on a three-row profile, the second grade applies from row 1, and
                    ' VLen01, the first segment's slope length, is added to r.
                    If H_Len > Len01 Then
                        If VTJG = 2 Then
                            LLL = H_Len * VV5 + H_GP(0)(H_GP(0)(0).ctrl0).z
                            VH_Len = Math.Sqrt(H_Len ^ 2 + (H_Len * VV5) ^ 2)
                        Else
                            LLL = (H_Len - Len01) * VV6 + H_GP(1)(H_GP(1)(0).ctrl0).z
                            VH_Len = Math.Sqrt((H_Len - Len01) ^ 2 + ((H_Len - Len01) * VV6) ^ 2) + VLen01
                        End If
                    Else
                        LLL = H_Len * VV5 + H_GP(0)(H_GP(0)(0).ctrl0).z
                        VH_Len = Math.Sqrt(H_Len ^ 2 + (H_Len * VV5) ^ 2)
                    End If
                Else
                    LLL = H_Len * VV5 + H_GP(0)(H_GP(0)(0).ctrl0).z
                    VH_Len = -Math.Sqrt(H_Len ^ 2 + (H_Len * VV5) ^ 2)
                End If
            Case 2
                If H_Len < 0 Then
                    LLL = H_Len * VV5 + (H_GP(1)(H_GP(1)(0).ctrl0).z)
                    VH_Len = -Math.Sqrt(H_Len ^ 2 + (H_Len * VV5) ^ 2)
                Else
                    If VTJG = 2 Then
                        LLL = H_Len * VV5 + (H_GP(1)(H_GP(1)(0).ctrl0).z)
                        VH_Len = Math.Sqrt(H_Len ^ 2 + (H_Len * VV5) ^ 2)
                    Else
                        LLL = H_Len * VV6 + (H_GP(1)(H_GP(1)(0).ctrl0).z)
                        VH_Len = Math.Sqrt(H_Len ^ 2 + (H_Len * VV6) ^ 2)
                    End If
                End If
            Case 3
                If H_Len >= 0 Then
                    LLL = H_Len * VV6 + H_GP(2)(H_GP(2)(0).ctrl0).z
                    VH_Len = Math.Sqrt(H_Len ^ 2 + (H_Len * VV6) ^ 2)
                Else
                    ' Going back past row 1 from row 2 switches to the first grade measured from
                    ' row 1, and subtracts the second segment's slope length VLen02 from r.
                    If H_Len < -Len12 Then
                        LLL = ((H_Len) + Len12) * VV5 + (H_GP(1)(H_GP(1)(0).ctrl0).z)
                        VH_Len = -Math.Sqrt(((H_Len) + Len12) ^ 2 + (((H_Len) + Len12) * VV5) ^ 2) - VLen02
                    Else
                        LLL = (H_Len) * VV6 + H_GP(2)(H_GP(2)(0).ctrl0).z
                        VH_Len = -Math.Sqrt(H_Len ^ 2 + (H_Len * VV6) ^ 2)
                    End If
                End If
        End Select
        TmpP.z = LLL + OFFSet : TmpP.r = VH_Len
        Return TmpP
L0:     MsgBox("Error CAL_H_HS(関数１)")
        Return TmpP
    End Function
    ''' <summary>
    ''' Inverse of CalcHeightPoint's slope distances: slant length S_Len from profile point KTen
    ''' becomes a horizontal distance scaled by run/slope of the segment it falls on. Example: Len01
    ''' 100 and VLen01 ≈ 100.02 turn 50 into about 49.99. Beyond the first segment of a three-row
    ''' profile, the remainder uses the second ratio and Len01 is added. Going back past row 1 from
    ''' row 2, the remainder uses the first ratio and Len12 is subtracted. A KTen outside 1..3 gives
    ''' 0.
    ''' </summary>
    Public Function ConvertSlantToHorizontal(ByVal H_GP()() As Point3D, ByVal Len01 As Double, ByVal Len12 As Double _
                                , ByVal S_Len As Double, ByVal KTen As Integer, ByVal Verti As Boolean) As Double

        On Error GoTo L0
        Dim VLen01 As Double, VLen02 As Double = 0, VH_Len As Double, VTJG As Integer
        Dim SntL As Double

        VTJG = H_GP.Length
        VLen01 = Math.Sqrt(Len01 ^ 2 + (H_GP(1)(H_GP(1)(0).ctrl0).z - H_GP(0)(H_GP(0)(0).ctrl0).z) ^ 2)
        If VTJG = 3 Then
            VLen02 = Math.Sqrt(Len12 ^ 2 + (H_GP(2)(H_GP(2)(0).ctrl0).z - H_GP(1)(H_GP(1)(0).ctrl0).z) ^ 2)
        End If
        Select Case KTen
            Case 1
                If S_Len >= 0 Then
                    If S_Len > VLen01 Then
                        If VTJG = 2 Then
                            SntL = Len01 / VLen01 * S_Len
                            Return SntL
                        Else
                            SntL = Len12 / VLen02 * (S_Len - VLen01) + Len01
                            Return SntL
                        End If
                    Else
                        SntL = Len01 / VLen01 * S_Len
                        Return SntL
                    End If
                Else
                    SntL = Len01 / VLen01 * S_Len
                    Return SntL
                End If
            Case 2
                If S_Len >= 0 Then
                    If VTJG = 2 Then
                        SntL = Len01 / VLen01 * S_Len
                        Return SntL
                    Else
                        SntL = Len12 / VLen02 * S_Len
                        Return SntL
                    End If
                Else
                    SntL = Len01 / VLen01 * S_Len
                    Return SntL
                End If
            Case 3
                If S_Len >= 0 Then
                    SntL = Len12 / VLen02 * S_Len
                    Return SntL
                Else
                    If S_Len < -VLen02 Then
                        SntL = Len01 / VLen01 * (S_Len + VLen02) - Len12
                        Return SntL
                    Else
                        SntL = Len12 / VLen02 * S_Len
                        Return SntL
                    End If
                End If
        End Select
        Exit Function
L0:     MsgBox("Error CNV_S_to_H(関数１)")
    End Function

    ''' <summary>
    ''' On a vertical curve, turns arc length S_Len from profile point KTen into a horizontal
    ''' distance. S_Len / radius is the central angle, with its sign flipped when the centre lies
    ''' below the profile, and it is added to the centre-to-base angle. The point at that angle on
    ''' the circle gives the station, and the base station is subtracted from it. Example: radius
    ''' 1000 and S_Len 50 turn the base angle by 0.05 rad. Verti False or a straight profile returns
    ''' 0.
    ''' </summary>
    Public Function ConvertSlantToVertical(ByVal H_GP()() As Point3D, ByVal Len01 As Double, ByVal Len12 As Double _
                                , ByVal S_Len As Double, ByVal KTen As Integer, ByVal Verti As Boolean) As Double

        On Error GoTo L0
        If Verti = False Then Exit Function
        Dim RR As Double, OO As Point3D, KSPPP As Point3D, Lxyz(2) As Point3D, Abcd As Point3D, ABCD0 As Point3D, ABCD1 As Point3D
        Dim CAng0 As Double, CAng1 As Double, CAng2 As Double, TA As Double, XL As Double, XP As Point3D
        Dim KangL As Double
        Dim KBCD As Point3D
        KBCD = New Point3D : KSPPP = New Point3D
        関数.XYZ_Clear(Lxyz, 0) : 関数.XYZ_Clear(Lxyz, 1) : 関数.XYZ_Clear(Lxyz, 2)
        Lxyz(1).x = Len01
        Lxyz(1).y = H_GP(1)(H_GP(1)(0).ctrl0).z - H_GP(0)(H_GP(0)(0).ctrl0).z
        Lxyz(1).z = 0
        Lxyz(2).x = Len01 + Len12
        Lxyz(2).y = H_GP(2)(H_GP(2)(0).ctrl0).z - H_GP(0)(H_GP(0)(0).ctrl0).z
        Lxyz(2).z = 0
        If ArePointsCollinear(Lxyz(0), Lxyz(1), Lxyz(2)) Then Exit Function
        OO = Get_Cir_P(Lxyz(0), Lxyz(1), Lxyz(2))
        CAng0 = cal_ang(OO, Lxyz(0))
        CAng1 = cal_ang(OO, Lxyz(1))
        CAng2 = cal_ang(OO, Lxyz(2))
        KangL = 0
        If OO.y >= 0 Then
            TA = S_Len / OO.r
        Else
            TA = -S_Len / OO.r
        End If
        Select Case KTen
            Case 1
                TA += CAng0
            Case 2
                TA += CAng1 : KangL = -Lxyz(1).x
            Case 3
                TA += CAng2 : KangL = -Lxyz(2).x
        End Select
        KSPPP.x = OO.r : KSPPP.y = 0
        '中心座標を求める(h,sで始まる名称は補正された値)
        KBCD = cal_Zrote(OO, KSPPP, TA)
        Return KBCD.x + KangL
L0:     MsgBox("Error CNV_S_to_H_Ver(関数１)")
        Return KBCD.x + KangL
    End Function


    ''' <summary>
    ''' Gives the height of the row among H_GetP(0..3) whose element 0 has ctrl3 = -100, using a
    ''' profile through the other three rows. Element 0's r in rows 1 to 3 is read as the horizontal
    ''' gap from the previous row. The target's distance from the first profile row is therefore
    ''' negative in case 0 and a sum of gaps otherwise. Example, case 1: profile rows 0, 2 and 3,
    ''' Len01 = r1 + r2, Len12 = r3, H_Len = r1.
    ''' </summary>
    Public Function Get_XYZ_To_F_Ver(ByVal H_GetP()() As Point3D, ByVal OFFSET As Double) As Double
        On Error GoTo L0
        Dim OF_01_Len1 As Double, OF_01_Len2 As Double, OF_01_Len3 As Double
        Dim Tmp_F As Point3D, KK As Integer, Tmp_P()() As Point3D
        Tmp_F = New Point3D : ReDim Tmp_P(2)
        For KK = 0 To 3
            If H_GetP(KK)(0).ctrl3 = -100 Then Exit For
        Next
        Select Case KK
            Case 0
                OF_01_Len1 = -H_GetP(1)(0).r
                OF_01_Len2 = H_GetP(2)(0).r
                OF_01_Len3 = H_GetP(3)(0).r
                Tmp_P(0) = H_GetP(1)
                Tmp_P(1) = H_GetP(2)
                Tmp_P(2) = H_GetP(3)
            Case 1
                OF_01_Len1 = H_GetP(1)(0).r
                OF_01_Len2 = H_GetP(1)(0).r + H_GetP(2)(0).r
                OF_01_Len3 = H_GetP(3)(0).r
                Tmp_P(0) = H_GetP(0)
                Tmp_P(1) = H_GetP(2)
                Tmp_P(2) = H_GetP(3)
            Case 2
                OF_01_Len1 = H_GetP(1)(0).r + H_GetP(2)(0).r
                OF_01_Len2 = H_GetP(1)(0).r
                OF_01_Len3 = H_GetP(2)(0).r + H_GetP(3)(0).r
                Tmp_P(0) = H_GetP(0)
                Tmp_P(1) = H_GetP(1)
                Tmp_P(2) = H_GetP(3)
            Case 3
                OF_01_Len1 = H_GetP(1)(0).r + H_GetP(2)(0).r + H_GetP(3)(0).r
                OF_01_Len2 = H_GetP(1)(0).r
                OF_01_Len3 = H_GetP(2)(0).r
                Tmp_P(0) = H_GetP(0)
                Tmp_P(1) = H_GetP(1)
                Tmp_P(2) = H_GetP(2)
        End Select
        ' KTen 1 measures from the first profile row. When the circle fit returns -9,
        ' CalcHeightPoint's straight grades give the height instead, and because Tmp_P has three
        ' rows both of its grades are used.
        Tmp_F = CAL_Verti(Tmp_P, OFFSET, Tmp_F, OF_01_Len2, OF_01_Len3, OF_01_Len1, 1, True)
        If Tmp_F.ctrl0 = -9 Then
            Tmp_F = CalcHeightPoint(Tmp_P, OFFSET, Tmp_F, OF_01_Len2, OF_01_Len3, OF_01_Len1, 1, False)
        End If
        Return Tmp_F.z
L0:     MsgBox("Error Get_XYZ_To_F_Ver(関数1)")
    End Function

    '引数から部品名と部品No及び部品詳細名を取り出す。－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    Public Function Make_Parts_From_Tex(ByVal selPtext As String) As XLPartsForm
        ' Splits the text on spaces and, after Del_Space_Matrix, fills an XLPartsForm according to
        ' the token count. One token becomes Name0. With two or three tokens, the last is looked
        ' up by ExcelPartsB.Get_Parts_No, where -9 means not found. Two tokens: if found, Name0
        ' plus the number; if not, Name0 and Name1. Three tokens: if found, Name0 and Name1; if
        ' not, all three joined into Name0 without spaces, so "a b c" becomes "abc". Other counts
        ' keep the defaults, No0 -9.
        On Error GoTo L0
        Dim KL As Integer
        Dim S_Para() As String  '部品名選択符字列
        Make_Parts_From_Tex = New XLPartsForm
        With Make_Parts_From_Tex
            .Name0 = "" : .Name1 = "" : .No0 = -9 : .Detail0 = ""
            S_Para = Del_Space_Matrix(selPtext.Split(" "c), 2)
            KL = S_Para.Length
            Select Case KL
                Case 1
                    .Name0 = S_Para(0)
                    .No0 = -9
                Case 2
                    .No0 = ExcelPartsB.Get_Parts_No(S_Para(1), .Detail0)
                    If .No0 = -9 Then
                        .Name0 = S_Para(0)
                        .Name1 = S_Para(1)
                    Else
                        .Name0 = S_Para(0)
                    End If
                Case 3
                    .No0 = ExcelPartsB.Get_Parts_No(S_Para(2), .Detail0)
                    If .No0 = -9 Then
                        .Name0 = S_Para(0) & S_Para(1) & S_Para(2)
                    Else
                        .Name0 = S_Para(0)
                        .Name1 = S_Para(1)
                    End If
            End Select
        End With
        Exit Function
L0:     MsgBox("Error Make_Parts_From_Tex(関数１)")
    End Function

End Module
