' Turns point groups and spreadsheet cell data into entities in a zwDrawCAD document.
' WriteCircleArc looks at the last point groups of WrtPP. It either hands them to L_Wrt_2 or
' computes a circle and angle range through the Get_C_CDDt family, adds arcs, and writes results
' back into each group's header element (index 0): ctrl1 holds the group id, ctrl2 the ±5 turn
' flag, r the arc length, Vec the direction and ctl the flag. The table routines draw cell
' borders, then unmerged text, then merged text. CAD_Tbl_Char_Draw must run before
' CAD_Tbl_MX_Char_Draw, because it stores the SetX/SetY anchors the latter reads. Model
' coordinates are multiplied by a scale factor, shifted by an offset and multiplied by
' CadParameters.単位, and radian angles are converted to degrees for the document.
Option Explicit On
Imports IxleVan.関数
Imports IxleVan.ArcCalculator
Imports zwDrawCAD
Imports Excel
Imports IxleVan.CAD部品

Module CadPartDrawing
    ''' <summary>
    ''' Element ctrl0 of each group's header selects which point of that group is used. dx and dy
    ''' are added after the X倍率 scaling and before the 単位 multiplication. GPOnF is passed to
    ''' GP_ONF_DB_Get to obtain each new arc's group id.
    ''' </summary>
    Public Sub WriteCircleArc(ByVal cadDoc As zwDrawCAD.Document, ByVal WrtPP As Point3D()(), ByVal dx As Double, ByVal dy As Double, _
                        ByVal LnCFlg As Integer, ByVal GPOnF As Boolean)
        Dim Cflg As String
        Dim CanS As Integer, BAng As Double, EAng As Double, CAng As Double, RL As Integer
        Dim Cent As Point3D
        Dim Tcnt As Integer
        Dim Ret As Integer
        ' The single X factor scales x, y and the radius of every arc written in this method and
        ' in WriteCircleByCase.
        Dim XCADF As Double = CadParameters.X倍率

        ' Any exception jumps to the message box and leaves the sub. Arcs and header fields
        ' already written before the failure stay as they are.
        On Error GoTo ADerror

        ' Tcnt is the last group index. A CanS value of 7 sends each LnCFlg branch below to
        ' L_Wrt_2 instead of computing an arc.
        Tcnt = WrtPP.Length - 1 : CanS = Line_ONOFF_Chk(WrtPP)
        ' With exactly three groups (Tcnt = 2), LnCFlg chooses the arc layout, and values other
        ' than 50 to 53 draw nothing. Any other count goes to Case Else, which indexes Tcnt - 3,
        ' so one or two groups raise an index error that the handler reports.
        Select Case Tcnt
            Case 2
                Select Case LnCFlg
                    Case 50
                        L_Wrt_2(cadDoc, WrtPP, dx, dy, 2, GPOnF)
                    Case 51
                        ' The first group's ctl is set to "1" between the two L_Wrt_2 calls, so
                        ' the second call sees the changed flag.
                        If CanS = 7 Then
                            L_Wrt_2(cadDoc, WrtPP, dx, dy, 1, GPOnF)
                            WrtPP(0)(0).ctl = "1"
                            L_Wrt_2(cadDoc, WrtPP, dx, dy, 2, GPOnF)
                        Else
                            ' Both segments p0 to p1 and p1 to p2 become arcs on one circle.
                            ' Cent.r from Get_Cir_P is used as the radius.
                            Cent = Get_Cir_P(WrtPP(0)(WrtPP(0)(0).ctrl0), _
                                             WrtPP(1)(WrtPP(1)(0).ctrl0), _
                                             WrtPP(2)(WrtPP(2)(0).ctrl0))
                            Get_C_CDDt(Cent, WrtPP(0)(WrtPP(0)(0).ctrl0), _
                                            WrtPP(1)(WrtPP(1)(0).ctrl0), _
                                            WrtPP(2)(WrtPP(2)(0).ctrl0), _
                                            BAng, EAng, CAng, RL)
                            ' With RL = 5, Get_C_CDDt orders the angles p0, p1, p2, so group 1
                            ' gets BAng to CAng. With RL = -5 the order runs from p2 through p1 to
                            ' p0, so the two angle spans swap between groups.
                            If RL = 5 Then
                                WrtPP(1)(0).ctrl1 = GP_ONF_DB_Get(cadDoc, GPOnF)
                                cadDoc.AddGroupArc(WrtPP(1)(0).ctrl1, _
                                               (Cent.x * XCADF + dx) * CadParameters.単位, _
                                               (Cent.y * XCADF + dy) * CadParameters.単位, _
                                               Cent.r * XCADF * CadParameters.単位, _
                                               BAng * 180 / Math.PI, _
                                               CAng * 180 / Math.PI)
                                WrtPP(2)(0).ctrl1 = GP_ONF_DB_Get(cadDoc, GPOnF)
                                cadDoc.AddGroupArc(WrtPP(2)(0).ctrl1, _
                                                (Cent.x * XCADF + dx) * CadParameters.単位, _
                                                (Cent.y * XCADF + dy) * CadParameters.単位, _
                                                Cent.r * XCADF * CadParameters.単位, _
                                                CAng * 180 / Math.PI, _
                                                EAng * 180 / Math.PI)
                                ' r stores the arc length as radius times the span in radians. For
                                ' example, radius 10 and a span of π/2 give about 15.71.
                                WrtPP(1)(0).r = Cent.r * (CAng - BAng)
                                WrtPP(2)(0).r = Cent.r * (EAng - CAng)
                            Else
                                WrtPP(1)(0).ctrl1 = GP_ONF_DB_Get(cadDoc, GPOnF)
                                cadDoc.AddGroupArc(WrtPP(1)(0).ctrl1, _
                                               (Cent.x * XCADF + dx) * CadParameters.単位, _
                                               (Cent.y * XCADF + dy) * CadParameters.単位, _
                                               Cent.r * XCADF * CadParameters.単位, _
                                               CAng * 180 / Math.PI, _
                                               EAng * 180 / Math.PI)
                                WrtPP(2)(0).ctrl1 = GP_ONF_DB_Get(cadDoc, GPOnF)
                                cadDoc.AddGroupArc(WrtPP(2)(0).ctrl1, _
                                                (Cent.x * XCADF + dx) * CadParameters.単位, _
                                                (Cent.y * XCADF + dy) * CadParameters.単位, _
                                                Cent.r * XCADF * CadParameters.単位, _
                                                BAng * 180 / Math.PI, _
                                                CAng * 180 / Math.PI)
                                WrtPP(1)(0).r = Cent.r * (EAng - CAng)
                                WrtPP(2)(0).r = Cent.r * (CAng - BAng)
                            End If
                            WrtPP(1)(0).Vec = Set_Vec(Cent, _
                                                    WrtPP(1)(WrtPP(1)(0).ctrl0), RL)
                            WrtPP(1)(0).ctrl2 = RL
                            WrtPP(2)(0).Vec = Set_Vec(Cent, _
                                                      WrtPP(2)(WrtPP(2)(0).ctrl0), RL)
                            WrtPP(2)(0).ctrl2 = RL

                            ' All three ctl flags are cleared after the arcs are written.
                            WrtPP(0)(0).ctl = "0"
                            WrtPP(1)(0).ctl = "0"
                            WrtPP(2)(0).ctl = "0"
                        End If
                    Case 52
                        If CanS = 7 Then
                            L_Wrt_2(cadDoc, WrtPP, dx, dy, 2, GPOnF)
                        Else
                            ' Flag 3 makes only the last segment (group 2) an arc, computed from
                            ' the segment p1 to p2. Groups 0 and 1 are not touched in this branch.
                            Cent = Get_Cir_PL(WrtPP(0)(WrtPP(0)(0).ctrl0), _
                                              WrtPP(1)(WrtPP(1)(0).ctrl0), _
                                              WrtPP(2)(WrtPP(2)(0).ctrl0), 3)
                            Get_C_CDDt2(Cent, WrtPP(0)(WrtPP(0)(0).ctrl0), _
                                              WrtPP(1)(WrtPP(1)(0).ctrl0), _
                                              WrtPP(2)(WrtPP(2)(0).ctrl0), _
                                             3, BAng, EAng, RL)

                            WrtPP(2)(0).ctrl1 = GP_ONF_DB_Get(cadDoc, GPOnF)
                            cadDoc.AddGroupArc(WrtPP(2)(0).ctrl1, _
                                               (Cent.x * XCADF + dx) * CadParameters.単位, _
                                               (Cent.y * XCADF + dy) * CadParameters.単位, _
                                               Cent.r * XCADF * CadParameters.単位, _
                                               BAng * 180 / Math.PI, _
                                               EAng * 180 / Math.PI)
                            WrtPP(2)(0).Vec = Set_Vec(Cent, _
                                                      WrtPP(2)(WrtPP(2)(0).ctrl0), RL)
                            WrtPP(2)(0).ctrl2 = RL

                            WrtPP(2)(0).r = Cent.r * (EAng - BAng)
                            WrtPP(2)(0).ctl = "0"
                        End If
                    Case 53
                        If CanS = 7 Then
                            L_Wrt_2(cadDoc, WrtPP, dx, dy, 1, GPOnF)
                            WrtPP(0)(0).ctl = "1"
                            WrtPP(1)(0).ctl = "1"
                        Else
                            ' Flag -3 makes group 1 (segment p0 to p1) the arc. The L_Wrt_2 call
                            ' after End If runs on both the CanS = 7 path and the arc path.
                            Cent = Get_Cir_PL(WrtPP(0)(WrtPP(0)(0).ctrl0), _
                                              WrtPP(1)(WrtPP(1)(0).ctrl0), _
                                              WrtPP(2)(WrtPP(2)(0).ctrl0), -3)
                            Get_C_CDDt2(Cent, WrtPP(0)(WrtPP(0)(0).ctrl0), _
                                              WrtPP(1)(WrtPP(1)(0).ctrl0), _
                                              WrtPP(2)(WrtPP(2)(0).ctrl0), _
                                             -3, BAng, EAng, RL)

                            WrtPP(1)(0).ctrl1 = GP_ONF_DB_Get(cadDoc, GPOnF)
                            cadDoc.AddGroupArc(WrtPP(1)(0).ctrl1, _
                                               (Cent.x * XCADF + dx) * CadParameters.単位, _
                                               (Cent.y * XCADF + dy) * CadParameters.単位, _
                                               Cent.r * XCADF * CadParameters.単位, _
                                               BAng * 180 / Math.PI, _
                                               EAng * 180 / Math.PI)
                            WrtPP(1)(0).Vec = Set_Vec(Cent, _
                                                      WrtPP(1)(WrtPP(1)(0).ctrl0), RL)
                            WrtPP(1)(0).ctrl2 = RL


                            WrtPP(1)(0).r = Cent.r * (EAng - BAng)
                            WrtPP(0)(0).ctl = "0"
                            WrtPP(1)(0).ctl = "0"
                        End If
                        L_Wrt_2(cadDoc, WrtPP, dx, dy, 2, GPOnF)
                End Select
            Case Else
                ' Only the ctl values of groups Tcnt - 2 and Tcnt - 1 form the pattern, since
                ' GetControlPatternPair ignores its first and last arguments. Patterns other than
                ' the four listed draw nothing.
                Cflg = GetControlPatternPair(WrtPP(Tcnt - 3)(0), _
                                  WrtPP(Tcnt - 2)(0), _
                                  WrtPP(Tcnt - 1)(0), _
                                  WrtPP(Tcnt - 0)(0))
                Select Case Cflg
                    Case "01", "11"
                        CanS = Line_ONOFF_Chk(WrtPP)
                        If CanS = 7 Then
                            L_Wrt_2(cadDoc, WrtPP, dx, dy, Tcnt, GPOnF)
                        Else
                            ' Here the last three groups give a circle with flag 3, and only group
                            ' Tcnt gets an arc and header updates.
                            Cent = Get_Cir_PL(WrtPP(Tcnt - 2)(WrtPP(Tcnt - 2)(0).ctrl0), _
                                              WrtPP(Tcnt - 1)(WrtPP(Tcnt - 1)(0).ctrl0), _
                                              WrtPP(Tcnt - 0)(WrtPP(Tcnt - 0)(0).ctrl0), 3)
                            Get_C_CDDt2(Cent, WrtPP(Tcnt - 2)(WrtPP(Tcnt - 2)(0).ctrl0), _
                                              WrtPP(Tcnt - 1)(WrtPP(Tcnt - 1)(0).ctrl0), _
                                              WrtPP(Tcnt - 0)(WrtPP(Tcnt - 0)(0).ctrl0), _
                                             3, BAng, EAng, RL)

                            WrtPP(Tcnt)(0).ctrl1 = GP_ONF_DB_Get(cadDoc, GPOnF)
                            cadDoc.AddGroupArc(WrtPP(Tcnt)(0).ctrl1, _
                                               (Cent.x * XCADF + dx) * CadParameters.単位, _
                                               (Cent.y * XCADF + dy) * CadParameters.単位, _
                                               Cent.r * XCADF * CadParameters.単位, _
                                               BAng * 180 / Math.PI, _
                                               EAng * 180 / Math.PI)
                            WrtPP(Tcnt)(0).r = Cent.r * (EAng - BAng)
                            WrtPP(Tcnt)(0).Vec = Set_Vec(Cent, _
                                              WrtPP(Tcnt)(WrtPP(Tcnt)(0).ctrl0), RL)
                            WrtPP(Tcnt)(0).ctrl2 = RL

                            WrtPP(Tcnt)(0).ctl = "0"
                        End If
                    Case "00", "10"
                        ' The centre comes from Get_Cir_PVec, and its ctrl2 supplies the turn
                        ' flag. The code returned by Cir_ONOFF_Chk (10, 7 or -10) selects the
                        ' branch in WriteCircleByCase, and any other code draws nothing.
                        Cent = Get_Cir_PVec(WrtPP, Tcnt - 1)
                        RL = Cent.ctrl2
                        Ret = Cir_ONOFF_Chk(WrtPP, Cent, RL)
                        Call WriteCircleByCase(Ret, Cent, RL, cadDoc, dx, dy, WrtPP, Tcnt, GPOnF)
                End Select
        End Select

        Exit Sub
ADerror:
        ' After the message, control falls through to End Sub, so callers get no error indication.
        MsgBox("Error Cir_Wrt(CAD部品１)")
    End Sub


    '面取りチェック後の書込み
    Public Sub WriteCircleByCase(ByVal Ret As Integer, ByVal RIn_Cent As Point3D, ByVal RLFlg As Integer, ByVal cadDoc As zwDrawCAD.Document, _
                        ByVal dx As Double, ByVal dy As Double, ByVal WrtPP As Point3D()(), ByVal Index As Integer, ByVal GPOnf As Boolean)
        ' Writes group Index using the case code from Cir_ONOFF_Chk. Code 10 draws an arc on the
        ' circle through the last three selected points. Code 7 draws straight via L_Wrt_2. Code
        ' -10 draws an arc on a circle from Get_Cir_PC. In case 10, the passed RLFlg, not the RL
        ' from Get_C_CDDt, sets Vec, ctrl2 and which angle span is drawn.
        Dim Cent As Point3D
        Dim BAng As Double, EAng As Double, CAng As Double, RL As Integer
        Dim XCADF As Double = CadParameters.X倍率
        Select Case Ret
            Case 10
                Cent = Get_Cir_P(WrtPP(Index - 2)(WrtPP(Index - 2)(0).ctrl0), _
                                     WrtPP(Index - 1)(WrtPP(Index - 1)(0).ctrl0), _
                                     WrtPP(Index - 0)(WrtPP(Index - 0)(0).ctrl0))
                Get_C_CDDt(Cent, WrtPP(Index - 2)(WrtPP(Index - 2)(0).ctrl0), _
                                 WrtPP(Index - 1)(WrtPP(Index - 1)(0).ctrl0), _
                                 WrtPP(Index - 0)(WrtPP(Index - 0)(0).ctrl0), _
                                 BAng, EAng, CAng, RL)
                ' The group id is taken before the arc is added, so the arc is placed in the id
                ' recorded in ctrl1.
                WrtPP(Index)(0).ctrl1 = GP_ONF_DB_Get(cadDoc, GPOnf)
                WrtPP(Index)(0).Vec = Set_Vec(Cent, _
                                                WrtPP(Index)(WrtPP(Index)(0).ctrl0), RLFlg)
                WrtPP(Index)(0).ctrl2 = RLFlg

                WrtPP(Index)(0).ctl = "0"
                ' With RLFlg = 5 the span CAng to EAng is drawn, which is the p1 to p2 part in
                ' Get_C_CDDt's increasing order. Otherwise the span is BAng to CAng.
                If RLFlg = 5 Then
                    WrtPP(Index)(0).r = Cent.r * (EAng - CAng)
                    cadDoc.AddGroupArc(WrtPP(Index)(0).ctrl1, _
                                       (Cent.x * XCADF + dx) * CadParameters.単位, _
                                       (Cent.y * XCADF + dy) * CadParameters.単位, _
                                       Cent.r * XCADF * CadParameters.単位, _
                                       CAng * 180 / Math.PI, _
                                       EAng * 180 / Math.PI)
                Else
                    WrtPP(Index)(0).r = Cent.r * (CAng - BAng)
                    cadDoc.AddGroupArc(WrtPP(Index)(0).ctrl1, _
                                       (Cent.x * XCADF + dx) * CadParameters.単位, _
                                       (Cent.y * XCADF + dy) * CadParameters.単位, _
                                       Cent.r * XCADF * CadParameters.単位, _
                                       BAng * 180 / Math.PI, _
                                       CAng * 180 / Math.PI)
                End If

            Case 7
                Call L_Wrt_2(cadDoc, WrtPP, dx, dy, Index, GPOnf)
            Case -10
                ' For -10, RIn_Cent is the centre from Get_Cir_PVec. Get_C_CDDt3 uses it only for
                ' the turn test, while the drawn arc lies on the new centre Cent.
                Cent = Get_Cir_PC(WrtPP, RIn_Cent, RLFlg)
                Get_C_CDDt3(RIn_Cent, Cent, WrtPP(Index - 1)(WrtPP(Index - 1)(0).ctrl0), _
                                         WrtPP(Index - 0)(WrtPP(Index - 0)(0).ctrl0), _
                                         RLFlg, BAng, EAng, RL)
                WrtPP(Index)(0).ctrl1 = GP_ONF_DB_Get(cadDoc, GPOnf)
                WrtPP(Index)(0).Vec = Set_Vec(Cent, _
                                  WrtPP(Index - 0)(WrtPP(Index - 0)(0).ctrl0), RL)
                WrtPP(Index)(0).ctrl2 = RL

                WrtPP(Index)(0).ctl = "0"
                WrtPP(Index)(0).r = Cent.r * (EAng - BAng)
                cadDoc.AddGroupArc(WrtPP(Index)(0).ctrl1, _
                                   (Cent.x * XCADF + dx) * CadParameters.単位, _
                                   (Cent.y * XCADF + dy) * CadParameters.単位, _
                                   Cent.r * XCADF * CadParameters.単位, _
                                   BAng * 180 / Math.PI, _
                                   EAng * 180 / Math.PI)

        End Select

    End Sub

    ''' <summary>
    ''' BaseAng is the direction from CentF to p0, turned by +90° when BEFlg = 5 and by -90°
    ''' otherwise, then wrapped once. The sign of y from Cal_Zzrte(p0, p1, BaseAng) sets RL. The
    ''' angles of p0 and p1 seen from CentM then give a positive span. For example, BasM = 5.5 and
    ''' LastAng = 0.5 with RL = 5 give BAng 5.5 and EAng 6.783.
    ''' </summary>
    Public Sub Get_C_CDDt3(ByVal CentF As Point3D, ByVal CentM As Point3D, ByVal p0 As Point3D, ByVal p1 As Point3D, _
                            ByVal BEFlg As Integer, ByRef BAng As Double, ByRef EAng As Double, ByRef RL As Integer)

        Dim BaseAng As Double = cal_ang(CentF, p0)
        Dim BasM As Double = cal_ang(CentM, p0)

        Dim LastAng As Double = cal_ang(CentM, p1)
        Dim ResRZt As Point3D

        If BEFlg = 5 Then
            BaseAng += Math.PI / 2
            If BaseAng > Math.PI * 2 Then BaseAng -= Math.PI * 2
            ResRZt = Cal_Zzrte(p0, p1, BaseAng)
        Else
            BaseAng -= Math.PI / 2
            If BaseAng < 0 Then BaseAng += Math.PI * 2
            ResRZt = Cal_Zzrte(p0, p1, BaseAng)
        End If
        ' When LastAng equals BasM, RL = 5 yields a full 2π span, while RL = -5 yields a zero
        ' span.
        If ResRZt.y > 0 Then
            RL = 5
            If LastAng > BasM Then
                BAng = BasM
                EAng = LastAng
            Else
                BAng = BasM
                EAng = LastAng + Math.PI * 2
            End If
        Else
            RL = -5
            If LastAng > BasM Then
                BAng = LastAng
                EAng = BasM + Math.PI * 2
            Else
                BAng = LastAng
                EAng = BasM

            End If
        End If
    End Sub
    ''' <summary>
    ''' BEFlg = 3 makes the arc run from p1 to p2, and the turn sign is tested with the direction p0
    ''' to p1 (AngA). Any other BEFlg makes the arc run from p0 to p1, tested with the direction p1
    ''' to p2 (AngB). In each branch 2π is added to one end, or subtracted from BAng, so EAng
    ''' exceeds BAng and the span stays positive.
    ''' </summary>
    Public Sub Get_C_CDDt2(ByVal Cent As Point3D, ByVal p0 As Point3D, ByVal p1 As Point3D, ByVal p2 As Point3D, _
                          ByVal BEFlg As Integer, ByRef BAng As Double, ByRef EAng As Double, ByRef RL As Integer)

        Dim AngA As Double = cal_ang(p0, p1)
        Dim AngB As Double = cal_ang(p1, p2)

        Dim BasCA As Double = cal_ang(Cent, p0)
        Dim CAng As Double = cal_ang(Cent, p1)
        Dim LastAng As Double = cal_ang(Cent, p2)


        If BEFlg = 3 Then
            If Cal_Zzrte(p1, p2, AngA).y > 0 Then
                RL = 5
                If LastAng > CAng Then
                    BAng = CAng : EAng = LastAng
                Else
                    BAng = CAng : EAng = LastAng + Math.PI * 2
                End If
            Else
                RL = -5
                If LastAng > CAng Then
                    BAng = LastAng : EAng = CAng + Math.PI * 2
                Else
                    BAng = LastAng : EAng = CAng
                End If
            End If
        Else
            If Cal_Zzrte(p1, p0, AngB).y > 0 Then
                RL = 5
                If CAng > BasCA Then
                    BAng = BasCA : EAng = CAng
                Else
                    BAng = BasCA : EAng = CAng + Math.PI * 2
                End If
            Else
                RL = -5
                If CAng > BasCA Then
                    ' Subtracting 2π here gives a negative BAng. The arc is unchanged, and the
                    ' span EAng - BAng is still positive.
                    BAng = CAng - Math.PI * 2 : EAng = BasCA
                Else
                    BAng = CAng : EAng = BasCA
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Orders the angles of p0, p1 and p2 about Cent so that CAng lies between BAng and EAng,
    ''' shifting one end by 2π where needed. RL is 5 when the order runs p0, p1, p2 and -5 when it
    ''' runs p2, p1, p0. For example, 5.9, 0.3, 1.0 give BAng -0.383, CAng 0.3, EAng 1.0 and RL 5,
    ''' while 0.2, 2.0, 1.0 give 1.0, 2.0, 6.483 and RL -5.
    ''' </summary>
    Public Sub Get_C_CDDt(ByVal Cent As Point3D, ByVal p0 As Point3D, ByVal p1 As Point3D, ByVal p2 As Point3D, _
                           ByRef BAng As Double, ByRef EAng As Double, ByRef CAng As Double, ByRef RL As Integer)


        Dim BasCA As Double = cal_ang(Cent, p0)
        Dim MidAng As Double = cal_ang(Cent, p1)
        Dim LastAng As Double = cal_ang(Cent, p2)

        Dim AngA As Double = MidAng - BasCA
        Dim AngD As Double = LastAng - BasCA
        Dim AngE As Double = LastAng - MidAng

        If AngA > 0 Then
            If AngD > 0 Then
                If AngE > 0 Then
                    BAng = BasCA : CAng = MidAng : EAng = LastAng : RL = 5
                Else
                    BAng = LastAng : CAng = MidAng : EAng = BasCA + Math.PI * 2 : RL = -5
                End If
            Else
                BAng = BasCA : CAng = MidAng : EAng = LastAng + Math.PI * 2 : RL = 5
            End If
        Else
            If AngD > 0 Then
                BAng = LastAng - Math.PI * 2 : CAng = MidAng : EAng = BasCA : RL = -5
            Else
                If AngE > 0 Then
                    BAng = BasCA - Math.PI * 2 : CAng = MidAng : EAng = LastAng : RL = 5
                Else
                    BAng = LastAng : CAng = MidAng : EAng = BasCA : RL = -5
                End If
            End If
        End If

    End Sub

    '面取りの設定が可能かのフラグを求める（先頭のコントロールを無視するか）
    Public Function GetControlPatternPair(ByVal p0 As Point3D, ByVal p1 As Point3D, ByVal p2 As Point3D, ByVal p3 As Point3D) As String
        ' On an error the message is shown and the function falls through, returning Nothing.
        On Error GoTo ErrSt
        ' The result is the ctl of p1 followed by the ctl of p2, so "01" means p1 is "0" and p2 is
        ' "1".
        Return p1.ctl & p2.ctl
ErrSt:  MsgBox("Error CL_Pat_Chk(CAD部品１)")
    End Function

    '面取りのパターンから面取り領域の場所を判断する
    Public Function CL_Pat_Red_Chk(ByVal Wrtpp As Point3D()(), ByVal index As Integer) As String
        Dim PatCk As String
        Dim PPCk As String
        ' Index must be at least 3 because the pair is read from groups index - 3 to index.
        PatCk = GetControlPatternPair(Wrtpp(index - 3)(0), _
                           Wrtpp(index - 2)(0), _
                           Wrtpp(index - 1)(0), _
                           Wrtpp(index - 0)(0))

        PPCk = CL_Pat_Read(Wrtpp, index)

        ' The net result is "101" when the three-group read gives exactly that, and the two-group
        ' pair otherwise.
        If PatCk = PPCk Then Return PatCk
        If PPCk = "101" Then Return "101"
        Return PatCk

    End Function

    '現在の面取り設定状況の読み込み
    Public Function CL_Pat_Read(ByVal Wrtpp As Point3D()(), ByVal index As Integer) As String
        Dim rtn As String = ""
        Dim I As Integer
        ' The start is clamped at 0, so index 1 reads only groups 0 and 1.
        Dim pos As Integer = index - 2
        If pos < 0 Then pos = 0
        For I = pos To index
            rtn &= Wrtpp(I)(0).ctl
        Next I
        Return rtn
    End Function

    '寸法データ書き込み
    Public Sub Wrt_Arrow(ByVal cddoc As zwDrawCAD.Document, ByVal ArwDB As Integer, ByVal H_GP As Point3D()(), ByVal ShtIdx As Integer)
        ' The arrow is built from the last two groups of H_GP, so at least two groups are
        ' required. It starts at Cnt1, computed with cal_cntr from the two selected points, and
        ' ends at Cnt0, which is Cnt2 passed with that base through cal_Zrote at a perpendicular
        ' angle. Unlike the arc writers, y is scaled by Y倍率.
        Dim ADb_Ang As Double
        Dim Cnt0 As Point3D, Cnt1 As Point3D
        Dim Cnt2 As Point3D

        Dim InptX As Double, InptY As Double
        Dim XCADF As Double = CadParameters.X倍率
        Dim YCADF As Double = CadParameters.Y倍率

        On Error GoTo ADerror

        Cnt1 = cal_cntr(H_GP((H_GP.Length - 1) - 1)(H_GP((H_GP.Length - 1) - 1)(0).ctrl0), _
                        H_GP(H_GP.Length - 1)(H_GP(H_GP.Length - 1)(0).ctrl0))
        ' A quarter turn is added to the segment direction, wrapped once past 2π. When 座標系 = 1 it
        ' is turned a further π.
        ADb_Ang = cal_ang(H_GP((H_GP.Length - 1) - 1)(H_GP((H_GP.Length - 1) - 1)(0).ctrl0), _
                          H_GP(H_GP.Length - 1)(H_GP(H_GP.Length - 1)(0).ctrl0)) + Math.PI / 2
        If ADb_Ang > 2 * Math.PI Then ADb_Ang -= 2 * Math.PI
        If CadParameters.座標系 = 1 Then ADb_Ang += Math.PI

        ' Cnt2 lies on the local x axis at half the segment length.
        Cnt2.x = cal_lng(H_GP(H_GP.Length - 2)(H_GP(H_GP.Length - 2)(0).ctrl0), _
                         H_GP(H_GP.Length - 1)(H_GP(H_GP.Length - 1)(0).ctrl0), False) / 2
        Cnt2.y = 0
        Cnt2.z = 0


        ' InptX and InptY start at zero and are used as the x and y offsets once Sft_Set_Chk has
        ' run with ShtIdx.
        Sft_Set_Chk(InptX, InptY, ShtIdx)
        Cnt0 = cal_Zrote(Cnt1, Cnt2, ADb_Ang)

        Cnt1 = SwapXY(Cnt1, CadParameters.座標系)
        Cnt0 = SwapXY(Cnt0, CadParameters.座標系)
        ' Only when OperationHelpMenu is -1 and PricChk is False are both points passed through
        ' Cal_Zzrte about the SftLocal(0)(0) point with angle SftLocal(0)(1).z, and then added to
        ' that point with cal_add.
        If OperationHelpMenu = -1 And CadParameters.PricChk = False Then
            Cnt1 = cal_add(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), _
                          Cal_Zzrte(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), Cnt1, SftLocal(0)(1).z))
            Cnt0 = cal_add(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), _
                          Cal_Zzrte(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), Cnt0, SftLocal(0)(1).z))
        End If
        cddoc.AddGroupArrow(ArwDB, (Cnt1.x * XCADF + InptX) * CadParameters.単位, _
                               (Cnt1.y * YCADF + InptY) * CadParameters.単位, _
                               (Cnt0.x * XCADF + InptX) * CadParameters.単位, _
                               (Cnt0.y * YCADF + InptY) * CadParameters.単位, _
                               CadParameters.矢印)
        Exit Sub
ADerror:
        MsgBox("Error Wrt_Arrow(CAD部品１)")
    End Sub


    '図形削除
    Public Function CADRemoveAt(ByVal cddoc As zwDrawCAD.Document, ByVal CADDB As Integer) As Integer
        On Error GoTo ADerror
        ' Nothing is removed unless the id is positive and runapp.cddoc equals 9. In either case
        ' the function returns 0 unless an error occurs.
        If CADDB > 0 And runapp.cddoc = 9 Then
            ' If the first Activate returns False, it is retried once.
            If Not cddoc.Activate() Then cddoc.Activate()
            ' The group is removed only when it still has members.
            If cddoc.GetGroupCount(CADDB) > 0 Then
                cddoc.RemoveAt(CADDB)
            End If
        End If
        Return 0
ADerror:
        MsgBox("Error CADRremoveAt(CAD部品１)")
        ' -9 signals that an exception occurred.
        Return -9
    End Function

    Public Sub Change_Mode(ByVal cad_get As zwDrawCAD.Tool, ByVal TMP_vw As zwDrawCAD.View, _
                           ByVal z1cddoc As zwDrawCAD.Document)
        ' Mode 0 is applied to TMP_vw first, then mode 1 to the document's first view.
        cad_get.ChangeMode(CType(0, zwDrawCAD.ZwToolMode), TMP_vw)
        cad_get.ChangeMode(CType(1, zwDrawCAD.ZwToolMode), z1cddoc.Views(0))
    End Sub
    Public Function Dim_Data_Get(ByVal prim As zwDrawCAD.DimensionData) As String
        Dim Pword() As String
        Dim I As Integer
        ' All texts are copied, but only the first is returned. With TextCount 0, Pword is never
        ' allocated, and indexing it throws to the caller.
        For I = 0 To prim.TextCount - 1
            ReDim Preserve Pword(0 To I)
            Pword(I) = prim.Text(I)
        Next I
        Return Pword(0)
    End Function

    ''' <summary>
    ''' The cell grid is indexed [column][row]: Nn1 counts columns and Nn2 counts rows. Neighbouring
    ''' bordered cells in a row, or in a column, are merged into one line, and a line is added to
    ''' group Table_DB where a run of borders ends. Returns 0 on success, on a Nothing document and
    ''' after an error.
    ''' </summary>
    Public Function CAD_Tbl_Line_Draw(ByVal XL_Cell_Data()() As XLCellData, ByVal Table_DB As Integer, ByVal cadDoc As zwDrawCAD.Document, ByVal DownPoint As zwDrawCAD.DPoint) As Integer
        Dim xloop As Integer
        Dim Nloop As Integer, Nn1 As Integer, Nn2 As Integer
        Dim Xcnt As Integer, Ycnt As Integer
        Dim LnSTF As Integer
        Dim XLines As Excel.XlLineStyle

        Dim UMF As Double
        Dim CXomit As Double, CYomit As Double

        On Error GoTo ADerror

        If cadDoc Is Nothing Then Exit Function
        Nn1 = XL_Cell_Data.Length : Nn2 = XL_Cell_Data(0).Length
        ' Cell sizes are scaled by UMF and by CXomit or CYomit. Those two factors are taken from
        ' TxSize and the font size of cell (0)(0), with CLkflg derived from DrawInfo.
        UMF = XlsSettings.Inch / XlsSettings.Pitch

        Dim CLkflg As Double
        CLkflg = CadParameters.DrawInfo.Denominator / CadParameters.DrawInfo.Numerator / 150
        CXomit = CadParameters.TxSize(0) / XL_Cell_Data(0)(0).FontSize / 2 * CLkflg
        CYomit = CadParameters.TxSize(1) / XL_Cell_Data(0)(0).FontSize / 2 * CLkflg

        Dim PosX As Double, PosY As Double
        Dim FX1 As Double
        PosY = 0
        ' The loop goes one past the last row. That extra pass reuses the last row's LineB to draw
        ' the bottom edge at the running PosY, while every other pass draws the row's top edge
        ' with LineT.
        For Nloop = 0 To Nn2
            LnSTF = -9
            PosX = 0 : FX1 = 0
            If Nloop = Nn2 Then
                Xcnt = Nloop - 1
            Else
                Xcnt = Nloop
            End If

            For xloop = 0 To Nn1 - 1
                ' Zero-width columns are skipped entirely, so they neither extend nor break a
                ' border run.
                If XL_Cell_Data(xloop)(Xcnt).Width <> 0 Then
                    FX1 += XL_Cell_Data(xloop)(Xcnt).Width

                    If Nloop = Nn2 Then
                        XLines = XL_Cell_Data(xloop)(Xcnt).LineB
                    Else
                        XLines = XL_Cell_Data(xloop)(Xcnt).LineT
                    End If


                    ' A bordered cell opens a run at its left edge if none is open. A borderless
                    ' cell closes an open run at its own left edge. For example, widths 10, 20 and
                    ' 30 with borders on the first two only draw a line from 0 to 30.
                    If CLng(XLines) <> XlLineStyle.xlLineStyleNone Then
                        If LnSTF = -9 Then
                            PosX = FX1 - XL_Cell_Data(xloop)(Xcnt).Width
                            LnSTF = 9
                        End If
                    Else
                        If LnSTF = 9 Then
                            LnSTF = -9
                            cadDoc.AddGroupLine(Table_DB, _
                                               DownPoint.x + CXomit * PosX * UMF, _
                                               DownPoint.y + CYomit * PosY * UMF, _
                                               DownPoint.x + CXomit * (FX1 - XL_Cell_Data(xloop)(Xcnt).Width) * UMF, _
                                               DownPoint.y + CYomit * PosY * UMF)
                        End If
                    End If
                End If
            Next xloop

            ' A run still open after the last column is closed at the full accumulated width.
            If LnSTF = 9 Then
                cadDoc.AddGroupLine(Table_DB, _
                                               DownPoint.x + CXomit * PosX * UMF, _
                                               DownPoint.y + CYomit * PosY * UMF, _
                                               DownPoint.x + CXomit * FX1 * UMF, _
                                               DownPoint.y + CYomit * PosY * UMF)
            End If
            ' Row heights are read from column 0, and y decreases downward from the anchor.
            PosY -= XL_Cell_Data(0)(Xcnt).Height
        Next Nloop


        PosX = 0
        '縦方向
        For xloop = 0 To Nn1
            LnSTF = -9
            PosY = 0 : FX1 = 0
            If xloop = Nn1 Then
                Ycnt = xloop - 1
            Else
                Ycnt = xloop
            End If

            ' The vertical pass mirrors the horizontal one. FX1 accumulates negative heights, a
            ' run starts at the top of its first bordered cell, and the extra pass uses LineR for
            ' the right edge.
            For Nloop = 0 To Nn2 - 1
                If XL_Cell_Data(Ycnt)(Nloop).Height <> 0 Then
                    FX1 -= XL_Cell_Data(Ycnt)(Nloop).Height

                    If xloop = Nn1 Then
                        XLines = XL_Cell_Data(Ycnt)(Nloop).LineR
                    Else
                        XLines = XL_Cell_Data(Ycnt)(Nloop).LineL
                    End If


                    If CLng(XLines) <> XlLineStyle.xlLineStyleNone Then
                        If LnSTF = -9 Then
                            PosY = FX1 + XL_Cell_Data(Ycnt)(Nloop).Height
                            LnSTF = 9
                        End If
                    Else
                        If LnSTF = 9 Then
                            LnSTF = -9
                            cadDoc.AddGroupLine(Table_DB, _
                                               DownPoint.x + CXomit * PosX * UMF, _
                                               DownPoint.y + CYomit * PosY * UMF, _
                                               DownPoint.x + CXomit * PosX * UMF, _
                                               DownPoint.y + CYomit * (FX1 + XL_Cell_Data(Ycnt)(Nloop).Height) * UMF)
                        End If
                    End If
                End If
            Next Nloop

            If LnSTF = 9 Then
                cadDoc.AddGroupLine(Table_DB, _
                                               DownPoint.x + CXomit * PosX * UMF, _
                                               DownPoint.y + CYomit * PosY * UMF, _
                                               DownPoint.x + CXomit * PosX * UMF, _
                                               DownPoint.y + CYomit * FX1 * UMF)
            End If


            ' Column widths for x positions are read from row 0.
            PosX += XL_Cell_Data(Ycnt)(0).Width

        Next xloop
        Exit Function

ADerror:
        MsgBox("Error CAD_Tbl_Line_Draw(CAD部品１)")

    End Function

    ''' <summary>
    ''' Computes each cell's text anchor relative to DownPoint, stores it in SetX and SetY, and
    ''' draws unmerged, nonempty cells. It returns 100 when any merged cell holds text, so the
    ''' caller knows to run CAD_Tbl_MX_Char_Draw. It returns -100 otherwise, and 0 when cadDoc is
    ''' Nothing.
    ''' </summary>
    Public Function CAD_Tbl_Char_Draw(ByRef XL_Cell_Data()() As XLCellData, ByVal Table_DB As Integer, ByVal cadDoc As zwDrawCAD.Document, ByVal DownPoint As zwDrawCAD.DPoint) As Integer
        Dim xloop As Integer
        Dim Nloop As Integer, Nn1 As Integer, Nn2 As Integer

        Dim UMF As Double
        Dim CXomit As Double, CYomit As Double

        Dim FrmFlg As Integer

        On Error GoTo ADerror
        If cadDoc Is Nothing Then Exit Function

        Dim Rtflg As Integer = -100
        Nn1 = XL_Cell_Data.Length : Nn2 = XL_Cell_Data(0).Length
        UMF = XlsSettings.Inch / XlsSettings.Pitch

        Dim CLkflg As Double = CadParameters.DrawInfo.Denominator / CadParameters.DrawInfo.Numerator / 150  '文字係数
        CXomit = CadParameters.TxSize(0) / XL_Cell_Data(0)(0).FontSize / 2 * CLkflg
        CYomit = CadParameters.TxSize(1) / XL_Cell_Data(0)(0).FontSize / 2 * CLkflg

        Dim PosX As Double, PosY As Double, PX As Double, PY As Double
        Dim RPosX As Double, Rposy As Double
        Dim PosP As Integer
        Dim PosPX As Integer

        PosY = 0 : PosP = 0
        For Nloop = 0 To Nn2 - 1
            If XL_Cell_Data(0)(Nloop).Height <> 0 Then
                ' The first nonzero-height row is centred at -h/2. Each later row moves down by
                ' half its own height plus half the previous nonzero row's height, giving row
                ' centres.
                If PosY = 0 Then
                    PosY -= XL_Cell_Data(0)(Nloop).Height / 2
                    PosP = Nloop
                Else
                    PosY -= XL_Cell_Data(0)(Nloop).Height / 2 + XL_Cell_Data(0)(PosP).Height / 2
                    PosP = Nloop
                End If

                PosX = 0 : PosPX = 0
                '横方向設定
                For xloop = 0 To Nn1 - 1
                    ' Column centres use widths from row 0 only, accumulated the same way as rows.
                    ' Zero-width columns get no text.
                    If XL_Cell_Data(xloop)(0).Width <> 0 Then
                        ' The horizontal inset is 4/5 of the half-width, and the vertical offset
                        ' is half the row height.
                        RPosX = XL_Cell_Data(xloop)(0).Width / 2 * 4 / 5 : Rposy = XL_Cell_Data(0)(Nloop).Height / 2
                        FrmFlg = 0

                        If PosX = 0 Then
                            PosX += XL_Cell_Data(xloop)(0).Width / 2
                            PosPX = xloop
                        Else
                            PosX += XL_Cell_Data(xloop)(0).Width / 2 + XL_Cell_Data(PosPX)(0).Width / 2
                            PosPX = xloop
                        End If

                        ' FrmFlg encodes the anchor as horizontal (left 0, centre 1, right 2) plus
                        ' vertical (bottom 0, centre 3, top 6), giving values 0 to 8. For example,
                        ' a right and top cell 20 wide and 10 high centred at (30, -5) gets PX 38,
                        ' PY 0 and FrmFlg 8.
                        Select Case XL_Cell_Data(xloop)(Nloop).TextHAlign
                            Case XlHAlign.xlHAlignLeft : RPosX = -RPosX
                            Case XlHAlign.xlHAlignRight : FrmFlg += 2
                            Case Else : RPosX = 0 : FrmFlg += 1
                        End Select

                        PX = PosX + RPosX

                        ' Vertical alignments not listed keep Rposy at +h/2 and add nothing to
                        ' FrmFlg.
                        Select Case XL_Cell_Data(xloop)(Nloop).TextVAlign
                            Case XlVAlign.xlVAlignBottom : Rposy = -Rposy
                            Case XlVAlign.xlVAlignCenter, XlVAlign.xlVAlignDistributed, XlVAlign.xlVAlignJustify : Rposy = 0 : FrmFlg += 3
                            Case XlVAlign.xlVAlignTop : FrmFlg += 6
                        End Select

                        PY = PosY + Rposy
                        ' Anchors are stored for every cell with a nonzero row height and column
                        ' width, including merged ones, because the merged-text pass reads them.
                        XL_Cell_Data(xloop)(Nloop).SetX = CXomit * PX * UMF
                        XL_Cell_Data(xloop)(Nloop).SetY = CYomit * PY * UMF

                        If XL_Cell_Data(xloop)(Nloop).Text <> "" Then
                            If XL_Cell_Data(xloop)(Nloop).MergeCells = False Then
                                cadDoc.AddGroupfixedtext(Table_DB, _
                                                       ConvertExcelToCadText(XL_Cell_Data(xloop)(Nloop).Text, XL_Cell_Data(xloop)(Nloop).NumberFormatLocal), _
                                                       DownPoint.x + XL_Cell_Data(xloop)(Nloop).SetX, _
                                                       DownPoint.y + XL_Cell_Data(xloop)(Nloop).SetY, _
                                                       0, _
                                                       FrmFlg)
                            Else
                                ' Merged text is skipped here and only flagged.
                                Rtflg = 100
                            End If
                        End If
                    End If
                Next xloop
            End If
        Next Nloop
        Return Rtflg

ADerror:
        MsgBox("Error CAD_Tbl_Char_Draw(CAD部品１)")
        Return Rtflg

    End Function

    ''' <summary>
    ''' For each merged cell with text, the far corner is found from the extents in Area, and the
    ''' text is centred between the stored anchors of the two corner cells. Alignment gives FrmFlg
    ''' the same 0 to 8 code as in CAD_Tbl_Char_Draw. SetX and SetY must already be filled.
    ''' </summary>
    Public Function CAD_Tbl_MX_Char_Draw(ByVal XL_Cell_Data()() As XLCellData, ByVal Table_DB As Integer, ByVal cadDoc As zwDrawCAD.Document, ByVal DownPoint As zwDrawCAD.DPoint) As Integer
        Dim Nn1 As Integer, Nn2 As Integer
        Dim Xcnt As Integer, Ycnt As Integer

        Dim FrmFlg As Integer
        On Error GoTo ADerror
        If cadDoc Is Nothing Then Exit Function

        Nn1 = XL_Cell_Data.Length : Nn2 = XL_Cell_Data(0).Length

        Dim FSX As Integer, FSY As Integer
        Dim STposX As Double, STposY As Double
        For Ycnt = 0 To Nn2 - 1
            For Xcnt = 0 To Nn1 - 1
                FrmFlg = 0
                If XL_Cell_Data(Xcnt)(Ycnt).MergeCells And _
                    XL_Cell_Data(Xcnt)(Ycnt).Text <> "" Then
                    Select Case XL_Cell_Data(Xcnt)(Ycnt).TextHAlign
                        Case XlHAlign.xlHAlignLeft
                        Case XlHAlign.xlHAlignRight : FrmFlg += 2
                        Case Else : FrmFlg += 1
                    End Select

                    Select Case XL_Cell_Data(Xcnt)(Ycnt).TextVAlign
                        Case XlVAlign.xlVAlignBottom
                        Case XlVAlign.xlVAlignCenter, XlVAlign.xlVAlignDistributed, XlVAlign.xlVAlignJustify : FrmFlg += 3
                        Case XlVAlign.xlVAlignTop : FrmFlg += 6
                    End Select

                    ' For example, a merge covering columns 2 to 4 seen from column 2 gives
                    ' Area(1)(0) - Area(0)(0) = 2, so FSX is 4.
                    FSX = Xcnt + XL_Cell_Data(Xcnt)(Ycnt).Area(1)(0) - XL_Cell_Data(Xcnt)(Ycnt).Area(0)(0)
                    FSY = Ycnt + XL_Cell_Data(Xcnt)(Ycnt).Area(1)(1) - XL_Cell_Data(Xcnt)(Ycnt).Area(0)(1)
                    STposX = (XL_Cell_Data(Xcnt)(Ycnt).SetX + XL_Cell_Data(FSX)(FSY).SetX) / 2
                    STposY = (XL_Cell_Data(Xcnt)(Ycnt).SetY + XL_Cell_Data(FSX)(FSY).SetY) / 2

                    cadDoc.AddGroupfixedtext(Table_DB, _
                                               ConvertExcelToCadText(XL_Cell_Data(Xcnt)(Ycnt).Text, XL_Cell_Data(Xcnt)(Ycnt).NumberFormatLocal), _
                                               DownPoint.x + STposX, _
                                               DownPoint.y + STposY, _
                                               0, _
                                               FrmFlg)
                End If
            Next Xcnt
        Next Ycnt

        Exit Function

