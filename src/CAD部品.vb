' Draws survey geometry into a zwDrawCAD document: straights, arcs, edge-length labels, name
' balloons, station text with marks, and chains of points that become straights or arcs. Most
' writers first call Sft_Set_Chk for a per-sheet offset (downx, downy) and pass each point through
' SwapXY with CadParameters.座標系. When OperationHelpMenu is -1 and PricChk is False, they also
' place each point again with cal_add and Cal_Zzrte about SftLocal(0)(0), using SftLocal(0)(1).z.
' Document coordinates come out as (value * X倍率 or Y倍率 + offset) * 単位. Shapes go into groups from
' AddGroup, whose ids are kept (often in ctrl1 of a row's element 0) so L_Del_HGP and
' CAD_WrkTbl_Del can later remove them with CADRemoveAt.
Option Explicit On
Partial Module CAD部品
    ''' <summary>
    ''' Copies the system modal layer into the document's modal layer.
    ''' </summary>
    Public Sub lay_set(ByVal cadDoc As zwDrawCAD.Document)
        Dim Lay0 As Integer
        ' Lay0 is filled by the call.
        cadDoc.GetSysModalLayer(Lay0)
        cadDoc.SetModalLayer(Lay0)
    End Sub

    ''' <summary>
    ''' Draws one straight from mexyz to nexyz into the shared group GPDbIdx2, so set_prtmp must
    ''' have run first. Unlike the table writers, the points do not go through SwapXY or the
    ''' SftLocal placement. The offset InDownP is added after scaling by 単位. For example, x = 2, X倍率
    ''' = 1, downx = 3, 単位 = 1000 and dBase.x = 50 give (2 * 1 + 3) * 1000 + 50 = 5050.
    ''' </summary>
    Public Sub l_wrt(ByVal cadDoc As zwDrawCAD.Document, ByVal mexyz As Point3D, ByVal nexyz As Point3D,
                     ByVal ShtIdx As Integer, ByVal DraPat As LineCurveFlag, ByVal InDownP As zwDrawCAD.DPoint)

        Try
            Dim dBase As zwDrawCAD.DPoint
            dBase = New zwDrawCAD.DPoint
            ' With no InDownP, a new DPoint serves as the base offset instead.
            If InDownP IsNot Nothing Then dBase = InDownP
            Dim downx As Double, downy As Double
            ' downx and downy are filled for sheet ShtIdx; they are in drawing units and are added
            ' before the 単位 scaling.
            Sft_Set_Chk(downx, downy, ShtIdx)

            ' Any positive DraPat drops the sheet offset, leaving InDownP as the only shift.
            If DraPat > 0 Then
                downx = 0
                downy = 0
            End If
            ' Points equal in x and y draw nothing, even when z differs, so no zero-length line
            ' reaches the document.
            If (mexyz.x = nexyz.x And mexyz.y = nexyz.y) Then
                Exit Sub
            End If


            cadDoc.AddGroupLine(CadParameters.GPDbIdx2, (mexyz.x * CadParameters.X倍率 + downx) * CadParameters.単位 + dBase.x,
                                    (mexyz.y * CadParameters.Y倍率 + downy) * CadParameters.単位 + dBase.y,
                                     (nexyz.x * CadParameters.X倍率 + downx) * CadParameters.単位 + dBase.x,
                                     (nexyz.y * CadParameters.Y倍率 + downy) * CadParameters.単位 + dBase.y)
        Catch ex As Exception
            ' The exception is shown with the routine name and is not raised again, so the caller
            ' carries on as if the line were drawn.
            MsgBox(ex.Message & " l_Wrt")
        End Try

    End Sub

    ''' <summary>
    ''' Draws an arc centred on R_Cent with radius R_Cent.r into GPDbIdx2, using the same offsets as
    ''' l_wrt. The angles arrive in radians and are turned into degrees for AddGroupArc; for
    ''' example, ang0 = π/2 becomes 90. The radius is scaled by X倍率 and 単位 only, so r = 5, X倍率 = 1
    ''' and 単位 = 1000 give 5000 whatever Y倍率 is. There is no zero-size check.
    ''' </summary>
    Public Sub Line_R_wrt(ByVal cadDoc As zwDrawCAD.Document, ByVal R_Cent As Point3D, ByVal ang0 As Double, ByVal ang1 As Double,
                     ByVal ShtIdx As Integer, ByVal DraPat As LineCurveFlag, ByVal InDownP As zwDrawCAD.DPoint)

        Try
            Dim dBase As zwDrawCAD.DPoint
            dBase = New zwDrawCAD.DPoint
            If InDownP IsNot Nothing Then dBase = InDownP
            Dim downx As Double, downy As Double
            Sft_Set_Chk(downx, downy, ShtIdx)

            If DraPat > 0 Then
                downx = 0
                downy = 0
            End If

            cadDoc.AddGroupArc(CadParameters.GPDbIdx2, (R_Cent.x * CadParameters.X倍率 + downx) * CadParameters.単位 + dBase.x,
                                  (R_Cent.y * CadParameters.Y倍率 + downy) * CadParameters.単位 + dBase.y,
                                   R_Cent.r * CadParameters.X倍率 * CadParameters.単位, ang0 * 180 / Math.PI, ang1 * 180 / Math.PI)

        Catch ex As Exception
            MsgBox(ex.Message & " Line_R_wrt")
        End Try

    End Sub

    ''' <summary>
    ''' Folds a label angle in degrees: from 91 up to 269 it is turned half a turn, so 120 becomes
    ''' -60 and 200 becomes 20. Values of 270 and up, and of 90 and below (negatives included), come
    ''' back unchanged; for example, 300 stays 300 and 90 stays 90.
    ''' </summary>
    Public Function CAngle_Chk(ByVal C_Ang As Integer) As Integer
        Select Case C_Ang
            ' Case order matters: the >= 270 test must come before > 90, or 300 would be turned to
            ' 120.
            Case >= 270 : Return C_Ang
            Case > 90 : Return C_Ang - 180
            Case Else : Return C_Ang
        End Select
    End Function

    ''' <summary>
    ''' Saves the application's group mode into CadParameters.GPmode, for set_propa to restore
    ''' later. It then copies the system modal pen colour, width and style into the active
    ''' document's modal settings, and caches its DrawInfo.
    ''' </summary>
    Public Sub get_propa(ByVal cadapp As zwDrawCAD.Application)

        Dim SFlg As Integer = 0
        Dim pw0 As Short
        Dim ps0 As Short

        Try

            ' If this read fails, SFlg is still 0 and the message below appears.
            CadParameters.GPmode = cadapp.GetGroupMode()

            ' From here on, failures are caught without any message, so the later settings may be
            ' left partly applied.
            SFlg = 1
            '色設定
            cadapp.ActiveDocument.GetSysModalPenColor(CadParameters.RGB(0), CadParameters.RGB(1), CadParameters.RGB(2))
            cadapp.ActiveDocument.SetModalPenColor(CadParameters.RGB(0), CadParameters.RGB(1), CadParameters.RGB(2))

            cadapp.ActiveDocument.GetSysModalPenWidth(pw0)
            cadapp.ActiveDocument.SetModalPenWidth(pw0)

            'ペン種代入
            cadapp.ActiveDocument.GetSysModalPenStyle(ps0)
            cadapp.ActiveDocument.SetModalPenStyle(ps0)

            '描画コントロール
            CadParameters.DrawInfo = cadapp.ActiveDocument.DrawInfo

        Catch ex As Exception
            ' Only a failure of GetGroupMode is reported.
            If SFlg = 0 Then
                MsgBox("error get_propa(CAD部品)")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Creates three new groups and keeps their ids in GPDbIdx0, GPDbIdx1 and GPDbIdx2; l_wrt and
    ''' Line_R_wrt draw into GPDbIdx2. Each call makes three more groups and overwrites the stored
    ''' ids.
    ''' </summary>
    Public Sub set_prtmp(ByVal cadDoc As zwDrawCAD.Document, ByVal cadapp As zwDrawCAD.Application)

        Dim pw0 As Short
        Dim pc(2) As Short
        Dim ps0 As Short
        Dim Lay0 As Integer

        '複数図面構成の為
        CadParameters.GPDbIdx0 = cadDoc.AddGroup()
        CadParameters.GPDbIdx1 = cadDoc.AddGroup()
        CadParameters.GPDbIdx2 = cadDoc.AddGroup()

    End Sub

    ''' <summary>
    ''' Puts back the group mode saved by get_propa; CAD_Wrt_MkStn calls this after it has drawn.
    ''' </summary>
    Public Sub set_propa(ByVal cadapp As zwDrawCAD.Application)
        '復元用グループ対策     
        cadapp.SetGroupMode(CadParameters.GPmode)
    End Sub

    ''' <summary>
    ''' Returns a fresh group id for cadDoc. With no document, or after an error, it returns 0,
    ''' which L_Del_HGP skips because it only removes ids above 0.
    ''' </summary>
    Public Function Ret_Grp_DB(ByVal cadDoc As zwDrawCAD.Document) As Integer
        Dim mk As Integer
        On Error GoTo L0
        ' Exit Function here leaves the Integer default 0 as the result.
        If cadDoc Is Nothing Then Exit Function
        Return cadDoc.addgroup
' After the message, control falls through to End Function, so the result is 0.
L0:
        MsgBox("Error Ret_Grp_DB(CAD部品)")
    End Function

    ''' <summary>
    ''' With GPONF False, every call makes its own group. With True, it returns the shared JDNLineDB
    ''' that L_Wrt_HGPall sets, so all straights of that run land in one group. After an error it
    ''' returns 0.
    ''' </summary>
    Public Function GP_ONF_DB_Get(ByVal cdDoc As zwDrawCAD.Document, ByVal GPONF As Boolean) As Integer
        On Error GoTo L0
        If GPONF = False Then
            Return Ret_Grp_DB(cdDoc)
        Else
            Return JDNLineDB
        End If
