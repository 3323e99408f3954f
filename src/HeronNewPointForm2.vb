' Runs an interactive dialog in which the user clicks three points in the CAD view to form a
' triangle, previews it as a drawing group, and on OK appends it to a DataTable shown in the grid,
' draws it and updates the total area. Click events from the CAD tool are passed to the form
' thread and advance InpStep from 1 to 4, or to 5 when a whole triangle is proposed from temporary
' points; the cancel button steps back one pick at a time. H_ans holds the pending triangle and
' the id of its preview group, while PtenNo and NewFlg number newly created points. Ending either
' exports the table to the Excel workbook or discards it after a confirmation shown in the message
' label, and both paths disconnect the CAD tool and show the main form again.
Imports IxleVan.関数
Imports IxleVan.初期設定
Imports IxleVan.CAD操作
Imports IxleVan.API関係
Imports IxleVan.CAD部品
Imports IxleVan.DAO関係
Imports ExcelParts
Imports HeronFormParts
Imports System.Runtime.InteropServices
Imports System.Math

Public Class HeronNewPointForm2

    ''' <summary>
    ''' Main form; every exit path (End_Ope, and the teardown in Activated) makes it visible and
    ''' activates it again.
    ''' </summary>
    Friend M_form As fm_main
    Friend Hxlapp As Excel.Application
    Friend Hcddoc As zwDrawCAD.Document
    ''' <summary>
    ''' CAD tool whose LButtonDown, Connect and DisConnect events drive the picks; Activated
    ''' connects it and End_Ope disconnects it.
    ''' </summary>
    Friend WithEvents cad_get As zwDrawCAD.Tool

    '処理ﾌﾗｸﾞ
    Friend chgxldata As spacsv
    ''' <summary>
    ''' Pick step: 1, 2 and 3 expect P0, P1 and P2; 4 means the triangle is complete and OK is
    ''' accepted; 5 only follows a triangle taken from H_Tmp_GetP. LButtonDown ignores clicks above
    ''' 4.
    ''' </summary>
    Friend InpStep As Integer
    ''' <summary>
    ''' The three picked corners, one jagged row per corner; only element (0) of each row is read as
    ''' the point, and a pick replaces the whole row.
    ''' </summary>
    Friend H_GetPoi()() As Point3D 'Xls
    ''' <summary>
    ''' Two sets of three corners passed to H_PPP_Set; set 0 supplies the triangle proposed at step
    ''' 4 and set 1 is read by the cancel at step 5.
    ''' </summary>
    Friend H_Tmp_GetP()()() As Point3D 'Tmp
    ''' <summary>
    ''' Passed to CAD_GRP_Write_CLC and GetTbl_CAD_Wrt whenever table triangles are drawn.
    ''' </summary>
    Friend Z_Check As Boolean = True '標高チェックON OFF

    'ｺﾝﾃｷｽﾄﾒﾆｭｰ
    Friend DBG_Slct_Row As Integer
    ''' <summary>
    ''' Grid context menu, built in Load from clones of the move and delete menu items.
    ''' </summary>
    Friend CTextMenu As ContextMenu
    Friend CTxtMn_Clone() As MenuItem
    Friend WithEvents workTable As DataTable
    Friend dsp_Data As DataSet
    ''' <summary>
    ''' Pending triangle: corners, side lengths, name and CadDbId, the preview group id, where 0
    ''' means no preview group is held.
    ''' </summary>
    Friend H_ans As HeronFormParts.H_Anser
    ''' <summary>
    ''' Corner list handed to L_Wrt_PP; each entry gets ctrl0 10 before drawing.
    ''' </summary>
    Friend PP() As Point3D
    Friend TmpCadDb(1) As Integer 'プリントマーク用

    ''' <summary>
    ''' Close state: -9 normal, 9 while the discard confirmation is shown, -100 once export or
    ''' discard has been confirmed. Menu_Calc_End_Click only asks when it is -9.
    ''' </summary>
    Friend F_End_Flg As Integer
    ''' <summary>
    ''' True while the CAD tool is connected; cleared before each DisConnect made by this form, so
    ''' the DisConnect event handler returns at once.
    ''' </summary>
    Friend CAD_Con_Flg As Boolean = False '***** Default *****
    ''' <summary>
    ''' Grid margins captured in Load and kept constant by SizeChanged.
    ''' </summary>
    Friend G_Size_Ctl As HeronFormParts.Grd_Size
    ''' <summary>
    ''' Last number given to a newly created point; a cancel takes back one increment through
    ''' NewFlg.
    ''' </summary>
    Friend PtenNo As Integer = 0 '点番

    Friend H_Row_Ope As RowMoveDeleteForm

    Friend CAD_DB_NLC(2) As Integer '0=CAD(ZwDB) 1=NoLocControlAreaFlg 2=NoLocControlFlg
    ''' <summary>
    ''' 9 when the latest pick created a new point and raised PtenNo, -9 otherwise; a cancel lowers
    ''' PtenNo only when it is 9 and then resets it, so one cancel returns at most one number.
    ''' </summary>
    Private NewFlg As Integer

    ''' <summary>
    ''' 9 after Enter in the start-number box, -9 when parsing it fails; -9 keeps the other controls
    ''' locked and makes Keta_Ope put the focus back in the box.
    ''' </summary>
    Friend Keta_NG_Flg As Integer

    ''' <summary>
    ''' Sets the start state (step 1, no point numbers used, close flag -9, z labels and message
    ''' hidden), then builds the table, dataset, grid binding, context menu and grid margins. Any
    ''' error is shown in the message label.
    ''' </summary>
    Private Sub ﾍﾛﾝﾌｫｰﾑ新ｸﾘ_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo err_sb
        With Me
            .TBox_Keta.Text = Format$(CadParameters.桁数)
            .F_End_Flg = -9
            .Calc_Sten.Text = "1"
            .InpStep = 1
            PtenNo = 0
            NewFlg = -9
            .Lb_z.Visible = False
            .LB_P0_z.Visible = False
            .LB_P1_z.Visible = False
            .LB_P2_z.Visible = False
            .Lb_Msg.Visible = False
            ' The third corner row gets two elements and the others one; picks later replace these
            ' rows whole.
            ReDim .H_GetPoi(2)
            ReDim .H_GetPoi(0)(0)
            ReDim .H_GetPoi(1)(0)
            ReDim .H_GetPoi(2)(1)
            ReDim .H_Tmp_GetP(1)
            ReDim .H_Tmp_GetP(0)(2)
            ReDim .H_Tmp_GetP(1)(2)
        End With

        ' Blanks the three corner labels, sets the coordinates to 0.0000 and restores the default
        ' back colour.
        H_Form_Clear()

        Me.H_ans = New H_Anser
        H_ans.ID = 0

        Me.workTable = New DataTable("H_Table")
        make_table(workTable)

        dsp_Data = New DataSet
        Gri_Pro_Set(Calc_DtGrid, dsp_Data, workTable)

        CTextMenu = New ContextMenu
        ReDim CTxtMn_Clone(1)
        CTxtMn_Clone(0) = New MenuItem
        CTxtMn_Clone(1) = New MenuItem
        ' The MenuItems created just above are replaced by clones of the move and delete menu
        ' items, which are then renamed and added.
        CTxtMn_Clone(0) = M_Sten_Mov.CloneMenu
        CTxtMn_Clone(1) = M_Sten_Del.CloneMenu
        CTxtMn_Clone(0).Text = "測点移動"
        CTxtMn_Clone(1).Text = "測点削除"
        CTextMenu.MenuItems.Add(CTxtMn_Clone(0))
        CTextMenu.MenuItems.Add(CTxtMn_Clone(1))
        Calc_DtGrid.ContextMenu = CTextMenu

        DBG_Slct_Row = 0

        ' Stores the grid's left/top offset and right/bottom margin. Example: form width 800 with
        ' the grid at X 10 and 700 wide gives a right margin of 90; at width 1000 SizeChanged
        ' makes the grid 1000 - 10 - 90 = 900 wide.
        Me.G_Size_Ctl = New Grd_Size
        G_Size_Ctl.XValues(0) = Calc_DtGrid.Location.X
        G_Size_Ctl.YValues(0) = Calc_DtGrid.Location.Y
        G_Size_Ctl.XValues(1) = Me.Width - Calc_DtGrid.Location.X - Calc_DtGrid.Width
        G_Size_Ctl.YValues(1) = Me.Height - Calc_DtGrid.Location.Y - Calc_DtGrid.Height

        Fm_Color_Ctl(Me)
        Exit Sub
