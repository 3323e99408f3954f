' Runs a dialog that builds a table of triangles from points picked in a zwDrawCAD drawing and
' typed side lengths, draws each stage in the CAD document, and hands the table to Excel from the
' result menu. A CAD click arrives on cad_get's event, is passed to the UI thread and stored in
' H_GetPoi. The two length boxes then ask Calc_3_With_2L for candidate third points, and Dir_Jg
' picks one. OK turns the three points into a workTable row and a CAD group. InpStep is the shared
' stage that the click, length, cancel and OK handlers read and set; PtenNo hands out numbers for
' new points, and F_End_Flg steers the two-stage exit. Most handlers send errors to a message in
' Lb_Msg, and while that label is visible CAD clicks are ignored.
Option Strict Off
Option Explicit On

Imports zwDrawCAD
Imports System.Data
Imports IxleVan.API関係
Imports IxleVan.関数
Imports IxleVan.初期設定
Imports IxleVan.DAO関係
Imports IxleVan.CAD部品
Imports IxleVan.HeronFormParts

Public Class HeronNewPointForm
    Inherits CommonForm

#Region "変数宣言"
#Region "メインフォーム"
    Friend M_form As fm_main
#End Region
#Region "Excel"
    Friend Hxlapp As Excel.Application
#End Region
#Region "AutoCAD"
    Friend Hcddoc As zwDrawCAD.Document
    Friend WithEvents cad_get As zwDrawCAD.Tool
    Friend chgxldata As 初期設定.spacsv
#End Region
#Region "ヘロンデータ入力取得"
    ''' <summary>
    ''' Input stage: 1 waits for the first point, 2 for the second point and lengths, 3 means a
    ''' third point has been computed, and 4 means cancel has switched to the other candidate. OK
    ''' needs 3 or 4, and clicks are ignored above 4.
    ''' </summary>
    Friend InpStep As Integer
    ''' <summary>
    ''' Jagged point store: slots 0 and 1 hold one picked point each, and slot 2 holds two candidate
    ''' third points. The r member of slots 0 and 1 carries the typed side length.
    ''' </summary>
    Friend H_GetPoi()() As 初期設定.Point3D
    'Z軸を計算に含める時はtrue 含めないときはfalse
    Friend Z_Check As Boolean = False
    ''' <summary>
    ''' Grid row last clicked; the move and delete menus act on it and do nothing when it lies past
    ''' the last row.
    ''' </summary>
    Friend DBG_Slct_Row As Integer
#End Region
#Region "DataGrid関連"
    Friend CTextMenu As Windows.Forms.ContextMenu
    Friend CTxtMn_Clone() As Windows.Forms.MenuItem
#End Region
#Region "data set、data　table定義"
    Friend WithEvents workTable As System.Data.DataTable
    Friend dsp_Data As System.Data.DataSet
#End Region
#Region "HeronFormParts.bas"
    ''' <summary>
    ''' Triangle being built. CadDbId is the temporary CAD group drawn during input; it is checked
    ''' against 0 before a new group is made and is removed before each redraw.
    ''' </summary>
    Friend H_ans As HeronFormParts.H_Anser
    ''' <summary>
    ''' Points sent to L_Wrt_PP: two while only the picked points are drawn, three once a third
    ''' point exists. The drawn copies get ctrl0 = 10.
    ''' </summary>
    Friend PP() As 初期設定.Point3D
#End Region
#Region "ﾍﾛﾝﾌｫｰﾑ本線"
    Friend TmpCadDb(1) As Integer
#End Region
#Region "ﾍﾛﾝ_OK_Clickより"
    ''' <summary>
    ''' Exit state: -9 in normal use, 9 while the discard prompt waits for an answer, and -100 once
    ''' ending is confirmed or forced.
    ''' </summary>
    Friend F_End_Flg As Integer
    ''' <summary>
    ''' True while cad_get is connected; Activated uses it to avoid connecting twice, and the
    ''' disconnect handler uses it to act only once.
    ''' </summary>
    Friend CAD_Con_Flg As Boolean = False
#End Region
#Region "Form Size Ctrl"
    Friend G_Size_Ctl As Grd_Size
#End Region
#Region "点番号"
    ''' <summary>
    ''' Next number for a new point. A length entry reserves it, and cancel gives it back when it
    ''' drops that point.
    ''' </summary>
    Friend PtenNo As Integer
#End Region
#Region "行移動削除"
    ''' <summary>
    ''' Row move/delete dialog opened from the grid menu; the next Activated disposes it.
    ''' </summary>
    Friend H_Row_Ope As RowMoveDeleteForm
#End Region
#Region "図面线物DB保存"
    ''' <summary>
    ''' Ids of the table's drawn CAD objects, shared by CAD_GRP_Write_CLC, CAD_WrkTbl_Del and
    ''' GetTbl_CAD_Wrt, so renumbering can delete and redraw them.
    ''' </summary>
    Friend CAD_DB_NLC(2) As Integer
#End Region
    ''' <summary>
    ''' Index into H_GetPoi(2) of the candidate used as third point; Dir_Jg sets it and cancel at
    ''' step 3 flips it.
    ''' </summary>
    Private UseIdx As Integer
    ''' <summary>
    ''' Set to -9 after a bad start-station entry, so that dismissing the message makes Keta_Ope
    ''' reopen the box; 9 after an accepted entry.
    ''' </summary>
    Friend Keta_NG_Flg As Integer

    ''' <summary>
    ''' Per picked point: the point's ctrl0 after the click, then 9 once PtenNo has been advanced
    ''' for it. A -9 here means a number still has to be reserved.
    ''' </summary>
    Private NewPFlg(1) As Integer
    ''' <summary>
    ''' Last flag string given to Enable_Ctrl, kept so Enter in TBox_Keta can restore the same
    ''' state.
    ''' </summary>
    Private Key_EnableCtrl As String


#End Region

#Region "Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

