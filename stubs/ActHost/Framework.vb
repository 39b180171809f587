' Stand-in for the host's framework SDK (Act.Framework): the logged-on user, the users of the
' open database, and the contact field descriptors. Only the members that the plug-ins call.
Namespace Act.Framework

    Public Class ActFramework
        Private ReadOnly m_Users As New List(Of Users.User)
        Public Property CurrentUser As Users.User
        Public ReadOnly Property Contacts As New Act.Framework.Contacts.ContactManager

        ''' <summary>Reads the users of a plain-text database: ID|LogOn|DisplayName|Role|Active lines.</summary>
        Public Sub Open(ByVal DatabaseFile As String)
            m_Users.Clear()
            For Each sLine As String In IO.File.ReadAllLines(DatabaseFile)
                Dim f() As String = sLine.Split("|"c)
                If f.Length = 5 AndAlso Not sLine.StartsWith("#") Then m_Users.Add(New Users.User(CInt(f(0)), f(1), f(2), f(3), CBool(f(4))))
            Next
        End Sub

        Public Function GetUsers() As Users.User()
            Return m_Users.ToArray
        End Function
    End Class

End Namespace

Namespace Act.Framework.Users

    Public Class User
        Public ReadOnly Property ID As Integer
        Public ReadOnly Property UserLogOn As String
        Public ReadOnly Property DisplayName As String
        ''' <summary>Administrator, Manager, Standard, Restricted or Browse.</summary>
        Public ReadOnly Property Role As String
        Public ReadOnly Property IsActive As Boolean

        Public Sub New(ByVal ID As Integer, ByVal UserLogOn As String, ByVal DisplayName As String, ByVal Role As String, ByVal IsActive As Boolean)
            Me.ID = ID
            Me.UserLogOn = UserLogOn
            Me.DisplayName = DisplayName
            Me.Role = Role
            Me.IsActive = IsActive
        End Sub

        Public Overrides Function ToString() As String
            Return DisplayName
        End Function
    End Class

End Namespace

Namespace Act.Framework.Contacts

    Public Class ContactManager
        Public Function GetContactFieldDescriptor(ByVal Name As String) As ContactFieldDescriptor
            Return New ContactFieldDescriptor(Name)
        End Function
    End Class

    ''' <summary>Names a contact field; the host names the field's control after it.</summary>
    Public Class ContactFieldDescriptor
        Public ReadOnly Property Name As String

        Public Sub New(ByVal Name As String)
            Me.Name = Name
        End Sub
    End Class

End Namespace

Namespace Act.Framework.Database

    Public Class DatabaseLockInformation
    End Class

End Namespace
