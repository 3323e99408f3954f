' Lets the user pick a base point and a target point in a ZwDrawCAD drawing, work out the target's
' elevation from distance, gradient or height difference, and write the result into the active
' Excel data sheet. CAD mouse events are raised on the tool's side and marshalled onto the form
' thread with Invoke. A double-click fills the base-point candidates into H_GetPoi(0), and a
' single click fills the target candidates into H_GetPoi(1). The combo and text handlers then read
' and rewrite those arrays. Key_EnableCtrl holds the seven-flag button and field state that each
' Enter key restores after a GotFocus handler has narrowed it. The two import buttons write
' ChangedData to the sheet, bracketing the write with M_form.IntStep set to -100 and then 100.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

Public Class OnePointCoordinateForm
	Inherits CommonForm
    ''' <summary>
    ''' Each member is a position in the comma-separated flag string read by Enable_Ctrl, so the
    ''' order of this enum must match the order of flags in every literal passed there.
    ''' </summary>
    Enum KeyNo
        上取込み = 0
        新取込み = 1
        Cb_求点 = 2
        ToZ = 3
        Tb_距離 = 4
        Tb_勾配 = 5
        Tb_比高 = 6
    End Enum

    ''' <summary>
    ''' The CAD tool whose LButtonDown, LButtonDblck and DisConnect events drive point picking; it
    ''' is connected on Activated and set to Nothing on cancel.
    ''' </summary>
    Friend WithEvents cad_get As ZwDrawCAD.Tool

    Friend M_form As IxleVan.fm_main
    Friend Z1xlapp As Excel.Application
	Friend Z1cddoc As ZwDrawCAD.Document
	''' <summary>
	''' Two jagged slots sized in Load: index 0 holds the base-point candidates shown in Cb_基点, and
	''' index 1 holds the target candidates shown in Cb_求点, so combo indexes map directly onto these
	''' arrays.
	''' </summary>
	Friend H_GetPoi()() As Point3D
	''' <summary>
	''' The point last read from the clicked CAD position, later replaced by the record built for
	''' writing to the sheet by the import buttons.
	''' </summary>
	Friend ChangedData As spacsv
    Friend Select_ID_求点 As Integer
    ''' <summary>
    ''' Copy of ToZTextBox taken when it gains focus, restored if the typed z cannot be parsed.
    ''' </summary>
    Friend ZBack As String
    ''' <summary>
    ''' Sheet row for a new point, taken as the index count plus 2 and advanced after each
    ''' successful new import.
    ''' </summary>
    Friend SetLineNo As Integer
    Friend shtName As String
    ''' <summary>
    ''' Flag state to return to after a field's GotFocus handler has reduced the enabled controls to
    ''' that field alone; for example "1,0,1,1,1,1,1" enables overwrite but not new import.
    ''' </summary>
    Friend Key_EnableCtrl As String
    Friend CadConnected As Boolean = False
    ''' <summary>
    ''' Base points may only be chosen from the list, but the target combo allows typing so that a
    ''' new station name can be entered. All controls start disabled until a point is picked, and
    ''' H_GetPoi gets its two slots here before any click handler stores into it.
    ''' </summary>
    Private Sub _１点から座標計算_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo Err_proc
        With Me
            .Cb_基点.DropDownStyle = ComboBoxStyle.DropDownList
            .Cb_求点.DropDownStyle = ComboBoxStyle.DropDown
            .Tb_勾配.Text = "0"

            '初期化
            Select_ID_求点 = 0
            shtName = ""
            'フォーカスセット
            .Bt_中止.Focus()
            'アクティブにする
            .Bt_新取込み.BringToFront()
            .Bt_上取込み.BringToFront()
            .Bt_中止.BringToFront()

            ' ﾒｯｾｰｼﾞﾗﾍﾞﾙのクリア
            .Lb_Msg.Visible = False

            Key_EnableCtrl = "0,0,0,0,0,0,0"
            Call Enable_Ctrl(Key_EnableCtrl)
            ReDim .H_GetPoi(1)

        End With
        Call Fm_Color_Ctl(Me)
    Exit Sub
Err_proc:
        Call Msg_Box(Me.Lb_Msg, "Error _１点から座標計算_Load(１点から座標計算)", 1)
    End Sub

    '----フォームクリア----'

    Private Sub Form_Clear()

        With Me
            .Cb_基点.Text = ""
            .Cb_基点.Items.Clear()
            .Cb_求点.Text = ""
            .Cb_求点.Items.Clear()
            .ToXLabel.Text = ""
            .ToYLabel.Text = ""
            .ToZTextBox.Text = ""
            .Tb_距離.Text = ""
            .Tb_勾配.Text = "0"
            .Tb_比高.Text = ""
        End With

    End Sub

	''' <summary>
	''' Cleans up the CAD session and hands control back to the main form. An error during the CAD
	''' cleanup shows a message and then falls through to the same hand-back, so the main form is
	''' shown in every case.
	''' </summary>
	Private Sub Bt_中止_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_中止.Click
        On Error GoTo Err_proc
        Me.cad_get.RemoveAllPointMark()
        Me.CadConnected = False
        Me.cad_get.DisConnect()
        Me.cad_get = Nothing
        GoTo SkipErrMsg
