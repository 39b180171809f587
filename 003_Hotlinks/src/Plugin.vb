Imports Act.UI
Imports Act.Framework
Imports Act.Framework.Database

Imports DevComponents.DotNetBar
Imports Microsoft.Win32
Imports System.IO
Imports System.Security.Cryptography

''' <summary>
''' The host creates this class when it loads the plug-in. OnLoad subscribes to logon and logoff,
''' and each logon hands the host window to LaunchIt in Module1, which decides whether to lock the
''' menus.
''' </summary>
Public Class Plugin
    Implements IPlugin
    ''' <summary>
    ''' Inside this class the name refers to this field, not to Module1.ACTAPP; LaunchIt copies the
    ''' same reference into the module field for LockMenus.
    ''' </summary>
    Dim ACTAPP As ActApplication

    Public Sub OnLoad(ByVal App As ActApplication) Implements Act.UI.IPlugin.OnLoad
        ' Any exception while subscribing is caught and dropped, so the host still loads and the
        ' plug-in then never reacts to logon.
        Try
            ACTAPP = App
            AddHandler ACTAPP.AfterLogon, AddressOf ACTAPP_AfterLogon
            AddHandler ACTAPP.BeforeLogoff, AddressOf ACTAPP_BeforeLogoff
        Catch ex As Exception
        End Try
    End Sub

    Public Sub OnUnLoad() Implements Act.UI.IPlugin.OnUnload

    End Sub

    Public Sub ACTAPP_AfterLogon(Sender As Object, e As EventArgs)
        ' An exception thrown while reading or decrypting the stored password ends here without a
        ' message, before any menu has been disabled.
        Try
         LaunchIt(ACTAPP)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ACTAPP_BeforeDatabaseLock(obj As Object, LockInfo As DatabaseLockInformation)
        'Do Nothing
    End Sub

    Public Sub ACTAPP_BeforeLogoff(Sender As Object, e As EventArgs)

     End Sub

    Public Sub Test(sender As Object, e As EventArgs)
        'Shows what could be done with toolbars. These would be dynamic not hidden
        If ACTAPP.CurrentViewName = "Act.UI.IContactDetailView" Then
            Dim bBar As Bar
            bBar = GetToolbar("Contact")
            Dim ix As Integer
            For ix = 0 To 4
                bBar.Items(ix).Visible = True
            Next ix
        End If
    End Sub

    ''' <summary>
    ''' Finds a bar by name: for TypeOfView "Contact" it looks for a Bar named "Contact Detail
    ''' Toolbar" inside the DockSite named "barTopDockSite". When either is absent the loops end and
    ''' the function returns Nothing.
    ''' </summary>
    Private Function GetToolbar(ByVal TypeOfView As String) As DevComponents.DotNetBar.Bar
        Dim ctrl, cs As Integer
        Dim ds As DockSite
        For ctrl = 0 To ACTAPP.Controls.Count - 1    'Top dock
            If TypeOf (ACTAPP.Controls(ctrl)) Is DevComponents.DotNetBar.DockSite Then
                If ACTAPP.Controls(ctrl).Name = "barTopDockSite" Then
                    ds = ACTAPP.Controls(ctrl)
                    For cs = 0 To ds.Controls.Count - 1
                        If TypeOf (ds.Controls(cs)) Is DevComponents.DotNetBar.Bar Then
                            If ds.Controls(cs).Name = TypeOfView & " Detail Toolbar" Then
                                Return ds.Controls.Item(cs)
                            End If
                        End If
                    Next cs
                End If
            End If
        Next ctrl
    End Function

End Class

