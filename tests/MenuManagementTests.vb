Imports System.IO
Imports Act.UI

''' <summary>001's configuration windows, opened from the host's Tools command.</summary>
Public Class MenuManagementTests
    Inherits MenuManagementHost

    ''' <summary>In frmSchemes (opened from frmMain), creates a scheme that unchecks those commands, saves it and closes both with OK.</summary>
    Private Shared Function CreateScheme(ByVal Script As Dialogs, ByVal sName As String, ByVal sCategory As String, ByVal sCommand As String, ByVal sRightClickCategory As String, ByVal sRightClickCommand As String) As Dialogs
        ' The first step acts on frmMain: it clicks the first command of its first menu, which
        ' opens the schemes window handled by the second step. btnOK on frmMain is clicked only
        ' once that command's call has returned.
        Return Script.Window(MenuThen(0, 0, "btnOK")).Window(Sub(f)
                                                 Dim cboSchemes As ComboBox = Dialogs.Find(Of ComboBox)(f, "cboSchemes")
                                                 ' The last item of cboSchemes is the new-scheme
                                                 ' entry; SchemeIsSavedOnlyUnderANameOfItsOwn sees it
                                                 ' as "Create new scheme".
                                                 cboSchemes.SelectedIndex = cboSchemes.Items.Count - 1
                                                 ' SetCheck picks the category first, then unchecks
                                                 ' the command in the list that belongs to that
                                                 ' category.
                                                 SetCheck(f, "lstCategories", sCategory, "lstCommands", sCommand, False)
                                                 SetCheck(f, "lstRightClickCategories", sRightClickCategory, "lstRightClickCommands", sRightClickCommand, False)
                                                 Dialogs.Find(Of TextBox)(f, "txtName").Text = sName
                                                 ' Saving before OK leaves no unsaved change.
                                                 ' Otherwise OK would raise a save prompt that no
                                                 ' step answers, and Run would fail.
                                                 Click(f, "btnSave")
                                                 Click(f, "btnOK")
                                             End Sub)
    End Function

    ''' <summary>On frmMain: clicks that command of its menu bar, then that button.</summary>
    Private Shared Function MenuThen(ByVal iMenu As Integer, ByVal iItem As Integer, ByVal sButton As String) As Action(Of Form)
        ' The returned step runs on the form that Dialogs hands it, from its timer on the test
        ' thread.
        Return Sub(f)
                   ClickMenu(f, iMenu, iItem)
                   Click(f, sButton)
               End Sub
    End Function

    ''' <summary>
    ''' The category is selected by its text, and then the command's index is found by its shown
    ''' text. If the text is not in the list, IndexOf gives -1 and SetItemChecked throws.
    ''' </summary>
    Private Shared Sub SetCheck(ByVal f As Form, ByVal sCategories As String, ByVal sCategory As String, ByVal sCommands As String, ByVal sCommand As String, ByVal bChecked As Boolean)
        Dialogs.Find(Of ListBox)(f, sCategories).SelectedItem = sCategory
        Dim Commands As CheckedListBox = Dialogs.Find(Of CheckedListBox)(f, sCommands)
        Commands.SetItemChecked(IndexOf(Commands, sCommand), bChecked)
    End Sub

    Private Shared Function Unchecked(ByVal f As Form, ByVal sCategories As String, ByVal sCategory As String, ByVal sCommands As String) As String()
        Dialogs.Find(Of ListBox)(f, sCategories).SelectedItem = sCategory
        Dim Commands As CheckedListBox = Dialogs.Find(Of CheckedListBox)(f, sCommands)
        ' Returns the shown text of each unchecked item, in list order. For example, if only
        ' "Insert Note" is unchecked under Contacts, the result is {"Insert Note"}.
        Return Enumerable.Range(0, Commands.Items.Count).Where(Function(i) Not Commands.GetItemChecked(i)).Select(Function(i) Commands.GetItemText(Commands.Items(i))).ToArray
    End Function

    <Fact>
    Public Sub ToolsCommandOpensTheUsersList()
        Dim App As ActApplication = StartHost()
        Dim Users As String() = Nothing
        OpenMain(App, New Dialogs().Window(Sub(f)
                                               ' SubItems(1) is the second column of each row.
                                               Users = Dialogs.Find(Of ListView)(f, "lvwUsers").Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text).ToArray
                                               Click(f, "btnCancel")
                                           End Sub))
        ' Assert.Equal compares in order, so the rows must come in this order too.
        Assert.Equal({"Chris Allen", "Dana Brook", "Lee Carter", "Pat Evans", "Sam Doyle"}, Users)
    End Sub

    <Fact>
    Public Sub SchemeIsSavedAndReadBackWithItsCheckMarks()
        Dim App As ActApplication = StartHost()
        ' The first session saves "Sales". The second opens new windows, so the check marks it
        ' reads come from what the first session saved.
        OpenMain(App, CreateScheme(New Dialogs, "Sales", "Contacts", "Insert Note", "Contacts Notes", "Select Users"))
        Dim sMenu As String() = Nothing, sRightClick As String() = Nothing
        ' Cancel on frmMain is clicked after the schemes window closes, and this session makes no
        ' change.
        OpenMain(App, New Dialogs().Window(MenuThen(0, 0, "btnCancel")).Window(Sub(f)
                                                               Dialogs.Find(Of ComboBox)(f, "cboSchemes").SelectedItem = "Sales"
                                                               sMenu = Unchecked(f, "lstCategories", "Contacts", "lstCommands")
                                                               sRightClick = Unchecked(f, "lstRightClickCategories", "Contacts Notes", "lstRightClickCommands")
                                                               Click(f, "btnCancel")
                                                           End Sub))
        Assert.Equal({"Insert Note"}, sMenu)
        Assert.Equal({"Select Users"}, sRightClick)
    End Sub

    <Fact>
    Public Sub SchemeIsSavedOnlyUnderANameOfItsOwn()
        Dim App As ActApplication = StartHost()
        OpenMain(App, CreateScheme(New Dialogs, "Sales", "File", "Close", "Calendar", "Print Calendar"))
        Dim Script As New Dialogs
        Dim sChosen As String = Nothing, sSchemes As String() = Nothing
        ' The first step opens the schemes window through frmMain and clicks OK once it closes.
        ' The four Message steps answer, in order, the prompts that the second step and that final
        ' OK raise: Yes, then OK, then OK, then No.
        OpenMain(App, Script.Window(MenuThen(0, 0, "btnOK")).Window(Sub(f)
                                                             Dim cboSchemes As ComboBox = Dialogs.Find(Of ComboBox)(f, "cboSchemes")
                                                             ' Starts from the new-scheme entry, so unchecking
                                                             ' Cut makes an unsaved, unnamed scheme.
                                                             cboSchemes.SelectedIndex = cboSchemes.Items.Count - 1
                                                             SetCheck(f, "lstCategories", "Edit", "lstCommands", "Cut", False)
                                                             ' This change raises the first message, answered
                                                             ' Yes. The name box is empty, so the second message
                                                             ' refuses the save, and the selection stays on the
                                                             ' new-scheme entry, as sChosen shows.
                                                             cboSchemes.SelectedItem = "Sales"
                                                             sChosen = cboSchemes.Text
                                                             Dialogs.Find(Of TextBox)(f, "txtName").Text = "Sales"
                                                             ' "Sales" already exists, so the third message
                                                             ' refuses this save and no entry is added. That
                                                             ' leaves sSchemes with two items.
                                                             Click(f, "btnSave")
                                                             sSchemes = cboSchemes.Items.Cast(Of String).ToArray
                                                             ' The Cut change is still unsaved, so OK raises the
                                                             ' fourth message. Answering No lets the window close
                                                             ' without saving.
                                                             Click(f, "btnOK")
                                                         End Sub).Message(DialogResult.Yes).Message.Message.Message(DialogResult.No))
        Assert.Equal({"Do you want to save the changes you made to this scheme?", "Please give a name to your new scheme.",
                      "A scheme with this name already exists. Please give another name.", "Do you want to save the changes you made to the current scheme?"}, Script.Messages)
        Assert.Equal("Create new scheme", sChosen)
        Assert.Equal({"Sales", "Create new scheme"}, sSchemes)
    End Sub

    <Fact>
    Public Sub EditsInAnEarlierCategoryAreOfferedForSaving()
        ' Gives the data file one record: the name, a command key, then the separator with no
        ' right-click items after it.
        WriteDataFile("Schemes.dat", "Sales|mnuFile/close" & cSeparator)
        Dim Script As New Dialogs
        OpenMain(StartHost(), Script.Window(MenuThen(0, 0, "btnOK")).Window(Sub(f)
                                                                    Dialogs.Find(Of ComboBox)(f, "cboSchemes").SelectedItem = "Sales"
                                                                    SetCheck(f, "lstCategories", "Edit", "lstCommands", "Cut", False)
                                                                    SetCheck(f, "lstRightClickCategories", "Calendar", "lstRightClickCommands", "Print Calendar", False)
                                                                    ' Both categories are moved away from the ones
                                                                    ' edited before OK. The prompt still appears, and
                                                                    ' the saved record still holds both edits.
                                                                    Dialogs.Find(Of ListBox)(f, "lstCategories").SelectedItem = "File"
                                                                    Dialogs.Find(Of ListBox)(f, "lstRightClickCategories").SelectedItem = "Task List"
                                                                    Click(f, "btnOK")
                                                                End Sub).Message(DialogResult.Yes))
        Assert.Equal({"Do you want to save the changes you made to the current scheme?"}, Script.Messages)
        ' Block 0 is the password and block 1 is the scheme record. Menu commands appear as keys
        ' like "mnuEdit/cut", and right-click items as "Category:Command".
        Dim sScheme As String = ReadDataFile("Schemes.dat")(1)
        Assert.Contains("mnuEdit/cut", sScheme)
        Assert.Contains("Calendar:Print Calendar", sScheme)
    End Sub

    <Fact>
    Public Sub UsersSchemeIsSavedAndReadBack()
        WriteDataFile("Schemes.dat", "Sales|mnuContacts/insertnote" & cSeparator)
        Dim App As ActApplication = StartHost()
        OpenMain(App, New Dialogs().Window(Sub(f)
                                               Dim lvwUsers As ListView = Dialogs.Find(Of ListView)(f, "lvwUsers")
                                               Dim Row As ListViewItem = lvwUsers.Items(1)
                                               ' A ListView has no PerformClick, so its protected
                                               ' OnMouseUp is raised with a left button. Y is two
                                               ' pixels below the top of row 1, and X is column 1's
                                               ' width plus 10.
                                               Raise(lvwUsers, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, lvwUsers.Columns(1).Width + 10, Row.Bounds.Y + 2, 0))
                                               ' The scheme "Sales" is chosen for that row, and
                                               ' btnOK saves it.
                                               Dialogs.Find(Of ComboBox)(f, "cboFloating").SelectedItem = "Sales"
                                               Click(f, "btnOK")
                                           End Sub))
        Dim sScheme As String = Nothing
        OpenMain(App, New Dialogs().Window(Sub(f)
                                               ' SubItems(2), the third column of row 1, shows the
                                               ' scheme read back in the new session.
                                               sScheme = Dialogs.Find(Of ListView)(f, "lvwUsers").Items(1).SubItems(2).Text
                                               Click(f, "btnCancel")
                                           End Sub))
        Assert.Equal("Sales", sScheme)
    End Sub

    <Fact>
    Public Sub ChangedPasswordIsKept()
        Dim App As ActApplication = StartHost()
        Dim Script As New Dialogs
        ' No Message step is queued here, so this change from "Password" to "Secret" must raise no
        ' message box. The same Script is reused below, and Messages keeps adding to it.
        OpenMain(App, Script.Window(MenuThen(0, 1, "btnCancel")).Window(Sub(f) ChangePassword(f, "Password", "Secret", "Secret")))
        OpenMain(App, Script.Window(Sub(f)
                                        ' The password window is opened twice, one after the
                                        ' other. Each ClickMenu returns only once its window is
                                        ' closed, and the steps below answer the two windows in
                                        ' that order.
                                        ClickMenu(f, 0, 1)
                                        ClickMenu(f, 0, 1)
                                        Click(f, "btnCancel")
                                    End Sub).Window(Sub(f)
                                                        ' "Password" is no longer current, so OK raises the
                                                        ' first message. The window stays open, which is why
                                                        ' btnCancel follows.
                                                        ChangePassword(f, "Password", "Other", "Other")
                                                        Click(f, "btnCancel")
                                                    End Sub).Message.Window(Sub(f)
                                                                                ' "New" and "Newer" differ, so this raises the
                                                                                ' second message.
                                                                                ChangePassword(f, "Secret", "New", "Newer")
                                                                                Click(f, "btnCancel")
                                                                            End Sub).Message)
        ' Only these two messages are expected, because the first run raised none.
        Assert.Equal({"The current password is not correct.", "The new password and its confirmation do not match."}, Script.Messages)
    End Sub

    Private Shared Sub ChangePassword(ByVal f As Form, ByVal sCurrent As String, ByVal sNew As String, ByVal sConfirm As String)
        Dialogs.Find(Of TextBox)(f, "txtCurrent").Text = sCurrent
        Dialogs.Find(Of TextBox)(f, "txtNew").Text = sNew
        Dialogs.Find(Of TextBox)(f, "txtConfirm").Text = sConfirm
        ' When OK is refused the window stays open, which is why callers click btnCancel
        ' afterwards.
        Click(f, "btnOK")
    End Sub

    <Fact>
    Public Sub WrongRegistrationCodeIsRefused()
        Dim App As ActApplication = StartHost()
        Dim Script As New Dialogs
        ' The third command of the second menu opens the window that the next step fills with a
        ' name and a twelve-digit code.
        OpenMain(App, Script.Window(MenuThen(1, 2, "btnCancel")).Window(Sub(f)
                                                        Dialogs.Find(Of TextBox)(f, "txtUsername").Text = "Chris Allen"
                                                        Dialogs.Find(Of TextBox)(f, "txtCode").Text = "123456789012"
                                                        Click(f, "btnOK")
                                                    End Sub).Message)
        Assert.Equal({"The registration number entered is not valid for your current username."}, Script.Messages)
    End Sub

    <Fact>
    Public Sub MissingManualIsReported()
        Dim Script As New Dialogs
        ' The first command of the second menu opens no window here, only a message box. That is
        ' why a single Message step follows frmMain's.
        OpenMain(StartHost(), Script.Window(MenuThen(1, 0, "btnCancel")).Message)
        Assert.Equal({"Unable to locate the User's manual or Adobe Reader is not installed on this machine."}, Script.Messages)
    End Sub

    <Fact>
    Public Sub RenamingAndDeletingSchemesRewriteTheSchemes()
        Dim App As ActApplication = StartHost()
        OpenMain(App, CreateScheme(New Dialogs, "Old", "File", "Close", "Calendar", "Print Calendar"))
        Dim sAfterDelete As List(Of String) = Nothing, sAfterRename As String() = Nothing
        OpenMain(App, New Dialogs().Window(MenuThen(0, 0, "btnOK")).Window(Sub(f)
                                                               Dialogs.Find(Of ComboBox)(f, "cboSchemes").SelectedItem = "Old"
                                                               Dim txtName As TextBox = Dialogs.Find(Of TextBox)(f, "txtName")
                                                               txtName.Text = "New"
                                                               ' The text is set in code, so a key-down is raised
                                                               ' as typing would raise it. After Save the list
                                                               ' holds "New" in place of "Old", not both.
                                                               Raise(txtName, "OnKeyDown", New KeyEventArgs(Keys.W))
                                                               Click(f, "btnSave")
                                                               sAfterRename = Dialogs.Find(Of ComboBox)(f, "cboSchemes").Items.Cast(Of String).ToArray
                                                               Click(f, "btnDelete")
                                                               ' The file is read right after Delete and before OK.
                                                               ' Only the password block is left. The one prompt in
                                                               ' this session is answered Yes, and its text is not
                                                               ' checked.
                                                               sAfterDelete = ReadDataFile("Schemes.dat")
                                                               Click(f, "btnOK")
                                                           End Sub).Message(DialogResult.Yes))
        Assert.Equal({"New", "Create new scheme"}, sAfterRename)
        Assert.Equal({"Password"}, sAfterDelete)
    End Sub

    <Fact>
    Public Sub SavedSchemeThatNoLongerExistsShowsBlank()
        ' Users.dat points record "1" at "Gone", and "2" at nothing. Schemes.dat holds the
        ' password block only, with no scheme records.
        WriteDataFile("Users.dat", "1|Gone", "2|")
        WriteDataFile("Schemes.dat")
        Dim sScheme As String = Nothing, Choices As String() = Nothing
        OpenMain(StartHost(), New Dialogs().Window(Sub(f)
                                                       sScheme = Dialogs.Find(Of ListView)(f, "lvwUsers").Items(0).SubItems(2).Text
                                                       Choices = Dialogs.Find(Of ComboBox)(f, "cboFloating").Items.Cast(Of String).ToArray
                                                       Click(f, "btnCancel")
                                                   End Sub))
        ' The missing scheme shows as an empty cell. With no schemes saved, cboFloating offers
        ' only "(none)".
        Assert.Equal("", sScheme)
        Assert.Equal({"(none)"}, Choices)
    End Sub
End Class
