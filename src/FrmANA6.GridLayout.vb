' Sizes and hides columns of the DG1, DG2 and DG4 grids and writes numbers into cells of DG1 or
' DG3, marking negative values with a coloured font. Both routines use On Error Resume Next, so a
' statement that fails, such as one indexing a column the grid lacks, is skipped and the following
' lines still run.
Imports VB = Microsoft.VisualBasic
Partial Public Class FrmANA6
    Inherits System.Windows.Forms.Form

    Private Sub DG_Size(Index As Integer) ' หาขนาดคอลัมน์
        On Error Resume Next
        If Index = 1 Then
            With DG1
                ' When NumType is 1, the even columns are hidden and the odd ones doubled, so the
                ' visible width stays the same: four columns at 160 equal eight at 80, which is
                ' 640.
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
                ' Column 0 takes whatever width the fixed columns leave.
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
    ''' XX picks the grid (1 or 3); Item takes the column Y1 first, then the row X1. A zero Z1
    ''' writes nothing, so the cell keeps its old value.
    ''' </summary>
    Private Sub Add_To_DG(XX As Byte, X1 As Integer, Y1 As Integer, Z1 As Double, Z2 As Double)
        On Error Resume Next
        If XX = 1 Then
            If Z1 <> 0 Then DG1.Item(Y1, X1).Value = Z1
            If Z1 < 0 Then
                DG1.Rows(X1).Cells(Y1).Style.ForeColor = Color.Purple
            End If
        ElseIf XX = 3 Then
            ' Each nonzero value gets its unit text; for example, Z1=2 and Z2=0 gives "2 " plus
            ' Type1.Text. If both are nonzero, they go on two lines, and if both are zero, the
            ' cell is left as it was.
            If Z1 <> 0 And Z2 = 0 Then
                DG3.Item(Y1, X1).Value = CStr(Z1) & " " & Type1.Text
            ElseIf Z1 = 0 And Z2 <> 0 Then
                DG3.Item(Y1, X1).Value = CStr(Z2) & " " & Type2.Text
            ElseIf Z2 <> 0 And Z1 <> 0 Then
                DG3.Item(Y1, X1).Value = CStr(Z1) & " " & Type1.Text & vbNewLine & CStr(Z2) & " " & Type2.Text
            End If
            If Z1 < 0 Or Z2 < 0 Then
                DG3.Rows(X1).Cells(Y1).Style.ForeColor = Color.Red
            End If
        End If
    End Sub

End Class
