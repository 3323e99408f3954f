' Lets the user tie a local work plane to the survey data by pairing two CAD points with two named
' stations from the active Excel sheet. CAD clicks arrive from cad_get, are passed to the UI
' thread with Invoke, and fill H_GetPoi(i)(0); pressing Enter in the two station boxes fills
' H_GetPoi(i)(1) through Same_Sten_Get. SftLocal_Set turns the two pairs into an origin, a scale
' and a rotation. The buttons either store that result in SftSetLocal, which the next Load
' restores through Sft_Set_Back, or write it to row 4 of the data sheet. Each exit path goes
' through 終了処理, which disconnects the CAD tool and shows M_form again.
Partial Public Class 作業平面設定

    Inherits IxleVan.CommonForm

    Friend M_form As fm_main
    Friend Z1xlapp As Excel.Application
    ''' <summary>
    ''' Drawing that AddPointMark draws its snap marks on.
    ''' </summary>
    Friend Z1cddoc As zwDrawCAD.Document
    ''' <summary>
    ''' Raises the CAD mouse and disconnect events. It is set to Nothing on exit, so the handlers
    ''' must not use it after 終了処理 or after the disconnect in Activated.
    ''' </summary>
    Friend WithEvents cad_get As zwDrawCAD.Tool
    ''' <summary>
    ''' Two rows, one per base point. Element (0) of a row is the CAD point in internal units, which
    ''' are divided by CadParameters.単位 for display. Element (1) is the survey point looked up on
    ''' the sheet, including its station name.
    ''' </summary>
    Friend H_GetPoi()() As Point3D
    ''' <summary>
    ''' Chooses which base point the next snapped click fills: 0 for the first, 1 for the second.
    ''' </summary>
    Friend 基点_Get_Pos As Integer
    ''' <summary>
    ''' Five comma-separated flags read by Enable_Ctrl, in this order: 基準平面 button, ﾛｰｶﾙ平面 button,
    ''' 基点１ box, 基点２ box, SetWrite button.
    ''' </summary>
    Friend Key_EnableCtrl As String
    ''' <summary>
    ''' Set to False before every DisConnect call, so that cad_get_DisConnect ignores disconnects
    ''' the form started itself.
    ''' </summary>
    Friend CadConnected As Boolean = False
    Enum KeyNo As Integer
        基準平面
        ﾛｰｶﾙ平面
        Tb_基点1
        Tb_基点2
        CAD作図設定
    End Enum
    Const k_Err As Integer = Operation.NG               'CheckLineState / Pric_Chk の失敗
    Const k_End As Integer = Operation.Y                'Same_Sten_Get 測点有り
    Const prcLvl As Integer = 処理種別.作業平面
    Const k_SheetData As Integer = SheetType.ZData      'ﾃﾞｰﾀｼｰﾄ
    Const k_NewSheet As Integer = 定数.ﾛｰｶﾙ平面          'OperationHelpMenu ﾛｰｶﾙ平面

    Private Sub 作業平面_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0

        With Me

            .基点_Get_Pos = 0
            .Bt_基準平面.BringToFront()
            .Bt_ﾛｰｶﾙ平面.BringToFront()
            .Lb_Msg.Visible = False
            ' Creates two rows of two points each, so indexes (0..1)(0..1) are valid before any
            ' click or restore.
            ReDim .H_GetPoi(1)
            .H_GetPoi(0) = New Point3D(1) {}
            .H_GetPoi(1) = New Point3D(1) {}

            ' Restores the previous setting only when both stored stations have names. In that
            ' case only the plane buttons and SetWrite stay enabled, and both station boxes are
            ' locked.
            If SftSetLocal(0)(0).sten <> "" And SftSetLocal(1)(0).sten <> "" Then
                Sft_Set_Back()
                Key_EnableCtrl = "1,1,0,0,1"
            Else
                Key_EnableCtrl = "1,0,0,0,0"
            End If
            Enable_Ctrl(Key_EnableCtrl)
        End With

        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error 作業平面_Load(作業平面設定)", 1)

    End Sub

    Private Sub 終了処理()

        On Error GoTo L0

        With Me

            ' If cad_get is already Nothing, for example after Activated disconnected it, this
            ' raises an error. The handler shows a message and still reaches L1, so the main form
            ' is always restored.
            .cad_get.RemoveAllPointMark()
            .CadConnected = False
            .cad_get.DisConnect()
            .cad_get = Nothing

        End With

        GoTo L1
L0:
        Msg_Box(Lb_Msg, "Error 終了処理(作業平面設定)", 1)

L1:
        M_form.Visible = True
        M_form.Activate()
        DeleWrtSftData()

        Exit Sub
    End Sub

    Private Sub Form_Clear()

        With Me
            .Tb_基点１.Text = "" : .Lb_Fm1_x.Text = "" : .Lb_Fm1_y.Text = "" : .Lb_Fm1_z.Text = ""
            .Tb_基点２.Text = "" : .Lb_Fm2_x.Text = "" : .Lb_Fm2_y.Text = "" : .Lb_Fm2_z.Text = ""
            .Lb_CADZ1.Text = ""
            .Lb_CADZ2.Text = ""
        End With

    End Sub

    Private Sub Sft_Set_Back()

        Try

            ' Stored CAD coordinates are kept in display units. Multiplying by 単位 converts them
            ' back to internal units, so a stored 12.5 with 単位 1000 becomes 12500. The label then
            ' divides again and shows 12.5.
            H_GetPoi(0)(1).x = SftSetLocal(0)(0).x
            H_GetPoi(0)(1).y = SftSetLocal(0)(0).y
            H_GetPoi(0)(0).x = SftSetLocal(0)(1).x * CadParameters.単位
            H_GetPoi(0)(0).y = SftSetLocal(0)(1).y * CadParameters.単位
            H_GetPoi(0)(1).sten = SftSetLocal(0)(0).sten
            Lb_CADZ1.Text = Format(H_GetPoi(0)(0).x / CadParameters.単位, MakeFormatPattern(XlsSettings.桁数)) & " , " & _
            Format(H_GetPoi(0)(0).y / CadParameters.単位, MakeFormatPattern(XlsSettings.桁数))
            Dsp_DZFm_Data(H_GetPoi(0)(1), Tb_基点１, Lb_Fm1_x, Lb_Fm1_y, Lb_Fm1_z, MakeFormatPattern(XlsSettings.桁数))

            H_GetPoi(1)(1).x = SftSetLocal(1)(0).x
            H_GetPoi(1)(1).y = SftSetLocal(1)(0).y
            H_GetPoi(1)(0).x = SftSetLocal(1)(1).x * CadParameters.単位
            H_GetPoi(1)(0).y = SftSetLocal(1)(1).y * CadParameters.単位
            H_GetPoi(1)(1).sten = SftSetLocal(1)(0).sten
            Lb_CADZ2.Text = Format(H_GetPoi(1)(0).x / CadParameters.単位, MakeFormatPattern(XlsSettings.桁数)) & " , " & _
            Format(H_GetPoi(1)(0).y / CadParameters.単位, MakeFormatPattern(XlsSettings.桁数))
            Dsp_DZFm_Data(H_GetPoi(1)(1), Tb_基点２, Lb_Fm2_x, Lb_Fm2_y, Lb_Fm2_z, MakeFormatPattern(XlsSettings.桁数))

        Catch ex As Exception
            Msg_Box(Lb_Msg, ex.Message & " Sft_Set_Back", 1)
        End Try

    End Sub

    Private Sub 作業平面設定_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' When any application handle is -9, the CAD link is dropped and control goes back to the
        ' main form without reconnecting.
        If runapp.xlHld = -100 Then Exit Sub

        If runapp.cdapp = -9 Or runapp.cddoc = -9 Or runapp.xldoc = -9 Or runapp.xlapp = -9 Then

            If CadConnected = True Then
                CadConnected = False
                cad_get.DisConnect()
                cad_get = Nothing
            End If

            M_form.Visible = True
            M_form.Activate()
            Exit Sub

        End If

        Dim hwnd As Long
        Dim NextHwnd As Long

        If TopMost = False Then
            TopMost = True
        End If

        If CadConnected = False Then
            ' Reconnects on every activation that finds the tool disconnected.
            CadConnected = cad_get.Connect()
        End If
        ' Finds the window by its caption, so this works only while the form's title stays exactly
        ' 作業平面設定.
        hwnd = FindWindow(Nothing, "作業平面設定")
        NextHwnd = SetForegroundWindow(hwnd)

    End Sub

    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect

        ' Returns early when the form already cleared CadConnected, so the disconnect this form
        ' started itself is not handled twice.
        If CadConnected = False Then Exit Sub

        Dim txt As String = Text
        ' The event can arrive from outside the UI thread. Invoke runs DisConnect on the form's
        ' thread and passes the caption along.
        Me.Invoke(New Dele_DisConnect(AddressOf DisConnect), New Object() {vw, txt})
        CadConnected = False

    End Sub

    Private Sub LButtonDblck(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)
        On Error GoTo L0

        Public_Timer_Msg.Label = Lb_Msg
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
        ' Stops the pick if the line state check fails, showing the error that JmpErrMsg holds.
        If CheckLineState(DeleTimerON, DeleTimerOFF, Z1xlapp) = k_Err Then
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            Exit Sub
        End If

        Dim work_poi As String
        Dim msg As String

        Dim sg As String = MakeFormatPattern(XlsSettings.桁数)

        cad_get.RemoveAllPointMark()

        ' Only clicks that snap to a drawing point are used. Other clicks just clear the old
        ' marks.
        If vw.Document.Snap.Snapping(DownPoint, vw) = True Then
            cad_get.AddPointMark(zwDrawCAD.ZwPointMarkType.ZmtSnap, DownPoint, Z1cddoc)
            ' Brings the pick position back in line with the boxes. If 基点１ is empty, the next
            ' click restarts at point 1. If 基点１ is filled but 基点２ is empty, the click goes to
            ' point 2.
            If 基点_Get_Pos = 1 And Tb_基点１.Text = "" Then 基点_Get_Pos = 0
            If 基点_Get_Pos = 0 And Tb_基点１.Text <> "" And Tb_基点２.Text = "" Then 基点_Get_Pos = 1

            If 基点_Get_Pos = 0 Then
                ' Picking point 1 clears both points, so an earlier second pick never survives a
                ' new first pick.
                Form_Clear()
                H_GetPoi(0)(0).x = DownPoint.x
                H_GetPoi(0)(0).y = DownPoint.y
                Lb_CADZ1.Text = Format(DownPoint.x / CadParameters.単位, sg) & " , " & _
                 Format(DownPoint.y / CadParameters.単位, sg)
                Key_EnableCtrl = "1,0,1,0,0"
                Enable_Ctrl(Key_EnableCtrl)
                Form_Activate_Timer("作業平面設定", ActTime)
                基点_Get_Pos = 1
            Else
                work_poi = Format(DownPoint.x / CadParameters.単位, sg) & " , " & _
                 Format(DownPoint.y / CadParameters.単位, sg)
                ' Rejects the second pick when its formatted text matches point 1's label. Two
                ' clicks a hair apart therefore count as the same point once they round to the
                ' same digits.
                If work_poi = Lb_CADZ1.Text Then
                    Activate()
                    msg = "基点１と同一点は選べません。OK?"
                    Msg_Box(Lb_Msg, msg, 0)
                    Exit Sub
                End If
                H_GetPoi(1)(0).x = DownPoint.x
                ' After the second CAD point, only the 基点２ box is enabled. Its handler needs
                ' Lb_CADZ2 to be filled.
                H_GetPoi(1)(0).y = DownPoint.y
                Lb_CADZ2.Text = work_poi
                Key_EnableCtrl = "1,0,0,1,0"
                Enable_Ctrl(Key_EnableCtrl)
                Form_Activate_Timer("作業平面設定", ActTime)
                基点_Get_Pos = 0
            End If

        End If

        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error cad_get_LButtonDblck(作業平面設定)", 1)
    End Sub

    Private Sub cad_get_LButtonDblck(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDown

        ' LButtonDown is passed to the UI thread here, because LButtonDblck touches controls.
        Me.Invoke(New Dele_LButtonDown(AddressOf LButtonDblck), New Object() {vw, DownPoint})

    End Sub


    Private Sub Tb_基点１_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_基点１.KeyPress

        On Error GoTo L0

        If e.KeyChar = CChar(vbCr) Then

            ' Applies the current flags again before the lookup. Only Enter is handled; other keys
            ' type normally.
            Enable_Ctrl(Key_EnableCtrl)
            e.Handled = True
            Dim ten As String = Tb_基点１.Text
            Dim Poi As Point3D
            If ten = "" Then Exit Sub

            Dim w_Shts As Excel.Worksheet = Z1xlapp.ActiveSheet

            ' Same_Sten_Get reports a found station by setting ctrl0 to k_End. On a miss, the box
            ' is cleared and focused for another try.
            Poi = Same_Sten_Get(Z1xlapp, ten)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(w_Shts) : w_Shts = Nothing
            If Poi.ctrl0 = k_End Then
                H_GetPoi(0)(1) = Poi
                Dsp_DZFm_Data(H_GetPoi(0)(1), Tb_基点１, Lb_Fm1_x, Lb_Fm1_y, Lb_Fm1_z, MakeFormatPattern(XlsSettings.桁数))
                Key_EnableCtrl = "1,0,0,1,0"
                Enable_Ctrl(Key_EnableCtrl)
            Else
                Activate()
                Msg_Box(Lb_Msg, "入力された測点は存在しません。OK?", 0)
                Tb_基点１.Text = ""
                Tb_基点１.Select()
            End If

            Activate()

        End If

        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Tb_基点１_KeyPress(作業平面設定)", 1)

    End Sub

    Private Sub Tb_基点２_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_基点２.KeyPress

        On Error GoTo L0

        ' Ignores typing until the second CAD point has been picked.
        If Lb_CADZ2.Text = "" Then Exit Sub

        If e.KeyChar = CChar(vbCr) Then

            Enable_Ctrl(Key_EnableCtrl)
            e.Handled = True
            Dim ten As String = Tb_基点２.Text

            If ten = "" Then Exit Sub

            Dim w_Shts As Excel.Worksheet = Z1xlapp.ActiveSheet
            Dim Poi As Point3D
            Dim chk As Integer

            Poi = Same_Sten_Get(Z1xlapp, ten)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(w_Shts) : w_Shts = Nothing

            If Poi.ctrl0 = k_End Then
                ' Compares the station names as text, so a station cannot be used for both points.
                If Tb_基点２.Text = Tb_基点１.Text Then
                    Activate()
                    Msg_Box(Lb_Msg, "基点１と同一点は選べません。OK?", 0)
                    Tb_基点２.Text = ""
                    Tb_基点２.Select()
                    Exit Sub
                End If
                H_GetPoi(1)(1) = Poi
                ' Pric_Chk validates both pairs together. If the relation is wrong, only station 2
                ' is discarded.
                chk = Pric_Chk(H_GetPoi, prcLvl, False)
                If chk = k_Err Then
                    Activate()
                    Msg_Box(Lb_Msg, "基点１、基点２の関係に誤りがあります。OK?", 0)
                    Tb_基点２.Text = ""
                    Tb_基点２.Select()
                    Exit Sub
                End If
                Dsp_DZFm_Data(H_GetPoi(1)(1), Tb_基点２, Lb_Fm2_x, Lb_Fm2_y, Lb_Fm2_z, MakeFormatPattern(XlsSettings.桁数))
                ' A valid pair enables the local-plane button and SetWrite, and disables both
                ' boxes.
                Key_EnableCtrl = "1,1,0,0,1"
                Enable_Ctrl(Key_EnableCtrl)
            Else
                Activate()
                Msg_Box(Lb_Msg, "入力された測点は存在しません。OK?", 0)
                Tb_基点２.Text = ""
                Tb_基点２.Select()
                Exit Sub
            End If

            Activate()

        End If

        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Tb_基点２_KeyPress(作業平面設定)", 1)
    End Sub

    Private Sub Tb_基点１_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_基点１.GotFocus
        Enable_Ctrl("1,0,1,0,0")
    End Sub

    Private Sub Tb_基点２_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_基点２.GotFocus
        Enable_Ctrl("1,0,0,1,0")
    End Sub

    Private Sub Enable_Ctrl(ByVal ONFF As String)

        Dim Item() As String
        Try

            ' Needs at least five items; a shorter string throws in the Try and is shown as a
            ' message. Any value other than "0" enables. Select runs for box 1 and then box 2, so
            ' when both are enabled, focus ends on 基点２.
            Item = ONFF.Split(CChar(","))
            If Item(0) = "0" Then
                Bt_基準平面.Enabled = False
            Else
                Bt_基準平面.Enabled = True
            End If
            If Item(1) = "0" Then
                Bt_ﾛｰｶﾙ平面.Enabled = False
            Else
                Bt_ﾛｰｶﾙ平面.Enabled = True
            End If
            If Item(2) = "0" Then
                Tb_基点１.Enabled = False
            Else
                Tb_基点１.Enabled = True
                Tb_基点１.Select()
            End If
            If Item(3) = "0" Then
                Tb_基点２.Enabled = False
            Else
                Tb_基点２.Enabled = True
                Tb_基点２.Select()
            End If
            If Item(4) = "0" Then
                Bt_SetWrite.Enabled = False
            Else
                Bt_SetWrite.Enabled = True
            End If

        Catch ex As Exception
            Msg_Box(Lb_Msg, ex.Message & " Enable_Ctrl", 1)
        End Try

    End Sub


    Private Sub Bt_基準平面_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_基準平面.Click

        ' Leaves with OperationHelpMenu 1 and the local area flag cleared, keeping no local
        ' setting.
        OperationHelpMenu = 1
        LocalAreaSetFlg = False
        終了処理()

    End Sub

    Private Sub Bt_ﾛｰｶﾙ平面_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_ﾛｰｶﾙ平面.Click

        ' Computes SftLocal first, because SftSetLocal_Set copies from it. The copy is what the
        ' next Load restores.
        SftLocal_Set()
        SftSetLocal_Set()
        CadParameters.PricChk = False
        OperationHelpMenu = -1
        LocalAreaSetFlg = True
        終了処理()

    End Sub

    Private Sub Bt_クリア_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_クリア.Click

        cad_get.RemoveAllPointMark()
        Form_Clear()
        基点_Get_Pos = 0
        ' Returns to the state of a fresh load with nothing stored: only the base plane button is
        ' enabled.
        Key_EnableCtrl = "1,0,0,0,0"
        Enable_Ctrl(Key_EnableCtrl)

    End Sub

    Private Sub Bt_SetWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_SetWrite.Click


        Dim w_Shts As Excel.Worksheet = Nothing
        Dim R1 As Excel.Range = Nothing

        Try

            Dim idx As Integer
            Dim data As System.Array

            w_Shts = Z1xlapp.ActiveSheet
            idx = w_Shts.Index
            ' Writes only when the active sheet is registered as a data sheet in XLIdx.
            If XLIdx(idx).ctrl(1) <> k_SheetData Then
                Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません。" & vbCrLf & "ﾃﾞｰﾀｼｰﾄを表示してから処理を行ってください。OK?", 0)
                Exit Sub
            End If

            SftLocal_Set()

            ' One row of five cells for A4:E4: station name, CAD x, CAD y, rotation, scale.
            data = System.Array.CreateInstance(GetType(Object), 1, 5)

            data(0, 0) = SftLocal(0)(0).sten
            data(0, 1) = SftLocal(0)(1).x
            data(0, 2) = SftLocal(0)(1).y
            ' Converts radians to degrees and flips the sign, so 0.5236 rad is written as -30.
            data(0, 3) = -SftLocal(0)(1).z / Math.PI * 180
            data(0, 4) = SftLocal(0)(0).z

            ' Excel events are off during the write and the relayout. The Catch turns them back on
            ' as well, so a failure does not leave them off.
            ExlEvnt_ONF(False)
            R1 = w_Shts.Range("a4:e4")
            R1.Value = data
            New_ZLayout_Set(Z1xlapp, idx)
            DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
            DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
            XLS_shtidex_read(DeleTimerON, DeleTimerOFF, Z1xlapp, idx, Operation.CHG)
            ExlEvnt_ONF(True)

            OperationHelpMenu = k_NewSheet
            LocalAreaSetFlg = False
            終了処理()

            ' Leaving here still runs Finally, which releases the COM range and sheet.
            Exit Sub

        Catch ex As Exception
            ExlEvnt_ONF(True)
            Msg_Box(Lb_Msg, ex.Message & " Bt_SetWrite_Click", 1)
        Finally
            If R1 IsNot Nothing Then

                System.Runtime.InteropServices.Marshal.ReleaseComObject(R1) : R1 = Nothing
            End If
            If w_Shts IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(w_Shts) : w_Shts = Nothing
            End If
        End Try


    End Sub

    Private Sub SftLocal_Set()

        Try

            ' Stores the first base point: survey x/y and name in (0)(0), CAD x/y in display units
            ' in (0)(1).
            SftLocal(0)(0).x = H_GetPoi(0)(1).x
            SftLocal(0)(0).y = H_GetPoi(0)(1).y
            SftLocal(0)(1).x = H_GetPoi(0)(0).x / CadParameters.単位
            SftLocal(0)(1).y = H_GetPoi(0)(0).y / CadParameters.単位
            SftLocal(0)(0).sten = H_GetPoi(0)(1).sten
            ' Scale is the CAD distance in display units divided by the survey distance. For
            ' example, a CAD span of 50000 with 単位 1000 is 50; over a survey span of 100, the
            ' scale is 0.5.
            SftLocal(0)(0).z = cal_lng(H_GetPoi(0)(0), H_GetPoi(1)(0), False) / CadParameters.単位 / cal_lng(H_GetPoi(0)(1), H_GetPoi(1)(1), False)
            ' The CAD points pass through SwapXY for the coordinate system before the angles are
            ' measured, so both bearings use the same axis order.
            Dim ak0 As Point3D = SwapXY(H_GetPoi(0)(0), CadParameters.座標系)
            Dim ak1 As Point3D = SwapXY(H_GetPoi(1)(0), CadParameters.座標系)
            ' Rotation is the CAD line's angle minus the survey line's angle. Its sign is flipped
            ' when 座標系 is 1.
            SftLocal(0)(1).z = cal_ang(ak0, ak1) - cal_ang(H_GetPoi(0)(1), H_GetPoi(1)(1))
            If CadParameters.座標系 = 1 Then SftLocal(0)(1).z = -SftLocal(0)(1).z

            ' The second pair is stored without scale or rotation; the z values are taken from
            ' pair (0) only.
            SftLocal(1)(0).x = H_GetPoi(1)(1).x
            SftLocal(1)(0).y = H_GetPoi(1)(1).y
            SftLocal(1)(1).x = H_GetPoi(1)(0).x / CadParameters.単位
            SftLocal(1)(1).y = H_GetPoi(1)(0).y / CadParameters.単位
            SftLocal(1)(0).sten = H_GetPoi(1)(1).sten

        Catch ex As Exception
            Msg_Box(Lb_Msg, ex.Message & " SftLocal_Set", 1)
        End Try

    End Sub

    Private Sub SftSetLocal_Set()
        Try

            ' Copies every field SftLocal_Set filled, including both z values of pair 0.
            ' Sft_Set_Back reads the x, y and name fields back later.
            SftSetLocal(0)(0).x = SftLocal(0)(0).x
            SftSetLocal(0)(0).y = SftLocal(0)(0).y
            SftSetLocal(0)(1).x = SftLocal(0)(1).x
            SftSetLocal(0)(1).y = SftLocal(0)(1).y
            SftSetLocal(0)(0).sten = SftLocal(0)(0).sten
            SftSetLocal(0)(0).z = SftLocal(0)(0).z
            SftSetLocal(0)(1).z = SftLocal(0)(1).z

            SftSetLocal(1)(0).x = SftLocal(1)(0).x
            SftSetLocal(1)(0).y = SftLocal(1)(0).y
            SftSetLocal(1)(1).x = SftLocal(1)(1).x
            SftSetLocal(1)(1).y = SftLocal(1)(1).y
            SftSetLocal(1)(0).sten = SftLocal(1)(0).sten

        Catch ex As Exception
            Msg_Box(Lb_Msg, ex.Message & " SftSetLocal_Set", 1)
        End Try

    End Sub

    Friend Sub Lb_Msg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        If runapp.xlHld = -100 Then Exit Sub
        ' The label stays visible while a timer message is pending or while xlHld is -100.
        If Public_Timer_Msg.Msg <> "" Then Exit Sub
        Lb_Msg.Visible = False
    End Sub

End Class
