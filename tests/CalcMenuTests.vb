' The 計算 menu's jobs: points computed from stations picked in the drawing (the CAD
' stand-in's user side), written to the data sheet and marked in the drawing.
Imports System.Reflection
Imports zwDrawCAD

Public Class CalcMenuTests
    Implements IDisposable

    ' A data book with the stations typed from row 7, drawn into a new drawing (CAD > new drawing).
    Private Function Begin(ParamArray rows As Object()()) As fm_main
        Return Begin(False, rows)
    End Function
    ' licence: the jobs of the trial/full licence are enabled (the test begins behind the key check).
    Private Function Begin(licence As Boolean, ParamArray rows As Object()()) As fm_main
        Dim fm = Ui.StartMain()
        If licence Then 初期設定.FullFLg = 定数.Temp
        Ui.NewBook(fm)
        fm.CadPointSearchItem.PerformClick()    ' survey coordinates: x north (drawing y), y east (drawing x)
        fm.cad_p_sk_ZOF.PerformClick()          ' stations drawn with their names
        Ui.TypeRows(fm, rows)
        fm.cad_dra_new.PerformClick()
        Ui.Pump(100)
        Return fm
    End Function

    Private ReadOnly Property Doc As Document
        Get
            Return Application.Current.ActiveDocument
        End Get
    End Property

    ' Where the drawing shows a sheet point: the label drawn for the station, or sheet (x, y) itself
    ' (survey coordinates swap x and y in the drawing, scaled by the drawing unit).
    Private Function At(name As String) As Double()
        Dim t = Doc.AllOf(ZwClassType.ZwClassType_Text).First(Function(p) p.Text = name OrElse p.Text.StartsWith(name & " "))
        Return {t.X1, t.Y1}
    End Function
    Private Function At(x As Double, y As Double) As Double()
        Return {y * 初期設定.CadParameters.単位, x * 初期設定.CadParameters.単位}
    End Function

    ' The user brings the form to the front (no window manager raises Activated here).
    Private Sub DoubleClick(p As Double())
        Application.Current.DoubleClick(p(0), p(1))
        Ui.Pump()
    End Sub
    Private Sub Click(p As Double())
        Application.Current.Click(p(0), p(1))
        Ui.Pump()
    End Sub

    ' The row of the sheet: name, x, y, z.
    Private Function Row(fm As fm_main, r As Integer) As Object()
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        Return {sh.Cells(r, 1).Value, CDbl(sh.Cells(r, 2).Value), CDbl(sh.Cells(r, 3).Value), CDbl(sh.Cells(r, 4).Value)}
    End Function

    Private Sub AssertRow(fm As fm_main, r As Integer, name As String, x As Double, y As Double, z As Double)
        Dim v = Row(fm, r)
        Assert.Equal(name, CStr(v(0)))
        Assert.Equal(x, CDbl(v(1)), 3)
        Assert.Equal(y, CDbl(v(2)), 3)
        Assert.Equal(z, CDbl(v(3)), 3)
    End Sub

    ' The station's mark drawn at sheet (x, y).
    Private Sub AssertMark(x As Double, y As Double)
        Dim p = At(x, y)
        Assert.Contains(Doc.AllOf(ZwClassType.ZwClassType_Mark), Function(m) Math.Abs(m.X1 - p(0)) < 1 AndAlso Math.Abs(m.Y1 - p(1)) < 1)
    End Sub

    <Fact>
    Public Sub FromOnePoint_SlopeGivesZ_NewRowAndMark()
        Dim fm = Begin({"A", 100, 200, 10}, {"B", 130, 240, 12})
        fm.M_Calc_1標高.PerformClick()
        Ui.Pump()
        Dim f = fm.Z1calc
        Activate(f)
        DoubleClick(At("A"))
        Click(At(106, 208))                 ' distance from A: √(6² + 8²) = 10
        Assert.Equal(10, CDbl(f.Tb_距離.Text), 3)
        TypeEnter(f.Cb_求点, "P1")
        TypeEnter(f.Tb_勾配, "5")                ' z = 10 + 5 / 100 × 10 = 10.5
        Assert.Equal(10.5, CDbl(f.ToZTextBox.Text), 3)
        f.Bt_新取込み.PerformClick()
        Ui.Pump()
        AssertRow(fm, 9, "P1", 106, 208, 10.5)
        AssertMark(106, 208)
        Assert.Empty(Ui.Messages)
    End Sub

    <Fact>
    Public Sub FromTwoPoints_StraightLine_ZInterpolatedPlusHeight()
        Dim fm = Begin({"A", 100, 200, 10}, {"B", 130, 240, 12})
        fm.M_Calc_2標高.PerformClick()
        Ui.Pump()
        Dim f = fm.Z2calc
        Activate(f)
        DoubleClick(At("A"))
        DoubleClick(At("B"))
        Click(At(115, 220))                 ' half way: 25 of the 50 from A to B
        TypeEnter(f.Cb_求点, "P2")
        TypeEnter(f.Tb_比高, "0.5")             ' z = 10 + (12 - 10) / 50 × 25 + 0.5 = 11.5
        Assert.Equal(11.5, CDbl(f.Lb_To_z.Text), 3)
        f.Bt_新取込み.PerformClick()
        Ui.Pump()
        AssertRow(fm, 9, "P2", 115, 220, 11.5)
        AssertMark(115, 220)
    End Sub

    <Fact>
    Public Sub FromTwoPoints_SameBaseTwice_IsRefused()
        Dim fm = Begin({"A", 100, 200, 10}, {"B", 130, 240, 12})
        fm.M_Calc_2標高.PerformClick()
        Ui.Pump()
        Dim f = fm.Z2calc
        Activate(f)
        DoubleClick(At("A"))
        DoubleClick(At("A"))
        Assert.Equal("基点１と同一点は選べません。OK?", f.Lb_Msg.Text)
        Assert.Equal("", f.Cb_基点２.Text)
    End Sub

    <Fact>
    Public Sub FromThreePoints_Plane_ZPlusHeight()
        ' The plane z = 10 + 0.1 (x - 100) + 0.05 (y - 200).
        Dim fm = Begin({"A", 100, 200, 10}, {"B", 120, 200, 12}, {"C", 100, 240, 12})
        fm.M_Calc_3標高.PerformClick()
        Ui.Pump()
        Dim f = fm.Z3calc
        Activate(f)
        DoubleClick(At("A"))
        DoubleClick(At("B"))
        DoubleClick(At("C"))
        Click(At(110, 220))
        TypeEnter(f.Cb_求点, "P3")
        TypeEnter(f.Tb_比高, "0.5")             ' z = 10 + 1 + 1 + 0.5 = 12.5
        f.Bt_新取込み.PerformClick()
        Ui.Pump()
        AssertRow(fm, 10, "P3", 110, 220, 12.5)
        AssertMark(110, 220)
    End Sub

    <Fact>
    Public Sub FromThreePoints_CollinearBases_AreRefused()
        Dim fm = Begin({"A", 100, 200, 10}, {"B", 120, 200, 12}, {"D", 140, 200, 14})
        fm.M_Calc_3標高.PerformClick()
        Ui.Pump()
        Dim f = fm.Z3calc
        Activate(f)
        DoubleClick(At("A"))
        DoubleClick(At("B"))
        DoubleClick(At("D"))
        Assert.Equal("同一直線上の点は選べません。OK?", f.Lb_Msg.Text)
    End Sub

    <Fact>
    Public Sub FromOnePointAndDirection_RunFromSlopeAndHeight()
        Dim fm = Begin({"A", 100, 200, 10}, {"B", 130, 240, 12})
        fm.M_Calc_1座標.PerformClick()
        Ui.Pump()
        Dim f = fm.OnePointDirectionForm
        Activate(f)
        DoubleClick(At("A"))
        TypeEnter(f.Tb_勾配, "15")
        TypeEnter(f.Tb_比高, "2")               ' slope distance 2 × √(1 + 1.5²)
        Assert.Equal(2 * Math.Sqrt(1 + 1.5 ^ 2), CDbl(f.Tb_斜距離.Text), 3)
        Click(At(106, 208))                 ' direction (0.6, 0.8) from A; run = 15 / 10 × 2 = 3, z = 10 + 2
        TypeEnter(f.Cb_求点, "P5")
        f.Bt_新取込み.PerformClick()
        Ui.Pump()
        AssertRow(fm, 9, "P5", 101.8, 202.4, 12)
        AssertMark(101.8, 202.4)
    End Sub

    <Fact>
    Public Sub NewPointFromKnownPoints_DistanceOnTheStraight_AlignmentDrawn()
        Dim fm = Begin({"A", 100, 200, 10}, {"B", 130, 240, 12})
        fm.M_Calc_新点.PerformClick()
        Ui.Pump()
        Dim f = fm.KnownPointForm
        Activate(f)
        DoubleClick(At("A"))
        DoubleClick(At("B"))
        Dim a = At(100, 200), b = At(130, 240)
        Assert.Contains(Doc.AllOf(ZwClassType.ZwClassType_Line), Function(l) Math.Abs(l.X1 - a(0)) < 1 AndAlso Math.Abs(l.Y1 - a(1)) < 1 AndAlso Math.Abs(l.X2 - b(0)) < 1 AndAlso Math.Abs(l.Y2 - b(1)) < 1)
        TypeEnter(f.Tb_距離, "10")               ' from B on along A→B (0.6, 0.8): (136, 248); grade 2 / 50: z = 12 + 0.04 × 10
        TypeEnter(f.Cb_求点, "P6")
        f.Bt_新取込み.PerformClick()
        Ui.Pump()
        AssertRow(fm, 9, "P6", 136, 248, 12.4)
        AssertMark(136, 248)
    End Sub

    <Fact>
    Public Sub HeronTyped_TwoClicksAndTwoSides_TriangleAreaToNewSheet()
        Dim fm = Begin({"A", 100, 200, 10}, {"B", 130, 240, 12})
        fm.M_Calc_He_New.PerformClick()
        Ui.Pump()
        Dim f = fm.HeronNewPointForm
        Activate(f)
        Click(At(100, 200))
        TypeEnter(f.Tb_辺長0, "30")
        Click(At(130, 240))
        TypeEnter(f.Tb_辺長1, "40")              ' P0 P1 is 50: a right angle at P2, area 30 × 40 / 2 = 600
        f.CancelButton.PerformClick()         ' the other crossing of the circles: (91.6, 228.8) gives way to (130, 200)
        Ui.Pump()
        f.OkButton.PerformClick()
        Ui.Pump()
        Assert.Equal(1, f.workTable.Rows.Count)
        Assert.Equal(600, CDbl(f.Calc_AllArea.Text), 3)
        Dim p1 = At(130, 240), p2 = At(130, 200)
        Assert.Contains(Doc.AllOf(ZwClassType.ZwClassType_Line), Function(l) Math.Abs(l.X1 - p2(0)) < 1 AndAlso Math.Abs(l.Y1 - p2(1)) < 1 AndAlso Math.Abs(l.X2 - p1(0)) < 1 AndAlso Math.Abs(l.Y2 - p1(1)) < 1)
        f.M_Stn_Bgn.PerformClick()              ' 開始測点 shows the start, 1; Enter on it keeps the number
        TypeEnter(f.Calc_Sten, f.Calc_Sten.Text)
        Assert.Equal("2", f.Calc_Sten.Text)
        f.Menu_Calc_Get.PerformClick()          ' 取込終了: the table goes to a new sheet
        Ui.Pump()
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        Assert.Equal("面積", CStr(sh.Cells(1, 6).Value))
        Assert.Equal(New Double() {1, 50, 40, 30, 60, 600, 1, 2, 3}, Enumerable.Range(1, 9).Select(Function(col) CDbl(sh.Cells(2, col).Value)).ToArray())
    End Sub

    <Fact>
    Public Sub HeronTyped_SecondPointOnTheFirst_IsRefused()
        Dim fm = Begin({"A", 100, 200, 10})
        fm.M_Calc_He_New.PerformClick()
        Ui.Pump()
        Dim f = fm.HeronNewPointForm
        Activate(f)
        Click(At(100, 200))
        TypeEnter(f.Tb_辺長0, "30")
        Click(At(100, 200))
        Assert.Equal("1点目と同じ点は選べません。OK?", f.Lb_Msg.Text)
        Assert.Equal("", f.Lb_P1.Text)
    End Sub

    <Fact>
    Public Sub HeronClicked_ThreeClicksThenAFourthChains_TotalAreaToNewSheet()
        Dim fm = Begin({"A", 100, 200, 10})
        fm.M_Calc_He_NewC.PerformClick()
        Ui.Pump()
        Dim f = fm.HNewCcalc
        Activate(f)
        Click(At(100, 200))
        Click(At(130, 240))
        Click(At(130, 200))                 ' right angle at (130, 200): 40 × 30 / 2 = 600
        f.OkButton.PerformClick()
        Ui.Pump()
        f.Close()                           ' closing asks first and waits; a right click cancels
        Ui.Pump()
        Assert.False(f.IsDisposed)
        Assert.StartsWith("計算ﾃﾞｰﾀを破棄終了します。OK?", f.Lb_Msg.Text)
        Ui.MouseClick(f.Lb_Msg, MouseButtons.Right)
        Click(At(100, 240))                 ' the next triangle on an edge of the first: 30 × 40 / 2 = 600 again
        f.OkButton.PerformClick()
        Ui.Pump()
        Assert.Equal(2, f.workTable.Rows.Count)
        Assert.Equal(1200, CDbl(f.Calc_AllArea.Text), 3)
        ' drawn: the first triangle's 3 sides and the second's 2 new ones, the triangles' numbers
        Assert.Equal(5, Doc.AllOf(ZwClassType.ZwClassType_Line).Count)
        Assert.Equal({"1", "2"}, Doc.AllOf(ZwClassType.ZwClassType_Balloon).Select(Function(b) b.Text).ToArray())
        ' 開始測点 shows the start; Enter on it as shown keeps the numbers, a new start renumbers them
        f.M_Stn_Bgn.PerformClick()
        TypeEnter(f.Calc_Sten, f.Calc_Sten.Text)
        Assert.Equal({"1", "2"}, Doc.AllOf(ZwClassType.ZwClassType_Balloon).Select(Function(b) b.Text).ToArray())
        Assert.Equal("3", f.Calc_Sten.Text)
        f.M_Stn_Bgn.PerformClick()
        TypeEnter(f.Calc_Sten, "11")
        Assert.Equal({"11", "12"}, Doc.AllOf(ZwClassType.ZwClassType_Balloon).Select(Function(b) b.Text).ToArray())
        Assert.Equal("13", f.Calc_Sten.Text)
        f.Menu_Calc_Get.PerformClick()
        Ui.Pump()
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        Assert.Equal(600, CDbl(sh.Cells(2, 6).Value), 3)
        Assert.Equal(600, CDbl(sh.Cells(3, 6).Value), 3)
    End Sub

    <Fact>
    Public Sub FromThreePointsVerticalCurve_EvenGrade_ZPlusHeight()
        ' The three bases on one line, on one grade of 2 in 50: the profile through them is that grade.
        Dim fm = Begin(True, {"A", 100, 200, 10}, {"B", 130, 240, 12}, {"C", 160, 280, 14})
        Assert.True(fm.M_Calc_3Ver.Enabled)
        fm.M_Calc_3Ver.PerformClick()
        Ui.Pump()
        Dim f = fm.Z3calcVer
        Activate(f)
        DoubleClick(At("A"))
        DoubleClick(At("B"))
        DoubleClick(At("C"))
        Dim lines = Doc.AllOf(ZwClassType.ZwClassType_Line).Count
        Click(At(115, 220))                 ' 25 from A: z = 10 + 2 / 50 × 25 = 11
        Assert.True(Doc.AllOf(ZwClassType.ZwClassType_Line).Count > lines)     ' the helper line
        TypeEnter(f.Cb_求点, "P4")
        TypeEnter(f.Tb_比高, "0.5")
        f.Bt_新取込み.PerformClick()
        Ui.Pump()
        AssertRow(fm, 10, "P4", 115, 220, 11.5)
        AssertMark(115, 220)
    End Sub

    <Fact>
    Public Sub FromCrossSection_TwoSectionPointsNamed_TargetOnTheSection()
        ' The section from L to R drawn at 1 : 1 in millimetres, across by height: L at (0, 10000),
        ' R 20 m across and 2 m up at (20000, 12000), as long as L R in space: √(20² + 2²).
        Dim fm = Begin(True, {"L", 100, 200, 10}, {"R", 100, 220, 12})
        Assert.True(fm.M_Calc_D座標.Enabled)
        fm.M_Calc_D座標.PerformClick()
        Ui.Pump()
        Dim f = fm.CrossSectionCalcForm
        Activate(f)
        DoubleClick({0, 10000})
        TypeEnter(f.Cb_基点１, "L")
        DoubleClick({20000, 12000})
        TypeEnter(f.Cb_基点２, "R")
        Assert.False(f.Lb_Msg.Visible)
        Click({5000, 13000})                ' 5 m across from L towards R, 3 m above L: (100, 205), z 13
        TypeEnter(f.Cb_求点, "P10")
        f.Bt_新取込み.PerformClick()
        Ui.Pump()
        AssertRow(fm, 9, "P10", 100, 205, 13)
        Dim t = Doc.AllOf(ZwClassType.ZwClassType_Text).Last()
        Assert.Equal({"P10", "5000", "13000"}, {t.Text, CStr(t.X1), CStr(t.Y1)})
        Assert.Contains(t.Group.Items, Function(m) m.ClassType = ZwClassType.ZwClassType_Mark AndAlso m.X1 = 5000 AndAlso m.Y1 = 13000)
    End Sub

    <Fact>
    Public Sub HeronFromKnownPoints_TwoTriangles_LayoutDrawn_RowDeleted()
        ' one height, so the areas are the same with or without z
        Dim fm = Begin(True, {"A", 100, 200, 10}, {"B", 130, 240, 10}, {"C", 130, 200, 10}, {"D", 100, 240, 10})
        Assert.True(fm.M_Calc_He.Enabled)
        fm.M_Calc_He.PerformClick()
        Ui.Pump()
        Dim f = fm.HeronForm
        Activate(f)
        Click(At("A"))
        Click(At("B"))
        Click(At("C"))                      ' right angle at C: 40 × 30 / 2 = 600
        f.OkButton.PerformClick()
        Ui.Pump()
        Click(At("D"))                      ' the next triangle on an edge of the first: 600 again
        f.OkButton.PerformClick()
        Ui.Pump()
        Assert.Equal(2, f.workTable.Rows.Count)
        Assert.Equal(1200, CDbl(f.Calc_AllArea.Text), 3)
        Dim lines = Doc.AllOf(ZwClassType.ZwClassType_Line).Count
        f.Bt_ten_OUT.PerformClick()             ' 展開図出力 at a clicked point
        Ui.Pump()
        Click(At(0, 0))
        Assert.Equal(lines + 5, Doc.AllOf(ZwClassType.ZwClassType_Line).Count)
        f.M_Sten_Del.PerformClick()             ' the first row (the grid's row 0) is deleted
        Ui.Pump()
        f.H_Row_Ope.Bt_OK.PerformClick()
        Ui.Pump()
        Assert.Equal(1, f.workTable.Rows.Count)
        Assert.Equal(600, CDbl(f.Calc_AllArea.Text), 3)
        f.Menu_Calc_Get.PerformClick()
        Ui.Pump()
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        Assert.Equal({2.0, 600.0}, {CDbl(sh.Cells(2, 1).Value), CDbl(sh.Cells(2, 6).Value)})   ' the second triangle left
    End Sub

    <Fact>
    Public Sub FromOnePoint_EmptyZ_IsRefusedAndPutBack()
        Dim fm = Begin({"A", 100, 200, 10})
        fm.M_Calc_1標高.PerformClick()
        Ui.Pump()
        Dim f = fm.Z1calc
        Activate(f)
        DoubleClick(At("A"))
        Click(At(106, 208))
        TypeEnter(f.Cb_求点, "P1")
        TypeEnter(f.Tb_勾配, "5")
        f.ToZTextBox.Focus()                ' the z it had is kept
        Ui.Pump()
        TypeEnter(f.ToZTextBox, "")
        Assert.Equal("zの入力に誤りがあります。OK?", f.Lb_Msg.Text)
        Assert.Equal(10.5, CDbl(f.ToZTextBox.Text), 3)
    End Sub

    <Fact>
    Public Sub FromOnePoint_OnAStation_OverwritesItsZAfterAsking()
        Dim fm = Begin({"A", 100, 200, 10}, {"B", 130, 240, 12})
        fm.M_Calc_1標高.PerformClick()
        Ui.Pump()
        Dim f = fm.Z1calc
        Activate(f)
        DoubleClick(At("A"))
        Click(At("B"))                      ' 50 from A
        f.Cb_求点.SelectedIndex = 1          ' the user picks B in the list (0 is the bare clicked point)
        Ui.Pump()
        TypeEnter(f.Tb_勾配, "10")               ' z = 10 + 10 / 100 × 50 = 15
        Assert.False(f.Bt_新取込み.Enabled)
        Ui.AnswerMsg(DialogResult.OK)
        f.Bt_上取込み.PerformClick()
        Ui.Pump()
        Assert.Equal({"ﾃﾞｰﾀを上書き取込みします。"}, Ui.Messages)
        AssertRow(fm, 8, "B", 130, 240, 15)
        Assert.Null(CType(fm.xlapp.ActiveSheet, Excel.Worksheet).Cells(9, 1).Value)
    End Sub

    <Fact>
    Public Sub FromTwoPoints_OnTheArc_ZByArcLength()
        ' A and B a quarter circle apart on the circle of radius 50 about (100, 200); the target half way round.
        Dim fm = Begin({"A", 150, 200, 10}, {"B", 100, 250, 12})
        fm.M_Calc_2標高.PerformClick()
        Ui.Pump()
        Dim f = fm.Z2calc
        Activate(f)
        DoubleClick(At("A"))
        DoubleClick(At("B"))
        Dim h = 50 * Math.Sqrt(0.5)
        Click(At(100 + h, 200 + h))
        Assert.False(f.Rb_直線.Checked)
        Assert.Equal(11, CDbl(f.Lb_To_z.Text), 3)       ' half the arc: z = 10 + (12 - 10) / 2
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Cleanup()
    End Sub
End Class
