' Shows per-group totals of stock movements from the Stock_F_G view over a date range, on SQL
' Server, Access or MySQL. Load fills the filter controls and loads the column layout through
' Get_Fields, then Flex_Ref builds the WHERE text through Reading_Record and runs a grouped SELECT
' into DT, which is bound to DG. Flex_Ref then wraps the same grouped SELECT in a second query
' that sums five money columns for the footer labels. Is_SP stays False while Load fills the
' controls, so the change handlers skip their refresh until the one Flex_Ref call at the end of
' Load.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Public Class FrmBAA48
    Dim Xi As Integer
    Dim DT As DataTable = New DataTable
    Dim Ok As Boolean = False
    ''' <summary>
    ''' Gate for the change handlers; Reading_Record also adds an empty-Stock condition while it is
    ''' False.
    ''' </summary>
    Dim Is_SP As Boolean = False

    Dim Width_List As ListBox = New ListBox
    Dim Field_List As ListBox = New ListBox
    Dim Caption1_List As ListBox = New ListBox
    Dim Caption2_List As ListBox = New ListBox

    ''' <summary>
    ''' HAVING clause from the filter dialog, appended after GROUP BY so it applies to grouped rows
    ''' and also reaches the totals query.
    ''' </summary>
    Dim TSFilter As String
    Dim SWhere As String
    Dim STable As String
    Dim S1 As String
    Dim S2 As String