err_sb:
        Msg_Box(Lb_Msg, "Error ﾍﾛﾝﾌｫｰﾑ新ｸﾘ_Load", 1)
    End Sub

    ''' <summary>
    ''' Releases the form's disposable members, removes the point marks and disconnects the CAD
    ''' tool, then shows the main form; the form itself is not closed here.
    ''' </summary>
    Private Sub End_Ope()
        '------------------------------------------------------------------
        '終了時の通常操作(閉じるﾎﾞﾀﾝによる終了ｲﾍﾞﾝﾄ)
        '（カレントメニューの終了を選択（ﾍﾛﾝの終了はMenu_Calc_End_Clickに設定）
        '------------------------------------------------------------------

        On Error GoTo err_sb
        With Me
            .CTextMenu.Dispose()
            .workTable.Dispose()
            .dsp_Data.Dispose()
            .CTxtMn_Clone(0).Dispose()
            .CTxtMn_Clone(1).Dispose()
            .H_ans.Dispose()
            .G_Size_Ctl.Dispose()
            .CTextMenu = Nothing
            .workTable = Nothing
            .dsp_Data = Nothing
            .CTxtMn_Clone(0) = Nothing
            .CTxtMn_Clone(1) = Nothing
            .H_ans = Nothing
            .G_Size_Ctl = Nothing
            .cad_get.RemoveAllPointMark()
            ' The flag is cleared before DisConnect, so cad_get_DisConnect, which returns when the
            ' flag is false, does not run its own teardown again.
            .CAD_Con_Flg = False
            .cad_get.DisConnect()
        End With
        ' L1 runs after success and after an error alike, so the main form comes back even if
        ' disposal stopped part way.
        GoTo L1
err_sb:
        Msg_Box(Lb_Msg, "Error End_Ope(ﾍﾛﾝﾌｫｰﾑ新ｸﾘ)", 1)
L1:
        M_form.Visible = True
        M_form.Activate()
    End Sub

    ''' <summary>
    ''' With rows present and flag -9, only the confirmation overlay is shown and the menus are
    ''' locked. A left click on it (Lb_Msg_Click) sets -100 and comes back here; a right click
    ''' cancels. With an empty table, or flag 9 or -100, the preview is removed, DMY_Write runs
    ''' against Excel and End_Ope tears down.
    ''' </summary>
    Private Sub Menu_Calc_End_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Calc_End.Click
        On Error GoTo err_sb

        If Me.F_End_Flg = -9 AndAlso Me.workTable.Rows.Count <> 0 Then
            Msg_Box(Lb_Msg, "計算ﾃﾞｰﾀを破棄終了します。OK?" & vbCrLf & _
            "（破棄終了しても作図ﾃﾞｰﾀは残ります。）" & vbCrLf & vbCrLf & _
            "ｷｬﾝｾﾙは右ｸﾘｯｸ", 0)
            Me.Menu_Calc_End.Enabled = False
            Me.Menu_Calc_Get.Enabled = False
            Me.Menu_Sten.Enabled = False
            Me.F_End_Flg = 9 'CAD
            Exit Sub
        Else
            ' CadDbId takes whatever CADRemoveAt returns, so the preview id is reset by that call.
            Me.H_ans.CadDbId = CadPartDrawing.CADRemoveAt(Me.Hcddoc, Me.H_ans.CadDbId)
            Hold_Ctrl(200) 'ｺﾝﾄﾛｰﾙﾎｰﾙﾄﾞ開始
            ExcelPartsB.DMY_Write(Me.Hxlapp, Me.M_form)
            End_Ope()
            Exit Sub
        End If

        Exit Sub
err_sb:
        Msg_Box(Lb_Msg, "Error Menu_Calc_End_Click", 1)
    End Sub

    ''' <summary>
    ''' Export: with rows present, removes the preview, sets the main form step to -100, writes the
    ''' table to the sheet and runs XLS_idx_add. Any result other than -9 sets step 100 and close
    ''' flag -100 and ends. A -9 result falls through into err_sb, so the JmpErrMsg text is shown
    ''' and the form stays open.
    ''' </summary>
    Private Sub Menu_Calc_Get_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles Menu_Calc_Get.Click
        On Error GoTo err_sb
        If Me.workTable.Rows.Count = 0 Then Exit Sub
        Me.H_ans.CadDbId = CadPartDrawing.CADRemoveAt(Me.Hcddoc, Me.H_ans.CadDbId)
        Hold_Ctrl(200) 'ｺﾝﾄﾛｰﾙﾎｰﾙﾄﾞ開始

        Me.M_form.IntStep = -100
        Out_Xls_Sheet(Me.Hxlapp, Me.workTable)
        'ﾀｲﾏｰｺﾝﾄﾛｰﾙ
        Public_Timer_Msg.Label = Lb_Msg
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)

        If XLS_idx_add(DeleTimerON, DeleTimerOFF, Hxlapp) <> -9 Then

            Me.M_form.IntStep = 100
            Me.F_End_Flg = -100
            End_Ope()
            Exit Sub
        End If
