' Button handlers for grids DG1, DG2 and DG3: a forward text search, a multiplier that scales one
' column per row and recomputes the dependent columns, import of rows from the FrmExcelE dialog,
' and export through ExpExcelE. The multiplier and import edit cells in place and finish with
' SumNumbers for each grid they changed. The multiplier buttons for DG1 and DG2 both scale both of
' those grids. Which column is scaled follows Users_Check(11), which shifts it between 7 and 8.
' SFind, j, Me.i and Me.j are form-level fields, so their values persist between clicks.
Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    Private Sub CmdFind2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdFind2.Click
        Dim C, r, n, m As Integer
        If DG2.RowCount = 0 Then Exit Sub
        ' The previous search text is offered as the default, so confirming repeats the last
        ' search; a cancelled or empty box returns "" and nothing happens.
        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind <> "" Then
            ' The search starts one column right of the current cell, so a repeated search moves
            ' past the match just found. Example: with the current cell at row 3, column 4, the
            ' search scans row 3 from column 5 and then rows 4 onward from column 0.
            C = DG2.CurrentCell.ColumnIndex + 1
            n = DG2.CurrentRow.Index
            m = DG2.RowCount - 1
            For r = n To m
                ' The inner loop continues from C, which is the starting column only on the first
                ' row; resetting C to 0 after each row restarts later rows at the left edge.
                For C = C To DG2.ColumnCount - 1
                    If Not DG2.Columns.Item(C).Visible Then
                        'NADA
                    Else
                        ' InStr returns the 1-based position of SFind in the cell's displayed
                        ' text, or 0 when absent, so any non-zero Ok is a match; the search stops
                        ' at the last row and does not wrap to the top.
                        Ok = InStr(DG2.Rows.Item(r).Cells(C).FormattedValue, SFind)
                        If Ok Then
                            DG2.CurrentCell = DG2.Rows.Item(r).Cells(C)
                            DG2.Rows.Item(r).Cells(C).Selected = True
                            DG2.Focus()
                            Exit Sub
                        End If
                    End If
                Next C
                C = 0
                Application.DoEvents()
            Next r
        End If
    End Sub

    Private Sub CmdFind3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdFind3.Click
        Dim C, r, n, m As Integer
        If DG3.RowCount = 0 Then Exit Sub
        ' Same search as CmdFind2_Click, run on DG3.
        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind <> "" Then
            C = DG3.CurrentCell.ColumnIndex + 1
            n = DG3.CurrentRow.Index
            m = DG3.RowCount - 1
            For r = n To m
                For C = C To DG3.ColumnCount - 1
                    If Not DG3.Columns.Item(C).Visible Then
                        'NADA
                    Else
                        Ok = InStr(DG3.Rows.Item(r).Cells(C).FormattedValue, SFind)
                        If Ok Then
                            DG3.CurrentCell = DG3.Rows.Item(r).Cells(C)
                            DG3.Rows.Item(r).Cells(C).Selected = True
                            DG3.Focus()
                            Exit Sub
                        End If
                    End If
                Next C
                C = 0
                Application.DoEvents()
            Next r
        End If
    End Sub

    Private Sub CmdQty1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdQty1.Click
        On Error Resume Next
        Dim i As Integer
        If DG1.RowCount <= 0 Then Exit Sub
        ' Val turns the typed text into the factor; text that does not begin with a number gives
        ' 0, as does Cancel, and the handler then exits before any row is changed.
        j = Val(InputBox(LMessage(23), STitle, "1"))
        If j = 0 Then Exit Sub
        ' DG1 and DG2 are both scaled here whichever button was pressed; CmdQty1 and CmdQty2
        ' differ only in which grid the empty check looks at.
        With DG1
            For i = 0 To .RowCount - 1
                ' With Users_Check(11) True the scaled column is 8; rows where it is 0 or
                ' non-numeric are left untouched.
                If Val(.Item(8, i).Value) <> 0 And Users_Check(11) = True Then
                    .Item(8, i).Value = Val(.Item(8, i).Value) * j
                    ' When column 10 is set, column 11 is recomputed as column 8 times column 10;
                    ' otherwise column 10 is derived back as column 11 divided by column 8, which
                    ' is non-zero here. Results are rounded to Users_Digits decimals with
                    ' Math.Round's default round-half-to-even rule.
                    If Val(.Item(10, i).Value) <> 0 Then
                        .Item(11, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(10, i).Value), Users_Digits)
                    ElseIf Val(.Item(8, i).Value) <> 0 Then
                        .Item(10, i).Value = Math.Round(Val(.Item(11, i).Value) / Val(.Item(8, i).Value), Users_Digits)
                    End If
                ElseIf Val(.Item(7, i).Value) <> 0 And Users_Check(11) = False Then
                    ' With Users_Check(11) False the scaled column is 7, column 9 becomes column 7
                    ' times column 8, and columns 10 and 11 then follow from column 9 as above.
                    ' Example: column 7 = 2, column 8 = 3, column 10 = 5 and factor 4 give column
                    ' 7 = 8, column 9 = 24, column 11 = 120.
                    .Item(7, i).Value = Val(.Item(7, i).Value) * j
                    .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                    If Val(.Item(10, i).Value) <> 0 Then
                        .Item(11, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(10, i).Value), Users_Digits)
                    ElseIf Val(.Item(9, i).Value) <> 0 Then
                        .Item(10, i).Value = Math.Round(Val(.Item(11, i).Value) / Val(.Item(9, i).Value), Users_Digits)
                    End If
                End If
            Next
        End With
        ' The same rules are applied to every row of DG2.
        With DG2
            For i = 0 To .RowCount - 1
                If Val(.Item(8, i).Value) <> 0 And Users_Check(11) = True Then
                    .Item(8, i).Value = Val(.Item(8, i).Value) * j
                    If Val(.Item(10, i).Value) <> 0 Then
                        .Item(11, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(10, i).Value), Users_Digits)
                    ElseIf Val(.Item(8, i).Value) <> 0 Then
                        .Item(10, i).Value = Math.Round(Val(.Item(11, i).Value) / Val(.Item(8, i).Value), Users_Digits)
                    End If
                ElseIf Val(.Item(7, i).Value) <> 0 And Users_Check(11) = False Then
                    .Item(7, i).Value = Val(.Item(7, i).Value) * j
                    .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                    If Val(.Item(10, i).Value) <> 0 Then
                        .Item(11, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(10, i).Value), Users_Digits)
                    ElseIf Val(.Item(9, i).Value) <> 0 Then
                        .Item(10, i).Value = Math.Round(Val(.Item(11, i).Value) / Val(.Item(9, i).Value), Users_Digits)
                    End If
                End If
            Next
        End With
        ' Totals for both grids are recomputed after scaling.
        Call SumNumbers(1)
        Call SumNumbers(2)
    End Sub

    Private Sub CmdQty2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdQty2.Click
        On Error Resume Next
        Dim i As Integer
        If DG2.RowCount <= 0 Then Exit Sub
        j = Val(InputBox(LMessage(23), STitle, "1"))
        If j = 0 Then Exit Sub
        ' As in CmdQty1_Click, both DG1 and DG2 are scaled; only the empty check differs.
        With DG1
            For i = 0 To .RowCount - 1
                If Val(.Item(8, i).Value) <> 0 And Users_Check(11) = True Then
                    .Item(8, i).Value = Val(.Item(8, i).Value) * j
                    If Val(.Item(10, i).Value) <> 0 Then
                        .Item(11, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(10, i).Value), Users_Digits)
                    ElseIf Val(.Item(8, i).Value) <> 0 Then
                        .Item(10, i).Value = Math.Round(Val(.Item(11, i).Value) / Val(.Item(8, i).Value), Users_Digits)
                    End If
                ElseIf Val(.Item(7, i).Value) <> 0 And Users_Check(11) = False Then
                    .Item(7, i).Value = Val(.Item(7, i).Value) * j
                    .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                    If Val(.Item(10, i).Value) <> 0 Then
                        .Item(11, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(10, i).Value), Users_Digits)
                    ElseIf Val(.Item(9, i).Value) <> 0 Then
                        .Item(10, i).Value = Math.Round(Val(.Item(11, i).Value) / Val(.Item(9, i).Value), Users_Digits)
                    End If
                End If
            Next
        End With
        With DG2
            For i = 0 To .RowCount - 1
                If Val(.Item(8, i).Value) <> 0 And Users_Check(11) = True Then
                    .Item(8, i).Value = Val(.Item(8, i).Value) * j
                    If Val(.Item(10, i).Value) <> 0 Then
                        .Item(11, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(10, i).Value), Users_Digits)
                    ElseIf Val(.Item(8, i).Value) <> 0 Then
                        .Item(10, i).Value = Math.Round(Val(.Item(11, i).Value) / Val(.Item(8, i).Value), Users_Digits)
                    End If
                ElseIf Val(.Item(7, i).Value) <> 0 And Users_Check(11) = False Then
                    .Item(7, i).Value = Val(.Item(7, i).Value) * j
                    .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                    If Val(.Item(10, i).Value) <> 0 Then
                        .Item(11, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(10, i).Value), Users_Digits)
                    ElseIf Val(.Item(9, i).Value) <> 0 Then
                        .Item(10, i).Value = Math.Round(Val(.Item(11, i).Value) / Val(.Item(9, i).Value), Users_Digits)
                    End If
                End If
            Next
        End With
        Call SumNumbers(1)
        Call SumNumbers(2)
    End Sub

    Private Sub CmdQty3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdQty3.Click
        On Error Resume Next
        Dim i As Integer
        If DG3.RowCount <= 0 Then Exit Sub
        j = Val(InputBox(LMessage(23), STitle, "1"))
        If j = 0 Then Exit Sub
        ' DG3 alone is scaled with the same column rules, and only its totals are recomputed.
        With DG3
            For i = 0 To .RowCount - 1
                If Val(.Item(8, i).Value) <> 0 And Users_Check(11) = True Then
                    .Item(8, i).Value = Val(.Item(8, i).Value) * j
                    If Val(.Item(10, i).Value) <> 0 Then
                        .Item(11, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(10, i).Value), Users_Digits)
                    ElseIf Val(.Item(8, i).Value) <> 0 Then
                        .Item(10, i).Value = Math.Round(Val(.Item(11, i).Value) / Val(.Item(8, i).Value), Users_Digits)
                    End If
                ElseIf Val(.Item(7, i).Value) <> 0 And Users_Check(11) = False Then
                    .Item(7, i).Value = Val(.Item(7, i).Value) * j
                    .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                    If Val(.Item(10, i).Value) <> 0 Then
                        .Item(11, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(10, i).Value), Users_Digits)
                    ElseIf Val(.Item(9, i).Value) <> 0 Then
                        .Item(10, i).Value = Math.Round(Val(.Item(11, i).Value) / Val(.Item(9, i).Value), Users_Digits)
                    End If
                End If
            Next
        End With
        Call SumNumbers(3)
    End Sub

    Private Sub CmdXls1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdXls1.Click
        On Error Resume Next
        Dim DLG As FrmExcelE
        Dim i As Integer
        ' The local i and j only drive the loops, while the form fields Me.i and Me.j hold the
        ' target row and the source column; the two pairs must not be confused.
        Dim j As Integer
        DLG = New FrmExcelE
        ' Rows are imported only when the dialog returns Yes; any other result disposes it and
        ' leaves DG1 untouched.
        If DLG.ShowDialog(Me) <> Windows.Forms.DialogResult.Yes Then DLG.Dispose() : Exit Sub
        Me.Cursor = Cursors.WaitCursor
        If DG1.RowCount = 0 Then
            Me.i = 0
        Else
            ' The target row starts at the current row, so imported rows go in directly below it,
            ' in the dialog's order.
            Me.i = DG1.CurrentRow.Index
        End If
        For i = 0 To DLG.DG.RowCount - 1
            If DG1.RowCount = 0 Then
                ' On an empty grid the first row goes in at index 0 and Me.i stays 0; after that
                ' each row goes in after the previous one. Example: with current row 2 and three
                ' rows to import, the rows are inserted at 3, 4 and 5.
                DG1.Rows.Insert(0)
            Else
                Me.i = Me.i + 1
                DG1.Rows.Insert(Me.i)
            End If
            Me.j = 0
            ' Source columns are consumed in order and written only into visible grid columns.
            ' Example: with grid column 1 hidden, source columns 0, 1 and 2 land in grid columns
            ' 0, 2 and 3.
            For j = 0 To DG1.ColumnCount - 1
                If DG1.Columns(j).Visible = False Then 'NADA
                Else
                    ' A missing source cell or a Nothing value raises an error here that On Error
                    ' Resume Next skips, leaving that grid cell empty while Me.j still advances.
                    DG1.Item(j, Me.i).Value = DLG.DG.Item(Me.j, i).Value.ToString
                    Me.j = Me.j + 1
                End If
            Next j
            ' DoEvents keeps the form repainting and responsive during a long import.
            System.Windows.Forms.Application.DoEvents()
        Next i
        Call SumNumbers(1)
        Me.Cursor = Cursors.Default
        DLG.Dispose()
    End Sub

    ''' <summary>
    ''' Same import as CmdXls1_Click, into DG2, recomputing its totals with SumNumbers(2).
    ''' </summary>
    Private Sub CmdXls2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdXls2.Click
        On Error Resume Next
        Dim DLG As FrmExcelE
        Dim i As Integer
        Dim j As Integer
        DLG = New FrmExcelE
        If DLG.ShowDialog(Me) <> Windows.Forms.DialogResult.Yes Then DLG.Dispose() : Exit Sub
        Me.Cursor = Cursors.WaitCursor
        If DG2.RowCount = 0 Then
            Me.i = 0
        Else
            Me.i = DG2.CurrentRow.Index
        End If
        For i = 0 To DLG.DG.RowCount - 1
            If DG2.RowCount = 0 Then
                DG2.Rows.Insert(0)
            Else
                Me.i = Me.i + 1
                DG2.Rows.Insert(Me.i)
            End If
            Me.j = 0
            For j = 0 To DG2.ColumnCount - 1
                If DG2.Columns(j).Visible = False Then 'NADA
                Else
                    DG2.Item(j, Me.i).Value = DLG.DG.Item(Me.j, i).Value.ToString
                    Me.j = Me.j + 1
                End If
            Next j
            System.Windows.Forms.Application.DoEvents()
        Next i
        Call SumNumbers(2)
        Me.Cursor = Cursors.Default
        DLG.Dispose()
    End Sub

    ''' <summary>
    ''' Same import as CmdXls1_Click, into DG3, recomputing its totals with SumNumbers(3).
    ''' </summary>
    Private Sub CmdXls3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdXls3.Click
        On Error Resume Next
        Dim DLG As FrmExcelE
        Dim i As Integer
        Dim j As Integer
        DLG = New FrmExcelE
        If DLG.ShowDialog(Me) <> Windows.Forms.DialogResult.Yes Then DLG.Dispose() : Exit Sub
        Me.Cursor = Cursors.WaitCursor
        If DG3.RowCount = 0 Then
            Me.i = 0
        Else
            Me.i = DG3.CurrentRow.Index
        End If
        For i = 0 To DLG.DG.RowCount - 1
            If DG3.RowCount = 0 Then
                DG3.Rows.Insert(0)
            Else
                Me.i = Me.i + 1
                DG3.Rows.Insert(Me.i)
            End If
            Me.j = 0
            For j = 0 To DG3.ColumnCount - 1
                If DG3.Columns(j).Visible = False Then 'NADA
                Else
                    DG3.Item(j, Me.i).Value = DLG.DG.Item(Me.j, i).Value.ToString
                    Me.j = Me.j + 1
                End If
            Next j
            System.Windows.Forms.Application.DoEvents()
        Next i
        Call SumNumbers(3)
        Me.Cursor = Cursors.Default
        DLG.Dispose()
    End Sub

    Private Sub CmdXls1_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdXls1_1.Click
        ' ExpExcelE works on whichever grid is assigned to its DG before it is shown modally over
        ' this form.
        ExpExcelE.DG = DG1
        ExpExcelE.ShowDialog(Me)
    End Sub

    Private Sub CmdXls2_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdXls2_1.Click
        ExpExcelE.DG = DG2
        ExpExcelE.ShowDialog(Me)
    End Sub

    Private Sub CmdXls3_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdXls3_1.Click
        ExpExcelE.DG = DG3
        ExpExcelE.ShowDialog(Me)
    End Sub

End Class
