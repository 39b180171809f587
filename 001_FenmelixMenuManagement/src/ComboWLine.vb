''' <summary>
''' Owner-drawn combo box that paints each item's text on a highlight or window background, and also
''' draws a separator line across the top of the last item. OnMeasureItem sizes each item to its
''' text height. OnDrawItem does the painting and then passes the event on to the base class.
''' </summary>
Public Class ComboWLine

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        ' Any drawing error skips only the failing statement and execution carries on, so one bad
        ' item does not stop the rest of the painting.
        On Error Resume Next

        Dim strText As String

        ' Items before the last one are handled here; the last one is left to the block below so
        ' it can get its line. An index of -1 matches neither branch.
        If e.Index > -1 And e.Index < Me.Items.Count - 1 Then
            strText = Me.Items(e.Index).ToString

            ' e.State.ToString lists the set flag names, e.g. "Selected, Focus", so a search of
            ' the lowered text finds the Selected flag.
            If InStr(1, e.State.ToString.ToLower, "selected") > 0 Then
                e.Graphics.FillRectangle(System.Drawing.SystemBrushes.Highlight, e.Bounds)
            Else
                e.Graphics.FillRectangle(System.Drawing.SystemBrushes.Window, e.Bounds)
            End If

            e.Graphics.DrawString(strText, Me.Font, System.Drawing.SystemBrushes.WindowText, e.Bounds.Left, e.Bounds.Top)

        End If

        If e.Index = Me.Items.Count - 1 Then
            strText = Me.Items(e.Index).ToString
            If InStr(1, e.State.ToString.ToLower, "selected") > 0 Then
                e.Graphics.FillRectangle(System.Drawing.SystemBrushes.Highlight, e.Bounds)
            Else
                e.Graphics.FillRectangle(System.Drawing.SystemBrushes.Window, e.Bounds)
            End If

            ' The line is drawn only in the drop-down list, not when the item shows in the edit
            ' portion, and it runs from x 0 across the full control width.
            If InStr(1, e.State.ToString.ToLower, "comboboxedit") = 0 Then
                e.Graphics.DrawLine(System.Drawing.SystemPens.Control, 0, e.Bounds.Top, Me.Width, e.Bounds.Top)
            End If
            e.Graphics.DrawString(strText, Me.Font, System.Drawing.SystemBrushes.WindowText, e.Bounds.Left, e.Bounds.Top)


        End If

        MyBase.OnDrawItem(e)
    End Sub

    Protected Overrides Sub OnMeasureItem(ByVal e As System.Windows.Forms.MeasureItemEventArgs)
        On Error Resume Next

        If e.Index > -1 And e.Index < Me.Items.Count Then
            Dim strText As String
            strText = Me.Items(e.Index).ToString
            Dim sizF As SizeF

            sizF = e.Graphics.MeasureString(strText, Me.Font)
            ' These heights take effect only in variable-height owner-draw mode; CInt rounds the
            ' float height.
            e.ItemHeight = CInt(sizF.Height)
        End If
        MyBase.OnMeasureItem(e)
    End Sub
End Class
