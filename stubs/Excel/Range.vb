' Stand-in for Microsoft Excel's COM object model used by IxleVan: Range (a rectangle of one sheet,
' with further areas for a multi-area selection) and its Font, Interior, Borders and Border. Reads
' and writes go to the sheet's cells and format layers; content changes raise SheetChange.
Imports System.Globalization

Namespace Excel
    Public Class Range
        Friend Sh As Worksheet, R1, C1, R2, C2, Kind As Integer   ' Kind: 0 cells, 1 rows, 2 columns
        Friend More As List(Of Range)

        Friend Sub New(sh As Worksheet, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, Optional kind As Integer = 0)
            Me.Sh = sh : Me.R1 = r1 : Me.C1 = c1 : Me.R2 = r2 : Me.C2 = c2 : Me.Kind = kind
        End Sub

        ' Cells(r, c) counts from the range's first cell; on Rows/Columns one index (or "1:3", "a:a")
        ' picks whole rows/columns; one index on cells counts across then down.
        Default Public ReadOnly Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Range
            Get
                If ColumnIndex IsNot Nothing Then Return Cell(R1 + CInt(RowIndex) - 1, C1 + CInt(ColumnIndex) - 1)
                If Kind = 1 Then
                    If TypeOf RowIndex Is String Then
                        Dim a = Sh.Area(CStr(RowIndex))
                        Return New Range(Sh, R1 + a.R1 - 1, C1, R1 + a.R2 - 1, C2, 1)
                    End If
                    Return New Range(Sh, R1 + CInt(RowIndex) - 1, C1, R1 + CInt(RowIndex) - 1, C2, 1)
                ElseIf Kind = 2 Then
                    If TypeOf RowIndex Is String Then
                        Dim a = Sh.Area(CStr(RowIndex))
                        Return New Range(Sh, R1, C1 + a.C1 - 1, R2, C1 + a.C2 - 1, 2)
                    End If
                    Return New Range(Sh, R1, C1 + CInt(RowIndex) - 1, R2, C1 + CInt(RowIndex) - 1, 2)
                End If
                Dim n = CInt(RowIndex) - 1, w = C2 - C1 + 1
                Return Cell(R1 + n \ w, C1 + n Mod w)
            End Get
        End Property

        Private Function Cell(r As Integer, c As Integer) As Range
            Return New Range(Sh, r, c, r, c)
        End Function

        ' One cell: its value. More cells: a 1-based 2-D array. Setting takes a scalar (every cell),
        ' Nothing, or a 2-D (or 1-D, one row) array of any lower bound, placed by position.
        Public Property Value As Object
            Get
                Return Grid(AddressOf Sh.GetVal)
            End Get
            Set(v As Object)
                ' Only the first area is written, and when the array is smaller than the range the
                ' cells beyond it keep their contents; Excel writes every area and fills cells
                ' beyond the array with #N/A.
                Dim a = TryCast(v, Array)
                If v Is Nothing Then
                    Sh.ClearVals(R1, C1, R2, C2)
                ElseIf a Is Nothing Then
                    For r = R1 To R2
                        For c = C1 To C2
                            Sh.SetVal(r, c, v)
                        Next
                    Next
                ElseIf a.Rank = 1 Then
                    For r = R1 To R2
                        For j = 0 To Math.Min(C2 - C1, a.Length - 1)
                            Sh.SetVal(r, C1 + j, a.GetValue(a.GetLowerBound(0) + j))
                        Next
                    Next
                Else
                    For i = 0 To Math.Min(R2 - R1, a.GetLength(0) - 1)
                        For j = 0 To Math.Min(C2 - C1, a.GetLength(1) - 1)
                            Sh.SetVal(R1 + i, C1 + j, a.GetValue(a.GetLowerBound(0) + i, a.GetLowerBound(1) + j))
                        Next
                    Next
                End If
                Sh.Changed(Me)
            End Set
        End Property

        ' The formula as typed ("=..."), or the cell's content as text. Setting works as Value does.
        Public Property Formula As Object
            Get
                Return Grid(AddressOf Sh.GetFormula)
            End Get
            Set(v As Object)
                Value = v
            End Set
        End Property

        Private Function Grid(cellOf As Func(Of Integer, Integer, Object)) As Object
            If R1 = R2 AndAlso C1 = C2 Then Return cellOf(R1, C1)
            Dim a = Array.CreateInstance(GetType(Object), {R2 - R1 + 1, C2 - C1 + 1}, {1, 1})
            For r = R1 To R2
                For c = C1 To C2
                    a.SetValue(cellOf(r, c), r - R1 + 1, c - C1 + 1)
                Next
            Next
            Return a
        End Function

        Public ReadOnly Property Row As Integer
            Get
                Return R1
            End Get
        End Property
        Public ReadOnly Property Column As Integer
            Get
                Return C1
            End Get
        End Property
        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sh, R1, C1, R2, C2, 1)
            End Get
        End Property
        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sh, R1, C1, R2, C2, 2)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return CInt(If(Kind = 1, R2 - R1 + 1, If(Kind = 2, C2 - C1 + 1, CLng(R2 - R1 + 1) * (C2 - C1 + 1))))
            End Get
        End Property
        Public ReadOnly Property Width As Double
            Get
                ' This stub uses a fixed 54 points per column, whereas Excel sums the columns'
                ' actual widths.
                Return (C2 - C1 + 1) * 54.0
            End Get
        End Property
        Public ReadOnly Property Height As Double
            Get
                ' This stub uses a fixed 13.5 points per row, whereas Excel sums the rows' actual
                ' heights.
                Return (R2 - R1 + 1) * 13.5
            End Get
        End Property

        ' Inserts as many rows as the range has at its first row, over its columns (whole rows for
        ' a row range); the cells there move down.
        Public Function Insert(Optional Shift As Object = Nothing, Optional CopyOrigin As Object = Nothing) As Object
            ' Shift and CopyOrigin are ignored and cells always move down, whereas Excel moves
            ' them right when Shift asks for that.
            Sh.ShiftRows(R1, R2 - R1 + 1, C1, C2)
            Sh.Changed(Me)
            Return True
        End Function
        ' Removes the range's rows over its columns; the cells below move up.
        Public Function Delete(Optional Shift As Object = Nothing) As Object
            ' Shift is ignored and cells always move up, whereas Excel moves them left when Shift
            ' asks for that.
            Sh.ShiftRows(R1, -(R2 - R1 + 1), C1, C2)
            Sh.Changed(Me)
            Return True
        End Function
        Public Function ClearContents() As Object
            Sh.ClearVals(R1, C1, R2, C2)
            Sh.Changed(Me)
            Return True
        End Function
        Public Function Clear() As Object
            ' Only format layers lying wholly inside the range are dropped, so a layer that merely
            ' overlaps it still shows; Excel clears all formatting of the range's cells.
            Sh.Fmts.RemoveAll(Function(f) f.R1 >= R1 AndAlso f.R2 <= R2 AndAlso f.C1 >= C1 AndAlso f.C2 <= C2)
            Return ClearContents()
        End Function

        Public Function [Select]() As Object
            Sh.Sel = Me
            Sh.Book?.App.Selected(Sh, Me)
            Return True
        End Function

        ' Merge keeps the first cell's content and drops merges it overlaps.
        Public Sub Merge(Optional Across As Object = Nothing)
            ' Across is ignored and the whole rectangle becomes one merge, whereas Excel with
            ' Across merges each row separately.
            UnMerge()
            Dim v As Object = Nothing
            Sh.Vals.TryGetValue(Worksheet.Key(R1, C1), v)
            Sh.ClearVals(R1, C1, R2, C2)
            If v IsNot Nothing Then Sh.Vals(Worksheet.Key(R1, C1)) = v
            Sh.SetFmt("Merge", True, R1, C1, R2, C2)
        End Sub
        Private Sub UnMerge()
            Sh.Fmts.RemoveAll(Function(f) f.Name = "Merge" AndAlso f.R1 <= R2 AndAlso f.R2 >= R1 AndAlso f.C1 <= C2 AndAlso f.C2 >= C1)
        End Sub
        Public Property MergeCells As Object
            Get
                ' Only the first cell is checked; Excel gives a null value when the range mixes
                ' merged and unmerged cells.
                Return Sh.FmtAt("Merge", R1, C1) IsNot Nothing
            End Get
            Set(v As Object)
                If CBool(v) Then Merge() Else UnMerge()
            End Set
        End Property
        Public ReadOnly Property MergeArea As Range
            Get
                Dim f = Sh.FmtAt("Merge", R1, C1)
                Return If(f Is Nothing, Me, New Range(Sh, f.R1, f.C1, f.R2, f.C2))
            End Get
        End Property

        ' "$A$1", "$A$1:$B$2", "$1:$3", "$A:$A"; further areas follow after commas.
        Public ReadOnly Property Address(Optional RowAbsolute As Object = True, Optional ColumnAbsolute As Object = True, Optional ReferenceStyle As Object = 1, Optional External As Object = False) As String
            Get
                ' ReferenceStyle and External are ignored, so the address is always in A1 style
                ' with no book or sheet name.
                Dim rd = If(CBool(RowAbsolute), "$", ""), cd = If(CBool(ColumnAbsolute), "$", "")
                Dim s As String
                If C1 = 1 AndAlso C2 = Worksheet.MaxC AndAlso (R1 <> 1 OrElse R2 <> Worksheet.MaxR) Then
                    s = rd & R1 & ":" & rd & R2
                ElseIf R1 = 1 AndAlso R2 = Worksheet.MaxR Then
                    s = cd & Worksheet.ColName(C1) & ":" & cd & Worksheet.ColName(C2)
                Else
                    s = cd & Worksheet.ColName(C1) & rd & R1
                    If R2 <> R1 OrElse C2 <> C1 Then s &= ":" & cd & Worksheet.ColName(C2) & rd & R2
                End If
                If More IsNot Nothing Then
                    For Each m In More
                        s &= "," & m.Address(RowAbsolute, ColumnAbsolute)
                    Next
                End If
                Return s
            End Get
        End Property

        ' Finds What among the cells' values, starting after After (default: the first cell) and
        ' wrapping round; the After cell itself comes last. Nothing when no cell matches.
        Public Function Find(What As Object, Optional After As Object = Nothing, Optional LookIn As Object = Nothing, Optional LookAt As Object = Nothing,
                             Optional SearchOrder As Object = Nothing, Optional SearchDirection As Object = XlSearchDirection.xlNext,
                             Optional MatchCase As Object = False, Optional MatchByte As Object = Nothing) As Range
            ' LookIn and MatchByte are ignored and only values are searched; omitted arguments
            ' take fixed defaults here, while Excel reuses the settings of the previous search.
            Dim w = CStr(What), nr As Long = R2 - R1 + 1, nc As Long = C2 - C1 + 1, total = nr * nc
            Dim byCol = SearchOrder IsNot Nothing AndAlso CInt(SearchOrder) = XlSearchOrder.xlByColumns
            Dim whole = LookAt IsNot Nothing AndAlso CInt(LookAt) = XlLookAt.xlWhole
            Dim back = SearchDirection IsNot Nothing AndAlso CInt(SearchDirection) = XlSearchDirection.xlPrevious
            Dim cmp = If(CBool(MatchCase), StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            Dim pos = Function(r As Long, c As Long) If(byCol, (c - C1) * nr + (r - R1), (r - R1) * nc + (c - C1))
            Dim a = If(TryCast(After, Range), Cell(R1, C1))
            Dim start = pos(a.R1, a.C1), best As Long = Long.MaxValue, hit As Range = Nothing
            For Each kk In Sh.Vals.Keys.ToList()
                Dim r = CInt(kk \ Worksheet.K), c = CInt(kk Mod Worksheet.K)
                If r < R1 OrElse r > R2 OrElse c < C1 OrElse c > C2 Then Continue For
                Dim t = Convert.ToString(Sh.GetVal(r, c))
                If Not If(whole, String.Equals(t, w, cmp), t.IndexOf(w, cmp) >= 0) Then Continue For
                Dim d = If(back, start - pos(r, c), pos(r, c) - start)
                d = (d + total) Mod total
                If d = 0 Then d = total
                If d < best Then best = d : hit = Cell(r, c)
            Next
            Return hit
        End Function

        Public Property HorizontalAlignment As Object
            Get
                Return GetF("HorizontalAlignment", CInt(XlHAlign.xlHAlignGeneral))
            End Get
            Set(v As Object)
                SetF("HorizontalAlignment", CInt(v))
            End Set
        End Property
        Public Property VerticalAlignment As Object
            Get
                Return GetF("VerticalAlignment", CInt(XlVAlign.xlVAlignBottom))
            End Get
            Set(v As Object)
                SetF("VerticalAlignment", CInt(v))
            End Set
        End Property
        Public Property NumberFormatLocal As Object
            Get
                Return GetF("NumberFormatLocal", "G/標準")
            End Get
            Set(v As Object)
                SetF("NumberFormatLocal", CStr(v))
            End Set
        End Property
        Public ReadOnly Property Font As Font
            Get
                Return New Font With {.R = Me}
            End Get
        End Property
        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior With {.R = Me}
            End Get
        End Property
        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders With {.R = Me}
            End Get
        End Property

        Friend Function GetF(name As String, def As Object) As Object
            ' Only the first cell's setting is read, whereas Excel gives a null value when the
            ' range's cells differ.
            Return Sh.GetFmt(name, R1, C1, def)
        End Function
        Friend Sub SetF(name As String, v As Object)
            Sh.SetFmt(name, v, R1, C1, R2, C2)
        End Sub
    End Class

    Public Class Font
        Friend R As Range
        Public Property Size As Object
            Get
                Return R.GetF("Font.Size", 11.0)
            End Get
            Set(v As Object)
                R.SetF("Font.Size", CDbl(v))
            End Set
        End Property
    End Class

    Public Class Interior
        Friend R As Range
        Public Property ColorIndex As Object
            Get
                Return R.GetF("Interior.ColorIndex", CInt(XlColorIndex.xlColorIndexNone))
            End Get
            Set(v As Object)
                R.SetF("Interior.ColorIndex", CInt(v))
            End Set
        End Property
        Public Property Pattern As Object
            Get
                Return R.GetF("Interior.Pattern", CInt(XlPattern.xlPatternNone))
            End Get
            Set(v As Object)
                R.SetF("Interior.Pattern", CInt(v))
            End Set
        End Property
        Public Property PatternColorIndex As Object
            Get
                Return R.GetF("Interior.PatternColorIndex", CInt(XlColorIndex.xlColorIndexAutomatic))
            End Get
            Set(v As Object)
                R.SetF("Interior.PatternColorIndex", CInt(v))
            End Set
        End Property
    End Class

    Public Class Borders
        Friend R As Range
        Default Public ReadOnly Property Item(Index As XlBordersIndex) As Border
            Get
                Return New Border With {.R = R, .Index = Index}
            End Get
        End Property
    End Class

    ' A border line. Lines between cells are kept once: "H" is the line under row r, "V" the line
    ' right of column c, so one cell's bottom edge is the next cell's top edge.
    Public Class Border
        Friend R As Range, Index As XlBordersIndex

        Private Function Line(ByRef r1 As Integer, ByRef c1 As Integer, ByRef r2 As Integer, ByRef c2 As Integer) As String
            r1 = R.R1 : c1 = R.C1 : r2 = R.R2 : c2 = R.C2
            Select Case Index
                Case XlBordersIndex.xlEdgeLeft : c1 -= 1 : c2 = c1 : Return "V"
                Case XlBordersIndex.xlEdgeRight : c1 = c2 : Return "V"
                Case XlBordersIndex.xlInsideVertical : c2 -= 1 : Return "V"
                Case XlBordersIndex.xlEdgeTop : r1 -= 1 : r2 = r1 : Return "H"
                Case XlBordersIndex.xlEdgeBottom : r1 = r2 : Return "H"
                Case XlBordersIndex.xlInsideHorizontal : r2 -= 1 : Return "H"
                Case Else : Return "D" & CInt(Index)
            End Select
        End Function
        Private Function GetB(prop As String, def As Integer) As Object
            Dim r1, c1, r2, c2 As Integer
            Dim n = Line(r1, c1, r2, c2)
            Return If(r2 < r1 OrElse c2 < c1, def, R.Sh.GetFmt(n & prop, r1, c1, def))
        End Function
        Private Sub SetB(prop As String, v As Object)
            Dim r1, c1, r2, c2 As Integer
            Dim n = Line(r1, c1, r2, c2)
            R.Sh.SetFmt(n & prop, CInt(v), r1, c1, r2, c2)
        End Sub

        Public Property LineStyle As Object
            Get
                Return GetB(".LineStyle", XlLineStyle.xlLineStyleNone)
            End Get
            Set(v As Object)
                SetB(".LineStyle", v)
            End Set
        End Property
        Public Property Weight As Object
            Get
                Return GetB(".Weight", XlBorderWeight.xlThin)
            End Get
            Set(v As Object)
                SetB(".Weight", v)
            End Set
        End Property
        Public Property ColorIndex As Object
            Get
                Return GetB(".ColorIndex", XlColorIndex.xlColorIndexAutomatic)
            End Get
            Set(v As Object)
                SetB(".ColorIndex", v)
            End Set
        End Property
    End Class
End Namespace
