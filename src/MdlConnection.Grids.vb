''' <summary>
''' Grids where the user adds, edits and deletes a table's rows (the start panel, the phone book).
''' Mono's grid bound to a table adds a row to it as soon as its new row is entered, and a second
''' one from the position change that follows: a blank row is kept, what is typed is lost, and a
''' click or Tab can end the program. So these grids hold plain rows, each keeping its DataRow in
''' Tag, and their columns are named as the table's.
''' </summary>
Partial Public Module MdlConnection

    ''' <summary>Fills DG with the rows of Table, each keeping its DataRow in Tag.</summary>
    Public Sub Table_To_Grid(ByVal DG As DataGridView, ByVal Table As DataTable)
        DG.Rows.Clear()
        For Each Row As DataRow In Table.Rows
            Dim GRow As DataGridViewRow = DG.Rows(DG.Rows.Add())
            For Each Cell As DataGridViewCell In GRow.Cells
                Cell.Value = Row(Cell.OwningColumn.Name)
            Next
            GRow.Tag = Row
        Next
    End Sub

    ''' <summary>
    ''' Writes DG back into Table: each changed cell into its row, a new grid row with something
    ''' typed as a new row (a new row left empty is none), and a row whose grid row was deleted is
    ''' deleted. The rows' states then tell what to save.
    ''' </summary>
    Public Sub Grid_To_Table(ByVal DG As DataGridView, ByVal Table As DataTable)
        DG.EndEdit()
        Dim Kept As New List(Of DataRow)
        For Each GRow As DataGridViewRow In DG.Rows
            If GRow.IsNewRow OrElse (GRow.Tag Is Nothing AndAlso GRow.Cells.Cast(Of DataGridViewCell).All(Function(C) Convert.ToString(C.Value) = "")) Then Continue For
            If GRow.Tag Is Nothing Then GRow.Tag = Table.Rows.Add()
            Dim Row As DataRow = GRow.Tag
            For Each Cell As DataGridViewCell In GRow.Cells
                If Cell.Value IsNot Nothing AndAlso Not Cell.Value.Equals(Row(Cell.OwningColumn.Name)) Then Row(Cell.OwningColumn.Name) = Cell.Value
            Next
            Kept.Add(Row)
        Next
        For Each Row As DataRow In Table.Select()
            If Not Kept.Contains(Row) Then Row.Delete()
        Next
    End Sub

End Module
