''' <summary>
''' Form that moves point data between a serial-port device and an Excel workbook, and keeps the
''' port settings in SerialPortSettings. Receiving (GetDt_Click, then Read) answers each incoming
''' line with a command and stores 'G' frames in Wrk_Data_xyz; once any were stored, it writes them
''' to the sheet. Sending (Send_Data, then Write) reads points from the active sheet and hands them
''' out one per acknowledgment. Both sessions run synchronously on the calling thread and share
''' Connecting as the loop flag, GetSetNm as the success count and SndBuf as the outgoing command.
''' The combo boxes and radio buttons copy their choice into both SerialPortSettings and SerialPort,
''' and a finished session hands control back to M_form.
''' </summary>
Public Class 通信
    Inherits CommonForm
    Friend M_form As fm_main
    Friend xlapp As Excel.Application
    Private SndBuf As Byte()
    ''' <summary>
    ''' First byte of the most recently received line; Read and Write set it, but nothing in this
    ''' form reads it.
    ''' </summary>
    Private BufFlg As Integer
    ''' <summary>
    ''' Set once the start command (Get_CMD(1)) has gone out in a send session. Before that, a NAK,
    ''' an unknown frame or a read error leads to the start command or a resend instead of ending
    ''' the session.
    ''' </summary>
    Private StartFlg As Boolean
    ''' <summary>
    ''' Points read from the active sheet by Send_Data; Write walks through them starting at
    ''' RngGetId.
    ''' </summary>
    Private SndData As Point3D()
    ''' <summary>
    ''' Loop flag for Read and Write. An end frame, any exception inside the loops, or
    ''' SerialPort_ErrorReceived clears it.
    ''' </summary>
    Private Connecting As Boolean
    ''' <summary>
    ''' Next index in SndData to examine; Send_Data starts it at 7, so earlier entries are never
    ''' sent.
    ''' </summary>
    Private RngGetId As Integer
    ''' <summary>
    ''' Number of points received or sent in the current session; a session counts as successful
    ''' only when this is above zero.
    ''' </summary>
    Private GetSetNm As Integer
    ''' <summary>
    ''' Last point sent, kept so that a NAK, an unknown frame or an empty line can resend it. While
    ''' its sten is Nothing, those cases end the session instead.
    ''' </summary>
    Private GetPSave As New Point3D
    ''' <summary>
    ''' Set when a send session had no data or failed after starting, so the Finally block in
    ''' Send_Data neither shows the timeout message nor returns to M_form.
    ''' </summary>
    Private ErrFlg As Boolean = False
    ''' <summary>
    ''' Read and Write use this to update NumberLabel through ComMsg when InvokeRequired is True;
    ''' both branches end in ComMsg.
    ''' </summary>
    Private Delegate Sub Dele_Com_Msg(ByVal DataNm As Integer, ByVal Sten As String)
    Private DeleComMsg As Dele_Com_Msg

    Private Sub 通信_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        With Me
            .NumberLabel.Text = ""
            .Lb_Msg.Visible = False
        End With

        ' Filling the controls here also copies the stored settings onto SerialPort, because the
        ' change handlers write to the port.
        Set_COM_Combo()
        Set_DtLen_Combo()
        Set_Parity_Combo()
        Set_StBits_Combo()
        Set_Speed_Radio()

        DeleComMsg = New Dele_Com_Msg(AddressOf ComMsg)
        Exit Sub
L0:
        Me.Msg_Box(Lb_Msg, "Error 通信_Load(通信)", 1)
    End Sub
    ''' <summary>
    ''' Shows and activates the main form; this form itself is left open.
    ''' </summary>
    Private Sub 通信終了処理()
        On Error GoTo L0
        With Me
            .M_form.Visible = True
            M_form.Activate()
        End With
        Exit Sub
