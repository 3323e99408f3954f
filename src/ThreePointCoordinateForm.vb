' Runs a form that works with a connected CAD view and an Excel data sheet to fix a point's
' elevation from three reference points. Snapped double-clicks fill H_GetPoi slots 0, 1 and 2 in
' turn with matching sheet rows, rejecting repeated and collinear picks. A single click fills slot
' 3 with the target point. Once all three references are chosen, the combo handlers pass them with
' the target to Get_XYZ_To_F and add Tb_比高 to the resulting z. The result is then written back
' either over an existing row or as a new row. Enable_Ctrl and the Key_EnableCtrl string decide
' which of the two write buttons and the two input controls are usable at each step.
Imports System.Runtime.InteropServices.Marshal
Imports IxleVan.API関係
Imports IxleVan.DAO関係
Imports IxleVan.ExcelParts
Imports IxleVan.CAD部品
Imports IxleVan.関数
Imports IxleVan.ArcCalculator
Imports IxleVan.初期設定
Imports IxleVan.CommonForm

Public Class ThreePointCoordinateForm

    Friend M_form As fm_main
    Friend Z1xlapp As Excel.Application
    Friend Z1cddoc As zwDrawCAD.Document
    ''' <summary>
    ''' CAD tool whose LButtonDown, LButtonDblck and DisConnect events drive the form. It is
    ''' connected in Activated and released in Bt_中止_Click or when the CAD side disconnects.
    ''' </summary>
    Friend WithEvents cad_get As zwDrawCAD.Tool

    ''' <summary>
    ''' Four slots: 0 to 2 hold the candidate sheet rows for each reference point, and 3 holds the
    ''' target rows. Element 0's ctrl0 in each slot also records the index picked in that slot's
    ''' combo.
    ''' </summary>
    Friend H_GetPoi()() As Point3D
    Friend chgxldata As spacsv
    ''' <summary>
    ''' Index into H_GetPoi(3) whose name is put back when a typed target name is rejected. Load
    ''' resets it to 0.
    ''' </summary>
    Friend Select_ID_求点 As Integer
    ''' <summary>
    ''' Sheet row that Bt_新取込み writes to. It is advanced by one after each successful append.
    ''' </summary>
    Friend SetLineNo As Integer
    Friend shtName As String
    ''' <summary>
    ''' Which reference slot the next double-click fills. It cycles 0, 1, 2 and back to 0 once a
    ''' valid third point is taken.
    ''' </summary>
    Friend 基点_Get_Pos As Integer
    ''' <summary>
    ''' Last intended four-flag state for Enable_Ctrl. The GotFocus handlers apply temporary states,
    ''' and pressing Enter restores this one.
    ''' </summary>
    Friend Key_EnableCtrl As String
    ''' <summary>
    ''' True while cad_get is connected. It keeps Connect from being repeated on every activation
    ''' and keeps disconnect work from running twice.
    ''' </summary>
    Friend CAD_Con_Flg As Boolean = False

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The reference combos are DropDownList so only sheet rows can be chosen. The target combo is
    ''' DropDown so a new name can be typed and confirmed with Enter.
    ''' </summary>
    Private Sub _３点から座標計算_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        On Error GoTo L0

        Cb_基点１.DropDownStyle = ComboBoxStyle.DropDownList
        Cb_基点２.DropDownStyle = ComboBoxStyle.DropDownList
        Cb_基点３.DropDownStyle = ComboBoxStyle.DropDownList

        Cb_求点.DropDownStyle = ComboBoxStyle.DropDown

        Select_ID_求点 = 0      '初期化
        shtName = ""            '初期化

        基点_Get_Pos = 0        '初期化

        Bt_中止.Focus()
        Bt_新取込み.BringToFront()
        Bt_上取込み.BringToFront()
        Bt_中止.BringToFront()
        Lb_Msg.Visible = False
        ' All four controls start disabled until a target point has been clicked.
        Key_EnableCtrl = "0,0,0,0"
        Enable_Ctrl(Key_EnableCtrl)

        ' Creates the four outer slots, 0 to 3. Each stays Nothing until a pick fills it.
        ReDim H_GetPoi(3)       '配列初期化
        Fm_Color_Ctl(Me)        '色を設定

        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error _３点から座標計算_Load(３点から座標計算)", 1)

    End Sub

    ''' <summary>
    ''' Clears marks and drops the CAD connection. Both the normal path and the error path end at
    ''' L1, so the main form is shown again either way.
    ''' </summary>
    Private Sub Bt_中止_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_中止.Click

        On Error GoTo L0

        cad_get.RemoveAllPointMark()            '点種削除
        CAD_Con_Flg = False
        cad_get.DisConnect()
        cad_get = Nothing

        GoTo L1
L0:
        Msg_Box(Lb_Msg, "Error Bt_中止_Click(３点から座標計算)", 1)
