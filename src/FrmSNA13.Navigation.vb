' Moves the selection in the Id_Number list to its first, previous, next or last entry and then
' loads that record. Each handler changes SelectedIndex before anything else, because
' ShowPosition, the conversion of Id_Number.Text into the shared NumRec, and Fill_Card(True) all
' read the new selection. MoveFirst returns at once on an empty list. Previous and Next act only
' when a neighbouring entry exists, so at either end they do nothing.
Partial Public Class FrmSNA13
    Inherits System.Windows.Forms.Form

    Private Sub MoveFirst_Click(sender As System.Object, e As System.EventArgs) Handles MoveFirst.Click
        If Id_Number.Items.Count = 0 Then Exit Sub
        Id_Number.SelectedIndex = 0
        ShowPosition()
        NumRec = CInt(Id_Number.Text)
        Fill_Card(True)
    End Sub

    Private Sub MovePrevious_Click(sender As System.Object, e As System.EventArgs) Handles MovePrevious.Click
        If Id_Number.SelectedIndex > 0 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex - 1
            ShowPosition()
            NumRec = CInt(Id_Number.Text)
            Fill_Card(True)
        End If
    End Sub

    Private Sub MoveNext_Click(sender As System.Object, e As System.EventArgs) Handles MoveNext.Click
        If Id_Number.SelectedIndex < Id_Number.Items.Count - 1 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex + 1
            ShowPosition()
            NumRec = CInt(Id_Number.Text)
            Fill_Card(True)
        End If
    End Sub

    Private Sub MoveLast_Click(sender As System.Object, e As System.EventArgs) Handles MoveLast.Click
        Id_Number.SelectedIndex = Id_Number.Items.Count - 1
        ShowPosition()
        NumRec = CInt(Id_Number.Text)
        Fill_Card(True)
    End Sub
End Class
