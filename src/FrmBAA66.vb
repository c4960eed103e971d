' Builds and runs a grouped sales report for this form: it filters stock movement rows by date,
' document type, customer, item code range, state and permissions, groups them per customer and
' item group, and shows the result in grid DG with totals underneath. Reading_Record turns the
' filter controls into a WHERE clause. Flex_Ref adds the select list and GROUP BY, runs the query
' against whichever of SQL Server, Access or MySQL is configured, labels the columns and fills the
' total labels. Most filter and option events call Flex_Ref. The fields SWhere, STable and
' SGroupBy keep the last query text so that printing can reuse it.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Public Class FrmBAA66
    ''' <summary>
    ''' Xi holds the old GroupBox1 width during a resize and then the change in width. YY is the
    ''' running column index used while labelling and sizing grid columns.
    ''' </summary>
    Dim Xi As Integer
    Dim YY As Integer
    ''' <summary>
    ''' There is one result table per grouping option (Option1, Option2, Option3), so switching
    ''' options rebinds DG to a table whose column layout matches that option.
    ''' </summary>
    Dim DT1 As New DataTable
    Dim DT2 As New DataTable
    Dim DT3 As New DataTable
    Dim Ok As Boolean = False
    ''' <summary>
    ''' Is_SP is False while Load fills the combo boxes, so their change events do not trigger a
    ''' refresh. It also decides whether Reading_Record adds the G_NumCode = 0 condition.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' These query fragments are set in Flex_Ref and read again by P10_Click, so they must describe
    ''' the query currently shown in the grid.
    ''' </summary>
    Dim SWhere As String
    Dim STable As String
    Dim S3 As String
    Dim S4 As String
    Dim S1 As String
    Dim S2 As String
    Dim SGroupBy As String
    Dim Type1 As String
    Dim Type2 As String
    Dim SumIn2 As String
    Dim SumOut As String
    Dim SolRet As String
    Dim QtyOut1 As String
    Dim QtyOut2 As String
    ''' <summary>
    ''' Writes the full WHERE clause into SS, which is SWhere when called from Flex_Ref. Only the
    ''' date delimiter depends on the database type: Access needs #...# literals and the others use
    ''' quotes. Every later condition is appended with " And ", so the date condition must come
    ''' first.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        Dim I, J As Integer
        If DatabaseType = DBType.SqlServer Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        Else
            If DatabaseType = DBType.Access Then
                SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
            Else
                If DatabaseType = DBType.MySQL Then
                    SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
                End If
            End If
        End If
        ' Each unchecked document type in either list adds its own exclusion. List2 holds every
        ' type, so types the user is not permitted to see stay unchecked there and are always
        ' filtered out, whatever List1 shows.
        For I = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(I) Then SS = SS & " And [NoInv] <> '" & List1.Items.Item(I) & "'"
        Next
        For J = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(J) Then SS = SS & " And [NoInv] <> '" & List2.Items.Item(J) & "'"
        Next
        ' Single quotes in user text are doubled so they stay inside the literal. An empty box
        ' gives Like '%%', which matches any non-null value, so a blank filter drops nothing
        ' except NULLs. NumInv is matched against both the invoice and the order number.
        SS = SS & " And Stock_F_G.Name Like '%" & Replace(SCode.Text, "'", "''") & "%'" & _
                   " And G_Name Like '%" & Replace(CCode.Text, "'", "''") & "%'" & _
                   " And Stock_F_G.SalesMan Like '%" & Replace(SalesMan.Text, "'", "''") & "%'" & _
                   " And ([NumInv] Like '%" & Replace(NumInv.Text, "'", "''") & "%' Or [NumOrder] Like '%" & Replace(NumInv.Text, "'", "''") & "%')" & _
                   " And ([CodeInv] = 0 Or [CodeInv] = 2 Or [CodeInv] = 8) And [NoInv] <> 'إدخال'"
        ' Either bound alone gives an open range, and both give a closed range. For example,
        ' F_Code "A100" with T_Code blank adds only Code >= 'A100'. Codes compare as strings, so
        ' "A20" sorts after "A100".
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS = SS & " And Stock_F_G.Code >= '" & Replace(F_Code.Text, "'", "''") & "'"
        Else
            If Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
                SS = SS & " And Stock_F_G.Code <= '" & Replace(T_Code.Text, "'", "''") & "'"
            Else
                If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
                    SS = SS & " And Stock_F_G.Code >= '" & Replace(F_Code.Text, "'", "''") & "'" & _
                              " And Stock_F_G.Code <= '" & Replace(T_Code.Text, "'", "''") & "'"
                End If
            End If
        End If
        If Pay.Text = "صالحة" Then
            SS = SS & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        Else
            If Pay.Text = "تالفة" Then
                SS = SS & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
            End If
        End If
        ' The same restriction is written as a quoted 'False' for SQL Server and as a bare boolean
        ' literal for Access and MySQL.
        If Not Users_Check(34) And DatabaseType = DBType.SqlServer Then
            SS = SS & " And Stock_F_G.SP = 'False'"
        Else
            If Not Users_Check(34) And Not DatabaseType = DBType.SqlServer Then
                SS = SS & " And Stock_F_G.SP = False"
            End If
        End If
        If SGroup.Text <> "" Then SS = SS & " And Stock_F_G.SGroup = '" & Replace(SGroup.Text, "'", "''") & "'"
        If SColor.Text <> "" Then SS = SS & " And Stock_F_G.Color = '" & Replace(SColor.Text, "'", "''") & "'"
        If Mensure.Text <> "" Then SS = SS & " And Stock_F_G.Mensure = '" & Replace(Mensure.Text, "'", "''") & "'"
        If SStock.Text <> "" Then SS = SS & " And [Stock] = '" & Replace(SStock.Text, "'", "''") & "'"
        If Is_SP = False Then SS = SS & " And [G_NumCode] = 0"
        ' MySQL conversion runs last so that it sees the whole clause, including the bracketed
        ' names added above.
        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)
    End Sub
    ''' <summary>
    ''' Places the form just inside the main window, sized from the main tool strip width and the
    ''' main window height.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    ''' <summary>
    ''' The delta approach keeps each control's designer offset. For example, if GroupBox1 was 800
    ''' wide and the form becomes 900, the box becomes 860, Xi = 60, and each right-side control
    ''' moves 60 to the right while DG and the code boxes grow by 60.
    ''' </summary>
    Private Sub FrmBAA66_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        Label3.Left = Label3.Left + Xi
        FDate.Left = FDate.Left + Xi
        Label4.Left = Label4.Left + Xi
        TDate.Left = TDate.Left + Xi
        Label2.Left = Label2.Left + Xi
        SalesMan.Left = SalesMan.Left + Xi
        Label6.Left = Label6.Left + Xi
        NumInv.Left = NumInv.Left + Xi
        Label1.Left = Label1.Left + Xi
        SCode.Width = SCode.Width + Xi
        Label11.Left = Label11.Left + Xi
        CCode.Width = CCode.Width + Xi
        Label9.Left = Label9.Left + Xi
        ' These three combos take F_Code's width and are placed 122 plus a small gap to the left
        ' of their labels, so their position is fixed relative to the label rather than shifted by
        ' Xi.
        SGroup.Width = F_Code.Width
        SGroup.Left = Label9.Left - 122 - 3
        SStock.Width = F_Code.Width
        Label8.Left = SStock.Left + 122 + 3
        Pay.Width = F_Code.Width
        Label5.Left = Label5.Left + Xi
        Pay.Left = Label5.Left - 122 - 6
        '====================================================
        SubTotal.Width = SubTotal.Width + Xi
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The four total labels split SubTotal evenly. A 400-wide SubTotal gives each label 100.
        SQtyOut.Width = SubTotal.Width / 4
        SSumCost.Width = SubTotal.Width / 4
        SSumOut.Width = SubTotal.Width / 4
        SSolRet.Width = SubTotal.Width / 4
    End Sub

    ''' <summary>
    ''' The action buttons work only when there are rows and the user holds the matching permission.
    ''' The total labels are shown or hidden by permission whatever the row count.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P08.Enabled = Users_EmpChk(12)
            P06.Enabled = Users_CheckL(166)
            P09.Enabled = Users_CheckL(166)
            P10.Enabled = Users_CheckL(166)
            P11.Enabled = Users_CheckL(153)
        Else
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
            P11.Enabled = False
        End If
        SQtyOut.Visible = Users_CheckL(16)
        SSumCost.Visible = Users_CheckL(17)
        SSumOut.Visible = Users_CheckL(18)
        SSolRet.Visible = Users_CheckL(0)
    End Sub

    ''' <summary>
    ''' Rebuilds the WHERE clause, then clears the binding and all three tables before loading, so
    ''' the grid never shows rows from an earlier query. Errors do not stop the method; they are
    ''' reported after each reader closes.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)
        DG.DataBindings.Clear()
        DG.DataMember = ""
        S1 = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        S2 = ""
        DT1.Clear()
        DT2.Clear()
        DT3.Clear()
        YY = 0
        ' When Label5 is checked, Pay becomes part of the grouping, so each customer and group can
        ' give one row per Pay value. Otherwise Max([Pay]) collapses those rows into one.
        If Label5.Checked Then
            S3 = ", [Pay]"
            S4 = ", [Pay]"
        Else
            S3 = ", Max([Pay]) AS [Pay]"
            S4 = ""
        End If
        ' S1 adds the Stock column for Option2 and Option3, and S2 adds Mensure and Color for
        ' Option3 only. The same fragments go into both the select list and the GROUP BY, so every
        ' plain column is also grouped.
        If Option2.Checked Then S1 = ", [Stock]"
        If Option3.Checked Then
            S1 = ", [Stock]"
            S2 = ", Stock_F_G.Mensure, Stock_F_G.Color"
        End If
        '======================================
        If Users_Check(11) Then
            ' With this permission, a type and its quantity are shown only when the stored unit
            ' type matches the row's Type, so each quantity is summed under the unit it belongs
            ' to. The CASE or IIf expression is repeated in GROUP BY because a column alias cannot
            ' be grouped by.
            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                Type1 = ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END AS SType1"
                Type2 = ", CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END AS SType2"
                QtyOut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & _
                           Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & _
                           Users_Digits & ") AS SQtyOut2"
                SGroupBy = " Group By NumCode, Stock_F_G.Code, Stock_F_G.Name" & S1 & ", Stock_F_G.SGroup" & S4 & S2 & _
                           ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END, CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END"
            ElseIf DatabaseType = DBType.Access Then
                Type1 = ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, '') AS SType1"
                Type2 = ", IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, '') AS SType2"
                QtyOut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0, Stock_F_G.QtyOut, 0)), " & _
                           Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0, Stock_F_G.QtyOut, 0)), " & _
                           Users_Digits & ") AS SQtyOut2"
                SGroupBy = " Group By NumCode, Stock_F_G.Code, Stock_F_G.Name" & S1 & ", Stock_F_G.SGroup" & S4 & S2 & _
                           ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, ''), IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, '')"
            End If
        Else
            ' Without that permission, the raw Type1 and Type2 are shown. The first quantity sums
            ' QtyOut and the second sums SerialOut.
            Type1 = ", Stock_A.Type1 AS SType1"
            Type2 = ", Stock_A.Type2 AS SType2"
            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                QtyOut1 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & _
                           Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN Stock_F_G.SerialOut ELSE 0 END), " & _
                           Users_Digits & ") AS SQtyOut2"
            ElseIf DatabaseType = DBType.Access Then
                QtyOut1 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, Stock_F_G.QtyOut, 0)), " & _
                           Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, Stock_F_G.SerialOut, 0)), " & _
                           Users_Digits & ") AS SQtyOut2"
            End If
            SGroupBy = " Group By NumCode, Stock_F_G.Code, Stock_F_G.Name" & S1 & ", Stock_F_G.SGroup" & S4 & S2 & _
                       ", Stock_A.Type1, Stock_A.Type2"
        End If
        ' Only rows with QtyIn = 0 count toward the sales value and the cost, while SolRet sums
        ' every row. Users_Check(33) chooses whether amounts are multiplied or divided by SolM. In
        ' every branch, the cost is the total minus G_SolRet.
        If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
            If Users_Check(33) Then
                SumOut = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN GG_Total * Stock_F_G.SolM ELSE 0 END), " & _
                         Users_Digits & ") AS SSumOut"
                SumIn2 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN (GG_Total - G_SolRet) * Stock_F_G.SolM ELSE 0 END), " & _
                         Users_Digits & ") AS SSumIn2"
                SolRet = ", Round(Sum(G_SolRet * Stock_F_G.SolM), " & _
                         Users_Digits & ") AS SSolRet"
            Else
                SumOut = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN GG_Total / Stock_F_G.SolM ELSE 0 END), " & _
                         Users_Digits & ") AS SSumOut"
                SumIn2 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN (GG_Total - G_SolRet) / Stock_F_G.SolM ELSE 0 END), " & _
                         Users_Digits & ") AS SSumIn2"
                SolRet = ", Round(Sum(G_SolRet / Stock_F_G.SolM), " & _
                         Users_Digits & ") AS SSolRet"
            End If
        ElseIf DatabaseType = DBType.Access Then
            If Users_Check(33) Then
                SumOut = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, GG_Total * Stock_F_G.SolM, 0)), " & _
                         Users_Digits & ") AS SSumOut"
                SumIn2 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, (GG_Total - G_SolRet) * Stock_F_G.SolM, 0)), " & _
                         Users_Digits & ") AS SSumIn2"
                SolRet = ", Round(Sum(G_SolRet * Stock_F_G.SolM), " & _
                         Users_Digits & ") AS SSolRet"
            Else
                SumOut = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, GG_Total / Stock_F_G.SolM, 0)), " & _
                         Users_Digits & ") AS SSumOut"
                SumIn2 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, (GG_Total - G_SolRet) / Stock_F_G.SolM, 0)), " & _
                         Users_Digits & ") AS SSumIn2"
                SolRet = ", Round(Sum(G_SolRet / Stock_F_G.SolM), " & _
                         Users_Digits & ") AS SSolRet"
            End If
        End If
        ' The select list order fixes the grid column order that the labelling below depends on:
        ' NumCode, Code, Name, optional Stock, SGroup, Pay, optional Mensure and Color, then the
        ' two quantity and unit pairs, the sales value, the cost and the SolRet sum.
        STable = "NumCode , Stock_F_G.Code, Stock_F_G.Name" & S1 & ", Stock_F_G.SGroup" & S3 & S2 & _
                 QtyOut1 & Type1 & QtyOut2 & Type2 & SumOut & SumIn2 & SolRet
        ' Clears any error left from earlier steps, so that Err.Number after the load reflects
        ' only the query.
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & _
                                      SWhere & SGroupBy & " Order By Stock_F_G.Code, Stock_F_G.SGroup", GSQLConnection)
            If Option1.Checked Then
                GDR = GSQLCmd.ExecuteReader
                DT1.Load(GDR)
                DG.DataSource = DT1
            ElseIf Option2.Checked Then
                GDR = GSQLCmd.ExecuteReader
                DT2.Load(GDR)
                DG.DataSource = DT2
            Else
                GDR = GSQLCmd.ExecuteReader
                DT3.Load(GDR)
                DG.DataSource = DT3
            End If
            GDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & _
                                          SWhere & SGroupBy & " Order By Stock_F_G.Code, Stock_F_G.SGroup", AccessConnection)
            If Option1.Checked Then
                AccessDR = AccessCmd.ExecuteReader
                DT1.Load(AccessDR)
                DG.DataSource = DT1
            ElseIf Option2.Checked Then
                AccessDR = AccessCmd.ExecuteReader
                DT2.Load(AccessDR)
                DG.DataSource = DT2
            Else
                AccessDR = AccessCmd.ExecuteReader
                DT3.Load(AccessDR)
                DG.DataSource = DT3
            End If
            AccessDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            ' Only the MySQL path converts the select list and GROUP BY here. The converted text
            ' is kept in the fields, so P10_Click reuses it as is.
            STable = Replace_MySql(STable)
            SGroupBy = Replace_MySql(SGroupBy)

            MySQLCmd = New MySqlCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & _
                                          SWhere & SGroupBy & " Order By Stock_F_G.Code, Stock_F_G.SGroup", MySQLConnection)
            If Option1.Checked Then
                MyDR = MySQLCmd.ExecuteReader
                DT1.Load(MyDR)
                DG.DataSource = DT1
            ElseIf Option2.Checked Then
                MyDR = MySQLCmd.ExecuteReader
                DT2.Load(MyDR)
                DG.DataSource = DT2
            Else
                MyDR = MySQLCmd.ExecuteReader
                DT3.Load(MyDR)
                DG.DataSource = DT3
            End If
            MyDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            S_Enabled()
        End If

        ' Column 0 (NumCode) is skipped and later hidden. With Option1, S1 and S2 are empty, so
        ' Code=1, Name=2, SGroup=3, Pay=4, the quantity and unit pairs are 5 to 8, the sales value
        ' is 9, the cost is 10 and the SolRet sum is 11. Option3 moves everything after Name by 3,
        ' up to 14.
        YY = YY + 1
        DG.Columns.Item(YY).HeaderText = "رمز الزبون"
        YY = YY + 1
        DG.Columns.Item(YY).HeaderText = "إسم الزبون"
        If S1 <> "" Then
            YY = YY + 1
            DG.Columns.Item(YY).HeaderText = "المستودع"
        End If
        YY = YY + 1
        DG.Columns.Item(YY).HeaderText = "المجموعة"
        YY = YY + 1
        DG.Columns.Item(YY).HeaderText = "حالة المواد"
        If S2 <> "" Then
            YY = YY + 1
            DG.Columns.Item(YY).HeaderText = "القياس"
            YY = YY + 1
            DG.Columns.Item(YY).HeaderText = "اللون"
        End If
        YY = YY + 1
        DG.Columns.Item(YY).HeaderText = "كمية المبيع"
        YY = YY + 1
        DG.Columns.Item(YY).HeaderText = "الوحدة"
        YY = YY + 1
        DG.Columns.Item(YY).HeaderText = "كمية المبيع"
        YY = YY + 1
        DG.Columns.Item(YY).HeaderText = "الوحدة"
        YY = YY + 1
        DG.Columns.Item(YY).HeaderText = "قيمة المبيع"
        YY = YY + 1
        DG.Columns.Item(YY).HeaderText = "كلفة المبيع"
        YY = YY + 1
        DG.Columns.Item(YY).HeaderText = "ربح المجموعة"

        ' YY restarts so that widths follow the same column order as the headers. Column 0 holds
        ' the record key that the open handlers read.
        DG.Columns(0).Visible = False
        YY = 0
        YY = YY + 1
        DG.Columns(YY).Width = 70
        YY = YY + 1
        DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        If S1 <> "" Then
            YY = YY + 1
            DG.Columns(YY).Width = 90
        End If
        YY = YY + 1
        DG.Columns(YY).Width = 90
        YY = YY + 1
        DG.Columns(YY).Width = 55
        ' The Pay column is visible only when it is a grouping column. Otherwise it holds the Max
        ' value.
        DG.Columns(YY).Visible = Label5.Checked
        If S2 <> "" Then
            YY = YY + 1
            DG.Columns(YY).Width = 80
            YY = YY + 1
            DG.Columns(YY).Width = 80
        End If
        YY = YY + 1
        DG.Columns(YY).Width = 70
        YY = YY + 1
        DG.Columns(YY).Width = 55

        ' Users_Check(9) controls the second quantity and unit pair. Without it, both columns are
        ' hidden but still counted, so later indexes stay aligned.
        If Users_Check(9) Then
            YY = YY + 1
            DG.Columns(YY).Width = 70
            YY = YY + 1
            DG.Columns(YY).Width = 55
        Else
            YY = YY + 1
            DG.Columns(YY).Visible = False
            YY = YY + 1
            DG.Columns(YY).Visible = False
        End If
        YY = YY + 1
        DG.Columns(YY).Width = 80
        YY = YY + 1
        DG.Columns(YY).Width = 80
        YY = YY + 1
        DG.Columns(YY).Width = 70
        ' The labels are reset to zero first, so an empty result, or a failed totals query, still
        ' shows zeros.
        SQtyOut.Text = "كمية المبيع : " & 0
        SSumOut.Text = "قيمة المبيع : " & 0
        SSumCost.Text = "كلفة المبيع : " & 0
        SSolRet.Text = "قيمة الربح : " & 0
        If DG.RowCount > 0 Then
            ' Totals are computed by the database by wrapping the same grouped query as a derived
            ' table and summing its aliased columns. This reuses the command object from the main
            ' query with new text. SQL Server and MySQL require the derived table alias; the
            ' Access version has none.
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet" & _
                                      " From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & _
                                      SWhere & SGroupBy & ") AS STable"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                SQtyOut.Text = "كمية المبيع : " & Math.Round(GDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "قيمة المبيع : " & Math.Round(GDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "كلفة المبيع : " & Math.Round(GDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "قيمة الربح : " & Math.Round(GDR("SSSolRet"), Users_Digits)
                ' The second quantity is appended after a slash only when its rounded total is
                ' non-zero.
                If Math.Round(GDR("SSQtyOut2"), Users_Digits) <> 0 Then
                    SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(GDR("SSQtyOut2"), Users_Digits)
                End If
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet" & _
                                        " From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & _
                                        SWhere & SGroupBy & ")"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                SQtyOut.Text = "كمية المبيع : " & Math.Round(AccessDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "قيمة المبيع : " & Math.Round(AccessDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "كلفة المبيع : " & Math.Round(AccessDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "قيمة الربح : " & Math.Round(AccessDR("SSSolRet"), Users_Digits)
                If Math.Round(AccessDR("SSQtyOut2"), Users_Digits) <> 0 Then
                    SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(AccessDR("SSQtyOut2"), Users_Digits)
                End If
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet" & _
                                        " From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & _
                                        SWhere & SGroupBy & ") AS STable"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                SQtyOut.Text = "كمية المبيع : " & Math.Round(MyDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "قيمة المبيع : " & Math.Round(MyDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "كلفة المبيع : " & Math.Round(MyDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "قيمة الربح : " & Math.Round(MyDR("SSSolRet"), Users_Digits)
                If Math.Round(MyDR("SSQtyOut2"), Users_Digits) <> 0 Then
                    SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(MyDR("SSQtyOut2"), Users_Digits)
                End If
                MyDR.Close()
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs on every cell format and sets the grid-wide colours each time: violet rows alternating
    ''' with white.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Fills both type lists by permission. List1 shows only the permitted types, checked. List2
    ''' shows all types, checked only when permitted. Reading_Record uses the unchecked entries as
    ''' exclusions.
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
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub
    Private Sub FrmBAA66_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Windows.Forms.Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Dates are taken from Stock_F and the filter combos are filled while Is_SP is False. Is_SP is
    ''' set to True only just before the single initial refresh.
    ''' </summary>
    Private Sub FrmBAA66_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Add_List1()
        Call Read_Text(SalesMan, "Stock_F", "SalesMan")
        Call Read_Text(SColor, "Stock_B", "Color")
        Call Read_Text(Mensure, "Stock_B", "Mensure")
        Call Read_SGroup(SGroup)
        Call Read_Stock(SStock)
        Call Auto_Size()
        Is_SP = True
        Call Flex_Ref()
    End Sub
    Private Sub FrmBAA66_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT1.Clear()
        DT2.Clear()
        DT3.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P06_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are set before the print call, with the footer copying the current
        ' total labels.
        Header = "كشف الزبائن المجموعات - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        Footer = SQtyOut.Text & "    " & SSumOut.Text & "    " & SSumCost.Text & "    " & SSolRet.Text
        Call ClassPrinterA.Print_DataGridView(DG)
    End Sub

    ''' <summary>
    ''' Resets the date range through Get_Dates before refreshing.
    ''' </summary>
    Private Sub P07_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P07.Click
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Opens the detail form FrmANA2 for the record key in hidden column 0 of the current row. A
    ''' key of 0 opens nothing. Users_Check(10) chooses a modeless window over a modal one.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P08.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim Fm33 As New FrmANA2
        New_Edit(1) = P08.Enabled
        GSearch(2) = ""
        tCodeR = ""
        DG.Focus()
        Is_Save(1) = False
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        If T_NumRec = 0 Then Exit Sub
        If Users_Check(10) Then
            Fm33.Show(Me)
        Else
            Fm33.ShowDialog(Me)
        End If
    End Sub
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Rebuilds the grid's query from the fields last set by Flex_Ref, with the same WHERE, GROUP
    ''' BY and ORDER BY, and passes the result to the report printer.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P10.Click
        Dim DS As New DataSet
        Read_To_DataSet("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & _
                        SWhere & SGroupBy & " Order By Stock_F_G.Code, Stock_F_G.SGroup", "FrmIA63", DS)
        ClassReportA.Print_Crystal(DS, 83, True)
        DS.Clear()
    End Sub

    ''' <summary>
    ''' Passes the Code in column 1 of the current row to FrmIAA2 through tCode.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount <= 0 Then Exit Sub
        Dim Fm33 As New FrmIAA2
        DG.Focus()
        tCode = DG.Item(1, DG.CurrentRow.Index).Value
        If Users_Check(10) Then
            Fm33.Show(Me)
        Else
            Fm33.ShowDialog(Me)
        End If
    End Sub
    Private Sub Label5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label5.CheckedChanged
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' One handler serves all three grouping options, so a single option switch refreshes the grid.
    ''' </summary>
    Private Sub Option1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Option3.CheckedChanged, Option2.CheckedChanged, Option1.CheckedChanged
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' These refreshes are skipped while Load fills the controls, because Is_SP is False then.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        If Is_SP Then Call Flex_Ref()
    End Sub

    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, SStock.SelectedIndexChanged, SGroup.SelectedIndexChanged, Mensure.SelectedIndexChanged, SColor.SelectedIndexChanged, Pay.SelectedIndexChanged
        If Is_SP Then Call Flex_Ref()
    End Sub
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SalesMan.KeyDown, SCode.KeyDown, CCode.KeyDown, NumInv.KeyDown, SStock.KeyDown, SGroup.KeyDown, SColor.KeyDown, Mensure.KeyDown, FDate.KeyDown, TDate.KeyDown, Pay.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Return Then Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' F4, with the permission, opens the code picker seeded with the current text. On OK or Yes,
    ''' it copies column 1 of the picker's current row into the box. Return refreshes the grid.
    ''' </summary>
    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim Fm19 As New FrmALA2
            tCode = F_Code.Text
            tName = ""
            Dim A As Integer = Fm19.ShowDialog(Me)
            If A = Windows.Forms.DialogResult.OK Or A = Windows.Forms.DialogResult.Yes Then
                F_Code.Text = Fm19.DG.Item(1, Fm19.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Return Then
            Flex_Ref()
        End If
    End Sub

    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim Fm19 As New FrmALA2
            tCode = T_Code.Text
            tName = ""
            Dim A As Integer = Fm19.ShowDialog(Me)
            If A = Windows.Forms.DialogResult.OK Or A = Windows.Forms.DialogResult.Yes Then
                T_Code.Text = Fm19.DG.Item(1, Fm19.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Return Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' SuppressKeyPress stops the grid's own Enter handling, so the row used for the key is the one
    ''' the user pressed Enter on. The same open steps as P08_Click follow.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter And DG.RowCount > 0 Then
            Dim Fm33 As New FrmANA2
            e.SuppressKeyPress = True
            GSearch(2) = ""
            Is_Save(1) = False
            New_Edit(1) = P08.Enabled
            tCodeR = ""
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            If T_NumRec = 0 Then Exit Sub
            If Users_Check(10) Then
                Fm33.Show(Me)
            Else
                Fm33.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' A double click opens the detail form for the current row in the same way as the Enter key.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then
            Dim Fm33 As New FrmANA2
            GSearch(2) = ""
            Is_Save(1) = False
            New_Edit(1) = P08.Enabled
            tCodeR = ""
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            If T_NumRec = 0 Then Exit Sub
            If Users_Check(10) Then
                Fm33.Show(Me)
            Else
                Fm33.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' A left click with Shift held replaces List1 with the list returned by Change_CheckedListBox.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If (Windows.Forms.Control.ModifierKeys And Keys.Shift) <> 0 Then List1 = Change_CheckedListBox(List1)
        End If
    End Sub
End Class
