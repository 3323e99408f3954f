' File menu (ファイル) and Settings menu (設定) jobs, run from fm_main as the user runs them.
Imports System.IO
Imports ClosedXML.Excel

Public Class FileMenuTests
    Implements IDisposable

    Private Function Tmp(name As String) As String
        Return Path.Combine(Path.GetTempPath(), "ixlevan_file_" & name)
    End Function

    Private Function Cell(fm As fm_main, r As Integer, c As Integer) As Object
        Return CType(fm.xlapp.ActiveSheet, Excel.Worksheet).Cells(r, c).Value
    End Function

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
        Assert.Equal(1, XLIdx(0).ctrl(0))
        Assert.Equal(SheetType.ZData, CType(XLIdx(1).ctrl(1), SheetType))
        Assert.False(fm.xl_get_new.Enabled)
        Assert.True(fm.xl_make_sheet.Enabled)
    End Sub

    <Fact>
    Public Sub OpenDataFile_IndexesEverySheetAndConvertsTheOldLayout()
        Dim f = Tmp("open.xlsx")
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
        Assert.Equal("B", o2.Cells(7, 1).Value)
        Assert.Equal(30.0, o2.Cells(7, 4).Value)
        Assert.Equal("B", o2.Cells(4, 1).Value)               ' the CAD point of column P
        Assert.Equal(100.0, o2.Cells(4, 2).Value)
        Assert.Equal(SheetType.ZData, CType(XLIdx(2).ctrl(1), SheetType))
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
        Assert.Equal(SheetType.RData, CType(XLIdx(sh.Index).ctrl(1), SheetType))
        Assert.Equal(2, XLIdx(0).ctrl(0))
    End Sub

    <Fact>
    Public Sub Settings_SetCadParametersAndChecks()
        Dim fm = Ui.StartMain()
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
        fm.DspAngle45Item.PerformClick()
        Assert.Equal(45, CadParameters.文字角)
        fm.DspAngle90Item.PerformClick()
        Assert.Equal(90, CadParameters.文字角)
        Assert.False(fm.DspAngle45Item.Checked)
        fm.DspAngle0Item.PerformClick()
        Assert.Equal(0, CadParameters.文字角)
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

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Cleanup()
    End Sub
End Class