L1:
        M_form.Visible = True
        M_form.Activate()

    End Sub

    ''' <summary>
    ''' Pat cascades: 0 clears all three references, 1 keeps reference 1, and 2 keeps references 1
    ''' and 2. The target fields are always cleared, and Tb_比高 is reset to "0".
    ''' </summary>
    Private Sub Form_Clear(ByVal Pat As Integer)

        If Pat <> 2 Then
            If Pat <> 1 Then
                Me.Cb_基点１.Text = ""
                Me.Cb_基点１.Items.Clear()
                Me.Lb_Fm1_x.Text = ""
                Me.Lb_Fm1_y.Text = ""
                Me.Lb_Fm1_z.Text = ""
            End If
            Me.Cb_基点２.Text = ""
            Me.Cb_基点２.Items.Clear()
            Me.Lb_Fm2_x.Text = ""
            Me.Lb_Fm2_y.Text = ""
            Me.Lb_Fm2_z.Text = ""
        End If
        Me.Cb_基点３.Text = ""
        Me.Cb_基点３.Items.Clear()
        Me.Lb_Fm3_x.Text = ""
        Me.Lb_Fm3_y.Text = ""
        Me.Lb_Fm3_z.Text = ""
        Me.Cb_求点.Text = ""
        Me.Cb_求点.Items.Clear()
        Me.Lb_To_x.Text = ""
        Me.Lb_To_y.Text = ""
        Me.Lb_To_z.Text = ""
        Me.Tb_比高.Text = "0"

    End Sub

    ''' <summary>
    ''' Runs each time the form is activated. If the CAD or Excel side reports -9, it releases the
    ''' tool and returns to the main form. Otherwise it keeps the form on top and connects once.
    ''' </summary>
    Private Sub _３点から座標計算_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        'CADファイルを開いていない場合・・・終了

        If runapp.xlHld = -100 Then Exit Sub

        If runapp.cdapp = -9 Or runapp.cddoc = -9 Or runapp.xldoc = -9 Or runapp.xlapp = -9 Then
            If CAD_Con_Flg = True Then      '追加[05.17]
                CAD_Con_Flg = False
                cad_get.DisConnect()
                cad_get = Nothing
            End If
            M_form.Visible = True
            M_form.Activate()
            Exit Sub
        End If

        '追加[05.17]↓
        If Me.TopMost = False Then Me.TopMost = True

        If CAD_Con_Flg = False Then
            CAD_Con_Flg = cad_get.Connect()
        End If
        '追加[05.17]↓

        Dim wHd As Long
        Dim stA As Long

        ' Brings this form's window to the foreground by looking it up through its caption.
        wHd = FindWindow(Nothing, "_３点から座標計算")
        stA = SetForegroundWindow(wHd)

    End Sub

    ''' <summary>
    ''' Acts only while connected. It runs the shared DisConnect on the form's UI thread, then
    ''' clears the flag so the next activation reconnects.
    ''' </summary>
    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect

        If CAD_Con_Flg = False Then Exit Sub

        Me.Invoke(New CommonForm.Dele_DisConnect(AddressOf DisConnect), vw, Me.Text)
        ''追加[05.17]↓
        CAD_Con_Flg = False

    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        Dim wHd As Long
        Dim nam As String
        Select Case m.Msg
            ' After normal processing of a title-bar double-click, the form drops TopMost and is
            ' minimized with the Win32 CloseWindow call.
            Case &HA3       'WM_NCLBUTTONDBLCLK
                MyBase.WndProc(m)

                nam = Me.Text

                wHd = FindWindow(vbNullString, nam)
                Me.TopMost = False
                CloseWindow(wHd)
            Case Else
                MyBase.WndProc(m)

        End Select

    End Sub

    ''' <summary>
    ''' Closing the form goes through the same cleanup as Bt_中止, which also brings the main form
    ''' back.
    ''' </summary>
    Private Sub Ctl_Box_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        Bt_中止_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Picks the target point with a single click. It requires a data sheet, all three reference
    ''' combos filled, and a successful snap.
    ''' </summary>
    Private Sub LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)

        On Error GoTo L1

        Public_Timer_Msg.Label = Lb_Msg
        DeleTimerON = AddressOf Idx_Make_Timer_ON
        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
        If CheckLineState(DeleTimerON, DeleTimerOFF, Z1xlapp) = -9 Then
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            Exit Sub
        End If

        Dim XlID As Integer

        XlID = Get_ActId(Z1xlapp)
        If XLIdx(XlID).ctrl(1) <> 1 Then    '1:ﾃﾞｰﾀｼｰﾄ
            Me.Activate()
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)  'ErrNo 0:OK 1:OK ｷｬﾝｾﾙ
            Exit Sub
        End If

        If Cb_基点１.Text = "" Or Cb_基点２.Text = "" Or Cb_基点３.Text = "" Then Exit Sub

        Dim LenKeta As String
        Dim Wk_Data_xyz() As Point3D

        cad_get.RemoveAllPointMark()    '点種削除

        If vw.Document.Snap.Snapping(DownPoint, vw) = False Then Exit Sub  'スナップ設定無し　何もしない

        ' Converts the resolved sheet data back to a CAD point, so the mark is drawn where the
        ' matched point lies rather than at the raw click.
        chgxldata = cdget_xldat(DownPoint, XlID)                '点種にBarが有ればそのXYZ座標をセットし無ければマウスの指示点を設定

        DownPoint = DPoint_CVT(chgxldata, XlID)

        cad_get.AddPointMark(CType(1, zwDrawCAD.ZwPointMarkType), DownPoint, Z1cddoc)         'CADに点種表示

        LenKeta = MakeFormatPattern(XlsSettings.桁数)

        Public_Timer_Msg.Label = Lb_Msg

        ' A return of 9 means sheet rows were found. Entry 0 is the clicked point, and the found
        ' rows follow from index 1. For example, with 2 found rows the ReDim gives 3 elements,
        ' indices 0 to 2.
        If xls_sten_get(DeleTimerON, DeleTimerOFF, Z1xlapp, chgxldata, Tmp_Data_xyz) = 9 Then
            ReDim Wk_Data_xyz(Tmp_Data_xyz.Length)
            Wk_Data_xyz(0) = ToPoint3D(chgxldata)
            Copy_Matrix(Wk_Data_xyz, 1, Tmp_Data_xyz)

            Call Dsp_Fm_Data(Wk_Data_xyz, Cb_求点, Lb_To_x, Lb_To_y, Lb_To_z, LenKeta, False, 0)

            H_GetPoi(3) = Wk_Data_xyz
        Else
            ' ErrNo -100 is treated as "no matching row" and gives a single unnamed entry at the
            ' clicked x and y with z 0. Any other failure is reported at L1.
            If JmpErrMsg.ErrNo <> -100 Then GoTo L1

            ReDim Tmp_Data_xyz(0)
            With Tmp_Data_xyz(0)
                .sten = ""
                .x = chgxldata.x
                .y = chgxldata.y
                .z = 0
            End With

            Call Dsp_Fm_Data(Tmp_Data_xyz, Cb_求点, Lb_To_x, Lb_To_y, Lb_To_z, LenKeta, False, 0)

            H_GetPoi(3) = Tmp_Data_xyz
            Call Enable_Ctrl("0,0,1,1")
        End If

        ' For an existing station this is only stored here. It takes effect when Enable_Ctrl is next called.
        Key_EnableCtrl = "0,0,1,1"

        ' Changing the index to 0 raises Cb_求点_SelectedIndexChanged, which recomputes z and sets
        ' the button state.
        Cb_求点.SelectedIndex = 0
        Cb_求点.Select()

        Form_Activate_Timer("_３点から座標計算", ActTime)

        Exit Sub
