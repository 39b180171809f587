Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers, in order, the windows that an action opens: each new window is handed to the next
''' step from a timer on the same thread, as a person would act on it.
''' </summary>
Public Class Dialogs
    Private ReadOnly Steps As New Queue(Of Action(Of Form))
    ''' <summary>The text of each message box answered, in order.</summary>
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly Unexpected As New List(Of String)

    ''' <summary>The next window opened is handed to Act.</summary>
    Public Function Window(ByVal Act As Action(Of Form)) As Dialogs
        Steps.Enqueue(Act)
        Return Me
    End Function

    ''' <summary>The next window opened is a message box: its text is kept and it is answered.</summary>
    Public Function Message(Optional ByVal Answer As DialogResult = DialogResult.OK) As Dialogs
        Return Window(Sub(f)
                          Messages.Add(CStr(f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                          f.DialogResult = Answer
                      End Sub)
    End Function

    Public Sub Run(ByVal Action As Action)
        Dim Before As Form() = Application.OpenForms.Cast(Of Form).ToArray
        Dim Known As New HashSet(Of Form)(Before)
        Dim Ticks As Integer
        Using Timer As New Timer With {.Interval = 100}
            AddHandler Timer.Tick, Sub()
                                       Ticks += 1
                                       If Ticks > 600 Then
                                           For Each f As Form In Application.OpenForms.Cast(Of Form).Except(Before).ToArray
                                               Unexpected.Add("left open: " & f.Text)
                                               f.Close()
                                           Next
                                       End If
                                       For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                                           If Not f.Visible OrElse Not Known.Add(f) Then Continue For
                                           If Steps.Count = 0 Then
                                               Unexpected.Add(f.Text)
                                               f.BeginInvoke(New Action(AddressOf f.Close))
                                           Else
                                               f.BeginInvoke(Steps.Dequeue, f)
                                           End If
                                       Next
                                   End Sub
            Timer.Start()
            Action()
        End Using
        Assert.Empty(Unexpected)
        Assert.Empty(Steps)
    End Sub

    ''' <summary>The control of that name on the form.</summary>
    Public Shared Function Find(Of T As Control)(ByVal f As Control, ByVal Name As String) As T
        Return CType(f.Controls.Find(Name, True)(0), T)
    End Function
End Class
