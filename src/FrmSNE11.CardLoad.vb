' Keeps the sales-invoice form's editing, posting lines and record loading in step with its
' controls and the database. pEditGrid opens a combo, text box or date picker over a cell of DG in
' response to a keystroke. Fill_Card resets the form, then loads the Stock_F row numbered NumRec
' into the form fields. Ins_To_Flex2 reads those fields to rebuild the seven paired amount rows of
' DG2. Is_Older sets the shared Ok flag, which reports whether NumInv is already used by a
' different record.
Imports ADODB
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Partial Public Class FrmSNE11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses an editor from the column: Activation_Item(1) shows ACombo1, (2) shows Text1 and (3)
    ''' shows TDate. It then seeds the editor from the cell or from the pressed key.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        ' A failing step is skipped silently, so an editor can open with a partly filled list or
        ' value.
        On Error Resume Next
        ' Columns 18 and above never get an editor.
        If Col >= 18 Then Exit Sub
        ' Enter (13) and Escape (27) share their codes with the Keys values compared here, so both
        ' keys leave the grid untouched.
        If (Asc(KeyCode) <> System.Windows.Forms.Keys.Enter) And (Asc(KeyCode) <> System.Windows.Forms.Keys.Escape) Then
            ' Code 0 (F2) opens the editor on the cell's current value. Any other key opens it
            ' empty and replays the key, so it becomes the first typed character.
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
                ElseIf Col = 5 And Not (Users_Check(11)) Then
                    Read_Text(ACombo1, "Stock_B", "Mensure")
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 6 And Not (Users_Check(11)) Then
                    Read_Text(ACombo1, "Stock_B", "Color")
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 9 And Users_Check(11) Then
                    Read_Type(ACombo1, DG.Item(2, Row).Value)
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 16 Or Col = 17 Then
                    Activation_Item(3)
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = Cell_Date(DG.Item(Col, Row).Value)
                    End If

                Else
                    Activation_Item(2)
                    Text1.Text = DG.Item(Col, Row).Value
                End If

                ' The date picker has no caret, so only the text editors get End to move past the
                ' loaded value.
                If Col <> 16 And Col <> 17 Then
                    SendKeys.Send("{End}")
                End If
            Else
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
                ElseIf Col = 5 And Not (Users_Check(11)) Then
                    Read_Text(ACombo1, "Stock_B", "Mensure")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 6 And Not (Users_Check(11)) Then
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
                        TDate.Value = Cell_Date(DG.Item(Col, Row).Value)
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
    ''' Fills rows 0–6 of DG2 as pairs that put an amount in column 0 on one row and in column 1 on
    ''' another. The pairs are invoice/sales, discount, payment and VAT. Every row gets RMoney in
    ''' column 8 and a description in column 4.
    ''' </summary>
    Private Sub Ins_To_Flex2(ByVal CH As Boolean)
        On Error Resume Next
        With DG2
            ' Audit decides whether VAT sits on top of the total. Example with Total 100, SolOther
            ' 10 and MVAT 15: unchecked gives row 0 = 110 and row 1 = 95; checked gives row 0 =
            ' 125 and row 1 = 110. In both cases, adding the VAT row's 15 to row 1 matches row 0.
            If Audit.Checked = False Then
                .Item(0, 0).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
                .Item(2, 0).Value = SCode.Text
                .Item(3, 0).Value = SName.Text
                .Item(1, 0).Value = ""
                .Item(5, 0).Value = ""
                .Item(8, 0).Value = RMoney.Text
                .Item(9, 0).Value = 0
                .Item(4, 0).Value = "Sales Invoice"
            Else
                .Item(0, 0).Value = Math.Round((Val(Total.Text) + MVAT + Val(SolOther.Text)), Users_Digits)
                .Item(2, 0).Value = SCode.Text
                .Item(3, 0).Value = SName.Text
                .Item(1, 0).Value = ""
                .Item(5, 0).Value = ""
                .Item(8, 0).Value = RMoney.Text
                .Item(9, 0).Value = 0
                .Item(4, 0).Value = "Sales Invoice"
            End If
            If Audit.Checked = False Then
                .Item(1, 1).Value = Math.Round((Val(Total.Text) + Val(SolOther.Text)) - MVAT, Users_Digits)
            Else
                .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
            End If
            ' An account already chosen in column 2 is kept unless CH forces a reset to the user's
            ' default account.
            If .Item(2, 1).Value = "" Or (CH = True) Then
                .Item(2, 1).Value = Users_Code7 ' sell
                .Item(3, 1).Value = Users_Name7
            End If
            .Item(0, 1).Value = ""
            .Item(5, 1).Value = ""
            .Item(8, 1).Value = RMoney.Text
            .Item(9, 1).Value = 0
            .Item(4, 1).Value = "Sales Invoice"


            ' The discount SolH is placed in column 0 against Users_Code4 and in column 1 against
            ' the invoice account SCode.
            .Item(0, 2).Value = SolH.Text
            If .Item(2, 2).Value = "" Or (CH = True) Then
                .Item(2, 2).Value = Users_Code4
                .Item(3, 2).Value = Users_Name4
            End If
            .Item(1, 2).Value = ""
            .Item(5, 2).Value = ""
            .Item(8, 2).Value = RMoney.Text
            .Item(9, 2).Value = 0
            .Item(4, 2).Value = "Discount For Sales Invoice"


            .Item(1, 3).Value = SolH.Text
            .Item(2, 3).Value = SCode.Text
            .Item(3, 3).Value = SName.Text
            .Item(0, 3).Value = ""
            .Item(5, 3).Value = ""
            .Item(8, 3).Value = RMoney.Text
            .Item(9, 3).Value = 0
            .Item(4, 3).Value = "Discount For Sales Invoice"

            .Item(0, 4).Value = SolD.Text
            .Item(5, 4).Value = ""
            .Item(9, 4).Value = 0
            If .Item(2, 4).Value = "" Or (CH = True) Then
                ' Val reads the leading number of TPay. A payment text such as "By Credit" gives
                ' 0, which selects the default account Users_Code1; a numeric text is used as the
                ' account code with no name.
                If Val(TPay.Text) <> 0 Then
                    .Item(2, 4).Value = Val(TPay.Text)
                    .Item(3, 4).Value = ""
                Else
                    .Item(2, 4).Value = Users_Code1 ' Cash
                    .Item(3, 4).Value = Users_Name1
                End If
            End If
            .Item(1, 4).Value = ""
            .Item(8, 4).Value = RMoney.Text
            .Item(4, 4).Value = "Payment For Sales Invoice"

            ' The payment's column-1 row also carries the invoice number in column 5 and the
            ' record number NumRec in column 9.
            .Item(1, 5).Value = SolD.Text
            .Item(5, 5).Value = ""
            .Item(2, 5).Value = SCode.Text
            .Item(3, 5).Value = SName.Text
            .Item(5, 5).Value = NumInv.Text
            .Item(9, 5).Value = NumRec
            .Item(0, 5).Value = ""
            .Item(8, 5).Value = RMoney.Text
            .Item(4, 5).Value = "Payment For Sales"

            If .Item(2, 6).Value = "" Or (CH = True) Then
                .Item(2, 6).Value = Users_Code12 ' VAT
                .Item(3, 6).Value = Users_Name12
            End If
            ' MVAT is posted only while DG shows column 11. Otherwise the VAT row keeps its
            ' account but has no amount.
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
            .Item(4, 6).Value = "VAT For Sales Invoice"


        End With

    End Sub
    ''' <summary>
    ''' Clears the form to new-invoice defaults, then overwrites them from Stock_F when NumRec
    ''' exists. MR also resets the customer, account, currency and sale-price fields. Without MR
    ''' those fields keep their current values for a new record.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        ' These defaults stay in place when the query fails or finds no row.
        SolOther.Text = 0 : SolD.Text = 0 : PayTime.Text = 0
        Pay.Text = "Valid" : SP.Checked = False : Note.Text = "" : Discount.Text = 0
        PayE = "Cash" : dano = False : SDate.Value = Now.Date
        Audit.Checked = Not (Users_EmpChk(95))
        Send = False : NumB = 0 : NumInv.Text = "" : NumOrder.Text = ""
        SolH.Text = 0 : SolPay.Text = 0 : SalesMan.Text = Users_UserName
        CodeR = "" : NumQ = 0
        CPay = 0
        If MR = True Then
            SolM.Text = Users_SolM1 : TPay.Text = "By Credit" : NCustomer = 0 : CCode.Text = "" : Customer.Text = ""
            SMoney.Text = Users_Money1 : RMoney.Text = Users_RmzMoney1 : NumCode = 0 : SCode.Text = "" : SName.Text = "" : TSale.Text = Users_SalePriceE
        End If
        ' Under Resume Next, clearing Err first makes the check below reflect only the query. On
        ' failure the form keeps the defaults and the totals are not refreshed.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub
        ' A found row fills every field. An empty result means a new invoice.
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            NumB = DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0).Item("CPay").ToString
            PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
            MSolM = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            NumQ = DS.Tables("Stock_F").Rows(0).Item("NumRec").ToString
            NoInv = DS.Tables("Stock_F").Rows(0).Item("NoInvE").ToString
            NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
            NumOrder.Text = DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString
            SDate.Value = CDate(DS.Tables("Stock_F").Rows(0).Item("Date").ToString)
            NumCode = DS.Tables("Stock_F").Rows(0).Item("NumCode").ToString
            SName.Text = DS.Tables("Stock_F").Rows(0).Item("Name").ToString
            SCode.Text = DS.Tables("Stock_F").Rows(0).Item("Code").ToString
            NCustomer = DS.Tables("Stock_F").Rows(0).Item("NCustomer").ToString
            Customer.Text = DS.Tables("Stock_F").Rows(0).Item("Customer").ToString
            CCode.Text = DS.Tables("Stock_F").Rows(0).Item("CCode").ToString
            TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPayE").ToString
            TSale.Text = DS.Tables("Stock_F").Rows(0).Item("TSaleE").ToString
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
            ' The stored text values are converted implicitly to Boolean for SP, Audit and Send.
            SP.Checked = DS.Tables("Stock_F").Rows(0).Item("SP").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString
            Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString
            ' Either of two stored spellings shows as Valid; any other value, including an empty
            ' one, shows as InValid.
            If DS.Tables("Stock_F").Rows(0).Item("Pay").ToString = "صالحة" Or DS.Tables("Stock_F").Rows(0).Item("Pay").ToString = "Valid" Then
                Pay.Text = "Valid"
            Else
                Pay.Text = "InValid"
            End If
            Me.Text = "Sales Invoice / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
        Else
            ' For a new invoice Read_NumB_Stock_F is given "0", NumB and NumInv.Text, and the
            ' title shows "New" with NumB.
            Read_NumB_Stock_F("0", NumB, NumInv.Text)
            Me.Text = "Sales Invoice / " & Users_UserName & " - New - " & NumB
        End If
        ' The rows are already copied into controls, so the shared DS is emptied for its next
        ' query.
        DS.Clear()
        Majed()
        ' dano stays False while the fields are being filled and turns True only after Garsarex
        ' has run.
        dano = True
        ' Grids and sums are always refreshed after a reset with MR. Otherwise they are refreshed
        ' only while Users_Check(11)… more precisely Users_Check(24) is False.
        If MR = True Then
            Ref(1) : Ref(2) : SumNumbers(1, False) : SumNumbers(2, False)
        Else
            If Users_Check(24) = False Then
                Ref(1) : Ref(2) : SumNumbers(1, False) : SumNumbers(2, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets Ok to True when no Stock_F row with CodeInv 0 or 8 has this NumInv, or when the
    ''' matching row is the current record NumRec. Otherwise Ok is set to False. Callers read Ok
    ''' afterwards.
    ''' </summary>
    Private Sub Is_Older()
        ' Any database error, such as a closed connection or a Number that cannot be compared,
        ' sets Ok to False.
        On Error GoTo Is_Older_Err
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where ([CodeInv] = 0 Or [CodeInv] = 8) And [NumInv] = @NumInv"
            GSQLCmd.Parameters.Clear()
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            GDR = GSQLCmd.ExecuteReader
            ' Only the first matching row is compared. With two matches where the first is NumRec,
            ' Ok is still True.
            GDR.Read()
            If GDR.HasRows = False Then
                Ok = True
            Else
                ' Example: NumInv "15" found on record 40 while NumRec is 40 gives True; found on
                ' record 41 gives False.
                If GDR("Number") = NumRec Then
                    Ok = True
                ElseIf GDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            GDR.Close()
            GSQLCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where ([CodeInv] = 0 Or [CodeInv] = 8) And [NumInv] = @NumInv"
            AccessCmd.Parameters.Clear()
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows = False Then
                Ok = True
            Else
                If AccessDR("Number") = NumRec Then
                    Ok = True
                ElseIf AccessDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            AccessDR.Close()
            AccessCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "Select Number from Stock_F Where (CodeInv = 0 Or CodeInv = 8) And NumInv = @NumInv"
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows = False Then
                Ok = True
            Else
                If MyDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf MyDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            MyDR.Close()
            MySQLCmd.Parameters.Clear()
        End If
        ' If DatabaseType matches none of the three branches, Ok keeps its previous value.
        Exit Sub
Is_Older_Err:
        Ok = False
    End Sub
End Class
