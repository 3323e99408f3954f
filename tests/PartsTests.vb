' Parts menu (部品表) jobs: the parts sheet, placing, picking and deleting parts, text output and
' pickup, number count and the table of the selected range.
Public Class PartsTests
    Implements IDisposable

    <Fact>
    Public Sub ShowSheet_MakesThePartsSheetAtTheEndWithItsHeader()
        Dim fm = Ui.StartMain()
        Ui.NewBook(fm)
        Ui.NewDrawing(fm)
        ' With a book and a drawing open, every item of the Parts menu is enabled.
        Assert.All(fm.Parts.MenuItems.Cast(Of MenuItem), Sub(m) Assert.True(m.Enabled, m.Text))
        fm.PartsShowSheetItem.PerformClick()
        Ui.Pump(100)
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        ' The parts sheet is appended as the last sheet, named, and given the quantity heading in
        ' D1.
        Assert.Equal("ｶﾞﾌﾞ部品表", sh.Name)
        Assert.Equal(fm.xlapp.Sheets.Count, sh.Index)
        Assert.Equal("数量", sh.Cells(1, 4).Value)
        ' the column alignments go to the new sheet, not to the sheet at its first index
        Assert.Equal(Excel.XlHAlign.xlHAlignLeft, sh.Cells(2, 1).HorizontalAlignment)
        Assert.Equal(Excel.XlHAlign.xlHAlignCenter, sh.Cells(2, 4).HorizontalAlignment)
        ' The new sheet is registered in the index under its name.
        Assert.Equal("ｶﾞﾌﾞ部品表", 初期設定.XLIdx(sh.Index).SheetName)
        CType(fm.xlapp.Sheets(1), Excel.Worksheet).Activate()
        fm.PartsShowSheetItem.PerformClick()                ' again: the sheet there is shown
        Ui.Pump(100)
        ' With the sheet already there, a second click only activates it: the active index and the
        ' sheet count both stay at its index.
        Assert.Equal(sh.Index, CType(fm.xlapp.ActiveSheet, Excel.Worksheet).Index)
        Assert.Equal(sh.Index, fm.xlapp.Sheets.Count)
        ' Ui.Messages stays empty, so neither click raised a message.
        Assert.Empty(Ui.Messages)
    End Sub

    <Fact>
    Public Sub Place_DrawsThePartTextAndAddsItsQuantity_UndoTakesBoth()
        Dim fm As fm_main = Nothing
        Dim doc = Start(fm, {"ボルト", "M8", "本", 5}, {"ナット", "M8", "個", 1})
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        ' Row 4 is left blank; 座金 in row 5 still appears in the part list, so the list reads past
        ' a blank row.
        sh.Cells(5, 1).Value = "座金"                       ' after one blank row
        CadParameters.PtSetStd = 110                        ' the settings: unit and spec with the name
        fm.Parts_配置.PerformClick()
        Ui.Pump(200)
        Dim f = fm.PartsSt
        Activate(f)
        Assert.Equal({"ボルト", "ナット", "座金"}, f.Cb_部品名.Items.Cast(Of String))
        ' Index 1 is ナット, the second row; a quantity of 3 is placed at the clicked point (10,20).
        f.Cb_部品名.SelectedIndex = 1
        f.TB_配置数量.Text = "3"
        zwDrawCAD.Application.Current.Click(10, 20)
        Ui.Pump(100)
        Dim t = doc.AllOf(zwDrawCAD.ZwClassType.ZwClassType_Text).Single()
        ' The text joins name, spec, then quantity with unit, and the quantity is added to the
        ' part's row: D3 goes from 1 to 4.
        Assert.Equal("ナット M8 3個", t.Text)
        Assert.Equal({10.0, 20.0}, {t.X1, t.Y1})
        Assert.Equal(4.0, CDbl(sh.Cells(3, 4).Value))      ' 1 + 3
        ' Undo removes the drawn text and subtracts the placed quantity again.
        f.Bt_取り消し.PerformClick()
        Ui.Pump(100)
        Assert.Empty(doc.AllOf(zwDrawCAD.ZwClassType.ZwClassType_Text))
        Assert.Equal(1.0, CDbl(sh.Cells(3, 4).Value))      ' 4 - 3
        Quit(fm, f.Bt_終了)
        ' Quitting clears the form's reference on fm_main.
        Assert.Null(fm.PartsSt)
    End Sub

    <Fact>
    Public Sub Pick_AddsThePickedTextsQuantityToItsRow_TheSameTextTwiceIsRefused()
        Dim fm As fm_main = Nothing
        Dim doc = Start(fm, {"ボルト", "M8", "本", 5}, {"ナット", "M8", "個", 0})
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        ' The grouped text names an existing part, ボルト, with a quantity of 2.
        Dim pos = doc.AddGroupfixedtext(0, "ボルト M8 2本", 0, 0, 0, 0)
        fm.Parts_拾い込み.PerformClick()
        Ui.Pump(200)
        Dim f = fm.PartsGt
        Activate(f)
        zwDrawCAD.Application.Current.Pick(pos)
        Ui.Pump(100)
        ' A pick only asks; nothing is added until the prompt label is clicked.
        Assert.StartsWith("部品を拾い込みます。", f.Lb_Msg2.Text)
        Click(f.Lb_Msg2)
        Assert.Equal(7.0, CDbl(sh.Cells(2, 4).Value))      ' 5 + 2
        zwDrawCAD.Application.Current.Pick(pos)
        Ui.Pump(100)
        ' The same text picked again is refused: the prompt is hidden and D2 stays 7.
        Assert.Equal("拾い込み済みの部品です。OK?", f.Lb_Msg.Text)
        Assert.False(f.Lb_Msg2.Visible)
        Assert.Equal(7.0, CDbl(sh.Cells(2, 4).Value))
        Quit(fm, f.Bt_終了)
        Assert.Null(fm.PartsGt)
    End Sub

    <Fact>
    Public Sub Pick_AnUnknownPartOffersANewRow_RightClickCancels()
        Dim fm As fm_main = Nothing
        Dim doc = Start(fm, {"ボルト", "M8", "本", 5})
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        ' Dimensions are read as well as grouped texts; ワッシャ has no row in the sheet.
        Dim dimension = doc.AddDimension("ワッシャ M10 4枚")
        Dim text = doc.AddGroupfixedtext(0, "ナット M8 6個", 0, 0, 0, 0)
        fm.Parts_拾い込み.PerformClick()
        Ui.Pump(200)
        Dim f = fm.PartsGt
        Activate(f)
        zwDrawCAD.Application.Current.Pick(text)
        Ui.Pump(100)
        ' ナット is not in the sheet either; right-clicking the prompt drops that pick and hides the
        ' prompt.
        Click(f.Lb_Msg2, MouseButtons.Right)
        Assert.False(f.Lb_Msg2.Visible)
        zwDrawCAD.Application.Current.Pick(dimension)
        Ui.Pump(100)
        Assert.StartsWith("新規部品を拾い込みます。", f.Lb_Msg2.Text)
        Click(f.Lb_Msg2)
        ' Confirming writes the new part into the first free row, 3, split into name, spec, unit
        ' and quantity.
        Assert.Equal({"ワッシャ", "M10", "枚", "4"}, {1, 2, 3, 4}.Select(Function(c) CStr(sh.Cells(3, c).Value)))
        Assert.Null(sh.Cells(4, 1).Value)                  ' the cancelled pick wrote nothing
    End Sub

    <Fact>
    Public Sub Delete_RightClickCancels_ThenSubtractsThePickedQuantityAndRemovesTheText_BelowZeroIsRefused()
        Dim fm As fm_main = Nothing
        Dim doc = Start(fm, {"ボルト", "M8", "本", 5}, {"ナット", "M8", "個", 2})
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        Dim bolts = doc.AddGroupfixedtext(0, "ボルト M8 2本", 0, 0, 0, 0)
        Dim nuts = doc.AddGroupfixedtext(0, "ナット M8 3個", 0, 0, 0, 0)
        fm.Parts_削除.PerformClick()
        Ui.Pump(200)
        Dim f = fm.PartsDl
        Activate(f)
        zwDrawCAD.Application.Current.Pick(bolts)
        Ui.Pump(100)
        ' The first pick is cancelled with a right click; the form goes back to its request and
        ' nothing changes.
        Click(f.Lb_Msg2, MouseButtons.Right)
        Assert.Equal("削除する部品をｸﾘｯｸしてください。", f.Lb_Msg3.Text)
        Assert.Equal(5.0, CDbl(sh.Cells(2, 4).Value))      ' cancelled: nothing taken
        Assert.Empty(doc.Removed)
        zwDrawCAD.Application.Current.Pick(bolts)
        Ui.Pump(100)
        Click(f.Lb_Msg2)
        ' Confirmed, the pick subtracts 2 from D2 and removes that text from the drawing.
        Assert.Equal(3.0, CDbl(sh.Cells(2, 4).Value))      ' 5 - 2
        Assert.Equal(bolts, doc.Removed.Single().Position)
        zwDrawCAD.Application.Current.Pick(nuts)
        Ui.Pump(100)
        Click(f.Lb_Msg2)
        Assert.StartsWith("[ ナット ] の数量がﾏｲﾅｽになります。", f.Lb_Msg.Text)
        ' ナット would fall to 2 − 3 = −1, so the deletion is refused and its text stays in the
        ' drawing.
        Assert.Equal(2.0, CDbl(sh.Cells(3, 4).Value))      ' 2 - 3 < 0: left
        Assert.NotNull(doc.Find(nuts))
        Quit(fm, f.Bt_終了)
        Assert.Null(fm.PartsDl)
    End Sub

    <Fact>
    Public Sub TextOutput_WritesTheActiveCellsTextAtEachClickAndMovesDown_CancelTakesTheLast()
        Dim fm As fm_main = Nothing
        Dim doc = Start(fm, {"ボルト", "M8", "本", 5}, {"ナット", "M8", "個", 0})
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        ' A2 is active, and TxOutReadDir 1 moves the active cell down after each write.
        sh.Cells(2, 1).Select()
        CadParameters.TxOutReadDir = 1                      ' the settings: move down
        fm.Parts_TextOut.PerformClick()
        Ui.Pump(200)
        Dim f = fm.TextOt
        Activate(f)
        zwDrawCAD.Application.Current.Click(5, 6)
        Ui.Pump(200)
        zwDrawCAD.Application.Current.Click(7, 8)
        Ui.Pump(200)
        ' Each click writes the active cell's text at the clicked point: A2 at (5,6), A3 at (7,8),
        ' leaving A4 active.
        Assert.Equal({"ボルト@5,6", "ナット@7,8"}, doc.AllOf(zwDrawCAD.ZwClassType.ZwClassType_Text).Select(Function(p) p.Text & "@" & p.X1 & "," & p.Y1))
        Assert.Equal("$A$4", fm.xlapp.ActiveCell.Address)   ' A2 down twice
        ' An entry that is not an angle is replaced by the value set in CadParameters.
        Ui.TypeEnter(f.TB_ang, "x")                         ' not an angle: the set one comes back
        Assert.Equal(CStr(CadParameters.TxOutTexAng), f.TB_ang.Text)
        f.Bt_Cancel.PerformClick()
        Ui.Pump(100)
        ' Cancel removes only the last text, and the counter drops from 2 to 1.
        Assert.Equal({"ボルト"}, doc.AllOf(zwDrawCAD.ZwClassType.ZwClassType_Text).Select(Function(p) p.Text))
        Assert.Equal("1", f.Lb_No.Text)
        Quit(fm, f.Bt_終了)
        Assert.Null(fm.TextOt)
    End Sub

    <Fact>
    Public Sub TextPickup_SplitsPickedTextsIntoFreeRowsFromTheActiveCell_CancelClearsTheLast_DataSheetRefused()
        Dim fm As fm_main = Nothing
        Dim doc = Start(fm)
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        Dim text = doc.AddGroupfixedtext(0, "L=120 mm", 0, 0, 0, 0)
        Dim dimension = doc.AddDimension("W=3.5")
        ' F2 is active; each picked text is split into cells across from column F, one row per
        ' pick.
        sh.Cells(2, 6).Select()
        CadParameters.TxGetSpltChar = "_ _　_=_＝_"           ' the settings: split at spaces and "=", rows down, no number split
        CadParameters.TxGetOutDir = 0
        CadParameters.TxGetOutTI = 1
        fm.Parts_TextGet.PerformClick()
        Ui.Pump(200)
        Dim f = fm.TextGt
        Activate(f)
        zwDrawCAD.Application.Current.Pick(text)
        Ui.Pump(100)
        zwDrawCAD.Application.Current.Pick(dimension)
        Ui.Pump(100)
        ' Joins F to H with "|", so an empty cell shows as nothing between bars: "W=3.5" fills
        ' only F and G.
        Dim row = Function(r As Integer) String.Join("|", {6, 7, 8}.Select(Function(c) CStr(sh.Cells(r, c).Value)))
        Assert.Equal({"L|120|mm", "W|3.5|"}, {row(2), row(3)})
        Assert.Equal("2", f.NumberLabel.Text)
        f.Bt_Cancel.PerformClick()
        Ui.Pump(100)
        ' Cancel clears the last row, 3, and keeps row 2.
        Assert.Equal({"L|120|mm", "||"}, {row(2), row(3)})
        Dim data As Excel.Worksheet = fm.xlapp.Sheets(1)
        data.Activate()
        Ui.Pump(100)
        zwDrawCAD.Application.Current.Pick(text)
        Ui.Pump(100)
        ' With the data sheet active the pick is refused and the counter stays at 1.
        Assert.StartsWith("ﾃﾞｰﾀｼｰﾄには拾い込めません！", f.Lb_Msg.Text)
        Assert.Equal("1", f.NumberLabel.Text)
        Quit(fm, f.Bt_終了)
        Assert.Null(fm.TextGt)
    End Sub

    <Fact>
    Public Sub NumberCount_AddsAndSubtractsPickedNumbers_CancelAndClear_TheSameTextTwiceIsRefused()
        Dim fm As fm_main = Nothing
        Dim doc = Start(fm)
        Dim a = doc.AddGroupfixedtext(0, "L=12.5", 0, 0, 0, 0)
        Dim b = doc.AddDimension("3")
        Dim c = doc.AddGroupfixedtext(0, "2", 0, 0, 0, 0)
        fm.PartsValueCountItem.PerformClick()
        Ui.Pump(200)
        Dim f = fm.NoAdd
        Activate(f)
        Dim pick = Sub(pos As Integer)
                       zwDrawCAD.Application.Current.Pick(pos)
                       Ui.Pump(100)
                   End Sub
        pick(a) : pick(b)
        ' Only the number in each text is counted: "L=12.5" gives 12.5 and the dimension "3" gives
        ' 3; the total shows four decimals.
        Assert.Equal({"15.5000", "2"}, {f.Lb_Fm_合計.Text, f.CountLabel.Text})    ' 12.5 + 3
        pick(a)
        ' Picking a counted text again is refused without changing the count; clicking the message
        ' dismisses it.
        Assert.StartsWith("カウント済みです。", f.Lb_Msg.Text)
        Assert.Equal("2", f.CountLabel.Text)
        Click(f.Lb_Msg)
        f.RB_Red.PerformClick()                            ' subtract
        pick(c)
        Assert.Equal({"13.5000", "3"}, {f.Lb_Fm_合計.Text, f.CountLabel.Text})    ' 15.5 - 2
        f.Bt_Cancel.PerformClick()
        ' Cancel undoes the last pick, 13.5 + 2 = 15.5, and Clear then empties both labels.
        Assert.Equal({"15.5000", "2"}, {f.Lb_Fm_合計.Text, f.CountLabel.Text})
        f.Bt_Clear.PerformClick()
        Assert.Equal({"", ""}, {f.Lb_Fm_合計.Text, f.CountLabel.Text})
        Dim digits = XlsSettings.桁数
        ' XlsSettings.桁数 is restored before the assert below, so a failing assert cannot leave it
        ' at 1 for later tests.
        XlsSettings.桁数 = 1                               ' the settings: one decimal shown; the total keeps four
        ' Subtract mode is still chosen, so three picks take 0.42; two cancels give back 0.28,
        ' leaving −0.14, shown with one decimal as −0.1.
        For Each t In {"0.14", "0.14", "0.14"}
            pick(doc.AddGroupfixedtext(0, t, 0, 0, 0, 0))
        Next
        f.Bt_Cancel.PerformClick()
        f.Bt_Cancel.PerformClick()
        XlsSettings.桁数 = digits
        Assert.Equal({"-0.1", "1"}, {f.Lb_Fm_合計.Text, f.CountLabel.Text})    ' -0.14, not -0.3 + 0.14
        Quit(fm, f.Bt_終了)
        Assert.Null(fm.NoAdd)
    End Sub

    <Fact>
    Public Sub Table_DrawsTheSelectedCellsAtTheClickedPoint_MenusComeBack()
        Dim fm As fm_main = Nothing
        Dim doc = Start(fm, {"ボルト", "M8", "本", 5}, {"合計", "", "", 5})
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        ' A3:B3 is merged; row 1 holds the sheet's own headings, rows 2 and 3 the two parts.
        sh.Range("A3:B3").Merge()
        For Each b In {7, 8, 9, 10, 11, 12}                 ' every edge and inside line
            sh.Range("A1:B3").Borders(b).LineStyle = Excel.XlLineStyle.xlContinuous
        Next
        sh.Range("A1:B3").Select()
        fm.Parts_部品作表.PerformClick()
        Ui.Pump(200)
        ' While the job waits for the click, the Parts menu is disabled.
        Assert.False(fm.Parts.Enabled)                      ' the menus wait for the click
        zwDrawCAD.Application.Current.Click(100, 200)
        Ui.Pump(200)
        Dim h = doc.AllOf(zwDrawCAD.ZwClassType.ZwClassType_Line).Where(Function(l) l.Y1 = l.Y2).ToList()
        Dim v = doc.AllOf(zwDrawCAD.ZwClassType.ZwClassType_Line).Where(Function(l) l.X1 = l.X2).ToList()
        Assert.Equal(4, h.Count)                            ' 3 rows: 4 borders across A:B
        Assert.Equal({100.0, 200.0}, {h(0).X1, h(0).Y1})   ' the top left corner at the click
        Assert.Equal(3, v.Count)
        ' The outer lines reach the bottom border h(3); the line between A and B ends at h(2), the
        ' top of the merged row.
        Assert.Equal({h(3).Y1, h(2).Y1, h(3).Y1}, v.Select(Function(l) l.Y2))   ' the line between A and B stops above the merged row 3
        ' Only the selected columns A and B are drawn, row by row, and the merged row gives a
        ' single text.
        Assert.Equal({"項目", "規格", "ボルト", "M8", "合計"}, doc.AllOf(zwDrawCAD.ZwClassType.ZwClassType_Text).Select(Function(t) t.Text))
        Assert.True(fm.Parts.Enabled)
        ' After drawing, the menu is enabled again and the form reference cleared.
        Assert.Null(fm.PartsTMk)
    End Sub

    ''' <summary>Starts the program with a data file, a drawing and the parts sheet holding these rows (name, spec, unit, quantity) from row 2.</summary>
    Private Function Start(ByRef fm As fm_main, ParamArray rows As Object()()) As zwDrawCAD.Document
        ' fm is ByRef so the caller gets the main form, while the drawing document is the return
        ' value.
        fm = Ui.StartMain()
        Ui.NewBook(fm)
        Dim doc = Ui.NewDrawing(fm)
        fm.PartsShowSheetItem.PerformClick()
        Ui.Pump(100)
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        For i = 0 To rows.Length - 1
            For c = 0 To 3
                ' Columns A to D are filled from row 2, under the header row the parts sheet was
                ' given.
                sh.Cells(2 + i, c + 1).Value = rows(i)(c)
            Next
        Next
        Ui.Pump(100)
        Return doc
    End Function

    ''' <summary>The user ends the job with its exit button and is back at the menu, whose form is active again.</summary>
    Private Sub Quit(fm As fm_main, exitButton As Button)
        exitButton.PerformClick()
        Ui.Pump(100)
        Assert.True(fm.Visible)
        Activate(fm)
        ' The drawing tool is disconnected once the job has ended.
        Assert.False(CType(fm.cadTool, zwDrawCAD.ToolClass).Connected)
        Assert.Empty(Ui.Messages)
    End Sub

    ''' <summary>The user clicks a message label (left: confirm; right: cancel).</summary>
    Private Sub Click(l As Control, Optional button As MouseButtons = MouseButtons.Left)
        Ui.MouseClick(l, button)
        Ui.Pump(100)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Cleanup()
    End Sub
End Class
