''' <summary>
''' Shared helpers for the coordinate work: building and copying Point3D and spacsv records,
''' converting between sheet coordinates and CAD DPoint positions, plane geometry such as distances,
''' quadrant-based angles, rotations and intersections, and a few string parsers. Both conversion
''' directions, cdget_xldat and DPoint_CVT, go through Sft_Set_Chk, which returns the dx/dy offset
''' and also writes the shared X倍率/Y倍率 scales, so it has to run before any scaling. In local mode
''' (OperationHelpMenu = -1 with PricChk False) they also rotate about the SftLocal(0)(0) origin.
''' CalcAngleXZ/YZ/XY and cal_ang get a quadrant code from cal_pmcase and use it to turn Atan into
''' an angle from 0 to 2π. Rotations come in pairs: Cal_Xxrte, RotateAboutYBack and Cal_Zzrte
''' subtract an origin and turn by -q, while cal_Xrote, cal_Yrote and cal_Zrote turn by q and add
''' the origin back, so each pair undoes the other.
''' </summary>
Module 関数
    ''座標を求めるときに、１Pが確定している時(発生点のセット)
    Public Function GetXYZ_GetP(ByVal H_GetPoi As 初期設定.Point3D()(), ByVal NewSten As String,
                                ByVal Id As Integer, ByVal TextZ As String, ByVal CbId As Integer) As 初期設定.spacsv
        ' Takes x and y from the already chosen point H_GetPoi(Id)(CbId), gives it the name
        ' NewSten and parses z from TextZ with Double.Parse, which follows the current culture. A
        ' bad index or unparsable text ends in the message box instead of an exception.
        GetXYZ_GetP = Nothing
        Try
            GetXYZ_GetP.sten = NewSten : GetXYZ_GetP.x = H_GetPoi(Id)(CbId).x : GetXYZ_GetP.y = H_GetPoi(Id)(CbId).y
            GetXYZ_GetP.z = Double.Parse(TextZ)
        Catch ex As Exception
            MsgBox(ex.Message + " GetXYZ_GetP")
        End Try
    End Function

    ''チャンネル数の文字列を作成する関数
    '' --------------------------------------------------------------
    '' 機能      : 小数点の文字列を設定します。
    '' 返り値    : 文字列を戻します。
    '' 機能説明  :
    '' 備考      :
    Public Function MakeFormatPattern(ByVal a As Integer) As String
        ' Builds a numeric format string. A value of 0 gives "0". Otherwise "0." is padded with a
        ' - 1 '#' characters and closed with a required '0', so a = 1 gives "0.0" and a = 3 gives
        ' "0.##0". A negative a makes PadRight throw, which lands in ErrHand and returns Nothing.
        On Error GoTo ErrHand
        If a = 0 Then : Return "0"
        Else
            Dim buf As String = "0."
            Return buf.PadRight(a - 1 + buf.Length, "#"c) + "0"
        End If
' Reached only through an error, since both branches above return.
ErrHand:
        MsgBox("Erro Make_000(関数)") : Exit Function
    End Function

    ''座標系により、XとYをチェンジする
    '' --------------------------------------------------------------
    '' 機能      : 座標系により、XとYをチェンジする
    '' 返り値    : 座標を戻します。
    '' 機能説明  :
    '' 備考      :
    Public Function SwapXY(ByVal dxyz As 初期設定.Point3D, ByVal CZ As Integer) As 初期設定.Point3D
        ' Only coordinate system 2 exchanges x and y; any other CZ value returns the point as
        ' given. DPoint_CVT reverses the same exchange with its own inline swap.
        SwapXY = dxyz : If CZ = 2 Then
            SwapXY.x = dxyz.y
            SwapXY.y = dxyz.x
        End If
    End Function

    ''座標(XYZ)のデータを転記（厳密には違う）
    '' --------------------------------------------------------------
    '' 機能      : SPAのデータをXYZに転記
    '' 返り値    : 座標を戻します。
    '' 機能説明  :
    '' 備考      :
    Public Function ToPoint3D(ByVal Spa As 初期設定.spacsv) As 初期設定.Point3D

        ' Copies only the name and x, y, z. ctrl0 is set to 0 and every other Point3D field keeps
        ' its default.
        ToPoint3D = New 初期設定.Point3D() With {.sten = Spa.sten, .x = Spa.x, .y = Spa.y, .z = Spa.z, .ctrl0 = 0}

    End Function

    ''座標(XYZ)のデータを転記（厳密には違う）
    '' --------------------------------------------------------------
    '' 機能      : 制御点のデータをXYZに転記
    '' 返り値    : 座標を戻します。
    '' 機能説明  :
    '' 備考      :
    Public Function ControlToPoint3D(ByVal Ctl As 初期設定.ControlPoint) As 初期設定.Point3D

        ' Same transfer from a control point, but here ctl is the field set to 0. cdget_xldat and
        ' DPoint_CVT use it to turn SftLocal(0)(0) into the rotation origin.
        ControlToPoint3D = New 初期設定.Point3D() With {.sten = Ctl.sten, .x = Ctl.x, .y = Ctl.y, .z = Ctl.z, .ctl = 0}

    End Function

    ''座標(XYZ)のデータを転記（厳密には違う）
    '' --------------------------------------------------------------
    '' 機能      : XYZのデータをSPAに転記
    '' 返り値    : SPAのデータを戻します。
    '' 機能説明  :
    '' 備考      :
    Public Function ToSpatialPoint(ByVal XYZDt As 初期設定.Point3D) As 初期設定.spacsv
        ' Reverse of ToPoint3D: only the name and x, y, z are carried over, so cmd, r, ctl and the
        ' other Point3D fields are dropped.
        Dim XData As 初期設定.spacsv
        XData.sten = XYZDt.sten : XData.x = XYZDt.x : XData.y = XYZDt.y
        XData.z = XYZDt.z : Return XData
    End Function

    ''座標(XYZ)のクリア
    '' --------------------------------------------------------------
    '' 機能      : XYZのデータをクリア
    '' 返り値    : なし
    '' 機能説明  :
    '' 備考      :
    Public Sub XYZ_Clear(ByRef XYZ_P As 初期設定.Point3D(), ByVal Index As Integer)

        ' Resets every field of element Index to empty, zero or Nothing. An Index outside the
        ' array raises an error that this Sub does not handle, so it reaches the caller's handler,
        ' as in H_GP_Clear.
        With XYZ_P(Index)
            .sten = "" : .x = 0.0 : .y = 0.0 : .z = 0.0
            .cmd = "" : .r = 0.0 : .ctl = "" : .ctrl0 = 0
            .ctrl1 = 0 : .ctrl2 = 0 : .ctrl3 = 0 : .Vec = 0.0 : .Data = Nothing
        End With

    End Sub

    '座標(XYZ)のコピー関数
    '' --------------------------------------------------------------
    '' 機能      : 座標(XYZ)をコピーする関数
    '' 返り値    : なし
    '' 機能説明  : なし
    '' 備考      :
    Public Function XYZ_Copy(ByVal inXYZ As 初期設定.Point3D) As 初期設定.Point3D

        ' Builds a fresh Point3D, runs Line_New(ONN) on it, then copies each field across. Any
        ' failure outside the Data copy shows a message and returns Nothing.
        XYZ_Copy = Nothing
        Try
            Dim outXYZ As New 初期設定.Point3D : outXYZ.Line_New(初期設定.定数.ONN)
            outXYZ.sten = inXYZ.sten : outXYZ.x = inXYZ.x
            outXYZ.y = inXYZ.y : outXYZ.z = inXYZ.z
            outXYZ.cmd = inXYZ.cmd : outXYZ.r = inXYZ.r : outXYZ.Vec = inXYZ.Vec
            outXYZ.ctl = inXYZ.ctl
            outXYZ.ctrl0 = inXYZ.ctrl0 : outXYZ.ctrl1 = inXYZ.ctrl1
            outXYZ.ctrl2 = inXYZ.ctrl2 : outXYZ.ctrl3 = inXYZ.ctrl3
            ' Data has its own Try, so a failing assignment only leaves Data as Nothing and the
            ' rest of the copy is still returned.
            Try : outXYZ.Data = inXYZ.Data : Catch ex As Exception : outXYZ.Data = Nothing : End Try
            Return outXYZ
        Catch ex As Exception
            MsgBox(ex.Message + " XYX_Copy")
        End Try

    End Function

    ''座標(XYZ)の使用する項目のコピー関数
    '' --------------------------------------------------------------
    '' 機能      : 
    '' 返り値    : なし
    '' 機能説明  : なし
    '' 備考      :
    'sxyz:'senの.X.Y㎜ 'xyzr:'.x.y.z.rad
    Public Sub XYZ_Parts_Copy(ByVal inXYZ As 初期設定.Point3D, ByRef outXYZ As 初期設定.Point3D, ByVal [PAT] As String)

        ' PAT chooses the one extra field copied besides x, y, z: "sxyz" adds the name, "xyzr"
        ' adds r, and any other value copies just the three coordinates. Fields of outXYZ not
        ' named here keep their previous values.
        Dim TmpXYZ As New 初期設定.Point3D
        Select Case [PAT]
            Case "sxyz" : TmpXYZ.sten = inXYZ.sten : outXYZ.sten = TmpXYZ.sten
            Case "xyzr" : TmpXYZ.r = inXYZ.r : outXYZ.r = TmpXYZ.r
        End Select
        TmpXYZ.x = inXYZ.x : TmpXYZ.y = inXYZ.y : TmpXYZ.z = inXYZ.z
        outXYZ.x = TmpXYZ.x : outXYZ.y = TmpXYZ.y : outXYZ.z = TmpXYZ.z

    End Sub

    ''座標(XYZ)の初期化(構者データも)
    '' --------------------------------------------------------------
    '' 機能      : XYZのデータをクリアー
    '' 返り値    : なし
    '' 機能説明  :
    '' 備考      : 10/26
    Public Sub H_GP_Clear(ByRef H_GP As 初期設定.Point3D()(), ByVal IndexStr As String)

        ' IndexStr is a comma-separated list of outer indexes; "0,2" clears every point in H_GP(0)
        ' and then every point in H_GP(2). A token that Integer.Parse rejects, or an index out of
        ' range, jumps to ErrHand, and arrays cleared before that point stay cleared.
        Dim i As Integer : Dim u As Integer
        On Error GoTo ErrHand
        Dim IndexCnt() As String = IndexStr.Split(",")
        For i = 0 To IndexCnt.Length - 1
            For u = 0 To H_GP(Integer.Parse(IndexCnt(i))).Length - 1
                XYZ_Clear(H_GP(Integer.Parse(IndexCnt(i))), u)
            Next u
        Next i : Exit Sub
