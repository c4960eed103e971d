Imports System.Data.SqlClient
''' <summary>
''' Lists ACC_B records joined to their Employee rows, narrowed by the search boxes and combos, and
''' lets the user pick one, edit it, add one, or toggle a selection mark on a row. Flex_Ref builds a
''' WHERE clause from every filter control plus TSFilter, runs it against whichever backend
''' DatabaseType names, loads DT and binds DG. Load clears every SSelect mark, fills the combos,
''' seeds the filters from tCode, tName and tCodeR, and only then sets Is_SP so that filter changes
''' start refreshing. Users_Check(10) is saved in Ek, held False while the form is open and restored
''' on closing.
''' </summary>
Public Class FrmALA3
    ''' <summary>
    ''' Ek keeps Users_Check(10) from Load until FormClosing; Xi is scratch space for the width
    ''' change in SizeChanged; Ni is the Number of the row sent to FrmANA3 for editing, which
    ''' Write_DG reads back.
    ''' </summary>
    Private Ek As Boolean, Xi As Integer, Ni As Integer
    ''' <summary>
    ''' DT is reused by every refresh, cleared rather than recreated. Is_SP stays False during Load
    ''' so events fired while controls are being filled run no query.
    ''' </summary>
    Private DT As New DataTable, Is_SP As Boolean = False
    ''' <summary>
    ''' TSFilter holds the extra clause from FrmFilterA and is appended after S1 on every refresh;
    ''' S1 is the last WHERE clause built from the filter controls.
    ''' </summary>
    Private TSFilter As String, S1 As String
    Private SCodeR As String
    ''' <summary>
    ''' Refreshes only the current grid row after an edit by re-reading record Ni and overwriting
    ''' columns 1 to 8; column 0 (Number) is left as it is, so the current row must still be the
    ''' edited one. If no record matches, Read finds nothing, the first Item access raises, and
    ''' control jumps to the handler.
    ''' </summary>
    Private Sub Write_DG()
        On Error GoTo 1
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT ACC_B.Code, ACC_B.Name, Employee.JobType, Employee.NameA, Employee.NameE, ACC_B.NameR, ACC_B.Note, ACC_B.Sselect FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Number = " & Ni
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = GDR.Item("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = GDR.Item("Name")
            DG.Item(3, DG.CurrentRow.Index).Value = GDR.Item("JobType")
            DG.Item(4, DG.CurrentRow.Index).Value = GDR.Item("NameA")
            DG.Item(5, DG.CurrentRow.Index).Value = GDR.Item("NameE")
            DG.Item(6, DG.CurrentRow.Index).Value = GDR.Item("NameR")
            DG.Item(7, DG.CurrentRow.Index).Value = GDR.Item("Note")
            DG.Item(8, DG.CurrentRow.Index).Value = GDR.Item("Sselect")
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT ACC_B.Code, ACC_B.Name, Employee.JobType, Employee.NameA, Employee.NameE, ACC_B.NameR, ACC_B.Note, ACC_B.Sselect FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Number = " & Ni
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = AccessDR.Item("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = AccessDR.Item("Name")
            DG.Item(3, DG.CurrentRow.Index).Value = AccessDR.Item("JobType")
            DG.Item(4, DG.CurrentRow.Index).Value = AccessDR.Item("NameA")
            DG.Item(5, DG.CurrentRow.Index).Value = AccessDR.Item("NameE")
            DG.Item(6, DG.CurrentRow.Index).Value = AccessDR.Item("NameR")
            DG.Item(7, DG.CurrentRow.Index).Value = AccessDR.Item("Note")
            DG.Item(8, DG.CurrentRow.Index).Value = AccessDR.Item("Sselect")
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT ACC_B.Code, ACC_B.Name, Employee.JobType, Employee.NameA, Employee.NameE, ACC_B.NameR, ACC_B.Note, ACC_B.Sselect FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Number = " & Ni
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = MyDR.Item("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = MyDR.Item("Name")
            DG.Item(3, DG.CurrentRow.Index).Value = MyDR.Item("JobType")
            DG.Item(4, DG.CurrentRow.Index).Value = MyDR.Item("NameA")
            DG.Item(5, DG.CurrentRow.Index).Value = MyDR.Item("NameE")
            DG.Item(6, DG.CurrentRow.Index).Value = MyDR.Item("NameR")
            DG.Item(7, DG.CurrentRow.Index).Value = MyDR.Item("Note")
            DG.Item(8, DG.CurrentRow.Index).Value = MyDR.Item("Sselect")
            MyDR.Close()
        End If
        ' Keeps the success path out of the handler, which closes only the reader of the active
        ' backend so it is not left open on the shared connection, then shows the error text.
        Exit Sub
1:      If DatabaseType = DBType.SqlServer AndAlso GDR IsNot Nothing Then GDR.Close()
        If DatabaseType = DBType.Access AndAlso AccessDR IsNot Nothing Then AccessDR.Close()
        If DatabaseType = DBType.MySQL AndAlso MyDR IsNot Nothing Then MyDR.Close()
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' P03 needs at least one row; P04 also needs Users_EmpChk(2); P05 needs Users_EmpChk(3) and a
    ''' non-empty E_JobType, because a new record takes its tCodeR from that box.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        P05.Enabled = Users_EmpChk(3)
        If DG.RowCount > 0 Then
            P03.Enabled = True
            P04.Enabled = Users_EmpChk(2)
        Else
            P03.Enabled = False
            P04.Enabled = False
        End If
        If E_JobType.Text = "" Then
            P05.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Doubles single quotes so typed text stays inside its quoted literal, e.g. O'Neil becomes
    ''' O''Neil; on MySQL, where a backslash escapes inside strings, it is doubled too, so a\b
    ''' becomes a\\b.
    ''' </summary>
    Private Function SqlText(ByVal s As String) As String
        If DatabaseType = DBType.MySQL Then s = Replace(s, "\", "\\")
        Return Replace(s, "'", "''")
    End Function
    Private Sub Flex_Ref()
        On Error Resume Next
        ' With Is_SP False no query runs and control jumps straight to the cursor reset.
        If Is_SP = False Then GoTo 1
        Cursor = Cursors.WaitCursor
        ' Detaches the grid from DT before the table is emptied; the new rows are then loaded into
        ' the same DT.
        DG.DataBindings.Clear()
        DG.DataMember() = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        ' Every filter is a contains match, e.g. "12" in SCode gives ACC_B.Code Like '%12%', and
        ' an empty box gives '%%', which matches any non-null value. The NameR box is tested
        ' against both CodeR and NameR. Allow = 1 and Mos = 0 are always required.
        S1 = " Where ACC_B.Code Like '%" & SqlText(SCode.Text) &
            "%' And ACC_B.Name Like '%" & SqlText(SName.Text) &
            "%' And (ACC_B.CodeR Like '%" & SqlText(NameR.Text) &
            "%' Or ACC_B.NameR Like '%" & SqlText(NameR.Text) &
            "%') And ACC_B.Phone1 Like '%" & SqlText(Phone1.Text) &
            "%' And Employee.Nationality Like '%" & SqlText(E_Nationality.Text) &
            "%' And Employee.NameA Like '%" & SqlText(E_NameA.Text) &
            "%' And Employee.NameE Like '%" & SqlText(E_NameE.Text) &
            "%' And Employee.JobType Like '%" & SqlText(E_JobType.Text) &
            "%' And ACC_B.Allow = 1 And Employee.Mos = 0"
        ' Each of the two SP choices adds a condition, one SP False and the other SP True; any
        ' other text adds none. SQL Server gets the quoted word, the other backends a bare boolean
        ' literal.
        If SP.Text = "ملتحق" And DatabaseType = DBType.SqlServer Then S1 &= " And ACC_B.SP = 'False'"
        If SP.Text = "ملتحق" And DatabaseType <> DBType.SqlServer Then S1 &= " And ACC_B.SP = False"
        If SP.Text = "منقطع" And DatabaseType = DBType.SqlServer Then S1 &= " And ACC_B.SP = 'True'"
        If SP.Text = "منقطع" And DatabaseType <> DBType.SqlServer Then S1 &= " And ACC_B.SP = True"
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT ACC_B.Number, ACC_B.Code, ACC_B.Name, Employee.JobType, " &
                                     "Employee.NameA, Employee.NameE, ACC_B.NameR, ACC_B.Note, " &
                                     "ACC_B.Sselect FROM ACC_B INNER JOIN Employee ON ACC_B.Code = " &
                                     "Employee.Code" & S1 & TSFilter & " Order By ACC_B.Code", GSQLConnection)
            ' Stores the same filter and order in GSearch(4), selecting only Number.
            GSearch(4) = "SELECT ACC_B.Number FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & S1 & TSFilter & " Order By ACC_B.Code"
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand("SELECT ACC_B.Number, ACC_B.Code, ACC_B.Name, Employee.JobType, " &
                                               "Employee.NameA, Employee.NameE, ACC_B.NameR, ACC_B.Note, " &
                                               "ACC_B.Sselect FROM ACC_B INNER JOIN Employee ON ACC_B.Code = " &
                                               "Employee.Code" & S1 & TSFilter & " Order By ACC_B.Code", AccessConnection)
            GSearch(4) = "SELECT ACC_B.Number FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & S1 & TSFilter & " Order By ACC_B.Code"
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT ACC_B.Number, ACC_B.Code, ACC_B.Name, Employee.JobType, " &
                                               "Employee.NameA, Employee.NameE, ACC_B.NameR, ACC_B.Note, " &
                                               "ACC_B.Sselect FROM ACC_B INNER JOIN Employee ON ACC_B.Code = " &
                                               "Employee.Code" & S1 & TSFilter & " Order By ACC_B.Code", MySQLConnection)
            GSearch(4) = "SELECT ACC_B.Number FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & S1 & TSFilter & " Order By ACC_B.Code"
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If
        ' Columns are addressed by position, so they follow the SELECT order: 0 is Number
        ' (hidden), 8 is Sselect, the narrow mark column.
        DG.Columns(1).HeaderText = "رمز البائع"
        DG.Columns(2).HeaderText = "إسم البائع"
        DG.Columns(3).HeaderText = "فريق العمل"
        DG.Columns(4).HeaderText = "إسم المشرف"
        DG.Columns(5).HeaderText = "إسم المدير"
        DG.Columns(6).HeaderText = "إسم المسار"
        DG.Columns(7).HeaderText = "ملاحظات"
        DG.Columns(8).HeaderText = "#"
        DG.Columns(1).Width = 65
        DG.Columns(3).Width = 80
        DG.Columns(4).Width = 120
        DG.Columns(5).Width = 120
        DG.Columns(6).Width = 120
        DG.Columns(7).Width = 200
        DG.Columns(8).Width = 20
        DG.Columns(0).Visible = False
        DG.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        ' Shows the row count; under On Error Resume Next the cursor reset after this still runs
        ' even if a step above failed.
        If DG.RowCount > 0 Then
            TQty.Text = "عدد البائعين : " & DG.Rows.Count
        Else
            TQty.Text = "عدد البائعين : 0"
        End If
1:      Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Resets the grid-wide colours on every cell format: green for rows, white for alternate rows.
    ''' </summary>
    Private Sub DG_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = System.Drawing.Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Xi becomes the change in DG width, e.g. 600 to 700 gives 100, so Label1, SCode and Label2
    ''' move 100 to the right while SName and SubTotal grow by 100. DG height takes the space left
    ''' below the toolbar and group box.
    ''' </summary>
    Private Sub FrmALA3_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        GroupBox1.Width = Me.Width - 40
        Xi = DG.Width
        DG.Width = GroupBox1.Width
        Xi = DG.Width - Xi
        Label1.Left = Label1.Left + Xi
        SCode.Left = SCode.Left + Xi
        Label2.Left = Label2.Left + Xi
        SName.Width = SName.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        TQty.Width = SubTotal.Width / 3
    End Sub
    ''' <summary>
    ''' Escape closes with Cancel; F5 reloads the list.
    ''' </summary>
    Private Sub FrmALA3_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            DialogResult = DialogResult.Cancel
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    Private Sub FrmALA3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Clears SSelect through Data_UpDate, passing no Where text, before any row is shown.
        Call Data_UpDate("ACC_B", "[SSelect] = ''", "")
        Is_SP = False
        TSFilter = ""
        ' Saves the flag and forces it False while this form is open; FormClosing puts back the
        ' saved value.
        Ek = Users_Check(10)
        Users_Check(10) = False
        Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
        Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
        Read_Text_Where(E_Nationality, "Employee", "Nationality", " Where Mos = 0")
        ' Setting these boxes fires TextChanged, which calls Flex_Ref, but Is_SP is still False,
        ' so no query runs until the single explicit refresh below.
        SCode.Text = tCode
        SName.Text = tName
        SCodeR = tCodeR
        E_JobType.Text = SCodeR
        Is_SP = True
        Flex_Ref()
    End Sub
    Private Sub FrmALA3_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Users_Check(10) = Ek
    End Sub
    Private Sub P01_Click(sender As Object, e As EventArgs) Handles P01.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Opens FrmFilterA with T_NumRec set to 50; only when PassGo is set is SFilter kept in
    ''' TSFilter, where it stays for every later refresh.
    ''' </summary>
    Private Sub P02_Click(sender As Object, e As EventArgs) Handles P02.Click
        T_NumRec = 50
        FrmFilterA.ShowDialog(Me)
        If PassGo Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Closes with Yes, while Enter and double-click on the grid close with OK, so the caller can
    ''' tell the two choices apart.
    ''' </summary>
    Private Sub P03_Click(sender As Object, e As EventArgs) Handles P03.Click
        If DG.RowCount > 0 Then
            DialogResult = DialogResult.Yes
            DG.Focus()
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Sends the current row's Number from hidden column 0 to FrmANA3 through T_NumRec and keeps a
    ''' copy in Ni for Write_DG. New_Edit(23) carries whether editing is allowed. Is_Save(23) is
    ''' reset first, so only a save made in this dialog refreshes the row.
    ''' </summary>
    Private Sub P04_Click(sender As Object, e As EventArgs) Handles P04.Click
        On Error Resume Next
        Dim tFrm As New FrmANA3
        New_Edit(23) = P04.Enabled
        DG.Focus()
        Is_Save(23) = False
        tCodeR = E_JobType.Text
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        Ni = T_NumRec
        tFrm.ShowDialog(Me)
        tFrm.Dispose()
        If Is_Save(23) Then Write_DG()
    End Sub
    ''' <summary>
    ''' T_NumRec = 0 with New_Edit(23) True opens FrmANA3 for a new record; after a save the whole
    ''' list is reloaded rather than one row, since the new record's place in the Code order is not
    ''' known.
    ''' </summary>
    Private Sub P05_Click(sender As Object, e As EventArgs) Handles P05.Click
        On Error Resume Next
        Dim tFrm As New FrmANA3
        T_NumRec = 0
        tCodeR = E_JobType.Text
        Is_Save(23) = False
        New_Edit(23) = True
        tFrm.ShowDialog(Me)
        tFrm.Dispose()
        If Is_Save(23) Then Flex_Ref()
    End Sub
    Private Sub P06_Click(sender As Object, e As EventArgs) Handles P06.Click
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Each keystroke in these four boxes runs a full query.
    ''' </summary>
    Private Sub SCode_TextChanged(sender As Object, e As EventArgs) Handles SCode.TextChanged, Phone1.TextChanged,
                                    SName.TextChanged, NameR.TextChanged
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Enter moves focus to the grid, where a second Enter confirms the choice.
    ''' </summary>
    Private Sub SCode_KeyDown(sender As Object, e As KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, SP.KeyDown,
                                 Phone1.KeyDown, NameR.KeyDown, E_Nationality.KeyDown, E_NameA.KeyDown, E_NameE.KeyDown,
                                 E_JobType.KeyDown
        If e.KeyCode = Keys.Enter Then DG.Focus()
    End Sub
    Private Sub SP_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SP.SelectedIndexChanged,
                                                              E_Nationality.SelectedIndexChanged, E_NameA.SelectedIndexChanged, E_NameE.SelectedIndexChanged,
                                                              E_JobType.SelectedIndexChanged
        ' Combo changes refresh only after Load has finished.
        If Is_SP Then Flex_Ref()
    End Sub
    Private Sub DG_KeyDown(sender As Object, e As KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Stops the grid's own Enter handling, which moves to the next row, so the caller sees
            ' the row that was current when Enter was pressed.
            e.SuppressKeyPress = True
            DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub DG_MouseDoubleClick(sender As Object, e As EventArgs) Handles DG.MouseDoubleClick
        If DG.RowCount > 0 Then
            DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Toggles the mark in the last column (Sselect) both in the database, matched by Number, and
    ''' in the grid cell: an empty cell becomes "X" and anything else is cleared. For example,
    ''' clicking row Number 17 with an empty mark runs SSelect = 'X' Where [Number] = 17.
    ''' </summary>
    Private Sub DG_Click(sender As Object, e As EventArgs) Handles DG.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        If DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "" Then
            Data_UpDate("ACC_B", "[SSelect] = 'X'", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "X"
        Else
            Data_UpDate("ACC_B", "[SSelect] = ''", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = ""
        End If
    End Sub
End Class