L0:
        MsgBox("Error GP_ONF_DB_Get(CAD部品)")
    End Function

    ''' <summary>
    ''' Draws the edges of a point ring. The straight from point k-1 to point k is drawn only when
    ''' point k has ctrl0 = 10, and the closing straight from the last point to point 0 is drawn
    ''' when point 0 has ctrl0 = 10. For example, four points with ctrl0 = 10 on points 0, 1 and 3
    ''' give the edges 0–1, 2–3 and 3–0.
    ''' </summary>
    Public Function L_Wrt_PP(ByVal cadDoc As zwDrawCAD.Document, ByVal CADDB As Integer, ByVal WrtPP() As Point3D, ByVal ShtIdx As Integer) As Integer
        On Error GoTo L0
        Dim loop0 As Integer
        ' The transformed points are kept in PrtPP, while the ctrl0 tests below still read WrtPP.
        Dim PrtPP(WrtPP.Length - 1) As Point3D
        Dim downx As Double, downy As Double
        '逐次処理に変更


        '座標変換系対応
        Sft_Set_Chk(downx, downy, ShtIdx)
        ' Each point is first put into the axis order of 座標系 by SwapXY.
        For loop0 = 0 To WrtPP.Length - 1
            PrtPP(loop0) = SwapXY(WrtPP(loop0), CadParameters.座標系)
            ' In this mode, each point is passed through Cal_Zzrte about the swapped
            ' SftLocal(0)(0) with SftLocal(0)(1).z, and the result is added back onto that base
            ' with cal_add.
            If OperationHelpMenu = -1 And CadParameters.PricChk = False Then
                PrtPP(loop0) = cal_add(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), PrtPP(loop0), SftLocal(0)(1).z))
            End If
        Next

        ' Starting at 1 pairs each point with the one before it; the coordinates are scaled and
        ' offset, with no InDownP-style base.
        For loop0 = 1 To WrtPP.Length - 1
            If WrtPP(loop0).ctrl0 = 10 Then
                cadDoc.AddGroupLine(CADDB, (PrtPP(loop0).x * CadParameters.X倍率 + downx) * CadParameters.単位,
                                            (PrtPP(loop0).y * CadParameters.Y倍率 + downy) * CadParameters.単位,
                                            (PrtPP(loop0 - 1).x * CadParameters.X倍率 + downx) * CadParameters.単位,
                                            (PrtPP(loop0 - 1).y * CadParameters.Y倍率 + downy) * CadParameters.単位)
            End If
        Next
        ' After the For ends, loop0 equals WrtPP.Length, so loop0 - 1 is the last point. With a
        ' single point the loop never runs, loop0 stays 1, and the closing edge runs from point 0
        ' to itself.
        If WrtPP(0).ctrl0 = 10 Then
            cadDoc.AddGroupLine(CADDB, (PrtPP(0).x * CadParameters.X倍率 + downx) * CadParameters.単位,
                                            (PrtPP(0).y * CadParameters.Y倍率 + downy) * CadParameters.単位,
                                            (PrtPP(loop0 - 1).x * CadParameters.X倍率 + downx) * CadParameters.単位,
                                            (PrtPP(loop0 - 1).y * CadParameters.Y倍率 + downy) * CadParameters.単位)
        End If

        Exit Function
