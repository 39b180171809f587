''' <summary>Whether a file exists, for clsRegBySerialNumber.</summary>
Public Class FileInfoExt
    Private ReadOnly m_Info As System.IO.FileInfo

    Public Sub New(ByVal sPath As String)
        m_Info = New System.IO.FileInfo(sPath)
    End Sub

    ''' <summary>
    ''' FileInfo caches state on first read, so later file changes need a new instance.
    ''' </summary>
    Public ReadOnly Property Exists As Boolean
        Get
            Return m_Info.Exists
        End Get
    End Property
End Class
