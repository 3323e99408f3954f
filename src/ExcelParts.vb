''' <summary>
''' Drives a running Excel instance through COM interop to lay out header rows on worksheets, write
''' and read point rows (a name plus x, y, z values), search sheets for a point name, and parse
''' comma-separated point lines. The module shares one per-sheet index, XLIdx, with the rest of the
''' program. Element 0 holds the number of indexed sheets in ctrl(0). Element i belongs to sheet i
''' and holds a sheet flag in ctrl(1), per-row flags in ctrl(r), and cached x(r) and y(r), where r
''' is the worksheet row number, running from 2 to ctrl(0)+1. Most methods check that cache against
''' the live cells and call XLS_shtidex_read or the XLS_idx_* helpers when sheets move or rows
''' change. XL_Line_INOUT records a used-row snapshot that CheckLineState compares against later.
''' Each method releases the COM objects it obtains with Marshal.ReleaseComObject. Failures mostly
''' end in a MsgBox, a JmpErrMsg entry or a sentinel return value rather than an exception.
''' </summary>
Module ExcelParts
    ''' <summary>
    ''' Builds the settings header as a zero-based 6-by-5 object grid. Grid rows 0–2 hold a
    ''' three-row settings block, grid rows 3 and 4 stay Nothing so that they write as blank cells,
    ''' and grid row 5 holds the point-data column titles. Returns Nothing if building the grid
    ''' fails.
    ''' </summary>
    Public Function New_ZKmK_Set() As Array
        Dim wadd_arry As System.Array = Nothing
        Dim index_arry As System.Array

        Try
            ' The 6-by-5 shape must match the target range in ExlKmK_Write, which spans worksheet
            ' rows 1 to 6. Assigning a grid of a different size to Range.Value would either leave
            ' cells unfilled or fill them with error values.
            index_arry = Array.CreateInstance(GetType(Object), 6, 5)

            index_arry(0, 0) = "CAD作図設定"
            index_arry(1, 0) = "測点"
            index_arry(1, 1) = "CAD作図位置"
            index_arry(2, 1) = "x"
            index_arry(2, 2) = "y"
            index_arry(1, 3) = "角度"
            index_arry(1, 4) = "倍率"

            index_arry(5, 0) = "測点"
            index_arry(5, 1) = "x"
            index_arry(5, 2) = "y"
            index_arry(5, 3) = "z"
            index_arry(5, 4) = "備考"

            ' The result is assigned only after every label is in place, so a failure part-way
            ' returns Nothing rather than a partly filled grid.
            wadd_arry = index_arry
        Catch ex As Exception
            MsgBox(ex.Message & " New_ZKmK_Set")
        End Try
        Return wadd_arry
    End Function

    ''' <summary>
    ''' Writes the New_ZKmK_Set header into rows 1–6 of a sheet and then applies the matching
    ''' layout. A ShtId of -999 selects the active sheet; any other value is a 1-based sheet index.
    ''' Excel events are switched off for the duration of the write so that worksheet event handlers
    ''' do not fire on each change.
    ''' </summary>
    Public Sub ExlKmK_Write(ByVal xlapp As Excel.Application, ByVal ShtId As Integer)

        Try
            ExlEvnt_ONF(False)

            Dim w_range1 As Excel.Range
            Dim w_range As Excel.Range
            Dim wCells As Excel.Range
            Dim KmK_Array As Array
            Dim XlObj As Excel.Range
            Dim wSht As Excel.Worksheet = Nothing

            ' The -999 sentinel is replaced with the active sheet's real index, because
            ' New_ZLayout_Set below reopens the sheet by index and cannot take the sentinel.
            If ShtId = -999 Then
                wSht = xlapp.ActiveSheet
                ShtId = wSht.Index()
            Else
                Dim wSheets As Excel.Sheets = xlapp.Sheets
                wSht = wSheets(ShtId)
                ' The Sheets collection is only needed to reach the sheet, so it is released right
                ' away; wSht remains valid as a separate COM reference.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(wSheets)
            End If
            KmK_Array = New_ZKmK_Set()
            wCells = wSht.Cells
            w_range1 = wCells(1, Exlcell.路線行)
            w_range = wCells(6, Exlcell.備考)
            XlObj = wSht.Range(w_range1, w_range)
            ' Assigning the whole 2-D array to Range.Value writes every header cell in one COM
            ' call, instead of one call per cell.
            XlObj.Value = KmK_Array
            ' Formatting and merging run after the values are written, so each merged block keeps
            ' the label in its top-left cell.
            New_ZLayout_Set(xlapp, ShtId)

            System.Runtime.InteropServices.Marshal.ReleaseComObject(XlObj)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(w_range)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(w_range1)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wCells)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wSht)

            ExlEvnt_ONF(True)

        Catch ex As Exception
            ' Events are switched back on in the failure path as well; otherwise a single error
            ' would leave Excel events disabled for the rest of the session.
            ExlEvnt_ONF(True)
            MsgBox(ex.Message & " ExlKmK_Write")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the 1-based index of the active sheet, or -9 when it cannot be read, for example
    ''' when ActiveSheet fails or has no Index. Any exception is swallowed, so callers must test for
    ''' -9. CheckLineState uses that value to decide whether to nudge the Excel window.
    ''' </summary>
    Friend Function Get_ActId(ByVal xlapp) As Integer
        Dim ShtId As Integer = -9
        Dim wSht As Excel.Worksheet

        Try
            wSht = xlapp.ActiveSheet
            ShtId = wSht.Index()
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wSht)
        Catch ex As Exception
        End Try
        Return ShtId
    End Function

    ''' <summary>
    ''' Takes a snapshot of the active sheet: its UsedRange row count goes into XlsSettings.UsedRow
    ''' and its index into XlsSettings.UsedShtIdx. CheckLineState later rereads the index only when
    ''' the same sheet has grown beyond this count. UsedRange.Rows.Count counts rows from the first
    ''' used row, which is not necessarily row 1.
    ''' </summary>
    Public Sub XL_Line_INOUT(ByVal xlapp As Excel.Application)
        Dim wSht As Excel.Worksheet = Nothing
        Dim wRng As Excel.Range = Nothing
        Dim wRows As Excel.Range = Nothing

        Try
            wSht = xlapp.ActiveSheet
            wRng = wSht.UsedRange()
            wRows = wRng.Rows()
            XlsSettings.UsedRow = wRows.Count()
            XlsSettings.UsedShtIdx = wSht.Index()

        Catch ex As Exception
            MsgBox(ex.Message & " XL_Line_INOUT")
        Finally
            ' The references are released in the reverse order they were obtained. Each release
            ' checks for Nothing, so a failure part-way through releases only what was actually
            ' created.
            If wRows IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(wRows)
            If wRng IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(wRng)
            If wSht IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(wSht)
        End Try
    End Sub

    ''' <summary>
    ''' Looks for a sheet by exact name and returns its 1-based index, or -9 when no sheet has that
    ''' name or the scan fails. The first match ends the scan.
    ''' </summary>
    Public Function ShtExist_Chk(ByVal xlapp As Excel.Application, ByVal ShtName As String) As Integer
        Dim ShtVal As Integer = -9
        Dim wSheets As Excel.Sheets
        Dim wSht As Excel.Worksheet
        Dim Cnt As Integer
        Dim c_name As String
        Try
            wSheets = xlapp.Sheets
            Cnt = wSheets.Count()
            For xl_i As Integer = 1 To Cnt
                wSht = wSheets(xl_i)
                c_name = wSht.Name()
                If ShtName = c_name Then
                    ShtVal = xl_i
                End If
                System.Runtime.InteropServices.Marshal.ReleaseComObject(wSht)
                ' The break check comes after the release, so the matched sheet's reference is
                ' released before the loop is left.
                If ShtVal > 0 Then
                    Exit For
                End If
            Next
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wSheets)

        Catch ex As Exception
            MsgBox(ex.Message & " ShtExist_Chk")
        End Try

        Return ShtVal
    End Function

    ''' <summary>
    ''' Formats the five-column header that ExlKmK_Write creates. Columns a–e are centered, column a
    ''' is set to text and columns b–d to numbers with XlsSettings.桁数 decimals. Because XL_C_Format
    ''' turns each part into "part:part", "e4" becomes the single cell e4:e4, while "b" becomes the
    ''' whole column b:b. The header cells are then merged, and borders are drawn over a1:e4.
    ''' </summary>
    Public Sub New_ZLayout_Set(ByVal xlapp As Excel.Application, ByVal Idx As Integer)
        Try

            XL_H_Align(xlapp, Idx, "a,b,c,d,e", -4108) '中寄せ
            XL_C_Format(xlapp, Idx, "a", "@", XlsSettings.桁数) '文字列設定
            XL_C_Format(xlapp, Idx, "b,c,d,e4", "0_ ", XlsSettings.桁数) '数字設定
            ' These merges match the label positions in New_ZKmK_Set. For example, a2:a3 joins the
            ' label written in grid row 1 with the blank cell under it.
            Range_Merge(xlapp, Idx, "a1:e1")
            Range_Merge(xlapp, Idx, "a2:a3")
            Range_Merge(xlapp, Idx, "b2:c2")
            Range_Merge(xlapp, Idx, "d2:d3")
            Range_Merge(xlapp, Idx, "e2:e3")
            ExcelPartsB.xl_Range_Line_wrt(xlapp, Idx, "a1:e4")

        Catch ex As Exception
            MsgBox(ex.Message & " New_ZLayout_Set")
        End Try
    End Sub


    ''' <summary>
    ''' Formats a sheet made by Make_Line_Sheet. Rows 1–3 are left-aligned first, then columns a
    ''' through aa are centered, and columns a, h, l, r and z are set to text with columns b and c
    ''' as numbers. Finally, the multi-row header blocks are merged.
    ''' </summary>
    Public Sub New_Layout_Set(ByVal xlapp As Excel.Application, ByVal Idx As Integer)
        Try
            Dim wRange As Excel.Range
            Dim wSht As Excel.Worksheet
            Dim wSheets As Excel.Sheets

            wSheets = xlapp.Sheets
            wSht = wSheets(Idx)
            ' Rows("1:3") covers every cell in those rows. The column-wide centering that follows
            ' is applied later and so takes precedence for the cells in columns a to aa.
            wRange = wSht.Rows("1:3")

            wRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wRange)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wSht)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wSheets)

            ' Column letters go up to aa; XL_H_Align turns each one into a whole-column address
            ' such as "aa:aa".
            XL_H_Align(xlapp, Idx, "a,b,c,d,e,f,g,h,i,j,k,l,m,n,o,p,q,r,s,t,u,v,w,x,y,z,aa", -4108) '中寄せ
            XL_C_Format(xlapp, Idx, "a,h,l,r,z", "@", XlsSettings.桁数) '文字列設定
            XL_C_Format(xlapp, Idx, "b,c", "0_ ", XlsSettings.桁数) '数字設定

            Range_Merge(xlapp, Idx, "b4:b5")
            Range_Merge(xlapp, Idx, "c4:c5")
            Range_Merge(xlapp, Idx, "d4:d5")
            Range_Merge(xlapp, Idx, "e4:f4")
            Range_Merge(xlapp, Idx, "i4:i5")
            Range_Merge(xlapp, Idx, "j4:j5")
            Range_Merge(xlapp, Idx, "m4:n4")
            Range_Merge(xlapp, Idx, "o4:p4")
            Range_Merge(xlapp, Idx, "r14:r15")
            Range_Merge(xlapp, Idx, "s14:u14")
            Range_Merge(xlapp, Idx, "v14:x14")
            Range_Merge(xlapp, Idx, "z3:aa3")
        Catch ex As Exception
            MsgBox(ex.Message & " New_Layout_Set")
        End Try

    End Sub

    ''' <summary>
    ''' Merges one A1-style address, for example "b4:b5", on the sheet at the 1-based index Idx.
    ''' Each call fetches the Sheets collection and the sheet again and releases them, so callers
    ''' can call it many times in a row without holding references.
    ''' </summary>
    Public Sub Range_Merge(ByVal xlapp As Excel.Application, ByVal Idx As Integer, ByVal MRange As String)
        Try

            Dim wRange As Excel.Range
            Dim wSht As Excel.Worksheet
            Dim wSheets As Excel.Sheets

            wSheets = xlapp.Sheets
            wSht = wSheets(Idx)
            wRange = wSht.Range(MRange)
            wRange.Merge()
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wRange)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wSht)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wSheets)
        Catch ex As Exception
            MsgBox(ex.Message & " Range_Merge")
        End Try

    End Sub

    ''' <summary>
    ''' Creates a new sheet through ExlNewSheetMake and treats the active sheet as that new sheet.
    ''' The name Excel actually gave it is returned through MakeShtName. The method writes the
    ''' New_LKmK_Set(True) header, applies New_Layout_Set and registers the sheet with XLS_idx_add.
    ''' It returns the sheet's 1-based index, or -9 on failure.
    ''' </summary>
    Public Function Make_Line_Sheet(ByVal M_form As fm_main, ByVal Z1xlapp As Excel.Application, ByVal ShtName As String _
    , ByRef MakeShtName As String, ByVal DeleTimerON As Dele_Timer_ON, ByVal DeleTimerOFF As Dele_Timer_OFF) As Integer
        Dim Idx As Integer = -9

        Try
            ExlNewSheetMake(ShtName)
            Dim wSht As Excel.Worksheet = Z1xlapp.ActiveSheet()
            ' The name is read back from Excel rather than copied from ShtName, so callers receive
            ' the name the sheet really has.
            MakeShtName = wSht.Name()
            Dim KmK_Array As Array = New_LKmK_Set(True)

            Dim XlObj As Excel.Range
            ' The range runs from cell (Exlcell.路線行, Exlcell.路線行) to (LineCal.路線ｼｰﾄ行,
            ' LineCal.路線ｼｰﾄ列). It must match the dimensions of the array returned by New_LKmK_Set.
            XlObj = wSht.Range(wSht.Cells(Exlcell.路線行, Exlcell.路線行), wSht.Cells(LineCal.路線ｼｰﾄ行, LineCal.路線ｼｰﾄ列))
            ' M_form.IntStep is set to -100 before the bulk write and to 100 after the layout is
            ' done.
            M_form.IntStep = -100

            Z1xlapp.ScreenUpdating = False '表示更新off
            XlObj.Value = KmK_Array
            New_Layout_Set(Z1xlapp, wSht.Index)
            Z1xlapp.ScreenUpdating = True '表示更新on
            M_form.IntStep = 100
            Idx = wSht.Index()

            System.Runtime.InteropServices.Marshal.ReleaseComObject(XlObj)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wSht)

            ' XLS_idx_add runs after the sheet is fully built and its references are released, so
            ' the index it builds sees the finished sheet.
            XLS_idx_add(DeleTimerON, DeleTimerOFF, Z1xlapp)

        Catch ex As Exception
            MsgBox(ex.Message & " Make_Line_Sheet", MsgBoxStyle.OkCancel)
        End Try
        Return Idx
    End Function

    ''' <summary>
    ''' Looks up SftXYZ.sten on every flagged sheet through Same_Sten_Get_Tbl. When the name is
    ''' found, SftSet(0) of the given XLIdx entry receives the first match's name and x, y.
    ''' SftSet(1) receives the same name with SftXYZ's x, y, Vec and the absolute value of r. When
    ''' the name is empty or not found, nothing is stored.
    ''' </summary>
    Public Function sft_set(ByVal xlapp As Excel.Application, ByVal ShtCount As Integer, ByVal SftXYZ As Point3D) As Operation

        sft_set = Operation.NG
        Try
            Dim xyz_tbl() As Point3D
            Try
                xyz_tbl = Same_Sten_Get_Tbl(xlapp, SftXYZ.sten)
                If Not xyz_tbl Is Nothing Then
                    ' Only the first hit, xyz_tbl(0), is used. If the name appears on several
                    ' sheets, the hit from the lowest sheet index wins.
                    XLIdx(ShtCount).SftSet(0).sten = xyz_tbl(0).sten
                    XLIdx(ShtCount).SftSet(0).x = xyz_tbl(0).x
                    XLIdx(ShtCount).SftSet(0).y = xyz_tbl(0).y

                    XLIdx(ShtCount).SftSet(1).sten = xyz_tbl(0).sten
                    XLIdx(ShtCount).SftSet(1).x = SftXYZ.x
                    XLIdx(ShtCount).SftSet(1).y = SftXYZ.y
                    XLIdx(ShtCount).SftSet(1).Vec = SftXYZ.Vec
                    ' Math.Abs means a negative r is stored as its magnitude, for example -2.5
                    ' becomes 2.5.
                    XLIdx(ShtCount).SftSet(1).r = Math.Abs(SftXYZ.r)
                End If
            Catch ex As Exception
                MsgBox(ex.Message & " sft_set")
            End Try
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Copies the pair stored by sft_set into SftLocal(0)(0) and SftLocal(0)(1), and sets
    ''' OperationHelpMenu to -1 on success or 1 when nothing is set. It does nothing when
    ''' LocalAreaSetFlg is already set or when ShtCount is past the end of XLIdx.
    ''' </summary>
    Public Sub LocalSet_Chk(ByVal ShtCount As Integer)

        If LocalAreaSetFlg Then
            Exit Sub
        End If
        ' The out-of-range test runs only when XLIdx exists. A Nothing XLIdx falls through to the
        ' next test, which sets OperationHelpMenu to 1.
        If XLIdx IsNot Nothing AndAlso ShtCount > XLIdx.Length - 1 Then
            Exit Sub
        End If
        If XLIdx Is Nothing OrElse ShtCount < 1 Then
            OperationHelpMenu = 1
            Exit Sub
        End If

        Try
            With XLIdx(ShtCount)
                ' An empty SftSet(1).sten means sft_set never found a match for this entry.
                If Not .SftSet(1).sten = "" Then
                    ' A zero r is replaced with 1 before it is copied into SftLocal(0)(0).z, so
                    ' that z is never 0.
                    If .SftSet(1).r = 0 Then
                        .SftSet(1).r = 1
                    End If

                    ' Point 0 takes its name and x, y from the matched sheet row; its z slot holds
                    ' the r value rather than a height.
                    SftLocal(0)(0).sten = .SftSet(0).sten
                    SftLocal(0)(0).x = .SftSet(0).x
                    SftLocal(0)(0).y = .SftSet(0).y
                    SftLocal(0)(0).z = .SftSet(1).r

                    SftLocal(0)(1).x = .SftSet(1).x
                    SftLocal(0)(1).y = .SftSet(1).y
                    ' For example, a Vec of 90 becomes -π/2, about -1.5708, and a Vec of -45
                    ' becomes about 0.7854.
                    SftLocal(0)(1).z = .SftSet(1).Vec * (-Math.PI / 180) '°のままだと正値で変換出来ないので

                    OperationHelpMenu = -1
                Else
                    OperationHelpMenu = 1
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message & " LocalSet_Chk")
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when every character is an ASCII letter, a digit, * + , - . / or =. An
    ''' empty string passes, because the loop never runs. Any other character, including a space
    ''' (32) or a full-width character, returns False at the first occurrence. For example, "A-1"
    ''' returns True and "A 1" returns False.
    ''' </summary>
    Public Function ChkUsedChar(ByVal InString As String) As Boolean
        Dim Asc_CODE As Integer
        ChkUsedChar = True
        For xl_i As Integer = 0 To InString.Length - 1 Step 1
            Asc_CODE = Asc(InString.Substring(xl_i, 1))
            Select Case Asc_CODE
                Case 42 To 57, 61 '*+,-./0-9=
                Case 65 To 90 'A-Z
                Case 97 To 122 'a-z
                Case Else
                    ChkUsedChar = False
                    Exit For
            End Select
        Next
    End Function

    ''' <summary>
    ''' Returns 1 when the string is one character whose Asc code is 0–255, 2 when it is one
    ''' character with any other code, and 0 for every other length, including empty strings and
    ''' Nothing. Asc depends on the system code page, so the same character can be classed
    ''' differently on differently configured machines.
    ''' </summary>
    Public Function GetCharWidthType(ByVal myString As String) As Integer
        If Len(myString) = 1 Then
            '文字列の長さが1なら
            If Asc(myString) >= 0 And Asc(myString) <= 255 Then
                '半角
                GetCharWidthType = 1
            Else
                '全角
                GetCharWidthType = 2
            End If
        Else
            GetCharWidthType = 0
        End If
    End Function

    ''' <summary>
    ''' Parses one comma-separated line whose first field equals "A01", ignoring case. Field 2
    ''' becomes sten and fields 3–5 become x, y and z; field 1 is ignored. Lines with fewer than
    ''' three fields or another first field return Nothing, which is the default structure with ctrl
    ''' unset. For example, "A01,7,P1,100.5,200.25,3" gives sten "P1", x 100.5, y 200.25, z 3, and
    ''' ctrl Operation.Y.
    ''' </summary>
    Public Function cnv_sima(ByVal instring As String) As spacsv
        cnv_sima = Nothing

        Dim infmt() As String
        If instring Is Nothing Then
            Exit Function
        End If
        Try
            ' The split is a plain comma split, so quotes are not interpreted and a comma inside a
            ' field shifts every later field by one.
            infmt = instring.Split(",")
            Dim fmlen As Integer = infmt.Length

            ' At least three fields are needed, because field 2 holds the name.
            If fmlen > 2 Then
                If String.Compare("A01", infmt(0), True) = 0 Then
                    Dim setchg As spacsv
                    setchg.sten = ""
                    setchg.x = 0
                    setchg.y = 0
                    setchg.z = 0
                    Select Case fmlen
                        Case 3
                            setchg.sten = infmt(2)
                        Case 4
                            setchg.sten = infmt(2)
                            Try
                                setchg.x = Double.Parse(infmt(3))
                            Catch ex As Exception
                            End Try
                        Case 5
                            setchg.sten = infmt(2)
                            ' If x parses but y fails, x is kept and y and z stay 0, because the
                            ' parses run in order inside one Try block.
                            Try
                                setchg.x = Double.Parse(infmt(3))
                                setchg.y = Double.Parse(infmt(4))
                            Catch ex As Exception
                            End Try
                        ' Six or more fields land here; anything after field 5 is ignored.
                        ' Double.Parse uses the current culture's decimal separator.
                        Case Else
                            setchg.sten = infmt(2)
                            Try
                                setchg.x = Double.Parse(infmt(3))
                                setchg.y = Double.Parse(infmt(4))
                                setchg.z = Double.Parse(infmt(5))
                            Catch ex As Exception
                            End Try
                    End Select
                    cnv_sima = setchg
                    ' ctrl is set only on this path, so a Nothing result never carries
                    ' Operation.Y.
                    cnv_sima.ctrl = Operation.Y
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " cnv_sima")
        End Try

    End Function

    ''' <summary>
    ''' Parses a line with exactly five commas (six fields) in which fields 1 and 2 are quoted.
    ''' Their first and last characters are removed. Field 1 becomes sten, and when sten12 is -1,
    ''' field 2 is appended if ChkUsedChar accepts it. Fields 3–5 become x, y and z. ctrl is 9 on
    ''' success and -9 otherwise. For example, P,"No1","A",1.5,2.5,3.5 with sten12 = -1 gives sten
    ''' "No1A", x 1.5, y 2.5, z 3.5, and ctrl 9.
    ''' </summary>
    Public Function ParseCsvLine(ByVal instring As String, ByVal sten12 As Integer) As spacsv
        Dim indexk As Integer
        Dim indexn As Integer
        Dim kmoj As String
        Dim kaiji As Integer = 0
        Dim errflg As Integer = 0
        Dim errcnt As Integer = 0
        Dim infmt() As String
        Dim stenadd As String

        ' Errors are routed by the stage marker errflg. A failure before or during name handling
        ' (stage 0 or 1) ends with ctrl -9. A failure while parsing numbers (stage 2) counts the
        ' error and resumes at the next line.
        On Error GoTo L0
        ParseCsvLine.ctrl = -9

        ' Every comma is counted, including commas inside quotes, so a quoted name that contains a
        ' comma changes the count and the line is rejected.
        For indexk = 0 To instring.Length - 1 Step 1
            kmoj = instring.Substring(indexk, 1)
            indexn = String.Compare(kmoj, ",")
            If indexn = 0 Then
                kaiji += 1
            End If
        Next

        infmt = instring.Split(",")

        If kaiji = 5 Then
            errflg = 1
            ' Removing the last and then the first character assumes field 1 has at least two
            ' characters. A shorter field raises an error in stage 1, and the line returns -9.
            ParseCsvLine.sten = infmt(1).Remove(infmt(1).Length - 1, 1)
            ParseCsvLine.sten = ParseCsvLine.sten.Remove(0, 1) '先頭の「"」を削除
            If sten12 = -1 Then
                stenadd = infmt(2).Remove(infmt(2).Length - 1, 1)
                stenadd = stenadd.Remove(0, 1) '先頭の「"」を削除
                If ChkUsedChar(stenadd) Then
                    ParseCsvLine.sten = ParseCsvLine.sten & stenadd
                End If
            End If


            ' From here on, a bad number leaves that coordinate at 0 and parsing continues. Only
            ' when all three parses fail does errcnt reach 3 and the line count as rejected.
            errflg = 2
            ParseCsvLine.x = Double.Parse(infmt(3))
            ParseCsvLine.y = Double.Parse(infmt(4))
            ParseCsvLine.z = Double.Parse(infmt(5))

            If errcnt = 3 Then
                ParseCsvLine.ctrl = -9
                Exit Function
            End If
            ParseCsvLine.ctrl = 9

        End If

        Exit Function
