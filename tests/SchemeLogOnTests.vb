Imports Act.UI
Imports DevComponents.DotNetBar

''' <summary>001 at log-on: the licence check, then the user's scheme hides what it unchecks.</summary>
Public Class SchemeLogOnTests
    Inherits MenuManagementHost

    Public Sub New()
        ' Record "1" gets "Sales" and "2" gets none. In the tests below, "chris" gets the scheme
        ' and "dana" gets nothing.
        WriteDataFile("Users.dat", "1|Sales", "2|")
        ' The record has the name, two menu command keys, the separator, and then eight
        ' "Part:Item" entries joined by "|".
        WriteDataFile("Schemes.dat", "Sales|mnuContacts/insertnote|mnuWrite/letter" & cSeparator &
                      "Contacts Notes:Filter Notes|Contacts Notes:Select Users|Contacts Notes:Customize Columns|Contacts Notes:Show Private|" &
                      "Contact List:LookFor Textbox|ViewBar:Calendar|ViewBar:LayoutButton|ViewBar:Large Icons")
    End Sub

    Private Function LogOn(ByVal sUser As String, ByVal Script As Dialogs) As ActApplication
        Dim App As ActApplication = StartHost()
        ' Runs under the script, so any window that log-on opens must be answered by a queued
        ' step. Otherwise the test fails.
        Script.Run(Sub() App.LogOn(sUser))
        Return App
    End Function

    Private Shared Function HiddenCommands(ByVal App As ActApplication) As String()
        ' Lists the names of hidden items, in the order the manager holds them.
        Return App.MenuToolbarManager.Items.Where(Function(i) Not i.Visible).Select(Function(i) i.Name).ToArray
    End Function

    Private Shared Function Part(ByVal App As ActApplication, ByVal sName As String) As Control
        Return App.Controls.Find(sName, True)(0)
    End Function

    Private Shared Function MenuEntryShown(ByVal App As ActApplication, ByVal sPart As String, ByVal sText As String) As Boolean
        ' Uses Available, not Visible: a ToolStripItem's Visible reads false whenever its strip is
        ' not shown, while Available gives the item's own setting.
        Return Part(App, sPart).ContextMenuStrip.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = sText).Available
    End Function

    Private Shared Function Shown(ByVal App As ActApplication, ByVal sPart As String, ByVal sControl As String) As Boolean
        Return Part(App, sPart).Controls.Find(sControl, True)(0).Visible
    End Function

    <Fact>
    Public Sub SchemeHidesItsUncheckedCommandsForItsUserOnly()
        ' Sets first and last run to one day ago. No Message step is queued, so the licence check
        ' must pass without a message box.
        SetTrial(-1, -1)
        Assert.Empty(HiddenCommands(LogOn("dana", New Dialogs)))
        ' Each LogOn starts its own host, and Dispose closes all of them.
        Assert.Equal({"mnuContacts/insertnote", "mnuWrite/letter"}, HiddenCommands(LogOn("chris", New Dialogs)))
    End Sub

    <Fact>
    Public Sub SchemeHidesOtherItemsInEveryViewShown()
        SetTrial(-1, -1)
        Dim App As ActApplication = LogOn("chris", New Dialogs)
        ' The second pass checks that the scheme is applied again once ShowView has rebuilt the
        ' contact detail view.
        For i As Integer = 1 To 2
            ' The hidden "Insert Note" command, and the right-click items of the notes tab.
            Assert.False(MenuEntryShown(App, "TopPanel", "Insert Note"))
            Assert.False(MenuEntryShown(App, "NotesTab", "Insert Note"))
            Assert.False(Shown(App, "NotesTab", "InsertNoteButton"))
            Assert.False(MenuEntryShown(App, "NotesTab", "Filter Notes"))
            ' Items the scheme does not list stay shown, so hiding reaches only the listed ones.
            Assert.True(MenuEntryShown(App, "NotesTab", "Print Notes"))
            Assert.False(Shown(App, "NotesTab", "SelectUserButton"))
            Assert.False(Shown(App, "NotesTab", "OptionsButton"))
            Assert.True(Shown(App, "HistoryTab", "OptionsButton"))
            ' A list view's option bar; then back to the contact detail view, which the host builds anew.
            App.ShowView("Act.UI.IContactListView")
            Assert.False(Shown(App, "OptionBar", "LookForTextbox"))
            Assert.True(Shown(App, "OptionBar", "EditModeCheckbox"))
            App.ShowView("Act.UI.IContactDetailView")
        Next
        Dim NavBar As Bar = Part(App, "NavBar")
        ' The nav bar's Calendar item is checked through Enabled, and it must be the only disabled
        ' item.
        Assert.Equal({"Calendar"}, NavBar.Items.Where(Function(i) Not i.Enabled).Select(Function(i) i.Text))
        Assert.False(MenuEntryShown(App, "NavBar", "Large Icons"))
        Assert.False(Shown(App, "NavigationBarPanel", "LayoutDropdown"))
    End Sub

    <Fact>
    Public Sub PartsMissingFromTheViewShownAreSkipped()
        SetTrial(-1, -1)
        ' Replaces the scheme with right-click entries only. Some of them name parts that the
        ' handler below removes.
        WriteDataFile("Schemes.dat", "Sales|" & cSeparator & "Contacts Layout:Company Link Button|Contacts Layout:View Groups/Companies Button|" &
                      "Contacts Documents:Add Document|Groups Documents:Add Document")
        ' The handler runs on each view shown, before the plug-in, and disposes TopPanel and
        ' DocumentsTab. Log-on must still apply the entries whose parts remain.
        Dim App As ActApplication = StartHost(Sub(s, e)
                                                  For Each c As Control In Part(App, "ViewHost").Controls.Find("TopPanel", True).Concat(Part(App, "ViewHost").Controls.Find("DocumentsTab", True)).ToArray
                                                      c.Dispose()
                                                  Next
                                              End Sub)
        Call New Dialogs().Run(Sub() App.LogOn("chris"))
        ' TopViewBar is not removed by the handler, so its entry is still applied.
        Assert.False(Shown(App, "TopViewBar", "ViewGroupsCompaniesButton"))
        App.ShowView("Act.UI.IGroupDetailView")
        ' Showing the group view runs the handler again. It must end with no DocumentsTab and no
        ' exception.
        Assert.Empty(App.Controls.Find("DocumentsTab", True))
    End Sub

    <Theory>
    <InlineData(-30, -1, "The 21-day trial period has expired. Please register the program (Help > About...).")>
    <InlineData(-5, 2, "The computer clock was set back.")>
    Public Sub TrialPastItsDaysOrWithTheClockSetBackAppliesNothing(ByVal FirstRunDays As Integer, ByVal LastRunDays As Integer, ByVal sReason As String)
        ' In the first case, first run was 30 days ago and last run yesterday. In the second, last
        ' run is recorded two days ahead.
        SetTrial(FirstRunDays, LastRunDays)
        ' One Message step answers the licence message with OK, and its text is kept for the check
        ' below.
        Dim Script As Dialogs = New Dialogs().Message
        Dim App As ActApplication = LogOn("chris", Script)
        Assert.Equal({sReason}, Script.Messages)
        ' Nothing is hidden and the button stays shown, so the scheme was not applied.
        Assert.Empty(HiddenCommands(App))
        Assert.True(Shown(App, "NotesTab", "InsertNoteButton"))
    End Sub
End Class
