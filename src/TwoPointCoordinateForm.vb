' Works out the height of a target point from two base points picked in the CAD view, using point
' records from the active Excel data sheet, and writes the result back to that sheet. A
' double-click in CAD sets base point 1 and then base point 2, in turn. A single click sets the
' target. The candidate lists for all three are kept in H_GetPoi. Choosing an item, pressing Enter
' in the height box or toggling Rb_直線 runs ZZH_Calc_Jmp again, which fills the distance, slope and
' target-z labels. The target is then either overwritten on the sheet or added as a new row with a
' CAD station mark. A four-flag string passed to Enable_Ctrl decides which of the two write
' buttons, the target combo and the height box can be used at each step.
Option Explicit On
Imports zwDrawCAD
Imports System.Math

Public Class TwoPointCoordinateForm
    Inherits CommonForm


    ''' <summary>
    ''' Main form. It is shown and activated again whenever this form stops or finds an application
    ''' handle at -9.
    ''' </summary>
    Friend M_form As fm_main
    Friend Z1xlapp As Excel.Application

    Friend Z1cddoc As zwDrawCAD.Document

    ''' <summary>
    ''' CAD tool whose LButtonDown, LButtonDblck and DisConnect events drive point picking. It is
    ''' connected from the Activated handler.
    ''' </summary>
    Friend WithEvents cad_get As zwDrawCAD.Tool

    ''' <summary>
    ''' Jagged array with three slots: slot 0 holds base-1 candidates, slot 1 base-2 candidates, and
    ''' slot 2 target candidates. Item 0 of slot 2 is the target whose name and z are edited and
    ''' written. The array is sized in Load.
    ''' </summary>
    Friend H_GetPoi As Point3D()()
    ''' <summary>
    ''' Sheet record of the last snapped point, later replaced by the record built for writing.
    ''' </summary>
    Friend ExcelPointData As 初期設定.spacsv

    ''' <summary>
    ''' Index used to restore the target name when a typed name is rejected. It is set only to 0 in
    ''' this class, so a rejected name reverts to item 0.
    ''' </summary>
    Friend Select_ID_求点 As Integer
    ''' <summary>
    ''' Sheet row for a new point, taken as the data-sheet index's ctrl(0) plus 2 when the new-write
    ''' button is pressed.
    ''' </summary>
    Friend SetLineNo As Integer
    Friend shtName As String

    ''' <summary>
    ''' 0 means the next CAD double-click sets base 1; 1 means it sets base 2.
    ''' </summary>
    Friend 基点_Get_Pos As Integer

    ''' <summary>
    ''' Four comma-separated "0"/"1" flags in KeyNo order: overwrite button, new-write button,
    ''' target combo, height box. For example, "0,1,1,1" enables everything except overwrite. The
    ''' focus handlers disable controls temporarily, and this stored value is reapplied on Enter.
    ''' </summary>
    Friend Key_EnableCtrl As String
    ''' <summary>
    ''' Guards against connecting twice and against handling a disconnect that this form started
    ''' itself.
    ''' </summary>
    Friend CadConnected As Boolean = False

    ''' <summary>
    ''' Field positions inside the Key_EnableCtrl flag string.
    ''' </summary>
    Enum KeyNo
        上取込み = 0 : 新取込み = 1 : Cb_求点 = 2 : Tb_比高 = 3
    End Enum

    ''' <summary>
    ''' Base combos are list-only, while the target combo accepts typing so a new station name can
    ''' be entered. All four flagged controls start disabled until points are picked.
    ''' </summary>
    Private Sub _２点から座標計算_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        With Me

            .Cb_基点１.DropDownStyle = ComboBoxStyle.DropDownList
            .Cb_基点２.DropDownStyle = ComboBoxStyle.DropDownList
            .Cb_求点.DropDownStyle = ComboBoxStyle.DropDown
            .Lbb_勾配.Text = "0"

            Select_ID_求点 = 0

            shtName = ""

            基点_Get_Pos = 0

            Me.Bt_中止.Focus()
            Me.Bt_新取込み.BringToFront()
            Me.Bt_上取込み.BringToFront()
            Me.Bt_中止.BringToFront()

            .Lb_Msg.Visible = False
            ' Nothing can be written or edited before a target exists.
            Key_EnableCtrl = "0,0,0,0"
            Enable_Ctrl(Key_EnableCtrl)

            ' Gives H_GetPoi indexes 0 to 2, one per slot.
            ReDim .H_GetPoi(2)

        End With

        Fm_Color_Ctl(Me)

        Exit Sub

L0:
        Msg_Box(Lb_Msg, "Error _２点から座標計算_Load(２点から座標計算)", 1)
    End Sub

    ''' <summary>
    ''' Stops picking: clears CAD marks, disconnects and drops the tool. Errors fall through L0 into
    ''' L1, so the main form reappears on both the normal path and the error path.
    ''' </summary>
    Private Sub Bt_中止_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_中止.Click
        On Error GoTo L0
        With Me

            .cad_get.RemoveAllPointMark()
            ' Clearing the flag before DisConnect makes cad_get_DisConnect return early for the
            ' event this call may raise.
            .CadConnected = False
            .cad_get.DisConnect()
            .cad_get = Nothing

        End With
        GoTo L1

L0:
        Msg_Box(Lb_Msg, "Error Bt_中止_Click(２点から座標計算)", 1)

L1:
        Me.M_form.Visible = True
        Me.M_form.Activate()

    End Sub

    ''' <summary>
    ''' Pat 0 clears all three points. Any other value keeps base 1 and clears only base 2, the
    ''' target and the result labels. The height box is reset to "0", so a later Double.Parse of it
    ''' succeeds.
    ''' </summary>
    Private Sub Form_Clear(ByVal Pat As Integer)
        With Me
            If Pat = 0 Then
                .Cb_基点１.Text = ""
                .Cb_基点１.Items.Clear()
                .Lb_Fm1_x.Text = "" : .Lb_Fm1_y.Text = "" : .Lb_Fm1_z.Text = ""
            End If
            .Cb_基点２.Text = ""
            .Cb_基点２.Items.Clear()
            .Lb_Fm2_x.Text = "" : .Lb_Fm2_y.Text = "" : .Lb_Fm2_z.Text = ""
            .Cb_求点.Text = ""
            .Cb_求点.Items.Clear()
            .Lb_To_x.Text = "" : .Lb_To_y.Text = "" : .Lb_To_z.Text = ""
            .Tb_比高.Text = "0"
            .Lbb_勾配.Text = "" : .Lbb_距離.Text = "" : .Lbb_基１距離.Text = "" : .Lbb_基２距離.Text = ""
        End With
    End Sub

    ''' <summary>
    ''' Returns at once while runapp.xlHld is -100. If any of the four runapp handles is -9, it
    ''' releases the CAD connection and hands control back to the main form. Otherwise it keeps this
    ''' form on top, connects CAD once, and brings the window captioned "_２点から座標計算" to the
    ''' foreground.
    ''' </summary>
    Private Sub _２点から座標計算_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim ref_Result As Long, ref_Error As Long

        If runapp.xlHld = -100 Then Exit Sub

        If runapp.cdapp = -9 Or runapp.cddoc = -9 _
        Or runapp.xldoc = -9 Or runapp.xlapp = -9 Then

            If CadConnected = True Then
                CadConnected = False
                Me.cad_get.DisConnect()
                Me.cad_get = Nothing
            End If

            Me.M_form.Visible = True
            Me.M_form.Activate()

        Else
            With Me
                If .TopMost = False Then
                    .TopMost = True
                End If
                If CadConnected = False Then
                    CadConnected = .cad_get.Connect()
                End If
            End With
            ref_Result = FindWindow(Nothing, "_２点から座標計算")
            ref_Error = SetForegroundWindow(ref_Result)

        End If

    End Sub
    ''' <summary>
    ''' The CAD disconnect event is passed to the form's thread through Invoke. The shared
    ''' DisConnect routine receives the view and the current caption, and the flag is then cleared
    ''' so later disconnects are ignored.
    ''' </summary>
    Private Sub cad_get_DisConnect(ByVal vw As View) Handles cad_get.DisConnect
        If CadConnected = False Then Exit Sub
        Dim LbText As String
        LbText = Me.Text
        Me.Invoke(New Dele_DisConnect(AddressOf DisConnect), New Object() {vw, LbText})

        CadConnected = False
    End Sub

    ''' <summary>
    ''' For message 163, default processing runs first. The form then drops TopMost and passes the
    ''' handle it finds by its own caption to CloseWindow. All other messages get only default
    ''' processing.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim F_win As Long, f_Result As Long, ref_Error As Long
        Dim LbText As String

        Select Case m.Msg
            Case 163
                MyBase.WndProc(m)

                LbText = Me.Text
                F_win = FindWindow(Nothing, LbText)
                Me.TopMost = False

                f_Result = CloseWindow(F_win)

            Case Else

                MyBase.WndProc(m)

        End Select
    End Sub                         '画面を消すか、透明にするか

    ''' <summary>
    ''' Closing the form reuses the stop routine, so CAD is disconnected and the main form returns.
    ''' </summary>
    Private Sub Ctl_Box_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Bt_中止_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Single click: sets the target point. It first checks the line state through CheckLineState
    ''' with the timer delegates (-9 aborts with its message). It also needs the active sheet to be
    ''' a data sheet (ctrl(1) = 1) and both base points to be chosen.
    ''' </summary>
    Private Sub LButtonDown(ByVal vw As View, ByVal DownPoint As DPoint)

        On Error GoTo L1
        Public_Timer_Msg.Label = Lb_Msg
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)

        If CheckLineState(DeleTimerON, DeleTimerOFF, Me.Z1xlapp) = -9 Then
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            Exit Sub
        End If

        Dim ActId As Integer, OKCancel As String, H_Sten_xyz() As Point3D
        ActId = Get_ActId(Me.Z1xlapp)
        If XLIdx(ActId).ctrl(1) <> 1 Then
            Me.Activate()
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        If Me.Cb_基点１.Text = "" Or Me.Cb_基点２.Text = "" Then Exit Sub

        Me.cad_get.RemoveAllPointMark()

        If vw.Document.Snap.Snapping(DownPoint, vw) Then

            ' The snapped point is matched to a sheet record and converted back to a CAD point, so
            ' the box mark sits on the record's coordinates rather than the raw click.
            Me.ExcelPointData = cdget_xldat(DownPoint, ActId)
            DownPoint = DPoint_CVT(ExcelPointData, ActId)
            Me.cad_get.AddPointMark(ZwPointMarkType.PointMarkBox, DownPoint, Me.Z1cddoc)

            Dim FormatStr As String
            FormatStr = MakeFormatPattern(XlsSettings.桁数)

            With Me
                Public_Timer_Msg.Label = Lb_Msg
                ' Tmp_Data_xyz is declared outside this class and filled by xls_sten_get. A return
                ' of 9 means stations were found. The clicked record goes to index 0, and the
                ' found stations follow from index 1. For example, two matches give a 3-item array
                ' with matches at 1 and 2.
                If xls_sten_get(DeleTimerON, DeleTimerOFF, .Z1xlapp, .ExcelPointData, Tmp_Data_xyz) = 9 Then
                    ReDim H_Sten_xyz(Tmp_Data_xyz.Length)
                    H_Sten_xyz(0) = ToPoint3D(ExcelPointData)
                    Copy_Matrix(H_Sten_xyz, 1, Tmp_Data_xyz)
                    Dsp_Fm_Data(H_Sten_xyz, .Cb_求点, .Lb_To_x, Lb_To_y, Lb_To_z, FormatStr, False, 0)
                    Me.H_GetPoi(2) = H_Sten_xyz
                Else
                    ' Only ErrNo -100 is treated as "no station here". In that case the target
                    ' becomes one unnamed point at the clicked x and y with z 0. Any other error
                    ' goes to L1.
                    If JmpErrMsg.ErrNo <> -100 Then GoTo L1
                    ReDim Tmp_Data_xyz(0)
                    With Tmp_Data_xyz(0)
                        .sten = "" : .x = ExcelPointData.x : .y = ExcelPointData.y : .z = 0
                    End With
                    Dsp_Fm_Data(Tmp_Data_xyz, .Cb_求点, .Lb_To_x, Lb_To_y, Lb_To_z, FormatStr, False, 0)
                    Me.H_GetPoi(2) = Tmp_Data_xyz
                End If
                ' The flags are stored but not applied here. Selecting item 0 below runs
                ' Cb_求点_SelectedIndexChanged when the index changes, and that handler computes z
                ' and applies the flags.
                Key_EnableCtrl = "0,0,1,1"
                .Cb_求点.SelectedIndex = 0
                Me.Cb_求点.Select()
            End With

            Form_Activate_Timer("_２点から座標計算", ActTime)

        End If

        Exit Sub

L1:
        If JmpErrMsg.ErrMsg = "" Then _
            Msg_Box(Lb_Msg, "Error cad_get_LButtonDown(２点から座標計算)", 1) _
        Else : Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)

    End Sub                              'マウスポイント

    ''' <summary>
    ''' Runs the handler on the form's own thread through Invoke, because it updates form controls.
    ''' </summary>
    Private Sub cad_get_LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDown
        Me.Invoke(New Dele_LButtonDown(AddressOf LButtonDown), New Object() {vw, DownPoint})
    End Sub

    ''' <summary>
    ''' Double-click: fills base 1 and base 2 in turn, as tracked by 基点_Get_Pos. Unlike a single
    ''' click, the mark is placed at the raw snapped point. If xls_sten_get does not return 9, the
    ''' click changes nothing.
    ''' </summary>
    Private Sub LButtonDblck(ByVal vw As View, ByVal DownPoint As DPoint)
        Dim ActId As Integer, FormatStr As String, OKCancel As String, H_Sten_xyz() As Point3D
        ActId = Get_ActId(Me.Z1xlapp)
        If XLIdx(ActId).ctrl(1) <> 1 Then
            Me.Activate()
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If
        On Error GoTo L1

        Me.cad_get.RemoveAllPointMark()

        If vw.Document.Snap.Snapping(DownPoint, vw) Then

            Me.cad_get.AddPointMark(ZwPointMarkType.PointMarkBox, DownPoint, Me.Z1cddoc)

            Me.ExcelPointData = cdget_xldat(DownPoint, ActId)

            FormatStr = MakeFormatPattern(XlsSettings.桁数)

            With Me
                Public_Timer_Msg.Label = Lb_Msg
                DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
                DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
                If xls_sten_get(DeleTimerON, DeleTimerOFF, .Z1xlapp, .ExcelPointData, Tmp_Data_xyz) = 9 Then
                    ' Starting a new pair clears every field and disables all four flagged
                    ' controls before base 1 is listed.
                    If Me.基点_Get_Pos = 0 Then
                        Key_EnableCtrl = "0,0,0,0"
                        Enable_Ctrl(Key_EnableCtrl)
                        Me.Form_Clear(0)
                        Dsp_Fm_Data(Tmp_Data_xyz, .Cb_基点１, .Lb_Fm1_x, .Lb_Fm1_y, .Lb_Fm1_z, FormatStr, True, 0)
                        Me.H_GetPoi(0) = Tmp_Data_xyz
                        .Cb_基点１.SelectedIndex = 0
                        Me.基点_Get_Pos = 1
                    Else
                        If JmpErrMsg.ErrNo <> -100 Then GoTo L1
                        ' Base 2 is rejected when its first record matches base 1's first record
                        ' in both x and y within CadParameters.精度; z is ignored. For example, with
                        ' 0.001, points (100.0000, 50.0000) and (100.0004, 50.0002) count as the
                        ' same point.
                        If Abs(Me.H_GetPoi(0)(0).x - Tmp_Data_xyz(0).x) < CadParameters.精度 And _
                        Abs(Me.H_GetPoi(0)(0).y - Tmp_Data_xyz(0).y) < CadParameters.精度 Then

                            Me.Activate()
                            Msg_Box(Lb_Msg, "基点１と同一点は選べません。OK?", 0)
                        Else
                            Dsp_Fm_Data(Tmp_Data_xyz, .Cb_基点２, .Lb_Fm2_x, .Lb_Fm2_y, .Lb_Fm2_z, FormatStr, True, 0)
                            Me.H_GetPoi(1) = Tmp_Data_xyz

                            .Cb_基点２.SelectedIndex = 0

                            ' Resetting to 0 makes the next double-click start a fresh pair.
                            Me.基点_Get_Pos = 0

                        End If
                    End If
                End If
            End With

        End If

        Exit Sub

L1:
        If JmpErrMsg.ErrMsg = "" Then _
            Msg_Box(Lb_Msg, "Error cad_get_LButtonDblck(２点から座標計算)", 1) _
        Else : Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)

    End Sub

    Private Sub cad_get_LButtonDblck(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDblck
        Me.Invoke(New Dele_LButtonDown(AddressOf LButtonDblck), New Object() {vw, DownPoint})
    End Sub

    ''' <summary>
    ''' Shows the chosen base-1 candidate. Once base 1, base 2 and the target all have an x value,
    ''' it recalculates the target z.
    ''' </summary>
    Private Sub Cb_基点１_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_基点１.SelectedIndexChanged
        Dim To_z As Double, FormatStr As String, ID_基１ As Integer, ID_基２ As Integer
        Dim ID_求点 As Integer, k As Integer, dKbn As Boolean
        Dim Criteria As Double, X As Double, L As Double, H As Double, 勾配 As Double
        Dim ErrJmp As Integer = 0
        On Error GoTo L0
        ID_基１ = Me.Cb_基点１.SelectedIndex
        ID_基２ = Me.Cb_基点２.SelectedIndex
        ID_求点 = Me.Cb_求点.SelectedIndex
        If ID_基１ < 0 Then Exit Sub

        FormatStr = MakeFormatPattern(XlsSettings.桁数)

        With Me
            .Cb_基点１.Text = .H_GetPoi(0)(ID_基１).sten
            .Lb_Fm1_x.Text = Format(.H_GetPoi(0)(ID_基１).x, FormatStr)
            .Lb_Fm1_y.Text = Format(.H_GetPoi(0)(ID_基１).y, FormatStr)
            .Lb_Fm1_z.Text = Format(.H_GetPoi(0)(ID_基１).z, FormatStr)
        End With

        ErrJmp = 1

        ' A blank x label means that point has not been picked yet, so there is nothing to
        ' compute.
        If Me.Lb_Fm1_x.Text = "" Or Me.Lb_Fm2_x.Text = "" Or Me.Lb_To_x.Text = "" Then Exit Sub

        ' The height offset is parsed from the box. Text that does not parse raises an error and
        ' ends in the general error message.
        Criteria = Double.Parse(Me.Tb_比高.Text)
        ' The three points and the height offset go in; L, X, H and 勾配 come back through their
        ' arguments, along with the returned z. The Rb_直線 state selects the calculation mode.
        To_z = ZZH_Calc_Jmp(H_GetPoi(0)(ID_基１), H_GetPoi(1)(ID_基２), Get_XYZ_Fm(Me.Cb_求点, Lb_To_x, Lb_To_y, Lb_To_z), _
                             L, X, H, 勾配, Criteria, Rb_直線.Checked)

        Lbb_距離.Text = Format(L, FormatStr)
        ' X is shown as the base-1 distance and H as the base-2 distance.
        Lbb_基１距離.Text = Format(X, FormatStr)
        Lbb_基２距離.Text = Format(H, FormatStr)
        Lbb_勾配.Text = Format(勾配, FormatStr)

        ' Storing z into target item 0 makes later name edits and recalculations start from the
        ' computed height.
        H_GetPoi(2)(0).z = To_z

        Me.Lb_To_z.Text = Format(To_z, FormatStr)
        ' This brings the computed target forward. If the index actually changes,
        ' Cb_求点_SelectedIndexChanged also runs, recalculating and setting the button flags.
        Me.Cb_求点.SelectedIndex = 0
        Me.Cb_求点.Select()

        Exit Sub

L0:
        Select Case ErrJmp
            Case 0
            Case 1
            Case 2
        End Select
        Msg_Box(Lb_Msg, "Error Cb_基点１_SelectedIndexChanged(２点から座標計算)", 1)
    End Sub    '基１基２間距離

    ''' <summary>
    ''' Same as the base-1 handler, but driven by the base-2 selection; the calculation and label
    ''' mapping are identical.
    ''' </summary>
    Private Sub Cb_基点２_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_基点２.SelectedIndexChanged
        Dim To_z As Double, FormatStr As String, ID_基１ As Integer, ID_基２ As Integer
        Dim ID_求点 As Integer, k As Integer, dKbn As Boolean
        Dim Criteria As Double, X As Double, L As Double, H As Double, 勾配 As Double
        Dim ErrJmp As Integer = 0

        On Error GoTo L0
        ID_基１ = Me.Cb_基点１.SelectedIndex
        ID_基２ = Me.Cb_基点２.SelectedIndex
        ID_求点 = Me.Cb_求点.SelectedIndex
        If ID_基２ < 0 Then Exit Sub

        FormatStr = MakeFormatPattern(XlsSettings.桁数)

        With Me
            .Cb_基点２.Text = .H_GetPoi(1)(ID_基２).sten
            .Lb_Fm2_x.Text = Format(.H_GetPoi(1)(ID_基２).x, FormatStr)
            .Lb_Fm2_y.Text = Format(.H_GetPoi(1)(ID_基２).y, FormatStr)
            .Lb_Fm2_z.Text = Format(.H_GetPoi(1)(ID_基２).z, FormatStr)
        End With

        ErrJmp = 1

        ' Without all three points the labels stay as they are.
        If Me.Lb_Fm1_x.Text = "" Or Me.Lb_Fm2_x.Text = "" Or Me.Lb_To_x.Text = "" Then Exit Sub

        Criteria = Double.Parse(Me.Tb_比高.Text)
        To_z = ZZH_Calc_Jmp(H_GetPoi(0)(ID_基１), H_GetPoi(1)(ID_基２), Get_XYZ_Fm(Me.Cb_求点, Lb_To_x, Lb_To_y, Lb_To_z), _
                             L, X, H, 勾配, Criteria, Rb_直線.Checked)

        Lbb_距離.Text = Format(L, FormatStr)
        Lbb_基１距離.Text = Format(X, FormatStr)
        Lbb_基２距離.Text = Format(H, FormatStr)
        Lbb_勾配.Text = Format(勾配, FormatStr)

        ' Keeps target item 0's z in step with the displayed result.
        H_GetPoi(2)(0).z = To_z

        Me.Lb_To_z.Text = Format(To_z, FormatStr)
        Me.Cb_求点.SelectedIndex = 0
        Me.Cb_求点.Select()

        Exit Sub

L0:
        Select Case ErrJmp
            Case 0
            Case 1
            Case 2
        End Select
        Msg_Box(Lb_Msg, "Error Cb_基点２_SelectedIndexChanged(２点から座標計算)", 1)
    End Sub    '基１基２間距離

    ''' <summary>
    ''' Shows target candidate k. For item 0 it recalculates z, provided neither base record has
    ''' ctrl0 = -9. Items above 0 are existing sheet stations and keep their own z.
    ''' </summary>
    Private Sub Cb_求点_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_求点.SelectedIndexChanged
        Dim k As Integer, FormatStr As String, ID_基１ As Integer, ID_基２ As Integer
        Dim To_z As Double, GetSten As String, SameSh As String, az_x As Double
        Dim Criteria As Double, X As Double, L As Double, H As Double, 勾配 As Double

        On Error GoTo L0

        k = Cb_求点.SelectedIndex
        If k < 0 Then Exit Sub

        If Me.Cb_基点２.Text = "" Then Exit Sub

        If Me.Cb_求点.Text = "" Then
            Key_EnableCtrl = "0,0,1,1"
        End If

        ID_基１ = Me.Cb_基点１.SelectedIndex
        ID_基２ = Me.Cb_基点２.SelectedIndex

        FormatStr = MakeFormatPattern(XlsSettings.桁数)

        With Me
            Me.Cb_求点.Text = .H_GetPoi(2)(k).sten
            Me.Lb_To_x.Text = Format(.H_GetPoi(2)(k).x, FormatStr)
            Me.Lb_To_y.Text = Format(.H_GetPoi(2)(k).y, FormatStr)
            Me.Lb_To_z.Text = Format(.H_GetPoi(2)(k).z, FormatStr)
        End With

        ' A base record with ctrl0 -9 blocks the calculation, and the labels keep the candidate's
        ' values.
        If Me.H_GetPoi(0)(ID_基１).ctrl0 <> -9 And _
        Me.H_GetPoi(1)(ID_基２).ctrl0 <> -9 Then
            If k = 0 Then
                Criteria = Double.Parse(Me.Tb_比高.Text)
                To_z = ZZH_Calc_Jmp(H_GetPoi(0)(ID_基１), H_GetPoi(1)(ID_基２), Get_XYZ_Fm(Me.Cb_求点, Lb_To_x, Lb_To_y, Lb_To_z), _
                                     L, X, H, 勾配, Criteria, Rb_直線.Checked)

                Lbb_距離.Text = Format(L, FormatStr)
                Lbb_基１距離.Text = Format(X, FormatStr)
                Lbb_基２距離.Text = Format(H, FormatStr)
                Lbb_勾配.Text = Format(勾配, FormatStr)

                H_GetPoi(2)(0).z = To_z

                Me.Lb_To_z.Text = Format(To_z, FormatStr)
            End If
        End If

        ' Chooses the flags. With no name, only the combo and height box are enabled. Item 0 with
        ' a name already on the sheet (Same_Sten_Chk returns -9) allows only overwrite; a name not
        ' yet on the sheet allows only a new write. Any other item allows only overwrite.
        If Me.Cb_求点.Text = "" Then
            Key_EnableCtrl = "0,0,1,1"
            Enable_Ctrl(Key_EnableCtrl)
            Me.Select()
        Else
            If k = 0 Then
                Dim Rtrn As Integer
                Rtrn = Same_Sten_Chk(Me.Z1xlapp, Me.Cb_求点.Text)
                If Rtrn = -9 Then
                    Key_EnableCtrl = "1,0,1,1"
                    Enable_Ctrl(Key_EnableCtrl)
                    Me.Bt_上取込み.Select()
                Else
                    Key_EnableCtrl = "0,1,1,1"
                    Enable_Ctrl(Key_EnableCtrl)
                    Me.Bt_新取込み.Focus()
                End If
            Else
                Key_EnableCtrl = "1,0,1,1"
                Enable_Ctrl(Key_EnableCtrl)
                Me.Bt_上取込み.Select()
            End If
        End If

        Exit Sub

L0:
        Msg_Box(Lb_Msg, "Error Cb_求点_SelectedIndexChanged(２点から座標計算)", 1)
    End Sub    '座標の書き換え

    ''' <summary>
    ''' Enter commits a typed target name. The stored flags are reapplied first, undoing the focus
    ''' handler's temporary disabling, and e.Handled keeps the Enter key from being processed
    ''' further.
    ''' </summary>
    Private Sub Cb_求点_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Cb_求点.KeyPress

        Dim k As Integer, GetSten As String, SameSh As String, ErrJmp As Integer

        On Error GoTo L0

        If CStr(e.KeyChar) = "" & vbCr Then
            Enable_Ctrl(Key_EnableCtrl)
            e.Handled = True

            ErrJmp = 1
            GetSten = Me.Cb_求点.Text
            If GetSten = "" Then Exit Sub
            Dim Rtrn As Integer
            Rtrn = Same_Sten_Chk(Me.Z1xlapp, GetSten)
            ' A name that already exists on the sheet is refused, and the text reverts to the name
            ' of the item at Select_ID_求点.
            If Rtrn = -9 Then
                Msg_Box(Lb_Msg, "同一測点名が存在します。OK?", 0)
                Me.Cb_求点.Text = Me.H_GetPoi(2)(Me.Select_ID_求点).sten
            Else
                ' Renames item 0 in both the array and the list. Removing and reinserting the item
                ' makes the list show the new text. Only the new-write button is enabled, since
                ' the name is new.
                Me.H_GetPoi(2)(0).sten = GetSten
                Me.Cb_求点.Items.RemoveAt(0)
                Me.Cb_求点.Items.Insert(0, GetSten)
                Key_EnableCtrl = "0,1,1,1"
                Enable_Ctrl(Key_EnableCtrl)
                Me.Cb_求点.Text = GetSten
                Me.Bt_新取込み.Focus()
            End If
            ErrJmp = 2
        End If

        Exit Sub

