' Lets the user click a point in a connected CAD drawing and snaps it. The point is converted to
' worksheet coordinates and offered as one or more candidate stations with x/y/z in the form. The
' chosen point is then written into the active Excel data sheet, or into line IP data when
' LineIPGetFlg is 座標取得. CAD events arrive through cad_get and are marshalled with Invoke to
' LButtonDown and DisConnect, which fill H_GetPoi(0) for the combo box. Bt_取込み_Click reads the
' selected entry back and writes it. Key_EnableCtrl carries the on/off state of the three input
' controls between handlers. Stopping or closing disconnects CAD, switches LineIPGetFlg from 座標取得
' back to 路線計算 and re-shows M_form.
Imports System.Runtime.InteropServices

Partial Class 座標取得

#Region "Globl変数"
    ''' <summary>
    ''' Main form, re-shown when this form stops; its IntStep is held at -100 while cells are
    ''' written and set back to 100 afterwards, including on error.
    ''' </summary>
    Friend M_form As fm_main
    Friend Z1xlapp As Excel.Application
    Friend Z1cddoc As zwDrawCAD.Document
    ''' <summary>
    ''' Set to Nothing when the form stops or Activated finds a missing application handle.
    ''' </summary>
    Friend WithEvents cad_get As zwDrawCAD.Tool
    ''' <summary>
    ''' Positions within the comma-separated enable string used by Enable_Ctrl, e.g. "0,1,1"
    ''' disables only the import button.
    ''' </summary>
    Enum KeyNo
        取込み = 0
        Cb_求点 = 1
        Tb_To_z = 2
    End Enum
    ''' <summary>
    ''' Only element 0 is used: it holds the candidate points from the latest CAD click, and a combo
    ''' index i maps to H_GetPoi(0)(i).
    ''' </summary>
    Friend H_GetPoi()() As IxleVan.初期設定.Point3D
    ''' <summary>
    ''' Set to the snapped, converted point on click, then replaced in Bt_取込み_Click by the point
    ''' built from the chosen entry and typed z.
    ''' </summary>
    Friend ChangedExcelData As IxleVan.初期設定.spacsv
    Friend Select_ID_求点 As Integer    '求点データインデックス保存
    ''' <summary>
    ''' z text saved when Tb_To_z gains focus, restored if the typed z cannot be parsed.
    ''' </summary>
    Friend ZBack As String
    Friend SetLineNo As Integer
    Friend shtName As String
    Friend Key_EnableCtrl As String
#End Region
    ''' <summary>
    ''' Starts with all three inputs disabled ("0,0,0") until a CAD click supplies data; H_GetPoi
    ''' gets one empty slot so index 0 exists for LButtonDown.
    ''' </summary>
    Private Sub 座標取得_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        With Me
            .Cb_求点.DropDownStyle = ComboBoxStyle.DropDown
            .Select_ID_求点 = 0
            .shtName = ""
            .Bt_中止.Focus()
            .Bt_取込み.BringToFront()
            .Bt_中止.BringToFront()
            .Lb_Msg.Visible = False
            Key_EnableCtrl = "0,0,0"
            Enable_Ctrl(Key_EnableCtrl)
            .H_GetPoi = New IxleVan.初期設定.Point3D(0)() {}
        End With
        Fm_Color_Ctl(Me)

        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error 座標取得_Load(座標取得)", 1)
    End Sub
    Private Sub Form_Clear()
        With Me
            '測点のコンボボックスをリセット
            .Cb_求点.Text = ""
            .Cb_求点.Items.Clear()
            .Lb_To_x.Text = "0"
            .Lb_To_y.Text = "0"
            .Tb_To_z.Text = "0"
        End With
    End Sub
    ''' <summary>
    ''' Marks are removed before DisConnect because they are drawn through the connection;
    ''' CadConnected is cleared first so the DisConnect event handler exits instead of invoking a
    ''' second disconnect. An error still jumps to L1, so mode restore and re-showing M_form happen
    ''' either way.
    ''' </summary>
    Public Overridable Sub Bt_中止_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_中止.Click
        '座標取得フォームの「中止」ボタンをクリックした場合の処理
        On Error GoTo L0
        With Me
            .cad_get.RemoveAllPointMark()      'CADマーキング点消去
            .CadConnected = False
            .cad_get.DisConnect()
            .cad_get = Nothing
        End With

        GoTo L1
