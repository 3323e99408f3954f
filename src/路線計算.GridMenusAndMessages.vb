' Handles the shared events of the form's editable grids (線形, 標高, 幅員, 任意 and BrakeGrid), the
' context menus for those grids and the result grid, and the message label Lb_Msg that temporarily
' replaces the data tabs. Line_Lb_Msg sets ErrMsgONFLg, hides the 終了 button and DataTabControl,
' and shows the text; clicking the label runs MsgOffOpe, which restores them, moves focus by
' MsgDspPat and clears the flag. Lb_Msg_Click then returns to the cell that DGView_Leave saved in
' LeaveCell. WCell holds the previous and current row indexes in its Height fields so that Enter
' handling can tell whether the selection moved. DGViewStock receives undo snapshots and carries
' out the grid menu commands.
Partial Public Class 路線計算
    Inherits CommonForm

#Region "Reg"
    ''' <summary>
    ''' Only an editor opened in the 測点 column is changed; DropDown style lets the user type a
    ''' station that is not in the list, and the editor is kept in _gridComboEditor. Like the other
    ''' grid handlers, it does nothing while DGVEvWorkFlg is False.
    ''' </summary>
    Private Sub DGView_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles DGView_幅員.EditingControlShowing, DGView_標高.EditingControlShowing, DGView_任意.EditingControlShowing
        If DGVEvWorkFlg = False Then Exit Sub

        Try
            If TypeOf (e.Control) Is DataGridViewComboBoxEditingControl Then
                Dim dgv As DataGridView = sender
                Select Case dgv.CurrentCell.OwningColumn.Name
                    Case "測点"
                        _gridComboEditor = e.Control
                        _gridComboEditor.DropDownStyle = ComboBoxStyle.DropDown
                End Select
            End If
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " DGView_EditingControlShowing", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    ''' <summary>
    ''' Tracks which grid owns the selection and which rows it moved between, and takes a pending
    ''' undo snapshot. It is skipped while _lineOperationState is RUN.
    ''' </summary>
    Private Sub DGView_SelectionChanged(sender As Object, e As EventArgs) Handles BrakeGrid.SelectionChanged,
                DGView_線形.SelectionChanged, DGView_幅員.SelectionChanged, DGView_標高.SelectionChanged, DGView_任意.SelectionChanged
        If DGVEvWorkFlg = False Then Exit Sub

        Try
            If IsNothing(sender) = True Then Exit Sub
            If _lineOperationState = Operation.RUN Then Exit Sub
            Dim DGView As DataGridView = DirectCast(sender, DataGridView)

            ' WCell works as a two-slot history of row indexes: moving from row 3 to row 4 leaves
            ' WCell(0).Height = 3 and WCell(1).Height = 4, which DGView_KeyUp compares against.
            WCell(0).Height = WCell(1).Height
            WCell(1).Height = DGView.CurrentCell.RowIndex

            Dim DGV As DataGridView
            ' When focus comes from another grid, that grid's selection is cleared so only one
            ' grid shows a current cell. If SelChanDGV matches no listed name, DGV stays the
            ' sender.
            If SelChanDGV <> DGView.Name Then
                DGV = DirectCast(sender, DataGridView)
                Select Case SelChanDGV
                    Case "DGView_線形"
                        DGV = DGView_線形
                    Case "DGView_標高"
                        DGV = DGView_標高
                    Case "DGView_幅員"
                        DGV = DGView_幅員
                    Case "DGView_任意"
                        DGV = DGView_任意
                    Case "DGView_ﾌﾞﾚｰｷ"
                        DGV = BrakeGrid
                End Select
                DGV.CurrentCell = Nothing
            End If
            SelChanDGV = DGView.Name
            ' A snapshot is stored only once per UndoEntFlg request: the OutXYZ line, the station
            ' length from Tb_StenLen and the brake points from BSource_to_xyz are handed to
            ' DGViewStock before UnDo_Ent. If Tb_StenLen is not numeric, Parse throws, the
            ' snapshot is skipped and the flag stays True.
            If UndoEntFlg = True Then
                Dim PGDMRadious As Double = Double.Parse(Tb_StenLen.Text)
                Dim bsr As BindingSource = BrakeGrid.DataSource
                Dim BKPosi() As Point3D = BSource_to_xyz(bsr, LineCal.ﾌﾞﾚｰｷ)
                With DGViewStock
                    .Property_Line = OutXYZ
                    .Property_StenLen = PGDMRadious
                    .Property_BKSok = BKPosi
                    .UnDo_Ent(DGView)
                End With
                UndoEntFlg = False
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Saves the leaving cell as (column, row) in LeaveCell for Lb_Msg_Click to restore, then
    ''' clears the selection and WCell. While a message is up (ErrMsgONFLg), nothing is saved, so
    ''' the cell from when the message appeared is kept.
    ''' </summary>
    Private Sub DGView_Leave(sender As Object, e As EventArgs) Handles DGView_幅員.Leave, DGView_標高.Leave, DGView_任意.Leave,
        DGView_線形.Leave, BrakeGrid.Leave
        Try
            Dim DGV As DataGridView = DirectCast(sender, DataGridView)
            If ErrMsgONFLg = True Then Exit Sub
            LeaveCell(0) = DGV.CurrentCell.ColumnIndex
            LeaveCell(1) = DGV.CurrentCell.RowIndex
            DGV.CurrentCell = Nothing
            WCell(0) = New Size
            WCell(1) = New Size
        Catch ex As Exception
        End Try
    End Sub
    Private Sub DGView_KeyUp(sender As Object, e As KeyEventArgs) Handles DGView_幅員.KeyUp, DGView_標高.KeyUp, DGView_任意.KeyUp,
        DGView_線形.KeyUp, BrakeGrid.KeyUp
        If DGVEvWorkFlg = False Then Exit Sub

        Try
            If IsNothing(sender) = True Then Exit Try
            Dim DGV As DataGridView = sender
            Select Case e.KeyCode
                Case Keys.Return
                    ' The current row equal to WCell(0).Height means Enter did not move the
                    ' selection down, which happens on the last row. WErrFlg = NG blocks this for
                    ' a single key release, because it is reset to OK at the end.
                    If IsNothing(DGV.CurrentCell) = False AndAlso WCell(0).Height = DGV.CurrentCell.RowIndex And
                            WErrFlg <> Operation.NG Then
                        Try
                            If IsNothing(DGV.CurrentCell) = True Then Exit Try
                            ' On the last row, Enter moves one column right. Past the last column,
                            ' the indexer throws, and the catch below appends a row.
                            If DGV.CurrentCell.RowIndex = DGV.RowCount - 1 Then
                                DGV.CurrentCell = DGV(DGV.CurrentCell.ColumnIndex + 1, DGV.CurrentCell.RowIndex)
                            End If
                        Catch ex As Exception
                            ' Example: a 3-column grid whose last row is 4, with the cursor in
                            ' column 2. Column 3 does not exist, so an empty row is added for that
                            ' grid and the cursor goes to column 0 of row 5. If the row's first
                            ' cell is empty, no row is added.
                            If DGV(0, DGV.CurrentCell.RowIndex).Value <> "" Then
                                Select Case DGV.Name
                                    Case "DGView_線形"
                                        DG_EmtyLine_Add(LineCal.線形)
                                    Case "DGView_任意"
                                        DG_EmtyLine_Add(LineCal.任意)
                                    Case "DGView_標高"
                                        DG_EmtyLine_Add(LineCal.標高)
                                    Case "DGView_幅員"
                                        DG_EmtyLine_Add(LineCal.幅員)
                                    Case "DGView_ﾌﾞﾚｰｷ"
                                        DG_EmtyLine_Add(LineCal.ﾌﾞﾚｰｷ)
                                End Select
                                DGV.CurrentCell = DGV(0, DGV.CurrentCell.RowIndex + 1)
                            End If
                        End Try
                    End If
            End Select
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " DGView_KeyUp", MessageControl.異常ｴﾗｰ)
        End Try
        WErrFlg = Operation.OK

    End Sub

    ''' <summary>
    ''' Returns NG with a message in ErrMsg when the vertical-curve ranges in the 標高 grid overlap
    ''' each other or a vertex. Otherwise the result is OK and ErrMsg is untouched. An exception is
    ''' shown through Line_Lb_Msg and the result stays OK.
    ''' </summary>
    Private Function Pg_標高_Data_Chk(ByRef ErrMsg As String, ByVal BKSok() As Point3D) As Operation
        Pg_標高_Data_Chk = Operation.OK
        Try

            Dim BSource As BindingSource = DGView_標高.DataSource
            Dim StenBuf() As Point3D = BSource_to_xyz(BSource, LineCal.標高)
            ' Names are copied in grid order, and ctrl3 tags each point with its grid index. This
            ' lets the message still name the right rows after KSten_Pla and Sort_Sten_XYZ have
            ' reordered StenBuf.
            Dim StenName(0 To StenBuf.Length - 1) As String
            For i As Integer = 0 To StenName.Length - 1
                StenName(i) = StenBuf(i).sten
                StenBuf(i).ctrl3 = i
            Next
            Dim Penr As Double = Double.Parse(Tb_StenLen.Text)

            KSten_Pla(OutXYZ, StenBuf, Penr, BKSok)
            StenBuf = Sort_Sten_XYZ(StenBuf, Penr)
            Dim ErrStr As String = Nothing
            Dim StenOpe As Operation
            For i As Integer = 1 To StenBuf.Length - 1
                Dim StenLen0 As Double = StenLen_Get(StenBuf(i - 1).sten, Penr, Operation.ALL, StenOpe)
                Dim StenLen1 As Double = StenLen_Get(StenBuf(i).sten, Penr, Operation.ALL, StenOpe)
                ' Each neighbouring pair is compared by half its Vec on either side. Example:
                ' stations at 100 and 150 with Vec 60 and 50 give 100 + 30 = 130 > 150 - 25 = 125,
                ' so both names are listed.
                If StenLen0 + StenBuf(i - 1).Vec / 2.0# > StenLen1 - StenBuf(i).Vec / 2.0# Then
                    ErrStr &= StenName(StenBuf(i - 1).ctrl3) & " , " & StenName(StenBuf(i).ctrl3) & vbNewLine
                End If
            Next
            If ErrStr <> Nothing Then
                Pg_標高_Data_Chk = Operation.NG
                ErrMsg = "測点" & vbNewLine & vbNewLine & ErrStr &
                        vbNewLine & "でﾊﾞｰﾁｶﾙ範囲と頂点、またはﾊﾞｰﾁｶﾙ範囲同志が重なっています。" & vbNewLine & vbNewLine & vbNewLine &
                        "修正してください。OK?"
            End If

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Pg_標高_Data_Chk", MessageControl.異常ｴﾗｰ)
        End Try
    End Function

    ''' <summary>
    ''' Cont_Ope dispatches on item text, and the item order 0–5 must match the flags returned by
    ''' ContMenuCtrl in CellContextMenuStripNeeded. A second call would add six more items and
    ''' attach another handler to the first six.
    ''' </summary>
    Private Sub Cont_Set()

        With ContMenu
            .Items.Add("挿入")
            .Items.Add("切り取り")
            .Items.Add("貼り付け")
            .Items.Add("並べ替え")
            .Items.Add("UnDo")
            .Items.Add("ReDo")
            AddHandler .Items(0).Click, AddressOf Cont_Ope
            AddHandler .Items(1).Click, AddressOf Cont_Ope
            AddHandler .Items(2).Click, AddressOf Cont_Ope
            AddHandler .Items(3).Click, AddressOf Cont_Ope
            AddHandler .Items(4).Click, AddressOf Cont_Ope
            AddHandler .Items(5).Click, AddressOf Cont_Ope

        End With
    End Sub

    Private Sub Cont_Set_Ans()

        With ContMenuAns
            .Items.Add("コピー")
            AddHandler .Items(0).Click, AddressOf Cont_Ope_Ans
        End With
    End Sub

    ''' <summary>
    ''' ContDGV is the grid whose row header opened the menu, and DGViewStock performs the command
    ''' named by the item text. For the 線形 grid, every command except 挿入 is followed by a full
    ''' recalculation.
    ''' </summary>
    Private Sub Cont_Ope(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
            If IsNothing(DGViewStock) = False Then
                DGViewStock.DGV_Ope(ContDGV, menu.Text, DGVEvWorkFlg)
            End If
            If ContDGV.Name = "DGView_線形" Then
                If menu.Text <> "挿入" Then
                    DGView_線形_再計算(Operation.ALL)
                End If
            End If

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Cont_Ope", MessageControl.異常ｴﾗｰ)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the selected cells of the result grid. With nothing selected, GetClipboardContent
    ''' returns Nothing, SetDataObject throws, and the error is shown on the label.
    ''' </summary>
    Private Sub Cont_Ope_Ans(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Clipboard.SetDataObject(DGView_結果.GetClipboardContent)
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Cont_Ope_Ans", MessageControl.異常ｴﾗｰ)
        End Try

    End Sub

    ''' <summary>
    ''' The grid menu is attached only for row-header cells (ColumnIndex &lt; 0). Each item's
    ''' Enabled state comes from DGViewStock for that grid, so unavailable commands such as ReDo
    ''' with an empty history can be greyed out.
    ''' </summary>
    Private Sub CellContextMenuStripNeeded(sender As Object, e As DataGridViewCellContextMenuStripNeededEventArgs) Handles DGView_幅員.CellContextMenuStripNeeded,
        BrakeGrid.CellContextMenuStripNeeded, DGView_標高.CellContextMenuStripNeeded, DGView_線形.CellContextMenuStripNeeded, DGView_任意.CellContextMenuStripNeeded
        Try
            Dim dgv As DataGridView = CType(sender, DataGridView)
            If e.ColumnIndex < 0 Then
                e.ContextMenuStrip = ContMenu
                ContDGV = dgv

                Dim ToolTmp() As Boolean = DGViewStock.ContMenuCtrl(ContDGV)
                e.ContextMenuStrip.Items(0).Enabled = ToolTmp(0)
                e.ContextMenuStrip.Items(1).Enabled = ToolTmp(1)
                e.ContextMenuStrip.Items(2).Enabled = ToolTmp(2)
                e.ContextMenuStrip.Items(3).Enabled = ToolTmp(3)
                e.ContextMenuStrip.Items(4).Enabled = ToolTmp(4)
                e.ContextMenuStrip.Items(5).Enabled = ToolTmp(5)

                ' Commits any open text edit so the menu command sees the typed value. If the
                ' editor is not a text box, the cast throws and the commit is skipped.
                Try
                    Dim s As String = DirectCast(dgv.EditingControl, DataGridViewTextBoxEditingControl).Text
                    dgv.EndEdit()

                Catch ex As Exception

                End Try
                SaveFlg = True
            End If

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " CellContextMenuStripNeeded", MessageControl.異常ｴﾗｰ)
        End Try

    End Sub

    ''' <summary>
    ''' The result grid gets its copy menu on every cell, headers included.
    ''' </summary>
    Private Sub CellContextMenuStripNeeded_Ans(sender As Object, e As DataGridViewCellContextMenuStripNeededEventArgs) Handles DGView_結果.CellContextMenuStripNeeded
        Try
            With e
                .ContextMenuStrip = ContMenuAns
            End With

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " CellContextMenuStripNeeded_Ans", MessageControl.異常ｴﾗｰ)
        End Try

    End Sub


    ''' <summary>
    ''' For message 163, the base handler runs first. Then TopMost is cleared and the window whose
    ''' caption equals this form's Text is passed to CloseWindow. Every other message goes only to
    ''' the base handler.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim caption As String
        Dim hWnd As Long

        Try
            Select Case m.Msg
                Case 163 'メッセージ(163)が来たら
                    MyBase.WndProc(m)
                    caption = Me.Text '現在のウィンドウの
                    hWnd = FindWindow(Nothing, caption)
                    Me.TopMost = False
                    CloseWindow(hWnd) '閉じる
                    Exit Sub
            End Select

            MyBase.WndProc(m)

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " WndProc", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub
    ''' <summary>
    ''' Closing the form runs the same exit processing as the 終了 button, with Nothing for sender and
    ''' arguments.
    ''' </summary>
    Private Sub Ctl_Box_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Call Bt_終了_Click(Nothing, Nothing) '終了処理をする

    End Sub
#End Region

    ''' <summary>
    ''' Undoes what Del_For_Msg_Ope and Line_Lb_Msg did. It returns early when xlHld is -100, when a
    ''' timer message is pending, or when the shutdown message is up with SaveFlg set. Errors go to
    ''' MsgBox rather than Line_Lb_Msg, which would show the label this is closing.
    ''' </summary>
    Private Sub MsgOffOpe()

        Try
            If runapp.xlHld = -100 Then Exit Sub
            '[Timer_Msg]
            If Public_Timer_Msg.Msg <> "" Then Exit Sub
            If SaveFlg = True And Lb_Msg.Text = "路線計算を終了します。" Then Exit Sub

            Lb_Msg.Visible = False
            Lb_Msg.Text = ""
            Bt_終了.Visible = True
            '［DataTabControl］
            DataTabControl.Visible = True
            CadDrawMode = -999
            mmsg_Off()

            ' MsgDspPat names the control the message was about. Grids that could still show a
            ' stale selection are cleared before focus moves there, and the pattern is emptied so
            ' it applies once.
            Select Case MsgDspPat
                Case "Cb_路線ｼｰﾄ"
                    RouteSheetComboBox.Select()
                Case "Cb_測点関係0"
                    BrakeGrid.CurrentCell = Nothing
                    DGView_線形.Select()
                Case "Cb_測点関係1"
                    BrakeGrid.CurrentCell = Nothing
                    DGView_線形.CurrentCell = Nothing
                    Cb_測点関係.Select()
                Case "Tb_距離測点"
                    BrakeGrid.CurrentCell = Nothing
                    DGView_線形.CurrentCell = Nothing
                    Tb_距離測点.Select()
                    Tb_距離測点.SelectAll()
                Case "Cb_StSten"
                    DGView_任意.CurrentCell = Nothing
                    Cb_StSten.Select()
                Case "Cb_EdSten"
                    DGView_任意.CurrentCell = Nothing
                    Cb_EdSten.Select()
            End Select
            MsgDspPat = ""
            If FromEldatecMsg = True Then
                DGView_線形.CurrentCell = Nothing
                BrakeGrid.CurrentCell = Nothing
                FromEldatecMsg = False
            End If

            ' Cleared last so that DGView_Leave records cells again only after the label is gone.
            ErrMsgONFLg = False

        Catch ex As Exception
            MsgBox(ex.Message & " MsgOffOpe")
        End Try
    End Sub

    ''' <summary>
    ''' MsgOffOpe is marshalled to the UI thread when the click comes from another thread. If
    ''' CancelDGV names a grid, focus passes through Bt_終了 and back so the grid is entered again and
    ''' the LeaveCell cell becomes current. An unknown name or an out-of-range cell leaves the grid
    ''' unselected.
    ''' </summary>
    Friend Sub Lb_Msg_Click(sender As Object, e As EventArgs) Handles Lb_Msg.Click
        If Me.InvokeRequired = True Then
            Me.Invoke(New MsgOff(AddressOf MsgOffOpe))
        Else
            MsgOffOpe()
        End If
        If CancelDGV <> "" Then
            Dim dgv As DataGridView = Nothing
            Bt_終了.Select()
            Select Case CancelDGV
                Case "DGView_線形"
                    dgv = DGView_線形
                Case "DGView_標高"
                    dgv = DGView_標高
                Case "DGView_幅員"
                    dgv = DGView_幅員
                Case "DGView_任意"
                    dgv = DGView_任意
                Case "DGView_ﾌﾞﾚｰｷ"
                    dgv = BrakeGrid
            End Select
            Try
                dgv.Select()
                dgv.CurrentCell = dgv(LeaveCell(0), LeaveCell(1))
            Catch ex As Exception
            End Try

        End If


    End Sub

    ''' <summary>
    ''' Only acts while _sheetOperation is NEWW. The left button creates a new route sheet and
    ''' reloads the sheet list, and any other button returns RouteSheetComboBox to the index stored
    ''' in CbSheetId(1).
    ''' </summary>
    Private Sub Lb_Msg_MouseDown(sender As Object, e As MouseEventArgs) Handles Lb_Msg.MouseDown
        Try

            If e.Button = Windows.Forms.MouseButtons.Left Then
                If _sheetOperation = Operation.NEWW Then
                    Dim SheetName As String = Nothing
                    '[Timer_ON]
                    DeleTimerON = AddressOf Idx_Make_Timer_ON
                    DeleTimerOFF = AddressOf Idx_Make_Timer_OFF

                    Make_Line_Sheet(M_form, Z1xlapp, MakeShtName, SheetName, DeleTimerON, DeleTimerOFF)
                    Line_Lb_Msg("ｼｰﾄ名　：　" & SheetName & "　で" & vbNewLine & "新規路線ｼｰﾄを作成しました。OK?", MessageControl.通常ｴﾗｰ)
                    RouteSheetComboBox.Items.Clear()
                    Dim lng As Integer
                    lng = XLIdx.Length
                    ' Only XLIdx entries from index 1 whose ctrl(1) is 5 are listed, and 新規ｼｰﾄ
                    ' goes last. Example: three route sheets fill indexes 0–2 and 新規ｼｰﾄ takes 3,
                    ' so Count - 2 selects index 2, the entry just before 新規ｼｰﾄ.
                    For i As Integer = 1 To lng - 1
                        If XLIdx(i).ctrl(1) = 5 Then
                            RouteSheetComboBox.Items.Add(XLIdx(i).SheetName)
                        End If
                    Next
                    RouteSheetComboBox.Items.Add("新規ｼｰﾄ")
                    RouteSheetComboBox.SelectedIndex = RouteSheetComboBox.Items.Count - 2
                    DGView_線形.CurrentCell = Nothing
                    BrakeGrid.CurrentCell = Nothing
                    Cb_測点関係.Items.Clear()
                    Cb_StSten.Items.Clear()
                    Cb_StSten.Text = ""
                    Cb_EdSten.Items.Clear()
                    Cb_EdSten.Text = ""

                    ' Undo history and grid handling start over for the new sheet, with a station
                    ' length of 0 and no brake points, and the state returns to NUN so later
                    ' presses do nothing.
                    DGViewStock = New 路線計算部品.DGViewStock(OutXYZ, DGStockNm, 0.0#, Nothing, DGView_線形, DGView_標高, DGView_幅員,
                    DGView_任意, BrakeGrid)
                    _sheetOperation = Operation.NUN
                End If
            Else
                If _sheetOperation = Operation.NEWW Then
                    RouteSheetComboBox.SelectedIndex = CbSheetId(1)

                End If

            End If

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Lb_Msg_MouseDown", MessageControl.異常ｴﾗｰ)
        End Try

    End Sub

    ''' <summary>
    ''' Runs whenever the label is shown or hidden: CadDrawMode is reset to -999 and mmsg_Off is
    ''' called. The shift label is rebuilt only when ShiftId is 0 or more.
    ''' </summary>
    Private Sub Lb_Msg_VisibleChanged(sender As Object, e As EventArgs) Handles Lb_Msg.VisibleChanged
        Try
            CadDrawMode = -999
            mmsg_Off()
            If ShiftId >= 0 Then Line_Sft_Set_Ctl()

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Lb_Msg_VisibleChanged", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the 終了 button and the data tabs so the message label stands alone until MsgOffOpe
    ''' restores them.
    ''' </summary>
    Private Sub Del_For_Msg_Ope()
        Try

            Bt_終了.Visible = False
            '［DataTabControl］
            DataTabControl.Visible = False

        Catch ex As Exception
            MsgBox(ex.Message & " Del_For_Msg_Ope")
        End Try
    End Sub


    ''' <summary>
    ''' ErrMsgONFLg is set before anything that can fail, so DGView_Leave stops overwriting
    ''' LeaveCell even if showing the message throws. Hiding controls is marshalled to the UI
    ''' thread, then Msg_Box writes Msg to Lb_Msg at level MsgLvL.
    ''' </summary>
    Friend Sub Line_Lb_Msg(ByVal Msg As String, ByVal MsgLvL As MessageControl)
        ErrMsgONFLg = True
        Try
            If Me.InvokeRequired = True Then
                Me.Invoke(New Del_For_Msg(AddressOf Del_For_Msg_Ope))
            Else
                Del_For_Msg_Ope()
            End If
            Msg_Box(Lb_Msg, Msg, MsgLvL)
        Catch ex As Exception
            MsgBox(ex.Message & " Line_Lb_Msg")
        End Try
    End Sub
    ''' <summary>
    ''' Builds Lb_msg_Sft's text and colour from the coordinate system (座標系 = 2 gives 測量座標, anything
    ''' else 数学座標) and from OperationHelpMenu. Value 1 shows the base-plane form, and any other
    ''' value shows the local setting from SftLocal(0).
    ''' </summary>
    Private Sub Line_Sft_Set_Ctl()
        '[Lb_msg_Sft]
        Try
            LocalSet_Chk(ShiftId)
            Dim DimStr As String = MakeFormatPattern(HMenKeta)
            With Lb_msg_Sft
                If OperationHelpMenu = 1 Then
                    If CadParameters.座標系 = 2 Then
                        .Text = "測量座標　：　基準平面"
                        .BackColor = Color.FromArgb(255, 192, 255, 192)
                    Else
                        .Text = "数学座標　：　基準平面"
                        .BackColor = Color.FromArgb(255, 125, 200, 220)
                    End If
                    ' For a sheet with ShiftId above 0 and a named SftSet(1) station, "基準平面" is
                    ' replaced by that station and the CAD coordinates it maps to.
                    If ShiftId > 0 Then
                        If XLIdx(ShiftId).SftSet(1).sten <> "" Then
                            .Text = .Text.Replace("基準平面", "測点 " & XLIdx(ShiftId).SftSet(1).sten & "  →  CAD座標 " &
                                     Format(XLIdx(ShiftId).SftSet(1).x) & " , " &
                                     Format(XLIdx(ShiftId).SftSet(1).y))
                        End If
                    End If
                Else
                    If CadParameters.座標系 = 2 Then
                        ' The angle is SftLocal(0)(1).z in radians, negated and converted to
                        ' degrees, so z = -π/2 shows 90度. The scale is SftLocal(0)(0).z, and both
                        ' use the HMenKeta format pattern.
                        .Text = "測量座標 ： ﾛｰｶﾙ設定 [" &
                                      Format(-SftLocal(0)(1).z / Math.PI * 180.0#, DimStr) & "度] [" &
                                      Format(SftLocal(0)(0).z, DimStr) & "倍]" & vbNewLine &
                                      "測点[" & SftLocal(0)(0).sten & "]→CAD(" & Format(SftLocal(0)(1).x, DimStr) & "," &
                                      Format(SftLocal(0)(1).y, DimStr) & ")"
                        .BackColor = Color.FromArgb(255, 255, 192, 255)
                        ' When LocalAreaSetFlg is False, the label says ﾛｰｶﾙｼｰﾄ instead of ﾛｰｶﾙ設定
                        ' and takes its own colour, giving four distinct colours in local mode.
                        If LocalAreaSetFlg = False Then
                            .Text = .Text.Replace("ﾛｰｶﾙ設定", "ﾛｰｶﾙｼｰﾄ")
                            .BackColor = Color.FromArgb(255, 250, 159, 50)
                        End If
                    Else
                        .Text = "数学座標 ： ﾛｰｶﾙ設定 [" &
                                      Format(-SftLocal(0)(1).z / Math.PI * 180.0#, DimStr) & "度] [" &
                                      Format(SftLocal(0)(0).z, DimStr) & "倍]" & vbNewLine &
                                      "測点[" & SftLocal(0)(0).sten & "]→CAD(" & Format(SftLocal(0)(1).x, DimStr) & "," &
                                      Format(SftLocal(0)(1).y, DimStr) & ")"
                        .BackColor = Color.FromArgb(255, 220, 160, 120)
                        If LocalAreaSetFlg = False Then
                            .Text = .Text.Replace("ﾛｰｶﾙ設定", "ﾛｰｶﾙｼｰﾄ")
                            .BackColor = Color.FromArgb(255, 213, 96, 131)
                        End If
                    End If
                End If

            End With
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Line_Sft_Set_Ctl", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

End Class