L0:
        Select Case ErrJmp
            Case 1
            Case 2
        End Select
        Msg_Box(Lb_Msg, "Error Cb_求点_KeyPress(２点から座標計算)", 1)
    End Sub

    ''' <summary>
    ''' Enter applies a new height offset. A parse failure (ErrJmp 1) shows an input message and
    ''' resets the box to "0". Any other failure shows the general error.
    ''' </summary>
    Private Sub Tb_比高_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_比高.KeyPress
        Dim k As Integer, GetSten As String, ErrJmp As Integer
        Dim Criteria As Double

        On Error GoTo L0
        ' The combo text is read before the Enter check, so a name typed without pressing Enter is
        ' also stored into item 0.
        GetSten = Me.Cb_求点.Text

        If CStr(e.KeyChar) = "" & vbCr Then
            Enable_Ctrl(Key_EnableCtrl)
            e.Handled = True
            ErrJmp = 1
            Criteria = Double.Parse(Me.Tb_比高.Text)
            ErrJmp = 2
            If GetSten <> "" Then
                Me.H_GetPoi(2)(0).sten = GetSten
                Me.Cb_求点.Items.RemoveAt(0)
                Me.Cb_求点.Items.Insert(0, GetSten)
                Me.Cb_求点.Select()
            End If
            ' Setting SelectedIndex to the value it already has does not raise
            ' SelectedIndexChanged, so the handler is called directly to force recalculation.
            If Me.Cb_求点.SelectedIndex = 0 Then
                Cb_求点_SelectedIndexChanged(Nothing, Nothing)
            Else
                Me.Cb_求点.SelectedIndex = 0
            End If
        End If

        Exit Sub

