Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports Act.UI
Imports Install_Uninstall_Password

''' <summary>
''' The host with the 001 plug-in loaded, as the host's start loads it. The plug-in's data files,
''' its settings and its trial dates are put back as they were when the test ends.
''' </summary>
Public MustInherit Class MenuManagementHost
    Implements IDisposable

    Protected Const cAppName As String = "Advanced Field Protection and Menu Management"
    Protected Const cSeparator As String = "#RightClickItems#"
    Protected Shared ReadOnly sDataFolder As String = Path.Combine(Application.StartupPath, "Plugins", "Fenmelix", cAppName)
    Private Shared ReadOnly TrialValues As String()() = {
        New String() {"Identities\{E125C281-A491-4334-86C6-1F129166342O}\Software\Microsoft\Windows\CurrentVersion", Crypto.EncryptString("FirstRunAFP")},
        New String() {"Software\Classes\Software\Microsoft\Windows\CurrentVersion\", Crypto.EncryptString("LastRunAFP")}}
    Private ReadOnly SavedTrial As New List(Of Object)
    Private ReadOnly Hosts As New List(Of ActApplication)

    Public Sub New()
        For Each v() As String In TrialValues
            SavedTrial.Add(Registry.CurrentUser.CreateSubKey(v(0)).GetValue(v(1)))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each App As ActApplication In Hosts
            App.Close()
        Next
        For i As Integer = 0 To 1
            If SavedTrial(i) Is Nothing Then
                Registry.CurrentUser.CreateSubKey(TrialValues(i)(0)).DeleteValue(TrialValues(i)(1), False)
            Else
                Registry.CurrentUser.CreateSubKey(TrialValues(i)(0)).SetValue(TrialValues(i)(1), SavedTrial(i))
            End If
        Next
        Registry.CurrentUser.DeleteSubKeyTree("Software\Fenmelix\" & cAppName & "\Application", False)
        If Directory.Exists(Path.Combine(Application.StartupPath, "Plugins")) Then Directory.Delete(Path.Combine(Application.StartupPath, "Plugins"), True)
    End Sub

    ''' <summary>Sets the trial's first and last run to these days from now.</summary>
    Protected Shared Sub SetTrial(ByVal FirstRunDays As Integer, ByVal LastRunDays As Integer)
        Registry.CurrentUser.CreateSubKey(TrialValues(0)(0)).SetValue(TrialValues(0)(1), Crypto.EncryptString(Now.AddDays(FirstRunDays).ToString))
        Registry.CurrentUser.CreateSubKey(TrialValues(1)(0)).SetValue(TrialValues(1)(1), Crypto.EncryptString(Now.AddDays(LastRunDays).ToString))
    End Sub

    ''' <summary>A host window, shown, with the 001 plug-in loaded and the stand-in's users database open; ViewShown runs before the plug-in on each view shown.</summary>
    Protected Function StartHost(Optional ByVal ViewShown As EventHandler = Nothing) As ActApplication
        Dim App As New ActApplication
        Hosts.Add(App)
        If ViewShown IsNot Nothing Then AddHandler App.CurrentViewChanged, ViewShown
        App.OpenDatabase(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Users.txt"))
        App.LoadPlugin(New Fenmelix.MenuManagement.Plugin)
        App.Show()
        Return App
    End Function

    ''' <summary>Writes a data file as the plug-in does: the encrypted password block, then the records.</summary>
    Protected Shared Sub WriteDataFile(ByVal sName As String, ByVal ParamArray Records() As String)
        Directory.CreateDirectory(sDataFolder)
        Using Writer As New BinaryWriter(File.Create(Path.Combine(sDataFolder, sName)))
            Writer.Write(Crypto.EncryptString("Password"))
            If Records.Length > 0 Then Writer.Write(Crypto.EncryptString(String.Join(If(sName = "Users.dat", Chr(1), ChrW(1)), Records)))
        End Using
    End Sub

    ''' <summary>The decrypted blocks of a data file.</summary>
    Protected Shared Function ReadDataFile(ByVal sName As String) As List(Of String)
        Dim Blocks As New List(Of String)
        Using Reader As New BinaryReader(File.OpenRead(Path.Combine(sDataFolder, sName)))
            While Reader.BaseStream.Position < Reader.BaseStream.Length
                Blocks.Add(Crypto.DecryptString(Reader.ReadString))
            End While
        End Using
        Return Blocks
    End Function

    ''' <summary>Opens frmMain with the host's Tools command.</summary>
    Protected Shared Sub OpenMain(ByVal App As ActApplication, ByVal Script As Dialogs)
        Script.Run(Sub() App.MenuToolbarManager.Items("mnuTools/fenmelixmenumanagement").MenuItem.PerformClick())
    End Sub

    ''' <summary>Clicks a command of frmMain's menu bar (menu index, item index).</summary>
    Protected Shared Sub ClickMenu(ByVal f As Form, ByVal iMenu As Integer, ByVal iItem As Integer)
        f.Menu.MenuItems(iMenu).MenuItems(iItem).PerformClick()
    End Sub

    Protected Shared Sub Click(ByVal f As Form, ByVal sButton As String)
        Dialogs.Find(Of Button)(f, sButton).PerformClick()
    End Sub

    ''' <summary>Raises a control's protected event method, as a mouse or key would.</summary>
    Protected Shared Sub Raise(ByVal c As Control, ByVal sMethod As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    Protected Shared Function IndexOf(ByVal List As ListBox, ByVal sText As String) As Integer
        Return List.Items.Cast(Of Object).ToList.FindIndex(Function(o) List.GetItemText(o) = sText)
    End Function
End Class
