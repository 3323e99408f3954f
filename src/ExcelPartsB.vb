''' <summary>
''' Drives Excel through COM interop, mostly on the active sheet or on a parts sheet found by name.
''' Get_Selected_Range turns selection addresses into text entries, and Get_XL_Table turns col:row
''' entries of the same shape into numeric start/end tables. Get_XL_Cell_Data reads the first such
''' rectangle into a grid of text, alignment, font size, size, borders, number format and merge
''' extents, and XL_Merge_Chk then clears the borders inside each merged block of that grid. The
''' parts-sheet routines check, list and search column entries, with Get_Parts_No splitting a
''' numeric prefix from its unit and Set_Parts turning matched rows into result records. Status
''' results use 9 for success and -9 for failure or nothing found.
''' </summary>
Module ExcelPartsB
    ''' <summary>
    ''' 入力済データの更新
    ''' </summary>
    ''' <param name="xlapp">エクセルアプリケーション</param>
    Public Sub DMY_Write(ByVal xlapp As Excel.Application, ByVal M_form As fm_main)
        ' Writes the cell at row 6, column Exlcell.路線行 of the active sheet with the value just
        ' read from it, so Excel registers an edit on that cell. M_form.IntStep is -100 during the
        ' write and 100 once it succeeds; if the read or write throws, IntStep stays at -100 and
        ' the outer Catch discards the error without a message.
        Try
            Dim xlsht As Excel.Worksheet = xlapp.ActiveSheet

            Dim MarkRng As Excel.Range
            MarkRng = xlsht.Cells(6, Exlcell.路線行)
            Try
                M_form.IntStep = -100

                Dim tempStr As String

                tempStr = MarkRng.Value
                MarkRng.Value = tempStr

                M_form.IntStep = 100
            Finally
                ' Releasing in Finally frees the sheet and range references even when the write
                ' fails.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(xlsht)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(MarkRng)
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns one string per area of the current selection, built from its absolute address. With
    ''' RowFlg True each reference adds the text after its first $ (column letters, or the row
    ''' number for whole-row references); with RowFlg False it adds column number and row as
    ''' col:row. Example: $B$3:$D$5 gives 2:3,4:5, with RowFlg False and B,D, with RowFlg True.
    ''' Every piece ends with a comma.
    ''' </summary>
    Public Function Get_Selected_Range(ByVal xlapp As Excel.Application, ByVal RowFlg As Boolean) As String()

        Dim Str() As String = Nothing
        Try
            Dim SelWin As Excel.Window
            SelWin = xlapp.ActiveWindow
            Dim SelRng As Excel.Range
            SelRng = SelWin.RangeSelection
            Dim tmpadr As String = SelRng.Address
            System.Runtime.InteropServices.Marshal.ReleaseComObject(SelRng)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(SelWin)

            Dim Adr() As String
            ' A multi-area selection comes back as one address with the areas separated by commas,
            ' so the result array gets one slot per area.
            Adr = tmpadr.Split(",")

            ReDim Str(Adr.Length - 1)

            Dim iA As Integer, iR As Integer
            Dim TStr() As String
            Dim tmpStr() As String
            Dim col As Integer

            For iA = 0 To Adr.Length - 1
                TStr = Adr(iA).Split(":")

                Str(iA) = ""
                For iR = 0 To TStr.Length - 1
                    ' Splitting $B$3 on $ gives an empty first part, then B, then 3, so index 1 is
                    ' the column letters and index 2 the row.
                    tmpStr = TStr(iR).Split("$")
                    If RowFlg Then
                        Str(iA) = Str(iA) & tmpStr(1) & ","
                    Else
                        ' References with a single $ part, such as $3 or $B from whole-row or
                        ' whole-column selections, have fewer than three pieces and are skipped in
                        ' col:row mode, which can leave that area's string empty.
                        If (tmpStr.Length > 2) Then
                            ' The column number comes from Excel resolving this single reference
                            ' rather than from converting the letters here.
                            col = xlapp.Range(TStr(iR)).Column

                            Str(iA) = Str(iA) & col.ToString & ":" & tmpStr(2) & ","
                        End If
                    End If
                Next
            Next
            Get_Selected_Range = Str
        Catch ex As Exception
            ' Any failure shows a message box and the function returns Nothing, since the result
            ' is only assigned after the loop completes.
            MsgBox(ex.Message & " Get_Selected_Range(ｴｸｾﾙ部品１)")
        End Try
    End Function
    ''' <summary>
    ''' エクセル範囲
    ''' </summary>
    ''' <param name="XLRange">エクセル範囲を指定</param>
    ''' <returns>開始位置、終了位置の列、行を返す</returns>
    Public Function Get_XL_Table(ByVal XLRange() As String) As Integer()()

        ' Turns each col:row text into four integers: start column, end column, start row, end
        ' row. Example: start 2:3 and end 4:5 give {2, 4, 3, 5}. A parse failure jumps to L0 at
        ' the very end, so the function then returns Nothing.
        On Error GoTo L0

        Dim iLR As Integer, iC As Integer, iR As Integer

        Dim XTbl(XLRange.Length - 1)() As Integer
        For iLR = 0 To XLRange.Length - 1
            ReDim XTbl(iLR)(3)

            Dim strPOS() As String = 関数.Del_Space_Matrix(XLRange(iLR).Split(","), 1)
            ' When the comma split does not leave exactly two entries after 関数.Del_Space_Matrix,
            ' the area is treated as one cell and its first entry serves as both start and end.
            If strPOS.Length <> 2 Then
                ReDim Preserve strPOS(1)
                strPOS(1) = strPOS(0)
            End If

            Dim PosS() As String = 関数.Del_Space_Matrix(strPOS(0).Split(":"), 1)
            ' An entry without exactly two parts around the colon ends the loop: the current row
            ' keeps its zeros, later rows stay Nothing, and the partly filled table is still
            ' returned.
            If PosS.Length <> 2 Then Exit For

            Dim PosE() As String = 関数.Del_Space_Matrix(strPOS(1).Split(":"), 1)
            If PosE.Length <> 2 Then Exit For

            XTbl(iLR)(0) = Integer.Parse(PosS(0))
            XTbl(iLR)(1) = Integer.Parse(PosE(0))
            XTbl(iLR)(2) = Integer.Parse(PosS(1))
            XTbl(iLR)(3) = Integer.Parse(PosE(1))
        Next

        Return XTbl