err_sb:
        Msg_Box(Lb_Msg, "Error Menu_Calc_Get_Click(ﾍﾛﾝﾌｫｰﾑ新ｸﾘ)" & JmpErrMsg.ErrMsg, 1)
    End Sub

    ''' <summary>
    ''' Any error while resetting the labels is ignored by the empty handler.
    ''' </summary>
    Private Sub H_Form_Clear()
        On Error GoTo ErrSb
        With Me
            .Lb_P0.Text = ""
            .Lb_P1.Text = ""
            .Lb_P2.Text = ""
            .LB_P0_x.Text = "0.0000"
            .LB_P0_y.Text = "0.0000"
            .LB_P0_z.Text = "0.0000"
            .LB_P1_x.Text = "0.0000"
            .LB_P1_y.Text = "0.0000"
            .LB_P1_z.Text = "0.0000"
            .LB_P2_x.Text = "0.0000"
            .LB_P2_y.Text = "0.0000"
            .LB_P2_z.Text = "0.0000"
            .Lb_P0.BackColor = System.Drawing.Color.FromKnownColor( _
                               System.Drawing.KnownColor.Control)
            .Lb_P1.BackColor = System.Drawing.Color.FromKnownColor( _
                               System.Drawing.KnownColor.Control)
            .Lb_P2.BackColor = System.Drawing.Color.FromKnownColor( _
                               System.Drawing.KnownColor.Control)
        End With
        Exit Sub
ErrSb:
    End Sub

    ''' <summary>
    ''' Handles one click on the form thread. It checks the line state, ignores clicks while a
    ''' message is shown, takes only snapped points, converts the point for the active sheet,
    ''' rejects repeats of this triangle's corners, looks the point up in the table, numbers it when
    ''' new, then acts by step.
    ''' </summary>
    Private Sub LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint)
        '------------------------------------------------------------------------------
        '機　　能：CADからの座標値をExcel書込み用座標値へ変換し、変換座標をＸＬ書込み指令を行う。
        '引　　数：なし
        '戻 り 値：なし
        '機能説明：
        ' CADからのclick Data →  Excel Dataへ変換
        ' Excel書込み指令
        ' ExcelへのSteno、座標値の書込み
        '------------------------------------------------------------------------------
        If Me.InpStep > 4 Then Exit Sub

        Public_Timer_Msg.Label = Lb_Msg
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)

        ' A -9 from CheckLineState shows its error and stops before any point mark is removed.
        If CheckLineState(DeleTimerON, DeleTimerOFF, Me.Hxlapp) = -9 Then
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            Exit Sub
        End If

        ' A visible message label means a question is pending, so clicks are ignored until it is
        ' dismissed.
        If Me.Lb_Msg.Visible = True Then Exit Sub

        On Error GoTo ErrSb
        cad_get.RemoveAllPointMark() 'ﾎﾟｲﾝﾄﾏｰｸを全て消す
        ReDim Tmp_Data_xyz(0) 'LayFlg, LayNm,ｺﾝﾄﾛｰﾙ, Sten,x ,y ,z
        ' Only a snapped click is taken; otherwise nothing changes, InpStep included.
        If vw.Document.Snap.Snapping(DownPoint, vw) Then
            'ポイントマーカーの追加
            cad_get.AddPointMark(1, DownPoint, Hcddoc)

            Dim LayNo As Integer
            ' The active sheet id is the layer for both the conversion and the drawing.
            LayNo = Get_ActId(Hxlapp)
            ' アクティブシート名・アクティブシート番号 ＝ アクティブシート名 ＝ 設定シート番号

            chgxldata = cdget_xldat(DownPoint, LayNo)
            '         xldata(小数点以下6桁の"移動後座標")  →  Excel.Data(小数点以下4桁の"付箋")の結果を求める
            Dim LenKeta As String = MakeFormatPattern(XlsSettings.桁数)
            With Me
                Tmp_Data_xyz(0) = ToPoint3D(chgxldata)
                ' Same_P_Chk compares against the corners already taken for step InpStep; -9
                ' rejects the click and leaves the step unchanged.
                If Same_P_Chk(.H_GetPoi, Tmp_Data_xyz, InpStep) = -9 Then
                    Msg_Box(.Lb_Msg, "同一点は選べません。OK?", 0)
                    Exit Sub
                End If
                'workTableに登録済をクリアー
                Tmp_Data_xyz(0) = Same_P_Wtbl_Chk(workTable, Tmp_Data_xyz(0))

                ' A new point gets the next number: with PtenNo 0 it becomes sten "1", and NewFlg
                ' 9 lets a cancel take it back. For a known point NewFlg is reset below step 4 or
                ' when no preview exists; at step 4 with a preview it is kept.
                If Tmp_Data_xyz(0).ctrl0 = -9 Then
                    PtenNo += 1
                    NewFlg = 9
                    Tmp_Data_xyz(0).sten = Format$(PtenNo)
                ElseIf InpStep < 4 Or H_ans.CadDbId = 0 Then
                    NewFlg = -9
                End If

                Select Case InpStep

                    ' The first corner starts a fresh triangle, so the labels and all three corner
                    ' rows are cleared first.
                    Case 1
                        H_Form_Clear()
                        H_GP_Clear(H_GetPoi, "0,1,2")
                        H_GetPoi(0) = Tmp_Data_xyz
                        Lb_Color_Ctrl(InpStep, Tmp_Data_xyz(0).ctrl0, _
                                      .Lb_P0, .Lb_P1, Lb_P2)
                        Dsp_Fm_Data_HeNew(Tmp_Data_xyz, .Lb_P0, _
                                          .LB_P0_x, .LB_P0_y, .LB_P0_z, _
                                          MakeFormatPattern(XlsSettings.桁数))
                        InpStep += 1
                    Case 2
                        'P1
                        H_GetPoi(1) = Tmp_Data_xyz
                        Lb_Color_Ctrl(InpStep, Tmp_Data_xyz(0).ctrl0, _
                                      .Lb_P0, .Lb_P1, Lb_P2)
                        Dsp_Fm_Data_HeNew(Tmp_Data_xyz, .Lb_P1, _
                                          .LB_P1_x, .LB_P1_y, .LB_P1_z, _
                                          MakeFormatPattern(XlsSettings.桁数))

                        'P1を線描
                        Me.H_ans.CadDbId = CadPartDrawing.CADRemoveAt(Me.Hcddoc, Me.H_ans.CadDbId) 'ちらつくので消して作図
                        ReDim PP(1)
                        PP(0) = H_GetPoi(0)(0)
                        PP(0).ctrl0 = 10
                        PP(1) = H_GetPoi(1)(0)
                        PP(1).ctrl0 = 10
                        ' A new group id is taken after the old preview is removed, so each step
                        ' draws its preview again from nothing.
                        H_ans.CadDbId = CAD部品.Ret_Grp_DB(Hcddoc)

                        CAD部品.L_Wrt_PP(Me.Hcddoc, H_ans.CadDbId, PP, LayNo)
                        InpStep += 1

                    Case 3
                        Lb_Color_Ctrl(InpStep, Tmp_Data_xyz(0).ctrl0, _
                                      .Lb_P0, .Lb_P1, .Lb_P2)

                        Dsp_Fm_Data_HeNew(Tmp_Data_xyz, .Lb_P2, _
                                          .LB_P2_x, .LB_P2_y, .LB_P2_z, _
                                          MakeFormatPattern(XlsSettings.桁数))
                        H_GetPoi(2) = Tmp_Data_xyz
                        InpStep += 1

                        ' PP grows to three entries and keeps the first two. When CadDbId is 0 a
                        ' new group is made and PP(0) and PP(1) are refilled from the stored
                        ' corners before drawing.
                        ReDim Preserve PP(2)
                        PP(2) = H_GetPoi(2)(0)
                        PP(2).ctrl0 = 10
                        If H_ans.CadDbId = 0 Then
                            H_ans.CadDbId = CAD部品.Ret_Grp_DB(Hcddoc)
                            PP(0) = H_GetPoi(0)(0)
                            PP(0).ctrl0 = 10
                            PP(1) = H_GetPoi(1)(0)
                            PP(1).ctrl0 = 10
                        End If
                        CAD部品.L_Wrt_PP(Me.Hcddoc, H_ans.CadDbId, PP, LayNo)

                        ' 計算値を表示する
                        H_ans.H_length(0) = cal_lng(Me.H_GetPoi(0)(0), _
                        Me.H_GetPoi(1)(0), False)
                        H_ans.H_length(1) = cal_lng(Me.H_GetPoi(1)(0), _
                        Me.H_GetPoi(2)(0), False)
                        H_ans.H_length(2) = cal_lng(Me.H_GetPoi(2)(0), _
                        Me.H_GetPoi(0)(0), False)
                        H_ans.Get_S = 0 '算定結果
                        H_ans.Get_H_Ans = 0 '面積
                        Me.Calc_ZArea.Text = Format$(H_ans.Get_H_Ans, MakeFormatPattern(XlsSettings.桁数))
                    ' Step 4 draws only when no preview is held, as after OK reset CadDbId to 0.
                    ' Unless H_PPP_Set returns -9, set 0 of H_Tmp_GetP becomes the triangle; each
                    ' corner is coloured as at steps 1-3 by its table state, then drawn and
                    ' measured. The step becomes 5, so later clicks are ignored until OK or
                    ' cancel.
                    Case 4
                        If H_ans.CadDbId = 0 Then
                            If H_PPP_Set(H_GetPoi, Tmp_Data_xyz, H_Tmp_GetP) <> -9 Then
                                '次の3つの同一点処理を行う ｐｐ = 1； PPP = 2
                                'tmp測点(最大３だか)の１度に同点点処理を行う。
                                H_ans.CadDbId = CAD部品.Ret_Grp_DB(Hcddoc)

                                H_GetPoi(0) = H_Tmp_GetP(0)(0)
                                Lb_Color_Ctrl(1, _
                                    Same_P_Wtbl_Chk(workTable, H_GetPoi(0)(0)).ctrl0, _
                                 .Lb_P0, .Lb_P1, Lb_P2)
                                Dsp_Fm_Data_HeNew(H_GetPoi(0), .Lb_P0, _
                                .LB_P0_x, .LB_P0_y, .LB_P0_z, _
                                MakeFormatPattern(XlsSettings.桁数))

                                H_GetPoi(1) = H_Tmp_GetP(0)(1)
                                Lb_Color_Ctrl(2, _
                                Same_P_Wtbl_Chk(workTable, H_GetPoi(1)(0)).ctrl0, _
                                .Lb_P0, .Lb_P1, Lb_P2)
                                Dsp_Fm_Data_HeNew(H_GetPoi(1), .Lb_P1, _
                                .LB_P1_x, .LB_P1_y, .LB_P1_z, _
                                MakeFormatPattern(XlsSettings.桁数))

                                H_GetPoi(2) = H_Tmp_GetP(0)(2)
                                Lb_Color_Ctrl(3, _
                                Same_P_Wtbl_Chk(workTable, H_GetPoi(2)(0)).ctrl0, _
                                .Lb_P0, .Lb_P1, Lb_P2)
                                Dsp_Fm_Data_HeNew(H_GetPoi(2), .Lb_P2, _
                                .LB_P2_x, .LB_P2_y, .LB_P2_z, _
                                MakeFormatPattern(XlsSettings.桁数))

                                ' PP already has three slots here, sized by OK or by step 3.
                                PP(0) = H_GetPoi(0)(0)
                                PP(0).ctrl0 = 10
                                PP(1) = H_GetPoi(1)(0)
                                PP(1).ctrl0 = 10
                                PP(2) = H_GetPoi(2)(0)
                                PP(2).ctrl0 = 10
                                CAD部品.L_Wrt_PP(Me.Hcddoc, H_ans.CadDbId, PP, LayNo)
                                InpStep += 1

                                H_ans.H_length(0) = cal_lng(Me.H_GetPoi(0)(0), _
                                        Me.H_GetPoi(1)(0), False)
                                H_ans.H_length(1) = cal_lng(Me.H_GetPoi(1)(0), _
                                        Me.H_GetPoi(2)(0), False)
                                H_ans.H_length(2) = cal_lng(Me.H_GetPoi(2)(0), _
                                        Me.H_GetPoi(0)(0), False)
                                H_ans.Get_S = 0 '算定結果
                                H_ans.Get_H_Ans = 0 '面積
                                Me.Calc_ZArea.Text = Format$(H_ans.Get_H_Ans, MakeFormatPattern(XlsSettings.桁数))
                            End If
                        End If
                End Select
            End With
        End If
        Exit Sub
' The JmpErrMsg text is shown when set; otherwise a generic message.
ErrSb:
        If JmpErrMsg.ErrMsg = "" Then
            Msg_Box(Me.Lb_Msg, "Error cad_get_LButtonDown(ﾍﾛﾝﾌｫｰﾑ新ｸﾘ)", 1)
        Else
            Msg_Box(Me.Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        End If
    End Sub

    ''' <summary>
    ''' CAD tool event; Invoke runs LButtonDown on the form's own thread and waits for it, so the
    ''' controls are touched from their owning thread.
    ''' </summary>
    Private Sub cad_get_LButtonDown(ByVal vw As zwDrawCAD.View, _
                                    ByVal DownPoint As zwDrawCAD.DPoint) _
                                    Handles cad_get.LButtonDown
        Me.Invoke(New Dele_LButtonDown(AddressOf LButtonDown), New Object() {vw, DownPoint})
    End Sub


    ''' <summary>
    ''' Cancel undoes the latest step. Steps 2-4 blank the label of the corner just taken, return
    ''' its number when it was new, and step back. Step 3 also removes the preview group, and step 4
    ''' removes the last two entities of the group. Step 1 does nothing.
    ''' </summary>
    Private Sub ﾍﾛﾝ_NG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        On Error GoTo err_sb
        Dim ret As Integer

        With Me
            Select Case InpStep
                Case 1

                Case 2
                    If NewFlg = 9 Then
                        NewFlg = -9
                        PtenNo -= 1
                    End If
                    .Lb_P0.Text = ""
                    .LB_P0_x.Text = "0.0000"
                    .LB_P0_y.Text = "0.0000"
                    .LB_P0_z.Text = "0.0000"
                    .Lb_P0.BackColor = Color.FromKnownColor(System.Drawing.KnownColor.Control)
                    InpStep -= 1
                Case 3
                    If NewFlg = 9 Then
                        NewFlg = -9
                        PtenNo -= 1
                    End If
                    .Lb_P1.Text = ""
                    .LB_P1_x.Text = "0.0000"
                    .LB_P1_y.Text = "0.0000"
                    .LB_P1_z.Text = "0.0000"

                    .Lb_P1.BackColor = Color.FromKnownColor( _
                                       System.Drawing.KnownColor.Control)
                    InpStep -= 1
                    '
                    Me.H_ans.CadDbId = CadPartDrawing.CADRemoveAt(Me.Hcddoc, Me.H_ans.CadDbId) 'ちらつくので消し作図
                    Me.Hcddoc.Redraw()

                Case 4
                    If NewFlg = 9 Then
                        NewFlg = -9
                        PtenNo -= 1
                    End If
                    .Lb_P2.Text = ""
                    .LB_P2_x.Text = "0.0000"
                    .LB_P2_y.Text = "0.0000"
                    .LB_P2_z.Text = "0.0000"
                    .Lb_P2.BackColor = Color.FromKnownColor( _
                                  System.Drawing.KnownColor.Control)
                    InpStep -= 1
                    ' Only when the group has entities: the tail entity and the one before it are
                    ' removed, leaving the group's earlier entities.
                    If Me.Hcddoc.GetGroupCount(Me.H_ans.CadDbId) > _
                    0 Then 'if 0 <
                        Me.TmpCadDb(1) = _
                         Me.Hcddoc.GetGroupTailPosition(Me.H_ans.CadDbId)
                        Me.TmpCadDb(0) = _
                        Me.Hcddoc.GetGroupPrevPosition(Me.H_ans.CadDbId, Me.TmpCadDb(1))
                        Me.Hcddoc.Activate()
                        Me.Hcddoc.RemoveAt(Me.TmpCadDb(1))
                        Me.Hcddoc.RemoveAt(Me.TmpCadDb(0))
                        Me.Hcddoc.Redraw()
                    End If

                ' Step 5 removes the preview first. When the first stored temporary corner has
                ' ctrl0 -9 or -100, H_Back_HGP tries to restore the previous corners; on 9 the
                ' preview id is cleared and the labels are shown again, and the step falls to 4
                ' either way. Otherwise set 1 becomes the triangle and is drawn and measured,
                ' staying at step 5.
                Case 5
                    Dim Lenketa As String
                    Lenketa = MakeFormatPattern(XlsSettings.桁数)
                    Me.H_ans.CadDbId = CadPartDrawing.CADRemoveAt(Me.Hcddoc, Me.H_ans.CadDbId)
                    Me.Hcddoc.Redraw()
                    Select Case H_Tmp_GetP(1)(0)(0).ctrl0
                        Case -9, -100
                            If NewFlg = 9 Then
                                NewFlg = -9
                                PtenNo -= 1
                            End If

                            ret = H_Back_HGP(H_GetPoi, workTable)
                            If ret = 9 Then
                                Me.H_ans.CadDbId = 0
                                Lb_Color_Ctrl(1, Same_P_Wtbl_Chk(workTable, H_GetPoi(0)(0)).ctrl0, _
                                     .Lb_P0, .Lb_P1, Lb_P2)
                                Dsp_Fm_Data_HeNew(H_GetPoi(0), .Lb_P0, _
                                    .LB_P0_x, .LB_P0_y, .LB_P0_z, _
                                    MakeFormatPattern(XlsSettings.桁数))

                                Lb_Color_Ctrl(2, Same_P_Wtbl_Chk(workTable, H_GetPoi(1)(0)).ctrl0, _
                                .Lb_P0, .Lb_P1, Lb_P2)
                                Dsp_Fm_Data_HeNew(H_GetPoi(1), .Lb_P1, _
                                    .LB_P1_x, .LB_P1_y, .LB_P1_z, _
                                    MakeFormatPattern(XlsSettings.桁数))

                                Lb_Color_Ctrl(3, Same_P_Wtbl_Chk(workTable, H_GetPoi(2)(0)).ctrl0, _
                                .Lb_P0, .Lb_P1, Lb_P2)
                                Dsp_Fm_Data_HeNew(H_GetPoi(2), .Lb_P2, _
                                    .LB_P2_x, .LB_P2_y, .LB_P2_z, _
                                    MakeFormatPattern(XlsSettings.桁数))
                            End If
                            InpStep -= 1
                        Case Else
                            ' Marking -100 makes the next cancel at step 5 take the step-back
                            ' branch instead of loading this set again.
                            H_Tmp_GetP(1)(0)(0).ctrl0 = -100
                            Me.H_ans.CadDbId = CAD部品.Ret_Grp_DB(Hcddoc)
                            H_GetPoi(0) = H_Tmp_GetP(1)(0)
                            H_GetPoi(1) = H_Tmp_GetP(1)(1)
                            H_GetPoi(2) = H_Tmp_GetP(1)(2)
                            '
                            Lb_Color_Ctrl(1, _
                                Same_P_Wtbl_Chk(workTable, H_GetPoi(0)(0)).ctrl0, _
                            .Lb_P0, .Lb_P1, Lb_P2)
                            Dsp_Fm_Data_HeNew(H_GetPoi(0), .Lb_P0, _
                                .LB_P0_x, .LB_P0_y, .LB_P0_z, _
                                MakeFormatPattern(XlsSettings.桁数))
                            Lb_Color_Ctrl(2, _
                                Same_P_Wtbl_Chk(workTable, H_GetPoi(1)(0)).ctrl0, _
                            .Lb_P0, .Lb_P1, Lb_P2)

                            Dsp_Fm_Data_HeNew(H_GetPoi(1), .Lb_P1, _
                                .LB_P1_x, .LB_P1_y, .LB_P1_z, _
                                MakeFormatPattern(XlsSettings.桁数))
                            Lb_Color_Ctrl(3, _
                                Same_P_Wtbl_Chk(workTable, H_GetPoi(2)(0)).ctrl0, _
                            .Lb_P0, .Lb_P1, Lb_P2)

                            Dsp_Fm_Data_HeNew(H_GetPoi(2), .Lb_P2, _
                            .LB_P2_x, .LB_P2_y, .LB_P2_z, _
                            MakeFormatPattern(XlsSettings.桁数))

                            PP(0) = H_GetPoi(0)(0)
                            PP(1) = H_GetPoi(1)(0)
                            PP(2) = H_GetPoi(2)(0)

                            PP(0).ctrl0 = 10
                            PP(1).ctrl0 = 10
                            PP(2).ctrl0 = 10

                            ' The active sheet is read again because the click's layer is not kept
                            ' between events.
                            CAD部品.L_Wrt_PP(Me.Hcddoc, H_ans.CadDbId, PP, Get_ActId(Me.Hxlapp))

                            ' 計算値を表示する
                            H_ans.H_length(0) = cal_lng(Me.H_GetPoi(0)(0), _
                            Me.H_GetPoi(1)(0), False)
                            H_ans.H_length(1) = cal_lng(Me.H_GetPoi(1)(0), _
                            Me.H_GetPoi(2)(0), False)
                            H_ans.H_length(2) = cal_lng(Me.H_GetPoi(2)(0), _
                            Me.H_GetPoi(0)(0), False)
                            H_ans.Get_S = 0 '算定結果
                            H_ans.Get_H_Ans = 0 '面積
                            Me.Calc_ZArea.Text = Format$(H_ans.Get_H_Ans, MakeFormatPattern(XlsSettings.桁数))
                    End Select
            End Select
        End With
        Exit Sub