L0:
        MsgBox("Error L_Wrt_PP(CAD部品)")
    End Function

    ''' <summary>
    ''' Writes a length label for each edge that L_Wrt_PP would draw, using the same ctrl0 = 10 rule
    ''' and the same closing edge. Each label holds cal_lng of the two points (Zchk passed through),
    ''' rounded to Keta places and formatted by MakeFormatPattern(Keta). It sits at their cal_cntr
    ''' point, turned by their direction after CAngle_Chk, in style CAD_Para.文字1.
    ''' </summary>
    Public Function C_Wrt_PP(ByVal cadDoc As zwDrawCAD.Document, ByVal CADDB As Integer, ByVal WrtPP() As Point3D,
                             ByVal ShtIdx As Integer, ByVal Zchk As Boolean, ByVal Keta As Integer) As Integer
        On Error GoTo L0
        Dim loop0 As Integer
        Dim pdata As Double
        Dim PrtPP(WrtPP.Length - 1) As Point3D
        Dim c_ang As Double
        Dim S_Data(WrtPP.Length - 1) As Double
        Dim S_Int_PP As Point3D
        Dim S_Int_PP1 As Point3D
        Dim downx As Double, downy As Double
        Dim Fmt As String

        '座標変換系対応
        Sft_Set_Chk(downx, downy, ShtIdx)
        ' Set_Mrk_Chr_Size is called before any text is added.
        Set_Mrk_Chr_Size(cadDoc)


        ' The points get the same swap and SftLocal placement as in L_Wrt_PP, so the labels line
        ' up with its edges.
        For loop0 = 0 To WrtPP.Length - 1
            PrtPP(loop0) = SwapXY(WrtPP(loop0), CadParameters.座標系)
            If OperationHelpMenu = -1 And CadParameters.PricChk = False Then
                PrtPP(loop0) = cal_add(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), PrtPP(loop0), SftLocal(0)(1).z))
            End If
        Next
        ' One format pattern serves every label, so all of them show Keta decimal places.
        Fmt = MakeFormatPattern(Keta)
        For loop0 = 1 To WrtPP.Length - 1
            If WrtPP(loop0).ctrl0 = 10 Then
                ' S_Data is indexed by the edge's end point; index 0 is kept for the closing edge.
                S_Data(loop0) = RoundToDecimalPlaces(cal_lng(PrtPP(loop0), PrtPP(loop0 - 1), Zchk), Keta)
                ' The direction goes from point loop0 to point loop0 - 1, and cal_todo turns it
                ' into the value that CAngle_Chk folds.
                pdata = cal_todo(cal_ang(PrtPP(loop0), PrtPP(loop0 - 1)))
                ' CAngle_Chk takes an Integer, so pdata is rounded to a whole number on the way
                ' in.
                pdata = CAngle_Chk(pdata)

                cadDoc.AddGroupfixedtext(CADDB, Format(S_Data(loop0), Fmt),
                                                (cal_cntr(PrtPP(loop0), PrtPP(loop0 - 1)).x * CadParameters.X倍率 + downx) * CadParameters.単位,
                                                (cal_cntr(PrtPP(loop0), PrtPP(loop0 - 1)).y * CadParameters.Y倍率 + downy) * CadParameters.単位,
                                                pdata, CAD_Para.文字1)

            End If
        Next
        ' The closing label uses WrtPP.Length - 1 directly, since the loop counter is not reused
        ' here.
        If WrtPP(0).ctrl0 = 10 Then
            S_Data(0) = RoundToDecimalPlaces(cal_lng(PrtPP(0), PrtPP(WrtPP.Length - 1), Zchk), Keta)
            pdata = cal_todo(cal_ang(PrtPP(0), PrtPP(WrtPP.Length - 1)))
            pdata = CAngle_Chk(pdata)
            cadDoc.AddGroupfixedtext(CADDB, Format(S_Data(0), Fmt),
                                                (cal_cntr(PrtPP(0), PrtPP(WrtPP.Length - 1)).x * CadParameters.X倍率 + downx) * CadParameters.単位,
                                                (cal_cntr(PrtPP(0), PrtPP(WrtPP.Length - 1)).y * CadParameters.Y倍率 + downy) * CadParameters.単位,
                                                pdata, CAD_Para.文字1)
        End If

        Exit Function
L0:
        MsgBox("Error C_Wrt_PP(CAD部品)")
    End Function

    ''' <summary>
    ''' Places one pickup balloon reading SetNname. Its position is element 1 of Cal_Div_PP, applied
    ''' with 3 to point 0 and the cal_cntr midpoint of points 1 and 2. At least three points are
    ''' therefore needed, and any further points are transformed but not used.
    ''' </summary>
    Public Function No_Wrt_PP(ByVal cadDoc As zwDrawCAD.Document, ByVal CADDB As Integer, ByVal SetNname As String,
                              ByVal WrtPP() As Point3D, ByVal ShtIdx As Integer) As Integer
        On Error GoTo L0
        Dim loop0 As Integer
        Dim m_twid As Double, m_thgt As Double, v4 As Double
        Dim Bsx As Integer, Bsy As Integer
        Dim PrtPP(WrtPP.Length - 1) As Point3D
        Dim downx As Double, downy As Double

        '座標変換系対応
        Sft_Set_Chk(downx, downy, ShtIdx)

        ' Only points 0 to 2 affect the balloon, but every point is swapped and placed.
        For loop0 = 0 To WrtPP.Length - 1
            PrtPP(loop0) = SwapXY(WrtPP(loop0), CadParameters.座標系)
            If OperationHelpMenu = -1 And CadParameters.PricChk = False Then
                PrtPP(loop0) = cal_add(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), PrtPP(loop0), SftLocal(0)(1).z))
            End If
        Next

        '座標変換系対応
        Tmp_Data_xyz = Cal_Div_PP(PrtPP(0), cal_cntr(PrtPP(1), PrtPP(2)), 3)

        ' 寸法、文字の縮尺比取得
        cadDoc.GetScale(Bsx, Bsy)
        ' Of the three sizes returned, only the width m_twid is used.
        cadDoc.GetSysModalPickupTextSize(m_twid, m_thgt, v4)

        ' The same point is given for both positions, and the size is m_twid * Bsx / Bsy with true
        ' division; for example, 3 * 1 / 500 = 0.006. Tmp_Data_xyz is not a local here, so the
        ' divided points stay in that outside variable after the call.
        cadDoc.AddGroupPickupBalloon(CADDB,
                                       (Tmp_Data_xyz(1).x * CadParameters.X倍率 + downx) * CadParameters.単位,
                                       (Tmp_Data_xyz(1).y * CadParameters.Y倍率 + downy) * CadParameters.単位,
                                       (Tmp_Data_xyz(1).x * CadParameters.X倍率 + downx) * CadParameters.単位,
                                       (Tmp_Data_xyz(1).y * CadParameters.Y倍率 + downy) * CadParameters.単位,
                                       m_twid * Bsx / Bsy, SetNname)

        Exit Function
L0:
        MsgBox("Error No_Wrt_PP(CAD部品)")
    End Function

    ''' <summary>
    ''' Removes every group id in CAD_DB from cadDoc with CADRemoveAt. An empty array removes
    ''' nothing, and an error partway through leaves the later ids in place.
    ''' </summary>
    Public Function CAD_WrkTbl_Del(ByVal cadDoc As zwDrawCAD.Document, ByVal CAD_DB() As Integer) As Integer
        'テーブルのCADﾃﾞｰﾀを削除

        Dim Loop0 As Integer

        On Error GoTo L0

        ' When runapp.cddoc is -9, nothing is removed and the function returns at once.
        If runapp.cddoc = -9 Then Exit Function


        For Loop0 = 0 To CAD_DB.Length - 1
            CADRemoveAt(cadDoc, CAD_DB(Loop0))
        Next

        Exit Function
L0:
        MsgBox("Error CAD_WrkTbl_Del(CAD部品)")

    End Function

    ''' <summary>
    ''' Draws one station from a spacsv record into a new group: optional text first, then a mark,
    ''' then set_propa to restore the saved group mode. CAD_getdat runs first on this document and
    ''' its application.
    ''' </summary>
    Public Sub CAD_Wrt_MkStn(ByVal cadDoc As zwDrawCAD.Document, ByVal ShtIdx As Integer, ByVal chgxldata As spacsv)
        On Error GoTo L0
        Dim ddata As New Point3D
        Dim Strdata As String
        Dim Lay0 As Integer
        Dim dbno As Integer
        Dim pdata As Double
        Dim downx As Double, downy As Double


        ' When runapp.cddoc is -9, nothing is drawn.
        If runapp.cddoc = -9 Then Exit Sub

        CAD操作.CAD_getdat(cadDoc, cadDoc.Application)
        ' Text and mark share this single group, so removing it removes both.
        dbno = Ret_Grp_DB(cadDoc)

        ddata.sten = chgxldata.sten
        ddata.x = chgxldata.x
        ddata.y = chgxldata.y
        ddata.z = chgxldata.z

        Sft_Set_Chk(downx, downy, ShtIdx)

        Set_Mrk_Chr_Size(cadDoc)
        ' The station gets the same swap and SftLocal placement as the table writers before it is
        ' scaled.
        ddata = SwapXY(ddata, CadParameters.座標系)

        If OperationHelpMenu = -1 And CadParameters.PricChk = False Then
            ddata = cal_add(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), ddata, SftLocal(0)(1).z))
        End If


        ' With 測点描画 -15 the text is the station name only, with 15 it is the name followed by " :
        ' " and z, and with any other value no text is drawn. The mark is drawn in every case.
        Select Case CadParameters.測点描画
            Case -15
                cadDoc.AddGroupfixedtext(dbno, ddata.sten,
                                         (ddata.x * CadParameters.X倍率 + downx) * CadParameters.単位, (ddata.y * CadParameters.Y倍率 + downy) * CadParameters.単位,
                                         CadParameters.文字角, 0)

            Case 15
                Strdata = Format(ddata.z, "")
                ddata.sten = ddata.sten & " : " & Strdata
                cadDoc.AddGroupfixedtext(dbno, ddata.sten,
                                         (ddata.x * CadParameters.X倍率 + downx) * CadParameters.単位, (ddata.y * CadParameters.Y倍率 + downy) * CadParameters.単位,
                                          CadParameters.文字角, 0)

        End Select

        ' The mark style comes from CadParameters.ﾏｰｸ.
        cadDoc.AddGroupmark2(dbno, (ddata.x * CadParameters.X倍率 + downx) * CadParameters.単位, (ddata.y * CadParameters.Y倍率 + downy) * CadParameters.単位, CadParameters.ﾏｰｸ)

        ' This restore runs only on success; after an error the group mode is left as it was.
        set_propa(cadDoc.Application)
        Exit Sub

