' Computes and draws the slope distance from two picked base points to a placement point, running
' CAD mouse events against the active data sheet. Double-clicks in the CAD view pick base point 1
' and then base point 2, alternating through 基点_Get_Pos and storing the candidates in H_GetPoi. A
' single click then snaps a placement point, computes horizontal distance, gradient and slope
' distance through ZZH_Calc_Jmp and writes the result to the CAD document. CAD event handlers
' marshal their work onto the form's thread with Invoke, and MsgProp drives the guidance label
' through Lb_Msg_Ctrl.
Imports zwDrawCAD
Imports System.Math

Public Class 斜距離作図
    Inherits CommonForm

#Region " Windows フォーム デザイナ                     "

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

#End Region

    Friend M_form As fm_main
    Friend Z1xlapp As Excel.Application
    Friend Z1cddoc As Document
    Friend WithEvents cad_get As Tool
    ''' <summary>
    ''' Slot 0 holds the base point 1 candidates and slot 1 the base point 2 candidates, both filled
    ''' by double-clicks. Slot 2 holds the one-element placement point built on each single click.
    ''' </summary>
    Friend H_GetPoi As Point3D()() 'ダイアログボックスに受渡するための地点保管
    Friend ChangedXlData As spacsv
    Enum MsgCtrl
        初期 = 0
        指示 = 1
        直線 = 2
        曲線 = 3
    End Enum
    ''' <summary>
    ''' Index 0 is base point 1 and index 1 is base point 2.
    ''' </summary>
    Friend SetLineNo As Integer
    ''' <summary>
    ''' 0 means the next accepted double-click sets base point 1, and 1 means it sets base point 2.
    ''' </summary>
    Friend 基点_Get_Pos As Integer ' 基点_Getの座標値位置
    Friend CadConnected As Boolean = False  ' True ならＣＡＤコマンド実行 一度でも座標取得した事
    ''' <summary>
    ''' Nonzero after a click has written a drawing; the cancel button and the next double-click
    ''' remove that record and store the returned value.
    ''' </summary>
    Private CAD_DB As Integer ' CAD描画木構造レコード番号
    ''' <summary>
    ''' Holds a MsgCtrl value that Lb_Msg_Ctrl_Ope reads to choose the guidance text and colour.
    ''' </summary>
    Private MsgProp As Integer
    Private Sub 斜距離作図_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0

        Cb_基点１.DropDownStyle = ComboBoxStyle.DropDownList
        Cb_基点２.DropDownStyle = ComboBoxStyle.DropDownList
        基点_Get_Pos = 0
        Bt_中止.Focus()
        CancelButton.BringToFront()
        Bt_中止.BringToFront()
        TBox_Keta.Text = Format(CadParameters.桁数, "")
        Lb_Msg.Visible = False
        MsgProp = MsgCtrl.初期
        ' Three slots: base 1, base 2 and the placement point.
        ReDim H_GetPoi(2)

        Fm_Color_Ctl(Me)

        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error 斜距離作図_Load(斜距離作図)", 1)

    End Sub
    Private Sub Bt_中止_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_中止.Click
        On Error GoTo L0

        Hold_Ctrl(200)
        ' The main form is shown again under L1 even when a step here raises an error, because L0
        ' falls through to L1.
        DMY_Write(Z1xlapp, M_form)

        CadConnected = False
        cad_get.RemoveAllPointMark()
        CType(cad_get, ITool).DisConnect()

        GoTo L1
L0:
        Msg_Box(Lb_Msg, "Error Bt_中止_Click(斜距離作図)", 1)

L1:
        M_form.Visible = True
        M_form.Activate()

    End Sub
    Private Delegate Sub Dele_Form_Clear()
    Private Sub Form_Clear()

        ' Control.Invoke runs the clearing on the thread that owns the form's controls, since it
        ' is also called from CAD event paths.
        Invoke(New Dele_Form_Clear(AddressOf Form_Clear_Ope))

    End Sub
    Private Sub Form_Clear_Ope()

        Cb_基点１.Text = "" : Cb_基点１.Items.Clear()
        Lb_Fm1_x.Text = ""
        Lb_Fm1_y.Text = ""
        Lb_Fm1_z.Text = ""

        Cb_基点２.Text = "" : Cb_基点２.Items.Clear()
        Lb_Fm2_x.Text = ""
        Lb_Fm2_y.Text = ""
        Lb_Fm2_z.Text = ""
        Lbb_勾配.Text = ""
        Lbb_距離.Text = ""
        Lbb_斜距離.Text = ""

        CommentLabel.Text = ""

    End Sub
    Private Sub 斜距離作図_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' If any of the runapp handles is -9, the CAD link is dropped and control returns to the
        ' main form.
        If runapp.xlHld = -100 Then Exit Sub
        If runapp.cdapp = -9 Or runapp.cddoc = -9 Or runapp.xldoc = -9 Or runapp.xlapp = -9 Then
            If CadConnected Then
                CadConnected = False
                CType(cad_get, ITool).DisConnect()
                cad_get = Nothing
            End If
            M_form.Visible = True
            M_form.Activate()
            Exit Sub
        End If

        If Me.TopMost = False Then Me.TopMost = True

        ' Connect is retried on each activation until it returns True.
        If CadConnected = False Then CadConnected = cad_get.Connect()

        Dim H As Long
        Dim ER As Long

        H = FindWindow(vbNullString, "斜距離作図")
        ER = SetForegroundWindow(H)
    End Sub
    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect
        If CadConnected = False Then Exit Sub

        Dim P_Text As String = Me.Text
        ' The disconnect work runs on the form's thread, and the title is passed along with the
        ' view.
        Invoke(New Dele_DisConnect(AddressOf DisConnect), vw, P_Text)
        CadConnected = False
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        Dim H As Long
        Dim P_Text As String
        Dim M_val As Integer = m.Msg
        Select Case M_val

            ' For message 163 the base handling runs first, then TopMost is cleared so the window
            ' handle found by title can be passed to CloseWindow.
            Case 163
                MyBase.WndProc(m)
                P_Text = Me.Text
                H = FindWindow(vbNullString, P_Text)
                Me.TopMost = False
                CloseWindow(H)
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub
    Private Sub Ctl_Box_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Closing the form takes the same teardown path as the stop button.
        Bt_中止_Click(Nothing, Nothing)
    End Sub
    Private Sub LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)
        On Error GoTo L0

        Dim DataIdx As Integer
        Dim f_Ret As Double

        Dim Fm1 As Integer
        Dim Fm2 As Integer

        Dim Kouhai As Double
        Dim Zangle As Double
        Dim Tangle As Double
        Dim Length As Double
        Dim SGL_M As String
        Dim SLen As Double

        Dim Knk_ctrl As Boolean
        Dim H_Lng As Double

        Public_Timer_Msg.Label = Lb_Msg
        DeleTimerON = AddressOf Idx_Make_Timer_ON
        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF

        ' Returns early when the line-state check reports -9 and shows its stored message.
        If CheckLineState(DeleTimerON, DeleTimerOFF, Z1xlapp) = -9 Then
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            Exit Sub
        End If

        DataIdx = Get_ActId(Z1xlapp)

        If XLIdx(DataIdx).ctrl(1) <> 1 Then
            Activate()
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        ' Both base points must already be chosen by double-clicks before a placement point is
        ' computed.
        If Cb_基点１.Text = "" Or Cb_基点２.Text = "" Then Exit Sub
        Dim P_Snap As zwDrawCAD.ISnap = vw.Document.Snap
        If P_Snap.Snapping(DownPoint, vw) = False Then Exit Sub

        ' The snapped position is replaced by the nearest data-sheet point, so only sheet
        ' coordinates enter the calculation.
        ChangedXlData = cdget_xldat(DownPoint, DataIdx)                           '指定した座標に近い座標を検索する
        DownPoint = DPoint_CVT(ChangedXlData, DataIdx)

        ReDim Tmp_Data_xyz(0)
        Tmp_Data_xyz(0).sten = ""
        Tmp_Data_xyz(0).x = ChangedXlData.x
        Tmp_Data_xyz(0).y = ChangedXlData.y
        ' z starts at 0 and is overwritten below with the height returned by ZZH_Calc_Jmp.
        Tmp_Data_xyz(0).z = 0
        H_GetPoi(2) = Tmp_Data_xyz
        SGL_M = MakeFormatPattern(XlsSettings.桁数)
        H_Lng = 0
        Knk_ctrl = False
        Fm1 = C_Box_Select_Get(Cb_基点１)
        Fm2 = C_Box_Select_Get(Cb_基点２)

        ' The selected entries of each base combo index straight into their candidate arrays,
        ' because Dsp_Fm_Data fills each combo from the same array in order. The ByRef outputs
        ' receive the horizontal distance (Tangle), gradient (Zangle) and the straight-or-curve
        ' flag (Knk_ctrl).
        f_Ret = ZZH_Calc_Jmp(H_GetPoi(0)(Fm1), H_GetPoi(1)(Fm2), H_GetPoi(2)(0), _
                                       Tangle, Kouhai, Length, _
                                       Zangle, H_Lng, Knk_ctrl)

        Lb_Msg_Set(Lbb_距離, Format(Tangle, SGL_M))
        ' Slope distance is the hypotenuse of horizontal distance and the height difference
        ' between the two bases. For example, with Tangle = 3, z1 = 10 and z2 = 14, it is Sqrt(9 +
        ' 16) = 5.
        SLen = Sqrt((Tangle ^ 2) + (H_GetPoi(1)(Fm2).z - H_GetPoi(0)(Fm1).z) ^ 2)
        Lb_Msg_Set(Lbb_斜距離, Format(SLen, SGL_M))
        Lb_Msg_Set(Lbb_勾配, Format(Zangle, SGL_M))

        H_GetPoi(2)(0).z = f_Ret

        ' Knk_ctrl True reports a straight line between the bases, and False reports a simple
        ' curve.
        If Knk_ctrl Then
            MsgProp = MsgCtrl.直線
            Lb_Msg_Ctrl()
        Else
            MsgProp = MsgCtrl.曲線
            Lb_Msg_Ctrl()
        End If
        ' The new group record number is kept in CAD_DB so that cancel or the next double-click
        ' can remove this drawing.
        CAD_DB = Ret_Grp_DB(Z1cddoc)
        CAD_Wrt_SLen(Z1cddoc, CAD_DB, H_GetPoi(0)(Fm1), H_GetPoi(1)(Fm2), H_GetPoi(2)(0), SLen, Knk_ctrl, DataIdx)

        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error cad_get_LButtonDown(斜距離作図)", 1)

    End Sub
    Private Sub cad_get_LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDown

        Invoke(New Dele_LButtonDown(AddressOf LButtonDown), vw, DownPoint)

    End Sub
    Private Sub LButtonDblck(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)

        Dim DataIdx As Integer = Get_ActId(Z1xlapp)
        If XLIdx(DataIdx).ctrl(1) <> 1 Then
            Activate()
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        On Error GoTo L1
        MsgProp = MsgCtrl.初期
        Lb_Msg_Ctrl()
        ' Any drawing from the previous single click is removed before new base points are picked.
        CAD_DB = CADRemoveAt(Z1cddoc, CAD_DB)

        Dim P_Snap As zwDrawCAD.ISnap = vw.Document.Snap
        If P_Snap.Snapping(DownPoint, vw) = False Then Exit Sub

        ChangedXlData = cdget_xldat(DownPoint, DataIdx)                           '指定した座標に近い座標を検索する
        Dim Sgl_m As String = MakeFormatPattern(XlsSettings.桁数)
        With Me
            Public_Timer_Msg.Label = Lb_Msg
            DeleTimerON = AddressOf Idx_Make_Timer_ON
            DeleTimerOFF = AddressOf Idx_Make_Timer_OFF

            ' A return of 9 means the clicked point was read from the sheet into Tmp_Data_xyz.
            If xls_sten_get(DeleTimerON, DeleTimerOFF, .Z1xlapp, .ChangedXlData, Tmp_Data_xyz) = 9 Then

                If 基点_Get_Pos = 0 Then

                    Form_Clear()
                    ' Picking base 1 clears the whole form first, including any earlier base 2 and
                    ' results.
                    Dsp_Fm_Data(Tmp_Data_xyz, .Cb_基点１, .Lb_Fm1_x, .Lb_Fm1_y, .Lb_Fm1_z, Sgl_m, True, 0)
                    H_GetPoi(0) = Tmp_Data_xyz
                    .Cb_基点１.SelectedIndex = 0
                    基点_Get_Pos = 1

                ElseIf Abs(H_GetPoi(0)(0).x - Tmp_Data_xyz(0).x) < CadParameters.精度 And Abs(H_GetPoi(0)(0).y - Tmp_Data_xyz(0).y) < CadParameters.精度 Then

                    Activate()
                    Msg_Box(Lb_Msg, "基点１と同一点は選べません。OK?", 0)

                Else
                    Dsp_Fm_Data(Tmp_Data_xyz, .Cb_基点２, .Lb_Fm2_x, .Lb_Fm2_y, .Lb_Fm2_z, Sgl_m, True, 0)
                    ' After base 2 is set, position returns to 0, so the next double-click starts
                    ' a new pair.
                    H_GetPoi(1) = Tmp_Data_xyz
                    .Cb_基点２.SelectedIndex = 0
                    基点_Get_Pos = 0

                End If
            Else
                ' Error -100 ends quietly; any other failure goes to the error message under L1.
                If JmpErrMsg.ErrNo <> -100 Then GoTo L1
            End If
        End With

        Exit Sub
L1:
        ' Falls back to a generic message when no specific error text was set.
        If JmpErrMsg.ErrMsg = "" Then
            Msg_Box(Lb_Msg, "Error cad_get_LButtonDblck(斜距離作図)", 1)
        Else
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        End If

    End Sub
    Private Sub cad_get_LButtonDblck(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDblck

        Invoke(New Dele_LButtonDown(AddressOf LButtonDblck), vw, DownPoint)

    End Sub
    Private Sub Cb_基点１_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_基点１.SelectedIndexChanged
        On Error GoTo L0

        Dim Fm1 As Integer = Cb_基点１.SelectedIndex
        Dim Fm2 As Integer = Cb_基点２.SelectedIndex
        If Fm1 < 0 Then Exit Sub
        Dim SGL_M As String = MakeFormatPattern(XlsSettings.桁数)

        Cb_基点１.Text = H_GetPoi(0)(Fm1).sten
        Lb_Fm1_x.Text = Format(H_GetPoi(0)(Fm1).x, SGL_M)
        Lb_Fm1_y.Text = Format(H_GetPoi(0)(Fm1).y, SGL_M)
        Lb_Fm1_z.Text = Format(H_GetPoi(0)(Fm1).z, SGL_M)

        ' The placement prompt appears only once base 2 is also filled.
        If Not Lb_Fm2_x.Text = "" Then
            MsgProp = MsgCtrl.指示
            Lb_Msg_Ctrl()
        End If
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Cb_基点１_SelectedIndexChanged(斜距離作図)", 1)

    End Sub
    Private Sub Cb_基点２_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_基点２.SelectedIndexChanged
        On Error GoTo L0

        Dim Fm1 As Integer = Cb_基点１.SelectedIndex
        Dim Fm2 As Integer = Cb_基点２.SelectedIndex

        If Fm2 < 0 Then
            Exit Sub
        End If

        Dim SGL_M As String = MakeFormatPattern(XlsSettings.桁数)

        Cb_基点２.Text = H_GetPoi(1)(Fm2).sten
        Lb_Fm2_x.Text = Format(H_GetPoi(1)(Fm2).x, SGL_M)
        Lb_Fm2_y.Text = Format(H_GetPoi(1)(Fm2).y, SGL_M)
        Lb_Fm2_z.Text = Format(H_GetPoi(1)(Fm2).z, SGL_M)

        MsgProp = MsgCtrl.指示
        Lb_Msg_Ctrl()
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Cb_基点２_SelectedIndexChanged(斜距離作図)", 1)
    End Sub
    ''' <summary>
    ''' Each press undoes one step. First it removes the last drawing if CAD_DB is nonzero.
    ''' Otherwise it clears base 2 and expects base 2 again. Otherwise it clears everything and
    ''' expects base 1.
    ''' </summary>
    Private Sub Bt_NG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        On Error GoTo L0

        Dim DataIdx As Integer

        If runapp.xldoc = -9 Then
            Msg_Box(Lb_Msg, "ｴﾗｰ　ﾃﾞｰﾀｼｰﾄがありません。OK?", 0)
            Exit Sub
        End If

        DataIdx = Get_ActId(Z1xlapp)

        If XLIdx(DataIdx).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        ElseIf CAD_DB Then
            CAD_DB = CADRemoveAt(Z1cddoc, CAD_DB)
            Exit Sub
        ElseIf Me.Cb_基点２.Text <> "" Then
            With Me
                .Cb_基点２.Text = "" : .Cb_基点２.Items.Clear()
                .Lb_Fm2_x.Text = ""
                .Lb_Fm2_y.Text = ""
                .Lb_Fm2_z.Text = ""
                .Lbb_勾配.Text = ""
                .Lbb_距離.Text = ""
                .Lbb_斜距離.Text = ""

                .CommentLabel.Text = ""
                .基点_Get_Pos = 1
            End With
        Else
            Form_Clear()
            基点_Get_Pos = 0
        End If

        MsgProp = MsgCtrl.初期
        Lb_Msg_Ctrl()
        Bt_中止.Select()
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Bt_ｷｬﾝｾﾙ_Click(斜距離作図)", 1)

    End Sub
    Private Delegate Sub Dele_Lb_Msg_Ctrl()
    Private Sub Lb_Msg_Ctrl()

        Try
            Invoke(New Dele_Lb_Msg_Ctrl(AddressOf Lb_Msg_Ctrl_Ope))
        Catch ex As Exception
            MsgBox(ex.Message + " Lb_Msg_Ctrl")
        End Try

    End Sub
    Private Sub Lb_Msg_Ctrl_Ope()
        On Error GoTo L0

        Select Case MsgProp

            Case MsgCtrl.初期
                Me.CommentLabel.Text = ""
                ' The initial colour depends on the OperationHelpMenu setting.
                If OperationHelpMenu = 1 Then
                    CommentLabel.BackColor = System.Drawing.Color.FromKnownColor(KnownColor.Control)
                Else
                    CommentLabel.BackColor = System.Drawing.Color.FromArgb(255, 240, 210, 240)
                End If
            Case MsgCtrl.指示
                Me.CommentLabel.Text = "配置点を指示して下さい。"
                CommentLabel.BackColor = System.Drawing.Color.FromArgb(255, 250, 180, 190)
            Case MsgCtrl.直線
                Me.CommentLabel.Text = "基点間を直線として計算しています。"
                CommentLabel.BackColor = System.Drawing.Color.FromArgb(255, 200, 180, 255)
            Case MsgCtrl.曲線
                Me.CommentLabel.Text = "基点間を単曲線として計算しています。"
                CommentLabel.BackColor = System.Drawing.Color.FromArgb(255, 115, 250, 120)

            Case Else
        End Select
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Lb_Msg_Ctrl(斜距離作図)", 1)
    End Sub
    Private Sub TBox_Keta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TBox_Keta.KeyPress
        On Error GoTo L0
        ' Only Enter commits the digit count. If the parse fails, the error path restores the text
        ' from the stored value.
        If e.KeyChar = Chr(Keys.Enter) Then
            e.Handled = True

            CadParameters.桁数 = Integer.Parse(TBox_Keta.Text)
            Me.LabelX.Select()
        End If
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "桁数の入力に誤りがあります。", 1)
        TBox_Keta.Text = Format(CadParameters.桁数, "")
    End Sub
    Friend Sub Lb_Msg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        If runapp.xlHld = -100 Then Exit Sub
        ' The message label stays visible while a timer message is pending.
        If Public_Timer_Msg.Msg <> "" Then Exit Sub
        Me.Lb_Msg.Visible = False
    End Sub
End Class
