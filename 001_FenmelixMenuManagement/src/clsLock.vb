''' <summary>
''' Tracks trial use through two encrypted registry values under the current user, a first-run date
''' and a last-run date, each kept under its own key. The constructor checks how the two values
''' agree, stamps the current time as the last run, and throws RegistrationException when only one
''' exists or when the stored last run is later than now. FirstRunDate, LastRunDate and UsedDays
''' read the values back. The isLocked flag is separate state that the caller sets.
''' </summary>
Public Class clsLock
    Private m_sSoftwareCode As String
    Private m_sSoftwareName As String
    ''' <summary>
    ''' Held as a String, so CBool and CStr convert between "True"/"False" and Boolean; it starts as
    ''' locked.
    ''' </summary>
    Private m_bLocked As String = True

    Private sKey As String
    Private KeyLastRun As Microsoft.Win32.RegistryKey

    Private sKeyFirstRun As String
    Private KeyFirstRun As Microsoft.Win32.RegistryKey

    Private sFirstRunString As String
    Private sLastRunString As String


    Public Sub New(ByVal SoftwareName As String, ByVal SoftwareCode As String)
        m_sSoftwareCode = SoftwareCode
        m_sSoftwareName = SoftwareName
        ' The value names are themselves encrypted, so the same software code always maps to the
        ' same names.
        sFirstRunString = Crypto.EncryptString("FirstRun" & m_sSoftwareCode)
        sLastRunString = Crypto.EncryptString("LastRun" & m_sSoftwareCode)

        sKey = "Software\Classes\Software\Microsoft\Windows\CurrentVersion\"
        KeyLastRun = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(sKey)

        sKeyFirstRun = "Identities\{E125C281-A491-4334-86C6-1F129166342O}\Software\Microsoft\Windows\CurrentVersion"
        KeyFirstRun = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(sKeyFirstRun)

        ' Both values missing is treated as a first run. Exactly one present throws. Both present
        ' compares the dates.
        If KeyFirstRun.GetValue(sFirstRunString) = "" Then
            If KeyLastRun.GetValue(sLastRunString) <> "" Then
                Throw New RegistrationException("An attempt was made to tamper with the trial version registry information.")
            Else
                Call WriteFirstRun()
                Call WriteCurrentDate()
            End If
        Else
            If KeyLastRun.GetValue(sLastRunString) <> "" Then
                Dim LastRunDate As Date = GetLastRunDate()
                ' Because each successful construction rewrites the last run with Now, a clock
                ' moved back since the previous run makes the stored date later than Now.
                If LastRunDate > Now Then
                    Throw New RegistrationException("The computer clock was set back.")
                Else
                    Call WriteCurrentDate()
                End If
            Else
                Throw New RegistrationException("An attempt was made to tamper with the trial version registry information.")
            End If
        End If
    End Sub
    Public ReadOnly Property LastRunDate() As Date
        Get
            Return GetLastRunDate()
        End Get
    End Property

    Public ReadOnly Property UsedDays() As Integer
        Get
            ' The last run is rewritten on construction, so this gives the whole days from the
            ' first run to the moment this object was built.
            Return CInt(DateDiff(DateInterval.Day, Me.FirstRunDate, Me.LastRunDate))
        End Get
    End Property

    Private Sub WriteCurrentDate()
        ' Dates are stored with Now.ToString and read back with CDate, so reading relies on the
        ' same culture format that was used for writing.
        KeyLastRun.SetValue(sLastRunString, Crypto.EncryptString(Now.ToString))
    End Sub
    Private Sub WriteFirstRun()
        KeyFirstRun.SetValue(sFirstRunString, Crypto.EncryptString(Now.ToString))
    End Sub


    Public ReadOnly Property FirstRunDate() As Date
        Get
            Return CDate(Crypto.DecryptString(KeyFirstRun.GetValue(sFirstRunString)))
        End Get
    End Property


    Private Function GetLastRunDate() As Date
        ' When the value is absent, the function returns Date's default value.
        If KeyLastRun.GetValue(sLastRunString) <> "" Then
            Return CDate(Crypto.DecryptString(KeyLastRun.GetValue(sLastRunString)))
        End If
    End Function

    Public Property isLocked() As Boolean
        Get
            Return CBool(m_bLocked)
        End Get
        Set(ByVal value As Boolean)
            m_bLocked = CStr(value)
        End Set
    End Property
End Class
