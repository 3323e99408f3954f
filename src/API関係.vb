' Gathers the Win32 declarations this program uses: kernel32 serial-port calls with the DCB and
' timeout structures they marshal, user32 window calls with their message, key and positioning
' constants, and a helper that brings a window to the foreground by its title. The serial calls
' form a sequence: open the port with CreateFile, read and change its settings through the Get/Set
' pairs, move bytes with ReadFile and WriteFile, then release the handle with CloseHandle.
' CommException carries a reason text as its message. The module keeps no state of its own.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Module API関係

    Public Const GENERIC_READ As Integer = &H80000000
    Public Const GENERIC_WRITE As Integer = &H40000000
    Public Const OPEN_EXISTING As Integer = 3
    Public Const FILE_ATTRIBUTE_NORMAL As Integer = &H80
    ''' <summary>
    ''' Sequential layout keeps the five Integer fields in declared order, matching the native
    ''' structure passed ByRef to GetCommTimeouts and SetCommTimeouts.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Structure COMMTIMEOUTS
        Public ReadIntervalTimeout As Integer
        Public ReadTotalTimeoutMultiplier As Integer
        Public ReadTotalTimeoutConstant As Integer
        Public WriteTotalTimeoutMultiplier As Integer
        Public WriteTotalTimeoutConstant As Integer
    End Structure
    ''' <summary>
    ''' Field order and sizes match the native DCB. The Win32 pattern is to load the current
    ''' settings with GetCommState, change only the needed fields, and write them back with
    ''' SetCommState.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Structure DeviceControlBlock
        Public DCBlength As Integer
        Public BaudRate As Integer
        ''' <summary>
        ''' The native DCB's one-bit and two-bit flags, such as binary mode, parity checking and
        ''' flow control, are packed into this one Integer, so each flag is read or set by masking
        ''' bits.
        ''' </summary>
        Public fBitFields As Integer
        Public wReserved As Short
        Public XonLim As Short
        Public XoffLim As Short
        Public ByteSize As Byte
        Public Parity As Byte
        Public StopBits As Byte
        Public XonChar As Byte
        Public XoffChar As Byte
        Public ErrorChar As Byte
        Public EofChar As Byte
        Public EvtChar As Byte
        Public wReserved1 As Short
    End Structure
    ''' <summary>
    ''' Zero is the Win32 code for both no parity and one stop bit; these values go into the Byte
    ''' fields Parity and StopBits.
    ''' </summary>
    Public Const NOPARITY As Integer = 0
    Public Const ONESTOPBIT As Integer = 0

    ''' <summary>
    ''' Auto chooses the Unicode or ANSI entry point to match the String marshaling. On failure
    ''' CreateFile returns INVALID_HANDLE_VALUE (-1), not zero.
    ''' </summary>
    Declare Auto Function CreateFile Lib "kernel32.dll" Alias "CreateFile" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As IntPtr) As IntPtr
    Declare Auto Function GetCommState Lib "kernel32.dll" Alias "GetCommState" (ByVal nCid As IntPtr, ByRef lpDCB As DeviceControlBlock) As Boolean
    Declare Auto Function SetCommState Lib "kernel32.dll" Alias "SetCommState" (ByVal nCid As IntPtr, ByRef lpDCB As DeviceControlBlock) As Boolean
    Declare Auto Function GetCommTimeouts Lib "kernel32.dll" (ByVal hFile As IntPtr, ByRef lpCommTimeouts As COMMTIMEOUTS) As Boolean
    Declare Auto Function SetCommTimeouts Lib "kernel32.dll" (ByVal hFile As IntPtr, ByRef lpCommTimeouts As COMMTIMEOUTS) As Boolean
    ''' <summary>
    ''' For synchronous use lpOverlapped is IntPtr.Zero. The ByRef count returns how many bytes
    ''' actually moved, and a read that times out under COMMTIMEOUTS can return fewer than
    ''' requested.
    ''' </summary>
    Declare Auto Function WriteFile Lib "kernel32.dll" (ByVal hFile As IntPtr, ByVal lpBuffer As Byte(), ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByVal lpOverlapped As IntPtr) As Boolean
    Declare Auto Function ReadFile Lib "kernel32.dll" (ByVal hFile As IntPtr, ByVal lpBuffer As Byte(), ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByVal lpOverlapped As IntPtr) As Boolean
    Declare Auto Function CloseHandle Lib "kernel32.dll" (ByVal hObject As IntPtr) As Boolean

    Public Class CommException
        Inherits ApplicationException '継承

        '発生場所と原因
        Public Sub New(ByVal Reason As String)
            MyBase.new(Reason)
        End Sub
    End Class

    ''' <summary>
    ''' HWND_TOPMOST keeps the window above all non-topmost windows, and SWP_NOSIZE Or SWP_NOMOVE
    ''' keeps its current size and position.
    ''' </summary>
    Declare Function SetWindowPos Lib "user32" (ByVal hwnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As IntPtr 'API関数の宣言
    Public Const HWND_TOPMOST As Integer = -1 '定数の宣言
    Public Const SWP_SHOWWINDOW As Integer = &H40
    Public Const SWP_NOSIZE As Long = 1
    Public Const SWP_NOMOVE As Long = 2


    Public Const WM_CLOSE As Long = &H10
    Public Const SC_CLOSE As Long = &HF060
    Public Const WM_SYSCOMAND As Long = &H112
    Public Const SW_SHOWMAXIMIZED As Integer = 3

    'ウィンドウに対するメッセージ送信
    Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal Hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' Sent with SendMessage, WM_KEYDOWN with VK_ESCAPE or VK_RETURN as wParam acts like that key
    ''' being pressed in the target window.
    ''' </summary>
    Public Const WM_KEYDOWN As Integer = &H100       'キーの押下を示す定数
    Public Const VK_ESCAPE As Integer = &H1B       'エスケープキーの仮想キー定数
    Public Const VK_RETURN As Integer = &HD


    '以下GTT2で使用
    Public Sub ForceSetForegroundWindow(ByVal FormName As String)
        ' Finds the window titled FormName and brings it to the front by comparing its thread with
        ' the thread of the current foreground window.
        Dim retFlag As Integer
        Dim hWndfore As IntPtr
        Dim forehThread As IntPtr
        Dim hWnd As IntPtr
        Dim hThread As IntPtr
        hWndfore = GetForegroundWindow
        forehThread = GetWindowThreadProcessId(hWndfore, 0)
        hWnd = FindWindow(vbNullString, FormName)
        hThread = GetWindowThreadProcessId(hWnd, 0)
        ' A zero thread means there is no foreground window, so nothing is done. If the target
        ' already shares the foreground thread, a plain SetForegroundWindow is enough. Otherwise
        ' the two threads' input is attached for a while, because Windows limits which thread may
        ' change the foreground.
        If 0 = forehThread Then
        ElseIf hThread = forehThread Then
            retFlag = SetForegroundWindow(hWnd)
        Else
            retFlag = AttachThreadInput(hThread, forehThread, True)
            If 0 <> retFlag Then
                Try
                    retFlag = SetForegroundWindow(hWnd)
                Catch ex As Exception
                    MsgBox(ex.Message + " ForceSetForegroundWindow")
                End Try
                ' The detach runs after the Try block, so the threads are not left attached when
                ' SetForegroundWindow throws.
                AttachThreadInput(hThread, forehThread, False)
            End If
        End If
    End Sub


    Private Const SW_SHOWNORMAL As Integer = 1



    Declare Sub FatalExit Lib "KERNEL32" Alias "FatalExit" (ByVal Hwnd As Long)

    Declare Function GetClassName Lib "User32" Alias "GetClassNameA" (ByVal hwnd As Long, ByVal lpClassName As System.Text.StringBuilder, ByVal nMaxCount As Long) As Long
    Declare Function SetFocusAPI Lib "USER32" Alias "SetFocus" (ByVal hWnd As Long) As Long
    Declare Function GetExitCodeProcess Lib "kernel32" (ByVal hProcess As Long, ByRef lpExitCode As Long) As Long
    Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Long) As Long
    Declare Function GetDesktopWindow Lib "user32" () As Long
    Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Long, ByVal lpszOp As String, ByVal lpszFile As String, ByVal lpszParams As String, ByVal lpszDir As String, ByVal FsShowCmd As Long) As Long

    'スレッドID（プロセスID）を製するAPIの宣言
    'TASKスイッチを無効にするためのAPI

    Declare Function FormatMessage Lib "Kernel32.dll" Alias "FormatMessageA" (ByVal dwFlags As FormatMessageOptions, ByRef lpSource As IntPtr, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, ByVal lpBuffer As System.Text.StringBuilder, ByVal nSize As Integer, ByRef Arguments As IntPtr) As Integer

    ''' <summary>
    ''' These flags are combined with Or into dwFlags. For example, FromSystem Or IgnoreInserts =
    ''' 4096 + 512 = 4608 gets the system text for an error code without filling in arguments.
    ''' MaxWidthMask covers the low byte, which holds the line width.
    ''' </summary>
    Public Enum FormatMessageOptions As Integer
        AllocateBuffer = 256
        IgnoreInserts = 512
        FromString = 1024
        FromHModule = 2048
        FromSystem = 4096
        ArgumentArray = 8192
        MaxWidthMask = 255
    End Enum
End Module