ADerror:
        MsgBox("Error CAD_Tbl_MX_Char_Draw(CAD部品１)")

    End Function

    ''' <summary>
    ''' Only the first ';' section of the number format is used. When it equals the literal checked
    ''' below, the text passes through unchanged. Otherwise the section is split into a literal
    ''' prefix, a numeric pattern for Format and an optional '%' suffix.
    ''' </summary>
    Public Function ConvertExcelToCadText(ByVal ExlText As String, ByVal ExlFormat As String) As String
        Dim TextOut As String = ""
        Dim Fms() As String
        Dim Frm As String, Fnm As Integer
        Dim Kn As Integer
        Dim CrCk2 As Char, VX As Double
        Dim Sft As String

        Fms = ExlFormat.Split(";"c)
        Fnm = Fms(0).Length
        If Fms(0) = "G/標準" Then
            TextOut = ExlText
        Else
            Sft = ""
            ' Scanning from the end, characters are removed until a '0' is reached. A '%' passed
            ' on the way is kept as the suffix, and a section with no '0' is emptied.
            For Kn = Fnm - 1 To 0 Step -1
                CrCk2 = Fms(0)(Kn)
                Select Case CrCk2
                    Case "0"c
                        Exit For
                    Case "%"c : Sft = CrCk2
                End Select
                Fms(0) = Fms(0).Remove(Kn, 1)
            Next Kn
            Fnm = Fms(0).Length : Frm = ""
            ' Characters before the first '#' or '0' move into the prefix. Kn is stepped back
            ' because each Remove shifts the rest left.
            For Kn = 0 To Fnm - 1
                CrCk2 = Fms(0)(Kn)
                Select Case CrCk2
                    Case "#"c, "0"c : Exit For
                End Select
                Frm &= CrCk2
                Fms(0) = Fms(0).Remove(Kn, 1)
                Kn -= 1
            Next Kn
            Try
                ' For example, format "0.0%" with text "0.125" gives 12.5 and "12.5%", and "A-000"
                ' with "7" gives "A-007". Text that does not parse as a Double is returned
                ' unchanged.
                VX = Double.Parse(ExlText)
                If Sft = "%" Then VX *= 100
                Try
                    ' If Format throws, the message is shown and an empty string is returned.
                    TextOut = Frm & Format(VX, Fms(0)) & Sft
                Catch ex As Exception
                    MsgBox("Error Exl_to_Cad_Tex(CAD部品1)")
                End Try
            Catch ex As Exception
                TextOut = ExlText
            End Try
        End If
        Return TextOut
    End Function


    ''' <summary>
    ''' Selects the ctrl1 group id of every group's header, so each must already have been written.
    ''' Packs then combines the selected groups, and the selection is cleared. An exception shows a
    ''' message and returns False, and the selection is then left as it was when the exception
    ''' occurred.
    ''' </summary>
    Public Function Add_Group(ByVal cadDoc As zwDrawCAD.Document, ByVal WrtPP As Point3D()()) As Boolean
        Dim Cnt0 As Integer

        Try
            For Cnt0 = 0 To WrtPP.Length - 1
                cadDoc.SelectAt(WrtPP(Cnt0)(0).ctrl1, True)   '選択
            Next Cnt0
            cadDoc.Packs()  'ｸﾞﾙｰﾌﾟ分け
            cadDoc.SelectAll(False) '選択解除
            Return True
        Catch ex As Exception
            MsgBox("Error Bt_Draw_Click")
            Return False
        End Try
    End Function

End Module
