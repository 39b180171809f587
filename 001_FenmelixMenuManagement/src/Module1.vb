Imports System.IO
Imports Microsoft.Win32

''' <summary>The views of the host that the plug-in tells apart (see GetCurrentView).</summary>
Public Enum View
    ContactDetailView = 1
    ContactListView
    GroupDetailView
    GroupListView
    CompanyDetailView
    CompanyListView
    CalendarView
    TaskView
    OpportunityView
End Enum

''' <summary>
''' Settings, data files and licence of the plug-in. The users file holds the encrypted password,
''' then the "ID|Scheme" records joined by Chr(1); the schemes file holds the encrypted password,
''' then, when there are schemes, the "Name|value" records joined by ChrW(1).
''' </summary>
Module Module1
    Public cAppName As String = "Advanced Field Protection and Menu Management"
    Public cAppVersion As String = "4.0.0"
    Public cSoftwareCode As String = "AFP"
    Public cAppKey As String = "Software\Fenmelix\" & cAppName
    Public Key As RegistryKey
    Public cAppPath As String = Application.StartupPath & "\Plugins\Fenmelix\" & cAppName
    Public cTrialDays As Integer = 21
    Public ACTAPP As Act.UI.ActApplication
    Public sPassword As String
    Public sUsersFile As String = cAppPath & "\Users.dat"
    Public sSchemesFile As String = cAppPath & "\Schemes.dat"
    ''' <summary>Scheme name to scheme value (see frmSchemes).</summary>
    Public Schemes As New Hashtable
    ''' <summary>User ID to scheme name.</summary>
    Public UsersData As New Hashtable
    Public Const cNone As String = "(none)"
    Public Const cSepBetweenItemsRightClickItems As String = "#RightClickItems#"
    Public ExpReg As New FenmelixRegistrationInfo(7, 12, 4, "3,?,1,8,?,5,2,?,6,4,?,7", "fenmelixmenumanagement")

    ''' <summary>Loads the users file into sPassword and UsersData, and the schemes file into Schemes.</summary>
    Public Sub ReadUsersfile()
        Dim Blocks() As String = ReadBlocks(sUsersFile)
        UsersData.Clear()
        If Blocks.Length > 0 Then sPassword = Blocks(0)
        If Blocks.Length > 1 Then
            For Each sRecord As String In Split(Blocks(1), Chr(1))
                Dim Field() As String = Split(sRecord, "|", 2)
                UsersData(Field(0)) = Field(1)
            Next
        End If
        Blocks = ReadBlocks(sSchemesFile)
        Schemes.Clear()
        If Blocks.Length > 1 Then
            For Each sRecord As String In Split(Blocks(1), ChrW(1))
                Dim Field() As String = Split(sRecord, "|", 2)
                Schemes(Field(0)) = FormatUncheck(Field(1))
            Next
        End If
    End Sub

    ''' <summary>The decrypted blocks of a data file, none when it does not exist.</summary>
    Private Function ReadBlocks(ByVal sFile As String) As String()
        Dim Blocks As New List(Of String)
        Directory.CreateDirectory(cAppPath)
        If File.Exists(sFile) Then
            Using Reader As New BinaryReader(File.OpenRead(sFile))
                While Reader.BaseStream.Position < Reader.BaseStream.Length
                    Blocks.Add(Crypto.DecryptString(Reader.ReadString))
                End While
            End Using
        End If
        Return Blocks.ToArray
    End Function

    ''' <summary>Rewrites the password block of the users file and keeps its records.</summary>
    Public Sub SavePassword(ByVal Password As String)
        Dim Blocks() As String = ReadBlocks(sUsersFile)
        Using Writer As New BinaryWriter(New FileStream(sUsersFile, FileMode.Create))
            Writer.Write(Crypto.EncryptString(Password))
            If Blocks.Length > 1 Then Writer.Write(Crypto.EncryptString(Blocks(1)))
        End Using
    End Sub

    ''' <summary>
    ''' The file form of a scheme value: each part keeps its names between single pipes, so
    ''' "|A||B|" &amp; "|" &amp; separator &amp; "|C|" is written "A|B" &amp; separator &amp; "C".
    ''' </summary>
    Public Function UnFormatUncheck(ByVal Value As String) As String
        Dim Parts() As String = Split(Value, cSepBetweenItemsRightClickItems)
        For i As Integer = 0 To Parts.Length - 1
            Parts(i) = Parts(i).Trim("|"c).Replace("||", "|")
        Next
        Return Join(Parts, cSepBetweenItemsRightClickItems)
    End Function

    ''' <summary>The reverse of UnFormatUncheck.</summary>
    Public Function FormatUncheck(ByVal Value As String) As String
        Dim Parts() As String = Split(Value, cSepBetweenItemsRightClickItems)
        For i As Integer = 0 To Parts.Length - 1
            If Parts(i) <> "" Then Parts(i) = "|" & Parts(i).Replace("|", "||") & "|"
        Next
        Parts(0) &= "|"
        Return Join(Parts, cSepBetweenItemsRightClickItems)
    End Function

    Public Sub GlobalExceptionControl(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        MessageBox.Show(e.Exception.Message, cAppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Public Sub UnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        MessageBox.Show(e.ExceptionObject.ToString, cAppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Public Function GetCurrentView() As View
        Select Case ACTAPP.CurrentViewName
            Case "Act.UI.IContactDetailView" : Return View.ContactDetailView
            Case "Act.UI.IContactListView" : Return View.ContactListView
            Case "Act.UI.IGroupDetailView" : Return View.GroupDetailView
            Case "Act.UI.IGroupListView" : Return View.GroupListView
            Case "Act.UI.ICompanyDetailView" : Return View.CompanyDetailView
            Case "Act.UI.ICompanyListView" : Return View.CompanyListView
            Case "Act.UI.ICalendarView" : Return View.CalendarView
            Case "Act.UI.ITaskListView" : Return View.TaskView
            Case "Act.UI.IOpportunityListView" : Return View.OpportunityView
        End Select
    End Function

    ''' <summary>
    ''' True when registered by a stored name and code or by Serial.dat, or within the trial days;
    ''' otherwise says why and returns False.
    ''' </summary>
    Public Function LicenceIsValid() As Boolean
        Dim SubKey As RegistryKey = Registry.CurrentUser.CreateSubKey(cAppKey & "\Registration")
        For Each sName As String In SubKey.GetValueNames
            ExpReg.Username = sName
            ExpReg.RegCode = CStr(SubKey.GetValue(sName))
            If ExpReg.Registered Then Return True
        Next
        If clsRegBySerialNumber.Registered Then Return True
        Try
            Dim Lock As New clsLock(cAppName, cSoftwareCode)
            If Lock.UsedDays < cTrialDays Then Return True
            MessageBox.Show("The " & cTrialDays & "-day trial period has expired. Please register the program (Help > About...).", cAppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Catch ex As RegistrationException
            MessageBox.Show(ex.Message, cAppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Return False
    End Function
End Module