#End Region
#Region "Macro"

    ''' <summary>
    ''' Prepares everything the first CAD click relies on: the H_GetPoi shape (one, one and two
    ''' points), the empty table bound to the grid, and the grid's context menu. Only the digits box
    ''' starts enabled.
    ''' </summary>
    Private Sub ﾍﾛﾝﾌｫｰﾑ新点_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0

        With Me
            .Calc_Sten.Text = "1"
            .InpStep = 1
            .PtenNo = 1
            .ZLabel.Visible = False
            .LB_P0_z.Visible = False
            .LB_P1_z.Visible = False
            .Lb_Msg.Visible = False
            .TBox_Keta.Text = Format(CadParameters.桁数)

            .F_End_Flg = -9
            ReDim H_GetPoi(2)
            .H_GetPoi(0) = New 初期設定.Point3D(0) {}
            .H_GetPoi(1) = New 初期設定.Point3D(0) {}
            .H_GetPoi(2) = New 初期設定.Point3D(1) {}
        End With

        H_Form_Clear()

        H_ans = New H_Anser
        H_ans.ID = 0
#Region "計算データ　ｸﾗｽ宣言部"

        workTable = New System.Data.DataTable("H_Table")
        make_table(workTable)
#End Region
#Region "DataGrid Setting"
        dsp_Data = New DataSet
        Gri_Pro_Set(Calc_DtGrid, dsp_Data, workTable)
#End Region
#Region " メニュー初期設定"
        CTextMenu = New Windows.Forms.ContextMenu
        ReDim CTxtMn_Clone(1)
        CTxtMn_Clone(0) = New Windows.Forms.MenuItem
        CTxtMn_Clone(1) = New Windows.Forms.MenuItem

        ' The clones replace the MenuItems just created; CloneMenu copies Click handlers, so the
        ' grid's right-click menu runs the same handlers as M_Sten_Mov and M_Sten_Del.
        CTxtMn_Clone(0) = M_Sten_Mov.CloneMenu
        CTxtMn_Clone(1) = M_Sten_Del.CloneMenu

        CTxtMn_Clone(0).Text = "測点移動"
        CTxtMn_Clone(1).Text = "測点削除"
        CTextMenu.MenuItems.Add(CTxtMn_Clone(0))
        CTextMenu.MenuItems.Add(CTxtMn_Clone(1))
        Calc_DtGrid.ContextMenu = CTextMenu

        DBG_Slct_Row = 0
#End Region
#Region "Form Size Ctrl Setting"
        ' Stores the grid's left/top offset and its right/bottom margin for SizeChanged; e.g. a
        ' 600-wide form with the grid at x 10 and 560 wide keeps a right margin of 30.
        G_Size_Ctl = New Grd_Size
        G_Size_Ctl.XValues(0) = Calc_DtGrid.Location.X
        G_Size_Ctl.YValues(0) = Calc_DtGrid.Location.Y
        G_Size_Ctl.XValues(1) = Me.Width - Calc_DtGrid.Location.X - Calc_DtGrid.Width
        G_Size_Ctl.YValues(1) = Me.Height - Calc_DtGrid.Location.Y - Calc_DtGrid.Height
#End Region
        Key_EnableCtrl = "0,0,0,1"
        Enable_Ctrl(Key_EnableCtrl)
        Fm_Color_Ctl(Me)
        Exit Sub
L0:
        Msg_Box(Me.Lb_Msg, "Error ﾍﾛﾝﾌｫｰﾑ新点_Load", 1)
    End Sub
    ''' <summary>
    ''' Releases the form's objects, clears point marks and disconnects the CAD tool. Both the
    ''' normal path and the error path fall through to L1, so the main form is shown again either
    ''' way.
    ''' </summary>
    Private Sub End_Ope()
        On Error GoTo L0

        CTextMenu.Dispose()
        workTable.Dispose()
        dsp_Data.Dispose()
        CTxtMn_Clone(0).Dispose()
        CTxtMn_Clone(1).Dispose()
        H_ans.Dispose()
        G_Size_Ctl.Dispose()

        CTextMenu = Nothing
        workTable = Nothing
        dsp_Data = Nothing
        CTxtMn_Clone(0) = Nothing
        CTxtMn_Clone(1) = Nothing
        H_ans = Nothing
        G_Size_Ctl = Nothing

        cad_get.RemoveAllPointMark()
        CAD_Con_Flg = False
        Call cad_get.DisConnect()
        GoTo L1
L0:
        Msg_Box(Me.Lb_Msg, "Error End_Ope(HeronNewPointForm)", 1)
L1:
        M_form.Visible = True
        M_form.Activate()
    End Sub
    ''' <summary>
    ''' With rows present and F_End_Flg at -9, the first call only shows the confirmation, locks the
    ''' menus and returns with F_End_Flg 9. A click on the message then sets -100 and calls this
    ''' again, while a right-click restores -9. Otherwise it removes the temporary group, writes
    ''' through DMY_Write and ends.
    ''' </summary>
    Private Sub Menu_Calc_End_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Calc_End.Click
        On Error GoTo L0
        If F_End_Flg = -9 Then
            If workTable.Rows.Count <> 0 Then
                Msg_Box(Me.Lb_Msg, "計算ﾃﾞｰﾀを破棄終了します。OK?" & vbCrLf & "（破棄終了しても作図ﾃﾞｰﾀは残ります。）" & vbCrLf & vbCrLf & "ｷｬﾝｾﾙは右ｸﾘｯｸ", 0)
                Menu_Calc_End.Enabled = False
                Menu_Calc_Get.Enabled = False
                Menu_Sten.Enabled = False

                F_End_Flg = 9
                Exit Sub
            End If
        End If
        H_ans.CadDbId = CADRemoveAt(Hcddoc, H_ans.CadDbId)
        Call Hold_Ctrl(200)
        DMY_Write(Hxlapp, M_form)
        End_Ope()
        Exit Sub
L0:
        Msg_Box(Me.Lb_Msg, "Error Menu_Calc_End_Click", 1)
    End Sub
    ''' <summary>
    ''' Sends the table to Excel and ends the form. An empty table does nothing, and a -9 from
    ''' XLS_idx_add shows JmpErrMsg's text and leaves the form open. M_form.IntStep is -100 during
    ''' the export and 100 after it.
    ''' </summary>
    Private Sub Menu_Calc_Get_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Calc_Get.Click
        On Error GoTo L0
        If Me.workTable.Rows.Count = 0 Then Exit Sub

        H_ans.CadDbId = CADRemoveAt(Hcddoc, H_ans.CadDbId)
        Call Hold_Ctrl(200)
        M_form.IntStep = -100
        Out_Xls_Sheet(Hxlapp, Me.workTable)

        ' Routes the shared timer message to this form's Lb_Msg and gives XLS_idx_add delegates
        ' that call back into this form.
        Public_Timer_Msg.Label = Me.Lb_Msg
        DeleTimerON = New Dele_Timer_ON(AddressOf Me.Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Me.Idx_Make_Timer_OFF)

        If XLS_idx_add(DeleTimerON, DeleTimerOFF, Hxlapp) = -9 Then GoTo L0

        M_form.IntStep = 100
        F_End_Flg = -100
        End_Ope()
        Exit Sub

L0:
        Msg_Box(Me.Lb_Msg, "Error Menu_Calc_Get_Click(HeronNewPointForm)" & JmpErrMsg.ErrMsg, 1)

    End Sub
    ''' <summary>
    ''' Resets both point panels and both lengths, and sets NewPFlg to -9 until a click sets it from
    ''' the picked point.
    ''' </summary>
    Private Sub H_Form_Clear()
        On Error GoTo L0
        With Me
            .LB_P0_x.Text = "0.0000"
            .LB_P0_y.Text = "0.0000"
            .LB_P0_z.Text = "0.0000"
            .LB_P1_x.Text = "0.0000"
            .LB_P1_y.Text = "0.0000"
            .LB_P1_z.Text = "0.0000"
            .Lb_P0.Text = ""
            .Lb_P1.Text = ""
            .Tb_辺長0.Text = "0"
            .Tb_辺長1.Text = "0"
            .NewPFlg(0) = -9
            .NewPFlg(1) = -9
            .Lb_P0.BackColor = Color.FromKnownColor(KnownColor.Control)
            .Lb_P1.BackColor = Color.FromKnownColor(KnownColor.Control)
        End With
        Exit Sub

L0:
        Msg_Box(Me.Lb_Msg, "Error H_Form_Clear(HeronNewPointForm)", 1)
    End Sub
    ''' <summary>
    ''' Same reset as H_Form_Clear but for the second point only; used when input drops back to step
    ''' 2.
    ''' </summary>
    Private Sub P1_Clear()
        With Me
            .Lb_P1.Text = ""
            .Tb_辺長1.Text = "0"
            .LB_P1_x.Text = "0.0000"
            .LB_P1_y.Text = "0.0000"
            .LB_P1_z.Text = "0.0000"
            .NewPFlg(1) = -9

            .Lb_P1.BackColor = Color.FromKnownColor(KnownColor.Control)
        End With

    End Sub

#Region "CAD ﾎﾟｲﾝﾄｸﾘｯｸ"

#End Region

    ''' <summary>
    ''' Handles one picked point on the UI thread. It refuses the click while a message is showing
    ''' or CheckLineState returns -9, snaps the click, marks it and reads the point's data for the
    ''' active Excel row. At step 1 or 2 it stores the point as the first or second point. InpStep
    ''' is not advanced here; the length boxes advance it.
    ''' </summary>
    Private Sub LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As DPoint)
        On Error GoTo L0
        If InpStep > 4 Then Exit Sub

        Public_Timer_Msg.Label = Me.Lb_Msg
        DeleTimerON = New Dele_Timer_ON(AddressOf Me.Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Me.Idx_Make_Timer_OFF)
        If CheckLineState(DeleTimerON, DeleTimerOFF, Hxlapp) = -9 Then
            Msg_Box(Me.Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            Exit Sub
        End If

        If Lb_Msg.Visible Then Exit Sub

        cad_get.RemoveAllPointMark()
        ReDim Tmp_Data_xyz(0)
        ' When Snapping returns False the click is ignored and nothing is marked.
        If vw.Document.Snap.Snapping(DownPoint, vw) Then

            'point Draw
            cad_get.AddPointMark(ZwPointMarkType.ZwPoint, DownPoint, Hcddoc)

            Dim Act_Rc_ID As Integer = Get_ActId(Hxlapp)
            chgxldata = cdget_xldat(DownPoint, Act_Rc_ID)
            With Me
                Tmp_Data_xyz(0) = ToPoint3D(chgxldata)

                If Same_P_Chk(.H_GetPoi, Tmp_Data_xyz, .InpStep) = -9 Then
                    Msg_Box(.Lb_Msg, "1点目と同じ点は選べません。OK?", 0)
                    Exit Sub
                End If
                ' Same_P_Wtbl_Chk may return a different point for the table; a ctrl0 of -9
                ' afterwards marks a point that takes the next number from PtenNo.
                Tmp_Data_xyz(0) = Same_P_Wtbl_Chk(.workTable, Tmp_Data_xyz(0))

                If Tmp_Data_xyz(0).ctrl0 = -9 Then Tmp_Data_xyz(0).sten = Format(PtenNo)
                Select Case .InpStep
                    Case 1
                        ' A new first point discards the earlier panels and all three slots of
                        ' H_GetPoi.
                        Call H_Form_Clear()
                        H_GP_Clear(H_GetPoi, "0,1,2")

                        Call Lb_Color_Ctrl(.InpStep, Tmp_Data_xyz(0).ctrl0, .Lb_P0, .Lb_P1, Nothing)
                        .NewPFlg(0) = Tmp_Data_xyz(0).ctrl0

                        .H_GetPoi(0) = Tmp_Data_xyz
                        Dsp_Fm_Data_HeNew(Tmp_Data_xyz, .Lb_P0, .LB_P0_x, .LB_P0_y, .LB_P0_z, MakeFormatPattern(XlsSettings.桁数))
                        Key_EnableCtrl = "0,1,0,0"
                        Call Enable_Ctrl(Key_EnableCtrl)
                        .Tb_辺長0.Select()
                        .Tb_辺長0.SelectAll()
                    Case 2
                        Call Lb_Color_Ctrl(.InpStep, Tmp_Data_xyz(0).ctrl0, .Lb_P0, .Lb_P1, Nothing)
                        .NewPFlg(1) = Tmp_Data_xyz(0).ctrl0


                        .H_GetPoi(1) = Tmp_Data_xyz
                        Dsp_Fm_Data_HeNew(Tmp_Data_xyz, .Lb_P1, .LB_P1_x, .LB_P1_y, .LB_P1_z, MakeFormatPattern(XlsSettings.桁数))
                        ' The two picked points replace any earlier temporary group, so the first
                        ' side is visible before the second length is typed.
                        .H_ans.CadDbId = CADRemoveAt(Hcddoc, .H_ans.CadDbId)
                        ReDim PP(1)
                        PP(0) = .H_GetPoi(0)(0)
                        PP(0).ctrl0 = 10
                        PP(1) = .H_GetPoi(1)(0)
                        PP(1).ctrl0 = 10

                        .H_ans.CadDbId = Ret_Grp_DB(Hcddoc)

                        Call L_Wrt_PP(Hcddoc, .H_ans.CadDbId, PP, Act_Rc_ID)
                        Key_EnableCtrl = "0,0,1,0"
                        Call Enable_Ctrl(Key_EnableCtrl)
                        .Tb_辺長1.Select()
                        .Tb_辺長1.SelectAll()
                End Select
            End With

            Form_Activate_Timer("新点からヘロン面積計算", ActTime)
        End If

        Exit Sub
L0:

        Msg_Box(Me.Lb_Msg, "Error cad_get_LButtonDown(HeronNewPointForm)", 1)
    End Sub
    ''' <summary>
    ''' Invoke runs LButtonDown on the form's UI thread, where its control updates belong.
    ''' </summary>
    Private Sub cad_get_LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As DPoint) Handles cad_get.LButtonDown
        Call Invoke(New Dele_LButtonDown(AddressOf LButtonDown), vw, DownPoint)
    End Sub
    ''' <summary>
    ''' Steps back one stage by InpStep. At 1 it clears the panels. At 2 it removes the drawing,
    ''' clears the panels and slot 0, gives back the first point's number if that point was new, and
    ''' returns to 1. At 3 it redraws with the other candidate and moves to 4. At 4 it drops the
    ''' second point and its new number and returns to 2.
    ''' </summary>
    Private Sub ﾍﾛﾝ_NG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        On Error GoTo L0
        cad_get.RemoveAllPointMark()

        With Me
            Select Case .InpStep
                Case 1
                    Call H_Form_Clear()
                    Key_EnableCtrl = "0,0,0,1"
                    Call Enable_Ctrl(Key_EnableCtrl)
                Case 2
                    .H_ans.CadDbId = CADRemoveAt(Hcddoc, .H_ans.CadDbId)

                    CObj(Hcddoc).Redraw()
                    If .H_GetPoi(0)(0).ctrl0 = -9 Then .PtenNo = .PtenNo - 1
                    Call H_Form_Clear()
                    Call H_GP_Clear(H_GetPoi, "0")
                    Key_EnableCtrl = "0,0,0,1"
                    Call Enable_Ctrl(Key_EnableCtrl)

                    .InpStep = .InpStep - 1
                Case 3
                    .H_ans.CadDbId = CADRemoveAt(Hcddoc, .H_ans.CadDbId)
                    Dim tmp_Ug As Integer
                    ' Toggles between candidates 0 and 1; e.g. with UseIdx 1, cancel draws
                    ' candidate 0.
                    If .UseIdx = 0 Then
                        .UseIdx = 1
                    Else
                        .UseIdx = 0
                    End If
                    .PP(2) = .H_GetPoi(2)(.UseIdx)
                    .PP(2).ctrl0 = 10

                    ' When CADRemoveAt leaves no group id, a fresh group is made and the two
                    ' picked points are put back into PP before drawing.
                    If .H_ans.CadDbId = 0 Then
                        .H_ans.CadDbId = Ret_Grp_DB(Hcddoc)

                        .PP(0) = .H_GetPoi(0)(0)
                        .PP(0).ctrl0 = 10
                        .PP(1) = .H_GetPoi(1)(0)
                        .PP(1).ctrl0 = 10
                    End If

                    tmp_Ug = Get_ActId(.Hxlapp)

                    Call L_Wrt_PP(.Hcddoc, .H_ans.CadDbId, .PP, tmp_Ug)

                    CObj(Hcddoc).Redraw()

                    Key_EnableCtrl = "1,1,1,1"
                    Call Enable_Ctrl(Key_EnableCtrl)


                    .InpStep = .InpStep + 1
                Case 4
                    .H_ans.CadDbId = CADRemoveAt(Hcddoc, .H_ans.CadDbId)
                    If .H_GetPoi(1)(0).ctrl0 = -9 Then .PtenNo = .PtenNo - 1
                    Call P1_Clear()
                    H_GP_Clear(H_GetPoi, "1,2")
                    Key_EnableCtrl = "0,1,0,1"
                    Call Enable_Ctrl(Key_EnableCtrl)

                    .InpStep = 2
            End Select
        End With
        Exit Sub
