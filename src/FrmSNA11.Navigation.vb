' Moves the selection in Id_Number's list to the first, previous, next or last entry. After each
' move, ShowPosition runs, NumRec takes the newly selected text, and Fill_Card(True) reloads the
' form.
Imports SALES.PublicClass
Imports MySql.Data.MySqlClient
Partial Public Class FrmSNA11
    Inherits System.Windows.Forms.Form

#Region "UISelecting NameSNA"
    Private Sub MoveFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveFirst.Click
        Id_Number.SelectedIndex = 0
        ShowPosition()
        ' NumRec has to be read after SelectedIndex changes so that it holds the new entry's text
        ' and not the old one.
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub
    Private Sub MovePrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovePrevious.Click
        ' At index 0 nothing happens, so Previous on the first entry does not reload the card.
        If Id_Number.SelectedIndex > 0 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex - 1
            ShowPosition()
            NumRec = Id_Number.Text
            Fill_Card(True)
        End If
    End Sub
    Private Sub MoveNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveNext.Click
        ' The upper bound is Count - 1; on the last entry Next does nothing.
        If Id_Number.SelectedIndex < Id_Number.Items.Count - 1 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex + 1
            ShowPosition()
            NumRec = Id_Number.Text
            Fill_Card(True)
        End If
    End Sub
    Private Sub MoveLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveLast.Click
        ' The last entry has index Count - 1; with 5 items this is index 4.
        Id_Number.SelectedIndex = Id_Number.Items.Count - 1
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub
#End Region


End Class
