Imports System.Runtime.CompilerServices
Imports Act.UI
Imports DevComponents.DotNetBar

' Wrappers over the parts of the host's window. Each finds its part, a control named after the
' property that returns it, so that the Hide methods act on the real control.
Namespace Global.Fenmelix.UI

    ''' <summary>
    ''' A part of the host window: its child controls are found by Name, and HideMenuItem hides an
    ''' entry of its context menu. A part that the host does not hold is Nothing.
    ''' </summary>
    Public Class clsPart
        ''' <summary>
        ''' The control this part wraps, fixed at construction. It is Nothing when the searched
        ''' control was not found; Child, Part and HideMenuItem then return Nothing or do nothing.
        ''' </summary>
        Protected ReadOnly Host As Control

        ''' <summary>
        ''' Host may be Nothing: the view and panel constructors pass the result of a search
        ''' straight in.
        ''' </summary>
        Public Sub New(ByVal Host As Control)
            Me.Host = Host
        End Sub

        ''' <summary>
        ''' When called with no argument, CallerMemberName makes the compiler pass the caller's
        ''' member name, so a property getter named InsertNoteButton searches for a control named
        ''' "InsertNoteButton". Find with True searches all descendants of Host, not only its direct
        ''' children, and FirstOrDefault keeps the first match or gives Nothing.
        ''' GetButtonNextToField passes a name itself and so searches for a field instead.
        ''' </summary>
        Protected Function Child(<CallerMemberName> Optional ByVal Name As String = "") As Control
            If Host Is Nothing Then Return Nothing
            Return Host.Controls.Find(Name, True).FirstOrDefault
        End Function

        ''' <summary>
        ''' Finds the control named after the calling property, as Child does, and wraps it in a new
        ''' T. Activator.CreateInstance picks T's constructor that takes one Control argument, so
        ''' every part class fetched this way declares New(ByVal Host As Control); without it the
        ''' call throws MissingMethodException. Each read searches again and builds a new wrapper;
        ''' nothing is cached, so the result follows the controls present at that moment.
        ''' </summary>
        Protected Function Part(Of T As clsPart)(<CallerMemberName> Optional ByVal Name As String = "") As T
            Dim c As Control = Child(Name)
            ' A missing control yields Nothing, not a part with an empty host, so callers must
            ' test the part before reading its members.
            If c Is Nothing Then Return Nothing
            ' The found control becomes the new part's Host, so that part's own lookups search
            ' only inside it.
            Return CType(Activator.CreateInstance(GetType(T), c), T)
        End Function

        ''' <summary>Hides the context-menu entry whose text, without "&amp;" and "...", equals Text, case ignored.</summary>
        Public Sub HideMenuItem(ByVal Text As String)
            ' Without a host or a context menu there is nothing to hide.
            If Host Is Nothing OrElse Host.ContextMenuStrip Is Nothing Then Exit Sub
            ' Only the menu's top-level Items are visited, not entries inside their drop-downs.
            ' The loop does not stop at a match, so every entry with that text is hidden.
            For Each Item As ToolStripItem In Host.ContextMenuStrip.Items
                ' Only the item's text is cleaned; Text is compared as given, so it must already
                ' lack "&" and "...". Example: "&Edit Contact..." becomes "Edit Contact", which
                ' matches "edit contact" because the last argument True ignores case. Available =
                ' False hides the entry and takes it out of the menu's layout.
                If String.Compare(Item.Text.Replace("&", "").Replace("...", ""), Text, True) = 0 Then Item.Available = False
            Next
        End Sub
    End Class

    ''' <summary>A view of the host, found by its view name while it is the view shown.</summary>
    Public Class clsView
        Inherits clsPart
        ''' <summary>
        ''' Kept for searches outside the view's own controls, as clsContactView.NavBar does.
        ''' </summary>
        Protected ReadOnly App As ActApplication

        ''' <summary>
        ''' ViewName must be the name the host gives the view's control, the same strings
        ''' GetCurrentView compares, such as "Act.UI.ICalendarView". A view that is not found leaves
        ''' Host as Nothing, and every part of it then reads as Nothing.
        ''' </summary>
        Public Sub New(ByVal App As ActApplication, ByVal ViewName As String)
            ' MyBase.New must be the first statement, so this search uses the App argument before
            ' Me.App is set; App must not be Nothing.
            MyBase.New(App.Controls.Find(ViewName, True).FirstOrDefault)
            Me.App = App
        End Sub
    End Class

    ''' <summary>A view with a top view bar: the contact detail view, the calendar, the task list and the opportunity list.</summary>
    Public Class clsTopViewBarView
        Inherits clsView
        Public Sub New(ByVal App As ActApplication, ByVal ViewName As String)
            MyBase.New(App, ViewName)
        End Sub
        Public ReadOnly Property TopViewBar As clsTopViewBar
            Get
                ' Searches the view for a control named "TopViewBar", the name of this property.
                Return Part(Of clsTopViewBar)()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps the bar found by clsTopViewBarView.TopViewBar; both buttons are searched only inside
    ''' that bar.
    ''' </summary>
    Public Class clsTopViewBar
        Inherits clsPart
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
        Public ReadOnly Property ViewGroupsCompaniesButton As Control
            Get
                Return Child()
            End Get
        End Property
        ''' <summary>
        ''' Child returns a Control that this getter narrows to Button at run time, so a control of
        ''' this name that is not a Button makes the read throw InvalidCastException.
        ''' </summary>
        Public ReadOnly Property ShowHideFiltersButton As Button
            Get
                Return Child()
            End Get
        End Property
    End Class

    ''' <summary>A part whose options button drops down entries found by key.</summary>
    Public Class clsOptionsPart
        Inherits clsPart
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
        ''' <summary>
        ''' The same run-time narrowing applies: the control named "OptionsButton" must be a
        ''' DotNetBar ButtonX. Every class derived from clsOptionsPart inherits this lookup, each
        ''' inside its own host.
        ''' </summary>
        Public ReadOnly Property OptionsButton As ButtonX
            Get
                Return Child()
            End Get
        End Property
    End Class

#Region "Contact detail view"

    ''' <summary>
    ''' Each tab property searches the contact detail view for a control named after the property,
    ''' such as "NotesTab" or "DocumentsTab", and wraps it in the matching tab class; a tab the view
    ''' does not hold reads as Nothing.
    ''' </summary>
    Public Class clsContactView
        Inherits clsTopViewBarView
        Public Sub New(ByVal App As ActApplication)
            ' The string GetCurrentView maps to View.ContactDetailView.
            MyBase.New(App, "Act.UI.IContactDetailView")
        End Sub
        Public ReadOnly Property TopPanel As clsContactTopPanel
            Get
                Return Part(Of clsContactTopPanel)()
            End Get
        End Property
        Public ReadOnly Property NotesTab As clsContactNotesTab
            Get
                Return Part(Of clsContactNotesTab)()
            End Get
        End Property
        Public ReadOnly Property HistoryTab As clsContactHistoryTab
            Get
                Return Part(Of clsContactHistoryTab)()
            End Get
        End Property
        Public ReadOnly Property ActivitiesTab As clsContactActivitiesTab
            Get
                Return Part(Of clsContactActivitiesTab)()
            End Get
        End Property
        Public ReadOnly Property OpportunitiesTab As clsContactOpportunitiesTab
            Get
                Return Part(Of clsContactOpportunitiesTab)()
            End Get
        End Property
        Public ReadOnly Property GroupsTab As clsContactGroupsTab
            Get
                Return Part(Of clsContactGroupsTab)()
            End Get
        End Property
        Public ReadOnly Property CompaniesTab As clsContactCompaniesTab
            Get
                Return Part(Of clsContactCompaniesTab)()
            End Get
        End Property
        Public ReadOnly Property SecondaryTab As clsContactSecondaryTab
            Get
                Return Part(Of clsContactSecondaryTab)()
            End Get
        End Property
        Public ReadOnly Property DocumentsTab As clsContactDocumentsTab
            Get
                Return Part(Of clsContactDocumentsTab)()
            End Get
        End Property
        ''' <summary>The navigation bar of the host window, whichever view is shown.</summary>
        Public ReadOnly Property NavBar As clsNavBar
            Get
                ' Searches the whole application window, not this view's Host as Part would, so
                ' the bar is found wherever it lies in the window.
                Dim c As Control = App.Controls.Find("NavBar", True).FirstOrDefault
                ' Returns Nothing rather than a clsNavBar with no host, so SubItems always has a
                ' control to cast when reached from here.
                If c Is Nothing Then Return Nothing
                Return New clsNavBar(c)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Fields are found by the field's name rather than by a property name, so this panel has no
    ''' lookup properties of its own.
    ''' </summary>
    Public Class clsContactTopPanel
        Inherits clsPart
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
        ''' <summary>The button that follows the field's control in the panel.</summary>
        Public Function GetButtonNextToField(ByVal Field As Act.Framework.Contacts.ContactFieldDescriptor) As Button
            ' Passing Field.Name overrides CallerMemberName, so the search is for the control
            ' named like the field, anywhere under the panel.
            Dim c As Control = Child(Field.Name)
            If c Is Nothing Then Return Nothing
            ' The button is the next control in the parent's Controls collection, which is ordered
            ' by index, not by position on screen: a field at index 3 gives the control at index
            ' 4. The field's own parent is used, not Host, because Find may have reached it inside
            ' nested containers. TryCast gives Nothing when that next control is not a Button.
            Return TryCast(c.Parent.Controls(c.Parent.Controls.GetChildIndex(c) + 1), Button)
        End Function
    End Class

    ''' <summary>
    ''' Its buttons are searched only inside the notes tab, so the same names in other tabs do not
    ''' clash. clsGroupsNotesTab and clsCpyNotesTab inherit these lookups.
    ''' </summary>
    Public Class clsContactNotesTab
        Inherits clsOptionsPart
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
        Public ReadOnly Property SelectUserButton As Control
            Get
                Return Child()
            End Get
        End Property
        Public ReadOnly Property SelectDateDropdown As Control
            Get
                Return Child()
            End Get
        End Property
        Public ReadOnly Property InsertNoteButton As Control
            Get
                Return Child()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' clsGroupsHistoryTab and clsCpyHistoryTab inherit these lookups for the group and company
    ''' views, each searching its own tab.
    ''' </summary>
    Public Class clsContactHistoryTab
        Inherits clsOptionsPart
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
        Public ReadOnly Property SelectUserButton As Control
            Get
                Return Child()
            End Get
        End Property
        Public ReadOnly Property AttachFileButton As Control
            Get
                Return Child()
            End Get
        End Property
        Public ReadOnly Property RecordHistoryButton As Control
            Get
                Return Child()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Base of clsGroupsActivitiesTab, clsCpyActivitiesTab and clsGroupsOpportunitiesTab, so each
    ''' of those tabs offers SelectUserButton and OptionsButton.
    ''' </summary>
    Public Class clsContactActivitiesTab
        Inherits clsOptionsPart
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
        Public ReadOnly Property SelectUserButton As Control
            Get
                Return Child()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Only the contact view uses this class; the group and company opportunity tabs derive from
    ''' clsContactActivitiesTab and have no NewOppButton.
    ''' </summary>
    Public Class clsContactOpportunitiesTab
        Inherits clsOptionsPart
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
        Public ReadOnly Property NewOppButton As Control
            Get
                Return Child()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' clsContactCompaniesTab inherits this class, so the companies tab is searched for a control
    ''' with the same name, "AddContactButton".
    ''' </summary>
    Public Class clsContactGroupsTab
        Inherits clsOptionsPart
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
        Public ReadOnly Property AddContactButton As Control
            Get
                Return Child()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Adds no members: it gives CompaniesTab its own type while reusing the groups tab's lookups.
    ''' </summary>
    Public Class clsContactCompaniesTab
        Inherits clsContactGroupsTab
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
    End Class

    Public Class clsContactSecondaryTab
        Inherits clsOptionsPart
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
        Public ReadOnly Property NewContactButton As Control
            Get
                Return Child()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Derives from clsPart, not clsOptionsPart, so a documents tab has no OptionsButton; the group
    ''' and company document tabs inherit these four buttons.
    ''' </summary>
    Public Class clsContactDocumentsTab
        Inherits clsPart
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
        Public ReadOnly Property AddFileButton As Control
            Get
                Return Child()
            End Get
        End Property
        Public ReadOnly Property RemoveFileButton As Control
            Get
                Return Child()
            End Get
        End Property
        Public ReadOnly Property EditFileButton As Control
            Get
                Return Child()
            End Get
        End Property
        Public ReadOnly Property MapDataButton As Control
            Get
                Return Child()
            End Get
        End Property
    End Class

    Public Class clsNavBar
        Inherits clsPart
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
        Public ReadOnly Property SubItems As SubItemsCollection
            Get
                ' DirectCast needs Host to be a DotNetBar Bar; any other control makes the read
                ' throw InvalidCastException.
                Return DirectCast(Host, Bar).Items
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Looked up in the application window itself rather than inside a view.
    ''' </summary>
    Public Class clsNavigationBarPanel
        Inherits clsPart
        Public Sub New(ByVal App As ActApplication)
            ' False limits Find to the application window's direct children, so a control of this
            ' name nested deeper is not found and Host stays Nothing.
            MyBase.New(App.Controls.Find("NavigationBarPanel", False).FirstOrDefault)
        End Sub
        Public ReadOnly Property LayoutDropdown As Control
            Get
                Return Child()
            End Get
        End Property
    End Class

