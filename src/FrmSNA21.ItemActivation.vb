' Handles in-place editing of the item grid DG1 and fills its rows from stock records picked in a
' dialog. Activation_Item records the current cell in LastRow and LastCol, places a combo box or
' text box over it and sets bDoNotEdit. PSetCellValue later writes that editor's value back into
' the cell, applies quantity and minimum-price checks, hides the editor and clears bDoNotEdit.
' Activation_FrmAL6 opens FrmALA6 and copies the chosen Stock_A records into consecutive DG1 rows,
' inserting rows as needed. Changed rows are recalculated by Sum_Qty, and lookups go through the
' shared DS DataSet, which is cleared after each use.
Imports System.Data.OleDb
Imports BASIC_SYSTEM.ModGenral
Imports BASIC_SYSTEM.My.Resources
Imports SALES.ModCashSn
Imports System.Data.SqlClient
Imports BASIC_SYSTEM.MdlConnection
Imports BASIC_SYSTEM.Module1
Imports SALES.Module6
Imports SALES.Module8
Imports BASIC_SYSTEM.Module4
Imports SALES.Module9

Partial Public Class FrmSNA21
    Inherits System.Windows.Forms.Form

    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        Dim bOk As Boolean, bLow1 As Boolean, bLow2 As Boolean
        With DG1
            ' Text1 commits typed values. Numeric columns of the current layout are 8 and 10 to 14
            ' with Users_Check(11) on, and 7 to 14 with it off. They are stored as
            ' Val(Text1.Text), so "12ab" becomes 12 and text with no leading number becomes 0.
            If Text1.Visible = True Then
                If (Col = 8 Or (Col >= 10 And Col <= 14)) And Users_Check(11) = True Then
                    ' With Users_EmpChk(94) on and Users_CheckL(0) off, a quantity above the
                    ' balance in column 17 is refused. After the warning, Text1 is reset to the
                    ' cell's current value, which is then written back unchanged. Example: column
                    ' 17 holds 5 and the user types 8, so the cell keeps its old value.
                    If Users_EmpChk(94) = True And Col = 8 And Users_CheckL(0) = False Then
                        If Val(Text1.Text) > .Item(17, Row).Value Then
                            MsgBox("الكمية المطلوبة أكثر من الكمية المتوفرة في المستودع", vbExclamation, STitle)
                            Text1.Text = .Item(Col, Row).Value
                        End If
                    End If
                    .Item(Col, Row).Value = Val(Text1.Text)
                    ' Sum_Qty recalculates the row after the new value is stored. It runs again
                    ' whenever the price below is raised.
                    Sum_Qty(Col, Row)
                    ' The minimum-price check runs only for columns 10, 12 and 13, with
                    ' Users_Check(18) on and Users_CheckL(0) off. Apostrophes in the code are
                    ' doubled for the SQL literal, and SSP(1) is appended to the filter.
                    If Users_Check(18) = True And (Col = 10 Or Col = 12 Or Col = 13) And Users_CheckL(0) = False Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Row).Value), "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        bOk = False : bOk = DS.Tables("Stock_A").Rows.Count > 0
                        If bOk Then
                            ' The row's type in column 9 is matched against Type1 and Type2, and
                            ' the matching floor, Sale01 or Sale11, is compared with the unit
                            ' price in column 12. Type1 is tried first. Example: Type1 matches,
                            ' Sale01 is 10 and column 12 is 8, so column 12 becomes 10.
                            bLow1 = False : bLow1 = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = .Item(9, Row).Value And Val(DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString) > Val(.Item(12, Row).Value)
                            bLow2 = False : bLow2 = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = .Item(9, Row).Value And Val(DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString) > Val(.Item(12, Row).Value)
                            If bLow1 Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", vbExclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString
                                Sum_Qty(Col, Row)
                            ElseIf bLow2 Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", vbExclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString
                                Sum_Qty(Col, Row)
                            End If
                        End If
                        ' Clears the whole DS DataSet, not only the Stock_A table.
                        DS.Clear()
                    End If
                ElseIf (Col >= 7 And Col <= 14) And Users_Check(11) = False Then
                    ' Applies the same quantity rule, but in this layout the quantity is entered
                    ' in column 7.
                    If Users_EmpChk(94) = True And Col = 7 And Users_CheckL(0) = False Then
                        If Val(Text1.Text) > .Item(17, Row).Value Then
                            MsgBox("الكمية المطلوبة أكثر من الكمية المتوفرة في المستودع", vbExclamation, STitle)
                            Text1.Text = .Item(Col, Row).Value
                        End If
                    End If
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                    If Users_Check(18) = True And (Col = 10 Or Col = 12 Or Col = 13) And Users_CheckL(0) = False Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Row).Value), "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        bOk = False : bOk = DS.Tables("Stock_A").Rows.Count > 0
                        If bOk Then
                            ' Here the floor is chosen by the item's DefType, not by the row's
                            ' type: True compares with Sale01, and anything else with Sale11. The
                            ' DefType string is compared with a Boolean through Visual Basic's
                            ' implicit conversion.
                            bLow1 = False : bLow1 = DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True And Val(DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString) > Val(.Item(12, Row).Value)
                            bLow2 = False : bLow2 = DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = False And Val(DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString) > Val(.Item(12, Row).Value)
                            If bLow1 Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", vbExclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString
                                Sum_Qty(Col, Row)
                            ElseIf bLow2 Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", vbExclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString
                                Sum_Qty(Col, Row)
                            End If
                        End If
                        DS.Clear()
                    End If
                Else
                    ' Columns outside the numeric sets pass their raw text to Check_Wafa.
                    Check_Wafa(Text1.Text, Col, Row)
                End If
                Text1.Visible = False
            ElseIf ACombo1.Visible = True Then
                ' The combo editor's text always goes through Check_Wafa, whatever the column.
                Check_Wafa(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
        End With
        ' Clearing bDoNotEdit ends the edit that Activation_Item began, whichever editor was open.
        bDoNotEdit = False
    End Sub

    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        ' bDoNotEdit stays True until PSetCellValue commits the edit. LastRow and LastCol record
        ' which cell the editor belongs to.
        bDoNotEdit = True
        LastRow = DG1.CurrentCell.RowIndex : LastCol = DG1.CurrentCell.ColumnIndex
        ' A = 1 opens the combo box and A = 2 opens the text box. Any other value only sets the
        ' flag and the last cell.
        If A = 1 Then
            With DG1.CurrentCell : Dim r1 As Rectangle = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' Combo text limits are 50 for columns 0 and 1. With Users_Check(11) on, they are
                ' 30 for column 5, 50 for columns 6 and 7, and 10 for column 9; with it off, 50
                ' for columns 5 and 6. Any other column keeps the MaxLength left from the combo's
                ' previous use.
                If LastCol = 0 Or LastCol = 1 Then
                    ACombo1.MaxLength = 50
                ElseIf LastCol = 5 And Users_Check(11) = True Then
                    ACombo1.MaxLength = 30
                ElseIf (LastCol = 6 Or LastCol = 7) And Users_Check(11) = True Then
                    ACombo1.MaxLength = 50
                ElseIf (LastCol = 5 Or LastCol = 6) And Users_Check(11) = False Then
                    ACombo1.MaxLength = 50
                ElseIf LastCol = 9 And Users_Check(11) = True Then
                    ACombo1.MaxLength = 10
                End If
                ACombo1.Size = DG1.CurrentCell.Size
                ' The left position is mirrored about the grid's width. Example: grid width 800 at
                ' Left 10, and a cell 100 wide at r1.Left 600, gives 800 - 100 - 600 + 10 = 110.
                ACombo1.Left = DG1.Width - r1.Width - r1.Left + DG1.Left
                ACombo1.Top = r1.Top + DG1.Top
                ' The overlay copies the cell style's colours.
                ACombo1.BackColor = DG1.CurrentCell.Style.BackColor
                ACombo1.ForeColor = DG1.CurrentCell.Style.ForeColor
                ACombo1.Visible = True : ACombo1.Focus()
            End With
        ElseIf A = 2 Then
            With DG1.CurrentCell : Dim r1 As Rectangle = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' Text limits are 20 for column 2, 50 for columns 3 and 15, 30 for column 4, and
                ' 12 for all other columns.
                If LastCol = 2 Then
                    Text1.MaxLength = 20
                ElseIf LastCol = 3 Or LastCol = 15 Then
                    Text1.MaxLength = 50
                ElseIf LastCol = 4 Then
                    Text1.MaxLength = 30
                Else
                    Text1.MaxLength = 12
                End If
                Text1.Size = DG1.CurrentCell.Size
                Text1.Left = DG1.Width - r1.Width - r1.Left + DG1.Left
                Text1.Top = r1.Top + DG1.Top
                Text1.BackColor = DG1.CurrentCell.Style.BackColor
                Text1.ForeColor = DG1.CurrentCell.Style.ForeColor
                Text1.Visible = True : Text1.Focus()
            End With
        End If
    End Sub

    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        ' Does nothing unless Users_CheckL(11) is on.
        If Users_CheckL(11) = False Then Exit Sub
        Dim FrmAL6 As New FrmALA6
        ' tCode, tName and tGroup are set before the modal dialog opens. i gets the DialogResult
        ' as a number, where 6 is Yes and 1 is OK.
        tCode = ttCode : tName = ttName : tGroup = ttGroup : i = FrmAL6.ShowDialog(Me) : Dim ii As Integer
        ' Yes fills rows from every Stock_A record marked SSelect = 'X', sorted by Code, starting
        ' at the current row. The Row argument is replaced by the current row index.
        If i = 6 Then
            Row = DG1.CurrentRow.Index
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
            For ii = 1 To DS.Tables("Stock_A").Rows.Count
                With DG1
                    ' An empty stock column gets Users_Stock, and an existing value is kept.
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(ii - 1).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(ii - 1).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(ii - 1).Item("NameA").ToString
                    If Users_Check(11) = True Then
                        ' DefType picks the first or the second type and serial pair for columns 9
                        ' and 4.
                        If DS.Tables("Stock_A").Rows(ii - 1).Item("DefType").ToString = True Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(ii - 1).Item("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(ii - 1).Item("Serial1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(ii - 1).Item("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(ii - 1).Item("Serial2").ToString
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(ii - 1).Item("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(ii - 1).Item("Color").ToString
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(ii - 1).Item("NH").ToString
                        ' A nonzero Users_ACC_T_VAT overrides the item's own VAT.
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(ii - 1).Item("VAT").ToString
                        End If
                        ' Price and balance are looked up after column 9 is set, because both read
                        ' the type from it.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay)
                    Else
                        If DS.Tables("Stock_A").Rows(ii - 1).Item("DefType").ToString = True Then
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(ii - 1).Item("Serial1").ToString
                        Else
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(ii - 1).Item("Serial2").ToString
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(ii - 1).Item("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(ii - 1).Item("Color").ToString
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(ii - 1).Item("NumType").ToString
                        ' Column 9 is column 7 multiplied by column 8 (NumType), rounded to
                        ' Users_Digits places. Example: 3 in column 7 and NumType 12 give 36.
                        ' Column 7 keeps whatever the row already held, so an empty row gives 0.
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(ii - 1).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(ii - 1).Item("VAT").ToString
                        End If
                        ' In this layout, the price lookup always uses Type1, whatever DefType
                        ' says.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, DS.Tables("Stock_A").Rows(ii - 1).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay)
                    End If
                    .Item(16, Row).Value = DS.Tables("Stock_A").Rows(ii - 1).Item("NameE").ToString
                    ' Read_KG gets the DataTable row index and the type in column 9.
                    .Item(18, Row).Value = Read_KG(DS, ii - 1, .Item(9, Row).Value)
                    Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)
                    ' Between items, a blank row is inserted below and made current in the same
                    ' column, so the next item fills it. No row is inserted after the last item.
                    ' Example: three items starting at row 4 fill rows 4, 5 and 6.
                    If ii < DS.Tables("Stock_A").Rows.Count Then Row = Row + 1 : .Rows.Insert(Row, New Object() {}) : .CurrentCell = .Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                    ' DoEvents lets the form repaint and handle input between items.
                    Application.DoEvents()
                End With
            Next
            DS.Clear()
        ElseIf i = 1 Then
            ' OK copies each row selected in the dialog's grid, looking up Stock_A by the Number
            ' in that row's column 0. i is reset and then counts the selections processed.
            i = 0 : Row = DG1.CurrentRow.Index
            For Each r As DataGridViewRow In FrmAL6.DG.SelectedRows
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & Val(FrmAL6.DG.Item(0, r.Index).Value), "Stock_A", DS) : i += 1
                ' A selection with no matching record writes nothing, but it still increases i.
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    With DG1
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Users_Check(11) = True Then
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            Else
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            End If
                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                            If Users_ACC_T_VAT <> 0 Then
                                .Item(11, Row).Value = Users_ACC_T_VAT
                            Else
                                .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                            End If
                            .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay)
                        Else
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            Else
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            End If
                            .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                            .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                            .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                            If Users_ACC_T_VAT <> 0 Then
                                .Item(11, Row).Value = Users_ACC_T_VAT
                            Else
                                .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                            End If
                            .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay)
                        End If
                        .Item(16, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        .Item(18, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                        Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)
                        ' A row is inserted only while i is below the number of selected rows.
                        If i < FrmAL6.DG.SelectedRows.Count Then Row = Row + 1 : .Rows.Insert(Row, New Object() {}) : .CurrentCell = .Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                        Application.DoEvents()
                    End With
                End If
                DS.Clear()
            Next
        End If
        ' Runs for every dialog result, including Cancel. The OK path reads FrmAL6.DG after the
        ' dialog has closed, so disposal has to come after it.
        FrmAL6.Dispose()
    End Sub
End Class