L1:
        If JmpErrMsg.ErrMsg = "" Then
            Msg_Box(Lb_Msg, "Error cad_get_LButtonDblck(３点から座標計算)", 1)
        Else
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        End If

    End Sub

    Private Sub cad_get_LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDown

        Me.Invoke(New CommonForm.Dele_LButtonDown(AddressOf LButtonDown), vw, DownPoint)

    End Sub

    ''' <summary>
    ''' Fills the reference slot given by 基点_Get_Pos. Only points that xls_sten_get finds on the
    ''' sheet are accepted; an ErrNo of -100 does nothing.
    ''' </summary>
    Private Sub LButtonDblck(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)

        Dim XlID As Integer
        Dim LenKeta As String
        Dim ret As Integer
        Dim Tmp_Data_xyz2()() As Point3D

        XlID = Get_ActId(Z1xlapp)
        If XLIdx(XlID).ctrl(1) <> 1 Then    '1:ﾃﾞｰﾀｼｰﾄ
            Me.Activate()
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)  'ErrNo 0:OK 1:OK ｷｬﾝｾﾙ
            Exit Sub
        End If

        On Error GoTo L2

        cad_get.RemoveAllPointMark()        '点種削除

        If vw.Document.Snap.Snapping(DownPoint, vw) = False Then Exit Sub  'スナップ設定無し　何もしない
        cad_get.AddPointMark(CType(1, zwDrawCAD.ZwPointMarkType), DownPoint, Z1cddoc)        '点種表示

        chgxldata = cdget_xldat(DownPoint, XlID)

        LenKeta = MakeFormatPattern(XlsSettings.桁数)

        Public_Timer_Msg.Label = Lb_Msg
        DeleTimerON = AddressOf Idx_Make_Timer_ON
        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF

        If xls_sten_get(DeleTimerON, DeleTimerOFF, Z1xlapp, chgxldata, Tmp_Data_xyz) = 9 Then

            ' Case 0 first clears the whole form and disables the controls, so picking a new first
            ' point restarts the whole set.
            Select Case 基点_Get_Pos
                Case Is = 0
                    Key_EnableCtrl = "0,0,0,0"
                    Call Enable_Ctrl(Key_EnableCtrl)
                    Call Form_Clear(0)
                    Call Dsp_Fm_Data(Tmp_Data_xyz, Cb_基点１, Lb_Fm1_x, Lb_Fm1_y, Lb_Fm1_z, LenKeta, True, 0)
                    H_GetPoi(0) = Tmp_Data_xyz
                    Cb_基点１.SelectedIndex = 0
                    基点_Get_Pos = 1

                ' Points count as the same when both x and y differ by less than CadParameters.精度;
                ' z is ignored. For instance, with a tolerance of 0.001, (10.0000, 5.0000) and
                ' (10.0004, 5.0002) match. When they match, the position stays at 1 so the next
                ' double-click retries.
                Case Is = 1
                    '同一点は２点目にできない
                    If Math.Abs(H_GetPoi(0)(0).x - Tmp_Data_xyz(0).x) < CadParameters.精度 And Math.Abs(H_GetPoi(0)(0).y - Tmp_Data_xyz(0).y) < CadParameters.精度 Then
                        Me.Activate()
                        Msg_Box(Lb_Msg, "同一基点は選べません。OK?", 0)
                        Exit Select
                    End If
                    Call Dsp_Fm_Data(Tmp_Data_xyz, Cb_基点２, Lb_Fm2_x, Lb_Fm2_y, Lb_Fm2_z, LenKeta, True, 0)

                    H_GetPoi(1) = Tmp_Data_xyz

                    Cb_基点２.SelectedIndex = 0

                    基点_Get_Pos = 2

                Case Is = 2

                    '同一点と選ばれても不可
                    If (Math.Abs(H_GetPoi(0)(0).x - Tmp_Data_xyz(0).x) < CadParameters.精度 And _
                        Math.Abs(H_GetPoi(0)(0).y - Tmp_Data_xyz(0).y) < CadParameters.精度) Or _
                        (Math.Abs(H_GetPoi(1)(0).x - Tmp_Data_xyz(0).x) < CadParameters.精度 And _
                        Math.Abs(H_GetPoi(1)(0).y - Tmp_Data_xyz(0).y) < CadParameters.精度) Then
                        Me.Activate()
                        Msg_Box(Lb_Msg, "同一基点は選べません。OK?", 0)
                    Else

                        H_GetPoi(2) = Tmp_Data_xyz
                        ' The copy shares its inner arrays with H_GetPoi, so the next line also
                        ' sets H_GetPoi(2)(0).ctrl0. ReDim Preserve trims the copy to the three
                        ' reference slots checked by Line_ONOFF_Chk.
                        Tmp_Data_xyz2 = H_GetPoi
                        ReDim Preserve Tmp_Data_xyz2(2)
                        Tmp_Data_xyz2(2)(0).ctrl0 = 0

                        ret = Line_ONOFF_Chk(Tmp_Data_xyz2)
                        ' A result of 7 rejects the third point as collinear. The position stays
                        ' at 2, so the next double-click replaces slot 2.
                        If ret = 7 Then
                            Me.Activate()
                            Msg_Box(Lb_Msg, "同一直線上の点は選べません。OK?", 0)
                        Else

                            Call Dsp_Fm_Data(Tmp_Data_xyz, Cb_基点３, Lb_Fm3_x, Lb_Fm3_y, Lb_Fm3_z, LenKeta, True, 0)
                            Cb_基点３.SelectedIndex = 0
                            基点_Get_Pos = 0

                        End If
                    End If
            End Select

        ElseIf JmpErrMsg.ErrNo <> -100 Then
            GoTo L2
        End If

        Exit Sub
