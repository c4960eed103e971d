' Four navigation buttons move the selection in the Id_Number list to its first, previous, next or
' last entry. Each move does the same steps in the same order: set SelectedIndex, call
' ShowPosition, copy the selected text into NumRec, then call Fill_Card(True). NumRec must be set
' before Fill_Card runs.
Partial Public Class FrmSNE15
    Inherits System.Windows.Forms.Form

    Private Sub MoveFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveFirst.Click
        If Id_Number.Items.Count = 0 Then Exit Sub
        Id_Number.SelectedIndex = 0
        ShowPosition()
        NumRec = Id_Number.Text
        Call Fill_Card(True)
    End Sub
    Private Sub MovePrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovePrevious.Click
        ' The bounds checks make a click at either end do nothing. With 5 items, Next stops at
        ' index 4 and Previous stops at 0.
        If Id_Number.SelectedIndex > 0 Then
            Id_Number.SelectedIndex = (Id_Number.SelectedIndex - 1)
            ShowPosition()
            NumRec = Id_Number.Text
            Call Fill_Card(True)
        End If
    End Sub
    Private Sub MoveNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveNext.Click
        If Id_Number.SelectedIndex < Id_Number.Items.Count - 1 Then
            Id_Number.SelectedIndex = (Id_Number.SelectedIndex + 1)
            ShowPosition()
            NumRec = Id_Number.Text
            Call Fill_Card(True)
        End If
    End Sub
    Private Sub MoveLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveLast.Click
        If Id_Number.Items.Count = 0 Then Exit Sub
        Id_Number.SelectedIndex = Id_Number.Items.Count - 1
        ShowPosition()
        NumRec = Id_Number.Text
        Call Fill_Card(True)
    End Sub
End Class
