' Sizes the columns of the DG1, DG2 and DG4 grids and writes numbers into DG1 or DG3 cells,
' colouring negative values. DG_Size needs the grid's columns to exist already, and Add_To_DG
' needs the addressed cell to exist; both ignore any error.
Partial Public Class FrmANE6
    Inherits System.Windows.Forms.Form

    Private Sub DG_Size(ByVal Index As Integer)
        ' With errors ignored, a column index the grid lacks just skips that line and the rest of
        ' the layout still runs.
        On Error Resume Next

        If Index = 1 Then
            With DG1
                ' Otherwise all eight columns show at 80 each. When NumType is 1, odd columns
                ' widen to 160 and even ones hide, so the visible total stays at 640.
                If Val(NumType.Text) <> 1 Then
                    .Columns(1).Width = 80
                    .Columns(2).Width = 80
                    .Columns(3).Width = 80
                    .Columns(4).Width = 80
                    .Columns(5).Width = 80
                    .Columns(6).Width = 80
                    .Columns(7).Width = 80
                    .Columns(8).Width = 80
                Else
                    .Columns(1).Width = 160
                    .Columns(2).Visible = False
                    .Columns(3).Width = 160
                    .Columns(4).Visible = False
                    .Columns(5).Width = 160
                    .Columns(6).Visible = False
                    .Columns(7).Width = 160
                    .Columns(8).Visible = False
                End If
                ' Column 0 takes whatever width is left over.
                .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End With
        ElseIf Index = 2 Then
            With DG2
                .Columns(0).Width = 80
                .Columns(2).Width = 80
                .Columns(3).Width = 80
                .Columns(4).Width = 100
                .Columns(5).Width = 55
                .Columns(6).Width = 55
                .Columns(7).Width = 60
                .Columns(8).Width = 70
                .Columns(9).Visible = False
                .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End With
        ElseIf Index = 4 Then
            With DG4
                .Columns(0).Width = 80
                .Columns(2).Width = 120
                .Columns(3).Width = 60
                .Columns(4).Width = 80
                .Columns(5).Visible = False
                .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End With
        End If

    End Sub
    ''' <summary>
    ''' XX picks the grid: 1 is DG1, 3 is DG3, and any other value does nothing. Item takes (column,
    ''' row), so Y1 is the column and X1 the row.
    ''' </summary>
    Private Sub Add_To_DG(ByVal XX As Byte, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal Z1 As Double, ByVal Z2 As Double)
        On Error Resume Next
        If XX = 1 Then

            ' A zero is never written, so the cell keeps whatever it held.
            If Z1 <> 0 Then DG1.Item(Y1, X1).Value = Z1
            If Z1 < 0 Then DG1.Rows(X1).Cells(Y1).Style.ForeColor = Color.Purple
        ElseIf XX = 3 Then

            ' For example, Z1=5 and Z2=0 gives "5 " plus Type1's text. Two nonzero values go on
            ' two lines, and two zeros write nothing.
            If Z1 <> 0 And Z2 = 0 Then
                DG3.Item(Y1, X1).Value = Z1 & " " & Type1.Text
            ElseIf Z1 = 0 And Z2 <> 0 Then
                DG3.Item(Y1, X1).Value = Z2 & " " & Type2.Text
            ElseIf Z2 <> 0 And Z1 <> 0 Then
                DG3.Item(Y1, X1).Value = Z1 & " " & Type1.Text & vbCrLf & Z2 & " " & Type2.Text
            End If

            If Z1 < 0 Or Z2 < 0 Then DG3.Rows(X1).Cells(Y1).Style.ForeColor = Color.Red
        End If
    End Sub

End Class
