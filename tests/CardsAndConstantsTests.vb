''' <summary>
''' The cards and constants of menus A and C, each opened through FrmMain's menu on a
''' database the program made, in both languages. Lists and cards open modeless (Users_Check(10))
''' so that the test drives them after the click; the menus that always open modal are driven by
''' Modal. A message box nobody answers is closed and its text kept in Unexpected.
''' </summary>
Public Class CardsAndConstantsTests

    ''' <summary>
    ''' Builds a fresh database named Name for one test and returns the shown main form; every test
    ''' calls it first and closes the returned form last. The name carries the language, so the two
    ''' rows of a theory never share a database.
    ''' </summary>
    Private Shared Function Start(ByVal Name As String, ByVal Lang As Byte) As FrmMain
        Dim F As New FrmMain
        F.Show()
        xLang = Lang
        GetConnection()
        ' The database is dropped on the server before the menu makes it again, so rows left by an
        ' earlier run cannot change the counts the tests assert.
        Using Con As New MySqlConnection(SrvrConnectionString), Com As New MySqlCommand("DROP DATABASE IF EXISTS `" & Name & "`", Con)
            Con.Open() : Com.ExecuteNonQuery()
        End Using
        ' The answers are given before the click because PerformClick runs the menu handler at
        ' once.
        Answer(Name, "Yes", "")
        F.MenuF2.PerformClick()
        ' This is set after the menu has made the database and before any list or card is opened
        ' from it.
        Users_Check(10) = True
        ' This is the one currency row the cards rely on: they type "Dinar" into their currency
        ' box, and the currency test expects the symbol "JD" to be taken already.
        Data_Insert("ACC_Y", "[Money], [RMoney], [PMoney], [SolM], [SolO]", "'Dinar', 'JD', 'Fils', 1, 1000")
        Answer()
        Return F
    End Function

    ''' <summary>Clicks Menu, whose form T opens modal, runs Act on that form and closes it.</summary>
    Private Shared Sub Modal(Of T As Form)(ByVal Menu As ToolStripItem, ByVal Act As Action(Of T))
        ' The lambdas below share this variable, so an exception thrown in Act can be thrown again
        ' once the click has returned.
        Dim Failure As Exception = Nothing
        Dim Tm As New Timer With {.Interval = 100}
        AddHandler Tm.Tick, Sub()
                                ' The tick keeps polling every 100 ms until the menu's handler has
                                ' shown a visible form of type T; before that, FirstOrDefault
                                ' gives Nothing and the tick does nothing.
                                Dim Fm As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                If Fm Is Nothing Then Exit Sub
                                ' The timer stops before Act is queued, so Act runs on one form
                                ' only once.
                                Tm.Stop()
                                ' Act runs from the form's message loop, not inside this tick, so the
                                ' timers that answer its message boxes still fire.
                                Fm.BeginInvoke(New MethodInvoker(Sub()
                                                                     Try
                                                                         Act(Fm)
                                                                     Catch ex As Exception
                                                                         Failure = ex
                                                                     End Try
                                                                     ' Closing the form ends its modal loop, and that
                                                                     ' lets the PerformClick below return. The form is
                                                                     ' closed even when Act has thrown.
                                                                     Fm.Close()
                                                                 End Sub))
                            End Sub
        Tm.Start()
        ' PerformClick blocks while the modal form is open. The timer ticks and the BeginInvoke
        ' both run inside that form's loop.
        Menu.PerformClick()
        Tm.Dispose()
        ' The exception is wrapped with its own message and kept as the inner exception, so the
        ' test reports the failure of Act rather than passing silently.
        If Failure IsNot Nothing Then Throw New Exception(Failure.Message, Failure)
    End Sub

    ''' <summary>
    ''' Gives the newest open form. The tests call it right after a click that opens a list or a
    ''' card, and they take that form to be the one just opened.
    ''' </summary>
    Private Shared Function Last() As Form
        Return Application.OpenForms(Application.OpenForms.Count - 1)
    End Function

    ''' <summary>A control or tool button of a form, by its name.</summary>
    Private Shared Function M(ByVal O As Object, ByVal Name As String) As Object
        ' Controls and tool buttons are reached as properties, public or not. A control inherited
        ' from a base form is declared on that base type, which is why the loop climbs the types.
        Const BF As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
        Dim T As Type = O.GetType()
        ' When no type in the chain declares Name, T runs out at Object's base, which is Nothing,
        ' and the next GetProperty throws a NullReferenceException.
        Do While T.GetProperty(Name, BF) Is Nothing
            T = T.BaseType
        Loop
        Return T.GetProperty(Name, BF).GetValue(O)
    End Function

    Private Shared Sub Click(ByVal O As Object, ByVal Name As String)
        Dim C As Object = M(O, Name)
        ' Only tool-strip items and buttons can be clicked this way; any other control makes the
        ' CType throw an InvalidCastException.
        If TypeOf C Is ToolStripItem Then CType(C, ToolStripItem).PerformClick() Else CType(C, Button).PerformClick()
        ' DoEvents lets the messages the click posted, such as a form opening, be handled before
        ' the test reads the forms or the database again.
        Application.DoEvents()
    End Sub

    Private Shared Function Count(ByVal SQL As String) As Long
        ' SQL is appended after FROM, so callers pass a table and may add a WHERE clause, for
        ' example "[ACC_A] WHERE [Mos] = 2". The result is a Long, which is why the asserts
        ' compare with 0L, 1L and 2L.
        Return CLng(Scalar("SELECT COUNT(*) FROM " & SQL))
    End Function

    ''' <summary>
    ''' One list and its card: a card saved without a name is refused, two are added, one is found,
    ''' edited through the list, the list exported, one deleted.
    ''' </summary>
    Private Shared Sub List_And_Card(ByVal L As Form, ByVal Find As String, ByVal Fill As Action(Of Form, String), ByVal Table As String)
        ' The grid is taken once. Its rows are reread after each P07, which refreshes the list
        ' with the text in the Find box.
        Dim DG As DataGridView = M(L, "DG")
        ' P05 opens an empty card for a new row.
        Click(L, "P05")
        Dim C As Form = Last()
        Click(C, "CmdSave")
        ' Saving a card with no name must raise a message and write nothing. Unexpected holds the
        ' text of a box nobody answered, so an empty value means no message appeared.
        Assert.NotEqual("", Unexpected)
        Assert.Equal(0L, Count(Table))
        ' Fill types the name, plus anything else the card needs. After the two saves the table
        ' holds the rows "One" and "Two".
        Fill(C, "One") : Click(C, "CmdSave")
        Click(C, "CmdNew")
        Fill(C, "Two") : Click(C, "CmdSave")
        C.Close()
        ' Filtering on "Two" must leave one row, and clearing the filter must bring both back.
        CType(M(L, Find), Control).Text = "Two" : Click(L, "P07")
        Assert.Equal(1, DG.RowCount)
        CType(M(L, Find), Control).Text = "" : Click(L, "P07")
        Assert.Equal(2, DG.RowCount)
        ' Column 1 of the first row becomes current, and P04 then opens that row's card for
        ' editing.
        DG.CurrentCell = DG(1, 0)
        Click(L, "P04")
        C = Last()
        Fill(C, "One B") : Click(C, "CmdSave") : C.Close()
        ' Routes keep their name in the Customer column and the other lists keep it in Name, so
        ' the column is picked from the table the caller passed.
        Assert.Equal(1L, Count(Table & " WHERE [" & IIf(Table = "[Emp_A]", "Customer", "Name") & "] = 'One B'"))
        Dim File As String = IO.Path.Combine(IO.Path.GetTempPath(), "p3_list.xlsx")
        ' The old file is deleted first, so the Exists check below can only pass if this export
        ' wrote the file.
        IO.File.Delete(File)
        ' The export form opens modal, so Modal fills in the file name and presses Export while
        ' that form's loop runs.
        Modal(Of ExpExcelA)(M(L, "P09"), Sub(X)
                                             X.File_Box.Text = File : X.Export_Button.PerformClick()
                                         End Sub)
        Assert.True(IO.File.Exists(File))
        Click(L, "P07")
        ' Only the second row is selected, so P03 deletes one of the two rows and one is left.
        DG.ClearSelection() : DG.Rows(1).Selected = True
        Click(L, "P03")
        Assert.Equal(1L, Count(Table))
        L.Close()
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub Suppliers(ByVal Lang As Byte)
        ' The supplier list opens from menu A1, and the shared list-and-card steps then run on it
        ' with the supplier's name and currency boxes.
        Dim F = Start("p3_a1_" & Lang, Lang)
        F.MenuA1.PerformClick()
        List_And_Card(Last(), "SName", Sub(C, N)
                                                 CType(M(C, "SName"), Control).Text = N : CType(M(C, "SMoney"), Control).Text = "Dinar"
                                             End Sub, "[ACC_A]")
        ' The one supplier left must carry Mos 2. The other tests store customers with Mos 1 and
        ' suppliers with Mos 2 in the same table.
        Assert.Equal(2, CInt(Scalar("SELECT [Mos] FROM [ACC_A]")))
        F.Close()
    End Sub

    ''' <summary>
    ''' The English supplier card, given a code a customer already holds, refuses it and proposes
    ''' the next supplier code (Mos = 2), not the next customer code.
    ''' </summary>
    <Fact>
    Public Sub Suppliers_English_CodeUsed_ProposesASupplierCode()
        Dim F = Start("p3_a1_code", 1)
        ' A customer (Mos 1) already holds code 1001 in the table that suppliers share.
        Data_Insert("ACC_A", "[Code], [Name], [Mos]", "'1001', 'Customer', 1")
        F.MenuA1.PerformClick()
        Dim L As Form = Last()
        Click(L, "P05")
        Dim C As Form = Last()
        CType(M(C, "SCode"), Control).Text = "1001"
        CType(M(C, "SName"), Control).Text = "Supplier" : CType(M(C, "SMoney"), Control).Text = "Dinar"
        Click(C, "CmdSave")
        ' The save is refused and the code box now shows 0001, a supplier code. The count then
        ' shows that the refused save wrote no supplier row.
        Assert.Equal("0001", CType(M(C, "SCode"), Control).Text)
        Assert.Equal(0L, Count("[ACC_A] WHERE [Mos] = 2"))
        C.Close() : L.Close()
        F.Close()
    End Sub

    ''' <summary>The supplier card's statement names each entry's document, a column its join gives twice.</summary>
    <Fact>
    Public Sub SupplierStatement_NamesEachEntrysDocument()
        Dim F = Start("p3_a1_st", 1)
        ' This supplier is the list's first row, and the statement is built for it.
        Data_Insert("ACC_A", "[Code], [Name], [Mos], [Money]", "'2001', 'Supplier', 2, 'Dinar'")
        ' The document row and the ledger entry below both carry Number 7. The document's English
        ' name, "Receipt", is the value the statement must show.
        Data_Insert("ACC_D", "[Number], [NumB], [NumInv], [Code], [NoInv], [NoInvE], [SSend], [SP], [Money]", "7, 7, 31, 1, 'سند قبض', 'Receipt', 'مرحل', False, 'Dinar'")
        Data_Insert("ACC_E", "[Number], [Num], [Code], [Date], [Maden], [Daen], [Money]", "7, 1, '2001', '" & Format(Today, S_Date) & "', 50, 0, 'Dinar'")
        F.MenuA1.PerformClick()
        Dim L As Form = Last()
        Dim DG As DataGridView = M(L, "DG")
        ' The supplier's card opens from the first row, and the statement is reached through
        ' CmdMove and then CmdOk, each on the newest form.
        DG.CurrentCell = DG(1, 0) : Click(L, "P04")
        Click(Last(), "CmdMove")
        Click(Last(), "CmdOk")
        DG = M(Last(), "DG")
        ' Prefixing "" turns Nothing or DBNull into text, so empty cells compare as "" and cannot
        ' throw.
        Assert.Contains(DG.Rows.Cast(Of DataGridViewRow), Function(R) R.Cells.Cast(Of DataGridViewCell).Any(Function(C) "" & C.Value = "Receipt"))
        F.Close()
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub Customers(ByVal Lang As Byte)
        Dim F = Start("p3_a2_" & Lang, Lang)
        F.MenuA22.PerformClick()
        List_And_Card(Last(), "SName", Sub(C, N)
                                                 CType(M(C, "SName"), Control).Text = N : CType(M(C, "SMoney"), Control).Text = "Dinar"
                                             End Sub, "[ACC_A]")
        ' The customer kind is saved in the Kind column in Arabic and in KindE in English, and
        ' each language checks its own column.
        Assert.Equal(IIf(Lang = 0, "زبون جملة", "Wholesale Customer"), Scalar("SELECT [" & IIf(Lang = 0, "Kind", "KindE") & "] FROM [ACC_A]"))
        F.Close()
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub Salesmen(ByVal Lang As Byte)
        Dim F = Start("p3_a3_" & Lang, Lang)
        F.MenuA32.PerformClick()
        ' The salesman card only needs a name, so Fill sets just SName.
        List_And_Card(Last(), "SName", Sub(C, N) CType(M(C, "SName"), Control).Text = N, "[ACC_B]")
        ' Saving a salesman also writes an Employee row with this job type, the same text in both
        ' languages, and one row in ACC_Z.
        Assert.Equal("فريق الجملة", Scalar("SELECT [JobType] FROM [Employee]"))
        Assert.Equal(1L, Count("[ACC_Z]"))
        F.Close()
    End Sub

    ''' <summary>A salesman card moved to one without an Employee row saves without touching another's.</summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub Salesmen_CardWithoutEmployeeRow_LeavesTheOthers(ByVal Lang As Byte)
        Dim F = Start("p3_a3_emp_" & Lang, Lang)
        ' Two salesmen are seeded, but only 3001 gets an Employee row, so moving to 3002 reaches a
        ' card that has none.
        Data_Insert("ACC_B", "[Code], [Name], [Allow], [NoName]", "'3001', 'Sam', 1, False")
        Data_Insert("ACC_B", "[Code], [Name], [Allow], [NoName]", "'3002', 'Tom', 1, False")
        Data_Insert("Employee", "[Code], [Mos], [JobType], [UserName]", "'3001', 0, 'فريق الجملة', 'Wholesale Team'")
        ' The card is opened directly rather than from its list, so the globals it reads are set
        ' here first. T_NumRec holds the row number of salesman 3001.
        tCodeR = If(Lang = 0, "فريق الجملة", "Wholesale Team") : GSearch(4) = ""
        T_NumRec = CInt(Scalar("SELECT [Number] FROM [ACC_B] WHERE [Code] = '3001'")) : New_Edit(23) = True
        Dim C As Form = If(Lang = 0, New FrmANA3, New FrmANE3)
        C.Show()
        ' MoveNext goes from 3001 to 3002 before the save. The only Employee row must still belong
        ' to 3001 afterwards.
        Click(C, "MoveNext") : Click(C, "CmdSave") : C.Close()
        Assert.Equal("3001", Scalar("SELECT [Code] FROM [Employee]"))
        F.Close()
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub Routes(ByVal Lang As Byte)
        Dim F = Start("p3_a7_" & Lang, Lang)
        F.MenuA7.PerformClick()
        ' Routes store their name in Customer, which is also the list's search box.
        List_And_Card(Last(), "Customer", Sub(C, N) CType(M(C, "Customer"), Control).Text = N, "[Emp_A]")
        F.Close()
    End Sub

    ''' <summary>A new route card opened from a route does not keep its shift.</summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub Routes_NewCardStartsWithoutTheShown(ByVal Lang As Byte)
        Dim F = Start("p3_a7_new_" & Lang, Lang)
        ' The seeded route has a shift, and the card opens on it through T_NumRec.
        Data_Insert("Emp_A", "[CCode], [Customer], [Shift]", "'1', 'North', 'Morning'")
        T_NumRec = CInt(Scalar("SELECT [Number] FROM [Emp_A]")) : New_Edit(24) = True
        Dim C As Form = If(Lang = 0, New FrmANA7, New FrmANE7)
        C.Show()
        ' This answer is given before CmdNew, whose prompt it meets.
        Answer("No")
        Click(C, "CmdNew")
        CType(M(C, "Customer"), Control).Text = "South" : Click(C, "CmdSave") : C.Close()
        ' The new route must be saved with an empty shift, not the shift of the route shown before
        ' it.
        Assert.Equal("", Scalar("SELECT [Shift] FROM [Emp_A] WHERE [Customer] = 'South'"))
        F.Close()
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub Groups_RenameMovesTheItems_AndAGroupInUseStays(ByVal Lang As Byte)
        Dim F = Start("p3_a4_" & Lang, Lang)
        ' The item Cola sits in group "Drink", and renaming that group later must carry the item
        ' with it.
        Data_Insert("Stock_A", "[Code], [NameA], [SGroup]", "'1001', 'Cola', 'Drink'")
        ' Act is typed on the base list form. Action is contravariant, so the same lambda serves
        ' both language forms that Modal expects.
        Dim Act = Sub(L As FrmListBase)
                      L.P05.PerformClick()
                      Dim C As FrmANE4 = Last()
                      C.SCode.Text = "01" : C.SName.Text = "Drink" : C.CmdSave.PerformClick()
                      C.CmdNew.PerformClick()
                      ' The second group reuses the name "Drink", so the save is refused and the
                      ' table still holds one group. Renaming it to "Food" then saves it as the
                      ' second group.
                      C.SCode.Text = "02" : C.SName.Text = "Drink" : C.CmdSave.PerformClick()   ' a name already used
                      Assert.Equal(1L, Count("[Stock_W]"))
                      C.SName.Text = "Food" : C.CmdSave.PerformClick() : C.Close()
                      L.P07.PerformClick()
                      L.DG.CurrentCell = L.DG(1, 0) : L.P04.PerformClick()
                      C = Last()
                      ' Renaming the first group to "Food" is refused because the second group
                      ' already has that name. Exactly one row named Food is left.
                      C.SName.Text = "Food" : C.CmdSave.PerformClick()                          ' another group's name
                      Assert.Equal(1L, Count("[Stock_W] WHERE [Name] = 'Food'"))
                      C.SName.Text = "Drinks" : C.CmdSave.PerformClick() : C.Close()
                      ' The list filters as the text changes, without P07. "Drink" matches only
                      ' "Drinks", since "Food" does not contain it.
                      L.SName.Text = "Drink"
                      Assert.Equal(1, L.DG.RowCount)
                      ' The group being deleted holds Cola, so it must stay; the assert after
                      ' Modal expects both groups to remain.
                      L.P03.PerformClick()
                      L.SName.Text = ""
                      Assert.Equal(2, L.DG.RowCount)
                  End Sub
        If Lang = 0 Then Modal(Of FrmAAA4)(F.MenuA4, Act) Else Modal(Of FrmAAE4)(F.MenuA4, Act)
        ' The rename moved Cola to "Drinks", and the in-use group was not deleted.
        Assert.Equal("Drinks", Scalar("SELECT [SGroup] FROM [Stock_A]"))
        Assert.Equal(2L, Count("[Stock_W]"))
        F.Close()
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub Stores_RenameMovesTheStock(ByVal Lang As Byte)
        Dim F = Start("p3_a5_" & Lang, Lang)
        Dim Act = Sub(L As FrmListBase)
                      L.P05.PerformClick()
                      Dim C As FrmCardBase = Last()
                      C.CmdSave.PerformClick()                                  ' no name
                      ' The card refuses a save with no name, and then a save with a name but no
                      ' code.
                      C.Boxes(0).Text = "Main" : C.CmdSave.PerformClick()                         ' no code
                      ' Store Main is given five units in Stock_B, directly in the database, while
                      ' the card is still open.
                      Data_Insert("Stock_B", "[Number], [Code], [Stock], [NumNow1]", "1, '1001', 'Main', 5")
                      C.CmdNew.PerformClick()
                      ' Naming a second store "Main" is refused because that name is used; it is
                      ' then saved as "Shop".
                      C.Boxes(0).Text = "Main" : C.CmdSave.PerformClick()   ' a name already used
                      C.Boxes(0).Text = "Shop" : C.CmdSave.PerformClick() : C.Close()
                      L.P07.PerformClick()
                      L.DG.CurrentCell = L.DG(1, 0) : L.P04.PerformClick()
                      C = Last()
                      ' The first row is renamed. The asserts after Modal show that both the store
                      ' list and the Stock_B lines now read "Main Store".
                      C.Boxes(0).Text = "Main Store" : C.CmdSave.PerformClick() : C.Close()
                      L.P07.PerformClick()
                      ' Both stores are selected for deletion, but one row stays: the store that
                      ' still holds stock.
                      L.DG.ClearSelection() : L.DG.Rows(0).Selected = True : L.DG.Rows(1).Selected = True
                      L.P03.PerformClick()
                      Assert.Equal(1, L.DG.RowCount)
                  End Sub
        If Lang = 0 Then Modal(Of FrmAAA5)(F.MenuA5, Act) Else Modal(Of FrmAAE5)(F.MenuA5, Act)
        Assert.Equal("Main Store", Scalar("SELECT [Name] FROM [Stock_V]"))
        Assert.Equal("Main Store", Scalar("SELECT [Stock] FROM [Stock_B]"))
        F.Close()
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub Items_CardWithUnitsPricesBarcodes(ByVal Lang As Byte)
        Dim F = Start("p3_a6_" & Lang, Lang)
        Data_Insert("Stock_W", "[Code], [Name]", "'01', 'Drinks'")
        F.MenuA6.PerformClick()
        Dim L As FrmListBase = Last()
        L.P05.PerformClick()
        Dim C As Form = Last()
        ' An empty item card must save nothing.
        Click(C, "CmdSave")
        Assert.Equal(0L, Count("[Stock_A]"))
        ' Each entry is code, name and barcode, split at spaces. Both items are given barcode 111,
        ' so the second save must be refused.
        For Each I In {"1001 Cola 111", "1002 Juice 111"}
            Dim P() As String = I.Split(" "c)
            If P(0) = "1002" Then Click(C, "CmdNew")
            ' Each pair is a control name and its value, split at the space. None of these values
            ' contains a space.
            For Each V In {"SCode " & P(0), "NameA " & P(1), "SGroup Drinks", "SMoney Dinar", "Type1 Box", "Type2 Can", "Serial1 " & P(2), "Sale01 5"}
                CType(M(C, V.Split(" "c)(0)), Control).Text = V.Split(" "c)(1)
            Next
            Click(C, "CmdSave")
        Next
        Assert.Equal(1L, Count("[Stock_A]"))                                           ' a barcode already used
        ' With barcode 222 the second item is saved. Its units and first sale price are then read
        ' back joined: "Box|Can|5".
        CType(M(C, "Serial1"), Control).Text = "222" : Click(C, "CmdSave") : C.Close()
        Assert.Equal("Box|Can|5", Scalar("SELECT CONCAT([Type1], '|', [Type2], '|', [Sale01]) FROM [Stock_A] WHERE [Code] = '1002'"))
        ' Item 1002 gets two store lines, A holding 0 and B holding 5, and one Stock_D line in
        ' unit "Box".
        Data_Insert("Stock_B", "[Code], [Stock], [NumNow1]", "'1002', 'A', 0")          ' a store with nothing in it
        Data_Insert("Stock_B", "[Code], [Stock], [NumNow1]", "'1002', 'B', 5")
        Data_Insert("Stock_D", "[CodeB], [Type]", "'1002', 'Box'")
        L.SName.Text = "Juice"
        Assert.Equal(1, L.DG.RowCount)
        L.P04.PerformClick()
        C = Last()
        ' The card's store grid must show only store B: column 0 holds its store and column 7 its
        ' quantity of 5. The empty store A is not listed.
        Assert.Equal("B|5", CType(M(C, "DG1"), DataGridView)(0, 0).Value & "|" & CType(M(C, "DG1"), DataGridView)(7, 0).Value)
        ' The two unit names are swapped. The Stock_D line that said "Box" must then read "Can",
        ' the new name of the first unit.
        CType(M(C, "Type1"), Control).Text = "Can" : CType(M(C, "Type2"), Control).Text = "Box"   ' the units swap names
        CType(M(C, "Sale01"), Control).Text = "7" : Click(C, "CmdSave") : C.Close()
        Assert.Equal(7.0, CDbl(Scalar("SELECT [Sale01] FROM [Stock_A] WHERE [Code] = '1002'")))
        Assert.Equal("Can", Scalar("SELECT [Type] FROM [Stock_D] WHERE [CodeB] = '1002'"))
        L.SName.Text = ""
        ' A movement line is given to Cola, so deleting every item must leave Cola in the table
        ' and remove only Juice.
        Data_Insert("Stock_G", "[Number], [Code], [Qty]", "1, '1001', 2")           ' Cola has a movement
        L.DG.SelectAll() : L.P03.PerformClick()
        Assert.Equal("1001", Scalar("SELECT [Code] FROM [Stock_A]"))
        L.Close()
        F.Close()
    End Sub

    ''' <summary>
    ''' A product card whose name, note, component code and supplier name hold an apostrophe is
    ''' saved with each of them, and a first unit renamed with one reaches the store lines.
    ''' </summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub Items_Card_Apostrophe_IsSaved(ByVal Lang As Byte)
        Dim F = Start("p3_a6_quote_" & Lang, Lang)
        Data_Insert("Stock_W", "[Code], [Name]", "'01', 'Drinks'")
        ' This item's code contains an apostrophe, so it is passed as parameter @P0 rather than
        ' written into the SQL text. It becomes the component the card refers to.
        Data_Insert("Stock_A", "[Code], [NameA], [SGroup], [Type1]", "@P0, 'Orange', 'Drinks', 'Box'", "O'1")
        F.MenuA6.PerformClick()
        Dim L As Form = Last()
        Click(L, "P05")
        Dim C As Form = Last()
        ' The pairs are split at "|" because some values contain spaces, such as "Bob's Cola".
        For Each V In {"SCode|1001", "NameA|Bob's Cola", "Note|it's cold", "SGroup|Drinks", "SMoney|Dinar", "Type1|Box", "Type2|Can"}
            CType(M(C, V.Split("|"c)(0)), Control).Text = V.Split("|"c)(1)
        Next
        Dim G2 As DataGridView = M(C, "DG2"), G4 As DataGridView = M(C, "DG4")
        ' The first component line gets code O'1 in column 0 and quantity 2 in column 5. The first
        ' supplier line gets code S1 in column 0 and the name Ali's in column 1.
        G2(0, 0).Value = "O'1" : G2(5, 0).Value = "2"                                 ' a component
        G4(0, 0).Value = "S1" : G4(1, 0).Value = "Ali's"                              ' a supplier
        Click(C, "CmdSave")
        Assert.Equal("Bob's Cola|it's cold", Scalar("SELECT CONCAT([NameA], '|', [Note]) FROM [Stock_A] WHERE [Code] = '1001'"))
        ' The component and the supplier are both saved in Stock_C. The component line has a
        ' non-zero NumCode, and the supplier line has its code in Mensure.
        Assert.Equal("O'1", Scalar("SELECT [Code] FROM [Stock_C] WHERE [NumCode] <> 0"))
        Assert.Equal("Ali's", Scalar("SELECT [Name] FROM [Stock_C] WHERE [Mensure] = 'S1'"))
        Data_Insert("Stock_D", "[CodeB], [Type]", "'1001', 'Box'")
        ' The first unit is renamed to a name with an apostrophe, and the item's Stock_D line must
        ' follow it.
        CType(M(C, "Type1"), Control).Text = "Bo'x" : Click(C, "CmdSave") : C.Close()
        Assert.Equal("Bo'x", Scalar("SELECT [Type] FROM [Stock_D] WHERE [CodeB] = '1001'"))
        L.Close()
        F.Close()
    End Sub

    ''' <summary>A product card whose unit lines cannot be written says so and is not marked saved.</summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub Items_Card_FailedSave_IsShown(ByVal Lang As Byte)
        Dim F = Start("p3_a6_failed_" & Lang, Lang)
        Data_Insert("Stock_W", "[Code], [Name]", "'01', 'Drinks'")
        F.MenuA6.PerformClick()
        Dim L As Form = Last()
        Click(L, "P05")
        Dim C As Form = Last()
        For Each V In {"SCode|1001", "NameA|Cola", "SGroup|Drinks", "SMoney|Dinar", "Type1|Box", "Type2|Can"}
            CType(M(C, V.Split("|"c)(0)), Control).Text = V.Split("|"c)(1)
        Next
        ' Stock_C, where the card writes its unit lines, is unavailable during the save. The text
        ' WithoutTable returns must not be empty.
        Assert.NotEqual("", WithoutTable("Stock_C", Sub() Click(C, "CmdSave")))
        C.Close() : L.Close()
        F.Close()
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub ItemSearch_TakesARowOrTheMarkedOnes(ByVal Lang As Byte)
        Dim F = Start("p3_al6_" & Lang, Lang)
        ' Item 1001 starts marked with 'X', and the open must clear that mark.
        Data_Insert("Stock_A", "[Code], [NameA], [SGroup], [SSelect]", "'1001', 'Cola', 'Drinks', 'X'")
        Data_Insert("Stock_A", "[Code], [NameA], [SGroup], [SSelect]", "'2001', 'Bread', 'Food', ''")
        ' The search form is opened directly, with the globals it filters on: no code, no name,
        ' group Food. This leaves only Bread.
        tCode = "" : tName = "" : tGroup = "Food"
        Dim S As FrmListBase = IIf(Lang = 0, New FrmALA6, New FrmALE6)
        S.Show()
        Assert.Equal(1, S.DG.RowCount)
        Assert.Equal("2001", S.DG(1, 0).Value)
        Assert.Equal(0L, Count("[Stock_A] WHERE [SSelect] = 'X'"))                   ' an earlier mark is cleared
        ' The private click handler of the base list is called through reflection, with no sender.
        ' It marks the current row, 2001.
        GetType(FrmListBase).GetMethod("DG_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(S, {Nothing, EventArgs.Empty})
        Assert.Equal("2001", Scalar("SELECT [Code] FROM [Stock_A] WHERE [SSelect] = 'X'"))
        ' P03 closes the search with the answer Yes, the result that tells the caller to take the
        ' marked items.
        S.P03.PerformClick()
        Assert.Equal(DialogResult.Yes, S.DialogResult)
        F.Close()
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub Currencies_AndOneInUseStays(ByVal Lang As Byte)
        Dim F = Start("p3_c4_" & Lang, Lang)
        ' This supplier uses Dinar, so Dinar is in use when every currency is deleted at the end.
        Data_Insert("ACC_A", "[Code], [Name], [Mos], [Money]", "'2001', 'Supplier', 2, 'Dinar'")
        Dim Act = Sub(L As FrmListBase)
                      L.P05.PerformClick()
                      Dim C As FrmCardBase = Last()
                      ' The symbol "JD" already belongs to Dinar, so this save is refused. With
                      ' "$", a rate of 0.71, a fraction name and 100 fractions, it saves.
                      C.Boxes(0).Text = "Dollar" : C.Boxes(1).Text = "JD" : C.CmdSave.PerformClick()   ' a symbol already used
                      C.Boxes(1).Text = "$" : C.Boxes(2).Text = "0.71" : C.Boxes(3).Text = "Cent" : C.Boxes(4).Text = "100"
                      C.CmdSave.PerformClick() : C.Close()
                      ' The list is filtered on the symbol, so P04 opens Dollar's card, and the
                      ' name box checks it.
                      L.SCode.Text = "$"
                      L.P04.PerformClick()
                      C = Last()
                      Assert.Equal("Dollar", C.Boxes(0).Text)
                      C.Boxes(2).Text = "0.7" : C.CmdSave.PerformClick() : C.Close()
                      L.SCode.Text = ""
                      ' The edited rate is compared to 0.7 with 4 decimal places.
                      Assert.Equal(0.7, CDbl(Scalar("SELECT [SolM] FROM [ACC_Y] WHERE [RMoney] = '$'")), 4)
                      ' All currencies are selected for deletion. Only Dollar goes, and Dinar
                      ' stays in use.
                      L.DG.SelectAll() : L.P03.PerformClick()
                  End Sub
        If Lang = 0 Then Modal(Of FrmCAA4)(F.MenuC4, Act) Else Modal(Of FrmCAE4)(F.MenuC4, Act)
        Assert.Equal("Dinar", Scalar("SELECT [Money] FROM [ACC_Y]"))
        Assert.Equal(1L, Count("[ACC_Y]"))
        F.Close()
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub PrivateShortcuts(ByVal Lang As Byte)
        Dim F = Start("p3_c5_" & Lang, Lang)
        Dim Act = Sub(L As FrmListBase)
                      L.P05.PerformClick()
                      Dim C As FrmCardBase = Last()
                      ' CmdNew comes before each save. The repeated text must be refused, which
                      ' leaves two rows.
                      For Each N In {"Thanks for your visit", "Thanks for your visit", "Closed on Friday"}
                          C.CmdNew.PerformClick() : C.Boxes(0).Text = N : C.CmdSave.PerformClick()
                      Next
                      C.Close()
                      L.P07.PerformClick()
                      Assert.Equal(2, L.DG.RowCount)
                      ' The filter leaves only "Closed on Friday", so selecting all deletes just
                      ' that row, and "Thanks for your visit" remains.
                      L.SName.Text = "Friday"
                      L.DG.SelectAll() : L.P03.PerformClick()
                  End Sub
        If Lang = 0 Then Modal(Of FrmCAA5)(F.MenuC5, Act) Else Modal(Of FrmCAE5)(F.MenuC5, Act)
        Assert.Equal("Thanks for your visit", Scalar("SELECT [Note] FROM [ACC_X]"))
        F.Close()
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub Constants_SavedForTheUser(ByVal Lang As Byte)
        Dim F = Start("p3_c1_" & Lang, Lang)
        Dim Act = Sub(C As Form)
                      Dim Title As TextBox = M(C, "Title1")
                      Title.Text = "My Shop" : CType(M(C, "Check10"), CheckBox).Checked = True
                      Dim Key As New KeyPressEventArgs("'"c)
                      ' The private key handler is called through reflection with an apostrophe,
                      ' as the key press would.
                      C.GetType().GetMethod("Title1_KeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(C, {Title, Key})
                      Assert.True(Key.Handled)                                 ' a quote is not typed
                      Click(C, "CmdSave")
                  End Sub
        If Lang = 0 Then Modal(Of FrmCNA1)(F.MenuC1, Act) Else Modal(Of FrmCNE1)(F.MenuC1, Act)
        Assert.Equal("My Shop", Scalar("SELECT [Title1] FROM [Constants] WHERE [Number] = 1"))
        Assert.True(CBool(Scalar("SELECT [Check10] FROM [Constants] WHERE [Number] = 1")))
        F.Close()
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub Users_AddedWithRights_AndTheSignedInOneStays(ByVal Lang As Byte)
        Dim F = Start("p3_c2_" & Lang, Lang)
        Dim Act = Sub(C As Form)
                      ' The signed-in user's own employee right 17 (special customers) off hides those rows.
                      CType(C.GetType().GetField("ChkEmpList", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(C), Boolean())(17) = False
                      Click(C, "CmdSave")
                      ' After the save, the signed-in user's SSP(14) must not be empty; it is
                      ' checked again after the logins below.
                      Assert.NotEqual("", SSP(14))
                      ' Deleting the signed-in user must leave the table with its one row.
                      Click(C, "CmdDel")
                      Assert.Equal(1L, Count("[Users]"))
                      Click(C, "CmdNew")
                      CType(M(C, "UserName"), Control).Text = "Sara" : CType(M(C, "NewPass"), Control).Text = "123"
                      Click(C, "CmdSave")
                      ' A user card that fails to load says so.
                      Assert.NotEqual("", WithoutTable("Emp_Users", Sub() CType(M(C, "Users_List"), ListBox).SelectedIndex = 1))
                  End Sub
        If Lang = 0 Then Modal(Of FrmCNA2)(F.MenuC2, Act) Else Modal(Of FrmCNE2)(F.MenuC2, Act)
        Assert.Equal(1L, Count("[Users] WHERE [UserName] = 'Sara' AND [PassWord] = '123'"))
        Assert.Equal(2L, Count("[Emp_Users]"))
        ' Each of the two Emp_Users rows must have U99 on, for both the signed-in user and Sara.
        Assert.Equal(0L, Count("[Emp_Users] WHERE [U99] = " & Change_To_String(False)))  ' a new user gets every right
        ' Both the new user and the signed-in Admin, with an empty password, must still be able to
        ' log in.
        Assert.True(Users_Login("Sara", "123"))
        Assert.True(Users_Login("Admin", ""))
        Assert.NotEqual("", SSP(14))
        F.Close()
    End Sub

    <Fact>
    Public Sub EnglishConstants_PickTheDatabaseOfTheServerFromItsList()
        Dim F = Start("p3_cne1", 1)
        Dim C As New FrmCNE1
        C.Show()
        ' These answers are queued before the private edit handler is called directly, since that
        ' call runs to its end at once.
        Answer("p3_cne1", "OK")
        C.GetType().GetMethod("CmdEdit_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(C, {Nothing, EventArgs.Empty})
        ' The handler fills the database box in upper case, "P3_CNE1", from the lower-case name of
        ' the database Start made.
        Assert.Equal("P3_CNE1", C.SDataBase.Text)
        C.Close()
        F.Close()
    End Sub

    ''' <summary>The routes list shows the city and the area typed on the route card under their own captions.</summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub Routes_ListShowsCityAndArea(ByVal Lang As Byte)
        Dim F = Start("i16_p3_a7_" & Lang, Lang)
        F.MenuA7.PerformClick()
        Dim L As Form = Last()
        Click(L, "P05")
        Dim C As Form = Last()
        ' City goes into the card's UserName box and area into its Note box, beside the route name
        ' in Customer.
        CType(M(C, "Customer"), Control).Text = "North" : CType(M(C, "UserName"), Control).Text = "Amman" : CType(M(C, "Note"), Control).Text = "Abdali"
        Click(C, "CmdSave") : C.Close()
        Click(L, "P07")
        Dim DG As DataGridView = M(L, "DG")
        ' A cell is found by its header caption rather than its position, so the columns may be in
        ' any order. First throws if no column has that caption.
        Dim Cell = Function(Caption As String) DG(DG.Columns.Cast(Of DataGridViewColumn).First(Function(X) X.HeaderText = Caption).Index, 0).Value
        Assert.Equal("Amman", Cell(If(Lang = 0, "المدينة", "City")))
        Assert.Equal("Abdali", Cell(If(Lang = 0, "المنطقة", "Area")))
        L.Close()
        F.Close()
    End Sub

End Class
