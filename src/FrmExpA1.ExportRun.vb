' Copies chosen tables from the program's open database into the database named in FileName, which
' may be of another type. CmdOk_Click swaps DatabaseType and tDatabaseType. After the swap, the
' t-prefixed connections, tDS, tRead_To_DataSet and tData_UpDate act on the program's own data
' (DataName). The plain connections, DS, Read_To_DataSet, Add_Rec_Empty, Data_Delete and
' Data_UpDate act on the target. Each source row is matched to a target record by a key column and
' passed to Add_To_Data with that record's number and the row's index. The swap is undone and the
' program's connection reopened whether or not a step fails. The checkbox handlers keep the
' buttons and the paired checkboxes in step.
Imports System.Data.OleDb
Partial Public Class FrmExpA1
    Inherits System.Windows.Forms.Form

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        ' A failed step stops the copy: CmdOk_Err keeps its message and resumes at CmdOk_Back, so
        ' the swap back and the reconnect at the end still run, and the user is told of the failure
        ' instead of a success.
        Dim Failed As String = ""
        On Error GoTo CmdOk_Err
        ' Nothing changes if the user answers No: control skips to Exit Sub. The error handler is
        ' armed first, so any failure from the swap onward still reaches CmdOk_Back.
        If MsgBox(LMessage(36), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            CmdServer.Enabled = False
            ' Exporter makes the shared checkbox handler return at once. Disabling the buttons
            ' below stops a second click while Application.DoEvents lets the form process input
            ' during the loops.
            Exporter = True
            ' Mos is the swap temporary. Every later DatabaseType check, including SqlText's
            ' escaping, now follows the target's type. tDatabaseType holds the program's own type
            ' until CmdOk_Back swaps them again.
            Mos = DatabaseType
            DatabaseType = tDatabaseType
            tDatabaseType = Mos
            CmdCancel.Enabled = False
            CmdSave.Enabled = False
            CmdOk.Enabled = False
            ' All three plain connections are closed before any is reopened. Only the one matching
            ' the target type is opened again.
            GSQLConnection.Close()
            AccessConnection.Close()
            MySQLConnection.Close()
            ' The source side reconnects to DataName with SrvrConnectionString. 0 opens the
            ' Initial Catalog connection, 1 a new OLE DB connection on a file path, and 2 the
            ' Database= connection. Any other value opens nothing.
            If tDatabaseType = 0 Then
                tGSQLConnection.ConnectionString = SrvrConnectionString & "Initial Catalog=" & DataName & ";"
                tGSQLConnection.Open()
            Else
                If tDatabaseType = 1 Then
                    tAccessConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:DataBase Password=YOUR_DB_PASSWORD;Data Source=" & DataName & ";")
                    tAccessConnection.Open()
                Else
                    If tDatabaseType = 2 Then
                        tMySQLConnection.ConnectionString = SrvrConnectionString & "Database=" & DataName & ";"
                        tMySQLConnection.Open()
                    End If
                End If
            End If
            ' The target side uses tSrvrConnectionString, with FileName.Text as the catalog, file
            ' path or database name.
            If DatabaseType = DBType.SqlServer Then
                GSQLConnection.ConnectionString = tSrvrConnectionString & "Initial Catalog=" & FileName.Text & ";"
                GSQLConnection.Open()
            Else
                If DatabaseType = DBType.Access Then
                    AccessConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:DataBase Password=YOUR_DB_PASSWORD;Data Source=" & FileName.Text & ";")
                    AccessConnection.Open()
                Else
                    If DatabaseType = DBType.MySQL Then
                        MySQLConnection.ConnectionString = tSrvrConnectionString & "Database=" & FileName.Text & ";"
                        MySQLConnection.Open()
                    End If
                End If
            End If
            If RadioButton1.Checked Then
                If (CheckBox1.Checked) Then
                    Label1.Text = "جاري تصدير جدول الزبائن"
                    ' The customer block runs only if the target already holds an ACC_A row whose
                    ' Code equals Users_Code13. Otherwise ACC_A is skipped, but ACC_Z and Stock_V
                    ' below are still copied.
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Users_Code13 & "'", "ACC_A", DS)
                    If DS.Tables("ACC_A").Rows.Count > 0 Then
                        Mos = CDbl(DS.Tables("ACC_A").Rows(0)("Mos").ToString) + 1
                        If tDatabaseType = 0 Then
                            ' The value 0 gets False as a quoted string and the other types get a
                            ' bare False. Only source rows with Mos = 1 and Tools still false are
                            ' read, so rows flagged at the end of a run are skipped next time.
                            tRead_To_DataSet("SELECT * FROM [ACC_A] Where Mos = 1 And Tools = 'False'", "ACC_A", tDS)
                        Else
                            tRead_To_DataSet("SELECT * FROM [ACC_A] Where Mos = 1 And Tools = False", "ACC_A", tDS)
                        End If
                        ' With no source rows, Maximum is 0 and the loop body never runs.
                        Bar1.Maximum = tDS.Tables("ACC_A").Rows.Count
                        Bar1.Value = 0
                        For i = 0 To tDS.Tables("ACC_A").Rows.Count - 1
                            ' DS is emptied after each lookup so that the next lookup's Rows.Count
                            ' and Rows(0) refer only to its own key.
                            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlText(tDS.Tables("ACC_A").Rows(i)("Code").ToString) & "'", "ACC_A", DS)
                            If DS.Tables("ACC_A").Rows.Count = 0 Then
                                ' The source Code is new to the target, so Add_Rec_Empty creates
                                ' an empty target record and its result becomes the record number
                                ' to fill.
                                T_NumRec = Add_Rec_Empty(10, "ACC_A")
                            Else
                                ' The target record is reused only if the source row's LastDate is
                                ' the same as or later than the target's. If the target copy is
                                ' newer, T_NumRec is 0 and that 0 is what Add_To_Data receives.
                                If CDate(tDS.Tables("ACC_A").Rows(i)("LastDate").ToString) >= CDate(DS.Tables("ACC_A").Rows(0)("LastDate").ToString) Then
                                    T_NumRec = DS.Tables("ACC_A").Rows(0)("Number").ToString
                                Else
                                    T_NumRec = 0
                                End If
                            End If
                            DS.Clear()
                            Bar1.Value = Bar1.Value + 1
                            Add_To_Data(T_NumRec, "ACC_A", i)
                            Application.DoEvents()
                        Next
                        ' Marks every source ACC_A row with Tools true, so the filter above leaves
                        ' them out of the next run.
                        tData_UpDate("ACC_A", "[Tools] = " & tChange_To_String(True), "")
                        tDS.Clear()
                    End If
                    DS.Clear()
                    Label1.Text = "جاري تصدير جدول مندوبين المبيعات"
                    tRead_To_DataSet("SELECT * FROM [ACC_Z]", "ACC_Z", tDS)
                    Bar1.Maximum = tDS.Tables("ACC_Z").Rows.Count
                    Bar1.Value = 0
                    For i = 0 To tDS.Tables("ACC_Z").Rows.Count - 1
                        ' ACC_Z is matched by Ras and Stock_V by Name. Neither compares LastDate,
                        ' so a matched target record is always the one passed on.
                        Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & SqlText(tDS.Tables("ACC_Z").Rows(i)("Ras").ToString) & "'", "ACC_Z", DS)
                        If DS.Tables("ACC_Z").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(9, "ACC_Z")
                        Else
                            T_NumRec = DS.Tables("ACC_Z").Rows(0)("Number").ToString
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Add_To_Data(T_NumRec, "ACC_Z", i)
                        Application.DoEvents()
                    Next
                    tDS.Clear()
                    Label1.Text = "جاري تصدير جدول المستودعات"
                    tRead_To_DataSet("SELECT * FROM [Stock_V]", "Stock_V", tDS)
                    Bar1.Maximum = tDS.Tables("Stock_V").Rows.Count
                    Bar1.Value = 0
                    For i = 0 To tDS.Tables("Stock_V").Rows.Count - 1
                        Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & SqlText(tDS.Tables("Stock_V").Rows(i)("Name").ToString) & "'", "Stock_V", DS)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                        Else
                            T_NumRec = DS.Tables("Stock_V").Rows(0)("Number").ToString
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Add_To_Data(T_NumRec, "Stock_V", i)
                        Application.DoEvents()
                    Next
                    tDS.Clear()
                End If
                If (CheckBox2.Checked) Then
                    Label1.Text = "جاري تصدير جداول المواد"
                    ' Only source Stock_A rows with GNum = 0 are read, and they are processed in
                    ' Code order.
                    tRead_To_DataSet("SELECT * FROM Stock_A Where GNum = 0 Order By [Code]", "Stock_A", tDS)
                    Bar1.Maximum = tDS.Tables("Stock_A").Rows.Count
                    Bar1.Value = 0
                    For i = 0 To tDS.Tables("Stock_A").Rows.Count - 1
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(tDS.Tables("Stock_A").Rows(i)("Code").ToString) & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(1, "Stock_A")
                        Else
                            If CDate(tDS.Tables("Stock_A").Rows(i)("LastDate").ToString) >= CDate(DS.Tables("Stock_A").Rows(0)("LastDate").ToString) Then
                                T_NumRec = DS.Tables("Stock_A").Rows(0)("Number").ToString
                                ' Before an accepted Stock_A row is written, its existing Stock_C
                                ' rows in the target are removed. The source's child rows can then
                                ' replace them without duplicates.
                                Data_Delete("Stock_C", " Where [Number] = " & T_NumRec)
                            Else
                                T_NumRec = 0
                            End If
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Add_To_Data(T_NumRec, "Stock_A", i)
                        ' Child Stock_C rows are copied only when a target record was chosen, not
                        ' when the target copy was newer.
                        If T_NumRec <> 0 Then
                            ' Children are found by the source row's own Number but written under
                            ' T_NumRec, because the same row can have a different Number in each
                            ' database.
                            tRead_To_DataSet("Select * From Stock_C Where [Number] = " + tDS.Tables("Stock_A").Rows(i)("Number").ToString + " Order By [Code]", "Stock_C", tDS)
                            For j = 0 To tDS.Tables("Stock_C").Rows.Count - 1
                                Add_To_Data(T_NumRec, "Stock_C", j)
                            Next
                            ' Only the Stock_C table is cleared, so the Stock_A rows indexed by i
                            ' stay in tDS for the rest of the outer loop.
                            tDS.Tables("Stock_C").Clear()
                        End If
                        Application.DoEvents()
                    Next
                    ' tDS still holds the exported Stock_A rows here, so the renumber pass runs
                    ' only if at least one row was copied.
                    If tDS.Tables("Stock_A").Rows.Count > 0 Then
                        Label1.Text = "جاري ترتيب أرقام المواد"
                        Read_To_DataSet("SELECT * FROM [Stock_A]", "Stock_A", DS)
                        Bar1.Maximum = DS.Tables("Stock_A").Rows.Count
                        ' Rebuilds number links in the target from codes, since copied Numbers
                        ' need not match. For example, if the target row with Code X1 has Number
                        ' 57, every Stock_A row with CodeG X1 gets NumG 57. Every Stock_C row with
                        ' Code X1 and a non-zero NumCode gets NumCode 57 and that row's NameA.
                        For i = 0 To DS.Tables("Stock_A").Rows.Count - 1
                            tCode = (DS.Tables("Stock_A").Rows(i)("Code").ToString)
                            T_NumRec = DS.Tables("Stock_A").Rows(i)("Number").ToString
                            Data_UpDate("Stock_A", "[NumG] = " & T_NumRec, " Where [CodeG] = '" & SqlText(tCode) & "'")
                            Data_UpDate("Stock_C", "[NumCode] = " & T_NumRec & ", " & "[Name] = '" & SqlText(DS.Tables("Stock_A").Rows(i)("NameA").ToString) & "'", " Where [Code] = '" & SqlText(tCode) & "' And [NumCode] <> 0")
                            Bar1.Value = i + 1
                            Application.DoEvents()
                        Next
                        DS.Clear()
                    End If
                    ' Flags all source Stock_A rows with GNum = 1, so the next run's GNum = 0
                    ' filter picks up only rows added afterwards.
                    tData_UpDate("Stock_A", "[GNum] = 1", "")
                    tDS.Clear()
                    Label1.Text = "جاري تصدير جدول المجموعات"
                    tRead_To_DataSet("SELECT * FROM [Stock_W]", "Stock_W", tDS)
                    Bar1.Maximum = tDS.Tables("Stock_W").Rows.Count
                    Bar1.Value = 0
                    For i = 0 To tDS.Tables("Stock_W").Rows.Count - 1
                        Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlText(tDS.Tables("Stock_W").Rows(i)("Name").ToString) & "'", "Stock_W", DS)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                        Else
                            ' Stock_W is the only Name-matched table here that also compares
                            ' LastDate, with the same newer-wins rule as ACC_A.
                            If CDate(tDS.Tables("Stock_W").Rows(i)("LastDate").ToString) >= CDate(DS.Tables("Stock_W").Rows(0)("LastDate").ToString) Then
                                T_NumRec = DS.Tables("Stock_W").Rows(0)("Number").ToString
                            Else
                                T_NumRec = 0
                            End If
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Add_To_Data(T_NumRec, "Stock_W", i)
                        Application.DoEvents()
                    Next
                    tDS.Clear()
                End If
                If CheckBox5.Checked Then
                    Label1.Text = "جاري تصدير جداول مذكرات الإدخال"
                    ' Each Stock_F section reads rows with CPay other than -1, ordered by Date
                    ' then NumB, and leaves them in tDS for Export_Stock_F. The sections differ
                    ' only in their filter and in the Boolean passed on.
                    tRead_To_DataSet("SELECT * FROM [Stock_F] Where [CPay] <> -1 And [NoInv] = 'إدخال' Order By [Date], [NumB]", "Stock_F", tDS)
                    Export_Stock_F(True)
                    tDS.Clear()
                End If
                If CheckBox7.Checked Then
                    Label1.Text = "جاري تصدير جداول التجميع والتفكيك"
                    tRead_To_DataSet("SELECT * FROM [Stock_F] Where [CPay] <> -1 And [CodeInv] = 6 Order By [Date], [NumB]", "Stock_F", tDS)
                    Export_Stock_F(False)
                    tDS.Clear()
                End If
                If CheckBox6.Checked Then
                    Label1.Text = "جاري تصدير جداول بطاقات المناقلة"
                    tRead_To_DataSet("SELECT * FROM [Stock_F] Where [CPay] <> -1 And [CodeInv] = 7 Order By [Date], [NumB]", "Stock_F", tDS)
                    Export_Stock_F(False)
                    tDS.Clear()
                End If
                If CheckBox3.Checked Then
                    Label1.Text = "جاري تصدير جداول فواتير المبيعات"
                    tRead_To_DataSet("SELECT * FROM [Stock_F] Where [CPay] <> -1 And ([CodeInv] = 0 Or [CodeInv] = 8) Order By [Date], [NumB]", "Stock_F", tDS)
                    Export_Stock_F(True)
                    tDS.Clear()
                End If
                If CheckBox4.Checked Then
                    Label1.Text = "جاري تصدير جداول مذكرات الإخراج"
                    tRead_To_DataSet("SELECT * FROM [Stock_F] Where [CPay] <> -1 And ([NoInv] = 'إخراج' Or [NoInv] = 'مر.إخراج') Order By [Date], [NumB]", "Stock_F", tDS)
                    Export_Stock_F(True)
                    tDS.Clear()
                End If

                ' CheckBox8 and CheckBox9 mirror each other, so either one being checked means
                ' both are.
                If CheckBox8.Checked Or CheckBox9.Checked Then
                    Label1.Text = "جاري تصدير جداول الإيصالات"
                    If tDatabaseType = 0 Then
                        ' ACC_D rows with Code = 2 and Audit still false are read. The Boolean is
                        ' quoted for the value 0 exactly as in the ACC_A filter.
                        tRead_To_DataSet("SELECT * FROM [ACC_D] Where [Code] = 2 And [Audit] = 'False'", "ACC_D", tDS)
                    Else
                        tRead_To_DataSet("SELECT * FROM [ACC_D] Where [Code] = 2 And [Audit] = False", "ACC_D", tDS)
                    End If
                    Export_ACC_D()
                    tDS.Clear()
                End If
            ElseIf RadioButton2.Checked Then
            ElseIf RadioButton3.Checked Then
                ' With CheckBox10 checked, the full-copy mode first empties all eight listed
                ' target tables, so every source row below becomes a new record.
                If CheckBox10.Checked Then
                    Data_Delete("ACC_A", "")
                    Data_Delete("ACC_Z", "")
                    Data_Delete("Stock_A", "")
                    Data_Delete("Stock_C", "")
                    Data_Delete("Stock_F", "")
                    Data_Delete("Stock_G", "")
                    Data_Delete("Stock_V", "")
                    Data_Delete("Stock_W", "")
                End If
                If (CheckBox1.Checked) Then
                    Label1.Text = "جاري تصدير جدول الزبائن"
                    ' Unlike the first mode, this mode reads all rows with Mos = 1 and ignores
                    ' Tools. No LastDate is compared, and no source flags are set afterwards.
                    tRead_To_DataSet("SELECT * FROM [ACC_A] Where Mos = 1", "ACC_A", tDS)
                    Bar1.Maximum = tDS.Tables("ACC_A").Rows.Count
                    Bar1.Value = 0
                    For i = 0 To tDS.Tables("ACC_A").Rows.Count - 1
                        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlText(tDS.Tables("ACC_A").Rows(i)("Code").ToString) & "'", "ACC_A", DS)
                        If DS.Tables("ACC_A").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(10, "ACC_A")
                        Else
                            T_NumRec = DS.Tables("ACC_A").Rows(0)("Number").ToString
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Add_To_Data(T_NumRec, "ACC_A", i)
                        Application.DoEvents()
                    Next
                    tDS.Clear()
                    Label1.Text = "جاري تصدير جدول مندوبين المبيعات"
                    tRead_To_DataSet("SELECT * FROM [ACC_Z]", "ACC_Z", tDS)
                    Bar1.Maximum = tDS.Tables("ACC_Z").Rows.Count
                    Bar1.Value = 0
                    For i = 0 To tDS.Tables("ACC_Z").Rows.Count - 1
                        Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & SqlText(tDS.Tables("ACC_Z").Rows(i)("Ras").ToString) & "'", "ACC_Z", DS)
                        If DS.Tables("ACC_Z").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(9, "ACC_Z")
                        Else
                            T_NumRec = DS.Tables("ACC_Z").Rows(0)("Number").ToString
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Add_To_Data(T_NumRec, "ACC_Z", i)
                        Application.DoEvents()
                    Next
                    tDS.Clear()
                    Label1.Text = "جاري تصدير جدول المستودعات"
                    tRead_To_DataSet("SELECT * FROM [Stock_V]", "Stock_V", tDS)
                    Bar1.Maximum = tDS.Tables("Stock_V").Rows.Count
                    Bar1.Value = 0
                    For i = 0 To tDS.Tables("Stock_V").Rows.Count - 1
                        Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & SqlText(tDS.Tables("Stock_V").Rows(i)("Name").ToString) & "'", "Stock_V", DS)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                        Else
                            T_NumRec = DS.Tables("Stock_V").Rows(0)("Number").ToString
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Add_To_Data(T_NumRec, "Stock_V", i)
                        Application.DoEvents()
                    Next
                    tDS.Clear()
                End If
                If (CheckBox2.Checked) Then
                    Label1.Text = "جاري تصدير جداول المواد"
                    tRead_To_DataSet("SELECT * FROM Stock_A", "Stock_A", tDS)
                    Bar1.Maximum = tDS.Tables("Stock_A").Rows.Count
                    Bar1.Value = 0
                    For i = 0 To tDS.Tables("Stock_A").Rows.Count - 1
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(tDS.Tables("Stock_A").Rows(i)("Code").ToString) & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(1, "Stock_A")
                        Else
                            T_NumRec = DS.Tables("Stock_A").Rows(0)("Number").ToString
                            ' Every matched Stock_A record loses its target Stock_C rows here.
                            ' T_NumRec is never 0 in this mode, so the children are always copied.
                            Data_Delete("Stock_C", " Where [Number] = " & T_NumRec)
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Add_To_Data(T_NumRec, "Stock_A", i)
                        If T_NumRec <> 0 Then
                            tRead_To_DataSet("Select * From Stock_C Where [Number] = " + tDS.Tables("Stock_A").Rows(i)("Number").ToString + " Order By [Code]", "Stock_C", tDS)
                            For j = 0 To tDS.Tables("Stock_C").Rows.Count - 1
                                Add_To_Data(T_NumRec, "Stock_C", j)
                            Next
                            tDS.Tables("Stock_C").Clear()
                        End If
                        Application.DoEvents()
                    Next
                    tDS.Clear()
                    Label1.Text = "جاري تصدير جدول المجموعات"
                    tRead_To_DataSet("SELECT * FROM [Stock_W]", "Stock_W", tDS)
                    Bar1.Maximum = tDS.Tables("Stock_W").Rows.Count
                    Bar1.Value = 0
                    For i = 0 To tDS.Tables("Stock_W").Rows.Count - 1
                        Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlText(tDS.Tables("Stock_W").Rows(i)("Name").ToString) & "'", "Stock_W", DS)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                        Else
                            T_NumRec = DS.Tables("Stock_W").Rows(0)("Number").ToString
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Add_To_Data(T_NumRec, "Stock_W", i)
                        Application.DoEvents()
                    Next
                    tDS.Clear()
                End If
                If CheckBox6.Checked Then
                    Label1.Text = "جاري تصدير جداول مذكرات التحميل"
                    ' This section filters on Payment rather than CPay, with one NoInv value.
                    tRead_To_DataSet("SELECT * FROM [Stock_F] Where [Payment] <> -1 And [NoInv] = 'تحميل' Order By [Date], [NumB]", "Stock_F", tDS)
                    Export_Stock_F(False)
                    tDS.Clear()
                End If
            End If
