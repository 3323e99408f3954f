''' <summary>
''' Collects a series of snapped points picked in the zwDrawCAD view and previews a continuous line
''' through them in one of three modes, which the user chooses with radio buttons, until the draw
''' button adds the line as a group. Clicks from the tool are marshalled onto the form with Invoke.
''' Each accepted point is stored as its own group in H_GetPoi at index InpStep - 1. The NG button
''' undoes the last point. Aborting or closing the form deletes the preview, disconnects the tool
''' and returns to the main form.
''' </summary>
Public Class 連続線

    Friend M_form As fm_main
    Friend xlapp As Excel.Application
    Friend cddoc As zwDrawCAD.Document
    Friend WithEvents cad_get As zwDrawCAD.Tool
    Friend ChangedExcelData As 初期設定.spacsv
    ''' <summary>
    ''' InpStep is the 1-based number of the next point to pick, so 1 means nothing is stored yet;
    ''' it is the Select Case key in LButtonDown and the undo position in 連続線_NG_Click.
    ''' </summary>
    Friend InpStep As Integer           '入力段数
    ''' <summary>
    ''' Holds InpStep as it was before the last pick or undo.
    ''' </summary>
    Friend PreviousInputStep As Integer 'パレットの有効対象の入力段数
    ''' <summary>
    ''' Each picked point is one inner array here; after a pick is stored, the latest point sits at
    ''' outer index InpStep - 2.
    ''' </summary>
    Friend H_GetPoi()() As 初期設定.Point3D  '登録データ
    Friend CadConnected As Boolean = False
    ''' <summary>
    ''' First and last index in H_GetPoi of the range being shown; from the fifth point on, the
    ''' first index trails the last by three.
    ''' </summary>
    Friend Dsp_Dt_Index(1) As Integer
    Friend ScBarVal As Integer
    Friend JyuSet As Integer
    Friend SetedFlg As Boolean

    'Renovation 20180321︙
    Private EndFlg As Integer = -9
    'Renovation 20180321︙

    Private Sub 連続線_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        On Error GoTo L0

        With Me

            .連続線_NG.BringToFront()

            .Lb_Msg.Visible = False

            ' Bt_Draw fills the label's width minus NG's width and sits just right of NG, so the
            ' two buttons span the same width as the message label.
            .Bt_Draw.Width = .Lb_Msg.Width - Me.連続線_NG.Width
            .Bt_Draw.Location = New System.Drawing.Point(.連続線_NG.Location.X + .連続線_NG.Width, .連続線_NG.Location.Y)

        End With

        ' Starts with one empty group and InpStep 1.
        LC_Draw_Form_Clear(10)
        'Form色設定
        Fm_Color_Ctl(Me)

        Exit Sub
L0:
        Msg_Box(Me.Lb_Msg, "Error 連続線_Load(連続線)", 1)
    End Sub

    Private Sub Bt_中止_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_中止.Click

        On Error GoTo L0

        'Renovation 20180321︙
        If EndFlg = -9 AndAlso H_GetPoi.Length > 1 Then
            Msg_Box(Lb_Msg, "破棄終了します。OK?" & vbNewLine & vbNewLine & "ｷｬﾝｾﾙは右ｸﾘｯｸ", 0)
            EndFlg = 9
            Exit Sub
        End If
        'Renovation 20180321︙

        'データのｸﾘｱ・描画ｸﾘｱ
        CAD部品.L_Del_HGP(cddoc, H_GetPoi, -9)

        Hold_Ctrl(200)

        DMY_Write(xlapp, M_form)

        LC_Draw_End_Ope()

        Exit Sub
L0:
        Msg_Box(Me.Lb_Msg, "Error Bt_中止_Click(連続線)", 1)
    End Sub

    Private Sub LC_Draw_End_Ope()
        On Error GoTo L0

        With Me
            'PointMarkの全消去
            .cad_get.RemoveAllPointMark()

            .CadConnected = False
            .cad_get.DisConnect()

        End With

        ' The error path falls through to L1, so the main form is shown and activated whether or
        ' not the disconnect succeeded.
        GoTo L1
L0:
        Msg_Box(Me.Lb_Msg, "Error LC_Draw_End_Ope(連続線)", 1)
L1:
        Me.M_form.Visible = True
        Me.M_form.Activate()
    End Sub

    Private Sub LC_Draw_Form_Clear(ByVal OpeFlg As Integer)

        On Error GoTo L0

        With Me

            ' Only flag 10 resets the state; any other value leaves it unchanged.
            If OpeFlg = 10 Then
                .InpStep = 1
                ' Rebuilds H_GetPoi as one group holding one point, so Length is 1, which
                ' Bt_中止_Click and Write_Line treat as nothing to confirm or redraw.
                ReDim .H_GetPoi(0)
                ReDim .H_GetPoi(0)(0)
                .H_GetPoi(0)(0).ctl = ""
                .Dsp_Dt_Index(0) = 0
                .Dsp_Dt_Index(1) = 0
                .JyuSet = -10
                .ScBarVal = 0
                XYZ_Clear(H_GetPoi(0), 0)
            End If

        End With

        Exit Sub
L0:
        Msg_Box(Me.Lb_Msg, "Error LC_Draw_Form_Clear(連続線)", 1)
    End Sub

    Private Sub 連続線_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        If runapp.xlHld = -100 Then Exit Sub

        ' If any runapp handle is -9, the tool is disconnected and released and control goes back
        ' to the main form instead of re-arming the picker.
        If runapp.cdapp = -9 Or runapp.cddoc = -9 Or runapp.xldoc = -9 Or runapp.xlapp = -9 Then
            If CadConnected = True Then
                CadConnected = False
                cad_get.DisConnect()
                cad_get = Nothing
            End If

            M_form.Visible = True
            M_form.Activate()

            Exit Sub
        End If

        With Me
            If Not .TopMost Then .TopMost = True

            ' Connects only when not already connected, so reactivating the form does not connect
            ' twice.
            If CadConnected = False Then CadConnected = .cad_get.Connect
        End With


        Dim Apl_Hd, Apl_wd As Long
        ' Finds the window by its fixed title to bring it to the foreground.
        Apl_Hd = FindWindow(vbNullString, ("連続線"))
        Apl_wd = SetForegroundWindow(Apl_Hd)
    End Sub

    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect
        If CadConnected = False Then Exit Sub
        ' Invoke runs the shared DisConnect handler on the form's thread with the view and form
        ' name; the flag check above makes later events return at once.
        Me.Invoke(New Dele_DisConnect(AddressOf DisConnect), New Object() {vw, Me.Name})
        CadConnected = False
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_NCLBUTTONDBLCLK As Integer = &HA3

        Select Case m.Msg
            ' A double click on the title bar is handled normally first; then the form drops
            ' TopMost and passes its own handle, found by its current title, to CloseWindow.
            Case WM_NCLBUTTONDBLCLK
                MyBase.WndProc(m) 'ウィンドウコマンドを実行後
                Dim Apl_Hd As Long
                Dim Apl_Name As String = Me.Text
                Apl_Hd = FindWindow(vbNullString, Apl_Name)
                Me.TopMost = False
                CloseWindow(Apl_Hd)

                Exit Sub
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

    Private Sub Ctl_Box_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' A value of -100 makes Bt_中止_Click skip the confirmation, so closing the window cleans up
        ' at once.
        EndFlg = -100
        Bt_中止_Click(Nothing, Nothing)
    End Sub

    Private Sub LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)

        On Error GoTo L0


        Public_Timer_Msg.Label = Lb_Msg
        DeleTimerON = AddressOf Idx_Make_Timer_ON
        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF

        ' A result of -9 from the line-state check shows the message it left in JmpErrMsg and
        ' ignores the click.
        If CheckLineState(DeleTimerON, DeleTimerOFF, xlapp) = -9 Then
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            Exit Sub
        End If

        cad_get.RemoveAllPointMark()

        ' This local array shadows the field; inside With Me, .H_GetPoi is the field and bare
        ' H_GetPoi is this one-point group for the new pick.
        Dim H_GetPoi(0) As 初期設定.Point3D

        ' Only snapped clicks are taken; a click that does not snap changes nothing beyond the
        ' marks cleared above.
        If vw.Document.Snap.Snapping(DownPoint, vw) = True Then  'Snap有効？
            CAD_getdat(cddoc, cddoc.Application)
            cad_get.AddPointMark(zwDrawCAD.ZwPointMarkType.zw_gra_marker, DownPoint, cddoc)   'PointMarkの描画

            Dim Prt_Id As Integer = Get_ActId(xlapp)

            ChangedExcelData = cdget_xldat(DownPoint, Prt_Id)          'cadデータをxlです
            With Me
                H_GetPoi(0) = ToPoint3D(.ChangedExcelData)
                ' The candidate carries ctrl0 = 9 while Same_P_Chk compares it with the stored
                ' points, and ctrl0 is reset to 0 once it is stored; -9 from the check drops the
                ' pick.
                H_GetPoi(0).ctrl0 = 9
                If Same_P_Chk(.H_GetPoi, H_GetPoi, .InpStep) = -9 Then Exit Sub
                .PreviousInputStep = .InpStep

                ' The first pick replaces H_GetPoi outright. The second appends at 1 and draws
                ' with L_Wrt_HGP. The third appends at 2 and redraws everything through
                ' Write_Line. The fourth appends at 3.
                Select Case .InpStep
                    Case 1
                        ReDim .H_GetPoi(0)
                        .H_GetPoi(0) = H_GetPoi
                        .H_GetPoi(0)(0).ctrl0 = 0
                        .InpStep += 1

                    Case 2
                        ReDim Preserve .H_GetPoi(1)
                        .H_GetPoi(1) = H_GetPoi
                        .H_GetPoi(1)(0).ctrl0 = 0
                        L_Wrt_HGP(cddoc, .H_GetPoi, Prt_Id, .Get_RBtn)
                        .Dsp_Dt_Index(1) = .InpStep - 1
                        .InpStep += 1

                    Case 3
                        ReDim Preserve .H_GetPoi(2)
                        .H_GetPoi(2) = H_GetPoi
                        .H_GetPoi(2)(0).ctrl0 = 0
                        .Write_Line()
                        .Dsp_Dt_Index(1) = .InpStep - 1
                        .InpStep += 1

                    Case 4
                        ReDim Preserve .H_GetPoi(3)
                        .H_GetPoi(3) = H_GetPoi
                        .H_GetPoi(3)(0).ctrl0 = 0
                        L_Wrt_HGP(cddoc, .H_GetPoi, Prt_Id, .Get_RBtn)
                        .Dsp_Dt_Index(1) = .InpStep - 1
                        .InpStep += 1

                    Case Else
                        ' From the fifth pick on, only the last four points are shown: with
                        ' InpStep 6 the point goes to index 5 and Dsp_Dt_Index becomes (2, 5).
                        ReDim Preserve .H_GetPoi(.InpStep - 1)
                        .H_GetPoi(.InpStep - 1) = H_GetPoi
                        .H_GetPoi(.InpStep - 1)(0).ctrl0 = 0
                        .Dsp_Dt_Index(0) = .InpStep - 4
                        .Dsp_Dt_Index(1) = .InpStep - 1
                        L_Wrt_HGP(cddoc, .H_GetPoi, Prt_Id, .Get_RBtn)
                        .InpStep += 1
                End Select
            End With

            set_propa(cddoc.Application)
        End If

        Exit Sub

L0:

        ' Shows the message left in JmpErrMsg when one was set, otherwise a generic one.
        If JmpErrMsg.ErrMsg = "" Then
            Msg_Box(Lb_Msg, "Error cad_get_LButtonDown(連続線)", 1)
        Else
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)

        End If
    End Sub

    Private Sub cad_get_LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDown
        ' Runs LButtonDown on the form's thread through Invoke.
        Me.Invoke(New Dele_LButtonDown(AddressOf LButtonDown), New Object() {vw, DownPoint})
    End Sub

    Private Sub Bt_Draw_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_Draw.Click

        'PointMarkの全消去
        Me.cad_get.RemoveAllPointMark()

        ' On failure the picked points and preview stay so the user can retry; on success the
        ' state resets for a new line.
        Dim flg As Boolean = CadPartDrawing.Add_Group(cddoc, H_GetPoi)
        If flg = False Then Exit Sub

        LC_Draw_Form_Clear(10)

    End Sub

    ''' <summary>
    ''' Returns 51, 52 or 53 for the checked mode. It returns 0 if none is checked, and if more than
    ''' one is checked the later test wins.
    ''' </summary>
    Private Function Get_RBtn() As Integer

        Dim RbFlg As Integer

        If Me.Rb_単曲線.Checked = True Then
            RbFlg = 51
        End If

        If Me.Rb_直単.Checked = True Then
            RbFlg = 52
        End If

        If Me.Rb_単直.Checked = True Then
            RbFlg = 53
        End If

        Return RbFlg
    End Function

    Private Sub Rb_単曲線_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_単曲線.Click
        ' The three buttons are kept exclusive by hand, and each click then redraws the whole line
        ' in the newly chosen mode.
        If Me.Rb_単曲線.Checked = False Then
            Me.Rb_単曲線.Checked = True
            Me.Rb_単直.Checked = False
            Me.Rb_直単.Checked = False
        End If

        Write_Line()
    End Sub

    Private Sub Rb_単直_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_単直.Click
        If Me.Rb_単直.Checked = False Then
            Me.Rb_単曲線.Checked = False
            Me.Rb_単直.Checked = True
            Me.Rb_直単.Checked = False
        End If

        Write_Line()
    End Sub

    Private Sub Rb_直単_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_直単.Click
        If Me.Rb_直単.Checked = False Then
            Me.Rb_単曲線.Checked = False
            Me.Rb_単直.Checked = False
            Me.Rb_直単.Checked = True
        End If

        Write_Line()
    End Sub

    Private Sub Write_Line()

        On Error GoTo L0

        With Me

            ' A redraw needs InpStep above 1 and at least two stored groups; otherwise the drawing
            ' is left untouched.
            If .InpStep > 1 Then
                If .H_GetPoi.Length <= 1 Then Exit Sub

                'データのｸﾘｱ・描画ｸﾘｱ
                L_Del_HGP(cddoc, .H_GetPoi, -9)

                ' Everything erased above is redrawn from all stored groups, using the id from
                ' Get_ActId and the current mode.
                L_Wrt_HGPall(cddoc, .H_GetPoi, Get_ActId(.xlapp), .Get_RBtn, False)
            End If
        End With

        Exit Sub
L0:
        Msg_Box(Me.Lb_Msg, "error Write_Line(連続線)", 1)
    End Sub

    Private Sub 連続線_NG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 連続線_NG.Click

        On Error GoTo L0

        With Me

            ' There is nothing to undo when no point is stored.
            If .InpStep = 1 Then Exit Sub
            .cad_get.RemoveAllPointMark()      'PointMarkの全消去

            '一個前に表示していたデータまで消去
            L_Del_HGP(cddoc, H_GetPoi, .InpStep - 2)

            ' Gives the new last index. With InpStep 7, index 5 is removed, 0 to 4 are kept and
            ' the range becomes (1, 4). With InpStep 2 it gives -1, so H_GetPoi is rebuilt as one
            ' empty group and InpStep returns to 1.
            Dim WkDspDtIdx As Integer = .InpStep - 3

            If WkDspDtIdx < 0 Then
                WkDspDtIdx = 0
                ReDim .H_GetPoi(0)
                ReDim .H_GetPoi(0)(0)
                XYZ_Clear(.H_GetPoi(0), 0)
            Else
                ReDim Preserve .H_GetPoi(WkDspDtIdx)
            End If

            If WkDspDtIdx < 4 Then
                .Dsp_Dt_Index(0) = 0
            Else
                .Dsp_Dt_Index(0) = WkDspDtIdx - 3
            End If

            .Dsp_Dt_Index(1) = WkDspDtIdx

            .PreviousInputStep = .InpStep
            .InpStep -= 1

        End With

        Exit Sub
L0:
        Msg_Box(Me.Lb_Msg, "Error 連続線_NG_Click(連続線)", 1)
    End Sub

    Friend Overloads Sub Lb_Msg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click

        If runapp.xlHld = -100 Then Exit Sub

        ' Acts only once the timed message is gone; if an abort confirmation is pending, -100
        ' reruns Bt_中止_Click without asking again.
        If Public_Timer_Msg.Msg = "" Then
            Lb_Msg.Visible = False

            'Renovation 20180321︙
            If EndFlg = 9 Then
                EndFlg = -100
                Bt_中止_Click(Nothing, Nothing)
            End If
            'Renovation 20180321︙
        End If
    End Sub

    Private Overloads Sub Lb_Msg_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Lb_Msg.MouseDown

        'Renovation 20180321︙
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Lb_Msg.Visible = False
            EndFlg = -9
        End If
        'Renovation 20180321︙

    End Sub

End Class
