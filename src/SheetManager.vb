''' <summary>
''' Shows one row per worksheet of the open Excel workbook and lets the user switch each sheet in or
''' out of use. On activation XL_Sheet_Read fills XL_Sheet_Data from the XLIdx index and from header
''' cells. RB_Set then rebuilds the radio buttons and their station, CAD coordinate, angle and scale
''' labels, but only when XL_Chg_Chk finds a change from the snapshot that Deactivate took. Clicking
''' a button either deletes the sheet's first row or writes EscMsg into it, then re-indexes that
''' sheet and reads all sheets again. The control arrays are 0-based by sheet position, while XLIdx
''' and Excel's Sheets are 1-based, so entry i maps to sheet i + 1.
''' </summary>
Public Class SheetManager
    Inherits CommonForm

    ''formパブリック定義
    Friend M_form As fm_main                'Ver2.0.0.0変更

    ''変数設定
    Friend xlapp As Excel.Application       'Excelアプリケーション
    Public StaEndLabel_Hold As Label        'メインフォームのメッセージ表示ラベルの情報保存用

    ''XLシートbookの情報保存用構造体
    Private Structure XL_S_Data
        Friend ShtName As String    'Sheet名
        ''' <summary>
        ''' Set to 1 only from XLIdx ctrl(1); otherwise it keeps the default 0 of a freshly ReDim'd
        ''' array.
        ''' </summary>
        Friend ZFlg As Integer      'ﾌｧｲﾙが縦縦形式かどうかの識別        1：縦形式    0：横形式
        Friend CADX As Double       'CAD座標系でのX座標(m)
        Friend CADY As Double       'CAD座標系でのY座標(m)
        ''' <summary>
        ''' True only for a non-vertical sheet whose x/y/z header is present and whose route cell
        ''' ends with EscMsg; vertical sheets skip that check and keep False.
        ''' </summary>
        Friend L2Flg As Boolean     '編集可能シートフラグ
    End Structure

    ''' <summary>
    ''' One entry per workbook sheet in Sheets order, recreated by ReDim on every read.
    ''' </summary>
    Private XL_Sheet_Data() As XL_S_Data                'Excelシート情報構造体配列
    ''' <summary>
    ''' Snapshot taken at Deactivate, which XL_Chg_Chk compares with the next read to decide whether
    ''' the rows must be rebuilt.
    ''' </summary>
    Private Tmp_XL_Sheet_Data() As XL_S_Data            'シートのアクティブが変更されたｸﾞﾛｰﾊﾞル変数の値保存用

    ''リサイズ用変数
    Private OpenFormSize As Integer         'シート管理フォームサイズ保存用
    ''' <summary>
    ''' Both sizes are saved in Load and restored before a rebuild, since RB_Set grows the form and
    ''' the label by 20 pixels per sheet row.
    ''' </summary>
    Private OpenLbSize As Integer           'シート管理フォームのメッセージ表示ラベルﾗﾍﾞﾙサイズ保存用

    ''' <summary>
    ''' Marker text that sets a sheet aside: RB_Tbl_Click writes it when a row is unchecked, and
    ''' XL_Sheet_Read marks a sheet whose route cell ends with it as editable.
    ''' </summary>
    Private EscMsg As String = "ﾃﾞｰﾀｼｰﾄから退避中です。(復帰させるには、この行を削除してください。)"

    ''ﾗｼﾞｵﾎﾞﾀﾝ用コントロール
    Friend RB_Tbl() As RadioButton      'ﾗｼﾞｵﾎﾞﾀﾝ配列
    ''' <summary>
    ''' The four label arrays run parallel to RB_Tbl; an entry stays Nothing for any sheet that is
    ''' not vertical.
    ''' </summary>
    Friend Sten_Tbl() As Label          '開始ｽﾃｰｼｮﾝﾃｷｽﾄ用ﾗﾍﾞﾙ配列
    Friend CADXY_Tbl() As Label         'CAD座標ﾃｷｽﾄ用ﾗﾍﾞﾙ配列
    Friend Ang_Tbl() As Label           '回転角度ﾃｷｽﾄ用ﾗﾍﾞﾙ配列
    Friend Scale_Tbl() As Label         'ｽｹｰﾙ用ﾃｷｽﾄﾗﾍﾞﾙ配列

    'ｲﾍﾞﾝﾄｸﾞ起動後からｽﾚｰﾄﾞ起動前に１回だけ起動
    Private Sub ｼｰﾄ管理_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo Err_Renamed

        'メッセージ非表示
        With Me
            .Lb_Msg.Visible = False
            .OpenFormSize = .Height     'フォームサイズ初期値保存
            .OpenLbSize = .Lb_Msg.Height       'ラベルサイズ初期値保存

        End With

        Exit Sub
