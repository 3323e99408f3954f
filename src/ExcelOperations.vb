' Automates Excel for a survey point ledger: it starts or reuses an Excel instance, opens a chosen
' workbook or creates a one-sheet template, and moves point data between sheets and text files.
' XLS_open sets the module-wide XLIdx table and runapp flags, then hands the application to the
' nested Exl_Read, which indexes each sheet, converts sheets still in the older header layout in
' place, and applies shift data. xl_spa_csv, xl_sima_Get and xl_Range_Write all write a
' station/x/y/z block into the active sheet starting at row Exlcell.開始行. xl_sima_FOut writes
' flagged points to a text file, and ConvertHorizontalToVertical builds profile points from them.
Imports System.Runtime.InteropServices.Marshal
Imports kakuExcel = IxleVan.ExcelParts

Module ExcelOperations
    ''' <summary>
    ''' vr=1 --> vr=2 理想の台帳体系
    ''' </summary>
    ''' <param name="xlapp"></param>
    ''' <param name="ShtId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Exl_VerCnv_Chk_Sht(ByVal xlapp As Excel.Application, ByVal ShtId As Integer) As Boolean
        ' Returns True only when sheet ShtId has the older six-label header row. The conversion is
        ' done in place, so True also means the sheet has been changed.
        Exl_VerCnv_Chk_Sht = False

        Dim xlsheet As Excel.Worksheet
        Dim xlsheets As Excel.Sheets = xlapp.Sheets

        Dim CellStart As Excel.Range
        Dim CellEnd As Excel.Range
        Dim xlrange As Excel.Range
        Dim Valu As Object

        xlsheet = Nothing
        xlrange = Nothing
        CellStart = Nothing
        CellEnd = Nothing

        Valu = Nothing

        Exl_VerCnv_Chk_Sht = False
        Try
            ' ShtId is a 1-based index into xlapp.Sheets. An index out of range throws, is
            ' reported by the Catch, and leaves the result False.
            xlsheet = xlsheets.Item(ShtId)

            CellStart = xlsheet.Cells(Exlcell.路線行, Exlcell.路線行)
            CellEnd = xlsheet.Cells(Exlcell.路線行, 6)

            ' The header row is read in one call. Valu is a 1-based two-dimensional array with a
            ' single row, indexed below by the same Exlcell members used for columns.
            xlrange = xlsheet.Range(CellStart, CellEnd)
            Valu = xlrange.Value
            ReleaseComObject(xlrange)
            ReleaseComObject(CellEnd)
            ReleaseComObject(CellStart)

            If Valu IsNot Nothing Then
                ' All six labels must match exactly. If any one differs, the sheet is left
                ' untouched.
                If Valu(1, Exlcell.路線行) = "測点" AndAlso
                   Valu(1, Exlcell.xdata) = "x" AndAlso
                   Valu(1, Exlcell.ydata) = "y" AndAlso
                   Valu(1, Exlcell.CAD位置測点行) = "z" AndAlso
                   Valu(1, Exlcell.備考) = "r" AndAlso
                   Valu(1, 6) = "P" Then

                    Exl_VerCnv_Chk_Sht = True

                    ' The row count of UsedRange is taken as the last row of column 6 to scan.
                    Dim Rng_Sta As Excel.Range = xlsheet.UsedRange
                    Dim Rg_Sta_R As Excel.Range = Rng_Sta.Rows
                    Dim Rows_Max As Integer = Rg_Sta_R.Count
                    ReleaseComObject(Rg_Sta_R)
                    ReleaseComObject(Rng_Sta)

                    Dim Rng_cel1 As Excel.Range
                    Dim Rng_cel2 As Excel.Range
                    Dim Rng_Kmk_Rng As Excel.Range

                    Rng_cel1 = xlsheet.Cells(1, 6)
                    Rng_cel2 = xlsheet.Cells(Rows_Max, 6)
                    Rng_Kmk_Rng = xlsheet.Range(Rng_cel1, Rng_cel2)

                    ' The "P" header is cleared before the column is read, so the label itself is
                    ' not picked up as the first non-empty entry.
                    Rng_cel1.Value = Nothing
                    Dim bttu_xyz As Object
                    Dim CADP_Exist As Boolean = False
                    Dim CADP_Stine As String = Nothing
                    Dim CADP_X_val = 0.0
                    Dim CADP_Y_val = 0.0

                    bttu_xyz = Rng_Kmk_Rng.Value
                    ' The array comes from a range that starts at row 1, so idx is also the sheet
                    ' row used in the Cells calls below.
                    For idx As Integer = LBound(bttu_xyz) To UBound(bttu_xyz)
                        ' Only the first non-empty cell is looked at, because every path through
                        ' this block ends the loop. For example, "120.5,88.25" gives X 120.5 and Y
                        ' 88.25; "120.5" or "a,b" stops the search with CADP_Exist still False.
                        If bttu_xyz(idx, 1) IsNot Nothing Then
                            Dim abc As String = bttu_xyz(idx, 1).ToString
                            Dim abcs As String()
                            abcs = abc.Split(","c)
                            If abcs.Length <> 2 Then Exit For
                            Try
                                CADP_X_val = Double.Parse(abcs(0))
                                CADP_Y_val = Double.Parse(abcs(1))
                            Catch ex As Exception
                                Exit For
                            End Try
                            CADP_Exist = True
                            ' The station name is taken from the same row, and the P cell is
                            ' emptied, so the coordinate no longer stays in column 6 after
                            ' conversion.
                            Dim Rng_Stine As Excel.Range = xlsheet.Cells(idx, Exlcell.路線行)
                            Dim Rng_P As Excel.Range = xlsheet.Cells(idx, 6)
                            CADP_Stine = Rng_Stine.Value.ToString
                            Rng_P.Value = Nothing
                            ReleaseComObject(Rng_P)
                            ReleaseComObject(Rng_Stine)
                            Exit For
                        End If
                    Next

                    ReleaseComObject(Rng_cel1)
                    ReleaseComObject(Rng_cel2)
                    ReleaseComObject(Rng_Kmk_Rng)

                    ' Five blank rows (2 to 6) are inserted, pushing the old header and data down
                    ' before ExlKmK_Write fills the sheet found by its index.
                    xlrange = xlsheet.Rows(2 & ":" & 6.ToString)
                    xlrange.Insert(Shift:=Excel.XlDirection.xlDown)
                    ReleaseComObject(xlrange)

                    kakuExcel.ExlKmK_Write(xlapp, ShtId)
                    ' The saved point is written only after the insert and ExlKmK_Write, so row
                    ' Exlcell.CAD位置測点行 refers to the layout after conversion.
                    If CADP_Exist Then
                        Dim Rng_cel As Excel.Range
                        Rng_cel = xlsheet.Cells(Exlcell.CAD位置測点行, Exlcell.路線行)
                        Rng_cel.Value = CADP_Stine
                        ReleaseComObject(Rng_cel)
                        Rng_cel = xlsheet.Cells(Exlcell.CAD位置測点行, Exlcell.xdata)
                        Rng_cel.Value = CADP_X_val
                        ReleaseComObject(Rng_cel)
                        Rng_cel = xlsheet.Cells(Exlcell.CAD位置測点行, Exlcell.ydata)
                        Rng_cel.Value = CADP_Y_val
                        ReleaseComObject(Rng_cel)
                    End If
                End If
            End If

            ReleaseComObject(xlsheet)

        Catch ex As Exception
            ' Errors are only shown. The function returns whatever result it had reached before
            ' the failure.
            MsgBox(ex.Message & " Exl_VerCnv_Chk_Sht")
        Finally
            ' The Sheets collection is released on every path, including after an error.
            ReleaseComObject(xlsheets)
        End Try

    End Function

    ''' <summary>
    ''' vr=1 --> vr=2 理想の台帳体系
    ''' </summary>
    ''' <param name="xlapp"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Exl_VerCnv_Chk(ByVal xlapp As Excel.Application) As Boolean
        ' Applies the same in-place conversion to each sheet whose XLIdx entry does not have
        ' ctrl(1) = 1. Returns True if at least one sheet matched the old header.
        Exl_VerCnv_Chk = False

        Dim xlsheet As Excel.Worksheet
        Dim xlsheets As Excel.Sheets = xlapp.Sheets

        Dim CellStart As Excel.Range
        Dim CellEnd As Excel.Range

        Dim xlrange As Excel.Range
        Dim Valu As Object

        xlsheet = Nothing
        xlrange = Nothing
        CellStart = Nothing
        CellEnd = Nothing

        Valu = Nothing

        Exl_VerCnv_Chk = False
        Try

            ' Slot 0 of XLIdx holds bookkeeping, so the loop starts at 1. cnt is used directly as
            ' the sheet index, which requires XLIdx order to follow sheet order.
            For cnt As Integer = 1 To XLIdx.Length - 1

                ' Sheets already marked with ctrl(1) = 1 are skipped without being opened.
                If XLIdx(cnt).ctrl(1) = 1 Then Continue For

                xlsheet = xlsheets.Item(cnt)

                CellStart = xlsheet.Cells(Exlcell.路線行, Exlcell.路線行)
                CellEnd = xlsheet.Cells(Exlcell.路線行, 6)

                xlrange = xlsheet.Range(CellStart, CellEnd)
                Valu = xlrange.Value
                ReleaseComObject(xlrange)
                ReleaseComObject(CellEnd)
                ReleaseComObject(CellStart)

                If Valu IsNot Nothing Then
                    If Valu(1, Exlcell.路線行) = "測点" AndAlso
                       Valu(1, Exlcell.xdata) = "x" AndAlso
                       Valu(1, Exlcell.ydata) = "y" AndAlso
                       Valu(1, Exlcell.CAD位置測点行) = "z" AndAlso
                       Valu(1, Exlcell.備考) = "r" AndAlso
                       Valu(1, 6) = "P" Then

                        Exl_VerCnv_Chk = True

                        Dim Rng_Sta As Excel.Range = xlsheet.UsedRange
                        Dim Rg_Sta_R As Excel.Range = Rng_Sta.Rows
                        Dim Rows_Max As Integer = Rg_Sta_R.Count
                        ReleaseComObject(Rg_Sta_R)
                        ReleaseComObject(Rng_Sta)

                        Dim Rng_cel1 As Excel.Range
                        Dim Rng_cel2 As Excel.Range
                        Dim Rng_Kmk_Rng As Excel.Range

                        Rng_cel1 = xlsheet.Cells(1, 6)
                        Rng_cel2 = xlsheet.Cells(Rows_Max, 6)
                        Rng_Kmk_Rng = xlsheet.Range(Rng_cel1, Rng_cel2)

                        Rng_cel1.Value = Nothing
                        Dim bttu_xyz As Object
                        Dim CADP_Exist As Boolean = False
                        Dim CADP_Stine As String = Nothing
                        Dim CADP_X_val = 0.0
                        Dim CADP_Y_val = 0.0

                        bttu_xyz = Rng_Kmk_Rng.Value
                        For idx As Integer = LBound(bttu_xyz) To UBound(bttu_xyz)
                            If bttu_xyz(idx, 1) IsNot Nothing Then
                                Dim abc As String = bttu_xyz(idx, 1).ToString
                                Dim abcs As String()
                                abcs = abc.Split(","c)
                                If abcs.Length <> 2 Then Exit For
                                Try
                                    CADP_X_val = Double.Parse(abcs(0))
                                    CADP_Y_val = Double.Parse(abcs(1))
                                Catch ex As Exception
                                    Exit For
                                End Try
                                CADP_Exist = True
                                Dim Rng_Stine As Excel.Range = xlsheet.Cells(idx, Exlcell.路線行)
                                Dim Rng_P As Excel.Range = xlsheet.Cells(idx, 6)
                                CADP_Stine = Rng_Stine.Value.ToString
                                Rng_P.Value = Nothing
                                ReleaseComObject(Rng_P)
                                ReleaseComObject(Rng_Stine)
                                Exit For
                            End If
                        Next

                        ReleaseComObject(Rng_cel1)
                        ReleaseComObject(Rng_cel2)
                        ReleaseComObject(Rng_Kmk_Rng)

                        xlrange = xlsheet.Rows(2 & ":" & 6.ToString)
                        xlrange.Insert(Shift:=Excel.XlDirection.xlDown)
                        ReleaseComObject(xlrange)

                        kakuExcel.ExlKmK_Write(xlapp, cnt)
                        If CADP_Exist Then
                            Dim Rng_cel As Excel.Range
                            Rng_cel = xlsheet.Cells(Exlcell.CAD位置測点行, Exlcell.路線行)
                            Rng_cel.Value = CADP_Stine
                            ReleaseComObject(Rng_cel)
                            Rng_cel = xlsheet.Cells(Exlcell.CAD位置測点行, Exlcell.xdata)
                            Rng_cel.Value = CADP_X_val
                            ReleaseComObject(Rng_cel)
                            Rng_cel = xlsheet.Cells(Exlcell.CAD位置測点行, Exlcell.ydata)
                            Rng_cel.Value = CADP_Y_val
                            ReleaseComObject(Rng_cel)
                        End If
                    End If
                End If

                ' Each sheet reference is released within its own pass, so only one is held at a
                ' time.
                ReleaseComObject(xlsheet)
            Next

        Catch ex As Exception
            MsgBox(ex.Message & " Exl_VerCnv_Chk")
        Finally
            ReleaseComObject(xlsheets)
        End Try

    End Function

    Public Sub xl_open(ByVal xlapp As Excel.Application)

        ' The window is put in normal state and then given a fixed position and size before being
        ' shown.
        xlapp.WindowState = Excel.XlWindowState.xlNormal
        xlapp.Left = 1
        xlapp.Top = 300
        xlapp.Width = 500
        xlapp.Height = 300
        xlapp.Visible = True

    End Sub

    ''' <summary>
    ''' エクセルを起動し、データシートを読み込む
    ''' </summary>
    ''' <remarks></remarks>
    ''' <param name="jmp"></param>
    Public Function XLS_open(ByVal fmMain As fm_main, ByVal jmp As Integer, ByRef xlapp As Excel.Application) As Integer
        ' Any runtime error jumps to ErAbort, which sets the result to RET_NO.
        On Error GoTo ErAbort
        Dim Tmr As New System.Timers.Timer
        AddHandler Tmr.Elapsed, AddressOf fmMain.StaEnd_OnTimer
        ' Setting SynchronizingObject to the form raises Elapsed on the form's thread, so
        ' StaEnd_OnTimer can update form controls.
        Tmr.SynchronizingObject = fmMain

        ' The shared error status is reset to JMPNG with an empty message, so ErAbort can tell
        ' whether a message was already stored.
        JmpErrMsg.ErrMsg = ""
        JmpErrMsg.ErrNo = JMPNG

        ' There are two modes. One lets the user pick an existing workbook to load and index; the
        ' other creates a new one-sheet template workbook.
        If jmp = DIAL_ｴｸｾﾙ選択読込 Then

            Dim openFD As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
            Dim FlNm As String
            Dim xlReader As Exl_Read
            Dim sheetcnt As Integer
            Dim xlbooks As Excel.Workbooks
            Dim xlsheets As Excel.Sheets

            openFD.Filter = "Data files (*.xl*)|*.xl*"
            openFD.FilterIndex = 1
            openFD.RestoreDirectory = True

            If openFD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                FlNm = openFD.FileName
                If FlNm <> Nothing Then
                    fmMain.StaEnd_LB_Ctrl("エクセル起動中", 500, Tmr)
                    ' If a document is already flagged as open, the function leaves at once
                    ' without opening anything or assigning a result.
                    If runapp.xldoc = RET_OK Then GoTo no_sub

                    ' A new hidden instance is started only when the program has none running.
                    ' Otherwise the user is asked to close it first, and the result is JMPNG.
                    If runapp.xlapp = DISP_NONE Then
                        xlapp = New Excel.ApplicationClass
                        xlapp.Visible = False
                        xlbooks = xlapp.Workbooks
                        xlbooks.Open(FlNm) '選択ファイルの表示
                        ReleaseComObject(xlbooks)

                        xlsheets = xlapp.Sheets
                        sheetcnt = xlsheets.Count
                        ReleaseComObject(xlsheets)

                        runapp.xlapp = DISP_BLNK

                        ' XLIdx gets sheetcnt + 1 slots. Slot 0 stores the sheet count in ctrl(0),
                        ' and slots 1 to sheetcnt are one per sheet. For example, 3 sheets give
                        ' XLIdx(0) to XLIdx(3).
                        ReDim XLIdx(sheetcnt)

                        ReDim XLIdx(0).ctrl(0)
                        ReDim XLIdx(0).SftSet(0)
                        ReDim XLIdx(0).ctrl(0)
                        ReDim XLIdx(0).x(0)
                        ReDim XLIdx(0).y(0)
                        XLIdx(0).SheetName = ""
                        XLIdx(0).ctrl(0) = sheetcnt

                        ' The reader indexes every sheet and converts old-layout ones before
                        ' RET_OK is set.
                        xlReader = New Exl_Read(xlapp, fmMain.Lb_Msg)
                        xlReader.Read_Go_all()
                        XLS_open = RET_OK
                    Else
                        MsgBox("新しい起動されたエクセルを閉じてから、処理して下さい。")
                        XLS_open = JMPNG
                    End If
                End If

            Else

                ' Cancelling the dialog gives JMPNG without starting Excel.
                XLS_open = JMPNG

            End If

            openFD.Dispose()
            openFD = Nothing

            ' This jump skips ErAbort, so a completed or cancelled dialog is never reported as an
            ' abort.
            GoTo no_sub

        Else

            If runapp.xldoc = RET_OK Then GoTo no_sub

            ' An instance that is already running is reused, and the wait display starts only when
            ' a new one is launched.
            If runapp.xlapp = DISP_NONE Then
                fmMain.StaEnd_LB_Ctrl("エクセル起動中", 500, Tmr)
                xlapp = New Excel.ApplicationClass
                xlapp.Visible = False
                runapp.xlapp = DISP_BLNK
            End If

            Dim Exl_wbkcnt As Integer
            Dim Exl_Sheet As Excel.Worksheet
            Dim Exl_Rng_Sta As Excel.Range
            Dim Exl_Rng As Excel.Range
            Dim Valu As System.Array
            Dim Exl_obj As Excel.Workbook
            Dim Exl_wb As Excel.Workbooks


            ' SheetsInNewWorkbook is set to 1 only for this Add and then restored, so the new
            ' workbook has exactly one sheet and the application setting is left as it was.
            Exl_wbkcnt = xlapp.SheetsInNewWorkbook
            xlapp.SheetsInNewWorkbook = 1
            Exl_wb = xlapp.Workbooks
            Exl_obj = Exl_wb.Add
            xlapp.SheetsInNewWorkbook = Exl_wbkcnt

            Exl_Sheet = Exl_obj.ActiveSheet

            Exl_Rng_Sta = Exl_Sheet.Cells
            ' The template occupies rows 1 to 6 from column Exlcell.路線行 to Exlcell.備考. The array
            ' from New_ZKmK_Set is written there in a single assignment, so its shape must match
            ' that block.
            Exl_Rng = Exl_Sheet.Range(Exl_Rng_Sta(1, Exlcell.路線行), Exl_Rng_Sta(6, Exlcell.備考))

            Valu = kakuExcel.New_ZKmK_Set()
            Exl_Rng.Value = Valu
            kakuExcel.New_ZLayout_Set(xlapp, Exl_Sheet.Index)
            ReleaseComObject(Exl_Rng)
            ReleaseComObject(Exl_Rng_Sta)
            ReleaseComObject(Exl_Sheet)
            ReleaseComObject(Exl_obj)
            ReleaseComObject(Exl_wb)

            ' When XLS_idex_New returns DISP_NONE, control falls through into ErAbort and the
            ' result becomes RET_NO.
            If XLS_idex_New(xlapp) <> DISP_NONE Then
                XLS_open = RET_OK
                GoTo no_sub
            End If

        End If

