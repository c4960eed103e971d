''' <summary>
''' The lines of the start panel (the Panel table): each one's text, kind, alert and date. Rows
''' added, changed or deleted in the grid are written back on OK.
''' </summary>
Public Class FrmPanelA

    Private DSP As New DataSet

    Private Sub FrmPanelA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Open_Net()
        Read_To_DataSet("SELECT [Number], [SDesc], [Type], [Alert], [SAlert], [Date] FROM [Panel] ORDER BY [Date]", "Panel", DSP)
        DSP.Tables("Panel").Columns("Date").DefaultValue = Now.Date
        DSP.Tables("Panel").Columns("Alert").DefaultValue = 0
        ' The grid's columns: the table's but Number, with the captions of grid 52 of the List table.
        Dim Fields As New ListBox, Captions1 As New ListBox, Captions As New ListBox, Widths As New ListBox
        Read_Records("", Fields, Captions1, Captions, Widths, 52)
        For Each C As DataColumn In DSP.Tables("Panel").Columns
            If C.ColumnName <> "Number" Then DG.Columns(DG.Columns.Add(C.ColumnName, C.ColumnName)).ValueType = C.DataType
        Next
        Flex_Size_Caption(DG, Fields, Captions, Widths)
        Table_To_Grid(DG, DSP.Tables("Panel"))
    End Sub

    ''' <summary>
    ''' Mono's grid keeps any text typed into a cell: text that the table's column can't hold (as
    ''' Grid_To_Table would store it) is refused, and the cell stays in edit.
    ''' </summary>
    Private Sub DG_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles DG.CellValidating
        Try
            If DG.IsCurrentCellInEditMode Then DSP.Tables("Panel").NewRow()(DG.Columns(e.ColumnIndex).Name) = e.FormattedValue
        Catch ex As ArgumentException
            e.Cancel = True
        End Try
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Not DG.EndEdit() Then Exit Sub
        Grid_To_Table(DG, DSP.Tables("Panel"))
        For Each Row As DataRow In DSP.Tables("Panel").Rows
            Select Case Row.RowState
                Case DataRowState.Added
                    Data_Execute("INSERT INTO [Panel] ([SDesc], [Type], [Alert], [SAlert], [Date]) VALUES (@P0, @P1, @P2, @P3, @P4)",
                                 Row("SDesc").ToString, Row("Type").ToString, Val(Row("Alert").ToString), Row("SAlert").ToString, CDate(Row("Date")))
                Case DataRowState.Modified
                    Data_Execute("UPDATE [Panel] SET [SDesc] = @P0, [Type] = @P1, [Alert] = @P2, [SAlert] = @P3, [Date] = @P4 WHERE [Number] = @P5",
                                 Row("SDesc").ToString, Row("Type").ToString, Val(Row("Alert").ToString), Row("SAlert").ToString, CDate(Row("Date")), Row("Number"))
                Case DataRowState.Deleted
                    Data_Execute("DELETE FROM [Panel] WHERE [Number] = @P0", Row("Number", DataRowVersion.Original))
            End Select
        Next
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
