' Hides or disables single menu entries, toolbar buttons and options-dropdown entries in the
' contact, group and company detail views, their list views, and the calendar, task list and
' opportunity views. There are two public entry points. CheckIfOtherItems takes a button-like
' object and routes it by its normalised caption. DisableRMI takes a right-click menu item and
' routes it by its category. Each Hide routine gets its view wrapper through GetView, which builds
' the wrapper on first use from the view shown at that moment and keeps it in a module field. All
' routines share those cached wrappers until ResetOtherItemsObjects clears them, and the next call
' after that builds fresh ones.
Imports Fenmelix.UI
Imports System.Windows.Forms

Module modOtherItems

    ''' <summary>
    ''' Cached contact detail wrapper. GetView fills it when it is Nothing and the contact detail
    ''' view is current, and HideViewBarMenu also builds it directly, so it can hold a wrapper while
    ''' another view is shown.
    ''' </summary>
    Public cv As clsContactView

    ''' <summary>
    ''' Cached group detail wrapper, filled lazily by GetView and read only by the group Hide
    ''' routines below.
    ''' </summary>
    Public gv As clsGroupView
    ''' <summary>
    ''' Cached company detail wrapper, filled lazily by GetView and read by the company Hide
    ''' routines.
    ''' </summary>
    Public cyv As clsCompanyView
    ''' <summary>
    ''' Cached wrappers for the three list views. Each is filled by GetView on the first list
    ''' routine that needs it and is then reused by every later call.
    ''' </summary>
    Public clv As clsContactListView
    Public glv As clsGroupListView
    Public cylv As clsCompanyListView
    ''' <summary>
    ''' Calendar, task list and opportunity wrappers are private, so only GetView in this module
    ''' ever sets them, and only ResetOtherItemsObjects clears them.
    ''' </summary>
    Private calv As clsCalendarView
    Private tv As clsTaskListView
    Private ov As clsOpportunityView

    ''' <summary>
    ''' Clears every cached wrapper, so the next Hide routine passes Nothing to GetView and gets a
    ''' wrapper for whatever view is current then. Until this runs, a wrapper built earlier keeps
    ''' being returned by GetView even after the shown view changes.
    ''' </summary>
    Public Sub ResetOtherItemsObjects()
        'objects used to access menus and buttons etc (methods in this module) can be reset now
        cv = Nothing
        gv = Nothing
        cyv = Nothing

        clv = Nothing
        glv = Nothing
        cylv = Nothing

        calv = Nothing
        tv = Nothing
        ov = Nothing
    End Sub

    ''' <summary>
    ''' Maps one command, identified by its caption, to the Hide routines of the given view. bi is
    ''' late-bound and must expose Text, and for the task, calendar and opportunity views also Name.
    ''' A caption that is not listed for the view falls through every Select, and nothing changes.
    ''' Views not tested here are ignored.
    ''' </summary>
    Public Sub CheckIfOtherItems(ByVal bi As Object, ByVal View As View)
        'Remove ampersands and ellipsis from text before comparison:
        Dim newtext As String = bi.Text.ToLower.Replace("&", "").Replace("...", "")
        If View = View.ContactDetailView Then
            ' In the contact detail view most captions go to the top panel menu. Captions that
            ' also exist as buttons on a tab are sent to that tab's routine as well, so both the
            ' menu entry and the button disappear.
            Select Case newtext
                Case "new contact",
                     "duplicate contact",
                     "delete contact",
                     "edit contact access",
                     "make contact private",
                     "make contact public",
                     "add users/teams",
                     "remove users/teams",
                     "create new access list",
                     "edit access list",
                     "write",
                     "e-mail",
                     "letter",
                     "memo",
                     "fax cover page",
                     "mail merge"
                    ' The lowercase caption is passed as is. The top panel's own HideMenuItem does
                    ' the lookup, and the routine's Select matches none of these captions, so only
                    ' menu entries change.
                    HideContactTopPanelMenu(newtext)
                Case "insert note"
                    HideContactTopPanelMenu(newtext)
                    ' The notes tab routine matches "insert note" exactly and hides the tab's
                    ' Insert Note button, as well as any notes menu entry with that text.
                    HideContactNotesMenu(newtext)
                Case "record history"
                    HideContactTopPanelMenu(newtext)
                    ' The history tab routine matches the lowercase "record history" and hides the
                    ' tab's Record History button alongside the menu entry.
                    HideContactHistoryMenu(newtext)
                Case "attach file"
                    HideContactTopPanelMenu(newtext)
                    ' The same history routine handles "attach file" and hides the Attach File
                    ' button there, because attaching is offered from the history tab.
                    HideContactHistoryMenu(newtext)
                Case "add selected to company"
                    ' The top panel entry has a different name from the toolbar caption, so a
                    ' fixed mixed-case name goes to the top panel. The companies tab receives the
                    ' lowercase caption, which its Select matches to hide its Add Contact button.
                    HideContactTopPanelMenu("Add Contact to Company")
                    HideContactCompaniesMenu(newtext)
                Case "add selected to group"
                    ' Same split for groups: the top panel gets its own entry name, and the groups
                    ' tab gets the caption, which hides its Add Contact button.
                    HideContactTopPanelMenu("Add Contact to Group")
                    HideContactGroupsMenu(newtext)
                Case "new opportunity"
                    HideContactTopPanelMenu(newtext)
                    ' The opportunities tab routine matches "new opportunity" and hides its New
                    ' Opportunity button as well as the menu entry.
                    HideContactOppMenu(newtext)
                Case "schedule", "call", "meeting", "to-do", "other"
                    HideContactTopPanelMenu(newtext)
                    ' The activities tab Select has no case for these scheduling captions, so only
                    ' menu entries named after them are hidden there and in the top panel.
                    HideContactActivitiesMenu(newtext)
                Case "reschedule activity", "clear activity", "send activity e-mail"
                    ' These commands act on existing activities and are only offered from the
                    ' activities tab, so the top panel is left untouched.
                    HideContactActivitiesMenu(newtext)
                Case "new secondary contact"
                    ' Hides the secondary contacts tab's New Contact button first, and then its
                    ' menu entry of this name.
                    HideNewSecondary(newtext)
            End Select
        ElseIf View = View.ContactListView Then
            ' In the contact list every listed caption goes to the list routine. Its option bar
            ' Select matches none of them, so only the list menu entries are hidden.
            Select Case newtext
                Case "new contact",
                     "duplicate contact",
                     "delete contact",
                     "edit contact access",
                     "make contact private",
                     "make contact public",
                     "add users/teams",
                     "remove users/teams",
                     "create new access list",
                     "edit access list",
                    "write", "e-mail", "letter", "memo", "fax cover page", "mail merge", "new opportunity", "schedule", "call", "meeting", "to-do", "other"
                    HideContactListMenu(newtext)
                Case "add selected to group"
                    ' As in the detail view, the list menu names these entries differently from
                    ' the toolbar captions, so fixed names are passed instead of newtext.
                    HideContactListMenu("Add Contact to Group")
                Case "add selected to company"
                    HideContactListMenu("Add Contact to Company")
            End Select
        ElseIf View = View.GroupDetailView Then
            ' The group detail branch mirrors the contact one: top panel first, then the tab whose
            ' buttons share the caption.
            Select Case newtext
                Case "new group", "new subgroup", "duplicate", "delete", "convert to company", "group membership"
                    HideGroupTopPanelMenu(newtext)
                ' All three captions are hidden in the top panel and in the contacts tab menu.
                ' Only "add/remove contacts" also matches a control there, the Add/Remove Contact
                ' button.
                Case "create lookup", "add/remove contacts", "add selected to group"
                    HideGroupTopPanelMenu(newtext)
                    HideGroupContactsMenu(newtext)
                Case "insert group note"
                    HideGroupTopPanelMenu(newtext)
                    ' The notes tab routine matches "insert group note" exactly and hides its
                    ' Insert Note button.
                    HideGroupNotesMenu(newtext)
                Case "record group history"
                    HideGroupTopPanelMenu(newtext)
                    ' The history routine matches "record group history" and hides its Record
                    ' History button. The next case uses "attach file" to hide its Attach File
                    ' button.
                    HideGroupHistoryMenu(newtext)
                Case "attach file"
                    HideGroupTopPanelMenu(newtext)
                    HideGroupHistoryMenu(newtext)
                Case "move group"
                    ' The top panel entry for this command is named "move", so the caption is
                    ' mapped before the call.
                    HideGroupTopPanelMenu("move")
                Case "schedule", "call", "meeting", "to-do", "other"
                    ' In the group view, activity captions only reach the contacts tab, where no
                    ' button case matches, so just menu entries of those names are hidden.
                    HideGroupContactsMenu(newtext)
            End Select
        ElseIf View = View.GroupListView Then
            ' The group list takes any caption without filtering. A name that matches nothing in
            ' the list menu or the option bar Select has no effect.
            HideGroupListMenu(newtext)
        ElseIf View = View.CompanyDetailView Then
            ' The company detail branch follows the group branch case for case, with
            ' company-specific note and history captions.
            Select Case newtext
                Case "new company", "new division", "duplicate", "delete", "company membership"
                    HideCpyTopPanelMenu(newtext)
                Case "create lookup", "add/remove contacts", "add selected to company"
                    HideCpyTopPanelMenu(newtext)
                    HideCpyContactsMenu(newtext)
                Case "insert company note"
                    HideCpyTopPanelMenu(newtext)
                    HideCpyNotesMenu(newtext)
                Case "record company history"
                    HideCpyTopPanelMenu(newtext)
                    HideCpyHistoryMenu(newtext)
                Case "attach file"
                    HideCpyTopPanelMenu(newtext)
                    HideCpyHistoryMenu(newtext)
                Case "move group"
                    ' As in the group view, the company top panel calls this entry "move".
                    HideCpyTopPanelMenu("move")
                Case "schedule", "call", "meeting", "to-do", "other"
                    HideCpyContactsMenu(newtext)
            End Select
        ElseIf View = View.CompanyListView Then
            ' The company list also takes any caption unfiltered, and unmatched names change
            ' nothing.
            HideCpyListMenu(newtext)
        ElseIf View = View.TaskView Then
            ' Only items whose Name contains "/schedule/" are handled. An item with the same
            ' caption but a different Name in the task list, such as "other", is left alone.
            If bi.Name.IndexOf("/schedule/") > -1 Then
                Select Case newtext
                    Case "schedule", "call", "meeting", "to-do", "other", "reschedule activity", "clear activity", "send activity e-mail"
                        HideTaskListMenu(newtext)
                End Select
            End If
        ElseIf View = View.CalendarView Then
            ' The calendar applies the same "/schedule/" filter before hiding any entry.
            If bi.Name.IndexOf("/schedule/") > -1 Then
                Select Case newtext
                    Case "schedule", "call", "meeting", "to-do", "other", "reschedule activity", "clear activity", "send activity e-mail"
                        HideCalendarMenu(newtext)
                End Select
            End If
        ElseIf View = View.OpportunityView Then
            ' Only items whose Name contains "/opportunities/" are routed, so the three
            ' opportunity commands are hidden only when they come from that menu.
            If bi.Name.IndexOf("/opportunities/") > -1 Then
                Select Case newtext
                    Case "new opportunity", "edit opportunity", "delete opportunity"
                        HideOppListMenu(newtext)
                End Select
            End If
        End If
    End Sub


