''' <summary>
''' Lets code on any thread read and update this form's WinForms controls. Most public methods wrap
''' a private "_Ope" worker in a delegate and run it on the form's UI thread through Me.Invoke. Some
''' do so only when InvokeRequired is true, while others call Invoke every time. ByRef results such
''' as Tool_Mode and H_GP_An come back through an Object array passed to Invoke, read again after
''' the call. A blinking status label runs on a System.Timers.Timer whose Elapsed handler marshals
''' back to the UI thread. That label keeps its state in MsgTimer, StaEndLabel, StaEndLabel_Hold and
''' StaEndCtrl between Idx_Make_Timer_ON and Idx_Make_Timer_OFF.
''' </summary>
Public Class CommonForm
    Friend ActiveFlg As Integer
    Private Delegate Sub Dele_Activate()
    '----------------------------
    '繰り返し実行関連
    Friend Delegate Sub Dele_LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)
    Friend Delegate Sub Dele_StatusChange(ByVal vw As zwDrawCAD.View, ByVal lStatus As Integer)
    '----------------------------
    '各フォーム関連
    Private Delegate Sub Dele_Fm_Color_Ctl(ByVal FmMe As Form)
    Friend Delegate Sub Dele_StaEnd_LB_Ctrl(ByVal LBText As String, ByVal Tim As Integer, ByVal atimer As System.Timers.Timer)
    Friend Delegate Sub Dele_XL_ReWrite(ByVal TextOt As TextOutputForm, ByVal CellValue As String)
    Private Delegate Sub C_Box_Delegate(ByVal cbox As ComboBox, ByVal index As Integer)
    Private Delegate Sub Lb_Msg_Delegate(ByVal lb_msg As Label)
    Private Delegate Sub Dele_VS_Bar_Ctrl(ByVal VSBar As VScrollBar, ByVal Dt_Index() As Integer)
    Private Delegate Function Dele_C_Box_Select_Get(ByVal cbox As ComboBox) As Integer
    Private Delegate Function Dele_C_Box_Tex_Chk(ByVal cbox As ComboBox, ByVal tex As String) As Boolean
    Private Delegate Sub Dele_Lb_Msg_Set(ByVal lb As Label, ByVal Tex As String)
    Private Delegate Sub Dele_Lb_Msg_Color_Set(ByVal lb As Label, ByVal c As Color)
    Friend Delegate Function Dele_Get_XYZ_Fm(ByVal CBox As ComboBox, ByVal Lbx As Label, ByVal Lby As Label, ByVal Lbz As Label) As Point3D
    Friend Delegate Sub Dele_Dsp_Fm_Dt_ZTx(ByVal Dspxyz() As Point3D, ByVal CBox As ComboBox, ByVal Lbx As Label, ByVal Lby As Label, ByVal Tbz As TextBox, ByVal Keta As String)
    Friend Delegate Sub Dele_ZH_Calc_Jmp(ByVal H_GP As Point3D, ByRef H_GP_An As Point3D, ByVal Tb_距離 As TextBox, ByVal Tb_勾配 As TextBox, ByVal Tb_比高 As TextBox)
    Friend Delegate Sub Dele_ChangeMode(ByVal Mode As zwDrawCAD.ZwToolMode, ByVal View As zwDrawCAD.View, ByVal cad_get As zwDrawCAD.Tool, ByRef Tool_Mode As zwDrawCAD.ZwToolMode)

    Friend Delegate Sub Dele_DisConnect(ByVal vw As zwDrawCAD.View, ByVal FormName As String)
    '--------------------------------------------
    Friend Delegate Sub OffCallback(ByVal value As Boolean)
    '----------------------------
    Friend Sub New()
        初期設定.Thread_Dsp_Msg = New 初期設定.DspMsg(AddressOf Thread_Dsp_Msg_Ope)
    End Sub

    ''' <summary>
    ''' Shows the pending message in 初期設定.JmpErrMsg on the given label, using its ErrNo as the row
    ''' of MessageColorTable for the background colour.
    ''' </summary>
    Friend Sub Thread_Dsp_Msg_Ope(ByVal lb_msg As Label)
        Try
            Msg_Box(lb_msg, 初期設定.JmpErrMsg.ErrMsg, 初期設定.JmpErrMsg.ErrNo)
        Catch ex As Exception
            MsgBox(ex.Message & " Thread_Dsp_Msg_Ope")
        End Try
    End Sub

    ''' <summary>
    ''' Writes CellValue into the output form's label. If the text is then non-empty and that form's
    ''' message label is showing, it calls that form's Lb_Msg_Click handler directly with Nothing
    ''' arguments, as if the label had been clicked.
    ''' </summary>
    Friend Sub XL_ReWrite_Ope(ByVal TextOt As TextOutputForm, ByVal CellValue As String)
        Try
            With TextOt
                .Lb_Fm_ﾃｷｽﾄ.Text = CellValue
                '既存の値が存在→ON>CLICK
                If (.Lb_Fm_ﾃｷｽﾄ.Text <> "") And (.Lb_Msg.Visible = True) Then
                    .Lb_Msg_Click(Nothing, Nothing)
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message & " XL_ReWrite_Ope")
        End Try
    End Sub

    Friend Sub XL_ReWrite(ByVal TextOt As TextOutputForm, ByVal CellValue As String)
        Try
            ' Invoke is used even on the UI thread, where it simply runs synchronously. If the
            ' form has no window handle yet, Invoke throws and the error is shown in a message
            ' box.
            Me.Invoke(New Dele_XL_ReWrite(AddressOf XL_ReWrite_Ope), TextOt, CellValue)
        Catch ex As Exception
            MsgBox(ex.Message & " XL_ReWrite")
        End Try
    End Sub
    Friend Sub ChangeMode(ByVal Mode As zwDrawCAD.ZwToolMode, ByVal View As zwDrawCAD.View, ByVal cad_get As zwDrawCAD.Tool, ByRef Tool_Mode As zwDrawCAD.ZwToolMode)
        Try
            ' The arguments are packed into one array so that Invoke's write-back of the ByRef
            ' Tool_Mode lands in args(3). Reading that slot back below hands the caller the mode
            ' that was active before the switch.
            Dim args() As Object = {Mode, View, cad_get, Tool_Mode}
            Me.Invoke(New Dele_ChangeMode(AddressOf ChangeMode_Ope), args)
            Tool_Mode = CType(args(3), zwDrawCAD.ZwToolMode)
        Catch ex As Exception
            MsgBox(ex.Message & " Error ChangeMode")
        End Try
    End Sub
    Friend Sub ChangeMode_Ope(ByVal Mode As zwDrawCAD.ZwToolMode, ByVal View As zwDrawCAD.View, ByVal cad_get As zwDrawCAD.Tool, ByRef Tool_Mode As zwDrawCAD.ZwToolMode)
        Try
            ' Captures the current tool mode before ChangeMode replaces it, so the caller gets the
            ' previous mode through the ByRef parameter.
            Tool_Mode = cad_get.Mode
            cad_get.ChangeMode(Mode, View)
        Catch ex As Exception
            MsgBox(ex.Message & " Error ChangeMode")
        End Try
    End Sub

    Friend Sub DisConnect(ByVal vw As zwDrawCAD.View, ByVal FormName As String)
        ' Drops TopMost first, then looks up a top-level window by its title alone (no class name)
        ' and passes that handle to CloseWindow.
        Me.TopMost = False
        Dim Fh As Long
        Dim cls As Long
        'セル設定Formを閉じる
        Fh = FindWindow(Nothing, FormName)
        cls = CloseWindow(Fh)
    End Sub

    Friend Sub Fm_Color_Ctl(ByVal FmMe As Form)
        ' Always marshals through Invoke, so the form must already have a window handle.
        Me.Invoke(New Dele_Fm_Color_Ctl(AddressOf Fm_Color_Ctl_Ope), FmMe)
    End Sub
    Private Sub Fm_Color_Ctl_Ope(ByVal FmMe As Form)
        ' Tints the form light purple only when OperationHelpMenu is -1; otherwise the back colour
        ' is left as it was.
        If OperationHelpMenu = -1 Then
            FmMe.BackColor = Color.FromArgb(255, 240, 210, 240)
        End If
        Exit Sub
    End Sub
    Friend Sub D_Activate()
        Try
            ' Activates directly on the UI thread and through Invoke elsewhere. Exceptions here
            ' are swallowed silently, while D_Activate_Ope reports its own.
            If Not Me.InvokeRequired Then
                D_Activate_Ope()
            Else
                Me.Invoke(New Dele_Activate(AddressOf D_Activate_Ope))
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub D_Activate_Ope()
        Try
            Me.Activate()
        Catch ex As Exception
            MsgBox(ex.Message & " D_Activate_Ope")
        End Try
    End Sub
    Friend Function Get_XYZ_Fm(ByVal CBox As ComboBox, ByVal Lbx As Label, ByVal Lby As Label, ByVal Lbz As Label) As Point3D
        Dim Get_XYZ_Dt As New Point3D
        Try
            '測点,座標
            Dim delGet_XYZ_Fm As New Dele_Get_XYZ_Fm(AddressOf Get_XYZ_Fm_Ope)
            Get_XYZ_Dt = delGet_XYZ_Fm.Invoke(CBox, Lbx, Lby, Lbz)
        Catch ex As Exception
            MsgBox(ex.Message & " Get_XYZ_Fm(共通ｸﾗｽ)")
        End Try
        Return Get_XYZ_Dt
    End Function
    Private Function Get_XYZ_Fm_Ope(ByVal CBox As ComboBox, ByVal Lbx As Label, ByVal Lby As Label, ByVal Lbz As Label) As Point3D
        ' Any parse failure jumps to L0, shows the error and returns whatever fields were assigned
        ' before the failure. For example, an empty Lby text stops the method before Y and Z are
        ' set.
        On Error GoTo L0
        Get_XYZ_Fm_Ope.sten = CBox.Text
        Get_XYZ_Fm_Ope.X = Double.Parse(Lbx.Text)
        Get_XYZ_Fm_Ope.Y = Double.Parse(Lby.Text)
        Get_XYZ_Fm_Ope.Z = Double.Parse(Lbz.Text)
        Exit Function