Err_proc:
        Call Msg_Box(Me.Lb_Msg, "Error Bt_中止_Click(１点から座標計算)", 1)
SkipErrMsg:
        M_form.Visible = True
        M_form.Activate()
    End Sub

    ''' <summary>
    ''' On each activation the form checks the shared run state. A -100 hold returns at once, and a
    ''' -9 on any CAD or Excel flag drops the CAD link and returns to the main form. Otherwise it
    ''' keeps the form on top, connects the CAD tool once, and brings the window to the foreground
    ''' by looking it up through its caption.
    ''' </summary>
    Private Sub _１点から座標計算_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        On Error GoTo Err_proc

        'プロセス維持のため再トラップの解除
        If runapp.xlHld = -100 Then
            Exit Sub
        End If

        If runapp.cdapp = -9 Or runapp.cddoc = -9 Or runapp.xldoc = -9 Or runapp.xlapp = -9 Then
            If Me.CadConnected = True Then
                Me.CadConnected = False
                Me.cad_get.DisConnect()
                Me.cad_get = Nothing
            End If
            M_form.Visible = True
            M_form.Activate()
            Exit Sub
        End If

        With Me
            '常に前面に表示/Falseに設定すれば常に背面に表示／
            If .TopMost = False Then
                .TopMost = True
            End If

            If Me.CadConnected = False Then
                Me.CadConnected = Me.cad_get.Connect()
            End If

        End With

        Dim vCaption As String
        Dim vHwnd As Long
        Dim vRtnCd As Long

        vCaption = Me.Text
        vHwnd = FindWindow(vbNullString, vCaption)
        vRtnCd = SetForegroundWindow(vHwnd)

    Exit Sub
Err_proc:
        Call Msg_Box(Me.Lb_Msg, "Error _１点から座標計算_Activated", 1)
    End Sub
    ''' <summary>
    ''' Ignores repeat notices once the link is already marked down. Otherwise it passes the view
    ''' and the current caption to DisConnect on the form thread, then clears the flag.
    ''' </summary>
    Private Sub cad_get_DisConnect(ByVal vw As ZwDrawCAD.View) Handles cad_get.DisConnect
		Dim TL As String
		If Me.CadConnected = False Then Exit Sub
		TL = Me.Text
		Me.Invoke(New Dele_DisConnect(AddressOf DisConnect), New Object() {vw, TL})
        Me.CadConnected = False
	End Sub

    ''' <summary>
    ''' A double-click on the non-client area (title bar) is first processed normally. The form then
    ''' drops TopMost and passes its own window handle, found by caption, to CloseWindow; all other
    ''' messages go straight to the base class.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        Const WM_NCLBUTTONDBLCLK As Integer = &HA3

        Select Case m.Msg
            Case WM_NCLBUTTONDBLCLK
                MyBase.WndProc(m)
                Dim Capt As String
                Dim HWND As Long
                Capt = Me.Text
                HWND = FindWindow(vbNullString, Capt)
                Me.TopMost = False
                CloseWindow(HWND)

            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

    ''' <summary>
    ''' Closing the form runs the same cleanup as the cancel button, so the CAD link is released and
    ''' the main form is shown again.
    ''' </summary>
    Private Sub Ctl_Box_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Me.Bt_中止_Click(Nothing, Nothing)
    End Sub

	''' <summary>
	''' Handles a single click, which picks the target point. It needs a base point already chosen
	''' and a data sheet active. The snapped position is converted to sheet data and back, so the
	''' cross mark lands on the converted position. Matching sheet points are then looked up by
	''' position.
	''' </summary>
	Private Sub LButtonDown(ByVal vw As ZwDrawCAD.View, ByVal DownPoint As ZwDrawCAD.DPoint)
        On Error GoTo Err_proc
        Public_Timer_Msg.Label = Lb_Msg
		DeleTimerON = AddressOf Idx_Make_Timer_ON
		DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
        ' A -9 from the line-state check stops the pick and shows the reason held in JmpErrMsg.
        If CheckLineState(DeleTimerON, DeleTimerOFF, Z1xlapp) = -9 Then
            Call Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            Exit Sub
        End If

		Dim ID As Integer
		Dim Bf_000 As String
		Dim Tmp_Data_xyz_2() As Point3D

		'----データーシートであるか-----
		If XLIdx(Z1xlapp.ActiveSheet.index).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。", 0)
			Exit Sub
		End If

		'----基点の入力があるか-----
		If Me.Cb_基点.Text = "" Then Exit Sub
		Me.cad_get.RemoveAllPointMark()

		'----スナップの実行-----
		If vw.Document.Snap.Snapping(DownPoint, vw) = True Then

            ID = Get_ActId(Z1xlapp)
            ChangedData = cdget_xldat(DownPoint, ID)
            DownPoint = DPoint_CVT(ChangedData, ID)
            '----マークの表示-----
            Me.cad_get.AddPointMark(ZwDrawCAD.ZwPointMarkType.zwPointMarkCross, DownPoint, Z1cddoc)
            '----小数位を求める-----
            Bf_000 = MakeFormatPattern(XlsSettings.桁数)

            '----求点の取得-----
            With Me
                Public_Timer_Msg.Label = Lb_Msg
                '-基点と求点の取得-'
                If xls_sten_get(DeleTimerON, DeleTimerOFF, .Z1xlapp, .ChangedData, Tmp_Data_xyz) = 9 Then

                    ReDim Tmp_Data_xyz_2(UBound(Tmp_Data_xyz) + 1)
                    Tmp_Data_xyz_2(0) = ToPoint3D(ChangedData)
                    Copy_Matrix(Tmp_Data_xyz_2, 1, Tmp_Data_xyz)
                    Call Dsp_Fm_Dt_ZTx(Tmp_Data_xyz_2, .Cb_求点, .ToXLabel, .ToYLabel, .ToZTextBox, Bf_000)

                    Me.H_GetPoi(1) = Tmp_Data_xyz_2
                    Key_EnableCtrl = "1,0,1,1,1,1,1"
                    .Cb_求点.SelectedIndex = 0
                ElseIf JmpErrMsg.ErrNo = -100 Then
                    ReDim Tmp_Data_xyz(0)
                    With Tmp_Data_xyz(0)
                        .sten = ""
                        .x = ChangedData.x
                        .y = ChangedData.y
                        .z = 0
                    End With
                    Call Dsp_Fm_Dt_ZTx(Tmp_Data_xyz, .Cb_求点, .ToXLabel, .ToYLabel, .ToZTextBox, Bf_000)

                    Me.H_GetPoi(1) = Tmp_Data_xyz
                    Key_EnableCtrl = "0,0,1,1,1,1,1"
                    .Cb_求点.SelectedIndex = 0
                    Me.Cb_求点.Select()
                Else
                    ' Any other lookup result goes to the error handler, which prefers the message
                    ' left in JmpErrMsg.
                    GoTo Err_proc
                End If
            End With

            Call Form_Activate_Timer("_１点から座標計算", ActTime)

        End If

        Exit Sub