#Region "Contact Detail Other Items"

    ''' <summary>
    ''' Hides Name in the top panel menu. The two extra buttons are checked outside the TopPanel
    ''' test, so the groups/companies button is hidden even when the top panel wrapper is Nothing;
    ''' the company link button is found through the top panel, so it then stays.
    ''' </summary>
    Private Sub HideContactTopPanelMenu(ByVal Name As String)
        Dim TopPanel As clsContactTopPanel
        If GetView(cv) Then
            TopPanel = cv.TopPanel
            If TopPanel IsNot Nothing Then
                TopPanel.HideMenuItem(Name)
                ' Name is compared as given against the lowercase text. The British-spelling entry
                ' is therefore also hidden only when Name arrives lowercased, as it does from
                ' CheckIfOtherItems.
                If Name = "Customize Columns".ToLower Then
                    TopPanel.HideMenuItem("Customise Columns")
                End If
            End If
            ' This Select lowercases Name, so these two special names match in any case. For
            ' example, "Company Link Button" from a right-click item works.
            Select Case Name.ToLower
                Case "View Groups/Companies Button".ToLower
                    HideContactGroupsCompaniesButton()
                Case "Company Link Button".ToLower
                    HideCompanyLinkButton()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Hides the Groups/Companies toggle on the top view bar reached through the contact wrapper.
    ''' With no wrapper or no bar, nothing happens.
    ''' </summary>
    Private Sub HideContactGroupsCompaniesButton()
        Dim TopViewBar As clsTopViewBar
        If GetView(cv) Then
            TopViewBar = cv.TopViewBar
            If TopViewBar IsNot Nothing Then
                TopViewBar.ViewGroupsCompaniesButton.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides the button the top panel places next to the company name field. The button is
    ''' found through the field descriptor for TBL_CONTACT.COMPANYNAME, and if none is found, or
    ''' there is no top panel, nothing changes.
    ''' </summary>
    Private Sub HideCompanyLinkButton()
        Dim b As Button
        If GetView(cv) Then
            ' The descriptor is fetched from the framework before the top panel check, so this
            ' lookup runs even when the panel is Nothing and the button is never found.
            Dim myfield As Global.Act.Framework.Contacts.ContactFieldDescriptor = ACTAPP.ActFramework.Contacts.GetContactFieldDescriptor("TBL_CONTACT.COMPANYNAME")
            If cv.TopPanel IsNot Nothing Then b = cv.TopPanel.GetButtonNextToField(myfield)
            If b IsNot Nothing Then
                b.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides the named entry in the notes tab menu, and for the names in the Select, the matching
    ''' control. Plain buttons are set invisible. Options-dropdown entries go through
    ''' DisableMIOptionsButton, which also hides the Options button once no entry in it stays
    ''' visible.
    ''' </summary>
    Private Sub HideContactNotesMenu(ByVal Name As String)
        Dim Notes As clsContactNotesTab
        If GetView(cv) Then
            Notes = cv.NotesTab
            If Notes IsNot Nothing Then
                Notes.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    Notes.HideMenuItem("Customise Columns")
                End If
                Select Case Name.ToLower
                    Case "Select Users".ToLower
                        Notes.SelectUserButton.Visible = False
                    Case "Dates Dropdown".ToLower
                        Notes.SelectDateDropdown.Visible = False
                    Case "Customize Columns".ToLower
                        ' Passes the dropdown item key "selectColumns", not the menu text. If the
                        ' Options button lacks that key, DisableMIOptionsButton discards the error
                        ' and still recomputes the button's visibility.
                        DisableMIOptionsButton(Notes.OptionsButton, "selectColumns")
                    Case "Show Private".ToLower
                        DisableMIOptionsButton(Notes.OptionsButton, "includePrivateCheckbox")
                    Case "insert note"
                        Notes.InsertNoteButton.Visible = False
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same scheme for the history tab. Both "record history" and "attach file", as sent lowercased
    ''' by CheckIfOtherItems, hide the tab's own buttons.
    ''' </summary>
    Private Sub HideContactHistoryMenu(ByVal Name As String)
        Dim History As clsContactHistoryTab
        If GetView(cv) Then
            History = cv.HistoryTab
            If History IsNot Nothing Then
                History.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    History.HideMenuItem("Customise Columns")
                End If
                Select Case Name.ToLower
                    Case "Select Users".ToLower
                        History.SelectUserButton.Visible = False
                    Case "Customize Columns".ToLower
                        DisableMIOptionsButton(History.OptionsButton, "selectColumns")
                    Case "Show Private".ToLower
                        DisableMIOptionsButton(History.OptionsButton, "includePrivateCheckbox")
                    Case "attach file"
                        History.AttachFileButton.Visible = False
                    Case "record history"
                        History.RecordHistoryButton.Visible = False
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Activities tab counterpart. Besides columns and private items, its options dropdown has
    ''' cleared and timeless entries, each hidden by its own key. The Options button goes too once
    ''' the last visible entry is hidden.
    ''' </summary>
    Private Sub HideContactActivitiesMenu(ByVal Name As String)
        Dim Activities As clsContactActivitiesTab
        If GetView(cv) Then
            Activities = cv.ActivitiesTab
            If Activities IsNot Nothing Then
                Activities.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    Activities.HideMenuItem("Customise Columns")
                End If
                Select Case Name.ToLower
                    Case "Select Users".ToLower
                        Activities.SelectUserButton.Visible = False
                    Case "Customize Columns".ToLower
                        DisableMIOptionsButton(Activities.OptionsButton, "selectColumns")
                    Case "Show Private".ToLower
                        DisableMIOptionsButton(Activities.OptionsButton, "includePrivateCheckbox")
                    Case "Show Cleared".ToLower
                        DisableMIOptionsButton(Activities.OptionsButton, "showClearedCheckbox")
                    Case "Only Show Timeless".ToLower
                        DisableMIOptionsButton(Activities.OptionsButton, "showOnlyTimelessCheckbox")
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opportunities tab on the contact view. Only the New Opportunity button is hidden directly;
    ''' the column and private options go through the shared dropdown helper.
    ''' </summary>
    Private Sub HideContactOppMenu(ByVal Name As String)
        Dim Opps As clsContactOpportunitiesTab
        If GetView(cv) Then
            Opps = cv.OpportunitiesTab
            If Opps IsNot Nothing Then

                Opps.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    Opps.HideMenuItem("Customise Columns")
                End If
                Select Case Name.ToLower
                    Case "Customize Columns".ToLower
                        DisableMIOptionsButton(Opps.OptionsButton, "selectColumns")
                    Case "Show Private".ToLower
                        DisableMIOptionsButton(Opps.OptionsButton, "includePrivateCheckbox")
                    Case "new opportunity"
                        Opps.NewOppButton.Visible = False
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Groups tab on the contact view. "add selected to group" hides the Add Contact button, which
    ''' adds the contact to a group from this tab.
    ''' </summary>
    Private Sub HideContactGroupsMenu(ByVal Name As String)
        Dim Groups As clsContactGroupsTab
        If GetView(cv) Then
            Groups = cv.GroupsTab
            If Groups IsNot Nothing Then
                Groups.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    Groups.HideMenuItem("Customise Columns")
                End If
                Select Case Name.ToLower
                    Case "Customize Columns".ToLower
                        DisableMIOptionsButton(Groups.OptionsButton, "selectColumns")
                    Case "add selected to group"
                        Groups.AddContactButton.Visible = False
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Companies tab on the contact view, the same pattern as the groups tab but keyed on "add
    ''' selected to company".
    ''' </summary>
    Private Sub HideContactCompaniesMenu(ByVal Name As String)
        Dim Companies As clsContactCompaniesTab
        If GetView(cv) Then
            Companies = cv.CompaniesTab
            If Companies IsNot Nothing Then
                Companies.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    Companies.HideMenuItem("Customise Columns")
                End If
                Select Case Name.ToLower
                    Case "Customize Columns".ToLower
                        DisableMIOptionsButton(Companies.OptionsButton, "selectColumns")
                    Case "add selected to company"
                        Companies.AddContactButton.Visible = False
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' HideContactSecondaryMenu calls GetView again, which returns the wrapper already cached in
    ''' cv. The button is hidden even if the menu step then finds nothing to hide.
    ''' </summary>
    Private Sub HideNewSecondary(ByVal Name As String)
        Dim Secondary As clsContactSecondaryTab
        If GetView(cv) Then
            Secondary = cv.SecondaryTab
            If Secondary IsNot Nothing Then
                Secondary.NewContactButton.Visible = False
                HideContactSecondaryMenu(Name)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Secondary contacts tab menu. Apart from the menu entry, only the column chooser in the
    ''' options dropdown has a control to hide.
    ''' </summary>
    Private Sub HideContactSecondaryMenu(ByVal Name As String)
        Dim Secondary As clsContactSecondaryTab
        If GetView(cv) Then
            Secondary = cv.SecondaryTab
            If Secondary IsNot Nothing Then
                Secondary.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    Secondary.HideMenuItem("Customise Columns")
                End If
                Select Case Name.ToLower
                    Case "Customize Columns".ToLower
                        DisableMIOptionsButton(Secondary.OptionsButton, "selectColumns")
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reached only from DisableRMI for the "Contacts Documents" category. The four names map one
    ''' to one onto the tab's file buttons, which are hidden directly rather than through an options
    ''' dropdown.
    ''' </summary>
    Private Sub HideContactDocumentsMenu(ByVal Name As String)
        Dim Documents As clsContactDocumentsTab
        If GetView(cv) Then
            Documents = cv.DocumentsTab
            If Documents IsNot Nothing Then
                Documents.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    Documents.HideMenuItem("Customise Columns")
                End If
                Select Case Name.ToLower
                    Case "Add Document".ToLower
                        Documents.AddFileButton.Visible = False
                    Case "Remove Document".ToLower
                        Documents.RemoveFileButton.Visible = False
                    Case "Edit Document".ToLower
                        Documents.EditFileButton.Visible = False
                    Case "Map to Excel".ToLower
                        Documents.MapDataButton.Visible = False
                End Select
            End If
        End If
    End Sub

