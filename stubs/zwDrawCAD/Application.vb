' Plain stand-in for the CAD program's COM API (namespace zwDrawCAD) as used by IxleVan: the running
' CAD (Application), its documents, views, snap and database. It is not a CAD system: a document
' only keeps what the program draws into it (see Drawing.vb) and what is removed, and does not read
' or write drawing files. Members marked "the user's side" are not called by the program; tests use
' them to act as the user's hand in the drawing and to read back what was drawn.
Namespace zwDrawCAD

    Public Class Application
        Public Event Quit()

        ''' <summary>The user's side: the running CAD, started by the first New Tool; Nothing after UserQuit.</summary>
        Public Shared Current As Application
        Friend ReadOnly Tools As New List(Of ToolClass)
        Public ReadOnly Documents As New Documents(Me)
        Private Active As Document
        Public Caption As String = "zwDrawCAD"
        Public WindowState As Integer
        Public Visible As Boolean
        Public GroupMode As Boolean

        Friend Sub New()
        End Sub

        ''' <summary>Nothing when no document is open.</summary>
        Public Property ActiveDocument As Document
            Get
                Return Active
            End Get
            Friend Set(ByVal value As Document)
                Active = value
            End Set
        End Property

        Public Function GetDoc() As Document
            Return Active
        End Function

        ''' <summary>Opens the drawing at path as the active document (the file itself is not read).</summary>
        Public Function open(ByVal path As String) As Object
            Dim d As Document = Documents.Add("")
            d.FullName = path
            d.Name = IO.Path.GetFileName(path)
            Return d
        End Function

        Public Function GetGroupMode() As Boolean
            Return GroupMode
        End Function

        Public Sub SetGroupMode(ByVal value As Boolean)
            GroupMode = value
        End Sub

        Friend ReadOnly Property ActiveView As View
            Get
                If Active Is Nothing Then Return Nothing
                Return Active.Views(0)
            End Get
        End Property

        ''' <summary>The user's side: a left click at (x, y) in the active document's view.</summary>
        Public Sub Click(ByVal x As Double, ByVal y As Double)
            For Each t As ToolClass In Tools.ToArray()
                If t.Connected Then t.RaiseClick(ActiveView, New DPoint With {.x = x, .y = y}, False)
            Next
        End Sub

        ''' <summary>The user's side: a double click at (x, y) in the active document's view.</summary>
        Public Sub DoubleClick(ByVal x As Double, ByVal y As Double)
            For Each t As ToolClass In Tools.ToArray()
                If t.Connected Then t.RaiseClick(ActiveView, New DPoint With {.x = x, .y = y}, True)
            Next
        End Sub

        ''' <summary>
        ''' The user's side: selects the primitive at position pos of the active document (a text, a
        ''' dimension, a group with all it holds, or an element inside a group), the only selection,
        ''' then raises StatusChange(view, 1).
        ''' </summary>
        Public Sub Pick(ByVal pos As Integer)
            Active.SelectAll(False)
            Active.SelectAt(pos, True)
            For Each t As ToolClass In Tools.ToArray()
                If t.Connected Then t.RaiseStatusChange(ActiveView, 1)
            Next
        End Sub

        ''' <summary>The user's side: the user ends the CAD; raises Quit, and the next New Tool starts a new CAD.</summary>
        Public Sub UserQuit()
            RaiseEvent Quit()
            Documents.Clear()
            Active = Nothing
            If Current Is Me Then Current = Nothing
        End Sub
    End Class

    Public Class Documents
        Inherits List(Of Document)
        Private ReadOnly App As Application

        Friend Sub New(ByVal app As Application)
            Me.App = app
        End Sub

        ''' <summary>Adds a new empty document (named Drawing1, Drawing2, ...) and makes it active.</summary>
        Public Overloads Function Add(ByVal template As String) As Document
            Dim d As New Document(App, "Drawing" & (Count + 1))
            Add(d)
            App.ActiveDocument = d
            Return d
        End Function
    End Class

    Public Interface IDocument
        ReadOnly Property DataBase As CADDB
    End Interface

    Public Class View
        Public ReadOnly Document As Document

        Friend Sub New(ByVal doc As Document)
            Document = doc
        End Sub
    End Class

    Public Interface ISnap
        Function Snapping(ByRef pt As DPoint, ByVal vw As View) As Boolean
    End Interface

    ''' <summary>Snapping always succeeds and leaves the point as clicked.</summary>
    Public Class Snap
        Implements ISnap

        Public Function Snapping(ByRef pt As DPoint, ByVal vw As View) As Boolean Implements ISnap.Snapping
            Return True
        End Function
    End Class

    ''' <summary>The drawing's scale, Numerator : Denominator (1 : 1 unless the user's side sets it).</summary>
    Public Class DrawInfo
        Public Numerator As Double = 1
        Public Denominator As Double = 1
    End Class

    ''' <summary>The document's database as the program reads the selection from it.</summary>
    Public Class CADDB
        Private ReadOnly Doc As Document
        ''' <summary>The user's side: the last undo delimiter the program set.</summary>
        Public Delimitter As String

        Friend Sub New(ByVal doc As Document)
            Me.Doc = doc
        End Sub

        ''' <summary>Position of the first selected primitive (a group before its members); 0 when none.</summary>
        Public Function GetSelectHeadPosition() As Integer
            Return Tree.FirstSelected(Doc.Items)
        End Function

        Public Function GetAt(ByVal pos As Integer) As Primitive
            Return Doc.Find(pos)
        End Function

        Public Sub SetDelimitter(ByVal name As String)
            Delimitter = name
        End Sub
    End Class

End Namespace