Err_proc:
        If JmpErrMsg.ErrMsg = "" Then
            Call Msg_Box(Lb_Msg, "Error cad_get_LButtonDown(１点から座標計算)", 1)
        Else
            Call Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        End If

    End Sub
	Private Sub cad_get_LButtonDown(ByVal vw As ZwDrawCAD.View, ByVal DownPoint As ZwDrawCAD.DPoint) Handles cad_get.LButtonDown
		Me.Invoke(New Dele_LButtonDown(AddressOf LButtonDown), New Object() {vw, DownPoint})
	End Sub

	''' <summary>
	''' Handles a double-click, which picks the base point. The data-sheet check runs before the
	''' error handler is installed. Unlike a single click, the mark is placed at the snapped
	''' position without conversion.
	''' </summary>
	Private Sub LButtonDblck(ByVal vw As ZwDrawCAD.View, ByVal DownPoint As ZwDrawCAD.DPoint)
		Dim ID As Integer
		Dim Bf_000 As String

		If XLIdx(Z1xlapp.ActiveSheet.index).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。", 0)
			Exit Sub
		End If

        On Error GoTo Err_proc

		'----マーク削除----'
		Me.cad_get.RemoveAllPointMark()
		'----スナップの実行----'
		If vw.Document.Snap.Snapping(DownPoint, vw) = True Then
			'----マークの表示----'
			Me.cad_get.AddPointMark(ZwDrawCAD.ZwPointMarkType.zwPointMarkCross, DownPoint, Z1cddoc)
            ID = Get_ActId(Z1xlapp)
            ChangedData = cdget_xldat(DownPoint, ID)
			'----小数位を求める----'
            Bf_000 = MakeFormatPattern(XlsSettings.桁数)
            With Me
                Public_Timer_Msg.Label = Lb_Msg
                DeleTimerON = AddressOf Idx_Make_Timer_ON
                DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
                '----基点の取得----'
                If xls_sten_get(DeleTimerON, DeleTimerOFF, .Z1xlapp, .ChangedData, Tmp_Data_xyz) = 9 Then
                    Call Form_Clear()
                    Key_EnableCtrl = "0,0,0,0,0,0,0"
                    Call Enable_Ctrl(Key_EnableCtrl)
                    '----基点の表示----'
                    Call Dsp_Fm_Data(Tmp_Data_xyz, .Cb_基点, .FromXLabel, .FromYLabel, .FromZLabel, Bf_000, True, 0)
                    Me.H_GetPoi(0) = Tmp_Data_xyz
                    .Cb_基点.SelectedIndex = 0
                ElseIf JmpErrMsg.ErrNo = -100 Then
                    GoTo ExitSub
                Else
                    GoTo Err_proc
                End If
ExitSub:
            End With
        End If

        Exit Sub
Err_proc:
        If JmpErrMsg.ErrMsg = "" Then
            Call Msg_Box(Lb_Msg, "Error cad_get_LButtonDblck(１点から座標計算)", 1)
        Else
            Call Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        End If
	End Sub
	''' <summary>
	''' Reuses the LButtonDown delegate type, since both events carry the same view and point
	''' arguments.
	''' </summary>
	Private Sub cad_get_LButtonDblck(ByVal vw As ZwDrawCAD.View, ByVal DownPoint As ZwDrawCAD.DPoint) Handles cad_get.LButtonDblck
		Me.Invoke(New Dele_LButtonDown(AddressOf LButtonDblck), New Object() {vw, DownPoint})
	End Sub

	''' <summary>
	''' Shows the chosen base candidate. When a target is also shown, it recomputes the distance,
	''' gradient and height difference against the selected target.
	''' </summary>
	Private Sub Cb_基点_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cb_基点.SelectedIndexChanged
        On Error GoTo Err_proc
        Dim tmpint As Integer = 0, Fm_ID As Integer, To_ID As Integer
        Fm_ID = Cb_基点.SelectedIndex
        To_ID = Cb_求点.SelectedIndex
        If Fm_ID < 0 Then Exit Sub

        Dim Bf_000 As String
        '----小数位を求める----'
		Bf_000 = MakeFormatPattern(XlsSettings.桁数)
        With Me

            '----基点の表示----'
            .Cb_基点.Text = .H_GetPoi(0)(Fm_ID).sten
            .FromXLabel.Text = Format(.H_GetPoi(0)(Fm_ID).x, Bf_000)
            .FromYLabel.Text = Format(.H_GetPoi(0)(Fm_ID).y, Bf_000)
            .FromZLabel.Text = Format(.H_GetPoi(0)(Fm_ID).z, Bf_000)
            ' tmpint records progress for the error handler. A failure after the base labels are
            ' filled but before the distance step exits silently; failures at stage 0 or 2 show a
            ' message.
            tmpint = 1
            If (.FromXLabel.Text = "") Or (.ToXLabel.Text = "") Then Exit Sub

            tmpint = 2
            '----距離の表示----'
            Dim DistAns As Double
            DistAns = cal_lng(.H_GetPoi(0)(Fm_ID), .H_GetPoi(1)(To_ID), False)
            .Tb_距離.Text = Format(DistAns, Bf_000)
            '----勾配,高差----'
            Call ZH_Calc_Jmp(.H_GetPoi(0)(Fm_ID), .H_GetPoi(1)(To_ID), .Tb_距離, .Tb_勾配, .Tb_比高)
            .ToZTextBox.Text = Format(.H_GetPoi(1)(To_ID).z, Bf_000)


        End With
        Exit Sub
Err_proc:
        Select Case tmpint
            Case 0
            Case 1
                Exit Sub
            Case 2
        End Select
        Call Msg_Box(Me.Lb_Msg, "Error Cb_基点_SelectedIndexChanged(１点から座標計算)", 1)
    End Sub

	''' <summary>
	''' Shows the chosen target candidate and recomputes the results. It then decides which import
	''' button to offer: slot 0 is the clicked point, any other slot is an existing sheet point.
	''' </summary>
	Private Sub Cb_求点_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_求点.SelectedIndexChanged
        On Error GoTo Err_proc

        Dim FmID As Integer, ToID As Integer
        ToID = Cb_求点.SelectedIndex
        If ToID < 0 Then Exit Sub
        FmID = Cb_基点.SelectedIndex

        If Cb_求点.Text = "" Then
            Key_EnableCtrl = "0,0,1,1,1,1,1"
        End If

		' Select_ID_求点 is only stored here; none of this form's code reads it.
		Me.Select_ID_求点 = ToID

        Dim Bf_000 As String
		Dim distans As Double
		Dim Chkint As Integer
		'----小数位を求める----'
		Bf_000 = MakeFormatPattern(XlsSettings.桁数)
		With Me
			'----求点の表示----'
            .Cb_求点.Text = .H_GetPoi(1)(ToID).sten
            .ToXLabel.Text = Format(.H_GetPoi(1)(ToID).x, Bf_000)
            .ToYLabel.Text = Format(.H_GetPoi(1)(ToID).y, Bf_000)
            .ToZTextBox.Text = Format(.H_GetPoi(1)(ToID).z, Bf_000)
			'----距離の表示----'
            If (.FromXLabel.Text = "") Or (.ToXLabel.Text = "") Then Exit Sub

			' Distance is measured again only for slot 0. For other slots the existing distance
			' text is kept and used below.
			If FmID >= 0 And ToID = 0 Then
                distans = cal_lng(.H_GetPoi(0)(FmID), .H_GetPoi(1)(ToID), False)
                .Tb_距離.Text = Format(distans, Bf_000)
                '----勾配,高差----'
                Call ZH_Calc_Jmp(.H_GetPoi(0)(FmID), .H_GetPoi(1)(ToID), .Tb_距離, .Tb_勾配, .Tb_比高)
                .ToZTextBox.Text = Format(.H_GetPoi(1)(ToID).z, Bf_000)
            End If

            ' Gradient is a percentage of rise over the distance in Tb_距離. For example, base z 10,
            ' target z 11 and distance 50 give 2. If that text is not a number, Double.Parse
            ' raises into the error handler.
            .Tb_勾配.Text = Format((.H_GetPoi(1)(ToID).z - .H_GetPoi(0)(FmID).z) / Double.Parse(.Tb_距離.Text) * 100, Bf_000)
            .Tb_比高.Text = Format(.H_GetPoi(1)(ToID).z - .H_GetPoi(0)(FmID).z, Bf_000)

            If .Cb_求点.Text <> "" Then

                If ToID = 0 Then

                    '----同一測点があるかチェックする----'
                    Chkint = Same_Sten_Chk(.Z1xlapp, .Cb_求点.Text)
                    If Chkint = -9 Then
                        Key_EnableCtrl = "1,0,1,1,1,1,1"
                        Call Enable_Ctrl(Key_EnableCtrl)
                        .Bt_上取込み.Select()
                    Else
                        Key_EnableCtrl = "0,1,1,1,1,1,1"
                        Call Enable_Ctrl(Key_EnableCtrl)
                        .Bt_新取込み.Focus()
                    End If

                Else
                    Key_EnableCtrl = "1,0,1,1,1,1,1"
                    Call Enable_Ctrl(Key_EnableCtrl)
                    .Bt_上取込み.Select()
                End If
            Else
                Key_EnableCtrl = "0,0,1,1,1,1,1"
                Call Enable_Ctrl(Key_EnableCtrl)
                .Select()
            End If
        End With
        Exit Sub
Err_proc:
        Call Msg_Box(Me.Lb_Msg, "Error Cb_求点_SelectedIndexChanged(１点から座標計算)", 1)
    End Sub


    ''' <summary>
    ''' On Enter, it takes the gradient as a percentage and derives the target z from the base z and
    ''' the distance, storing it in H_GetPoi(1). For example, base z 10, gradient 2 and distance 50
    ''' give z 11 and a height difference of 1.
    ''' </summary>
    Private Sub Tb_勾配_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_勾配.KeyPress

        On Error GoTo Err_proc

        Dim Chk_No As Integer

        If e.KeyChar = vbCr Then

			'----ｺﾝﾄﾛｰﾙを前のステータスにする----'
			Call Enable_Ctrl(Key_EnableCtrl)
			e.Handled = True

            Dim Tb_勾配_Double As Double
            Dim Fm_ID As Integer, To_ID As Integer
            Dim Tb_距離_Double As Double
            Dim Bf_000 As String

            ' Chk_No tells the handler which parse failed. Only a bad gradient gets the input
            ' message and a reset to "0"; a bad distance falls to the generic error.
            Chk_No = 1
            Tb_勾配_Double = Double.Parse(Tb_勾配.Text)
            Chk_No = 2

            Fm_ID = Cb_基点.SelectedIndex
			To_ID = Cb_求点.SelectedIndex
            Tb_距離_Double = Double.Parse(Tb_距離.Text)

            Bf_000 = MakeFormatPattern(XlsSettings.桁数)

            Me.ToZTextBox.Text = Format(Me.H_GetPoi(0)(Fm_ID).z + Tb_勾配_Double / 100 * Tb_距離_Double, Bf_000)
            Me.H_GetPoi(1)(To_ID).z = Me.H_GetPoi(0)(Fm_ID).z + Tb_勾配_Double / 100 * Tb_距離_Double
            Me.Tb_比高.Text = Format(Me.H_GetPoi(1)(To_ID).z - Me.H_GetPoi(0)(Fm_ID).z, Bf_000)

            If Bt_新取込み.Enabled = True Then
                Me.Bt_新取込み.Focus()
            Else
                Me.Bt_上取込み.Focus()
            End If
        End If

        Exit Sub
