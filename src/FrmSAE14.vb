Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports System.Data.OleDb

Public Class FrmSAE14
    ''' <summary>
    ''' Scratch value used only by the resize handler: it first holds GroupBox1's old width, then
    ''' the change in width that is added to the other controls.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' Shared working DataSet for single-record reads, renumbering and the report query; each user
    ''' clears it after use so stale tables do not carry into the next read.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Backing table bound to DG; Flex_Ref clears and reloads it, and deleting rows removes them
    ''' from its DefaultView so the grid updates without a new query.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' Gate for refreshing: Load keeps it False while it fills controls, so change events raised
    ''' during setup do not run queries, and sets it True just before the first load.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' Width_List, Field_List, Caption1_List and Caption2_List are parallel lists of grid column
    ''' layout; Get_Fields fills them so each index describes the same column.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    ''' <summary>
    ''' Extra WHERE text taken from the filter dialog, appended after SWhere in every grid, totals
    ''' and report query; empty until a filter is accepted.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' The last WHERE clause built by Reading_Record, reused by the totals queries and the report
    ''' so they cover exactly the rows shown.
    ''' </summary>
    Dim SWhere As String
    ''' <summary>
    ''' Column list placed after [Number] in the grid SELECT; it is passed to Read_Records together
    ''' with the layout lists.
    ''' </summary>
    Private STable As String

    ''' <summary>
    ''' Builds the WHERE clause for the grid from the form's controls and returns it through S1,
    ''' replacing its previous content; each text box becomes a Like '%text%' test, so a box left
    ''' empty still matches every non-null value.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)

        On Error Resume Next

        ' Date bounds are inclusive on both ends; SQL Server and MySQL take quoted dates, while
        ' Access needs #-delimited date literals.
        If DatabaseType = DBType.SqlServer Then
            S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            S1 = " Where [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
        End If
        ' Single quotes in user text are doubled so they stay inside the SQL string literal; the
        ' NumInv box matches either the invoice number or the order number column.
        S1 = S1 & " And [Code] Like '%" & Replace(SCode.Text, "'", "''") & "%' And [Name] Like '%" & Replace(SName.Text, "'", "''") & "%' And [Note] Like '%" & Replace(Note.Text, "'", "''") & "%' And [Customer] Like '%" & Replace(Customer.Text, "'", "''") & "%' And [SalesMan] Like '%" & Replace(SalesMan.Text, "'", "''") & "%' And ([NumInv] Like '%" & Replace(NumInv.Text, "'", "''") & "%' Or [NumOrder] Like '%" & Replace(NumInv.Text, "'", "''") & "%') And [NoInv] = 'إدخال'" & SSP(5)
        ' Each Pay choice accepts either of two stored spellings for that state; any other Pay
        ' text adds no condition.
        If Pay.Text = "Valid" Then
            S1 = S1 & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "InValid" Then
            S1 = S1 & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If

        ' SQL Server compares the bit columns with 'True'/'False' strings, the other engines with
        ' boolean literals; when both Users_CheckL(57) and Users_CheckL(58) are false, both Send
        ' conditions are added and no row can pass.
        If Not (Users_CheckL(57)) And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'False'"
        If Not (Users_CheckL(57)) And Not (DatabaseType = DBType.SqlServer) Then S1 = S1 & " And [Send] = False"
        If Not (Users_CheckL(58)) And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'True'"
        If Not (Users_CheckL(58)) And Not (DatabaseType = DBType.SqlServer) Then S1 = S1 & " And [Send] = True"
        ' The check boxes only narrow the result: CheckBox1 and CheckBox2 together require Send to
        ' be both true and false, which returns no rows, and the same holds for CheckBox3 with
        ' CheckBox4.
        If CheckBox1.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'True'"
        If CheckBox1.Checked And Not (DatabaseType = DBType.SqlServer) Then S1 = S1 & " And [Send] = True"
        If CheckBox2.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'False'"
        If CheckBox2.Checked And Not (DatabaseType = DBType.SqlServer) Then S1 = S1 & " And [Send] = False"
        If CheckBox3.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Audit] = 'True'"
        If CheckBox3.Checked And Not (DatabaseType = DBType.SqlServer) Then S1 = S1 & " And [Audit] = True"
        If CheckBox4.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Audit] = 'False'"
        If CheckBox4.Checked And Not (DatabaseType = DBType.SqlServer) Then S1 = S1 & " And [Audit] = False"
        If CheckBox5.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [SP] = 'True'"
        If CheckBox5.Checked And Not (DatabaseType = DBType.SqlServer) Then S1 = S1 & " And [SP] = True"
        ' Keeps only rows whose net amount differs from the amount paid.
        If CheckBox6.Checked Then S1 = S1 & " And [SolNet] <> [SolPay]"
        If Not Is_SP Then S1 = S1 & " And [Number] = 0"
        ' For MySQL the finished bracketed clause is passed through Replace_MySql last, after
        ' every condition has been appended.
        If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)
    End Sub

    ''' <summary>
    ''' Rebuilds the column layout lists from scratch so repeated calls do not add columns twice.
    ''' </summary>
    Private Sub Get_Fields()

        On Error Resume Next

        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        ' [Number] is always layout index 0, matching the first column of the grid SELECT;
        ' deleting and editing read the record key from grid column 0 because of this.
        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 108)
    End Sub

    ''' <summary>
    ''' Loads the column layout, then sizes the form to the main window with a 20-pixel margin on
    ''' each side.
    ''' </summary>
    Private Sub Auto_Size()

        On Error Resume Next

        Get_Fields()
        Top = 20
        Left = 20
        Width = FrmMain.ToolStrip1.Width - 40
        Height = FrmMain.Height - 40

        ' CheckBox5 filters on [SP], so it is shown only to users for whom Users_CheckL(56) is
        ' true.
        CheckBox5.Visible = Users_CheckL(56)
    End Sub

    ''' <summary>
    ''' Stretches the filter area and grid by the same amount the group box grows; for example a
    ''' change from 800 to 900 gives Xi = 100, so DG and the text boxes widen by 100 and the check
    ''' boxes move 100 to the right.
    ''' </summary>
    Private Sub FrmSAE14_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged

        On Error Resume Next

        ' Xi must hold the old width before GroupBox1 is resized, otherwise the difference would
        ' be zero.
        Xi = GroupBox1.Width
        GroupBox1.Width = Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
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

        ' The grid takes the height left after the tool strip, filter group, totals strip and a
        ' fixed 62-pixel allowance.
        DG.Height = Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        ' The four totals labels each take a quarter of the totals strip; a 1000-pixel strip gives
        ' four 250-pixel labels.
        TQty.Width = SubTotal.Width / 4
        STotal.Width = SubTotal.Width / 4
        SPaid.Width = SubTotal.Width / 4
        SBalance.Width = SubTotal.Width / 4
    End Sub

    ''' <summary>
    ''' Sets the tool buttons from user rights; the buttons that act on records are enabled only
    ''' when the grid has rows.
    ''' </summary>
    Private Sub S_Enabled()

        On Error Resume Next

        P05.Enabled = Users_CheckL(53)
        If DG.RowCount > 0 Then
            P11.Enabled = Users_CheckL(0)
            P03.Enabled = Users_CheckL(54)
            P04.Enabled = Users_CheckL(52)
            P06.Enabled = Users_CheckL(55)
            P09.Enabled = Users_CheckL(55)
            P10.Enabled = Users_CheckL(55)
        Else
            P03.Enabled = False
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
            P11.Enabled = False
        End If
        ' Runs after the row-count branch, so P08 follows Users_CheckL(0) even when the grid is
        ' empty.
        P08.Enabled = Users_CheckL(0)
    End Sub

    ''' <summary>
    ''' Reloads the grid and the totals strip from Stock_F using the current filters; F5, Enter in a
    ''' filter box, the check boxes, the combo boxes and saves from the editor all go through here.
    ''' </summary>
    Private Sub Flex_Ref()

        On Error GoTo Flex_Err

        ' Does nothing until Load has finished setting up, so events fired during setup skip the
        ' query.
        If Not Is_SP Then Exit Sub

        Cursor = Cursors.WaitCursor

        ' SWhere is rebuilt on every refresh so the totals, report and renumbering use the same
        ' filter as the rows shown.
        Reading_Record(SWhere)

        ' The grid is unbound before DT is cleared so it is not redrawn against a table that is
        ' being emptied.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", GSQLConnection)
            ' GSearch(3) gets the same filter and order as a query that returns only [Number].
            GSearch(3) = "SELECT [Number] FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]"
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", AccessConnection)
            GSearch(3) = "SELECT [Number] FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]"
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("SELECT Number, " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By Date, NumB", MySQLConnection)
            GSearch(3) = "SELECT Number FROM Stock_F" & SWhere & TSFilter & " Order By Date, NumB"
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If
        ' Column widths and captions are applied after binding because the columns exist only once
        ' the data source is set.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If DG.RowCount > 0 Then
            TQty.Text = "Entry Notes Total : " & DG.Rows.Count
            If DatabaseType = DBType.SqlServer Then
                ' The command built for the grid is reused with new text to sum net and paid
                ' amounts over the same filter, so the totals match the visible rows.
                GSQLCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                STotal.Text = "Total Amount : " & Math.Round(GDR.Item("STotal"), Users_Digits)
                SPaid.Text = "Total Paid : " & Math.Round(GDR.Item("SSolPay"), Users_Digits)
                ' Balance is net minus paid, rounded to Users_Digits; with net 1500.456, paid 1000
                ' and 2 digits, the label reads 500.46.
                SBalance.Text = "Total Balance : " & Math.Round(GDR.Item("STotal") - GDR.Item("SSolPay"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                STotal.Text = "Total Amount : " & Math.Round(AccessDR.Item("STotal"), Users_Digits)
                SPaid.Text = "Total Paid : " & Math.Round(AccessDR.Item("SSolPay"), Users_Digits)
                SBalance.Text = "Total Balance : " & Math.Round(AccessDR.Item("STotal") - AccessDR.Item("SSolPay"), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SolNet) AS STotal, Sum(SolPay) AS SSolPay From Stock_F" & SWhere & TSFilter
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                STotal.Text = "Total Amount : " & Math.Round(MyDR.Item("STotal"), Users_Digits)
                SPaid.Text = "Total Paid : " & Math.Round(MyDR.Item("SSolPay"), Users_Digits)
                SBalance.Text = "Total Balance : " & Math.Round(MyDR.Item("STotal") - MyDR.Item("SSolPay"), Users_Digits)
                MyDR.Close()
            End If
        Else
            TQty.Text = "Entry Notes Total : 0"
            STotal.Text = "Total Amount : 0"
            SPaid.Text = "Total Paid : 0"
            SBalance.Text = "Total Balance : 0"
        End If
        Cursor = Cursors.Default
        Exit Sub

' On any error the open readers are closed, the count shows whatever rows were loaded, the money
' totals are reset to zero and the message is shown.
Flex_Err:
        If GDR IsNot Nothing AndAlso Not GDR.IsClosed Then GDR.Close()
        If AccessDR IsNot Nothing AndAlso Not AccessDR.IsClosed Then AccessDR.Close()
        If MyDR IsNot Nothing AndAlso Not MyDR.IsClosed Then MyDR.Close()
        TQty.Text = "Entry Notes Total : " & DG.Rows.Count
        STotal.Text = "Total Amount : 0"
        SPaid.Text = "Total Paid : 0"
        SBalance.Text = "Total Balance : 0"
        Call S_Enabled()
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
    End Sub

    ''' <summary>
    ''' Colors are set again on every cell format event, giving alternating row colors.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Chartreuse
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub FrmSAE14_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Fills the date range and the SalesMan list while Is_SP is False, so their change events
    ''' cannot query, then turns refreshing on and loads once.
    ''' </summary>
    Private Sub FrmSAE14_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Auto_Size()
        TSFilter = ""
        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmSAE14_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the filter dialog for layout 108; only an accepted dialog (PassGo) replaces TSFilter
    ''' and reloads.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 108
        FrmFilterE.ShowDialog(Me)
        If PassGo Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Deletes every selected entry record and the rows linked to it, then recomputes the totals
    ''' for the remaining rows.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click

        On Error GoTo P03_Err

        ' Users_Check(1) decides whether to ask for confirmation; without it the answer is taken
        ' as 6, the Yes value of MsgBox, and T_NumRec is reused for the answer before it holds
        ' record numbers.
        If Users_Check(1) Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle)
        Else
            T_NumRec = 6
        End If
        If T_NumRec = 6 Then
            Cursor = Cursors.WaitCursor
            Open_Net()
            For Each SelRows As DataGridViewRow In DG.SelectedRows
                ' Grid column 0 is [Number], the Stock_F key used by every delete below.
                T_NumRec = CInt(DG.Item(0, SelRows.Index).Value)
                Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & T_NumRec, "Stock_F", DS)
                tNumInv = DS.Tables("Stock_F").Rows(0)("NumRec").ToString
                ' A record whose CPay is -1 is skipped with a message unless Users_CheckL(60) is
                ' true; DS is cleared so the next record's read starts empty.
                If Val(DS.Tables("Stock_F").Rows(0)("CPay").ToString) = -1 And Not (Users_CheckL(60)) Then
                    MsgBox("You can't delete, because it was exported", MsgBoxStyle.Exclamation, STitle)
                    DS.Clear()
                    Continue For
                End If

                ' Balances are reversed before any deletes, using the record number and its linked
                ' ACC_D number taken from NumRec.
                RemoveItemsAndAccountsBalance(T_NumRec, tNumInv, 0, 0)

                Data_Delete("ACC_D", " Where [Number] = " & tNumInv)
                Data_Delete("Stock_F", " Where [Number] = " & T_NumRec)
                Data_Delete("Stock_I", " Where [Number] = " & T_NumRec)
                Data_Delete("Stock_J", " Where [NumInv] = " & T_NumRec)
                Data_Delete("Stock_D", " Where [NumInv] = 0 And [CodeA] = '' And [UPrice] = " & tNumInv) 'حذف جميع سجلات الباقي
                RemoveVouchersBalance(T_NumRec)
                DS.Clear()
                Application.DoEvents()
                ' Removing the row from the view updates the grid without running the query again.
                DT.DefaultView.Delete(SelRows.Index)
            Next
            Cursor = Cursors.Default
            S_Enabled()
            Close_Net()
            ' The totals are recomputed from the database with the saved SWhere and TSFilter, so
            ' they cover the rows still matching the filter.
            If DG.RowCount > 0 Then
                TQty.Text = "Entry Notes Total : " & DG.Rows.Count
                If DatabaseType = DBType.SqlServer Then
                    GSQLCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                    GDR = GSQLCmd.ExecuteReader
                    GDR.Read()
                    STotal.Text = "Total Amount : " & Math.Round(GDR.Item("STotal"), Users_Digits)
                    SPaid.Text = "Total Paid : " & Math.Round(GDR.Item("SSolPay"), Users_Digits)
                    SBalance.Text = "Total Balance : " & Math.Round(GDR.Item("STotal") - GDR.Item("SSolPay"), Users_Digits)
                    GDR.Close()
                ElseIf DatabaseType = DBType.Access Then
                    AccessCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                    AccessDR = AccessCmd.ExecuteReader
                    AccessDR.Read()
                    STotal.Text = "Total Amount : " & Math.Round(AccessDR.Item("STotal"), Users_Digits)
                    SPaid.Text = "Total Paid : " & Math.Round(AccessDR.Item("SSolPay"), Users_Digits)
                    SBalance.Text = "Total Balance : " & Math.Round(AccessDR.Item("STotal") - AccessDR.Item("SSolPay"), Users_Digits)
                    AccessDR.Close()
                ElseIf DatabaseType = DBType.MySQL Then
                    MySQLCmd.CommandText = "Select Sum(SolNet) AS STotal, Sum(SolPay) AS SSolPay From Stock_F" & SWhere & TSFilter
                    MyDR = MySQLCmd.ExecuteReader
                    MyDR.Read()
                    STotal.Text = "Total Amount : " & Math.Round(MyDR.Item("STotal"), Users_Digits)
                    SPaid.Text = "Total Paid : " & Math.Round(MyDR.Item("SSolPay"), Users_Digits)
                    SBalance.Text = "Total Balance : " & Math.Round(MyDR.Item("STotal") - MyDR.Item("SSolPay"), Users_Digits)
                    MyDR.Close()
                End If
            Else
                TQty.Text = "Entry Notes Total : 0"
                STotal.Text = "Total Amount : 0"
                SPaid.Text = "Total Paid : 0"
                SBalance.Text = "Total Balance : 0"
            End If
        End If
        Exit Sub
P03_Err:
        Cursor = Cursors.Default : Close_Net()
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub

    ''' <summary>
    ''' Opens the entry editor on the current row, from the button or a double click; it does
    ''' nothing when the grid is empty.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick

        On Error Resume Next

        If DG.RowCount = 0 Then Exit Sub

        Dim Fm As New FrmSNE14
        DG.Focus()
        ' The editor opens in edit mode only when P04 is enabled, which S_Enabled ties to
        ' Users_CheckL(52).
        New_Edit(13) = P04.Enabled
        Is_Save(13) = False

        ' The editor receives the record's [Number] through T_NumRec, read from grid column 0.
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)

        If Users_Check(10) Then
            Fm.Show(Me)
        Else
            Fm.ShowDialog(Me)
        End If
        ' Reloads only if the editor set Is_Save(13); when the modeless Show path is taken this
        ' check runs at once, before any save.
        If Is_Save(13) Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Opens the editor for a new record: New_Edit(13) True with T_NumRec 0 asks it to start empty.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click

        On Error Resume Next

        Dim Fm As New FrmSNE14

        Is_Save(13) = False

        ' Is_Save(13) is reset beforehand so the refresh below happens only if this session saves.
        New_Edit(13) = True
        T_NumRec = 0

        If Users_Check(10) Then
            Fm.Show(Me)
        Else
            Fm.ShowDialog(Me)
        End If
        If Is_Save(13) Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Header and Footer are set before printing so the printout carries the current totals.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "* Entry Notes Table *"
        Footer = TQty.Text & "    " & STotal.Text & "    " & SPaid.Text & "    " & SBalance.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub

    ''' <summary>
    ''' Resets the date range from Stock_F and reloads.
    ''' </summary>
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Opens the column setup dialog for layout 110; when accepted the layout lists are rebuilt
    ''' before reloading so new columns show.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 110
        FrmFixedE.ShowDialog(Me)
        If PassGo Then
            Get_Fields()
            Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' The report reads Stock_F_G with the grid's own filter and order, so it covers the rows on
    ''' screen.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        Read_To_DataSet("SELECT * FROM Stock_F_G" & SWhere & TSFilter & " Order By [Date], [NumB]", "Stock_F_G", DS)
        ClassReportE.Print_Crystal(DS, 160, True)
        DS.Clear()
    End Sub

    ''' <summary>
    ''' Renumbers every entry record in date and NumB order, rewriting its sequence number, its
    ''' document number and the linked ACC_D record, then reloads the grid.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click

        On Error GoTo Renum_Err

        Dim S1 As String = ""
        Dim I As Integer
        Dim NumocB As Integer

        If MsgBox(LMessage(19), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
            Cursor = Cursors.WaitCursor
            Open_Net()
            I = 1
            Read_To_DataSet("SELECT * FROM [Stock_F] Where [NoInv] = 'إدخال' Order By [Date], [NumB]", "Stock_F", DS)
            For FK = 0 To DS.Tables("Stock_F").Rows.Count - 1
                ' Users_Check(4) builds a new number from the year, a fixed 3, the part and I;
                ' without it the record keeps its existing NumInv.
                If Users_Check(4) Then
                    If Not (Users_ACC_T_Year = 0) And Not (tUsers_ACC_T_InvDigit = "") Then
                        S1 = Users_ACC_T_Year & "3" & Users_ACC_T_Part & I.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf Users_ACC_T_Year = 0 And Not (tUsers_ACC_T_InvDigit = "") Then
                        S1 = "3" & Users_ACC_T_Part & I.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf Not (Users_ACC_T_Year = 0) And (tUsers_ACC_T_InvDigit = "") Then
                        S1 = Users_ACC_T_Year & "3" & Users_ACC_T_Part & I
                    Else
                        S1 = Users_ACC_T_Part & I
                    End If
                Else
                    S1 = DS.Tables("Stock_F").Rows(FK)("NumInv").ToString
                End If
                Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & DS.Tables("Stock_F").Rows(FK)("NumRec").ToString, "ACC_D", DS)
                ' When no ACC_D row is linked, a new one is created from the Stock_F fields;
                ' otherwise only its number and note are updated, along with SNumDoc in ACC_E.
                If DS.Tables("ACC_D").Rows.Count = 0 Then
                    Read_NumB_ACC_D(DS.Tables("Stock_F").Rows(FK)("NoInv").ToString, NumocB, TTi)
                    tNumInv = Add_Rec_Empty(12, "ACC_D")
                    ' The ACC_D Code is CodeInv plus 5, so CodeInv 3 gives Code 8; the boolean
                    ' fields go through Change_To_String to suit the database.
                    Data_UpDate("ACC_D", "[NumB] = " & NumocB & ", " & "[NumRec] = '" & Replace(S1, "'", "''") & "', " & "[Date] = '" & Format(CDate(DS.Tables("Stock_F").Rows(FK)("Date").ToString), S_Date) & "', " & "[NumInv] = " & Val(DS.Tables("Stock_F").Rows(FK)("Number").ToString) & ", " & "[Code] = " & Val(DS.Tables("Stock_F").Rows(FK)("CodeInv").ToString) + 5 & ", " & "[NoInv] = '" & Replace(DS.Tables("Stock_F").Rows(FK)("NoInv").ToString, "'", "''") & "', " & "[NoInvE] = '" & Replace(DS.Tables("Stock_F").Rows(FK)("NoInvE").ToString, "'", "''") & "', " & "[Money] = '" & Replace(DS.Tables("Stock_F").Rows(FK)("Money").ToString, "'", "''") & "', " & "[RMoney] = '" & Replace(DS.Tables("Stock_F").Rows(FK)("RMoney").ToString, "'", "''") & "', " & "[SolM] = " & DS.Tables("Stock_F").Rows(FK)("SolM").ToString & ", " & "[Note] = '" & Replace(DS.Tables("Stock_F").Rows(FK)("Note").ToString, "'", "''") & "', " & "[SSend] = '" & Replace(DS.Tables("Stock_F").Rows(FK)("SSend").ToString, "'", "''") & "', " & "[SSendE] = '" & Replace(DS.Tables("Stock_F").Rows(FK)("SSendE").ToString, "'", "''") & "', " & "[SP] = " & Change_To_String(CBool(DS.Tables("Stock_F").Rows(FK)("SP").ToString)) & ", " & "[Send] = " & Change_To_String(CBool(DS.Tables("Stock_F").Rows(FK)("Send").ToString)), " Where [Number] = " & tNumInv)
                Else
                    tNumInv = DS.Tables("Stock_F").Rows(FK)("NumRec").ToString
                    Data_UpDate("ACC_D", "[NumRec] = '" & Replace(S1, "'", "''") & "', " & "[Note] = '" & Replace(DS.Tables("Stock_F").Rows(FK)("Note").ToString, "'", "''") & "'", " Where [Number] = " & tNumInv)
                    Data_UpDate("ACC_E", "[SNumDoc] = '" & Replace(S1, "'", "''") & "'", " Where [NumDoc] = " & DS.Tables("Stock_F").Rows(FK)("Number").ToString)
                End If
                T_NumRec = DS.Tables("Stock_F").Rows(FK)("Number").ToString
                ' NumRec is written back so Stock_F points at the ACC_D row, new or existing, used
                ' for this record.
                Data_UpDate("Stock_F", "[NumB] = " & I & ", " & "[NumInv] = '" & Replace(S1, "'", "''") & "', " & "[NumRec] = " & tNumInv, " Where [Number] = " & T_NumRec)
                ' The ACC_D table is emptied before the next record's lookup so the count test
                ' sees only that lookup's rows.
                DS.Tables("ACC_D").Clear()
                Application.DoEvents()
                I = I + 1
            Next
            DS.Clear()
            ' Reloads the grid before the connection is closed, so the new numbers appear.
            Flex_Ref()
            Close_Net()
            Cursor = Cursors.Default
        End If
        Exit Sub
Renum_Err:
        DS.Clear() : Close_Net() : Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub

    ''' <summary>
    ''' Combo changes reload only after Load has finished setup.
    ''' </summary>
    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, Pay.SelectedIndexChanged
        If Not (Is_SP) Then Exit Sub
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Enter in any filter box or date picker applies the filters.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, NumInv.KeyDown, Customer.KeyDown, Note.KeyDown, FDate.KeyDown, TDate.KeyDown, SalesMan.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Any check box change reloads; Flex_Ref itself skips the reload during setup.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Enter on the grid opens the editor like a double click would.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown

        On Error Resume Next

        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Suppressing the key press keeps the grid from moving to the next row before the
            ' current row's number is read.
            e.SuppressKeyPress = True

            Dim Fm As New FrmSNE14
            New_Edit(13) = P04.Enabled
            Is_Save(13) = False

            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)

            If Users_Check(10) Then
                Fm.Show(Me)
            Else
                Fm.ShowDialog(Me)
            End If
            If Is_Save(13) Then Flex_Ref()
        End If
    End Sub
End Class
