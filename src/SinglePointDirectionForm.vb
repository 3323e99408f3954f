' Runs a form that works out a new survey point from a base point picked in the CAD drawing, a
' second picked point, and the gradient, relative height (比高) and slope distance (斜距離) typed in. A
' double-click in CAD looks up the stations at that spot in the Excel data sheet and loads them as
' base points. A single click snaps a second point, computes its height from the base point, and
' lists it together with any existing stations there as targets. The user then writes the target
' back, either by overwriting an existing row or by appending a new row and drawing a station mark
' in CAD. CAD events arrive through cad_get and are marshalled onto the form's thread with Invoke.
Imports zwDrawCAD
Imports IxleVan.初期設定
Imports IxleVan.関数
Imports IxleVan.CAD部品
Imports IxleVan.ExcelParts
Public Class SinglePointDirectionForm
    Inherits CommonForm

    ''' <summary>
    ''' Main form that is shown and activated again whenever this form cancels, closes or loses its
    ''' CAD or Excel link.
    ''' </summary>
    Friend M_form As fm_main
    Friend Z1xlapp As Excel.Application
    Friend Z1cddoc As zwDrawCAD.Document

    ''' <summary>
    ''' CAD event source; it is connected on activation and disconnected in Bt_中止_Click, and its
    ''' point marks are cleared before each new pick or recalculation.
    ''' </summary>
    Friend WithEvents cad_get As Tool
    ''' <summary>
    ''' Jagged array of candidates: slot 0 holds the base point candidates behind Cb_基点, and slot 1
    ''' holds the target candidates behind Cb_求点, with entry 0 of slot 1 always being the newly
    ''' computed point.
    ''' </summary>
    Friend H_GetPoi()() As Point3D
    ''' <summary>
    ''' Working spatial point that each recalculation overwrites, and that the import buttons
    ''' finally write to the sheet.
    ''' </summary>
    Friend _changedSpace As spacsv
    ''' <summary>
    ''' Index of the last target selected, used to restore its name when a rename is rejected as a
    ''' duplicate.
    ''' </summary>
    Friend Select_ID_求点 As Integer
    Friend ZBack As String
    ''' <summary>
    ''' Sheet row used by the next append, set from the index's last row plus 2 and moved on by one
    ''' after each write.
    ''' </summary>
    Friend SetLineNo As Integer
    Friend shtName As String
    ''' <summary>
    ''' Last enable state saved as six comma-separated 0/1 flags in KeyNo order; the Enter handlers
    ''' reapply it after the GotFocus handlers have narrowed the controls.
    ''' </summary>
    Friend Key_EnableCtrl As String
    Friend _cadConnected As Boolean = False
    ''' <summary>
    ''' Position of each flag in an Enable_Ctrl string, so "0,1,1,1,1,1" disables only Bt_上取込み.
    ''' </summary>
    Enum KeyNo
        上取込み
        新取込み
        Cb_求点
        Tb_勾配
        Tb_比高
        Tb_斜距離
    End Enum
    Friend TmpDownPoint As DPoint
    ''' <summary>
    ''' Target candidate list built by CBox_Ctrl; after it runs, H_GetPoi(1) refers to the same
    ''' array, so a z set through either name changes the same element.
    ''' </summary>
    Friend _targetPoints() As Point3D
    Friend _tempPoint As Point3D = Nothing

    ''' <summary>
    ''' Puts the form in its starting state: the base list is pick-only while the target name can be
    ''' typed, all three inputs are zero, and only the three numeric inputs are enabled.
    ''' </summary>
    Private Sub _１点から座標計算_方向_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        On Error GoTo L0

        With Me
            .Cb_基点.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            .Cb_求点.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown

            .Tb_勾配.Text = "0"
            .Tb_比高.Text = "0"
            .Tb_斜距離.Text = "0"

            .Select_ID_求点 = 0
            .shtName = ""

            .Bt_中止.Focus()
            .Bt_新取込み.BringToFront()
            .Bt_上取込み.BringToFront()
            .Bt_中止.BringToFront()

            .Lb_Msg.Visible = False

            Key_EnableCtrl = "0,0,0,1,1,1"
            Enable_Ctrl(Key_EnableCtrl)

            .TmpDownPoint = New DPoint
            ' Two slots, 0 and 1, for base and target lists; both remain Nothing until the first
            ' double-click and click fill them.
            ReDim H_GetPoi(1)
        End With

        Call Fm_Color_Ctl(Me)
        Exit Sub
