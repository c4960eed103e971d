' Copies the ticked tables between the program's own database (DataName) and a second database
' named in FileName, all from the Ok handler. The handler swaps DatabaseType with tDatabaseType,
' opens the t-prefixed connections on DataName and the plain connections on FileName.Text, then
' reads rows with the t-prefixed helpers into tDS. For the master tables, each row is matched
' against DS by a key column (Code, Ras or Name) before a record number goes to Add_To_Data;
' document tables go through Export_Stock_F and Export_ACC_D. RadioButton1 and RadioButton3 select
' different filter sets. Success or failure, the types are swapped back and the plain connection
' reopens on DataName; the shared Exporter flag mutes the checkbox handler in between.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Partial Public Class FrmExpE1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nothing runs unless the user answers Yes; the Exit Sub at the end keeps the No path from
    ''' falling into CmdOk_Err.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        ' A failed step stops the copy: CmdOk_Err keeps its message and resumes at CmdOk_Back, so
        ' the swap back and the reconnect at the end still run, and the user is told of the failure
        ' instead of a success.
        On Error GoTo CmdOk_Err
        ' One counter per loop, so an inner loop never reuses an index that an enclosing loop
        ' still needs.
        Dim i, j, o, t, u, v, w, x, y, z, aa, ab, ac As Integer
        ' An empty Failed means success at the final message; only CmdOk_Err fills it.
        Dim Failed As String = ""
        If MsgBox(LMessage(36), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            CmdServer.Enabled = False
            ' While Exporter is True, the shared checkbox handler returns at once, so it cannot
            ' re-enable the buttons disabled below before the final block enables them.
            Exporter = True
            ' Swaps the two type values through Mos. Example: DatabaseType 1 and tDatabaseType 0
            ' become DatabaseType 0 and tDatabaseType 1, so the t-side opens on DataName with the
            ' old main type and the plain side opens on FileName.Text with the other type.
            Mos = DatabaseType
            DatabaseType = tDatabaseType
            tDatabaseType = Mos

            ' The plain connections are closed first because their ConnectionString is reassigned
            ' below, and a SqlConnection or MySqlConnection rejects a new connection string while
            ' open.
            CmdCancel.Enabled = False : CmdSave.Enabled = False : CmdOk.Enabled = False
            '---------------------------------------------------------------------------------------
            GSQLConnection.Close() : AccessConnection.Close() : MySQLConnection.Close()
            ' The t-side connects to the program's own database through SrvrConnectionString; if
            ' tDatabaseType matches none of 0, 1 or 2, no t-side connection is opened here.
            If tDatabaseType = 0 Then
                tGSQLConnection.ConnectionString = SrvrConnectionString & "Initial Catalog=" & DataName & ";" : tGSQLConnection.Open()
            ElseIf tDatabaseType = 1 Then
                ' The OleDb side gets a new connection object rather than a new string; the Data
                ' Source is DataName, a file path.
                tAccessConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:DataBase Password=MyPassowrd;Data Source=" & DataName & ";") : tAccessConnection.Open()
            ElseIf tDatabaseType = 2 Then
                tMySQLConnection.ConnectionString = SrvrConnectionString & "Database=" & DataName & ";" : tMySQLConnection.Open()
            End If
            '---------------------------------------------------------------------------------------
            If DatabaseType = DBType.SqlServer Then
                ' The plain side points at the name in FileName.Text through
                ' tSrvrConnectionString: a catalog for SQL Server, a file for Access, a database
                ' for MySQL.
                GSQLConnection.ConnectionString = tSrvrConnectionString & "Initial Catalog=" & FileName.Text & ";" : GSQLConnection.Open()
            ElseIf DatabaseType = DBType.Access Then
                AccessConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:DataBase Password=MyPassowrd;Data Source=" & FileName.Text & ";") : AccessConnection.Open()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLConnection.ConnectionString = tSrvrConnectionString & "Database=" & FileName.Text & ";" : MySQLConnection.Open()
            End If
            '---------------------------------------------------------------------------------------
            If RadioButton1.Checked Then ' Export بغداد للقاعدة الأساسية
                ' The customer loop runs only if the target already holds the ACC_A row for
                ' Users_Code13; the salesman and warehouse loops below run either way.
                If CheckBox1.Checked Then
                    Label1.Text = "Export Customers Table ..."
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(Users_Code13, "'", "''") & "'", "ACC_A", DS)
                    If DS.Tables("ACC_A").Rows.Count > 0 Then
                        Mos = DS.Tables("ACC_A").Rows(0)("Mos").ToString + 1
                        If tDatabaseType = 0 Then
                            ' Only customers with Mos = 1 whose Tools flag is still false are
                            ' read. SQL Server (type 0) gets the flag as the quoted literal
                            ' 'False', the other engines the bare False keyword.
                            tRead_To_DataSet("SELECT * FROM [ACC_A] Where Mos = 1 And Tools = 'False'", "ACC_A", tDS)
                        Else
                            tRead_To_DataSet("SELECT * FROM [ACC_A] Where Mos = 1 And Tools = False", "ACC_A", tDS)
                        End If
                        ' Maximum equals the row count and Value rises by one per row, so it ends
                        ' exactly at Maximum; a ProgressBar throws if Value ever passes Maximum.
                        Bar1.Maximum = tDS.Tables("ACC_A").Rows.Count : Bar1.Value = 0
                        For i = 0 To tDS.Tables("ACC_A").Rows.Count - 1
                            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(tDS.Tables("ACC_A").Rows(i)("Code").ToString, "'", "''") & "'", "ACC_A", DS)
                            ' No target row with this Code: Add_Rec_Empty supplies a new record
                            ' number for Add_To_Data.
                            If DS.Tables("ACC_A").Rows.Count = 0 Then
                                T_NumRec = Add_Rec_Empty(10, "ACC_A")
                            Else
                                ' A source row not older than the target's copy reuses the
                                ' target's Number (e.g. 42, passed on as 42); an older one gets 0.
                                ' CDate throws on an empty or unparsable LastDate, which ends the
                                ' export through CmdOk_Err.
                                If CDate(tDS.Tables("ACC_A").Rows(i)("LastDate").ToString) >= CDate(DS.Tables("ACC_A").Rows(0)("LastDate").ToString) Then
                                    T_NumRec = DS.Tables("ACC_A").Rows(0)("Number").ToString
                                Else
                                    T_NumRec = 0
                                End If
                            End If
                            ' DS is emptied each pass, so the next lookup's Rows(0) test starts
                            ' from an empty table.
                            DS.Clear()
                            Bar1.Value = Bar1.Value + 1
                            Call Add_To_Data(T_NumRec, "ACC_A", i)
                            ' DoEvents lets the label and bar repaint during the long loop. The
                            ' Ok, Cancel and Save buttons stay disabled meanwhile, but CmdServer
                            ' was only disabled, and FileName and the check boxes stay live.
                            Application.DoEvents()
                        Next
                        ' Every source ACC_A row is marked Tools = True, so the Tools = False
                        ' filter above skips these customers on the next run.
                        tData_UpDate("ACC_A", "[Tools] = " & tChange_To_String(True), "")
                        tDS.Clear()
                    End If
                    DS.Clear()
                    Label1.Text = "Export Salesmen Table ..."
                    tRead_To_DataSet("SELECT * FROM [ACC_Z]", "ACC_Z", tDS)
                    Bar1.Maximum = tDS.Tables("ACC_Z").Rows.Count : Bar1.Value = 0
                    For j = 0 To tDS.Tables("ACC_Z").Rows.Count - 1
                        ' Salesmen are matched on Ras and always reuse an existing target Number;
                        ' there is no date test here.
                        Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(tDS.Tables("ACC_Z").Rows(j)("Ras").ToString, "'", "''") & "'", "ACC_Z", DS)
                        If DS.Tables("ACC_Z").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(9, "ACC_Z")
                        Else
                            T_NumRec = DS.Tables("ACC_Z").Rows(0)("Number").ToString
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Call Add_To_Data(T_NumRec, "ACC_Z", j)
                        Application.DoEvents()
                    Next
                    tDS.Clear()
                    '-------------------------------------------------------------------------------------------------------
                    Label1.Text = "Export Warehouses Table ..."
                    tRead_To_DataSet("SELECT * FROM [Stock_V]", "Stock_V", tDS)
                    Bar1.Maximum = tDS.Tables("Stock_V").Rows.Count : Bar1.Value = 0
                    For o = 0 To tDS.Tables("Stock_V").Rows.Count - 1
                        ' Warehouses are matched on Name, with no date test.
                        Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Replace(tDS.Tables("Stock_V").Rows(o)("Name").ToString, "'", "''") & "'", "Stock_V", DS)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                        Else
                            T_NumRec = DS.Tables("Stock_V").Rows(0)("Number").ToString
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Call Add_To_Data(T_NumRec, "Stock_V", o)
                        Application.DoEvents()
                    Next
                    tDS.Clear()
                End If
                If CheckBox2.Checked Then
                    Label1.Text = "Export Products Table ..."
                    tRead_To_DataSet("SELECT * FROM Stock_A Where GNum = 0 Order By [Code]", "Stock_A", tDS)
                    Bar1.Maximum = tDS.Tables("Stock_A").Rows.Count : Bar1.Value = 0
                    For t = 0 To tDS.Tables("Stock_A").Rows.Count - 1
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(tDS.Tables("Stock_A").Rows(t)("Code").ToString, "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(1, "Stock_A")
                        Else
                            ' The date test is the same as for customers; when the target copy is
                            ' replaced, its Stock_C rows for that Number are deleted first, so the
                            ' source's child rows replace them instead of being added beside them.
                            If CDate(tDS.Tables("Stock_A").Rows(t)("LastDate").ToString) >= CDate(DS.Tables("Stock_A").Rows(0)("LastDate").ToString) Then
                                T_NumRec = DS.Tables("Stock_A").Rows(0)("Number").ToString
                                Data_Delete("Stock_C", " Where [Number] = " & T_NumRec) '---------------------------
                            Else
                                T_NumRec = 0
                            End If
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Call Add_To_Data(T_NumRec, "Stock_A", t)
                        ' A nonzero T_NumRec converts to True, so child rows are skipped only for
                        ' a source product older than its target copy (T_NumRec = 0).
                        If T_NumRec Then
                            ' Child rows are picked by the source product's own Number but passed
                            ' to Add_To_Data with the target's T_NumRec. They load into a second
                            ' table of tDS.
                            tRead_To_DataSet("Select * From Stock_C Where [Number] = " & tDS.Tables("Stock_A").Rows(t)("Number").ToString & " Order By [Code]", "Stock_C", tDS)
                            For u = 0 To tDS.Tables("Stock_C").Rows.Count - 1
                                Call Add_To_Data(T_NumRec, "Stock_C", u)
                            Next
                            ' Only the Stock_C table is cleared, so the Stock_A table that the
                            ' outer index t walks stays intact.
                            tDS.Tables("Stock_C").Clear()
                        End If '---------------------------------------------------------------------
                        Application.DoEvents()
                    Next
                    ' This step runs only when at least one product was read. It walks every
                    ' target product, not just those exported, and stamps its Number onto Stock_A
                    ' rows whose CodeG equals its Code. It also stamps the Number and NameA onto
                    ' Stock_C rows with that Code and a nonzero NumCode, so links made by code
                    ' point at target numbers.
                    If tDS.Tables("Stock_A").Rows.Count > 0 Then
                        Label1.Text = "Arrangement Products Numbers ..."
                        Read_To_DataSet("SELECT * FROM [Stock_A]", "Stock_A", DS)
                        Bar1.Maximum = DS.Tables("Stock_A").Rows.Count
                        For v = 0 To DS.Tables("Stock_A").Rows.Count - 1
                            tCode = DS.Tables("Stock_A").Rows(v)("Code").ToString
                            T_NumRec = DS.Tables("Stock_A").Rows(v)("Number").ToString
                            Call Data_UpDate("Stock_A", "[NumG] = " & T_NumRec, " Where [CodeG] = '" & Replace(tCode, "'", "''") & "'")
                            Call Data_UpDate("Stock_C", "[NumCode] = " & T_NumRec & ", [Name] = '" & Replace(DS.Tables("Stock_A").Rows(v)("NameA").ToString, "'", "''") & "'", " Where [Code] = '" & Replace(tCode, "'", "''") & "' And [NumCode] <> 0")
                            ' Value is set from v rather than incremented, because Bar1 was not
                            ' reset after the products loop.
                            Bar1.Value = v + 1
                            Application.DoEvents()
                        Next
                        DS.Clear()
                    End If
                    ' Setting GNum = 1 on every source product is what makes the GNum = 0 filter
                    ' skip them next time.
                    tData_UpDate("Stock_A", "[GNum] = 1", "")
                    tDS.Clear()
                    Label1.Text = "Export Groups Table ..."
                    tRead_To_DataSet("SELECT * FROM [Stock_W]", "Stock_W", tDS)
                    Bar1.Maximum = tDS.Tables("Stock_W").Rows.Count : Bar1.Value = 0
                    For w = 0 To tDS.Tables("Stock_W").Rows.Count - 1
                        Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Replace(tDS.Tables("Stock_W").Rows(w)("Name").ToString, "'", "''") & "'", "Stock_W", DS)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            ' Groups use the same date rule as customers, and the same first
                            ' Add_Rec_Empty argument as warehouses.
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                        Else
                            If CDate(tDS.Tables("Stock_W").Rows(w)("LastDate").ToString) >= CDate(DS.Tables("Stock_W").Rows(0)("LastDate").ToString) Then
                                T_NumRec = DS.Tables("Stock_W").Rows(0)("Number").ToString
                            Else
                                T_NumRec = 0
                            End If
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Call Add_To_Data(T_NumRec, "Stock_W", w)
                        Application.DoEvents()
                    Next
                    tDS.Clear()
                End If
                If CheckBox5.Checked Then '#############
                    Label1.Text = "Export Entry Notes Table ..."
                    ' Document rows with CPay = -1 are left out, and Date then NumB ordering
                    ' exports them in document order. This option takes rows whose NoInv equals
                    ' the value its label calls entry notes.
                    tRead_To_DataSet("SELECT * FROM [Stock_F] Where [CPay] <> -1 And [NoInv] = 'إدخال' Order By [Date], [NumB]", "Stock_F", tDS)
                    ' Entry notes, sales invoices and delivery notes call Export_Stock_F with
                    ' True; collection/dismantling and transfers pass False. All of them work on
                    ' the Stock_F table just loaded into tDS.
                    Export_Stock_F(True)
                    tDS.Clear()
                End If
                If CheckBox7.Checked Then
                    Label1.Text = "Export Collection && Dismantling Table ..."
                    tRead_To_DataSet("SELECT * FROM [Stock_F] Where [CPay] <> -1 And [CodeInv] = 6 Order By [Date], [NumB]", "Stock_F", tDS)
                    Export_Stock_F(False)
                    tDS.Clear()
                End If
                If CheckBox6.Checked Then
                    Label1.Text = "Export Transfers Of Products Table ..."
                    tRead_To_DataSet("SELECT * FROM [Stock_F] Where [CPay] <> -1 And [CodeInv] = 7 Order By [Date], [NumB]", "Stock_F", tDS)
                    Export_Stock_F(False)
                    tDS.Clear()
                End If
                If CheckBox3.Checked Then
                    Label1.Text = "Export Sales Invoices Table ..."
                    ' Sales invoices are CodeInv 0 or 8; collection and dismantling is 6 and
                    ' transfers 7. The blocks run in the order 5, 7, 6, 3, 4, not in checkbox
                    ' number order.
                    tRead_To_DataSet("SELECT * FROM [Stock_F] Where [CPay] <> -1 And ([CodeInv] = 0 Or [CodeInv] = 8) Order By [Date], [NumB]", "Stock_F", tDS)
                    Export_Stock_F(True)
                    tDS.Clear()
                End If
                If CheckBox4.Checked Then
                    Label1.Text = "Export Delivery Notes Table ..."
                    tRead_To_DataSet("SELECT * FROM [Stock_F] Where [CPay] <> -1 And ([NoInv] = 'إخراج' Or [NoInv] = 'مر.إخراج') Order By [Date], [NumB]", "Stock_F", tDS)
                    Export_Stock_F(True)
                    tDS.Clear()
                End If
                ' CheckBox8 and CheckBox9 mirror each other, so testing either gives the same
                ' result.
                If CheckBox8.Checked Or CheckBox9.Checked Then
                    Label1.Text = "Export Receipts Table ..."
                    If tDatabaseType = 0 Then
                        ' Receipts are ACC_D rows with Code = 2 not yet audited, with the same
                        ' boolean quoting split as the customer filter.
                        tRead_To_DataSet("SELECT * FROM [ACC_D] Where [Code] = 2 And [Audit] = 'False'", "ACC_D", tDS)
                    Else
                        tRead_To_DataSet("SELECT * FROM [ACC_D] Where [Code] = 2 And [Audit] = False", "ACC_D", tDS)
                    End If
                    Export_ACC_D()
                    tDS.Clear()
                End If
            ElseIf RadioButton2.Checked Then ' Export الأساسيه لبغداد
            ElseIf RadioButton3.Checked Then ' Export السلف من الاساسيه لبغداد
                ' With CheckBox10 ticked, all eight target tables are emptied before copying, so
                ' every row below takes the Add_Rec_Empty path. CheckBox10 is not in the shared
                ' handler's list, so ticking it alone never enables Ok.
                If CheckBox10.Checked Then '---------------------------------------------------------------------------
                    Data_Delete("ACC_A", "")
                    Data_Delete("ACC_Z", "")
                    Data_Delete("Stock_A", "")
                    Data_Delete("Stock_C", "")
                    Data_Delete("Stock_F", "")
                    Data_Delete("Stock_G", "")
                    Data_Delete("Stock_V", "")
                    Data_Delete("Stock_W", "")
                End If '----------------------------------------------------------------------------------------------
                If CheckBox1.Checked Then
                    Label1.Text = "Export Customers Table ..."
                    ' In this mode all Mos = 1 customers are read regardless of Tools, and nothing
                    ' marks them afterwards, so a rerun sends them again.
                    tRead_To_DataSet("SELECT * FROM [ACC_A] Where Mos = 1", "ACC_A", tDS)
                    Bar1.Maximum = tDS.Tables("ACC_A").Rows.Count : Bar1.Value = 0
                    For x = 0 To tDS.Tables("ACC_A").Rows.Count - 1
                        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(tDS.Tables("ACC_A").Rows(x)("Code").ToString, "'", "''") & "'", "ACC_A", DS)
                        If DS.Tables("ACC_A").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(10, "ACC_A")
                        Else
                            T_NumRec = DS.Tables("ACC_A").Rows(0)("Number").ToString
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Call Add_To_Data(T_NumRec, "ACC_A", x)
                        Application.DoEvents()
                    Next
                    tDS.Clear()
                    Label1.Text = "Export Salesmen Table ..."
                    tRead_To_DataSet("SELECT * FROM [ACC_Z]", "ACC_Z", tDS)
                    Bar1.Maximum = tDS.Tables("ACC_Z").Rows.Count : Bar1.Value = 0
                    For y = 0 To tDS.Tables("ACC_Z").Rows.Count - 1
                        Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(tDS.Tables("ACC_Z").Rows(y)("Ras").ToString, "'", "''") & "'", "ACC_Z", DS)
                        If DS.Tables("ACC_Z").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(9, "ACC_Z")
                        Else
                            T_NumRec = DS.Tables("ACC_Z").Rows(0)("Number").ToString
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Call Add_To_Data(T_NumRec, "ACC_Z", y)
                        Application.DoEvents()
                    Next
                    tDS.Clear()
                    '-------------------------------------------------------------------------------------------------
                    Label1.Text = "Export Warehouses Table ..."
                    tRead_To_DataSet("SELECT * FROM [Stock_V]", "Stock_V", tDS)
                    Bar1.Maximum = tDS.Tables("Stock_V").Rows.Count : Bar1.Value = 0
                    For z = 0 To tDS.Tables("Stock_V").Rows.Count - 1
                        Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Replace(tDS.Tables("Stock_V").Rows(z)("Name").ToString, "'", "''") & "'", "Stock_V", DS)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                        Else
                            T_NumRec = DS.Tables("Stock_V").Rows(0)("Number").ToString
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Call Add_To_Data(T_NumRec, "Stock_V", z)
                        Application.DoEvents()
                    Next
                    tDS.Clear()
                End If
                If CheckBox2.Checked Then
                    Label1.Text = "Export Products Table ..."
                    tRead_To_DataSet("SELECT * FROM Stock_A", "Stock_A", tDS)
                    Bar1.Maximum = tDS.Tables("Stock_A").Rows.Count : Bar1.Value = 0
                    For aa = 0 To tDS.Tables("Stock_A").Rows.Count - 1
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(tDS.Tables("Stock_A").Rows(aa)("Code").ToString, "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(1, "Stock_A")
                        Else
                            ' Without a date test an existing product is always overwritten, and
                            ' its target Stock_C rows are always dropped before the source's are
                            ' added.
                            T_NumRec = DS.Tables("Stock_A").Rows(0)("Number").ToString
                            Data_Delete("Stock_C", " Where [Number] = " & T_NumRec) '------------------------------
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Call Add_To_Data(T_NumRec, "Stock_A", aa)
                        If T_NumRec Then
                            tRead_To_DataSet("Select * From Stock_C Where [Number] = " & tDS.Tables("Stock_A").Rows(aa)("Number").ToString & " Order By [Code]", "Stock_C", tDS)
                            For ab = 0 To tDS.Tables("Stock_C").Rows.Count - 1
                                Call Add_To_Data(T_NumRec, "Stock_C", ab)
                            Next
                            tDS.Tables("Stock_C").Clear()
                        End If
                        Application.DoEvents()
                    Next
                    tDS.Clear()
                    Label1.Text = "Export Groups Table ..."
                    tRead_To_DataSet("SELECT * FROM [Stock_W]", "Stock_W", tDS)
                    Bar1.Maximum = tDS.Tables("Stock_W").Rows.Count : Bar1.Value = 0
                    For ac = 0 To tDS.Tables("Stock_W").Rows.Count - 1
                        Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Replace(tDS.Tables("Stock_W").Rows(ac)("Name").ToString, "'", "''") & "'", "Stock_W", DS)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                        Else
                            T_NumRec = DS.Tables("Stock_W").Rows(0)("Number").ToString
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Call Add_To_Data(T_NumRec, "Stock_W", ac)
                        Application.DoEvents()
                    Next
                    tDS.Clear()
                End If
                If CheckBox6.Checked Then
                    Label1.Text = "Export Loading Tables ..."
                    ' This filter tests Payment, not CPay, and the NoInv value labelled as
                    ' loading.
                    tRead_To_DataSet("SELECT * FROM [Stock_F] Where [Payment] <> -1 And [NoInv] = 'تحميل' Order By [Date], [NumB]", "Stock_F", tDS)
                    Export_Stock_F(False)
                    tDS.Clear()
                End If
            End If
            '---------------------------------------------------------------------------------------
CmdOk_Back:
            ' From here on errors are ignored so the swap back, reconnect and button re-enable
            ' always finish; an error here also never reaches CmdOk_Err, so it does not change
            ' Failed.
            On Error Resume Next
            Mos = tDatabaseType
            tDatabaseType = DatabaseType
            DatabaseType = Mos
            '---------------------
            GSQLConnection.Close() : AccessConnection.Close() : MySQLConnection.Close()
            ' All six connections are closed so the main one can take a new connection string
            ' below.
            tGSQLConnection.Close() : tAccessConnection.Close() : tMySQLConnection.Close()
            '---------------------------------------------------------------------------------------
            If DatabaseType = DBType.SqlServer Then
                ' The main connection returns to DataName with the original type and
                ' SrvrConnectionString, as the rest of the program expects.
                GSQLConnection.ConnectionString = SrvrConnectionString & "Initial Catalog=" & DataName & ";" : GSQLConnection.Open()
            ElseIf DatabaseType = DBType.Access Then
                AccessConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:DataBase Password=MyPassowrd;Data Source=" & DataName & ";") : AccessConnection.Open()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLConnection.ConnectionString = SrvrConnectionString & "Database=" & DataName & ";" : MySQLConnection.Open()
            End If
            '---------------------------------------------------------------------------------------
            Me.Cursor = Cursors.Default
            ' Clearing Exporter lets the checkbox handler manage the buttons again.
            Exporter = False
            If Failed = "" Then MessageBox.Show("The export process was successful", STitle, MessageBoxButtons.OK, MessageBoxIcon.Information) Else MsgBox(Failed, MsgBoxStyle.Critical, STitle)
            '-----------------------------
            CmdOk.Enabled = True
            CmdCancel.Enabled = True
            CmdSave.Enabled = True
            CmdServer.Enabled = True
            ' The form closes after success or failure alike; FormClosing then restores S_Date.
            Me.Close()
        End If
        Exit Sub
CmdOk_Err:
        ' The description is kept before Resume, because Resume clears the Err object.
        Failed = Err.Description
        Resume CmdOk_Back
    End Sub

    ''' <summary>
    ''' FormClosing still runs on this path, so S_Date is restored here too.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    Private Sub FrmExpE1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CmdServer.Enabled = True
        Bar1.Value = 0
        ' An empty FileName keeps Ok disabled until a name is entered (see the shared checkbox
        ' handler).
        FileName.Text = ""
        ' S_Date was saved when the form was created (tS_Date), before its first Check_Connection
        ' set the target's format, and is restored on close.
        '---------------------
        Check_Connection()
    End Sub

    Private Sub FrmExpE1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close path: Cancel, the end of an export, or the window's own close.
        S_Date = tS_Date
    End Sub

    ''' <summary>
    ''' One handler for nine check boxes. Save is enabled if any box is ticked; Ok also needs a
    ''' non-empty FileName. Example: only CheckBox3 ticked with FileName empty gives Save enabled
    ''' and Ok disabled.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged, CheckBox2.CheckedChanged, CheckBox1.CheckedChanged, CheckBox8.CheckedChanged, CheckBox7.CheckedChanged, CheckBox6.CheckedChanged, CheckBox5.CheckedChanged, CheckBox4.CheckedChanged, CheckBox9.CheckedChanged
        If Exporter Then Exit Sub
        CmdSave.Enabled = CheckBox1.Checked Or CheckBox2.Checked Or CheckBox3.Checked Or CheckBox4.Checked Or CheckBox5.Checked Or CheckBox6.Checked Or CheckBox7.Checked Or CheckBox8.Checked Or CheckBox9.Checked
        CmdOk.Enabled = CmdSave.Enabled
        If CmdOk.Enabled Then
            If FileName.Text = "" Then CmdOk.Enabled = False Else CmdOk.Enabled = True
        End If
    End Sub

    Private Sub CheckBox8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox8.CheckedChanged
        ' The two boxes mirror each other. The echo stops after one round, because CheckedChanged
        ' fires only when the value actually changes.
        CheckBox9.Checked = CheckBox8.Checked
    End Sub

    Private Sub CheckBox9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox9.CheckedChanged
        CheckBox8.Checked = CheckBox9.Checked
    End Sub

    ''' <summary>
    ''' A radio switch raises CheckedChanged on both the button losing the check and the one gaining
    ''' it, so this runs twice per switch, clearing FileName and calling Check_Connection each time.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged, RadioButton1.CheckedChanged, RadioButton3.CheckedChanged
        FileName.Text = ""
        Check_Connection()
    End Sub
End Class
