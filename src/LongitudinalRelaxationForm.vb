' Windows form that lets the user pick three base points and one target point in a connected CAD
' drawing. Each pick is looked up as a station in the active data sheet of the linked Excel
' workbook, a Z value is computed for the target, and the result is written back to the sheet and
' the drawing. CAD mouse events arrive off the UI thread and are marshalled through Invoke into
' LButtonDown, which handles the target pick, and LButtonDblck, which handles the base-point picks
' in turn using 基点_Get_Pos. Picked data lives in H_GetPoi, with slots 0 to 2 for the bases and
' slot 3 for the target, while H_GPoi holds what the CAD helper returns for the drawn guide lines
' and feeds the Z calculation. The combo handlers display the chosen entry and recompute Z, and
' Key_EnableCtrl carries the enabled state of the two import buttons, the target combo and the
' height box between events.
Option Strict Off
Option Explicit On

Public Class LongitudinalRelaxationForm
    Inherits CommonForm

    ''' <summary>
    ''' Main form; it is made visible and activated again whenever this form aborts or finds the
    ''' application handles gone.
    ''' </summary>
    Friend M_form As fm_main
    ''' <summary>
    ''' Excel application passed to every ExcelParts lookup and write; it is used directly only to
    ''' read the active sheet name in Bt_新取込み_Click.
    ''' </summary>
    Friend Z1xlapp As Excel.Application
    ''' <summary>
    ''' CAD document that point marks, guide lines and station text are drawn into.
    ''' </summary>
    Friend Z1cddoc As zwDrawCAD.Document

    ''' <summary>
    ''' Source of the LButtonDown, LButtonDblck and DisConnect events; these are raised off the UI
    ''' thread, so each handler forwards its work through Invoke.
    ''' </summary>
    Friend WithEvents cad_get As zwDrawCAD.Tool

    ''' <summary>
    ''' Four slots sized in Load: 0 to 2 hold the candidate lists for base points 1 to 3 and 3 holds
    ''' the target list; element 0 of each slot is the entry picked in CAD, and its ctrl0 records
    ''' the combo's selected index.
    ''' </summary>
    Friend H_GetPoi()() As 初期設定.Point3D

    ''' <summary>
    ''' Last picked point converted to sheet coordinates; it is later reused for the record built
    ''' from the target before an import.
    ''' </summary>
    Friend _exchangedXlData As 初期設定.spacsv      'エクセルへの書込み用データ
    ''' <summary>
    ''' Index used to restore the target name when a typed name is rejected as a duplicate; it is
    ''' set to 0 on load and not changed anywhere in this form.
    ''' </summary>
    Friend Select_ID_求点 As Integer                'コンボボックスの選択位置
    ''' <summary>
    ''' Row for the next new-import write; it is computed from the sheet index and advanced by one
    ''' after each successful add.
    ''' </summary>
    Friend SetLineNo As Integer                     'ｴｸｾﾙへの書込み位置
    Friend shtName As String                        'シート名
    ''' <summary>
    ''' Which base point the next CAD double-click fills: 0 for the first, 1 for the second, 2 for
    ''' the third, after which it wraps back to 0; the cancel button steps it back.
    ''' </summary>
    Friend 基点_Get_Pos As Integer                  '基点取得位置
    ''' <summary>
    ''' Four comma-separated flags in the order Enable_Ctrl reads them; kept separately because the
    ''' focus handlers temporarily override the controls and Enter restores this value.
    ''' </summary>
    Friend Key_EnableCtrl As String                 '操作ｷｰのON/OFF状態
    ''' <summary>
    ''' True while cad_get is connected; it is cleared before disconnecting so the DisConnect event
    ''' handler does nothing on a disconnect started from this form.
    ''' </summary>
    Friend _cadConnected As Boolean = False         'コネクトフラグ
    Private Leng(2) As Double

    ''' <summary>
    ''' Whatever CAD部品.H_GP_Make_L_Wrt returned for the current guide lines; L_Del_HGP removes the
    ''' lines using it, and the Z calculation reads it. Load seeds it with four one-element arrays
    ''' so a deletion before any drawing still has input.
    ''' </summary>
    Private H_GPoi()() As 初期設定.Point3D

    ''' <summary>
    ''' Names the four controls in the same order as the flags Enable_Ctrl reads.
    ''' </summary>
    Public Enum KeyNo
        上取込み
        新取込み
        Cb_求点
        Tb_比高
    End Enum

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Base combos are DropDownList, so only looked-up stations can be chosen, while the target
    ''' combo is DropDown so a new station name can be typed. All four controls start disabled, and
    ''' H_GetPoi gets four empty slots that the pick and combo handlers index later.
    ''' </summary>
    Private Sub _３点から座標_縦断緩和_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0

        With Me
            BasePoint1Combo.DropDownStyle = ComboBoxStyle.DropDownList
            BasePoint2Combo.DropDownStyle = ComboBoxStyle.DropDownList
            BasePoint3Combo.DropDownStyle = ComboBoxStyle.DropDownList
            Cb_求点.DropDownStyle = ComboBoxStyle.DropDown

            Select_ID_求点 = 0
            shtName = ""
            基点_Get_Pos = 0

            Bt_中止.Focus()
            Bt_新取込み.BringToFront()
            Bt_上取込み.BringToFront()
            Bt_中止.BringToFront()
            Lb_Msg.Visible = False

            Key_EnableCtrl = "0,0,0,0"
            Enable_Ctrl(Key_EnableCtrl)

            ' Slots of H_GetPoi stay Nothing until a pick fills them.
            ReDim H_GetPoi(3)
            ReDim H_GPoi(3)

            Dim Gpo_0(0) As 初期設定.Point3D
            H_GPoi(0) = Gpo_0

            Dim Gpo_1(0) As 初期設定.Point3D
            H_GPoi(1) = Gpo_1

            Dim Gpo_2(0) As 初期設定.Point3D
            H_GPoi(2) = Gpo_2


            Dim Gpo_3(0) As 初期設定.Point3D
            H_GPoi(3) = Gpo_3


        End With

        Fm_Color_Ctl(Me)
        Exit Sub

L0:
        Msg_Box(Lb_Msg, "Error _３点から座標_縦断緩和_Load(３点から座標_縦断緩和)", 1)
    End Sub

    ''' <summary>
    ''' Tears down the session: it removes guide lines, calls Hold_Ctrl(200) and DMY_Write, clears
    ''' point marks and disconnects from CAD, then shows the main form again. The flag is cleared
    ''' before DisConnect so cad_get_DisConnect returns at once instead of invoking DisConnect a
    ''' second time. This also runs when the form closes.
    ''' </summary>
    Private Sub Bt_中止_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_中止.Click
        On Error GoTo L0

        Call CAD部品.L_Del_HGP(Z1cddoc, H_GPoi, -9)
        Call HeronFormParts.Hold_Ctrl(200)
        Call ExcelPartsB.DMY_Write(Z1xlapp, M_form)

        With Me
            cad_get.RemoveAllPointMark()
            ._cadConnected = False
            cad_get.DisConnect()
        End With

        GoTo L1
L0:
        Msg_Box(Lb_Msg, "Error Bt_中止_Click(３点から座標_縦断緩和)", 1)
' Reached on both success and error, so the main form is restored either way.
L1:

        M_form.Visible = True
        M_form.Activate()

    End Sub


    ''' <summary>
    ''' Pat selects how much to clear: 2 clears base point 3 and the target, 1 also clears base
    ''' point 2, and any other value clears all three bases as well; the height box always returns
    ''' to "0". Bt_NG_Click uses this to step back one base point.
    ''' </summary>
    Private Sub Form_Clear(ByVal Pat As Integer)
        'クリア

        With Me
            If 2 <> Pat Then
                If 1 <> Pat Then
                    .BasePoint1Combo.Text = ""
                    .BasePoint1Combo.Items.Clear()
                    .BasePoint1XLabel.Text = ""
                    .BasePoint1YLabel.Text = ""
                    .BasePoint1ZLabel.Text = ""
                End If
                .BasePoint2Combo.Text = ""
                .BasePoint2Combo.Items.Clear()
                .BasePoint2XLabel.Text = ""
                .BasePoint2YLabel.Text = ""
                .BasePoint2ZLabel.Text = ""
            End If
            .BasePoint3Combo.Text = ""
            .BasePoint3Combo.Items.Clear()
            .BasePoint3XLabel.Text = ""
            .BasePoint3YLabel.Text = ""
            .BasePoint3ZLabel.Text = ""

            .Cb_求点.Text = ""
            .Cb_求点.Items.Clear()

            .ToXLabel.Text = ""
            .ToYLabel.Text = ""
            .ToZLabel.Text = ""
            .Tb_比高.Text = "0"
        End With

    End Sub

    ''' <summary>
    ''' Every activation checks the shared runapp state. A value of -100 in xlHld skips everything.
    ''' A -9 in any of the four app or document handles drops the CAD connection and hands control
    ''' back to the main form. Otherwise the form is kept topmost, reconnected if needed and brought
    ''' to the foreground.
    ''' </summary>
    Private Sub _３点から座標_縦断緩和_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim hWnd As Long, rtn As Long
        If 初期設定.runapp.xlHld = -100 Then
            Exit Sub

        ElseIf 初期設定.runapp.cdapp = -9 Or 初期設定.runapp.cddoc = -9 Or 初期設定.runapp.xldoc = -9 Or 初期設定.runapp.xlapp = -9 Then
            If _cadConnected = True Then
                _cadConnected = False
                cad_get.DisConnect()
                cad_get = Nothing
            End If
            M_form.Visible = True
            M_form.Activate()
            Exit Sub

        Else
            With Me
                If .TopMost = False Then
                    .TopMost = True
                End If
                If _cadConnected = False Then
                    _cadConnected = .cad_get.Connect()
                End If
            End With

            ' The window is looked up by this fixed caption, not by Me.Text.
            hWnd = API関係.FindWindow(vbNullString, "_３点から座標_縦断緩和")
            rtn = API関係.SetForegroundWindow(hWnd)

        End If

    End Sub


    ''' <summary>
    ''' Raised when CAD closes the link on its side. It is ignored if the form already counts itself
    ''' disconnected; otherwise DisConnect runs on the UI thread with the view and the caption.
    ''' </summary>
    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect
        Dim WinText As String

        If Me._cadConnected = False Then Exit Sub
        WinText = Me.Text
        Invoke(New Dele_DisConnect(AddressOf DisConnect), New Object() {vw, WinText})
        Me._cadConnected = False

    End Sub

    ''' <summary>
    ''' A title-bar double click is first processed by the base class, then TopMost is dropped and
    ''' this window's handle is passed to API関係.CloseWindow; all other messages go straight to the
    ''' base class.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim hWnd As Long
        Dim WinText As String
        Const WM_NCLBUTTONDBLCLK As Integer = &HA3

        Select Case m.Msg
            Case WM_NCLBUTTONDBLCLK
                'タイトルバーのダブルクリック時
                MyBase.WndProc(m)
                WinText = Me.Text
                hWnd = API関係.FindWindow(vbNullString, WinText)
                Me.TopMost = False
                API関係.CloseWindow(hWnd)
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

    ''' <summary>
    ''' Closing runs the same teardown as the abort button.
    ''' </summary>
    Private Sub Ctl_Box_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Call Bt_中止_Click(Nothing, Nothing)
    End Sub


    ''' <summary>
    ''' Handles the target pick on the UI thread. It needs all three bases, a live Excel link and a
    ''' data sheet as the active sheet. The snapped point is converted to sheet coordinates and
    ''' looked up. A match builds a list whose element 0 is the picked point followed by the sheet
    ''' matches, while a -100 error yields a single unnamed entry at the picked X,Y with Z 0. Either
    ''' way the list becomes H_GetPoi(3) and the guide lines are redrawn.
    ''' </summary>
    Private Sub LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)
        'Invokeから呼ばれる関数。他スレッドからのコントロール呼び出し不可対策
        Dim xyz As 初期設定.Point3D()

        On Error GoTo L1
        'タイマーコントロールを設定
        Public_Timer_Msg.Label = Lb_Msg
        ' Delegates that the ExcelParts calls use to start and stop the wait-message timer on
        ' Lb_Msg.
        DeleTimerON = AddressOf Idx_Make_Timer_ON
        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF

        'リンク判定
        If ExcelParts.CheckLineState(DeleTimerON, DeleTimerOFF, Z1xlapp) = -9 Then
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            Exit Sub
        End If

        'ｶﾚﾝﾄｼｰﾄ判定
        Dim shtnum As Integer = ExcelParts.Get_ActId(Z1xlapp)       '0 ﾃﾞｰﾀｼｰﾄ１　1 ﾃﾞｰﾀｼｰﾄ２
        ' ctrl(1) = 1 marks a data sheet; any other active sheet is refused.
        If XLIdx(shtnum).ctrl(1) <> 1 Then    'XLIdx(Nidx).ctrl(0)=測点 XLIdx(Nidx).ctrl(1)=ﾃﾞｰﾀｼｰﾄ XLIdx(Nidx).ctrl(2)始点 XLIdx(Nidx).ctrl(3)終点
            Me.Activate()
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        With Me
            ' The target pick is ignored until all three bases are shown, which also guarantees
            ' that H_GetPoi(0) to (2) exist for the duplicate test below.
            If .BasePoint1Combo.Text = "" Or .BasePoint2Combo.Text = "" Or .BasePoint3Combo.Text = "" Then Exit Sub
            .cad_get.RemoveAllPointMark()
            ' Nothing happens unless the click snaps to a drawing point.
            If vw.Document.Snap.Snapping(DownPoint, vw) = True Then
                Call CAD部品.L_Del_HGP(Z1cddoc, H_GPoi, -9)   'ｶﾚﾝﾄ点のﾍﾙﾌﾟ及び地山線の線図を削除
                _exchangedXlData = 関数.cdget_xldat(DownPoint, shtnum)           '断面・縦断取得&ｴｸｾﾙｼｰﾄと同様の座標へ変換
                ' The mark is placed at the point converted back from sheet coordinates, so it
                ' sits where the sheet data puts it rather than at the raw click.
                DownPoint = 関数.DPoint_CVT(_exchangedXlData, shtnum)
                .cad_get.AddPointMark(1, DownPoint, Z1cddoc)
                Dim Szz = 関数.MakeFormatPattern(XlsSettings.桁数) '小数点以下の表示桁数

                Public_Timer_Msg.Label = Lb_Msg
                ' 9 means the point matched a sheet station and Tmp_Data_xyz holds the candidates.
                If ExcelParts.xls_sten_get(DeleTimerON, DeleTimerOFF, .Z1xlapp, ._exchangedXlData, Tmp_Data_xyz) = 9 Then
                    ' Only X and Y are compared, each within CadParameters.精度. With tolerance t, a
                    ' point off by t/2 in X and 0 in Y counts as a base point and is rejected.
                    If (Math.Abs(H_GetPoi(0)(0).x - Tmp_Data_xyz(0).x) < CadParameters.精度 And Math.Abs(H_GetPoi(0)(0).y - Tmp_Data_xyz(0).y) < CadParameters.精度) _
                    Or (Math.Abs(H_GetPoi(1)(0).x - Tmp_Data_xyz(0).x) < CadParameters.精度 And Math.Abs(H_GetPoi(1)(0).y - Tmp_Data_xyz(0).y) < CadParameters.精度) _
                    Or (Math.Abs(H_GetPoi(2)(0).x - Tmp_Data_xyz(0).x) < CadParameters.精度 And Math.Abs(H_GetPoi(2)(0).y - Tmp_Data_xyz(0).y) < CadParameters.精度) Then
                        Msg_Box(Lb_Msg, "基点と同一点は選べません。OK?", 0)
                        Exit Sub
                    End If
                    ' ReDim to Length gives one more element than Tmp_Data_xyz. For 2 matches, xyz
                    ' has 3 elements: slot 0 holds the picked point and the matches are copied in
                    ' from index 1.
                    ReDim xyz(Tmp_Data_xyz.Length)
                    xyz(0) = 関数.ToPoint3D(_exchangedXlData)
                    Call Copy_Matrix(xyz, 1, Tmp_Data_xyz)
                    Call Dsp_Fm_Data(xyz, .Cb_求点, .ToXLabel, .ToYLabel, .ToZLabel, Szz, False, 0) 'indexの位置へ
                    H_GetPoi(3) = xyz             '第2性体からGet
                ElseIf JmpErrMsg.ErrNo <> -100 Then
                    GoTo L1
                Else
                    ReDim Tmp_Data_xyz(0)
                    With Tmp_Data_xyz(0)
                        .sten = ""
                        .x = _exchangedXlData.x
                        .y = _exchangedXlData.y
                        .z = 0
                    End With
                    Call Dsp_Fm_Data(Tmp_Data_xyz, .Cb_求点, .ToXLabel, .ToYLabel, .ToZLabel, Szz, False, 0) 'indexの位置へ
                    H_GetPoi(3) = Tmp_Data_xyz             '第2性体からGet
                End If
                '最後に追加された要素は、求点となる．
                H_GetPoi(3)(0).ctrl3 = -100
                ' Rebuilt after ctrl3 of the picked entry is set to -100, using the curve type
                ' from Get_RBtn. The returned value replaces H_GPoi, so later deletions and the Z
                ' calculation use the new lines.
                H_GPoi = CAD部品.H_GP_Make_L_Wrt(Z1cddoc, shtnum, H_GetPoi, Get_RBtn())          '中線設定
                ' Provisional flags. When the index changes, the SelectedIndex assignment below
                ' runs Cb_求点_SelectedIndexChanged, which computes Z and can replace and apply
                ' these flags.
                Key_EnableCtrl = "0,0,1,1"
                .Cb_求点.SelectedIndex = 0

                .Cb_求点.Select()
                Call Form_Activate_Timer("_３点から座標_縦断緩和", ActTime)
            End If
        End With
        Exit Sub

