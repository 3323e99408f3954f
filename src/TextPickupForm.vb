' Picks text from the selected primitive in an open zwDrawCAD drawing and writes its parts into
' cells of the active Excel sheet, one pick at a time. The form connects its Tool on activation,
' and the tool's StatusChange and DisConnect events are marshalled onto the form thread through
' Invoke. Each pick splits the text on the delimiter toggles and appends a record to SetData and
' GetData. Bt_Cancel_Click pops the last record and clears the cells it wrote. The delimiter,
' direction and split-mode choices are read from CadParameters at load and saved back on exit.
Imports zwDrawCAD

Public Class TextPickupForm
    Inherits CommonForm

    Friend M_form As fm_main

    Friend Z1xlapp As Excel.Application
    Friend Z1cddoc As zwDrawCAD.Document
    Friend WithEvents cad_get As Tool
    Friend CadConnected As Boolean = False

    ''' <summary>
    ''' One inner array per pick, in pick order. Element 0 of each holds the target cell's x and y,
    ''' and every element's sten holds one split part.
    ''' </summary>
    Dim SetData As Point3D()()
    ''' <summary>
    ''' Raw text of each pick, index-aligned with SetData; both arrays always grow and shrink
    ''' together.
    ''' </summary>
    Dim GetData() As String

    ''' <summary>
    ''' Selection position of the most recently picked primitive, set by GetSelectPrimitive and
    ''' GetSelectGroupPrimitive.
    ''' </summary>
    Dim CAD_DB As Integer
    Dim CAD_Char As CADChar

    ''' <summary>
    ''' Passed to ChangeMode on connect and handed back to cad_get.ChangeMode on disconnect.
    ''' </summary>
    Dim Tool_Mode As zwDrawCAD.ZwToolMode
    ''' <summary>
    ''' View of the latest status change, reused whenever the tool mode has to be reset outside an
    ''' event.
    ''' </summary>
    Dim TMP_vw As zwDrawCAD.View


    Private Sub ﾃｷｽﾄ拾い_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        With Me
            .Bt_終了.Focus()
            .Bt_終了.BringToFront()
            .Lb_Msg.Visible = False
        End With

        Call Fm_Color_Ctl(Me)
        Call Form_Clear()
        ' Runs after Form_Clear so the toggles and radios show the saved CadParameters values
        ' before the first pick.
        Call Bt_Set_From_cadp()

        Exit Sub
L0:
        Msg_Box(Me.Lb_Msg, "Error ﾃｷｽﾄ拾い_Load(ﾃｷｽﾄ拾い)", 1)
    End Sub

    Private Sub Form_Clear()
        Me.NumberLabel.Text = ""
        Me.FromTextLabel.Text = ""
    End Sub

    Private Sub Bt_終了_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_終了.Click

        On Error GoTo L0
        With Me
            ' Cleared before DisConnect so that cad_get_DisConnect stops after set_propa instead
            ' of marshalling a second disconnect.
            .CadConnected = False
            .cad_get.DisConnect()
            .cad_get = Nothing
        End With
        GoTo L1

L0:
        Msg_Box(Me.Lb_Msg, "Error Bt_終了_Click(ﾃｷｽﾄ拾い)", 1)
' Reached on success and after an error alike, so the delimiter choice is saved and the main form
' is shown again either way.
L1:
        CadParameters.TxGetSpltChar = Parts_Chr_Get()

        Me.M_form.Visible = True
        Me.M_form.Activate()
    End Sub


    Private Sub ﾃｷｽﾄ拾い_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        Dim W_Hwnd As Long
        Dim Ret As Long

        On Error GoTo L0

        ' Excel-side activity in progress; nothing is reconnected or raised.
        If runapp.xlHld = -100 Then Exit Sub
        ' A -9 on any CAD or Excel handle closes the form as if the exit button were pressed.
        If runapp.cdapp = -9 Or runapp.cddoc = -9 Or runapp.xldoc = -9 Or runapp.xlapp = -9 Then
            Call Bt_終了_Click(Nothing, Nothing)
            Exit Sub
        End If

        With Me
            If .TopMost = False Then .TopMost = True
            ' Connects only once per session; Bt_終了_Click and cad_get_DisConnect reset the flag.
            If CadConnected = False Then
                CadConnected = .cad_get.Connect()
                Call ChangeMode(zwDrawCAD.ZwToolMode.ZwToolZoomIn, Me.Z1cddoc.Views(0), Me.cad_get, Me.Tool_Mode)
            End If

        End With

        ' Looks up this form by its fixed title and forces it to the foreground after TopMost is
        ' set.
        W_Hwnd = FindWindow(vbNullString, "テキスト拾い込み")
        Ret = SetForegroundWindow(W_Hwnd) 'ｱｸﾃｨﾍﾞｰﾄ

        Exit Sub
L0:
        Msg_Box(Me.Lb_Msg, "Error ﾃｷｽﾄ拾い_Activated", 1)
    End Sub

    Private Sub cad_get_Connect(ByVal vw As zwDrawCAD.View) Handles cad_get.Connect
        Call CAD_getdat(Me.Z1cddoc, Me.Z1cddoc.Application)
        ' With group editing on, the user is told it is being switched off, and SetGroupMode is
        ' then called late-bound through CObj.
        If Me.Z1cddoc.Application.GroupMode = True Then
            Msg_Box(Me.Lb_Msg, "一時的にｸﾞﾙｰﾌﾟ編集ﾓｰﾄﾞを解除します。" & vbCrLf & "OK?", 0)
            CObj(Me.Z1cddoc.Application).SetGroupMode(False)
        End If
    End Sub

    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect

        On Error GoTo L0

        ' Called on every disconnect, before the CadConnected check.
        Call set_propa(Me.Z1cddoc.Application)
        If Me.CadConnected = False Then Exit Sub

        Dim ﾓｰﾄﾞ名 As String
        ﾓｰﾄﾞ名 = Me.Text
        ' The event may arrive on another thread, so the shared DisConnect is invoked on the
        ' form's thread with the form title.
        Me.Invoke(New CommonForm.Dele_DisConnect(AddressOf Me.DisConnect), vw, ﾓｰﾄﾞ名)
        Me.CadConnected = False
        Me.cad_get.ChangeMode(Tool_Mode, vw)

        Exit Sub
L0:
        Msg_Box(Me.Lb_Msg, "Error cad_get_DisConnect(ﾃｷｽﾄ拾い)", 1)
    End Sub

    Private Sub StatusChange(ByVal vw As zwDrawCAD.View, ByVal lStatus As Integer)
        Dim tmp As zwDrawCAD.Primitive
        Dim EntType As zwDrawCAD.ZwClassType

        Dim Get_Text As String
        Dim Parts_Chr As String
        Dim P_Proc As String()
        Dim I_Cnt As Integer

        On Error GoTo L1

        Public_Timer_Msg.Label = Me.Lb_Msg
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)

        ' A -9 from the line check shows the message held in JmpErrMsg and skips the pick.
        If CheckLineState(DeleTimerON, DeleTimerOFF, Z1xlapp) = -9 Then
            Msg_Box(Me.Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            Exit Sub
        End If

        ' An active sheet whose XLIdx entry has ctrl(1) = 1 is refused as a pick target.
        If XLIdx(Get_ActId(Z1xlapp)).ctrl(1) = 1 Then
            Msg_Box(Me.Lb_Msg, "ﾃﾞｰﾀｼｰﾄには拾い込めません！" & vbCrLf & "他のｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If


        ' A visible message label means the user has not acknowledged it yet; the pick is dropped
        ' and only the tool mode is reset.
        If Me.Lb_Msg.Visible = True Then
            Call Change_Mode(Me.cad_get, Me.TMP_vw, Me.Z1cddoc)
            Exit Sub
        End If

        Me.TMP_vw = vw
        ' Only status 1 reads a selection; any other status does nothing.
        If lStatus = 1 Then
            tmp = GetSelectPrimitive(vw)
            If tmp Is Nothing Then
                Call Change_Mode(Me.cad_get, Me.TMP_vw, Me.Z1cddoc)
                Exit Sub
            End If

            EntType = tmp.ClassType

            ' Dimensions are read through Dim_Data_Get; Xline and Text are read from their text
            ' property late-bound.
            If EntType = zwDrawCAD.ZwClassType.zwClassType_Dimension Or _
                             EntType = zwDrawCAD.ZwClassType.zwClassType_Xline Or _
                             EntType = zwDrawCAD.ZwClassType.zwClassType_Text Then

                If tmp.ClassType = zwDrawCAD.ZwClassType.zwClassType_Dimension Then
                    Get_Text = Dim_Data_Get(tmp)
                Else
                    Get_Text = CObj(tmp).text
                End If

                ' Grows both arrays by one slot. The first pick creates length 1 and a second pick
                ' does ReDim Preserve SetData(1), giving length 2.
                If Me.SetData Is Nothing Then
                    ReDim SetData(0)
                    ReDim GetData(0)
                Else
                    ReDim Preserve SetData(SetData.Length)
                    ReDim Preserve GetData(GetData.Length)
                End If

                Parts_Chr = Me.Parts_Chr_Get()

                ' Splits the text on the characters from Parts_Chr_Get; RB_TGet_Set selects the
                ' split mode.
                P_Proc = Get_Str_Tbl(Get_Text, Parts_Chr, Me.RB_TGet_Set.Checked)

                GetData(GetData.Length - 1) = Get_Text
                ' Sizes the new record with one element per part, so three parts give indexes 0 to
                ' 2.
                ReDim Preserve SetData(SetData.Length - 1)(P_Proc.Length - 1)
                ' Get_XL_Set_Cell supplies the starting cell for the part count and chosen
                ' direction. Only element 0 keeps coordinates; the loop below fills sten on every
                ' element.
                Me.SetData(SetData.Length - 1)(0) = Get_XL_Set_Cell(Z1xlapp, Me.DownRadio.Checked, P_Proc.Length)
                For I_Cnt = 0 To P_Proc.Length - 1
                    Me.SetData(SetData.Length - 1)(I_Cnt).sten = P_Proc(I_Cnt)
                Next

                Me.FromTextLabel.Text = Get_Text
                ' Shows the pick count, which equals the number of records that Bt_Cancel_Click
                ' can undo.
                Me.NumberLabel.Text = CStr(SetData.Length)

                ' IntStep stays at -100 only while cells are written. The error handler at L1 also
                ' puts it back to 100, so it is not left at -100.
                M_form.IntStep = -100
                Call Set_XL_Cell(Z1xlapp, Me.SetData(SetData.Length - 1))
                M_form.IntStep = 100

            End If

            Call Change_Mode(Me.cad_get, Me.TMP_vw, Me.Z1cddoc)
        End If

        Exit Sub
L1:
        If M_form.IntStep = -100 Then M_form.IntStep = 100
        Msg_Box(Me.Lb_Msg, "Error cad_get_StatusChange(ﾃｷｽﾄ拾い)", 1)
    End Sub

    Private Sub cad_get_StatusChange(ByVal vw As zwDrawCAD.View, ByVal lStatus As Integer) Handles cad_get.StatusChange
        ' Events arriving after disconnect or before connect are ignored.
        If Me.CadConnected = False Then Exit Sub
        Me.Invoke(New CommonForm.Dele_StatusChange(AddressOf Me.StatusChange), vw, lStatus)
    End Sub

    Private Function GetSelectPrimitive(ByRef vw As zwDrawCAD.View) As zwDrawCAD.Primitive

        Dim ent As zwDrawCAD.Primitive = Nothing
        Dim DB As zwDrawCAD.CADDB
        Dim res As Long

        DB = vw.Document.DataBase
        ' A head position of 0 means nothing is selected, and Nothing is returned, which makes
        ' StatusChange just reset the mode.
        res = DB.GetSelectHeadPosition()
        If Not res = 0 Then
            Me.CAD_DB = CInt(res)
            ent = DB.GetAt(CInt(res))
            ' A selected group is descended into, so the caller receives the first selected
            ' primitive inside it rather than the group.
            If ent.ClassType = zwDrawCAD.ZwClassType.zwClassType_Group Then
                ent = Me.GetSelectGroupPrimitive(CType(ent, zwDrawCAD.GroupData))
            End If
        End If

        Return ent
    End Function

    Private Function GetSelectGroupPrimitive(ByRef grp As zwDrawCAD.GroupData) As zwDrawCAD.Primitive

        Dim ent As zwDrawCAD.Primitive = Nothing
        Dim res As Long

        ' Same walk as GetSelectPrimitive, one nesting level down, recursing through nested
        ' groups. A group with no selected member yields Nothing.
        res = grp.GetSelectHeadPosition()
        If Not res = 0 Then
            Me.CAD_DB = CInt(res)
            ent = grp.GetAt(CInt(res))
            If ent.ClassType = zwDrawCAD.ZwClassType.zwClassType_Group Then
                ent = Me.GetSelectGroupPrimitive(CType(ent, zwDrawCAD.GroupData))
            End If

        End If

        Return ent
    End Function


    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim W_Hwnd As Long
        Dim tit As String
        Const WM_NCLBUTTONDBLCLK = &HA3

        Select Case m.Msg
            ' Double-click on the title bar or another non-client area: the base handling runs
            ' first, then TopMost is dropped and the handle found by this form's title is passed
            ' to CloseWindow.
            Case WM_NCLBUTTONDBLCLK
                MyBase.WndProc(m)
                tit = Me.Text
                W_Hwnd = FindWindow(vbNullString, tit)
                Me.TopMost = False
                Call CloseWindow(W_Hwnd)
                Exit Sub
            Case Else
                MyBase.WndProc(m)
        End Select


    End Sub

    Private Sub Ctl_Box_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Closing the window runs the same teardown and settings save as the exit button.
        Bt_終了_Click(Nothing, Nothing)
    End Sub

    Friend Sub Lb_Msg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        If runapp.xlHld = -100 Then Exit Sub

        ' A pending timer message keeps the label visible. Only after it ends does a click dismiss
        ' the label and restore the tool mode that StatusChange skipped.
        If Public_Timer_Msg.Msg <> "" Then Exit Sub
        Me.Lb_Msg.Visible = False
        Call Change_Mode(Me.cad_get, Me.TMP_vw, Me.Z1cddoc)
    End Sub

    Private Sub Bt_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Cancel.Click
        Dim Del_Flg As Integer

        On Error GoTo L0

        Public_Timer_Msg.Label = Me.Lb_Msg
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)

        If CheckLineState(DeleTimerON, DeleTimerOFF, Z1xlapp) = -9 Then
            Msg_Box(Me.Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            Exit Sub
        End If

        ' With no picks recorded there is nothing to undo.
        If Me.SetData Is Nothing Then Exit Sub

        Dim lngX_Cnt As Integer
        Dim lngY_Cnt As Integer
        Dim lngSSpNo As Integer

        lngSSpNo = 0
        Z1xlapp.ScreenUpdating = False
        With Z1xlapp.ActiveSheet
            Del_Flg = 9

            ' x is used as the column and y as the row. The loop below steps the column once per
            ' part of the last record.
            lngY_Cnt = CInt(Me.SetData(SetData.Length - 1)(0).x)
            lngX_Cnt = CInt(Me.SetData(SetData.Length - 1)(0).y)

            For lngSSpNo = 0 To Me.SetData(SetData.Length - 1).Length - 1
                ' A cell is cleared only when XL_Tex_Tex_Chk matches its value against the stored
                ' part. Otherwise it is left as is, and Del_Flg becomes 5 to trigger the notice
                ' below.
                If XL_Tex_Tex_Chk(.Cells(lngX_Cnt, lngY_Cnt).value, Me.SetData(SetData.Length - 1)(lngSSpNo).sten) = True Then
                    .Cells(lngX_Cnt, lngY_Cnt).select()
                    .Cells(lngX_Cnt, lngY_Cnt).ClearContents()
                Else
                    Del_Flg = 5
                End If
                lngY_Cnt = lngY_Cnt + 1
            Next
        End With

        ' Removing the only record sets both arrays to Nothing, so the next pick takes the ReDim
        ' (0) branch. With three records, ReDim Preserve (1) leaves two, and the labels show 2 and
        ' GetData(1).
        If SetData.Length = 1 Then
            SetData = Nothing
            GetData = Nothing
            Me.NumberLabel.Text = ""
            Me.FromTextLabel.Text = ""
        Else
            ReDim Preserve SetData(SetData.Length - 2)
            ReDim Preserve GetData(GetData.Length - 2)

            Me.NumberLabel.Text = CStr(SetData.Length)
            Me.FromTextLabel.Text = GetData(SetData.Length - 1)
        End If

        If Del_Flg = 5 Then
            Msg_Box(Me.Lb_Msg, "変更されているセルは削除しません。OK?", 0)
        End If
        GoTo L1
L0:
        Msg_Box(Me.Lb_Msg, "Error Bt_Cancel_Click(ﾃｷｽﾄ拾い)", 1)
L1:
        ' Screen updating is switched back on after both success and error.
        Z1xlapp.ScreenUpdating = True
    End Sub


    ''' <summary>
    ''' Each delimiter radio is flipped by hand on click so that several can be on at once, like
    ''' check boxes.
    ''' </summary>
    Private Sub RB_space_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_space.Click
        If Me.RB_space.Checked = False Then
            Me.RB_space.Checked = True
        Else
            Me.RB_space.Checked = False
        End If
    End Sub

    Private Sub RB_kanma_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_kanma.Click
        If Me.RB_kanma.Checked = False Then
            Me.RB_kanma.Checked = True
        Else
            Me.RB_kanma.Checked = False
        End If
    End Sub

    Private Sub RB_koron_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_koron.Click
        If Me.RB_koron.Checked = False Then
            Me.RB_koron.Checked = True
        Else
            Me.RB_koron.Checked = False
        End If
    End Sub

    Private Sub RB_semiko_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_semiko.Click
        If Me.RB_semiko.Checked = False Then
            Me.RB_semiko.Checked = True
        Else
            Me.RB_semiko.Checked = False
        End If
    End Sub

    Private Sub RB_equal_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_equal.Click
        If Me.RB_equal.Checked = False Then
            Me.RB_equal.Checked = True
        Else
            Me.RB_equal.Checked = False
        End If
    End Sub

    Private Sub RB_haifun_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_haifun.Click
        If Me.RB_haifun.Checked = False Then
            Me.RB_haifun.Checked = True
        Else
            Me.RB_haifun.Checked = False
        End If
    End Sub

    Private Function Parts_Chr_Get() As String
        Dim Chr_Str As String

        Chr_Str = "_"

        If Me.RB_space.Checked = True Then
            Chr_Str = Chr_Str & " _　_"
        End If

        If Me.RB_kanma.Checked = True Then
            Chr_Str = Chr_Str & ",_，_"
        End If

        If Me.RB_koron.Checked = True Then
            Chr_Str = Chr_Str & ":_：_"
        End If

        If Me.RB_semiko.Checked = True Then
            Chr_Str = Chr_Str & ";_；_"
        End If

        If Me.RB_equal.Checked = True Then
            Chr_Str = Chr_Str & "=_＝_"
        End If

        If Me.RB_haifun.Checked = True Then
            Chr_Str = Chr_Str & "-_－_"
        End If

        Parts_Chr_Get = Chr_Str

    End Function

    ''' <summary>
    ''' 0 means downward output, and RB_H_click stores 1 for rightward; Bt_Set_From_cadp maps them
    ''' back to the radios.
    ''' </summary>
    Private Sub RB_V_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownRadio.Click
        CadParameters.TxGetOutDir = 0
    End Sub
    Private Sub RB_H_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RightRadio.Click
        CadParameters.TxGetOutDir = 1
    End Sub

    Private Sub RB_TGet_Set_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_TGet_Set.Click
        ' 0 selects RB_TGet_Set and 1 selects RB_TGet_P when the settings are restored at load.
        CadParameters.TxGetOutTI = 0
    End Sub

    Private Sub RB_TGet_P_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_TGet_P.Click
        CadParameters.TxGetOutTI = 1
    End Sub

    Private Sub Bt_Set_From_cadp()
        Dim I_Cnt As Integer
        Dim Get_Array() As String


        Try
            With Me
                If CadParameters.TxGetOutDir = 0 Then
                    .DownRadio.Checked = True
                Else
                    .RightRadio.Checked = True
                End If

                If CadParameters.TxGetOutTI = 0 Then
                    .RB_TGet_Set.Checked = True
                Else
                    .RB_TGet_P.Checked = True
                End If

                ' Only the half-width characters are matched. Each toggle adds both widths, so
                ' restoring the half-width one restores the pair, and full-width and empty entries
                ' are skipped.
                Get_Array = CadParameters.TxGetSpltChar.Split(PointSplitChar)
                For I_Cnt = 0 To Get_Array.Length - 1
                    If Get_Array(I_Cnt) <> "" Then
                        Select Case Get_Array(I_Cnt)
                            Case " "
                                .RB_space.Checked = True
                            Case ","
                                .RB_kanma.Checked = True
                            Case ":"
                                .RB_koron.Checked = True
                            Case ";"
                                .RB_semiko.Checked = True
                            Case "="
                                .RB_equal.Checked = True
                            Case "-"
                                .RB_haifun.Checked = True
                        End Select

                    End If
                Next
            End With

        Catch ex As Exception
            Msg_Box(Me.Lb_Msg, "Error ﾃｷｽﾄ拾い_Activated" & ex.Message, 1)
        End Try
    End Sub
End Class