L0:
    End Function

    ''' <summary>
    ''' Captures content and formatting for the rectangle in XL_Table(0) only; other entries are not
    ''' read. The outer index follows the column and the inner index the row, so XLData(c)(r) is the
    ''' cell at start column + c, start row + r. Any exception makes the function return Nothing.
    ''' </summary>
    Public Function Get_XL_Cell_Data(ByVal xlapp As Excel.Application, ByVal XL_Table As Integer()()) As XLCellData()()

        Dim Xl_RngMgn As Excel.Worksheet = Nothing
        Dim XL_Rng As Excel.Range = Nothing
        Dim XL_Font As Excel.Font = Nothing
        Dim XL_Brdr As Excel.Borders = Nothing
        Dim XL_MergeCells As Excel.Range = Nothing
        Dim XL_StartCell As Excel.Range = Nothing
        Dim XL_EndCell As Excel.Range = Nothing

        Try

            ' One outer slot per column: columns 2 to 4 give indexes 0 to 2.
            Dim XLData(XL_Table(0)(1) - XL_Table(0)(0))() As 初期設定.XLCellData
            Dim iC As Integer, iR As Integer, i As Integer

            Xl_RngMgn = xlapp.ActiveSheet

            With Xl_RngMgn
                Dim xlRow As Integer = 0

                For iC = XL_Table(0)(0) To XL_Table(0)(1)
                    Dim xlCol As Integer = 0

                    For iR = XL_Table(0)(2) To XL_Table(0)(3)
                        ' The inner array is resized to the row count on each pass; Preserve keeps
                        ' the entries already filled for this column.
                        ReDim Preserve XLData(xlRow)(XL_Table(0)(3) - XL_Table(0)(2))
                        XL_Rng = .Cells(iR, iC)

                        XLData(xlRow)(xlCol).Text = XL_Rng.Value
                        XLData(xlRow)(xlCol).TextHAlign = XL_Rng.HorizontalAlignment
                        XLData(xlRow)(xlCol).TextVAlign = XL_Rng.VerticalAlignment

                        XL_Font = XL_Rng.Font
                        XLData(xlRow)(xlCol).FontSize = XL_Font.Size
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(XL_Font)

                        ' Width and Height are the cell's size in points as Excel reports it.
                        XLData(xlRow)(xlCol).Width = XL_Rng.Width
                        XLData(xlRow)(xlCol).Height = XL_Rng.Height

                        XL_Brdr = XL_Rng.Borders


                        ' Each edge's LineStyle is stored as read; XL_Merge_Chk later sets the
                        ' edges inside merged blocks to xlLineStyleNone.
                        XLData(xlRow)(xlCol).LineT = XL_Brdr.Item(Excel.XlBordersIndex.xlEdgeTop).LineStyle
                        XLData(xlRow)(xlCol).LineB = XL_Brdr.Item(Excel.XlBordersIndex.xlEdgeBottom).LineStyle
                        XLData(xlRow)(xlCol).LineL = XL_Brdr.Item(Excel.XlBordersIndex.xlEdgeLeft).LineStyle
                        XLData(xlRow)(xlCol).LineR = XL_Brdr.Item(Excel.XlBordersIndex.xlEdgeRight).LineStyle

                        System.Runtime.InteropServices.Marshal.ReleaseComObject(XL_Brdr)

                        XLData(xlRow)(xlCol).NumberFormatLocal = XL_Rng.NumberFormatLocal

                        XLData(xlRow)(xlCol).MergeCells = XL_Rng.MergeCells
                        XL_MergeCells = XL_Rng.MergeArea
                        ' Address with no arguments gives an absolute A1 reference, such as
                        ' $B$3:$D$4 for a merged block or $B$3 for a plain cell.
                        XLData(xlRow)(xlCol).MergeArea = XL_MergeCells.Address(,,, )
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(XL_MergeCells)

                        System.Runtime.InteropServices.Marshal.ReleaseComObject(XL_Rng)

                        ' Splitting on both $ and : turns $B$3:$D$4 into six parts (empty, B, 3,
                        ' empty, D, 4); a single-cell address gives only three, so the start
                        ' column and row are copied into the end slots.
                        Dim tmpSt() As String = XLData(xlRow)(xlCol).MergeArea.Split("$"c, ":"c)
                        If tmpSt.Length <= 3 Then
                            ReDim Preserve tmpSt(5)
                            tmpSt(4) = tmpSt(1)
                            tmpSt(5) = tmpSt(2)
                        End If
                        Dim StStr As String = tmpSt(1) & tmpSt(2)
                        Dim EdStr As String = tmpSt(4) & tmpSt(5)

                        ' Area holds two points: Area(0) is the merge area's start column and row,
                        ' Area(1) its end column and row, resolved to numbers by asking Excel for
                        ' those two cells.
                        ReDim XLData(xlRow)(xlCol).Area(1)
                        ReDim XLData(xlRow)(xlCol).Area(0)(1)
                        ReDim Preserve XLData(xlRow)(xlCol).Area(1)(1)

                        XL_StartCell = .Range(StStr)
                        XL_EndCell = .Range(EdStr)

                        XLData(xlRow)(xlCol).Area(0)(0) = XL_StartCell.Column
                        XLData(xlRow)(xlCol).Area(0)(1) = XL_StartCell.Row

                        XLData(xlRow)(xlCol).Area(1)(0) = XL_EndCell.Column
                        XLData(xlRow)(xlCol).Area(1)(1) = XL_EndCell.Row

                        System.Runtime.InteropServices.Marshal.ReleaseComObject(XL_StartCell)
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(XL_EndCell)

                        xlCol = xlCol + 1
                    Next
                    xlRow = xlRow + 1
                Next
            End With

            'エクセルのセル結合の修正をデータに反映
            For iC = 0 To XLData(0).Length - 1
                ' Center-across-selection looks merged without being a real merge, so it is folded
                ' into the merge data. The outer index walks columns and the inner one rows, so
                ' the scan runs along each row: a cell with text and this alignment becomes the
                ' anchor, and the empty cells to its right with the same alignment are marked
                ' merged and take the anchor's MergeArea text.
                For iR = 0 To XLData.Length - 1
                    If XLData(iR)(iC).Text <> "" And XLData(iR)(iC).TextHAlign = Excel.XlHAlign.xlHAlignCenterAcrossSelection Then
                        XLData(iR)(iC).MergeCells = True
                        For i = iR + 1 To XLData.Length - 1
                            ' The run stops at the first cell that has text or another alignment.
                            If XLData(i)(iC).Text <> "" Or XLData(i)(iC).TextHAlign <> Excel.XlHAlign.xlHAlignCenterAcrossSelection Then Exit For
                            XLData(i)(iC).MergeArea = XLData(iR)(iC).MergeArea
                            XLData(i)(iC).MergeCells = True
                        Next
                        ' i - 1 is the last cell of the run, and the anchor's end point becomes
                        ' that cell's end. Example: anchor at outer index 1, indexes 2 and 3
                        ' qualify, index 4 has text, so i stops at 4 and the end comes from index
                        ' 3. If the next cell already breaks the run, i - 1 equals iR and the
                        ' anchor keeps its own end.
                        XLData(iR)(iC).Area(1)(0) = XLData(i - 1)(iC).Area(1)(0)
                        XLData(iR)(iC).Area(1)(1) = XLData(i - 1)(iC).Area(1)(1)
                    End If
                Next
            Next

            Return XLData
        Catch ex As Exception
            Return Nothing
        Finally
            If XL_Font IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(XL_Font)
            If XL_Brdr IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(XL_Brdr)
            If XL_MergeCells IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(XL_MergeCells)
            If XL_Rng IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(XL_Rng)
            If XL_StartCell IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(XL_StartCell)
            If XL_EndCell IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(XL_EndCell)
            If Xl_RngMgn IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Xl_RngMgn)
        End Try
    End Function

    ''' <summary>
    ''' Clears the borders inside merged blocks of a grid from Get_XL_Cell_Data: two neighbouring
    ''' cells that are both marked merged and carry the same MergeArea text lose the border between
    ''' them. Center-across runs share one MergeArea after Get_XL_Cell_Data, so they are treated as
    ''' one block too. Returns 9 when both passes finish and -9 after a message box on error.
    ''' </summary>
    Public Function XL_Merge_Chk(ByRef XL_Data As XLCellData()()) As Integer

        On Error GoTo L0

        XL_Merge_Chk = -9

        Dim intR As Integer, intC As Integer
        Dim iR As Integer, iC As Integer
        For iC = 0 To XL_Data.Length - 1
            ' First pass: neighbours along the inner (row) index, the cells above and below each
            ' other in one column; the upper cell loses its bottom and the lower its top. Stopping
            ' at Length - 2 keeps iR + 1 inside the array.
            For iR = 0 To XL_Data(iC).Length - 2
                If XL_Data(iC)(iR).MergeCells And XL_Data(iC)(iR + 1).MergeCells And XL_Data(iC)(iR).MergeArea = XL_Data(iC)(iR + 1).MergeArea Then
                    XL_Data(iC)(iR).LineB = Excel.XlLineStyle.xlLineStyleNone
                    XL_Data(iC)(iR + 1).LineT = Excel.XlLineStyle.xlLineStyleNone
                End If
            Next
        Next
        ' Second pass: neighbours along the outer (column) index within one row. The row count of
        ' the first column bounds every column, which matches because Get_XL_Cell_Data gives all
        ' columns the same length.
        For iR = 0 To XL_Data(0).Length - 1
            For iC = 0 To XL_Data.Length - 2
                If XL_Data(iC)(iR).MergeCells And XL_Data(iC + 1)(iR).MergeCells And XL_Data(iC)(iR).MergeArea = XL_Data(iC + 1)(iR).MergeArea Then
                    XL_Data(iC)(iR).LineR = Excel.XlLineStyle.xlLineStyleNone
                    XL_Data(iC + 1)(iR).LineL = Excel.XlLineStyle.xlLineStyleNone
                End If
            Next
        Next

        XL_Merge_Chk = 9

        Exit Function

L0:
        MsgBox("Error XL_Merge_Chk(ｴｸｾﾙ部品1)")
    End Function

    ''' <summary>
    ''' Writes the sten values of SetData into consecutive columns of one row of the active sheet,
    ''' starting at column SetData(0).x, row SetData(0).y; the x and y of later elements are not
    ''' read. Returns True when all writes finish, or False after a message box on error.
    ''' </summary>
    Public Function Set_XL_Cell(ByVal xlapp As Excel.Application, ByVal SetData() As 初期設定.Point3D) As Boolean

        On Error GoTo L0

        Dim i As Integer, y As Integer
        Dim xy As 初期設定.Point3D
        Dim SetRng As Excel.Range
        Dim xlsht As Excel.Worksheet

        Set_XL_Cell = False

        Dim xS As Integer = SetData(0).x
        Dim yS As Integer = SetData(0).y

        ' Screen updating is off during the writes and turned back on at L1, which the success
        ' path and the error path both reach.
        xlapp.ScreenUpdating = False
        xlsht = xlapp.ActiveSheet
        '開始セルをアクティブセルに設定
        SetRng = xlsht.Cells(yS, xS)
        ' Selecting the start cell makes it the active cell after the call.
        SetRng.Select()
        For i = 0 To SetData.Length - 1
            Dim CellRng As Excel.Range
            ' Element i goes to column xS + i: a start of x=3, y=5 with three elements fills C5,
            ' D5 and E5.
            CellRng = xlsht.Cells(yS, xS + i)
            CellRng.Value = SetData(i).sten
            System.Runtime.InteropServices.Marshal.ReleaseComObject(CellRng)
        Next
        System.Runtime.InteropServices.Marshal.ReleaseComObject(SetRng)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(xlsht)
        Set_XL_Cell = True
        GoTo L1