Err_Renamed:
        Msg_Box(Lb_Msg, "Error ｼｰﾄ管理_Load(ｼｰﾄ管理)", 1)

    End Sub

    '終了処理
    Private Sub ｼｰﾄ管理終了処理()
        On Error GoTo Err_Renamed

        'ラジオボタン動的コントロール削除
        With Me
            ' Nothing when no rows were ever built, in which case only the main form is shown
            ' again.
            If Not .RB_Tbl Is Nothing Then
                Dim i As Integer

                For i = 0 To .RB_Tbl.Length - 1
                    RemoveHandler .RB_Tbl(i).Click, AddressOf RB_Tbl_Click
                    .RB_Tbl(i).Dispose()
                    .RB_Tbl(i) = Nothing
                    If Not .CADXY_Tbl Is Nothing Then
                        If Not .CADXY_Tbl(i) Is Nothing Then
                            .CADXY_Tbl(i).Dispose()
                            .CADXY_Tbl(i) = Nothing
                        End If
                    End If
                    If Not .Sten_Tbl Is Nothing Then
                        ' A non-Nothing Sten_Tbl means all label arrays were ReDim'd together in
                        ' RB_Set, so their entries are checked the same way.
                        If Not .Sten_Tbl(i) Is Nothing Then .Sten_Tbl(i).Dispose()
                        If Not .Ang_Tbl(i) Is Nothing Then .Ang_Tbl(i).Dispose()
                        If Not .Scale_Tbl(i) Is Nothing Then .Scale_Tbl(i).Dispose()
                    End If

                Next i
                .RB_Tbl = Nothing
                .CADXY_Tbl = Nothing
                .Sten_Tbl = Nothing
                .Ang_Tbl = Nothing
                .Scale_Tbl = Nothing
                ' Restoring the saved heights lets the next RB_Set add 20 pixels per row starting
                ' from the original size.
                .Height = .OpenFormSize
                .Lb_Msg.Height = .OpenLbSize

            End If
            ' Shows and activates the main form whether or not any rows existed.
            .M_form.Visible = True
            .M_form.Activate()

        End With

        Exit Sub
Err_Renamed:
        Msg_Box(Lb_Msg, "Error ｼｰﾄ管理終了処理(ｼｰﾄ管理)", 1)

    End Sub

    Private Sub Bt_終了_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_終了.Click
        ｼｰﾄ管理終了処理()

    End Sub

    Private Sub ｼｰﾄ管理_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        On Error GoTo Err_Renamed

        'Ver2.0.0.0追加　現在作業中の列車表ファイル名,全き裸限界（道マスタ）設定確認 -start -
        If runapp.xlHld = -100 Then Exit Sub

        ' The message label and timer delegates are set before CheckLineState, which receives the
        ' delegates.
        Public_Timer_Msg.Label = Lb_Msg
        DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
        DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
        ' The line-state check runs only when runapp.xldoc is not -9; a -9 result shows the stored
        ' error and stops here.
        If runapp.xldoc <> -9 And CheckLineState(DeleTimerON, DeleTimerOFF, xlapp) = -9 Then
            'Ver2.0.0.0変更　現在作業中の列車表ファイル名,全き裸限界（道マスタ）設定確認 -end -
            Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
            Exit Sub
        End If
        'Ver2.0.0.0追加 -end -
        'Ver2.0.0.0変更 -start -
        If runapp.xldoc = -9 Or runapp.xlapp = -9 Then
            'Ver2.0.0.0変更 -end -
            'XL関係が非表示の状態
            ｼｰﾄ管理終了処理()
            Exit Sub

        End If

        ' The read must come first: RB_Set's change check compares this fresh XL_Sheet_Data with
        ' the snapshot taken at the last Deactivate.
        XL_Sheet_Read()
        RB_Set()

        Exit Sub
