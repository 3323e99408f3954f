' CAD操作 menu jobs: open a drawing, draw the data sheet or its selected rows, coordinate
' capture, slope-distance label and continuous line, run from fm_main's menu as a user runs them.
Imports System.IO
Imports zwDrawCAD

''' <summary>
''' xUnit makes a new instance of this class for each test and calls Dispose after it, so every test
''' starts from a fresh main form and from the shared pickup flags reset below.
''' </summary>
Public Class CadMenuTests
    Implements IDisposable

    ''' <summary>Every text of the drawing as "text@x,y".</summary>
    Private Shared Function Texts(doc As Document) As String()
        ' Texts are listed in drawing order at any depth, with coordinates rounded to six places
        ' so that points found through turning and scaling compare as exact strings.
        Return doc.AllOf(ZwClassType.ZwClassType_Text).Select(Function(p) $"{p.Text}@{Math.Round(p.X1, 6)},{Math.Round(p.Y1, 6)}").ToArray()
    End Function

    Private Shared Function Lines(doc As Document) As String()
        ' Lines are listed at any depth, so segments the program packs into groups still show; the
        ' coordinates are printed unrounded, so expected values must match exactly.
        Return doc.AllOf(ZwClassType.ZwClassType_Line).Select(Function(p) $"{p.X1},{p.Y1}-{p.X2},{p.Y2}").ToArray()
    End Function

    Private Shared Function Marks(doc As Document) As String()
        ' Only a mark's position is compared, not its mark number.
        Return doc.AllOf(ZwClassType.ZwClassType_Mark).Select(Function(p) $"{p.X1},{p.Y1}").ToArray()
    End Function

    Private Shared Function Cad() As zwDrawCAD.Application
        ' Current is set by the first New Tool and cleared by UserQuit, so this returns Nothing
        ' until the program has made its tool.
        Return zwDrawCAD.Application.Current
    End Function

    Private Shared Function TempFile(name As String) As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "cadmenu_" & name)
        File.WriteAllText(path, "")
        Return path
    End Function

    ''' <summary>A data book with rows typed, settings: lines on/off, z in labels on/off, survey or calc system.</summary>
    Private Shared Function Start(lineOn As Boolean, zOn As Boolean, survey As Boolean, ParamArray rows As Object()()) As fm_main
        ' Rows are typed first, then one item of each menu pair is clicked, so every setting is
        ' set on purpose and none is left as an earlier test set it.
        Dim fm = Ui.StartMain()
        Ui.NewBook(fm)
        Ui.TypeRows(fm, rows)
        If lineOn Then fm.cad_p_lin_ON.PerformClick() Else fm.cad_p_lin_OFF.PerformClick()
        If zOn Then fm.cad_p_sk_ZON.PerformClick() Else fm.cad_p_sk_ZOF.PerformClick()
        If survey Then fm.CadPointSearchItem.PerformClick() Else fm.CadPointCalcItem.PerformClick()
        Return fm
    End Function

    <Fact>
    Public Sub OpenNew_StartsTheCadWithANewDrawingAndSwitchesTheMenu()
        ' Each row is name, x, y, z as typed on the sheet.
        Dim fm = Start(True, False, True, {"P1", 10, 20, 1.5})
        Assert.True(fm.CAD_opn.Enabled)
        Dim doc = Ui.NewDrawing(fm)
        Assert.Single(Cad().Documents)
        ' NewDrawing's result must be the form's own cadDoc and the CAD's only document.
        Assert.Same(doc, fm.cadDoc)
        ' Both are 9 once a drawing is open; the tests below expect cddoc to be -9 when a drawing
        ' is refused or closed.
        Assert.Equal(9, runapp.cdapp)
        Assert.Equal(9, runapp.cddoc)
        Assert.False(fm.CAD_opn.Enabled)
        Assert.True(fm.CAD_sz_get.Enabled)
        Assert.True(fm.CadDrawMarkItem.Enabled)
        ' The new drawing is empty, so every primitive that later tests count comes from the
        ' program.
        Assert.Empty(doc.Items)
    End Sub

    <Fact>
    Public Sub OpenOld_OpensTheChosenFile_AgainReusesIt_AnotherIsRefused()
        Dim a = TempFile("a.zrd"), b = TempFile("b.zsd")
        Dim fm = Start(True, False, True, {"P1", 10, 20, 1.5})
        Ui.AnswerFile(a)
        fm.CAD_opn_old.PerformClick()
        Ui.Pump(200)
        Dim doc = Cad().ActiveDocument
        ' FullName holds exactly the path the program handed to open, which shows the answered
        ' file was the one opened.
        Assert.Equal(a, doc.FullName)
        Assert.Equal(9, runapp.cddoc)
        Assert.False(fm.CAD_opn.Enabled)
        ' The program is started again while the CAD keeps the drawing open.
        fm.xlapp = Nothing : fm.cadapp = Nothing : fm.cadDoc = Nothing : fm.Dispose()
        fm = Start(True, False, True, {"P1", 10, 20, 1.5})
        Ui.AnswerFile(b)
        fm.CAD_opn_old.PerformClick()
        Ui.Pump(200)
        ' Asking for a different file while a drawing is open is refused, and cddoc drops to -9.
        Assert.StartsWith("現在編集中の図面があります。", fm.Lb_Msg.Text)
        Assert.Equal(-9, runapp.cddoc)
        Ui.AnswerFile(a)
        fm.CAD_opn_old.PerformClick()
        Ui.Pump(200)
        ' Asking for the open file again reuses that document instead of opening a second one.
        Assert.Equal("現在編集中の図面により、作業を継続します。OK?", fm.Lb_Msg.Text)
        Assert.Same(doc, fm.cadDoc)
        Assert.Equal(9, runapp.cddoc)
        Assert.Single(Cad().Documents)
    End Sub

    <Fact>
    Public Sub DrawNew_SurveySystem_LabelsWithZ_MarksAndLinesBetweenRows()
        Dim fm = Start(True, True, True, {"P1", 10, 20, 1.5}, {"P2", 30, 40, 2.5}, {"P3", 50, 20, 3.5})
        fm.cad_dra_new.PerformClick()
        Ui.Pump(200)
        Dim doc = Cad().ActiveDocument
        ' Survey system: drawing x = sheet y, drawing y = sheet x, times 単位 1000 (P1: y 20 → 20000).
        Assert.Equal({"P1 : 1.5@20000,10000", "P2 : 2.5@40000,30000", "P3 : 3.5@20000,50000"}, Texts(doc))
        Assert.Equal({"20000,10000", "40000,30000", "20000,50000"}, Marks(doc))
        ' With lines on, each row is joined to the next, so three rows give two lines.
        Assert.Equal({"20000,10000-40000,30000", "40000,30000-20000,50000"}, Lines(doc))
        Assert.Equal(9, runapp.cddoc)
    End Sub

    <Fact>
    Public Sub DrawNew_LocalPlane_MovesTurnsAndScalesAroundItsBaseStation()
        Dim fm = Start(False, False, True, {"P1", 10, 20, 1.5}, {"P2", 30, 20, 2.5})
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        For Each c In {(1, CObj("P1")), (2, CObj(100)), (3, CObj(200)), (4, CObj(90)), (5, CObj(2))}
            sh.Cells(4, c.Item1).Value = c.Item2       ' row 4: base station, CAD x, y, angle, scale
        Next
        Ui.Pump()
        ' Here lines and z are off, so only the names are drawn.
        fm.cad_dra_new.PerformClick()
        Ui.Pump(200)
        ' Survey system: P1 → (20, 10), P2 → (20, 30); P2 - P1 = (0, 20) turned 90° left = (-20, 0), times 2
        ' = (-40, 0); P1 lands on the CAD point (100, 200), P2 on (60, 200); times 単位 1000.
        Assert.Equal({"P1@100000,200000", "P2@60000,200000"}, Texts(Cad().ActiveDocument))
    End Sub

    <Fact>
    Public Sub DrawOld_CalcSystem_NamesOnly_NoLines_IntoTheChosenFile()
        Dim a = TempFile("old.zfd")
        Dim fm = Start(False, False, False, {"P1", 10, 20, 1.5}, {"P2", 30, 40, 2.5})
        Ui.AnswerFile(a)
        fm.cad_dra_old.PerformClick()
        Ui.Pump(200)
        Dim doc = Cad().ActiveDocument
        Assert.Equal(a, doc.FullName)
        ' Calc system: x and y as on the sheet, times 1000.
        Assert.Equal({"P1@10000,20000", "P2@30000,40000"}, Texts(doc))
        Assert.Equal({"10000,20000", "30000,40000"}, Marks(doc))
        ' Lines are off, so no line is drawn even though there are two rows.
        Assert.Empty(Lines(doc))
    End Sub

    <Fact>
    Public Sub DrawMarks_DrawsTheSelectedRowsOnly()
        Dim fm = Start(True, False, True, {"P1", 10, 20, 1.5}, {"P2", 30, 40, 2.5}, {"P3", 50, 20, 3.5})
        Dim doc = Ui.NewDrawing(fm)
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        ' Typed rows start at sheet row 7, so A8:D9 holds P2 and P3; only these two are drawn and
        ' joined, and P1 is left out.
        sh.Range("A8:D9").Select()
        fm.CadDrawMarkItem.PerformClick()
        Ui.Pump(200)
        Assert.Equal({"P2@40000,30000", "P3@20000,50000"}, Texts(doc))
        Assert.Equal({"40000,30000", "20000,50000"}, Marks(doc))
        Assert.Equal({"40000,30000-20000,50000"}, Lines(doc))
    End Sub

    <Fact>
    Public Sub Capture_NewName_WritesARowAndDrawsItsMark()
        Dim fm = Start(True, False, True, {"P1", 10, 20, 1.5}, {"P2", 30, 40, 2.5})
        Dim doc = Ui.NewDrawing(fm)
        fm.CAD_sz_get.PerformClick()
        Ui.Pump()
        ' cad_clip is the capture dialog that the menu item opened; the CAD click reaches it only
        ' through a connected tool.
        Dim f = fm.cad_clip
        Activate(f)
        ' No station at drawing (60000, 50000): survey system, sheet x = 50, y = 60.
        Cad().Click(60000, 50000)
        Ui.Pump()
        ' A point with no station leaves the name empty and 取込み disabled, and shows x and y to
        ' four places.
        Assert.Equal("", f.Cb_求点.Text)
        Assert.Equal("50.0000", f.Lb_To_x.Text)
        Assert.Equal("60.0000", f.Lb_To_y.Text)
        Assert.False(f.Bt_取込み.Enabled)
        TypeEnter(f.Cb_求点, "N1")
        Assert.True(f.Bt_取込み.Enabled)
        f.Bt_取込み.PerformClick()
        Ui.Pump()
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        ' The new row goes below the last one (rows 7, 8 → 9).
        Assert.Equal({"N1", "50", "60", "0"}, {1, 2, 3, 4}.Select(Function(c) CStr(sh.Cells(9, c).Value)).ToArray())
        Assert.Equal(9, XLIdx(sh.Index).ctrl(9))
        Assert.Equal({"N1@60000,50000"}, Texts(doc))
        Assert.Equal({"60000,50000"}, Marks(doc))
        f.Bt_中止.PerformClick()                     ' 中止: the tool lets go, the menu comes back and disposes the dialog
        Assert.True(fm.Visible)
        Activate(fm)
        Assert.Null(fm.cad_clip)
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub Capture_ExistingStation_OverwritesZAfterOk()
        Dim fm = Start(True, False, True, {"P1", 10, 20, 1.5}, {"P2", 30, 40, 2.5})
        Dim doc = Ui.NewDrawing(fm)
        fm.CAD_sz_get.PerformClick()
        Ui.Pump()
        Dim f = fm.cad_clip
        Activate(f)
        Cad().Click(40000, 30000)                   ' P2 (x 30, y 40)
        Ui.Pump()
        ' A click on a station's point brings up that station with its z, so 取込み overwrites it
        ' instead of adding a row.
        Assert.Equal("P2", f.Cb_求点.Text)
        Assert.Equal("2.5000", f.Tb_To_z.Text)
        TypeEnter(f.Tb_To_z, "7.25")
        ' The OK answer is queued before the click that opens the message box.
        Ui.AnswerMsg(DialogResult.OK)
        f.Bt_取込み.PerformClick()
        Ui.Pump()
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        Assert.Contains("ﾃﾞｰﾀを上書き取込みします。", Ui.Messages)
        ' Row 8 is P2: its z is replaced, and no row is added at 9.
        Assert.Equal(7.25, CDbl(sh.Cells(8, 4).Value))
        Assert.Null(sh.Cells(9, 1).Value)
    End Sub

    <Fact>
    Public Sub Capture_DuplicateName_IsRefused()
        Dim fm = Start(True, False, True, {"P1", 10, 20, 1.5})
        Ui.NewDrawing(fm)
        fm.CAD_sz_get.PerformClick()
        Ui.Pump()
        Dim f = fm.cad_clip
        Activate(f)
        Cad().Click(60000, 50000)
        Ui.Pump()
        TypeEnter(f.Cb_求点, "P1")
        ' A name that is already on the sheet is refused as soon as it is entered: the box is
        ' cleared and 取込み stays disabled.
        Assert.Equal("同一測点名は" & vbCrLf & "設定できません。", f.Lb_Msg.Text)
        Assert.Equal("", f.Cb_求点.Text)
        Assert.False(f.Bt_取込み.Enabled)
    End Sub

    <Fact>
    Public Sub Capture_FromRouteCalculation_WritesIPPoints_RefusingDuplicateNamesAndPoints()
        Dim fm = Start(True, False, True, {"P1", 10, 20, 1.5})
        Ui.NewDrawing(fm)
        fm.xl_make_Line_sheet.PerformClick()
        Ui.Pump(100)
        Dim rs As Excel.Worksheet = fm.xlapp.ActiveSheet
        ' Route sheet row 6 holds BP at the origin; IP points picked up in the CAD go to the rows
        ' below it, not to the data sheet.
        rs.Range("A6").Value = "BP" : rs.Range("B6").Value = 0 : rs.Range("C6").Value = 0
        Ui.Pump()
        fm.M_Calc_路線計算.PerformClick()
        Ui.Pump(200)
        fm.RouteCalc.Lb_Msg_Click(Nothing, Nothing)
        fm.RouteCalc.Bt_IPGet.PerformClick()         ' 路線計算 closes and asks for IP points
        Ui.Pump()
        Activate(fm)
        Dim f = fm.cad_clip
        Activate(f)
        Cad().Click(30000, 40000)                   ' survey system: sheet x 40, y 30
        Ui.Pump()
        TypeEnter(f.Cb_求点, "BP")
        ' BP is already on the route sheet, so it cannot be used again as an IP name.
        Assert.Equal("同一IP点名は" & vbCrLf & "設定できません。", f.Lb_Msg.Text)
        TypeEnter(f.Cb_求点, "IP1")
        f.Bt_取込み.PerformClick()
        Ui.Pump()
        ' The IP row gets name, x and y only; with the survey system the drawing's (30000, 40000)
        ' becomes sheet x 40, y 30.
        Assert.Equal({"IP1", "40", "30"}, {1, 2, 3}.Select(Function(c) CStr(rs.Cells(7, c).Value)).ToArray())
        Cad().Click(30000, 40000)                   ' the same point again, under another name
        Ui.Pump()
        TypeEnter(f.Cb_求点, "IP2")
        f.Bt_取込み.PerformClick()
        Ui.Pump()
        ' The same coordinates are refused even under a new name, and row 8 stays empty.
        Assert.Equal("同一IP点は" & vbCrLf & "取り込めません。", f.Lb_Msg.Text)
        Assert.Null(rs.Cells(8, 1).Value)
    End Sub

    <Fact>
    Public Sub SlopeDistance_DrawsTheLabelAlongTheBaseLine_CancelRemovesIt()
        ' P2 at sheet y 3 lies at drawing (3000, 0); the heights are 10 and 14.
        Dim fm = Start(True, False, True, {"P1", 0, 0, 10}, {"P2", 0, 3, 14})
        Dim doc = Ui.NewDrawing(fm)
        fm.CAD_Slen_Draw.PerformClick()
        Ui.Pump()
        Dim f = fm.SLenDra
        Activate(f)
        ' Double clicks choose the base points; a single click then places the label.
        Cad().DoubleClick(0, 0)                     ' base 1: P1
        Ui.Pump()
        Cad().DoubleClick(3000, 0)                  ' base 2: P2 (sheet y 3 → drawing x 3000)
        Ui.Pump()
        Assert.Equal({"P1", "P2"}, {f.Cb_基点１.Text, f.Cb_基点２.Text})
        Cad().Click(1500, 0)                        ' on the base line
        Ui.Pump()
        ' Distance 3, height 14 - 10 = 4: slope distance √(9 + 16) = 5, grade 4 / 3 = 133.3333 %.
        Assert.Equal("3.0000", f.Lbb_距離.Text)
        Assert.Equal("5.0000", f.Lbb_斜距離.Text)
        Assert.Equal("133.3333", f.Lbb_勾配.Text)
        Assert.Equal("基点間を直線として計算しています。", f.CommentLabel.Text)
        Dim t = Assert.Single(doc.AllOf(ZwClassType.ZwClassType_Text))
        Assert.Equal("5.0000@1500,0", $"{t.Text}@{t.X1},{t.Y1}")
        ' On the straight base line the label follows the line, which here is level.
        Assert.Equal(0, t.Angle)
        f.CancelButton.PerformClick()
        Ui.Pump()
        Assert.Empty(doc.AllOf(ZwClassType.ZwClassType_Text))
        ' The label is drawn inside its own group, and cancelling removes that group, so the last
        ' removed item is the text's group, not the text.
        Assert.Same(t.Group, doc.Removed.Last())
        ' Off the line, at drawing (1500, 1000): the circle through (0,0), (1500,1000), (3000,0) has its centre
        ' at (1500, -625), r 1625; the arc spans 2·atan(1500/625) = 134.76° → 3.8220, slope √(3.822² + 4²) = 5.5324,
        ' written level (the arc's tangent at its top).
        Cad().Click(1500, 1000)
        Ui.Pump()
        Assert.Equal("3.8220", f.Lbb_距離.Text)
        Assert.Equal("基点間を単曲線として計算しています。", f.CommentLabel.Text)
        t = Assert.Single(doc.AllOf(ZwClassType.ZwClassType_Text))
        Assert.Equal("5.5324@1500,1000", $"{t.Text}@{t.X1},{t.Y1}")
        ' The angle on the arc is computed, so it is compared to six places.
        Assert.Equal(0, t.Angle, 6)
    End Sub

    <Fact>
    Public Sub SlopeDistance_SameBaseTwice_IsRefused()
        Dim fm = Start(True, False, True, {"P1", 0, 0, 10}, {"P2", 0, 3, 14})
        Ui.NewDrawing(fm)
        fm.CAD_Slen_Draw.PerformClick()
        Ui.Pump()
        Dim f = fm.SLenDra
        Activate(f)
        Cad().DoubleClick(0, 0)
        Ui.Pump()
        Cad().DoubleClick(0, 0)
        Ui.Pump()
        ' A second base at the first base's point is refused, and 基点２ is cleared.
        Assert.Equal("基点１と同一点は選べません。OK?", f.Lb_Msg.Text)
        Assert.Equal("", f.Cb_基点２.Text)
    End Sub

    <Fact>
    Public Sub Dialog_WithTheDrawingClosed_SendsTheUserBackToTheMenu()
        Dim fm = Start(True, False, True, {"P1", 0, 0, 10})
        Dim doc = Ui.NewDrawing(fm)
        fm.CAD_Slen_Draw.PerformClick()
        Ui.Pump()
        Dim f = fm.SLenDra
        Activate(f)
        ' Closing the drawing raises Close; the dialog lets go of the CAD, cddoc becomes -9 and
        ' the menu shows again.
        Assert.True(f.CadConnected)
        doc.UserClose()                             ' the user closes the drawing in the CAD
        Ui.Pump()
        Assert.Equal(-9, runapp.cddoc)
        Activate(f)
        Assert.False(f.CadConnected)
        Assert.True(fm.Visible)
    End Sub

    <Fact>
    Public Sub ContinuousLine_LineThenArc_CancelRemovesTheLastSegment_ConfirmGroupsThem()
        Dim fm = Start(True, False, True, {"P1", 0, 0, 10})
        Dim doc = Ui.NewDrawing(fm)
        fm.CAD_LC_Draw.PerformClick()
        Ui.Pump()
        Dim f = fm.LCDraw
        Activate(f)
        ' The first click starts the line, the second ends the line, and the third ends an arc.
        For Each p In {(0, 0), (10000, 0), (10000, 10000)}
            Cad().Click(p.Item1, p.Item2)
            Ui.Pump()
        Next
        ' 直単 (the default): a line, then an arc leaving it tangentially: centre (10000, 5000), r 5000.
        Assert.Equal({"0,0-10000,0"}, Lines(doc))
        Dim arc = Assert.Single(doc.AllOf(ZwClassType.ZwClassType_Arc))
        Assert.Equal({10000.0, 5000, 5000}, {arc.X1, arc.Y1, arc.Radius})
        Assert.Equal({270.0, 450}, {arc.StartAngle, arc.EndAngle})   ' counter-clockwise from the line's end, bulging east
        ' 連続線_NG removes only the last segment, the arc, and keeps the line.
        f.連続線_NG.PerformClick()
        Ui.Pump()
        Assert.Empty(doc.AllOf(ZwClassType.ZwClassType_Arc))
        Assert.Equal({"0,0-10000,0"}, Lines(doc))
        ' After the arc is taken back, the next point continues from the line's end at (10000, 0).
        Cad().Click(20000, 0)
        Ui.Pump()
        f.Bt_Draw.PerformClick()
        Ui.Pump()
        ' The fourth point continues straight on; 確定 packs both segments into one group.
        Assert.Equal({"0,0-10000,0", "10000,0-20000,0"}, Lines(doc))
        ' A line's top group is its group's own group when the groups are nested, else its group;
        ' one distinct group by reference means 確定 packed both segments together.
        Dim top = doc.AllOf(ZwClassType.ZwClassType_Line).Select(Function(l) If(l.Group.Group, l.Group)).Distinct()
        Assert.Single(top)
        ' After 確定, InpStep is back at 1.
        Assert.Equal(1, f.InpStep)
    End Sub

    <Fact>
    Public Sub ContinuousLine_EndAsksThenRemovesWhatWasNotConfirmed()
        Dim fm = Start(True, False, True, {"P1", 0, 0, 10})
        Dim doc = Ui.NewDrawing(fm)
        fm.CAD_LC_Draw.PerformClick()
        Ui.Pump()
        Dim f = fm.LCDraw
        Activate(f)
        Cad().Click(0, 0) : Ui.Pump()
        Cad().Click(10000, 0) : Ui.Pump()
        Assert.Single(Lines(doc))
        f.Bt_中止.PerformClick()
        Ui.Pump()
        ' 中止 asks first and removes nothing until the user answers.
        Assert.StartsWith("破棄終了します。OK?", f.Lb_Msg.Text)
        Assert.Single(Lines(doc))
        Ui.MouseClick(f.Lb_Msg, MouseButtons.Left)      ' the user confirms by clicking the message
        ' After the answer, the unconfirmed line is removed, the menu comes back and the dialog is
        ' disposed.
        Assert.Empty(Lines(doc))
        Assert.True(fm.Visible)
        Activate(fm)
        Assert.Null(fm.LCDraw)
        Assert.True(f.IsDisposed)
        fm.CAD_LC_Draw.PerformClick()                   ' closing the window with points held ends the same way
        Ui.Pump()
        f = fm.LCDraw
        Activate(f)
        Cad().Click(0, 0) : Ui.Pump()
        Cad().Click(10000, 0) : Ui.Pump()
        ' Closing the window with points held asks nothing: the lines are removed and the tool
        ' disconnected right away.
        f.Close()
        Ui.Pump()
        Assert.Empty(Lines(doc))
        Assert.True(fm.Visible)
        Assert.False(CType(fm.cadTool, zwDrawCAD.ToolClass).Connected)
        Activate(fm)
        Assert.Null(fm.LCDraw)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ui.Cleanup runs after every test, whether it passed or failed.
        Ui.Cleanup()
        LineIPGetFlg = 処理種別.処理無              ' as a new program run starts (a pickup may be left open)
        IPGetLineShtId = -9 : IPGetSftId = -9
    End Sub
End Class