L0:
        Select Case ErrJmp
            Case 1
                Msg_Box(Lb_Msg, "比高の入力に誤りがあります。OK?", 0)
                Me.Tb_比高.Text = "0"
            Case Else
                Msg_Box(Lb_Msg, "Error Tb_比高_KeyPress(２点から座標計算)", 1)
        End Select
        Exit Sub
    End Sub

    ''' <summary>
    ''' Overwrites an existing sheet station after an OK/Cancel confirmation. It requires a data
    ''' sheet to be open and active.
    ''' </summary>
    Private Sub Bt_上取込み_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_上取込み.Click
        Dim ActId As Integer, OKCancel As MsgBoxResult
        Dim Z6 As Integer, ID_求点 As Integer, HD_求点 As Integer
        On Error GoTo L0
        If runapp.xldoc = -9 Then
            Msg_Box(Lb_Msg, "ｴﾗｰ　ﾃﾞｰﾀｼｰﾄがありません。OK?", 0)
            Exit Sub
        End If
        ActId = Get_ActId(Me.Z1xlapp)
        If XLIdx(ActId).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        OKCancel = MsgBox("ﾃﾞｰﾀを上書き取込みします。", MsgBoxStyle.OkCancel)
        If OKCancel = MsgBoxResult.Cancel Then Exit Sub

        ID_求点 = Me.Cb_求点.SelectedIndex
        If ID_求点 < 0 Then ID_求点 = 0
        ' The record is built from slot 2 at the selected index (a negative index becomes 0). z is
        ' taken from the label text rather than from H_GetPoi.
        Me.ExcelPointData = GetXYZ_GetP(H_GetPoi, Me.Cb_求点.Text, 2, Me.Lb_To_z.Text, ID_求点)

        ' M_form.IntStep is held at -100 while the sheet is written and set to 100 afterwards.
        M_form.IntStep = -100

        Public_Timer_Msg.Label = Lb_Msg
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)

        XLS_data_Set(DeleTimerON, DeleTimerOFF, Me.Z1xlapp, Me.ExcelPointData)

        M_form.IntStep = 100
        Exit Sub