Err_Renamed:
        Msg_Box(Lb_Msg, "Error ｼｰﾄ管理_Activated(ｼｰﾄ管理)", 1)

    End Sub

    Private Sub ｼｰﾄ管理_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        On Error GoTo Err_Renamed

        Dim i As Integer

        With Me
            If .RB_Tbl Is Nothing Then Exit Sub
            For i = 0 To .RB_Tbl.Length - 1
                .RB_Tbl(i).Enabled = False
                If Not .CADXY_Tbl(i) Is Nothing Then .CADXY_Tbl(i).Enabled = False

            Next i

        End With

        ' Array assignment shares the reference only; the snapshot keeps the old values because
        ' the next XL_Sheet_Read ReDims XL_Sheet_Data into a new array instead of editing this
        ' one.
        Tmp_XL_Sheet_Data = XL_Sheet_Data

        Exit Sub
Err_Renamed:
        Msg_Box(Lb_Msg, "Error ｼｰﾄ管理_Deactivate(ｼｰﾄ管理)", 1)

    End Sub

    'ﾗｼﾞｵﾎﾞﾀﾝｺﾝﾄﾛｰﾙ設定
    Private Sub RB_Set()
        On Error GoTo Err_Renamed

        Dim i As Integer

        With Me
            ' Any result but 5, including -9 from an error, takes the Else branch and only
            ' re-enables the existing controls.
            If XL_Chg_Chk() = 5 Then
                ''EXCELデータが更新されていれば

                'ラジオボタン動的コントロール削除
                If Not .RB_Tbl Is Nothing Then
                    For i = 0 To .RB_Tbl.Length - 1
                        RemoveHandler .RB_Tbl(i).Click, AddressOf RB_Tbl_Click
                        .RB_Tbl(i).Dispose()
                        .RB_Tbl(i) = Nothing
                        If Not .Sten_Tbl Is Nothing Then
                            If Not Sten_Tbl(i) Is Nothing Then .Sten_Tbl(i).Dispose()
                            If Not CADXY_Tbl(i) Is Nothing Then .CADXY_Tbl(i).Dispose()
                            If Not Ang_Tbl(i) Is Nothing Then .Ang_Tbl(i).Dispose()
                            If Not Scale_Tbl(i) Is Nothing Then .Scale_Tbl(i).Dispose()
                        End If
                    Next i
                    .RB_Tbl = Nothing
                    .Sten_Tbl = Nothing
                    .CADXY_Tbl = Nothing
                    .Ang_Tbl = Nothing
                    .Scale_Tbl = Nothing
                    .Height = .OpenFormSize
                    .Lb_Msg.Height = .OpenLbSize

                End If
                ' Sized from the fresh sheet count; the Else branch indexes the old arrays, which
                ' is possible because a count change always makes XL_Chg_Chk return 5.
                ReDim .RB_Tbl(XL_Sheet_Data.Length - 1)
                ReDim .Sten_Tbl(XL_Sheet_Data.Length - 1)
                ReDim .CADXY_Tbl(XL_Sheet_Data.Length - 1)
                ReDim .Ang_Tbl(XL_Sheet_Data.Length - 1)
                ReDim .Scale_Tbl(XL_Sheet_Data.Length - 1)
                .SuspendLayout()        'コントロールの動的追加時における描画を一時停止する
                .Lb_Msg.Width = .Width - 2

                For i = 0 To XL_Sheet_Data.Length - 1
                    .RB_Tbl(i) = New RadioButton
                    .RB_Tbl(i).Text = "　" & XL_Sheet_Data(i).ShtName
                    ' TabIndex doubles as the array index that RB_Tbl_Click reads back from the
                    ' sender.
                    .RB_Tbl(i).TabIndex = i
                    ' With AutoCheck off a click does not toggle the button; RB_Tbl_Click sets
                    ' Checked itself, and several buttons can be checked at once.
                    .RB_Tbl(i).AutoCheck = False
                    ' Rows are 20 pixels apart from y = 14, so three sheets sit at 14, 34 and 54,
                    ' and the exit button ends at 42 + 20 * 2 = 82, below the last row.
                    .RB_Tbl(i).Location = New Point(8, 14 + 20 * i)
                    .RB_Tbl(i).Height = 20
                    .RB_Tbl(i).Width = 130
                    'シートの行数に合わせてフォームを広げる
                    .Height = .Height + 20
                    .Bt_終了.Location = New Point(2, 42 + 20 * i)
                    .Lb_Msg.Height = .Lb_Msg.Height + 20
                    AddHandler .RB_Tbl(i).Click, AddressOf RB_Tbl_Click

                    ' Only vertical sheets get the four labels and start checked, each text taken
                    ' from that sheet's first SftSet entry in XLIdx.
                    If XL_Sheet_Data(i).ZFlg = 1 Then
                        .Sten_Tbl(i) = New Label
                        .Sten_Tbl(i).Text = XLIdx(i + 1).SftSet(1).sten
                        .Sten_Tbl(i).TextAlign = ContentAlignment.MiddleCenter
                        ' Labels chain rightward from the button: with the button at x 8 and 130
                        ' wide, station starts at 138, coordinates at 218, angle at 328 and scale
                        ' at 398.
                        .Sten_Tbl(i).Location = New Point(.RB_Tbl(i).Location.X + .RB_Tbl(i).Width, 14 + 20 * i)
                        .Sten_Tbl(i).Height = 20
                        .Sten_Tbl(i).Width = 80

                        .CADXY_Tbl(i) = New Label
                        .CADXY_Tbl(i).Text = XLIdx(i + 1).SftSet(1).x.ToString & " , " & XLIdx(i + 1).SftSet(1).y.ToString
                        .CADXY_Tbl(i).TextAlign = ContentAlignment.MiddleCenter
                        .CADXY_Tbl(i).Location = New Point(.Sten_Tbl(i).Location.X + .Sten_Tbl(i).Width, 14 + 20 * i)
                        .CADXY_Tbl(i).Height = 20
                        .CADXY_Tbl(i).Width = 110

                        .Ang_Tbl(i) = New Label
                        .Ang_Tbl(i).Text = XLIdx(i + 1).SftSet(1).Vec.ToString
                        .Ang_Tbl(i).TextAlign = ContentAlignment.MiddleCenter
                        .Ang_Tbl(i).Location = New Point(.CADXY_Tbl(i).Location.X + .CADXY_Tbl(i).Width, 14 + 20 * i)
                        .Ang_Tbl(i).Height = 20
                        .Ang_Tbl(i).Width = 70

                        .Scale_Tbl(i) = New Label
                        .Scale_Tbl(i).Text = XLIdx(i + 1).SftSet(1).r.ToString
                        .Scale_Tbl(i).TextAlign = ContentAlignment.MiddleCenter
                        .Scale_Tbl(i).Location = New Point(.Ang_Tbl(i).Location.X + .Ang_Tbl(i).Width, 14 + 20 * i)
                        .Scale_Tbl(i).Height = 20
                        .Scale_Tbl(i).Width = 70
                        .RB_Tbl(i).Checked = True

                    Else
                        ' Non-vertical sheets get no labels and stay selectable only when L2Flg is
                        ' True.
                        If XL_Sheet_Data(i).L2Flg = False Then
                            '選択できないようにする
                            .RB_Tbl(i).Enabled = False
                            GoTo EndSet

                        End If

                    End If