L0:
        MsgBox("Error CAD_Wrt_MkStn(CAD部品)")

    End Sub

    ''' <summary>
    ''' Draws a whole chain whose rows each keep their working point at the index given by that
    ''' row's element 0 ctrl0. The x and y of each working point are saved, and the point is swapped
    ''' and placed in the array itself. Segments are drawn, then only x and y are put back from
    ''' Continue_PP. With GPOnF True, every straight goes into one group kept in JDNLineDB; with
    ''' False, JDNLineDB is -9 and each straight gets a group of its own.
    ''' </summary>
    Public Function L_Wrt_HGPall(ByVal cadDoc As zwDrawCAD.Document, ByVal WrtPP()() As Point3D,
                               ByVal ShtIdx As Integer, ByVal LnCFlg As Integer, ByVal GPOnF As Boolean) As Integer

        On Error GoTo L0
        Dim HMax As Integer
        Dim c As Integer, i As Integer
        Dim Continue_PP(WrtPP.Length - 1) As spacsv
        Dim downx As Double, downy As Double
        Dim Add_PP As Point3D, Njdn()() As Point3D
        Dim Ope_Work As Integer


        ' HMax is the number of rows; the loop below needs at least two rows to draw anything.
        HMax = WrtPP.Length


        ' 54 is handled exactly like 51 from here on.
        If LnCFlg = 54 Then LnCFlg = 51
        Sft_Set_Chk(downx, downy, ShtIdx)
        For Ope_Work = 0 To WrtPP.Length - 1
            ' ToSpatialPoint keeps the untransformed working point so it can be put back after
            ' drawing.
            Continue_PP(Ope_Work) = ToSpatialPoint(WrtPP(Ope_Work)(WrtPP(Ope_Work)(0).ctrl0))
            WrtPP(Ope_Work)(WrtPP(Ope_Work)(0).ctrl0) = SwapXY(WrtPP(Ope_Work)(WrtPP(Ope_Work)(0).ctrl0), CadParameters.座標系)
            If OperationHelpMenu = -1 And CadParameters.PricChk = False Then
                Add_PP = WrtPP(Ope_Work)(WrtPP(Ope_Work)(0).ctrl0)
                Add_PP = cal_add(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), Add_PP, SftLocal(0)(1).z))
                WrtPP(Ope_Work)(WrtPP(Ope_Work)(0).ctrl0).x = Add_PP.x
                WrtPP(Ope_Work)(WrtPP(Ope_Work)(0).ctrl0).y = Add_PP.y
            End If
        Next


        ' JDNLineDB must be set before the loop, because GP_ONF_DB_Get reads it for every
        ' straight.
        If GPOnF = True Then
            JDNLineDB = Ret_Grp_DB(cadDoc)
        Else
            JDNLineDB = -9
        End If
        ' Each step i draws with the first i rows in view. With LnCFlg 50, it draws the straight
        ' from row i-2 to row i-1.
        For i = 2 To HMax
            If LnCFlg = 50 Then
                L_Wrt_2(cadDoc, WrtPP, downx, downy, i - 1, GPOnF)

            Else

                ' From three rows on, any other flag redraws WriteCircleArc over the rows seen so
                ' far. For example, with HMax = 4 and flag 51, step 3 passes rows 0 to 2 and step
                ' 4 passes rows 0 to 3.
                If i > 2 Then
                    ' ReDim Preserve below gives Njdn its own outer array of i rows and leaves
                    ' WrtPP's length alone; the rows themselves are still the caller's arrays.
                    Njdn = WrtPP
                    '配列数停止
                    ReDim Preserve Njdn(i - 1)
                    WriteCircleArc(cadDoc, Njdn, downx, downy, LnCFlg, GPOnF)
                ElseIf LnCFlg = 52 Then
                    L_Wrt_2(cadDoc, WrtPP, downx, downy, i - 1, GPOnF)
                End If
            End If

        Next


        ' Only x and y are restored, so any other field that SwapXY changed keeps its new value.
        For Ope_Work = 0 To WrtPP.Length - 1
            WrtPP(Ope_Work)(WrtPP(Ope_Work)(0).ctrl0).x = Continue_PP(Ope_Work).x
            WrtPP(Ope_Work)(WrtPP(Ope_Work)(0).ctrl0).y = Continue_PP(Ope_Work).y
        Next

        Exit Function
L0:
        MsgBox("Error L_Wrt_HGPall(CAD部品)")

    End Function

    ''' <summary>
    ''' Draws the newest piece of a growing chain of rows, chosen by the row count, with each
    ''' straight in a group of its own. One row draws nothing. Two rows draw a straight from row 0
    ''' to row 1. From three rows on, LnCFlg 50 always draws a straight to the last row. Any other
    ''' flag draws WriteCircleArc through all rows, except that three collinear rows still give a
    ''' straight.
    ''' </summary>
    Public Function L_Wrt_HGP(ByVal cadDoc As zwDrawCAD.Document, ByVal WrtPP()() As Point3D, ByVal ShtIdx As Integer, ByVal LnCFlg As Integer) As Integer

        On Error GoTo L0
        Dim HMax As Integer
        Dim c As Integer, i As Integer
        Dim Continue_PP(WrtPP.Length - 1) As spacsv
        Dim downx As Double, downy As Double
        Dim Add_PP As Point3D


        HMax = WrtPP.Length

        ' Working points are saved, swapped and placed in the array itself, then x and y are put
        ' back at the end, as in L_Wrt_HGPall.
        Sft_Set_Chk(downx, downy, ShtIdx)
        For c = 0 To WrtPP.Length - 1
            Continue_PP(c) = ToSpatialPoint(WrtPP(c)(WrtPP(c)(0).ctrl0))
            WrtPP(c)(WrtPP(c)(0).ctrl0) = SwapXY(WrtPP(c)(WrtPP(c)(0).ctrl0), CadParameters.座標系)

            If OperationHelpMenu = -1 And CadParameters.PricChk = False Then

                Add_PP = WrtPP(c)(WrtPP(c)(0).ctrl0)
                Add_PP = cal_add(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), Add_PP, SftLocal(0)(1).z))
                WrtPP(c)(WrtPP(c)(0).ctrl0).x = Add_PP.x
                WrtPP(c)(WrtPP(c)(0).ctrl0).y = Add_PP.y
            End If
        Next

        ' Case 4 and Case Else do the same thing.
        Select Case HMax


            Case 1


            Case 2
                L_Wrt_2(cadDoc, WrtPP, downx, downy, HMax - 1, False)

            Case 3
                If LnCFlg = 50 Then
                    L_Wrt_2(cadDoc, WrtPP, downx, downy, HMax - 1, False)
                Else
                    ' The collinear test reads element 0 of each row, which is the transformed
                    ' working point only when that row's ctrl0 is 0.
                    If ArePointsCollinear(WrtPP(HMax - 3)(0), WrtPP(HMax - 2)(0), WrtPP(HMax - 1)(0)) = True Then
                        L_Wrt_2(cadDoc, WrtPP, downx, downy, HMax - 1, False)
                    Else
                        ' Passing -9 removes the groups kept on every row from 1 up, which clears
                        ' the earlier straight before the arc replaces it.
                        L_Del_HGP(cadDoc, WrtPP, -9)
                        WriteCircleArc(cadDoc, WrtPP, downx, downy, LnCFlg, False)
                    End If
                End If

            Case 4
                If LnCFlg = 50 Then
                    L_Wrt_2(cadDoc, WrtPP, downx, downy, HMax - 1, False)
                Else
                    WriteCircleArc(cadDoc, WrtPP, downx, downy, LnCFlg, False)
                End If

            Case Else
                If LnCFlg = 50 Then
                    L_Wrt_2(cadDoc, WrtPP, downx, downy, HMax - 1, False)
                Else
                    WriteCircleArc(cadDoc, WrtPP, downx, downy, LnCFlg, False)
                End If
        End Select

        For c = 0 To WrtPP.Length - 1
            WrtPP(c)(WrtPP(c)(0).ctrl0).x = Continue_PP(c).x
            WrtPP(c)(WrtPP(c)(0).ctrl0).y = Continue_PP(c).y
        Next

        Exit Function