L0:
        Call Msg_Box(Lb_Msg, "Error _１点から座標計算_方向_Load(１点から座標計算_方向)", 1)

    End Sub

    ''' <summary>
    ''' Empties both point lists and the target coordinate labels, so that a fresh base lookup
    ''' doesn't leave a stale target on display.
    ''' </summary>
    Private Sub Form_Clear()

        With Me
            .Cb_基点.Text = "" : .Cb_基点.Items.Clear()
            .Cb_求点.Text = "" : .Cb_求点.Items.Clear()
            .ToXLabel.Text = ""
            .ToYLabel.Text = ""
            .ToZLabel.Text = ""
        End With


    End Sub

    ''' <summary>
    ''' Clears marks and drops the CAD link; the error path also falls through to End_Sub, so the
    ''' main form is brought back in either case.
    ''' </summary>
    Private Sub Bt_中止_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_中止.Click

        On Error GoTo L0

        With Me
            .cad_get.RemoveAllPointMark()

            ._cadConnected = False
            .cad_get.DisConnect()
            .cad_get = Nothing

            .TmpDownPoint = Nothing
        End With

        GoTo End_Sub
L0:
        Call Msg_Box(Lb_Msg, "Error Bt_中止_Click(１点から座標計算_方向)", 1)

End_Sub:
        M_form.Visible = True
        M_form.Activate()
    End Sub

    ''' <summary>
    ''' Returns to the main form if any CAD or Excel handle is flagged -9; otherwise keeps this form
    ''' on top, connects to CAD once, and brings the window with this title to the foreground. A
    ''' -100 Excel hold makes it do nothing.
    ''' </summary>
    Private Sub _１点から座標計算_方向_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If runapp.xlHld = -100 Then
            Exit Sub
        End If
        If runapp.cdapp = -9 Or runapp.cddoc = -9 Or runapp.xldoc = -9 Or runapp.xlapp = -9 Then
            If Me._cadConnected = True Then
                Me._cadConnected = False
                Me.cad_get.DisConnect()
                Me.cad_get = Nothing
            End If
            Me.M_form.Visible = True
            M_form.Activate()
            Exit Sub
        End If

        With Me
            If .TopMost = False Then .TopMost = True

            If Me._cadConnected = False Then Me._cadConnected = .cad_get.Connect()
        End With

        Dim hWnd As Long
        Dim ret As Long

        hWnd = FindWindow(vbNullString, "_１点から座標計算(方向指示)")
        ret = SetForegroundWindow(hWnd)

    End Sub

    ''' <summary>
    ''' Runs only while a link is recorded as open, so a disconnect the form started itself, which
    ''' clears _cadConnected first, isn't handled a second time.
    ''' </summary>
    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect

        If _cadConnected = False Then
            Exit Sub
        End If

        ' Invoke runs DisConnect on the thread that owns the form, because CAD events may arrive
        ' on another thread.
        Call Me.Invoke(New Dele_DisConnect(AddressOf Me.DisConnect), New Object() {vw, Me.Text})

        _cadConnected = False

    End Sub

    ''' <summary>
    ''' For message &amp;HA3 the default handling runs first, then TopMost is turned off and
    ''' CloseWindow is called on the window found by this form's title; all other messages get
    ''' default handling only.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)

        Dim hWnd As Long
        Dim ret As Long

        Select Case m.Msg

            Case &HA3
                Call MyBase.WndProc(m)

                hWnd = FindWindow(vbNullString, Me.Text)

                Me.TopMost = False

                ret = CloseWindow(hWnd)

            Case Else
                Call MyBase.WndProc(m)

        End Select

    End Sub

    ''' <summary>
    ''' Closing the form goes through the same cleanup as Cancel, so the CAD link is released and
    ''' the main form comes back.
    ''' </summary>
    Private Sub Ctl_Box_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Call Bt_中止_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Single click: computes the target point. It checks the Excel line state and that the active
    ''' sheet is a data sheet, needs a base point chosen, snaps the click, converts it to sheet
    ''' coordinates, recalculates its height from the base point with the current gradient and
    ''' relative height, marks both the snapped and the converted positions, and rebuilds the target
    ''' list.
    ''' </summary>
    Private Sub LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)

        On Error GoTo L0

        Public_Timer_Msg.Label = Lb_Msg
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
        If CheckLineState(DeleTimerON, DeleTimerOFF, Me.Z1xlapp) = -9 Then
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            Exit Sub
        End If

        Dim actid As Integer
        actid = Get_ActId(Me.Z1xlapp)

        If XLIdx(actid).ctrl(Idx_KeyNo.do_ID) <> 1 Then
            Me.Activate()
            Call Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        ' With no base point loaded yet (no double-click done), a click is ignored.
        If Me.Cb_基点.Text = "" Then
            Exit Sub
        End If

        Call cad_get.RemoveAllPointMark()

        Dim ret As Boolean
        ret = vw.Document.Snap.Snapping(DownPoint, vw)

        ' A click that doesn't snap to anything leaves the marks cleared and nothing else changed.
        If ret = False Then
            Exit Sub
        End If

        Call cad_get.AddPointMark(ZwPointMarkType.ZwPointMark_Cross, DownPoint, Z1cddoc)

        _changedSpace = cdget_xldat(DownPoint, actid)

        ' Make_Z1Z is given the selected base point and the parsed inputs; the z read later comes
        ' from _changedSpace after this call. A non-numeric input raises here and goes to L0.
        Call Make_Z1Z(_changedSpace, Me.H_GetPoi(0)(Me.Cb_基点.SelectedIndex), Double.Parse(Me.Tb_勾配.Text), Double.Parse(Me.Tb_比高.Text))

        Dim TmpSpa As spacsv = _changedSpace

        ' Converts the computed point back to CAD coordinates so that its mark is drawn where the
        ' result lies, not where the click snapped.
        DownPoint = DPoint_CVT(_changedSpace, actid)
        Call cad_get.AddPointMark(ZwPointMarkType.ZwPointMark_Cross, DownPoint, Z1cddoc)

        Call CBox_Ctrl(TmpSpa)

        Me.Cb_求点.Select()

        ' Brings this form back to the front after a short delay, because the click handed focus
        ' to the CAD window.
        Call Form_Activate_Timer("_１点から座標計算(方向指示)", ActTime)

        Exit Sub
