Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Report.mdb's tables are emptied, English labels are filled from Arabic ones, Temp.mdb's
    ''' numbered tables and rows are dropped, and then the Access database and both working files
    ''' are compacted. Close_Net runs before the question, so it runs even when the user answers No.
    ''' </summary>
    Private Sub MenuF4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF4.Click
        Call Close_Net()
        ' Nothing is cleared or compacted unless the user answers Yes.
        If MsgBox(LMessage(2), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            ' Declared As Object so that CompactDatabase is resolved at run time on whatever
            ' CreateObject returns.
            Dim TLDatabase As Object
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Close any earlier connection so Open does not fail on an already open dbTemp.
                If dbTemp.State = 1 Then dbTemp.Close()
                ' Every Execute below runs against Report.mdb until dbTemp is reopened on
                ' Temp.mdb.
                dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
                ' Any failing Execute, such as one on a table the file lacks, jumps to the Catch.
                ' Everything after it is then skipped, including the compaction, while the deletes
                ' already done stay done.
                dbTemp.Execute("Delete * From [ACC_A]")
                dbTemp.Execute("Delete * From [ACC_B]")
                dbTemp.Execute("Delete * From [ACC_D]")
                dbTemp.Execute("Delete * From [ACC_E]")
                dbTemp.Execute("Delete * From [ACC_K]")
                dbTemp.Execute("Delete * From [ACC_S]")
                dbTemp.Execute("Delete * From [ACC_T]")
                dbTemp.Execute("Delete * From [CardB1]")
                dbTemp.Execute("Delete * From [CardB2]")
                dbTemp.Execute("Delete * From [Constants]")
                dbTemp.Execute("Delete * From [Emp_A]")
                dbTemp.Execute("Delete * From [Emp_B]")
                dbTemp.Execute("Delete * From [Emp_C]")
                dbTemp.Execute("Delete * From [Employee]")
                dbTemp.Execute("Delete * From [FrmAN2]")
                dbTemp.Execute("Delete * From [FrmIN24]")
                dbTemp.Execute("Delete * From [Phones]")
                dbTemp.Execute("Delete * From [Save]")
                dbTemp.Execute("Delete * From [Stock_A]")
                dbTemp.Execute("Delete * From [Stock_C]")
                dbTemp.Execute("Delete * From [Stock_F]")
                dbTemp.Execute("Delete * From [Stock_G]")
                dbTemp.Execute("Delete * From [Stock_J]")
                dbTemp.Execute("Delete * From [Stock_L]")
                dbTemp.Execute("Delete * From [Stock_M]")
                dbTemp.Execute("Delete * From [Temp]")

                ' Each call fills an English column only on rows whose Arabic value matches the
                ' literal exactly. A value with no line here keeps whatever its English column
                ' held before.
                Data_UpDate("ACC_A", "[NameKhE] = 'Operating Account'", " Where [NameKh] = 'التشغيل'")
                ' Only rows whose NameKh is one of these four literals get an English NameKhE;
                ' other account names keep their old value.
                Data_UpDate("ACC_A", "[NameKhE] = 'Trading Account'", " Where [NameKh] = 'المتاجرة'")
                Data_UpDate("ACC_A", "[NameKhE] = 'Gains & Losses'", " Where [NameKh] = 'الأرباح والخسائر'")
                Data_UpDate("ACC_A", "[NameKhE] = 'Balance Sheet'", " Where [NameKh] = 'الميزانية'")
                ' The SSend to SSendE pair, Confirm and Draft, is written once per table: ACC_D,
                ' ACC_K, ACC_S, Stock_F and Stock_L. A new table with these columns needs its own
                ' pair.
                Data_UpDate("ACC_D", "[SSendE] = 'Confirm'", " Where [SSend] = 'مرحل'")
                Data_UpDate("ACC_D", "[SSendE] = 'Draft'", " Where [SSend] = 'غير مرحل'")
                Data_UpDate("ACC_K", "[SSendE] = 'Confirm'", " Where [SSend] = 'مرحل'")
                Data_UpDate("ACC_K", "[SSendE] = 'Draft'", " Where [SSend] = 'غير مرحل'")
                Data_UpDate("ACC_S", "[SSendE] = 'Confirm'", " Where [SSend] = 'مرحل'")
                Data_UpDate("ACC_S", "[SSendE] = 'Draft'", " Where [SSend] = 'غير مرحل'")
                ' The Pay column is rewritten in place to the current interface language. When
                ' xLang is 0 the English values become Arabic, otherwise Arabic becomes English.
                ' Running it again in the same language changes nothing.
                If xLang = 0 Then
                    Data_UpDate("Stock_B", "[Pay] = 'صالحة'", " Where [Pay] = 'Valid'")
                    Data_UpDate("Stock_B", "[Pay] = 'تالفة'", " Where [Pay] = 'InValid'")
                    Data_UpDate("Stock_F", "[Pay] = 'صالحة'", " Where [Pay] = 'Valid'")
                    Data_UpDate("Stock_F", "[Pay] = 'تالفة'", " Where [Pay] = 'InValid'")
                Else
                    Data_UpDate("Stock_B", "[Pay] = 'Valid'", " Where [Pay] = 'صالحة'")
                    Data_UpDate("Stock_B", "[Pay] = 'InValid'", " Where [Pay] = 'تالفة'")
                    Data_UpDate("Stock_F", "[Pay] = 'Valid'", " Where [Pay] = 'صالحة'")
                    Data_UpDate("Stock_F", "[Pay] = 'InValid'", " Where [Pay] = 'تالفة'")
                End If
                Data_UpDate("Stock_F", "[SSendE] = 'Confirm'", " Where [SSend] = 'مرحل'")
                Data_UpDate("Stock_F", "[SSendE] = 'Draft'", " Where [SSend] = 'غير مرحل'")
                Data_UpDate("Stock_L", "[SSendE] = 'Confirm'", " Where [SSend] = 'مرحل'")
                Data_UpDate("Stock_L", "[SSendE] = 'Draft'", " Where [SSend] = 'غير مرحل'")
                ' Only the credit payment kind is given an English TPayE, in ACC_A and Stock_F;
                ' other TPay values are left alone.
                Data_UpDate("ACC_A", "[TPayE] = 'By Credit'", " Where [TPay] = 'على الحساب'")
                Data_UpDate("Stock_F", "[TPayE] = 'By Credit'", " Where [TPay] = 'على الحساب'")

                ' ACC_D voucher kinds. Their English labels are kept apart from the invoice kinds
                ' below, which ACC_D shares with Stock_F.
                Data_UpDate("ACC_D", "[NoInvE] = 'Journal Voucher'", " Where [NoInv] = 'سند قيد'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Cash Voucher'", " Where [NoInv] = 'سند نقدي'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Receipt Voucher'", " Where [NoInv] = 'إيصال قبض'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Payment Voucher'", " Where [NoInv] = 'إيصال دفع'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Chq. Receivable'", " Where [NoInv] = 'أوراق قبض'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Chq. Payable'", " Where [NoInv] = 'أوراق دفع'")

                ' The same Arabic invoice kinds recur in ACC_D, Stock_F and Stock_L with identical
                ' English labels. A label changed in one group is not changed in the others, so
                ' keep them matched.
                Data_UpDate("ACC_D", "[NoInvE] = 'Opening Inventory'", " Where [NoInv] = 'أول المدة'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Sales'", " Where [NoInv] = 'مبيعات'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Returned Sales'", " Where [NoInv] = 'مر.مبيعات'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Purchases'", " Where [NoInv] = 'مشتريات'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Returned Purchases'", " Where [NoInv] = 'مر.مشتريات'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Products Out'", " Where [NoInv] = 'إخراج'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Products In'", " Where [NoInv] = 'إدخال'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Secretariats Out'", " Where [NoInv] = 'إخراج أمانات'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Secretariats In'", " Where [NoInv] = 'إدخال أمانات'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Cash Sales'", " Where [NoInv] = 'مبيعات نقدية'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Returned Cash Sales'", " Where [NoInv] = 'مر.مبيعات نقدية'")
                Data_UpDate("ACC_D", "[NoInvE] = 'POS Cash'", " Where [NoInv] = 'نقاط البيع'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Revealed Maintenance'", " Where [NoInv] = 'كشف صيانة'")

                ' The settlement kinds are listed for both ACC_D and ACC_S, and the two lists must
                ' stay the same.
                Data_UpDate("ACC_D", "[NoInvE] = 'Payment'", " Where [NoInv] = 'تسديد'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Endorsement'", " Where [NoInv] = 'تظهير'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Re-Endorsement'", " Where [NoInv] = 'إعادة من التظهير'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Returned'", " Where [NoInv] = 'مرتجع'")
                Data_UpDate("ACC_D", "[NoInvE] = 'Conciliation'", " Where [NoInv] = 'مصالحة'")

                ' ACC_K gets only the two cheque kinds, not the rest of ACC_D's list.
                Data_UpDate("ACC_K", "[NoInvE] = 'Chq. Receivable'", " Where [NoInv] = 'أوراق قبض'")
                Data_UpDate("ACC_K", "[NoInvE] = 'Chq. Payable'", " Where [NoInv] = 'أوراق دفع'")

                Data_UpDate("ACC_S", "[NoInvE] = 'Payment'", " Where [NoInv] = 'تسديد'")
                Data_UpDate("ACC_S", "[NoInvE] = 'Endorsement'", " Where [NoInv] = 'تظهير'")
                Data_UpDate("ACC_S", "[NoInvE] = 'Re-Endorsement'", " Where [NoInv] = 'إعادة من التظهير'")
                Data_UpDate("ACC_S", "[NoInvE] = 'Returned'", " Where [NoInv] = 'مرتجع'")
                Data_UpDate("ACC_S", "[NoInvE] = 'Conciliation'", " Where [NoInv] = 'مصالحة'")

                ' Stock_F adds order, quote, assembly, dismantling, correction, sample and
                ' transfer kinds that ACC_D lacks, but has no maintenance line.
                Data_UpDate("Stock_F", "[NoInvE] = 'Opening Inventory'", " Where [NoInv] = 'أول المدة'")
                Data_UpDate("Stock_F", "[NoInvE] = 'Sales'", " Where [NoInv] = 'مبيعات'")
                Data_UpDate("Stock_F", "[NoInvE] = 'Returned Sales'", " Where [NoInv] = 'مر.مبيعات'")
                Data_UpDate("Stock_F", "[NoInvE] = 'Purchases'", " Where [NoInv] = 'مشتريات'")
                Data_UpDate("Stock_F", "[NoInvE] = 'Returned Purchases'", " Where [NoInv] = 'مر.مشتريات'")
                Data_UpDate("Stock_F", "[NoInvE] = 'Products Out'", " Where [NoInv] = 'إخراج'")
                Data_UpDate("Stock_F", "[NoInvE] = 'Products In'", " Where [NoInv] = 'إدخال'")
                Data_UpDate("Stock_F", "[NoInvE] = 'Secretariats Out'", " Where [NoInv] = 'إخراج أمانات'")
                Data_UpDate("Stock_F", "[NoInvE] = 'Secretariats In'", " Where [NoInv] = 'إدخال أمانات'")
                Data_UpDate("Stock_F", "[NoInvE] = 'Cash Sales'", " Where [NoInv] = 'مبيعات نقدية'")
                Data_UpDate("Stock_F", "[NoInvE] = 'Returned Cash Sales'", " Where [NoInv] = 'مر.مبيعات نقدية'")
                Data_UpDate("Stock_F", "[NoInvE] = 'POS Cash'", " Where [NoInv] = 'نقاط البيع'")
                Data_UpDate("Stock_F", "[NoInvE] = 'Purchase Order'", " Where [NoInv] = 'طلب شراء'")
                Data_UpDate("Stock_F", "[NoInvE] = 'Quote'", " Where [NoInv] = 'عرض سعر'")
                Data_UpDate("Stock_F", "[NoInvE] = 'Collection Of Items'", " Where [NoInv] = 'تجميع'")
                Data_UpDate("Stock_F", "[NoInvE] = 'Dismantling Items'", " Where [NoInv] = 'تفكيك'")
                Data_UpDate("Stock_F", "[NoInvE] = 'Correction Items'", " Where [NoInv] = 'تصحيح'")
                Data_UpDate("Stock_F", "[NoInvE] = 'Produce Sample'", " Where [NoInv] = 'نموذج صنع'")
                Data_UpDate("Stock_F", "[NoInvE] = 'Transfers Of Items'", " Where [NoInv] = 'مناقلة'")

                ' Stock_L has no opening inventory or product in/out kinds; it adds purchase
                ' invoice, expenses invoice and purchase return.
                Data_UpDate("Stock_L", "[NoInvE] = 'Sales'", " Where [NoInv] = 'مبيعات'")
                Data_UpDate("Stock_L", "[NoInvE] = 'Returned Sales'", " Where [NoInv] = 'مر.مبيعات'")
                Data_UpDate("Stock_L", "[NoInvE] = 'Purchases'", " Where [NoInv] = 'مشتريات'")
                Data_UpDate("Stock_L", "[NoInvE] = 'Returned Purchases'", " Where [NoInv] = 'مر.مشتريات'")
                Data_UpDate("Stock_L", "[NoInvE] = 'Cash Sales'", " Where [NoInv] = 'مبيعات نقدية'")
                Data_UpDate("Stock_L", "[NoInvE] = 'Returned Cash Sales'", " Where [NoInv] = 'مر.مبيعات نقدية'")
                Data_UpDate("Stock_L", "[NoInvE] = 'Revealed Maintenance'", " Where [NoInv] = 'كشف صيانة'")
                Data_UpDate("Stock_L", "[NoInvE] = 'Purchase Invoice'", " Where [NoInv] = 'فاتورة شراء'")
                Data_UpDate("Stock_L", "[NoInvE] = 'Expenses Invoice'", " Where [NoInv] = 'فاتورة مصروف'")
                Data_UpDate("Stock_L", "[NoInvE] = 'Purchase Return'", " Where [NoInv] = 'مرتجع شراء'")

                ' State 1 is the open state of an ADODB connection. Calling Open on a connection
                ' that is already open raises an error, so it is closed before being pointed at
                ' another file.
                If dbTemp.State = 1 Then dbTemp.Close()
                ' From here on, Execute calls run against Temp.mdb.
                dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
                ' Delete_Temp_Tables runs while dbTemp points at Temp.mdb.
                Call Delete_Temp_Tables()
                ' This runs only after Delete_Temp_Tables, because that method reads the Temp
                ' table's Number values to know which tables to drop. Clearing Temp first would
                ' leave those tables behind.
                dbTemp.Execute("Delete * From [Save]")
                dbTemp.Execute("Delete * From [Temp]")
                ' Closed so that Temp.mdb is not held open when it is compacted at the end.
                dbTemp.Close()

                ' JRO's CompactDatabase will not write over an existing file, so each
                ' Compact_db1.mdb target is deleted before it is compacted into. The engine is
                ' late-bound through CreateObject, so a missing JRO registration fails here at run
                ' time and lands in the Catch.
                TLDatabase = CreateObject("JRO.JetEngine")

                ' Only an Access database is compacted; for a server database this block is
                ' skipped and only the two working files are compacted.
                If DatabaseType = DBType.Access Then
                    ' The file must not be held open by the program's own connection while it is
                    ' compacted and deleted.
                    AccessConnection.Close()
                    If System.IO.File.Exists(Application.StartupPath & "\Compact_db1.mdb") Then System.IO.File.Delete(Application.StartupPath & "\Compact_db1.mdb")
                    ' The file is compacted into Compact_db1.mdb and then compacted back under
                    ' DataName, so the database keeps its path and name.
                    TLDatabase.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataName, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Compact_db1.mdb")
                    System.IO.File.Delete(DataName)
                    TLDatabase.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Compact_db1.mdb", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataName)
                    System.IO.File.Delete(Application.StartupPath & "\Compact_db1.mdb")
                    ' Reopens the compacted file the same way Open_Database opens an existing one;
                    ' without this the program would be left with AccessConnection closed.
                    Call GeneralConnection(DataName, False)
                End If

                'Report Database
                If System.IO.File.Exists(Application.StartupPath & "\Report\Compact_db1.mdb") Then System.IO.File.Delete(Application.StartupPath & "\Report\Compact_db1.mdb")
                ' Unlike the main database, Report.mdb is compacted once to Compact_db1.mdb, the
                ' original is deleted, and the copy takes its name.
                TLDatabase.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Compact_db1.mdb")
                System.IO.File.Delete(Application.StartupPath & "\Report\Report.mdb")
                ' RenameFile takes only the new file name, not a path. The report and temp files
                ' are renamed in place rather than compacted twice as the main database is.
                My.Computer.FileSystem.RenameFile(Application.StartupPath & "\Report\Compact_db1.mdb", "Report.mdb")

                ' Temp Database
                If System.IO.File.Exists(Application.StartupPath & "\Temp\Compact_db1.mdb") Then System.IO.File.Delete(Application.StartupPath & "\Temp\Compact_db1.mdb")
                ' Same steps as for Report.mdb, in the Temp folder; dbTemp was closed earlier, so
                ' the file is free.
                TLDatabase.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Compact_db1.mdb")
                System.IO.File.Delete(Application.StartupPath & "\Temp\Temp.mdb")
                My.Computer.FileSystem.RenameFile(Application.StartupPath & "\Temp\Compact_db1.mdb", "Temp.mdb")

            Catch ex As Exception
                ' Only the exception text is shown. The steps before the failure are not undone.
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            ' The cursor is reset outside the Try, so it is restored after an error as well.
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' The shared FrmImp1 instance is shown; its VisibleChanged handler resets the texts and the
    ''' backup path on each showing.
    ''' </summary>
    Private Sub MenuF5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF5.Click
        FrmImp1.ShowDialog(Me)
    End Sub

    Private Sub MenuF6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF6.Click
        BackUp_Database_Access()
    End Sub

    Private Sub MenuF7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF7.Click
        ' When xLang is 0 the A form opens, otherwise the E form.
        If xLang = 0 Then
            ' The shared default instances are shown, one per interface language.
            FrmImpA2.ShowDialog(Me)
        Else
            FrmImpE2.ShowDialog(Me)
        End If
    End Sub

    Private Sub MenuF8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF8.Click
        BackUp_Database_SQLite()
    End Sub

    Private Sub MenuF9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF9.Click
        ' When xLang is 0 the A export form opens, otherwise the E form.
        If xLang = 0 Then
            FrmExpA1.ShowDialog(Me)
        Else
            FrmExpE1.ShowDialog(Me)
        End If
    End Sub

    Private Sub MenuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuExit.Click, ToolExit.Click
        ' Answering No leaves the program open and runs no backup.
        If MsgBox(LMessage(3), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            ' The backup runs only when a database name is set, and it finishes before the form
            ' closes.
            If DataName <> "" Then
                ' Backup_Dealy is called only when a database is open, which DataName being
                ' non-empty marks.
                Call Backup_Dealy()
            End If
            ' Closing raises FormClosing, which runs Close_Net and closes all three connections.
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Both language branches mirror each other. Right 8 opens the list form; without it the card
    ''' opens directly on a new row, with T_NumRec 0.
    ''' </summary>
    Private Sub MenuA1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuA1.Click
        If xLang = 0 Then
            ' Users_CheckL(8) picks which account form opens. Users_Check(10) picks modeless Show
            ' or modal ShowDialog for whichever form is chosen.
            If Users_CheckL(8) Then
                ' A new instance per click, so with Users_Check(10) several lists can be open at
                ' once as modeless forms.
                Dim FrmAAA As New FrmAAA1
                If Users_Check(10) Then
                    FrmAAA.Show(Me)
                Else
                    FrmAAA.ShowDialog(Me)
                End If
            Else
                Dim FrmANA As New FrmANA1
                ' These shared values are set after New but before Show, so they are in place when
                ' the form's Load handler runs.
                T_NumRec = 0
                tCodeR = ""
                ' New_Edit slot 0 belongs to this card. Here it follows right 3, whereas
                ' FrmListBase.Open_Card sets its slot to True for every new row.
                New_Edit(0) = Users_CheckL(3)
                If Users_Check(10) Then
                    FrmANA.Show(Me)
                Else
                    FrmANA.ShowDialog(Me)
                End If
            End If
        Else
            ' Same as the Arabic branch, using FrmAAE1 and FrmANE1.
            If Users_CheckL(8) Then
                Dim FrmAAE As New FrmAAE1
                If Users_Check(10) Then
                    FrmAAE.Show(Me)
                Else
                    FrmAAE.ShowDialog(Me)
                End If
            Else
                Dim FrmANE As New FrmANE1
                T_NumRec = 0
                tCodeR = ""
                New_Edit(0) = Users_CheckL(3)
                If Users_Check(10) Then
                    FrmANE.Show(Me)
                Else
                    FrmANE.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Despite its name, this handler is attached only to ToolA2.Click.
    ''' </summary>
    Private Sub MenuA2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolA2.Click
        ' tCodeR is emptied first in each branch, so the list path starts without the preset text
        ' that the card path sets below.
        If xLang = 0 Then
            tCodeR = ""
            ' Users_EmpChk(18) picks which customer form opens. Users_Check(10) again chooses
            ' modeless or modal.
            If Users_EmpChk(18) Then
                ' Right 18 from Users_EmpChk, not Users_CheckL, chooses the list form here.
                Dim FrmAAA As New FrmAAA2
                If Users_Check(10) Then
                    FrmAAA.Show(Me)
                Else
                    FrmAAA.ShowDialog(Me)
                End If
            Else
                Dim FrmANA As New FrmANA2
                T_NumRec = 0
                ' Unlike the account screen, tCodeR gets a preset text here. Each language branch
                ' uses its own literal.
                tCodeR = "زبون تجزئة"
                ' The customer screen uses slot 1 of New_Edit, while the account screen uses slot
                ' 0.
                New_Edit(1) = Users_EmpChk(13)
                ' The same modeless or modal choice as the account screen, for the customer card.
                If Users_Check(10) Then
                    FrmANA.Show(Me)
                Else
                    FrmANA.ShowDialog(Me)
                End If
            End If
        Else
            tCodeR = ""
            ' English mirror of the branch above, using FrmAAE2 and FrmANE2.
            If Users_EmpChk(18) Then
                Dim FrmAAE As New FrmAAE2
                If Users_Check(10) Then
                    FrmAAE.Show(Me)
                Else
                    FrmAAE.ShowDialog(Me)
                End If
            Else
                Dim FrmANE As New FrmANE2
                T_NumRec = 0
                ' The English counterpart of the Arabic preset text given to tCodeR in the other
                ' branch.
                tCodeR = "Retail Customer"
                ' This is the same slot 1 and right 13 as in the Arabic branch.
                New_Edit(1) = Users_EmpChk(13)
                If Users_Check(10) Then
                    FrmANE.Show(Me)
                Else
                    FrmANE.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

End Class
