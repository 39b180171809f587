''' <summary>The users list of frmMain, over whose Scheme cells the floating combo is placed.</summary>
Public Class ListViewWCombo
    Inherits ListView

    ''' <summary>False keeps every column at its width.</summary>
    Public Property AllowColumnResize As Boolean = True

    Protected Overrides Sub OnColumnWidthChanging(ByVal e As ColumnWidthChangingEventArgs)
        If Not AllowColumnResize Then e.Cancel = True
        MyBase.OnColumnWidthChanging(e)
    End Sub
End Class
