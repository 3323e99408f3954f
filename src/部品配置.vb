' Places part labels into a CAD drawing and books each placed quantity against a parts sheet in an
' Excel workbook. On activation the form connects the CAD tool, reads the part list once into
' XL_Parts and fills the combo box. A left click in the CAD view is marshalled to the UI thread,
' snapped, converted through sheet data, drawn as grouped text built from the form's controls, and
' then added to the sheet row. The group handle, count and row index of the last placement are
' kept so the cancel button can remove that text and subtract the same count, while position and
' angle settings live in the shared CadParameters.
Option Strict Off
Option Explicit On
Public Class 部品配置
    Inherits CommonForm
    ''' <summary>
    ''' Main form that is shown again whenever this form gives up; its IntStep is switched around
    ''' every sheet write.
    ''' </summary>
    Friend M_form As fm_main
    Friend Z1xlapp As Excel.Application
    Friend Z1cddoc As zwDrawCAD.Document
    ''' <summary>
    ''' Both the LButtonDown and DisConnect events of this tool are handled below, and each is
    ''' passed to the UI thread through Invoke.
    ''' </summary>
    Friend WithEvents cad_get As zwDrawCAD.Tool
    Friend ChangedExcelData As 初期設定.spacsv
    Friend CadConnected As Boolean = False
    ''' <summary>
    ''' Starts at 9, which makes Activated read the part list; it is set to -100 only after a
    ''' successful read, so later activations skip the read.
    ''' </summary>
    Friend ReadFlg As Integer = 9    '正常：-100
    ''' <summary>
    ''' Activated treats the value 9 as a request to disconnect and return to the main form.
    ''' </summary>
    Friend PartsEndFlg As Integer = -9
    Dim XL_Parts() As 初期設定.spacsv
    Dim XLParts As 初期設定.XLPartsForm
    ''' <summary>
    ''' Group handle of the most recently added text, which the cancel button passes to CADRemoveAt.
    ''' </summary>
    Dim CAD_DB As Integer
    Dim CAD_Char As 初期設定.CADChar
    ''' <summary>
    ''' SetNo and SetIdx are captured at placement time, so a cancel reverses what was actually
    ''' written even if the box or combo has since changed.
    ''' </summary>
    Dim SetNo As Double
    Dim SetIdx As Integer
    Dim TexSetOK As Boolean
    ''' <summary>
    ''' Mirrors the cancel button's state so it can be restored after angle editing has disabled the
    ''' button.
    ''' </summary>
    Dim CanUndo As Boolean

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    'ＣＡＤ側で変更されたら反応するコードを抜き出したところ………

#Region " CAD側に対する反応 "

    '部品配置_Load
    Private Sub 部品配置_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0

        With Me
            .Bt_終了.Focus() : .Bt_終了.BringToFront()
            .Lb_Msg.Visible = False
            .Bt_取り消し.Enabled = False
        End With
        Fm_Color_Ctl(Me)
        ' Restores the option buttons, angle and position highlight from CadParameters.
        Bt_Set()
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error 部品配置_Load(部品配置)")
    End Sub

    '終了ボタン系統…Bt_Quit
    Private Sub Bt_終了_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_終了.Click
        On Error GoTo L0
        CadConnected = False
        ' An error here jumps to L0, whose message falls through into L1, so the main form is
        ' shown again in every case.
        cad_get.DisConnect()
        GoTo L1
L0:
        Msg_Box(Lb_Msg, "Error Bt_終了_Click(部品配置)")
