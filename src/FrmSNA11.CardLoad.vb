' Loads a sales invoice record into the form, seeds the seven-row posting grid DG2 from the
' invoice figures, opens the right in-cell editor for the item grid DG, and checks that an invoice
' number is unique. Fill_Card resets the header controls and reads the Stock_F row for NumRec. It
' then sets the shared dano flag True, which re-enables the change handlers that recalculate
' through Ref and SumNumbers. Ins_To_Flex2 reads Total, SolOther, SolH, SolD, MVAT and the user
' default accounts, so it reflects whatever those hold when it runs. Is_Older reports its result
' through the shared Ok field rather than a return value.
Imports ADODB

Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Partial Public Class FrmSNA11
    Inherits System.Windows.Forms.Form

#Region "DECLARATION"

#End Region


#Region "ADDGRID"

    ''' <summary>
    ''' Opens the floating editor for cell (Col, Row) of DG, chosen by Activation_Item: (1) for
    ''' ACombo1 with a list from the database, (2) for the free-text Text1, or (3) for the TDate
    ''' picker. Columns 18 and above are never edited. Users_Check(11) decides what columns 5, 6, 7
    ''' and 9 get. With it set, column 5 lists serials for the item in column 2, and 6 and 7 list
    ''' Mensure and Color. Without it, 5 and 6 list Mensure and Color, and 7 and 9 fall through to
    ''' the text box.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Col >= 18 Then Exit Sub
        ' Character codes 13 and 27 (ASCII Enter and Escape) are ignored. Code 0 (F2) opens the
        ' editor on the cell's current value. Any other key opens it empty and replays the key
        ' into it.
        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
            ' F2 path: the editor is loaded with the cell's current text instead of starting
            ' empty.
            If Asc(KeyCode) = 0 Then
                If Col = 0 Then
                    Read_Stock(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 1 Then
                    Read_SGroup(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 5 And Users_Check(11) Then
                    Read_Serial(ACombo1, DG.Item(2, Row).Value)
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 6 And Users_Check(11) Then
                    Read_Text(ACombo1, "Stock_B", "Mensure")
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 7 And Users_Check(11) Then
                    Read_Text(ACombo1, "Stock_B", "Color")
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 5 And Users_Check(11) = False Then
                    Read_Text(ACombo1, "Stock_B", "Mensure")
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 6 And Users_Check(11) = False Then
                    Read_Text(ACombo1, "Stock_B", "Color")
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 9 And Users_Check(11) Then
                    Read_Type(ACombo1, DG.Item(2, Row).Value)
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 16 Or Col = 17 Then
                    Activation_Item(3)
                    ' An empty date cell starts the picker at the invoice date SDate; otherwise
                    ' the stored text is parsed with CDate.
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = CDate(DG.Item(Col, Row).Value)
                    End If
                Else
                    Activation_Item(2)
                    Text1.Text = DG.Item(Col, Row).Value
                End If
                ' {End} puts the caret after the loaded text so typing appends to it; the date
                ' picker has no caret, so it is skipped.
                If Col <> 16 And Col <> 17 Then SendKeys.Send("{End}")
            Else
                ' Typed-key path: the editor starts empty and SendKeys replays the keystroke, so
                ' the first character lands in the editor rather than in the grid.
                If Col = 0 Then
                    Read_Stock(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 1 Then
                    Read_SGroup(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 4 And Asc(KeyCode) = 22 Then
                    Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                    SendKeys.Send("{End}")
                ElseIf Col = 4 And Asc(KeyCode) <> 22 Then
                    Activation_Item(2)
                    Text1.Text = KeyCode
                    Text1.SelectionStart = Text1.Text.Length
                ElseIf Col = 5 And Users_Check(11) Then
                    Read_Serial(ACombo1, DG.Item(2, Row).Value)
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 6 And Users_Check(11) Then
                    Read_Text(ACombo1, "Stock_B", "Mensure")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 7 And Users_Check(11) Then
                    Read_Text(ACombo1, "Stock_B", "Color")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 5 And Users_Check(11) = False Then
                    Read_Text(ACombo1, "Stock_B", "Mensure")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 6 And Users_Check(11) = False Then
                    Read_Text(ACombo1, "Stock_B", "Color")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 9 And Users_Check(11) Then
                    Read_Type(ACombo1, DG.Item(2, Row).Value)
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 16 Or Col = 17 Then
                    Activation_Item(3)
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = CDate(DG.Item(Col, Row).Value)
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


#Region "Fill"

    ''' <summary>
    ''' Fills DG2 rows 0 to 6 as pairs of entries. Each amount goes in column 0 of one row and
    ''' column 1 of its partner, with columns 2 and 3 for account code and name, 4 for a description
    ''' and 8 for the currency symbol from RMoney. Rows 0 and 1 carry the invoice total, 2 and 3 the
    ''' discount SolH, 4 and 5 the paid amount SolD, and row 6 the VAT MVAT. CH True overwrites the
    ''' accounts on rows 1, 2, 4 and 6 with user defaults; with CH False they are filled only when
    ''' empty, so a chosen account survives recalculation.
    ''' </summary>
    Private Sub Ins_To_Flex2(ByVal CH As Boolean)
        On Error Resume Next
        With DG2
            ' Example: Total 100, SolOther 5, MVAT 15. With Audit unchecked, row 0 gets 105 and
            ' row 1 gets 105 - 15 = 90, which with 15 on row 6 matches 105. With Audit checked,
            ' row 0 gets 120 and row 1 gets 105, again matching once row 6 holds 15.
            If Audit.Checked = False Then
                .Item(0, 0).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
            Else
                .Item(0, 0).Value = Math.Round(Val(Total.Text) + MVAT + Val(SolOther.Text), Users_Digits)
            End If

            .Item(2, 0).Value = SCode.Text
            .Item(3, 0).Value = SName.Text
            .Item(1, 0).Value = ""
            .Item(5, 0).Value = ""
            .Item(8, 0).Value = RMoney.Text
            .Item(9, 0).Value = 0
            .Item(4, 0).Value = "فاتورة مبيعات"


            If Audit.Checked = False Then
                .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text) - MVAT, Users_Digits)
            Else
                .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
            End If

            If .Item(2, 1).Value = "" Or CH = True Then
                .Item(2, 1).Value = Users_Code7
                .Item(3, 1).Value = Users_Name7
            End If

            .Item(0, 1).Value = ""
            .Item(5, 1).Value = ""
            .Item(8, 1).Value = RMoney.Text
            .Item(9, 1).Value = 0
            .Item(4, 1).Value = "فاتورة مبيعات"


            .Item(0, 2).Value = SolH.Text
            If .Item(2, 2).Value = "" Or CH = True Then
                .Item(2, 2).Value = Users_Code4
                .Item(3, 2).Value = Users_Name4
            End If

            .Item(1, 2).Value = ""
            .Item(5, 2).Value = ""
            .Item(8, 2).Value = RMoney.Text
            .Item(9, 2).Value = 0
            .Item(4, 2).Value = "حسم عن فاتورة مبيعات"


            .Item(1, 3).Value = SolH.Text
            .Item(2, 3).Value = SCode.Text
            .Item(3, 3).Value = SName.Text
            .Item(0, 3).Value = ""
            .Item(5, 3).Value = ""
            .Item(8, 3).Value = RMoney.Text
            .Item(9, 3).Value = 0
            .Item(4, 3).Value = "حسم عن فاتورة مبيعات"

            .Item(0, 4).Value = SolD.Text
            .Item(5, 4).Value = ""
            .Item(9, 4).Value = 0
            ' A non-zero numeric TPay is used as the account code of the payment row, with the
            ' name left blank; otherwise Users_Code1 and Users_Name1 are used.
            If .Item(2, 4).Value = "" Or CH = True Then

                If Val(TPay.Text) <> 0 Then
                    .Item(2, 4).Value = Val(TPay.Text)
                    .Item(3, 4).Value = ""
                Else
                    .Item(2, 4).Value = Users_Code1
                    .Item(3, 4).Value = Users_Name1
                End If

            End If
            .Item(1, 4).Value = ""
            .Item(8, 4).Value = RMoney.Text
            .Item(4, 4).Value = "دفعة نقدية عن فاتورة مبيعات"

            .Item(1, 5).Value = SolD.Text
            .Item(5, 5).Value = ""
            .Item(2, 5).Value = SCode.Text
            .Item(3, 5).Value = SName.Text
            ' Column 5 was cleared above and now receives the invoice number, and column 9
            ' receives NumRec. This makes row 5 the only row carrying invoice references; every
            ' other row has column 9 at 0.
            .Item(5, 5).Value = NumInv.Text
            .Item(9, 5).Value = NumRec
            .Item(0, 5).Value = ""
            .Item(8, 5).Value = RMoney.Text
            .Item(4, 5).Value = "دفعة نقدية عن فاتورة مبيعات"


            If .Item(2, 6).Value = "" Or CH = True Then
                .Item(2, 6).Value = Users_Code12
                .Item(3, 6).Value = Users_Name12
            End If

            ' The VAT amount is posted only while DG's column 11 is visible; otherwise row 6
            ' carries no amount on either side.
            If DG.Columns(11).Visible = True Then
                .Item(0, 6).Value = ""
                .Item(1, 6).Value = MVAT
            Else
                .Item(0, 6).Value = ""
                .Item(1, 6).Value = ""
            End If

            .Item(5, 6).Value = ""
            .Item(8, 6).Value = RMoney.Text
            .Item(9, 6).Value = 0
            .Item(4, 6).Value = "ضريبة القيمة المضافة عن فاتورة مبيعات"

        End With
    End Sub


    ''' <summary>
    ''' Resets the header controls, then loads the Stock_F row whose Number equals NumRec. MR True
    ''' also resets account, customer, currency and price fields to user defaults and always
    ''' refreshes both grids and summaries. MR False keeps those fields and refreshes only when
    ''' Users_Check(24) is off. When no row exists, the invoice is treated as new.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        SolOther.Text = 0
        SolD.Text = 0
        PayTime.Text = 0
        Pay.Text = "صالحة"
        SP.Checked = False
        Note.Text = ""
        Discount.Text = 0
        PayE = "Cash"
        ' dano stays False during the load, so handlers that test it skip their recalculations
        ' while fields are assigned one by one.
        dano = False
        SDate.Value = Now.Date
        Audit.Checked = Not Users_EmpChk(95)
        Send = False
        NumB = 0
        NumInv.Text = ""
        NumOrder.Text = ""
        SolH.Text = 0
        SolPay.Text = 0
        SalesMan.Text = Users_UserName
        CodeR = ""
        NumQ = 0
        CPay = 0
        If MR = True Then
            SolM.Text = Users_SolM1
            TPay.Text = "على الحساب"
            NCustomer = 0
            CCode.Text = ""
            Customer.Text = ""
            SMoney.Text = Users_Money1
            RMoney.Text = Users_RmzMoney1
            NumCode = 0
            SCode.Text = ""
            SName.Text = ""
            TSale.Text = Users_SalePrice
        End If
        Err.Clear()
        ' A failed read exits before dano is set back to True, leaving the dano-gated handlers
        ' inactive.
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            ' ToString turns a NULL column into an empty string before it is assigned.
            NumB = DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0).Item("CPay").ToString
            PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
            MSolM = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            NumQ = DS.Tables("Stock_F").Rows(0).Item("NumRec").ToString
            NoInv = DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString
            NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
            NumOrder.Text = DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0).Item("Date").ToString
            NumCode = DS.Tables("Stock_F").Rows(0).Item("NumCode").ToString
            SName.Text = DS.Tables("Stock_F").Rows(0).Item("Name").ToString
            ' SCode is assigned after SName. Its change handler looks up the account and
            ' overwrites Discount, TSale, TPay, CCode and Customer, so those fields are read from
            ' the record again below and the stored values win.
            SCode.Text = DS.Tables("Stock_F").Rows(0).Item("Code").ToString
            NCustomer = DS.Tables("Stock_F").Rows(0).Item("NCustomer").ToString
            Customer.Text = DS.Tables("Stock_F").Rows(0).Item("Customer").ToString
            CCode.Text = DS.Tables("Stock_F").Rows(0).Item("CCode").ToString
            TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPay").ToString
            TSale.Text = DS.Tables("Stock_F").Rows(0).Item("TSale").ToString
            SMoney.Text = DS.Tables("Stock_F").Rows(0).Item("Money").ToString
            RMoney.Text = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString
            SolM.Text = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            LRMoney.Text = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString
            LSolM.Text = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            Discount.Text = DS.Tables("Stock_F").Rows(0).Item("Discount").ToString
            PayTime.Text = DS.Tables("Stock_F").Rows(0).Item("PayTime").ToString
            SolH.Text = DS.Tables("Stock_F").Rows(0).Item("SolH").ToString
            SolOther.Text = DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString
            SolD.Text = DS.Tables("Stock_F").Rows(0).Item("SolD").ToString
            SolPay.Text = DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString
            SalesMan.Text = DS.Tables("Stock_F").Rows(0).Item("SalesMan").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0).Item("Note").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0).Item("SP").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString
            Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString
            ' Both the Arabic and the English spelling of the valid status map to the Arabic one;
            ' any other stored value shows the damaged status.
            If DS.Tables("Stock_F").Rows(0).Item("Pay").ToString = "صالحة" Or _
            DS.Tables("Stock_F").Rows(0).Item("Pay").ToString = "Valid" Then
                Pay.Text = "صالحة"
            Else
                Pay.Text = "تالفة"
            End If
            Me.Text = "فاتورة المبيعات / " & _
            DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & _
            DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
        Else
            ' For a new invoice, Read_NumB_Stock_F is given NumB and NumInv.Text, and the NumB it
            ' leaves is shown in the title.
            Read_NumB_Stock_F("0", NumB, NumInv.Text)
            Me.Text = "فاتورة المبيعات / " & Users_UserName & " - جديد - " & NumB
        End If
        ' DS is emptied once its values have been copied into the controls.
        DS.Clear()
        Majed()
        dano = True
        If MR = True Then
            Ref(1)
            Ref(2)
            SumNumbers(1, False)
            SumNumbers(2, False)
        Else
            If Users_Check(24) = False Then
                Ref(1)
                Ref(2)
                SumNumbers(1, False)
                SumNumbers(2, False)
            End If
        End If
    End Sub