ErrHand:
        MsgBox("Error H_GP_Clear(関数)")
    End Sub

    ''cadのポイントから座標データ(XYZ)ーExcelへ転送(cdget_xldat系)
    '' --------------------------------------------------------------
    '' 機能      : cadのポイントから座標データ(XYZ)ーExcelへ転送
    '' 返り値    : なし
    '' 機能説明  :
    '' 備考      :
    Public Function cdget_xldat(ByVal cdget As zwDrawCAD.DPoint, ByVal ShtIdx As Integer) As 初期設定.spacsv
        ' Converts a CAD point back to sheet coordinates, the inverse of DPoint_CVT. Sft_Set_Chk
        ' must run first because it sets both the dx/dy offsets and the X倍率/Y倍率 scales used on the
        ' next two lines. Example: cdget.x = 5000, 単位 = 10, dx = 100 and X倍率 = 2 give (500 - 100)
        ' / 2 = 200.
        On Error GoTo ErrHand
        Dim xlDt As New 初期設定.Point3D : Dim dx As Double : Dim dy As Double
        Call Sft_Set_Chk(dx, dy, ShtIdx)
        xlDt.x = (cdget.x / 初期設定.CadParameters.単位 - dx) / 初期設定.CadParameters.X倍率
        xlDt.y = (cdget.y / 初期設定.CadParameters.単位 - dy) / 初期設定.CadParameters.Y倍率
        ' In local mode the point is rotated about the origin SftLocal(0)(0), which is first
        ' swapped to the current axis order. Cal_Zzrte turns by minus its q, so passing
        ' -SftLocal(0)(1).z turns by +z radians. DPoint_CVT passes +z for the opposite turn.
        If (初期設定.OperationHelpMenu = -1 And 初期設定.CadParameters.PricChk = False) Then
            xlDt = cal_add(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), 初期設定.CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), 初期設定.CadParameters.座標系),
                                    xlDt, (-1.0 * 初期設定.SftLocal(0)(1).z)))
        End If
        ' The swap comes after the rotation here and before it in DPoint_CVT, so the two
        ' conversions undo each other step by step.
        xlDt = SwapXY(xlDt, 初期設定.CadParameters.座標系)
        ' The name is left empty and z comes out 0, because the local-mode turn subtracts the
        ' origin's z and then adds it back.
        cdget_xldat = Nothing : cdget_xldat.sten = "" : cdget_xldat.x = xlDt.x
        cdget_xldat.y = xlDt.y : cdget_xldat.z = xlDt.z : Exit Function
ErrHand:
        MsgBox("Error cdget_xldat(関数)") : Exit Function
    End Function

    ''座標(XYZ)データをcadのポイントへ転送(XLD_cdj系)
    '' --------------------------------------------------------------
    '' 機能      : 座標(XYZ)データをcadのポイントへ転送
    '' 返り値    : 
    '' 機能説明  : 
    '' 備考      : 
    Public Function DPoint_CVT(ByVal chgxldata As 初期設定.spacsv, ByVal ShtIdx As Integer) As zwDrawCAD.DPoint

        ' Turns a sheet coordinate into a CAD DPoint, with the steps in the reverse order of
        ' cdget_xldat: axis swap for 座標系 = 2, local-mode rotation, then scale, offset and unit.
        ' Example with 単位 = 10, dx = 100 and X倍率 = 2: x = 200 becomes (200 × 2 + 100) × 10 = 5000,
        ' which cdget_xldat maps back to 200 under the same settings.
        On Error GoTo ErrHand : Dim PP As zwDrawCAD.DPoint : Dim dx As Double : Dim dy As Double
        If 初期設定.CadParameters.座標系 = 2 Then : Dim buf As Double = chgxldata.x
            chgxldata.x = chgxldata.y : chgxldata.y = buf
        End If
        PP = New zwDrawCAD.DPointClass() : Dim cnvPP As New 初期設定.Point3D
        ' Runs after the swap but before the scaling below, since it writes X倍率 and Y倍率 as well as
        ' dx and dy.
        Call Sft_Set_Chk(dx, dy, ShtIdx)
        If (初期設定.OperationHelpMenu = -1 And 初期設定.CadParameters.PricChk = False) Then
            ' Only x and y enter the rotation, so cnvPP.z stays at its default. The turn by minus
            ' SftLocal(0)(1).z undoes the one in cdget_xldat.
            cnvPP.x = chgxldata.x : cnvPP.y = chgxldata.y
            cnvPP = cal_add(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), 初期設定.CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), 初期設定.CadParameters.座標系),
                                            cnvPP, (1.0 * 初期設定.SftLocal(0)(1).z)))
            chgxldata.x = cnvPP.x : chgxldata.y = cnvPP.y
        End If
        PP.x = (chgxldata.x * 初期設定.CadParameters.X倍率 + dx) * 初期設定.CadParameters.単位
        PP.y = (chgxldata.y * 初期設定.CadParameters.Y倍率 + dy) * 初期設定.CadParameters.単位
        Return PP