L0:     MsgBox("Error Get_XYZ_Fm(共通ｸﾗｽ)")
    End Function
    Friend Sub ZH_Calc_Jmp(ByVal H_GP As Point3D, ByRef H_GP_An As Point3D, ByVal Tb_距離 As TextBox, ByVal Tb_勾配 As TextBox, ByVal Tb_比高 As TextBox)
        Try
            ' From a worker thread, the ByRef H_GP_An travels in args(1) and is copied back after
            ' Invoke. On the UI thread the worker is called directly and writes straight to the
            ' caller's variable.
            If Me.InvokeRequired Then
                Dim args() As Object = {H_GP, H_GP_An, Tb_距離, Tb_勾配, Tb_比高}
                Me.Invoke(New Dele_ZH_Calc_Jmp(AddressOf ZH_Calc_Jmp_Ope), args)
                H_GP_An = CType(args(1), Point3D)
            Else
                ZH_Calc_Jmp_Ope(H_GP, H_GP_An, Tb_距離, Tb_勾配, Tb_比高)
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " ZH_Calc_Jmp(共通ｸﾗｽ)")
        End Try
    End Sub
    Private Sub ZH_Calc_Jmp_Ope(ByVal H_GP As Point3D, ByRef H_GP_An As Point3D, ByVal Tb_距離 As TextBox, ByVal Tb_勾配 As TextBox, ByVal Tb_比高 As TextBox)
        On Error GoTo L0
        ' Works out the new elevation from the base point. A non-empty gradient box (percent)
        ' takes precedence and the height-difference box is read only when the gradient box is
        ' blank. Example: z 10, distance 50, gradient 2 gives 10 + 0.02 × 50 = 11; with gradient
        ' blank and 比高 3 it gives 13.
        Dim QL As Double = Double.Parse(Tb_距離.Text)
        Dim IG As Double = 0
        Dim HL As Double = 0
        If Tb_勾配.Text <> "" Then
            IG = Double.Parse(Tb_勾配.Text) / 100
        Else
            HL = Double.Parse(Tb_比高.Text)
        End If
        ' Only z is changed; the other members of H_GP_An keep what the caller passed. A parse
        ' failure above skips this assignment entirely.
        H_GP_An.z = H_GP.z + (IG * QL) + HL
        Exit Sub
