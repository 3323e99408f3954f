' Test helpers: the user's hand on the program's own windows. They start fm_main as the program
' does, pump its messages, answer its modal dialogs (MsgBox, file dialogs) as a person would, and
' put every window away after a test.
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Ui
    ''' <summary>The text of every message box shown, in order.</summary>
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly answers As New Queue(Of Func(Of Object, Boolean))   ' the framework's forms (the program's Form shadows the name)
    Private ReadOnly seen As New HashSet(Of Object)
    Private WithEvents tm As Timer

    ''' <summary>Runs the message loop for a while, so timers, invokes and events go through.</summary>
    Public Sub Pump(Optional ms As Integer = 50)
        Dim until = DateTime.Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop While DateTime.Now < until
    End Sub

    ''' <summary>Starts the program's main form as the program does, and shows it.</summary>
    Public Function StartMain() As fm_main
        Messages.Clear()
        answers.Clear()
        If tm Is Nothing Then tm = New Timer With {.Interval = 40}
        tm.Start()
        Dim fm As New fm_main
        fm.Show()
        Pump()
        Return fm
    End Function

    ''' <summary>The next message box is answered with this button.</summary>
    Public Sub AnswerMsg(result As DialogResult)
        answers.Enqueue(Function(f)
                            If f.GetType().Name <> "MessageBoxForm" Then Return False
                            f.DialogResult = result
                            Return True
                        End Function)
    End Sub

    ''' <summary>The next file dialog gets this path typed as its file name and is confirmed.</summary>
    Public Sub AnswerFile(path As String)
        answers.Enqueue(Function(f)
                            If f.GetType().Name <> "DialogForm" Then Return False
                            Dim name = AllControls(f).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown AndAlso c.GetType() Is GetType(ComboBox))
                            name.Text = path
                            AllControls(f).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open" OrElse b.Text.Replace("&", "") = "Save").PerformClick()
                            Return True
                        End Function)
    End Sub

    ''' <summary>The next file dialog is cancelled.</summary>
    Public Sub CancelFile()
        answers.Enqueue(Function(f)
                            If f.GetType().Name <> "DialogForm" Then Return False
                            f.DialogResult = DialogResult.Cancel
                            Return True
                        End Function)
    End Sub

    Private Sub tm_Tick(sender As Object, e As EventArgs) Handles tm.Tick
        For Each f In Application.OpenForms.Cast(Of Object).ToArray()
            If Not f.Modal OrElse Not f.Visible Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                If seen.Add(f) Then Messages.Add(CStr(Field(f, "msgbox_text")))
            End If
            If answers.Count > 0 AndAlso answers.Peek()(f) Then
                answers.Dequeue()
            ElseIf f.GetType().Name = "MessageBoxForm" Then
                CType(Field(f, "buttons"), Button())(0).PerformClick()   ' one no test expected: its first button
            End If
            Exit For
        Next
    End Sub

    Private Function Field(o As Object, name As String) As Object
        Return o.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o)
    End Function

    Public Iterator Function AllControls(c As Control) As IEnumerable(Of Control)
        For Each x As Control In c.Controls
            Yield x
            For Each y In AllControls(x)
                Yield y
            Next
        Next
    End Function

    ''' <summary>The user brings a window to the front. No window manager runs under Xvfb, so the
    ''' Activated event it would raise is raised here.</summary>
    Public Sub Activate(f As Control)
        f.GetType().GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
        Pump()
    End Sub

    ''' <summary>The user presses a mouse button over a control (at a point of its client area) and
    ''' lets it go there: the button-down and button-up messages go through the control's window.</summary>
    Public Sub MouseClick(c As Control, button As MouseButtons, Optional at As Drawing.Point = Nothing)
        Dim down = If(button = MouseButtons.Left, &H201, &H204)    ' WM_LBUTTONDOWN or WM_RBUTTONDOWN, then its button-up
        Dim position As New IntPtr(at.Y << 16 Or at.X)
        Dim wndProc = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
        wndProc.Invoke(c, {Message.Create(c.Handle, down, New IntPtr(If(button = MouseButtons.Left, 1, 2)), position)})
        wndProc.Invoke(c, {Message.Create(c.Handle, down + 1, IntPtr.Zero, position)})
        Pump()
    End Sub

    ''' <summary>The user types text into a field and presses Enter.</summary>
    Public Sub TypeEnter(c As Control, text As String)
        c.Text = text
        c.GetType().GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {New KeyPressEventArgs(ChrW(13))})
        Pump()
    End Sub

    ''' <summary>File > new data file: Excel starts with a new book holding one data sheet.</summary>
    Public Function NewBook(fm As fm_main) As Excel.Worksheet
        fm.xl_get_new.PerformClick()
        Pump(100)
        Return fm.xlapp.ActiveSheet
    End Function

    ''' <summary>The user types station rows (name, x, y, z) into the active sheet from row 7 on.</summary>
    Public Sub TypeRows(fm As fm_main, ParamArray rows As Object()())
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        For i = 0 To rows.Length - 1
            For c = 0 To rows(i).Length - 1
                sh.Cells(7 + i, c + 1).Value = rows(i)(c)
            Next
        Next
        Pump(100)
    End Sub

    ''' <summary>CAD > open > new drawing; returns the drawing.</summary>
    Public Function NewDrawing(fm As fm_main) As zwDrawCAD.Document
        fm.CAD_opn_new.PerformClick()
        Pump(100)
        Return zwDrawCAD.Application.Current.ActiveDocument
    End Function

    ''' <summary>Puts every window of the test away.</summary>
    Public Sub Cleanup()
        For Each f In Application.OpenForms.Cast(Of Control).ToArray()
            Dim fm = TryCast(f, fm_main)
            If fm IsNot Nothing Then        ' the program lets go of Excel and the CAD first
                fm.xlapp = Nothing
                fm.cadapp = Nothing
                fm.cadDoc = Nothing
            End If
            f.Dispose()
        Next
        zwDrawCAD.Application.Current?.UserQuit()
        tm?.Stop()
        seen.Clear()
        Pump(20)
    End Sub
End Module
