' Fills and edits the rows of DG and loads the document header. Activation_FrmAL6 writes items
' picked in FrmALE6 into consecutive rows, reading Stock_A and pricing through Get_UPrice, then
' calls Sum_Qty per row. pEditGrid opens a combo, text or date editor over a cell, chosen by
' column and by the Users_Check(11) layout. Fill_Card resets the header, loads record NumRec from
' Stock_F or reserves a new number, and applies permissions through Majed before setting dano so
' totals can run. Is_Older checks the document number against Stock_F before a save.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports MySql.Data.MySqlClient
Partial Public Class FrmSNE42
    Inherits System.Windows.Forms.Form

#Region "2. Activation Form"
    ''' <summary>
    ''' Runs only with Users_CheckL(11), and tCode, tName and tGroup are set before the picker
    ''' opens. A result of 6 (Yes) loads every Stock_A item marked 'X', and 1 (OK) loads the rows
    ''' selected in the picker. Either way the Row argument is replaced by the current row.
    ''' </summary>
    Private Sub Activation_FrmAL6(ttCode As String, ttName As String, ttGroup As String, Row As Integer)
        On Error Resume Next
        If Users_CheckL(11) = False Then Exit Sub
        Dim FrmAL6 As New FrmALE6, x As Integer
        tCode = ttCode
        tName = ttName
        tGroup = ttGroup
        i = FrmAL6.ShowDialog(Me)
        If i = 6 Then
            Row = DG.CurrentRow.Index
            ' SSP(1) is appended as further SQL after the SSelect test, and items are written in
            ' Code order.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
            For x = 1 To DS.Tables("Stock_A").Rows.Count
                DG.Item(0, Row).Value = DS.Tables("Stock_A").Rows(x - 1)("SGroup").ToString
                DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(x - 1)("Code").ToString
                DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(x - 1)("NameA").ToString
                ' In the Users_Check(11) layout, DefType picks Type1/Serial1 or Type2/Serial2,
                ' unit and colour go to 5 and 6, quantity 7 defaults to 1, and the price uses the
                ' chosen type. The other layout puts unit and colour in 4 and 5, defaults 6 to 1,
                ' takes NumType into 7, sets 8 = 6 × 7 and prices with Type1.
                If Users_Check(11) = True Then
                    If CBool(DS.Tables("Stock_A").Rows(x - 1)("DefType").ToString) = True Then
                        DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(x - 1)("Type1").ToString
                        DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(x - 1)("Serial1").ToString
                    Else
                        DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(x - 1)("Type2").ToString
                        DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(x - 1)("Serial2").ToString
                    End If
                    DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(x - 1)("Mensure").ToString
                    DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(x - 1)("Color").ToString
                    If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                    DG.Item(12, Row).Value = Get_UPrice(DG.Item(1, Row).Value, "", DG.Item(8, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                    DG.Item(14, Row).Value = Read_KG(DS, x - 1, DG.Item(8, Row).Value)
                Else
                    If CBool(DS.Tables("Stock_A").Rows(x - 1)("DefType").ToString) = True Then
                        DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(x - 1)("Serial1").ToString
                    Else
                        DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(x - 1)("Serial2").ToString
                    End If
                    DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(x - 1)("Mensure").ToString
                    DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(x - 1)("Color").ToString
                    If Val(DG.Item(6, Row).Value) = 0 Then DG.Item(6, Row).Value = 1
                    DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(x - 1)("NumType").ToString
                    DG.Item(8, Row).Value = Math.Round(Val(DG.Item(6, Row).Value) * Val(DG.Item(7, Row).Value), Users_Digits)
                    DG.Item(12, Row).Value = Get_UPrice(DG.Item(1, Row).Value, "", DS.Tables("Stock_A").Rows(x - 1)("Type1").ToString, Users_PurPrice, Users_SolM, Users_Money, True)
                    DG.Item(14, Row).Value = Read_KG(DS, x - 1, DG.Item(8, Row).Value)
                End If
                Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                ' A row is inserted after each item except the last, so N items fill N consecutive
                ' rows from the current one with no trailing empty row.
                If x < DS.Tables("Stock_A").Rows.Count Then
                    Row = Row + 1
                    DG.Rows.Insert(Row)
                    DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                End If
                Application.DoEvents()
            Next
            ' DS is cleared so the Stock_A table holds none of these rows afterwards.
            DS.Clear()
        ElseIf i = 1 Then
            i = 0
            Row = DG.CurrentRow.Index
            Dim ANew As DataGridViewRow
            For Each ANew In FrmAL6.DG.SelectedRows
                ' Column 0 of each selected picker row is the Stock_A Number, and it is joined
                ' into the SQL as it stands.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & FrmAL6.DG.Item(0, ANew.Index).Value, "Stock_A", DS)
                ' i counts every selection, even one whose lookup finds nothing, so no extra row
                ' follows the last selection. A missed item writes nothing, and the next item
                ' fills the same row.
                i = i + 1
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    DG.Item(0, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) = True Then
                        If CBool(DS.Tables("Stock_A").Rows(0)("DefType").ToString) = True Then
                            DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(1, Row).Value, "", DG.Item(8, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                        DG.Item(14, Row).Value = Read_KG(DS, 0, DG.Item(8, Row).Value)
                    Else
                        If CBool(DS.Tables("Stock_A").Rows(0)("DefType").ToString) = True Then
                            DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(DG.Item(6, Row).Value) = 0 Then DG.Item(6, Row).Value = 1
                        DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                        DG.Item(8, Row).Value = Math.Round(Val(DG.Item(6, Row).Value) * Val(DG.Item(7, Row).Value), Users_Digits)
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(1, Row).Value, "", DS.Tables("Stock_A").Rows(0)("Type1").ToString, Users_PurPrice, Users_SolM, Users_Money, True)
                        DG.Item(14, Row).Value = Read_KG(DS, 0, DG.Item(8, Row).Value)
                    End If
                    Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                    If i < FrmAL6.DG.SelectedRows.Count Then
                        Row = Row + 1
                        DG.Rows.Insert(Row)
                        DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                    End If
                    Application.DoEvents()
                End If
                DS.Clear()
            Next

        End If
        FrmAL6.Dispose()
    End Sub
#End Region

#Region "3. Edit In DataGridView"
    ''' <summary>
    ''' Opens an editor over cell (Col, Row), and Enter and Escape do nothing. Character 0 opens the
    ''' editor showing the cell's value. Any other character opens it empty and replays that key
    ''' into it, so typing starts the edit.
    ''' </summary>
    Private Sub pEditGrid(KeyCode As Char, Col As Integer, Row As Integer)
        On Error Resume Next
        If (Asc(KeyCode) <> Keys.Enter) And (Asc(KeyCode) <> Keys.Escape) Then
            If Asc(KeyCode) = 0 Then
                ' Activation_Item(1) goes with ACombo1, (2) with Text1 and (3) with TDate. Column
                ' 0 lists groups. With Users_Check(11), 4 lists serials and 8 types of the item in
                ' column 1, 5 lists units and 6 colours. Otherwise 4 lists units and 5 colours.
                If Col = 0 Then
                    Read_SGroup(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 4 And Users_Check(11) = True Then
                    Read_Serial(ACombo1, DG.Item(1, Row).Value)
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 5 And Users_Check(11) = True Then
                    Read_Text(ACombo1, "Stock_B", "Mensure")
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 6 And Users_Check(11) = True Then
                    Read_Text(ACombo1, "Stock_B", "Color")
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf (Col = 4) And (Users_Check(11) = False) Then
                    Read_Text(ACombo1, "Stock_B", "Mensure")
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf (Col = 5) And (Users_Check(11) = False) Then
                    Read_Text(ACombo1, "Stock_B", "Color")
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf (Col = 8) And (Users_Check(11) = True) Then
                    Read_Type(ACombo1, DG.Item(1, Row).Value)
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 10 Or Col = 11 Then
                    Activation_Item(3)
                    ' An empty date cell starts the picker at the document date SDate.
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = DG.Item(Col, Row).Value
                    End If
                Else
                    Activation_Item(2)
                    Text1.Text = DG.Item(Col, Row).Value
                End If
                ' {End} puts the caret after the loaded text, and date cells are skipped.
                If Col <> 10 And Col <> 11 Then SendKeys.Send("{End}")
            Else
                If Col = 0 Then
                    Read_SGroup(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf (Col = 3) And (Asc(KeyCode) = 22) Then
                    Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                    SendKeys.Send("{End}")
                ElseIf (Col = 3) And (Asc(KeyCode) <> 22) Then
                    Activation_Item(2)
                    Text1.Text = KeyCode
                    Text1.SelectionStart = Text1.Text.Length
                ElseIf Col = 4 And Users_Check(11) = True Then
                    Read_Serial(ACombo1, DG.Item(1, Row).Value)
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 5 And Users_Check(11) = True Then
                    Read_Text(ACombo1, "Stock_B", "Mensure")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 6 And Users_Check(11) = True Then
                    Read_Text(ACombo1, "Stock_B", "Color")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf (Col = 4) And (Users_Check(11) = False) Then
                    Read_Text(ACombo1, "Stock_B", "Mensure")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf (Col = 5) And (Users_Check(11) = False) Then
                    Read_Text(ACombo1, "Stock_B", "Color")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf (Col = 8) And (Users_Check(11) = True) Then
                    Read_Type(ACombo1, DG.Item(1, Row).Value)
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 10 Or Col = 11 Then
                    Activation_Item(3)
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = DG.Item(Col, Row).Value
                    End If
                Else
                    Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                    SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub
#End Region

#Region "  Fill Items"
    ''' <summary>
    ''' Resets the header, then loads record NumRec from Stock_F. When there is none, it reserves
    ''' the next kind 7 number through Read_NumB_Stock_F and titles the form as new. MR True also
    ''' clears SalesMan, puts Users_Stock on the warehouse side and always refreshes rows and
    ''' totals.
    ''' </summary>
    Private Sub Fill_Card(MR As Boolean)
        On Error Resume Next
        'Fill Master Table
        SDate.Value = Now.Date
        ' dano stays False while loading, so SumNumbers does nothing until the end.
        Send = False : Pay.Text = "Valid" : SP.Checked = False : Note.Text = "" : Audit.Checked = False : dano = False
        NumB = 0 : NumInv.Text = "" : NumOrder.Text = "" : CPay = 0 : Payment = 0
        ' The Else belongs to the inner If: for Loading, Users_Stock goes to SName, otherwise to
        ' Customer.
        If MR = True Then SalesMan.Text = "" : If NoInv = "Loading" Then SName.Text = Users_Stock : Customer.Text = "" Else SName.Text = "" : Customer.Text = Users_Stock
        ' Err is cleared so the check below sees only a failure of this query. On failure the
        ' method returns with dano still False.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            NumB = CInt(DS.Tables("Stock_F").Rows(0)("NumB").ToString)
            CPay = CInt(DS.Tables("Stock_F").Rows(0)("CPay").ToString)
            Payment = CInt(DS.Tables("Stock_F").Rows(0)("Payment").ToString)
            SName.Text = DS.Tables("Stock_F").Rows(0)("Name").ToString
            NumInv.Text = DS.Tables("Stock_F").Rows(0)("NumInv").ToString
            Customer.Text = DS.Tables("Stock_F").Rows(0)("Customer").ToString
            NumOrder.Text = DS.Tables("Stock_F").Rows(0)("NumOrder").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0)("Date").ToString
            SalesMan.Text = DS.Tables("Stock_F").Rows(0)("SalesMan").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0)("Note").ToString
            SP.Checked = CBool(DS.Tables("Stock_F").Rows(0)("SP").ToString)
            Audit.Checked = CBool(DS.Tables("Stock_F").Rows(0)("Audit").ToString)
            Send = CBool(DS.Tables("Stock_F").Rows(0)("Send").ToString)
            ' Pay becomes "Valid" for either of the two accepted stored values and "InValid" for
            ' anything else.
            If DS.Tables("Stock_F").Rows(0)("Pay").ToString = "صالحة" Or DS.Tables("Stock_F").Rows(0)("Pay").ToString = "Valid" Then Pay.Text = "Valid" Else Pay.Text = "InValid"
            Me.Text = NoInv & " Document / " & DS.Tables("Stock_F").Rows(0)("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0)("NumB").ToString
        Else
            Read_NumB_Stock_F("7", NumB, NumInv.Text)
            Me.Text = NoInv & " Document / " & Users_UserName & " - New - " & NumB
        End If
        DS.Clear()
        ' Majed runs after loading because it reads CPay, SDate and NumRec.
        Majed()
        dano = True
        'Fill Footer Items
        If MR = True Then
            Ref()
            SumNumbers()
        Else
            ' Without MR, rows and totals are refreshed only when Users_Check(24) is off.
            If Users_Check(24) = False Then Ref() : SumNumbers()
        End If
        ' The labels swap with NoInv, matching the swapped messages in S_Save.
        If NoInv = "Loading" Then Label1.Text = "Warehouse : " : Label4.Text = "The Truck : " Else Label1.Text = "The Truck : " : Label4.Text = "Warehouse : "
    End Sub
#End Region

    ''' <summary>
    ''' Sets Ok to True when no kind 7 document uses NumInv, or when the one that does is this
    ''' record (NumRec), as when re-saving an edit. Only the first matching row is compared. For an
    ''' unknown DatabaseType Ok keeps its previous value. A failed query sets Ok to False.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        ' Each branch runs the same query on its provider's shared command and reader. Parameters
        ' are cleared before and after because the command objects are shared.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.Parameters.Clear()
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            ' CodeInv 7 is the same document kind passed as "7" to Read_NumB_Stock_F.
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [CodeInv] = 7 And [NumInv] = @NumInv"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows = False Then
                Ok = True
            ElseIf GDR("Number") = NumRec Then
                Ok = True
            ElseIf GDR("Number") <> NumRec Then
                Ok = False
            End If
            ' The reader is closed before the command is used again, since SqlClient allows one
            ' open reader per connection by default.
            GDR.Close()
            GSQLCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.Parameters.Clear()
            ' OleDb parameters are positional, so the "?" placeholder is filled by order, not by
            ' name.
            AccessCmd.Parameters.AddWithValue("?", NumInv.Text)
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [CodeInv] = 7 And [NumInv] = ?"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows = False Then
                Ok = True
            ElseIf AccessDR("Number") = NumRec Then
                Ok = True
            ElseIf AccessDR("Number") <> NumRec Then
                Ok = False
            End If
            AccessDR.Close()
            AccessCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MySQLCmd.CommandText = "Select Number from Stock_F Where CodeInv = 7 And NumInv = @NumInv"
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows = False Then
                Ok = True
            ElseIf MyDR("Number") = NumRec Then
                Ok = True
            ElseIf MyDR("Number") <> NumRec Then
                Ok = False
            End If
            MyDR.Close()
            MySQLCmd.Parameters.Clear()
        End If
        If Err.Number <> 0 Then Ok = False
    End Sub

End Class