L1:
        M_form.Visible = True
        M_form.Activate()
    End Sub

    Private Sub Bt_Set()
        'テキスト添え角度＆場所の選択
        Dim XLP As Integer
        Bt_Color_Ctl(CadParameters.TxOutTexPos)
        With Me
            ' PtSetStd packs two flags as decimal digits: hundreds for unit and tens for spec. For
            ' 110 both buttons are checked and XLP ends at 0; for 10 only spec is checked. Buttons
            ' are only ever set here, never cleared.
            XLP = CadParameters.PtSetStd
            If 100 <= XLP Then
                .RB_単位.Checked = True : XLP -= 100
            End If
            If 10 <= XLP Then
                .RB_規格.Checked = True : XLP -= 10
            End If
            ' Only 0, 45 and 90 have radio buttons; any other angle appears only in TB_ang.
            Select Case CadParameters.TxOutTexAng
                Case 0 : .RB_ang0.Checked = True
                Case 45 : .RB_ang45.Checked = True
                Case 90 : .RB_ang90.Checked = True
            End Select
            .TB_ang.Text = CStr(CadParameters.TxOutTexAng)
        End With
    End Sub

    '部品配置_Activated
    Private Sub 部品配置_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        On Error GoTo L0
        If runapp.xlHld = -100 Then Exit Sub
        ' If any runapp status reads -9 or PartsEndFlg is 9, the CAD link is dropped and control
        ' returns to the main form.
        If runapp.cdapp = -9 Or runapp.cddoc = -9 _
                        Or runapp.xldoc = -9 Or runapp.xlapp = -9 _
                        Or PartsEndFlg = 9 Then
            If CadConnected Then
                CadConnected = False
                cad_get.DisConnect() : cad_get = Nothing
            End If
            M_form.Visible = True
            M_form.Activate()
            Exit Sub
        Else
            With Me
                ' Keeps the form above the CAD window while parts are being placed.
                If .TopMost = False Then .TopMost = True
                If CadConnected = False Then
                    ' Connect is attempted only while not connected, and its result becomes the
                    ' new connection flag.
                    CadConnected = .cad_get.Connect()
                End If
            End With
            Dim Hwnd As Long, apr As Long
            Dim SrcName As String = Nothing
            Dim WndName As String = "部品配置"
            ' The window is looked up by its title, so this only works while the form's caption
            ' stays 部品配置.
            Hwnd = FindWindow(SrcName, WndName)
            apr = SetForegroundWindow(Hwnd)

            Dim XL_idx As Integer
            If ReadFlg = 9 Then
                XL_Parts = ExcelPartsB.XL_Parts_Read(Z1xlapp, "ｶﾞﾌﾞ部品表")  'XL部品表読込み
                ' A first entry whose ctrl is -9 marks an empty list; ReadFlg stays 9 in that
                ' case, so the next activation tries again.
                If XL_Parts(0).ctrl <> -9 Then
                    ReadFlg = -100
                    Cb_部品名.Items.Clear()
                    For XL_idx = 0 To XL_Parts.Length - 1
                        Cb_部品名.Items.Add(XL_Parts(XL_idx).sten)
                    Next
                    ' Setting index 0 raises SelectedIndexChanged, which loads the first part's
                    ' spec, unit and quantity labels.
                    Cb_部品名.SelectedIndex = 0
                Else
                    Msg_Box(Lb_Msg, "Error 部品がありません。")
                    Exit Sub
                End If
            End If
        End If
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error 部品配置_Activated")
    End Sub

    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect
        ' Bt_終了_Click clears CadConnected before it disconnects, so that self-made disconnect is
        ' ignored here.
        If CadConnected = False Then Exit Sub
        '自フォームの閉じ......
        Dim RetSTR As String = Me.Text
        ' The event may arrive off the UI thread, so DisConnect runs through Invoke and receives
        ' the form title.
        Me.Invoke(New Dele_DisConnect(AddressOf DisConnect), vw, RetSTR)
        CadConnected = False
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim SrcName As String = Nothing
        Dim WndName As String
        Dim Hwnd As Long
        Select Case m.Msg
            ' On a title-bar double-click the default handling runs first; TopMost is then dropped
            ' so the form stops covering the CAD window, and the handle found by title goes to
            ' CloseWindow.
            Case &HA3    'WM_NCLBUTTONDBLCLK
                MyBase.WndProc(m)
                WndName = Me.Text
                Hwnd = FindWindow(SrcName, WndName)
                Me.TopMost = False
                CloseWindow(Hwnd)
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

    Private Sub Ctl_Box_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Closing takes the same path as the exit button, so the CAD link is dropped and the main
        ' form comes back.
        Bt_終了_Click(Nothing, Nothing)
    End Sub

#End Region

