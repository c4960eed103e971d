' Handles in-place cell editing for the three item grids. Activation_Item places a combo box, text
' box or date picker over the current cell of DG1, DG2 or DG3, and PSetCellValue later writes that
' editor's value back and hides it. Index 1 to 3 picks the grid and the editor set with the same
' number (ACombo, Text, TDate). Activation_Item sets bDoNotEdit to True and records LastRow and
' LastCol, and PSetCellValue sets bDoNotEdit back to False, so an editor must have been shown
' before a commit has anything to write. Numeric text goes through Val and then Sum_Qty, while
' other text and combo choices go to Check_Wafa.
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class FrmSNA3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only one editor is committed per call, tested in the order text, date, combo by visibility.
    ''' If none is visible, the cell is untouched and only bDoNotEdit is cleared.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Index As Integer, ByVal Col As Integer, ByVal Row As Integer)
        ' Errors in any step are skipped, so a failing commit still hides the editor and clears
        ' bDoNotEdit.
        On Error Resume Next

        If Index = 1 Then
            With DG1
                If Text1.Visible Then
                    ' With Users_Check(11) true, columns 8, 10 and 11 take numbers; in Ref's
                    ' layout these hold Qty, UPrice and Total. Val reads the leading number, so
                    ' "12.5kg" stores 12.5 and empty text stores 0.
                    If (Col = 8 Or Col = 10 Or Col = 11) And (Users_Check(11) = True) Then
                        .Item(Col, Row).Value = Val(Text1.Text)
                        Call Sum_Qty(Index, Col, Row)

                    Else
                        ' With Users_Check(11) false, every column from 7 to 11 is stored as a
                        ' number through Val, including column 7, which Ref fills with Serial in
                        ' that layout.
                        If (Col >= 7 And Col <= 11) And (Users_Check(11) = False) Then
                            .Item(Col, Row).Value = Val(Text1.Text)
                            Call Sum_Qty(Index, Col, Row)

                        Else
                            ' All remaining text columns pass the raw text, not a converted value,
                            ' to Check_Wafa together with the grid number and cell position; this
                            ' branch does not write the cell itself.
                            Call Check_Wafa(Index, Text1.Text, Col, Row)
                        End If
                    End If
                    ' Hiding the editor keeps the next call from committing it again, since each
                    ' branch is chosen by visibility.
                    Text1.Visible = False

                ElseIf TDate1.Visible Then
                    ' The picker value is stored as year/month/day text, the same format Ref
                    ' writes into columns 13 and 14.
                    .Item(Col, Row).Value = Format(TDate1.Value, "yyyy/MM/dd")
                    TDate1.Visible = False
                ElseIf ACombo1.Visible Then
                    ' Combo text is handed to Check_Wafa rather than written into the cell
                    ' directly.
                    Call Check_Wafa(1, ACombo1.Text, Col, Row)
                    ACombo1.Visible = False

                End If
                ' Cleared whatever the outcome for this grid, pairing with the True set in
                ' Activation_Item.
                bDoNotEdit = False
            End With
        ElseIf Index = 2 Then
            ' Same commit rules as the first grid, using DG2 with Text2, TDate2 and ACombo2.
            With DG2
                If Text2.Visible Then
                    If (Col = 8 Or Col = 10 Or Col = 11) And (Users_Check(11) = True) Then
                        .Item(Col, Row).Value = Val(Text2.Text)
                        Call Sum_Qty(Index, Col, Row)

                    Else
                        If (Col >= 7 And Col <= 11) And (Users_Check(11) = False) Then
                            .Item(Col, Row).Value = Val(Text2.Text)
                            Call Sum_Qty(Index, Col, Row)

                        Else
                            Call Check_Wafa(Index, Text2.Text, Col, Row)

                        End If

                    End If

                    Text2.Visible = False
                ElseIf TDate2.Visible Then
                    .Item(Col, Row).Value = Format(TDate2.Value, "yyyy/MM/dd")
                    TDate2.Visible = False
                ElseIf ACombo2.Visible Then
                    Call Check_Wafa(2, ACombo2.Text, Col, Row)
                    ACombo2.Visible = False
                End If
                bDoNotEdit = False
            End With

        ElseIf Index = 3 Then
            ' Same commit rules for DG3 with Text3, TDate3 and ACombo3.
            With DG3
                If Text3.Visible Then
                    If (Col = 8 Or Col = 10 Or Col = 11) And (Users_Check(11) = True) Then
                        .Item(Col, Row).Value = Val(Text3.Text)
                        Call Sum_Qty(Index, Col, Row)

                    Else
                        If (Col >= 7 And Col <= 11) And (Users_Check(11) = False) Then
                            .Item(Col, Row).Value = Val(Text3.Text)
                            Call Sum_Qty(Index, Col, Row)

                        Else
                            Call Check_Wafa(Index, Text3.Text, Col, Row)

                        End If

                    End If
                    Text3.Visible = False
                ElseIf TDate3.Visible Then
                    .Item(Col, Row).Value = Format(TDate3.Value, "yyyy/MM/dd")
                    TDate3.Visible = False
                ElseIf ACombo3.Visible Then
                    Call Check_Wafa(3, ACombo3.Text, Col, Row)
                    ACombo3.Visible = False
                End If
                bDoNotEdit = False
            End With
        End If
    End Sub
    ''' <summary>
    ''' A selects the editor: 1 is the combo, 2 the text box and 3 the date picker. Any other value
    ''' shows nothing, yet bDoNotEdit is still set and LastRow and LastCol are still updated.
    ''' </summary>
    Private Sub Activation_Item(ByVal Index As Integer, ByVal A As Byte)
        On Error Resume Next

        'Get the bounding rectangle of the cell.
        Dim rect As Rectangle
        ' Set before any editor appears and cleared again in PSetCellValue.
        bDoNotEdit = True
        If Index = 1 Then
            ' The current cell position is saved in LastRow and LastCol, and the MaxLength choices
            ' below test LastCol.
            LastRow = DG1.CurrentCell.RowIndex
            LastCol = DG1.CurrentCell.ColumnIndex
            If A = 1 Then 'Combo
                With DG1.CurrentCell
                    ' GetCellDisplayRectangle with True returns only the visible part of the cell,
                    ' in the grid's own coordinates.
                    rect = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                End With
                ' Combo MaxLength depends on column and Users_Check(11). Columns 0 and 1 allow 50.
                ' With the flag true, column 5 allows 30, columns 6 and 7 allow 50 and column 9
                ' allows 10. With it false, columns 5 and 6 allow 50. Any other column keeps the
                ' MaxLength left by the previous activation.
                If (LastCol = 0) Or (LastCol = 1) Then
                    ACombo1.MaxLength = 50
                ElseIf (LastCol = 5 And Users_Check(11) = True) Then
                    ACombo1.MaxLength = 30
                ElseIf ((LastCol = 6 Or LastCol = 7) And Users_Check(11) = True) Then
                    ACombo1.MaxLength = 50
                ElseIf ((LastCol = 5 Or LastCol = 6) And Users_Check(11) = False) Then
                    ACombo1.MaxLength = 50
                ElseIf (LastCol = 9) And (Users_Check(11) = True) Then
                    ACombo1.MaxLength = 10
                End If
                ' The editor takes the full cell size, while its position comes from the clipped
                ' rectangle. Adding the grid's Left and Top turns grid coordinates into those of
                ' the grid's container, so the editor has to share that container.
                ACombo1.Size = DG1.CurrentCell.Size
                ACombo1.Left = rect.Left + DG1.Left
                ACombo1.Top = rect.Top + DG1.Top
                ACombo1.BackColor = DG1.CurrentCell.Style.BackColor
                ACombo1.ForeColor = DG1.CurrentCell.Style.ForeColor
                ' Showing and focusing the editor makes it receive the next keystrokes.
                ACombo1.Visible = True
                ACombo1.Focus()
            ElseIf A = 2 Then 'Text
                With DG1.CurrentCell
                    rect = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                End With
                ' Text MaxLength: column 2 allows 20, columns 3 and 12 allow 50, column 4 allows
                ' 30, and every other column allows 12, which includes the columns PSetCellValue
                ' reads through Val.
                If LastCol = 2 Then : Text1.MaxLength = 20
                ElseIf (LastCol = 3 Or LastCol = 12) Then : Text1.MaxLength = 50
                ElseIf LastCol = 4 Then : Text1.MaxLength = 30
                Else : Text1.MaxLength = 12
                End If
                Text1.Size = DG1.CurrentCell.Size
                Text1.Left = rect.Left + DG1.Left
                Text1.Top = rect.Top + DG1.Top
                Text1.BackColor = DG1.CurrentCell.Style.BackColor
                Text1.ForeColor = DG1.CurrentCell.Style.ForeColor
                Text1.Visible = True
                Text1.Focus()
            ElseIf A = 3 Then
                With DG1.CurrentCell
                    rect = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                End With
                ' The date picker gets no length limit, only size, position and colors.
                TDate1.Size = DG1.CurrentCell.Size
                TDate1.Left = rect.Left + DG1.Left
                TDate1.Top = rect.Top + DG1.Top
                TDate1.BackColor = DG1.CurrentCell.Style.BackColor
                TDate1.ForeColor = DG1.CurrentCell.Style.ForeColor
                TDate1.Visible = True
                TDate1.Focus()
            End If
        ElseIf Index = 2 Then
            ' Same placement rules for DG2 and its editors.
            LastRow = DG2.CurrentCell.RowIndex
            LastCol = DG2.CurrentCell.ColumnIndex
            If A = 1 Then 'Combo
                With DG2.CurrentCell
                    rect = DG2.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                End With
                If LastCol = 0 Or LastCol = 1 Then
                    ACombo2.MaxLength = 50
                ElseIf (LastCol = 5 And Users_Check(11) = True) Then
                    ACombo2.MaxLength = 30
                ElseIf ((LastCol = 6 Or LastCol = 7) And Users_Check(11) = True) Then
                    ACombo2.MaxLength = 50
                ElseIf ((LastCol = 5 Or LastCol = 6) And Users_Check(11) = False) Then
                    ACombo2.MaxLength = 50
                ElseIf (LastCol = 9) And (Users_Check(11) = True) Then
                    ACombo2.MaxLength = 10
                End If
                ACombo2.Size = DG2.CurrentCell.Size
                ACombo2.Left = rect.Left + DG2.Left
                ACombo2.Top = rect.Top + DG2.Top
                ACombo2.BackColor = DG2.CurrentCell.Style.BackColor
                ACombo2.ForeColor = DG2.CurrentCell.Style.ForeColor
                ACombo2.Visible = True
                ACombo2.Focus()
            ElseIf A = 2 Then 'Text
                With DG2.CurrentCell
                    rect = DG2.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                End With
                If LastCol = 2 Then : Text2.MaxLength = 20
                ElseIf (LastCol = 3 Or LastCol = 12) Then : Text2.MaxLength = 50
                ElseIf LastCol = 4 Then : Text2.MaxLength = 30
                Else : Text2.MaxLength = 12
                End If
                Text2.Size = DG2.CurrentCell.Size
                Text2.Left = rect.Left + DG2.Left
                Text2.Top = rect.Top + DG2.Top
                Text2.BackColor = DG2.CurrentCell.Style.BackColor
                Text2.ForeColor = DG2.CurrentCell.Style.ForeColor
                Text2.Visible = True
                Text2.Focus()
            ElseIf A = 3 Then
                With DG2.CurrentCell
                    rect = DG2.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                End With
                TDate2.Size = DG2.CurrentCell.Size
                TDate2.Left = rect.Left + DG2.Left
                TDate2.Top = rect.Top + DG2.Top
                TDate2.BackColor = DG2.CurrentCell.Style.BackColor
                TDate2.ForeColor = DG2.CurrentCell.Style.ForeColor
                TDate2.Visible = True
                TDate2.Focus()
            End If
        ElseIf Index = 3 Then
            LastRow = DG3.CurrentCell.RowIndex
            LastCol = DG3.CurrentCell.ColumnIndex
            If A = 1 Then 'Combo
                With DG3.CurrentCell
                    rect = DG3.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                End With
                If LastCol = 0 Or LastCol = 1 Then
                    ACombo3.MaxLength = 50
                ElseIf (LastCol = 5 And Users_Check(11) = True) Then
                    ACombo3.MaxLength = 30
                ElseIf ((LastCol = 6 Or LastCol = 7) And Users_Check(11) = True) Then
                    ACombo3.MaxLength = 50
                ElseIf ((LastCol = 5 Or LastCol = 6) And Users_Check(11) = False) Then
                    ACombo3.MaxLength = 50
                ElseIf (LastCol = 9) And (Users_Check(11) = True) Then
                    ACombo3.MaxLength = 10
                End If
                ACombo3.Size = DG3.CurrentCell.Size
                ' DG3 editors are mirrored horizontally: the left edge is the grid width minus the
                ' cell's right edge. With DG3.Width 600, rect.Left 100 and rect.Width 80, the
                ' editor starts 420 pixels from the grid's left side.
                ACombo3.Left = DG3.Width - rect.Width - rect.Left + DG3.Left
                ACombo3.Top = rect.Top + DG3.Top
                ACombo3.BackColor = DG3.CurrentCell.Style.BackColor
                ACombo3.ForeColor = DG3.CurrentCell.Style.ForeColor
                ACombo3.Visible = True
                ACombo3.Focus()
            ElseIf A = 2 Then 'Text
                With DG3.CurrentCell
                    rect = DG3.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                End With
                If LastCol = 2 Then : Text3.MaxLength = 20
                ElseIf (LastCol = 3 Or LastCol = 12) Then : Text3.MaxLength = 50
                ElseIf LastCol = 4 Then : Text3.MaxLength = 30
                Else : Text3.MaxLength = 12
                End If
                Text3.Size = DG3.CurrentCell.Size
                ' Mirrored like the combo above.
                Text3.Left = DG3.Width - rect.Width - rect.Left + DG3.Left
                Text3.Top = rect.Top + DG3.Top
                Text3.BackColor = DG3.CurrentCell.Style.BackColor
                Text3.ForeColor = DG3.CurrentCell.Style.ForeColor
                Text3.Visible = True
                Text3.Focus()
            ElseIf A = 3 Then
                With DG3.CurrentCell
                    rect = DG3.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                End With
                TDate3.Size = DG3.CurrentCell.Size
                ' Mirrored the same way as the other DG3 editors.
                TDate3.Left = DG3.Width - rect.Width - rect.Left + DG3.Left
                TDate3.Top = rect.Top + DG3.Top
                TDate3.BackColor = DG3.CurrentCell.Style.BackColor
                TDate3.ForeColor = DG3.CurrentCell.Style.ForeColor
                TDate3.Visible = True
                TDate3.Focus()
            End If
        End If
    End Sub
End Class
