' Handles input editing on the route-calculation form. It checks the station-division text box,
' paints row numbers into the grid headers, validates cells of the alignment, brake, elevation,
' width and arbitrary-station grids, and reruns the centre-line calculation after an alignment
' cell is accepted. Every grid handler does nothing while DGVEvWorkFlg is False, and DGView_線形_再計算
' clears that flag for its own run so that refilling the grids does not re-enter these handlers.
' CellValidating decides through CalcFlg whether the CellValidated that follows recalculates, so
' the two must fire in that order. CellEndEdit records station errors in WErrFlg, CellValidating
' on column 0 turns that into TabChgFlg, and the tab control's Selecting handler refuses page
' changes while TabChgFlg is False.
Option Explicit On

Imports System.Runtime.InteropServices

Imports IxleVan.初期設定
Imports IxleVan.路線計算部品
Imports IxleVan.RouteCalculation

Partial Public Class 路線計算
    Inherits CommonForm

#Region "定数宣言"

#End Region

#Region "構造体定義"
#End Region

#Region "変数"

    ''抜き挿し
    Private _lineOperationState As Operation      'Line系処理Run中確認Flag

    ''' <summary>
    ''' Set in CellValidating when an IP point name has filled the last row from Same_Sten_Get_Tbl;
    ''' CellValidated then moves the current cell to column 2 of that row. Cleared at the start of
    ''' every alignment or brake validation.
    ''' </summary>
    Private _lineMoveFlag As Boolean    'タブストップ移動Flag
    ''再計算処理.
    Private CalcFlg As Boolean    'エラーメッセージ2度出し防止Flag
    ''Cellフォーカスクリア処理
    Private LVCell As LineValidatingCell 'Cell内容クラス変数

    '幅員縦断ｸﾘｱ時NG表示(V1.6no31)追加
    Private WErrFlg As Operation  'ｸﾘｱｰ時エラー有無的

    ''' <summary>
    ''' Combo editing control for column 0 of the station grids; CellEndEdit reads the typed station
    ''' from it and sets it back to Nothing only after all checks pass, while Nothing skips the
    ''' column-0 checks entirely.
    ''' </summary>
    Private _gridComboEditor As DataGridViewComboBoxEditingControl
#End Region

#Region "コントロール"
#End Region

#Region "共通処理"

#Region "◆分割数テキスト  2013/09/12　追加."
    ''' <summary>
    ''' Accepts the division count only if each divided piece of the station interval is at least
    ''' DivLen metres. Example: interval 20 with count 4 gives pieces of 5, so if DivLen were 10 the
    ''' count is refused. On refusal focus stays in the box (e.Cancel) and the text reverts to
    ''' SokDivN, so a rejected count is never kept; non-numeric text in either box takes the catch
    ''' path with the same revert.
    ''' </summary>
    Private Sub Tb_SokDivN_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Tb_SokDivN.Validating

        ''測点分割区間長チェック(V1.7no1)で追加
        Dim Snum As Integer '分割数
        Dim Slen As Double  '測点間距離
        Try
            Snum = Integer.Parse(Tb_SokDivN.Text)
            Slen = Double.Parse(Tb_StenLen.Text)

            ' Testing Snum = 0 first with OrElse matters: Slen / 0 gives Infinity or NaN, and
            ' neither compares below DivLen, so a zero count would otherwise pass.
            If Snum = 0 OrElse Slen / Snum < DivLen Then
                Line_Lb_Msg("測点分割の最小区間が " &
                            DivLen.ToString &
                            "m 以上になるように、分割数を設定してください。OK?" &
                            vbCrLf & vbCrLf &
                            DivLen.ToString &
                            "m 未満で計算したい区間は、任意測点で計算してください。",
                            MessageControl.通常ｴﾗｰ)
                e.Cancel = True
                Tb_SokDivN.Text = SokDivN.ToString
                Exit Sub
            End If
            ' Only a count that passed the check marks the form as changed.
            SaveFlg = True
        Catch ex As Exception
            Line_Lb_Msg("測点間分割数の入力に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
            e.Cancel = True
            Tb_SokDivN.Text = SokDivN.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Enter, and any key that is neither a digit nor a control character such as Backspace, is
    ''' swallowed and also moves focus to Bt_calc. A stray letter therefore leaves the box just as
    ''' Enter does, and moving focus raises the Validating handler above.
    ''' </summary>
    Private Sub Tb_SokDivN_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_SokDivN.KeyPress
        'テキストボックスに数値以外が入力された場合、入力を無効にする
        'Enterキー時　検討の次の処理の移動
        If e.KeyChar = vbCr OrElse
           (Char.IsDigit(e.KeyChar) = False AndAlso Char.IsControl(e.KeyChar) = False) Then
            'Enterキーの処理を完了したとする
            Bt_calc.Select()
            e.Handled = True
        End If
    End Sub

