' Stand-in for the Windows window functions (user32) that IxleVan calls. Windows DLLs are not
' to be had on these machines, so these work over the program's own forms: a window is an open
' form, found by its caption or its handle. Excel's and the CAD's windows are not forms of the
' program, so for them FindWindow answers 0 and the rest do nothing.
Partial Module API関係

    Private Function FormOf(ByVal hWnd As IntPtr) As Form
        If hWnd = IntPtr.Zero Then Return Nothing
        For Each f As Form In System.Windows.Forms.Application.OpenForms
            If f.IsHandleCreated AndAlso f.Handle = hWnd Then Return f
        Next
        Return Nothing
    End Function

    Private Sub OnFormThread(ByVal f As Form, ByVal work As MethodInvoker)
        If f.InvokeRequired Then f.Invoke(work) Else work()
    End Sub

    ''' <summary>The handle of the open form whose caption is lpWindowName, else 0.</summary>
    Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
        For Each f As Form In System.Windows.Forms.Application.OpenForms
            If f.IsHandleCreated AndAlso f.Text = lpWindowName Then Return f.Handle
        Next
        Return IntPtr.Zero
    End Function

    ''' <summary>Activates the form; 0 when hWnd is no form of the program.</summary>
    Function SetForegroundWindow(ByVal hWnd As IntPtr) As Int32
        Dim f As Form = FormOf(hWnd)
        If f Is Nothing Then Return 0
        OnFormThread(f, Sub() f.Activate())
        Return 1
    End Function

    ''' <summary>Minimises the form (CloseWindow does not close).</summary>
    Function CloseWindow(ByVal hWnd As IntPtr) As IntPtr
        Dim f As Form = FormOf(hWnd)
        If f Is Nothing Then Return IntPtr.Zero
        OnFormThread(f, Sub() f.WindowState = FormWindowState.Minimized)
        Return New IntPtr(1)
    End Function

    ''' <summary>Nonzero when the form is minimised.</summary>
    Function IsIconic(ByVal hWnd As IntPtr) As IntPtr
        Dim f As Form = FormOf(hWnd)
        If f Is Nothing OrElse f.WindowState <> FormWindowState.Minimized Then Return IntPtr.Zero
        Return New IntPtr(1)
    End Function

    ''' <summary>Restores a minimised form.</summary>
    Function OpenIcon(ByVal hWnd As IntPtr) As IntPtr
        Dim f As Form = FormOf(hWnd)
        If f Is Nothing Then Return IntPtr.Zero
        OnFormThread(f, Sub() f.WindowState = FormWindowState.Normal)
        Return New IntPtr(1)
    End Function

    ''' <summary>The active form's handle, else 0.</summary>
    Function GetForegroundWindow() As IntPtr
        Dim f As Form = Form.ActiveForm
        If f Is Nothing Then Return IntPtr.Zero
        Return f.Handle
    End Function

    ''' <summary>Every form of the program belongs to its one UI thread, numbered 1; 0 for no form.</summary>
    Private Function GetWindowThreadProcessId(ByVal hWnd As IntPtr, ByVal lpdwProcessId As Integer) As Integer
        Return If(FormOf(hWnd) Is Nothing, 0, 1)
    End Function

    ''' <summary>The program has one UI thread, so its input is always shared.</summary>
    Private Function AttachThreadInput(ByVal idAttach As Integer, ByVal idAttachTo As Integer, ByVal fAttach As Boolean) As Integer
        Return 1
    End Function

    ''' <summary>Only windows outside the program (Excel's) are posted to: nothing is sent.</summary>
    Function PostMessage(ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        Return 0
    End Function

End Module
