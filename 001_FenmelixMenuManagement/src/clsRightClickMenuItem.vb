''' <summary>
''' An item of a view that a scheme can hide, in a category of frmSchemes. FullName, which a scheme
''' stores between pipes, is Category &amp; ":" &amp; Text.
''' </summary>
Public Class clsRightClickMenuItem
    Public ReadOnly Property Category As String
    Public ReadOnly Property Text As String

    Public Sub New(ByVal Category As String, ByVal Text As String)
        Me.Category = Category
        Me.Text = Text
    End Sub

    Public Sub New(ByVal FullName As String)
        Me.New(Split(FullName, ":", 2)(0), Split(FullName, ":", 2)(1))
    End Sub

    Public ReadOnly Property FullName As String
        Get
            Return Category & ":" & Text
        End Get
    End Property

    ''' <summary>The text that frmSchemes' sorted list sorts by.</summary>
    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class
