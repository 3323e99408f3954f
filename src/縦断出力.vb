' A form for picking points in a CAD view and matching each click to data on an Excel data sheet.
' Each snapped left click in the CAD view arrives through cad_get and is run on the form's thread.
' The click's candidate records are appended to H_GetPoi. Four rows of combo boxes and coordinate
' labels show a sliding window of that list, set by Dsp_Dt_Index and the scroll bar. Lines between
' the points are redrawn with the line type chosen by the radio buttons. The collected points can
' then be placed in the CAD drawing with one further click, or written to a new sheet. Ending
' takes two steps: a discard prompt in Lb_Msg, then a left click to confirm or a right click to
' cancel, tracked by EndFlg.
Imports System.Math
Imports System.Runtime.InteropServices

Public Class 縦断出力
    Inherits CommonForm
    ''' <summary>
    ''' Main form that is made visible and activated again whenever this form finishes or loses its
    ''' applications.
    ''' </summary>
    Friend M_form As IxleVan.fm_main
    Friend xlapp As Excel.Application
    Friend cddoc As zwDrawCAD.Document
    ''' <summary>
    ''' Its LButtonDown and DisConnect events drive this form; it is connected in the Activated
    ''' handler.
    ''' </summary>
    Friend WithEvents cad_get As zwDrawCAD.Tool
    Friend chgxldata As 初期設定.spacsv

    ''' <summary>
    ''' 1-based number of the next point to pick, so 1 means nothing is picked yet. Each accepted
    ''' pick adds 1, undo subtracts 1, and Jyu_Form_Clear(10) resets it to 1.
    ''' </summary>
    Friend InpStep As Integer
    ''' <summary>
    ''' Holds InpStep as it was before the latest pick or undo.
    ''' </summary>
    Friend P_IpStp As Integer
    ''' <summary>
    ''' Outer index is the order of picked points; the inner array holds the candidate records
    ''' returned for that click. Element (0).ctrl0 stores which candidate the row's combo box has
    ''' selected. After a reset there is one empty slot, so Length &gt; 1 means at least two points.
    ''' </summary>
    Friend H_GetPoi()() As 初期設定.Point3D
    ''' <summary>
    ''' True while cad_get is connected. Activated connects only when it is False, and the
    ''' DisConnect handler ignores events while it is False.
    ''' </summary>
    Friend CAD_Con_Flg As Boolean = False
    ''' <summary>
    ''' First and last outer indices of H_GetPoi shown in rows P0 to P3. Once four or more points
    ''' exist, (1) minus (0) is 3.
    ''' </summary>
    Friend Dsp_Dt_Index(1) As Integer
    ''' <summary>
    ''' Last scroll bar value handled; VSBar_Scroll compares it with VSBar.Value to get the
    ''' direction and size of a scroll.
    ''' </summary>
    Friend ScBarVal As Integer
    ''' <summary>
    ''' 10 while waiting for the placement click armed by M_Jyu_Wrt_Click; -10 after a reset.
    ''' </summary>
    Friend JyuSet As Integer
    Friend SetedFlg As Boolean
    ''' <summary>
    ''' -9 is the normal state and 9 means the discard prompt is showing. -100 means the end is
    ''' confirmed, which makes M_Jyu_End_Click skip the prompt.
    ''' </summary>
    Private EndFlg As Integer = -9

    Private Sub 縦断出力_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0

        With Me
            ' Drop-down lists let the user choose only among the captured candidates, not type
            ' free text.
            .Cbox_P0.DropDownStyle = ComboBoxStyle.DropDownList
            .Cbox_P1.DropDownStyle = ComboBoxStyle.DropDownList
            .Cbox_P2.DropDownStyle = ComboBoxStyle.DropDownList
            .Cbox_P3.DropDownStyle = ComboBoxStyle.DropDownList
            .縦断出力_NG.BringToFront()
            .Lb_Msg.Visible = False
        End With

        ' Code 10 resets the point state as well as the display.
        Call Jyu_Form_Clear(10)
        Call Fm_Color_Ctl(Me)

        Exit Sub
L0:
        Call Msg_Box(Me.Lb_Msg, "Error 縦断出力_Load(縦断出力)", 1)
    End Sub
    Private Sub M_Jyu_End_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Jyu_End.Click
        On Error GoTo L0
        Dim Msgtxt As String

        ' With two or more points, the first end request only shows the prompt and disables the
        ' menus. Lb_Msg_Click finishes the end, and a right click in Lb_Msg_MouseDown cancels it.
        If EndFlg = -9 AndAlso H_GetPoi.Length > 1 Then
            Call Msg_Box(Me.Lb_Msg, "破棄終了します。OK?" & vbCrLf & vbCrLf & "ｷｬﾝｾﾙは右ｸﾘｯｸ", 0)
            Me.M_Jyu_Wrt.Enabled = False
            Me.CAD設定.Enabled = False
            Me.M_Xls_Wrt.Enabled = False
            Me.EndFlg = 9
            Exit Sub
        End If

        ' Same L_Del_HGP(..., -9) call that Write_Line makes before a full redraw, done here
        ' before the CAD link is dropped.
        Call L_Del_HGP(cddoc, H_GetPoi, -9)

        Hold_Ctrl(200)
        Call DMY_Write(xlapp, Me.M_form)

        ' Runs last so the main form is shown only after the CAD and Excel steps above.
        Call Jyu_End_Ope()

        Exit Sub
L0:
        Call Msg_Box(Me.Lb_Msg, "Error M_Jyu_End_Click(縦断出力)", 1)
    End Sub
    ''' <summary>
    ''' Clears point marks and disconnects from CAD. The normal path and the error path both reach
    ''' L1, so the main form is shown again either way.
    ''' </summary>
    Private Sub Jyu_End_Ope()
        On Error GoTo L0

        With Me
            .cad_get.RemoveAllPointMark()
            ' The flag is cleared before DisConnect, so a DisConnect event raised by this call
            ' returns early in cad_get_DisConnect.
            .CAD_Con_Flg = False
            .cad_get.DisConnect()
        End With
        GoTo L1
L0:
        Call Msg_Box(Me.Lb_Msg, "Error Jyu_End_Ope(縦断出力)", 1)
L1:
        Me.M_form.Visible = True
        Me.M_form.Activate()
    End Sub
    ''' <summary>
    ''' Always empties the four combo boxes and resets the twelve coordinate labels. Only OpeFlg 10
    ''' also resets InpStep, H_GetPoi, the window, JyuSet and ScBarVal. Undo passes -10 to clear the
    ''' display only, then refills it.
    ''' </summary>
    Private Sub Jyu_Form_Clear(ByVal OpeFlg As Integer)
        On Error GoTo L0

        With Me
            Me.Cbox_P0.Items.Clear()
            Me.Cbox_P1.Items.Clear()
            Me.Cbox_P2.Items.Clear()
            Me.Cbox_P3.Items.Clear()
            Me.Cbox_P0.Text = ""
            Me.Cbox_P1.Text = ""
            Me.Cbox_P2.Text = ""
            Me.Cbox_P3.Text = ""

            Me.LB_P0_x.Text = "0.0000"
            Me.LB_P0_y.Text = "0.0000"
            Me.LB_P0_z.Text = "0.0000"
            Me.LB_P1_x.Text = "0.0000"
            Me.LB_P1_y.Text = "0.0000"
            Me.LB_P1_z.Text = "0.0000"
            Me.LB_P2_x.Text = "0.0000"
            Me.LB_P2_y.Text = "0.0000"
            Me.LB_P2_z.Text = "0.0000"
            Me.LB_P3_x.Text = "0.0000"
            Me.LB_P3_y.Text = "0.0000"
            Me.LB_P3_z.Text = "0.0000"

            If OpeFlg = 10 Then
                Me.InpStep = 1
                ' H_GetPoi becomes one outer slot holding a one-element candidate array. Its
                ' Length is then 1, so the Length > 1 checks elsewhere see no line.
                Me.H_GetPoi = New 初期設定.Point3D(0)() {}
                Dim GPP(0) As 初期設定.Point3D
                Me.H_GetPoi(0) = GPP
                Me.H_GetPoi(0)(0).ctl = ""
                Me.Dsp_Dt_Index(0) = 0
                Me.Dsp_Dt_Index(1) = 0
                Me.JyuSet = -10
                Me.ScBarVal = 0
                Call XYZ_Clear(H_GetPoi(0), 0)
            End If
        End With

        Exit Sub
