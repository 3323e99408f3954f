' CAD操作 menu jobs (issue 10): open a drawing, draw the data sheet or its selected rows, coordinate
' capture, slope-distance label and continuous line, run from fm_main's menu as a user runs them.
Imports System.IO
Imports System.Reflection
Imports zwDrawCAD

Public Class CadMenuTests
    Implements IDisposable

    ''' <summary>Every text of the drawing as "text@x,y".</summary>
    Private Shared Function Texts(doc As Document) As String()
        Return doc.AllOf(ZwClassType.ZwClassType_Text).Select(Function(p) $"{p.Text}@{p.X1},{p.Y1}").ToArray()
    End Function

    Private Shared Function Lines(doc As Document) As String()
        Return doc.AllOf(ZwClassType.ZwClassType_Line).Select(Function(p) $"{p.X1},{p.Y1}-{p.X2},{p.Y2}").ToArray()
    End Function

    Private Shared Function Marks(doc As Document) As String()
        Return doc.AllOf(ZwClassType.ZwClassType_Mark).Select(Function(p) $"{p.X1},{p.Y1}").ToArray()
    End Function

    ''' <summary>The user brings the form to the front (no window manager raises Activated here).</summary>
    Private Shared Sub Activate(f As Form)
        GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
        Ui.Pump()
    End Sub

    ''' <summary>The user types text into the box and presses Enter.</summary>
    Private Shared Sub TypeEnter(c As Control, text As String)
        c.Text = text
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {New KeyPressEventArgs(ChrW(13))})
        Ui.Pump()
    End Sub

    Private Shared Sub ClickLabel(c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
        Ui.Pump()
    End Sub

    Private Shared Function Cad() As zwDrawCAD.Application
        Return zwDrawCAD.Application.Current
    End Function

    Private Shared Function TempFile(name As String) As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "cadmenu_" & name)
        File.WriteAllText(path, "")
        Return path
    End Function

    ''' <summary>A data book with rows typed, settings: lines on/off, z in labels on/off, survey or calc system.</summary>
    Private Shared Function Start(lineOn As Boolean, zOn As Boolean, survey As Boolean, ParamArray rows As Object()()) As fm_main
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
        Dim fm = Start(True, False, True, {"P1", 10, 20, 1.5})
        Assert.True(fm.CAD_opn.Enabled)
        Dim doc = Ui.NewDrawing(fm)
        Assert.Single(Cad().Documents)
        Assert.Same(doc, fm.cadDoc)
        Assert.Equal(9, runapp.cdapp)
        Assert.Equal(9, runapp.cddoc)
        Assert.False(fm.CAD_opn.Enabled)
        Assert.True(fm.CAD_sz_get.Enabled)
        Assert.True(fm.CadDrawMarkItem.Enabled)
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
        Assert.Equal(a, doc.FullName)
        Assert.Equal(9, runapp.cddoc)
        Assert.False(fm.CAD_opn.Enabled)
        ' The program is started again while the CAD keeps the drawing open.
        fm.xlapp = Nothing : fm.cadapp = Nothing : fm.cadDoc = Nothing : fm.Dispose()
        fm = Start(True, False, True, {"P1", 10, 20, 1.5})
        Ui.AnswerFile(b)
        fm.CAD_opn_old.PerformClick()
        Ui.Pump(200)
        Assert.StartsWith("現在編集中の図面があります。", fm.Lb_Msg.Text)
        Assert.Equal(-9, runapp.cddoc)
        Ui.AnswerFile(a)
        fm.CAD_opn_old.PerformClick()
        Ui.Pump(200)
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
        Assert.Equal({"20000,10000-40000,30000", "40000,30000-20000,50000"}, Lines(doc))
        Assert.Equal(9, runapp.cddoc)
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
        Assert.Empty(Lines(doc))
    End Sub

    <Fact>
    Public Sub DrawMarks_DrawsTheSelectedRowsOnly()
        Dim fm = Start(True, False, True, {"P1", 10, 20, 1.5}, {"P2", 30, 40, 2.5}, {"P3", 50, 20, 3.5})
        Dim doc = Ui.NewDrawing(fm)
        Dim sh As Excel.Worksheet = fm.xlapp.ActiveSheet
        sh.Range("A8:D9").Select()
        fm.CadDrawMarkItem.PerformClick()
        Ui.Pump(200)
        Assert.Equal({"P2@40000,30000", "P3@20000,50000"}, Texts(doc))
        Assert.Equal({"40000,30000", "20000,50000"}, Marks(doc))
        Assert.Equal({"40000,30000-20000,50000"}, Lines(doc))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Cleanup()
    End Sub
End Class
