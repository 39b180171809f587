''' <summary>
''' Checks a registration code against one derived from the username. The constructor fixes the
''' scheme: an offset, the total and ignored digit counts, a comma-separated order and a fill
''' string. Username and RegCode are set by the caller, and each read of Registered recomputes the
''' check from these fields.
''' </summary>
Public Class FenmelixRegistrationInfo

    Private m_sUsername As String
    Private m_iDigits As Integer
    Private m_sCode As String
    Private m_iUselessDigits As Integer
    Private m_iOffset As Integer
    Private m_sOrder As String
    Private m_sFillString As String

    Public Sub New()

    End Sub
    Public Sub New(ByVal Offset As Integer, ByVal TotalDigits As Integer, ByVal UselessDigits As Integer, ByVal Order As String, ByVal FillString As String)
        Me.m_iOffset = Offset
        Me.m_iDigits = TotalDigits
        Me.m_iUselessDigits = UselessDigits
        Me.m_sFillString = FillString
        Me.m_sOrder = Order
    End Sub


    Public Property Username() As String
        Get
            Return m_sUsername
        End Get
        Set(ByVal Value As String)
            m_sUsername = Value
        End Set
    End Property

    Public ReadOnly Property Registered() As Boolean
        Get
            ' Nothing is cached, so changing Username or RegCode changes the next result.
            Return CheckRegistration()
        End Get
    End Property

    Public Property RegCode() As String
        Get
            Return m_sCode
        End Get
        Set(ByVal Value As String)
            m_sCode = Value
        End Set
    End Property

    Private Function CheckRegistration() As Boolean
        'Check if registration numbers match...

        Dim iDigitTotal As Integer
        Dim c As Char
        Dim iNumber As Integer
        Dim strRegCodeRight As String
        Dim strRegCodeInted As String
        Dim arrOrders() As String
        Dim arrNumbers() As String
        Dim i As Integer
        Dim strCorrectedUserName As String 'user name stripped of all spaces

        If m_sCode Is Nothing Then Return False
        ' The code must have exactly TotalDigits characters before any digit work is done.
        If m_sCode.Length <> m_iDigits Then Return False


        'Remove spaces from name
        For i = 0 To m_sUsername.Length - 1
            c = CChar(m_sUsername.Substring(i, 1))
            If c <> " " Then
                ' ASCII A-Z are lowered by adding 32, and spaces are dropped, so "Ab C" becomes
                ' "abc"; all other characters stay as they are.
                If Asc(c) > 64 AndAlso Asc(c) < 91 Then 'uppercase char to lowercase
                    strCorrectedUserName &= Chr(Asc(c) + 32)
                Else
                    strCorrectedUserName &= c
                End If
            End If
        Next

        'Remove extra digits
        iDigitTotal = m_iDigits - m_iUselessDigits

        'Fill out characters to satisfy the digit total
        If strCorrectedUserName.Length < iDigitTotal Then
            ' The fill is appended once, so FillString must be long enough for the name to reach
            ' iDigitTotal, or the Substring below throws.
            strCorrectedUserName &= m_sFillString
        End If
        'Cut off non-needed chars
        strCorrectedUserName = strCorrectedUserName.Substring(0, iDigitTotal)

        'Make the int array
        ReDim arrNumbers(iDigitTotal - 1)
        ' Each digit is the last character of (character code - offset): with offset 48, "abc"
        ' gives 49, 50, 51, so the digits are "9", "0", "1". A negative result keeps its last
        ' digit, so -5 gives "5".
        For i = 0 To iDigitTotal - 1

            'Name char - offset
            iNumber = Asc(strCorrectedUserName.Substring(i, 1)) - m_iOffset
            'Keep the last digit only
            arrNumbers(i) = CStr(iNumber.ToString).Substring(CStr(iNumber.ToString).Length - 1, 1)
        Next

        'Re-order it
        arrOrders = m_sOrder.Split(",")
        ' Each order entry is either a 1-based digit index or "?". With digits 9,0,1 and order
        ' "3,?,1,2,?", the expected code is "1?90?".
        For i = 0 To arrOrders.GetUpperBound(0)
            If arrOrders(i) = "?" Then
                strRegCodeRight &= "?"
            Else
                strRegCodeRight &= arrNumbers(arrOrders(i) - 1)
            End If
        Next

        'make the userinputted regcode
        For i = 0 To arrOrders.GetUpperBound(0)
            ' Position i of the entered code is paired with order entry i, and a "?" slot ignores
            ' the user's character. With the order above, "1x90y" becomes "1?90?" and matches.
            If arrOrders(i) = "?" Then
                strRegCodeInted &= "?"
            Else
                strRegCodeInted &= m_sCode.Substring(i, 1)
            End If

        Next

        Return CBool(strRegCodeRight = strRegCodeInted)
    End Function

End Class
