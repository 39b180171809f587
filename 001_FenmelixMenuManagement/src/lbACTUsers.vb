''' <summary>A list of the host's users, filtered by role and by active state.</summary>
Public Class lbACTUsers
    Inherits ListBox

    Public Property ShowActiveUsers As Boolean = True
    Public Property ShowInactiveUsers As Boolean = True
    Public Property ShowAdministratorRole As Boolean = True
    Public Property ShowManagerRole As Boolean = True
    Public Property ShowStandardRole As Boolean = True
    Public Property ShowRestrictedRole As Boolean = True
    Public Property ShowBrowseRole As Boolean = True

    ''' <summary>Adds the users of the host's open database that the Show properties let through.</summary>
    Public Sub Populate(ByVal App As Act.UI.ActApplication)
        For Each User As Act.Framework.Users.User In App.ActFramework.GetUsers
            If Not If(User.IsActive, ShowActiveUsers, ShowInactiveUsers) Then Continue For
            Select Case User.Role
                Case "Administrator" : If Not ShowAdministratorRole Then Continue For
                Case "Manager" : If Not ShowManagerRole Then Continue For
                Case "Standard" : If Not ShowStandardRole Then Continue For
                Case "Restricted" : If Not ShowRestrictedRole Then Continue For
                Case "Browse" : If Not ShowBrowseRole Then Continue For
            End Select
            Items.Add(User)
        Next
    End Sub
End Class
