' Stand-in for the DevComponents.DotNetBar library that the host uses: bars, dock sites, items
' and a button with a drop-down of items. Only the members that the plug-ins call.
Imports System.Collections.ObjectModel

Namespace DevComponents.DotNetBar

    ''' <summary>A command of a menu, bar or drop-down, shown through a ToolStripMenuItem.</summary>
    Public Class BaseItem
        Public ReadOnly MenuItem As New ToolStripMenuItem
        Public Property Name As String
        Public Property Category As String
        Public Event Click As EventHandler

        Public Sub New(ByVal Name As String, ByVal Text As String, Optional ByVal Category As String = "")
            Me.Name = Name
            Me.Text = Text
            Me.Category = Category
            AddHandler MenuItem.Click, Sub(s, e) RaiseEvent Click(Me, e)
        End Sub

        Public Property Text As String
            Get
                Return MenuItem.Text
            End Get
            Set(ByVal value As String)
                MenuItem.Text = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return MenuItem.Available
            End Get
            Set(ByVal value As Boolean)
                MenuItem.Available = value
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return MenuItem.Enabled
            End Get
            Set(ByVal value As Boolean)
                MenuItem.Enabled = value
            End Set
        End Property
    End Class

    ''' <summary>Items found by position or by Name; each added item is handed to its owner to show.</summary>
    Public Class SubItemsCollection
        Inherits KeyedCollection(Of String, BaseItem)
        Private ReadOnly Shows As Action(Of BaseItem)

        Public Sub New(ByVal Shows As Action(Of BaseItem))
            Me.Shows = Shows
        End Sub

        Protected Overrides Function GetKeyForItem(ByVal item As BaseItem) As String
            Return item.Name
        End Function

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As BaseItem)
            MyBase.InsertItem(index, item)
            Shows(item)
        End Sub
    End Class

    ''' <summary>A tool bar whose Items are BaseItems.</summary>
    Public Class Bar
        Inherits ToolStrip
        Public Shadows ReadOnly Items As New SubItemsCollection(Sub(i) CType(Me, ToolStrip).Items.Add(i.MenuItem))

        Public Sub New()
            MyBase.New(New ToolStripItem() {})
        End Sub
    End Class

    ''' <summary>The strip along an edge of the host window that holds its bars.</summary>
    Public Class DockSite
        Inherits Panel
    End Class

    ''' <summary>A button that drops down its SubItems when clicked.</summary>
    Public Class ButtonX
        Inherits Button
        Private ReadOnly DropDown As New ContextMenuStrip
        Public ReadOnly SubItems As New SubItemsCollection(Sub(i) DropDown.Items.Add(i.MenuItem))

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            DropDown.Show(Me, 0, Height)
        End Sub
    End Class

End Namespace
