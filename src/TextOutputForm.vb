' Places text from the active Excel cell into a CAD drawing at the point the user clicks, then
' moves the active cell to the next one to write. When the form activates it connects the cad_get
' tool and shows the cell's text. CAD left-clicks come in through cad_get_LButtonDown and are
' marshalled onto the form's thread with Invoke. LButtonDown adds one group of fixed text per
' click and records its group number in CAD_DB, so Bt_Cancel can undo the placements from the last
' one backwards. The angle, anchor-position and read-direction choices are stored in CadParameters
' and restored by Bt_Set on load.
Imports zwDrawCAD

Public Class TextOutputForm
    Inherits CommonForm

    ''' <summary>
    ''' Main form that is shown and activated again whenever this form finishes, including after an
    ''' error.
    ''' </summary>
    Friend M_form As fm_main
    Friend Z1xlapp As Excel.Application    'Excel操作用
    Friend Z1cddoc As zwDrawCAD.Document

    Friend WithEvents cad_get As zwDrawCAD.Tool

    ''' <summary>
    ''' True while cad_get is connected. It stops Activated from connecting twice and lets
    ''' cad_get_DisConnect ignore a disconnect that follows a deliberate exit.
    ''' </summary>
    Friend CAD_Con_Flg As Boolean = False
    Private Structure CadDbEntry
        Friend CADDB As Integer
        Friend SetText As String
    End Structure
    ''' <summary>
    ''' One entry per placed text, in click order. It is Nothing when empty, never a zero-length
    ''' array, and Bt_Cancel removes entries from the end.
    ''' </summary>
    Private CAD_DB() As CadDbEntry

    ''' <summary>
    ''' Column and row of the next cell to select, set by LButtonDown just before XLSelect reads
    ''' them.
    ''' </summary>
    Private ActX As Integer '書き込む座標を格納
    Private ActY As Integer '書き込む座標を格納

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub ﾃｷｽﾄ書き_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrMsgLbl

        With Me
            .Bt_終了.Focus()
            .Bt_終了.BringToFront()
            .Lb_Msg.Visible = False
        End With

        ' Restores the settings before Form_Clear empties the count and text labels.
        Bt_Set()
        Fm_Color_Ctl(Me)
        Call Form_Clear()

        Exit Sub
ErrMsgLbl:
        Call Msg_Box(Lb_Msg, "Error ﾃｷｽﾄ書き_Load(ﾃｷｽﾄ書き)", 1)
    End Sub

    Private Sub Form_Clear()
        Lb_No.Text = ""
        Lb_Fm_ﾃｷｽﾄ.Text = ""
    End Sub

    Private Sub Bt_終了_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_終了.Click

        On Error GoTo ErrMsgLbl
        With Me
            ' The flag is cleared before disconnecting, so if a disconnect event follows,
            ' cad_get_DisConnect returns before it calls DisConnect again.
            .CAD_Con_Flg = False
            .cad_get.DisConnect()
        End With

        GoTo EndLine
ErrMsgLbl:
        Call Msg_Box(Lb_Msg, "Error Bt_終了_Click(ﾃｷｽﾄ書き)", 1)