' The error path returns Nothing instead of a DPoint.
ErrHand:
        MsgBox("Error DPont_CVT(関数)") : Exit Function

    End Function

    ''ZEROＣKの処理
    '' --------------------------------------------------------------
    '' 機能      : ZEROＣKの処理
    '' 返り値    : なし
    '' 機能説明  :
    '' 備考      :
    Public Function cal_zero(ByVal l As Double) As Double
        ' Treats any value whose magnitude, taken as Sqrt(l*l), is below 精度 as exactly zero. With
        ' 精度 = 0.001, -0.0004 returns 0.0 and 0.002 is returned unchanged.
        Dim Tmpd As Double : Tmpd = Math.Sqrt(l * l)
        If Tmpd < 初期設定.CadParameters.精度 Then : cal_zero = 0.0
        Else : cal_zero = l
        End If
    End Function

    ''座標を反転して位置を入れ替える
    '' --------------------------------------------------------------
    '' 機能      : 座標を反転して位置を入れ替える-関数
    '' 返り値    : 
    '' 機能説明  : 
    '' 備考      : 
    Public Function Array_Turn(ByVal Inxyz As 初期設定.Point3D()) As 初期設定.Point3D()

        ' Returns the elements in reverse order, each passed through XYZ_Copy, so {A, B, C} gives
        ' copies of {C, B, A}. An empty input gives an empty array. Nothing raises inside the Try,
        ' shows the message and returns Nothing.
        Array_Turn = Nothing
        Try
            Dim TmpA(Inxyz.Length - 1) As 初期設定.Point3D
            For i As Integer = 0 To TmpA.Length - 1
                TmpA(i) = XYZ_Copy(Inxyz(TmpA.Length - 1 - i))
            Next i
            Return TmpA
        Catch ex As Exception
            MsgBox(ex.Message + " IP_Turn")
        End Try

    End Function

    '' --------------------------------------------------------------
    '' 機能      : 有効数字による数値の表現
    '' 返り値    : 有効数字による数値
    '' 機能説明  : 
    '' 備考      : 10/25
    Public Function RoundToDecimalPlaces(ByVal InNo As Double, ByVal S As Integer) As Double

        ' Rounds to S decimal places with halves going away from zero. The magnitude is scaled by
        ' 10^S and rounded, then the sign is restored and the value is scaled back. A negative S
        ' rounds to tens, hundreds and so on.
        On Error GoTo ErrHand
        ' Assigning the Double to a Long rounds to the nearest integer with ties to even, so kaiji
        ' can land one above No. For 1.26 with S = 1, No = 12.6 and kaiji = 13.
        Dim No As Double = Math.Abs(InNo * (10 ^ S)) : Dim kaiji As Long = Math.Abs(No)
        Dim Amari As Double = No - kaiji
        ' Corrects that overshoot so Amari is the true fractional part: 13 drops to 12 and Amari
        ' becomes 0.6, which the next line rounds back up to 13, returning 1.3. For -1.25 the
        ' ties-to-even step gives 12 with Amari 0.5, which is raised to 13 and returned as -1.3.
        If Amari < 0 Then : kaiji -= 1 : Amari = No - kaiji : End If
        If Amari >= 0.5 Then : kaiji += 1 : End If
        If InNo < 0 Then : kaiji = -1 * kaiji : End If
        Return kaiji / (10 ^ S)
' On overflow the function returns 0 after the message.
ErrHand:
        MsgBox("Error S_No_Cvt(関数、部品１)") : Exit Function
    End Function

    '--------------------------------------------------
    '   関　数　名 :Make_Str_Tbl
    '   機能説明　 : 空でない文字列を集計する
    '   返り値　   : 空でない文字列の配列
    '   引　数　
    '      In InStr　：文字列の配列
    ''-------------------------------------------------- 
    Public Function Make_Str_Tbl(ByVal InStr As String()) As String()

        ' Keeps the non-empty strings in their original order, growing the result by one slot each
        ' time. Entries that are Nothing compare equal to "" in Visual Basic and are dropped too.
        ' Nothing input, or input with no non-empty entry, returns Nothing instead of an empty
        ' array.
        Dim i As Integer
        On Error GoTo ErrHand
        Make_Str_Tbl = Nothing : If InStr Is Nothing Then Exit Function
        Dim TmpNo() As String = Nothing
        For i = 0 To InStr.Length - 1
            If InStr(i) <> "" Then
                If TmpNo Is Nothing Then
                    ReDim Preserve TmpNo(0)
                Else
                    ReDim Preserve TmpNo(TmpNo.Length)
                End If
                TmpNo(TmpNo.Length - 1) = InStr(i)
            End If
        Next i : Return TmpNo