L2:
        If JmpErrMsg.ErrMsg = "" Then
            Msg_Box(Lb_Msg, "Error cad_get_LButtonDblck(３点から座標計算)", 1)
        Else
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        End If

    End Sub

    ''' <summary>
    ''' The CAD events are relayed through Invoke so the handlers touch the controls on the form's
    ''' UI thread.
    ''' </summary>
    Private Sub cad_get_LButtonDblck(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDblck

        Me.Invoke(New CommonForm.Dele_LButtonDown(AddressOf LButtonDblck), vw, DownPoint)

    End Sub

    ''' <summary>
    ''' Stores the chosen index before the negative check, so a cleared combo records -1. It shows
    ''' the chosen row, and if every x label is filled it recomputes the target z.
    ''' </summary>
    Private Sub Cb_基点１_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_基点１.SelectedIndexChanged

        '基点１
        '測点・基点２・基点３・求点が全て存在する場合、求点のX,Y,Z座標を計算
        On Error GoTo L0

        Dim hnscor, hnsco2x As Point3D
        Dim Sp As String
        Dim noX, noY, noZ, i0 As Integer
        Dim wkptx() As Point3D
        Dim pat As Integer = 0

        i0 = Cb_求点.SelectedIndex
        noX = Cb_基点１.SelectedIndex
        H_GetPoi(0)(0).ctrl0 = noX      'ｺﾝﾎﾞﾎﾞｯｸｽで選んだ測点NOをｾｯﾄ

        noY = Cb_基点２.SelectedIndex
        noZ = Cb_基点３.SelectedIndex

        If noX < 0 Then Exit Sub

        Sp = MakeFormatPattern(XlsSettings.桁数)

        Cb_基点１.Text = H_GetPoi(0)(noX).sten
        Lb_Fm1_x.Text = Format(H_GetPoi(0)(noX).x, Sp)
        Lb_Fm1_y.Text = Format(H_GetPoi(0)(noX).y, Sp)
        Lb_Fm1_z.Text = Format(H_GetPoi(0)(noX).z, Sp)

        ' From here on, any failure, such as a non-numeric Tb_比高, ends the handler silently
        ' instead of showing an error.
        pat = 1

        If Lb_Fm1_x.Text = "" Or Lb_Fm2_x.Text = "" Or Lb_Fm3_x.Text = "" Or Lb_To_x.Text = "" Then Exit Sub
        hnscor = Get_XYZ_Fm(Cb_求点, Lb_To_x, Lb_To_y, Lb_To_z)

        ReDim wkptx(2)
        wkptx(0) = H_GetPoi(0)(noX)
        wkptx(1) = H_GetPoi(1)(noY)
        wkptx(2) = H_GetPoi(2)(noZ)

        ' Only the z of the result is used, and Tb_比高 is added to it. For example, a computed
        ' 12.345 with 比高 "1.5" shows 13.845.
        hnsco2x = Get_XYZ_To_F(hnscor, wkptx)

        hnsco2x.z = hnsco2x.z + Double.Parse(Tb_比高.Text)

        Lb_To_z.Text = Format(hnsco2x.z, Sp)

        ' Keeps the stored target row in step with the label, so the write buttons take the
        ' recomputed z.
        H_GetPoi(3)(0).z = hnsco2x.z
        Cb_求点.SelectedIndex = 0
        Cb_求点.Select()    'ﾌｫｰｶｽ強制移動
        Exit Sub
L0:
        Select Case pat
            Case Is = 0
                Msg_Box(Lb_Msg, "Error Cb_基点１_SelectedIndexChanged(３点から座標計算)", 1)
            Case Is = 1
                Exit Sub

        End Select


    End Sub

    ''' <summary>
    ''' Same flow as the first reference combo, for slot 1.
    ''' </summary>
    Private Sub Cb_基点２_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_基点２.SelectedIndexChanged

        On Error GoTo L0

        Dim hnscor, hnsco2x As Point3D
        Dim Sp As String
        Dim noX, noY, noZ, i0 As Integer
        Dim wkptx() As Point3D
        Dim pat As Integer = 0

        noX = Cb_基点１.SelectedIndex
        noY = Cb_基点２.SelectedIndex

        H_GetPoi(1)(0).ctrl0 = noY      'ｺﾝﾎﾞﾎﾞｯｸｽで選んだ測点NOをｾｯﾄ

        noZ = Cb_基点３.SelectedIndex
        i0 = Cb_求点.SelectedIndex

        If noY < 0 Then Exit Sub     '一度初期化した場合NO=-1が採用される為

        Sp = MakeFormatPattern(XlsSettings.桁数)

        Cb_基点２.Text = H_GetPoi(1)(noY).sten
        Lb_Fm2_x.Text = Format(H_GetPoi(1)(noY).x, Sp)

        Lb_Fm2_y.Text = Format(H_GetPoi(1)(noY).y, Sp)
        Lb_Fm2_z.Text = Format(H_GetPoi(1)(noY).z, Sp)

        pat = 1

        If Lb_Fm1_x.Text = "" Or Lb_Fm2_x.Text = "" Or Lb_Fm3_x.Text = "" Or Lb_To_x.Text = "" Then Exit Sub
        hnscor = Get_XYZ_Fm(Cb_求点, Lb_To_x, Lb_To_y, Lb_To_z)

        ReDim wkptx(2)
        wkptx(0) = H_GetPoi(0)(noX)
        wkptx(1) = H_GetPoi(1)(noY)
        wkptx(2) = H_GetPoi(2)(noZ)

        hnsco2x = Get_XYZ_To_F(hnscor, wkptx)

        hnsco2x.z = hnsco2x.z + Double.Parse(Tb_比高.Text)

        Lb_To_z.Text = Format(hnsco2x.z, Sp)

        H_GetPoi(3)(0).z = hnsco2x.z

        Cb_求点.SelectedIndex = 0
        Cb_求点.Select()    'ﾌｫｰｶｽ強制移動
        Exit Sub
L0:
        Select Case pat
            Case Is = 0
                Msg_Box(Lb_Msg, "Error Cb_基点２_SelectedIndexChanged(３点から座標計算)", 1)
            Case Is = 1
                Exit Sub

        End Select

    End Sub

    ''' <summary>
    ''' Same flow as the first reference combo, for slot 2.
    ''' </summary>
    Private Sub Cb_基点３_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_基点３.SelectedIndexChanged

        On Error GoTo L0

        Dim hnscor, hnsco2x As Point3D
        Dim Sp As String
        Dim noX, noY, noZ, i0 As Integer
        Dim wkptx() As Point3D
        Dim pat As Integer = 0

        noX = Cb_基点１.SelectedIndex
        noY = Cb_基点２.SelectedIndex
        noZ = Cb_基点３.SelectedIndex
        H_GetPoi(2)(0).ctrl0 = noZ      'ｺﾝﾎﾞﾎﾞｯｸｽで選んだ測点NOをｾｯﾄ
        i0 = Cb_求点.SelectedIndex

        If noZ < 0 Then Exit Sub     '一度初期化した場合NO=-1が採用される為

        Sp = MakeFormatPattern(XlsSettings.桁数)

        Cb_基点３.Text = H_GetPoi(2)(noZ).sten
        Lb_Fm3_x.Text = Format(H_GetPoi(2)(noZ).x, Sp)
        Lb_Fm3_y.Text = Format(H_GetPoi(2)(noZ).y, Sp)
        Lb_Fm3_z.Text = Format(H_GetPoi(2)(noZ).z, Sp)


        pat = 1

        If Lb_Fm1_x.Text = "" Or Lb_Fm2_x.Text = "" Or Lb_Fm3_x.Text = "" Or Lb_To_x.Text = "" Then Exit Sub
        hnscor = Get_XYZ_Fm(Cb_求点, Lb_To_x, Lb_To_y, Lb_To_z)

        ReDim wkptx(2)
        wkptx(0) = H_GetPoi(0)(noX)
        wkptx(1) = H_GetPoi(1)(noY)
        wkptx(2) = H_GetPoi(2)(noZ)

        hnsco2x = Get_XYZ_To_F(hnscor, wkptx)

        hnsco2x.z = hnsco2x.z + Double.Parse(Tb_比高.Text)

        Lb_To_z.Text = Format(hnsco2x.z, Sp)

        H_GetPoi(3)(0).z = hnsco2x.z

        Cb_求点.SelectedIndex = 0
        Cb_求点.Select()    'ﾌｫｰｶｽ強制移動

        Exit Sub
L0:
        Select Case pat
            Case Is = 0
                Msg_Box(Lb_Msg, "Error Cb_基点３_SelectedIndexChanged(３点から座標計算)", 1)
            Case Is = 1
                Exit Sub

        End Select

    End Sub

    ''' <summary>
    ''' Shows the chosen target row. Only entry 0, the clicked point, gets a recomputed z; the other
    ''' entries keep their sheet z. It then sets which write button is usable.
    ''' </summary>
    Private Sub Cb_求点_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_求点.SelectedIndexChanged

        'コンボボックス選択で発生するイベントで
        '当クラスでは、選んだ測点名が
        '存在していればその座標が求点の座標として
        '取り込み　一番上の追加データが相当する。
        On Error GoTo L0

        Dim hnscor, hnsco2x As Point3D
        Dim Sp As String
        Dim ret As Integer
        Dim noX As Integer
        Dim noY As Integer
        Dim noZ As Integer
        Dim noH As Integer
        Dim wkptx() As Point3D

        noH = Cb_求点.SelectedIndex

        H_GetPoi(3)(0).ctrl0 = noH      'ｺﾝﾎﾞﾎﾞｯｸｽで選んだ測点NOをｾｯﾄ

        If noH < 0 Then Exit Sub     '一度初期化した場合NO=-1が採用される為
        If Cb_基点３.Text = "" Then Exit Sub

        ' Only stored here; it is applied on the next Enter in Cb_求点 or Tb_比高.
        If Cb_求点.Text = "" Then
            Key_EnableCtrl = "0,0,1,1"
        End If

        noX = Cb_基点１.SelectedIndex
        noY = Cb_基点２.SelectedIndex
        noZ = Cb_基点３.SelectedIndex
        Sp = MakeFormatPattern(XlsSettings.桁数)

        Cb_求点.Text = H_GetPoi(3)(noH).sten
        Lb_To_x.Text = Format(H_GetPoi(3)(noH).x, Sp)
        Lb_To_y.Text = Format(H_GetPoi(3)(noH).y, Sp)
        Lb_To_z.Text = Format(H_GetPoi(3)(noH).z, Sp)

        ' Skips the recomputation when any selected reference row carries ctrl0 -9.
        If H_GetPoi(0)(noX).ctrl0 <> -9 And H_GetPoi(1)(noY).ctrl0 <> -9 And H_GetPoi(2)(noZ).ctrl0 <> -9 Then
            If noH = 0 Then
                hnscor = Get_XYZ_Fm(Cb_求点, Lb_To_x, Lb_To_y, Lb_To_z)

                ReDim wkptx(2)
                wkptx(0) = H_GetPoi(0)(noX)
                wkptx(1) = H_GetPoi(1)(noY)
                wkptx(2) = H_GetPoi(2)(noZ)

                hnsco2x = Get_XYZ_To_F(hnscor, wkptx)

                hnsco2x.z = hnsco2x.z + Double.Parse(Tb_比高.Text)

                Lb_To_z.Text = Format(hnsco2x.z, Sp)

                H_GetPoi(3)(0).z = hnsco2x.z

            End If

        End If

        If Cb_求点.Text <> "" Then              '求点が存在する場合
            If Cb_求点.SelectedIndex = 0 Then   '一番上の追加データが新の時取込みを【新取込み】とする

                '測点名は見せ掛けで動かない為、同一名の存在を確認する。

                ret = Same_Sten_Chk(Z1xlapp, Cb_求点.Text)

                ' A result of -9 means the name already exists on the sheet, so only overwrite is
                ' offered. Otherwise only the new-row button is enabled.
                If ret = -9 Then
                    Key_EnableCtrl = "1,0,1,1"
                    Call Enable_Ctrl(Key_EnableCtrl)
                    Bt_上取込み.Select()        '解除後に同一名チェックを入れる為
                Else
                    Key_EnableCtrl = "0,1,1,1"
                    Call Enable_Ctrl(Key_EnableCtrl)
                    Bt_新取込み.Focus()

                End If
            Else
                ' Entries after 0 are existing sheet rows, so they can only be overwritten.
                Key_EnableCtrl = "1,0,1,1"
                Call Enable_Ctrl(Key_EnableCtrl)

                Bt_上取込み.Select()        '解除後に同一名チェックを入れる為

            End If
        Else    'Cb_求点.Text = "" の時

            Me.Select()      'ﾌｫｰｶｽ強制OFF
        End If

        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Cb_求点_SelectedIndexChanged(３点から座標計算)", 1)

    End Sub

    ''' <summary>
    ''' On Enter, it restores the stored control state, then checks the typed name against the
    ''' sheet. A duplicate puts back the previous name. A unique name renames entry 0 in both
    ''' H_GetPoi(3) and the combo, keeping it at index 0.
    ''' </summary>
    Private Sub Cb_求点_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Cb_求点.KeyPress

        On Error GoTo L0

        Dim pat As Integer
        Dim Sten As String
        Dim ret As Integer

        If e.KeyChar = vbCr Then
            Enable_Ctrl(Key_EnableCtrl)
            e.Handled = True            '鳴らさないように
            pat = 1

            Sten = Cb_求点.Text

            If Sten = "" Then Exit Sub      '何も入力しなかった時

            ret = Same_Sten_Chk(Z1xlapp, Sten)

            If ret = -9 Then
                Msg_Box(Lb_Msg, "同一測点名が存在します。OK?", 0)
                Cb_求点.Text = H_GetPoi(3)(Select_ID_求点).sten
            Else
                H_GetPoi(3)(0).sten = Sten
                Cb_求点.Items.RemoveAt(0)
                Cb_求点.Items.Insert(0, Sten)
                Key_EnableCtrl = "0,1,1,1"
                Call Enable_Ctrl(Key_EnableCtrl)


                Cb_求点.Text = Sten
                Bt_新取込み.Focus()

            End If
            pat = 2
        End If

        Exit Sub

' Any error reaching here is reported; the Select Case takes no action.
L0:
        Select Case pat
            Case Is = 1, 2
        End Select
        Msg_Box(Lb_Msg, "Error Cb_求点_KeyPress(３点から座標計算)", 1)

    End Sub

    ''' <summary>
    ''' On Enter, it validates the typed 比高. A parse failure resets it to "0" with a message.
    ''' Otherwise it carries the typed target name into entry 0 and forces a recomputation.
    ''' </summary>
    Private Sub Tb_比高_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_比高.KeyPress

        On Error GoTo L0

        Dim pat As Integer
        Dim Sten_org As String
        Dim Zdat As Double  'テキストボックスＩｎｐｕｔ

        Sten_org = Cb_求点.Text

        If e.KeyChar = vbCr Then
            Enable_Ctrl(Key_EnableCtrl)
            e.Handled = True            '鳴らさないように

            pat = 1
            Zdat = Double.Parse(Tb_比高.Text)

            pat = 2

            If Sten_org <> "" Then
                H_GetPoi(3)(0).sten = Sten_org
                Cb_求点.Items.RemoveAt(0)
                Cb_求点.Items.Insert(0, Sten_org)
                Cb_求点.Select()
            End If

            ' Assigning an index that is already 0 raises no event, so the handler is called
            ' directly in that case.
            If Cb_求点.SelectedIndex = 0 Then
                Cb_求点_SelectedIndexChanged(Nothing, Nothing)
            Else
                Cb_求点.SelectedIndex = 0
            End If

        End If
        Exit Sub
L0:
        Select Case pat
            Case Is = 1
                Msg_Box(Lb_Msg, "比高の入力に誤りがあります。OK?", 0)
                Tb_比高.Text = "0"
                Exit Sub
            Case Is = 2
        End Select
        Msg_Box(Lb_Msg, "Error Tb_比高_KeyPress(３点から座標計算)", 1)

    End Sub

    ''' <summary>
    ''' While a field is being edited, both write buttons are disabled. Enter brings back
    ''' Key_EnableCtrl.
    ''' </summary>
    Private Sub Cb_求点_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cb_求点.GotFocus

        Call Enable_Ctrl("0,0,1,0")

    End Sub

    Private Sub Tb_比高_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_比高.GotFocus

        Call Enable_Ctrl("0,0,0,1")

    End Sub

    ''' <summary>
    ''' Comma-separated flags in this order: Bt_上取込み, Bt_新取込み, Cb_求点, Tb_比高. "0" disables a control
    ''' and any other value enables it. A string with fewer than four fields stops at the missing
    ''' one and shows the error message.
    ''' </summary>
    Private Sub Enable_Ctrl(ByVal ONFF As String)

        On Error GoTo L0
        Dim words As String() = ONFF.Split(New Char() {","c})
        If words(0) = "0" Then
            Bt_上取込み.Enabled = False
        Else
            Bt_上取込み.Enabled = True
        End If
        If words(1) = "0" Then
            Bt_新取込み.Enabled = False
        Else
            Bt_新取込み.Enabled = True
        End If
        If words(2) = "0" Then
            Cb_求点.Enabled = False
        Else
            Cb_求点.Enabled = True
        End If
        If words(3) = "0" Then
            Tb_比高.Enabled = False
        Else
            Tb_比高.Enabled = True
        End If
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Enable_Ctrl(３点から座標計算)", 1)
    End Sub

    ''' <summary>
    ''' After a confirmation prompt, it overwrites the matching sheet data with the target row at
    ''' the combo's index (a negative index is treated as 0), using the name and z currently shown.
    ''' </summary>
    Private Sub Bt_上取込み_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_上取込み.Click

        On Error GoTo L0

        '選択しているシートへセット
        Dim XlID As Integer
        Dim ret As MsgBoxResult
        Dim pos As Integer

        If runapp.xldoc = -9 Then
            Msg_Box(Lb_Msg, "ｴﾗｰ　ﾃﾞｰﾀｼｰﾄがありません" & "OK?", 0)
            Exit Sub
        End If

        XlID = Get_ActId(Z1xlapp)
        If XLIdx(XlID).ctrl(1) <> 1 Then    '1:ﾃﾞｰﾀｼｰﾄ
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)  'ErrNo 0:OK 1:OK ｷｬﾝｾﾙ
            Exit Sub
        End If

        ret = MsgBox("ﾃﾞｰﾀを上書き取込みします。", MsgBoxStyle.OkCancel)
        If ret = MsgBoxResult.Cancel Then Exit Sub

        pos = Cb_求点.SelectedIndex
        If pos < 0 Then pos = 0

        chgxldata = GetXYZ_GetP(H_GetPoi, Cb_求点.Text, 3, Lb_To_z.Text, pos)

        ' IntStep is held at -100 while the sheet is written and set back to 100 afterwards.
        M_form.IntStep = -100
        Public_Timer_Msg.Label = Lb_Msg
        DeleTimerON = AddressOf Idx_Make_Timer_ON
        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
        XLS_data_Set(DeleTimerON, DeleTimerOFF, Z1xlapp, chgxldata)
        M_form.IntStep = 100

        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Bt_上取込み_Click(３点から座標計算)", 1)
    End Sub

    ''' <summary>
    ''' Appends the target as a new row after the sheet's last row, updates the sheet index, and
    ''' redraws the marks from the written data.
    ''' </summary>
    Private Sub Bt_新取込み_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_新取込み.Click

        On Error GoTo L0

        '選択しているシートへセット
        Dim XlID As Integer
        Dim shtObj As Excel.Worksheet
        Dim pos As Integer

        If runapp.xldoc = -9 Then
            Msg_Box(Lb_Msg, "ｴﾗｰ　ﾃﾞｰﾀｼｰﾄがありません。OK?", 0)
            Exit Sub
        End If

        XlID = Get_ActId(Z1xlapp)
        If XLIdx(XlID).ctrl(1) <> 1 Then    '1:ﾃﾞｰﾀｼｰﾄ
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)  'ErrNo 0:OK 1:OK ｷｬﾝｾﾙ
            Exit Sub
        End If

        If Cb_求点.Text = "" Then
            Msg_Box(Lb_Msg, "測点を入力して下さい。OK?", 0)
            Exit Sub
        End If

        shtObj = Z1xlapp.ActiveSheet
        shtName = shtObj.Name
        ReleaseComObject(shtObj)

        ' For example, ctrl(0) = 10 gives row 12.
        SetLineNo = XLIdx(XlID).ctrl(0) + 2         '書き込み位置　Ctrl(0):+2 最終行の次行を設定

        pos = Cb_求点.SelectedIndex
        If pos < 0 Then pos = 0

        chgxldata = GetXYZ_GetP(H_GetPoi, Cb_求点.Text, 3, Lb_To_z.Text, pos)

        M_form.IntStep = -100
        WritePointCells(Z1xlapp, chgxldata, SetLineNo)     'データシートの書き込み
        ' On a -9 from the index update, L0 also restores IntStep to 100 before reporting.
        If XLS_shtidex_add(XlID, chgxldata, SetLineNo) = -9 Then
            GoTo L0
        End If
        SetLineNo = SetLineNo + 1
        M_form.IntStep = 100


        cad_get.RemoveAllPointMark()        '点種削除
        CAD_Wrt_MkStn(Z1cddoc, XlID, chgxldata)    '座標を点種に表示

        ' Afterwards only overwrite stays enabled, so the same point cannot be appended twice in a
        ' row.
        Key_EnableCtrl = "1,0,1,1,1"
        Call Enable_Ctrl(Key_EnableCtrl)

        Exit Sub