L0:     MsgBox("Error ZH_Calc_Jmp(共通ｸﾗｽ)")
    End Sub

    Friend Sub Dsp_Fm_Dt_ZTx(ByVal Dspxyz() As Point3D, ByVal CBox As ComboBox, ByVal Lbx As Label, ByVal Lby As Label, ByVal Tbz As TextBox, ByVal Keta As String)
        Try
            If Me.InvokeRequired Then
                ' Marshals to the UI thread only when called from another thread.
                Me.Invoke(New Dele_Dsp_Fm_Dt_ZTx(AddressOf Dsp_Fm_Dt_ZTx_Ope), Dspxyz, CBox, Lbx, Lby, Tbz, Keta)
            Else
                Dsp_Fm_Dt_ZTx_Ope(Dspxyz, CBox, Lbx, Lby, Tbz, Keta)
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " Dsp_Fm_Dt_ZTx(共通ｸﾗｽ)")
        End Try
    End Sub
    Private Sub Dsp_Fm_Dt_ZTx_Ope(ByVal Dspxyz() As Point3D, ByVal CBox As ComboBox, ByVal Lbx As Label, ByVal Lby As Label, ByVal Tbz As TextBox, ByVal Keta As String)
        On Error GoTo L0
        Dim li As Integer
        Dim ix As Integer
        ' Errno records the phase. While it is 0, a failure in writing the first point's fields
        ' resumes at the next statement and the method carries on. Once it is 1, any failure while
        ' rebuilding the list shows a message and exits.
        Dim Errno As Integer = 0
        li = Dspxyz.Length
        ' Only the first point is shown: X and Y in labels and Z in an editable text box, each
        ' formatted with the Keta pattern.
        Lbx.Text = Format(Dspxyz(0).X, Keta)
        Lby.Text = Format(Dspxyz(0).Y, Keta)
        Tbz.Text = Format(Dspxyz(0).Z, Keta)
        '測点
        If Dspxyz(0).sten = "" Then
            CBox.Text = ""
        Else
            CBox.Text = Dspxyz(0).sten
        End If
        Errno = 1
        ' The list is rebuilt from every point's station name, so the first point's name set above
        ' stays as the displayed text. With an empty array the list ends up cleared and empty.
        CBox.Items.Clear()
        For ix = 0 To li - 1
            CBox.Items.Add(Dspxyz(ix).sten)
        Next
        Exit Sub
