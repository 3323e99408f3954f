' Plain stand-in for the CAD program's COM API (namespace zwDrawCAD) as used by IxleVan: a document
' and the primitives drawn into it (groups holding lines, arcs, texts, marks, arrows and balloons,
' dimensions), points and the enums. It is not a CAD system: nothing is rendered; a document keeps
' what was drawn and what was removed so that a test can read them back (the user's side).
Namespace zwDrawCAD

    ''' <summary>Every spelling the program uses; spellings of one kind share a value.</summary>
    Public Enum ZwClassType
        ZwClassType_Group = 1
        ZW_CTYPE_GROUP = 1
        zwclGroup = 1
        ZwClassType_Text = 2
        ZW_CTYPE_TEXT = 2
        zwclDbText = 2
        ZwClassType_Dimension = 3
        ZW_CTYPE_DIMENSION = 3
        zwclDimension = 3
        ZwClassType_MText = 4
        ZW_CTYPE_MTEXT = 4
        zwclShape = 5
        ZwClassType_Xline = 6
        ' Kinds the stand-in keeps for what the program draws.
        ZwClassType_Line = 7
        ZwClassType_Arc = 8
        ZwClassType_Mark = 9
        ZwClassType_Arrow = 10
        ZwClassType_Balloon = 11
    End Enum

    Public Enum ZwPointMarkType
        zcDot = 0
        ZwPoint = 0
        zw_cross = 1
        zwPointMarkCross = 1
        ZwPointMark_Cross = 1
        zwPointMarkType_Cross = 1
        PointMarkBox = 2
        zw_gra_marker = 3
        ZmtSnap = 4
        ZwPointMarkType_Add = 5
    End Enum

    Public Class DPoint
        Public x As Double
        Public y As Double
    End Class

    Public Class DPointClass
        Inherits DPoint
    End Class

    ''' <summary>A mark a tool shows at a point (Tool.AddPointMark).</summary>
    Public Class PointMark
        Public MarkType As ZwPointMarkType
        Public x As Double
        Public y As Double
    End Class

    Public Class [Property]
    End Class

    ''' <summary>
    ''' One drawn thing. Line, arrow: (X1, Y1)-(X2, Y2), Mark = arrow type. Arc: centre (X1, Y1),
    ''' Radius, StartAngle, EndAngle in degrees. Text: Text at (X1, Y1), Angle, Placement 0-8.
    ''' Mark: mark number Mark at (X1, Y1). Balloon: (X1, Y1)-(X2, Y2), Size, Text.
    ''' </summary>
    Public Class Primitive
        Public ClassType As ZwClassType
        Public Position As Integer
        Public Property Text As String
        Public X1, Y1, X2, Y2, Radius, StartAngle, EndAngle, Angle, Size As Double
        Public Placement, Mark As Integer
        Public Selected As Boolean
        ''' <summary>The group holding it; Nothing at the top of the document.</summary>
        Public Group As GroupData
    End Class

    Public Class GroupData
        Inherits Primitive
        Public ReadOnly Items As New List(Of Primitive)

        ''' <summary>Position of the first selected primitive inside the group; 0 when none.</summary>
        Public Function GetSelectHeadPosition() As Integer
            Return Tree.FirstSelected(Items)
        End Function

        Public Function GetAt(ByVal pos As Integer) As Primitive
            Return Tree.Find(Items, pos)
        End Function
    End Class

    Public Class DimensionData
        Inherits Primitive
        Public ReadOnly Texts As New List(Of String)

        Public ReadOnly Property TextCount As Integer
            Get
                Return Texts.Count
            End Get
        End Property

        Public Overloads ReadOnly Property Text(ByVal i As Integer) As String
            Get
                Return Texts(i)
            End Get
        End Property
    End Class

    Friend Module Tree
        Friend Function Find(ByVal items As List(Of Primitive), ByVal pos As Integer) As Primitive
            For Each p As Primitive In items
                If p.Position = pos Then Return p
                If TypeOf p Is GroupData Then
                    Dim f As Primitive = Find(DirectCast(p, GroupData).Items, pos)
                    If f IsNot Nothing Then Return f
                End If
            Next
            Return Nothing
        End Function

        Friend Function FirstSelected(ByVal items As List(Of Primitive)) As Integer
            For Each p As Primitive In items
                If p.Selected Then Return p.Position
                If TypeOf p Is GroupData Then
                    Dim f As Integer = FirstSelected(DirectCast(p, GroupData).Items)
                    If f <> 0 Then Return f
                End If
            Next
            Return 0
        End Function

        Friend Sub SetSelected(ByVal p As Primitive, ByVal value As Boolean)
            p.Selected = value
            If TypeOf p Is GroupData Then
                For Each c As Primitive In DirectCast(p, GroupData).Items
                    SetSelected(c, value)
                Next
            End If
        End Sub
    End Module

    ''' <summary>
    ''' A drawing. Groups and the elements drawn into them share one run of positions (1, 2, ...);
    ''' an element drawn into a group id that does not exist goes to the top of the document.
    ''' </summary>
    Public Class Document
        Implements IDocument
        Public Event Close()

        Private ReadOnly App As Application
        Private ReadOnly DB As CADDB
        Private LastPosition As Integer
        Public FullName As String = ""
        Public Name As String
        Public ReadOnly Views As New List(Of View)
        Public ReadOnly Snap As New Snap
        Public ReadOnly DrawInfo As New DrawInfo
        ''' <summary>The user's side: what is drawn, in order (groups hold their elements).</summary>
        Public ReadOnly Items As New List(Of Primitive)
        ''' <summary>The user's side: what was removed, in order of removal.</summary>
        Public ReadOnly Removed As New List(Of Primitive)
        ''' <summary>The user's side: the marks tools show in this document.</summary>
        Public ReadOnly PointMarks As New List(Of PointMark)
        ' Current settings, read and written by the Get/Set methods below.
        Public Layer As Integer
        Public TextSize() As Double = {2.5, 2.5, 0, 0}
        Public MarkSize() As Double = {1, 1, 1}
        Public PickupTextSize() As Double = {2.5, 2.5, 0}
        Public PenColor() As Short = {0, 0, 0}
        Public PenWidth As Short = 1
        Public PenStyle As Short

        Friend Sub New(ByVal app As Application, ByVal name As String)
            Me.App = app
            Me.Name = name
            DB = New CADDB(Me)
            Views.Add(New View(Me))
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return App
            End Get
        End Property

        Public ReadOnly Property DataBase As CADDB Implements IDocument.DataBase
            Get
                Return DB
            End Get
        End Property

        Public Function Activate() As Boolean
            App.ActiveDocument = Me
            Return True
        End Function

        Public Sub Redraw()
        End Sub

        ''' <summary>The user's side too: the primitive at pos, at any depth; Nothing when there is none.</summary>
        Public Function Find(ByVal pos As Integer) As Primitive
            Return Tree.Find(Items, pos)
        End Function

        ''' <summary>The user's side: every primitive of one kind, at any depth, in drawing order.</summary>
        Public Function AllOf(ByVal kind As ZwClassType) As List(Of Primitive)
            Dim all As New List(Of Primitive)
            Dim walk As Action(Of List(Of Primitive)) =
                Sub(items)
                    For Each p As Primitive In items
                        If p.ClassType = kind Then all.Add(p)
                        If TypeOf p Is GroupData Then walk(DirectCast(p, GroupData).Items)
                    Next
                End Sub
            walk(Items)
            Return all
        End Function

        ''' <summary>The user's side: a dimension already in the drawing, with its texts; returns its position.</summary>
        Public Function AddDimension(ByVal ParamArray texts() As String) As Integer
            Dim d As New DimensionData With {.ClassType = ZwClassType.ZwClassType_Dimension}
            d.Texts.AddRange(texts)
            If texts.Length > 0 Then d.Text = texts(0)
            Return Add(0, d)
        End Function

        ''' <summary>The user's side: the user closes this document; raises Close.</summary>
        Public Sub UserClose()
            RaiseEvent Close()
            App.Documents.Remove(Me)
            If App.ActiveDocument Is Me Then
                App.ActiveDocument = If(App.Documents.Count > 0, App.Documents(App.Documents.Count - 1), Nothing)
            End If
        End Sub

        Private Function Add(ByVal grp As Integer, ByVal p As Primitive) As Integer
            LastPosition += 1
            p.Position = LastPosition
            p.Group = TryCast(Find(grp), GroupData)
            If p.Group Is Nothing Then Items.Add(p) Else p.Group.Items.Add(p)
            Return p.Position
        End Function

        Public Function AddGroup() As Integer
            Return Add(0, New GroupData With {.ClassType = ZwClassType.ZwClassType_Group})
        End Function

        Public Function AddGroupLine(ByVal grp As Integer, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Integer
            Return Add(grp, New Primitive With {.ClassType = ZwClassType.ZwClassType_Line, .X1 = x1, .Y1 = y1, .X2 = x2, .Y2 = y2})
        End Function

        Public Function AddGroupArc(ByVal grp As Integer, ByVal cx As Double, ByVal cy As Double, ByVal r As Double, ByVal startAngle As Double, ByVal endAngle As Double) As Integer
            Return Add(grp, New Primitive With {.ClassType = ZwClassType.ZwClassType_Arc, .X1 = cx, .Y1 = cy, .Radius = r, .StartAngle = startAngle, .EndAngle = endAngle})
        End Function

        Public Function AddGroupfixedtext(ByVal grp As Integer, ByVal text As String, ByVal x As Double, ByVal y As Double, ByVal angle As Double, ByVal placement As Integer) As Integer
            Return Add(grp, New Primitive With {.ClassType = ZwClassType.ZwClassType_Text, .Text = text, .X1 = x, .Y1 = y, .Angle = angle, .Placement = placement})
        End Function

        Public Function AddGroupmark2(ByVal grp As Integer, ByVal x As Double, ByVal y As Double, ByVal mark As Integer) As Integer
            Return Add(grp, New Primitive With {.ClassType = ZwClassType.ZwClassType_Mark, .X1 = x, .Y1 = y, .Mark = mark})
        End Function

        Public Function AddGroupArrow(ByVal grp As Integer, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal arrowType As Integer) As Integer
            Return Add(grp, New Primitive With {.ClassType = ZwClassType.ZwClassType_Arrow, .X1 = x1, .Y1 = y1, .X2 = x2, .Y2 = y2, .Mark = arrowType})
        End Function

        Public Function AddGroupPickupBalloon(ByVal grp As Integer, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal size As Double, ByVal text As String) As Integer
            Return Add(grp, New Primitive With {.ClassType = ZwClassType.ZwClassType_Balloon, .X1 = x1, .Y1 = y1, .X2 = x2, .Y2 = y2, .Size = size, .Text = text})
        End Function

        ''' <summary>Number of elements in group grp; 0 when there is no such group.</summary>
        Public Function GetGroupCount(ByVal grp As Integer) As Integer
            Dim g As GroupData = TryCast(Find(grp), GroupData)
            Return If(g Is Nothing, 0, g.Items.Count)
        End Function

        Public Function GetGroupTailPosition(ByVal grp As Integer) As Integer
            Dim g As GroupData = TryCast(Find(grp), GroupData)
            If g Is Nothing OrElse g.Items.Count = 0 Then Return 0
            Return g.Items(g.Items.Count - 1).Position
        End Function

        Public Function GetGroupPrevPosition(ByVal grp As Integer, ByVal pos As Integer) As Integer
            Dim g As GroupData = TryCast(Find(grp), GroupData)
            If g Is Nothing Then Return 0
            Dim i As Integer = g.Items.FindIndex(Function(p) p.Position = pos)
            Return If(i > 0, g.Items(i - 1).Position, 0)
        End Function

        ''' <summary>Removes the group or element at pos (a group with all it holds).</summary>
        Public Sub RemoveAt(ByVal pos As Integer)
            Dim p As Primitive = Find(pos)
            If p Is Nothing Then Exit Sub
            If p.Group Is Nothing Then Items.Remove(p) Else p.Group.Items.Remove(p)
            Removed.Add(p)
        End Sub

        ''' <summary>Selects (or clears) the primitive at pos; a group with all it holds.</summary>
        Public Sub SelectAt(ByVal pos As Integer, ByVal value As Boolean)
            Dim p As Primitive = Find(pos)
            If p IsNot Nothing Then SetSelected(p, value)
        End Sub

        Public Sub SelectAll(ByVal value As Boolean)
            For Each p As Primitive In Items
                SetSelected(p, value)
            Next
        End Sub

        ''' <summary>Makes one new group (selected) of the selected primitives at the top of the document.</summary>
        Public Function Packs() As Integer
            Dim sel As List(Of Primitive) = Items.FindAll(Function(p) p.Selected)
            If sel.Count = 0 Then Return 0
            Dim id As Integer = AddGroup()
            Dim grp As GroupData = DirectCast(Find(id), GroupData)
            For Each p As Primitive In sel
                Items.Remove(p)
                grp.Items.Add(p)
                p.Group = grp
            Next
            grp.Selected = True
            Return id
        End Function

        ''' <summary>Removes what is selected.</summary>
        Public Sub removesex()
            RemoveSelected(Items)
        End Sub

        Private Sub RemoveSelected(ByVal list As List(Of Primitive))
            For Each p As Primitive In list.ToArray()
                If p.Selected Then
                    list.Remove(p)
                    Removed.Add(p)
                ElseIf TypeOf p Is GroupData Then
                    RemoveSelected(DirectCast(p, GroupData).Items)
                End If
            Next
        End Sub

        Public Sub GetScale(ByRef x As Integer, ByRef y As Integer)
            x = CInt(DrawInfo.Numerator)
            y = CInt(DrawInfo.Denominator)
        End Sub

        Public Sub GetSysModalLayer(ByRef lay As Integer)
            lay = Layer
        End Sub

        Public Sub SetModalLayer(ByVal lay As Integer)
            Layer = lay
        End Sub

        Public Sub GetSysModalScalableTextSize(ByRef a As Double, ByRef b As Double, ByRef c As Double, ByRef d As Double)
            a = TextSize(0) : b = TextSize(1) : c = TextSize(2) : d = TextSize(3)
        End Sub

        Public Sub SetSysModalScalableTextSize(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double)
            TextSize = {a, b, c, d}
        End Sub

        Public Sub GetSysModalMarkSize(ByRef a As Double, ByRef b As Double, ByRef c As Double)
            a = MarkSize(0) : b = MarkSize(1) : c = MarkSize(2)
        End Sub

        Public Sub SetSysModalMarkSize(ByVal a As Double, ByVal b As Double, ByVal c As Double)
            MarkSize = {a, b, c}
        End Sub

        Public Sub GetSysModalPickupTextSize(ByRef a As Double, ByRef b As Double, ByRef c As Double)
            a = PickupTextSize(0) : b = PickupTextSize(1) : c = PickupTextSize(2)
        End Sub

        Public Sub GetSysModalPenColor(ByRef r As Short, ByRef g As Short, ByRef b As Short)
            r = PenColor(0) : g = PenColor(1) : b = PenColor(2)
        End Sub

        Public Sub SetModalPenColor(ByVal r As Short, ByVal g As Short, ByVal b As Short)
            PenColor = {r, g, b}
        End Sub

        Public Sub GetSysModalPenWidth(ByRef w As Short)
            w = PenWidth
        End Sub

        Public Sub SetModalPenWidth(ByVal w As Short)
            PenWidth = w
        End Sub

        Public Sub GetSysModalPenStyle(ByRef s As Short)
            s = PenStyle
        End Sub

        Public Sub SetModalPenStyle(ByVal s As Short)
            PenStyle = s
        End Sub
    End Class

End Namespace