L1:
        ' An empty JmpErrMsg.ErrMsg means the error came from this method's own code, so a generic
        ' message is shown; otherwise the helper's message and number are shown.
        If JmpErrMsg.ErrMsg = "" Then
            Msg_Box(Lb_Msg, "Error cad_get_LButtonDblck(３点から座標_縦断緩和)", 1)
            Exit Sub
        Else
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Forwards the CAD single click to LButtonDown on the UI thread.
    ''' </summary>
    Private Sub cad_get_LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDown
        Invoke(New Dele_LButtonDown(AddressOf LButtonDown), New Object() {vw, DownPoint})

    End Sub

    ''' <summary>
    ''' Handles base-point picks in turn, following 基点_Get_Pos. Only picks that match a sheet
    ''' station are accepted; a -100 lookup result leaves everything unchanged. Picking the first
    ''' base clears the whole form. The second and third picks are refused when their X,Y fall
    ''' within CadParameters.精度 of an earlier base.
    ''' </summary>
    Private Sub LButtonDblck(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)
        Dim shtnum As Integer = ExcelParts.Get_ActId(Z1xlapp)       '0 ﾃﾞｰﾀｼｰﾄ１　1 ﾃﾞｰﾀｼｰﾄ２
        Dim Wk_GetPoi()() As 初期設定.Point3D
        If XLIdx(shtnum).ctrl(1) <> 1 Then    'XLIdx(Nidx).ctrl(0)=測点 XLIdx(Nidx).ctrl(1)=ﾃﾞｰﾀｼｰﾄ XLIdx(Nidx).ctrl(2)始点 XLIdx(Nidx).ctrl(3)終点
            Me.Activate()
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        On Error GoTo L2

        With Me
            .cad_get.RemoveAllPointMark()
            If vw.Document.Snap.Snapping(DownPoint, vw) = True Then

                .cad_get.AddPointMark(1, DownPoint, Z1cddoc)
                _exchangedXlData = 関数.cdget_xldat(DownPoint, shtnum)           '断面・縦断取得&ｴｸｾﾙｼｰﾄと同様の座標へ変換
                Dim Szz = 関数.MakeFormatPattern(XlsSettings.桁数) '小数点以下の表示桁数

                Public_Timer_Msg.Label = Lb_Msg
                DeleTimerON = AddressOf Idx_Make_Timer_ON
                DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
                If ExcelParts.xls_sten_get(DeleTimerON, DeleTimerOFF, .Z1xlapp, ._exchangedXlData, Tmp_Data_xyz) = 9 Then
                    'ｴｸｾﾙから測点取得成功
                    Select Case 基点_Get_Pos
                        ' First base: the sequence restarts, so every control is disabled and all
                        ' earlier bases and the target are cleared.
                        Case 0
                            Key_EnableCtrl = "0,0,0,0"
                            Call Enable_Ctrl(Key_EnableCtrl)
                            Call Form_Clear(0)
                            Call Dsp_Fm_Data(Tmp_Data_xyz, .BasePoint1Combo, .BasePoint1XLabel, .BasePoint1YLabel, .BasePoint1ZLabel, Szz, True, 0) 'indexの位置へ
                            H_GetPoi(0) = Tmp_Data_xyz             '第2性体からGet
                            ' When the index changes, selecting 0 runs
                            ' Cb_基点１_SelectedIndexChanged, which shows the entry and records the
                            ' index in ctrl0.
                            .BasePoint1Combo.SelectedIndex = 0
                            基点_Get_Pos = 1
                        Case 1
                            If (Math.Abs(H_GetPoi(0)(0).x - Tmp_Data_xyz(0).x) < CadParameters.精度 And Math.Abs(H_GetPoi(0)(0).y - Tmp_Data_xyz(0).y) < CadParameters.精度) Then
                                Me.Activate()
                                Msg_Box(Lb_Msg, "同一基点は選べません。OK?", 0)
                                ' A rejected pick keeps 基点_Get_Pos at 1, so the next double-click
                                ' retries the second base.
                                Exit Sub
                            Else
                                Call Dsp_Fm_Data(Tmp_Data_xyz, .BasePoint2Combo, .BasePoint2XLabel, .BasePoint2YLabel, .BasePoint2ZLabel, Szz, True, 0) 'indexの位置へ
                                H_GetPoi(1) = Tmp_Data_xyz             '第2性体からGet
                                .BasePoint2Combo.SelectedIndex = 0
                                基点_Get_Pos = 2
                            End If
                        ' Third base: on success the counter wraps to 0, so another double-click
                        ' starts a new set.
                        Case 2
                            If ((Math.Abs(H_GetPoi(0)(0).x - Tmp_Data_xyz(0).x) < CadParameters.精度 And Math.Abs(H_GetPoi(0)(0).y - Tmp_Data_xyz(0).y) < CadParameters.精度) _
                             Or (Math.Abs(H_GetPoi(1)(0).x - Tmp_Data_xyz(0).x) < CadParameters.精度 And Math.Abs(H_GetPoi(1)(0).y - Tmp_Data_xyz(0).y) < CadParameters.精度)) Then
                                Me.Activate()
                                Msg_Box(Lb_Msg, "同一基点は選べません。OK?", 0)
                            Else
                                H_GetPoi(2) = Tmp_Data_xyz             '第2性体からGet
                                Wk_GetPoi = H_GetPoi
                                ReDim Preserve Wk_GetPoi(2)
                                Wk_GetPoi(2)(0).ctrl0 = 初期設定.RadioNum.None
                                Call Dsp_Fm_Data(Tmp_Data_xyz, .BasePoint3Combo, .BasePoint3XLabel, .BasePoint3YLabel, .BasePoint3ZLabel, Szz, True, 0) 'indexの位置へ
                                .BasePoint3Combo.SelectedIndex = 0
                                基点_Get_Pos = 0
                            End If
                        Case Else
                    End Select

                ElseIf JmpErrMsg.ErrNo <> -100 Then
                    GoTo L2
                End If
            End If
        End With
        Exit Sub

L2:
        If JmpErrMsg.ErrMsg = "" Then
            Msg_Box(Lb_Msg, "Error cad_get_LButtonDblck(３点から座標_縦断緩和)", 1)
            Exit Sub
        Else
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Forwards the CAD double click to LButtonDblck on the UI thread, reusing the LButtonDown
    ''' delegate type because the signatures match.
    ''' </summary>
    Private Sub cad_get_LButtonDblck(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDblck
        Invoke(New Dele_LButtonDown(AddressOf LButtonDblck), New Object() {vw, DownPoint})
    End Sub

    ''' <summary>
    ''' Shows the chosen candidate for base 1. When all bases and the target are shown, it
    ''' recomputes the target Z from H_GPoi and the height in Tb_比高. An index of -1 (combo cleared)
    ''' is still written to ctrl0 before the method returns. Once the labels are filled Jump is 1,
    ''' so a later error such as a non-numeric height ends silently.
    ''' </summary>
    Private Sub Cb_基点１_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BasePoint1Combo.SelectedIndexChanged
        On Error GoTo L0

        Dim RetZ As Double
        Dim i_cb_保, i_cb_1, i_cb_2, i_cb_3 As Integer, Szz As String, Jump As Integer = 0
        i_cb_保 = Cb_求点.SelectedIndex
        i_cb_1 = BasePoint1Combo.SelectedIndex
        H_GetPoi(0)(0).ctrl0 = i_cb_1
        i_cb_2 = BasePoint2Combo.SelectedIndex
        i_cb_3 = BasePoint3Combo.SelectedIndex

        If i_cb_1 < 0 Then
            Exit Sub
        End If

        Szz = 関数.MakeFormatPattern(XlsSettings.桁数)   '小数点以下の表示桁数

        BasePoint1Combo.Text = H_GetPoi(0)(i_cb_1).sten
        BasePoint1XLabel.Text = Format(H_GetPoi(0)(i_cb_1).x, Szz)
        BasePoint1YLabel.Text = Format(H_GetPoi(0)(i_cb_1).y, Szz)
        BasePoint1ZLabel.Text = Format(H_GetPoi(0)(i_cb_1).z, Szz)
        Jump = 1

        ' Z is recalculated only when every X label, including the target's, is filled; a base
        ' change made before any target pick stops here.
        If BasePoint1XLabel.Text = "" Or BasePoint2XLabel.Text = "" Or BasePoint3XLabel.Text = "" Or ToXLabel.Text = "" Then Exit Sub
        RetZ = ArcCalculator.Get_XYZ_To_F_Ver(H_GPoi, Double.Parse(Tb_比高.Text))
        ToZLabel.Text = Format(RetZ, Szz)
        ' Moves the target combo back to its first entry, the point picked in CAD.
        Cb_求点.SelectedIndex = 0
        Cb_求点.Select()

        Exit Sub
L0:
        ' Jump 1 ends without a message; 0 and other values fall through to the error box.
        Select Case Jump
            Case 0
            Case 1
                Exit Sub
            Case 2
            Case Else
        End Select
        Msg_Box(Lb_Msg, "Error Cb_基点１_SelectedIndexChanged(３点から座標_縦断緩和)", 1)
    End Sub

    ''' <summary>
    ''' Same flow as the base 1 handler, using slot 1 and base 2's controls.
    ''' </summary>
    Private Sub Cb_基点２_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BasePoint2Combo.SelectedIndexChanged
        On Error GoTo L0

        Dim RetZ As Double
        Dim i_cb_保, i_cb_1, i_cb_2, i_cb_3 As Integer, Szz As String, Jump As Integer = 0
        i_cb_1 = BasePoint1Combo.SelectedIndex
        i_cb_2 = BasePoint2Combo.SelectedIndex
        H_GetPoi(1)(0).ctrl0 = i_cb_2
        i_cb_3 = BasePoint3Combo.SelectedIndex
        i_cb_保 = Cb_求点.SelectedIndex

        If i_cb_2 < 0 Then
            Exit Sub
        End If

        Szz = 関数.MakeFormatPattern(XlsSettings.桁数)   '小数点以下の表示桁数

        BasePoint2Combo.Text = H_GetPoi(1)(i_cb_2).sten
        BasePoint2XLabel.Text = Format(H_GetPoi(1)(i_cb_2).x, Szz)
        BasePoint2YLabel.Text = Format(H_GetPoi(1)(i_cb_2).y, Szz)
        BasePoint2ZLabel.Text = Format(H_GetPoi(1)(i_cb_2).z, Szz)
        Jump = 1

        If BasePoint1XLabel.Text = "" Or BasePoint2XLabel.Text = "" Or BasePoint3XLabel.Text = "" Or ToXLabel.Text = "" Then Exit Sub
        RetZ = ArcCalculator.Get_XYZ_To_F_Ver(H_GPoi, Double.Parse(Tb_比高.Text))
        ToZLabel.Text = Format(RetZ, Szz)
        Cb_求点.SelectedIndex = 0
        Cb_求点.Select()

        Exit Sub