err_sb:
        Msg_Box(Lb_Msg, "Error ﾍﾛﾝ_NG_Click(ﾍﾛﾝﾌｫｰﾑ新ｸﾘ)", 1)
    End Sub


    ''' <summary>
    ''' Needs a complete triangle (step 4 or 5). Copies the corners and the start-number text into
    ''' H_ans and rejects a triangle already in the table. It then draws the triangle through
    ''' CAD_GRP_Write_CLC, appends the row, advances the number and resets for the next triangle.
    ''' </summary>
    Private Sub ﾍﾛﾝ_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        'OK数は 4カウントで実行される
        If Me.InpStep < 4 Then
            Exit Sub
        End If
        On Error GoTo err_sb
        cad_get.RemoveAllPointMark() 'ﾎﾟｲﾝﾄﾏｰｸを全て消す
        H_ans.ID_Name = Me.Calc_Sten.Text
        H_ans.H_Sten(0) = Me.H_GetPoi(0)(0)
        H_ans.H_Sten(1) = Me.H_GetPoi(1)(0)
        H_ans.H_Sten(2) = Me.H_GetPoi(2)(0)


        'workTableに書く処理を行う
        If Same_PSet_Chk(Me.workTable, H_ans) = -9 Then
            Me.Activate()
            Msg_Box(Lb_Msg, "同一三角形があります。OK?", 0)
            Exit Sub
        Else
            NewFlg = -9
            ' The CAD scale is read before drawing.
            CAD_getdat(Me.Hcddoc, Me.Hcddoc.Application) 'ZWDRAWからの倍率をセット
            ReDim PP(2)
            PP(0) = H_GetPoi(0)(0)
            PP(1) = H_GetPoi(1)(0)
            PP(2) = H_GetPoi(2)(0)

            Me.H_ans.CadDbId = CadPartDrawing.CADRemoveAt(Me.Hcddoc, Me.H_ans.CadDbId) 'ちらつくので作図消し
            H_ans.CadDbId = CAD部品.Ret_Grp_DB(Hcddoc)

            CAD_GRP_Write_CLC(CAD_DB_NLC, workTable, PP, Me.Hcddoc, Get_ActId(Me.Hxlapp), H_ans.ID_Name, Z_Check, Int32.Parse(TBox_Keta.Text))

            set_propa(Hcddoc.Application)
            Me.Hcddoc.Redraw()

            ' ID is the row count before the append, so the first row gets 0 and each ID equals
            ' its row position.
            H_ans.ID = workTable.Rows.Count
            make_data(workTable, H_ans) 'workTableのSec 0 始まり ↓↓
            ' The next number is the last row's column 1 plus one: a last row numbered 7 leaves 8
            ' in the box.
            Me.Calc_Sten.Text = _
            Format$(Int32.Parse(workTable.Rows(workTable.Rows.Count - 1).ItemArray(1) + 1))
            ' CadDbId 0 with InpStep 4 makes the next click's Case 4 propose a triangle through
            ' H_PPP_Set. The group just written is no longer referenced here, so later CADRemoveAt
            ' calls leave it in the drawing.
            H_ans.CadDbId = 0
            Me.InpStep = 4
            ' Total area over all rows, formatted with the current digit setting.
            Dim ALL_Area As Double = Get_All_Area(workTable)
            Me.Calc_AllArea.Text = Format$(ALL_Area, MakeFormatPattern(XlsSettings.桁数))
        End If
        Exit Sub
err_sb:
        Msg_Box(Lb_Msg, "Error ﾍﾛﾝ_OK_Click(ﾍﾛﾝﾌｫｰﾑ新ｸﾘ)", 1)
    End Sub

    ''' <summary>
    ''' Stores the parsed digit count globally; text that does not parse shows a message and puts
    ''' back the previous value. Load's assignment of the text raises this event too.
    ''' </summary>
    Private Sub TBox_Keta_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBox_Keta.TextChanged
        On Error GoTo err_sb
        CadParameters.桁数 = Integer.Parse(TBox_Keta.Text)
        Me.OkButton.Select()
        Exit Sub
err_sb:
        Msg_Box(Me.Lb_Msg, "桁数の入力に誤りがあります。OK?", 0)
        TBox_Keta.Text = Format$(CadParameters.桁数)
    End Sub

    ''' <summary>
    ''' Remembers the clicked row for the context menu, then unselects it.
    ''' </summary>
    Private Sub Calc_DtGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Calc_DtGrid.Click
        On Error GoTo err_sb
        DBG_Slct_Row = Calc_DtGrid.CurrentRowIndex
        Calc_DtGrid.UnSelect(DBG_Slct_Row)
        Exit Sub
