' Stand-in for Microsoft Excel's COM object model used by IxleVan: Workbooks and Workbook. A new book
' gets SheetsInNewWorkbook empty sheets; Open reads a real .xlsx file (every sheet's values and
' formulas, its merged areas, the sheet names and order) into the in-memory model through ClosedXML.
Imports ClosedXML.Excel

Namespace Excel
    Public Class Workbooks
        Friend ReadOnly L As New List(Of Workbook)
        Friend ReadOnly App As ApplicationClass
        Private made As Integer

        Friend Sub New(app As ApplicationClass)
            Me.App = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return L.Count
            End Get
        End Property

        Public Function Add(Optional Template As Object = Nothing) As Workbook
            made += 1
            Dim wb As New Workbook(App, "Book" & made)
            For i = 1 To App.SheetsInNewWorkbook
                wb.Sheets.L.Add(New Worksheet(wb, "Sheet" & i))
            Next
            wb.Act = wb.Sheets.L(0)
            App.Opened(wb, False)
            Return wb
        End Function

        Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing) As Workbook
            Dim wb As New Workbook(App, IO.Path.GetFileName(Filename))
            Using x As New XLWorkbook(Filename)
                For Each s In x.Worksheets
                    Dim ws As New Worksheet(wb, s.Name)
                    wb.Sheets.L.Add(ws)
                    If s.TabActive OrElse wb.Act Is Nothing Then wb.Act = ws
                    For Each c In s.CellsUsed()
                        Dim v = If(c.HasFormula, New Fx With {.Text = "=" & c.FormulaA1}, FromXL(c.Value))
                        If v IsNot Nothing Then ws.Vals(Worksheet.Key(c.Address.RowNumber, c.Address.ColumnNumber)) = v
                    Next
                    For Each m In s.MergedRanges
                        ws.SetFmt("Merge", True, m.RangeAddress.FirstAddress.RowNumber, m.RangeAddress.FirstAddress.ColumnNumber,
                                  m.RangeAddress.LastAddress.RowNumber, m.RangeAddress.LastAddress.ColumnNumber)
                    Next
                Next
            End Using
            App.Opened(wb, True)
            Return wb
        End Function

        ' A ClosedXML cell value as Excel hands it out: Nothing, Double, Boolean, Date or String.
        Friend Shared Function FromXL(v As XLCellValue) As Object
            Select Case v.Type
                Case XLDataType.Blank : Return Nothing
                Case XLDataType.Number : Return v.GetNumber()
                Case XLDataType.Boolean : Return v.GetBoolean()
                Case XLDataType.DateTime : Return v.GetDateTime()
                Case XLDataType.TimeSpan : Return v.GetTimeSpan().TotalDays
                Case Else : Return If(v.ToString() = "", Nothing, v.ToString())
            End Select
        End Function
    End Class

    Public Class Workbook
        Friend ReadOnly App As ApplicationClass
        Friend Act As Worksheet
        Public ReadOnly Property Name As String
        Public ReadOnly Property Sheets As Sheets

        Friend Sub New(app As ApplicationClass, name As String)
            Me.App = app
            Me.Name = name
            Sheets = New Sheets(Me)
        End Sub

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return Sheets
            End Get
        End Property
        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return Act
            End Get
        End Property

        ' The user closing the book: WorkbookDeactivate, then the book is gone.
        Public Sub Close(Optional SaveChanges As Object = Nothing)
            App.Closed(Me)
        End Sub
    End Class
End Namespace
