' Turns points clicked on a CAD cross-section into sheet coordinates and writes them to the active
' data sheet as new station rows. The user double-clicks two base points in CAD and, for each,
' types a station name; the sheet rows that match fill a combo box, and choosing a row pairs that
' sheet point with the CAD point in H_GetPoi. A single click then snaps a target point and hands
' it, with H_GetPoi, to ComputeExcelCoordinates. The user names the point, can add a height
' difference, and imports it into the sheet and the drawing. CAD events arrive through cad_get and
' are passed to the form with Invoke, and the five flags in Key_EnableCtrl decide which inputs are
' enabled at each step.
Option Strict Off
Option Explicit On

Imports IxleVan.DAO関係
Imports IxleVan.ExcelParts
Imports IxleVan.関数
Imports IxleVan.初期設定
Imports System.Runtime.InteropServices
Imports zwDrawCAD
Partial Public Class 断面から座標計算
    Inherits CommonForm
    ''' <summary>
    ''' Main form that is shown and activated again whenever this form stops or finds a required
    ''' application handle marked -9.
    ''' </summary>
    Friend M_form As fm_main
    Friend Z1xlapp As Excel.Application
    Friend Z1cddoc As zwDrawCAD.Document
    ''' <summary>
    ''' CAD tool whose LButtonDown, LButtonDblck and DisConnect events drive the point picking; its
    ''' point marks are cleared before each new pick.
    ''' </summary>
    Friend WithEvents cad_get As zwDrawCAD.Tool


#Region "定数及び変数の宣言"
    ''' <summary>
    ''' Three rows of two points each: row 0 is base 1, row 1 is base 2 and row 2 is the target,
    ''' with element (0) holding the CAD pick and element (1) the sheet point.
    ''' </summary>
    Friend H_GetPoi()() As Point3D
    ''' <summary>
    ''' Sheet rows that share the typed station name, one array for base 1 and one for base 2; the
    ''' combo box indexes map one to one onto these arrays.
    ''' </summary>
    Friend G_SokPoi(1)() As Point3D
    ''' <summary>
    ''' Latest computed record for the target, shared by the click handler, the height handler and
    ''' the import button.
    ''' </summary>
    Friend chgxldata As spacsv