L0:     Select Case Errno
            Case 0
                Resume Next
            Case Else
                MsgBox("Error Dsp_Fm_Dt_ZTx(標高計算部品)")
                Exit Sub
        End Select
    End Sub

    Friend Sub Idx_Make_Timer_ON()
        ' A new timer is created and hooked to StaEnd_OnTimer on every call. It is released only
        ' by Idx_Make_Timer_OFF.
        MsgTimer = New System.Timers.Timer
        AddHandler MsgTimer.Elapsed, New System.Timers.ElapsedEventHandler(AddressOf StaEnd_OnTimer)

        ' Saves the current status label so that Idx_Make_Timer_OFF can restore it, then points
        ' StaEndLabel at the shared timer-message label.
        StaEndLabel_Hold = StaEndLabel
        StaEndLabel = Public_Timer_Msg.Label
        Public_Timer_Msg.Msg = "ﾃﾞｰﾀ読み込み中"
        ' Starts the "loading" message blinking every 500 milliseconds.
        StaEnd_LB_Ctrl(Public_Timer_Msg.Msg, 500, MsgTimer)
    End Sub
    '---------------------------------------------------------------------
    Friend Sub Idx_Make_Timer_OFF()
        Try
            ' Disposing the timer stops further Elapsed ticks. The blinking label is then hidden
            ' and cleared, and the held label is restored only if one was saved by
            ' Idx_Make_Timer_ON.
            If MsgTimer IsNot Nothing Then
                MsgTimer.Dispose()
                MsgTimer = Nothing
            End If
            If StaEndLabel IsNot Nothing Then
                Lb_Msg_Off_Start(StaEndLabel)
                If StaEndLabel_Hold IsNot Nothing Then
                    StaEndLabel = StaEndLabel_Hold
                    StaEndLabel_Hold = Nothing
                End If
            End If
            Public_Timer_Msg.Msg = ""
        Catch ex As Exception
            MsgBox(ex.Message & " Idx_Make_Timer_OFF")
        End Try
    End Sub
    '------------------------------------------------------
    'Timerｲﾍﾞﾝﾄ処理            
    Private Sub StaEnd_ON_Timer_Ope()
        Try
            ' StaEndCtrl flips between 0 and 1 on each call, alternating pink and pale yellow.
            ' Because StaEnd_LB_Ctrl_Ope resets it to 0 before its first call, pink always shows
            ' first.
            If StaEndCtrl = 0 Then
                StaEndLabel.BackColor = Color.FromArgb(255, 250, 180, 220)
                StaEndCtrl = 1
            Else
                StaEndLabel.BackColor = Color.FromArgb(255, 250, 250, 180)
                StaEndCtrl = 0
            End If
            ' Refresh repaints at once instead of waiting for the next paint message.
            StaEndLabel.Refresh()
        Catch ex As Exception
            MsgBox(ex.Message & " StaEnd_ON_Timer")
        End Try
    End Sub
    Friend Sub StaEnd_OnTimer(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            ' System.Timers.Timer raises Elapsed on a thread-pool thread, so ticks normally go
            ' through Invoke. Any exception, such as invoking on a form already disposed, is
            ' ignored, so a late tick shows no dialog.
            If Me.InvokeRequired Then
                Me.Invoke(New Dele_StaEnd_ON_Timer(AddressOf StaEnd_ON_Timer_Ope))
            Else
                StaEnd_ON_Timer_Ope()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub StaEnd_LB_Ctrl_Ope(ByVal LBText As String, ByVal Tim As Integer, ByVal atimer As System.Timers.Timer)
        ' Does nothing when no status label is assigned.
        If StaEndLabel Is Nothing Then Exit Sub
        Try
            StaEndLabel.Text = LBText
            StaEndCtrl = 0
            StaEndLabel.Visible = True
            StaEndLabel.BringToFront()
            ' Paints the first colour straight away rather than waiting one full interval for the
            ' first tick.
            StaEnd_OnTimer(Nothing, Nothing)
            ' Tim is in milliseconds; setting Enabled and calling Start both start the timer.
            atimer.Interval = Tim
            atimer.Enabled = True
            atimer.Start()
        Catch ex As Exception
            MsgBox(ex.Message & " StaEnd_LB_Ctrl_Ope")
        End Try
    End Sub
    Friend Sub StaEnd_LB_Ctrl(ByVal LBText As String, ByVal Tim As Integer, ByVal atimer As System.Timers.Timer)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New Dele_StaEnd_LB_Ctrl(AddressOf StaEnd_LB_Ctrl_Ope), LBText, Tim, atimer)
            Else
                StaEnd_LB_Ctrl_Ope(LBText, Tim, atimer)
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " StaEnd_LB_Ctrl")
        End Try
    End Sub

    Private Sub Lb_Msg_Off(ByVal lb_msg As Label) '---------------------------
        Try
            ' Clears the text as well as hiding the label, so the next Msg_Box shows no leftover
            ' text.
            lb_msg.Text = ""
            lb_msg.Visible = False
        Catch ex As Exception
            MsgBox(ex.Message & " Lb_Msg_Off")
        End Try
    End Sub
    Friend Sub Lb_Msg_Off_Start(ByVal lb_Msg As Label) '--------------------------------------------------
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New Lb_Msg_Delegate(AddressOf Lb_Msg_Off), lb_Msg)
            Else
                Lb_Msg_Off(lb_Msg)
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " Lb_Msg_Off_Start")
        End Try
    End Sub

    Friend Sub Lb_Msg_Set(ByVal Lb As Label, ByVal Tex As String)
        Try
            ' Always marshals through Invoke, even when already on the UI thread.
            Me.Invoke(New Dele_Lb_Msg_Set(AddressOf Lb_Msg_Set_Ope), Lb, Tex)
        Catch ex As Exception
            MsgBox(ex.Message & " Lb_Msg_Set")
        End Try
    End Sub
    Private Sub Lb_Msg_Set_Ope(ByVal Lb As Label, ByVal Tex As String)
        Try
            Lb.Text = Tex
        Catch ex As Exception
            MsgBox(ex.Message & " Lb_Msg_Set_Ope")
        End Try
    End Sub
    Friend Sub Lb_Msg_Color_Set(ByVal lb As Label, ByVal c As Color)
        Try
            ' Always marshals through Invoke, even when already on the UI thread.
            Me.Invoke(New Dele_Lb_Msg_Color_Set(AddressOf Lb_Msg_Color_Set_Ope), lb, c)
        Catch ex As Exception
            MsgBox(ex.Message & " Lb_Msg_Color_Set")
        End Try
    End Sub
    Private Sub Lb_Msg_Color_Set_Ope(ByVal lb As Label, ByVal c As Color)
        Try
            lb.BackColor = c
        Catch ex As Exception
            MsgBox(ex.Message & " Lb_Msg_Color_Set_Ope")
        End Try
    End Sub
    '-----------------------------------------------------------------------
    Private Delegate Sub Msg_Box_Delegate(ByVal lb_msg As Label, ByRef Msg As String, ByVal ColorNo As Integer)
    Friend Sub Msg_Box(ByVal lb_msg As Label, ByRef Msg As String, Optional ByVal ColorNo As Integer = 0)
        Try
            ' Only the direct call passes Msg ByRef on to Msg_Box_Ope. The Invoke path packs Msg
            ' into a new argument array, so the caller's string is cleared only when called on the
            ' UI thread.
            If Me.InvokeRequired Then
                Me.Invoke(New Msg_Box_Delegate(AddressOf Msg_Box_Ope), lb_msg, Msg, ColorNo)
            Else
                Msg_Box_Ope(lb_msg, Msg, ColorNo)
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " Msg_Box(共通ｸﾗｽ)")
        End Try
    End Sub
    '-----------------------------------------------------------------------
    Friend Sub Msg_Box_Ope(ByVal lb_msg As Label, ByRef Msg As String, ByVal ColorNo As Integer)
        Try
            ' An empty message leaves the label's visibility, colour and text untouched.
            If Msg = "" Then Exit Sub
            lb_msg.Visible = True
            lb_msg.BringToFront()
            ' MessageColorTable(ColorNo) holds an "R,G,B" string; for example "255,200,200" gives
            ' an opaque colour of those three components. A table entry with fewer than three
            ' numeric parts throws here, leaving the label visible but with its text unchanged.
            lb_msg.BackColor = Color.FromArgb(255, CType(Split(MessageColorTable(ColorNo), ",")(0), Integer), _
                                   CType(Split(MessageColorTable(ColorNo), ",")(1), Integer), CType(Split(MessageColorTable(ColorNo), ",")(2), Integer))
            lb_msg.Text = Msg
            ' Clears the message after display, so calling again with the same variable does
            ' nothing.
            Msg = ""
        Catch ex As Exception
            MsgBox(ex.Message & "Msg_Box_Ope")
        End Try
    End Sub
    '--------------------------------------------------
    'ｺﾝﾎﾞﾎﾞｯｸｽ
    'ｶﾚﾝｼｬｲﾝﾃﾞｯｸｽ取得
    Friend Function C_Box_Select_Get(ByVal cbox As ComboBox) As Integer
        ' Always marshals through Invoke. It returns SelectedIndex, which is -1 when nothing is
        ' selected, or 0 if the Invoke call throws.
        Dim intx As Integer
        Try
            Dim del As New Dele_C_Box_Select_Get(AddressOf C_Box_Select_Get_Ope)
            intx = CInt(Me.Invoke(del, cbox))
        Catch ex As Exception
            MsgBox(ex.Message & " C_Box_Select_Get")
        End Try
        Return intx
    End Function
    Private Function C_Box_Select_Get_Ope(ByVal cbox As ComboBox) As Integer
        Dim intx As Integer
        Try
            intx = cbox.SelectedIndex
        Catch ex As Exception
            MsgBox(ex.Message & " C_Box_Select_Get_Ope")
        End Try
        Return intx
    End Function
    '文字列指定->True
    '指定以外はFalse
    Friend Function C_Box_Tex_Chk(ByVal cbox As ComboBox, ByVal tex As String) As Boolean
        ' Returns True only when the combo's displayed text equals tex, and False on any error.
        Dim boolx As Boolean
        Try
            Dim del As New Dele_C_Box_Tex_Chk(AddressOf C_Box_Tex_Chk_Ope)
            boolx = CBool(Me.Invoke(del, cbox, tex))
        Catch ex As Exception
            MsgBox(ex.Message & " C_Box_Tex_Chk")
        End Try
        Return boolx
    End Function
    Private Function C_Box_Tex_Chk_Ope(ByVal cbox As ComboBox, ByVal tex As String) As Boolean
        Dim boolx As Boolean
        Try
            If cbox.Text = tex Then
                boolx = True
            Else
                boolx = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " C_Box_Tex_Chk_Ope")
        End Try
        Return boolx
    End Function
    Friend Sub C_Box_Set(ByVal cbox As ComboBox, ByVal index As Integer)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New C_Box_Delegate(AddressOf C_Box_Set_Ope), cbox, index)
            Else
                C_Box_Set_Ope(cbox, index)
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " C_Box_Set")
        End Try
    End Sub
    Private Sub C_Box_Set_Ope(ByVal cbox As ComboBox, ByVal index As Integer)
        Try
            ' Setting SelectedIndex raises the combo's SelectedIndexChanged handlers. An index
            ' outside the list throws and is reported, while -1 clears the selection. Select then
            ' moves focus to the box.
            cbox.SelectedIndex = index
            cbox.Select()
        Catch ex As Exception
            MsgBox(ex.Message & " C_Box_Set_Ope")
        End Try
    End Sub
    '------------------------------------------------------
    Friend Sub VS_Bar_Ctrl(ByVal VSBar As VScrollBar, ByVal Dt_Index() As Integer)
        Try
            Me.Invoke(New Dele_VS_Bar_Ctrl(AddressOf VS_Bar_Ctrl_Ope), VSBar, Dt_Index)
        Catch ex As Exception
            MsgBox(ex.Message & " VS_Bar_Ctrl")
        End Try
    End Sub
    Private Sub VS_Bar_Ctrl_Ope(ByVal VSBar As VScrollBar, ByVal Dt_Index() As Integer)
        On Error GoTo L0
        'スクロールバーの設定
        VSBar.LargeChange = 4
        VSBar.SmallChange = 1
        ' Dt_Index(0) is the current position and Dt_Index(1) the maximum. The user can scroll
        ' only up to Maximum − LargeChange + 1; for example, with a maximum of 20 the thumb stops
        ' at 17. A Value outside the new range throws and jumps to L0.
        VSBar.Maximum = Dt_Index(1)
        VSBar.Minimum = 0
        VSBar.Value = Dt_Index(0)
        Exit Sub