EndSet:
                Next i
                .Controls.AddRange(.RB_Tbl)
                .Controls.AddRange(.Sten_Tbl)
                .Controls.AddRange(.CADXY_Tbl)
                .Controls.AddRange(.Ang_Tbl)
                .Controls.AddRange(.Scale_Tbl)
                .ResumeLayout(False)    'コントロールの動的追加時における一時停止していた描画を再開する
                .Bt_終了.Width = .Width - 11

            Else
                ' No change found: restore the enabled state Deactivate cleared, using the same
                ' rule as the build, with vertical or L2Flg sheets enabled and the rest disabled.
                For i = 0 To XL_Sheet_Data.Length - 1
                    If XL_Sheet_Data(i).ZFlg = 1 Then
                        .RB_Tbl(i).Enabled = True
                    Else
                        If XL_Sheet_Data(i).L2Flg = True Then
                            .RB_Tbl(i).Enabled = True
                        Else
                            If XL_Sheet_Data(i).L2Flg = False Then
                                .RB_Tbl(i).Enabled = False
                            End If

                        End If
                    End If
                    ' CADXY_Tbl entries are Nothing for non-vertical sheets and for any sheet
                    ' unchecked in RB_Tbl_Click, which disposes that label.
                    If .CADXY_Tbl(i) Is Nothing Then GoTo SkipOP
                    .CADXY_Tbl(i).Enabled = True