ErrHand:
        MsgBox("Error Make_Str_Tbl(関数)") : Exit Function
    End Function

    ''' <summary>
    ''' Keeps the points whose sten is non-empty, in order, in a new array trimmed to the count
    ''' kept. If none qualify, the ReDim to j - 1 = -1 yields a zero-length array, while Nothing
    ''' input returns Nothing.
    ''' </summary>
    Public Function Make_XYZ_Tbl(ByVal InXYZ As 初期設定.Point3D()) As 初期設定.Point3D()
        Dim i As Integer : Dim j As Integer
        Make_XYZ_Tbl = Nothing
        Try
            If InXYZ Is Nothing Then : Exit Function : End If
            Dim TmpXYZ(InXYZ.Length - 1) As 初期設定.Point3D : j = 0
            For i = 0 To InXYZ.Length - 1
                If InXYZ(i).sten <> "" Then
                    TmpXYZ(j) = InXYZ(i) : j += 1
                End If
            Next i : ReDim Preserve TmpXYZ(j - 1)
            Return TmpXYZ
        Catch ex As Exception
            MsgBox(ex.Message + " Make_XYZ_Tbl")
        End Try
    End Function

    ''カーブのパラメータを求めるときの処理。（ｋθ)の処理（０～２Π、負はない）
    '' --------------------------------------------------------------
    '' 機能      : ｋθの処理
    '' 返り値    : なし
    '' 機能説明  :
    '' 備考      :
    Public Function CalcCcwAngle(ByVal a0 As Double, ByVal a1 As Double, ByVal rl As Double) As Double
        ' Sweep angle in radians from a0 to a1, wrapped into 0..2π: rl = 1 measures
        ' counterclockwise and any other rl measures clockwise. Example: a0 = 3π/2 and a1 = π/2
        ' with rl = 1 give -π + 2π = π. Equal angles give 0 counterclockwise but 2π clockwise,
        ' because the a1 >= a0 branch is taken.
        If rl = 1 Then : If a1 >= a0 Then
                CalcCcwAngle = a1 - a0
            Else : CalcCcwAngle = a1 - a0 + (2.0 * Math.PI)
            End If
        Else : If a1 >= a0 Then
                CalcCcwAngle = (2.0 * Math.PI) - (a1 - a0)
            Else : CalcCcwAngle = -1.0 * (a1 - a0)
            End If
        End If
    End Function

    ''座標系の数学的な書き方を改め、修正する。
    '' --------------------------------------------------------------
    '' 機能      : パラメータの改正(円の三点間)
    '' 返り値    : なし
    '' 機能説明
    '' 備考      :
    Public Function cal_todo(ByVal indt As Double) As Double
        ' Radians to degrees; π gives 180.
        cal_todo = (indt * 180.0 / Math.PI)
    End Function

    '(1/1000度)を(度、分、秒)に変換
    '' --------------------------------------------------------------
    '' 機能概要  : (1/1000度)を(度、分、秒)に変換
    '' 機能説明  : "°" → 変換すると、MS-Pゴシック 記号で してね!!
    '' 備考　　　:
    Public Function cal_todms(ByVal indt As Double) As String

        ' Formats decimal degrees as degrees, minutes and seconds followed by a double quote,
        ' Chr(34). Example: 12.51 gives SD = 12, SM = Fix(30.6) = 30 and SS = 1836 - 1800 = 36, so
        ' the text reads 12ﾟ30'36".
        Dim SD As Integer
        Dim st As String
        Dim SM As Integer
        Dim SS As Integer

        '整数部と小数部を分離
        SD = Fix(indt)
        SM = Fix((indt - SD) * 3600.0 / 60.0)
        ' Assigning to the Integer SS rounds to the nearest whole second instead of truncating,
        ' which also absorbs small floating-point error in the fraction.
        SS = (indt - SD) * 3600.0 - (SM * 60)

        st = Format(SD, "") & "ﾟ" & Format(SM, "") & "'" & Format(SS, "") & Chr(34)
        cal_todms = st

    End Function

    ' 座標系を合わせる。
    ' 演算処理 ＋
    '' --------------------------------------------------------------
    '' 機能概要  : 座標系を合わせる。+-計算処理
    '' 機能説明  : なし
    '' 備考　　　:
    Public Function cal_add(ByVal p0 As 初期設定.Point3D, ByVal p1 As 初期設定.Point3D) As 初期設定.Point3D

        'p1基本座標  p0移動座標
        cal_add = p1 : cal_add.x = p0.x + p1.x : cal_add.y = p0.y + p1.y : cal_add.z = p0.z + p1.z

    End Function

    ''座標系を合わせる。
    '' --------------------------------------------------------------
    '' 機能概要  : 座標系を合わせる。-計算処理
    '' 機能説明  : なし
    '' 備考　　　:
    Public Function cal_del(ByVal p0 As 初期設定.Point3D, ByVal p1 As 初期設定.Point3D) As 初期設定.Point3D

        'p1基本座標  p0移動座標
        cal_del = p1 : cal_del.x = p0.x - p1.x : cal_del.y = p0.y - p1.y : cal_del.z = p0.z - p1.z

    End Function

    '座標に反転を行う処理
    '' --------------------------------------------------------------
    '' 機能概要  : 座標に反転を行う処理：ｘ２－ｘ１
    '' 機能説明  : なし
    '' 備考　　　:
    Public Function cal_XX(ByVal p0 As 初期設定.Point3D, ByVal XX As Double) As 初期設定.Point3D

        'p1基本座標  p0移動座標
        cal_XX = p0 : cal_XX.x = p0.x * XX : cal_XX.y = p0.y * XX : cal_XX.z = p0.z * XX

    End Function

    ''２点間の中点を求める
    '' --------------------------------------------------------------
    '' 機能概要  : ２点間の中点を求める
    '' 機能説明  : なし
    '' 備考　　　:
    Public Function cal_cntr(ByVal p0 As 初期設定.Point3D, ByVal p1 As 初期設定.Point3D) As 初期設定.Point3D
        ' Midpoint of the two coordinates. Only x, y and z are set, so the name and the other
        ' fields stay at their defaults.
        Return New 初期設定.Point3D() With {.x = (p0.x + p1.x) / 2.0, .y = (p0.y + p1.y) / 2.0, .z = (p0.z + p1.z) / 2.0}
    End Function

    ''直線（線）の２点間の長さを求める。
    '' --------------------------------------------------------------
    '' 機能概要  : 直線（線）の２点間の長さを求める。
    '' 機能説明  : なし
    '' 備　考　　:
    Public Function cal_lng(ByVal p0 As 初期設定.Point3D, ByVal p1 As 初期設定.Point3D, ByVal zflg As Boolean) As Double

        ' Straight distance between the points, ignoring z unless zflg is True. From (0,0,0) to
        ' (3,4,12) it is 5 with zflg False and 13 with zflg True.
        On Error GoTo ErrHand
        Dim DXX As Double = (p0.x - p1.x) * (p0.x - p1.x)
        Dim DYY As Double = (p0.y - p1.y) * (p0.y - p1.y)
        Dim DZZ As Double
        If zflg = False Then
            DZZ = 0.0
        Else : DZZ = (p0.z - p1.z) * (p0.z - p1.z)
        End If
        cal_lng = Math.Sqrt(DXX + DYY + DZZ) : Exit Function
ErrHand:
        MsgBox("Error cal_lng(関数)") : Exit Function
    End Function

    ''座標のＸＺの値によって、peiの角度を求める処理（０～２Π、負はない）
    '' --------------------------------------------------------------
    '' 機能概要  : 座標のＸＺの値によって、peiの角度を求める処理
    '' 機能説明  : なし
    '' 備考　　　:
    Public Function CalcAngleXZ(ByVal p0 As 初期設定.Point3D) As Double
        ' Angle of the (x, z) pair in 0..2π, counted from +x toward +z. Atan covers only half the
        ' circle, so cal_pmcase supplies the quadrant: quadrants 2 and 3 add π, quadrant 4 adds
        ' 2π, and points on an axis get a fixed angle. The -999 given to DX when x = 0 never
        ' reaches the result, because x = 0 only produces codes 0, 12 and 34. Example: (x = -1, z
        ' = 1) gives Atan(-1) = -π/4, plus π, which is 3π/4.
        Dim DX As Double
        If p0.x = 0.0 Then : DX = -999.0
        Else : DX = Math.Atan(p0.z / p0.x)
        End If
        ' z is handed to cal_pmcase in the y slot so that the XY quadrant rules apply to the XZ
        ' plane.
        Select Case cal_pmcase(New 初期設定.Point3D() With {.x = p0.x, .y = p0.z, .z = 0.0})
            Case 0 : CalcAngleXZ = 0.0
            Case 1 : CalcAngleXZ = DX
            Case 12 : CalcAngleXZ = Math.PI / 2.0
            Case 2, 3 : CalcAngleXZ = DX + Math.PI
            Case 23 : CalcAngleXZ = Math.PI
            Case 34 : CalcAngleXZ = (3.0 * Math.PI) / 2.0
            Case 4 : CalcAngleXZ = (2.0 * Math.PI) + DX
        End Select

    End Function

    ''座標のＹＺの値によって、peiの角度を求める処理（０～２Π、負はない）
    '' --------------------------------------------------------------
    '' 機能概要  : 座標のＹＺの値によって、peiの角度を求める処理
    '' 機能説明  : なし
    '' 備考　　　:
    Public Function CalcAngleYZ(ByVal p0 As 初期設定.Point3D) As Double
        ' Same quadrant method as CalcAngleXZ, applied to (y, z) and measured from +y toward +z.
        ' The origin returns 0.
        Dim DX As Double
        If p0.y = 0.0 Then : DX = -999.0
        Else : DX = Math.Atan(p0.z / p0.y)
        End If
        Select Case cal_pmcase(New 初期設定.Point3D() With {.x = p0.y, .y = p0.z, .z = 0.0})
            Case 0 : CalcAngleYZ = 0.0
            Case 1 : CalcAngleYZ = DX
            Case 12 : CalcAngleYZ = Math.PI / 2.0
            Case 2, 3 : CalcAngleYZ = DX + Math.PI
            Case 23 : CalcAngleYZ = Math.PI
            Case 34 : CalcAngleYZ = (3.0 * Math.PI) / 2.0
            Case 4 : CalcAngleYZ = (2.0 * Math.PI) + DX
        End Select

    End Function

    ''座標のＸＹの値によって、peiの角度を求める処理（０～２Π、負はない）
    '' --------------------------------------------------------------
    '' 機能概要  : 座標のＸＹの値によって、peiの角度を求める処理
    '' 機能説明  : なし
    '' 備考　　　:
    Public Function CalcAngleXY(ByVal p0 As 初期設定.Point3D) As Double

        ' Direct XY version, measured from +x toward +y, with z ignored. Get_XYZ_To_F also feeds
        ' it vectors packed from other components.
        Dim DX As Double
        If p0.x = 0.0 Then : DX = -999.0
        Else : DX = Math.Atan(p0.y / p0.x)
        End If
        Select Case cal_pmcase(p0)
            Case 0 : CalcAngleXY = 0.0
            Case 1 : CalcAngleXY = DX
            Case 12 : CalcAngleXY = Math.PI / 2.0
            Case 2, 3 : CalcAngleXY = DX + Math.PI
            Case 23 : CalcAngleXY = Math.PI
            Case 34 : CalcAngleXY = (3.0 * Math.PI) / 2.0
            Case 4 : CalcAngleXY = (2.0 * Math.PI) + DX
        End Select

    End Function

    ''２点間の角度を求める（０～２Π）
    '' --------------------------------------------------------------
    '' 機能概要  : ２点間の角度を求める
    '' 機能説明  : なし
    '' 備考　　　:
    Public Function cal_ang(ByVal p0 As 初期設定.Point3D, ByVal p1 As 初期設定.Point3D) As Double
        'p0psd  p1peの角度を求める(二点間の角度)
        Dim P As New 初期設定.Point3D : P.x = p1.x - p0.x : P.y = p1.y - p0.y : Dim DX2 As Double
        ' Direction from p0 to p1 in the XY plane, 0..2π, taken from the difference vector; z is
        ' ignored. Example: p0 = (1, 1) and p1 = (1, 0) give P = (0, -1), code 34 and 3π/2.
        ' Coincident points give 0.
        If P.x = 0.0 Then : DX2 = -999.0
        Else : DX2 = Math.Atan(P.y / P.x)
        End If
        Select Case cal_pmcase(P)
            Case 0 : cal_ang = 0.0
            Case 1 : cal_ang = DX2
            Case 12 : cal_ang = Math.PI / 2.0
            Case 2, 3 : cal_ang = DX2 + Math.PI
            Case 23 : cal_ang = Math.PI
            Case 34 : cal_ang = (3.0 * Math.PI) / 2.0
            Case 4 : cal_ang = (2.0 * Math.PI) + DX2
        End Select
    End Function

    '座標の角度を求める（０～２Π）
    '' --------------------------------------------------------------
    '' 機能概要  : Ｐ２（座標）とP１（座標）の角度を求める
    '' 機能説明 
    '' 備考　　　:　つかってないぞ!!!13 / 05 / 02
    Public Function cal_kang(ByVal pp As 初期設定.Point3D, ByVal p0 As 初期設定.Point3D, ByVal p1 As 初期設定.Point3D) As Double

        'P0--PP-----P1
        Dim kdt As Double
        ' Plain difference of the two directions seen from pp, with no wrapping, so the result can
        ' lie anywhere in (-2π, 2π).
        Dim A0 As Double = cal_ang(pp, p0) : Dim a1 As Double = cal_ang(pp, p1)

        kdt = a1 - A0 : Return kdt

    End Function

    ''円の中心角度を求める処理
    '' --------------------------------------------------------------
    '' 機能概要  : 円の中心角度を求める
    '' 機能説明  : なし
    '' 備考　　　:
    Public Function cal_kangCir(ByVal pp As 初期設定.Point3D,
                                ByVal p0 As 初期設定.Point3D, ByVal p1 As 初期設定.Point3D, ByVal p2 As 初期設定.Point3D, ByVal Dir As 初期設定.定数) As Double
        ' Central angle swept from p0 through p1 to p2 around centre pp. Each step, dd and ee, is
        ' wrapped into 0..2π before summing, so the path passes p1. Example: directions 0, π/2 and
        ' π give π/2 + π/2 = π. Any Dir other than 順転 reverses the point order. If an exception is
        ' caught the function returns kcdt, which is still 0.
        Dim kcdt As Double

        Try
            Dim aa As Double : Dim bb As Double : Dim cc As Double : Dim dd As Double : Dim ee As Double
            Dim ff As Double
            If Dir = 初期設定.定数.順転 Then
                aa = cal_ang(pp, p0) : bb = cal_ang(pp, p1) : cc = cal_ang(pp, p2)
            Else
                aa = cal_ang(pp, p2) : bb = cal_ang(pp, p1) : cc = cal_ang(pp, p0)
            End If
            dd = bb - aa : ee = cc - bb
            If dd < 0.0 Then : dd += 2.0 * Math.PI : End If
            If ee < 0.0 Then : ee += 2.0 * Math.PI : End If
            ff = dd + ee : Return ff
        Catch ex As Exception
            MsgBox(ex.Message + " cal_kangCir")
        End Try
        Return kcdt
    End Function

    ''座標が第何象限にあるかの処理
    '' --------------------------------------------------------------
    '' 機能概要  : 座標が第何象限にあるかを求める
    '' 機能説明  : なし
    '' 備考　　　:
    Public Function cal_pmcase(ByVal p As 初期設定.Point3D) As Integer

        ' Reads only x and y and returns a position code: 1 to 4 for the open quadrants, 12 for
        ' the positive y axis, 23 for the negative x axis, 34 for the negative y axis, and 0 for
        ' the positive x axis and the origin. The angle functions map these exact codes in their
        ' Select Case lists, so the codes must stay in step with them.
        Dim Co As Integer
        Select Case p.y
            Case 0.0
                Select Case p.x
                    Case Is >= 0.0 : Co = 0
                    Case Is < 0.0 : Co = 23
                End Select
            Case Is > 0
                Select Case p.x
                    Case 0.0 : Co = 12
                    Case Is > 0.0 : Co = 1
                    Case Is < 0.0 : Co = 2
                End Select
            Case Is < 0
                Select Case p.x
                    Case 0.0 : Co = 34
                    Case Is > 0.0 : Co = 4
                    Case Is < 0.0 : Co = 3
                End Select
        End Select
        Return Co

    End Function

    '２点を結ぶ直線上の多数の座標を求める
    '' --------------------------------------------------------------
    '' 機能概要  : ２点を結ぶ直線上の多数の座標を求める
    '' 機能説明  : なし
    '' 備考　　　:
    Public Function Cal_Div_PP(ByVal p0 As 初期設定.Point3D,
                               ByVal p1 As 初期設定.Point3D, ByVal DivNo As Integer) As 初期設定.Point3D()
        ' Returns the DivNo - 1 inner points that split p0–p1 into DivNo equal parts, leaving out
        ' both ends; only x, y and z are set. Example: p0 = (0,0,0), p1 = (10,0,0) and DivNo = 5
        ' give x = 2, 4, 6, 8. DivNo = 1 gives an empty array. DivNo below 1 fails the array
        ' declaration and ends in ErrHand, returning Nothing.
        On Error GoTo ErrHand
        ' cal_del(p1, p0) gives p1 - p0, the full segment vector that is divided evenly below.
        Dim i As Integer : Dim Lg As 初期設定.Point3D : Lg = cal_del(p1, p0)
        Dim tmpxyz(DivNo - 2) As 初期設定.Point3D
        For i = 0 To DivNo - 2
            tmpxyz(i).x = p0.x + (Lg.x / DivNo) * (i + 1)
            tmpxyz(i).y = p0.y + (Lg.y / DivNo) * (i + 1)
            tmpxyz(i).z = p0.z + (Lg.z / DivNo) * (i + 1)
        Next i
        Return tmpxyz
ErrHand:
        MsgBox("Error Cal_Div_PP(関数)")

    End Function

    '座標が座標配列にあるかを求める
    '' --------------------------------------------------------------
    '' 機能概要  : 座標が座標配列にあるかを求める
    '' 機能説明  : なし
    '' 備考　　　:
    Public Function FindMatchingPoint(ByVal p0 As 初期設定.Point3D,
                               ByVal p1 As 初期設定.Point3D(), ByRef id As Integer) As Boolean

        ' Linear search for the first element with exactly equal x, y and z; no tolerance is
        ' applied, unlike cal_zero. Its index goes to id. On no match, or when p1 is Nothing, the
        ' function returns False and id keeps the caller's value.
        Try
            Dim i As Integer : Dim LL As Integer = p1.Length : FindMatchingPoint = False
            For i = 0 To LL - 1
                If p0.x = p1(i).x And p0.y = p1(i).y And p0.z = p1(i).z Then
                    id = i : Return True
                End If
            Next i
        Catch ex As Exception
            MsgBox(ex.Message + " cal_Dim_EQ(関数)")
        End Try
    End Function

    ''２直線（線）の交点を求める．（交点は、２Ｄデータである）
    '' --------------------------------------------------------------
    '' 機能      : ２直線（線）の交点を求める．（交点は、２Ｄデータである）
    '' 返り値    : なし
    '' 機能説明  : なし
    '' 備考      :
    Public Function cal_2Line_X(ByVal p0, ByVal p1, ByVal p2, ByVal p3) As 初期設定.Point3D

        ' Intersection of line p0–p1 with line p2–p3 in the XY plane. The untyped (Object)
        ' parameters are converted to Point3D when passed on. Everything is turned about p0 by the
        ' direction of p0→p1, which puts that line on the local x axis. The second line's slope
        ' dt1 and intercept dt2 then give its x-axis crossing dx2 = -dt2 / dt1, and cal_Zrote maps
        ' (dx2, 0, 0) back to global coordinates.
        Dim cr As 初期設定.Point3D
        Try
            Dim dz As Double
            Dim dt1 As Double : Dim dx2 As Double : Dim dt2 As Double
            Dim inp0 As 初期設定.Point3D : Dim inp1 As 初期設定.Point3D
            Dim rotp0 As 初期設定.Point3D : Dim rotp2 As 初期設定.Point3D : Dim rotp3 As 初期設定.Point3D : Dim crz0 As 初期設定.Point3D
            dz = cal_ang(p0, p1) : crz0 = New 初期設定.Point3D : crz0.DtSet(0.0, 0.0, 0.0)
            rotp0 = Cal_Zzrte(p0, p1, dz) : rotp2 = Cal_Zzrte(p0, p2, dz) : rotp3 = Cal_Zzrte(p0, p3, dz)
            ' When the lines are parallel, dt1 is 0; when p2–p3 is vertical in the local frame,
            ' the slope divides by zero. Double arithmetic raises no error in either case, so the
            ' result then holds non-finite coordinates instead of reaching the Catch.
            dt1 = (rotp2.y - rotp3.y) / (rotp2.x - rotp3.x) : dt2 = rotp2.y - (dt1 * rotp2.x) : dx2 = -1.0 * dt2 / dt1
            ' cal_Zrote turns by +dz and adds p0, undoing the Cal_Zzrte turns above, so the
            ' result's z and other non-name fields come from p0.
            inp0 = New 初期設定.Point3D : inp0.DtSet(dx2, 0.0, 0.0) : inp1 = cal_Zrote(p0, inp0, dz)
            cr = inp1 : Return cr
        Catch ex As Exception
            MsgBox(ex.Message + " cal_2Line_X")
        End Try
    End Function

    ''座標(XYZ)を座標系定義に合わせる処理
    '' --------------------------------------------------------------
    '' 機能      : 座標(XYZ)を座標系定義に合わせる処理
    '' 返り値    : なし
    '' 機能説明  : （参考）xr = cal_Xrote(p1, p0, xa)」
    '' 備考      :
    Public Function Cal_Xxrte(ByVal gp As 初期設定.Point3D, ByVal p As 初期設定.Point3D, ByVal q As Double) As 初期設定.Point3D 'グローバル座標の点Pをローカル座標の点へ回転移動する。（Ｘ軸ｑの回転移動）

        '点Pを回転する。
        ' 演算処理
        Dim pr As 初期設定.Point3D
        ' Expresses p in a frame placed at gp and turned by q about X: gp is subtracted, then y
        ' and z are rotated by -q while x is unchanged. cal_Xrote with the same gp and q maps the
        ' result back.
        Dim padd As 初期設定.Point3D
        ' cal_del takes its non-coordinate fields from gp, so pr starts from p below to keep p's
        ' own fields.
        padd = cal_del(p, gp)
        pr = p : pr.x = padd.x
        pr.y = padd.y * Math.Cos(-q) - padd.z * Math.Sin(-q)
        pr.z = padd.y * Math.Sin(-q) + padd.z * Math.Cos(-q)
        pr.sten = p.sten : Cal_Xxrte = pr

    End Function

    ''座標(XYZ)を座標系定義に合わせる処理
    '' --------------------------------------------------------------
    '' 機能      : 座標(XYZ)を座標系定義に合わせる
    '' 返り値    : （参考）Yr = cal_Yrote(p1, p0, ya)
    '' 機能説明  : なし
    '' 備考      :
    Public Function RotateAboutYBack(ByVal gp As 初期設定.Point3D, ByVal p As 初期設定.Point3D, ByVal q As Double) As 初期設定.Point3D

        'グローバル座標の点Pをローカル座標の点へ回転移動する。（Ｙ軸ｑの回転移動）

        '点Pを回転する。
        ' 演算処理
        Dim pr As 初期設定.Point3D
        ' The same subtract-then-turn-by-minus-q step about the Y axis, the inverse of cal_Yrote;
        ' y passes through unchanged.
        Dim padd As 初期設定.Point3D
        padd = cal_del(p, gp)
        pr = p : pr.x = padd.x * Math.Cos(-q) + padd.z * Math.Sin(-q)
        pr.y = padd.y
        pr.z = -padd.x * Math.Sin(-q) + padd.z * Math.Cos(-q)
        pr.sten = p.sten : RotateAboutYBack = pr

    End Function

    ''座標(XYZ)を座標系定義に合わせる。（たとえば、間隔記号）
    '' --------------------------------------------------------------
    '' 機能      : 座標(XYZ)を座標系定義に合わせる
    '' 返り値    : なし
    '' 機能説明  : （参考）Zr = cal_Zrote(p1, p0, za)
    '' 備考      :
    Public Function Cal_Zzrte(ByVal gp As 初期設定.Point3D, ByVal p As 初期設定.Point3D, ByVal q As Double) As 初期設定.Point3D

        'グローバル座標の点Pをローカル座標の点へ回転移動する。（Ｚ軸ｑの回転移動）
        '点Pを回転する。
        ' 演算処理
        Dim pr As New 初期設定.Point3D : Dim padd As New 初期設定.Point3D
        ' About Z: gp is subtracted, x and y are rotated by -q, and z is kept. Example: gp = (1,
        ' 1, 0), p = (1, 2, 0) and q = π/2 give padd = (0, 1, 0) and the result (1, 0, 0). A point
        ' lying at direction q from gp therefore lands on the local +x axis, which cal_2Line_X and
        ' Get_XYZ_To_F use with q taken from cal_ang.
        padd = cal_del(p, gp)
        pr = p : pr.x = padd.x * Math.Cos(-q) - padd.y * Math.Sin(-q)
        pr.y = padd.x * Math.Sin(-q) + padd.y * Math.Cos(-q)
        pr.z = padd.z
        pr.sten = p.sten : Return pr

    End Function

    ''座標をＸ軸を中心にｑラジアン回転する。
    '' --------------------------------------------------------------
    '' 機能概要  : 座標をＸ軸を中心にｑラジアン回転する。
    '' 機能説明  : なし
    '' 備考　　　:
    Public Function cal_Xrote(ByVal gp As 初期設定.Point3D, ByVal p As 初期設定.Point3D, ByVal q As Double) As 初期設定.Point3D
        'ローカル座標の点Pをグローバル座標の点へ回転移動する。（Ｘ軸ｑの回転移動）
        '点Pを回転する。'演算処理
        Dim pr As New 初期設定.Point3D : pr.x = p.x : pr.y = p.y * Math.Cos(q) - p.z * Math.Sin(q)
        ' Rotates p by +q about X and then adds gp, undoing Cal_Xxrte. cal_add starts from its
        ' second argument, so fields other than x, y and z come from gp, and only sten is taken
        ' back from p.
        pr.z = p.y * Math.Sin(q) + p.z * Math.Cos(q) : pr = cal_add(pr, gp) : pr.sten = p.sten : Return pr
    End Function

    ''座標をＹ軸を中心にｑラジアン回転する。
    '' --------------------------------------------------------------
    '' 機能概要  : 座標をＹ軸を中心にｑラジアン回転する。
    '' 機能説明  : なし
    '' 備考　　　:
    Public Function cal_Yrote(ByVal gp As 初期設定.Point3D, ByVal p As 初期設定.Point3D, ByVal q As Double) As 初期設定.Point3D
        'ローカル座標の点Pをグローバル座標の点へ回転移動する。（Ｙ軸ｑの回転移動）
        '点Pを回転する。'演算処理
        Dim pr As New 初期設定.Point3D : pr.x = p.x * Math.Cos(q) + p.z * Math.Sin(q) : pr.y = p.y
        ' Y-axis counterpart and the inverse of RotateAboutYBack. Here too, fields other than the
        ' coordinates and sten come from gp.
        pr.z = -p.x * Math.Sin(q) + p.z * Math.Cos(q) : pr = cal_add(pr, gp) : pr.sten = p.sten : Return pr
    End Function

    ''座標をＺ軸を中心にｑラジアン回転する。
    '' --------------------------------------------------------------
    '' 機能概要  : 座標をＺ軸を中心にｑラジアン回転する。
    '' 機能説明  : なし
    '' 備考　　　:
    Public Function cal_Zrote(ByVal gp As 初期設定.Point3D, ByVal p As 初期設定.Point3D, ByVal q As Double) As 初期設定.Point3D
        'ローカル座標の点Pをグローバル座標の点へ回転移動する。（Ｚ軸ｑの回転移動）

        Dim pr As New 初期設定.Point3D : pr.x = p.x * Math.Cos(q) - p.y * Math.Sin(q) : pr.y = p.x * Math.Sin(q) + p.y * Math.Cos(q)
        ' Z-axis counterpart and the inverse of Cal_Zzrte: (1, 0, 0) turned by π/2 about gp = (1,
        ' 1, 0) returns (1, 2, 0).
        pr.z = p.z : pr = cal_add(pr, gp) : pr.sten = p.sten : Return pr

    End Function

    ''座標をローカル座標へ変換
    '' --------------------------------------------------------------
    '' 機能概要  : 座標をローカル座標へ変換
    '' 機能説明  : なし
    '' 備考　　　:
    Public Function Get_XYZ_To_F(ByVal In_XYZ As 初期設定.Point3D, ByVal H_GetP As 初期設定.Point3D()) As 初期設定.Point3D

        ' Moves In_XYZ parallel to the global Z axis onto the plane through H_GetP(0), H_GetP(1)
        ' and H_GetP(2). The result keeps In_XYZ's x and y and takes the plane's height there. A
        ' local frame is built in three turns: ty about Z and t about Y bring H_GetP(1) onto the
        ' local x axis, then tx about X brings H_GetP(2) into the local xy plane.
        Dim tx As Double : Dim t As Double : Dim ty As Double : Dim cr As 初期設定.Point3D
        Dim pltP As New 初期設定.Point3D : Dim Zplt As New 初期設定.Point3D : Dim de As New 初期設定.Point3D
        Dim tmpchg() As 初期設定.Point3D : Dim A As 初期設定.Point3D : A = Nothing : Dim AA As 初期設定.Point3D : AA = Nothing
        Dim B As 初期設定.Point3D : B = Nothing : Dim C As 初期設定.Point3D : C = Nothing : Dim Dxx As 初期設定.Point3D : Dxx = Nothing
        Dim Ex As 初期設定.Point3D : Ex = Nothing : Dim Fxx As 初期設定.Point3D : Fxx = Nothing
        ' H_GetP needs at least three points. Fewer points, or any other error, end in ErrHand and
        ' the default return value.
        On Error GoTo ErrHand : ReDim tmpchg(1)
        pltP.x = 0.0 : pltP.y = 0.0 : pltP.z = 1.0 : Zplt.x = 0.0 : Zplt.y = 0.0 : Zplt.z = 0.0
        Dim SndXYZ As New 初期設定.Point3D
        ty = cal_ang(H_GetP(0), H_GetP(1)) : tmpchg(0) = Cal_Zzrte(H_GetP(0), H_GetP(1), ty)
        ' t is the elevation of H_GetP(1) in the local x–z plane, read by CalcAngleXY from (x, z)
        ' packed into the x and y slots.
        SndXYZ.x = tmpchg(0).x : SndXYZ.y = tmpchg(0).z : t = CalcAngleXY(SndXYZ)
        tmpchg(0) = Cal_Zzrte(H_GetP(0), H_GetP(2), ty)
        ' RotateAboutYBack turns by minus its q, so passing -t turns by +t, the turn that flattens
        ' H_GetP(1) onto the x axis. tx is then the angle of H_GetP(2) in the local y–z plane.
        tmpchg(1) = RotateAboutYBack(Zplt, tmpchg(0), -t) : SndXYZ.x = tmpchg(1).y
        SndXYZ.y = tmpchg(1).z : tx = CalcAngleXY(SndXYZ)
        ' A, AA and B carry In_XYZ through the same three turns, so B is In_XYZ in the local
        ' frame, where the plane is z = 0.
        A = Cal_Zzrte(H_GetP(0), In_XYZ, ty) : AA = RotateAboutYBack(Zplt, A, -t)
        ' C, Dxx and Ex carry the global Z direction (0, 0, 1) through the same turns with a zero
        ' origin, so Ex is the vertical direction expressed locally.
        B = Cal_Xxrte(Zplt, AA, tx) : C = Cal_Zzrte(Zplt, pltP, ty)
        Dxx = RotateAboutYBack(Zplt, C, -t) : Ex = Cal_Xxrte(Zplt, Dxx, tx)
        ' Slides B along Ex until local z is 0: Fxx = B - (B.z / Ex.z) × Ex. A plane that contains
        ' the vertical direction makes Ex.z zero and the result non-finite.
        Fxx = New 初期設定.Point3D : Fxx.x = B.x - ((B.z * Ex.x) / Ex.z) : Fxx.y = (B.y - ((B.z * Ex.y) / Ex.z)) : Fxx.z = 0.0
        ' The forward rotations undo tx, t and ty in reverse order, and cal_Zrote adds H_GetP(0)
        ' back, returning the projected point in global coordinates.
        de = cal_Xrote(Zplt, Fxx, tx) : pltP = cal_Yrote(Zplt, de, -t) : cr = cal_Zrote(H_GetP(0), pltP, ty)
        Return cr
ErrHand:
        MsgBox("Error Get_XYZ_To_F(関数)") : Exit Function

    End Function

    ''座標系からずれ量を受け取り代表角度による座標系かずれ量を探す。
    '' --------------------------------------------------------------
    '' 機能概要  : ずれ量を求める。
    '' 機能説明  : なし
    '' 備考　　　:
    Public Sub Sft_Set_Chk(ByRef dx As Double, ByRef dy As Double, ByVal ShtIdx As Integer)

        ' Produces the sheet offset dx, dy and, as a side effect, sets the shared X倍率 and Y倍率
        ' scales. When OperationHelpMenu = +1 the scales are reset to 1 and, for ShtIdx > 0, the
        ' offset is that sheet's SftSet(1) minus SftSet(0) times the scale. Otherwise the scale is
        ' SftLocal(0)(0).z and the offset is SftLocal(0)(1) minus SftLocal(0)(0) times that scale.
        ' With 座標系 = 2 the x and y of point 0 are crossed over. Example: SftSet(0) = (10, 20),
        ' SftSet(1) = (110, 220) and scale 1 give dx = 100 and dy = 200.
        Try
            If 初期設定.OperationHelpMenu = +1 Then
                初期設定.CadParameters.X倍率 = 1.0 : 初期設定.CadParameters.Y倍率 = 1.0
                ' For ShtIdx 0 or below, dx and dy are left as passed in, which is 0 in the
                ' callers here.
                If ShtIdx > 0 Then
                    If 初期設定.CadParameters.座標系 = 2 Then
                        dx = 初期設定.XLIdx(ShtIdx).SftSet(1).x - (初期設定.XLIdx(ShtIdx).SftSet(0).y * 初期設定.CadParameters.X倍率)
                        dy = 初期設定.XLIdx(ShtIdx).SftSet(1).y - (初期設定.XLIdx(ShtIdx).SftSet(0).x * 初期設定.CadParameters.Y倍率)
                    Else
                        dx = 初期設定.XLIdx(ShtIdx).SftSet(1).x - (初期設定.XLIdx(ShtIdx).SftSet(0).x * 初期設定.CadParameters.X倍率)
                        dy = 初期設定.XLIdx(ShtIdx).SftSet(1).y - (初期設定.XLIdx(ShtIdx).SftSet(0).y * 初期設定.CadParameters.Y倍率)
                    End If
                End If
            Else
                初期設定.CadParameters.X倍率 = 初期設定.SftLocal(0)(0).z : 初期設定.CadParameters.Y倍率 = 初期設定.SftLocal(0)(0).z
                If 初期設定.CadParameters.座標系 = 2 Then
                    dx = 初期設定.SftLocal(0)(1).x - (初期設定.SftLocal(0)(0).y * 初期設定.CadParameters.X倍率)
                    dy = 初期設定.SftLocal(0)(1).y - (初期設定.SftLocal(0)(0).x * 初期設定.CadParameters.Y倍率)
                Else
                    dx = 初期設定.SftLocal(0)(1).x - (初期設定.SftLocal(0)(0).x * 初期設定.CadParameters.X倍率)
                    dy = 初期設定.SftLocal(0)(1).y - (初期設定.SftLocal(0)(0).y * 初期設定.CadParameters.Y倍率)
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message + " Sft_Set_Chk")
        End Try

    End Sub

    '他の要素とぶつかっている座標は作図場所を+(12)予定
    '' --------------------------------------------------------------
    '' 機能概要  : 他の要素とぶつかっている座標は時計周り配列を判定
    '' 機能説明  : なし
    '' 備考　　　:
    Public Function Pric_Chk(ByVal H_GP As 初期設定.Point3D()(), ByVal OpNo As Integer, ByVal PricChk As Boolean) As Integer
        '--------------------------------
        Dim Lng1 As Double : Dim Lng2 As Double : Dim resultC As Integer = -9 : Dim h As Double
        ' Returns 9 or -9 as a check result. Lng1 is the plan distance between the first points of
        ' H_GP(0) and H_GP(1). For OpNo 36, Lng1 divided by the local scale is compared with the
        ' 3D distance Lng2 between their second points multiplied by 単位. With Lng1 = 2000, ky = 2,
        ' Lng2 = 1 and 単位 = 1000, h = 1000 - 1000 = 0 and 9 is returned. OpNo 70 returns 9 only
        ' when PricChk is False, and every other case returns -9.
        On Error GoTo ErrHand : Lng1 = cal_lng(H_GP(0)(0), H_GP(1)(0), False)
        Select Case OpNo
            Case 36
                Lng2 = cal_lng(H_GP(0)(1), H_GP(1)(1), True)
                If Lng2 = 0 Then : Return resultC : End If
                Dim ky As Double = 1 : If 初期設定.OperationHelpMenu = -1 Then : ky = 初期設定.SftLocal(0)(0).z : End If
                ' Rounding to HMenKeta - 3 digits, halves away from zero, lets a difference below
                ' that precision count as equal. A negative digit count makes Math.Round throw,
                ' and the handler then returns -9.
                h = Math.Round((Lng1 / ky - (Lng2 * 初期設定.CadParameters.単位)), 初期設定.HMenKeta - 3, MidpointRounding.AwayFromZero)
                If h = 0 Then : Return 9 : End If
            Case 70 : If PricChk = False Then : Return 9 : End If
        End Select
        Return resultC
ErrHand:
        MsgBox("Error Pric_Chk(関数１)") : Return resultC
    End Function

    ''ローカル座標系のチェック応答データの製作
    '' --------------------------------------------------------------
    '' 機能概要  : ローカル座標系のチェック応答データの製作
    '' 機能説明  : なし
    '' 備考　　　:
    Public Function Local_Chk(ByRef xx As Double) As Boolean
        ' True only in local mode (OperationHelpMenu = -1), in which case xx also receives the
        ' local scale SftLocal(0)(0).z; otherwise xx is not touched.
        If 初期設定.OperationHelpMenu = -1 Then : Local_Chk = True : xx = 初期設定.SftLocal(0)(0).z : Else : Local_Chk = False : End If
    End Function

    ''座標の配列に座標を代入する処理
    '' --------------------------------------------------------------
    '' 機能概要  : 座標の配列に座標を代入する処理
    '' 機能説明  : なし
    '' 備考　　　:
    Public Sub Copy_Matrix(ByVal MkDt As 初期設定.Point3D(), ByVal Index As Integer, ByVal CpDt As 初期設定.Point3D())
        On Error GoTo ErrHand
        ' Writes CpDt into MkDt starting at Index, so Index 2 with three items fills MkDt(2) to
        ' MkDt(4). MkDt is ByVal, but as an array its element writes reach the caller. A target
        ' that is too short stops in ErrHand, with the earlier elements already written.
        Dim j As Integer = CpDt.Length + Index : Dim i As Integer : Dim k As Integer = 0 : For i = Index To j - 1
            MkDt(i) = CpDt(k) : k += 1 : Next i : Exit Sub
ErrHand:
        MsgBox("Error Copy_Matrix(関数)") : Exit Sub
    End Sub

    ''スペースの複数がなくなるように再編します
    '' --------------------------------------------------------------
    '' 機能概要  : スペースの複数がなくなるように再編
    '' 機能説明  : なし
    '' 備考　　　:
    Public Function Del_Space_Matrix(ByVal InString() As String, ByVal MxIdx As Integer) As String()
        ' Trims each entry and drops those that end up empty or Nothing. It keeps at most MxIdx +
        ' 1 entries by joining every surplus entry, with no separator, onto the last slot.
        ' Example: {" a ", "", "b", "c", "d"} with MxIdx 1 gives {"a", "bcd"}. If nothing
        ' survives, the ReDim to InCnt = -1 yields an empty array.
        Dim i As Integer : Dim TmpStr As String : Dim LL As Integer : LL = InString.Length : Dim cnt As Integer
        Dim InCnt As Integer : Dim j As Integer
        Dim TBL(LL - 1) As String : cnt = 0 : For i = 0 To LL - 1
            TmpStr = Del_Space(InString(i))
            If TmpStr <> "" Then : TBL(cnt) = TmpStr : cnt += 1 : End If
        Next i : InCnt = cnt - 1
        If InCnt > MxIdx Then
            For j = MxIdx + 1 To InCnt
                TBL(MxIdx) += TBL(j)
            Next j : ReDim Preserve TBL(MxIdx)
        Else : ReDim Preserve TBL(InCnt)
        End If
        Return TBL

    End Function

    ''' <summary>
    ''' Removes leading and trailing white space. Nothing is passed through as Nothing, which
    ''' Del_Space_Matrix then drops.
    ''' </summary>
    Public Function Del_Space(ByVal InString As String) As String
        If InString Is Nothing Then : Return Nothing : End If
        Dim Str As String : Str = InString.TrimStart() : Str = Str.TrimEnd()
        Return Str
    End Function

    ''NNi mMj」の文字列からmをreturn(NOがないとは"#"をかえす)
    '' --------------------------------------------------------------
    '' 機能      : 「NNi mMj」の文字列からmをreturn(NOがないとは"#"をかえす)
    '' 返り値    : Boolean値を戻します
    '' 機能説明  :
    '' 備考      :
    Public Function Call_NoMake(ByVal InStr As String, ByVal SplitStr As String, ByRef OtNo As Double, ByRef GetTI As String) As Boolean

        ' Pulls the trailing number out of InStr into OtNo and any text after it into GetTI. A
        ' closing "m2", "m3", "M2" or "M3" is cut off first, since otherwise its 2 or 3 would be
        ' read as the last digit, and it is appended to GetTI once a split succeeds. SplitStr
        ' lists comma-separated separators, tried in order; the first one for which NoMake
        ' succeeds wins. Example: "X-12m2" with "-" gives OtNo = 12, and GetTI becomes its
        ' incoming value plus "m2".
        On Error GoTo ErrHand
        Call_NoMake = False : If InStr Is Nothing Then Exit Function
        Dim kingGtxt As String() = SplitStr.Split(",")
        Dim kingGtxtIndex As String = "" : Dim Tmp As String = ""
        ' Strings of two characters or fewer are never checked for the suffix.
        If InStr.Length > 2 Then
            Select Case InStr.Substring(InStr.Length() - 2, 2)
                Case "m2", "m3", "M2", "M3"
                    Tmp = InStr.Substring(InStr.Length() - 2, 2) : InStr = InStr.Remove(InStr.Length - 2, 2)
            End Select
        Else : Tmp = ""
        End If
        For Index As Integer = 0 To kingGtxt.Length - 1
            kingGtxtIndex = kingGtxt(Index)
            ' Each separator string is passed where NoMake expects a Char, so only its first
            ' character is used.
            If NoMake(InStr, OtNo, kingGtxtIndex, GetTI) Then
                Call_NoMake = True
                '関数NoMake　が　「true」で返ってきたとき、次は必要ないため先に関数終了します
                GetTI += Tmp : Exit Function
            End If
        Next Index
        Exit Function
ErrHand:
        MsgBox("Error Call_NoMake(関数)") : Exit Function
    End Function

    '' --------------------------------------------------------------
    '' 機能      : 「NNi mMj」の文字列からmをreturn(NOがないとは"#"をかえす)
    '' 返り値    : Boolean値を戻します
    '' 機能説明  : VBのエラー処理に移管済み
    '' 備考      :
    Public Function NoMake(ByVal InStr As String, ByRef OtNo As Double, ByVal InC As Char, ByRef GetTI As String) As Boolean

        ' Splits InStr on InC and works on the last piece, so without InC the whole string is that
        ' piece. It walks that piece from the end until it meets a digit; everything after the
        ' digit goes to GetTI and is removed, and the rest is parsed into OtNo. Example: "A-12cm"
        ' split on '-' gives "12cm"; 'm' and 'c' fail to parse and '2' succeeds, so GetTI = "cm"
        ' and OtNo = 12. GetTI is written only when such trailing text exists.
        On Error GoTo ErrHand
        Dim j As Integer : NoMake = False : Dim K As Integer : Dim bufstr As String = ""
        Dim BB() As String = InStr.Split(InC) : Dim BB_Cnt As Integer = BB.Length
        Dim BB_ContentsLng As Integer = BB(BB_Cnt - 1).Length()
        For j = BB_ContentsLng - 1 To 0 Step -1
            ' A non-digit makes Integer.Parse fail. With K = 0 the handler sets K = 1 and resumes
            ' at the next statement, which skips the If below, so the loop steps one character to
            ' the left.
            K = 0 : Dim buf1 As Integer = Integer.Parse(BB(BB_Cnt - 1).Substring(j, 1))
            bufstr = BB(BB_Cnt - 1).Substring(j, 1)
            If K = 0 Then
                If j <> BB_ContentsLng - 1 Then
                    GetTI = BB(BB_Cnt - 1).Substring(j + 1, (BB_ContentsLng - 1 - j))
                    BB(BB_Cnt - 1) = BB(BB_Cnt - 1).Remove(j + 1, (BB_ContentsLng - 1 - j))
                    Exit For
                Else
                    Exit For
                End If
            End If
        Next j
        ' K = 2 marks the final parse. If the remaining text is not a number, the handler has no
        ' case for it, so the function ends returning False.
        K = 2 : OtNo = Double.Parse(BB(BB_Cnt - 1)) : NoMake = True
        Exit Function
ErrHand:
        Select Case K
            Case 0 : K = 1 : Resume Next
        End Select
    End Function

End Module
