' Start, exit, help, unlock key and the main form's own controls.
Imports System.IO
Imports System.Reflection

Public Class StartTests
    Implements IDisposable

    ' The program's settings (My.Settings); Mono keeps them in user.config under ~/.local/share.
    Private Shared ReadOnly Store As IxleVan.My.MySettings = Global.IxleVan.My.MySettings.Default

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

    <Fact>
    Public Sub FirstStart_WritesTheDefaultSettings()
        EmptyStore()
        Ui.StartMain()
        Store.Reload()                                   ' what the store now holds
        ' PrPSet's drawing line: 線描画 10, 測点描画 -15, (1, 1), 単位 1000, 文字角 0, ﾏｰｸ 8, 座標系 2
        Assert.StartsWith("10$-15$1$1$1000$0$8$2$", Store.ExEProp)
        Assert.Equal(定数.Free, 初期設定.FullFLg)       ' no key stored
        Assert.Empty(Ui.Messages)
    End Sub

    <Fact>
    Public Sub End_WithNothingOpen_SavesTheSettingsAndEnds_TheNextStartReadsThemBack()
        ' Two starts of IxleVan.exe itself (its Main and its config), on a new user's store
        Dim home = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
        Dim data = Path.Combine(Path.GetTempPath(), "ixv-home-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", data)
        Try
            Assert.Null(RunProgram(AddressOf SetMathCoordinatesAndCloseTheWindow))
            Assert.Null(RunProgram(AddressOf NextStartShowsThemAndEnds))
        Finally
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", home)
            If Directory.Exists(data) Then Directory.Delete(data, True)
        End Try
    End Sub

    Private Shared Sub SetMathCoordinatesAndCloseTheWindow()
        WhenUp(Sub(fm)
                   fm.CadPointCalcItem.PerformClick()    ' 設定 > 座標系 > 数学座標
                   fm.Close()                            ' closing the window
               End Sub)
    End Sub

    Private Shared Sub NextStartShowsThemAndEnds()
        WhenUp(Sub(fm)
                   Popup(fm.cadpropa)                    ' the user opens 設定
                   Assert.True(fm.CadPointCalcItem.Checked)
                   Assert.False(fm.CadPointSearchItem.Checked)
                   fm.M_End.PerformClick()               ' 終了 ends it too
               End Sub)
    End Sub

    ''' <summary>Runs IxleVan.exe as a start does, in a domain of its own with its config; returns
    ''' what failed in there, or Nothing once the program has ended. The domain stays loaded: Mono's
    ''' WinForms brings the test process down when a domain it ran in is unloaded.</summary>
    Private Shared Function RunProgram(user As CrossAppDomainDelegate) As String
        Dim bin = AppDomain.CurrentDomain.BaseDirectory
        Dim d = AppDomain.CreateDomain("IxleVan.exe", Nothing, New AppDomainSetup With {.ApplicationBase = bin, .ConfigurationFile = Path.Combine(bin, "IxleVan.exe.config")})
        d.DoCallBack(user)
        d.ExecuteAssembly(Path.Combine(bin, "IxleVan.exe"))
        Return CStr(d.GetData("failed"))
    End Function

    ''' <summary>The user's hand on the menu window, once the program has shown it.</summary>
    Private Shared Sub WhenUp(user As Action(Of fm_main))
        Dim idle As EventHandler = Nothing
        idle = Sub()
                   Dim fm = Application.OpenForms.OfType(Of fm_main)().FirstOrDefault()
                   If fm Is Nothing OrElse Not fm.Visible Then Return
                   RemoveHandler Application.Idle, idle
                   Try
                       user(fm)
                   Catch ex As Exception
                       AppDomain.CurrentDomain.SetData("failed", ex.ToString())
                       Application.Exit()
                   End Try
               End Sub
        AddHandler Application.Idle, idle
    End Sub

    <Fact>
    Public Sub End_WithABookOpen_IsRefused_RightClickCancels_LeftClickEndsLeavingExcel()
        EmptyStore()
        Dim fm = Ui.StartMain()
        Ui.NewBook(fm)
        Dim excel = fm.xlapp
        fm.Close()                                       ' closing the window
        Ui.Pump()
        Assert.False(fm.IsDisposed)
        Assert.True(fm.Lb_Msg.Visible)
        Assert.StartsWith("エクセルは終了しません。", fm.Lb_Msg.Text)
        Ui.MouseClick(fm.Lb_Msg, MouseButtons.Right)
        Assert.False(fm.Lb_Msg.Visible)
        Assert.False(fm.IsDisposed)
        fm.M_End.PerformClick()
        Assert.True(fm.Lb_Msg.Visible)
        Ui.MouseClick(fm.Lb_Msg, MouseButtons.Left)
        Assert.True(fm.IsDisposed)
        Assert.Equal(1, excel.Workbooks.Count)           ' the book stays open in Excel
    End Sub

    <Fact>
    Public Sub Help_WithNoViewerOrBrowser_IsReportedOnTheMessageLabel()
        Dim fm = Ui.StartMain()
        fm.Help_目次.PerformClick()
        Assert.True(fm.Lb_Msg.Visible)
        Assert.EndsWith(" Help_目次_Click", fm.Lb_Msg.Text)
        fm.Help_Online.PerformClick()
        Assert.EndsWith(" Help_Online_Click", fm.Lb_Msg.Text)
        Ui.MouseClick(fm.Lb_Msg, MouseButtons.Left)              ' a left click puts the message away
        Assert.False(fm.Lb_Msg.Visible)
        Assert.False(fm.IsDisposed)
    End Sub

    <Fact>
    Public Sub UnlockKey_OnAFirstStart_ShowsVersionAndUserId_AndRefusesAWrongKey()
        EmptyStore()
        Dim fm = Ui.StartMain()
        fm.Help_Opn_Key.PerformClick()
        Ui.Pump()
        Dim kr = fm.OpnKey
        Assert.False(fm.Visible)
        Assert.Equal("Mini Version 3.08", kr.Lb_Ver.Text)
        ' the user ID in 4-4-4-2: six two-digit checksums, then the serial's last two (SetVer "08")
        Assert.Matches("^\d{4}$", kr.Lb_No0.Text)
        Assert.Matches("^\d{4}$", kr.Lb_No1.Text)
        Assert.Matches("^\d{4}$", kr.Lb_No2.Text)
        Assert.Equal("08", kr.Lb_NoV.Text)
        ' every two digits of a key are a checksum 32–95, so a key beginning "12" is none
        kr.Tb_Ky0.Text = "1234" : kr.Tb_Ky1.Text = "5678" : kr.Tb_Ky2.Text = "90"
        kr.Bt_IN.PerformClick()
        Assert.StartsWith("入力ｷｰに誤りがあります。", kr.Lb_Msg.Text)
        Assert.Equal(定数.Free, 初期設定.FullFLg)
        Assert.Equal("", Store.KeyNo)                    ' nothing stored
        kr.Bt_終了.PerformClick()
        Ui.Pump()
        Assert.True(fm.Visible)
        Assert.Empty(Ui.Messages)
    End Sub

    <Fact>
    Public Sub UnlockKey_WithASavedSerialNot14Long_ShowsTheIdOfANewSerial()
        EmptyStore()
        Ui.StartMain()
        Ui.Cleanup()
        Dim lines = Store.ExEProp.Split(New String() {vbCrLf}, StringSplitOptions.None)
        Dim licence = lines(3).Split("$"c)                ' FSFlg, ExeFlg, serial, Resv0, Resv1, UserID
        licence(2) = "4537"                              ' a serial cut short
        lines(3) = String.Join("$", licence)
        Store.ExEProp = String.Join(vbCrLf, lines)
        Store.Save()
        Dim fm = Ui.StartMain()
        Assert.Equal("4537", 初期設定.ExeSettings.EldatecKey)
        fm.Help_Opn_Key.PerformClick()
        Ui.Pump()
        Assert.Equal(14, 初期設定.ExeSettings.EldatecKey.Length)   ' a new serial
        Assert.Equal("08", fm.OpnKey.Lb_NoV.Text)        ' its ID is shown
        Assert.False(fm.OpnKey.Lb_Msg.Visible)
        Assert.Empty(Ui.Messages)
    End Sub

    <Fact>
    Public Sub AlwaysOnTop_EachClickTogglesTheCheckAndTopMost()
        Dim fm = Ui.StartMain()
        fm.TopMost = True                                ' checked at start; fm_main_Activated puts it on top
        fm.RB_最前面表示.PerformClick()
        Assert.False(fm.RB_最前面表示.Checked)
        Assert.False(fm.TopMost)
        fm.RB_最前面表示.PerformClick()
        Assert.True(fm.RB_最前面表示.Checked)
        Assert.True(fm.TopMost)
    End Sub

    <Fact>
    Public Sub WorkPlaneButton_ShowsTheCurrentPlane()
        EmptyStore()
        Dim fm = Ui.StartMain()
        Ui.NewBook(fm)
        Assert.Equal("測量座標　：　基準平面", fm.HelpMenuButton.Text)
        fm.CadPointCalcItem.PerformClick()
        Assert.Equal("数学座標　：　基準平面", fm.HelpMenuButton.Text)
    End Sub

    ''' <summary>The settings store as before the first start (no saved values).</summary>
    Private Shared Sub EmptyStore()
        Store.ExEProp = ""
        Store.KeyNo = ""
        Store.Save()
    End Sub

    ''' <summary>The user opens a menu: its Popup event.</summary>
    Private Shared Sub Popup(m As MenuItem)
        Invoke(m, GetType(MenuItem), "OnPopup", EventArgs.Empty)
    End Sub

    Private Shared Sub Invoke(o As Object, t As Type, name As String, args As EventArgs)
        t.GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(o, New Object() {args})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Cleanup()
        EmptyStore()                                     ' no test's settings reach the next one
    End Sub
End Class
