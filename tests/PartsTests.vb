' Parts menu (部品表) jobs: parts sheet, place, pick, delete, text output/pickup, number count, table.
Public Class PartsTests
    Implements IDisposable

    <Fact>
    Public Sub ShowSheet_MakesThePartsSheetAtTheEndWithItsHeader()
        Dim fm = Ui.StartMain()
        Ui.NewBook(fm)
        Ui.NewDrawing(fm)
        fm.PartsShowSheetItem.PerformClick()
        Ui.Pump(100)
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        Assert.Equal("ｶﾞﾌﾞ部品表", sh.Name)
        Assert.Equal(fm.xlapp.Sheets.Count, sh.Index)
        Assert.Equal("数量", sh.Cells(1, 4).Value)
        Assert.Equal(Excel.XlHAlign.xlHAlignLeft, sh.Cells(2, 1).HorizontalAlignment)
        Assert.Equal(Excel.XlHAlign.xlHAlignCenter, sh.Cells(2, 4).HorizontalAlignment)
        Assert.Equal("ｶﾞﾌﾞ部品表", 初期設定.XLIdx(sh.Index).SheetName)
        Assert.Empty(Ui.Messages)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Cleanup()
    End Sub
End Class
