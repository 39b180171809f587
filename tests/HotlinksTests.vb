Imports System.IO
Imports Microsoft.Win32
Imports Act.UI
Imports DevComponents.DotNetBar

''' <summary>003: the host's menus are locked while the install password is set and 001 is gone.</summary>
Public Class HotlinksTests
    Implements IDisposable

    ''' <summary>
    ''' The value read before the constructor overwrites it. Nothing means there was no such value,
    ''' so Dispose deletes the value instead of writing it back.
    ''' </summary>
    Private ReadOnly OldInsP As Object = Registry.CurrentUser.CreateSubKey("Software\ACT").GetValue("InsP")
    Private ReadOnly sPlugins As String = Path.Combine(Application.StartupPath, "Plugins")
    Private ReadOnly App As New ActApplication
    Private ReadOnly Plugin As New Hotlinks.Plugin

    Public Sub New()
        ' xUnit builds a new instance for each test, so every test starts with the install
        ' password set to the encrypted "secret1". It is written before the plug-in is loaded and
        ' the host is shown.
        Registry.CurrentUser.CreateSubKey("Software\ACT").SetValue("InsP", Hotlinks.Crypto.EncryptString("secret1"))
        App.OpenDatabase(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Users.txt"))
        App.LoadPlugin(Plugin)
        App.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        App.Close()
        ' Puts the registry value back as it was before the test. DeleteValue with False does not
        ' throw when the value is absent.
        If OldInsP Is Nothing Then Registry.CurrentUser.CreateSubKey("Software\ACT").DeleteValue("InsP", False) Else Registry.CurrentUser.CreateSubKey("Software\ACT").SetValue("InsP", OldInsP)
        ' Removes the Plugins folder that LogOnWithMenuManagementChangesNothing creates, so its
        ' file cannot reach another test.
        If Directory.Exists(sPlugins) Then Directory.Delete(sPlugins, True)
    End Sub

    Private Function Commands() As IEnumerable(Of BaseItem)
        Return App.MenuToolbarManager.Items
    End Function

    <Fact>
    Public Sub LogOnWithoutMenuManagementWarnsAndDisablesEveryCommand()
        Dim Warning As Form = Nothing
        Call New Dialogs().Window(Sub(f)
                                      Warning = f
                                      ' The warning must be answered inside the step. Otherwise
                                      ' Run would close it as unexpected and the test would fail.
                                      Dialogs.Find(Of Button)(f, "Button1").PerformClick()
                                  End Sub).Run(Sub() App.LogOn(""))
        Assert.IsType(Of Hotlinks.frmWarning)(Warning)
        Assert.All(Commands, Sub(c) Assert.False(c.Enabled))
    End Sub

    <Fact>
    Public Sub LogOnWithMenuManagementChangesNothing()
        Directory.CreateDirectory(sPlugins)
        ' Only the file is set up, with empty content.
        File.WriteAllText(Path.Combine(sPlugins, "Fenmelix.MenuManagement.dll"), "")
        Call New Dialogs().Run(Sub() App.LogOn(""))
        Assert.All(Commands, Sub(c) Assert.True(c.Enabled))
    End Sub

    <Fact>
    Public Sub TestShowsTheFirstFiveItemsOfTheContactDetailToolbar()
        ' The password value is removed first, so this test runs without it set.
        Registry.CurrentUser.CreateSubKey("Software\ACT").DeleteValue("InsP", False)
        App.LogOn("")
        Plugin.Test(Nothing, EventArgs.Empty)
        Dim Toolbar As Bar = App.Controls.Find("Contact Detail Toolbar", True)(0)
        ' Assert.Equal compares item by item, in the toolbar's order: six visible items, then one
        ' hidden.
        Assert.Equal({True, True, True, True, True, True, False}, Toolbar.Items.Select(Function(i) i.Visible))
    End Sub

    <Fact>
    Public Sub FilesAreEncryptedAndDecryptedOverLongerFiles()
        Dim c As New Hotlinks.Crypto
        ' Reuses the round-trip helper of UninstallPasswordTests, passing this class's encrypt and
        ' decrypt methods as delegates.
        Assert.Equal("secret1", UninstallPasswordTests.RoundTripOverLongerFiles(AddressOf c.EncryptFile, AddressOf c.DecryptFile))
    End Sub
End Class
