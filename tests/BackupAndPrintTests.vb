''' <summary>Backup and restore, copies, import and export of the database; printing, export and mail of reports.</summary>
Public Class BackupAndPrintTests
    Implements IDisposable

    ' Drops answers that other tests left for TestDb's watcher.
    Public Sub New()
        ' xUnit builds a new instance of the class for each test, so this runs before every test
        ' and none starts with another test's leftover answers.
        Answer()
    End Sub

    ' The forms the menus showed are disposed, and the dialogs the program leaves are finalized,
    ' while the display is there: Mono's finalizers fail once it is gone, at the end of the run.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The answer timer is stopped first so a late tick can't click a button on a form that is
        ' being disposed below.
        If Replies IsNot Nothing Then Replies.Stop()
        ' The default instances live in private fields of the My.Forms object. Reading them by
        ' reflection reaches only the forms that were created; going through the FrmX properties
        ' instead would create a new form for each one never used.
        Dim Forms As Object = SALES.My.MyProject.Forms
        For Each Field As FieldInfo In Forms.GetType.GetFields(BindingFlags.NonPublic Or BindingFlags.Instance)
            ' TryCast gives Nothing for fields that hold no form, or whose form was never made, so
            ' those are skipped.
            Dim F As Form = TryCast(Field.GetValue(Forms), Form)
            If F IsNot Nothing Then F.Dispose()
        Next
        ' The open forms are copied to a list first, because disposing a form removes it from
        ' Application.OpenForms while the loop walks it.
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToList : F.Dispose() : Next
        ' The collection queues the finalizers of forms nothing refers to any more, and
        ' WaitForPendingFinalizers blocks until they have run, so they run now rather than at the
        ' end of the run.
        GC.Collect() : GC.WaitForPendingFinalizers()
    End Sub

    ' The menus' own code works on FrmMain's default instance (its dialogs, bar and status text).
    Private Shared Function Main() As FrmMain
        ' Reading My.Forms.FrmMain creates the default instance on first use and returns the same
        ' one after. Dispose disposes it, so the next test gets a fresh FrmMain.
        Dim F As FrmMain = SALES.My.MyProject.Forms.FrmMain
        ' The form is shown only once, and a later call finds it visible. Its menu code then runs
        ' on a live form, with the dialogs it owns on screen.
        If Not F.Visible Then F.Show()
        Return F
    End Function

    ' A new MariaDB database opened through File > Open as a user does: its name, create it, Admin.
    Private Shared Function Open(ByVal Name As String) As FrmMain
        GetConnection()
        ' Any database of that name left by an earlier run is dropped, so File > Open goes down
        ' the path that creates it. The name sits between backticks as given, so it must be a
        ' plain name.
        Using Con As New MySqlConnection(SrvrConnectionString), Com As New MySqlCommand("DROP DATABASE IF EXISTS `" & Name & "`", Con)
            Con.Open() : Com.ExecuteNonQuery()
        End Using
        ' The answers are queued before the click, because the click blocks until its boxes close.
        ' "=" & Name types the name into the first box and presses the first button. The next "="
        ' has empty text after the mark, so it clears the next box's first field before pressing
        ' its first button.
        Reply("=" & Name, "=")
        ' PerformClick only returns when the modal boxes it opens are closed. The timer answers
        ' them from inside their message loop.
        Main().MenuF2.PerformClick()
        ' DataName is checked so that a failed create or login stops the test here, not in a later
        ' query.
        Assert.Equal(Name, DataName)
        Return Main()
    End Function

    ''' <summary>
    ''' Answers the next modal forms in order, the topmost first (message boxes are left to TestDb's
    ''' watcher, which presses their first button: Yes or OK): a file dialog takes the answer as its
    ''' file name and is accepted; "=text" types text into the box's first text box and presses its
    ''' first button; "" closes it; another answer waits for a box with a button of that text and
    ''' presses it.
    ''' </summary>
    Private Shared Replies As Timer

    Private Shared Sub Reply(ParamArray Answers() As String)
        ' The queue takes its own copy of the answers. They are used in order, one for each form
        ' that is acted on.
        Dim Q As New Queue(Of String)(Answers)
        ' A new call replaces any answers still pending. The old timer stops, and its queue is
        ' dropped with its handler.
        If Replies IsNot Nothing Then Replies.Stop()
        ' A Forms timer ticks on the UI thread, including inside a ShowDialog message loop. That
        ' is how answers reach a box opened by a click that is still blocked.
        Dim T As New Timer With {.Interval = 150}
        Replies = T
        AddHandler T.Tick, Sub()
                               ' OpenForms keeps the order in which forms opened, so the last
                               ' visible modal one is the topmost of any nested dialogs.
                               Dim F As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(X) X.Modal AndAlso X.Visible)
                               ' The timer stops on the first tick that finds the queue empty. It
                               ' still runs one tick after the last answer is used.
                               If Q.Count = 0 Then T.Stop()
                               ' With no modal form yet, or only a message box on top, the tick
                               ' does nothing and keeps the answer for the next one.
                               If F Is Nothing OrElse Q.Count = 0 OrElse F.GetType.Name.Contains("MessageBox") Then Return
                               ' Peek, not Dequeue: an answer is taken only once it is acted on. A
                               ' form that doesn't match yet is simply tried again 150 ms later.
                               Dim A As String = Q.Peek(), Buttons As New List(Of Button), Boxes As New List(Of Control), Chosen As Button
                               Collect(F, Buttons, Boxes)
                               ' A form of type DialogForm is handled as a file dialog. Whatever
                               ' the answer is, it goes into the editable combo box as the file
                               ' name, and then Save or Open is pressed.
                               If F.GetType.Name = "DialogForm" Then
                                   Boxes.Find(Function(B) TypeOf B Is ComboBox AndAlso CType(B, ComboBox).DropDownStyle = ComboBoxStyle.DropDown).Text = A
                                   Chosen = Buttons.Find(Function(B) B.Text = "Save" Or B.Text = "Open")
                               ElseIf A.StartsWith("=") Then
                                   ' Boxes(0) is the first visible text or combo box in Collect's
                                   ' depth-first order. A form with no box only gets its first
                                   ' button pressed.
                                   If Boxes.Count > 0 Then Boxes(0).Text = A.Substring(1)
                                   Chosen = Buttons(0)
                               ElseIf A = "" Then
                                   ' The close is posted with BeginInvoke, so it runs after this
                                   ' tick handler returns rather than inside it.
                                   Q.Dequeue() : F.BeginInvoke(New MethodInvoker(AddressOf F.Close)) : Return
                               Else
                                   ' The & of a mnemonic is removed, so the answer "Yes" matches a
                                   ' button captioned "&Yes".
                                   Chosen = Buttons.Find(Function(B) B.Text.Replace("&", "") = A)
                                   ' If no button has that text yet, the answer stays queued. It
                                   ' waits for a later box that has one, for example behind a
                                   ' progress form.
                                   If Chosen Is Nothing Then Return
                               End If
                               Q.Dequeue()
                               ' The click is posted rather than run here. If it opens another
                               ' modal box, the tick handler isn't caught inside that box's loop,
                               ' and the timer goes on to answer it.
                               F.BeginInvoke(New MethodInvoker(AddressOf Chosen.PerformClick))
                           End Sub
        T.Start()
    End Sub

    Private Shared Sub Collect(ByVal Parent As Control, ByVal Buttons As List(Of Button), ByVal Boxes As List(Of Control))
        ' Each control is added before its children are searched, so the lists follow the form's
        ' control tree depth-first, in each Controls collection's order.
        For Each C As Control In Parent.Controls
            ' Visible is false for controls hidden themselves or under a hidden parent, so buttons
            ' on hidden panels or tabs are never chosen.
            If TypeOf C Is Button AndAlso C.Visible Then Buttons.Add(C)
            If (TypeOf C Is TextBox OrElse TypeOf C Is ComboBox) AndAlso C.Visible Then Boxes.Add(C)
            Collect(C, Buttons, Boxes)
        Next
    End Sub

    ' Points the import or export settings (DataBase.Mdb) of Lang row 2 at database Name on the server.
    Private Shared Sub Point(ByVal Table As String, ByVal Name As String)
        ' Jet 4.0 opens DataBase.Mdb beside the program. The table name is joined into the text,
        ' while the value goes in as the positional ? parameter, which OleDb binds by order, not
        ' by name. Only the row with Lang 2 changes. Name may be a server database or a file path,
        ' as the Access export test passes.
        Using Con As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\DataBase.Mdb"), C As New OleDbCommand("UPDATE [" & Table & "] SET [ServerName] = ? WHERE [Lang] = 2", Con)
            Con.Open() : C.Parameters.AddWithValue("@N", Name) : C.ExecuteNonQuery()
        End Using
    End Sub

    ' A customer card as the program adds one: every column set, then its code and name.
    Private Shared Sub Customer(ByVal Code As String, ByVal Name As String)
        ' Add_Rec_Empty is evaluated first, as an argument, and its Number fills @P2. @P0 and @P1
        ' take the code and name in order.
        Data_Execute("UPDATE [ACC_A] SET [Code] = @P0, [Name] = @P1, [Mos] = 1 WHERE [Number] = @P2", Code, Name, Add_Rec_Empty(10, "ACC_A"))
    End Sub

    Private Shared Function Temp(ByVal Name As String) As String
        Dim File As String = IO.Path.Combine(IO.Path.GetTempPath(), Name)
        ' File.Delete does nothing when the file is absent, so every test starts with no file at
        ' that path, whatever a past run left.
        IO.File.Delete(File)
        Return File
    End Function

    <Fact>
    Public Sub BackUpAndRestore_MariaDB()
        ' MenuF5's box is answered with its backup button, then its close button, by their Arabic
        ' captions. The second run below does the same with restore.
        Dim F As FrmMain = Open("p2_bak")
        Customer("C1", "First")
        Reply("نسخ احتياطي", "إغلاق")
        F.MenuF5.PerformClick()
        ' All customers are deleted, so the only way "First" can come back is through the restore.
        Data_Execute("DELETE FROM [ACC_A]")
        Reply("استعادة", "إغلاق")
        F.MenuF5.PerformClick()
        Assert.Equal("First", Scalar("SELECT [Name] FROM [ACC_A]"))
    End Sub

    <Fact>
    Public Sub BackUpAndRestore_AccessFile_InEnglish()
        Dim File As String = Temp("p2_bak.MDB"), Copy As String = Temp("p2_bak.BAK")
        ' xLang and DatabaseType are shared for the whole run, so Finally puts back MySQL and the
        ' Arabic setting (0) for the other tests.
        xLang = 1 : DatabaseType = DBType.Access
        Try
            Create_Database(File)
            Assert.True(Users_Login("Admin", ""))
            Customer("C1", "First")
            Dim D As New FrmImp1
            D.Show()
            ' The restore button's caption proves the form took the English text from xLang = 1.
            Assert.Equal("Restore", D.Restore_Button.Text)
            ' The path is typed straight into the form's box, so no file dialog opens and no
            ' answers are queued.
            D.File_Box.Text = Copy
            D.BackUp_Button.PerformClick()
            Data_Execute("DELETE FROM [ACC_A]")
            D.Restore_Button.PerformClick()
            Assert.Equal("First", Scalar("SELECT [Name] FROM [ACC_A]"))
            ' A backup that is no database fails to restore and leaves the live file as it was.
            IO.File.WriteAllText(Copy, "not a database")
            D.Restore_Button.PerformClick()
            Assert.Equal("First", Scalar("SELECT [Name] FROM [ACC_A]"))
            D.Close()
        Finally
            ' Closing the Access connection releases the temp MDB, so the next run's Temp can
            ' delete it.
            AccessConnection.Close() : DatabaseType = DBType.MySQL : xLang = 0
        End Try
    End Sub

    <Fact>
    Public Sub BackUp_WritesOverNoFile()
        NewDatabase("p2_bak2")
        Dim File As String = Temp("p2_keep.BAK")
        ' A file already at the target must make Database_BackUp return False and keep its
        ' content: it still reads "old" afterwards.
        IO.File.WriteAllText(File, "old")
        Assert.False(Database_BackUp(File))
        Assert.Equal("old", IO.File.ReadAllText(File))
    End Sub

    <Fact>
    Public Sub CopyToAccess_ThenOpenTheCopy()
        Dim F As FrmMain = Open("p2_copy")
        ' An apostrophe in the name checks that the copy quotes text values rather than breaking
        ' its SQL.
        Customer("C1", "O'Neil")
        Dim File As String = Temp("p2_copy.MDB")
        ' The only answer is the path, for the save dialog that MenuF6 opens.
        Reply(File)
        F.MenuF6.PerformClick()
        ' The copy is opened as Access, and PassGo is expected true after GeneralConnection.
        ' Finally restores MySQL even when an assert fails.
        DatabaseType = DBType.Access
        Try
            GeneralConnection(File, False)
            Assert.True(PassGo)
            Assert.True(Users_Login("Admin", ""))
            Assert.Equal("O'Neil", Scalar("SELECT [Name] FROM [ACC_A]"))
        Finally
            AccessConnection.Close() : DatabaseType = DBType.MySQL
        End Try
    End Sub

    ' A salesman paid 12.5 is copied too, also where the decimal mark is a comma.
    <Theory, InlineData("en-GB"), InlineData("de-DE")>
    Public Sub CopyToSQLite_ThenReadTheCopy(ByVal Culture As String)
        Dim F As FrmMain = Open("p2_lite")
        Customer("C1", "O'Neil")
        ' Salary 12.5 is written while the culture is unchanged. The culture switch below covers
        ' only the copy.
        Data_Execute("UPDATE [Employee] SET [NameA] = 'Ali', [Salary] = 12.5 WHERE [Number] = @P0", Add_Rec_Empty(21, "Employee"))
        Dim File As String = Temp("p2_lite.db"), Was As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Reply(File)
        ' The culture is changed only around the click and put back in Finally, so later tests on
        ' this thread keep their own. With de-DE, 12.5 prints as "12,5".
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(Culture)
        Try : F.MenuF8.PerformClick() : Finally : Threading.Thread.CurrentThread.CurrentCulture = Was : End Try
        ' The t-prefixed members read the copy through the SQLite connection set up on the next
        ' lines. Version=3 is the SQLite connection-string keyword.
        tDatabaseType = 3
        tSQLiteConnection.ConnectionString = "Data Source=" & File & ";Version=3;"
        tSQLiteConnection.Open()
        Try
            Dim T As New DataSet
            ' Only rows whose Tools equals tChange_To_String(False) are read, so the customer's
            ' row must arrive with Tools false.
            tRead_To_DataSet("SELECT * FROM [ACC_A] WHERE [Tools] = " & tChange_To_String(False), "ACC_A", T)
            Assert.Equal("O'Neil", T.Tables("ACC_A").Rows(0)("Name"))
            tRead_To_DataSet("SELECT * FROM [Employee]", "Employee", T)
            Assert.Equal("Ali", T.Tables("Employee").Rows(0)("NameA"))
        Finally
            tSQLiteConnection.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ImportItems_FromAnotherDatabase()
        NewDatabase("p2_src")
        ' These rows are written while p2_src is the open database. Point then aims the import at
        ' it, and Open switches to p2_imp, so the asserts read what the import brought over.
        Data_Execute("UPDATE [Stock_A] SET [Code] = 'I1', [NameA] = 'Tea' WHERE [Number] = @P0", Add_Rec_Empty(1, "Stock_A"))
        Data_Execute("UPDATE [Stock_V] SET [Code] = '1', [Name] = 'Main' WHERE [Number] = @P0", Add_Rec_Empty(17, "Stock_V"))
        Point("ConnectionImport", "p2_src")
        Dim F As FrmMain = Open("p2_imp")
        ' One OK for MenuF7's import box, by its Arabic caption.
        Reply("موافق")
        F.MenuF7.PerformClick()
        Assert.Equal("Tea", Scalar("SELECT [NameA] FROM [Stock_A] WHERE [Code] = 'I1'"))
        Assert.Equal("Main", Scalar("SELECT [Name] FROM [Stock_V]"))
    End Sub

    <Fact>
    Public Sub ExportCustomers_ToAnotherDatabase_InEnglish()
        NewDatabase("p2_dst")
        ' The destination gets a card of its own, with an empty code, before the export adds C9
        ' and C8.
        Customer("", "Head")
        Point("ConnectionExport", "p2_dst")
        Dim F As FrmMain = Open("p2_exp")
        Customer("C9", "Ann") : Customer("C8", "O'Neil")
        ' The note is a parameter, so its apostrophe reaches the source row as written. The assert
        ' on p2_dst checks that the export kept it.
        Data_Execute("UPDATE [ACC_A] SET [Note] = @P0 WHERE [Code] = 'C8'", "Ali's")
        xLang = 1
        Try
            Reply("Ok")
            F.MenuF9.PerformClick()
        Finally
            xLang = 0
        End Try
        ' After the export the program must still be on its MySQL database, and there C9 has Tools
        ' set, so the source card shows it was sent.
        Assert.Equal(DBType.MySQL, DatabaseType)
        Assert.Equal(True, CBool(Scalar("SELECT [Tools] FROM [ACC_A] WHERE [Code] = 'C9'")))
        NewDatabase("p2_dst2")
        ' The destination is reopened by name to read what arrived.
        GeneralConnection("p2_dst", False)
        Assert.Equal("Ann", Scalar("SELECT [Name] FROM [ACC_A] WHERE [Code] = 'C9'"))
        Assert.Equal("O'Neil", Scalar("SELECT [Name] FROM [ACC_A] WHERE [Code] = 'C8'"))
        Assert.Equal("Ali's", Scalar("SELECT [Note] FROM [ACC_A] WHERE [Code] = 'C8'"))
    End Sub

    <Fact>
    Public Sub ReportFromList_SavedAsPDF()
        Open("p2_rep")
        Customer("C1", "Ann")
        Dim L As New FrmAAA2
        L.Show()
        Dim File As String = Temp("p2_rep.pdf")
        ' The PDF-save button is pressed first, then the path answers the file dialog it opens.
        Reply("حفظ PDF", File)
        L.P10.PerformClick()
        ' The asserts only look for plain text in the written file, so it is read as text rather
        ' than parsed as PDF.
        Dim Text As String = IO.File.ReadAllText(File)
        Assert.Contains("Ann", Text)
        Assert.Contains("[Constants]", Text)
        L.Close()
    End Sub

    <Fact>
    Public Sub CustomerList_ASideWithNoBalance_TotalsZero()
        Open("p2_tot")
        Customer("C1", "Ann") : Customer("C2", "Bob")
        ' Only C1 has a balance, 100 on the debit side, so the list's debit total starts at 100.
        Data_Execute("UPDATE [ACC_A] SET [Rased] = 100, [SRased] = 'مدين' WHERE [Code] = 'C1'")
        Dim L As New FrmAAE2
        L.Show()
        Assert.Equal("Debits Balance : 100", L.Maden.Text)
        L.SName.Text = "Bob"
        ' With the name box set to Bob, P07 leaves a list whose cards have no balance, and the
        ' total must read 0 rather than keep 100.
        L.P07.PerformClick()
        Assert.Equal("Debits Balance : 0", L.Maden.Text)
        L.Close()
    End Sub

    <Fact>
    Public Sub ReportFromList_SentByMail_InEnglish()
        Open("p2_mail")
        Customer("C1", "Ann")
        Users_ACC_T_FromEmail = "shop" : Users_ACC_T_ToEmail = "boss@example.com" : Users_ACC_T_EmailType = "GMail"
        ' Port 0 lets the system pick a free port, which is read back from LocalEndpoint for
        ' SALES_SMTP.
        Dim Server As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Server.Start()
        Environment.SetEnvironmentVariable("SALES_SMTP", "127.0.0.1:" & CType(Server.LocalEndpoint, Net.IPEndPoint).Port)
        ' AcceptTcpClient blocks, so the session runs on the thread pool while the UI thread
        ' clicks through the mail dialog.
        Dim Mail As Task(Of String) = Task.Run(Function() Smtp_Session(Server))
        xLang = 1
        Try
            Dim L As New FrmAAE2
            L.Show()
            Reply("Send By E-mail", "Yes")
            L.P10.PerformClick()
            L.Close()
        Finally
            ' Finally clears SALES_SMTP and stops the listener even when the test fails, so no
            ' other test mails this port.
            xLang = 0 : Environment.SetEnvironmentVariable("SALES_SMTP", Nothing) : Server.Stop()
        End Try
        ' Wait(5000) is false if the session hasn't ended within five seconds, for instance when
        ' the client never connected.
        Assert.True(Mail.Wait(5000))
        Assert.Contains("RCPT TO:<boss@example.com>", Mail.Result)
        Assert.Contains("MAIL FROM:<shop@gmail.com>", Mail.Result)
        Assert.Contains("Report 102.PDF", Mail.Result)
    End Sub

    ' One SMTP conversation on this machine: answers each command and returns all it was sent.
    Private Shared Function Smtp_Session(ByVal Server As Net.Sockets.TcpListener) As String
        Using C As Net.Sockets.TcpClient = Server.AcceptTcpClient(), S As IO.Stream = C.GetStream(), R As New IO.StreamReader(S), W As New IO.StreamWriter(S)
            Dim Got As New Text.StringBuilder, Data As Boolean
            ' SMTP replies end in CRLF. AutoFlush sends each reply at once, and without it the
            ' client would wait for a greeting still held in the buffer.
            W.NewLine = vbCrLf : W.AutoFlush = True
            W.WriteLine("220 p2")
            Do
                Dim Line As String = R.ReadLine()
                ' ReadLine gives Nothing once the client closes the stream, which ends the session
                ' without a QUIT.
                If Line Is Nothing Then Exit Do
                Got.AppendLine(Line)
                If Data Then
                    ' Inside DATA every line is only recorded until the lone ".", which is why
                    ' headers and attachment names show up in the result.
                    If Line = "." Then Data = False : W.WriteLine("250 OK")
                ElseIf Line.StartsWith("DATA") Then
                    Data = True : W.WriteLine("354 go on")
                ElseIf Line.StartsWith("QUIT") Then
                    W.WriteLine("221 bye") : Exit Do
                Else
                    ' Every other command (EHLO, MAIL FROM, RCPT TO and the rest) gets a bare 250
                    ' OK.
                    W.WriteLine("250 OK")
                End If
            Loop
            Return Got.ToString
        End Using
    End Function

    <Fact>
    Public Sub Report_FromTheReportFile_KeepsOneSettingsRow()
        NewDatabase("p2_rfile")
        ' The report is run twice, each time answered with its preview button, so the settings
        ' table is written twice.
        For i As Integer = 1 To 2
            Reply("معاينة")
            Print_Crystal(New DataSet, 76, False)
        Next
        Dim Preview As FrmReport = Application.OpenForms.OfType(Of FrmReport).Last
        Assert.StartsWith("تقرير 76", Preview.Text)
        ' The preview's data set carries a Constants row whose Number is the logged-in user's.
        Assert.Equal(Users_Number, CInt(CType(Preview.CrystalReportViewer1.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument).DataSource.Tables("Constants").Rows(0)("Number")))
        ReportCon.Open()
        ' After two runs the report file's Constants table still holds one row, not one per run.
        Using C As New OleDbCommand("SELECT COUNT(*) FROM [Constants]", ReportCon) : Assert.Equal(1L, CLng(C.ExecuteScalar())) : End Using
        ReportCon.Close()
        ' The previews are left open by Print_Crystal, so they are closed here. The list is copied
        ' first because closing changes OpenForms.
        For Each F As FrmReport In Application.OpenForms.OfType(Of FrmReport).ToList : F.Close() : Next
    End Sub

    <Fact>
    Public Sub PrintGrid_RunsOverPagesWithEveryRow()
        Dim DG As New DataGridView With {.AllowUserToAddRows = False}
        DG.Columns.Add("Code", "Code") : DG.Columns.Add("Name", "Name")
        ' With 120 rows, Pages must give more than one page.
        For i As Integer = 1 To 120 : DG.Rows.Add(i, "Item " & i) : Next
        Header = "Items" : Footer = "120"
        Assert.True(ClassPrinterE.Pages(DG).Count > 1)
        ' Rows past the third are removed one at a time at index 3, leaving three rows that fit on
        ' one page.
        While DG.Rows.Count > 3 : DG.Rows.RemoveAt(3) : End While
        Assert.Equal(1, ClassPrinterE.Pages(DG).Count)
        Dim L As New FrmAAA2
        L.Show()
        ' "" closes whichever modal form P06 opens, so printing from the list is run once through.
        Reply("")
        L.P06.PerformClick()
        L.Close()
    End Sub

    <Fact>
    Public Sub GridToExcel_AndBackIntoAStatement()
        Open("p2_xls")
        Customer("C1", "Ann") : Customer("C2", "Bob")
        Dim L As New FrmAAA2
        L.Show()
        Dim File As String = Temp("p2_grid.xlsx")
        ' "=" & File types the path into the box P09 shows and presses its first button.
        Reply("=" & File)
        L.P09.PerformClick()
        L.Close()
        Dim FE As New FrmExcelE
        ' The import form gets the path the same way, then its Import button, which must end the
        ' dialog with Yes.
        Reply("=" & File, "Import")
        Assert.Equal(DialogResult.Yes, FE.ShowDialog())
        Assert.Equal(2, FE.DG.RowCount)
        ' All cells of both rows are flattened into one list, so the check holds whichever columns
        ' the names land in.
        Dim Names = Enumerable.Range(0, 2).Select(Function(R) FE.DG.Rows(R).Cells.Cast(Of DataGridViewCell).Select(Function(C) Convert.ToString(C.Value))).SelectMany(Function(X) X).ToList
        Assert.Contains("Ann", Names) : Assert.Contains("Bob", Names)
        FE.Dispose()
    End Sub

    <Fact>
    Public Sub GridColumns_WidthZeroHidesAColumn()
        Open("p2_cols")
        ' T_NumRec picks table number 2, the one whose [List] rows the assert reads.
        T_NumRec = 2
        Dim Fx As New FrmFixedA
        Fx.Show()
        ' The DataGridView indexer is (column, row), so this sets column 3 of row 1 to width 0.
        ' Column 1 of the same row gives the field name checked below.
        Fx.DG(3, 1).Value = 0
        Fx.OK_Button.PerformClick()
        Assert.True(PassGo)
        Assert.Equal(0, CInt(Scalar("SELECT [Field_Width] FROM [List] WHERE [Table_Number] = 2 AND [Field_Name] = '" & Fx.DG(1, 1).Value & "'")))
        Fx.Dispose()
    End Sub

    <Fact>
    Public Sub Exit_WithTheDailyBackup_WritesItBesideTheProgram()
        Dim F As FrmMain = Open("i13_exit")
        ' The daily backup is StartupPath\BackUp\<database>_<day month four-digit year>.BAK. It is
        ' deleted first so only this exit can make it exist.
        Dim File As String = Application.StartupPath & "\BackUp\i13_exit_" & Format(Now, "ddMMyyyy") & ".BAK"
        If IO.File.Exists(File) Then IO.File.Delete(File)
        ' Users_Check(2) is on only while the exit runs, and Finally turns it off for the other
        ' tests.
        Users_Check(2) = True
        Try
            F.MenuExit.PerformClick()
        Finally
            Users_Check(2) = False
        End Try
        Assert.True(IO.File.Exists(File))
    End Sub

    <Fact>
    Public Sub Exit_WithTheDailyBackup_OfAnAccessFile_NamesItByTheFile()
        ' For an Access database the name comes from the file, i23_exit, without its .DAT
        ' extension.
        Dim File As String = Application.StartupPath & "\BackUp\i23_exit_" & Format(Now, "ddMMyyyy") & ".BAK"
        If IO.File.Exists(File) Then IO.File.Delete(File)
        DatabaseType = DBType.Access : Users_Check(2) = True
        Try
            Create_Database(Temp("i23_exit.DAT"))
            Main().MenuExit.PerformClick()
        Finally
            Users_Check(2) = False : AccessConnection.Close() : DatabaseType = DBType.MySQL
        End Try
        Assert.True(IO.File.Exists(File))
    End Sub

    ' The export settings (DataBase.Mdb) of Lang row 2: 1 an Access file, 2 a MySQL server.
    Private Shared Sub Export_Type(ByVal SType As Byte)
        Using Con As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\DataBase.Mdb"), C As New OleDbCommand("UPDATE [ConnectionExport] SET [SType] = ? WHERE [Lang] = 2", Con)
            Con.Open() : C.Parameters.AddWithValue("@T", SType) : C.ExecuteNonQuery()
        End Using
    End Sub

    <Fact>
    Public Sub ExportItems_ToAnAccessFile_KeepsTheProgramOnItsServer()
        Dim File As String = Temp("I13_EXP.MDB")
        ' Backup.dat beside the program is copied as the target Access file.
        IO.File.Copy(Application.StartupPath & "\Backup.dat", File)
        Dim F As FrmMain = Open("i13_exp")
        Data_Execute("UPDATE [Stock_A] SET [Code] = 'I1', [NameA] = 'Tea' WHERE [Number] = @P0", Add_Rec_Empty(1, "Stock_A"))
        ' SType 1 sends the export to that file. Finally puts back 2, so later tests export to a
        ' server again.
        Point("ConnectionExport", File) : Export_Type(1)
        Try
            SALES.My.MyProject.Forms.FrmExpA1.CheckBox2.Checked = True
            Reply("موافق")
            F.MenuF9.PerformClick()
        Finally
            Export_Type(2)
        End Try
        ' The program goes on with its own server and dates: a new card, and the item marked as sent.
        Customer("C1", "Ann")
        ' GNum 1 in the program's own Stock_A marks the item as sent.
        Assert.Equal(1L, CLng(Scalar("SELECT [GNum] FROM [Stock_A] WHERE [Code] = 'I1'")))
        Using Con As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & File), C As New OleDbCommand("SELECT [NameA], [LastDate] FROM [Stock_A] WHERE [Code] = 'I1'", Con)
            Con.Open()
            Dim R As OleDbDataReader = C.ExecuteReader() : R.Read()
            Assert.Equal("Tea", R("NameA"))
            Assert.Equal(Now.Date, CDate(R("LastDate")))    ' a date, as Jet keeps it, for a later import
        End Using
    End Sub

    ''' <summary>
    ''' Customers and items go to a database chosen in the server's list, which FrmCServer gives
    ''' upper-cased: the server finds it when it compares names as MySQL on Windows does.
    ''' </summary>
    <Fact>
    Public Sub ExportCustomersAndItems_ToADatabaseChosenInTheServersList()
        ' The destination gets its own card with an empty code before i22_exp is opened as the
        ' source.
        NewDatabase("i22_dst")
        Customer("", "Head")
        Dim F As FrmMain = Open("i22_exp")
        Customer("C9", "Ann") : Customer("C8", "O'Neil")
        ' @P0 and @P1 carry the row number and the note with its apostrophe, so the copy's quoting
        ' of item notes is checked too.
        Data_Execute("UPDATE [Stock_A] SET [Code] = 'I1', [NameA] = 'Tea', [Note] = @P1 WHERE [Number] = @P0", Add_Rec_Empty(1, "Stock_A"), "it's")
        Data_Execute("UPDATE [ACC_A] SET [Note] = @P0 WHERE [Code] = 'C8'", "Ali's")
        SALES.My.MyProject.Forms.FrmExpA1.CheckBox2.Checked = True
        ' OnForms closes what its act leaves open: a name the server can't find fails here, not hangs.
        JetTests.OnForms(Sub(E)
                             ' Each action casts its form to the type it expects. The export form
                             ' opens the server settings, whose edit and OK lead to the server's
                             ' database list, where i22_dst is chosen.
                             CType(E, FrmExpA1).CmdServer.PerformClick()
                             CType(E, FrmExpA1).CmdOk.PerformClick()
                         End Sub,
                         Sub(S)
                             CType(S, FrmCServer).CmdEdit.PerformClick()
                             CType(S, FrmCServer).OK_Button.PerformClick()
                         End Sub,
                         Sub(L)
                             CType(L, FrmCLServer).List1.SelectedItem = "i22_dst"
                             CType(L, FrmCLServer).OK_Button.PerformClick()
                         End Sub)
        F.MenuF9.PerformClick()
        ' The rows are read through the program's own connection, naming i22_dst as the schema.
        Assert.Equal("Ann", Scalar("SELECT [Name] FROM [i22_dst].[ACC_A] WHERE [Code] = 'C9'"))
        Assert.Equal("Tea", Scalar("SELECT [NameA] FROM [i22_dst].[Stock_A] WHERE [Code] = 'I1'"))
        Assert.Equal("O'Neil", Scalar("SELECT [Name] FROM [i22_dst].[ACC_A] WHERE [Code] = 'C8'"))
        Assert.Equal("Ali's", Scalar("SELECT [Note] FROM [i22_dst].[ACC_A] WHERE [Code] = 'C8'"))
        Assert.Equal("it's", Scalar("SELECT [Note] FROM [i22_dst].[Stock_A] WHERE [Code] = 'I1'"))
    End Sub

    <Fact>
    Public Sub ExportSalesInvoices_KeepsThePaidAmount_MarksThemSent()
        NewDatabase("i26_dst")
        Point("ConnectionExport", "i26_dst")
        Dim F As FrmMain = Open("i26_exp")
        Dim N As Integer = Add_Rec_Empty(5, "Stock_F"), Q As Integer = Add_Rec_Empty(12, "ACC_D")
        ' The invoice is tied to receipt row Q through NumRec. Net 300 and paid 100 let the assert
        ' show the paid amount is copied as 100.
        Data_UpDate("Stock_F", "[NumInv] = '1', [CodeInv] = 0, [NoInv] = 'مبيعات', [NoInvE] = 'Sales', [SolNet] = 300, [SolPay] = 100, [SolD] = 20, [Money] = 'دينار', [SolM] = 1, [NumRec] = " & Q, " Where [Number] = " & N)
        SALES.My.MyProject.Forms.FrmExpA1.CheckBox3.Checked = True
        Reply("موافق")
        F.MenuF9.PerformClick()
        Assert.Equal(100.0, CDbl(Scalar("SELECT [SolPay] FROM [i26_dst].[Stock_F] WHERE [NumInv] = '1'")))
        ' CPay -1 in the source marks the invoice as sent.
        Assert.Equal(-1L, CLng(Scalar("SELECT [CPay] FROM [Stock_F]")))
    End Sub

    ''' <summary>An export whose copy fails (the target has no Stock_A) says so, not that it went well, and the program goes on with its own database.</summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub ExportItems_FailingCopy_ShowsTheError(ByVal Lang As Byte)
        NewDatabase("i36_dst" & Lang)
        ' The target's Stock_A is renamed, so the copy fails with MySQL's "doesn't exist".
        Data_Execute("RENAME TABLE [Stock_A] TO [Stock_A_x]")
        Point("ConnectionExport", "i36_dst" & Lang)
        Dim F As FrmMain = Open("i36_exp" & Lang)
        Data_Execute("UPDATE [Stock_A] SET [Code] = 'I1', [NameA] = 'Tea' WHERE [Number] = @P0", Add_Rec_Empty(1, "Stock_A"))
        ' Lang 0 runs the Arabic export form and Lang 1 the English one, and each is answered with
        ' its own OK caption.
        Dim E As Form = If(Lang = 0, CType(SALES.My.MyProject.Forms.FrmExpA1, Form), SALES.My.MyProject.Forms.FrmExpE1)
        ' Controls.Find searches nested containers, so the same code finds CheckBox2 on either
        ' form.
        CType(E.Controls.Find("CheckBox2", True)(0), CheckBox).Checked = True
        ' Answer clears earlier answers before this run, and the asserts after it read Unexpected.
        Answer() : Reply(If(Lang = 0, "موافق", "Ok"))
        E.ShowDialog(F)
        Assert.Contains("doesn't exist", Unexpected)
        Assert.DoesNotContain(If(Lang = 0, "بنجاح", "successful"), Unexpected)
        ' GNum staying 0 shows the failed copy left the item unsent.
        Assert.Equal(0L, CLng(Scalar("SELECT [GNum] FROM [Stock_A] WHERE [Code] = 'I1'")))
    End Sub

    ''' <summary>An invoice or receipt whose copy fails (the target's table has no Note) is not marked sent, and the export says so.</summary>
    <Theory, InlineData(0, "CheckBox3", "Stock_F"), InlineData(1, "CheckBox3", "Stock_F"), InlineData(0, "CheckBox8", "ACC_D"), InlineData(1, "CheckBox8", "ACC_D")>
    Public Sub ExportSales_FailingCopy_ShowsTheError_LeavesThemUnsent(ByVal Lang As Byte, ByVal Box As String, ByVal Table As String)
        NewDatabase("i38_dst" & Lang)
        ' The Note column is dropped from the target's table, so the insert fails with "Unknown
        ' column".
        Data_Execute("ALTER TABLE [" & Table & "] DROP COLUMN [Note]")
        Point("ConnectionExport", "i38_dst" & Lang)
        Dim F As FrmMain = Open("i38_exp" & Lang)
        ' N is the invoice, Q its entry, and R a separate receipt (Code 2) for the CheckBox8 case.
        Dim N As Integer = Add_Rec_Empty(5, "Stock_F"), Q As Integer = Add_Rec_Empty(12, "ACC_D"), R As Integer = Add_Rec_Empty(12, "ACC_D")
        Data_UpDate("Stock_F", "[NumInv] = '1', [CodeInv] = 0, [NoInv] = 'مبيعات', [NumRec] = " & Q, " Where [Number] = " & N)
        Data_UpDate("ACC_D", "[Code] = 2, [NoInv] = 'قبض'", " Where [Number] = " & R)
        Dim E As Form = If(Lang = 0, CType(SALES.My.MyProject.Forms.FrmExpA1, Form), SALES.My.MyProject.Forms.FrmExpE1)
        ' Both boxes are set every run, so only the table under test is exported.
        CType(E.Controls.Find("CheckBox3", True)(0), CheckBox).Checked = (Box = "CheckBox3")
        CType(E.Controls.Find("CheckBox8", True)(0), CheckBox).Checked = (Box = "CheckBox8")
        Answer() : Reply(If(Lang = 0, "موافق", "Ok"))
        E.ShowDialog(F)
        Assert.Contains("Unknown column", Unexpected)
        Assert.DoesNotContain(If(Lang = 0, "بنجاح", "successful"), Unexpected)
        ' The two counts are added, so the test fails if either the invoice or the receipt was
        ' marked sent.
        Assert.Equal(0L, CLng(Scalar("SELECT COUNT(*) FROM [Stock_F] WHERE [CPay] = -1")) + CLng(Scalar("SELECT COUNT(*) FROM [ACC_D] WHERE [Audit] = True")))
    End Sub

    ''' <summary>A copy of the sales invoices to a file whose step fails (their entries can't be read) says so, and leaves the entries unsent.</summary>
    <Fact>
    Public Sub ExportSalesInvoicesToAFile_FailingStep_ShowsTheError()
        Dim F As FrmMain = Open("i38_pos")
        Dim N As Integer = Add_Rec_Empty(5, "Stock_F"), Q As Integer = Add_Rec_Empty(12, "ACC_D")
        Data_UpDate("Stock_F", "[NumInv] = '1', [CodeInv] = 0, [NoInv] = 'مبيعات', [NumRec] = " & Q, " Where [Number] = " & N)
        Data_UpDate("ACC_D", "[Code] = 5", " Where [Number] = " & Q)
        SALES.My.MyProject.Forms.FrmExpA1.CheckBox3.Checked = True
        ' The save button, then the MDB path for the file dialog, then "" to close what remains.
        Reply("حفظ", Temp("I38_POS.MDB"), "")
        ' Shown is what WithoutTable returns for the dialog run with ACC_E named. The assertions
        ' read it as the text the program showed.
        Dim Shown As String = WithoutTable("ACC_E", Sub() SALES.My.MyProject.Forms.FrmExpA1.ShowDialog(F))
        Assert.Contains("doesn't exist", Shown)
        Assert.DoesNotContain("بنجاح", Shown)
        ' No entry in ACC_D may be marked Audit after the failed step.
        Assert.Equal(0L, CLng(Scalar("SELECT COUNT(*) FROM [ACC_D] WHERE [Audit] = True")))
    End Sub

    <Fact>
    Public Sub ReportFromList_SentByOutlook_WritesTheMessage()
        Open("i13_outlook")
        Customer("C1", "Ann")
        Users_ACC_T_ToEmail = "boss@example.com" : Users_ACC_T_EmailType = "Outlook"
        Dim Box As String = IO.Path.Combine(Application.StartupPath, "Outlook")
        ' The Outlook folder is removed first, so Single finds exactly the one .eml this test
        ' writes.
        If IO.Directory.Exists(Box) Then IO.Directory.Delete(Box, True)
        Dim L As New FrmAAA2
        L.Show()
        ' No closes the mail box, should the sending fail.
        Reply("إرسال بالإيميل", "نعم", "لا")
        L.P10.PerformClick()
        L.Close()
        Dim Mail As String = IO.File.ReadAllText(IO.Directory.GetFiles(Box, "*.eml").Single)
        ' The message must carry the recipient header and the report as an attachment.
        Assert.Contains("To: boss@example.com", Mail)
        Assert.Contains("attachment; filename=", Mail)
    End Sub

End Class