L0:
        Msg_Box(Me.Lb_Msg, "Error ﾍﾛﾝ_NG_Click(HeronNewPointForm)", 1)
    End Sub
    ''' <summary>
    ''' Accepts the triangle. It requires step 3 or 4 and numbers the chosen third point. It rejects
    ''' a triangle already in the table, draws the three points as a group for the row, and appends
    ''' the row. Then it resets the input for the next triangle.
    ''' </summary>
    Private Sub ﾍﾛﾝ_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click

        If InpStep < 3 Then
            Msg_Box(Me.Lb_Msg, "入力が不完全です。OK?", 0)
            Exit Sub
        End If
        On Error GoTo L0
        '削除処理
        cad_get.RemoveAllPointMark()

        Dim Act_Rc_ID As Integer

        With Me
            ' The third point always takes a new number; on a duplicate triangle the increment is
            ' undone, so the number is used again.
            .H_GetPoi(2)(.UseIdx).sten = .PtenNo
            .PtenNo += 1
            .H_ans.ID_Name = Me.Calc_Sten.Text
            .H_ans.H_Sten(0) = .H_GetPoi(0)(0)
            .H_ans.H_Sten(1) = .H_GetPoi(1)(0)
            .H_ans.H_Sten(2) = .H_GetPoi(2)(.UseIdx)


            If Same_PSet_Chk(.workTable, .H_ans) = -9 Then
                .PtenNo -= 1
                .Activate()
                Msg_Box(.Lb_Msg, "同一三角形があります。OK?", 0)
                Exit Sub
            End If

            .H_ans.H_length(0) = cal_lng(.H_GetPoi(0)(0), .H_GetPoi(1)(0), False)
            .H_ans.H_length(1) = cal_lng(.H_GetPoi(1)(0), .H_GetPoi(2)(0), False)
            .H_ans.H_length(2) = cal_lng(.H_GetPoi(2)(.UseIdx), .H_GetPoi(0)(0), False)


            .H_ans.Get_S = 0
            .H_ans.Get_H_Ans = 0
            .Calc_ZArea.Text = Format(.H_ans.Get_H_Ans, MakeFormatPattern(XlsSettings.桁数))

            Call CAD_getdat(.Hcddoc, .Hcddoc.Application)

            ReDim PP(2)
            .PP(0) = .H_GetPoi(0)(0)
            .PP(1) = .H_GetPoi(1)(0)
            .PP(2) = .H_GetPoi(2)(.UseIdx)
            .H_ans.CadDbId = CADRemoveAt(.Hcddoc, .H_ans.CadDbId)
            .H_ans.CadDbId = Ret_Grp_DB(.Hcddoc)

            Act_Rc_ID = Get_ActId(.Hxlapp)

            Call CAD_GRP_Write_CLC(CAD_DB_NLC, .workTable, .PP, .Hcddoc, Act_Rc_ID, .H_ans.ID_Name, .Z_Check, Integer.Parse(.TBox_Keta.Text))

            Call set_propa(.Hcddoc.Application)

            CObj(.Hcddoc).Redraw()
            ' The new row's ID is the row count before make_data adds it, e.g. 0 for the first
            ' triangle.
            .H_ans.ID = .workTable.Rows.Count
            Call make_data(.workTable, .H_ans)
            ' Next start station is the last row's column 1 plus one, e.g. 7 after a row numbered
            ' 6.
            .Calc_Sten.Text = Format(Integer.Parse(.workTable.Rows(.workTable.Rows.Count - 1).ItemArray(1) + 1))
            ' Zeroed so later CADRemoveAt calls no longer target the group written for this row.
            .H_ans.CadDbId = 0
            .H_Form_Clear()
            H_GP_Clear(.H_GetPoi, "0,1,2")
            .InpStep = 1
            Dim waS As Double = Get_All_Area(.workTable)
            .Calc_AllArea.Text = Format(waS, MakeFormatPattern(XlsSettings.桁数))
            Key_EnableCtrl = Get_Key_Enable()
            Call Enable_Ctrl(Key_EnableCtrl)
        End With
        Exit Sub
L0:
        Msg_Box(Me.Lb_Msg, "Error ﾍﾛﾝ_OK_Click(HeronNewPointForm)", 1)
    End Sub
    ''' <summary>
    ''' Enter stores the digit count in CadParameters.桁数; text that is not an integer reaches L0,
    ''' which restores the box from the stored value.
    ''' </summary>
    Private Sub TBox_Keta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TBox_Keta.KeyPress
        On Error GoTo L0
        If e.KeyChar = vbCr Then
            e.Handled = True
            CadParameters.桁数 = Integer.Parse(TBox_Keta.Text)
            Call Enable_Ctrl(Key_EnableCtrl)
            OkButton.Select()
        End If
        Exit Sub
L0:
        Msg_Box(Me.Lb_Msg, "桁数の入力に誤りがあります。OK?", 0)
        TBox_Keta.Text = Format(CadParameters.桁数)
    End Sub
#End Region
#Region "桁端処理関数"
    ''' <summary>
    ''' Remembers the clicked row and clears its highlight; errors here are ignored.
    ''' </summary>
    Private Sub Calc_DtGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Calc_DtGrid.Click
        On Error GoTo L0
        DBG_Slct_Row = Calc_DtGrid.CurrentRowIndex
        Calc_DtGrid.UnSelect(DBG_Slct_Row)
        Exit Sub