EndLine:
        ' Reached on both the normal and the error path, so control always goes back to the main
        ' form.
        M_form.Visible = True
        M_form.Activate()
    End Sub

    Private Sub Bt_Set()
        ' Also writes the stored anchor position back to CadParameters and highlights its button.
        Bt_Color_Ctl(CadParameters.TxOutTexPos)

        With Me
            ' A stored value other than 0, 1 or 2 leaves every direction button unchecked.
            ' Read_Dir then sets neither offset and returns False.
            Select Case CadParameters.TxOutReadDir
                Case 0
                    .RB_Fix.Checked = True
                Case 1
                    .RB_D.Checked = True
                Case 2
                    .RB_R.Checked = True
            End Select

            ' Only 0, 45 and 90 have buttons. Any other stored angle still appears in TB_ang but
            ' leaves the angle buttons unchecked.
            Select Case CadParameters.TxOutTexAng
                Case 0
                    .RB_ang0.Checked = True
                Case 45
                    .RB_ang45.Checked = True
                Case 90
                    .RB_ang90.Checked = True
            End Select
            .TB_ang.Text = CadParameters.TxOutTexAng
        End With
    End Sub

    Private Sub ﾃｷｽﾄ書き_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        On Error GoTo ErrMsgLbl
        ' When runapp.xlHld is -100 the handler does nothing. A -9 in any of the four runapp
        ' fields closes the form through the exit path instead.
        If runapp.xlHld = -100 Then
            Exit Sub
        ElseIf runapp.cdapp = -9 Or runapp.cddoc = -9 Or runapp.xldoc = -9 Or runapp.xlapp = -9 Then
            Bt_終了_Click(Nothing, Nothing)
            Exit Sub
        End If

        Dim xlRng As Excel.Range
        With Me
            If .TopMost = False Then .TopMost = True
            ' Connects only while the flag is False, and stores the result of Connect as the new
            ' flag value.
            If CAD_Con_Flg = False Then CAD_Con_Flg = .cad_get.Connect()
            xlRng = .Z1xlapp.ActiveCell()
            ' Shows the text of the current active cell, which changes after each click because
            ' LButtonDown moves the selection.
            .Lb_Fm_ﾃｷｽﾄ.Text = xlRng.Value
            System.Runtime.InteropServices.Marshal.ReleaseComObject(xlRng)
        End With

        Dim Ret As Long, hWnd As Long

        '----- top にする処理 -----
        hWnd = FindWindow(vbNullString, "テキスト書き出し")
        Ret = SetForegroundWindow(hWnd)

        Exit Sub
ErrMsgLbl:
        Call Msg_Box(Lb_Msg, "Error ﾃｷｽﾄ書き_Activated", 1)
    End Sub

    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect

        On Error GoTo ErrMsgLbl
        ' set_propa runs before the flag check, so it runs even when the disconnect follows Bt_終了.
        Call set_propa(Z1cddoc.Application)
        If CAD_Con_Flg = False Then Exit Sub

        Dim strFormText As String = Me.Text
        ' Invoke runs DisConnect on the form's thread, passing the view and the form's title.
        Me.Invoke(New Dele_DisConnect(AddressOf DisConnect), New Object() {vw, strFormText})
        CAD_Con_Flg = False
        Exit Sub
