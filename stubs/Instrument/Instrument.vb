' Stand-in for the surveying instrument that File > APA通信 (form 通信) talks to over a serial line.
' It plays the instrument's side of the form's protocol on its end of the line (here one end of a
' pseudo-terminal pair made with socat): frames "<head>,<fields…>,<chk>," CR LF, chk being the sum
' of the characters from the head to the comma before it, mod 64, plus 32 (as 通信部品.Set_CHK_SM);
' ACK is head 06, NAK head 15; the start is "A,01", a point "G,sten,x,y,z", the end "Z".
'   Instrument send <port> <points file> [n]   sends A, a G for each line "sten,x,y,z" of the file,
'       then Z, each after the ACK of the one before, resending a frame the other side NAKs; frame n
'       (1 = A) goes out the first time with a wrong checksum, as a garbled frame. Prints "NAK n"
'       for each NAK it gets.
'   Instrument receive <port> <points file>     answers each frame (ACK, or NAK for a bad checksum)
'       until Z, and writes the points of the G frames to the file, one "sten,x,y,z" a line.
' <port> is the instrument's end of the line, opened as a plain file (the pty is raw already).
Imports System.IO

Module Instrument
    Private rd As StreamReader
    Private wr As StreamWriter

    Function Main(args As String()) As Integer
        rd = New StreamReader(New FileStream(args(1), FileMode.Open, FileAccess.Read, FileShare.ReadWrite), Text.Encoding.ASCII)
        wr = New StreamWriter(New FileStream(args(1), FileMode.Open, FileAccess.Write, FileShare.ReadWrite), Text.Encoding.ASCII) With {.AutoFlush = True}
        If args(0) = "send" Then
            Dim frames As New List(Of String) From {"A,01,"}
            For Each l In File.ReadAllLines(args(2))
                If l.Trim() <> "" Then frames.Add("G," & l.Trim() & ",")
            Next
            frames.Add("Z,")
            Dim bad = If(args.Length > 3, CInt(args(3)), 0)
            For n = 1 To frames.Count
                Dim chk = Sum(frames(n - 1)) + If(n = bad, 1, 0)
                Do
                    wr.Write(frames(n - 1) & Chr(chk) & "," & vbCrLf)
                    chk = Sum(frames(n - 1))
                    Dim reply = rd.ReadLine()
                    If reply.StartsWith(Chr(6)) Then Exit Do
                    If reply.StartsWith(Chr(&H15)) Then Console.WriteLine("NAK " & n)
                Loop
            Next
        Else
            Dim points As New List(Of String)
            Do
                Dim f = rd.ReadLine().TrimEnd(vbCr)
                Dim ok = f.Length >= 3 AndAlso Asc(f(f.Length - 2)) = Sum(f.Substring(0, f.Length - 2))
                wr.Write(If(ok, Chr(6), Chr(&H15)) & "," & Chr(Sum(If(ok, Chr(6), Chr(&H15)) & ",")) & "," & vbCrLf)
                If ok AndAlso f.StartsWith("G,") Then points.Add(String.Join(",", f.Split(","c), 1, 4))
                If ok AndAlso f.StartsWith("Z,") Then Exit Do
            Loop
            File.WriteAllLines(args(2), points)
        End If
        Return 0
    End Function

    ''' <summary>The checksum of a frame's text up to the comma before the checksum.</summary>
    Private Function Sum(s As String) As Integer
        Return s.Sum(Function(c) AscW(c)) Mod &H40 + &H20
    End Function
End Module
