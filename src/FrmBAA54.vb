Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Public Class FrmBAA54
    ''' <summary>
    ''' Holds the change in GroupBox1 width during one SizeChanged event; each moved or stretched
    ''' control is adjusted by this amount.
    ''' </summary>
    Dim Xi As Integer
    Dim DS As New DataSet
    ''' <summary>
    ''' Table bound to DG. Flex_Ref replaces it on every refresh, and FormClosing clears it.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' Gate for refreshing. Load keeps it False while it fills lists and combos, so change events
    ''' raised meanwhile return early. Flex_Ref itself also exits while it is False.
    ''' </summary>
    Dim Is_SP As Boolean = False

    ''' <summary>
    ''' Field_List, Width_List, Caption1_List and Caption2_List are parallel: the item at the same
    ''' index in each describes the same grid column.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Adapt As New SqlDataAdapter

    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    Dim AAdapt As New OleDb.OleDbDataAdapter
    Dim MAdapt As New MySqlDataAdapter

    ''' <summary>
    ''' Extra condition text returned by FrmFilterA. It is appended directly after SWhere, so a
    ''' non-empty value must carry its own leading space and connector.
    ''' </summary>
    Private TSFilter As String
    ''' <summary>
    ''' Rebuilt by Reading_Record on every refresh. It is reused unchanged by the totals query, so
    ''' the totals always cover the same rows as the grid.
    ''' </summary>
    Private SWhere As String
    ''' <summary>
    ''' Column list inserted after [Number] in the grid SELECT; it is also passed to Read_Records in
    ''' Get_Fields.
    ''' </summary>
    Private STable As String

    ''' <summary>
    ''' Doubles single quotes so typed text stays inside its SQL string literal, e.g. O'Neil becomes
    ''' O''Neil. For MySQL, backslashes are doubled first, so a\b becomes a\\b.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        If DatabaseType = DBType.MySQL Then
            S = Replace(S, "\", "\\")
        End If
        Return Replace(S, "'", "''")
    End Function

    ''' <summary>
    ''' Builds the whole WHERE clause into S1, which is passed ByRef (Flex_Ref passes SWhere). The
    ''' clause starts with the date range and then appends one condition per filter control, list
    ''' item, permission check and check box. Under On Error Resume Next, a failing step is skipped
    ''' and the rest of the clause is still appended.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        Dim K As Integer, Y As Integer

        ' Only the date literal syntax differs by engine: Access wraps dates in # and the other
        ' two engines quote them. Both ends are inclusive and formatted with R_Date.
        If DatabaseType = DBType.SqlServer Then
            S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            S1 = " Where [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
        End If

        ' Each text box becomes LIKE '%text%'. An empty box gives '%%', which matches any non-NULL
        ' value, so rows with NULL in any of these columns never appear. The NumInv box is matched
        ' against both NumInv and NumOrder. CodeInv is limited to 0, 2 or 8.
        S1 = S1 & " And [Code] Like '%" & Sql_Text(SCode.Text) & "%' And [Name] Like '%" & Sql_Text(SName.Text) & "%'" & _
             " And [Note] Like '%" & Sql_Text(Note.Text) & "%' And [CCode] Like '%" & Sql_Text(CCode.Text) & "%'" & _
             " And [Customer] Like '%" & Sql_Text(Customer.Text) & "%' And [SalesMan] Like '%" & Sql_Text(SalesMan.Text) & "%'" & _
             " And ([NumInv] Like '%" & Sql_Text(NumInv.Text) & "%' Or [NumOrder] Like '%" & Sql_Text(NumInv.Text) & "%') And ([CodeInv] = 0 Or [CodeInv] = 2 Or [CodeInv] = 8) And [NoInv] <> 'إدخال'"

        ' Each Pay choice matches either its Arabic stored value or the English one ('Valid' or
        ' 'InValid'). Any other text in Pay adds no condition.
        If Pay.Text = "صالحة" Then
            S1 = S1 & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "تالفة" Then
            S1 = S1 & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If

        ' Every unchecked item in List1, and then in List2, excludes rows whose NoInv equals that
        ' item's text. An item unchecked in either list is enough to hide those rows.
        For K = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(K) Then
                S1 = S1 & " And [NoInv] <> '" & List1.Items(K) & "'"
            End If
        Next

        For Y = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(Y) Then
                S1 = S1 & " And [NoInv] <> '" & List2.Items(Y) & "'"
            End If
        Next

        ' These permission results add exclusions whatever the lists show.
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

        ' SQL Server compares [Send] with the quoted literal 'True', while Access and MySQL use
        ' the bare keyword. If CheckBox1 and CheckBox2 are both checked, both conditions are added
        ' and no row can match. The same holds for CheckBox3 and CheckBox4.
        If CheckBox1.Checked And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Send] = 'True'"
        ElseIf CheckBox1.Checked And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [Send] = True"
        End If

        If CheckBox2.Checked And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Send] = 'False'"
        ElseIf CheckBox2.Checked And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [Send] = False"
        End If

        If CheckBox3.Checked And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Audit] = 'True'"
        ElseIf CheckBox3.Checked And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [Audit] = True"
        End If

        If CheckBox4.Checked And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Audit] = 'False'"
        ElseIf CheckBox4.Checked And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [Audit] = False"
        End If

        ' CheckBox5 has only a positive condition; there is no matching "not SP" box.
        If CheckBox5.Checked And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [SP] = 'True'"
        ElseIf CheckBox5.Checked And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [SP] = True"
        End If

        ' Keeps only rows whose SolNet is greater than SolPay.
        If CheckBox6.Checked Then
            S1 = S1 & " And [SolNet] > [SolPay]"
        End If

        If Not Is_SP Then
            S1 = S1 & " And [Number] = 0"
        End If

        ' The clause is written with bracketed names for every engine. For MySQL it goes through
        ' Replace_MySql once, after every part has been appended.
        If DatabaseType = DBType.MySQL Then
            S1 = Replace_MySql(S1)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the four parallel lists from empty. Index 0 is seeded with Number, width "0" and
    ''' empty captions so it matches the first column of the grid SELECT. Read_Records with 38 then
    ''' appends the rest, and Flex_Size_Caption later reads these lists to set captions and widths.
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

        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 38)
    End Sub

    ''' <summary>
    ''' Loads the field lists, then places the form 20 pixels from the top-left corner and sizes it
    ''' to the main form less 40. Changing Width and Height raises SizeChanged, which lays out the
    ''' controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next

        Call Get_Fields()

        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub

    ''' <summary>
    ''' Xi is the new GroupBox1 width minus the old one. Right-side labels and inputs move by Xi and
    ''' the stretchable fields widen by Xi. For example, if GroupBox1 was 900 and the form becomes
    ''' 1040, the box becomes 1000 and Xi is 100, so DG widens by 100 and Label8 moves 100 to the
    ''' right. Shrinking gives a negative Xi, and repeated events add up correctly because only the
    ''' difference is applied.
    ''' </summary>
    Private Sub FrmBAA54_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi

        DG.Width = DG.Width + Xi

        Label8.Left = Label8.Left + Xi
        FDate.Left = FDate.Left + Xi
        Label7.Left = Label7.Left + Xi
        TDate.Left = TDate.Left + Xi

        Label6.Left = Label6.Left + Xi
        Pay.Left = Pay.Left + Xi

        Label2.Left = Label2.Left + Xi
        NumInv.Left = NumInv.Left + Xi

        Label4.Left = Label4.Left + Xi
        SCode.Left = SCode.Left + Xi
        SName.Width = SName.Width + Xi

        Label5.Left = Label5.Left + Xi
        CCode.Left = CCode.Left + Xi
        Customer.Width = Customer.Width + Xi

        Label1.Left = Label1.Left + Xi
        SalesMan.Width = SalesMan.Width + Xi
        Label3.Left = Label3.Left + Xi
        Note.Width = Note.Width + Xi

        SubTotal.Width = SubTotal.Width + Xi

        ' Unlike the other adjustments, the grid height is computed absolutely from the form
        ' height, less the toolbar, the group box, the summary strip and a 62-pixel margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        ' The three summary labels split SubTotal equally. The Double result is rounded when
        ' stored, e.g. 1000 / 3 gives 333.
        TQty.Width = SubTotal.Width / 3
        STotal.Width = SubTotal.Width / 3
        SolRet.Width = SubTotal.Width / 3
    End Sub

    ''' <summary>
    ''' P04, P06 and P09 need at least one row; P06 and P09 also need Users_CheckL(164). P08 is set
    ''' last, so Users_CheckL(0) alone decides it whether or not rows exist.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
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
        P08.Enabled = Users_CheckL(0)
    End Sub

    ''' <summary>
    ''' Central refresh. It rebuilds SWhere, rebinds the grid to a fresh table and applies captions.
    ''' It then reuses the same command object to compute totals over SWhere plus TSFilter. Under On
    ''' Error Resume Next a failed step is skipped, so the cursor is still reset at the end.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        If Not Is_SP Then Exit Sub

        Cursor = Cursors.WaitCursor

        Call Reading_Record(SWhere)

        ' The grid is detached from the old table before DT is replaced, so it never shows a mix
        ' of old and new columns.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing

        DT = New DataTable

        If DatabaseType = DBType.SqlServer Then

            ' Number is always the first column. The open handlers read column 0 as the record
            ' key, so this order must be kept. Rows are sorted by Date, then NumB.
            GSQLCmd = New SqlCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader

            DT.Load(GDR)
            DG.DataSource = DT

            GDR.Close()

            Call S_Enabled()

        ElseIf DatabaseType = DBType.Access Then

            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader

            DT.Load(AccessDR)
            DG.DataSource = DT

            AccessDR.Close()

            Call S_Enabled()

        ElseIf DatabaseType = DBType.MySQL Then

            ' Same query for MySQL, written without brackets.
            MySQLCmd = New MySqlCommand("SELECT Number, " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By Date, NumB", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader

            DT.Load(MyDR)
            DG.DataSource = DT

            MyDR.Close()

            Call S_Enabled()

        End If

        ' Must run after binding, because the grid columns exist only once DataSource is set.
        Call Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

        If DG.RowCount > 0 Then
            TQty.Text = "عدد الفواتير : " & DG.Rows.Count

            ' STotal sums SolNet with the two return types negated, and SSolRet sums SolRet.
            ' Users_Check(33) chooses whether each row is multiplied or divided by SolM. Example:
            ' a sale with SolNet 100 and a return with SolNet 30, both with SolM 1, give 100 - 30
            ' = 70; with SolM 2 and division, the sale alone adds 50.
            If DatabaseType = DBType.SqlServer Then
                If Users_Check(33) Then
                    GSQLCmd.CommandText = "Select Sum([SolNet] * (CASE WHEN [NoInv] IN ('مر.مبيعات','مر.إخراج') THEN -1 ELSE 1 END) * [SolM]) AS STotal, Sum([SolRet] * [SolM]) AS SSolRet" & _
                                            " From [Stock_F]" & SWhere & TSFilter
                Else
                    GSQLCmd.CommandText = "Select Sum([SolNet] * (CASE WHEN [NoInv] IN ('مر.مبيعات','مر.إخراج') THEN -1 ELSE 1 END) / [SolM]) AS STotal, Sum([SolRet] / [SolM]) AS SSolRet" & _
                                            " From [Stock_F]" & SWhere & TSFilter
                End If

                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' Both sums are rounded to Users_Digits decimals before display.
                STotal.Text = "صافي الفواتير : " & Math.Round(GDR("STotal"), Users_Digits)
                SolRet.Text = "إجمالي الأرباح : " & Math.Round(GDR("SSolRet"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                ' Access has no CASE, so IIf gives the same -1 or 1 sign with the same arithmetic.
                If Users_Check(33) Then
                    AccessCmd.CommandText = "Select Sum([SolNet] * (IIf([NoInv] = 'مر.مبيعات' Or [NoInv] = 'مر.إخراج', -1, 1)) * [SolM]) AS STotal, Sum([SolRet] * [SolM]) AS SSolRet" & _
                                             " From [Stock_F]" & SWhere & TSFilter
                Else
                    AccessCmd.CommandText = "Select Sum([SolNet] * (IIf([NoInv] = 'مر.مبيعات' Or [NoInv] = 'مر.إخراج', -1, 1)) / [SolM]) AS STotal, Sum([SolRet] / [SolM]) AS SSolRet" & _
                                             " From [Stock_F]" & SWhere & TSFilter
                End If

                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                STotal.Text = "صافي الفواتير : " & Math.Round(AccessDR("STotal"), Users_Digits)
                SolRet.Text = "إجمالي الأرباح : " & Math.Round(AccessDR("SSolRet"), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                If Users_Check(33) Then
                    MySQLCmd.CommandText = "Select Sum(SolNet * (CASE WHEN NoInv IN ('مر.مبيعات','مر.إخراج') THEN -1 ELSE 1 END) * SolM) AS STotal, Sum(SolRet * SolM) AS SSolRet" & _
                                           " From Stock_F" & SWhere & TSFilter
                Else
                    MySQLCmd.CommandText = "Select Sum(SolNet * (CASE WHEN NoInv IN ('مر.مبيعات','مر.إخراج') THEN -1 ELSE 1 END) / SolM) AS STotal, Sum(SolRet / SolM) AS SSolRet" & _
                                           " From Stock_F" & SWhere & TSFilter
                End If

                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                STotal.Text = "صافي الفواتير : " & Math.Round(MyDR("STotal"), Users_Digits)
                SolRet.Text = "إجمالي الأرباح : " & Math.Round(MyDR("SSolRet"), Users_Digits)
                MyDR.Close()
            End If
        Else
            ' With no rows, the labels are set to zero without running the totals query.
            TQty.Text = "عدد الفواتير : 0"
            STotal.Text = "صافي الفواتير : 0"
            SolRet.Text = "إجمالي الأرباح : 0"
        End If

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' List1 gets only the document types whose permission passes, all checked. List2 gets all
    ''' five, checked when permitted and unchecked otherwise. Because unchecked List2 items add
    ''' exclusions in Reading_Record, a type missing from List1 is still filtered out through List2.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear()
        List2.Items.Clear()

        If Users_CheckL(61) Then
            List1.Items.Add("مبيعات", True)
            List1.Items.Add("مر.مبيعات", True)

            List2.Items.Add("مبيعات", True)
            List2.Items.Add("مر.مبيعات", True)
        Else
            List2.Items.Add("مبيعات", False)
            List2.Items.Add("مر.مبيعات", False)
        End If

        If Users_CheckL(71) Then
            List1.Items.Add("إخراج", True)
            List2.Items.Add("إخراج", True)
        Else
            List2.Items.Add("إخراج", False)
        End If

        If Users_EmpChk(31) Then
            List1.Items.Add("مر.إخراج", True)
            List2.Items.Add("مر.إخراج", True)
        Else
            List2.Items.Add("مر.إخراج", False)
        End If

        If Users_CheckL(101) Then
            List1.Items.Add("نقاط البيع", True)
            List2.Items.Add("نقاط البيع", True)
        Else
            List2.Items.Add("نقاط البيع", False)
        End If

        ' Setting the selection raises SelectedValueChanged, but Is_SP is False during Load, so no
        ' query runs. If List1 is empty, this line throws and the error is skipped by On Error
        ' Resume Next.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Runs for every formatted cell; the result is alternating Cyan and White rows.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Escape closes the form and F5 reruns the query with the current filters.
    ''' </summary>
    Private Sub FrmBAA54_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Is_SP stays False while dates, lists and SalesMan are filled, so their change events do
    ''' nothing. TSFilter is reset and Auto_Size loads the fields and sizes the form. Then exactly
    ''' one Flex_Ref builds the first view.
    ''' </summary>
    Private Sub FrmBAA54_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Is_SP = False

        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Add_List1()

        Call Read_Text(SalesMan, "Stock_F", "SalesMan")
        TSFilter = ""

        Call Auto_Size()
        Is_SP = True

        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Empties the bound table as the form closes.
    ''' </summary>
    Private Sub FrmBAA54_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' T_NumRec is set to 38 before FrmFilterA opens. Only when PassGo is set is SFilter copied
    ''' into TSFilter; otherwise the previous filter stays in force.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 38
        FrmFilterA.ShowDialog(Me)
        If PassGo Then
            TSFilter = SFilter

            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Also handles a grid double-click. Column 0 of the current row is the record Number; it goes
    ''' to T_NumRec, and its NoInv is read to choose the editor form. Each type uses its own Is_Save
    ''' and New_Edit slot: 9, 10, 11, 19 or 18.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub

        DG.Focus()
        GSearch(3) = ""

        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F] Where [Number] = " & DG(0, DG.CurrentRow.Index).Value
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows Then
                tNoInv = GDR("NoInv")
            End If
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_F] Where [Number] = " & DG(0, DG.CurrentRow.Index).Value
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows Then
                tNoInv = AccessDR("NoInv")
            End If
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_F Where Number = " & DG(0, DG.CurrentRow.Index).Value
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows Then
                tNoInv = MyDR("NoInv")
            End If
            MyDR.Close()
        End If

        Select Case tNoInv
            Case "مبيعات"
                Dim FrmSNA11 As New FrmSNA11
                Is_Save(9) = False
                New_Edit(9) = Users_CheckL(62)

                ' With Show the call returns at once, so Is_Save is read right after opening. With
                ' ShowDialog it is read after the editor closes.
                If Users_Check(10) Then
                    FrmSNA11.Show(Me)
                Else
                    FrmSNA11.ShowDialog(Me)
                End If

                If Is_Save(9) Then Call Flex_Ref()
            Case "مر.مبيعات"
                Dim FrmSNA12 As New FrmSNA12
                Is_Save(10) = False
                New_Edit(10) = Users_CheckL(62)

                If Users_Check(10) Then
                    FrmSNA12.Show(Me)
                Else
                    FrmSNA12.ShowDialog(Me)
                End If

                If Is_Save(10) Then Call Flex_Ref()
            Case "إخراج"
                Dim FrmSNA13 As New FrmSNA13
                Is_Save(11) = False
                New_Edit(11) = Users_CheckL(72)

                If Users_Check(10) Then
                    FrmSNA13.Show(Me)
                Else
                    FrmSNA13.ShowDialog(Me)
                End If

                If Is_Save(11) Then Call Flex_Ref()
            Case "مر.إخراج"
                Dim FrmSNA15 As New FrmSNA15
                Is_Save(19) = False
                New_Edit(19) = Users_EmpChk(32)

                If Users_Check(10) Then
                    FrmSNA15.Show(Me)
                Else
                    FrmSNA15.ShowDialog(Me)
                End If

                If Is_Save(19) Then Call Flex_Ref()
            ' Point-of-sale rows open FrmSNA21 or FrmSNA22 depending on Users_EmpChk(100); both
            ' share slot 18.
            Case "نقاط البيع"
                Is_Save(18) = False
                New_Edit(18) = Users_CheckL(102)

                If Not Users_EmpChk(100) Then
                    Dim FrmSNA21 As New FrmSNA21
                    If Users_Check(10) Then
                        FrmSNA21.Show(Me)
                    Else
                        FrmSNA21.ShowDialog(Me)
                    End If
                Else
                    Dim FrmSNA22 As New FrmSNA22
                    If Users_Check(10) Then
                        FrmSNA22.Show(Me)
                    Else
                        FrmSNA22.ShowDialog(Me)
                    End If
                End If

                If Is_Save(18) Then Call Flex_Ref()
        End Select
    End Sub

    ''' <summary>
    ''' Header and Footer are set before printing. The footer joins the three summary labels, so it
    ''' reflects the last refresh.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "* قائمة الفواتير وأرباحها *"
        Footer = TQty.Text & "    " & STotal.Text & "    " & SolRet.Text

        Call ClassPrinterA.Print_DataGridView(DG)
    End Sub

    ''' <summary>
    ''' Resets only the date range; text filters, lists, check boxes and TSFilter are kept.
    ''' </summary>
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' On PassGo, Get_Fields runs before Flex_Ref so the caption and width lists are rebuilt before
    ''' Flex_Size_Caption reads them.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 38
        FrmFixedA.ShowDialog(Me)
        If PassGo Then
            Call Get_Fields()
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Passes the grid itself to ExpExcelA before showing it.
    ''' </summary>
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        If Is_SP = False Then Exit Sub
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Handles both SalesMan and Pay; the Is_SP check keeps these quiet while Load fills the
    ''' combos.
    ''' </summary>
    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, Pay.SelectedIndexChanged
        If Is_SP = False Then Exit Sub
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Typing alone never queries; Enter in any filter field runs the refresh.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown, Note.KeyDown, CCode.KeyDown, Customer.KeyDown, FDate.KeyDown, TDate.KeyDown, SCode.KeyDown, SName.KeyDown, SalesMan.KeyDown, Pay.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Has no Is_SP check of its own; Flex_Ref's early exit covers the Load phase.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Same open path as P04 but triggered by Enter. SuppressKeyPress stops the grid from moving to
    ''' the next row, so the current row is the one opened.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            GSearch(3) = ""

            T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_F] Where [Number] = " & DG(0, DG.CurrentRow.Index).Value
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                If GDR.HasRows Then
                    tNoInv = GDR("NoInv")
                End If
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_F] Where [Number] = " & DG(0, DG.CurrentRow.Index).Value
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows Then
                    tNoInv = AccessDR("NoInv")
                End If
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_F Where Number = " & DG(0, DG.CurrentRow.Index).Value
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then
                    tNoInv = MyDR("NoInv")
                End If
                MyDR.Close()
            End If

            Select Case tNoInv
                Case "مبيعات"
                    Dim FrmSNA11 As New FrmSNA11
                    Is_Save(9) = False
                    New_Edit(9) = Users_CheckL(62)

                    If Users_Check(10) Then
                        FrmSNA11.Show(Me)
                    Else
                        FrmSNA11.ShowDialog(Me)
                    End If

                    If Is_Save(9) Then Call Flex_Ref()
                Case "مر.مبيعات"
                    Dim FrmSNA12 As New FrmSNA12
                    Is_Save(10) = False
                    New_Edit(10) = Users_CheckL(62)

                    If Users_Check(10) Then
                        FrmSNA12.Show(Me)
                    Else
                        FrmSNA12.ShowDialog(Me)
                    End If

                    If Is_Save(10) Then Call Flex_Ref()
                Case "إخراج"
                    Dim FrmSNA13 As New FrmSNA13
                    Is_Save(11) = False
                    New_Edit(11) = Users_CheckL(72)

                    If Users_Check(10) Then
                        FrmSNA13.Show(Me)
                    Else
                        FrmSNA13.ShowDialog(Me)
                    End If

                    If Is_Save(11) Then Call Flex_Ref()
                Case "مر.إخراج"
                    Dim FrmSNA15 As New FrmSNA15
                    Is_Save(19) = False
                    New_Edit(19) = Users_EmpChk(32)

                    If Users_Check(10) Then
                        FrmSNA15.Show(Me)
                    Else
                        FrmSNA15.ShowDialog(Me)
                    End If

                    If Is_Save(19) Then Call Flex_Ref()
                Case "نقاط البيع"
                    Is_Save(18) = False
                    New_Edit(18) = Users_CheckL(102)

                    If Not Users_EmpChk(100) Then
                        Dim FrmSNA21 As New FrmSNA21
                        If Users_Check(10) Then
                            FrmSNA21.Show(Me)
                        Else
                            FrmSNA21.ShowDialog(Me)
                        End If
                    Else
                        Dim FrmSNA22 As New FrmSNA22
                        If Users_Check(10) Then
                            FrmSNA22.Show(Me)
                        Else
                            FrmSNA22.ShowDialog(Me)
                        End If
                    End If

                    If Is_Save(18) Then Call Flex_Ref()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' A Shift+left click passes List1 to Change_CheckedListBox and assigns the result back to
    ''' List1.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then
            If (ModifierKeys And Keys.Shift) <> 0 Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub

End Class
