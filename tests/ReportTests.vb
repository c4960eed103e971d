
''' <summary>
''' The reports (menu B), each opened through FrmMain's menu handler in both languages on one
''' database the program made, filled with two customers, two items, two salesmen, a goods-in note
''' and two sales invoices (sales 100 and 15, profit 64 and 10).
''' </summary>
Public Class ReportTests

    ''' <summary>
    ''' Besides the handlers it runs, Main marks that Seed has already built the database. Every
    ''' test in this class therefore shares one database, so tests that change rows put them back.
    ''' </summary>
    Private Shared Main As FrmMain
    ''' <summary>
    ''' The date is stored as text in this yyyy/MM/dd form by the Doc prefix and the visit row.
    ''' </summary>
    Private Shared ReadOnly Today As String = Format(Now.Date, "yyyy/MM/dd")
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>A row added by the program's Add_Rec_Empty and filled; returns its Number.</summary>
    Private Shared Function Add(ByVal Table As String, ByVal SetList As String) As Integer
        Dim N As Integer = Add_Rec_Empty(0, Table)
        Data_UpDate(Table, SetList, " Where [Number] = " & N)
        Return N
    End Function

    Private Shared Sub Line(ByVal N As Integer, ByVal Num As Integer, ByVal Item As Integer, ByVal Qty As Double, ByVal Price As Double, ByVal Profit As Double)
        ' Copies the group, code, record Number and Arabic name from the Stock_A row Item. The
        ' date fills both date columns through @P2, and Total is Qty × Price. For example,
        ' Line(F2, 1, I1, 4, 15, 40) stores a total of 60 and a profit of 40.
        Data_Execute("INSERT INTO [Stock_G] ([Number], [Num], [Stock], [SGroup], [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]) " &
                     "SELECT @P0, @P1, 'ST1', [SGroup], [Number], [Code], [NameA], '', '', '', '', '', @P2, @P2, '', '', 0, 0, @P3, @P4, @P5, 1, @P6, 0 FROM [Stock_A] WHERE [Number] = @P7",
                     N, Num, Now.Date, Qty, Price, Qty * Price, Profit, Item)
    End Sub

    Private Shared Sub Seed()
        ' The data is built only on the first call.
        If Main IsNot Nothing Then Exit Sub
        NewDatabase("p6_reports")
        Users_Check(10) = True
        Add("ACC_Y", "[Money] = 'ل.س', [RMoney] = 'SYP', [SolM] = 1")
        Add("Stock_W", "[Name] = 'G1'") : Add("Stock_W", "[Name] = 'G2'") : Add("Stock_V", "[Name] = 'ST1'")
        ' C1 opens with a debit balance of 15, the figure MenuB1 sums in Rased.
        Dim C1 = Add("ACC_A", "[Code] = 'C1', [Name] = 'Ali', [Money] = 'ل.س', [Mos] = 1, [Rased] = 15, [SRased] = 'مدين', [SRasedE] = 'Debit'")
        Dim C2 = Add("ACC_A", "[Code] = 'C2', [Name] = 'Sami', [Money] = 'ل.س', [Mos] = 1")
        Dim I1 = Add("Stock_A", "[Code] = 'I1', [NameA] = 'قلم', [NameE] = 'Pen', [SGroup] = 'G1', [NoPec] = 'مخزنية', [Money] = 'ل.س'")
        Dim I2 = Add("Stock_A", "[Code] = 'I2', [NameA] = 'دفتر', [NameE] = 'Book', [SGroup] = 'G2', [NoPec] = 'مخزنية', [Money] = 'ل.س', [Type2] = 'علبة'")
        Add("ACC_B", "[Code] = 'E1', [Name] = 'Salem', [Allow] = 1")
        Add("Employee", "[Code] = 'E1', [NameA] = 'سالم', [NameE] = 'Salem', [JobType] = 'مندوب'")
        ' A shared prefix for every document: dated today, posted and valid, in the one currency
        ' at rate 1.
        Dim Doc As String = "[Date] = '" & Today & "', [SolM] = 1, [Money] = 'ل.س', [SSend] = 'مرحل', [SSendE] = 'Posted', [Pay] = 'صالحة', [PayE] = 'Valid', "
        ' The goods-in note: 10 pens at 5 and 5 books at 8 make 90.
        Dim F1 = Add("Stock_F", Doc & "[NumInv] = '1', [CodeInv] = 2, [NoInv] = 'إدخال', [NoInvE] = 'Products In', [SolNet] = 90, [Total] = 90")
        Line(F1, 1, I1, 10, 5, 0) : Line(F1, 2, I2, 5, 8, 0)
        ' Sale 1 to Ali: 4 pens at 15 and 2 books at 20 make 100, all paid. The profit is 40 + 24
        ' = 64.
        Dim F2 = Add("Stock_F", Doc & "[NumInv] = '1', [CodeInv] = 0, [NoInv] = 'مبيعات', [NoInvE] = 'Sales', [NumCode] = " & C1 & ", [Code] = 'C1', [Name] = 'Ali', [SalesMan] = 'Salem', [Total] = 100, [SolNet] = 100, [SolPay] = 100, [SolRet] = 64")
        Line(F2, 1, I1, 4, 15, 40) : Line(F2, 2, I2, 2, 20, 24)
        ' Sale 2 to Sami: 1 pen at 15, unpaid, profit 10. Its salesman Rami has no ACC_B row.
        ' Together with sale 1 this gives the report totals of 115 sold and 74 profit.
        Dim F3 = Add("Stock_F", Doc & "[NumInv] = '2', [CodeInv] = 0, [NoInv] = 'مبيعات', [NoInvE] = 'Sales', [NumCode] = " & C2 & ", [Code] = 'C2', [Name] = 'Sami', [SalesMan] = 'Rami', [Total] = 15, [SolNet] = 15, [SolPay] = 0, [SolRet] = 10")
        Line(F3, 1, I1, 1, 15, 10)
        ' I2 has 2 in its second unit too; the second-unit columns hold 0, not NULL, as the statements write them.
        Data_Insert("Stock_B", "[Number], [Code], [Pay], [Stock], [Mensure], [Color], [NumIn1], [NumOut1], [NumNow1], [NumIn2], [NumOut2], [NumNow2]", I1 & ", 'I1', 'صالحة', 'ST1', '', '', 10, 5, 5, 0, 0, 0")
        ' I1's current quantity of 5 and I2's 3, plus 2 in I2's second unit, match the goods-in
        ' less the sales.
        Data_Insert("Stock_B", "[Number], [Code], [Pay], [Stock], [Mensure], [Color], [NumIn1], [NumOut1], [NumNow1], [NumIn2], [NumOut2], [NumNow2]", I2 & ", 'I2', 'صالحة', 'ST1', '', '', 5, 2, 3, 2, 0, 2")
        ' A visit of 50 by Salem to C1, which MenuB7 sums in Amount.
        Add("ACC_K", "[FDate] = '" & Today & "', [NoInv] = 'زيارة', [NoInvE] = 'Visit', [UserName] = 'Salem', [Code1] = 'C1', [Name1] = 'Ali', [Amount] = 50")
        Main = New FrmMain
    End Sub

    ''' <summary>Runs menu handler Menu in language Lang and returns the form it opened.</summary>
    Private Shared Function Open(ByVal Menu As String, ByVal Lang As Byte) As Form
        Seed()
        xLang = Lang
        ' The handler runs with a null sender and arguments. xLang is set first because the opened
        ' form takes its language from it. The new form is taken as Main's last owned form, so a
        ' handler that opens none makes this throw.
        Main.GetType().GetMethod(Menu & "_Click", Flags).Invoke(Main, New Object() {Nothing, Nothing})
        Return Main.OwnedForms(Main.OwnedForms.Length - 1)
    End Function

    Private Shared Function Find(ByVal F As Form, ByVal Name As String) As Control
        ' The first control of that name anywhere in the form's control tree; a missing name
        ' throws.
        Return F.Controls.Find(Name, True)(0)
    End Function

    ''' <summary>Fills the criteria dialog of B44-B46 and presses OK; returns the statement it opened, or Nothing.</summary>
    Private Shared Function Statement(ByVal F As Form, ByVal Box As String, ByVal Value As String) As Form
        Find(F, Box).Text = Value
        CType(Find(F, "CmdOk"), Button).PerformClick()
        ' An unknown code opens no statement, so the dialog owns no form and Nothing is returned.
        If F.OwnedForms.Length = 0 Then Return Nothing
        Return F.OwnedForms(F.OwnedForms.Length - 1)
    End Function

    ''' <summary>Calls the form's own Flex_Ref (refresh), wherever in its classes it stands.</summary>
    Private Shared Sub Refresh(ByVal F As Form)
        Dim T As Type = F.GetType()
        ' Starts from the form's own class and climbs to the first class that itself declares
        ' Flex_Ref, then calls that one.
        While T.GetMethod("Flex_Ref", Flags Or BindingFlags.DeclaredOnly) Is Nothing : T = T.BaseType : End While
        T.GetMethod("Flex_Ref", Flags Or BindingFlags.DeclaredOnly).Invoke(F, Nothing)
    End Sub

    ''' <summary>The sum of a grid column of the shown rows.</summary>
    Private Shared Function Sum(ByVal F As Form, ByVal Column As String) As Double
        Dim DG As DataGridView = Find(F, "DG")
        ' Val reads the number at the start of the cell's text, so an empty or DBNull cell counts
        ' as 0.
        Return DG.Rows.Cast(Of DataGridViewRow).Sum(Function(R) Val(R.Cells(Column).Value.ToString))
    End Function

    <Theory>
    <InlineData("MenuB1", "Rased", 15)>
    <InlineData("MenuB2", "Qty1", 8)>
    <InlineData("MenuB31", "SSumOut", 100)>
    <InlineData("MenuB32", "SQtyOut1", 6)>
    <InlineData("MenuB33", "SSumPaid", 100)>
    <InlineData("MenuB41", "G_Total", 205)>
    <InlineData("MenuB42", "SG_SolRet", 74)>
    <InlineData("MenuB43", "SGG_Total", 205)>
    <InlineData("MenuB44", "SolRet", 50)>
    <InlineData("MenuB45", "QtyOut", 5)>
    <InlineData("MenuB46", "SolRet", 74)>
    <InlineData("MenuB47", "QtyNow", 8)>
    <InlineData("MenuB48", "SumOut", 115)>
    <InlineData("MenuB49", "SG_SolRet", 74)>
    <InlineData("MenuB51", "SSolRet", 74)>
    <InlineData("MenuB52", "Daen", 100)>
    <InlineData("MenuB53", "Maden", 115)>
    <InlineData("MenuB54", "SolRet", 74)>
    <InlineData("MenuB61", "QtyNow", 3)>
    <InlineData("MenuB62", "SumOut", 115)>
    <InlineData("MenuB63", "SSolRet", 74)>
    <InlineData("MenuB64", "SSumOut", 115)>
    <InlineData("MenuB65", "SQtyOut1", 7)>
    <InlineData("MenuB66", "SSumIn2", 41)>
    <InlineData("MenuB7", "Amount", 50)>
    Public Sub Report_ShowsTheFiguresEntered(ByVal Menu As String, ByVal Column As String, ByVal Expected As Double)
        For Lang As Byte = 0 To 1
            ' D is the form the menu opened. For B44 to B46 that is a criteria dialog, and F
            ' becomes the statement it opens.
            Dim D As Form = Open(Menu, Lang), F As Form = D
            If Menu = "MenuB44" Then F = Statement(D, "BCode", "I1")
            If Menu = "MenuB45" Then F = Statement(D, "SGroup", "G1")
            If Menu = "MenuB46" Then F = Statement(D, "SStock", "ST1")
            ' Stagnant items: moved at most twice.
            If Menu = "MenuB61" Then Find(F, "Text1").Text = "2" : Refresh(F)
            Assert.Equal(Expected, Sum(F, Column))
            F.Close() : D.Close()
        Next
    End Sub

    ''' <summary>Total movement of groups and of stores open with Pay off: a sale of the other Pay joins its group's, and its store's, one row.</summary>
    <Fact>
    Public Sub GroupAndStoreTotals_PayOff_OneRowAGroup()
        Seed()
        ' Sale 2 is marked invalid for this test, and Finally marks it valid again so the shared
        ' data stays as Seed left it.
        Data_UpDate("Stock_F", "[Pay] = 'تالفة', [PayE] = 'InValid'", " Where [NumInv] = '2' And [CodeInv] = 0")
        Try
            For Lang As Byte = 0 To 1
                For Each Menu As String In {"MenuB48", "MenuB49"}
                    Dim F = Open(Menu, Lang)
                    ' The groups report has two rows, G1 and G2, and the stores report one row,
                    ' ST1.
                    Assert.Equal(If(Menu = "MenuB48", 2, 1), CType(Find(F, "DG"), DataGridView).RowCount)
                    F.Close()
                Next
            Next
        Finally
            Data_UpDate("Stock_F", "[Pay] = 'صالحة', [PayE] = 'Valid'", " Where [NumInv] = '2' And [CodeInv] = 0")
        End Try
    End Sub

    ''' <summary>Total movement of items, a field added to its layout while open: the record number, which opens the item, stays the last column.</summary>
    <Fact>
    Public Sub ItemTotals_FieldAdded_RecordNumberStaysLast()
        Seed()
        For Lang As Byte = 0 To 1
            ' 32 and 132 are the layout's Table_Number for the Arabic and English form. Negating
            ' SG_SolRet's number hides that field while the form opens; restoring it and calling
            ' Get_Fields adds it while the form is open.
            Dim N As Integer = If(Lang = 0, 32, 132)
            Data_UpDate("List", "[Table_Number] = " & -N, " Where [Table_Number] = " & N & " And [Field_Name] = 'SG_SolRet'")
            Dim F = Open("MenuB47", Lang)
            Data_UpDate("List", "[Table_Number] = " & N, " Where [Table_Number] = " & -N)
            F.GetType().GetMethod("Get_Fields", Flags).Invoke(F, Nothing) : Refresh(F)
            Dim DG As DataGridView = Find(F, "DG")
            ' The record number column G_NumCode must still be the last one after the field is
            ' added.
            Assert.Equal("G_NumCode", DG.Columns(DG.ColumnCount - 1).Name)
            F.Close()
        Next
    End Sub

    ''' <summary>A refresh on a lost connection says so, not an empty report as if nothing matched.</summary>
    <Theory>
    <InlineData("MenuB1")>
    <InlineData("MenuQ3")>
    <InlineData("MenuB61")>
    <InlineData("MenuB62")>
    <InlineData("MenuB63")>
    <InlineData("MenuB64")>
    <InlineData("MenuB65")>
    <InlineData("MenuB66")>
    <InlineData("MenuB7")>
    Public Sub Report_LostConnection_ShowsTheError(ByVal Menu As String)
        For Lang As Byte = 0 To 1
            Dim F As Form = Open(Menu, Lang)
            ' Closing the connection makes the refresh fail. Answer() lets the error message be
            ' dismissed, and Open_Net reconnects before the assert so later cases find the
            ' connection open.
            MySQLConnection.Close() : Answer()
            Refresh(F) : Open_Net()
            Assert.NotEqual("", Unexpected)
            F.Close()
        Next
    End Sub

    ''' <summary>The account statement on a lost connection says so, not a report of no entries.</summary>
    <Fact>
    Public Sub AccountStatement_LostConnection_ShowsTheErrorAndNoReport()
        Dim Report As String = ""
        ' On every idle moment, any report viewer that has opened is closed and its title kept, so
        ' Report stays empty only if no report was shown.
        Dim Shut As EventHandler = Sub()
                                       Dim D = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(X) TypeOf X Is FrmRepA OrElse TypeOf X Is FrmRepE)
                                       If D IsNot Nothing Then Report = D.Text : D.Close()
                                   End Sub
        AddHandler Application.Idle, Shut
        Try
            For Lang As Byte = 0 To 1
                Dim F = Open("MenuB1", Lang)
                MySQLConnection.Close() : Answer()
                F.GetType().GetMethod("P05_Click", Flags).Invoke(F, New Object() {Nothing, Nothing})
                Open_Net()
                Assert.NotEqual("", Unexpected)
                Assert.Equal("", Report)
                F.Close()
            Next
        Finally
            ' The handler is removed even when an assert fails, so later tests are not watched.
            RemoveHandler Application.Idle, Shut
        End Try
    End Sub

    <Fact>
    Public Sub ProfitsByCustomer_FilterByCodeDatesAndFilterDialog()
        Dim F = Open("MenuB52", 0)
        ' Only C2's sale of 15 matches the code.
        Find(F, "SCode").Text = "C2" : Refresh(F)
        Assert.Equal(15, Sum(F, "Maden"))
        ' A period of tomorrow to the day after holds no document, so the grid is empty. The dates
        ' are then set back to today.
        Find(F, "SCode").Text = "" : CType(Find(F, "FDate"), DateTimePicker).Value = Now.Date.AddDays(1)
        CType(Find(F, "TDate"), DateTimePicker).Value = Now.Date.AddDays(2) : Refresh(F)
        Assert.Equal(0, CType(Find(F, "DG"), DataGridView).RowCount)
        CType(Find(F, "FDate"), DateTimePicker).Value = Now.Date : CType(Find(F, "TDate"), DateTimePicker).Value = Now.Date
        ' The filter dialog: sales over 50 keeps Ali alone.
        JetTests.OnForms(Sub(D)
                             Dim L As CheckedListBox = Find(D, "List1")
                             L.SelectedIndex = L.Items.IndexOf("المبيعات") : L.SetItemChecked(L.SelectedIndex, True)
                             Find(D, "ComboBox1").Text = "أكبر >" : Find(D, "Text1").Text = "50"
                             CType(Find(D, "OK_Button"), Button).PerformClick()
                         End Sub)
        ' P02_Click is declared on the form's base class, so it is looked up there.
        F.GetType().BaseType.GetMethod("P02_Click", Flags).Invoke(F, New Object() {Nothing, Nothing})
        Assert.Equal(100, Sum(F, "Maden"))
        Assert.Equal(1, CType(Find(F, "DG"), DataGridView).RowCount)
        F.Close()
    End Sub

    <Fact>
    Public Sub ProfitsByItem_ExportsTheGridToExcel()
        Dim F = Open("MenuB51", 1)
        Dim File As String = IO.Path.Combine(IO.Path.GetTempPath(), "p6_items.xlsx")
        ' The old file is deleted first, so the check afterwards proves this export wrote it.
        IO.File.Delete(File)
        ' The file box, then Export; the message that it is done is closed.
        JetTests.OnForms(Sub(D)
                             ' The dialog's first control is the file box and its second the
                             ' export button, reached by position.
                             D.Controls(0).Text = File
                             Answer()  ' Answer's watcher closes it (a timer waiting for it outlived the test once the watcher ran)
                             CType(D.Controls(1), Button).PerformClick()
                         End Sub)
        F.GetType().GetMethod("P09_Click", Flags).Invoke(F, New Object() {Nothing, Nothing})
        Assert.True(IO.File.Exists(File))
        F.Close()
    End Sub

    <Fact>
    Public Sub StoreStatement_Report_StagesItsRows()
        Dim D = Open("MenuB46", 1)
        Dim F = Statement(D, "SStock", "ST1")
        Answer("Cancel")
        ' Cancel dismisses the print prompt. The rows are staged into FrmIN24 in the report
        ' database, where they are counted, and their profits sum to 64 + 10 = 74.
        F.GetType().BaseType.GetMethod("P12_Click", Flags).Invoke(F, New Object() {Nothing, Nothing})
        Dim Staged As New DataTable
        Using A As New OleDbDataAdapter("SELECT * FROM [FrmIN24]", ReportCon)
            A.Fill(Staged)
        End Using
        Assert.Equal(3, Staged.Rows.Count)
        Assert.Equal(74, Staged.Rows.Cast(Of DataRow).Sum(Function(R) Val(R("SolRet").ToString)))
        F.Close() : D.Close()
    End Sub

    <Fact>
    Public Sub ItemStatement_UnknownItem_KeepsOkOff()
        Dim D = Open("MenuB44", 0)
        ' An unknown item code opens nothing and leaves OK disabled, while a known one opens its
        ' statement.
        Assert.Null(Statement(D, "BCode", "I9"))
        Assert.False(Find(D, "CmdOk").Enabled)
        Assert.NotNull(Statement(D, "BCode", "I2"))
        D.OwnedForms(0).Close() : D.Close()
    End Sub

    <Fact>
    Public Sub Report_Field_FollowsTheRateRuleAndTheEngine()
        ' The rate setting and the database engine are global, so both are saved and restored in
        ' Finally.
        Dim Keep As Boolean = Users_Check(33), KeepType As DBType = DatabaseType
        Try
            Users_Check(33) = True : DatabaseType = DBType.MySQL
            ' With Users_Check(33) on, amounts are multiplied by the rate SolM; with it off they
            ' are divided by it. Report_Column leaves a qualified name as it is and brackets a
            ' bare one.
            Assert.Equal("Sum([SolRet] * [SolM])", Report_Field(115, "SSolRet"))
            Assert.Contains("CASE WHEN [NoInv] = 'مر.مبيعات'", Report_Field(36, "Maden"))
            Users_Check(33) = False : DatabaseType = DBType.Access
            Assert.Equal("Sum([G_SolRet] / [SolM])", Report_Field(132, "SG_SolRet"))
            Assert.StartsWith("Sum(IIf([NoInv] <> 'أول المدة'", Report_Field(40, "SumOut"))
            Assert.Equal("ACC_K.FDate", Report_Column(4, "ACC_K.FDate"))
            Assert.Equal("[Code]", Report_Column(36, "Code"))
        Finally
            Users_Check(33) = Keep : DatabaseType = KeepType
        End Try
    End Sub

    ''' <summary>The account statement's report carries the period chosen on the form, not one another screen left.</summary>
    <Fact>
    Public Sub AccountStatement_Report_CarriesTheFormsPeriod()
        For Lang As Byte = 0 To 1
            Dim F = Open("MenuB1", Lang)
            ' The globals are set to another period so the test can tell it was not used: the
            ' report must carry the form's FDate, three days back, and its TDate, today.
            F_Date = #1/1/2001# : T_Date = #1/1/2001#
            CType(Find(F, "FDate"), DateTimePicker).Value = Now.Date.AddDays(-3)
            Answer(If(Lang = 0, "إلغاء", "Cancel"))
            F.GetType().GetMethod("P05_Click", Flags).Invoke(F, New Object() {Nothing, Nothing})
            Dim Staged As New DataTable
            Using A As New OleDbDataAdapter("SELECT [FDate], [TDate] FROM [Save]", ReportCon)
                A.Fill(Staged)
            End Using
            Assert.Equal(Now.Date.AddDays(-3), CDate(Staged.Rows(0)(0)))
            Assert.Equal(Now.Date, CDate(Staged.Rows(0)(1)))
            F.Close()
        Next
    End Sub

    ''' <summary>With no credit balance in view, the customers list shows credits of 0, not an earlier figure.</summary>
    <Fact>
    Public Sub CustomersList_NoCreditBalance_ShowsZeroCredits()
        For Lang As Byte = 0 To 1
            Dim F = Open("MenuB1", Lang)
            Dim Daen As ToolStripItem = F.GetType().GetProperty("Daen", Flags).GetValue(F)
            ' The credits label is first set to 9, so a refresh that left it alone would fail. No
            ' seeded customer has a credit balance, since C1 opens with a debit.
            Daen.Text = "9" : Refresh(F)
            Assert.EndsWith(": 0", Daen.Text)
            F.Close()
        Next
    End Sub

    ''' <summary>A new database's item statement: the quantities in and out under In and Out, and their sums in the footer.</summary>
    <Fact>
    Public Sub ItemStatement_NewDatabase_QuantitiesUnderInAndOut()
        For Lang As Byte = 0 To 1
            Dim D As Form = Open("MenuB44", Lang), F As Form = Statement(D, "BCode", "I1")
            ' I1 came in 10 on the goods-in note and went out 4 + 1 = 5 on the two sales. The
            ' footer shows the 10.
            Assert.Equal(10, Sum(F, "QtyIn"))
            Assert.Equal(5, Sum(F, "QtyOut"))
            Dim TQtyIn As ToolStripItem = F.GetType().GetProperty("TQtyIn", Flags).GetValue(F)
            Assert.EndsWith(": 10", TQtyIn.Text)
            F.Close() : D.Close()
        Next
    End Sub

    ''' <summary>
    ''' The count adjustment takes store, item, quantity and unit from the inventory's rows, one row
    ''' per quantity an item has, and saves the difference to the quantity counted as a line of a
    ''' goods-in note.
    ''' </summary>
    <Fact>
    Public Sub CountAdjustment_TakesTheInventoryRows_AndSavesTheDifference()
        For Lang As Byte = 0 To 1
            Dim F = Open("MenuB2", Lang), Seen() As String = Nothing
            CType(Find(F, "Option6"), RadioButton).Checked = True
            ' In the count dialog, columns 1, 3, 8 and 10 are taken as store, code, quantity and
            ' unit. Row 0, I1 with 5, is counted as 7 in column 9, and the dialog is closed even
            ' if a step throws.
            JetTests.OnForms(Sub(A)
                                 Try
                                     Dim DG As DataGridView = Find(A, "DG")
                                     Seen = DG.Rows.Cast(Of DataGridViewRow).Select(Function(R) $"{R.Cells(1).Value} {R.Cells(3).Value} {R.Cells(8).Value} {R.Cells(10).Value}").ToArray
                                     Find(A, "Text1").Visible = True : Find(A, "Text1").Text = "7"
                                     A.GetType().GetMethod("PSetCellValue", Flags).Invoke(A, New Object() {9, 0})
                                     Answer("Yes")
                                     A.GetType().GetMethod("S_Save", Flags).Invoke(A, Nothing)
                                 Finally
                                     A.Close()
                                 End Try
                             End Sub)
            F.GetType().GetMethod("P12_Click", Flags).Invoke(F, New Object() {Nothing, Nothing})
            ' I2 has one row for each quantity: 3 in its first unit and 2 in its box unit.
            Assert.Equal({"ST1 I1 5 ", "ST1 I2 3 ", "ST1 I2 2 علبة"}, Seen)
            ' The difference 7 − 5 = 2 is saved as I1's line on the newest document, which each
            ' pass of the loop adds anew.
            Assert.Equal(2.0, CDbl(Scalar("SELECT [Qty] FROM [Stock_G] WHERE [Code] = 'I1' AND [Stock] = 'ST1' AND [Number] = (SELECT Max([Number]) FROM [Stock_F])")))
            F.Close()
        Next
    End Sub

    ''' <summary>Daily movement of items for a user who may see reports but none of the document types: it opens, empty.</summary>
    <Fact>
    Public Sub DailyMovement_NoDocumentTypeRights_OpensEmpty()
        Seed()
        ' The rights arrays are global, so a copy is kept and written back in Finally.
        Dim KeepL() As Boolean = Users_CheckL.Clone(), KeepEmp As Boolean = Users_EmpChk(31)
        Try
            For Each R As Integer In {61, 71, 51, 101, 81, 91, 121} : Users_CheckL(R) = False : Next
            Users_EmpChk(31) = False
            For Lang As Byte = 0 To 1
                Dim F = Open("MenuB41", Lang)
                Assert.Equal(0, CType(Find(F, "DG"), DataGridView).RowCount)
                F.Close()
            Next
        Finally
            KeepL.CopyTo(Users_CheckL, 0) : Users_EmpChk(31) = KeepEmp
        End Try
    End Sub

    ''' <summary>Daily movement of items showing only a correction, which the totals leave out: the totals stay 0.</summary>
    <Fact>
    Public Sub DailyMovement_OnlyACorrectionShown_TotalsZero()
        Seed()
        ' The goods-in note becomes a correction for this test, and Finally retypes it as
        ' goods-in.
        Data_UpDate("Stock_F", "[NoInv] = 'تصحيح', [NoInvE] = 'Correction Items'", " Where [NumInv] = '1' And [CodeInv] = 2")
        Try
            For Lang As Byte = 0 To 1
                Dim F = Open("MenuB41", Lang)
                Dim L As CheckedListBox = Find(F, "List1")
                For I As Integer = 0 To L.Items.Count - 1
                    L.SetItemChecked(I, L.Items(I) = If(Lang = 0, "تصحيح", "Correction Items"))
                Next
                Refresh(F)
                ' With only corrections ticked, the note's two lines are shown, yet the
                ' quantity-in total stays 0.
                Assert.Equal(2, CType(Find(F, "DG"), DataGridView).RowCount)
                Dim TQtyIn As ToolStripItem = F.GetType().GetProperty("TQtyIn", Flags).GetValue(F)
                Assert.EndsWith(": 0", TQtyIn.Text)
                F.Close()
            Next
        Finally
            Data_UpDate("Stock_F", "[NoInv] = 'إدخال', [NoInvE] = 'Products In'", " Where [NumInv] = '1' And [CodeInv] = 2")
        End Try
    End Sub

End Class