#Region " コマンド系………… "

    'ポイントの選択………
    Private Sub LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)
        On Error GoTo L0
        Public_Timer_Msg.Label = Lb_Msg
        DeleTimerON = AddressOf Idx_Make_Timer_ON
        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
        ' The timer delegates are passed to the line-state check; a -9 result stops the click and
        ' shows the error held in JmpErrMsg.
        If ExcelParts.CheckLineState(DeleTimerON, DeleTimerOFF, Z1xlapp) = -9 Then
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo) : Exit Sub : End If

        Dim XLSelIdx As Integer = Cb_部品名.SelectedIndex
        If XLSelIdx < 0 Then Exit Sub
        ' Nothing is placed unless the click snaps to something in the view.
        If vw.Document.Snap.Snapping(DownPoint, vw) = False Then Exit Sub

        CAD_getdat(Z1cddoc, Z1cddoc.Application)
        Set_Mrk_Chr_Size(Z1cddoc)

        Dim Act_Idx As Integer = Get_ActId(Z1xlapp)
        ' The snapped point is looked up against the active sheet index, and the point rebuilt
        ' from that result replaces the raw click point.
        ChangedExcelData = cdget_xldat(DownPoint, Act_Idx)
        DownPoint = DPoint_CVT(ChangedExcelData, Act_Idx)
        With Me
            .CAD_Char.CharBasePoi = DownPoint
            .CAD_Char.CharBasePos = CadParameters.TxOutTexPos
            .Tex_Set()
            ' If the text could not be added, the sheet write is skipped, so the drawing and the
            ' sheet stay in step.
            If .TexSetOK = False Then Exit Sub
            .Bt_配置_Click()
        End With
        set_propa(Z1cddoc.Application)
        Bt_取り消し.Enabled = True : CanUndo = True
        Exit Sub