#End Region


#Region "Deteils"

#Region "Is_Older"
    ''' <summary>
    ''' Sets Ok True when NumInv.Text is used by no invoice with CodeInv 0 or 8, or only by the
    ''' record NumRec itself; sets Ok False when another record holds it. The same query runs on
    ''' whichever connection DatabaseType selects. If none of the three types matches, Ok keeps its
    ''' previous value.
    ''' </summary>
    Private Sub Is_Older()
        On Error GoTo Is_Older_Err
        ' If the query fails, Ok is set False and the number does not pass the check.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where ([CodeInv] = 0" & _
            " Or [CodeInv] = 8) And [NumInv] = @NumInv"
            GSQLCmd.Parameters.Clear()
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            GDR = GSQLCmd.ExecuteReader
            ' Only the first row returned is compared with NumRec.
            GDR.Read()
            If Not GDR.HasRows Then
                Ok = True
            ElseIf GDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf GDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            ' The reader is closed and the parameters cleared so the shared command and connection
            ' can run the next query.
            GDR.Close()
            GSQLCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.Access Then
            ' OleDb binds ? placeholders by position, so the parameter name here does not matter
            ' and only the order binds the value.
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where ([CodeInv] = 0" & _
                        " Or [CodeInv] = 8) And [NumInv] = ?"
            AccessCmd.Parameters.Clear()
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If Not AccessDR.HasRows Then
                Ok = True
            ElseIf AccessDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf AccessDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            AccessDR.Close()
            AccessCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "Select Number from Stock_F Where (CodeInv = 0" & _
            " Or CodeInv = 8) And NumInv = @NumInv"
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If Not MyDR.HasRows Then
                Ok = True
            ElseIf MyDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf MyDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            MyDR.Close()
            MySQLCmd.Parameters.Clear()
        End If
        ' Leaves before the label so the normal path does not fall into the error branch.
        Exit Sub
Is_Older_Err:
        Ok = False
    End Sub
#End Region

#End Region

End Class