L0:
        MsgBox("Error Set_XL_Cell(ｴｸｾﾙ部品１)")

L1:
        xlapp.ScreenUpdating = True
    End Function
    ''' <summary>
    ''' セルの指定位置の１行下のある列を返す
    ''' </summary>
    ''' <param name="xlapp">エクセルアプリケーション</param>
    ''' <returns>指定位置のある列を返す</returns>
    Public Function Get_XL_Set_Cell_Range(ByVal xlapp As Excel.Application, ByVal Width As Integer, ByVal Height As Integer) As 初期設定.Point3D
        ' Checks whether a Width by Height block starting at the active cell is completely empty.
        ' If so the active cell's column and row go into x and y; if any cell has a value, or an
        ' error occurs, the Point3D comes back as constructed. Example: active cell C5 with Width
        ' 4 and Height 2 tests C5:F6 and, when all are empty, returns x=3, y=5.
        Dim Xl_xyz As New 初期設定.Point3D

        Try
            Dim xlsht As Excel.Worksheet = xlapp.ActiveSheet
            Dim aRng As Excel.Range = xlapp.ActiveCell

            Dim i As Integer = aRng.Column
            Dim intR As Integer = aRng.Row
            Dim XL_Ary As Object

            With xlsht
                Dim RngSt, RngEd As Excel.Range
                Dim CellsRng As Excel.Range = .Cells

                RngSt = CellsRng(intR, i)
                ' The far corner is offset by size minus one, so Width and Height count cells
                ' including the start cell.
                RngEd = CellsRng(intR + Height - 1, i + Width - 1)

                Dim XLRng As Excel.Range = .Range(RngSt, RngEd)

                ' For a block of more than one cell Value is a two-dimensional array indexed from
                ' 1; for a single empty cell it is Nothing, which skips the test and returns the
                ' untouched Point3D.
                XL_Ary = XLRng.Value
                System.Runtime.InteropServices.Marshal.ReleaseComObject(XLRng)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(RngEd)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(RngSt)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(CellsRng)
            End With

            System.Runtime.InteropServices.Marshal.ReleaseComObject(aRng)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(xlsht)

            '初期開始位置を取得
            If XL_Ary Is Nothing Then GoTo L0

            Dim ope As 初期設定.Operation = 初期設定.Operation.OK
            Dim iR As Integer, intC As Integer

            ' Exit For leaves only the inner loop, so the outer loop tests ope to stop at the
            ' first non-empty cell as well.
            For iR = LBound(XL_Ary) To UBound(XL_Ary)
                For intC = LBound(XL_Ary, 2) To UBound(XL_Ary, 2)
                    If XL_Ary(iR, intC) IsNot Nothing Then
                        ope = 初期設定.Operation.NG
                        Exit For
                    End If
                Next
                If ope = 初期設定.Operation.NG Then Exit For
            Next

            If ope = 初期設定.Operation.OK Then
                Xl_xyz.x = i
                Xl_xyz.y = intR
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " Get_XL_Set_Cell_Range")
        End Try
L0:
        Return Xl_xyz
    End Function
    ''' <summary>
    ''' セルの指定位置の１行下のある列を返す
    ''' </summary>
    ''' <param name="xlapp">エクセルアプリケーション</param>
    ''' <param name="VFlg">True:水平方向
    ''' False:垂直方向</param>
    ''' <returns>指定位置のある列を返す</returns>
    Public Function Get_XL_Set_Cell(ByVal xlapp As Excel.Application, ByVal VFlg As Boolean, ByVal TblWidth As Integer) As 初期設定.Point3D

        ' Starting at the active cell, steps one cell at a time until it reaches a cell that is
        ' empty together with the TblWidth - 1 cells to its right. VFlg True steps down rows and
        ' False steps right along columns; the emptiness test looks to the right in both cases.
        ' Returns that cell's column in x and row in y, or 0, 0 after a message box on error.
        Dim aRng As Excel.Range
        Dim xlsht As Excel.Worksheet
        Dim i As Integer, j As Integer
        Dim Data As String
        Dim CellRng As Excel.Range

        Dim Xl_xyz As New 初期設定.Point3D

        On Error GoTo L1

        Xl_xyz.x = 0
        Xl_xyz.y = 0

        Dim y As Integer
        Dim x As Integer
        Dim ope As Integer

        y = 0
        x = 0

        aRng = xlapp.ActiveCell

        Dim xS As Integer = aRng.Column
        Dim yS As Integer = aRng.Row

        System.Runtime.InteropServices.Marshal.ReleaseComObject(aRng)

        ' x and y are the per-step offsets; exactly one of them is 1.
        If VFlg Then
            y = 1
        Else
            x = 1
        End If

        xlsht = xlapp.ActiveSheet
        With xlsht
            CellRng = .Cells
            ope = 100
            ' ope stays 100 while the search goes on and becomes 9 once a free position is
            ' confirmed.
            While ope = 100
                Dim SetRng As Excel.Range
                SetRng = CellRng(yS, xS)
                ' A cell counts as empty when Format(value, "") gives an empty string.
                If Format(SetRng.Value, "") = "" Then
                    ope = 9
                    ' Example with VFlg True and TblWidth 3 from B2: B2 is empty but C2 holds
                    ' text, so the search moves to B3; if B3, C3 and D3 are all empty the result
                    ' is x=2, y=3. With TblWidth 1 only the cell itself is tested.
                    For j = 1 To TblWidth - 1
                        Dim NextRng As Excel.Range
                        NextRng = CellRng(yS, xS + j)
                        Data = NextRng.Value
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(NextRng)
                        If Format(Data, "") <> "" Then
                            xS = xS + x
                            yS = yS + y
                            ope = 100
                            Exit For
                        End If
                    Next
                Else
                    xS = xS + x
                    yS = yS + y
                End If
                System.Runtime.InteropServices.Marshal.ReleaseComObject(SetRng)
            End While
        End With
        System.Runtime.InteropServices.Marshal.ReleaseComObject(CellRng)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(xlsht)

        Xl_xyz.x = xS
        Xl_xyz.y = yS

        Return Xl_xyz

