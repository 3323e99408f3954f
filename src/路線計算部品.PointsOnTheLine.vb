' Turns BindingSource rows into Point3D arrays and computes a point at every station interval
' along a horizontal alignment. BSource_to_xyz reads one of several row kinds into Point3D values;
' for alignment rows it can work out a starred clothoid parameter from the neighbouring IP points.
' Line_Cal_From_StenL walks the element list and keeps a running length. For each station that
' falls inside an element, Get_Poi_Case is applied to that element and the one before it, and the
' result selects CalcLeftPoint, CalcRightPoint or CalcCurvePoint. Every generated point gets its
' station number from the running length through LenSten_Get_Double, and DspSten_Get_From_DspSokt
' formats such a number back into display text.
Partial Module 路線計算部品

    ''' <summary>
    ''' Builds display text from DsPSokt, where element 0 is the whole station number and element 1
    ''' the plus offset, then adds a side suffix taken from sten. Pat "0" swaps the number for the
    ''' ctl name, "2" appends ctl, and "1" leaves the number as it is. On an exception it shows a
    ''' message and returns Nothing.
    ''' </summary>
    Public Function DspSten_Get_From_DspSokt(ByVal InP As 初期設定.Point3D, ByVal Pat As String, ByVal ASPat As 初期設定.LineCurveFlag) As String
        DspSten_Get_From_DspSokt = Nothing
        Try
            Dim LorR As String = Nothing
            If ASPat = 初期設定.LineCurveFlag.Cent Then
                LorR = ""
            Else
                ' LorR keeps the whole sten text, not just its first letter, when that text starts
                ' with "L" or "R"; any other start clears the suffix. Cent points never get a
                ' suffix.
                If (Not InP.sten Is Nothing) Then
                    LorR = InP.sten
                    If LorR.Substring(0, 1) <> "L" Then
                        If LorR.Substring(0, 1) <> "R" Then
                            LorR = ""
                        End If
                    End If
                End If
            End If
            ' Offsets below 0.0001 count as zero, so a point sitting on a station shows no "+"
            ' part. For example {12, 0} gives "12", and {12, 5.4321} gives "12+5.432" after
            ' rounding to three decimals away from zero.
            If InP.DsPSokt(1) < 0.0001 Then
                DspSten_Get_From_DspSokt = (InP.DsPSokt(0)).ToString + LorR
            Else
                DspSten_Get_From_DspSokt = (InP.DsPSokt(0)).ToString + "+" + System.Math.Round(InP.DsPSokt(1), 3, MidpointRounding.AwayFromZero).ToString + LorR
            End If

            Select Case Pat
                Case "0"         '制御点
                    ' In VB a Nothing string compares equal to "", so a point with no ctl name
                    ' keeps the numeric text assigned above.
                    If InP.ctl = "" Then Exit Function
                    DspSten_Get_From_DspSokt = InP.ctl
                    If LorR <> "" Then DspSten_Get_From_DspSokt += LorR
                Case "1"        '距離単位
                Case "2"
                    If InP.ctl = "" Then Exit Function
                    DspSten_Get_From_DspSokt += InP.ctl
            End Select
        Catch ex As Exception
            MsgBox(ex.Message + " DspSten_Get_From_DspSokt", vbOKOnly)
        End Try
    End Function

    ''' <summary>
    ''' Copies each row of BSource into a Point3D, and which fields are read depends on DataPat. The
    ''' result is Nothing when BSource is Nothing or when any exception reaches the outer handler,
    ''' which also shows a message.
    ''' </summary>
    Public Function BSource_to_xyz(ByRef BSource As BindingSource, ByVal DataPat As 初期設定.LineCal) As 初期設定.Point3D()
        BSource_to_xyz = Nothing
        Dim lineitem As 路線計算部品.C_LineData
        Dim nextitem As 路線計算部品.C_LineData
        Dim Hdata_item As 路線計算部品.C_HData
        Dim Wdata_item As 路線計算部品.C_WData
        Dim Fdata_item As 路線計算部品.C_FreeStenData
        Dim ansitem As 路線計算部品.C_AnsData

        Dim B_Data As 路線計算部品.C_Brake
        Dim ope As 初期設定.Operation
        If BSource Is Nothing Then Exit Function
        Dim Pix As Integer, WkXYZ() As 初期設定.Point3D
        Dim Inm As Integer
        Try
            BSource_to_xyz = Nothing
            ' The array is first sized to the row count. Pix counts the slots actually filled,
            ' because rows with a blank key are skipped, and the spare slots are trimmed at the
            ' end.
            WkXYZ = New 初期設定.Point3D(BSource.Count - 1) {}
            Pix = 0
            Select Case DataPat
                Case 初期設定.LineCal.線形
                    For Inm = 0 To BSource.Count - 1
                        lineitem = BSource.Item(Inm)
                        If Not lineitem.IP点名 Is Nothing Then
                            If Not lineitem.IP点名 = "" Then
                                Try
                                    ' When StenLen_Get does not report NG for an IP name, the name
                                    ' is given the AddChr prefix and AddChrFlg is set. Exceptions
                                    ' from this check are ignored so that the row is still loaded.
                                    StenLen_Get(lineitem.IP点名, 1.0, 初期設定.Operation.ALL, ope)
                                    If ope <> 初期設定.Operation.NG Then
                                        lineitem.IP点名 = 初期設定.AddChr & lineitem.IP点名
                                        初期設定.AddChrFlg = True
                                    End If
                                Catch ex As Exception

                                End Try
                                With WkXYZ(Pix)
                                    .sten = lineitem.IP点名
                                    .ctl = lineitem.IP点名
                                    .x = lineitem.x
                                    .y = lineitem.y
                                    ' Vec -999 marks the point as a straight start, which is how
                                    ' Get_Poi_Case will classify it.
                                    .Vec = -999
                                    .Line_New(初期設定.定数.ONN)
                                    ' Data(0) holds the radius and Data(1)/Data(2) the entry and
                                    ' exit clothoid parameters; a "*" in either text means that
                                    ' value is to be derived.
                                    .Data(0) = lineitem.R
                                    ' Three cases: neither side starred (both parsed, and a parse
                                    ' failure zeroes both values and the row texts); both starred
                                    ' (both zeroed); exactly one starred (derived from the
                                    ' neighbouring IPs below).
                                    If Not lineitem.入側A.Contains("*") AndAlso Not lineitem.出側A.Contains("*") Then
                                        Try
                                            .Data(1) = Double.Parse(lineitem.入側A)
                                            .Data(2) = Double.Parse(lineitem.出側A)
                                        Catch ex As Exception
                                            .Data(1) = 0
                                            .Data(2) = 0

                                            lineitem.入側A = CStr(0)
                                            lineitem.出側A = CStr(0)
                                        End Try
                                    ElseIf lineitem.入側A.Contains("*") AndAlso lineitem.出側A.Contains("*") Then
                                        .Data(1) = 0
                                        .Data(2) = 0
                                        lineitem.入側A = CStr(0)
                                        lineitem.出側A = CStr(0)
                                    Else
                                        ' Exactly one side is starred here. C_Calc_Center receives
                                        ' the previous IP, this IP and the next IP, and its
                                        ' TotalClothoidA gives the missing parameter.
                                        Dim clocal As New ClothoidHelpers.C_Calc_Center(初期設定.CloPric)   '接線承知

                                        Dim St() As 初期設定.Point3D
                                        ReDim St(2)
                                        If lineitem.入側A Is Nothing = False AndAlso lineitem.入側A.Contains("*") Then   '入側繰出し長指定 → 接長設定が出力値 + 繰り長設定は入力
                                            ' The first and last rows have no neighbour on one
                                            ' side, so the starred entry value becomes 0. A
                                            ' Double.Parse failure here is not caught locally and
                                            ' so makes the whole function return Nothing.
                                            If Inm = 0 OrElse Inm = BSource.Count - 1 Then
                                                .Data(1) = 0
                                                .Data(2) = Double.Parse(lineitem.出側A)

                                            Else
                                                ' For a starred entry side the three points are
                                                ' loaded in reverse (next IP in St(0), previous in
                                                ' St(2)), and the known exit value goes in as the
                                                ' given parameter.
                                                St(2) = WkXYZ(Pix - 1)                                'Set X,Y
                                                St(1) = WkXYZ(Pix)                                    'Set X,Y
                                                Try
                                                    ' The exit text is assigned to a Double through VB's
                                                    ' implicit conversion; text that will not convert
                                                    ' lands in the Catch below.
                                                    St(1).Data(1) = lineitem.出側A
                                                    nextitem = BSource(Inm + 1)
                                                    St(0).x = nextitem.x
                                                    St(0).y = nextitem.y
                                                    clocal.InputCurve = St
                                                    .Data(1) = clocal.TotalClothoidA
                                                    .Data(2) = Double.Parse(lineitem.出側A)
                                                    ' The derived value is rounded to HMenKeta digits
                                                    ' and written back as "*(value)" both to the row and
                                                    ' to NSok(1), so the display shows it as a computed
                                                    ' value.
                                                    Dim buff As String = "*(" + System.Math.Round(.Data(1), 初期設定.HMenKeta, MidpointRounding.AwayFromZero).ToString + ")"
                                                    lineitem.入側A = buff
                                                    .NSok(1) = buff
                                                Catch ex As Exception
                                                    .Data(1) = 0
                                                    .Data(2) = 0
                                                    lineitem.入側A = CStr(0)
                                                    lineitem.出側A = CStr(0)
                                                End Try
                                            End If
                                        Else
                                            ' The exit side is the starred one here; at the first
                                            ' or last row it becomes 0 and the entry value is
                                            ' parsed directly.
                                            If Inm = 0 OrElse Inm = BSource.Count - 1 Then
                                                .Data(1) = Double.Parse(lineitem.入側A)
                                                .Data(2) = 0
                                            Else
                                                ' Points are in forward order (previous, this, next)
                                                ' and the known entry value is the given parameter;
                                                ' TotalClothoidA then becomes the exit parameter.
                                                St(0) = WkXYZ(Pix - 1)                                'Set X,Y
                                                St(1) = WkXYZ(Pix)                                    'Set X,Y
                                                Try
                                                    St(1).Data(1) = lineitem.入側A
                                                    nextitem = BSource(Inm + 1)
                                                    St(2).x = nextitem.x
                                                    St(2).y = nextitem.y
                                                    clocal.InputCurve = St
                                                    .Data(1) = Double.Parse(lineitem.入側A)
                                                    .Data(2) = clocal.TotalClothoidA
                                                    Dim buff As String = "*(" + System.Math.Round(.Data(2), 初期設定.HMenKeta, MidpointRounding.AwayFromZero).ToString + ")"
                                                    lineitem.出側A = buff
                                                    .NSok(2) = buff
                                                Catch ex As Exception
                                                    .Data(1) = 0
                                                    .Data(2) = 0
                                                    lineitem.入側A = CStr(0)
                                                    lineitem.出側A = CStr(0)
                                                End Try

                                            End If
                                        End If
                                    End If
                                End With
                                Pix += 1
                            End If
                        End If
                    Next
                ' Profile rows: station name, elevation in z and the vertical-curve value in Vec.
                Case 初期設定.LineCal.標高
                    For Inm = 0 To BSource.Count - 1
                        Hdata_item = BSource.Item(Inm)
                        If Not Hdata_item.測点 Is Nothing Then
                            If Hdata_item.測点 <> "" Then
                                With WkXYZ(Pix)
                                    .sten = Hdata_item.測点
                                    .z = Hdata_item.標高
                                    .Vec = Hdata_item.ﾊﾞｰﾁｶﾙ
                                    .Line_New(初期設定.定数.ONN)
                                End With
                                Pix += 1
                            End If
                        End If
                    Next
                ' Width rows are packed into NSok(0) as "left width,left slope,right width,right
                ' slope".
                Case 初期設定.LineCal.幅員
                    For Inm = 0 To BSource.Count - 1
                        Wdata_item = BSource.Item(Inm)
                        If Not Wdata_item.測点 Is Nothing Then
                            If Wdata_item.測点 <> "" Then
                                With WkXYZ(Pix)
                                    .sten = Wdata_item.測点
                                    .Line_New(初期設定.定数.ONN)
                                    .NSok(0) = (Wdata_item.左幅員 & "," & Wdata_item.左勾配 & "," & Wdata_item.右幅員 & "," & Wdata_item.右勾配)
                                End With
                                Pix += 1
                            End If
                        End If
                    Next
                ' Free rows pack six comma-separated fields into NSok(0): left width, left height
                ' pattern and left offset height, then the same three for the right side.
                Case 初期設定.LineCal.任意
                    For Inm = 0 To BSource.Count - 1
                        Fdata_item = BSource.Item(Inm)
                        If Not Fdata_item.測点 Is Nothing Then
                            If Fdata_item.測点 <> "" Then
                                With WkXYZ(Pix)
                                    .sten = Fdata_item.測点
                                    .Line_New(初期設定.定数.ONN)
                                    .NSok(0) = Fdata_item.左幅 & "," & Fdata_item.左高ﾊﾟﾀｰﾝ.ToString & "," & Fdata_item.左ｵﾌｾｯﾄ高.ToString & "," & Fdata_item.右幅 & "," & Fdata_item.右高ﾊﾟﾀｰﾝ.ToString & "," & Fdata_item.右ｵﾌｾｯﾄ高.ToString
                                End With
                                Pix += 1
                            End If
                        End If
                    Next
                ' Result rows are never skipped and are written at index Inm, so Pix stays 0 and
                ' the array keeps its full row count.
                Case 初期設定.LineCal.結果
                    For Inm = 0 To BSource.Count - 1
                        ansitem = BSource.Item(Inm)

                        With WkXYZ(Inm)
                            .sten = ansitem.測点
                            .ctl = ansitem.備考
                            .x = ansitem.x
                            .y = ansitem.y
                            .z = ansitem.z
                            .Line_New(初期設定.定数.ONN)
                        End With
                    Next
                ' Break rows put the distance between stations in x.
                Case 初期設定.LineCal.ﾌﾞﾚｰｷ
                    For Inm = 0 To BSource.Count - 1
                        B_Data = BSource.Item(Inm)
                        If Not B_Data.No測点 Is Nothing Then
                            If B_Data.No測点 <> "" Then
                                With WkXYZ(Pix)
                                    .sten = B_Data.No測点
                                    .x = B_Data.測点間距離
                                    .Line_New(初期設定.定数.ONN)
                                    Pix += 1
                                End With
                            End If
                        End If
                    Next
            End Select
            ' Trimming happens only when something was counted, so with Pix = 0 the full-length
            ' array is returned (an empty array when there were no rows).
            If Pix > 0 Then
                ReDim Preserve WkXYZ(Pix - 1)
            End If
            BSource_to_xyz = WkXYZ
            Exit Function

        Catch ex As Exception
            BSource_to_xyz = Nothing
            MsgBox(ex.Message + " BSource_to_xyz", vbOKOnly)
        End Try

    End Function

    ''' <summary>
    ''' Produces a point on a straight segment at distance Callen past InData(Idx - 1), heading
    ''' towards InData(Idx).
    ''' </summary>
    Private Function CalcLeftPoint(ByVal LineP() As 初期設定.Point3D, ByVal InData() As 初期設定.Point3D, ByVal Idx As Integer, ByVal Callen As Double, ByVal StenLen As Double) As 初期設定.Point3D
        CalcLeftPoint = Nothing
        Try
            Dim buff As 初期設定.Point3D
            Dim buff2 As 初期設定.Point3D

            ' The segment angle and the offset (Callen, 0, 0) are passed to cal_Zrote together
            ' with the segment's start point to place the new point.
            Dim LZrote As Double = cal_ang(InData(Idx - 1), InData(Idx))
            buff2.DtSet(Callen, 0, 0)
            buff = cal_Zrote(InData(Idx - 1), buff2, LZrote)

            buff.r = 0
            buff.Line_New(初期設定.定数.ONN)
            buff.ctl = ""
            buff.ctrl1 = 0
            buff.ctrl2 = 0
            ' Data(3) keeps the distance from the element start, matching the element-length field
            ' that Line_Cal_From_StenL adds up.
            buff.Data(3) = Callen
            ' The station comes from the total length: start Sokt(0) × StenLen + Sokt(1) + Callen.
            ' For example, with StenLen 20, a start at {3, 5} and Callen 12 the total is 77, and
            ' elements 0 and 1 of the LenSten_Get_Double result become Sokt.
            buff.Sokt(0) = LenSten_Get_Double(InData(Idx - 1).Sokt(0) * StenLen + InData(Idx - 1).Sokt(1) + Callen, StenLen)(0)
            buff.Sokt(1) = LenSten_Get_Double(InData(Idx - 1).Sokt(0) * StenLen + InData(Idx - 1).Sokt(1) + Callen, StenLen)(1)
            ' Marked as a straight start so that Get_Poi_Case classifies the point as L.
            buff.Vec = -999
            ' Data(0) is set to the segment direction turned by a quarter turn.
            buff.Data(0) = cal_ang(InData(Idx - 1), InData(Idx)) + Math.PI / 2
            CalcLeftPoint = buff
            Exit Function
        Catch ex As Exception
            MsgBox(ex.Message + " LCal_L", vbOKOnly)
        End Try
    End Function

    ''' <summary>
    ''' Produces a point on a circular arc at arc length Callen from InData(Idx - 1). Data(0) of the
    ''' start point is the radius and Vec is the direction used to reach the centre.
    ''' </summary>
    Private Function CalcRightPoint(ByVal LineP() As 初期設定.Point3D, ByVal InData() As 初期設定.Point3D, ByVal Idx As Integer, ByVal Callen As Double, ByVal StenLen As Double) As 初期設定.Point3D
        CalcRightPoint = Nothing
        Try
            Dim Mainxyz As New 初期設定.Point3D
            Dim loca As 初期設定.Point3D

            Dim StartP As 初期設定.Point3D
            ' When the previous point is a straight-start marker (Vec -999), its arc data is taken
            ' from InData(Idx) instead.
            If InData(Idx - 1).Vec = -999 Then
                StartP = InData(Idx)

            Else
                StartP = InData(Idx - 1)
            End If
            StartP.NSok = Nothing
            Dim Attr As 初期設定.定数 = StartP.ctrl0
            ' The centre is found by passing (radius, 0, 0) and StartP.Vec to cal_Zrote.
            Mainxyz.DtSet(StartP.Data(0), 0, 0)
            loca = cal_Zrote(StartP, Mainxyz, StartP.Vec)

            ' Arc length divided by radius gives the swept angle in radians; for example R = 100
            ' and Callen = 15 give 0.15. The two candidate points lie that angle either way from
            ' the arc start, as seen from the centre.
            Dim C_Ang As Double = Callen / StartP.Data(0)
            Dim buff(1) As 初期設定.Point3D
            Dim LAng As Double = cal_ang(loca, InData(Idx - 1))
            buff(0) = cal_Zrote(loca, Mainxyz, LAng + C_Ang)
            buff(1) = cal_Zrote(loca, Mainxyz, LAng - C_Ang)
            Dim LGzrote As Double = cal_ang(InData(Idx - 1), InData(Idx))
            ' Cal_Zzrte is used as a side test against the segment from InData(Idx - 1) to
            ' InData(Idx), based on the sign of y. The chosen candidate is the one whose side
            ' differs from the centre's; when buff(0) shares the centre's side, buff(1) is taken.
            If (Cal_Zzrte(InData(Idx - 1), loca, LGzrote).y >= 0) Then
                If Cal_Zzrte(InData(Idx - 1), buff(0), LGzrote).y >= 0 Then
                    CalcRightPoint = buff(1)
                Else
                    CalcRightPoint = buff(0)
                End If
            Else
                If Cal_Zzrte(InData(Idx - 1), buff(0), LGzrote).y >= 0 Then
                    CalcRightPoint = buff(0)
                Else
                    CalcRightPoint = buff(1)
                End If
            End If
            CalcRightPoint.ctl = ""
            ' Vec of the result is the angle from this point to the centre.
            CalcRightPoint.Vec = cal_ang(CalcRightPoint, loca)
            CalcRightPoint.ctrl0 = StartP.ctrl0
            CalcRightPoint.ctrl1 = 0
            CalcRightPoint.ctrl2 = 0
            CalcRightPoint.r = 0
            CalcRightPoint.Line_New(初期設定.定数.ONN)
            CalcRightPoint.Data(3) = Callen
            ' The station comes from the running length, using the same sum as in CalcLeftPoint.
            CalcRightPoint.Sokt(0) = LenSten_Get_Double((InData(Idx - 1).Sokt(0) * StenLen + InData(Idx - 1).Sokt(1)) + Callen, StenLen)(0)
            CalcRightPoint.Sokt(1) = LenSten_Get_Double((InData(Idx - 1).Sokt(0) * StenLen + InData(Idx - 1).Sokt(1)) + Callen, StenLen)(1)
            Exit Function

        Catch ex As Exception
            MsgBox(ex.Message + " LCal_R", vbOKOnly)
        End Try

    End Function

    ''' <summary>
    ''' Produces a point on a clothoid at distance Callen. C_Calc_Center is given the neighbouring
    ''' points and the IP at LineP(ctrl1), and the first element of OtCtAddP is returned.
    ''' </summary>
    Private Function CalcCurvePoint(ByVal LineP() As 初期設定.Point3D, ByVal InData() As 初期設定.Point3D, ByVal Idx As Integer, ByVal Pat As 初期設定.定数, ByVal Callen As Double, ByVal StenLen As Double) As 初期設定.Point3D
        CalcCurvePoint = Nothing
        Try
            Dim Pix As Integer
            Dim PTData(2) As 初期設定.Point3D
            ' For 順転 the IP index comes from the current point, and the triple is previous, IP,
            ' next. Otherwise the index comes from the previous point, and the triple is previous,
            ' IP, current.
            If Pat = 初期設定.定数.順転 Then
                Pix = InData(Idx).ctrl1
                PTData(0) = InData(Idx - 1)
                PTData(1) = LineP(Pix)
                PTData(2) = InData(Idx + 1)
            Else
                Pix = InData(Idx - 1).ctrl1

                PTData(0) = InData(Idx - 1)
                PTData(1) = LineP(Pix)
                PTData(2) = InData(Idx)

            End If

            Dim LocaCloc As New ClothoidHelpers.C_Calc_Center(初期設定.CloPric, Pat, Callen)
            LocaCloc.InputCurve = PTData
            Dim buff() As 初期設定.Point3D = LocaCloc.OtCtAddP
            CalcCurvePoint = buff(0)

            CalcCurvePoint.ctrl1 = 0
            CalcCurvePoint.ctrl2 = 0
            CalcCurvePoint.r = 0
            CalcCurvePoint.Line_New(初期設定.定数.ONN)
            CalcCurvePoint.Sokt(0) = LenSten_Get_Double((InData(Idx - 1).Sokt(0) * StenLen + InData(Idx - 1).Sokt(1)) + Callen, StenLen)(0)
            CalcCurvePoint.Sokt(1) = LenSten_Get_Double((InData(Idx - 1).Sokt(0) * StenLen + InData(Idx - 1).Sokt(1)) + Callen, StenLen)(1)
            Exit Function

        Catch ex As Exception
            MsgBox(ex.Message + " LCal_C", vbOKOnly)
        End Try

    End Function

    ''' <summary>
    ''' Classifies a point for Line_Cal_From_StenL. Vec -999 gives L; with no radius, no entry
    ''' parameter gives L and an entry parameter gives Ka; with a radius, both parameters above zero
    ''' give Ke, otherwise R. Any exception gives NG.
    ''' </summary>
    Public Function Get_Poi_Case(ByVal Inxyz As 初期設定.Point3D) As 初期設定.LineCurveFlag
        Try
            If Inxyz.Vec = -999 Then Return 初期設定.LineCurveFlag.L  '直線部分先頭
            If Inxyz.Data(0) = 0 Then
                If Inxyz.Data(1) = 0 Then
                    Get_Poi_Case = 初期設定.LineCurveFlag.L
                Else
                    Get_Poi_Case = 初期設定.LineCurveFlag.Ka
                End If
            Else
                ' Example: radius 200 with parameters 80 and 0 gives R, while 80 and 60 gives Ke.
                If Inxyz.Data(1) > 0 And Inxyz.Data(2) > 0 Then
                    Get_Poi_Case = 初期設定.LineCurveFlag.Ke
                Else
                    Get_Poi_Case = 初期設定.LineCurveFlag.R
                End If
            End If
            Exit Function
        Catch ex As Exception
            Get_Poi_Case = 初期設定.LineCurveFlag.NG
            MsgBox(ex.Message + " Get_Poi_Case", vbOKOnly)
        End Try


    End Function

    ''' <summary>
    ''' Walks the elements of InData in order, adding their Data(3) lengths. It inserts a generated
    ''' point at each station whose distance falls inside an element, and appends each input point
    ''' after the stations before it. The result is Nothing when InData is Nothing or the capacity
    ''' estimate is 0.
    ''' </summary>
    Public Function Line_Cal_From_StenL(ByVal LineP() As 初期設定.Point3D, ByVal InData() As 初期設定.Point3D, ByVal StenLen As Double, ByVal BKSok() As 初期設定.Point3D) As 初期設定.Point3D()
        Line_Cal_From_StenL = Nothing
        If InData Is Nothing Then Exit Function
        ' The last element's cmd text is parsed as the total alignment length.
        Dim Max As Double = Double.Parse(InData(InData.Length - 1).cmd)
        ' Initial capacity: two slots per IP plus two per station interval. For example, 5 IPs,
        ' length 1000 and StenLen 20 give 10 + 100 = 110.
        Dim DataMax As Integer = LineP.Length * 2 + Max / StenLen * 2
        If DataMax = 0 Then Exit Function
        Try
            Dim Endix As Integer = InData.Length - 1
            Dim SokLen As Double = System.Math.Round(PtenLen_Get(InData(0), StenLen, 初期設定.Operation.ALL), 初期設定.HMenKeta, MidpointRounding.AwayFromZero)
            Dim CalLen As Double = SokLen  '計算上の側点距離
            Dim LCase As 初期設定.LineCurveFlag
            Dim LenSok As Double
            ' DspSok is the station number of the next point to generate, one past the first
            ' point's number.
            Dim DspSok As Integer = InData(0).DsPSokt(0)

            DspSok += 1
            ' Tsoklen is the running-length target of that next station: the start length, plus
            ' the interval that Get_Brake_Len gives for it, minus the first point's plus offset.
            ' For example 65 + 20 - 5 = 80.
            Dim Tsoklen As Double = SokLen + System.Math.Round(Get_Brake_Len(DspSok, BKSok, StenLen) - InData(0).DsPSokt(1), 初期設定.HMenKeta, MidpointRounding.AwayFromZero)
            Dim Cix As Integer = 0
            Dim buff() As 初期設定.Point3D
            ReDim buff(DataMax)
            buff(0) = InData(0)
            ' A first point with no plus offset lies on a station and is flagged as one.
            If buff(0).Sokt(1) = 0 Then
                Para_Set(buff(0), 初期設定.LineCurveFlag.No測点, 0)
            End If
            Cix += 1
            For Inm As Integer = 1 To Endix
                ' Keeps at least 10 free slots before each element is processed.
                If buff.Length - Cix < 10 Then
                    ReDim Preserve buff(buff.Length + 10)
                End If
                ' CalLen becomes the running length at the end of element Inm, while SokLen still
                ' holds its start.
                CalLen += InData(Inm).Data(3)
                ' Every station target strictly below the element end is generated inside this
                ' element. A target equal to CalLen is left to the element-end check below.
                Do While Tsoklen < CalLen
                    ' LenSok is the distance from the element start, which is the Callen passed to
                    ' the point calculators.
                    LenSok = Tsoklen - SokLen
                    ' The element's own kind, combined with the kind of the element before it,
                    ' decides whether the point lies on a straight, an arc or a clothoid, and for
                    ' a clothoid which direction is used.
                    LCase = Get_Poi_Case(InData(Inm))
                    Select Case LCase
                        Case 初期設定.LineCurveFlag.L
                            Select Case Get_Poi_Case(InData(Inm - 1))
                                Case 初期設定.LineCurveFlag.L
                                    buff(Cix) = CalcLeftPoint(LineP, InData, Inm, LenSok, StenLen)
                                Case 初期設定.LineCurveFlag.Ka
                                    buff(Cix) = CalcLeftPoint(LineP, InData, Inm, LenSok, StenLen)
                                Case 初期設定.LineCurveFlag.R
                                    buff(Cix) = CalcRightPoint(LineP, InData, Inm, LenSok, StenLen)
                                Case 初期設定.LineCurveFlag.Ke
                            End Select
                        Case 初期設定.LineCurveFlag.R
                            buff(Cix) = CalcRightPoint(LineP, InData, Inm, LenSok, StenLen)
                        Case 初期設定.LineCurveFlag.Ka
                            Select Case Get_Poi_Case(InData(Inm - 1))
                                Case 初期設定.LineCurveFlag.L
                                    buff(Cix) = CalcLeftPoint(LineP, InData, Inm, LenSok, StenLen)
                                Case 初期設定.LineCurveFlag.Ka
                                    buff(Cix) = CalcLeftPoint(LineP, InData, Inm, LenSok, StenLen)
                                Case 初期設定.LineCurveFlag.R
                                    buff(Cix) = CalcRightPoint(LineP, InData, Inm, LenSok, StenLen)
                                Case 初期設定.LineCurveFlag.Ke
                                    buff(Cix) = CalcCurvePoint(LineP, InData, Inm, 初期設定.定数.逆転, LenSok, StenLen)
                            End Select
                        Case 初期設定.LineCurveFlag.Ke
                            Select Case Get_Poi_Case(InData(Inm - 1))
                                Case 初期設定.LineCurveFlag.L
                                    buff(Cix) = CalcCurvePoint(LineP, InData, Inm, 初期設定.定数.逆転, LenSok, StenLen)
                                Case 初期設定.LineCurveFlag.Ka
                                    buff(Cix) = CalcCurvePoint(LineP, InData, Inm, 初期設定.定数.順転, LenSok, StenLen)
                                Case 初期設定.LineCurveFlag.R
                                    buff(Cix) = CalcRightPoint(LineP, InData, Inm, LenSok, StenLen)
                                Case 初期設定.LineCurveFlag.Ke
                                    buff(Cix) = CalcCurvePoint(LineP, InData, Inm, 初期設定.定数.逆転, LenSok, StenLen)
                            End Select
                        Case 初期設定.LineCurveFlag.NG
                    End Select

                    ' Each generated point is flagged as a station and stamped with its display
                    ' station number and a zero offset.
                    Para_Set(buff(Cix), 初期設定.LineCurveFlag.No測点, 0)
                    If buff(Cix).ctl = Nothing Then
                        buff(Cix).ctrl1 = 0
                    End If
                    buff(Cix).DsPSokt(0) = DspSok
                    buff(Cix).DsPSokt(1) = 0
                    DspSok += 1
                    ' The next target moves forward by the interval Get_Brake_Len gives for the
                    ' next station number, so intervals can differ from StenLen where BKSok
                    ' defines them.
                    Tsoklen += Get_Brake_Len(DspSok, BKSok, StenLen)
                    Cix += 1
                Loop
                ' The input point is appended after the stations that fall inside its element.
                buff(Cix) = InData(Inm)
                ' When the element end lies within 100 × 精度 of the pending station target, the
                ' input point itself is flagged as a station.
                If Math.Abs(CalLen - Tsoklen) < 初期設定.CadParameters.精度 * 100 Then
                    Para_Set(buff(Cix), 初期設定.LineCurveFlag.No測点, 0)
                End If

                ' The next element measures its station distances from this element's end.
                SokLen = CalLen
                Cix += 1
            Next

            ' Cuts the buffer down to the number of points actually written.
            ReDim Preserve buff(Cix - 1)
            Return buff
        Catch ex As Exception
            MsgBox(ex.Message + " Line_Cal_From_StenL", vbOKOnly)
        End Try

    End Function

End Module