#End Region

#Region "Group and company detail views"

    ''' <summary>
    ''' Its tab properties use the same names as the contact view's, such as "NotesTab", but search
    ''' only the group view, and wrap the results in group classes that mostly inherit the contact
    ''' tab classes.
    ''' </summary>
    Public Class clsGroupView
        Inherits clsView
        Public Sub New(ByVal App As ActApplication)
            MyBase.New(App, "Act.UI.IGroupDetailView")
        End Sub
        Public ReadOnly Property TopPanel As clsGroupsTopPanel
            Get
                Return Part(Of clsGroupsTopPanel)()
            End Get
        End Property
        Public ReadOnly Property ContactsTab As clsGroupsContactsTab
            Get
                Return Part(Of clsGroupsContactsTab)()
            End Get
        End Property
        Public ReadOnly Property NotesTab As clsGroupsNotesTab
            Get
                Return Part(Of clsGroupsNotesTab)()
            End Get
        End Property
        Public ReadOnly Property HistoryTab As clsGroupsHistoryTab
            Get
                Return Part(Of clsGroupsHistoryTab)()
            End Get
        End Property
        Public ReadOnly Property ActivitiesTab As clsGroupsActivitiesTab
            Get
                Return Part(Of clsGroupsActivitiesTab)()
            End Get
        End Property
        Public ReadOnly Property OpportunitiesTab As clsGroupsOpportunitiesTab
            Get
                Return Part(Of clsGroupsOpportunitiesTab)()
            End Get
        End Property
        Public ReadOnly Property DocumentsTab As clsGroupsDocumentsTab
            Get
                Return Part(Of clsGroupsDocumentsTab)()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Its tab types are the clsCpy classes, each a subclass adding no members to a contact or
    ''' group tab class, so the company tabs expose the same buttons as those.
    ''' </summary>
    Public Class clsCompanyView
        Inherits clsView
        Public Sub New(ByVal App As ActApplication)
            MyBase.New(App, "Act.UI.ICompanyDetailView")
        End Sub
        Public ReadOnly Property TopPanel As clsCompanyTopPanel
            Get
                Return Part(Of clsCompanyTopPanel)()
            End Get
        End Property
        Public ReadOnly Property ContactsTab As clsCpyContactsTab
            Get
                Return Part(Of clsCpyContactsTab)()
            End Get
        End Property
        Public ReadOnly Property NotesTab As clsCpyNotesTab
            Get
                Return Part(Of clsCpyNotesTab)()
            End Get
        End Property
        Public ReadOnly Property HistoryTab As clsCpyHistoryTab
            Get
                Return Part(Of clsCpyHistoryTab)()
            End Get
        End Property
        Public ReadOnly Property ActivitiesTab As clsCpyActivitiesTab
            Get
                Return Part(Of clsCpyActivitiesTab)()
            End Get
        End Property
        Public ReadOnly Property OpportunitiesTab As clsCpyOpportunitiesTab
            Get
                Return Part(Of clsCpyOpportunitiesTab)()
            End Get
        End Property
        Public ReadOnly Property DocumentsTab As clsCpyDocumentsTab
            Get
                Return Part(Of clsCpyDocumentsTab)()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Inherits clsGroupsTopPanel, which adds nothing to clsPart, so this panel offers HideMenuItem
    ''' only.
    ''' </summary>
    Public Class clsCompanyTopPanel
        Inherits clsGroupsTopPanel
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
    End Class

    Public Class clsCpyContactsTab
        Inherits clsGroupsContactsTab
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
    End Class

    Public Class clsCpyNotesTab
        Inherits clsContactNotesTab
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
    End Class

    Public Class clsCpyHistoryTab
        Inherits clsContactHistoryTab
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
    End Class

    Public Class clsCpyActivitiesTab
        Inherits clsContactActivitiesTab
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
    End Class

    ''' <summary>
    ''' Its base chain leads to clsContactActivitiesTab, so this tab offers SelectUserButton and
    ''' OptionsButton, not NewOppButton.
    ''' </summary>
    Public Class clsCpyOpportunitiesTab
        Inherits clsGroupsOpportunitiesTab
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
    End Class

    Public Class clsCpyDocumentsTab
        Inherits clsContactDocumentsTab
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
    End Class

    ''' <summary>
    ''' Adds no members to clsPart, whose only public method is HideMenuItem.
    ''' </summary>
    Public Class clsGroupsTopPanel
        Inherits clsPart
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
    End Class

    ''' <summary>
    ''' Contacts tab of the group view and base of clsCpyContactsTab, so both search for
    ''' "AddRemoveContactButton" and "OptionsButton" inside their tab.
    ''' </summary>
    Public Class clsGroupsContactsTab
        Inherits clsOptionsPart
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
        Public ReadOnly Property AddRemoveContactButton As Control
            Get
                Return Child()
            End Get
        End Property
    End Class

    Public Class clsGroupsNotesTab
        Inherits clsContactNotesTab
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
    End Class

    Public Class clsGroupsHistoryTab
        Inherits clsContactHistoryTab
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
    End Class

    Public Class clsGroupsActivitiesTab
        Inherits clsContactActivitiesTab
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
    End Class

    ''' <summary>
    ''' Derives from clsContactActivitiesTab, not clsContactOpportunitiesTab, so it searches for
    ''' "SelectUserButton" rather than "NewOppButton".
    ''' </summary>
    Public Class clsGroupsOpportunitiesTab
        Inherits clsContactActivitiesTab
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
    End Class

    Public Class clsGroupsDocumentsTab
        Inherits clsContactDocumentsTab
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
    End Class