L0:
        MsgBox("Error L_Wrt_HGP(CAD部品)")

    End Function

    ''' <summary>
    ''' Draws the straight from row Index - 1 to row Index, taking each row's ctrl0 element as the
    ''' caller has already swapped and shifted it, with dx and dy from Sft_Set_Chk. Like the arc
    ''' writers it keeps on row Index's element 0 the group (ctrl1, which L_Del_HGP removes), the
    ''' length to the previous row (r), the direction (Vec) and ctl "1" for a straight.
    ''' </summary>
    Public Sub L_Wrt_2(ByVal cadDoc As zwDrawCAD.Document, ByVal WrtPP()() As Point3D,
                       ByVal dx As Double, ByVal dy As Double, ByVal Index As Integer, ByVal GPOnF As Boolean)
        ' Index must be at least 1, as row Index - 1 is read.
        On Error GoTo L0
        Dim PXYZ0 As Point3D, PXYZ1 As Point3D

        PXYZ0 = WrtPP(Index - 1)(WrtPP(Index - 1)(0).ctrl0)
        PXYZ1 = WrtPP(Index - 0)(WrtPP(Index - 0)(0).ctrl0)

        ' With GPOnF True, this id is the shared JDNLineDB, so several rows can hold the same
        ' group id.
        WrtPP(Index)(0).ctrl1 = GP_ONF_DB_Get(cadDoc, GPOnF)
        WrtPP(Index)(0).r = cal_lng(PXYZ0, PXYZ1, False)
        WrtPP(Index)(0).Vec = cal_ang(PXYZ0, PXYZ1)
        WrtPP(Index)(0).ctl = "1"

        cadDoc.AddGroupLine(WrtPP(Index)(0).ctrl1,
                                (PXYZ0.x * CadParameters.X倍率 + dx) * CadParameters.単位,
                                (PXYZ0.y * CadParameters.Y倍率 + dy) * CadParameters.単位,
                                (PXYZ1.x * CadParameters.X倍率 + dx) * CadParameters.単位,
                                (PXYZ1.y * CadParameters.Y倍率 + dy) * CadParameters.単位)

        Exit Sub
L0:
        MsgBox("Error L_Wrt_2(CAD部品)")
    End Sub

    ''' <summary>
    ''' Draws a straight between element 0 of rows Index and Index - 1, not their ctrl0 elements,
    ''' after doing its own swap and SftLocal placement. It always makes a new group and keeps the
    ''' group and the transformed length on row Index, but does not set Vec or ctl the way L_Wrt_2
    ''' does.
    ''' </summary>
    Public Sub L_Wrt_3(ByVal cadDoc As zwDrawCAD.Document,
                       ByVal WrtPP()() As Point3D, ByVal Index As Integer, ByVal ShtIdx As Integer)
        On Error GoTo L0
        Dim loop0 As Integer, i As Integer
        Dim downx As Double, downy As Double
        Dim PXYZ0 As Point3D, PXYZ1 As Point3D


        PXYZ0 = WrtPP(Index - 0)(0)
        PXYZ1 = WrtPP(Index - 1)(0)

        Sft_Set_Chk(downx, downy, ShtIdx)
        '座標変換系対応
        PXYZ0 = SwapXY(WrtPP(Index - 0)(0), CadParameters.座標系)
        PXYZ1 = SwapXY(WrtPP(Index - 1)(0), CadParameters.座標系)
        If OperationHelpMenu = -1 And CadParameters.PricChk = False Then
            PXYZ0 = cal_add(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), PXYZ0, SftLocal(0)(1).z))
            PXYZ1 = cal_add(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(SftLocal(0)(0)), CadParameters.座標系), PXYZ1, SftLocal(0)(1).z))

        End If

        ' Index must be at least 1 for row Index - 1 to exist.
        WrtPP(Index)(0).ctrl1 = Ret_Grp_DB(cadDoc)
        WrtPP(Index)(0).r = cal_lng(PXYZ0, PXYZ1, False)

        cadDoc.AddGroupLine(WrtPP(Index)(0).ctrl1,
                                (PXYZ0.x * CadParameters.X倍率 + downx) * CadParameters.単位,
                                (PXYZ0.y * CadParameters.Y倍率 + downy) * CadParameters.単位,
                                (PXYZ1.x * CadParameters.X倍率 + downx) * CadParameters.単位,
                                (PXYZ1.y * CadParameters.Y倍率 + downy) * CadParameters.単位)


        Exit Sub