L0:
        Msg_Box(Lb_Msg, "Error Bt_中止_Click(座標取得)", 1)
L1:
        If LineIPGetFlg = IxleVan.処理種別.座標取得 Then
            LineIPGetFlg = IxleVan.処理種別.路線計算
        End If
        M_form.Visible = True
        M_form.Activate()
    End Sub
    Friend CadConnected As Boolean = False
    ''' <summary>
    ''' An xlHld of -100 skips all work. If any CAD or Excel handle is -9, the form disconnects and
    ''' hands back to M_form instead of staying open.
    ''' </summary>
    Private Sub 座標取得_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If IxleVan.runapp.xlHld = -100 Then Exit Sub
        If runapp.cdapp = -9 OrElse runapp.cddoc = -9 OrElse runapp.xldoc = -9 OrElse runapp.xlapp = -9 Then
            '計算メニューのフォームを呼び出し
            If CadConnected = True Then
                CadConnected = False
                Me.cad_get.DisConnect()
                Me.cad_get = Nothing
            End If
            If LineIPGetFlg = IxleVan.処理種別.座標取得 Then
                LineIPGetFlg = IxleVan.処理種別.路線計算
            End If
            M_form.Visible = True
            M_form.Activate()
            Exit Sub
        End If
        Dim Ret1 As Long, Ret2 As Long
        With Me
            If .TopMost = False Then .TopMost = True
            ' Connects only once per session; CadConnected stays True until stop, deactivation or
            ' a CAD-side disconnect.
            If CadConnected = False Then
                '先にCAD_Connect
                CadConnected = .cad_get.Connect
            End If
        End With
        ' Looks up this form's own window by its caption so it can be pushed to the foreground
        ' over the CAD window.
        Ret1 = CType(IxleVan.FindWindow(vbNullString, "座標取得"), Long)
        Ret2 = SetForegroundWindow(CType(Ret1, IntPtr))

    End Sub
    ''' <summary>
    ''' The event may be raised outside the UI thread, so the work is marshalled with Invoke,
    ''' passing the form caption along.
    ''' </summary>
    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect
        If CadConnected = False Then Exit Sub
        Dim WinForm As String = Me.Text
        Me.Invoke(New Dele_DisConnect(AddressOf DisConnect), New Object() {vw, WinForm})
        CadConnected = False
    End Sub
    ''' <summary>
    ''' &amp;HA3 is the Win32 WM_NCLBUTTONDBLCLK message (double-click on the title bar or frame);
    ''' after default handling the form drops TopMost and minimizes itself with CloseWindow on its
    ''' own handle.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim winfm As String
        Dim Ret As Long
        Select Case m.Msg
            Case &HA3 'WM_NCLBUTTONDOWN
                MyBase.WndProc(m)

                winfm = Me.Text
                Ret = CType(IxleVan.FindWindow(vbNullString, winfm), Long)
                Me.TopMost = False
                CloseWindow(CType(Ret, IntPtr))
                Exit Sub
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub
    ''' <summary>
    ''' Closing runs the same cleanup as the stop button.
    ''' </summary>
    Private Sub Ctl_Box_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Call Bt_中止_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Runs on the UI thread via cad_get_LButtonDown. The sheet index is the active sheet's,
    ''' replaced by IPGetSftId in 座標取得 mode when that is above zero. Outside that mode, the active
    ''' sheet must be a data sheet. A click that does not snap does nothing.
    ''' </summary>
    Private Sub LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)
        On Error GoTo L1
        With Me
            Public_Timer_Msg.Label = Lb_Msg
            DeleTimerON = AddressOf Idx_Make_Timer_ON
            DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
            If CheckLineState(DeleTimerON, DeleTimerOFF, .Z1xlapp) = -9 Then
                Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)

                Exit Sub
            End If
            Dim Idx As Integer
            Dim xlsheet As Excel.Worksheet
            xlsheet = Z1xlapp.ActiveSheet
            Idx = xlsheet.Index
            ' The COM reference is released right after reading the index so the worksheet object
            ' is not held.
            Marshal.ReleaseComObject(xlsheet)
            If LineIPGetFlg = IxleVan.処理種別.座標取得 Then
                If IPGetSftId > 0 Then
                    LocalSet_Chk(IPGetSftId)    'ローカル座標フォームの有無をチェック
                    Idx = IPGetSftId
                End If
            Else
                If XLIdx(Idx).ctrl(IxleVan.XLCTRL.ｼｰﾄ種別ｲﾝﾃﾞｯｸｽ) <> IxleVan.XLTP.ﾃﾞｰﾀｰｼｰﾄ Then
                    Me.Activate()
                    Msg_Box(Me.Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
                    Exit Sub
                End If

            End If
            ' Clears earlier marks so only the current pick shows a cross.
            .cad_get.RemoveAllPointMark()      'CADマーキング点消去
            If vw.Document.Snap.Snapping(DownPoint, vw) Then
                ' The point is converted to sheet coordinates and back, so the cross is drawn at
                ' the converted position, not the raw click.
                .ChangedExcelData = IxleVan.cdget_xldat(DownPoint, Idx)
                DownPoint = IxleVan.DPoint_CVT(.ChangedExcelData, Idx)
                .cad_get.AddPointMark(zwDrawCAD.ZwPointMarkType.zw_cross, DownPoint, Z1cddoc)

                Dim Items As String
                Items = MakeFormatPattern(XlsSettings.桁数)

                With Me
                    Public_Timer_Msg.Label = Lb_Msg
                    DeleTimerON = AddressOf Idx_Make_Timer_ON
                    DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
                    ' 処理続行 means matching station data came back in Tmp_Data_xyz, so all controls
                    ' are set to enabled. 該当無し測点で終了 means none matched, so one unnamed entry is
                    ' built from the converted x/y with z = 0. With no name yet, the import button
                    ' stays disabled ("0,1,1"). Key_EnableCtrl is only stored here and takes
                    ' effect when Enable_Ctrl is next called with it.
                    If xls_sten_get(DeleTimerON, DeleTimerOFF, .Z1xlapp, .ChangedExcelData, Tmp_Data_xyz) = IxleVan.ERR_処理コード.処理続行 Then   '同一の測点名が見つからない場合　最終行に測点データを取り込む。
                        Dsp_Fm_Dt_ZTx(Tmp_Data_xyz, .Cb_求点, .Lb_To_x, .Lb_To_y, .Tb_To_z, Items)
                        '手入力した測点データをメモリー退避
                        H_GetPoi(0) = Tmp_Data_xyz
                        Key_EnableCtrl = "1,1,1"
                        Call C_Box_Set(Cb_求点, 0)
                        Exit Sub
                    ElseIf JmpErrMsg.ErrNo = IxleVan.ERR_処理コード.該当無し測点で終了 Then   '測点が見つからない場合
                        ReDim Tmp_Data_xyz(0)
                        With Tmp_Data_xyz(0)
                            .sten = ""
                            .x = ChangedExcelData.x
                            .y = ChangedExcelData.y
                            .z = 0
                        End With
                        Dsp_Fm_Dt_ZTx(Tmp_Data_xyz, .Cb_求点, .Lb_To_x, .Lb_To_y, .Tb_To_z, Items)
                        '手入力した測点データをメモリー退避
                        H_GetPoi(0) = Tmp_Data_xyz
                        Key_EnableCtrl = "0,1,1"
                        Call C_Box_Set(Cb_求点, 0)
                        Exit Sub
                    Else
                        GoTo L1
                    End If
                End With
                Exit Sub
            End If

        End With
        Exit Sub
L1:
        ' Falls back to a generic message when no error text was recorded.
        If JmpErrMsg.ErrMsg = "" Then
            Msg_Box(Lb_Msg, "Error cad_get_LButtonDown(座標取得)", 1)
        Else
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        End If

    End Sub
    Private Sub cad_get_LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDown
        ' Invoke waits for LButtonDown to finish before the activation timer is started.
        Me.Invoke(New Dele_LButtonDown(AddressOf LButtonDown), New Object() {vw, DownPoint})

        Form_Activate_Timer("座標取得", ActTime)
    End Sub
    ''' <summary>
    ''' The selected index picks an entry in H_GetPoi(0); e.g. index 1 fills the fields from the
    ''' second candidate. An empty combo text first downgrades the enable state to "0,1,1", and a
    ''' negative index (-1) is stored but leaves the fields unchanged.
    ''' </summary>
    Private Sub Cb_求点_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cb_求点.SelectedIndexChanged
        On Error GoTo L0
        Dim Idx As Integer, Items As String = ""
        Idx = Cb_求点.SelectedIndex
        If Cb_求点.Text = "" Then
            Key_EnableCtrl = "0,1,1"
        End If
        Select_ID_求点 = Idx
        If Idx >= 0 Then
            Items = IxleVan.MakeFormatPattern(IxleVan.XlsSettings.桁数)
            Cb_求点.Text = H_GetPoi(0)(Idx).sten
            Lb_To_x.Text = Format(H_GetPoi(0)(Idx).x, Items)
            Lb_To_y.Text = Format(H_GetPoi(0)(Idx).y, Items)
            Tb_To_z.Text = Format(H_GetPoi(0)(Idx).z, Items)
            Enable_Ctrl(Key_EnableCtrl)

            Bt_取込み.Select()
            Exit Sub
        End If

        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Cb_求点_SelectedIndexChanged(座標取得)", 1)
    End Sub
    ''' <summary>
    ''' Validates the sheet and station name, then builds ChangedExcelData from the chosen entry and
    ''' the typed z. A typed name not in the list (index -1) falls back to entry 0. Same_Sten_Chk
    ''' returns -9 when the name already exists, which selects overwrite or new-write below.
    ''' </summary>
    Private Sub Bt_取込み_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_取込み.Click
        Dim xlsheet As Excel.Worksheet = Nothing
        Try
            With Me

                Dim Idx As Integer, Sheet As String
                xlsheet = Z1xlapp.ActiveSheet
                Idx = xlsheet.Index
                Sheet = xlsheet.Name

                If runapp.xldoc = -9 Then
                    Msg_Box(Lb_Msg, "ｴﾗｰ　ﾃﾞｰﾀｼｰﾄがありません。OK?", 0)
                    Exit Sub
                End If
                If LineIPGetFlg <> IxleVan.処理種別.座標取得 Then

                    If XLIdx(Idx).ctrl(IxleVan.XLCTRL.ｼｰﾄ種別ｲﾝﾃﾞｯｸｽ) <> IxleVan.XLTP.ﾃﾞｰﾀｰｼｰﾄ Then
                        Msg_Box(Me.Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！　ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
                        Exit Sub
                    End If
                End If
                Dim Sten As String = .Cb_求点.Text
                If Sten = "" Then
                    '測点が入力されていない場合

                    Msg_Box(Lb_Msg, "測点を入力して下さい。", 0)
                    Exit Sub
                End If
                Dim item As Integer = .Cb_求点.SelectedIndex
                If item < 0 Then item = 0

                ChangedExcelData = IxleVan.GetXYZ_GetP(H_GetPoi, Sten, 0, .Tb_To_z.Text, item)

                Dim Sten_Flg As Integer = IxleVan.Same_Sten_Chk(Z1xlapp, Sten)
                ' In 座標取得 mode a point at the same rounded x/y as an existing IP is refused.
                ' Otherwise Excel events are switched off while writing and turned back on in
                ' Finally. Line data is reread after the write so the next Line_SameP check sees
                ' the new point.
                If LineIPGetFlg = IxleVan.処理種別.座標取得 Then
                    If Line_SameP(ChangedExcelData) Then
                        Msg_Box(Lb_Msg, "同一IP点は" & vbCrLf & "取り込めません。", 0)

                    Else
                        ExlEvnt_ONF.Invoke(False)
                        Try
                            If Sten_Flg <> -9 Then
                                .cad_get.RemoveAllPointMark()  'CADマーキング点消去
                                CAD_Wrt_MkStn(Z1cddoc, IPGetSftId, ChangedExcelData)
                            End If
                            LineData = XLS_Sht_Rng_Read_L(Z1xlapp, IPGetLineShtId)
                            SetLineNo = Get_Set_LineNo(LineData)
                            xls_wrt_Line_cddt(Z1xlapp, ChangedExcelData, SetLineNo)
                            LineData = XLS_Sht_Rng_Read_L(Z1xlapp, IPGetLineShtId)
                        Finally
                            ExlEvnt_ONF.Invoke(True)
                        End Try
                    End If

                Else
                    ' An existing name asks for confirmation before overwriting; Cancel leaves
                    ' everything unchanged.
                    If Sten_Flg = -9 Then
                        Dim stenResult As MsgBoxResult
                        stenResult = MsgBox("ﾃﾞｰﾀを上書き取込みします。", MsgBoxStyle.OkCancel)
                        If stenResult = MsgBoxResult.Cancel Then
                            Exit Sub
                        End If

                        M_form.IntStep = -100
                        Public_Timer_Msg.Label = Lb_Msg
                        DeleTimerON = AddressOf Idx_Make_Timer_ON
                        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
                        XLS_data_Set(DeleTimerON, DeleTimerOFF, .Z1xlapp, ChangedExcelData)
                        M_form.IntStep = 100
                    Else
                        '新規取込み
                        shtName = Sheet
                        ' New rows go two below XLIdx(Idx).ctrl(0); e.g. 10 gives row 12. The CAD
                        ' mark is set only if the sheet index update does not return -9.
                        SetLineNo = XLIdx(Idx).ctrl(0) + 2
                        M_form.IntStep = -100
                        WritePointCells(Z1xlapp, .ChangedExcelData, SetLineNo)
                        If XLS_shtidex_add(Idx, ChangedExcelData, SetLineNo) <> -9 Then
                            SetLineNo += 1

                            .cad_get.RemoveAllPointMark()  'CADマーキング点消去

                            CAD_Wrt_MkStn(Z1cddoc, Idx, ChangedExcelData) 'CADマーキング点設定
                        End If
                        M_form.IntStep = 100
                    End If
                End If
                Key_EnableCtrl = "1,1,1"
                Enable_Ctrl(Key_EnableCtrl)
                Exit Sub
            End With
        Catch ex As Exception
            If M_form.IntStep = -100 Then M_form.IntStep = 100
            Msg_Box(Lb_Msg, ex.Message & " Bt_新取込み_Click0" & JmpErrMsg.ErrMsg, 1)
        Finally
            ' Releases the worksheet COM reference on every exit path, including the early Exit
            ' Sub returns.
            If xlsheet IsNot Nothing Then Marshal.ReleaseComObject(xlsheet)
        End Try
    End Sub
    ''' <summary>
    ''' On Enter, applies the current enable state and checks that the typed name is unused. In 座標取得
    ''' mode the name is refused if it exists as typed or with an "IP" prefix; e.g. "3" is refused
    ''' when "IP3" exists. A refused name clears the box; an accepted one enables all controls and
    ''' moves focus to the import button.
    ''' </summary>
    Private Sub Cb_求点_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Cb_求点.KeyPress
        On Error GoTo L0
        If e.KeyChar = vbCr Then
            Dim Sten As String
            Enable_Ctrl(Key_EnableCtrl)     '他のコントロール使用可否設定
            e.Handled = True
            Sten = Cb_求点.Text
            If Sten = "" Then Exit Sub
            If LineIPGetFlg = IxleVan.処理種別.座標取得 Then
                If Line_SameSten(Sten) Then
                    Msg_Box(Lb_Msg, "同一IP点名は" & vbCrLf & "設定できません。", 0)
                    Cb_求点.Text = ""

                    Cb_求点.Select()
                ElseIf Line_SameSten("IP" & Sten) Then
                    Msg_Box(Lb_Msg, "同一IP点名は" & vbCrLf & "設定できません。", 0)
                    Cb_求点.Text = ""

                    Cb_求点.Select()
                Else
                    Key_EnableCtrl = "1,1,1"
                    Enable_Ctrl(Key_EnableCtrl)     '他のコントロール使用可否設定
                    Bt_取込み.Focus()
                    Exit Sub
                End If
            Else
                Dim Flg As Integer = IxleVan.Same_Sten_Chk(Z1xlapp, Sten)
                If Flg = -9 Then
                    Msg_Box(Lb_Msg, "同一測点名は" & vbCrLf & "設定できません。", 0)
                    Cb_求点.Text = ""

                    Cb_求点.Select()
                Else
                    Key_EnableCtrl = "1,1,1"
                    Enable_Ctrl(Key_EnableCtrl)     '他のコントロール使用可否設定
                    Bt_取込み.Focus()
                    Exit Sub
                End If
            End If
        End If

        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Cb_求点_KeyPress(座標取得)", 1)
    End Sub
    ''' <summary>
    ''' i records the step reached, so the error handler can tell a parse failure (i = 1, restore
    ''' ZBack) from any later failure. A valid value is reformatted to the configured number of
    ''' digits.
    ''' </summary>
    Private Sub Tb_To_z_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_To_z.KeyPress
        Dim Total_zz As Double
        Dim Items As String, i As Integer
        On Error GoTo L0
        If e.KeyChar = vbCr Then
            Enable_Ctrl(Key_EnableCtrl)     '他のコントロール使用可否設定
            e.Handled = True
            i = 1
            Total_zz = Double.Parse(Tb_To_z.Text)
            i = 2
            Items = IxleVan.MakeFormatPattern(IxleVan.XlsSettings.桁数)
            Tb_To_z.Text = Format(Total_zz, Items)
            If Bt_取込み.Enabled = True Then
                Bt_取込み.Select()
            Else
                Cb_求点.Select()
            End If
        End If

        Exit Sub
L0:
        Select Case i
            Case 1
                Msg_Box(Lb_Msg, "zの入力に誤りがあります。OK?", 0)
                Tb_To_z.Text = ZBack

            Case Else
                Msg_Box(Lb_Msg, "Error Tb_To_z_KeyPress(座標取得)", 1)
        End Select
    End Sub
    ''' <summary>
    ''' Searches the Exlcell.路線行 column of the active sheet from row 4 down to the UsedRange row
    ''' count for NewSten. On an exception the message is shown and False is returned.
    ''' </summary>
    Private Function Line_SameSten(ByVal NewSten As String) As Boolean
        Line_SameSten = False
        Try
            Dim Cell As Excel.Range, Exl_Find As Excel.Range, Sten_Range As Excel.Range
            Dim exlSheet As Excel.Worksheet
            Dim Row As Integer = 4 'データ最上行

            exlSheet = Z1xlapp.ActiveSheet
            Dim savecell As Excel.Range = exlSheet.UsedRange
            Dim saveRows As Excel.Range = savecell.Rows
            Dim LastRow As Integer = saveRows.Count
            Cell = exlSheet.Cells
            Sten_Range = exlSheet.Range(Cell(Row, Exlcell.路線行), Cell(LastRow, Exlcell.路線行))
            Exl_Find = Find_Sten(Sten_Range, NewSten)
            If Not (Exl_Find Is Nothing) Then
                Line_SameSten = True
            End If

            If Not (Exl_Find Is Nothing) Then Marshal.ReleaseComObject(Exl_Find)
            Marshal.ReleaseComObject(Sten_Range)
            Marshal.ReleaseComObject(Cell)
            Marshal.ReleaseComObject(saveRows)
            Marshal.ReleaseComObject(savecell)
            Marshal.ReleaseComObject(exlSheet)
        Catch ex As Exception
            Msg_Box(Lb_Msg, ex.Message & " Line_SameSten", 1)
        End Try
    End Function
    ''' <summary>
    ''' Line sheet rows cached by Bt_取込み_Click; Nothing until the first write, in which case
    ''' Line_SameP reports no match.
    ''' </summary>
    Private LineData() As Point3D
    ''' <summary>
    ''' Both sides are rounded to HMenKeta decimals, halves away from zero; e.g. with 3 decimals,
    ''' 100.0005 and 100.0014 both become 100.001 and match. Only the leading run of IP-point rows
    ''' is compared; the loop stops at the first row of another kind.
    ''' </summary>
    Private Function Line_SameP(ByVal NewP As spacsv) As Boolean
        Line_SameP = False
        Try
            Dim serch_x As Double, serch_y As Double, i As Integer


            If LineData Is Nothing Then Exit Function
            Dim lcnt As Integer
            lcnt = LineData.Length - 1
            '調査座標の丸め込み
            serch_x = Math.Round(NewP.x, HMenKeta, MidpointRounding.AwayFromZero)
            serch_y = Math.Round(NewP.y, HMenKeta, MidpointRounding.AwayFromZero)

            For i = 0 To lcnt
                With LineData(i)
                    If .ctrl0 = 路線線種.IP点 Then
                        If Math.Round(.x, HMenKeta, MidpointRounding.AwayFromZero) = serch_x Then
                            If Math.Round(.y, HMenKeta, MidpointRounding.AwayFromZero) = serch_y Then
                                Line_SameP = True
                                Exit Function
                            End If
                        End If
                    Else
                        Exit For
                    End If
                End With
            Next
        Catch ex As Exception
            Msg_Box(Lb_Msg, ex.Message & " Line_SameP", 1)
        End Try
    End Function
    ''' <summary>
    ''' Any field other than "0" enables its control; a string with fewer than three fields raises
    ''' an index error and shows the error message.
    ''' </summary>
    Private Sub Enable_Ctrl(ByVal ONFF As String)
        On Error GoTo L0
        Dim Ctrl() As String = ONFF.Split(",")
        If Ctrl(KeyNo.取込み) = "0" Then
            Bt_取込み.Enabled = False

        Else
            Bt_取込み.Enabled = True
        End If
        If Ctrl(KeyNo.Cb_求点) = "0" Then
            Cb_求点.Enabled = False
        Else
            Cb_求点.Enabled = True
        End If
        If Ctrl(KeyNo.Tb_To_z) = "0" Then
            Tb_To_z.Enabled = False
        Else
            Tb_To_z.Enabled = True
        End If

        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Enable_Ctrl(座標取得)", 1)
    End Sub
    ''' <summary>
    ''' The import button is disabled while the station name is being edited; Enter re-enables it
    ''' through Key_EnableCtrl.
    ''' </summary>
    Private Sub Cb_求点_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cb_求点.GotFocus
        Enable_Ctrl("0,1,1")
    End Sub
    Private Sub Tb_To_z_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_To_z.GotFocus
        Enable_Ctrl("0,1,1")
        ZBack = Tb_To_z.Text    'バックアップ
    End Sub
    ''' <summary>
    ''' Hides the message label on click, except while xlHld is -100 or a timer-driven message is
    ''' active.
    ''' </summary>
    Friend Sub Lb_Msg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        If runapp.xlHld = -100 Then Exit Sub
        If Public_Timer_Msg.Msg <> "" Then
            Exit Sub
        End If
        Lb_Msg.Visible = False
    End Sub
End Class
