' Runs the point-of-sale cash invoice form. Fill_Card resets the form, then either loads the
' header row whose Number is NumRec from Stock_F or reserves a new number, and splits the paid
' amount into cash and bank parts. pEditGrid opens a drop-down or a text editor over a cell of the
' item grid DG1, based on the column and the key pressed. Ins_To_Flex2 writes nine paired amount
' lines for the invoice into DG2; it reads PCash, PCredit and SCode, which Fill_Card sets.
' Is_Older reports through the shared field Ok whether the typed NumInv is free. Every method runs
' under On Error Resume Next, so a failing step is skipped and the method carries on.
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports MySql.Data.MySqlClient

Partial Public Class FrmSNE21
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens an in-place editor for cell (Col, Row) of DG1 and starts it with KeyCode.
    ''' Activation_Item(1) always goes with ACombo1, filled by a Read_* list loader beforehand, and
    ''' Activation_Item(2) always goes with the plain text box Text1.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next

        ' Columns 16 and above are never edited here. Columns 10 to 14 open only when
        ' Users_EmpChk(91) is true; for example, Col 12 without that right returns at once.
        If Col >= 16 Then Exit Sub
        If Not Users_EmpChk(91) And Col >= 10 And Col <= 14 Then Exit Sub
        ' Enter (13) and Escape (27) never open an editor.
        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
            ' Code 0 (F2) opens the editor with the cell's current text and moves the caret to the
            ' end. Any other key opens the editor empty and replays that key through SendKeys.
            If Asc(KeyCode) = 0 Then
                ' The column picks the list: 0 gives stock items, 1 gives groups, and 9 gives
                ' types when Users_Check(11) is on. Every column that no branch names falls
                ' through to the text box.
                If Col = 0 Then
                    Read_Stock(ACombo1)
                    Call Activation_Item(1)
                    ACombo1.Text = DG1.Item(Col, Row).Value
                Else
                    If Col = 1 Then
                        Read_SGroup(ACombo1)
                        Call Activation_Item(1)
                        ACombo1.Text = DG1.Item(Col, Row).Value
                    Else
                        ' Users_Check(11) shifts the layout by one column. When it is on, 5 is
                        ' serial, 6 is Mensure and 7 is Color. When it is off, 5 is Mensure and 6
                        ' is Color, and 7 drops to the text box.
                        If Col = 5 And Users_Check(11) = True Then
                            ' The serial and type lists are narrowed by the value in column 2 of
                            ' the same row, so that cell has to be filled for them to show the
                            ' matching entries.
                            Read_Serial(ACombo1, DG1.Item(2, Row).Value)
                            Call Activation_Item(1)
                            ACombo1.Text = DG1.Item(Col, Row).Value
                        Else
                            If Col = 6 And Users_Check(11) = True Then
                                Read_Text(ACombo1, "Stock_B", "Mensure")
                                Call Activation_Item(1)
                                ACombo1.Text = DG1.Item(Col, Row).Value
                            Else
                                If Col = 7 And Users_Check(11) = True Then
                                    Read_Text(ACombo1, "Stock_B", "Color")
                                    Call Activation_Item(1)
                                    ACombo1.Text = DG1.Item(Col, Row).Value
                                Else
                                    If Col = 5 And Users_Check(11) = False Then
                                        Read_Text(ACombo1, "Stock_B", "Mensure")
                                        Call Activation_Item(1)
                                        ACombo1.Text = DG1.Item(Col, Row).Value
                                    Else
                                        If Col = 6 And Users_Check(11) = False Then
                                            Read_Text(ACombo1, "Stock_B", "Color")
                                            Call Activation_Item(1)
                                            ACombo1.Text = DG1.Item(Col, Row).Value
                                        Else
                                            If Col = 9 And Users_Check(11) = True Then
                                                Read_Type(ACombo1, DG1.Item(2, Row).Value)
                                                Call Activation_Item(1)
                                                ACombo1.Text = DG1.Item(Col, Row).Value
                                            Else
                                                Call Activation_Item(2)
                                                Text1.Text = DG1.Item(Col, Row).Value
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' This runs after either editor has received the cell's text, so the caret lands
                ' after the existing value instead of selecting it.
                SendKeys.Send("{End}")
            Else
                ' In this branch the editor starts empty, so the typed key replaces the old cell
                ' value rather than appending to it.
                If Col = 0 Then
                    Read_Stock(ACombo1)
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                Else
                    If Col = 1 Then
                        Read_SGroup(ACombo1)
                        Call Activation_Item(1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    Else
                        ' Column 4 treats key code 22 differently. It goes through SendKeys and
                        ' then the caret moves to the end, while any other key is written straight
                        ' into Text1 without SendKeys.
                        If Col = 4 And Asc(KeyCode) = 22 Then
                            Call Activation_Item(2)
                            Text1.Text = ""
                            SendKeys.Send(SendKeyText(KeyCode))
                            SendKeys.Send("{End}")
                        ElseIf Col = 4 And Asc(KeyCode) <> 22 Then
                            Call Activation_Item(2)
                            Text1.Text = KeyCode
                            ' The caret is placed after the one inserted character, so further
                            ' typing appends to it.
                            Text1.SelectionStart = Text1.Text.Length
                        Else
                            If Col = 5 And Users_Check(11) = True Then
                                Read_Serial(ACombo1, DG1.Item(2, Row).Value)
                                Call Activation_Item(1)
                                ACombo1.Text = ""
                                SendKeys.Send(SendKeyText(KeyCode))
                            Else
                                If Col = 6 And Users_Check(11) = True Then
                                    Read_Text(ACombo1, "Stock_B", "Mensure")
                                    Call Activation_Item(1)
                                    ACombo1.Text = ""
                                    SendKeys.Send(SendKeyText(KeyCode))
                                Else
                                    If Col = 7 And Users_Check(11) = True Then
                                        Read_Text(ACombo1, "Stock_B", "Color")
                                        Call Activation_Item(1)
                                        ACombo1.Text = ""
                                        SendKeys.Send(SendKeyText(KeyCode))
                                    Else
                                        If Col = 5 And Users_Check(11) = False Then
                                            Read_Text(ACombo1, "Stock_B", "Mensure")
                                            Call Activation_Item(1)
                                            ACombo1.Text = ""
                                            SendKeys.Send(SendKeyText(KeyCode))
                                        Else
                                            If Col = 6 And Users_Check(11) = False Then
                                                Read_Text(ACombo1, "Stock_B", "Color")
                                                Call Activation_Item(1)
                                                ACombo1.Text = ""
                                                SendKeys.Send(SendKeyText(KeyCode))


                                            Else
                                                If Col = 9 And Users_Check(11) = True Then
                                                    Read_Type(ACombo1, DG1.Item(2, Row).Value)
                                                    Call Activation_Item(1)
                                                    ACombo1.Text = ""
                                                    SendKeys.Send(SendKeyText(KeyCode))
                                                Else
                                                    ' Any column not matched above, including column 4
                                                    ' with key code 0, gets the text box; here the key
                                                    ' is replayed and the caret is then moved to the
                                                    ' end.
                                                    Call Activation_Item(2)
                                                    Text1.Text = ""
                                                    SendKeys.Send(SendKeyText(KeyCode))
                                                    SendKeys.Send("{End}")
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes rows 0 to 8 of DG2 as pairs of lines. In each row, exactly one of columns 0 and 1
    ''' holds an amount and the other is blank; column 2 is an account code, column 3 its name,
    ''' column 4 a description, and column 8 the RMoney rate. Rows 0, 3, 6 and 8 use the customer
    ''' SCode. DG2 needs at least nine rows and ten columns; writes that fall outside are skipped by
    ''' On Error Resume Next. Columns 6 and 7 are left as they are.
    ''' </summary>
    Private Sub Ins_To_Flex2()
        On Error Resume Next
        With DG2
            ' With Audit unchecked, the total already contains VAT, so row 1 gets Total + SolOther
            ' − MVAT. With Audit checked, VAT is added on top in row 0 instead. Either way, row 0
            ' equals row 1 plus row 4. Example: Total 100,
            ' SolOther 5, MVAT 15. Unchecked gives 105 against 90 + 15; checked gives 120 against
            ' 105 + 15.
            If Audit.Checked = False Then
                .Item(0, 0).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
            Else
                .Item(0, 0).Value = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text), Users_Digits)
            End If
            ' Row 0 holds the invoice amount in column 0, so its column 1 is cleared. Columns 1
            ' and 5 are blanked so values left from an earlier fill do not remain.
            .Item(1, 0).Value = ""
            .Item(5, 0).Value = ""
            .Item(2, 0).Value = SCode
            .Item(3, 0).Value = Me.SName.Text
            .Item(8, 0).Value = Me.RMoney.Text
            .Item(9, 0).Value = 0


            ' TPay "Shift 4" changes only the description texts and some account codes; the
            ' amounts are the same in both modes.
            If TPay.Text = "Shift 4" Then
                .Item(4, 0).Value = "Products Out"
            Else
                .Item(4, 0).Value = "POS Invoice"
            End If

            ' Row 1 carries the other side of row 0 without VAT. Under "Shift 4" it goes to
            ' Users_Code10; otherwise it goes to Users_Code7.
            .Item(0, 1).Value = ""
            If TPay.Text = "Shift 4" Then
                If Audit.Checked = False Then
                    .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text) - Val(MVAT.Text), Users_Digits)
                Else
                    .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
                End If
                .Item(2, 1).Value = Users_Code10
                .Item(3, 1).Value = Users_Name10
                .Item(4, 1).Value = "Products Out"
            Else
                If Audit.Checked = False Then
                    .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text) - Val(MVAT.Text), Users_Digits)
                Else
                    .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
                End If
                .Item(2, 1).Value = Users_Code7
                .Item(3, 1).Value = Users_Name7
                .Item(4, 1).Value = "POS Invoice"
            End If
            .Item(5, 1).Value = ""
            .Item(8, 1).Value = Me.RMoney.Text
            .Item(9, 1).Value = 0

            ' Rows 2 and 3 pair the discount SolH between Users_Code4 and the customer. SolH.Text
            ' is copied as text, not through Val.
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
            .Item(8, 2).Value = Me.RMoney.Text
            .Item(9, 2).Value = 0

            .Item(0, 3).Value = ""
            .Item(1, 3).Value = SolH.Text
            .Item(2, 3).Value = SCode
            .Item(3, 3).Value = Me.SName.Text
            If TPay.Text = "Shift 4" Then
                .Item(4, 3).Value = "Discount For Products Out"
            Else
                .Item(4, 3).Value = "Discount For POS Invoice"
            End If

            .Item(5, 3).Value = ""
            .Item(8, 3).Value = Me.RMoney.Text
            .Item(9, 3).Value = 0

            ' Row 4 holds MVAT on the same side as row 1. Under "Shift 4" it uses Users_Code10,
            ' the same account as row 1, so that account receives both parts.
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
            .Item(8, 4).Value = Me.RMoney.Text
            .Item(9, 4).Value = 0

            If TPay.Text = "Shift 4" Then
                .Item(4, 4).Value = "Products Out"
            Else
                .Item(4, 4).Value = "VAT For POS Invoice"
            End If

            ' Rows 5 and 6 pair the cash part PCash, and rows 7 and 8 pair the bank part PCredit.
            ' Example: Total 200, SolOther 0, MVAT 30, Audit unchecked, SolPay 200, Payment 80.
            ' Row 0 is 200, row 1 is 170, row 4 is 30, row 5 is 80 and row 7 is 120.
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
            .Item(8, 5).Value = Me.RMoney.Text
            .Item(9, 5).Value = 0

            .Item(0, 6).Value = ""
            .Item(1, 6).Value = PCash
            .Item(2, 6).Value = SCode
            .Item(3, 6).Value = Me.SName.Text

            If TPay.Text = "Shift 4" Then
                .Item(4, 6).Value = "Cash Payment For Products Out"
            Else
                .Item(4, 6).Value = "Cash Payment For POS Invoice"
            End If

            ' Only the customer-side payment rows, 6 and 8, carry the invoice number NumInv and
            ' the record number NumRec in column 9. Every other row gets 0 there.
            .Item(5, 6).Value = Me.NumInv.Text
            .Item(8, 6).Value = Me.RMoney.Text
            .Item(9, 6).Value = NumRec

            ' The bank account code and name come from Users_Text05 and Users_Text06, not from a
            ' Users_Code field.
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
            .Item(8, 7).Value = Me.RMoney.Text
            .Item(9, 7).Value = 0

            .Item(0, 8).Value = ""
            .Item(1, 8).Value = PCredit
            .Item(2, 8).Value = SCode
            .Item(3, 8).Value = Me.SName.Text
            If TPay.Text = "Shift 4" Then
                .Item(4, 8).Value = "Bank Payment For Products Out"
            Else
                .Item(4, 8).Value = "Bank Payment For POS Invoice"
            End If

            .Item(5, 8).Value = Me.NumInv.Text
            .Item(8, 8).Value = Me.RMoney.Text
            .Item(9, 8).Value = NumRec

        End With
    End Sub
    ''' <summary>
    ''' Resets every header field. If MR is true, it also restores the customer, price list and
    ''' currency defaults. It then loads the saved header for NumRec, or reserves a new invoice
    ''' number when none exists, and refreshes the totals. MR false keeps the customer and currency
    ''' values already on the form.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        ' This default applies only to a new invoice; a loaded record replaces it at the Audit
        ' field.
        Audit.Checked = Not Users_EmpChk(95)
        ' dano stays False during the whole reset and load and is set True only near the end. An
        ' early exit after a failed query leaves it False.
        dano = False
        SDate.Value = Now.Date
        SalesMan.Text = Users_UserName
        NumQ = 0 ' رقم عقد العرض
        Send = False
        NumB = 0  'رقم عقد البيع
        NumInv.Text = "" ' رقم الايصال
        Note.Text = ""
        Discount = 0
        SolH.Text = 0
        SolOther.Text = 0
        MVAT.Text = 0
        CPay = 0
        Payment = 0
        CheckBox1.Checked = False
        ' tTPay is set from the TPayE column of the last loaded record, so a reset repeats the
        ' payment type of the previous invoice until a load changes it.
        TPay.Text = tTPay
        Pay = "Valid"
        SolD = 0
        SolPay = 0
        PCash = 0
        PCredit = 0
        PDebit = 0
        ' Before 06:00 the date is the previous day. For example, at 02:30 on the 10th, SDate
        ' becomes the 9th. A loaded record's Date replaces this.
        If Now.Hour <= 5 Then SDate.Value = DateAdd("D", -1, Now.Date)


        If MR Then
            SolM.Text = Users_SolM1
            PayE = "Cash"
            NumCode = 0 ' كود مندوب المبيعات
            TSale.Text = Users_SalePriceE
            SCode = Users_Code3 'كود العميل
            SName.Text = Users_Name3 ' اسم العميل
            NCustomer = 0 ' رقم عقد العميل
            CCode = ""
            Customer.Text = ""


            SMoney.Text = Users_Money1 ' عملة
            RMoney.Text = Users_RmzMoney1
        End If

        ' Err is cleared first, so the check below sees only a failure from this query and not an
        ' earlier error skipped by On Error Resume Next.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub

        If DS.Tables("Stock_F").Rows.Count > 0 Then
            ' Column values are read with ToString and converted implicitly into the numeric and
            ' Boolean fields. A null column becomes an empty string before conversion.
            NumB = DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0).Item("CPay").ToString
            NumQ = DS.Tables("Stock_F").Rows(0).Item("NumRec").ToString ' رقم عقد العرض
            NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString ' رقم الفاتورة
            PayTime.Text = DS.Tables("Stock_F").Rows(0).Item("PayTime").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0).Item("Date").ToString ' تاريخ انشاء الفاتورة
            NumCode = DS.Tables("Stock_F").Rows(0).Item("NumCode").ToString() ' كود مندوب المبيعات
            SName.Text = DS.Tables("Stock_F").Rows(0).Item("Name").ToString
            SCode = DS.Tables("Stock_F").Rows(0).Item("Code").ToString() 'كود العميل
            NCustomer = DS.Tables("Stock_F").Rows(0).Item("NCustomer").ToString() ' رقم عقد العميل
            Customer.Text = DS.Tables("Stock_F").Rows(0).Item("Customer").ToString() ' اسم العميل
            CCode = DS.Tables("Stock_F").Rows(0).Item("CCode").ToString()
            TSale.Text = DS.Tables("Stock_F").Rows(0).Item("TSaleE").ToString()
            SMoney.Text = DS.Tables("Stock_F").Rows(0).Item("Money").ToString ' عملة
            RMoney.Text = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString() ' سعر الصرف

            SolM.Text = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString() ' الاجمالى
            LRMoney.Text = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString() ' سعر الصرف
            LSolM.Text = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString() ' الاجمالى
            Discount = DS.Tables("Stock_F").Rows(0).Item("Discount").ToString

            SolOther.Text = DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString() ' ملحقات
            MVAT.Text = DS.Tables("Stock_F").Rows(0).Item("MVAT").ToString()
            SolH.Text = DS.Tables("Stock_F").Rows(0).Item("SolH").ToString()

            SalesMan.Text = DS.Tables("Stock_F").Rows(0).Item("SalesMan").ToString()
            Note.Text = DS.Tables("Stock_F").Rows(0).Item("Note").ToString() ' ملاحظات

            Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString
            tTPay = DS.Tables("Stock_F").Rows(0).Item("TPayE").ToString
            tNoInv = DS.Tables("Stock_F").Rows(0).Item("NoInvE").ToString
            PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
            Pay = DS.Tables("Stock_F").Rows(0).Item("Pay").ToString
            SolD = DS.Tables("Stock_F").Rows(0).Item("SolD").ToString()
            SolPay = DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString()
            Payment = DS.Tables("Stock_F").Rows(0).Item("Payment").ToString() ' مدفوع

            ' The caption shows the saving user, NumB, the LastDate as dd/MM/yyyy and NumOrder.
            Me.Text = "Point of Sale Cash / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString() & " - " & DS.Tables("Stock_F").Rows(0).Item("NumB").ToString() & " - Last Update : " & Format(CDate(DS.Tables("Stock_F").Rows(0).Item("LastDate").ToString), "dd/MM/yyyy") & " - " & DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString() ' عنوان الشاشة

            ' TPay and Audit are taken from the record last, replacing the defaults set at the
            ' start.
            TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPayE").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString

        Else
            ' No row for NumRec: a new sale number is read for invoice kind "8", the same CodeInv
            ' value that Is_Older accepts outside "Shift 4", and PayTime is read for the current
            ' date and payment type.
            Read_NumB_Stock_F("8", NumB, "")
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            Me.Text = "Point of Sale Cash / " & Users_UserName & " - New - " & NumB
        End If

        ' DS is shared, so the loaded table is emptied before other code fills it.
        DS.Clear()
        Majed()

        dano = True
        ' The saved Payment becomes the cash part, and the rest of SolPay becomes the bank part.
        ' For example, SolPay 250 and Payment 100 give PCash 100 and PCredit 150, rounded to
        ' Users_Digits.
        PCash = Payment
        PCredit = Math.Round(SolPay - PCash, Users_Digits)
        ' A reset with MR always refreshes both grids and both sums. A load without MR does so
        ' only when Users_Check(24) is false.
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
        Dim K As Integer
        ' RowCount is read once when the loop starts, and row 0 is removed each time because the
        ' remaining rows move up. This empties OldDG.
        For K = 0 To OldDG.RowCount - 1
            OldDG.Rows.RemoveAt(0)
        Next
        CmdAddOrder.BackColor = Color.White
        BBarCode.Focus()
        Open_Pole()
    End Sub
    ''' <summary>
    ''' Sets Ok to True when NumInv is unused or belongs to the record being edited (NumRec). It
    ''' sets Ok to False when another record already holds it, or when the query fails. Every matching row is read.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then

            ' Under "Shift 4", only rows whose NoInv equals the fixed text are checked. Otherwise
            ' only rows with CodeInv 0 or 8 are checked, so numbers used by other invoice kinds do
            ' not clash.
            If TPay.Text = "Shift 4" Then
                GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'إخراج' And [NumInv] = @NumInv"
            Else
                GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where ([CodeInv] = 0 Or [CodeInv] = 8) And [NumInv] = @NumInv"
            End If
            ' The shared command is cleared before the parameter is added, and cleared again after
            ' the reader opens, so no parameter is carried into the next use.
            GSQLCmd.Parameters.Clear()
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            GDR = GSQLCmd.ExecuteReader
            GSQLCmd.Parameters.Clear()
            ' The first row is read before the checks, so the branches below test its Number.
            GDR.Read()
            Ok = False

            ' No row means the number is free. A first row that is NumRec itself counts as free so
            ' far; a different first row means the number is taken.
            If Not GDR.HasRows Then
                Ok = Not GDR.HasRows
            ElseIf GDR.Item("Number") = NumRec Then
                Ok = (GDR.Item("Number") = NumRec)
            ElseIf GDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            ' The loop goes on only while Ok is true and stops at the first Number that differs.
            ' For example, with NumRec 12 and rows 12 then 15, Ok becomes False on 15.
            Do While Ok AndAlso GDR.Read()
                If GDR.Item("Number") <> NumRec Then Ok = False
            Loop
            GDR.Close()

        ElseIf DatabaseType = DBType.Access Then

            ' OleDb binds "?" parameters by position, so the name "@NumInv" has no effect here.
            If TPay.Text = "Shift 4" Then
                AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'إخراج' And [NumInv] = ?"
            Else
                AccessCmd.CommandText = "Select [Number] from [Stock_F] Where ([CodeInv] = 0 Or [CodeInv] = 8) And [NumInv] = ?"
            End If
            AccessCmd.Parameters.Clear()
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            AccessDR = AccessCmd.ExecuteReader
            AccessCmd.Parameters.Clear()
            AccessDR.Read()
            Ok = False

            If Not AccessDR.HasRows Then
                Ok = Not AccessDR.HasRows
            ElseIf AccessDR.Item("Number") = NumRec Then
                Ok = (AccessDR.Item("Number") = NumRec)
            ElseIf AccessDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            Do While Ok AndAlso AccessDR.Read()
                If AccessDR.Item("Number") <> NumRec Then Ok = False
            Loop
            AccessDR.Close()

        ElseIf DatabaseType = DBType.MySQL Then
            If TPay.Text = "Shift 4" Then
                MySQLCmd.CommandText = "Select Number from Stock_F Where NoInv = 'إخراج' And NumInv = @NumInv"
            Else
                MySQLCmd.CommandText = "Select Number from Stock_F Where (CodeInv = 0 Or CodeInv = 8) And NumInv = @NumInv"
            End If
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MySQLCmd.Parameters.Clear()
            MyDR.Read()
            Ok = False

            If Not MyDR.HasRows Then
                Ok = Not MyDR.HasRows
            ElseIf MyDR.Item("Number") = NumRec Then
                Ok = (MyDR.Item("Number") = NumRec)
            ElseIf MyDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            Do While Ok AndAlso MyDR.Read()
                If MyDR.Item("Number") <> NumRec Then Ok = False
            Loop
            MyDR.Close()
        End If
        ' Any error in the branch, such as a failed ExecuteReader, sets Ok to False.
        If Err.Number <> 0 Then Ok = False
    End Sub

End Class
