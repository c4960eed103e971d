' Edits and loads a point-of-sale invoice on this form. pEditGrid opens a combo or text editor
' over a DG1 cell. Fill_Card resets the card and loads invoice NumRec from Stock_F. Ins_To_Flex2
' writes the posting lines into DG2, using PCash, PCredit and SCode, which Fill_Card sets.
' Is_Older reports in Ok whether NumInv is free for this invoice. Every method runs under On Error
' Resume Next, so a failing statement is skipped and the statements after it still run.
Imports System.Math
Partial Public Class FrmSNA21
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "Edit Grid"

    ''' <summary>
    ''' Columns 16 and above are never edited. Columns 10 to 14 are editable only when
    ''' Users_EmpChk(91) is True. For the rest, the column picks the editor: ACombo1, filled by a
    ''' Read_ call, or the plain Text1 box.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Col >= 16 Then Exit Sub
        If Users_EmpChk(91) = False And Col >= 10 And Col <= 14 Then
            Exit Sub
        End If
        ' Character codes 13 and 27 (Enter and Escape) open no editor.
        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
            ' Code 0 means no character came with the call, so the editor opens holding the cell's
            ' current value. The {End} keystroke then moves the caret after that value.
            If Asc(KeyCode) = 0 Then
                If Col = 0 Then
                    Call Read_Stock(ACombo1)
                    Call Activation_Item(1)
                    ACombo1.Text = DG1.Item(Col, Row).Value
                ElseIf Col = 1 Then
                    Call Read_SGroup(ACombo1)
                    Call Activation_Item(1)
                    ACombo1.Text = DG1.Item(Col, Row).Value
                ElseIf Col = 5 And Users_Check(11) = True Then
                    Call Read_Serial(ACombo1, DG1.Item(2, Row).Value)
                    Call Activation_Item(1)
                    ACombo1.Text = DG1.Item(Col, Row).Value
                ElseIf Col = 6 And Users_Check(11) = True Then
                    Call Read_Text(ACombo1, "Stock_B", "Mensure")
                    Call Activation_Item(1)
                    ACombo1.Text = DG1.Item(Col, Row).Value
                ElseIf Col = 7 And Users_Check(11) = True Then
                    Call Read_Text(ACombo1, "Stock_B", "Color")
                    Call Activation_Item(1)
                    ACombo1.Text = DG1.Item(Col, Row).Value
                ElseIf Col = 5 And Users_Check(11) = False Then
                    Call Read_Text(ACombo1, "Stock_B", "Mensure")
                    Call Activation_Item(1)
                    ACombo1.Text = DG1.Item(Col, Row).Value
                ElseIf Col = 6 And Users_Check(11) = False Then
                    Call Read_Text(ACombo1, "Stock_B", "Color")
                    Call Activation_Item(1)
                    ACombo1.Text = DG1.Item(Col, Row).Value
                ElseIf Col = 9 And Users_Check(11) = True Then
                    Call Read_Type(ACombo1, DG1.Item(2, Row).Value)
                    Call Activation_Item(1)
                    ACombo1.Text = DG1.Item(Col, Row).Value
                Else
                    ' Covers column 4 and every column not matched above, including 7 and 9 when
                    ' Users_Check(11) is False. These get Text1 with the raw cell value.
                    Call Activation_Item(2)
                    Text1.Text = DG1.Item(Col, Row).Value
                End If
                SendKeys.Send("{End}")
            Else
                ' A typed character replaces the cell content. The editor starts empty, and
                ' SendKeys replays the character through SendKeyText so it becomes the first
                ' input.
                If Col = 0 Then
                    Call Read_Stock(ACombo1)
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 1 Then
                    Call Read_SGroup(ACombo1)
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 4 And Asc(KeyCode) = 22 Then
                    Call Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                    SendKeys.Send("{End}")
                ElseIf Col = 4 And Asc(KeyCode) <> 22 Then
                    Call Activation_Item(2)
                    Text1.Text = KeyCode
                    Text1.SelectionStart = Text1.Text.Length
                ElseIf Col = 5 And Users_Check(11) = True Then
                    Call Read_Serial(ACombo1, DG1.Item(2, Row).Value)
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 6 And Users_Check(11) = True Then
                    Call Read_Text(ACombo1, "Stock_B", "Mensure")
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 7 And Users_Check(11) = True Then
                    Call Read_Text(ACombo1, "Stock_B", "Color")
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 5 And Users_Check(11) = False Then
                    Call Read_Text(ACombo1, "Stock_B", "Mensure")
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 6 And Users_Check(11) = False Then
                    Call Read_Text(ACombo1, "Stock_B", "Color")
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 9 And Users_Check(11) = True Then
                    Call Read_Type(ACombo1, DG1.Item(2, Row).Value)
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                Else
                    ' Fallback for every other column: Text1 is cleared, then the character is
                    ' replayed, then {End}.
                    Call Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                    SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Fills a fixed set of nine DG2 rows, 0 to 8, as paired lines. Column 0 holds one side's
    ''' amount and column 1 the other's. Columns 2 and 3 hold account code and name, column 4 the
    ''' description, column 8 the RMoney text, and column 9 either 0 or NumRec. Nothing here adds
    ''' rows, so DG2 must already have at least nine rows.
    ''' </summary>
    Private Sub Ins_To_Flex2()
        On Error Resume Next
        With DG2
            ' Rows 0, 1 and 4 balance. With Total 100, SolOther 5 and MVAT 15:
            ' Audit off gives 105 = 90 + 15, and Audit on gives 120 = 105 + 15.
            If Audit.Checked = False Then
                ' Val reads empty or non-numeric text as 0, so a blank SolOther adds nothing. The
                ' sum is rounded to Users_Digits places.
                .Item(0, 0).Value = Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
            Else
                .Item(0, 0).Value = Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text), Users_Digits)
            End If
            .Item(1, 0).Value = ""
            .Item(5, 0).Value = ""
            .Item(2, 0).Value = SCode
            .Item(3, 0).Value = SName.Text
            '--------------------------------------------
            .Item(8, 0).Value = RMoney.Text
            .Item(9, 0).Value = 0
            '--------------------------------------------
            If TPay.Text = "وردية 4" Then
                .Item(4, 0).Value = "مذكرة إخراج"
            Else
                .Item(4, 0).Value = "فاتورة نقاط بيع"
            End If

            .Item(0, 1).Value = ""
            If TPay.Text = "وردية 4" Then
                If Audit.Checked = False Then
                    ' With Audit off, row 1 carries the amount net of MVAT. With Audit on, MVAT is
                    ' already added in row 0, so row 1 takes the gross.
                    .Item(1, 1).Value = Round(Val(Total.Text) + Val(SolOther.Text) - Val(MVAT.Text), Users_Digits)
                Else
                    .Item(1, 1).Value = Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
                End If
                .Item(2, 1).Value = Users_Code10
                .Item(3, 1).Value = Users_Name10
                .Item(4, 1).Value = "مذكرة إخراج"
            Else
                If Audit.Checked = False Then
                    .Item(1, 1).Value = Round(Val(Total.Text) + Val(SolOther.Text) - Val(MVAT.Text), Users_Digits)
                Else
                    .Item(1, 1).Value = Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
                End If
                .Item(2, 1).Value = Users_Code7
                .Item(3, 1).Value = Users_Name7
                .Item(4, 1).Value = "فاتورة نقاط بيع"
            End If
            .Item(5, 1).Value = ""
            '--------------------------------------------
            .Item(8, 1).Value = RMoney.Text
            .Item(9, 1).Value = 0
            '--------------------------------------------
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
            '--------------------------------------------
            .Item(8, 2).Value = RMoney.Text
            .Item(9, 2).Value = 0
            '--------------------------------------------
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
            '--------------------------------------------
            .Item(8, 3).Value = RMoney.Text
            .Item(9, 3).Value = 0
            '--------------------------------------------
            .Item(0, 4).Value = ""
            ' Row 4 carries MVAT on its own, so its column 1 plus row 1's column 1 equals row 0's
            ' column 0.
            .Item(1, 4).Value = Val(MVAT.Text)
            If TPay.Text = "وردية 4" Then
                .Item(2, 4).Value = Users_Code10
                .Item(3, 4).Value = Users_Name10
            Else
                .Item(2, 4).Value = Users_Code12
                .Item(3, 4).Value = Users_Name12
            End If
            .Item(5, 4).Value = ""
            '--------------------------------------------
            .Item(8, 4).Value = RMoney.Text
            .Item(9, 4).Value = 0
            '--------------------------------------------
            If TPay.Text = "وردية 4" Then
                .Item(4, 4).Value = "مذكرة إخراج"
            Else
                .Item(4, 4).Value = "ضريبة القيمة المضافة عن فاتورة نقاط بيع"
            End If

            ' Rows 5 and 6 pair the cash part PCash. Rows 7 and 8 pair the bank part PCredit. Only
            ' rows 6 and 8 carry the invoice number NumInv and NumRec.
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
            '--------------------------------------------
            .Item(8, 5).Value = RMoney.Text
            .Item(9, 5).Value = 0
            '--------------------------------------------
            .Item(0, 6).Value = ""
            .Item(1, 6).Value = PCash
            .Item(2, 6).Value = SCode
            .Item(3, 6).Value = SName.Text
            If TPay.Text = "وردية 4" Then
                .Item(4, 6).Value = "دفعة نقدية عن مذكرة إخراج"
            Else
                .Item(4, 6).Value = "دفعة نقدية عن فاتورة نقاط بيع"
            End If
            .Item(5, 6).Value = NumInv.Text
            '--------------------------------------------
            .Item(8, 6).Value = RMoney.Text
            .Item(9, 6).Value = NumRec
            '--------------------------------------------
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
            '--------------------------------------------
            .Item(8, 7).Value = RMoney.Text
            .Item(9, 7).Value = 0
            '--------------------------------------------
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
            '--------------------------------------------
            .Item(8, 8).Value = RMoney.Text
            .Item(9, 8).Value = NumRec
            '--------------------------------------------
        End With
    End Sub
    ''' <summary>
    ''' Resets every card field, then loads invoice NumRec if Stock_F has it, else prepares a new
    ''' number. MR True also reloads the default seller, customer, prices and currency from the
    ''' Users_ settings. MR False keeps those fields as they were, unless the stored record replaces
    ''' them.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        ' Default for a new card. A found record overrides it from its Audit column.
        Audit.Checked = Not Users_EmpChk(95)
        ' dano stays False while the fields are being filled and is set True only after Garsarex.
        dano = False
        '------------------------------------
        SDate.Value = Now.Date
        SalesMan.Text = Users_UserName
        '------------------------------------
        NumQ = 0
        Send = False
        NumB = 0
        NumInv.Text = ""
        Note.Text = ""
        Discount = 0
        SolH.Text = 0
        SolOther.Text = 0
        MVAT.Text = 0
        CPay = 0
        Payment = 0
        CheckBox1.Checked = False
        '------------------------------------
        TPay.Text = tTPay
        Pay = "صالحة"
        SolD = 0
        SolPay = 0
        PCash = 0
        PCredit = 0
        PDebit = 0
        '------------------------------------
        If Now.Hour <= 5 Then
            ' Now.Hour is 0 to 23, so between midnight and 05:59 the card is dated to the previous
            ' day. For example, 03:00 on the 10th gives the 9th. A loaded record's Date replaces
            ' this.
            SDate.Value = DateAdd("D", -1, Now.Date)
        End If
        '------------------------------------
        If MR = True Then
            SolM.Text = Users_SolM1
            PayE = "Cash"
            NumCode = 0
            TSale.Text = Users_SalePrice
            SCode = Users_Code3
            SName.Text = Users_Name3
            NCustomer = 0
            CCode = ""
            Customer.Text = ""
            SMoney.Text = Users_Money1
            RMoney.Text = Users_RmzMoney1
        End If
        '------------------------------------
        Err.Clear()
        ' Err is cleared first so that only a failure of this read ends the method. On that early
        ' exit dano stays False, and nothing after it runs: Majed, the totals, the grid clearing
        ' and the focus change.
        Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            ' Each value arrives as text and is converted implicitly into the target variable or
            ' control. A value that fails to convert is skipped under Resume Next, leaving that
            ' field at its reset value.
            NumB = DS.Tables("Stock_F").Rows(0)("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0)("CPay").ToString
            NumQ = DS.Tables("Stock_F").Rows(0)("NumRec").ToString
            NumInv.Text = DS.Tables("Stock_F").Rows(0)("NumInv").ToString
            PayTime.Text = DS.Tables("Stock_F").Rows(0)("PayTime").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0)("Date").ToString
            NumCode = DS.Tables("Stock_F").Rows(0)("NumCode").ToString
            SName.Text = DS.Tables("Stock_F").Rows(0)("Name").ToString
            SCode = DS.Tables("Stock_F").Rows(0)("Code").ToString
            NCustomer = DS.Tables("Stock_F").Rows(0)("NCustomer").ToString
            Customer.Text = DS.Tables("Stock_F").Rows(0)("Customer").ToString
            CCode = DS.Tables("Stock_F").Rows(0)("CCode").ToString
            TSale.Text = DS.Tables("Stock_F").Rows(0)("TSale").ToString
            SMoney.Text = DS.Tables("Stock_F").Rows(0)("Money").ToString
            RMoney.Text = DS.Tables("Stock_F").Rows(0)("RMoney").ToString
            SolM.Text = DS.Tables("Stock_F").Rows(0)("SolM").ToString
            ' The L labels mirror the loaded RMoney and SolM.
            LRMoney.Text = DS.Tables("Stock_F").Rows(0)("RMoney").ToString
            LSolM.Text = DS.Tables("Stock_F").Rows(0)("SolM").ToString
            Discount = DS.Tables("Stock_F").Rows(0)("Discount").ToString
            SolOther.Text = DS.Tables("Stock_F").Rows(0)("SolOther").ToString
            MVAT.Text = DS.Tables("Stock_F").Rows(0)("MVAT").ToString
            SolH.Text = DS.Tables("Stock_F").Rows(0)("SolH").ToString
            SalesMan.Text = DS.Tables("Stock_F").Rows(0)("SalesMan").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0)("Note").ToString
            Send = DS.Tables("Stock_F").Rows(0)("Send").ToString
            tTPay = DS.Tables("Stock_F").Rows(0)("TPay").ToString
            tNoInv = DS.Tables("Stock_F").Rows(0)("NoInv").ToString
            PayE = DS.Tables("Stock_F").Rows(0)("PayE").ToString
            Pay = DS.Tables("Stock_F").Rows(0)("Pay").ToString
            SolD = DS.Tables("Stock_F").Rows(0)("SolD").ToString
            SolPay = DS.Tables("Stock_F").Rows(0)("SolPay").ToString
            Payment = DS.Tables("Stock_F").Rows(0)("Payment").ToString
            ' The title shows the user, NumB, LastDate as dd/MM/yyyy and NumOrder. If LastDate is
            ' empty or not a date, CDate fails and the title is left unchanged.
            Me.Text = "فاتورة نقاط البيع / " & DS.Tables("Stock_F").Rows(0)("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0)("NumB").ToString & " - آخر تحديث : " _
                   & Format(CDate(DS.Tables("Stock_F").Rows(0)("LastDate").ToString), "dd/MM/yyyy") & " - " & DS.Tables("Stock_F").Rows(0)("NumOrder").ToString
            TPay.Text = DS.Tables("Stock_F").Rows(0)("TPay").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0)("Audit").ToString
        Else
            ' Not found: NumB is filled by Read_NumB_Stock_F with series "8", and PayTime by
            ' Read_PayTime_Stock_F for the card's date and TPay. The title then marks the card as
            ' new with that NumB.
            Call Read_NumB_Stock_F("8", NumB, "")
            Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            Me.Text = "فاتورة نقاط البيع / " & Users_UserName & " - جديد - " & NumB
        End If
        DS.Clear()
        '------------------------------------
        Majed()
        '------------------------------------
        dano = True
        '------------------------------------
        PCash = Payment
        ' Whatever SolPay leaves after the cash part goes to the bank part. For example, SolPay
        ' 250 and Payment 100 give PCash 100 and PCredit 150. If Payment exceeds SolPay, PCredit
        ' goes negative.
        PCredit = Round(SolPay - PCash, Users_Digits)
        '------------------------------------
        If MR = True Then
            ' The totals are recomputed when MR is True, and otherwise only when Users_Check(24)
            ' is False. With MR False and Users_Check(24) True, the stored values stay as loaded.
            Call Ref(1)
            Call Ref(2)
            Call SumNumbers(1, False)
            Call SumNumbers(2, False)
        Else
            If Users_Check(24) = False Then
                Call Ref(1)
                Call Ref(2)
                Call SumNumbers(1, False)
                Call SumNumbers(2, False)
            End If
        End If
        '------------------------------------
        For i As Integer = 0 To OldDG.RowCount - 1
            ' RowCount is read once when the loop starts. Removing index 0 that many times empties
            ' OldDG from the top.
            OldDG.Rows.RemoveAt(0)
        Next
        Me.CmdAddOrder.BackColor = Color.White
        '------------------------------------
        BBarCode.Focus()
        ' Runs last, after focus has moved to BBarCode and the card is fully set up.
        Call Open_Pole()
    End Sub
    ''' <summary>
    ''' Sets Ok to True when NumInv is unused, or used only by invoice NumRec itself. "وردية 4"
    ''' numbers are checked against 'إخراج' records; others are checked against CodeInv 0 or 8. If a
    ''' query throws, Ok stays False, so the number is treated as taken.
    ''' </summary>
    Private Sub Is_Older()
        ' Each database type runs the same query and scan with its own command and reader. If
        ' DatabaseType matches none of the three, no query runs and Ok keeps its previous value.
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            If TPay.Text = "وردية 4" Then
                GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'إخراج' And [NumInv] = @NumInv"
            Else
                GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where ([CodeInv] = 0 Or [CodeInv] = 8) And [NumInv] = @NumInv"
            End If
            GSQLCmd.Parameters.Clear()
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            GDR = GSQLCmd.ExecuteReader
            ' Every returned row is compared with NumRec. HasRows answers regardless of
            ' whether Read found a row.
            GDR.Read()
            ' Reset before any comparison, so a reader that throws below leaves the number counted
            ' as taken.
            Ok = False
            If GDR.HasRows = False Then
                ' No matching record means the number is free, so Ok becomes True.
                Ok = Not GDR.HasRows
            Else
                ' Only the first row is checked here. Ok becomes True when that row is this
                ' invoice's own record.
                If GDR("Number") = NumRec Then
                    Ok = (GDR("Number") = NumRec)
                ElseIf GDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            ' The scan stops at the first foreign row. For example, with NumRec 57 and rows 57
            ' then 60, Ok ends False.
            Do While Ok AndAlso GDR.Read()
                If GDR("Number") <> NumRec Then Ok = False
            Loop
            ' The reader is closed and the parameters cleared because the shared command is reused
            ' elsewhere. Under Resume Next these lines still run after an earlier failure.
            GDR.Close()
            GSQLCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.Access Then
            If TPay.Text = "وردية 4" Then
                ' The Access command uses a positional ? placeholder. OleDb binds parameters by
                ' order, so the "@NumInv" name given below plays no part in matching.
                AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'إخراج' And [NumInv] = ?"
            Else
                AccessCmd.CommandText = "Select [Number] from [Stock_F] Where ([CodeInv] = 0 Or [CodeInv] = 8) And [NumInv] = ?"
            End If
            AccessCmd.Parameters.Clear()
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            Ok = False
            If AccessDR.HasRows = False Then
                Ok = Not AccessDR.HasRows
            Else
                If AccessDR("Number") = NumRec Then
                    Ok = (AccessDR("Number") = NumRec)
                ElseIf AccessDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            Do While Ok AndAlso AccessDR.Read()
                If AccessDR("Number") <> NumRec Then Ok = False
            Loop
            AccessDR.Close()
            AccessCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.MySQL Then
            If TPay.Text = "وردية 4" Then
                MySQLCmd.CommandText = "Select Number from Stock_F Where NoInv = 'إخراج' And NumInv = @NumInv"
            Else
                MySQLCmd.CommandText = "Select Number from Stock_F Where (CodeInv = 0 Or CodeInv = 8) And NumInv = @NumInv"
            End If
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            Ok = False
            If MyDR.HasRows = False Then
                Ok = Not MyDR.HasRows
            Else
                If MyDR("Number") = NumRec Then
                    Ok = (MyDR("Number") = NumRec)
                ElseIf MyDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            Do While Ok AndAlso MyDR.Read()
                If MyDR("Number") <> NumRec Then Ok = False
            Loop
            MyDR.Close()
            MySQLCmd.Parameters.Clear()
        End If
        If Err.Number <> 0 Then Ok = False
    End Sub
End Class