L0:
        Call Msg_Box(Lb_Msg, "Error cad_get_LButtonDown(１点から座標計算_方向)", 1)
    End Sub

    ''' <summary>
    ''' CAD event wrapper; it forwards to LButtonDown on the form's thread.
    ''' </summary>
    Private Sub cad_get_LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDown
        Call Me.Invoke(New Dele_LButtonDown(AddressOf Me.LButtonDown), New Object() {vw, DownPoint})
    End Sub

    ''' <summary>
    ''' Double-click: loads base points. After snapping, it looks up the stations at that spot in
    ''' the sheet; a return of 9 means stations were found, and the form is cleared and refilled
    ''' with them as base candidates, with the first one selected.
    ''' </summary>
    Private Sub LButtonDblck(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)

        Dim actid As Integer
        actid = Get_ActId(Me.Z1xlapp)

        If XLIdx(actid).ctrl(Idx_KeyNo.do_ID) <> 1 Then
            Me.Activate()
            Call Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        On Error GoTo L1

        cad_get.RemoveAllPointMark()

        Dim ret As Boolean
        ret = vw.Document.Snap.Snapping(DownPoint, vw)

        If ret = False Then
            Exit Sub
        End If

        cad_get.AddPointMark(ZwPointMarkType.ZwPointMark_Cross, DownPoint, Z1cddoc)

        _changedSpace = cdget_xldat(DownPoint, actid)

        ' Number format built from the configured digit count; it is reused for every coordinate
        ' label.
        Dim tmp0 As String = MakeFormatPattern(XlsSettings.桁数)

        With Me
            Public_Timer_Msg.Label = Lb_Msg
            DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
            DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
            If xls_sten_get(DeleTimerON, DeleTimerOFF, .Z1xlapp, ._changedSpace, Tmp_Data_xyz) = 9 Then

                Call Form_Clear()
                Key_EnableCtrl = "0,0,0,1,1,1"
                Enable_Ctrl(Key_EnableCtrl)

                Call Dsp_Fm_Data(Tmp_Data_xyz, .Cb_基点, .FromXLabel, .FromYLabel, .FromZLabel, tmp0, True, 0)

                ' Stores the found stations before selecting index 0, since the
                ' SelectedIndexChanged handler that fires reads H_GetPoi(0).
                H_GetPoi(0) = Tmp_Data_xyz
                .Cb_基点.SelectedIndex = 0

            ElseIf JmpErrMsg.ErrNo <> -100 Then
                GoTo L1

            End If

        End With

        Exit Sub