L0:
    End Sub
    ''' <summary>
    ''' Opens RowMoveDeleteForm in mode -1 for the selected row's station. TopMost is dropped so
    ''' that form can appear over this one, and the next Activated disposes it.
    ''' </summary>
    Private Sub M_Sten_Del_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Sten_Del.Click
        On Error GoTo L0
        If workTable.Rows.Count = 0 Then Exit Sub
        If DBG_Slct_Row + 1 > workTable.Rows.Count Then Exit Sub

        Me.TopMost = False

        H_Row_Ope = New RowMoveDeleteForm
        With H_Row_Ope

            .Del_Mov_WkTbl = workTable
            .DM_cddoc = Hcddoc
            .DM_xlapp = Hxlapp
            .Del_Mov_Flg = -1
            .Act_StenNo.Text = Format(Integer.Parse(workTable.Rows(DBG_Slct_Row).ItemArray(1)))
            .Lb_ActTex.Text = "を削除します。"
            .Lb_RcvTex.Visible = False
            .Rcv_StenNo.Visible = False

            .H_Form = Nothing
            .HNew_Form = Me

            .Visible = True
        End With

        Calc_DtGrid.Refresh()
        Exit Sub
L0:
        Msg_Box(Me.Lb_Msg, "Error M_Sten_Del_Click(HeronNewPointForm)", 1)
    End Sub
    ''' <summary>
    ''' Same setup as delete but in mode 3, with the last row's station as the default target.
    ''' </summary>
    Private Sub M_Sten_Mov_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Sten_Mov.Click
        On Error GoTo L0
        If workTable.Rows.Count = 0 Then Exit Sub
        If DBG_Slct_Row + 1 > workTable.Rows.Count Then Exit Sub


        Me.TopMost = False
        H_Row_Ope = New RowMoveDeleteForm
        With H_Row_Ope
            .Del_Mov_WkTbl = workTable
            .DM_cddoc = Hcddoc
            .DM_xlapp = Hxlapp
            .Del_Mov_Flg = 3
            .Act_StenNo.Text = Format(Integer.Parse(workTable.Rows(DBG_Slct_Row).ItemArray(1)))
            .Rcv_StenNo.Text = Format(Integer.Parse(workTable.Rows(workTable.Rows.Count - 1).ItemArray(1)))

            .Lb_ActTex.Text = "を"
            .Lb_RcvTex.Visible = True
            .Lb_RcvTex.Text = "に移動します。"
            .Rcv_StenNo.Visible = True

            .H_Form = Nothing
            .HNew_Form = Me
            .Visible = True
        End With
        Calc_DtGrid.Refresh()

        Exit Sub
L0:
        Msg_Box(Me.Lb_Msg, "Error M_Sten_Mov_Click（HeronNewPointForm)", 1)
    End Sub
    ''' <summary>
    ''' Unlocks the start-station box and locks OK, cancel and the grid; Enter in that box unlocks
    ''' them again.
    ''' </summary>
    Private Sub M_Stn_Bgn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Stn_Bgn.Click
        Me.Calc_Sten.Enabled = True
        Me.OkButton.Enabled = False
        Me.CancelButton.Enabled = False
        Me.Calc_DtGrid.Enabled = False
        ' While the entry is open the box shows the start, the first row's number.
        If workTable.Rows.Count > 0 Then Me.Calc_Sten.Text = CStr(workTable.Rows(0).ItemArray(1))
        Me.Calc_Sten.Select()
    End Sub
    ''' <summary>
    ''' Enter renumbers the table from a new start. The table's CAD objects are deleted,
    ''' Mk_Dt_WithIdx gets the first row with the new ID_Name, and everything is redrawn. The box
    ''' then shows start plus row count, e.g. start 10 with 3 rows gives 13. An unreadable number
    ''' shows a message and leaves the controls locked.
    ''' </summary>
    Private Sub Calc_Sten_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Calc_Sten.KeyPress
        On Error GoTo L0
        If e.KeyChar = vbCr Then
            e.Handled = True
            Keta_NG_Flg = 9
            Dim DT_RC_Ct As Integer = workTable.Rows.Count
            If workTable.Rows.Count > 0 Then
                Dim Dt_top_Sten As Integer = Integer.Parse(workTable.Rows(0).ItemArray(1))
                ' If the start station is unchanged, nothing is redrawn: the next number goes back
                ' in the box and only the controls are unlocked.
                If Dt_top_Sten = Integer.Parse(Calc_Sten.Text) Then Calc_Sten.Text = Format(Integer.Parse(workTable.Rows(workTable.Rows.Count - 1).ItemArray(1) + 1)) : GoTo L1

                Call CAD_WrkTbl_Del(Hcddoc, CAD_DB_NLC)

                Dim tmp_H_ansR As H_Anser = New H_Anser
                Get_Row_Data(workTable.Rows(0), tmp_H_ansR)
                tmp_H_ansR.ID_Name = Calc_Sten.Text
                Mk_Dt_WithIdx(workTable, tmp_H_ansR, 0, 5)

                GetTbl_CAD_Wrt(workTable, Hcddoc, Get_ActId(Hxlapp), Z_Check, Integer.Parse(TBox_Keta.Text), CAD_DB_NLC)

                Calc_Sten.Text = CStr(Integer.Parse(Calc_Sten.Text) + workTable.Rows.Count)

                tmp_H_ansR.Dispose()
                tmp_H_ansR = Nothing

            End If
            GoTo L1
        End If
        Exit Sub
L0:
        Msg_Box(Me.Lb_Msg, "開始測点の入力に誤りがあります。OK?", 0)
        Keta_NG_Flg = -9

L1:
        If Keta_NG_Flg <> -9 Then
            Me.Calc_Sten.Enabled = False
            Me.OkButton.Enabled = True
            Me.CancelButton.Enabled = True
            Me.Calc_DtGrid.Enabled = True
            Me.Calc_AllArea.Select()
        End If
    End Sub
#End Region
#Region "辺長Ctrl関数"
    ''' <summary>
    ''' Enter accepts a positive first side length. If the second length is already set, candidates
    ''' are computed, Dir_Jg chooses one, it is drawn and input moves to 3. Otherwise a new first
    ''' point gets its number reserved and input moves to 2. Parse failures and non-positive values
    ''' both reach L1 with ErrCode 1.
    ''' </summary>
    Private Sub Tb_辺長0_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles Tb_辺長0.KeyPress
        On Error GoTo L1
        Dim ErrCode As Integer
        Dim H_LNG As Double
        Dim Ret_V As Integer
        If e.KeyChar = vbCr Then
            e.Handled = True
            ErrCode = 1

            H_LNG = Double.Parse(Me.Tb_辺長0.Text)

            If H_LNG <= 0 Then GoTo L1

            Key_EnableCtrl = Get_Key_Enable()
            Call Enable_Ctrl(Key_EnableCtrl)

            H_GetPoi(0)(0).r = H_LNG
            If Me.Tb_辺長1.Text <> "0" Then
                Me.H_ans.CadDbId = CADRemoveAt(Me.Hcddoc, Me.H_ans.CadDbId)

                ' A -9 from Calc_3_With_2L is reported with the same bad-length message.
                Ret_V = Calc_3_With_2L(H_GetPoi)
                If Ret_V = -9 Then GoTo L1

                ' Preserve keeps PP(0) and PP(1) drawn at step 2 while making room for the third
                ' point.
                ReDim Preserve PP(2)

                UseIdx = Dir_Jg(Me.workTable, H_GetPoi)

                PP(2) = H_GetPoi(2)(UseIdx)
                PP(2).ctrl0 = 10
                If Me.H_ans.CadDbId = 0 Then
                    Me.H_ans.CadDbId = Ret_Grp_DB(Me.Hcddoc)

                    PP(0) = H_GetPoi(0)(0)
                    PP(0).ctrl0 = 10
                    PP(1) = H_GetPoi(1)(0)
                    PP(1).ctrl0 = 10
                End If

                Call L_Wrt_PP(Hcddoc, H_ans.CadDbId, PP, Get_ActId(Hxlapp))

                InpStep = 3
                Me.OkButton.Select()
            Else
                ' Reserved once per point: NewPFlg(0) becomes 9, so repeated Enter presses don't
                ' advance PtenNo again.
                If NewPFlg(0) = -9 Then
                    PtenNo += 1
                    NewPFlg(0) = 9
                End If
                InpStep = 2
                Me.CancelButton.Select()
            End If
            Activate()

        End If

        Exit Sub
L1:
        Select Case ErrCode
            Case 1
                Msg_Box(Me.Lb_Msg, "辺長の入力に誤りがあります。OK?", 0)
                Me.Tb_辺長0.Text = "0"
                H_GP_Clear(H_GetPoi, "0")
                Me.Tb_辺長0.Select()
            Case Else
                Msg_Box(Me.Lb_Msg, "Error Tb_辺長0_KeyPress(HeronNewPointForm)", 1)
        End Select
    End Sub
    ''' <summary>
    ''' Same flow as the first-length handler for the second side. Here a new second point's number
    ''' is reserved before the third point is computed. A first length still at "0" sends input back
    ''' to step 2 with the second point cleared.
    ''' </summary>
    Private Sub Tb_辺長1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles Tb_辺長1.KeyPress
        On Error GoTo L1
        Dim ErrCode As Integer
        Dim H_LNG As Double
        Dim Ret_V As Integer
        If e.KeyChar = vbCr Then
            e.Handled = True
            ErrCode = 1
            H_LNG = Double.Parse(Me.Tb_辺長1.Text)

            If H_LNG <= 0 Then GoTo L1

            Key_EnableCtrl = Get_Key_Enable()
            Call Enable_Ctrl(Key_EnableCtrl)

            H_GetPoi(1)(0).r = H_LNG


            If Me.Tb_辺長0.Text <> "0" Then
                If NewPFlg(1) = -9 Then
                    PtenNo += 1
                    NewPFlg(1) = 9
                End If

                Me.H_ans.CadDbId = CADRemoveAt(Me.Hcddoc, Me.H_ans.CadDbId)

                Ret_V = Calc_3_With_2L(H_GetPoi)
                If Ret_V = -9 Then GoTo L1

                ReDim Preserve PP(2)

                UseIdx = Dir_Jg(Me.workTable, H_GetPoi)
                PP(2) = H_GetPoi(2)(UseIdx)
                PP(2).ctrl0 = 10
                If Me.H_ans.CadDbId = 0 Then
                    Me.H_ans.CadDbId = Ret_Grp_DB(Me.Hcddoc)

                    PP(0) = H_GetPoi(0)(0)
                    PP(0).ctrl0 = 10
                    PP(1) = H_GetPoi(1)(0)
                    PP(1).ctrl0 = 10
                End If

                Call L_Wrt_PP(Hcddoc, H_ans.CadDbId, PP, Get_ActId(Hxlapp))

                InpStep = 3
                Me.OkButton.Select()
            Else
                H_GP_Clear(H_GetPoi, "1")
                Call P1_Clear()

                InpStep = 2
                Me.CancelButton.Select()
            End If
            Activate()
        End If

        Exit Sub
