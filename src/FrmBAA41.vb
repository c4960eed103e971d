' Shows stock movement rows from the Stock_F_G view for a date range, narrowed by the search
' controls, with totals of quantities, values and profit beneath the grid. Every refresh goes
' through Flex_Ref, which asks Reading_Record for the WHERE clause, appends the dialog filter
' TSFilter, and runs the query on whichever of SQL Server, Access or MySQL DatabaseType names. It
' binds the result to DG and then runs a second aggregate query for the total labels. P10 switches
' between the detailed movement list, whose columns come from Get_Fields, and a serial view
' grouped by serial number with the remaining quantity. Load fills the lists and combos while
' Is_SP is False so their change events do not query, then refreshes once. Double-click or Enter
' on a detailed row opens the source document form through Open_Form.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmBAA41

    ''' <summary>
    ''' How much GroupBox1's width changed in the last resize; SizeChanged moves and widens the
    ''' other controls by this amount.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' Holds the detailed movement rows; Flex_Ref replaces it with a new table on each refresh.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' Holds the serial view rows; unlike DT it is cleared and reused rather than replaced.
    ''' </summary>
    Dim DT1 As New DataTable
    Dim Ok As Boolean = False
    ''' <summary>
    ''' Gate for the change handlers: while False, List1 and the combo boxes do not refresh, and
    ''' Reading_Record adds [Number] = 0. Load sets it True only after setup is done.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' The four ListBoxes are never shown; they are parallel lists, index for index, of field name,
    ''' width and two captions, filled by Get_Fields and applied to DG by Flex_Size_Caption.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    ''' <summary>
    ''' True for the serial view. P10 flips it, and P02, P04, P08, P11, Enter and double-click on
    ''' the grid do nothing while it is set.
    ''' </summary>
    Dim IsSerial As Boolean = False
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox

    ''' <summary>
    ''' Extra condition text from the filter dialog. It is appended straight after SWhere in every
    ''' query, so it has to continue that WHERE clause; empty means no extra filter.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' WHERE clause rebuilt by Reading_Record at the start of every Flex_Ref call.
    ''' </summary>
    Dim SWhere As String
    ''' <summary>
    ''' Passed to Read_Records in Get_Fields and spliced between [Number] and [Num] as the column
    ''' list of the detailed query.
    ''' </summary>
    Dim STable As String

    ''' <summary>
    ''' Escapes text for a single-quoted SQL literal by doubling each quote, so O'Neil becomes
    ''' O''Neil. On MySQL, where a backslash escapes inside literals, backslashes are doubled too,
    ''' so C:\a becomes C:\\a. Neither replacement produces the other's character, so their order
    ''' does not matter.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return Replace(S, "'", "''")
    End Function

    ''' <summary>
    ''' Builds the complete WHERE clause into SS from the form's controls, starting with the date
    ''' range and adding one And condition per active filter. Flex_Ref uses the result unchanged for
    ''' both the row query and the totals query, so each condition here affects the grid and the
    ''' total labels alike.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        'On Error Resume Next
        Dim I As Integer
        ' The date bounds are formatted with R_Date. Access needs # around date literals, while
        ' SQL Server and MySQL take quoted strings. Between includes both end dates.
        If DatabaseType = DBType.SqlServer Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If

        ' Every unchecked entry in List1 or List2 excludes its document type by NoInv. List2 holds
        ' each type and adds the ones whose check is False unchecked, so those types stay excluded
        ' even though List1 never lists them.
        For I = 0 To List1.Items.Count - 1
            If List1.GetItemChecked(I) = False Then SS = SS & " And [NoInv] <> '" & List1.Items(I) & "'"
        Next
        For I = 0 To List2.Items.Count - 1
            If List2.GetItemChecked(I) = False Then SS = SS & " And [NoInv] <> '" & List2.Items(I) & "'"
        Next

        ' Text boxes filter by substring. An empty box gives Like '%%', which matches every
        ' non-NULL value, so rows with NULL in that column still drop out. SCode matches code or
        ' name, CCode matches customer code or name, and NumInv matches invoice or order number.
        ' CodeInv 4 and 'نموذج صنع' rows are always left out, so Open_Form never receives them
        ' from this grid.
        SS = SS & " And ([Code] Like '%" & Sql_Text(SCode.Text) & "%' OR [Name] Like '%" & Sql_Text(SCode.Text) & "%') And (CCode Like '%" _
        & Sql_Text(CCode.Text) & "%' OR Customer Like '%" & Sql_Text(CCode.Text) & "%') And SalesMan Like '%" & Sql_Text(SalesMan.Text) & "%' And ([NumInv] Like '%" & Sql_Text(NumInv.Text) _
        & "%' Or [NumOrder] Like '%" & Sql_Text(NumInv.Text) & "%') And G_Name Like '%" & Sql_Text(BName.Text) & "%' And CodeInv <> 4 And NoInv <> 'نموذج صنع'"

        ' The item code range accepts either bound alone or both, and a box holding only blanks
        ' counts as empty. The bounds are compared as text, so '100' sorts before '20'.
        If Not (Trim(F_Code.Text) = "") And Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= '" & Sql_Text(F_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) = "" And Not (Trim(T_Code.Text) = "") Then
            SS = SS & " And G_Code <= '" & Sql_Text(T_Code.Text) & "'"
        ElseIf Not (Trim(F_Code.Text) = "") And Not (Trim(T_Code.Text) = "") Then
            SS = SS & " And G_Code >= '" & Sql_Text(F_Code.Text) & "' And G_Code <= '" & Sql_Text(T_Code.Text) & "'"
        End If

        ' Only the two listed Pay choices filter, each matching its Arabic and its English stored
        ' value. Any other text, including empty, leaves Pay unfiltered.
        If Pay.Text = "صالحة" Then
            SS = SS & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "تالفة" Then
            SS = SS & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If
        ' When Users_Check(34) is False, only rows with SP false are kept. SQL Server compares
        ' against the string 'False', the other engines against the boolean literal.
        If Users_Check(34) = False And DatabaseType = DBType.SqlServer Then
            SS = SS & " And [SP] = 'False'"
        ElseIf Users_Check(34) = False And Not DatabaseType = DBType.SqlServer Then
            SS = SS & " And [SP] = False"
        End If
        ' Combo filters match exactly and are skipped when empty.
        If Not SGroup.Text = "" Then SS = SS & " And [SGroup] = '" & Sql_Text(SGroup.Text) & "'"
        If Not SColor.Text = "" Then SS = SS & " And [Color] = '" & Sql_Text(SColor.Text) & "'"
        If Not Mensure.Text = "" Then SS = SS & " And [Mensure] = '" & Sql_Text(Mensure.Text) & "'"

        If Not SStock.Text = "" Then SS = SS & " And [Stock] = '" & Sql_Text(SStock.Text) & "'"

        ' While Is_SP is False, the rows are further limited to [Number] = 0.
        If Is_SP = False Then SS = SS & " And [Number] = 0"
        ' Applied last, so every condition above, all written with bracketed names, passes through
        ' Replace_MySql together.
        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)
    End Sub

    ''' <summary>
    ''' Rebuilds the four parallel lists that shape the detailed grid: Number first and Num last,
    ''' both with width 0 so they are hidden, and whatever Read_Records adds for 26 between them.
    ''' This order matches the SELECT in Flex_Ref. P04 and P11 rely on it by reading Number from
    ''' column 0 and Num from the last column.
    ''' </summary>
    Private Sub Get_Fields()
        'On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 26)

        Field_List.Items.Add("Num")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        Dim I As Integer

        ' The G_SolRet column is hidden by zero width when Users_CheckL(0) is False; S_Enabled
        ' hides the SumRet and NH labels under the same check.
        For I = 0 To Field_List.Items.Count - 1
            If Not Users_CheckL(0) And Field_List.Items(I) = "G_SolRet" Then Width_List.Items(I) = 0
        Next
    End Sub

    ''' <summary>
    ''' Loads the column lists, then fits the form inside the main window with a 20 pixel margin.
    ''' Changing Width and Height raises SizeChanged, which lays out the controls.
    ''' </summary>
    Private Sub Auto_Size()
        'On Error Resume Next
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub

    ''' <summary>
    ''' Lays out by difference rather than by absolute position. GroupBox1 is set to the form width
    ''' less 40, and Xi is how much that changed. Right-side labels and pickers move by Xi and the
    ''' wide boxes grow by Xi, so a form 100 pixels wider moves Label3 100 pixels right and makes DG
    ''' 100 wider. A second run at the same size gives Xi 0.
    ''' </summary>
    Private Sub FrmBAA41_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        'On Error Resume Next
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
        ' SGroup and SStock take F_Code's width and sit 125 pixels left of their labels. Pay and
        ' BName keep their left edge, and their labels move to 125 pixels right of them.
        SGroup.Width = F_Code.Width
        SGroup.Left = Label9.Left - 122 - 3
        Label8.Left = Label8.Left + Xi
        SStock.Width = F_Code.Width
        SStock.Left = Label8.Left - 122 - 3

        Pay.Width = F_Code.Width
        Label5.Left = Pay.Left + 122 + 3
        BName.Width = F_Code.Width
        Label12.Left = BName.Left + 122 + 3

        SubTotal.Width = SubTotal.Width + Xi

        ' DG fills the height left after the toolbar, filter group and totals strip, less 62.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        ' The six total labels share SubTotal's width in sixths, so 600 gives 100 each; any
        ' fraction is rounded when stored as the Integer width.
        TQtyIn.Width = SubTotal.Width / 6
        TQtyOut.Width = SubTotal.Width / 6
        SumIn.Width = SubTotal.Width / 6
        SumOut.Width = SubTotal.Width / 6
        SumRet.Width = SubTotal.Width / 6
        NH.Width = SubTotal.Width / 6
    End Sub

    ''' <summary>
    ''' Sets toolbar access after each load. With rows, P04, P06, P09 and P11 follow their
    ''' Users_CheckL entries; with an empty grid they are disabled. P08 is set again afterwards from
    ''' Users_CheckL(0) alone, so its final state does not depend on the row count. P10 and its
    ''' separator show only when Users_Check(11) is True.
    ''' </summary>
    Private Sub S_Enabled()
        'On Error Resume Next
        If DG.RowCount > 0 Then
            P04.Enabled = Users_CheckL(12)
            P06.Enabled = Users_CheckL(162)
            P09.Enabled = Users_CheckL(162)
            P11.Enabled = Users_CheckL(161)
        Else
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P11.Enabled = False
        End If

        P08.Enabled = Users_CheckL(0)
        NH.Visible = Users_CheckL(0)
        SumRet.Visible = Users_CheckL(0)

        P10.Visible = Users_Check(11)
        ToolStripSeparator6.Visible = Users_Check(11)
    End Sub

    ''' <summary>
    ''' Reloads the grid and the totals. SWhere is rebuilt from the controls on every call, and the
    ''' grid is unbound before the new table is attached. The command object created by the row
    ''' query is reused for the totals query, so the totals must run after one of the branches below
    ''' has created it for the current DatabaseType.
    ''' </summary>
    Private Sub Flex_Ref()
        'On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)

        DG.DataBindings.Clear()
        DG.DataMember = ""
        DT1.Clear()
        DG.ClearSelection()
        DG.DataSource = Nothing
        ' A fresh DT lets the detailed query bring its own column set after Get_Fields has changed
        ' it.
        DT = New DataTable

        ' The serial view groups rows by item, stock, group, colour, measure and serial, summing
        ' QtyIn minus QtyOut. Having keeps only groups with a positive balance: in 5 and out 5
        ' gives 0 and the serial is dropped, while in 5 and out 2 keeps it with 3. Rows with an
        ' empty serial are left out.
        If IsSerial = True Then
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd = New SqlCommand("SELECT [Stock], SGroup , [G_Code], [G_Name], [Type], [Color], [Mensure], [Serial], Sum([QtyIn] - [QtyOut]) AS QtyNow FROM Stock_F_G" & SWhere & TSFilter & " And [Serial] <> '' Group By [Type], [Stock], SGroup , [G_Code], [G_Name], [Color], [Mensure], [Serial] Having (Sum([QtyIn] - [QtyOut]) / 2) > 0 Order By [G_Code]", GSQLConnection)
                GDR = GSQLCmd.ExecuteReader()
                DT1.Load(GDR)
                DG.DataSource = DT1
                GDR.Close()
                S_Enabled()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd = New OleDbCommand("SELECT [Stock], SGroup , [G_Code], [G_Name], [Type], [Color], [Mensure], [Serial], Sum([QtyIn] - [QtyOut]) AS QtyNow FROM Stock_F_G" & SWhere & TSFilter & " And [Serial] <> '' Group By [Type], [Stock], SGroup , [G_Code], [G_Name], [Color], [Mensure], [Serial] Having (Sum([QtyIn] - [QtyOut]) / 2) > 0 Order By [G_Code]", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader()
                DT1.Load(AccessDR)
                DG.DataSource = DT1
                AccessDR.Close()
                S_Enabled()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd = New MySqlCommand("SELECT Stock, SGroup, G_Code, G_Name, Type, Color, Mensure, Serial, Sum(QtyIn - QtyOut) AS QtyNow FROM Stock_F_G" & SWhere & TSFilter & " And Serial <> '' Group By Type, Stock, SGroup, G_Code, G_Name, Color, Mensure, Serial Having (Sum(QtyIn - QtyOut) / 2) > 0 Order By G_Code", MySQLConnection)
                MyDR = MySQLCmd.ExecuteReader()
                DT1.Load(MyDR)
                DG.DataSource = DT1
                MyDR.Close()
                S_Enabled()
            End If
            ' Headers and widths are set by position, so they must follow the serial SELECT's
            ' order: Stock, SGroup, G_Code, G_Name, Type, Color, Mensure, Serial, QtyNow. G_Name
            ' fills the remaining width.
            DG.Columns(0).HeaderText = "المستودع"
            DG.Columns(1).HeaderText = "المجموعة"
            DG.Columns(2).HeaderText = "رمز المادة"
            DG.Columns(3).HeaderText = "إسم المادة"
            DG.Columns(4).HeaderText = "الوحدة"
            DG.Columns(5).HeaderText = "اللون"
            DG.Columns(6).HeaderText = "القياس"
            DG.Columns(7).HeaderText = "Serial No"
            DG.Columns(8).HeaderText = "الكمية المتبقية"

            DG.Columns(0).Width = 100
            DG.Columns(1).Width = 100
            DG.Columns(2).Width = 100
            DG.Columns(4).Width = 50
            DG.Columns(5).Width = 100
            DG.Columns(6).Width = 100
            DG.Columns(7).Width = 120
            DG.Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Else
            If DatabaseType = DBType.SqlServer Then
                ' Detailed rows are ordered by date, then Number, Num and TypeE.
                GSQLCmd = New SqlCommand("SELECT [Number], " & STable & ", [Num] FROM Stock_F_G" & SWhere & TSFilter & " Order By [Date], [Number], [Num], [TypeE]", GSQLConnection)
                GDR = GSQLCmd.ExecuteReader()
                DT.Load(GDR)
                DG.DataSource = DT
                GDR.Close()
                S_Enabled()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd = New OleDbCommand("SELECT [Number], " & STable & ", [Num] FROM Stock_F_G" & SWhere & TSFilter & " Order By [Date], [Number], [Num], [TypeE]", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader()
                DT.Load(AccessDR)
                DG.DataSource = DT
                AccessDR.Close()
                S_Enabled()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd = New MySqlCommand("SELECT Number, " & STable & ", Num FROM Stock_F_G" & SWhere & TSFilter & " Order By Date, Number, Num, TypeE", MySQLConnection)
                MyDR = MySQLCmd.ExecuteReader()
                DT.Load(MyDR)
                DG.DataSource = DT
                MyDR.Close()
                S_Enabled()
            End If

            ' Captions and widths come from the lists Get_Fields built, matched to the columns by
            ' position. When Users_Check(11) is False, column 17 is shown at display position 4;
            ' P10 is hidden under the same check.
            Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
            If Not Users_Check(11) Then DG.Columns(17).DisplayIndex = 4
        End If

        ' The totals are reset first, so an empty grid shows zeros and the totals query is
        ' skipped. A grid of corrections alone gives NULL sums, and the zeros stay.
        TQtyIn.Text = "مجموع المشتريات : 0"
        SumIn.Text = "قيمة المشتريات : 0"

        TQtyOut.Text = "مجموع المبيعات : 0"
        SumOut.Text = "قيمة المبيعات : 0"

        SumRet.Text = "قيمة الربح : 0"
        NH.Text = "نسبة الربح : 0"

        ' The totals use SWhere and TSFilter without the Serial condition. In the serial view they
        ' therefore still cover all the filtered movement rows, less the 'تصحيح' rows.
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                ' Users_Check(33) decides whether each value is multiplied or divided by SolM:
                ' with GG_Total 100 and SolM 4, a row adds 400 or 25. TotalIn sums rows with
                ' QtyOut 0 and TotalOut sums rows with QtyIn 0, both skipping CodeInv 7. A row
                ' with both quantities 0 counts in both.
                If Users_Check(33) Then
                    GSQLCmd.CommandText = "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SumRet, Sum(CASE WHEN [QtyOut] = 0 And CodeInv <> 7 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 And CodeInv <> 7 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalOut From Stock_F_G" & SWhere & TSFilter & " And [NoInv] <> 'تصحيح'"
                Else
                    GSQLCmd.CommandText = "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SumRet, Sum(CASE WHEN [QtyOut] = 0 And CodeInv <> 7 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 And CodeInv <> 7 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalOut From Stock_F_G" & SWhere & TSFilter & " And [NoInv] <> 'تصحيح'"
                End If

                GDR = GSQLCmd.ExecuteReader()
                GDR.Read()

                ' Only SQtyIn is checked for NULL. When it has a value, the five amount labels and
                ' NH are all filled, rounded to Users_Digits places.
                If Not IsDBNull(GDR("SQtyIn")) Then
                    TQtyIn.Text = "مجموع المشتريات : " & Math.Round(GDR("SQtyIn"), Users_Digits)
                    SumIn.Text = "قيمة المشتريات : " & Math.Round(GDR("TotalIn"), Users_Digits)
                    TQtyOut.Text = "مجموع المبيعات : " & Math.Round(GDR("SQtyOut"), Users_Digits)
                    SumOut.Text = "قيمة المبيعات : " & Math.Round(GDR("TotalOut"), Users_Digits)
                    SumRet.Text = "قيمة الربح : " & Math.Round(GDR("SumRet"), Users_Digits)
                    ' The ratio is profit over TotalOut less profit. TotalOut 1200 and SumRet 200
                    ' give 1200 / 1000 - 1 = 0.2, shown as 20 %. When the difference is 0, the
                    ' label shows 0 instead of dividing by zero.
                    If Not GDR("TotalOut") - GDR("SumRet") = 0 Then
                        NH.Text = "نسبة الربح : " & Math.Round(((GDR("TotalOut") / (GDR("TotalOut") - GDR("SumRet"))) - 1) * 100, Users_Digits) & " %"
                    Else
                        NH.Text = "نسبة الربح : 0"
                    End If
                End If
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                ' Same totals as the SQL Server branch, with IIf in place of CASE, which Access
                ' SQL lacks.
                If Users_Check(33) Then
                    AccessCmd.CommandText = "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0 And CodeInv <> 7, [GG_Total] * [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [GG_Total] * [SolM], 0)) AS TotalOut From Stock_F_G" & SWhere & TSFilter & " And [NoInv] <> 'تصحيح'"
                Else
                    AccessCmd.CommandText = "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0 And CodeInv <> 7, [GG_Total] / [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [GG_Total] / [SolM], 0)) AS TotalOut From Stock_F_G" & SWhere & TSFilter & " And [NoInv] <> 'تصحيح'"
                End If
                AccessDR = AccessCmd.ExecuteReader()
                AccessDR.Read()
                If Not IsDBNull(AccessDR("SQtyIn")) Then
                    TQtyIn.Text = "مجموع المشتريات : " & Math.Round(AccessDR("SQtyIn"), Users_Digits)
                    SumIn.Text = "قيمة المشتريات : " & Math.Round(AccessDR("TotalIn"), Users_Digits)
                    TQtyOut.Text = "مجموع المبيعات : " & Math.Round(AccessDR("SQtyOut"), Users_Digits)
                    SumOut.Text = "قيمة المبيعات : " & Math.Round(AccessDR("TotalOut"), Users_Digits)
                    SumRet.Text = "قيمة الربح : " & Math.Round(AccessDR("SumRet"), Users_Digits)
                    If Not AccessDR("TotalOut") - AccessDR("SumRet") = 0 Then
                        NH.Text = "نسبة الربح : " & Math.Round(((AccessDR("TotalOut") / (AccessDR("TotalOut") - AccessDR("SumRet"))) - 1) * 100, Users_Digits) & " %"
                    Else
                        NH.Text = "نسبة الربح : 0"
                    End If
                End If
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                ' Same totals written without brackets; MySQL takes CASE like SQL Server.
                If Users_Check(33) Then
                    MySQLCmd.CommandText = "Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet * SolM) AS SumRet, Sum(CASE WHEN QtyOut = 0 And CodeInv <> 7 THEN GG_Total * SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 And CodeInv <> 7 THEN GG_Total * SolM ELSE 0 END) AS TotalOut From Stock_F_G" & SWhere & TSFilter & " And NoInv <> 'تصحيح'"
                Else
                    MySQLCmd.CommandText = "Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet / SolM) AS SumRet, Sum(CASE WHEN QtyOut = 0 And CodeInv <> 7 THEN GG_Total / SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 And CodeInv <> 7 THEN GG_Total / SolM ELSE 0 END) AS TotalOut From Stock_F_G" & SWhere & TSFilter & " And NoInv <> 'تصحيح'"
                End If
                MyDR = MySQLCmd.ExecuteReader()
                MyDR.Read()

                If Not IsDBNull(MyDR("SQtyIn")) Then
                    TQtyIn.Text = "مجموع المشتريات : " & Math.Round(MyDR("SQtyIn"), Users_Digits)
                    SumIn.Text = "قيمة المشتريات : " & Math.Round(MyDR("TotalIn"), Users_Digits)
                    TQtyOut.Text = "مجموع المبيعات : " & Math.Round(MyDR("SQtyOut"), Users_Digits)
                    SumOut.Text = "قيمة المبيعات : " & Math.Round(MyDR("TotalOut"), Users_Digits)
                    SumRet.Text = "قيمة الربح : " & Math.Round(MyDR("SumRet"), Users_Digits)
                    If Not MyDR("TotalOut") - MyDR("SumRet") = 0 Then
                        NH.Text = "نسبة الربح : " & Math.Round(((MyDR("TotalOut") / (MyDR("TotalOut") - MyDR("SumRet"))) - 1) * 100, Users_Digits) & " %"
                    Else
                        NH.Text = "نسبة الربح : 0"
                    End If
                End If
                MyDR.Close()
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Resets the row colours on every formatting event, so rows alternate violet and white
    ''' whatever the designer set.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Fills the two document-type lists from Users_CheckL and Users_EmpChk. List1 gets only the
    ''' types whose entry is True, all checked. List2 gets every type, checked only when its entry
    ''' is True. Item texts are compared with NoInv in Reading_Record, so they must match the stored
    ''' text exactly.
    ''' </summary>
    Private Sub Add_List1()
        'On Error Resume Next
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

        If Users_CheckL(51) Then
            List1.Items.Add("إدخال", True)
            List2.Items.Add("إدخال", True)
        Else
            List2.Items.Add("إدخال", False)
        End If

        If Users_CheckL(101) Then
            List1.Items.Add("نقاط البيع", True)
            List2.Items.Add("نقاط البيع", True)
        Else
            List2.Items.Add("نقاط البيع", False)
        End If

        ' Users_CheckL(81) governs all three of these types together, as Users_CheckL(61) does the
        ' first two and Users_CheckL(121) the last two.
        If Users_CheckL(81) Then
            List1.Items.Add("تجميع", True)
            List1.Items.Add("تفكيك", True)
            List1.Items.Add("تصحيح", True)
            List2.Items.Add("تجميع", True)
            List2.Items.Add("تفكيك", True)
            List2.Items.Add("تصحيح", True)
        Else
            List2.Items.Add("تجميع", False)
            List2.Items.Add("تفكيك", False)
            List2.Items.Add("تصحيح", False)
        End If

        If Users_CheckL(91) Then
            List1.Items.Add("مناقلة", True)
            List2.Items.Add("مناقلة", True)
        Else
            List2.Items.Add("مناقلة", False)
        End If

        If Users_CheckL(121) Then
            List1.Items.Add("تحميل", True)
            List1.Items.Add("تفريغ", True)
            List2.Items.Add("تحميل", True)
            List2.Items.Add("تفريغ", True)
        Else
            List2.Items.Add("تحميل", False)
            List2.Items.Add("تفريغ", False)
        End If

        ' Selecting index 0 raises SelectedValueChanged, but Load calls this while Is_SP is False,
        ' so no query runs. A user with none of the rights above gets an empty List1.
        If List1.Items.Count > 0 Then List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' F5 reruns the query with the current control values, since Flex_Ref rebuilds SWhere each
    ''' time.
    ''' </summary>
    Private Sub FrmBAA41_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Order matters here. Is_SP is held False while dates, lists and combos are filled, so their
    ''' change events do not query. TSFilter is then emptied and Auto_Size builds the column lists
    ''' Flex_Ref needs. Only then is Is_SP set True and a single refresh run.
    ''' </summary>
    Private Sub FrmBAA41_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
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

    Private Sub FrmBAA41_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
        DT1.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Works in the detailed view only. T_NumRec is set to 26, the same value Get_Fields passes to
    ''' Read_Records, before FrmFilterA opens. When PassGo comes back True, SFilter becomes TSFilter
    ''' and the grid reloads.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        If IsSerial = True Then
        Else
            T_NumRec = 26

            FrmFilterA.ShowDialog(Me)
            If PassGo = True Then
                TSFilter = SFilter
                Flex_Ref()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the selected grid line by Number from column 0 and Num from the last column, stores
    ''' its G_NumCode in T_NumRec and opens FrmANA6. When no row matches, T_NumRec keeps its earlier
    ''' value. Users_Check(10) chooses a modeless window over a modal one, as for every document
    ''' form opened here.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        'On Error Resume Next
        If IsSerial = True Then Return
        If DG.RowCount = 0 Then Exit Sub
        Dim Obj As New FrmANA6
        DG.Focus()

        ' Copies P04.Enabled, which S_Enabled set from Users_CheckL(12) while the grid had rows.
        New_Edit(3) = P04.Enabled
        GSearch(1) = ""

        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value) & " And [Num] = " & Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            GDR = GSQLCmd.ExecuteReader()
            GDR.Read()
            If GDR.HasRows Then
                T_NumRec = GDR("G_NumCode")
            End If
            GDR.Close()
            Is_Save(3) = False
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value) & " And [Num] = " & Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            AccessDR = AccessCmd.ExecuteReader()
            AccessDR.Read()
            If AccessDR.HasRows Then
                T_NumRec = AccessDR("G_NumCode")
            End If
            AccessDR.Close()
            Is_Save(3) = False
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_F_G Where Number = " & Val(DG(0, DG.CurrentRow.Index).Value) & " And Num = " & Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            MyDR = MySQLCmd.ExecuteReader()
            MyDR.Read()
            If MyDR.HasRows Then
                T_NumRec = MyDR("G_NumCode")
            End If
            MyDR.Close()
            Is_Save(3) = False
        End If

        If Users_Check(10) Then
            Obj.Show(Me)
        Else
            Obj.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Sets the shared Header and Footer before printing DG; the footer joins the six total labels
    ''' as they are currently shown.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "الحركة اليومية للمواد - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        Footer = TQtyIn.Text & "    " & SumIn.Text & "    " & TQtyOut.Text & "    " & SumOut.Text & "    " & SumRet.Text & "    " & NH.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub

    ''' <summary>
    ''' Resets the date range the same way Load does, then reloads.
    ''' </summary>
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Opens FrmFixedA with T_NumRec 26. On PassGo, Get_Fields rebuilds the lists before the
    ''' refresh, so the SELECT and the captions agree.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        If IsSerial = True Then
        Else
            T_NumRec = 26
            FrmFixedA.ShowDialog(Me)
            If PassGo = True Then
                Get_Fields()
                Flex_Ref()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hands the grid itself to ExpExcelA before showing it.
    ''' </summary>
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Switches between the detailed and the serial view and reloads; the two views fill different
    ''' tables, DT and DT1.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        If IsSerial = True Then
            IsSerial = False
        Else
            IsSerial = True
        End If
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Like P04, this locates the row by Number and Num. It then passes the row's G_Code and SGroup
    ''' through tCode and tGroup to FrmBAA44, with tColor and tMensure emptied. If nothing matches,
    ''' tCode and tGroup keep their earlier values.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        'On Error Resume Next
        If IsSerial = True Then Return
        If DG.RowCount = 0 Then Exit Sub
        Dim Obj As New FrmBAA44
        DG.Focus()

        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value) & " And [Num] = " & Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            GDR = GSQLCmd.ExecuteReader()
            GDR.Read()
            If GDR.HasRows Then
                tCode = GDR("G_Code")
                tGroup = GDR("SGroup")
            End If
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value) & " And [Num] = " & Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            AccessDR = AccessCmd.ExecuteReader()
            AccessDR.Read()
            If AccessDR.HasRows Then
                tCode = AccessDR("G_Code")
                tGroup = AccessDR("SGroup")
            End If
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_F_G Where Number = " & Val(DG(0, DG.CurrentRow.Index).Value) & " And Num = " & Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            MyDR = MySQLCmd.ExecuteReader()
            MyDR.Read()
            If MyDR.HasRows Then
                tCode = MyDR("G_Code")
                tGroup = MyDR("SGroup")
            End If
            MyDR.Close()
        End If

        tColor = ""
        tMensure = ""
        If Users_Check(10) Then
            Obj.Show(Me)
        Else
            Obj.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Refreshes on a new List1 selection once Is_SP is True.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        If Is_SP = False Then Exit Sub
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' One handler serves all the filter combo boxes: any selection change reloads, except during
    ''' Load.
    ''' </summary>
    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, SColor.SelectedIndexChanged, SGroup.SelectedIndexChanged, SStock.SelectedIndexChanged, Pay.SelectedIndexChanged, Mensure.SelectedIndexChanged
        If Is_SP = False Then Exit Sub
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Enter in any of these controls reloads; unlike the selection handlers, these have no Is_SP
    ''' check.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown, FDate.KeyDown, BName.KeyDown, TDate.KeyDown, SalesMan.KeyDown, SColor.KeyDown, Mensure.KeyDown, SGroup.KeyDown, SStock.KeyDown, Pay.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' When Users_EmpChk(11) is True, F4 opens FrmALA2 with the typed text in tName and an empty
    ''' tCode. On OK or Yes, column 2 of its selected row replaces SCode. The grid does not reload
    ''' until Enter is pressed.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        'On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim Obj As New FrmALA2
            tName = SCode.Text
            tCode = ""

            Select Case Obj.ShowDialog(Me)
                Case DialogResult.OK, DialogResult.Yes
                    SCode.Text = Obj.DG(2, Obj.DG.CurrentRow.Index).Value
            End Select
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' F4 opens FrmALA6 with the typed code in tCode and the current SGroup in tGroup. On OK or
    ''' Yes, column 1 of the chosen row becomes the lower bound of the code range.
    ''' </summary>
    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        'On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim Obj As New FrmALA6
            tCode = F_Code.Text
            tName = ""
            tGroup = SGroup.Text

            Select Case Obj.ShowDialog(Me)
                Case DialogResult.OK, DialogResult.Yes
                    F_Code.Text = Obj.DG(1, Obj.DG.CurrentRow.Index).Value
            End Select
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as F_Code, filling the upper bound of the code range.
    ''' </summary>
    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        'On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim Obj As New FrmALA6
            tCode = T_Code.Text
            tName = ""
            tGroup = SGroup.Text

            Select Case Obj.ShowDialog(Me)
                Case DialogResult.OK, DialogResult.Yes
                    T_Code.Text = Obj.DG(1, Obj.DG.CurrentRow.Index).Value
            End Select
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' In the serial view the method returns before SuppressKeyPress is set, so Enter keeps its
    ''' normal grid behaviour there.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' SuppressKeyPress stops the grid from also moving to the next row.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            If IsSerial = True Then Return
            e.SuppressKeyPress = True
            Open_Form()
        End If
    End Sub

    ''' <summary>
    ''' Double-click opens the source document in the detailed view only.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If IsSerial = True Then
        ElseIf DG.RowCount > 0 Then
            Open_Form()
        End If
    End Sub

    ''' <summary>
    ''' Looks up the selected line by Number alone and copies NoInv, CodeInv and Number into the
    ''' shared tNoInv, tNumInv and T_NumRec. It then chooses a form from CodeInv and, within a code,
    ''' from NoInv. If no row matches, the three shared values keep their previous contents and the
    ''' choice below uses them.
    ''' </summary>
    Private Sub Open_Form()
        'On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value)
            GDR = GSQLCmd.ExecuteReader()
            GDR.Read()
            If GDR.HasRows Then
                tNoInv = GDR("NoInv")
                tNumInv = GDR("CodeInv")
                T_NumRec = GDR("Number")
            End If
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value)
            AccessDR = AccessCmd.ExecuteReader()
            AccessDR.Read()
            If AccessDR.HasRows Then
                tNoInv = AccessDR("NoInv")
                tNumInv = AccessDR("CodeInv")
                T_NumRec = AccessDR("Number")
            End If
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_F_G Where Number = " & Val(DG(0, DG.CurrentRow.Index).Value)
            MyDR = MySQLCmd.ExecuteReader()
            MyDR.Read()
            If MyDR.HasRows Then
                tNoInv = MyDR("NoInv")
                tNumInv = MyDR("CodeInv")
                T_NumRec = MyDR("Number")
            End If
            MyDR.Close()
        End If

        ' Codes 0 and 2 open a form only for the listed NoInv texts, and code 7 opens FrmSNA41 for
        ' 'مناقلة' and FrmSNA42 for anything else. Codes not listed open nothing. Each branch that
        ' opens a form first sets its New_Edit slot from a Users_CheckL or Users_EmpChk entry.
        Select Case tNumInv
            Case 0
                If tNoInv = "مبيعات" Then
                    Dim Obj As New FrmSNA11
                    New_Edit(9) = Users_CheckL(62)
                    Is_Save(9) = False
                    ' Only the code 0 and code 2 branches clear GSearch(3) before opening.
                    GSearch(3) = ""
                    If Users_Check(10) Then
                        Obj.Show(Me)
                    Else
                        Obj.ShowDialog(Me)
                    End If
                ElseIf tNoInv = "مر.مبيعات" Then
                    Dim Obj As New FrmSNA12
                    New_Edit(10) = Users_CheckL(62)
                    Is_Save(10) = False
                    GSearch(3) = ""
                    If Users_Check(10) Then
                        Obj.Show(Me)
                    Else
                        Obj.ShowDialog(Me)
                    End If
                End If
            Case 2
                If tNoInv = "إخراج" Then
                    Dim Obj As New FrmSNA13
                    New_Edit(11) = Users_CheckL(72)
                    Is_Save(11) = False
                    GSearch(3) = ""
                    If Users_Check(10) Then
                        Obj.Show(Me)
                    Else
                        Obj.ShowDialog(Me)
                    End If
                ElseIf tNoInv = "إدخال" Then
                    Dim Obj As New FrmSNA14
                    New_Edit(13) = Users_CheckL(52)
                    Is_Save(13) = False
                    GSearch(3) = ""
                    If Users_Check(10) Then
                        Obj.Show(Me)
                    Else
                        Obj.ShowDialog(Me)
                    End If
                ElseIf tNoInv = "مر.إخراج" Then
                    Dim Obj As New FrmSNA15
                    New_Edit(19) = Users_EmpChk(32)
                    Is_Save(19) = False
                    GSearch(3) = ""
                    If Users_Check(10) Then
                        Obj.Show(Me)
                    Else
                        Obj.ShowDialog(Me)
                    End If
                End If
            Case 6
                Dim Obj As New FrmSNA3
                Is_Save(15) = False
                New_Edit(15) = Users_CheckL(82)
                If Users_Check(10) Then
                    Obj.Show(Me)
                Else
                    Obj.ShowDialog(Me)
                End If
            Case 7
                If tNoInv = "مناقلة" Then
                    Dim Obj As New FrmSNA41
                    Is_Save(16) = False
                    New_Edit(16) = Users_CheckL(92)
                    If Users_Check(10) Then
                        Obj.Show(Me)
                    Else
                        Obj.ShowDialog(Me)
                    End If
                Else
                    Dim Obj As New FrmSNA42
                    Is_Save(20) = False
                    New_Edit(20) = Users_CheckL(122)
                    If Users_Check(10) Then
                        Obj.Show(Me)
                    Else
                        Obj.ShowDialog(Me)
                    End If
                End If
            ' Users_EmpChk(100) picks between FrmSNA21 and FrmSNA22; no Is_Save slot is reset in
            ' this branch.
            Case 8
                New_Edit(18) = Users_CheckL(102)
                If Users_EmpChk(100) = False Then
                    Dim Obj As New FrmSNA21
                    If Users_Check(10) Then
                        Obj.Show(Me)
                    Else
                        Obj.ShowDialog(Me)
                    End If
                Else
                    Dim Obj As New FrmSNA22
                    If Users_Check(10) Then
                        Obj.Show(Me)
                    Else
                        Obj.ShowDialog(Me)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' MyBase.OnMouseDown first raises the form's own MouseDown with these arguments. A left click
    ''' with Shift held then passes List1 to Change_CheckedListBox and stores what it returns back
    ''' in List1.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then
            If (ModifierKeys And Keys.Shift) <> 0 Then List1 = Change_CheckedListBox(List1)
        End If
    End Sub
End Class