L1:
        MsgBox("Error Get_XL_Set_Cell(ｴｸｾﾙ部品１)")

        Return Xl_xyz
    End Function

    ''' <summary>
    ''' Splits GetStr step by step with single-character separators taken from PChr, then passes the
    ''' final pieces to 関数.Make_Str_Tbl. PChr is cut on 初期設定.PointSplitChar and its non-empty parts
    ''' become the separators, in order. Example: separators , and ; applied to a,b;c give a and b;c
    ''' after the first step, then a, b, c. A separator longer than one character makes Char.Parse
    ''' throw, which, like any error, shows a message box and returns Nothing.
    ''' </summary>
    Public Function Get_Str_Tbl(ByVal GetStr As String, ByVal PChr As String, ByVal TI As Boolean) As String()

        On Error GoTo L0

        Dim i As Integer, j As Integer, k As Integer
        Dim Str() As String, TBStr() As String
        Dim SpChr()() As String
        Dim 出力, retC As String, gomi As Double

        Str = PChr.Split(初期設定.PointSplitChar)

        Erase TBStr

        ' SpChr(k) holds the pieces after k separators have been applied; level 0 is the whole
        ' input, and one level is added per separator.
        ReDim SpChr(0)
        ReDim SpChr(0)(0)
        SpChr(0)(0) = GetStr

        For i = 0 To Str.Length - 1
            If Str(i) <> "" Then
                ReDim Preserve SpChr(UBound(SpChr) + 1)
                If TBStr Is Nothing Then
                    ReDim TBStr(0)
                Else
                    ReDim Preserve TBStr(UBound(TBStr) + 1)
                End If
                TBStr(UBound(TBStr)) = Str(i)
            End If
        Next

        Erase Str

        For i = 1 To SpChr.Length - 1
            For j = 0 To SpChr(i - 1).Length - 1
                ' Each piece of the previous level is split and its parts appended to the current
                ' level in order.
                Str = SpChr(i - 1)(j).Split(Char.Parse(TBStr(i - 1)))

                If SpChr(i) Is Nothing Then
                    ReDim Preserve SpChr(i)(Str.Length - 1)
                Else
                    ReDim Preserve SpChr(i)(SpChr(i).Length + Str.Length - 1)
                End If
                For k = 0 To Str.Length - 1
                    SpChr(i)(SpChr(i).Length - Str.Length + k) = Str(k)
                Next
            Next
        Next

        retC = ""
        If TI Then
            ' With TI True, the last piece goes to 関数.Call_NoMake with vbCrLf; if that returns
            ' True with non-empty text, the array grows by one, the text takes the new last slot
            ' and the number returned in gomi overwrites the former last piece.
            If 関数.Call_NoMake(SpChr(SpChr.Length - 1)(SpChr(SpChr.Length - 1).Length - 1), vbCrLf, gomi, retC) And retC <> "" Then
                ReDim Preserve SpChr(SpChr.Length - 1)(SpChr(SpChr.Length - 1).Length + 1 - 1)
                SpChr(SpChr.Length - 1)(SpChr(SpChr.Length - 1).Length - 1) = retC
                SpChr(SpChr.Length - 1)(SpChr(SpChr.Length - 1).Length - 2) = gomi.ToString
            End If
        End If

        ' With no non-empty separator only level 0 exists, so the table is built from the unsplit
        ' GetStr.
        Return 関数.Make_Str_Tbl(SpChr(SpChr.Length - 1))

L0:
        MsgBox("Get_Str_Tbl(ｴｸｾﾙ部品１)")

    End Function
    ''' <summary>
    ''' ｴｸｾﾙ部品貼付シートの存在チェック
    ''' </summary>
    Public Function XL_Parts_Exist(ByVal xlapp As Excel.Application, ByVal ShtName As String) As Integer
        ' Reports on the sheet named ShtName: -9 when ExcelParts.XL_Sheet_Exist does not give a
        ' positive index, -100 when the sheet exists but column Exlcell.路線行 is blank from row 2 up
        ' to the used row count, and 9 as soon as a non-blank cell appears there. An error shows a
        ' message box and returns the code reached so far.
        On Error GoTo L0

        Dim CTRL As Integer = -9
        Dim ShtIdx As Integer

        ' The result of ExcelParts.XL_Sheet_Exist serves directly as the index into xlapp.Sheets;
        ' only values above 0 count as found.
        ShtIdx = ExcelParts.XL_Sheet_Exist(xlapp, ShtName)
        If ShtIdx > 0 Then
            Dim Shts As Excel.Sheets = xlapp.Sheets
            Dim Sht As Excel.Worksheet = Shts(ShtIdx)
            Dim UsedRng As Excel.Range = Sht.UsedRange
            Dim UsedRows As Excel.Range = UsedRng.Rows
            Dim rng As Excel.Range = Sht.Cells
            CTRL = -100
            ' Row 1 is skipped, and the upper bound is the number of rows in UsedRange.
            For i As Integer = 2 To UsedRows.Count
                Dim Tmp As Excel.Range = rng(i, Exlcell.路線行)
                Dim Sten As String = Tmp.Value
                System.Runtime.InteropServices.Marshal.ReleaseComObject(Tmp)

                If Format(Sten, "") <> "" Then
                    CTRL = 9
                    Exit For
                End If
            Next i
            System.Runtime.InteropServices.Marshal.ReleaseComObject(rng)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(UsedRows)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(UsedRng)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Sht)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Shts)
        End If
        Return CTRL