L0:
        MsgBox("Error L_Wrt_3(CAD部品)")
    End Sub

    ''' <summary>
    ''' Removes the group kept in ctrl1 of a row's element 0 and stores CADRemoveAt's result back
    ''' there. Only ids above 0 are removed, so rows never drawn (id 0) are skipped. For example,
    ''' DelIdx = 3 with ctrl1 = 17 calls CADRemoveAt(cddoc, 17).
    ''' </summary>
    Public Sub L_Del_HGP(ByVal cddoc As zwDrawCAD.Document, ByVal H_GP()() As Point3D, ByVal DelIdx As Integer)
        Dim c As Integer
        On Error GoTo L0
        If runapp.cddoc = -9 Then Exit Sub
        ' Row 0 never holds a segment, because the writers keep each segment on its end row, so 0
        ' does nothing.
        If DelIdx = 0 Then Exit Sub
        ' -9 clears every row from the last down to row 1.
        If DelIdx = -9 Then
            For c = H_GP.Length - 1 To 1 Step -1
                If H_GP(c)(0).ctrl1 > 0 Then _
                    H_GP(c)(0).ctrl1 = CADRemoveAt(cddoc, H_GP(c)(0).ctrl1)
            Next c

        Else
            ' Any other DelIdx removes just that row's group.
            If H_GP(DelIdx)(0).ctrl1 > 0 Then _
            H_GP(DelIdx)(0).ctrl1 = CADRemoveAt(cddoc, H_GP(DelIdx)(0).ctrl1)
        End If

        Exit Sub
L0:
        MsgBox("Error L_Del_HGP(CAD部品)")
    End Sub

    ''' <summary>
    ''' Draws a plain point list with no sheet offset, swap or SftLocal placement: x * X倍率 * 単位 +
    ''' DPoint.x. For example, x = 2, X倍率 = 1, 単位 = 1000 and DPoint.x = 50 give 2050. A straight
    ''' joins each point to the one before when 線描画 = 10, station text follows 測点描画, and every point
    ''' gets a mark.
    ''' </summary>
    Public Sub L_Wrt_Cur_PosP(ByVal cddoc As zwDrawCAD.Document, ByVal H_GP() As Point3D, ByVal DPoint As zwDrawCAD.DPoint)
        Dim LnkgDb As Integer, StnDb As Integer, MrkDb As Integer
        Dim loop0 As Integer
        Dim S_No As String

        On Error GoTo L0
        ' Three groups are made up front, and the two tests below can replace LnkgDb and StnDb
        ' with further new groups.
        LnkgDb = Ret_Grp_DB(cddoc)
        StnDb = Ret_Grp_DB(cddoc)
        MrkDb = Ret_Grp_DB(cddoc)
        Set_Mrk_Chr_Size(cddoc)

        If CadParameters.線描画 = 10 Then LnkgDb = Ret_Grp_DB(cddoc)
        If CadParameters.測点描画 <> -10 Then StnDb = Ret_Grp_DB(cddoc)


        For loop0 = 0 To H_GP.Length - 1
            If loop0 > 0 Then
                If CadParameters.線描画 = 10 Then
                    cddoc.AddGroupLine(LnkgDb, H_GP(loop0).x * CadParameters.X倍率 * CadParameters.単位 + DPoint.x,
                                               H_GP(loop0).y * CadParameters.Y倍率 * CadParameters.単位 + DPoint.y,
                                               H_GP(loop0 - 1).x * CadParameters.X倍率 * CadParameters.単位 + DPoint.x,
                                               H_GP(loop0 - 1).y * CadParameters.Y倍率 * CadParameters.単位 + DPoint.y)

                End If
            End If

            ' -15 writes the name only, 15 writes the name, " : " and the rounded z, and other
            ' values write no text.
            Select Case CadParameters.測点描画
                Case -15
                    cddoc.AddGroupfixedtext(StnDb, H_GP(loop0).sten,
                                                   H_GP(loop0).x * CadParameters.X倍率 * CadParameters.単位 + DPoint.x,
                                                   H_GP(loop0).y * CadParameters.Y倍率 * CadParameters.単位 + DPoint.y,
                                                   CadParameters.文字角, 0)

                ' This writes the longer text back into the caller's array element, so a second
                ' call appends " : z" a second time.
                Case 15
                    ' z is rounded to XlsSettings.桁数 places with halves going away from zero; for
                    ' example, 2.5 with 0 places gives "3".
                    S_No = Math.Round(H_GP(loop0).z, XlsSettings.桁数, MidpointRounding.AwayFromZero).ToString
                    H_GP(loop0).sten = H_GP(loop0).sten & " : " & S_No
                    cddoc.AddGroupfixedtext(StnDb, H_GP(loop0).sten,
                                                   H_GP(loop0).x * CadParameters.X倍率 * CadParameters.単位 + DPoint.x,
                                                   H_GP(loop0).y * CadParameters.Y倍率 * CadParameters.単位 + DPoint.y,
                                                   CadParameters.文字角, 0)


            End Select

            ' Every point gets a mark in MrkDb, whatever the flags are.
            cddoc.AddGroupmark2(MrkDb, H_GP(loop0).x * CadParameters.X倍率 * CadParameters.単位 + DPoint.x,
                                        H_GP(loop0).y * CadParameters.Y倍率 * CadParameters.単位 + DPoint.y,
                                        CadParameters.ﾏｰｸ)

        Next

        Exit Sub
L0:
        MsgBox("Error L_Wrt_Cur_PosP(CAD部品)")

    End Sub

    ''' <summary>
    ''' Does the same drawing as L_Wrt_Cur_PosP, with each straight running from the previous point
    ''' to the current one. Here a line group or text group is made only when its flag asks for it.
    ''' Case 15 likewise appends " : z" to the caller's sten fields.
    ''' </summary>
    Public Function LCM_Wrt_HGPP(ByVal cdDoc As zwDrawCAD.Document, ByVal WrtP() As Point3D, ByVal DPoint As zwDrawCAD.DPoint) As Integer
        Dim NowMax As Integer, MrkDb As Integer, StnDb As Integer, LnkgDb As Integer
        Dim LoopC As Integer, S_No As String
        On Error GoTo L0

        NowMax = WrtP.Length
        Set_Mrk_Chr_Size(cdDoc)
        ' When 線描画 is not 10, LnkgDb stays 0 and is never used.
        If CadParameters.線描画 = 10 Then LnkgDb = Ret_Grp_DB(cdDoc)
        If CadParameters.測点描画 <> -10 Then StnDb = Ret_Grp_DB(cdDoc)
        ' The mark group is always made, because every point gets a mark.
        MrkDb = Ret_Grp_DB(cdDoc)

        For LoopC = 0 To NowMax - 1

            If LoopC > 0 Then
                If CadParameters.線描画 = 10 Then
                    cdDoc.AddGroupLine(LnkgDb, WrtP(LoopC - 1).x * CadParameters.X倍率 * CadParameters.単位 + DPoint.x,
                                               WrtP(LoopC - 1).y * CadParameters.Y倍率 * CadParameters.単位 + DPoint.y,
                                               WrtP(LoopC - 0).x * CadParameters.X倍率 * CadParameters.単位 + DPoint.x,
                                               WrtP(LoopC - 0).y * CadParameters.Y倍率 * CadParameters.単位 + DPoint.y)
                End If
            End If

            Select Case CadParameters.測点描画
                Case -15
                    cdDoc.AddGroupfixedtext(StnDb, WrtP(LoopC).sten,
                                                   WrtP(LoopC).x * CadParameters.X倍率 * CadParameters.単位 + DPoint.x,
                                                   WrtP(LoopC).y * CadParameters.Y倍率 * CadParameters.単位 + DPoint.y,
                                                   CadParameters.文字角, 0)

                Case 15
                    S_No = Math.Round(WrtP(LoopC).z, XlsSettings.桁数, MidpointRounding.AwayFromZero).ToString
                    WrtP(LoopC).sten = WrtP(LoopC).sten & " : " & S_No
                    cdDoc.AddGroupfixedtext(StnDb, WrtP(LoopC).sten,
                                                   WrtP(LoopC).x * CadParameters.X倍率 * CadParameters.単位 + DPoint.x,
                                                   WrtP(LoopC).y * CadParameters.Y倍率 * CadParameters.単位 + DPoint.y,
                                                   CadParameters.文字角, 0)


            End Select

            cdDoc.AddGroupmark2(MrkDb, WrtP(LoopC).x * CadParameters.X倍率 * CadParameters.単位 + DPoint.x,
                                       WrtP(LoopC).y * CadParameters.Y倍率 * CadParameters.単位 + DPoint.y,
                                       CadParameters.ﾏｰｸ)
        Next

        Exit Function
