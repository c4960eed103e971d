' Lists invoice rows from the Stock_F table, filters them, shows their totals and opens the
' matching editing window for a chosen row. Load fills the dates, the type lists and the column
' lists, then turns on Is_SP and calls Flex_Ref. Each refresh rebuilds the WHERE clause in
' Reading_Record from every filter control and user permission, appends TSFilter from the filter
' dialog, and loads the rows for the configured engine (SQL Server, Access or MySQL) into DT,
' which is bound to DG. A second aggregate query over the same clause fills the three total
' labels. Opening a row reads its NoInvE type and routes it to one of several editing forms,
' refreshing when that form reports a save.
Imports System.Data.SqlClient
Public Class FrmBAE54
    ''' <summary>
    ''' In the resize handler this first holds the old group box width and then the change in width.
    ''' </summary>
    Dim Xi As Integer
    Dim DS As DataSet = New DataSet
    Dim DT As DataTable = New DataTable
    ''' <summary>
    ''' False while Load is still setting up controls; Flex_Ref and the selection handlers return at
    ''' once while it is False, so setting up lists and boxes starts no queries.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' Field_List, Width_List, Caption1_List and Caption2_List are parallel lists: index i of each
    ''' describes the same grid column, and Get_Fields fills them.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Adapt As SqlDataAdapter = New SqlDataAdapter
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    Dim AAdapt As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter
    Dim MAdapt As MySql.Data.MySqlClient.MySqlDataAdapter = New MySql.Data.MySqlClient.MySqlDataAdapter
    ''' <summary>
    ''' Extra condition text from the filter dialog, appended as is after SWhere in every query; it
    ''' is empty after Load.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' Rebuilt by Reading_Record on each refresh and shared by the row query and the totals query.
    ''' </summary>
    Dim SWhere As String
    ''' <summary>
    ''' Column list placed after [Number] in the row query; it is also handed to Read_Records with
    ''' the column lists.
    ''' </summary>
    Dim STable As String
    '=================================================================
    Private Function Sql_Text(ByVal S As String) As String
        ' A missing value becomes an empty string, so the pattern built from it is '%%'.
        If S Is Nothing Then Return ""
        ' MySQL reads a backslash inside a string literal as an escape, so each backslash is
        ' doubled to keep it as a literal character.
        If DatabaseType = DBType.MySQL Then S = S.Replace("\", "\\")
        ' Doubling single quotes keeps typed text inside the literal, e.g. O'Neil becomes O''Neil.
        Return S.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Writes the full WHERE clause, starting with " Where", into S1; each call replaces the clause
    ''' from its first branch on.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        '=============================================
        On Error Resume Next
        Dim i As Integer
        Dim j As Integer
        ' SQL Server and MySQL take quoted date literals, while Access needs # delimiters; both
        ' ends of the range are inclusive and use the R_Date format.
        If DatabaseType = DBType.SqlServer Then
            S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            S1 = " Where [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
        End If
        ' Every text box becomes a contains match, e.g. SCode "A1" gives [Code] Like '%A1%'; the
        ' invoice number box matches either NumInv or NumOrder. Rows are also limited to CodeInv
        ' 0, 2 or 8, and one NoInv label is excluded.
        S1 = S1 & " And [Code] Like '%" & Sql_Text(SCode.Text) & "%' And [Name] Like '%" & Sql_Text(SName.Text) & "%' And [Note] Like '%" & Sql_Text(Note.Text) & "%' And [CCode] Like '%" & Sql_Text(CCode.Text) & "%' And [Customer] Like '%" & Sql_Text(Customer.Text) & "%' And [SalesMan] Like '%" & Sql_Text(SalesMan.Text) & "%' And ([NumInv] Like '%" & Sql_Text(NumInv.Text) & "%' Or [NumOrder] Like '%" & Sql_Text(NumInv.Text) & "%') And ([CodeInv] = 0 Or [CodeInv] = 2 Or [CodeInv] = 8) And [NoInv] <> 'إدخال'"
        ' "Valid" and "InValid" each match both the Arabic and the English stored label; any other
        ' Pay text adds no payment condition.
        If Pay.Text = "Valid" Then
            S1 = S1 & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "InValid" Then
            S1 = S1 & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If
        '----------------------------------------z-----------------z
        For i = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(i) Then
                S1 = S1 & " And [NoInvE] <> '" & List1.Items.Item(i) & "'"
            End If
        Next
        '---------------------------------------------
        For j = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(j) Then
                S1 = S1 & " And [NoInvE] <> '" & List2.Items.Item(j) & "'"
            End If
        Next
        '----------------------------------------------
        If Not Users_CheckL(61) Then
            S1 = S1 & " And [CodeInv] <> 0"
        End If
        If Not Users_CheckL(101) Then
            S1 = S1 & " And [CodeInv] <> 8"
        End If
        If Not Users_CheckL(71) Then
            S1 = S1 & " And [NoInv] <> 'إخراج'"
        End If
        If Not Users_EmpChk(31) Then
            S1 = S1 & " And [NoInv] <> 'مر.إخراج'"
        End If
        '---------------------
        If CheckBox1.Checked And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Send] = 'True'"
        End If
        If CheckBox1.Checked And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [Send] = True"
        End If
        '------------------------
        If CheckBox2.Checked And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Send] = 'False'"
        End If
        If CheckBox2.Checked And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [Send] = False"
        End If
        '-------------------------
        If CheckBox3.Checked And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Audit] = 'True'"
        End If
        If CheckBox3.Checked And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [Audit] = True"
        End If
        '-------------------------
        If CheckBox4.Checked And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Audit] = 'False'"
        End If
        If CheckBox4.Checked And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [Audit] = False"
        End If
        '--------------------------
        If CheckBox5.Checked And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [SP] = 'True'"
        End If
        If CheckBox5.Checked And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [SP] = True"
        End If
        '----------------------------
        If CheckBox6.Checked Then
            ' Keeps only rows where SolNet is greater than SolPay.
            S1 = S1 & " And [SolNet] > [SolPay]"
        End If
        If Not Is_SP Then
            S1 = S1 & " And [Number] = 0"
        End If
        ' The clause is built with bracketed names and is passed through Replace_MySql before use
        ' with MySQL.
        If DatabaseType = DBType.MySQL Then
            S1 = Replace_MySql(S1)
        End If
    End Sub
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        ' Column 0 is always Number, with width "0" and empty captions, matching SELECT [Number],
        ' ... and the DG(0, row) reads that open a record.
        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        '----------------------------------
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 138)
    End Sub
    '================================================================
    Private Sub Auto_Size()
        On Error Resume Next

        ' Column lists are filled here, before Load calls Flex_Ref, so captions and widths are
        ' ready for the first grid load.
        Call Get_Fields()
        Me.Top = 20
        Me.Left = 20
        ' Sizes the form to the main window's toolbar width and height, less a 40 pixel margin,
        ' which then raises SizeChanged.
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    Private Sub FrmBAE54_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next

        ' Example: group box 800 wide and form 1000 wide gives a new box width of 960 and Xi =
        ' 160, so the grid widens by 160 and the right-hand lists and check boxes move 160 to the
        ' right.
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        List1.Left = List1.Left + Xi
        List2.Left = List2.Left + Xi
        CheckBox1.Left = CheckBox1.Left + Xi
        CheckBox2.Left = CheckBox2.Left + Xi
        CheckBox3.Left = CheckBox3.Left + Xi
        CheckBox4.Left = CheckBox4.Left + Xi
        CheckBox5.Left = CheckBox5.Left + Xi
        CheckBox6.Left = CheckBox6.Left + Xi
        SName.Width = SName.Width + Xi
        Customer.Width = Customer.Width + Xi
        SalesMan.Width = SalesMan.Width + Xi
        Note.Width = Note.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' The grid takes the height left after the toolbar, the group box, the totals strip and a
        ' 62 pixel margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The three total labels share SubTotal's width in equal thirds.
        TQty.Width = SubTotal.Width / 3
        STotal.Width = SubTotal.Width / 3
        SolRet.Width = SubTotal.Width / 3
    End Sub
    Private Sub S_Enabled()
        On Error Resume Next
        ' Open is enabled only when rows exist; print and export also need permission 164.
        If DG.RowCount > 0 Then
            P04.Enabled = True
            P06.Enabled = Users_CheckL(164)
            P09.Enabled = Users_CheckL(164)
        Else
            P04.Enabled = False
            P09.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
        End If
        ' Set last, so permission 0 decides P08 whether or not there are rows.
        P08.Enabled = Users_CheckL(0)
    End Sub
    Private Sub Flex_Ref()
        '==========================================================
        On Error Resume Next

        ' Skips refreshes fired while Load is still setting controls.
        If Not Is_SP Then
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        ' The clause is rebuilt on every refresh so it reflects the current state of all filter
        ' controls.
        Call Reading_Record(SWhere)
        ' The grid is detached before DT is replaced by an empty table and reloaded.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT = New DataTable
        '------------------------------------------------------
        If DatabaseType = DBType.SqlServer Then
            ' Row query: Number plus the STable columns, then SWhere, then TSFilter, ordered by
            ' date and then NumB. Since TSFilter comes straight after the clause, any non-empty
            ' value has to continue the WHERE condition.
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            ' DT.Load reads every row before the reader is closed; the grid is bound before
            ' closing.
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            ' Called after binding so DG.RowCount reflects the new rows.
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By Date, NumB", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If
        '-------------------------
        Call Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If DG.RowCount > 0 Then
            TQty.Text = "Invoices Total : " & DG.Rows.Count
            ' Totals run over the same SWhere and TSFilter as the grid. Rows whose NoInv is one of
            ' the two listed labels count as negative. Permission 33 chooses multiplying or
            ' dividing by SolM: SolNet 100 with SolM 2 gives 200 or 50, and a row with a listed
            ' label gives -200 or -50.
            If DatabaseType = DBType.SqlServer Then
                If Users_Check(33) Then
                    GSQLCmd.CommandText = "Select Sum([SolNet] * (CASE WHEN [NoInv] IN ('مر.مبيعات','مر.إخراج') THEN -1 ELSE 1 END) * [SolM]) AS STotal, Sum([SolRet] * [SolM]) AS SSolRet From [Stock_F]" & SWhere & TSFilter
                Else
                    GSQLCmd.CommandText = "Select Sum([SolNet] * (CASE WHEN [NoInv] IN ('مر.مبيعات','مر.إخراج') THEN -1 ELSE 1 END) / [SolM]) AS STotal, Sum([SolRet] / [SolM]) AS SSolRet From [Stock_F]" & SWhere & TSFilter
                End If
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' Both sums are rounded to Users_Digits decimal places.
                STotal.Text = "Total Amount : " & Math.Round(GDR("STotal"), Users_Digits)
                SolRet.Text = "Profits Total : " & Math.Round(GDR("SSolRet"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                If Users_Check(33) Then
                    AccessCmd.CommandText = "Select Sum([SolNet] * (IIf([NoInv] = 'مر.مبيعات' Or [NoInv] = 'مر.إخراج', -1, 1)) * [SolM]) AS STotal, Sum([SolRet] * [SolM]) AS SSolRet From [Stock_F]" & SWhere & TSFilter
                Else
                    AccessCmd.CommandText = "Select Sum([SolNet] * (IIf([NoInv] = 'مر.مبيعات' Or [NoInv] = 'مر.إخراج', -1, 1)) / [SolM]) AS STotal, Sum([SolRet] / [SolM]) AS SSolRet From [Stock_F]" & SWhere & TSFilter
                End If
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                STotal.Text = "Total Amount : " & Math.Round(AccessDR("STotal"), Users_Digits)
                SolRet.Text = "Profits Total : " & Math.Round(AccessDR("SSolRet"), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                If Users_Check(33) Then
                    MySQLCmd.CommandText = "Select Sum(SolNet * (CASE WHEN NoInv IN ('مر.مبيعات','مر.إخراج') THEN -1 ELSE 1 END) * SolM) AS STotal, Sum(SolRet * SolM) AS SSolRet From Stock_F" & SWhere & TSFilter
                Else
                    MySQLCmd.CommandText = "Select Sum(SolNet * (CASE WHEN NoInv IN ('مر.مبيعات','مر.إخراج') THEN -1 ELSE 1 END) / SolM) AS STotal, Sum(SolRet / SolM) AS SSolRet From Stock_F" & SWhere & TSFilter
                End If
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                STotal.Text = "Total Amount : " & Math.Round(MyDR("STotal"), Users_Digits)
                SolRet.Text = "Profits Total : " & Math.Round(MyDR("SSolRet"), Users_Digits)
                MyDR.Close()
            End If
        Else
            ' With no rows the labels show zeros and no totals query runs.
            TQty.Text = "Invoices Total : 0"
            STotal.Text = "Total Amount : 0"
            SolRet.Text = "Profits Total : 0"
        End If
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' List1 gets only the types the user is allowed to see, all checked; List2 gets every type,
    ''' checked only where allowed. Both use the order Sales, Returned Sales, Products Out, Returned
    ''' Out, POS Cash.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next

        List1.Items.Clear()
        List2.Items.Clear()
        ' Permission numbers 61, 71, 31 and 101 match the CodeInv and NoInv limits in
        ' Reading_Record.
        If Users_CheckL(61) Then
            List1.Items.Add("Sales", True)
            List1.Items.Add("Returned Sales", True)
            List2.Items.Add("Sales", True)
            List2.Items.Add("Returned Sales", True)
        Else
            List2.Items.Add("Sales", False)
            List2.Items.Add("Returned Sales", False)
        End If
        If Users_CheckL(71) Then
            List1.Items.Add("Products Out", True)
            List2.Items.Add("Products Out", True)
        Else
            List2.Items.Add("Products Out", False)
        End If
        '-------------------------
        If Users_EmpChk(31) Then
            List1.Items.Add("Returned Out", True)
            List2.Items.Add("Returned Out", True)
        Else
            List2.Items.Add("Returned Out", False)
        End If
        '-------------------
        If Users_CheckL(101) Then
            List1.Items.Add("POS Cash", True)
            List2.Items.Add("POS Cash", True)
        Else
            List2.Items.Add("POS Cash", False)
        End If
        '----------------------------
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Runs on each cell formatting event and gives cyan rows alternating with white ones.
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub FrmBAE54_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Escape closes the form and F5 reloads the grid.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    Private Sub FrmBAE54_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '==================================================================
        Is_SP = False
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Add_List1()
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        TSFilter = ""
        Call Auto_Size()
        Is_SP = True
        Call Flex_Ref()

    End Sub
    Private Sub FrmBAE54_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Empties the rows held in DT when the form closes.
        DT.Clear()
    End Sub
    '- - - - - - - - - - - - - - -
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        '==================================================================================================
        T_NumRec = 138
        FrmFilterE.ShowDialog(Me)
        ' Only a confirmed dialog replaces TSFilter and reloads; cancelling keeps the previous
        ' filter.
        If PassGo Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Handles both the button and a double-click on the grid.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        '======================================================
        If DG.RowCount = 0 Then
            Exit Sub
        End If
        DG.Focus()
        GSearch(3) = ""
        ' The record number comes from hidden column 0 of the current row; the row is then read
        ' again only to get its NoInvE type. If no row comes back, tNoInv keeps its previous
        ' value.
        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F] Where [Number] = " & DG(0, DG.CurrentRow.Index).Value
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows() Then
                tNoInv = GDR("NoInvE")
            End If
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_F] Where [Number] = " & DG(0, DG.CurrentRow.Index).Value
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows() Then
                tNoInv = AccessDR("NoInvE")
            End If
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_F Where Number = " & DG(0, DG.CurrentRow.Index).Value
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows() Then
                tNoInv = MyDR("NoInvE")
            End If
            MyDR.Close()
        End If
        '---------------------------------------
        Select Case tNoInv
            Case "Sales"
                Dim FrmSNE11 As FrmSNE11 = New FrmSNE11
                Is_Save(9) = False
                New_Edit(9) = Users_CheckL(62)
                If Users_Check(10) Then
                    FrmSNE11.Show(Me)
                Else
                    FrmSNE11.ShowDialog(Me)
                End If
                If Is_Save(9) Then Flex_Ref()

            Case "Returned Sales"
                Dim FrmSNE12 As FrmSNE12 = New FrmSNE12
                Is_Save(10) = False
                New_Edit(10) = Users_CheckL(62)
                If Users_Check(10) Then
                    FrmSNE12.Show(Me)
                Else
                    FrmSNE12.ShowDialog(Me)
                End If
                If Is_Save(10) Then Flex_Ref()

            Case "Products Out"
                Dim FrmSNE13 As FrmSNE13 = New FrmSNE13
                Is_Save(11) = False
                New_Edit(11) = Users_CheckL(72)
                If Users_Check(10) Then
                    FrmSNE13.Show(Me)
                Else
                    FrmSNE13.ShowDialog(Me)
                End If
                If Is_Save(11) Then Flex_Ref()

            Case "Returned Out"
                Dim FrmSNE15 As FrmSNE15 = New FrmSNE15
                Is_Save(19) = False
                New_Edit(19) = Users_EmpChk(32)
                If Users_Check(10) Then
                    FrmSNE15.Show(Me)
                Else
                    FrmSNE15.ShowDialog(Me)
                End If
                If Is_Save(19) Then Flex_Ref()
            ' Both POS forms share slot 18; employee check 100 picks FrmSNE22 over FrmSNE21.
            Case "POS Cash"
                Is_Save(18) = False
                New_Edit(18) = Users_CheckL(102)
                If Not Users_EmpChk(100) Then
                    Dim FrmSNE21 As FrmSNE21 = New FrmSNE21
                    If Users_Check(10) Then
                        FrmSNE21.Show(Me)
                    Else
                        FrmSNE21.ShowDialog(Me)
                    End If
                Else
                    Dim FrmSNE22 As FrmSNE22 = New FrmSNE22
                    If Users_Check(10) Then
                        FrmSNE22.Show(Me)
                    Else
                        FrmSNE22.ShowDialog(Me)
                    End If
                End If
                If Is_Save(18) Then Flex_Ref()
        End Select
        '-----------------------------------
    End Sub
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are shared values read by the printer class; the footer repeats the
        ' three total labels.
        Header = "* Invoices & Profits *"
        Footer = TQty.Text & "    " & STotal.Text & "    " & SolRet.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Resets the date range and reloads the grid.
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub
    '------------------------------------
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        ' After the fixed-columns dialog confirms, the column lists are reloaded before the
        ' refresh so the new column set is queried and captioned.
        T_NumRec = 138
        FrmFixedE.ShowDialog(Me)
        If PassGo Then
            Call Get_Fields()
            Flex_Ref()
        End If
    End Sub
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        '=======================================================================

        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub
    Private Sub List1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged

        ' Ignored during Load; afterwards each List1 selection change reloads the grid.
        If Not Is_SP Then Exit Sub
        Flex_Ref()

    End Sub
    ''' <summary>
    ''' Changing the salesman or the payment state reloads at once, once Load has finished.
    ''' </summary>
    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, Pay.SelectedIndexChanged
        If Not Is_SP Then Exit Sub
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Typing in a filter box does not query; Enter in any of these boxes or date pickers reloads
    ''' the grid.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SalesMan.KeyDown, NumInv.KeyDown, Note.KeyDown, FDate.KeyDown, Customer.KeyDown, CCode.KeyDown, SName.KeyDown, SCode.KeyDown, TDate.KeyDown, Pay.KeyDown
        '==================================================================================================================================
        If e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' No Is_SP check here, since Flex_Ref makes the same check itself.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox6.CheckedChanged, CheckBox5.CheckedChanged, CheckBox4.CheckedChanged, CheckBox3.CheckedChanged
        Flex_Ref()
    End Sub
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        '==========================================================
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Stops the grid from moving to the next row on Enter, so the current row is the one
            ' that gets opened.
            e.SuppressKeyPress = True
            GSearch(3) = ""
            T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_F] Where [Number] = " & DG(0, DG.CurrentRow.Index).Value
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                If GDR.HasRows() Then
                    tNoInv = GDR("NoInvE")
                End If
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_F] Where [Number] = " & DG(0, DG.CurrentRow.Index).Value
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows() Then
                    tNoInv = AccessDR("NoInvE")
                End If
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_F Where Number = " & DG(0, DG.CurrentRow.Index).Value
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows() Then
                    tNoInv = MyDR("NoInvE")
                End If
                MyDR.Close()
            End If
            '---------------------------------------
            Select Case tNoInv
                Case "Sales"
                    Dim FrmSNE11 As FrmSNE11 = New FrmSNE11
                    Is_Save(9) = False
                    New_Edit(9) = Users_CheckL(62)
                    If Users_Check(10) Then
                        FrmSNE11.Show(Me)
                    Else
                        FrmSNE11.ShowDialog(Me)
                    End If
                    If Is_Save(9) Then Flex_Ref()

                Case "Returned Sales"
                    Dim FrmSNE12 As FrmSNE12 = New FrmSNE12
                    Is_Save(10) = False
                    New_Edit(10) = Users_CheckL(62)
                    If Users_Check(10) Then
                        FrmSNE12.Show(Me)
                    Else
                        FrmSNE12.ShowDialog(Me)
                    End If
                    If Is_Save(10) Then Flex_Ref()

                Case "Products Out"
                    Dim FrmSNE13 As FrmSNE13 = New FrmSNE13
                    Is_Save(11) = False
                    New_Edit(11) = Users_CheckL(72)
                    If Users_Check(10) Then
                        FrmSNE13.Show(Me)
                    Else
                        FrmSNE13.ShowDialog(Me)
                    End If
                    If Is_Save(11) Then Flex_Ref()

                Case "Returned Out"
                    Dim FrmSNE15 As FrmSNE15 = New FrmSNE15
                    Is_Save(19) = False
                    New_Edit(19) = Users_EmpChk(32)
                    If Users_Check(10) Then
                        FrmSNE15.Show(Me)
                    Else
                        FrmSNE15.ShowDialog(Me)
                    End If
                    If Is_Save(19) Then Flex_Ref()
                Case "POS Cash"
                    Is_Save(18) = False
                    New_Edit(18) = Users_CheckL(102)
                    If Not Users_EmpChk(100) Then
                        Dim FrmSNE21 As FrmSNE21 = New FrmSNE21
                        If Users_Check(10) Then
                            FrmSNE21.Show(Me)
                        Else
                            FrmSNE21.ShowDialog(Me)
                        End If
                    Else
                        Dim FrmSNE22 As FrmSNE22 = New FrmSNE22
                        If Users_Check(10) Then
                            FrmSNE22.Show(Me)
                        Else
                            FrmSNE22.ShowDialog(Me)
                        End If
                    End If
                    If Is_Save(18) Then Flex_Ref()
            End Select
            '-----------------------------------
        End If
    End Sub

    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        ' With Shift held on a left click, List1 is replaced by the list Change_CheckedListBox
        ' returns.
        MyBase.OnMouseDown(e)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If (ModifierKeys And Keys.Shift) <> 0 Then List1 = Change_CheckedListBox(List1)
        End If
    End Sub
End Class
