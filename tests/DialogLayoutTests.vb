' Dialogs opened from the main menu keep the client size and the button bounds their designers give
' (the designer values are written out here), with every button inside the client area.
Imports System.Drawing

Public Class DialogLayoutTests
    Implements IDisposable

    ''' <summary>
    ''' Compares the client size first, then each button's exact bounds, then whether those bounds
    ''' lie inside ClientRectangle, which starts at (0,0); the button's Name is the failure text, so
    ''' a failing check names the button.
    ''' </summary>
    Private Sub AssertDesigned(f As Control, client As Size, ParamArray buttons As (Button As Control, Bounds As Rectangle)())
        Assert.Equal(client, f.ClientSize)
        For Each b In buttons
            Assert.Equal(b.Bounds, b.Button.Bounds)
            Assert.True(f.ClientRectangle.Contains(b.Button.Bounds), b.Button.Name)
        Next
    End Sub

    <Fact>
    Public Sub OnePointCoordinate_IsNotScaledByTheDesignersFontBase()
        Dim fm = Ui.StartMain()
        Ui.NewBook(fm)
        Ui.NewDrawing(fm)
        fm.M_Calc_1標高.PerformClick()
        Ui.Pump(100)
        Dim f = fm.Z1calc
        ' The three buttons share top 128 and height 24, so their bottom edge 152 stays under the
        ' client height 158, and the last one ends at 352 + 88 = 440, within 448.
        AssertDesigned(f, New Size(448, 158), (f.Bt_中止, New Rectangle(160, 128, 88, 24)), (f.Bt_上取込み, New Rectangle(256, 128, 88, 24)), (f.Bt_新取込み, New Rectangle(352, 128, 88, 24)))
    End Sub

    <Fact>
    Public Sub StationSearch_KeepsItsClientSizeWhenItsTitleIsSetAfterControlBox()
        Dim fm = Ui.StartMain()
        Ui.NewBook(fm)
        fm.xl_Stn_Search.PerformClick()
        Ui.Pump(100)
        Dim f = fm.StnSearch
        ' The cancel button ends at 360 + 88 = 448, exactly the client width, so a client area
        ' even one pixel narrower would also fail the containment check.
        AssertDesigned(f, New Size(448, 32), (f.Bt_クリア, New Rectangle(272, 5, 88, 24)), (f.Bt_中止, New Rectangle(360, 5, 88, 24)))
    End Sub

    <Fact>
    Public Sub HeronNewPoint_KeepsItsClientSizeWhenItsMenuIsAttachedAfterIt()
        Dim fm = Ui.StartMain()
        Ui.NewBook(fm)
        Ui.NewDrawing(fm)
        fm.M_Calc_He_New.PerformClick()
        Ui.Pump(100)
        Dim f = fm.HeronNewPointForm
        AssertDesigned(f, New Size(336, 268), (f.CancelButton, New Rectangle(152, 243, 88, 24)), (f.OkButton, New Rectangle(248, 243, 88, 24)))
    End Sub

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test and disposes it afterwards, so
    ''' Ui.Cleanup runs after every test here.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Cleanup()
    End Sub
End Class
