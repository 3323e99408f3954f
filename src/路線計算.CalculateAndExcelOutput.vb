' Validates route input from the form's grids and text boxes, computes route points into OutData,
' shows them, and writes them to Excel worksheets through Z1xlapp. Bt_calc_Click checks that Excel
' can communicate, clears earlier results, runs Calc_Err_Chk, and then builds OutData in stages:
' pitch stations, divided stations, arbitrary, elevation and width stations, each merged with its
' own LineCurveFlag. It keeps the result in OffsetPoints and fills the sheet combo. Bt_出力_Click
' writes the 結果 grid to a new or chosen sheet, and Bt_幅員勾配_Click writes OffsetPoints to a new
' sheet, so both depend on an earlier calculation. The handlers share OutXYZ, OutData, the timer
' delegates and the ExlEvnt_ONF event switch.
Partial Public Class 路線計算
    Inherits CommonForm
#Region " Windows フォーム デザイナで生成されたコード "

#Region "フィールド"
#End Region

#End Region

    '計算の設定別処理
    Private OutSokPat As String         'Out_Pat_Get_SokPat関数からの取得測点設定を格納するOutData()設定前に取得したもの




    ''' <summary>
    ''' Runs every check without stopping at the first failure, so one message can list every
    ''' problem at once; the result is NG if any check failed, and the collected text is shown only
    ''' once, at the end.
    ''' </summary>
    Private Function Calc_Err_Chk() As Operation
        Calc_Err_Chk = Operation.OK

        Dim msg As String = ""
        ' Each message ends with wda, and the next one adds another wda before itself, so
        ' consecutive messages are set apart by blank lines.
        Dim wda As String = vbCrLf & vbCrLf
        Try

            If DGView_線形.RowCount <= 1 Then   '行数ではカウントしていないヘッダー行も含まれる
                If msg <> "" Then msg &= wda
                msg &= "線形ﾃﾞｰﾀﾀﾌﾞの、線形ﾃﾞｰﾀが少なすぎます。" & wda
                Calc_Err_Chk = Operation.NG
            End If

            If LineData_Chk() = Operation.NG Then
                If msg <> "" Then msg &= wda
                msg &= "線形ﾃﾞｰﾀﾀﾌﾞの、線形ﾃﾞｰﾀに重複している点があります。" & vbCrLf & _
                       "重複が無いように設定してください。" & wda
                Calc_Err_Chk = Operation.NG
            End If

            If RouteCalculation.DGSameSok_Chk_Line_DG(DGView_線形) = Operation.NG Then
                If msg <> "" Then msg &= wda
                msg &= "線形ﾃﾞｰﾀﾀﾌﾞの、線形ﾃﾞｰﾀに重複しているIP点名があります。" & vbCrLf & _
                       "重複が無いように設定してください。" & wda
                Calc_Err_Chk = Operation.NG
            End If

            If 測点関係_Chk() = False Then
                If msg <> "" Then msg &= wda
                msg &= "線形ﾃﾞｰﾀﾀﾌﾞの、線形測点とNo測点の関係を、" & vbCrLf & _
                       "正しく設定しなければなりません。" & wda
                Calc_Err_Chk = Operation.NG
            End If

            Try
                ' Integer.Parse rejects both a value below 1 and text that is not a whole number,
                ' so "20.5" or an empty box gets the same message as "0".
                If Integer.Parse(Tb_StenLen.Text) < 1 Then
                    If msg <> "" Then msg &= wda
                    msg &= "線形ﾃﾞｰﾀﾀﾌﾞの、測点間距離の入力に誤りがあります。" & wda
                    Calc_Err_Chk = Operation.NG
                End If
            Catch ex As Exception
                If msg <> "" Then msg &= wda
                msg &= "線形ﾃﾞｰﾀﾀﾌﾞの、測点間距離の入力に誤りがあります。" & wda
                Calc_Err_Chk = Operation.NG
            End Try

            Dim SokLen As Double
            Try
                ' The fallback to StStenLen lets the elevation and width distance checks below
                ' still run when the spacing text is invalid; that error has already been recorded
                ' above.
                SokLen = Double.Parse(Tb_StenLen.Text)
            Catch ex As Exception
                SokLen = StStenLen      '初期設定
            End Try

            Dim ChkSok() As String = Nothing
            ' On NG, ChkSok is filled with the two station names that fall at the same distance,
            ' and the message uses its first two entries.
            If RouteCalculation.DGsameSok_Chk_SokLen_DG(DGView_標高, SokLen, OutXYZ, ChkSok) = Operation.NG Then
                msg &= "標高ﾀﾌﾞの測点 " & ChkSok(0) & " と " & ChkSok(1) & " は、同一距離です。" & vbCrLf & _
                       "複数の同一距離測点を入力することはできません。" & wda
                Calc_Err_Chk = Operation.NG
            End If

            If RouteCalculation.DGsameSok_Chk_SokLen_DG(DGView_幅員, SokLen, OutXYZ, ChkSok) = Operation.NG Then
                msg &= "幅員ﾀﾌﾞの測点 " & ChkSok(0) & " と " & ChkSok(1) & " は、同一距離です。" & vbCrLf & _
                       "複数の同一距離測点を入力することはできません。" & wda
                Calc_Err_Chk = Operation.NG
            End If

            If Cb_Dt_Chk(Cb_StSten) = False OrElse Cb_Dt_Chk(Cb_EdSten) = False Then
                If msg <> "" Then msg &= wda
                msg &= "計算測点の入力に誤りがあります。" & wda
                Calc_Err_Chk = Operation.NG
            End If

            If Cb_Dir_Chk() = False Then
                If msg <> "" Then msg &= wda
                msg &= "計算開始測点が、計算終了測点より後ろの測点になっています。" & vbCrLf & _
                       "計算開始測点、計算終了測点の順になるように修正してください。" & wda
                Calc_Err_Chk = Operation.NG
            End If

            ' The result is compared with a string of eight zero flags, which is taken as "no
            ' calculation item checked".
            If Cal_Pat_Get() = "0,0,0,0,0,0,0,0" Then
                If msg <> "" Then msg &= wda
                msg &= "計算設定で、計算する項目にﾁｪｯｸを入れてください。" & wda
                Calc_Err_Chk = Operation.NG
            End If

            If Calc_Err_Chk = Operation.NG Then Line_Lb_Msg(msg, MessageControl.通常ｴﾗｰ)
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Calc_Err_Chk", MessageControl.異常ｴﾗｰ)
        End Try
    End Function

    Private Sub Bt_calc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_calc.Click
        Dim wxyz() As Point3D               '縦断DGview計算用
        Dim bs As BindingSource             'BindingSourch
        Dim i As Integer
        Try
            ' The delegates are recreated before each Excel call. A -9 return aborts before any
            ' earlier results are cleared, so a busy Excel leaves the previous calculation in
            ' place.
            DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
            DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)

            'シート一覧を取得
            If CheckLineState(DeleTimerON, DeleTimerOFF, Z1xlapp) = -9 Then
                Line_Lb_Msg("ｴｸｾﾙが通信できない状態になっています。" & vbCrLf & _
                      "すぐにｴｸｾﾙを通信可能な状態にしてください。", MessageControl.異常ｴﾗｰ)
                Exit Sub
            End If

            ' Results are cleared before validation, so a failed check leaves OutData and
            ' OffsetPoints at Nothing, which Bt_幅員勾配_Click treats as "no data".
            OutXYZ_Clear(OutXYZ)
            OutData = Nothing
            _verticalSortedData = Nothing
            OffsetPoints = Nothing

            If Calc_Err_Chk() = Operation.NG Then Exit Sub

            ' Calc_Err_Chk has already required whole-number text of at least 1 here.
            Dim SokStenLen As Double = Double.Parse(Tb_StenLen.Text)


            Dim BrekStr As String = Nothing
            bs = BrakeGrid.DataSource
            ' Break points are read first because every station conversion below takes them.
            Dim BreakPoint() As Point3D = BSource_to_xyz(bs, LineCal.ﾌﾞﾚｰｷ)

            ' Sets OutXYZ from the distance-station text and the selected relation; Pg_標高_Data_Chk
            ' and each later KSten_Pla receive this OutXYZ.
            KSten_Set(OutXYZ, Tb_距離測点.Text, Cb_測点関係.SelectedIndex, SokStenLen, BreakPoint)


            ' On NG, BrekStr comes back holding the error text that is shown.
            If Pg_標高_Data_Chk(BrekStr, BreakPoint) = Operation.NG Then
                Line_Lb_Msg(BrekStr, MessageControl.通常ｴﾗｰ)
                Exit Sub
            End If

            '線積み共通部分作成
            bs = DGView_線形.DataSource
            Dim LinePoint() As Point3D = BSource_to_xyz(bs, LineCal.線形)

            ' Base OutData holds the points computed at the regular station pitch; each later
            ' stage adds its own stations to it.
            OutData = Line_Cal_From_StenL(LinePoint, OutXYZ, SokStenLen, BreakPoint)

            ' Tb_SokDivN is not checked by Calc_Err_Chk; non-integer text throws here and is
            ' reported by the Catch as 異常ｴﾗｰ.
            Dim WrkDivSNum As Integer = Integer.Parse(Tb_SokDivN.Text)

            Dim DivSokIp() As Point3D = DivSok_Get(OutData, SokStenLen, WrkDivSNum, BreakPoint)

            ' Divided stations follow the same pattern as the later stages: compute points on the
            ' line for the extra stations, then merge them into OutData with a flag that marks
            ' their kind.
            Dim DivSokP() As Point3D = Line_Cal_From_NSok(LinePoint, OutData, DivSokIp, SokStenLen, LineCurveFlag.分割測点)
            OutData = Merge_NSok(OutData, DivSokP, SokStenLen, LineCurveFlag.分割測点)

            '任意測点
            bs = DGView_任意.DataSource
            Dim wxypZ() As Point3D = BSource_to_xyz(bs, LineCal.任意)

            KSten_Pla(OutXYZ, wxypZ, SokStenLen, BreakPoint)

            Dim wkSok() As Point3D = Line_Cal_From_NSok(LinePoint, OutData, wxypZ, SokStenLen, LineCurveFlag.任意測点)
            OutData = Merge_NSok(OutData, wkSok, SokStenLen, LineCurveFlag.任意測点)

            '標高測点
            bs = DGView_標高.DataSource
            wxyz = BSource_to_xyz(bs, LineCal.標高)

            KSten_Pla(OutXYZ, wxyz, SokStenLen, BreakPoint)

            Dim HSok() As Point3D = HLine_Make(OutXYZ, wxyz, SokStenLen, BreakPoint)
            ' Elevation stations are reduced by station before their points are computed and
            ' merged.
            HSok = Out_SameP_Chk_Sten(HSok, SokStenLen, Operation.ALL)

            wkSok = Line_Cal_From_NSok(LinePoint, OutData, HSok, SokStenLen, LineCurveFlag.標高測点)
            OutData = Merge_NSok(OutData, wkSok, SokStenLen, LineCurveFlag.標高測点)

            '幅員測点
            bs = DGView_幅員.DataSource
            wxypZ = BSource_to_xyz(bs, LineCal.幅員)

            KSten_Pla(OutXYZ, wxypZ, SokStenLen, BreakPoint)
            ' Width stations are sorted before calculation, and WPla_Line later receives this
            ' sorted list.
            wxypZ = Sort_Sten_XYZ(wxypZ, SokStenLen)         '測点順に並べる

            Dim WSok() As Point3D = Line_Cal_From_NSok(LinePoint, OutData, wxypZ, SokStenLen, LineCurveFlag.幅員測点)

            ' Runs on OutData after the elevation merge and before the width merge.
            PropagateNsokToLastPoint(OutData)

            OutData = Merge_NSok(OutData, WSok, SokStenLen, LineCurveFlag.幅員測点)

            ' Width and elevation centerline points are added before Pla_NWSok_Data and the
            ' duplicate-coordinate removal, so those two passes see them.
            WPla_Line(wxypZ, OutData, SokStenLen)           '幅員ｾﾝﾀｰﾗｲﾝ座標を仮追加する
            HPla_Line(HSok, OutData, SokStenLen)

            OutData = Pla_NWSok_Data(OutData)
            OutData = Out_SameP_Chk(OutData)             '同座標の測点を取り除く

            DspSokt_Chk(OutData, SokStenLen, BreakPoint)

            ' OffsetPoints keeps the unsorted OutData even in 縦断 mode; Bt_幅員勾配_Click writes from
            ' it.
            OffsetPoints = OutData
            ParaSet_Clear()

            ' In 縦断 mode a sorted copy is shown and kept in _verticalSortedData; otherwise OutData
            ' is shown as it is.
            If Rb_縦断.Checked Then
                _verticalSortedData = Sort_Jyu(OutData)    '縦断測点毎に基線計算をする
                Ans_Dsp(_verticalSortedData)
            Else
                Ans_Dsp(OutData)
            End If

            OutSokPat = Out_Pat_Get_SokPat()


            Ans_Btn_Ctl(ParaSet)           'ボタン制御
            DataTabControl.SelectTab("Pg_結果")

            ' The combo is rebuilt on each calculation. Item 0 is always 新規ｼｰﾄ, followed only by
            ' sheets whose XLIdx(i).ctrl(1) is 1, so combo positions do not match sheet indexes.
            OutputSheetComboBox.Items.Clear()
            OutputSheetComboBox.Items.Add("新規ｼｰﾄ")
            Dim shts As Excel.Sheets = Z1xlapp.Sheets
            For i = 1 To Z1xlapp.Sheets.Count
                If XLIdx(i).ctrl(1) = 1 Then  '共通シートではない場合
                    Dim sh As Excel.Worksheet = CType(shts(i), Excel.Worksheet)
                    OutputSheetComboBox.Items.Add(sh.Name)
                    ' Each worksheet COM reference is released inside the loop, and the Sheets
                    ' collection after it.
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(sh)
                End If
            Next
            System.Runtime.InteropServices.Marshal.ReleaseComObject(shts)

            ' Index 0 makes the next output create a new sheet unless the user picks another.
            OutputSheetComboBox.SelectedIndex = 0        '新規ｼｰﾄ

            CalcStenENtFLg = True               '計算をやり直すたびに立てる
            SaveFlg = True
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Bt_calc_Click", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub


    'コンボの値が確定したらOutputへ(この行為は全てのシートに共通「新規ｼｰﾄは除く」
    Private Sub OutputSheetKeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles OutputSheetComboBox.KeyPress
        ' Enter only moves focus to Bt_出力; it does not start the output.
        If CType(e.KeyChar, String) = vbCr Then Bt_出力.Select()       'Enter
    End Sub

    '規定のシートの選択
    Private Sub OutputSheetTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutputSheetComboBox.TextChanged
        Try
            Dim i As Integer = OutputSheetComboBox.SelectedIndex
            ' Index 0 (新規ｼｰﾄ) or -1 (typed text) leaves the text alone, so a typed name can become
            ' the name of a new sheet.
            If i > 0 Then               '新規ｼｰﾄ以降の選択された場合、シートが選択されていればそのシートの項目をセットする
                Bt_出力.Select()      '出力フォーカスを与える(確定操作)
                OutputSheetComboBox.Text = CStr(OutputSheetComboBox.SelectedItem)
            End If
        Catch ex As Exception
            MsgBox(ex.Message & "  Cb_出力ｼｰﾄ_TextChanged")
        End Try
    End Sub

    Private Sub Bt_出力_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_出力.Click

        Try
            Dim NewOreAdd As Operation      '新規ｼｰﾄ、追加
            Dim wstID As Integer
            Dim EStenCell As Excel.Range
            Dim EldCell As Excel.Range
            Dim wkRN As String
            Dim SNt As String               '処理していいかのチェック用
            Dim Twk As String               'シート名

            Dim Cnt As Integer          '個数		出力するデータの個数(計算点) 計算線
            Dim Idx As Integer          '開始行密度番号
            Dim OutDA As System.Array

            Dim wxyz() As Point3D                               '計算データ格納場所
            Dim bs As BindingSource                             'BindingSourch

            Dim wEldRange As Excel.Range
            Dim dummy As System.Array


            Dim wPAT As String
            Dim ExOBJPnt As Point3D         'wasan用ダミー


            CadDrawMode = -999
            mmsg_Off()

            DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
            DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)

            'シート一覧を取得
            If CheckLineState(DeleTimerON, DeleTimerOFF, Z1xlapp) = -9 Then
                Line_Lb_Msg("ｴｸｾﾙが通信できない状態になっています。" & vbCrLf & _
                      "すぐにｴｸｾﾙを通信可能な状態にしてください。", MessageControl.異常ｴﾗｰ)
                Exit Try
            End If

            If DGView_結果.RowCount <= 1 Then
                Line_Lb_Msg("出力するﾃﾞｰﾀがありません。" & vbCrLf & _
                            "計算ﾀﾌﾞの計算ﾎﾞﾀﾝをｸﾘｯｸして、ﾃﾞｰﾀを作成してください。OK?", MessageControl.通常ｴﾗｰ)
                Exit Try
            End If

            '=====================================出力シートの選択=============================================

            SNt = Nothing            'エラーメッセージ
            wkRN = OutputSheetComboBox.Text
            wstID = OutputSheetComboBox.SelectedIndex

            ' An index of 0 or below means a new sheet. Choosing 新規ｼｰﾄ passes Nothing as the name;
            ' typed text is compared with every sheet name ignoring case, so "sheet1" clashes with
            ' "Sheet1" and the output is stopped.
            If wstID <= 0 Then       '新規ｼｰﾄ名

                If wkRN = "新規ｼｰﾄ" Then
                    wkRN = Nothing
                Else
                    Dim shts As Excel.Sheets = Z1xlapp.Sheets
                    For i As Integer = 1 To shts.Count
                        If String.Compare(wkRN, shts(i).name, True) = 0 Then
                            SNt = "既に同名のｼｰﾄがあります。" & vbCrLf & _
                                   vbCrLf & "ｼｰﾄ名を変えてください。OK?"
                            Exit For
                        End If
                    Next
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(shts)
                End If

                If SNt Is Nothing Then          '新規ｼｰﾄ作成

                    ExlNewSheetMake(wkRN)
                    ExlKmK_Write(Z1xlapp, -999)
                    'ｵｰﾄ計測ルーチン封印

                    DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
                    DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
                    ' The new sheet is added to the index after it is created, so later index
                    ' lookups include it.
                    XLS_idx_add(DeleTimerON, DeleTimerOFF, Z1xlapp)

                    NewOreAdd = Operation.NEWW
                Else
                    Line_Lb_Msg(SNt, MessageControl.通常ｴﾗｰ)
                    Exit Try
                End If
            Else
                ' An existing sheet is passed to ExlSheetDsp; all writes below go to
                ' Z1xlapp.ActiveSheet.
                ExlSheetDsp(0, wkRN)
                NewOreAdd = Operation.ADD
            End If

            '=============================================数値作成=====================================
            bs = DGView_結果.DataSource
            wxyz = BSource_to_xyz(bs, LineCal.結果)
            ' OutDA is a two-dimensional array with one row per point in the 結果 grid; Cnt must
            ' equal its row count for the target range below to fit.
            OutDA = Make_Out_Table(wxyz, NewOreAdd, Z1xlapp, Out_Pat_Get_SokPat())  'シートへの出力形式(セット)
            Cnt = wxyz.Length               'データの個数(測点数)

            Dim wEx As Excel.Worksheet = CType(Z1xlapp.ActiveSheet, Excel.Worksheet)           'ｱｸﾃｨﾌﾞｼｰﾄ
            Twk = wEx.Name          '選択されたシート名

            Dim RowCunt As Integer          'シートの行数
            'ｼｰﾄの行数
            wEldRange = wEx.UsedRange
            Dim wRows As Excel.Range = wEldRange.Rows
            RowCunt = wRows.Count
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wRows)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wEldRange)

            ' One-row, five-column array holding the reference point: station, x, y, angle and the
            ' second point's z. The angle is converted from radians with its sign flipped, so z =
            ' -π/2 gives 90.
            dummy = System.Array.CreateInstance(GetType(Object), 1, 5)
            Dim chk As Boolean = False
            ' The reference row is filled only when ShiftId is positive and that entry's station
            ' name is not empty; chk records this.
            If ShiftId > 0 AndAlso XLIdx(ShiftId).SftSet(1).sten <> "" Then
                dummy(0, 0) = SftLocal(0)(0).sten
                dummy(0, 1) = SftLocal(0)(1).x
                dummy(0, 2) = SftLocal(0)(1).y
                dummy(0, 3) = -SftLocal(0)(1).z / Math.PI * 180
                dummy(0, 4) = SftLocal(0)(0).z
                chk = True
            End If

            'wasan部分---------------------------------
            wPAT = ""           'エラー時のパス
            ' A new sheet gets the reference row in a4:e4 with Excel events off, and its index is
            ' then re-read.
            If NewOreAdd = Operation.NEWW Then   '新規ｼｰﾄ
                Idx = 0            '開始行密度番号
                If chk = True Then
                    ExlEvnt_ONF.Invoke(False)
                    EldCell = wEx.Range("a4:e4")
                    EldCell.Value = dummy
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(EldCell)

                    DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
                    DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
                    XLS_shtidex_read(DeleTimerON, DeleTimerOFF, Z1xlapp, wEx.Index, Operation.CHG)

                End If
            Else
                ' Idx 1 leaves one empty row between old and new data. With RowCunt 10 and Cnt 5,
                ' rows 12 to 16 are written and row 11 stays blank.
                Idx = 1    '追記

                ' The sheet's stored reference point is compared field by field with the current
                ' one; the empty branch is the matching case. A missing or different point only
                ' sets a warning, and the data is still written.
                ExOBJPnt = XLS_Sft_Rng_Read(Z1xlapp, wEx.Index)
                If ExOBJPnt.sten = "" Then
                    If chk = True Then
                        wPAT = "出力ｼｰﾄにはCAD作図基準点がありません。" & vbCrLf & vbCrLf & "既に出力ｼｰﾄにある座標値と、今回出力した座標値の関係を" & vbCrLf & "確認してから作業してください。"
                    End If
                ElseIf ExOBJPnt.sten = SftLocal(0)(0).sten AndAlso _
                                   ExOBJPnt.x = SftLocal(0)(1).x AndAlso _
                                   ExOBJPnt.y = SftLocal(0)(1).y AndAlso _
                                   ExOBJPnt.Vec = -SftLocal(0)(1).z / Math.PI * 180 AndAlso _
                                   ExOBJPnt.r = SftLocal(0)(0).z Then
                Else
                    wPAT = "出力ｼｰﾄのCAD作図基準点と、出力する座標値のCAD作図基準点が違います。" & vbCrLf & vbCrLf & "既に出力ｼｰﾄにある座標値と、今回出力した座標値の関係を" & vbCrLf & "確認してから作業してください。"
                End If
            End If

            '===============================追記出力===================================
            '  一つの部屋で範囲を列指定で行うと全ての行を指定することになり、エクセルオーバーフローが発生する
            EStenCell = wEx.Cells(RowCunt + Idx + 1, Exlcell.路線行)         '追記　のスタート行
            ' The end row is RowCunt + Cnt + Idx, so exactly Cnt rows are covered whichever Idx is
            ' used, and the whole block is written in one assignment.
            EldCell = wEx.Cells(RowCunt + Cnt + Idx, Exlcell.備考)      '書きこみエンドセル設定
            wEldRange = wEx.Range(EStenCell, EldCell)                   '一度に書き込み

            ' Events stay off for the bulk write and are switched back on after the Try, whether
            ' it succeeded or not.
            ExlEvnt_ONF.Invoke(False)
            wEldRange.Value = OutDA                  '表への書き込み終了
            '=============================書き込み終了===================================
            'ｵｰﾄ計測ルーチン解除　新規 or 追加
            New_ZLayout_Set(Z1xlapp, wEx.Index)
            XLS_shtidex_read(DeleTimerON, DeleTimerOFF, Z1xlapp, wEx.Index, Operation.CHG)

            If wPAT <> "" Then          'さんが失敗
                Line_Lb_Msg(wPAT, MessageControl.通常ｴﾗｰ)
            End If

            System.Runtime.InteropServices.Marshal.ReleaseComObject(EldCell)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(EStenCell)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wEldRange)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wEx)

            Line_Lb_Msg("座標値を """ & Twk & """ に出力しました。", MessageControl.通常ｴﾗｰ)        '座標点の追加
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Bt_出力_Click", MessageControl.異常ｴﾗｰ)
        End Try

        ExlEvnt_ONF.Invoke(True)
    End Sub

    Private Sub Bt_幅員勾配_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_幅員勾配.Click
        Try
            CadDrawMode = -999

            mmsg_Off()

            DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
            DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)

            'シート一覧を取得
            If CheckLineState(DeleTimerON, DeleTimerOFF, Z1xlapp) = -9 Then
                Line_Lb_Msg("ｴｸｾﾙが通信できない状態になっています。" & vbCrLf & _
                      "すぐにｴｸｾﾙを通信可能な状態にしてください。", MessageControl.異常ｴﾗｰ)
                Exit Sub
            End If

            ' OffsetPoints is set only by a calculation that finished, and is cleared at the start
            ' of each one.
            If DGView_結果.RowCount <= 1 OrElse OffsetPoints Is Nothing Then
                Line_Lb_Msg("出力するﾃﾞｰﾀがありません。" & vbCrLf & _
                            "計算ﾀﾌﾞの計算ﾎﾞﾀﾝをｸﾘｯｸして、ﾃﾞｰﾀを作成してください。OK?", MessageControl.通常ｴﾗｰ)
                Exit Sub
            End If

            ' Width and gradient output always goes to a new, automatically named sheet.
            ExlNewSheetMake.Invoke(Nothing)            'Nothing: 自動的にシート名をセットする

            'ｵｰﾄ計測ルーチン封印
            DeleTimerON = New Dele_Timer_ON(AddressOf Idx_Make_Timer_ON)
            DeleTimerOFF = New Dele_Timer_OFF(AddressOf Idx_Make_Timer_OFF)
            XLS_idx_add(DeleTimerON, DeleTimerOFF, Z1xlapp)


            Dim wEx As Excel.Worksheet
            Dim Cnt As Integer
            Dim OutDA As System.Array
            Dim estenCell As Excel.Range
            Dim NCellRange As Excel.Range
            Dim wkRN As String

            Dim OutputSpan As Double = Double.Parse(Tb_StenLen.Text)

            OutDA = Make_Out_Table_WN(OffsetPoints, Z1xlapp, OutputSpan, Out_Pat_Get_SokPat())

            Cnt = OffsetPoints.Length       'データの個数(測点数)

            wEx = CType(Z1xlapp.ActiveSheet, Excel.Worksheet)           'ｱｸﾃｨﾌﾞｼｰﾄ
            wkRN = wEx.Name

            ' The end row is Cnt + 2, two beyond the point count, matching the two header rows
            ' formatted below; 50 points end at row 52.
            estenCell = wEx.Range(wEx.Cells(Exlcell.路線行, Exlcell.路線行), wEx.Cells(Cnt + 2, Exlcell.幅員勾配列))  'Marshal

            ' IntStep is set to -100 for the writes, and the Finally restores it to 100 even if a
            ' write throws.
            M_form.IntStep = -100  'オートの計測ルーチン
            Try
                estenCell.Value = OutDA
                XL_H_Align(Z1xlapp, wEx.Index, "a", Excel.XlHAlign.xlHAlignCenter)        '全体の左寄せを解除するためどうしても必要
                NCellRange = wEx.Range("1:2")             'Marshal
                NCellRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                XL_C_Format(Z1xlapp, wEx.Index, "b,c,d,e,f,g,h", "0_ ", XlsSettings.桁数)
                ' Columns a and b merge down across both header rows, while c to e and f to h
                ' merge across row 1 above their row-2 sub-headings.
                Range_Merge(Z1xlapp, wEx.Index, "a1:a2")                     'e.Row_Merge(行からの表示セル範囲)
                Range_Merge(Z1xlapp, wEx.Index, "b1:b2")                     'e.Row_Merge(行からの表示セル範囲)
                Range_Merge(Z1xlapp, wEx.Index, "c1:e1")                     'e.Row_Merge(行からの表示セル範囲)
                Range_Merge(Z1xlapp, wEx.Index, "f1:h1")                     'e.Row_Merge(行からの表示セル範囲)
            Finally
                M_form.IntStep = 100
            End Try
            ' The sheet index is re-read after writing so it reflects the new sheet's contents.
            XLS_shtidex_read(DeleTimerON, DeleTimerOFF, Z1xlapp, wEx.Index, Operation.CHG)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(NCellRange)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(estenCell)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wEx)

            Line_Lb_Msg("幅員、勾配を """ & wkRN & """ に出力しました。", MessageControl.通常ｴﾗｰ)
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Bt_幅員勾配_Click", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    Private Sub Tb_StenLen_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Tb_StenLen.Validating
        Try
            ' Only checks that the text parses; on failure Cancel keeps focus in the box, and the
            ' text is reset to StStenLen.
            Dim dummy As Double = Double.Parse(Tb_StenLen.Text)

            SaveFlg = True
        Catch ex As Exception
            Line_Lb_Msg("測点距離の入力に誤りがあります。OK?", MessageControl.通常ｴﾗｰ)
            e.Cancel = True

            Tb_StenLen.Text = StStenLen.ToString
        End Try
    End Sub

    Private Sub Tb_StenLen_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_StenLen.KeyPress

        ' Enter and every other non-digit key but the control keys, such as Backspace, are swallowed
        ' and move focus on. As a result, a decimal point cannot be entered.
        If CType(e.KeyChar, String) = vbCr OrElse (Char.IsDigit(e.KeyChar) = False AndAlso Char.IsControl(e.KeyChar) = False) Then
            Cb_測点関係.Select()
            e.Handled = True

            ' The spacing is parsed from the text typed so far, and OutXYZ is rebuilt from it with
            ' the current break points before being passed on with the new spacing.
            Dim SokStenLen As Double = Double.Parse(Tb_StenLen.Text)

            Dim bs As BindingSource = BrakeGrid.DataSource
            Dim BreakPoint() As Point3D = BSource_to_xyz(bs, LineCal.ﾌﾞﾚｰｷ)


            KSten_Set(OutXYZ, Tb_距離測点.Text, Cb_測点関係.SelectedIndex, SokStenLen, BreakPoint)


            ' Passes the rebuilt OutXYZ, spacing and break points to DGViewStock.Cange_Val_Set
            ' each time a key ends the entry.
            DGViewStock.Cange_Val_Set(OutXYZ, SokStenLen, BreakPoint)

        End If
    End Sub

End Class