L0:
        MsgBox("Error XL_Parts_Exist(ｴｸｾﾙ部品)")
        Return CTRL
    End Function
    ''' <summary>
    ''' ｴｸｾﾙ部品貼付シートから部品リストを読む
    ''' </summary>
    Public Function XL_Parts_Read(ByVal xlapp As Excel.Application, ByVal ShtName As String) As 初期設定.spacsv()

        ' Lists the entries in column Exlcell.路線行 of the parts sheet from row 2 down; one blank
        ' cell is skipped and two blank cells in a row end the list. Each entry gets its text
        ' through 関数.Del_Space in sten and its row number in ctrl. A missing sheet or an empty
        ' list gives a one-element array with ctrl -9.
        On Error GoTo L0

        Dim PartsName(0) As 初期設定.spacsv
        Dim ShtIdx As Integer
        Dim idx As Integer, StCell As Integer

        PartsName(0).ctrl = -9
        ShtIdx = ExcelParts.XL_Sheet_Exist(xlapp, ShtName)
        Dim ope As Integer = 9

        StCell = 2

        idx = 0

        If ShtIdx <= 0 Then
            Return PartsName
        End If

        Dim Shts As Excel.Sheets = xlapp.Sheets
        Dim Sht As Excel.Worksheet = Shts(ShtIdx)
        Dim rng As Excel.Range = Sht.Cells

        While ope = 9
            Dim CellData As Excel.Range
            CellData = rng(StCell, Exlcell.路線行)
            ' Example: A in row 2, row 3 blank, B in row 4, rows 5 and 6 blank gives entries with
            ' ctrl 2 and 4; row 3 is passed because row 4 is filled, and reading stops at row 5
            ' because row 6 is blank too.
            If Format(CellData.Value, "") = "" Then
                Dim NextData As Excel.Range
                NextData = rng(StCell + 1, Exlcell.路線行)
                If Format(NextData.Value, "") = "" Then
                    ope = -9
                End If
                System.Runtime.InteropServices.Marshal.ReleaseComObject(NextData)
            Else
                ' The first stored entry overwrites the initial ctrl -9 element, since idx starts
                ' at 0.
                ReDim Preserve PartsName(idx)
                Dim NameData As Excel.Range
                NameData = rng(StCell, Exlcell.路線行)
                PartsName(idx).sten = 関数.Del_Space(NameData.Value)
                PartsName(idx).ctrl = StCell
                idx = idx + 1
                System.Runtime.InteropServices.Marshal.ReleaseComObject(NameData)
            End If
            StCell = StCell + 1
            System.Runtime.InteropServices.Marshal.ReleaseComObject(CellData)
        End While
        System.Runtime.InteropServices.Marshal.ReleaseComObject(rng)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(Sht)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(Shts)

        XL_Parts_Read = PartsName

        Exit Function

L0:
        MsgBox("Error XL_Parts_Read(ｴｸｾﾙ部品)")

        Return PartsName
    End Function
    ''' <summary>
    ''' 部品名からエクセルに部品を設定
    ''' </summary>
    ''' <param name="Parts">部品名[種別 + 部品名]</param>
    Public Function Get_Set_Parts(ByVal Parts As String, ByVal xlapp As Excel.Application, ByVal ShtName As String) As 初期設定.spacsv()

        ' Looks up a space-separated parts string on the parts sheet. The last word goes to
        ' Get_Parts_No for its unit text; each earlier word is searched in its own column (first
        ' word in column 1, second in column 2 and so on), and the matching rows are gathered in
        ' PosY and passed to Set_Parts. A missing sheet, a single word, no match or an error gives
        ' a one-element array with ctrl -9.
        On Error GoTo L0

        Dim PartsData() As 初期設定.spacsv = Nothing
        Dim PosY() As Integer = Nothing

        Dim idx As Integer = 0
        Dim ShtIdx As Integer = ExcelParts.XL_Sheet_Exist(xlapp, ShtName)
        Dim ParXY As Excel.Range = Nothing

        ' Parts文字列を空白で分割
        Dim AllPartsName() As String = 関数.Del_Space_Matrix(Parts.Split(" "), 2)
        Dim Start_y As Integer, i As Integer, stP As Integer, j As Integer, idx3 As Integer
        Dim pos As Integer
        Dim Unit As String = ""
        Dim gomi As Double
        Dim ope As Integer

        ' 部品種別を取得
        Get_Parts_No(AllPartsName(AllPartsName.Length - 1), Unit)

        'ｴｸｾﾙ部品貼付シート存在　AND 部品名配列の長さ１を超える
        If ShtIdx > 0 And AllPartsName.Length > 1 Then
            Dim Shts As Excel.Sheets = xlapp.Sheets
            Dim Sht As Excel.Worksheet = Shts(ShtIdx)
            Dim UsedRng As Excel.Range = Sht.UsedRange
            Dim UsedRows As Excel.Range = UsedRng.Rows
            Dim rng As Excel.Range = Sht.Cells
            Dim sRows As Integer = UsedRows.Count
            ' i starts at 2 so that i - 2 indexes the words before the last one and 1 + i - 2 is
            ' the sheet column searched for that word.
            For i = 2 To AllPartsName.Length
                If AllPartsName(i - 2) <> "" Then
                    pos = 1
                    Start_y = 0
                    ope = 9
                    ' Each word is searched repeatedly, each time from the previous hit's row to
                    ' one row past the used row count, until ExcelParts.Find_Sten finds nothing or
                    ' returns the previous hit's row. Rows found for different words all go into
                    ' the one PosY list, so a row matching two words appears twice, which
                    ' Set_Parts relies on.
                    While ope = 9
                        Dim shellst As Excel.Range = rng(pos, 1 + i - 2)
                        Dim shellend As Excel.Range = rng(sRows + 1, 1 + i - 2)
                        Dim sheer As Excel.Range = Sht.Range(shellst, shellend)

                        ParXY = ExcelParts.Find_Sten(sheer, AllPartsName(i - 2))
                        If ParXY Is Nothing Then
                            ' If nothing has been collected yet when a search fails, the routine
                            ' leaves at once through L1 with the ctrl -9 result; later failures
                            ' only end the current word.
                            If PosY Is Nothing Then
                                GoTo L1
                            Else
                                ope = -9
                            End If
                        Else
                            pos = ParXY.Row

                            If pos = Start_y Then

                                ope = -9

                            Else
                                ' With a unit from the last word, a row counts only when its
                                ' column 3 holds exactly that unit; Start_y still moves to the row
                                ' so the search continues past it.
                                If Unit = "" Then
                                    ReDim Preserve PosY(idx)
                                    PosY(idx) = ParXY.Row
                                    idx = idx + 1
                                Else
                                    Dim Data As Excel.Range = rng(ParXY.Row, 3)
                                    If Unit = Data.Value Then
                                        ReDim Preserve PosY(idx)
                                        PosY(idx) = ParXY.Row
                                        idx = idx + 1
                                    End If
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(Data)
                                End If
                                Start_y = pos

                            End If
                        End If
                        If ParXY IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(ParXY)
                        If shellst IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(shellst)
                        If shellend IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(shellend)
                        If sheer IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(sheer)
                    End While
                End If
            Next
            ' Set_Parts gets the whole word array, including the last word, which it reads again
            ' for the unit and the word count.
            If (idx > 0) Then PartsData = Set_Parts(PosY, AllPartsName, xlapp, ShtIdx)

            System.Runtime.InteropServices.Marshal.ReleaseComObject(rng)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(UsedRows)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(UsedRng)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Sht)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Shts)
        End If
        If ParXY IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(ParXY)

        GoTo L1

L0:
        MsgBox("Error Get_Set_Parts(ｴｸｾﾙ部品１)")

L1:
        If PartsData Is Nothing Then
            ReDim PartsData(0)
            PartsData(0).ctrl = -9
        End If

        Return PartsData

    End Function

    ''' <summary>
    ''' Turns candidate rows into records. With exactly three words, only rows appearing at least
    ''' twice in Get_Y are kept, such as rows Get_Set_Parts found for both names; otherwise every
    ''' row is kept. Rows whose Exlcell.ydata cell differs from the unit are dropped, and the rest
    ''' get sten from column Exlcell.路線行 and ctrl from their row. An empty outcome is a one-element
    ''' array with ctrl -9.
    ''' </summary>
    Public Function Set_Parts(ByVal Get_Y() As Integer, ByVal PName() As String, ByVal xlapp As Excel.Application, ByVal ShtIdx As Integer) As 初期設定.spacsv()

        On Error GoTo L0

        Dim i As Integer, j As Integer
        Dim PLen As Integer = PName.Length
        Dim Unit As String

        Dim PdataTmp(0) As 初期設定.spacsv
        Dim PartsData(0) As 初期設定.spacsv

        Dim NNo As Integer
        Dim Necknumber() As Integer = Nothing

        ' Every pair of equal values adds one entry: Get_Y {5, 8, 12, 8} yields {8}, and a row
        ' present three times is added three times.
        If PLen = 3 Then
            NNo = 0
            For i = 0 To Get_Y.Length - 2
                For j = i + 1 To Get_Y.Length - 1
                    If Get_Y(i) = Get_Y(j) Then
                        ReDim Preserve Necknumber(NNo)
                        Necknumber(NNo) = Get_Y(i)
                        NNo = NNo + 1
                    End If
                Next
            Next
        Else
            Necknumber = Get_Y
        End If

        If Necknumber Is Nothing Then
            PartsData(0).ctrl = -9
            Return PartsData
        End If

        Unit = ""

        ' The last word's numeric prefix goes into x of the first temporary record; ReDim Preserve
        ' keeps it, and it reaches the result only if that first record passes the filter.
        PdataTmp(0).x = Get_Parts_No(PName(PLen - 1), Unit)
        ReDim Preserve PdataTmp(Necknumber.Length - 1)

        Dim Shts As Excel.Sheets = xlapp.Sheets
        Dim Sht As Excel.Worksheet = Shts(ShtIdx)
        Dim rng As Excel.Range = Sht.Cells
        For i = 0 To Necknumber.Length - 1
            ' A blank unit accepts every row.
            If rng(Necknumber(i), Exlcell.ydata).value = Unit Or Unit = "" Then
                PdataTmp(i).sten = rng(Necknumber(i), Exlcell.路線行).Value
                PdataTmp(i).ctrl = Necknumber(i)
            Else
                PdataTmp(i).ctrl = -9  '削除対象原符号文字挿入
            End If
        Next
        System.Runtime.InteropServices.Marshal.ReleaseComObject(rng)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(Sht)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(Shts)

        ReDim PartsData(PdataTmp.Length - 1)

        j = 0
        ' Records marked -9 are removed, keeping the remaining rows in order.
        For i = 0 To PdataTmp.Length - 1
            If PdataTmp(i).ctrl <> -9 Then
                PartsData(j) = PdataTmp(i)
                j = j + 1
            End If
        Next

        If j > 0 Then
            ReDim Preserve PartsData(j - 1)
            Return PartsData
        Else
            ReDim PartsData(0)
            PartsData(0).ctrl = -9
            Return PartsData
        End If

