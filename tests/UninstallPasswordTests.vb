Imports System.IO
Imports Microsoft.Win32
Imports Install_Uninstall_Password

''' <summary>002: the uninstaller runs only behind the install password.</summary>
Public Class UninstallPasswordTests
    Implements IDisposable

    ''' <summary>
    ''' Saves the user's existing InsP value before the constructor overwrites it, so Dispose can
    ''' put it back; Nothing means there was none, and Dispose deletes the value instead.
    ''' </summary>
    Private ReadOnly OldInsP As Object = Registry.CurrentUser.CreateSubKey("Software\ACT").GetValue("InsP")
    ''' <summary>
    ''' Each test instance gets its own temp directory, kept apart from other runs by the GUID in
    ''' its name.
    ''' </summary>
    Private ReadOnly sWinDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "windir" & Guid.NewGuid.ToString("N"))).FullName

    Public Sub New()
        ' Every test starts with an install password encrypted from secret1, which the tests that
        ' type secret1 rely on.
        Registry.CurrentUser.CreateSubKey("Software\ACT").SetValue("InsP", Crypto.EncryptString("secret1"))
        ' Sends paths the program builds from WinDir into the temp directory.
        Environment.SetEnvironmentVariable("WinDir", sWinDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' DeleteValue with False does not throw when InsP is absent.
        If OldInsP Is Nothing Then Registry.CurrentUser.CreateSubKey("Software\ACT").DeleteValue("InsP", False) Else Registry.CurrentUser.CreateSubKey("Software\ACT").SetValue("InsP", OldInsP)
        ' Removes the InsC key written by the cancel paths, again without throwing if no test
        ' created it.
        Registry.CurrentUser.DeleteSubKeyTree("Software\ACT\InsC", False)
        Directory.Delete(sWinDir, True)
    End Sub

    ''' <summary>Starts the program as its users do, and acts on its password window.</summary>
    Private Sub StartProgram(ByVal Script As Dialogs)
        ' Runs the program's entry point in this process with no arguments, inside the script so
        ' the scripted handlers can act on the windows it opens.
        Script.Run(Sub() GetType(Crypto).Assembly.EntryPoint.Invoke(Nothing, Nothing))
    End Sub

    Private Shared Sub TypeAndOK(ByVal f As Form, ByVal sPassword As String)
        Dialogs.Find(Of TextBox)(f, "txtPassword1").Text = sPassword
        Dialogs.Find(Of Button)(f, "Button1").PerformClick()
    End Sub

    ''' <summary>
    ''' The second case has a non-ASCII character, so the stored and typed password must still match
    ''' after encryption.
    ''' </summary>
    <Theory>
    <InlineData("secret1")>
    <InlineData("pässwort")>
    Public Sub RightPasswordStartsTheUninstaller(ByVal sPassword As String)
        ' Replaces the constructor's password so the typed text is always the right one.
        Registry.CurrentUser.CreateSubKey("Software\ACT").SetValue("InsP", Crypto.EncryptString(sPassword))
        ' Takes the first unins000.exe built anywhere under bin; indexing throws if none was
        ' built.
        Dim sUninstaller As String = Directory.GetFiles(Path.Combine(FindRepo(), "002_InstallUninstallPassword", "src", "bin"), "unins000.exe", SearchOption.AllDirectories)(0)
        Directory.CreateDirectory(Path.Combine(sWinDir, "tmp_01_03"))
        File.Copy(sUninstaller, Path.Combine(sWinDir, "tmp_01_03", "unins000.exe"))
        StartProgram(New Dialogs().Window(Sub(f) TypeAndOK(f, sPassword)))
        Dim sLog As String = Path.Combine(sWinDir, "tmp_01_03", "unins000.log")
        ' The log may appear only after the program returns, so it is polled up to 100 times at
        ' 100 ms, about ten seconds.
        For i As Integer = 1 To 100
            If File.Exists(sLog) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' Passes only if the log has exactly one line, and throws if it never appeared.
        Assert.Single(File.ReadAllLines(sLog))
    End Sub

    <Fact>
    Public Sub WrongPasswordsAreRefusedAndTheFourthOKCancels()
        Dim Script As New Dialogs
        Script.Window(Sub(f)
                          For i As Integer = 1 To 3
                              TypeAndOK(f, "wrong")
                              ' A refused password clears the text box before the next attempt.
                              Assert.Equal("", Dialogs.Find(Of TextBox)(f, "txtPassword1").Text)
                          Next
                          ' The fourth OK uses the right password, yet the test expects InsC to be
                          ' 0, as after Cancel.
                          TypeAndOK(f, "secret1")
                      End Sub).Message.Message.Message
        StartProgram(Script)
        ' Exactly three invalid-password messages, and none for the fourth OK.
        Assert.Equal(Enumerable.Repeat("The password is invalid! Please try again.", 3), Script.Messages)
        Assert.Equal("0", Registry.CurrentUser.OpenSubKey("Software\ACT\InsC").GetValue("InsC"))
    End Sub

    <Fact>
    Public Sub CancelStoresInsC()
        StartProgram(New Dialogs().Window(Sub(f) Dialogs.Find(Of Button)(f, "btnCancel").PerformClick()))
        Assert.Equal("0", Registry.CurrentUser.OpenSubKey("Software\ACT\InsC").GetValue("InsC"))
    End Sub

    <Fact>
    Public Sub RunningHostRefusesToUninstall()
        Dim sFake As String = Path.Combine(sWinDir, "act7")
        ' Puts a process named act7 on the system while the program runs; this needs /bin/sleep.
        File.Copy("/bin/sleep", sFake)
        ' The argument 30 keeps it alive for 30 seconds, and UseShellExecute False starts the file
        ' directly.
        Dim Host As Process = Process.Start(New ProcessStartInfo(sFake, "30") With {.UseShellExecute = False})
        Try
            Dim Script As New Dialogs
            Script.Window(Sub(f)
                              TypeAndOK(f, "secret1")
                              Dialogs.Find(Of Button)(f, "btnCancel").PerformClick()
                          End Sub).Message
            StartProgram(Script)
            Assert.Equal({"Please close ACT! before continuing."}, Script.Messages)
        Finally
            ' In Finally so the process is stopped even when an assertion fails.
            Host.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub MissingUninstallerIsReported()
        Dim Script As New Dialogs
        ' No uninstaller is copied into the temp WinDir, so the right password leads only to the
        ' not-found message.
        Script.Window(Sub(f) TypeAndOK(f, "secret1")).Message
        StartProgram(Script)
        Assert.Equal({"Unable to locate the uninstallation files. Cannot continue!"}, Script.Messages)
    End Sub

    <Fact>
    Public Sub CryptoRoundTrip()
        ' Pins one fixed ciphertext, so encryption must give the same output every time.
        Assert.Equal("ccDjbVjLVXEA", Crypto.EncryptString("secret1"))
        Assert.Equal("secret1", Crypto.DecryptString("ccDjbVjLVXEA"))
        Assert.Equal("", Crypto.DecryptString(Crypto.EncryptString("")))
    End Sub

    <Fact>
    Public Sub FilesAreEncryptedAndDecryptedOverLongerFiles()
        Dim c As New Crypto
        Assert.Equal("secret1", RoundTripOverLongerFiles(AddressOf c.EncryptFile, AddressOf c.DecryptFile))
    End Sub

    ''' <summary>Encrypts a file and decrypts it again, each time over a longer file; gives the text decrypted.</summary>
    Public Shared Function RoundTripOverLongerFiles(ByVal Encrypt As Action(Of String, String), ByVal Decrypt As Action(Of String, String)) As String
        Dim sFiles As String() = {"plain", "encrypted", "decrypted"}.Select(Function(s) Path.Combine(Path.GetTempPath, s & Guid.NewGuid.ToString("N"))).ToArray
        File.WriteAllText(sFiles(0), "secret1")
        ' Both output files start with 100 characters, longer than the result, so any leftover
        ' content shows if a writer does not truncate.
        File.WriteAllText(sFiles(1), New String("x"c, 100))
        File.WriteAllText(sFiles(2), New String("x"c, 100))
        Try
            Encrypt(sFiles(0), sFiles(1))
            Decrypt(sFiles(1), sFiles(2))
            Return File.ReadAllText(sFiles(2))
        Finally
            ' Deletes all three files even when a step throws.
            Array.ForEach(sFiles, AddressOf File.Delete)
        End Try
    End Function

    Public Shared Function FindRepo() As String
        Dim sDir As String = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(sDir, "stubs"))
            ' Trimming the trailing slash makes GetDirectoryName move up a level instead of
            ' returning the same directory.
            sDir = Path.GetDirectoryName(sDir.TrimEnd("/"c))
        End While
        Return sDir
    End Function
End Class