' Both the normal path and the error handler arrive here. On Error Resume Next lets each close and
' reopen be tried even if an earlier one fails.
CmdOk_Back:
            On Error Resume Next
            ' Undoes the swap made at the start, so DatabaseType again names the program's own
            ' database.
            Mos = tDatabaseType
            tDatabaseType = DatabaseType
            DatabaseType = Mos
            ' All six connections are closed before only the program's own one is reopened on
            ' DataName with SrvrConnectionString.
            GSQLConnection.Close()
            AccessConnection.Close()
            MySQLConnection.Close()
            tGSQLConnection.Close()
            tAccessConnection.Close()
            tMySQLConnection.Close()
            If DatabaseType = DBType.SqlServer Then
                GSQLConnection.ConnectionString = SrvrConnectionString & "Initial Catalog=" & DataName & ";"
                GSQLConnection.Open()
            Else
                If DatabaseType = DBType.Access Then
                    AccessConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:DataBase Password=YOUR_DB_PASSWORD;Data Source=" & DataName & ";")
                    AccessConnection.Open()
                Else
                    If DatabaseType = DBType.MySQL Then
                        MySQLConnection.ConnectionString = SrvrConnectionString & "Database=" & DataName & ";"
                        MySQLConnection.Open()
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
            Exporter = False
            ' Failed is empty only if no step raised an error. Otherwise its text is shown instead
            ' of the success message.
            If Failed = "" Then MessageBox.Show("تمت عملية التصدير بنجاح", STitle, MessageBoxButtons.OK, MessageBoxIcon.Information) Else MsgBox(Failed, MsgBoxStyle.Critical, STitle)
            ' The buttons are enabled again before the form closes, whether the run succeeded or
            ' failed.
            CmdOk.Enabled = True
            CmdCancel.Enabled = True
            CmdSave.Enabled = True
            CmdServer.Enabled = True
            Me.Close()
        End If
        ' Keeps the normal path, and a No answer, from falling into the error handler.
        Exit Sub
