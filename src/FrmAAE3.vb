' Lists salesmen, which are ACC_B rows joined to Employee on Code, in the grid DG. The search
' boxes filter the list, and the buttons add, edit, delete, print, export, report and mark
' records. Load clears every SSelect mark, fills the employee combo boxes, sizes the form and
' builds the column lists, then sets Is_SP and runs the first Flex_Ref. Flex_Ref gets its WHERE
' text from Reading_Record, appends TSFilter, and runs the same SELECT on SQL Server, Access or
' MySQL depending on DatabaseType. Other forms exchange data with this one through shared values:
' T_NumRec, tCodeR, PassGo, SFilter and Is_Save(23).
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Public Class FrmAAE3
    ''' <summary>
    ''' Difference between the new and old GroupBox1 width, worked out in SizeChanged and used to
    ''' shift or widen controls by the same amount.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' Copied from tCodeR at load; when not empty, S_Enabled locks E_UserName so the user filter
    ''' cannot be changed.
    ''' </summary>
    Dim SCodeR As String
    Dim DT As New DataTable
    ''' <summary>
    ''' While False, Flex_Ref exits at once, so combo changes during Load do not run queries.
    ''' </summary>
    Dim Is_SP As Boolean = False

    ''' <summary>
    ''' The four lists run in parallel: item i of each describes the same grid column, so they must
    ''' always be cleared and filled together.
    ''' </summary>
    Dim Width_List As New ListBox   '// List Width for Columns Field
    Dim Field_List As New ListBox   '// List Field for Columns Name
    Dim Caption1_List As New ListBox   '// List Field for Columns Name - NumCh 1
    Dim Caption2_List As New ListBox   '// List Field for Columns Name - NumCh 2

    ''' <summary>
    ''' Appended directly after SWhere, so it has to read as a continuation of the WHERE clause; it
    ''' stays empty until the filter dialog returns PassGo True.
    ''' </summary>
    Dim TSFilter As String

    ''' <summary>
    ''' Rebuilt on every refresh and reused by P10, so the report follows the last query rather than
    ''' the current box text.
    ''' </summary>
    Dim SWhere As String
    ''' <summary>
    ''' Passed to Read_Records in Get_Fields and placed as the column list after ACC_B.Number in
    ''' each SELECT.
    ''' </summary>
    Dim STable As String

    ''' <summary>
    ''' Escapes text for use inside single quotes: MySQL goes through MySqlHelper.EscapeString, and
    ''' the other databases double the quote, so O'Neil becomes O''Neil.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        If DatabaseType = DBType.MySQL Then
            Return MySqlHelper.EscapeString(S)
        End If
        Return Replace(S, "'", "''")
    End Function

    ''' <summary>
    ''' Each box becomes a Like '%text%' test, so an empty box gives '%%', which matches any
    ''' non-null value; NameR text is matched against either CodeR or NameR. Only rows with Allow =
    ''' 1 and Mos = 0 are ever listed.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        S1 = " Where ACC_B.Code Like '%" & Sql_Text(SCode.Text) & "%' And ACC_B.Name Like '%" & Sql_Text(SName.Text) & "%' And " & _
     "(ACC_B.CodeR Like '%" & Sql_Text(Me.NameR.Text) & "%' Or ACC_B.NameR Like '%" & Sql_Text(Me.NameR.Text) & "%') " & _
             "And ACC_B.Phone1 Like '%" & Sql_Text(Phone1.Text) & "%' And Employee.Nationality Like '%" & Sql_Text(Me.E_Nationality.Text) & "%' And " & _
              "Employee.NameA Like '%" & Sql_Text(Me.E_NameA.Text) & "%' And Employee.NameE Like '%" & Sql_Text(Me.E_NameE.Text) & "%' And " & _
               "Employee.UserName Like '%" & Sql_Text(Me.E_UserName.Text) & "%' And ACC_B.Allow = 1 And Employee.Mos = 0"

        ' "Joining" keeps rows with SP false and "Leaving" rows with SP true; any other text adds
        ' no condition. SQL Server gets the quoted strings 'False'/'True', while Access and MySQL
        ' get bare boolean literals.
        If SP.Text = "Joining" And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And ACC_B.SP = 'False'"
        End If
        If SP.Text = "Joining" And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And ACC_B.SP = False"
        End If

        If SP.Text = "Leaving" And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And ACC_B.SP = 'True'"
        End If
        If SP.Text = "Leaving" And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And ACC_B.SP = True"
        End If

        ' Limits the list to rows marked with 'X' by DG_Click.
        If CheckBox1.Checked = True Then
            S1 = S1 & " And ACC_B.SSelect = 'X'"
        End If

        If Is_SP = False Then
            S1 = S1 & " And ACC_B.Number = 0"
        End If
    End Sub

    ''' <summary>
    ''' Number is put first with width 0 and empty captions, so grid column 0 always holds the
    ''' record number that edit, delete and marking read; Read_Records then appends the remaining
    ''' columns for screen 150.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Field_List.Items.Add("ACC_B.Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 150)
    End Sub

    ''' <summary>
    ''' Setting Width and Height raises SizeChanged, which lays out the controls.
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
    ''' Works by difference: if the form grows from 1000 to 1200 wide, GroupBox1 goes from 960 to
    ''' 1160 and Xi = 200. The right-hand label and input pairs move 200 right, while SName, NameR,
    ''' SubTotal and DG widen by 200. A negative Xi shrinks them the same way.
    ''' </summary>
    Private Sub FrmAAE3_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next

        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi

        DG.Width = DG.Width + Xi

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

        ' The grid takes the height left after the toolbar, group box and total bar, less a
        ' 62-pixel margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        TQty.Width = SubTotal.Width / 3
    End Sub

    ''' <summary>
    ''' Sets buttons from the permission arrays. Row-dependent buttons are switched off when the
    ''' grid is empty. P08 is always reset afterwards from Users_CheckL(0), and P05 is disabled
    ''' whenever E_UserName is blank.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        P05.Enabled = Users_EmpChk(3)
        If DG.RowCount > 0 Then
            P03.Enabled = Users_EmpChk(4)
            P04.Enabled = Users_EmpChk(2)
            P06.Enabled = Users_EmpChk(5)
            P09.Enabled = Users_EmpChk(5)
            P10.Enabled = Users_EmpChk(5)
        Else
            P03.Enabled = False
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
        End If
        P08.Enabled = Users_CheckL(0)

        If SCodeR <> "" Then
            E_UserName.Enabled = False
        End If
        If E_UserName.Text = "" Then
            P05.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Clears the old binding and replaces DT before loading, so no stale rows stay bound. Any
    ''' error jumps to Err_Ref, which restores the cursor, shows the message and resets the count.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error GoTo Err_Ref
        If Is_SP = False Then
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor

        Call Reading_Record(SWhere)
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT = New DataTable

        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT ACC_B.Number, " & _
                                                    STable & " FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & SWhere & TSFilter & " Order By ACC_B.Code", GSQLConnection)
            ' Stores a number-only copy of the same query in the shared GSearch(4).
            GSearch(4) = "SELECT ACC_B.Number FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & SWhere & TSFilter & " Order By ACC_B.Code"

            GDR = GSQLCmd.ExecuteReader

            DT.Load(GDR)
            DG.DataSource = DT

            GDR.Close()
            Call S_Enabled()

        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT ACC_B.Number, " & _
                                                    STable & " FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & SWhere & TSFilter & " Order By ACC_B.Code", AccessConnection)
            GSearch(4) = "SELECT ACC_B.Number FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & SWhere & TSFilter & " Order By ACC_B.Code"

            AccessDR = AccessCmd.ExecuteReader

            DT.Load(AccessDR)
            DG.DataSource = DT

            AccessDR.Close()
            Call S_Enabled()

        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("SELECT ACC_B.Number, " & _
                                                    STable & " FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & SWhere & TSFilter & " Order By ACC_B.Code", MySQLConnection)
            GSearch(4) = "SELECT ACC_B.Number FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & SWhere & TSFilter & " Order By ACC_B.Code"

            MyDR = MySQLCmd.ExecuteReader

            DT.Load(MyDR)
            DG.DataSource = DT

            MyDR.Close()
            Call S_Enabled()
        End If

        ' Applies the widths and Caption2_List captions to the columns of the new data.
        Call Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If DG.RowCount > 0 Then
            TQty.Text = "Salesmen Total : " & DG.Rows.Count
        Else
            TQty.Text = "Salesmen Total : 0"
        End If
        Me.Cursor = Cursors.Default
        Exit Sub
Err_Ref:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
        TQty.Text = "Salesmen Total : 0"
        Call S_Enabled()
    End Sub

    ''' <summary>
    ''' Runs for every cell painted; the whole grid is green with white alternating rows.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        Me.DG.DefaultCellStyle.BackColor = Color.LightGreen
        Me.DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub FrmAAE3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub

    Private Sub FrmAAE3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        TSFilter = ""
        ' Clears every mark, so selections from an earlier session do not carry into the CheckBox1
        ' filter.
        Call Data_UpDate("ACC_B", "[SSelect] = ''", "")

        Call Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
        Call Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
        Call Read_Text_Where(E_Nationality, "Employee", "Nationality", " Where Mos = 0")

        Call Auto_Size()
        SCodeR = tCodeR
        E_UserName.Text = SCodeR
        ' Turned on only after the combos are filled, so exactly one initial refresh runs.
        Is_SP = True
        Call Flex_Ref()
    End Sub

    Private Sub FrmAAE3_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' 150 tells the filter dialog which screen's fields to use; on PassGo its SFilter replaces
        ' TSFilter.
        T_NumRec = 150
        FrmFilterE.ShowDialog(Me)
        If PassGo = True Then
            TSFilter = SFilter
            Call Flex_Ref()
        End If
    End Sub

    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next
        ' Confirmation is asked only when Users_Check(1) is True; otherwise deletion goes ahead
        ' directly.
        If Users_Check(1) = True Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle)
        Else
            T_NumRec = MsgBoxResult.Yes
        End If
        If T_NumRec = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            Call Open_Net()
            Err.Clear()
            ' For each selected row, deletes ACC_B by Number (column 0), Employee by Code (column
            ' 1) and ACC_Z where Ras equals column 2. The first error stops the loop, and
            ' Err.Clear after each finished row means the check after the loop only reports a
            ' failure.
            For Each R As DataGridViewRow In DG.SelectedRows
                Call Data_Delete("ACC_B", " Where [Number] = " & DG.Item(0, R.Index).Value)
                If Err.Number <> 0 Then Exit For
                Call Data_Delete("Employee", " Where [Code] = '" & Sql_Text(Convert.ToString(DG.Item(1, R.Index).Value)) & "'")
                If Err.Number <> 0 Then Exit For
                Call Data_Delete("ACC_Z", " Where [Ras] = '" & Sql_Text(Convert.ToString(DG.Item(2, R.Index).Value)) & "'")
                If Err.Number <> 0 Then Exit For

                DG.Rows.RemoveAt(R.Index)
                Application.DoEvents()
                Err.Clear()
            Next
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            Me.Cursor = Cursors.Default
            Call S_Enabled()
            Call Close_Net()

            If DG.RowCount > 0 Then
                TQty.Text = "Salesmen Total : " & DG.Rows.Count
            Else
                TQty.Text = "Salesmen Total : 0"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Also handles double-clicks on the grid. The editor gets the record number in T_NumRec, and
    ''' New_Edit(23) mirrors whether editing is allowed.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim _FrmANE As New FrmANE3
        New_Edit(23) = P04.Enabled

        DG.Focus()
        Is_Save(23) = False
        tCodeR = E_UserName.Text
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        ' When the editor is shown modeless, Is_Save is read right after Show, so the refresh
        ' comes from Edit_Closed instead; when modal, the check below runs after the editor
        ' closes.
        If Users_Check(10) = True Then
            AddHandler _FrmANE.FormClosed, AddressOf Edit_Closed
            _FrmANE.Show(Me)
        Else
            _FrmANE.ShowDialog(Me)
        End If

        If Is_Save(23) = True Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' T_NumRec = 0 together with New_Edit(23) = True opens FrmANE3 for a new record under the
    ''' current E_UserName.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim _FrmANE As New FrmANE3
        tCodeR = E_UserName.Text
        T_NumRec = 0

        Is_Save(23) = False
        New_Edit(23) = True
        If Users_Check(10) = True Then
            AddHandler _FrmANE.FormClosed, AddressOf Edit_Closed
            _FrmANE.Show(Me)
        Else
            _FrmANE.ShowDialog(Me)
        End If

        If Is_Save(23) = True Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the grid after a modeless editor closes, if it saved.
    ''' </summary>
    Private Sub Edit_Closed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        If Is_Save(23) = True Then Call Flex_Ref()
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are shared values read by the print routine.
        Header = "* Salesmen Table *"
        Footer = TQty.Text

        Call ClassPrinterE.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P07.Click
        Call Flex_Ref()
    End Sub

    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        ' After the column dialog returns PassGo, the field lists are rebuilt before requerying so
        ' the captions match the new columns.
        T_NumRec = 150
        FrmFixedE.ShowDialog(Me)
        If PassGo = True Then
            Call Get_Fields()
            Call Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        Dim DS As New DataSet

        ' Selects all columns with the stored SWhere and TSFilter, so the report holds the rows
        ' last shown, not rows matching the current box text.
        Call Read_To_DataSet("SELECT * FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & SWhere & TSFilter & " Order By ACC_B.Code", "Employees", DS)
        Call ClassReportE.Print_Crystal(DS, 192, True)

        DS.Clear()
    End Sub

    ''' <summary>
    ''' Enter in any search box runs the query.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, NameR.KeyDown, E_Nationality.KeyDown, Phone1.KeyDown, E_NameA.KeyDown, SP.KeyDown, E_NameE.KeyDown, E_UserName.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Guarded by Is_SP so that filling the combos during Load does not query.
    ''' </summary>
    Private Sub SP_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SP.SelectedIndexChanged, E_Nationality.SelectedIndexChanged, E_NameA.SelectedIndexChanged, E_NameE.SelectedIndexChanged, E_UserName.SelectedIndexChanged
        If Is_SP = True Then
            Call Flex_Ref()
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Call Flex_Ref()
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Suppressing the key stops the grid from moving to the next row, so CurrentRow is
            ' still the row the user pressed Enter on.
            e.SuppressKeyPress = True
            Dim _FrmANE As New FrmANE3
            New_Edit(23) = P04.Enabled

            DG.Focus()
            Is_Save(23) = False
            tCodeR = E_UserName.Text
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            If Users_Check(10) = True Then
                AddHandler _FrmANE.FormClosed, AddressOf Edit_Closed
                _FrmANE.Show(Me)
            Else
                _FrmANE.ShowDialog(Me)
            End If

            If Is_Save(23) = True Then
                Call Flex_Ref()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggles the mark held in the last grid column, both in ACC_B and in the cell: empty becomes
    ''' 'X', anything else becomes empty. The record is found by Number in column 0.
    ''' </summary>
    Private Sub DG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        If DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "" Then
            Call Data_UpDate("ACC_B", "[SSelect] = 'X'", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "X"
        Else
            Call Data_UpDate("ACC_B", "[SSelect] = ''", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = ""
        End If
    End Sub

End Class
