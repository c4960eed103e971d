' Builds an Access .MDB file for the point-of-sale side. It copies Backup.dat into a user-chosen
' file with JRO's CompactDatabase, copies the rows of each checked group of tables into it over
' the ADO connection dbTemp, and then offers the file for e-mail. Each section opens TDataRc,
' TDataRc1 and TDataRc2 on the export file, loads source rows into DS with Read_To_DataSet, and
' hands each row index to Add_To_Temp, Add_To_Temp1 or Add_To_Temp2. Export_Stock_F and
' Export_ACC_D close those recordsets and clear DS when they finish, so each section reopens them
' first. Exported source rows get a flag (Tools, GNum, CPay or Audit) that the selecting queries
' filter on.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Module Module5
    ''' <summary>
    ''' Copies each selected ACC_D header, its ACC_E lines and its linked Stock_D rows, and marks
    ''' the header audited. The three recordsets must already be open, and ACC_D must be loaded
    ''' in DS.
    ''' </summary>
    Private Sub Export_ACC_D()
        ' A failing step rises to POS_Export_Err, so the header it failed on is not marked audited.
        On Error GoTo 0
        Dim i, x, y As Integer
        '''''''''''''''''''''''''''''''''' تصدير السندات ''''''''''''''''''''''''''''''''''''''
        FrmMain.Bar1.Maximum = DS.Tables("ACC_D").Rows.Count
        ' Each pass handles one header row. If ACC_D has no rows, the loop body never runs, but
        ' the recordsets are still closed and DS is still cleared below.
        For i = 0 To DS.Tables("ACC_D").Rows.Count - 1
            Add_To_Temp(i, "ACC_D")
            ' The lines are found by the header's Number, which is joined straight into the SQL
            ' text.
            Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & DS.Tables("ACC_D").Rows(i).Item("Number").ToString, "ACC_E", DS)
            For x = 0 To DS.Tables("ACC_E").Rows.Count - 1
                Add_To_Temp1(x, "ACC_E")
            Next
            ' Emptying the table here keeps one header's ACC_E rows out of DS when the next
            ' header's lines are read.
            DS.Tables("ACC_E").Clear()
            ' The linked rows are the Stock_D rows whose UPrice equals the header's Number, whose
            ' CodeA is empty and whose NumInv is zero. Export_Stock_F uses a different link.
            Read_To_DataSet("SELECT * FROM [Stock_D] Where [UPrice] = " & DS.Tables("ACC_D").Rows(i).Item("Number").ToString & " And [CodeA] = '' And [NumInv] = 0", "Stock_D", DS)
            For y = 0 To DS.Tables("Stock_D").Rows.Count - 1
                Add_To_Temp2(y, "Stock_D")
            Next
            DS.Tables("Stock_D").Clear()
            ' This runs only after the header, its lines and its Stock_D rows have all been handed
            ' over. The Number goes in as parameter @P0 instead of being joined into the text.
            Data_Execute("UPDATE [ACC_D] SET [Audit] = " & Change_To_String(True) & " WHERE [Number] = @P0", DS.Tables("ACC_D").Rows(i).Item("Number"))

            ' Maximum was set to the row count, so the bar reaches it on the last header. For
            ' example, with 3 headers it shows 1, 2 and then 3.
            FrmMain.Bar1.Value = i + 1
            ' DoEvents lets the form repaint and update the bar while the loop runs.
            Application.DoEvents()
        Next
        ' Closing all three recordsets and clearing DS leaves nothing open. The caller must call
        ' Open_Rec again before the next section.
        TDataRc.Close()
        TDataRc1.Close()
        TDataRc2.Close()
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Copies each selected Stock_F header, its Stock_G lines in Num order and its Stock_D rows,
    ''' and sets the header's CPay to -1. It has the same preconditions as Export_ACC_D.
    ''' </summary>
    Private Sub Export_Stock_F()
        On Error GoTo 0
        Dim i, x, y As Integer
        FrmMain.Bar1.Maximum = DS.Tables("Stock_F").Rows.Count
        ' This loop follows Export_ACC_D step for step, but uses Stock_G for the lines and a
        ' different Stock_D link.
        For i = 0 To DS.Tables("Stock_F").Rows.Count - 1
            Add_To_Temp(i, "Stock_F")
            ' Ordering by Num hands the lines over in their Num sequence.
            Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString & " Order By [Num]", "Stock_G", DS)
            For x = 0 To DS.Tables("Stock_G").Rows.Count - 1
                Add_To_Temp1(x, "Stock_G")
            Next
            DS.Tables("Stock_G").Clear()
            ' Here Stock_D rows belong to the header when NumInv equals its Number and CodeB is
            ' not empty.
            Read_To_DataSet("SELECT * FROM [Stock_D] Where [NumInv] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString & " And [CodeB] <> '' And [NumInv] <> 0", "Stock_D", DS)
            For y = 0 To DS.Tables("Stock_D").Rows.Count - 1
                Add_To_Temp2(y, "Stock_D")
            Next
            DS.Tables("Stock_D").Clear()
            ' Setting CPay to -1 is what the CPay <> -1 filter in the caller's queries checks for.
            ' A document that is already marked is therefore not selected again.
            Data_Execute("UPDATE [Stock_F] SET [CPay] = -1 WHERE [Number] = @P0", DS.Tables("Stock_F").Rows(i).Item("Number"))
            FrmMain.Bar1.Value = i + 1
            Application.DoEvents()
        Next
        ' This is the same cleanup as in Export_ACC_D. The three recordsets must be reopened
        ' before the next section uses them.
        TDataRc.Close()
        TDataRc1.Close()
        TDataRc2.Close()
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Check1 covers customers, constants, salesmen and warehouses, and Check2 covers products,
    ''' Stock_C and categories. Check3 to Check7 cover sales invoices, delivery notes, entry notes,
    ''' transfers, and collection and dismantling. Check8 and Check9 each start the one receipts
    ''' section. The sections run in that fixed order into a single file.
    ''' </summary>
    Public Sub POS_Export_Database_Access(ByVal Check1 As Boolean, _
                                           ByVal Check2 As Boolean, _
                                           ByVal Check3 As Boolean, _
                                           ByVal Check4 As Boolean, _
                                           ByVal Check5 As Boolean, _
                                           ByVal Check6 As Boolean, _
                                           ByVal Check7 As Boolean, _
                                           ByVal Check8 As Boolean, _
                                           ByVal Check9 As Boolean)
        ' A failing statement stops the copy: POS_Export_Err says so, and no later section or flag
        ' update runs.
        On Error GoTo POS_Export_Err
        FrmMain.SaveFileDialog1.Filter = "Microsoft Office Access Files (*.MDB) | *.MDB"
        ' FileName is reset first, so a cancelled dialog leaves it empty and the Exit Sub below
        ' catches the cancel.
        FrmMain.SaveFileDialog1.FileName = ""
        FrmMain.SaveFileDialog1.Title = FrmMain.MenuF6.Text
        FrmMain.SaveFileDialog1.InitialDirectory = ""
        FrmMain.SaveFileDialog1.ValidateNames = False
        FrmMain.SaveFileDialog1.ShowDialog()
        If FrmMain.SaveFileDialog1.FileName = "" Then Exit Sub

        Dim i, A, B, C, D, E, F, G As Integer
        Dim Open_Copy As Boolean = True

        ' The last four characters are compared in upper case, so ".mdb" is accepted. For example,
        ' "C:\out\pos" ends in "\pos" and becomes "C:\out\pos.MDB".
        If UCase(Mid(FrmMain.SaveFileDialog1.FileName, Len(FrmMain.SaveFileDialog1.FileName) - 3, 4)) <> ".MDB" Then
            FrmMain.SaveFileDialog1.FileName = FrmMain.SaveFileDialog1.FileName & ".MDB"
        End If
        ' The compaction below writes a new file and needs a destination that does not exist yet,
        ' so any older file at that path is deleted first.
        If System.IO.File.Exists(FrmMain.SaveFileDialog1.FileName) Then
            System.IO.File.Delete(FrmMain.SaveFileDialog1.FileName)
        End If

        FrmMain.Cursor = Cursors.WaitCursor
        Dim F1 As Object = CreateObject("JRO.JetEngine")
        ' Compacting Backup.dat from the program folder into the chosen path gives a fresh copy of
        ' that database, which is then used as the export target.
        F1.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Backup.dat", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FrmMain.SaveFileDialog1.FileName)

        ' A State of 1 means the ADO connection is open. Any earlier connection is closed, so
        ' dbTemp points only at the new file.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FrmMain.SaveFileDialog1.FileName)
        ' If the connection did not open, the wait cursor is reset, the last error text is shown,
        ' and the export stops before any table is touched.
        If dbTemp.State <> 1 Then
            FrmMain.Cursor = Cursors.Default
            MessageBox.Show(Err.Description, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        FrmMain.Bar1.Visible = True
        If Check1 = True Then
            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جدول الزبائن"
            Else
                FrmMain.SP7.Text = "Copying Customers Table ..."
            End If
            ' Each table follows the same order: open the target recordset, load the source rows
            ' into DS, hand over each row, close the recordset and clear DS.
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_A")
            ' The boolean literal depends on the engine: it is quoted for SQL Server and bare for
            ' Jet.
            If DatabaseType = DBType.SqlServer Then
                Read_To_DataSet("SELECT * FROM [ACC_A] Where Mos = 1 And Tools = 'False'", "ACC_A", DS)
            Else
                Read_To_DataSet("SELECT * FROM [ACC_A] Where Mos = 1 And Tools = False", "ACC_A", DS)
            End If
            FrmMain.Bar1.Maximum = DS.Tables("ACC_A").Rows.Count
            For A = 0 To DS.Tables("ACC_A").Rows.Count - 1
                Add_To_Temp(A, "ACC_A")
                FrmMain.Bar1.Value = A + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()

            Open_Rec(dbTemp, TDataRc, "Select * From Constants")
            Read_To_DataSet("SELECT * FROM [Constants]", "Constants", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Constants").Rows.Count
            For B = 0 To DS.Tables("Constants").Rows.Count - 1
                Add_To_Temp(B, "Constants")
                FrmMain.Bar1.Value = B + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
            ' Tools is set only after both ACC_A and Constants are handed over. Rows that now
            ' carry Tools no longer meet the Tools = False filter used above.
            Data_UpDate("ACC_A", "[Tools] = " & Change_To_String(True), "")

            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جدول مندوبين المبيعات"
            Else
                FrmMain.SP7.Text = "Copying Salesmen Table ..."
            End If
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_Z")
            Read_To_DataSet("SELECT * FROM [ACC_Z]", "ACC_Z", DS)
            FrmMain.Bar1.Maximum = DS.Tables("ACC_Z").Rows.Count
            For C = 0 To DS.Tables("ACC_Z").Rows.Count - 1
                Add_To_Temp(C, "ACC_Z")
                FrmMain.Bar1.Value = C + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()

            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جدول المستودعات"
            Else
                FrmMain.SP7.Text = "Copying Warehouses Tables ..."
            End If
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_V")
            Read_To_DataSet("SELECT * FROM [Stock_V]", "Stock_V", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_V").Rows.Count
            For D = 0 To DS.Tables("Stock_V").Rows.Count - 1
                Add_To_Temp(D, "Stock_V")
                FrmMain.Bar1.Value = D + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
        End If

        If Check2 = True Then
            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جداول المواد"
            Else
                FrmMain.SP7.Text = "Copying Products Tables ..."
            End If
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_A")
            ' Only products with GNum = 0 are read. The Data_UpDate below sets GNum to 1 once
            ' Stock_C has also been handed over.
            Read_To_DataSet("SELECT * FROM Stock_A Where GNum = 0", "Stock_A", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_A").Rows.Count
            For E = 0 To DS.Tables("Stock_A").Rows.Count - 1
                Add_To_Temp(E, "Stock_A")
                FrmMain.Bar1.Value = E + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()

            Open_Rec(dbTemp, TDataRc, "Select * From Stock_C")
            Read_To_DataSet("SELECT * FROM [Stock_C]", "Stock_C", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_C").Rows.Count
            For F = 0 To DS.Tables("Stock_C").Rows.Count - 1
                Add_To_Temp(F, "Stock_C")
                FrmMain.Bar1.Value = F + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
            Data_UpDate("Stock_A", "[GNum] = 1", "")

            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جدول المجموعات"
            Else
                FrmMain.SP7.Text = "Copying Categoris Tables ..."
            End If
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_W")
            Read_To_DataSet("SELECT * FROM [Stock_W]", "Stock_W", DS)
            FrmMain.Bar1.Maximum = DS.Tables("Stock_W").Rows.Count
            For G = 0 To DS.Tables("Stock_W").Rows.Count - 1
                Add_To_Temp(G, "Stock_W")
                FrmMain.Bar1.Value = G + 1
                Application.DoEvents()
            Next
            TDataRc.Close()
            DS.Clear()
        End If

        If Check3 = True Then
            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جداول فواتير المبيعات"
            Else
                FrmMain.SP7.Text = "Copying Sales Invoices Tables ..."
            End If
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_F")
            Open_Rec(dbTemp, TDataRc1, "Select * From Stock_G")
            Open_Rec(dbTemp, TDataRc2, "Select * From Stock_D")
            ' Only rows with CPay other than -1 are read, and Export_Stock_F sets CPay to -1 on each
            ' row it copies. Each document therefore goes into one export file.
            Read_To_DataSet("SELECT * FROM [Stock_F] Where [CPay] <> -1 And ([CodeInv] = 0 Or [CodeInv] = 8) Order By [Date], [NumB]", "Stock_F", DS)
            Export_Stock_F()

            ' Export_Stock_F closed all three recordsets, so they are reopened here on ACC_D,
            ' ACC_E and Stock_D before the vouchers are loaded.
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_D")
            Open_Rec(dbTemp, TDataRc1, "Select * From ACC_E")
            Open_Rec(dbTemp, TDataRc2, "Select * From Stock_D")
            If DatabaseType = DBType.SqlServer Then
                ' The vouchers here have Code 5 or 8 and an Audit value that is still false.
                ' Export_ACC_D then marks each one it copies.
                Read_To_DataSet("SELECT * FROM [ACC_D] Where ([Code] = 5 Or [Code] = 8) And [Audit] = 'False'", "ACC_D", DS)
            Else
                Read_To_DataSet("SELECT * FROM [ACC_D] Where ([Code] = 5 Or [Code] = 8) And [Audit] = False", "ACC_D", DS)
            End If
            Export_ACC_D()
        End If

        If Check4 = True Then
            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جداول مذكرات الإخراج"
            Else
                FrmMain.SP7.Text = "Copying Delivery Notes Tables ..."
            End If
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_F")
            Open_Rec(dbTemp, TDataRc1, "Select * From Stock_G")
            Open_Rec(dbTemp, TDataRc2, "Select * From Stock_D")
            ' Delivery notes are picked by NoInv matching either of two literal texts. The same
            ' two texts select the matching ACC_D rows further down.
            Read_To_DataSet("SELECT * FROM [Stock_F] Where [CPay] <> -1 And ([NoInv] = 'إخراج' Or [NoInv] = 'مر.إخراج') Order By [Date], [NumB]", "Stock_F", DS)
            Export_Stock_F()

            Open_Rec(dbTemp, TDataRc, "Select * From ACC_D")
            Open_Rec(dbTemp, TDataRc1, "Select * From ACC_E")
            Open_Rec(dbTemp, TDataRc2, "Select * From Stock_D")
            If DatabaseType = DBType.SqlServer Then
                Read_To_DataSet("SELECT * FROM [ACC_D] Where ([NoInv] = 'إخراج' Or [NoInv] = 'مر.إخراج') And [Audit] = 'False'", "ACC_D", DS)
            Else
                Read_To_DataSet("SELECT * FROM [ACC_D] Where ([NoInv] = 'إخراج' Or [NoInv] = 'مر.إخراج') And [Audit] = False", "ACC_D", DS)
            End If
            Export_ACC_D()
        End If

        If Check5 = True Then
            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جداول مذكرات الإدخال"
            Else
                FrmMain.SP7.Text = "Copying Entry Notes Tables ..."
            End If
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_F")
            Open_Rec(dbTemp, TDataRc1, "Select * From Stock_G")
            Open_Rec(dbTemp, TDataRc2, "Select * From Stock_D")
            ' Entry notes use a single NoInv text. Otherwise the section follows the same two
            ' steps as delivery notes.
            Read_To_DataSet("SELECT * FROM [Stock_F] Where [CPay] <> -1 And [NoInv] = 'إدخال' Order By [Date], [NumB]", "Stock_F", DS)
            Export_Stock_F()

            Open_Rec(dbTemp, TDataRc, "Select * From ACC_D")
            Open_Rec(dbTemp, TDataRc1, "Select * From ACC_E")
            Open_Rec(dbTemp, TDataRc2, "Select * From Stock_D")
            If DatabaseType = DBType.SqlServer Then
                Read_To_DataSet("SELECT * FROM [ACC_D] Where [NoInv] = 'إدخال' And [Audit] = 'False'", "ACC_D", DS)
            Else
                Read_To_DataSet("SELECT * FROM [ACC_D] Where [NoInv] = 'إدخال' And [Audit] = False", "ACC_D", DS)
            End If
            Export_ACC_D()
        End If

        If Check6 = True Then
            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جداول بطاقات المناقلة"
            Else
                FrmMain.SP7.Text = "Copying Transfers Of Products Tables ..."
            End If
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_F")
            Open_Rec(dbTemp, TDataRc1, "Select * From Stock_G")
            Open_Rec(dbTemp, TDataRc2, "Select * From Stock_D")
            ' Transfers, with CodeInv 7, copy only Stock_F with its Stock_G and Stock_D rows. No
            ' ACC_D step follows here.
            Read_To_DataSet("SELECT * FROM [Stock_F] Where [CPay] <> -1 And [CodeInv] = 7 Order By [Date], [NumB]", "Stock_F", DS)
            Export_Stock_F()
        End If

        If Check7 = True Then
            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جداول التجميع والتفكيك"
            Else
                FrmMain.SP7.Text = "Copying Collection && Dismantling Tables ..."
            End If
            Open_Rec(dbTemp, TDataRc, "Select * From Stock_F")
            Open_Rec(dbTemp, TDataRc1, "Select * From Stock_G")
            Open_Rec(dbTemp, TDataRc2, "Select * From Stock_D")
            ' Collection and dismantling documents use CodeInv 6 and also skip the ACC_D step.
            Read_To_DataSet("SELECT * FROM [Stock_F] Where [CPay] <> -1 And [CodeInv] = 6 Order By [Date], [NumB]", "Stock_F", DS)
            Export_Stock_F()
        End If

        ' Either flag runs this section, and it runs once even when both are set.
        If Check8 = True Or Check9 = True Then
            If xLang = 0 Then
                FrmMain.SP7.Text = "جاري نسخ جداول الإيصالات"
            Else
                FrmMain.SP7.Text = "Copying Receipts Table ..."
            End If
            Open_Rec(dbTemp, TDataRc, "Select * From ACC_D")
            Open_Rec(dbTemp, TDataRc1, "Select * From ACC_E")
            Open_Rec(dbTemp, TDataRc2, "Select * From Stock_D")
            If DatabaseType = DBType.SqlServer Then
                ' Receipts are the ACC_D rows with Code 2 that are not yet audited.
                Read_To_DataSet("SELECT * FROM [ACC_D] Where [Code] = 2 And [Audit] = 'False'", "ACC_D", DS)
            Else
                Read_To_DataSet("SELECT * FROM [ACC_D] Where [Code] = 2 And [Audit] = False", "ACC_D", DS)
            End If
            Export_ACC_D()
        End If
        ' The connection to the export file is closed before the success message and the e-mail
        ' offer.
        dbTemp.Close()
        FrmMain.Cursor = Cursors.Default
        FrmMain.Bar1.Visible = False
        FrmMain.SP7.Text = NameData
        MessageBox.Show(LMessage(12), STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Dim mySearch As FrmOutlookA
        Dim mySearchE As FrmOutlookE
        ' xLang 0 selects the Arabic form and any other value the English one. Both get the same
        ' recipient, subject and attachment path, with an empty CC and body.
        If xLang = 0 Then
            mySearch = New FrmOutlookA
            mySearch.sCC = ""
            mySearch.sTo = Users_ACC_T_ToEmail
            mySearch.sSubject = Users_UserName
            mySearch.sFilename = FrmMain.SaveFileDialog1.FileName
            mySearch.Label1.Text = "هل تريد إرسال الملف بالإيميل ؟"
            mySearch.sBody = ""
            mySearch.ShowDialog()
        Else
            mySearchE = New FrmOutlookE
            mySearchE.sCC = ""
            mySearchE.sTo = Users_ACC_T_ToEmail
            mySearchE.sSubject = Users_UserName
            mySearchE.sFilename = FrmMain.SaveFileDialog1.FileName
            mySearchE.Label1.Text = "Do You Want To Send File By E-mail ?"
            mySearchE.sBody = ""
            mySearchE.ShowDialog()
        End If
        ' This exit keeps the normal path from running into the error handler below.
        Exit Sub
POS_Export_Err:
        ' The partly filled export file is left at the chosen path. Only the connection, cursor,
        ' progress bar and status text are reset before the error text is shown.
        If dbTemp.State = 1 Then dbTemp.Close()
        FrmMain.Cursor = Cursors.Default
        FrmMain.Bar1.Visible = False
        FrmMain.SP7.Text = NameData
        MessageBox.Show(Err.Description, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
    ''' <summary>
    ''' Returns the file name between the last path separator and the last dot. This is done only
    ''' for Access databases, and other database types get SFile back unchanged.
    ''' </summary>
    Private Function Safe_Datafile(ByVal SFile As String) As String
        ' Resume Next lets the function return whatever it has built if a Mid call fails.
        On Error Resume Next
        Dim N, e, Q As Integer
        If DatabaseType <> DBType.Access Then
            Safe_Datafile = SFile
            Exit Function
        End If
        ' The result starts empty, so it stays empty if SFile has no dot or the dot comes before
        ' the last separator.
        Safe_Datafile = ""
        N = Len(SFile)
        ' Scans from the end, so the last "\" or "/" counts.
        While N >= 1
            If Mid(SFile, N, 1) = "\" Or Mid(SFile, N, 1) = "/" Then
                e = N + 1
                Exit While
            End If
            N = N - 1
        End While
        ' The second scan runs from the end again, so it finds the last dot. For example,
        ' "a.tar.mdb" stops at the final dot.
        N = Len(SFile)
        While N >= 1
            If Mid(SFile, N, 1) = "." Then
                Q = N - 1
                Exit While
            End If
            N = N - 1
        End While
        ' For "C:\Data\Shop.mdb", the last "\" is at position 8, so e is 9, and the dot is at 13,
        ' so Q is 12. Characters 9 to 12 give "Shop". For "C:\my.dir\file", e is 11 and Q is 4, so
        ' the loop is empty and the result stays empty.
        For N = e To Q
            Safe_Datafile = Safe_Datafile & Mid(SFile, N, 1)
        Next N
    End Function
End Module