CmdOk_Err:
        ' Err.Description is kept, and Resume clears the error and returns to the cleanup inside
        ' the If block.
        Failed = Err.Description
        Resume CmdOk_Back
    End Sub
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Escapes a value for a quoted literal according to DatabaseType, which during an export is
    ''' the target's type. MySQL uses MySqlHelper.EscapeString, and every other type doubles single
    ''' quotes, so a'b becomes a''b.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        If DatabaseType = DBType.MySQL Then
            Return Global.MySql.Data.MySqlClient.MySqlHelper.EscapeString(value)
        End If
        Return value.Replace("'", "''")
    End Function
    Private Sub FrmExpA1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CmdServer.Enabled = True
        Bar1.Value = 0
        FileName.Text = ""
        ' S_Date was saved when the form was created (tS_Date), before its first Check_Connection
        ' set the target's format, and is put back in FormClosing.
        Check_Connection()
    End Sub
    Private Sub FrmExpA1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        S_Date = tS_Date
    End Sub
    Private Sub CheckBox1_CheckedChanged( _
        ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles CheckBox1.CheckedChanged, _
            CheckBox2.CheckedChanged, _
            CheckBox3.CheckedChanged, _
            CheckBox4.CheckedChanged, _
            CheckBox5.CheckedChanged, _
            CheckBox6.CheckedChanged, _
            CheckBox7.CheckedChanged, _
            CheckBox8.CheckedChanged, _
            CheckBox9.CheckedChanged
        If Exporter Then Exit Sub
        ' Save needs at least one of the nine boxes checked. OK also needs a non-empty FileName;
        ' with no boxes checked both stay disabled, and CheckBox10 alone enables neither.
        CmdSave.Enabled = CheckBox1.Checked Or CheckBox2.Checked Or CheckBox3.Checked Or CheckBox4.Checked Or CheckBox5.Checked Or CheckBox6.Checked Or CheckBox7.Checked Or CheckBox8.Checked Or CheckBox9.Checked
        CmdOk.Enabled = CmdSave.Enabled
        If CmdOk.Enabled Then
            If FileName.Text = "" Then
                CmdOk.Enabled = False
            Else
                CmdOk.Enabled = True
            End If
        End If
    End Sub

    Private Sub CheckBox8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox8.CheckedChanged
        ' Setting the partner to the same value raises no further CheckedChanged, so the mirroring
        ' stops after one step.
        CheckBox9.Checked = CheckBox8.Checked
    End Sub

    Private Sub CheckBox9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox9.CheckedChanged
        CheckBox8.Checked = CheckBox9.Checked
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            RadioButton1.CheckedChanged, _
            RadioButton2.CheckedChanged, _
            RadioButton3.CheckedChanged
        ' Changing the mode clears FileName and reruns Check_Connection, so a target must be
        ' chosen again for the new mode.
        FileName.Text = ""
        Check_Connection()
    End Sub
End Class