L1:
        If JmpErrMsg.ErrMsg = "" Then
            Call Msg_Box(Lb_Msg, "Error cad_get_LButtonDblck(１点から座標計算_方向)", 1)
        Else
            Call Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        End If
    End Sub

    Private Sub cad_get_LButtonDblck(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDblck
        Call Me.Invoke(New Dele_LButtonDown(AddressOf Me.LButtonDblck), New Object() {vw, DownPoint})
    End Sub

    ''' <summary>
    ''' Shows the chosen base point. If a target is already displayed and neither entry is flagged
    ''' -9, it recomputes the target height from the new base and reselects target 0 to refresh the
    ''' labels and the enabled buttons.
    ''' </summary>
    Private Sub Cb_基点_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_基点.SelectedIndexChanged

        On Error GoTo L0

        Dim SelectInd As Integer
        Dim SelectInd2 As Integer
        Dim flg As Integer = 0

        With Me
            SelectInd = .Cb_基点.SelectedIndex
            SelectInd2 = .Cb_求点.SelectedIndex

            ' Clearing the list sets the index to -1 and raises this event; this check skips it.
            If SelectInd < 0 Then
                Exit Sub
            End If

            Dim tmp0 As String = MakeFormatPattern(XlsSettings.桁数)

            .Cb_基点.Text = .H_GetPoi(0)(SelectInd).sten
            .FromXLabel.Text = Format(.H_GetPoi(0)(SelectInd).x, tmp0)
            .FromYLabel.Text = Format(.H_GetPoi(0)(SelectInd).y, tmp0)
            .FromZLabel.Text = Format(.H_GetPoi(0)(SelectInd).z, tmp0)

            flg = 1
            ' Before any target list exists, H_GetPoi(1) is Nothing and indexing it raises an
            ' error; flg is 1 at that moment, so L0 exits without a message.
            If Not (.H_GetPoi(0)(SelectInd).ctrl0 = -9) And Not (.H_GetPoi(1)(SelectInd2).ctrl0 = -9) Then
                flg = 2
                If .ToXLabel.Text <> "" Then

                    Me._tempPoint = Get_XYZ_Fm(Me.Cb_求点, Me.ToXLabel, Me.ToYLabel, Me.ToZLabel)
                    _changedSpace = ToSpatialPoint(Me._tempPoint)

                    Call Make_Z1Z(_changedSpace, Me.H_GetPoi(0)(Me.Cb_基点.SelectedIndex), Double.Parse(Me.Tb_勾配.Text), Double.Parse(Me.Tb_比高.Text))

                    Dim TmpSpa As spacsv = _changedSpace
                    Me._targetPoints(0).z = TmpSpa.z
                    Me.H_GetPoi(1)(0).z = TmpSpa.z

                    ' Setting -1 and then 0 makes SelectedIndexChanged fire even when index 0 was
                    ' already selected.
                    Me.Cb_求点.SelectedIndex = -1
                    Me.Cb_求点.SelectedIndex = 0
                    Me.Cb_求点.Select()

                End If

            End If

        End With

        Exit Sub
L0:
        Select Case flg

            Case 1
                Exit Sub

        End Select

        Call Msg_Box(Lb_Msg, "Error Cb_基点_SelectedIndexChanged(１点から座標計算_方向)", 1)

    End Sub

    ''' <summary>
    ''' Shows the chosen target and picks which import is allowed. Entry 0 is the new point: if its
    ''' name already exists on the sheet (-9), only overwrite is enabled, otherwise only append. Any
    ''' other entry is an existing station, so overwrite is enabled. An unnamed point enables
    ''' neither button.
    ''' </summary>
    Private Sub Cb_求点_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cb_求点.SelectedIndexChanged

        On Error GoTo L0

        Dim SelectInd As Integer
        Dim ret As Integer

        With Me
            SelectInd = .Cb_求点.SelectedIndex

            If SelectInd < 0 Then
                Exit Sub
            End If

            If .Cb_求点.Text = "" Then
                Key_EnableCtrl = "0,0,1,1,1,1"
            End If
            .Select_ID_求点 = SelectInd
            .Cb_求点.Text = .H_GetPoi(1)(SelectInd).sten
            .ToXLabel.Text = Format(.H_GetPoi(1)(SelectInd).x, MakeFormatPattern(XlsSettings.桁数))
            .ToYLabel.Text = Format(.H_GetPoi(1)(SelectInd).y, MakeFormatPattern(XlsSettings.桁数))
            .ToZLabel.Text = Format(.H_GetPoi(1)(SelectInd).z, MakeFormatPattern(XlsSettings.桁数))

            If .Cb_求点.Text <> "" Then
                If SelectInd = 0 Then
                    ret = Same_Sten_Chk(Me.Z1xlapp, .Cb_求点.Text)
                    If ret = -9 Then
                        Key_EnableCtrl = "1,0,1,1,1,1"
                        Call Enable_Ctrl(Key_EnableCtrl)
                        Me.Bt_上取込み.Select()
                    Else
                        Key_EnableCtrl = "0,1,1,1,1,1"
                        Call Enable_Ctrl(Key_EnableCtrl)
                        Me.Bt_新取込み.Focus()
                    End If
                Else
                    Key_EnableCtrl = "1,0,1,1,1,1"
                    Call Enable_Ctrl(Key_EnableCtrl)
                    Me.Bt_上取込み.Select()
                End If
            Else
                Key_EnableCtrl = "0,0,1,1,1,1"
                Call Enable_Ctrl(Key_EnableCtrl)
                Me.Select()
            End If

        End With

        Exit Sub
L0:
        Call Msg_Box(Lb_Msg, "Error Cb_求点_SelectedIndexChanged(１点から座標計算_方向)", 1)

    End Sub

    ''' <summary>
    ''' On Enter it applies a new gradient. Relative height and slope distance go back to 0, and if
    ''' a target is shown its height is recomputed and remarked in CAD. A gradient that doesn't
    ''' parse raises while flg is 1, which shows an input error and resets the box to 0.
    ''' </summary>
    Private Sub Tb_勾配_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_勾配.KeyPress

        On Error GoTo L0

        Dim flg As Integer
        If e.KeyChar = vbCr Then

            ' Restores the enable state saved before Tb_勾配_GotFocus narrowed it to this box alone.
            Call Enable_Ctrl(Key_EnableCtrl)

            e.Handled = True

            flg = 1

            Dim tmp1 As Double = Double.Parse(Tb_勾配.Text)

            Tb_比高.Text = "0"
            Tb_斜距離.Text = "0"

            flg = 2
            cad_get.RemoveAllPointMark()

            If ToXLabel.Text <> "" Then

                Me._tempPoint = Get_XYZ_Fm(Me.Cb_求点, Me.ToXLabel, Me.ToYLabel, Me.ToZLabel)
                _changedSpace = ToSpatialPoint(Me._tempPoint)

                Call Make_Z1Z(_changedSpace, Me.H_GetPoi(0)(Me.Cb_基点.SelectedIndex), Double.Parse(Me.Tb_勾配.Text), Double.Parse(Me.Tb_比高.Text))

                Dim TmpSpa As spacsv = _changedSpace
                Me.TmpDownPoint = DPoint_CVT(_changedSpace, ExcelParts.Get_ActId(Me.Z1xlapp))

                Call cad_get.AddPointMark(ZwPointMarkType.ZwPointMark_Cross, Me.TmpDownPoint, Z1cddoc)

                ' Keeps entry 0 of the target list in step with the recomputed height before
                ' CBox_Ctrl rebuilds the list from _changedSpace.
                Me._targetPoints(0).z = TmpSpa.z
                Me.H_GetPoi(1)(0).z = TmpSpa.z
                Call CBox_Ctrl(TmpSpa)

            End If

            Me.Tb_比高.Focus()

        End If

        Exit Sub
L0:
        Select Case flg
            Case 1
                Call Msg_Box(Lb_Msg, "勾配の入力に誤りがあります。OK?", 0)
                Tb_勾配.Text = "0"
            Case Else
                Call Msg_Box(Lb_Msg, "Error Tb_勾配_KeyPress(１点から座標計算_方向)", 1)
        End Select
    End Sub

    ''' <summary>
    ''' On Enter it renames the new point, entry 0. A name already on the sheet is rejected and the
    ''' text is put back to the previous selection's name. Otherwise the name is written into both
    ''' lists and the combo item, and append is enabled.
    ''' </summary>
    Private Sub Cb_求点_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Cb_求点.KeyPress

        On Error GoTo L0

        Dim flg As Integer

        If e.KeyChar = vbCr Then

            Enable_Ctrl(Key_EnableCtrl)

            e.Handled = True

            flg = 1
            Dim TmpSten As String = Cb_求点.Text
            If TmpSten = "" Then Exit Sub

            Dim ret As Integer
            ret = ExcelParts.Same_Sten_Chk(Z1xlapp, TmpSten)

            If ret = -9 Then
                Call Msg_Box(Lb_Msg, "同一測点名が存在します。OK?", 0)
                Cb_求点.Text = H_GetPoi(1)(Select_ID_求点).sten
            Else
                _targetPoints(0).sten = TmpSten
                H_GetPoi(1)(0).sten = TmpSten
                ' The item is replaced by removing and inserting it at 0, so the list shows the
                ' new name; selecting 0 again afterwards refreshes the labels through
                ' SelectedIndexChanged.
                Cb_求点.Items.RemoveAt(0)
                Cb_求点.Items.Insert(0, TmpSten)

                Key_EnableCtrl = "0,1,1,1,1,1"
                Enable_Ctrl(Key_EnableCtrl)

                Cb_求点.SelectedIndex = 0
                Cb_求点.Text = TmpSten
                Bt_新取込み.Focus()

            End If

            flg = 2

        End If

        Exit Sub
L0:
        Select Case flg
            Case 1

            Case 2

        End Select

        Call Msg_Box(Lb_Msg, "Error Cb_求点_KeyPress(１点から座標計算_方向)", 1)
    End Sub

    ''' <summary>
    ''' On Enter it applies a relative height. The slope distance is the relative height times
    ''' sqrt(1 + (gradient/10)^2): height 2 with gradient 10 gives 2 × sqrt(2) ≈ 2.828. If a target
    ''' is shown, its Z label is set to base z plus the height, and then it is recomputed and
    ''' remarked.
    ''' </summary>
    Private Sub Tb_比高_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_比高.KeyPress

        On Error GoTo L0

        Dim flg As Integer

        If e.KeyChar = vbCr Then

            Enable_Ctrl(Key_EnableCtrl)

            e.Handled = True

            flg = 1

            Me.cad_get.RemoveAllPointMark()

            Dim tmp0 As Double = Double.Parse(Tb_比高.Text)
            Tb_斜距離.Text = Format(tmp0 * Math.Sqrt(1 + (Double.Parse(Tb_勾配.Text) / 10) ^ 2), MakeFormatPattern(XlsSettings.桁数))

            If ToXLabel.Text <> "" Then

                flg = 2

                Dim tmp1 As String = MakeFormatPattern(XlsSettings.桁数)
                ' Z label is updated first because Get_XYZ_Fm reads the point back from the
                ' labels.
                ToZLabel.Text = Format(Me.H_GetPoi(0)(Me.Cb_基点.SelectedIndex).z + tmp0, tmp1)
                Me._tempPoint = Get_XYZ_Fm(Me.Cb_求点, Me.ToXLabel, Me.ToYLabel, Me.ToZLabel)
                _changedSpace = ToSpatialPoint(Me._tempPoint)

                Call Make_Z1Z(_changedSpace, Me.H_GetPoi(0)(Me.Cb_基点.SelectedIndex), Double.Parse(Me.Tb_勾配.Text), Double.Parse(Me.Tb_比高.Text))

                Dim TmpSpa As spacsv = _changedSpace
                Me.TmpDownPoint = DPoint_CVT(_changedSpace, ExcelParts.Get_ActId(Me.Z1xlapp))

                Call cad_get.AddPointMark(ZwPointMarkType.ZwPointMark_Cross, Me.TmpDownPoint, Z1cddoc)

                Me._targetPoints(0).z = TmpSpa.z
                Me.H_GetPoi(1)(0).z = TmpSpa.z
                Call CBox_Ctrl(TmpSpa)

            End If

            ' When the target name is disabled, focus goes to Cancel instead, since a disabled
            ' control cannot take it.
            If Cb_求点.Enabled = True Then
                Cb_求点.Select()
            Else
                Bt_中止.Focus()
            End If

        End If

        Exit Sub
L0:

        Select Case flg
            Case 1
                Call Msg_Box(Lb_Msg, "比高の入力に誤りがあります。OK?", 0)
                Tb_比高.Text = "0"

            Case Else
                Call Msg_Box(Lb_Msg, "Error Tb_比高_KeyPress(１点から座標計算_方向)", 1)

        End Select
    End Sub
    ''' <summary>
    ''' On Enter it converts a slope distance back into a relative height by dividing by sqrt(1 +
    ''' (gradient/10)^2), so 2.828 with gradient 10 gives 2. It then runs the relative height
    ''' handler with the same key event, which recomputes the target and sets e.Handled.
    ''' </summary>
    Private Sub Tb_斜距離_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_斜距離.KeyPress

        On Error GoTo L0

        Dim flg As Integer

        If e.KeyChar = vbCr Then

            Enable_Ctrl(Key_EnableCtrl)
            flg = 1

            Me.cad_get.RemoveAllPointMark()

            Dim tmp0 As Double = Double.Parse(Tb_斜距離.Text)
            Tb_比高.Text = Format(tmp0 / Math.Sqrt(1 + (Double.Parse(Tb_勾配.Text) / 10) ^ 2), MakeFormatPattern(XlsSettings.桁数))
            ' Errors inside Tb_比高_KeyPress are caught by its own handler, so only a parse failure
            ' here reaches this L0, with flg still 1.
            Tb_比高_KeyPress(sender, e)

            flg = 2

        End If

        Exit Sub