err_sb:
    End Sub

    ''' <summary>
    ''' Opens RowMoveDeleteForm in delete mode (flag -1) with the table, both documents and the
    ''' chosen row's number, after guarding against an empty table or a stale row. This form gives
    ''' up TopMost so the dialog can be in front, and Activated disposes the dialog when the focus
    ''' returns here.
    ''' </summary>
    Private Sub M_Sten_Del_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Sten_Del.Click
        On Error GoTo err_sb
        If Me.workTable.Rows.Count = 0 Then
            Exit Sub
        ElseIf DBG_Slct_Row + 1 > Me.workTable.Rows.Count Then
            Exit Sub
        End If

        Me.TopMost = False
        H_Row_Ope = New RowMoveDeleteForm
        With H_Row_Ope
            .Del_Mov_WkTbl = Me.workTable
            .DM_cddoc = Me.Hcddoc
            .DM_xlapp = Me.Hxlapp

            .Del_Mov_Flg = -1
            .Act_StenNo.Text = Format$(Int32.Parse(workTable.Rows(DBG_Slct_Row).ItemArray(1)))
            .Lb_ActTex.Text = "を削除します。"
            .Lb_RcvTex.Visible = False
            .Rcv_StenNo.Visible = False
            .H_Form = Nothing
            .HNew_Form = Nothing
            .HNewC_Form = Me
            .Visible = True
        End With
        Calc_DtGrid.Refresh()
        Exit Sub