L0:     MsgBox("Error VS_Bar_Ctrl_Ope(縦断出力部品)")
    End Sub

    '----------------------------------------------
    Friend Sub Dsp_Fm_Data(ByVal Dspxyz() As Point3D, ByVal CBox As ComboBox, ByVal Lbx As Label, ByVal Lby As Label, ByVal Lbz As Label, ByVal Keta As String, ByVal CBoxEnable As Boolean, ByVal ID As Integer)
        ' Runs on the caller's thread with no marshalling. It shows the coordinates of point ID
        ' and refills the list with every station name, but does not set the combo's text.
        On Error GoTo L0
        '共通
        Dim cnt As Integer
        Dim i As Integer
        cnt = Dspxyz.Length
        '選択データの書き出し
        Lbx.Text = Format(Dspxyz(ID).X, Keta)
        Lby.Text = Format(Dspxyz(ID).Y, Keta)
        Lbz.Text = Format(Dspxyz(ID).Z, Keta)
        CBox.Items.Clear()
        ' With CBoxEnable True the combo is enabled only when there is more than one point; for
        ' example, a single point leaves it disabled. With CBoxEnable False it is always enabled.
        If CBoxEnable = True Then
            If cnt > 1 Then
                CBox.Enabled = True
            Else
                CBox.Enabled = False
            End If
        Else
            CBox.Enabled = True
        End If
        For i = 0 To cnt - 1
            CBox.Items.Add(Dspxyz(i).sten)
        Next
        Exit Sub
