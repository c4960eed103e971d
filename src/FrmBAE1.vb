Imports MySql.Data.MySqlClient
Imports ADODB
Public Class FrmBAE1
    ''' <summary>
    ''' R1 is the exchange ratio used by Add_To_Ti in mode 4. It is needed when an entry's E_Money
    ''' differs from the Money already stored on the temp row, so the entry's amounts can be scaled
    ''' before they are added.
    ''' </summary>
    Dim R1 As Double
    ''' <summary>
    ''' DS holds the ACC_A table that MoveAC reads for each grid row it processes, and Add_To_Ti
    ''' copies account header fields from its row 0. CN is the running Number given to each row
    ''' added to the temp table; MoveAC resets it to 0 at the start of each run.
    ''' </summary>
    Dim DS As New DataSet, CN As Integer = 0
    ''' <summary>
    ''' MoveAC sets this from PassGo right after OldGeneralConnection when CheckBox1 is checked.
    ''' While it is True, each account's entries are first read through the Old* connections and
    ''' only then through the current ones.
    ''' </summary>
    Dim LastPass As Boolean
    ''' <summary>
    ''' Keeps the end date that Get_Dates loaded into TDate. The option handlers either restore
    ''' TDate to this value or offset it from this value, so repeated offsets never stack.
    ''' </summary>
    Dim MDate As Date = Now.Date
    ''' <summary>
    ''' Acts as a gate. It is False during Load, so control events raised while the lists fill do
    ''' not refresh the grid early. MoveAC also sets it False while it runs, which blocks refreshes
    ''' and a second run, and restores it on both the success and the error path.
    ''' </summary>
    Dim Is_SP As Boolean = False
    Dim Width_List, Field_List, Caption1_List, Caption2_List As New ListBox
    ''' <summary>
    ''' DT is bound to the grid. DT1 receives the ACC_D_E entries for one account at a time. DT2
    ''' receives one Stock_F row for Add_To_Ti mode 2. DataTable.Load appends rows, so each table is
    ''' cleared after use.
    ''' </summary>
    Dim DT, DT1, DT2 As New DataTable
    ''' <summary>
    ''' ADODB recordset that MoveAC opens on the temp table TTi. Add_To_Ti writes through it, and
    ''' MoveAC later reuses it for the Save table in Report.mdb.
    ''' </summary>
    Dim TDataRc As New ADODB.Recordset
    ''' <summary>
    ''' Extra filter text taken from SFilter after the filter dialog returns. It is appended after
    ''' SWhere in every ACC_A query, and Load resets it to an empty filter.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' SWhere is rebuilt by Reading_Record on each refresh and is shared with CheckBox3. STable is
    ''' the column list placed after [Number] in the grid query; Get_Fields hands it to
    ''' Read_Records.
    ''' </summary>
    Dim SWhere, STable As String
    '-----------------------------------------------------------------------------------------------------------------------
    Private Function Sql_Text(ByVal S As String) As String
        ' Doubles each single quote so control text can sit inside '...' literals in the SQL built
        ' here; for example O'Hara becomes O''Hara.
        Return Replace(S, "'", "''")
    End Function
    '-----------------------------------------------------------------------------------------------------------------------
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        ' Each search box becomes a Like '%text%' term, so a partial entry matches anywhere within
        ' its column. The Phones box is tested against Phone1, Phone2, Phone3 and Fax joined by Or
        ' inside parentheses, so it narrows the result as a single term. [Mos] = 1 is always
        ' required, and the SSP(14) text is appended after it.
        S1 = " Where [Code] Like '%" & Sql_Text(SCode.Text) & "%' And [Name] Like '%" & Sql_Text(SName.Text) & "%'" & _
                " And [Addr6] Like '%" & Sql_Text(Addr6.Text) & "%' And [KindR] Like '%" & Sql_Text(KindR.Text) & "%'" & _
                " And [NameKhE] Like '%" & Sql_Text(NameKhE.Text) & "%'" & _
                " And ([Phone1] Like '%" & Sql_Text(Phones.Text) & "%' Or [Phone2] Like '%" & Sql_Text(Phones.Text) & "%'" & _
                " Or [Phone3] Like '%" & Sql_Text(Phones.Text) & "%' Or [Fax] Like '%" & Sql_Text(Phones.Text) & "%')" & _
                " And [KindE] Like '%" & Sql_Text(Kind.Text) & "%' And [NameKh] Like '%" & Sql_Text(NameKh.Text) & "%'" & _
                " And [Addr4] Like '%" & Sql_Text(Addr4.Text) & "%' And [Mos] = 1" & _
                SSP(14)
        ' CheckBox2 limits the list to accounts whose Rased is not zero.
        If CheckBox2.Checked Then S1 &= " And [Rased] <> 0"
        If Not Is_SP Then S1 &= " And [Number] = 0"
        ' The clause is built with bracketed names. For MySQL it goes through Replace_MySql before
        ' being stored, which lets the unbracketed MySQL queries in Flex_Ref append SWhere as it
        ' stands.
        If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)
    End Sub
    '-----------------------------------------------------------------------------------------------------------------------
    Private Sub Get_Fields()
        On Error Resume Next
        ' The lists are cleared first so repeated calls rebuild them instead of appending to them.
        Field_List.Items.Clear() : Width_List.Items.Clear() : Caption1_List.Items.Clear() : Caption2_List.Items.Clear()
        ' Number is placed first with width 0 and blank captions. This matches the SELECT
        ' [Number], STable column order, so grid column 0 is the hidden record number that
        ' DG_Click and the editor handlers read.
        Field_List.Items.Add("Number") : Width_List.Items.Add("0") : Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        ' Read_Records fills the four lists for key 102, the same value P02_Click passes to the
        ' filter dialog through T_NumRec.
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 102)
        For I As Integer = 0 To Field_List.Items.Count - 1
            ' These balance-type columns are hidden when Users_EmpChk(16) is False, which is the
            ' same check that hides the Maden and Daen labels in Flex_Ref. Maden, Daen and Bak are
            ' also in the unconditional list below, so in practice only Rased and SrasedE depend
            ' on this check.
            If (Field_List.Items(I) = "Maden" Or Field_List.Items(I) = "Daen" Or Field_List.Items(I) = "Bak" _
                Or Field_List.Items(I) = "Rased" Or Field_List.Items(I) = "SrasedE") And Not Users_EmpChk(16) Then
                Width_List.Items(I) = 0
            End If
            ' Every column named in this list gets width 0 whatever the user's rights, so it stays
            ' in the data but is not shown.
            If Field_List.Items(I) = "Addr6" Or Field_List.Items(I) = "CodeR" Or Field_List.Items(I) = "NameR" Or _
                Field_List.Items(I) = "Nationality" Or Field_List.Items(I) = "NameKhE" Or Field_List.Items(I) = "Identity" Or _
                Field_List.Items(I) = "Sol" Or Field_List.Items(I) = "Maden" Or Field_List.Items(I) = "Daen" Or _
                Field_List.Items(I) = "Bak" Or Field_List.Items(I) = "Money" Or Field_List.Items(I) = "Phone1" Or _
                Field_List.Items(I) = "Phone2" Or Field_List.Items(I) = "Phone3" Or Field_List.Items(I) = "Fax" Or _
                Field_List.Items(I) = "Addr1" Or Field_List.Items(I) = "Addr2" Or Field_List.Items(I) = "Addr3" Or _
                Field_List.Items(I) = "Addr5" Or Field_List.Items(I) = "Email" Or _
                Field_List.Items(I) = "TsaleE" Or Field_List.Items(I) = "Discount" Or _
                Field_List.Items(I) = "Day" Or Field_List.Items(I) = "PayPer" Or Field_List.Items(I) = "Note" Then
                Width_List.Items(I) = 0
            End If
        Next
    End Sub
    '-----------------------------------------------------------------------------------------------------------------------
    Private Sub S_Enabled()
        On Error Resume Next
        ' P05 and P06 start MoveAC. Both are enabled only when the grid has rows and
        ' Users_CheckL(156) is True; otherwise both are disabled.
        If DG.RowCount > 0 Then
            P05.Enabled = Users_CheckL(156) : P06.Enabled = Users_CheckL(156)
        Else
            P05.Enabled = False : P06.Enabled = False
        End If
    End Sub
    '-----------------------------------------------------------------------------------------------------------------------
    Private Sub Flex_Ref()
        On Error Resume Next
        ' Returns at once while Is_SP is False, which covers Load before the fields are ready and
        ' MoveAC while it runs.
        If Not Is_SP Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        ' Rebuilds SWhere from the current boxes, so the grid query, the two balance sums and
        ' CheckBox3 all use the same filter.
        Reading_Record(SWhere)
        ' The grid is unbound before DT is cleared and reloaded, so it does not keep a binding to
        ' rows being removed.
        DG.DataBindings.Clear() : DG.DataMember = "" : DG.ClearSelection() : DG.DataSource = Nothing : DT.Clear()
        ' Errors earlier in this method are skipped under Resume Next. Clearing here makes the
        ' Err.Number checks below report only a failure of the load itself.
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then
            ' The grid query selects Number followed by the STable columns, ordered by Code.
            ' GSearch(2) keeps the same filter and order with only the Number column. The Access
            ' and MySQL branches repeat this step with their own connection objects and name
            ' quoting.
            GSQLCmd = New Data.SqlClient.SqlCommand("SELECT [Number], " & STable & " FROM ACC_A" & SWhere & TSFilter & " Order By [Code]", GSQLConnection)
            GSearch(2) = "SELECT [Number] FROM ACC_A" & SWhere & TSFilter & " Order By [Code]"
            ' The reader is loaded into DT, DT is bound to the grid, and the reader is then
            ' closed.
            GDR = GSQLCmd.ExecuteReader : DT.Load(GDR) : DG.DataSource = DT : GDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT [Number], " & STable & " FROM ACC_A" & SWhere & TSFilter & " Order By [Code]", AccessConnection)
            GSearch(2) = "SELECT [Number] FROM ACC_A" & SWhere & TSFilter & " Order By [Code]"
            AccessDR = AccessCmd.ExecuteReader : DT.Load(AccessDR) : DG.DataSource = DT : AccessDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("SELECT Number, " & STable & " FROM ACC_A" & SWhere & TSFilter & " Order By Code", MySQLConnection)
            GSearch(2) = "SELECT Number FROM ACC_A" & SWhere & TSFilter & " Order By Code"
            MyDR = MySQLCmd.ExecuteReader : DT.Load(MyDR) : DG.DataSource = DT : MyDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            S_Enabled()
        End If
        ' Applies the widths and Caption2 texts from the parallel lists. It must run after
        ' binding, because only then do the columns exist.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If DG.RowCount > 0 Then
            ' The balance labels are preset to 0 before the sums run. If a sum comes back NULL
            ' because no filtered account has that SRased value, Math.Round fails under Resume
            ' Next, the assignment is skipped, and the preset 0 text stays.
            TQty.Text = "Customers Total : " & DG.Rows.Count : Maden.Text = "Debits Balance : 0" : Daen.Text = "Credits Balance : 0"
            If DatabaseType = DBType.SqlServer Then
                ' Reuses the grid's command object with new CommandText. It sums Rased over the
                ' filtered accounts whose SRased equals the literal tied to the Debits label; the
                ' next query does the same for the Credits label. Appending " And ..." works
                ' because SWhere always begins with Where.
                GSQLCmd.CommandText = "Select Sum([Rased]) AS SMaden From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'مدين'"
                ' The sum is rounded to Users_Digits places; for example, 1234.5678 with 2 digits
                ' shows as 1234.57.
                GDR = GSQLCmd.ExecuteReader : GDR.Read() : Maden.Text = "Debits Balance : " & Math.Round(GDR.Item("SMaden"), Users_Digits) : GDR.Close()
                GSQLCmd.CommandText = "Select Sum([Rased]) AS SDaen From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'دائن'"
                GDR = GSQLCmd.ExecuteReader : GDR.Read() : Daen.Text = "Credits Balance : " & Math.Round(GDR.Item("SDaen"), Users_Digits) : GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum([Rased]) AS SMaden From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'مدين'"
                AccessDR = AccessCmd.ExecuteReader : AccessDR.Read() : Maden.Text = "Debits Balance : " & Math.Round(AccessDR.Item("SMaden"), Users_Digits) : AccessDR.Close()
                AccessCmd.CommandText = "Select Sum([Rased]) AS SDaen From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'دائن'"
                AccessDR = AccessCmd.ExecuteReader : AccessDR.Read() : Daen.Text = "Credits Balance : " & Math.Round(AccessDR.Item("SDaen"), Users_Digits) : AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(Rased) AS SMaden From ACC_A" & SWhere & TSFilter & " And SRased = 'مدين'"
                MyDR = MySQLCmd.ExecuteReader : MyDR.Read() : Maden.Text = "Debits Balance : " & Math.Round(MyDR.Item("SMaden"), Users_Digits) : MyDR.Close()
                MySQLCmd.CommandText = "Select Sum(Rased) AS SDaen From ACC_A" & SWhere & TSFilter & " And SRased = 'دائن'"
                MyDR = MySQLCmd.ExecuteReader : MyDR.Read() : Daen.Text = "Credits Balance : " & Math.Round(MyDR.Item("SDaen"), Users_Digits) : MyDR.Close()
            End If
        Else
            TQty.Text = "Customers Total : 0" : Maden.Text = "Debits Balance : 0" : Daen.Text = "Credits Balance : 0"
        End If
        ' The balance labels are shown only to users for whom Users_EmpChk(16) is True, matching
        ' the column hiding in Get_Fields.
        If Not Users_EmpChk(16) Then
            Maden.Visible = False : Daen.Visible = False
        Else
            Maden.Visible = True : Daen.Visible = True
        End If
        Me.Cursor = Cursors.Default
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Applies the same two styles on every formatting event: rows use light green and
        ' alternating rows use white.
        DG.DefaultCellStyle.BackColor = Drawing.Color.LightGreen : DG.AlternatingRowsDefaultCellStyle.BackColor = Drawing.Color.White
    End Sub
    '========================================================================================================================
    Private Sub FrmBAE1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the form, and F5 repeats the search with the current boxes.
        If e.KeyCode = Keys.Escape Then Me.Close() : Exit Sub
        If e.KeyCode = Keys.F5 Then Flex_Ref()
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub FrmBAE1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Is_SP is held False while the lists below fill, so their change events do not call
        ' Flex_Ref before Get_Fields has built STable.
        Is_SP = False : TSFilter = ""
        Read_Ras(KindR)
        ' Clears the SSelect mark on every ACC_A row, using the same call CheckBox3 uses to unmark
        ' everything, so a session starts with no accounts selected.
        Data_UpDate("ACC_A", "[SSelect] = ''", "")
        ' Fills the Addr4 and NameKh pick lists from ACC_A rows with Mos = 1, the same Mos term
        ' that Reading_Record always applies.
        Read_Text_Where(Addr4, "ACC_A", "Addr4", " Where Mos = 1")
        Read_Text_Where(NameKh, "ACC_A", "NameKh", " Where Mos = 1")
        ' Loads the date range from ACC_E, and MDate keeps the loaded end date for the option
        ' handlers.
        Get_Dates(FDate.Value, TDate.Value, "ACC_E") : MDate = TDate.Value
        ' Get_Fields must run before Is_SP becomes True and before the first refresh, because
        ' Flex_Ref uses STable and the width and caption lists.
        Get_Fields()
        Is_SP = True
        Flex_Ref()
        ' Splits SubTotal's width equally among the count label and the two balance labels.
        TQty.Width = SubTotal.Width / 3 : Daen.Width = SubTotal.Width / 3 : Maden.Width = SubTotal.Width / 3
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub FrmBAE1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Empties the grid's table when the form closes.
        DT.Clear()
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub Add_To_Ti(ByVal Sam As Byte, ByVal X As Integer, ByVal Old As Boolean)
        ' Sam selects the mode. Mode 1 copies entry X of DT1 as a new row. Mode 2 looks up the
        ' entry's Stock_F invoice and adds a row built from it. Mode 4 merges the entry into an
        ' existing temp row. Old chooses the Old* connections. Under Resume Next a failed field
        ' assignment is skipped and the rest still runs.
        On Error Resume Next
        With TDataRc
            If Sam = 1 Then
                ' CN numbers the rows in the order they are added, and the report later orders by
                ' [Number], so this order is the statement order.
                .AddNew() : CN += 1
                .Fields("Number").Value = CN : .Fields("NumRec").Value = DT1.Rows(X)("NumB").ToString
                .Fields("NumInv").Value = DT1.Rows(X)("Number").ToString : .Fields("RecInv").Value = DT1.Rows(X)("NumRec").ToString
                .Fields("NoInv").Value = DT1.Rows(X)("NoInvE").ToString : .Fields("Code").Value = DT1.Rows(X)("Code").ToString
                .Fields("Date").Value = DT1.Rows(X)("E_Date").ToString : .Fields("Maden").Value = DT1.Rows(X)("E_Maden").ToString
                .Fields("Daen").Value = DT1.Rows(X)("E_Daen").ToString
                ' SRased becomes -1 when Maden exceeds Daen and 1 otherwise, so a tie gives 1. For
                ' example, Maden 0 and Daen 250 gives 1.
                If .Fields("Maden").Value > .Fields("Daen").Value Then .Fields("SRased").Value = -1 Else .Fields("SRased").Value = 1
                ' Rased is 0 for copied entries, so the Option5 export, which keeps rows whose
                ' Maden+Daen is not zero, includes them.
                .Fields("Rased").Value = 0 : .Fields("Money").Value = DT1.Rows(X)("E_Money").ToString
                .Fields("RMoney").Value = DT1.Rows(X)("E_RMoney").ToString : .Fields("SolM").Value = DT1.Rows(X)("E_SolM").ToString
                .Fields("NoteA").Value = DT1.Rows(X)("E_Note").ToString : .Fields("SNumInv").Value = DT1.Rows(X)("SNumInv").ToString
                .Fields("SNumDoc").Value = DT1.Rows(X)("SNumDoc").ToString : .Fields("Cheque").Value = DT1.Rows(X)("Customer").ToString
                .Fields("ChequeV").Value = DT1.Rows(X)("NCustomer").ToString : .Fields("Date1").Value = DT1.Rows(X)("CCode").ToString
                ' CheckBox5 sets NumCodeI to 1 and otherwise to 0. Customer is blank in both cases
                ' for this mode.
                If CheckBox5.Checked Then
                    .Fields("NumCodeI").Value = 1 : .Fields("Customer").Value = ""
                Else
                    .Fields("Customer").Value = "" : .Fields("NumCodeI").Value = 0
                End If
                ' Account header values come from DS row 0, the ACC_A row that MoveAC read for the
                ' current grid code. Several are stored in temp fields with other names; for
                ' example, Phone1 goes into CCode and Addr4 into Note.
                .Fields("CodeA").Value = DS.Tables("ACC_A").Rows(0)("Code").ToString
                .Fields("NameA").Value = DS.Tables("ACC_A").Rows(0)("Name").ToString
                .Fields("NumCodeA").Value = DS.Tables("ACC_A").Rows(0)("Number").ToString
                .Fields("Stock").Value = DS.Tables("ACC_A").Rows(0)("Addr1").ToString
                .Fields("SGroup").Value = DS.Tables("ACC_A").Rows(0)("Addr2").ToString
                .Fields("CodeI").Value = DS.Tables("ACC_A").Rows(0)("Addr3").ToString
                .Fields("CCode").Value = DS.Tables("ACC_A").Rows(0)("Phone1").ToString
                .Fields("NameI").Value = DS.Tables("ACC_A").Rows(0)("Phone2").ToString
                .Fields("Color").Value = DS.Tables("ACC_A").Rows(0)("Phone3").ToString
                .Fields("Mensure").Value = DS.Tables("ACC_A").Rows(0)("Fax").ToString
                .Fields("Note").Value = DS.Tables("ACC_A").Rows(0)("Addr4").ToString
                .Fields("Serial").Value = DS.Tables("ACC_A").Rows(0)("Addr5").ToString
                .Fields("SalesMan").Value = DS.Tables("ACC_A").Rows(0)("NameKhE").ToString
                .Fields("Pay").Value = ""
                .Fields("Type").Value = ""
                .Fields("Discount").Value = 0
                .Fields("VAT").Value = 0
                .Fields("Qty").Value = 0
                .Fields("UPrice").Value = 0
                .Fields("Total").Value = 0
                .Fields("SSend").Value = ""
                .Fields("TDate").Value = ""
                .Fields("Date2").Value = ""
                .Fields("NumDoc").Value = 0
                .Fields("IsView").Value = False
                .Fields("IsInvoice").Value = False
                .Fields("Detail").Value = False
                ' NCustomer records which of Option5 to Option8 is checked, as 0 to 3. If none is
                ' checked, the field is not set.
                If Option5.Checked Then
                    .Fields("NCustomer").Value = 0
                ElseIf Option6.Checked Then
                    .Fields("NCustomer").Value = 1
                ElseIf Option7.Checked Then
                    .Fields("NCustomer").Value = 2
                ElseIf Option8.Checked Then
                    .Fields("NCustomer").Value = 3
                End If
                ' Update commits the new row, and the caption shows CN as progress.
                .Update()
                Me.Text = "Statements ..." & CN
            ElseIf Sam = 2 Then
                ' With Old set, the invoice is read through the Old* connection, the same one the
                ' entry came from during the LastPass run.
                If Old Then
                    If DatabaseType = DBType.SqlServer Then
                        ' Looks up the Stock_F row whose Number equals the entry's NumInv.
                        OldGSQLCmd = New Data.SqlClient.SqlCommand("Select * From Stock_F WHERE Number = " & DT1.Rows(X)("NumInv").ToString, OldGSQLConnection)
                        OldGDR = OldGSQLCmd.ExecuteReader() : DT2.Load(OldGDR) : OldGDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        OldAccessCmd = New OleDbCommand("Select * From Stock_F WHERE Number = " & DT1.Rows(X)("NumInv").ToString, OldAccessConnection)
                        OldAccessDR = OldAccessCmd.ExecuteReader() : DT2.Load(OldAccessDR) : OldAccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        OldMySQLCmd = New MySqlCommand("Select * From Stock_F WHERE Number = " & DT1.Rows(X)("NumInv").ToString, OldMySQLConnection)
                        OldMyDR = OldMySQLCmd.ExecuteReader() : DT2.Load(OldMyDR) : OldMyDR.Close()
                    End If
                Else
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd = New Data.SqlClient.SqlCommand("Select * From Stock_F WHERE Number = " & DT1.Rows(X)("NumInv").ToString, GSQLConnection)
                        GDR = GSQLCmd.ExecuteReader() : DT2.Load(GDR) : GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd = New OleDbCommand("Select * From Stock_F WHERE Number = " & DT1.Rows(X)("NumInv").ToString, AccessConnection)
                        AccessDR = AccessCmd.ExecuteReader() : DT2.Load(AccessDR) : AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd = New MySqlCommand("Select * From Stock_F WHERE Number = " & DT1.Rows(X)("NumInv").ToString, MySQLConnection)
                        MyDR = MySQLCmd.ExecuteReader() : DT2.Load(MyDR) : MyDR.Close()
                    End If
                End If
                ' A row is added only when the invoice is found; otherwise this entry adds nothing
                ' and CN does not change.
                If DT2.Rows.Count > 0 Then
                    .AddNew() : CN += 1
                    .Fields("Number").Value = CN : .Fields("NumRec").Value = DT1.Rows(X)("NumB").ToString
                    .Fields("NumInv").Value = DT2.Rows(0)("Number").ToString : .Fields("RecInv").Value = DT2.Rows(0)("NumInv").ToString
                    .Fields("NoInv").Value = DT2.Rows(0)("NoInvE").ToString : .Fields("Code").Value = DT1.Rows(X)("Code").ToString
                    .Fields("Date").Value = DT1.Rows(X)("E_Date").ToString
                    ' Maden and Daen are 0 and Rased takes SolNet. As a result, the Option6 and
                    ' Option8 exports, which keep rows where Rased - (Maden + Daen) is not zero,
                    ' include invoice rows; for example, SolNet 500 gives 500 - 0 = 500, which is
                    ' kept.
                    .Fields("Maden").Value = 0
                    .Fields("Daen").Value = 0
                    .Fields("Rased").Value = DT2.Rows(0)("SolNet").ToString
                    ' SRased becomes 1 for the three NoInv literals in this test and -1 for the
                    ' two in the next one. Any other NoInv value leaves SRased unset on the new
                    ' row.
                    If DT2.Rows(0)("NoInv").ToString = "مبيعات" Or DT2.Rows(0)("NoInv").ToString = "إخراج" Or DT2.Rows(0)("NoInv").ToString = "نقاط البيع" Then
                        .Fields("SRased").Value = 1
                    ElseIf DT2.Rows(0)("NoInv").ToString = "مر.مبيعات" Or DT2.Rows(0)("NoInv").ToString = "مر.إخراج" Then
                        .Fields("SRased").Value = -1
                    End If
                    ' These two literals are replaced by English labels only after SRased has been
                    ' decided from the original text.
                    If DT2.Rows(0)("NoInv").ToString = "إخراج" Then .Fields("NoInv").Value = "Delivery Note"
                    If DT2.Rows(0)("NoInv").ToString = "مر.إخراج" Then .Fields("NoInv").Value = "Return List"
                    .Fields("Money").Value = DT1.Rows(X)("E_Money").ToString
                    .Fields("RMoney").Value = DT1.Rows(X)("E_RMoney").ToString
                    .Fields("SolM").Value = DT1.Rows(X)("E_SolM").ToString
                    .Fields("NoteA").Value = DT2.Rows(0)("Note").ToString
                    .Fields("Pay").Value = DT2.Rows(0)("Pay").ToString
                    ' With CheckBox5 checked, this mode also copies the invoice's Customer;
                    ' without it, Customer is blank and NumCodeI is 0.
                    If CheckBox5.Checked Then
                        .Fields("NumCodeI").Value = 1 : .Fields("Customer").Value = DT2.Rows(0)("Customer").ToString
                    Else
                        .Fields("Customer").Value = "" : .Fields("NumCodeI").Value = 0
                    End If
                    .Fields("CodeA").Value = DS.Tables("ACC_A").Rows(0)("Code").ToString
                    .Fields("NameA").Value = DS.Tables("ACC_A").Rows(0)("Name").ToString
                    .Fields("NumCodeA").Value = DS.Tables("ACC_A").Rows(0)("Number").ToString
                    .Fields("Stock").Value = DS.Tables("ACC_A").Rows(0)("Addr1").ToString
                    .Fields("SGroup").Value = DS.Tables("ACC_A").Rows(0)("Addr2").ToString
                    .Fields("CodeI").Value = DS.Tables("ACC_A").Rows(0)("Addr3").ToString
                    .Fields("CCode").Value = DS.Tables("ACC_A").Rows(0)("Phone1").ToString
                    .Fields("NameI").Value = DS.Tables("ACC_A").Rows(0)("Phone2").ToString
                    .Fields("Color").Value = DS.Tables("ACC_A").Rows(0)("Phone3").ToString
                    .Fields("Mensure").Value = DS.Tables("ACC_A").Rows(0)("Fax").ToString
                    .Fields("Note").Value = DS.Tables("ACC_A").Rows(0)("Addr4").ToString
                    .Fields("Serial").Value = DS.Tables("ACC_A").Rows(0)("Addr5").ToString
                    .Fields("SalesMan").Value = DS.Tables("ACC_A").Rows(0)("NameKhE").ToString
                    .Fields("SNumInv").Value = ""
                    .Fields("SNumDoc").Value = ""
                    .Fields("Detail").Value = False
                    .Fields("Type").Value = ""
                    .Fields("Discount").Value = 0
                    .Fields("VAT").Value = 0
                    .Fields("Qty").Value = 0
                    .Fields("UPrice").Value = 0
                    .Fields("Total").Value = 0
                    .Fields("SSend").Value = ""
                    .Fields("Date1").Value = "" : .Fields("Date2").Value = ""
                    .Fields("NumDoc").Value = 0
                    .Fields("IsView").Value = False
                    .Fields("Cheque").Value = ""
                    .Fields("ChequeV").Value = 0
                    .Fields("IsInvoice").Value = False
                    .Fields("TDate").Value = ""
                    If Option5.Checked Then
                        .Fields("NCustomer").Value = 0
                    ElseIf Option6.Checked Then
                        .Fields("NCustomer").Value = 1
                    ElseIf Option7.Checked Then
                        .Fields("NCustomer").Value = 2
                    ElseIf Option8.Checked Then
                        .Fields("NCustomer").Value = 3
                    End If
                    .Update()
                    Me.Text = "Statements ..." & CN
                End If
                ' DT2 is cleared on every mode-2 call, because DataTable.Load appends rather than
                ' replaces.
                DT2.Clear()
            ElseIf Sam = 4 Then
                ' Open_Rec reopens TDataRc on the temp rows whose NumInv equals this entry's
                ' NumDoc and whose RecInv equals its SNumDoc. When any are found, the current one
                ' is updated in place, so no row is added and CN stays the same. TDataRc then
                ' stays open on that selection, and later AddNew calls go through it.
                If Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi & "] Where [NumInv] = " & DT1.Rows(X)("NumDoc").ToString & " And [RecInv] = '" & Sql_Text(DT1.Rows(X)("SNumDoc").ToString) & "'") > 0 Then
                    ' TDate is stored as text in yyyy/MM/dd form.
                    .Fields("TDate").Value = Format(CDate(DT1.Rows(X)("E_Date").ToString), "yyyy/MM/dd")
                    .Fields("SNumInv").Value = DT1.Rows(X)("SNumInv").ToString
                    ' Both of these SNumInv literals are stored as Cash.
                    If .Fields("SNumInv").Value = "فواتير مواد" Or .Fields("SNumInv").Value = "Invoices" Then .Fields("SNumInv").Value = "Cash"
                    .Fields("SNumDoc").Value = DT1.Rows(X)("SNumDoc").ToString
                    .Fields("Cheque").Value = DT1.Rows(X)("Customer").ToString
                    .Fields("ChequeV").Value = DT1.Rows(X)("NCustomer").ToString
                    .Fields("Date1").Value = DT1.Rows(X)("CCode").ToString
                    ' When the entry's E_Money equals the stored Money, its E_Maden and E_Daen are
                    ' added directly and rounded to Users_Digits places.
                    If DT1.Rows(X)("E_Money").ToString = .Fields("Money").Value Then
                        .Fields("Maden").Value = Math.Round(.Fields("Maden").Value + Val(DT1.Rows(X)("E_Maden").ToString), Users_Digits)
                        .Fields("Daen").Value = Math.Round(.Fields("Daen").Value + Val(DT1.Rows(X)("E_Daen").ToString), Users_Digits)
                    Else
                        ' Otherwise R1 rescales the amounts, and Users_Check(33) picks the
                        ' direction. For example, with stored SolM 1, entry SolM 3.75 and E_Maden
                        ' 100: if the check is True, R1 is 3.75 and Maden grows by 375; if False,
                        ' R1 is about 0.2667 and Maden grows by 26.67 at 2 digits.
                        If Users_Check(33) Then
                            R1 = Val(DT1.Rows(X)("E_SolM").ToString) / .Fields("SolM").Value
                        Else
                            R1 = .Fields("SolM").Value / Val(DT1.Rows(X)("E_SolM").ToString)
                        End If
                        ' The E_Maden text is converted to a number for the multiplication, and
                        ' the sum is rounded to Users_Digits places.
                        .Fields("Maden").Value = Math.Round(.Fields("Maden").Value + (DT1.Rows(X)("E_Maden").ToString * R1), Users_Digits)
                        .Fields("Daen").Value = Math.Round(.Fields("Daen").Value + (DT1.Rows(X)("E_Daen").ToString * R1), Users_Digits)
                    End If
                    .Update()
                    Me.Text = "Statements ..." & CN
                End If
            End If
        End With
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub MoveAC(ByVal Sel As Boolean)
        ' Any error jumps to MoveAC_Err, which restores the cursor and Is_SP and shows the
        ' message. The method builds a temp statement table from each chosen account's entries,
        ' copies part of it into Report.mdb according to the option buttons, and prints it.
        On Error GoTo MoveAC_Err
        Dim W As String = "" : Dim SW As String = ""
        If Not Is_SP Then Exit Sub
        ' CN restarts at 0 and Is_SP goes False, so refreshes and a second run are blocked until
        ' the end or the error handler.
        Me.Cursor = Cursors.WaitCursor : CN = 0 : Is_SP = False
        'Temp-------------------------------------------------------------------------
        If dbTemp.State = 1 Then dbTemp.Close()
        ' Opens Temp.mdb, creates a new temp table under the name from Get_TableName, and opens
        ' TDataRc on it for Add_To_Ti.
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb", , , -1)
        TTi = Get_TableName()
        Create_Tables(TTi, 2) : Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi & "]")
        'Any End U Want---------------------------------------------------------------
        If Option1.Checked Then W = " And Code <> 7"
        ' Option1 and Option2 exclude certain entry Code values. The following term is always
        ' added and drops entries whose E_Maden plus E_Daen is zero.
        If Option2.Checked Then W = " And Code <> 5 And Code <> 8"
        W &= " And (E_Maden + E_Daen) <> 0"
        'Last Pass------------------------------------------------------------------------------------------
        LastPass = False
        ' CheckBox1 opens the Old connections, and LastPass takes PassGo, so old data is read only
        ' when that step reports success.
        If CheckBox1.Checked Then OldGeneralConnection(Users_DataBase, False) : LastPass = PassGo
        '---------------------------------------------------------------------------------------------------
        For I As Integer = 0 To DG.RowCount - 1
            ' With Sel True, only rows whose last grid column is X are processed; with Sel False,
            ' every row is processed. And binds before Or, so the test reads as (X And Sel) Or Not
            ' Sel.
            If DG.Item(DG.ColumnCount - 1, I).Value = "X" And Sel Or Not Sel Then
                ' Column 1's value is taken as the account code and made quote-safe once for all
                ' the SQL built from it below.
                Dim RowCode As String = Sql_Text(Convert.ToString(DG.Item(1, I).Value))
                SW = "(E_Code = '" & RowCode & "'"
                ' With CheckBox4 checked, the codes of accounts whose CodeR equals this code are
                ' added with Or. For example, code A1 with sub-accounts B1 and B2 gives (E_Code =
                ' 'A1' Or E_Code = 'B1' Or E_Code = 'B2').
                If CheckBox4.Checked Then
                    Read_To_DataSet("SELECT * FROM ACC_A Where [CodeR] = '" & RowCode & "'", "ACC_A", DS)
                    For J As Integer = 0 To DS.Tables("ACC_A").Rows.Count - 1
                        SW &= " Or E_Code = '" + Sql_Text(DS.Tables("ACC_A").Rows(J)("Code").ToString) & "'"
                    Next
                End If
                SW &= ")"
                ' Reads this account into DS so that Add_To_Ti can copy its header fields from row
                ' 0.
                Read_To_DataSet("SELECT * FROM ACC_A Where [Code] = '" & RowCode & "'", "ACC_A", DS)
                ' The old pass runs first, so its rows get lower CN values and come first in the
                ' report.
                If LastPass Then
                    If DatabaseType = DBType.SqlServer Then
                        ' The FDate to TDate range is formatted with R_Date, using # delimiters
                        ' for Access and quotes elsewhere. Ordering by E_Date, NumB, Number and
                        ' Num fixes the order in which CN is assigned.
                        OldGSQLCmd = New Data.SqlClient.SqlCommand("Select * From ACC_D_E WHERE E_Date >= '" & _
                                     Format(FDate.Value, R_Date) & "' And E_Date <= '" & Format(TDate.Value, R_Date) & "' And " & _
                                     SW & W & " Order By [E_Date], [NumB], [Number], [Num]", OldGSQLConnection)
                        OldGDR = OldGSQLCmd.ExecuteReader() : DT1.Load(OldGDR) : OldGDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        OldAccessCmd = New OleDbCommand("Select * From ACC_D_E WHERE E_Date >= #" & _
                                      Format(FDate.Value, R_Date) & "# And E_Date <= #" & Format(TDate.Value, R_Date) & "# And " & _
                                      SW & W & " Order By [E_Date], [NumB], [Number], [Num]", OldAccessConnection)
                        OldAccessDR = OldAccessCmd.ExecuteReader() : DT1.Load(OldAccessDR) : OldAccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        OldMySQLCmd = New MySqlCommand("Select * From ACC_D_E WHERE E_Date >= '" & _
                                      Format(FDate.Value, R_Date) & "' And E_Date <= '" & Format(TDate.Value, R_Date) & "' And " & _
                                      SW & W & " Order By E_Date, NumB, Number, Num", OldMySQLConnection)
                        OldMyDR = OldMySQLCmd.ExecuteReader() : DT1.Load(OldMyDR) : OldMyDR.Close()
                    End If
                    For J As Integer = 0 To DT1.Rows.Count - 1
                        ' Classifies each entry. NumDoc 0 with Code up to 4 or from 11 up goes to
                        ' mode 1. Any nonzero NumDoc goes to mode 4. Code 5 to 8, or Code 10, with
                        ' Num up to 2 goes to mode 2. Everything else is skipped. For example,
                        ' Code 6, NumDoc 0, Num 1 goes to mode 2, while Code 6 with Num 3, or Code
                        ' 9, is skipped.
                        If (DT1.Rows(J)("Code").ToString <= 4 Or DT1.Rows(J)("Code").ToString >= 11) And DT1.Rows(J)("NumDoc").ToString = 0 Then
                            Add_To_Ti(1, J, True)
                        ElseIf DT1.Rows(J)("NumDoc").ToString <> 0 Then
                            Add_To_Ti(4, J, True)
                        ElseIf (DT1.Rows(J)("Code").ToString >= 5 And DT1.Rows(J)("Code").ToString <= 8 Or DT1.Rows(J)("Code").ToString = 10) And DT1.Rows(J)("Num").ToString <= 2 Then
                            Add_To_Ti(2, J, True)
                        End If
                        ' Lets the form repaint so the progress caption updates during long runs.
                        Application.DoEvents()
                    Next
                    ' Cleared so the current-database pass below starts with an empty table.
                    DT1.Clear()
                End If
                If DatabaseType = DBType.SqlServer Then
                    GSQLCmd = New Data.SqlClient.SqlCommand("Select * From ACC_D_E WHERE E_Date >= '" & _
                                    Format(FDate.Value, R_Date) & "' And E_Date <= '" & Format(TDate.Value, R_Date) & "' And " & _
                                    SW & W & " Order By [E_Date], [NumB], [Number], [Num]", GSQLConnection)
                    GDR = GSQLCmd.ExecuteReader() : DT1.Load(GDR) : GDR.Close()
                ElseIf DatabaseType = DBType.Access Then
                    AccessCmd = New OleDbCommand("Select * From ACC_D_E WHERE E_Date >= #" & _
                                  Format(FDate.Value, R_Date) & "# And E_Date <= #" & Format(TDate.Value, R_Date) & "# And " & _
                                  SW & W & " Order By [E_Date], [NumB], [Number], [Num]", AccessConnection)
                    AccessDR = AccessCmd.ExecuteReader() : DT1.Load(AccessDR) : AccessDR.Close()
                ElseIf DatabaseType = DBType.MySQL Then
                    MySQLCmd = New MySqlCommand("Select * From ACC_D_E WHERE E_Date >= '" & _
                                  Format(FDate.Value, R_Date) & "' And E_Date <= '" & Format(TDate.Value, R_Date) & "' And " & _
                                  SW & W & " Order By E_Date, NumB, Number, Num", MySQLConnection)
                    MyDR = MySQLCmd.ExecuteReader() : DT1.Load(MyDR) : MyDR.Close()
                End If
                ' Applies the same classification as the old pass, but to entries read through the
                ' current connections.
                For J As Integer = 0 To DT1.Rows.Count - 1
                    If (DT1.Rows(J)("Code").ToString <= 4 Or DT1.Rows(J)("Code").ToString >= 11) And DT1.Rows(J)("NumDoc").ToString = 0 Then
                        Add_To_Ti(1, J, False)
                    ElseIf DT1.Rows(J)("NumDoc").ToString <> 0 Then
                        Add_To_Ti(4, J, False)
                    ElseIf (DT1.Rows(J)("Code").ToString >= 5 And DT1.Rows(J)("Code").ToString <= 8 Or DT1.Rows(J)("Code").ToString = 10) And DT1.Rows(J)("Num").ToString <= 2 Then
                        Add_To_Ti(2, J, False)
                    End If
                    Application.DoEvents()
                Next
                ' Clears DT1 and DS, so the next grid row starts with empty tables.
                DT1.Clear() : DS.Clear()
            End If
        Next
        Me.Text = "Statements ..."
        ' The Old connections are closed only when CheckBox1 opened them.
        If CheckBox1.Checked Then OldGSQLConnection.Close() : OldAccessConnection.Close() : OldMySQLConnection.Close()
        ' The temp recordset and database are closed because dbTemp is reopened on Report.mdb
        ' next.
        TDataRc.Close() : dbTemp.Close()
        Me.Cursor = Cursors.Default
        '----------------------------------------------------------------------------------------------------- Save
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb", , , -1)
        ' Empties Save and FrmAN2 in Report.mdb, then writes one Save row holding the date range
        ' when the table is empty.
        dbTemp.Execute("Delete * From [Save]") : dbTemp.Execute("Delete * From FrmAN2")
        If Open_Rec(dbTemp, TDataRc, "Select * From [Save]") = 0 Then
            TDataRc.AddNew() : TDataRc.Fields("FDate").Value = FDate.Value : TDataRc.Fields("TDate").Value = TDate.Value : TDataRc.Update()
        End If
        TDataRc.Close() : dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb", , , -1)
        ' The option decides which temp rows Jet copies into Report.mdb's FrmAN2 table. Option5
        ' keeps rows with nonzero Maden+Daen, which are the entry rows. Option6 and Option8 keep
        ' rows where Rased differs from Maden+Daen, which include invoice rows. Option7 keeps rows
        ' with Number above 0, and CN starts at 1 for every added row.
        If Option5.Checked Then
            dbTemp.Execute("INSERT INTO FrmAN2 IN '" & Application.StartupPath & "\Report\Report.mdb" & "' SELECT * FROM [" & TTi & "] Where ([Maden] + [Daen]) <> 0 Order By [Number]")
        ElseIf Option6.Checked Then
            dbTemp.Execute("INSERT INTO FrmAN2 IN '" & Application.StartupPath & "\Report\Report.mdb" & "' SELECT * FROM [" & TTi & "] Where ([Rased] - ([Maden] + [Daen])) <> 0 Order By [Number]")
        ElseIf Option7.Checked Then
            dbTemp.Execute("INSERT INTO FrmAN2 IN '" & Application.StartupPath & "\Report\Report.mdb" & "' SELECT * FROM [" & TTi & "] Where [Number] > 0 Order By [Number]")
        ElseIf Option8.Checked Then
            dbTemp.Execute("INSERT INTO FrmAN2 IN '" & Application.StartupPath & "\Report\Report.mdb" & "' SELECT * FROM [" & TTi & "] Where ([Rased] - ([Maden] + [Daen])) <> 0 Order By [Number]")
        End If
        ' Drops the temp table once its rows have been copied.
        dbTemp.Execute("Drop table [" & TTi & "]")
        dbTemp.Close()
        ReportCon.Open()
        ' Loads FrmAN2 and Save into DataReportSet for Print_Crystal with report 176. The set is
        ' then cleared and Is_SP is restored.
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [FrmAN2]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "FrmAN2")
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [Save]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Save")
        ReportCon.Close()
        Print_Crystal(DataReportSet, 176, False) : DataReportSet.Clear() : Is_SP = True
        Exit Sub
MoveAC_Err:
        ' Restores the cursor and Is_SP so the form can search and print again, then shows the
        ' error text.
        Me.Cursor = Cursors.Default : Is_SP = True
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' T_NumRec 102 tells the filter dialog which field set to use. SFilter is adopted only
        ' when PassGo reports that the dialog was confirmed.
        T_NumRec = 102 : FrmFilterE.ShowDialog(Me)
        If PassGo Then TSFilter = SFilter : Flex_Ref()
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        ' P05 prints every listed account, while P06 prints only the marked ones.
        MoveAC(False)
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        MoveAC(True)
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, Addr6.KeyDown, KindR.KeyDown, Kind.KeyDown, NameKhE.KeyDown, Addr4.KeyDown, NameKh.KeyDown, Phones.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub Kind_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KindR.SelectedIndexChanged, NameKh.SelectedIndexChanged, Addr4.SelectedIndexChanged, Kind.SelectedIndexChanged
        ' Is_SP keeps list changes from refreshing while Load fills the lists or while MoveAC
        ' runs.
        If Is_SP Then Flex_Ref()
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        Flex_Ref()
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        ' When checked, marks every account that matches the current SWhere and TSFilter; when
        ' unchecked, clears the marks on all accounts. The refresh then shows the new marks.
        If CheckBox3.Checked Then
            Data_UpDate("ACC_A", "[SSelect] = 'X'", SWhere & TSFilter)
        Else
            Data_UpDate("ACC_A", "[SSelect] = ''", "")
        End If
        Flex_Ref()
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub Option5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Option5.CheckedChanged, Option6.CheckedChanged, Option7.CheckedChanged
        ' Options 5 to 7 restore TDate to the loaded end date.
        TDate.Value = MDate
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub Option8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Option8.CheckedChanged
        ' Option8 moves TDate back by Text1 days from MDate; for example, 30 days before the
        ' loaded end date. Non-numeric text gives Val 0, so TDate becomes MDate.
        If Option8.Checked Then TDate.Value = DateAdd("D", -Val(Text1.Text), MDate) Else TDate.Value = MDate
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub Text1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text1.TextChanged
        ' Recomputes TDate in the same way as Option8_CheckedChanged whenever the day count is
        ' edited.
        If Option8.Checked Then TDate.Value = DateAdd("D", -Val(Text1.Text), MDate) Else TDate.Value = MDate
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        ' Enter opens the editor only when the grid has rows and Users_EmpChk(11) is True.
        ' SuppressKeyPress keeps the grid from also moving to the next row.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 And Users_EmpChk(11) Then
            e.SuppressKeyPress = True
            Dim AddNew As New FrmANE2
            ' The hidden Number in column 0 goes to the editor through T_NumRec, and
            ' Users_EmpChk(12) is passed in New_Edit(1).
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value) : tCodeR = Kind.Text : New_Edit(1) = Users_EmpChk(12)
            ' With ShowDialog, the Is_Save(1) check below runs after the editor closes. With Show,
            ' it runs as soon as the editor opens.
            If Users_Check(10) Then
                Is_Save(1) = False : AddNew.Show(Me)
            Else
                Is_Save(1) = False : AddNew.ShowDialog(Me)
            End If
            ' The grid is refreshed when the editor has set Is_Save(1).
            If Is_Save(1) Then Flex_Ref()
        End If
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub DG_MouseDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        ' Double-click does the same as Enter in DG_KeyDown.
        If Users_EmpChk(11) Then
            Dim AddNew As New FrmANE2
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value) : tCodeR = Kind.Text : New_Edit(1) = Users_EmpChk(12)
            If Users_Check(10) Then
                Is_Save(1) = False : AddNew.Show(Me)
            Else
                Is_Save(1) = False : AddNew.ShowDialog(Me)
            End If
            If Is_Save(1) Then Flex_Ref()
        End If
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub DG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        ' Toggles the mark both in ACC_A's SSelect for the row's Number and in the grid's last
        ' column, keeping the two in step. MoveAC(True) reads the grid column, and CheckBox3 and
        ' Load set the stored marks.
        If DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "" Then
            Data_UpDate("ACC_A", "[SSelect] = 'X'", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "X"
        Else
            Data_UpDate("ACC_A", "[SSelect] = ''", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = ""
        End If
    End Sub
End Class