L0:
        Select Case Jump
            Case 0
            Case 1
                Exit Sub
            Case 2
            Case Else
        End Select
        Msg_Box(Lb_Msg, "Error Cb_基点２_SelectedIndexChanged(３点から座標_縦断緩和)", 1)
    End Sub

    ''' <summary>
    ''' Same flow as the base 1 handler, using slot 2 and base 3's controls.
    ''' </summary>
    Private Sub Cb_基点３_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BasePoint3Combo.SelectedIndexChanged
        On Error GoTo L0

        Dim RetZ As Double
        Dim i_cb_保, i_cb_1, i_cb_2, i_cb_3 As Integer, Szz As String, Jump As Integer = 0

        i_cb_1 = BasePoint1Combo.SelectedIndex
        i_cb_2 = BasePoint2Combo.SelectedIndex
        i_cb_3 = BasePoint3Combo.SelectedIndex
        H_GetPoi(2)(0).ctrl0 = i_cb_3
        i_cb_保 = Cb_求点.SelectedIndex

        If i_cb_3 < 0 Then
            Exit Sub
        End If

        Szz = 関数.MakeFormatPattern(XlsSettings.桁数)   '小数点以下の表示桁数

        BasePoint3Combo.Text = H_GetPoi(2)(i_cb_3).sten
        BasePoint3XLabel.Text = Format(H_GetPoi(2)(i_cb_3).x, Szz)
        BasePoint3YLabel.Text = Format(H_GetPoi(2)(i_cb_3).y, Szz)
        BasePoint3ZLabel.Text = Format(H_GetPoi(2)(i_cb_3).z, Szz)
        Jump = 1

        If BasePoint1XLabel.Text = "" Or BasePoint2XLabel.Text = "" Or BasePoint3XLabel.Text = "" Or ToXLabel.Text = "" Then Exit Sub
        RetZ = ArcCalculator.Get_XYZ_To_F_Ver(H_GPoi, Double.Parse(Tb_比高.Text))
        ToZLabel.Text = Format(RetZ, Szz)
        Cb_求点.SelectedIndex = 0
        Cb_求点.Select()

        Exit Sub

L0:
        Select Case Jump
            Case 0
            Case 1
                Exit Sub
            Case 2
            Case Else
        End Select
        Msg_Box(Lb_Msg, "Error Cb_基点３_SelectedIndexChanged(３点から座標_縦断緩和)", 1)
    End Sub

    ''' <summary>
    ''' Shows the chosen target entry, recomputes Z for entry 0, and decides which import button is
    ''' available. Entry 0 is checked against existing station names: -9 from Same_Sten_Chk means
    ''' the name exists, so only overwrite is enabled; otherwise only new import is. Any other entry
    ''' is an existing sheet station, so overwrite is enabled.
    ''' </summary>
    Private Sub Cb_求点_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_求点.SelectedIndexChanged
        On Error GoTo L0

        Dim Szz As String, RETZ As Double, 既存 As Integer
        Dim i_cb_1, i_cb_2, i_cb_3 As Integer
        Dim i_cb As Integer = Cb_求点.SelectedIndex
        H_GetPoi(3)(0).ctrl0 = i_cb
        If i_cb < 0 Then
            Exit Sub
        End If

        ' Nothing to do until all three bases are set.
        If BasePoint3Combo.Text = "" Then
            Exit Sub
        End If
        ' Empty name before the display step: only the provisional flags change, and they are
        ' applied on Enter.
        If Cb_求点.Text = "" Then
            Key_EnableCtrl = "0,0,1,1"
        End If

        i_cb_1 = BasePoint1Combo.SelectedIndex
        i_cb_2 = BasePoint2Combo.SelectedIndex
        i_cb_3 = BasePoint3Combo.SelectedIndex


        Szz = 関数.MakeFormatPattern(XlsSettings.桁数)   '小数点以下の表示桁数

        Cb_求点.Text = H_GetPoi(3)(i_cb).sten
        ToXLabel.Text = Format(H_GetPoi(3)(i_cb).x, Szz)
        ToYLabel.Text = Format(H_GetPoi(3)(i_cb).y, Szz)
        ToZLabel.Text = Format(H_GetPoi(3)(i_cb).z, Szz)

        ' Z is recalculated only for entry 0, and only when no selected base entry carries ctrl0 =
        ' -9; other entries keep the Z shown from the sheet.
        If H_GetPoi(0)(i_cb_1).ctrl0 <> -9 And H_GetPoi(1)(i_cb_2).ctrl0 <> -9 And H_GetPoi(2)(i_cb_3).ctrl0 <> -9 And i_cb = 0 Then
            RETZ = ArcCalculator.Get_XYZ_To_F_Ver(H_GPoi, Double.Parse(Tb_比高.Text))
            ToZLabel.Text = Format(RETZ, Szz)
        End If

        If Cb_求点.Text <> "" Then
            If Cb_求点.SelectedIndex = 0 Then
                既存 = ExcelParts.Same_Sten_Chk(Z1xlapp, Cb_求点.Text) '測点の有無チェック
                If 既存 = -9 Then
                    Key_EnableCtrl = "1,0,1,1"
                    Call Enable_Ctrl(Key_EnableCtrl)
                    Bt_上取込み.Select()
                Else
                    Key_EnableCtrl = "0,1,1,1"
                    Call Enable_Ctrl(Key_EnableCtrl)
                    Bt_新取込み.Focus()
                End If
            Else
                Key_EnableCtrl = "1,0,1,1"
                Call Enable_Ctrl(Key_EnableCtrl)
                Bt_上取込み.Select()
            End If

            Exit Sub
        End If

        ' Reached only when the entry has no name; focus moves away without enabling an import.
        Me.Select()

        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Cb_求点_SelectedIndexChanged(３点から座標_縦断緩和)", 1)
    End Sub

    ''' <summary>
    ''' Returns the RadioNum of the checked curve-type button. If several are checked the last test
    ''' wins, and with none checked the Integer default 0 is returned.
    ''' </summary>
    Private Function Get_RBtn() As Integer
        Dim Leng As Integer

        If Rb_直線.Checked = True Then
            Leng = RadioNum.RP_直線
        End If

        If Rb_曲単曲線.Checked = True Then
            Leng = RadioNum.RP_曲単曲線
        End If

        If Rb_単曲線.Checked = True Then
            Leng = RadioNum.RP_単曲線
        End If

        If Rb_直単.Checked Then
            Leng = RadioNum.RP_直単
        End If

        If Rb_単直.Checked Then
            Leng = RadioNum.RP_単直
        End If

        Return Leng

    End Function

    ''' <summary>
    ''' Each radio handler enforces single selection by hand, then redraws the guide lines even if
    ''' the button was already checked.
    ''' </summary>
    Private Sub Rb_直線_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_直線.Click
        If Not Rb_直線.Checked = True Then
            Rb_直線.Checked = True
            Rb_曲単曲線.Checked = False
            Rb_単曲線.Checked = False
            Rb_単直.Checked = False
            Rb_直単.Checked = False
        End If
        Write_Line()
    End Sub

    Private Sub Rb_曲単曲線_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_曲単曲線.Click
        If Not Rb_曲単曲線.Checked = True Then
            Rb_直線.Checked = False
            Rb_曲単曲線.Checked = True
            Rb_単曲線.Checked = False
            Rb_単直.Checked = False
            Rb_直単.Checked = False
        End If
        Write_Line()
    End Sub

    Private Sub Rb_単曲線_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_単曲線.Click
        If Not Rb_単曲線.Checked = True Then
            Rb_直線.Checked = False
            Rb_曲単曲線.Checked = False
            Rb_単曲線.Checked = True
            Rb_単直.Checked = False
            Rb_直単.Checked = False
        End If
        Write_Line()
    End Sub

    Private Sub Rb_単直_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_単直.Click
        If Not Rb_単直.Checked = True Then
            Rb_直線.Checked = False
            Rb_曲単曲線.Checked = False
            Rb_単曲線.Checked = False
            Rb_単直.Checked = True
            Rb_直単.Checked = False
        End If
        Write_Line()
    End Sub

    Private Sub Rb_直単_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_直単.Click
        If Not Rb_直単.Checked = True Then
            Rb_直線.Checked = False
            Rb_曲単曲線.Checked = False
            Rb_単曲線.Checked = False
            Rb_単直.Checked = False
            Rb_直単.Checked = True
        End If
        Write_Line()
    End Sub

    ''' <summary>
    ''' Redraws the guide lines for the current curve type, but only after a target has been shown;
    ''' old lines are deleted first so they do not stay in the drawing.
    ''' </summary>
    Private Sub Write_Line()
        On Error GoTo L0

        If ToXLabel.Text <> "" Then
            ' Length is 4 after Load, so this only stops on an array that was never sized.
            If H_GetPoi.Length <= 1 Then Exit Sub
            Call CAD部品.L_Del_HGP(Z1cddoc, H_GPoi, -9)
            H_GPoi = CAD部品.H_GP_Make_L_Wrt(Z1cddoc, ExcelParts.Get_ActId(Z1xlapp), H_GetPoi, Get_RBtn())
        End If

        Exit Sub
L0:
        Msg_Box(Lb_Msg, "error Write_Line(縦断出力)", 1)

    End Sub

    ''' <summary>
    ''' On Enter, applies the stored flags and, for a non-empty name, renames target entry 0. A name
    ''' already present in the sheet (-9) is refused and the combo text is restored from
    ''' H_GetPoi(3)(Select_ID_求点). Otherwise entry 0 and combo item 0 take the new name, and only
    ''' new import is enabled.
    ''' </summary>
    Private Sub Cb_求点_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Cb_求点.KeyPress
        Dim Stn As String, 既存 As Integer
        Dim Jump As Integer

        On Error GoTo L0

        If e.KeyChar = vbCr Then
            Enable_Ctrl(Key_EnableCtrl)
            ' Handled stops the Enter key from being processed further by the combo.
            e.Handled = True

            Jump = 1
            Stn = Cb_求点.Text
            If Stn = "" Then
                Exit Sub
            End If

            既存 = ExcelParts.Same_Sten_Chk(Z1xlapp, Stn) '測点の有無チェック
            If 既存 = -9 Then
                Msg_Box(Lb_Msg, "同一測点名が存在します。OK?", 0)
                Cb_求点.Text = H_GetPoi(3)(Select_ID_求点).sten
            Else
                H_GetPoi(3)(0).sten = Stn
                ' Item 0 is replaced so the list shows the same name as H_GetPoi(3)(0).
                Cb_求点.Items.RemoveAt(0)
                Cb_求点.Items.Insert(0, Stn)   '既存Item置き換え
                Key_EnableCtrl = "0,1,1,1"
                Call Enable_Ctrl(Key_EnableCtrl)
                Cb_求点.Text = Stn
                Bt_新取込み.Focus()
            End If
            Jump = 2
        End If

        Exit Sub
L0:
        Select Case Jump
            Case 1
            Case 2
        End Select
        Msg_Box(Lb_Msg, "Error Cb_求点_KeyPress(３点から座標_縦断緩和)", 1)
    End Sub

    ''' <summary>
    ''' On Enter, checks the height, copies the typed target name into entry 0, then forces a Z
    ''' recalculation through Cb_求点_SelectedIndexChanged. A height that does not parse as a Double
    ''' gives a message and resets the box to "0".
    ''' </summary>
    Private Sub Tb_比高_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_比高.KeyPress
        Dim Stn As String, HikouZ As Double 'チェック用
        Dim Jump As Integer

        On Error GoTo L0

        Stn = Cb_求点.Text
        If e.KeyChar = vbCr Then
            Enable_Ctrl(Key_EnableCtrl)
            e.Handled = True

            Jump = 1
            'チェック実測の数字入力チェック
            HikouZ = Double.Parse(Tb_比高.Text)
            Jump = 2

            If Stn <> "" Then
                H_GetPoi(3)(0).sten = Stn
                Cb_求点.Items.RemoveAt(0)
                Cb_求点.Items.Insert(0, Stn)   '既存Item置き換え
                Cb_求点.Select()
            End If

            ' Setting SelectedIndex to its current value raises no SelectedIndexChanged, so when
            ' it is already 0 the handler is called directly.
            If Cb_求点.SelectedIndex = 0 Then
                Cb_求点_SelectedIndexChanged(Nothing, Nothing)
            Else
                Cb_求点.SelectedIndex = 0
            End If

        End If
        Exit Sub