L1:
        Select Case ErrCode
            Case 1
                Msg_Box(Me.Lb_Msg, "辺長の入力に誤りがあります。OK?", 0)
                Me.Tb_辺長1.Text = "0"
                Me.Tb_辺長1.Select()
            Case Else
                Msg_Box(Me.Lb_Msg, "Error Tb_辺長1_KeyPress(HeronNewPointForm)", 1)
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Each activation first checks the shared connection states. If any is -9, it removes the
    ''' temporary group, drops the CAD link and returns to the main form. Otherwise it closes a
    ''' leftover row dialog, keeps the form on top, connects cad_get if needed and brings the window
    ''' to the front. A hold state of -100 skips all of this.
    ''' </summary>
    Private Sub ﾍﾛﾝﾌｫｰﾑ新点_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If runapp.xlHld = -100 Then Exit Sub

        With runapp
            If .cdapp = -9 Or .cddoc = -9 Or .xldoc = -9 Or .xlapp = -9 Then
                If CAD_Con_Flg = True Then
                    H_ans.CadDbId = CADRemoveAt(Hcddoc, H_ans.CadDbId)

                    cad_get.RemoveAllPointMark()
                    CAD_Con_Flg = False
                    cad_get.DisConnect()
                    cad_get = Nothing
                End If
                If H_Row_Ope Is Nothing Then
                Else
                    H_Row_Ope.Dispose()
                    H_Row_Ope = Nothing
                End If

                M_form.Visible = True

                M_form.Activate()
                Exit Sub
            End If

            If H_Row_Ope Is Nothing Then
            Else
                H_Row_Ope.Dispose()
                H_Row_Ope = Nothing
            End If
            With Me
                If .TopMost = False Then .TopMost = True
                If CAD_Con_Flg = False Then CAD_Con_Flg = .cad_get.Connect

            End With

            ' The window is found by caption, so wndName has to match the form's title.
            Dim wndClass As String = Nothing
            Dim wndName As String = "新点からヘロン面積計算"
            Dim hwnd As Long
            Dim r As Long
            hwnd = FindWindow(wndClass, wndName)
            r = SetForegroundWindow(hwnd)
        End With
    End Sub
