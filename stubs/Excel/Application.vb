' Stand-in for Microsoft Excel's COM object model used by IxleVan: the Application (interface with
' its CoClass ApplicationClass, the _Application members and the application events) and Window.
' It keeps its workbooks in memory and raises the events synchronously, as Excel does.
Imports System.Runtime.InteropServices

Namespace Excel
    <CoClass(GetType(ApplicationClass))>
    Public Interface Application
        Inherits _Application, AppEvents_Event
    End Interface

    Public Interface _Application
        ReadOnly Property ActiveSheet As Worksheet
        ReadOnly Property ActiveCell As Range
        ReadOnly Property ActiveWindow As Window
        ReadOnly Property Selection As Object
        ReadOnly Property Sheets As Sheets
        ReadOnly Property Worksheets As Sheets
        ReadOnly Property Workbooks As Workbooks
        ReadOnly Property Cells As Range
        ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
        Property ScreenUpdating As Boolean
        Property Visible As Boolean
        Property WindowState As XlWindowState
        Property Left As Double
        Property Top As Double
        Property Width As Double
        Property Height As Double
        Property Caption As String
        Property SheetsInNewWorkbook As Integer
        Sub Quit()
        Sub DoubleClick()
    End Interface

    Public Interface AppEvents_Event
        Event SheetChange(Sh As Object, Target As Range)
        Event SheetSelectionChange(Sh As Object, Target As Range)
        Event SheetBeforeDoubleClick(Sh As Object, Target As Range, ByRef Cancel As Boolean)
        Event SheetActivate(Sh As Object)
        Event SheetDeactivate(Sh As Object)
        Event WorkbookNewSheet(Wb As Workbook, Sh As Object)
        Event NewWorkbook(Wb As Workbook)
        Event WorkbookOpen(Wb As Workbook)
        Event WorkbookDeactivate(Wb As Workbook)
    End Interface

    Public Class ApplicationClass
        Implements Application
        Friend ReadOnly Books As New Workbooks(Me)
        Friend ActBook As Workbook

        Public Event SheetChange(Sh As Object, Target As Range) Implements AppEvents_Event.SheetChange
        Public Event SheetSelectionChange(Sh As Object, Target As Range) Implements AppEvents_Event.SheetSelectionChange
        Public Event SheetBeforeDoubleClick(Sh As Object, Target As Range, ByRef Cancel As Boolean) Implements AppEvents_Event.SheetBeforeDoubleClick
        Public Event SheetActivate(Sh As Object) Implements AppEvents_Event.SheetActivate
        Public Event SheetDeactivate(Sh As Object) Implements AppEvents_Event.SheetDeactivate
        Public Event WorkbookNewSheet(Wb As Workbook, Sh As Object) Implements AppEvents_Event.WorkbookNewSheet
        Public Event NewWorkbook(Wb As Workbook) Implements AppEvents_Event.NewWorkbook
        Public Event WorkbookOpen(Wb As Workbook) Implements AppEvents_Event.WorkbookOpen
        Public Event WorkbookDeactivate(Wb As Workbook) Implements AppEvents_Event.WorkbookDeactivate

        Public Property ScreenUpdating As Boolean = True Implements _Application.ScreenUpdating
        Public Property Visible As Boolean Implements _Application.Visible
        Public Property WindowState As XlWindowState = XlWindowState.xlNormal Implements _Application.WindowState
        Public Property Left As Double Implements _Application.Left
        Public Property Top As Double Implements _Application.Top
        Public Property Width As Double = 800 Implements _Application.Width
        Public Property Height As Double = 600 Implements _Application.Height
        Public Property Caption As String = "Microsoft Excel" Implements _Application.Caption
        Public Property SheetsInNewWorkbook As Integer = 3 Implements _Application.SheetsInNewWorkbook

        Public ReadOnly Property ActiveSheet As Worksheet Implements _Application.ActiveSheet
            Get
                Return ActBook?.Act
            End Get
        End Property
        Public ReadOnly Property Selection As Object Implements _Application.Selection
            Get
                Return ActiveSheet.Sel
            End Get
        End Property
        Public ReadOnly Property ActiveCell As Range Implements _Application.ActiveCell
            Get
                Dim s = ActiveSheet.Sel
                Return New Range(s.Sh, s.R1, s.C1, s.R1, s.C1)
            End Get
        End Property
        Public ReadOnly Property ActiveWindow As Window Implements _Application.ActiveWindow
            Get
                Return New Window With {.App = Me}
            End Get
        End Property
        Public ReadOnly Property Sheets As Sheets Implements _Application.Sheets
            Get
                Return ActBook?.Sheets
            End Get
        End Property
        Public ReadOnly Property Worksheets As Sheets Implements _Application.Worksheets
            Get
                Return Sheets
            End Get
        End Property
        Public ReadOnly Property Workbooks As Workbooks Implements _Application.Workbooks
            Get
                Return Books
            End Get
        End Property
        Public ReadOnly Property Cells As Range Implements _Application.Cells
            Get
                Return ActiveSheet.Cells
            End Get
        End Property
        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range Implements _Application.Range
            Get
                Return ActiveSheet.Range(Cell1, Cell2)
            End Get
        End Property

        ' Closes every book without the events (Excel's own shutdown).
        Public Sub Quit() Implements _Application.Quit
            Books.L.Clear()
            ActBook = Nothing
            Visible = False
        End Sub

        ' What a user's double-click on the active cell does: SheetBeforeDoubleClick first.
        Public Sub DoubleClick() Implements _Application.DoubleClick
            ' Cancel is passed to the handlers but never read afterwards, and nothing else happens
            ' here, whereas Excel goes on to its default double-click action, such as editing the
            ' cell, unless a handler sets Cancel to True.
            Dim cancel As Boolean
            RaiseEvent SheetBeforeDoubleClick(ActiveSheet, ActiveCell, cancel)
        End Sub

        Friend Sub Changed(sh As Worksheet, target As Range)
            RaiseEvent SheetChange(sh, target)
        End Sub
        Friend Sub Selected(sh As Worksheet, target As Range)
            RaiseEvent SheetSelectionChange(sh, target)
        End Sub

        ' Makes ws the active sheet (and its book the active book): SheetDeactivate for the sheet
        ' left, then WorkbookNewSheet for a sheet just added, then SheetActivate.
        Friend Sub Show(ws As Worksheet, Optional added As Boolean = False)
            Dim old = ws.Book.Act
            If old IsNot Nothing AndAlso old IsNot ws Then RaiseEvent SheetDeactivate(old)
            ws.Book.Act = ws
            ActBook = ws.Book
            If added Then RaiseEvent WorkbookNewSheet(ws.Book, ws)
            If old IsNot ws Then RaiseEvent SheetActivate(ws)
        End Sub

        Friend Sub Opened(wb As Workbook, fromFile As Boolean)
            Books.L.Add(wb)
            ActBook = wb
            If fromFile Then RaiseEvent WorkbookOpen(wb) Else RaiseEvent NewWorkbook(wb)
        End Sub

        Friend Sub Closed(wb As Workbook)
            RaiseEvent WorkbookDeactivate(wb)
            Books.L.Remove(wb)
            ActBook = Books.L.LastOrDefault()
        End Sub
    End Class

    Public Class Window
        Friend App As ApplicationClass
        Public ReadOnly Property RangeSelection As Range
            Get
                Return App.ActiveSheet.Sel
            End Get
        End Property
    End Class
End Namespace
