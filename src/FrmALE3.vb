''' <summary>
''' Lists salesman records from ACC_B joined to Employee on Code, filtered by the form's text boxes
''' and combo boxes, on whichever of three database backends is configured. Flex_Ref builds the
''' WHERE clause, reloads the grid and stores a Number-only copy of the query in GSearch(4); the
''' change events call it, and the Is_SP flag holds it off until Load has filled the controls.
''' Clicking a row toggles an "X" in its Sselect column in both the table and the grid, after Load
''' has cleared every mark. Add and Edit open FrmANE3 modally, passing values through shared globals
''' (T_NumRec, tCodeR, Is_Save(23), New_Edit(23)), then reload the whole list or only the current
''' row. The caller reads the result from DialogResult: Yes for reports, OK to open a row, Cancel
''' otherwise.
''' </summary>
Public Class FrmALE3
    ''' <summary>
    ''' Value of Users_Check(10) saved at Load and put back in FormClosing.
    ''' </summary>
    Private Ek As Boolean
    ''' <summary>
    ''' Change in grid width during a resize, used to shift the right-hand controls.
    ''' </summary>
    Private Xi As Integer
    ''' <summary>
    ''' Number of the row sent to FrmANE3 for editing, so Write_DG can fetch that same row again.
    ''' </summary>
    Private Ni As Integer
    ''' <summary>
    ''' One table reused by every reload: it is cleared and refilled, not replaced.
    ''' </summary>
    Private DT As New DataTable
    ''' <summary>
    ''' Stays False until Load has set the starting filter values, so the change events that fire
    ''' while the controls fill run no query.
    ''' </summary>
    Private Is_SP As Boolean = False
    ''' <summary>
    ''' Extra SQL condition returned by FrmFilterE, added after S1 on every reload until the form
    ''' closes.
    ''' </summary>
    Private TSFilter As String
    Private S1 As String
    Private SCodeR As String
    ''' <summary>
    ''' Fetches one joined row by Ni and writes it into columns 1 to 8 of the current grid row,
    ''' refreshing the edited record without a full reload. Each grid index is one more than the
    ''' field's place in this SELECT, because column 0 holds Number. Any error, including a read
    ''' that finds no row, jumps to label 1.
    ''' </summary>
    Private Sub Write_DG()
        On Error GoTo 1
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT ACC_B.Code, ACC_B.Name, Employee.UserName, Employee.NameA, Employee.NameE, ACC_B.NameR, ACC_B.Note, ACC_B.Sselect FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Number = " & Ni
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            DG(1, DG.CurrentRow.Index).Value = GDR("Code")
            DG(2, DG.CurrentRow.Index).Value = GDR("Name")
            DG(3, DG.CurrentRow.Index).Value = GDR("UserName")
            DG(4, DG.CurrentRow.Index).Value = GDR("NameA")
            DG(5, DG.CurrentRow.Index).Value = GDR("NameE")
            DG(6, DG.CurrentRow.Index).Value = GDR("NameR")
            DG(7, DG.CurrentRow.Index).Value = GDR("Note")
            DG(8, DG.CurrentRow.Index).Value = GDR("Sselect")
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT ACC_B.Code, ACC_B.Name, Employee.UserName, Employee.NameA, Employee.NameE, ACC_B.NameR, ACC_B.Note, ACC_B.Sselect FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Number = " & Ni
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            DG(1, DG.CurrentRow.Index).Value = AccessDR("Code")
            DG(2, DG.CurrentRow.Index).Value = AccessDR("Name")
            DG(3, DG.CurrentRow.Index).Value = AccessDR("UserName")
            DG(4, DG.CurrentRow.Index).Value = AccessDR("NameA")
            DG(5, DG.CurrentRow.Index).Value = AccessDR("NameE")
            DG(6, DG.CurrentRow.Index).Value = AccessDR("NameR")
            DG(7, DG.CurrentRow.Index).Value = AccessDR("Note")
            DG(8, DG.CurrentRow.Index).Value = AccessDR("Sselect")
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then

            MySQLCmd.CommandText = "SELECT ACC_B.Code, ACC_B.Name, Employee.UserName, Employee.NameA, Employee.NameE, ACC_B.NameR, ACC_B.Note, ACC_B.Sselect FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Number = " & Ni
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            DG(1, DG.CurrentRow.Index).Value = MyDR("Code")
            DG(2, DG.CurrentRow.Index).Value = MyDR("Name")
            DG(3, DG.CurrentRow.Index).Value = MyDR("UserName")
            DG(4, DG.CurrentRow.Index).Value = MyDR("NameA")
            DG(5, DG.CurrentRow.Index).Value = MyDR("NameE")
            DG(6, DG.CurrentRow.Index).Value = MyDR("NameR")
            DG(7, DG.CurrentRow.Index).Value = MyDR("Note")
            DG(8, DG.CurrentRow.Index).Value = MyDR("Sselect")
            MyDR.Close()
        End If
        Exit Sub
1:      If DatabaseType = DBType.SqlServer AndAlso GDR IsNot Nothing Then GDR.Close()
        If DatabaseType = DBType.Access AndAlso AccessDR IsNot Nothing Then AccessDR.Close()
        If DatabaseType = DBType.MySQL AndAlso MyDR IsNot Nothing Then MyDR.Close()
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Add depends on Users_EmpChk(3), Edit on Users_EmpChk(2) and at least one row, Reports only
    ''' on rows being present.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        P05.Enabled = Users_EmpChk(3)            'Add
        If DG.RowCount > 0 Then
            P03.Enabled = True                  'Reports
            P04.Enabled = Users_EmpChk(2)       'Edit
        Else
            P03.Enabled = False                 'Reports
            P04.Enabled = False                 'Edit
        End If
        ' Add also needs a user name, because P05 passes E_UserName.Text on to FrmANE3 through
        ' tCodeR.
        If E_UserName.Text = "" Then
            P05.Enabled = False                 'Add
        End If
    End Sub
    ''' <summary>
    ''' Doubles single quotes so a value stays inside its SQL literal, e.g. O'Neil becomes O''Neil;
    ''' MySQL also treats backslash as an escape, so a\b becomes a\\b there.
    ''' </summary>
    Private Function Sql_Text(ByVal Value As String) As String
        Value = Replace(Value, "'", "''")
        If DatabaseType = DBType.MySQL Then
            Value = Replace(Value, "\", "\\")
        End If
        Return Value
    End Function
    Private Sub Flex_Ref()
        On Error Resume Next
        If Is_SP = False Then
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor
        ' The grid is unbound before the table is cleared and refilled, then bound again further
        ' down.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        ' Each box is wrapped as '%text%', so an empty box gives '%%' and matches any non-null
        ' value. The NameR box is compared with both CodeR and NameR. Allow = 1 and Mos = 0 are
        ' always applied.
        S1 = " Where ACC_B.Code Like '%" & Sql_Text(SCode.Text) & "%' And ACC_B.Name Like '%" & Sql_Text(SName.Text) & "%'" &
             " And (ACC_B.CodeR Like '%" & Sql_Text(NameR.Text) & "%' Or ACC_B.NameR Like '%" & Sql_Text(NameR.Text) & "%')" &
             " And ACC_B.Phone1 Like '%" & Sql_Text(Phone1.Text) & "%' And Employee.Nationality Like '%" & Sql_Text(E_Nationality.Text) & "%'" &
             " And Employee.NameA Like '%" & Sql_Text(E_NameA.Text) & "%' And Employee.NameE Like '%" & Sql_Text(E_NameE.Text) & "%'" &
             " And Employee.UserName Like '%" & Sql_Text(E_UserName.Text) & "%' And ACC_B.Allow = 1" &
             " And Employee.Mos = 0"

        ' SP text "Joining" keeps rows whose SP is false and "Leaving" keeps rows whose SP is
        ' true; any other text adds no SP condition. SQL Server gets the value as a quoted string,
        ' Access and MySQL as a boolean literal.
        If SP.Text = "Joining" And DatabaseType = DBType.SqlServer Then                            'SQL Server
            S1 = S1 + " And ACC_B.SP = 'False'"
        End If

        If SP.Text = "Joining" And DatabaseType <> DBType.SqlServer Then                           'Access,MySQL Server
            S1 = S1 + " And ACC_B.SP = False"
        End If

        If SP.Text = "Leaving" And DatabaseType = DBType.SqlServer Then                            'SQL Server
            S1 = S1 + " And ACC_B.SP = 'True'"
        End If

        If SP.Text = "Leaving" And DatabaseType <> DBType.SqlServer Then                           'Access,MySQL Server
            S1 = S1 + " And ACC_B.SP = True"
        End If

        ' All three branches run the same SELECT. GSearch(4) receives the same FROM, WHERE and
        ' ORDER BY, but selects only Number.
        If DatabaseType = DBType.SqlServer Then                                                    'SQL Server
            GSQLCmd = New SqlClient.SqlCommand("SELECT ACC_B.Number, ACC_B.Code, ACC_B.Name, Employee.UserName, Employee.NameA, Employee.NameE, ACC_B.NameR, ACC_B.Note, ACC_B.Sselect FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & S1 & TSFilter & " Order By ACC_B.Code", GSQLConnection)
            GSearch(4) = "SELECT ACC_B.Number FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & S1 & TSFilter & " Order By ACC_B.Code"
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand("SELECT ACC_B.Number, ACC_B.Code, ACC_B.Name, Employee.UserName, Employee.NameA, Employee.NameE, ACC_B.NameR, ACC_B.Note, ACC_B.Sselect FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & S1 & TSFilter & " Order By ACC_B.Code", AccessConnection)
            GSearch(4) = "SELECT ACC_B.Number FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & S1 & TSFilter & " Order By ACC_B.Code"
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT ACC_B.Number, ACC_B.Code, ACC_B.Name, Employee.UserName, Employee.NameA, Employee.NameE, ACC_B.NameR, ACC_B.Note, ACC_B.Sselect FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & S1 & TSFilter & " Order By ACC_B.Code", MySQLConnection)
            GSearch(4) = "SELECT ACC_B.Number FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & S1 & TSFilter & " Order By ACC_B.Code"
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If

        ' These indices follow the nine-column SELECT order. Column 0 (Number) is hidden but still
        ' read by P04 and DG_Click.
        DG.Columns(1).HeaderText = "Salesman Code"
        DG.Columns(2).HeaderText = "Salesman Name"
        DG.Columns(3).HeaderText = "Team"
        DG.Columns(4).HeaderText = "Supervisor Name"
        DG.Columns(5).HeaderText = "Director Name"
        DG.Columns(6).HeaderText = "Path Name"
        DG.Columns(7).HeaderText = "Notes"
        DG.Columns(8).HeaderText = "#"

        DG.Columns(1).Width = 70
        DG.Columns(3).Width = 90
        DG.Columns(4).Width = 120
        DG.Columns(5).Width = 120
        DG.Columns(6).Width = 120
        DG.Columns(7).Width = 200
        DG.Columns(8).Width = 20
        DG.Columns(0).Visible = False
        DG.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill


        If DG.RowCount > 0 Then
            TQty.Text = "Salesmen Total : " & DG.Rows.Count

        Else
            TQty.Text = "Salesmen Total : 0"
        End If
        Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Sets the grid's default styles on each formatting event, so rows alternate light green and
    ''' white.
    ''' </summary>
    Private Sub DG_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting

        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White

    End Sub
    ''' <summary>
    ''' Widening the form by 100 makes GroupBox1 and the grid 100 wider, so Xi = 100. The right-hand
    ''' labels and boxes then move 100 to the right, and SName, NameR and SubTotal grow by 100.
    ''' </summary>
    Private Sub FrmALE3_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        GroupBox1.Width = Width - 40
        Xi = DG.Width
        DG.Width = GroupBox1.Width
        Xi = DG.Width - Xi
        Label4.Left = Label4.Left + Xi
        E_UserName.Left = E_UserName.Left + Xi
        Label28.Left = Label28.Left + Xi
        SP.Left = SP.Left + Xi
        Label8.Left = Label8.Left + Xi
        Phone1.Left = Phone1.Left + Xi
        Label36.Left = Label36.Left + Xi
        E_Nationality.Left = E_Nationality.Left + Xi
        Label6.Left = Label6.Left + Xi
        E_NameA.Left = E_NameA.Left + Xi
        Label10.Left = Label10.Left + Xi
        E_NameE.Left = E_NameE.Left + Xi
        SName.Width = SName.Width + Xi
        NameR.Width = NameR.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' The grid takes the height left after the toolbar, the filter group, the totals bar and a
        ' fixed 62 margin.
        DG.Height = Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        TQty.Width = SubTotal.Width / 3
    End Sub
    ''' <summary>
    ''' Escape closes with Cancel; F5 reloads with the current filters.
    ''' </summary>
    Private Sub FrmALE3_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    Private Sub FrmALE3_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Clears the selection mark on every ACC_B row, so clicks made earlier do not carry into
        ' this session.
        Call Data_UpDate("ACC_B", "[SSelect] = ''", "")
        Is_SP = False
        TSFilter = ""
        ' Users_Check(10) is turned off while this form is open and restored from Ek on close.
        Ek = Users_Check(10)
        Users_Check(10) = False
        ' The name and nationality lists are filled only from employees with Mos = 0, the same
        ' condition the grid query uses.
        Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
        Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
        Read_Text_Where(E_Nationality, "Employee", "Nationality", " Where Mos = 0")

        ' The globals tCode, tName and tCodeR set the starting filters. Setting SCode.Text fires
        ' TextChanged, but Flex_Ref returns early until Is_SP is set, so only the call below runs
        ' a query.
        SCode.Text = tCode
        SName.Text = tName
        SCodeR = tCodeR
        E_UserName.Text = SCodeR
        Is_SP = True
        Flex_Ref()
    End Sub
    Private Sub FrmALE3_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Users_Check(10) = Ek
    End Sub
    Private Sub P01_Click(sender As Object, e As EventArgs) Handles P01.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
    Private Sub P02_Click(sender As Object, e As EventArgs) Handles P02.Click
        ' T_NumRec = 150 is handed to FrmFilterE. When PassGo comes back True, SFilter becomes the
        ' extra condition on every later reload.
        T_NumRec = 150
        FrmFilterE.ShowDialog(Me)
        If PassGo = True Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub
    Private Sub P03_Click(sender As Object, e As EventArgs) Handles P03.Click
        If DG.RowCount > 0 Then
            DialogResult = Windows.Forms.DialogResult.Yes           'إستعرض تقرير
            DG.Focus()
            Close()
        End If
    End Sub
    Private Sub P04_Click(sender As Object, e As EventArgs) Handles P04.Click
        On Error Resume Next
        ' New_Edit(23) takes the Edit button's state, and Is_Save(23) is reset so only a save in
        ' FrmANE3 sets it to True.
        Dim newMDIChild As New FrmANE3
        'تعديل
        New_Edit(23) = P04.Enabled                          'Edit
        DG.Focus()
        Is_Save(23) = False
        'للدخول بى القيود 
        tCodeR = E_UserName.Text
        ' Number from hidden column 0 goes to FrmANE3 through T_NumRec and is kept in Ni for
        ' Write_DG. After a save, only the current row is refreshed.
        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)    'Number
        Ni = T_NumRec
        newMDIChild.ShowDialog(Me)
        newMDIChild.Dispose()
        If Is_Save(23) = True Then
            Write_DG()
        End If
    End Sub
    Private Sub P05_Click(sender As Object, e As EventArgs) Handles P05.Click
        On Error Resume Next
        ' FrmANE3 gets T_NumRec = 0 and New_Edit(23) = True. After a save the whole list is
        ' reloaded, so the new record appears in code order.
        Dim newMDIChild As New FrmANE3
        ' اضافة حساب جديد
        T_NumRec = 0
        'للدخول بى القيود 
        tCodeR = E_UserName.Text
        Is_Save(23) = False
        New_Edit(23) = True
        newMDIChild.ShowDialog(Me)
        newMDIChild.Dispose()
        If Is_Save(23) = True Then
            Flex_Ref()
        End If
    End Sub
    Private Sub P06_Click(sender As Object, e As EventArgs) Handles P06.Click
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Reloads on every keystroke in these boxes. Flex_Ref does nothing until Is_SP is set.
    ''' </summary>
    Private Sub SCode_TextChanged(sender As Object, e As EventArgs) Handles SCode.TextChanged, SName.TextChanged, NameR.TextChanged, Phone1.TextChanged
        Flex_Ref()
    End Sub
    Private Sub SCode_KeyDown(sender As Object, e As KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, NameR.KeyDown, Phone1.KeyDown, E_UserName.KeyDown, E_NameA.KeyDown, E_NameE.KeyDown, E_Nationality.KeyDown, SP.KeyDown
        If e.KeyCode = Keys.Enter Then
            DG.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Combo changes reload only after Load has finished filling the controls.
    ''' </summary>
    Private Sub SP_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SP.SelectedIndexChanged, E_UserName.SelectedIndexChanged, E_NameA.SelectedIndexChanged, E_NameE.SelectedIndexChanged, E_Nationality.SelectedIndexChanged
        If Is_SP = True Then
            Flex_Ref()
        End If
    End Sub
    Private Sub DG_KeyDown(sender As Object, e As KeyEventArgs) Handles DG.KeyDown
        ' SuppressKeyPress keeps the grid from moving to the next row on Enter, so the caller sees
        ' the row the user chose.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            DialogResult = Windows.Forms.DialogResult.OK        'فتح
            Close()
        End If
    End Sub
    Private Sub DG_MouseDoubleClick(sender As Object, e As EventArgs) Handles DG.MouseDoubleClick
        If DG.RowCount > 0 Then
            DialogResult = Windows.Forms.DialogResult.OK        'فتح
            Close()
        End If
    End Sub
    ''' <summary>
    ''' Toggles the mark in the last column (Sselect) for the current row, both in ACC_B by Number
    ''' and in the grid. For example, a row with Number 17 and an empty mark gets 'X' in the table
    ''' where Number = 17, and the cell shows "X".
    ''' </summary>
    Private Sub DG_Click(sender As Object, e As EventArgs) Handles DG.Click
        On Error Resume Next
        If DG.RowCount = 0 Then
            Exit Sub
        End If
        If DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "" Then
            Call Data_UpDate("ACC_B", "[SSelect] = 'X'", " Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value))
            DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "X"
        Else
            Call Data_UpDate("ACC_B", "[SSelect] = ''", " Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value))
            DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = ""
        End If
    End Sub
End Class
