Imports Microsoft.Win32
Module Module1
    ''' <summary>
    ''' Shared with ConfirmPassword, which reopens Key in its Load handler and closes it on cancel.
    ''' </summary>
    Public Key As RegistryKey
    Public oldPassword As String
    <STAThread()> _
    Sub Main()
        ' CreateSubKey opens Software\ACT, creating it if it is absent.
        Key = Registry.CurrentUser.CreateSubKey("Software\ACT")
        oldPassword = Crypto.DecryptString(CStr(Key.GetValue("InsP", "")))
        Key.Close()
        Dim PasswordForm As New ConfirmPassword
        ' ShowDialog blocks until the form closes, and the program ends when Main returns.
        PasswordForm.ShowDialog()
    End Sub
    Sub Uninstall()
        Try
            Process.Start(Environment.ExpandEnvironmentVariables("%WinDir%") & "\tmp_01_03\unins000.exe")
        Catch
            ' The second attempt starts the same path again, and the message is shown only if it
            ' also throws.
            Try
                Process.Start(Environment.ExpandEnvironmentVariables("%WinDir%") & "\tmp_01_03\unins000.exe")
            Catch ex As Exception
                MessageBox.Show("Unable to locate the uninstallation files. Cannot continue!", "Uninstallation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Try
    End Sub

End Module