L0:
        Msg_Box(Lb_Msg, "Error Bt_上取込み_Click(２点から座標計算)", 1)
    End Sub

    ''' <summary>
    ''' Adds the target as a new sheet row and marks it in CAD. It requires a data sheet and a
    ''' non-empty target name.
    ''' </summary>
    Private Sub Bt_新取込み_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_新取込み.Click
        Dim ActId As Integer, ID_求点 As Integer, wSh As Excel.Worksheet, Rtrn As Integer, Barcd As Integer
        On Error GoTo L0

        If runapp.xldoc = -9 Then
            Msg_Box(Lb_Msg, "ｴﾗｰ　ﾃﾞｰﾀｼｰﾄがありません。OK?", 0)
            Exit Sub
        End If
        ActId = Get_ActId(Me.Z1xlapp)
        If XLIdx(ActId).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        If Me.Cb_求点.Text = "" Then
            Msg_Box(Lb_Msg, "測点を入力して下さい。OK?", 0)
            Exit Sub
        End If

        wSh = Me.Z1xlapp.ActiveSheet
        shtName = wSh.Name
        ' Only the sheet name is kept, so the COM worksheet reference is released right away.
        Runtime.InteropServices.Marshal.ReleaseComObject(wSh)
        ' For example, an index whose ctrl(0) is 15 gives row 17.
        Me.SetLineNo = XLIdx(ActId).ctrl(0) + 2

        ID_求点 = Me.Cb_求点.SelectedIndex
        If ID_求点 < 0 Then ID_求点 = 0
        Me.ExcelPointData = GetXYZ_GetP(H_GetPoi, Me.Cb_求点.Text, 2, Me.Lb_To_z.Text, ID_求点)

        M_form.IntStep = -100

        Call WritePointCells(Me.Z1xlapp, Me.ExcelPointData, Me.SetLineNo)
        ' The row is written to cells first, then added to the sheet index. A -9 from the index
        ' add skips the success block and ends at L0.
        Rtrn = XLS_shtidex_add(ActId, Me.ExcelPointData, SetLineNo)
        If Rtrn <> -9 Then
            Me.SetLineNo = Me.SetLineNo + 1
            M_form.IntStep = 100
            Me.cad_get.RemoveAllPointMark()

            CAD_Wrt_MkStn(Me.Z1cddoc, ActId, Me.ExcelPointData)

            ' After a successful add only overwrite is enabled, so pressing again cannot add the
            ' same point twice.
            Key_EnableCtrl = "1,0,1,1"
            Enable_Ctrl(Key_EnableCtrl)
            Exit Sub
        End If