' This point is reached by a runtime error or by that fall-through. A message already stored in
' JmpErrMsg is kept; otherwise a generic one with Def_Abort is set.
ErAbort:
        If JmpErrMsg.ErrMsg = Nothing Then
            JmpErrMsg.ErrMsg = "Error XLS_open(ｴｸｾﾙ操作)"
            JmpErrMsg.ErrNo = Def_Abort
        End If
        XLS_open = RET_NO
' Every path ends here, so the timer is disposed and the index timer is switched off however the
' function finished.
no_sub:
        Tmr.Dispose()
        Tmr = Nothing
        fmMain.Idx_Make_Timer_OFF()

    End Function

    ''' <summary>
    ''' spa-csvの読み込み
    ''' </summary>
    ''' <param name="xlapp"></param>
    ''' <param name="filnm"></param>
    ''' <param name="csvfm"></param>
    ''' <param name="sten12"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function xl_spa_csv(ByVal xlapp As Excel.Application, ByVal filnm As String, ByVal csvfm As spa_csv, ByVal sten12 As Boolean) As Integer
        ' The file is opened before the Try. A missing or locked file therefore throws to the
        ' caller instead of showing a message box.
        Dim fs As System.IO.FileStream = New System.IO.FileStream(filnm, System.IO.FileMode.Open)
        Dim sr As System.IO.StreamReader = New System.IO.StreamReader(fs)
        Dim buffer As String = ""
        Dim sheet As Excel.Worksheet
        Dim xlrange1 As Excel.Range
        Dim xlrange2 As Excel.Range

        Dim CnvCsv As spacsv
        Dim Rng As Excel.Range
        Dim String_sw As Integer
        Dim end_cnt As Integer
        Dim ins_p As Integer
        Dim xyz_in() As Point3D
        Dim cnt As Integer
        Dim exl_max(,) As Object

        Try

            buffer = ""
            String_sw = 1
            end_cnt = 7
            CnvCsv = Nothing

            ' An empty array is created, and it grows by one element for each accepted line.
            ReDim xyz_in(-1)

            ' The loop runs once more after the last line with buffer set to Nothing, and that
            ' value is also handed to ParseCsvLine. Only results whose ctrl is RET_OK are kept.
            Do
                buffer = sr.ReadLine
                ' CInt on a Boolean gives -1 for True and 0 for False, and that integer is what
                ' ParseCsvLine receives.
                CnvCsv = kakuExcel.ParseCsvLine(buffer, CInt(sten12))

                If CnvCsv.ctrl = RET_OK Then
                    ReDim Preserve xyz_in(cnt)

                    xyz_in(cnt).sten = CnvCsv.sten
                    xyz_in(cnt).x = CnvCsv.x
                    xyz_in(cnt).y = CnvCsv.y
                    xyz_in(cnt).z = CnvCsv.z
                    cnt += 1
                End If
            Loop Until buffer Is Nothing

            ' Leaving the Try with GoTo still runs the Finally, so the reader and stream are
            ' closed.
            If cnt = 0 Then xl_spa_csv = RET_NO : GoTo No_set_File

            ' A zero-based array of cnt rows by 4 columns (station, x, y, z) allows the whole
            ' block to be written in one Range assignment.
            ReDim exl_max(cnt - 1, 3)

            For ins_p = 0 To cnt - 1
                exl_max(ins_p, 0) = xyz_in(ins_p).sten
                exl_max(ins_p, 1) = xyz_in(ins_p).x
                exl_max(ins_p, 2) = xyz_in(ins_p).y
                exl_max(ins_p, 3) = xyz_in(ins_p).z
            Next
            sheet = xlapp.ActiveSheet

            xlrange1 = sheet.Cells(Exlcell.開始行, Exlcell.路線行)
            ' The end row is 7 + cnt - 1. For example, 3 points give row 9, and the four columns
            ' run from Exlcell.路線行 to Exlcell.CAD位置測点行.
            xlrange2 = sheet.Cells(7 + cnt - 1, Exlcell.CAD位置測点行)

            Rng = sheet.Range(xlrange1, xlrange2)

            Rng.Value = exl_max

            ReleaseComObject(Rng)
            ReleaseComObject(xlrange2)
            ReleaseComObject(xlrange1)
            ReleaseComObject(sheet)

            xl_spa_csv = RET_OK

        Catch ex As Exception
            xl_spa_csv = RET_NO
            MsgBox(ex.Message & " xl_spa_csv0")
        Finally
            Try
                'StreamReaderを閉じる
                sr.Close()
                'リソースを解放する
                sr.Dispose()
            Catch ex As Exception
                MsgBox(ex.Message & " xl_spa_csv1")
            End Try
            Try
                'ファイルを閉じる
                fs.Close()
                'リソースを解放する
                fs.Dispose()
            Catch ex As Exception
                MsgBox(ex.Message & " xl_spa_csv2")
            End Try
        End Try

No_set_File:

    End Function

    Public Function xl_sima_Get(ByVal xlapp As Excel.Application, ByVal filnm As String) As Operation
        ' The result starts as NG and becomes OK only after the block has been written to the
        ' sheet.
        xl_sima_Get = Operation.NG
        Dim fs As System.IO.FileStream = New System.IO.FileStream(filnm, System.IO.FileMode.Open)
        Dim sr As System.IO.StreamReader = New System.IO.StreamReader(fs)
        Dim buffer As String = ""
        Dim sheet As Excel.Worksheet
        Dim xlrange1 As Excel.Range
        Dim xlrange2 As Excel.Range

        Dim CnvCsv As spacsv
        Dim Rng As Excel.Range
        Dim String_sw As Integer
        Dim end_cnt As Integer
        Dim ins_p As Integer
        Dim xyz_in() As Point3D
        Dim cnt As Integer
        Dim exl_max(,) As Object

        Try

            buffer = ""
            String_sw = 1
            end_cnt = 7
            CnvCsv = Nothing

            ReDim xyz_in(-1)

            Do
                ' Each line has its own Try, so a failure on one line does not end the read loop.
                Try
                    buffer = sr.ReadLine
                    CnvCsv = kakuExcel.cnv_sima(buffer)

                    If CnvCsv.ctrl = RET_OK Then
                        ReDim Preserve xyz_in(cnt)

                        xyz_in(cnt).sten = CnvCsv.sten
                        xyz_in(cnt).x = CnvCsv.x
                        xyz_in(cnt).y = CnvCsv.y
                        xyz_in(cnt).z = CnvCsv.z
                        cnt += 1
                    End If
                Catch ex As Exception
                    ' A failing line resets cnt to 0, and later good lines overwrite from index 0.
                    ' If the failing line is the last one read, nothing is written and the result
                    ' stays NG.
                    cnt = 0
                End Try
            Loop Until buffer Is Nothing

            ' Exit Function still runs the Finally, and the result stays NG.
            If cnt = 0 Then Exit Function

            ReDim exl_max(cnt - 1, 3)

            For ins_p = 0 To cnt - 1
                exl_max(ins_p, 0) = xyz_in(ins_p).sten
                exl_max(ins_p, 1) = xyz_in(ins_p).x
                exl_max(ins_p, 2) = xyz_in(ins_p).y
                exl_max(ins_p, 3) = xyz_in(ins_p).z
            Next
            sheet = xlapp.ActiveSheet

            xlrange1 = sheet.Cells(Exlcell.開始行, Exlcell.路線行)
            xlrange2 = sheet.Cells(7 + cnt - 1, Exlcell.CAD位置測点行)

            Rng = sheet.Range(xlrange1, xlrange2)

            Rng.Value = exl_max

            ReleaseComObject(Rng)
            ReleaseComObject(xlrange2)
            ReleaseComObject(xlrange1)
            ReleaseComObject(sheet)

            xl_sima_Get = Operation.OK

        Catch ex As Exception
        Finally
            Try
                'StreamReaderを閉じる
                sr.Close()
                'リソースを解放する
                sr.Dispose()
            Catch ex As Exception
                MsgBox(ex.Message & " xl_sima_Get0")
            End Try
            Try
                'ファイルを閉じる
                fs.Close()
                'リソースを解放する
                fs.Dispose()
            Catch ex As Exception
                MsgBox(ex.Message & " xl_sima_Get1")
            End Try
        End Try

    End Function

    Public Function xl_sima_FOut(ByVal TmpP() As Point3D, ByVal filnm As String, ByVal OpeNo As Operation) As Operation
        ' FileMode.Create replaces any existing file at filnm.
        Dim fs As System.IO.FileStream = New System.IO.FileStream(filnm, System.IO.FileMode.Create)
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(fs)
        Dim buffer As String
        Dim pnt As Integer

        xl_sima_FOut = Operation.NG
        Try
            buffer = Nothing
            ' Three header records are written before the points and one closing record after
            ' them, using the codes exactly as shown.
            sw.WriteLine("G00,3.04,Eldatec2,")
            sw.WriteLine("Z00,OUT,")
            sw.WriteLine("A00,")
            For pnt = 0 To TmpP.Length - 1
                With TmpP(pnt)
                    ' Only points with ctrl0 = 9 are written.
                    If (.ctrl0 = 9) Then
                        ' The record number is the point's array position plus 1, not a running
                        ' count. If points 0 and 2 are flagged, they are written as 1 and 3.
                        buffer = "A01," & (pnt + 1).ToString & "," & .sten & "," & .x.ToString & "," & .y.ToString & "," & .z.ToString & ","
                        sw.WriteLine(buffer)
                    End If
                End With
            Next
            sw.WriteLine("A99,")
            ' OK is set only after the closing record. Any exception leaves NG, and the Finally
            ' still closes the writer and stream.
            xl_sima_FOut = Operation.OK
        Catch ex As Exception
        Finally
            Try
                'StreamWriterを閉じる
                sw.Close()
                'リソースを解放する
                sw.Dispose()
            Catch ex As Exception
                MsgBox(ex.Message & " xl_sima_FOut0")
            End Try
            Try
                'ファイルを閉じる
                fs.Close()
                'リソースを解放する
                fs.Dispose()
            Catch ex As Exception
                MsgBox(ex.Message & " xl_sima_FOut1")
            End Try
        End Try
    End Function

    Public Function xl_Range_Write(ByVal xlapp As Excel.Application, ByVal DtXYZ() As Point3D) As Operation
        ' Copies DtXYZ into the active sheet as the same station/x/y/z block used by the file
        ' readers, with no parsing step.
        xl_Range_Write = Operation.NG
        Dim Exl_xls As Excel.Worksheet
        Dim Exl_cell1 As Excel.Range
        Dim Exl_cell2 As Excel.Range
        Dim buffer As String
        Dim end_cnt As Integer
        Dim Rng As Excel.Range
        Dim String_sw As Integer
        Dim Data_cnt As Integer
        Dim ins_pt As Integer
        Dim CnvCsv As spacsv
        Dim exl_max(,) As Object

        Try
            buffer = ""
            String_sw = 1
            end_cnt = 7
            CnvCsv = Nothing

            ' A Nothing array throws here. The exception is shown and the result stays NG.
            Data_cnt = DtXYZ.Length
            ReDim exl_max(Data_cnt - 1, 3)

            For ins_pt = 0 To Data_cnt - 1
                exl_max(ins_pt, 0) = DtXYZ(ins_pt).sten
                exl_max(ins_pt, 1) = DtXYZ(ins_pt).x
                exl_max(ins_pt, 2) = DtXYZ(ins_pt).y
                exl_max(ins_pt, 3) = DtXYZ(ins_pt).z
            Next

            Exl_xls = xlapp.ActiveSheet

            Exl_cell1 = Exl_xls.Cells(Exlcell.開始行, Exlcell.路線行)
            ' The end row follows the same rule as the readers: 4 points end at row 10.
            Exl_cell2 = Exl_xls.Cells(7 + Data_cnt - 1, Exlcell.CAD位置測点行)

            Rng = Exl_xls.Range(Exl_cell1, Exl_cell2)

            Rng.Value = exl_max

            ReleaseComObject(Rng)
            ReleaseComObject(Exl_cell2)
            ReleaseComObject(Exl_cell1)
            ReleaseComObject(Exl_xls)

            xl_Range_Write = Operation.OK

        Catch ex As Exception
            MsgBox(ex.Message & " xl_Range_Write")
        End Try

    End Function

    ''' <summary>
    ''' 平面 --> 縦断への変換
    ''' </summary>
    ''' <param name="InData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConvertHorizontalToVertical(ByVal InData() As Point3D) As Point3D()
        ' The result is Nothing for a Nothing input or after any error.
        ConvertHorizontalToVertical = Nothing

        If InData Is Nothing Then Exit Function

        Dim out_pnt As Integer
        Dim tmpOutP() As Point3D
        Dim pnt As Integer
        Dim tmpP() As Point3D
        Dim idx, prv As Integer

        Try
            '出力用エリアのセット
            ReDim tmpP(InData.Length - 1)
            ReDim tmpOutP(InData.Length - 1)

            out_pnt = 0
            pnt = 0
            For idx = 0 To InData.Length - 1
                ' Only points with ctrl0 = 9 contribute; others are skipped but still count toward
                ' indexes.
                If InData(idx).ctrl0 = 9 Then
                    ' Each profile point keeps the plan station name with "_J" appended.
                    tmpP(out_pnt).sten = InData(idx).sten & "_J"

                    ' The first flagged point is set with DtSet(0, 0, 0). Its index is kept in pnt
                    ' as the height reference for all later points.
                    If out_pnt = 0 Then
                        pnt = idx
                        tmpP(out_pnt).DtSet(0, 0, 0)
                    Else
                        ' Each point is measured from the flagged point before it (prv), so
                        ' unflagged rows between them are skipped.
                        tmpP(out_pnt).x = tmpP(out_pnt - 1).x + cal_lng(InData(prv), InData(idx), False)
                        ' Heights are relative to the first flagged point. For example, with z
                        ' values 10, 12 and 9, and cal_lng giving 5 and then 3, the points are
                        ' (0,0), (5,2) and (8,-1).
                        tmpP(out_pnt).y = InData(idx).z - InData(pnt).z
                        tmpP(out_pnt).z = 0
                    End If

                    ' Each point goes through SwapXY with CadParameters.座標系 before being stored.
                    tmpOutP(out_pnt) = SwapXY(tmpP(out_pnt), CadParameters.座標系) : prv = idx

                    out_pnt += 1
                End If
            Next

            ' The output is trimmed to the number of flagged points. With none flagged, ReDim to
            ' -1 leaves an empty array.
            ReDim Preserve tmpOutP(out_pnt - 1)

            ConvertHorizontalToVertical = tmpOutP

        Catch ex As Exception
            MsgBox(ex.Message & " cnv_H_to_V")
        End Try

    End Function

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Private Class Exl_Read
        ''' <summary>
        ''' The application and sheet index are used by Read_Go_one. The label is set only by the
        ''' second constructor and is used by Read_Go_all for its conversion message.
        ''' </summary>
        Dim xlapp As Excel.Application
        Dim shtidx As Integer
        Dim LbMsg As System.Windows.Forms.Label

        ''' <summary>
        ''' This constructor is used for reading a single sheet and leaves LbMsg unset.
        ''' </summary>
        Friend Sub New(ByVal inxlapp As Excel.Application, ByVal inid As Integer)
            xlapp = inxlapp
            shtidx = inid
        End Sub
        ''' <summary>
        ''' This constructor is used for reading all sheets and leaves shtidx at 0.
        ''' </summary>
        Friend Sub New(ByVal inxlapp As Excel.Application, ByVal Lb_Msg As System.Windows.Forms.Label)
            xlapp = inxlapp
            LbMsg = Lb_Msg
        End Sub

        Friend Sub Read_Go_one()
            Try
                ' Reads sheet shtidx in CHG mode. Only a RET_NO result is reported to the user.
                Select Case XLS_shtidex_read(DeleTimerON, DeleTimerOFF, xlapp, shtidx, Operation.CHG)
                    Case RET_NO
                        MsgBox("open error read_go")
                End Select
            Catch ex As Exception
                MsgBox(ex.Message & " Exl_Read_Go_one")
            End Try
            ' Sheet names are refreshed even when the read failed or threw.
            XLS_idex_ShtNm_Set(xlapp)
        End Sub

        Friend Sub Read_Go_all()
            Dim Exl_shetCnt As Integer
            Dim xlsheets As Excel.Sheets = xlapp.Sheets
            Dim ldp As Integer
            Dim VerClm_con As Boolean

            Dim ope_rcode As Operation

            ' The sheet count is read once, so sheets added during the read are not visited.
            Exl_shetCnt = xlsheets.Count
            ReleaseComObject(xlsheets)

            XlReadThread = XlRead.処理無
            ' Excel event handling is switched off for the whole read and switched back on at the
            ' end.
            ExlEvnt_ONF(False)
            VerClm_con = False

            Try
                For ldp = 1 To Exl_shetCnt
                    ' The first pass indexes every sheet in NEWW mode and fills XLIdx before the
                    ' shift handling below uses ctrl(1).
                    ope_rcode = XLS_shtidex_read(DeleTimerON, DeleTimerOFF, xlapp, ldp, Operation.NEWW)
                Next
                XLS_idex_ShtNm_Set(xlapp)

                '昇順で、ソートされているシート番号を、探索し、台帳シート番号を取得する
                For ldp = 1 To XLIdx.Length - 1
                    ' Sheets marked with ctrl(1) = 1 have their shift range read and applied
                    ' directly.
                    If XLIdx(ldp).ctrl(1) = 1 Then
                        Dim RngXYZ As Point3D

                        RngXYZ = XLS_Sft_Rng_Read(xlapp, ldp)
                        sft_set(xlapp, ldp, RngXYZ)

                    Else
                        ' A converted sheet is indexed again because rows were inserted. Its shift
                        ' data is applied only if the new index marks it with ctrl(1) = 1.
                        If Exl_VerCnv_Chk_Sht(xlapp, ldp) = True Then
                            ope_rcode = XLS_shtidex_read(DeleTimerON, DeleTimerOFF, xlapp, ldp, Operation.NEWW)
                            If XLIdx(ldp).ctrl(1) = 1 Then
                                Dim RngXYZ As Point3D

                                RngXYZ = XLS_Sft_Rng_Read(xlapp, ldp)
                                sft_set(xlapp, ldp, RngXYZ)
                            End If

                            '古い台帳
                            VerClm_con = True

                        End If

                    End If
                Next

                ' Shift data is written once, after every sheet has been processed.
                Write_Sft_Data()

            Catch ex As Exception
                MsgBox(ex.Message & " Exl_Read_Go_all0")
            End Try

            ' The message is shown only if at least one sheet was converted. Names are then
            ' refreshed for the changed sheets.
            If VerClm_con Then
                DeleOpenReadMsg(LbMsg, "旧ﾊﾞｰｼﾞｮﾝのﾃﾞｰﾀｼｰﾄを現ﾊﾞｰｼﾞｮﾝのﾃﾞｰﾀｼｰﾄに変換しました。", 0)
                XLS_idex_ShtNm_Set(xlapp)
            End If

            ' This runs after the Catch as well, so events are switched back on even when the loop
            ' failed.
            ExlEvnt_ONF(True)
            XlReadThread = XlRead.処理無
        End Sub

    End Class

End Module
