''' <summary>Shows the program's name and version and takes a user name and registration code into the registration info.</summary>
Public Class FormAboutReg
    Inherits Form

    ''' <summary>
    ''' Written only by btnOK_Click; the caller keeps the same object and can read Username and
    ''' RegCode after the dialog returns OK.
    ''' </summary>
    Private ReadOnly m_Reg As FenmelixRegistrationInfo
    Friend WithEvents txtUsername As New TextBox With {.Name = "txtUsername", .Width = 180}
    Friend WithEvents txtCode As New TextBox With {.Name = "txtCode", .Width = 180}
    Friend WithEvents btnOK As New Button With {.Name = "btnOK", .Text = "OK"}
    ''' <summary>
    ''' Set as CancelButton with DialogResult.Cancel, so Escape or this button closes a modal dialog
    ''' without touching m_Reg.
    ''' </summary>
    Friend WithEvents btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel}

    Public Sub New(ByVal AppName As String, ByVal Version As String, ByVal Registration As FenmelixRegistrationInfo)
        m_Reg = Registration
        Text = "About " & AppName
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(360, 150)
        ' With two columns the panel fills cells left to right, so the controls pair up: name and
        ' version, each label with its box, then OK beside Cancel.
        Dim Layout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2}
        Layout.Controls.AddRange(New Control() {New Label With {.Name = "lblName", .Text = AppName, .AutoSize = True}, New Label With {.Name = "lblVersion", .Text = "Version " & Version, .AutoSize = True},
                                                New Label With {.Text = "User name:", .AutoSize = True}, txtUsername,
                                                New Label With {.Text = "Registration code:", .AutoSize = True}, txtCode, btnOK, btnCancel})
        Controls.Add(Layout)
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    ''' <summary>
    ''' Copies both texts unchecked; setting DialogResult closes the form when it was shown modally.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        m_Reg.Username = txtUsername.Text
        m_Reg.RegCode = txtCode.Text
        DialogResult = DialogResult.OK
    End Sub
End Class
