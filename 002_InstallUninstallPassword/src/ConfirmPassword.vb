Imports Microsoft.Win32
Public Class ConfirmPassword
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counts clicks on Button1. It is incremented before any check, so the first three clicks
    ''' compare the password and the fourth (Count = 4) cancels instead.
    ''' </summary>
    Private Count As Integer
#Region "APIs"
    Public Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" _
        (ByVal hwnd As Integer, _
        ByVal lpString As String, _
        ByVal cch As Integer) As Integer
    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
#End Region

    ''' <summary>
    ''' Also reached directly from Button1_Click with Nothing arguments once the attempt limit is
    ''' passed.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Key was opened on Software\ACT in ConfirmPassword_Load, so it is closed before Key is
        ' reused for the InsC subkey.
        Key.Close()
        Key = Registry.CurrentUser.CreateSubKey("Software\ACT\InsC")
        ' Cancelling, by button or by running out of attempts, stores "0" as InsC under
        ' Software\ACT\InsC before the form closes.
        Key.SetValue("InsC", "0")
        Key.Close()
        Me.Close()
    End Sub

    Private Sub ConfirmPassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Key = Registry.CurrentUser.CreateSubKey("Software\ACT")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Count = Count + 1
        If Count > 3 Then
            btnCancel_Click(Nothing, Nothing)
            Exit Sub
        End If
        ' oldPassword was decrypted from the InsP registry value in Main. On a mismatch the box is
        ' cleared and refocused, and the click still counts toward the limit.
        If txtPassword1.Text <> oldPassword Then
            MessageBox.Show("The password is invalid! Please try again.", "Password", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtPassword1.Text = ""
            txtPassword1.Focus()
        Else
            ' Uninstall proceeds only while no act7 process is running. Otherwise the form stays
            ' open, and the next click is counted as another attempt.
            If ACTisOpen() Then
                MessageBox.Show("Please close ACT! before continuing.", "Uninstall", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.Show()
            Else
                ' Hiding first keeps the dialog out of view while Uninstall starts the
                ' uninstaller. Close then ends ShowDialog in Main.
                Me.Hide()
                Uninstall()
                Me.Close()
            End If
        End If
    End Sub
    Private Function ACTisOpen() As Boolean
        Dim prs() As Process = Process.GetProcesses
        Dim p As Process   'current process being checked 

        For Each p In prs
            ' ProcessName carries no ".exe" extension, and lowering it makes the comparison
            ' case-insensitive.
            If p.ProcessName.ToLower = "act7" Then Return True
        Next
        Return False
    End Function
End Class
