Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Public Class FrmSAA13
    ''' <summary>
    ''' Xi holds GroupBox1's width before a resize, then the difference between new and old width,
    ''' so every control can be moved or widened by that same amount.
    ''' </summary>
    Private Xi As Integer
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Dim DS As New DataSet, DT As New DataTable, Is_SP As Boolean = False
    ''' <summary>
    ''' The four lists are parallel: item i of each describes the same grid column. Get_Fields fills
    ''' them, and Flex_Size_Caption reads Field_List, Caption2_List and Width_List.
    ''' </summary>
    Dim Width_List As New ListBox, Field_List As New ListBox
    Dim Caption1_List As New ListBox, Caption2_List As New ListBox
    ''' <summary>
    ''' SWhere is rebuilt by Reading_Record on each Flex_Ref and reused by the totals queries, P03's
    ''' totals and P10. TSFilter is the extra condition taken from the filter dialog and appended
    ''' after SWhere. STable is the column list placed after [Number] in the grid query.
    ''' </summary>
    Dim TSFilter As String, SWhere As String, STable As String
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            S1 = " Where [Date] >= '" & Format$(FDate.Value, R_Date) & "' And [Date] <= '" & Format$(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            S1 = " Where [Date] >= #" & Format$(FDate.Value, R_Date) & "# And [Date] <= #" & Format$(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            S1 = " Where [Date] >= '" & Format$(FDate.Value, R_Date) & "' And [Date] <= '" & Format$(TDate.Value, R_Date) & "'"
        End If
        ' The NumInv box is tested against both [NumInv] and [NumOrder], and the NoInv test fixes
        ' the document kind listed here. The result of SSP(7) is appended as it comes.
        S1 = S1 & " And [Code] Like '%" & Sql_Text(SCode.Text) & "%' And [Name] Like '%" & Sql_Text(SName.Text) & "%' And [Note] Like '%" & Sql_Text(Note.Text) & "%' And [CCode] Like '%" & Sql_Text(CCode.Text) & "%' And [Customer] Like '%" & _
            Sql_Text(Customer.Text) & "%' And [SalesMan] Like '%" & Sql_Text(SalesMan.Text) & "%' And ([NumInv] Like '%" & Sql_Text(NumInv.Text) & "%' Or [NumOrder] Like '%" & Sql_Text(NumInv.Text) & "%') And [NoInv] = 'إخراج'" & SSP(7)
        ' Each Pay choice matches either the box text itself or the English word beside it. Any
        ' other Pay text adds no condition.
        If Pay.Text = "صالحة" Then
            S1 = S1 & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "تالفة" Then
            S1 = S1 & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If
        ' SQL Server compares [Send] to the strings 'True'/'False', while the other engines use
        ' bare boolean literals. Users_CheckL(77) denied limits rows to False, and 78 denied
        ' limits them to True. If both are denied, both conditions are added and no row can match.
        If Not Users_CheckL(77) And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'False'"
        If Not Users_CheckL(77) And (Not DatabaseType = DBType.SqlServer) Then S1 = S1 & " And [Send] = False"

        If Not Users_CheckL(78) And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'True'"
        If Not Users_CheckL(78) And (Not DatabaseType = DBType.SqlServer) Then S1 = S1 & " And [Send] = True"

        ' The checkbox pairs 1/2 and 3/4 add opposite conditions. Checking both boxes of a pair
        ' therefore returns an empty list.
        If CheckBox1.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'True'"
        If CheckBox1.Checked And (Not DatabaseType = DBType.SqlServer) Then S1 = S1 & " And [Send] = True"
        If CheckBox2.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'False'"
        If CheckBox2.Checked And (Not DatabaseType = DBType.SqlServer) Then S1 = S1 & " And [Send] = False"
        If CheckBox3.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Audit] = 'True'"
        If CheckBox3.Checked And (Not DatabaseType = DBType.SqlServer) Then S1 = S1 & " And [Audit] = True"
        If CheckBox4.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Audit] = 'False'"
        If CheckBox4.Checked And (Not DatabaseType = DBType.SqlServer) Then S1 = S1 & " And [Audit] = False"
        If CheckBox5.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [SP] = 'True'"
        If CheckBox5.Checked And (Not DatabaseType = DBType.SqlServer) Then S1 = S1 & " And [SP] = True"
        ' CheckBox6 keeps only rows whose [SolNet] and [SolPay] differ.
        If CheckBox6.Checked Then S1 = S1 & " And [SolNet] <> [SolPay]"
        ' While Is_SP is False, the clause is narrowed to [Number] = 0.
        If Is_SP = False Then S1 = S1 & " And [Number] = 0"
        ' The clause is written in bracketed form for every engine and passed whole through
        ' Replace_MySql only for MySQL.
        If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Function Sql_Text(ByVal S As String) As String
        If S Is Nothing Then Return ""
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return Replace(S, "'", "''")
    End Function
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub Get_Fields()
        On Error Resume Next
        ' Index 0 is seeded with Number, width "0" and empty captions. This matches the SELECT,
        ' which always puts [Number] first. Read_Records then appends the remaining columns for
        ' code 6.
        Field_List.Items.Clear() : Width_List.Items.Clear()
        Caption1_List.Items.Clear() : Caption2_List.Items.Clear()
        Field_List.Items.Add("Number") : Width_List.Items.Add("0")
        Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 6)
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub Auto_Size()
        On Error Resume Next
        Call Get_Fields()
        Top = 20 : Left = 20
        Width = FrmMain.ToolStrip1.Width - 40 : Height = FrmMain.Height - 40
        CheckBox5.Visible = Users_CheckL(76)
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub FrmSAA13_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        Label8.Left = Label8.Left + Xi : FDate.Left = FDate.Left + Xi
        Label7.Left = Label7.Left + Xi : TDate.Left = TDate.Left + Xi
        Label6.Left = Label6.Left + Xi : Pay.Left = Pay.Left + Xi
        Label2.Left = Label2.Left + Xi : NumInv.Left = NumInv.Left + Xi
        Label4.Left = Label4.Left + Xi : SCode.Left = SCode.Left + Xi
        SName.Width = SName.Width + Xi : Label5.Left = Label5.Left + Xi
        CCode.Left = CCode.Left + Xi : Customer.Width = Customer.Width + Xi
        Label1.Left = Label1.Left + Xi : SalesMan.Width = SalesMan.Width + Xi
        Label3.Left = Label3.Left + Xi : Note.Width = Note.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' DG's height is computed absolutely, not by delta: form height minus the toolbar, the
        ' group box, the SubTotal strip and 62 pixels.
        DG.Height = Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The four summary labels each take a quarter of SubTotal. The Double result of / is
        ' rounded when assigned to the Integer width, so 801 / 4 = 200.25 becomes 200.
        TQty.Width = SubTotal.Width / 4 : STotal.Width = SubTotal.Width / 4
        SPaid.Width = SubTotal.Width / 4 : SBalance.Width = SubTotal.Width / 4
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub S_Enabled()
        On Error Resume Next
        P05.Enabled = Users_CheckL(73)
        If DG.RowCount > 0 Then
            P11.Enabled = Users_CheckL(0) : P03.Enabled = Users_CheckL(74) : P04.Enabled = Users_CheckL(72)
            P06.Enabled = Users_CheckL(75) : P09.Enabled = Users_CheckL(75) : P10.Enabled = Users_CheckL(75)
        Else
            P03.Enabled = False : P04.Enabled = False : P06.Enabled = False
            P08.Enabled = False : P09.Enabled = False : P10.Enabled = False : P11.Enabled = False
        End If
        P08.Enabled = Users_CheckL(0)
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub Flex_Ref()
        On Error Resume Next
        If Is_SP = False Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Call Reading_Record(SWhere)
        ' DG is detached from its source before DT.Clear, so the grid is not bound while the rows
        ' are dropped.
        DG.DataBindings.Clear() : DG.DataMember = "" : DG.ClearSelection() : DG.DataSource = Nothing
        DT.Clear()
        On Error GoTo Query_Err
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", GSQLConnection)
            ' GSearch(3) keeps the same filter and order but selects only [Number]. It is stored
            ' for other code and not read here.
            GSearch(3) = "SELECT [Number] FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]"
            GDR = GSQLCmd.ExecuteReader : DT.Load(GDR) : DG.DataSource = DT : GDR.Close() : S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", AccessConnection)
            GSearch(3) = "SELECT [Number] FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]"
            AccessDR = AccessCmd.ExecuteReader : DT.Load(AccessDR) : DG.DataSource = DT : AccessDR.Close() : S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("SELECT Number, " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By Date, NumB", MySQLConnection)
            GSearch(3) = "SELECT Number FROM Stock_F" & SWhere & TSFilter & " Order By Date, NumB"
            MyDR = MySQLCmd.ExecuteReader : DT.Load(MyDR) : DG.DataSource = DT : MyDR.Close() : S_Enabled()
        End If
        ' Error handling returns to Resume Next here, so a failure while sizing columns or reading
        ' totals leaves those labels as they were instead of showing a message.
        On Error Resume Next
        Call Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If DG.RowCount > 0 Then
            ' The count comes from DG's rows. The sums come from a separate aggregate query with
            ' the same SWhere and TSFilter, so both cover the same rows. Balance is STotal −
            ' SSolPay rounded to Users_Digits: 1500.456 − 1000.2 = 500.256, shown as 500.26 with 2
            ' digits.
            TQty.Text = "عدد المذكرات : " & DG.Rows.Count
            If DatabaseType = DBType.SqlServer Then
                ' The command created for the grid query is reused by changing its CommandText, so
                ' it keeps the same connection. The reader for the grid query was already closed.
                GSQLCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                GDR = GSQLCmd.ExecuteReader : GDR.Read()
                STotal.Text = "إجمالي المذكرات : " & Math.Round(GDR.Item("STotal"), Users_Digits)
                SPaid.Text = "إجمالي المسدد : " & Math.Round(GDR.Item("SSolPay"), Users_Digits)
                SBalance.Text = "إجمالي المتبقي : " & Math.Round(GDR.Item("STotal") - GDR.Item("SSolPay"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
                STotal.Text = "إجمالي المذكرات : " & Math.Round(AccessDR.Item("STotal"), Users_Digits)
                SPaid.Text = "إجمالي المسدد : " & Math.Round(AccessDR.Item("SSolPay"), Users_Digits)
                SBalance.Text = "إجمالي المتبقي : " & Math.Round(AccessDR.Item("STotal") - AccessDR.Item("SSolPay"), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SolNet) AS STotal, Sum(SolPay) AS SSolPay From Stock_F" & SWhere & TSFilter
                MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
                STotal.Text = "إجمالي المذكرات : " & Math.Round(MyDR.Item("STotal"), Users_Digits)
                SPaid.Text = "إجمالي المسدد : " & Math.Round(MyDR.Item("SSolPay"), Users_Digits)
                SBalance.Text = "إجمالي المتبقي : " & Math.Round(MyDR.Item("STotal") - MyDR.Item("SSolPay"), Users_Digits)
                MyDR.Close()
            End If
        Else
            ' With no rows, the labels are set to zero without running the aggregate query.
            TQty.Text = "عدد المذكرات : 0" : STotal.Text = "إجمالي المذكرات : 0"
            SPaid.Text = "إجمالي المسدد : 0" : SBalance.Text = "إجمالي المتبقي : 0"
        End If
        Me.Cursor = Cursors.Default
        Exit Sub
Query_Err:
        Me.Cursor = Cursors.Default : S_Enabled()
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub
    ' = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub DG_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Runs for every formatted cell and sets grid-wide styles, which gives rows alternating
        ' light blue and white backgrounds.
        DG.DefaultCellStyle.BackColor = Color.LightBlue
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub FrmSAA13_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub FrmSAA13_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Is_SP is False while the dates and the SalesMan list are filled, so change events raised
        ' there do not query. Auto_Size and the TSFilter reset happen before Is_SP turns True and
        ' the single initial Flex_Ref runs.
        Is_SP = False
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Read_Text(SalesMan, "Stock_F", "SalesMan")
        Call Auto_Size() : TSFilter = "" : Is_SP = True : Call Flex_Ref()
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub FrmSAA13_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub P01_Click(sender As Object, e As EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub P02_Click(sender As Object, e As EventArgs) Handles P02.Click
        T_NumRec = 6 : FrmFilterA.ShowDialog(Me)
        ' In a single-line If, both statements after Then depend on PassGo, so the filter is only
        ' replaced and reloaded when the dialog confirms.
        If PassGo = True Then TSFilter = SFilter : Call Flex_Ref()
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub P03_Click(sender As Object, e As EventArgs) Handles P03.Click
        On Error GoTo P03_Err
        ' T_NumRec briefly holds the MsgBox answer, where 6 is the Yes result. Without right 1, no
        ' confirmation is asked and deletion proceeds.
        If Users_Check(1) = True Then
            T_NumRec = MsgBox(LMessage(6), vbYesNo + vbCritical, STitle)
        Else
            T_NumRec = 6
        End If
        If T_NumRec = 6 Then
            Me.Cursor = Cursors.WaitCursor : Call Open_Net()
            ' Each selected row is handled separately. Column 0 is [Number], and its record's
            ' NumRec points at the linked ACC_D row.
            For Each DGR As DataGridViewRow In DG.SelectedRows
                T_NumRec = DG.Item(0, DGR.Index).Value
                Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & T_NumRec, "Stock_F", DS)
                tNumInv = DS.Tables("Stock_F").Rows(0).Item("NumRec").ToString()
                ' A record whose CPay is -1 is skipped with a message unless right 80 is granted.
                ' The other selected rows are still processed.
                If Val(DS.Tables("Stock_F").Rows(0).Item("CPay").ToString()) = -1 And (Not Users_CheckL(80)) Then
                    MsgBox("لا تستطيع حذف المذكرة لأنها مصدّرة", MsgBoxStyle.Exclamation, STitle) : DS.Clear()
                Else
                    ' The balance reversal runs before the Stock_F and ACC_D rows are deleted.
                    ' Stock_J rows are matched by [NumInv], and Stock_D rows by [UPrice] equal to
                    ' the ACC_D number. The deleted record is then removed from DT's view by the
                    ' row index.
                    Call RemoveItemsAndAccountsBalance(T_NumRec, tNumInv, 0, 0) : Call Data_Delete("ACC_D", " Where [Number] = " & tNumInv)
                    Call Data_Delete("Stock_F", " Where [Number] = " & T_NumRec) : Call Data_Delete("Stock_I", " Where [Number] = " & T_NumRec)
                    Call Data_Delete("Stock_J", " Where [NumInv] = " & T_NumRec)
                    Call Data_Delete("Stock_D", " Where [NumInv] = 0 And [CodeA] = '' And [UPrice] = " & tNumInv)
                    Call RemoveVouchersBalance(T_NumRec) : DS.Clear() : System.Windows.Forms.Application.DoEvents() : DT.DefaultView.Delete(DGR.Index)
                End If
            Next
            ' The totals are recomputed with the commands left by the last Flex_Ref and the same
            ' SWhere/TSFilter. This block repeats Flex_Ref's totals code, so changes to one should
            ' go to both.
            Me.Cursor = Cursors.Default : S_Enabled() : Call Close_Net()
            If DG.RowCount > 0 Then
                TQty.Text = "عدد المذكرات : " & DG.Rows.Count
                If DatabaseType = DBType.SqlServer Then
                    GSQLCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                    GDR = GSQLCmd.ExecuteReader : GDR.Read()
                    STotal.Text = "إجمالي المذكرات : " & Math.Round(GDR.Item("STotal"), Users_Digits)
                    SPaid.Text = "إجمالي المسدد : " & Math.Round(GDR.Item("SSolPay"), Users_Digits)
                    SBalance.Text = "إجمالي المتبقي : " & Math.Round(GDR.Item("STotal") - GDR.Item("SSolPay"), Users_Digits)
                    GDR.Close()
                ElseIf DatabaseType = DBType.Access Then
                    AccessCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                    AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
                    STotal.Text = "إجمالي المذكرات : " & Math.Round(AccessDR.Item("STotal"), Users_Digits)
                    SPaid.Text = "إجمالي المسدد : " & Math.Round(AccessDR.Item("SSolPay"), Users_Digits)
                    SBalance.Text = "إجمالي المتبقي : " & Math.Round(AccessDR.Item("STotal") - AccessDR.Item("SSolPay"), Users_Digits)
                    AccessDR.Close()
                ElseIf DatabaseType = DBType.MySQL Then
                    MySQLCmd.CommandText = "Select Sum(SolNet) AS STotal, Sum(SolPay) AS SSolPay From Stock_F" & SWhere & TSFilter
                    MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
                    STotal.Text = "إجمالي المذكرات : " & Math.Round(MyDR.Item("STotal"), Users_Digits)
                    SPaid.Text = "إجمالي المسدد : " & Math.Round(MyDR.Item("SSolPay"), Users_Digits)
                    SBalance.Text = "إجمالي المتبقي : " & Math.Round(MyDR.Item("STotal") - MyDR.Item("SSolPay"), Users_Digits)
                    MyDR.Close()
                End If
            Else
                TQty.Text = "عدد المذكرات : 0" : STotal.Text = "إجمالي المذكرات : 0"
                SPaid.Text = "إجمالي المسدد : 0" : SBalance.Text = "إجمالي المتبقي : 0"
            End If
        End If
        Exit Sub
P03_Err:
        Me.Cursor = Cursors.Default : Call Close_Net()
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub P04_Click(sender As Object, e As EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim InvForm As New FrmSNA13
        DG.Focus() : New_Edit(11) = P04.Enabled : Is_Save(11) = False
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value())
        If Users_Check(10) = True Then
            InvForm.Show(Me)
        Else
            InvForm.ShowDialog(Me)
        End If
        If Is_Save(11) = True Then Call Flex_Ref()
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub P05_Click(sender As Object, e As EventArgs) Handles P05.Click
        On Error Resume Next
        Dim InvForm As New FrmSNA13
        ' T_NumRec = 0 with New_Edit(11) True opens the same editor for a new record.
        Is_Save(11) = False : New_Edit(11) = True : T_NumRec = 0
        If Users_Check(10) = True Then
            InvForm.Show(Me)
        Else
            InvForm.ShowDialog(Me)
        End If
        If Is_Save(11) = True Then Call Flex_Ref()
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub P06_Click(sender As Object, e As EventArgs) Handles P06.Click
        Header = "* قائمة مذكرات إخراج وتسليم المواد *"
        ' Footer joins the four summary labels so the printout carries the counts and totals shown
        ' on screen.
        Footer = TQty.Text + "    " + STotal.Text + "    " + SPaid.Text + "    " + SBalance.Text
        Call Print_DataGridView(DG)
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub P07_Click(sender As Object, e As EventArgs) Handles P07.Click
        ' Resets the date range through Get_Dates, then reloads.
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Flex_Ref()
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub P08_Click(sender As Object, e As EventArgs) Handles P08.Click
        T_NumRec = 6 : FrmFixedA.ShowDialog(Me)
        If PassGo = True Then
            ' Column settings may have changed, so the field lists are reloaded before the query
            ' is run again.
            Call Get_Fields() : Call Flex_Ref()
        End If
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub P09_Click(sender As Object, e As EventArgs) Handles P09.Click
        ExpExcelA.DG = DG : ExpExcelA.ShowDialog(Me)
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub P10_Click(sender As Object, e As EventArgs) Handles P10.Click
        ' P10 applies the same filter and order as the grid to Stock_F_G and passes the result to
        ' report 58.
        Call Read_To_DataSet("SELECT * FROM Stock_F_G" & SWhere & TSFilter & " Order By [Date], [NumB]", "Stock_F_G", DS)
        Call Print_Crystal(DS, 58, True) : DS.Clear()
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub P11_Click(sender As Object, e As EventArgs) Handles P11.Click
        ' Renumbers every Stock_F row of this document kind, ignoring the grid's filters. Rows are
        ' taken in [Date], [NumB] order and get NumB = 1, 2, 3…
        On Error GoTo Renum_Err
        Dim NumDoc As String = "", N As Integer, T As Integer, Y As Integer
        If MsgBox(LMessage(19), vbYesNo + vbQuestion, STitle) = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor() : Call Open_Net() : N = 1
            Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [NoInv] = 'إخراج' Order By [Date], [NumB]", "Stock_F", DS)
            For C = 0 To DS.Tables("Stock_F").Rows.Count - 1
                ' With Users_Check(4), the document number is built from the record number. For
                ' year 5, part "A", digit pattern "0000" and T = 37, the first branch gives
                ' "51A0037". An empty pattern leaves T unpadded. Without Users_Check(4), the
                ' existing NumInv is kept.
                If Users_Check(4) = True Then
                    T = DS.Tables("Stock_F").Rows(C).Item("Number").ToString()
                    If Not Users_ACC_T_Year = 0 And Not tUsers_ACC_T_InvDigit = "" Then
                        NumDoc = Users_ACC_T_Year & "1" & Users_ACC_T_Part & T.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf Users_ACC_T_Year = 0 And Not tUsers_ACC_T_InvDigit = "" Then
                        NumDoc = "1" & Users_ACC_T_Part & T.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf Not Users_ACC_T_Year = 0 And tUsers_ACC_T_InvDigit = "" Then
                        NumDoc = Users_ACC_T_Year & "1" & Users_ACC_T_Part & T
                    Else
                        NumDoc = Users_ACC_T_Part & T
                    End If
                Else
                    NumDoc = DS.Tables("Stock_F").Rows(C).Item("NumInv").ToString()
                End If
                Call Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & DS.Tables("Stock_F").Rows(C).Item("NumRec").ToString(), "ACC_D", DS)
                ' With no linked ACC_D row, a new one is created: Y comes from Read_NumB_ACC_D,
                ' Add_Rec_Empty returns its number, and the invoice fields are copied in, with
                ' [Code] set to CodeInv + 5. Otherwise only the existing row's NumRec and Note,
                ' plus ACC_E's SNumDoc, are updated.
                If DS.Tables("ACC_D").Rows.Count = 0 Then
                    Call Read_NumB_ACC_D(DS.Tables("Stock_F").Rows(C).Item("NoInv").ToString(), Y, TTi)
                    tNumInv = Add_Rec_Empty(12, "ACC_D")
                    Call Data_UpDate("ACC_D", "[NumB] = " & Y & ", [NumRec] = '" & Sql_Text(NumDoc) & "', [Date] = '" & Format(CDate(DS.Tables("Stock_F").Rows(C).Item("Date").ToString()), S_Date) & "', " & _
                    "[NumInv] = " & Val(DS.Tables("Stock_F").Rows(C).Item("Number").ToString()) & ", [Code] = " & Val(DS.Tables("Stock_F").Rows(C).Item("CodeInv").ToString()) + 5 & ", [NoInv] = '" & _
                    Sql_Text(DS.Tables("Stock_F").Rows(C).Item("NoInv").ToString()) & "', [NoInvE] = '" & Sql_Text(DS.Tables("Stock_F").Rows(C).Item("NoInvE").ToString()) & "', [Money] = '" & _
                    Sql_Text(DS.Tables("Stock_F").Rows(C).Item("Money").ToString()) & "', [RMoney] = '" & Sql_Text(DS.Tables("Stock_F").Rows(C).Item("RMoney").ToString()) & "', [SolM] = " & _
                    DS.Tables("Stock_F").Rows(C).Item("SolM").ToString() & ", [Note] = '" & Sql_Text(DS.Tables("Stock_F").Rows(C).Item("Note").ToString()) & "', [SSend] = '" & _
                    Sql_Text(DS.Tables("Stock_F").Rows(C).Item("SSend").ToString()) & "', [SSendE] = '" & Sql_Text(DS.Tables("Stock_F").Rows(C).Item("SSendE").ToString()) & "', [SP] = " & _
                    Change_To_String(DS.Tables("Stock_F").Rows(C).Item("SP").ToString()) & ", [Send] = " & Change_To_String(DS.Tables("Stock_F").Rows(C).Item("Send").ToString()), _
                    " Where [Number] = " & tNumInv)
                Else : tNumInv = DS.Tables("Stock_F").Rows(C).Item("NumRec").ToString()
                    Call Data_UpDate("ACC_D", "[NumRec] = '" & Sql_Text(NumDoc) & "', [Note] = '" & Sql_Text(DS.Tables("Stock_F").Rows(C).Item("Note").ToString()) & "'", _
                    " Where [Number] = " & tNumInv)
                    Call Data_UpDate("ACC_E", "[SNumDoc] = '" & Sql_Text(NumDoc) & "'", " Where [NumDoc] = " & DS.Tables("Stock_F").Rows(C).Item("Number").ToString())
                End If
                T_NumRec = DS.Tables("Stock_F").Rows(C).Item("Number").ToString()
                ' Writes back the new sequence, the document number and the ACC_D number, so the
                ' link holds in both directions.
                Call Data_UpDate("Stock_F", "[NumB] = " & N & ", [NumInv] = '" & Sql_Text(NumDoc) & "', [NumRec] = " & tNumInv, " Where [Number] = " & T_NumRec)
                ' The ACC_D table is cleared each pass so the next lookup starts from an empty
                ' table.
                DS.Tables("ACC_D").Clear() : System.Windows.Forms.Application.DoEvents() : N = N + 1
            Next
            DS.Clear() : Call Flex_Ref() : Call Close_Net() : Me.Cursor = Cursors.Default
        End If
        Exit Sub
Renum_Err:
        DS.Clear() : Call Close_Net() : Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub SalesMan_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SalesMan.SelectedIndexChanged, Pay.SelectedIndexChanged
        ' The SalesMan and Pay selections only refresh once Load has set Is_SP True.
        If Is_SP = False Then
        Else
            Call Flex_Ref()
        End If
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub SName_KeyDown(sender As Object, e As KeyEventArgs) Handles SName.KeyDown, SCode.KeyDown, NumInv.KeyDown, Customer.KeyDown, CCode.KeyDown, Note.KeyDown, SalesMan.KeyDown, FDate.KeyDown, TDate.KeyDown, Pay.KeyDown
        ' Enter in any filter box or date picker reruns the query with the current values.
        If e.KeyCode = Keys.Enter Then Call Flex_Ref()
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged, CheckBox1.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged
        ' Every filter checkbox refreshes immediately. Flex_Ref's own Is_SP check keeps this quiet
        ' during Load.
        Call Flex_Ref()
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
    Private Sub DG_KeyDown(sender As Object, e As KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        ' Enter on a non-empty grid opens the current record like P04. SuppressKeyPress stops the
        ' grid from also handling the Enter key.
        If e.KeyCode = Keys.Enter And Not DG.RowCount = 0 Then
            e.SuppressKeyPress = True
            Dim InvForm As New FrmSNA13 : DG.Focus()
            New_Edit(11) = P04.Enabled : Is_Save(11) = False
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value())
            If Users_Check(10) = True Then
                InvForm.Show(Me)
            Else
                InvForm.ShowDialog(Me)
            End If
            If Is_Save(11) = True Then Call Flex_Ref()
        End If
    End Sub
    '= = = = = = = = = = = = = = = = = = = = = = = = = = = = =
End Class
