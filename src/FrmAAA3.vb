Imports System.Data
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports System.Data.OleDb
Public Class FrmAAA3
    ''' <summary>
    ''' Xi first holds GroupBox1's old width and then the change in that width, which the resize
    ''' handler adds to the controls that sit beside or inside the group box.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' Copied from tCodeR on load and put into E_JobType; when it is not empty, S_Enabled locks
    ''' E_JobType so the job-type filter keeps that value.
    ''' </summary>
    Dim SCodeR As String
    ''' <summary>
    ''' The table bound to DG; Flex_Ref replaces it on each refresh and FormClosing clears it.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' Gates refreshing: while False, Flex_Ref returns at once. Load sets it True only after the
    ''' combo boxes are filled and E_JobType is set, so the change events raised during that setup
    ''' do not run queries.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' The four lists are parallel: entry i of each gives the field, width and two captions of the
    ''' same grid column.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    ''' <summary>
    ''' Extra condition text returned by FrmFilterA. It is appended after SWhere in every query and
    ''' is emptied on load.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' The WHERE clause built by Reading_Record. It is kept here so the P10 report uses the same
    ''' filter as the last grid refresh.
    ''' </summary>
    Dim SWhere As String
    ''' <summary>
    ''' Passed to Read_Records along with the column lists, and inserted after ACC_B.Number in the
    ''' SELECT list of Flex_Ref.
    ''' </summary>
    Dim STable As String
    ''' <summary>
    ''' Escapes text for use inside a quoted SQL literal. Single quotes are doubled, so O'Neil
    ''' becomes O''Neil; under MySQL backslashes are also doubled. Appending "" turns Nothing into
    ''' an empty string.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        S = Replace(S & "", "'", "''")
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return S
    End Function
    ''' <summary>
    ''' Builds the WHERE clause into S1. Each text box becomes a Like '%text%' contains-match, so an
    ''' empty box matches every non-null value. The NameR box is matched against either CodeR or
    ''' NameR. Allow = 1 and Mos = 0 are always required.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        S1 = " Where ACC_B.Code Like '%" & Sql_Text(SCode.Text) & "%' And ACC_B.Name Like '%" & Sql_Text(SName.Text) & "%' And (ACC_B.CodeR Like '%" & Sql_Text(NameR.Text) _
            & "%' Or ACC_B.NameR Like '%" & Sql_Text(NameR.Text) & "%') And ACC_B.Phone1 Like '%" & Sql_Text(Phone1.Text) & "%' And Employee.Nationality Like '%" & _
            Sql_Text(E_Nationality.Text) & "%' And Employee.NameA Like '%" & Sql_Text(E_NameA.Text) & "%' And Employee.NameE Like '%" & Sql_Text(E_NameE.Text) & "%' And Employee.JobType Like '%" & Sql_Text(E_JobType.Text) & "%' And ACC_B.Allow = 1 And Employee.Mos = 0"
        ' SP adds a condition only for these two choices. SQL Server is given the boolean as the
        ' quoted 'True' or 'False', while the other engines get it unquoted. Any other SP text
        ' adds nothing.
        If SP.Text = "ملتحق" And DatabaseType = DBType.SqlServer Then S1 = S1 & " And ACC_B.SP = 'False'"
        If SP.Text = "ملتحق" And Not DatabaseType = DBType.SqlServer Then S1 = S1 & " And ACC_B.SP = False"
        If SP.Text = "منقطع" And DatabaseType = DBType.SqlServer Then S1 = S1 & " And ACC_B.SP = 'True'"
        If SP.Text = "منقطع" And Not DatabaseType = DBType.SqlServer Then S1 = S1 & " And ACC_B.SP = True"
        ' Limits the rows to those marked X by DG_Click.
        If CheckBox1.Checked Then S1 = S1 & " And ACC_B.SSelect = 'X'"
        If Not Is_SP Then S1 = S1 & " And ACC_B.Number = 0"
    End Sub
    ''' <summary>
    ''' Resets the four lists and puts ACC_B.Number at index 0 with width "0" and blank captions.
    ''' This matches the Number column that Flex_Ref always selects first. Read_Records then adds
    ''' the configured columns after it.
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
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 50)
    End Sub
    ''' <summary>
    ''' Loads the column setup, then places the form 20 pixels in from FrmMain, sized from the
    ''' toolstrip width and the main form's height. The size change raises SizeChanged.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Top = 20 : Left = 20 : Width = FrmMain.ToolStrip1.Width - 40 : Height = FrmMain.Height - 40
    End Sub
    ''' <summary>
    ''' Spreads the change in width to the other controls. Example: if GroupBox1 goes from 760 to
    ''' 860, Xi is 100. DG, SName, NameR and SubTotal become 100 wider, and Label1, SCode, Label2
    ''' and Label3 move 100 to the right. DG's height then takes the space that is left, less 62.
    ''' </summary>
    Private Sub FrmAAA3_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        Label1.Left = Label1.Left + Xi
        SCode.Left = SCode.Left + Xi
        Label2.Left = Label2.Left + Xi
        SName.Width = SName.Width + Xi
        Label3.Left = Label3.Left + Xi
        NameR.Width = NameR.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        TQty.Width = SubTotal.Width / 3
    End Sub
    ''' <summary>
    ''' Sets each button from permission checks. Buttons that act on rows stay off while the grid is
    ''' empty. P08 depends only on Users_CheckL(0), and P05 is switched off whenever E_JobType is
    ''' empty, even if the user has the right.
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
        If SCodeR <> "" Then E_JobType.Enabled = False
        If E_JobType.Text = "" Then P05.Enabled = False
    End Sub
    ''' <summary>
    ''' Reloads the grid. Every engine gets the same SELECT: ACC_B.Number plus the STable columns,
    ''' from ACC_B joined to Employee on Code, filtered by SWhere and TSFilter, ordered by code.
    ''' GSearch(4) receives the Number-only form of that query.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error GoTo Err_Ref
        If Not Is_SP Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Reading_Record(SWhere)
        ' The old binding is removed before a new DataTable is made. On a failed query the grid is
        ' left empty.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT = New DataTable
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT ACC_B.Number, " & STable & " FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & SWhere & TSFilter & " Order By ACC_B.Code", GSQLConnection)
            GSearch(4) = "SELECT ACC_B.Number FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & SWhere & TSFilter & " Order By ACC_B.Code"
            ' The reader is loaded into DT and closed before S_Enabled runs, which frees the
            ' shared connection.
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT ACC_B.Number, " & STable & " FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & SWhere & TSFilter & " Order By ACC_B.Code", AccessConnection)
            GSearch(4) = "SELECT ACC_B.Number FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & SWhere & TSFilter & " Order By ACC_B.Code"
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("SELECT ACC_B.Number, " & STable & " FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & SWhere & TSFilter & " Order By ACC_B.Code", MySQLConnection)
            GSearch(4) = "SELECT ACC_B.Number FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & SWhere & TSFilter & " Order By ACC_B.Code"
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If
        ' After the query succeeds, errors in sizing or counting are ignored rather than sent to
        ' Err_Ref.
        On Error Resume Next
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If DG.RowCount > 0 Then
            TQty.Text = "عدد البائعين : " & DG.Rows.Count
        Else
            TQty.Text = "عدد البائعين : 0"
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
' If the query fails, the cursor is restored, the error is shown, the count is set to zero and the
' buttons are set again for the empty grid.
Err_Ref:
        Me.Cursor = System.Windows.Forms.Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
        TQty.Text = "عدد البائعين : 0"
        S_Enabled()
    End Sub
    ''' <summary>
    ''' Gives the grid alternating green and white rows.
    ''' </summary>
    Private Sub DG_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub FrmAAA3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Order matters here. First every SSelect mark is cleared, then the name and nationality lists
    ''' are filled from employees with Mos = 0, then the form is sized and the job type is taken
    ''' from tCodeR. Only then is Is_SP set and the first refresh run.
    ''' </summary>
    Private Sub FrmAAA3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        TSFilter = ""
        Data_UpDate("ACC_B", "[SSelect] = ''", "")
        Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
        Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
        Read_Text_Where(E_Nationality, "Employee", "Nationality", " Where Mos = 0")
        Auto_Size()
        SCodeR = tCodeR
        E_JobType.Text = SCodeR
        Is_SP = True
        Flex_Ref()
    End Sub
    Private Sub FrmAAA3_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Opens FrmFilterA. If PassGo is set on return, the global SFilter becomes this form's
    ''' TSFilter and the grid reloads.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 50
        FrmFilterA.ShowDialog(Me)
        If PassGo Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Deletes the selected rows. For each row, the ACC_B record is removed by Number (column 0),
    ''' the Employee record by Code (column 1) and the ACC_Z records whose Ras equals column 2.
    ''' Confirmation is asked only when Users_Check(1) is set, and 6 is the Yes result.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next
        If Users_Check(1) Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle)
        Else
            T_NumRec = 6
        End If
        If T_NumRec = 6 Then
            Me.Cursor = Cursors.WaitCursor
            Open_Net()
            Err.Clear()
            For Each row As DataGridViewRow In DG.SelectedRows
                Data_Delete("ACC_B", " Where [Number] = " & DG.Item(0, row.Index).Value)
                ' The first error stops the loop and is reported after it. Rows already handled
                ' stay deleted.
                If Err.Number <> 0 Then Exit For
                Data_Delete("Employee", " Where [Code] = '" & Sql_Text(DG.Item(1, row.Index).Value & "") & "'")
                If Err.Number <> 0 Then Exit For
                Data_Delete("ACC_Z", " Where [Ras] = '" & Sql_Text(DG.Item(2, row.Index).Value & "") & "'")
                If Err.Number <> 0 Then Exit For
                ' The grid row is removed only after its three deletes succeed, so the grid
                ' matches the database without a reload.
                DG.Rows.RemoveAt(row.Index)
                Application.DoEvents()
                Err.Clear()
            Next
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            Me.Cursor = Cursors.Default
            S_Enabled()
            Close_Net()
            If DG.RowCount > 0 Then
                TQty.Text = "عدد البائعين : " & DG.Rows.Count
            Else
                TQty.Text = "عدد البائعين : 0"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens FrmANA3 for the current row through globals: T_NumRec is the row's Number, tCodeR is
    ''' the job type, New_Edit(23) follows P04.Enabled and Is_Save(23) is reset. With
    ''' Users_Check(10) the form opens modeless and Edit_Closed does the refresh; otherwise it opens
    ''' modal and the grid reloads afterwards if something was saved.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim FrmANA3 As New FrmANA3
        New_Edit(23) = P04.Enabled : DG.Focus()
        Is_Save(23) = False
        tCodeR = E_JobType.Text
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        If Users_Check(10) Then
            AddHandler FrmANA3.FormClosed, AddressOf Edit_Closed
            FrmANA3.Show(Me)
        Else
            FrmANA3.ShowDialog(Me)
        End If
        If Is_Save(23) Then Flex_Ref()
    End Sub
    ''' <summary>
    ''' Same flow as P04, but T_NumRec = 0 and New_Edit(23) = True open FrmANA3 for a new record.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim FrmANA3 As New FrmANA3
        tCodeR = E_JobType.Text
        T_NumRec = 0
        Is_Save(23) = False
        New_Edit(23) = True
        If Users_Check(10) Then
            AddHandler FrmANA3.FormClosed, AddressOf Edit_Closed
            FrmANA3.Show(Me)
        Else
            FrmANA3.ShowDialog(Me)
        End If
        If Is_Save(23) Then Flex_Ref()
    End Sub
    ''' <summary>
    ''' Refresh hook for the modeless FrmANA3, run when it closes.
    ''' </summary>
    Private Sub Edit_Closed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        If Is_Save(23) Then Flex_Ref()
    End Sub
    ''' <summary>
    ''' Prints the grid, with the row-count text as the footer.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "* قائمة بطاقات البائعين *"
        Footer = TQty.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Opens the column setup form. If PassGo is set, the lists are rebuilt and the grid reloads
    ''' with the new columns.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 50
        FrmFixedA.ShowDialog(Me)
        If PassGo Then
            Get_Fields()
            Flex_Ref()
        End If
    End Sub
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Fills the "Employees" table with all columns, using the SWhere and TSFilter of the last
    ''' refresh, and passes it to report 92.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        Dim DS As New DataSet
        Read_To_DataSet("SELECT * FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code" & SWhere & TSFilter & " Order By ACC_B.Code", "Employees", DS)
        ClassReportA.Print_Crystal(DS, 92, True)
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Pressing Enter in any filter box reloads the grid.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, NameR.KeyDown, Phone1.KeyDown, SP.KeyDown, E_NameE.KeyDown, E_NameA.KeyDown, E_JobType.KeyDown, E_Nationality.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub
    ''' <summary>
    ''' Runs only after Load sets Is_SP, so filling the combo boxes does not start queries.
    ''' </summary>
    Private Sub SP_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SP.SelectedIndexChanged, E_NameE.SelectedIndexChanged, E_NameA.SelectedIndexChanged, E_JobType.SelectedIndexChanged, E_Nationality.SelectedIndexChanged
        If Is_SP Then Flex_Ref()
    End Sub
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Works like P04 when Enter is pressed. SuppressKeyPress stops the grid from handling the key
    ''' itself.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            Dim FrmANA3 As New FrmANA3
            New_Edit(23) = P04.Enabled : DG.Focus()
            Is_Save(23) = False
            tCodeR = E_JobType.Text
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            If Users_Check(10) Then
                AddHandler FrmANA3.FormClosed, AddressOf Edit_Closed
                FrmANA3.Show(Me)
            Else
                FrmANA3.ShowDialog(Me)
            End If
            If Is_Save(23) Then Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Toggles the X mark in the last column of the current row, both in ACC_B (matched by Number)
    ''' and in the cell. CheckBox1 filters on these marks, and Load clears them all.
    ''' </summary>
    Private Sub DG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.Click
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