#Region "AutoCAD"
    ''' <summary>
    ''' Passes the disconnect to the UI thread once; CAD_Con_Flg makes later disconnect events
    ''' return early.
    ''' </summary>
    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect
        If CAD_Con_Flg = False Then Exit Sub

        Dim WranName As String = Me.Text
        Call Invoke(New Dele_DisConnect(AddressOf Me.DisConnect), vw, WranName)
        CAD_Con_Flg = False
    End Sub
    ''' <summary>
    ''' On connect the CAD data is read again, and when Local_Chk returns True the local scale is
    ''' shown with the configured digit count.
    ''' </summary>
    Private Sub cad_get_Connect(ByVal vw As zwDrawCAD.View) Handles cad_get.Connect
        Call CAD_getdat(Hcddoc, Hcddoc.Application)

        Dim Local As Double

        If Local_Chk(Local) Then
            Msg_Box(Me.Lb_Msg, "ﾛｰｶﾙ平面倍率 : " & Format(Local, MakeFormatPattern(XlsSettings.桁数)) & " で計算をします。" & vbCrLf & vbCrLf & "OK?", 0)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Keeps the stored margins fixed; e.g. left 10 and right margin 30 on an 800-wide form give a
    ''' 760-wide grid.
    ''' </summary>
    Private Sub ﾍﾛﾝﾌｫｰﾑ新点_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error GoTo L0
        Calc_DtGrid.Width = CInt(Me.Width - G_Size_Ctl.XValues(0) - G_Size_Ctl.XValues(1))
        Calc_DtGrid.Height = CInt(Me.Height - G_Size_Ctl.YValues(0) - G_Size_Ctl.YValues(1))
        Exit Sub
