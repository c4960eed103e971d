' Toolbar commands for the form's three grids. They cover a forward text search in DG2 and DG3,
' and scaling quantities by an entered factor and then re-deriving the cost columns that depend on
' them. They also cover importing rows from the FrmExcelA dialog and exporting through ExpExcelA.
' Prompts use InputBox with LMessage texts and STitle. Each handler that changes quantities or
' imports rows ends by calling SumNumbers for the grids it touched. CmdQty1 and CmdQty2 both
' change DG1 and DG2, while the DG3 commands touch only DG3.
Partial Public Class FrmSNA3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Searches DG2 forward, starting from the cell right of the current one and going row by row
    ''' to the last row. Only visible columns are checked. The first cell whose formatted text
    ''' contains the search string becomes current and selected, and the search never wraps to the
    ''' top. For example, from row 5, column 3 it checks row 5 from column 4 on, then row 6 from
    ''' column 0.
    ''' </summary>
    Private Sub CmdFind2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind2.Click
        Dim iCol As Integer, iRow As Integer
        Dim RowStart As Integer
        Dim ColEnd As Integer, RowEnd As Integer

        If DG2.RowCount = 0 Then Exit Sub
        ' The previous search string is offered as the default. An empty answer, including Cancel,
        ' ends the search.
        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind = "" Then Exit Sub
        ' Starting one column past the current cell skips that cell, so repeating the search moves
        ' on to the next match.
        iCol = DG2.CurrentCell.ColumnIndex + 1
        RowStart = DG2.CurrentRow.Index
        RowEnd = DG2.RowCount - 1

        For iRow = RowStart To RowEnd
            ColEnd = DG2.ColumnCount - 1
            ' Reusing iCol as the loop start means only the first row begins partway along.
            For iCol = iCol To ColEnd
                If DG2.Columns(iCol).Visible = False Then Continue For
                ' The search runs on FormattedValue, the text as displayed, not on the raw cell
                ' value.
                Ok = InStr(DG2.Rows(iRow).Cells(iCol).FormattedValue, SFind)
                If Ok = True Then
                    DG2.CurrentCell = DG2.Rows(iRow).Cells(iCol)
                    DG2.Rows(iRow).Cells(iCol).Selected = True
                    DG2.Focus()
                    Exit Sub
                End If
            Next
            ' Reset so that every following row is scanned from its first column.
            iCol = 0
            Application.DoEvents()
        Next
    End Sub
    ''' <summary>
    ''' Same search as CmdFind2_Click, on DG3.
    ''' </summary>
    Private Sub CmdFind3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind3.Click
        Dim iCol As Integer, iRow As Integer
        Dim RowStart As Integer
        Dim ColEnd As Integer, RowEnd As Integer

        If DG3.RowCount = 0 Then Exit Sub
        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind = "" Then Exit Sub
        iCol = DG3.CurrentCell.ColumnIndex + 1
        RowStart = DG3.CurrentRow.Index
        RowEnd = DG3.RowCount - 1

        For iRow = RowStart To RowEnd
            ColEnd = DG3.ColumnCount - 1
            For iCol = iCol To ColEnd
                If DG3.Columns(iCol).Visible = False Then Continue For
                Ok = InStr(DG3.Rows(iRow).Cells(iCol).FormattedValue, SFind)
                If Ok = True Then
                    DG3.CurrentCell = DG3.Rows(iRow).Cells(iCol)
                    DG3.Rows(iRow).Cells(iCol).Selected = True
                    DG3.Focus()
                    Exit Sub
                End If
            Next
            iCol = 0
            Application.DoEvents()
        Next
    End Sub
    ''' <summary>
    ''' Asks for a factor and multiplies the quantity in every row of both DG1 and DG2. It then
    ''' re-derives the cost columns and recalculates both grids' totals. Val turns a blank,
    ''' cancelled or non-numeric entry into 0, which ends the handler.
    ''' </summary>
    Private Sub CmdQty1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdQty1.Click
        Dim Row As Integer
        On Error Resume Next
        If DG1.RowCount <= 0 Then Exit Sub
        j = Val(InputBox(LMessage(23), STitle, "1"))
        If j = 0 Then Exit Sub
        With DG1
            For Row = 0 To .RowCount - 1
                ' With Users_Check(11) True, the quantity is column 8. Column 11 becomes quantity
                ' × column 10, rounded to Users_Digits. When column 10 is 0, column 10 is derived
                ' instead as column 11 / quantity. Example: quantity 4 × factor 3 = 12, and column
                ' 10 = 2.5 gives column 11 = 30.
                If Val(.Item(8, Row).Value) <> 0 And Users_Check(11) = True Then
                    .Item(8, Row).Value = Val(.Item(8, Row).Value) * j
                    If Val(.Item(10, Row).Value) <> 0 Then 'COSTO MXM 
                        ' Math.Round without a mode rounds exact halves to the nearest even digit.
                        .Item(11, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(10, Row).Value), Users_Digits)
                    ElseIf Val(.Item(8, Row).Value) <> 0 Then 'CANTIDAD FISICA
                        .Item(10, Row).Value = Math.Round(Val(.Item(11, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                    End If
                Else
                    ' With Users_Check(11) False, the quantity is column 7, and column 9 = column
                    ' 7 × column 8 drives the same cost rule. Example: 2 × factor 5 = 10, column 8
                    ' = 3 gives column 9 = 30, and column 10 = 1.2 gives column 11 = 36. In either
                    ' layout, a row whose quantity column is 0 is left unchanged.
                    If Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(7, Row).Value = Val(.Item(7, Row).Value) * j
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits) 't/p fisica
                        If Val(.Item(10, Row).Value) <> 0 Then 'COSTO MXM 
                            .Item(11, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(10, Row).Value), Users_Digits)
                        ElseIf Val(.Item(9, Row).Value) <> 0 Then 'CANTIDAD FISICA
                            .Item(10, Row).Value = Math.Round(Val(.Item(11, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                        End If
                    End If
                End If
            Next
        End With
        ' The same scaling is applied to DG2, so one factor updates both grids.
        With DG2
            For Row = 0 To .RowCount - 1
                If Val(.Item(8, Row).Value) <> 0 And Users_Check(11) = True Then
                    .Item(8, Row).Value = Val(.Item(8, Row).Value) * j
                    If Val(.Item(10, Row).Value) <> 0 Then 'COSTO MXM 
                        .Item(11, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(10, Row).Value), Users_Digits)
                    ElseIf Val(.Item(8, Row).Value) <> 0 Then 'CANTIDAD FISICA
                        .Item(10, Row).Value = Math.Round(Val(.Item(11, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                    End If
                Else
                    If Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(7, Row).Value = Val(.Item(7, Row).Value) * j
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits) 't/p fisica
                        If Val(.Item(10, Row).Value) <> 0 Then 'COSTO MXM 
                            .Item(11, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(10, Row).Value), Users_Digits)
                        ElseIf Val(.Item(9, Row).Value) <> 0 Then 'CANTIDAD FISICA
                            .Item(10, Row).Value = Math.Round(Val(.Item(11, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                        End If
                    End If
                End If
            Next
        End With
        SumNumbers(1)
        SumNumbers(2)
    End Sub
    ''' <summary>
    ''' Same as CmdQty1_Click, scaling both DG1 and DG2, except that the empty-grid check is on DG2.
    ''' </summary>
    Private Sub CmdQty2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdQty2.Click
        Dim Row As Integer
        On Error Resume Next
        If DG2.RowCount <= 0 Then Exit Sub
        j = Val(InputBox(LMessage(23), STitle, "1"))
        If j = 0 Then Exit Sub
        With DG1
            For Row = 0 To .RowCount - 1
                If Val(.Item(8, Row).Value) <> 0 And Users_Check(11) = True Then
                    .Item(8, Row).Value = Val(.Item(8, Row).Value) * j
                    If Val(.Item(10, Row).Value) <> 0 Then 'COSTO MXM 
                        .Item(11, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(10, Row).Value), Users_Digits)
                    ElseIf Val(.Item(8, Row).Value) <> 0 Then 'CANTIDAD FISICA
                        .Item(10, Row).Value = Math.Round(Val(.Item(11, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                    End If
                Else
                    If Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(7, Row).Value = Val(.Item(7, Row).Value) * j
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits) 't/p fisica
                        If Val(.Item(10, Row).Value) <> 0 Then 'COSTO MXM 
                            .Item(11, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(10, Row).Value), Users_Digits)
                        ElseIf Val(.Item(9, Row).Value) <> 0 Then 'CANTIDAD FISICA
                            .Item(10, Row).Value = Math.Round(Val(.Item(11, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                        End If
                    End If
                End If
            Next
        End With
        With DG2
            For Row = 0 To .RowCount - 1
                If Val(.Item(8, Row).Value) <> 0 And Users_Check(11) = True Then
                    .Item(8, Row).Value = Val(.Item(8, Row).Value) * j
                    If Val(.Item(10, Row).Value) <> 0 Then 'COSTO MXM 
                        .Item(11, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(10, Row).Value), Users_Digits)
                    ElseIf Val(.Item(8, Row).Value) <> 0 Then 'CANTIDAD FISICA
                        .Item(10, Row).Value = Math.Round(Val(.Item(11, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                    End If
                Else
                    If Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(7, Row).Value = Val(.Item(7, Row).Value) * j
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits) 't/p fisica
                        If Val(.Item(10, Row).Value) <> 0 Then 'COSTO MXM 
                            .Item(11, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(10, Row).Value), Users_Digits)
                        ElseIf Val(.Item(9, Row).Value) <> 0 Then 'CANTIDAD FISICA
                            .Item(10, Row).Value = Math.Round(Val(.Item(11, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                        End If
                    End If
                End If
            Next
        End With
        SumNumbers(1)
        SumNumbers(2)
    End Sub
    ''' <summary>
    ''' Same scaling rules as CmdQty1_Click, applied to DG3 alone and followed by SumNumbers(3).
    ''' </summary>
    Private Sub CmdQty3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdQty3.Click
        Dim Row As Integer
        On Error Resume Next
        If DG3.RowCount <= 0 Then Exit Sub
        j = Val(InputBox(LMessage(23), STitle, "1"))
        If j = 0 Then Exit Sub
        With DG3
            For Row = 0 To .RowCount - 1
                If Val(.Item(8, Row).Value) <> 0 And Users_Check(11) = True Then
                    .Item(8, Row).Value = Val(.Item(8, Row).Value) * j
                    If Val(.Item(10, Row).Value) <> 0 Then 'COSTO MXM 
                        .Item(11, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(10, Row).Value), Users_Digits)
                    ElseIf Val(.Item(8, Row).Value) <> 0 Then 'CANTIDAD FISICA
                        .Item(10, Row).Value = Math.Round(Val(.Item(11, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                    End If
                Else
                    If Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(7, Row).Value = Val(.Item(7, Row).Value) * j
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits) 't/p fisica
                        If Val(.Item(10, Row).Value) <> 0 Then 'COSTO MXM 
                            .Item(11, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(10, Row).Value), Users_Digits)
                        ElseIf Val(.Item(9, Row).Value) <> 0 Then 'CANTIDAD FISICA
                            .Item(10, Row).Value = Math.Round(Val(.Item(11, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                        End If
                    End If
                End If
            Next
        End With
        SumNumbers(3)
    End Sub
    ''' <summary>
    ''' Opens FrmExcelA. If it closes with Yes, each row of its grid DG is copied into a new DG1
    ''' row, and the rows are inserted one after another below the current row. When DG1 is empty
    ''' they start at the top. Grid 1 totals are then recalculated.
    ''' </summary>
    Private Sub CmdXls1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls1.Click
        Dim Rows As Integer, Column As Integer
        On Error Resume Next
        Dim Frm As New FrmExcelA
        If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            ' Example: with current row 4 and three source rows, the rows are inserted at 5, 6 and
            ' 7 in source order. In an empty grid the first row goes to 0 and the rest follow at
            ' 1, 2 and so on, since RowCount is no longer 0 after the first insert.
            If DG1.RowCount = 0 Then i = 0 Else i = DG1.CurrentRow.Index
            For Rows = 0 To Frm.DG.RowCount - 1
                If DG1.RowCount = 0 Then
                    DG1.Rows.Insert(0)
                Else
                    i += 1
                    DG1.Rows.Insert(i)
                End If
                j = 0
                ' Source columns are taken in order and matched only to visible DG1 columns. For
                ' example, with columns 0, 2 and 5 visible, source columns 0, 1 and 2 land in
                ' those. Hidden columns stay empty.
                For Column = 0 To DG1.ColumnCount - 1
                    If DG1.Columns(Column).Visible Then
                        ' Each value is stored as its string form. Under On Error Resume Next a
                        ' failing copy, such as a missing source column, is skipped, but the
                        ' source column counter still advances.
                        DG1.Item(Column, i).Value = Frm.DG.Item(j, Rows).Value.ToString
                        j += 1
                    End If
                Next
                Application.DoEvents()
            Next
            SumNumbers(1)
            Me.Cursor = Cursors.Default
        End If
        ' The dialog is disposed whether or not any rows were imported.
        Frm.Dispose()
    End Sub
    ''' <summary>
    ''' Same import as CmdXls1_Click, into DG2, ending with SumNumbers(2).
    ''' </summary>
    Private Sub CmdXls2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls2.Click
        Dim Rows As Integer, Column As Integer
        On Error Resume Next
        Dim Frm As New FrmExcelA
        If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            If DG2.RowCount = 0 Then i = 0 Else i = DG2.CurrentRow.Index
            For Rows = 0 To Frm.DG.RowCount - 1
                If DG2.RowCount = 0 Then
                    DG2.Rows.Insert(0)
                Else
                    i += 1
                    DG2.Rows.Insert(i)
                End If
                j = 0
                For Column = 0 To DG2.ColumnCount - 1
                    If DG2.Columns(Column).Visible Then
                        DG2.Item(Column, i).Value = Frm.DG.Item(j, Rows).Value.ToString
                        j += 1
                    End If
                Next
                Application.DoEvents()
            Next
            SumNumbers(2)
            Me.Cursor = Cursors.Default
        End If
        Frm.Dispose()
    End Sub
    ''' <summary>
    ''' Same import as CmdXls1_Click, into DG3, ending with SumNumbers(3).
    ''' </summary>
    Private Sub CmdXls3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls3.Click
        Dim Rows As Integer, Column As Integer
        On Error Resume Next
        Dim Frm As New FrmExcelA
        If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            If DG3.RowCount = 0 Then i = 0 Else i = DG3.CurrentRow.Index
            For Rows = 0 To Frm.DG.RowCount - 1
                If DG3.RowCount = 0 Then
                    DG3.Rows.Insert(0)
                Else
                    i += 1
                    DG3.Rows.Insert(i)
                End If
                j = 0
                For Column = 0 To DG3.ColumnCount - 1
                    If DG3.Columns(Column).Visible Then
                        DG3.Item(Column, i).Value = Frm.DG.Item(j, Rows).Value.ToString
                        j += 1
                    End If
                Next
                Application.DoEvents()
            Next
            SumNumbers(3)
            Me.Cursor = Cursors.Default
        End If
        Frm.Dispose()
    End Sub
    ''' <summary>
    ''' ExpExcelA.DG is set to DG1 before ShowDialog, so it is in place when the modal dialog opens.
    ''' </summary>
    Private Sub CmdXls1_1_Click(sender As System.Object, e As System.EventArgs) Handles CmdXls1_1.Click
        ExpExcelA.DG = DG1 : ExpExcelA.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Same as CmdXls1_1_Click, with DG2.
    ''' </summary>
    Private Sub CmdXls2_1_Click(sender As System.Object, e As System.EventArgs) Handles CmdXls2_1.Click
        ExpExcelA.DG = DG2 : ExpExcelA.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Same as CmdXls1_1_Click, with DG3.
    ''' </summary>
    Private Sub CmdXls3_1_Click(sender As System.Object, e As System.EventArgs) Handles CmdXls3_1.Click
        ExpExcelA.DG = DG3 : ExpExcelA.ShowDialog(Me)
    End Sub

End Class