SkipOP:
                Next i

            End If
        End With

        Exit Sub
Err_Renamed:
        Msg_Box(Lb_Msg, "Error RB_Set(ｼｰﾄ管理)", 1)

    End Sub

    '選択されたシートにデータがはっていたら操作可能にする
    Private Sub RB_Tbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim RB_TblIdx As Integer
        Dim xlrng As Excel.Range
        Dim xlsht As Excel.Worksheet

        Try
            RB_TblIdx = CType(sender, RadioButton).TabIndex         '配列の認識に使う
            If RB_Tbl(RB_TblIdx).Enabled = True Then
                ' Excel events stay off during the sheet edits; they are turned back on both at
                ' the end and in Catch, so a failure does not leave them off.
                ExlEvnt_ONF.Invoke(False)                           'Excelイベント停止
                ' Unchecked to checked: select sheet RB_TblIdx + 1 (Sheets is 1-based), delete its
                ' first row with cells shifted up, then release the range and sheet COM objects.
                If RB_Tbl(RB_TblIdx).Checked = False Then
                    RB_Tbl(RB_TblIdx).Checked = True
                    xlsht = CType(xlapp.Sheets(RB_TblIdx + 1), Excel.Worksheet)
                    xlsht.Select()
                    xlrng = xlsht.Range("1:1")
                    xlrng.Select()
                    xlapp.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(xlrng)
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(xlsht)
                Else
                    ' Checked to unchecked: dispose the coordinate label and write EscMsg to the
                    ' sheet through XL_Sht_Msg_Wrt.
                    RB_Tbl(RB_TblIdx).Checked = False
                    CADXY_Tbl(RB_TblIdx).Dispose()
                    CADXY_Tbl(RB_TblIdx) = Nothing
                    '路線選択（L2フラグ）をFalseにする
                    XL_Sht_Msg_Wrt(xlapp, EscMsg, 36, RB_TblIdx + 1)
                End If
                DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
                DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
                ' The changed sheet's index is rebuilt first, then all sheets are read again so
                ' XL_Sheet_Data reflects the edit.
                XLS_shtidex_read(DeleTimerON, DeleTimerOFF, xlapp, RB_TblIdx + 1, Operation.CHG)
                XL_Sheet_Read()
                ' A rebuild follows only a check; after an uncheck the other labels stay as they
                ' are until the next activation.
                If RB_Tbl(RB_TblIdx).Checked Then
                    RB_Set()
                End If
                ExlEvnt_ONF.Invoke(True)                            'Excelイベント開始
            End If
        Catch ex As Exception
            ExlEvnt_ONF.Invoke(True)                                'Excelイベント開始
            Msg_Box(Lb_Msg, ex.Message & " RB_Tbl_Click(ｼｰﾄ管理)", 1)
        End Try
    End Sub

    'Excelｼｰﾄにはいっている情報の取得
    Private Sub XL_Sheet_Read()
        On Error GoTo Err_Renamed

        Dim i As Integer = 0
        Dim XlEndflg As Integer
        Dim xlshts As Excel.Sheets

        'Excel情報の取得
        xlshts = xlapp.Sheets
        ' With zero sheets, ReDim to -1 gives an empty array and the loop does not run.
        Dim Xlcnt As Integer = xlshts.Count
        ReDim XL_Sheet_Data(Xlcnt - 1)

        For i = 0 To Xlcnt - 1
            ' Entry i comes from XLIdx(i + 1); L2Flg is reset on every read so a sheet no longer
            ' set aside loses the flag.
            XL_Sheet_Data(i).ShtName = XLIdx(i + 1).SheetName
            XL_Sheet_Data(i).L2Flg = False
            XL_Sheet_Data(i).CADX = XLIdx(i + 1).SftSet(1).x
            XL_Sheet_Data(i).CADY = XLIdx(i + 1).SftSet(1).y

            'フラグの設定
            If XLIdx(i + 1).ctrl(1) = 1 Then
                ' A vertical sheet takes ZFlg 1 and skips the cell checks, so its L2Flg stays
                ' False.
                XL_Sheet_Data(i).ZFlg = XLIdx(i + 1).ctrl(1)
                GoTo NextType
            End If

            Dim xlsht As Excel.Worksheet
            xlsht = CType(xlshts.Item(i + 1), Excel.Worksheet)

            With CType(xlsht, Excel.Worksheet)
                Dim xlsmallx As Excel.Range
                Dim xlsmally As Excel.Range
                Dim xlsmallz As Excel.Range
                Dim xlsankei As Excel.Range

                ' Three header cells on the start row and one route cell are read; the sheet
                ' qualifies only when the header cells hold exactly x, y and z.
                xlsmallx = .Cells(Exlcell.開始行, Exlcell.xdata)
                xlsmally = .Cells(Exlcell.開始行, Exlcell.ydata)
                xlsmallz = .Cells(Exlcell.開始行, Exlcell.CAD位置測点行)
                xlsankei = .Cells(Exlcell.路線行, Exlcell.路線行)
                ' Reset for each sheet so the error handler below starts every sheet in state 0.
                XlEndflg = 0
                If (xlsmallx.Value = "x") And (xlsmally.Value = "y") And (xlsmallz.Value = "z") Then
                    If XlEndflg = 0 Then
                        XlEndflg = 2
                        ' A sheet counts as set aside only if the x/y/z header is present and this
                        ' cell ends with EscMsg (座標変換 puts its reason before it).
                        If xlsankei.Value Like "*" & EscMsg Then     '路線選択ﾌﾗｸﾞ
                            If XlEndflg = 2 Then            '測点のｽﾃｰｼｮﾝﾃﾞｰﾀが見つかった場合
                                XL_Sheet_Data(i).L2Flg = True   '編集可能シートフラグ設定
                            End If
                        End If
                    End If
                End If

                ' Each Range and the sheet are released before the next sheet, so COM references
                ' are not held across the loop.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(xlsankei)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(xlsmallz)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(xlsmally)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(xlsmallx)
            End With
            System.Runtime.InteropServices.Marshal.ReleaseComObject(xlsht)
