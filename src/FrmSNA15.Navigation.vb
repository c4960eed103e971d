' Four buttons move the selection in Id_Number to the first, previous, next or last entry, then
' call ShowPosition, set NumRec from the selected text and reload with Fill_Card(True).
' SelectedIndex changes before Id_Number.Text is read, so NumRec matches the new entry. An empty
' list, or a move past either end, does nothing.
Partial Public Class FrmSNA15
    Inherits System.Windows.Forms.Form

    Private Sub MoveFirst_Click(sender As Object, e As EventArgs) Handles MoveFirst.Click
        If Id_Number.Items.Count = 0 Then Exit Sub
        Id_Number.SelectedIndex = 0
        ShowPosition()
        NumRec = CInt(Id_Number.Text)
        Fill_Card(True)
    End Sub

    Private Sub MovePrevious_Click(sender As Object, e As EventArgs) Handles MovePrevious.Click
        If Id_Number.SelectedIndex > 0 Then
            Id_Number.SelectedIndex -= 1
            ShowPosition()
            NumRec = CInt(Id_Number.Text)
            Fill_Card(True)
        End If
    End Sub

    Private Sub MoveNext_Click(sender As Object, e As EventArgs) Handles MoveNext.Click
        If Id_Number.SelectedIndex < Id_Number.Items.Count - 1 Then
            Id_Number.SelectedIndex += 1
            ShowPosition()
            NumRec = CInt(Id_Number.Text)
            Fill_Card(True)
        End If
    End Sub

    Private Sub MoveLast_Click(sender As Object, e As EventArgs) Handles MoveLast.Click
        If Id_Number.Items.Count = 0 Then Exit Sub
        Id_Number.SelectedIndex = Id_Number.Items.Count - 1
        ShowPosition()
        NumRec = CInt(Id_Number.Text)
        Fill_Card(True)
    End Sub

End Class
