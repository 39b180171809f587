Public Class frmWarning

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
       Close()
    End Sub

    Private Sub frmWarning_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
