''' <summary>A command of the host's menu bar as frmSchemes lists it.</summary>
Public Class clsMenuItem
    Public ReadOnly Property Item As DevComponents.DotNetBar.BaseItem

    Public Sub New(ByVal Item As DevComponents.DotNetBar.BaseItem)
        Me.Item = Item
    End Sub

    Public ReadOnly Property NameWoutAmpersand As String
        Get
            Return Item.Text.Replace("&", "")
        End Get
    End Property

    ''' <summary>The text that frmSchemes' sorted list sorts by.</summary>
    Public Overrides Function ToString() As String
        Return NameWoutAmpersand
    End Function
End Class
