''' <summary>
''' Exception raised by the trial-lock checks when the stored run dates look altered.
''' </summary>
Public Class RegistrationException
    Inherits System.ApplicationException

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