Err_proc:
        Select Case Chk_No
            Case 1
                Call Msg_Box(Me.Lb_Msg, "勾配の入力に誤りがあります。OK?", 0)
                Tb_勾配.Text = "0"
            Case Else
                Call Msg_Box(Me.Lb_Msg, "Error Tb_勾配_KeyPress(１点から座標計算)", 1)
        End Select
    End Sub

    ''' <summary>
    ''' Typing here blanks the gradient on every key. On Enter it adds the height difference to the
    ''' base z to get the target z. The gradient is then recomputed from that rise and Tb_距離; for
    ''' example, a difference of 1 over distance 50 shows 2.
    ''' </summary>
    Private Sub Tb_比高_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_比高.KeyPress

        On Error GoTo Err_proc

        Dim Chk_No As Integer

		Me.Tb_勾配.Text = ""
        If e.KeyChar = vbCr Then

            '----ｺﾝﾄﾛｰﾙを前のステータスにする----'
            Call Enable_Ctrl(Key_EnableCtrl)
            e.Handled = True

            Dim Tb_距離_Double As Double
            Dim FmID As Integer, ToID As Integer
            Dim Bf_000 As String

            Chk_No = 1
            ' Despite its name, this variable holds the parsed height difference, not a distance.
            Tb_距離_Double = Double.Parse(Tb_比高.Text)
            Chk_No = 2

            FmID = Cb_基点.SelectedIndex
            ToID = Cb_求点.SelectedIndex
            Bf_000 = MakeFormatPattern(XlsSettings.桁数)

            Me.ToZTextBox.Text = Format(Me.H_GetPoi(0)(FmID).z + Tb_距離_Double, Bf_000)
            Me.H_GetPoi(1)(ToID).z = Me.H_GetPoi(0)(FmID).z + Tb_距離_Double
            Me.Tb_勾配.Text = Format((Me.H_GetPoi(1)(ToID).z - Me.H_GetPoi(0)(FmID).z) / Double.Parse(Tb_距離.Text) * 100, Bf_000)

            If Bt_新取込み.Enabled = True Then
                Me.Bt_新取込み.Focus()
            Else
                Me.Bt_上取込み.Focus()
            End If
        End If

        Exit Sub
Err_proc:
        Select Case Chk_No
            Case 1
                Call Msg_Box(Me.Lb_Msg, "比高の入力に誤りがあります。OK?", 0)
                Tb_比高.Text = "0"
            Case Else
                Call Msg_Box(Me.Lb_Msg, "Error Tb_比高_KeyPress(１点から座標計算)", 1)
        End Select
    End Sub
    ''' <summary>
    ''' On Enter, it accepts a typed station name for the clicked point in slot 0. Duplicate names
    ''' are rejected and cleared. A new name replaces both the array entry and the first combo item,
    ''' and enables new import.
    ''' </summary>
    Private Sub Cb_求点_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Cb_求点.KeyPress

        On Error GoTo Err_proc

        Dim Chk_No As Integer

        If e.KeyChar = vbCr Then

            '----ｺﾝﾄﾛｰﾙを前のステータスにする----'
            Call Enable_Ctrl(Key_EnableCtrl)
            e.Handled = True
            Dim Tmp_Sten As String
            Dim rtncd As Integer

            Chk_No = 1
            Tmp_Sten = Cb_求点.Text
            ' An empty name exits without error and leaves the restored control state as is.
            If Tmp_Sten = "" Then GoTo SkipSub
            rtncd = Same_Sten_Chk(Z1xlapp, Tmp_Sten)
            If rtncd = -9 Then
                Call Msg_Box(Me.Lb_Msg, "同一測点名が存在します。OK?", 0)
                Me.Cb_求点.Text = ""
            Else
                Me.H_GetPoi(1)(0).sten = Tmp_Sten
                Me.Cb_求点.Items.RemoveAt(0)
                Me.Cb_求点.Items.Insert(0, Tmp_Sten)
                Key_EnableCtrl = "0,1,1,1,1,1,1"
                Call Enable_Ctrl(Key_EnableCtrl)
                Me.Cb_求点.Text = Tmp_Sten
                Me.Bt_新取込み.Focus()
            End If

            Chk_No = 2
