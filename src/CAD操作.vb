' Draws survey points into a zwDrawCAD document as station labels, point marks and connecting
' straight or arc segments, and also writes length annotations. Points come either from a Point3D
' array (CAD_pdrw_Line) or from the active Excel sheet through XLS_Sht_Rng_Read (CAD_pdrw,
' CAD_Mrk_pdrw). Each drawing routine takes the same path: it gets the sheet shift from
' Sft_Set_Chk and re-applies text and mark sizes. It then swaps axes with SwapXY per 座標系 and can
' rebase points on SftLocal when OperationHelpMenu is -1 and PricChk is False. Finally it scales
' by X倍率/Y倍率, adds the shift and multiplies by 単位. Labels go into group GPDbIdx0 and marks into
' GPDbIdx1; only CAD_pdrw_Line fetches these through Ret_Grp_DB, while the Excel routines use
' whatever indices CadParameters already holds.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports zwDrawCAD

Module CAD操作

	''' <summary>
	''' Only cadDoc is checked; cadapp goes to get_propa as given, after lay_set has run on the
	''' document. CAD_Wrt_SLen calls this before it draws.
	''' </summary>
	Public Sub CAD_getdat(ByVal cadDoc As zwDrawCAD.Document, ByVal cadapp As zwDrawCAD.Application)
		If cadDoc Is Nothing Then Exit Sub
		
		Call lay_set(cadDoc)
		Call get_propa(cadapp)
		
	End Sub
	''' <summary>
	''' Reads the document's current scalable text size and mark size and writes the same values
	''' straight back. The text size is routed through CadParameters.TxSize(0) to (3), while the
	''' mark size passes only through locals. Any failure ends in a message box instead of
	''' propagating, so the calling routine goes on drawing.
	''' </summary>
	Public Sub Set_Mrk_Chr_Size(ByVal cdDoc As zwDrawCAD.Document)
		Dim TpX0, ZmX0, ZmY0 As Double
		
		On Error GoTo Err_Set_Mrk_Chr_Size
		If cdDoc Is Nothing Then Exit Sub
		
		With cdDoc
			.GetSysModalScalableTextSize(CadParameters.TxSize(0), CadParameters.TxSize(1), CadParameters.TxSize(2), CadParameters.TxSize(3))
			.SetSysModalScalableTextSize(CadParameters.TxSize(0), CadParameters.TxSize(1), CadParameters.TxSize(2), CadParameters.TxSize(3))
			
			.GetSysModalMarkSize(TpX0, ZmX0, ZmY0)
			.SetSysModalMarkSize(TpX0, ZmX0, ZmY0)
		End With
		
		Exit Sub
