' Drives in-place editing of the three item grids. Activation_Item lays a text box, combo box or
' date picker over the current cell of DG1, DG2 or DG3. PSetCellValue later takes the visible
' editor, stores or forwards its value, and hides it. Activation_Item records the cell in LastRow
' and LastCol and sets bDoNotEdit to True; PSetCellValue sets bDoNotEdit back to False. Index
' selects the grid and its own set of editors, and both methods run under On Error Resume Next.
Imports ADODB
Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Commits the open editor for grid Index into cell (Col, Row). Only the first visible editor
    ''' is handled, checked in the order text box, date picker, combo box. If more than one is
    ''' shown, the others stay visible and are not read.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Index As Integer, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If (Index = 1) Then
            With DG1
                If (Text1.Visible) Then
                    ' Which columns take a number depends on Users_Check(11): columns 8, 10 and 11
                    ' when it is on, and every column from 7 to 11 when it is off. Val reads the
                    ' leading number of the text, so "12.5 kg" stores 12.5 and an empty or
                    ' non-numeric entry stores 0. Sum_Qty then runs for the same cell.
                    If (Col = 8 Or Col = 10 Or Col = 11) And (Users_Check(11)) Then
                        .Item(Col, Row).Value = Val(Text1.Text)
                        Sum_Qty(Index, Col, Row)
                    ElseIf (Col >= 7 And Col <= 11) And (Not (Users_Check(11))) Then
                        .Item(Col, Row).Value = Val(Text1.Text)
                        Sum_Qty(Index, Col, Row)
                    Else
                        ' For any other column, the raw text is passed to Check_Wafa instead of
                        ' being written to the cell here.
                        Check_Wafa(Index, Text1.Text, Col, Row)
                    End If
                    ' Hiding the editor means that a later call no longer finds this text box
                    ' visible.
                    Text1.Visible = False
                ElseIf (TDate1.Visible) Then
                    ' Dates are written in the same dd/MM/yyyy form that Ref uses when loading a
                    ' grid.
                    .Item(Col, Row).Value = Format$(TDate1.Value, "dd/MM/yyyy")
                    TDate1.Visible = False
                ElseIf (ACombo1.Visible) Then
                    ' Combo entries always go through Check_Wafa, never straight into the cell;
                    ' here the grid number is passed as a literal 1.
                    Check_Wafa(1, ACombo1.Text, Col, Row)
                    ACombo1.Visible = False
                End If
                ' This is cleared even when no editor was visible, which ends the edit state that
                ' Activation_Item set.
                bDoNotEdit = False
            End With

        ElseIf (Index = 2) Then
            ' The DG2 and DG3 branches repeat the DG1 logic with Text2, TDate2 and ACombo2, and
            ' with Text3, TDate3 and ACombo3.
            With DG2
                If (Text2.Visible) Then
                    If (Col = 8 Or Col = 10 Or Col = 11) And (Users_Check(11)) Then
                        .Item(Col, Row).Value = Val(Text2.Text)
                        Sum_Qty(Index, Col, Row)
                    ElseIf (Col >= 7 And Col <= 11) And (Not (Users_Check(11))) Then
                        .Item(Col, Row).Value = Val(Text2.Text)
                        Sum_Qty(Index, Col, Row)
                    Else
                        Check_Wafa(Index, Text2.Text, Col, Row)
                    End If
                    Text2.Visible = False
                ElseIf (TDate2.Visible) Then
                    .Item(Col, Row).Value = Format$(TDate2.Value, "dd/MM/yyyy")
                    TDate2.Visible = False
                ElseIf (ACombo2.Visible) Then
                    Check_Wafa(2, ACombo2.Text, Col, Row)
                    ACombo2.Visible = False
                End If
                bDoNotEdit = False
            End With

        ElseIf (Index = 3) Then
            With DG3
                If (Text3.Visible) Then
                    If (Col = 8 Or Col = 10 Or Col = 11) And (Users_Check(11)) Then
                        .Item(Col, Row).Value = Val(Text3.Text)
                        Sum_Qty(Index, Col, Row)
                    ElseIf (Col >= 7 And Col <= 11) And (Not (Users_Check(11))) Then
                        .Item(Col, Row).Value = Val(Text3.Text)
                        Sum_Qty(Index, Col, Row)
                    Else
                        Check_Wafa(Index, Text3.Text, Col, Row)
                    End If
                    Text3.Visible = False
                ElseIf (TDate3.Visible) Then
                    .Item(Col, Row).Value = Format$(TDate3.Value, "dd/MM/yyyy")
                    TDate3.Visible = False
                ElseIf (ACombo3.Visible) Then
                    Check_Wafa(3, ACombo3.Text, Col, Row)
                    ACombo3.Visible = False
                End If
                bDoNotEdit = False
            End With
        End If

    End Sub
    ''' <summary>
    ''' Opens an editor over the current cell of grid Index: A = 1 uses the combo box, A = 2 the
    ''' text box and A = 3 the date picker. Any other A only records the cell and sets bDoNotEdit.
    ''' </summary>
    Private Sub Activation_Item(ByVal Index As Integer, ByVal A As Byte)
        On Error Resume Next
        bDoNotEdit = True
        If (Index = 1) Then
            ' The cell is saved in LastRow and LastCol so it stays known after focus moves to the
            ' editor; the MaxLength choices below read LastCol.
            LastRow = DG1.CurrentCell.RowIndex
            LastCol = DG1.CurrentCell.ColumnIndex
            If (A = 1) Then
                With DG1.CurrentCell
                    Dim oRect As Rectangle
                    ' GetCellDisplayRectangle gives the visible part of the cell relative to the
                    ' grid, so adding the grid's Left and Top gives the position in the grid's
                    ' parent. For example, a cell at (40, 20) in a grid at Left 10, Top 100 puts
                    ' the editor at (50, 120).
                    oRect = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                    ' Combo length limits depend on the column and on Users_Check(11). A column
                    ' that matches none of these cases keeps whatever MaxLength the combo had from
                    ' its last use.
                    If (LastCol = 0 Or LastCol = 1) Then
                        ACombo1.MaxLength = 50
                    ElseIf (LastCol = 5 And Users_Check(11)) Then
                        ACombo1.MaxLength = 30
                    ElseIf (LastCol = 6 Or LastCol = 7) And (Users_Check(11)) Then
                        ACombo1.MaxLength = 50
                    ElseIf (LastCol = 5 Or LastCol = 6) And Not (Users_Check(11)) Then
                        ACombo1.MaxLength = 50
                    ElseIf (LastCol = 9 And Users_Check(11)) Then
                        ACombo1.MaxLength = 10
                    End If
                    ' The editor takes the cell's full size, even when only part of the cell is on
                    ' screen, and copies the colors of the cell's style.
                    ACombo1.Size = DG1.CurrentCell.Size
                    ACombo1.Left = oRect.Left + DG1.Left
                    ACombo1.Top = oRect.Top + DG1.Top
                    ACombo1.BackColor = DG1.CurrentCell.Style.BackColor
                    ACombo1.ForeColor = DG1.CurrentCell.Style.ForeColor
                    ACombo1.Visible = True
                    ACombo1.Focus()
                End With
            ElseIf (A = 2) Then
                With DG1.CurrentCell
                    Dim oRect As Rectangle
                    oRect = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                    ' Text box limits are 20 for column 2, 50 for columns 3 and 12, 30 for column
                    ' 4, and 12 for every other column, which includes the columns that
                    ' PSetCellValue converts with Val.
                    If (LastCol = 2) Then
                        Text1.MaxLength = 20
                    ElseIf (LastCol = 3 Or LastCol = 12) Then
                        Text1.MaxLength = 50
                    ElseIf (LastCol = 4) Then
                        Text1.MaxLength = 30
                    Else
                        Text1.MaxLength = 12
                    End If
                    Text1.Size = DG1.CurrentCell.Size
                    Text1.Left = oRect.Left + DG1.Left
                    Text1.Top = oRect.Top + DG1.Top
                    Text1.BackColor = DG1.CurrentCell.Style.BackColor
                    Text1.ForeColor = DG1.CurrentCell.Style.ForeColor
                    Text1.Visible = True
                    Text1.Focus()
                End With
            ElseIf (A = 3) Then
                ' The date picker gets no length limit; PSetCellValue formats its value when the
                ' edit is committed.
                With DG1.CurrentCell
                    Dim oRect As Rectangle
                    oRect = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                    TDate1.Size = DG1.CurrentCell.Size
                    TDate1.Left = oRect.Left + DG1.Left
                    TDate1.Top = oRect.Top + DG1.Top
                    TDate1.BackColor = DG1.CurrentCell.Style.BackColor
                    TDate1.ForeColor = DG1.CurrentCell.Style.ForeColor
                    TDate1.Visible = True
                    TDate1.Focus()
                End With

            End If
        ElseIf (Index = 2) Then
            ' These are the same steps for DG2 and its editors.
            LastRow = DG2.CurrentCell.RowIndex
            LastCol = DG2.CurrentCell.ColumnIndex
            If (A = 1) Then
                With DG2.CurrentCell
                    Dim oRect As Rectangle
                    oRect = DG2.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                    If (LastCol = 0 Or LastCol = 1) Then
                        ACombo2.MaxLength = 50
                    ElseIf (LastCol = 5 And Users_Check(11)) Then
                        ACombo2.MaxLength = 30
                    ElseIf (LastCol = 6 Or LastCol = 7) And (Users_Check(11)) Then
                        ACombo2.MaxLength = 50
                    ElseIf (LastCol = 5 Or LastCol = 6) And Not (Users_Check(11)) Then
                        ACombo2.MaxLength = 50
                    ElseIf (LastCol = 9 And Users_Check(11)) Then
                        ACombo2.MaxLength = 10
                    End If
                    ACombo2.Size = DG2.CurrentCell.Size
                    ACombo2.Left = oRect.Left + DG2.Left
                    ACombo2.Top = oRect.Top + DG2.Top
                    ACombo2.BackColor = DG2.CurrentCell.Style.BackColor
                    ACombo2.ForeColor = DG2.CurrentCell.Style.ForeColor
                    ACombo2.Visible = True
                    ACombo2.Focus()
                End With
            ElseIf (A = 2) Then
                With DG2.CurrentCell
                    Dim oRect As Rectangle
                    oRect = DG2.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                    If (LastCol = 2) Then
                        Text2.MaxLength = 20
                    ElseIf (LastCol = 3 Or LastCol = 12) Then
                        Text2.MaxLength = 50
                    ElseIf (LastCol = 4) Then
                        Text2.MaxLength = 30
                    Else
                        Text2.MaxLength = 12
                    End If
                    Text2.Size = DG2.CurrentCell.Size
                    Text2.Left = oRect.Left + DG2.Left
                    Text2.Top = oRect.Top + DG2.Top
                    Text2.BackColor = DG2.CurrentCell.Style.BackColor
                    Text2.ForeColor = DG2.CurrentCell.Style.ForeColor
                    Text2.Visible = True
                    Text2.Focus()
                End With
            ElseIf (A = 3) Then
                With DG2.CurrentCell
                    Dim oRect As Rectangle
                    oRect = DG2.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)

                    TDate2.Size = DG2.CurrentCell.Size
                    TDate2.Left = oRect.Left + DG2.Left
                    TDate2.Top = oRect.Top + DG2.Top
                    TDate2.BackColor = DG2.CurrentCell.Style.BackColor
                    TDate2.ForeColor = DG2.CurrentCell.Style.ForeColor
                    TDate2.Visible = True
                    TDate2.Focus()
                End With
            End If
        ElseIf (Index = 3) Then
            ' These are the same steps for DG3 and its editors.
            LastRow = DG3.CurrentCell.RowIndex
            LastCol = DG3.CurrentCell.ColumnIndex
            If (A = 1) Then
                With DG3.CurrentCell
                    Dim oRect As Rectangle
                    oRect = DG3.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                    If (LastCol = 0 Or LastCol = 1) Then
                        ACombo3.MaxLength = 50
                    ElseIf (LastCol = 5 And Users_Check(11)) Then
                        ACombo3.MaxLength = 30
                    ElseIf (LastCol = 6 Or LastCol = 7) And (Users_Check(11)) Then
                        ACombo3.MaxLength = 50
                    ElseIf (LastCol = 5 Or LastCol = 6) And Not (Users_Check(11)) Then
                        ACombo3.MaxLength = 50
                    ElseIf (LastCol = 9 And Users_Check(11)) Then
                        ACombo3.MaxLength = 10
                    End If
                    ACombo3.Size = DG3.CurrentCell.Size
                    ACombo3.Left = oRect.Left + DG3.Left
                    ACombo3.Top = oRect.Top + DG3.Top
                    ACombo3.BackColor = DG3.CurrentCell.Style.BackColor
                    ACombo3.ForeColor = DG3.CurrentCell.Style.ForeColor
                    ACombo3.Visible = True
                    ACombo3.Focus()
                End With
            ElseIf (A = 2) Then
                With DG3.CurrentCell
                    Dim oRect As Rectangle
                    oRect = DG3.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                    If (LastCol = 2) Then
                        Text3.MaxLength = 20
                    ElseIf (LastCol = 3 Or LastCol = 12) Then
                        Text3.MaxLength = 50
                    ElseIf (LastCol = 4) Then
                        Text3.MaxLength = 30
                    Else
                        Text3.MaxLength = 12
                    End If
                    Text3.Size = DG3.CurrentCell.Size
                    Text3.Left = oRect.Left + DG3.Left
                    Text3.Top = oRect.Top + DG3.Top
                    Text3.BackColor = DG3.CurrentCell.Style.BackColor
                    Text3.ForeColor = DG3.CurrentCell.Style.ForeColor
                    Text3.Visible = True
                    Text3.Focus()
                End With
            ElseIf (A = 3) Then
                With DG3.CurrentCell
                    Dim oRect As Rectangle
                    oRect = DG3.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)

                    TDate3.Size = DG3.CurrentCell.Size
                    TDate3.Left = oRect.Left + DG3.Left
                    TDate3.Top = oRect.Top + DG3.Top
                    TDate3.BackColor = DG3.CurrentCell.Style.BackColor
                    TDate3.ForeColor = DG3.CurrentCell.Style.ForeColor
                    TDate3.Visible = True
                    TDate3.Focus()
                End With
            End If
        End If

    End Sub
End Class