L0:
        Me.Msg_Box(Lb_Msg, "Error 通信終了処理(通信)", 1)
    End Sub

    Private Sub Bt_終了_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_終了.Click
        通信終了処理()
    End Sub

    Private Sub 通信_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' -100 skips the check entirely; -9 on either the workbook or the application returns
        ' straight to the main form.
        If runapp.xlHld = -100 Then Exit Sub
        If runapp.xldoc = -9 Or runapp.xlapp = -9 Then
            通信終了処理()
            Exit Sub
        End If
        Public_Timer_Msg.Label = Lb_Msg
        ' GetDt_Click reuses these timer delegates for XLS_idx_add, so this handler must have run
        ' before a receive session finishes.
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
        ' On -9 the error text and number left in JmpErrMsg are shown.
        If CheckLineState(DeleTimerON, DeleTimerOFF, xlapp) = -9 Then Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo) : Exit Sub
    End Sub
    Private Sub Port_Open()
        ' A failed open is only reported, not thrown. The next ReadLine then fails, and the
        ' session loop ends through its own Catch.
        If Me.SerialPort.IsOpen = False Then
            Try
                Me.SerialPort.Open()
            Catch ex As Exception
                Me.Msg_Box(Me.Lb_Msg, ex.Message & " Port_Open0", 1)
            End Try
        Else
            Me.Msg_Box(Me.Lb_Msg, "既にﾎﾟｰﾄが開いています。 Port_Open1", 1)
        End If
    End Sub
    Private Sub Port_Close()
        Try
            If Me.SerialPort.IsOpen Then
                ' The SerialPort component is disposed together with closing, and the next session
                ' reopens the same instance.
                Me.SerialPort.Close()
                Me.SerialPort.Dispose()
            End If
        Catch ex As Exception
            Me.Msg_Box(Me.Lb_Msg, ex.Message & " Port_Close", 1)
        End Try
    End Sub
    Private Sub SerialPort_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles SerialPort.ErrorReceived
        ' Clearing the flag makes Read or Write stop after the line being handled.
        Connecting = False
    End Sub
    Private Sub ComMsg(ByVal DataNm As Integer, ByVal Sten As String)
        Try
            ' Example: DataNm 3 and Sten "P1" give "    3 : P1".
            Me.NumberLabel.Text = "    " & DataNm.ToString & " : " & Sten
        Catch ex As Exception
            Me.Msg_Box(Me.Lb_Msg, ex.Message & " ComMsg", 1)
        End Try
    End Sub
    Private Sub GetDt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GetDt.Click
        ' Local array that hides the SndData field; it only carries the converted received points
        ' to the sheet.
        Dim SndData As Point3D()
        Try
            Me.NumberLabel.Text = ""
            Port_Open()
            Me.GetSetNm = 0
            Me.Connecting = True
            Read()
            ' Read returns only once Connecting is False, so this loop exits at once.
            Do
            Loop Until Me.Connecting = False
        Catch ex As Exception
            Me.Msg_Box(Me.Lb_Msg, ex.Message & " GetDt_Click", 1)
        Finally
            Port_Close()
            ' The sheet is written only when at least one 'G' frame was stored; otherwise the form
            ' stays open with whatever message Read showed.
            If GetSetNm > 0 Then
                ' WrkP_To_GetP turns the working buffer into the array written to the sheet; the
                ' index is then rebuilt and control returns to M_form.
                SndData = WrkP_To_GetP(Wrk_Data_xyz)
                通信部品.Out_KDT_Xls_Sheet(xlapp, SndData)
                Public_Timer_Msg.Label = Lb_Msg
                XLS_idx_add(DeleTimerON, DeleTimerOFF, xlapp)
                通信終了処理()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Every received line gets exactly one reply: Get_CMD(2) when its first byte is nonzero and
    ''' its checksum passes, Get_CMD(3) otherwise. The reply is sent even for the closing 'Z' frame.
    ''' </summary>
    Private Sub Read()
        Do While Me.Connecting
            Try
                Dim rcmd As String = Me.SerialPort.ReadLine
                Dim sb As Byte() = System.Text.Encoding.ASCII.GetBytes(rcmd)
                Dim sLen As Integer
                Dim Len As Integer
                ' An empty line leaves sb empty, so sb(0) throws and the Catch ends the session.
                Me.BufFlg = sb(0)
                If sb(0) <> 0 Then
                    ' VerifyChecksum gives the usable length. For a zero first byte sLen stays 0,
                    ' which selects the Get_CMD(3) reply.
                    sLen = VerifyChecksum(sb)
                End If
                If sLen > 0 And sb(0) <> 0 Then
                    Len = Get_CMD(2, Me.SndBuf)
                    Select Case sb(0)
                        ' VB cases do not fall through: A to F, X and H to Y are answered but
                        ' store nothing.
                        Case &H41 'A
                        Case &H42 'B
                        Case &H43 'C
                        Case &H44 'D
                        Case &H45 'E
                        Case &H46 'F
                        Case &H47 'G
                            ' GetSetNm is both the next free slot and the count. The first point
                            ' goes to index 0, and after three points indices 0 to 2 are filled
                            ' and GetSetNm is 3.
                            Wrk_Data_xyz(Me.GetSetNm) = Get_XYZ_Buf(sLen, sb)
                            Me.GetSetNm += 1
                            ' Element 0's ctrl0 is overwritten with the running count after every
                            ' point, so it ends as the total.
                            Wrk_Data_xyz(0).ctrl0 = Me.GetSetNm

                            If Me.InvokeRequired = True Then
                                Me.DeleComMsg.Invoke(Me.GetSetNm, Wrk_Data_xyz(Me.GetSetNm - 1).sten)
                            Else
                                Me.ComMsg(Me.GetSetNm, Wrk_Data_xyz(Me.GetSetNm - 1).sten)
                            End If
                        Case &H58 'X
                        ' 'Z' ends the session, but its reply is still written below before the
                        ' loop stops.
                        Case &H5A 'Z
                            Me.Connecting = False
                        Case &H48 'H
                        Case &H4A 'J
                        Case &H4B 'K
                        Case &H4C 'L
                        Case &H4D 'M
                        Case &H4E 'N
                        Case &H4F 'O
                        Case &H50 'P
                        Case &H51 'Q
                        Case &H52 'R
                        Case &H53 'S
                        Case &H54 'T
                        Case &H55 'U
                        Case &H56 'V
                        Case &H57 'W
                        Case &H59 'Y
                    End Select
                Else
                    Len = Get_CMD(3, Me.SndBuf)
                End If
                ' Trims SndBuf to exactly Len bytes so only the built command is written; for Len
                ' 5 the buffer keeps indices 0 to 4.
                ReDim Preserve Me.SndBuf(Len - 1)
                Dim wstr As String = AsciiEncoder.GetString(Me.SndBuf)
                Me.SerialPort.Write(wstr)
            Catch ex As Exception
                Me.Msg_Box(Me.Lb_Msg, ex.Message & " Read", 1)
                Me.Connecting = False
            End Try
        Loop
    End Sub
    Private Sub SndDt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SendButton.Click
        Send_Data(10)
    End Sub
    Private Sub ChsDt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendSelectedButton.Click
        Send_Data(11)
    End Sub
    ''' <summary>
    ''' PatFlg 10 reads the whole range (Operation.ALL); any other value reads with Operation.ADD.
    ''' </summary>
    Private Sub Send_Data(ByVal PatFlg As Integer)
        Try
            Dim actid As Integer
            Dim rng As Integer
            Me.NumberLabel.Text = ""
            actid = Get_ActId(xlapp)
            If PatFlg = 10 Then
                SndData = XLS_Sht_Rng_Read(Me.xlapp, actid, rng, Operation.ALL)
            Else
                SndData = XLS_Sht_Rng_Read(Me.xlapp, actid, rng, Operation.ADD)
            End If
            ' With no data the Finally block still runs. ErrFlg keeps it silent, and the port was
            ' never opened.
            If SndData Is Nothing Then
                Me.Activate()
                Me.Msg_Box(Me.Lb_Msg, "送信するﾃﾞｰﾀがありません。OK?", 0)
                ErrFlg = True
                Exit Sub
            End If
            Port_Open()
            ' Counters and flags are reset here so a new session does not inherit the previous
            ' one's start state.
            Me.RngGetId = 7
            GetSetNm = 0
            Me.StartFlg = False
            ErrFlg = False
            Me.Connecting = True
            Write()
            Do
            Loop Until Me.Connecting = False
        Catch ex As Exception
            Me.Msg_Box(Me.Lb_Msg, ex.Message & " Send_Data", 1)
        Finally
            Port_Close()
            ' Points sent means success and a return to M_form. No error with zero points sent is
            ' reported as a timeout. An error already shown leaves the form open.
            If Me.ErrFlg = False AndAlso Me.GetSetNm > 0 Then
                通信終了処理()
            ElseIf Me.ErrFlg = False Then
                Me.Msg_Box(Me.Lb_Msg, "操作がタイムアウトしました。 Write", 1)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Send-side protocol. An empty line, or a read exception before start, triggers the start
    ''' command. Each ACK then sends the next SndData entry whose ctrl0 is 9 and skips all others. A
    ''' NAK, other frames and empty lines resend GetPSave. When SndData is exhausted, Get_CMD(-1) is
    ''' sent and the loop ends.
    ''' </summary>
    Private Sub Write()
        Do While Me.Connecting
            Try
                Dim str As String
                Dim rcmd As String
                Dim sb() As Byte
                Dim Len As Integer
                Dim WXyz As Point3D
                rcmd = Me.SerialPort.ReadLine
                sb = System.Text.Encoding.ASCII.GetBytes(rcmd)
                Me.BufFlg = sb(0)
                If sb(0) <> 0 Then
                    ' A failed checksum (Len not above zero) builds nothing, so the flow reaches
                    ' L0 and resends SndBuf unchanged.
                    Len = VerifyChecksum(sb)
                    If Len > 0 Then
                        Select Case sb(0)
                            Case &H6 'ACK
                                ' Example: with RngGetId 7, where entry 7 has ctrl0 0 and entry 8
                                ' has ctrl0 9, one ACK skips 7, sends 8 and leaves RngGetId at 9.
                                For i As Integer = RngGetId To Me.SndData.Length - 1
                                    WXyz = Me.SndData(Me.RngGetId)
                                    Me.RngGetId += 1
                                    If WXyz.ctrl0 = 9 Then
                                        Len = Get_XYZ_CMD(WXyz, Me.SndBuf)
                                        Me.GetPSave = WXyz
                                        Me.GetSetNm += 1
                                        If Me.InvokeRequired = True Then
                                            Me.DeleComMsg.Invoke(Me.GetSetNm, WXyz.sten)
                                        Else
                                            Me.ComMsg(Me.GetSetNm, WXyz.sten)
                                        End If
                                        GoTo L0
                                    End If
                                Next
                                ' Reached only when no entry with ctrl0 9 remained; the end
                                ' command goes out and the session closes.
                                If Me.RngGetId >= Me.SndData.Length Then
                                    Len = Get_CMD(-1, Me.SndBuf)
                                    Me.Connecting = False
                                End If
                            Case &H15 'NAK
                                ' Before the start command, a NAK resends whatever SndBuf holds.
                                ' If SndBuf is still Nothing, GetString throws and the Catch sends
                                ' the start command.
                                If Me.StartFlg = False Then GoTo L0
                                If Me.GetPSave.sten IsNot Nothing Then
                                    Len = Get_XYZ_CMD(Me.GetPSave, Me.SndBuf)
                                Else
                                    Len = Get_CMD(-1, Me.SndBuf)
                                    Me.Connecting = False
                                End If
                            Case Else
                                If Me.StartFlg = False Then GoTo L0
                                If Me.GetPSave.sten IsNot Nothing Then
                                    Len = Get_XYZ_CMD(Me.GetPSave, Me.SndBuf)
                                Else
                                    Len = Get_CMD(-1, Me.SndBuf)
                                    Me.Connecting = False
                                End If
                        End Select
                    End If
                Else
                    ' The first empty line starts the session. Later ones resend the last point,
                    ' or end the session if none was sent.
                    If Me.StartFlg = False Then
                        Me.StartFlg = True
                        Len = Get_CMD(1, Me.SndBuf)
                    ElseIf Me.GetPSave.sten IsNot Nothing Then
                        Len = Get_XYZ_CMD(Me.GetPSave, Me.SndBuf)
                    Else
                        Len = Get_CMD(-1, Me.SndBuf)
                        Me.Connecting = False
                    End If
                End If
L0:
                str = AsciiEncoder.GetString(Me.SndBuf)
                Me.SerialPort.Write(str)
            Catch ex As Exception
                ' Before start, any exception just sends the start command and keeps looping.
                ' After start, an exception ends the session and sets ErrFlg.
                If Me.StartFlg = False Then
                    Me.StartFlg = True
                    Dim Len As Integer = Get_CMD(1, Me.SndBuf)
                    Dim str As String = AsciiEncoder.GetString(Me.SndBuf)
                    Me.SerialPort.Write(str)
                Else
                    Me.Msg_Box(Me.Lb_Msg, ex.Message & " Write", 1)
                    Me.Connecting = False
                    Me.ErrFlg = True
                End If
            End Try
        Loop
    End Sub
    ''' <summary>
    ''' Writes Wrk_Data_xyz directly to the sheet and rebuilds the index, with M_form.IntStep set to
    ''' -100 before the work and 100 after it.
    ''' </summary>
    Private Sub XL_CDT_Write()
        Me.M_form.IntStep = -100
        Out_KDT_Xls_Sheet(Me.xlapp, Wrk_Data_xyz)
        Public_Timer_Msg.Label = Me.Lb_Msg
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
        XLS_idx_add(DeleTimerON, DeleTimerOFF, Me.xlapp)
        Me.M_form.IntStep = 100
    End Sub
    Friend Sub Lb_Msg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        Me.Lb_Msg.Visible = False
    End Sub
    Private Sub Set_Speed_Radio()
        ' Unknown stored speeds fall back to 4800. Calling R_Speed_Click then writes the chosen
        ' rate back to SerialPortSettings and SerialPort.BaudRate.
        Select Case SerialPortSettings.Speed
            Case 4800
                Me.Speed4800Radio.Checked = True
            Case 9600
                Me.Speed9600Radio.Checked = True
            Case 19200
                Me.Speed19200Radio.Checked = True
            Case Else
                Me.Speed4800Radio.Checked = True
        End Select
        R_Speed_Click(Nothing, Nothing)
    End Sub
    Private Sub R_Speed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Speed4800Radio.Click, Speed9600Radio.Click, Speed19200Radio.Click
        ' If no radio is checked, the stored speed is applied unchanged.
        If Me.Speed4800Radio.Checked Then SerialPortSettings.Speed = 4800
        If Me.Speed9600Radio.Checked Then SerialPortSettings.Speed = 9600
        If Me.Speed19200Radio.Checked Then SerialPortSettings.Speed = 19200
        Me.SerialPort.BaudRate = SerialPortSettings.Speed
    End Sub
    Private Sub Set_COM_Combo()
        Try
            Me.PortComboBox.Items.Clear()
            Dim sPort() As String = System.IO.Ports.SerialPort.GetPortNames()
            If sPort IsNot Nothing Then
                Dim cnt As Integer
                For cnt = 0 To sPort.Length - 1
                    Me.PortComboBox.Items.Add(sPort(cnt))
                Next
            End If
            ' A stored index past the end of the list, for example after a port was removed, is
            ' reset to 0.
            If SerialPortSettings.ComNo >= Me.PortComboBox.Items.Count Then
                SerialPortSettings.ComNo = 0
            End If
            ' With no ports, index 0 is out of range, so this throws and the Catch reports that no
            ' COM port is available.
            Me.PortComboBox.SelectedIndex = SerialPortSettings.ComNo
        Catch ex As Exception
            Me.Msg_Box(Me.Lb_Msg, "使用できるCOMﾎﾟｰﾄがありません。", 1)
        End Try
    End Sub
    Private Sub Cb_COM_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles PortComboBox.DropDown
        ' The port list is rebuilt every time the list opens, so newly attached ports appear.
        Set_COM_Combo()
    End Sub
    Private Sub Cb_COM_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PortComboBox.SelectedIndexChanged
        Try
            ' A cleared selection (-1) is replaced by the first entry. That assignment raises this
            ' handler again, which then stores index 0.
            If Me.PortComboBox.SelectedIndex < 0 Then
                Me.PortComboBox.SelectedIndex = 0
            Else
                SerialPortSettings.ComNo = Me.PortComboBox.SelectedIndex
            End If
            ' The port name comes from the visible text of the selected entry.
            Me.SerialPort.PortName = Me.PortComboBox.Text
        Catch ex As Exception
            Me.Msg_Box(Me.Lb_Msg, ex.Message & " Cb_COM_SelectedIndexChanged", 1)
        End Try
    End Sub
    Private Sub Set_DtLen_Combo()
        ' Setting SelectedIndex raises Cb_DtLen_SelectedIndexChanged when the index changes, which
        ' applies the bits to SerialPort. A stored 7 maps to index 0; anything else maps to 8
        ' bits.
        Select Case SerialPortSettings.DtLen
            Case 7
                Me.Cb_DtLen.SelectedIndex = 0
            Case 8
                Me.Cb_DtLen.SelectedIndex = 1
            Case Else
                Me.Cb_DtLen.SelectedIndex = 1
        End Select
    End Sub
    Private Sub Cb_DtLen_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cb_DtLen.SelectedIndexChanged
        Try
            ' Index 0 means 7 data bits; index 1 and any other value mean 8.
            Select Case Me.Cb_DtLen.SelectedIndex
                Case 0
                    SerialPortSettings.DtLen = 7
                    Me.SerialPort.DataBits = 7
                Case 1
                    SerialPortSettings.DtLen = 8
                    Me.SerialPort.DataBits = 8
                Case Else
                    SerialPortSettings.DtLen = 8
                    Me.SerialPort.DataBits = 8
            End Select
        Catch ex As Exception
            Me.Msg_Box(Me.Lb_Msg, ex.Message & " ", 1)
        End Try
    End Sub
    Private Sub Set_Parity_Combo()
        ' Stored values outside 0 to 2 fall back to index 0.
        Select Case SerialPortSettings.Parity
            Case 0
                Me.Cb_Parity.SelectedIndex = 0
            Case 1
                Me.Cb_Parity.SelectedIndex = 1
            Case 2
                Me.Cb_Parity.SelectedIndex = 2
            Case Else
                Me.Cb_Parity.SelectedIndex = 0
        End Select
    End Sub
    Private Sub Cb_Parity_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cb_Parity.SelectedIndexChanged
        Try
            Select Case Me.Cb_Parity.SelectedIndex
                Case 0
                    SerialPortSettings.Parity = 0
                    ' The integer is assigned to the Parity enum, where 0, 1 and 2 are None, Odd
                    ' and Even.
                    Me.SerialPort.Parity = SerialPortSettings.Parity
                Case 1
                    SerialPortSettings.Parity = 1
                    Me.SerialPort.Parity = SerialPortSettings.Parity
                Case 2
                    SerialPortSettings.Parity = 2
                    Me.SerialPort.Parity = SerialPortSettings.Parity
                Case Else
                    SerialPortSettings.Parity = 0
                    Me.SerialPort.Parity = SerialPortSettings.Parity
            End Select
        Catch ex As Exception
            Me.Msg_Box(Me.Lb_Msg, ex.Message & " Cb_Parity_SelectedIndexChanged", 1)
        End Try
    End Sub
    Private Sub Set_StBits_Combo()
        Select Case SerialPortSettings.StBits
            Case 1
                Me.Cb_StBits.SelectedIndex = 0
            Case 2
                Me.Cb_StBits.SelectedIndex = 1
            Case Else
                Me.Cb_StBits.SelectedIndex = 0
        End Select
    End Sub
    Private Sub Cb_StBits_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_StBits.SelectedIndexChanged
        Try
            Select Case Me.Cb_StBits.SelectedIndex
                Case 0
                    SerialPortSettings.StBits = 1
                    ' 1 and 2 correspond to StopBits.One and StopBits.Two.
                    Me.SerialPort.StopBits = SerialPortSettings.StBits
                Case 1
                    SerialPortSettings.StBits = 2
                    Me.SerialPort.StopBits = SerialPortSettings.StBits
                Case Else
                    SerialPortSettings.StBits = 1
                    Me.SerialPort.StopBits = SerialPortSettings.StBits
            End Select
        Catch ex As Exception
            Me.Msg_Box(Me.Lb_Msg, ex.Message & " Cb_StBits_SelectedIndexChanged", 1)
        End Try
    End Sub

End Class