Err_Set_Mrk_Chr_Size: 
		
		MsgBox("Error Set_Mrk_Chr_Size(CAD操作)")
		
	End Sub
	''' <summary>
	''' Draws each point of InXYZ as a label and a mark and joins it to the next point with a
	''' straight line or an arc; the last point gets no segment. SftId selects the sheet shift,
	''' InDownP is the drop point, and LWrite forces straight lines even where arcs are defined.
	''' </summary>
	Public Sub CAD_pdrw_Line(ByVal InXYZ() As 初期設定.Point3D, ByVal CentXYZ As 初期設定.Point3D, ByVal cadDoc As zwDrawCAD.Document, ByVal SftId As Integer, ByVal StenLen As Double, ByVal Pat As String, ByVal DraPat As 初期設定.LineCurveFlag, ByVal InDownP As zwDrawCAD.DPoint, ByVal LWrite As Boolean)
		'線計画描画のルーチン
		Dim i, TxtIdx As Integer
		Dim Scolor, PntX, PntY, Ang As Double
		Dim DwnP As zwDrawCAD.DPoint
		Dim SftX As Double
		Dim SftY As Double
		Dim UpXY2 As 初期設定.Point3D
		Dim CentXY2 As 初期設定.Point3D
		Dim XY_CntN As 初期設定.Point3D
		Dim XY_Cent2 As 初期設定.Point3D
		Dim SrcXY2 As 初期設定.Point3D
		Dim NextXY2 As 初期設定.Point3D
		Dim ClmNam As String
		Dim XY_CentR2 As 初期設定.Point3D
		Dim Bst_Sten As Double
		
		' A Nothing array leaves the group indices in CadParameters untouched; an empty array
		' still fetches them below but draws nothing.
		If InXYZ Is Nothing Then Exit Sub
		
		Try
			DwnP = New DPoint
			If Not InDownP Is Nothing Then
				DwnP = InDownP
			End If
			
			UpXY2 = New 初期設定.Point3D
			XY_Cent2 = New 初期設定.Point3D
			CentXY2 = New 初期設定.Point3D
			SrcXY2 = New 初期設定.Point3D
			NextXY2 = New 初期設定.Point3D
			
			Sft_Set_Chk(SftX, SftY, SftId)
			
			' For a positive DraPat the sheet shift is dropped; placement then comes from the drop
			' point in the i = 0 block below.
			If DraPat > 0 Then
				SftX = 0
				SftY = 0
			End If
			
			Set_Mrk_Chr_Size(cadDoc)
			
			'線
			If CadParameters.線描画 = 10 Then
				' GPDbIdx2 is refreshed only when 線描画 is 10, and GPDbIdx0 only when 測点描画 is not
				' -10. Otherwise the index from an earlier call stays in CadParameters, and labels
				' still go to that GPDbIdx0.
				CadParameters.GPDbIdx2 = Ret_Grp_DB(cadDoc)
			End If
			
			'測点
			If CadParameters.測点描画 <> -10 Then
				CadParameters.GPDbIdx0 = Ret_Grp_DB(cadDoc)
			End If
			
			'マークデータベース取得
			CadParameters.GPDbIdx1 = Ret_Grp_DB(cadDoc)
			
			' CentXY2 is computed once; inside the loop it is moved into the local system only at
			' i = 0, so later passes do not transform it again.
			CentXY2 = SwapXY(CentXYZ, CadParameters.座標系)
			
			For i = 0 To InXYZ.Length - 1
				
				' SrcXY2 keeps the label text, which is put back on UpXY2 after the transforms.
				SrcXY2.sten = DspSten_Get_From_DspSokt(InXYZ(i), Pat, 0)
				SrcXY2.x = InXYZ(i).x
				SrcXY2.y = InXYZ(i).y
				SrcXY2.z = InXYZ(i).z
				UpXY2 = SwapXY(SrcXY2, CadParameters.座標系)
				
				' Only x and y of the next point are copied. On the last point XY_Cent2 keeps the
				' previous value, but no segment starts there.
				If i < InXYZ.Length - 1 Then
					NextXY2.x = InXYZ(i + 1).x
					NextXY2.y = InXYZ(i + 1).y
					XY_Cent2 = SwapXY(NextXY2, CadParameters.座標系)
				End If
				
				
				XY_CntN = New 初期設定.Point3D
				
				XY_CentR2 = New 初期設定.Point3D
				
				If i < InXYZ.Length - 1 Then
					' A Vec other than -999 on the next point means an arc into it. cal_Zrote
					' combines that point, the vector (r, 0, 0) and angle Vec into XY_CntN, which
					' serves below as the arc center.
					If InXYZ(i + 1).Vec <> -999 Then
						XY_CentR2.DtSet(InXYZ(i + 1).r, 0, 0)
						XY_CntN = cal_Zrote(InXYZ(i + 1), XY_CentR2, InXYZ(i + 1).Vec)
						XY_CntN = SwapXY(XY_CntN, CadParameters.座標系)
					End If
				End If
				
				' Points are rebased on the local origin SftLocal(0)(0) through Cal_Zzrte and
				' cal_add. 縦断 and 横断 use angle 0; every other pattern uses SftLocal(0)(1).z.
				' XY_CntN is moved only when its Data is set.
				If OperationHelpMenu = -1 AndAlso CadParameters.PricChk = False Then
					If DraPat = 初期設定.LineCurveFlag.縦断 OrElse DraPat = 初期設定.LineCurveFlag.横断 Then
						UpXY2 = cal_add(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), UpXY2, 0))
						XY_Cent2 = cal_add(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), XY_Cent2, 0))
						If i = 0 Then CentXY2 = cal_add(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), CentXY2, 0))
						If XY_CntN.Data IsNot Nothing Then
							XY_CntN = cal_add(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), XY_CntN, 0))
						End If
					Else
						UpXY2 = cal_add(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), UpXY2, 初期設定.SftLocal(0)(1).z))
						XY_Cent2 = cal_add(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), XY_Cent2, 初期設定.SftLocal(0)(1).z))
						If i = 0 Then CentXY2 = cal_add(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), CentXY2, 初期設定.SftLocal(0)(1).z))
						If XY_CntN.Data IsNot Nothing Then
							XY_CntN = cal_add(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), XY_CntN, 初期設定.SftLocal(0)(1).z))
						End If
					End If
				End If
				
				If i < InXYZ.Length - 1 Then
					
					' Ang and Scolor are the angles from the arc center to the two segment ends.
					' Which end is which flips when 座標系 is 2 and flips again when the next point's
					' ctrl0 is 5. With 座標系 2 and ctrl0 5, Ang points to the next point, as with
					' any other 座標系 and ctrl0 not 5.
					If InXYZ(i + 1).Vec <> -999 Then
						If CadParameters.座標系 = 2 Then
							If InXYZ(i + 1).ctrl0 = 5 Then
								Ang = cal_ang(XY_CntN, XY_Cent2)
								Scolor = cal_ang(XY_CntN, UpXY2)
							Else
								Ang = cal_ang(XY_CntN, UpXY2)
								Scolor = cal_ang(XY_CntN, XY_Cent2)
							End If
						Else
							If InXYZ(i + 1).ctrl0 = 5 Then
								Ang = cal_ang(XY_CntN, UpXY2)
								Scolor = cal_ang(XY_CntN, XY_Cent2)
							Else
								Ang = cal_ang(XY_CntN, XY_Cent2)
								Scolor = cal_ang(XY_CntN, UpXY2)
							End If
						End If
					End If
				End If
				UpXY2.sten = SrcXY2.sten
				' With 測点描画 15, 桁数 2 and z 12.3456, the label becomes sten followed by " : 12.35";
				' IP平面 drawings never show the height.
				If 初期設定.CadParameters.測点描画 = 15 AndAlso DraPat <> 初期設定.LineCurveFlag.IP平面 Then
					Bst_Sten = System.Math.Round(UpXY2.z, 初期設定.CadParameters.桁数, MidpointRounding.AwayFromZero)
					ClmNam = Bst_Sten.ToString
					UpXY2.sten = UpXY2.sten & " : " & ClmNam
				End If
				' Example: x 10, X倍率 2, SftX 5 and 単位 1000 give PntX 25000 before the drop-point
				' offset.
				PntX = (UpXY2.x * CadParameters.X倍率 + SftX) * CadParameters.単位
				PntY = (UpXY2.y * CadParameters.Y倍率 + SftY) * CadParameters.単位
				
				' At the first point only, the scaled center is subtracted from the drop point so
				' the center lands on it. Example: center x 100, scales 1 and DwnP.x 500 give 400,
				' so a point at x 110 is drawn at 510.
				If i = 0 AndAlso CInt(DraPat) > 0 Then
					If CentXYZ.Sokt IsNot Nothing Then
						DwnP.x = DwnP.x - ((CentXY2.x * CadParameters.X倍率 + SftX) * CadParameters.単位)
						DwnP.y = DwnP.y - ((CentXY2.y * CadParameters.Y倍率 + SftY) * CadParameters.単位)
					End If
				End If
				' Label and mark share one position, in groups GPDbIdx0 and GPDbIdx1.
				TxtIdx = cadDoc.AddGroupfixedtext(CadParameters.GPDbIdx0, UpXY2.sten, PntX + DwnP.x, PntY + DwnP.y, CadParameters.文字角, 初期設定.CAD_Para.文字0)
				cadDoc.AddGroupmark2(CadParameters.GPDbIdx1, PntX + DwnP.x, PntY + DwnP.y, CadParameters.ﾏｰｸ)
				' LWrite forces l_wrt. Otherwise a next-point Vec of -999 gives a straight line,
				' and any other Vec gives an arc around XY_CntN from Ang to Scolor. Every segment
				' gets DwnP, so it lines up with the labels.
				If i < InXYZ.Length - 1 Then
					If LWrite Then
						Call l_wrt(cadDoc, UpXY2, XY_Cent2, SftId, DraPat, DwnP)
					Else
						If InXYZ(i + 1).Vec = -999 Then
							Call l_wrt(cadDoc, UpXY2, XY_Cent2, SftId, DraPat, DwnP)
						Else
							Call Line_R_wrt(cadDoc, XY_CntN, Ang, Scolor, SftId, DraPat, DwnP)
						End If
					End If
				End If
			Next
			
		Catch ex As Exception
			' An exception stops the remaining points; items already added stay in the document.
			MsgBox(ex.Message & " CAD_pdrw_Line")
		End Try
	End Sub
	''' <summary>
	''' Draws the active sheet's points, read with Operation.ALL, for each row whose XLIdx(Idx).ctrl
	''' is 9. The sheet index selects both the data and the shift.
	''' </summary>
	Public Sub CAD_pdrw(ByVal cadDoc As zwDrawCAD.Document, ByVal msgxlapp As Excel.Application)
		
		Dim UpXY2, CentXY2 As 初期設定.Point3D
		Dim SrcXY2, NextXY2 As 初期設定.Point3D
		Dim SftX, SftY As Double
		Dim ClmNam As String
		Dim Bst_Sten As Double
		Dim Idx, i As Integer
		Dim TxtIdx As Integer
		Dim ActSht As Excel.Worksheet
		
		On Error GoTo err_CAD_pdrw
		
		UpXY2 = New 初期設定.Point3D
		CentXY2 = New 初期設定.Point3D
		
		With msgxlapp
			ActSht = .ActiveSheet
			Idx = ActSht.Index '(ｼｰﾄｲﾝﾃﾞｯｸｽ)
			
			Sft_Set_Chk(SftX, SftY, Idx)
			Call Set_Mrk_Chr_Size(cadDoc)
			
			Dim XYZ() As 初期設定.Point3D = XLS_Sht_Rng_Read(msgxlapp, Idx, 0, 初期設定.Operation.ALL)
			
			' Indices below 7 are never drawn.
			For i = 7 To XYZ.Length - 1
				If XLIdx(Idx).ctrl(i) = 9 Then
					SrcXY2.sten = XYZ(i).sten
					SrcXY2.x = XYZ(i).x
					SrcXY2.y = XYZ(i).y
					SrcXY2.z = XYZ(i).z
					
					UpXY2 = SwapXY(SrcXY2, CadParameters.座標系)
					If i < XYZ.Length - 1 Then
						NextXY2.x = XYZ(i + 1).x
						NextXY2.y = XYZ(i + 1).y
						CentXY2 = SwapXY(NextXY2, CadParameters.座標系)
					End If
					
					' There is no 縦断/横断 case here; the rebase always uses angle SftLocal(0)(1).z.
					If OperationHelpMenu = -1 And CadParameters.PricChk = False Then
						UpXY2 = cal_add(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), UpXY2, 初期設定.SftLocal(0)(1).z))
						CentXY2 = cal_add(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), CentXY2, 初期設定.SftLocal(0)(1).z))
					End If
					
					If CadParameters.測点描画 = 15 Then
						' Digits come from XlsSettings.桁数, not from CadParameters.桁数 as in
						' CAD_pdrw_Line.
						Bst_Sten = System.Math.Round(UpXY2.z, 初期設定.XlsSettings.桁数, MidpointRounding.AwayFromZero)
						ClmNam = Bst_Sten.ToString
						UpXY2.sten = UpXY2.sten & " : " & ClmNam
					End If
					
					TxtIdx = cadDoc.AddGroupfixedtext(CadParameters.GPDbIdx0, UpXY2.sten, (UpXY2.x * CadParameters.X倍率 + SftX) * CadParameters.単位, (UpXY2.y * CadParameters.Y倍率 + SftY) * CadParameters.単位, CadParameters.文字角, 初期設定.CAD_Para.文字0)
					
					cadDoc.AddGroupmark2(CadParameters.GPDbIdx1, (UpXY2.x * CadParameters.X倍率 + SftX) * CadParameters.単位, (UpXY2.y * CadParameters.Y倍率 + SftY) * CadParameters.単位, CadParameters.ﾏｰｸ)
					' A line to the next row needs i below ctrl(0) + 1, 線描画 10 and a next-row ctrl
					' other than -9. l_wrt gets DraPat 0 and no drop point, so no offset applies.
					If i < XLIdx(Idx).ctrl(0) + 1 Then
						If CadParameters.線描画 = 10 And (XLIdx(Idx).ctrl(i + 1) <> -9) Then
							Call l_wrt(cadDoc, UpXY2, CentXY2, Idx, 0, Nothing)
						End If
					End If
				End If
			Next
			
		End With
		
		GoTo end_CAD_pdrw
' A failing statement shows an error message and ends the drawing, so a bad row is reported
' rather than drawn.
err_CAD_pdrw: 
		MsgBox("Error CAD_pdrw(CAD操作) " & Err.Description)
		Resume end_CAD_pdrw
end_CAD_pdrw: 
		' Reached after success and, through Resume, after an error, so the worksheet reference is
		' released on both paths.
		If ActSht IsNot Nothing Then Marshal.ReleaseComObject(ActSht)
		
	End Sub
	''' <summary>
	''' Draws points read with Operation.ADD whose own ctrl0 is 9, linking each drawn point to the
	''' previously drawn one instead of to the next row.
	''' </summary>
	Public Sub CAD_Mrk_pdrw(ByVal cadDoc As zwDrawCAD.Document, ByVal msgxlapp As Excel.Application)
		
		Dim UpXY2, CentXY2 As 初期設定.Point3D
		Dim SftX, SftY As Double
		Dim ClmNam As String
		Dim Bst_Sten As Double
		Dim Idx, i As Integer
		Dim TxtIdx As Integer
		Dim ActSht As Excel.Worksheet
		
		On Error GoTo err_CAD_pdrw
		
		UpXY2 = New 初期設定.Point3D
		
		With msgxlapp
			ActSht = .ActiveSheet
			Idx = ActSht.Index '(ｼｰﾄｲﾝﾃﾞｯｸｽ)
			
			Sft_Set_Chk(SftX, SftY, Idx)
			Call Set_Mrk_Chr_Size(cadDoc)
			
			Dim XYZ() As 初期設定.Point3D = XLS_Sht_Rng_Read(msgxlapp, Idx, 0, 初期設定.Operation.ADD)
			' A Nothing result skips straight to the release.
			If XYZ Is Nothing Then GoTo end_CAD_Mrk_pdrw
			
			' CentXY2 carries the previously drawn point, and the -9 start means the first point
			' gets no line. Rows with another ctrl0 are skipped without resetting it, so lines
			' bridge over them.
			CentXY2.ctrl0 = -9
			For i = 7 To XYZ.Length - 1
				If XYZ(i).ctrl0 = 9 Then
					UpXY2.ctrl0 = 9
					UpXY2.sten = XYZ(i).sten
					UpXY2.x = XYZ(i).x
					UpXY2.y = XYZ(i).y
					UpXY2.z = XYZ(i).z
					
					UpXY2 = SwapXY(UpXY2, CadParameters.座標系)
					If OperationHelpMenu = -1 And CadParameters.PricChk = False Then
						UpXY2 = cal_add(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), UpXY2, 初期設定.SftLocal(0)(1).z))
					End If
					If CadParameters.測点描画 = 15 Then
						Bst_Sten = System.Math.Round(UpXY2.z, 初期設定.XlsSettings.桁数, MidpointRounding.AwayFromZero)
						ClmNam = Bst_Sten.ToString
						UpXY2.sten = UpXY2.sten & " : " & ClmNam
					End If
					
					' Text style is 0 here, while the other routines pass CAD_Para.文字0.
					TxtIdx = cadDoc.AddGroupfixedtext(CadParameters.GPDbIdx0, UpXY2.sten, (UpXY2.x * CadParameters.X倍率 + SftX) * CadParameters.単位, (UpXY2.y * CadParameters.Y倍率 + SftY) * CadParameters.単位, CadParameters.文字角, 0)
					
					cadDoc.AddGroupmark2(CadParameters.GPDbIdx1, (UpXY2.x * CadParameters.X倍率 + SftX) * CadParameters.単位, (UpXY2.y * CadParameters.Y倍率 + SftY) * CadParameters.単位, CadParameters.ﾏｰｸ)
					
					' The line runs from the previous point to this one, only when 線描画 is 10 and
					' that point's ctrl0 is 9.
					If CadParameters.線描画 = 10 And (CentXY2.ctrl0 = 9) Then
						Call l_wrt(cadDoc, CentXY2, UpXY2, Idx, 0, Nothing)
					End If
					CentXY2 = UpXY2
				End If
			Next
			
		End With
		
		GoTo end_CAD_Mrk_pdrw
err_CAD_pdrw: 
		MsgBox("Error CAD_Mrk_pdrw(CAD操作) " & Err.Description)
		Resume end_CAD_Mrk_pdrw
end_CAD_Mrk_pdrw: 
		If ActSht IsNot Nothing Then Marshal.ReleaseComObject(ActSht)
		
	End Sub
	''' <summary>
	''' Writes S_Len as text at p2 in group CADDB. It is aligned with the straight p0 to p1 when
	''' L_Flg is True, or with the arc given by p0, p1 and p2 otherwise.
	''' </summary>
	Public Sub CAD_Wrt_SLen(ByVal cdDoc As zwDrawCAD.Document, ByVal CADDB As Integer, ByVal p0 As 初期設定.Point3D, ByVal p1 As 初期設定.Point3D, ByVal p2 As 初期設定.Point3D, ByVal S_Len As Double, ByVal L_Flg As Boolean, ByVal ShtIdx As Integer)
		'S_Lenを表示するルーチン
		Dim A_Cent As 初期設定.Point3D
		Dim ANG As Double
		Dim DspAng As Double
		Dim S_Len2 As String
		Dim SftX, SftY As Double
		
		On Error GoTo Err_CAD_Wrt_SLen
		
		' CAD_getdat is given the document's own Application.
		CAD_getdat(cdDoc, cdDoc.Application)
		Sft_Set_Chk(SftX, SftY, ShtIdx)
		
		Call Set_Mrk_Chr_Size(cdDoc)
		
		A_Cent = SwapXY(p2, CadParameters.座標系)
		p0 = SwapXY(p0, CadParameters.座標系)
		p1 = SwapXY(p1, CadParameters.座標系)
		
		If OperationHelpMenu = -1 And CadParameters.PricChk = False Then
			A_Cent = cal_add(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), A_Cent, 初期設定.SftLocal(0)(1).z))
			p0 = cal_add(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), p0, 初期設定.SftLocal(0)(1).z))
			p1 = cal_add(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), Cal_Zzrte(SwapXY(ControlToPoint3D(初期設定.SftLocal(0)(0)), CadParameters.座標系), p1, 初期設定.SftLocal(0)(1).z))
		End If
		
		If L_Flg = True Then
			' 直線の場合
			ANG = cal_ang(p0, p1)
		Else
			' 円の場合
			Dim Pp As 初期設定.Point3D
			
			' Get_Cir_P derives a point from p0, p1 and A_Cent; the text angle is cal_ang(Pp,
			' A_Cent) turned back a quarter turn.
			Pp = Get_Cir_P(p0, p1, A_Cent)
			ANG = cal_ang(Pp, A_Cent) - System.Math.PI / 2
		End If
		
		' Angles above 90° up to 270° are turned by 180° so the text does not read upside down.
		' For example 135° becomes -45°, while 300° and negative angles stay as they are.
		If ANG > System.Math.PI / 2 And ANG <= System.Math.PI * 3 / 2 Then ANG = ANG - System.Math.PI
		' The length is shown with the number of digits set by CadParameters.桁数.
		S_Len2 = Format(S_Len, MakeFormatPattern(CadParameters.桁数))

		' Radians become degrees for AddGroupfixedtext; -π/4 gives -45.
		DspAng = ANG / System.Math.PI * 180
		
		cdDoc.AddGroupfixedtext(CADDB, S_Len2, (A_Cent.x * CadParameters.X倍率 + SftX) * CadParameters.単位, (A_Cent.y * CadParameters.Y倍率 + SftY) * CadParameters.単位, DspAng, 初期設定.CAD_Para.文字1)
		
		Exit Sub
Err_CAD_Wrt_SLen: 
		
		' The message omits Err.Description, unlike the drawing routines above.
		MsgBox("Error CAD_Wrt_SLen(CAD操作)")
		
	End Sub
	
End Module