#End Region
#Region "◆位置説明"

    ''' <summary>
    ''' A change to any of the position radio buttons only sets SaveFlg; nothing is recalculated
    ''' here.
    ''' </summary>
    Private Sub Rb_位置_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        Rb_座標位置.CheckedChanged, Rb_ｸﾘｯｸ位置.CheckedChanged, Rb_直線.CheckedChanged, _
        Rb_単曲線.CheckedChanged, Rb_IP座標位置.CheckedChanged, Rb_IPｸﾘｯｸ位置.CheckedChanged
        '変更フラグ
        SaveFlg = True
    End Sub

#End Region

#Region "◆Dgview行番号描画 (No1.7_41)追加"
    ''' <remarks>Headの空欄に０～と数字を入れる</remarks>
    '行を削除したり、追加したりしたら、行番号がずれるため。描画のときに行番号をセットする
    Private Sub DGView_LineNo_Add(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles _
        DGView_線形.CellPainting, DGView_標高.CellPainting, DGView_幅員.CellPainting, DGView_任意.CellPainting, DGView_結果.CellPainting, BrakeGrid.CellPainting
        ' Row header cells have ColumnIndex -1. The column header row (RowIndex -1) and the
        ' top-left corner are left to default painting.
        Try
            '行ヘッダセルに縦棒描画ルーチンを移動 (No1.7_41)追加
            If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
                'セルを描画する
                e.Paint(e.ClipBounds, DataGridViewPaintParts.All)

                ' Inset by 2 pixels on each side so the right-aligned number clears the header
                ' border; row index 0 is drawn as 1, index 1 as 2, and so on.
                Dim rect As Rectangle = e.CellBounds
                rect.Inflate(-2, -2)
                'セルの値を描画する
                TextRenderer.DrawText(e.Graphics,
                                      (e.RowIndex + 1).ToString,
                                      e.CellStyle.Font,
                                      rect,
                                      e.CellStyle.ForeColor,
                                      TextFormatFlags.VerticalCenter Or TextFormatFlags.Right)

                '描画が完了したことを知らせる
                e.Handled = True
            End If

        Catch ex As Exception
            ' A painting error is shown on the message label instead of leaving the paint event.
            Line_Lb_Msg(ex.Message & " DGView_LineNo_Add", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

#End Region

#Region "◆再計算"

    ''' <summary>
    ''' Runs after a cell of the alignment or brake grid has been accepted. For the alignment grid
    ''' it recalculates only when CellValidating set CalcFlg, meaning the cell was edited and passed
    ''' every check. For the sender named DGView_ﾌﾞﾚｰｷ it rebuilds the brake points from BrakeGrid,
    ''' applies them to OutXYZ through KSten_Set with the interval from Tb_StenLen, and stores the
    ''' result with DGViewStock.Cange_Val_Set.
    ''' </summary>
    Private Sub DGView_線形_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles _
       DGView_線形.CellValidated, BrakeGrid.CellValidated
        '＜ DGView最終処理（変更確定）＞
        If DGVEvWorkFlg Then
            Try

                If sender Is Nothing Then Exit Sub
                With CType(sender, DataGridView)
                    '再計算
                    If CalcFlg AndAlso .Name = "DGView_線形" Then
                        ' CHG is passed on to CalcCenter and DGView_Clear inside the
                        ' recalculation.
                        DGView_線形_再計算(Operation.CHG)
                        SaveFlg = True      '図面保存可能（SAVEボタン表示）
                    End If
                    'ブレーク変更時、OutXYZに反映
                    If .Name = "DGView_ﾌﾞﾚｰｷ" Then
                        ' Double.Parse throws on an empty or non-numeric interval box; the catch
                        ' then reports it and the brake change is not applied to OutXYZ.
                        Dim KTanI As Double = Double.Parse(Tb_StenLen.Text)   '拡幅t単位
                        Dim Brk() As Point3D
                        Dim BsBrk As BindingSource
                        BsBrk = CType(BrakeGrid.DataSource, BindingSource)
                        Brk = BSource_to_xyz(BsBrk, LineCal.ﾌﾞﾚｰｷ)
                        ''kisoku鏡関係をセット
                        KSten_Set(OutXYZ, Tb_距離測点.Text, Cb_測点関係.SelectedIndex, KTanI, Brk)

                        '値をStockへセット
                        DGViewStock.Cange_Val_Set(OutXYZ, KTanI, Brk)
                    End If

                    ''移動中かを確認して、移動中ならCurrColへ移動
                    If _lineMoveFlag AndAlso .Name = "DGView_線形" Then
                        ''最終行
                        DGView_線形.CurrentCell = DGView_線形(2, DGView_線形.CurrentCell.RowIndex)
                    End If
                End With
            Catch ex As Exception
                Line_Lb_Msg(ex.Message & " DGView_線形_CellValidated", MessageControl.異常ｴﾗｰ)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Checks one edited cell of the alignment or brake grid by column name. On any failure it
    ''' shows a message, calls CancelEdit to restore the old value and sets e.Cancel to keep focus
    ''' in the cell. CalcFlg is cleared first, so a refused or unedited cell never triggers
    ''' recalculation in CellValidated. The new-row line and cells that were not changed return at
    ''' once.
    ''' </summary>
    Private Sub DGView_線形ﾌﾞﾚｰｷ_CellValidating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles _
        DGView_線形.CellValidating, BrakeGrid.CellValidating
        If DGVEvWorkFlg Then
            '再計算Flag 
            CalcFlg = False
            Try
                If sender Is Nothing Then Exit Sub
                With CType(sender, DataGridView)
                    _lineMoveFlag = False
                    '最終行は無視
                    If e.RowIndex = .NewRowIndex OrElse .IsCurrentCellDirty = False Then Exit Sub

                    'TOPコントロールから値を取得
                    Select Case .Columns(e.ColumnIndex).Name
                        Case "IP点名"
                            ' An empty IP point name is refused before the duplicate-name check
                            ' runs.
                            If e.FormattedValue = "" Then
                                Line_Lb_Msg("入力に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                .CancelEdit()
                                e.Cancel = True
                                Exit Select
                            End If
                            '同一ip点名は入力不可 (IP対応)追加
                            If DGSameSok_Chk_Line(CType(sender, DataGridView), e.FormattedValue.ToString) = Operation.NG Then
                                Line_Lb_Msg("同一IP点名は入力できません。OK?", MessageControl.通常ｴﾗｰ)
                                .CancelEdit()
                                e.Cancel = True
                                Exit Select
                            End If
                            ' When Same_Sten_Get_Tbl returns points for this name, the first
                            ' point's station, x and y are written into this cell and the two
                            ' columns to its right. The IP name column must therefore be followed
                            ' directly by x and then y.
                            Dim Oxyz() As Point3D = Same_Sten_Get_Tbl(Z1xlapp, e.FormattedValue.ToString)
                            If Not Oxyz Is Nothing Then
                                ''測点もったら 
                                DGView_線形.Item(e.ColumnIndex, e.RowIndex).Value = Oxyz(0).sten
                                '' x
                                DGView_線形.Item(e.ColumnIndex + 1, e.RowIndex).Value = Oxyz(0).x
                                '' y
                                DGView_線形.Item(e.ColumnIndex + 2, e.RowIndex).Value = Oxyz(0).y

                                ''移動中かを確認して、移動中なら行末はCurrColへ移動
                                If DGView_線形.CurrentCell.RowIndex = DGView_線形.RowCount - 1 Then _lineMoveFlag = True      'タブストップ移動Flag

                            End If
                        ' x and y only have to parse as Double, and negatives are allowed; an
                        ' empty value fails Double.Parse and is refused as well.
                        Case "x", "y"
                            '白紙のまま Tabを処理する場合もある
                            Dim Chk As Double
                            Try
                                '' x,y
                                Chk = Double.Parse(CStr(e.FormattedValue))
                            Catch ex As Exception
                                Line_Lb_Msg("入力値に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                .CancelEdit()
                                e.Cancel = True
                            End Try
                        ' R must parse and be zero or more; 0 is accepted.
                        Case "R"
                            '' R
                            Dim Chk As Double
                            Try
                                Chk = Double.Parse(CStr(e.FormattedValue))
                                If Chk < 0 Then
                                    Line_Lb_Msg("入力値に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                    .CancelEdit()
                                    e.Cancel = True
                                End If
                            Catch ex As Exception
                                Line_Lb_Msg("入力値に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                .CancelEdit()
                                e.Cancel = True
                            End Try

                        ' A value containing * is accepted only if the opposite A cell in the same
                        ' row has no *, so a row cannot hold * in both. The neighbour is found by
                        ' column offset, which needs 出側A directly right of 入側A. Any other value
                        ' must parse as a non-negative number.
                        Case "入側A", "出側A"
                            '' 入出側A
                            Dim StrTop As String = CStr(e.FormattedValue)
                            If StrTop.Contains("*") Then   ''左　に対象があるか？
                                Select Case .Columns(e.ColumnIndex).Name
                                    Case "入側A"
                                        ' Convert.ToString turns a Nothing or DBNull neighbour
                                        ' into an empty string, so Contains does not throw on an
                                        ' empty cell.
                                        Dim StrSub As String = Convert.ToString(.Item(e.ColumnIndex + 1, e.RowIndex).Value)
                                        If StrSub.Contains("*") Then
                                            Line_Lb_Msg("入力値に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                            .CancelEdit()
                                            e.Cancel = True
                                        End If

                                    Case "出側A"
                                        Dim Str As String = Convert.ToString(.Item(e.ColumnIndex - 1, e.RowIndex).Value)
                                        If Str.Contains("*") Then
                                            Line_Lb_Msg("入力値に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                            .CancelEdit()
                                            e.Cancel = True
                                        End If
                                End Select

                            Else
                                Dim Chk As Double
                                Try
                                    Chk = Double.Parse(CStr(e.FormattedValue))
                                    If Chk < 0 Then
                                        Line_Lb_Msg("入力値に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                        .CancelEdit()
                                        e.Cancel = True
                                    End If
                                Catch ex As Exception
                                    Line_Lb_Msg("入力値に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                    .CancelEdit()
                                    e.Cancel = True
                                End Try
                            End If
                        ' No測点 must be a positive integer not already in the brake grid. Example:
                        ' with stations 3 and 7 present, typing 7 is refused and 5 is accepted; 0
                        ' or -2 fails the range check, and 1.5 fails Integer.Parse and reaches the
                        ' catch.
                        Case "No測点"
                            If e.FormattedValue = "" Then
                                Line_Lb_Msg("入力に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                .CancelEdit()
                                e.Cancel = True
                                Exit Select

                            End If
                            Dim Chk As Integer
                            Try
                                Chk = Integer.Parse(CStr(e.FormattedValue))
                                If Chk <= 0 Then
                                    Line_Lb_Msg("入力値に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                    .CancelEdit()
                                    e.Cancel = True
                                    Exit Select
                                End If
                                ' The brake points are rebuilt from the grid's own BindingSource.
                                ' Rows without a station are skipped, and a stored station that is
                                ' not an integer makes Integer.Parse throw, which is reported as
                                ' an input error.
                                Dim slif As BindingSource
                                slif = CType(.DataSource, BindingSource)
                                Dim Bdg() As Point3D = BSource_to_xyz(slif, LineCal.ﾌﾞﾚｰｷ)
                                For I As Integer = 0 To Bdg.Length - 1
                                    If Bdg(I).sten Is Nothing Then Continue For
                                    If Chk = Integer.Parse(Bdg(I).sten) Then
                                        Line_Lb_Msg("同一測点は入力できません。OK?", MessageControl.通常ｴﾗｰ)
                                        .CancelEdit()
                                        e.Cancel = True
                                        Exit For
                                    End If
                                Next
                            Catch ex As Exception
                                Line_Lb_Msg("入力値に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                .CancelEdit()
                                e.Cancel = True
                            End Try
                        ' The distance must be strictly positive; 0 is refused.
                        Case "測点間距離"
                            Dim Chk As Double
                            Try
                                Chk = Double.Parse(CStr(e.FormattedValue))
                                If Chk <= 0 Then
                                    Line_Lb_Msg("入力値に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                    .CancelEdit()
                                    e.Cancel = True
                                End If
                            Catch ex As Exception
                                Line_Lb_Msg("入力値に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                .CancelEdit()
                                e.Cancel = True
                            End Try
                    End Select
                    'キャンセル時の取消
                    If e.Cancel Then
                        ' CancelDGV records the name of the grid that refused the edit.
                        CancelDGV = .Name
                    Else
                        ' Accepted brake edits reach this point too but never set CalcFlg, so
                        ' CellValidated does not recalculate for them.
                        If .Name = DGView_線形.Name Then CalcFlg = True  '再計算実行 (線形時のみ)
                        'Undo一度でも値を確定したらsave
                        UndoEntFlg = True
                    End If
                End With
            Catch ex As Exception
                Line_Lb_Msg(ex.Message & " DGView_線形ﾌﾞﾚｰｷ_CellValidating", MessageControl.異常ｴﾗｰ)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the centre line with CalcCenter, then rebuilds the arbitrary, elevation and width
    ''' grids against the new OutXYZ while keeping the rows the user entered. The grids' current
    ''' contents are read into point arrays before DGView_Clear empties them and are handed back to
    ''' Dg_Cb_Set, so that capture must come first. DGVEvWorkFlg stays False for the whole run so
    ''' that filling the grids does not fire the cell handlers, and Finally restores it, together
    ''' with the NUN state, even if a step throws.
    ''' </summary>
    Private Sub DGView_線形_再計算(ByVal Pat As Operation)
        Try
            _lineOperationState = Operation.RUN
            DGVEvWorkFlg = False
            ''再処理 タブ切替とは関係なく実施
            Dim CelCapSet(1) As String
            Dim SSyo As BindingSource
            Dim SOfHig As BindingSource
            Dim ShdH As BindingSource

            SSyo = CType(DGView_標高.DataSource, BindingSource)    ''標高
            SOfHig = CType(DGView_幅員.DataSource, BindingSource)    ''オフセット高
            ShdH = CType(DGView_任意.DataSource, BindingSource)

            CelCapSet(0) = Cb_測点関係.Text
            CelCapSet(1) = Tb_距離測点.Text

            CalcCenter(Pat)                                        ''中心線再計算
            ' If CalcCenter produced no points, nothing is rebuilt; the Finally block still
            ' restores the flags.
            If OutXYZ Is Nothing Then
                _lineOperationState = Operation.NUN      ''run ope end
                Exit Sub
            End If
            Dim KTanI As Double = Double.Parse(Tb_StenLen.Text)   '拡幅t単位

            ' Brake points are applied only when a station relation is selected; SelectedIndex -1
            ' means none is.
            If Cb_測点関係.SelectedIndex >= 0 Then
                ''kisoku鏡関係をセット
                Dim Brk() As Point3D
                Dim BsBrk As BindingSource
                BsBrk = CType(BrakeGrid.DataSource, BindingSource)
                Brk = BSource_to_xyz(BsBrk, LineCal.ﾌﾞﾚｰｷ)
                KSten_Set(OutXYZ, Tb_距離測点.Text, Cb_測点関係.SelectedIndex, KTanI, Brk)
            End If


            ''kisoku鏡関係をセット
            '値を一旦削除
            Dim SSoksind() As Point3D = BSource_to_xyz(ShdH, LineCal.任意)
            Dim Soki() As Point3D = BSource_to_xyz(SSyo, LineCal.標高)
            Dim SKfK() As Point3D = BSource_to_xyz(SOfHig, LineCal.幅員)

            DGView_Clear(Operation.CHG)

            ''傾きを調整　　セル幅も復帰 FIX
            Dg_Cb_Set(OutXYZ, DGView_任意, SSoksind, LineCal.任意)
            ' Each grid is refilled from OutXYZ plus its own saved rows, using the LineCal kind
            ' that matches that grid.
            Dg_Cb_Set(OutXYZ, DGView_標高, Soki, LineCal.標高)
            Dg_Cb_Set(OutXYZ, DGView_幅員, SKfK, LineCal.幅員)
            ''(No17)追？
            Set_測点関係(CelCapSet)

            ''タブストップ測点計算(V1.4no9)　TOP
            Calc_Sten_Set(OutXYZ, Operation.TOP)

            ''タブストップ測点計算(V1.4no9)　BottOM
            Calc_Sten_Set(OutXYZ, Operation.BOT)

            _lineOperationState = Operation.NUN      ''run ope end

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " DGView_線形_Leave", MessageControl.異常ｴﾗｰ)
        Finally
            _lineOperationState = Operation.NUN      ''run ope end
            DGVEvWorkFlg = True
        End Try
    End Sub

#End Region

#Region "タブ設定処理"
    ''' <summary>
    ''' Tab pages can be switched only while TabChgFlg is True. DGView_CellValidating sets it from
    ''' WErrFlg whenever a column-0 cell of the station grids is validated.
    ''' </summary>
    Private Sub Tb_Ctl_ﾃﾞｰﾀ_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles DataTabControl.Selecting
        If TabChgFlg = False Then
            e.Cancel = True
        End If
    End Sub

#End Region

#Region "DGView"
    ''' <summary>
    ''' Validates cells of the elevation, width and arbitrary grids. Column 0 holds the station
    ''' combo. When OutXYZ has points, this handler runs the CellEndEdit station checks directly and
    ''' allows tab changes only if no error was raised. Other columns are checked by name: values
    ''' must parse as Double, and some columns have extra range rules.
    ''' </summary>
    Private Sub DGView_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles _
        DGView_標高.CellValidating, DGView_幅員.CellValidating, DGView_任意.CellValidating
        If DGVEvWorkFlg Then
            Try
                If sender Is Nothing Then Exit Sub
                With CType(sender, DataGridView)
                    If e.ColumnIndex = 0 Then
                        ''0列はtab切替のみ 入力はcell内でコントロール
                        If Not OutXYZ Is Nothing Then
                            If OutXYZ.Length > 0 Then

                                ''NO ERR 操作選択ができる

                                DGView_CellEndEdit(sender, Nothing)
                                If WErrFlg = Operation.NG Then
                                    '' '' NG Flagがtrueなら計算せず
                                    .CancelEdit()
                                    e.Cancel = True
                                    TabChgFlg = False
                                Else
                                    TabChgFlg = True

                                End If
                            End If

                        ' Reached only when OutXYZ is Nothing; an empty but non-Nothing OutXYZ
                        ' takes neither branch. This compares the first row's column-0 edited
                        ' value, not the current cell, so any column-0 edit is refused while row 0
                        ' shows a station.
                        ElseIf .Item(0, 0).EditedFormattedValue <> "" Then
                            .CancelEdit()
                            e.Cancel = True
                            Line_Lb_Msg("線形ﾃﾞｰﾀを設定してから、入力を行ってください。OK?", MessageControl.通常ｴﾗｰ)
                        End If
                    Else
                        Try

                            If e.RowIndex = .NewRowIndex OrElse .IsCurrentCellDirty = False Then Exit Sub


                            'TOPコントロールから値を取得
                            Select Case .Columns(e.ColumnIndex).Name
                                ' Elevations, gradients and offset heights may be negative; they
                                ' only need to parse.
                                Case "標高", "左勾配", "右勾配", "左ｵﾌｾｯﾄ高", "右ｵﾌｾｯﾄ高"
                                    Dim Chk As Double
                                    Try
                                        ''x,y
                                        Chk = Double.Parse(CStr(e.FormattedValue))
                                    Catch ex As Exception
                                        Line_Lb_Msg("入力値に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                        .CancelEdit()
                                        e.Cancel = True
                                    End Try
                                ' The vertical-curve value must be zero or more.
                                Case "ﾊﾞｰﾁｶﾙ"
                                    Dim Chk As Double
                                    '＜バーチカルトラバース＞
                                    Try
                                        Chk = Double.Parse(CStr(e.FormattedValue))
                                        If Chk < 0 Then
                                            Line_Lb_Msg("入力値に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                            .CancelEdit()
                                            e.Cancel = True
                                        End If
                                    Catch ex As Exception
                                        Line_Lb_Msg("入力値に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                        .CancelEdit()
                                        e.Cancel = True
                                    End Try

                                ' Widths may be left empty. A value that is entered must be zero
                                ' or more.
                                Case "左幅員", "右幅員", "左幅", "右幅"
                                    ''<幅員・幅>
                                    If e.FormattedValue = "" Then
                                        Exit Select
                                    End If
                                    Dim Chk As Double
                                    Try
                                        Chk = Double.Parse(CStr(e.FormattedValue))
                                        If Chk < 0 Then
                                            Line_Lb_Msg("入力値に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                            .CancelEdit()
                                            e.Cancel = True
                                        End If
                                    Catch ex As Exception
                                        Line_Lb_Msg("入力値に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                        .CancelEdit()
                                        e.Cancel = True
                                    End Try

                                ' The height pattern must be the whole number 0, 1 or 2. CStr(Chk)
                                ' turns 1.5 into "1.5", which Integer.Parse rejects, so fractional
                                ' input ends in the catch. Example: "2.0" becomes 2 and passes,
                                ' "3" fails the upper bound, and "-1" fails ChkInt < 0.
                                Case "左高ﾊﾟﾀｰﾝ", "右高ﾊﾟﾀｰﾝ"
                                    '<幅員・幅>
                                    Dim Chk As Double
                                    Dim ChkInt As Integer
                                    Try
                                        Chk = Double.Parse(CStr(e.FormattedValue))
                                        ChkInt = Integer.Parse(CStr(Chk))
                                        If ChkInt <> Chk Or ChkInt < 0 Or ChkInt > 2 Then
                                            Line_Lb_Msg("入力値に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                            .CancelEdit()
                                            e.Cancel = True
                                        End If
                                    Catch ex As Exception
                                        Line_Lb_Msg("入力値に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                        .CancelEdit()
                                        e.Cancel = True
                                    End Try
                            End Select

                        Catch ex As Exception
                            Line_Lb_Msg(ex.Message & " DGView_CellValidating1", MessageControl.異常ｴﾗｰ)
                        End Try

                    End If
                    'キャンセル時の取消
                    If e.Cancel Then
                        ' Unlike the alignment grid, a refused edit here also clears UndoEntFlg,
                        ' while an accepted one sets both SaveFlg and UndoEntFlg. A column-0
                        ' refusal from WErrFlg takes the same path.
                        CancelDGV = .Name
                        UndoEntFlg = False
                    Else
                        'Undo一度でも値を確定したらsave
                        SaveFlg = True
                        UndoEntFlg = True

                    End If
                End With
            Catch ex As Exception
                Line_Lb_Msg(ex.Message & " DGView_CellValidating0", MessageControl.異常ｴﾗｰ)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Finishes an edit on any grid. It first resets WErrFlg to OK and, unless a recalculation is
    ''' running, stores the current row index in the Height of WCell(0) and WCell(1); alignment and
    ''' brake grids stop there. For column 0 of the other grids it takes the typed station from
    ''' _gridComboEditor. Except on the arbitrary grid, it refuses a repeated station name and a
    ''' station at the same distance as another. It then checks the text with CbText_Chk and writes
    ''' it into the cell. Any refusal empties the editor text and sets WErrFlg to NG, which after
    ''' the Try also sets CancelDGV.
    ''' </summary>
    Private Sub DGView_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles _
        DGView_標高.CellEndEdit, DGView_幅員.CellEndEdit, DGView_任意.CellEndEdit, DGView_線形.CellEndEdit, BrakeGrid.CellEndEdit
        Dim DgW As DataGridView = Nothing   ''units
        If DGVEvWorkFlg Then
            Try
                '＜ DGView編集終了処理（共通処理）＞
                'CellLeave時に再計算

                WErrFlg = Operation.OK       '' クリア時エラー
                ''削除ｰｸﾘｱー測点処理中の操作防止(V1.6no31)
                'sダウンアロー選択をせずうに点線で計算を開始させてからタブ移動すると操作が可能なため
                DgW = CType(sender, DataGridView)
                If _lineOperationState <> Operation.RUN Then
                    WCell(0).Height = DgW.CurrentCell.RowIndex
                    WCell(1).Height = DgW.CurrentCell.RowIndex

                End If

                If (DgW.Name = "DGView_線形" OrElse DgW.Name = "DGView_ﾌﾞﾚｰｷ") Then Exit Try   ''計算は線形を除く

                If DgW.CurrentCell.ColumnIndex = 0 AndAlso Not _gridComboEditor Is Nothing Then     '同一測点も有り得る
                    ' An empty entry on the last row is left uncommitted, and _gridComboEditor is
                    ' not reset on this path.
                    If _gridComboEditor.EditingControlFormattedValue = "" Then
                        ''無入力 且つ　最終行なら終了
                        If DgW.Rows.Count = DgW.CurrentCell.RowIndex + 1 Then
                            Exit Try      ''前処理でcommitされない(後で)
                        End If
                    End If
                    'controlより 0列目(sten取得） 0list切替Flag 1Olditem
                    Dim cb As DataGridViewComboBoxColumn
                    cb = CType(DgW.Columns(0), DataGridViewComboBoxColumn)

                    ''測点名チェック
                    If DgW.Name <> "DGView_任意" Then
                        If DGSameSok_Chk(CType(sender, DataGridView), _gridComboEditor) = Operation.NG Then
                            Line_Lb_Msg("同一測点名は入力できません。OK?", MessageControl.通常ｴﾗｰ)
                            _gridComboEditor.EditingControlFormattedValue = ""
                            WErrFlg = Operation.NG        'エラー確定
                            Exit Try
                        End If

                        ''測点幅チェック 2013/08/31　追加
                        Dim Tanl As Double = Double.Parse(Tb_StenLen.Text)   '拡幅t単位

                        Dim Sokind() As String = Nothing
                        ' DGsameSok_Chk_SokLen uses the interval from Tb_StenLen and OutXYZ, and
                        ' fills Sokind with the two station names that fall at the same distance;
                        ' the message shows both names.
                        If DGsameSok_Chk_SokLen(CType(sender, DataGridView), _gridComboEditor, Tanl, OutXYZ, Sokind) = Operation.NG Then
                            If Sokind Is Nothing OrElse Sokind(0) = "" Then
                                '編集中の測点は削除されている為、メッセージを出して測点を消すだけに
                                Line_Lb_Msg("測点の入力に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                _gridComboEditor.EditingControlFormattedValue = ""
                            Else
                                Line_Lb_Msg("測点 " & Sokind(0) & " と " & Sokind(1) & " は、同一距離です。" & vbCrLf & _
                                            "複数の同一距離測点を入力することはできません。OK?", MessageControl.通常ｴﾗｰ)
                                _gridComboEditor.EditingControlFormattedValue = ""
                            End If
                            WErrFlg = Operation.NG        'エラー確定
                            Exit Try
                        End If
                    End If
                    If _gridComboEditor.EditingControlFormattedValue <> "" Then
                        ''コントロール入力値チェック

                        Select Case CbText_Chk(_gridComboEditor, cb)
                            Case Operation.OK
                                ''pass
                            Case Operation.ADD
                                ' A name that CbText_Chk reports as new is added to the column's
                                ' Items before being written, because a combo-box cell raises a
                                ' data error for a value missing from its list.
                                cb.Items.Add(_gridComboEditor.EditingControlFormattedValue)
                            Case Operation.NG
                                'エラー
                                Line_Lb_Msg("測点の入力に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                                _gridComboEditor.EditingControlFormattedValue = ""
                                WErrFlg = Operation.NG        'エラー確定
                                Exit Try
                        End Select

                        ''値が変わっていてかつ無入力でない場合書き込み

                        DgW.CurrentCell.Value = _gridComboEditor.Text
                        SaveFlg = True
                    End If

                    ' Reset only here, after every check has passed; each Exit Try above leaves
                    ' the editor reference in place.
                    _gridComboEditor = Nothing
                End If
            Catch ex As Exception
                Line_Lb_Msg(ex.Message & " DGView_CellEndEdit", MessageControl.異常ｴﾗｰ)
            End Try
            ''削除ｰｸﾘｱー時
            If WErrFlg = Operation.NG Then CancelDGV = DgW.Name
        End If

    End Sub

    ''' <summary>
    ''' Records the text and the cell object of the alignment cell just entered into LVCell.
    ''' Recording is skipped while a recalculation is running, so cells selected during the rebuild
    ''' are not stored, and any error here is ignored without a message.
    ''' </summary>
    Private Sub DGView_線形_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGView_線形.CellEnter
        If DGVEvWorkFlg Then
            Try
                '検討フォーカスクリア処理
                If sender Is Nothing Then Exit Sub
                ''処理中なら終了
                If _lineOperationState = Operation.RUN Then Exit Sub
                ''開始時と終了時の結果が異なるか比較
                LVCell.Text = CStr(DGView_線形.CurrentCell.Value)
                LVCell.Cell = DGView_線形.CurrentCell
            Catch ex As Exception
            End Try
        End If
    End Sub

#End Region

#End Region

End Class