#End Region

#Region "Group Detail Other Items"

    ''' <summary>
    ''' Unlike the contact top panel routine, no buttons are handled here; only menu entries of the
    ''' group top panel are hidden.
    ''' </summary>
    Private Sub HideGroupTopPanelMenu(ByVal Name As String)
        Dim TopPanel As clsGroupsTopPanel
        If GetView(gv) Then
            TopPanel = gv.TopPanel
            If TopPanel IsNot Nothing Then
                TopPanel.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    TopPanel.HideMenuItem("Customise Columns")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Group contacts tab. Activity captions from CheckIfOtherItems also arrive here, but only the
    ''' add/remove and column names reach a control.
    ''' </summary>
    Private Sub HideGroupContactsMenu(ByVal Name As String)
        Dim Contacts As clsGroupsContactsTab
        If GetView(gv) Then
            Contacts = gv.ContactsTab
            If Contacts IsNot Nothing Then
                Contacts.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    Contacts.HideMenuItem("Customise Columns")
                End If
                Select Case Name.ToLower
                    Case "Add/Remove Contacts".ToLower
                        Contacts.AddRemoveContactButton.Visible = False
                    Case "Customize Columns".ToLower
                        DisableMIOptionsButton(Contacts.OptionsButton, "selectColumns")
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Group notes tab. The caption it matches for its button is "insert group note", which differs
    ''' from the contact view's "insert note".
    ''' </summary>
    Private Sub HideGroupNotesMenu(ByVal Name As String)
        Dim Notes As clsGroupsNotesTab
        If GetView(gv) Then
            Notes = gv.NotesTab
            If Notes IsNot Nothing Then
                Notes.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    Notes.HideMenuItem("Customise Columns")
                End If
                Select Case Name.ToLower
                    Case "Select Users".ToLower
                        Notes.SelectUserButton.Visible = False
                    Case "Dates Dropdown".ToLower
                        Notes.SelectDateDropdown.Visible = False
                    Case "Customize Columns".ToLower
                        DisableMIOptionsButton(Notes.OptionsButton, "selectColumns")
                    Case "Show Private".ToLower
                        DisableMIOptionsButton(Notes.OptionsButton, "includePrivateCheckbox")
                    Case "insert group note"
                        Notes.InsertNoteButton.Visible = False
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Group history tab. Both "record group history" and "attach file" hide the tab's own buttons,
    ''' matching the captions CheckIfOtherItems sends for the group view.
    ''' </summary>
    Private Sub HideGroupHistoryMenu(ByVal Name As String)
        Dim History As clsGroupsHistoryTab
        If GetView(gv) Then
            History = gv.HistoryTab
            If History IsNot Nothing Then
                History.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    History.HideMenuItem("Customise Columns")
                End If
                Select Case Name.ToLower
                    Case "Select Users".ToLower
                        History.SelectUserButton.Visible = False
                    Case "Customize Columns".ToLower
                        DisableMIOptionsButton(History.OptionsButton, "selectColumns")
                    Case "Show Private".ToLower
                        DisableMIOptionsButton(History.OptionsButton, "includePrivateCheckbox")
                    Case "record group history"
                        History.RecordHistoryButton.Visible = False
                    Case "attach file"
                        History.AttachFileButton.Visible = False
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reached only through DisableRMI for the "Groups Activities" category. It hides the same four
    ''' dropdown entries as the contact activities routine.
    ''' </summary>
    Private Sub HideGroupActivitiesMenu(ByVal Name As String)
        Dim Activities As clsGroupsActivitiesTab
        If GetView(gv) Then
            Activities = gv.ActivitiesTab
            If Activities IsNot Nothing Then
                Activities.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    Activities.HideMenuItem("Customise Columns")
                End If
                Select Case Name.ToLower
                    Case "Select Users".ToLower
                        Activities.SelectUserButton.Visible = False
                    Case "Customize Columns".ToLower
                        DisableMIOptionsButton(Activities.OptionsButton, "selectColumns")
                    Case "Show Private".ToLower
                        DisableMIOptionsButton(Activities.OptionsButton, "includePrivateCheckbox")
                    Case "Show Cleared".ToLower
                        DisableMIOptionsButton(Activities.OptionsButton, "showClearedCheckbox")
                    Case "Only Show Timeless".ToLower
                        DisableMIOptionsButton(Activities.OptionsButton, "showOnlyTimelessCheckbox")
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reached only through DisableRMI. Unlike the contact opportunities tab, this one has a Select
    ''' Users button and no New Opportunity button case.
    ''' </summary>
    Private Sub HideGroupOppMenu(ByVal Name As String)
        Dim Opps As clsGroupsOpportunitiesTab
        If GetView(gv) Then
            Opps = gv.OpportunitiesTab
            If Opps IsNot Nothing Then
                Opps.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    Opps.HideMenuItem("Customise Columns")
                End If
                Select Case Name.ToLower
                    Case "Select Users".ToLower
                        Opps.SelectUserButton.Visible = False
                    Case "Customize Columns".ToLower
                        DisableMIOptionsButton(Opps.OptionsButton, "selectColumns")
                    Case "Show Private".ToLower
                        DisableMIOptionsButton(Opps.OptionsButton, "includePrivateCheckbox")
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Group documents tab, reached only from DisableRMI. Each of the four names hides one file
    ''' button directly.
    ''' </summary>
    Private Sub HideGroupDocumentsMenu(ByVal Name As String)
        Dim Documents As clsGroupsDocumentsTab
        If GetView(gv) Then
            Documents = gv.DocumentsTab
            If Documents IsNot Nothing Then
                Documents.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    Documents.HideMenuItem("Customise Columns")
                End If
                Select Case Name.ToLower
                    Case "Add Document".ToLower
                        Documents.AddFileButton.Visible = False
                    Case "Remove Document".ToLower
                        Documents.RemoveFileButton.Visible = False
                    Case "Edit Document".ToLower
                        Documents.EditFileButton.Visible = False
                    Case "Map to Excel".ToLower
                        Documents.MapDataButton.Visible = False
                End Select
            End If
        End If
    End Sub