L0:
        ' A specific message left in JmpErrMsg by a called routine takes priority over the generic
        ' one.
        If JmpErrMsg.ErrMsg = "" Then
            Msg_Box(Lb_Msg, "Error cad_get_LButtonDown(部品配置)")
        Else
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        End If

    End Sub

    Private Sub cad_get_LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDown
        Me.Invoke(New Dele_LButtonDown(AddressOf LButtonDown), vw, DownPoint)
    End Sub

    ''' <summary>
    ''' Builds the label as name, optional spec, quantity and optional unit. For name A, spec B
    ''' checked, quantity 4 and unit 個 checked the result is "A B 4個"; with both unchecked it is "A
    ''' 4".
    ''' </summary>
    Private Function PartsMake() As String
        PartsMake = ""
        PartsMake = Cb_部品名.Text : PartsMake &= " "
        If RB_規格.Checked = True And Lb_Fm_規格.Text <> "" Then
            PartsMake &= Lb_Fm_規格.Text : PartsMake &= " "
        End If
        PartsMake &= TB_配置数量.Text
        If RB_単位.Checked = True And Lb_Fm_単位.Text <> "" Then
            PartsMake &= Lb_Fm_単位.Text
        End If
        Return PartsMake
    End Function

    Private Sub Cb_部品名_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_部品名.SelectedIndexChanged
        On Error GoTo L0
        Dim XLSelIdx As Integer = Cb_部品名.SelectedIndex
        If XLSelIdx < 0 Then Exit Sub
        ' Rereads the chosen part's row so the spec, unit and quantity labels show the sheet's
        ' current values.
        XLParts = XL_Line_Read(Z1xlapp, "ｶﾞﾌﾞ部品表", XL_Parts(XLSelIdx))
        '②規格 .
        Lb_Fm_規格.Text = XLParts.Name1
        Lb_Fm_単位.Text = XLParts.Detail0
        Lb_Fm_数量.Text = Format(XLParts.No0, "")
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Cb_部品名_SelectedIndexChanged(部品配置)")
    End Sub

    Private Sub Tb_配置数量_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_配置数量.KeyPress
        On Error GoTo L1
        ' On Enter the text must parse to a number above zero. A parse error or a value of zero or
        ' less ends at L1, which shows a message and resets the box to 1.
        If CStr(e.KeyChar) = vbCr Then
            e.Handled = True
            Dim Num As Double = Double.Parse(TB_配置数量.Text)
            If Num > 0 Then
                Activate() : Lb_配置数量.Select()
            Else
                GoTo L1
            End If
        End If
        Exit Sub
L1:
        Msg_Box(Lb_Msg, "配置数量の入力に誤りがあります。OK?", 0)
        TB_配置数量.Text = "1"

    End Sub


    Private Sub Tex_Set()
        On Error GoTo L0
        ' TexSetOK stays False if anything below fails, for example a quantity that does not
        ' parse, and LButtonDown then stops before writing.
        TexSetOK = False
        SetNo = Double.Parse(TB_配置数量.Text)
        SetIdx = Cb_部品名.SelectedIndex
        ' A new group is created for each placement, and its handle is kept for the cancel button.
        CAD_DB = Ret_Grp_DB(Z1cddoc)
        ' The text goes at the converted click point, using the current angle and the position
        ' number from CadParameters.
        Z1cddoc.AddGroupfixedtext(CAD_DB, PartsMake(), CAD_Char.CharBasePoi.x, CAD_Char.CharBasePoi.y, CadParameters.TxOutTexAng, CadParameters.TxOutTexPos)
        TexSetOK = True
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Tex_Set(部品配置)")
    End Sub

    Private Sub Bt_配置_Click()
        On Error GoTo L0
        ' IntStep is held at -100 for the duration of the write and set back to 100 afterwards.
        M_form.IntStep = -100
        ' The final argument 1 adds the quantity to the row; the cancel button passes -1 with the
        ' stored values.
        XLParts = XL_Line_Write(Z1xlapp, "ｶﾞﾌﾞ部品表", XL_Parts(Cb_部品名.SelectedIndex), Double.Parse(TB_配置数量.Text), 1)
        M_form.IntStep = 100
        ' When the result's No1 is -9 the quantity label is left unchanged.
        If XLParts.No1 = -9 Then Exit Sub
        Lb_Fm_数量.Text = Format(XLParts.No0, "")
        TB_配置数量.Select()
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Bt_配置_Click(部品配置)")
    End Sub

#End Region

#Region " オブジェクト系………… "

    'ステータスバー系……Lb_Msg(Label)
    Friend Sub Lb_Msg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        If runapp.xlHld = -100 Then Exit Sub
        ' The status label is hidden by a click only when no timer message is pending.
        If (Public_Timer_Msg.Msg = "") = False Then Exit Sub
        Lb_Msg.Visible = False
    End Sub

    Private Sub Bt_取り消し_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_取り消し.Click
        ' Only one step can be undone, because the button is disabled again straight away.
        CAD_DB = CadPartDrawing.CADRemoveAt(Z1cddoc, CAD_DB)
        Bt_取り消し.Enabled = False : CanUndo = False : TB_配置数量.Select()
        M_form.IntStep = -100
        ' Subtracts the stored count from the stored row, then rereads the row to refresh all
        ' three labels.
        XLParts = XL_Line_Write(Z1xlapp, "ｶﾞﾌﾞ部品表", XL_Parts(SetIdx), SetNo, -1)
        M_form.IntStep = 100
        XLParts = XL_Line_Read(Z1xlapp, "ｶﾞﾌﾞ部品表", XL_Parts(SetIdx))
        '②規格 .
        Lb_Fm_規格.Text = XLParts.Name1
        Lb_Fm_単位.Text = XLParts.Detail0

        Lb_Fm_数量.Text = Format(XLParts.No0, "")
    End Sub

    Private Sub Rb_規格_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_規格.Click
        ' Each click flips the check by hand and moves the tens digit of PtSetStd; for example 100
        ' becomes 110 when spec is switched on.
        If RB_規格.Checked = False Then
            RB_規格.Checked = True : CadParameters.PtSetStd += 10
        Else
            RB_規格.Checked = False : CadParameters.PtSetStd -= 10
        End If
    End Sub

    Private Sub Rb_単位_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_単位.Click
        If RB_単位.Checked = False Then
            RB_単位.Checked = True : CadParameters.PtSetStd += 100
        Else
            RB_単位.Checked = False : CadParameters.PtSetStd -= 100
        End If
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

    Private Sub Bt_Color_Ctl(ByVal BtNo As Integer)
        ' Stores the chosen position, resets all nine buttons to the plain colour, then highlights
        ' only the chosen one. A value outside 0 to 8 leaves none highlighted.
        CadParameters.TxOutTexPos = BtNo
        With Me
            .Bt_0.BackColor = Color.FromArgb(255, 230, 200, 245)
            .Bt_1.BackColor = Color.FromArgb(255, 230, 200, 245)
            .Bt_2.BackColor = Color.FromArgb(255, 230, 200, 245)
            .Bt_3.BackColor = Color.FromArgb(255, 230, 200, 245)
            .Bt_4.BackColor = Color.FromArgb(255, 230, 200, 245)
            .Bt_5.BackColor = Color.FromArgb(255, 230, 200, 245)
            .Bt_6.BackColor = Color.FromArgb(255, 230, 200, 245)
            .Bt_7.BackColor = Color.FromArgb(255, 230, 200, 245)
            .Bt_8.BackColor = Color.FromArgb(255, 230, 200, 245)
        End With
        Select Case BtNo
            Case 0 : Me.Bt_0.BackColor = Color.FromArgb(255, 225, 160, 80)
            Case 1 : Me.Bt_1.BackColor = Color.FromArgb(255, 225, 160, 80)
            Case 2 : Me.Bt_2.BackColor = Color.FromArgb(255, 225, 160, 80)
            Case 3 : Me.Bt_3.BackColor = Color.FromArgb(255, 225, 160, 80)
            Case 4 : Me.Bt_4.BackColor = Color.FromArgb(255, 225, 160, 80)
            Case 5 : Me.Bt_5.BackColor = Color.FromArgb(255, 225, 160, 80)
            Case 6 : Me.Bt_6.BackColor = Color.FromArgb(255, 225, 160, 80)
            Case 7 : Me.Bt_7.BackColor = Color.FromArgb(255, 225, 160, 80)
            Case 8 : Me.Bt_8.BackColor = Color.FromArgb(255, 225, 160, 80)
        End Select
    End Sub

    Private Sub RB_ang0_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_ang0.Click
        CadParameters.TxOutTexAng = 0
        TB_ang.Text = CStr(CadParameters.TxOutTexAng)
        ' Exclusivity among the three angle buttons is set by hand in each of these handlers.
        RB_ang0.Checked = True : RB_ang45.Checked = False : RB_ang90.Checked = False
    End Sub

    Private Sub RB_ang45_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_ang45.Click
        CadParameters.TxOutTexAng = 45
        TB_ang.Text = CStr(CadParameters.TxOutTexAng)
        RB_ang0.Checked = False : RB_ang45.Checked = True : RB_ang90.Checked = False
    End Sub

    Private Sub RB_ang90_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_ang90.Click
        CadParameters.TxOutTexAng = 90
        TB_ang.Text = CStr(CadParameters.TxOutTexAng)
        RB_ang0.Checked = False : RB_ang45.Checked = False : RB_ang90.Checked = True
    End Sub

    Private Sub TB_ang_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_ang.KeyPress
        If CStr(e.KeyChar) = vbCr Then
            e.Handled = True
            Dim Ang As Integer
            ' Non-integer input puts the previous angle back in the box.
            If Integer.TryParse(TB_ang.Text, Ang) Then CadParameters.TxOutTexAng = Ang Else TB_ang.Text = CStr(CadParameters.TxOutTexAng)
            Select Case CadParameters.TxOutTexAng
                Case 0
                    RB_ang0_click(Nothing, Nothing)
                Case 45
                    RB_ang45_click(Nothing, Nothing)
                Case 90
                    RB_ang90_click(Nothing, Nothing)
                ' Any angle other than 0, 45 or 90 clears all three radio buttons.
                Case Else
                    With Me
                        .RB_ang0.Checked = False : .RB_ang45.Checked = False : .RB_ang90.Checked = False
                    End With
            End Select
            With Me
                ' Re-enables the controls that GotFocus disabled; the cancel button comes back
                ' only if an undo is still pending.
                .GB_配置設定.Enabled = True
                .GB_TexPos.Enabled = True
                .Cb_部品名.Enabled = True
                .Bt_取り消し.Enabled = CanUndo
                '配置数量
                .TB_配置数量.Select()
            End With
        End If
    End Sub

    Private Sub TB_ang_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_ang.GotFocus
        With Me
            ' While the angle is being edited, placement and part selection are locked, so a click
            ' cannot use a half-typed angle.
            .GB_配置設定.Enabled = False
            .GB_TexPos.Enabled = False
            .Cb_部品名.Enabled = False
            .Bt_取り消し.Enabled = False
        End With
    End Sub

#End Region

End Class
