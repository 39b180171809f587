''' <summary>
''' Holds fixed text strings that name the ribbon groups, bars, buttons, checkboxes and dropdowns of
''' the menu, so every part of the assembly that refers to a menu item uses one spelling. The module
''' is Friend, so its Public constants are visible only inside this assembly. As Const values, they
''' are compiled directly into the code that uses them, and any string comparison against them
''' depends on the exact text, not on the constant's name.
''' </summary>
Friend Module modText

	' Ribbon group and bar names and used in the menu
	Public Const cSelectUsers As String = "Select Users"
	Public Const cDatesDropdown As String = "Dates Dropdown"
	Public Const cCustomizeColumns As String = "Customize Columns"
	''' <summary>
	''' The American and British spellings are kept as two constants with different text. A
	''' comparison against one never matches the other, so code that handles this item may need to
	''' check both.
	''' </summary>
	Public Const cCustomiseColumns As String = "Customise Columns"
	Public Const cShowPrivate As String = "Show Private"
	Public Const cShowCleared As String = "Show Cleared"
	Public Const cShowOnlyTimeless As String = "Only Show Timeless"
	''' <summary>
	''' The text says "Type Dropdown" in the singular although the constant name is plural. Matching
	''' goes by the text, so keep that spelling when comparing.
	''' </summary>
	Public Const cTypesDropdown As String = "Type Dropdown"
	Public Const cPrioritiesDropdown As String = "Priorities Dropdown"
	Public Const cAddRemoveContacts As String = "Add/Remove Contacts"
	Public Const cViewGroupsCompaniesButton As String = "View Groups/Companies Button"
	Public Const cPrintContact As String = "Print Contact"
	Public Const cDeleteSelected As String = "Delete Selected"
	Public Const cFilterNotes As String = "Filter Notes"
	Public Const cPrintNotes As String = "Print Notes"
	Public Const cFilterHistory As String = "Filter History"
	Public Const cPrintHistory As String = "Print History"
	Public Const cViewDetails As String = "View Details"
	Public Const cClearMultipleActivities As String = "Clear Multiple Activities"
	Public Const cEraseActivity As String = "Erase Activity"
	Public Const cGoToContact As String = "Go to Contact"
	Public Const cCreateLookup As String = "Create Lookup"
	Public Const cFilterActivities As String = "Filter Activities"
	Public Const cPrintActivities As String = "Print Activities"
	Public Const cEditOpp As String = "Edit Opportunity"
	Public Const cDeleteOpp As String = "Delete Opportunity"
	Public Const cCloseOpp As String = "Close Opportunity"
	Public Const cFilterOpps As String = "Filter Opportunities"
	Public Const cPrintOpps As String = "Print Opportunities"
	Public Const cPrintCpyList As String = "Print Company List"
	Public Const cEditSecond As String = "Edit Secondary Contact"
	Public Const cDeleteSecond As String = "Delete Secondary Contact"
	Public Const cPromoteSecond As String = "Promote Secondary Contact"
	Public Const cPrintSecond As String = "Print Secondary Contact"
	Public Const cPrintGroupList As String = "Print Group List"
	Public Const cDuplicateSecond As String = "Duplicate Secondary Contact"
	Public Const cAddDoc As String = "Add Document"
	Public Const cRemoveDoc As String = "Remove Document"
	Public Const cEditDoc As String = "Edit Document"
	Public Const cMapToExcel As String = "Map to Excel"
	''' <summary>
	''' The next five constants hold bare single-word item texts, with no suffix such as "Button" or
	''' "Dropdown" like several other constants carry.
	''' </summary>
	Public Const cSchedule As String = "Schedule"
	Public Const cCall As String = "Call"
	Public Const cMeeting As String = "Meeting"
	Public Const cToDo As String = "To-Do"
	Public Const cOther As String = "Other"
  Public Const cPrintCpyMembers As String = "Print Company Members"
	Public Const cPrintCpy As String = "Print Company"
	Public Const cPrintGroup As String = "Print Group"
	Public Const cPrintGroupMembers As String = "Print Group Members"
	Public Const cReschedule As String = "Reschedule Activity"
  Public Const cSendActivityEMail As String = "Send Activity E-mail"
	Public Const cClearActivity As String = "Clear Activity"
	''' <summary>
	''' The text is identical to cClearMultipleActivities, so the two constants are interchangeable
	''' in any comparison and name the same item.
	''' </summary>
	Public Const cClearMultiActivity As String = "Clear Multiple Activities"
	Public Const cQuickPrint As String = "Quick Print"
	Public Const cNewOpp As String = "New Opportunity"
	Public Const cCreateOppLookup As String = "Create Opportunity Lookup"
  ''' <summary>
  ''' The text keeps the capital F of "LookFor", while cLookupSelected uses "Lookup". A
  ''' case-sensitive comparison treats these spellings as different.
  ''' </summary>
  Public Const cLookforTextbox As String = "LookFor Textbox"
  Public Const cEnableTagCheckbox As String = "Enable Tag Mode Checkbox"
  Public Const cEditModeCheckbox As String = "Edit Mode Checkbox"
  Public Const cOmitSelectedContacts As String = "Omit Selected Contacts"
	Public Const cLookupSelectedContacts As String = "LookUp Selected Contacts"
  Public Const cTagAll As String = "Tag All"
  Public Const cUntagAll As String = "Untag All"
	Public Const cPrintContactList As String = "Print Contact List"
	Public Const cIncludeDivisionsCheckbox As String = "Include Divisions Checkbox"
	Public Const cIncludeSubgroupsCheckbox As String = "Include Subgroups Checkbox"
  Public Const cFilterCalendar As String = "Filter Calendar"
  Public Const cPrintCalendar As String = "Print Calendar"
	Public Const cLargeIcons As String = "Large Icons"
	Public Const cSmallIcons As String = "Small Icons"
  Public Const cStandardMenu As String = "Standard Menu"
  Public Const cExpandedMenu As String = "Expanded Menu"
  Public Const cClassicMenu As String = "Classic Menu"
  Public Const cCustomize As String = "Customize"
  ''' <summary>
  ''' Unlike the other control names here, this text has no space between its words. A caption
  ''' written as "Layout Button" would not equal it.
  ''' </summary>
  Public Const cLayoutButton As String = "LayoutButton"

	Public Const cShowHideFilters As String = "Show/Hide Filters"
	''' <summary>
	''' The text is "Reset Button", not just "Reset", so a match must use the full string rather
	''' than what the constant's name suggests.
	''' </summary>
	Public Const cReset As String = "Reset Button"
	Public Const cShowOutlookTasks As String = "Show Outlook Tasks"
	Public Const cShowClearedTasks As String = "Show Cleared Tasks"
	Public Const cFilterTaskList As String = "Filter Task List"
	Public Const cPrintTaskList As String = "Print Task List"
	Public Const cOmitSelected As String = "Omit Selected"
	Public Const cLookupSelected As String = "Lookup Selected"
  Public Const cEditEstimatedCloseDate As String = "Edit Estimated Close Date"
	Public Const cViewSummaryReport As String = "View Summary Report"
  Public Const cScheduleFollowup As String = "Schedule Follow-up Activity"

  Public Const cExportToExcel As String = "Export to Excel"
  Public Const cPrintOppList As String = "Print Opportunity List"

	''' <summary>
	''' Like cViewGroupsCompaniesButton and cLayoutButton, the text ends in "Button", so it names
	''' the control itself rather than an action.
	''' </summary>
	Public Const cCompanyLinkButton As String = "Company Link Button"

End Module
