' Converts between distances along a route and station text written as a count of station
' intervals plus a remainder, such as "6+5". It also sorts point lists by station and keeps an
' undo/redo history for five data grids. DGViewStock holds, for each grid, a ring of DGNo
' snapshots of the grid's data as Point3D arrays, so its constructor must run first to put each
' grid's starting data in slot 0. After each cut, paste or sort, DGV_Ope calls UnDo_Ent, which
' stores a snapshot only when the grid differs from the current one; UnDo_Get walks the ring back
' or forward, and ContMenuCtrl reads the same ring pointers to decide which menu actions are
' available. Errors are reported in a message box or swallowed, so failing calls return Nothing or
' partial results instead of throwing.
Option Explicit On

Imports System.Runtime.CompilerServices

Partial Module 路線計算部品

#Region "定数設定"

    ''' <summary>
    ''' Turns station text into a pair (intervals, remainder): "3+12.5" gives (3, 12.5) and a plain
    ''' number such as "150.5" gives (150.5, 0). Text that is not a number is looked up as a ctl
    ''' name in OutXYZ, and that point's DsPSokt pair is returned. Returns Nothing for a missing
    ''' table, empty text, an unknown name, or a two-part text that does not parse.
    ''' </summary>
    Public Function StenLen_Get_InDsp_Double(ByVal OutXYZ() As 初期設定.Point3D, ByVal InSten As String) As Double()
        '２段測点の場合
        'りゃくしすぎかー

        Dim Wreturn() As Double : StenLen_Get_InDsp_Double = Nothing : Wreturn = Nothing

        'データーテーブルが無かったらその時点でNothingを返す
        If OutXYZ Is Nothing Then Exit Function
        If InSten = "" Then Exit Function

        Try

            ' Slot 0 holds the interval count, slot 1 the remainder.
            ReDim Wreturn(1)
            Dim Wsten() As String
            ' Only the first two pieces are read, so text with more than one "+" is parsed from
            ' its first two parts.
            Wsten = InSten.Split("+"c)

            '１段測点
            If Wsten.Length = 1 Then
                ' Parsing first lets a bare distance pass through; only a parse failure falls back
                ' to the name lookup.
                Try '１段測点には小数点も指定される
                    Wreturn(0) = Double.Parse(Wsten(0))
                    Wreturn(1) = 0
                    StenLen_Get_InDsp_Double = Wreturn
                    Exit Function
                Catch ex As Exception
                    ' The first matching ctl wins; if none matches, the function exits with
                    ' Nothing.
                    For I As Integer = 0 To OutXYZ.Length - 1
                        If OutXYZ(I).ctl = InSten Then
                            Wreturn(0) = OutXYZ(I).DsPSokt(0)
                            Wreturn(1) = OutXYZ(I).DsPSokt(1)
                            StenLen_Get_InDsp_Double = Wreturn
                            Exit Function
                        End If
                    Next
                    Exit Function
                End Try

                '２段測点
            Else
                ' A parse failure here is swallowed, leaving the result Nothing.
                Try
                    Wreturn(0) = Double.Parse(Wsten(0))
                    Wreturn(1) = Double.Parse(Wsten(1))
                    StenLen_Get_InDsp_Double = Wreturn
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception
            MsgBox(ex.Message & " StenLen_Get_InDsp_Double")
        End Try

    End Function

    ''' <summary>
    ''' Formats a distance SLeng as station text for interval StenLen. With StenLen 20, 125 gives 6
    ''' intervals and remainder 5, so "6+5", while 120 gives "6". A zero interval or too large a
    ''' ratio makes the Integer conversion fail; the Catch reports it and the result stays Nothing.
    ''' </summary>
    Public Function LenSten_Get(ByVal SLeng As Double, ByVal StenLen As Double) As String

        LenSten_Get = Nothing

        Try

            Dim WSten1 As Integer
            Dim WSten2 As Double


            ' Truncation goes toward zero, so for negative distances the count is one too high and
            ' the remainder negative; the block below corrects that.
            WSten1 = Math.Truncate(SLeng / StenLen)
            WSten2 = SLeng - (WSten1 * StenLen)


            If WSten2 = 0 Then
                LenSten_Get = WSten1.ToString
                Exit Function
            Else
                ' With StenLen 20, -5 truncates to 0 with remainder -5 and is moved to -1 with
                ' remainder 15, so negative stations read "-1+15" with a positive remainder.
                If SLeng < 0 Then
                    WSten1 -= 1
                    WSten2 += StenLen
                End If

                ' Remainders below 初期設定.CloPric are treated as zero, so a distance just past a
                ' station prints as that station alone.
                If WSten2 < 初期設定.CloPric Then
                    WSten2 = 0
                End If

                ' A remainder whose text equals the interval's text counts as a full interval and
                ' is rolled into the next station instead of printing as "6+20".
                If WSten2.ToString = StenLen.ToString Then
                    WSten1 += 1
                    LenSten_Get = WSten1.ToString
                    Exit Function
                ElseIf WSten2.ToString = "0" Then
                    LenSten_Get = WSten1.ToString
                    Exit Function
                End If

            End If

            LenSten_Get = WSten1.ToString & "+" & WSten2.ToString

        Catch ex As Exception
            MsgBox(ex.Message & " LenSten_Get")
        End Try

    End Function


    ''' <summary>
    ''' Same conversion as LenSten_Get but returns (count, remainder) as numbers: 125 with interval
    ''' 20 gives (6, 5), and -5 gives (-1, 15). It never returns Nothing; on an error the Catch
    ''' reports it and the array is returned with whatever was filled in, zeros by default.
    ''' </summary>
    Public Function LenSten_Get_Double(ByVal SLeng As Double, ByVal StenLen As Double) As Double()

        Dim Wreturn(1) As Double : LenSten_Get_Double = Nothing

        Try

            Dim WSten1 As Integer : Dim WSten2 As Double


            WSten1 = Math.Truncate(SLeng / StenLen)
            WSten2 = SLeng - (WSten1 * StenLen)

            ' Exact multiples skip the adjustments and return (count, 0).
            If WSten2 <> 0 Then
                If SLeng < 0 Then
                    WSten1 -= 1
                    WSten2 += StenLen
                End If

                If WSten2 < 初期設定.CloPric Then
                    WSten2 = 0
                End If

                ' A remainder printing the same as the interval becomes the next whole station
                ' with remainder 0.
                If WSten2.ToString = StenLen.ToString Then
                    WSten1 += 1
                    WSten2 = 0
                End If

            End If
            Wreturn(0) = WSten1
            Wreturn(1) = WSten2


        Catch ex As Exception
            MsgBox(ex.Message & " LenSten_Get")
        End Try
        LenSten_Get_Double = Wreturn
    End Function

    ''' <summary>
    ''' Returns a new array of the points ordered by station. Each point's rank is the number of
    ''' points with a smaller station, found with StenLen_Get, which therefore runs n squared times.
    ''' Equal stations take the next free slots in input order, which keeps the order stable.
    ''' Example: stations 40, 20, 40 get ranks 1, 0, 1; the third point finds slot 1 taken and goes
    ''' to slot 2, giving 20, 40, 40.
    ''' </summary>
    Public Function Sort_Sten_XYZ(ByVal InData() As 初期設定.Point3D, ByVal StenLen As Double) As 初期設定.Point3D()
        '渡されたxyzを測点順にソートした物を返す
        Sort_Sten_XYZ = Nothing
        Dim WOpe As 初期設定.Operation
        ' A Nothing input returns Nothing; an empty array yields an empty result.
        If InData Is Nothing Then Exit Function
        ' Allocated before the Try, so if a station conversion fails the partly filled array is
        ' still returned.
        Dim OutXYZ(InData.Length - 1) As 初期設定.Point3D

        Try

            ' OutIndex(K) is the input index placed at sorted position K; WList marks taken
            ' positions with 9.
            Dim OutIndex(InData.Length - 1) As Integer
            Dim WList(InData.Length - 1) As Integer

            For I As Integer = 0 To InData.Length - 1
                Dim Sten As Double = StenLen_Get(InData(I).sten, StenLen, 初期設定.Operation.ALL, WOpe)
                Dim Index As Integer = 0

                For J As Integer = 0 To InData.Length - 1
                    If Sten > StenLen_Get(InData(J).sten, StenLen, 初期設定.Operation.ALL, WOpe) Then
                        Index += 1
                    End If
                Next

                ' A group of k equal stations with rank r fills slots r to r+k-1, so the forward
                ' scan always finds a free slot.
                For K As Integer = Index To InData.Length - 1
                    If WList(K) <> 9 Then
                        OutIndex(K) = I : WList(K) = 9 : Exit For
                    End If
                Next
            Next

            For I As Integer = 0 To InData.Length - 1
                OutXYZ(I) = InData(OutIndex(I))
            Next
        Catch ex As Exception
            MsgBox(ex.Message & "Sort_Sten_XYZ")

        End Try
        Return OutXYZ
    End Function

#End Region

#Region "Class DGViewStock"
    Partial Public Class DGViewStock

#Region "変数"
        ''' <summary>
        ''' Undo history. The first index is the grid (0–4 in constructor order), the second a ring
        ''' slot from 0 to DGNo-1, and each slot holds one snapshot of that grid's rows.
        ''' </summary>
        Private DGVStock()()() As 初期設定.Point3D '取消処理の為にデーターテーブルの状況を確保する

        Private DGName As String
        ''' <summary>
        ''' UsID is the slot currently shown, StID the oldest valid slot and EdID the newest; undo
        ''' is possible while UsID differs from StID, and redo while it differs from EdID.
        ''' </summary>
        Private UsID() As Integer '使用中のテーブル番号
        Private StID() As Integer '保存されている始点
        Private EdID() As Integer '保存されている最終
        Private DGNo As Integer
        Private LineXYZ() As 初期設定.Point3D
        Private StenLen As Double
        ''' <summary>
        ''' Per-grid cut data that ContMenuCtrl reads to decide whether menu entry 2 is enabled.
        ''' </summary>
        Private DGDataTbl()() As 初期設定.Point3D
        Private EmpChr As String = "##########"
        Private BKSok() As 初期設定.Point3D
        Private DGColumn As DataGridViewComboBoxColumn