L0:
    End Sub

    ''' <summary>
    ''' A title-bar double-click is handled normally first; the form then drops TopMost and
    ''' minimizes itself through CloseWindow on its own handle.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)

        Select Case m.Msg
            Case &HA3 'WM_NCLBUTTONDBLCLK
                MyBase.WndProc(m)

                Dim wndName As String = Me.Text
                Dim hwnd As Long

                hwnd = FindWindow(Nothing, wndName)
                Me.TopMost = False
                Call CloseWindow(hwnd)

            Case Else
                MyBase.WndProc(m)
        End Select

    End Sub

    Private Sub Ctl_Box_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Closing the form takes the same path as the discard menu without the prompt, so the CAD
        ' cleanup still runs.
        F_End_Flg = -100
        Call Menu_Calc_End_Click(Nothing, Nothing)
    End Sub

    '0 : OK
    '1 : 辺長0
    '2 : 辺長1
    '3 : 桁数
    Public Enum KeyNo As Integer
        Ok = 0
        辺長0 = 1
        辺長1 = 2
        桁数 = 3
    End Enum

    ''' <summary>
    ''' Reads four comma-separated flags in KeyNo order, disabling a control whose flag is "0" and
    ''' enabling it for anything else; e.g. "0,1,0,1" enables only the first length box and the
    ''' digits box. Fewer than four entries end in the error message after the earlier controls are
    ''' set.
    ''' </summary>
    Private Sub Enable_Ctrl(ByVal ONFF As String)
        On Error GoTo L0

        Dim Key() As String = ONFF.Split(","c)

        If Key(KeyNo.Ok) = "0" Then
            Me.OkButton.Enabled = False
        Else
            Me.OkButton.Enabled = True
        End If

        If Key(KeyNo.辺長0) = "0" Then
            Me.Tb_辺長0.Enabled = False
        Else
            Me.Tb_辺長0.Enabled = True
        End If

        If Key(KeyNo.辺長1) = "0" Then
            Me.Tb_辺長1.Enabled = False
        Else
            Me.Tb_辺長1.Enabled = True
        End If

        If Key(KeyNo.桁数) = "0" Then
            Me.TBox_Keta.Enabled = False
        Else
            Me.TBox_Keta.Enabled = True
        End If
        Exit Sub
L0:
        Msg_Box(Me.Lb_Msg, "Error Enable_Ctrl(HeronNewPointForm)", 1)
    End Sub
    ''' <summary>
    ''' Focus in a length box leaves only that box enabled.
    ''' </summary>
    Private Sub Tb_辺長0_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_辺長0.GotFocus
        Enable_Ctrl("0,1,0,0")
    End Sub
    Private Sub Tb_辺長1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_辺長1.GotFocus
        Enable_Ctrl("0,0,1,0")
    End Sub
    Private Sub TBox_Keta_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBox_Keta.GotFocus
        Enable_Ctrl("0,0,0,1")
    End Sub

    ''' <summary>
    ''' Builds the flags from what has been entered. With no first point only the digits box is
    ''' enabled; a first point without a second adds the first length. With both points, OK is
    ''' enabled only when the second length is above zero.
    ''' </summary>
    Private Function Get_Key_Enable() As String
        If Lb_P0.Text = "" Then
            Return "0,0,0,1"
        Else
            If Lb_P1.Text = "" Then
                Return "0,1,0,1"
            Else
                If Double.Parse(Tb_辺長1.Text) > 0 Then
                    Return "1,1,1,1"
                Else
                    Return "0,1,1,1"
                End If
            End If
        End If
    End Function

#Region "タイトルバーClick"
    ''' <summary>
    ''' A click dismisses the message unless a timer message is still pending or the Excel hold
    ''' state is -100. If the discard prompt was showing, the click confirms it and ending goes
    ''' ahead; otherwise Keta_Ope may reopen the start-station box.
    ''' </summary>
    Friend Sub Lb_Msg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        If runapp.xlHld = -100 Then Exit Sub

        If Public_Timer_Msg.Msg <> "" Then Exit Sub

        Me.Lb_Msg.Visible = False
        If F_End_Flg = 9 Then
            F_End_Flg = -100
            Menu_Calc_End_Click(Nothing, Nothing)
        Else
            Call Keta_Ope()
        End If
    End Sub
    ''' <summary>
    ''' Right-click cancels the discard prompt: the menus come back and F_End_Flg returns to -9.
    ''' </summary>
    Private Sub Lb_Msg_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Lb_Msg.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.Lb_Msg.Visible = False

            Menu_Calc_End.Enabled = True
            Menu_Calc_Get.Enabled = True
            Menu_Sten.Enabled = True
            F_End_Flg = -9
            Call Keta_Ope()
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Reopens the start-station box only after a rejected entry, so the number can be typed again.
    ''' </summary>
    Private Sub Keta_Ope()
        If Keta_NG_Flg = -9 Then
            Me.Calc_Sten.Enabled = True
            Me.Calc_Sten.Select()
        End If
    End Sub
End Class
