' Fills and edits the item rows of DG1 and builds the fixed entry rows of DG2 for this form.
' Activation_FrmAL6 shows the FrmALA6 picker and copies each chosen Stock_A record into DG1,
' inserting a new row under the current one for each further item. pEditGrid turns a key press on
' a DG1 cell into an open editor through Activation_Item. Ins_To_Flex2 writes nine paired entries
' into DG2 from the form's totals. The methods share DG1, DG2, the DS dataset and form-level
' fields such as SCode, Pay and i, and Users_Check(11) selects one of two DG1 column layouts, so
' each fill step appears twice with different column indexes.
Imports System
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Public Class FrmSNA22
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The Row argument is replaced by the grid's current row once a result comes back, so the
    ''' caller's value only matters as a placeholder. ttCode, ttName and ttGroup are copied into the
    ''' shared fields tCode, tName and tGroup before the dialog opens.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        ' A failing statement is skipped and the next one runs, so a row can be left partly filled
        ' rather than raising an error.
        On Error Resume Next

        If Users_CheckL(11) = True Then
            Dim Qry_Frm As New FrmALA6
            tCode = ttCode : tName = ttName : tGroup = ttGroup
            ' ShowDialog returns a DialogResult, where 6 is Yes and 1 is OK; any other result
            ' leaves DG1 untouched and only disposes the dialog.
            i = Qry_Frm.ShowDialog(Me)

            If i = 6 Then
                Row = DG1.CurrentRow.Index
                ' The Yes branch takes every Stock_A record flagged SSelect = 'X', narrowed
                ' further by SSP(1) and ordered by Code, rather than the dialog's selection.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
                For N As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                    ' The stock column keeps a value already chosen on that row and only falls
                    ' back to Users_Stock when empty.
                    If DG1(0, Row).Value = "" Then DG1(0, Row).Value = Users_Stock
                    DG1(1, Row).Value = DS.Tables("Stock_A").Rows(N - 1).Item("SGroup").ToString
                    DG1(2, Row).Value = DS.Tables("Stock_A").Rows(N - 1).Item("Code").ToString
                    DG1(3, Row).Value = DS.Tables("Stock_A").Rows(N - 1).Item("NameA").ToString
                    If Users_Check(11) = True Then
                        ' DefType picks the default pair: true uses Type1 and Serial1, false uses
                        ' Type2 and Serial2.
                        If CBool(DS.Tables("Stock_A").Rows(N - 1).Item("DefType").ToString) Then
                            DG1(9, Row).Value = DS.Tables("Stock_A").Rows(N - 1).Item("Type1").ToString
                            DG1(4, Row).Value = DS.Tables("Stock_A").Rows(N - 1).Item("Serial1").ToString
                        Else
                            DG1(9, Row).Value = DS.Tables("Stock_A").Rows(N - 1).Item("Type2").ToString
                            DG1(4, Row).Value = DS.Tables("Stock_A").Rows(N - 1).Item("Serial2").ToString
                        End If
                        DG1(6, Row).Value = DS.Tables("Stock_A").Rows(N - 1).Item("Mensure").ToString
                        DG1(7, Row).Value = DS.Tables("Stock_A").Rows(N - 1).Item("Color").ToString
                        DG1(10, Row).Value = DS.Tables("Stock_A").Rows(N - 1).Item("NH").ToString
                        ' A nonzero Users_ACC_T_VAT overrides the item's own VAT for every row
                        ' filled here.
                        If Users_ACC_T_VAT <> 0 Then DG1(11, Row).Value = Users_ACC_T_VAT Else DG1(11, Row).Value = DS.Tables("Stock_A").Rows(N - 1).Item("VAT").ToString
                        ' Get_UPrice takes the unit type from column 9, so column 9 must be
                        ' written before this line or the price would use a stale type.
                        DG1(12, Row).Value = Get_UPrice(DG1(2, Row).Value, SCode, DG1(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        ' The balance in column 17 is what PSetCellValue later compares an entered
                        ' quantity against.
                        DG1(17, Row).Value = Read_Balance(DG1(2, Row).Value, DG1(0, Row).Value, DG1(6, Row).Value, DG1(7, Row).Value, DG1(9, Row).Value, Pay)
                    Else
                        If CBool(DS.Tables("Stock_A").Rows(N - 1).Item("DefType").ToString) Then
                            DG1(4, Row).Value = DS.Tables("Stock_A").Rows(N - 1).Item("Serial1").ToString
                        Else
                            DG1(4, Row).Value = DS.Tables("Stock_A").Rows(N - 1).Item("Serial2").ToString
                        End If
                        DG1(5, Row).Value = DS.Tables("Stock_A").Rows(N - 1).Item("Mensure").ToString
                        DG1(6, Row).Value = DS.Tables("Stock_A").Rows(N - 1).Item("Color").ToString
                        DG1(8, Row).Value = DS.Tables("Stock_A").Rows(N - 1).Item("NumType").ToString
                        ' Column 9 is column 7 times column 8 rounded to Users_Digits; for example
                        ' 2 in column 7 and NumType 12 gives 24, and an empty column 7 gives 0.
                        DG1(9, Row).Value = Math.Round(Val(DG1(7, Row).Value) * Val(DG1(8, Row).Value), Users_Digits)
                        DG1(10, Row).Value = DS.Tables("Stock_A").Rows(N - 1).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then DG1(11, Row).Value = Users_ACC_T_VAT Else DG1(11, Row).Value = DS.Tables("Stock_A").Rows(N - 1).Item("VAT").ToString
                        ' This layout has no unit-type column, so Type1 from the record is always
                        ' passed for pricing.
                        DG1(12, Row).Value = Get_UPrice(DG1(2, Row).Value, SCode, DS.Tables("Stock_A").Rows(N - 1).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        DG1(17, Row).Value = Read_Balance(DG1(2, Row).Value, DG1(0, Row).Value, DG1(5, Row).Value, DG1(6, Row).Value, "", Pay)
                    End If
                    DG1(16, Row).Value = DS.Tables("Stock_A").Rows(N - 1).Item("NameE").ToString
                    ' Read_KG receives the dataset and the zero-based record index N - 1 matching
                    ' the loop's 1-based counter.
                    DG1(18, Row).Value = Read_KG(DS, N - 1, DG1(9, Row).Value)
                    Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)
                    ' A row is inserted only while records remain, so three records fill the
                    ' current row plus two inserted rows and leave no trailing empty row.
                    If N < DS.Tables("Stock_A").Rows.Count Then
                        Row = Row + 1
                        DG1.Rows.Insert(Row)
                        ' Moving the current cell to the new row keeps the same column, so the
                        ' next Sum_Qty call and the next record both target that row.
                        DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                    End If
                    ' Lets the window repaint and process messages between records during a long
                    ' fill.
                    Application.DoEvents()
                Next N
                DS.Clear()
            ElseIf i = 1 Then
                ' The field i is reused here as a count of selections processed, after its dialog
                ' result has been tested.
                i = 0
                Row = DG1.CurrentRow.Index
                For Each DR As DataGridViewRow In Qry_Frm.DG.SelectedRows
                    ' Each selected dialog row is looked up by the Number in its column 0; the
                    ' value is joined unquoted into the query.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & Qry_Frm.DG(0, DR.Index).Value, "Stock_A", DS)
                    ' The counter advances even when no record is found, so the insert test below
                    ' compares against all selections, not only the ones that matched.
                    i = i + 1
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If DG1(0, Row).Value = "" Then DG1(0, Row).Value = Users_Stock
                        DG1(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        DG1(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        DG1(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Users_Check(11) = True Then
                            If CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString) Then
                                DG1(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                DG1(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            Else
                                DG1(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                DG1(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            End If
                            DG1(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            DG1(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            DG1(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                            If Users_ACC_T_VAT <> 0 Then DG1(11, Row).Value = Users_ACC_T_VAT Else DG1(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                            DG1(12, Row).Value = Get_UPrice(DG1(2, Row).Value, SCode, DG1(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            DG1(17, Row).Value = Read_Balance(DG1(2, Row).Value, DG1(0, Row).Value, DG1(6, Row).Value, DG1(7, Row).Value, DG1(9, Row).Value, Pay)
                        Else
                            If CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString) Then
                                DG1(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            Else
                                DG1(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            End If
                            DG1(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            DG1(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            DG1(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                            DG1(9, Row).Value = Math.Round(Val(DG1(7, Row).Value) * Val(DG1(8, Row).Value), Users_Digits)
                            DG1(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                            If Users_ACC_T_VAT <> 0 Then DG1(11, Row).Value = Users_ACC_T_VAT Else DG1(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                            DG1(12, Row).Value = Get_UPrice(DG1(2, Row).Value, SCode, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            DG1(17, Row).Value = Read_Balance(DG1(2, Row).Value, DG1(0, Row).Value, DG1(5, Row).Value, DG1(6, Row).Value, "", Pay)
                        End If
                        DG1(16, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        DG1(18, Row).Value = Read_KG(DS, 0, DG1(9, Row).Value)
                        Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)
                        If i < Qry_Frm.DG.SelectedRows.Count Then
                            Row = Row + 1
                            DG1.Rows.Insert(Row)
                            DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                        End If
                        Application.DoEvents()
                    End If
                    ' Cleared after each selection so the next query starts with an empty Stock_A
                    ' table.
                    DS.Clear()
                Next
            End If
            Qry_Frm.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Routes a key pressed on a DG1 cell into an editor; KeyCode 13 and 27 open nothing, which
    ''' lets Enter and Escape pass without editing.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        ' Columns 16 and above are filled only from lookups and are never opened for editing.
        If Col >= 16 Then Exit Sub
        ' Columns 10 to 14 open only when Users_EmpChk(91) allows it.
        If Users_EmpChk(91) = False And Col >= 10 And Col <= 14 Then Exit Sub
        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
            ' Code 0 (F2) opens the editor with the cell's current value. Any other key opens it
            ' empty and replays that key into it.
            If Asc(KeyCode) = 0 Then
                ' In the Users_Check(11) layout column 9 holds the unit type, so it gets the combo
                ' filled by Read_Type for the item code in column 2.
                If Col = 9 And Users_Check(11) = True Then
                    Read_Type(ACombo1, DG1(2, Row).Value)
                    Activation_Item(1)
                    ACombo1.Text = DG1(Col, Row).Value
                Else
                    Activation_Item(2)
                    Text1.Text = DG1(Col, Row).Value
                End If
                ' Moves the caret to the end of the loaded value instead of leaving the text
                ' selected.
                SendKeys.Send("{End}")
            Else
                If Col = 9 And Users_Check(11) = True Then
                    Read_Type(ACombo1, DG1(2, Row).Value)
                    Activation_Item(1)
                    ACombo1.Text = ""
                    ' SendKeys goes to the focused control, and Activation_Item has just focused
                    ' the editor, so the pressed key becomes its first character.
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
    ''' Writes nine fixed rows into DG2, where column 0 maps to Maden and column 1 to Daen in ACC_E;
    ''' rows come in pairs with the same amount on opposite columns. DG2 must already have at least
    ''' nine rows, otherwise the failing assignments are skipped silently. Columns 6 and 7 are left
    ''' as they were.
    ''' </summary>
    Private Sub Ins_To_Flex2()
        On Error Resume Next
        With Me.DG2
            ' With Total 100, SolOther 5 and MVAT 15, unchecked Audit gives 105 here and 90 in row
            ' 1, and checked Audit gives 120 and 105; with row 4 adding 15 to column 1, both
            ' columns balance either way.
            If Audit.Checked = False Then
                .Item(0, 0).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
            Else
                .Item(0, 0).Value = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text), Users_Digits)
            End If
            .Item(1, 0).Value = ""
            .Item(5, 0).Value = ""
            .Item(2, 0).Value = SCode
            .Item(3, 0).Value = SName.Text
            .Item(8, 0).Value = RMoney.Text
            .Item(9, 0).Value = 0
            ' This fixed TPay value switches the note texts on every row and, in rows 1 and 4, the
            ' counter account from Users_Code7 or Users_Code12 to Users_Code10.
            If TPay.Text = "وردية 4" Then
                .Item(4, 0).Value = "مذكرة إخراج"
            Else
                .Item(4, 0).Value = "فاتورة نقاط بيع"
            End If

            .Item(0, 1).Value = ""
            If TPay.Text = "وردية 4" Then
                If Audit.Checked = False Then
                    .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text) - Val(MVAT.Text), Users_Digits)
                Else
                    .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
                End If
                .Item(2, 1).Value = Users_Code10
                .Item(3, 1).Value = Users_Name10
                .Item(4, 1).Value = "مذكرة إخراج"
            Else
                If Audit.Checked = False Then
                    .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text) - Val(MVAT.Text), Users_Digits)
                Else
                    .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
                End If
                .Item(2, 1).Value = Users_Code7
                .Item(3, 1).Value = Users_Name7
                .Item(4, 1).Value = "فاتورة نقاط بيع"
            End If
            .Item(5, 1).Value = ""
            .Item(8, 1).Value = RMoney.Text
            .Item(9, 1).Value = 0

            ' Rows 2 and 3 carry the SolH amount between Users_Code4 and the customer in SCode.
            .Item(0, 2).Value = SolH.Text
            .Item(1, 2).Value = ""
            .Item(2, 2).Value = Users_Code4
            .Item(3, 2).Value = Users_Name4
            If TPay.Text = "وردية 4" Then
                .Item(4, 2).Value = "حسم عن مذكرة إخراج"
            Else
                .Item(4, 2).Value = "حسم عن فاتورة نقاط بيع"
            End If
            .Item(5, 2).Value = ""
            .Item(8, 2).Value = RMoney.Text
            .Item(9, 2).Value = 0

            .Item(0, 3).Value = ""
            .Item(1, 3).Value = SolH.Text
            .Item(2, 3).Value = SCode
            .Item(3, 3).Value = SName.Text
            If TPay.Text = "وردية 4" Then
                .Item(4, 3).Value = "حسم عن مذكرة إخراج"
            Else
                .Item(4, 3).Value = "حسم عن فاتورة نقاط بيع"
            End If
            .Item(5, 3).Value = ""
            .Item(8, 3).Value = RMoney.Text
            .Item(9, 3).Value = 0

            .Item(0, 4).Value = ""
            ' The VAT row has only a column 1 amount; its column 0 partner is included in row 0's
            ' total.
            .Item(1, 4).Value = Val(MVAT.Text)
            If TPay.Text = "وردية 4" Then
                .Item(2, 4).Value = Users_Code10
                .Item(3, 4).Value = Users_Name10
            Else
                .Item(2, 4).Value = Users_Code12
                .Item(3, 4).Value = Users_Name12
            End If
            .Item(5, 4).Value = ""
            .Item(8, 4).Value = RMoney.Text
            .Item(9, 4).Value = 0
            If TPay.Text = "وردية 4" Then
                .Item(4, 4).Value = "مذكرة إخراج"
            Else
                .Item(4, 4).Value = "ضريبة القيمة المضافة عن فاتورة نقاط بيع"
            End If

            ' Rows 5 and 6 carry PCash between Users_Code1 and the customer.
            .Item(0, 5).Value = PCash
            .Item(1, 5).Value = ""
            .Item(2, 5).Value = Users_Code1
            .Item(3, 5).Value = Users_Name1
            If TPay.Text = "وردية 4" Then
                .Item(4, 5).Value = "دفعة نقدية عن مذكرة إخراج"
            Else
                .Item(4, 5).Value = "دفعة نقدية عن فاتورة نقاط بيع"
            End If
            .Item(5, 5).Value = ""
            .Item(8, 5).Value = RMoney.Text
            .Item(9, 5).Value = 0

            .Item(0, 6).Value = ""
            .Item(1, 6).Value = PCash
            .Item(2, 6).Value = SCode
            .Item(3, 6).Value = SName.Text
            If TPay.Text = "وردية 4" Then
                .Item(4, 6).Value = "دفعة نقدية عن مذكرة إخراج"
            Else
                .Item(4, 6).Value = "دفعة نقدية عن فاتورة نقاط بيع"
            End If
            ' Only the customer side of the cash and bank payment rows carries NumInv in column 5
            ' and NumRec in column 9; other rows get empty text and 0.
            .Item(5, 6).Value = NumInv.Text
            .Item(8, 6).Value = RMoney.Text
            .Item(9, 6).Value = NumRec

            ' Rows 7 and 8 carry PCredit, with Users_Text05 and Users_Text06 used as the code and
            ' name of the other account.
            .Item(0, 7).Value = PCredit
            .Item(1, 7).Value = ""
            .Item(2, 7).Value = Users_Text05
            .Item(3, 7).Value = Users_Text06
            If TPay.Text = "وردية 4" Then
                .Item(4, 7).Value = "دفعة بنك عن مذكرة إخراج"
            Else
                .Item(4, 7).Value = "دفعة بنك عن فاتورة نقاط بيع"
            End If
            .Item(5, 7).Value = ""
            .Item(8, 7).Value = RMoney.Text
            .Item(9, 7).Value = 0

            .Item(0, 8).Value = ""
            .Item(1, 8).Value = PCredit
            .Item(2, 8).Value = SCode
            .Item(3, 8).Value = SName.Text
            If TPay.Text = "وردية 4" Then
                .Item(4, 8).Value = "دفعة بنك عن مذكرة إخراج"
            Else
                .Item(4, 8).Value = "دفعة بنك عن فاتورة نقاط بيع"
            End If
            .Item(5, 8).Value = NumInv.Text
            .Item(8, 8).Value = RMoney.Text
            .Item(9, 8).Value = NumRec
        End With
    End Sub

End Class