L0:
        MsgBox("Error Set_Parts(ｴｸｾﾙ部品１)")

        Return PartsData
    End Function
    ''' <summary>
    ''' 部品名の先頭の数字とピックアップ範囲を取得
    ''' </summary>
    ''' <param name="PNo">部品名</param>
    ''' <returns>先頭の数字</returns>
    Public Function Get_Parts_No(ByVal PNo As String, ByRef Unit As String) As Double

        ' Finds the longest leading part of PNo that Double.Parse accepts by dropping one
        ' character from the end per try, returns that number and puts the remaining text in Unit.
        ' Example: 12.5m fails, 12.5 parses, so 12.5 is returned and Unit becomes m. When no
        ' prefix parses, or PNo is empty, -9 is returned and Unit is empty.
        On Error GoTo L0

        Dim i As Integer, Slen As Integer
        Get_Parts_No = -9

        Slen = PNo.Length

        Dim ope As Integer
        Dim O2PNo As String = PNo

        For i = Slen - 1 To 0 Step -1
            ope = 0
            ' A failed parse jumps to L0, which sets ope to 1 and resumes at the next statement,
            ' so Exit For is skipped and a character is removed; ope is reset to 0 before each
            ' try.
            Get_Parts_No = Double.Parse(O2PNo)
            If ope = 0 Then Exit For
            ' Removing index i drops the final character, because the string has exactly i + 1
            ' characters left at this point.
            O2PNo = O2PNo.Remove(i, 1)
        Next
        GoTo L1
L0:
        If ope = 0 Then
            ope = 1
            Resume Next
        End If
        ' An error raised while ope is not 0 shows the message box and then falls through to L1.
        MsgBox("Error Get_Parts_No(ｴｸｾﾙ部品１)")
L1:
        If O2PNo = "" Then
            Unit = ""
        Else
            ' Replace removes every occurrence of the numeric text, not only the prefix: for 1A1
            ' the prefix is 1 and Unit becomes A.
            Unit = PNo.Replace(O2PNo, "")
        End If

        Return Get_Parts_No

    End Function

    ''' <summary>
    ''' Builds a bordered table of KHeight rows by komok.Length columns with its top-left cell at
    ''' column setx, row setlin of the active sheet, and fills its second row with formulas chosen
    ''' by the second-to-last komok entry. The second row gets a number format with 桁数 + 1 decimals
    ''' and is selected at the end. Tbl(1) is read throughout, so a KHeight below 2 ends in the
    ''' error message box.
    ''' </summary>
    Public Sub xl_kan_wrt(ByVal xlapp As Excel.Application, ByVal komok() As String, ByVal setlin As Integer, _
    ByVal setx As Integer, ByVal KHeight As Integer)

        Dim i As Integer
        Dim a2() As Byte
        Dim a1() As Byte
        Dim tmp As Double
        Dim Xl_Selct As Excel.Worksheet = Nothing
        Dim Xl_RngAry As Excel.Range = Nothing
        Dim Xl_RngKLen As Excel.Range = Nothing

        Try

            ' Tbl(i)(j) holds the A1 address of the cell at row setlin + i, column setx + j.
            Dim Tbl(KHeight - 1)() As String

            '列番号の作成
            Dim KL As String = komok(komok.Length - 2)
            ReDim a1(0)
            ReDim a2(0)
            For i = 0 To KHeight - 1
                ReDim Preserve Tbl(i)(komok.Length - 1)
                For j As Integer = 0 To komok.Length - 1
                    ' Column letters for at most two characters: with n = setx + j, the first
                    ' letter comes from (n - 1) divided by 26 and the second from the rest.
                    ' Example: n = 28 gives 1 and 2, i.e. AB; n = 26 gives 0, i.e. Z alone; n = 52
                    ' gives AZ. The scheme reaches column 702 (ZZ).
                    tmp = Fix((setx + j - 1) / 26)
                    If tmp > 0 Then
                        a1(0) = CByte(64 + tmp)
                        a2(0) = CByte(64 + setx + j - 26 * tmp)
                        Tbl(i)(j) = 通信部品.AsciiEncoder.GetString(a1) & 通信部品.AsciiEncoder.GetString(a2) & Format(setlin + i)
                    Else
                        a2(0) = CByte(64 + setx + j)
                        Tbl(i)(j) = 通信部品.AsciiEncoder.GetString(a2) & Format(setlin + i)
                    End If
                Next
            Next

            Xl_Selct = xlapp.ActiveSheet
            ' Xl_RngAry spans the whole table and Xl_RngKLen only its second row, where the
            ' formulas go.
            Xl_RngAry = Xl_Selct.Range(Tbl(0)(0) & ":" & Tbl(KHeight - 1)(komok.Length - 1))
            Xl_RngKLen = Xl_Selct.Range(Tbl(1)(0) & ":" & Tbl(1)(komok.Length - 1))

            ' xl_Range_Line_wrt reopens the same sheet by its Index and draws the borders from the
            ' address text.
            xl_Range_Line_wrt(xlapp, Xl_Selct.Index, Tbl(0)(0) & ":" & Tbl(KHeight - 1)(komok.Length - 1))
            Dim Fomt As String = ""

            Xl_RngAry.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            ' Fomt is empty, so PadLeft yields 桁数 + 1 zeros: with 桁数 2 the format is #,##0.000_ .
            Xl_RngKLen.NumberFormatLocal = "#,##0." & Fomt.PadLeft(CadParameters.桁数 + 1, "0") & "_ "


            ' a2 is reused as the one-byte source of the character repeated twice inside the IF
            ' comparisons below.
            a2(0) = 34

            Dim Data As Excel.Range

            For j As Integer = 0 To komok.Length - 1
                Data = Xl_Selct.Cells(setlin + 1, setx + j)
                ' KL picks the formula set; any other value leaves the second row without
                ' formulas. Formulas refer to cells of the same row, Tbl(1), and round to 桁数 or 桁数
                ' + 1 decimals; each averagea spans one column over both table rows, Tbl(0) to
                ' Tbl(1).
                Select Case KL
                    Case "S"
                        ' Column 4 is half the sum of columns 1 to 3, and column 5 is the square
                        ' root of s(s-a)(s-b)(s-c) with s from column 4, the triangle area from
                        ' three side lengths.
                        If j = 4 Then
                            '式標準部分で置き換え
                            Data.Formula = "= round((" & Tbl(1)(1) & "+" & Tbl(1)(2) & "+" & Tbl(1)(3) & ")/2," & Format(CadParameters.桁数 + 1) & ")"
                        End If
                        If j = 5 Then
                            Data.Formula = "= round(sqrt(" & Tbl(1)(4) & "*(" & Tbl(1)(4) & "-" & Tbl(1)(1) & ")*(" & Tbl(1)(4) & _
                            "-" & Tbl(1)(2) & ")*(" & Tbl(1)(4) & "-" & Tbl(1)(3) & "))," & Format(CadParameters.桁数) & ")"
                        End If
                    Case "平均幅員"
                        If j = 3 Then
                            '式標準部分で置き換え
                            Data.Formula = "= round(averagea(" & Tbl(0)(2) & ":" & Tbl(1)(2) & ")," & Format(CadParameters.桁数 + 1) & ")"
                        End If
                        If j = 4 Then
                            Data.Formula = "= round(" & Tbl(1)(1) & "*" & Tbl(1)(3) & "," & Format(CadParameters.桁数) & ")"
                        End If
                    Case "平均裏込長"
                        ' Column 3 takes column 2 when column 1 equals the doubled-character text,
                        ' column 1 when column 2 does, and otherwise the rounded mean of both.
                        If j = 3 Then
                            '式標準部分で置き換え
                            Data.Formula = "=if(" & Tbl(1)(1) & "= " & 通信部品.AsciiEncoder.GetString(a2) & 通信部品.AsciiEncoder.GetString(a2) & "," & Tbl(1)(2) & _
                            ",if(" & Tbl(1)(2) & "= " & 通信部品.AsciiEncoder.GetString(a2) & 通信部品.AsciiEncoder.GetString(a2) & "," & Tbl(1)(1) & ",round((" & _
                            Tbl(1)(1) & "+" & Tbl(1)(2) & ")/2," & Format(CadParameters.桁数 + 1) & ")))"
                        End If
                        If j = 5 Then
                            '式標準部分で置き換え
                            Data.Formula = "= round(averagea(" & Tbl(0)(4) & ":" & Tbl(1)(4) & ")," & Format(CadParameters.桁数 + 1) & ")"
                        End If

                        ' In this set column 7 divides column 4 by sqrt(1 + column 6 squared),
                        ' column 11 subtracts (column 9 + column 10) times that root from column
                        ' 4, and columns 8 and 13 multiply column 3 by the averages in columns 5
                        ' and 12.
                        If j = 7 Then
                            '式標準部分で置き換え
                            Data.Formula = "= round(" & Tbl(1)(4) & "/sqrt(1+" & Tbl(1)(6) & "^2)," & Format(CadParameters.桁数 + 1) & ")"
                        End If
                        If j = 8 Then
                            '式標準部分で置き換え
                            Data.Formula = "= round(" & Tbl(1)(3) & "*" & Tbl(1)(5) & "," & Format(CadParameters.桁数) & ")"
                        End If
                        If j = 11 Then
                            '式標準部分で置き換え
                            Data.Formula = "= round(" & Tbl(1)(4) & "-(" & Tbl(1)(9) & "+" & Tbl(1)(10) & ")*sqrt(1+" & Tbl(1)(6) & "^2)," & Format(CadParameters.桁数) & ")"
                        End If
                        If j = 12 Then
                            '式標準部分で置き換え
                            Data.Formula = "= round(averagea(" & Tbl(0)(11) & ":" & Tbl(1)(11) & ")," & Format(CadParameters.桁数 + 1) & ")"
                        End If
                        If j = 13 Then
                            '式標準部分で置き換え
                            Data.Formula = "= round(" & Tbl(1)(3) & "*" & Tbl(1)(12) & "," & Format(CadParameters.桁数) & ")"
                        End If
                    Case "平均砕石幅"
                        If j = 3 Then
                            '式標準部分で置き換え
                            Data.Formula = "=if(" & Tbl(1)(1) & "= " & 通信部品.AsciiEncoder.GetString(a2) & 通信部品.AsciiEncoder.GetString(a2) & "," & Tbl(1)(2) & _
                            ",if(" & Tbl(1)(2) & "= " & 通信部品.AsciiEncoder.GetString(a2) & 通信部品.AsciiEncoder.GetString(a2) & "," & Tbl(1)(1) & ",round((" & _
                            Tbl(1)(1) & "+" & Tbl(1)(2) & ")/2," & Format(CadParameters.桁数 + 1) & ")))"
                        End If
                        ' Here column 7 is column 4 times column 5 plus column 6, column 8 the
                        ' trapezoid (column 6 + column 7) / 2 times column 4, and columns 10, 14
                        ' and 18 multiply column 3 by the averages in columns 9, 13 and 17.
                        If j = 7 Then
                            '式標準部分で置き換え
                            Data.Formula = "= round(" & Tbl(1)(4) & "*" & Tbl(1)(5) & "+" & Tbl(1)(6) & "," & Format(CadParameters.桁数) & ")"
                        End If
                        If j = 8 Then
                            '式標準部分で置き換え
                            Data.Formula = "= round((" & Tbl(1)(6) & "+" & Tbl(1)(7) & ")/2*" & Tbl(1)(4) & "," & Format(CadParameters.桁数) & ")"
                        End If
                        If j = 9 Then
                            '式標準部分で置き換え
                            Data.Formula = "= round(averagea(" & Tbl(0)(8) & ":" & Tbl(1)(8) & ")," & Format(CadParameters.桁数 + 1) & ")"
                        End If
                        If j = 10 Then
                            '式標準部分で置き換え
                            Data.Formula = "= round(" & Tbl(1)(3) & "*" & Tbl(1)(9) & "," & Format(CadParameters.桁数) & ")"
                        End If
                        If j = 11 Then
                            '式標準部分で置き換え
                            Data.Formula = "= round(" & Tbl(1)(4) & "*sqrt(1+" & Tbl(1)(5) & "^2)," & Format(CadParameters.桁数) & ")"
                        End If
                        If j = 12 Then
                            '式標準部分で置き換え
                            Data.Formula = "= round(" & Tbl(1)(4) & "+" & Tbl(1)(11) & "," & Format(CadParameters.桁数) & ")"
                        End If
                        If j = 13 Then
                            '式標準部分で置き換え
                            Data.Formula = "= round(averagea(" & Tbl(0)(12) & ":" & Tbl(1)(12) & ")," & Format(CadParameters.桁数 + 1) & ")"
                        End If
                        If j = 14 Then
                            '式標準部分で置き換え
                            Data.Formula = "= round(" & Tbl(1)(3) & "*" & Tbl(1)(13) & "," & Format(CadParameters.桁数) & ")"
                        End If
                        If j = 16 Then
                            '式標準部分で置き換え
                            Data.Formula = "= round(" & Tbl(1)(7) & "+" & Tbl(1)(15) & "," & Format(CadParameters.桁数) & ")"
                        End If
                        If j = 17 Then
                            '式標準部分で置き換え
                            Data.Formula = "= round(averagea(" & Tbl(0)(16) & ":" & Tbl(1)(16) & ")," & Format(CadParameters.桁数 + 1) & ")"
                        End If
                        If j = 18 Then
                            '式標準部分で置き換え
                            Data.Formula = "= round(" & Tbl(1)(3) & "*" & Tbl(1)(17) & "," & Format(CadParameters.桁数) & ")"
                        End If

                End Select
                ' Each cell reference is released inside the loop, once per column.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(Data)
            Next

            ' Exit Sub inside Try still runs Finally, which releases the sheet and both ranges.
            Xl_RngKLen.Select()
            Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message & " xl_kan_wrt(ｴｸｾﾙ部品１)")
        Finally
            If Xl_Selct IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Xl_Selct)
            If Xl_RngAry IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Xl_RngAry)
            If Xl_RngKLen IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Xl_RngKLen)
        End Try
    End Sub

    ''' <summary>
    ''' Gives StRange on the sheet at index Idx thin, continuous, automatic-colour borders on all
    ''' four edges and every inside line, and clears both diagonals. The sheet and range are fetched
    ''' before Try, so a bad index or address raises to the caller instead of showing the message
    ''' box.
    ''' </summary>
    Public Sub xl_Range_Line_wrt(ByVal xlapp As Excel.Application, ByVal Idx As Integer, ByVal StRange As String)

        Dim Xl_Selct As Excel.Worksheet
        Dim Xl_Rng As Excel.Range
        Dim Xl_Shts As Excel.Sheets = xlapp.Sheets

        Xl_Selct = Xl_Shts(Idx)
        Xl_Rng = Xl_Selct.Range(StRange)

        Try
            Dim XL_Brdr As Excel.Borders
            XL_Brdr = Xl_Rng.Borders

            XL_Brdr.Item(Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Excel.XlLineStyle.xlLineStyleNone
            XL_Brdr.Item(Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Excel.XlLineStyle.xlLineStyleNone

            With XL_Brdr.Item(Excel.XlBordersIndex.xlEdgeLeft)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With

            With XL_Brdr.Item(Excel.XlBordersIndex.xlEdgeTop)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With

            With XL_Brdr.Item(Excel.XlBordersIndex.xlEdgeBottom)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With

            With XL_Brdr.Item(Excel.XlBordersIndex.xlEdgeRight)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With

            ' Inside lines are set too, so every cell of the table ends up outlined.
            With XL_Brdr.Item(Excel.XlBordersIndex.xlInsideVertical)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With

            With XL_Brdr.Item(Excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With

            System.Runtime.InteropServices.Marshal.ReleaseComObject(XL_Brdr)

        Catch ex As Exception
            MsgBox("Error xl_Range_Line_wrt(ｴｸｾﾙ部品１)")
        Finally
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Xl_Rng)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Xl_Selct)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Xl_Shts)
        End Try

    End Sub

    Public Function XL_Tex_Tex_Chk(ByVal XLData As String, ByVal EldatecData As String) As Boolean

        On Error GoTo L0

        XLData = XLData.Trim(" ")
        XLData = XLData.Trim("　")
        EldatecData = EldatecData.Trim(" ")
        EldatecData = EldatecData.Trim("　")

        If XLData = EldatecData Then
            Return True
        Else
            Return False
        End If

L0:
        MsgBox("Error XL_Tex_No_Chk(ｴｸｾﾙ部品１)")

    End Function

End Module
