''' <summary>
''' Sets the password (ChangePassword False) or changes it (True: the current password is asked
''' first). The new password is typed twice; ReturnedValue holds it after OK.
''' </summary>
Public Class frmPassword
    Inherits Form

    ''' <summary>
    ''' Only compared when the dialog was opened to change the password; in set mode it is stored
    ''' but never read.
    ''' </summary>
    Private ReadOnly m_sOldPassword As String
    Private ReadOnly m_bChange As Boolean
    Friend WithEvents txtCurrent As New TextBox With {.Name = "txtCurrent", .PasswordChar = "*"c}
    Friend WithEvents txtNew As New TextBox With {.Name = "txtNew", .PasswordChar = "*"c}
    Friend WithEvents txtConfirm As New TextBox With {.Name = "txtConfirm", .PasswordChar = "*"c}
    Friend WithEvents btnOK As New Button With {.Name = "btnOK", .Text = "OK"}
    Friend WithEvents btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel}
    ''' <summary>
    ''' Stays Nothing after Cancel or closing the window; it is set only when every check at OK
    ''' passes.
    ''' </summary>
    Public ReturnedValue As String

    Public Sub New(ByVal ChangePassword As Boolean, ByVal OldPassword As String)
        m_bChange = ChangePassword
        m_sOldPassword = OldPassword
        Text = If(ChangePassword, "Change password", "Set password")
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(320, 130)
        Dim Layout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2}
        ' The two-column table places each label beside its box; in change mode the
        ' current-password row comes first, and the OK and Cancel buttons share the last row.
        If ChangePassword Then Layout.Controls.AddRange(New Control() {New Label With {.Text = "Current password:", .AutoSize = True}, txtCurrent})
        Layout.Controls.AddRange(New Control() {New Label With {.Text = "New password:", .AutoSize = True}, txtNew,
                                                New Label With {.Text = "Confirm password:", .AutoSize = True}, txtConfirm, btnOK, btnCancel})
        Controls.Add(Layout)
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' A failed check shows a message and leaves DialogResult unset, so the dialog stays open
        ' for another try, since btnOK has no DialogResult of its own. Two empty new-password
        ' boxes match, so an empty password can be returned.
        If m_bChange AndAlso txtCurrent.Text <> m_sOldPassword Then
            MessageBox.Show("The current password is not correct.", cAppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf txtNew.Text <> txtConfirm.Text Then
            MessageBox.Show("The new password and its confirmation do not match.", cAppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            ReturnedValue = txtNew.Text
            ' Setting DialogResult closes a dialog shown with ShowDialog, which then returns OK.
            DialogResult = DialogResult.OK
        End If
    End Sub
End Class