err_sb:
        Msg_Box(Me.Lb_Msg, "Error M_Sten_Del_Click(ﾍﾛﾝﾌｫｰﾑ新ｸﾘ)", 1)
    End Sub

    ''' <summary>
    ''' Move mode (flag 3): same setup as delete, with the destination number defaulting to the last
    ''' row's number.
    ''' </summary>
    Private Sub M_Sten_Mov_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Sten_Mov.Click
        On Error GoTo err_sb
        If Me.workTable.Rows.Count = 0 Then Exit Sub
        If DBG_Slct_Row + 1 > Me.workTable.Rows.Count Then Exit Sub
        Me.TopMost = False
        H_Row_Ope = New RowMoveDeleteForm
        With H_Row_Ope
            .Del_Mov_WkTbl = Me.workTable
            .DM_cddoc = Me.Hcddoc
            .DM_xlapp = Me.Hxlapp

            .Del_Mov_Flg = 3
            .Act_StenNo.Text = Format$(Int32.Parse(workTable.Rows(DBG_Slct_Row).ItemArray(1)))
            .Rcv_StenNo.Text = Format$(Int32.Parse(workTable.Rows(workTable.Rows.Count - 1).ItemArray(1)))
            .Lb_ActTex.Text = "を"
            .Lb_RcvTex.Visible = True
            .Lb_RcvTex.Text = "に移動します。"
            .Rcv_StenNo.Visible = True
            .H_Form = Nothing
            .HNew_Form = Nothing
            .HNewC_Form = Me
            .Visible = True
        End With
        Me.Calc_DtGrid.Refresh()
        Exit Sub
