Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient

Public Class FrmSAE13
    ''' <summary>
    ''' Holds the change in GroupBox1's width during a resize. Every width and Left offset in
    ''' FrmSAE13_SizeChanged is moved by this delta.
    ''' </summary>
    Dim Xi As Integer
    Dim DS As New DataSet
    Dim DT As New DataTable
    ''' <summary>
    ''' Gates loading. Flex_Ref exits at once while this is False, and Reading_Record narrows the
    ''' filter to [Number] = 0. Load keeps it False while defaults are set, so those changes trigger
    ''' no queries.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' Four parallel lists kept index-aligned, one entry per column. Get_Fields fills them and
    ''' Flex_Size_Caption reads Field_List, Caption2_List and Width_List together, so an entry added
    ''' to one list must be added to all four.
    ''' </summary>
    Dim Width_List As New ListBox, Field_List As New ListBox, Caption1_List As New ListBox, Caption2_List As New ListBox
    ''' <summary>
    ''' Extra filter text appended after SWhere in every query. P02 copies it from SFilter, and Load
    ''' resets it to an empty string.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' WHERE clause built by Reading_Record. The grid query, the totals queries and the P10 report
    ''' all reuse it, so their figures describe the same rows.
    ''' </summary>
    Dim SWhere As String
    ''' <summary>
    ''' Column list spliced into the SELECT after [Number]. It is also passed to Read_Records when
    ''' the column lists are rebuilt.
    ''' </summary>
    Dim STable As String
    ''' <summary>
    ''' Escapes text for use inside a quoted SQL literal by doubling single quotes. For MySQL,
    ''' backslashes are doubled first, so a\b'c becomes a\\b''c.
    ''' </summary>
    Private Function Sql_Text(ByVal Value As String) As String
        If DatabaseType = DBType.MySQL Then Value = Replace(Value, "\", "\\")
        Return Replace(Value, "'", "''")
    End Function
    ''' <summary>
    ''' Builds the full WHERE clause into the ByRef argument. It starts with an inclusive
    ''' FDate..TDate range, then adds one AND condition for each text box, option and permission.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        ' Any failure from here on leaves S1 holding whatever part of the clause was built so far.
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            ' Access needs #-delimited date literals. The other two engines take quoted strings in
            ' R_Date format.
            S1 = " Where [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
        End If
        ' A Like '%…%' on an empty box matches any non-null value, so empty boxes add no
        ' narrowing. The NumInv box is matched against either NumInv or NumOrder. NoInv is pinned
        ' to one fixed value, and SSP(7) is appended after it.
        S1 = S1 & " And [Code] Like '%" & Sql_Text(SCode.Text) & "%' And [Name] Like '%" & Sql_Text(SName.Text) & "%' And [Note] Like '%" & Sql_Text(Note.Text) & "%' And [CCode] Like '%" & Sql_Text(CCode.Text) & "%' And [Customer] Like '%" & Sql_Text(Customer.Text) & "%' And [SalesMan] Like '%" & Sql_Text(SalesMan.Text) & "%' And ([NumInv] Like '%" & Sql_Text(NumInv.Text) & "%' Or [NumOrder] Like '%" & Sql_Text(NumInv.Text) & "%') And [NoInv] = 'إخراج'" & SSP(7)
        ' Each Pay choice accepts either the Arabic or the English stored label. Any other Pay
        ' text adds no condition.
        If Pay.Text = "Valid" Then
            S1 = S1 & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "InValid" Then
            S1 = S1 & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If

        ' SQL Server compares Send as the text 'True'/'False', while Access and MySQL use boolean
        ' literals, so each rule appears twice. Without flag 77 only unsent rows remain. Without
        ' flag 78 only sent rows remain, and lacking both leaves no rows.
        If Not Users_CheckL(77) And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Send] = 'False'"
        End If
        If Not Users_CheckL(77) And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [Send] = False"
        End If

        If Not Users_CheckL(78) And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Send] = 'True'"
        End If
        If Not Users_CheckL(78) And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [Send] = True"
        End If

        ' CheckBox1 and CheckBox2 are ANDed onto the permission rules. Checking both yields Send =
        ' True And Send = False, so nothing matches, while checking neither adds no Send
        ' condition.
        If CheckBox1.Checked And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Send] = 'True'"
        End If
        If CheckBox1.Checked And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [Send] = True"
        End If
        If CheckBox2.Checked And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Send] = 'False'"
        End If
        If CheckBox2.Checked And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [Send] = False"
        End If

        ' CheckBox3 and CheckBox4 work like the Send pair, but on [Audit].
        If CheckBox3.Checked And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Audit] = 'True'"
        End If
        If CheckBox3.Checked And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [Audit] = True"
        End If
        If CheckBox4.Checked And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Audit] = 'False'"
        End If
        If CheckBox4.Checked And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [Audit] = False"
        End If

        ' Only a checked box filters on [SP]; unchecked shows both values. Auto_Size shows this
        ' box only when flag 76 is set.
        If CheckBox5.Checked And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [SP] = 'True'"
        End If
        If CheckBox5.Checked And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [SP] = True"
        End If

        ' Compares two columns of the same row, keeping entries whose SolNet and SolPay differ.
        If CheckBox6.Checked Then
            S1 = S1 & " And [SolNet] <> [SolPay]"
        End If

        If Not Is_SP Then
            S1 = S1 & " And [Number] = 0"
        End If

        ' The MySQL rewrite runs last, over the completed bracketed clause.
        If DatabaseType = DBType.MySQL Then
            S1 = Replace_MySql(S1)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the four column lists. Index 0 is seeded as Number with width 0 and empty captions,
    ''' matching the [Number] column that Flex_Ref always selects first. Read_Records then appends
    ''' the remaining columns for set 106 after it.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 106)
    End Sub
    ''' <summary>
    ''' Reloads the column lists and places the form 20 pixels in from FrmMain's corner, 40 pixels
    ''' smaller than FrmMain. Changing the size raises SizeChanged, which stretches the child
    ''' controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Me.Top = 20 : Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40 : Me.Height = FrmMain.Height - 40
        CheckBox5.Visible = Users_CheckL(76)
    End Sub
    Private Sub FrmSAE13_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        ' Xi is the new GroupBox1 width minus the old one. For example, a GroupBox1 growing from
        ' 960 to 1160 gives Xi = 200, so DG and the wide boxes grow by 200 and the check boxes
        ' move 200 right. DG's height is recomputed outright rather than shifted.
        Xi = GroupBox1.Width : GroupBox1.Width = Me.Width - 40 : Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi : CheckBox1.Left = CheckBox1.Left + Xi : CheckBox2.Left = CheckBox2.Left + Xi : CheckBox3.Left = CheckBox3.Left + Xi
        CheckBox4.Left = CheckBox4.Left + Xi : CheckBox5.Left = CheckBox5.Left + Xi : CheckBox6.Left = CheckBox6.Left + Xi : SName.Width = SName.Width + Xi
        Customer.Width = Customer.Width + Xi : SalesMan.Width = SalesMan.Width + Xi : Note.Width = Note.Width + Xi : SubTotal.Width = SubTotal.Width + Xi
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The four summary labels each take a quarter of SubTotal. The Double result is rounded
        ' into the integer Width, so 803 / 4 = 200.75 becomes 201.
        TQty.Width = SubTotal.Width / 4 : STotal.Width = SubTotal.Width / 4 : SPaid.Width = SubTotal.Width / 4 : SBalance.Width = SubTotal.Width / 4
    End Sub
    ''' <summary>
    ''' Sets which P buttons are usable. P05 depends only on flag 73. The others need at least one
    ''' row in DG plus their permission flag.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        P05.Enabled = Users_CheckL(73)
        If DG.RowCount > 0 Then
            P11.Enabled = Users_CheckL(0)
            P03.Enabled = Users_CheckL(74)
            P04.Enabled = Users_CheckL(72)
            P06.Enabled = Users_CheckL(75)
            P09.Enabled = Users_CheckL(75)
            P10.Enabled = Users_CheckL(75)
        Else
            P03.Enabled = False
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
            P11.Enabled = False
        End If
        ' Runs after the If, so it overrides the Else branch's False. P08 always ends equal to
        ' Users_CheckL(0), with or without rows.
        P08.Enabled = Users_CheckL(0)
    End Sub
    ''' <summary>
    ''' Central refresh, with the order of steps fixed. It rebuilds SWhere, detaches and empties the
    ''' grid, loads the filtered rows, applies captions and widths, then queries totals with the
    ''' same SWhere and TSFilter.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next

        If Not Is_SP Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)

        ' DG is detached from DT before DT is cleared and reloaded.
        DG.DataBindings.Clear() : DG.DataMember = "" : DG.ClearSelection()
        DG.DataSource = Nothing : DT.Clear()
        ' Only the query section jumps to Query_Err, which shows the database error. Afterwards
        ' errors are ignored again.
        On Error GoTo Query_Err
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", GSQLConnection)
            ' GSearch(3) keeps a Number-only copy of the same query, with the same filter and the
            ' same Date, NumB ordering.
            GSearch(3) = "SELECT [Number] FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]"
            GDR = GSQLCmd.ExecuteReader()
            DT.Load(GDR) : DG.DataSource = DT : GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", AccessConnection)
            GSearch(3) = "SELECT [Number] FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]"
            AccessDR = AccessCmd.ExecuteReader()
            DT.Load(AccessDR) : DG.DataSource = DT : AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            ' Column names are written without brackets here, while SWhere has already passed
            ' through Replace_MySql.
            MySQLCmd = New MySqlCommand("SELECT Number, " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By Date, NumB", MySQLConnection)
            GSearch(3) = "SELECT Number FROM Stock_F" & SWhere & TSFilter & " Order By Date, NumB"
            MyDR = MySQLCmd.ExecuteReader()
            DT.Load(MyDR) : DG.DataSource = DT : MyDR.Close()
            S_Enabled()
        End If
        On Error Resume Next

        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

        ' The count comes from DG's rows, but the sums come from a separate aggregate query over
        ' the same filter. Balance is STotal minus SSolPay, rounded to Users_Digits; with 2
        ' digits, 1500.456 and 1000 give 500.46.
        If DG.RowCount > 0 Then
            TQty.Text = "Delivery Notes Total : " & DG.Rows.Count
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                GDR = GSQLCmd.ExecuteReader()
                GDR.Read()
                STotal.Text = "Total Amount : " & Math.Round(GDR("STotal"), Users_Digits)
                SPaid.Text = "Total Paid : " & Math.Round(GDR("SSolPay"), Users_Digits)
                SBalance.Text = "Total Balance : " & Math.Round((GDR("STotal") - GDR("SSolPay")), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                AccessDR = AccessCmd.ExecuteReader()
                AccessDR.Read()
                STotal.Text = "Total Amount : " & Math.Round(AccessDR("STotal"), Users_Digits)
                SPaid.Text = "Total Paid : " & Math.Round(AccessDR("SSolPay"), Users_Digits)
                SBalance.Text = "Total Balance : " & Math.Round((AccessDR("STotal") - AccessDR("SSolPay")), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SolNet) AS STotal, Sum(SolPay) AS SSolPay From Stock_F" & SWhere & TSFilter
                MyDR = MySQLCmd.ExecuteReader()
                MyDR.Read()
                STotal.Text = "Total Amount : " & Math.Round(MyDR("STotal"), Users_Digits)
                SPaid.Text = "Total Paid : " & Math.Round(MyDR("SSolPay"), Users_Digits)
                SBalance.Text = "Total Balance : " & Math.Round((MyDR("STotal") - MyDR("SSolPay")), Users_Digits)
                MyDR.Close()
            End If
        Else
            TQty.Text = "Delivery Notes Total : 0"
            STotal.Text = "Total Amount : 0"
            SPaid.Text = "Total Paid : 0"
            SBalance.Text = "Total Balance : 0"
        End If
        Me.Cursor = Cursors.Default
        Exit Sub
' Restores the cursor and re-runs S_Enabled against whatever rows DG still holds, then shows the
' error text.
Query_Err:
        Me.Cursor = Cursors.Default : S_Enabled()
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightBlue : DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub FrmSAE13_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Is_SP stays False while Get_Dates and Read_Text fill the date pickers and SalesMan, so their
    ''' change events do not query. Setting it True is followed by exactly one Flex_Ref.
    ''' </summary>
    Private Sub FrmSAE13_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        Get_Dates(FDate.Value, TDate.Value, "Stock_F") : Read_Text(SalesMan, "Stock_F", "SalesMan")
        Auto_Size() : TSFilter = "" : Is_SP = True : Flex_Ref()
    End Sub
    Private Sub FrmSAE13_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' T_NumRec carries 106 into FrmFilterE. PassGo and SFilter are read back afterwards, and
        ' if PassGo is False the previous TSFilter stays in force.
        T_NumRec = 106 : FrmFilterE.ShowDialog(Me)
        If PassGo = True Then
            TSFilter = SFilter : Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Deletes every selected row and its linked records. The Yes/No prompt appears only when
    ''' Users_Check(1) is set; otherwise deletion proceeds without asking. T_NumRec first holds the
    ''' prompt result, then each row's Number.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error GoTo P03_Err
        Dim Net_Row As DataGridViewRow

        If Users_Check(1) Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle)
        Else
            T_NumRec = MsgBoxResult.Yes
        End If
        If T_NumRec <> MsgBoxResult.Yes Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Open_Net()
        For Each Net_Row In DG.SelectedRows
            ' Column 0 of DG is the [Number] key that Flex_Ref selects first.
            T_NumRec = DG.Item(0, Net_Row.Index).Value
            Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & T_NumRec, "Stock_F", DS)
            ' NumRec holds the Number of the linked ACC_D entry. It keys the ACC_D delete and the
            ' Stock_D match on UPrice below.
            tNumInv = DS.Tables("Stock_F").Rows(0)("NumRec").ToString
            ' When the CPay test holds and flag 80 is off, the record is kept. DS is cleared so
            ' the next iteration's Read_To_DataSet starts empty.
            If Val(DS.Tables("Stock_F").Rows(0)("CPay").ToString) = True And Not Users_CheckL(80) Then
                MsgBox("You can't delete, because it was exported", MsgBoxStyle.Exclamation, STitle)
                DS.Clear()
                Continue For
            End If

            ' The balance routines bracket the deletes: items and accounts are adjusted while the
            ' rows still exist, and vouchers afterwards.
            RemoveItemsAndAccountsBalance(T_NumRec, tNumInv, 0, 0)
            Data_Delete("ACC_D", " Where [Number] = " & tNumInv)

            Data_Delete("Stock_F", " Where [Number] = " & T_NumRec)
            Data_Delete("Stock_I", " Where [Number] = " & T_NumRec)
            Data_Delete("Stock_J", " Where [NumInv] = " & T_NumRec)
            Data_Delete("Stock_D", " Where [NumInv] = 0 And [CodeA] = '' And [UPrice] = " & tNumInv)

            RemoveVouchersBalance(T_NumRec)

            DS.Clear() : Application.DoEvents()
            ' Removes the row from DT's view so the grid shrinks without a requery.
            DT.DefaultView.Delete(Net_Row.Index)
        Next
        Me.Cursor = Cursors.Default
        S_Enabled()
        Close_Net()
        ' Totals are re-queried with the same SWhere and TSFilter instead of calling Flex_Ref, so
        ' the surviving rows keep their place in DG.
        If DG.RowCount > 0 Then
            TQty.Text = "Delivery Notes Total : " & DG.Rows.Count
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                GDR = GSQLCmd.ExecuteReader()
                GDR.Read()
                STotal.Text = "Total Amount : " & Math.Round(GDR("STotal"), Users_Digits)
                SPaid.Text = "Total Paid : " & Math.Round(GDR("SSolPay"), Users_Digits)
                SBalance.Text = "Total Balance : " & Math.Round((GDR("STotal") - GDR("SSolPay")), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                AccessDR = AccessCmd.ExecuteReader()
                AccessDR.Read()
                STotal.Text = "Total Amount : " & Math.Round(AccessDR("STotal"), Users_Digits)
                SPaid.Text = "Total Paid : " & Math.Round(AccessDR("SSolPay"), Users_Digits)
                SBalance.Text = "Total Balance : " & Math.Round((AccessDR("STotal") - AccessDR("SSolPay")), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SolNet) AS STotal, Sum(SolPay) AS SSolPay From Stock_F" & SWhere & TSFilter
                MyDR = MySQLCmd.ExecuteReader()
                MyDR.Read()
                STotal.Text = "Total Amount : " & Math.Round(MyDR("STotal"), Users_Digits)
                SPaid.Text = "Total Paid : " & Math.Round(MyDR("SSolPay"), Users_Digits)
                SBalance.Text = "Total Balance : " & Math.Round((MyDR("STotal") - MyDR("SSolPay")), Users_Digits)
                MyDR.Close()
            End If
        Else
            TQty.Text = "Delivery Notes Total : 0"
            STotal.Text = "Total Amount : 0"
            SPaid.Text = "Total Paid : 0"
            SBalance.Text = "Total Balance : 0"
        End If
        Exit Sub
' An error stops the loop midway. Rows already processed stay deleted, and the rest of the
' selection is untouched.
P03_Err:
        Me.Cursor = Cursors.Default : Close_Net()
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub
    ''' <summary>
    ''' Shared by P04 and a double-click on DG. New_Edit(11) takes P04's enabled state, and T_NumRec
    ''' passes the current row's Number to FrmSNE13.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim FN As New FrmSNE13
        DG.Focus() : New_Edit(11) = P04.Enabled : Is_Save(11) = False
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        ' With Users_Check(10) the editor opens modeless and Show returns at once. Is_Save(11) is
        ' then still False, so no refresh follows; only the modal path can refresh here.
        If Users_Check(10) Then FN.Show(Me) Else FN.ShowDialog(Me)
        If Is_Save(11) Then
            Flex_Ref()
        End If
    End Sub
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim FN As New FrmSNE13
        ' T_NumRec = 0 together with New_Edit(11) = True tells FrmSNE13 to start a new record.
        Is_Save(11) = False : New_Edit(11) = True : T_NumRec = 0
        If Users_Check(10) Then FN.Show(Me) Else FN.ShowDialog(Me)
        If Is_Save(11) Then
            Flex_Ref()
        End If
    End Sub
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer must be set before printing; the footer repeats the four summary
        ' labels.
        Header = "* Delivery Notes Table *"
        Footer = TQty.Text & "    " & STotal.Text & "    " & SPaid.Text & "    " & SBalance.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Restores the default date range for Stock_F, then refreshes.
        Get_Dates(FDate.Value, TDate.Value, "Stock_F") : Flex_Ref()
    End Sub
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 106 : FrmFixedE.ShowDialog(Me)
        ' The single-line If makes both Get_Fields and Flex_Ref conditional on PassGo. The column
        ' lists must be rebuilt before the refresh reapplies captions.
        If PassGo Then Get_Fields() : Flex_Ref()
    End Sub
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG : ExpExcelE.ShowDialog(Me)
    End Sub
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        ' The report reads Stock_F_G with the grid's own SWhere, TSFilter and ordering. DS is
        ' cleared afterwards so the next Read_To_DataSet starts empty.
        Read_To_DataSet("SELECT * FROM Stock_F_G" & SWhere & TSFilter & " Order By [Date], [NumB]", "Stock_F_G", DS)
        ClassReportE.Print_Crystal(DS, 158, True)
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Renumbers every row with the fixed NoInv value, ignoring the grid filters. Rows are taken in
    ''' Date, NumB order, and each gets NumB 1, 2, 3…, a document number, and an ACC_D entry that is
    ''' created when missing.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error GoTo Renum_Err
        Dim SNumInv As String = ""
        Dim NumB, ANumB, TNum, i_loc As Integer
        If MsgBox(LMessage(19), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor

            Open_Net() : NumB = 1
            Read_To_DataSet("SELECT * FROM [Stock_F] Where [NoInv] = 'إخراج' Order By [Date], [NumB]", "Stock_F", DS)
            For i_loc = 0 To DS.Tables("Stock_F").Rows.Count - 1
                ' With Users_Check(4) the number is rebuilt from year, the literal "1", the part
                ' and the Number in the digit format. For example, year 7, part "A", format "0000"
                ' and Number 37 give "71A0037". A year of 0 or an empty format drops that piece.
                ' Otherwise the existing NumInv is kept.
                If Users_Check(4) Then
                    TNum = DS.Tables("Stock_F").Rows(i_loc)("Number").ToString
                    If Not Users_ACC_T_Year = 0 And Not tUsers_ACC_T_InvDigit = "" Then
                        SNumInv = Users_ACC_T_Year & "1" & Users_ACC_T_Part & TNum.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf Users_ACC_T_Year = 0 And Not tUsers_ACC_T_InvDigit = "" Then
                        SNumInv = "1" & Users_ACC_T_Part & TNum.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf Not Users_ACC_T_Year = 0 And tUsers_ACC_T_InvDigit = "" Then
                        SNumInv = Users_ACC_T_Year & "1" & Users_ACC_T_Part & TNum
                    Else
                        SNumInv = Users_ACC_T_Part & TNum
                    End If
                Else
                    SNumInv = DS.Tables("Stock_F").Rows(i_loc)("NumInv").ToString
                End If

                Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & DS.Tables("Stock_F").Rows(i_loc)("NumRec").ToString, "ACC_D", DS)
                ' If there is no ACC_D entry for NumRec, an empty one is added. It is filled from
                ' this Stock_F row, with Code set to CodeInv + 5 and NumB taken from ANumB after
                ' Read_NumB_ACC_D.
                If DS.Tables("ACC_D").Rows.Count = 0 Then
                    Read_NumB_ACC_D(DS.Tables("Stock_F").Rows(i_loc)("NoInv").ToString, ANumB, TTi) : tNumInv = Add_Rec_Empty(12, "ACC_D")
                    Data_UpDate("ACC_D", "[NumB] = " & ANumB & ", [NumRec] = '" & Sql_Text(SNumInv) & "', [Date] = '" & Format(CDate(DS.Tables("Stock_F").Rows(i_loc)("Date").ToString), S_Date) & "', [NumInv] = " & DS.Tables("Stock_F").Rows(i_loc)("Number").ToString & ", [Code] = " & Val(DS.Tables("Stock_F").Rows(i_loc)("CodeInv").ToString) + 5 & ", [NoInv] = '" & Sql_Text(DS.Tables("Stock_F").Rows(i_loc)("NoInv").ToString) & "', [NoInvE] = '" & Sql_Text(DS.Tables("Stock_F").Rows(i_loc)("NoInvE").ToString) & "', [Money] = '" & Sql_Text(DS.Tables("Stock_F").Rows(i_loc)("Money").ToString) & "', [RMoney] = '" & Sql_Text(DS.Tables("Stock_F").Rows(i_loc)("RMoney").ToString) & "', [SolM] = " & DS.Tables("Stock_F").Rows(i_loc)("SolM").ToString & ", [Note] = '" & Sql_Text(DS.Tables("Stock_F").Rows(i_loc)("Note").ToString) & "', [SSend] = '" & Sql_Text(DS.Tables("Stock_F").Rows(i_loc)("SSend").ToString) & "', [SSendE] = '" & Sql_Text(DS.Tables("Stock_F").Rows(i_loc)("SSendE").ToString) & "', [SP] = " & Change_To_String(DS.Tables("Stock_F").Rows(i_loc)("SP").ToString) & ", [Send] = " & Change_To_String(DS.Tables("Stock_F").Rows(i_loc)("Send").ToString), " Where [Number] = " & tNumInv)
                Else
                    ' If the entry exists, only its NumRec and Note change. ACC_E rows whose
                    ' NumDoc is this Number also get the new text in SNumDoc.
                    tNumInv = DS.Tables("Stock_F").Rows(i_loc)("NumRec").ToString
                    Data_UpDate("ACC_D", "[NumRec] = '" & Sql_Text(SNumInv) & "', [Note] = '" & Sql_Text(DS.Tables("Stock_F").Rows(i_loc)("Note").ToString) & "'", " Where [Number] = " & tNumInv)
                    Data_UpDate("ACC_E", "[SNumDoc] = '" & Sql_Text(SNumInv) & "'", " Where [NumDoc] = " & DS.Tables("Stock_F").Rows(i_loc)("Number").ToString)
                End If

                T_NumRec = DS.Tables("Stock_F").Rows(i_loc)("Number").ToString
                ' Writes the sequence number, the new document number, and the ACC_D link back,
                ' whether that entry is new or old.
                Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [NumInv] = '" & Sql_Text(SNumInv) & "', [NumRec] = " & tNumInv, " Where [Number] = " & T_NumRec)

                ' The ACC_D table is emptied each pass so the next Rows.Count test sees only that
                ' row's lookup.
                DS.Tables("ACC_D").Clear() : Application.DoEvents() : NumB = NumB + 1
            Next

            DS.Clear()
            Flex_Ref() : Close_Net()
            Me.Cursor = Cursors.Default
        End If
        Exit Sub
' An error leaves the rows already renumbered as they are. DS is emptied and the connection is
' closed.
Renum_Err:
        DS.Clear() : Close_Net() : Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub
    ''' <summary>
    ''' Pay and SalesMan changes query only once Is_SP is True, so the list filling during Load does
    ''' nothing.
    ''' </summary>
    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pay.SelectedIndexChanged, SalesMan.SelectedIndexChanged
        If Not Is_SP Then
        Else
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Typing in the text filters does not query; Enter in any of them refreshes.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, SalesMan.KeyDown, FDate.KeyDown, TDate.KeyDown, NumInv.KeyDown, Note.KeyDown, Customer.KeyDown, CCode.KeyDown
        If e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Every toggle refreshes at once. While Is_SP is False, Flex_Ref returns without querying.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged
        Flex_Ref()
    End Sub
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' SuppressKeyPress keeps Enter from moving DG to the next row, so the editor opens on
            ' the row that had focus.
            e.SuppressKeyPress = True
            Dim FN As New FrmSNE13
            New_Edit(11) = P04.Enabled : Is_Save(11) = False
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            If Users_Check(10) Then FN.Show(Me) Else FN.ShowDialog(Me)
            If Is_Save(11) Then
                Flex_Ref()
            End If
        End If
    End Sub
End Class
