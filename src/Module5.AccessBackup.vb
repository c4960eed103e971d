Imports System.IO
Partial Module Module5

    ''' <summary>
    ''' Builds an Access backup in stages. A file name comes from the save dialog, a new database is
    ''' made at that path from the Backup.dat template, and the shared dbTemp connection is opened
    ''' on it. Each table in a fixed order then gets the same four steps: Open_Rec on TDataRc,
    ''' Read_To_DataSet into DS, Add_To_Temp for each row, then closing TDataRc and clearing DS. The
    ''' cursor, Bar1 and SP7 are put back on both the success path and the error path.
    ''' </summary>
    Sub BackUp_Database_Access()
        ' Any runtime error from here on jumps to BackupFailed, which resets the cursor, bar and
        ' status text and reports the error instead of the closing message.
        On Error GoTo BackupFailed

        ' The filter only limits which files the dialog lists. The extension check further down
        ' still adds .MDB when the chosen name lacks it.
        FrmMain.SaveFileDialog1.Filter = "Microsoft Office Access Files (*.MDB) | *.MDB"
        ' Clearing the name first means a cancelled dialog leaves it empty, and the check below
        ' then skips the whole backup.
        FrmMain.SaveFileDialog1.FileName = ""
        ' The dialog title is taken from the MenuF6 menu item's text, so the dialog and the menu
        ' show the same words.
        FrmMain.SaveFileDialog1.Title = FrmMain.MenuF6.Text
        ' An empty InitialDirectory leaves the starting folder to the dialog's own choice.
        FrmMain.SaveFileDialog1.InitialDirectory = ""
        ' With ValidateNames off, the dialog does not check the typed name. A name the file system
        ' rejects then fails in one of the file steps below, and On Error sends that failure to
        ' BackupFailed.
        FrmMain.SaveFileDialog1.ValidateNames = False
        ' The value ShowDialog returns is not read, so only FileName tells a chosen name apart
        ' from a cancel.
        FrmMain.SaveFileDialog1.ShowDialog()

        ' On cancel this whole block is skipped, and Exit Sub ends the method with no message and
        ' no change to the cursor, bar or status text.
        If FrmMain.SaveFileDialog1.FileName <> "" Then

            Dim FlagFile As Boolean = True

            ' Compares the last four characters with case ignored. "Shop" becomes "Shop.MDB",
            ' while "shop.mdb" is kept as it is.
            If UCase(Mid(FrmMain.SaveFileDialog1.FileName, Len(FrmMain.SaveFileDialog1.FileName) - 3, 4)) <> ".MDB" Then
                ' The extended name is written back into the dialog's FileName, so the delete,
                ' compact and open steps below all use the same full path.
                FrmMain.SaveFileDialog1.FileName = FrmMain.SaveFileDialog1.FileName & ".MDB"
            End If
            ' CompactDatabase will not write over an existing file, so an existing backup of the
            ' same name is deleted first.
            If File.Exists(FrmMain.SaveFileDialog1.FileName) Then
                ' If the old file is locked or read-only, File.Delete raises an error and
                ' BackupFailed reports it. The old file then stays, and no compaction is tried.
                File.Delete(FrmMain.SaveFileDialog1.FileName)
            End If
            ' The wait cursor is set only inside this branch, and it is reset at the end of the
            ' same branch.
            FrmMain.Cursor = Cursors.WaitCursor
            ' Declared without a type, obj is an Object, so CompactDatabase below is looked up by
            ' name at run time rather than checked at compile time.
            Dim obj
            ' If the JRO engine can't be created, the error goes to BackupFailed. By then, any
            ' earlier backup with the same name has already been deleted.
            obj = CreateObject("JRO.JetEngine")
            ' The template Backup.dat in the startup folder is compacted into the chosen file,
            ' which creates the backup with the template's tables ready for the copy loops. The
            ' template itself is only read. Late binding through CreateObject needs the JRO engine
            ' registered on the machine.
            obj.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath + "\Backup.dat", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FrmMain.SaveFileDialog1.FileName)
            ' State 1 means the connection is open. dbTemp is shared, so it is closed before being
            ' pointed at the new file.
            If dbTemp.State = 1 Then dbTemp.Close()
            ' dbTemp stays open on the new backup through every table copy below. It is closed
            ' only after the last table, or in BackupFailed.
            dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FrmMain.SaveFileDialog1.FileName)
            ' The bar is shown once here and hidden again at the end or in BackupFailed. Between
            ' tables only its Maximum and Value change.
            FrmMain.Bar1.Visible = True
            Dim I As Integer


            ' An xLang of 0 selects the Arabic status text, and any other value selects English.
            ' Every later heading uses the same test.
            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جدول الزبائن"
            Else
                FrmMain.SP7.Text = "Copying Customers Table ..."
            End If
            ' Open_Rec is given dbTemp, the connection on the backup file, so TDataRc is the
            ' target that Add_To_Temp appends to. Add_To_Temp needs it open before the first row.
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_A")
            ' Read_To_DataSet is given no connection here, so DS is filled through whatever
            ' connection that routine uses, not through dbTemp. The DS table name given here must
            ' equal the one passed to Add_To_Temp, which finds the rows through DS.Tables(S).
            Read_To_DataSet("SELECT * FROM [ACC_A]", "ACC_A", DS)
            ' The bar's Maximum is reset to each table's own row count, so progress restarts for
            ' every table. Value I + 1 reaches Maximum on the last row. With zero rows the loop
            ' body never runs.
            FrmMain.Bar1.Maximum = DS.Tables("ACC_A").Rows.Count
            For I = 0 To DS.Tables("ACC_A").Rows.Count - 1
                ' Field errors inside Add_To_Temp are skipped there. An error from its Update,
                ' however, rises to this method and jumps to BackupFailed, so the tables after
                ' this one are not copied.
                Add_To_Temp(I, "ACC_A")
                FrmMain.Bar1.Value = I + 1
                ' The copy runs on the UI thread, so DoEvents lets the bar and the status text
                ' repaint between rows.
                Application.DoEvents()
            Next
            ' TDataRc is one shared recordset, so it is closed here before Open_Rec points it at
            ' the next table.
            TDataRc.Close()
            ' DataSet.Clear removes the rows of every table in DS but keeps the tables, so only
            ' one table's rows are held at a time.
            DS.Clear()


            ' ACC_B, ACC_Z and Employee all set the same English text, so in English only the bar
            ' restarting shows that the copy has moved to another table.
            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جدول البائعين"
            Else
                FrmMain.SP7.Text = "Copying Salesmen Table ..."
            End If
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_B")
            ' This follows the ACC_A pattern. The target recordset is opened first, and then the
            ' source rows are read into DS under the name Add_To_Temp will look up.
            Read_To_DataSet("SELECT * FROM [ACC_B]", "ACC_B", DS)
            FrmMain.Bar1.Maximum = DS.Tables("ACC_B").Rows.Count
            For I = 0 To DS.Tables("ACC_B").Rows.Count - 1
                Add_To_Temp(I, "ACC_B")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            ' After Clear, DS still holds the ACC_A and ACC_B tables, but neither has any rows
            ' left.
            DS.Clear()


            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جداول الإيصالات"
            Else
                FrmMain.SP7.Text = "Copying Receipts Tables ..."
            End If
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_D")
            Read_To_DataSet("SELECT * FROM [ACC_D]", "ACC_D", DS)
            ' Maximum follows each table's own count. A 3-row table fills the bar in three steps,
            ' while a 3000-row table takes three thousand.
            FrmMain.Bar1.Maximum = DS.Tables("ACC_D").Rows.Count
            For I = 0 To DS.Tables("ACC_D").Rows.Count - 1
                Add_To_Temp(I, "ACC_D")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
            ' ACC_E, ACC_K, ACC_S and ACC_T share the receipts status text. The status text
            ' changes only where a new heading is set.
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_E")
            ' Each table name appears in several places: the Open_Rec query, the Read_To_DataSet
            ' query and DS name, the Rows.Count lookups and the Add_To_Temp call. A new table
            ' needs every one of these and a matching Case in Add_To_Temp. Without the Case, each
            ' row is added with no fields set.
            Read_To_DataSet("SELECT * FROM [ACC_E]", "ACC_E", DS)
            FrmMain.Bar1.Maximum = DS.Tables("ACC_E").Rows.Count
            For I = 0 To DS.Tables("ACC_E").Rows.Count - 1
                Add_To_Temp(I, "ACC_E")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_K")
            Read_To_DataSet("SELECT * FROM [ACC_K]", "ACC_K", DS)
            FrmMain.Bar1.Maximum = DS.Tables("ACC_K").Rows.Count
            ' If Read_To_DataSet leaves no ACC_K table in DS, this Rows.Count lookup raises an
            ' error, and the copy stops in BackupFailed.
            For I = 0 To DS.Tables("ACC_K").Rows.Count - 1
                Add_To_Temp(I, "ACC_K")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_S")
            Read_To_DataSet("SELECT * FROM [ACC_S]", "ACC_S", DS)
            FrmMain.Bar1.Maximum = DS.Tables("ACC_S").Rows.Count
            For I = 0 To DS.Tables("ACC_S").Rows.Count - 1
                Add_To_Temp(I, "ACC_S")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_T")
            Read_To_DataSet("SELECT * FROM [ACC_T]", "ACC_T", DS)
            FrmMain.Bar1.Maximum = DS.Tables("ACC_T").Rows.Count
            For I = 0 To DS.Tables("ACC_T").Rows.Count - 1
                Add_To_Temp(I, "ACC_T")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()


            ' The text set here stays on SP7 until the next heading replaces it, or until NameData
            ' is put back.
            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جدول الإختصارات الخاصة"
            Else
                FrmMain.SP7.Text = "Copying Abbreviation Special Table ..."
            End If
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_X")
            Read_To_DataSet("SELECT * FROM [ACC_X]", "ACC_X", DS)
            FrmMain.Bar1.Maximum = DS.Tables("ACC_X").Rows.Count
            For I = 0 To DS.Tables("ACC_X").Rows.Count - 1
                Add_To_Temp(I, "ACC_X")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()


            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جدول العملات"
            Else
                FrmMain.SP7.Text = "Copying Currencies Table ..."
            End If
            ' ACC_Y has its own heading, so its rows are shown apart from the other account
            ' tables.
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_Y")
            Read_To_DataSet("SELECT * FROM [ACC_Y]", "ACC_Y", DS)
            FrmMain.Bar1.Maximum = DS.Tables("ACC_Y").Rows.Count
            For I = 0 To DS.Tables("ACC_Y").Rows.Count - 1
                Add_To_Temp(I, "ACC_Y")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()


            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جدول مندوبين المبيعات"
            Else
                FrmMain.SP7.Text = "Copying Salesmen Table ..."
            End If
            ' ACC_Z is read into DS with the same name that is passed to Add_To_Temp, as in every
            ' block.
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_Z")
            Read_To_DataSet("SELECT * FROM [ACC_Z]", "ACC_Z", DS)
            FrmMain.Bar1.Maximum = DS.Tables("ACC_Z").Rows.Count
            For I = 0 To DS.Tables("ACC_Z").Rows.Count - 1
                Add_To_Temp(I, "ACC_Z")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()


            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جدول البائعين"
            Else
                FrmMain.SP7.Text = "Copying Salesmen Table ..."
            End If
            ' Employee is the only table under this heading. The next heading is set for Emp_A.
            Open_Rec(dbTemp, TDataRc, "Select * From Employee")
            Read_To_DataSet("SELECT * FROM [Employee]", "Employee", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Employee").Rows.Count
            For I = 0 To DS.Tables("Employee").Rows.Count - 1
                Add_To_Temp(I, "Employee")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()


            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جدول المسارات"
            Else
                FrmMain.SP7.Text = "Copying Paths Table ..."
            End If
            ' The paths heading set just above covers Emp_A and the three Emp tables that follow.
            Open_Rec(dbTemp, TDataRc, "Select * From Emp_A")
            Read_To_DataSet("SELECT * FROM [Emp_A]", "Emp_A", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Emp_A").Rows.Count
            For I = 0 To DS.Tables("Emp_A").Rows.Count - 1
                Add_To_Temp(I, "Emp_A")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()

            ' Emp_B, Emp_C and Emp_S are copied while the paths heading is still shown.
            Open_Rec(dbTemp, TDataRc, "Select * From Emp_B")
            Read_To_DataSet("SELECT * FROM [Emp_B]", "Emp_B", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Emp_B").Rows.Count
            For I = 0 To DS.Tables("Emp_B").Rows.Count - 1
                Add_To_Temp(I, "Emp_B")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()

            Open_Rec(dbTemp, TDataRc, "Select * From Emp_C")
            Read_To_DataSet("SELECT * FROM [Emp_C]", "Emp_C", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Emp_C").Rows.Count
            For I = 0 To DS.Tables("Emp_C").Rows.Count - 1
                Add_To_Temp(I, "Emp_C")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()

            ' Emp_S is the last table under the paths heading. Phones sets a new one.
            Open_Rec(dbTemp, TDataRc, "Select * From Emp_S")
            Read_To_DataSet("SELECT * FROM [Emp_S]", "Emp_S", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Emp_S").Rows.Count
            For I = 0 To DS.Tables("Emp_S").Rows.Count - 1
                Add_To_Temp(I, "Emp_S")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()


            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جدول دليل الهاتف"
            Else
                FrmMain.SP7.Text = "Copying Telephone Book Table ..."
            End If
            ' Phones runs alone under the telephone book heading.
            Open_Rec(dbTemp, TDataRc, "Select * From Phones")
            Read_To_DataSet("SELECT * FROM [Phones]", "Phones", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Phones").Rows.Count
            For I = 0 To DS.Tables("Phones").Rows.Count - 1
                Add_To_Temp(I, "Phones")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()


            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جداول أذونات المستثمرين"
            Else
                FrmMain.SP7.Text = "Copying Private Operations Tables ..."
            End If
            Open_Rec(dbTemp, TDataRc, "Select * From Constants")
            Read_To_DataSet("SELECT * FROM [Constants]", "Constants", DS)
            ' For Constants, Add_To_Temp also loops over Check0 to Check39 on each row. The bar
            ' still moves one step per row, however wide the row is.
            FrmMain.Bar1.Maximum = DS.Tables("Constants").Rows.Count
            For I = 0 To DS.Tables("Constants").Rows.Count - 1
                Add_To_Temp(I, "Constants")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
            ' Others, Users, Emp_Users, List and Panel run under the same heading as Constants.
            Open_Rec(dbTemp, TDataRc, "Select * From Others")
            Read_To_DataSet("SELECT * FROM [Others]", "Others", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Others").Rows.Count
            For I = 0 To DS.Tables("Others").Rows.Count - 1
                Add_To_Temp(I, "Others")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
            ' Each Users row writes 174 fields in Add_To_Temp: five named ones plus U1 to U169.
            Open_Rec(dbTemp, TDataRc, "Select * From Users")
            Read_To_DataSet("SELECT * FROM [Users]", "Users", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Users").Rows.Count
            For I = 0 To DS.Tables("Users").Rows.Count - 1
                Add_To_Temp(I, "Users")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
            ' Each Emp_Users row writes Number plus U1 to U100, which is 101 fields.
            Open_Rec(dbTemp, TDataRc, "Select * From Emp_Users")
            Read_To_DataSet("SELECT * FROM [Emp_Users]", "Emp_Users", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Emp_Users").Rows.Count
            For I = 0 To DS.Tables("Emp_Users").Rows.Count - 1
                Add_To_Temp(I, "Emp_Users")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
            Open_Rec(dbTemp, TDataRc, "Select * From List")
            ' Only this table is read sorted, so its rows go into the backup in Table_Number,
            ' Serial_Number order rather than the order the source returns them.
            Read_To_DataSet("SELECT * FROM [List] Order By Table_Number, Serial_Number", "List", DS)
            ' Sorting does not change the row count, so Maximum here is the same as for an
            ' unsorted read of List.
            FrmMain.Bar1.Maximum = DS.Tables("List").Rows.Count
            For I = 0 To DS.Tables("List").Rows.Count - 1
                Add_To_Temp(I, "List")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
            ' Panel is the last table under the heading set for Constants.
            Open_Rec(dbTemp, TDataRc, "Select * From Panel")
            Read_To_DataSet("SELECT * FROM [Panel]", "Panel", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Panel").Rows.Count
            For I = 0 To DS.Tables("Panel").Rows.Count - 1
                Add_To_Temp(I, "Panel")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()


            ' This heading covers Stock_A, Stock_B and Stock_C. The next one is set before
            ' Stock_D.
            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جداول المواد"
            Else
                FrmMain.SP7.Text = "Copying Products Tables ..."
            End If
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_A")
            Read_To_DataSet("SELECT * FROM [Stock_A]", "Stock_A", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_A").Rows.Count
            For I = 0 To DS.Tables("Stock_A").Rows.Count - 1
                Add_To_Temp(I, "Stock_A")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_B")
            Read_To_DataSet("SELECT * FROM [Stock_B]", "Stock_B", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_B").Rows.Count
            For I = 0 To DS.Tables("Stock_B").Rows.Count - 1
                Add_To_Temp(I, "Stock_B")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_C")
            Read_To_DataSet("SELECT * FROM [Stock_C]", "Stock_C", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_C").Rows.Count
            For I = 0 To DS.Tables("Stock_C").Rows.Count - 1
                Add_To_Temp(I, "Stock_C")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()

            ' This heading stays in place for Stock_D, Stock_F, Stock_G, Stock_I, Stock_J, Stock_L
            ' and Stock_M.
            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جداول فواتير المواد"
            Else
                FrmMain.SP7.Text = "Copying Product Invoices Tables ..."
            End If
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_D")
            Read_To_DataSet("SELECT * FROM [Stock_D]", "Stock_D", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_D").Rows.Count
            For I = 0 To DS.Tables("Stock_D").Rows.Count - 1
                Add_To_Temp(I, "Stock_D")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_F")
            Read_To_DataSet("SELECT * FROM [Stock_F]", "Stock_F", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_F").Rows.Count
            For I = 0 To DS.Tables("Stock_F").Rows.Count - 1
                Add_To_Temp(I, "Stock_F")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_G")
            Read_To_DataSet("SELECT * FROM [Stock_G]", "Stock_G", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_G").Rows.Count
            For I = 0 To DS.Tables("Stock_G").Rows.Count - 1
                Add_To_Temp(I, "Stock_G")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
            ' Stock_I goes through the same open, read, copy, close and clear cycle as every other
            ' table. Only the table name changes.
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_I")
            Read_To_DataSet("SELECT * FROM [Stock_I]", "Stock_I", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_I").Rows.Count
            For I = 0 To DS.Tables("Stock_I").Rows.Count - 1
                Add_To_Temp(I, "Stock_I")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_J")
            Read_To_DataSet("SELECT * FROM [Stock_J]", "Stock_J", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_J").Rows.Count
            For I = 0 To DS.Tables("Stock_J").Rows.Count - 1
                Add_To_Temp(I, "Stock_J")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_L")
            Read_To_DataSet("SELECT * FROM [Stock_L]", "Stock_L", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_L").Rows.Count
            For I = 0 To DS.Tables("Stock_L").Rows.Count - 1
                Add_To_Temp(I, "Stock_L")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_M")
            Read_To_DataSet("SELECT * FROM [Stock_M]", "Stock_M", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_M").Rows.Count
            For I = 0 To DS.Tables("Stock_M").Rows.Count - 1
                Add_To_Temp(I, "Stock_M")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()


            ' Stock_V gets the warehouses heading, and Stock_W gets its own heading right after.
            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جدول المستودعات"
            Else
                FrmMain.SP7.Text = "Copying Warehouses Tables ..."
            End If
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_V")
            Read_To_DataSet("SELECT * FROM [Stock_V]", "Stock_V", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_V").Rows.Count
            For I = 0 To DS.Tables("Stock_V").Rows.Count - 1
                Add_To_Temp(I, "Stock_V")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()


            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جدول المجموعات"
            Else
                FrmMain.SP7.Text = "Copying Groups Tables ..."
            End If
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_W")
            Read_To_DataSet("SELECT * FROM [Stock_W]", "Stock_W", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_W").Rows.Count
            For I = 0 To DS.Tables("Stock_W").Rows.Count - 1
                Add_To_Temp(I, "Stock_W")
                FrmMain.Bar1.Value = I + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            ' This is the last table. After this Clear, DS holds no rows from the backup.
            DS.Clear()


            ' Closing the connection releases the backup file before the message appears, so the
            ' user can move or copy it at once.
            dbTemp.Close()
            ' The cursor is set back before the message box, so the box appears with the normal
            ' pointer.
            FrmMain.Cursor = Cursors.Default
            FrmMain.Bar1.Visible = False
            ' Puts back the normal status text that the copy headings replaced.
            FrmMain.SP7.Text = NameData
            ' The success text is LMessage(12), with STitle as the caption. It appears only after
            ' every table has been copied without an error reaching this method.
            MessageBox.Show(LMessage(12), STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ' Exit Sub stops both the success path and the cancel path before the BackupFailed label,
        ' so the handler runs only after an error.
        Exit Sub
BackupFailed:
        ' Checking State first means Close is called only on an open connection. A failure before
        ' the Open above can find dbTemp in either state.
        If dbTemp.State = 1 Then dbTemp.Close()
        FrmMain.Cursor = Cursors.Default
        FrmMain.Bar1.Visible = False
        ' NameData is put back here just as on the success path, so a failed backup leaves the
        ' same status text as a finished one.
        FrmMain.SP7.Text = NameData
        ' Err.Description is the text of the error that jumped here, and it is shown in place of
        ' LMessage(12). The handler does not delete the backup file, so any rows already saved
        ' stay in it.
        MessageBox.Show(Err.Description, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub


End Module