' Reached on exceptions and when XLS_shtidex_add returns -9. IntStep is put back to 100 if the
' write left it at -100.
L0:
        If M_form.IntStep = -100 Then M_form.IntStep = 100
        Msg_Box(Lb_Msg, "Error Bt_新取込み_Click(２点から座標計算)" & JmpErrMsg.ErrMsg, 1)
    End Sub

    ''' <summary>
    ''' Cancel. Here the sheet index comes straight from ActiveSheet.index rather than from
    ''' Get_ActId.
    ''' </summary>
    Private Sub Bt_NG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_NG.Click
        Dim M_str As String
        On Error GoTo L0
        If runapp.xldoc = -9 Then
            Msg_Box(Lb_Msg, "ｴﾗｰ　ﾃﾞｰﾀｼｰﾄがありません。OK?", 0)
            Exit Sub
        End If

        If XLIdx(Me.Z1xlapp.ActiveSheet.index).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        Me.cad_get.RemoveAllPointMark()
        ' If base 2 is set, base 1 is kept and the next double-click re-picks base 2. Otherwise
        ' everything is cleared and picking starts again from base 1.
        If Me.Cb_基点２.Text <> "" Then
            Me.Form_Clear(1)
            Me.基点_Get_Pos = 1
        Else
            Me.Form_Clear(0)
            Me.基点_Get_Pos = 0
        End If
        Key_EnableCtrl = "0,0,0,0"
        Enable_Ctrl(Key_EnableCtrl)
        Me.Bt_NG.Focus()

        Exit Sub