L0:
        If M_form.IntStep = -100 Then M_form.IntStep = 100
        Msg_Box(Lb_Msg, "Error Bt_新取込み_Click(３点から座標計算)" & JmpErrMsg.ErrMsg, 1)
    End Sub

    ''' <summary>
    ''' Removes the most recent reference point. If the third is filled, the third and target are
    ''' cleared and the next double-click refills slot 2. If only the second is filled, clearing
    ''' starts at slot 1. Otherwise everything is cleared.
    ''' </summary>
    Private Sub Bt_NG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_NG.Click

        On Error GoTo L0

        If runapp.xldoc = -9 Then
            Msg_Box(Lb_Msg, "ｴﾗｰ　ﾃﾞｰﾀｼｰﾄがありません。OK?", 0)
            Exit Sub
        End If

        If XLIdx(Get_ActId(Z1xlapp)).ctrl(1) <> 1 Then    '1:ﾃﾞｰﾀｼｰﾄ
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)  'ErrNo 0:OK 1:OK ｷｬﾝｾﾙ
            Exit Sub
        End If

        cad_get.RemoveAllPointMark()        '点種削除

        If Cb_基点３.Text <> "" Then

            Call Form_Clear(2)
            基点_Get_Pos = 2

        Else

            If Cb_基点２.Text <> "" Then

                Call Form_Clear(1)
                基点_Get_Pos = 1
            Else
                Call Form_Clear(0)
                基点_Get_Pos = 0
            End If

        End If

        Key_EnableCtrl = "0,0,0,0"
        Call Enable_Ctrl(Key_EnableCtrl)
        Bt_NG.Focus()

        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Bt_ｷｬﾝｾﾙ_Click(３点から座標計算)", 1)
    End Sub

    ''' <summary>
    ''' Hides the message label on click, but not while a timer message is still pending.
    ''' </summary>
    Friend Sub Lb_Msg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click

        If runapp.xlHld = -100 Then Exit Sub
        If Public_Timer_Msg.Msg <> "" Then Exit Sub 'ｸﾘｯｸｲﾍﾞﾝﾄが起きた時に既にタイマ起動中の為消せない時
        Lb_Msg.Visible = False
    End Sub

#Region "宣言"
    ''' <summary>
    ''' Values match the field positions read by Enable_Ctrl.
    ''' </summary>
    Public Enum KeyNo As Integer
        上取込み = 0
        新取込み = 1
        Cb_求点 = 2
        Tb_比高 = 3
    End Enum


#End Region

End Class