L0:

        ' Stages 0 and 1 do not resume; they fall through to set ctrl to -9 and leave the
        ' function.
        Select Case errflg
            Case 0
            Case 1
            Case 2
                errcnt += 1
                Resume Next
        End Select

        ParseCsvLine.ctrl = -9

    End Function

    ''' <summary>
    ''' Writes komok(0), komok(1) and so on into row setlin of the active sheet, starting at column
    ''' 1. Each cell reference is released inside the loop, so a long array does not pile up COM
    ''' references.
    ''' </summary>
    Public Function WriteKomokuRow(ByVal xlapp As Excel.Application, ByVal komok() As String, ByVal setlin As Integer) As Integer
        Dim i As Integer = 0
        Dim Kmkmax As Integer

        Try
            Kmkmax = komok.Length
            Dim wSht As Excel.Worksheet = xlapp.ActiveSheet()
            Dim wCells As Excel.Range = wSht.Cells
            Dim Wrng1 As Excel.Range
            For i = 0 To Kmkmax - 1
                Wrng1 = wCells(setlin, i + 1)
                Wrng1.Value = komok(i)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(Wrng1)
            Next

            System.Runtime.InteropServices.Marshal.ReleaseComObject(wCells)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wSht)

        Catch ex As Exception
            MsgBox(ex.Message & " xl_kmk_wrt")
        End Try

    End Function

    ''' <summary>
    ''' Like WriteKomokuRow, but the first value goes to column setx. For example, three items with
    ''' setlin 5 and setx 4 go to D5, E5 and F5.
    ''' </summary>
    Public Function WriteKomokuRowAt(ByVal xlapp As Excel.Application, ByVal komok() As String, ByVal setlin As Integer, ByVal setx As Integer) As Integer
        Dim i As Integer = 0
        Dim Kmkmax As Integer

        Try
            Kmkmax = komok.Length
            Dim wSht As Excel.Worksheet = xlapp.ActiveSheet()
            Dim wCells As Excel.Range = wSht.Cells
            Dim Wrng1 As Excel.Range
            For i = 0 To Kmkmax - 1
                Wrng1 = wCells(setlin, setx + i)
                Wrng1.Value = komok(i)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(Wrng1)
            Next

            System.Runtime.InteropServices.Marshal.ReleaseComObject(wCells)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wSht)

        Catch ex As Exception
            MsgBox(ex.Message & " xl_kmk_wrt_xy")
        End Try

    End Function

    ''' <summary>
    ''' Finds the XLIdx entry whose SheetName equals the active sheet's name and returns its
    ''' ctrl(0)+2. Indexed rows run from 2 to ctrl(0)+1, so this is the first row after the indexed
    ''' data; for example, a ctrl(0) of 10 gives row 12. Returns 0 when the active sheet is not
    ''' indexed.
    ''' </summary>
    Public Function xl_line_get(ByVal xlapp As Excel.Application) As Integer

        Dim i As Integer
        Dim RtnSht As Integer = 0
        Dim wSht As Excel.Worksheet = Nothing

        Try
            Dim W_Act_name As String
            wSht = xlapp.ActiveSheet
            W_Act_name = wSht.Name

            For i = 0 To XLIdx(0).ctrl(0) - 1
                If W_Act_name = XLIdx(i + 1).SheetName Then
                    RtnSht = XLIdx(i + 1).ctrl(0) + 2
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message & " xl_line_get(ｴｸｾﾙ部品)")
        Finally
            If wSht IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(wSht)
        End Try

        Return RtnSht
    End Function


    ''' <summary>
    ''' xlapp.Cells refers to the active sheet, so the point is written there. sten, x, y and z go
    ''' to columns 1–4 of row setlin. The inner block reports write failures and always releases the
    ''' four cells; the outer block catches failures while obtaining them.
    ''' </summary>
    Public Sub WritePointCells(ByVal xlapp As Excel.Application, ByVal cddt As spacsv, ByVal setlin As Integer)
        Try
            With xlapp
                Dim Wrange1 As Excel.Range = .Cells(setlin, 1)
                Dim Wrange2 As Excel.Range = .Cells(setlin, 2)
                Dim Wrange3 As Excel.Range = .Cells(setlin, 3)
                Dim Wrange4 As Excel.Range = .Cells(setlin, 4)
                Try
                    Wrange1.Value = cddt.sten
                    Wrange2.Value = cddt.x
                    Wrange3.Value = cddt.y
                    Wrange4.Value = cddt.z
                Catch ex As Exception
                    MsgBox(ex.Message & " xls_wrt_cddt1")
                Finally
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(Wrange1)
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(Wrange2)
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(Wrange3)
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(Wrange4)
                End Try
            End With
        Catch ex As Exception
            MsgBox(ex.Message & " xls_wrt_cddt0")
        End Try
    End Sub

    ''' <summary>
    ''' Same as WritePointCells but writes only sten, x and y to columns 1–3. It also releases the
    ''' Cells collection it fetched.
    ''' </summary>
    Public Sub xls_wrt_Line_cddt(ByVal xlapp As Excel.Application, ByVal cddt As spacsv, ByVal setlin As Integer)
        Try
            Dim wcell As Excel.Range = xlapp.Cells
            Dim Wrange1 As Excel.Range = wcell(setlin, 1)
            Dim Wrange2 As Excel.Range = wcell(setlin, 2)
            Dim Wrange3 As Excel.Range = wcell(setlin, 3)
            Try
                Wrange1.Value = cddt.sten
                Wrange2.Value = cddt.x
                Wrange3.Value = cddt.y
            Catch ex As Exception
                MsgBox(ex.Message & " xls_wrt_Line_cddt1")
            Finally
                System.Runtime.InteropServices.Marshal.ReleaseComObject(Wrange1)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(Wrange2)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(Wrange3)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(wcell)
            End Try

        Catch ex As Exception
            MsgBox(ex.Message & " xls_wrt_Line_cddt0")
        End Try

    End Sub

    ''' <summary>
    ''' Wraps XLS_data_get. The matches are returned through getpoi, and the result is Operation.Y
    ''' when the first element's ctrl0 is Operation.Y. Falling through and any runtime error both
    ''' reach L0, which returns -9.
    ''' </summary>
    Public Function xls_sten_get(ByVal DeleTimerON As Dele_Timer_ON, ByVal DeleTimerOFF As Dele_Timer_OFF, ByVal xlapp As Excel.Application, ByVal chgxldata As spacsv, _
                            ByRef getpoi() As Point3D) As Integer
        On Error GoTo L0
        Dim errflg As Integer = -9
        getpoi = XLS_data_get(DeleTimerON, DeleTimerOFF, xlapp, chgxldata)
        If getpoi(0).ctrl0 = Operation.Y Then
            Return Operation.Y
        End If

L0:
        Return errflg
    End Function

    ''' <summary>
    ''' Looks for an indexed row, on any flagged sheet, whose cached x and y lie within 100 ×
    ''' CadParameters.精度 of indata. For example, with a precision of 0.001 the window is 0.1. It
    ''' rereads that row's name, x and y from the sheet. If the row still holds indata.sten,
    ''' indata.z is written to its CAD位置測点行 cell and Operation.Y is returned. If no row matches, the
    ''' result is -9. ctrlflg records how far the search got, so the error message can name the
    ''' sheet and row.
    ''' </summary>
    Public Function XLS_data_Set(ByVal DeleTimerON As Dele_Timer_ON, ByVal DeleTimerOFF As Dele_Timer_OFF, ByVal xlapp As Excel.Application, ByVal indata As spacsv) As Integer
        Dim indexk As Integer
        Dim indexn As Integer
        Dim errflg As Integer = -9

        Dim wsht As Excel.Worksheet
        wsht = xlapp.ActiveSheet
        Dim actNo As Integer = wsht.Index
        System.Runtime.InteropServices.Marshal.ReleaseComObject(wsht)
        Dim xlsstn_range As Excel.Range
        Dim xls_range As Excel.Range
        Dim xls_y_range As Excel.Range
        Dim xls_z_range As Excel.Range
        Dim xls_x As Double
        Dim xls_y As Double
        Dim xls_sten As String
        Dim xlssheets As Excel.Sheets = Nothing
        Dim sxlsht As Excel.Worksheet
        Dim ctrlflg As Integer
        Try
            xlssheets = xlapp.Sheets
            For indexk = 0 To XLIdx(0).ctrl(0) - 1

                If XLIdx(indexk + 1).ctrl(1) = 1 Then
                    ctrlflg = 0
                    For indexn = 0 To XLIdx(indexk + 1).ctrl(0) - 1
                        If XLIdx(indexk + 1).ctrl(indexn + 2) = Operation.Y Then
                            ctrlflg = 1
                            ' And evaluates both sides. A row matches only when both x and y are
                            ' inside the window; one close coordinate is not enough.
                            If Math.Abs(indata.x - XLIdx(indexk + 1).x(indexn + 2)) < CadParameters.精度 * 100 And Math.Abs(indata.y - XLIdx(indexk + 1).y(indexn + 2)) < CadParameters.精度 * 100 Then
                                ctrlflg = 2

                                sxlsht = xlssheets(indexk + 1)
                                ' indexn+2 is used directly as the worksheet row, because XLIdx
                                ' stores row r at position r.
                                xls_range = sxlsht.Cells(indexn + 2, Exlcell.xdata)
                                xls_y_range = sxlsht.Cells(indexn + 2, Exlcell.ydata)
                                xlsstn_range = sxlsht.Cells(indexn + 2, Exlcell.路線行)
                                xls_x = xls_range.Value()
                                xls_y = xls_y_range.Value()
                                xls_sten = xlsstn_range.Value()
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(xls_range)
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(xls_y_range)
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(xlsstn_range)
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(sxlsht)

                                ' When both the live x and y differ from the cache by more than
                                ' the window, the cache for this sheet is stale. The sheet's index
                                ' is reread and the inner loop ends, so the search moves on to the
                                ' next sheet.
                                If Math.Abs(xls_x - XLIdx(indexk + 1).x(indexn + 2)) > CadParameters.精度 * 100 And Math.Abs(xls_y - XLIdx(indexk + 1).y(indexn + 2)) > CadParameters.精度 * 100 Then

                                    If XLS_shtidex_read(DeleTimerON, DeleTimerOFF, xlapp, indexk + 1, Operation.CHG) <> Operation.NG Then
                                        Exit For
                                    Else
                                        JmpErrMsg.ErrMsg = "Error XLS_data_Set(ｴｸｾﾙ部品)"
                                        JmpErrMsg.ErrNo = 1
                                        Return errflg
                                    End If
                                End If
                                ctrlflg = 3

                                ' A coordinate match alone is not enough; the name in the row must
                                ' also equal indata.sten before z is written.
                                If xls_sten = indata.sten Then

                                    sxlsht = xlssheets(indexk + 1)
                                    xls_z_range = sxlsht.Cells(indexn + 2, Exlcell.CAD位置測点行)
                                    xls_z_range.Value = indata.z
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(xls_z_range)
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(sxlsht)
                                    errflg = Operation.Y
                                    Return errflg
                                End If
                            End If
                        End If
                    Next
                End If
            Next

        Catch ex As Exception
            ' ctrlflg 1 and 3 mean a specific row was being read, so the message includes the
            ' sheet number and row. Stages 0 and 2 give a generic error.
            Select Case ctrlflg
                Case 0
                    JmpErrMsg.ErrMsg = "Error XLS_data_Set(ｴｸｾﾙ部品)"
                    JmpErrMsg.ErrNo = 1
                Case 1
                    JmpErrMsg.ErrMsg = "ﾃﾞｰﾀに誤りがあります。 XLS_data_Set(ｴｸｾﾙ部品)" & " Sheet No." & Format((indexk + 1), "") & " line : " & Format((indexn + 2), "")
                    JmpErrMsg.ErrNo = 0
                Case 2
                    JmpErrMsg.ErrMsg = "Error XLS_data_Set(ｴｸｾﾙ部品)"
                    JmpErrMsg.ErrNo = 1
                Case 3
                    JmpErrMsg.ErrMsg = "ﾃﾞｰﾀに誤りがあります。 XLS_data_Set(ｴｸｾﾙ部品)" & " Sheet No." & Format((indexk + 1), "") & " line : " & Format((indexn + 2), "")
                    JmpErrMsg.ErrNo = 0
            End Select
        Finally
            System.Runtime.InteropServices.Marshal.ReleaseComObject(xlssheets)
        End Try
        Return errflg
    End Function

    ''' <summary>
    ''' Collects every indexed row, on every flagged sheet, whose cached x and y lie within 100 ×
    ''' CadParameters.精度 of indata. Each hit has its name, x, y and z read from the sheet, with
    ''' ctrl0 set to Operation.Y. Element 0's ctrl3 holds the number of hits. With no hits the
    ''' result is a single element with ctrl0 Operation.NG and ctrl3 0. Any failure is reported
    ''' through JmpErrMsg, naming the sheet and row.
    ''' </summary>
    Public Function XLS_data_get(ByVal DeleTimerON As Dele_Timer_ON, ByVal DeleTimerOFF As Dele_Timer_OFF, ByVal xlapp As Excel.Application, ByVal indata As spacsv) As Point3D()

        Dim xlsstn_range As Excel.Range
        Dim xls_range As Excel.Range
        Dim xls_y_range As Excel.Range
        Dim xls_z_range As Excel.Range
        Dim chk_r As Boolean = False
        Dim excep_sheet As String = Nothing
        Dim excep_line As Integer = 0
        Dim reval_xyz() As Point3D = Nothing
        Dim xlssheets As Excel.Sheets
        Dim sxlsht As Excel.Worksheet
        Try
            Dim indexk As Integer
            Dim indexn As Integer
            Dim swt_i As Integer
            Dim xls_x As Double
            Dim xls_y As Double
            Dim xls_z As Double
            Dim xls_sten As String
            JmpErrMsg.ErrMsg = ""
            ' ErrNo -100 marks "no error yet"; the Finally block replaces it only when chk_r is
            ' set.
            JmpErrMsg.ErrNo = -100

            ReDim reval_xyz(0)
            reval_xyz(0).ctrl0 = Operation.NG
            ' This fallback return value is in place before the search starts, so an early Exit
            ' Function still returns a one-element array rather than Nothing.
            ReDim XLS_data_get(0)

            swt_i = 0
            For indexk = 0 To XLIdx(0).ctrl(0) - 1
                ' Entries whose ctrl holds only the two header slots have no row flags, so they
                ' are skipped.
                If XLIdx(indexk + 1).ctrl(1) = 1 AndAlso XLIdx(indexk + 1).ctrl.Length > 2 Then
                    For indexn = 0 To XLIdx(indexk + 1).ctrl(0) - 1
                        If XLIdx(indexk + 1).ctrl(indexn + 2) = Operation.Y AndAlso (Math.Abs(indata.x - XLIdx(indexk + 1).x(indexn + 2)) < CadParameters.精度 * 100 And Math.Abs(indata.y - XLIdx(indexk + 1).y(indexn + 2)) < CadParameters.精度 * 100) Then

                            xlssheets = xlapp.Sheets
                            sxlsht = xlssheets(indexk + 1)
                            excep_sheet = sxlsht.Name
                            excep_line = indexn + 2

                            With sxlsht.Cells
                                xlsstn_range = .Item(indexn + 2, Exlcell.路線行)
                                xls_range = .Item(indexn + 2, Exlcell.xdata)
                                xls_y_range = .Item(indexn + 2, Exlcell.ydata)
                                xls_z_range = .Item(indexn + 2, Exlcell.CAD位置測点行)

                                xls_sten = xlsstn_range.Value()
                                Try
                                    ' A cell that cannot be read as a number, such as text or an
                                    ' empty string, is read as 0 instead of aborting the whole
                                    ' search.
                                    xls_x = xls_range.Value()
                                Catch ex As Exception
                                    xls_x = 0
                                End Try

                                Try
                                    xls_y = xls_y_range.Value
                                Catch ex As Exception
                                    xls_y = 0
                                End Try

                                Try
                                    xls_z = xls_z_range.Value
                                Catch ex As Exception
                                    xls_z = 0
                                End Try
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(xls_z_range)
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(xls_y_range)
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(xls_range)
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(xlsstn_range)
                            End With

                            System.Runtime.InteropServices.Marshal.ReleaseComObject(xlssheets)
                            ' The staleness test uses CadParameters.精度 itself, which is 100 times
                            ' tighter than the match window above. A row can match through its
                            ' cached values and still trigger a reread of the sheet's index.
                            If Math.Abs(xls_x - XLIdx(indexk + 1).x(indexn + 2)) > CadParameters.精度 And Math.Abs(xls_y - XLIdx(indexk + 1).y(indexn + 2)) > CadParameters.精度 Then

                                If XLS_shtidex_read(DeleTimerON, DeleTimerOFF, xlapp, indexk + 1, Operation.CHG) <> Operation.NG Then
                                    Exit For
                                Else
                                    chk_r = True
                                    Exit Function
                                End If
                            End If

                            ' swt_i starts at 0, so the first hit overwrites the NG placeholder in
                            ' element 0, and later hits grow the array one slot at a time.
                            ReDim Preserve reval_xyz(swt_i)
                            reval_xyz(swt_i).ctrl0 = Operation.Y
                            reval_xyz(swt_i).sten = xls_sten
                            reval_xyz(swt_i).x = xls_x
                            reval_xyz(swt_i).y = xls_y
                            reval_xyz(swt_i).z = xls_z

                            swt_i += 1 '計算不要の配列

                        End If
                    Next
                End If
            Next

            reval_xyz(0).ctrl3 = swt_i
            XLS_data_get = reval_xyz
        Catch ex As Exception
            chk_r = True
        Finally
            If chk_r = True Then
                JmpErrMsg.ErrMsg = "ﾃﾞｰﾀに誤りがあります。 XLS_data_get(ｴｸｾﾙ部品)" & " ｼｰﾄ名 : " & excep_sheet & " line : " & excep_line
                JmpErrMsg.ErrNo = 1
            End If
        End Try
    End Function

    ''' <summary>
    ''' Steps through the active sheet's indexed rows, starting at SetLnIdx. At the first row whose
    ''' flag is not Operation.NG, it fills SetDt with the row's name and z from the sheet and its x,
    ''' y from the cache, then returns that row plus 1, so the caller can pass the result back to
    ''' continue. Returns Operation.NG when no row is left and -100 on a runtime error. For example,
    ''' SetLnIdx 2, with row 2 flagged NG and row 3 usable, returns 4.
    ''' </summary>
    Public Function Get_XL_ShtDt(ByVal xlapp As Excel.Application, ByRef SetDt As Point3D, ByVal SetLnIdx As Integer) As Integer
        On Error GoTo L0
        Dim fWsth As Excel.Worksheet = xlapp.ActiveSheet()
        Dim fShtNo As Integer = fWsth.Index
        Dim xlscell As Excel.Range = fWsth.Cells

        System.Runtime.InteropServices.Marshal.ReleaseComObject(fWsth)

        ' The upper bound ctrl(0)+1 is the last indexed row.
        For lIdx As Integer = SetLnIdx To XLIdx(fShtNo).ctrl(0) + 1

            If XLIdx(fShtNo).ctrl(lIdx) <> Operation.NG Then

                SetDt.sten = xlscell.Item(lIdx, Exlcell.路線行).value
                SetDt.x = XLIdx(fShtNo).x(lIdx)
                SetDt.y = XLIdx(fShtNo).y(lIdx)
                SetDt.z = xlscell.Item(lIdx, Exlcell.CAD位置測点行).value()

                Get_XL_ShtDt = lIdx + 1

                System.Runtime.InteropServices.Marshal.ReleaseComObject(xlscell)
                Exit Function
            End If

        Next
        System.Runtime.InteropServices.Marshal.ReleaseComObject(xlscell)
        Get_XL_ShtDt = Operation.NG
        Exit Function
L0:
        Get_XL_ShtDt = -100
    End Function

    ''' <summary>
    ''' Like Get_XL_ShtDt, but it walks the table built by Make_Chs_Tbl: IdxTbl(Idx).ctrl0 holds a
    ''' worksheet row number, and ctrl1 = Operation.Y marks a filled entry. Returns Idx+1 when that
    ''' row is still flagged Operation.Y in the active sheet's index. Otherwise it returns
    ''' Operation.NG, or -100 on a runtime error.
    ''' </summary>
    Public Function Get_XL_ChsDt(ByVal xlapp As Excel.Application, ByRef SetDt As Point3D, ByVal Idx As Integer, ByVal IdxTbl() As Point3D) As Integer
        On Error GoTo L0
        Dim fWsth As Excel.Worksheet = xlapp.ActiveSheet()
        Dim fShtNo As Integer = fWsth.Index
        Dim fShtCell As Excel.Range = fWsth.Cells

        System.Runtime.InteropServices.Marshal.ReleaseComObject(fWsth)
        With IdxTbl(Idx)
            If .ctrl1 = Operation.Y Then
                If XLIdx(fShtNo).ctrl(.ctrl0) = Operation.Y Then
                    SetDt.sten = fShtCell.Item(.ctrl0, Exlcell.路線行).value
                    SetDt.x = XLIdx(fShtNo).x(.ctrl0)
                    SetDt.y = XLIdx(fShtNo).y(.ctrl0)
                    SetDt.z = fShtCell.Item(.ctrl0, Exlcell.CAD位置測点行).value()

                    Get_XL_ChsDt = Idx + 1
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(fShtCell)
                    Exit Function
                End If
                System.Runtime.InteropServices.Marshal.ReleaseComObject(fShtCell)
            End If
            Get_XL_ChsDt = Operation.NG
        End With
        Exit Function
L0:
        Get_XL_ChsDt = -100
    End Function

    ''' <summary>
    ''' Clears Tbl entries 0 through 5000, so Tbl must have at least 5001 elements; otherwise the
    ''' clear raises an error and the result is Operation.NG. It then records every row inside the
    ''' current selection that the active sheet's index flags as Operation.Y, in selection order.
    ''' Returns Operation.Y on success.
    ''' </summary>
    Public Function Make_Chs_Tbl(ByVal Tbl() As Point3D, ByVal xlapp As Excel.Application) As Integer
        On Error GoTo L0

        Dim fSelText() As String
        Dim fShtNo As Integer
        Dim icnt As Integer
        Dim iStart As Integer
        Dim iEnd As Integer
        Dim ix As Integer

        For ix = 0 To 5000
            XYZ_Clear(Tbl, ix)
        Next

        Dim fWsth As Excel.Worksheet = xlapp.ActiveSheet()
        fShtNo = fWsth.Index()
        System.Runtime.InteropServices.Marshal.ReleaseComObject(fWsth)

        ' Each string returned is "start,end" for one selected block of rows. For example, "3,7"
        ' with rows 4 and 6 flagged gives Tbl(0).ctrl0 = 4 and Tbl(1).ctrl0 = 6.
        fSelText = Get_Selected_Range(xlapp, True)
        icnt = 0

        For ix = 0 To fSelText.Length - 1
            Dim vRange As String = fSelText(ix)
            Dim vVal() As String = vRange.Split(",")
            iStart = Integer.Parse(vVal(0))
            iEnd = Integer.Parse(vVal(1))

            For jx = iStart To iEnd
                ' Rows past the last indexed row, ctrl(0)+1, have no flag slot, so the scan of
                ' this block stops there.
                If jx > XLIdx(fShtNo).ctrl(0) + 1 Then Exit For
                If XLIdx(fShtNo).ctrl(jx) = Operation.Y Then
                    Tbl(icnt).ctrl0 = jx
                    Tbl(icnt).ctrl1 = Operation.Y
                    icnt += 1
                End If
            Next
        Next

        Make_Chs_Tbl = Operation.Y
        Exit Function
L0:
        Make_Chs_Tbl = Operation.NG
    End Function

    ''' <summary>
    ''' Compares the workbook with XLIdx and hands any difference to the matching index helper. With
    ''' the same sheet count, a name mismatch at exactly one position is treated as a rename:
    ''' XLS_idx_NmChg runs and the result is -3. Mismatches at more than one position are treated as
    ''' a reordering: XLS_idx_mov runs and the result is 3. For example, renaming sheet B in A, B, C
    ''' gives -3, and swapping A and B gives 3. Fewer sheets call XLS_idx_del and return -1, more
    ''' sheets return 1, and a runtime error returns Operation.NG.
    ''' </summary>
    Public Function XL_sheet_mvchk(ByVal xlapp As Excel.Application) As Integer
        On Error GoTo L0
        Dim rtncode As Integer = Operation.Y
        Dim Cnt As Integer
        Dim i As Integer
        Dim Wsht As Excel.Worksheet
        Dim change_name As Integer = 0
        Dim IdxNum As Integer = 0

        If xlapp Is Nothing Then
            ' A missing Excel instance counts as "no change".
            Return rtncode
        End If
        Dim wSheets As Excel.Sheets = xlapp.Sheets
        Cnt = wSheets.Count()

        Select Case Cnt

            Case XLIdx(0).ctrl(0) 'シートの数が同じなら
                For i = 1 To Cnt
                    Wsht = wSheets(i)
                    Dim wSht_name As String = Wsht.Name()
                    If wSht_name <> XLIdx(i).SheetName Then
                        IdxNum = i
                        change_name += 1
                    End If
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(Wsht)
                Next
                Select Case change_name
                    Case 0
                        rtncode = Operation.Y
                    Case 1
                        rtncode = -3
                        XLS_idx_NmChg(xlapp, IdxNum)
                    Case Is > 1
                        rtncode = 3
                        XLS_idx_mov(xlapp)
                End Select

            Case Is < XLIdx(0).ctrl(0) 'シートの数が減ってたら
                rtncode = -1
                XLS_idx_del(xlapp)

            Case Is <= XLIdx(0).ctrl(0)

            Case Else
                rtncode = 1
        End Select
        ' The jump skips the error assignment; both paths meet at L1, so the Sheets collection is
        ' released exactly once.
        GoTo L1
L0:
        rtncode = Operation.NG
L1:
        System.Runtime.InteropServices.Marshal.ReleaseComObject(wSheets)
        Return rtncode
    End Function

    ''' <summary>
    ''' Checks that the index still matches Excel for the active sheet. It exits with Operation.Y
    ''' when there is no Excel instance or when runapp marks both xlapp and xldoc as NG. Otherwise
    ''' it reconciles sheet changes through XL_sheet_mvchk and then re-validates the active sheet's
    ''' entry. Returns the XL_sheet_mvchk code, or Operation.NG on failure.
    ''' </summary>
    Public Function CheckLineState(ByVal DeleTimerON As Dele_Timer_ON, ByVal DeleTimerOFF As Dele_Timer_OFF, ByVal xlapp As Excel.Application) As Integer
        Dim wSht As Excel.Worksheet
        Dim Bcnt As Integer

        CheckLineState = Operation.Y

        If xlapp Is Nothing Then Exit Function

        If runapp.xlapp = Operation.NG And runapp.xldoc = Operation.NG Then Exit Function

        wSht = Nothing
        Bcnt = 0

        Try
            Dim chk_wstr As String = Nothing
            Dim b_hwnd As IntPtr

            Bcnt = Get_ActId(xlapp)
            ' When the active sheet cannot be read, an Escape key-down is posted to the top-level
            ' window whose title equals Excel's caption, before the sheet is accessed again below.
            If Bcnt = Operation.NG Then
                Const WM_KEYDOWN = 256&
                Const VK_ESCAPE = 27

                ' A Nothing class name makes FindWindow match on the window title alone.
                b_hwnd = FindWindow(chk_wstr, xlapp.Caption())
                PostMessage(b_hwnd, WM_KEYDOWN, VK_ESCAPE, 0)
            End If

            wSht = xlapp.ActiveSheet
            Dim chkmv As Integer
            chkmv = XL_sheet_mvchk(xlapp)

            ' When sheets were added, the function returns Operation.Y without checking the active
            ' sheet's entry.
            If chkmv = 1 Then Exit Function
            CheckLineState = chkmv
            Bcnt = wSht.Index()
            Dim sht_chk As Integer
            sht_chk = Sht_Sht_Chk(Bcnt, xlapp)
            ' The sheet is flagged in the index, but Sht_Sht_Chk no longer returns 1 for it. Its
            ' arrays are shrunk to the two header slots and both are set to NG, which unflags the
            ' sheet and drops its rows.
            If XLIdx(Bcnt).ctrl(1) = 1 And Not sht_chk = 1 Then
                With XLIdx(Bcnt)
                    ' ReDim without Preserve discards the cached rows; each array ends up with
                    ' only positions 0 and 1.
                    ReDim .SftSet(1)
                    ReDim .ctrl(1)
                    ReDim .x(1)
                    ReDim .y(1)
                    .ctrl(0) = Operation.NG
                    .ctrl(1) = Operation.NG
                End With
            Else
                If XLIdx(Bcnt).ctrl(1) = 1 Then
                    Dim xlrnge As Excel.Range = wSht.UsedRange()
                    Dim XlUsedCnt As Integer = xlrnge.Rows.Count
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(xlrnge)
                    ' The index is reread only when the sheet recorded by XL_Line_INOUT is still
                    ' active and its used row count has grown since that snapshot.
                    If XlsSettings.UsedRow < XlUsedCnt And XlsSettings.UsedShtIdx = Bcnt Then
                        If XLS_shtidex_read(DeleTimerON, DeleTimerOFF, xlapp, Bcnt, Operation.CHG) = Operation.NG Then
                            Exit Function
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' A Bcnt of 0 means no sheet index was obtained. In that case runapp.xldoc is set to
            ' Operation.NG, and once runapp.xlapp is also NG the guard at the top ends later calls
            ' early.
            If Bcnt = 0 Then
                JmpErrMsg.ErrMsg = "ｴｸｾﾙが通信出来ない状態になっています。" & vbCrLf & "ｴｸｾﾙの状態を変えてから作業をしてください。"
                JmpErrMsg.ErrNo = 1
                runapp.xldoc = Operation.NG
            End If
            CheckLineState = Operation.NG
        Finally
            If wSht IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(wSht)
        End Try
    End Function

    ''' <summary>
    ''' Applies the horizontal alignment Align to each comma-separated column in Hstr on the sheet
    ''' at index Idx. Each part is turned into a whole-column address, so "a,c" becomes "a:a" and
    ''' "c:c".
    ''' </summary>
    Public Function XL_H_Align(ByVal xlapp As Excel.Application, ByVal Idx As Integer, ByVal Hstr As String, ByVal Align As Integer) As Integer

        Dim Parts() As String
        Dim wstr As String
        Try
            Parts = Hstr.Split(",")
            Dim wSht As Excel.Worksheet
            Dim wSheets As Excel.Sheets
            wSheets = xlapp.Sheets
            wSht = wSheets(Idx)
            Dim w_i As Integer
            For w_i = 0 To Parts.Length - 1 Step 1
                wstr = Parts(w_i) & ":" & Parts(w_i)
                Dim wRange As Excel.Range
                wRange = wSht.Range(wstr)
                wRange.HorizontalAlignment = Align
                System.Runtime.InteropServices.Marshal.ReleaseComObject(wRange)
            Next
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wSht)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wSheets)

        Catch ex As Exception
            MsgBox(ex.Message & " XL_H_Align(ｴｸｾﾙ部品)")
        End Try

    End Function


    ''' <summary>
    ''' Sets NumberFormatLocal for each comma-separated column or cell in Hstr on the sheet at
    ''' ShtIdx. When Fmat is "0_ " and InKeta is not 0, the format gets InKeta decimal zeros; for
    ''' example, InKeta 3 gives "0.000_ ". A negative InKeta makes PadLeft throw, which ends in the
    ''' MsgBox.
    ''' </summary>
    Public Function XL_C_Format(ByVal xlapp As Excel.Application, ByVal ShtIdx As Integer, ByVal Hstr As String, ByVal Fmat As String, ByVal InKeta As Integer) As Integer

        Dim Parts() As String
        Dim wstr As String

        Try
            Parts = Hstr.Split(",")
            Dim fstr As String = ""
            If Fmat = "0_ " AndAlso Not InKeta = 0 Then
                ' fstr is empty, so PadLeft produces exactly InKeta zeros.
                Fmat = "0." & fstr.PadLeft(InKeta, "0"c) & "_ "
            End If

            Dim wSht As Excel.Worksheet
            Dim wSheets As Excel.Sheets
            wSheets = xlapp.Sheets
            wSht = wSheets(ShtIdx)
            Dim w_i As Integer
            For w_i = 0 To Parts.Length - 1 Step 1
                ' A part that is already a cell address, such as "e4", becomes "e4:e4" and formats
                ' that cell alone.
                wstr = Parts(w_i) & ":" & Parts(w_i)
                Dim wRange As Excel.Range
                wRange = wSht.Range(wstr)
                wRange.NumberFormatLocal = Fmat
                System.Runtime.InteropServices.Marshal.ReleaseComObject(wRange)
            Next
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wSht)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wSheets)

        Catch ex As Exception
            MsgBox(ex.Message & " XL_C_Format(ｴｸｾﾙ部品)")
        End Try

    End Function

    ''' <summary>
    ''' Same as XL_C_Format, but applied to the active sheet instead of a sheet chosen by index.
    ''' </summary>
    Public Function XL_C_Format2(ByVal xlapp As Excel.Application, ByVal Hstr As String, ByVal Fmat As String, ByVal InKeta As Integer) As Integer

        Dim Parts() As String
        Dim wstr As String

        Try
            Parts = Hstr.Split(",")
            Dim fstr As String = ""
            If Fmat = "0_ " AndAlso Not InKeta = 0 Then
                Fmat = "0." & fstr.PadLeft(InKeta, "0"c) & "_ "
            End If

            Dim wSht As Excel.Worksheet
            wSht = xlapp.ActiveSheet
            Dim w_i As Integer
            For w_i = 0 To Parts.Length - 1 Step 1
                wstr = Parts(w_i) & ":" & Parts(w_i)
                Dim wRange As Excel.Range
                wRange = wSht.Range(wstr)
                wRange.NumberFormatLocal = Fmat
                System.Runtime.InteropServices.Marshal.ReleaseComObject(wRange)
            Next
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wSht)

        Catch ex As Exception
            MsgBox(ex.Message & " XL_C_Format2(ｴｸｾﾙ部品)")
        End Try

    End Function

    ''' <summary>
    ''' Returns Operation.NG when NewSten already appears on any flagged sheet, and Operation.Y
    ''' otherwise. An empty name makes Same_Sten_Get_Tbl return Nothing, so an empty name counts as
    ''' not present.
    ''' </summary>
    Public Function Same_Sten_Chk(ByVal xlapp As Excel.Application, ByVal NewSten As String) As Integer
        Dim ChkResult As Integer = Operation.Y

        Try

            Dim xyz_tbl() As Point3D = Same_Sten_Get_Tbl(xlapp, NewSten)

            If Not xyz_tbl Is Nothing Then
                ChkResult = Operation.NG
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " Same_Sten_Chk")
        End Try

        Return ChkResult
    End Function

    ''' <summary>
    ''' Searches the sheets in index order with Same_Sten_Get_Sheet and returns the first result
    ''' whose ctrl0 is Operation.Y. When no sheet has the name, it returns Nothing, the default
    ''' Point3D.
    ''' </summary>
    Public Function Same_Sten_Get(ByVal xlapp As Excel.Application, ByVal NewSten As String) As Point3D
        Dim xtmp As Point3D = Nothing

        Dim wSheets As Excel.Sheets
        Dim Cnt As Integer
        Dim rtn_xyz As Point3D
        Try
            wSheets = xlapp.Sheets
            Cnt = wSheets.Count()
            ' Only the count is needed; each sheet is reopened by index inside
            ' Same_Sten_Get_Sheet.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wSheets)

            For xl_i As Integer = 1 To Cnt
                rtn_xyz = Same_Sten_Get_Sheet(xlapp, NewSten, xl_i)
                If rtn_xyz.ctrl0 = Operation.Y Then
                    xtmp = rtn_xyz
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message & " Same_Sten_Get")
        End Try

        Same_Sten_Get = xtmp

    End Function

    ''' <summary>
    ''' Searches one sheet for NewSten and returns the row's name, x, y and z with ctrl0 set to
    ''' Operation.Y. Returns Nothing when the name is absent. The sheet is searched only when
    ''' Sht_Sht_Chk returns 1 and its index has more than five rows.
    ''' </summary>
    Public Function Same_Sten_Get_Sheet(ByVal xlapp As Excel.Application, ByVal NewSten As String, ByVal ShtIdx As Integer) As Point3D

        Same_Sten_Get_Sheet = Nothing
        Dim wSheets As Excel.Sheets
        wSheets = xlapp.Sheets
        Try
            Dim sret As Integer
            sret = Sht_Sht_Chk(ShtIdx, xlapp)

            If sret = 1 Then
                If XLIdx(ShtIdx).ctrl(0) > 5 Then
                    Dim wSht As Excel.Worksheet
                    wSht = wSheets(ShtIdx)

                    Dim UsedRange As Excel.Range
                    Dim wCells As Excel.Range
                    Dim Wrow As Excel.Range
                    Dim Fromto_Range As Excel.Range
                    Dim FindRange As Excel.Range

                    UsedRange = wSht.UsedRange()
                    Wrow = UsedRange.Rows
                    wCells = wSht.Cells
                    ' The search covers column 1 only, from row 6 to the last indexed row,
                    ' ctrl(0)+1. The values are then read from the Exlcell columns of the row that
                    ' was found.
                    Fromto_Range = wSht.Range(wCells(6, 1), wCells(XLIdx(ShtIdx).ctrl(0) + 1, 1))
                    FindRange = Find_Sten(Fromto_Range, NewSten)

                    ' On a miss the jump lands in the release block, so every reference obtained
                    ' above is still released.
                    If FindRange Is Nothing Then GoTo L0
                    Same_Sten_Get_Sheet.ctrl0 = Operation.Y

                    Same_Sten_Get_Sheet.sten = wCells(FindRange.Row, Exlcell.路線行).value()
                    Same_Sten_Get_Sheet.x = wCells(FindRange.Row, Exlcell.xdata).value()
                    Same_Sten_Get_Sheet.y = wCells(FindRange.Row, Exlcell.ydata).value()
                    Same_Sten_Get_Sheet.z = wCells(FindRange.Row, Exlcell.CAD位置測点行).value()