L0:
        Select Case flg
            Case 1
                Call Msg_Box(Lb_Msg, "斜距離の入力に誤りがあります。OK?", 0)
                Tb_斜距離.Text = "0"
                Exit Sub

            Case 2

        End Select

        Call Msg_Box(Lb_Msg, "Error Tb_斜距離_KeyPress(１点から座標計算_方向)", 1)
    End Sub

    ''' <summary>
    ''' Builds the target list around the computed point. If stations already exist there (9), the
    ''' array gets one slot more than the found entries: slot 0 holds the new unnamed point with the
    ''' computed height, and Copy_Matrix is called with 1 for the rest. If nothing is found (-100),
    ''' the list is just the new point.
    ''' </summary>
    Private Sub CBox_Ctrl(ByVal tmpSpa As spacsv)

        Public_Timer_Msg.Label = Me.Lb_Msg
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)

        If xls_sten_get(DeleTimerON, DeleTimerOFF, Me.Z1xlapp, Me._changedSpace, Tmp_Data_xyz) = 9 Then

            ' ReDim uses Length as the upper bound, giving Length + 1 slots, e.g. 3 found stations
            ' give indexes 0 to 3.
            ReDim _targetPoints(Tmp_Data_xyz.Length)
            _targetPoints(0) = ToPoint3D(Me._changedSpace)
            _targetPoints(0).sten = ""
            _targetPoints(0).z = tmpSpa.z
            Call Copy_Matrix(_targetPoints, 1, Tmp_Data_xyz)

        ElseIf JmpErrMsg.ErrNo <> -100 Then
            GoTo L0

        Else
            ReDim Tmp_Data_xyz(0)
            With Tmp_Data_xyz(0)
                .sten = ""
                .x = _changedSpace.x
                .y = _changedSpace.y
                .z = tmpSpa.z
            End With
            _targetPoints = Tmp_Data_xyz
        End If

        Call Dsp_Fm_Data(_targetPoints, Me.Cb_求点, Me.ToXLabel, Me.ToYLabel, Me.ToZLabel, MakeFormatPattern(XlsSettings.桁数), False, 0)

        ' H_GetPoi(1) must be set before SelectedIndex = 0, because the handler it fires reads
        ' H_GetPoi(1) and sets the enable flags.
        Me.H_GetPoi(1) = _targetPoints
        Key_EnableCtrl = "0,0,1,1,1,1"

        Me.Cb_求点.SelectedIndex = 0

        Exit Sub
