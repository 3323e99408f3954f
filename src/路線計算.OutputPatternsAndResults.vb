' Fills and reads back the option controls of a route calculation form and shows the filtered
' results. A shift combo is filled from the Excel workbook's sheets, and the eight station and
' side toggles round-trip through a comma-separated string of 0/1 digits, while the other radio
' groups round-trip as single-digit strings. Ans_Dsp filters a Point3D array twice: first by
' chainage between the start and end stations, then by the six-digit ctrl2 code against the
' toggles. It fills the result grid and records in ParaSet which point kinds were seen, and
' Ans_Btn_Ctl turns those flags into button and group enablement. The form-level state shared here
' is OutData, OffsetPoints, the cached _verticalSortedData, OutSokPat, ShiftId and SaveFlg.
Partial Public Class 路線計算
    Inherits CommonForm

#Region "シフト関係"

    '**************************************************************
    '　処理概要　：　シート名と値を取り出して表示コントロールに設定
    '**************************************************************
    Private Sub Sft_Cb_Ctl()
        Try
            ' Clearing first and then adding "設定無し" makes index 0 the "no shift" entry, which
            ' Cb_ｼﾌﾄ_SelectedIndexChanged maps to ShiftId 0. Every real sheet therefore sits at
            ' index 1 or above.
            Cb_ｼﾌﾄ.Items.Clear()
            Cb_ｼﾌﾄ.Items.Add("設定無し")
            ' Each COM object taken from Z1xlapp is released with ReleaseComObject as soon as its
            ' name has been read.
            Dim Sheets As Excel.Sheets = Z1xlapp.Sheets
            Dim Sheet As Excel.Worksheet
            ' The Excel sheet collection is 1-based, and the same index j is used for XLIdx, so
            ' XLIdx(j) describes sheet j.
            For j As Integer = 1 To Sheets.Count
                ' A sheet is offered only when its first shift entry has a non-empty station.
                If XLIdx(j).SftSet(1).sten <> "" Then
                    Sheet = Sheets.Item(j)
                    Cb_ｼﾌﾄ.Items.Add(Sheet.Name)
                    Runtime.InteropServices.Marshal.ReleaseComObject(Sheet)
                End If
            Next
            ' Restores the current choice. If the sheet at ShiftId has shift data, its name is
            ' shown in the combo; otherwise the combo falls back to the "設定無し" entry at index 0.
            If XLIdx(ShiftId).SftSet(1).sten <> "" Then
                Sheet = Sheets.Item(ShiftId)
                Dim NowSheetName As String = Sheet.Name
                Cb_ｼﾌﾄ.Text = NowSheetName
                Runtime.InteropServices.Marshal.ReleaseComObject(Sheet)
            Else
                Cb_ｼﾌﾄ.SelectedIndex = 0
            End If
            Runtime.InteropServices.Marshal.ReleaseComObject(Sheets)
            ' This only ever disables the shift group. Nothing in this method enables it again.
            If LocalAreaSetFlg = True OrElse Z1cddoc Is Nothing Then
                Gp_ｼﾌﾄ.Enabled = False
            End If
        Catch ex As Exception
            ' Errors are reported through Line_Lb_Msg with the method name appended, and are not
            ' rethrown. Every handler in this class follows the same pattern.
            Line_Lb_Msg(ex.Message & " Sft_Cb_Ctl", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    '**************************************************************
    '　処理概要　：　シートが切り替わった時シート名から番号を取り出す
    '　補足説明　：
    '**************************************************************
    Private Sub Cb_ｼﾌﾄ_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cb_ｼﾌﾄ.SelectedIndexChanged
        Try
            ' If nothing is selected, SelectedIndex is -1 and Items.Item throws. The Catch block
            ' reports that case.
            Dim ID As Integer = Cb_ｼﾌﾄ.SelectedIndex
            Dim NowSheetName As String = Cb_ｼﾌﾄ.Items.Item(ID).ToString()
            ' ShiftId is resolved by sheet name rather than by combo position, because the combo
            ' lists only the sheets that have shift data. If no name matches, ShiftId stays 0; if
            ' names repeat, the last match wins.
            ShiftId = 0
            If ID > 0 Then
                For j As Integer = 1 To XLIdx.Length - 1
                    If NowSheetName = XLIdx(j).SheetName Then
                        ShiftId = j
                    End If
                Next
            Else
                ShiftId = 0
            End If
            ' The drawing mode is reset to Free and the message is cleared before Line_Sft_Set_Ctl
            ' applies the newly chosen shift.
            CadDrawMode = LineCurveFlag.Free
            Call mmsg_Off()
            Call Line_Sft_Set_Ctl()
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Cb_ｼﾌﾄ_SelectedIndexChanged", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub
#End Region

#Region "パターン関係"

    '**************************************************************
    '　処理概要　：　チェックボックスからパターン文字列を作成
    '　引数説明　：　Check:ラジオボタン
    '　戻り値　　：　パターン文字列
    '　補足説明　：
    '**************************************************************
    Private Function Get_Check_Pat(ByVal Check As Boolean) As String
        ' Produces the digit that Cal_Pat_Set reads back: True becomes "1" and False becomes "0".
        Dim Pat As String = ""
        If Check = True Then
            Pat = "1"
        Else
            Pat = "0"
        End If
        Return Pat
    End Function

    '**************************************************************
    '　処理概要　：　パターン文字列からチェックボックスにセット
    '　引数説明　：　Pat:パターン文字列
    '　戻り値　　：　
    '　補足説明　：
    '**************************************************************
    Private Sub Cal_Pat_Set(ByVal Pat As String)
        Try
            ' Field i of the pattern drives the i-th button, in the same order that Cal_Pat_Get
            ' writes them. Only an exact "1" checks a button; "0", an empty field or " 1" all
            ' clear it. If there are fewer than eight fields, the remaining buttons are left as
            ' they were, and any field past the eighth is ignored. For example, "1,0,0,1,0,0,1,0"
            ' checks only 線形測点, 任意測点 and 左側.
            Dim Pats() As String = Pat.Split(","c)
            For i As Integer = 0 To Pats.Length - 1
                Select Case i
                    Case 0
                        If Pats(i) = "1" Then
                            Rb_線形測点.Checked = True
                        Else
                            Rb_線形測点.Checked = False
                        End If
                    Case 1
                        If Pats(i) = "1" Then
                            Rb_No測点.Checked = True
                        Else
                            Rb_No測点.Checked = False
                        End If
                    Case 2
                        If Pats(i) = "1" Then
                            Rb_分割測点.Checked = True
                        Else
                            Rb_分割測点.Checked = False
                        End If
                    Case 3
                        If Pats(i) = "1" Then
                            Rb_任意測点.Checked = True
                        Else
                            Rb_任意測点.Checked = False
                        End If
                    Case 4
                        If Pats(i) = "1" Then
                            Rb_標高測点.Checked = True
                        Else
                            Rb_標高測点.Checked = False
                        End If
                    Case 5
                        If Pats(i) = "1" Then
                            Rb_幅員測点.Checked = True
                        Else
                            Rb_幅員測点.Checked = False
                        End If
                    Case 6
                        If Pats(i) = "1" Then
                            Rb_左側.Checked = True
                        Else
                            Rb_左側.Checked = False
                        End If
                    Case 7
                        If Pats(i) = "1" Then
                            Rb_右側.Checked = True
                        Else
                            Rb_右側.Checked = False
                        End If
                End Select
            Next
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " CalPat_Set", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    '**************************************************************
    '　処理概要　：　パターン文字列からラジオボタンにセット
    '　引数説明　：　Pat:パターン文字列
    '　　　　　　　　Val:0=直線部作図、1=IP位置、2=データ並び、3=並べる方法,4:曲線部　5:平面　
    '　戻り値　　：　
    '　補足説明　：
    '**************************************************************
    Private Sub Out_Pat_Set(ByVal PatS As String, ByVal Val As LineCal)
        ' The parse sits outside the Try, so a non-numeric PatS throws to the caller instead of
        ' being reported here.
        Dim Pat As Integer = Integer.Parse(PatS)
        Try
            ' A number with no matching branch, such as 2 for 曲線部作図, leaves that group unchanged.
            ' LineCal values other than these five are ignored.
            Select Case Val
                Case LineCal.曲線部作図
                    If Pat = 0 Then Rb_直線.Checked = True
                    If Pat = 1 Then Rb_単曲線.Checked = True
                Case LineCal.IP出力位置
                    If Pat = 0 Then Rb_IP座標位置.Checked = True
                    If Pat = 1 Then Rb_IPｸﾘｯｸ位置.Checked = True
                Case LineCal.ﾃﾞｰﾀ並び順
                    If Pat = 0 Then Rb_縦断.Checked = True
                    If Pat = 1 Then Rb_横断.Checked = True
                Case LineCal.出力測点設定
                    If Pat = 0 Then Rb_線形測点優先.Checked = True
                    If Pat = 1 Then Rb_No測点優先.Checked = True
                    If Pat = 2 Then Rb_線形No測点.Checked = True
                Case LineCal.平面出力位置
                    If Pat = 0 Then Rb_座標位置.Checked = True
                    If Pat = 1 Then Rb_ｸﾘｯｸ位置.Checked = True

            End Select
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Out_Pat_Set", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    '**************************************************************
    '　処理概要　：　描画パターン文字列を返す
    '　引数説明　：　無し
    '　戻り値　　：　描画パターン文字列
    '　補足説明　：　
    '**************************************************************
    Private Function Cal_Pat_Get() As String
        Dim Pat As String = ""
        Try
            ' Writes the eight toggles as comma-separated digits in the fixed order that
            ' Cal_Pat_Set expects, e.g. "0,1,0,0,0,1,1,1".
            Pat = Get_Check_Pat(Rb_線形測点.Checked) & "," & _
            Get_Check_Pat(Rb_No測点.Checked) & "," & _
            Get_Check_Pat(Rb_分割測点.Checked) & "," & _
            Get_Check_Pat(Rb_任意測点.Checked) & "," & _
            Get_Check_Pat(Rb_標高測点.Checked) & "," & _
            Get_Check_Pat(Rb_幅員測点.Checked) & "," & _
            Get_Check_Pat(Rb_左側.Checked) & "," & _
            Get_Check_Pat(Rb_右側.Checked)
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Cal_Pat_Get", MessageControl.異常ｴﾗｰ)
        End Try
        Return Pat
    End Function

    '**************************************************************
    '　処理概要　：　描画パターン文字列を返す
    '　引数説明　：　無し
    '　戻り値　　：　描画パターン文字列
    '　補足説明　：　
    '**************************************************************
    Private Function Out_Pat_Get_R() As String
        Dim Pat As String = ""
        Try
            ' Round-trips with Out_Pat_Set's 曲線部作図 case: "1" restores 単曲線 and "0" restores 直線.
            Pat = Get_Check_Pat(Rb_単曲線.Checked)
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Out_Pat_Get_R", MessageControl.異常ｴﾗｰ)
        End Try
        Return Pat
    End Function

    '**************************************************************
    '　処理概要　：　描画パターン文字列を返す
    '　引数説明　：　無し
    '　戻り値　　：　描画パターン文字列
    '　補足説明　：　
    '**************************************************************
    Private Function Out_Pat_Get_IP() As String
        Dim Pat As String = ""
        Try
            ' Pairs with the IP出力位置 case of Out_Pat_Set: "1" is the click position and "0" is the
            ' coordinate position.
            Pat = Get_Check_Pat(Rb_IPｸﾘｯｸ位置.Checked)
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Out_Pat_Get_IP", MessageControl.異常ｴﾗｰ)
        End Try
        Return Pat
    End Function

    '**************************************************************
    '　処理概要　：　描画パターン文字列を返す
    '　引数説明　：　無し
    '　戻り値　　：　描画パターン文字列
    '　補足説明　：　
    '**************************************************************
    Private Function Out_Pat_Get_JDOD() As String
        Dim Pat As String = ""
        Try
            ' Pairs with the ﾃﾞｰﾀ並び順 case: "1" means 横断 and "0" means 縦断.
            Pat = Get_Check_Pat(Rb_横断.Checked)
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Out_Pat_Get_JDOD", MessageControl.異常ｴﾗｰ)
        End Try
        Return Pat
    End Function

    '**************************************************************
    '　処理概要　：　描画パターン文字列を返す
    '　引数説明　：　無し
    '　戻り値　　：　描画パターン文字列
    '　補足説明　：　
    '**************************************************************
    Private Function Out_Pat_Get_SokPat() As String
        ' Returns "0", "1" or "2" for the 出力測点設定 group. If several buttons are checked, the later
        ' test wins. If none is checked, the result is "", which Out_Pat_Set would fail to parse.
        Dim Pat As String = ""
        Try
            If Rb_線形測点優先.Checked = True Then Pat = "0"
            If Rb_No測点優先.Checked = True Then Pat = "1"
            If Rb_線形No測点.Checked = True Then Pat = "2"
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Out_Pat_Get_SokPat", MessageControl.異常ｴﾗｰ)
        End Try
        Return Pat
    End Function

    '**************************************************************
    '　処理概要　：　描画パターン文字列を返す
    '　引数説明　：　無し
    '　戻り値　　：　描画パターン文字列
    '　補足説明　：　
    '**************************************************************
    Private Function Out_Pat_Get_HOutPat() As String
        Dim Pat As String = ""
        Try
            ' As with the station pattern, the result is "" when neither button is checked, and
            ' "1" wins if both are.
            If Rb_座標位置.Checked = True Then Pat = "0"
            If Rb_ｸﾘｯｸ位置.Checked = True Then Pat = "1"

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Out_Pat_Get_HOutPat", MessageControl.異常ｴﾗｰ)
        End Try
        Return Pat
    End Function


    '**************************************************************
    '　処理概要　：　ラジオボタンの状況をセット
    '　　　　　　　　旧班動作はチェックボックスだったためその名のまま使用
    '**************************************************************
    Private Sub Rb_計算設定_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_右側.Click, Rb_左側.Click, Rb_任意測点.Click, Rb_線形測点.Click, Rb_No測点.Click, Rb_分割測点.Click, Rb_幅員測点.Click, Rb_標高測点.Click
        ' The clicked button is found by its displayed Text through a late-bound call on sender,
        ' which needs Option Strict Off. Its Checked value is then flipped, so the eight buttons
        ' act as independent on/off toggles. Changing a button's Text breaks this match.
        If sender.text = "線形測点" Then
            Rb_線形測点.Checked = Not Rb_線形測点.Checked
        End If
        If sender.text = "No測点" Then
            Rb_No測点.Checked = Not Rb_No測点.Checked
        End If
        If sender.text = "分割測点" Then
            Rb_分割測点.Checked = Not Rb_分割測点.Checked
        End If
        If sender.text = "任意測点" Then
            Rb_任意測点.Checked = Not Rb_任意測点.Checked
        End If
        If sender.text = "標高測点" Then
            Rb_標高測点.Checked = Not Rb_標高測点.Checked
        End If
        If sender.text = "幅員測点" Then
            Rb_幅員測点.Checked = Not Rb_幅員測点.Checked
        End If
        If sender.text = "左側" Then
            Rb_左側.Checked = Not Rb_左側.Checked
        End If
        If sender.text = "右側" Then
            Rb_右側.Checked = Not Rb_右側.Checked
        End If
        ' Marks the settings as changed.
        SaveFlg = True
    End Sub
#End Region

#Region "結果表示関係"

    '**************************************************************
    '　処理概要　：　６桁の詳細データから表示対象かを判定
    '　引数説明　：　セットデータ
    '　戻り値　　：　表示対象のフラグ
    '　補足説明　：　
    '**************************************************************
    Private Function Dsp_Data_Chk(ByVal OutData As Point3D) As Boolean
        ' ctrl2 is read as six decimal digits, from the most significant digit (線形測点) down to
        ' 幅員測点. For example, ctrl2 = 10203 gives digits 0,1,0,2,0,3: No測点 is 1, 任意測点 is 2 and 幅員測点
        ' is 3.
        Dim ChkF As Boolean = False
        Try
            Dim ctrl2List(5) As Integer '0=線形測点、1=No測点、2=分割測点、3=任意測点、4=標高測点、5=幅員測点

            ctrl2List(0) = CInt(Fix(OutData.ctrl2 / 100000))                              '線形測点
            ctrl2List(1) = CInt(Fix((OutData.ctrl2 Mod 100000) / 10000))                  'No測点
            ctrl2List(2) = CInt(Fix(((OutData.ctrl2 Mod 100000) Mod 10000) / 1000))       '分割測点
            ctrl2List(3) = CInt(Fix((((OutData.ctrl2 Mod 100000) Mod 10000) Mod 1000) / 100))  '任意測点
            ctrl2List(4) = CInt(Fix(((((OutData.ctrl2 Mod 100000) Mod 10000) Mod 1000) Mod 100) / 10))  '標高測点
            ctrl2List(5) = CInt((((((OutData.ctrl2 Mod 100000) Mod 10000) Mod 1000) Mod 100) Mod 10) / 1) '幅員測点

            ' The kind tests are ORed together: a point passes if any checked kind has a nonzero
            ' digit.
            If Rb_線形測点.Checked = True And ctrl2List(0) > 0 Then ChkF = True
            If Rb_No測点.Checked = True And ctrl2List(1) > 0 Then ChkF = True
            If Rb_分割測点.Checked = True And ctrl2List(2) > 0 Then ChkF = True
            If Rb_任意測点.Checked = True And ctrl2List(3) > 0 Then ChkF = True
            If Rb_標高測点.Checked = True And ctrl2List(4) > 0 Then ChkF = True
            If Rb_幅員測点.Checked = True And ctrl2List(5) > 0 Then ChkF = True
            ' A 幅員 digit of 2 or 3 marks a left-side or right-side point. The result then depends
            ' only on the matching side toggle, and the kind tests above are discarded.
            If ctrl2List(5) = 2 Then
                If Rb_左側.Checked = True Then ChkF = True Else ChkF = False
            End If

            If ctrl2List(5) = 3 Then
                If Rb_右側.Checked = True Then ChkF = True Else ChkF = False
            End If

            ' The 任意 side test runs last, so it overrides the 幅員 side test. For 10203 with No測点
            ' and 右側 checked but 左側 unchecked, the kind test gives True and the 幅員 digit 3 keeps
            ' it True. The 任意 digit 2 then sets it to False.
            If ctrl2List(3) = 2 Then
                If Rb_左側.Checked = True Then ChkF = True Else ChkF = False
            End If

            If ctrl2List(3) = 3 Then
                If Rb_右側.Checked = True Then ChkF = True Else ChkF = False
            End If

        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Dsp_Data_Cht", MessageControl.異常ｴﾗｰ)
        End Try
        Return ChkF
    End Function

    '**************************************************************
    '　処理概要　：　表示データーの各パターンデーター有無から設定の取り出し
    '　　　　　　　　任意、幅員から抽出時にはオプションにポインター数値が入って戻る
    '　引数説明　：　セットデータ、パターン設定、
    '　　　　　　　　Opt=何番目の任意点かを数字で戻す
    '　　　　　　　　任意測点追加時にフラグを追加したためREF引数を追加
    '　戻り値　　：　有り無しのフラグ
    '　補足説明　：　
    '**************************************************************
    Private Function Pat_Data_Chk(ByVal OutData As Point3D, ByVal Pat As LineCurveFlag, ByRef Opt As Integer) As Boolean
        ' Uses the same six-digit decoding as Dsp_Data_Chk and reports whether the requested
        ' kind's digit is nonzero. For 任意測点 and 幅員測点 it also passes that digit back through Opt.
        ' Opt is left untouched when the result is False or when another kind is asked for.
        Dim ChkF As Boolean = False
        Try
            Dim ctrl2List(5) As Integer '0=線形測点、1=No測点、2=分割測点、3=任意測点、4=標高測点、5=幅員測点

            ctrl2List(0) = CInt(Fix(OutData.ctrl2 / 100000))                              '線形測点
            ctrl2List(1) = CInt(Fix((OutData.ctrl2 Mod 100000) / 10000))                  'No測点
            ctrl2List(2) = CInt(Fix(((OutData.ctrl2 Mod 100000) Mod 10000) / 1000))       '分割測点
            ctrl2List(3) = CInt(Fix((((OutData.ctrl2 Mod 100000) Mod 10000) Mod 1000) / 100))  '任意測点
            ctrl2List(4) = CInt(Fix(((((OutData.ctrl2 Mod 100000) Mod 10000) Mod 1000) Mod 100) / 10))  '標高測点
            ctrl2List(5) = CInt((((((OutData.ctrl2 Mod 100000) Mod 10000) Mod 1000) Mod 100) Mod 10) / 1) '幅員測点

            ' Any Pat other than these six kinds returns False.
            Select Case Pat
                Case LineCurveFlag.線形測点
                    If ctrl2List(0) > 0 Then ChkF = True
                Case LineCurveFlag.No測点
                    If ctrl2List(1) > 0 Then ChkF = True
                Case LineCurveFlag.分割測点
                    If ctrl2List(2) > 0 Then ChkF = True
                Case LineCurveFlag.任意測点
                    If ctrl2List(3) > 0 Then
                        ChkF = True
                        Opt = ctrl2List(3)
                    End If
                Case LineCurveFlag.標高測点
                    If ctrl2List(4) > 0 Then ChkF = True
                Case LineCurveFlag.幅員測点
                    If ctrl2List(5) > 0 Then
                        ChkF = True
                        Opt = ctrl2List(5)
                    End If
            End Select
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Pat_Data_Chk", MessageControl.異常ｴﾗｰ)
        End Try
        Return ChkF
    End Function

    '**************************************************************
    '　処理概要　：　表示データーの各パターンデーター有無から設定
    '　引数説明　：　セットデータ、パターン設定、
    '　戻り値　　：　有り無しのフラグ
    '　補足説明　：　
    '**************************************************************
    Private Sub Para_Set_Set(ByVal DspP As Point3D)
        ' opt is shared by all the calls below. It is read only after Pat_Data_Chk has returned
        ' True, and that call writes it, so a stale value is never used.
        Dim opt As Integer = 0
        Try
            ' Once a ParaSet flag is True it is never tested again or cleared here, so flags
            ' accumulate over every point passed in until ParaSet_Clear resets them. Indices 0 to
            ' 5 follow the kind order; 6 and 7 are the left and right sides.
            If ParaSet(0) = False Then ParaSet(0) = Pat_Data_Chk(DspP, LineCurveFlag.線形測点, opt) '線形測点のチェック
            If ParaSet(1) = False Then ParaSet(1) = Pat_Data_Chk(DspP, LineCurveFlag.No測点, opt) 'No測点のチェック
            If ParaSet(2) = False Then ParaSet(2) = Pat_Data_Chk(DspP, LineCurveFlag.分割測点, opt) '分割測点のチェック
            ' A 任意 digit of 1 sets ParaSet(3). The 任意 digits 2 and 3 set no flag here, unlike the
            ' 幅員 digits.
            If ParaSet(3) = False Or ParaSet(6) = False Or ParaSet(7) = False Then
                If Pat_Data_Chk(DspP, LineCurveFlag.任意測点, opt) Then
                    '任意測点のチェック
                    Select Case opt
                        Case 1
                            ParaSet(3) = True
                    End Select
                End If
            End If
            If ParaSet(4) = False Then ParaSet(4) = Pat_Data_Chk(DspP, LineCurveFlag.標高測点, opt) '標高測点のチェック
            ' The 幅員 digit selects the flag directly: 1 sets ParaSet(5), 2 sets left (6) and 3
            ' sets right (7).
            If ParaSet(5) = False Or ParaSet(6) = False Or ParaSet(7) = False Then
                If Pat_Data_Chk(DspP, LineCurveFlag.幅員測点, opt) Then
                    '幅員測点のチェック
                    Select Case opt
                        Case 1
                            ParaSet(5) = True
                        Case 2
                            ParaSet(6) = True
                        Case 3
                            ParaSet(7) = True
                    End Select
                End If
            End If
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Para_Set_Set", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    ''' <summary>
    ''' The loop covers indices 0 to 7, so ParaSet must hold at least eight entries.
    ''' </summary>
    Private Sub ParaSet_Clear()
        For i As Integer = 0 To 7
            ParaSet(i) = False
        Next
    End Sub

#End Region

#Region "DGV表示部"

    '**************************************************************
    '　処理概要　：　データセット時の処理
    '　引数説明　：　セットデータ、パターン設定、
    '　戻り値　　：　
    '　補足説明　：　
    '**************************************************************
    Private Sub Rb_並べ替え_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Rb_縦断.Click, Rb_横断.Click
        Try
            ' Does nothing until calculation results exist in OutData.
            If OutData Is Nothing Then Exit Sub
            ' 縦断 shows OutData sorted by RouteCalculation.Sort_Jyu. The sort is cached in
            ' _verticalSortedData and rebuilt only while the cache is Nothing, so the cache
            ' reflects OutData as it was when it was built.
            If Rb_縦断.Checked = True Then
                If _verticalSortedData Is Nothing Then
                    _verticalSortedData = RouteCalculation.Sort_Jyu(OutData)
                    Call Ans_Dsp(_verticalSortedData)
                Else
                    Call Ans_Dsp(_verticalSortedData)
                End If
            Else
                ' 横断 shows OffsetPoints, not OutData.
                Call Ans_Dsp(OffsetPoints)
            End If
            ' Marks the settings as changed even when the already checked button is clicked again.
            SaveFlg = True
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Rb_並べ替え_Click", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

    '**************************************************************
    '　処理概要　：　出力対象データーの表示
    '　引数説明　：　セットデータ、パターン設定、
    '　　　　　　　　横断測点コントロール（ComboBox)、
    '　戻り値　　：　
    '　補足説明　：　
    '**************************************************************
    Private Sub Ans_Dsp(ByVal DspP() As Point3D)
        ' A Nothing array leaves the grid as it was.
        If DspP Is Nothing Then
            Exit Sub
        End If
        Try
            ' Tb_StenLen gives the station interval Sen. Non-numeric text throws, and the grid is
            ' not rebuilt.
            Dim Sen As Double = Double.Parse(Tb_StenLen.Text)
            Dim Bs As BindingSource = BrakeGrid.DataSource
            Dim BrkP() As Point3D = 路線計算部品.BSource_to_xyz(Bs, LineCal.ﾌﾞﾚｰｷ)

            ' A fresh BindingSource typed as C_AnsData replaces the grid's source on every call,
            ' so earlier rows are dropped. The grid's columns come from that type.
            Dim AnsList As BindingSource = New BindingSource
            AnsList.DataSource = GetType(路線計算部品.C_AnsData)
            With DGView_結果
                .DataSource = AnsList
                .ColumnHeadersDefaultCellStyle.Alignment = _
                DataGridViewContentAlignment.MiddleCenter
                ' Columns 0 to 4 are centred and columns 1 to 3 show four decimals, so the grid
                ' needs at least five columns.
                For i As Integer = 0 To 4
                    .Columns(i).DefaultCellStyle.Alignment = _
                    DataGridViewContentAlignment.MiddleCenter
                    If i = 1 OrElse i = 2 OrElse i = 3 Then
                        .Columns(i).DefaultCellStyle.Format = "f4"
                    End If
                Next

                ' The start station text is converted into a chainage StartM using the break
                ' points. It is rounded to HMenKeta decimals, away from zero, so it compares on
                ' the same footing as the points below.
                Dim StenP As Point3D = New Point3D
                Call StenP.Line_New(定数.ONN)
                StenP.sten = Cb_StSten.Text
                Call 路線計算部品.DspSokt_Set(OutXYZ, StenP, Sen, BrkP)
                Dim StartM As Double = Math.Round(路線計算部品.PtenLen_Get(StenP, Sen, Operation.ALL), HMenKeta, MidpointRounding.AwayFromZero)
                ' The end station is converted to EndM the same way.
                Dim EndP As Point3D = New Point3D
                Call EndP.Line_New(定数.ONN)
                EndP.sten = Cb_EdSten.Text
                Call 路線計算部品.DspSokt_Set(OutXYZ, EndP, Sen, BrkP)
                Dim EndM As Double = Math.Round(路線計算部品.PtenLen_Get(EndP, Sen, Operation.ALL), HMenKeta, MidpointRounding.AwayFromZero)

                ' A point's chainage is Sokt(0) × Sen + Sokt(1). For example, Sokt = (12, 5.5)
                ' with Sen = 20 gives 245.5, which is kept when StartM ≤ 245.5 ≤ EndM. Both ends
                ' are inclusive, and if StartM is greater than EndM no row passes.
                For j As Integer = 0 To DspP.Length - 1
                    If Math.Round(DspP(j).Sokt(0) * Sen + DspP(j).Sokt(1), HMenKeta, MidpointRounding.AwayFromZero) >= StartM And _
                    Math.Round(DspP(j).Sokt(0) * Sen + DspP(j).Sokt(1), HMenKeta, MidpointRounding.AwayFromZero) <= EndM Then
                        ' A point that also passes the toggle filter is added with the current
                        ' station pattern, and its kinds are recorded in ParaSet for Ans_Btn_Ctl.
                        If Dsp_Data_Chk(DspP(j)) Then
                            AnsList.Add(New 路線計算部品.C_AnsData(DspP(j), Sen, Out_Pat_Get_SokPat))
                            Call Para_Set_Set(DspP(j))
                        End If
                    End If
                Next
            End With
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Ans_Dsp", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

#End Region

#Region "出力ボタンコントロール"

    '**************************************************************
    '　処理概要　：　出力ボタンのコントロール
    '　引数説明　：　セットデータ
    '　戻り値　　：　
    '　補足説明　：　
    '**************************************************************
    Private Sub Ans_Btn_Ctl(ByVal Para() As Boolean)
        ' Para is read up to index 7, so it must hold at least eight flags.
        If Para Is Nothing Then
            Exit Sub
        End If
        Try
            ' The centre button is enabled when any point kind was seen. Left and right follow
            ' flags 6 and 7, and 任意 follows flag 3.
            Bt_Hｾﾝﾀｰ.Enabled = Para(0) Or Para(1) Or Para(2) Or Para(3) Or Para(4) Or Para(5)
            Bt_H左.Enabled = Para(6)
            Bt_H右.Enabled = Para(7)
            Bt_H任意.Enabled = Para(3)
            ' The position group, and through it the curve group, is enabled whenever at least one
            ' output button is enabled.
            Gp_出力位置.Enabled = Bt_Hｾﾝﾀｰ.Enabled Or Bt_H左.Enabled Or Bt_H右.Enabled
            'グループボックス曲線部作図の作図コントロール制御
            Gp_曲線部.Enabled = Gp_出力位置.Enabled

            '幅員の横断方向距離、もしくは幅員の任意点ある場合
            Bt_幅員勾配.Enabled = Para(6) Or Para(7)

            ' The output button simply tracks whether calculation results exist.
            If OutData Is Nothing Then
                Bt_出力.Enabled = False
            Else
                Bt_出力.Enabled = True
            End If
            'フルバージョンは出力全てそれ以外は部分機能
            Select Case FullFLg
                Case 定数.Free '出力設定と幅員勾配は使用不可
                    Gp_CadOut.Enabled = False
                Case 定数.Small
                    Gp_CadOut.Enabled = False
                Case 定数.一時停止, 定数.Temp
                    Bt_Jｾﾝﾀｰ.Enabled = Bt_Hｾﾝﾀｰ.Enabled
                    Bt_J左.Enabled = Para(6)
                    Bt_J右.Enabled = Para(7)
                    Dim Sen As Double
                    ' Unlike Ans_Dsp, a non-numeric interval does not abort here; it falls back to
                    ' StStenLen.
                    Try
                        Sen = CDbl(Tb_StenLen.Text)
                    Catch ex As Exception
                        Sen = StStenLen
                    End Try
                    ' Cross-section output needs left, right or 任意 points. When it is enabled,
                    ' Cb_横断測点 is refilled from OffsetPoints within the start and end stations.
                    Bt_横断出力.Enabled = Para(6) Or Para(7) Or Para(3)
                    If Bt_横断出力.Enabled = True Then
                        Dim Bs As BindingSource = BrakeGrid.DataSource
                        Dim BrkP() As Point3D = 路線計算部品.BSource_to_xyz(Bs, LineCal.ﾌﾞﾚｰｷ)
                        Call RouteCalculation.Cb_OudP_Set(OutXYZ, OffsetPoints, Cb_横断測点, OudCBID, Sen, Out_Pat_Get_SokPat, _
                        Cb_StSten.Text, Cb_EdSten.Text, BrkP)
                    End If


            End Select
            If FullFLg = 定数.Free Then
                DGView_標高.Enabled = False
            End If
            ' Without a CAD document, CAD output is disabled whatever FullFLg is.
            If Z1cddoc Is Nothing Then
                Gp_CadOut.Enabled = False
            End If
            ' The cross-section station combo always follows Bt_横断出力, including when this call
            ' left that button unchanged.
            Cb_横断測点.Enabled = Bt_横断出力.Enabled
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Ans_Btn_Ctl", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

#End Region

#Region "表示パターン変更"

    '**************************************************************
    '　処理概要　：　「横断測点パターン変更」
    '　引数説明　：　ラジオボタン
    '　戻り値　　：　
    '　補足説明　：　
    '**************************************************************
    Private Sub Rb_OutSok_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Rb_線形No測点.CheckedChanged, Rb_No測点優先.CheckedChanged, Rb_線形測点優先.CheckedChanged
        Try
            ' CheckedChanged fires for each button whose state changes, not only the newly checked
            ' one. When the pattern matches the stored OutSokPat, the call exits, so a repeat
            ' event that sees no change does nothing.
            If OutData Is Nothing Then Exit Sub
            If OutSokPat = Out_Pat_Get_SokPat() Then
                Exit Sub
            End If
            Dim Sen As Double = Double.Parse(Tb_StenLen.Text)
            ' Uses the same sort cache as Rb_並べ替え_Click. The 横断 branch here shows OutData rather
            ' than OffsetPoints.
            If Rb_縦断.Checked = True Then
                If _verticalSortedData Is Nothing Then
                    _verticalSortedData = RouteCalculation.Sort_Jyu(OutData)
                End If
                Call Ans_Dsp(_verticalSortedData)
            Else
                Call Ans_Dsp(OutData)
            End If
            ' Ans_Dsp reads the station pattern from the buttons itself, so OutSokPat is stored
            ' only after the grid has been rebuilt.
            OutSokPat = Out_Pat_Get_SokPat() '測点表示パターン取得
            Dim Bs As BindingSource = BrakeGrid.DataSource
            Dim BrkP() As Point3D = 路線計算部品.BSource_to_xyz(Bs, LineCal.ﾌﾞﾚｰｷ)

            ' The start and end combo texts are converted into display stations before the
            ' cross-section station combo is rebuilt with the new pattern.
            Dim StStK As String = 路線計算部品.GetDspSten_From_CB(OutXYZ, Cb_StSten.Text, Sen, BrkP)
            Dim EdStK As String = 路線計算部品.GetDspSten_From_CB(OutXYZ, Cb_EdSten.Text, Sen, BrkP)
            Call RouteCalculation.Cb_OudP_Set(OutXYZ, OffsetPoints, Cb_横断測点, OudCBID, Sen, OutSokPat, StStK, EdStK, BrkP)
            ' Marks the settings as changed so the new station pattern is treated as unsaved.
            SaveFlg = True
        Catch ex As Exception
            Line_Lb_Msg(ex.Message & " Rb_OutSok_CheckedChanged", MessageControl.異常ｴﾗｰ)
        End Try
    End Sub

#End Region

End Class