L0:
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(wSht)    '解放
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(UsedRange)
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(Wrow)
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(wCells)
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(Fromto_Range)
                    If Not FindRange Is Nothing Then
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(FindRange)
                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message & " Same_Sten_Get_Sheet")
        Finally
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wSheets)
        End Try
    End Function

    ''' <summary>
    ''' Collects every occurrence of Sten in column 1, from row 6 down, on every flagged sheet. ctl
    ''' holds the sheet's name and ctrl0 the row number of each hit. Returns Nothing when Sten is
    ''' empty or there is no match. The loop indexes XLIdx by sheet number, so XLIdx must have an
    ''' entry for each sheet in the workbook.
    ''' </summary>
    Public Function Same_Sten_Get_Tbl(ByVal xlapp As Excel.Application, ByVal Sten As String) As Point3D()

        Dim xtmp() As Point3D = Nothing

        If Sten = "" Then
            Exit Function
        End If
        Dim wSheets As Excel.Sheets = xlapp.Sheets
        Dim wSht As Excel.Worksheet = Nothing
        Dim UsedRange As Excel.Range = Nothing
        Dim Wrow As Excel.Range = Nothing
        Try
            Dim ArydeceNum As Integer
            Dim xl_i As Integer
            Dim Cnt As Integer
            Dim wCells As Excel.Range
            Dim Fromto_Range As Excel.Range
            Dim FindRange As Excel.Range
            Dim sROW As Integer
            Dim sP_ROW As Integer
            Dim sOld_ROW As Integer

            ArydeceNum = 0
            For xl_i = 1 To wSheets.Count

                If XLIdx(xl_i).ctrl(1) = 1 Then

                    wSht = wSheets(xl_i)
                    UsedRange = wSht.UsedRange()
                    Wrow = UsedRange.Rows
                    ' The search range ends one row past the UsedRange row count.
                    sROW = Wrow.Count + 1
                    sP_ROW = 6
                    sOld_ROW = 0
                    ' Cnt doubles as the loop flag; the loop stops when it is set to Operation.NG.
                    Cnt = 9

                    Do While Cnt = Operation.Y
                        wCells = wSht.Cells
                        ' Each pass starts its range at the previous hit's row. Range.Find without
                        ' an After argument checks the range's top-left cell last, so the next
                        ' match below is found first. For example, with hits in rows 8 and 12, the
                        ' passes find 8, then 12, and then wrap back to 12 itself.
                        Fromto_Range = wSht.Range(wCells(sP_ROW, 1), wCells(sROW, 1))
                        FindRange = Find_Sten(Fromto_Range, Sten)

                        If FindRange Is Nothing Then
                            Cnt = Operation.NG
                        Else
                            sP_ROW = FindRange.Row
                            ' A wrapped result equal to the last recorded row means no further
                            ' matches, which ends the search on this sheet.
                            If sP_ROW = sOld_ROW Then
                                Cnt = Operation.NG
                            Else
                                ReDim Preserve xtmp(ArydeceNum)
                                xtmp(ArydeceNum).sten = wCells(FindRange.Row, Exlcell.路線行).value()
                                xtmp(ArydeceNum).x = wCells(FindRange.Row, Exlcell.xdata).value()
                                xtmp(ArydeceNum).y = wCells(FindRange.Row, Exlcell.ydata).value()
                                xtmp(ArydeceNum).z = wCells(FindRange.Row, Exlcell.CAD位置測点行).value()
                                xtmp(ArydeceNum).ctl = wSht.Name
                                xtmp(ArydeceNum).ctrl0 = FindRange.Row
                                ArydeceNum += 1
                                sOld_ROW = sP_ROW
                            End If
                        End If
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(wCells)
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(Fromto_Range)
                        If Not FindRange Is Nothing Then
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(FindRange)
                        End If
                    Loop
                End If
            Next
            Same_Sten_Get_Tbl = xtmp

        Catch ex As Exception
            MsgBox(ex.Message & " Same_Sten_Get_Tbl")
        Finally
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wSheets)
            If Not wSht Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(wSht)    '解放
            End If
            If Not UsedRange Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(UsedRange)
            End If
            If Not Wrow Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(Wrow)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Finds the first cell in Range whose displayed value equals Sten as a whole, ignoring case,
    ''' searching by columns in the forward direction. Returns Nothing when there is no match or the
    ''' call fails.
    ''' </summary>
    Public Function Find_Sten(ByVal Range As Excel.Range, ByVal Sten As String) As Excel.Range
        Dim tWrng As Excel.Range = Nothing
        Try
            tWrng = Range.Find(Sten, , Excel.XlFindLookIn.xlValues, Excel.XlLookAt.xlWhole, Excel.XlSearchOrder.xlByColumns, Excel.XlSearchDirection.xlNext, False, False)
        Catch ex As Exception
            MsgBox(ex.Message & " Find_Sten")
        End Try
        Return tWrng
    End Function

    ''' <summary>
    ''' Returns the 1-based index of the first sheet named ShtName, or -9. The Sheets collection is
    ''' released in Finally, so it is released even after a failure.
    ''' </summary>
    Public Function XL_Sheet_Exist(ByVal xlapp As Excel.Application, ByVal ShtName As String) As Integer
        Dim idx As Integer = -9
        Dim wSheets As Excel.Sheets = Nothing
        Try
            Dim w_i As Integer
            Dim SheetName As String

            idx = -9
            wSheets = xlapp.Sheets
            For w_i = 1 To wSheets.Count
                Dim name_wsh As Excel.Worksheet = wSheets(w_i)
                SheetName = name_wsh.Name()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(name_wsh)
                If SheetName = ShtName Then
                    idx = w_i
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message & " XL_Sheet_Exist(ｴｸｾﾙ部品)")
        Finally
            If Not wSheets Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(wSheets)
            End If
        End Try
        Return idx
    End Function

    ''' <summary>
    ''' On the sheet named ShtName, reads row XLine.ctrl: the xdata cell into Name1, the ydata cell
    ''' into Detail0 and the CAD位置測点行 cell into No0. Name0 is taken from XLine.sten. If no sheet has
    ''' that name, the default XLPartsForm is returned.
    ''' </summary>
    Public Function XL_Line_Read(ByVal xlapp As Excel.Application, ByVal ShtName As String, ByVal XLine As spacsv) As XLPartsForm
        On Error GoTo L0
        Dim w_i As Integer
        Dim SrcNO As Integer = 0
        Dim wsheets As Excel.Sheets = xlapp.Sheets()
        Dim RtnDT As XLPartsForm = Nothing

        For w_i = 1 To wsheets.Count
            Dim name_wsh As Excel.Worksheet = wsheets(w_i)
            If name_wsh.Name = ShtName Then
                RtnDT.Name0 = XLine.sten
                Dim XLsCell As Excel.Range = name_wsh.Cells(XLine.ctrl, Exlcell.xdata)
                Dim XLs_name As Excel.Range = name_wsh.Cells(XLine.ctrl, Exlcell.ydata)
                Dim XLS_No As Excel.Range = name_wsh.Cells(XLine.ctrl, Exlcell.CAD位置測点行)
                RtnDT.Name1 = XLsCell.Value()
                RtnDT.Detail0 = XLs_name.Value
                SrcNO = 1
                RtnDT.No0 = XLS_No.Value
                System.Runtime.InteropServices.Marshal.ReleaseComObject(XLS_No)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(XLs_name)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(XLsCell)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(name_wsh)
                Exit For
            End If
            System.Runtime.InteropServices.Marshal.ReleaseComObject(name_wsh)
        Next
        GoTo L1
