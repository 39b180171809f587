Imports DevComponents.DotNetBar

''' <summary>
''' The class the host loads. It adds the Tools command that opens frmMain and, once the licence
''' check has passed at log-on, applies the user's scheme to the menu bar and to every view shown.
''' </summary>
Public Class Plugin
    Implements Act.UI.IPlugin

    ''' <summary>The scheme value applied since log-on; Nothing applies nothing.</summary>
    Private sScheme As String

    Public Sub OnLoad(ByVal App As Act.UI.ActApplication) Implements Act.UI.IPlugin.OnLoad
        ACTAPP = App
        Dim Command As New BaseItem("mnuTools/fenmelixmenumanagement", New frmMain().Text, "Tools")
        AddHandler Command.Click, Sub(s, e) Call New frmMain().ShowDialog()
        ACTAPP.MenuToolbarManager.Items.Add(Command)
        AddHandler ACTAPP.AfterLogon, AddressOf ACTAPP_AfterLogon
        AddHandler ACTAPP.CurrentViewChanged, AddressOf ACTAPP_CurrentViewChanged
    End Sub

    Public Sub OnUnload() Implements Act.UI.IPlugin.OnUnload
    End Sub

    Private Sub ACTAPP_AfterLogon(ByVal sender As Object, ByVal e As EventArgs)
        sScheme = Nothing
        If Not LicenceIsValid() Then Exit Sub
        ReadUsersfile()
        Dim sUser As String = ACTAPP.ActFramework.CurrentUser.ID.ToString
        If UsersData.Contains(sUser) AndAlso Schemes.ContainsKey(UsersData(sUser)) Then sScheme = Schemes(UsersData(sUser))
        ApplyScheme()
    End Sub

    Private Sub ACTAPP_CurrentViewChanged(ByVal sender As Object, ByVal e As EventArgs)
        ResetOtherItemsObjects()
        ApplyScheme()
    End Sub

    ''' <summary>Hides the scheme's main-menu commands and their other items, then its right-click items, in the view shown.</summary>
    Private Sub ApplyScheme()
        If sScheme Is Nothing Then Exit Sub
        Dim Parts() As String = Split(sScheme, cSepBetweenItemsRightClickItems)
        For i As Integer = 0 To ACTAPP.MenuToolbarManager.Items.Count - 1
            Dim Item As BaseItem = ACTAPP.MenuToolbarManager.Items(i)
            If InStr(Parts(0), "|" & Item.Name & "|") > 0 Then
                Item.Visible = False
                CheckIfOtherItems(Item, GetCurrentView())
            End If
        Next
        If Parts.Length < 2 Then Exit Sub
        For Each sFullName As String In Parts(1).Split("|"c)
            If sFullName <> "" Then DisableRMI(New clsRightClickMenuItem(sFullName), GetCurrentView())
        Next
    End Sub
End Class
