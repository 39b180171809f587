''' <summary>
''' Writes a timestamped diagnostic log. Only the constructor that takes TracingOn opens the file,
''' and only when TracingOn is True.
''' </summary>
Public Class clsTraceLog

    Private _sw As System.IO.StreamWriter
    Private _TracingOn As Boolean
    ''' <summary>
    ''' Queried only while writing the log header, for the database and the logged-on user.
    ''' </summary>
    Private _ACTAPP As Act.UI.ActApplication
    Private _FileName As String
    Private _AppName As String
    Private _Version As String

    '#######################################################################################
    '#######################################################################################
    Public Sub New(ByVal ACTAPP As Act.UI.ActApplication, ByVal FileName As String, ByVal Appname As String, ByVal Version As String)

        _ACTAPP = ACTAPP
        _FileName = FileName
        _AppName = Appname
        _Version = Version


        ' This constructor never opens the file, so turning TracingOn on later leaves no writer,
        ' and Write's catch silently drops every line.
        _TracingOn = False

    End Sub
    '#######################################################################################
    '#######################################################################################
    Public Sub New(ByVal ACTAPP As Act.UI.ActApplication, ByVal FileName As String, ByVal Appname As String, ByVal Version As String, ByVal TracingOn As Boolean)

        _ACTAPP = ACTAPP
        _FileName = FileName
        _AppName = Appname
        _Version = Version

        _TracingOn = TracingOn
        If TracingOn Then InitializeLogFile()

    End Sub

    '#######################################################################################
    '#######################################################################################
    Private Sub InitializeLogFile()

        Try
            ' CreateText overwrites any existing log. A failure at any step below ends the header
            ' early, and the error is swallowed.
            _sw = System.IO.File.CreateText(_FileName)

            Write("AppName: " & _AppName)
            Write("AppVersion: " & _Version)

            ' The header lines go through Write, so they rely on _TracingOn already being True;
            ' the constructor sets it before calling here.
            Write("Database: " & _ACTAPP.PADFileToOpen)
            Write("Current User: " & _ACTAPP.ActFramework.CurrentUser.UserLogOn)
            Write("ACT Version: " & GetInfoFromACTReg("Act7Updater", "LastAppliedUpdateVersion"))
            Write("ACT Path: " & GetInfoFromACTReg("Install", "InstallPath"))
            Write("Product: " & GetInfoFromACTReg("Install", "ProductID"))
            Write("Product type: " & GetInfoFromACTReg("Install", "Type"))
            Write("Language: " & GetInfoFromACTReg("Install", "Language"))

            _sw.WriteLine("-------------------------------------")
            ' The separator is written directly, without a timestamp.
            _sw.Flush()


        Catch ex As Exception

        End Try
    End Sub

    '#######################################################################################
    '#######################################################################################
    Public Property TracingOn() As Boolean
        Get
            Return _TracingOn
        End Get
        Set(ByVal Value As Boolean)
            _TracingOn = Value
        End Set

    End Property

    '#######################################################################################
    '#######################################################################################
    Public Sub Write(ByVal Text As String)

        If TracingOn Then
            Try
                ' Flushing after each line keeps the log complete up to the last call even if the
                ' process stops abruptly.
                _sw.WriteLine("(" & Now() & "): " & Text)
                _sw.Flush()

            Catch ex As Exception

            End Try
        End If

    End Sub
    '#######################################################################################
    '#######################################################################################
    Private Function GetInfoFromACTReg(ByVal KeyName As String, ByVal ValueName As String) As String
        Dim RetVal As String

        Try

            Dim RegKey As Microsoft.Win32.RegistryKey

            ' OpenSubKey only reads, and gives Nothing when the key is absent. The machine value
            ' comes first; the user value is taken only when the machine has none.
            RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\ACT\" & KeyName)
            ' In this single-line If, the statements after the colon also run only when the key
            ' exists.
            If RegKey IsNot Nothing Then RetVal = RegKey.GetValue(ValueName) : RegKey.Close()

            RegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\ACT\" & KeyName)
            If RegKey IsNot Nothing Then RetVal = If(RetVal, RegKey.GetValue(ValueName)) : RegKey.Close()

        Catch ex As Exception
        End Try

        ' Nothing is returned when neither hive has the value. If an error occurs after the
        ' machine read, the machine value is kept.
        Return RetVal

    End Function

End Class
