' Loads and edits a delivery note card. pEditGrid opens an editor over a cell of DG, and Fill_Card
' fills the header controls from the Stock_F row numbered NumRec. Ins_To_Flex2 writes the seven
' fixed entry rows of DG2 from those header values, and Is_Older sets Ok to tell whether the
' note's number is free. Fill_Card sets dano False on entry and True only after loading, so
' handlers that test dano stay idle while its fields change. NumRec, NoInv, MVAT and Ok are shared
' among these methods and the form's event handlers.
Partial Public Class FrmSNE13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens an editor for cell (Col, Row) of DG in response to KeyCode: the combo box ACombo1 for
    ''' list-backed columns, Text1 for free text and TDate for the two date columns.
    ''' Activation_Item(1), (2) or (3) comes before each. Enter and Escape open nothing.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        ' كود لتحرير الخلايا
        On Error Resume Next
        ' Columns 18 and above are never edited here.
        If Col >= 18 Then Exit Sub
        If Not Asc(KeyCode) = 13 And Not Asc(KeyCode) = 27 Then
            ' Code 0 (F2) loads the cell's current value into the editor. Every other key starts an
            ' empty editor and replays the key into it.
            If Asc(KeyCode) = 0 Then ' Key F2
                ' Column 0 lists stores from Read_Stock and column 1 lists groups from
                ' Read_SGroup, the same way in both the F2 and the typed-key branch.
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
                ElseIf Col = 5 And Not Users_Check(11) Then
                    Read_Text(ACombo1, "Stock_B", "Mensure")
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 6 And Not Users_Check(11) Then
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
                        TDate.Value = DG.Item(Col, Row).Value
                    End If
                Else
                    Activation_Item(2)
                    Text1.Text = DG.Item(Col, Row).Value
                End If
                ' {End} puts the caret after the loaded text so typing appends to it; the date
                ' picker has no caret and is skipped.
                If Not Col = 16 And Not Col = 17 Then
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
                ElseIf Col = 4 And Not Asc(KeyCode) = 22 Then
                    Activation_Item(2)
                    ' Any other key in column 4 is written straight into Text1 instead of being
                    ' replayed with SendKeys, with the caret placed after it.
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
                ElseIf Col = 5 And Not Users_Check(11) Then
                    Read_Text(ACombo1, "Stock_B", "Mensure")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 6 And Not Users_Check(11) Then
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
                        TDate.Value = DG.Item(Col, Row).Value
                    End If
                Else
                    ' Every remaining column gets an empty text editor with the key replayed into
                    ' it, so typing replaces the old value.
                    Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                    SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the first seven rows of DG2 as three pairs of opposing entries plus a VAT row. Rows 0
    ''' and 1 hold the sale amount, 2 and 3 the discount SolH, 4 and 5 the payment SolD, and row 6
    ''' the VAT. Amounts go in column 0 or 1, account code and name in 2 and 3, a description in 4
    ''' and the currency in 8. With CH True the default accounts in rows 1, 2, 4 and 6 are
    ''' rewritten. With CH False they are set only where the code cell is empty, so a chosen account
    ''' survives.
    ''' </summary>
    Private Sub Ins_To_Flex2(ByVal CH As Boolean)
        '  ادخال سجل الفاتورة في الجدول
        On Error Resume Next
        With DG2
            ' With Audit checked, MVAT is added: Total 1000, SolOther 50 and MVAT 140 give 1190
            ' here. If column 11 of DG is visible, row 1 then gets 1050 and row 6 credits 140.
            ' Otherwise row 1 gets 1190 and row 6 stays blank.
            If Not Audit.Checked Then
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
            .Item(4, 0).Value = "Products Out"

            ' Row 1 repeats the row 0 amount in column 1, less any VAT that row 6 credits, so both
            ' sides of the sale entry stay equal.
            If Not Audit.Checked Then
                .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
            Else
                .Item(1, 1).Value = Math.Round(Val(Total.Text) + If(DG.Columns(11).Visible, 0, MVAT) + Val(SolOther.Text), Users_Digits)
            End If
            If .Item(2, 1).Value = "" Or CH Then
                .Item(2, 1).Value = Users_Code10
                .Item(3, 1).Value = Users_Name10
            End If
            .Item(0, 1).Value = ""
            .Item(5, 1).Value = ""
            .Item(8, 1).Value = RMoney.Text
            .Item(9, 1).Value = 0
            .Item(4, 1).Value = "Products Out"

            .Item(0, 2).Value = SolH.Text
            If .Item(2, 2).Value = "" Or CH Then
                .Item(2, 2).Value = Users_Code4
                .Item(3, 2).Value = Users_Name4
            End If
            .Item(1, 2).Value = ""
            .Item(5, 2).Value = ""
            .Item(8, 2).Value = RMoney.Text
            .Item(9, 2).Value = 0
            .Item(4, 2).Value = "Discount For Products Out"

            .Item(1, 3).Value = SolH.Text
            ' Rows 3 and 5 post against the account on the card, SCode and SName.
            .Item(2, 3).Value = SCode.Text
            .Item(3, 3).Value = SName.Text
            .Item(0, 3).Value = ""
            .Item(5, 3).Value = ""
            .Item(8, 3).Value = RMoney.Text
            .Item(9, 3).Value = 0
            .Item(4, 3).Value = "Discount For Products Out"

            .Item(0, 4).Value = SolD.Text
            .Item(5, 4).Value = ""
            .Item(9, 4).Value = 0
            If .Item(2, 4).Value = "" Or CH Then
                ' When TPay holds a nonzero number, it is used as the payment account code with a
                ' blank name. A text such as "By Credit" gives Val 0 and falls back to the
                ' Users_Code1 account.
                If Not Val(TPay.Text) = 0 Then
                    .Item(2, 4).Value = Val(TPay.Text)
                    .Item(3, 4).Value = ""
                Else
                    .Item(2, 4).Value = Users_Code1
                    .Item(3, 4).Value = Users_Name1
                End If
            End If
            .Item(1, 4).Value = ""
            .Item(8, 4).Value = RMoney.Text
            .Item(4, 4).Value = "Payment For Products Out"
            .Item(1, 5).Value = SolD.Text
            .Item(5, 5).Value = ""
            .Item(2, 5).Value = SCode.Text
            .Item(3, 5).Value = SName.Text
            .Item(5, 5).Value = NumInv.Text
            ' Row 5 carries NumRec in column 9; every other row gets 0 there.
            .Item(9, 5).Value = NumRec
            .Item(0, 5).Value = ""
            .Item(8, 5).Value = RMoney.Text
            .Item(4, 5).Value = "Payment For Products Out"
            If .Item(2, 6).Value = "" Or CH Then
                .Item(2, 6).Value = Users_Code12
                .Item(3, 6).Value = Users_Name12
            End If
            ' The VAT amount is posted only when DG column 11 is visible, matching the rule used
            ' for row 1.
            If DG.Columns(11).Visible Then
                .Item(0, 6).Value = ""
                .Item(1, 6).Value = MVAT
            Else
                .Item(0, 6).Value = ""
                .Item(1, 6).Value = ""
            End If
            .Item(5, 6).Value = ""
            .Item(8, 6).Value = RMoney.Text
            .Item(9, 6).Value = 0
            .Item(4, 6).Value = "VAT For Products Out"
        End With
    End Sub

    ''' <summary>
    ''' Resets the card, then loads the Stock_F row whose Number is NumRec. MR True also resets
    ''' currency, customer, account, payment type and price list, which a loaded row then
    ''' overwrites. It ends by refreshing the grids and totals through Ref and SumNumbers.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        ' تعبئة البطاقة بالبيانات
        On Error Resume Next
        SolOther.Text = 0 : SolD.Text = 0 : PayTime.Text = 0
        Pay.Text = "Valid" : SP.Checked = False : Note.Text = ""
        Discount.Text = 0
        ' dano stays False until loading is done, so the TextChanged and SelectedIndexChanged
        ' handlers that test it skip recalculating while these fields are set.
        PayE = "Cash" : dano = False
        ' Audit starts checked unless Users_EmpChk(95) is set.
        SDate.Value = Now.Date : Audit.Checked = Not Users_EmpChk(95)
        Send = False : NumB = 0
        NumInv.Text = "" : NumOrder.Text = ""
        SolH.Text = 0 : SolPay.Text = 0
        SalesMan.Text = Users_UserName
        CodeR = "" : NumQ = 0 : CPay = 0
        If MR Then
            SolM.Text = Users_SolM1
            TPay.Text = "By Credit"
            NCustomer = 0 : CCode.Text = "" : Customer.Text = ""
            SMoney.Text = Users_Money1 : RMoney.Text = Users_RmzMoney1
            NumCode = 0 : SCode.Text = "" : SName.Text = ""
            TSale.Text = Users_SalePriceE
        End If
        ' Err is cleared first so the check after the read sees only an error raised by that read
        ' under On Error Resume Next. On such an error the method returns with the reset values
        ' and dano still False.
        Err.Clear()
        Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub
        ' Only row 0 of the result is read.
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            NumB = DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0).Item("CPay").ToString
            PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
            MSolM = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            NumQ = DS.Tables("Stock_F").Rows(0).Item("NumRec").ToString
            NoInv = DS.Tables("Stock_F").Rows(0).Item("NoInvE").ToString
            NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
            NumOrder.Text = DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0).Item("Date").ToString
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
            ' Setting a ListBox's Text selects the item with that text, so LRMoney and LSolM point
            ' at the loaded currency's entries.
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
            ' Either listed spelling of the stored status shows Valid; any other value, including
            ' an empty one, shows InValid.
            If DS.Tables("Stock_F").Rows(0).Item("Pay").ToString = "صالحة" Or DS.Tables("Stock_F").Rows(0).Item("Pay").ToString = "Valid" Then
                Pay.Text = "Valid"
            Else
                Pay.Text = "InValid"
            End If
            Text = "Delivery Note / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & _
                    DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
        Else : Read_NumB_Stock_F(NoInv, NumB, NumInv.Text)
            Text = "Delivery Note / " & Users_UserName & " - New - " & NumB
        End If
        ' Clears the rows from the shared DS so the next Read_To_DataSet into it does not see
        ' these.
        DS.Clear()
        Majed()
        dano = True
        If MR Then
            Ref(1) : Ref(2) : SumNumbers(1, False) : SumNumbers(2, False)
        Else
            ' When MR is False and Users_Check(24) is set, Ref and SumNumbers are skipped.
            If Not Users_Check(24) Then
                Ref(1) : Ref(2) : SumNumbers(1, False) : SumNumbers(2, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets Ok to True when no Stock_F row has this NoInv and NumInv.Text, or when the first row
    ''' read is the note being edited (Number = NumRec). A row of another note sets it False.
    ''' Example: editing note 57 with number 100, a match of 57 gives True and a match of 60 gives
    ''' False.
    ''' </summary>
    Private Sub Is_Older()
        '  هل الفاتورة مكررة ؟
        On Error Resume Next
        ' For any other DatabaseType Ok keeps whatever value it had before this call; if the
        ' query fails, Ok is False.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInvE] = @NoInvE And [NumInv] = @NumInv"
            GSQLCmd.Parameters.Clear()
            ' If(NoInv, "") sends an empty string when NoInv is Nothing.
            GSQLCmd.Parameters.AddWithValue("@NoInvE", If(NoInv, ""))
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            Ok = False : GDR = GSQLCmd.ExecuteReader : GDR.Read()
            If Not GDR.HasRows Then
                Ok = Not GDR.HasRows
            ElseIf GDR.Item("Number") = NumRec Then
                Ok = GDR.Item("Number") = NumRec
            ElseIf GDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            GDR.Close()
            GSQLCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.Access Then
            ' Access binds ? placeholders by position, so parameters must be added in the query's
            ' order; their names are not used for matching.
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInvE] = ? And [NumInv] = ?"
            AccessCmd.Parameters.Clear()
            AccessCmd.Parameters.AddWithValue("@NoInvE", If(NoInv, ""))
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            Ok = False : AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
            If Not AccessDR.HasRows Then
                Ok = Not AccessDR.HasRows
            ElseIf AccessDR.Item("Number") = NumRec Then
                Ok = AccessDR.Item("Number") = NumRec
            ElseIf AccessDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            AccessDR.Close()
            AccessCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "Select Number from Stock_F Where NoInvE = @NoInvE And NumInv = @NumInv"
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NoInvE", If(NoInv, ""))
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            Ok = False : MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
            If Not MyDR.HasRows Then
                Ok = Not MyDR.HasRows
            ElseIf MyDR.Item("Number") = NumRec Then
                Ok = MyDR.Item("Number") = NumRec
            ElseIf MyDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            MyDR.Close()
            MySQLCmd.Parameters.Clear()
        End If
    End Sub

End Class
