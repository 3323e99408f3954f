' Sends computed route geometry (plan, profile, cross-section and IP lines) to the zwDrawCAD
' drawing. Each output button fills the shared AnswerPCad and CntPCad fields. It then either draws
' at once at true coordinates, or sets CadDrawMode and prompts the user to click a placement
' point. The CAD tool's LButtonDown event is moved onto the form thread, snapped, and draws
' whatever output CadDrawMode names; the value -999 means nothing is waiting. The Activated
' handler watches the Excel and CAD state to connect or drop the CAD tool, and the DisConnect
' event disables the output buttons and cancels any pending placement.
Imports zwDrawCAD

Partial Public Class 路線計算
    Inherits CommonForm

    ''' <summary>
    ''' Document that every output handler passes, with its Application, to CAD_getdat before
    ''' drawing, and the target of each CAD_pdrw_Line call.
    ''' </summary>
    Friend Z1cddoc As zwDrawCAD.Document

    ''' <summary>
    ''' Passed with the selected cross-section station index to OudLine_Get each time a
    ''' cross-section click is drawn.
    ''' </summary>
    Private OudCBID() As Integer
    Private AnswerPCad() As Point3D  '出力座標系XYZ値（H,J平面・縦断・横断)
    ''' <summary>
    ''' Set by the plan and profile handlers and read back in LButtonDown, so a click draws relative
    ''' to the last button pressed.
    ''' </summary>
    Private CntPCad As Point3D    '出力配置点
    Private Delegate Sub Ans_Btn_Ctl_Dele(ByVal Para() As Boolean)
    Private Structure LineValidatingCell
        Friend Text As String
        Friend Cell As System.Windows.Forms.DataGridViewCell
    End Structure
    '平面・縦断・横断の出力

    Private Sub Bt_平面出力_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