L0:
        Call Msg_Box(Me.Lb_Msg, "Error Jyu_Form_Clear(縦断出力)", 1)
    End Sub
    Private Sub 縦断出力_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        ' While xlHld is -100, activation does nothing at all.
        If 初期設定.runapp.xlHld = -100 Then
            Exit Sub
        End If

        '-----------------ｺﾝﾄﾛｰﾙごとアプリケーションがなくなった場合------------------------
        If 初期設定.runapp.cdapp = -9 Or 初期設定.runapp.cddoc = -9 _
             Or 初期設定.runapp.xldoc = -9 Or 初期設定.runapp.xlapp = -9 Then

            ' If any of the four runapp entries is -9, the link is torn down only when it is up,
            ' and cad_get is released. The main form is shown either way.
            If Me.CAD_Con_Flg Then
                Call L_Del_HGP(Me.cddoc, Me.H_GetPoi, -9)
                Call Me.cad_get.RemoveAllPointMark()
                Me.CAD_Con_Flg = False
                Call Me.cad_get.DisConnect()
                Me.cad_get = Nothing
            End If
            Me.M_form.Visible = True
            Me.M_form.Activate()
            Exit Sub
        End If
        '-----------------------------------------------------------------------------

        '------------------はみ出し部分のｸﾘｯｶﾌﾞﾙ-----------------------------------
        With Me
            ' TopMost is restored here because WndProc clears it on a title-bar double-click.
            If .TopMost = False Then
                .TopMost = True
            End If

            If Me.CAD_Con_Flg = False Then
                ' Connect's result is stored, so a failed connect is tried again at the next
                ' activation.
                Me.CAD_Con_Flg = Me.cad_get.Connect()
            End If
        End With

        Dim wcname As String = Nothing
        Dim wname As String = "縦断出力"
        ' With a null class name, FindWindow matches the window by the title "縦断出力" alone.
        Dim CAD_handle As Long = API関係.FindWindow(wcname, wname)
        Dim wf As Long = API関係.SetForegroundWindow(CAD_handle)
        Exit Sub
        '------------------------------------------------------------------------------
    End Sub
    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect
        ' Ignored when not connected. The flag is cleared after the call, so a repeated event is
        ' ignored.
        If Me.CAD_Con_Flg = False Then
            Exit Sub
        End If
        Dim CAD_Msg As String = Me.Text
        ' Invoke runs the DisConnect routine on the form's thread and passes it the form title.
        Me.Invoke(New Dele_DisConnect(AddressOf DisConnect), vw, CAD_Msg)
        Me.CAD_Con_Flg = False

    End Sub
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim CAD_handle As Long
        Dim CAD_Msg As String

        Select Case m.Msg
            ' &HA3 is WM_NCLBUTTONDBLCLK, a double-click outside the client area. Default handling
            ' runs first; then TopMost is dropped and the handle found by the form's title is
            ' passed to API関係.CloseWindow.
            Case &HA3
                MyBase.WndProc(m)
                CAD_Msg = Me.Text
                CAD_handle = API関係.FindWindow(vbNullString, CAD_Msg)
                Me.TopMost = False
                Call API関係.CloseWindow(CAD_handle)
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub
    Private Sub Ctl_Box_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed


        ' Closing goes through the same end path as the menu, without the discard prompt.
        Me.EndFlg = -100
        Call M_Jyu_End_Click(Nothing, Nothing)
    End Sub

    Private Sub LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)
        ' Steps: check the Excel state; require the active sheet to be a data sheet; ignore
        ' unsnapped clicks. In placement mode, place the output. Otherwise match the point to
        ' sheet data, append it, show it and draw lines.
        On Error GoTo L2

        Dim IdxID As Integer

        Public_Timer_Msg.Label = Me.Lb_Msg
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)


        ' On failure the menus are disabled until the message is dismissed; Lb_Msg_Click enables
        ' them again.
        If CheckLineState(DeleTimerON, DeleTimerOFF, Me.xlapp) = -9 Then
            Call Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            Me.M_Jyu_End.Enabled = False
            Me.M_Xls_Wrt.Enabled = False
            Me.CAD設定.Enabled = False
            Exit Sub
        End If

        Dim xlsheet As Excel.Worksheet
        xlsheet = xlapp.ActiveSheet
        IdxID = xlsheet.Index
        ' The worksheet COM reference is released as soon as its Index has been read.
        Marshal.ReleaseComObject(xlsheet)

        ' XLIdx is indexed by sheet index, and ctrl(1) must be 1 for a data sheet. In placement
        ' mode the message asks for the sheet used before.
        If XLIdx(IdxID).ctrl(1) <> 1 Then
            If Me.JyuSet <> 10 Then
                Call D_Activate()
                Call Msg_Box(Me.Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & vbCrLf & "ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Else
                Call D_Activate()
                Call Msg_Box(Me.Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & vbCrLf & "使用していたﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            End If

            Exit Sub
        End If

        ' Old marks are cleared, so only the latest accepted click stays marked.
        Me.cad_get.RemoveAllPointMark()

        ' Work continues only when the snap finds a point; other clicks are silently ignored.
        Dim PointOK As Boolean = vw.Document.Snap.Snapping(DownPoint, vw)
        If PointOK Then
            Call CAD操作.CAD_getdat(Me.cddoc, Me.cddoc.Application)

            ' Placement click: the collected points are written at DownPoint. Jyu_Form_Clear(10)
            ' then resets everything, JyuSet included, so a new set can start.
            If Me.JyuSet = 10 Then
                Me.SetedFlg = True
                Call 縦断出力部品.Wrt_Jyu_DataP(Me.cddoc, Me.H_GetPoi, DownPoint)
                Me.SetedFlg = True
                Me.Lb_mmsg.Text = ""
                If 初期設定.OperationHelpMenu = 1 Then
                    Call Lb_Msg_Color_Set(Me.Lb_mmsg, System.Drawing.Color.FromKnownColor(Drawing.KnownColor.Control))
                Else
                    Call Lb_Msg_Color_Set(Me.Lb_mmsg, System.Drawing.Color.FromArgb(255, 240, 210, 240))
                End If

                Call Me.Jyu_Form_Clear(10)
                Exit Sub
            End If

            Me.cad_get.AddPointMark(zwDrawCAD.ZwPointMarkType.ZwPointMarkType_Add, DownPoint, Me.cddoc)
            ' The click point and the sheet index are turned into a lookup key. xls_sten_get fills
            ' Tmp_Data_xyz with candidates and returns 9 on success.
            Me.chgxldata = cdget_xldat(DownPoint, IdxID)
            Dim Tmp_Formt As String = MakeFormatPattern(XlsSettings.桁数)
            Public_Timer_Msg.Label = Me.Lb_Msg
            If xls_sten_get(DeleTimerON, DeleTimerOFF, Me.xlapp, Me.chgxldata, Tmp_Data_xyz) = 9 Then
                ' When Same_P_Chk returns -9, the pick is dropped and InpStep stays as it was.
                If Same_P_Chk(Me.H_GetPoi, Tmp_Data_xyz, Me.InpStep) = -9 Then
                    Exit Sub
                End If
                Me.P_IpStp = Me.InpStep
                ' Picks 1 to 4 fill rows P0 to P3 directly; later picks slide the window. Pick 1
                ' draws nothing. Picks 2 and 4 draw with L_Wrt_HGP, and pick 3 redraws everything
                ' through Write_Line.
                Select Case Me.InpStep
                    Case 1
                        Call Dsp_Fm_Data(Tmp_Data_xyz, Me.Cbox_P0, Me.LB_P0_x, Me.LB_P0_y, Me.LB_P0_z, Tmp_Formt, True, 0)
                        ' ReDim without Preserve replaces the empty slot left by Jyu_Form_Clear.
                        ReDim Me.H_GetPoi(0)
                        Me.H_GetPoi(0) = Tmp_Data_xyz
                        ' ctrl0 = 0 makes the first candidate the selected one by default.
                        Me.H_GetPoi(0)(0).ctrl0 = 0
                        Call C_Box_Set(Me.Cbox_P0, 0)
                        Me.InpStep = Me.InpStep + 1
                    Case 2
                        Call Dsp_Fm_Data(Tmp_Data_xyz, Me.Cbox_P1, Me.LB_P1_x, Me.LB_P1_y, Me.LB_P1_z, Tmp_Formt, True, 0)
                        ReDim Preserve Me.H_GetPoi(1)
                        Me.H_GetPoi(1) = Tmp_Data_xyz
                        Me.H_GetPoi(1)(0).ctrl0 = 0
                        Call C_Box_Set(Me.Cbox_P1, 0)
                        Call L_Wrt_HGP(Me.cddoc, Me.H_GetPoi, IdxID, Me.Get_RBtn)
                        ' InpStep - 1 is the outer index of the point just added; for pick 2 that
                        ' is 1.
                        Me.Dsp_Dt_Index(1) = Me.InpStep - 1
                        Me.InpStep = Me.InpStep + 1
                    Case 3
                        Call Dsp_Fm_Data(Tmp_Data_xyz, Me.Cbox_P2, Me.LB_P2_x, Me.LB_P2_y, Me.LB_P2_z, Tmp_Formt, True, 0)
                        ReDim Preserve Me.H_GetPoi(2)
                        Me.H_GetPoi(2) = Tmp_Data_xyz
                        Me.H_GetPoi(2)(0).ctrl0 = 0
                        Call C_Box_Set(Me.Cbox_P2, 0)
                        Call Me.Write_Line()
                        Me.Dsp_Dt_Index(1) = Me.InpStep - 1
                        Me.InpStep = Me.InpStep + 1
                    Case 4
                        Call Dsp_Fm_Data(Tmp_Data_xyz, Me.Cbox_P3, Me.LB_P3_x, Me.LB_P3_y, Me.LB_P3_z, Tmp_Formt, True, 0)
                        ReDim Preserve Me.H_GetPoi(3)
                        Me.H_GetPoi(3) = Tmp_Data_xyz
                        Me.H_GetPoi(3)(0).ctrl0 = 0
                        Call C_Box_Set(Me.Cbox_P3, 0)
                        Call L_Wrt_HGP(Me.cddoc, Me.H_GetPoi, IdxID, Me.Get_RBtn)
                        Me.Dsp_Dt_Index(1) = Me.InpStep - 1
                        Me.InpStep = Me.InpStep + 1
                    Case Else
                        ReDim Preserve Me.H_GetPoi(Me.InpStep - 1)
                        Me.H_GetPoi(Me.InpStep - 1) = Tmp_Data_xyz
                        Me.H_GetPoi(Me.InpStep - 1)(0).ctrl0 = 0
                        ' The window ends at the new point and starts three earlier. Example:
                        ' InpStep 7 stores index 6 and shows indices 3 to 6.
                        Me.Dsp_Dt_Index(0) = Me.InpStep - 4
                        Me.Dsp_Dt_Index(1) = Me.InpStep - 1
                        Call Dsp_FmDt_Fresh(Me, Me.H_GetPoi, Me.InpStep - 1)
                        Call L_Wrt_HGP(Me.cddoc, Me.H_GetPoi, IdxID, Me.Get_RBtn)
                        Me.InpStep = Me.InpStep + 1
                End Select
            Else
                ' A failed lookup goes to the error report, except when ErrNo is -100; then the
                ' scroll bar is still updated.
                If JmpErrMsg.ErrNo <> -100 Then
                    GoTo L2
                End If
            End If

            ' ScBarVal is set to the synced value, so VSBar_Scroll reacts only to user scrolling.
            Call VS_Bar_Ctrl(Me.VSBar, Me.Dsp_Dt_Index)
            Me.ScBarVal = Me.VSBar.Value
        End If

        Exit Sub
L2:
        ' An empty ErrMsg gives a generic message; otherwise the helper's own message and number
        ' are shown.
        If JmpErrMsg.ErrMsg = "" Then
            Call Msg_Box(Me.Lb_Msg, "Error cad_get_LButtonDown(縦断出力)", 1)
        Else
            Call Msg_Box(Me.Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        End If
    End Sub
    Private Sub cad_get_LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDown

        ' LButtonDown runs through Invoke because it touches form controls.
        Me.Invoke(New Dele_LButtonDown(AddressOf LButtonDown), vw, DownPoint)
    End Sub


#Region "縦断専用"
    Private Function Get_RBtn() As Integer
        ' Maps the checked radio button to line type 50 to 53 for the drawing calls. The checks
        ' run in order, so the last checked one wins, and the result is 0 when none is checked.
        If Me.Rb_直線.Checked = True Then
            Get_RBtn = 50
        End If
        If Me.Rb_単曲線.Checked = True Then
            Get_RBtn = 51
        End If
        If Me.Rb_直単.Checked = True Then
            Get_RBtn = 52
        End If
        If Me.Rb_単直.Checked = True Then
            Get_RBtn = 53
        End If
    End Function
    Private Sub Rb_直線_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_直線.Click
        ' The radio group is kept exclusive by hand, and then lines are redrawn with the new type.
        If Me.Rb_直線.Checked = False Then
            Me.Rb_直線.Checked = True
            Me.Rb_単曲線.Checked = False
            Me.Rb_単直.Checked = False
            Me.Rb_直単.Checked = False
        End If
        Call Write_Line()

    End Sub
    Private Sub Rb_単曲線_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_単曲線.Click
        If Me.Rb_単曲線.Checked = False Then
            Me.Rb_直線.Checked = False
            Me.Rb_単曲線.Checked = True
            Me.Rb_単直.Checked = False
            Me.Rb_直単.Checked = False
        End If
        Call Write_Line()

    End Sub
    Private Sub Rb_単直_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_単直.Click
        If Me.Rb_単直.Checked = False Then
            Me.Rb_直線.Checked = False
            Me.Rb_単曲線.Checked = False
            Me.Rb_単直.Checked = True
            Me.Rb_直単.Checked = False
        End If
        Call Write_Line()
    End Sub
    Private Sub Rb_直単_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_直単.Click
        If Me.Rb_直単.Checked = False Then
            Me.Rb_直線.Checked = False
            Me.Rb_単曲線.Checked = False
            Me.Rb_単直.Checked = False
            Me.Rb_直単.Checked = True
        End If
        Call Write_Line()
    End Sub
    Private Sub Write_Line()
        On Error GoTo L0

        ' A full redraw needs at least two points; below that it returns without touching the
        ' drawing.
        If Me.InpStep <= 1 Then
            Exit Sub
        End If
        If Me.H_GetPoi.Length <= 1 Then
            Exit Sub
        End If

        Call L_Del_HGP(Me.cddoc, Me.H_GetPoi, -9)
        ' Every point is redrawn against the active sheet's id with the current line type.
        Call L_Wrt_HGPall(Me.cddoc, Me.H_GetPoi, Get_ActId(Me.xlapp), Me.Get_RBtn, False)

        Exit Sub
L0:
        Call Msg_Box(Me.Lb_Msg, "error Write_Line(縦断出力)", 1)
    End Sub


    '-------------------------------------------------------
    Private Sub Cbox_P0_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbox_P0.SelectedIndexChanged
        ' Maps row 0 to an outer index through the current window. The chosen candidate index is
        ' stored in that point's (0).ctrl0 and its coordinates are shown. SelectedIndex is -1
        ' after Items.Clear, and JG = -9 means the row has no point.
        On Error GoTo L0
        Dim CN As Integer = Me.Cbox_P0.SelectedIndex
        Dim JG As Integer
        If CN < 0 Then
            Exit Sub
        End If

        Dim TMPformt As String = MakeFormatPattern(XlsSettings.桁数)
        JG = ReQ_CBox_JG(0, Me.Dsp_Dt_Index)

        If JG = -9 Then
            Exit Sub
        End If

        Me.H_GetPoi(JG)(0).ctrl0 = CN
        Me.Cbox_P0.Text = Me.H_GetPoi(JG)(CN).sten
        Me.LB_P0_x.Text = Format(Me.H_GetPoi(JG)(CN).x, TMPformt)
        Me.LB_P0_y.Text = Format(Me.H_GetPoi(JG)(CN).y, TMPformt)
        Me.LB_P0_z.Text = Format(Me.H_GetPoi(JG)(CN).z, TMPformt)

        Exit Sub
L0:
        Call Msg_Box(Me.Lb_Msg, "Error Cbox_P0_SelectedIndexChanged(縦断出力)", 1)
    End Sub
    Private Sub Cbox_P1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbox_P1.SelectedIndexChanged
        ' Same as the row 0 handler, for row 1.
        On Error GoTo L0
        Dim CN As Integer = Me.Cbox_P1.SelectedIndex
        Dim JG As Integer

        If CN < 0 Then
            Exit Sub
        End If

        Dim TMPformt As String = MakeFormatPattern(XlsSettings.桁数)
        JG = ReQ_CBox_JG(1, Me.Dsp_Dt_Index)

        If JG = -9 Then
            Exit Sub
        End If

        Me.H_GetPoi(JG)(0).ctrl0 = CN
        Me.Cbox_P1.Text = Me.H_GetPoi(JG)(CN).sten
        Me.LB_P1_x.Text = Format(Me.H_GetPoi(JG)(CN).x, TMPformt)
        Me.LB_P1_y.Text = Format(Me.H_GetPoi(JG)(CN).y, TMPformt)
        Me.LB_P1_z.Text = Format(Me.H_GetPoi(JG)(CN).z, TMPformt)
        Exit Sub
L0:
        Call Msg_Box(Me.Lb_Msg, "Error Cbox_P1_SelectedIndexChanged(縦断出力)", 1)
    End Sub
    Private Sub Cbox_P2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbox_P2.SelectedIndexChanged
        ' Same as the row 0 handler, for row 2.
        On Error GoTo L0
        Dim CN As Integer = Me.Cbox_P2.SelectedIndex
        Dim JG As Integer

        If CN < 0 Then
            Exit Sub
        End If

        Dim TMPformt As String = MakeFormatPattern(XlsSettings.桁数)
        JG = ReQ_CBox_JG(2, Me.Dsp_Dt_Index)

        If JG = -9 Then
            Exit Sub
        End If

        Me.H_GetPoi(JG)(0).ctrl0 = CN
        Me.Cbox_P2.Text = Me.H_GetPoi(JG)(CN).sten
        Me.LB_P2_x.Text = Format(Me.H_GetPoi(JG)(CN).x, TMPformt)
        Me.LB_P2_y.Text = Format(Me.H_GetPoi(JG)(CN).y, TMPformt)
        Me.LB_P2_z.Text = Format(Me.H_GetPoi(JG)(CN).z, TMPformt)

        Exit Sub
L0:
        Call Msg_Box(Me.Lb_Msg, "Error Cbox_P2_SelectedIndexChanged(縦断出力)", 1)
    End Sub
    Private Sub Cbox_P3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbox_P3.SelectedIndexChanged
        ' Same as the row 0 handler, for row 3.
        On Error GoTo L0
        Dim CN As Integer = Me.Cbox_P3.SelectedIndex
        Dim JG As Integer

        If CN < 0 Then
            Exit Sub
        End If

        Dim TMPformt As String = MakeFormatPattern(XlsSettings.桁数)

        JG = ReQ_CBox_JG(3, Me.Dsp_Dt_Index)

        If JG = -9 Then
            Exit Sub
        End If

        Me.H_GetPoi(JG)(0).ctrl0 = CN
        Me.Cbox_P3.Text = Me.H_GetPoi(JG)(CN).sten
        Me.LB_P3_x.Text = Format(Me.H_GetPoi(JG)(CN).x, TMPformt)
        Me.LB_P3_y.Text = Format(Me.H_GetPoi(JG)(CN).y, TMPformt)
        Me.LB_P3_z.Text = Format(Me.H_GetPoi(JG)(CN).z, TMPformt)
        Exit Sub
L0:
        Call Msg_Box(Me.Lb_Msg, "Error Cbox_P3_SelectedIndexChanged(縦断出力)", 1)
    End Sub
    '-------------------------------------------------------

    Private Sub 縦断出力_NG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 縦断出力_NG.Click
        ' Undo drops the last picked point. Example: InpStep 6 with points 0 to 4 deletes the
        ' drawing for index 4 and trims H_GetPoi to 0 to 3. The window becomes 0 to 3 and InpStep
        ' becomes 5.
        On Error GoTo L0

        If Me.InpStep = 1 Then
            Exit Sub
        End If
        ' Undo is ignored while waiting for the placement click.
        If Me.JyuSet = 10 Then Exit Sub

        Call cad_get.RemoveAllPointMark()

        Call L_Del_HGP(Me.cddoc, Me.H_GetPoi, Me.InpStep - 2)
        ' With one point, GetItm is -1, so the list is reset to a single empty slot, as after
        ' Jyu_Form_Clear(10).
        Dim GetItm As Integer = Me.InpStep - 3
        If GetItm < 0 Then
            GetItm = 0
            ReDim Me.H_GetPoi(0)
            Dim GPP(0) As 初期設定.Point3D
            Me.H_GetPoi(0) = GPP
            Call XYZ_Clear(Me.H_GetPoi(0), 0)
        Else
            ReDim Preserve Me.H_GetPoi(GetItm)
        End If
        With Me
            ' Keeps a four-row window ending at the new last point. Example: GetItm 5 shows
            ' indices 2 to 5.
            If GetItm < 4 Then
                .Dsp_Dt_Index(0) = 0
            Else
                .Dsp_Dt_Index(0) = GetItm - 3
            End If
            .Dsp_Dt_Index(1) = GetItm
        End With

        ' -10 clears only the display; Dsp_FmDt_Fresh refills the rows that end at GetItm.
        Call Jyu_Form_Clear(-10)
        Call Dsp_FmDt_Fresh(Me, Me.H_GetPoi, GetItm)
        Me.P_IpStp = Me.InpStep
        Me.InpStep = Me.InpStep - 1

        Call VS_Bar_Ctrl(Me.VSBar, Me.Dsp_Dt_Index)
        Me.ScBarVal = Me.VSBar.Value
        Exit Sub
L0:
        Call Msg_Box(Me.Lb_Msg, "Error 縦断出力_NG_Click(縦断出力)", 1)
    End Sub
    Private Sub VSBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VSBar.Scroll
        On Error GoTo L0

        ' Moving up shifts the window down by one, or on a jump starts it at the bar value. Moving
        ' down happens only when the window is full and not at the end. Example: len 10, window 2
        ' to 5, bar jumps to 8; 8 + 3 ≥ 10, so the window becomes 6 to 9.
        Dim len As Integer = Me.H_GetPoi.Length
        If Me.ScBarVal = Me.VSBar.Value Then
            Exit Sub
        End If

        If Me.ScBarVal > Me.VSBar.Value Then
            If Me.Dsp_Dt_Index(0) > 0 Then
                If Me.ScBarVal - Me.VSBar.Value > 1 Then
                    Me.Dsp_Dt_Index(0) = Me.VSBar.Value
                    Me.Dsp_Dt_Index(1) = Me.Dsp_Dt_Index(0) + 3
                Else
                    Me.Dsp_Dt_Index(0) = Me.Dsp_Dt_Index(0) - 1
                    Me.Dsp_Dt_Index(1) = Me.Dsp_Dt_Index(1) - 1
                End If
            End If
        Else
            If Me.Dsp_Dt_Index(1) < len - 1 AndAlso Me.Dsp_Dt_Index(1) - Me.Dsp_Dt_Index(0) = 3 Then
                If Me.ScBarVal - Me.VSBar.Value < -1 Then
                    If Me.VSBar.Value + 3 < len Then
                        Me.Dsp_Dt_Index(0) = Me.VSBar.Value
                        Me.Dsp_Dt_Index(1) = Me.Dsp_Dt_Index(0) + 3
                    Else
                        Me.Dsp_Dt_Index(1) = len - 1
                        Me.Dsp_Dt_Index(0) = Me.Dsp_Dt_Index(1) - 3
                    End If
                Else
                    Me.Dsp_Dt_Index(0) = Me.Dsp_Dt_Index(0) + 1
                    Me.Dsp_Dt_Index(1) = Me.Dsp_Dt_Index(1) + 1
                End If
            End If
        End If

        ' ScBarVal follows the bar even when the window did not move.
        Me.ScBarVal = Me.VSBar.Value
        Call Dsp_FmDt_Fresh(Me, Me.H_GetPoi, Me.Dsp_Dt_Index(1))

        Exit Sub
L0:
        Call Msg_Box(Me.Lb_Msg, "Error VSBar_Scroll(縦断出力)", 1)
    End Sub
    Private Sub M_Jyu_Wrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Jyu_Wrt.Click
        On Error GoTo L0
        Dim chk As Boolean
        ' Arming placement needs an open CAD document and at least two points.
        If 初期設定.runapp.cddoc = -9 Then
            Exit Sub
        End If

        Me.cad_get.RemoveAllPointMark()

        If Me.H_GetPoi.Length <= 1 Then
            Exit Sub
        End If

        ' With CB_KLine checked, the points go into a CAD group through Add_Group; otherwise their
        ' drawn lines are deleted.
        If Me.CB_KLine.Checked Then
            chk = Add_Group(Me.cddoc, Me.H_GetPoi)

        Else
            Call L_Del_HGP(Me.cddoc, Me.H_GetPoi, -9)
        End If

        If Me.H_GetPoi.Length > 1 Then
            ' From now on, the next snapped click in LButtonDown places the output instead of
            ' adding a point.
            JyuSet = 10
            SetedFlg = False
            Me.Lb_mmsg.Text = "配置点をクリックして下さい。"
            Me.Lb_mmsg.BackColor = Drawing.Color.FromArgb(255, 115, 250, 120)

        End If

        Exit Sub
L0:
        Call Msg_Box(Me.Lb_Msg, "Error M_Jyu_Wrt(縦断出力)", 1)
    End Sub

    Private Sub M_Xls_Wrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Xls_Wrt.Click
        On Error GoTo L1

        Dim BeIndex As Integer
        Dim IndexName As String
        Dim xlsheet As Excel.Worksheet
        Dim XLINDEXNME As String

        Public_Timer_Msg.Label = Me.Lb_Msg
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)

        If CheckLineState(DeleTimerON, DeleTimerOFF, Me.xlapp) = -9 Then
            Call Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)

            Me.M_Jyu_End.Enabled = False
            Me.M_Xls_Wrt.Enabled = False
            Me.CAD設定.Enabled = False
            Exit Sub
        End If

        ' Writing needs at least two points. The active sheet's name is saved first, so it can be
        ' selected again afterwards.
        If Me.H_GetPoi.Length > 1 Then
            BeIndex = XL_sheet_mvchk(Me.xlapp)
            xlsheet = Me.xlapp.ActiveSheet()
            XLINDEXNME = xlsheet.Name
            Marshal.ReleaseComObject(xlsheet)
            ' IntStep on the main form stays -100 while the output is written and becomes 100
            ' after success.
            Me.M_form.IntStep = -100

            Call Out_J_Xls_Sheet(Me.xlapp, Me.H_GetPoi)

            xlsheet = Me.xlapp.ActiveSheet()
            ' The sheet active after Out_J_Xls_Sheet is taken as the output sheet, and its name
            ' appears in the message.
            IndexName = xlsheet.Name
            Marshal.ReleaseComObject(xlsheet)

            Public_Timer_Msg.Label = Me.Lb_Msg
            If XLS_idx_add(DeleTimerON, DeleTimerOFF, Me.xlapp) = -9 Then
                GoTo L1
            End If

            Dim xlsheets As Excel.Sheets = Me.xlapp.Sheets()
            ' The saved data sheet is selected again by name, so further picks read from it.
            xlsheets(XLINDEXNME).select()

            Marshal.ReleaseComObject(xlsheets)

            Me.M_form.IntStep = 100
            Call Msg_Box(Me.Lb_Msg, "計算ﾃﾞｰﾀを " & IndexName & " に出力しました。", 0)
        End If
        Exit Sub
L1:
        Call Msg_Box(Me.Lb_Msg, "Error M_Xls_Wrt_Click(縦断出力)" & JmpErrMsg.ErrMsg, 1)
    End Sub
#End Region
    Private Sub Menu_Ctrl()
        With Me
            ' Menu checks are synced from 初期設定.CadParameters each time the menu opens. Values
            ' outside the listed cases leave the checks as they are.
            Select Case 初期設定.CadParameters.測点描画
                Case -10
                    .M_C_ZON.Checked = False
                    .M_C_ZOF.Checked = False
                    .M_C_OFF.Checked = True
                Case -15
                    .M_C_ZOF.Checked = True
                    .M_C_ZON.Checked = False
                    .M_C_OFF.Checked = False
                Case 15
                    .M_C_ZOF.Checked = False
                    .M_C_ZON.Checked = True
                    .M_C_OFF.Checked = False
            End Select

            ' Any 線描画 value other than -10 shows line drawing as on.
            If 初期設定.CadParameters.線描画 = -10 Then
                .M_L_ON.Checked = False
                .M_L_OFF.Checked = True
            Else
                .M_L_ON.Checked = True
                .M_L_OFF.Checked = False
            End If

            Select Case 初期設定.CadParameters.文字角
                Case 0
                    .M_DSP_0.Checked = True
                    .M_DSP_45.Checked = False
                    .M_DSP_90.Checked = False
                Case 45
                    .M_DSP_0.Checked = False
                    .M_DSP_45.Checked = True
                    .M_DSP_90.Checked = False
                Case 90
                    .M_DSP_0.Checked = False
                    .M_DSP_45.Checked = False
                    .M_DSP_90.Checked = True
            End Select

        End With
    End Sub
    Private Sub CAD設定_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles CAD設定.Popup
        Call Menu_Ctrl()
    End Sub
    Private Sub M_L_ON_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_L_ON.Click
        ' Each menu handler sets its own check and writes the value to 初期設定.CadParameters, where
        ' Menu_Ctrl reads it back.
        Me.M_L_ON.Checked = True
        Me.M_L_OFF.Checked = False
        初期設定.CadParameters.線描画 = 10
    End Sub
    Private Sub M_L_OFF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_L_OFF.Click
        Me.M_L_ON.Checked = False
        Me.M_L_OFF.Checked = True
        初期設定.CadParameters.線描画 = -10
    End Sub


    Private Sub M_C_ZOF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_C_ZOF.Click
        Me.M_C_ZOF.Checked = True
        Me.M_C_ZON.Checked = False
        Me.M_C_OFF.Checked = False
        初期設定.CadParameters.測点描画 = -15
    End Sub
    Private Sub M_C_ZON_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_C_ZON.Click
        Me.M_C_ZOF.Checked = False
        Me.M_C_ZON.Checked = True
        Me.M_C_OFF.Checked = False
        初期設定.CadParameters.測点描画 = 15
    End Sub
    Private Sub M_C_OFF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_C_OFF.Click
        Me.M_C_ZON.Checked = False
        Me.M_C_ZOF.Checked = False
        Me.M_C_OFF.Checked = True
        初期設定.CadParameters.測点描画 = -10
    End Sub

    Private Sub M_Dsp_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_DSP_0.Click
        Me.M_DSP_0.Checked = True
        Me.M_DSP_45.Checked = False
        Me.M_DSP_90.Checked = False
        初期設定.CadParameters.文字角 = 0
    End Sub
    Private Sub M_Dsp_45_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_DSP_45.Click
        Me.M_DSP_0.Checked = False
        Me.M_DSP_45.Checked = True
        Me.M_DSP_90.Checked = False
        初期設定.CadParameters.文字角 = 45
    End Sub
    Private Sub M_Dsp_90_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_DSP_90.Click
        Me.M_DSP_0.Checked = False
        Me.M_DSP_45.Checked = False
        Me.M_DSP_90.Checked = True
        初期設定.CadParameters.文字角 = 90
    End Sub
    Friend Sub Lb_Msg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        ' A left click dismisses the message, but not while xlHld is -100 or a timer message is
        ' running. It enables the menus again after an error or the prompt.
        If 初期設定.runapp.xlHld = -100 Then
            Exit Sub
        End If

        If 初期設定.Public_Timer_Msg.Msg <> "" Then
            Exit Sub
        End If

        Me.Lb_Msg.Visible = False
        If Me.M_Jyu_End.Enabled = False Then
            Me.M_Jyu_End.Enabled = True
            Me.M_Xls_Wrt.Enabled = True
            Me.CAD設定.Enabled = True
        End If

        ' With the discard prompt pending, this click confirms it. EndFlg -100 makes
        ' M_Jyu_End_Click skip the prompt and end.
        If Me.EndFlg = 9 Then
            Me.EndFlg = -100
            Call M_Jyu_End_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub Lb_Msg_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Lb_Msg.MouseDown
        ' A right click cancels the prompt. All four menus come back, and EndFlg -9 makes the next
        ' end request prompt again.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.Lb_Msg.Visible = False
            Me.M_Jyu_Wrt.Enabled = True
            Me.M_Jyu_End.Enabled = True
            Me.CAD設定.Enabled = True
            Me.M_Xls_Wrt.Enabled = True
            Me.EndFlg = -9
        End If
    End Sub
End Class