SkipSub:
        End If
        Exit Sub
Err_proc:
        Select Case Chk_No
            Case 1
            Case 2
        End Select
        Call Msg_Box(Me.Lb_Msg, "Error Cb_求点_KeyPress(１点から座標計算)", 1)
    End Sub

    ''' <summary>
    ''' Overwrites an existing sheet row with the selected target after an OK/Cancel confirmation. A
    ''' missing data document or a non-data active sheet stops it before any write.
    ''' </summary>
    Private Sub Bt_上取込み_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_上取込み.Click

        On Error GoTo Err_proc

        If runapp.xldoc = -9 Then
            Call Msg_Box(Me.Lb_Msg, "ｴﾗｰ　ﾃﾞｰﾀｼｰﾄがありません。OK?", 0)
            Exit Sub
        End If

        Dim result As MsgBoxResult
        Dim ActId As Integer

        ActId = Get_ActId(Z1xlapp)
        If XLIdx(ActId).ctrl(1) <> 1 Then
            Call Msg_Box(Me.Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        result = MsgBox("ﾃﾞｰﾀを上書き取込みします。", MsgBoxStyle.OkCancel)
        If result = MsgBoxResult.Cancel Then Exit Sub
        Dim GetP_NO As Integer

        GetP_NO = Me.Cb_求点.SelectedIndex
        ' With nothing selected, the first candidate is used.
        If GetP_NO < 0 Then GetP_NO = 0
        '-ﾃﾞｰﾀｼｰﾄ書き込み-'
        Me.ChangedData = GetXYZ_GetP(Me.H_GetPoi, Me.Cb_求点.Text, 1, Me.ToZTextBox.Text, GetP_NO)
        ' IntStep is held at -100 while the sheet is written and set to 100 afterwards.
        M_form.IntStep = -100

        Public_Timer_Msg.Label = Me.Lb_Msg
        DeleTimerON = AddressOf Idx_Make_Timer_ON
        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF

        Call XLS_data_Set(DeleTimerON, DeleTimerOFF, Me.Z1xlapp, Me.ChangedData)

        M_form.IntStep = 100
        Exit Sub
Err_proc:
        Call Msg_Box(Me.Lb_Msg, "Error Bt_上取込み_Click(１点から座標計算)", 1)
    End Sub
    ''' <summary>
    ''' Appends the target as a new sheet row, then updates the sheet index and marks the station in
    ''' the CAD drawing. It needs a station name in Cb_求点.
    ''' </summary>
    Private Sub Bt_新取込み_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_新取込み.Click

        On Error GoTo Err_proc

        If runapp.xldoc = -9 Then
            Call Msg_Box(Me.Lb_Msg, "ｴﾗｰ　ﾃﾞｰﾀｼｰﾄがありません。OK?", 0)
            Exit Sub
        End If

        Dim ActId As Integer

        ActId = Get_ActId(Z1xlapp)
        If XLIdx(ActId).ctrl(1) <> 1 Then
            Call Msg_Box(Me.Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        If Me.Cb_求点.Text = "" Then
            Call Msg_Box(Me.Lb_Msg, "測点を入力して下さい。OK?", 0)
            Exit Sub
        End If

        Dim wsheet As Excel.Worksheet
        wsheet = Me.Z1xlapp.ActiveSheet
        Me.shtName = wsheet.Name
        ' The worksheet COM reference is released as soon as its name has been read.
        System.Runtime.InteropServices.Marshal.ReleaseComObject(wsheet)

        Me.SetLineNo = XLIdx(ActId).ctrl(0) + 2
        Dim GetP_NO As Integer
        GetP_NO = Me.Cb_求点.SelectedIndex
        If GetP_NO < 0 Then GetP_NO = 0

        '-ﾃﾞｰﾀｼｰﾄの書き込み-'
        Me.ChangedData = GetXYZ_GetP(Me.H_GetPoi, Me.Cb_求点.Text, 1, Me.ToZTextBox.Text, GetP_NO)
        M_form.IntStep = -100

        Call WritePointCells(Me.Z1xlapp, Me.ChangedData, Me.SetLineNo)

        '-ｼｰﾄインデックスの書き込み-'
        If XLS_shtidex_add(ActId, Me.ChangedData, Me.SetLineNo) = -9 Then GoTo Err_proc

        Me.SetLineNo = Me.SetLineNo + 1
        M_form.IntStep = 100

        Me.cad_get.RemoveAllPointMark()
        Call CAD_Wrt_MkStn(Me.Z1cddoc, ActId, Me.ChangedData)
        ' After a new import only overwrite stays enabled, so the same point cannot be appended
        ' twice.
        Key_EnableCtrl = "1,0,1,1,1,1,1"
        Call Enable_Ctrl(Key_EnableCtrl)
        Exit Sub

Err_proc:
        If M_form.IntStep = -100 Then M_form.IntStep = 100
		Call Msg_Box(Me.Lb_Msg, "Error Bt_新取込み_Click(１点から座標計算)" & JmpErrMsg.ErrMsg, 1)

    End Sub

    ''' <summary>
    ''' Typing here blanks the height difference on every key. On Enter it takes the new distance
    ''' with the current gradient to derive the target z and the height difference. For example,
    ''' gradient 2 over distance 50 from base z 10 gives 11.
    ''' </summary>
    Private Sub Tb_距離_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_距離.KeyPress
        On Error GoTo Err_proc

        Dim Chk_No As Integer

        Me.Tb_比高.Text = ""
        If e.KeyChar = vbCr Then

			'----ｺﾝﾄﾛｰﾙを前のステータスにする----'
			Call Enable_Ctrl(Key_EnableCtrl)
			e.Handled = True

            Dim Tb_距離_Double As Double
            Dim Tb_勾配_Double As Double
            Dim To_ID As Integer
            Dim fm_ID As Integer
            Dim Bf_000 As String

            ' Chk_No = 1 covers the parse of the gradient box; the distance parse that follows
            ' falls under Chk_No = 2.
            Chk_No = 1
            Tb_勾配_Double = Double.Parse(Tb_勾配.Text)
            Chk_No = 2

            To_ID = Cb_求点.SelectedIndex
            fm_ID = Cb_基点.SelectedIndex
            Tb_距離_Double = Double.Parse(Tb_距離.Text)

            Bf_000 = MakeFormatPattern(XlsSettings.桁数)

            Me.ToZTextBox.Text = Format(Me.H_GetPoi(0)(Cb_基点.SelectedIndex).z + Tb_勾配_Double / 100 * Tb_距離_Double, Bf_000)
            Me.H_GetPoi(1)(To_ID).z = Me.H_GetPoi(0)(Cb_基点.SelectedIndex).z + Tb_勾配_Double / 100 * Tb_距離_Double
            Me.Tb_比高.Text = Format(Me.H_GetPoi(1)(To_ID).z - Me.H_GetPoi(0)(fm_ID).z, Bf_000)
            If Bt_新取込み.Enabled = True Then
                Me.Bt_新取込み.Focus()
            Else
                Me.Bt_上取込み.Focus()
            End If
        End If

        Exit Sub
Err_proc:
        Select Case Chk_No
            Case 1
                Call Msg_Box(Me.Lb_Msg, "距離の入力に誤りがあります。OK?", 0)
                Tb_勾配.Text = "0"
            Case Else
                Call Msg_Box(Me.Lb_Msg, "Error Tb_距離_KeyPress(１点から座標計算)", 1)
        End Select
    End Sub

    ''' <summary>
    ''' Typing here blanks the height difference and resets the gradient to "0" on every key. On
    ''' Enter the typed z becomes the target z, and the gradient and height difference are
    ''' recomputed against the base z and Tb_距離.
    ''' </summary>
    Private Sub Tb_To_z_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ToZTextBox.KeyPress

        On Error GoTo Err_proc

        Dim Chk_No As Integer

        Me.Tb_比高.Text = ""
        Me.Tb_勾配.Text = "0"
        If e.KeyChar = vbCr Then

            '----ｺﾝﾄﾛｰﾙを前のステータスにする----'
            Call Enable_Ctrl(Key_EnableCtrl)
            e.Handled = True

            Dim Tb_To_z_Double As Double
            Dim FmID As Integer, ToID As Integer
            Dim Bf_000 As String

            Chk_No = 1
            Tb_To_z_Double = Double.Parse(ToZTextBox.Text)
            Chk_No = 2

            FmID = Cb_基点.SelectedIndex
            ToID = Cb_求点.SelectedIndex
            Bf_000 = MakeFormatPattern(XlsSettings.桁数)

            Me.ToZTextBox.Text = Format(Tb_To_z_Double, Bf_000)
            Me.H_GetPoi(1)(ToID).z = Tb_To_z_Double
            Me.Tb_勾配.Text = Format((Me.H_GetPoi(1)(ToID).z - Me.H_GetPoi(0)(FmID).z) / Double.Parse(Tb_距離.Text) * 100, Bf_000)
            Me.Tb_比高.Text = Format(Me.H_GetPoi(1)(ToID).z - Me.H_GetPoi(0)(FmID).z, Bf_000)
            If Bt_新取込み.Enabled = True Then
                Me.Bt_新取込み.Focus()
            Else
                Me.Bt_上取込み.Focus()
            End If
        End If

        Exit Sub
Err_proc:
        Select Case Chk_No
            Case 1
                Call Msg_Box(Me.Lb_Msg, "zの入力に誤りがあります。OK?", 0)
                ' A bad z puts back the value saved when the box gained focus.
                ToZTextBox.Text = ZBack
            Case Else
                Call Msg_Box(Me.Lb_Msg, "Error Tb_To_z_KeyPress(１点から座標計算)", 1)
        End Select

    End Sub
    ''' <summary>
    ''' Sets the seven controls from a comma-separated flag string in KeyNo order. "0" disables a
    ''' control and any other value enables it. A string with fewer than seven entries makes the
    ''' indexing fail into the error message.
    ''' </summary>
    Private Sub Enable_Ctrl(ByVal ONFF As String)

        On Error GoTo Err_proc

        Dim Str_data() As String

        Str_data = ONFF.Split(","c)

        '−各コントロールのON,OFFを設定-'
        If Str_data(KeyNo.上取込み) = "0" Then
            Me.Bt_上取込み.Enabled = False
        Else
            Me.Bt_上取込み.Enabled = True
        End If
        If Str_data(KeyNo.新取込み) = "0" Then
            Me.Bt_新取込み.Enabled = False
        Else
            Me.Bt_新取込み.Enabled = True
        End If
        If Str_data(KeyNo.Cb_求点) = "0" Then
            Me.Cb_求点.Enabled = False
        Else
            Me.Cb_求点.Enabled = True
        End If

        If Str_data(KeyNo.ToZ) = "0" Then
            Me.ToZTextBox.Enabled = False
        Else
            Me.ToZTextBox.Enabled = True
        End If
        If Str_data(KeyNo.Tb_距離) = "0" Then
            Me.Tb_距離.Enabled = False
        Else
            Me.Tb_距離.Enabled = True
        End If
        If Str_data(KeyNo.Tb_勾配) = "0" Then
            Me.Tb_勾配.Enabled = False
        Else
            Me.Tb_勾配.Enabled = True
        End If
        If Str_data(KeyNo.Tb_比高) = "0" Then
            Me.Tb_比高.Enabled = False
        Else
            Me.Tb_比高.Enabled = True
        End If

        Exit Sub
Err_proc:
        Call Msg_Box(Me.Lb_Msg, "Error Enable_Ctrl(１点から座標計算)", 1)
    End Sub

    ''' <summary>
    ''' While one input has focus, every other input and both import buttons are disabled; the
    ''' field's Enter handler restores Key_EnableCtrl.
    ''' </summary>
    Private Sub Cb_求点_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cb_求点.GotFocus
        Call Enable_Ctrl("0,0,1,0,0,0,0")
    End Sub
    Private Sub Tb_To_z_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToZTextBox.GotFocus
		Call Enable_Ctrl("0,0,0,1,0,0,0")
        Me.ZBack = ToZTextBox.Text
    End Sub
	Private Sub Tb_距離_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_距離.GotFocus
		Call Enable_Ctrl("0,0,0,0,1,0,0")
	End Sub
    Private Sub Tb_勾配_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_勾配.GotFocus
		Call Enable_Ctrl("0,0,0,0,0,1,0")
	End Sub
	Private Sub Tb_比高_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_比高.GotFocus
        Call Enable_Ctrl("0,0,0,0,0,0,1")
	End Sub
    'メッセージクリックでメッセージボックスを閉じる
    Friend Sub Lb_Msg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        If runapp.xlHld = -100 Then
            Exit Sub
        End If

        '◆タイマークラスのメッセージがクリアされていなければ抜ける
        If Not Public_Timer_Msg.Msg = "" Then
            Exit Sub
        End If
        Me.Lb_Msg.Visible = False

    End Sub
End Class