#End Region

#Region "List, calendar, task and opportunity views"

    ''' <summary>
    ''' Derives from clsView directly, so the list has no TopViewBar; its option bar is a control
    ''' named "OptionBar" inside the list view.
    ''' </summary>
    Public Class clsContactListView
        Inherits clsView
        Public Sub New(ByVal App As ActApplication)
            MyBase.New(App, "Act.UI.IContactListView")
        End Sub
        Public ReadOnly Property OptionBar As clsContactListOptionBar
            Get
                Return Part(Of clsContactListOptionBar)()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Lookups shared by the contact, company and group list option bars, each of which adds its
    ''' own controls inside the bar.
    ''' </summary>
    Public Class clsListOptionBar
        Inherits clsOptionsPart
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
        Public ReadOnly Property LookForTextbox As Control
            Get
                Return Child()
            End Get
        End Property
        Public ReadOnly Property EditModeCheckbox As Control
            Get
                Return Child()
            End Get
        End Property
    End Class

    Public Class clsContactListOptionBar
        Inherits clsListOptionBar
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
        Public ReadOnly Property LookupSelectedButton As Control
            Get
                Return Child()
            End Get
        End Property
        Public ReadOnly Property OmitSelectedButton As Control
            Get
                Return Child()
            End Get
        End Property
        Public ReadOnly Property TagAllButton As Control
            Get
                Return Child()
            End Get
        End Property
        Public ReadOnly Property UntagAllButton As Control
            Get
                Return Child()
            End Get
        End Property
        Public ReadOnly Property EnableTagModeCheckbox As Control
            Get
                Return Child()
            End Get
        End Property
    End Class

    Public Class clsCompanyListView
        Inherits clsView
        Public Sub New(ByVal App As ActApplication)
            MyBase.New(App, "Act.UI.ICompanyListView")
        End Sub
        Public ReadOnly Property OptionBar As clsCompanyListOptionBar
            Get
                Return Part(Of clsCompanyListOptionBar)()
            End Get
        End Property
    End Class

    Public Class clsCompanyListOptionBar
        Inherits clsListOptionBar
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
        Public ReadOnly Property IncludeDivisionsCheckbox As Control
            Get
                Return Child()
            End Get
        End Property
    End Class

    Public Class clsGroupListView
        Inherits clsView
        Public Sub New(ByVal App As ActApplication)
            MyBase.New(App, "Act.UI.IGroupListView")
        End Sub
        Public ReadOnly Property OptionBar As clsGroupListOptionBar
            Get
                Return Part(Of clsGroupListOptionBar)()
            End Get
        End Property
    End Class

    Public Class clsGroupListOptionBar
        Inherits clsListOptionBar
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
        Public ReadOnly Property IncludeSubGroupsCheckbox As Control
            Get
                Return Child()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Has both TopViewBar, from clsTopViewBarView, and OptionBar, each found by its own name
    ''' inside the calendar view.
    ''' </summary>
    Public Class clsCalendarView
        Inherits clsTopViewBarView
        Public Sub New(ByVal App As ActApplication)
            MyBase.New(App, "Act.UI.ICalendarView")
        End Sub
        Public ReadOnly Property OptionBar As clsCalendarOptionBar
            Get
                Return Part(Of clsCalendarOptionBar)()
            End Get
        End Property
    End Class

    ''' <summary>The option bar of the calendar and of the task list.</summary>
    Public Class clsCalendarOptionBar
        Inherits clsOptionsPart
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
        Public ReadOnly Property SelectUsersButton As Control
            Get
                Return Child()
            End Get
        End Property
    End Class

    Public Class clsTaskListView
        Inherits clsTopViewBarView
        Public Sub New(ByVal App As ActApplication)
            MyBase.New(App, "Act.UI.ITaskListView")
        End Sub
        Public ReadOnly Property OptionBar As clsTaskListOptionBar
            Get
                Return Part(Of clsTaskListOptionBar)()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Adds no members; the task list's bar is searched for the same "SelectUsersButton" and
    ''' "OptionsButton" names as the calendar's.
    ''' </summary>
    Public Class clsTaskListOptionBar
        Inherits clsCalendarOptionBar
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
    End Class

    ''' <summary>
    ''' The host names this view "Act.UI.IOpportunityListView", the string GetCurrentView maps to
    ''' View.OpportunityView.
    ''' </summary>
    Public Class clsOpportunityView
        Inherits clsTopViewBarView
        Public Sub New(ByVal App As ActApplication)
            MyBase.New(App, "Act.UI.IOpportunityListView")
        End Sub
        Public ReadOnly Property FilterBar As clsOpportunityFilterBar
            Get
                Return Part(Of clsOpportunityFilterBar)()
            End Get
        End Property
        Public ReadOnly Property OptionBar As clsOpportunityOptionBar
            Get
                Return Part(Of clsOpportunityOptionBar)()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Has no OptionsButton; its two buttons are searched only within the filter bar.
    ''' </summary>
    Public Class clsOpportunityFilterBar
        Inherits clsPart
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
        Public ReadOnly Property SelectUsersButton As Control
            Get
                Return Child()
            End Get
        End Property
        Public ReadOnly Property ResetButton As Control
            Get
                Return Child()
            End Get
        End Property
    End Class

    Public Class clsOpportunityOptionBar
        Inherits clsOptionsPart
        Public Sub New(ByVal Host As Control)
            MyBase.New(Host)
        End Sub
    End Class

#End Region

End Namespace
