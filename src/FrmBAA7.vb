''' <summary>
''' Lists visit records from ACC_K, joined to ACC_B and Employee, in a grid with a visit count and
''' an amount total, and opens them for adding, editing, deleting, printing and export.
''' Reading_Record turns the filter controls into a WHERE clause in SWhere. Flex_Ref runs that
''' clause, plus any TSFilter from the filter dialog, against SQL Server, Access or MySQL. The first
''' grid column is ACC_K.Number, the key that the delete and edit paths read back. The Is_SP flag
''' stops refreshes while the form loads or while the cascading combo boxes refill one another.
''' Get_Fields must run before Flex_Ref, because it builds the column lists that Flex_Size_Caption
''' uses.
''' </summary>
Public Class FrmBAA7
    ''' <summary>
    ''' Holds the old GroupBox1 width and then the change in width, so the resize handler can move
    ''' or widen every control by the same amount.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' One table that is reused for every refresh: Flex_Ref clears and reloads it rather than
    ''' making a new one.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' While False, Flex_Ref and the combo handlers do nothing, so programmatic changes to the
    ''' lists do not start queries.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' These four lists run in parallel: the same index in each describes one grid column.
    ''' Get_Fields puts the hidden key column at index 0.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    ''' <summary>
    ''' Extra SQL from the filter dialog (P02), added after SWhere in every query. It is empty until
    ''' that dialog succeeds.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' The WHERE clause that Reading_Record builds fresh on each Flex_Ref. The total query, the
    ''' delete path and the report also use it.
    ''' </summary>
    Dim SWhere As String
    ''' <summary>
    ''' Passed to Read_Records in Get_Fields, and inserted after "ACC_K.Number, " as the rest of the
    ''' SELECT column list in Flex_Ref.
    ''' </summary>
    Dim STable As String
    ''' <summary>
    ''' Escapes text for a quoted SQL literal. For MySQL, backslashes are doubled first, then single
    ''' quotes are doubled for every back end. For example, O'Ne\x becomes O''Ne\\x on MySQL and
    ''' O''Ne\x elsewhere.
    ''' </summary>
    Private Function SqlText(ByVal S As String) As String
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return Replace(S, "'", "''")
    End Function
    ''' <summary>
    ''' Writes the WHERE clause into the ByRef argument. Only the date delimiters differ between
    ''' back ends: Access needs # around dates, the others use quotes. Both dates are formatted with
    ''' R_Date, and BETWEEN includes both ends.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            SS = " Where [FDate] Between '" & Format$(FDate.Value, R_Date) & "' And '" & Format$(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [FDate] Between #" & Format$(FDate.Value, R_Date) & "# And #" & Format$(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [FDate] Between '" & Format$(FDate.Value, R_Date) & "' And '" & Format$(TDate.Value, R_Date) & "'"
        End If
        ' These LIKE tests are always added. With an empty box the pattern is '%%', which matches
        ' any value that is not null. Name1 is matched against either the name or the code.
        SS = SS & " And (ACC_K.Name1 Like '%" & SqlText(Name1.Text) & "%' Or ACC_K.Code1 Like '%" & SqlText(Name1.Text) & "%') And ACC_K.Note Like '%" & SqlText(Note.Text) & "%' And ACC_K.NumDoc Like '%" & SqlText(NumDoc.Text) & "%'"
        ' The combo filters below are exact matches, and each is added only when its box has text.
        If NoInv.Text <> "" Then SS = SS & " And ACC_K.NoInv = '" & SqlText(NoInv.Text) & "'"
        If E_NameA.Text <> "" Then SS = SS & " And Employee.NameA = '" & SqlText(E_NameA.Text) & "'"
        If E_NameE.Text <> "" Then SS = SS & " And Employee.NameE = '" & SqlText(E_NameE.Text) & "'"
        If SalesMan.Text <> "" Then SS = SS & " And ACC_K.UserName = '" & SqlText(SalesMan.Text) & "'"
        If E_JobType.Text <> "" Then SS = SS & " And Employee.JobType = '" & SqlText(E_JobType.Text) & "'"
        If Is_SP = False Then SS = SS & " And ACC_K.Number = 0"
        ' For MySQL, the finished clause gets one more pass through Replace_MySql, after escaping.
        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)
    End Sub
    ''' <summary>
    ''' Rebuilds the column lists. Index 0 is seeded as ACC_K.Number with width 0, so the list lines
    ''' up with the first column of the SELECT in Flex_Ref. Read_Records then adds the other
    ''' columns, using the same 4 that P02 and P08 put in T_NumRec.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Field_List.Items.Add("ACC_K.Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 4)
    End Sub
    ''' <summary>
    ''' Fits the form inside the main window, with a 20-pixel margin. Changing Width and Height
    ''' raises SizeChanged, which then lays out the child controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    ''' <summary>
    ''' Works out how much GroupBox1 grew and moves the right-hand controls by that amount. Example:
    ''' GroupBox1 is 800 wide and the form becomes 1000, so GroupBox1 becomes 960 and Xi is 160. The
    ''' date and combo controls move right by 160, and Name1 and Note grow 160 wider.
    ''' </summary>
    Private Sub FrmBAA7_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        ' Xi can be negative when the form shrinks, and then controls move left.
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        Label3.Left = Label3.Left + Xi
        FDate.Left = FDate.Left + Xi
        Label4.Left = Label4.Left + Xi
        TDate.Left = TDate.Left + Xi
        Label2.Left = Label2.Left + Xi
        SalesMan.Left = SalesMan.Left + Xi

        Label5.Left = Label5.Left + Xi
        E_JobType.Left = E_JobType.Left + Xi
        Label7.Left = Label7.Left + Xi
        E_NameA.Left = E_NameA.Left + Xi
        Label9.Left = Label9.Left + Xi
        E_NameE.Left = E_NameE.Left + Xi

        Label8.Left = Label8.Left + Xi
        NoInv.Left = NoInv.Left + Xi

        Label1.Left = Label1.Left + Xi
        Name1.Width = Name1.Width + Xi

        Label12.Left = Label12.Left + Xi
        Note.Width = Note.Width + Xi


        SubTotal.Width = SubTotal.Width + Xi
        ' The grid fills the height left over after the tool strip, the filter group and the total
        ' panel, minus a fixed 62 pixels.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The count label and the total label each take one third of the panel width.
        SQty.Width = SubTotal.Width / 3
        STotal.Width = SubTotal.Width / 3
    End Sub
    ''' <summary>
    ''' Sets which buttons are enabled. Adding (P05) depends only on permission 145. Deleting and
    ''' editing need at least one row and their own permission. Print, export and report need only
    ''' rows.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        P05.Enabled = Users_CheckL(145)
        If DG.RowCount > 0 Then
            P03.Enabled = Users_CheckL(146)
            P04.Enabled = Users_CheckL(144)
            P06.Enabled = True
            P09.Enabled = True
            P10.Enabled = True
        Else
            P03.Enabled = False
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
        End If
        ' This runs after the branch, so the P08 dialog follows permission 0 even when the grid is
        ' empty.
        P08.Enabled = Users_CheckL(0)
    End Sub
    ''' <summary>
    ''' Reloads the grid and then the totals. The binding is detached and DT cleared before the
    ''' load, so the old rows do not stay behind. Under On Error Resume Next, a failed query leaves
    ''' an empty grid and shows the error text.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        If Is_SP = False Then Exit Sub
        Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        ' Clears any error left by earlier lines, so the check after the load reports only errors
        ' from this query.
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then
            ' ACC_K.Number is listed first, so grid column 0 holds the record key that P03, P04
            ' and DG_KeyDown read. The same join and ORDER BY are repeated for each back end.
            GSQLCmd = New SqlClient.SqlCommand("SELECT ACC_K.Number, " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter & " Order By ACC_K.FDate, ACC_K.Code1", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand("SELECT ACC_K.Number, " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter & " Order By ACC_K.FDate, ACC_K.Code1", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT ACC_K.Number, " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter & " Order By ACC_K.FDate, ACC_K.Code1", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            S_Enabled()
        End If
        ' Applies the captions and widths from the parallel lists. Width 0 keeps the key column
        ' out of sight.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        ' The total reuses the command object with new CommandText and the same SWhere and
        ' TSFilter, so it covers exactly the listed rows. SUM gives NULL when no Amount is
        ' present, and IsDBNull turns that into 0. Example: 1234.5678 with Users_Digits = 2 shows
        ' 1234.57.
        If DG.RowCount > 0 Then
            SQty.Text = "عدد الزيارات : " & DG.Rows.Count
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select Sum([Amount]) AS SAmount From ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter
                GDR = GSQLCmd.ExecuteReader()
                GDR.Read()
                STotal.Text = "القيمة الإجمالية : " & Math.Round(If(IsDBNull(GDR("SAmount")), 0, GDR("SAmount")), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum([Amount]) AS SAmount From ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter
                AccessDR = AccessCmd.ExecuteReader()
                AccessDR.Read()
                STotal.Text = "القيمة الإجمالية : " & Math.Round(If(IsDBNull(AccessDR("SAmount")), 0, AccessDR("SAmount")), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(Amount) AS SAmount From ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter
                MyDR = MySQLCmd.ExecuteReader()
                MyDR.Read()
                STotal.Text = "القيمة الإجمالية : " & Math.Round(If(IsDBNull(MyDR("SAmount")), 0, MyDR("SAmount")), Users_Digits)
                MyDR.Close()
            End If
        Else
            SQty.Text = "عدد الزيارات : 0"
            STotal.Text = "القيمة الإجمالية : 0"
        End If
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sets grid-wide row colours, cyan with white for alternate rows. This runs on every formatted
    ''' cell, not once.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Escape closes the form and F5 reruns the current query.
    ''' </summary>
    Private Sub FrmBAA7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Is_SP stays False while the combo boxes and the default date range are filled, so their
    ''' change events do not query. It is then set True and one refresh is done.
    ''' </summary>
    Private Sub FrmBAA7_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Is_SP = False
        Read_Text(SalesMan, "ACC_K", "UserName")
        Get_Dates_As_Name(FDate.Value, TDate.Value, "ACC_K", "FDate", "")
        Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
        Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
        TSFilter = ""
        Auto_Size()
        Is_SP = True
        Flex_Ref()
    End Sub
    Private Sub FrmBAA7_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' T_NumRec = 4 goes to the filter dialog through a shared variable. The result comes back in
    ''' PassGo and SFilter and is kept in TSFilter for all later queries.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 4
        FrmFilterA.ShowDialog(Me)
        If PassGo = True Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Deletes every selected row. If Users_Check(1) is True, the user must confirm first: 6 is the
    ''' value MsgBox returns for Yes. Otherwise 6 is set directly and the delete goes ahead without
    ''' asking.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next
        If Users_Check(1) = True Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle)
        Else
            T_NumRec = 6
        End If
        If T_NumRec = 6 Then
            Cursor = Cursors.WaitCursor
            Open_Net()
            Dim I As DataGridViewRow
            For Each I In DG.SelectedRows
                ' The key comes from column 0 of each selected row, which is the ACC_K.Number
                ' placed first by Flex_Ref.
                Data_Delete("ACC_K", " Where [Number] = " & DG(0, I.Index).Value)
                ' Lets the window repaint between deletes when many rows are selected.
                Application.DoEvents()
            Next
            ' The refresh happens before the totals are worked out again below, so DG.RowCount
            ' reflects the rows that remain.
            Flex_Ref()
            Cursor = Cursors.Default
            S_Enabled()
            If DG.RowCount > 0 Then
                SQty.Text = "عدد الزيارات : " & DG.Rows.Count
                If DatabaseType = DBType.SqlServer Then
                    GSQLCmd.CommandText = "Select Sum([Amount]) AS SAmount From ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter
                    GDR = GSQLCmd.ExecuteReader()
                    GDR.Read()
                    STotal.Text = "القيمة الإجمالية : " & Math.Round(GDR("SAmount"), Users_Digits)
                    GDR.Close()
                ElseIf DatabaseType = DBType.Access Then
                    AccessCmd.CommandText = "Select Sum([Amount]) AS SAmount From ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter
                    AccessDR = AccessCmd.ExecuteReader()
                    AccessDR.Read()
                    STotal.Text = "القيمة الإجمالية : " & Math.Round(AccessDR("SAmount"), Users_Digits)
                    AccessDR.Close()
                ElseIf DatabaseType = DBType.MySQL Then
                    MySQLCmd.CommandText = "Select Sum(Amount) AS SAmount From ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter
                    MyDR = MySQLCmd.ExecuteReader()
                    MyDR.Read()
                    STotal.Text = "القيمة الإجمالية : " & Math.Round(MyDR("SAmount"), Users_Digits)
                    MyDR.Close()
                End If
            Else
                SQty.Text = "عدد الزيارات : 0"
                STotal.Text = "القيمة الإجمالية : 0"
            End If
            ' Closes the connection that Open_Net opened before the deletes.
            Close_Net()
        End If
    End Sub
    ''' <summary>
    ''' Opens the editor for the current row, from the button or a double-click. T_NumRec carries
    ''' the key, and New_Edit(2) takes P04's enabled state. Is_Save(2) is reset first, so a later
    ''' True means the editor saved.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim FF As New FrmBNA7
        tCodeR = ""
        DG.Focus()
        New_Edit(2) = P04.Enabled
        Is_Save(2) = False
        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
        ' With Users_Check(10), the editor is modeless. Show returns at once, so the refresh below
        ' sees False and FF_FormClosed does the refresh when the editor closes. Otherwise
        ' ShowDialog blocks and the line after it refreshes.
        If Users_Check(10) = True Then
            AddHandler FF.FormClosed, AddressOf FF_FormClosed
            FF.Show(Me)
        Else
            FF.ShowDialog(Me)
        End If
        If Is_Save(2) = True Then Flex_Ref()
    End Sub
    ''' <summary>
    ''' Called when a modeless editor closes. It reloads the grid only if that editor set
    ''' Is_Save(2).
    ''' </summary>
    Private Sub FF_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        If Is_Save(2) = True Then Flex_Ref()
    End Sub
    ''' <summary>
    ''' Opens the same editor as P04 for a new record: T_NumRec 0 and New_Edit(2) True. It uses the
    ''' same modal or modeless choice and the same refresh rule.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim FF As New FrmBNA7
        tCodeR = ""
        Is_Save(2) = False
        New_Edit(2) = True
        T_NumRec = 0
        If Users_Check(10) = True Then
            AddHandler FF.FormClosed, AddressOf FF_FormClosed
            FF.Show(Me)
        Else
            FF.ShowDialog(Me)
        End If
        If Is_Save(2) = True Then Flex_Ref()
    End Sub
    ''' <summary>
    ''' Header and Footer are shared values that the printer class reads, so they are set before the
    ''' call. The footer repeats the count and total labels.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P06.Click
        Header = "* جدول زيارات البائعين *"
        Footer = SQty.Text + "    " + STotal.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub
    ''' <summary>
    ''' Resets FDate and TDate to the range that Get_Dates_As_Name gives for ACC_K.FDate, then
    ''' reloads.
    ''' </summary>
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Get_Dates_As_Name(FDate.Value, TDate.Value, "ACC_K", "FDate", "")
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Column setup dialog, again with T_NumRec = 4. When it succeeds, the column lists are rebuilt
    ''' before the reload so the new layout takes effect.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 4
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
    ''' <summary>
    ''' The report query uses the same joins, filters and order as the grid but selects every
    ''' column. It is loaded into a dataset table named "Visits" for report 93.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        Dim DS As New DataSet
        Read_To_DataSet("SELECT * From ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN ACC_K ON ACC_B.Name = ACC_K.UserName)" & SWhere & TSFilter & " Order By ACC_K.FDate, ACC_K.Code1", "Visits", DS)
        ClassReportA.Print_Crystal(DS, 93, True)
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Changing the invoice or salesman combo reloads the grid, except while Is_SP is False.
    ''' </summary>
    Private Sub NoInv_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoInv.SelectedIndexChanged, SalesMan.SelectedIndexChanged
        If Is_SP = True Then Flex_Ref()
    End Sub
    ''' <summary>
    ''' Filters the dependent combos by job type. Is_SP is turned off while SalesMan, E_NameA and
    ''' E_NameE are cleared and refilled, so their own handlers do not start a query each. Then one
    ''' refresh runs.
    ''' </summary>
    Private Sub E_JobType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles E_JobType.SelectedIndexChanged
        On Error Resume Next
        If Is_SP = True Then
            Is_SP = False
            SalesMan.Text = ""
            E_NameA.Text = ""
            E_NameE.Text = ""
            ' With no job type, the full lists are restored. Otherwise each list holds only values
            ' from ACC_B.Allow = 1 and Employee.Mos = 0 for that job type, and GROUP BY removes
            ' duplicates.
            If E_JobType.Text = "" Then
                Read_Text(SalesMan, "ACC_K", "UserName")
                Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
                Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
            Else
                Dim I As Integer
                Dim DS As DataSet = New DataSet
                SalesMan.Items.Clear()
                E_NameA.Items.Clear()
                E_NameE.Items.Clear()

                Read_To_DataSet("SELECT [NameE] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & SqlText(E_JobType.Text) & "' Group By [NameE]", "ACC_B_E", DS)
                For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                    E_NameE.Items.Add(DS.Tables("ACC_B_E").Rows(I).Item("NameE").ToString)
                Next

                Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & SqlText(E_JobType.Text) & "' Group By [NameA]", "ACC_B_E", DS)
                For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                    E_NameA.Items.Add(DS.Tables("ACC_B_E").Rows(I).Item("NameA").ToString)
                Next

                Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & SqlText(E_JobType.Text) & "' Group By [Name]", "ACC_B_E", DS)
                For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                    SalesMan.Items.Add(DS.Tables("ACC_B_E").Rows(I).Item("Name").ToString)
                Next

                DS.Clear()
            End If
            Is_SP = True
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' The next level of the cascade: E_NameE limits E_NameA and SalesMan. E_NameE itself is not
    ''' cleared.
    ''' </summary>
    Private Sub E_NameE_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles E_NameE.SelectedIndexChanged
        On Error Resume Next
        If Is_SP = True Then
            Is_SP = False
            SalesMan.Text = ""
            E_NameA.Text = ""
            ' The full lists come back only when both job type and E_NameE are empty. If E_NameE
            ' alone is empty, the lists are limited by job type. Otherwise they are limited by
            ' E_NameE.
            If E_JobType.Text = "" And E_NameE.Text = "" Then
                Read_Text(SalesMan, "ACC_K", "UserName")
                Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
            Else
                Dim I As Integer
                Dim DS As DataSet = New DataSet
                SalesMan.Items.Clear()
                E_NameA.Items.Clear()
                If E_NameE.Text = "" Then
                    Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & SqlText(E_JobType.Text) & "' Group By [NameA]", "ACC_B_E", DS)
                    For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                        E_NameA.Items.Add(DS.Tables("ACC_B_E").Rows(I).Item("NameA").ToString)
                    Next
                    Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & SqlText(E_JobType.Text) & "' Group By [Name]", "ACC_B_E", DS)
                    For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                        SalesMan.Items.Add(DS.Tables("ACC_B_E").Rows(I).Item("Name").ToString)
                    Next
                Else
                    Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & SqlText(E_NameE.Text) & "' Group By [NameA]", "ACC_B_E", DS)
                    For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                        E_NameA.Items.Add(DS.Tables("ACC_B_E").Rows(I).Item("NameA").ToString)
                    Next
                    Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & SqlText(E_NameE.Text) & "' Group By [Name]", "ACC_B_E", DS)
                    For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                        SalesMan.Items.Add(DS.Tables("ACC_B_E").Rows(I).Item("Name").ToString)
                    Next
                End If
                DS.Clear()
            End If
            Is_SP = True
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' The last level: only SalesMan is refilled. The most specific non-empty filter wins, in the
    ''' order E_NameA, then E_NameE, then job type.
    ''' </summary>
    Private Sub E_NameA_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles E_NameA.SelectedIndexChanged
        On Error Resume Next
        If Is_SP = True Then
            Is_SP = False
            SalesMan.Text = ""
            SalesMan.Items.Clear()
            If E_JobType.Text = "" And E_NameE.Text = "" And E_NameA.Text = "" Then
                Read_Text(SalesMan, "ACC_K", "UserName")
            Else
                Dim I As Integer
                Dim DS As DataSet = New DataSet
                If E_NameE.Text = "" And E_NameA.Text = "" Then
                    Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & SqlText(E_JobType.Text) & "' Group By [Name]", "ACC_B_E", DS)
                ElseIf E_NameA.Text = "" Then
                    Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & SqlText(E_NameE.Text) & "' Group By [Name]", "ACC_B_E", DS)
                Else
                    Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameA = '" & SqlText(E_NameA.Text) & "' Group By [Name]", "ACC_B_E", DS)
                End If
                For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                    SalesMan.Items.Add(DS.Tables("ACC_B_E").Rows(I).Item("Name").ToString)
                Next

                DS.Clear()
            End If
            Is_SP = True
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Pressing Enter in any filter control reruns the query with the current filter values.
    ''' </summary>
    Private Sub Name1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Name1.KeyDown, Note.KeyDown, NoInv.KeyDown, NumDoc.KeyDown, SalesMan.KeyDown, FDate.KeyDown, TDate.KeyDown, E_JobType.KeyDown, E_NameE.KeyDown, E_NameA.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub
    ''' <summary>
    ''' Enter in the grid opens the editor for the current row, like P04. SuppressKeyPress stops the
    ''' grid from also moving to the next row.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            Dim FF As New FrmBNA7
            T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
            New_Edit(2) = P04.Enabled
            Is_Save(2) = False
            If Users_Check(10) = True Then
                FF.Show(Me)
            Else
                FF.ShowDialog(Me)
            End If
            ' This refresh acts on what the editor saved when it ran modally, because ShowDialog
            ' blocks until it closes.
            If Is_Save(2) = True Then Flex_Ref()
        End If
    End Sub
End Class
