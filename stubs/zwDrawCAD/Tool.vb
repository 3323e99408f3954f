' Plain stand-in for the CAD program's COM API (namespace zwDrawCAD) as used by IxleVan: the Tool
' through which the program connects to the CAD and receives the user's clicks. It is not a CAD
' system; the members here are only those the program calls, laid out as an interop assembly lays
' them out so that a method and an event may share a name (Connect, DisConnect).
Imports System.Runtime.InteropServices

Namespace zwDrawCAD

    Public Delegate Sub LButtonDownEventHandler(ByVal vw As View, ByVal DownPoint As DPoint)
    Public Delegate Sub LButtonDblckEventHandler(ByVal vw As View, ByVal DownPoint As DPoint)
    Public Delegate Sub StatusChangeEventHandler(ByVal vw As View, ByVal lStatus As Integer)
    Public Delegate Sub ConnectEventHandler(ByVal vw As View)
    Public Delegate Sub DisConnectEventHandler(ByVal vw As View)

    Public Enum ZwToolMode
        zwtmAngBox = 2
        ZW_TOOL_MODE_LINETYPE = 3
        ZwToolMode_Pline = 4
        ZwToolZoomIn = 5
    End Enum

    Public Interface ITool
        Function Connect() As Boolean
        Sub DisConnect()
        Sub RemoveAllPointMark()
        Sub AddPointMark(ByVal MarkType As ZwPointMarkType, ByVal pt As DPoint, ByVal doc As Document)
        Sub ChangeMode(ByVal Mode As ZwToolMode, ByVal vw As View)
        ReadOnly Property Mode As ZwToolMode
        ReadOnly Property Application As Application
    End Interface

    Public Interface IToolEvents
        Event LButtonDown As LButtonDownEventHandler
        Event LButtonDblck As LButtonDblckEventHandler
        Event StatusChange As StatusChangeEventHandler
        Event Connect As ConnectEventHandler
        Event DisConnect As DisConnectEventHandler
    End Interface

    <ComImport, Guid("6f0dcac3-a63d-4510-84a6-2a01394a0155"), CoClass(GetType(ToolClass))>
    Public Interface Tool
        Inherits ITool, IToolEvents
    End Interface

    ''' <summary>
    ''' What New Tool makes. A tool belongs to the running CAD (Application.Current, started on the
    ''' first New Tool). Only a connected tool (Connect called, DisConnect not since) receives the
    ''' user's clicks and selections; Connect and DisConnect raise the events of the same name with
    ''' the active document's view.
    ''' </summary>
    Public Class ToolClass
        Implements Tool

        Public Event LButtonDown As LButtonDownEventHandler Implements IToolEvents.LButtonDown
        Public Event LButtonDblck As LButtonDblckEventHandler Implements IToolEvents.LButtonDblck
        Public Event StatusChange As StatusChangeEventHandler Implements IToolEvents.StatusChange
        Public Event ConnectEvent As ConnectEventHandler Implements IToolEvents.Connect
        Public Event DisConnectEvent As DisConnectEventHandler Implements IToolEvents.DisConnect

        Private ReadOnly App As Application
        Private ToolMode As ZwToolMode
        ''' <summary>The user's side: True while the tool is connected.</summary>
        Public Connected As Boolean

        Public Sub New()
            If Application.Current Is Nothing Then Application.Current = New Application
            App = Application.Current
            App.Tools.Add(Me)
        End Sub

        Public ReadOnly Property Application As Application Implements ITool.Application
            Get
                Return App
            End Get
        End Property

        Public ReadOnly Property Mode As ZwToolMode Implements ITool.Mode
            Get
                Return ToolMode
            End Get
        End Property

        Public Function Connect() As Boolean Implements ITool.Connect
            Connected = True
            RaiseEvent ConnectEvent(App.ActiveView)
            Return True
        End Function

        Public Sub DisConnect() Implements ITool.DisConnect
            If Not Connected Then Exit Sub
            Connected = False
            RaiseEvent DisConnectEvent(App.ActiveView)
        End Sub

        Public Sub ChangeMode(ByVal Mode As ZwToolMode, ByVal vw As View) Implements ITool.ChangeMode
            ToolMode = Mode
        End Sub

        ''' <summary>Shows a mark at pt in doc (kept in doc.PointMarks until RemoveAllPointMark).</summary>
        Public Sub AddPointMark(ByVal MarkType As ZwPointMarkType, ByVal pt As DPoint, ByVal doc As Document) Implements ITool.AddPointMark
            doc.PointMarks.Add(New PointMark With {.MarkType = MarkType, .x = pt.x, .y = pt.y})
        End Sub

        Public Sub RemoveAllPointMark() Implements ITool.RemoveAllPointMark
            For Each d As Document In App.Documents
                d.PointMarks.Clear()
            Next
        End Sub

        Friend Sub RaiseClick(ByVal vw As View, ByVal pt As DPoint, ByVal twice As Boolean)
            If twice Then RaiseEvent LButtonDblck(vw, pt) Else RaiseEvent LButtonDown(vw, pt)
        End Sub

        Friend Sub RaiseStatusChange(ByVal vw As View, ByVal lStatus As Integer)
            RaiseEvent StatusChange(vw, lStatus)
        End Sub
    End Class

End Namespace
