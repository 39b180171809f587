Public Class clsRegBySerialNumber
    ''' <summary>
    ''' Serial.dat sits in the application folder.
    ''' </summary>
    Public Shared sPath As String = cAppPath & "\Serial.dat"
    Public Shared Function isRegBySerial() As Boolean
        Dim fInfo As New FileInfoExt(sPath)
        Try
            If Not fInfo Is Nothing Then
                ' Registration is reported from the file's existence alone; its content is not
                ' read here.
                isRegBySerial = fInfo.Exists
            End If
        Catch ex As Exception
            isRegBySerial = False
        End Try
    End Function
    Public Shared Function Registered() As Boolean
        Dim ACTAPP As Object = Module1.ACTAPP
        Dim reg As Boolean = False

        Dim m_SoftwareCode As String = "D5239-A6J8T-L39GK-63XNJ"
        Dim fInfo As FileInfoExt = New FileInfoExt(sPath)
        If fInfo.Exists Then
            Dim m_File As System.IO.StreamReader = System.IO.File.OpenText(sPath)
            Dim m_Str As String
            m_Str = m_File.ReadLine()
            Do While m_Str Is Nothing = False
                Dim strClair As String = Crypto.DecryptString(m_Str)
                ' Each line is decrypted and its first six characters are dropped (Mid starts at
                ' 7). The rest must equal the app name followed by the software code, compared
                ' case-insensitively. The first matching line ends the search.
                reg = (Mid(strClair.ToLower, 7) = (cAppName.ToLower & m_SoftwareCode.ToLower))
                If reg Then Exit Do
                m_Str = m_File.ReadLine()
            Loop
            m_File.Close()
            Return reg
        Else
            Return False
        End If
    End Function
End Class