L0:
        Select Case Jump
            Case 1
                Msg_Box(Lb_Msg, "比高の入力に誤りがあります。OK?", 0)
                Tb_比高.Text = "0"
                Exit Sub
            Case 2
            Case Else
        End Select
        Msg_Box(Lb_Msg, "Error Tb_比高_KeyPress(３点から座標_縦断緩和)", 1)
    End Sub

    ''' <summary>
    ''' While the target name is being edited, only the combo stays enabled; Enter restores
    ''' Key_EnableCtrl.
    ''' </summary>
    Private Sub Cb_求点_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cb_求点.GotFocus
        Enable_Ctrl("0,0,1,0")
    End Sub

    ''' <summary>
    ''' Likewise for the height box: only it stays enabled until Enter.
    ''' </summary>
    Private Sub Tb_比高_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_比高.GotFocus
        Enable_Ctrl("0,0,0,1")
    End Sub

    ''' <summary>
    ''' ONFF holds comma-separated flags for 上取込み, 新取込み, Cb_求点 and Tb_比高 in that order; "0" disables
    ''' and any other text enables. Fields beyond the fourth are ignored. Fewer than four fields
    ''' raise an index error that goes to L0 after the earlier controls have already been set.
    ''' </summary>
    Private Sub Enable_Ctrl(ByVal ONFF As String)
        Dim str() As String

        On Error GoTo L0
        str = ONFF.Split(",")
        If str(0) = "0" Then
            Bt_上取込み.Enabled = False
        Else
            Bt_上取込み.Enabled = True
        End If
        If str(1) = "0" Then
            Bt_新取込み.Enabled = False
        Else
            Bt_新取込み.Enabled = True
        End If
        If str(2) = "0" Then
            Cb_求点.Enabled = False
        Else
            Cb_求点.Enabled = True
        End If
        If str(3) = "0" Then
            Tb_比高.Enabled = False
        Else
            Tb_比高.Enabled = True
        End If
        Exit Sub

