Imports System.Runtime.InteropServices.Marshal

''' <summary>
''' ブックのシート索引(初期設定.XLIdx)と、シートを Point3D に読み込む処理。
''' XLIdx(0).ctrl(0) = シート数、XLIdx(n) = n 番目のシート(Excel の Index)。ctrl(0) = 最終使用行 - 1、
''' ctrl(1) = シート種別(SheetType)、ctrl(行) = 9 (測点・x・y の揃ったデータ行) / -9、x(行)・y(行) = B・C 列。
''' </summary>
Module DAO関係

    ' データシート: A1 が "CAD作図設定" で 6 行目が 測点/x/y/z。退避中のシートは 1 行目に帯が入るので外れる。
    Private Function Sht_Kind(ByVal wSht As Excel.Worksheet) As SheetType
        ' One COM call pulls A1:D6 into a 1-based two-dimensional array, so V(1, 1) is A1 and V(6,
        ' 4) is D6, and the checks below read no more cells.
        Dim V As Object = wSht.Range("A1:D6").Value
        If XStr(V(1, 1)) = "路線計算ｼｰﾄ" Then Return SheetType.RData
        If XStr(V(1, 1)) = "CAD作図設定" AndAlso String.Join(",", V(6, 1), V(6, 2), V(6, 3), V(6, 4)) = "測点,x,y,z" Then Return SheetType.ZData
        Return SheetType.FData
    End Function

    ''' <summary>
    ''' Any failure, such as an index past the last sheet, reports FData, so callers always get a
    ''' sheet type back.
    ''' </summary>
    Public Function Sht_Sht_Chk(ByVal ShtIdx As Integer, ByVal xlapp As Excel.Application) As Integer
        Try
            Return Sht_Kind(xlapp.Sheets(ShtIdx))
        Catch ex As Exception
            Return SheetType.FData
        End Try
    End Function

    ''' <summary>
    ''' XLIdx(ShtIdx) をシートから作り直す。NEWW: 読込時(CAD作図基準は読込後に Read_Go_all が設定)、
    ''' CHG: 編集後(4 行目の CAD作図基準 SftSet も読み直す)。
    ''' </summary>
    Public Function XLS_shtidex_read(ByVal DeleTimerON As Dele_Timer_ON, ByVal DeleTimerOFF As Dele_Timer_OFF, ByVal xlapp As Excel.Application, ByVal ShtIdx As Integer, ByVal Mode As Operation) As Operation
        ' The result starts as NG, so an exception anywhere below leaves NG and the error text in
        ' JmpErrMsg for the caller to show.
        XLS_shtidex_read = Operation.NG
        If Not DeleTimerON Is Nothing Then DeleTimerON()
        Try
            Dim wSht As Excel.Worksheet = xlapp.Sheets(ShtIdx)
            Dim Kind As SheetType = Sht_Kind(wSht)
            ' The UsedRange row count is used as the last row and is at least 1, so the arrays
            ' below always have room for slot 1.
            Dim Last As Integer = Math.Max(wSht.UsedRange.Rows.Count, 1)
            Dim V As Object = Nothing
            ' Values are read only for data sheets tall enough to hold a data row. Otherwise V
            ' stays Nothing and every row below is marked NG.
            If Kind = SheetType.ZData AndAlso Last >= Exlcell.開始行 Then V = wSht.Range(wSht.Cells(1, Exlcell.測点), wSht.Cells(Last, Exlcell.ydata)).Value
            With XLIdx(ShtIdx)
                .SheetName = wSht.Name
                ' The arrays are sized Last + 1 so that a worksheet row number indexes them
                ' directly. Slot 0 is left unused as a row.
                ReDim .SftSet(1) : ReDim .ctrl(Last) : ReDim .x(Last) : ReDim .y(Last)
                ' Storing Last - 1 lets readers recover the last row as ctrl(0) + 1. Because slot
                ' 1 holds the sheet kind, the row loop starts at 2.
                .ctrl(0) = Last - 1 : .ctrl(1) = Kind
                For r As Integer = 2 To Last
                    .ctrl(r) = Operation.NG
                    ' A row is valid only if it is at or below the start row, its station text is
                    ' not empty, and both x and y are numeric. For example, "No.1", 10.5, "abc"
                    ' stays NG.
                    If r >= Exlcell.開始行 AndAlso V IsNot Nothing AndAlso XStr(V(r, 1)) <> "" AndAlso IsNumeric(V(r, 2)) AndAlso IsNumeric(V(r, 3)) Then
                        .ctrl(r) = Operation.OK : .x(r) = CDbl(V(r, 2)) : .y(r) = CDbl(V(r, 3))
                    End If
                Next
            End With
            ReleaseComObject(wSht)
            ' Only an edit (CHG) re-reads the row 4 reference. A NEWW read leaves it to the caller
            ' once all sheets are indexed.
            If Mode = Operation.CHG AndAlso Kind = SheetType.ZData Then sft_set(xlapp, ShtIdx, XLS_Sft_Rng_Read(xlapp, ShtIdx))
            XLS_shtidex_read = Operation.OK
        Catch ex As Exception
            JmpErrMsg.ErrMsg = "Error XLS_shtidex_read(DAO関係)"
            JmpErrMsg.ErrNo = 1
        Finally
            If Not DeleTimerOFF Is Nothing Then DeleTimerOFF()
        End Try
    End Function

    ''' <summary>
    ''' シート追加後: XLIdx をシート数 + 1 に合わせ、新しいシートを NEWW で索引に加える。
    ''' </summary>
    Public Function XLS_idx_add(ByVal DeleTimerON As Dele_Timer_ON, ByVal DeleTimerOFF As Dele_Timer_OFF, ByVal xlapp As Excel.Application) As Integer
        XLS_idx_add = Operation.NG
        If Not DeleTimerON Is Nothing Then DeleTimerON()
        Try
            ' Idx_ReSet does the work. This wrapper adds the timer callbacks and turns an
            ' exception into NG plus JmpErrMsg.
            XLS_idx_add = Idx_ReSet(xlapp)
        Catch ex As Exception
            JmpErrMsg.ErrMsg = "Error XLS_idx_add(DAO関係)"
            JmpErrMsg.ErrNo = 1
        Finally
            If Not DeleTimerOFF Is Nothing Then DeleTimerOFF()
        End Try
    End Function

    ' シート名で既存の索引を引き継ぎ、無いシートだけ読む(追加・移動・削除で共通)。
    Private Function Idx_ReSet(ByVal xlapp As Excel.Application) As Operation
        ' The old array is kept before XLIdx is replaced, so entries for existing sheets can be
        ' matched by name and carried over.
        Dim OldIdx() As XLIndex = XLIdx
        Dim wSheets As Excel.Sheets = xlapp.Sheets
        Dim Cnt As Integer = wSheets.Count
        Dim NewSht As New List(Of Integer)
        ReDim XLIdx(Cnt)
        ' Slot 0 holds the sheet count in ctrl(0), and slots 1 to Cnt line up with Excel sheet
        ' positions.
        XLIdx(0) = New XLIndex With {.SheetName = "", .ctrl = {Cnt}, .SftSet = New ControlPoint(1) {}, .x = {0.0}, .y = {0.0}}
        For i As Integer = 1 To Cnt
            Dim Nm As String = wSheets(i).Name
            ' The search starts at index 1, so slot 0, whose name is empty, is never matched. A
            ' renamed sheet finds no match and is read again from the sheet.
            Dim j As Integer = If(OldIdx Is Nothing, -1, Array.FindIndex(OldIdx, 1, Function(w) w.SheetName = Nm))
            If j > 0 Then
                XLIdx(i) = OldIdx(j)
            Else
                ' The read writes into the new XLIdx(i). A failed read returns NG at once and
                ' leaves the later slots unfilled.
                If XLS_shtidex_read(Nothing, Nothing, xlapp, i, Operation.NEWW) = Operation.NG Then Return Operation.NG
                NewSht.Add(i)
            End If
        Next
        ReleaseComObject(wSheets)
        ' CAD作図基準は全シートの索引が揃ってから(Read_Go_all と同じ順)
        For Each i As Integer In NewSht
            ' Only sheets read in this pass get their reference point set. Carried-over entries
            ' keep the one they already had.
            If XLIdx(i).ctrl(1) = SheetType.ZData Then sft_set(xlapp, i, XLS_Sft_Rng_Read(xlapp, i))
        Next
        Return Operation.OK
    End Function

    ' 新しいブック: 前のブックの索引は引き継がない。
    Public Function XLS_idex_New(ByVal xlapp As Excel.Application) As Integer
        ' Clearing XLIdx makes Idx_ReSet match nothing, so every sheet of the new book is read
        ' fresh.
        XLIdx = Nothing
        Return XLS_idx_add(Nothing, Nothing, xlapp)
    End Function

    Public Sub XLS_idex_ShtNm_Set(ByVal xlapp As Excel.Application)
        Try
            Dim wSheets As Excel.Sheets = xlapp.Sheets
            For i As Integer = 1 To wSheets.Count
                ' Names are refreshed by position only, and rows and flags are left unchanged.
                ' XLIdx must already have Count + 1 slots; if not, the out-of-range error goes to
                ' the message box.
                XLIdx(i).SheetName = wSheets(i).Name
            Next
            ReleaseComObject(wSheets)
        Catch ex As Exception
            MsgBox(ex.Message & " XLS_idex_ShtNm_Set")
        End Try
    End Sub

    Public Sub XLS_idx_NmChg(ByVal xlapp As Excel.Application, ByVal Idx As Integer)
        Try
            Dim wSht As Excel.Worksheet = xlapp.Sheets(Idx)
            XLIdx(Idx).SheetName = wSht.Name
            ReleaseComObject(wSht)
        Catch ex As Exception
            MsgBox(ex.Message & " XLS_idx_NmChg")
        End Try
    End Sub

    Public Sub XLS_idx_mov(ByVal xlapp As Excel.Application)
        Try
            ' Rebuilding by name makes each entry follow its sheet to the new position. The result
            ' is ignored here.
            Idx_ReSet(xlapp)
        Catch ex As Exception
            MsgBox(ex.Message & " XLS_idx_mov")
        End Try
    End Sub

    Public Sub XLS_idx_del(ByVal xlapp As Excel.Application)
        Try
            ' Same rebuild as for a move: the entry of the deleted sheet is not matched by any
            ' remaining sheet, so it is dropped.
            Idx_ReSet(xlapp)
        Catch ex As Exception
            MsgBox(ex.Message & " XLS_idx_del")
        End Try
    End Sub

    ''' <summary>
    ''' 計算フォームが Row 行に書いた点を索引に加える(ctrl(0) は Row - 1 まで進める)。
    ''' </summary>
    Public Function XLS_shtidex_add(ByVal ShtIdx As Integer, ByVal data As spacsv, ByVal Row As Integer) As Integer
        XLS_shtidex_add = Operation.NG
        Try
            With XLIdx(ShtIdx)
                Dim Old As Integer = .ctrl.Length
                ' Growing the arrays marks the gap rows NG. For example, with ctrl.Length 10 and
                ' Row 12, the arrays grow to 13 and rows 10 and 11 become NG.
                If Row >= Old Then
                    ReDim Preserve .ctrl(Row) : ReDim Preserve .x(Row) : ReDim Preserve .y(Row)
                    For r As Integer = Old To Row - 1 : .ctrl(r) = Operation.NG : Next
                End If
                .ctrl(Row) = Operation.OK : .x(Row) = data.x : .y(Row) = data.y
                ' ctrl(0) only ever grows, so writing a point above the current last row does not
                ' shrink the range that readers scan.
                If .ctrl(0) < Row - 1 Then .ctrl(0) = Row - 1
            End With
            XLS_shtidex_add = Operation.OK
        Catch ex As Exception
            JmpErrMsg.ErrMsg = "Error XLS_shtidex_add(DAO関係)"
            JmpErrMsg.ErrNo = 1
        End Try
    End Function

    ''' <summary>
    ''' データシートの点を行番号を添字にして返す(A～D 列: 測点, x, y, z)。索引で有効な行に ctrl0 = 9、
    ''' Operation.ADD なら選択範囲の行だけ。Count = 9 の行数。無ければ Nothing。
    ''' </summary>
    Public Function XLS_Sht_Rng_Read(ByVal xlapp As Excel.Application, ByVal ShtIdx As Integer, ByRef Count As Integer, ByVal Mode As Operation) As Point3D()
        XLS_Sht_Rng_Read = Nothing
        Count = 0
        Try
            ' The row range comes from the index, not from the sheet, so the index must be current
            ' before this is called.
            Dim Last As Integer = XLIdx(ShtIdx).ctrl(0) + 1
            If Last < Exlcell.開始行 Then Exit Function
            Dim wSht As Excel.Worksheet = xlapp.Sheets(ShtIdx)
            Dim V As Object = wSht.Range(wSht.Cells(1, Exlcell.測点), wSht.Cells(Last, Exlcell.zdata)).Value
            ReleaseComObject(wSht)
            Dim Sel(Last) As Boolean
            If Mode = Operation.ADD Then
                ' 選択範囲 "$A$7:$D$9"、"$7:$9"(行)、"$A:$D"(列)、複数エリアはカンマ区切り
                For Each Ar As String In xlapp.ActiveWindow.RangeSelection.Address.Split(","c)
                    ' Each area's row numbers are taken after the last "$". "$A$7:$D$9" gives 7
                    ' and 9, "$B$8" gives 8, and "$A:$D" gives 0 because Val of a letter is 0.
                    Dim Rw() As Integer = Array.ConvertAll(Ar.Split(":"c), Function(s) CInt(Val(s.Substring(s.LastIndexOf("$") + 1))))
                    ' A leading 0 means whole columns were selected, so every row up to Last is
                    ' chosen. Other ranges are clipped, so "$5:$30" with Last 20 selects rows 5 to
                    ' 20.
                    For r As Integer = Math.Max(Rw(0), 1) To Math.Min(If(Rw(0) = 0, Last, Rw(Rw.Length - 1)), Last)
                        Sel(r) = True
                    Next
                Next
            End If
            Dim XYZ(Last) As Point3D
            For r As Integer = Exlcell.開始行 To Last
                ' Every row from the start row is copied, valid or not. Only ctrl0 tells callers
                ' which rows count.
                XYZ(r).sten = XStr(V(r, 1)) : XYZ(r).x = XDbl(V(r, 2)) : XYZ(r).y = XDbl(V(r, 3)) : XYZ(r).z = XDbl(V(r, 4))
                If XLIdx(ShtIdx).ctrl(r) = Operation.OK AndAlso (Mode <> Operation.ADD OrElse Sel(r)) Then
                    XYZ(r).ctrl0 = Operation.OK
                    Count += 1
                End If
            Next
            ' When no row qualifies, the result stays Nothing, which callers treat as having no
            ' usable data.
            If Count > 0 Then XLS_Sht_Rng_Read = XYZ
        Catch ex As Exception
            MsgBox(ex.Message & " XLS_Sht_Rng_Read")
        End Try
    End Function

    ''' <summary>
    ''' データシート 4 行目の CAD作図基準: sten = 測点, x, y = CAD作図位置, Vec = 角度(度), r = 倍率。
    ''' </summary>
    Public Function XLS_Sft_Rng_Read(ByVal xlapp As Excel.Application, ByVal ShtIdx As Integer) As Point3D
        Dim P As Point3D
        ' sten is set to empty first, so a failed read returns a point with an empty station.
        P.sten = ""
        Try
            Dim wSht As Excel.Worksheet = xlapp.Sheets(ShtIdx)
            Dim V As Object = wSht.Range(wSht.Cells(Exlcell.CAD位置測点行, Exlcell.測点), wSht.Cells(Exlcell.CAD位置測点行, Exlcell.備考)).Value
            ReleaseComObject(wSht)
            ' The five cells from the station column onward map in order to station, x, y, angle
            ' and scale. Non-numeric cells become 0.
            P.sten = XStr(V(1, 1)) : P.x = XDbl(V(1, 2)) : P.y = XDbl(V(1, 3)) : P.Vec = XDbl(V(1, 4)) : P.r = XDbl(V(1, 5))
        Catch ex As Exception
            MsgBox(ex.Message & " XLS_Sft_Rng_Read")
        End Try
        Return P
    End Function

    ''' <summary>
    ''' 路線計算シートを Out_Line_Data_to_Excel の書いた形から読む。ctrl0 = 種別(LineCal)で、
    ''' 線形 100・標高 101・幅員 102・ﾌﾞﾚｰｷ 105 の順にまとめ、続けて各設定 200～204, 206～210 と任意測点 205。
    ''' 測点の無い行は飛ばす。何も無ければ Nothing。
    ''' </summary>
    Public Function XLS_Sht_Rng_Read_L(ByVal xlapp As Excel.Application, ByVal ShtIdx As Integer) As Point3D()
        XLS_Sht_Rng_Read_L = Nothing
        Try
            Dim wSht As Excel.Worksheet = xlapp.Sheets(ShtIdx)
            ' Last is at least the fixed settings height, so the settings cells read below are
            ' always inside V, even on a short sheet.
            Dim Last As Integer = Math.Max(wSht.UsedRange.Rows.Count, LineCal.路線ｼｰﾄ行)
            Dim V As Object = wSht.Range(wSht.Cells(1, 1), wSht.Cells(Last, LineCal.路線ｼｰﾄ列)).Value
            ReleaseComObject(wSht)
            Dim Rec As New List(Of Point3D)
            Dim P As Point3D
            ' 線形 A～F・標高 H～J・幅員 L～P は 6 行目から、ﾌﾞﾚｰｷ Z～AA は見出し 2 行の下(5 行目)から
            For Each Pat As LineCal In {LineCal.線形, LineCal.標高, LineCal.幅員, LineCal.ﾌﾞﾚｰｷ}
                Dim Sc As Integer = If(Pat = LineCal.線形, LineCal.LnSten, If(Pat = LineCal.標高, LineCal.HSten, If(Pat = LineCal.幅員, LineCal.WSten, LineCal.ﾌﾞﾚｰｷｾﾙ)))
                ' Rows with an empty station are skipped rather than ending the scan, so gaps
                ' inside a block are allowed.
                For r As Integer = If(Pat = LineCal.ﾌﾞﾚｰｷ, LineCal.ﾃﾞｰﾀ種別行 + 2, LineCal.線形ﾃﾞｰﾀ開始行) To Last
                    If XStr(V(r, Sc)) = "" Then Continue For
                    ' P is rebuilt for each row, so no field carries over from the previous
                    ' record.
                    P = L_Rec(Pat, V(r, Sc))
                    Select Case Pat
                        Case LineCal.線形
                            P.x = XDbl(V(r, LineCal.Lnx)) : P.y = XDbl(V(r, LineCal.Lny)) : P.Data(0) = XDbl(V(r, LineCal.LnR))
                            P.Data(1) = XDbl(V(r, LineCal.LnA1)) : P.Data(2) = XDbl(V(r, LineCal.LnA2))
                            ' A1 and A2 are kept twice: as numbers in Data, where text becomes 0,
                            ' and as the raw text in NSok.
                            P.NSok(1) = XStr(V(r, LineCal.LnA1)) : P.NSok(2) = XStr(V(r, LineCal.LnA2))
                        Case LineCal.標高
                            P.z = XDbl(V(r, LineCal.HH)) : P.Vec = XDbl(V(r, LineCal.HV))
                        Case LineCal.幅員
                            P.NSok(0) = XJoin(V, r, LineCal.WLW, LineCal.WRN)      ' 左幅員,左勾配,右幅員,右勾配
                        Case Else
                            P.x = XDbl(V(r, LineCal.BKLen))
                    End Select
                    Rec.Add(P)
                Next
            Next
            ' 各設定: R 列 4,6,8,10,12 行 = 200～204(204 の終点は 13 行目)、S 列 4～12 行 = 206～210
            For k As Integer = 0 To 9
                ' k = 0 to 4 walks every second row of the first settings column, and k = 5 to 9
                ' the same rows one column right. For example, k = 7 gives 測点項目行 + 4 in column 各設定
                ' + 1.
                Dim Rw As Integer = LineCal.測点項目行 + 2 * (k Mod 5), Cl As Integer = LineCal.各設定 + k \ 5
                If XStr(V(Rw, Cl)) = "" Then Continue For
                ' The type codes rely on 測点間隔 to +4 and 曲線部作図 to +4 being consecutive enumeration
                ' values.
                P = L_Rec(If(k < 5, LineCal.測点間隔 + k, LineCal.曲線部作図 + k - 5), V(Rw, Cl))
                If k < 2 Then P.x = XDbl(V(Rw, Cl)) ' 測点間隔・分割数は数値
                If k = 4 Then P.ctl = XStr(V(Rw + 1, Cl)) ' 計算測点の終点
                Rec.Add(P)
            Next
            ' 任意測点: R 列 16 行から、S～X = 左幅,左高ﾊﾟﾀｰﾝ,左ｵﾌｾｯﾄ高,右幅,右高ﾊﾟﾀｰﾝ,右ｵﾌｾｯﾄ高
            For r As Integer = LineCal.任意測点開始行 To Last
                If XStr(V(r, LineCal.各設定)) = "" Then Continue For
                P = L_Rec(LineCal.任意測点, V(r, LineCal.各設定))
                P.NSok(0) = XJoin(V, r, LineCal.LW, LineCal.RF)
                Rec.Add(P)
            Next
            If Rec.Count > 0 Then XLS_Sht_Rng_Read_L = Rec.ToArray
        Catch ex As Exception
            MsgBox(ex.Message & " XLS_Sht_Rng_Read_L")
        End Try
    End Function

    Private Function L_Rec(ByVal Pat As LineCal, ByVal Sten As Object) As Point3D
        Dim P As Point3D
        P.ctrl0 = Pat : P.sten = XStr(Sten)
        ' Every record goes through Line_New with ONN before any per-type field is set.
        P.Line_New(定数.ONN)
        Return P
    End Function

    ' セル値: 空は "" / 0、数値でない文字は 0
    Private Function XStr(ByVal v As Object) As String
        ' Numbers come back in their ToString form, so the cell value 12.5 yields "12.5".
        Return If(v Is Nothing, "", v.ToString)
    End Function
    Private Function XDbl(ByVal v As Object) As Double
        Return If(IsNumeric(v), CDbl(v), 0)
    End Function
    Private Function XJoin(ByVal V As Object, ByVal r As Integer, ByVal c1 As Integer, ByVal c2 As Integer) As String
        ' Each column from c1 to c2 gives one field, and empty cells give empty fields. Columns 12
        ' to 15 therefore always give three commas.
        Return String.Join(",", Enumerable.Range(c1, c2 - c1 + 1).Select(Function(c) XStr(V(r, c))))
    End Function

End Module