L0:
        Msg_Box(Lb_Msg, "Error Bt_ｷｬﾝｾﾙ_Click(２点から座標計算)", 1)
    End Sub


    ''' <summary>
    ''' While the target combo has focus, it is the only flagged control enabled; Enter restores
    ''' Key_EnableCtrl.
    ''' </summary>
    Private Sub Cb_求点_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cb_求点.GotFocus

        Enable_Ctrl("0,0,1,0")
    End Sub

    ''' <summary>
    ''' While the height box has focus, it is the only flagged control enabled.
    ''' </summary>
    Private Sub Tb_比高_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_比高.GotFocus

        Enable_Ctrl("0,0,0,1")
    End Sub

    ''' <summary>
    ''' Any field other than "0" enables its control. A string with fewer than four fields fails
    ''' indexing and shows the error message.
    ''' </summary>
    Private Sub Enable_Ctrl(ByVal ONFF As String)
        Dim Flg() As String
        On Error GoTo L0

        With Me

            Flg = ONFF.Split(",")

            If Flg(KeyNo.上取込み) = "0" Then
                .Bt_上取込み.Enabled = False
            Else
                .Bt_上取込み.Enabled = True
            End If
            If Flg(KeyNo.新取込み) = "0" Then
                .Bt_新取込み.Enabled = False
            Else
                .Bt_新取込み.Enabled = True
            End If
            If Flg(KeyNo.Cb_求点) = "0" Then
                .Cb_求点.Enabled = False
            Else
                .Cb_求点.Enabled = True
            End If
            If Flg(KeyNo.Tb_比高) = "0" Then
                .Tb_比高.Enabled = False
            Else
                .Tb_比高.Enabled = True
            End If
        End With

        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Enable_Ctrl(２点から座標計算)", 1)
    End Sub

    Private Sub Rb_直線_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_直線.Click
        Dim 距離 As Double, 求点_z As Double
        Dim ID_基１ As Integer, ID_基２ As Integer, 比高 As Double
        Dim 勾配 As Double, 基１距離 As Double, 基２距離 As Double
        Dim fmtStr As String
        On Error GoTo L0

        ' The handler inverts Rb_直線.Checked itself and then recalculates using the resulting
        ' state.
        If Me.Rb_直線.Checked = False Then
            Me.Rb_直線.Checked = True
        Else
            Me.Rb_直線.Checked = False
        End If

        If Me.Lb_Fm1_x.Text = "" Or Me.Lb_Fm2_x.Text = "" Or Me.Lb_To_x.Text = "" Then Exit Sub

        ID_基１ = Me.Cb_基点１.SelectedIndex
        ID_基２ = Me.Cb_基点２.SelectedIndex
        比高 = Double.Parse(Me.Tb_比高.Text)
        求点_z = ZZH_Calc_Jmp(H_GetPoi(0)(ID_基１), H_GetPoi(1)(ID_基２), _
                                Get_XYZ_Fm(Me.Cb_求点, Lb_To_x, Lb_To_y, Lb_To_z), _
                                距離, 基１距離, 基２距離, _
                                勾配, 比高, Me.Rb_直線.Checked)

        fmtStr = MakeFormatPattern(XlsSettings.桁数)

        Me.Lbb_距離.Text = Format(距離, fmtStr)
        Me.Lbb_基１距離.Text = Format(基１距離, fmtStr)
        Me.Lbb_基２距離.Text = Format(基２距離, fmtStr)
        Me.Lbb_勾配.Text = Format(勾配, fmtStr)
        ' Only the label is updated here; H_GetPoi(2)(0).z is left unchanged. The write buttons
        ' read z from this label, so they use the new value.
        Me.Lb_To_z.Text = Format(求点_z, fmtStr)
        Exit Sub

L0:
        Msg_Box(Lb_Msg, "Error Rb_直線_Click(２点から座標計算)", 1)
    End Sub
    ''' <summary>
    ''' Hides the message label when clicked, except while runapp.xlHld is -100 or while
    ''' Public_Timer_Msg still holds a message.
    ''' </summary>
    Friend Sub Lb_Msg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        If runapp.xlHld = -100 Then Exit Sub
        If Public_Timer_Msg.Msg <> "" Then Exit Sub

        Lb_Msg.Visible = False
    End Sub


End Class
