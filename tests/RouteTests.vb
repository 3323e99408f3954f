' Route calculation (路線計算) from fm_main: an alignment the test writes into a route sheet (a
' straight, a circular curve R 50 at IP1, a clothoid A 40 + curve R 50 at IP2), the stations computed,
' written to a data sheet, saved back to the route sheet and read again; grid operations; the CAD
' outputs, profile output, cross-section output and the work plane.
Imports System.Reflection

Public Class RouteTests
    Implements IDisposable

    ' BP(0,0) → IP1(200,0) turns left 90° (R 50) → IP2(200,200) turns right 90° (A 40, R 50) → EP(400,200).
    ' Elevation 10 at No.0 and 20 at No.10 (5 %); width left 3 (-2 %), right 4 (-3 %) from No.0 to No.10.
    Private Function OpenRoute(fm As fm_main, ParamArray more As String()) As 路線計算
        If fm.xlapp Is Nothing Then Ui.NewBook(fm)
        If 初期設定.FullFLg = 初期設定.定数.Free Then 初期設定.FullFLg = 初期設定.定数.Full   ' behind the licence (Free keeps no elevation rows)
        fm.xl_make_Line_sheet.PerformClick()
        Ui.Pump(100)
        Dim rs As Excel.Worksheet = fm.xlapp.ActiveSheet
        For Each c In {"A6=BP", "B6=0", "C6=0", "A7=IP1", "B7=200", "C7=0", "D7=50", "A8=IP2", "B8=200", "C8=200", "D8=50", "E8=40", "F8=40",
                       "A9=EP", "B9=400", "C9=200", "H6=0", "I6=10", "H7=10", "I7=20",
                       "L6=0", "M6=3", "N6=-2", "O6=4", "P6=-3", "L7=10", "M7=3", "N7=-2", "O7=4", "P7=-3"}.Concat(more)
            rs.Range(c.Split("="c)(0)).Value = c.Split("="c)(1)
        Next
        Ui.Pump(100)
        fm.M_Calc_路線計算.PerformClick()
        Ui.Pump(200)
        Dim rc = fm.RouteCalc
        rc.Lb_Msg_Click(Nothing, Nothing)         ' the user reads the message and clicks it away
        Ui.Pump(50)
        Return rc
    End Function

    Private Sub Calc(rc As 路線計算)
        rc.DataTabControl.SelectedTab = rc.Pg_計算
        Ui.Pump(50)
        rc.Bt_calc.PerformClick()
        Ui.Pump(100)
    End Sub

    ' The program's grids are typed by their base here: the program and the framework both name a
    ' System.Windows.Forms.DataGridView (stubs/Platform).
    Private Function Row(g As MonoForms.DataGridViewCore, sten As String) As Object()
        Return g.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = sten).Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value).ToArray()
    End Function

    Private Function Names(g As MonoForms.DataGridViewCore) As String
        Return String.Join(",", g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)))
    End Function

    Private Sub Near(expected As Double, actual As Object)
        Assert.Equal(expected, CDbl(actual), 3)
    End Sub

    <Fact>
    Public Sub Calc_StationsOnStraightCurveAndClothoid_WrittenToSheet_SavedAndReadBack()
        Dim fm = Ui.StartMain()
        Dim rc = OpenRoute(fm)
        Calc(rc)
        Dim g = rc.DGView_結果
        ' No.1 on the first straight, 20 m from BP; z = 10 + 20 × 5 % = 11; left 3 m at -2 %: y -3, z 11 - 0.06
        Dim p = Row(g, "1") : Near(20, p(1)) : Near(0, p(2)) : Near(11, p(3))
        p = Row(g, "1L3") : Near(20, p(1)) : Near(-3, p(2)) : Near(10.94, p(3))
        ' IP1: TL = 50 tan45° = 50, BC at 150 (No.7+10); No.8 is 10 m into the arc, centre (150,50), θ = 10/50
        p = Row(g, "BCIP1") : Near(150, p(1)) : Near(0, p(2)) : Assert.Equal("7+10", p(4))
        p = Row(g, "8") : Near(150 + 50 * Math.Sin(0.2), p(1)) : Near(50 - 50 * Math.Cos(0.2), p(2))
        ' EC at (200,50) after the arc 50 × π/2 = 78.540: 150 + 78.540 = 228.540 = No.11+8.54
        p = Row(g, "ECIP1") : Near(200, p(1)) : Near(50, p(2)) : Assert.Equal("11+8.54", p(4))
        ' IP2: L = A²/R = 32, τ = L/2R = 0.32; clothoid end X = L(1 - τ²/10 + τ⁴/216) = 31.674, Y = L(τ/3 - τ³/42 + τ⁵/1320) = 3.3885
        ' ΔR = Y - R(1 - cos τ) = 0.8505, Xm = X - R sin τ = 15.945, TL = (R + ΔR) tan45° + Xm = 66.796
        Dim tau = 0.32, X = 32 * (1 - tau ^ 2 / 10 + tau ^ 4 / 216), Y = 32 * (tau / 3 - tau ^ 3 / 42 + tau ^ 5 / 1320)
        Dim TL = (50 + Y - 50 * (1 - Math.Cos(tau))) + (X - 50 * Math.Sin(tau))
        p = Row(g, "KA1IP2") : Near(200, p(1)) : Near(200 - TL, p(2))
        p = Row(g, "KE1IP2") : Near(200 + Y, p(1)) : Near(200 - TL + X, p(2))
        ' No.16 (320 m) is s = 320 - 311.744 = 8.256 m into the clothoid (KA1 at 15+11.744): x = s³/6A², y = s - s⁵/40A⁴
        Dim s = 320 - (15 * 20 + 11.744)
        p = Row(g, "16") : Near(200 + s ^ 3 / (6 * 40 ^ 2), p(1)) : Near(200 - TL + s - s ^ 5 / (40 * 40 ^ 4), p(2))

        ' write to a new data sheet: header, then the stations from row 7, indexed as a data sheet
        rc.DataTabControl.SelectedTab = rc.Pg_結果
        Ui.Pump(50)
        ' the result rows copy to the clipboard through the grid's menu コピー
        Dim one = g.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "1")
        g.ClearSelection() : one.Selected = True
        RightClick(g, 1, one.Index).Items(0).PerformClick()
        Assert.StartsWith(vbTab & "1" & vbTab & "20" & vbTab, Clipboard.GetText())   ' (row header), 測点, x, y …
        rc.Bt_出力.PerformClick()
        Ui.Pump(100)
        Dim os As Excel.Worksheet = fm.xlapp.ActiveSheet
        Assert.Equal("座標値を """ & os.Name & """ に出力しました。", rc.Lb_Msg.Text)
        Assert.Equal("BP", os.Cells(7, 1).Value)
        Assert.Equal("1", CStr(os.Cells(10, 1).Value))
        Near(20, os.Cells(10, 2).Value) : Near(11, os.Cells(10, 4).Value)
        Assert.Equal(1, 初期設定.XLIdx(os.Index).ctrl(1))

        ' exit, keep the route sheet ("使用"), open again: the same alignment, elevation and width
        rc.Lb_Msg_Click(Nothing, Nothing)
        rc.Bt_終了.PerformClick()
        Ui.Pump(50)
        Assert.Equal("路線計算を終了します。", rc.Lb_Msg.Text)
        rc.Bt_EndUsing.PerformClick()
        Ui.Pump(50)
        Activate(fm)
        Dim rs As Excel.Worksheet = fm.xlapp.Sheets(2)
        Assert.Equal("IP2", rs.Range("A8").Value)
        Near(40, rs.Range("F8").Value)
        Assert.Equal("20", CStr(rs.Range("R4").Value))     ' station interval
        fm.M_Calc_路線計算.PerformClick()
        Ui.Pump(200)
        rc = fm.RouteCalc
        rc.Lb_Msg_Click(Nothing, Nothing)
        Ui.Pump(50)
        Assert.Equal("BP,IP1,IP2,EP,", Names(rc.DGView_線形))
        Assert.Equal({"IP2", 200.0, 200.0, 50.0, "40", "40"}, Row(rc.DGView_線形, "IP2").Select(Function(v) If(TypeOf v Is Double, v, CStr(v))))
        Assert.Equal("0,10,", Names(rc.DGView_標高))
        Assert.Equal("0,10,", Names(rc.DGView_幅員))
        Calc(rc)
        p = Row(rc.DGView_結果, "8") : Near(150 + 50 * Math.Sin(0.2), p(1))
    End Sub

    <Fact>
    Public Sub PlanOutput_ByCoordinates_DrawsTheCentreLineWithStationNames()
        Dim fm = Ui.StartMain()
        初期設定.FullFLg = 初期設定.定数.Temp      ' CAD output is behind the licence
        Ui.NewBook(fm)
        Dim doc = Ui.NewDrawing(fm)
        Dim rc = OpenRoute(fm)
        Calc(rc)
        rc.DataTabControl.SelectedTab = rc.Pg_結果
        Ui.Pump(50)
        Assert.True(rc.Gp_CadOut.Enabled)
        rc.Bt_Hｾﾝﾀｰ.PerformClick()                  ' centre line, placed by its coordinates
        Ui.Pump(100)
        ' survey x (north) is the drawing's y, in mm: No.8 (159.933, 0.997) is drawn at (997, 159933)
        Dim texts = doc.AllOf(zwDrawCAD.ZwClassType.ZwClassType_Text)
        Assert.Equal(37, texts.Count)                  ' every centre station of the result
        Dim t8 = texts.First(Function(t) t.Text = "8")
        Assert.Equal((50 - 50 * Math.Cos(0.2)) * 1000, t8.X1, 0)
        Assert.Equal((150 + 50 * Math.Sin(0.2)) * 1000, t8.Y1, 0)
        Dim first = doc.AllOf(zwDrawCAD.ZwClassType.ZwClassType_Line)(0)   ' BP → No.1
        Assert.Equal({0.0, 0.0, 0.0, 20000.0}, {first.X1, first.Y1, Math.Round(first.X2, 6), first.Y2})
        Assert.Equal(36, doc.AllOf(zwDrawCAD.ZwClassType.ZwClassType_Line).Count)
    End Sub

    <Fact>
    Public Sub PlanAndSectionOutput_PlacedByClicksInTheDrawing()
        Dim fm = Ui.StartMain()
        初期設定.FullFLg = 初期設定.定数.Temp
        Ui.NewBook(fm)
        Dim doc = Ui.NewDrawing(fm)
        Dim rc = OpenRoute(fm)
        Calc(rc)
        rc.DataTabControl.SelectedTab = rc.Pg_結果
        Activate(rc)
        Ui.Pump(50)
        rc.Rb_ｸﾘｯｸ位置.Checked = True
        rc.Bt_Hｾﾝﾀｰ.PerformClick()
        Ui.Pump(50)
        Assert.Equal("配置点をクリックして下さい。", rc.Lb_mmsg.Text)
        zwDrawCAD.Application.Current.Click(100000, 100000)
        Ui.Pump(100)
        ' BP goes to the click; No.8 (159.933, 0.997) follows it: (100000 + 997, 100000 + 159933)
        Dim t8 = doc.AllOf(zwDrawCAD.ZwClassType.ZwClassType_Text).First(Function(t) t.Text = "8")
        Assert.Equal({100000 + (50 - 50 * Math.Cos(0.2)) * 1000, 100000 + (150 + 50 * Math.Sin(0.2)) * 1000}, {t8.X1, t8.Y1}, New RoundedComparer())
        Assert.Equal("", rc.Lb_mmsg.Text)

        ' cross-sections from BP on, one a click: the centre at the click, left 3 m at -2 %
        ' (60 mm down) to its left, right 4 m at -3 % (120 mm down) to its right
        Dim n = doc.Items.Count
        rc.Bt_横断出力.PerformClick()
        Ui.Pump(50)
        zwDrawCAD.Application.Current.Click(0, -50000)
        Ui.Pump(100)
        Dim sec = doc.Items.Skip(n).Cast(Of zwDrawCAD.GroupData).SelectMany(Function(gr) gr.Items).ToList()
        Assert.Equal({"BPL3 -3000,-50060", "BP 0,-50000", "BPR4 4000,-50120"}, sec.Where(Function(p) p.ClassType = zwDrawCAD.ZwClassType.ZwClassType_Text).Select(Function(p) $"{p.Text} {p.X1},{p.Y1}"))
        Assert.Equal({"-3000,-50060 0,-50000", "0,-50000 4000,-50120"}, sec.Where(Function(p) p.ClassType = zwDrawCAD.ZwClassType.ZwClassType_Line).Select(Function(p) $"{p.X1},{p.Y1} {p.X2},{p.Y2}"))
        Assert.Equal("次の配置点をクリックして下さい。", rc.Lb_mmsg.Text)
        Assert.Equal("1", rc.Cb_横断測点.Text)
        zwDrawCAD.Application.Current.Click(0, -60000)
        Ui.Pump(100)
        Assert.Contains(doc.AllOf(zwDrawCAD.ZwClassType.ZwClassType_Text), Function(p) p.Text = "1" AndAlso p.X1 = 0 AndAlso p.Y1 = -60000)
        Assert.Equal("2", rc.Cb_横断測点.Text)
    End Sub

    Private Class RoundedComparer
        Implements IEqualityComparer(Of Double)
        Public Overloads Function Equals(a As Double, b As Double) As Boolean Implements IEqualityComparer(Of Double).Equals
            Return Math.Abs(a - b) < 0.001
        End Function
        Public Overloads Function GetHashCode(o As Double) As Integer Implements IEqualityComparer(Of Double).GetHashCode
            Return 0
        End Function
    End Class

    <Fact>
    Public Sub WidthTable_ToANewSheet()
        Dim fm = Ui.StartMain()
        Dim rc = OpenRoute(fm)
        Calc(rc)
        rc.DataTabControl.SelectedTab = rc.Pg_結果
        Ui.Pump(50)
        rc.Bt_幅員勾配.PerformClick()
        Ui.Pump(100)
        Dim t As Excel.Worksheet = fm.xlapp.ActiveSheet
        Assert.Equal("幅員、勾配を """ & t.Name & """ に出力しました。", rc.Lb_Msg.Text)
        ' No.1: centre z 11; left 3 m at -2 % → 11 - 0.06; right 4 m at -3 % → 11 - 0.12
        Assert.Equal({"1", "11", "3", "-0.02", "10.94", "4", "-0.03", "10.88"}, Enumerable.Range(1, 8).Select(Function(c) CStr(Math.Round(Val(CStr(t.Cells(4, c).Value)), 6))))
        rc.Lb_Msg_Click(Nothing, Nothing)
        rc.Tb_StenLen.Text = "0"                      ' a refused calculation leaves the old rows shown
        Calc(rc)
        rc.Lb_Msg_Click(Nothing, Nothing)
        Dim sheets = fm.xlapp.Sheets.Count
        rc.DataTabControl.SelectedTab = rc.Pg_結果
        Ui.Pump(50)
        rc.Bt_幅員勾配.PerformClick()
        Ui.Pump(100)
        Assert.StartsWith("出力するﾃﾞｰﾀがありません。", rc.Lb_Msg.Text)
        Assert.Equal(sheets, fm.xlapp.Sheets.Count)
    End Sub

    ' IP2 typed as IP1 a second time; No.8's vertical curve (100 m, from 110 to 210 m) runs past
    ' No.10 at 200 m, the last elevation point.
    <Theory>
    <InlineData("線形ﾃﾞｰﾀに重複しているIP点名があります。", "A8=IP1")>
    <InlineData("ﾊﾞｰﾁｶﾙ範囲同志が重なっています。", "H8=8", "I8=15", "J8=100")>
    Public Sub Calc_SameIPNameTwice_OrOverlappingVerticalCurves_IsRefused(message As String, ParamArray cells As String())
        Dim fm = Ui.StartMain()
        Dim rc = OpenRoute(fm, cells)
        Calc(rc)
        Assert.Contains(message, rc.Lb_Msg.Text)
        Assert.Equal(0, rc.DGView_結果.RowCount)
    End Sub

    <Fact>
    Public Sub WorkPlane_LocalPlaneFromTwoPicks_DrawingFollowsIt_SetWriteAndClear()
        Dim fm = Ui.StartMain()
        初期設定.FullFLg = 初期設定.定数.Temp          ' the work plane is behind the licence
        Ui.NewBook(fm)
        Ui.TypeRows(fm, {"A", 0.0, 0.0, 0.0}, {"B", 10.0, 0.0, 0.0})     ' B is 10 m north of A
        Ui.NewDrawing(fm)
        fm.HelpMenuButton.PerformClick()
        Ui.Pump(100)
        Dim wp = fm.WorkPlaneForm
        Activate(wp)
        Ui.Pump(50)
        zwDrawCAD.Application.Current.Click(1000, 2000)      ' point 1 in the drawing (mm)
        Ui.Pump(50)
        TypeEnter(wp.Tb_基点１, "A")
        zwDrawCAD.Application.Current.Click(21000, 2000)     ' point 2, 20 m to the right of it
        Ui.Pump(50)
        Assert.Equal("21.0000 , 2.0000", wp.Lb_CADZ2.Text)
        TypeEnter(wp.Tb_基点２, "B")
        wp.Bt_ﾛｰｶﾙ平面.PerformClick()
        Ui.Pump(50)
        ' scale: 20 m in the drawing / 10 m surveyed = 2; rotation: the drawing's x is the survey's y
        ' (east), so A→B (north, 0°) is drawn towards 90°
        Assert.Equal(-1, 初期設定.OperationHelpMenu)
        Assert.Equal(2.0, 初期設定.SftLocal(0)(0).z, 9)
        Assert.Equal(Math.PI / 2, Math.Abs(初期設定.SftLocal(0)(1).z), 9)
        Assert.Contains("[2.0000倍]", fm.HelpMenuButton.Text)
        Assert.Contains("測点[A]→CAD(1.0000,2.0000)", fm.HelpMenuButton.Text)
        ' drawing the data sheet into the drawing follows the local plane: A at (1, 2) m, B 20 m right of it
        Activate(fm)
        Dim doc = zwDrawCAD.Application.Current.ActiveDocument
        fm.cad_dra_old.PerformClick()
        Ui.Pump(100)
        Assert.Equal({"A 1000,2000", "B 21000,2000"}, doc.AllOf(zwDrawCAD.ZwClassType.ZwClassType_Text).Select(Function(t) $"{t.Text} {Math.Round(t.X1, 6)},{Math.Round(t.Y1, 6)}"))

        ' opened again it shows the two base points; SetWrite writes them to row 4 of the data sheet
        fm.HelpMenuButton.PerformClick()
        Ui.Pump(100)
        wp = fm.WorkPlaneForm
        Assert.Equal({"A", "B"}, {wp.Tb_基点１.Text, wp.Tb_基点２.Text})
        wp.Bt_SetWrite.PerformClick()
        Ui.Pump(50)
        Dim ws As Excel.Worksheet = fm.xlapp.ActiveSheet
        ' name, CAD x, y (m), rotation written as -z in degrees (-90), scale
        Assert.Equal("A,1,2,-90,2", String.Join(",", Enumerable.Range(1, 5).Select(Function(c) CStr(ws.Cells(4, c).Value))))
        Assert.Contains("ﾛｰｶﾙｼｰﾄ [-90.0000度] [2.0000倍]", fm.HelpMenuButton.Text)
        ' クリア empties the points and leaves only 基準平面 and the first base point open
        Activate(fm)
        fm.HelpMenuButton.PerformClick()
        Ui.Pump(100)
        wp = fm.WorkPlaneForm
        wp.Bt_クリア.PerformClick()
        Ui.Pump(50)
        Assert.Equal({"", "", "False", "False", "False"}, {wp.Tb_基点１.Text, wp.Lb_CADZ1.Text, CStr(wp.Bt_ﾛｰｶﾙ平面.Enabled), CStr(wp.Bt_SetWrite.Enabled), CStr(wp.Tb_基点２.Enabled)})
    End Sub

    ' A data sheet with three stations on a line north (A 0 m, B 10 m, C 20 m; z 10, 12, 11) and a
    ' drawing; the stations are picked where they lie in the drawing (survey x is the drawing's y, mm).
    Private Function StationsAndDrawing(fm As fm_main) As zwDrawCAD.Document
        初期設定.FullFLg = 初期設定.定数.Temp          ' profile and cross-section output are behind the licence
        Ui.NewBook(fm)
        Ui.TypeRows(fm, {"A", 0.0, 0.0, 10.0}, {"B", 10.0, 0.0, 12.0}, {"C", 20.0, 0.0, 11.0})
        Dim doc = Ui.NewDrawing(fm)
        Return doc
    End Function

    Private Sub Pick(tool As Control)
        Activate(tool)
        Ui.Pump(50)
        For Each y In {0, 10000, 20000}
            zwDrawCAD.Application.Current.Click(0, y)
            Ui.Pump(50)
        Next
    End Sub

    <Fact>
    Public Sub ProfileOutput_PickedStations_TableSheetAndDrawingAtTheClick()
        Dim fm = Ui.StartMain()
        Dim doc = StationsAndDrawing(fm)
        fm.CAD_JD_Out.PerformClick()
        Ui.Pump(100)
        Dim jo = fm.Jyu_Out
        Pick(jo)
        jo.M_Xls_Wrt.PerformClick()                    ' the profile table to a new sheet
        Ui.Pump(100)
        Dim t As Excel.Worksheet = fm.xlapp.Sheets(2)
        Assert.Equal("計算ﾃﾞｰﾀを " & t.Name & " に出力しました。", jo.Lb_Msg.Text)
        Assert.Equal(1, 初期設定.XLIdx(2).ctrl(1))      ' indexed as a data sheet
        ' x = height above A, y = distance along: B (12 - 10, 10), C (11 - 10, 20)
        Assert.Equal({"B_J", 2.0, 10.0, 12.0}, {t.Range("A8").Value, t.Range("B8").Value, t.Range("C8").Value, t.Range("D8").Value})
        Assert.Equal({"C_J", 1.0, 20.0, 11.0}, {t.Range("A9").Value, t.Range("B9").Value, t.Range("C9").Value, t.Range("D9").Value})
        jo.M_Jyu_Wrt.PerformClick()                    ' arm placement: the next click draws the profile
        Ui.Pump(50)
        Assert.Equal("配置点をクリックして下さい。", jo.Lb_mmsg.Text)
        zwDrawCAD.Application.Current.Click(50000, 0)
        Ui.Pump(100)
        ' from the click: 1 mm a mm; B 10 m on and 2 m up, C 20 m on and 1 m up
        Dim texts = doc.AllOf(zwDrawCAD.ZwClassType.ZwClassType_Text).Select(Function(p) $"{p.Text} {p.X1},{p.Y1}")
        Assert.Equal({"A 50000,0", "B 60000,2000", "C 70000,1000"}, texts)
        Assert.Equal(2, doc.AllOf(zwDrawCAD.ZwClassType.ZwClassType_Line).Count)
    End Sub

    <Fact>
    Public Sub SectionOutput_PickedStations_DrawnAtTheClick()
        Dim fm = Ui.StartMain()
        Dim doc = StationsAndDrawing(fm)
        fm.CAD_DM_Out.PerformClick()
        Ui.Pump(100)
        Dim dm = fm.DM_Out
        Pick(dm)
        Assert.Equal(4, dm.InpStep)                     ' three points taken
        dm.WriteButton.PerformClick()                   ' the picking lines go, the next click places
        Ui.Pump(50)
        dm.断面出力_NG.PerformClick()                   ' undo waits: the points stay for the placement
        Ui.Pump(50)
        Assert.Equal("配置点をクリックして下さい。", dm.MainMessageLabel.Text)
        Assert.Empty(doc.Items)
        zwDrawCAD.Application.Current.Click(50000, 0)
        Ui.Pump(100)
        ' along A→B from the click, heights above A: B 10 m on, 2 m up; C 20 m on, 1 m up
        Assert.Equal({"A 50000,0", "B 60000,2000", "C 70000,1000"}, doc.AllOf(zwDrawCAD.ZwClassType.ZwClassType_Text).Select(Function(p) $"{p.Text} {p.X1},{p.Y1}"))
        Assert.Equal({"50000,0 60000,2000", "60000,2000 70000,1000"}, doc.AllOf(zwDrawCAD.ZwClassType.ZwClassType_Line).Select(Function(p) $"{p.X1},{p.Y1} {p.X2},{p.Y2}"))
        Assert.Equal(3, doc.AllOf(zwDrawCAD.ZwClassType.ZwClassType_Mark).Count)
    End Sub

    ' The user selects rows by their headers, right-clicks a row header and picks a menu item.
    Private Sub Menu(g As MonoForms.DataGridViewCore, item As String, ParamArray rows As Integer())
        g.ClearSelection()
        For Each r In rows : g.Rows(r).Selected = True : Next
        Dim mi = RightClick(g, -1, rows(0)).Items.Cast(Of ToolStripItem).First(Function(i) i.Text = item)
        Assert.True(mi.Enabled, item)
        mi.PerformClick()
        Ui.Pump(50)
    End Sub

    ''' <summary>The user right-clicks a cell (column -1: the row's header) of a grid on its tab; returns
    ''' the menu that opens.</summary>
    Private Function RightClick(g As MonoForms.DataGridViewCore, col As Integer, row As Integer) As ContextMenuStrip
        Press(g, col, row, MouseButtons.Right)
        Dim rc = CType(g.FindForm(), 路線計算)
        Return {rc.ContMenu, rc.ContMenuAns}.Single(Function(c) c.Visible)
    End Function

    ''' <summary>The user clicks a cell (column -1: the row's header) of a grid on its tab.</summary>
    Private Sub Press(g As MonoForms.DataGridViewCore, col As Integer, row As Integer, Optional button As MouseButtons = MouseButtons.Left)
        CType(g.FindForm(), 路線計算).DataTabControl.SelectedTab = CType(g.Parent, TabPage)
        Ui.Pump(50)
        Dim r = g.GetCellDisplayRectangle(col, row, False)
        Ui.MouseClick(g, button, New Drawing.Point(r.X + r.Width \ 2, r.Y + r.Height \ 2))
    End Sub

    ''' <summary>The user clicks a cell of the grid, types into it and moves on to the next cell. The
    ''' keys go where the keyboard focus is: the grid must hold it.</summary>
    Private Sub TypeInto(g As MonoForms.DataGridViewCore, column As String, row As Integer, text As String)
        Press(g, g.Columns(column).Index, row)
        Assert.True(g.Focused)
        g.BeginEdit(True)
        g.EditingControl.Text = text
        g.CurrentCell = g(g.Columns(column).Index + 1, row)
        Ui.Pump(50)
    End Sub

    <Fact>
    Public Sub TypedAlignment_IsChecked_Recalculated_AndOfferedForSavingOnExit()
        Dim fm = Ui.StartMain()
        Dim rc = OpenRoute(fm)
        Dim g = rc.DGView_線形
        Assert.False(g.Focused)
        TypeInto(g, "x", 1, "abc")                    ' a click on a cell focuses the grid; not a number for IP1's x
        Assert.Equal("入力値に誤りがあります。OK?", rc.Lb_Msg.Text)
        Assert.Equal(200.0, CDbl(g("x", 1).Value))    ' the old value stays
        Assert.False(g.ContainsFocus)                 ' the message hid the grid's tab with the editor focused
        rc.Lb_Msg_Click(Nothing, Nothing)
        Assert.True(g.Focused)                        ' the grid holds the keyboard again
        TypeInto(g, "R", 1, "30")                     ' IP1's curve R 50 → 30: TL 30, BC at x 170
        Near(170, rc.OutXYZ(1).x)
        rc.Bt_終了.PerformClick()
        Ui.Pump(50)
        Assert.Equal("路線計算を終了します。", rc.Lb_Msg.Text)   ' use, new, discard or cancel
    End Sub

    Private Function Ctls(rc As 路線計算) As String
        Return String.Join(",", rc.OutXYZ.Select(Function(p) p.ctl))
    End Function

    <Fact>
    Public Sub GridOperations_InsertCutPasteUndoRedoSort_RecalculateTheAlignment()
        Dim fm = Ui.StartMain()
        Dim rc = OpenRoute(fm, "H8=5", "I8=15")      ' elevation rows typed out of order: 0, 10, 5
        Dim g = rc.DGView_線形
        Dim full = "BP,BCIP1,SPIP1,ECIP1,KA1IP2,KE1IP2,SPIP2,KE2IP2,KA2IP2,EP"
        Assert.Equal(full, Ctls(rc))
        Menu(g, "挿入", 2)                           ' a blank row above IP2
        Assert.Equal("BP,IP1,,IP2,EP,", Names(g))
        Menu(g, "切り取り", 3, 2)                    ' IP2 selected, then the blank row above it
        Assert.Equal("BP,IP1,EP,", Names(g))
        ' BP → IP1 → EP(400,200): IP1 turns 45°, TL = 50 tan 22.5° = 20.711, BC at x 179.289
        Assert.Equal("BP,BCIP1,SPIP1,ECIP1,EP", Ctls(rc))
        Near(200 - 50 * Math.Tan(Math.PI / 8), rc.OutXYZ(1).x)
        Menu(g, "貼り付け", 2)                       ' IP2 back above EP
        Assert.Equal("BP,IP1,IP2,EP,", Names(g))
        Assert.Equal({"IP2", 200.0, 200.0, 50.0, "40", "40"}, Row(g, "IP2").Select(Function(v) If(TypeOf v Is Double, v, CStr(v))))
        Assert.Equal(full, Ctls(rc))
        Menu(g, "UnDo", 0)
        Assert.Equal("BP,IP1,EP,", Names(g))
        Assert.Equal("BP,BCIP1,SPIP1,ECIP1,EP", Ctls(rc))
        Menu(g, "ReDo", 0)
        Assert.Equal("BP,IP1,IP2,EP,", Names(g))
        Assert.Equal(full, Ctls(rc))
        Menu(g, "UnDo", 0) : Menu(g, "UnDo", 0)
        Assert.Equal("BP,IP1,IP2,EP,", Names(g))
        Menu(g, "切り取り", 2)                       ' a new edit after an undo ends the redo chain
        Assert.Equal("BP,IP1,EP,", Names(g))
        Assert.False(RightClick(g, -1, 0).Items.Cast(Of ToolStripItem).First(Function(i) i.Text = "ReDo").Enabled)
        Menu(rc.DGView_標高, "並べ替え", 0)
        Assert.Equal("0,5,10,", Names(rc.DGView_標高))
    End Sub

    <Fact>
    Public Sub IPGet_PickedInTheDrawing_JoinsTheAlignmentWhenRouteCalculationReopens()
        Dim fm = Ui.StartMain()
        Ui.NewBook(fm)
        Ui.NewDrawing(fm)
        Dim rc = OpenRoute(fm)
        rc.Bt_IPGet.PerformClick()                   ' the route is saved and route calculation closes
        Ui.Pump(50)
        Activate(fm)                                  ' the main window opens the coordinate capture
        Dim cc = fm.cad_clip
        Activate(cc)
        Ui.Pump(50)
        zwDrawCAD.Application.Current.Click(300000, 500000)     ' drawing (300 m, 500 m) is survey x 500, y 300
        Ui.Pump(50)
        Assert.Equal({"500.0000", "300.0000"}, {cc.Lb_To_x.Text, cc.Lb_To_y.Text})
        TypeEnter(cc.Cb_求点, "1")                                 ' "IP1" is on the route already
        Assert.Equal("同一IP点名は" & vbCrLf & "設定できません。", cc.Lb_Msg.Text)
        TypeEnter(cc.Cb_求点, "IP3")
        cc.Bt_取込み.PerformClick()
        Ui.Pump(50)
        Dim rs As Excel.Worksheet = fm.xlapp.Sheets(2)
        Assert.Equal({"IP3", "500", "300"}, {rs.Range("A10").Value, CStr(rs.Range("B10").Value), CStr(rs.Range("C10").Value)})
        cc.Bt_中止.PerformClick()
        Ui.Pump(50)
        Activate(fm)                                  ' route calculation opens again on the route sheet
        rc = fm.RouteCalc
        Assert.Equal("BP,IP1,IP2,EP,IP3,", Names(rc.DGView_線形))
        Assert.Equal({500.0, 300.0}, Row(rc.DGView_線形, "IP3").Skip(1).Take(2))
        Assert.EndsWith(",KA2IP2,EP,IP3", Ctls(rc))   ' EP is now a plain angle point, IP3 the end
    End Sub

    Private ReadOnly licence As 初期設定.定数 = 初期設定.FullFLg

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Cleanup()
        初期設定.FullFLg = licence
    End Sub
End Class
