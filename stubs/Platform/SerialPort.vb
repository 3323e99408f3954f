' Stand-in for System.IO.Ports.SerialPort, the members IxleVan's form 通信 calls, over Mono's own
' serial helpers (MonoPosixHelper: open_serial, set_attributes, discard_buffer, poll_serial,
' read_serial, write_serial, close_serial). Mono's SerialPort.Open sets the DTR and RTS lines through ioctl
' TIOCMGET, which a Linux pseudo-terminal refuses ("Inappropriate ioctl for device"), so the port
' never opens on the pty pair that stands for the serial line here; this class opens the line and
' sets speed, data bits, parity and stop bits as Mono does, and leaves the modem lines alone.
' What arrived while the port was closed is discarded at Open, as on a serial port (a pty keeps it).
' Compiled into IxleVan itself: VB binds a type declared in the compilation before the framework's
' type of the same full name, so the form's code reaches it unchanged.
Imports System.Runtime.InteropServices

Namespace Global.System.IO.Ports

    Public Class SerialPort
        Inherits ComponentModel.Component
        Private fd As Integer = -1
        Private name As String = "COM1"
        Public Property BaudRate As Integer = 9600
        Public Property DataBits As Integer = 8
        Public Property Parity As Parity = Parity.None
        Public Property StopBits As StopBits = StopBits.One
        Public Property ReadTimeout As Integer = -1
        Public Property WriteTimeout As Integer = -1
        ''' <summary>Never raised: Mono's port reports no line errors either.</summary>
        Public Event ErrorReceived As SerialErrorReceivedEventHandler

        Public Sub New(ByVal container As ComponentModel.IContainer)
            container.Add(Me)
        End Sub

        ''' <summary>The serial devices as Mono lists them on Linux.</summary>
        Public Shared Function GetPortNames() As String()
            Return IO.Directory.GetFiles("/dev/", "tty*").Where(Function(d) d.StartsWith("/dev/ttyS") OrElse d.StartsWith("/dev/ttyUSB") OrElse d.StartsWith("/dev/ttyACM")).ToArray()
        End Function

        Public Property PortName As String
            Get
                Return name
            End Get
            Set(ByVal value As String)
                If IsOpen Then Throw New InvalidOperationException("Port name can't be set while port is open.")
                name = value
            End Set
        End Property

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return fd <> -1
            End Get
        End Property

        Public Sub Open()
            If IsOpen Then Throw New InvalidOperationException("Port is already open")
            Dim f = open_serial(name)
            If f = -1 Then Throw New IOException(New ComponentModel.Win32Exception().Message & " " & name)
            If Not set_attributes(f, BaudRate, Parity, DataBits, StopBits, 0) Then close_serial(f) : Throw New IOException(name & ": attributes")
            discard_buffer(f, True)
            fd = f
        End Sub

        Public Sub Close()
            If IsOpen Then close_serial(fd)
            fd = -1
        End Sub

        ''' <summary>Reads up to the next LF and returns the text before it (ASCII); no byte within
        ''' ReadTimeout gives a TimeoutException.</summary>
        Public Function ReadLine() As String
            If Not IsOpen Then Throw New InvalidOperationException("The port is closed")
            Dim line As New List(Of Byte), b(0) As Byte, er As Integer
            Do
                If Not poll_serial(fd, er, ReadTimeout) Then Throw New TimeoutException()
                If read_serial(fd, b, 0, 1) = 1 Then
                    If b(0) = 10 Then Return Text.Encoding.ASCII.GetString(line.ToArray())
                    line.Add(b(0))
                End If
            Loop
        End Function

        Public Sub Write(ByVal text As String)
            If Not IsOpen Then Throw New InvalidOperationException("The port is closed")
            Dim bytes = Global.System.Text.Encoding.ASCII.GetBytes(text)
            If write_serial(fd, bytes, 0, bytes.Length, WriteTimeout) < 0 Then Throw New TimeoutException("The operation has timed-out")
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Close()
            MyBase.Dispose(disposing)
        End Sub

        <DllImport("MonoPosixHelper", SetLastError:=True)> Private Shared Function open_serial(ByVal portName As String) As Integer
        End Function
        <DllImport("MonoPosixHelper", SetLastError:=True)> Private Shared Function set_attributes(ByVal fd As Integer, ByVal baudRate As Integer, ByVal parity As Parity, ByVal dataBits As Integer, ByVal stopBits As StopBits, ByVal handshake As Integer) As Boolean
        End Function
        <DllImport("MonoPosixHelper", SetLastError:=True)> Private Shared Sub discard_buffer(ByVal fd As Integer, ByVal input As Boolean)
        End Sub
        <DllImport("MonoPosixHelper", SetLastError:=True)> Private Shared Function poll_serial(ByVal fd As Integer, ByRef [error] As Integer, ByVal timeout As Integer) As Boolean
        End Function
        <DllImport("MonoPosixHelper", SetLastError:=True)> Private Shared Function read_serial(ByVal fd As Integer, ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer) As Integer
        End Function
        <DllImport("MonoPosixHelper", SetLastError:=True)> Private Shared Function write_serial(ByVal fd As Integer, ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer, ByVal timeout As Integer) As Integer
        End Function
        <DllImport("MonoPosixHelper", SetLastError:=True)> Private Shared Function close_serial(ByVal fd As Integer) As Integer
        End Function
    End Class
End Namespace