L0:     MsgBox("Error Dsp_Fm_Data_Ope(共通ｸﾗｽ)")
    End Sub
    '----------------------------------------------
    Friend Sub Dsp_Fm_Data_HeNew(ByVal Dspxyz() As Point3D, ByVal LBP As Label, ByVal LBx As Label, ByVal LBy As Label, ByVal LBz As Label, ByVal Keta As String)
        ' Shows only the first point's station name and coordinates in four labels, on the
        ' caller's thread. An empty array goes straight to the error message.
        On Error GoTo L0
        LBP.Text = Dspxyz(0).sten
        LBx.Text = Format(Dspxyz(0).X, Keta)
        LBy.Text = Format(Dspxyz(0).Y, Keta)
        LBz.Text = Format(Dspxyz(0).Z, Keta)
        Exit Sub
L0:     MsgBox("Error Dsp_Fm_Data_HeNew_Ope(共通ｸﾗｽ)")
    End Sub
    'ｱｸﾃｨﾌﾞ化
    Public Sub Form_Activate_Timer(ByVal FormName As String, ByVal ActTime As Integer)
        ' Passes the window title to ForceSetForegroundWindow; any exception is reported with this
        ' method's name.
        Try
            Call ForceSetForegroundWindow(FormName)
        Catch ex As Exception
            MsgBox(ex.Message & " Form_Activate_Timer(共通ｸﾗｽ)")
        End Try
    End Sub

End Class