NextType:
        Next i

        GoTo EndSub
Err_Renamed:
        ' An error before the x/y/z header check passes sets the flag to 1, and one after it sets
        ' 3; both resume with the next statement. A second error on the same sheet leaves the flag
        ' at 1 or 3 and resumes too, so the read goes on to the next sheet.
        Select Case XlEndflg '状況に応じて移動
            Case 0                '終了状態を調べる
                XlEndflg = 1
                Resume Next
            Case 1, 3
                Resume Next
            Case 2
                XlEndflg = 3
                Resume Next
        End Select
EndSub:
        ' The Sheets collection is released once, after every sheet has been read.
        System.Runtime.InteropServices.Marshal.ReleaseComObject(xlshts)

    End Sub

    'Excelの情報に変化があれば5を返す
    Private Function XL_Chg_Chk() As Integer
        On Error GoTo Err_Renamed

        Dim i As Integer
        Dim buf As String()
        ' Stays -100 when nothing differs, which RB_Set treats like any result other than 5.
        Dim ReadFlg As Integer = -100

        ' No snapshot yet, or no buttons built, counts as changed and forces the first build.
        If Tmp_XL_Sheet_Data Is Nothing OrElse RB_Tbl Is Nothing Then
            Return 5
        End If
        ' A different sheet count forces a rebuild before the element-wise loop, so the loop can
        ' index both arrays at the same positions.
        If XL_Sheet_Data.Length <> Tmp_XL_Sheet_Data.Length Then
            Return 5
        End If

        For i = 0 To XL_Sheet_Data.Length - 1
            If XL_Sheet_Data(i).ShtName <> Tmp_XL_Sheet_Data(i).ShtName Then
                Return 5
            End If
            If XL_Sheet_Data(i).ZFlg <> Tmp_XL_Sheet_Data(i).ZFlg Then
                Return 5
            End If
            If XL_Sheet_Data(i).L2Flg <> Tmp_XL_Sheet_Data(i).L2Flg Then
                Return 5
            End If

            ' Labels exist only for vertical sheets, and their shown texts are compared with
            ' XLIdx; for example a CAD label "12.5 , 30" splits on the comma into "12.5 " and "
            ' 30", which Double.Parse accepts with the spaces.
            If Not Sten_Tbl(i) Is Nothing AndAlso Not Sten_Tbl(i).Text Is Nothing AndAlso Sten_Tbl(i).Text <> "" Then
                If XLIdx(i + 1).SftSet(1).sten <> Sten_Tbl(i).Text Then Return 5
                buf = CADXY_Tbl(i).Text.Split(CType(",", Char))
                If XLIdx(i + 1).SftSet(1).x <> Double.Parse(buf(0)) Then Return 5
                If XLIdx(i + 1).SftSet(1).y <> Double.Parse(buf(1)) Then Return 5
                If XLIdx(i + 1).SftSet(1).Vec <> Double.Parse(Ang_Tbl(i).Text) Then Return 5
                If XLIdx(i + 1).SftSet(1).r <> Double.Parse(Scale_Tbl(i).Text) Then Return 5
            ElseIf XL_Sheet_Data(i).ZFlg = 1 Then
                ReadFlg = 5
            End If
        Next
        Return ReadFlg

Err_Renamed:
        Msg_Box(Lb_Msg, "Error XL_Chg_Chk(ｼｰﾄ管理)", 1)
        ' -9 on error; RB_Set then takes the branch that does not rebuild.
        Return -9

    End Function

    'ラベルがｸﾘｯｸされたらメッセージを非表示にする
    Friend Sub Lb_Msg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        'Ver2.0.0.0追加　現在作業中の列車表ファイル名,全き裸限界（道マスタ）設定確認 -start -
        If runapp.xlHld = -100 Then Exit Sub

        ' A pending timer message keeps the label visible; a click hides it only when
        ' Public_Timer_Msg.Msg is empty.
        If Public_Timer_Msg.Msg <> "" Then
            Exit Sub
        End If
        'Ver2.0.0.0追加 -end -
        'メッセージ非表示
        Lb_Msg.Visible = False

    End Sub

End Class