L0:
        MsgBox("Error LCM_Wrt_HGPP(CAD部品)")


    End Function

    ''' <summary>
    ''' Takes four rows, where rows 0 to 2 are an existing run and row 3 is a new point. It works
    ''' out where the new point belongs, reorders the rows into Tmp_PP so they run in that order,
    ''' and draws them with L_Wrt_HGPall. Index is passed as the sheet index. The reordered rows are
    ''' returned, or Nothing after an error.
    ''' </summary>
    Public Function H_GP_Make_L_Wrt(ByVal cddoc As zwDrawCAD.Document, ByVal Index As Integer, ByVal H_GP()() As Point3D, ByVal LNCFlg As Integer) As Point3D()()
        Dim Tmp_PP()() As Point3D
        Dim Patn As Integer

        On Error GoTo L0

        ' Three collinear rows use the projection test in LPat_Get, and otherwise the circle-angle
        ' test in RPat_Get; both compare element 0 of each row.
        If ArePointsCollinear(H_GP(0)(0), H_GP(1)(0), H_GP(2)(0)) = True Then
            Patn = LPat_Get(H_GP)
        Else
            Patn = RPat_Get(H_GP)
        End If

        ' Four slots: H_GP must have at least four rows.
        ReDim Tmp_PP(3)

        ' Pattern 0 puts the new point before row 0, 1 between rows 0 and 1, 2 between rows 1 and
        ' 2, and 3 after row 2. A classifier error (-9) matches no case and leaves four empty
        ' rows.
        Select Case Patn

            Case 0
                ' Flag 54 gives the exact reverse of the 51 order and is then drawn as 51. For
                ' example, pattern 0 gives 3,0,1,2 normally and 2,1,0,3 with 54.
                If LNCFlg = 54 Then
                    LNCFlg = 51
                    Tmp_PP(0) = H_GP(2)
                    Tmp_PP(1) = H_GP(1)
                    Tmp_PP(2) = H_GP(0)
                    Tmp_PP(3) = H_GP(3)
                Else
                    Tmp_PP(0) = H_GP(3)
                    Tmp_PP(1) = H_GP(0)
                    Tmp_PP(2) = H_GP(1)
                    Tmp_PP(3) = H_GP(2)
                End If

            Case 1
                If LNCFlg = 54 Then
                    LNCFlg = 51
                    Tmp_PP(0) = H_GP(2)
                    Tmp_PP(1) = H_GP(1)
                    Tmp_PP(2) = H_GP(3)
                    Tmp_PP(3) = H_GP(0)
                Else
                    Tmp_PP(0) = H_GP(0)
                    Tmp_PP(1) = H_GP(3)
                    Tmp_PP(2) = H_GP(1)
                    Tmp_PP(3) = H_GP(2)
                End If

            Case 2
                If LNCFlg = 54 Then
                    LNCFlg = 51
                    Tmp_PP(0) = H_GP(2)
                    Tmp_PP(1) = H_GP(3)
                    Tmp_PP(2) = H_GP(1)
                    Tmp_PP(3) = H_GP(0)
                Else
                    Tmp_PP(0) = H_GP(0)
                    Tmp_PP(1) = H_GP(1)
                    Tmp_PP(2) = H_GP(3)
                    Tmp_PP(3) = H_GP(2)
                End If


            Case 3
                If LNCFlg = 54 Then
                    LNCFlg = 51
                    Tmp_PP(0) = H_GP(3)
                    Tmp_PP(1) = H_GP(2)
                    Tmp_PP(2) = H_GP(1)
                    Tmp_PP(3) = H_GP(0)
                Else
                    ' Tmp_PP becomes the caller's own array rather than a new one, so the drawing
                    ' below works on H_GP directly.
                    Tmp_PP = H_GP
                End If
        End Select

        ' GPOnF False gives each straight its own group; 54 never reaches this call, because each
        ' case has already turned it into 51.
        L_Wrt_HGPall(cddoc, Tmp_PP, Index, LNCFlg, False)

        Return Tmp_PP

