' Lets the user assign a scheme to each user listed in lvwUsers, editing the Scheme cell through
' cboFloating, a combo box positioned over the clicked cell. On load, Populate_lvwUsers rebuilds
' the rows from the users list and the shared UsersData and Schemes collections, and
' Populate_cboFloating fills the combo from Schemes. A selection in the combo writes straight into
' the cell held in the form-level lvItem. OK runs SaveData, which writes the password and the
' ID/scheme pairs to sUsersFile and the column widths to the registry.
Option Explicit On 

Imports System.IO
Imports Microsoft.Win32

Public Class frmMain

    ''' <summary>
    ''' Index of the Scheme column (ID=0, User=1, Scheme=2); the combo overlays this column, and
    ''' SaveData reads the scheme from it.
    ''' </summary>
    Public cColumnWithCombo As Integer = 2
    ''' <summary>
    ''' Row whose Scheme cell the combo is editing; set by lvwUsers_MouseUp and read by the combo's
    ''' Escape and selection handlers.
    ''' </summary>
    Dim lvItem As ListViewItem

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledException
        AddHandler Application.ThreadException, AddressOf GlobalExceptionControl

        ' Rows are built before the combo is filled; both read the shared Schemes collection.
        Populate_lvwUsers()
        Populate_cboFloating()

        ' If sPassword is still empty at this point, it falls back to "Password".
        If sPassword = "" OrElse IsNothing(sPassword) Then sPassword = "Password"

        Key = Registry.CurrentUser.CreateSubKey(cAppKey & "\Application")

        ' Column 0 holds the user ID and is hidden at width 0, but SaveData still reads it.
        ' Registry values ColWidth0, ColWidth1 and so on map to columns 1, 2 and onward, with a
        ' default of 106.
        lvwUsers.Columns(0).Width = 0
        For i As Integer = 1 To lvwUsers.Columns.Count - 1
            lvwUsers.Columns(i).Width = Key.GetValue("ColWidth" & CStr(i - 1), "106")
        Next

    End Sub
    Private Sub mnuManageSchemes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuManageSchemes.Click

        Dim frmSchemes As New frmSchemes("")

        frmSchemes.ShowDialog()

        Populate_cboFloating()

        ' Rows are reloaded so that any cell naming a deleted scheme shows empty, because
        ' Populate_lvwUsers only keeps names still found in Schemes.
        If frmSchemes.bSchemesDeleted Then
            btnCancel.Enabled = False
            Populate_lvwUsers()
        End If

    End Sub
    Private Sub cboFloating_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboFloating.KeyPress

        Select Case e.KeyChar
            Case Chr(27) ' Escape
                ' Escape puts the combo text back to the cell's current text before hiding the
                ' combo.
                cboFloating.Text = lvItem.SubItems(cColumnWithCombo).Text
                cboFloating.Visible = False
            Case Chr(13)
                cboFloating.Visible = False
        End Select

    End Sub
    Private Sub lvwUsers_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwUsers.MouseUp

        Dim iX, iY As Integer
        ' iX is the left edge of the Scheme column, the sum of the widths before it. With ID=0 and
        ' User=106, iX is 106, so a click at X below 106 is ignored.
        For iY = 0 To cColumnWithCombo - 1
            iX = iX + lvwUsers.Columns(iY).Width
        Next

        If e.X < iX Then Exit Sub

        lvItem = lvwUsers.GetItemAt(e.X, e.Y)

        If IsNothing(lvItem) Then Exit Sub 'without being on a column

        Dim rBounds As Rectangle = lvItem.Bounds
        Dim rSubItem As New Rectangle(iX, rBounds.Y, lvwUsers.Columns(cColumnWithCombo).Width, rBounds.Height)
        Dim rIntersect As Rectangle = rSubItem

        If rIntersect.Left + lvwUsers.Columns(cColumnWithCombo).Width < 0 Then Exit Sub
        If rIntersect.Left < 0 Then 'scrolled to the left
            If rIntersect.Left + lvwUsers.Columns(cColumnWithCombo).Width > lvwUsers.Width Then
                rIntersect.Width = lvwUsers.Width
                rIntersect.X = 0
            Else
                rIntersect.Width = lvwUsers.Columns(cColumnWithCombo).Width + rIntersect.Left
                rIntersect.X = iX
            End If
        Else 'at original position, or scrolled to the right
            ' The cell is clipped when it runs past the list's right edge. For example, with
            ' iX=106, a column width of 106 and a list width of 200, the width becomes
            ' 106+(200-106-106)=94.
            If iX + lvwUsers.Columns(cColumnWithCombo).Width > lvwUsers.Width Then
                rIntersect.Width = lvwUsers.Columns(cColumnWithCombo).Width + _
                    (lvwUsers.Width - iX - lvwUsers.Columns(cColumnWithCombo).Width)
            Else
            End If
        End If

        ' Converts list-relative coordinates to form coordinates, with a small inset so the combo
        ' sits inside the cell. In the example above, the final width is 90.
        rIntersect.Y = rIntersect.Y + lvwUsers.Top + 4
        rIntersect.X = rIntersect.X + lvwUsers.Left + 5
        rIntersect.Width = rIntersect.Width - 4
        rIntersect.Height = rIntersect.Height - 3
        cboFloating.Bounds = rIntersect

        Try
            cboFloating.Text = lvItem.SubItems(cColumnWithCombo).Text
            cboFloating.Text = Trim(cboFloating.Text)
        Catch ex As Exception
            cboFloating.Text = ""
        End Try

        cboFloating.Visible = True
        cboFloating.BringToFront()
        cboFloating.Focus()

    End Sub

    Private Sub lvwUsers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwUsers.Click

        cboFloating.Visible = False

    End Sub

    Private Sub lvwUsers_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) _
        Handles lvwUsers.ColumnClick

        cboFloating.Visible = False

    End Sub

    Private Sub cboFloating_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFloating.Leave

        cboFloating.Visible = False

    End Sub
    Private Sub cboFloating_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFloating.SelectedIndexChanged

        ' Choosing cNone clears the cell, so SaveData writes that user as "ID|" with nothing after
        ' the bar.
        If cboFloating.Text = cNone Then
            lvItem.SubItems(cColumnWithCombo).Text = ""
        Else
            lvItem.SubItems(cColumnWithCombo).Text = cboFloating.Text
        End If

    End Sub
    Private Sub Populate_lvwUsers()

        Dim lvItem As ListViewItem
        Dim User As Act.Framework.Users.User

        ReadUsersfile()

        lstUsers.Items.Clear()
        lstUsers.Populate(ACTAPP)

        'Insert usernames in 'Users' listview.
        lvwUsers.Items.Clear()
        For i As Integer = 0 To lstUsers.Items.Count - 1
            User = lstUsers.Items(i)
            lvItem = New ListViewItem(User.ID.ToString)
            lvItem.SubItems.Add(User.DisplayName)

            ' UsersData is keyed by the user ID as a string. A stored scheme is shown only if
            ' Schemes still contains it; otherwise the cell is empty.
            If UsersData.Contains(User.ID.ToString) Then

                If Schemes.ContainsKey(UsersData(User.ID.ToString)) Then
                    lvItem.SubItems.Add(UsersData(User.ID.ToString))
                Else
                    lvItem.SubItems.Add("")
                End If

            Else
                lvItem.SubItems.Add("")
            End If

            lvwUsers.Items.Add(lvItem)
        Next

    End Sub
    Private Sub Populate_cboFloating()
        Dim SchemeEnumerator As IEnumerator

        SchemeEnumerator = Schemes.Keys.GetEnumerator

        ' Add schemes to 'cboFloating' drop-down list-box.
        cboFloating.Items.Clear()
        ' cNone is always the first entry, followed by the keys of Schemes in enumeration order.
        cboFloating.Items.Add(cNone)
        While SchemeEnumerator.MoveNext()
            cboFloating.Items.Add(SchemeEnumerator.Current)
        End While

    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
      Handles btnCancel.Click

        Me.Close()

    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        SaveData()
        Me.Close()

    End Sub
    Private Sub SaveData()

        ' Save users/schemes/options data into users file.
        Dim iIndex As Integer
        Dim sUsersDataString As String
        Dim WriteStream As System.IO.FileStream
        Dim WriteBinary As System.IO.BinaryWriter

        ' If no password is set, the user must enter one or the save is abandoned before anything
        ' is written.
        If sPassword Is Nothing OrElse sPassword = "" Then
            Dim frmPassword As New frmPassword(False, "")
            If frmPassword.ShowDialog = DialogResult.OK Then
                sPassword = frmPassword.ReturnedValue
            Else
                MessageBox.Show("Save operation aborted. No password set.", cAppName, _
                      MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        End If

        ' Builds "ID|scheme" pairs joined by Chr(1). For example, users 5 (scheme A) and 7 (no
        ' scheme) give "5|A" & Chr(1) & "7|".
        For iIndex = 0 To lvwUsers.Items.Count - 1
            If sUsersDataString Is Nothing Then
                sUsersDataString = lvwUsers.Items(iIndex).SubItems(0).Text & "|" & lvwUsers.Items(iIndex).SubItems(cColumnWithCombo).Text
            Else
                sUsersDataString = sUsersDataString & Chr(1) & _
                  lvwUsers.Items(iIndex).SubItems(0).Text & "|" & lvwUsers.Items(iIndex).SubItems(cColumnWithCombo).Text
            End If
        Next iIndex

        ' FileMode.Create replaces any existing file. BinaryWriter stores each string with a
        ' length prefix, the password first and then the pairs, each passed through EncryptString.
        WriteStream = New FileStream(sUsersFile, FileMode.Create)
        WriteBinary = New BinaryWriter(WriteStream)
        WriteBinary.Write(EncryptString(sPassword))
        WriteBinary.Write(EncryptString(sUsersDataString))
        WriteBinary.Flush()
        WriteBinary.Close()

        Key = Registry.CurrentUser.CreateSubKey(cAppKey & "\Application")

        ' Writes the same ColWidth names that frmMain_Load reads, so the column widths persist
        ' across runs.
        For iIndex = 1 To lvwUsers.Columns.Count - 1
            Key.SetValue("ColWidth" & CStr(iIndex - 1), lvwUsers.Columns(iIndex).Width)
        Next

    End Sub
    Private Sub mnuPassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles mnuPassword.Click

        Dim frmPassword As New frmPassword(True, sPassword)
        If frmPassword.ShowDialog = DialogResult.OK Then
            ' SavePassword is called only when the returned value differs from the current
            ' password.
            If sPassword <> frmPassword.ReturnedValue Then
                sPassword = frmPassword.ReturnedValue
                SavePassword(sPassword)
            End If
        End If

    End Sub

    Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click

        Dim frmAbout As New FormAboutReg(cAppName, cAppVersion, ExpReg)


        If frmAbout.ShowDialog = DialogResult.OK Then
            If ExpReg.Registered Then
                MessageBox.Show("Congratulations. You are now registered." & Chr(13) & Chr(10) & _
                  "Please restart the program and enjoy it!")
                ' The registration is stored under the Registration subkey, with the user name as
                ' the value name and the code as its data.
                Dim SubKey As RegistryKey = Registry.CurrentUser.CreateSubKey(cAppKey & "\Registration")
                SubKey.SetValue(ExpReg.Username, ExpReg.RegCode)
                Me.DialogResult = DialogResult.Yes

            Else
                MessageBox.Show("The registration number entered is not valid for your current username.")
            End If
        End If

    End Sub

    Private Sub mnuManual_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuManual.Click
        Try
            ' Process.Start opens the PDF with the viewer the shell associates with that file
            ' type. Any exception, such as a missing file, ends in the error message.
            Process.Start(cAppPath & "\Manual_AdvMenuManagement2006.pdf")
        Catch ex As Exception
            MessageBox.Show("Unable to locate the User's manual or Adobe Reader is not installed on this machine.", cAppName, _
            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
