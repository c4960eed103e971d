' Loads a stock issue card from Stock_F into the form and prepares its item grid DG and journal
' grid DG2. Fill_Card resets the header to a blank card and then overlays the Stock_F row whose
' Number is NumRec, so NumRec must be set before it runs. pEditGrid opens the right editor for a
' DG cell. Ins_To_Flex2 builds seven paired journal lines from the header totals. Is_Older checks
' whether the NoInv/NumInv pair is free for this card. All of these share form state such as
' NumRec, NoInv, NumB, MVAT and the Users_ settings, and run under On Error Resume Next, so a
' failing statement is skipped instead of ending the method.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Partial Public Class FrmSNA13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the editor for cell (Col, Row) of DG. A KeyCode with character code 0 means no
    ''' character was typed, so the editor is seeded with the cell's current value. Any other
    ''' character starts an empty editor and replays the key into it through SendKeys. Enter and
    ''' Escape open nothing, and columns 18 and above are never edited here.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        ' اظهار الإدخال في شبكة العرض
        If Col >= 18 Then Exit Sub

        ' Keys.Enter and Keys.Escape are compared with the character code, so a KeyCode of Chr(13)
        ' or Chr(27) falls through without opening an editor.
        If Asc(KeyCode) <> Keys.Enter And Asc(KeyCode) <> Keys.Escape Then
            If Asc(KeyCode) = 0 Then
                ' Combo columns first fill ACombo1 with a Read_ call and then use
                ' Activation_Item(1). Text columns use Activation_Item(2) with Text1, and date
                ' columns use Activation_Item(3) with TDate.
                If Col = 0 Then
                    Read_Stock(ACombo1) : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 1 Then
                    Read_SGroup(ACombo1) : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 5 And Users_Check(11) Then
                    Read_Serial(ACombo1, DG.Item(2, Row).Value) : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 6 And Users_Check(11) Then
                    Read_Text(ACombo1, "Stock_B", "Mensure") : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 7 And Users_Check(11) Then
                    Read_Text(ACombo1, "Stock_B", "Color") : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 5 And Not Users_Check(11) Then
                    Read_Text(ACombo1, "Stock_B", "Mensure") : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 6 And Not Users_Check(11) Then
                    Read_Text(ACombo1, "Stock_B", "Color") : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 9 And Users_Check(11) Then
                    Read_Type(ACombo1, DG.Item(2, Row).Value) : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 16 Or Col = 17 Then
                    ' An empty date cell, as on a new row, opens the picker on the card date
                    ' SDate; otherwise the cell text is assigned to TDate.Value by implicit
                    ' conversion.
                    Activation_Item(3)
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = DG.Item(Col, Row).Value
                    End If
                Else
                    Activation_Item(2) : Text1.Text = DG.Item(Col, Row).Value
                End If
                ' {End} puts the caret after the seeded text so typing appends to it; the date
                ' picker is left out because it has no text caret.
                If Col <> 16 And Col <> 17 Then
                    ' ارسال كود اظغطة
                    SendKeys.Send("{End}")
                End If
            Else
                If Col = 0 Then
                    ' The list is filled before the combo is cleared, so the replayed key searches
                    ' or types into a populated ACombo1.
                    Read_Stock(ACombo1) : Activation_Item(1) : ACombo1.Text = ""
                    ' ارسال كود اظغطة
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 1 Then
                    Read_SGroup(ACombo1) : Activation_Item(1) : ACombo1.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 4 And Asc(KeyCode) = 22 Then
                    Activation_Item(2) : Text1.Text = ""
                    ' ارسال كود اظغطة
                    SendKeys.Send(SendKeyText(KeyCode)) : SendKeys.Send("{End}")
                ElseIf Col = 4 And Asc(KeyCode) <> 22 Then
                    Activation_Item(2) : Text1.Text = KeyCode : Text1.SelectionStart = Text1.Text.Length
                ElseIf Col = 5 And Users_Check(11) Then
                    Read_Serial(ACombo1, DG.Item(2, Row).Value) : Activation_Item(1) : ACombo1.Text = ""
                    ' ارسال كود اظغطة
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 6 And Users_Check(11) Then
                    Read_Text(ACombo1, "Stock_B", "Mensure") : Activation_Item(1) : ACombo1.Text = ""
                    ' ارسال كود اظغطة
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 7 And Users_Check(11) Then
                    Read_Text(ACombo1, "Stock_B", "Color") : Activation_Item(1) : ACombo1.Text = ""
                    ' ارسال كود اظغطة
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 5 And Not Users_Check(11) Then
                    Read_Text(ACombo1, "Stock_B", "Mensure") : Activation_Item(1) : ACombo1.Text = ""
                    ' ارسال كود اظغطة
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 6 And Not Users_Check(11) Then
                    Read_Text(ACombo1, "Stock_B", "Color") : Activation_Item(1) : ACombo1.Text = ""
                    ' ارسال كود اظغطة
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 9 And Users_Check(11) Then
                    Read_Type(ACombo1, DG.Item(2, Row).Value) : Activation_Item(1) : ACombo1.Text = ""
                    ' ارسال كود اظغطة
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 16 Or Col = 17 Then
                    ' Typing on a date column only opens the picker; the typed key is not
                    ' replayed.
                    Activation_Item(3)
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = DG.Item(Col, Row).Value
                    End If

                Else
                    Activation_Item(2) : Text1.Text = ""
                    ' ارسال كود اظغطة
                    SendKeys.Send(SendKeyText(KeyCode)) : SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills rows 0 to 6 of DG2 as journal lines for the card. Each row puts its amount in column 0
    ''' or column 1 and leaves the other blank, with account code and name in 2 and 3, the
    ''' description in 4 and the currency symbol in 8. Accounts in rows 1, 2, 4 and 6 come from user
    ''' defaults only when the code cell is empty or CH is True, so with CH False a user's chosen
    ''' accounts survive a recalculation.
    ''' </summary>
    Private Sub Ins_To_Flex2(ByVal CH As Boolean)
        On Error Resume Next
        With DG2
            ' حركت المستودع 
            If Not Audit.Checked Then
                ' Worked example with Users_Digits 2, Total 100, SolOther 5 and MVAT 15, Audit
                ' checked: row 0 gets 120. With column 11 visible, row 1 gets 105 and the VAT row
                ' 15; otherwise row 1 gets 120.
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
            .Item(4, 0).Value = "مذكرة إخراج"

            ' حركت الزبائن
            If Not Audit.Checked Then
                .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
            Else
                .Item(1, 1).Value = Math.Round(Val(Total.Text) + If(DG.Columns(11).Visible, 0, MVAT) + Val(SolOther.Text), Users_Digits)
            End If
            ' In this single-line If, both the code and the name assignments depend on the
            ' condition.
            If .Item(2, 1).Value = "" Or CH Then .Item(2, 1).Value = Users_Code10 : .Item(3, 1).Value = Users_Name10
            .Item(0, 1).Value = ""
            .Item(5, 1).Value = ""
            .Item(8, 1).Value = RMoney.Text
            .Item(9, 1).Value = 0
            .Item(4, 1).Value = "مذكرة إخراج"

            ' حساب رأس المال الصناعي 2
            .Item(0, 2).Value = SolH.Text
            ' Row 2 carries SolH in column 0 against the Users_Code4 account, and row 3 carries
            ' the same SolH in column 1 against the card account SCode, so the pair balances.
            If .Item(2, 2).Value = "" Or CH Then .Item(2, 2).Value = Users_Code4 : .Item(3, 2).Value = Users_Name4
            .Item(1, 2).Value = ""
            .Item(5, 2).Value = ""
            .Item(8, 2).Value = RMoney.Text
            .Item(9, 2).Value = 0
            .Item(4, 2).Value = "حسم عن مذكرة إخراج"

            ' حركة الزبون - مشتريات من رأس المال الصناعي 2
            .Item(1, 3).Value = SolH.Text
            .Item(2, 3).Value = SCode.Text
            .Item(3, 3).Value = SName.Text
            .Item(0, 3).Value = ""
            .Item(5, 3).Value = ""
            .Item(8, 3).Value = RMoney.Text
            .Item(9, 3).Value = 0
            .Item(4, 3).Value = "حسم عن مذكرة إخراج"

            ' حركة الزبون الدفعة النقدية الحالية
            .Item(0, 4).Value = SolD.Text
            .Item(5, 4).Value = ""
            .Item(9, 4).Value = 0
            If .Item(2, 4).Value = "" Or CH Then
                ' Val of a non-numeric TPay, such as the "على الحساب" that Fill_Card sets for a
                ' fresh card, is 0, so the Users_Code1 account is used. A numeric TPay is taken as
                ' the account code itself, and its name is left blank.
                If Val(TPay.Text) <> 0 Then
                    .Item(2, 4).Value = Val(TPay.Text)
                    ' قيمة الدفعة النقدية
                    .Item(3, 4).Value = ""
                Else
                    .Item(2, 4).Value = Users_Code1
                    ' قيمة الدفعة النقدية
                    .Item(3, 4).Value = Users_Name1
                End If
            End If
            .Item(1, 4).Value = ""
            ' قيمة الدفع من قبله
            .Item(8, 4).Value = RMoney.Text
            .Item(4, 4).Value = "دفعة نقدية عن مذكرة إخراج"

            ' مشتريات من رأس المال
            .Item(1, 5).Value = SolD.Text
            .Item(5, 5).Value = ""
            'قيمة الدفعة النقدية السابقة
            .Item(2, 5).Value = SCode.Text
            .Item(3, 5).Value = SName.Text
            ' Row 5 is the line tied back to the card: column 5 ends as NumInv.Text and column 9
            ' holds NumRec, while every other row keeps 0 in column 9.
            .Item(5, 5).Value = NumInv.Text
            .Item(9, 5).Value = NumRec
            .Item(0, 5).Value = ""
            ' قيمة الدفع من قبله
            .Item(8, 5).Value = RMoney.Text
            .Item(4, 5).Value = "دفعة نقدية عن مذكرة إخراج"

            ' حركة ضريبة القيمة المضافة
            If .Item(2, 6).Value = "" Or CH Then
                .Item(2, 6).Value = Users_Code12
                .Item(3, 6).Value = Users_Name12
            End If
            ' The VAT row carries MVAT only while grid column 11 is visible. Row 0 includes MVAT
            ' whenever Audit is checked, and row 1 when the VAT row does not.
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
            .Item(4, 6).Value = "ضريبة القيمة المضافة عن مذكرة إخراج"
        End With


    End Sub
    ''' <summary>
    ''' Resets the controls and form variables to a blank card, then loads the stored header for
    ''' NumRec over them. MR True also resets the customer, currency, price and account fields to
    ''' the user's defaults. With MR False those fields keep their current values when no row is
    ''' found.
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
        dano = False
        SDate.Value = Now.Date
        ' A new card starts with Audit unchecked when Users_EmpChk(95) is set; a loaded row
        ' overrides this.
        Audit.Checked = Not Users_EmpChk(95)
        Send = False : NumB = 0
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
            TSale.Text = Users_SalePrice : CPay = 0
        End If

        ' Err is cleared so the check below sees only a failure of Read_To_DataSet. On failure the
        ' method exits before Majed, leaving dano False and the grids unrefreshed.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            ' Values are assigned from ToString and rely on implicit conversion into numeric,
            ' Boolean and date targets. Under On Error Resume Next, a value that fails to convert
            ' leaves its target unchanged.
            NumB = DS.Tables("Stock_F").Rows(0)("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0)("CPay").ToString
            PayE = DS.Tables("Stock_F").Rows(0)("PayE").ToString
            MSolM = DS.Tables("Stock_F").Rows(0)("SolM").ToString
            NumQ = DS.Tables("Stock_F").Rows(0)("NumRec").ToString
            NoInv = DS.Tables("Stock_F").Rows(0)("NoInv").ToString
            NumInv.Text = DS.Tables("Stock_F").Rows(0)("NumInv").ToString
            NumOrder.Text = DS.Tables("Stock_F").Rows(0)("NumOrder").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0)("Date").ToString
            NumCode = DS.Tables("Stock_F").Rows(0)("NumCode").ToString
            SName.Text = DS.Tables("Stock_F").Rows(0)("Name").ToString
            SCode.Text = DS.Tables("Stock_F").Rows(0)("Code").ToString
            NCustomer = DS.Tables("Stock_F").Rows(0)("NCustomer").ToString
            Customer.Text = DS.Tables("Stock_F").Rows(0)("Customer").ToString
            CCode.Text = DS.Tables("Stock_F").Rows(0)("CCode").ToString
            TPay.Text = DS.Tables("Stock_F").Rows(0)("TPay").ToString
            TSale.Text = DS.Tables("Stock_F").Rows(0)("TSale").ToString
            SMoney.Text = DS.Tables("Stock_F").Rows(0)("Money").ToString
            RMoney.Text = DS.Tables("Stock_F").Rows(0)("RMoney").ToString
            SolM.Text = DS.Tables("Stock_F").Rows(0)("SolM").ToString
            LRMoney.Text = DS.Tables("Stock_F").Rows(0)("RMoney").ToString
            LSolM.Text = DS.Tables("Stock_F").Rows(0)("SolM").ToString
            Discount.Text = DS.Tables("Stock_F").Rows(0)("Discount").ToString
            PayTime.Text = DS.Tables("Stock_F").Rows(0)("PayTime").ToString
            SolH.Text = DS.Tables("Stock_F").Rows(0)("SolH").ToString
            SolOther.Text = DS.Tables("Stock_F").Rows(0)("SolOther").ToString
            SolD.Text = DS.Tables("Stock_F").Rows(0)("SolD").ToString
            SolPay.Text = DS.Tables("Stock_F").Rows(0)("SolPay").ToString
            SalesMan.Text = DS.Tables("Stock_F").Rows(0)("SalesMan").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0)("Note").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0)("SP").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0)("Audit").ToString
            Send = DS.Tables("Stock_F").Rows(0)("Send").ToString
            ' Both the Arabic value and "Valid" show as "صالحة"; any other stored value, including
            ' an empty one, shows as "تالفة".
            If DS.Tables("Stock_F").Rows(0)("Pay").ToString = "صالحة" Or DS.Tables("Stock_F").Rows(0)("Pay").ToString = "Valid" Then Pay.Text = "صالحة" Else Pay.Text = "تالفة"
            Text = "مذكرة إخراج وتسليم مواد / " & DS.Tables("Stock_F").Rows(0)("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0)("NumB").ToString
        Else
            ' A missing row means a new card: Read_NumB_Stock_F is called with NoInv, NumB and
            ' NumInv.Text, and the title shows "جديد" with NumB.
            Read_NumB_Stock_F(NoInv, NumB, NumInv.Text)
            Text = "مذكرة إخراج وتسليم مواد / " & Users_UserName & " - جديد - " & NumB
        End If
        ' DS.Clear removes the rows of every table in DS, so a later read into Stock_F does not
        ' find this card's row still at Rows(0).
        DS.Clear()
        Majed()
        ' dano stays False for the whole load and turns True only here, after Majed.
        dano = True
        ' A fresh card (MR True) always rebuilds grids 1 and 2 through Ref and SumNumbers. With MR
        ' False, that rebuild is skipped when Users_Check(24) is set.
        If MR = True Then
            Ref(1)
            Ref(2)
            SumNumbers(1, False)
            SumNumbers(2, False)
        Else
            If Not Users_Check(24) Then
                Ref(1)
                Ref(2)
                SumNumbers(1, False)
                SumNumbers(2, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets Ok to True when no Stock_F row has this NoInv and NumInv.Text, or when the first
    ''' matching row is the card NumRec itself. If(x, "") sends an empty string in place of Nothing.
    ''' Example with NumRec 40: no row gives True, a row numbered 40 gives True and a row numbered
    ''' 37 gives False.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        ' DatabaseType 0 is SQL Server, 1 is Access and 2 is MySQL. For any other value Ok keeps
        ' whatever value it had before; if the query fails, Ok is False.
        Select Case DatabaseType
            Case DBType.SqlServer
                With GSQLCmd
                    .CommandText = "Select [Number] from [Stock_F] Where [NoInv] = @NoInv And [NumInv] = @NumInv"
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@NoInv", If(NoInv, ""))
                    .Parameters.AddWithValue("@NumInv", If(NumInv.Text, ""))
                    ' Only the first returned row is compared, so when several rows share the pair
                    ' the result depends on which one the database returns first.
                    Ok = False : GDR = GSQLCmd.ExecuteReader : GDR.Read()
                    If Not GDR.HasRows Then
                        Ok = Not GDR.HasRows
                    Else
                        If GDR("Number") = NumRec Then
                            Ok = GDR("Number") = NumRec
                        ElseIf GDR("Number") <> NumRec Then
                            Ok = False
                        End If
                    End If
                    ' GSQLCmd and GDR are not local, so the reader is closed and the parameters
                    ' cleared to leave the command ready for its next use.
                    GDR.Close()
                    .Parameters.Clear()
                End With
            Case DBType.Access
                With AccessCmd
                    ' OLE DB binds ? placeholders by position and ignores the parameter names, so
                    ' NoInv must be added before NumInv.
                    .CommandText = "Select [Number] from [Stock_F] Where [NoInv] = ? And [NumInv] = ?"
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@NoInv", If(NoInv, ""))
                    .Parameters.AddWithValue("@NumInv", If(NumInv.Text, ""))
                    Ok = False : AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
                    If Not AccessDR.HasRows Then
                        Ok = Not AccessDR.HasRows
                    Else
                        If AccessDR("Number") = NumRec Then
                            Ok = AccessDR("Number") = NumRec
                        ElseIf AccessDR("Number") <> NumRec Then
                            Ok = False
                        End If
                    End If
                    AccessDR.Close()
                    .Parameters.Clear()
                End With
            Case DBType.MySQL
                With MySQLCmd
                    .CommandText = "Select Number from Stock_F Where NoInv = @NoInv And NumInv = @NumInv"
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@NoInv", If(NoInv, ""))
                    .Parameters.AddWithValue("@NumInv", If(NumInv.Text, ""))
                    ' This is the same first-row test as the SQL Server branch, run through
                    ' MySQLCmd and MyDR.
                    Ok = False : MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
                    If Not MyDR.HasRows Then
                        Ok = Not MyDR.HasRows
                    Else
                        If MyDR("Number") = NumRec Then
                            Ok = MyDR("Number") = NumRec
                        ElseIf MyDR("Number") <> NumRec Then
                            Ok = False
                        End If
                    End If
                    MyDR.Close()
                    .Parameters.Clear()
                End With
        End Select
    End Sub
End Class
