' Builds two-dimensional object arrays shaped like blocks of a route calculation worksheet: a
' header template, one row block each from the alignment, elevation and width binding sources, and
' a settings block. The data blocks keep the column order of the header groups: alignment in
' columns 0-5, elevation in 7-9 and width in 11-15. Every function starts its result as Nothing,
' so if any step throws it shows a message box naming itself and returns Nothing instead of an
' array.
Imports System.Data.OleDb

Partial Module 路線計算部品

    ''' <summary>
    ''' Builds a 15 by 27 header grid in which unset cells stay Nothing. When AllFlg is True, it
    ''' also fills the settings area starting at column 17.
    ''' </summary>
    Public Function New_LKmK_Set(ByVal AllFlg As Boolean) As System.Array
        New_LKmK_Set = Nothing
        Try
            Dim ary As Array
            ' Labels reach column 26 for the brake-station headings, so 27 columns is the smallest
            ' width that holds them.
            ary = Array.CreateInstance(GetType(Object), 15, 27)
            ary(0, 0) = "路線計算ｼｰﾄ"
            ary(2, 0) = "線形ﾃﾞｰﾀ"
            ary(2, 7) = "標高ﾃﾞｰﾀ"
            ary(2, 11) = "幅員ﾃﾞｰﾀ"
            ary(3, 0) = "測点"
            ary(3, 1) = "x"
            ary(3, 2) = "y"
            ary(3, 3) = "半径"
            ary(3, 4) = "A"
            ary(3, 7) = "測点"
            ary(3, 8) = "標高"
            ary(3, 9) = "ﾊﾞｰﾁｶﾙ"
            ary(3, 11) = "測点"
            ary(3, 12) = "左"
            ary(3, 14) = "右"


            ' These sub-captions go on the row named by LineCal.測点項目行, under the group captions
            ' set on rows 2 and 3. Columns 4 and 5 split the A heading into entry and exit.
            ary(初期設定.LineCal.測点項目行, 0) = "(IP名)"
            ary(初期設定.LineCal.測点項目行, 4) = "(入側)"
            ary(初期設定.LineCal.測点項目行, 5) = "(出側)"
            ary(初期設定.LineCal.測点項目行, 7) = "(*+**.***)"
            ary(初期設定.LineCal.測点項目行, 11) = "(*+**.***)"
            ary(初期設定.LineCal.測点項目行, 12) = "幅員"
            ary(初期設定.LineCal.測点項目行, 13) = "勾配"
            ary(初期設定.LineCal.測点項目行, 14) = "幅員"
            ary(初期設定.LineCal.測点項目行, 15) = "勾配"

            ary(2, 25) = "ﾌﾞﾚｰｷ測点"
            ary(3, 25) = "測点"
            ary(3, 26) = "距離"

            ' The settings labels are only placed when AllFlg is True; otherwise columns 17 to 24
            ' of the grid stay empty.
            If AllFlg = True Then
                ary(2, 17) = "測点間隔"
                ary(初期設定.LineCal.測点項目行, 17) = "測点間分割数"
                ary(初期設定.LineCal.線形ﾃﾞｰﾀ開始行, 17) = "計算設定"
                ' This default calculation pattern is a comma-separated text of eight ones,
                ' written as text rather than as a number.
                ary(7, 17) = "1,1,1,1,1,1,1,1"
                ary(初期設定.LineCal.線形ﾃﾞｰﾀ開始行, 初期設定.LineCal.各設定) = "ﾃﾞｰﾀ並び順"
                ary(8, 初期設定.LineCal.各設定) = "出力測点設定"
                ary(10, 初期設定.LineCal.各設定) = "平面出力位置"
                ary(8, 17) = "測点距離関係"
                ary(10, 17) = "計算測点"
                ary(13, 17) = "任意測点"
                ary(13, 18) = "左"
                ary(13, 21) = "右"
                ary(14, 18) = "幅"
                ary(14, 19) = "高さﾊﾟﾀｰﾝ"
                ary(14, 20) = "上下ｵﾌｾｯﾄ"
                ary(14, 21) = "幅"
                ary(14, 22) = "高さﾊﾟﾀｰﾝ"
                ary(14, 23) = "上下ｵﾌｾｯﾄ"
            End If

            New_LKmK_Set = ary

        Catch ex As Exception
            MsgBox(ex.Message & " New_LKmK_Set")
        End Try

    End Function

    ''' <summary>
    ''' Produces one row per item in LineSource, in list order, with six columns matching alignment
    ''' header columns 0 to 5. An empty source yields a zero-row array.
    ''' </summary>
    Public Function Make_LineData_Excel(ByVal LineSource As BindingSource) As System.Array
        Make_LineData_Excel = Nothing
        Try
            Dim liData As C_LineData
            Dim ary As Array
            ary = Array.CreateInstance(GetType(Object), LineSource.Count, 6)

            For i = 0 To LineSource.Count - 1
                ' Each list item is assigned to a C_LineData variable, so an item of another type
                ' makes the assignment throw and the function returns Nothing.
                liData = LineSource.List(i)
                With liData
                    ' The leading apostrophe makes Excel store the IP name as text, so names that
                    ' look numeric are not converted.
                    ary(i, 0) = "'" & .IP点名
                    ary(i, 1) = .x
                    ary(i, 2) = .y
                    ary(i, 3) = .R
                    ary(i, 4) = .入側A
                    ary(i, 5) = .出側A
                End With
            Next

            Make_LineData_Excel = ary
        Catch ex As Exception
            MsgBox(ex.Message & " Make_LineData_Excel")
        End Try
    End Function

    ''' <summary>
    ''' Produces one row per elevation item, with station, elevation and vertical-curve columns
    ''' matching header columns 7 to 9.
    ''' </summary>
    Public Function Make_HData_Excel(ByVal HSource As BindingSource) As System.Array
        Make_HData_Excel = Nothing
        Try
            Dim hiData As C_HData
            Dim ary As Array
            ary = Array.CreateInstance(GetType(Object), HSource.Count, 3)

            For i = 0 To HSource.Count - 1
                hiData = HSource.List(i)
                With hiData
                    ' The station is prefixed with an apostrophe so Excel keeps a value like
                    ' 1+20.000 as text.
                    ary(i, 0) = "'" & .測点
                    ary(i, 1) = .標高
                    ary(i, 2) = .ﾊﾞｰﾁｶﾙ
                End With
            Next

            Make_HData_Excel = ary
        Catch ex As Exception
            MsgBox(ex.Message & " Make_HData_Excel")
        End Try
    End Function

    ''' <summary>
    ''' Produces one row per width item, matching header columns 11 to 15: station, then left width
    ''' and slope, then right width and slope.
    ''' </summary>
    Public Function Make_WData_Excel(ByVal WSource As BindingSource) As System.Array
        Make_WData_Excel = Nothing
        Try
            Dim ary As Array
            ary = Array.CreateInstance(GetType(Object), WSource.Count, 5)
            Dim wiData As C_WData
            For i = 0 To WSource.Count - 1
                wiData = WSource.List(i)
                ' Items with an empty station are skipped but still use their row index. Those
                ' rows stay all Nothing, so the row count always equals WSource.Count.
                If wiData.測点 <> "" Then
                    With wiData
                        ary(i, 0) = "'" & .測点
                        ary(i, 1) = .左幅員
                        ary(i, 2) = .左勾配
                        ary(i, 3) = .右幅員
                        ary(i, 4) = .右勾配
                    End With
                End If
            Next

            Make_WData_Excel = ary
        Catch ex As Exception
            MsgBox(ex.Message & " Make_WData_Excel")
        End Try
    End Function

    ''' <summary>
    ''' Lays out the settings as label/value pairs down two columns, with each value in the row
    ''' below its label. Column 0 ends with the start and end stations on rows 9 and 10, which
    ''' leaves row 10 of column 1 empty.
    ''' </summary>
    Public Function Make_SetData_Excel(ByVal TbStenLen As String, ByVal TbCalcPt As String, ByVal CalPatGet As String _
                                       , ByVal OutPatGetR As String, ByVal OutPatGetIP As String _
                                       , ByVal OutPatGetJDOD As String, ByVal OutPatGetSokPat As String _
                                       , ByVal OutPatGetHOutPat As String, ByVal StenRel As String _
                                       , ByVal TbStSten As String, ByVal TbEdSten As String) As System.Array
        Make_SetData_Excel = Nothing
        Try
            Dim ary As Array
            ary = Array.CreateInstance(GetType(Object), 11, 2)

            ary(0, 0) = "測点間隔"
            ary(1, 0) = TbStenLen
            ary(2, 0) = "測点間分割数"
            ary(3, 0) = TbCalcPt
            ary(4, 0) = "計算設定"
            ary(5, 0) = CalPatGet
            ary(0, 1) = "曲線部作図"
            ary(1, 1) = OutPatGetR
            ary(2, 1) = "IP出力位置"
            ary(3, 1) = OutPatGetIP
            ary(4, 1) = "ﾃﾞｰﾀ並び順"
            ary(5, 1) = OutPatGetJDOD
            ary(6, 1) = "出力測点設定"
            ary(7, 1) = OutPatGetSokPat
            ary(8, 1) = "平面出力位置"
            ary(9, 1) = OutPatGetHOutPat
            ary(6, 0) = "測点距離関係"
            ary(7, 0) = StenRel
            ary(8, 0) = "計算測点"
            ' Both stations get the apostrophe prefix so Excel keeps them as station text.
            ary(9, 0) = "'" & TbStSten
            ary(10, 0) = "'" & TbEdSten

            Make_SetData_Excel = ary
        Catch ex As Exception
            MsgBox(ex.Message & " Make_SetData_Excel")
        End Try
    End Function
End Module
