' File menu (ファイル) and Settings menu (設定) jobs, run from fm_main as the user runs them.
Imports System.IO
Imports ClosedXML.Excel

Public Class FileMenuTests
    Implements IDisposable

    Private Function Tmp(name As String) As String
        ' Each name maps to one fixed path in the temp folder, so a file from an earlier run can
        ' still be there; the export test deletes its outputs first for that reason.
        Return Path.Combine(Path.GetTempPath(), "ixlevan_file_" & name)
    End Function

    Private Function Cell(fm As fm_main, r As Integer, c As Integer) As Object
        ' Reads whatever sheet is active at the moment of the call, so the import and conversion
        ' checks rely on the job leaving its new sheet active.
        Return CType(fm.xlapp.ActiveSheet, Excel.Worksheet).Cells(r, c).Value
    End Function

    ' A book whose data sheet holds the typed rows; the index is read again as after typing.
    Private Function BookWith(ParamArray rows As Object()()) As fm_main
        Dim fm = Ui.StartMain()
        Ui.NewBook(fm)
        Ui.TypeRows(fm, rows)
        ' Sheet 1 is passed because Ui.NewBook leaves a one-sheet book, and the typed rows sit on
        ' that sheet.
        XLS_shtidex_read(Nothing, Nothing, fm.xlapp, 1, Operation.CHG)
        Return fm
    End Function

    ' The CSV settings dialog, when it shows, is answered by this.
    Private Sub AnswerCsv(answer As Action(Of spa_csv))
        ' The timer is started before the menu click, so it is already polling while the job waits
        ' on the dialog.
        Dim t As New Timer With {.Interval = 30}
        AddHandler t.Tick, Sub()
                               ' Until a visible spa_csv is open, FirstOrDefault gives Nothing and
                               ' the tick does nothing, so polling goes on.
                               Dim f = Application.OpenForms.OfType(Of spa_csv).FirstOrDefault(Function(x) x.Visible)
                               If f Is Nothing Then Return
                               ' Disposing before calling answer stops further ticks, so the
                               ' dialog is answered once even if it stays open while the answer
                               ' runs.
                               t.Dispose()
                               answer(f)
                           End Sub
        t.Start()
    End Sub

    <Fact>
    Public Sub NewDataFile_MakesOneSheetBookWithHeaderAndIndex()
        Dim fm = Ui.StartMain()
        Dim sh = Ui.NewBook(fm)
        Assert.Equal(1, fm.xlapp.Sheets.Count)
        Assert.Equal(3, fm.xlapp.SheetsInNewWorkbook)        ' restored after Add
        Assert.Equal("CAD作図設定", sh.Cells(1, 1).Value)
        Assert.Equal("CAD作図位置", sh.Cells(2, 2).Value)
        Assert.Equal("z", sh.Cells(6, 4).Value)
        Assert.True(CBool(sh.Range("B2").MergeCells))
        Assert.Equal(9, runapp.xldoc)
        ' XLIdx(0).ctrl(0) is compared with the sheet count throughout this class: 1 here, 2 once
        ' a second sheet is added or opened.
        Assert.Equal(1, XLIdx(0).ctrl(0))
        Assert.Equal(SheetType.ZData, CType(XLIdx(1).ctrl(1), SheetType))
        ' With a book open, the item for a new data file is disabled, while adding a sheet becomes
        ' possible.
        Assert.False(fm.xl_get_new.Enabled)
        Assert.True(fm.xl_make_sheet.Enabled)
    End Sub

    <Fact>
    Public Sub OpenDataFile_IndexesEverySheetAndConvertsTheOldLayout()
        Dim f = Tmp("open.xlsx")
        ' ClosedXML writes the file without Excel: "新" in the current layout, with its header at
        ' row 1, column heads at row 6 and data from row 7; "旧" in the old one, with heads at row
        ' 1, data from row 2 and a sixth column P holding "100,200".
        Using x As New XLWorkbook()
            Dim a = x.AddWorksheet("新")
            a.Cell(1, 1).Value = "CAD作図設定"
            a.Cell(6, 1).Value = "測点" : a.Cell(6, 2).Value = "x" : a.Cell(6, 3).Value = "y" : a.Cell(6, 4).Value = "z"
            a.Cell(7, 1).Value = "A" : a.Cell(7, 2).Value = 1 : a.Cell(7, 3).Value = 2 : a.Cell(7, 4).Value = 3
            Dim o = x.AddWorksheet("旧")
            Dim h = {"測点", "x", "y", "z", "r", "P"}
            For c = 0 To 5 : o.Cell(1, c + 1).Value = h(c) : Next
            o.Cell(2, 1).Value = "B" : o.Cell(2, 2).Value = 10 : o.Cell(2, 3).Value = 20 : o.Cell(2, 4).Value = 30
            o.Cell(2, 6).Value = "100,200"
            x.SaveAs(f)
        End Using
        Dim fm = Ui.StartMain()
        ' The file dialog's answer is set before the click that opens it.
        Ui.AnswerFile(f)
        fm.xl_get_old.PerformClick()
        Ui.Pump(100)
        Assert.Equal(9, runapp.xldoc)
        Assert.Equal(2, XLIdx(0).ctrl(0))
        Assert.Equal(SheetType.ZData, CType(XLIdx(1).ctrl(1), SheetType))
        Assert.Equal(9, XLIdx(1).ctrl(7))
        ' the old sheet: 5 rows inserted above its data, the header written, row 7 = old row 2
        Dim o2 As Excel.Worksheet = fm.xlapp.Sheets(2)
        Assert.Equal("CAD作図設定", o2.Cells(1, 1).Value)
        ' Old row 2 plus the five inserted rows gives row 7, so B and its z value 30 sit where
        ' current-layout data starts.
        Assert.Equal("B", o2.Cells(7, 1).Value)
        Assert.Equal(30.0, o2.Cells(7, 4).Value)
        Assert.Equal("B", o2.Cells(4, 1).Value)               ' the CAD point of column P
        ' Of "100,200", the first number lands in B4 beside the point name.
        Assert.Equal(100.0, o2.Cells(4, 2).Value)
        Assert.Equal(SheetType.ZData, CType(XLIdx(2).ctrl(1), SheetType))
        ' The conversion of the old sheet is reported in the form's message label.
        Assert.Contains("旧ﾊﾞｰｼﾞｮﾝ", fm.Lb_Msg.Text)
    End Sub

    <Fact>
    Public Sub AddDataSheet_AddsAnIndexedDataSheet()
        Dim fm = Ui.StartMain()
        Ui.NewBook(fm)
        fm.xl_make_sheet.PerformClick()
        Ui.Pump(100)
        Assert.Equal(2, fm.xlapp.Sheets.Count)
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        ' The new sheet is appended after the existing one and made active, with the data column
        ' heads at row 6 like the first sheet.
        Assert.Equal(2, sh.Index)
        Assert.Equal("測点", sh.Cells(6, 1).Value)
        Assert.Equal(2, XLIdx(0).ctrl(0))
        Assert.Equal(SheetType.ZData, CType(XLIdx(2).ctrl(1), SheetType))
    End Sub

    <Fact>
    Public Sub CreateRouteSheet_AddsRouteSheetOfKind5()
        Dim fm = Ui.StartMain()
        Ui.NewBook(fm)
        fm.xl_make_Line_sheet.PerformClick()
        Ui.Pump(100)
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        Assert.Equal("路線計算ｼｰﾄ", sh.Cells(1, 1).Value)
        ' The route sheet is looked up in XLIdx by its own index, so the check holds wherever it
        ' was placed.
        Assert.Equal(SheetType.RData, CType(XLIdx(sh.Index).ctrl(1), SheetType))
        Assert.Equal(2, XLIdx(0).ctrl(0))
    End Sub

    <Fact>
    Public Sub Settings_SetCadParametersAndChecks()
        Dim fm = Ui.StartMain()
        ' These items work without a book open; each writes a signed value straight to
        ' CadParameters, OFF giving the negative of ON, and checks itself while unchecking its
        ' partner.
        fm.cad_p_lin_OFF.PerformClick()
        Assert.Equal(-10, CadParameters.線描画)
        Assert.True(fm.cad_p_lin_OFF.Checked AndAlso Not fm.cad_p_lin_ON.Checked)
        fm.cad_p_lin_ON.PerformClick()
        Assert.Equal(10, CadParameters.線描画)
        fm.cad_p_sk_OFF.PerformClick()
        Assert.Equal(-10, CadParameters.測点描画)
        fm.cad_p_sk_ZOF.PerformClick()
        Assert.Equal(-15, CadParameters.測点描画)
        Assert.True(fm.cad_p_sk_ZOF.Checked AndAlso Not fm.cad_p_sk_OFF.Checked)
        fm.cad_p_sk_ZON.PerformClick()
        Assert.Equal(15, CadParameters.測点描画)
        ' The text angle items set 0, 45 or 90; checking 90 clears 45, so one angle item stays
        ' checked.
        fm.DspAngle45Item.PerformClick()
        Assert.Equal(45, CadParameters.文字角)
        fm.DspAngle90Item.PerformClick()
        Assert.Equal(90, CadParameters.文字角)
        Assert.False(fm.DspAngle45Item.Checked)
        fm.DspAngle0Item.PerformClick()
        Assert.Equal(0, CadParameters.文字角)
        ' 座標系 becomes 1 through the calculation item and 2 through the search item.
        fm.CadPointCalcItem.PerformClick()
        Assert.Equal(1, CadParameters.座標系)
        Assert.True(fm.CadPointCalcItem.Checked AndAlso Not fm.CadPointSearchItem.Checked)
        fm.CadPointSearchItem.PerformClick()
        Assert.Equal(2, CadParameters.座標系)
        ' the menus rebuilt when a book opens keep the checks set
        fm.cad_p_sk_ZOF.PerformClick()
        Ui.NewBook(fm)
        Assert.True(fm.cad_p_sk_ZOF.Checked AndAlso Not fm.cad_p_sk_ZON.Checked)
        Assert.True(fm.CadPointSearchItem.Checked)
    End Sub

    <Fact>
    Public Sub SheetManager_SetsADataSheetAsideAndBringsItBack()
        Dim fm = BookWith({"A", 1, 2, 3})
        fm.xl_Ctrl_sheet.PerformClick()
        Ui.Pump(100)
        Dim sm = fm.SheetManagerForm
        Activate(sm)
        Ui.Pump()
        ' The book holds one data sheet, so the manager shows one radio button, checked while that
        ' sheet is in use.
        Assert.Single(sm.RB_Tbl)
        Assert.True(sm.RB_Tbl(0).Checked)
        sm.RB_Tbl(0).PerformClick() : Ui.Pump()                 ' set aside: banner in row 1
        Ui.Pump()
        Dim sh As Excel.Worksheet = fm.xlapp.Sheets(1)
        Assert.Contains("退避中", CStr(sh.Cells(1, 1).Value))
        ' Setting aside inserts the banner row above the data, so A, typed at row 7, moves to row
        ' 8, and the sheet's index type becomes FData.
        Assert.Equal("A", sh.Cells(8, 1).Value)
        Assert.Equal(SheetType.FData, CType(XLIdx(1).ctrl(1), SheetType))
        sm.RB_Tbl(0).PerformClick() : Ui.Pump()                 ' back: row 1 deleted
        Ui.Pump()
        ' Deleting row 1 brings the header back to A1 and the type back to ZData, and the button
        ' is checked again.
        Assert.Equal("CAD作図設定", sh.Cells(1, 1).Value)
        Assert.Equal(SheetType.ZData, CType(XLIdx(1).ctrl(1), SheetType))
        Assert.True(sm.RB_Tbl(0).Checked)
    End Sub

    <Fact>
    Public Sub StationSearch_ListsEveryHitAndTellsOfAMissingName()
        ' Rows 7, 8 and 9 hold A, B and A, so searching A gives two hits.
        Dim fm = BookWith({"A", 1, 2, 3}, {"B", 4, 5, 6}, {"A", 7, 8, 9})
        fm.xl_Stn_Search.PerformClick()
        Ui.Pump(100)
        Dim ss = fm.StnSearch
        TypeEnter(ss.Tb_基点１, "A")
        Assert.Equal(2, ss.GetSten.Length)
        ' LineTbl shows the row of each hit and yTbl its y: the second A, at row 9, has y 8.
        Assert.Equal({"7", "9"}, ss.LineTbl.Select(Function(l) l.Text).ToArray())
        Assert.Equal("8", ss.yTbl(1).Text)
        Assert.Equal("Sheet1", ss.ShtNameTbl(0).Text)
        TypeEnter(ss.Tb_基点１, "Z")
        ' An unknown name gives a message and clears the entry box so the next name can be typed.
        Assert.Equal("入力された測点は存在しません。OK?", ss.Lb_Msg.Text)
        Assert.Equal("", ss.Tb_基点１.Text)
    End Sub

    <Fact>
    Public Sub CsvImport_MakesADataSheetAndCancelOrCloseImportsNothing()
        Dim f = Tmp("in.csv")
        ' Each of the first two lines carries a number, a quoted name, a quoted "+n" field and
        ' three numbers; the name and the three numbers go to columns A to D from row 7, so the
        ' second line's last field 4 fills D8.
        File.WriteAllLines(f, {"1,""P"",""+1"",10.5,20,3", "2,""Q"",""+2"",11,21,4", "bad line"})
        Dim fm = Ui.StartMain()
        Ui.NewBook(fm)
        Ui.AnswerFile(f)
        AnswerCsv(Sub(c) c.csv_get.PerformClick())
        fm.paku_spa.PerformClick()
        Ui.Pump(100)
        ' Importing adds a second sheet and leaves it active, which is the sheet Cell reads.
        Assert.Equal(2, fm.xlapp.Sheets.Count)
        Assert.Equal("P", Cell(fm, 7, 1))
        Assert.Equal(10.5, Cell(fm, 7, 2))
        Assert.Equal(4.0, Cell(fm, 8, 4))
        Assert.Equal(9, XLIdx(2).ctrl(8))
        Ui.AnswerFile(f)
        AnswerCsv(Sub(c) c.Close())                  ' closed with its X
        fm.paku_spa.PerformClick()
        Ui.Pump(100)
        Ui.AnswerFile(f)
        AnswerCsv(Sub(c) c.CancelButton.PerformClick())
        fm.paku_spa.PerformClick()
        Ui.Pump(100)
        ' The count is still 2, so neither closing the dialog with its X nor Cancel added a sheet.
        Assert.Equal(2, fm.xlapp.Sheets.Count)
    End Sub

    <Fact>
    Public Sub SimaImport_MakesADataSheetAndAnEmptyFileIsRefused()
        Dim f = Tmp("in.sim"), e = Tmp("empty.sim")
        ' Each A01 line carries a number, a name and three numbers; P1 goes to row 7 and P2 to row
        ' 8, with P1's second number 200.25 in column C. The empty file has the same first and
        ' last lines but no A01 line.
        File.WriteAllLines(f, {"G00,3.04,x,", "A00,", "A01,1,P1,100.5,200.25,3,", "A01,2,P2,101,201,4,", "A99,"})
        File.WriteAllLines(e, {"G00,3.04,x,", "A99,"})
        Dim fm = Ui.StartMain()
        Ui.NewBook(fm)
        Ui.AnswerFile(f)
        fm.xl_sima_In.PerformClick()
        Ui.Pump(100)
        Assert.Equal(2, fm.xlapp.Sheets.Count)
        Assert.Equal("P2", Cell(fm, 8, 1))
        Assert.Equal(200.25, Cell(fm, 7, 3))
        Assert.Equal(SheetType.ZData, CType(XLIdx(2).ctrl(1), SheetType))
        Assert.Equal(9, XLIdx(2).ctrl(8))
        Ui.AnswerFile(e)
        fm.xl_sima_In.PerformClick()
        Ui.Pump(100)
        Assert.Equal("有効な入力ﾃﾞｰﾀではありません。", fm.Lb_Msg.Text)
    End Sub

    <Fact>
    Public Sub SimaExport_WritesTheSheetOrTheSelectedRows()
        Dim f = Tmp("out.sim"), g = Tmp("range.sim")
        ' The fixed temp names may hold a previous run's output; deleting first means the lines
        ' read below come from this run.
        File.Delete(f) : File.Delete(g)
        Dim fm = BookWith({"A", 1, 2, 3}, {"B", 4, 5, 6}, {"C", 7, 8, 9})
        Ui.AnswerFile(f)
        fm.xl_sima_Out.PerformClick()
        Ui.Pump(100)
        Dim l = File.ReadAllLines(f)
        ' One G00, Z00 and A00 line, one A01 line per data row, then A99: three rows give seven
        ' lines.
        Assert.Equal({"G00", "Z00", "A00", "A01", "A01", "A01", "A99"}, l.Select(Function(x) x.Split(","c)(0)).ToArray())
        ' l(3) is the first A01 line; it ends with the name, x, y and z and a trailing comma.
        Assert.EndsWith(",A,1,2,3,", l(3))
        Assert.EndsWith(",C,7,8,9,", l(5))
        Assert.Equal("ﾃﾞｰﾀを出力しました。", fm.Lb_Msg.Text)
        ' Only row 8, point B, is selected, so the range export writes the same four fixed lines
        ' around a single A01 line: five in all.
        CType(fm.xlapp.ActiveSheet, Excel.Worksheet).Range("A8:D8").Select()
        Ui.AnswerFile(g)
        fm.xl_sima_rangeOut.PerformClick()
        Ui.Pump(100)
        l = File.ReadAllLines(g)
        Assert.Equal(5, l.Length)
        Assert.EndsWith(",B,4,5,6,", l(3))
    End Sub

    <Fact>
    Public Sub SimaExport_SheetWithoutPointsGivesItsMessage()
        Dim fm = Ui.StartMain()
        Ui.NewBook(fm)
        ' A new book has the header but no point rows, so the export stops with its message.
        fm.xl_sima_Out.PerformClick()
        Ui.Pump()
        Assert.Equal("有効なﾃﾞｰﾀがありません。", fm.Lb_Msg.Text)
    End Sub

    <Fact>
    Public Sub WriteFunctions_WriteTheirBlockAtTheActiveCell()
        Dim fm = Ui.StartMain()
        Dim sh = Ui.NewBook(fm)
        ' Each write item puts its block with the top left at the selected cell: from B10 the
        ' headings run from column B to the area in G.
        sh.Range("B10").Select()
        fm.xl_add_k_Hlon.PerformClick()
        Ui.Pump()
        Assert.Equal("測点", sh.Cells(10, 2).Value)
        Assert.Equal("面積", sh.Cells(10, 7).Value)
        ' headings, the first row, then the formula row
        sh.Cells(12, 3).Value = 3 : sh.Cells(12, 4).Value = 4 : sh.Cells(12, 5).Value = 5
        Assert.Equal(6.0, sh.Cells(12, 6).Value)    ' S = (3+4+5)/2
        Assert.Equal(6.0, sh.Cells(12, 7).Value)    ' sqrt(6*3*2*1)
        sh.Range("B20").Select()
        fm.xl_add_k_Ho.PerformClick()
        Ui.Pump()
        Assert.Equal("平均幅員", sh.Cells(20, 5).Value)
        ' Each row's average width uses its own width and the one above it: D21 3 and D22 5 give
        ' E22 4, times the distance 10 in C22.
        sh.Cells(21, 4).Value = 3 : sh.Cells(22, 4).Value = 5 : sh.Cells(22, 3).Value = 10
        Assert.Equal(4.0, sh.Cells(22, 5).Value)    ' (3+5)/2
        Assert.Equal(40.0, sh.Cells(22, 6).Value)   ' 10 * 4
        sh.Range("B30").Select()
        fm.xl_add_k_Block.PerformClick()
        Ui.Pump()
        ' These two blocks are wider: their last headings reach column O from B30 and column T
        ' from B40.
        Assert.Equal("裏込面積", sh.Cells(30, 15).Value)
        sh.Range("B40").Select()
        fm.xl_add_k_Co.PerformClick()
        Ui.Pump()
        Assert.Equal("砕石面積", sh.Cells(40, 20).Value)
        sh.Range("A6").Select()                     ' the header is there
        fm.xl_add_k_Ho.PerformClick()
        Ui.Pump()
        ' A6 holds the data column heads, so the write is refused with this message.
        Assert.Contains("書き込み先のｾﾙにﾃﾞｰﾀがあります。", fm.Lb_Msg.Text)
    End Sub

    <Fact>
    Public Sub CoordinateConversion_WritesTheTransformedSheetAndMarksTheSource()
        ' Source points A (0,0), B (10,0), C (0,5); the second sheet then gets the targets T1
        ' (100,100) and T2 (100,110).
        Dim fm = BookWith({"A", 0, 0, 0}, {"B", 10, 0, 0}, {"C", 0, 5, 0})
        fm.xl_make_sheet.PerformClick()
        Ui.Pump()
        Ui.TypeRows(fm, {"T1", 100, 100, 0}, {"T2", 100, 110, 0})
        ' Sheet 2's index is re-read after typing so the conversion can find T1 and T2; sheet 1 is
        ' activated again as the source.
        XLS_shtidex_read(Nothing, Nothing, fm.xlapp, 2, Operation.CHG)
        CType(fm.xlapp.Sheets(1), Excel.Worksheet).Activate()
        fm.xl_Z_conv.PerformClick()
        Ui.Pump(100)
        Dim z = fm.ZConv
        ' An unknown base name is refused with a message before the real names are entered.
        TypeEnter(z.TB_基点0, "X")
        Assert.Equal("入力された測点は存在しません。OK?", z.Lb_Msg.Text)
        TypeEnter(z.TB_基点0, "A")
        TypeEnter(z.TB_基点1, "B")
        TypeEnter(z.TB_Target0, "T1")
        TypeEnter(z.TB_Target1, "T2")
        ' Lb_Len shows the difference of the two base lengths, AB 10 and T1T2 10, and Lb_Ang the
        ' turn from AB, along x, to T1T2, along y.
        Assert.Equal(0.0, CDbl(z.Lb_Len.Text))      ' 10 and 10 long
        Assert.Equal(90.0, CDbl(z.Lb_Ang.Text))     ' along x, then along y
        z.Bt_変換.PerformClick()
        Ui.Pump(100)
        Dim src As Excel.Worksheet = fm.xlapp.Sheets(1)
        ' The source sheet is marked as set aside, FData in the index, and the result is a third,
        ' active sheet.
        Assert.Contains("退避中", CStr(src.Cells(1, 1).Value))
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        Assert.Equal(3, fm.xlapp.Sheets.Count)
        ' about the mid points (5,0) -> (100,105), turned 90 degrees: C (0,5) -> (-5,5) -> (95,100)
        Assert.Equal("C", sh.Cells(9, 1).Value)
        Assert.Equal(95.0, CDbl(sh.Cells(9, 2).Value), 6)
        Assert.Equal(100.0, CDbl(sh.Cells(9, 3).Value), 6)
        ' B (10,0) lies (5,0) from the mid point; turned 90 degrees that is (0,5), and adding
        ' (100,105) gives (100,110), so row 8 holds y 110.
        Assert.Equal(110.0, CDbl(sh.Cells(8, 3).Value), 6)
        Assert.Equal(SheetType.ZData, CType(XLIdx(sh.Index).ctrl(1), SheetType))
        Assert.Equal(SheetType.FData, CType(XLIdx(1).ctrl(1), SheetType))
        ' the sheet manager brings the marked source sheet back
        fm.xl_Ctrl_sheet.PerformClick()
        Ui.Pump(100)
        Activate(fm.SheetManagerForm)
        Ui.Pump()
        ' The source is sheet 1, so its button is the first; clicking it removes the set-aside
        ' mark.
        fm.SheetManagerForm.RB_Tbl(0).PerformClick()
        Ui.Pump()
        Assert.Equal("CAD作図設定", src.Cells(1, 1).Value)
        Assert.Equal(SheetType.ZData, CType(XLIdx(1).ctrl(1), SheetType))
    End Sub

    <Fact>
    Public Sub PlanToProfile_AllAndSelectedRows()
        ' rows 7, 9, 10 (row 8 left empty): plan distances 5 and 5, heights 10, 12, 11
        Dim fm = BookWith({"A", 0, 0, 10}, {Nothing}, {"B", 3, 4, 12}, {"C", 6, 8, 11})
        ' With 座標系 1, each point's x is the running plan distance and its y the height above the
        ' first point: A to B is sqrt(3²+4²) = 5, B to C another 5, heights 12 − 10 = 2 and 11 −
        ' 10 = 1.
        CadParameters.座標系 = 1
        fm.xl_J_conv.PerformClick()
        Ui.Pump()
        Assert.Equal(2, fm.xlapp.Sheets.Count)
        ' The empty row 8 gives no point, so the three results fill rows 7 to 9 of the new, active
        ' second sheet, each name ending in "_J".
        Assert.Equal({"A_J", "B_J", "C_J"}, {Cell(fm, 7, 1), Cell(fm, 8, 1), Cell(fm, 9, 1)})
        Assert.Equal({0.0, 5.0, 10.0}, {Cell(fm, 7, 2), Cell(fm, 8, 2), Cell(fm, 9, 2)})
        Assert.Equal({0.0, 2.0, 1.0}, {Cell(fm, 7, 3), Cell(fm, 8, 3), Cell(fm, 9, 3)})
        Assert.Equal(SheetType.ZData, CType(XLIdx(2).ctrl(1), SheetType))
        CType(fm.xlapp.Sheets(1), Excel.Worksheet).Activate()
        ' Only B and C are selected, so the third sheet starts at B: distance 5, height 11 − 12 =
        ' −1; with 座標系 2 the distance goes to column C and the height to column B, and row 9 stays
        ' empty.
        CType(fm.xlapp.ActiveSheet, Excel.Worksheet).Range("A9:A10").Select()
        CadParameters.座標系 = 2                    ' survey system: x and y swapped
        fm.xl_J_conv_Range.PerformClick()
        Ui.Pump()
        Assert.Equal(3, fm.xlapp.Sheets.Count)
        Assert.Equal({"B_J", "C_J", Nothing}, {Cell(fm, 7, 1), Cell(fm, 8, 1), Cell(fm, 9, 1)})
        Assert.Equal({0.0, -1.0}, {Cell(fm, 7, 2), Cell(fm, 8, 2)})
        Assert.Equal({0.0, 5.0}, {Cell(fm, 7, 3), Cell(fm, 8, 3)})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Cleanup()
    End Sub
End Class