err_sb:
        Msg_Box(Me.Lb_Msg, "Error M_Sten_Mov_Click（ﾍﾛﾝﾌｫｰﾑ新ｸﾘ)", 1)
    End Sub

    ''' <summary>
    ''' OK, cancel and the grid stay locked until Enter is pressed in the box.
    ''' </summary>
    Private Sub M_Stn_Bgn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Stn_Bgn.Click
        Calc_Sten.Enabled = True
        OkButton.Enabled = False
        CancelButton.Enabled = False
        Calc_DtGrid.Enabled = False
        ' While the entry is open the box shows the start, the first row's number.
        If workTable.Rows.Count > 0 Then Calc_Sten.Text = CStr(workTable.Rows(0).ItemArray(1))
        Calc_Sten.Select()
    End Sub

    ''' <summary>
    ''' Only Enter is handled; other keys pass through. With an empty table Enter just unlocks the
    ''' controls. Text that does not parse jumps to err_sb, sets the flag to -9 and skips the
    ''' unlock.
    ''' </summary>
    Private Sub Calc_Sten_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Calc_Sten.KeyPress
        'ﾃｷｽﾄﾎﾞｯｸｽの言語を「日本語」にする。
        '→ IME:にチェックを入れるとかな入力が可能。
        'ﾃｷｽﾄﾎﾞｯｸｽ内に最大文字制限が効かないバグがある。
        'ﾃｷｽﾄﾎﾞｯｸｽの言語を数字に限定したい場合は、IME:にチェックを外してIme:OFFに只してください。

        On Error GoTo err_sb
        If e.KeyChar = vbCr Then
            e.Handled = True
            Keta_NG_Flg = 9
            Dim idx As Integer = Me.workTable.Rows.Count
            If workTable.Rows.Count > 0 Then
                Dim tmpInt As Integer = Integer.Parse(workTable.Rows(0).ItemArray(1))
                ' Only a changed start number redraws. The CAD entries are removed, then the
                ' table is renumbered from the new start and redrawn. The next number is start
                ' plus row count: start 10 with 3 rows gives 13. An unchanged start puts the next
                ' number back in the box.
                If tmpInt <> Integer.Parse(Me.Calc_Sten.Text) Then
                    CAD_WrkTbl_Del(Me.Hcddoc, CAD_DB_NLC)
                    Dim H_Ansint As New H_Anser
                    ' The first row is copied into a temporary H_Anser, renamed with the new start
                    ' and passed to Mk_Dt_WithIdx with 0 and 5; the table is then drawn again and
                    ' the temporary object is disposed.
                    Get_Row_Data(workTable.Rows(0), H_Ansint)
                    H_Ansint.ID_Name = Calc_Sten.Text
                    Mk_Dt_WithIdx(workTable, H_Ansint, 0, 5)
                    GetTbl_CAD_Wrt(Me.workTable, Me.Hcddoc, Get_ActId(Me.Hxlapp), Me.Z_Check, Int32.Parse(TBox_Keta.Text), CAD_DB_NLC)
                    Me.Calc_Sten.Text = CStr(Integer.Parse(Calc_Sten.Text) + Me.workTable.Rows.Count)
                    H_Ansint.Dispose()
                Else
                    Me.Calc_Sten.Text = Format$(Int32.Parse(workTable.Rows(workTable.Rows.Count - 1).ItemArray(1) + 1))
                End If
            End If
            GoTo L1
        End If
        Exit Sub
