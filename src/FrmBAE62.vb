' Builds and shows a grouped report of product movement between two dates from the Stock_F_G view,
' with totals underneath. The Load handler fills the filter controls, loads the column list and
' sizes the form, then calls Flex_Ref. Flex_Ref asks Reading_Record for the WHERE clause, whose
' user-typed values are queued in SParams through Add_Param. It then builds the SELECT, binds the
' queued values with Load_Params, fills the grid and runs a second SUM query over the same rows.
' Later filter changes, key presses and checkbox toggles call Flex_Ref again, but only once Is_SP
' is True.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Public Class FrmBAE62
    ''' <summary>
    ''' Holds the change in GroupBox1's width during one SizeChanged call; each control is moved or
    ''' widened by it.
    ''' </summary>
    Dim Xi As Integer
    Dim DT As New DataTable
    Dim Ok As Boolean = False
    ''' <summary>
    ''' False while Load fills the combo boxes so their change events skip Flex_Ref. Reading_Record
    ''' also reads it and adds a G_NumCode = 0 filter while it is False.
    ''' </summary>
    Dim Is_SP As Boolean = False
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox

    ''' <summary>
    ''' Extra condition text from FrmFilterE, appended straight after the Having clause.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' STable is given to Read_Records in Get_Fields and later used as the SELECT column list.
    ''' SWhere receives the clause built by Reading_Record.
    ''' </summary>
    Dim SWhere, STable As String
    Dim S1, S2 As String
    ''' <summary>
    ''' Values for the placeholders in the current query, in the order they appear in the SQL text.
    ''' Reading_Record clears it on each refresh.
    ''' </summary>
    Dim SParams As New System.Collections.Generic.List(Of String)

    Private Function Add_Param(ByVal Value As String) As String
        SParams.Add(Value)
        If DatabaseType = DBType.Access Then Return "?"
        Return "@P" & (SParams.Count - 1)
    End Function
    Private Sub Load_Params(ByVal Cmd As System.Data.Common.DbCommand)
        Cmd.Parameters.Clear()
        For I As Integer = 0 To SParams.Count - 1
            Dim Prm As System.Data.Common.DbParameter = Cmd.CreateParameter()
            Prm.ParameterName = "@P" & I
            Prm.Value = SParams(I)
            Cmd.Parameters.Add(Prm)
        Next
    End Sub

    ''' <summary>
    ''' Builds the WHERE clause into SS. Dates are written as literals in each engine's syntax, with
    ''' # delimiters for Access. Typed text goes through parameters.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        Dim II, I As Integer
        ' Placeholder numbering restarts at @P0 for every refresh.
        SParams.Clear()
        If DatabaseType = DBType.SqlServer Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & _
                Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & _
                Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & _
                Format(TDate.Value, R_Date) & "'"
        End If

        ' List1 holds only the document types the user has rights to. List2 holds all of them,
        ' with the types the user lacks rights to left unchecked. Every unchecked entry in either
        ' list adds one exclusion. For example, a user without right 71 gets "Products Out"
        ' unchecked in List2, which adds And [NoInvE] <> 'Products Out'.
        For II = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(II) Then SS = SS & " And [NoInvE] <> '" & List1.Items(II) & "'"
        Next
        For I = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(I) Then SS = SS & " And [NoInvE] <> '" & List2.Items(I) & "'"
        Next

        ' An empty box yields the pattern "%%", which matches any non-null value, so an empty text
        ' box adds no real filter. Code and name share one search box, and so do customer code and
        ' name, and invoice and order number. Each pair therefore queues the same value twice.
        SS = SS & " And ([Code] Like " & Add_Param("%" & SCode.Text & "%") & " OR [Name] Like " & Add_Param("%" & SCode.Text & "%") & _
                ") And (CCode Like " & Add_Param("%" & CCode.Text & "%") & " OR Customer Like " & Add_Param("%" & CCode.Text & "%") & _
                ") And SalesMan Like " & Add_Param("%" & SalesMan.Text & "%") & " And ([NumInv] Like " & Add_Param("%" & NumInv.Text & "%") & _
                " Or [NumOrder] Like " & Add_Param("%" & NumInv.Text & "%") & ") And G_Name Like " & Add_Param("%" & BName.Text & "%") & _
                " And CodeInv <> 4 And NoInv <> 'نموذج صنع' And [NoInv] <> 'تصحيح'"
        SS = SS + " And [SGroup] <> '*'"

        ' Gives an open or closed range on G_Code. Only a From value gives >= From, only a To
        ' value gives <= To, and both give From to To inclusive. The comparison uses the typed
        ' strings as parameters.
        If Trim$(F_Code.Text) <> "" And Trim$(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= " & Add_Param(F_Code.Text)
        ElseIf Trim$(F_Code.Text) = "" And Trim$(T_Code.Text) <> "" Then
            SS = SS & " And G_Code <= " & Add_Param(T_Code.Text)
        ElseIf Trim$(F_Code.Text) <> "" And Trim$(T_Code.Text) <> "" Then
            SS = SS & " And G_Code >= " & Add_Param(F_Code.Text) & " And G_Code <= " & Add_Param(T_Code.Text)
        End If

        If Pay.Text = "Valid" Then
            ' Accepts either of two stored spellings for each Pay state.
            SS = SS & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "InValid" Then
            SS = SS & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If

        ' Without right 34, rows flagged SP are hidden. SQL Server compares the flag to the text
        ' 'False', while the other engines use the boolean literal.
        If Not Users_Check(34) And DatabaseType = DBType.SqlServer Then
            SS = SS & " And [SP] = 'False'"
        ElseIf Not Users_Check(34) And DatabaseType <> DBType.SqlServer Then
            SS = SS & " And [SP] = False"
        End If
        If SGroup.Text <> "" Then
            SS = SS & " And [SGroup] = " & Add_Param(SGroup.Text)
        End If
        If SColor.Text <> "" Then
            SS = SS & " And [Color] = " & Add_Param(SColor.Text)
        End If
        If Mensure.Text <> "" Then
            SS = SS & " And [Mensure] = " & Add_Param(Mensure.Text)
        End If
        If SStock.Text <> "" Then
            SS = SS & " And [Stock] = " & Add_Param(SStock.Text)
        End If
        If Not Is_SP Then SS = SS & " And [G_NumCode] = 0"
        ' The MySQL text goes through Replace_MySql, as the SELECT and ORDER parts do later in
        ' Flex_Ref.
        If DatabaseType = DBType.MySQL Then
            SS = Replace_MySql(SS)
        End If
    End Sub
    ''' <summary>
    ''' Reloads the column names, two caption lists and widths for report 140. A width of 0 hides a
    ''' column from users without the matching right, or when its checkbox is cleared.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 140)
        ' G_NumCode is added as the last column with zero width. This matches the [G_NumCode] that
        ' Flex_Ref selects last, so the row-opening handlers can read the record number from the
        ' last grid column.
        Field_List.Items.Add("G_NumCode") : Width_List.Items.Add("0")
        Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        Dim I As Integer
        For I = 0 To Field_List.Items.Count - 1
            If Not Users_CheckL(17) And Field_List.Items(I) = "SumIn1" Then Width_List.Items(I) = 0
            If Not Users_CheckL(17) And Field_List.Items(I) = "SumIn2" Then Width_List.Items(I) = 0
            If Not Users_CheckL(17) And Field_List.Items(I) = "SumIn3" Then Width_List.Items(I) = 0
            If Not Users_CheckL(18) And Field_List.Items(I) = "SumOut" Then Width_List.Items(I) = 0
            If Not Users_CheckL(0) And Field_List.Items(I) = "SG_SolRet" Then Width_List.Items(I) = 0

            If Not Users_Check(11) And Field_List.Items(I) = "Type" Then Width_List.Items(I) = 0
            If Not Label8.Checked And Field_List.Items(I) = "Stock" Then Width_List.Items(I) = 0
            If Not Label7.Checked And Field_List.Items(I) = "Mensure" Then Width_List.Items(I) = 0
            If Not Label15.Checked And Field_List.Items(I) = "Color" Then Width_List.Items(I) = 0
            If Not Label5.Checked And Field_List.Items(I) = "Pay" Then Width_List.Items(I) = 0
        Next
    End Sub
    ''' <summary>
    ''' Get_Fields runs here, before the form is placed at 20,20 and sized from FrmMain.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Me.Top = 20 : Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    Private Sub FrmBAE62_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        ' Xi becomes the new width minus the old one. For example, 800 growing to 900 gives Xi =
        ' 100, so DG widens by 100 and the right-hand controls shift 100 to the right.
        GroupBox1.Width = Me.Width - 40 : Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi : List1.Left = List1.Left + Xi : List2.Left = List2.Left + Xi
        Label14.Left = Label14.Left + Xi
        Text1.Left = Text1.Left + Xi
        Label10.Left = Label10.Left + Xi : F_Code.Left = F_Code.Left + Xi
        Label13.Left = Label13.Left + Xi : T_Code.Left = T_Code.Left + Xi : Label7.Left = Label7.Left + Xi
        Mensure.Left = Mensure.Left + Xi : Label15.Left = Label15.Left + Xi : SColor.Left = SColor.Left + Xi
        SCode.Width = SCode.Width + Xi : CCode.Width = CCode.Width + Xi
        SGroup.Width = F_Code.Width
        Pay.Width = F_Code.Width : Pay.Left = CCode.Right - Pay.Width
        Label5.Left = Pay.Left - Label5.Width - 6
        SStock.Width = F_Code.Width
        BName.Width = F_Code.Width : BName.Left = CCode.Right - Pay.Width
        Label12.Left = Pay.Left - Label12.Width - 3

        SubTotal.Width = SubTotal.Width + Xi
        ' The grid takes the height left over after the toolbar, the filter group, the totals
        ' strip and a 62-pixel margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' Five total labels share the SubTotal width equally.
        SumIn1.Width = SubTotal.Width / 5
        SumIn2.Width = SubTotal.Width / 5 : SumIn3.Width = SubTotal.Width / 5
        SumOut.Width = SubTotal.Width / 5 : SG_SolRet.Width = SubTotal.Width / 5
    End Sub
    ''' <summary>
    ''' Row-dependent buttons are enabled only when the grid has rows and the user has the right.
    ''' P08 is set after the If, so its state depends only on right 0.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P04.Enabled = Users_CheckL(12)
            P06.Enabled = Users_CheckL(166)
            P09.Enabled = Users_CheckL(166)
            P10.Enabled = Users_CheckL(166)
            P11.Enabled = Users_CheckL(161)
        Else
            P04.Enabled = False : P06.Enabled = False : P08.Enabled = False : P09.Enabled = False : P10.Enabled = False
            P11.Enabled = False
        End If
        P08.Enabled = Users_CheckL(0)
        SumIn1.Visible = Users_CheckL(17) : SumIn2.Visible = Users_CheckL(17) : SumIn3.Visible = Users_CheckL(17) : SumOut.Visible = Users_CheckL(18)
        SG_SolRet.Visible = Users_CheckL(0)
    End Sub
    ''' <summary>
    ''' Rebuilds the WHERE clause and SELECT and refills the grid. It then fills the five total
    ''' labels from a SUM over the same grouped query.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)

        ' The old binding is dropped and a fresh DataTable is made, so old columns do not mix with
        ' the new result.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT = New DataTable

        ' A column whose checkbox is cleared is wrapped in Max(...) so it can be left out of GROUP
        ' BY. Rows that differ only in that column then merge into one. The space written before
        ' the comma means the new text no longer contains "Stock, ", so a second refresh without
        ' Get_Fields does not wrap it twice.
        If Not Users_Check(11) Then
            STable = Replace(STable, "Type, ", "Max(Type) AS Type , ")
            STable = Replace(STable, "[Type], ", "Max([Type]) AS [Type] , ")
        End If
        If Not Label8.Checked Then
            STable = Replace(STable, "Stock, ", "Max(Stock) AS Stock , ")
            STable = Replace(STable, "[Stock], ", "Max([Stock]) AS [Stock] , ")
        End If
        If Not Label7.Checked Then
            STable = Replace(STable, "Mensure, ", "Max(Mensure) AS Mensure , ")
            STable = Replace(STable, "[Mensure], ", "Max([Mensure]) AS [Mensure] , ")
        End If
        If Not Label15.Checked Then
            STable = Replace(STable, "Color, ", "Max(Color) AS Color , ")
            STable = Replace(STable, "[Color], ", "Max([Color]) AS [Color] , ")
        End If
        If Not Label5.Checked Then
            STable = Replace(STable, "Pay, ", "Max(Pay) AS Pay , ")
            STable = Replace(STable, "[Pay], ", "Max([Pay]) AS [Pay] , ")
        End If
        ' Rows are grouped by item and the chosen detail columns. Val returns 0 for an empty
        ' Text1, so groups with at least one row are kept. Text1 = "3" keeps only groups counted
        ' more than three times.
        S1 = "SELECT " & STable & ", [G_NumCode] FROM Stock_F_G" & SWhere & " Group By [Stock], [SGroup], [G_Code], [G_Name], [Color], [Mensure], [Type], [Pay], [G_NumCode] Having Count([Number]) > " & Val(Text1.Text) & TSFilter
        S2 = " Order By [SGroup], [G_Code], [Stock], [Type]"

        ' The removal patterns no longer match the Max(...) AS X , text in the column list, so
        ' they remove the hidden column from GROUP BY and, for Type and Stock, from ORDER BY.
        If Not Users_Check(11) Then
            S1 = Replace(S1, "Type, ", "") : S1 = Replace(S1, "[Type], ", "")
            S2 = Replace(S2, ", Type", "") : S2 = Replace(S2, ", [Type]", "")
        End If
        If Not Label8.Checked Then
            S1 = Replace(S1, "Stock, ", "") : S1 = Replace(S1, "[Stock], ", "")
            S2 = Replace(S2, ", Stock", "") : S2 = Replace(S2, ", [Stock]", "")
        End If
        If Not Label7.Checked Then
            S1 = Replace(S1, "Mensure, ", "") : S1 = Replace(S1, "[Mensure], ", "")
        End If
        If Not Label15.Checked Then
            S1 = Replace(S1, "Color, ", "") : S1 = Replace(S1, "[Color], ", "")
        End If
        If Not Label5.Checked Then
            S1 = Replace(S1, "Pay, ", "") : S1 = Replace(S1, "[Pay], ", "")
        End If

        ' Clears any earlier error so the MsgBox checks below report only errors from the query
        ' steps.
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand(S1 & S2, GSQLConnection)
            ' Parameters are loaded after the full SQL is built, so SParams still matches its
            ' placeholders.
            Load_Params(GSQLCmd)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            S_Enabled()

        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand(S1 & S2, AccessConnection)
            Load_Params(AccessCmd)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            S_Enabled()

        ElseIf DatabaseType = DBType.MySQL Then
            ' MySQL gets the SELECT and ORDER parts converted here, because they are built after
            ' Reading_Record converts the WHERE part.
            S1 = Replace_MySql(S1)
            S2 = Replace_MySql(S2)
            MySQLCmd = New MySqlCommand(S1 & S2, MySQLConnection)
            Load_Params(MySQLCmd)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            S_Enabled()
        End If

        ' The totals reset to 0 first, so an empty result shows zeros instead of old figures.
        SumIn1.Text = "Purchases Value : 0"
        SumIn2.Text = "Sales Cost : 0" : SumOut.Text = "Sales Value : 0"
        SumIn3.Text = "Balance Value : 0"
        SG_SolRet.Text = "Profit Value : 0"
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                ' The same command object is reused, so the parameters Load_Params attached still
                ' serve the placeholders inside S1. S1 is wrapped as a derived table, which SQL
                ' Server and MySQL require to have an alias. S2 is left out because the outer SUM
                ' needs no ORDER BY.
                GSQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (" & S1 & ") AS STable"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                SumIn1.Text = "Purchases Value : " & Math.Round(GDR.Item("SSumIn1"), Users_Digits)
                SumIn2.Text = "Sales Cost : " & Math.Round(GDR.Item("SSumIn2"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(GDR.Item("SSumOut"), Users_Digits)
                SumIn3.Text = "Balance Value : " & Math.Round(GDR.Item("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "Profit Value : " & Math.Round(GDR.Item("SSG_SolRet"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                ' The Access form of the totals query has no alias on the derived table.
                AccessCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (" & S1 & ")"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                SumIn1.Text = "Purchases Value : " & Math.Round(AccessDR.Item("SSumIn1"), Users_Digits)
                SumIn2.Text = "Sales Cost : " & Math.Round(AccessDR.Item("SSumIn2"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(AccessDR.Item("SSumOut"), Users_Digits)
                SumIn3.Text = "Balance Value : " & Math.Round(AccessDR.Item("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "Profit Value : " & Math.Round(AccessDR.Item("SSG_SolRet"), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (" & S1 & ") AS STable"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                SumIn1.Text = "Purchases Value : " & Math.Round(MyDR.Item("SSumIn1"), Users_Digits)
                SumIn2.Text = "Sales Cost : " & Math.Round(MyDR.Item("SSumIn2"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(MyDR.Item("SSumOut"), Users_Digits)
                SumIn3.Text = "Balance Value : " & Math.Round(MyDR.Item("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "Profit Value : " & Math.Round(MyDR.Item("SSG_SolRet"), Users_Digits)
                MyDR.Close()
            End If
        End If
        ' Runs even if a query failed, since execution resumes after errors above.
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sets the alternating row colours each time a cell is formatted.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Fills both type lists according to the user's rights, as Reading_Record expects. If List1
    ''' ends up empty, setting SelectedIndex fails and On Error Resume Next moves past it.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear() : List2.Items.Clear()
        If Users_CheckL(61) Then List1.Items.Add("Sales", True) : List1.Items.Add("Returned Sales", True) : List2.Items.Add("Sales", True) : List2.Items.Add("Returned Sales", True) Else List2.Items.Add("Sales", False) : List2.Items.Add("Returned Sales", False)
        If Users_CheckL(71) Then List1.Items.Add("Products Out", True) : List2.Items.Add("Products Out", True) Else List2.Items.Add("Products Out", False)
        If Users_EmpChk(31) Then List1.Items.Add("Returned Out", True) : List2.Items.Add("Returned Out", True) Else List2.Items.Add("Returned Out", False)
        If Users_CheckL(51) Then List1.Items.Add("Products In", True) : List2.Items.Add("Products In", True) Else List2.Items.Add("Products In", False)
        If Users_CheckL(101) Then List1.Items.Add("POS Cash", True) : List2.Items.Add("POS Cash", True) Else List2.Items.Add("POS Cash", False)
        If Users_CheckL(81) Then List1.Items.Add("Collection Of Items", True) : List1.Items.Add("Dismantling Items", True) : List2.Items.Add("Collection Of Items", True) : List2.Items.Add("Dismantling Items", True) Else List2.Items.Add("Collection Of Items", False) : List2.Items.Add("Dismantling Items", False)
        If Users_CheckL(91) Then List1.Items.Add("Transfers Of Items", True) : List2.Items.Add("Transfers Of Items", True) Else List2.Items.Add("Transfers Of Items", False)
        If Users_CheckL(121) Then List1.Items.Add("Loading", True) : List1.Items.Add("Unloading", True) : List2.Items.Add("Loading", True) : List2.Items.Add("Unloading", True) Else List2.Items.Add("Loading", False) : List2.Items.Add("Unloading", False)
        List1.SelectedIndex = 0 : List2.SelectedIndex = 0
    End Sub
    Private Sub FrmBAE62_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' The order matters here. The dates and combo boxes are filled while Is_SP is False so their
    ''' events do nothing. Auto_Size loads the column list into STable, and only then is Is_SP set
    ''' and the first Flex_Ref run.
    ''' </summary>
    Private Sub FrmBAE62_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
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
    Private Sub FrmBAE62_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' Report id 140, the same one Get_Fields passes to Read_Records, is published before the
        ' filter dialog opens.
        T_NumRec = 140
        FrmFilterE.ShowDialog(Me)
        If PassGo Then
            ' The filter is applied only when the dialog sets PassGo.
            TSFilter = SFilter : Flex_Ref()
        End If
    End Sub
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim Frm As New FrmANE6
        ' The record number comes from the hidden G_NumCode column, the last grid column. With
        ' right 10 FrmANE6 opens modeless, otherwise modal.
        New_Edit(3) = P04.Enabled : GSearch(1) = ""
        DG.Focus() : Is_Save(3) = False : T_NumRec = Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
        If Users_Check(10) Then
            Frm.Show(Me)
        Else
            Frm.ShowDialog(Me)
        End If
    End Sub
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "The Most Moving Products - From " & FDate.Value & " To " & TDate.Value
        ' The footer repeats the current total labels, so it reflects the last refresh.
        Footer = SumIn1.Text & "    " & SumIn2.Text & "    " & SumOut.Text & "    " & SumIn3.Text & "    " & SG_SolRet.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Resets the date range through Get_Dates, then reloads.
        Get_Dates(FDate.Value, TDate.Value, "Stock_F") : Flex_Ref()
    End Sub
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 140
        FrmFixedE.ShowDialog(Me)
        ' Column settings may have changed, so the column lists are reloaded before the refresh.
        If PassGo Then Get_Fields() : Flex_Ref()
    End Sub
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            Dim Frm As New FrmBAE44
            ' Cells at column indexes 2 and 1 of the current row are passed to FrmBAE44 through
            ' tCode and tGroup. Colour and measure are cleared first.
            DG.Focus() : tColor = "" : tMensure = "" : tCode = DG(2, DG.CurrentRow.Index).Value
            tGroup = DG(1, DG.CurrentRow.Index).Value
            If Users_Check(10) Then Frm.Show(Me) Else Frm.ShowDialog(Me)
        End If
    End Sub
    ''' <summary>
    ''' Shared by the four column checkboxes. Get_Fields runs before Flex_Ref so the widths and the
    ''' column list given to Read_Records are reloaded before Flex_Ref rewrites STable again.
    ''' </summary>
    Private Sub Label8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.CheckedChanged, Label7.CheckedChanged, Label15.CheckedChanged, Label5.CheckedChanged
        If Not Is_SP Then Exit Sub
        Get_Fields() : Flex_Ref()
    End Sub
    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        If Not Is_SP Then Exit Sub
        Flex_Ref()
    End Sub
    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, SColor.SelectedIndexChanged, Pay.SelectedIndexChanged, Mensure.SelectedIndexChanged, SGroup.SelectedIndexChanged, SStock.SelectedIndexChanged
        If Not Is_SP Then Exit Sub
        Flex_Ref()
    End Sub
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SalesMan.KeyDown, FDate.KeyDown, TDate.KeyDown, SColor.KeyDown, SGroup.KeyDown, SStock.KeyDown, Text1.KeyDown, BName.KeyDown, NumInv.KeyDown, Mensure.KeyDown, Pay.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        ' F4 opens the FrmALE2 lookup only with right 11. When it returns OK or Yes, the value in
        ' column index 2 of its current row is copied into SCode.
        If e.KeyCode = Windows.Forms.Keys.F4 And Users_EmpChk(11) Then
            Dim Frm As New FrmALE2
            tName = SCode.Text : tCode = ""
            Dim Result As Integer = Frm.ShowDialog(Me)
            If Result = Windows.Forms.DialogResult.OK Or Result = vbYes Then
                SCode.Text = Frm.DG(2, Frm.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        ' The F4 lookup fills the range start from column index 1 of FrmALE6. SGroup is passed
        ' through tGroup.
        If e.KeyCode = Windows.Forms.Keys.F4 And Users_CheckL(11) Then
            Dim Frm As New FrmALE6
            tCode = F_Code.Text : tName = "" : tGroup = SGroup.Text
            Dim Result As Integer = Frm.ShowDialog(Me)
            If Result = Windows.Forms.DialogResult.OK Or Result = vbYes Then
                F_Code.Text = Frm.DG(1, Frm.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Windows.Forms.Keys.F4 And Users_CheckL(11) Then
            Dim Frm As New FrmALE6
            tCode = T_Code.Text : tName = "" : tGroup = SGroup.Text
            Dim Result As Integer = Frm.ShowDialog(Me)
            If Result = Windows.Forms.DialogResult.OK Or Result = vbYes Then
                T_Code.Text = Frm.DG(1, Frm.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            Dim Frm As New FrmANE6
            ' SuppressKeyPress stops the grid from moving to the next row on Enter, so the record
            ' number is read from the row the user pressed Enter on.
            e.SuppressKeyPress = True : GSearch(1) = ""
            T_NumRec = Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            New_Edit(3) = P04.Enabled : Is_Save(3) = False
            If Users_Check(10) Then Frm.Show(Me) Else Frm.ShowDialog(Me)
        End If
    End Sub
    Private Sub DG_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then
            Dim Frm As New FrmANE6
            T_NumRec = Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            New_Edit(3) = P04.Enabled : Is_Save(3) = False
            If Users_Check(10) Then GSearch(1) = "" : Frm.Show(Me) Else GSearch(1) = "" : Frm.ShowDialog(Me)
        End If
    End Sub
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then
            ' Shift with a left click sends the list to Change_CheckedListBox and stores the
            ' returned control in List1.
            If Control.ModifierKeys And Keys.Shift Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub
End Class
