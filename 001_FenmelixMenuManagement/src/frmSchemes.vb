' Lets the user create, rename, edit and delete named schemes, each recording which main menu
' commands and which right-click commands are shown unchecked. A scheme lives in the shared
' Schemes dictionary as one string: the pipe-delimited names of unchecked menu commands, then
' cSepBetweenItemsRightClickItems, then the pipe-delimited full names of unchecked right-click
' items. Choosing a scheme in cboSchemes splits that string into sItemsToUncheck and
' sRightClickItemsToUncheck. The command lists are filled for the chosen category and checked
' against those strings, and leaving a category folds the shown checks back into the strings.
' SaveChanges rewrites the dictionary entry and WriteDataFile writes every scheme to sSchemesFile,
' which happens on OK, on Delete, and on Cancel only when the user keeps saved changes. The
' bLoading, bSkip and bSkipNameClick flags stop event handlers from reacting while the form
' changes its own controls.
Imports System.IO

Public Class frmSchemes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Key in Schemes of the scheme being edited. It is set to "" while "Create new scheme" is
    ''' selected, and SaveChanges removes the entry under this key before adding the renamed one.
    ''' </summary>
    Dim sCurrentScheme As String
    ''' <summary>
    ''' Unchecked menu command names, each wrapped in pipes and tested with InStr on "|name|".
    ''' Unchecking commands A and B yields "|A||B|", so a name is never matched as part of a longer
    ''' name.
    ''' </summary>
    Dim sItemsToUncheck As String
    ''' <summary>
    ''' Same format as sItemsToUncheck, but holding right-click FullName values. GetItemsToUncheck
    ''' makes sure it starts with "|" when a right-click part is stored.
    ''' </summary>
    Dim sRightClickItemsToUncheck As String
    ''' <summary>
    ''' Set when edits have been folded into sItemsToUncheck, or when the name was touched, and not
    ''' yet saved. CheckForChanges treats it as an unsaved change even when the shown checks match
    ''' the strings.
    ''' </summary>
    Dim isDirty As Boolean = False
    Dim isRightClickDirty As Boolean = False
    ''' <summary>
    ''' While True, cboSchemes_SelectedIndexChanged ignores selection changes made by the code
    ''' itself, such as repopulating or reverting the combo.
    ''' </summary>
    Dim bSkip As Boolean = False
    ''' <summary>
    ''' While True, txtName_Click returns at once, so it neither clears the text nor marks the
    ''' scheme dirty.
    ''' </summary>
    Dim bSkipNameClick As Boolean = False
    ''' <summary>
    ''' True only inside Form Load. The DataSource assignments and the combo selection made there
    ''' raise SelectedIndexChanged, and this flag makes the list-filling code exit. As a result, the
    ''' command lists stay empty until the user picks a category or a scheme.
    ''' </summary>
    Dim bLoading As Boolean = False
    ''' <summary>
    ''' Scratch references reused by the compare and fold loops; nothing depends on their value
    ''' between calls.
    ''' </summary>
    Dim ItemMenu As clsMenuItem
    Dim RightClickItemMenu As clsRightClickMenuItem
    ''' <summary>
    ''' Always added as the last combo entry and stands for a blank scheme. WriteDataFile skips this
    ''' key, so it never reaches the file.
    ''' </summary>
    Dim cNewItem As String = "Create new scheme"
    ''' <summary>
    ''' Placeholder shown in txtName for a new scheme. NameIsValid rejects it like an empty name.
    ''' </summary>
    Dim cTypeAName As String = "<Type a name>"
    ''' <summary>
    ''' Set by every SaveChanges call. It makes Cancel ask whether to drop the saves or write them
    ''' to the file.
    ''' </summary>
    Dim bHasSavedChanges As Boolean = False
    ''' <summary>
    ''' Public flag set after a deletion. The deletion is written to the file at once, so it stands
    ''' whatever result the dialog closes with.
    ''' </summary>
    Public bSchemesDeleted As Boolean = False

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' curScheme names the scheme to preselect when the form loads. A value that is Nothing, or
    ''' matches no entry, leaves the combo with no selection.
    ''' </summary>
    Public Sub New(ByVal curScheme As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        sCurrentScheme = curScheme
    End Sub

#End Region

    Private Sub frmSchemes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bLoading = True
        Populate_lstCategories()
        Populate_lstRightClickCategories()
        ' Besides filling the combo, this loads the uncheck strings for sCurrentScheme through
        ' GetItemsToUncheck, so they are ready when the first category is shown.
        Populate_cboSchemes(sCurrentScheme)
        cboSchemes.Focus()
        bLoading = False
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'Changes should have already been saved with btnSave_Click, but just in case:
        If CheckForChanges() Then
            Dim dlgResult As DialogResult = MessageBox.Show("Do you want to save the changes you made to the current scheme?", cAppName, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If dlgResult = DialogResult.Yes Then
                ' With an invalid name the form stays open and nothing is written. NameIsValid has
                ' already told the user why.
                If Not NameIsValid() Then
                    Exit Sub
                Else
                    ' Saved under the name in txtName. Populate_cboSchemes then reselects that
                    ' name in the combo.
                    SaveChanges(txtName.Text)
                    btnSave.Enabled = False
                    btnDelete.Enabled = True
                End If
            End If
        End If

        ' The file is written even when nothing changed, so it holds the Schemes dictionary as it
        ' stands when OK closes the form.
        WriteDataFile()
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' bHasSavedChanges only covers saves made since the dialog opened. A deletion has already
        ' been written to the file and cannot be undone by Cancel.
        If bHasSavedChanges Then
            Dim dlgResult As DialogResult = MessageBox.Show("Do you want to cancel all changes made?", cAppName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            If dlgResult = Windows.Forms.DialogResult.Yes Then
                ' This path closes without writing sSchemesFile.
                Me.DialogResult = DialogResult.Cancel
                Me.Close()
                Exit Sub
            Else
                ' Keeping the changes writes the file here. The form then closes with OK below.
                WriteDataFile()
                Me.DialogResult = DialogResult.OK
            End If
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the combo from the Schemes keys, adds cNewItem last, and selects value if it is
    ''' found. Keys pass through cboSchemesSorted first and are copied from there, so the combo
    ''' shows them in that list's order. If value is Nothing or not found, no entry is selected and
    ''' the uncheck strings are left as they were.
    ''' </summary>
    Private Sub Populate_cboSchemes(ByVal value As String)
        Dim i As Integer
        Dim dEntry As DictionaryEntry

        ' Clearing is wrapped so that any failure is ignored and the rebuild still goes on.
        Try
            cboSchemes.Items.Clear()
        Catch ex As Exception

        End Try
        Try
            cboSchemesSorted.Items.Clear()
        Catch ex As Exception

        End Try

        If Schemes.Count > 0 Then
            For Each dEntry In Schemes
                cboSchemesSorted.Items.Add(dEntry.Key.ToString)
            Next
        End If

        For i = 0 To cboSchemesSorted.Items.Count - 1
            cboSchemes.Items.Add(cboSchemesSorted.Items(i))
        Next
        cboSchemes.Items.Add(cNewItem)

        ' Setting SelectedIndex raises cboSchemes_SelectedIndexChanged. Callers that must not
        ' re-run that handler set bSkip or bLoading first.
        cboSchemes.SelectedIndex = -1
        If Not value Is Nothing Then
            For i = 0 To cboSchemes.Items.Count - 1
                If cboSchemes.Items(i).ToString = value Then
                    cboSchemes.SelectedIndex = i
                    ' Selecting the cNewItem entry leaves txtName as it is. Any other match copies
                    ' the scheme name into it.
                    If Not cboSchemes.Text = cNewItem Then
                        txtName.Text = value
                    End If
                    GetItemsToUncheck(value)
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Splits the stored value of Schemes(value) on cSepBetweenItemsRightClickItems. Part 0 becomes
    ''' sItemsToUncheck and part 1 becomes sRightClickItemsToUncheck. A right-click part such as
    ''' "X|" gets a leading pipe and becomes "|X|", so its first entry can be matched as "|X|". If
    ''' the stored value has no separator, reading part 1 throws, the error is ignored, and
    ''' sRightClickItemsToUncheck keeps its previous content.
    ''' </summary>
    Private Sub GetItemsToUncheck(ByVal value As String)
        'Gets the commands to uncheck in the lists -- the first element in the array
        'and then read all the right-click commands to show -- the second element in the array.

        Dim sItemsFromDict() As String
        sItemsFromDict = Split(Schemes(value), cSepBetweenItemsRightClickItems)
        sItemsToUncheck = sItemsFromDict(0)

        Try
            ' Mid(..., 1, 1) is the first character of the right-click part.
            If Not Mid(sItemsFromDict(1), 1, 1) = "|" Then
                sRightClickItemsToUncheck = "|" & sItemsFromDict(1)
            Else
                sRightClickItemsToUncheck = sItemsFromDict(1)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Twelve fixed category names. Each is compared with the Category of the application's menu
    ''' items in Populate_lstCommands. Binding the DataSource selects the first entry and raises
    ''' SelectedIndexChanged.
    ''' </summary>
    Private Sub Populate_lstCategories()
        Dim sCategories() As String = {"File", "Edit", "View", "Lookup", "Contacts", "Groups", "Companies", "Schedule", "Write", "Reports", "Tools", "Help"}
        lstCategories.DataSource = sCategories

    End Sub

    ''' <summary>
    ''' Each name must match a Case label in Populate_lstRightClickCommands. A name with no matching
    ''' label would show an empty command list.
    ''' </summary>
    Private Sub Populate_lstRightClickCategories()
        Dim sCategories() As String = {"Contacts Layout", "Contacts Notes", "Contacts History", _
                                       "Contacts Activities", "Contacts Opportunities", "Contacts Groups", _
                                       "Contacts Companies", "Contacts Secondary Contacts", _
                                       "Contacts Documents", "ViewBar", _
                                       "Companies Layout", "Companies Contacts", "Companies Notes", "Companies History", _
                                       "Companies Activities", "Companies Opportunities", "Companies Documents", _
                                       "Groups Layout", "Groups Contacts", "Groups Notes", "Groups History", _
                                       "Groups Activities", "Groups Opportunities", "Groups Documents", _
                                       "Contact List", "Group List", "Company List", "Calendar", "Task List", "Opportunity List"}
        lstRightClickCategories.DataSource = sCategories

    End Sub
    ''' <summary>
    ''' Fills lstCommands with a clsMenuItem for each application menu item in Category. Each item
    ''' is checked unless "|Name|" occurs in sItemsToUncheck, so commands missing from the string
    ''' show checked.
    ''' </summary>
    Private Sub Populate_lstCommands(ByVal Category As String)
        If bLoading Then Exit Sub

        lstCommands.Items.Clear()

        Dim iItemIdx As Integer
        Dim itmMenuItem As clsMenuItem

        ' Companies commands are taken from the Groups category items whose Name contains
        ' "/company". For example, an item named "x/company" in Groups is listed under Companies
        ' and left out of Groups.
        If Category = "Companies" Then
            For iItemIdx = 0 To ACTAPP.MenuToolbarManager.Items.Count - 1
                If ACTAPP.MenuToolbarManager.Items(iItemIdx).Category = "Groups" Then
                    itmMenuItem = New clsMenuItem(ACTAPP.MenuToolbarManager.Items(iItemIdx))
                    If ACTAPP.MenuToolbarManager.Items(iItemIdx).Name.IndexOf("/company") > -1 Then
                        lstCommands.Items.Add(itmMenuItem, _
                            InStr(sItemsToUncheck, "|" & ACTAPP.MenuToolbarManager.Items(iItemIdx).Name & "|") = 0)
                    End If
                End If
            Next
            ' Falls back to items whose own Category is "Companies" only when the Groups category
            ' supplied none.
            If lstCommands.Items.Count = 0 Then
                For iItemIdx = 0 To ACTAPP.MenuToolbarManager.Items.Count - 1
                    If ACTAPP.MenuToolbarManager.Items(iItemIdx).Category = Category Then
                        itmMenuItem = New clsMenuItem(ACTAPP.MenuToolbarManager.Items(iItemIdx))
                        lstCommands.Items.Add(itmMenuItem, _
                            InStr(sItemsToUncheck, "|" & ACTAPP.MenuToolbarManager.Items(iItemIdx).Name & "|") = 0)
                    End If
                Next
            End If
        ElseIf Category = "Groups" Then
            ' The mirror of the Companies case: Groups shows only its items without "/company", so
            ' no item is listed under both categories.
            For iItemIdx = 0 To ACTAPP.MenuToolbarManager.Items.Count - 1
                If ACTAPP.MenuToolbarManager.Items(iItemIdx).Category = Category Then
                    itmMenuItem = New clsMenuItem(ACTAPP.MenuToolbarManager.Items(iItemIdx))
                    If ACTAPP.MenuToolbarManager.Items(iItemIdx).Name.IndexOf("/company") = -1 Then
                        'Do not add item to list (used to omit "Company Groups Only" footer
                        'when in Groups & displaying commands for Companies)
                        lstCommands.Items.Add(itmMenuItem, _
                            InStr(sItemsToUncheck, "|" & ACTAPP.MenuToolbarManager.Items(iItemIdx).Name & "|") = 0)
                    End If
                End If
            Next
        Else
            ' Every other category lists the items whose Category equals the selected name.
            For iItemIdx = 0 To ACTAPP.MenuToolbarManager.Items.Count - 1
                If ACTAPP.MenuToolbarManager.Items(iItemIdx).Category = Category Then
                    itmMenuItem = New clsMenuItem(ACTAPP.MenuToolbarManager.Items(iItemIdx))
                    lstCommands.Items.Add(itmMenuItem, _
                        InStr(sItemsToUncheck, "|" & ACTAPP.MenuToolbarManager.Items(iItemIdx).Name & "|") = 0)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills lstRightClickCommands with a fixed set of entries for each right-click category, each
    ''' checked through AddRightClickItem. ViewBar adds its fixed entries and then one entry per
    ''' element of nb.SubItems, named by that element's Text. A category with no Case leaves the
    ''' list empty.
    ''' </summary>
    Private Sub Populate_lstRightClickCommands(ByVal Category As String)
        If bLoading Then Exit Sub

        lstRightClickCommands.Items.Clear()

        Dim iItemIdx As Integer
        Dim nb As Fenmelix.UI.clsNavBar

        Select Case Category
            Case "Contacts Layout"
                AddRightClickItem(Category, "Company Link Button")
                AddRightClickItem(Category, "Print Contact")
                AddRightClickItem(Category, "View Groups/Companies Button")
            ' One Case line serves several categories, so those categories get the same entries
            ' under their own Category.
            Case "Contacts Notes", "Companies Notes", "Groups Notes"
                AddRightClickItem(Category, "Delete Selected")
                AddRightClickItem(Category, "Filter Notes")
                AddRightClickItem(Category, "Customize Columns")
                AddRightClickItem(Category, "Print Notes")
                AddRightClickItem(Category, "Select Users")
                AddRightClickItem(Category, "Dates Dropdown")
                AddRightClickItem(Category, "Show Private")
            Case "Contacts History", "Companies History", "Groups History"
                AddRightClickItem(Category, "Delete Selected")
                AddRightClickItem(Category, "Filter History")
                AddRightClickItem(Category, "Print History")
                AddRightClickItem(Category, "Select Users")
                AddRightClickItem(Category, "Customize Columns")
                AddRightClickItem(Category, "Show Private")
            Case "Contacts Activities"
                AddRightClickItem(Category, "View Details")
                AddRightClickItem(Category, "Clear Multiple Activities")
                AddRightClickItem(Category, "Erase Activity")
                AddRightClickItem(Category, "Go to Contact")
                AddRightClickItem(Category, "Create Lookup")
                AddRightClickItem(Category, "Filter Activities")
                AddRightClickItem(Category, "Print Activities")
                AddRightClickItem(Category, "Select Users")
                AddRightClickItem(Category, "Customize Columns")
                AddRightClickItem(Category, "Show Private")
                AddRightClickItem(Category, "Show Cleared")
                AddRightClickItem(Category, "Only Show Timeless")
            Case "Contacts Opportunities"
                AddRightClickItem(Category, "Filter Opportunities")
                AddRightClickItem(Category, "Print Opportunities")
                AddRightClickItem(Category, "Customize Columns")
                AddRightClickItem(Category, "Show Private")
            Case "Contacts Groups"
                AddRightClickItem(Category, "Print Group List")
                AddRightClickItem(Category, "Customize Columns")
            Case "Contacts Companies"
                AddRightClickItem(Category, "Print Company List")
                AddRightClickItem(Category, "Customize Columns")
            Case "Contacts Secondary Contacts"
                AddRightClickItem(Category, "Duplicate Secondary Contact")
                AddRightClickItem(Category, "Edit Secondary Contact")
                AddRightClickItem(Category, "Delete Secondary Contact")
                AddRightClickItem(Category, "Promote Secondary Contact")
                AddRightClickItem(Category, "Print Secondary Contact")
                AddRightClickItem(Category, "Customize Columns")
            Case "Contacts Documents", "Companies Documents", "Groups Documents"
                AddRightClickItem(Category, "Add Document")
                AddRightClickItem(Category, "Remove Document")
                AddRightClickItem(Category, "Edit Document")
                AddRightClickItem(Category, "Map to Excel")
            Case "Companies Layout"
                AddRightClickItem(Category, "Print Company")
                AddRightClickItem(Category, "View Groups/Companies Button")
            Case "Companies Contacts"
                AddRightClickItem(Category, "Schedule")
                AddRightClickItem(Category, "Call")
                AddRightClickItem(Category, "Meeting")
                AddRightClickItem(Category, "To-Do")
                AddRightClickItem(Category, "Other")
                AddRightClickItem(Category, "Create Lookup")
                AddRightClickItem(Category, "Print Company Members")
                AddRightClickItem(Category, "Customize Columns")
            Case "Groups Layout"
                AddRightClickItem(Category, "Print Group")
                AddRightClickItem(Category, "View Groups/Companies Button")
            Case "Groups Contacts"
                AddRightClickItem(Category, "Schedule")
                AddRightClickItem(Category, "Call")
                AddRightClickItem(Category, "Meeting")
                AddRightClickItem(Category, "To-Do")
                AddRightClickItem(Category, "Other")
                AddRightClickItem(Category, "Print Group Members")
                AddRightClickItem(Category, "Customize Columns")
            Case "Groups Activities", "Companies Activities"
                AddRightClickItem(Category, "Schedule")
                AddRightClickItem(Category, "Call")
                AddRightClickItem(Category, "Meeting")
                AddRightClickItem(Category, "To-Do")
                AddRightClickItem(Category, "Other")
                AddRightClickItem(Category, "Reschedule Activity")
                AddRightClickItem(Category, "View Details")
                AddRightClickItem(Category, "Send Activity E-mail")
                AddRightClickItem(Category, "Clear Activity")
                AddRightClickItem(Category, "Clear Multiple Activities")
                AddRightClickItem(Category, "Erase Activity")
                AddRightClickItem(Category, "Go to Contact")
                AddRightClickItem(Category, "Create Lookup")
                AddRightClickItem(Category, "Filter Activities")
                AddRightClickItem(Category, "Quick Print")
                AddRightClickItem(Category, "Select Users")
                AddRightClickItem(Category, "Customize Columns")
            Case "Groups Opportunities", "Companies Opportunities"
                AddRightClickItem(Category, "New Opportunity")
                AddRightClickItem(Category, "Edit Opportunity")
                AddRightClickItem(Category, "Delete Opportunity")
                AddRightClickItem(Category, "Close Opportunity")
                AddRightClickItem(Category, "Go to Contact")
                AddRightClickItem(Category, "Create Opportunity Lookup")
                AddRightClickItem(Category, "Filter Opportunities")
                AddRightClickItem(Category, "Print Opportunities")
                AddRightClickItem(Category, "Select Users")
                AddRightClickItem(Category, "Customize Columns")
            Case "Contact List"
                AddRightClickItem(Category, "LookFor Textbox")
                AddRightClickItem(Category, "Edit Mode Checkbox")
                AddRightClickItem(Category, "Enable Tag Mode Checkbox")
                AddRightClickItem(Category, "Omit Selected Contacts")
                AddRightClickItem(Category, "LookUp Selected Contacts")
                AddRightClickItem(Category, "Tag All")
                AddRightClickItem(Category, "Untag All")
                AddRightClickItem(Category, "Print Contact List")
                AddRightClickItem(Category, "Customize Columns")
            Case "Company List"
                AddRightClickItem(Category, "LookFor Textbox")
                AddRightClickItem(Category, "Edit Mode Checkbox")
                AddRightClickItem(Category, "Include Divisions Checkbox")
                AddRightClickItem(Category, "Print Company List")
                AddRightClickItem(Category, "Customize Columns")
            Case "Group List"
                AddRightClickItem(Category, "LookFor Textbox")
                AddRightClickItem(Category, "Edit Mode Checkbox")
                AddRightClickItem(Category, "Include Subgroups Checkbox")
                AddRightClickItem(Category, "Print Group List")
                AddRightClickItem(Category, "Customize Columns")
            Case "Calendar"
                AddRightClickItem(Category, "View Details")
                AddRightClickItem(Category, "Erase Activity")
                AddRightClickItem(Category, "Go to Contact")
                AddRightClickItem(Category, "Create Lookup")
                AddRightClickItem(Category, "Filter Calendar")
                AddRightClickItem(Category, "Print Calendar")
                AddRightClickItem(Category, "Select Users")
                AddRightClickItem(Category, "Show/Hide Filters")
                AddRightClickItem(Category, "Show Private")
                AddRightClickItem(Category, "Show Cleared")
            Case "Task List"
                AddRightClickItem(Category, "View Details")
                AddRightClickItem(Category, "Clear Multiple Activities")
                AddRightClickItem(Category, "Erase Activity")
                AddRightClickItem(Category, "Go to Contact")
                AddRightClickItem(Category, "Create Lookup")
                AddRightClickItem(Category, "Filter Task List")
                AddRightClickItem(Category, "Select Users")
                AddRightClickItem(Category, "Print Task List")
                AddRightClickItem(Category, "Show/Hide Filters")
                AddRightClickItem(Category, "Show Private")
                AddRightClickItem(Category, "Customize Columns")
                AddRightClickItem(Category, "Show Cleared Tasks")
                AddRightClickItem(Category, "Only Show Timeless")
                AddRightClickItem(Category, "Show Outlook Tasks")
            Case "Opportunity List"
                AddRightClickItem(Category, "Go to Contact")
                AddRightClickItem(Category, "Create Lookup")
                AddRightClickItem(Category, "Omit Selected")
                AddRightClickItem(Category, "Lookup Selected")
                AddRightClickItem(Category, "Edit Estimated Close Date")
                AddRightClickItem(Category, "Close Opportunity")
                AddRightClickItem(Category, "View Summary Report")
                AddRightClickItem(Category, "Schedule Follow-up Activity")
                AddRightClickItem(Category, "Export to Excel")
                AddRightClickItem(Category, "Filter Opportunities")
                AddRightClickItem(Category, "Print Opportunity List")
                AddRightClickItem(Category, "Select Users")
                AddRightClickItem(Category, "Show/Hide Filters")
                AddRightClickItem(Category, "Reset Button")
                AddRightClickItem(Category, "Customize Columns")
                AddRightClickItem(Category, "Show Private")
            ' The entries added after the fixed ones come from the application at run time, so
            ' their number can vary.
            Case "ViewBar"
                AddRightClickItem(Category, "Large Icons")
                AddRightClickItem(Category, "Small Icons")
                AddRightClickItem(Category, "Standard Menu")
                AddRightClickItem(Category, "Expanded Menu")
                AddRightClickItem(Category, "Classic Menu")
                AddRightClickItem(Category, "Customize")
                AddRightClickItem(Category, "LayoutButton")
                ' modOtherItems.cv is created on the first ViewBar request and kept, so later
                ' calls reuse it.
                If modOtherItems.cv Is Nothing Then modOtherItems.cv = New Fenmelix.UI.clsContactView(ACTAPP)
                nb = modOtherItems.cv.NavBar
                ' When nb or its SubItems is Nothing, ViewBar shows only the fixed entries above.
                If Not nb Is Nothing Then
                    If Not nb.SubItems Is Nothing Then
                        For iItemIdx = 0 To nb.SubItems.Count - 1
                            AddRightClickItem(Category, nb.SubItems(iItemIdx).Text)
                        Next iItemIdx
                    End If
                End If

        End Select

    End Sub
    ''' <summary>
    ''' Wraps Category and Text in a clsRightClickMenuItem and adds it checked unless "|FullName|"
    ''' occurs in sRightClickItemsToUncheck. A pipe is put in front of the searched string, so a
    ''' FullName at its very start still matches even without a leading pipe.
    ''' </summary>
    Private Sub AddRightClickItem(ByVal Category As String, _
                                  ByVal Text As String)
        Dim rcItemMenu As New clsRightClickMenuItem(Category, Text)
        lstRightClickCommands.Items.Add(rcItemMenu, InStr("|" & sRightClickItemsToUncheck, "|" & rcItemMenu.FullName & "|") = 0)
    End Sub

    ''' <summary>
    ''' lstCommands still shows the previous category here. Its checks must be folded into
    ''' sItemsToUncheck before Populate_lstCommands clears the list, or the edits would be lost.
    ''' </summary>
    Private Sub lstCategories_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCategories.SelectedIndexChanged
        If CheckForChangesInDisplayed() Then
            ModifyItemsToUncheck()
            ' The folded edits are not saved yet, so the scheme stays changed.
            isDirty = True
        End If
        Populate_lstCommands(lstCategories.SelectedItem.ToString)
    End Sub

    ''' <summary>
    ''' Same order as the menu-category handler. ModifyRightClickItemsToUncheck clears
    ''' isRightClickDirty, so the next line sets it again to keep the folded edits counted as
    ''' unsaved.
    ''' </summary>
    Private Sub lstRightClickCategories_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstRightClickCategories.SelectedIndexChanged
        If CheckForRightClickChangesInDisplayed() Then
            ModifyRightClickItemsToUncheck()
            isRightClickDirty = True
        End If
        Populate_lstRightClickCommands(lstRightClickCategories.SelectedItem.ToString)
    End Sub

    ''' <summary>
    ''' Runs on every user change of scheme, in a fixed order. It first offers to save the scheme
    ''' still shown, then loads the new choice or a blank scheme. It then refills both command lists
    ''' for the current categories, enables the editing controls and clears the dirty flags.
    ''' </summary>
    Private Sub cboSchemes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSchemes.SelectedIndexChanged

        If bSkip Then Exit Sub
        If bLoading Then Exit Sub

        If CheckForChanges() Then
            Dim dlgResult As DialogResult = MessageBox.Show("Do you want to save the changes you made to this scheme?", cAppName, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If dlgResult = DialogResult.Yes Then
                If Not NameIsValid() Then
                    ' The scheme being edited stays chosen until it has a name of its own.
                    bSkip = True
                    ' A scheme with no key yet is reselected through the cNewItem entry. bSkip
                    ' keeps this revert from re-running the handler.
                    cboSchemes.SelectedItem = If(sCurrentScheme = "", cNewItem, sCurrentScheme)
                    bSkip = False
                    Exit Sub
                End If
                ' At this point the lists and sCurrentScheme still belong to the previous scheme,
                ' so SaveChanges folds and stores that scheme. Passing cboSchemes.Text makes the
                ' rebuilt combo reselect the newly chosen entry, and bSkip stops that reselection
                ' from re-entering here.
                bSkip = True
                SaveChanges(cboSchemes.Text)
                bSkip = False
            End If
        End If

        ' A named scheme loads its stored strings. For cNewItem both strings are emptied, so every
        ' command shows checked.
        If Not cboSchemes.Text = cNewItem Then
            sCurrentScheme = cboSchemes.Text
            btnDelete.Enabled = True
            txtName.Text = sCurrentScheme
            GetItemsToUncheck(sCurrentScheme)
        Else
            sCurrentScheme = ""
            btnDelete.Enabled = False
            bSkipNameClick = True
            txtName.Text = cTypeAName
            bSkipNameClick = False
            sItemsToUncheck = ""
            sRightClickItemsToUncheck = ""
        End If

        ' Both lists are refilled so their checks reflect the strings just loaded.
        Populate_lstCommands(lstCategories.SelectedItem.ToString)
        Populate_lstRightClickCommands(lstRightClickCategories.SelectedItem.ToString)

        ' Re-enables the controls that btnDelete_Click disables.
        txtName.Enabled = True
        lstCategories.Enabled = True
        lstCommands.Enabled = True
        lstRightClickCommands.Enabled = True
        lstRightClickCategories.Enabled = True
        btnSave.Enabled = False

        ' The shown checks now equal the strings, so nothing is unsaved.
        isDirty = False
        isRightClickDirty = False

    End Sub

    ''' <summary>
    ''' The cheap flag test comes first. Only the categories on screen are then compared, because
    ''' edits in other categories were already folded into the strings and flagged when the user
    ''' left them.
    ''' </summary>
    Private Function CheckForChanges() As Boolean
        'Check if user changed anything:
        If isDirty OrElse isRightClickDirty Then Return True
        If CheckForChangesInDisplayed() Then Return True
        Return CheckForRightClickChangesInDisplayed()
    End Function

    ''' <summary>
    ''' A shown command that is checked but listed in sItemsToUncheck, or unchecked but not listed,
    ''' differs from the string. For example, with "|A|" stored and A checked, it returns True at A.
    ''' With no difference the loop ends without a Return, so the function yields Visual Basic's
    ''' default False.
    ''' </summary>
    Private Function CheckForChangesInDisplayed() As Boolean
        'Check if what is displayed differs from what
        'was read in the dictionary (as it was formatted),
        'i.e., if the user made changes and hasn't saved them.
        Dim iItemIdx As Integer

        For iItemIdx = 0 To lstCommands.Items.Count - 1
            ItemMenu = CType(lstCommands.Items(iItemIdx), clsMenuItem)
            If lstCommands.CheckedItems.Contains(ItemMenu) Then
                If InStr(sItemsToUncheck, "|" & ItemMenu.Item.Name & "|") > 0 Then Return True
            Else
                If InStr(sItemsToUncheck, "|" & ItemMenu.Item.Name & "|") = 0 Then Return True
            End If
        Next iItemIdx

    End Function

    ''' <summary>
    ''' Same comparison as CheckForChangesInDisplayed, over right-click items by FullName. It also
    ''' yields the default False when nothing differs.
    ''' </summary>
    Private Function CheckForRightClickChangesInDisplayed() As Boolean
        'Check if what is displayed differs from what
        'was read in the dictionary (as it was formatted),
        'i.e., if the user made changes and hasn't saved them.
        Dim iItemIdx As Integer

        For iItemIdx = 0 To lstRightClickCommands.Items.Count - 1
            RightClickItemMenu = CType(lstRightClickCommands.Items(iItemIdx), clsRightClickMenuItem)
            If lstRightClickCommands.CheckedItems.Contains(RightClickItemMenu) Then
                If InStr(sRightClickItemsToUncheck, "|" & RightClickItemMenu.FullName & "|") > 0 Then Return True
            Else
                If InStr(sRightClickItemsToUncheck, "|" & RightClickItemMenu.FullName & "|") = 0 Then Return True
            End If
        Next iItemIdx

    End Function

    ''' <summary>
    ''' Brings sItemsToUncheck in line with the shown checks for the current category only, and
    ''' leaves names from other categories untouched. For example, with "|A||B|", A checked and C
    ''' unchecked, the result is "|B||C|".
    ''' </summary>
    Private Sub ModifyItemsToUncheck()
        Dim iItemIdx As Integer
        For iItemIdx = 0 To lstCommands.Items.Count - 1
            ItemMenu = CType(lstCommands.Items(iItemIdx), clsMenuItem)
            If lstCommands.CheckedItems.Contains(ItemMenu) Then
                If InStr(sItemsToUncheck, "|" & ItemMenu.Item.Name & "|") > 0 Then
                    sItemsToUncheck = sItemsToUncheck.Replace("|" & ItemMenu.Item.Name & "|", "")
                End If
            Else
                If InStr(sItemsToUncheck, "|" & ItemMenu.Item.Name & "|") = 0 Then sItemsToUncheck = sItemsToUncheck & "|" & ItemMenu.Item.Name & "|"
            End If
        Next iItemIdx
        ' Clears isDirty although nothing is saved yet. Callers that only fold the edits set the
        ' flag again themselves.
        isDirty = False
    End Sub
    ''' <summary>
    ''' Right-click counterpart of ModifyItemsToUncheck, keyed by FullName. It also clears
    ''' isRightClickDirty.
    ''' </summary>
    Private Sub ModifyRightClickItemsToUncheck()
        Dim iItemIdx As Integer
        For iItemIdx = 0 To lstRightClickCommands.Items.Count - 1
            RightClickItemMenu = CType(lstRightClickCommands.Items(iItemIdx), clsRightClickMenuItem)
            If lstRightClickCommands.CheckedItems.Contains(RightClickItemMenu) Then
                If InStr(sRightClickItemsToUncheck, "|" & RightClickItemMenu.FullName & "|") > 0 Then
                    sRightClickItemsToUncheck = sRightClickItemsToUncheck.Replace("|" & RightClickItemMenu.FullName & "|", "")
                End If
            Else
                If InStr(sRightClickItemsToUncheck, "|" & RightClickItemMenu.FullName & "|") = 0 Then sRightClickItemsToUncheck = sRightClickItemsToUncheck & "|" & RightClickItemMenu.FullName & "|"
            End If
        Next iItemIdx
        isRightClickDirty = False
    End Sub

    ''' <summary>
    ''' The first click on the placeholder empties the box so typing starts blank. Any click marks
    ''' the scheme dirty and enables Save.
    ''' </summary>
    Private Sub txtName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.Click
        If bLoading Then Exit Sub
        If bSkipNameClick Then Exit Sub

        If txtName.Text = cTypeAName Then
            txtName.Text = ""
        End If

        isDirty = True
        btnSave.Enabled = True
    End Sub

    ''' <summary>
    ''' Every key press counts as an edit, including keys that leave the text unchanged.
    ''' </summary>
    Private Sub txtName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtName.KeyDown
        isDirty = True
        btnSave.Enabled = True
    End Sub

    ''' <summary>
    ''' Saves under the name in txtName after NameIsValid passes.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If Not NameIsValid() Then
            Exit Sub
        Else
            SaveChanges(txtName.Text)
            ' SaveChanges removed the old key, so sCurrentScheme must follow the new name.
            ' Otherwise the next save would fail to replace this entry.
            sCurrentScheme = txtName.Text
            btnSave.Enabled = False
            btnDelete.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' True when txtName gives the scheme being edited a name of its own. Otherwise says why and
    ''' puts the focus on txtName: the name is empty or the placeholder, or it belongs to another
    ''' scheme, which saving would replace.
    ''' </summary>
    Private Function NameIsValid() As Boolean
        If txtName.Text = "" OrElse txtName.Text = cTypeAName Then
            MessageBox.Show("Please give a name to your new scheme.", cAppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtName.Text = ""
        ElseIf txtName.Text <> sCurrentScheme AndAlso Schemes.ContainsKey(txtName.Text) Then
            MessageBox.Show("A scheme with this name already exists. Please give another name.", cAppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Return True
        End If
        txtName.Focus()
        Return False
    End Function

    ''' <summary>
    ''' The order of these steps matters. The shown checks are folded first, while the lists still
    ''' show this scheme. The entry under sCurrentScheme is then removed, and the scheme is added
    ''' under txtName.Text. For example, renaming "Sales" to "Sales2" removes "Sales" and adds
    ''' "Sales2". Every caller runs NameIsValid first, so no other scheme already holds the new key.
    ''' </summary>
    Private Sub SaveChanges(ByVal newCboValue As String)
        ModifyItemsToUncheck()

        ModifyRightClickItemsToUncheck()

        ' For a new scheme sCurrentScheme is "". Any failure of Remove is ignored so that the Add
        ' still happens.
        Try
            Schemes.Remove(sCurrentScheme)
        Catch ex As Exception

        End Try
        ' Stored as the menu string, a pipe, the separator and the right-click string, which is
        ' the layout GetItemsToUncheck splits again.
        Schemes.Add(txtName.Text, sItemsToUncheck & "|" & cSepBetweenItemsRightClickItems & sRightClickItemsToUncheck)
        bHasSavedChanges = True

        ' bSkip stops the reselection inside Populate_cboSchemes from running the combo handler
        ' and prompting again.
        bSkip = True
        Populate_cboSchemes(newCboValue)
        bSkip = False
    End Sub

    ''' <summary>
    ''' Joins every scheme except cNewItem into one string of "key|" plus UnFormatUncheck of its
    ''' value. Entries are separated by the character with code 1. It then rewrites sSchemesFile
    ''' with the encrypted password followed by the encrypted data.
    ''' </summary>
    Private Sub WriteDataFile()
        Dim strKey As String
        Dim dEntry As DictionaryEntry
        Dim fs As FileStream
        Dim bw As BinaryWriter
        Dim strData As String

        For Each dEntry In Schemes
            strKey = dEntry.Key.ToString
            If strKey <> cNewItem Then
                ' strData stays Nothing until the first entry, so no separator comes before it.
                ' Two schemes A and B give "A|..." & ChrW(1) & "B|...".
                If strData Is Nothing Then
                    strData = strKey & "|" & UnFormatUncheck(dEntry.Value.ToString)
                Else
                    strData = strData & ChrW(1) & strKey & "|" & UnFormatUncheck(dEntry.Value.ToString)
                End If
            End If
        Next

        ' FileMode.Create replaces any existing file, so the file ends up holding exactly what is
        ' written below.
        fs = New FileStream(sSchemesFile, FileMode.Create)
        bw = New BinaryWriter(fs)
        bw.Write(Crypto.EncryptString(sPassword))
        ' With no schemes left, only the password value is written.
        If Not strData Is Nothing Then bw.Write(Crypto.EncryptString(strData))
        bw.Flush()
        ' Closing the BinaryWriter also closes the FileStream under it.
        bw.Close()

    End Sub

    ''' <summary>
    ''' Shared by both command lists. Any check change only enables Save, because unsaved check
    ''' edits are found by comparing the lists with the strings rather than through the dirty flags.
    ''' </summary>
    Private Sub lstCommands_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstCommands.ItemCheck, lstRightClickCommands.ItemCheck
        btnSave.Enabled = True
    End Sub

    ''' <summary>
    ''' After confirmation, removes the current scheme and writes the file at once. It then resets
    ''' the flags, clears the combo selection and the name, and disables the category lists until
    ''' another scheme is chosen. Cancel is disabled because the file already reflects the deletion.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        Dim dlgResult As DialogResult = MessageBox.Show("Are you sure you want to delete the selected scheme? If you say yes, you will have no way to reverse the deletion.", cAppName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        If dlgResult = DialogResult.Yes Then
            Try
                Schemes.Remove(sCurrentScheme)
                WriteDataFile()
                isDirty = False
                isRightClickDirty = False
                Populate_cboSchemes(Nothing)
                txtName.Text = ""
                lstCategories.Enabled = False
                lstCommands.Items.Clear()
                lstRightClickCategories.Enabled = False
                lstRightClickCommands.Items.Clear()
                btnDelete.Enabled = False
                btnCancel.Enabled = False
                bSchemesDeleted = True
            Catch ex As Exception
                ' Any exception from the steps above is shown in a message box, and the form stays
                ' open.
                MessageBox.Show(ex.Message, cAppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

End Class