#End Region

        ''' <summary>
        ''' Maps a grid to its index by the control's Name. Every caller uses the result as an index
        ''' into the per-grid arrays, so it must agree with the 0–4 order set up in the constructor.
        ''' Any other name returns an empty string, which fails the conversion to Integer in the
        ''' callers and ends them through their Catch.
        ''' </summary>
        Default Public ReadOnly Property DGVId(ByVal inDGView As DataGridView)

            Get

                Select Case inDGView.Name
                    Case "DGView_線形"
                        Return DGVIndex.線形
                    Case "DGView_標高"
                        Return DGVIndex.標高
                    Case "DGView_幅員"
                        Return DGVIndex.幅員
                    Case "DGView_任意"
                        Return DGVIndex.任意
                    Case "DGView_ﾌﾞﾚｰｷ"
                        Return DGVIndex.ﾌﾞﾚｰｷ
                    Case Else
                        Return ""
                End Select

            End Get

        End Property

        ''' <summary>
        ''' These setters replace the line, interval and BKSok that Sort_JG uses to turn row
        ''' stations into lengths; Cange_Val_Set sets all three at once.
        ''' </summary>
        Public WriteOnly Property Property_Line()

            Set(ByVal value)
                LineXYZ = value
            End Set

        End Property

        Public WriteOnly Property Property_StenLen()

            Set(ByVal value)
                StenLen = value
            End Set

        End Property

        Public WriteOnly Property Property_BKSok()

            Set(ByVal value)
                BKSok = value
            End Set

        End Property
        ''' <summary>
        ''' Stores the route data and builds five rings of DGNo slots, one per grid, with all three
        ''' pointers at slot 0. Slot 0 holds each grid's current DataSource as converted by
        ''' BSource_to_xyz. DGNo must be at least 1; otherwise slot 0 does not exist, the failure is
        ''' reported, and later grids get no starting snapshot.
        ''' </summary>
        Public Sub New(ByVal LineP() As 初期設定.Point3D, ByVal DNo As Integer, ByVal StenL As Double, ByVal InBKSok() As 初期設定.Point3D,
                     ByVal DGV_線形 As DataGridView, ByVal DGV_標高 As DataGridView, ByVal DGV_幅員 As DataGridView,
                     ByVal DGV_任意 As DataGridView, ByVal DGV_ﾌﾞﾚｰｷ As DataGridView)

            Dim DGCk As 初期設定.LineCal

            Try
                Dim Wdgv As DataGridView = Nothing : LineXYZ = LineP : DGNo = DNo : StenLen = StenL : BKSok = InBKSok

                ' Five entries, one per grid, in the order of the Select below.
                ReDim DGVStock(4) : ReDim DGDataTbl(4) : ReDim UsID(4) : ReDim StID(4) : ReDim EdID(4)

                For I As Integer = 0 To 4
                    ReDim DGVStock(I)(DGNo - 1)
                    UsID(I) = 0 : StID(I) = 0 : EdID(I) = 0

                    Select Case I
                        Case 0
                            Wdgv = DGV_線形 : DGCk = 初期設定.LineCal.線形
                        Case 1
                            Wdgv = DGV_標高 : DGCk = 初期設定.LineCal.標高
                        Case 2
                            Wdgv = DGV_幅員 : DGCk = 初期設定.LineCal.幅員
                        Case 3
                            Wdgv = DGV_任意 : DGCk = 初期設定.LineCal.任意
                        Case 4
                            Wdgv = DGV_ﾌﾞﾚｰｷ : DGCk = 初期設定.LineCal.ﾌﾞﾚｰｷ
                    End Select

                    ' This starting snapshot is the baseline that DGVCompare checks the first edit
                    ' against.
                    DGVStock(I)(UsID(I)) = BSource_to_xyz(Wdgv.DataSource, DGCk) '数値を保存

                Next

            Catch ex As Exception
                MsgBox(ex.Message & " DGViewStock.New")
            End Try

        End Sub

        Public Sub Cange_Val_Set(ByVal LXYZ() As 初期設定.Point3D, ByVal SLen As Double, ByVal BSok() As 初期設定.Point3D)
            '線隆数値を切り替える為
            Try

                ' Replaces all three values read by Sort_JG in one call.
                LineXYZ = LXYZ : StenLen = SLen : BKSok = BSok


            Catch ex As Exception
                MsgBox(ex.Message & " DGViewStock.Cange_Val_Set")
            End Try
        End Sub

        '内部変数
        Private Function InDGV_DGPat_Get(ByVal InID As Integer) As 初期設定.LineCal
            ' Maps a grid index 0–4 back to its LineCal kind in constructor order; any other index
            ' leaves -9.
            InDGV_DGPat_Get = -9
            Try
                Select Case InID
                    Case 0
                        InDGV_DGPat_Get = 初期設定.LineCal.線形
                    Case 1
                        InDGV_DGPat_Get = 初期設定.LineCal.標高
                    Case 2
                        InDGV_DGPat_Get = 初期設定.LineCal.幅員
                    Case 3
                        InDGV_DGPat_Get = 初期設定.LineCal.任意
                    Case 4
                        InDGV_DGPat_Get = 初期設定.LineCal.ﾌﾞﾚｰｷ
                End Select

            Catch ex As Exception
                MsgBox(ex.Message & " DGViewStock.InDGV_DGPat_Get")
            End Try
        End Function

        '内部関数
        Private Function DGVCompare(ByVal InDGV As DataGridView) As 初期設定.Point3D()

            ' Returns the grid's current data only when it differs from the snapshot at UsID. It
            ' returns Nothing when the data is unchanged or empty, or when anything fails, because
            ' the Catch is empty. Only the columns compared for each grid kind count, so a change
            ' in any other Point3D field is not recorded.
            DGVCompare = Nothing

            Try
                Dim WData() As 初期設定.Point3D : Dim WIdleDta As Boolean : Dim WID As Integer : Dim DGCk As 初期設定.LineCal

                WID = DGVId(InDGV) : DGCk = InDGV_DGPat_Get(WID)

                WData = BSource_to_xyz(InDGV.DataSource, DGCk)

                If WData Is Nothing Then
                    Exit Function
                Else
                    WIdleDta = False 'データー保存の判定をお押すための変数
                    ' A different row count is a change without comparing any fields.
                    If WData.Length <> DGVStock(WID)(UsID(WID)).Length Then
                        WIdleDta = True
                    Else
                        For I As Integer = 0 To WData.Length - 1

                            Select Case DGCk
                                Case 初期設定.LineCal.線形
                                    '線形
                                    If WData(I).sten <> DGVStock(WID)(UsID(WID))(I).sten Then
                                        WIdleDta = True
                                    ElseIf WData(I).x <> DGVStock(WID)(UsID(WID))(I).x Then
                                        WIdleDta = True
                                    ElseIf WData(I).y <> DGVStock(WID)(UsID(WID))(I).y Then
                                        WIdleDta = True
                                    ElseIf WData(I).Vec <> DGVStock(WID)(UsID(WID))(I).Vec Then
                                        WIdleDta = True
                                    ElseIf WData(I).Data(0) <> DGVStock(WID)(UsID(WID))(I).Data(0) Then
                                        WIdleDta = True
                                    ElseIf WData(I).Data(1) <> DGVStock(WID)(UsID(WID))(I).Data(1) Then
                                        WIdleDta = True
                                    ElseIf WData(I).Data(2) <> DGVStock(WID)(UsID(WID))(I).Data(2) Then
                                        WIdleDta = True
                                    End If

                                Case 初期設定.LineCal.標高
                                    '標高
                                    If WData(I).sten <> DGVStock(WID)(UsID(WID))(I).sten Then
                                        WIdleDta = True
                                    ElseIf WData(I).z <> DGVStock(WID)(UsID(WID))(I).z Then
                                        WIdleDta = True
                                    ElseIf WData(I).Vec <> DGVStock(WID)(UsID(WID))(I).Vec Then
                                        WIdleDta = True
                                    End If

                                Case 初期設定.LineCal.幅員, 初期設定.LineCal.任意
                                    '幅員,任意
                                    If WData(I).sten <> DGVStock(WID)(UsID(WID))(I).sten Then
                                        WIdleDta = True
                                    ElseIf WData(I).NSok(0) <> DGVStock(WID)(UsID(WID))(I).NSok(0) Then
                                        WIdleDta = True
                                    End If

                                Case 初期設定.LineCal.ﾌﾞﾚｰｷ
                                    '縦横ブレーカー
                                    If WData(I).sten <> DGVStock(WID)(UsID(WID))(I).sten Then
                                        WIdleDta = True
                                    ElseIf WData(I).x <> DGVStock(WID)(UsID(WID))(I).x Then
                                        WIdleDta = True
                                    End If
                            End Select

                        Next
                    End If

                    If WIdleDta Then

                        Return WData
                    End If
                End If
            Catch ex As Exception

            End Try

        End Function

        Private Function Sort_JG(ByVal InDGV As DataGridView) As Integer()

            ' Checks whether the grid's rows are out of station order. Each row's station becomes
            ' a length along LineXYZ through GetDspSten_From_CB and WStenLen_Get_Line, and is then
            ' ranked with the same count-smaller, first-free-slot scheme as Sort_Sten_XYZ. Returns
            ' the permutation, where WList(c) is the row that belongs at position c, only if some
            ' row would move; otherwise it returns Nothing.
            Sort_JG = Nothing

            Try
                Dim OutData() As 初期設定.Point3D : Dim StenNm As String : Dim Wdga As Integer
                Dim WList() As Integer : Dim DSokt() As Double : Dim WSokt() As Integer

                Wdga = DGVId(InDGV) : Dim DGCk As 初期設定.LineCal = InDGV_DGPat_Get(Wdga)

                OutData = BSource_to_xyz(InDGV.DataSource, DGCk)

                If OutData Is Nothing Then Exit Function
                ' An empty first station is treated as no data.
                If OutData(0).sten = "" Then Exit Function

                Dim WLen As Integer = OutData.Length - 1 : ReDim WList(WLen) : ReDim DSokt(WLen) : ReDim WSokt(WLen)

                For I As Integer = 0 To WLen
                    StenNm = 路線計算部品.GetDspSten_From_CB(LineXYZ, OutData(I).sten, StenLen, BKSok)
                    DSokt(I) = 路線計算部品.WStenLen_Get_Line(StenNm, StenLen, LineXYZ)
                Next

                Dim WFlg As Boolean = False
                For A As Integer = 0 To WLen
                    Dim WLenc As Double = DSokt(A) : Dim WCont As Integer = 0

                    For b As Integer = 0 To WLen
                        If WLenc > DSokt(b) Then WCont += 1
                    Next

                    ' WCont is replaced by the slot actually taken, so a tied row placed after its
                    ' rank counts as moved only if that slot differs from its row index.
                    For c As Integer = WCont To WLen
                        If WSokt(c) <> 9 Then WList(c) = A : WSokt(c) = 9 : WCont = c : Exit For
                    Next

                    ' Example: lengths 10, 30, 20 give ranks 0, 2, 1; row 1 lands in slot 2, so
                    ' WList 0, 2, 1 is returned.
                    If Not WCont = A Then
                        WFlg = True
                    End If
                Next

                If WFlg Then
                    Return WList
                End If
            Catch ex As Exception
                MsgBox(ex.Message & " Sort_JG")
            End Try

        End Function
        ''' <summary>
        ''' ContextMenuの制御を行う
        ''' </summary>
        ''' <returns>各操作の可否</returns>
        ''' <remarks></remarks>
        Public Function ContMenuCtrl(ByVal InDGV As DataGridView) As Boolean()

            ' All six flags start False, and the same array is returned after an error, so flags
            ' not yet set stay disabled.
            Dim WRtEnb(5) As Boolean : WRtEnb(0) = False : WRtEnb(1) = False : WRtEnb(2) = False : WRtEnb(3) = False : WRtEnb(4) = False : WRtEnb(5) = False : ContMenuCtrl = WRtEnb

            Try
                Dim Wdga As Integer : Dim WDataGdCont() As Integer : Dim WsokNm1() As String

                Wdga = DGVId(InDGV) : ReDim WDataGdCont(InDGV.Rows.Count - 1) : ReDim WsokNm1(InDGV.Rows.Count - 1)

                If Get_IdSokTbl(InDGV, WDataGdCont, WsokNm1, Nothing) Then
                    ' Entries 0 and 1 are enabled when WDataGdCont(0), filled by Get_IdSokTbl, is
                    ' positive and differs from the grid's RowCount. Entry 2 also needs stored cut
                    ' data whose first row has a station.
                    If WDataGdCont(0) > 0 Then '選択された行が有れば

                        If WDataGdCont(0) <> InDGV.RowCount Then
                            WRtEnb(0) = True : WRtEnb(1) = True
                        End If
                        If Not DGDataTbl(Wdga) Is Nothing Then '切り取りデータがあれば

                            If DGDataTbl(Wdga)(0).sten <> "" Then WRtEnb(2) = True

                        End If
                    End If
                End If

                'UnDo
                If UsID(Wdga) <> StID(Wdga) Then
                    ' Set whenever the current slot is not the oldest; entry 5 is set likewise
                    ' whenever it is not the newest. Both come from the ring pointers alone, even
                    ' with no rows selected.
                    WRtEnb(4) = True
                End If

                'ReDo
                If UsID(Wdga) <> EdID(Wdga) Then
                    WRtEnb(5) = True
                End If

                Dim Wkbn As 初期設定.LineCal = InDGV_DGPat_Get(Wdga)
                If Wkbn <> 初期設定.LineCal.線形 Then '線形並べ替えは無い
                    ' Entry 3 is offered only when Sort_JG finds rows out of order, so an already
                    ' sorted grid gets no sort entry.
                    If Sort_JG(InDGV) IsNot Nothing Then

                        WRtEnb(3) = True
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message & " ContMenuCtrl")
            End Try

            Return WRtEnb
        End Function

        ''' <summary>
        ''' Records a snapshot after an edit, but only when DGVCompare reports a change. The new
        ''' slot follows UsID around the ring and becomes EdID, which drops any redo entries past
        ''' it; when the ring is full, StID advances and the oldest entry is given up. Example with
        ''' DGNo 3 and all pointers at 0: two edits fill slots 1 and 2, and a third wraps to slot 0
        ''' and pushes StID to 1, so slot 1 becomes the oldest.
        ''' </summary>
        Public Sub UnDo_Ent(ByVal InDGV As DataGridView)

            Try

                Dim Wxyz() As 初期設定.Point3D

                Wxyz = DGVCompare(InDGV)

                If Wxyz Is Nothing Then
                    Exit Sub
                End If

                Dim Wdga As Integer = DGVId(InDGV)

                ' At the newest entry: advance both pointers, wrapping after DGNo-1, and move StID
                ' on if the new slot would overwrite the oldest.
                If UsID(Wdga) = EdID(Wdga) Then
                    If UsID(Wdga) = DGNo - 1 Then
                        UsID(Wdga) = 0 : EdID(Wdga) = 0
                        If UsID(Wdga) = StID(Wdga) Then StID(Wdga) += 1
                    Else
                        UsID(Wdga) += 1 : EdID(Wdga) += 1
                        If UsID(Wdga) = StID(Wdga) Then
                            If UsID(Wdga) = DGNo - 1 Then
                                StID(Wdga) = 0
                            Else
                                StID(Wdga) += 1
                            End If
                        End If
                    End If
                ElseIf UsID(Wdga) < EdID(Wdga) Then
                    ' After undos the next slot lies inside the kept range, so StID cannot be
                    ' reached and is left alone.
                    UsID(Wdga) += 1
                Else
                    ' The same step when the kept range has wrapped, leaving EdID below UsID.
                    If UsID(Wdga) = DGNo - 1 Then
                        UsID(Wdga) = 0
                    Else
                        UsID(Wdga) += 1
                    End If
                End If

                EdID(Wdga) = UsID(Wdga)
                DGVStock(Wdga)(UsID(Wdga)) = Wxyz


            Catch ex As Exception
                MsgBox(ex.Message & " UnDo_Ent")
            End Try

        End Sub

        ''' <summary>
        ''' Moves UsID one step and returns the snapshot there. 順転 steps toward EdID (redo) and any
        ''' other value toward StID (undo), wrapping between slot 0 and DGNo-1. It returns Nothing
        ''' at either end, so callers must treat Nothing as nothing to restore.
        ''' </summary>
        Public Function UnDo_Get(ByVal InDGV As DataGridView, ByVal Pat As 初期設定.定数) As 初期設定.Point3D()

            UnDo_Get = Nothing

            Try

                Dim Wdga As Integer = DGVId(InDGV)
                If Pat = 初期設定.定数.順転 Then
                    If UsID(Wdga) = EdID(Wdga) Then
                        ' There is no further step, so Nothing is returned.
                        Return Nothing
                    ElseIf EdID(Wdga) > UsID(Wdga) Then
                        UsID(Wdga) += 1
                    Else
                        If UsID(Wdga) = DGNo - 1 Then
                            UsID(Wdga) = 0
                        Else
                            UsID(Wdga) += 1
                        End If
                    End If
                Else
                    ' Example on a 3-slot ring with StID 2 and UsID 1: undo moves to 0, then wraps
                    ' to 2, then returns Nothing.
                    If UsID(Wdga) = StID(Wdga) Then
                        Return Nothing
                    ElseIf StID(Wdga) < UsID(Wdga) Then
                        UsID(Wdga) -= 1
                    Else
                        If UsID(Wdga) = 0 Then
                            UsID(Wdga) = DGNo - 1
                        Else
                            UsID(Wdga) -= 1
                        End If
                    End If
                End If

                If UsID(Wdga) = -9 Then
                    Return Nothing
                End If

                Return DGVStock(Wdga)(UsID(Wdga))

            Catch ex As Exception
                MsgBox(ex.Message & " UnDo_Get")
            End Try

        End Function

        ''' <summary>
        ''' Runs the menu action named by Pat. DGVEvWorkFlg is False while it runs and becomes True
        ''' only after the action and any snapshot finish; if anything throws, it stays False. An
        ''' unknown label does nothing but still sets it True.
        ''' </summary>
        Public Sub DGV_Ope(ByVal InDGV As DataGridView, ByVal Pat As String, ByRef DGVEvWorkFlg As Boolean)
            Try
                DGVEvWorkFlg = False

                Select Case Pat
                    Case "挿入"
                        Ins(InDGV, DGVEvWorkFlg)
                    Case "切り取り"
                        Del(InDGV, DGVEvWorkFlg)
                    Case "貼り付け"
                        Paste(InDGV, DGVEvWorkFlg)
                    Case "並べ替え"
                        Sort(InDGV, DGVEvWorkFlg)
                    Case "UnDo"
                        UnReDo(InDGV, DGVEvWorkFlg, 初期設定.定数.逆転)
                    Case "ReDo"
                        UnReDo(InDGV, DGVEvWorkFlg, 初期設定.定数.順転)

                End Select

                ' The snapshot is taken after the operation, so it holds the edited grid; insert,
                ' undo and redo get no snapshot here.
                If Pat = "切り取り" OrElse Pat = "貼り付け" OrElse Pat = "並べ替え" Then
                    UnDo_Ent(InDGV)
                End If

                DGVEvWorkFlg = True

            Catch ex As Exception
                MsgBox(ex.Message & " DGViewStock.DGV_Ope")
            End Try

        End Sub

    End Class
#End Region

End Module