L0:
        Call Msg_Box(Lb_Msg, "Error CBox_Ctrl(1点から座標計算)" & JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
    End Sub

    ''' <summary>
    ''' Overwrites the sheet row of the selected target after confirmation, using the displayed name
    ''' and Z. IntStep is -100 while writing and is set back to 100 on both success and error.
    ''' </summary>
    Private Sub Bt_上取込み_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_上取込み.Click

        On Error GoTo L0

        If runapp.xldoc = -9 Then
            Call Msg_Box(Lb_Msg, "ｴﾗｰ　ﾃﾞｰﾀｼｰﾄがありません。OK?", 0)
            Exit Sub
        End If

        Dim do_ID As Integer

        do_ID = Get_ActId(Me.Z1xlapp)

        If XLIdx(do_ID).ctrl(Idx_KeyNo.do_ID) <> 1 Then
            Call Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        Dim ret As Microsoft.VisualBasic.MsgBoxResult
        ret = MsgBox("ﾃﾞｰﾀを上書き取込みします。", vbOKCancel)
        If ret = MsgBoxResult.Cancel Then Exit Sub

        Dim SelectID As Integer = Me.Cb_求点.SelectedIndex
        ' With no target selected, the first entry is used.
        If SelectID < 0 Then SelectID = 0

        _changedSpace = GetXYZ_GetP(Me.H_GetPoi, Me.Cb_求点.Text, Idx_xlKeyNo.sw_sten, Me.ToZLabel.Text, SelectID)

        M_form.IntStep = -100
        Public_Timer_Msg.Label = Me.Lb_Msg
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
        XLS_data_Set(DeleTimerON, DeleTimerOFF, Me.Z1xlapp, Me._changedSpace)

        M_form.IntStep = 100

        Exit Sub
L0:
        M_form.IntStep = 100
        Call Msg_Box(Lb_Msg, "Error Bt_上取込み_Click(１点から座標計算_方向)", 1)

    End Sub

    ''' <summary>
    ''' Appends the target as a new sheet row. It writes the cells, adds the point to the sheet
    ''' index, draws its station mark in CAD, and then allows overwrite only, so a second click
    ''' cannot append the same point again.
    ''' </summary>
    Private Sub Bt_新取込み_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_新取込み.Click

        On Error GoTo L0

        If runapp.xldoc = -9 Then
            Call Msg_Box(Lb_Msg, "ｴﾗｰ　ﾃﾞｰﾀｼｰﾄがありません。OK?", 0)
            Exit Sub
        End If

        Dim do_ID As Integer

        do_ID = Get_ActId(Me.Z1xlapp)

        If XLIdx(do_ID).ctrl(Idx_KeyNo.do_ID) <> 1 Then
            Call Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        If Me.Cb_求点.Text = "" Then
            Call Msg_Box(Lb_Msg, "測点を入力して下さい。OK?", 0)
            Exit Sub
        End If

        '最終行を調べる
        Dim wst As Excel.Worksheet
        wst = Me.Z1xlapp.ActiveSheet
        Me.shtName = wst.Name

        ' The worksheet COM reference is released as soon as its name is read.
        System.Runtime.InteropServices.Marshal.ReleaseComObject(wst)

        ' Next free row is taken as two past the last row recorded in the sheet index.
        Me.SetLineNo = XLIdx(do_ID).ctrl(Idx_KeyNo.do_LNo) + 2

        Dim SelectID As Integer = Me.Cb_求点.SelectedIndex
        If SelectID < 0 Then SelectID = 0

        _changedSpace = GetXYZ_GetP(Me.H_GetPoi, Me.Cb_求点.Text, Idx_xlKeyNo.sw_sten, Me.ToZLabel.Text, SelectID)

        M_form.IntStep = -100

        Call WritePointCells(Me.Z1xlapp, Me._changedSpace, Me.SetLineNo)

        ' A failed index update (-9) takes the error path, which still sets IntStep back to 100.
        If XLS_shtidex_add(do_ID, Me._changedSpace, Me.SetLineNo) = -9 Then
            GoTo L0
        End If

        Me.SetLineNo += 1

        M_form.IntStep = 100

        Me.cad_get.RemoveAllPointMark()

        Call CAD_Wrt_MkStn(Z1cddoc, do_ID, _changedSpace)


        Key_EnableCtrl = "1,0,1,1,1,1"
        Call Enable_Ctrl(Key_EnableCtrl)

        Exit Sub
L0:
        M_form.IntStep = 100
        Call Msg_Box(Lb_Msg, "Error Bt_新取込み_Click(１点から座標計算_方向)" & JmpErrMsg.ErrMsg, 1)
    End Sub

    ''' <summary>
    ''' Sets each button and input enabled or disabled from a six-flag string in KeyNo order; any
    ''' value other than "0" enables. A string with fewer than six fields raises an index error,
    ''' which is reported at L0.
    ''' </summary>
    Private Sub Enable_Ctrl(ByVal ONFF As String)

        On Error GoTo L0

        Dim AryKeyNo() As String = ONFF.Split(","c)

        If AryKeyNo(KeyNo.上取込み) = "0" Then
            Me.Bt_上取込み.Enabled = False
        Else
            Me.Bt_上取込み.Enabled = True
        End If

        If AryKeyNo(KeyNo.新取込み) = "0" Then
            Me.Bt_新取込み.Enabled = False
        Else
            Me.Bt_新取込み.Enabled = True
        End If

        If AryKeyNo(KeyNo.Cb_求点) = "0" Then
            Me.Cb_求点.Enabled = False
        Else
            Me.Cb_求点.Enabled = True
        End If

        If AryKeyNo(KeyNo.Tb_勾配) = "0" Then
            Me.Tb_勾配.Enabled = False
        Else
            Me.Tb_勾配.Enabled = True
        End If

        If AryKeyNo(KeyNo.Tb_比高) = "0" Then
            Me.Tb_比高.Enabled = False
        Else
            Me.Tb_比高.Enabled = True
        End If

        If AryKeyNo(KeyNo.Tb_斜距離) = "0" Then
            Me.Tb_斜距離.Enabled = False
        Else
            Me.Tb_斜距離.Enabled = True
        End If
        Exit Sub
L0:
        Call Msg_Box(Lb_Msg, "Error Enable_Ctrl(１点から座標計算_方向)", 1)
    End Sub

    ''' <summary>
    ''' While a field has focus, only that field (or the related height and distance pair) is
    ''' enabled; pressing Enter reapplies Key_EnableCtrl.
    ''' </summary>
    Private Sub Cb_求点_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cb_求点.GotFocus
        Call Enable_Ctrl("0,0,1,0,0,0")
    End Sub

    Private Sub Tb_勾配_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_勾配.GotFocus
        Call Enable_Ctrl("0,0,0,1,0,0")
    End Sub
    Private Sub Tb_比高_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_比高.GotFocus
        Call Enable_Ctrl("0,0,0,0,1,1")
    End Sub
    Private Sub Tb_斜距離_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_斜距離.GotFocus
        Call Enable_Ctrl("0,0,0,0,1,1")
    End Sub

    ''' <summary>
    ''' Hides the message label on click, unless an Excel hold of -100 is active or a timed message
    ''' is still pending.
    ''' </summary>
    Friend Sub Lb_Msg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        If runapp.xlHld = -100 Then
            Exit Sub
        End If

        If Public_Timer_Msg.Msg <> "" Then
            Exit Sub
        End If

        Me.Lb_Msg.Visible = False
    End Sub
End Class
