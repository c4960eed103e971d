' Four navigation buttons move the selection in the Id_Number list to the first, previous, next or
' last entry. Each handler then calls ShowPosition, copies the newly selected text into NumRec and
' calls Fill_Card(True), always in that order. The first, previous and next handlers return
' without changing anything when the list is empty or there is no entry in that direction.
Partial Public Class FrmSNA12
    Inherits System.Windows.Forms.Form

    Private Sub MoveFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveFirst.Click
        If Id_Number.Items.Count = 0 Then Exit Sub
        Id_Number.SelectedIndex = 0
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub
    Private Sub MovePrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovePrevious.Click
        If Id_Number.SelectedIndex <= 0 Then Exit Sub
        Id_Number.SelectedIndex = Id_Number.SelectedIndex - 1
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub
    Private Sub MoveNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveNext.Click
        If Id_Number.SelectedIndex >= Id_Number.Items.Count - 1 Then Exit Sub
        Id_Number.SelectedIndex = Id_Number.SelectedIndex + 1
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub
    Private Sub MoveLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveLast.Click
        Id_Number.SelectedIndex = Id_Number.Items.Count - 1
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub
End Class
