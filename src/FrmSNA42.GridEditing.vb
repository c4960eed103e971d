' Fills and edits the grid rows and loads and checks the note header for FrmSNA42.
' Activation_FrmAL6 pulls items chosen in the FrmALA6 picker from Stock_A into the grid, pEditGrid
' opens the matching editor when a key is pressed on a cell, Fill_Card resets the form and loads
' one Stock_F record by NumRec, and Is_Older is the duplicate-number test S_Save uses. The grid
' columns depend on Users_Check(11), and DS is cleared after each read so the next read starts
' empty.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Partial Public Class FrmSNA42
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only with right 11, passing the picker its inputs through tCode, tName and tGroup. A
    ''' Yes result loads every Stock_A item marked with SSelect 'X' under the SSP(1) filter, in code
    ''' order; a result of 1, DialogResult.OK, loads each row selected in the picker by its Number.
    ''' Items fill the current row, with new rows inserted below it, one per item. The Row argument
    ''' is replaced by the current row index.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        If Users_CheckL(11) = True Then
            Dim FrmALA6_V As New FrmALA6
            tCode = ttCode : tName = ttName : tGroup = ttGroup
            i = FrmALA6_V.ShowDialog(Me)
            Dim n As Integer
            If i = System.Windows.Forms.DialogResult.Yes Then
                Row = DG.CurrentRow.Index
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
                For n = 1 To DS.Tables("Stock_A").Rows.Count
                    DG.Item(0, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("SGroup").ToString
                    DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Code").ToString
                    DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameA").ToString
                    If Users_Check(11) = True Then
                        ' The DefType text compared with True chooses between the item's first and
                        ' second type and serial. In the first layout the chosen type goes to
                        ' column 8 and is what Get_UPrice and Read_KG receive.
                        If DS.Tables("Stock_A").Rows(n - 1).Item("DefType").ToString = True Then
                            DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type1").ToString
                            DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial1").ToString
                        Else
                            DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type2").ToString
                            DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial2").ToString
                        End If
                        DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Mensure").ToString
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Color").ToString
                        ' A quantity already in the row is kept; only a zero or blank one is set
                        ' to 1.
                        If Val(DG.Item(7, Row).Value) = 0 Then
                            DG.Item(7, Row).Value = 1
                        End If
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(1, Row).Value, "", DG.Item(8, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                        DG.Item(14, Row).Value = Read_KG(DS, n - 1, DG.Item(8, Row).Value)
                    Else
                        ' In the second layout column 7 gets the item's NumType and column 8 the
                        ' product: 2 in column 6 and a NumType of 12 give 24. Get_UPrice always
                        ' receives Type1 here, whatever DefType says.
                        If DS.Tables("Stock_A").Rows(n - 1).Item("DefType").ToString = True Then
                            DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial1").ToString
                        Else
                            DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial2").ToString
                        End If
                        DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Mensure").ToString
                        DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Color").ToString
                        If Val(DG.Item(6, Row).Value) = 0 Then
                            DG.Item(6, Row).Value = 1
                        End If
                        DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NumType").ToString
                        DG.Item(8, Row).Value = Math.Round(Val(DG.Item(6, Row).Value) * Val(DG.Item(7, Row).Value), Users_Digits)
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(1, Row).Value, "", DS.Tables("Stock_A").Rows(n - 1).Item("Type1").ToString, Users_PurPrice, Users_SolM, Users_Money, True)
                        DG.Item(14, Row).Value = Read_KG(DS, n - 1, DG.Item(8, Row).Value)
                    End If
                    ' Sum_Qty recomputes the row total and the footer. A new row is inserted only
                    ' while more items remain, so no blank row trails the last one.
                    Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                    If n < DS.Tables("Stock_A").Rows.Count Then
                        Row = Row + 1
                        DG.Rows.Insert(Row)
                        DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                    End If
                    Application.DoEvents()
                Next n
                DS.Clear()
            ElseIf i = 1 Then
                i = 0
                Row = DG.CurrentRow.Index
                For Each SelRow As DataGridViewRow In FrmALA6_V.DG.SelectedRows
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & FrmALA6_V.DG.Item(0, SelRow.Index).Value, "Stock_A", DS)
                    ' i counts processed picker rows, including those whose lookup returns
                    ' nothing; such rows leave the grid untouched and insert no new row.
                    i = i + 1
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        DG.Item(0, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString()
                        DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Users_Check(11) = True Then
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                                DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            Else
                                DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            End If
                            DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            If Val(DG.Item(7, Row).Value) = 0 Then
                                DG.Item(7, Row).Value = 1
                            End If
                            DG.Item(12, Row).Value = Get_UPrice(DG.Item(1, Row).Value, "", DG.Item(8, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                            DG.Item(14, Row).Value = Read_KG(DS, 0, DG.Item(8, Row).Value)
                        Else
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                                DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            Else
                                DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            End If
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            If Val(DG.Item(6, Row).Value) = 0 Then
                                DG.Item(6, Row).Value = 1
                            End If
                            DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                            DG.Item(8, Row).Value = Math.Round(Val(DG.Item(6, Row).Value) * Val(DG.Item(7, Row).Value), Users_Digits)
                            DG.Item(12, Row).Value = Get_UPrice(DG.Item(1, Row).Value, "", DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, Users_PurPrice, Users_SolM, Users_Money, True)
                            DG.Item(14, Row).Value = Read_KG(DS, 0, DG.Item(8, Row).Value)
                        End If
                        Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                        If i < FrmALA6_V.DG.SelectedRows.Count Then
                            Row = Row + 1
                            DG.Rows.Insert(Row)
                            DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                        End If
                        Application.DoEvents()
                    End If
                    DS.Clear()
                Next SelRow
            End If
            FrmALA6_V.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Opens an editor over a cell in response to a key; Enter (13) and Escape (27) are ignored.
    ''' Activation_Item 1, 2 and 3 are followed by filling ACombo1, Text1 and TDate respectively.
    ''' The combo is listed per column: groups for column 0, serials or types read for the row's
    ''' code in column 1, and mensure or color from Stock_B, whose columns shift by one between the
    ''' two layouts.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Not Asc(KeyCode) = 13 And Not Asc(KeyCode) = 27 Then
            ' Code 0 (F2) opens the editor holding the cell's current value. Any other key opens it
            ' empty and replays that key into it.
            If Asc(KeyCode) = 0 Then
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
                ElseIf Col = 4 And Users_Check(11) = False Then
                    Read_Text(ACombo1, "Stock_B", "Mensure")
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 5 And Users_Check(11) = False Then
                    Read_Text(ACombo1, "Stock_B", "Color")
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 8 And Users_Check(11) = True Then
                    Read_Type(ACombo1, DG.Item(1, Row).Value)
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 10 Or Col = 11 Then
                    Activation_Item(3)
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = DG.Item(Col, Row).Value
                    End If
                Else
                    Activation_Item(2)
                    Text1.Text = DG.Item(Col, Row).Value
                End If
                ' End puts the caret after the loaded text; the date editor gets no keystroke.
                If Col <> 10 And Col <> 11 Then
                    SendKeys.Send("{End}")
                End If
            Else
                If Col = 0 Then
                    Read_SGroup(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 3 And Asc(KeyCode) = 22 Then
                    Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                    SendKeys.Send("{End}")
                ElseIf Col = 3 And Not Asc(KeyCode) = 22 Then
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
                ElseIf Col = 4 And Users_Check(11) = False Then
                    Read_Text(ACombo1, "Stock_B", "Mensure")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 5 And Users_Check(11) = False Then
                    Read_Text(ACombo1, "Stock_B", "Color")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 8 And Users_Check(11) = True Then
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

    ''' <summary>
    ''' Resets the header for a new note, then loads record NumRec from Stock_F if it exists. MR
    ''' True also clears the salesman and puts the user's stock in the field for the current
    ''' direction: SName for loading, Customer for unloading. A query error exits before dano is set
    ''' back to True.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        SDate.Value = Now.Date
        Send = False : Pay.Text = "صالحة"
        SP.Checked = False : Note.Text = "" : Audit.Checked = False
        ' dano stays False while fields and grid are being filled, and becomes True only after
        ' Garsarex.
        dano = False
        NumB = 0 : NumInv.Text = ""
        NumOrder.Text = "" : CPay = 0 : Payment = 0

        If MR = True Then
            SalesMan.Text = ""
            If NoInv = "تحميل" Then
                SName.Text = Users_Stock : Customer.Text = ""
            Else
                SName.Text = "" : Customer.Text = Users_Stock
            End If
        End If
        Err.Clear()
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub
        ' NumB, CPay, Payment, the check boxes and Send are assigned from the column text by
        ' implicit conversion.
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            NumB = DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0).Item("CPay").ToString
            Payment = DS.Tables("Stock_F").Rows(0).Item("Payment").ToString
            SName.Text = DS.Tables("Stock_F").Rows(0).Item("Name").ToString
            NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
            Customer.Text = DS.Tables("Stock_F").Rows(0).Item("Customer").ToString
            NumOrder.Text = DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0).Item("Date").ToString
            SalesMan.Text = DS.Tables("Stock_F").Rows(0).Item("SalesMan").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0).Item("Note").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0).Item("SP").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString
            Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString
            ' Both the Arabic and the English valid marker map to the first Pay value; anything
            ' else becomes the second.
            If DS.Tables("Stock_F").Rows(0).Item("Pay").ToString = "صالحة" Or DS.Tables("Stock_F").Rows(0).Item("Pay").ToString = "Valid" Then
                Pay.Text = "صالحة"
            Else
                Pay.Text = "تالفة"
            End If
            Me.Text = "مذكرة " & NoInv & " / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
        Else
            ' With no stored record, a new number for code 7 is read into NumB and NumInv, and the
            ' title marks the note as new.
            Read_NumB_Stock_F("7", NumB, NumInv.Text)
            Me.Text = "مذكرة " & NoInv & " / " & Users_UserName & " - جديد - " & NumB
        End If
        DS.Clear()
        ' Majed runs after the header load because its checks read CPay and SDate. dano becomes
        ' True only afterwards, so the SumNumbers calls that follow, made when MR is True or
        ' Users_Check(24) is False, actually total the grid.
        Majed()
        dano = True
        If MR = True Then
            Ref()
            SumNumbers()
        ElseIf Users_Check(24) = False Then
            Ref()
            SumNumbers()
        End If
        ' The labels follow NoInv so the two fields read as warehouse and truck in the same roles
        ' S_Save validates.
        If NoInv = "تحميل" Then
            Label5.Text = "مســتودع التحميل : "
            Label4.Text = "السيارة الشــاحنة : "
        Else
            Label5.Text = "السيارة الشــاحنة : "
            Label4.Text = "مســتودع التفــريغ : "
        End If
    End Sub

    ''' <summary>
    ''' Sets Ok True when no note of code 7 holds NumInv.Text or when the one found is this record
    ''' NumRec, and False when another record holds it. Each provider runs a parameterised query,
    ''' and only the first returned row is checked. Any error also leaves Ok False, which S_Save
    ''' reports as a duplicate number.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [CodeInv] = 7 And [NumInv] = @NumInv"
            GSQLCmd.Parameters.Clear()
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            GDR = GSQLCmd.ExecuteReader()
            GDR.Read()
            If Not GDR.HasRows Then
                Ok = True
            ElseIf GDR("Number") = NumRec Then
                Ok = True
            ElseIf GDR("Number") <> NumRec Then
                Ok = False
            End If
            GDR.Close()
            GSQLCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.Access Then
            ' Access binds positional ? markers, so the parameter name here serves only as a
            ' label.
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [CodeInv] = 7 And [NumInv] = ?"
            AccessCmd.Parameters.Clear()
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            AccessDR = AccessCmd.ExecuteReader()
            AccessDR.Read()
            If Not AccessDR.HasRows Then
                Ok = True
            ElseIf AccessDR("Number") = NumRec Then
                Ok = True
            ElseIf AccessDR("Number") <> NumRec Then
                Ok = False
            End If
            AccessDR.Close()
            AccessCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "Select Number from Stock_F Where CodeInv = 7 And NumInv = @NumInv"
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader()
            MyDR.Read()
            If Not MyDR.HasRows Then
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