#End Region


    Friend Select_ID_求点 As Integer
    ''' <summary>
    ''' Sheet row for the next write, set from the index entry's ctrl(0) plus 2 on each import.
    ''' </summary>
    Friend SetLineNo As Integer
    Friend shtName As String
    ''' <summary>
    ''' 0 means the next double-click sets base 1, and 1 means it sets base 2.
    ''' </summary>
    Friend 基点_Get_Pos As Integer
    ''' <summary>
    ''' Comma string of five "0"/other flags, read by Enable_Ctrl in KeyNo order.
    ''' </summary>
    Friend Key_EnableCtrl As String

    ''' <summary>
    ''' Positions of the flags in Key_EnableCtrl, so the order here must match every flag string in
    ''' the form.
    ''' </summary>
    Enum KeyNo
        新取込み
        Cb_基点1
        Cb_基点2
        Cb_求点
        Tb_比高
    End Enum
    ''' <summary>
    ''' True while cad_get is connected; it is cleared before a deliberate disconnect so that the
    ''' DisConnect event handler returns early.
    ''' </summary>
    Friend CAD_Con_Flg As Boolean = False

    Private Sub 断面から座標計算_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Any failure during setup only shows the error label, so the form may open partly
        ' initialised.
        On Error GoTo L0

        With Me

            .Cb_求点.DropDownStyle = ComboBoxStyle.DropDown
            .Select_ID_求点 = 0
            shtName = ""
            基点_Get_Pos = 0
            .Bt_中止.Focus()
            .Bt_新取込み.BringToFront()
            .Bt_中止.BringToFront()
            .Bt_クリア.BringToFront()
            .Lb_Msg.Visible = False
            ' All five inputs start disabled until base point 1 is double-clicked in CAD.
            Key_EnableCtrl = "0,0,0,0,0"
            Enable_Ctrl(Key_EnableCtrl)


            ' Three rows of two points each must exist before any CAD event writes into H_GetPoi.
            ReDim H_GetPoi(2)
            ReDim H_GetPoi(0)(1)
            ReDim H_GetPoi(1)(1)
            ReDim H_GetPoi(2)(1)
        End With
        Fm_Color_Ctl(Me)
        Exit Sub

L0:
        Msg_Box(Lb_Msg, "Error 断面から座標計算_Load(断面から座標計算)", 1)

    End Sub

    Private Sub Bt_中止_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_中止.Click
        On Error GoTo L0
        With Me
            ' Marks are removed before disconnecting, while the tool can still reach the drawing.
            .cad_get.RemoveAllPointMark()
            .CAD_Con_Flg = False
            .cad_get.DisConnect()
            .cad_get = Nothing
        End With

        GoTo L1
' After an error the code falls through to L1, so the main form is shown again even when the
' disconnect fails.
L0:

        Msg_Box(Lb_Msg, "Error Bt_中止_Click(断面から座標計算)", 1)

L1:
        M_form.Visible = True
        M_form.Activate()


    End Sub

    Private Sub Form_Clear()
        With Me

            .Cb_基点１.Text = ""
            .Lb_Fm1_x.Text = ""
            .Lb_Fm1_y.Text = ""
            .Lb_Fm1_z.Text = ""

            .Cb_基点２.Text = ""
            .Lb_Fm2_x.Text = ""
            .Lb_Fm2_y.Text = ""
            .Lb_Fm2_z.Text = ""

            .Cb_求点.Text = ""
            .Cb_求点.Items.Clear()
            .Lb_To_x.Text = ""
            .Lb_To_y.Text = ""
            .Lb_To_z.Text = ""
            .Tb_比高.Text = "0"

            .Lb_CADZ1.Text = ""
            .Lb_CADZ2.Text = ""
            .Lb_CAD_to.Text = ""

        End With

    End Sub

    Private Sub Lb_Clear(ByVal Lbx As Label, ByVal Lby As Label, ByVal Lbz As Label)
        Try
            Lbx.Text = ""
            Lby.Text = ""
            Lbz.Text = ""
        Catch ex As Exception
            Msg_Box(Lb_Msg, ex.Message & " Lb_Clear", 1)
        End Try

    End Sub

    Private Sub 断面から座標計算_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If runapp.xlHld = -100 Then
            Exit Sub
        End If

        ' If any application handle is marked -9, the CAD link is dropped and control goes back to
        ' the main form instead of reconnecting.
        If runapp.cdapp = -9 Or runapp.cddoc = -9 Or runapp.xldoc = -9 Or runapp.xlapp = -9 Then
            If CAD_Con_Flg = True Then
                CAD_Con_Flg = False
                cad_get.DisConnect()
                cad_get = Nothing

            End If

            M_form.Visible = True
            M_form.Activate()
            Exit Sub
        End If
        With Me
            If .TopMost = False Then
                .TopMost = True
            End If
            If CAD_Con_Flg = False Then
                ' The connection is tried each time the form is activated until Connect reports
                ' success.
                CAD_Con_Flg = .cad_get.Connect
            End If

        End With

        Dim ActFrmHwnd As Long
        Dim Ret As Long
        ' The form is found by its fixed caption, so the caption must stay equal to this string.
        ActFrmHwnd = FindWindow(vbNullString, "断面から座標計算")
        Ret = SetForegroundWindow(CType(ActFrmHwnd, IntPtr))

    End Sub


    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect
        ' A disconnect this form started has already cleared the flag, so only an outside
        ' disconnect is passed on.
        If CAD_Con_Flg = False Then

            Exit Sub
        End If
        Dim c As String
        c = Text
        Invoke(New Dele_DisConnect(AddressOf DisConnect), New Object() {vw, c})
        CAD_Con_Flg = False

    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_NCLBUTTONDBLCLK As Integer = &HA3
        Select Case m.Msg
            ' A double-click on the title bar drops TopMost and passes the window, found by its
            ' own caption, to CloseWindow.
            Case WM_NCLBUTTONDBLCLK
                Dim Task As String
                Dim Activeslp As Long
                MyBase.WndProc(m)
                Task = Me.Text
                Activeslp = FindWindow(vbNullString, Task)
                Me.TopMost = False
                CloseWindow(CType(Activeslp, IntPtr))

            Case Else
                MyBase.WndProc(m)
        End Select

    End Sub
    Private Sub Ctl_Box_Closed(ByVal sender As Object,
  ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Closing the form runs the same teardown as the stop button, including the CAD
        ' disconnect.
        Bt_中止_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Single-click handler for the target point; it runs only after both base points have CAD
    ''' picks and sheet points, which it checks through the labels they fill.
    ''' </summary>
    Private Sub LButtonDown(ByVal vw As View, ByVal DownPoint As DPoint)
        On Error GoTo L1

        Public_Timer_Msg.Label = Lb_Msg

        DeleTimerON = AddressOf Idx_Make_Timer_ON
        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
        If CheckLineState(DeleTimerON, DeleTimerOFF, Z1xlapp) = -9 Then
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            Exit Sub
        End If
        Dim ActSheetEntNo As Integer
        ActSheetEntNo = Get_ActId(Z1xlapp)
        ' Only sheets whose index entry has ctrl(1) equal to 1 count as data sheets.
        If XLIdx(ActSheetEntNo).ctrl(1) <> 1 Then
            Activate()
            Msg_Box(Lb_Msg,
            "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        Dim AE_Cklx As String
        AE_Cklx = MakeFormatPattern(XlsSettings.桁数)
        ' An empty CAD label for base 2 means the base pair is incomplete, so the click is ignored
        ' without a message.
        If Lb_CADZ2.Text = "" Then
            Exit Sub
        End If
        If Lb_Fm1_x.Text = "" Or Lb_Fm2_x.Text = "" Then
            Exit Sub
        End If

        cad_get.RemoveAllPointMark()
        Cb_求点.Items.Clear()
        Cb_求点.Text = ""
        ' Nothing changes unless the click snaps to an object; a miss leaves the station list
        ' already cleared.
        If vw.Document.Snap.Snapping(DownPoint, vw) Then

            ' CAD units are divided by CadParameters.単位 for display; with a unit of 1000, an x of
            ' 12345 shows as 12.345 before the digit pattern is applied.
            Lb_CAD_to.Text = Format(DownPoint.x / CadParameters.単位, AE_Cklx) & " , " & Format(DownPoint.y / CadParameters.単位, AE_Cklx)
            H_GetPoi(2)(0).x = DownPoint.x
            H_GetPoi(2)(0).y = DownPoint.y

            ' The first computation uses a height difference of 0, and Tb_比高 can recompute it
            ' later.
            chgxldata = ComputeExcelCoordinates(DownPoint, 0, H_GetPoi)
            H_GetPoi(2)(1) = ToPoint3D(chgxldata)

            cad_get.AddPointMark(zwPointMarkType.zwPointMark_Cross, DownPoint, Z1cddoc)
            With Me
                Dsp_DZTo_Data(chgxldata, .Lb_To_x, .Lb_To_y, .Lb_To_z)

                Public_Timer_Msg.Label = Lb_Msg
                DeleTimerON = AddressOf Idx_Make_Timer_ON
                DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
                ' A result of 9 means candidate station names were found; selecting index 0 fires
                ' Cb_求点_SelectedIndexChanged, which applies the flags set here.
                If xls_sten_get(DeleTimerON, DeleTimerOFF, .Z1xlapp, .chgxldata, Tmp_Data_xyz) = 9 Then
                    CBox_ENT(Tmp_Data_xyz, .Cb_求点)
                    Key_EnableCtrl = "0,0,0,1,1"
                    .Cb_求点.SelectedIndex = 0
                ElseIf JmpErrMsg.ErrNo = -100 Then
                    .Cb_求点.Items.Clear()
                    Key_EnableCtrl = "0,0,0,1,1"
                    Enable_Ctrl(Key_EnableCtrl)

                    .Cb_求点.Select()
                Else
                    GoTo L1
                End If

            End With
            Form_Activate_Timer("断面から座標計算", ActTime)
        End If

        Exit Sub


L1:

        ' Errors without a message from the helper modules get a generic label that names this
        ' handler.
        If JmpErrMsg.ErrMsg = "" Then
            Msg_Box(Lb_Msg, "Error cad_get_LButtonDown(断面から座標計算)", 1)
            Exit Sub
        End If

        Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)

    End Sub

    Private Sub cad_get_LButtonDown(ByVal vw As View, ByVal DownPoint As DPoint) Handles cad_get.LButtonDown
        ' CAD events are run on the form through Invoke because the handler touches controls.
        Invoke(New Dele_LButtonDown(AddressOf LButtonDown), New Object() {vw, DownPoint})

    End Sub

    ''' <summary>
    ''' Double-click handler that sets base 1 and base 2 in turn; the sheet check runs before On
    ''' Error, so a failure there is not caught by L0.
    ''' </summary>
    Private Sub LButtonDblck(ByVal vw As View, ByVal DownPoint As DPoint)

        Dim ActSheetEntNo As Integer
        ActSheetEntNo = Get_ActId(Z1xlapp)
        If XLIdx(ActSheetEntNo).ctrl(1) <> 1 Then
            Activate()
            Msg_Box(Lb_Msg,
            "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If


        On Error GoTo L0
        Dim AE_Cklx As String
        Dim Cad_Z_XY As String
        AE_Cklx = MakeFormatPattern(XlsSettings.桁数)
        cad_get.RemoveAllPointMark()
        If vw.Document.Snap.Snapping(DownPoint, vw) Then
            cad_get.AddPointMark(zwPointMarkType.zwPointMark_Cross, DownPoint, Z1cddoc)
            ' 基点_Get_Pos is matched to the labels, so a cleared base 1 starts over and a set base
            ' 1 without base 2 moves on to base 2.
            If 基点_Get_Pos = 1 And Lb_Fm1_x.Text = "" Then
                基点_Get_Pos = 0
            End If
            If 基点_Get_Pos = 0 And Lb_Fm1_x.Text <> "" And Lb_Fm2_x.Text = "" Then
                基点_Get_Pos = 1
            End If

            If 基点_Get_Pos = 0 Then
                ' A new base 1 clears the whole form, which drops any earlier base 2 and target.
                Form_Clear()
                H_GetPoi(0)(0).x = DownPoint.x
                H_GetPoi(0)(0).y = DownPoint.y
                Lb_CADZ1.Text =
                   Format(DownPoint.x / CadParameters.単位, AE_Cklx) & " , " &
                   Format(DownPoint.y / CadParameters.単位, AE_Cklx)
                Key_EnableCtrl = "0,1,0,0,0"
                Enable_Ctrl(Key_EnableCtrl)
                Form_Activate_Timer("断面から座標計算", ActTime)
                基点_Get_Pos = 1
                Me.Cb_基点１.Select()
            Else
                Cad_Z_XY =
                    Format(DownPoint.x / CadParameters.単位, AE_Cklx) & " , " &
                    Format(DownPoint.y / CadParameters.単位, AE_Cklx)
                ' The comparison uses the formatted text, so two picks that round to the same
                ' digits are rejected as the same point.
                If Cad_Z_XY = Lb_CADZ1.Text Then
                    Activate()
                    Msg_Box(Lb_Msg, "基点１と同一点は選べません。OK?", 0)
                    Exit Sub
                End If
                H_GetPoi(1)(0).x = DownPoint.x
                H_GetPoi(1)(0).y = DownPoint.y

                Lb_CADZ2.Text = Cad_Z_XY
                Key_EnableCtrl = "0,0,1,0,0"
                Enable_Ctrl(Key_EnableCtrl)
                Form_Activate_Timer("断面から座標計算", ActTime)
                基点_Get_Pos = 0
                Me.Cb_基点２.Select()
            End If

        End If

        Exit Sub
L0:

        Msg_Box(Lb_Msg, "Error cad_get_LButtonDblck(断面から座標計算)", 1)

    End Sub
    Private Sub cad_get_LButtonDblck(ByVal vw As View, ByVal DownPoint As DPoint) Handles cad_get.LButtonDblck
        Invoke(New Dele_LButtonDown(AddressOf LButtonDblck), New Object() {vw, DownPoint})
    End Sub

    ''' <summary>
    ''' Enter looks up every sheet row with the typed station name and lists them, because one name
    ''' can occur more than once.
    ''' </summary>
    Private Sub Cb_基点１_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Cb_基点１.KeyPress
        Try
            If e.KeyChar = Chr(13) Then
                ' Restores the saved flags, which the GotFocus handlers of other inputs may have
                ' changed.
                Enable_Ctrl(Key_EnableCtrl)
                e.Handled = True
                Dim Tno As Excel.Worksheet
                Dim Input_Sten As String
                Dim FmData() As Point3D
                Input_Sten = Cb_基点１.Text
                If Input_Sten = "" Then
                    Exit Sub
                End If
                Tno = Z1xlapp.ActiveSheet
                FmData = Same_Sten_Get_Tbl(Z1xlapp, Input_Sten)
                Marshal.ReleaseComObject(Tno)
                If FmData IsNot Nothing Then

                    Cb_基点１.Items.Clear()
                    G_SokPoi(0) = FmData

                    For i As Integer = 0 To FmData.Length - 1

                        Cb_基点１.Items.Add(FmData(i).sten)
                    Next
                    ' Setting index 0 fires SelectedIndexChanged, which copies that row into
                    ' H_GetPoi(0)(1).
                    Cb_基点１.SelectedIndex = 0
                Else
                    Activate()
                    Msg_Box(Lb_Msg, "入力された測点は存在しません。OK?", 0)

                    Lb_Clear(Lb_Fm1_x, Lb_Fm1_y, Lb_Fm1_z)
                    Cb_基点１.Text = ""
                End If
            End If
        Catch ex As Exception
            Msg_Box(Lb_Msg, ex.Message & " Cb_基点１_KeyPress", 1)
        End Try

    End Sub

    Private Sub Cb_基点２_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Cb_基点２.KeyPress
        Try
            If e.KeyChar = Chr(13) Then
                Enable_Ctrl(Key_EnableCtrl)
                e.Handled = True
                ' Matching names are compared as text before any sheet lookup.
                If Cb_基点２.Text = Cb_基点１.Text Then
                    Activate()
                    Msg_Box(Lb_Msg, "基点１と同一点は選べません。OK?", 0)
                    Cb_基点２.Text = ""
                    Exit Sub
                End If

                Dim Tno As Excel.Worksheet
                Dim Input_Sten As String
                Dim FmData() As Point3D
                Input_Sten = Cb_基点２.Text
                If Input_Sten = "" Then
                    Exit Sub
                End If
                Tno = Z1xlapp.ActiveSheet
                FmData = Same_Sten_Get_Tbl(Z1xlapp, Input_Sten)
                Marshal.ReleaseComObject(Tno)

                If FmData IsNot Nothing Then
                    Cb_基点２.Items.Clear()
                    G_SokPoi(1) = FmData

                    For i As Integer = 0 To FmData.Length - 1

                        Cb_基点２.Items.Add(FmData(i).sten)

                    Next
                    Cb_基点２.SelectedIndex = 0
                Else
                    Activate()
                    Msg_Box(Lb_Msg, "入力された測点は存在しません。OK?", 0)
                    Cb_基点２.Text = ""
                End If
            End If
        Catch ex As Exception
            Msg_Box(Lb_Msg, ex.Message & " Cb_基点２_KeyPress", 1)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the chosen row into the base 1 sheet point and, when both bases are named, has
    ''' Pric_Chk validate the pair before the target step is enabled.
    ''' </summary>
    Private Sub Cb_基点１_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_基点１.SelectedIndexChanged
        Dim index As Integer
        Dim Ret As Integer
        Try

            index = Cb_基点１.SelectedIndex
            If index < 0 Then
                Exit Sub
            Else
                H_GetPoi(0)(1) = G_SokPoi(0)(index)

                If Cb_基点１.Text <> "" AndAlso Cb_基点２.Text <> "" Then
                    ' A result of -9 means the pair failed; both base inputs stay enabled so
                    ' another duplicate row can be chosen.
                    Ret = Pric_Chk(H_GetPoi, 36, False)
                    If Ret = -9 Then
                        Activate()
                        Dim s As String
                        ' When either name has several rows, the message says which one, because a
                        ' different row may make the pair valid.
                        If G_SokPoi(0).Length > 1 OrElse G_SokPoi(1).Length > 1 Then

                            If G_SokPoi(0).Length > 1 AndAlso G_SokPoi(1).Length > 1 Then
                                s = "基点１、基点２とも同じ測点名で複数の登録があります。"
                            ElseIf G_SokPoi(0).Length > 1 Then
                                s = "基点１には同じ測点名で複数の登録があります。"
                            Else
                                s = "基点２には同じ測点名で複数の登録があります。"
                            End If

                            Msg_Box(Lb_Msg, "基点１、基点２の関係に誤りがあります。" & vbCrLf & vbCrLf & s & vbCrLf & "選択を変更してみてください。", 0)
                        Else

                            Msg_Box(Lb_Msg, "基点１、基点２の関係に誤りがあります。OK?", 0)
                        End If
                        Key_EnableCtrl = "0,1,1,0,0"
                    Else
                        Key_EnableCtrl = "0,1,1,1,0"
                    End If
                Else

                    ' With only base 1 named, just the base 1 input stays enabled.
                    Key_EnableCtrl = "0,1,0,0,0"
                End If
                Dsp_DZFm_Data_CB(H_GetPoi(0)(1), Cb_基点１, Lb_Fm1_x, Lb_Fm1_y, Lb_Fm1_z, MakeFormatPattern(XlsSettings.桁数))


                Enable_Ctrl(Key_EnableCtrl)
                Cb_基点１.SelectAll()
            End If
        Catch ex As Exception
            Msg_Box(Lb_Msg, ex.Message & " Cb_基点１_SelectedIndexChanged", 1)

        End Try

    End Sub

    ''' <summary>
    ''' Same check as for base 1; when base 1 has no text the flags are left unchanged and only the
    ''' labels are updated.
    ''' </summary>
    Private Sub Cb_基点２_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_基点２.SelectedIndexChanged
        Dim Ret As Integer
        Dim index As Integer
        Try


            index = Cb_基点２.SelectedIndex
            If index < 0 Then
                Exit Sub
            Else
                H_GetPoi(1)(1) = G_SokPoi(1)(index)
                If Cb_基点１.Text <> "" AndAlso Cb_基点２.Text <> "" Then
                    Ret = Pric_Chk(H_GetPoi, 36, False)
                    If Ret = -9 Then
                        Activate()
                        Dim s As String
                        If G_SokPoi(0).Length > 1 OrElse G_SokPoi(1).Length > 1 Then

                            If G_SokPoi(0).Length > 1 AndAlso G_SokPoi(1).Length > 1 Then
                                s = "基点１、基点２とも同じ測点名で複数の登録があります。"
                            ElseIf G_SokPoi(0).Length > 1 Then
                                s = "基点１には同じ測点名で複数の登録があります。"
                            Else
                                s = "基点２には同じ測点名で複数の登録があります。"
                            End If

                            Msg_Box(Lb_Msg, "基点１、基点２の関係に誤りがあります。" & vbCrLf & vbCrLf & s & vbCrLf & "選択を変更してみてください。", 0)

                        Else
                            Msg_Box(Lb_Msg, "基点１、基点２の関係に誤りがあります。OK?", 0)
                        End If
                        Key_EnableCtrl = "0,1,1,0,0"
                        Enable_Ctrl(Key_EnableCtrl)
                    Else
                        Key_EnableCtrl = "0,1,1,1,0"
                        Enable_Ctrl(Key_EnableCtrl)
                        ' After a valid pair, focus moves to the target name input.
                        Cb_求点.Select()
                    End If
                End If
                Dsp_DZFm_Data_CB(H_GetPoi(1)(1), Cb_基点２, Lb_Fm2_x, Lb_Fm2_y, Lb_Fm2_z, MakeFormatPattern(XlsSettings.桁数))
            End If
        Catch ex As Exception
            Msg_Box(Lb_Msg, ex.Message & " Cb_基点２_SelectedIndexChanged", 1)
        End Try

    End Sub
    Private Sub Cb_求点_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_求点.SelectedIndexChanged
        On Error GoTo L0
        Dim index As Integer
        index = Cb_求点.SelectedIndex
        ' The flags set for an empty name are applied only when an item is selected.
        If Cb_求点.Text = "" Then
            Key_EnableCtrl = "0,0,0,1,1"
        End If

        If index < 0 Then
            Exit Sub
        End If
        Enable_Ctrl(Key_EnableCtrl)


        Exit Sub
L0:

        Msg_Box(Lb_Msg, "Error Cb_求点_SelectedIndexChanged(断面から座標計算)", 1)

    End Sub

    ''' <summary>
    ''' Enter accepts a target name only when no station of that name exists in the sheet, and then
    ''' enables every input, including import.
    ''' </summary>
    Private Sub Cb_求点_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Cb_求点.KeyPress

        On Error GoTo L0
        Dim errmode As Integer
        If e.KeyChar = Chr(13) Then
            e.Handled = True
            errmode = 1
            Dim WK_求点 As String
            Dim Ret As Integer
            WK_求点 = Cb_求点.Text
            If WK_求点 = "" Then
                Exit Sub
            End If
            Ret = Same_Sten_Chk(Z1xlapp, WK_求点)
            If Ret = -9 Then
                Activate()
                Msg_Box(Lb_Msg, "同一測点名が存在します。OK?", 0)
                Exit Sub
            End If

            Key_EnableCtrl = "1,1,1,1,1"
            Enable_Ctrl(Key_EnableCtrl)
            Bt_新取込み.Select()
            errmode = 2
        Else
            ' Other keys are replaced with an empty value until a target point has been clicked.
            If Lb_CAD_to.Text = "" Then
                e.KeyChar = ""
                Msg_Box(Lb_Msg, "求点の位置をｸﾘｯｸしてから、測点名を入力してください。OK?", 0)

            End If
        End If


        Exit Sub
L0:
        Select Case errmode
            Case 1, 2
        End Select

        Msg_Box(Lb_Msg, "Error Cb_求点_KeyPress(断面から座標計算)", 1)


    End Sub
    Private Sub Tb_比高_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_比高.KeyPress
        On Error GoTo L0
        Dim errmode As Integer
        Dim Pnt As DPoint
        Dim Hikou As Double
        If e.KeyChar = Chr(13) Then
            Enable_Ctrl(Key_EnableCtrl)
            e.Handled = True
            errmode = 1
            ' A failed parse jumps to L0 with errmode 1, which shows an input message and resets
            ' the height to 0.
            Hikou = Double.Parse(Tb_比高.Text)
            errmode = 2
            Pnt = New DPoint
            ' The height is applied to the stored CAD pick of the target, so the point does not
            ' need to be clicked again.
            Pnt.x = H_GetPoi(2)(0).x
            Pnt.y = H_GetPoi(2)(0).y

            chgxldata = ComputeExcelCoordinates(Pnt, Double.Parse(Tb_比高.Text), H_GetPoi)
            Dsp_DZTo_Data(chgxldata, Lb_To_x, Lb_To_y, Lb_To_z)
            H_GetPoi(2)(1) = ToPoint3D(chgxldata)
            Bt_新取込み.Select()
        End If
        Exit Sub
L0:
        Select Case errmode
            Case 1
                Msg_Box(Lb_Msg, "比高の入力に誤りがあります。OK?", 0)
                Tb_比高.Text = "0"
                Exit Sub
            Case 2
        End Select
        Msg_Box(Lb_Msg, "Error Tb_比高_KeyPress(断面から座標計算)", 1)

    End Sub

    ''' <summary>
    ''' Writes the current target to the next sheet row, adds it to the sheet index and draws its
    ''' station mark in CAD.
    ''' </summary>
    Private Sub Bt_新取込み_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_新取込み.Click
        On Error GoTo L0

        Dim ActSheetEntNo As Integer
        If runapp.xldoc = -9 Then
            Msg_Box(Lb_Msg, "ｴﾗｰ　ﾃﾞｰﾀｼｰﾄがありません。OK?", 0)
            Exit Sub
        End If
        ActSheetEntNo = Get_ActId(Z1xlapp)
        If XLIdx(ActSheetEntNo).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg,
             "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If
        If Cb_求点.Text = "" Then
            Msg_Box(Lb_Msg, "測点を入力して下さい。OK?", 0)
            Exit Sub
        End If

        If Lb_To_x.Text = "" Then
            Exit Sub
        End If
        Dim Put_Tno As Excel.Worksheet

        Put_Tno = Z1xlapp.ActiveSheet
        shtName = Put_Tno.Name
        Marshal.ReleaseComObject(Put_Tno)
        ' For example, if the index entry holds 10 in ctrl(0), the record is written to row 12.
        SetLineNo = XLIdx(ActSheetEntNo).ctrl(0) + 2
        Dim sid As Integer
        'ﾃﾞ-ﾀの格納


        sid = Cb_求点.SelectedIndex
        If sid < 0 Then
            sid = 0
        End If

        ' The sheet record is built again from H_GetPoi row 2 with the typed name and the
        ' displayed z text.
        chgxldata = GetXYZ_GetP(H_GetPoi, Cb_求点.Text, 2, Lb_To_z.Text, 1)

        ' IntStep is -100 while cells are written and goes back to 100 afterwards, on the error
        ' path as well.
        M_form.IntStep = -100
        WritePointCells(Z1xlapp, chgxldata, SetLineNo)
        ' A -9 result from the index update is sent to the error path, and SetLineNo is not
        ' advanced.
        If XLS_shtidex_add(ActSheetEntNo, chgxldata, SetLineNo) <> -9 Then
        Else
            GoTo L0
        End If
        SetLineNo = SetLineNo + 1

        M_form.IntStep = 100
        cad_get.RemoveAllPointMark()
        ' When 測点描画 is 15 the CAD label also shows the z value after the name.
        If CadParameters.測点描画 = 15 Then
            WriteCadStationMarks(Z1cddoc, H_GetPoi(2), Cb_求点.Text & " : " & Lb_To_z.Text)
        Else
            WriteCadStationMarks(Z1cddoc, H_GetPoi(2), Cb_求点.Text)
        End If
        ' After import only the target name and height stay enabled, ready for the next point with
        ' the same bases.
        Key_EnableCtrl = "0,0,0,1,1"
        Enable_Ctrl(Key_EnableCtrl)

        Tb_比高.Text = "0"

        Exit Sub
L0:
        M_form.IntStep = 100

        Msg_Box(Lb_Msg, "Error Bt_新取込み_Click(断面から座標計算)" & JmpErrMsg.ErrMsg, 1)


    End Sub

    Private Sub Bt_クリア_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_クリア.Click
        cad_get.RemoveAllPointMark()

        Form_Clear()
        基点_Get_Pos = 0
        Key_EnableCtrl = "0,0,0,0,0"
        Enable_Ctrl(Key_EnableCtrl)

    End Sub
    Private Sub Cb_求点_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cb_求点.GotFocus
        ' Enables only the name input, so import stays disabled until Enter confirms the name.
        Enable_Ctrl("0,0,0,1,0")
    End Sub
    Private Sub Tb_比高_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tb_比高.GotFocus
        Enable_Ctrl("0,0,0,0,1")
    End Sub


    ''' <summary>
    ''' Applies a five-flag string: "0" disables the input at that KeyNo position and any other
    ''' value enables it; with fewer than five fields the error label is shown and only the earlier
    ''' inputs have changed.
    ''' </summary>
    Private Sub Enable_Ctrl(ByVal ONFF As String)
        On Error GoTo L0


        Dim key() As String
        key = ONFF.Split(New Char() {","c})
        If key(KeyNo.新取込み) = "0" Then
            Bt_新取込み.Enabled = False
        Else
            Bt_新取込み.Enabled = True
        End If
        If key(KeyNo.Cb_基点1) = "0" Then
            Cb_基点１.Enabled = False
        Else
            Cb_基点１.Enabled = True
        End If
        If key(KeyNo.Cb_基点2) = "0" Then
            Cb_基点２.Enabled = False
        Else
            Cb_基点２.Enabled = True
        End If
        If key(KeyNo.Cb_求点) = "0" Then
            Cb_求点.Enabled = False
        Else
            Cb_求点.Enabled = True
        End If
        If key(KeyNo.Tb_比高) = "0" Then
            Tb_比高.Enabled = False
        Else
            Tb_比高.Enabled = True
        End If

        Exit Sub

L0:
        Msg_Box(Lb_Msg, "Error Enable_Ctrl(断面から座標計算)", 1)
    End Sub

    Friend Sub Lb_Msg_Click(sender As Object, e As EventArgs) Handles Lb_Msg.Click

        ' The label stays visible while xlHld is -100 or a timed message is still pending.
        If runapp.xlHld = -100 Then
            Exit Sub
        End If

        If Public_Timer_Msg.Msg <> "" Then
            Exit Sub
        End If

        Lb_Msg.Visible = False
    End Sub
End Class
