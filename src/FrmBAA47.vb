' Builds a grouped summary of item movements from Stock_F_G for a date range, shows it in DG and
' puts five column totals in the labels below. Reading_Record turns the filter controls into a
' WHERE clause. Flex_Ref splices that clause into a GROUP BY query whose grouped columns depend on
' the Label5/7/8/15 check boxes and Users_Check(11), loads the rows into DT, then runs a second
' query that sums the same grouped query. Get_Fields passes STable to Read_Records along with the
' column lists, and Flex_Ref builds its SELECT list from STable, so Load calls Get_Fields (through
' Auto_Size) before the first Flex_Ref. Is_SP stays False until Load is finished, so control
' events don't refresh early; buttons and grid keys later open other forms, handing them values
' through shared variables such as T_NumRec and tCode.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Public Class FrmBAA47
    ''' <summary>
    ''' Holds the change in GroupBox1 width during a resize, which is then added to the positions
    ''' and widths of the dependent controls.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' Replaced by a new DataTable on every Flex_Ref, so it only ever holds the latest result.
    ''' </summary>
    Dim DT As New DataTable
    Dim Ok As Boolean
    ''' <summary>
    ''' Gates every event-driven refresh; Load keeps it False while it fills the controls and sets
    ''' it True just before the first Flex_Ref. While it is False, Reading_Record also adds the
    ''' G_NumCode = 0 condition.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' These four ListBoxes are created in code and used only as parallel lists: entry i of each
    ''' describes the same column (field name, width, two captions), so they must always be filled
    ''' and cleared together.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    '-------------------------------------------------------------------
    Dim TSFilter As String
    ''' <summary>
    ''' SWhere is filled by Reading_Record, STable holds the column list read for record 32 and is
    ''' rewritten by Flex_Ref, and S1/S2 are the SELECT…GROUP BY and ORDER BY parts of the last
    ''' query.
    ''' </summary>
    Dim SWhere, STable, S1, S2 As String
    '------------------------------- ÞÑÇÁÉ ÇáÓÌáÇÊ -----------------------------------------
    Private Sub Reading_Record(ByRef SS As String)
        ' SS is ByRef and is overwritten here, so the caller's old WHERE text is discarded. The
        ' first part is the date range, using quoted dates for SQL Server and MySQL and #…# dates
        ' for Access, both formatted with R_Date.
        On Error Resume Next
        Dim i As Integer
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
        '-----------------------------------------------------------------------------------------------------------
        For i = 0 To List1.Items.Count - 1
            If List1.GetItemChecked(i) = False Then
                SS = SS & " And [NoInv] <> '" & List1.Items(i) & "'"
            End If
        Next i
        '-----------------------------------------------------------------------------------------------------------
        For i = 0 To List2.Items.Count - 1
            If List2.GetItemChecked(i) = False Then
                SS = SS & " And [NoInv] <> '" & List2.Items(i) & "'"
            End If
        Next i
        '---------------------------------------------------------------------------------------
        SS = SS & " And ([Code] Like '%" & SqlText(SCode.Text) & "%' OR [Name] Like '%" & SqlText(SCode.Text) & "%') And (CCode Like '%" & SqlText(CCode.Text) & "%' OR Customer Like '%" & SqlText(CCode.Text) & "%') And SalesMan Like '%" & SqlText(SalesMan.Text) & "%' And ([NumInv] Like '%" & SqlText(NumInv.Text) & "%' Or [NumOrder] Like '%" & SqlText(NumInv.Text) & "%') And G_Name Like '%" & SqlText(BName.Text) & "%' And CodeInv <> 4 And NoInv <> 'نموذج صنع' And [NoInv] <> 'تصحيح'"
        '-----------------------------------------------------------------------------------------------------------
        SS = SS & " And [SGroup] <> '*'"
        '-----------------------------------------------------------------------------------------------------------
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= '" & SqlText(F_Code.Text) & "'"
        Else
            If Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
                SS = SS & " And G_Code <= '" & SqlText(T_Code.Text) & "'"
            Else
                If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
                    SS = SS & " And G_Code >= '" & SqlText(F_Code.Text) & "'" & " And G_Code <= '" & SqlText(T_Code.Text) & "'"
                End If
            End If
        End If
        ' Only the two listed Pay.Text values filter anything. Each one matches either the Arabic
        ' word or the English word stored in [Pay]. Any other text leaves Pay unfiltered.
        If Pay.Text = "صالحة" Then
            SS = SS & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        Else
            If Pay.Text = "تالفة" Then
                SS = SS & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
            End If
        End If
        '-----------------------------------------------------------------------------------------------------------
        If Users_Check(34) = False And DatabaseType = DBType.SqlServer Then
            SS = SS & " And [SP] = 'False'"
        Else
            If Users_Check(34) = False And DatabaseType <> DBType.SqlServer Then
                SS = SS & " And [SP] = False"
            End If
        End If
        '-----------------------------------------------------------------------------------------------------------
        If SGroup.Text <> "" Then
            ' The exact-match filters apply only when their combo box holds text. SqlText escapes
            ' the value the same way as for the LIKE filters.
            SS = SS & " And [SGroup] = '" & SqlText(SGroup.Text) & "'"
        End If
        If SColor.Text <> "" Then
            SS = SS & " And [Color] = '" & SqlText(SColor.Text) & "'"
        End If
        If Mensure.Text <> "" Then
            SS = SS & " And [Mensure] = '" & SqlText(Mensure.Text) & "'"
        End If
        If SStock.Text <> "" Then
            SS = SS & " And [Stock] = '" & SqlText(SStock.Text) & "'"
        End If
        ' After Load sets Is_SP to True, this condition is no longer added, so rows with any
        ' G_NumCode are included.
        If Is_SP = False Then
            SS = SS & " And [G_NumCode] = 0"
        End If
        '-----------------------------------------------------------------------------------------------------------
        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)
    End Sub
    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a '…' literal, for example O'Neil
    ''' becomes O''Neil. For MySQL, backslashes are doubled first, so a\b becomes a\\b.
    ''' </summary>
    Private Function SqlText(ByVal S As String) As String
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return Replace(S, "'", "''")
    End Function
    Private Sub Get_Fields()
        On Error Resume Next
        Dim i As Integer
        ' All four parallel lists are cleared before Read_Records refills them, so their indexes
        ' stay aligned.
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        '---------------------------------------------
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 32)
        '---------------------------------------------
        Field_List.Items.Add("G_NumCode")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        '---------------------------------------------
        For i = 0 To Field_List.Items.Count - 1
            If Users_CheckL(17) = False And Field_List.Items(i) = "SumIn1" Then Width_List.Items(i) = 0
            If Users_CheckL(17) = False And Field_List.Items(i) = "SumIn2" Then Width_List.Items(i) = 0
            If Users_CheckL(17) = False And Field_List.Items(i) = "SumIn3" Then Width_List.Items(i) = 0
            If Users_CheckL(18) = False And Field_List.Items(i) = "SumOut" Then Width_List.Items(i) = 0
            If Users_CheckL(0) = False And Field_List.Items(i) = "SG_SolRet" Then Width_List.Items(i) = 0
            If Users_Check(11) = False And Field_List.Items(i) = "Type" Then Width_List.Items(i) = 0
            ' A field whose check box is cleared is also wrapped in Max and dropped from the GROUP
            ' BY in Flex_Ref, so its value is no longer a grouping key; here it is only hidden.
            If Label8.Checked = False And Field_List.Items(i) = "Stock" Then
                Width_List.Items(i) = 0
            End If
            If Label7.Checked = False And Field_List.Items(i) = "Mensure" Then
                Width_List.Items(i) = 0
            End If
            If Label15.Checked = False And Field_List.Items(i) = "Color" Then
                Width_List.Items(i) = 0
            End If
            If Label5.Checked = False And Field_List.Items(i) = "Pay" Then
                Width_List.Items(i) = 0
            End If
        Next i
        '---------------------------------------------
    End Sub
    Private Sub Auto_Size()
        On Error Resume Next
        ' The column lists are read before the form is resized, so Flex_Ref has them on the first
        ' load.
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        ' The form is sized from FrmMain, inset by 20 on each side. The resize raises SizeChanged,
        ' which stretches the controls to fit.
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    Private Sub FrmBAA47_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        '----------------------------------------------------------------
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
        '----------------------------------------------------------------
        Label9.Left = Label9.Left + Xi
        ' These combo boxes take F_Code's width, and each one is placed at a fixed offset from its
        ' label instead of being shifted by Xi.
        SGroup.Width = F_Code.Width
        SGroup.Left = Label9.Left - 122 - 3
        Label8.Left = Label8.Left + Xi
        SStock.Width = F_Code.Width
        SStock.Left = Label8.Left - 122 - 6
        Pay.Width = F_Code.Width
        Label5.Left = Pay.Left + 122 + 6
        BName.Width = F_Code.Width
        Label12.Left = BName.Left + 122 + 3
        '----------------------------------------------------------------
        SubTotal.Width = SubTotal.Width + Xi
        '----------------------------------------------------------------
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The five total labels share SubTotal's width equally, one fifth each.
        SumIn1.Width = SubTotal.Width / 5
        SumIn2.Width = SubTotal.Width / 5
        SumIn3.Width = SubTotal.Width / 5
        SumOut.Width = SubTotal.Width / 5
        SG_SolRet.Width = SubTotal.Width / 5
    End Sub
    Private Sub S_Enabled()
        On Error Resume Next
        ' Record buttons are enabled only when DG has rows, and then each follows its own
        ' permission check.
        If DG.RowCount > 0 Then
            P04.Enabled = Users_CheckL(12)
            P06.Enabled = Users_CheckL(162)
            P09.Enabled = Users_CheckL(162)
            P10.Enabled = Users_CheckL(162)
            P11.Enabled = Users_CheckL(161)
        Else
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
            P11.Enabled = False
        End If
        ' P08 is set outside the If, so it follows Users_CheckL(0) even when DG is empty.
        P08.Enabled = Users_CheckL(0)
        '---------------------------------------------
        SumIn1.Visible = Users_CheckL(17)
        SumIn2.Visible = Users_CheckL(17)
        SumIn3.Visible = Users_CheckL(17)
        SumOut.Visible = Users_CheckL(18)
        SG_SolRet.Visible = Users_CheckL(0)
    End Sub
    '------------------------------- ÊÑÊíÈ ÇáÍÞæá ÍÓÈ ÇáÍÇÌÉ -----------------------------------------
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        '---------------------------------------------
        Reading_Record(SWhere)
        '---------------------------------------------
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        ' The grid is detached before the DataTable is replaced by an empty one and refilled, so
        ' each refresh replaces the previous result, columns too.
        DT = New DataTable
        '---------------------------------------------
        If Users_Check(11) = False Then
            STable = Replace(STable, "Type, ", "Max(Type) AS Type , ")
            STable = Replace(STable, "[Type], ", "Max([Type]) AS [Type] , ")
        End If
        If Label8.Checked = False Then
            STable = Replace(STable, "Stock, ", "Max(Stock) AS Stock , ")
            STable = Replace(STable, "[Stock], ", "Max([Stock]) AS [Stock] , ")
        End If
        If Label7.Checked = False Then
            STable = Replace(STable, "Mensure, ", "Max(Mensure) AS Mensure , ")
            STable = Replace(STable, "[Mensure], ", "Max([Mensure]) AS [Mensure] , ")
        End If
        If Label15.Checked = False Then
            STable = Replace(STable, "Color, ", "Max(Color) AS Color , ")
            STable = Replace(STable, "[Color], ", "Max([Color]) AS [Color] , ")
        End If
        If Label5.Checked = False Then
            STable = Replace(STable, "Pay, ", "Max(Pay) AS Pay , ")
            STable = Replace(STable, "[Pay], ", "Max([Pay]) AS [Pay] , ")
        End If
        '-----------------------------------------------------------------------------------------------------------
        S1 = "SELECT " & STable & ", [G_NumCode] FROM Stock_F_G" & SWhere & " Group By [Stock], [SGroup], [G_Code], [G_Name], [Color], [Mensure], [Type], [Pay], [G_NumCode]" & TSFilter
        S2 = " Order By [SGroup], [G_Code], [Stock], [Type]"
        ' Removes the same columns from GROUP BY (and Type/Stock from ORDER BY). Entries that
        ' match "X, " are the GROUP BY items and any still-unwrapped select items; the Max(…) AS X
        ' , forms survive. For example, with Label8 cleared, "[Stock], [SGroup]" in GROUP BY
        ' becomes "[SGroup]".
        If Users_Check(11) = False Then
            S1 = Replace(S1, "Type, ", "")
            S1 = Replace(S1, "[Type], ", "")
            S2 = Replace(S2, ", Type", "")
            S2 = Replace(S2, ", [Type]", "")
        End If
        If Label8.Checked = False Then
            S1 = Replace(S1, "Stock, ", "")
            S1 = Replace(S1, "[Stock], ", "")
            S2 = Replace(S2, ", Stock", "")
            S2 = Replace(S2, ", [Stock]", "")
        End If
        If Label7.Checked = False Then
            S1 = Replace(S1, "Mensure, ", "")
            S1 = Replace(S1, "[Mensure], ", "")
        End If
        If Label15.Checked = False Then
            S1 = Replace(S1, "Color, ", "")
            S1 = Replace(S1, "[Color], ", "")
        End If
        If Label5.Checked = False Then
            S1 = Replace(S1, "Pay, ", "")
            S1 = Replace(S1, "[Pay], ", "")
        End If
        '---------------------------------------------
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then '------------------ÊÍãíá ÇáÈíÇäÇÊ ÝíSQL ÓÜÑÝÑ-----------------------
            ' The command object created here is reused by the totals query below, which only
            ' changes its CommandText. The two steps must therefore go through the same database
            ' branch.
            GSQLCmd = New SqlCommand(S1 & S2, GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            DT.Load(GDR)
            ' DT is bound only after it is loaded, and the reader is closed before the totals
            ' query opens a new one on the same connection.
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        Else
            If DatabaseType = DBType.Access Then
                AccessCmd = New OleDbCommand(S1 & S2, AccessConnection)
                AccessDR = AccessCmd.ExecuteReader
                If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
                DT.Load(AccessDR)
                DG.DataSource = DT
                AccessDR.Close()
                S_Enabled()
            Else
                If DatabaseType = DBType.MySQL Then
                    S1 = Replace_MySql(S1)
                    S2 = Replace_MySql(S2)
                    MySQLCmd = New MySqlCommand(S1 & S2, MySQLConnection)
                    MyDR = MySQLCmd.ExecuteReader
                    If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
                    DT.Load(MyDR)
                    DG.DataSource = DT
                    MyDR.Close()
                    S_Enabled()
                End If
            End If
        End If
        '---------------------------------------------
        SumIn1.Text = "قيمة المشتريات : 0"
        SumIn2.Text = "كلفة المبيعات : 0"
        SumOut.Text = "قيمة المبيعات : 0"
        SumIn3.Text = "قيمة المتبقي : 0"
        SG_SolRet.Text = "قيمة الربح : 0"
        ' Applies captions and widths from the parallel lists to DG's columns, which is where the
        ' zero widths set in Get_Fields take effect.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        '---------------------------------------------
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                ' Sums over the grouped query used as a derived table, without ORDER BY. SQL
                ' Server and MySQL are given the alias STable, and the Access form is written
                ' without one. The totals therefore cover exactly the rows shown, including any
                ' HAVING filter.
                GSQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (" & S1 & ") AS STable"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' Each total is rounded to Users_Digits decimal places before it is shown.
                SumIn1.Text = "قيمة المشتريات : " & Math.Round(GDR.Item("SSumIn1"), Users_Digits)
                SumIn2.Text = "كلفة المبيعات : " & Math.Round(GDR.Item("SSumIn2"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(GDR.Item("SSumOut"), Users_Digits)
                SumIn3.Text = "قيمة المتبقي : " & Math.Round(GDR.Item("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "قيمة الربح : " & Math.Round(GDR.Item("SSG_SolRet"), Users_Digits)
                GDR.Close()
            Else
                If DatabaseType = DBType.Access Then
                    AccessCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (" & S1 & ")"
                    AccessDR = AccessCmd.ExecuteReader
                    AccessDR.Read()
                    SumIn1.Text = "قيمة المشتريات : " & Math.Round(AccessDR.Item("SSumIn1"), Users_Digits)
                    SumIn2.Text = "كلفة المبيعات : " & Math.Round(AccessDR.Item("SSumIn2"), Users_Digits)
                    SumOut.Text = "قيمة المبيعات : " & Math.Round(AccessDR.Item("SSumOut"), Users_Digits)
                    SumIn3.Text = "قيمة المتبقي : " & Math.Round(AccessDR.Item("SSumIn3"), Users_Digits)
                    SG_SolRet.Text = "قيمة الربح : " & Math.Round(AccessDR.Item("SSG_SolRet"), Users_Digits)
                    AccessDR.Close()
                Else
                    If DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (" & S1 & ") AS STable"
                        MyDR = MySQLCmd.ExecuteReader
                        MyDR.Read()
                        SumIn1.Text = "قيمة المشتريات : " & Math.Round(MyDR.Item("SSumIn1"), Users_Digits)
                        SumIn2.Text = "كلفة المبيعات : " & Math.Round(MyDR.Item("SSumIn2"), Users_Digits)
                        SumOut.Text = "قيمة المبيعات : " & Math.Round(MyDR.Item("SSumOut"), Users_Digits)
                        SumIn3.Text = "قيمة المتبقي : " & Math.Round(MyDR.Item("SSumIn3"), Users_Digits)
                        SG_SolRet.Text = "قيمة الربح : " & Math.Round(MyDR.Item("SSG_SolRet"), Users_Digits)
                        MyDR.Close()
                    End If
                End If
            End If
        End If
        '---------------------------------------------
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Sets DG's default and alternating row colours again each time a cell is formatted, so
        ' rows alternate between violet and white.
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub Add_List1()
        On Error Resume Next
        ' List1 receives only the invoice kinds that pass their permission check, all checked.
        ' List2 receives every kind, checked only if permitted. Reading_Record turns every
        ' unchecked entry in either list into a NoInv exclusion.
        List1.Items.Clear()
        List2.Items.Clear()
        '-----------------------------------------------------
        If Users_CheckL(61) = True Then
            List1.Items.Add("مبيعات", True)
            List1.Items.Add("مر.مبيعات", True)
            '-----------------------------------------------
            List2.Items.Add("مبيعات", True)
            List2.Items.Add("مر.مبيعات", True)
        Else
            List2.Items.Add("مبيعات", False)
            List2.Items.Add("مر.مبيعات", False)
        End If
        '-----------------------------------------------------
        If Users_CheckL(71) = True Then
            List1.Items.Add("إخراج", True)
            '--------------------------------------
            List2.Items.Add("إخراج", True)
        Else
            List2.Items.Add("إخراج", False)
        End If
        '---------------------------------------
        If Users_EmpChk(31) = True Then
            List1.Items.Add("مر.إخراج", True)
            '----------------------------------------------
            List2.Items.Add("مر.إخراج", True)
        Else
            List2.Items.Add("مر.إخراج", False)
        End If
        '-----------------------------------------------------
        If Users_CheckL(51) = True Then
            List1.Items.Add("إدخال", True)

            '-------------------------------------
            List2.Items.Add("إدخال", True)
        Else
            List2.Items.Add("إدخال", False)
        End If
        '-----------------------------------------------------
        If Users_CheckL(101) = True Then
            List1.Items.Add("نقاط البيع", True)

            '-------------------------------------
            List2.Items.Add("نقاط البيع", True)
        Else
            List2.Items.Add("نقاط البيع", False)
        End If
        '-----------------------------------------------------
        If Users_CheckL(81) = True Then
            List1.Items.Add("تجميع", True)
            List1.Items.Add("تفكيك", True)
            '-------------------------------------------------------
            List2.Items.Add("تجميع", True)
            List2.Items.Add("تفكيك", True)
        Else
            List2.Items.Add("تجميع", False)
            List2.Items.Add("تفكيك", False)
        End If
        '-----------------------------------------------------
        If Users_CheckL(91) = True Then
            List1.Items.Add("مناقلة", True)
            '--------------------------------------------------------------------------------  
            List2.Items.Add("مناقلة", True)
        Else
            List2.Items.Add("مناقلة", False)
        End If
        '-----------------------------------------------------
        If Users_CheckL(121) = True Then
            List1.Items.Add("تحميل", True)
            List1.Items.Add("تفريغ", True)
            '-------------------------------------------------------
            List2.Items.Add("تحميل", True)
            List2.Items.Add("تفريغ", True)
        Else
            List2.Items.Add("تحميل", False)
            List2.Items.Add("تفريغ", False)
        End If
        '---------------------------------------------
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub
    Private Sub FrmBAA47_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the form and F5 reruns Flex_Ref with the current filters.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        Else
            If e.KeyCode = Keys.F5 Then Flex_Ref()
        End If
    End Sub
    Private Sub FrmBAA47_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '--------------------------------------------------------------------------------------------------------------------------------
        Is_SP = False
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Add_List1()
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Read_Text(SColor, "Stock_B", "Color")
        Read_Text(Mensure, "Stock_B", "Mensure")
        Read_SGroup(SGroup)
        Read_Stock(SStock)
        '--------------------------------------------------------------------------------------------------------------------------------
        TSFilter = ""
        Auto_Size()
        ' Is_SP is set True just before the first load, so that load and all later ones leave out
        ' the G_NumCode = 0 condition.
        Is_SP = True
        Flex_Ref()
    End Sub
    Private Sub FrmBAA47_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Empties the rows of the bound table while the form closes.
        DT.Clear()
    End Sub
    '-----------------------------------------------------------------------------------------------------------------------------
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' T_NumRec carries record number 32 to FrmFilterA, the same number Get_Fields passes to
        ' Read_Records.
        T_NumRec = 32
        FrmFilterA.ShowDialog(Me)
        If PassGo = True Then
            ' Mid from position 6 drops the first five characters of the shared SFilter and puts
            ' HAVING in their place. For example, " And [SumOut] > 0" becomes " HAVING [SumOut] >
            ' 0". SFilter itself is overwritten with the result.
            If SFilter <> "" Then SFilter = " HAVING " & Mid(SFilter, 6, Len(SFilter))
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub
    Private Sub P04_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P04.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Return
        Dim Frm As New FrmANA6
        ' The opened form gets its settings only through shared variables: New_Edit(3) copies
        ' P04's enabled state, and T_NumRec is taken from the last column, which is G_NumCode.
        New_Edit(3) = P04.Enabled
        GSearch(1) = ""
        DG.Focus()
        Is_Save(3) = False
        T_NumRec = Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
        ' Users_Check(10) decides whether the form opens modeless or modal.
        If Users_Check(10) = True Then
            Frm.Show(Me)
        Else
            Frm.ShowDialog(Me)
        End If
    End Sub
    Private Sub P06_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P06.Click
        ' Header and Footer are shared values read by the printer; Footer copies the current
        ' totals labels, so it reflects the last refresh.
        Header = "حركة إجمالي المواد - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        Footer = SumIn1.Text & "    " & SumIn2.Text & "    " & SumOut.Text & "    " & SumIn3.Text & "    " & SG_SolRet.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P07.Click
        ' Get_Dates resets FDate and TDate from Stock_F before the refresh.
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 32
        ' If the column dialog returns with PassGo set, the column lists are re-read before the
        ' reload so that widths and captions match.
        FrmFixedA.ShowDialog(Me)
        If PassGo = True Then
            Get_Fields()
            Flex_Ref()
        End If
    End Sub
    Private Sub P09_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P09.Click
        ' The export form is given DG before it is shown, since it reads DG directly.
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount <= 0 Then Return
        Dim Frm As New FrmBAA44
        DG.Focus()
        tColor = ""
        tMensure = ""
        ' Columns 1 and 2 are read by position, following the order of fields from Read_Records.
        ' The colour and size filters are cleared, so only the group and code go to FrmBAA44.
        tCode = DG.Item(2, DG.CurrentRow.Index).Value
        tGroup = DG.Item(1, DG.CurrentRow.Index).Value
        If Users_Check(10) = True Then
            Frm.Show(Me)
        Else
            Frm.ShowDialog(Me)
        End If
    End Sub
    '-----------------------------------------------------------------------------------------------------------------------------
    Private Sub Label8_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Label7.CheckedChanged, Label15.CheckedChanged, Label8.CheckedChanged, Label5.CheckedChanged
        If Is_SP = False Then Exit Sub
        Get_Fields()
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Reloads when List1's selection changes. It is ignored while Load is still filling the list.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles List1.SelectedValueChanged
        If Is_SP = False Then Exit Sub
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Any of these six combo boxes reloads DG when its selection changes, but only after Load has
    ''' finished.
    ''' </summary>
    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, Pay.SelectedIndexChanged, SStock.SelectedIndexChanged, SGroup.SelectedIndexChanged, Mensure.SelectedIndexChanged, SColor.SelectedIndexChanged
        If Is_SP = False Then Exit Sub
        Flex_Ref()
    End Sub
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles NumInv.KeyDown, BName.KeyDown, SalesMan.KeyDown, Pay.KeyDown, Mensure.KeyDown, SGroup.KeyDown, SColor.KeyDown, FDate.KeyDown, TDate.KeyDown, SStock.KeyDown
        ' Enter reloads with the current filters. SCode, F_Code and T_Code have their own
        ' handlers, which add F4 lookups.
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        ' F4 opens FrmALA2 with tName preset from SCode and copies column 2 of the chosen row
        ' back. It does so only when the dialog returns Yes or OK, and without reloading DG.
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) = True Then
            Dim Frm As New FrmALA2
            tName = SCode.Text
            tCode = ""
            Select Case Frm.ShowDialog(Me)
                Case Windows.Forms.DialogResult.Yes, Windows.Forms.DialogResult.OK
                    SCode.Text = Frm.DG.Item(2, Frm.DG.CurrentRow.Index).Value
            End Select
            Return
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        ' F4 opens FrmALA6 limited to the group selected in SGroup and copies column 1 of the
        ' chosen row into F_Code. T_Code_KeyDown does the same for the upper bound.
        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim Frm As New FrmALA6
            tCode = F_Code.Text
            tName = ""
            tGroup = SGroup.Text
            Select Case Frm.ShowDialog(Me)
                Case Windows.Forms.DialogResult.Yes, Windows.Forms.DialogResult.OK
                    F_Code.Text = Frm.DG.Item(1, Frm.DG.CurrentRow.Index).Value
            End Select
            Return
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim Frm As New FrmALA6
            tCode = T_Code.Text
            tName = ""
            tGroup = SGroup.Text
            Select Case Frm.ShowDialog(Me)
                Case Windows.Forms.DialogResult.Yes, Windows.Forms.DialogResult.OK
                    T_Code.Text = Frm.DG.Item(1, Frm.DG.CurrentRow.Index).Value
            End Select
            Return
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    '-------------------------------- ÊÍÑíß ÇáãÄÔÑ Ýí ÇáÌÏæá ÈÇáÃÞÓÇã ÇáÓÑíÚÉ -----------------------------
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            Dim Frm As New FrmANA6
            ' e.SuppressKeyPress marks Enter as handled, so it is not passed on to DG's own key
            ' processing. The record number is then read from the last column of the current row.
            e.SuppressKeyPress = True
            GSearch(1) = ""
            T_NumRec = Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            New_Edit(3) = P04.Enabled
            Is_Save(3) = False
            If Users_Check(10) = True Then
                Frm.Show(Me)
            Else
                Frm.ShowDialog(Me)
            End If
        End If
    End Sub
    Private Sub DG_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then
            Dim Frm As New FrmANA6
            ' Uses DG.CurrentRow, not the clicked cell's row index, and passes the same shared
            ' values as P04 and DG_KeyDown.
            T_NumRec = Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            New_Edit(3) = P04.Enabled
            Is_Save(3) = False
            If Users_Check(10) = True Then
                GSearch(1) = ""
                Frm.Show(Me)
            Else
                GSearch(1) = ""
                Frm.ShowDialog(Me)
            End If
        End If
    End Sub
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then
            ' A Shift+left click passes List1 to Change_CheckedListBox and assigns the returned
            ' list back to List1.
            If ((Control.ModifierKeys And Keys.Shift) <> 0) Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub
End Class
