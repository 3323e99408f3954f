' File > APA通信: points exchanged with the instrument's stand-in
' (stubs/Instrument) over a serial line made of a socat pty pair whose program end is /dev/ttyS9….
Imports System.IO

Public Class ComTests
    Implements IDisposable
    Private ReadOnly procs As New List(Of Process)
    Private ReadOnly port As String = "/dev/ttyS9" & Process.GetCurrentProcess().Id
    Private ReadOnly instEnd As String = Path.Combine(Path.GetTempPath(), "ixv-inst-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly pts As String = Path.Combine(Path.GetTempPath(), "ixv-pts-" & Guid.NewGuid().ToString("N"))

    <Fact>
    Public Sub Receive_PointsFromTheInstrumentGoToANewIndexedSheet()
        File.WriteAllLines(pts, {"P1,10.5,20.25,3", "P2,-1,2,0.5"})
        Dim fm = Ui.StartMain()
        Dim first = Ui.NewBook(fm).Name
        Dim com = OpenCom(fm)
        Dim inst = Receive(com)
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        Assert.NotEqual(first, sh.Name)
        Assert.Equal({"P1", "10.5", "20.25", "3", "P2", "-1", "2", "0.5"}, {sh.Cells(7, 1).Value, sh.Cells(7, 2).Value, sh.Cells(7, 3).Value, sh.Cells(7, 4).Value, sh.Cells(8, 1).Value, sh.Cells(8, 2).Value, sh.Cells(8, 3).Value, sh.Cells(8, 4).Value}.Select(Function(v) CStr(v)))
        Assert.Contains(初期設定.XLIdx, Function(i) i.SheetName = sh.Name)
        Assert.Equal("    2 : P2", com.NumberLabel.Text)
        Assert.True(inst.WaitForExit(5000) AndAlso inst.ExitCode = 0)
        ' the speed the form shows (9600, the settings' default) is the line's speed
        Assert.True(com.Speed9600Radio.Checked)
        Assert.Contains("speed 9600 baud", Stty())
    End Sub

    <Fact>
    Public Sub Receive_AFrameWithABadChecksumIsNakedAndTakenWhenResent()
        File.WriteAllLines(pts, {"K1,1,2,3"})
        Dim fm = Ui.StartMain()
        Ui.NewBook(fm)
        Dim inst = Receive(OpenCom(fm), "2")             ' frame 2 (the G of K1) first goes out garbled
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        Assert.Equal("K1", CStr(sh.Cells(7, 1).Value))
        Assert.Equal(3.0, CDbl(sh.Cells(7, 4).Value))
        Assert.Null(sh.Cells(8, 1).Value)
        Assert.True(inst.WaitForExit(5000))
        Assert.Equal("NAK 2", inst.StandardOutput.ReadToEnd().Trim())
    End Sub

    <Fact>
    Public Sub Send_TheSheetsPointsGoToTheInstrument_AReceiveAfterItStartsClean()
        Dim inst = Instrument("receive", pts)
        Dim fm = Ui.StartMain()
        Ui.NewBook(fm)
        Ui.TypeRows(fm, {"S1", 100.25, 200.5, 10}, {"S2", -5, 0, 1.75})
        Dim com = OpenCom(fm)
        com.SendButton.PerformClick()                      ' the form starts after 3 s of silence
        Ui.Pump(100)
        Assert.True(inst.WaitForExit(5000) AndAlso inst.ExitCode = 0)
        Assert.Equal({"S1,100.25,200.5,10", "S2,-5,0,1.75"}, File.ReadAllLines(pts))
        Assert.Equal("    2 : S2", com.NumberLabel.Text)
        Assert.True(fm.Visible)                            ' the exchange ended: the menu is back
        ' the instrument's ACK of the Z came after the port was closed: the next 受信 does not read
        ' it, and a first frame the instrument garbles is resent, each point taken once
        File.WriteAllLines(pts, {"R1,1,2,3", "R2,4,5,6"})
        inst = Receive(OpenCom(fm), "1")
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        Assert.Equal({"R1", "R2", Nothing}, {sh.Cells(7, 1).Value, sh.Cells(8, 1).Value, sh.Cells(9, 1).Value})
        Assert.True(inst.WaitForExit(5000))
        Assert.Equal("NAK 1", inst.StandardOutput.ReadToEnd().Trim())
    End Sub

    ''' <summary>File > APA通信, and the line's program end picked in the form's port list.</summary>
    Private Function OpenCom(fm As fm_main) As 通信
        fm.ComData.PerformClick()
        Ui.Pump(100)
        fm.SndGet.PortComboBox.SelectedItem = port
        Return fm.SndGet
    End Function

    ''' <summary>The user clicks 受信, then sends the points of pts from the instrument: the port
    ''' takes only what comes once it is open.</summary>
    Private Function Receive(com As 通信, ParamArray garble As String()) As Process
        com.BeginInvoke(New MethodInvoker(AddressOf com.GetDt.PerformClick))
        Dim inst = Instrument({"send", pts}.Concat(garble).ToArray())
        Ui.Pump(100)
        Return inst
    End Function

    ''' <summary>The serial line (socat pty pair).</summary>
    Public Sub New()
        Start("socat", "pty,raw,echo=0,link=" & instEnd & " pty,raw,echo=0,link=" & port)
        Dim until = DateTime.Now.AddSeconds(5)
        Do While Not (File.Exists(instEnd) AndAlso File.Exists(port)) AndAlso DateTime.Now < until
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>Starts the instrument's stand-in on its end of the line, a moment later.</summary>
    Private Function Instrument(ParamArray args As String()) As Process
        Return Start("sh", "-c ""sleep 0.3; exec mono " & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Instrument.exe") & " " & args(0) & " " & instEnd & " " & String.Join(" ", args.Skip(1)) & """")
    End Function

    Private Function Start(exe As String, args As String) As Process
        Dim p = Process.Start(New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        procs.Add(p)
        Return p
    End Function

    Private Function Stty() As String
        Dim p = Process.Start(New ProcessStartInfo("stty", "-F " & port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim s = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return s
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Cleanup()
        For Each p In procs
            If Not p.HasExited Then p.Kill()
            p.WaitForExit()
        Next
        For Each f In {pts, port, instEnd}                 ' socat, killed, leaves its links
            File.Delete(f)
        Next
    End Sub
End Class
