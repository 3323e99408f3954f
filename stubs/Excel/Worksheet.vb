' Stand-in for Microsoft Excel's COM object model used by IxleVan: Sheets and Worksheet. A sheet keeps
' its cell contents in memory (Nothing, Double, String, Boolean, Date or a formula), its formats as
' layers over rectangles (the last one set wins), moves both on row insert/delete, and works out a
' formula's value from the cells it refers to (ClosedXML's calculation engine).
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports ClosedXML.Excel

Namespace Excel
    Public Class Sheets
        Friend ReadOnly L As New List(Of Worksheet)
        Friend ReadOnly Book As Workbook

        Friend Sub New(book As Workbook)
            Me.Book = book
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return L.Count
            End Get
        End Property

        ' By 1-based position or by name (case ignored), as Excel does.
        Default Public ReadOnly Property Item(Index As Object) As Worksheet
            Get
                If TypeOf Index Is String Then
                    Dim ws = L.Find(Function(s) String.Equals(s.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If ws Is Nothing Then Throw New ArgumentException("No sheet named " & CStr(Index))
                    Return ws
                End If
                Return L(CInt(Index) - 1)
            End Get
        End Property

        ' Without Before/After the new sheet goes before the active one; it becomes the active sheet.
        Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing, Optional Count As Object = Nothing, Optional Type As Object = Nothing) As Worksheet
            Dim n = 1
            Do While L.Exists(Function(s) String.Equals(s.Name, "Sheet" & n, StringComparison.OrdinalIgnoreCase))
                n += 1
            Loop
            Dim ws As New Worksheet(Book, "Sheet" & n)
            If After IsNot Nothing Then
                L.Insert(L.IndexOf(After) + 1, ws)
            Else
                L.Insert(L.IndexOf(If(Before, Book.Act)), ws)
            End If
            Book.App.Show(ws, True)
            Return ws
        End Function
    End Class

    ' A formula as typed; its value is worked out when read.
    Friend Class Fx
        Friend Text As String
    End Class

    ' One format setting over a rectangle of cells.
    Friend Class Fmt
        Friend Name As String, Value As Object, R1, C1, R2, C2 As Integer
        Friend Function Has(r As Integer, c As Integer) As Boolean
            Return r >= R1 AndAlso r <= R2 AndAlso c >= C1 AndAlso c <= C2
        End Function
    End Class

    Public Class Worksheet
        Friend Const MaxR As Integer = 1048576, MaxC As Integer = 16384, K As Long = 32768
        Friend Book As Workbook
        Friend Vals As New Dictionary(Of Long, Object)
        Friend ReadOnly Fmts As New List(Of Fmt)
        Private mSel As Range
        Public Property Name As String

        Public Sub New()
        End Sub
        Friend Sub New(book As Workbook, name As String)
            Me.Book = book
            Me.Name = name
        End Sub

        Public ReadOnly Property Index As Integer
            Get
                Return Book.Sheets.L.IndexOf(Me) + 1
            End Get
        End Property
        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, MaxR, MaxC)
            End Get
        End Property
        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, 1, 1, MaxR, MaxC, 1)
            End Get
        End Property
        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, 1, 1, MaxR, MaxC, 2)
            End Get
        End Property

        ' Range("A1"), Range("$B$2"), Range("a4:e4"), Range("1:3"), Range("aa:aa"), Range("A1:B2,D4")
        ' and Range(cell, cell) (the rectangle spanning both).
        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                If Cell2 Is Nothing AndAlso TypeOf Cell1 Is String Then
                    Dim rs = CStr(Cell1).Split(","c).Select(Function(p) Area(p)).ToList()
                    If rs.Count > 1 Then rs(0).More = rs.Skip(1).ToList()
                    Return rs(0)
                End If
                Dim a = If(TryCast(Cell1, Range), Area(CStr(Cell1)))
                Dim b = If(TryCast(If(Cell2, Cell1), Range), Area(CStr(Cell2)))
                Return New Range(Me, Math.Min(a.R1, b.R1), Math.Min(a.C1, b.C1), Math.Max(a.R2, b.R2), Math.Max(a.C2, b.C2))
            End Get
        End Property

        ' From A1 to the last row and column that hold something.
        Public ReadOnly Property UsedRange As Range
            Get
                Dim r = 1, c = 1
                For Each kk In Vals.Keys
                    r = Math.Max(r, CInt(kk \ K))
                    c = Math.Max(c, CInt(kk Mod K))
                Next
                Return New Range(Me, 1, 1, r, c)
            End Get
        End Property

        ' Moves the sheet just before Before or just after After.
        Public Sub Move(Optional Before As Object = Nothing, Optional After As Object = Nothing)
            Dim t As Worksheet = If(Before, After)
            If t Is Me Then Return
            Dim l = Book.Sheets.L
            l.Remove(Me)
            l.Insert(l.IndexOf(t) + If(Before Is Nothing, 1, 0), Me)
        End Sub

        Public Sub [Select](Optional Replace As Object = Nothing)
            Book.App.Show(Me)
        End Sub
        Public Sub Activate()
            Book.App.Show(Me)
        End Sub

        ' The sheet's selection (A1 until something is selected).
        Friend Property Sel As Range
            Get
                Return If(mSel, New Range(Me, 1, 1, 1, 1))
            End Get
            Set(value As Range)
                mSel = value
            End Set
        End Property

        Friend Shared Function Key(r As Integer, c As Integer) As Long
            Return r * K + c
        End Function

        ' "B2", "$B$2", "a4:e4", "1:3", "a:a" as a rectangle of this sheet.
        Friend Function Area(a As String) As Range
            Dim p = a.Replace("$", "").Split(":"c)
            Dim x = Corner(p(0)), y = Corner(p(p.Length - 1))
            If x(1) = 0 AndAlso y(1) = 0 Then x(1) = 1 : y(1) = MaxC
            If x(0) = 0 AndAlso y(0) = 0 Then x(0) = 1 : y(0) = MaxR
            Return New Range(Me, Math.Min(x(0), y(0)), Math.Min(x(1), y(1)), Math.Max(x(0), y(0)), Math.Max(x(1), y(1)))
        End Function
        Private Shared Function Corner(s As String) As Integer()
            Dim m = Regex.Match(s.Trim(), "^([A-Za-z]{0,3})(\d*)$")
            If Not m.Success OrElse s.Trim() = "" Then Throw New ArgumentException("Bad cell reference: " & s)
            Dim c = 0
            For Each ch In m.Groups(1).Value.ToUpperInvariant()
                c = c * 26 + AscW(ch) - 64
            Next
            Return {If(m.Groups(2).Value = "", 0, CInt(m.Groups(2).Value)), c}
        End Function
        Friend Shared Function ColName(c As Integer) As String
            Dim s = ""
            Do While c > 0
                s = ChrW(65 + (c - 1) Mod 26) & s
                c = (c - 1) \ 26
            Loop
            Return s
        End Function

        ' What a cell holds as Excel gives it out: a formula's value is worked out.
        Friend Function GetVal(r As Integer, c As Integer) As Object
            Dim v As Object = Nothing
            Vals.TryGetValue(Key(r, c), v)
            If TypeOf v Is Fx Then Return Calc(DirectCast(v, Fx).Text)
            Return v
        End Function
        Friend Function GetFormula(r As Integer, c As Integer) As Object
            Dim v As Object = Nothing
            Vals.TryGetValue(Key(r, c), v)
            If TypeOf v Is Fx Then Return DirectCast(v, Fx).Text
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function

        ' Stores what was written as Excel would: "" clears; text that reads as a number becomes a
        ' Double unless it starts with an apostrophe (kept as text without it) or the cell has the
        ' text format "@"; "=..." is a formula; other numbers become Double.
        Friend Sub SetVal(r As Integer, c As Integer, v As Object)
            Dim s = TryCast(v, String), d As Double
            If v Is Nothing OrElse TypeOf v Is DBNull OrElse s = "" AndAlso s IsNot Nothing Then
                Vals.Remove(Key(r, c))
                Return
            End If
            If s IsNot Nothing Then
                If s.StartsWith("'") Then
                    v = s.Substring(1)
                ElseIf "@".Equals(GetFmt("NumberFormatLocal", r, c, Nothing)) Then
                ElseIf s.StartsWith("=") Then
                    v = New Fx With {.Text = s}
                ElseIf s.Any(AddressOf Char.IsDigit) AndAlso Double.TryParse(s, NumberStyles.Float, CultureInfo.CurrentCulture, d) Then
                    v = d
                End If
            ElseIf Not (TypeOf v Is Boolean OrElse TypeOf v Is Date) AndAlso IsNumeric(v) Then
                v = CDbl(v)
            End If
            Vals(Key(r, c)) = v
        End Sub

        Friend Sub ClearVals(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer)
            For Each kk In Vals.Keys.ToList()
                Dim r = CInt(kk \ K), c = CInt(kk Mod K)
                If r >= r1 AndAlso r <= r2 AndAlso c >= c1 AndAlso c <= c2 Then Vals.Remove(kk)
            Next
        End Sub

        ' A formula's value: the cells it names are copied into a scratch ClosedXML sheet, which
        ' evaluates it.
        Friend Function Calc(f As String) As Object
            Dim src As New List(Of Object())
            For Each m As Match In Regex.Matches(f, "\$?[A-Za-z]{1,3}\$?\d+(:\$?[A-Za-z]{1,3}\$?\d+)?")
                Dim a = Area(m.Value)
                For r = a.R1 To a.R2
                    For c = a.C1 To a.C2
                        Dim v = GetVal(r, c)
                        If v IsNot Nothing Then src.Add({r, c, v})
                    Next
                Next
            Next
            Try
                Dim x = New XLWorkbook().AddWorksheet("s")
                For Each e In src
                    x.Cell(CInt(e(0)), CInt(e(1))).Value = XLCellValue.FromObject(e(2), CultureInfo.InvariantCulture)
                Next
                Return Workbooks.FromXL(x.Evaluate(f.Substring(1).Trim()))
            Catch ex As Exception
                Return "#NAME?"
            End Try
        End Function

        ' The format value name has at (r, c): the last layer set over it, else def.
        Friend Function GetFmt(name As String, r As Integer, c As Integer, def As Object) As Object
            Dim f = FmtAt(name, r, c)
            Return If(f Is Nothing, def, f.Value)
        End Function
        Friend Function FmtAt(name As String, r As Integer, c As Integer) As Fmt
            For i = Fmts.Count - 1 To 0 Step -1
                If Fmts(i).Name = name AndAlso Fmts(i).Has(r, c) Then Return Fmts(i)
            Next
            Return Nothing
        End Function
        Friend Sub SetFmt(name As String, v As Object, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer)
            If r2 < r1 OrElse c2 < c1 Then Return
            Fmts.RemoveAll(Function(f) f.Name = name AndAlso f.R1 >= r1 AndAlso f.R2 <= r2 AndAlso f.C1 >= c1 AndAlso f.C2 <= c2)
            Fmts.Add(New Fmt With {.Name = name, .Value = v, .R1 = r1, .C1 = c1, .R2 = r2, .C2 = c2})
        End Sub

        ' Inserts n rows at row r (n < 0: deletes -n rows from r) over columns c1 to c2: contents
        ' and formats below move down (up); formats spanning r grow (shrink).
        Friend Sub ShiftRows(r As Integer, n As Integer, c1 As Integer, c2 As Integer)
            Dim nv As New Dictionary(Of Long, Object)
            For Each kv In Vals
                Dim vr = CInt(kv.Key \ K), vc = CInt(kv.Key Mod K)
                If vc >= c1 AndAlso vc <= c2 AndAlso vr >= r Then
                    If vr < r - n Then Continue For
                    vr += n
                    If vr > MaxR Then Continue For
                End If
                nv(Key(vr, vc)) = kv.Value
            Next
            Vals = nv
            For Each f In Fmts.ToList()
                If f.C1 < c1 OrElse f.C2 > c2 OrElse f.R1 = 1 AndAlso f.R2 = MaxR Then Continue For
                If n > 0 Then
                    If f.R1 >= r Then f.R1 += n
                    If f.R2 >= r Then f.R2 = Math.Min(f.R2 + n, MaxR)
                Else
                    f.R1 = If(f.R1 >= r - n, f.R1 + n, Math.Min(f.R1, r))
                    f.R2 = If(f.R2 >= r - n, f.R2 + n, Math.Min(f.R2, r - 1))
                    If f.R2 < f.R1 Then Fmts.Remove(f)
                End If
            Next
        End Sub

        Friend Sub Changed(target As Range)
            Book?.App.Changed(Me, target)
        End Sub
    End Class
End Namespace
