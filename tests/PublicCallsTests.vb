Imports System.IO
Imports Microsoft.Win32
Imports Fenmelix.MenuManagement

''' <summary>001's public classes: IniReader, clsTraceLog and ComboWLine.</summary>
Public Class PublicCallsTests
    Inherits MenuManagementHost

    ''' <summary>
    ''' xUnit makes a new instance per test, so each test gets its own temporary file name.
    ''' </summary>
    Private ReadOnly sFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".xml")

    <Fact>
    Public Sub IniReaderKeepsKeysAndSectionsInItsFile()
        Dim Ini As New IniReader(sFile)
        Ini.SetKeyValue("General", "Name", "first")
        ' Setting the same key twice keeps the last value, as the read-back of "second" shows.
        Ini.SetKeyValue("General", "Name", "second")
        Ini.SetKeyValue("General", "Size", "3")
        Ini.SetKeyValue("Colors", "Back", "white")
        Ini.SetKeyValue("Colors", "Fore", "black")
        ' "Gen" starts with "General" yet is a separate section, so GetSections must list three.
        Ini.SetKeyValue("Gen", "Mode", "on")
        Ini.Close(True)
        Ini = New IniReader(sFile)
        Assert.Equal("second", Ini.GetKeyValue("General", "Name"))
        Assert.Equal("none", Ini.GetKeyValue("General", "Missing", "none"))
        Assert.Equal({"General", "Colors", "Gen"}, Ini.GetSections)
        Assert.Equal({"Name", "Size"}, Ini.GetKeys("General"))
        Assert.Empty(Ini.GetKeys("Unknown"))
        Ini.DeleteKey("General", "Name")
        Ini.DeleteSection("Colors", True)
        Ini.SetKeyValue("General", "Unsaved", "x")
        ' In the reopened file, Name and Colors are gone but "Unsaved" is missing too. So the
        ' deletes above reached the file even though Close(False) did not write the last
        ' SetKeyValue.
        Ini.Close(False)
        Ini = New IniReader(sFile)
        Assert.False(Ini.KeyExists("General", "Name"))
        Assert.True(Ini.KeyExists("General", "Size"))
        Assert.False(Ini.KeyExists("General", "Unsaved"))
        Assert.False(Ini.SectionExists("Colors"))
        File.Delete(sFile)
    End Sub

    <Fact>
    Public Sub TraceLogStartsWithTheHostFacts()
        Dim App As Act.UI.ActApplication = StartHost()
        Call New Dialogs().Run(Sub() App.LogOn("dana"))
        ' Notes which of these keys are absent before the log is made. Any of them that exist
        ' afterwards are deleted from both hives; with False, DeleteSubKey does not throw when a
        ' key is missing.
        Dim Created As String() = {"Act7Updater", "Install"}.Where(Function(k) Registry.CurrentUser.OpenSubKey("Software\ACT\" & k) Is Nothing).ToArray
        Dim Log As New clsTraceLog(App, sFile, "Menus", "4.0.0", True)
        Log.Write("Scheme applied")
        For Each k As String In Created
            Registry.CurrentUser.DeleteSubKey("Software\ACT\" & k, False)
            Registry.LocalMachine.DeleteSubKey("Software\ACT\" & k, False)
        Next
        Dim Lines As String() = File.ReadAllText(sFile).Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        Assert.EndsWith("AppName: Menus", Lines(0))
        Assert.EndsWith("AppVersion: 4.0.0", Lines(1))
        Assert.EndsWith("Database: " & App.PADFileToOpen, Lines(2))
        Assert.EndsWith("Current User: dana", Lines(3))
        Assert.Equal("-------------------------------------", Lines(9))
        Assert.EndsWith("): Scheme applied", Lines(10))
    End Sub

    Private Class DrawnCombo
        Inherits ComboWLine
        Public Function Draw(ByVal Index As Integer, ByVal State As DrawItemState) As Color
            ' The item is drawn in the lower half of a 100 by 40 bitmap. Pixel (90, 20) is on the
            ' top row of that item's rectangle.
            Using Picture As New Bitmap(100, 40), g As Graphics = Graphics.FromImage(Picture)
                OnDrawItem(New DrawItemEventArgs(g, Font, New Rectangle(0, 20, 100, 20), Index, State))
                Return Picture.GetPixel(90, 20)
            End Using
        End Function
    End Class

    <Fact>
    Public Sub ComboDrawsADividerAboveItsLastItemInTheListOnly()
        Using Combo As New DrawnCombo With {.Width = 100}
            Combo.Items.AddRange({"Sales", "Support", "New"})
            ' Index 2 is the last item: in the list its top row takes the Control colour. Index 1
            ' keeps the Window background, and so does the last item when it is drawn with
            ' ComboBoxEdit.
            Assert.Equal(SystemColors.Control.ToArgb, Combo.Draw(2, DrawItemState.None).ToArgb)
            Assert.Equal(SystemColors.Window.ToArgb, Combo.Draw(1, DrawItemState.None).ToArgb)
            Assert.Equal(SystemColors.Window.ToArgb, Combo.Draw(2, DrawItemState.ComboBoxEdit).ToArgb)
        End Using
    End Sub
End Class