#Region "Sub"
    ''' <summary>
    ''' Escapes a value for a quoted SQL literal by doubling single quotes, so O'Neil becomes
    ''' O''Neil. For MySQL, backslashes are doubled first because MySQL reads them as escapes inside
    ''' strings, so a\b becomes a\\b. Nothing becomes an empty string.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        If DatabaseType = DBType.MySQL Then Value = Value.Replace("\", "\\")
        Return Value.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Builds the WHERE text into SS from every filter control, overwriting whatever SS held. Text
    ''' boxes use LIKE '%value%', so an empty box gives '%%', which matches any non-null value.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next

        Dim I As Integer, j As Integer

        ' Access needs #-delimited date literals; the other two engines take quoted strings in the
        ' R_Date format.
        If DatabaseType = DBType.SqlServer Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If

        ' Every unchecked entry in List1 or List2 excludes that document type. For example, when
        ' Users_CheckL(61) is False, List2 holds the two sales entries unchecked, which adds two
        ' [NoInv] <> clauses.
        For I = 0 To List1.Items.Count - 1
            If List1.GetItemChecked(I) = False Then SS = SS & " And [NoInv] <> '" & List1.Items(I) & "'"
        Next
        For j = 0 To List2.Items.Count - 1
            If List2.GetItemChecked(j) = False Then SS = SS & " And [NoInv] <> '" & List2.Items(j) & "'"
        Next

        SS = SS & " And ([Code] Like '%" & SqlText(SCode.Text) & "%' OR [Name] Like '%" & SqlText(SCode.Text) & "%') And (CCode Like '%" & SqlText(CCode.Text) & "%' OR Customer Like '%" & SqlText(CCode.Text) & "%') And SalesMan Like '%" & SqlText(SalesMan.Text) & "%' And ([NumInv] Like '%" & SqlText(NumInv.Text) & "%' Or [NumOrder] Like '%" & SqlText(NumInv.Text) & "%') And G_Name Like '%" & SqlText(BName.Text) & "%' And CodeInv <> 4 And NoInv <> 'نموذج صنع' And [NoInv] <> 'تصحيح'"
        SS = SS & " And [SGroup] <> '*'"

        ' Three cases give an open-ended or closed G_Code range, and with both boxes blank no
        ' clause is added. The comparison is on text, so the order is by string.
        If Not Trim(F_Code.Text) = "" And Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= '" & SqlText(F_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) = "" And Not Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code <= '" & SqlText(T_Code.Text) & "'"
        ElseIf Not Trim(F_Code.Text) = "" And Not Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= '" & SqlText(F_Code.Text) & "' And G_Code <= '" & SqlText(T_Code.Text) & "'"
        End If

        ' Each choice matches either the Arabic value or its English counterpart ("Valid" or
        ' "InValid"); any other Pay text adds no condition.
        If Pay.Text = "صالحة" Then
            SS = SS & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "تالفة" Then
            SS = SS & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If

        ' SQL Server compares SP with the string 'False'; Access and MySQL compare it with a
        ' boolean literal.
        If Users_Check(34) = False And DatabaseType = DBType.SqlServer Then
            SS = SS & " And [SP] = 'False'"
        ElseIf Users_Check(34) = False And Not DatabaseType = DBType.SqlServer Then
            SS = SS & " And [SP] = False"
        End If

        If Not SGroup.Text = "" Then SS = SS & " And [SGroup] = '" & SqlText(SGroup.Text) & "'"
        If Not SColor.Text = "" Then SS = SS & " And [Color] = '" & SqlText(SColor.Text) & "'"
        If Not Mensure.Text = "" Then SS = SS & " And [Mensure] = '" & SqlText(Mensure.Text) & "'"
        If Not SStock.Text = "" Then SS = SS & " And [Stock] = '" & SqlText(SStock.Text) & "'"

        If Is_SP = False Then SS = SS & " And [Stock] = ''"
        ' The WHERE text is written with bracketed names, so for MySQL it goes through
        ' Replace_MySql before use.
        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)
    End Sub
    ''' <summary>
    ''' Reloads the column layout for record 33, the same number passed as T_NumRec to the filter
    ''' and layout dialogs. Then it zeroes the width of columns the user may not see, and of Stock
    ''' and Pay when their check boxes are off, which matches the grouping that Flex_Ref drops.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next

        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        ' STable is passed along with the four lists; Flex_Ref later uses STable as the SELECT
        ' column list.
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 33)

        Dim I As Integer
        For I = 0 To Field_List.Items.Count - 1
            If Users_CheckL(17) = False And Field_List.Items(I) = "SumIn1" Then Width_List.Items(I) = 0
            If Users_CheckL(17) = False And Field_List.Items(I) = "SumIn2" Then Width_List.Items(I) = 0
            If Users_CheckL(17) = False And Field_List.Items(I) = "SumIn3" Then Width_List.Items(I) = 0
            If Users_CheckL(18) = False And Field_List.Items(I) = "SumOut" Then Width_List.Items(I) = 0
            If Users_CheckL(0) = False And Field_List.Items(I) = "SG_SolRet" Then Width_List.Items(I) = 0
            If Label8.Checked = False And Field_List.Items(I) = "Stock" Then Width_List.Items(I) = 0
            If Label5.Checked = False And Field_List.Items(I) = "Pay" Then Width_List.Items(I) = 0
        Next
    End Sub
    ''' <summary>
    ''' Places the form at 20,20 and sizes it to the main window less 40. That size change raises
    ''' SizeChanged, which lays out the controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next

        Get_Fields()

        Me.Top = 20 : Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40 : Me.Height = FrmMain.Height - 40

    End Sub
    Private Sub FrmBAA48_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        On Error Resume Next

        ' Xi becomes the change in GroupBox1 width. For example, if the form grows from 1000 to
        ' 1200, GroupBox1 goes from 960 to 1160 and Xi = 200. Right-side controls then move by Xi
        ' and stretching controls widen by Xi.
        Xi = GroupBox1.Width : GroupBox1.Width = Me.Width - 40 : Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi

        Label3.Left = Label3.Left + Xi : FDate.Left = FDate.Left + Xi
        Label4.Left = Label4.Left + Xi : TDate.Left = TDate.Left + Xi

        Label2.Left = Label2.Left + Xi : SalesMan.Left = SalesMan.Left + Xi
        Label6.Left = Label6.Left + Xi : NumInv.Left = NumInv.Left + Xi

        Label1.Left = Label1.Left + Xi : SCode.Width = SCode.Width + Xi

        Label11.Left = Label11.Left + Xi : CCode.Width = CCode.Width + Xi

        Label9.Left = Label9.Left + Xi
        ' These combo boxes take F_Code's width and sit a fixed 122 pixels plus a small gap to the
        ' left of their labels, rather than moving by Xi.
        SGroup.Width = F_Code.Width : SGroup.Left = Label9.Left - 122 - 3

        Label8.Left = Label8.Left + Xi
        SStock.Width = F_Code.Width : SStock.Left = Label8.Left - 122 - 6

        Pay.Width = F_Code.Width : Label5.Left = Pay.Left + 122 + 6

        BName.Width = F_Code.Width
        Label12.Left = BName.Left + 122 + 3

        SubTotal.Width = SubTotal.Width + Xi

        ' The grid takes the height left after the toolbar, the filter box and the totals strip,
        ' less a 62-pixel margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The five total labels share SubTotal equally, so a 1000-pixel strip gives each label
        ' 200.
        SumIn1.Width = SubTotal.Width / 5
        SumIn2.Width = SubTotal.Width / 5
        SumIn3.Width = SubTotal.Width / 5
        SumOut.Width = SubTotal.Width / 5
        SG_SolRet.Width = SubTotal.Width / 5
    End Sub
    ''' <summary>
    ''' Enables the print, export and detail buttons only when the grid has rows and the matching
    ''' Users_CheckL flag allows it. The totals labels are shown per flag, to match the column
    ''' hiding in Get_Fields.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next

        If DG.RowCount > 0 Then
            P06.Enabled = Users_CheckL(162)
            P09.Enabled = Users_CheckL(162)
            P10.Enabled = Users_CheckL(162)
            P11.Enabled = Users_CheckL(161)
        Else
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
            P11.Enabled = False
        End If

        ' Set after the branch, so P08 follows Users_CheckL(0) whether or not the grid has rows.
        P08.Enabled = Users_CheckL(0)

        SumIn1.Visible = Users_CheckL(17)
        SumIn2.Visible = Users_CheckL(17)
        SumIn3.Visible = Users_CheckL(17)
        SumOut.Visible = Users_CheckL(18)
        SG_SolRet.Visible = Users_CheckL(0)

    End Sub
    ''' <summary>
    ''' Full refresh: builds the WHERE text, rewrites the column list for the current grouping,
    ''' loads the grouped rows into DT and DG, and then fills the footer totals from a second query
    ''' over the same SELECT.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor

        Reading_Record(SWhere)

        ' DG is detached from DT before DT is cleared and reloaded, and it is rebound once the new
        ' rows are in.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing

        DT.Clear()

        ' When Stock is not a grouping column it must appear under an aggregate. The replacement
        ' ends in "Stock , " with a space, so it no longer contains "Stock, " and a later refresh
        ' does not wrap it again.
        If Label8.Checked = False Then
            STable = Replace(STable, "Stock, ", "Max(Stock) AS Stock , ")
            STable = Replace(STable, "[Stock], ", "Max([Stock]) AS [Stock] , ")
        End If

        If Label5.Checked = False Then
            STable = Replace(STable, "Pay, ", "Max(Pay) AS Pay , ")
            STable = Replace(STable, "[Pay], ", "Max([Pay]) AS [Pay] , ")
        End If

        ' The GROUP BY starts with all three columns; the steps below remove Stock and Pay when
        ' their boxes are unchecked. For example, with both unchecked, "[Stock], [SGroup], [Pay]"
        ' becomes "[SGroup], [Pay]" and then "[SGroup]", and the ORDER BY becomes " Order By
        ' [SGroup]".
        S1 = "SELECT " & STable & " FROM Stock_F_G" & SWhere & " Group By [Stock], [SGroup], [Pay]" & TSFilter
        ' ORDER BY is kept apart from S1 so the totals query can embed S1 as a derived table,
        ' where SQL Server does not accept ORDER BY without TOP.
        S2 = " Order By [SGroup], [Stock]"

        If Label8.Checked = False Then
            S1 = Replace(S1, "Stock, ", "")
            S1 = Replace(S1, "[Stock], ", "")

            S2 = Replace(S2, ", Stock", "")
            S2 = Replace(S2, ", [Stock]", "")
        End If

        If Label5.Checked = False Then
            S1 = Replace(S1, "Pay, ", "")
            S1 = Replace(S1, "[Pay], ", "")
            S1 = Replace(S1, "[SGroup], [Pay]", "[SGroup]")
        End If

        ' With On Error Resume Next active, clearing Err here means the message below reports only
        ' a failure in loading the query.
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlClient.SqlCommand(S1 & S2, GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand(S1 & S2, AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            S1 = Replace_MySql(S1) : S2 = Replace_MySql(S2)
            MySQLCmd = New MySqlCommand(S1 & S2, MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)

        ' The totals are reset to zero first, so they stay at zero when the grid is empty.
        SumIn1.Text = "قيمة المشتريات : " & 0
        SumIn2.Text = "كلفة المبيعات : " & 0
        SumOut.Text = "قيمة المبيعات : " & 0
        SumIn3.Text = "قيمة المتبقي : " & 0
        SG_SolRet.Text = "قيمة الربح : " & 0
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then

                ' Reuses the command created above, so it still carries the same connection. SQL
                ' Server and MySQL need an alias on the derived table, but the Access form has
                ' none.
                GSQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (" & S1 & ") AS STable"

                GDR = GSQLCmd.ExecuteReader
                GDR.Read()

                SumIn1.Text = "قيمة المشتريات : " & Math.Round(GDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "كلفة المبيعات : " & Math.Round(GDR("SSumIn2"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(GDR("SSumOut"), Users_Digits)
                SumIn3.Text = "قيمة المتبقي : " & Math.Round(GDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "قيمة الربح : " & Math.Round(GDR("SSG_SolRet"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (" & S1 & ")"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()

                SumIn1.Text = "قيمة المشتريات : " & Math.Round(AccessDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "كلفة المبيعات : " & Math.Round(AccessDR("SSumIn2"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(AccessDR("SSumOut"), Users_Digits)
                SumIn3.Text = "قيمة المتبقي : " & Math.Round(AccessDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "قيمة الربح : " & Math.Round(AccessDR("SSG_SolRet"), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (" & S1 & ") AS STable"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()

                SumIn1.Text = "قيمة المشتريات : " & Math.Round(MyDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "كلفة المبيعات : " & Math.Round(MyDR("SSumIn2"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(MyDR("SSumOut"), Users_Digits)
                SumIn3.Text = "قيمة المتبقي : " & Math.Round(MyDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "قيمة الربح : " & Math.Round(MyDR("SSG_SolRet"), Users_Digits)
                MyDR.Close()
            End If
        End If

        Me.Cursor = Cursors.Default
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' List1 gets only the document types the user's flags allow, all checked. List2 gets every
    ''' type, checked only when allowed, so Reading_Record excludes the disallowed types through
    ''' List2's unchecked entries.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear()
        List2.Items.Clear()

        If Users_CheckL(61) = True Then
            List1.Items.Add("مبيعات", True)
            List1.Items.Add("مر.مبيعات", True)
            List2.Items.Add("مبيعات", True)
            List2.Items.Add("مر.مبيعات", True)
        Else
            List2.Items.Add("مبيعات", False)
            List2.Items.Add("مر.مبيعات", False)
        End If

        If Users_CheckL(71) = True Then
            List1.Items.Add("إخراج", True)
            List2.Items.Add("إخراج", True)
        Else
            List2.Items.Add("إخراج", False)
        End If

        If Users_EmpChk(31) = True Then
            List1.Items.Add("مر.إخراج", True)
            List2.Items.Add("مر.إخراج", True)
        Else
            List2.Items.Add("مر.إخراج", False)
        End If

        If Users_CheckL(51) = True Then
            List1.Items.Add("إدخال", True)
            List2.Items.Add("إدخال", True)
        Else
            List2.Items.Add("إدخال", False)
        End If

        If Users_CheckL(101) = True Then
            List1.Items.Add("نقاط البيع", True)
            List2.Items.Add("نقاط البيع", True)
        Else
            List2.Items.Add("نقاط البيع", False)
        End If

        If Users_CheckL(81) = True Then
            List1.Items.Add("تجميع", True)
            List1.Items.Add("تفكيك", True)
            List2.Items.Add("تجميع", True)
            List2.Items.Add("تفكيك", True)
        Else
            List2.Items.Add("تجميع", False)
            List2.Items.Add("تفكيك", False)
        End If

        If Users_CheckL(91) = True Then
            List1.Items.Add("مناقلة", True)
            List2.Items.Add("مناقلة", True)
        Else
            List2.Items.Add("مناقلة", False)
        End If

        If Users_CheckL(121) = True Then
            List1.Items.Add("تحميل", True)
            List1.Items.Add("تفريغ", True)
            List2.Items.Add("تحميل", True)
            List2.Items.Add("تفريغ", True)
        Else
            List2.Items.Add("تحميل", False)
            List2.Items.Add("تفريغ", False)
        End If

        ' Setting SelectedIndex raises List1_SelectedValueChanged, which Is_SP holds back while
        ' Load is running.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub
#End Region
#Region "Form"
    Private Sub FrmBAA48_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Is_SP stays False while the date range, lists and combo boxes are filled, so their change
    ''' events do not each run a query. It is set True just before the single initial refresh.
    ''' </summary>
    Private Sub FrmBAA48_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False

        Get_Dates(FDate.Value, TDate.Value, "Stock_F")

        Add_List1()

        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Read_Text(SColor, "Stock_B", "Color")
        Read_Text(Mensure, "Stock_B", "Mensure")
        Read_SGroup(SGroup)
        Read_Stock(SStock)

        TSFilter = ""

        Auto_Size()

        Is_SP = True

        Flex_Ref()

    End Sub
    Private Sub FrmBAA48_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 33
        FrmFilterA.ShowDialog(Me)
        If PassGo = True Then
            ' Drops the first five characters of SFilter and puts " HAVING " in front. For
            ' example, a filter text starting with " And " (five characters) keeps only what
            ' follows.
            If Not SFilter = "" Then SFilter = " HAVING " & Microsoft.VisualBasic.Mid(SFilter, 6, Len(SFilter))
            TSFilter = SFilter

            Flex_Ref()
        End If
    End Sub
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are set before Print_DataGridView is called; the footer repeats the
        ' five totals shown under the grid.
        Header = "حركة إجمالي المجموعات - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        Footer = SumIn1.Text & "    " & SumIn2.Text & "    " & SumOut.Text & "    " & SumIn3.Text & "    " & SG_SolRet.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")

        Flex_Ref()
    End Sub
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 33
        ' After the layout dialog returns with PassGo set, the column lists are reloaded before
        ' the refresh so the grid uses the new layout.
        FrmFixedA.ShowDialog(Me)
        If PassGo = True Then
            Get_Fields()
            Flex_Ref()
        End If
    End Sub
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            Dim FM As New FrmBAA45
            DG.Focus()
            ' Column 1 of the current row goes into tGroup before FrmBAA45 opens; the form opens
            ' modeless when Users_Check(10) is True and modal otherwise.
            tGroup = DG.Item(1, DG.CurrentRow.Index).Value
            If Users_Check(10) = True Then
                FM.Show(Me)
            Else
                FM.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles both the Stock and Pay check boxes. Get_Fields runs first so column widths match the
    ''' grouping that Flex_Ref is about to build.
    ''' </summary>
    Private Sub Label8_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label8.CheckedChanged, Label5.CheckedChanged
        If Not Is_SP = True Then Exit Sub
        Get_Fields()
        Flex_Ref()
    End Sub
    Private Sub List1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        If Not Is_SP = True Then Exit Sub
        Flex_Ref()
    End Sub
    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, SColor.SelectedIndexChanged, Mensure.SelectedIndexChanged, SGroup.SelectedIndexChanged, SStock.SelectedIndexChanged, Pay.SelectedIndexChanged
        If Not Is_SP = True Then Exit Sub
        Flex_Ref()
    End Sub
    Private Sub SName_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FDate.KeyDown, TDate.KeyDown, NumInv.KeyDown, BName.KeyDown, SalesMan.KeyDown, SColor.KeyDown, Mensure.KeyDown, SGroup.KeyDown, SStock.KeyDown, Pay.KeyDown
        If e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        ' F4 opens the FrmALA2 lookup with tName prefilled from the box. On OK or Yes, column 2 of
        ' the chosen row goes back into SCode.
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) = True Then
            Dim FM As New FrmALA2

            tName = SCode.Text
            tCode = ""

            Select Case FM.ShowDialog(Me)
                Case System.Windows.Forms.DialogResult.OK, System.Windows.Forms.DialogResult.Yes
                    SCode.Text = FM.DG.Item(2, FM.DG.CurrentRow.Index).Value
            End Select
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        ' F4 opens the FrmALA6 lookup limited by tGroup to the current SGroup. On OK or Yes,
        ' column 1 of the chosen row becomes the lower G_Code bound.
        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim FM As New FrmALA6

            tCode = F_Code.Text
            tName = ""
            tGroup = SGroup.Text

            Select Case FM.ShowDialog(Me)
                Case System.Windows.Forms.DialogResult.OK, System.Windows.Forms.DialogResult.Yes
                    F_Code.Text = FM.DG.Item(1, FM.DG.CurrentRow.Index).Value
            End Select
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        ' Same lookup as F_Code, but the chosen code becomes the upper G_Code bound.
        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim FM As New FrmALA6

            tCode = T_Code.Text
            tName = ""
            tGroup = SGroup.Text

            Select Case FM.ShowDialog(Me)
                Case System.Windows.Forms.DialogResult.OK, System.Windows.Forms.DialogResult.Yes
                    T_Code.Text = FM.DG.Item(1, FM.DG.CurrentRow.Index).Value
            End Select
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' Every key press in the grid is suppressed, so keys typed in the grid have no effect
        ' there.
        e.SuppressKeyPress = True
    End Sub
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' On Shift plus left click, List1 is passed to Change_CheckedListBox and the returned
            ' list is assigned back to List1.
            If (Control.ModifierKeys And Keys.Shift) <> 0 Then List1 = Change_CheckedListBox(List1)
        End If
    End Sub
#End Region
End Class
