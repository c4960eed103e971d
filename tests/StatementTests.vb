''' <summary>
''' Statements (menu I) and the cash point of sale, on a database the program made: a customer,
''' the user's accounts and two items in one store; each statement is typed into its form as a user
''' would (cell by cell through the form's own editor), saved, and its effects read back.
''' </summary>
Public Class StatementTests
    Implements IDisposable
    Private ReadOnly Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    Public Sub Dispose() Implements IDisposable.Dispose
        Threading.Thread.CurrentThread.CurrentCulture = Culture
    End Sub

    Private Shared Sub Fixture(ByVal Name As String)
        NewDatabase(Name)
        ' The English forms show dates as dd/MM/yyyy and read them back with CDate, as on the
        ' machines the program was made for.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Row("ACC_Y", "[Money] = 'ليرة', [RMoney] = 'SP', [SolM] = 1")
        For Each A As String() In {New String() {"1101", "زبون"}, New String() {"1201", "الصندوق"}, New String() {"4101", "المبيعات"}, New String() {"4201", "الحسومات"}, New String() {"5101", "المشتريات"}, New String() {"2101", "مورد"}}
            Row("ACC_A", "[Code] = @P0, [Name] = @P1, [Mos] = @P2, [Money] = 'ليرة', [RMoney] = 'SP'", A(0), A(1), If(A(0) = "2101", 2, 1))
        Next
        Row("Stock_V", "[Code] = '1', [Name] = 'المستودع'") : Row("Stock_V", "[Code] = '2', [Name] = 'الفرع'")
        For Each I As String() In {New String() {"I1", "مادة 1", "10"}, New String() {"I2", "مادة 2", "25"}}
            Row("Stock_A", "[Code] = @P0, [NameA] = @P1, [NameE] = @P0, [SGroup] = 'عام', [Type1] = 'قطعة', [Serial1] = @P0, [NumType] = 1, [DefType] = True, [NoPec] = 'مخزنية', [Money] = 'ليرة', [RMoney] = 'SP', [Sale06] = @P2", I(0), I(1), Val(I(2)))
        Next
        ' The statements are typed in the layout of option 11 off, the quantity in column 7.
        Data_UpDate("Constants", "[Check10] = True, [Check11] = False, [Check12] = True, [Stock] = 'المستودع', [Money] = 'ليرة', [Code1] = '1201', [Code3] = '1101', [Name3] = 'زبون', [Code4] = '4201', [Code7] = '4101', [Code8] = '5101'", " Where [Number] = " & Users_Number)
        ' The cashier may take less than the amount due (right 86 off).
        Data_UpDate("Emp_Users", "[U86] = False", " Where [Number] = " & Users_Number)
        Users_Login("Admin", "")
    End Sub

    ''' <summary>A new row of Table made as the program makes one (Add_Rec_Empty), then given its values.</summary>
    Private Shared Sub Row(ByVal Table As String, ByVal SetList As String, ParamArray Values() As Object)
        Data_Execute("UPDATE [" & Table & "] SET " & SetList & " WHERE [Number] = " & Add_Rec_Empty(0, Table), Values)
    End Sub

    ''' <summary>Types Text into cell (Col, Row) of the form's grid through the form's own editor.</summary>
    Private Shared Sub Type(ByVal F As Form, ByVal Col As Integer, ByVal Row As Integer, ByVal Text As String, Optional ByVal Index As Integer = 0)
        Dim G As DataGridView = Member(F, If(Index = 0, "DG", "DG" & Index))
        If TypeOf G.Parent Is TabPage Then CType(G.Parent.Parent, TabControl).SelectedTab = G.Parent
        If G.RowCount <= Row Then G.RowCount = Row + 1
        G.CurrentCell = G(Col, Row)
        Dim T As TextBox = Member(F, "Text" & Math.Max(Index, 1))
        T.Visible = True : T.Text = Text
        If Index = 0 Then Call_(F, "PSetCellValue", Col, Row) Else Call_(F, "PSetCellValue", Index, Col, Row)
    End Sub

    Private Shared Function Member(ByVal F As Object, ByVal Name As String) As Object
        Return F.GetType().GetProperty(Name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(F)
    End Function

    Private Shared Function Call_(ByVal F As Object, ByVal Name As String, ParamArray Args() As Object) As Object
        Return F.GetType().GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).Invoke(F, Args)
    End Function

    ''' <summary>The last form the program opened (the statement opened from its list, modeless as the fixture's setting makes it).</summary>
    Private Shared Function Opened() As Form
        Return Application.OpenForms(Application.OpenForms.Count - 1)
    End Function

    ''' <summary>Control Name of form F (the designer's Friend fields).</summary>
    Private Shared Function Ctl(ByVal F As Form, ByVal Name As String) As Control
        Return Member(F, Name)
    End Function

    ''' <summary>Clicks button Name of F; Answers first answers the boxes it shows.</summary>
    Private Shared Sub Click(ByVal F As Form, ByVal Name As String, ParamArray Answers() As String)
        If Answers.Length > 0 Then Answer(Answers)
        CType(Ctl(F, Name), Button).PerformClick()
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub SalesInvoice_SavedFoundEditedPrintedDeleted(ByVal Lang As Byte)
        Fixture("p4_i11_" & Lang) : xLang = Lang
        Dim L As FrmSList = If(Lang = 0, New FrmSAA11, CType(New FrmSAE11, FrmSList))
        L.Show()
        L.P(0).PerformClick()
        Dim F As Form = Opened()
        Ctl(F, "SCode").Text = "1101" : CType(Ctl(F, "SMoney"), ComboBox).SelectedIndex = 0
        Type(F, 2, 0, "I1") : Type(F, 7, 0, "2")
        Type(F, 2, 1, "I2") : Type(F, 7, 1, "1")
        Ctl(F, "SolH").Text = "5"
        Click(F, "CmdSave")
        F.Close() : L.P(4).PerformClick()
        Assert.Equal(1, L.DG.RowCount)
        Assert.Equal(40.0, CDbl(Scalar("SELECT [SolNet] FROM [Stock_F] WHERE [NoInv] = 'مبيعات'")))
        Assert.Equal(-2.0, CDbl(Scalar("SELECT [NumNow1] FROM [Stock_B] WHERE [Code] = 'I1'")))
        Assert.Equal(40.0, CDbl(Scalar("SELECT [Maden] - [Daen] FROM [ACC_A] WHERE [Code] = '1101'")))
        L.P(1).PerformClick()
        F = Opened()
        Type(F, 7, 0, "3")
        Click(F, "CmdSave")
        Click(F, "CmdPrint", If(Lang = 0, "معاينة", "Preview"), "")
        F.Close()
        Assert.Equal(3.0, CDbl(Scalar("SELECT [NumOut1] FROM [Stock_A] WHERE [Code] = 'I1'")))
        Assert.Equal(50.0, CDbl(Scalar("SELECT [Maden] - [Daen] FROM [ACC_A] WHERE [Code] = '1101'")))
        Assert.Equal(1L, CLng(Scalar("SELECT COUNT(*) FROM [Save]")))
        L.P(2).PerformClick()
        Assert.Equal(0, L.DG.RowCount)
        Assert.Equal(0.0, CDbl(Scalar("SELECT [NumOut1] FROM [Stock_A] WHERE [Code] = 'I1'")))
        Assert.Equal(0.0, CDbl(Scalar("SELECT [Maden] - [Daen] FROM [ACC_A] WHERE [Code] = '1101'")))
        Assert.Equal(0L, CLng(Scalar("SELECT COUNT(*) FROM [ACC_E]")))
        L.Close()
    End Sub

    ''' <summary>Presses New, Open, Delete or Refresh on a statement list (FrmSList's buttons or a list's P05, P04, P03, P07).</summary>
    Private Shared Sub List(ByVal L As Form, ByVal What As Integer)
        If TypeOf L Is FrmSList Then CType(L, FrmSList).P(What).PerformClick() : Exit Sub
        CType(Member(L, Choose(What + 1, "P05", "P04", "P03", "", "P07")), ToolStripButton).PerformClick()
    End Sub

    ''' <summary>
    ''' A statement through its list: added with two lines for the customer, found and edited
    ''' (the first line 2 then 3), printed, deleted; Field of item I1 follows the lines by Sign.
    ''' </summary>
    Private Shared Sub Flow(ByVal L As Form, ByVal Field As String, ByVal Sign As Integer, Optional ByVal Account As String = "1101", Optional ByVal ToStock As String = "", Optional ByVal C As Integer = 2)
        L.Show()
        List(L, 0)
        Dim F As Form = Opened()
        If Account <> "" Then Ctl(F, If(C = 2, "SCode", "SName")).Text = Account
        If C = 1 Then Ctl(F, "Customer").Text = ToStock
        Type(F, C, 0, "I1") : Type(F, C + 5, 0, "2")
        Type(F, C, 1, "I2") : Type(F, C + 5, 1, "1")
        If ToStock <> "" And C = 2 Then Type(F, 10, 0, ToStock) : Type(F, 10, 1, ToStock)
        Click(F, "CmdSave")
        F.Close() : List(L, 4)
        Assert.Equal(1, CType(Member(L, "DG"), DataGridView).RowCount)
        Assert.Equal(2.0 * Sign, CDbl(Scalar(If(Field.StartsWith("SELECT"), Field, "SELECT [" & Field & "] FROM [Stock_A] WHERE [Code] = 'I1'"))))
        Assert.Equal(3.0, CDbl(Scalar("SELECT SUM([Qty]) FROM [Stock_G] WHERE [Stock] <> 'الفرع'")))
        List(L, 1)
        F = Opened()
        Type(F, C + 5, 0, "3")
        Click(F, "CmdSave")
        Click(F, "CmdPrint", If(xLang = 0, "معاينة", "Preview"), "")
        F.Close()
        Assert.Equal(3.0 * Sign, CDbl(Scalar(If(Field.StartsWith("SELECT"), Field, "SELECT [" & Field & "] FROM [Stock_A] WHERE [Code] = 'I1'"))))
        Assert.Equal(4.0, CDbl(Scalar("SELECT SUM([Qty]) FROM [Stock_G] WHERE [Stock] <> 'الفرع'")))
        List(L, 2)
        Assert.Equal(0, CType(Member(L, "DG"), DataGridView).RowCount)
        Assert.Equal(0.0, CDbl(Scalar(If(Field.StartsWith("SELECT"), Field, "SELECT [" & Field & "] FROM [Stock_A] WHERE [Code] = 'I1'"))))
        Assert.Equal(0.0, CDbl(Scalar("SELECT SUM([Maden] - [Daen]) FROM [ACC_A]")))
        L.Close()
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub SalesReturn(ByVal Lang As Byte)
        Fixture("p4_i12_" & Lang) : xLang = Lang
        Flow(If(Lang = 0, New FrmSAA12, CType(New FrmSAE12, Form)), "NumOut1", -1)
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub DeliveryNote(ByVal Lang As Byte)
        Fixture("p4_i13_" & Lang) : xLang = Lang
        Flow(If(Lang = 0, New FrmSAA13, CType(New FrmSAE13, Form)), "NumOut1", 1)
    End Sub

    ''' <summary>On a delivery note, Find and then F11 (find next) each move the current cell on to the next match.</summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub DeliveryNote_FindNext_MovesOn(ByVal Lang As Byte)
        Fixture("DeliveryNote_FindNext_MovesOn" & Lang) : xLang = Lang
        Dim L As Form = If(Lang = 0, New FrmSAA13, CType(New FrmSAE13, Form))
        L.Show() : List(L, 0)
        Dim F As Form = Opened()
        Ctl(F, "SCode").Text = "1101"
        Type(F, 2, 0, "I1") : Type(F, 7, 0, "1")
        Dim G As DataGridView = Member(F, "DG")
        G.CurrentCell = G(0, 0)
        Click(F, "CmdFind", "1")
        Dim Found As DataGridViewCell = G.CurrentCell
        Assert.NotSame(G(0, 0), Found)
        Call_(F, If(Lang = 0, "FrmSNA13_KeyDown", "FrmSNE13_KeyDown"), F, New KeyEventArgs(Keys.F11))
        Assert.NotSame(Found, G.CurrentCell)
        F.Close() : L.Close()
    End Sub

    ''' <summary>
    ''' A statement whose note, invoice number, item name and line note hold an apostrophe is saved
    ''' with them: the Arabic delivery note and return-out note, the sales invoice and sales order in
    ''' both languages, and the English sales return and goods-in note.
    ''' </summary>
    <Theory, InlineData(13, 0, "1101"), InlineData(11, 1, "1101"), InlineData(12, 1, "1101"), InlineData(14, 1, "2101"), InlineData(5, 0, "1101"), InlineData(5, 1, "1101"), InlineData(11, 0, "1101"), InlineData(15, 0, "1101")>
    Public Sub Statement_Apostrophe_IsSaved(ByVal Kind As Integer, ByVal Lang As Byte, ByVal Account As String)
        Fixture("apostrophe" & Kind & "_" & Lang) : xLang = Lang
        Data_UpDate("Stock_A", "[NameA] = 'it''s'", " Where [Code] = 'I1'")
        Dim L As Form = Activator.CreateInstance(GetType(FrmSAA12).Assembly.GetType("SALES.FrmSA" & If(Lang = 0, "A", "E") & Kind))
        L.Show() : List(L, 0)
        Dim F As Form = Opened()
        Ctl(F, "SCode").Text = Account : Ctl(F, "Note").Text = "it's" : Ctl(F, "NumInv").Text = "N'1"
        Type(F, 2, 0, "I1") : Type(F, 7, 0, "2") : Type(F, 15, 0, "it's")
        Click(F, "CmdSave")
        F.Close() : L.Close()
        Assert.Equal("it's", CStr(Scalar("SELECT [Note] FROM [Stock_F]")))
        Assert.Equal("N'1", CStr(Scalar("SELECT [NumInv] FROM [Stock_F]")))
        Assert.Equal("it's", CStr(Scalar("SELECT [Name] FROM [Stock_G]")))
        Assert.Equal("it's", CStr(Scalar("SELECT [Note] FROM [Stock_G]")))
    End Sub

    ''' <summary>A save whose line insert (or, for Table Stock_B, the item's store line, in either layout of option 11) fails says so, and the statement is not marked saved; the assembly card (3) takes an item into its second grid.</summary>
    <Theory, InlineData(11, 0, "1101", 9), InlineData(5, 0, "1101", 17), InlineData(5, 1, "1101", 17), InlineData(42, 0, "المستودع", 20), InlineData(42, 1, "المستودع", 20), InlineData(3, 0, "", 15), InlineData(3, 1, "", 15), InlineData(11, 1, "1101", 9), InlineData(12, 0, "1101", 10), InlineData(12, 1, "1101", 10), InlineData(14, 0, "2101", 13), InlineData(14, 1, "2101", 13), InlineData(13, 0, "1101", 11), InlineData(13, 1, "1101", 11), InlineData(15, 0, "1101", 19), InlineData(15, 1, "1101", 19), InlineData(11, 0, "1101", 9, "Stock_B"), InlineData(11, 0, "1101", 9, "Stock_B", True), InlineData(16, 0, "2101", 4), InlineData(16, 1, "2101", 4)>
    Public Sub Statement_FailedSave_IsShown(ByVal Kind As Integer, ByVal Lang As Byte, ByVal Account As String, ByVal Saved As Integer, Optional ByVal Table As String = "Stock_G", Optional ByVal Check11 As Boolean = False)
        Fixture("failedsave" & Kind & "_" & Lang) : xLang = Lang
        If Check11 Then Data_UpDate("Constants", "[Check11] = True", " Where [Number] = " & Users_Number) : Users_Login("Admin", "")
        Dim L As Form = Activator.CreateInstance(GetType(FrmSAA12).Assembly.GetType("SALES.FrmSA" & If(Lang = 0, "A", "E") & Kind))
        L.Show() : List(L, 0)
        Dim F As Form = Opened(), C As Integer = If(Kind = 42, 1, 2)
        If C = 1 Then Ctl(F, "Customer").Text = "الفرع"
        If Kind = 3 Then Type(F, 2, 0, "I1", 2) : Type(F, 7, 0, "2", 2) Else Ctl(F, If(C = 2, "SCode", "SName")).Text = Account : Type(F, C, 0, "I1") : Type(F, C + If(Check11, 6, 5), 0, "2")
        Assert.NotEqual("", WithoutTable(Table, Sub() Click(F, "CmdSave")))
        Assert.False(Is_Save(Saved))
        F.Close() : L.Close()
    End Sub

    ''' <summary>A sale (either layout of option 11) or an assembly (option 11 on) of a kit whose component list cannot be read says so, and is not marked saved.</summary>
    <Theory, InlineData(11, False, 9), InlineData(11, True, 9), InlineData(3, True, 15)>
    Public Sub Kit_FailedSave_IsShown(ByVal Kind As Integer, ByVal Check11 As Boolean, ByVal Saved As Integer)
        Fixture("kitfailed" & Kind) : xLang = 0
        Data_Execute("INSERT INTO [Stock_C] ([Number], [NumCode], [Qty]) SELECT A.[Number], B.[Number], 1 FROM [Stock_A] A, [Stock_A] B WHERE A.[Code] = 'I1' AND B.[Code] = 'I2'")
        Data_UpDate("Stock_A", "[Gather] = True", " Where [Code] = 'I1'")
        Data_UpDate("Constants", "[Check11] = " & Check11, " Where [Number] = " & Users_Number)
        Users_Login("Admin", "")
        Dim L As Form = Activator.CreateInstance(GetType(FrmSAA12).Assembly.GetType("SALES.FrmSAA" & Kind))
        L.Show() : List(L, 0)
        Dim F As Form = Opened(), G As Integer = If(Kind = 3, 1, 0)
        If Kind = 11 Then Ctl(F, "SCode").Text = "1101"
        Type(F, 2, 0, "I1", G) : Type(F, If(Check11, 8, 7), 0, "1", G)
        Assert.NotEqual("", WithoutTable("Stock_C", Sub() Click(F, "CmdSave")))
        Assert.False(Is_Save(Saved))
        F.Close() : L.Close()
    End Sub

    ''' <summary>Re-saving an assembly of a kit (option 11 off) while its store lines cannot be read says so, is not marked saved, and leaves the kit's stock figures as they were.</summary>
    <Fact>
    Public Sub Kit_FailedResave_KeepsTheFigures()
        Fixture("kitresave") : xLang = 0
        Data_Execute("INSERT INTO [Stock_C] ([Number], [NumCode], [Qty]) SELECT A.[Number], B.[Number], 1 FROM [Stock_A] A, [Stock_A] B WHERE A.[Code] = 'I1' AND B.[Code] = 'I2'")
        Data_UpDate("Stock_A", "[Gather] = True", " Where [Code] = 'I1'")
        Dim L As New FrmSAA3
        L.Show() : List(L, 0)
        Dim F As Form = Opened()
        Type(F, 2, 0, "I1", 1) : Type(F, 7, 0, "2", 1)
        Click(F, "CmdSave") : F.Close() : List(L, 4) : List(L, 1)
        F = Opened()
        Assert.NotEqual("", WithoutTable("Stock_B", Sub() Click(F, "CmdSave")))
        Assert.False(Is_Save(15))
        Assert.Equal(2.0, CDbl(Scalar("SELECT [NumIn1] FROM [Stock_A] WHERE [Code] = 'I1'")))
        F.Close() : L.Close()
    End Sub

    ''' <summary>
    ''' The stock list's count adjustment (P12): a key on its empty grid does nothing; with Stock_G renamed
    ''' for the moment its save says so and is not marked done; a count of 10 for 5 in stock saves a line of 5,
    ''' in either layout of option 11 (on: a row per unit, the count in column 9; off: the count in column 10).
    ''' </summary>
    <Theory, InlineData(0, False), InlineData(1, False), InlineData(0, True), InlineData(1, True)>
    Public Sub CountAdjustment_FailedSave_IsShown(ByVal Lang As Byte, ByVal Check11 As Boolean)
        Fixture("p4_bn2_" & Lang & Check11) : xLang = Lang
        Dim L As Form = If(Lang = 0, New FrmBAA2, CType(New FrmBAE2, Form))
        L.Show() : TempDG = Member(L, "DG")
        Dim F As Form = If(Lang = 0, New FrmBNA2, CType(New FrmBNE2, Form))
        F.Show()                                ' nothing in stock: no rows
        Call_(F, "DG_KeyPress", Member(F, "DG"), New KeyPressEventArgs("1"c))
        F.Close()
        Dim N As Form = If(Lang = 0, New FrmSAA14, CType(New FrmSAE14, Form))
        N.Show() : List(N, 0)
        Dim G As Form = Opened()
        Ctl(G, "SCode").Text = "2101" : Type(G, 2, 0, "I1") : Type(G, 7, 0, "5")
        Click(G, "CmdSave") : G.Close() : N.Close()
        Data_UpDate("Constants", "[Check11] = " & Check11, " Where [Number] = " & Users_Number)
        Users_Login("Admin", "") : Call_(L, "Flex_Ref")
        F = If(Lang = 0, New FrmBNA2, CType(New FrmBNE2, Form))
        F.Show() : Type(F, If(Check11, 9, 10), 0, "10")
        Assert.Contains("doesn't exist", WithoutTable("Stock_G", Sub() Call_(F, "S_Save")))
        Assert.False(CBool(F.GetType().GetField("Ok", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F)))
        Answer("Yes") : Call_(F, "S_Save")
        Assert.Equal("", Unexpected)
        Assert.Equal(5.0, CDbl(Scalar("SELECT [Qty] FROM [Stock_G] WHERE [Number] = (SELECT MAX([Number]) FROM [Stock_F])")))
        F.Close() : L.Close()
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub GoodsInNote(ByVal Lang As Byte)
        Fixture("p4_i14_" & Lang) : xLang = Lang
        Flow(If(Lang = 0, New FrmSAA14, CType(New FrmSAE14, Form)), "NumIn1", 1, "2101")
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub ReturnOutNote(ByVal Lang As Byte)
        Fixture("p4_i15_" & Lang) : xLang = Lang
        Flow(If(Lang = 0, New FrmSAA15, CType(New FrmSAE15, Form)), "NumOut1", -1)
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub PurchaseRequest(ByVal Lang As Byte)
        Fixture("p4_i16_" & Lang) : xLang = Lang
        Flow(If(Lang = 0, New FrmSAA16, CType(New FrmSAE16, Form)), "NumIn1", 0, "2101")
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub SalesOrder(ByVal Lang As Byte)
        Fixture("p4_i5_" & Lang) : xLang = Lang
        Flow(If(Lang = 0, New FrmSAA5, CType(New FrmSAE5, Form)), "NumOut1", 0)
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub ItemTransfer(ByVal Lang As Byte)
        Fixture("p4_i41_" & Lang) : xLang = Lang
        Flow(If(Lang = 0, New FrmSAA41, CType(New FrmSAE41, Form)), "SELECT [NumNow1] FROM [Stock_B] WHERE [Code] = 'I1' AND [Stock] = 'الفرع'", 1, "", "الفرع")
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub LoadingNote(ByVal Lang As Byte)
        Fixture("p4_i42_" & Lang) : xLang = Lang
        Flow(If(Lang = 0, New FrmSAA42, CType(New FrmSAE42, Form)), "SELECT [NumNow1] FROM [Stock_B] WHERE [Code] = 'I1' AND [Stock] = 'الفرع'", 1, "المستودع", "الفرع", 1)
    End Sub

    ''' <summary>A transfer or loading note whose note holds a quote is saved with it.</summary>
    <Theory, InlineData(41), InlineData(42)>
    Public Sub Statement_NoteWithAQuote_IsSaved(ByVal Kind As Integer)
        Fixture("p4_quote" & Kind) : xLang = 0
        Dim L As Form = Activator.CreateInstance(GetType(FrmSAA12).Assembly.GetType("SALES.FrmSAA" & Kind))
        L.Show()
        List(L, 0)
        Dim F As Form = Opened(), C As Integer = If(Kind = 42, 1, 2)
        If Kind = 42 Then Ctl(F, "SName").Text = "المستودع" : Ctl(F, "Customer").Text = "الفرع"
        Type(F, C, 0, "I1") : Type(F, C + 5, 0, "2")
        If Kind = 41 Then Type(F, 10, 0, "الفرع")
        Ctl(F, "Note").Text = "Ali's"
        Click(F, "CmdSave")
        Assert.Equal("Ali's", Scalar("SELECT [Note] FROM [Stock_F]"))
        F.Close() : L.Close()
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub AssemblyVoucher(ByVal Lang As Byte)
        Fixture("p4_i3_" & Lang) : xLang = Lang
        Data_Execute("UPDATE [Stock_A] SET [NameA] = @P0 WHERE [Code] = 'I1'", "Ali's item")      ' a name with a quote
        Dim L As FrmSList = If(Lang = 0, New FrmSAA3, CType(New FrmSAE3, FrmSList))
        L.Show()
        L.P(0).PerformClick()
        Dim F As Form = Opened()
        Type(F, 2, 0, "I2", 1) : Type(F, 7, 0, "1", 1)
        Type(F, 2, 0, "I1", 2) : Type(F, 7, 0, "2", 2)
        Click(F, "CmdSave")
        F.Close() : L.P(4).PerformClick()
        Assert.Equal(1, L.DG.RowCount)
        Assert.Equal(1.0, CDbl(Scalar("SELECT [NumOut1] FROM [Stock_A] WHERE [Code] = 'I2'")))
        Assert.Equal(2L, CLng(Scalar("SELECT COUNT(*) FROM [Stock_G]")))
        Assert.Equal(2.0, CDbl(Scalar("SELECT [NumIn1] FROM [Stock_A] WHERE [Code] = 'I1'")))
        L.P(1).PerformClick()
        F = Opened()
        Type(F, 7, 0, "3", 2)
        Click(F, "CmdSave")
        Click(F, "CmdPrint", If(Lang = 0, "معاينة", "Preview"), "")
        F.Close()
        Assert.Equal(3.0, CDbl(Scalar("SELECT [NumIn1] FROM [Stock_A] WHERE [Code] = 'I1'")))
        L.P(2).PerformClick()
        Assert.Equal(0, L.DG.RowCount)
        Assert.Equal(0.0, CDbl(Scalar("SELECT [NumOut1] + [NumIn1] FROM [Stock_A] WHERE [Code] = 'I2'")))
        Assert.Equal(0.0, CDbl(Scalar("SELECT [NumIn1] FROM [Stock_A] WHERE [Code] = 'I1'")))
        L.Close()
    End Sub

    ''' <summary>
    ''' The cash point of sale from its list, on the plain screen (FrmSNA21) or the touch
    ''' screen (FrmSNA22, right 100): items scanned by barcode, paid in cash, found, another
    ''' item scanned, printed, deleted.
    ''' </summary>
    <Theory, InlineData(0, False), InlineData(1, False), InlineData(0, True), InlineData(1, True)>
    Public Sub PointOfSale(ByVal Lang As Byte, ByVal Touch As Boolean)
        Fixture("p4_i2_" & Lang & Touch) : xLang = Lang
        Data_UpDate("Emp_Users", "[U88] = False, [U100] = " & Touch, " Where [Number] = " & Users_Number)
        Users_Login("Admin", "")
        Dim L As Form = If(Lang = 0, New FrmSAA2, CType(New FrmSAE2, Form))
        L.Show()
        List(L, 0)
        Dim F As Form = Opened()
        For Each Code As String In {"I1", "I1", "I2"}
            Ctl(F, "BBarCode").Text = Code
        Next
        Answer("5", "OK") : Call_(F, "Label20_Click", Ctl(F, "Label20"), EventArgs.Empty)
        Answer("C", "%", "0", "OK") : Call_(F, "Label20_Click", Ctl(F, "Label20"), EventArgs.Empty)      ' 0 % clears the discount
        Click(F, "CmdCash", "Yes", If(Lang = 0, "طباعة", "Print"))
        F.Close() : List(L, 4)
        Assert.Equal(1, CType(Member(L, "DG"), DataGridView).RowCount)
        Assert.Equal(45.0, CDbl(Scalar("SELECT [SolNet] FROM [Stock_F] WHERE [NoInv] = 'نقاط البيع'")))
        Assert.Equal(2.0, CDbl(Scalar("SELECT [NumOut1] FROM [Stock_A] WHERE [Code] = 'I1'")))
        Assert.Equal(45.0, CDbl(Scalar("SELECT [Maden] FROM [ACC_A] WHERE [Code] = '1201'")))
        List(L, 1)
        F = Opened()
        Ctl(F, "BBarCode").Text = "I1"
        Click(F, "CmdCash", "Yes", If(Lang = 0, "طباعة", "Print"))
        Click(F, "CmdPrint", If(Lang = 0, "معاينة", "Preview"), "")
        F.Close()
        Assert.Equal(3.0, CDbl(Scalar("SELECT [NumOut1] FROM [Stock_A] WHERE [Code] = 'I1'")))
        Assert.Equal(55.0, CDbl(Scalar("SELECT [Maden] FROM [ACC_A] WHERE [Code] = '1201'")))
        List(L, 2)
        Assert.Equal(0, CType(Member(L, "DG"), DataGridView).RowCount)
        Assert.Equal(0.0, CDbl(Scalar("SELECT [NumOut1] FROM [Stock_A] WHERE [Code] = 'I1'")))
        Assert.Equal(0.0, CDbl(Scalar("SELECT SUM([Maden] - [Daen]) FROM [ACC_A]")))
        L.Close()
    End Sub

    ''' <summary>A cash sale of the point of sale whose item name and note hold an apostrophe is saved with its note and its line, in either layout of option 11.</summary>
    <Theory, InlineData(0, False), InlineData(1, False), InlineData(0, True), InlineData(1, True)>
    Public Sub PointOfSale_Apostrophe_IsSaved(ByVal Lang As Byte, ByVal Check11 As Boolean)
        Fixture("p4_i2q_" & Lang & Check11) : xLang = Lang
        Data_UpDate("Stock_A", "[NameA] = 'it''s'", " Where [Code] = 'I1'")
        Data_UpDate("Constants", "[Check11] = " & Check11, " Where [Number] = " & Users_Number)
        Data_UpDate("Emp_Users", "[U88] = False, [U100] = False", " Where [Number] = " & Users_Number)
        Users_Login("Admin", "")
        Dim L As Form = If(Lang = 0, New FrmSAA2, CType(New FrmSAE2, Form))
        L.Show() : List(L, 0)
        Dim F As Form = Opened()
        Ctl(F, "BBarCode").Text = "I1" : Ctl(F, "Note").Text = "it's"
        Click(F, "CmdCash", "Yes", If(Lang = 0, "طباعة", "Print"))
        F.Close() : L.Close()
        Assert.Equal("it's", CStr(Scalar("SELECT [Note] FROM [Stock_F]")))
        Assert.Equal("it's", CStr(Scalar("SELECT [Name] FROM [Stock_G]")))
    End Sub

    ''' <summary>A point of sale save whose line insert fails says so.</summary>
    <Theory, InlineData(0, False), InlineData(1, False), InlineData(0, True), InlineData(1, True)>
    Public Sub PointOfSale_FailedSave_IsShown(ByVal Lang As Byte, ByVal Touch As Boolean)
        Fixture("p4_i2f_" & Lang & Touch) : xLang = Lang
        Data_UpDate("Emp_Users", "[U88] = False, [U100] = " & Touch, " Where [Number] = " & Users_Number)
        Users_Login("Admin", "")
        Dim L As Form = If(Lang = 0, New FrmSAA2, CType(New FrmSAE2, Form))
        L.Show() : List(L, 0)
        Dim F As Form = Opened()
        Ctl(F, "BBarCode").Text = "I1"
        Assert.NotEqual("", WithoutTable("Stock_G", Sub() Click(F, "CmdDraftSave")))
        F.Close() : L.Close()
    End Sub

    ''' <summary>Three cash sales of one day collected into one: the voucher takes each sale's amount once.</summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub PointOfSale_CollectedIntoOneInvoice(ByVal Lang As Byte)
        Fixture("p4_i2c_" & Lang) : xLang = Lang
        Data_UpDate("Emp_Users", "[U88] = False, [U100] = False", " Where [Number] = " & Users_Number)
        Users_Login("Admin", "")
        Dim L As Form = If(Lang = 0, New FrmSAA2, CType(New FrmSAE2, Form))
        L.Show()
        For Each Code As String In {"I1", "I2", "I1"}
            List(L, 0)
            Dim F As Form = Opened()
            Ctl(F, "BBarCode").Text = Code
            Click(F, "CmdCash", "Yes", If(Lang = 0, "طباعة", "Print"))
            F.Close()
        Next
        F_Date = Now.Date.AddDays(-7) : T_Date = Now.Date.AddDays(7) : FoFo = 8       ' as the list's P10 sets them
        Dim C As Form = If(Lang = 0, New FrmCollA, CType(New FrmCollE, Form))
        C.Show()
        Assert.Contains("doesn't exist", WithoutTable("ACC_D", Sub() Click(C, "CmdOk", "Yes"))) : Assert.False(PassGo)
        Click(C, "CmdOk", "Yes")
        Assert.Equal(1L, CLng(Scalar("SELECT COUNT(*) FROM [Stock_F]")))
        Assert.Equal(45.0, CDbl(Scalar("SELECT [SolNet] FROM [Stock_F]")))
        Assert.Equal(90.0, CDbl(Scalar("SELECT [Maden] FROM [ACC_D]")))      ' the sales and the payments of 45
        L.Close()
    End Sub

    ''' <summary>Each statement command of menu I opens its list or, without the list right, the statement itself.</summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub MenuI_OpensListOrStatementByRight(ByVal Lang As Byte)
        Fixture("p4_menu_" & Lang)
        Dim M As New FrmMain
        M.Show() : Call_(M, "UnMajeda") : xLang = Lang
        Dim A As String = If(Lang = 0, "FrmSNA", "FrmSNE"), S As String = If(Lang = 0, "FrmSAA", "FrmSAE")
        For Each Job As String() In {New String() {"11", "69"}, New String() {"12", "69"}, New String() {"13", "79"}, New String() {"14", "79"}, New String() {"15", "-39"},
                                     New String() {"16", "117"}, New String() {"2", "109"}, New String() {"3", "89"}, New String() {"41", "99"}, New String() {"42", "129"}, New String() {"5", "117"}}
            For Each ListFirst As Boolean In {True, False}
                If Val(Job(1)) < 0 Then Users_EmpChk(-Val(Job(1))) = ListFirst Else Users_CheckL(Val(Job(1))) = ListFirst
                CType(Member(M, "MenuI" & Job(0)), ToolStripMenuItem).PerformClick()
                Dim F As Form = Opened()
                Assert.Equal(If(ListFirst, S & Job(0), A & Job(0) & If(Job(0) = "2", "2", "")), F.GetType().Name)
                F.Close()
            Next
        Next
        M.Close()
    End Sub

    ''' <summary>An unknown item code fills no line, and an invoice without its customer is refused and not saved.</summary>
    <Fact>
    Public Sub SalesInvoice_UnknownItemAndNoCustomer_SaveNothing()
        Fixture("p4_err") : xLang = 0
        T_NumRec = 0 : New_Edit(9) = True
        Dim F As New FrmSNA11
        F.Show()
        Answer("")
        Type(F, 2, 0, "ZZ")
        Assert.Equal("", F.DG(2, 0).Value & "")
        Type(F, 2, 0, "I1")
        Assert.Equal("I1", F.DG(2, 0).Value)
        Click(F, "CmdSave", "OK")
        Assert.Equal(0L, CLng(Scalar("SELECT COUNT(*) FROM [Stock_F]")))
        Assert.Equal(0.0, CDbl(Scalar("SELECT [UNumOut1] FROM [Stock_A] WHERE [Code] = 'I1'")))
        F.Close()
    End Sub

    ''' <summary>Scale labels of prefix 21 (item 12345, weight in grams); Check23 reads them at Enter rather than as typed.</summary>
    Private Shared Sub ScaleLabels(ByVal Name As String, ByVal Check23 As Boolean)
        Fixture(Name) : xLang = 0
        For Each N As Integer() In {New Integer() {1, 0}, New Integer() {2, 21}, New Integer() {3, 2}, New Integer() {4, 3}, New Integer() {5, 5}, New Integer() {6, 8}, New Integer() {7, 5}, New Integer() {8, 3}}
            Data_UpDate("ACC_T", "[Amount] = " & N(1), " Where [Number] = 0 And [Num] = " & N(0))
        Next
        Data_UpDate("Stock_A", "[Serial1] = '12345'", " Where [Code] = 'I1'")
        Data_UpDate("Constants", "[Check23] = " & Check23, " Where [Number] = " & Users_Number)
        Users_Login("Admin", "")
        T_NumRec = 0 : New_Edit(18) = True
    End Sub

    ''' <summary>
    ''' The touch point of sale: a scale label read at the barcode (prefix 21, item 12345, weight
    ''' 01250 in grams) sells 1.25 of the item; the amount pad then gives 10 % discount.
    ''' </summary>
    <Fact>
    Public Sub PointOfSale_ScaleLabelAndPercentDiscount()
        ScaleLabels("p4_scale", True)
        Dim F As New FrmSNA22
        F.Show()
        F.BBarCode.Text = "2112345012505"
        Call_(F, "BBarCode_KeyDown", F.BBarCode, New KeyEventArgs(Keys.Enter))
        Answer("%", "10")
        Call_(F, "Label20_Click", F.Label20, EventArgs.Empty)
        Click(F, "CmdCash", "Yes", "طباعة")
        Assert.Equal(1.25, CDbl(Scalar("SELECT [Qty] FROM [Stock_G] WHERE [Code] = 'I1'")))
        Assert.Equal(11.25, CDbl(Scalar("SELECT [SolNet] FROM [Stock_F]")))
        F.Close()
    End Sub

    ''' <summary>
    ''' A scale label looked up as it is typed (option 23 off), on the plain or the touch screen,
    ''' sells its weight once: one line of 1.25, no second line.
    ''' </summary>
    <Theory, InlineData(False), InlineData(True)>
    Public Sub PointOfSale_ScaleLabelTyped(ByVal Touch As Boolean)
        ScaleLabels("p4_scalet" & Touch, False)
        Dim F As Form = If(Touch, New FrmSNA22, CType(New FrmSNA21, Form))
        F.Show()
        Ctl(F, "BBarCode").Text = "2112345012505"
        Assert.Equal(12.5, Val(Ctl(F, "SolNet").Text))
        Assert.Equal("", CType(Member(F, "DG1"), DataGridView)(2, 1).Value & "")
        F.Close()
    End Sub

    ''' <summary>A barcode typed key by key on the points of sale (looked up as typed) adds its item once it is whole.</summary>
    <Theory, InlineData(False), InlineData(True)>
    Public Sub PointOfSale_BarCodeTypedKeyByKey(ByVal Touch As Boolean)
        ScaleLabels("p4_keys" & Touch, False)
        Dim F As Form = If(Touch, New FrmSNA22, CType(New FrmSNA21, Form))
        F.Show()
        For Each C As Char In "12345"
            Ctl(F, "BBarCode").Text &= C
        Next
        Assert.Equal(10, Val(Ctl(F, "SolNet").Text))
        Assert.Equal("", Ctl(F, "BBarCode").Text)
        F.Close()
    End Sub

    ''' <summary>The English touch point of sale saves an item whose name holds an apostrophe, with a note that holds one.</summary>
    <Fact>
    Public Sub PointOfSale_TouchApostrophe_IsSaved()
        Fixture("p4_touchquote") : xLang = 1
        Data_UpDate("Stock_A", "[NameA] = 'it''s'", " Where [Code] = 'I1'")
        T_NumRec = 0 : New_Edit(18) = True
        Dim F As New FrmSNE22
        F.Show()
        F.BBarCode.Text = "I1" : F.Note.Text = "it's"
        Click(F, "CmdCash", "Yes", "Print")
        F.Close()
        Assert.Equal("it's", CStr(Scalar("SELECT [Note] FROM [Stock_F]")))
        Assert.Equal("it's", CStr(Scalar("SELECT [Name] FROM [Stock_G]")))
    End Sub

    ''' <summary>
    ''' On the points of sale, a customer typed on the keyboard (Label8) whose text then matches
    ''' no account takes neither the earlier customer's discount nor its sale price.
    ''' </summary>
    <Theory, InlineData(0, 22), InlineData(1, 22), InlineData(0, 21), InlineData(1, 21)>
    Public Sub PointOfSale_UnmatchedCustomer_DropsTheEarlierDiscount(ByVal Lang As Byte, ByVal Kind As Integer)
        Fixture("p4_custdisc" & Lang & "_" & Kind) : xLang = Lang
        Dim Sale As String = If(Lang = 0, "جملة", "Wholesale Price")
        Data_Execute("UPDATE [ACC_A] SET [Discount] = 10, [TSale] = @P0 WHERE [Code] = '1101'", Sale)
        Data_UpDate("Constants", "[SalePrice] = 'مفرق'", " Where [Number] = " & Users_Number)
        Users_Login("Admin", "")
        T_NumRec = 0 : New_Edit(18) = True
        Dim F As Form = Activator.CreateInstance(GetType(FrmSNA22).Assembly.GetType("SALES.FrmSN" & If(Lang = 0, "A", "E") & Kind))
        F.Show()
        For Each Text As String In {"1101", "nobody"}
            JetTests.OnForms(Sub(K)
                                 CType(K, FrmKey).Text1.Text = Text : K.DialogResult = DialogResult.OK
                             End Sub)
            Call_(F, "Label8_Click", Ctl(F, "Label8"), EventArgs.Empty)
            Assert.Equal(If(Text = "1101", 10.0, 0.0), CDbl(F.GetType().GetField("Discount", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F)))
            Assert.Equal(If(Text = "1101", Sale, If(Lang = 0, Users_SalePrice, Users_SalePriceE)), Ctl(F, "TSale").Text)
        Next
        F.Close()
    End Sub

    ''' <summary>On the split payment pad, a note key pressed while the copies box has focus leaves the copies alone and throws nothing.</summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub PaymentPad_NoteKeyOnCopies(ByVal Lang As Byte)
        Fixture("p4_padkey" & Lang) : xLang = Lang : tColor = "50"
        Dim F As Form = If(Lang = 0, New FrmSEA6, CType(New FrmSEE6, Form))
        F.Show()
        Call_(F, "CPrint_GotFocus", F, EventArgs.Empty)
        Dim Copies As String = Ctl(F, "CPrint").Text
        Call_(F, "Key_Click", New Button With {.Tag = "{50}", .Text = "50"}, EventArgs.Empty)
        Assert.Equal(Copies, Ctl(F, "CPrint").Text)
        F.Close()
    End Sub

    ''' <summary>A statement saved without posting moves only the unposted counts, not the stock or the accounts.</summary>
    <Fact>
    Public Sub SalesInvoice_NotPosted_MovesOnlyUnpostedCounts()
        Fixture("p4_unposted") : xLang = 0
        Data_UpDate("Constants", "[Check12] = False, [Check37] = True", " Where [Number] = " & Users_Number)
        Users_Login("Admin", "")
        T_NumRec = 0 : New_Edit(9) = True
        Dim F As New FrmSNA11
        F.Show()
        F.SCode.Text = "1101"
        Type(F, 2, 0, "I1") : Type(F, 7, 0, "2")
        Click(F, "CmdSave", "No")
        Assert.Equal("غير مرحل", Scalar("SELECT [SSend] FROM [Stock_F]"))
        Assert.Equal(2.0, CDbl(Scalar("SELECT [UNumOut1] FROM [Stock_A] WHERE [Code] = 'I1'")))
        Assert.Equal(0.0, CDbl(Scalar("SELECT [NumOut1] FROM [Stock_A] WHERE [Code] = 'I1'")))
        Assert.Equal(0.0, CDbl(Scalar("SELECT SUM([Maden]) FROM [ACC_A]")))
        F.Close()
    End Sub

    ''' <summary>
    ''' With the stock limit (right 94) but without the balance column (right 16), a quantity within
    ''' the store's 5 is taken and one above it is refused.
    ''' </summary>
    <Fact>
    Public Sub SalesInvoice_StockLimitWithoutBalanceColumn()
        Fixture("p4_limit") : xLang = 0
        Data_Execute("INSERT INTO [Stock_B] ([Number], [Code], [Pay], [Stock], [Mensure], [Color], [NumNow1], [NumNow2]) SELECT [Number], [Code], 'صالحة', 'المستودع', '', '', 5, 5 FROM [Stock_A] WHERE [Code] = 'I1'")
        Data_UpDate("Users", "[Code] = False, [U16] = False", " Where [Number] = " & Users_Number)
        Data_UpDate("Emp_Users", "[U94] = True", " Where [Number] = " & Users_Number)
        Users_Login("Admin", "")
        T_NumRec = 0 : New_Edit(9) = True
        Dim F As New FrmSNA11
        F.Show()
        F.SCode.Text = "1101"
        Answer("")
        Type(F, 2, 0, "I1") : Type(F, 7, 0, "3")
        Assert.Equal(3.0, Val(F.DG(7, 0).Value))
        Type(F, 7, 0, "9")
        Assert.Equal(3.0, Val(F.DG(7, 0).Value))
        F.Close()
    End Sub

    ''' <summary>An Arabic return-out note without its customer is refused with its message, and nothing is saved.</summary>
    <Fact>
    Public Sub ReturnOutNote_NoCustomer_SaysWhy()
        Fixture("i15_msg") : xLang = 0
        Call_(New FrmMain, "View_By_Lang")
        Dim L As New FrmSAA15
        L.Show()
        List(L, 0)
        Dim F As Form = Opened()
        Type(F, 2, 0, "I1") : Type(F, 7, 0, "2")
        Answer()
        Click(F, "CmdSave")
        Assert.Contains("لا تستطيع الحفظ دون إدخال الزبون", Unexpected)
        Assert.Equal(0L, CLng(Scalar("SELECT COUNT(*) FROM [Stock_F]")))
        F.Close() : L.Close()
    End Sub

    ''' <summary>F4 on an Arabic return-out note's number finds a saved note whose number is not a figure.</summary>
    <Fact>
    Public Sub ReturnOutNote_F4_FindsATextNumber()
        Fixture("returnoutnote_f4_findsatextnumber") : xLang = 0
        Dim L As New FrmSAA15
        L.Show() : List(L, 0)
        Dim F As Form = Opened()
        Ctl(F, "SCode").Text = "1101" : Ctl(F, "NumInv").Text = "R7"
        Type(F, 2, 0, "I1") : Type(F, 7, 0, "2")
        Click(F, "CmdSave")
        F.Close() : List(L, 0)
        F = Opened()
        Answer("R7")
        Call_(F, "NumInv_KeyDown", Ctl(F, "NumInv"), New KeyEventArgs(Keys.F4))
        Assert.Equal("1101", Ctl(F, "SCode").Text)
        F.Close() : L.Close()
    End Sub

    ''' <summary>Without the confirm question (right 37) an English sales return is saved as a draft, as the Arabic one is.</summary>
    <Fact>
    Public Sub SalesReturn_NoConfirmQuestion_SavesDraft()
        Fixture("i15_draft") : xLang = 1
        Data_UpDate("Constants", "[Check12] = False, [Check37] = False", " Where [Number] = " & Users_Number)
        Users_Login("Admin", "")
        Dim L As New FrmSAE12
        L.Show()
        List(L, 0)
        Dim F As Form = Opened()
        Ctl(F, "SCode").Text = "1101"
        Type(F, 2, 0, "I1") : Type(F, 7, 0, "2")
        Click(F, "CmdSave")
        F.Close() : L.Close()
        Assert.False(CBool(Scalar("SELECT [Send] FROM [Stock_F]")))
        Assert.Equal(0.0, CDbl(Scalar("SELECT [NumOut1] FROM [Stock_A] WHERE [Code] = 'I1'")))
        Assert.Equal(0.0, CDbl(Scalar("SELECT SUM([Maden] + [Daen]) FROM [ACC_A]")))
    End Sub

    ''' <summary>With the confirm question on (right 37), the Arabic return-out note and assembly card ask to post, and the first answer (Yes, OK) posts them.</summary>
    <Theory, InlineData(15), InlineData(3)>
    Public Sub ConfirmQuestion_AsksToPost_YesPosts(ByVal Kind As Integer)
        Fixture("lead_confirm" & Kind) : xLang = 0
        Data_UpDate("Constants", "[Check12] = False, [Check37] = True", " Where [Number] = " & Users_Number)
        Users_Login("Admin", "")
        Dim L As Form = If(Kind = 15, New FrmSAA15, CType(New FrmSAA3, Form))
        L.Show() : List(L, 0)
        Dim F As Form = Opened()
        If Kind = 15 Then
            Ctl(F, "SCode").Text = "1101" : Type(F, 2, 0, "I1") : Type(F, 7, 0, "2")
        Else
            Type(F, 2, 0, "I2", 1) : Type(F, 7, 0, "1", 1) : Type(F, 2, 0, "I1", 2) : Type(F, 7, 0, "2", 2)
        End If
        Answer()                                ' the question's first button (Yes, OK) posts
        Click(F, "CmdSave")
        Assert.Contains("هل تريد ترحيل", Unexpected)
        Assert.True(CBool(Scalar("SELECT [Send] FROM [Stock_F]")))
        F.Close() : L.Close()
    End Sub

    ''' <summary>
    ''' Deleting the first of two statements from its list drops that one from the grid and keeps the
    ''' second; with table Lost renamed for the moment, its delete fails, which is shown and keeps the row.
    ''' </summary>
    <Theory, InlineData(12, 0, "1101"), InlineData(13, 1, "1101"), InlineData(14, 0, "2101"), InlineData(15, 1, "1101"), InlineData(42, 1, "المستودع"), InlineData(2, 0, ""), InlineData(13, 0, "1101", "Stock_J")>
    Public Sub StatementList_Delete_DropsTheDeletedRow(ByVal Kind As Integer, ByVal Lang As Byte, ByVal Account As String, Optional ByVal Lost As String = "")
        Fixture("i15_del" & Kind) : xLang = Lang
        Dim L As Form = Activator.CreateInstance(GetType(FrmSAA12).Assembly.GetType("SALES.FrmSA" & If(Lang = 0, "A", "E") & Kind))
        L.Show()
        Dim C As Integer = If(Kind = 42, 1, 2)
        For Each Qty As String In {"1", "2"}
            List(L, 0)
            Dim F As Form = Opened()
            If Kind = 2 Then                        ' the cash point: a scanned item, paid in cash
                Ctl(F, "BBarCode").Text = "I1"
                Click(F, "CmdCash", "Yes", "طباعة")
            Else
                Ctl(F, If(C = 2, "SCode", "SName")).Text = Account
                If C = 1 Then Ctl(F, "Customer").Text = "الفرع"
                Type(F, C, 0, "I1") : Type(F, C + 5, 0, Qty)
                Click(F, "CmdSave")
            End If
            F.Close()
        Next
        List(L, 4)
        Dim G As DataGridView = Member(L, "DG"), Second As Integer = G(0, 1).Value
        G.ClearSelection() : G.Rows(0).Selected = True
        If Lost <> "" Then
            Assert.Contains("doesn't exist", WithoutTable(Lost, Sub() List(L, 2))) : Assert.Equal(2, G.RowCount)
        Else
            List(L, 2)
            Assert.Equal(1, G.RowCount)
            Assert.Equal(Second, CInt(G(0, 0).Value))
            Assert.Equal(CLng(Second), CLng(Scalar("SELECT MAX([Number]) FROM [Stock_F] HAVING COUNT(*) = 1")))
        End If
        L.Close()
    End Sub

    ''' <summary>A quantity typed in an English sales order's Qty column gives the line's total and the order's net.</summary>
    <Fact>
    Public Sub SalesOrder_QtyColumn_MakesTheTotal()
        Fixture("i15_qty") : xLang = 1
        Dim L As FrmSList = New FrmSAE5
        L.Show()
        L.P(0).PerformClick()
        Dim F As Form = Opened()
        Ctl(F, "SCode").Text = "1101"
        Type(F, 2, 0, "I1") : Type(F, 12, 0, "2") : Type(F, 9, 0, "10")
        Assert.Equal(20.0, Val(CType(Member(F, "DG"), DataGridView)(13, 0).Value))
        Click(F, "CmdSave")
        F.Close() : L.Close()
        Assert.Equal(20.0, CDbl(Scalar("SELECT [SolNet] FROM [Stock_F]")))
    End Sub

    ''' <summary>Folding a discount of 0 percent into the prices of a sales order keeps its fixed discount.</summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub SalesOrder_FoldingNoPercent_KeepsTheFixedDiscount(ByVal Lang As Byte)
        Fixture("i5_fold_" & Lang) : xLang = Lang
        Dim L As FrmSList = If(Lang = 0, New FrmSAA5, CType(New FrmSAE5, FrmSList))
        L.Show()
        L.P(0).PerformClick()
        Dim F As Form = Opened()
        Ctl(F, "SCode").Text = "1101"
        Type(F, 2, 0, "I1") : Type(F, 7, 0, "2") : Type(F, 12, 0, "10")
        Ctl(F, "SolH").Text = "5"
        Click(F, "CmdCDiscount", "Yes")
        Assert.Equal(15.0, Val(Ctl(F, "SolNet").Text))
        F.Close() : L.Close()
    End Sub

    ''' <summary>Converting a sales order's prices to a blank rate keeps them: 10, not infinite or 0.</summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub SalesOrder_ConvertingToABlankRate_KeepsThePrices(ByVal Lang As Byte)
        Fixture("i5_rate_" & Lang) : xLang = Lang
        Dim L As FrmSList = If(Lang = 0, New FrmSAA5, CType(New FrmSAE5, FrmSList))
        L.Show()
        L.P(0).PerformClick()
        Dim F As Form = Opened()
        Type(F, 2, 0, "I1") : Type(F, 12, 0, "10")
        Ctl(F, "SolM").Text = ""
        Click(F, "CmdCMoney", "Yes")
        Assert.Equal(10.0, Val(CType(Member(F, "DG"), DataGridView)(12, 0).Value))
        F.Close() : L.Close()
    End Sub

    ''' <summary>
    ''' The price list (F4 on a line's price) of an item in a currency whose rate is 1500 times the
    ''' document's, either way round of option 33, shows its consumer price 3000 converted: 2, not 0.
    ''' </summary>
    <Fact>
    Public Sub PriceList_ConvertsAFarRate()
        Fixture("i26_price")
        Row("ACC_Y", "[Money] = 'دولار', [RMoney] = 'USD', [SolM] = 1")
        Data_UpDate("Stock_A", "[Money] = 'دولار', [Sale06] = 3000", " Where [Code] = 'I1'")
        gStr = "I1" : gStr1 = "قطعة" : tCode = "" : tMoney = "ليرة"
        Dim Keep As Boolean = Users_Check(33)
        Try
            For Each Case_ As Double() In {New Double() {0, 1500, 1}, New Double() {1, 1, 1500}}
                Users_Check(33) = (Case_(0) = 1) : tSolM = Case_(2)
                Data_UpDate("ACC_Y", "[SolM] = " & Case_(1), " Where [Money] = 'دولار'")
                For Lang As Byte = 0 To 1
                    Dim F As Form = If(Lang = 0, New FrmPriceA, CType(New FrmPriceE, Form))
                    F.Show()
                    Dim L As ListBox = Member(F, "List1")
                    Assert.Contains(If(Lang = 0, "المستهلك = 2", "Consumer Price = 2"), L.Items.Cast(Of Object).Select(Function(I) I.ToString))
                    F.Close()
                Next
            Next
        Finally
            Users_Check(33) = Keep
        End Try
    End Sub

    '''
    ''' <summary>
    ''' The cash point reads the store's count of a scanned item (its card has a colour, so its stock
    ''' rows do), on the plain and the touch screen, after a goods-in note of 40 in the same language.
    ''' </summary>
    <Theory, InlineData(0, False), InlineData(1, False), InlineData(0, True), InlineData(1, True)>
    Public Sub PointOfSale_ShowsTheStoreCount(ByVal Lang As Byte, ByVal Touch As Boolean)
        Fixture("i15_from" & Lang & Touch) : xLang = Lang
        Data_UpDate("Stock_A", "[Color] = 'أحمر'", " Where [Code] = 'I1'")
        Data_UpDate("Emp_Users", "[U88] = False, [U100] = " & Touch, " Where [Number] = " & Users_Number)
        Users_Login("Admin", "")
        Dim L As Form = If(Lang = 0, New FrmSAA14, CType(New FrmSAE14, Form))
        L.Show() : List(L, 0)
        Dim F As Form = Opened()
        Ctl(F, "SCode").Text = "2101"
        Type(F, 2, 0, "I1") : Type(F, 7, 0, "40")
        Click(F, "CmdSave")
        F.Close() : L.Close()
        L = If(Lang = 0, New FrmSAA2, CType(New FrmSAE2, Form))
        L.Show() : List(L, 0)
        F = Opened()
        Ctl(F, "BBarCode").Text = "I1"
        Assert.Equal(40.0, Val(CType(Member(F, "DG1"), DataGridView)(17, 0).Value))
        F.Close() : L.Close()
    End Sub

    ''' <summary>The purchase request list shows both dates on its bar and the supplier of each request; a line note with a quote and a backslash is saved as typed.</summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub PurchaseRequestList_DatesAndSupplier(ByVal Lang As Byte)
        Fixture("i15_list" & Lang) : xLang = Lang
        Dim L As FrmSList = If(Lang = 0, New FrmSAA16, CType(New FrmSAE16, FrmSList))
        L.Show()
        Dim Bar As Control = L.P(0).Parent
        For Each D As Control In Bar.Controls
            Assert.True(D.Bottom <= Bar.ClientSize.Height, D.GetType().Name & " wraps")
        Next
        L.P(0).PerformClick()
        Dim F As Form = Opened()
        Ctl(F, "SCode").Text = "2101"
        Type(F, 2, 0, "I1") : Type(F, 7, 0, "2") : Type(F, 15, 0, "O'Neil C:\")
        Click(F, "CmdSave")
        F.Close() : L.P(4).PerformClick()
        Assert.Equal("مورد", L.DG(4, 0).Value)
        Assert.Equal("O'Neil C:\", Scalar("SELECT [Note] FROM [Stock_G]"))
        L.Close()
    End Sub

End Class
