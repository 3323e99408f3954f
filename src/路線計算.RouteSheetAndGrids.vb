' Handles the route-calculation form's sheet selection and station-distance input. Choosing a
' route sheet reads its rows from the workbook and splits them by ctrl0 code into alignment,
' elevation, width, brake, arbitrary-station and setting rows. Those rows go into the five grids
' and the text boxes, and the DGViewStock snapshot is rebuilt from them. A station distance
' accepted on Enter or on leaving the box re-derives stations through KSten_Set and updates that
' snapshot. OutXYZ, DGViewStock, MsgDspPat and DGVEvWorkFlg are shared by these handlers. An
' unknown or new sheet name goes to Cb_路線ｼｰﾄ_Msg, which picks a free numbered name and marks the
' operation as new.
Option Explicit On
Imports IxleVan.路線計算部品
Imports IxleVan.関数

Partial Public Class 路線計算
    Inherits CommonForm

    ''' <summary>
    ''' Cleared on every sheet selection; after CalcCenter runs it is the table handed to KSten_Set,
    ''' read for the combo items in Dg_Cb_Set and checked by LineData_Chk.
    ''' </summary>
    Friend OutXYZ() As Point3D                                  '計算・再計算後のデーターテーブル（出力）
    ''' <summary>
    ''' Only ever reset to Nothing here, at the start of each sheet selection.
    ''' </summary>
    Friend OutData() As Point3D                                 '最初の取込時のデータテーブル
    ''' <summary>
    ''' Set to Operation.NEWW by Cb_路線ｼｰﾄ_Msg once a name that does not exist yet is accepted for
    ''' creation.
    ''' </summary>
    Dim _sheetOperation As Operation                            'ｼｰﾄの新規・更新区分
    ''' <summary>
    ''' Assigned only when the name is generated from 新規ｼｰﾄ; a typed new name leaves it unchanged.
    ''' </summary>
    Dim MakeShtName As String                                   '新規作成するｼｰﾄ名
    ''' <summary>
    ''' This table and OffsetPoints are both reset to Nothing at the start of every sheet selection.
    ''' </summary>
    Dim _verticalSortedData() As Point3D                        '最終取込予定"PのIP点"データーテーブル
    Dim OffsetPoints() As Point3D                               '最終取込予定"PのIP点以外"データーテーブル
    ''' <summary>
    ''' Assigned -999 cast to LineCurveFlag after a sheet load that needed no IP-name notice.
    ''' </summary>
    Dim CadDrawMode As LineCurveFlag                            '起動からLogic終了時（ｷｬﾝｾﾙﾎﾞﾀﾝ押下時）の操作モードを保持
    ''' <summary>
    ''' Holds the name of the control to refocus after the message is dismissed, e.g. "Tb_距離測点" or
    ''' "Cb_路線ｼｰﾄ" as set below.
    ''' </summary>
    Dim MsgDspPat As String                                     'メッセージ表示後、終了時に行うフォーカス移動コントロールを保持
    ''' <summary>
    ''' Held False while a sheet is loaded into the grids and set True again in that handler's
    ''' Finally block, so it is restored on every exit path.
    ''' </summary>
    Dim DGVEvWorkFlg As Boolean                                 'ﾃﾞｰﾀｸﾞﾘｯﾄﾞのｲﾍﾞﾝﾄ処理有無
    ''' <summary>
    ''' Rebuilt on each sheet selection from the loaded tables and updated through Cange_Val_Set
    ''' when a new station distance is accepted.
    ''' </summary>
    Dim DGViewStock As DGViewStock                              'DGView内ｽﾄｯｸ変数
    ''' <summary>
    ''' Captured on entering Tb_距離測点, compared in Validating to skip unchanged text, and written
    ''' back when an entry is rejected.
    ''' </summary>
    Dim TmpTbTex As String                                      '処理キャンセル時の元の値を一時保存

#Region " 測点関係_Chk 測点関係の系Check "
    '    【機能】:測点関係の系Check
    '    【戻値】:True　：OK
    '    　　　：False　：NG
    Private Function 測点関係_Chk() As Boolean

        Dim OK_NG As Operation
        測点関係_Chk = False
        ' Returns True only when Chk_測点関係_Cb reports OK and StenLen_Get accepts Tb_距離測点; any other
        ' combo result falls out of the Select with False.
        Try
            ' An exception raised inside this inner block is caught here without a message and
            ' leaves the result False.
            Try
                Select Case Chk_測点関係_Cb(Cb_測点関係.Text)
                    Case Operation.OK
                        StenLen_Get(Tb_距離測点.Text, 1, Operation.ALL, OK_NG)
                        If OK_NG = Operation.NG Then
                            ' Leaves the inner Try with the result still False.
                            Exit Try
                        End If
                        測点関係_Chk = True
                End Select
            Catch ex As Exception
            End Try

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " 測点関係_Chk", MessageControl.異常ｴﾗｰ)
        End Try
    End Function