Handles Bt_H右.Click, Bt_H左.Click, Bt_Hｾﾝﾀｰ.Click, Bt_H任意.Click
        ' Shared by the four plan buttons. The sender's Name picks which line to build, so the
        ' names in the Select must match the designer names exactly.
        Dim Ans_XYZ() As Point3D
        Try
            'CADとのデータリンク
            Call CAD操作.CAD_getdat(Z1cddoc, Z1cddoc.Application)
            ' Double.Parse throws on an empty or non-numeric station length; the Catch reports it
            ' and nothing is drawn.
            Dim stlen As Double = Double.Parse(Tb_StenLen.Text)
            Dim bindS As BindingSource = BrakeGrid.DataSource
            ' These brake-grid points are used only to resolve the start and end station text
            ' below.
            Ans_XYZ = BSource_to_xyz(bindS, LineCal.ﾌﾞﾚｰｷ)
            Dim BtnNa As String = DirectCast(sender, Button).Name
            Select Case BtnNa
                Case "Bt_Hｾﾝﾀｰ"
                    AnswerPCad = Ans_PCad_Make(OutData, LineCurveFlag.Cent)
                Case "Bt_H左"
                    AnswerPCad = Ans_PCad_Make(OutData, LineCurveFlag.L)    '配列の向きが逆なので左右を逆にする
                Case "Bt_H右"
                    AnswerPCad = Ans_PCad_Make(OutData, LineCurveFlag.R)
                Case "Bt_H任意"
                    AnswerPCad = Ans_PCad_Make(OutData, LineCurveFlag.任意測点)
            End Select
            ' The single-curve conversion is skipped for the arbitrary-station button, which keeps
            ' its raw points.
            If (Rb_単曲線.Checked = True) Then
                If (DirectCast(sender, Button).Name <> "Bt_H任意") Then
                    AnswerPCad = Line_Write_JG_Set(AnswerPCad)
                End If
            End If '単曲線追加チェック欄
            Dim fstaSten As String = GetDspSten_From_CB(OutXYZ, Cb_StSten.Text, stlen, Ans_XYZ)
            Dim fedSten As String = GetDspSten_From_CB(OutXYZ, Cb_EdSten.Text, stlen, Ans_XYZ)
            ' Points are cut to the span between the start and end stations, and the placement
            ' point is then derived from the same span.
            AnswerPCad = Sok_Segment_Chk(OutXYZ, AnswerPCad, fstaSten, fedSten, stlen)  '施工延長内のPolyLineのみ
            CntPCad = CntPCad_Get(OutXYZ, OutData, fstaSten, fedSten, stlen)
            ' With coordinate placement the lines are drawn immediately, with an empty Point3D as
            ' base and no click point. Resetting the mode to -999 makes a later click draw
            ' nothing.
            If (Rb_座標位置.Checked = True) Then
                If (DirectCast(sender, Button).Name = "Bt_H任意") Then
                    CAD_pdrw_Line(AnswerPCad, New Point3D, Z1cddoc, ShiftId, stlen, Out_Pat_Get_SokPat, 0, Nothing, True)
                Else
                    CAD_pdrw_Line(AnswerPCad, New Point3D, Z1cddoc, ShiftId, stlen, Out_Pat_Get_SokPat, 0, Nothing, Rb_直線.Checked)
                End If
                CadDrawMode = -999
                Call mmsg_Off()
            Else
                ' Otherwise drawing waits for LButtonDown. The arbitrary-station button keeps its
                ' own mode so the click handler always passes True as the last argument.
                If (DirectCast(sender, Button).Name = "Bt_H任意") Then
                    CadDrawMode = LineCurveFlag.任意測点
                Else
                    CadDrawMode = LineCurveFlag.平面
                End If
                Lb_mmsg.Visible = True
                Lb_mmsg.Text = "配置点をクリックして下さい。"
                Lb_mmsg.BackColor = Color.FromArgb(255, 115, 250, 120)
            End If
        Catch ex As Exception
            Call Line_Lb_Msg(ex.Message & " Bt_平面出力_Click", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    Private Sub Bt_縦断出力_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
Handles Bt_J右.Click, Bt_J左.Click, Bt_Jｾﾝﾀｰ.Click
        ' Profile output always waits for a placement click; there is no immediate coordinate mode
        ' here.
        Try
            'CADとのデータリンク
            Call CAD操作.CAD_getdat(Z1cddoc, Z1cddoc.Application)
            Dim stlen As Double = Double.Parse(Tb_StenLen.Text)
            Dim bindS As BindingSource = BrakeGrid.DataSource
            Dim Ans_XYZ() As Point3D = BSource_to_xyz(bindS, LineCal.ﾌﾞﾚｰｷ)
            ' Centre points are built for every button because the side profiles are computed
            ' against them in Ans_PCad_Make_J.
            Dim C_rawD() As Point3D = Ans_PCad_Make(OutData, LineCurveFlag.Cent)
            Dim BtnNa As String = DirectCast(sender, Button).Name
            Select Case BtnNa
                Case "Bt_Jｾﾝﾀｰ"
                    AnswerPCad = Ans_PCad_Make_JCent(C_rawD, stlen)
                Case "Bt_J左"
                    Dim L_rawD() As Point3D = Ans_PCad_Make(OutData, LineCurveFlag.L)
                    ' Only the side point sets go through Kak_P_Chk; the centre path does not.
                    Call Kak_P_Chk(L_rawD)
                    AnswerPCad = Ans_PCad_Make_J(C_rawD, L_rawD, stlen)  '配列の向きが逆なので左右を逆にする
                Case "Bt_J右"
                    Dim R_rawD() As Point3D = Ans_PCad_Make(OutData, LineCurveFlag.R)
                    Call Kak_P_Chk(R_rawD)
                    AnswerPCad = Ans_PCad_Make_J(C_rawD, R_rawD, stlen)
            End Select
            ' Unlike the plan output, which tests the single-curve option, this conversion follows
            ' the straight-line option.
            If (Rb_直線.Checked = False) Then
                AnswerPCad = Line_Write_JG_Ver(AnswerPCad)
            End If
            Dim fstaSten As String = GetDspSten_From_CB(OutXYZ, Cb_StSten.Text, stlen, Ans_XYZ)
            Dim fedSten As String = GetDspSten_From_CB(OutXYZ, Cb_EdSten.Text, stlen, Ans_XYZ)
            AnswerPCad = Sok_Segment_Chk(OutXYZ, AnswerPCad, fstaSten, fedSten, stlen)
            ' The base point is the first point left after trimming; if trimming leaves an empty
            ' array this index throws and the Catch reports it.
            CntPCad = AnswerPCad(0)
            CadDrawMode = LineCurveFlag.縦断
            Lb_mmsg.Visible = True
            Lb_mmsg.Text = "配置点をクリックして下さい。"
            Lb_mmsg.BackColor = Color.FromArgb(255, 115, 250, 120)
        Catch ex As Exception
            Call Line_Lb_Msg(ex.Message & " Bt_縦断出力_Click", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    Private Sub Bt_横断出力_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
Handles Bt_横断出力.Click
        Try
            'CADとのデータリンク
            Call CAD操作.CAD_getdat(Z1cddoc, Z1cddoc.Application)
            ' Nothing is computed here. Each click in LButtonDown builds one station's lines from
            ' the combo box's selected index, so drawing starts from whichever station is
            ' selected.
            CadDrawMode = LineCurveFlag.横断
            Lb_mmsg.Visible = True
            Lb_mmsg.Text = "配置点をクリックして下さい。"
            Lb_mmsg.BackColor = Color.FromArgb(255, 115, 250, 120)
        Catch ex As Exception
            Call Line_Lb_Msg(ex.Message & " Bt_横断出力_Click", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    Private Sub Bt_IP出力_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_IP出力.Click
        Try
            Dim bindS As BindingSource = DGView_線形.DataSource
            Dim Ans_XYZ() As Point3D = BSource_to_xyz(bindS, LineCal.線形)
            ' The empty check runs before the CAD link, so no CAD call is made when the grid has
            ' no rows or its first station is blank.
            If Ans_XYZ Is Nothing OrElse Ans_XYZ(0).sten = "" Then
                Call Line_Lb_Msg("出力するﾃﾞｰﾀがありません。OK?", MessageControl.通常ｴﾗｰ)
                Exit Sub
            End If
            Call CAD操作.CAD_getdat(Z1cddoc, Z1cddoc.Application)  'ＣＡＤへのデータリンク
            AnswerPCad = Ans_XYZ
            If (Rb_IP座標位置.Checked = True) Then
                ' IP lines are drawn with zero station length and pattern "0", unlike the plan
                ' outputs.
                Call CAD操作.CAD_pdrw_Line(AnswerPCad, New Point3D, Z1cddoc, ShiftId, 0, "0", 0, Nothing, True)
            Else
                CadDrawMode = LineCurveFlag.IP平面
                Lb_mmsg.Visible = True
                Lb_mmsg.Text = "配置点をクリックして下さい。"
                Lb_mmsg.BackColor = Color.FromArgb(255, 115, 250, 120)
            End If
        Catch ex As Exception
            Call Line_Lb_Msg(ex.Message & " Bt_IP出力_Click", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    Private Sub Pg_結果_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pg_結果.MouseEnter
        ' Moving over the results page reruns the activation check, so the connection state
        ' refreshes without the form losing focus.
        Call 路線計算_Activated(Nothing, Nothing)
    End Sub

    Private Sub 路線計算_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim handle As Long, retVal As Long
        If (runapp.xlHld = -100) Then : Exit Sub
        End If 'excel起動せず
        ' When the Excel side reports -9, the CAD tool is disconnected first, End_Ope(-999) runs,
        ' and the method returns before any CAD check.
        If (runapp.xldoc = -9 Or runapp.xlapp = -9) Then
            If CAD_Con_Flg = True Then
                CAD_Con_Flg = False
                cad_get.DisConnect()         'CAD_Tool 切断
                cad_get = Nothing
            End If
            Call End_Ope(-999) : Exit Sub
        Else
            If (Me.TopMost = False) Then : Me.TopMost = True
            End If
        End If
        If (runapp.cdapp = -9 Or runapp.cddoc = -9) Then
            'CADが閉じられた場合
            If CAD_Con_Flg = True Then
                CAD_Con_Flg = False
                cad_get.DisConnect()         'CAD_Tool 切断
                cad_get = Nothing
            End If
            ' CEndFlg is cleared here, so the message and the disabling of the IP-get button
            ' happen once per CAD close.
            If CEndFlg = True Then  'CADEND時
                CEndFlg = False
                Bt_IPGet.Enabled = False
                Call Line_Lb_Msg("CADと切断されたため、CADへの出力は行えません。OK?", MessageControl.通常ｴﾗｰ)
            End If
        Else
            ' Connection is tried only while disconnected. Connect's result is kept as the flag,
            ' so a failed attempt is retried on the next activation.
            If (CAD_Con_Flg = False) Then
                With Me
                    CAD_Con_Flg = .cad_get.Connect()   'CAD_Tool 接続
                    Call Ans_Btn_Ctl(ParaSet) 'IP点以外ボタン制御
                End With
            End If
            ' The window is found by the title "路線計算", so this depends on the form's caption
            ' matching exactly.
            handle = API関係.FindWindow(vbNullString, "路線計算")
            retVal = API関係.SetForegroundWindow(handle)
        End If
    End Sub

    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect
        Dim Ttl As String
        Dim wkBl() As Boolean
        ' Control changes go through Invoke so the controls are touched on the form's thread.
        Try
            If CAD_Con_Flg = True Then
                Try
                    ' Eight False flags turn the output buttons off while the CAD is gone.
                    wkBl = New Boolean() {False, False, False, False, False, False, False, False}
                    Call Invoke(Ans_Btn_Dele, New Object() {wkBl})
                    ' A pending placement is cancelled only when the prompt shows text, and the
                    ' label colour is restored to match OperationHelpMenu.
                    If (Lb_mmsg.Text <> "") Then
                        CadDrawMode = -999
                        Call Lb_Msg_Set(Lb_mmsg, "")
                        If (OperationHelpMenu = 1) Then
                            Call Lb_Msg_Color_Set(Lb_mmsg, Color.FromKnownColor(KnownColor.Control))
                        Else
                            Call Lb_Msg_Color_Set(Lb_mmsg, Color.FromArgb(255, 240, 210, 240))
                        End If
                    End If
                    Ttl = Text
                    Call Invoke(New Dele_DisConnect(AddressOf DisConnect), New Object() {vw, Ttl})
                Catch ex As Exception
                    Call Line_Lb_Msg(ex.Message & " DisConnect_Dele", MessageControl.異常ｴﾗｰ)
                End Try
                ' The flag is cleared outside the inner Try, so even if the invoked calls fail the
                ' form treats CAD as disconnected and Activated will reconnect.
                CAD_Con_Flg = False
                End If
        Catch ex As Exception
            Call Line_Lb_Msg(ex.Message & " cad_get_DisConnect", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    Private Sub LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)
        '座標点は中心杭を仮定
        Dim stlen As Double
        ' SokuType is captured before On Error, so the error path restores the coordinate system
        ' to its value on entry.
        Dim SokuType As Integer = CadParameters.座標系
        On Error GoTo lblerr
        'スナップ機能を利かせる
        If vw.Document.Snap.Snapping(DownPoint, vw) = True Then
            ' Nothing happens unless Snapping returns True; -999 means no output is waiting.
            If CadDrawMode <> -999 Then
                stlen = Double.Parse(Tb_StenLen.Text)
                SokuType = CadParameters.座標系
                Select Case CadDrawMode
                    Case LineCurveFlag.IP平面
                        ' IP lines are placed relative to their own first point.
                        Call CAD_pdrw_Line(AnswerPCad, AnswerPCad(0), Z1cddoc, ShiftId, 0, "0", LineCurveFlag.IP平面, DownPoint, True)
                    Case LineCurveFlag.平面
                        Call CAD_pdrw_Line(AnswerPCad, CntPCad, Z1cddoc, ShiftId, stlen, _
                                Out_Pat_Get_SokPat, LineCurveFlag.平面, DownPoint, Rb_直線.Checked)
                    Case LineCurveFlag.任意測点
                        Call CAD_pdrw_Line(AnswerPCad, CntPCad, Z1cddoc, ShiftId, stlen, _
                                Out_Pat_Get_SokPat, LineCurveFlag.平面, DownPoint, True)
                    Case LineCurveFlag.縦断
                        ' Profile and cross-section drawing force coordinate system 1 and restore
                        ' it afterwards; lblerr also restores it if drawing fails.
                        CadParameters.座標系 = 1
                        Call CAD_pdrw_Line(AnswerPCad, CntPCad, Z1cddoc, ShiftId, stlen, _
                                Out_Pat_Get_SokPat, LineCurveFlag.縦断, DownPoint, Rb_直線.Checked)
                        CadParameters.座標系 = SokuType
                    Case LineCurveFlag.横断
                        CadParameters.座標系 = 1
                        AnswerPCad = OudLine_Get(OffsetPoints, OudCBID, Cb_横断測点.SelectedIndex, CntPCad, stlen)
                        Call CAD_pdrw_Line(AnswerPCad, CntPCad, Z1cddoc, ShiftId, stlen, _
                                Out_Pat_Get_SokPat, LineCurveFlag.横断, DownPoint, True)
                        CadParameters.座標系 = SokuType
                        ' With three stations and index 0, successive clicks draw stations 0, 1
                        ' and 2. After the third, the index is on the last item, so the mode
                        ' becomes -999 and the prompt hides.
                        If (Cb_横断測点.SelectedIndex < Cb_横断測点.Items.Count - 1) Then
                            Cb_横断測点.SelectedIndex += 1
                        Else
                            CadDrawMode = -999
                        End If
                End Select
                ' Only cross-section output stays armed after a click; every other mode draws
                ' once.
                If CadDrawMode = LineCurveFlag.横断 Then
                    Lb_mmsg.Text = "次の配置点をクリックして下さい。"
                Else
                    CadDrawMode = -999
                    Call mmsg_Off()
                End If
            End If
        End If
        Exit Sub
lblerr: 'On Error GoTo の行き先
        CadParameters.座標系 = SokuType
        ' A stored JmpErrMsg message is shown when set; otherwise a generic one is shown.
        If JmpErrMsg.ErrMsg = "" Then
            Call Line_Lb_Msg("Error cad_get_LButtonDown", MessageControl.異常ｴﾗｰ)
        Else
            Call Line_Lb_Msg(JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        End If
    End Sub

    Private Sub cad_get_LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDown
        ' Invoke is synchronous, so the CAD event waits until LButtonDown finishes on the form
        ' thread.
        Invoke(New Dele_LButtonDown(AddressOf LButtonDown), New Object() {vw, DownPoint})
    End Sub

    Private Delegate Sub Del_For_Msg()
    Private Delegate Sub MsgOff()
    Private Sub mmsg_Off()
        Try
            ' Called after an immediate draw and after a completed click, so no prompt is left
            ' showing once nothing is pending.
            Lb_mmsg.Text = ""
            Lb_mmsg.Visible = False
        Catch ex As Exception
            Call Line_Lb_Msg(ex.Message & " ", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

End Class
