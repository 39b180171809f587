Imports System.IO, System.Security.Cryptography

Public Class Crypto
    Private Shared mProvider As New TripleDESCryptoServiceProvider

    Shared Sub New()
        ' Shared constructor to initialize Key 
        ' and IV for encrypt and decrypt
        ' One has to store the same key 
        ' and IV between encrypt and decrypt
        mProvider.Key = New Byte() {1, 2, 3, 4, 5, 6, _
                               7, 8, 9, 10, 11, 12, _
                               13, 14, 15, 16}
        mProvider.IV = New Byte() {1, 2, 3, 4, 5, _
                                 6, 7, 8}
    End Sub

#Region "File Based"
    Public Sub EncryptFile(ByVal PlainFilePath As String, _
                           ByVal EncryptedFilePath As String)

        Dim encryptor As ICryptoTransform = _
                 mProvider.CreateEncryptor()

        'Open the plain file
        Dim plainFileReader As New BinaryReader(File.OpenRead(PlainFilePath))

        'Use FileStream object to write to the specified file
        '(creates the file also, or empties it)
        Dim fileStreamWriter As FileStream = _
                File.Create(EncryptedFilePath)

        'Use CryptoStream on top of file stream to encrypt
        Dim encryptStream As New CryptoStream(fileStreamWriter, _
                           encryptor, CryptoStreamMode.Write)

        Try
            Do
                'Read one byte at a time from plain file 
                'and write it to Crypto stream
                Dim b As Byte = plainFileReader.ReadByte()
                encryptStream.WriteByte(b)
            Loop
        Catch ex As EndOfStreamException
            'Catch and absorb EndOfStreamException when 
            'ReadByte reaches the end of the file
            encryptStream.FlushFinalBlock()
            encryptStream.Flush()
        End Try

        encryptStream.Close()
        plainFileReader.Close()
    End Sub

    Public Sub DecryptFile(ByVal EncryptedFilePath As String, _
                           ByVal DecryptedFilePath As String)

        Dim decryptor As ICryptoTransform = _
                mProvider.CreateDecryptor()

        'Use FileStream object to read from the specified file
        Dim fileStreamReader As FileStream = _
                File.OpenRead(EncryptedFilePath)

        'Use CryptoStream to decrypt the encrypted file
        Dim decryptedStream As New CryptoStream(fileStreamReader, _
                            decryptor, CryptoStreamMode.Read)

        'Read from crypto stream
        Dim encryptReader As New BinaryReader(decryptedStream)

        'Write the bytes to our decrypted file
        Dim decryptWriter As New BinaryWriter( _
                         File.Create(DecryptedFilePath))

        Try
            Do
                'Read byte at a time from encrypt stream
                'and write it to decrypted file
                Dim b As Byte = encryptReader.ReadByte()
                decryptWriter.Write(b)
            Loop
        Catch ex As EndOfStreamException
            'Catch and absorb EndOfStreamException when 
            'ReadByte reaches the end of the file
            decryptWriter.Flush()
        End Try
        decryptWriter.Close()
        encryptReader.Close()
    End Sub

#End Region

    Public Shared Function EncryptString(ByVal AString As String) As String

        If AString = String.Empty Then Return AString

        'Use a MemoryStream object to hold encrypted 
        'stream until we read complete from encrypt stream
        Dim ms As MemoryStream
        Dim EncryptedString As String

        'Cryptostream operates repeatedly on a byte (Not Unicode char)
        Dim Encryptor As ICryptoTransform = _
                mProvider.CreateEncryptor()

        Try
            ms = New MemoryStream()

            Using encryptStream As New CryptoStream(ms, _
                                   Encryptor, CryptoStreamMode.Write)

                Using sw As New StreamWriter(encryptStream)
                    sw.Write(AString)
                    sw.Flush()
                    encryptStream.FlushFinalBlock()
                    ' move the position i.e. offset to begin reading
                    ms.Position = 0

                    ' Declare a Byte array to hold encrypted byte values
                    Dim bytes(CType(ms.Length, Integer)) As Byte

                    ' Read cipher stream values into bytes array
                    ms.Read(bytes, 0, CType(ms.Length, Integer))

                    'Finally, convert encrypted byte values into Base64 string
                    EncryptedString = Convert.ToBase64String(bytes, 0, bytes.Length)
                End Using
            End Using
        Finally
            ms.Close()
        End Try
        Return EncryptedString
    End Function

    Public Shared Function DecryptString(ByVal AString As String) As String

        'Empty string does not need decrypt
        If AString = String.Empty Then Return AString

        Dim Buffer() As Byte
        Dim ms As MemoryStream
        Dim DecryptReader As CryptoStream
        Dim numBytes As Integer
        Dim DecryptedString As String

        ' convert encrypted base64 string value into byte array
        Buffer = Convert.FromBase64String(AString)

        Try
            'memorystream will hold encrypted data before 
            'cryptostream operates on it
            ms = New MemoryStream()

            Try
                Dim DecryptStream As ICryptoTransform = mProvider.CreateDecryptor()
                'write encrypted to Cryptostream which in turn
                'will write to memory stream
                DecryptReader = New CryptoStream(ms, DecryptStream, _
                     System.Security.Cryptography.CryptoStreamMode.Write)

                DecryptReader.Write(Buffer, 0, Buffer.Length - 1)
                DecryptReader.FlushFinalBlock()

                'position the stream at begin so that we could read from it
                ms.Position = 0

                'Read decrypted bytes from the memory stream
                numBytes = CType(ms.Length, Integer)
                ReDim Buffer(numBytes - 1)
                ms.Read(Buffer, 0, numBytes)

                'Convert the UTF-8 bytes that EncryptString wrote
                'back into the original string
                DecryptedString = System.Text.Encoding.UTF8.GetString(Buffer, 0, numBytes)
            Finally
                DecryptReader.Close()
            End Try
        Finally
            ms.Close()
        End Try
        Return DecryptedString
    End Function

    Public Function EncryptDecryptRot13(ByVal sInputText As String) As String
        Dim sOutputText As String
        Dim sTempText As String
        For intI As Integer = 1 To sInputText.Length
            sTempText = Asc(Mid$(sInputText, intI, 1))
            If CInt(sTempText) >= 65 And CInt(sTempText) < 91 Then
                sTempText = CInt(sTempText) + 13
                If CInt(sTempText) >= 91 Then sTempText = CInt(sTempText) - 26
                sOutputText &= Chr(CInt(sTempText))
            ElseIf CInt(sTempText) >= 97 And CInt(sTempText) < 123 Then
                sTempText = CInt(sTempText) + 13
                If CInt(sTempText) >= 123 Then sTempText = CInt(sTempText) - 26
                sOutputText &= Chr(CInt(sTempText))
            Else
                sOutputText &= Chr(CInt(sTempText))
            End If
        Next intI
        Return sOutputText
    End Function
End Class