#End Region

#Region " 再計算処理部 "

#Region "測点関係・測点距離　Validating処理"
    '[機能]　:測点関係・測点距離　入力開始時の値を保持
    '[引数]　: sender - ByVal As System.Object -I - ｺﾝﾄﾛｰﾙ(TextBoxﾀｲﾌﾟ)
    '           e - As System.EventArgs  -I - ｲﾍﾞﾝﾄ引数
    Private Sub Tb_距離測点_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tb_距離測点.Enter
        ' Baseline for the Validating check and for restoring the text after a rejected entry.
        TmpTbTex = Tb_距離測点.Text
    End Sub

    '[機能]　:測点関係・測点距離　入力Validatingイベント
    '[引数]　: sender - ByVal As System.Object -I - ｺﾝﾄﾛｰﾙ(TextBoxﾀｲﾌﾟ)
    '           e - As System.ComponentModel.CancelEventArgs  -I - ｲﾍﾞﾝﾄ引数
    Private Sub Tb_距離測点_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Tb_距離測点.Validating
        ' Skipping the check while the exit button has focus lets the form close without
        ' validating.
        If Bt_終了.Focused Then Exit Sub                             '検証に終了ボタンを選択している場合
        ' This also covers text just restored by a rejected KeyPress, so a bad value is not
        ' re-checked on leaving.
        If TmpTbTex = Tb_距離測点.Text Then Exit Sub                 '入力変更がない場合
        Try
            ' Reuses the Enter-key path of KeyPress, so leaving the box and pressing Enter check
            ' and apply the value the same way.
            Dim ee As New KeyPressEventArgs(ChrW(Keys.Enter))
            Call Tb_距離測点_KeyPress(sender, ee)

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Tb_距離測点_Validating", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    '[機能]　:測点関係・測点距離　ｷｰ入力処理
    '[引数]　: sender - ByVal As System.Object -I - ｺﾝﾄﾛｰﾙ(TextBoxﾀｲﾌﾟ)
    '          e - As System.Windows.Forms.KeyPressEventArgs  -I - ｲﾍﾞﾝﾄ引数
    Private Sub Tb_距離測点_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_距離測点.KeyPress
        Dim ret As Operation
        Try
            ' Only Enter (vbCr) triggers the check; other keys return before e.Handled is set, so
            ' they are typed normally.
            If Not e.KeyChar = vbCr Then Exit Sub
            ' The result comes back through the last argument; NG means the text failed the syntax
            ' or range check.
            StenLen_Get(Tb_距離測点.Text, 1, Operation.ALL, ret)                                  '測点距離の文法,数値範囲Chk
            If ret = Operation.NG Then
                Line_Lb_Msg("No測点の入力に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
                ' After the text is restored, a later Validating sees no change and skips the
                ' check.
                Tb_距離測点.Text = TmpTbTex
                CancelDGV = ""
                MsgDspPat = "Tb_距離測点"                                                        'ﾒｯｾｰｼﾞOK押下時ｶｰｿﾙ位置Set
            Else
                ' Set only on the accepted path, before stations are re-derived.
                SaveFlg = True
                DGView_線形.Select()                                                            'ｶｰｿﾙを線形に移す
                ' Double.Parse throws if Tb_StenLen is not numeric; the Catch below reports it and
                ' the remaining steps are skipped.
                Dim B_StenLen As Double = Double.Parse(Tb_StenLen.Text)                          'ﾀﾞｲｱﾛｸﾞ測点間隔
                ' Brake points are read back from BrakeGrid's BindingSource, so edits made in that
                ' grid are included.
                Dim F_Brak() As Point3D = BSource_to_xyz(CType(BrakeGrid.DataSource, BindingSource), LineCal.ﾌﾞﾚｰｷ)
                ' KSten_Set gets OutXYZ, the new distance text, the selected station-relation
                ' index, the spacing and the brake points; the stock snapshot is then updated with
                ' the same table, spacing and brake points.
                KSten_Set(OutXYZ, Tb_距離測点.Text, Cb_測点関係.SelectedIndex, B_StenLen, F_Brak)
                DGViewStock.Cange_Val_Set(OutXYZ, B_StenLen, F_Brak)                              'DGView内ｽﾄｯｸ変更後の処理
            End If
            ' Marks the Enter key as consumed on both the rejected and the accepted path.
            e.Handled = True

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Tb_距離測点_KeyPress", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub
#End Region

#Region " シート名コンボボックス変更処理 "
    '[機能]　:Cb_路線ｼｰﾄ:Validating処理
    '[引数]　: sender - ByVal As System.Object  -I - ｺﾝﾄﾛｰﾙ(ComboBoxﾀｲﾌﾟ)
    Private Sub Cb_路線ｼｰﾄ_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RouteSheetComboBox.Validating
        Try
            If Bt_終了.Focused Then Exit Sub                              '検証に終了ボタンを選択している場合
            ' A result of -9 means the name is not a sheet in Z1xlapp; it is the only result
            ' rejected here.
            Dim ret As Integer = ShtExist_Chk(Z1xlapp, RouteSheetComboBox.Text)   'ｼｰﾄ存在Chk 
            If ret = -9 Then
                Line_Lb_Msg("使用路線ｼｰﾄ名に誤りがあります。" & vbCrLf & _
                            "ｼｰﾄ名を訂正してください。OK?", MessageControl.通常ｴﾗｰ)
                ' Cancelling keeps focus on the combo; setting index 0 raises SelectedIndexChanged
                ' when the selection actually changes.
                e.Cancel = True
                RouteSheetComboBox.SelectedIndex() = 0
                MsgDspPat = "Cb_路線ｼｰﾄ"                               'ﾒｯｾｰｼﾞOK押下時ｶｰｿﾙ位置set
                Exit Sub
            End If

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Cb_路線ｼｰﾄ_Validating", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    '[機能]　: Cb_路線ｼｰﾄ:ｷｰ入力処理
    '[引数]　: sender - ByVal As System.Object -I- ｺﾝﾄﾛｰﾙ(ComboBoxﾀｲﾌﾟ)
    '          e - As System.Windows.Forms.KeyPressEventArgs  -I - ｲﾍﾞﾝﾄ引数
    Private Sub Cb_路線ｼｰﾄ_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RouteSheetComboBox.KeyPress
        Try
            If e.KeyChar = vbCr Then
                ' Enter only moves focus to the spacing box; the sheet itself is loaded by
                ' SelectedIndexChanged.
                Tb_StenLen.Select()                                                                       '測点間隔にｶｰｿﾙ移動 
            End If
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Cb_路線ｼｰﾄ_KeyPress", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    '[機能]　:路線ｼｰﾄ名入力ｴﾗｰ発生時、処理方法を通知する
    Private Sub Cb_路線ｼｰﾄ_Msg()
        Try
            Dim ii As Integer                                               'ｶｳﾝﾀ
            Dim NewShtNm As String                                          '新規作成するｼｰﾄ名
            Dim FlgShift As Boolean                                         '新規作成するｼｰﾄ名(連番にした時にTrue)
            Dim TmpStr1 As String
            Dim TmpLen As Integer

            ' Compares the text with every item except the last; a match selects that item, which
            ' loads it through SelectedIndexChanged, and ends the routine.
            For ii = 1 To RouteSheetComboBox.Items.Count
                If CType(RouteSheetComboBox.Text = RouteSheetComboBox.Items(ii - 1) And _
                        Not (ii = RouteSheetComboBox.Items.Count), Boolean) Then         'nameとitem一致で最後の項目じゃない場合
                    RouteSheetComboBox.SelectedIndex() = ii - 1                          '一致した項目にｼｰﾄをSet
                    Exit Sub
                End If
            Next
            NewShtNm = RouteSheetComboBox.Text                                  '新規作成するｼｰﾄ名初期値
            ' Only the literal text 新規ｼｰﾄ gets an automatic name; any other unmatched text is used
            ' as typed.
            If NewShtNm = "新規ｼｰﾄ" Then                                        '新規の場合
                NewShtNm = "路線ｼｰﾄ"                                            'ｼｰﾄ名のｷｬﾗｸﾀｰ名
                FlgShift = True
                ' Tries 路線ｼｰﾄ, then 路線ｼｰﾄ1, 路線ｼｰﾄ2 and so on, and stops at the first name
                ' ShtExist_Chk does not report as existing; e.g. with 路線ｼｰﾄ and 路線ｼｰﾄ1 present,
                ' the suffix goes from empty to 1 to 2 and 路線ｼｰﾄ2 is chosen.
                Do While FlgShift                                               'ｼｰﾄ存在Chk、存在しない場合に新規作成ｼｰﾄとする
                    If ShtExist_Chk(Z1xlapp, NewShtNm) > 0 Then
                        TmpStr1 = NewShtNm.Replace("路線ｼｰﾄ", "")              'ｼｰﾄ名の連番
                        If TmpStr1 = "" Then
                            NewShtNm = "路線ｼｰﾄ1"                               '連番１をつける
                        Else
                            ' The suffix left after removing 路線ｼｰﾄ is always digits built by this
                            ' loop, so Integer.Parse receives a number.
                            TmpLen = Integer.Parse(TmpStr1) + 1                 '連番の新しい番号
                            NewShtNm = "路線ｼｰﾄ" & TmpLen.ToString              '新しいｼｰﾄ名
                        End If
                    Else
                        MakeShtName = NewShtNm                                   '新規作成するｼｰﾄ名格納
                        FlgShift = False
                    End If
                Loop
            End If
            ' A generated name has just passed this test, so it can only fail for a typed name
            ' that already exists as a sheet.
            If ShtExist_Chk(Z1xlapp, NewShtNm) > 0 Then                          'ｼｰﾄ存在Chk
                Line_Lb_Msg("ｼｰﾄ名　：　" & NewShtNm & "　は既に存在します。" & vbCrLf & _
                            "作成する路線ｼｰﾄ名を変えてください。OK?", MessageControl.通常ｴﾗｰ)
                ' Skips the new-sheet flag and confirmation, leaving _sheetOperation as it was.
                GoTo OutCb_Name
            End If
            ' The flag is recorded before the confirmation message, whose text says a right-click
            ' cancels.
            _sheetOperation = Operation.NEWW                                    '新規に設定
            Line_Lb_Msg("ｼｰﾄ名　：　" & NewShtNm & "　で" & vbCrLf & _
                        "新規ｼｰﾄを作成します。OK?" & vbCrLf & _
                        "ｷｬﾝｾﾙは右ｸﾘｯｸ", MessageControl.通常ｴﾗｰ)
OutCb_Name:
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Cb_路線ｼｰﾄ_Msg", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    '[機能]　:Cb_路線ｼｰﾄを選択した時の処理
    '[引数]　: sender - ByVal As System.Object -I- ｺﾝﾄﾛｰﾙ(ComboBoxﾀｲﾌﾟ)
    '          e - As System.EventArgs -I- ｲﾍﾞﾝﾄ引数
    Private Sub Cb_路線ｼｰﾄ_SelectedIndexChanged(ByVal sender As Object, _
                                                ByVal e As System.EventArgs) Handles RouteSheetComboBox.SelectedIndexChanged
        Dim ShtNo As Integer                                                  '選択ｼｰﾄNo
        Dim ReadData() As Point3D                                             '路線ｼｰﾄ該当行の値
        Dim W_BRaw As BindingSource
        Dim F_Brak() As Point3D
        Dim SEten() As String
        Dim SpLine As Double
        Dim TmpL() As Point3D                                                 '線形表示値（Work）
        Dim TmpS() As Point3D                                                 '標高点測点表示直交座標値（Work）
        Dim TmpW() As Point3D                                                 '幅員測点表示値（Work）
        Dim TmpJ() As Point3D                                                 '任意測点表示値（Work）
        Dim TmpB() As Point3D                                                 'ﾌﾞﾚｰｷ表示値（Work）
        Dim ix As Integer                                                     '読込位置ｶｳﾝﾀ
        Dim jx As Integer                                                     '線形最終位置
        Dim hx As Integer                                                     '線形ｶｳﾝﾀ
        Dim sx As Integer                                                     '標高ｶｳﾝﾀ
        Dim wx As Integer                                                     '幅員ｶｳﾝﾀ
        Dim bx As Integer                                                     '読込行ｶｳﾝﾀ
        Dim hw As Integer                                                     'ﾌﾞﾚｰｷｶｳﾝﾀ
        Dim iJt As Integer                                                    '任意測点ｶｳﾝﾀ

        Try
            ' All derived tables are dropped first, so nothing from the previous sheet survives
            ' the early exits below.
            OutXYZ = Nothing
            OutData = Nothing
            OffsetPoints = Nothing                                                        '最終取込予定"PのIP点以外"データーテーブル
            _verticalSortedData = Nothing                                                 '最終取込予定"PのIP点"データーテーブル
            Call ParaSet_Clear()                                                          '読込枠情報クリア
            Call Ans_Btn_Ctl(ParaSet)                                                     'Ans_Tblと中断ﾎﾞﾀﾝの操作可否
            ' CbSheetId keeps the previous selection in slot 1 and the current one in slot 0.
            CbSheetId(1) = CbSheetId(0)
            CbSheetId(0) = RouteSheetComboBox.SelectedIndex                               'シートid保持
            ' When none of these radio buttons is checked, every calculation target is switched on
            ' with the all-ones pattern.
            If Not (Rb_線形測点.Checked _
                    Or Rb_No測点.Checked _
                    Or Rb_標高測点.Checked _
                    Or Rb_幅員測点.Checked _
                    Or Rb_任意測点.Checked _
                    Or Rb_任意測点.Checked _
                    Or Rb_左側.Checked _
                    Or Rb_右側.Checked) Then
                Call Cal_Pat_Set("1,1,1,1,1,1,1,1")                                         '計算対象判定
            End If
            ' Becomes True again only if a 204 row carries a non-empty end station.
            CalcStenENtFLg = False                                                          '路線計算の測点指定入力
            ShtNo = ShtExist_Chk(Z1xlapp, RouteSheetComboBox.Text)                          '指定路線ｼｰﾄ順序No取得
            ' Exiting here still runs Finally, which sets DGVEvWorkFlg True.
            If ShtNo = -9 Then                                                              'ｼｰﾄ名間違いの場合
                Call Cb_路線ｼｰﾄ_Msg()
                Exit Sub
            End If
            ' Grid events are suppressed while rows are added; Finally turns them back on on every
            ' exit path.
            DGVEvWorkFlg = False                                                            'コントロールイベントStop
            Call DGView_Clear(Operation.ALL)                                                '変更箇所ｸﾘｱ
            DataTabControl.SelectTab(AlignmentDataTabPage)                                  '線形ﾃﾞｰﾀ選択する
            ReadData = DAO関係.XLS_Sht_Rng_Read_L(Z1xlapp, ShtNo)                            '削除IP点以外読込
            ' The empty-sheet path adds an empty row, clears both current cells and builds
            ' DGViewStock from OutXYZ (Nothing at this point) with zero spacing and no brake
            ' points.
            If ReadData Is Nothing Then                                                     '新規データ行数０の場合
                Call DG_EmtyLine_Add(CType(0, LineCal))
                DGView_線形.CurrentCell = Nothing
                BrakeGrid.CurrentCell = Nothing
                DGViewStock = New DGViewStock(OutXYZ, DGStockNm, 0.0, Nothing, DGView_線形, DGView_標高, DGView_幅員, DGView_任意, BrakeGrid)
                Exit Sub
            End If
            ReDim SEten(1)
            ' Each work array is sized to the full row count and trimmed with ReDim Preserve once
            ' its run length is known.
            ReDim TmpL(ReadData.Length - 1)
            ReDim TmpS(ReadData.Length - 1)
            ReDim TmpW(ReadData.Length - 1)
            ReDim TmpJ(ReadData.Length - 1)
            ReDim TmpB(ReadData.Length - 1)

            '読込項目別に分割
            If ReadData.Length > 0 Then
                ix = 0                                                                       '読込位置カウンター
                hx = 0                                                                       '線形カウンター
                ' Rows are taken as grouped runs in the order 100, 101, 102, 105, then settings;
                ' each loop consumes one consecutive run and leaves ix at the next unread row. For
                ' codes 100,100,101,102,200,205 this gives 2 alignment rows, 1 elevation row, 1
                ' width row, no brake rows, and ix = 4 for the last loop. A run placed out of this
                ' order is not picked up by its own loop.
                For bx = ix To ReadData.Length - 1
                    If Not ReadData(bx).ctrl0 = 100 Then Exit For                            '順序コード(ctrl)が線形で無ければ終了
                    TmpL(hx) = ReadData(bx)
                    hx = hx + 1
                    ix = ix + 1
                Next
                If hx > 0 Then                                                                '線形データ有りの場合
                    ReDim Preserve TmpL(hx - 1)
                Else
                    TmpL = Nothing
                End If
                jx = ix - 1                                                                   '線形最終位置
                sx = 0                                                                        '標高カウンター
                For bx = ix To ReadData.Length - 1
                    If Not ReadData(bx).ctrl0 = 101 Then Exit For                            '順序コード(ctrl)が標高で無ければ終了
                    ' When FullFLg equals 定数.Free the elevation rows are skipped, but ix still
                    ' moves past them, so TmpS ends up Nothing.
                    If Not FullFLg = 定数.Free Then
                        TmpS(sx) = ReadData(bx)                                               '標高データ格納
                        sx = sx + 1
                    End If
                    ix = ix + 1
                Next
                If sx > 0 Then                                                                '標高データ有りの場合
                    ReDim Preserve TmpS(sx - 1)
                Else
                    TmpS = Nothing
                End If
                wx = 0                                                                       '幅員カウンター
                For bx = ix To ReadData.Length - 1
                    If Not ReadData(bx).ctrl0 = 102 Then Exit For                            '順序コード(ctrl)が幅員で無ければ終了
                    TmpW(wx) = ReadData(bx)
                    wx = wx + 1
                    ix = ix + 1
                Next
                If wx > 0 Then                                                                '幅員データ有りの場合
                    ReDim Preserve TmpW(wx - 1)
                Else
                    TmpW = Nothing
                End If
                hw = 0                                                                     'ﾌﾞﾚｰｷカウンター
                For bx = ix To ReadData.Length - 1
                    If Not ReadData(bx).ctrl0 = 105 Then Exit For                          '順序コード(ctrl)がﾌﾞﾚｰｷで無ければ終了
                    TmpB(hw) = ReadData(bx)                                                'ﾌﾞﾚｰｷデータ格納
                    hw = hw + 1
                    ix = ix + 1
                Next
                If hw > 0 Then                                                             'ﾌﾞﾚｰｷ有りの場合
                    ReDim Preserve TmpB(hw - 1)
                Else
                    TmpB = Nothing
                End If
                iJt = 0                                                                     '任意測点ｶｳﾝﾀｰ初期化
                ' The remaining rows are dispatched by code; codes not listed here are ignored.
                For bx = ix To ReadData.Length - 1
                    Select Case ReadData(bx).ctrl0
                        Case 200                                                                '測点間隔区分
                            Tb_StenLen.Text = ReadData(bx).x.ToString
                        Case 201
                            Tb_SokDivN.Text = ReadData(bx).x.ToString                           '標高・幅員測点横断数分割数
                        Case 202
                            Call Cal_Pat_Set(ReadData(bx).sten)                                 'ﾀﾞｲｱﾛｸﾞ計算対象セット
                        Case 206, 207, 208, 209, 210
                            Call Out_Pat_Set(ReadData(bx).sten, ReadData(bx).ctrl0)             '横断_出力対象セット
                        Case 203
                            ' The last 203 row wins; without one, SEten stays the two-element
                            ' array of Nothing from ReDim and is still handed to Set_測点関係.
                            SEten = ReadData(bx).sten.Split("#")                                '横断間隔 "IP点名#計算対象"
                        Case 204
                            Cb_StSten.Text = ReadData(bx).sten                                  '始点
                            Cb_EdSten.Text = ReadData(bx).ctl                                   '終点
                            ' An empty end station leaves CalcStenENtFLg False.
                            If Cb_EdSten.Text = "" Then
                            Else
                                CalcStenENtFLg = True                                           '終点入力あり
                            End If
                        Case 205                                                                '任意測点
                            TmpJ(iJt) = ReadData(bx)
                            iJt = iJt + 1
                            ix = ix + 1
                    End Select
                Next
                If iJt > 0 Then                                                             '任意測点有の場合
                    ReDim Preserve TmpJ(iJt - 1)
                Else
                    TmpJ = Nothing
                End If
            End If
            ' Alignment and brake rows go into their grids before CalcCenter runs; the brake
            ' points used later are read back from BrakeGrid, not from TmpB.
            Call Dg_Cb_Set_Line(DGView_線形, TmpL, LineCal.線形)
            Call Dg_Cb_Set_Line(BrakeGrid, TmpB, LineCal.ﾌﾞﾚｰｷ)
            Call CalcCenter(Operation.ALL)                                                  '基線上の任意の"No測点"点の中心座標・幅員・高さ位置
            ' OutXYZ is tested after CalcCenter: with no table the relation combo is blanked and
            ' the distance box gets relaSten; otherwise Set_測点関係 picks the IP point using SEten.
            If OutXYZ Is Nothing Then
                Cb_測点関係.Text = ""
                Tb_距離測点.Text = relaSten.ToString
            Else
                Call Set_測点関係(SEten)                                                    '該当点のIP点をｺﾝﾎﾞﾎﾞｯｸｽから選択
            End If
            ' LenDiv_Chk gets the text and StStenLen or SokDivN, and its result replaces the box
            ' text before Double.Parse reads the spacing.
            Tb_StenLen.Text = LenDiv_Chk(Tb_StenLen.Text, StStenLen)
            Tb_SokDivN.Text = LenDiv_Chk(Tb_SokDivN.Text, SokDivN)
            SpLine = Double.Parse(Tb_StenLen.Text)
            W_BRaw = CType(BrakeGrid.DataSource, BindingSource)
            F_Brak = BSource_to_xyz(W_BRaw, LineCal.ﾌﾞﾚｰｷ)                                  'DGView内のﾌﾞﾚｰｷ値
            Call KSten_Set(OutXYZ, Tb_距離測点.Text, Cb_測点関係.SelectedIndex, SpLine, F_Brak)
            ' These calls follow KSten_Set, which receives OutXYZ first; each grid's station
            ' drop-down items come from OutXYZ's ctl values.
            Call Dg_Cb_Set(OutXYZ, DGView_任意, TmpJ, LineCal.任意)
            Call Dg_Cb_Set(OutXYZ, DGView_標高, TmpS, LineCal.標高)
            Call Dg_Cb_Set(OutXYZ, DGView_幅員, TmpW, LineCal.幅員)
            Call Calc_Sten_Set(OutXYZ, Operation.TOP)                                       'Dg_任意、標高、幅員重複しないように測点セット
            Call Calc_Sten_Set(OutXYZ, Operation.BOT)                                       'Dg_任意、標高、幅員重複しないように測点セット
            DGView_線形.Select()                                                            'ｶｰｿﾙを線形に移してからｸﾘｱ
            DGView_線形.CurrentCell = Nothing
            BrakeGrid.CurrentCell = Nothing
            ' The snapshot is built last, after all five grids hold the loaded rows.
            DGViewStock = New DGViewStock(OutXYZ, DGStockNm, CDbl(SpLine), F_Brak, DGView_線形, DGView_標高, DGView_幅員, DGView_任意, BrakeGrid)
            ' CadDrawMode is reset and mmsg_Off is called only when AddChrFlg is False.
            If AddChrFlg Then
                Line_Lb_Msg("No測点と区別するために、IP点名に文字IPを付加しました。", MessageControl.通常ｴﾗｰ)
            Else
                CadDrawMode = CType(-999, LineCurveFlag)
                Call mmsg_Off()
            End If

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Cb_路線ｼｰﾄ_SelectedIndexChanged", MessageControl.異常ｴﾗｰ)
        Finally
            DGVEvWorkFlg = True                                                            'コントロールイベントを動かす
        End Try
    End Sub

    '[機能]「DGView_線形」「DGView_ﾌﾞﾚｰｷ」に表示値とﾃﾞｰﾀの格納をする
    '[引数]DgView - ByRef: DataGridView
    '      WTmpTbl() - I-: 表示値
    '      Pat - I-:路線区間種別(LineCal)
    Private Sub Dg_Cb_Set_Line(ByRef DgView As DataGridView, _
                            ByVal WTmpTbl() As Point3D, _
                            ByVal Pat As LineCal)
        Try
            Dim ff As BindingSource
            Dim jx As Integer                                                           '線形カウンタ
            Dim jB As Integer                                                           'ブレーキカウンタ

            ' Rows are added through the grid's BindingSource; if DataSource is not one, the CType
            ' throws and the Catch reports it.
            ff = CType(DgView.DataSource, BindingSource)
            Select Case Pat                                                             '路線計算項目別表示処理
                Case LineCal.線形                                                      '線形の場合
                    If WTmpTbl Is Nothing Then

                    Else
                        For jx = 0 To WTmpTbl.Length - 1
                            ' Rows with an empty sten are dropped, for alignment and for brake
                            ' alike.
                            If WTmpTbl(jx).sten = "" Then Continue For                  '測点が空の時次の行に
                            Dim Line1 As New C_LineData(WTmpTbl(jx))                    'DGViewﾗｲﾝｸﾗｽに値のあるLine値を渡す
                            Call ff.Add(Line1)
                        Next
                    End If
                Case LineCal.ﾌﾞﾚｰｷ                                                       'ブレーキの場合
                    If WTmpTbl Is Nothing Then
                    Else
                        For jB = 0 To WTmpTbl.Length - 1                                 'ブレーキ追加
                            If WTmpTbl(jB).sten = "" Then Continue For                  '測点が空の時次の行に
                            Dim Line1 As New C_Brake(WTmpTbl(jB))                       'DGViewﾗｲﾝｸﾗｽに値のあるLine値を渡す
                            Call ff.Add(Line1)
                        Next
                    End If
            End Select
            ' A trailing empty row is added in every case, including a Nothing table.
            Call DG_EmtyLine_Add(Pat)                                                   '空き１行追加
            Exit Sub

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Dg_Cb_Set_Line", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    '[機能]「DGView_任意、標高、幅員 セット」 コンボボックスの値のセットと表示値とﾃﾞｰﾀの格納をする
    '[引数]LineXYZ -I Point3D()  -:全測点の座標値
    '      DgView - ByRef: DataGridView
    '      WTmpTbl() - I-: 表示値
    '      Pat - I-:路線区間種別(LineCal)
    Private Sub Dg_Cb_Set(ByVal LineXYZ() As Point3D, _
                          ByRef DgView As DataGridView, _
                          ByVal WTmpTbl() As Point3D, _
                          ByVal Pat As LineCal)
        Dim ret As Operation                                                            ' 測点距離の文法,数値範囲Chk
        Dim Dgv_ColumnA As DataGridViewComboBoxColumn                                   '列[A]ﾃﾞｰﾀｸﾞﾘｯﾄﾞビュー
        Dim ff As BindingSource
        Dim ii As Integer                                                               'xyzｶｳﾝﾀ
        Dim bx As Boolean                                                               'Falseの時次の行へ
        Dim iH As Integer                                                               'itemｶｳﾝﾀｰ
        Dim jx As Integer                                                               '任意ｶｳﾝﾀ
        Dim kx As Integer                                                               '標高ｶｳﾝﾀｰ
        Dim lx As Integer                                                               '幅員ｶｳﾝﾀｰ

        Try
            ' With no station table, only the empty row is added and the 測点 column keeps its
            ' existing type.
            If LineXYZ Is Nothing Then                                                  '読込データ無しの表示行無し
                Call DG_EmtyLine_Add(Pat)
                Exit Sub
            End If
            Dgv_ColumnA = New DataGridViewComboBoxColumn()
            With Dgv_ColumnA
                ' Every ctl of LineXYZ becomes a drop-down item, in table order.
                For ii = 0 To LineXYZ.Length - 1
                    .Items.Add(LineXYZ(ii).ctl)                                         'コンボボックスに中央線IP点を入れる
                Next
                If WTmpTbl Is Nothing Then

                Else
                    ' A row station missing from the items is added only if StenLen_Get accepts
                    ' it; otherwise its sten is blanked. E.g. a station not in OutXYZ that passes
                    ' the check becomes an extra item.
                    For jx = 0 To WTmpTbl.Length - 1
                        bx = False
                        For iH = 0 To .Items.Count - 1
                            If WTmpTbl(jx).sten = .Items(iH).ToString Then
                                bx = True
                                Exit For
                            End If
                        Next
                        If bx = False Then                                              'Items内にDgView_値がない場合
                            Call StenLen_Get(WTmpTbl(jx).sten, 1, Operation.ALL, ret)   '測点距離の文法,数値範囲Chk
                            If ret = Operation.NG Then
                                WTmpTbl(jx).sten = ""
                            Else
                                .Items.Add(WTmpTbl(jx).sten)                            'Items内に測点名追加
                            End If
                        End If
                    Next
                End If
            End With
            ' Rows are built from Make_XYZ_Tbl's result; a Nothing result adds no rows but still
            ' gets the empty row.
            WTmpTbl = Make_XYZ_Tbl(WTmpTbl)
            ff = CType(DgView.DataSource, BindingSource)
            If WTmpTbl Is Nothing Then
            Else
                Select Case Pat                                                             '路線計算項目別表示処理
                    Case LineCal.標高                                                       '標高の場合
                        For kx = 0 To WTmpTbl.Length - 1
                            Dim Line1 As New C_HData(WTmpTbl(kx))                           'DGViewﾗｲﾝ標高点ｸﾗｽに値のあるLine値を渡す
                            Call ff.Add(Line1)
                        Next
                    Case LineCal.幅員                                                       '幅員の場合
                        For lx = 0 To WTmpTbl.Length - 1
                            Dim Line1 As New C_WData(WTmpTbl(lx))                           'DGViewﾗｲﾝ幅員ｸﾗｽに値のあるLine値を渡す
                            Call ff.Add(Line1)
                        Next
                    Case LineCal.任意                                                       '任意測点の場合
                        For jx = 0 To WTmpTbl.Length - 1
                            Dim Line1 As New C_FreeStenData(WTmpTbl(jx))                    'DGViewﾗｲﾝ任意ｸﾗｽに値のあるLine値を渡す
                            Call ff.Add(Line1)
                        Next
                End Select
            End If
            Call DG_EmtyLine_Add(Pat)

            ' The combo column binds to the same 測点 property. It is inserted at index 0 before the
            ' old bound column is removed, and its Name is set only afterwards, so Remove("測点")
            ' can match only the original column.
            Dgv_ColumnA.DataPropertyName = "測点"
            DgView.Columns.Insert(0, Dgv_ColumnA)
            DgView.Columns.Remove("測点")
            Dgv_ColumnA.Name = "測点"
            ' With DisplayStyle Nothing, cells show no drop-down button until they are edited.
            Dgv_ColumnA.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
            Dgv_ColumnA.MaxDropDownItems = 15
            Dgv_ColumnA.HeaderText = "測点"
            Select Case Pat
                Case LineCal.標高, LineCal.幅員

                Case LineCal.任意
                    ' These indexes count the inserted combo column as column 0.
                    DgView.Columns(2).ToolTipText = "0:横断勾配高 1:肩高 2:ｾﾝﾀｰ高"
                    DgView.Columns(5).ToolTipText = "0:横断勾配高 1:肩高 2:ｾﾝﾀｰ高"
            End Select
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Dg_Cb_Set", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    '[機能]「データー」の有無 Chk
    '[機能]　: データーがある場合 OK
    '        : データーがない場合 NG return
    Private Function LineData_Chk() As Operation
        LineData_Chk = Operation.OK
        Try
            ' A missing table counts as OK.
            If OutXYZ Is Nothing Then Exit Try

            ' Index 0 is not examined; the first later element whose cmd is "0" gives NG. E.g. cmd
            ' values "1","0" give NG, while "0","1" give OK.
            For ii As Integer = 1 To OutXYZ.Length - 1
                If OutXYZ(ii).cmd = "0" Then
                    LineData_Chk = Operation.NG
                    Exit Try
                End If
            Next
            Exit Function

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " LineData_Chk", MessageControl.異常ｴﾗｰ)
        End Try
    End Function
#End Region
#End Region

End Class