err_sb:
        Msg_Box(Me.Lb_Msg, "開始測点の入力に誤りがあります。OK?", 0)
        Keta_NG_Flg = -9

' L1 is also reached after the error message, but the unlock below is skipped when the flag is -9.
L1:
        '================ NOの場合 =================================
        If Keta_NG_Flg <> -9 Then
            Calc_Sten.Enabled = False
            OkButton.Enabled = True
            CancelButton.Enabled = True
            Calc_DtGrid.Enabled = True
            Calc_AllArea.Select()

        End If


    End Sub

    ''' <summary>
    ''' Ignored while xlHld is -100. If any application or document flag is -9, the CAD connection
    ''' is torn down and the main form is shown again. Otherwise any row dialog is disposed, the
    ''' form stays on top, the tool is connected if needed and the window with this caption is
    ''' brought to the foreground.
    ''' </summary>
    Private Sub ﾍﾛﾝﾌｫｰﾑ新ｸﾘ_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If runapp.xlHld = -100 Then Exit Sub
        If runapp.cdapp = -9 Or runapp.cddoc = -9 Or _
           runapp.xldoc = -9 Or runapp.xlapp = -9 Then
            If Me.CAD_Con_Flg = True Then
                Me.H_ans.CadDbId = CadPartDrawing.CADRemoveAt(Me.Hcddoc, H_ans.CadDbId)
                Me.cad_get.RemoveAllPointMark() 'ﾎﾟｲﾝﾄﾏｰｸを全て消す
                Me.CAD_Con_Flg = False '***** Default *****
                Me.cad_get.DisConnect()
                Me.cad_get = Nothing
            End If
            If H_Row_Ope Is Nothing Then
            Else

                Me.H_Row_Ope.Dispose()
                Me.H_Row_Ope = Nothing

            End If
            Me.M_form.Visible = True
            Me.M_form.Activate()
            Exit Sub
        Else '2メニュー変更で使用するtrue も２メニューから戻ってきて使う
            If H_Row_Ope Is Nothing Then
            Else
                Me.H_Row_Ope.Dispose()
                Me.H_Row_Ope = Nothing
            End If
            Dim hwnd As Long
            Dim Ret As Long
            With Me
                If Not .TopMost Then .TopMost = True
                If Me.CAD_Con_Flg = False Then
                    Me.CAD_Con_Flg = .cad_get.Connect()
                End If
            End With
            ' FindWindow matches by exact caption, so this text must equal the form's title.
            hwnd = FindWindow(vbNullString, "新点からヘロン面積計算(ｸﾘｯｸ)")
            Ret = SetForegroundWindow(hwnd)
        End If
    End Sub

    ''' <summary>
    ''' Runs only while connected. It passes the view and the title to DisConnect on the form
    ''' thread, then clears the flag.
    ''' </summary>
    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect
        If Me.CAD_Con_Flg = False Then Exit Sub
        Me.Invoke(New Dele_DisConnect(AddressOf DisConnect), New Object() {vw, Me.Text})
        Me.CAD_Con_Flg = False
    End Sub

    ''' <summary>
    ''' Reads the CAD scale on each connect; when Local_Chk reports a local plane scale, it is shown
    ''' for confirmation.
    ''' </summary>
    Private Sub cad_get_Connect(ByVal vw As zwDrawCAD.View) Handles cad_get.Connect
        Dim lp_dbl As Double
        CAD_getdat(Me.Hcddoc, Me.Hcddoc.Application)
        If Local_Chk(lp_dbl) = True Then
            Msg_Box(Me.Lb_Msg, "ﾛｰｶﾙ平面倍率 : " & Format$(lp_dbl, MakeFormatPattern(XlsSettings.桁数)) & " で計算をします。" _
                    & vbCrLf & vbCrLf & "OK?", 0)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the grid's stored margins as the form is resized. Errors are ignored, which covers a
    ''' resize before Load has created G_Size_Ctl.
    ''' </summary>
    Private Sub ﾍﾛﾝﾌｫｰﾑ新ｸﾘ_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        On Error GoTo err_sb
        Calc_DtGrid.Width = Me.Width - G_Size_Ctl.XValues(0) - G_Size_Ctl.XValues(1)
        Calc_DtGrid.Height = Me.Height - G_Size_Ctl.YValues(0) - G_Size_Ctl.YValues(1)
        Exit Sub
err_sb:
    End Sub

    ''' <summary>
    ''' For message &amp;HA3 the default processing runs first, then this window drops TopMost and
    ''' its handle, found by title, is passed to CloseWindow; other messages get default processing
    ''' only.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case &HA3
                MyBase.WndProc(m)

                Dim hwnd As Long

                Dim strTemp As String

                strTemp = Me.Text

                hwnd = FindWindow(vbNullString, strTemp)
                Me.TopMost = False
                CloseWindow(hwnd)
            Case Else
                MyBase.WndProc(m) ' その他の必要な処理
        End Select
    End Sub

    Private Sub Ctl_Box_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Closing runs the same discard path as the menu, so with rows present the
        ' confirmation overlay appears first and the close waits for it.
        Dim Asked As Boolean = (Me.F_End_Flg = 9)
        Me.Menu_Calc_End_Click(Nothing, Nothing)
        If Not Asked AndAlso Me.F_End_Flg = 9 Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Ignored while xlHld is -100 or a timer message is active. Otherwise it hides the label; a
    ''' pending discard is confirmed by setting -100 and re-entering the end handler, and any other
    ''' message goes to Keta_Ope.
    ''' </summary>
    Friend Sub Lb_Msg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        If runapp.xlHld = -100 Then Exit Sub
        If Public_Timer_Msg.Msg <> "" Then Exit Sub

        Me.Lb_Msg.Visible = False
        If Me.F_End_Flg = 9 Then
            Me.F_End_Flg = -100
            Menu_Calc_End_Click(Nothing, Nothing)
        Else
            Keta_Ope()
        End If

    End Sub
    ''' <summary>
    ''' A right click cancels a pending discard: the menus are enabled again and the close flag goes
    ''' back to -9.
    ''' </summary>
    Private Sub Lb_Msg_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Lb_Msg.MouseDown
        If e.Button = MouseButtons.Right Then

            Me.Lb_Msg.Visible = False

            Menu_Calc_End.Enabled = True
            Menu_Calc_Get.Enabled = True
            Menu_Sten.Enabled = True
            Me.F_End_Flg = -9
            Keta_Ope()
        End If

    End Sub

    ''' <summary>
    ''' After a start-number error is dismissed, the box is enabled again and gets the focus.
    ''' </summary>
    Private Sub Keta_Ope()
        If Keta_NG_Flg = -9 Then
            Calc_Sten.Enabled = True
            Calc_Sten.Select()

        End If

    End Sub

End Class