L0:
        ' SrcNO 1 means only the last read, No0, failed, for example on a non-numeric cell. In
        ' that case No0 becomes 0 without a message.
        If SrcNO = 1 Then
            RtnDT.No0 = 0
        Else
            MsgBox("Error XL_Line_Read(ｴｸｾﾙ部品)")
        End If
L1:
        XL_Line_Read = RtnDT
        If Not wsheets Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wsheets)
        End If

    End Function

    ''' <summary>
    ''' Adds SetNo to the number in the CAD位置測点行 cell of row XLine.ctrl on sheet ShtName, writes the
    ''' sum back, and returns it in No0 together with the row's other values. An XLine.ctrl of
    ''' Operation.NG returns No1 = Operation.NG without touching Excel.
    ''' </summary>
    Public Function XL_Line_Write(ByVal xlapp As Excel.Application, ByVal ShtName As String, ByVal XLine As spacsv, ByRef SetNo As Double, ByVal ADELFlg As Integer) As XLPartsForm
        Dim w_i As Integer
        Dim SrcNO As Integer = 0
        Dim RtnDT As XLPartsForm = Nothing
        Dim wsheets As Excel.Sheets

        On Error GoTo L0
        If XLine.ctrl = Operation.NG Then
            RtnDT.No1 = Operation.NG
            Return RtnDT

        End If

        wsheets = xlapp.Sheets()
        For w_i = 1 To wsheets.Count
            Dim name_wsh As Excel.Worksheet = wsheets(w_i)
            If name_wsh.Name = ShtName Then
                Dim XLsCell As Excel.Range = name_wsh.Cells(XLine.ctrl, Exlcell.xdata)
                Dim XLs_name As Excel.Range = name_wsh.Cells(XLine.ctrl, Exlcell.ydata)
                Dim XLS_No As Excel.Range = name_wsh.Cells(XLine.ctrl, Exlcell.CAD位置測点行)
                ' ADELFlg -1 turns the addition into a subtraction that may not go below zero. For
                ' example, a cell value of 5 with SetNo 2 writes 3, while a cell value of 1
                ' returns No1 = NG and writes nothing.
                If ADELFlg = -1 Then
                    SetNo = -SetNo
                    If XLS_No.Value + SetNo < 0 Then
                        RtnDT.No1 = Operation.NG
                        GoTo L1
                    End If
                End If
                RtnDT.Name0 = XLine.sten
                RtnDT.Name1 = XLsCell.Value()
                RtnDT.Detail0 = XLs_name.Value
                SrcNO = 1
                RtnDT.No0 = XLS_No.Value + SetNo
                XLS_No.Value = RtnDT.No0
                System.Runtime.InteropServices.Marshal.ReleaseComObject(XLS_No)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(XLs_name)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(XLsCell)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(name_wsh)
                Exit For
            End If
            System.Runtime.InteropServices.Marshal.ReleaseComObject(name_wsh)
        Next

        GoTo L1
L0:
        ' As in XL_Line_Read, a failure after SrcNO is set only zeroes No0; an earlier failure
        ' shows a message.
        If SrcNO = 1 Then
            RtnDT.No0 = 0
        Else
            MsgBox("Error XL_Line_Write(ｴｸｾﾙ部品)")
        End If
L1:
        ' In subtract mode the ByRef SetNo is reset to 0 on every exit through L1, so the caller's
        ' amount is consumed.
        If ADELFlg = -1 Then
            SetNo = 0
        End If

        XL_Line_Write = RtnDT

        If Not wsheets Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wsheets)
        End If


    End Function

    ''' <summary>
    ''' Appends SetData as a new row on the sheet named ShtName: Name0, Name1, Detail0 and No0 go to
    ''' the 路線行, xdata, ydata and CAD位置測点行 columns. The row used is the UsedRange row count plus 1.
    ''' That is the first row below the data only when the used range starts at row 1.
    ''' </summary>
    Public Function XL_Parts_New_Write(ByVal xlapp As Excel.Application, ByVal ShtName As String, ByRef SetData As XLPartsForm) As Integer
        On Error GoTo L0
        Dim w_i As Integer
        Dim XLLineCnt As Integer
        Dim wsheets As Excel.Sheets = xlapp.Sheets()

        For w_i = 1 To xlapp.Worksheets.Count
            Dim name_wsh As Excel.Worksheet = wsheets(w_i)

            Dim Usdr As Excel.Range = name_wsh.UsedRange()
            Dim UserRows As Excel.Range = Usdr.Rows
            XLLineCnt = UserRows.Count()
            System.Runtime.InteropServices.Marshal.ReleaseComObject(UserRows)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Usdr)

            If name_wsh.Name = ShtName Then
                Dim Irow As Integer = XLLineCnt + 1
                Dim XLsCell As Excel.Range = name_wsh.Cells(Irow, Exlcell.路線行)
                Dim XLs_name As Excel.Range = name_wsh.Cells(Irow, Exlcell.xdata)
                Dim XLS_no As Excel.Range = name_wsh.Cells(Irow, Exlcell.ydata)
                Dim XLS_CAD_No As Excel.Range = name_wsh.Cells(Irow, Exlcell.CAD位置測点行)
                XLsCell.Value = SetData.Name0
                XLs_name.Value = SetData.Name1
                XLS_no.Value = SetData.Detail0
                XLS_CAD_No.Value = SetData.No0
                System.Runtime.InteropServices.Marshal.ReleaseComObject(XLS_CAD_No)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(XLS_no)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(XLs_name)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(XLsCell)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(name_wsh)
                Exit For
            End If
            System.Runtime.InteropServices.Marshal.ReleaseComObject(name_wsh)
        Next

        GoTo L1
