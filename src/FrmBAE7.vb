' Shows the ACC_K records joined to ACC_B and Employee in a grid, filtered by a date range, text
' boxes and cascading drop-downs, with a row count and an amount total underneath. Load fills the
' drop-downs and dates, Auto_Size loads the column layout through Get_Fields, and Flex_Ref then
' builds SWhere with Reading_Record, appends TSFilter, and runs the same query on whichever
' DatabaseType is active. Is_SP is the shared gate: it is False while lists are being filled so
' their change events do not refresh, and True otherwise. The toolbar buttons edit, add, delete,
' filter, print, export and report using the last SWhere and TSFilter.
Imports System.Data.SqlClient

Public Class FrmBAE7
    ''' <summary>
    ''' Holds GroupBox1's old width, then the difference in width, which SizeChanged applies to the
    ''' other controls.
    ''' </summary>
    Private Xi As Integer
    ''' <summary>
    ''' One DataTable reused by every refresh; Flex_Ref clears and reloads it, and FormClosing
    ''' clears it.
    ''' </summary>
    Private DT As New DataTable
    ''' <summary>
    ''' While False, Flex_Ref and the drop-down handlers return at once, so filling or clearing
    ''' combo boxes does not run a query for each change.
    ''' </summary>
    Private Is_SP As Boolean = False
    ''' <summary>
    ''' These four lists serve as parallel column descriptions: the same index in each gives one
    ''' grid column's field, width and two captions.
    ''' </summary>
    Private Width_List As New ListBox
    Private Field_List As New ListBox
    Private Caption1_List As New ListBox
    Private Caption2_List As New ListBox
    ''' <summary>
    ''' Extra condition text returned by the filter dialog in P02, appended after SWhere in every
    ''' query; empty after Load.
    ''' </summary>
    Private TSFilter As String
    ''' <summary>
    ''' Rebuilt by Reading_Record on each Flex_Ref and reused by the total queries, the delete
    ''' reload and the P10 report.
    ''' </summary>
    Private SWhere As String
    ''' <summary>
    ''' Column text spliced into the SELECT after ACC_K.Number; it is also the first argument
    ''' Get_Fields passes to Read_Records.
    ''' </summary>
    Private STable As String
    '=======================================================================================
    Private Function SqlText(ByVal S As String) As String
        ' Doubles single quotes so typed text stays inside its quoted SQL literal, e.g. O'Neil
        ' becomes O''Neil.
        Return Replace(S, "'", "''")
    End Function
    '=======================================================================================
    Private Sub Reading_Record(ByRef SS As String)
        ' With Resume Next a failing step leaves SS partly built instead of raising to Flex_Ref.
        On Error Resume Next
        '================================================
        If DatabaseType = DBType.SqlServer Then
            SS = " Where [FDate] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [FDate] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [FDate] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If
        '===================================================================================================================
        SS = SS & " And (ACC_K.Name1 Like '%" & SqlText(Name1.Text) & "%' Or ACC_K.Code1 Like '%" & SqlText(Name1.Text) & "%') And ACC_K.Note Like '%" & SqlText(Note.Text) & "%' And ACC_K.NumDoc Like '%" & SqlText(NumDoc.Text) & "%'"
        ' Drop-down values use exact equality and are added only when not empty, so a blank combo
        ' box does not narrow the rows.
        If NoInv.Text <> "" Then SS = SS & " And ACC_K.NoInvE = '" & SqlText(NoInv.Text) & "'"
        If E_NameA.Text <> "" Then SS = SS & " And Employee.NameA = '" & SqlText(E_NameA.Text) & "'"
        If E_NameE.Text <> "" Then SS = SS & " And Employee.NameE = '" & SqlText(E_NameE.Text) & "'"
        '
        If SalesMan.Text <> "" Then SS = SS & " And ACC_K.UserName = '" & SqlText(SalesMan.Text) & "'"
        If E_UserName.Text <> "" Then SS = SS & " And Employee.UserName = '" & SqlText(E_UserName.Text) & "'"
        '
        If Is_SP = False Then SS = SS & " And ACC_K.Number = 0"
        '
        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)
    End Sub
    '=======================================================================================
    Private Sub Get_Fields()
        On Error Resume Next
        ' All four lists are cleared together so their indexes stay aligned when refilled.
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        '
        Field_List.Items.Add("ACC_K.Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        '
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 104)
    End Sub
    '=======================================================================================
    Private Sub Auto_Size()
        On Error Resume Next
        ' The layout lists are loaded here so they exist before Load makes its first Flex_Ref
        ' call.
        Call Get_Fields()
        '
        Me.Top = 20
        Me.Left = 20
        ' Setting Width and Height raises SizeChanged, which then stretches the inner controls to
        ' fit.
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
        '
    End Sub
    '
    Private Sub FrmBAE7_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        ' Example: GroupBox1 is 900 wide and the form becomes 1040, so the box becomes 1000 and Xi
        ' ends as 100; the grid, Name1, Note and SubTotal widen by 100 and Label6 and NumDoc move
        ' right by 100.
        Xi = Me.GroupBox1.Width
        Me.GroupBox1.Width = Me.Width - 40
        Xi = Me.GroupBox1.Width - Xi
        '
        Me.DG.Width = Me.DG.Width + Xi
        Me.Label6.Left = Me.Label6.Left + Xi
        Me.NumDoc.Left = Me.NumDoc.Left + Xi
        '
        Me.Name1.Width = Me.Name1.Width + Xi
        Me.Note.Width = Me.Note.Width + Xi
        Me.SubTotal.Width = Me.SubTotal.Width + Xi
        ' The grid takes the height left under the toolbar, group box and totals strip, less a
        ' 62-pixel margin.
        Me.DG.Height = Me.Height - Me.ToolStrip1.Height - Me.GroupBox1.Height - Me.SubTotal.Height - 62
        '
        Me.SQty.Width = Me.SubTotal.Width / 3
        Me.STotal.Width = Me.SubTotal.Width / 3
    End Sub
    '=======================================================================================
    Private Sub S_Enabled()
        On Error Resume Next
        '
        Me.P05.Enabled = Users_CheckL(145)
        '
        If Me.DG.RowCount > 0 Then
            Me.P03.Enabled = Users_CheckL(146)
            Me.P04.Enabled = Users_CheckL(144)
            Me.P06.Enabled = True
            Me.P09.Enabled = True
            Me.P10.Enabled = True
        Else
            Me.P03.Enabled = False
            Me.P04.Enabled = False
            Me.P06.Enabled = False
            Me.P08.Enabled = False
            Me.P09.Enabled = False
            Me.P10.Enabled = False
        End If
        ' P08 is set after the If, so its value from the Else branch is always overwritten by
        ' Users_CheckL(0).
        Me.P08.Enabled = Users_CheckL(0)
    End Sub
    ''' <summary>
    ''' Main refresh: rebuilds SWhere, reloads DT into the grid, reapplies the column layout, and
    ''' fills the count and amount labels.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        If Is_SP = False Then Exit Sub
        '
        Me.Cursor = Cursors.WaitCursor
        Call Reading_Record(SWhere)
        ' The grid is unbound before DT.Clear so it is not drawing a table that is being emptied;
        ' DT.Load then refills the same table object.
        Me.DG.DataBindings.Clear()
        Me.DG.DataMember = ""
        Me.DG.ClearSelection()
        Me.DG.DataSource = Nothing
        DT.Clear()
        '=========================================================================================
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then
            ' Joins ACC_B to Employee on Code and ACC_K on ACC_B.Name = ACC_K.UserName, applies
            ' SWhere then TSFilter, and orders by date then Code1; the three branches differ only
            ' in provider objects.
            GSQLCmd = New SqlClient.SqlCommand("SELECT ACC_K.Number, " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter & " Order By ACC_K.FDate, ACC_K.Code1", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            Call S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand("SELECT ACC_K.Number, " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter & " Order By ACC_K.FDate, ACC_K.Code1", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            Call S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT ACC_K.Number, " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter & " Order By ACC_K.FDate, ACC_K.Code1", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            Call S_Enabled()
        End If
        '
        Flex_Size_Caption(Me.DG, Field_List, Caption2_List, Width_List)
        '
        If DG.RowCount > 0 Then
            Me.SQty.Text = "Visits Total : " & DG.Rows.Count
            If DatabaseType = DBType.SqlServer Then
                ' Uses the same joins and conditions as the grid query, so the total covers
                ' exactly the listed rows; a NULL sum becomes 0 and the rest is rounded to
                ' Users_Digits places, e.g. 10.456 with 2 gives 10.46.
                GSQLCmd.CommandText = "Select Sum([Amount]) AS SAmount From ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                Me.STotal.Text = "Total Amount : " & Math.Round(If(IsDBNull(GDR.Item("SAmount")), 0, GDR.Item("SAmount")), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum([Amount]) AS SAmount From ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                Me.STotal.Text = "Total Amount : " & Math.Round(If(IsDBNull(AccessDR.Item("SAmount")), 0, AccessDR.Item("SAmount")), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                ' The MySQL text names Amount without brackets, unlike the other two branches.
                MySQLCmd.CommandText = "Select Sum(Amount) AS SAmount From ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                Me.STotal.Text = "Total Amount : " & Math.Round(If(IsDBNull(MyDR.Item("SAmount")), 0, MyDR.Item("SAmount")), Users_Digits)
                MyDR.Close()
            End If
        Else
            Me.SQty.Text = "Visits Total : 0"
            Me.STotal.Text = "Total Amount : 0"
        End If
        Me.Cursor = Cursors.Default
        '
    End Sub
    '=======================================================================================
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Sets the grid-wide styles on each formatting event, giving cyan rows alternating with
        ' white.
        Me.DG.DefaultCellStyle.BackColor = Color.Cyan
        Me.DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    '=======================================================================================
    Private Sub FrmBAE7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub
    '=======================================================================================
    Private Sub FrmBAE7_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Order matters: Is_SP stays False while the drop-downs and the date range from
        ' ACC_K.FDate are filled, Auto_Size loads the layout, and only then one Flex_Ref runs.
        Is_SP = False
        Call Read_Text(SalesMan, "ACC_K", "UserName")
        Call Get_Dates_As_Name(FDate.Value, TDate.Value, "ACC_K", "FDate", "")
        Call Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
        Call Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
        '
        TSFilter = ""
        Call Auto_Size()
        Is_SP = True
        Call Flex_Ref()
    End Sub
    Private Sub FrmBAE7_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' T_NumRec is set before the dialog, and PassGo and SFilter are read back from shared
        ' state once it closes.
        T_NumRec = 104
        FrmFilterE.ShowDialog(Me)
        If PassGo = True Then
            TSFilter = SFilter
            Call Flex_Ref()
        End If
    End Sub
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next
        ' Users_Check(1) decides whether to ask for confirmation; otherwise T_NumRec is set to 6,
        ' the value of a Yes answer, so the delete goes ahead without asking.
        If Users_Check(1) = True Then
            T_NumRec = MsgBox(LMessage(6), vbYesNo + vbCritical, STitle)
        Else
            T_NumRec = 6
        End If
        If T_NumRec = 6 Then
            Me.Cursor = Cursors.WaitCursor
            Call Open_Net()
            ' Deletes by the Number in column 0 of each selected row. The grid is reloaded after the
            ' loop, so the count and the total below both come from the remaining rows.
            For Each Row As DataGridViewRow In DG.SelectedRows
                ' Each row is deleted by the key in column 0; DoEvents lets the form repaint
                ' between deletes.
                Call Data_Delete("ACC_K", " Where [Number] = " & DG.Item(0, Row.Index).Value)
                Application.DoEvents()
            Next
            Me.Cursor = Cursors.Default
            ' Called before the reload and again inside Flex_Ref, which sets the buttons from the
            ' remaining rows.
            Call S_Enabled()
            Call Close_Net()
            Call Flex_Ref()
            If Me.DG.RowCount > 0 Then
                Me.SQty.Text = "Visits Total : " & DG.Rows.Count
                If DatabaseType = DBType.SqlServer Then
                    GSQLCmd.CommandText = "Select Sum([Amount]) AS SAmount From ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter
                    GDR = GSQLCmd.ExecuteReader
                    GDR.Read()
                    Me.STotal.Text = "Total Amount : " & Math.Round(GDR.Item("SAmount"), Users_Digits)
                    GDR.Close()
                ElseIf DatabaseType = DBType.Access Then
                    AccessCmd.CommandText = "Select Sum([Amount]) AS SAmount From ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter
                    AccessDR = AccessCmd.ExecuteReader
                    AccessDR.Read()
                    Me.STotal.Text = "Total Amount : " & Math.Round(AccessDR.Item("SAmount"), Users_Digits)
                    AccessDR.Close()
                ElseIf DatabaseType = DBType.MySQL Then
                    MySQLCmd.CommandText = "Select Sum(Amount) AS SAmount From ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter
                    MyDR = MySQLCmd.ExecuteReader
                    MyDR.Read()
                    Me.STotal.Text = "Total Amount : " & Math.Round(MyDR.Item("SAmount"), Users_Digits)
                    MyDR.Close()
                End If
            Else
                Me.SQty.Text = "Visits Total : 0"
                Me.STotal.Text = "Total Amount : 0"
            End If
        End If
    End Sub
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        '
        If Me.DG.RowCount = 0 Then Exit Sub
        '
        Dim FFF As New FrmBNE7
        ' These shared values are set before the edit form opens: tCodeR cleared, New_Edit(2) from
        ' P04's enabled state, Is_Save(2) reset so only a save sets it.
        tCodeR = ""
        Me.DG.Focus()
        New_Edit(2) = P04.Enabled
        Is_Save(2) = False
        ' Val turns the current row's column 0 key into a number, giving 0 for empty or
        ' non-numeric text; P05 uses 0 for a new record.
        T_NumRec = Val(Me.DG.Item(0, Me.DG.CurrentRow.Index).Value)
        ' With Show, the next line runs at once, so a modeless edit refreshes when it closes.
        If Users_Check(10) = True Then
            AddHandler FFF.FormClosed, AddressOf FFF_FormClosed
            FFF.Show(Me)
        Else
            ' On the modal path ShowDialog returns only after the form closes, so the Is_Save(2)
            ' check below sees what the form left.
            FFF.ShowDialog(Me)
        End If
        If Is_Save(2) = True Then Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' Attached to each modeless edit form in P04 and P05; refreshes when slot 2 reports a save.
    ''' </summary>
    Private Sub FFF_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        If Is_Save(2) = True Then Call Flex_Ref()
    End Sub
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim FFF As New FrmBNE7
        tCodeR = ""
        Is_Save(2) = False
        New_Edit(2) = True
        ' A new record is signalled by T_NumRec 0 and New_Edit(2) True.
        T_NumRec = 0
        If Users_Check(10) = True Then
            AddHandler FFF.FormClosed, AddressOf FFF_FormClosed
            FFF.Show(Me)
        Else
            FFF.ShowDialog(Me)
        End If
        If Is_Save(2) = True Then Call Flex_Ref()
    End Sub
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are shared values set before printing; the footer copies the two total
        ' labels as they stand.
        Header = "* Salesmen Business Visits *"
        Footer = Me.SQty.Text & "    " & Me.STotal.Text
        Call ClassPrinterE.Print_DataGridView(DG)
    End Sub
    '=======================================================================================
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Resets the date range from ACC_K.FDate, then reloads.
        Call Get_Dates_As_Name(FDate.Value, TDate.Value, "ACC_K", "FDate", "")
        Call Flex_Ref()
    End Sub
    '=======================================================================================
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        ' After the column dialog confirms, Get_Fields reloads the layout lists before the
        ' refresh, so the new columns and captions line up.
        T_NumRec = 104
        FrmFixedE.ShowDialog(Me)
        If PassGo = True Then
            Call Get_Fields()
            Call Flex_Ref()
        End If
    End Sub
    '=======================================================================================
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' The grid itself is handed to the export form before it opens.
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        Dim DS As New DataSet
        ' Uses SWhere from the last refresh, not the current boxes, so the report matches the grid
        ' even if the filters have been edited without pressing Enter.
        Call Read_To_DataSet("SELECT * From ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter & " Order By ACC_K.FDate, ACC_K.Code1", "Visits", DS)
        Call ClassReportE.Print_Crystal(DS, 193, True)
        DS.Clear()
    End Sub

    '=======================================================================================
    Private Sub NoInv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoInv.SelectedIndexChanged, SalesMan.SelectedIndexChanged
        ' NoInv and SalesMan changes refresh only while Is_SP is True.
        If Is_SP = True Then Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Cascades from E_UserName: clears the three narrower choices and, for a chosen user, refills
    ''' NameE, NameA and SalesMan from active ACC_B rows (Allow = 1, Mos = 0), grouped to give
    ''' distinct values; Is_SP is held False throughout so one refresh runs at the end.
    ''' </summary>
    Private Sub E_JobType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles E_UserName.SelectedIndexChanged
        On Error Resume Next
        If Is_SP = False Then Exit Sub
        Is_SP = False
        SalesMan.Text = ""
        E_NameA.Text = ""
        E_NameE.Text = ""
        '
        If E_UserName.Text = "" Then
            Call Read_Text(SalesMan, "ACC_K", "UserName")
            Call Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
            Call Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
        Else
            Dim DS As New DataSet
            Dim I As Integer
            SalesMan.Items.Clear()
            E_NameA.Items.Clear()
            E_NameE.Items.Clear()
            Call Read_To_DataSet("SELECT [NameE] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" & SqlText(E_UserName.Text) & "' Group By [NameE]", "ACC_B_E", DS)
            For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                E_NameE.Items.Add(DS.Tables("ACC_B_E").Rows(I).Item("NameE").ToString)
            Next
            Call Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" & SqlText(E_UserName.Text) & "' Group By [NameA]", "ACC_B_E", DS)
            For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                E_NameA.Items.Add(DS.Tables("ACC_B_E").Rows(I).Item("NameA").ToString)
            Next
            Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" & SqlText(E_UserName.Text) & "' Group By [Name]", "ACC_B_E", DS)
            For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                SalesMan.Items.Add(DS.Tables("ACC_B_E").Rows(I).Item("Name").ToString)
            Next
            DS.Clear()
        End If
        '
        Is_SP = True
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Narrower cascade: E_UserName is kept, SalesMan and E_NameA are rebuilt; a chosen NameE
    ''' filters by NameE, otherwise by the user, and with both empty the full lists return.
    ''' </summary>
    Private Sub E_NameE_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles E_NameE.SelectedIndexChanged
        On Error Resume Next
        If Is_SP = False Then Exit Sub
        Is_SP = False
        SalesMan.Text = ""
        E_NameA.Text = ""
        If E_UserName.Text = "" And E_NameE.Text = "" Then
            Call Read_Text(SalesMan, "ACC_K", "UserName")
            Call Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
        Else
            Dim DS As New DataSet
            Dim I As Integer
            SalesMan.Items.Clear()
            E_NameA.Items.Clear()
            If E_NameE.Text = "" Then
                Call Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" & SqlText(E_UserName.Text) & "' Group By [NameA]", "ACC_B_E", DS)
                For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                    E_NameA.Items.Add(DS.Tables("ACC_B_E").Rows(I).Item("NameA").ToString)
                Next
                Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" & SqlText(E_UserName.Text) & "' Group By [Name]", "ACC_B_E", DS)
                For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                    SalesMan.Items.Add(DS.Tables("ACC_B_E").Rows(I).Item("Name").ToString)
                Next
            Else
                Call Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & SqlText(E_NameE.Text) & "' Group By [NameA]", "ACC_B_E", DS)
                For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                    E_NameA.Items.Add(DS.Tables("ACC_B_E").Rows(I).Item("NameA").ToString)
                Next
                Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & SqlText(E_NameE.Text) & "' Group By [Name]", "ACC_B_E", DS)
                For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                    SalesMan.Items.Add(DS.Tables("ACC_B_E").Rows(I).Item("Name").ToString)
                Next
            End If
            DS.Clear()
        End If
        Is_SP = True
        Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' Only SalesMan is rebuilt, filtered by the most specific non-empty choice, checked in the
    ''' order NameA, then NameE, then UserName.
    ''' </summary>
    Private Sub E_NameA_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles E_NameA.SelectedIndexChanged
        On Error Resume Next
        If Is_SP = False Then Exit Sub
        Is_SP = False
        SalesMan.Text = ""
        SalesMan.Items.Clear()
        If E_UserName.Text = "" And E_NameE.Text = "" And E_NameA.Text = "" Then
            Call Read_Text(SalesMan, "ACC_K", "UserName")
        Else
            Dim DS As New DataSet
            Dim i As Integer
            If E_NameE.Text = "" And E_NameA.Text = "" Then
                Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" & SqlText(E_UserName.Text) & "' Group By [Name]", "ACC_B_E", DS)
            ElseIf E_NameA.Text = "" Then
                Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & SqlText(E_NameE.Text) & "' Group By [Name]", "ACC_B_E", DS)
            Else
                Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameA = '" & SqlText(E_NameA.Text) & "' Group By [Name]", "ACC_B_E", DS)
            End If
            For i = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                SalesMan.Items.Add(DS.Tables("ACC_B_E").Rows(i).Item("Name").ToString)
            Next
            DS.Clear()
        End If
        Is_SP = True
        Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' Enter in any filter box reruns the query; it does nothing while Is_SP is False.
    ''' </summary>
    Private Sub Name1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Name1.KeyDown, NumDoc.KeyDown, Note.KeyDown, SalesMan.KeyDown, E_NameA.KeyDown, E_NameE.KeyDown, E_UserName.KeyDown, NoInv.KeyDown, FDate.KeyDown, TDate.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        ' Enter on the grid opens the same edit form as P04; SuppressKeyPress stops the grid from
        ' also moving to the next row.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            Dim FFF As New FrmBNE7
            T_NumRec = Val(Me.DG.Item(0, Me.DG.CurrentRow.Index).Value)
            New_Edit(2) = P04.Enabled
            Is_Save(2) = False
            If Users_Check(10) = True Then
                FFF.Show(Me)
            Else
                FFF.ShowDialog(Me)
            End If
            If Is_Save(2) = True Then Call Flex_Ref()
        End If
    End Sub
End Class