' After the message the function returns Nothing.
L0:
        MsgBox("Error H_GP_Make(CAD部品)")

    End Function

    ''' <summary>
    ''' Classifies where row 3 falls around the circle through rows 0, 1 and 2, using the direction
    ''' from the centre to each point. When row 3 lies outside the run from row 0 to row 2, the
    ''' nearer end decides: closer to row 0 gives 0, otherwise 3, and a tie gives 3. Returns -9
    ''' after an error.
    ''' </summary>
    Public Function RPat_Get(ByVal H_GP()() As Point3D) As Integer

        Dim loop0 As Integer
        Dim Tmp_Data_xyz As Point3D
        Dim A_Dt(3) As Double
        Dim rad As Double, A, B, R As Double
        Dim H_Pat As Integer
        Dim RVar As Integer

        On Error GoTo L0
        ' Get_Cir_P gives the circle centre from the first three points, and the four angles are
        ' measured from it.
        Tmp_Data_xyz = Get_Cir_P(H_GP(0)(0), H_GP(1)(0), H_GP(2)(0))
        ' Of the values Get_C_CDDt returns, only RVar is used; it picks which comparison branch
        ' applies.
        Get_C_CDDt(Tmp_Data_xyz, H_GP(0)(0), H_GP(1)(0), H_GP(2)(0), rad, A, B, RVar)

        ' A_Dt(k) is cal_ang from the centre to row k's element 0.
        For loop0 = 0 To 3
            A_Dt(loop0) = cal_ang(Tmp_Data_xyz, H_GP(loop0)(0))
        Next
        ' RVar = 5 compares the angles with "<", and any other value uses the mirror comparisons
        ' with ">" and ">=".
        If RVar = 5 Then


            ' When row 0 has the smallest angle, rows 0 to 2 rise in angle. For example, A_Dt =
            ' 10, 40, 80: row 3 at 25 gives 1, at 60 gives 2, and at 100 goes to the distance
            ' test.
            If A_Dt(0) < A_Dt(1) And A_Dt(0) < A_Dt(2) Then
                If A_Dt(3) < A_Dt(0) Or A_Dt(3) > A_Dt(2) Then
                    ' The two distances pick the nearer end; equal distances give 3.
                    If cal_lng(H_GP(0)(0), H_GP(3)(0), False) < cal_lng(H_GP(2)(0), H_GP(3)(0), False) Then
                        H_Pat = 0
                    Else
                        H_Pat = 3
                    End If
                Else
                    If A_Dt(3) < A_Dt(1) Then
                        H_Pat = 1
                    Else
                        H_Pat = 2
                    End If
                End If
            Else
                If A_Dt(0) < A_Dt(1) Then
                    If A_Dt(3) < A_Dt(0) And A_Dt(3) >= A_Dt(2) Then
                        If cal_lng(H_GP(0)(0), H_GP(3)(0), False) < cal_lng(H_GP(2)(0), H_GP(3)(0), False) Then
                            H_Pat = 0
                        Else
                            H_Pat = 3
                        End If
                    Else
                        If A_Dt(3) < A_Dt(1) And A_Dt(3) >= A_Dt(0) Then
                            H_Pat = 1
                        Else
                            H_Pat = 2
                        End If
                    End If
                Else
                    If A_Dt(3) < A_Dt(0) And A_Dt(3) >= A_Dt(2) Then
                        If cal_lng(H_GP(0)(0), H_GP(3)(0), False) < cal_lng(H_GP(2)(0), H_GP(3)(0), False) Then
                            H_Pat = 0
                        Else
                            H_Pat = 3
                        End If
                    Else
                        If A_Dt(3) < A_Dt(2) And A_Dt(3) >= A_Dt(1) Then
                            H_Pat = 2
                        Else
                            H_Pat = 1
                        End If
                    End If
                End If
            End If
        Else
            ' Same layout as above with the comparisons mirrored: row 0 must have the largest
            ' angle.
            If A_Dt(0) > A_Dt(1) And A_Dt(0) > A_Dt(2) Then
                If A_Dt(3) >= A_Dt(0) Or A_Dt(3) < A_Dt(2) Then
                    If cal_lng(H_GP(0)(0), H_GP(3)(0), False) < cal_lng(H_GP(2)(0), H_GP(3)(0), False) Then
                        H_Pat = 0
                    Else
                        H_Pat = 3
                    End If
                Else
                    If A_Dt(3) >= A_Dt(1) Then
                        H_Pat = 1
                    Else
                        H_Pat = 2
                    End If
                End If
            Else
                If A_Dt(0) > A_Dt(1) Then
                    If A_Dt(3) >= A_Dt(0) And A_Dt(3) < A_Dt(2) Then
                        If cal_lng(H_GP(0)(0), H_GP(3)(0), False) < cal_lng(H_GP(2)(0), H_GP(3)(0), False) Then
                            H_Pat = 0
                        Else
                            H_Pat = 3
                        End If
                    Else
                        If A_Dt(3) >= A_Dt(1) Then
                            H_Pat = 1
                        Else
                            H_Pat = 2
                        End If
                    End If
                Else
                    If A_Dt(3) >= A_Dt(0) And A_Dt(3) < A_Dt(2) Then
                        If cal_lng(H_GP(0)(0), H_GP(3)(0), False) < cal_lng(H_GP(2)(0), H_GP(3)(0), False) Then
                            H_Pat = 0
                        Else
                            H_Pat = 3
                        End If
                    Else
                        If A_Dt(3) < A_Dt(1) Then
                            H_Pat = 1
                        Else
                            H_Pat = 2
                        End If
                    End If
                End If
            End If
        End If

        ' One of 0 to 3 is returned; H_GP_Make_L_Wrt maps each to a row order.
        Return H_Pat

' -9 matches none of H_GP_Make_L_Wrt's cases.
L0:
        MsgBox("Error RPat_Get(CAD部品)")
        Return -9

    End Function

    ''' <summary>
    ''' Classifies row 3 against three collinear rows by comparing their x values after Cal_Zzrte
    ''' about row 0. For example, with l_tdt(1).x = 10 and l_tdt(2).x = 20, row 3 at -5 gives 0, at
    ''' 25 gives 3, at 15 gives 2, and at 5 gives 1. Returns -9 after an error.
    ''' </summary>
    Public Function LPat_Get(ByVal h_gp()() As Point3D) As Integer

        Dim b_ang As Double, l_tdt(3) As Point3D, rtn As Integer
        On Error GoTo L0

        ' The angle from row 0 to row 1 is the one every point is passed through Cal_Zzrte with.
        b_ang = cal_ang(h_gp(0)(0), h_gp(1)(0))
        ' l_tdt(0) is never filled; row 0 is the centre of the Cal_Zzrte call, so the tests
        ' compare against 0 directly.
        l_tdt(1) = Cal_Zzrte(h_gp(0)(0), h_gp(1)(0), b_ang)
        l_tdt(2) = Cal_Zzrte(h_gp(0)(0), h_gp(2)(0), b_ang)
        l_tdt(3) = Cal_Zzrte(h_gp(0)(0), h_gp(3)(0), b_ang)

        ' The order of the tests matters: below 0 is checked first, then at or beyond row 2, then
        ' at or beyond row 1, so boundary values go to the later pattern.
        If l_tdt(3).x < 0.0 Then
            rtn = 0
        ElseIf l_tdt(3).x >= l_tdt(2).x Then
            rtn = 3
        ElseIf l_tdt(3).x >= l_tdt(1).x Then
            rtn = 2
        Else
            rtn = 1
        End If

        Return rtn

L0:
        MsgBox("Error LPat_Get(CAD部品)")
        Return -9

    End Function

End Module