#End Region

#Region "Company Detail Other Items"

    ''' <summary>
    ''' Company top panel. As for groups, only menu entries are hidden and no buttons are handled.
    ''' </summary>
    Private Sub HideCpyTopPanelMenu(ByVal Name As String)
        Dim TopPanel As clsCompanyTopPanel
        If GetView(cyv) Then
            TopPanel = cyv.TopPanel
            If TopPanel IsNot Nothing Then
                TopPanel.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    TopPanel.HideMenuItem("Customise Columns")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Company contacts tab. The add/remove name hides its button, and the column name goes through
    ''' the options dropdown helper.
    ''' </summary>
    Private Sub HideCpyContactsMenu(ByVal Name As String)
        Dim Contacts As clsCpyContactsTab
        If GetView(cyv) Then
            Contacts = cyv.ContactsTab
            If Contacts IsNot Nothing Then
                Contacts.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    Contacts.HideMenuItem("Customise Columns")
                End If
                Select Case Name.ToLower
                    Case "Add/Remove Contacts".ToLower
                        Contacts.AddRemoveContactButton.Visible = False
                    Case "Customize Columns".ToLower
                        DisableMIOptionsButton(Contacts.OptionsButton, "selectColumns")
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Company notes tab. The tab read from cyv is used directly here, and "insert company note"
    ''' hides its Insert Note button.
    ''' </summary>
    Private Sub HideCpyNotesMenu(ByVal Name As String)
        Dim Notes As clsCpyNotesTab
        If GetView(cyv) Then
            Notes = cyv.NotesTab
            Notes.HideMenuItem(Name)
            If Name = "Customize Columns".ToLower Then
                Notes.HideMenuItem("Customise Columns")
            End If
            Select Case Name.ToLower
                Case "Select Users".ToLower
                    Notes.SelectUserButton.Visible = False
                Case "Dates Dropdown".ToLower
                    Notes.SelectDateDropdown.Visible = False
                Case "Customize Columns".ToLower
                    DisableMIOptionsButton(Notes.OptionsButton, "selectColumns")
                Case "Show Private".ToLower
                    DisableMIOptionsButton(Notes.OptionsButton, "includePrivateCheckbox")
                Case "insert company note"
                    Notes.InsertNoteButton.Visible = False
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Company history tab. "record company history" and "attach file" hide the matching buttons.
    ''' </summary>
    Private Sub HideCpyHistoryMenu(ByVal Name As String)
        Dim History As clsCpyHistoryTab
        If GetView(cyv) Then
            History = cyv.HistoryTab
            If History IsNot Nothing Then
                History.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    History.HideMenuItem("Customise Columns")
                End If
                Select Case Name.ToLower
                    Case "Select Users".ToLower
                        History.SelectUserButton.Visible = False
                    Case "Customize Columns".ToLower
                        DisableMIOptionsButton(History.OptionsButton, "selectColumns")
                    Case "Show Private".ToLower
                        DisableMIOptionsButton(History.OptionsButton, "includePrivateCheckbox")
                    Case "record company history"
                        History.RecordHistoryButton.Visible = False
                    Case "attach file"
                        History.AttachFileButton.Visible = False
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Company activities tab, reached only through DisableRMI, with the same four dropdown entries
    ''' as the other activities routines.
    ''' </summary>
    Private Sub HideCpyActivitiesMenu(ByVal Name As String)
        Dim Activities As clsCpyActivitiesTab
        If GetView(cyv) Then
            Activities = cyv.ActivitiesTab
            If Activities IsNot Nothing Then
                Activities.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    Activities.HideMenuItem("Customise Columns")
                End If
                Select Case Name.ToLower
                    Case "Select Users".ToLower
                        Activities.SelectUserButton.Visible = False
                    Case "Customize Columns".ToLower
                        DisableMIOptionsButton(Activities.OptionsButton, "selectColumns")
                    Case "Show Private".ToLower
                        DisableMIOptionsButton(Activities.OptionsButton, "includePrivateCheckbox")
                    Case "Show Cleared".ToLower
                        DisableMIOptionsButton(Activities.OptionsButton, "showClearedCheckbox")
                    Case "Only Show Timeless".ToLower
                        DisableMIOptionsButton(Activities.OptionsButton, "showOnlyTimelessCheckbox")
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reading the tab and hiding its items each sit in a handler that discards exceptions. A
    ''' failed read leaves Opps as Nothing, so the second block does nothing. A failure partway
    ''' through hiding silently skips the remaining steps.
    ''' </summary>
    Private Sub HideCpyOppMenu(ByVal Name As String)
        Dim Opps As clsCpyOpportunitiesTab = Nothing
        If GetView(cyv) Then
            Try
                Opps = cyv.OpportunitiesTab
            Catch ex As Exception
            End Try

            Try
                If Opps IsNot Nothing Then
                    Opps.HideMenuItem(Name)
                    If Name = "Customize Columns".ToLower Then
                        Opps.HideMenuItem("Customise Columns")
                    End If
                    Select Case Name.ToLower
                        Case "Select Users".ToLower
                            Opps.SelectUserButton.Visible = False
                        Case "Customize Columns".ToLower
                            DisableMIOptionsButton(Opps.OptionsButton, "selectColumns")
                        Case "Show Private".ToLower
                            DisableMIOptionsButton(Opps.OptionsButton, "includePrivateCheckbox")
                    End Select
                End If
            Catch ex As Exception
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Company documents tab, reached only from DisableRMI, with the same four file buttons as the
    ''' other documents routines.
    ''' </summary>
    Private Sub HideCpyDocumentsMenu(ByVal Name As String)
        Dim Documents As clsCpyDocumentsTab
        If GetView(cyv) Then
            Documents = cyv.DocumentsTab
            If Documents IsNot Nothing Then
                Documents.HideMenuItem(Name)
                If Name = "Customize Columns".ToLower Then
                    Documents.HideMenuItem("Customise Columns")
                End If
                Select Case Name.ToLower
                    Case "Add Document".ToLower
                        Documents.AddFileButton.Visible = False
                    Case "Remove Document".ToLower
                        Documents.RemoveFileButton.Visible = False
                    Case "Edit Document".ToLower
                        Documents.EditFileButton.Visible = False
                    Case "Map to Excel".ToLower
                        Documents.MapDataButton.Visible = False
                End Select
            End If
        End If
    End Sub

#End Region

#Region "List View Other Items"

    ''' <summary>
    ''' The menu entry is hidden on the list wrapper itself. Option bar controls are addressed by
    ''' fixed control names that arrive from right-click items; for example, "Tag All" hides the Tag
    ''' All button.
    ''' </summary>
    Private Sub HideContactListMenu(ByVal Name As String)
        Dim OptionBar As clsContactListOptionBar
        If GetView(clv) Then
            clv.HideMenuItem(Name)
            If Name = "Customize Columns".ToLower Then
                clv.HideMenuItem("Customise Columns")
            End If
            OptionBar = clv.OptionBar
            If OptionBar IsNot Nothing Then
                Select Case Name.ToLower
                    Case "Customize Columns".ToLower
                        ' For list views the whole Options button is hidden, not just a dropdown
                        ' entry as in the detail tabs.
                        OptionBar.OptionsButton.Visible = False
                    Case "LookUp Selected Contacts".ToLower
                        OptionBar.LookupSelectedButton.Visible = False
                    Case "Omit Selected Contacts".ToLower
                        OptionBar.OmitSelectedButton.Visible = False
                    Case "Tag All".ToLower
                        OptionBar.TagAllButton.Visible = False
                    Case "Untag All".ToLower
                        OptionBar.UntagAllButton.Visible = False
                    Case "LookFor Textbox".ToLower
                        OptionBar.LookForTextbox.Visible = False
                    Case "Enable Tag Mode Checkbox".ToLower
                        OptionBar.EnableTagModeCheckbox.Visible = False
                    Case "Edit Mode Checkbox".ToLower
                        ' The edit-mode checkbox is only touched when the option bar provides one,
                        ' so the other option bar cases are unaffected.
                        If OptionBar.EditModeCheckbox IsNot Nothing Then
                            OptionBar.EditModeCheckbox.visible = False
                        End If

                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Company list counterpart. Its option bar has an Include Divisions checkbox in place of the
    ''' contact list's tag and lookup controls.
    ''' </summary>
    Private Sub HideCpyListMenu(ByVal Name As String)
        Dim OptionBar As clsCompanyListOptionBar
        If GetView(cylv) Then
            cylv.HideMenuItem(Name)
            If Name = "Customize Columns".ToLower Then
                cylv.HideMenuItem("Customise Columns")
            End If
            OptionBar = cylv.OptionBar
            If OptionBar IsNot Nothing Then
                Select Case Name.ToLower
                    Case "Customize Columns".ToLower
                        OptionBar.OptionsButton.Visible = False
                    Case "LookFor Textbox".ToLower
                        OptionBar.LookForTextbox.Visible = False
                    Case "Include Divisions Checkbox".ToLower
                        OptionBar.IncludeDivisionsCheckbox.Visible = False
                    Case "Edit Mode Checkbox".ToLower
                        If OptionBar.EditModeCheckbox IsNot Nothing Then
                            OptionBar.EditModeCheckbox.visible = False
                        End If

                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Group list counterpart. Its option bar has an Include Subgroups checkbox.
    ''' </summary>
    Private Sub HideGroupListMenu(ByVal Name As String)
        Dim OptionBar As clsGroupListOptionBar
        If GetView(glv) Then
            glv.HideMenuItem(Name)
            If Name = "Customize Columns".ToLower Then
                glv.HideMenuItem("Customise Columns")
            End If
            OptionBar = glv.OptionBar
            If OptionBar IsNot Nothing Then
                Select Case Name.ToLower
                    Case "Customize Columns".ToLower
                        OptionBar.OptionsButton.Visible = False
                    Case "LookFor Textbox".ToLower
                        OptionBar.LookForTextbox.Visible = False
                    Case "Include Subgroups Checkbox".ToLower
                        OptionBar.IncludeSubGroupsCheckbox.Visible = False
                    Case "Edit Mode Checkbox".ToLower
                        If OptionBar.EditModeCheckbox IsNot Nothing Then
                            OptionBar.EditModeCheckbox.visible = False
                        End If

                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Show Private and Show Cleared are hidden as dropdown entries keyed by Name as passed. Unlike
    ''' DisableMIOptionsButton, this never hides the Options button itself.
    ''' </summary>
    Private Sub HideCalendarMenu(ByVal Name As String)
        Dim OptionBar As clsCalendarOptionBar
        Dim TopViewBar As clsTopViewBar
        If GetView(calv) Then
            calv.HideMenuItem(Name)
            If Name = "Customize Columns".ToLower Then
                calv.HideMenuItem("Customise Columns")
            End If
            OptionBar = calv.OptionBar
            If OptionBar IsNot Nothing Then
                Select Case Name.ToLower
                    Case "Select Users".ToLower
                        OptionBar.SelectUsersButton.Visible = False
                    Case "Show/Hide Filters".ToLower
                        ' The filters toggle lives on the top view bar, not on the option bar, yet
                        ' this case only runs when the option bar exists, because the whole Select
                        ' is inside that test.
                        TopViewBar = calv.TopViewBar
                        If TopViewBar IsNot Nothing Then
                            TopViewBar.ShowHideFiltersButton.Visible = False
                        End If
                    Case "Show Private".ToLower, "Show Cleared".ToLower
                        If OptionBar IsNot Nothing Then
                            OptionBar.OptionsButton.SubItems(Name).Visible = False
                        End If
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Task list counterpart of the calendar routine. It adds a column option, and the dropdown
    ''' entries are keyed by Name as passed.
    ''' </summary>
    Private Sub HideTaskListMenu(ByVal Name As String)
        Dim OptionBar As clsTaskListOptionBar
        Dim Button As Button
        If GetView(tv) Then
            tv.HideMenuItem(Name)
            If Name = "Customize Columns".ToLower Then
                tv.HideMenuItem("Customise Columns")
            End If
            OptionBar = tv.OptionBar
            If OptionBar IsNot Nothing Then
                Select Case Name.ToLower
                    Case "Customize Columns".ToLower
                        OptionBar.OptionsButton.Visible = False
                    Case "Select Users".ToLower
                        OptionBar.SelectUsersButton.Visible = False
                    Case "Show/Hide Filters".ToLower
                        ' The filters button is read through the task wrapper's top view bar and
                        ' is hidden only when that property returns a button.
                        Button = tv.TopViewBar.ShowHideFiltersButton
                        If Button IsNot Nothing Then
                            Button.Visible = False
                        End If
                    Case "Show Private".ToLower, "Show Cleared Tasks".ToLower, "Only Show Timeless".ToLower, "Show Outlook Tasks".ToLower
                        If OptionBar IsNot Nothing Then
                            OptionBar.OptionsButton.SubItems(Name).Visible = False
                        End If
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Here the Select is not inside an option bar test. Each case checks the bar it uses, so
    ''' filter bar names still work when there is no option bar, and the reverse also holds.
    ''' </summary>
    Private Sub HideOppListMenu(ByVal Name As String)
        Dim OppFilterBar As clsOpportunityFilterBar
        Dim optionbar As clsOpportunityOptionBar
        Dim Button As Button
        If GetView(ov) Then
            ov.HideMenuItem(Name)
            If Name = "Customize Columns".ToLower Then
                ov.HideMenuItem("Customise Columns")
            End If
            OppFilterBar = ov.FilterBar
            optionbar = ov.OptionBar
            Select Case Name.ToLower
                Case "Customize Columns".ToLower, "Show Private".ToLower
                    If optionbar IsNot Nothing Then
                        ' Both the column chooser and the private option are entries of the
                        ' options dropdown, looked up by Name as passed. The Options button stays
                        ' visible.
                        optionbar.OptionsButton.SubItems(Name).Visible = False
                    End If
                Case "Reset Button".ToLower
                    If OppFilterBar IsNot Nothing Then
                        OppFilterBar.ResetButton.Visible = False
                    End If
                Case "Show/Hide Filters".ToLower
                    Button = ov.TopViewBar.ShowHideFiltersButton
                    If Button IsNot Nothing Then
                        Button.Visible = False
                    End If
                Case "Select Users".ToLower
                    If OppFilterBar IsNot Nothing Then
                        OppFilterBar.SelectUsersButton.Visible = False
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Hides or disables a navigation bar entry. "LayoutButton" is matched with case counted and
    ''' goes to the layout dropdown; any other name is handled as a navigation entry.
    ''' </summary>
    Private Sub HideViewBarMenu(ByVal Name As String)
        Dim NavBar As clsNavBar
        Dim NavBarPanel As clsNavigationBarPanel
        If Name = "LayoutButton" Then
            ' A new navigation bar panel wrapper is made on every call for the layout dropdown. It
            ' is not cached in a module field, so ResetOtherItemsObjects does not affect it.
            NavBarPanel = New clsNavigationBarPanel(ACTAPP)
            If NavBarPanel IsNot Nothing Then
                NavBarPanel.LayoutDropdown.Visible = False
            End If
        Else
            ' The navigation bar belongs to the host window, so the contact view wrapper reaches it
            ' from any view; GetView would build the wrapper of the view shown instead.
            If cv Is Nothing Then cv = New clsContactView(ACTAPP)
            If GetView(cv) Then
                NavBar = cv.NavBar
                If NavBar IsNot Nothing Then
                    ' The two steps have separate handlers, so a failure in the menu lookup still
                    ' lets the entry scan below run.
                    Try
                        NavBar.HideMenuItem(Name)
                    Catch ex As Exception

                    End Try
                    Try
                        If NavBar.SubItems IsNot Nothing Then
                            ' Disables rather than hides the first navigation entry whose Text
                            ' equals Name exactly, with case counted. The loop stops there, so
                            ' later entries with the same text stay enabled.
                            For i As Integer = 0 To NavBar.SubItems.Count - 1
                                If NavBar.SubItems(i).Text = Name Then
                                    NavBar.SubItems(i).Enabled = False
                                    Exit For
                                End If
                            Next
                        End If
                    Catch ex As Exception

                    End Try

                End If
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Routes a right-click item by its Category to the Hide routine of the given view and passes
    ''' the item's Text unchanged, so names here keep their original case. The IndexOf test screens
    ''' categories before the exact Select. A category that passes the screen but matches no case
    ''' does nothing, and both tests count case.
    ''' </summary>
    Public Sub DisableRMI(ByVal rmi As clsRightClickMenuItem, ByVal view As View)
        If view = View.ContactDetailView Then
            If rmi.Category.IndexOf("Contacts") > -1 Then
                Select Case rmi.Category
                    Case "Contacts Layout"
                        HideContactTopPanelMenu(rmi.Text)
                    Case "Contacts Notes"
                        HideContactNotesMenu(rmi.Text)
                    Case "Contacts History"
                        HideContactHistoryMenu(rmi.Text)
                    Case "Contacts Activities"
                        HideContactActivitiesMenu(rmi.Text)
                    Case "Contacts Opportunities"
                        HideContactOppMenu(rmi.Text)
                    Case "Contacts Groups"
                        HideContactGroupsMenu(rmi.Text)
                    Case "Contacts Companies"
                        HideContactCompaniesMenu(rmi.Text)
                    Case "Contacts Secondary Contacts"
                        HideContactSecondaryMenu(rmi.Text)
                    Case "Contacts Documents"
                        HideContactDocumentsMenu(rmi.Text)
                End Select
            ElseIf rmi.Category = "ViewBar" Then
                HideViewBarMenu(rmi.Text)
            End If
        ElseIf view = View.ContactListView Then
            ' List views have a single routine each, so any category containing the list's name is
            ' enough and no further Select is needed.
            If rmi.Category.IndexOf("Contact List") > -1 Then
                HideContactListMenu(rmi.Text)
            End If
        ElseIf view = View.GroupDetailView Then
            If rmi.Category.IndexOf("Groups") > -1 Then
                Select Case rmi.Category
                    Case "Groups Layout"
                        HideGroupTopPanelMenu(rmi.Text)
                    Case "Groups Notes"
                        HideGroupNotesMenu(rmi.Text)
                    Case "Groups History"
                        HideGroupHistoryMenu(rmi.Text)
                    Case "Groups Activities"
                        HideGroupActivitiesMenu(rmi.Text)
                    Case "Groups Opportunities"
                        HideGroupOppMenu(rmi.Text)
                    Case "Groups Documents"
                        HideGroupDocumentsMenu(rmi.Text)
                End Select
            End If
        ElseIf view = View.GroupListView Then
            If rmi.Category.IndexOf("Group List") > -1 Then
                HideGroupListMenu(rmi.Text)
            End If
        ElseIf view = View.CompanyDetailView Then
            If rmi.Category.IndexOf("Companies") > -1 Then
                Select Case rmi.Category
                    Case "Companies Layout"
                        HideCpyTopPanelMenu(rmi.Text)
                    Case "Companies Notes"
                        HideCpyNotesMenu(rmi.Text)
                    Case "Companies History"
                        HideCpyHistoryMenu(rmi.Text)
                    Case "Companies Activities"
                        HideCpyActivitiesMenu(rmi.Text)
                    Case "Companies Opportunities"
                        HideCpyOppMenu(rmi.Text)
                    Case "Companies Documents"
                        HideCpyDocumentsMenu(rmi.Text)
                    ' In the company view, the plain "Companies" category names navigation bar
                    ' entries, not a tab menu, so it goes to HideViewBarMenu.
                    Case "Companies"
                        HideViewBarMenu(rmi.Text)
                End Select
            End If
        ElseIf view = View.CompanyListView Then
            If rmi.Category.IndexOf("Company List") > -1 Then
                HideCpyListMenu(rmi.Text)
            End If
        ElseIf view = View.CalendarView Then
            If rmi.Category.IndexOf("Calendar") > -1 Then
                HideCalendarMenu(rmi.Text)
            End If
        ElseIf view = View.TaskView Then
            If rmi.Category.IndexOf("Task List") > -1 Then
                HideTaskListMenu(rmi.Text)
            End If
        ElseIf view = View.OpportunityView Then
            If rmi.Category.IndexOf("Opportunity List") > -1 Then
                HideOppListMenu(rmi.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides one dropdown entry by key and then shows or hides the whole button, depending on
    ''' whether any entry remains visible. For example, with entries selectColumns and
    ''' includePrivateCheckbox, hiding selectColumns leaves the button shown, and hiding
    ''' includePrivateCheckbox as well hides it. Button is late-bound and must expose SubItems.
    ''' </summary>
    Public Sub DisableMIOptionsButton(ByVal Button As Object, ByVal Text As String)
        Dim bAnyVisible As Boolean = False
        If Button IsNot Nothing Then
            'Hide the named dropdown item, then hide the button itself when none of its items stays visible.
            Try
                ' Indexes SubItems by key. A missing key throws and is discarded, and the
                ' visibility scan below runs anyway.
                Button.SubItems(Text).Visible = False
            Catch
            End Try
            ' The scan stops at the first visible entry. With no subitems the loop never runs,
            ' bAnyVisible stays False, and the button is hidden.
            For i As Integer = 0 To Button.SubItems.Count - 1
                If Button.SubItems(i).Visible = True Then
                    bAnyVisible = True
                    Exit For
                End If
            Next
            ' Visibility is assigned on every call, so a button that still has a visible entry is
            ' set visible even if something else had hidden it earlier.
            Button.Visible = bAnyVisible
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the wrapper passed by reference exists, building it first if it is
    ''' Nothing. An existing wrapper is returned as is, without checking that it still matches the
    ''' view shown.
    ''' </summary>
    Private Function GetView(ByRef v) As Boolean
        If v Is Nothing Then
            ' The wrapper type comes from GetCurrentView, not from the field passed in or from the
            ' view the dispatchers were given.
            Select Case GetCurrentView()
                Case View.ContactDetailView
                    ' Constructor exceptions are discarded, which leaves v as Nothing, so the
                    ' function returns False and the caller skips all its work.
                    Try
                        v = New clsContactView(ACTAPP)
                    Catch ex As Exception

                    End Try
                Case View.CompanyDetailView
                    Try
                        v = New clsCompanyView(ACTAPP)
                    Catch ex As Exception

                    End Try
                Case View.GroupDetailView
                    Try
                        v = New clsGroupView(ACTAPP)
                    Catch ex As Exception

                    End Try
                Case View.ContactListView
                    Try
                        v = New clsContactListView(ACTAPP)
                    Catch ex As Exception

                    End Try
                Case View.CompanyListView
                    Try
                        v = New clsCompanyListView(ACTAPP)
                    Catch ex As Exception

                    End Try
                Case View.GroupListView
                    Try
                        v = New clsGroupListView(ACTAPP)
                    Catch ex As Exception

                    End Try
                Case View.CalendarView
                    Try
                        v = New clsCalendarView(ACTAPP)
                    Catch ex As Exception

                    End Try
                Case View.TaskView
                    Try
                        v = New clsTaskListView(ACTAPP)
                    Catch ex As Exception

                    End Try
                Case View.OpportunityView
                    Try
                        v = New clsOpportunityView(ACTAPP)
                    Catch ex As Exception

                    End Try
            End Select
        End If
        ' False when v was Nothing and the current view matched no case, or when its constructor
        ' threw.
        Return v IsNot Nothing
    End Function

End Module