Module Module1
    Public cAppName  As String = "Advanced Field Protection and Menu Management"
    Public cAppVersion  As String = "4.0.0"
    Public cSoftwareCode  As String = "AFP"
    Public cAppKey  As String = "Software\Fenmelix\" & cAppName
    Public Key As RegistryKey
    Public cAppPath  As String = Application.StartupPath & "\Plugins\Fenmelix\" & cAppName
    Public cTrialDays  As Integer = 21
    Public ACTAPP As ActApplication
    Private sPassword As String

    Public Sub LaunchIt(ACTAPPL As ActApplication)
        ACTAPP = ACTAPPL
        Key = Registry.CurrentUser.CreateSubKey("Software\ACT")
        ' A missing InsP value reads as "", which DecryptString returns unchanged, so without a
        ' stored password nothing is locked. A value that is not valid Base64 or ciphertext throws
        ' here.
        sPassword = Crypto.DecryptString(Key.GetValue("InsP", ""))
        If sPassword <> "" Then
            ' Menus are locked only when a password is stored and the menu-management plug-in DLL
            ' is absent from the host's Plugins folder.
            Dim fiMenuMgmt As New IO.FileInfo(Application.StartupPath & "\Plugins\Fenmelix.MenuManagement.dll")
            If Not fiMenuMgmt.Exists Then
                LockMenus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The warning is modal, so the menus are disabled only after the user closes it; every item of
    ''' MenuToolbarManager.Items is disabled, and none is re-enabled here.
    ''' </summary>
    Private Sub LockMenus()
        Dim obj As New frmWarning
        obj.ShowDialog()
        Dim i As Integer
        For i = 0 To ACTAPP.MenuToolbarManager.Items.Count - 1
            ACTAPP.MenuToolbarManager.Items(i).Enabled = False
        Next i 
    End Sub
End Module

Public Class Crypto

    ''' <summary>
    ''' One provider serves every method; the shared constructor sets its fixed key and IV before
    ''' first use, so all methods encrypt and decrypt with the same key and IV.
    ''' </summary>
    Private Shared mProvider As New TripleDESCryptoServiceProvider

    Shared Sub New()
        mProvider.Key = New Byte() {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, _
         11, 12, 13, 14, 15, 16}
        mProvider.IV = New Byte() {1, 2, 3, 4, 5, 6, 7, 8}
    End Sub

#Region " File Encryption/Decryption "

    ''' <summary>
    ''' Copies the plain file byte by byte into a CryptoStream over the new file; reading past the
    ''' end throws EndOfStreamException, which is what ends the loop.
    ''' </summary>
    Public Sub EncryptFile( _
     ByVal PlainFilePath As String, _
     ByVal EncryptedFilePath As String)

        ' Grab the provider's 'encryptor' object
        Dim Encryptor As ICryptoTransform = mProvider.CreateEncryptor()

        'Now create our reader and writers
        Dim r As New BinaryReader(File.OpenRead(PlainFilePath))
        Dim fOut As FileStream = File.Create(EncryptedFilePath)
        Dim cs As New CryptoStream(fOut, Encryptor, CryptoStreamMode.Write)

        ' Ready to go! Start reading/writing
        Try
            While (True)

                Dim val As Byte = r.ReadByte()
                cs.WriteByte(val)

            End While

            'Reached the end
        Catch ex As EndOfStreamException
            ' FlushFinalBlock pads and writes the last cipher block; without it the output would
            ' lack its final block and would not decrypt.
            cs.FlushFinalBlock()
            cs.Flush()
        End Try

        ' Cleanup
        cs.Close()
        r.Close()

    End Sub


    ''' <summary>
    ''' Reads through a decrypting CryptoStream one byte at a time, with the padding removed as it
    ''' reads; EndOfStreamException at the end stops the loop.
    ''' </summary>
    Public Sub DecryptFile( _
     ByVal EncryptedFilePath As String, _
     ByVal DecryptedFilePath As String)

        ' Grab the provider's DEcryptor object
        Dim Decryptor As ICryptoTransform = mProvider.CreateDecryptor()

        ' Create our reader & writer objects
        Dim r As New BinaryReader(New CryptoStream( _
         File.OpenRead(EncryptedFilePath), _
         Decryptor, _
         CryptoStreamMode.Read _
        ))
        Dim w As New BinaryWriter(File.Create(DecryptedFilePath))

        ' Ready to start
        Try
            While (True)
                Dim val As Byte = r.ReadByte()
                w.Write(val)
            End While

        Catch ex As EndOfStreamException
            w.Flush()
        End Try

        ' Cleanup
        w.Close()
        r.Close()

    End Sub

#End Region