L0:
        MsgBox("Error XL_Parts_New_Write(ｴｸｾﾙ部品)")
L1:
        If Not wsheets Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wsheets)
        End If

    End Function

    ''' <summary>
    ''' Inserts a new row 1 on the sheet at ShtIdx, fills it with the solid colour ColorID and
    ''' writes Msg, left-aligned, into A1. Existing rows move down by one, so row positions cached
    ''' in XLIdx for this sheet then refer to the row above the data they were read from.
    ''' </summary>
    Public Sub XL_Sht_Msg_Wrt(ByVal xlapp As Excel.Application, ByVal Msg As String, ByVal ColorID As Integer, ByVal ShtIdx As Integer)
        Dim xlsheets As Excel.Sheets = xlapp.Sheets
        Try

            Dim wRow As Excel.Range
            Dim wRow2 As Excel.Range
            Dim wCell As Excel.Range
            Dim interior1 As Excel.Interior
            Dim wSht As Excel.Worksheet

            wSht = xlapp.Sheets(ShtIdx)
            wRow = wSht.Rows(1)
            wRow.Insert(Excel.XlDirection.xlDown)
            ' Row 1 is fetched again after the insert, so the colour goes on the newly inserted
            ' row rather than on the row that was pushed down.
            wRow2 = wSht.Rows(1)
            interior1 = wRow2.Interior
            interior1.ColorIndex = ColorID
            interior1.Pattern = Excel.XlPattern.xlPatternSolid
            interior1.PatternColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            wCell = wSht.Cells(1, 1)
            wCell.Value = Msg
            wCell.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wCell)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(interior1)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wRow)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wRow2)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(wSht)
        Catch ex As Exception
            MsgBox(ex.Message & " XL_Sht_Msg_Wrt")
        End Try
        ' The Sheets collection is released outside the Try block, so it is released whether or
        ' not the message was written.
        System.Runtime.InteropServices.Marshal.ReleaseComObject(xlsheets)

    End Sub

End Module
