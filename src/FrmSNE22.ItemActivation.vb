' Fills invoice grid rows from the stock item table and builds a fixed nine-line journal in DG2.
' Activation_FrmAL6 opens the FrmALE6 picker and copies each chosen item into DG1, inserting rows
' below the current one as needed. pEditGrid opens the floating text box or combo over a DG1 cell
' when a key starts an edit. Ins_To_Flex2 writes amounts, accounts and descriptions into DG2 from
' the form's totals. DG1 has two column layouts chosen by Users_Check(11), and both fill paths
' branch on it; lookups share the form-level DS and field i.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class FrmSNE22
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only when Users_CheckL(11) is True. The dialog result, converted to an Integer, picks
    ''' the path: 6 (DialogResult.Yes) loads every Stock_A record whose SSelect is 'X', and 1
    ''' (DialogResult.OK) loads each row selected in the picker's grid. Any other result changes
    ''' nothing. The Row argument is replaced by the current grid row before use.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        ' Any failing statement, such as reading Rows(0) of an empty result, is skipped and
        ' execution continues with the next line.
        On Error Resume Next
        Dim j As Integer
        If Users_CheckL(11) = True Then
            Dim FrmP As New FrmALE6
            ' The search values reach the picker through form-level fields that are set before
            ' ShowDialog, so they are in place while it runs.
            tCode = ttCode : tName = ttName : tGroup = ttGroup
            i = FrmP.ShowDialog(Me)
            If i = 6 Then
                Row = DG1.CurrentRow.Index
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & "" & SSP(1) & " Order By [Code]", "Stock_A", DS)
                ' Each record fills one grid row, and a new row is inserted beneath only while
                ' more records remain. Example: three records fill the current row and two rows
                ' inserted below it.
                For j = 1 To DS.Tables("Stock_A").Rows.Count
                    ' A row whose stock column is still empty takes the user's default stock; an
                    ' existing choice is kept.
                    If DG1(0, Row).Value = "" Then DG1(0, Row).Value = Users_Stock
                    DG1(1, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("SGroup").ToString
                    DG1(2, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("Code").ToString
                    DG1(3, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("NameA").ToString
                    ' With Users_Check(11) True, column 9 holds the type and columns 6 and 7 hold
                    ' Mensure and Color. Otherwise columns 5 and 6 hold them, column 8 holds
                    ' NumType and column 9 holds the product of columns 7 and 8.
                    If Users_Check(11) = True Then
                        ' DefType's text is converted to Boolean under Option Strict Off; true
                        ' picks Type1 and Serial1, false picks Type2 and Serial2.
                        If DS.Tables("Stock_A").Rows(j - 1)("DefType").ToString Then
                            DG1(9, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("Type1").ToString
                            DG1(4, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("Serial1").ToString
                        Else
                            DG1(9, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("Type2").ToString
                            DG1(4, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("Serial2").ToString
                        End If
                        DG1(6, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("Mensure").ToString
                        DG1(7, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("Color").ToString
                        DG1(10, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("NH").ToString
                        ' A nonzero Users_ACC_T_VAT replaces the item's own VAT rate; zero means
                        ' the item's VAT is used.
                        If Not Users_ACC_T_VAT = 0 Then
                            DG1(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG1(11, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("VAT").ToString
                        End If
                        ' The price is looked up after column 9 is set, so it follows the type
                        ' just chosen, together with customer SCode, sale kind, exchange rate and
                        ' currency.
                        DG1(12, Row).Value = Get_UPrice(DG1(2, Row).Value, SCode, DG1(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        DG1(17, Row).Value = Read_Balance(DG1(2, Row).Value, DG1(0, Row).Value, DG1(6, Row).Value, DG1(7, Row).Value, DG1(9, Row).Value, Pay)
                    Else
                        If DS.Tables("Stock_A").Rows(j - 1)("DefType").ToString Then
                            DG1(4, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("Serial1").ToString
                        Else
                            DG1(4, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("Serial2").ToString
                        End If
                        DG1(5, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("Mensure").ToString
                        DG1(6, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("Color").ToString
                        DG1(8, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("NumType").ToString
                        ' Column 7 is not set here, so an empty quantity gives 0. Example: 3 in
                        ' column 7 and NumType 12 give 36, rounded to Users_Digits places.
                        DG1(9, Row).Value = Math.Round(Val(DG1(7, Row).Value) * Val(DG1(8, Row).Value), Users_Digits)
                        DG1(10, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("NH").ToString
                        If Not Users_ACC_T_VAT = 0 Then
                            DG1(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG1(11, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("VAT").ToString
                        End If
                        ' In this layout the price always uses Type1, whatever DefType chose for
                        ' the serial.
                        DG1(12, Row).Value = Get_UPrice(DG1(2, Row).Value, SCode, DS.Tables("Stock_A").Rows(j - 1)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        DG1(17, Row).Value = Read_Balance(DG1(2, Row).Value, DG1(0, Row).Value, DG1(5, Row).Value, DG1(6, Row).Value, "", Pay)
                    End If
                    DG1(16, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("NameE").ToString
                    DG1(18, Row).Value = Read_KG(DS, j - 1, DG1(9, Row).Value)
                    ' Retotals the filled row before any new row is inserted.
                    Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)
                    If j < DS.Tables("Stock_A").Rows.Count Then
                        ' Inserts a blank row below and moves the current cell there in the same
                        ' column, so the next record fills it.
                        Row = Row + 1 : DG1.Rows.Insert(Row) : DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                    End If
                    Application.DoEvents()
                Next j
                DS.Clear()

            ElseIf i = 1 Then
                ' i now counts processed selections; the dialog result it held has already been
                ' used.
                i = 0
                Row = DG1.CurrentRow.Index
                For Each Selectedrow As DataGridViewRow In FrmP.DG.SelectedRows
                    ' Each selected item is looked up by the Number in column 0 of the picker's
                    ' grid; Val turns an empty cell into 0.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & "" & Val(FrmP.DG(0, Selectedrow.Index).Value & ""), "Stock_A", DS)
                    i = i + 1
                    ' A selection with no matching record leaves the row untouched and inserts no
                    ' row, but it still counts in i.
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If DG1(0, Row).Value = "" Then DG1(0, Row).Value = Users_Stock
                        DG1(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                        DG1(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                        DG1(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                        If Users_Check(11) = True Then
                            If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                                DG1(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                                DG1(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                            Else
                                DG1(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                                DG1(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                            End If
                            DG1(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                            DG1(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                            DG1(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                            If Not Users_ACC_T_VAT = 0 Then
                                DG1(11, Row).Value = Users_ACC_T_VAT
                            Else
                                DG1(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                            End If
                            DG1(12, Row).Value = Get_UPrice(DG1(2, Row).Value, SCode, DG1(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            DG1(17, Row).Value = Read_Balance(DG1(2, Row).Value, DG1(0, Row).Value, DG1(6, Row).Value, DG1(7, Row).Value, DG1(9, Row).Value, Pay)
                        Else
                            If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                                DG1(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                            Else
                                DG1(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                            End If
                            DG1(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                            DG1(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                            DG1(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                            DG1(9, Row).Value = Math.Round(Val(DG1(7, Row).Value) * Val(DG1(8, Row).Value), Users_Digits)
                            DG1(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                            If Not Users_ACC_T_VAT = 0 Then
                                DG1(11, Row).Value = Users_ACC_T_VAT
                            Else
                                DG1(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                            End If
                            DG1(12, Row).Value = Get_UPrice(DG1(2, Row).Value, SCode, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            DG1(17, Row).Value = Read_Balance(DG1(2, Row).Value, DG1(0, Row).Value, DG1(5, Row).Value, DG1(6, Row).Value, "", Pay)
                        End If
                        DG1(16, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                        DG1(18, Row).Value = Read_KG(DS, 0, DG1(9, Row).Value)
                        Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)
                        ' Comparing with the selection count keeps a blank row from being added
                        ' after the last selection. Example: two selections insert one row.
                        If i < FrmP.DG.SelectedRows.Count Then
                            Row = Row + 1 : DG1.Rows.Insert(Row) : DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                        End If
                        Application.DoEvents()
                    End If
                    ' Cleared on every pass, so Rows(0) in the next pass is the next selection's
                    ' record.
                    DS.Clear()
                Next
            End If
            ' The picker stays open until here so its selected rows can be read, and it is
            ' released whatever the result was.
            FrmP.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' KeyCode Chr(0) opens the editor with the cell's current value. Any other character opens it
    ''' empty and replays the key into it with SendKeys, so the typed character starts the new
    ''' value.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Col >= 16 Then Exit Sub
        ' Columns 10 to 14 stay locked unless Users_EmpChk(91) is True; columns 16 and up were
        ' already excluded.
        If Users_EmpChk(91) = False And Col >= 10 And Col <= 14 Then Exit Sub
        ' Asc gives the character code, which equals the Keys values for Enter (13) and Escape
        ' (27), so those keys never open an editor.
        If Not Asc(KeyCode) = Keys.Enter And Not Asc(KeyCode) = Keys.Escape Then
            If Asc(KeyCode) = 0 Then
                ' In the Users_Check(11) layout, column 9 is edited in a combo filled by Read_Type
                ' for the row's item code; every other column uses the text box.
                If Col = 9 And Users_Check(11) = True Then
                    Read_Type(ACombo1, DG1(2, Row).Value)
                    Call Activation_Item(1)
                    ACombo1.Text = DG1(Col, Row).Value
                Else
                    Activation_Item(2)
                    Text1.Text = DG1(Col, Row).Value
                End If
                ' Moves the caret to the end of the copied value so that typing appends to it.
                SendKeys.Send("{End}")
            Else
                If Col = 9 And Users_Check(11) = True Then
                    Read_Type(ACombo1, DG1(2, Row).Value)
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                Else
                    Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                    SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes nine journal lines by fixed index, so DG2 needs at least nine rows, and under On
    ''' Error Resume Next a write to a missing row is skipped silently. Amounts go in column 0 or 1,
    ''' accounts in 2 and 3, the description in 4, and RMoney in 8 on every line.
    ''' </summary>
    Private Sub Ins_To_Flex2()
        On Error Resume Next
        With DG2
            ' Rows 0 and 1 always differ by MVAT, which row 4 carries, so rows
            ' 0, 1 and 4 balance. Example with Total 100, MVAT 15, SolOther 5: unchecked Audit
            ' gives 105 = 90 + 15, checked gives 120 = 105 + 15.
            If Audit.Checked = False Then .Item(0, 0).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits) Else .Item(0, 0).Value = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text), Users_Digits)
            .Item(1, 0).Value = ""
            .Item(5, 0).Value = ""
            .Item(2, 0).Value = SCode
            .Item(3, 0).Value = SName.Text
            .Item(8, 0).Value = RMoney.Text
            .Item(9, 0).Value = 0
            ' Whether TPay shows "Shift 4" decides the description text and also the accounts used
            ' on rows 1 and 4.
            If TPay.Text = "Shift 4" Then
                .Item(4, 0).Value = "Products Out"
            Else
                .Item(4, 0).Value = "POS Invoice"
            End If
            .Item(0, 1).Value = ""
            If TPay.Text = "Shift 4" Then
                If Audit.Checked = False Then .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text) - Val(MVAT.Text), Users_Digits) Else .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
                .Item(2, 1).Value = Users_Code10
                .Item(3, 1).Value = Users_Name10
                .Item(4, 1).Value = "Products Out"
            Else
                If Audit.Checked = False Then .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text) - Val(MVAT.Text), Users_Digits) Else .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
                .Item(2, 1).Value = Users_Code7
                .Item(3, 1).Value = Users_Name7
                .Item(4, 1).Value = "POS Invoice"
            End If
            .Item(5, 1).Value = ""
            .Item(8, 1).Value = RMoney.Text
            .Item(9, 1).Value = 0

            ' Rows 2 and 3 carry the SolH amount in opposite columns, so they balance each other.
            .Item(0, 2).Value = SolH.Text
            .Item(1, 2).Value = ""
            .Item(2, 2).Value = Users_Code4
            .Item(3, 2).Value = Users_Name4
            If TPay.Text = "Shift 4" Then
                .Item(4, 2).Value = "Discount For Products Out"
            Else
                .Item(4, 2).Value = "Discount For POS Invoice"
            End If
            .Item(5, 2).Value = ""
            .Item(8, 2).Value = RMoney.Text
            .Item(9, 2).Value = 0

            .Item(0, 3).Value = ""
            .Item(1, 3).Value = SolH.Text
            .Item(2, 3).Value = SCode
            .Item(3, 3).Value = SName.Text
            If TPay.Text = "Shift 4" Then
                .Item(4, 3).Value = "Discount For Products Out"
            Else
                .Item(4, 3).Value = "Discount For POS Invoice"
            End If
            .Item(5, 3).Value = ""
            .Item(8, 3).Value = RMoney.Text
            .Item(9, 3).Value = 0

            .Item(0, 4).Value = ""
            .Item(1, 4).Value = Val(MVAT.Text)
            If TPay.Text = "Shift 4" Then
                .Item(2, 4).Value = Users_Code10
                .Item(3, 4).Value = Users_Name10
            Else
                .Item(2, 4).Value = Users_Code12
                .Item(3, 4).Value = Users_Name12
            End If
            .Item(5, 4).Value = ""
            .Item(8, 4).Value = RMoney.Text
            .Item(9, 4).Value = 0
            If TPay.Text = "Shift 4" Then
                .Item(4, 4).Value = "Products Out"
            Else
                .Item(4, 4).Value = "VAT For POS Invoice"
            End If

            ' Rows 5 and 6 pair the PCash amount, and rows 7 and 8 pair PCredit, each against the
            ' customer account SCode.
            .Item(0, 5).Value = PCash
            .Item(1, 5).Value = ""
            .Item(2, 5).Value = Users_Code1
            .Item(3, 5).Value = Users_Name1
            If TPay.Text = "Shift 4" Then
                .Item(4, 5).Value = "Cash Payment For Products Out"
            Else
                .Item(4, 5).Value = "Cash Payment For POS Invoice"
            End If
            .Item(5, 5).Value = ""
            .Item(8, 5).Value = RMoney.Text
            .Item(9, 5).Value = 0
            .Item(0, 6).Value = ""
            .Item(1, 6).Value = PCash
            .Item(2, 6).Value = SCode
            .Item(3, 6).Value = SName.Text
            If TPay.Text = "Shift 4" Then
                .Item(4, 6).Value = "Cash Payment For Products Out"
            Else
                .Item(4, 6).Value = "Cash Payment For POS Invoice"
            End If
            ' Only the customer-side payment rows 6 and 8 carry NumInv in column 5 and NumRec in
            ' column 9; other rows get an empty column 5 and 0 in column 9.
            .Item(5, 6).Value = NumInv.Text
            .Item(8, 6).Value = RMoney.Text
            .Item(9, 6).Value = NumRec

            .Item(0, 7).Value = PCredit
            .Item(1, 7).Value = ""
            .Item(2, 7).Value = Users_Text05
            .Item(3, 7).Value = Users_Text06
            If TPay.Text = "Shift 4" Then
                .Item(4, 7).Value = "Bank Payment For Products Out"
            Else
                .Item(4, 7).Value = "Bank Payment For POS Invoice"
            End If
            .Item(5, 7).Value = ""
            .Item(8, 7).Value = RMoney.Text
            .Item(9, 7).Value = 0
            .Item(0, 8).Value = ""
            .Item(1, 8).Value = PCredit
            .Item(2, 8).Value = SCode
            .Item(3, 8).Value = SName.Text
            If TPay.Text = "Shift 4" Then
                .Item(4, 8).Value = "Bank Payment For Products Out"
            Else
                .Item(4, 8).Value = "Bank Payment For POS Invoice"
            End If
            .Item(5, 8).Value = NumInv.Text
            .Item(8, 8).Value = RMoney.Text
            .Item(9, 8).Value = NumRec
        End With
    End Sub

End Class