#Region " String Encryption "

    Public Shared Function EncryptString(ByVal AString As String) As String

        If AString = String.Empty Then
            Return AString
        End If

        Dim Encryptor As ICryptoTransform = mProvider.CreateEncryptor()
        Dim EncryptedBytes() As Byte

        Using TargetStream As New MemoryStream

            Using TextStream As New CryptoStream( _
             TargetStream, Encryptor, CryptoStreamMode.Write)

                Using TextWriter As New StreamWriter(TextStream)
                    TextWriter.Write(AString)
                    TextWriter.Flush()
                    TextStream.FlushFinalBlock()

                    ' Now get a byte array
                    TargetStream.Position = 0
                    ' ReDim takes the upper bound, so for 16 cipher bytes the array holds 17, the
                    ' last one zero, and all 17 are Base64-encoded; DecryptString drops that last
                    ' byte again.
                    ReDim EncryptedBytes(CInt(TargetStream.Length))
                    TargetStream.Read(EncryptedBytes, 0, CInt(TargetStream.Length))

                    Return Convert.ToBase64String( _
                     EncryptedBytes, 0, EncryptedBytes.Length)

                End Using

            End Using

        End Using

    End Function

    Public Shared Function DecryptString(ByVal AString As String) As String


        If AString = String.Empty Then
            Return AString
        End If
        Dim DecryptedBytes() As Byte
        Dim DecryptedString As String
        DecryptedBytes = Convert.FromBase64String(AString)

        Using TargetStream As New MemoryStream

            Dim Decryptor As ICryptoTransform = mProvider.CreateDecryptor()

            Using TextStream As New CryptoStream( _
             TargetStream, Decryptor, CryptoStreamMode.Write)

                ' Writes Length - 1 bytes, leaving out the extra zero byte that EncryptString
                ' appends; from a 17-byte decoded array, the 16 cipher bytes are written.
                TextStream.Write( _
                 DecryptedBytes, 0, DecryptedBytes.Length - 1)
                ' FlushFinalBlock decrypts the last block and strips the padding; input not
                ' produced by EncryptString with this key normally throws CryptographicException
                ' here.
                TextStream.FlushFinalBlock()

                TargetStream.Position = 0
                Dim intSize As Integer = CInt(TargetStream.Length)
                ReDim DecryptedBytes(intSize - 1)
                TargetStream.Read(DecryptedBytes, 0, intSize)
                For i As Integer = 0 To intSize - 1
                    ' Each byte becomes one character through Chr, while EncryptString wrote the
                    ' text as UTF-8, so ASCII text comes back unchanged.
                    DecryptedString += Chr(DecryptedBytes(i))
                Next

                Return DecryptedString

            End Using
        End Using

    End Function


#End Region

#Region " The classic rot 13 "
    ''' <summary>
    ''' Rotates A–Z and a–z by 13 places with wrap-around and leaves every other character as it is,
    ''' so applying it twice restores the input. For example, "N" (78) becomes 91, which is past
    ''' "Z", and 91 − 26 = 65, which is "A". An empty input returns Nothing.
    ''' </summary>
    Function EncryptDecryptRot13(ByVal sInputText As String) As String

        Dim iI As Integer
        Dim sWorkString, sAsc As String

        For iI = 1 To sInputText.Length
            sAsc = CStr(Asc(Mid(sInputText, iI, 1)))
            If CInt(sAsc) >= 65 And CInt(sAsc) < 91 Then
                sAsc = CStr(CInt(sAsc) + 13)
                If CInt(sAsc) >= 91 Then sAsc = CStr(CInt(sAsc) - 26)
                sWorkString = sWorkString & Chr(CInt(sAsc))
            ElseIf CInt(sAsc) >= 97 And CInt(sAsc) < 123 Then
                sAsc = CStr(CInt(sAsc) + 13)
                If CInt(sAsc) >= 123 Then sAsc = CStr(CInt(sAsc) - 26)
                sWorkString = sWorkString & Chr(CInt(sAsc))
            Else
                sWorkString = sWorkString & Chr(CInt(sAsc))
            End If
        Next iI

        EncryptDecryptRot13 = sWorkString

    End Function

#End Region

End Class