L0:
        Msg_Box(Lb_Msg, "Error Enable_Ctrl(３点から座標_縦断緩和)", 1)
    End Sub

    ''' <summary>
    ''' Overwrite: after a data-sheet check and confirmation, it builds the record from target slot
    ''' 3, the combo text, the shown Z text and the selected entry, then passes it to XLS_data_Set.
    ''' M_form.IntStep is -100 during the write and 100 afterwards.
    ''' </summary>
    Private Sub Bt_上取込み_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_上取込み.Click
        Dim shtnum, Set_id As Integer
        Dim Result As MsgBoxResult

        On Error GoTo L0

        If runapp.xldoc = -9 Then
            Msg_Box(Lb_Msg, "ｴﾗｰ　ﾃﾞｰﾀｼｰﾄがありませんOK?", 0)
            Exit Sub
        End If

        shtnum = ExcelParts.Get_ActId(Z1xlapp)       '0 ﾃﾞｰﾀｼｰﾄ１　1 ﾃﾞｰﾀｼｰﾄ２
        If XLIdx(shtnum).ctrl(1) <> 1 Then    'XLIdx(Nidx).ctrl(0)=測点 XLIdx(Nidx).ctrl(1)=ﾃﾞｰﾀｼｰﾄ XLIdx(Nidx).ctrl(2)始点 XLIdx(Nidx).ctrl(3)終点
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        Result = MsgBox("ﾃﾞｰﾀを上書き取込みします。", MsgBoxStyle.OkCancel)
        If Result = MsgBoxResult.Cancel Then
            Exit Sub
        End If

        ' A cleared selection (-1) falls back to entry 0, the picked point.
        Set_id = Me.Cb_求点.SelectedIndex           '取込み対象インデックス
        If Set_id < 0 Then
            Set_id = 0
        End If
        _exchangedXlData = 関数.GetXYZ_GetP(H_GetPoi, Cb_求点.Text, 3, ToZLabel.Text, Set_id)
        M_form.IntStep = -100

        'ｴｸｾﾙタイマーコントロールを設定
        Public_Timer_Msg.Label = Lb_Msg
        DeleTimerON = AddressOf Idx_Make_Timer_ON
        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
        ExcelParts.XLS_data_Set(DeleTimerON, DeleTimerOFF, Z1xlapp, _exchangedXlData)
        M_form.IntStep = 100
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Bt_上取込み_Click(３点から座標_縦断緩和)", 1)
    End Sub

    ''' <summary>
    ''' New import: appends the target as a new station row, registers it in the sheet index and
    ''' writes the station marker into CAD. It needs a data sheet and a non-empty name.
    ''' </summary>
    Private Sub Bt_新取込み_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_新取込み.Click
        Dim shtnum, Set_id As Integer
        Dim ActSheet As Excel.Worksheet

        On Error GoTo L0

        If runapp.xldoc = -9 Then
            Msg_Box(Lb_Msg, "ｴﾗｰ　ﾃﾞｰﾀｼｰﾄがありません。OK?", 0)
            Exit Sub
        End If

        shtnum = ExcelParts.Get_ActId(Z1xlapp)       '0 ﾃﾞｰﾀｼｰﾄ１　1 ﾃﾞｰﾀｼｰﾄ２
        If XLIdx(shtnum).ctrl(1) <> 1 Then    'XLIdx(Nidx).ctrl(0)=測点 XLIdx(Nidx).ctrl(1)=ﾃﾞｰﾀｼｰﾄ XLIdx(Nidx).ctrl(2)始点 XLIdx(Nidx).ctrl(3)終点
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        If Cb_求点.Text = "" Then
            Msg_Box(Lb_Msg, "測点を入力して下さい。OK?", 0)
            Exit Sub
        End If

        ' The COM sheet object is released right after its name is read, so the reference is not
        ' held.
        ActSheet = CType(Z1xlapp.ActiveSheet, Excel.Worksheet)
        shtName = ActSheet.Name
        System.Runtime.InteropServices.Marshal.ReleaseComObject(ActSheet)
        ' Writing starts two rows past ctrl(0): with ctrl(0) = 10, writing starts at row 12.
        SetLineNo = XLIdx(shtnum).ctrl(0) + 2       '書き込み開始行

        Set_id = Me.Cb_求点.SelectedIndex           '取込み対象インデックス
        If Set_id < 0 Then
            Set_id = 0
        End If

        _exchangedXlData = 関数.GetXYZ_GetP(H_GetPoi, Cb_求点.Text, 3, ToZLabel.Text, Set_id)
        M_form.IntStep = -100

        ExcelParts.WritePointCells(Z1xlapp, _exchangedXlData, SetLineNo)     'ｴｸｾﾙに書込み
        ' Any result other than -9 counts as success: the next row is advanced, marks are cleared
        ' and the station goes into the drawing. A result of -9 falls through to L0 and is shown
        ' as an error with JmpErrMsg.
        If DAO関係.XLS_shtidex_add(shtnum, _exchangedXlData, SetLineNo) <> -9 Then    '書いた物を既存に追加し戻ってくる,shtnum : XLIDx index　測点行　セット
            SetLineNo = SetLineNo + 1
            M_form.IntStep = 100
            cad_get.RemoveAllPointMark()
            Call CAD部品.CAD_Wrt_MkStn(Z1cddoc, shtnum, _exchangedXlData)    'CAD「＋測点」テキスト及びへるぷ投入
            ' Only overwrite and the two inputs are enabled, since the name now exists in the
            ' sheet.
            Key_EnableCtrl = "1,0,1,1,1"
            Enable_Ctrl(Key_EnableCtrl)
            Exit Sub
        End If

L0:
        ' Puts IntStep back if the failure happened after it was set to -100.
        If M_form.IntStep = -100 Then M_form.IntStep = 100
        Msg_Box(Lb_Msg, "Error Bt_新取込み_Click(３点から座標_縦断緩和)" & JmpErrMsg.ErrMsg, 1)
    End Sub

    ''' <summary>
    ''' Cancel undoes one step of the base-point sequence. The last filled base and everything after
    ''' it are cleared, and 基点_Get_Pos points back at that base, so the next double-click re-picks
    ''' it. Guide lines and point marks are removed first.
    ''' </summary>
    Private Sub Bt_NG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        On Error GoTo L0

        If runapp.xldoc = -9 Then
            Msg_Box(Lb_Msg, "ｴﾗｰ　ﾃﾞｰﾀｼｰﾄがありません。OK?", 0)
            Exit Sub
        End If
        Dim shtnum As Integer = ExcelParts.Get_ActId(Z1xlapp)       '0 ﾃﾞｰﾀｼｰﾄ１　1 ﾃﾞｰﾀｼｰﾄ２
        If XLIdx(shtnum).ctrl(1) <> 1 Then    'XLIdx(Nidx).ctrl(0)=測点 XLIdx(Nidx).ctrl(1)=ﾃﾞｰﾀｼｰﾄ XLIdx(Nidx).ctrl(2)始点 XLIdx(Nidx).ctrl(3)終点
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If
        cad_get.RemoveAllPointMark()
        Call CAD部品.L_Del_HGP(Z1cddoc, H_GPoi, -9)

        If Not BasePoint3Combo.Text = "" Then
            Call Form_Clear(2)
            基点_Get_Pos = 2
        ElseIf Not BasePoint2Combo.Text = "" Then
            Call Form_Clear(1)
            基点_Get_Pos = 1
        Else
            Call Form_Clear(0)
            基点_Get_Pos = 0
        End If
        Key_EnableCtrl = "0,0,0,0"
        Call Enable_Ctrl(Key_EnableCtrl)
        CancelButton.Focus()
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Bt_ｷｬﾝｾﾙ_Click(３点から座標_縦断緩和)", 1)
    End Sub

    ''' <summary>
    ''' Clicking dismisses the message label, except while xlHld is -100 or a timer message is
    ''' pending.
    ''' </summary>
    Friend Sub Lb_Msg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        If 初期設定.runapp.xlHld = -100 Then
            Exit Sub
        ElseIf Public_Timer_Msg.Msg <> "" Then
            Exit Sub
        Else
            Lb_Msg.Visible = False
        End If
    End Sub


End Class
