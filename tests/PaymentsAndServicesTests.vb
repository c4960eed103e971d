
''' <summary>Payments (menu Q) and services (menu Z), driven through their forms as a user would.</summary>
Public Class PaymentsAndServicesTests

    ''' <summary>A new database with a currency, a cash box 1801 and customers 1101 and 1102.</summary>
    Private Shared Sub Setup(ByVal Name As String)
        NewDatabase(Name)
        Data_Insert("ACC_Y", "[Money], [RMoney], [PMoney], [SolM], [SolN], [SolO]", "'دينار', 'JD', 'فلس', 1, 1, 1000")
        ' Each entry is a four-character code, a space and a name: Substring(0, 4) takes the code
        ' and Substring(5) skips the space, so a code of another length would split wrongly.
        ' Add_Rec_Empty returns the new row's Number, which the update then targets.
        For Each A In {"1801 الصندوق", "1101 زبون أول", "1102 زبون ثان"}
            Dim N As Integer = Add_Rec_Empty(1, "ACC_A")
            Data_UpDate("ACC_A", "[Code] = '" & A.Substring(0, 4) & "', [Name] = '" & A.Substring(5) & "', [Mos] = 1, [Money] = 'دينار'", " Where [Number] = " & N)
        Next
        ' The user's cash box is account 1801, so every receipt saved in these tests posts its
        ' other side to 1801, as the Balance checks on 1801 show.
        Users_Code1 = "1801" : Users_Name1 = "الصندوق" : Users_Money1 = "دينار" : Users_SolM1 = 1
        Users_Check(10) = True  ' cards open modeless, so the test drives them
        Users_Check(12) = True  ' a saved voucher is posted
    End Sub

    ''' <summary>
    ''' The most recently opened form of type T is the card the last click opened; Last throws if no
    ''' form of that type is open.
    ''' </summary>
    Private Shared Function Card(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().Last()
    End Function

    ''' <summary>
    ''' Walks up from the object's own class until a class declares a non-public instance method of
    ''' that name, then invokes it with Args. If no class in the chain has it, T becomes Nothing and
    ''' the loop throws. Args must already have the parameter types, which is why callers pass
    ''' CByte(2).
    ''' </summary>
    Private Shared Function Run(ByVal F As Object, ByVal Name As String, ParamArray Args() As Object) As Object
        Dim T As Type = F.GetType()
        Do While T.GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance) Is Nothing
            T = T.BaseType
        Loop
        Return T.GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, Args)
    End Function

    ''' <summary>A sales invoice of 300 to customer 1101, nothing paid yet; returns its Number.</summary>
    Private Shared Function New_Invoice(Optional ByVal NumInv As String = "S1") As Integer
        ' CodeInv 0 and NoInv 'مبيعات' make this a sales invoice owed by 1101 with a net of 300.
        ' The settling tests below pay against that 300.
        Dim N As Integer = Add_Rec_Empty(5, "Stock_F")
        Data_UpDate("Stock_F", "[NumInv] = '" & NumInv & "', [CodeInv] = 0, [NoInv] = 'مبيعات', [NoInvE] = 'Sales', [SolNet] = 300, [Money] = 'دينار', [SolM] = 1, [Code] = '1101', [Name] = 'زبون أول', [NumCode] = 2", " Where [Number] = " & N)
        Return N
    End Function

    ''' <summary>
    ''' Side is spliced in as the column name, so it must be Daen (credit) or Maden (debit).
    ''' </summary>
    Private Shared Function Balance(ByVal Code As String, ByVal Side As String) As Double
        Return CDbl(Scalar("SELECT [" & Side & "] FROM [ACC_A] WHERE [Code] = '" & Code & "'"))
    End Function

    <Fact>
    Public Sub Receipts_SavedToTheAccounts_FoundEditedDeleted()
        Setup("p5_q1")
        Dim L As New FrmQAA1
        L.Show()
        L.P05.PerformClick()
        Dim C = Card(Of FrmQNA1)()
        ' The reply is queued before the click so the refusal's message box is dismissed. DoEvents
        ' then lets it close before the count is read.
        Answer("OK")                         ' no account: the card refuses to save
        C.CmdSave.PerformClick()
        Application.DoEvents()
        Assert.Equal(0L, CLng(Scalar("SELECT COUNT(*) FROM [ACC_D]")))
        C.SCode.Text = "1101" : C.Amount.Text = "150" : C.Notes.Text = "مرجع" : C.Note.Text = "ملاحظة"
        C.CmdSave.PerformClick()
        C.Close()
        ' A receipt credits the customer (Daen) and debits the cash box (Maden) by the same
        ' amount.
        Assert.Equal(150.0, Balance("1101", "Daen"))
        Assert.Equal(150.0, Balance("1801", "Maden"))
        L.P07.PerformClick()
        Assert.Equal(1, L.DG.RowCount)
        ' P04 opens the listed voucher, the only row, back in a card for editing.
        L.P04.PerformClick()
        C = Card(Of FrmQNA1)()
        Assert.Equal("مرجع", C.Notes.Text)
        Assert.Equal("ملاحظة", C.Note.Text)
        ' Saving an edit replaces the voucher's postings instead of adding to them, so both
        ' balances become 200, not 150 + 200 = 350.
        C.Amount.Text = "200" : C.CmdSave.PerformClick()
        Answer("إلغاء")                       ' print: the voucher and its amount in words reach the report file
        C.CmdPrint.PerformClick() : C.Close()
        ' The print step writes to Report.mdb beside the program, read here through the Jet
        ' provider. Total1 holds the amount 200 in words.
        Using Con As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
            Con.Open()
            Assert.Equal("مائتان", New OleDbCommand("SELECT [Total1] FROM [Temp]", Con).ExecuteScalar())
        End Using
        Assert.Equal(200.0, Balance("1101", "Daen"))
        Assert.Equal(200.0, Balance("1801", "Maden"))
        ' Filtering the list on the other customer finds none of 1101's vouchers.
        L.SCode.Text = "1102"
        L.P07.PerformClick()
        Assert.Equal(0, L.DG.RowCount)
        L.SCode.Text = "" : L.P07.PerformClick()
        ' Deleting the selected voucher removes its row from ACC_D and takes its 200 back off the
        ' customer's credit.
        L.DG.Rows(0).Selected = True
        Users_Check(1) = False
        L.P03.PerformClick()
        Assert.Equal(0L, CLng(Scalar("SELECT COUNT(*) FROM [ACC_D]")))
        Assert.Equal(0.0, Balance("1101", "Daen"))
        L.Close()
    End Sub

    <Fact>
    Public Sub Receipts_English_PaymentVoucher()
        Setup("p5_q1e")
        Dim L As New FrmQAE1
        L.Show()
        L.P05.PerformClick()
        Dim C = Card(Of FrmQNE1)()
        ' A payment voucher posts the other way round from a receipt: the customer is debited and
        ' the cash box credited by 75.5.
        C.NoInv.Text = "Payment Voucher" : C.SCode.Text = "1102" : C.Amount.Text = "75.5"
        C.CmdSave.PerformClick() : C.Close()
        Assert.Equal(75.5, Balance("1102", "Maden"))
        Assert.Equal(75.5, Balance("1801", "Daen"))
        L.P07.PerformClick()
        ' Column 2 of the list holds the voucher type, and TotalOut shows the sum paid out.
        Assert.Equal("Payment Voucher", L.DG.Item(2, 0).Value)
        Assert.Contains("75.5", L.TotalOut.Text)
        L.Close()
    End Sub

    <Fact>
    Public Sub SettlingInvoices_PaysTwoInvoices_AndDeleteUndoesOne()
        Setup("p5_q2")
        ' Two sales invoices of 300 each for customer 1101, numbered S1 and S2.
        Dim Inv1 As Integer = New_Invoice("S1"), Inv2 As Integer = New_Invoice("S2")
        Dim L As New FrmQAA2
        L.Show()
        L.P05.PerformClick()
        Dim M = Card(Of FrmQMA2)()
        ' The two invoices fill grid rows 0 and 1. Column 5, the amount to pay, starts at what is
        ' still owed, the full 300.
        Run(M, "Check_Wafa", "S1", 3, 0)
        Run(M, "Check_Wafa", "S2", 3, 1)
        Assert.Equal(300.0, Val(M.DG.Item(5, 0).Value))
        M.DG.CurrentCell = M.DG.Item(5, 0)
        ' Activation_Item(2) opens the cell editor Text1, and PSetCellValue writes its text into
        ' cell (5, 0). 500 exceeds the 300 left and is refused, while 200 is kept.
        For Each Amount In {"500", "200"}           ' more than is left is refused
            Run(M, "Activation_Item", CByte(2)) : M.Text1.Text = Amount : Run(M, "PSetCellValue", 5, 0)
        Next
        ' Paying 200 of 300 turns the row's status in column 11 into a partial payment.
        Assert.Equal(200.0, Val(M.DG.Item(5, 0).Value))
        Assert.Equal("دفعة جزئية", M.DG.Item(11, 0).Value)
        Run(M, "S_Save")
        Run(M, "S_Save")                              ' saved again: each voucher keeps its number
        ' One voucher per settled invoice: two distinct NumB values after two saves means the
        ' second save reused the numbers.
        Assert.Equal(2L, CLng(Scalar("SELECT COUNT(DISTINCT [NumB]) FROM [ACC_D]")))
        M.Close()
        ' Each invoice's SolPay holds what was paid on it, and the customer's credit is their sum:
        ' 200 + 300 = 500.
        Assert.Equal(200.0, CDbl(Scalar("SELECT [SolPay] FROM [Stock_F] WHERE [Number] = " & Inv1)))
        Assert.Equal(300.0, CDbl(Scalar("SELECT [SolPay] FROM [Stock_F] WHERE [Number] = " & Inv2)))
        Assert.Equal(500.0, Balance("1101", "Daen"))
        L.P07.PerformClick()
        Assert.Equal(2, L.DG.RowCount)
        ' Row 0 is S1's voucher. Deleting it resets S1's SolPay to 0 and lowers the credit by 200,
        ' from 500 to 300.
        L.DG.Rows(0).Selected = True
        Users_Check(1) = False
        L.P03.PerformClick()
        Assert.Equal(0.0, CDbl(Scalar("SELECT [SolPay] FROM [Stock_F] WHERE [Number] = " & Inv1)))
        Assert.Equal(300.0, Balance("1101", "Daen"))
        L.Close()
    End Sub

    <Fact>
    Public Sub SettlingInvoices_English_EditThroughTheCard()
        Setup("p5_q2e")
        Dim Inv As Integer = New_Invoice()
        Dim L As New FrmQAE2
        L.Show()
        L.P05.PerformClick()
        Dim M = Card(Of FrmQME2)()
        Assert.Equal("Amount Paid", M.DG.Columns(5).HeaderText)
        Run(M, "Check_Wafa", "S1", 3, 0)
        ' SaveRec(0) saves only grid row 0, paying S1 in full.
        Run(M, "SaveRec", 0)
        M.Close()
        Assert.Equal(300.0, CDbl(Scalar("SELECT [SolPay] FROM [Stock_F] WHERE [Number] = " & Inv)))
        L.P07.PerformClick()
        ' P04 reopens the settlement's voucher, listed by P07, in the single-voucher card.
        L.P04.PerformClick()
        Dim C = Card(Of FrmQNE2)()
        C.Amount.Text = "120"
        C.CmdSave.PerformClick() : C.Close()
        Assert.Equal(120.0, CDbl(Scalar("SELECT [SolPay] FROM [Stock_F] WHERE [Number] = " & Inv)))
        Assert.Equal(120.0, Balance("1101", "Daen"))
        ' ACC_E summing to 120 shows that the edit rewrote the voucher's line instead of adding a
        ' second one beside the first 300.
        Assert.Equal(120.0, CDbl(Scalar("SELECT SUM([Daen]) FROM [ACC_E]")))   ' the payment keeps its line
        L.P07.PerformClick()
        Assert.Equal(1, L.DG.RowCount)
        L.Close()
    End Sub

    <Fact>
    Public Sub SettlingInvoices_EditThroughTheCard_KeepsThePaymentLine()
        Setup("p5_q2a")
        Dim Inv As Integer = New_Invoice()
        Dim L As New FrmQAA2
        L.Show()
        L.P05.PerformClick()
        Dim M = Card(Of FrmQMA2)()
        Run(M, "Check_Wafa", "S1", 3, 0)
        Run(M, "S_Save")
        M.Close()
        L.P07.PerformClick()
        L.P04.PerformClick()
        Dim C = Card(Of FrmQNA2)()
        ' The same edit through the Arabic card: 300 lowered to 60 changes both the invoice's
        ' SolPay and the line's credit, with one voucher still listed.
        C.Amount.Text = "60"
        C.CmdSave.PerformClick() : C.Close()
        Assert.Equal(60.0, CDbl(Scalar("SELECT [SolPay] FROM [Stock_F] WHERE [Number] = " & Inv)))
        Assert.Equal(60.0, CDbl(Scalar("SELECT SUM([Daen]) FROM [ACC_E]")))
        L.P07.PerformClick()
        Assert.Equal(1, L.DG.RowCount)
        L.Close()
    End Sub

    <Fact>
    Public Sub Cheques_ListsTheChequeReceiptsAndTheirTotal()
        Setup("p5_q3")
        Users_Code11 = "1801" : Users_Name11 = "الصندوق"
        For Each Code In {"1101", "1102"}
            ' These globals are set before each FrmQNA1 is created, the same way New_Receipt does,
            ' because the card is opened directly rather than from the list.
            T_NumRec = 0 : tNoInv = "إيصال قبض" : New_Edit(12) = True
            Dim C As New FrmQNA1
            C.Show()
            C.SCode.Text = Code : C.Amount.Text = "250" : C.SNumInv.Text = " Cheques"
            ' The cheque number goes in Customer and its due date, 30 days ahead, in CCode.
            C.Customer.Text = "CH-" & Code : C.CCode.Value = Now.Date.AddDays(30)
            C.CmdSave.PerformClick() : C.Close()
        Next
        Dim L As New FrmQAA3
        L.Show()
        Assert.Equal(2, L.DG.RowCount)
        ' Two cheques of 250 make the listed total of 500.
        Assert.Contains("500", L.Maden.Text)
        L.NCustomer.Text = "999"                    ' no cheque of that value
        Run(L, "Flex_Ref")
        Assert.Equal(0, L.DG.RowCount)
        L.Close()
        ' The English list is built while xLang is 1, and xLang is set back to 0 so the tests
        ' after it open Arabic forms.
        xLang = 1
        Dim E As New FrmQAE3
        E.Show()
        xLang = 0
        Assert.Equal(2, E.DG.RowCount)
        Assert.Equal("Cheque No", E.DG.Columns(2).HeaderText)
        E.Close()
    End Sub

    ''' <summary>A posted receipt of 150 from customer 1101 into the cash box, saved by FrmQNA1.</summary>
    Private Shared Sub New_Receipt()
        T_NumRec = 0 : tNoInv = "إيصال قبض" : New_Edit(12) = True
        Dim C As New FrmQNA1
        C.Show()
        C.SCode.Text = "1101" : C.Amount.Text = "150"
        C.CmdSave.PerformClick() : C.Close()
    End Sub

    <Fact>
    Public Sub RebuildBalances_ReplaysThePostedVouchers()
        Setup("p5_z2")
        New_Receipt()
        ' An empty Where updates every row, which spoils every balance and unlinks the lines from
        ' their accounts before the rebuild.
        Data_UpDate("ACC_A", "[Daen] = 999, [Maden] = 5", "")
        Data_UpDate("ACC_E", "[NumCode] = 0", "")
        Dim S As New FrmStrA
        S.Show()
        S.Check1.Checked = True : S.Check3.Checked = True
        S.CmdOk.PerformClick()
        ' The rebuild replays the one receipt of 150: the customer's credit is 150 and the debit 0
        ' again, the cash box is debited 150, and the line's NumCode points at 1101's Number.
        Assert.Equal(150.0, Balance("1101", "Daen"))
        Assert.Equal(0.0, Balance("1101", "Maden"))
        Assert.Equal(150.0, Balance("1801", "Maden"))
        Assert.Equal(Scalar("SELECT [Number] FROM [ACC_A] WHERE [Code] = '1101'"), Scalar("SELECT [NumCode] FROM [ACC_E]"))
    End Sub

    <Fact>
    Public Sub MoveCustomer_MovesTheMovementsToTheOtherAccount()
        Setup("p5_z8")
        New_Receipt()
        Dim F As New FrmZAE8
        F.Show()
        ' With no account 9999, OK stays disabled. A known target enables it.
        F.F_Code.Text = "1101" : F.T_Code.Text = "9999"  ' an unknown account: nothing to move to
        Assert.False(F.CmdOk.Enabled)
        F.T_Code.Text = "1102"
        Assert.True(F.CmdOk.Enabled)
        ' Yes confirms the move, and OK dismisses the message that follows.
        Answer("Yes", "OK")
        F.CmdOk.PerformClick()
        ' The moved line takes the code, name and record Number of the target account.
        Assert.Equal("1102", Scalar("SELECT [Code] FROM [ACC_E]"))
        Assert.Equal("زبون ثان", Scalar("SELECT [Name] FROM [ACC_E]"))
        Assert.Equal(Scalar("SELECT [Number] FROM [ACC_A] WHERE [Code] = '1102'"), Scalar("SELECT [NumCode] FROM [ACC_E]"))
    End Sub

    <Fact>
    Public Sub MoveItem_MovesTheItemLinesToTheOtherItem()
        Setup("p5_z9")
        For Each A In {"I1 مادة أولى G1", "I2 مادة ثانية G2"}
            ' Splitting on spaces gives code, two name words and group, so each entry must have
            ' exactly four words.
            Dim P() As String = A.Split(" "c)
            Dim N As Integer = Add_Rec_Empty(3, "Stock_A")
            Data_UpDate("Stock_A", "[Code] = '" & P(0) & "', [NameA] = '" & P(1) & " " & P(2) & "', [SGroup] = '" & P(3) & "'", " Where [Number] = " & N)
        Next
        ' One line of 4 of item I1, which the move must rewrite as I2.
        Data_Insert("Stock_G", "[Number], [Num], [Code], [Name], [SGroup], [Qty], [Gather]", "1, 1, 'I1', 'مادة أولى', 'G1', 4, " & Change_To_String(False))
        Dim F As New FrmZAA9
        F.Show()
        F.F_Code.Text = "I1" : F.T_Code.Text = "I2"
        ' WithoutTable runs the click while Stock_G is unavailable and returns the message shown,
        ' which must report the missing table.
        Assert.Contains("doesn't exist", WithoutTable("Stock_G", Sub() F.CmdOk.PerformClick()))  ' a failed move says so, not success
        Answer("Yes", "OK")
        F.CmdOk.PerformClick()
        ' After the move the line carries I2's code, name and group.
        Assert.Equal("I2", Scalar("SELECT [Code] FROM [Stock_G]"))
        Assert.Equal("مادة ثانية", Scalar("SELECT [Name] FROM [Stock_G]"))
        Assert.Equal("G2", Scalar("SELECT [SGroup] FROM [Stock_G]"))
    End Sub

    <Fact>
    Public Sub PhoneBook_SavesFindsAndDeletes_ANameIsNeeded()
        Setup("p5_z4")
        Dim F As New FrmZAA4
        F.Show()
        F.DG.Rows.Add("1", "سامي", "خليل", "0791111111")
        F.DG.Rows.Add("2", "", "", "0792222222")     ' no name: refused, nothing written
        Answer("OK")
        ' One row without a name refuses the whole save, so even the complete first row is not
        ' written.
        F.P02.PerformClick()
        Application.DoEvents()
        Assert.Equal(0L, CLng(Scalar("SELECT COUNT(*) FROM [Phones]")))
        ' Column 1 is the first name. Filling it in row 1 lets the save write both rows.
        F.DG(1, 1).Value = "ريم"
        F.P02.PerformClick()
        Assert.Equal(2L, CLng(Scalar("SELECT COUNT(*) FROM [Phones]")))
        F.SName.Text = "0792"
        Run(F, "Flex_Ref")
        Assert.Equal(2, F.DG.RowCount)
        Assert.Equal("ريم", F.DG(1, 0).Value)
        ' Row 0 holds the other entry, so after deleting it only Sami's remains.
        F.DG.Rows(0).Selected = True
        Answer("Yes")
        F.P03.PerformClick()
        Assert.Equal("سامي", Scalar("SELECT [FirstName] FROM [Phones]"))
        F.Close()
        Dim E As New FrmZAE4
        E.Show()
        Assert.Equal("First Name", E.DG.Columns(1).HeaderText)
        E.Close()
    End Sub

    <Fact>
    Public Sub Calculator_ComputesAndShowsDivisionByZero()
        Dim C As New Calculator
        C.Show()
        ' Pressing 1, 2, Bttn01, 3, Bttn05 gives 15, that is 12 + 3 =.
        For Each B In {C.Bttn1, C.Bttn2, C.Bttn01, C.Bttn3, C.Bttn05}
            B.PerformClick()
        Next
        Assert.Equal("15", C.LBlDisplay.Text)
        ' A division by 0, ended with the same Bttn05, shows E instead of a number.
        For Each B In {C.Bttn04, C.Bttn0, C.Bttn05}
            B.PerformClick()
        Next
        Assert.Equal("E", C.LBlDisplay.Text)
        C.Close()
    End Sub

    <Fact>
    Public Sub Calculator_KeepsANumberAlone_AndAPointAfterAnOperator()
        Dim C As New Calculator
        C.Show()
        ' A number followed at once by Bttn05 stays as it is.
        For Each B In {C.Bttn5, C.Bttn05}
            B.PerformClick()
        Next
        Assert.Equal("5", C.LBlDisplay.Text)
        ' After +, a point then 5 is read as 0.5, so the result is 5 + 0.5 = 5.5.
        For Each B In {C.Bttn01, C.Bttn08, C.Bttn5, C.Bttn05}
            B.PerformClick()
        Next
        Assert.Equal("5.5", C.LBlDisplay.Text)
        C.Close()
    End Sub

    <Fact>
    Public Sub About_ShowsTheProgramAndTheUser()
        Setup("p5_z3")
        Dim F As New FrmAbout
        F.Show()
        Assert.Contains("Admin", F.Label1.Text)
        F.Close()
    End Sub

    <Fact>
    Public Sub DailyReport_TakesTheDaysVouchersOfTheChosenMethod()
        Setup("p5_q4")
        New_Receipt()
        Users_Text05 = "1801" : Users_Text06 = "البنك"
        T_NumRec = 0 : tNoInv = "إيصال قبض" : New_Edit(12) = True
        Dim C As New FrmQNA1
        C.Show()
        ' This second receipt is marked Bank, so a report for Cash must name 1101's receipt and
        ' leave 1102 out.
        C.SCode.Text = "1102" : C.Amount.Text = "80" : C.SNumInv.Text = "Bank"
        C.CmdSave.PerformClick() : C.Close()
        ' The TEMP folder is created if missing, and any earlier file is deleted, so reading the
        ' PDF afterwards proves this run wrote it.
        Dim File As String = IO.Path.Combine(IO.Directory.CreateDirectory(IO.Path.Combine(Application.StartupPath, "TEMP")).FullName, "تقرير 7.PDF")
        IO.File.Delete(File)
        Dim F As New FrmQAA4
        F.Show()
        F.MOfPay.Text = "Cash"
        Answer("إرسال بالإيميل", "لا")          ' the report is written out for the e-mail, which is not sent
        F.CmdOk.PerformClick()
        Dim Text As String = IO.File.ReadAllText(File)
        Assert.Contains("زبون أول", Text)
        Assert.DoesNotContain("زبون ثان", Text)
        F.Close()
    End Sub

    <Fact>
    Public Sub AmountInWords_ArabicAndEnglish()
        ' The second argument changes the wording: in English, capitalised words when True and
        ' lower case with hyphens when False.
        Assert.Equal("ألف و مائتان و خمسون", NumberToArWord(1250, True))
        Assert.Equal("ثلاثة ملايين و واحد و عشرون", NumberToArWord(3000021, True))
        Assert.Equal("اثنتان", NumberToArWord(2, False))
        Assert.Equal("One Thousand Two Hundred Fifty", NumberToEnWord(1250, True))
        Assert.Equal("twenty-one million five", NumberToEnWord(21000005, False))
        Assert.Equal("zero", NumberToEnWord(0, False))
    End Sub

    <Fact>
    Public Sub Receipts_English_ANumberUsedTwiceIsRefused()
        Setup("p5_q1n")
        For Each Code In {"1101", "1102"}
            T_NumRec = 0 : tNoInv = "Receipt Voucher" : New_Edit(12) = True
            Dim C As New FrmQNE1
            C.Show()
            ' Both cards ask for the same voucher number R-7. The second save is refused, its
            ' number is replaced, and only one voucher is stored.
            C.SNumRec.Text = "R-7" : C.SCode.Text = Code : C.Amount.Text = "10"
            Answer("OK")
            C.CmdSave.PerformClick()
            Application.DoEvents()
            If Code = "1102" Then Assert.NotEqual("R-7", C.SNumRec.Text)
            C.Close()
        Next
        Assert.Equal(1L, CLng(Scalar("SELECT COUNT(*) FROM [ACC_D]")))
    End Sub

    ''' <summary>A voucher whose line insert fails says so, and the card is not marked saved.</summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub Receipts_FailedSave_IsShown(ByVal Lang As Byte)
        Setup("p5_q1_failed_" & Lang)
        ' FrmQAE1 can be held in a FrmQAA1 variable, so one path drives both languages.
        Dim L As FrmQAA1 = If(Lang = 0, New FrmQAA1, New FrmQAE1)
        L.Show() : L.P05.PerformClick()
        ' The two cards have different types, so their controls are reached by name through
        ' Controls.Find.
        Dim C As Form = If(Lang = 0, CType(Card(Of FrmQNA1)(), Form), Card(Of FrmQNE1)())
        C.Controls.Find("SCode", True)(0).Text = "1101" : C.Controls.Find("Amount", True)(0).Text = "150"
        ' WithoutTable returns the message the save showed with ACC_E unavailable. A non-empty
        ' message means the failure was reported.
        Assert.NotEqual("", WithoutTable("ACC_E", Sub() CType(C.Controls.Find("CmdSave", True)(0), Button).PerformClick()))
        C.Close() : L.Close()
    End Sub

    <Fact>
    Public Sub Receipts_AnExportedReceiptIsLockedAndKept()
        Setup("p5_q1x")
        New_Receipt()
        ' Every voucher is marked audited, and with Users_CheckL(40) off such a voucher is locked.
        Data_UpDate("ACC_D", "[Audit] = " & Change_To_String(True), "")
        Users_CheckL(40) = False
        Dim L As New FrmQAA1
        L.Show()
        L.P04.PerformClick()
        ' The locked voucher opens with Save disabled.
        Assert.False(Card(Of FrmQNA1)().CmdSave.Enabled)
        Card(Of FrmQNA1)().Close()
        L.DG.Rows(0).Selected = True
        Users_Check(1) = False
        Answer("OK")
        L.P03.PerformClick()
        ' The delete is refused too: the voucher and its 150 credit stay.
        Assert.Equal(1L, CLng(Scalar("SELECT COUNT(*) FROM [ACC_D]")))
        Assert.Equal(150.0, Balance("1101", "Daen"))
        L.Close()
        Users_CheckL(40) = True
    End Sub

    <Fact>
    Public Sub PhoneBook_English_KeepsRowsTypedInTheGrid_ShowsThemAllAfterSave()
        Setup("i14_z4e")
        Dim F As New FrmZAE4
        F.Show()
        Application.DoEvents()
        ' The search box beside the "Find :" label must be at least 180 wide.
        Assert.True(F.SName.Width >= 180)                                  ' the search box after "Find :"
        StartAndFileTests.Type_In(F.DG, 1, 0, "Adam")
        F.DG.EndEdit()                                                     ' on to the new row
        F.DG.CurrentCell = F.DG(0, 0)                                      ' which is left empty
        StartAndFileTests.Type_In(F.DG, 1, F.DG.NewRowIndex, "Basil")
        StartAndFileTests.Type_In(F.DG, 3, F.DG.CurrentCell.RowIndex, "0793333333")
        Answer()
        F.P02.PerformClick()
        Assert.Equal("", Unexpected)
        Assert.Equal(2L, CLng(Scalar("SELECT COUNT(*) FROM [Phones]")))
        Assert.Equal("0793333333", Scalar("SELECT [Phone1] FROM [Phones] WHERE [FirstName] = 'Basil'"))
        ' Both typed rows are still in the grid after the save; the empty new-row placeholder is
        ' not counted.
        Assert.Equal(2, F.DG.Rows.Cast(Of DataGridViewRow).Count(Function(R) Not R.IsNewRow))
        F.SName.Text = "Bas"
        Run(F, "Flex_Ref")
        ' After the search for "Bas", row 0 is Basil's. Changing its last name and saving updates
        ' the stored row instead of adding one.
        StartAndFileTests.Type_In(F.DG, 2, 0, "Smith")
        F.P02.PerformClick()
        Assert.Equal("Smith", Scalar("SELECT [LastName] FROM [Phones] WHERE [FirstName] = 'Basil'"))
        F.Close()
    End Sub

    <Fact>
    Public Sub SettlingInvoices_English_KeyWithoutCell_AndEnglishReference()
        Setup("i14_q2e")
        New_Invoice("S1")
        Dim L As New FrmQAE2
        L.Show()
        L.P05.PerformClick()
        Dim M = Card(Of FrmQME2)()
        ' With no current cell, a key press has nothing to edit and must not throw.
        M.DG.CurrentCell = Nothing
        Run(M, "DG_KeyPress", M.DG, New KeyPressEventArgs("5"c))          ' no cell to edit: nothing happens
        Run(M, "Check_Wafa", "S1", 3, 0)
        Assert.Equal("Full Payment", M.DG.Item(11, 0).Value)
        M.DG.CurrentCell = M.DG.Item(5, 0)
        ' Paying 100 of the 300 owed turns the status to Partial Payment, and the saved voucher
        ' keeps that English text in its Note.
        Run(M, "Activation_Item", CByte(2)) : M.Text1.Text = "100" : Run(M, "PSetCellValue", 5, 0)
        Assert.Equal("Partial Payment", M.DG.Item(11, 0).Value)
        Run(M, "S_Save")
        M.Close()
        Assert.Equal("Partial Payment", Scalar("SELECT [Note] FROM [ACC_D]"))
        L.Close()
    End Sub

    ''' <summary>
    ''' The receipt card writes the fraction of the amount in the parts of its currency, as the
    ''' printout does: 125.5 dinars of 1000 fils are 125 and 500 fils, 10.57 dollars of 100 cents
    ''' 10 and 57 cents.
    ''' </summary>
    <Fact>
    Public Sub Receipts_AmountInWords_CountsTheFractionInTheCurrencysParts()
        Setup("i16_p5_words")
        ' A second currency, dollars, with 100 parts each; the dinar from Setup has 1000.
        Data_Insert("ACC_Y", "[Money], [RMoney], [PMoney], [SolM], [SolN], [SolO]", "'دولار', 'USD', 'سنت', 1, 1, 100")
        For Lang As Byte = 0 To 1
            Dim L As FrmQAA1 = If(Lang = 0, New FrmQAA1, New FrmQAE1)
            L.Show()
            L.P05.PerformClick()
            Dim C As Form = If(Lang = 0, CType(Card(Of FrmQNA1)(), Form), Card(Of FrmQNE1)())
            ' Sets the card's currency and amount, then reads the words shown in Label9.
            Dim Words = Function(Money As String, Amount As String) As String
                            C.Controls.Find("SMoney", True)(0).Text = Money : C.Controls.Find("Amount", True)(0).Text = Amount
                            Return C.Controls.Find("Label9", True)(0).Text
                        End Function
            ' 125.5 dinars are 125 and 0.5 × 1000 = 500 fils.
            Assert.Equal(If(Lang = 0, "مائة و خمسة و عشرون , خمسمائة", "One Hundred Twenty-Five , Five Hundred"), Words("دينار", "125.5"))
            ' 10.57 dollars are 10 and 0.57 × 100 = 57 cents.
            Assert.Equal(If(Lang = 0, "عشرة , سبعة و خمسون", "Ten , Fifty-Seven"), Words("دولار", "10.57"))
            C.Close() : L.Close()
        Next
    End Sub

End Class
