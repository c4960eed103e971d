' Edits DG's cells through three overlay controls and writes their values back, with stock and
' price checks. Activation_Item records LastRow and LastCol, sets bDoNotEdit, and lays Text1,
' ACombo1 or TDate over the current cell. PSetCellValue later commits whichever of them is
' visible, hides it and clears bDoNotEdit, so the two are meant to run in that order. Text that
' needs a lookup goes to Check_Wafa. Check_Wafa may call Activation_FrmAL6, which lets the user
' pick items in FrmALA6 and fills one DG row per item. DS is shared scratch storage that each
' lookup fills and then clears.
Option Strict Off
Option Explicit On


Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System
Partial Public Class FrmSNA13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Commits the visible overlay editor into cell (Col, Row). The editors are tested in a fixed
    ''' order: Text1 first, then TDate, then ACombo1. Only the first visible one is written, and
    ''' only that one is hidden. Under On Error Resume Next a failing step is skipped and the rest
    ''' still runs, so bDoNotEdit is cleared even when a lookup fails.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If Text1.Visible = True Then
                ' Which columns are numeric depends on Users_Check(11). When it is set, the
                ' numeric columns are 8 and 10 to 14. When it is not, they are 7 to 14. Every
                ' other column, and column 9 in the first layout, is passed to Check_Wafa instead.
                If (Col = 8 Or (Col >= 10 And Col <= 14)) And Users_Check(11) Then
                    ' This is the stock check on the quantity column. Column 18 holds the balance
                    ' that Read_Balance filled in. If the typed amount exceeds it, the user is
                    ' warned and Text1 reverts to the cell's current value, so the old quantity is
                    ' written back below. Example: a balance of 5 and a typed 8 give a warning,
                    ' and the cell keeps its prior value.
                    If Users_EmpChk(94) And Col = 8 And Users_CheckL(0) = False Then
                        If Val(Text1.Text) > .Item(18, Row).Value Then
                            MsgBox("الكمية المطلوبة أكثر من الكمية المتوفرة في المستودع", MsgBoxStyle.Exclamation, STitle)
                            Text1.Text = .Item(Col, Row).Value
                        End If
                    End If
                    ' Val keeps only the leading number. For example, "12abc" is stored as 12, and
                    ' text with no leading digits is stored as 0.
                    .Item(Col, Row).Value = Val(Text1.Text)

                    ' Totals are recomputed before the price-floor check, so that when column 12
                    ' is raised, a second Sum_Qty can follow with the new price.
                    Sum_Qty(Col, Row)
                    ' This is the price-floor check, which runs only when column 10, 12 or 13
                    ' changed. The item is reloaded from Stock_A by the code in column 2. If
                    ' column 12 is below the allowed minimum, the user is warned, column 12 is set
                    ' to that minimum and totals are recomputed. Example: with Sale01 = 5 and
                    ' column 12 = 4, column 12 becomes 5.
                    If (Users_Check(18) And (Col = 10 Or Col = 12 Or Col = 13)) And Users_CheckL(0) = False Then
                        ' Appending "" turns a Nothing cell value into an empty string. Single
                        ' quotes are then doubled so the code can sit inside the SQL literal.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            ' In this layout column 9 holds the unit type. The floor is Sale01
                            ' when the type equals Type1 and Sale11 when it equals Type2. Any
                            ' other type skips the check.
                            If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = .Item(9, Row).Value And Val(DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString()) > Val(.Item(12, Row).Value) Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString()
                                Sum_Qty(Col, Row)
                            ElseIf DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = .Item(9, Row).Value And Val(DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString()) > Val(.Item(12, Row).Value) Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString()
                                Sum_Qty(Col, Row)
                            End If
                        End If
                        ' DS is cleared so the next lookup starts with empty tables.
                        DS.Clear()
                    End If
                ElseIf Col >= 7 And Col <= 14 And Users_Check(11) = False Then
                    ' This is the same stock check as above, but in this layout the quantity is in
                    ' column 7.
                    If Users_EmpChk(94) And Col = 7 And Users_CheckL(0) = False Then
                        If Val(Text1.Text) > .Item(18, Row).Value Then
                            MsgBox("الكمية المطلوبة أكثر من الكمية المتوفرة في المستودع", MsgBoxStyle.Exclamation, STitle)
                            Text1.Text = .Item(Col, Row).Value
                        End If
                    End If
                    .Item(Col, Row).Value = Val(Text1.Text)

                    Sum_Qty(Col, Row)
                    If (Users_Check(18) And (Col = 10 Or Col = 12 Or Col = 13)) And Users_CheckL(0) = False Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            ' This layout has no unit-type column, so the item's DefType chooses
                            ' the floor: Sale01 when it is true and Sale11 when it is false.
                            If CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString) And Val(DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString()) > Val(.Item(12, Row).Value) Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString()
                                Sum_Qty(Col, Row)
                            ElseIf Not CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString) And Val(DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString()) > Val(.Item(12, Row).Value) Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString()
                                Sum_Qty(Col, Row)
                            End If
                        End If
                        DS.Clear()
                    End If
                Else
                    ' These columns are resolved against the database, or stored as text, by
                    ' Check_Wafa.
                    Check_Wafa(Text1.Text, Col, Row)
                End If
                Text1.Visible = False
            ElseIf TDate.Visible = True Then
                ' The date is stored as text in yyyy/MM/dd form, not as a Date value.
                .Item(Col, Row).Value = VB.Format(TDate.Value, "yyyy/MM/dd")
                TDate.Visible = False
            ElseIf ACombo1.Visible = True Then
                Check_Wafa(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
            ' The flag is cleared after whichever write took place. Activation_Item sets it again
            ' the next time an editor opens.
            bDoNotEdit = False
        End With
    End Sub

    ''' <summary>
    ''' Opens an overlay editor on DG's current cell. A = 1 opens ACombo1, A = 2 opens Text1 and A =
    ''' 3 opens TDate. Any other value only records LastRow and LastCol and sets bDoNotEdit, without
    ''' showing an editor.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        bDoNotEdit = True

        Dim oRectangle As Rectangle

        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex

        If A = 1 Then
            With DG.CurrentCell
                oRectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
            End With

            ' ACombo1's MaxLength depends on the column and the layout. Columns 0 and 1 get 50.
            ' Under Users_Check(11), column 5 gets 30, columns 6 and 7 get 50 and column 9 gets
            ' 10. Without that flag, columns 5 and 6 get 50. Any other column keeps whatever
            ' MaxLength was last set.
            If LastCol = 0 Or LastCol = 1 Then
                ACombo1.MaxLength = 50
            ElseIf LastCol = 5 And Users_Check(11) Then
                ACombo1.MaxLength = 30
            ElseIf (LastCol = 6 Or LastCol = 7) And Users_Check(11) = True Then
                ACombo1.MaxLength = 50
            ElseIf (LastCol = 5 Or LastCol = 6) And Users_Check(11) = False Then
                ACombo1.MaxLength = 50
            ElseIf LastCol = 9 And Users_Check(11) Then
                ACombo1.MaxLength = 10
            End If

            ACombo1.Size = DG.CurrentCell.Size
            ' The editor's left edge is mirrored across DG's width, while the top is just offset
            ' by DG.Top. Example: with DG.Width 800, a cell Left of 100, a cell Width of 150 and
            ' DG.Left 10, the result is 800 − 150 − 100 + 10 = 560.
            ACombo1.Left = DG.Width - oRectangle.Width - oRectangle.Left + DG.Left
            ACombo1.Top = oRectangle.Top + DG.Top
            ' The editor takes the cell's own colors, so the overlay matches the cell it covers.
            ACombo1.BackColor = DG.CurrentCell.Style.BackColor
            ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
            ACombo1.Visible = True

            ACombo1.Focus()
        ElseIf A = 2 Then
            With DG.CurrentCell
                oRectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
            End With

            ' Text1's limits are 20 for column 2, 50 for columns 3 and 15, and 30 for column 4.
            ' Every other column, including the numeric ones, gets 12.
            If LastCol = 2 Then
                Text1.MaxLength = 20
            ElseIf LastCol = 3 Or LastCol = 15 Then
                Text1.MaxLength = 50
            ElseIf LastCol = 4 Then
                Text1.MaxLength = 30
            Else
                Text1.MaxLength = 12
            End If

            Text1.Size = DG.CurrentCell.Size
            Text1.Left = DG.Width - oRectangle.Width - oRectangle.Left + DG.Left
            Text1.Top = oRectangle.Top + DG.Top
            Text1.BackColor = DG.CurrentCell.Style.BackColor
            Text1.ForeColor = DG.CurrentCell.Style.ForeColor
            Text1.Visible = True

            Text1.Focus()
        ElseIf A = 3 Then
            With DG.CurrentCell
                oRectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
            End With

            ' TDate has no length limit to set. It is only sized, placed with the same mirrored
            ' formula and colored like the cell.
            TDate.Size = DG.CurrentCell.Size
            TDate.Left = DG.Width - oRectangle.Width - oRectangle.Left + DG.Left
            TDate.Top = oRectangle.Top + DG.Top
            TDate.BackColor = DG.CurrentCell.Style.BackColor
            TDate.ForeColor = DG.CurrentCell.Style.ForeColor
            TDate.Visible = True
            TDate.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Shows FrmALA6 and copies the chosen items into DG, starting at DG's current row. It runs
    ''' only when Users_CheckL(11) is set; otherwise the call does nothing. The three search values
    ''' are placed in tCode, tName and tGroup before the dialog opens.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        If Users_CheckL(11) Then
            Dim F6 As New FrmALA6

            tCode = ttCode
            tName = ttName
            tGroup = ttGroup
            ' The dialog result is stored in i as a number: 6 is DialogResult.Yes and 1 is
            ' DialogResult.OK. Any other result adds nothing to DG.
            i = F6.ShowDialog(Me)
            If i = 6 Then
                Row = DG.CurrentRow.Index
                ' On the Yes path, every Stock_A row flagged SSelect = 'X' is added, in Code
                ' order, one item per DG row.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
                For n As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                    ' The store column is filled from Users_Stock only when it is empty, so a
                    ' store already chosen on the row is kept.
                    If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                    DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("SGroup").ToString()
                    DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Code").ToString()
                    DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameA").ToString()
                    If Users_Check(11) Then
                        ' DefType chooses which of the item's two unit types, and the matching
                        ' serial, the row starts with.
                        If CBool(DS.Tables("Stock_A").Rows(n - 1).Item("DefType").ToString()) Then
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type1").ToString()
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial1").ToString()
                        Else
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type2").ToString()
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial2").ToString()
                        End If
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Mensure").ToString()
                        DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Color").ToString()
                        ' A zero or blank quantity defaults to 1, while an existing quantity is
                        ' kept.
                        If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NH").ToString()
                        ' A nonzero Users_ACC_T_VAT overrides the item's own VAT rate.
                        If Users_ACC_T_VAT <> 0 Then DG.Item(11, Row).Value = Users_ACC_T_VAT Else DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("VAT").ToString()
                        ' The price is read after column 9 is set, because Get_UPrice receives
                        ' that unit type.
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                    Else
                        If CBool(DS.Tables("Stock_A").Rows(n - 1).Item("DefType").ToString()) Then DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial1").ToString() Else DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial2").ToString()
                        DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Mensure").ToString()
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Color").ToString()
                        If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                        DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NumType").ToString()
                        ' Column 9 is the quantity times NumType, rounded to Users_Digits places.
                        ' Example: 3 × 12 = 36.
                        DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NH").ToString()
                        If Users_ACC_T_VAT <> 0 Then DG.Item(11, Row).Value = Users_ACC_T_VAT Else DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("VAT").ToString()
                        ' This layout always prices by Type1, and Read_Balance below is given an
                        ' empty type.
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(n - 1).Item("Type1").ToString(), TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                    End If
                    DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameE").ToString()
                    DG.Item(20, Row).Value = Read_KG(DS, n - 1, DG.Item(9, Row).Value)

                    Sum_Qty(DG.CurrentCell.ColumnIndex, Row)

                    ' A row is inserted after every item except the last, and the current cell
                    ' moves to it so the next item fills that row. Example: three items fill the
                    ' current row plus two inserted rows.
                    If n < DS.Tables("Stock_A").Rows.Count Then
                        Row = Row + 1
                        DG.Rows.Insert(Row)
                        DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                    End If
                    ' DoEvents lets the form process pending messages and repaint between items.
                    System.Windows.Forms.Application.DoEvents()
                Next
                DS.Clear()
            ElseIf i = 1 Then
                ' On the OK path, i is reused to count the processed selections. It is reset first
                ' because it still holds the dialog result 1.
                i = 0
                Row = DG.CurrentRow.Index
                For Each _rowselct As System.Windows.Forms.DataGridViewRow In F6.DG.SelectedRows
                    ' Each selected FrmALA6 row is loaded from Stock_A by the Number in that row's
                    ' column 0.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & F6.DG.Item(0, _rowselct.Index).Value, "Stock_A", DS)
                    ' i is counted before the lookup result is tested, so a selection with no
                    ' Stock_A row still counts toward the last-row test below.
                    i += 1
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                        DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString()
                        DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString()
                        DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString()

                        If Users_Check(11) Then
                            If CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString()) Then
                                DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString()
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString()
                            Else
                                DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString()
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString()
                            End If
                            DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString()
                            DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString()
                            If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                            DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString()
                            If Users_ACC_T_VAT <> 0 Then DG.Item(11, Row).Value = Users_ACC_T_VAT Else DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString()
                            DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            If Users_CheckL(16) Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                        Else
                            If CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString()) Then DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString() Else DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString()
                            DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString()
                            DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString()
                            If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                            DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString()
                            DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                            DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString()
                            If Users_ACC_T_VAT <> 0 Then DG.Item(11, Row).Value = Users_ACC_T_VAT Else DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString()
                            DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString(), TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            If Users_CheckL(16) Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                        End If
                        DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString()
                        DG.Item(20, Row).Value = Read_KG(DS, 0, DG.Item(9, Row).Value)

                        ' Sum_Qty is given DG's current column, not the column that started the
                        ' lookup.
                        Sum_Qty(DG.CurrentCell.ColumnIndex, Row)

                        ' This is the same insert rule as the Yes path: no row is added after the
                        ' last selection.
                        If i < F6.DG.SelectedRows.Count Then
                            Row = Row + 1
                            DG.Rows.Insert(Row)
                            DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                        End If
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    DS.Clear()
                Next
            End If
            ' The dialog is disposed whatever result it returned, Cancel included.
            F6.Dispose()
        End If
    End Sub
End Class
