Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Management

Partial Module Module6
    ''' <summary>
    ''' Copies the business tables from the active source database into a new SQLite file chosen by
    ''' the user. The steps run in order: ask for a name, force the .db ending, delete any existing
    ''' file, copy the Backup.db template, then for each table fill DS, double the quotes, insert
    ''' row by row inside one transaction, commit and clear DS. Each table is committed on its own,
    ''' so a failure keeps the tables copied before it.
    ''' </summary>
    Public Sub BackUp_Database_SQLite()
        Dim xR As Boolean
        Dim i As Integer, j As Integer, l As Integer, n As Integer, strField As String, strValue As String
        ' The filter pairs a display text with a pattern around the bar, so the dialog lists only
        ' files ending in .db. A filter limits what the dialog shows, not what the user may type,
        ' which is why the name is checked for the .db ending after the dialog closes.
        FrmMain.SaveFileDialog1.Filter = "DataBase SQLite Files (*.db) | *.db"
        ' Clearing FileName means a cancelled dialog leaves it empty. The empty-name test below is
        ' what detects Cancel, because the result of ShowDialog is not read.
        FrmMain.SaveFileDialog1.FileName = ""
        ' The dialog title is copied from the caption of FrmMain.MenuF8, so changing that menu
        ' text changes this title too.
        FrmMain.SaveFileDialog1.Title = FrmMain.MenuF8.Text
        ' An empty InitialDirectory leaves the starting folder to the dialog's own default instead
        ' of fixing one here.
        FrmMain.SaveFileDialog1.InitialDirectory = ""
        ' With ValidateNames off the dialog does not reject names itself, so the extension check
        ' below is what enforces the .db ending.
        FrmMain.SaveFileDialog1.ValidateNames = False
        ' ShowDialog is modal, so nothing below runs until the user closes the dialog.
        FrmMain.SaveFileDialog1.ShowDialog()
        ' Every later step sits inside this test: the delete, the template copy, the inserts and
        ' the final message. A cancelled dialog therefore leaves the disk and the form as they
        ' were, apart from the dialog settings made above.
        If FrmMain.SaveFileDialog1.FileName <> "" Then
            xR = True

            ' Mid from Len - 2 for 3 characters reads the last three characters. For "C:\Shop" (7
            ' characters) it reads from position 5 and gives "hop", so ".db" is appended to make
            ' "C:\Shop.db". A name already ending in ".db" is kept as it is.
            If Mid(FrmMain.SaveFileDialog1.FileName, Len(FrmMain.SaveFileDialog1.FileName) - 2, 3) <> ".db" Then


                ' From here the chosen name is final; the delete, the template copy and the
                ' connection string all use it.
                FrmMain.SaveFileDialog1.FileName = FrmMain.SaveFileDialog1.FileName & ".db"

            End If

            'Check if File Exists
            If File.Exists(FrmMain.SaveFileDialog1.FileName) = True Then
                ' File.Copy without the overwrite argument raises IOException when the target
                ' exists, so a file with the chosen name is deleted first. The new backup
                ' therefore replaces an earlier file and never merges with it.
                System.IO.File.Delete(FrmMain.SaveFileDialog1.FileName)
            End If
            ' The wait cursor is set before the template copy and restored after the Try, together
            ' with the bar and the status text.
            FrmMain.Cursor = Cursors.WaitCursor
            ' Backup.db in the application folder supplies the schema. This method only inserts
            ' rows, so every table and column named below must already exist in that template. The
            ' copy runs inside the Try, so a missing template or an unwritable path reaches the
            ' message box in the Catch.
            Try
                ' Application.StartupPath is the folder of the running executable, and the
                ' backslash join names the template file beside it. File.Copy copies the template
                ' as it stands. Any rows already stored in it come along into the new file, and
                ' the inserts below add to them.
                File.Copy(Application.StartupPath & "\Backup.db", FrmMain.SaveFileDialog1.FileName)
                ' The connection targets the freshly copied file, never the template in the
                ' application folder, so the template stays unchanged for the next backup.
                SQLiteConnection.ConnectionString = "Data Source=" & FrmMain.SaveFileDialog1.FileName & ";Version=3;"
                ' SQLiteConnection is shared state declared outside this method. It stays open
                ' across all tables and is closed only after the Try.
                SQLiteConnection.Open()

                SQLiteDR = Nothing
                ' This setting applies to the SQLiteCmd object held at this moment. Each begin and
                ' end below assigns a new SQLiteCommand, and a new command's CommandType is Text
                ' by default.
                SQLiteCmd.CommandType = CommandType.Text
                Dim strSQL As String
                ' The bar stays visible for the whole run and is hidden again after the Try, on
                ' both the normal and the error path.
                FrmMain.Bar1.Visible = True

                ' xLang 0 selects the Arabic status texts and any other value the English ones;
                ' the same test guards every status update below.
                If xLang = 0 Then
                    ' SP7 is the status text on FrmMain. A text set here stays until the next
                    ' block that sets SP7, and several later blocks set none. So the text names a
                    ' group of tables, not the single table being copied.
                    FrmMain.SP7.Text = "جاري نسخ جدول الزبائن" 'Customers
                Else
                    FrmMain.SP7.Text = "Copying Customers Table ..."
                End If
                ' DatabaseType selects the source: 0 is SQL Server through GSQLConnection, 1 is
                ' Access through AccessConnection, and 2 is MySQL through MySQLConnection. Any
                ' other value fills nothing. On a first run DS.Tables("ACC_A") is then Nothing and
                ' the next line raises into the Catch. On a later run the empty table left by
                ' DS.Clear makes the loop copy no rows. A data adapter opens a closed connection
                ' for its Fill and closes it again afterwards.
                If DatabaseType = DBType.SqlServer Then
                    ' Brackets quote the table name for SQL Server and Access. The MySQL branch
                    ' leaves the name bare because MySQL does not accept square-bracket quoting;
                    ' every MySQL branch below follows this rule.
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [ACC_A]", GSQLConnection)
                    ' On first use, Fill creates the DataTable ACC_A inside DS with one column for
                    ' each field in the SELECT * result and adds one DataRow for each source row.
                    ' The name passed here is the key for every DS.Tables("ACC_A") lookup that
                    ' follows. A different spelling would make those lookups return Nothing.
                    Adapt.Fill(DS, "ACC_A")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_A]", AccessConnection)
                    ' AAdapt reads through OleDb from Access. Access accepts the same bracketed
                    ' table name as SQL Server, so the two SELECT texts are identical.
                    AAdapt.Fill(DS, "ACC_A")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM ACC_A", MySQLConnection)
                    ' Whichever branch runs, the rows land in the same DS table under the same
                    ' name. The code after End If therefore does not depend on the source type.
                    MAdapt.Fill(DS, "ACC_A")
                End If
                ' This must run after the Fill and before the value strings are built, once per
                ' filled table; the same call follows every Fill below.
                EscapeTextColumns(DS.Tables("ACC_A"))
                ' The bar runs from 0 to this table's row count. Setting Maximum below the Value
                ' left by the previous table pulls Value down with it, so no reset is needed
                ' between tables. With 0 rows the loop body never runs and the bar stays at 0.
                FrmMain.Bar1.Maximum = DS.Tables("ACC_A").Rows.Count
                ' "begin" opens one SQLite transaction for the whole table, and "end" after the
                ' loop commits it (END is SQLite's synonym for COMMIT). Without the pair, SQLite
                ' commits and syncs the file after every single INSERT, which is far slower for
                ' large tables. Rows join this transaction only if SQLite_Data_Insert runs on this
                ' same SQLiteConnection. Every table below repeats this begin … end pair around
                ' its loop.
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                ' From this call until the matching end, SQLiteConnection holds an open
                ' transaction. SQLite does not nest BEGIN, so a second begin before the end would
                ' raise.
                SQLiteCmd.ExecuteNonQuery()

                ' Rows are read by index in DS order, which is the order Fill received them. The
                ' SELECT has no ORDER BY, so that order is whatever the source returns.
                For i = 0 To DS.Tables("ACC_A").Rows.Count - 1
                    ' The column list must name the same columns in the same order as strValue on
                    ' the next line, because the two are passed separately to SQLite_Data_Insert.
                    ' SQLite accepts square brackets as identifier quotes, so the bracketed names
                    ' work as they are.
                    strSQL = "[Number], [Code], [Name], [CodeR], [NameR], [Mos], [NoName], [SNoName], [SNoNameE], [NameKh], [NameKhE], [Maden], [Daen], [Sol], [Bak], [Rased], [SRased], [SRasedE], [Money], [RMoney], [Kind], [KindE], [KindR], [Date], [Note], [Nationality], [Phone1], [Phone2], [Phone3], [Fax], [Identity], [EMail], [Web], [Addr1], [Addr2], [Addr3], [Addr4], [Addr5], [Addr6], [TSale], [TSaleE], [Discount], [Gift], [TPay], [TPayE], [Day], [PayPer], [SP], [Tools], [SSelect], [UserName], [LastDate]"
                    ' These value rules hold for every table. Numeric columns pass through Val and
                    ' are written unquoted: a NULL or empty source gives 0, Val("12.5") gives
                    ' 12.5, and Val stops at the first character it cannot read, so "12,5" gives
                    ' 12. Text columns are wrapped in '…' and a NULL gives ''. Flags go through
                    ' CBool and are written as the quoted text 'True' or 'False'. Dates go through
                    ' CDate and Format as 'yyyy-MM-dd', which drops the time of day. CBool("") and
                    ' CDate("") raise InvalidCastException, so a NULL flag or date stops the whole
                    ' backup at the Catch.
                    strValue = Val(DS.Tables("ACC_A").Rows(i).Item("Number").ToString) & ", '" & DS.Tables("ACC_A").Rows(i).Item("Code").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("Name").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("CodeR").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("NameR").ToString & "', " & Val(DS.Tables("ACC_A").Rows(i).Item("Mos").ToString) & ", '" & CBool(DS.Tables("ACC_A").Rows(i).Item("NoName").ToString) & "', '" & DS.Tables("ACC_A").Rows(i).Item("SNoName").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("SNoNameE").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("NameKh").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("NameKhE").ToString & "', " & Val(DS.Tables("ACC_A").Rows(i).Item("Maden").ToString) & ", " & Val(DS.Tables("ACC_A").Rows(i).Item("Daen").ToString) & ", " & Val(DS.Tables("ACC_A").Rows(i).Item("Sol").ToString) & ", " & Val(DS.Tables("ACC_A").Rows(i).Item("Bak").ToString) & ", " & Val(DS.Tables("ACC_A").Rows(i).Item("Rased").ToString) & ", '" & DS.Tables("ACC_A").Rows(i).Item("SRased").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("SRasedE").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("Money").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("RMoney").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("Kind").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("KindE").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("KindR").ToString & "', '" & Format(CDate(DS.Tables("ACC_A").Rows(i).Item("Date").ToString), "yyyy-MM-dd") & "', '" & DS.Tables("ACC_A").Rows(i).Item("Note").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("Nationality").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("Phone1").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("Phone2").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("Phone3").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("Fax").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("Identity").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("EMail").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("Web").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("Addr1").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("Addr2").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("Addr3").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("Addr4").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("Addr5").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("Addr6").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("TSale").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("TSaleE").ToString & "', " & Val(DS.Tables("ACC_A").Rows(i).Item("Discount").ToString) & ", '" & CBool(DS.Tables("ACC_A").Rows(i).Item("Gift").ToString) & "', '" & DS.Tables("ACC_A").Rows(i).Item("TPay").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("TPayE").ToString & "', " & Val(DS.Tables("ACC_A").Rows(i).Item("Day").ToString) & ", " & Val(DS.Tables("ACC_A").Rows(i).Item("PayPer").ToString) & ", '" & CBool(DS.Tables("ACC_A").Rows(i).Item("SP").ToString) & "', '" & CBool(DS.Tables("ACC_A").Rows(i).Item("Tools").ToString) & "', '" & DS.Tables("ACC_A").Rows(i).Item("SSelect").ToString & "', '" & DS.Tables("ACC_A").Rows(i).Item("UserName").ToString & "', '" & Format(CDate(DS.Tables("ACC_A").Rows(i).Item("LastDate").ToString), "yyyy-MM-dd") & "'"
                    ' Table name, column list and value list go in as three separate strings.
                    ' strValue already carries its quotes, the doubled apostrophes from
                    ' EscapeTextColumns and the converted numbers, flags and dates, so this call
                    ' gets the row in its final text form.
                    SQLite_Data_Insert("ACC_A", strSQL, strValue)
                    ' i + 1 runs from 1 to Rows.Count, which equals Maximum, so Value never
                    ' exceeds the limit at which the ProgressBar raises
                    ' ArgumentOutOfRangeException.
                    FrmMain.Bar1.Value = i + 1
                    ' DoEvents lets the form repaint Bar1 and SP7 during the long loop. It also
                    ' dispatches any other pending UI input, so menu clicks and other handlers can
                    ' run in the middle of a table.
                    Application.DoEvents()
                Next
                ' This is the commit point for ACC_A. Once it runs, the customer rows stay in the
                ' file even if a later table fails. An exception inside the loop skips this line,
                ' and the still-open transaction is discarded when the connection is closed after
                ' the Try.
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                ' After the end, the connection is back in autocommit mode, which lets the begin
                ' of the next table open a fresh transaction.
                SQLiteCmd.ExecuteNonQuery()
                ' DS.Clear removes the rows of every table in DS but keeps the DataTable objects
                ' and their columns. Memory then holds one table's rows at a time. Fill appends to
                ' an existing table of the same name, so clearing also makes each table start from
                ' zero rows on a later backup run instead of adding to this run's rows.
                DS.Clear()

                'Salesmen 
                If xLang = 0 Then
                    ' The Employee block sets exactly these two texts again, and the ACC_Z block
                    ' reuses the English one. When a run stops, SP7 alone cannot tell ACC_B, ACC_Z
                    ' and Employee apart.
                    FrmMain.SP7.Text = "جاري نسخ جدول البائعين"
                Else
                    FrmMain.SP7.Text = "Copying Salesmen Table ..."
                End If
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [ACC_B]", GSQLConnection)
                    Adapt.Fill(DS, "ACC_B")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_B]", AccessConnection)
                    AAdapt.Fill(DS, "ACC_B")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM ACC_B", MySQLConnection)
                    MAdapt.Fill(DS, "ACC_B")
                End If
                ' Escaping runs before the loop, so each quoted ACC_B value below already has its
                ' apostrophes doubled. A Note of shop's reaches the value list as shop''s.
                EscapeTextColumns(DS.Tables("ACC_B"))
                ' The bar is rescaled for ACC_B. If ACC_B has more rows than ACC_A, Value keeps
                ' the ACC_A count until the first ACC_B row sets it to 1.
                FrmMain.Bar1.Maximum = DS.Tables("ACC_B").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                ' j counts the ACC_B rows. This block has no inner loop, so any free counter would
                ' serve.
                For j = 0 To DS.Tables("ACC_B").Rows.Count - 1
                    ' Compared with ACC_A, this list drops NameKh, Sol, Bak, Kind, Date, EMail,
                    ' Web and the sale and payment columns, and adds FRased and Allow. NoName and
                    ' SP are the two flags, so with LastDate they are the values that can raise on
                    ' NULL.
                    strSQL = "[Number], [Code], [Name], [CodeR], [NameR], [Mos], [NoName], [SNoName], [SNoNameE], [Maden], [Daen], [Rased], [SRased], [SRasedE], [FRased], [Money], [RMoney], [KindR], [Note], [Nationality], [Phone1], [Phone2], [Phone3], [Fax], [Identity], [Addr1], [Addr2], [Addr3], [Addr4], [Addr5], [Addr6], [Allow], [SP], [SSelect], [UserName], [LastDate]"
                    ' In ACC_B, FRased and Allow are numeric and LastDate is the only date, so a
                    ' NULL LastDate is the only date that can stop this table.
                    strValue = Val(DS.Tables("ACC_B").Rows(j).Item("Number").ToString) & ", '" & DS.Tables("ACC_B").Rows(j).Item("Code").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("Name").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("CodeR").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("NameR").ToString & "', " & Val(DS.Tables("ACC_B").Rows(j).Item("Mos").ToString) & ", '" & CBool(DS.Tables("ACC_B").Rows(j).Item("NoName").ToString) & "', '" & DS.Tables("ACC_B").Rows(j).Item("SNoName").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("SNoNameE").ToString & "', " & Val(DS.Tables("ACC_B").Rows(j).Item("Maden").ToString) & ", " & Val(DS.Tables("ACC_B").Rows(j).Item("Daen").ToString) & ", " & Val(DS.Tables("ACC_B").Rows(j).Item("Rased").ToString) & ", '" & DS.Tables("ACC_B").Rows(j).Item("SRased").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("SRasedE").ToString & "', " & Val(DS.Tables("ACC_B").Rows(j).Item("FRased").ToString) & ", '" & DS.Tables("ACC_B").Rows(j).Item("Money").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("RMoney").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("KindR").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("Note").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("Nationality").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("Phone1").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("Phone2").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("Phone3").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("Fax").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("Identity").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("Addr1").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("Addr2").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("Addr3").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("Addr4").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("Addr5").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("Addr6").ToString & "', " & Val(DS.Tables("ACC_B").Rows(j).Item("Allow").ToString) & ", '" & CBool(DS.Tables("ACC_B").Rows(j).Item("SP").ToString) & "', '" & DS.Tables("ACC_B").Rows(j).Item("SSelect").ToString & "', '" & DS.Tables("ACC_B").Rows(j).Item("UserName").ToString & "', '" & Format(CDate(DS.Tables("ACC_B").Rows(j).Item("LastDate").ToString), "yyyy-MM-dd") & "'"
                    ' strSQL holds the same text on every pass; only strValue changes from row to
                    ' row.
                    SQLite_Data_Insert("ACC_B", strSQL, strValue)
                    ' j + 1 is the number of ACC_B rows written so far. With 20 rows, the bar ends
                    ' at 20 of 20.
                    FrmMain.Bar1.Value = j + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                ' This commits ACC_B as a unit. A failure in ACC_D then leaves ACC_A and ACC_B
                ' complete in the file.
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Receipts
                If xLang = 0 Then
                    ' This text stays on SP7 through ACC_D, ACC_E, ACC_K, ACC_S and ACC_T, because
                    ' none of those blocks sets SP7. The next change comes in the ACC_X block.
                    FrmMain.SP7.Text = "جاري نسخ جداول الإيصالات"
                Else
                    FrmMain.SP7.Text = "Copying Receipts Tables ..."
                End If
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [ACC_D]", GSQLConnection)
                    Adapt.Fill(DS, "ACC_D")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_D]", AccessConnection)
                    AAdapt.Fill(DS, "ACC_D")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM ACC_D", MySQLConnection)
                    MAdapt.Fill(DS, "ACC_D")
                End If
                EscapeTextColumns(DS.Tables("ACC_D"))
                FrmMain.Bar1.Maximum = DS.Tables("ACC_D").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("ACC_D").Rows.Count - 1
                    ' Date, the second column, and LastDate, the last, go through CDate. Abeer,
                    ' SP, Audit and Send are the four flags. A NULL in any of these six stops the
                    ' backup.
                    strSQL = "[Number], [Date], [NumB], [NumRec], [NumInv], [Code], [NoInv], [NoInvE], [Maden], [Daen], [Betwen], [Money], [RMoney], [SolM], [NumCodeD], [CodeD], [NameD], [Note], [Abeer], [SP], [Audit], [Send], [SSend], [SSendE], [UserName], [LastDate]"
                    ' In ACC_D, Code goes through Val as a number and NumRec is quoted text, while
                    ' ACC_A quotes Code. The same column name does not have the same type in every
                    ' table, so each value list follows its own table in Backup.db.
                    strValue = Val(DS.Tables("ACC_D").Rows(i).Item("Number").ToString) & ", '" & Format(CDate(DS.Tables("ACC_D").Rows(i).Item("Date").ToString), "yyyy-MM-dd") & "', " & Val(DS.Tables("ACC_D").Rows(i).Item("NumB").ToString) & ", '" & DS.Tables("ACC_D").Rows(i).Item("NumRec").ToString & "', " & Val(DS.Tables("ACC_D").Rows(i).Item("NumInv").ToString) & ", " & Val(DS.Tables("ACC_D").Rows(i).Item("Code").ToString) & ", '" & DS.Tables("ACC_D").Rows(i).Item("NoInv").ToString & "', '" & DS.Tables("ACC_D").Rows(i).Item("NoInvE").ToString & "', " & Val(DS.Tables("ACC_D").Rows(i).Item("Maden").ToString) & ", " & Val(DS.Tables("ACC_D").Rows(i).Item("Daen").ToString) & ", " & Val(DS.Tables("ACC_D").Rows(i).Item("Betwen").ToString) & ", '" & DS.Tables("ACC_D").Rows(i).Item("Money").ToString & "', '" & DS.Tables("ACC_D").Rows(i).Item("RMoney").ToString & "', " & Val(DS.Tables("ACC_D").Rows(i).Item("SolM").ToString) & ", " & Val(DS.Tables("ACC_D").Rows(i).Item("NumCodeD").ToString) & ", '" & DS.Tables("ACC_D").Rows(i).Item("CodeD").ToString & "', '" & DS.Tables("ACC_D").Rows(i).Item("NameD").ToString & "', '" & DS.Tables("ACC_D").Rows(i).Item("Note").ToString & "', '" & CBool(DS.Tables("ACC_D").Rows(i).Item("Abeer").ToString) & "', '" & CBool(DS.Tables("ACC_D").Rows(i).Item("SP").ToString) & "', '" & CBool(DS.Tables("ACC_D").Rows(i).Item("Audit").ToString) & "', '" & CBool(DS.Tables("ACC_D").Rows(i).Item("Send").ToString) & "', '" & DS.Tables("ACC_D").Rows(i).Item("SSend").ToString & "', '" & DS.Tables("ACC_D").Rows(i).Item("SSendE").ToString & "', '" & DS.Tables("ACC_D").Rows(i).Item("UserName").ToString & "', '" & Format(CDate(DS.Tables("ACC_D").Rows(i).Item("LastDate").ToString), "yyyy-MM-dd") & "'"
                    ' Each ACC_D row goes into the transaction opened for ACC_D alone. ACC_A and
                    ' ACC_B are already committed at this point.
                    SQLite_Data_Insert("ACC_D", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                ' ACC_D is committed before ACC_E is read. A failure while copying ACC_E leaves
                ' every ACC_D row in the file and no ACC_E rows.
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Receipts Products
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [ACC_E]", GSQLConnection)
                    Adapt.Fill(DS, "ACC_E")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_E]", AccessConnection)
                    AAdapt.Fill(DS, "ACC_E")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM ACC_E", MySQLConnection)
                    MAdapt.Fill(DS, "ACC_E")
                End If
                EscapeTextColumns(DS.Tables("ACC_E"))
                ' When ACC_E is empty, Maximum becomes 0, which also forces Value to 0. The begin
                ' and end below then commit a transaction with nothing in it.
                FrmMain.Bar1.Maximum = DS.Tables("ACC_E").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("ACC_E").Rows.Count - 1
                    ' Abeer is ACC_E's only flag. With Date, it is one of the two values here that
                    ' can raise on NULL. Money and RMoney are quoted text, not numbers.
                    strSQL = "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]"
                    ' ACC_E's only date is Date, with no UserName or LastDate. Type, NCustomer and
                    ' NumDoc are numbers, while SNumInv and SNumDoc are quoted text.
                    strValue = Val(DS.Tables("ACC_E").Rows(i).Item("Number").ToString) & ", " & Val(DS.Tables("ACC_E").Rows(i).Item("Num").ToString) & ", '" & DS.Tables("ACC_E").Rows(i).Item("Money").ToString & "', '" & DS.Tables("ACC_E").Rows(i).Item("RMoney").ToString & "', " & Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString) & ", " & Val(DS.Tables("ACC_E").Rows(i).Item("NumCode").ToString) & ", '" & DS.Tables("ACC_E").Rows(i).Item("Code").ToString & "', '" & DS.Tables("ACC_E").Rows(i).Item("Name").ToString & "', " & Val(DS.Tables("ACC_E").Rows(i).Item("Maden").ToString) & ", " & Val(DS.Tables("ACC_E").Rows(i).Item("Daen").ToString) & ", '" & DS.Tables("ACC_E").Rows(i).Item("Note").ToString & "', '" & CBool(DS.Tables("ACC_E").Rows(i).Item("Abeer").ToString) & "', '" & DS.Tables("ACC_E").Rows(i).Item("SNumInv").ToString & "', " & Val(DS.Tables("ACC_E").Rows(i).Item("NumInv").ToString) & ", '" & DS.Tables("ACC_E").Rows(i).Item("SNumDoc").ToString & "', " & Val(DS.Tables("ACC_E").Rows(i).Item("NumDoc").ToString) & ", " & Val(DS.Tables("ACC_E").Rows(i).Item("Type").ToString) & ", " & Val(DS.Tables("ACC_E").Rows(i).Item("NCustomer").ToString) & ", '" & DS.Tables("ACC_E").Rows(i).Item("CCode").ToString & "', '" & DS.Tables("ACC_E").Rows(i).Item("Customer").ToString & "', '" & Format(CDate(DS.Tables("ACC_E").Rows(i).Item("Date").ToString), "yyyy-MM-dd") & "'"
                    SQLite_Data_Insert("ACC_E", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                ' This closes ACC_E's transaction. From here on its rows survive a failure in any
                ' later table.
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Receipts Services
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [ACC_K]", GSQLConnection)
                    Adapt.Fill(DS, "ACC_K")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_K]", AccessConnection)
                    AAdapt.Fill(DS, "ACC_K")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM ACC_K", MySQLConnection)
                    MAdapt.Fill(DS, "ACC_K")
                End If
                EscapeTextColumns(DS.Tables("ACC_K"))
                FrmMain.Bar1.Maximum = DS.Tables("ACC_K").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("ACC_K").Rows.Count - 1
                    ' Part1, Audit, SP and Send are the flags. NumDoc and Type are quoted text
                    ' here, while ACC_E writes both through Val as numbers. The same column name
                    ' must be written in whatever form each table's own schema in Backup.db uses.
                    strSQL = "[Number], [NumB], [NumDoc], [Type], [NoInv], [NoInvE], [FDate], [TDate], [PDate], [RDate], [EnDate], [EmDate], [NumRec1], [NumRec2], [NumRec3], [NumRec4], [NumRec5], [Part1], [Amount], [SolPay], [Money], [RMoney], [SolM], [NumCode1], [Code1], [Name1], [NumCode2], [Code2], [Name2], [NumCode3], [Code3], [Name3], [NCustomer], [CCode], [Customer], [Note], [TypeInv], [NumInv], [SNumInv], [Audit], [SP], [Send], [SSend], [SSendE], [SPay], [SPayE], [UserName], [LastDate], [SAmount]"
                    ' FDate, TDate and LastDate are normalised to yyyy-MM-dd. PDate, RDate, EnDate
                    ' and EmDate are copied as the text ToString gives under the current culture,
                    ' and a NULL in them becomes '' instead of raising. SAmount comes last, after
                    ' LastDate, matching its place in the column list.
                    strValue = Val(DS.Tables("ACC_K").Rows(i).Item("Number").ToString) & ", " & Val(DS.Tables("ACC_K").Rows(i).Item("NumB").ToString) & ", '" & DS.Tables("ACC_K").Rows(i).Item("NumDoc").ToString & "', '" & DS.Tables("ACC_K").Rows(i).Item("Type").ToString & "', '" & DS.Tables("ACC_K").Rows(i).Item("NoInv").ToString & "', '" & DS.Tables("ACC_K").Rows(i).Item("NoInvE").ToString & "', '" & Format(CDate(DS.Tables("ACC_K").Rows(i).Item("FDate").ToString), "yyyy-MM-dd") & "', '" & Format(CDate(DS.Tables("ACC_K").Rows(i).Item("TDate").ToString), "yyyy-MM-dd") & "', '" & DS.Tables("ACC_K").Rows(i).Item("PDate").ToString & "', '" & DS.Tables("ACC_K").Rows(i).Item("RDate").ToString & "', '" & DS.Tables("ACC_K").Rows(i).Item("EnDate").ToString & "', '" & DS.Tables("ACC_K").Rows(i).Item("EmDate").ToString & "', " & Val(DS.Tables("ACC_K").Rows(i).Item("NumRec1").ToString) & ", " & Val(DS.Tables("ACC_K").Rows(i).Item("NumRec2").ToString) & ", " & Val(DS.Tables("ACC_K").Rows(i).Item("NumRec3").ToString) & ", " & Val(DS.Tables("ACC_K").Rows(i).Item("NumRec4").ToString) & ", " & Val(DS.Tables("ACC_K").Rows(i).Item("NumRec5").ToString) & ", '" & CBool(DS.Tables("ACC_K").Rows(i).Item("Part1").ToString) & "', " & Val(DS.Tables("ACC_K").Rows(i).Item("Amount").ToString) & ", " & Val(DS.Tables("ACC_K").Rows(i).Item("SolPay").ToString) & ", '" & DS.Tables("ACC_K").Rows(i).Item("Money").ToString & "', '" & DS.Tables("ACC_K").Rows(i).Item("RMoney").ToString & "', " & Val(DS.Tables("ACC_K").Rows(i).Item("SolM").ToString) & ", " & Val(DS.Tables("ACC_K").Rows(i).Item("NumCode1").ToString) & ", '" & DS.Tables("ACC_K").Rows(i).Item("Code1").ToString & "', '" & DS.Tables("ACC_K").Rows(i).Item("Name1").ToString & "', " & Val(DS.Tables("ACC_K").Rows(i).Item("NumCode2").ToString) & ", '" & DS.Tables("ACC_K").Rows(i).Item("Code2").ToString & "', '" & DS.Tables("ACC_K").Rows(i).Item("Name2").ToString & "', " & Val(DS.Tables("ACC_K").Rows(i).Item("NumCode3").ToString) & ", '" & DS.Tables("ACC_K").Rows(i).Item("Code3").ToString & "', '" & DS.Tables("ACC_K").Rows(i).Item("Name3").ToString & "', " & Val(DS.Tables("ACC_K").Rows(i).Item("NCustomer").ToString) & ", '" & DS.Tables("ACC_K").Rows(i).Item("CCode").ToString & "', '" & DS.Tables("ACC_K").Rows(i).Item("Customer").ToString & "', '" & DS.Tables("ACC_K").Rows(i).Item("Note").ToString & "', " & Val(DS.Tables("ACC_K").Rows(i).Item("TypeInv").ToString) & ", " & Val(DS.Tables("ACC_K").Rows(i).Item("NumInv").ToString) & ", '" & DS.Tables("ACC_K").Rows(i).Item("SNumInv").ToString & "', '" & CBool(DS.Tables("ACC_K").Rows(i).Item("Audit").ToString) & "', '" & CBool(DS.Tables("ACC_K").Rows(i).Item("SP").ToString) & "', '" & CBool(DS.Tables("ACC_K").Rows(i).Item("Send").ToString) & "', '" & DS.Tables("ACC_K").Rows(i).Item("SSend").ToString & "', '" & DS.Tables("ACC_K").Rows(i).Item("SSendE").ToString & "', '" & DS.Tables("ACC_K").Rows(i).Item("SPay").ToString & "', '" & DS.Tables("ACC_K").Rows(i).Item("SPayE").ToString & "', '" & DS.Tables("ACC_K").Rows(i).Item("UserName").ToString & "', '" & Format(CDate(DS.Tables("ACC_K").Rows(i).Item("LastDate").ToString), "yyyy-MM-dd") & "', '" & DS.Tables("ACC_K").Rows(i).Item("SAmount").ToString & "'"
                    SQLite_Data_Insert("ACC_K", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                ' ACC_K is committed before ACC_S is read. A NULL flag or date in ACC_S then stops
                ' the run with all of ACC_K already in the file.
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Sales 
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [ACC_S]", GSQLConnection)
                    Adapt.Fill(DS, "ACC_S")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_S]", AccessConnection)
                    AAdapt.Fill(DS, "ACC_S")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM ACC_S", MySQLConnection)
                    MAdapt.Fill(DS, "ACC_S")
                End If
                EscapeTextColumns(DS.Tables("ACC_S"))
                FrmMain.Bar1.Maximum = DS.Tables("ACC_S").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("ACC_S").Rows.Count - 1
                    ' Audit, SP and Send are the flags, and Date and LastDate are the CDate
                    ' columns. CodeInv and NDoc go through Val, so a text code in them would be
                    ' written as 0, or as its leading digits.
                    strSQL = "[Number], [Date], [NumB], [NumInv], [NumRec], [CodeInv], [NoInv], [NoInvE], [Total], [NDoc], [Money], [RMoney], [SolM], [NumCode1], [Code1], [Name1], [NumCode2], [Code2], [Name2], [Note], [Audit], [SP], [Send], [SSend], [SSendE], [UserName], [LastDate]"
                    ' Here NumInv is quoted text and NumRec is numeric, the reverse of ACC_D; keep
                    ' each value at the same position as its column in the list above.
                    strValue = Val(DS.Tables("ACC_S").Rows(i).Item("Number").ToString) & ", '" & Format(CDate(DS.Tables("ACC_S").Rows(i).Item("Date").ToString), "yyyy-MM-dd") & "', " & Val(DS.Tables("ACC_S").Rows(i).Item("NumB").ToString) & ", '" & DS.Tables("ACC_S").Rows(i).Item("NumInv").ToString & "', " & Val(DS.Tables("ACC_S").Rows(i).Item("NumRec").ToString) & ", " & Val(DS.Tables("ACC_S").Rows(i).Item("CodeInv").ToString) & ", '" & DS.Tables("ACC_S").Rows(i).Item("NoInv").ToString & "', '" & DS.Tables("ACC_S").Rows(i).Item("NoInvE").ToString & "', " & Val(DS.Tables("ACC_S").Rows(i).Item("Total").ToString) & ", " & Val(DS.Tables("ACC_S").Rows(i).Item("NDoc").ToString) & ", '" & DS.Tables("ACC_S").Rows(i).Item("Money").ToString & "', '" & DS.Tables("ACC_S").Rows(i).Item("RMoney").ToString & "', " & Val(DS.Tables("ACC_S").Rows(i).Item("SolM").ToString) & ", " & Val(DS.Tables("ACC_S").Rows(i).Item("NumCode1").ToString) & ", '" & DS.Tables("ACC_S").Rows(i).Item("Code1").ToString & "', '" & DS.Tables("ACC_S").Rows(i).Item("Name1").ToString & "', " & Val(DS.Tables("ACC_S").Rows(i).Item("NumCode2").ToString) & ", '" & DS.Tables("ACC_S").Rows(i).Item("Code2").ToString & "', '" & DS.Tables("ACC_S").Rows(i).Item("Name2").ToString & "', '" & DS.Tables("ACC_S").Rows(i).Item("Note").ToString & "', '" & CBool(DS.Tables("ACC_S").Rows(i).Item("Audit").ToString) & "', '" & CBool(DS.Tables("ACC_S").Rows(i).Item("SP").ToString) & "', '" & CBool(DS.Tables("ACC_S").Rows(i).Item("Send").ToString) & "', '" & DS.Tables("ACC_S").Rows(i).Item("SSend").ToString & "', '" & DS.Tables("ACC_S").Rows(i).Item("SSendE").ToString & "', '" & DS.Tables("ACC_S").Rows(i).Item("UserName").ToString & "', '" & Format(CDate(DS.Tables("ACC_S").Rows(i).Item("LastDate").ToString), "yyyy-MM-dd") & "'"
                    ' ACC_S rows go in one at a time, in the order Fill returned them.
                    SQLite_Data_Insert("ACC_S", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                ' This commits ACC_S. SP7 still shows the receipts text, since this block sets no
                ' status of its own.
                SQLiteCmd.ExecuteNonQuery()

                DS.Clear()
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [ACC_T]", GSQLConnection)
                    Adapt.Fill(DS, "ACC_T")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_T]", AccessConnection)
                    AAdapt.Fill(DS, "ACC_T")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM ACC_T", MySQLConnection)
                    MAdapt.Fill(DS, "ACC_T")
                End If
                EscapeTextColumns(DS.Tables("ACC_T"))
                FrmMain.Bar1.Maximum = DS.Tables("ACC_T").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("ACC_T").Rows.Count - 1
                    ' Six columns in this order: Number, Num and NumK as numbers, NumDoc as quoted
                    ' text, Amount as a number, and Note as quoted text. The value string below
                    ' must follow the same order.
                    strSQL = "[Number], [Num], [NumK], [NumDoc], [Amount], [Note]"
                    ' ACC_T has no date or flag column, so none of its values can raise on NULL:
                    ' Val gives 0 and ToString gives ''.
                    strValue = Val(DS.Tables("ACC_T").Rows(i).Item("Number").ToString) & ", " & Val(DS.Tables("ACC_T").Rows(i).Item("Num").ToString) & ", " & Val(DS.Tables("ACC_T").Rows(i).Item("NumK").ToString) & ", '" & DS.Tables("ACC_T").Rows(i).Item("NumDoc").ToString & "', " & Val(DS.Tables("ACC_T").Rows(i).Item("Amount").ToString) & ", '" & DS.Tables("ACC_T").Rows(i).Item("Note").ToString & "'"
                    ' ACC_T is the last table under the receipts status text. The next block
                    ' replaces SP7.
                    SQLite_Data_Insert("ACC_T", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Special Abbreviations
                If xLang = 0 Then
                    ' The abbreviations text replaces the receipts text only now, after ACC_T has
                    ' been committed.
                    FrmMain.SP7.Text = "جاري نسخ جدول الإختصارات الخاصة"
                Else
                    FrmMain.SP7.Text = "Copying Abbreviation Special Table ..."
                End If
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [ACC_X]", GSQLConnection)
                    Adapt.Fill(DS, "ACC_X")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_X]", AccessConnection)
                    AAdapt.Fill(DS, "ACC_X")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM ACC_X", MySQLConnection)
                    MAdapt.Fill(DS, "ACC_X")
                End If
                EscapeTextColumns(DS.Tables("ACC_X"))
                FrmMain.Bar1.Maximum = DS.Tables("ACC_X").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("ACC_X").Rows.Count - 1
                    ' ACC_X has four columns, and only LastDate is neither a number nor plain
                    ' text.
                    strSQL = "[Number], [Note], [UserName], [LastDate]"
                    ' Number goes through Val, Note and UserName are quoted, and LastDate goes
                    ' through CDate and Format. LastDate is the one ACC_X value that can raise on
                    ' NULL.
                    strValue = Val(DS.Tables("ACC_X").Rows(i).Item("Number").ToString) & ", '" & DS.Tables("ACC_X").Rows(i).Item("Note").ToString & "', '" & DS.Tables("ACC_X").Rows(i).Item("UserName").ToString & "', '" & Format(CDate(DS.Tables("ACC_X").Rows(i).Item("LastDate").ToString), "yyyy-MM-dd") & "'"
                    SQLite_Data_Insert("ACC_X", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Currency
                If xLang = 0 Then
                    FrmMain.SP7.Text = "جاري نسخ جدول العملات"
                Else
                    FrmMain.SP7.Text = "Copying Currencies Table ..."
                End If

                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [ACC_Y]", GSQLConnection)
                    Adapt.Fill(DS, "ACC_Y")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_Y]", AccessConnection)
                    AAdapt.Fill(DS, "ACC_Y")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM ACC_Y", MySQLConnection)
                    MAdapt.Fill(DS, "ACC_Y")
                End If
                EscapeTextColumns(DS.Tables("ACC_Y"))
                FrmMain.Bar1.Maximum = DS.Tables("ACC_Y").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("ACC_Y").Rows.Count - 1
                    ' ACC_Y has no flag column, so LastDate is the only value here that can raise
                    ' on NULL.
                    strSQL = "[Number], [Money], [RMoney], [PMoney], [SolM], [SolN], [SolO], [UserName], [LastDate]"
                    ' Money, RMoney and PMoney are text, while SolM, SolN and SolO are numbers
                    ' written through Val.
                    strValue = Val(DS.Tables("ACC_Y").Rows(i).Item("Number").ToString) & ", '" & DS.Tables("ACC_Y").Rows(i).Item("Money").ToString & "', '" & DS.Tables("ACC_Y").Rows(i).Item("RMoney").ToString & "', '" & DS.Tables("ACC_Y").Rows(i).Item("PMoney").ToString & "', " & Val(DS.Tables("ACC_Y").Rows(i).Item("SolM").ToString) & ", " & Val(DS.Tables("ACC_Y").Rows(i).Item("SolN").ToString) & ", " & Val(DS.Tables("ACC_Y").Rows(i).Item("SolO").ToString) & ", '" & DS.Tables("ACC_Y").Rows(i).Item("UserName").ToString & "', '" & Format(CDate(DS.Tables("ACC_Y").Rows(i).Item("LastDate").ToString), "yyyy-MM-dd") & "'"
                    ' Currency rows are written in DS order; nothing in this block sorts them.
                    SQLite_Data_Insert("ACC_Y", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Agents
                If xLang = 0 Then
                    ' This Arabic text differs from the one in the ACC_B block, but the English
                    ' text set in the Else branch is the same.
                    FrmMain.SP7.Text = "جاري نسخ جدول مندوبين المبيعات"
                Else
                    FrmMain.SP7.Text = "Copying Salesmen Table ..."
                End If

                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [ACC_Z]", GSQLConnection)
                    Adapt.Fill(DS, "ACC_Z")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_Z]", AccessConnection)
                    AAdapt.Fill(DS, "ACC_Z")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM ACC_Z", MySQLConnection)
                    MAdapt.Fill(DS, "ACC_Z")
                End If
                EscapeTextColumns(DS.Tables("ACC_Z"))
                FrmMain.Bar1.Maximum = DS.Tables("ACC_Z").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("ACC_Z").Rows.Count - 1
                    ' ACC_Z has four columns: Number, Ras, UserName and LastDate.
                    strSQL = "[Number], [Ras], [UserName], [LastDate]"
                    ' Ras is quoted text and LastDate the only CDate value, so a NULL LastDate is
                    ' the only cell that can stop this table.
                    strValue = Val(DS.Tables("ACC_Z").Rows(i).Item("Number").ToString) & ", '" & DS.Tables("ACC_Z").Rows(i).Item("Ras").ToString & "', '" & DS.Tables("ACC_Z").Rows(i).Item("UserName").ToString & "', '" & Format(CDate(DS.Tables("ACC_Z").Rows(i).Item("LastDate").ToString), "yyyy-MM-dd") & "'"
                    SQLite_Data_Insert("ACC_Z", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Employee

                If xLang = 0 Then
                    FrmMain.SP7.Text = "جاري نسخ جدول البائعين"
                Else
                    FrmMain.SP7.Text = "Copying Salesmen Table ..."
                End If

                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Employee]", GSQLConnection)
                    Adapt.Fill(DS, "Employee")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Employee]", AccessConnection)
                    AAdapt.Fill(DS, "Employee")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Employee", MySQLConnection)
                    MAdapt.Fill(DS, "Employee")
                End If
                EscapeTextColumns(DS.Tables("Employee"))
                FrmMain.Bar1.Maximum = DS.Tables("Employee").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                ' j counts Employee rows. The block has no inner loop, so reusing j does not clash
                ' with anything.
                For j = 0 To DS.Tables("Employee").Rows.Count - 1
                    ' Mos and Salary are numeric besides Number. PassportNo, IDNumber and
                    ' ResidentFileNo are kept as quoted text, so leading zeros in them survive.
                    ' Val would turn "0012" into 12.
                    strSQL = "[Number], [Mos], [Code], [NameA], [NameE], [Salary], [JobType], [Nationality], [PassportNo], [IDNumber], [ResidentFileNo], [JoiningDate], [LeavingDate], [PassportIssueDate], [PassportExpiryDate], [ResidentIssueDate], [ResidentExpiryDate], [IDIssueDate], [IDExpiryDate], [Notes], [Text01], [Text02], [Text03], [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10], [UserName], [LastDate]"
                    ' Nine date columns pass through CDate, so every one of them must hold a date
                    ' in every row. A single NULL raises InvalidCastException and stops the backup
                    ' before Emp_A and all later tables.
                    strValue = Val(DS.Tables("Employee").Rows(j).Item("Number").ToString) & ", " & Val(DS.Tables("Employee").Rows(j).Item("Mos").ToString) & ", '" & DS.Tables("Employee").Rows(j).Item("Code").ToString & "', '" & DS.Tables("Employee").Rows(j).Item("NameA").ToString & "', '" & DS.Tables("Employee").Rows(j).Item("NameE").ToString & "', " & Val(DS.Tables("Employee").Rows(j).Item("Salary").ToString) & ", '" & DS.Tables("Employee").Rows(j).Item("JobType").ToString & "', '" & DS.Tables("Employee").Rows(j).Item("Nationality").ToString & "', '" & DS.Tables("Employee").Rows(j).Item("PassportNo").ToString & "', '" & DS.Tables("Employee").Rows(j).Item("IDNumber").ToString & "', '" & DS.Tables("Employee").Rows(j).Item("ResidentFileNo").ToString & "', '" & Format(CDate(DS.Tables("Employee").Rows(j).Item("JoiningDate").ToString), "yyyy-MM-dd") & "', '" & Format(CDate(DS.Tables("Employee").Rows(j).Item("LeavingDate").ToString), "yyyy-MM-dd") & "', '" & Format(CDate(DS.Tables("Employee").Rows(j).Item("PassportIssueDate").ToString), "yyyy-MM-dd") & "', '" & Format(CDate(DS.Tables("Employee").Rows(j).Item("PassportExpiryDate").ToString), "yyyy-MM-dd") & "', '" & Format(CDate(DS.Tables("Employee").Rows(j).Item("ResidentIssueDate").ToString), "yyyy-MM-dd") & "', '" & Format(CDate(DS.Tables("Employee").Rows(j).Item("ResidentExpiryDate").ToString), "yyyy-MM-dd") & "', '" & Format(CDate(DS.Tables("Employee").Rows(j).Item("IDIssueDate").ToString), "yyyy-MM-dd") & "', '" & Format(CDate(DS.Tables("Employee").Rows(j).Item("IDExpiryDate").ToString), "yyyy-MM-dd") & "', '" & DS.Tables("Employee").Rows(j).Item("Notes").ToString & "', '" & DS.Tables("Employee").Rows(j).Item("Text01").ToString & "', '" & DS.Tables("Employee").Rows(j).Item("Text02").ToString & "', '" & DS.Tables("Employee").Rows(j).Item("Text03").ToString & "', '" & DS.Tables("Employee").Rows(j).Item("Text04").ToString & "', '" & DS.Tables("Employee").Rows(j).Item("Text05").ToString & "', '" & DS.Tables("Employee").Rows(j).Item("Text06").ToString & "', '" & DS.Tables("Employee").Rows(j).Item("Text07").ToString & "', '" & DS.Tables("Employee").Rows(j).Item("Text08").ToString & "', '" & DS.Tables("Employee").Rows(j).Item("Text09").ToString & "', '" & DS.Tables("Employee").Rows(j).Item("Text10").ToString & "', '" & DS.Tables("Employee").Rows(j).Item("UserName").ToString & "', '" & Format(CDate(DS.Tables("Employee").Rows(j).Item("LastDate").ToString), "yyyy-MM-dd") & "'"
                    ' The employee row is inserted only after all nine CDate conversions in
                    ' strValue have succeeded. One bad date therefore inserts nothing for that
                    ' row.
                    SQLite_Data_Insert("Employee", strSQL, strValue)
                    FrmMain.Bar1.Value = j + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Paths

                If xLang = 0 Then
                    ' This text stays on SP7 through Emp_A, Emp_B, Emp_C and Emp_S, because none
                    ' of the next three blocks sets SP7.
                    FrmMain.SP7.Text = "جاري نسخ جدول المسارات"
                Else
                    FrmMain.SP7.Text = "Copying Paths Table ..."
                End If

                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Emp_A]", GSQLConnection)
                    Adapt.Fill(DS, "Emp_A")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Emp_A]", AccessConnection)
                    AAdapt.Fill(DS, "Emp_A")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Emp_A", MySQLConnection)
                    MAdapt.Fill(DS, "Emp_A")
                End If
                EscapeTextColumns(DS.Tables("Emp_A"))
                FrmMain.Bar1.Maximum = DS.Tables("Emp_A").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("Emp_A").Rows.Count - 1
                    strSQL = "[Number], [Date], [Hour1], [Hour2], [Times], [Hours], [Times1], [Hours1], [Times2], [Hours2], [Shift], [NCustomer], [CCode], [Customer], [Note], [Audit], [UserName], [LastDate]"
                    ' Hour1, Hour2, Hours, Hours1 and Hours2 are kept as quoted text, while Times,
                    ' Times1 and Times2 are numbers. Date and LastDate are the only CDate columns,
                    ' and Audit is the only flag.
                    strValue = Val(DS.Tables("Emp_A").Rows(i).Item("Number").ToString) & ", '" & Format(CDate(DS.Tables("Emp_A").Rows(i).Item("Date").ToString), "yyyy-MM-dd") & "', '" & DS.Tables("Emp_A").Rows(i).Item("Hour1").ToString & "', '" & DS.Tables("Emp_A").Rows(i).Item("Hour2").ToString & "', " & Val(DS.Tables("Emp_A").Rows(i).Item("Times").ToString) & ", '" & DS.Tables("Emp_A").Rows(i).Item("Hours").ToString & "', " & Val(DS.Tables("Emp_A").Rows(i).Item("Times1").ToString) & ", '" & DS.Tables("Emp_A").Rows(i).Item("Hours1").ToString & "', " & Val(DS.Tables("Emp_A").Rows(i).Item("Times2").ToString) & ", '" & DS.Tables("Emp_A").Rows(i).Item("Hours2").ToString & "', '" & DS.Tables("Emp_A").Rows(i).Item("Shift").ToString & "', " & Val(DS.Tables("Emp_A").Rows(i).Item("NCustomer").ToString) & ", '" & DS.Tables("Emp_A").Rows(i).Item("CCode").ToString & "', '" & DS.Tables("Emp_A").Rows(i).Item("Customer").ToString & "', '" & DS.Tables("Emp_A").Rows(i).Item("Note").ToString & "', '" & CBool(DS.Tables("Emp_A").Rows(i).Item("Audit").ToString) & "', '" & DS.Tables("Emp_A").Rows(i).Item("UserName").ToString & "', '" & Format(CDate(DS.Tables("Emp_A").Rows(i).Item("LastDate").ToString), "yyyy-MM-dd") & "'"
                    ' Emp_A rows go into Emp_A's own transaction. Employee is already committed
                    ' above.
                    SQLite_Data_Insert("Emp_A", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()
                'Emp_B
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Emp_B]", GSQLConnection)
                    Adapt.Fill(DS, "Emp_B")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Emp_B]", AccessConnection)
                    AAdapt.Fill(DS, "Emp_B")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Emp_B", MySQLConnection)
                    MAdapt.Fill(DS, "Emp_B")
                End If
                EscapeTextColumns(DS.Tables("Emp_B"))
                FrmMain.Bar1.Maximum = DS.Tables("Emp_B").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("Emp_B").Rows.Count - 1
                    ' Code1/Name1, Code2/Name2 and Code3/Name3 are quoted pairs, each after its
                    ' numeric NumCode. SQty, SMonth, SWeek, SYear, SSum and SPaid all go through
                    ' Val.
                    strSQL = "[Number], [Date], [NumRec1], [NumRec2], [NoInv], [SQty], [SMonth], [SWeek], [SYear], [SSum], [SPaid], [NumCode1], [Code1], [Name1], [NumCode2], [Code2], [Name2], [NumCode3], [Code3], [Name3], [Note], [UserName], [LastDate]"
                    ' NoInv is quoted text although it sits among numeric columns. Date and
                    ' LastDate are the only values that can raise on NULL.
                    strValue = Val(DS.Tables("Emp_B").Rows(i).Item("Number").ToString) & ", '" & Format(CDate(DS.Tables("Emp_B").Rows(i).Item("Date").ToString), "yyyy-MM-dd") & "', " & Val(DS.Tables("Emp_B").Rows(i).Item("NumRec1").ToString) & ", " & Val(DS.Tables("Emp_B").Rows(i).Item("NumRec2").ToString) & ", '" & DS.Tables("Emp_B").Rows(i).Item("NoInv").ToString & "', " & Val(DS.Tables("Emp_B").Rows(i).Item("SQty").ToString) & ", " & Val(DS.Tables("Emp_B").Rows(i).Item("SMonth").ToString) & ", " & Val(DS.Tables("Emp_B").Rows(i).Item("SWeek").ToString) & ", " & Val(DS.Tables("Emp_B").Rows(i).Item("SYear").ToString) & ", " & Val(DS.Tables("Emp_B").Rows(i).Item("SSum").ToString) & ", " & Val(DS.Tables("Emp_B").Rows(i).Item("SPaid").ToString) & ", " & Val(DS.Tables("Emp_B").Rows(i).Item("NumCode1").ToString) & ", '" & DS.Tables("Emp_B").Rows(i).Item("Code1").ToString & "', '" & DS.Tables("Emp_B").Rows(i).Item("Name1").ToString & "', " & Val(DS.Tables("Emp_B").Rows(i).Item("NumCode2").ToString) & ", '" & DS.Tables("Emp_B").Rows(i).Item("Code2").ToString & "', '" & DS.Tables("Emp_B").Rows(i).Item("Name2").ToString & "', " & Val(DS.Tables("Emp_B").Rows(i).Item("NumCode3").ToString) & ", '" & DS.Tables("Emp_B").Rows(i).Item("Code3").ToString & "', '" & DS.Tables("Emp_B").Rows(i).Item("Name3").ToString & "', '" & DS.Tables("Emp_B").Rows(i).Item("Note").ToString & "', '" & DS.Tables("Emp_B").Rows(i).Item("UserName").ToString & "', '" & Format(CDate(DS.Tables("Emp_B").Rows(i).Item("LastDate").ToString), "yyyy-MM-dd") & "'"
                    ' Each Emp_B row is inserted after its Date and LastDate have both converted.
                    SQLite_Data_Insert("Emp_B", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                ' This commits Emp_B before Emp_C is read.
                SQLiteCmd.ExecuteNonQuery()

                DS.Clear()

                'Rep C
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Emp_C]", GSQLConnection)
                    Adapt.Fill(DS, "Emp_C")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Emp_C]", AccessConnection)
                    AAdapt.Fill(DS, "Emp_C")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Emp_C", MySQLConnection)
                    MAdapt.Fill(DS, "Emp_C")
                End If
                EscapeTextColumns(DS.Tables("Emp_C"))
                FrmMain.Bar1.Maximum = DS.Tables("Emp_C").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("Emp_C").Rows.Count - 1
                    ' Money, RMoney, CCode, Customer and Note are quoted. Every other column, from
                    ' SRate to Rased2, goes through Val.
                    strSQL = "[Number], [NumP], [Money], [RMoney], [SolM], [NCustomer], [CCode], [Customer], [SRate], [SHour], [SPaid], [Wages], [Extra], [Rased1], [Rased2], [Note]"
                    ' Emp_C has no date or flag column, so NULL cells never raise here.
                    strValue = Val(DS.Tables("Emp_C").Rows(i).Item("Number").ToString) & ", " & Val(DS.Tables("Emp_C").Rows(i).Item("NumP").ToString) & ", '" & DS.Tables("Emp_C").Rows(i).Item("Money").ToString & "', '" & DS.Tables("Emp_C").Rows(i).Item("RMoney").ToString & "', " & Val(DS.Tables("Emp_C").Rows(i).Item("SolM").ToString) & ", " & Val(DS.Tables("Emp_C").Rows(i).Item("NCustomer").ToString) & ", '" & DS.Tables("Emp_C").Rows(i).Item("CCode").ToString & "', '" & DS.Tables("Emp_C").Rows(i).Item("Customer").ToString & "', " & Val(DS.Tables("Emp_C").Rows(i).Item("SRate").ToString) & ", " & Val(DS.Tables("Emp_C").Rows(i).Item("SHour").ToString) & ", " & Val(DS.Tables("Emp_C").Rows(i).Item("SPaid").ToString) & ", " & Val(DS.Tables("Emp_C").Rows(i).Item("Wages").ToString) & ", " & Val(DS.Tables("Emp_C").Rows(i).Item("Extra").ToString) & ", " & Val(DS.Tables("Emp_C").Rows(i).Item("Rased1").ToString) & ", " & Val(DS.Tables("Emp_C").Rows(i).Item("Rased2").ToString) & ", '" & DS.Tables("Emp_C").Rows(i).Item("Note").ToString & "'"
                    ' Emp_C rows are written with SP7 still showing the paths text set for Emp_A.
                    SQLite_Data_Insert("Emp_C", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()
                'Rep S

                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Emp_S]", GSQLConnection)
                    Adapt.Fill(DS, "Emp_S")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Emp_S]", AccessConnection)
                    AAdapt.Fill(DS, "Emp_S")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Emp_S", MySQLConnection)
                    MAdapt.Fill(DS, "Emp_S")
                End If
                EscapeTextColumns(DS.Tables("Emp_S"))
                FrmMain.Bar1.Maximum = DS.Tables("Emp_S").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                ' j counts Emp_S rows; there is no inner loop here.
                For j = 0 To DS.Tables("Emp_S").Rows.Count - 1
                    strSQL = "[Number], [Shift], [Hour1], [Hour2], [Times], [Hours], [Rate1], [Rate2], [Note], [UserName], [LastDate]"
                    ' Shift, Hour1, Hour2 and Hours are text and Rate1 and Rate2 are numbers; only
                    ' LastDate goes through CDate.
                    strValue = Val(DS.Tables("Emp_S").Rows(j).Item("Number").ToString) & ", '" & DS.Tables("Emp_S").Rows(j).Item("Shift").ToString & "', '" & DS.Tables("Emp_S").Rows(j).Item("Hour1").ToString & "', '" & DS.Tables("Emp_S").Rows(j).Item("Hour2").ToString & "', " & Val(DS.Tables("Emp_S").Rows(j).Item("Times").ToString) & ", '" & DS.Tables("Emp_S").Rows(j).Item("Hours").ToString & "', " & Val(DS.Tables("Emp_S").Rows(j).Item("Rate1").ToString) & ", " & Val(DS.Tables("Emp_S").Rows(j).Item("Rate2").ToString) & ", '" & DS.Tables("Emp_S").Rows(j).Item("Note").ToString & "', '" & DS.Tables("Emp_S").Rows(j).Item("UserName").ToString & "', '" & Format(CDate(DS.Tables("Emp_S").Rows(j).Item("LastDate").ToString), "yyyy-MM-dd") & "'"
                    ' Emp_S is the last table under the paths status text.
                    SQLite_Data_Insert("Emp_S", strSQL, strValue)
                    FrmMain.Bar1.Value = j + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Telephone Book
                If xLang = 0 Then
                    ' The telephone-book text covers the Phones table only. The next block sets
                    ' its own text.
                    FrmMain.SP7.Text = "جاري نسخ جدول دليل الهاتف"
                Else
                    FrmMain.SP7.Text = "Copying Telephone Book Table ..."
                End If

                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Phones]", GSQLConnection)
                    Adapt.Fill(DS, "Phones")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Phones]", AccessConnection)
                    AAdapt.Fill(DS, "Phones")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Phones", MySQLConnection)
                    MAdapt.Fill(DS, "Phones")
                End If
                EscapeTextColumns(DS.Tables("Phones"))
                FrmMain.Bar1.Maximum = DS.Tables("Phones").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("Phones").Rows.Count - 1
                    ' The column Palce appears under that exact spelling in both the list and the
                    ' value lookup. It must exist under the same name in the source and in
                    ' Backup.db.
                    strSQL = "[Number], [Code], [FirstName], [LastName], [Father], [Mother], [Palce], [Birthday], [DateBegin], [DateEnd], [Nationality], [Phone1], [Phone2], [Phone3], [Fax], [EMail], [Web], [Addr1], [Addr2], [Addr3], [Addr4], [Addr5], [Addr6], [Job], [Mark], [ByName], [Note], [UserName], [LastDate]"
                    ' Birthday, DateBegin and DateEnd are copied as quoted ToString text, unlike
                    ' LastDate. They keep the source formatting and accept NULL as ''.
                    strValue = Val(DS.Tables("Phones").Rows(i).Item("Number").ToString) & ", '" & DS.Tables("Phones").Rows(i).Item("Code").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("FirstName").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("LastName").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("Father").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("Mother").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("Palce").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("Birthday").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("DateBegin").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("DateEnd").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("Nationality").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("Phone1").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("Phone2").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("Phone3").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("Fax").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("EMail").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("Web").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("Addr1").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("Addr2").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("Addr3").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("Addr4").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("Addr5").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("Addr6").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("Job").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("Mark").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("ByName").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("Note").ToString & "', '" & DS.Tables("Phones").Rows(i).Item("UserName").ToString & "', '" & Format(CDate(DS.Tables("Phones").Rows(i).Item("LastDate").ToString), "yyyy-MM-dd") & "'"
                    ' Phones rows are inserted with three of their four date-like columns as plain
                    ' quoted text.
                    SQLite_Data_Insert("Phones", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'private_operations
                If xLang = 0 Then
                    ' This text stays on SP7 through Constants, Others, Users, Emp_Users, List and
                    ' Panel, because none of those blocks sets SP7.
                    FrmMain.SP7.Text = "جاري نسخ جداول أذونات المستثمرين"
                Else
                    FrmMain.SP7.Text = "Copying Private Operations Tables ..."
                End If

                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Constants]", GSQLConnection)
                    Adapt.Fill(DS, "Constants")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Constants]", AccessConnection)
                    AAdapt.Fill(DS, "Constants")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Constants", MySQLConnection)
                    MAdapt.Fill(DS, "Constants")
                End If
                EscapeTextColumns(DS.Tables("Constants"))
                FrmMain.Bar1.Maximum = DS.Tables("Constants").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                ' i drives the rows and j the inner Check loop. They must stay distinct, because
                ' the inner For resets its own counter on every row.
                For i = 0 To DS.Tables("Constants").Rows.Count - 1
                    ' strField starts with Number and gains the forty Check columns in the loop.
                    ' It ends with ", ", so the fixed column list added afterwards continues it
                    ' directly.
                    strField = "[Number], "
                    ' Number is written first and followed by ", ", so the inner loop can append
                    ' flag values with no leading separator.
                    strValue = Val(DS.Tables("Constants").Rows(i).Item("Number").ToString) & ", "
                    ' Forty passes, j from 0 to 39, each add one column name and one flag value.
                    ' With R rows, 40 × R flag cells are read, and a NULL in any of them raises in
                    ' CBool.
                    For j = 0 To 39
                        ' Str puts a leading space before a non-negative number, so Trim is
                        ' needed. For j = 7, Str gives " 7" and the column becomes [Check7]. The
                        ' value side reads "Check" & j, and & adds no space, so both sides run
                        ' from Check0 to Check39.
                        strField = strField & "[Check" & Trim(Str(j)) & "], "
                        ' Each flag is wrapped as 'True' or 'False' and followed by ", ". After
                        ' Check39 the string therefore ends ready for the Stock value appended
                        ' below.
                        strValue = strValue & "'" & CBool(DS.Tables("Constants").Rows(i).Item("Check" & j).ToString) & "', "
                    Next
                    ' Final column order is Number, Check0…Check39, then the fixed list here. The
                    ' value string continues in the same order from the Check flags through
                    ' SDataBase. SGroup is written without brackets, which SQLite accepts for a
                    ' name that is not a keyword.
                    strSQL = strField & "[Stock], SGroup , [Kind], [Money], [SalePrice], [SalePriceE], [PurPrice], [PurPriceE], [Code1], [Name1], [Code2], [Name2], [Code3], [Name3], [Code4], [Name4], [Code5], [Name5], [Code6], [Name6], [Code7], [Name7], [Code8], [Name8], [Code9], [Name9], [Code10], [Name10], [Code11], [Name11], [Code12], [Name12], [Code13], [Name13], [Code14], [Name14], [NumCode1], [NumCode2], [NumCode3], [NumCode4], [NumCode5], [NumCode6], [NumCode7], [NumCode8], [NumCode9], [NumCode10], [NumCode11], [NumCode12], [NumCode13], [NumCode14], [UserName], [Title1], [Title2], [Title3], [Digits], [SDataBase]"
                    ' Stock through Name14 are quoted. NumCode1 to NumCode14 and Digits go through
                    ' Val. UserName sits between NumCode14 and Title1, in the same place as in the
                    ' column list. Constants has no date column, so only the Check flags can raise
                    ' on NULL.
                    strValue = strValue & "'" & DS.Tables("Constants").Rows(i).Item("Stock").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("SGroup").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Kind").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Money").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("SalePrice").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("SalePriceE").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("PurPrice").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("PurPriceE").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Code1").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Name1").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Code2").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Name2").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Code3").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Name3").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Code4").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Name4").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Code5").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Name5").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Code6").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Name6").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Code7").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Name7").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Code8").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Name8").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Code9").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Name9").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Code10").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Name10").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Code11").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Name11").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Code12").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Name12").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Code13").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Name13").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Code14").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Name14").ToString & "', " & Val(DS.Tables("Constants").Rows(i).Item("NumCode1").ToString) & ", " & Val(DS.Tables("Constants").Rows(i).Item("NumCode2").ToString) & ", " & Val(DS.Tables("Constants").Rows(i).Item("NumCode3").ToString) & ", " & Val(DS.Tables("Constants").Rows(i).Item("NumCode4").ToString) & ", " & Val(DS.Tables("Constants").Rows(i).Item("NumCode5").ToString) & ", " & Val(DS.Tables("Constants").Rows(i).Item("NumCode6").ToString) & ", " & Val(DS.Tables("Constants").Rows(i).Item("NumCode7").ToString) & ", " & Val(DS.Tables("Constants").Rows(i).Item("NumCode8").ToString) & ", " & Val(DS.Tables("Constants").Rows(i).Item("NumCode9").ToString) & ", " & Val(DS.Tables("Constants").Rows(i).Item("NumCode10").ToString) & ", " & Val(DS.Tables("Constants").Rows(i).Item("NumCode11").ToString) & ", " & Val(DS.Tables("Constants").Rows(i).Item("NumCode12").ToString) & ", " & Val(DS.Tables("Constants").Rows(i).Item("NumCode13").ToString) & ", " & Val(DS.Tables("Constants").Rows(i).Item("NumCode14").ToString) & ", '" & DS.Tables("Constants").Rows(i).Item("UserName").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Title1").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Title2").ToString & "', '" & DS.Tables("Constants").Rows(i).Item("Title3").ToString & "', " & Val(DS.Tables("Constants").Rows(i).Item("Digits").ToString) & ", '" & DS.Tables("Constants").Rows(i).Item("SDataBase").ToString & "'"
                    ' strSQL here is the full column list built from strField plus the fixed
                    ' names, and strValue is the matching value list.
                    SQLite_Data_Insert("Constants", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Others]", GSQLConnection)
                    Adapt.Fill(DS, "Others")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Others]", AccessConnection)
                    AAdapt.Fill(DS, "Others")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Others", MySQLConnection)
                    MAdapt.Fill(DS, "Others")
                End If
                EscapeTextColumns(DS.Tables("Others"))
                FrmMain.Bar1.Maximum = DS.Tables("Others").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                ' j counts Others rows; no inner loop uses it.
                For j = 0 To DS.Tables("Others").Rows.Count - 1
                    ' Number plus Text01 to Text20 gives 21 columns. The names up to Text09 carry
                    ' a leading zero and must be written exactly this way.
                    strSQL = "[Number], [Text01], [Text02], [Text03], [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10], [Text11], [Text12], [Text13], [Text14], [Text15], [Text16], [Text17], [Text18], [Text19], [Text20]"
                    ' All twenty Text columns are quoted text, so no value in Others can raise on
                    ' NULL.
                    strValue = Val(DS.Tables("Others").Rows(j).Item("Number").ToString) & ", '" & DS.Tables("Others").Rows(j).Item("Text01").ToString & "', '" & DS.Tables("Others").Rows(j).Item("Text02").ToString & "', '" & DS.Tables("Others").Rows(j).Item("Text03").ToString & "', '" & DS.Tables("Others").Rows(j).Item("Text04").ToString & "', '" & DS.Tables("Others").Rows(j).Item("Text05").ToString & "', '" & DS.Tables("Others").Rows(j).Item("Text06").ToString & "', '" & DS.Tables("Others").Rows(j).Item("Text07").ToString & "', '" & DS.Tables("Others").Rows(j).Item("Text08").ToString & "', '" & DS.Tables("Others").Rows(j).Item("Text09").ToString & "', '" & DS.Tables("Others").Rows(j).Item("Text10").ToString & "', '" & DS.Tables("Others").Rows(j).Item("Text11").ToString & "', '" & DS.Tables("Others").Rows(j).Item("Text12").ToString & "', '" & DS.Tables("Others").Rows(j).Item("Text13").ToString & "', '" & DS.Tables("Others").Rows(j).Item("Text14").ToString & "', '" & DS.Tables("Others").Rows(j).Item("Text15").ToString & "', '" & DS.Tables("Others").Rows(j).Item("Text16").ToString & "', '" & DS.Tables("Others").Rows(j).Item("Text17").ToString & "', '" & DS.Tables("Others").Rows(j).Item("Text18").ToString & "', '" & DS.Tables("Others").Rows(j).Item("Text19").ToString & "', '" & DS.Tables("Others").Rows(j).Item("Text20").ToString & "'"
                    ' Every Others value apart from Number is quoted text. A row goes in even if
                    ' all twenty Text cells are NULL.
                    SQLite_Data_Insert("Others", strSQL, strValue)
                    FrmMain.Bar1.Value = j + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Users]", GSQLConnection)
                    Adapt.Fill(DS, "Users")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Users]", AccessConnection)
                    AAdapt.Fill(DS, "Users")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Users", MySQLConnection)
                    MAdapt.Fill(DS, "Users")
                End If
                EscapeTextColumns(DS.Tables("Users"))
                FrmMain.Bar1.Maximum = DS.Tables("Users").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                ' l is the row counter because i is taken by the inner U1…U169 loop; the two
                ' counters must stay distinct.
                For l = 0 To DS.Tables("Users").Rows.Count - 1
                    ' Both builders are reset for each row. Without this, every row would also
                    ' carry the previous rows' U columns, and the lists would keep growing.
                    strField = ""
                    strValue = ""
                    ' In this block strSQL holds values, not columns. It starts with the Net and
                    ' Code flags and then gains U1 to U169, while strField holds the matching
                    ' column names. Each piece starts with ", ", so both join directly after
                    ' PassWord in the call below.
                    strSQL = ", '" & CBool(DS.Tables("Users").Rows(l).Item("Net").ToString) & "', '" & CBool(DS.Tables("Users").Rows(l).Item("Code").ToString) & "'"
                    ' One pass per flag column, from U1 to U169. Ten users mean 1,690 CBool calls
                    ' for this loop alone.
                    For i = 1 To 169
                        ' For i = 1, the loop adds ", [U1]" to strField and the U1 flag, for
                        ' example ", 'True'", to strSQL. A NULL in any of the 169 flags raises in
                        ' CBool and stops the backup.
                        strSQL = strSQL & ", '" & CBool(DS.Tables("Users").Rows(l).Item("U" & Trim(Str(i))).ToString) & "'"
                        ' The column name is built in the same pass as its value, so [Un] and the
                        ' Un flag always land at matching positions.
                        strField = strField & ", [U" & Trim(Str(i)) & "]"
                    Next
                    ' Values go in this order: Number through Val, UserName and PassWord as quoted
                    ' text, then Net, Code and U1…U169 from strSQL. The column list is written
                    ' inline in the same order; any new column must be added at the same position
                    ' on both sides.
                    SQLite_Data_Insert("Users", "[Number], [UserName], [PassWord], [Net], [Code]" & strField, Val(DS.Tables("Users").Rows(l).Item("Number").ToString) & ", '" & DS.Tables("Users").Rows(l).Item("UserName").ToString & "', '" & DS.Tables("Users").Rows(l).Item("PassWord").ToString & "'" & strSQL)
                    ' l drives the bar, not i, because i holds 170 after the inner loop ends.
                    FrmMain.Bar1.Value = l + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Emp_Users]", GSQLConnection)
                    Adapt.Fill(DS, "Emp_Users")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Emp_Users]", AccessConnection)
                    AAdapt.Fill(DS, "Emp_Users")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Emp_Users", MySQLConnection)
                    MAdapt.Fill(DS, "Emp_Users")
                End If
                EscapeTextColumns(DS.Tables("Emp_Users"))
                FrmMain.Bar1.Maximum = DS.Tables("Emp_Users").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                ' n counts rows because i is used by the inner U1…U100 loop.
                For n = 0 To DS.Tables("Emp_Users").Rows.Count - 1
                    ' The column builder is reset for each row, for the same reason as in the
                    ' Users block.
                    strField = ""
                    strValue = ""
                    ' Emp_Users has U1 to U100, while Users goes to U169. This upper bound must
                    ' match the U columns in both the source table and Backup.db.
                    For i = 1 To 100
                        ' A NULL in any of these hundred flags raises in CBool and stops the
                        ' backup at this row.
                        strValue = strValue & ", '" & CBool(DS.Tables("Emp_Users").Rows(n).Item("U" & Trim(Str(i))).ToString) & "'"
                        strField = strField & ", [U" & Trim(Str(i)) & "]"
                    Next
                    ' For Number 4 with U1 True and U2 False, the values start "4, 'True',
                    ' 'False'". strValue begins with ", ", so it joins straight after the number.
                    SQLite_Data_Insert("Emp_Users", "[Number]" & strField, Val(DS.Tables("Emp_Users").Rows(n).Item("Number").ToString) & strValue)
                    ' n drives the bar because i holds 101 once the inner loop finishes.
                    FrmMain.Bar1.Value = n + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'List
                If DatabaseType = DBType.SqlServer Then
                    ' List is the only table read with ORDER BY. Its rows reach SQLite sorted by
                    ' Table_Number and then Serial_Number and are inserted in that order.
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [List] Order By Table_Number, Serial_Number", GSQLConnection)
                    Adapt.Fill(DS, "List")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [List] Order By Table_Number, Serial_Number", AccessConnection)
                    AAdapt.Fill(DS, "List")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM List Order By Table_Number, Serial_Number", MySQLConnection)
                    MAdapt.Fill(DS, "List")
                End If
                EscapeTextColumns(DS.Tables("List"))
                FrmMain.Bar1.Maximum = DS.Tables("List").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                ' Rows arrive sorted by the ORDER BY, so SQLite receives the List entries for each
                ' Table_Number together, in Serial_Number order.
                For i = 0 To DS.Tables("List").Rows.Count - 1
                    ' List has no Number column. Table_Number and Serial_Number lead the row, the
                    ' same two columns the read sorts by.
                    strSQL = "[Table_Number], [Serial_Number], [Field_Name], [Field_Caption1], [Field_Caption2], [Field_Width], [Def_Field_Caption2], [Def_Field_Width], [Field_Type]"
                    ' Field_Width and Def_Field_Width are numeric and the rest are text. There is
                    ' no date or flag, so List rows cannot raise on NULL.
                    strValue = Val(DS.Tables("List").Rows(i).Item("Table_Number").ToString) & ", " & Val(DS.Tables("List").Rows(i).Item("Serial_Number").ToString) & ", '" & DS.Tables("List").Rows(i).Item("Field_Name").ToString & "', '" & DS.Tables("List").Rows(i).Item("Field_Caption1").ToString & "', '" & DS.Tables("List").Rows(i).Item("Field_Caption2").ToString & "', " & Val(DS.Tables("List").Rows(i).Item("Field_Width").ToString) & ", '" & DS.Tables("List").Rows(i).Item("Def_Field_Caption2").ToString & "', " & Val(DS.Tables("List").Rows(i).Item("Def_Field_Width").ToString) & ", '" & DS.Tables("List").Rows(i).Item("Field_Type").ToString & "'"
                    ' List values contain no date or flag, so a List row can fail only in
                    ' SQLite_Data_Insert itself.
                    SQLite_Data_Insert("List", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Panel
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Panel]", GSQLConnection)
                    Adapt.Fill(DS, "Panel")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Panel]", AccessConnection)
                    AAdapt.Fill(DS, "Panel")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Panel", MySQLConnection)
                    MAdapt.Fill(DS, "Panel")
                End If
                EscapeTextColumns(DS.Tables("Panel"))
                FrmMain.Bar1.Maximum = DS.Tables("Panel").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                For i = 0 To DS.Tables("Panel").Rows.Count - 1
                    ' Panel has six columns. SDesc and Type are quoted, and Alert is numeric.
                    strSQL = "[Number], [SDesc], [Type], [Alert], [SAlert], [Date]"
                    ' Alert goes in as a number and SAlert as text. Date is the only CDate column,
                    ' so a NULL Date stops the backup.
                    strValue = Val(DS.Tables("Panel").Rows(i).Item("Number").ToString) & ", '" & DS.Tables("Panel").Rows(i).Item("SDesc").ToString & "', '" & DS.Tables("Panel").Rows(i).Item("Type").ToString & "', " & Val(DS.Tables("Panel").Rows(i).Item("Alert").ToString) & ", '" & DS.Tables("Panel").Rows(i).Item("SAlert").ToString & "', '" & Format(CDate(DS.Tables("Panel").Rows(i).Item("Date").ToString), "yyyy-MM-dd") & "'"
                    ' Each Panel row is inserted once its Date has converted.
                    SQLite_Data_Insert("Panel", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1

                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Materials
                If xLang = 0 Then
                    ' This text stays on SP7 through Stock_A, Stock_B and Stock_C, because the
                    ' next two blocks set no status.
                    FrmMain.SP7.Text = "جاري نسخ جداول المواد"
                Else
                    FrmMain.SP7.Text = "Copying Products Tables ..."
                End If

                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_A]", GSQLConnection)
                    Adapt.Fill(DS, "Stock_A")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_A]", AccessConnection)
                    AAdapt.Fill(DS, "Stock_A")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_A", MySQLConnection)
                    MAdapt.Fill(DS, "Stock_A")
                End If
                EscapeTextColumns(DS.Tables("Stock_A"))
                FrmMain.Bar1.Maximum = DS.Tables("Stock_A").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                ' i counts Stock_A rows. The block has no inner loop.
                For i = 0 To DS.Tables("Stock_A").Rows.Count - 1
                    ' SGroup is the one unbracketed column, as in Constants. Here Gift is numeric
                    ' through Val, while ACC_A writes Gift as a CBool flag.
                    strSQL = "[Number], [Code], [NameA], [NameE], [NoPec], [NoPecE], [Gather], [FileName], [GNum], [GCode], SGroup , [Quality], [Mensure], [Source], [Place], [Maker], [Color], [Origin], [Style], [Type1], [Type2], [Serial1], [Serial2], [NumType], [DefType], [NumLow], [NumHigh], [FNum1], [FNum2], [NumIn1], [NumIn2], [NumOut1], [NumOut2], [NumNow1], [NumNow2], [UFNum1], [UFNum2], [UNumIn1], [UNumIn2], [UNumOut1], [UNumOut2], [UNumNow1], [UNumNow2], [NH], [VAT], [Gift], [NumG], [CodeG], [TypeG1], [NumT], [TypeG2], [Money], [RMoney], [NoTK], [NoTKE], [Pur01], [Pur02], [Pur03], [Pur04], [Pur05], [Pur06], [Pur11], [Pur12], [Pur13], [Pur14], [Pur15], [Pur16], [PurF11], [PurF12], [PurF21], [PurF22], [Sale01], [Sale02], [Sale03], [Sale04], [Sale05], [Sale06], [Sale11], [Sale12], [Sale13], [Sale14], [Sale15], [Sale16], [LSale1], [OSale1], [WSale1], [ASale1], [LSale2], [OSale2], [WSale2], [ASale2], [Rased1], [Rased2], [SolRet], [Note], [SP], [SSelect], [UserName], [LastDate]"
                    ' Gather, DefType and SP are the flags and LastDate is the only date. With
                    ' about a hundred columns, any column added or removed must change the list
                    ' above and this string at the same position.
                    strValue = Val(DS.Tables("Stock_A").Rows(i).Item("Number").ToString) & ", '" & DS.Tables("Stock_A").Rows(i).Item("Code").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("NameA").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("NameE").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("NoPec").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("NoPecE").ToString & "', '" & CBool(DS.Tables("Stock_A").Rows(i).Item("Gather").ToString) & "', '" & DS.Tables("Stock_A").Rows(i).Item("FileName").ToString & "', " & Val(DS.Tables("Stock_A").Rows(i).Item("GNum").ToString) & ", '" & DS.Tables("Stock_A").Rows(i).Item("GCode").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("SGroup").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("Quality").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("Mensure").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("Source").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("Place").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("Maker").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("Color").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("Origin").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("Style").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("Type1").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("Type2").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("Serial1").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("Serial2").ToString & "', " & Val(DS.Tables("Stock_A").Rows(i).Item("NumType").ToString) & ", '" & CBool(DS.Tables("Stock_A").Rows(i).Item("DefType").ToString) & "', " & Val(DS.Tables("Stock_A").Rows(i).Item("NumLow").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("NumHigh").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("FNum1").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("FNum2").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("NumIn1").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("NumIn2").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("NumOut1").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("NumOut2").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("NumNow1").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("NumNow2").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("UFNum1").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("UFNum2").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("UNumIn1").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("UNumIn2").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("UNumOut1").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("UNumOut2").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("UNumNow1").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("UNumNow2").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("NH").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("VAT").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Gift").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("NumG").ToString) & ", '" & DS.Tables("Stock_A").Rows(i).Item("CodeG").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("TypeG1").ToString & "', " & Val(DS.Tables("Stock_A").Rows(i).Item("NumT").ToString) & ", '" & DS.Tables("Stock_A").Rows(i).Item("TypeG2").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("Money").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("RMoney").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("NoTK").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("NoTKE").ToString & "', " & Val(DS.Tables("Stock_A").Rows(i).Item("Pur01").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Pur02").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Pur03").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Pur04").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Pur05").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Pur06").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Pur11").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Pur12").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Pur13").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Pur14").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Pur15").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Pur16").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("PurF11").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("PurF12").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("PurF21").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("PurF22").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Sale01").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Sale02").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Sale03").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Sale04").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Sale05").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Sale06").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Sale11").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Sale12").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Sale13").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Sale14").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Sale15").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Sale16").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("LSale1").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("OSale1").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("WSale1").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("ASale1").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("LSale2").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("OSale2").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("WSale2").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("ASale2").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Rased1").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("Rased2").ToString) & ", " & Val(DS.Tables("Stock_A").Rows(i).Item("SolRet").ToString) & ", '" & DS.Tables("Stock_A").Rows(i).Item("Note").ToString & "', '" & CBool(DS.Tables("Stock_A").Rows(i).Item("SP").ToString) & "', '" & DS.Tables("Stock_A").Rows(i).Item("SSelect").ToString & "', '" & DS.Tables("Stock_A").Rows(i).Item("UserName").ToString & "', '" & Format(CDate(DS.Tables("Stock_A").Rows(i).Item("LastDate").ToString), "yyyy-MM-dd") & "'"
                    ' A Stock_A row reaches SQLite only after its three flags and its LastDate
                    ' have all converted.
                    SQLite_Data_Insert("Stock_A", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_B]", GSQLConnection)
                    Adapt.Fill(DS, "Stock_B")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_B]", AccessConnection)
                    AAdapt.Fill(DS, "Stock_B")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_B", MySQLConnection)
                    MAdapt.Fill(DS, "Stock_B")
                End If
                EscapeTextColumns(DS.Tables("Stock_B"))
                FrmMain.Bar1.Maximum = DS.Tables("Stock_B").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                ' n is reused here. The Emp_Users loop has finished with it, and For sets it back
                ' to 0.
                For n = 0 To DS.Tables("Stock_B").Rows.Count - 1
                    ' Stock_B repeats Stock_A's FNum, NumIn, NumOut and NumNow columns and their
                    ' U-prefixed forms, then the Pur, Sale, Rased and SolRet columns. It lacks the
                    ' NH to NoTKE group that Stock_A places between them. Only Code, Stock,
                    ' Mensure and Color are text.
                    strSQL = "[Number], [Code], [Stock], [Mensure], [Color], [FNum1], [FNum2], [NumIn1], [NumIn2], [NumOut1], [NumOut2], [NumNow1], [NumNow2], [UFNum1], [UFNum2], [UNumIn1], [UNumIn2], [UNumOut1], [UNumOut2], [UNumNow1], [UNumNow2], [Pur01], [Pur02], [Pur03], [Pur04], [Pur05], [Pur06], [Pur11], [Pur12], [Pur13], [Pur14], [Pur15], [Pur16], [PurF11], [PurF12], [PurF21], [PurF22], [Sale01], [Sale02], [Sale03], [Sale04], [Sale05], [Sale06], [Sale11], [Sale12], [Sale13], [Sale14], [Sale15], [Sale16], [LSale1], [OSale1], [WSale1], [ASale1], [LSale2], [OSale2], [WSale2], [ASale2], [Rased1], [Rased2], [SolRet]"
                    ' Every column from FNum1 onward is numeric, so NULL stock figures become 0
                    ' rather than raising. The string ends on SolRet without a closing quote.
                    strValue = Val(DS.Tables("Stock_B").Rows(n).Item("Number").ToString) & ", '" & DS.Tables("Stock_B").Rows(n).Item("Code").ToString & "', '" & DS.Tables("Stock_B").Rows(n).Item("Stock").ToString & "', '" & DS.Tables("Stock_B").Rows(n).Item("Mensure").ToString & "', '" & DS.Tables("Stock_B").Rows(n).Item("Color").ToString & "', " & Val(DS.Tables("Stock_B").Rows(n).Item("FNum1").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("FNum2").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("NumIn1").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("NumIn2").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("NumOut1").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("NumOut2").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("NumNow1").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("NumNow2").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("UFNum1").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("UFNum2").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("UNumIn1").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("UNumIn2").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("UNumOut1").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("UNumOut2").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("UNumNow1").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("UNumNow2").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Pur01").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Pur02").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Pur03").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Pur04").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Pur05").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Pur06").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Pur11").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Pur12").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Pur13").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Pur14").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Pur15").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Pur16").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("PurF11").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("PurF12").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("PurF21").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("PurF22").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Sale01").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Sale02").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Sale03").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Sale04").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Sale05").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Sale06").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Sale11").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Sale12").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Sale13").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Sale14").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Sale15").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Sale16").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("LSale1").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("OSale1").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("WSale1").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("ASale1").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("LSale2").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("OSale2").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("WSale2").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("ASale2").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Rased1").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("Rased2").ToString) & ", " & Val(DS.Tables("Stock_B").Rows(n).Item("SolRet").ToString)
                    ' Stock_B has no flag or date, so its rows can fail only in SQLite_Data_Insert
                    ' itself.
                    SQLite_Data_Insert("Stock_B", strSQL, strValue)
                    FrmMain.Bar1.Value = n + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Stock_C
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_C]", GSQLConnection)
                    Adapt.Fill(DS, "Stock_C")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_C]", AccessConnection)
                    AAdapt.Fill(DS, "Stock_C")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_C", MySQLConnection)
                    MAdapt.Fill(DS, "Stock_C")
                End If
                EscapeTextColumns(DS.Tables("Stock_C"))
                FrmMain.Bar1.Maximum = DS.Tables("Stock_C").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("Stock_C").Rows.Count - 1
                    ' NumCode goes through Val before the quoted Code, the same numeric-then-text
                    ' pair used in other tables. Name, Mensure, Color and Type are quoted, and Qty
                    ' is numeric.
                    strSQL = "[Number], [NumCode], [Code], [Name], [Mensure], [Color], [Type], [Qty], [TPrice], [UPrice], [Total]"
                    ' TPrice is quoted text while UPrice and Total are numbers; the string ends on
                    ' Total without a quote.
                    strValue = Val(DS.Tables("Stock_C").Rows(i).Item("Number").ToString) & ", " & Val(DS.Tables("Stock_C").Rows(i).Item("NumCode").ToString) & ", '" & DS.Tables("Stock_C").Rows(i).Item("Code").ToString & "', '" & DS.Tables("Stock_C").Rows(i).Item("Name").ToString & "', '" & DS.Tables("Stock_C").Rows(i).Item("Mensure").ToString & "', '" & DS.Tables("Stock_C").Rows(i).Item("Color").ToString & "', '" & DS.Tables("Stock_C").Rows(i).Item("Type").ToString & "', " & Val(DS.Tables("Stock_C").Rows(i).Item("Qty").ToString) & ", '" & DS.Tables("Stock_C").Rows(i).Item("TPrice").ToString & "', " & Val(DS.Tables("Stock_C").Rows(i).Item("UPrice").ToString) & ", " & Val(DS.Tables("Stock_C").Rows(i).Item("Total").ToString)
                    ' Stock_C is the last table under the products status text.
                    SQLite_Data_Insert("Stock_C", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Stock_D
                'Materials Invoices
                If xLang = 0 Then
                    ' This text stays on SP7 through Stock_D, Stock_F, Stock_G, Stock_I, Stock_J,
                    ' Stock_L and Stock_M.
                    FrmMain.SP7.Text = "جاري نسخ جداول فواتير المواد"
                Else
                    FrmMain.SP7.Text = "Copying Product Invoices Tables ..."
                End If

                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_D]", GSQLConnection)
                    Adapt.Fill(DS, "Stock_D")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_D]", AccessConnection)
                    AAdapt.Fill(DS, "Stock_D")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_D", MySQLConnection)
                    MAdapt.Fill(DS, "Stock_D")
                End If
                EscapeTextColumns(DS.Tables("Stock_D"))
                FrmMain.Bar1.Maximum = DS.Tables("Stock_D").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("Stock_D").Rows.Count - 1
                    ' Eight columns: NumInv, UPrice and SolM are numeric, CodeA, CodeB, Money and
                    ' Type are quoted, and Date goes through CDate.
                    strSQL = "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]"
                    ' Stock_D has no Number column; NumInv leads the row, and Date is the only
                    ' value that can raise on NULL.
                    strValue = Val(DS.Tables("Stock_D").Rows(i).Item("NumInv").ToString) & ", '" & DS.Tables("Stock_D").Rows(i).Item("CodeA").ToString & "', '" & DS.Tables("Stock_D").Rows(i).Item("CodeB").ToString & "', '" & Format(CDate(DS.Tables("Stock_D").Rows(i).Item("Date").ToString), "yyyy-MM-dd") & "', " & Val(DS.Tables("Stock_D").Rows(i).Item("UPrice").ToString) & ", '" & DS.Tables("Stock_D").Rows(i).Item("Money").ToString & "', " & Val(DS.Tables("Stock_D").Rows(i).Item("SolM").ToString) & ", '" & DS.Tables("Stock_D").Rows(i).Item("Type").ToString & "'"
                    ' Stock_D rows go in with Date trimmed to yyyy-MM-dd, like the other
                    ' normalised dates.
                    SQLite_Data_Insert("Stock_D", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                DS.Clear()


                'Stock_F
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_F]", GSQLConnection)
                    Adapt.Fill(DS, "Stock_F")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_F]", AccessConnection)
                    AAdapt.Fill(DS, "Stock_F")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_F", MySQLConnection)
                    MAdapt.Fill(DS, "Stock_F")
                End If
                EscapeTextColumns(DS.Tables("Stock_F"))
                FrmMain.Bar1.Maximum = DS.Tables("Stock_F").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("Stock_F").Rows.Count - 1
                    ' Audit, SP and Send are the flags. NumInv and NumOrder are quoted text, while
                    ' PayTime, Payment and CPay go through Val.
                    strSQL = "[Number], [Date], [NumB], [NumInv], [NumOrder], [NumRec], [CodeInv], [NoInv], [NoInvE], [Total], [SolNet], [SolH], [SolOther], [SolD], [SolPay], [SolRet], [MVAT], [Discount], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [NCustomer], [CCode], [Customer], [TSale], [TSaleE], [TPay], [TPayE], [PayTime], [Note], [SalesMan], [Audit], [SP], [Send], [SSend], [SSendE], [Pay], [PayE], [Payment], [CPay], [FPay], [UserName], [LastDate]"
                    ' FPay goes through CDate as well as Date and LastDate, so all three must be
                    ' set in every Stock_F row.
                    strValue = Val(DS.Tables("Stock_F").Rows(i).Item("Number").ToString) & ", '" & Format(CDate(DS.Tables("Stock_F").Rows(i).Item("Date").ToString), "yyyy-MM-dd") & "', " & Val(DS.Tables("Stock_F").Rows(i).Item("NumB").ToString) & ", '" & DS.Tables("Stock_F").Rows(i).Item("NumInv").ToString & "', '" & DS.Tables("Stock_F").Rows(i).Item("NumOrder").ToString & "', " & Val(DS.Tables("Stock_F").Rows(i).Item("NumRec").ToString) & ", " & Val(DS.Tables("Stock_F").Rows(i).Item("CodeInv").ToString) & ", '" & DS.Tables("Stock_F").Rows(i).Item("NoInv").ToString & "', '" & DS.Tables("Stock_F").Rows(i).Item("NoInvE").ToString & "', " & Val(DS.Tables("Stock_F").Rows(i).Item("Total").ToString) & ", " & Val(DS.Tables("Stock_F").Rows(i).Item("SolNet").ToString) & ", " & Val(DS.Tables("Stock_F").Rows(i).Item("SolH").ToString) & ", " & Val(DS.Tables("Stock_F").Rows(i).Item("SolOther").ToString) & ", " & Val(DS.Tables("Stock_F").Rows(i).Item("SolD").ToString) & ", " & Val(DS.Tables("Stock_F").Rows(i).Item("SolPay").ToString) & ", " & Val(DS.Tables("Stock_F").Rows(i).Item("SolRet").ToString) & ", " & Val(DS.Tables("Stock_F").Rows(i).Item("MVAT").ToString) & ", " & Val(DS.Tables("Stock_F").Rows(i).Item("Discount").ToString) & ", '" & DS.Tables("Stock_F").Rows(i).Item("Money").ToString & "', '" & DS.Tables("Stock_F").Rows(i).Item("RMoney").ToString & "', " & Val(DS.Tables("Stock_F").Rows(i).Item("SolM").ToString) & ", " & Val(DS.Tables("Stock_F").Rows(i).Item("NumCode").ToString) & ", '" & DS.Tables("Stock_F").Rows(i).Item("Code").ToString & "', '" & DS.Tables("Stock_F").Rows(i).Item("Name").ToString & "', " & Val(DS.Tables("Stock_F").Rows(i).Item("NCustomer").ToString) & ", '" & DS.Tables("Stock_F").Rows(i).Item("CCode").ToString & "', '" & DS.Tables("Stock_F").Rows(i).Item("Customer").ToString & "', '" & DS.Tables("Stock_F").Rows(i).Item("TSale").ToString & "', '" & DS.Tables("Stock_F").Rows(i).Item("TSaleE").ToString & "', '" & DS.Tables("Stock_F").Rows(i).Item("TPay").ToString & "', '" & DS.Tables("Stock_F").Rows(i).Item("TPayE").ToString & "', " & Val(DS.Tables("Stock_F").Rows(i).Item("PayTime").ToString) & ", '" & DS.Tables("Stock_F").Rows(i).Item("Note").ToString & "', '" & DS.Tables("Stock_F").Rows(i).Item("SalesMan").ToString & "', '" & CBool(DS.Tables("Stock_F").Rows(i).Item("Audit").ToString) & "', '" & CBool(DS.Tables("Stock_F").Rows(i).Item("SP").ToString) & "', '" & CBool(DS.Tables("Stock_F").Rows(i).Item("Send").ToString) & "', '" & DS.Tables("Stock_F").Rows(i).Item("SSend").ToString & "', '" & DS.Tables("Stock_F").Rows(i).Item("SSendE").ToString & "', '" & DS.Tables("Stock_F").Rows(i).Item("Pay").ToString & "', '" & DS.Tables("Stock_F").Rows(i).Item("PayE").ToString & "', " & Val(DS.Tables("Stock_F").Rows(i).Item("Payment").ToString) & ", " & Val(DS.Tables("Stock_F").Rows(i).Item("CPay").ToString) & ", '" & Format(CDate(DS.Tables("Stock_F").Rows(i).Item("FPay").ToString), "yyyy-MM-dd") & "', '" & DS.Tables("Stock_F").Rows(i).Item("UserName").ToString & "', '" & Format(CDate(DS.Tables("Stock_F").Rows(i).Item("LastDate").ToString), "yyyy-MM-dd") & "'"
                    ' A Stock_F row is inserted only after its three dates and three flags have
                    ' all converted.
                    SQLite_Data_Insert("Stock_F", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Stock_G
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_G]", GSQLConnection)
                    Adapt.Fill(DS, "Stock_G")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_G]", AccessConnection)
                    AAdapt.Fill(DS, "Stock_G")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_G", MySQLConnection)
                    MAdapt.Fill(DS, "Stock_G")
                End If
                EscapeTextColumns(DS.Tables("Stock_G"))
                FrmMain.Bar1.Maximum = DS.Tables("Stock_G").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("Stock_G").Rows.Count - 1
                    ' Stock, SGroup, Serial and BarCode are quoted text, so a BarCode with leading
                    ' zeros keeps them. NumCode, Discount, VAT, Qty, UPrice, Total, TVAT and
                    ' SolRet go through Val.
                    strSQL = "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]"
                    ' Date1 and Date2 both go through CDate. Gather, the only flag, is the last
                    ' value and closes with a quote.
                    strValue = Val(DS.Tables("Stock_G").Rows(i).Item("Number").ToString) & ", " & Val(DS.Tables("Stock_G").Rows(i).Item("Num").ToString) & ", '" & DS.Tables("Stock_G").Rows(i).Item("Stock").ToString & "', '" & DS.Tables("Stock_G").Rows(i).Item("SGroup").ToString & "', " & Val(DS.Tables("Stock_G").Rows(i).Item("NumCode").ToString) & ", '" & DS.Tables("Stock_G").Rows(i).Item("Code").ToString & "', '" & DS.Tables("Stock_G").Rows(i).Item("Name").ToString & "', '" & DS.Tables("Stock_G").Rows(i).Item("Serial").ToString & "', '" & DS.Tables("Stock_G").Rows(i).Item("BarCode").ToString & "', '" & DS.Tables("Stock_G").Rows(i).Item("Note").ToString & "', '" & DS.Tables("Stock_G").Rows(i).Item("Mensure").ToString & "', '" & DS.Tables("Stock_G").Rows(i).Item("Color").ToString & "', '" & Format(CDate(DS.Tables("Stock_G").Rows(i).Item("Date1").ToString), "yyyy-MM-dd") & "', '" & Format(CDate(DS.Tables("Stock_G").Rows(i).Item("Date2").ToString), "yyyy-MM-dd") & "', '" & DS.Tables("Stock_G").Rows(i).Item("Type").ToString & "', '" & DS.Tables("Stock_G").Rows(i).Item("TypeE").ToString & "', " & Val(DS.Tables("Stock_G").Rows(i).Item("Discount").ToString) & ", " & Val(DS.Tables("Stock_G").Rows(i).Item("VAT").ToString) & ", " & Val(DS.Tables("Stock_G").Rows(i).Item("Qty").ToString) & ", " & Val(DS.Tables("Stock_G").Rows(i).Item("UPrice").ToString) & ", " & Val(DS.Tables("Stock_G").Rows(i).Item("Total").ToString) & ", " & Val(DS.Tables("Stock_G").Rows(i).Item("TVAT").ToString) & ", " & Val(DS.Tables("Stock_G").Rows(i).Item("SolRet").ToString) & ", '" & CBool(DS.Tables("Stock_G").Rows(i).Item("Gather").ToString) & "'"
                    ' Stock_G rows need both Date1 and Date2 set before they can be inserted.
                    SQLite_Data_Insert("Stock_G", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Stock_I
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_I]", GSQLConnection)
                    Adapt.Fill(DS, "Stock_I")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_I]", AccessConnection)
                    AAdapt.Fill(DS, "Stock_I")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_I", MySQLConnection)
                    MAdapt.Fill(DS, "Stock_I")
                End If
                EscapeTextColumns(DS.Tables("Stock_I"))
                FrmMain.Bar1.Maximum = DS.Tables("Stock_I").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("Stock_I").Rows.Count - 1
                    ' Stock_I has five columns: Number, Num, SDesc, Amount and Note.
                    strSQL = "[Number], [Num], [SDesc], [Amount], [Note]"
                    ' Number, Num and Amount go through Val, while SDesc and Note are quoted. With
                    ' no date or flag, NULL cells never raise here.
                    strValue = Val(DS.Tables("Stock_I").Rows(i).Item("Number").ToString) & ", " & Val(DS.Tables("Stock_I").Rows(i).Item("Num").ToString) & ", '" & DS.Tables("Stock_I").Rows(i).Item("SDesc").ToString & "', " & Val(DS.Tables("Stock_I").Rows(i).Item("Amount").ToString) & ", '" & DS.Tables("Stock_I").Rows(i).Item("Note").ToString & "'"
                    ' Stock_I rows go into their own transaction, opened just above.
                    SQLite_Data_Insert("Stock_I", strSQL, strValue)

                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Stock_J
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_J]", GSQLConnection)
                    Adapt.Fill(DS, "Stock_J")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_J]", AccessConnection)
                    AAdapt.Fill(DS, "Stock_J")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_J", MySQLConnection)
                    MAdapt.Fill(DS, "Stock_J")
                End If
                EscapeTextColumns(DS.Tables("Stock_J"))
                FrmMain.Bar1.Maximum = DS.Tables("Stock_J").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("Stock_J").Rows.Count - 1
                    ' Date is Stock_J's only CDate value, so a NULL Date is the one cell that can
                    ' stop this table.
                    strSQL = "[NumInv], [NumDoc], [NumCode], [Code], [CCode], [Date], [Payment], [Note]"
                    ' Stock_J has no Number column. NumInv, NumDoc, NumCode and Payment are
                    ' numbers, while Code, CCode and Note are text.
                    strValue = Val(DS.Tables("Stock_J").Rows(i).Item("NumInv").ToString) & ", " & Val(DS.Tables("Stock_J").Rows(i).Item("NumDoc").ToString) & ", " & Val(DS.Tables("Stock_J").Rows(i).Item("NumCode").ToString) & ", '" & DS.Tables("Stock_J").Rows(i).Item("Code").ToString & "', '" & DS.Tables("Stock_J").Rows(i).Item("CCode").ToString & "', '" & Format(CDate(DS.Tables("Stock_J").Rows(i).Item("Date").ToString), "yyyy-MM-dd") & "', " & Val(DS.Tables("Stock_J").Rows(i).Item("Payment").ToString) & ", '" & DS.Tables("Stock_J").Rows(i).Item("Note").ToString & "'"
                    ' Each Stock_J row is written once its Date has converted.
                    SQLite_Data_Insert("Stock_J", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Stock_L
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_L]", GSQLConnection)
                    Adapt.Fill(DS, "Stock_L")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_L]", AccessConnection)
                    AAdapt.Fill(DS, "Stock_L")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_L", MySQLConnection)
                    MAdapt.Fill(DS, "Stock_L")
                End If
                EscapeTextColumns(DS.Tables("Stock_L"))
                FrmMain.Bar1.Maximum = DS.Tables("Stock_L").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("Stock_L").Rows.Count - 1
                    ' This list is a subset of Stock_F's, in the same order. It lacks NumOrder,
                    ' CodeInv, SolOther, SolPay, SolRet, MVAT, the TSale and TPay texts, PayTime,
                    ' and the payment columns through FPay. NumInv is quoted text in both tables.
                    strSQL = "[Number], [Date], [NumB], [NumInv], [NumRec], [NoInv], [NoInvE], [Total], [SolNet], [SolH], [SolD], [Discount], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [NCustomer], [CCode], [Customer], [Note], [SalesMan], [Audit], [SP], [Send], [SSend], [SSendE], [UserName], [LastDate]"
                    ' Date and LastDate go through CDate, and Audit, SP and Send are flags; these
                    ' are the values that can stop the backup on NULL.
                    strValue = Val(DS.Tables("Stock_L").Rows(i).Item("Number").ToString) & ", '" & Format(CDate(DS.Tables("Stock_L").Rows(i).Item("Date").ToString), "yyyy-MM-dd") & "', " & Val(DS.Tables("Stock_L").Rows(i).Item("NumB").ToString) & ", '" & DS.Tables("Stock_L").Rows(i).Item("NumInv").ToString & "', " & Val(DS.Tables("Stock_L").Rows(i).Item("NumRec").ToString) & ", '" & DS.Tables("Stock_L").Rows(i).Item("NoInv").ToString & "', '" & DS.Tables("Stock_L").Rows(i).Item("NoInvE").ToString & "', " & Val(DS.Tables("Stock_L").Rows(i).Item("Total").ToString) & ", " & Val(DS.Tables("Stock_L").Rows(i).Item("SolNet").ToString) & ", " & Val(DS.Tables("Stock_L").Rows(i).Item("SolH").ToString) & ", " & Val(DS.Tables("Stock_L").Rows(i).Item("SolD").ToString) & ", " & Val(DS.Tables("Stock_L").Rows(i).Item("Discount").ToString) & ", '" & DS.Tables("Stock_L").Rows(i).Item("Money").ToString & "', '" & DS.Tables("Stock_L").Rows(i).Item("RMoney").ToString & "', " & Val(DS.Tables("Stock_L").Rows(i).Item("SolM").ToString) & ", " & Val(DS.Tables("Stock_L").Rows(i).Item("NumCode").ToString) & ", '" & DS.Tables("Stock_L").Rows(i).Item("Code").ToString & "', '" & DS.Tables("Stock_L").Rows(i).Item("Name").ToString & "', " & Val(DS.Tables("Stock_L").Rows(i).Item("NCustomer").ToString) & ", '" & DS.Tables("Stock_L").Rows(i).Item("CCode").ToString & "', '" & DS.Tables("Stock_L").Rows(i).Item("Customer").ToString & "', '" & DS.Tables("Stock_L").Rows(i).Item("Note").ToString & "', '" & DS.Tables("Stock_L").Rows(i).Item("SalesMan").ToString & "', '" & CBool(DS.Tables("Stock_L").Rows(i).Item("Audit").ToString) & "', '" & CBool(DS.Tables("Stock_L").Rows(i).Item("SP").ToString) & "', '" & CBool(DS.Tables("Stock_L").Rows(i).Item("Send").ToString) & "', '" & DS.Tables("Stock_L").Rows(i).Item("SSend").ToString & "', '" & DS.Tables("Stock_L").Rows(i).Item("SSendE").ToString & "', '" & DS.Tables("Stock_L").Rows(i).Item("UserName").ToString & "', '" & Format(CDate(DS.Tables("Stock_L").Rows(i).Item("LastDate").ToString), "yyyy-MM-dd") & "'"
                    ' A Stock_L row is inserted after its two dates and three flags have
                    ' converted.
                    SQLite_Data_Insert("Stock_L", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Stock_M
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_M]", GSQLConnection)
                    Adapt.Fill(DS, "Stock_M")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_M]", AccessConnection)
                    AAdapt.Fill(DS, "Stock_M")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_M", MySQLConnection)
                    MAdapt.Fill(DS, "Stock_M")
                End If
                EscapeTextColumns(DS.Tables("Stock_M"))
                FrmMain.Bar1.Maximum = DS.Tables("Stock_M").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("Stock_M").Rows.Count - 1
                    strSQL = "[Number], [Num], [Name], [Qty], [UPrice], [Total], [Note]"
                    ' Stock_M has no date or flag column, so NULL cells never raise here.
                    strValue = Val(DS.Tables("Stock_M").Rows(i).Item("Number").ToString) & ", " & Val(DS.Tables("Stock_M").Rows(i).Item("Num").ToString) & ", '" & DS.Tables("Stock_M").Rows(i).Item("Name").ToString & "', " & Val(DS.Tables("Stock_M").Rows(i).Item("Qty").ToString) & ", " & Val(DS.Tables("Stock_M").Rows(i).Item("UPrice").ToString) & ", " & Val(DS.Tables("Stock_M").Rows(i).Item("Total").ToString) & ", '" & DS.Tables("Stock_M").Rows(i).Item("Note").ToString & "'"
                    ' Stock_M is the last table under the product-invoices status text.
                    SQLite_Data_Insert("Stock_M", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Warehouses
                If xLang = 0 Then
                    ' The warehouses text covers only Stock_V; the next block sets its own.
                    FrmMain.SP7.Text = "جاري نسخ جدول المستودعات"
                Else
                    FrmMain.SP7.Text = "Copying Warehouses Tables ..."
                End If

                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_V]", GSQLConnection)
                    Adapt.Fill(DS, "Stock_V")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_V]", AccessConnection)
                    AAdapt.Fill(DS, "Stock_V")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_V", MySQLConnection)
                    MAdapt.Fill(DS, "Stock_V")
                End If
                EscapeTextColumns(DS.Tables("Stock_V"))
                FrmMain.Bar1.Maximum = DS.Tables("Stock_V").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("Stock_V").Rows.Count - 1
                    ' Six columns, with LastDate as the only CDate value.
                    strSQL = "[Number], [Code], [Name], [Note], [UserName], [LastDate]"
                    ' Stock_V and Stock_W share the same six columns, so their two blocks differ
                    ' only in the table name and the status text.
                    strValue = Val(DS.Tables("Stock_V").Rows(i).Item("Number").ToString) & ", '" & DS.Tables("Stock_V").Rows(i).Item("Code").ToString & "', '" & DS.Tables("Stock_V").Rows(i).Item("Name").ToString & "', '" & DS.Tables("Stock_V").Rows(i).Item("Note").ToString & "', '" & DS.Tables("Stock_V").Rows(i).Item("UserName").ToString & "', '" & Format(CDate(DS.Tables("Stock_V").Rows(i).Item("LastDate").ToString), "yyyy-MM-dd") & "'"
                    ' Stock_V rows go into Stock_V's own transaction.
                    SQLite_Data_Insert("Stock_V", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                DS.Clear()

                'Stock_W

                If xLang = 0 Then
                    ' The groups text is the last status set during the copy.
                    FrmMain.SP7.Text = "جاري نسخ جدول المجموعات"
                Else
                    FrmMain.SP7.Text = "Copying Groups Tables ..."
                End If

                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_W]", GSQLConnection)
                    Adapt.Fill(DS, "Stock_W")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_W]", AccessConnection)
                    AAdapt.Fill(DS, "Stock_W")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_W", MySQLConnection)
                    MAdapt.Fill(DS, "Stock_W")
                End If
                EscapeTextColumns(DS.Tables("Stock_W"))
                FrmMain.Bar1.Maximum = DS.Tables("Stock_W").Rows.Count
                SQLiteCmd = New SQLite.SQLiteCommand("begin", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()

                For i = 0 To DS.Tables("Stock_W").Rows.Count - 1
                    ' The list matches Stock_V's word for word; only the table name differs.
                    strSQL = "[Number], [Code], [Name], [Note], [UserName], [LastDate]"
                    ' Code, Name, Note and UserName are quoted, Number goes through Val, and
                    ' LastDate through CDate. LastDate is the one value that can raise on NULL.
                    strValue = Val(DS.Tables("Stock_W").Rows(i).Item("Number").ToString) & ", '" & DS.Tables("Stock_W").Rows(i).Item("Code").ToString & "', '" & DS.Tables("Stock_W").Rows(i).Item("Name").ToString & "', '" & DS.Tables("Stock_W").Rows(i).Item("Note").ToString & "', '" & DS.Tables("Stock_W").Rows(i).Item("UserName").ToString & "', '" & Format(CDate(DS.Tables("Stock_W").Rows(i).Item("LastDate").ToString), "yyyy-MM-dd") & "'"
                    ' This is the last SQLite_Data_Insert of the run.
                    SQLite_Data_Insert("Stock_W", strSQL, strValue)
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                SQLiteCmd = New SQLite.SQLiteCommand("end", SQLiteConnection)
                SQLiteCmd.ExecuteNonQuery()
                ' Stock_W is the last table. Once this line is reached, every table has been
                ' committed, and control passes to the Close after the Try.
                DS.Clear()
            Catch ex As Exception
                ' Any failure ends the copy here and skips the remaining tables: a Fill, a CDate
                ' or CBool conversion, an INSERT, or a ProgressBar value. Only ex.Message is
                ' shown. SP7 still holds the status text of the table group in progress, which is
                ' the only sign of where it stopped.
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, STitle)
            End Try
            ' This runs on both the normal path and after the Catch, because the Catch only shows
            ' the message and falls through. After an exception, the file keeps every table whose
            ' "end" already ran. Rows of the table being copied at that moment are rolled back by
            ' SQLite when the connection closes with its transaction still open. The tables after
            ' it receive no rows from this run.
            SQLiteConnection.Close()
            ' The cursor is restored whether the Try finished or ended in the Catch.
            FrmMain.Cursor = Cursors.Default
            ' The bar is hidden on both paths, so its last Value is not shown after the run.
            FrmMain.Bar1.Visible = False
            ' SP7 gets NameData back in place of the copy status, on both the normal and the error
            ' path.
            FrmMain.SP7.Text = NameData
            ' This box runs after the Try on every run that passed the Cancel test. A failed
            ' backup therefore shows the error box from the Catch first and this box after it.
            MessageBox.Show(LMessage(12), STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Doubles every single quote in the non-null String cells of the table, in place. This lets
    ''' text sit between '…' in the value lists built by BackUp_Database_SQLite without ending the
    ''' literal early. For example, it's becomes it''s, which SQLite stores as it's. Run it exactly
    ''' once per Fill: a second pass would turn it''s into it''''s, and SQLite would then keep two
    ''' quotes.
    ''' </summary>
    Private Sub EscapeTextColumns(ByVal table As DataTable)
        ' The outer loop visits each row and the inner loop each column, so the work is rows ×
        ' columns cell checks. A table of 1,000 rows and 50 columns makes 50,000 checks, of which
        ' only the non-null String cells are rewritten.
        For Each row As DataRow In table.Rows
            ' The column types are the .NET types the provider mapped each source field to during
            ' Fill. A source text field becomes String and is escaped, while a numeric or date
            ' field is not. Inside '…' literals SQLite needs only the doubled quote, so
            ' backslashes and other characters pass unchanged.
            For Each column As DataColumn In table.Columns
                ' Numeric, date and Boolean columns are skipped. In the value lists they pass
                ' through Val, Format or CBool, which yield numbers, yyyy-MM-dd text or
                ' True/False, none of which contain a quote. The IsNull test is needed because
                ' CStr on DBNull.Value raises InvalidCastException. Null cells stay null and later
                ' print as an empty string through ToString.
                If column.DataType Is GetType(String) AndAlso Not row.IsNull(column) Then
                    ' Only cell values change, never the row collection, so editing cells while
                    ' the For Each walks table.Rows does not disturb the enumeration. The doubled
                    ' text exists only in DS, and BackUp_Database_SQLite never writes DS back to
                    ' the source database.
                    row(column) = CStr(row(column)).Replace("'", "''")
                End If
            Next
        Next
    End Sub


End Module