ErrMsgLbl:
        Call Msg_Box(Lb_Msg, "Error cad_get_DisConnect(ﾃｷｽﾄ書き)", 1)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim wndHd As Long
        Dim FrmText As String

        Select Case m.Msg
            ' For message &HA3, the default processing runs first. The form then drops TopMost and
            ' passes the handle of the window with its own title to CloseWindow.
            Case &HA3
                MyBase.WndProc(m)
                FrmText = Me.Text
                wndHd = FindWindow(vbNullString, FrmText)
                TopMost = False
                Call CloseWindow(wndHd)
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

    ''' <summary>
    ''' Closing the form runs the same disconnect and return path as the exit button.
    ''' </summary>
    Private Sub Ctl_Box_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Call Bt_終了_Click(Nothing, Nothing)
    End Sub

    Private Sub LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)

        Dim SX As Integer, SY As Integer
        On Error GoTo ErrMsgLbl
        Public_Timer_Msg.Label = Lb_Msg
        DeleTimerON = AddressOf Me.Idx_Make_Timer_ON
        DeleTimerOFF = AddressOf Me.Idx_Make_Timer_OFF
        ' Registers this form's label and timer callbacks, then asks ExcelParts to check the
        ' state. A result of -9 shows the stored error message and ends without advancing the
        ' cell.
        If ExcelParts.CheckLineState(DeleTimerON, DeleTimerOFF, Z1xlapp) = -9 Then Call Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo) : Exit Sub

        Dim xlRng As Excel.Range = Z1xlapp.ActiveCell
        Dim xlStrW As String = xlRng.Value
        System.Runtime.InteropServices.Marshal.ReleaseComObject(xlRng)
        ' An empty cell is not drawn, but the code still jumps to Jmp1, so the selection moves
        ' past it.
        If xlStrW = "" Then
            Call Msg_Box(Lb_Msg, "書き出すﾃｷｽﾄがありません。OK?", 0)
            GoTo Jmp1
        End If

        ' A click that does not snap is also skipped and still advances the cell.
        If vw.Document.Snap.Snapping(DownPoint, vw) = False Then GoTo Jmp1

        M_form.IntStep = -100
        Call Set_Mrk_Chr_Size(Z1cddoc)
        ' The array grows by one slot. For example, length 2 becomes ReDim Preserve(2), which
        ' gives length 3, and index 2 is filled below.
        If CAD_DB Is Nothing = True Then
            ReDim CAD_DB(0)
        Else
            ReDim Preserve CAD_DB(CAD_DB.Length)
        End If
        With CAD_DB(CAD_DB.Length - 1)
            ' Ret_Grp_DB supplies the group number. The text is added under it at the clicked
            ' point with the stored angle and anchor position, and that number is what Bt_Cancel
            ' later removes.
            .CADDB = Ret_Grp_DB(Z1cddoc)
            Z1cddoc.AddGroupfixedtext(.CADDB, xlStrW, DownPoint.X, DownPoint.Y, CadParameters.TxOutTexAng, CadParameters.TxOutTexPos)
            .SetText = xlStrW
        End With
        ' Shows how many texts are currently recorded.
        Lb_No.Text = CAD_DB.Length.ToString()
        M_form.IntStep = 100

        GoTo Jmp1
ErrMsgLbl:
        Call Msg_Box(Lb_Msg, "Error cad_get_LButtonDown(ﾃｷｽﾄ書き)", 1)
Jmp1:
        ' Also runs after an error or skipped click. Read_Dir returns False for the fixed
        ' direction, so the cell does not move. For example, with the active cell at row 5, column
        ' 3 and RB_D checked, SX=0 and SY=1, so ActX=3, ActY=6 and Cells(6, 3) is selected.
        If Read_Dir(SX, SY) = True Then
            Dim xlRnM As Excel.Range = Z1xlapp.ActiveCell()
            ActX = (xlRnM.Column + SX)
            ActY = (xlRnM.Row + SY)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(xlRnM)
            ' The next cell is selected here, on the form's thread, so the next click reads the
            ' moved active cell. ActX and ActY must be set first because XLSelect reads them.
            Call XLSelect()
        End If

    End Sub

    Private Sub XLSelect()
        Try
            ' Cells takes the row first, so ActY comes before ActX. Any failure, such as a column
            ' past the sheet's edge, is only reported on Lb_Msg.
            Dim xlRnM As Excel.Range = CType(Z1xlapp.Cells(ActY, ActX), Excel.Range)
            Z1xlapp.Cells(ActY, ActX).select
            System.Runtime.InteropServices.Marshal.ReleaseComObject(xlRnM)
        Catch exp As Exception
            Call Msg_Box(Lb_Msg, exp.Message & " XLSelect", 1)
        End Try
    End Sub

    Private Sub cad_get_LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDown
        ' CAD events may arrive off the form's thread. Invoke runs LButtonDown on the form's
        ' thread and waits for it to finish.
        Me.Invoke(New Dele_LButtonDown(AddressOf LButtonDown), New Object() {vw, DownPoint})
    End Sub

    Friend Sub Lb_Msg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        If runapp.xlHld = -100 Then Exit Sub
        ' The label stays visible while Public_Timer_Msg still holds a message.
        If Public_Timer_Msg.Msg <> "" Then Exit Sub
        Lb_Msg.Visible = False
    End Sub

    Private Sub Bt_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Cancel.Click
        On Error GoTo ErrMsgLbl
        ' With nothing placed there is nothing to undo, and ScreenUpdating is not touched.
        If CAD_DB Is Nothing = True Then Exit Sub
        ' Removes the most recently placed group from the drawing before shortening the list.
        Call CadPartDrawing.CADRemoveAt(Z1cddoc, CAD_DB(CAD_DB.Length - 1).CADDB)

        With Me
            If CAD_DB.Length = 1 Then
                CAD_DB = Nothing
                .Lb_No.Text = ""
            Else
                ' Drops the last slot. For example, length 3 becomes ReDim Preserve(1), which
                ' gives length 2.
                ReDim Preserve CAD_DB(CAD_DB.Length - 2)
                .Lb_No.Text = CAD_DB.Length.ToString()
            End If
        End With

        GoTo EndLine

ErrMsgLbl:
        Call Msg_Box(Lb_Msg, "Error Bt_Cancel_Click(ﾃｷｽﾄ書き)", 1)
EndLine:
        ' Screen updating is turned back on after both success and error.
        Z1xlapp.ScreenUpdating = True
        Exit Sub
    End Sub

    Private Sub Bt_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_0.Click
        Bt_Color_Ctl(0)
    End Sub

    Private Sub Bt_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_1.Click
        Bt_Color_Ctl(1)
    End Sub

    Private Sub Bt_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_2.Click
        Bt_Color_Ctl(2)
    End Sub

    Private Sub Bt_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_3.Click
        Bt_Color_Ctl(3)
    End Sub

    Private Sub Bt_4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_4.Click
        Bt_Color_Ctl(4)
    End Sub

    Private Sub Bt_5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_5.Click
        Bt_Color_Ctl(5)
    End Sub

    Private Sub Bt_6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_6.Click
        Bt_Color_Ctl(6)
    End Sub

    Private Sub Bt_7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_7.Click
        Bt_Color_Ctl(7)
    End Sub

    Private Sub Bt_8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_8.Click
        Bt_Color_Ctl(8)
    End Sub

    ''' <summary>
    ''' Stores the anchor position, resets all nine buttons to the normal colour, then highlights
    ''' only the chosen one. A value outside 0 to 8 is stored with no button highlighted.
    ''' </summary>
    Private Sub Bt_Color_Ctl(ByVal BtNo As Integer)
        CadParameters.TxOutTexPos = BtNo
        Bt_0.BackColor = Color.FromArgb(&HFFE6C8F5)   '元に戻す
        Bt_1.BackColor = Color.FromArgb(&HFFE6C8F5)   '元に戻す
        Bt_2.BackColor = Color.FromArgb(&HFFE6C8F5)   '元に戻す
        Bt_3.BackColor = Color.FromArgb(&HFFE6C8F5)   '元に戻す
        Bt_4.BackColor = Color.FromArgb(&HFFE6C8F5)   '元に戻す
        Bt_5.BackColor = Color.FromArgb(&HFFE6C8F5)   '元に戻す
        Bt_6.BackColor = Color.FromArgb(&HFFE6C8F5)   '元に戻す
        Bt_7.BackColor = Color.FromArgb(&HFFE6C8F5)   '元に戻す
        Bt_8.BackColor = Color.FromArgb(&HFFE6C8F5)   '元に戻す

        Select Case BtNo
            Case 0
                Bt_0.BackColor = Color.FromArgb(&HFFE1A050)
            Case 1
                Bt_1.BackColor = Color.FromArgb(&HFFE1A050)
            Case 2
                Bt_2.BackColor = Color.FromArgb(&HFFE1A050)
            Case 3
                Bt_3.BackColor = Color.FromArgb(&HFFE1A050)
            Case 4
                Bt_4.BackColor = Color.FromArgb(&HFFE1A050)
            Case 5
                Bt_5.BackColor = Color.FromArgb(&HFFE1A050)
            Case 6
                Bt_6.BackColor = Color.FromArgb(&HFFE1A050)
            Case 7
                Bt_7.BackColor = Color.FromArgb(&HFFE1A050)
            Case 8
                Bt_8.BackColor = Color.FromArgb(&HFFE1A050)
        End Select
    End Sub

    Private Sub RB_ang0_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_ang0.Click
        CadParameters.TxOutTexAng = 0
        TB_ang.Text = CadParameters.TxOutTexAng
        RB_ang0.Checked = True
        RB_ang45.Checked = False
        RB_ang90.Checked = False
    End Sub

    Private Sub RB_ang45_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_ang45.Click
        CadParameters.TxOutTexAng = 45
        TB_ang.Text = CadParameters.TxOutTexAng
        RB_ang0.Checked = False
        RB_ang45.Checked = True
        RB_ang90.Checked = False
    End Sub

    Private Sub RB_ang90_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_ang90.Click
        CadParameters.TxOutTexAng = 90
        TB_ang.Text = CadParameters.TxOutTexAng
        RB_ang0.Checked = False
        RB_ang45.Checked = False
        RB_ang90.Checked = True
    End Sub

    Private Sub TB_ang_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_ang.KeyPress
        ' Only Enter commits the angle. Handled stops the Enter key from being processed further
        ' by the text box.
        If e.KeyChar = vbCr Then
            e.Handled = True
            Dim intAng As Integer
            If Integer.TryParse(TB_ang.Text, intAng) Then
                CadParameters.TxOutTexAng = intAng
            Else
                ' Text that is not an integer is replaced with the stored angle, which stays
                ' unchanged.
                TB_ang.Text = CadParameters.TxOutTexAng
            End If
            ' 0, 45 and 90 go through the matching button handler to keep the buttons in sync. Any
            ' other angle is kept with all three buttons cleared.
            Select Case CadParameters.TxOutTexAng
                Case 0
                    Call RB_ang0_click(Nothing, Nothing)
                Case 45
                    Call RB_ang45_click(Nothing, Nothing)
                Case 90
                    Call RB_ang90_click(Nothing, Nothing)
                Case Else
                    RB_ang0.Checked = False
                    RB_ang45.Checked = False
                    RB_ang90.Checked = False
            End Select

            With Me
                ' Re-enables the controls that TB_ang_GotFocus disabled, then moves focus off the
                ' text box.
                .GB_GetDir.Enabled = True
                .GB_TexPos.Enabled = True
                .Bt_Cancel.Enabled = True
                .Lb_No.Select()
            End With
        End If
    End Sub

    Private Sub TB_ang_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_ang.GotFocus
        With Me
            ' The direction, position and cancel controls stay disabled while the angle is being
            ' edited, until Enter is pressed.
            .GB_GetDir.Enabled = False
            .GB_TexPos.Enabled = False
            .Bt_Cancel.Enabled = False
        End With
    End Sub

    Private Sub RB_Fix_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Fix.Click
        ' Called only to save the chosen direction to CadParameters. The offsets are discarded.
        Call Read_Dir(Nothing, Nothing)

    End Sub

    Private Sub RB_D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_D.Click
        Call Read_Dir(Nothing, Nothing)
    End Sub

    Private Sub RB_R_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_R.Click
        Call Read_Dir(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Sets the cell offsets for the checked direction and returns whether the cell should move.
    ''' Fixed gives (0,0) and False, down gives (0,1) and True, right gives (1,0) and True. The
    ''' parameters are ByRef Object, so the caller's Integer variables receive the values when the
    ''' call returns.
    ''' </summary>
    Private Function Read_Dir(ByRef Dx As Object, ByRef Dy As Object) As Boolean
        With Me
            If .RB_Fix.Checked Then
                Dx = 0 : Dy = 0
                Read_Dir = False
                CadParameters.TxOutReadDir = 0
            End If
            If .RB_D.Checked Then
                Dx = 0 : Dy = 1
                Read_Dir = True
                CadParameters.TxOutReadDir = 1
            End If
            If .RB_R.Checked Then
                Dx = 1 : Dy = 0
                Read_Dir = True
                CadParameters.TxOutReadDir = 2
            End If
        End With
    End Function

End Class
