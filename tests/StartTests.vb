' Start of the program (job 1).
Public Class StartTests
    Implements IDisposable

    <Fact>
    Public Sub Start_ShowsTheMenuWithOnlyTheOpenItemsEnabled()
        Dim fm = Ui.StartMain()
        Dim titles = fm.GMainMenu.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text.Replace(" ", "").Replace("　", "")).ToArray()
        Assert.Contains("ファイル(&F)", titles)
        Assert.Contains("CAD操作", titles)
        Assert.True(fm.xl_get_new.Enabled)
        Assert.True(fm.xl_get_old.Enabled)
        Assert.False(fm.xl_make_sheet.Enabled)
        Assert.False(fm.CAD_sz_get.Enabled)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Cleanup()
    End Sub
End Class
