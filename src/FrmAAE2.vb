' Lists the ACC_A rows that have Mos = 1 in a grid, filtered by the text boxes, combo boxes and
' check boxes, and shows a row count and two balance totals under it. Reading_Record turns the
' filter controls into SWhere, and Flex_Ref joins SWhere and TSFilter into a select for whichever
' of SQL Server, Access or MySQL is active. Flex_Ref then binds the result to DG and sizes its
' columns from the parallel lists that Get_Fields fills. Is_SP stays False until Load has filled
' the controls, so refreshes only start after that. The toolbar and grid handlers pass values to
' other forms through shared globals such as T_NumRec, tCodeR, New_Edit and Is_Save, and they
' refresh the grid when Is_Save(1) comes back True.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Public Class FrmAAE2

#Region "Variables Desc"
    ''' <summary>
    ''' Scratch value used by the SizeChanged handler: the change in GroupBox1's width since the
    ''' previous resize.
    ''' </summary>
    Dim Xi As Integer
    ' Recodset Varaibles
    Dim SCodeR As String

    'Flexgrid Variables
    Private DT As New DataTable

    'Array Variables
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' These four lists are parallel: index i in each describes the same grid column (field name,
    ''' width, two captions), and index 0 is always Number.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
#End Region

#Region "String Filter Variables"
    ''' <summary>
    ''' Extra condition text taken from the filter dialog. It is concatenated directly after SWhere,
    ''' so it must be empty or continue the condition.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' Rebuilt by every Flex_Ref and reused afterwards by the totals in P03 and by the preview, so
    ''' those use the filter from the last refresh.
    ''' </summary>
    Dim SWhere As String
    ''' <summary>
    ''' Column list that follows "[Number], " in the grid query; Get_Fields passes it to
    ''' Read_Records.
    ''' </summary>
    Dim STable As String
#End Region

#Region "Filter Reading Record"
    ''' <summary>
    ''' Escapes text for a quoted SQL literal. Single quotes are doubled on every database, and on
    ''' MySQL backslashes are doubled first, e.g. a\b'c becomes a\\b''c.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return Replace(S, "'", "''")
    End Function

    ''' <summary>
    ''' Builds the Where clause into S1 from every filter control. Each box becomes a Like '%text%'
    ''' test, e.g. "12" in SCode matches the code A120. An empty box gives '%%', which matches every
    ''' non-null value, so rows with NULL in a tested column are left out even when that box is
    ''' blank.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        ' Address is matched against any of Addr1 to Addr3, and Phones against any of Phone1 to
        ' Phone3 or Fax; the other boxes each test one column.
        S1 = " Where [Code] Like '%" & Sql_Text(SCode.Text) & "%' And" &
            " [Name] Like '%" & Sql_Text(SName.Text) & "%' And" &
            " [Addr6] Like '%" & Sql_Text(Addr6.Text) & "%' And" &
            " [KindR] Like '%" & Sql_Text(KindR.Text) & "%' And" &
            " ([Addr1] Like '%" & Sql_Text(Address.Text) & "%' Or" &
            " [Addr2] Like '%" & Sql_Text(Address.Text) & "%' Or" &
            " [Addr3] Like '%" & Sql_Text(Address.Text) & "%') And" &
            " [NameKhE] Like '%" & Sql_Text(NameKhE.Text) & "%' And" &
            " ([Phone1] Like '%" & Sql_Text(Phones.Text) & "%' Or" &
            " [Phone2] Like '%" & Sql_Text(Phones.Text) & "%' Or" &
            " [Phone3] Like '%" & Sql_Text(Phones.Text) & "%' Or" &
            " [Fax] Like '%" & Sql_Text(Phones.Text) & "%') And" &
            " [NameR] Like '%" & Sql_Text(NameR.Text) & "%' And" &
            " [KindE] Like '%" & Sql_Text(KindE.Text) & "%' And" &
            " [NameKh] Like '%" & Sql_Text(NameKh.Text) & "%' And" &
            " [Addr4] Like '%" & Sql_Text(Addr4.Text) & "%' And [Mos] = 1"
        ' SSP(14) is appended straight after "[Mos] = 1", so its text has to read as a
        ' continuation of the condition.
        S1 &= SSP(14)

        ' SQL Server compares the flag with the string 'True', while the other databases use the
        ' boolean literal True.
        If CheckBox1.Checked And DatabaseType = DBType.SqlServer Then S1 &= " And [SP] = 'True'"
        If CheckBox1.Checked And DatabaseType <> DBType.SqlServer Then S1 &= " And [SP] = True"

        ' CheckBox2 keeps only rows with a nonzero balance, and CheckBox3 keeps only rows marked
        ' with X by DG_Click.
        If CheckBox2.Checked Then S1 &= " And [Rased] <> 0"
        If CheckBox3.Checked Then S1 &= " And [SSelect] = 'X'"
        If CheckBox4.Checked And DatabaseType = DBType.SqlServer Then S1 &= " And [NoName] = 'True'"
        If CheckBox4.Checked And DatabaseType <> DBType.SqlServer Then S1 &= " And [NoName] = True"

        If Is_SP = False Then S1 &= " And [Number] = 0"

        ' The finished clause, bracketed names included, goes through Replace_MySql, so every
        ' condition must be added before this step.
        If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)
    End Sub
#End Region

#Region "Load Data Array"
    ''' <summary>
    ''' Rebuilds the column lists from scratch. Number is put first with width 0 so it is grid
    ''' column 0, which the edit, delete and mark handlers read as the row key.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next

        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        ' Read_Records adds the configured columns for record set 102 after Number; the same 102
        ' is used by the filter, fixed-fields and report calls.
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 102)

        ' Without right 16, the balance columns are kept but given width 0, which matches Flex_Ref
        ' hiding the Maden and Daen labels.
        If Users_EmpChk(16) = False Then
            Dim I_ As Integer
            For I_ = 0 To Field_List.Items.Count - 1
                If Field_List.Items(I_) = "Maden" Or Field_List.Items(I_) = "Daen" Or
                    Field_List.Items(I_) = "Bak" Or Field_List.Items(I_) = "Rased" Or
                    Field_List.Items(I_) = "SrasedE" Then Width_List.Items.Item(I_) = 0
            Next
        End If

    End Sub
#End Region

#Region "Load Auto Size Form"
    ''' <summary>
    ''' Loads the column lists, then places the form 20 pixels in from the corner and sizes it to
    ''' the main window minus 40. The size change raises SizeChanged, which lays the controls out
    ''' again.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next

        Get_Fields()

        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40

    End Sub
#End Region

#Region "Load Form Size Change"
    ''' <summary>
    ''' Applies only the change in width. For example, if the form grows from 1000 to 1200,
    ''' GroupBox1 goes from 960 to 1160 and Xi is 200. Right-hand controls move 200 to the right,
    ''' and the stretchable ones grow by 200.
    ''' </summary>
    Private Sub FrmAAE2_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next

        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi

        DG.Width += Xi

        Label18.Left += Xi
        KindE.Left += Xi
        Label3.Left += Xi
        NameKh.Left += Xi
        Label6.Left += Xi
        KindR.Left += Xi
        Label29.Left += Xi
        Addr4.Left += Xi
        Label9.Left += Xi
        NameKhE.Left += Xi
        Label7.Left += Xi
        Phones.Left += Xi
        Label26.Left += Xi
        NameR.Left += Xi

        SName.Width += Xi
        Addr6.Width += Xi
        Address.Width += Xi

        CheckBox1.Left += Xi
        CheckBox2.Left += Xi
        CheckBox3.Left += Xi
        CheckBox4.Left += Xi

        SubTotal.Width += Xi

        ' The grid height is recomputed from scratch each time, not by a delta: the form height
        ' minus the toolbar, the filter box, the totals strip and 62.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        ' The three total labels share SubTotal's width equally. The Double result of / is rounded
        ' into the Integer Width, so 901 gives 300 each.
        TQty.Width = SubTotal.Width / 3
        Daen.Width = SubTotal.Width / 3
        Maden.Width = SubTotal.Width / 3

    End Sub
#End Region

#Region "Flexgrid Enabled Buttons"
    ''' <summary>
    ''' Sets the toolbar from user rights. Add depends only on right 13, while the row actions get
    ''' their rights only when the grid has rows and are disabled otherwise.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next

        P05.Enabled = Users_EmpChk(13)
        If DG.RowCount > 0 Then

            P03.Enabled = Users_EmpChk(14)
            P04.Enabled = Users_EmpChk(12)
            P06.Enabled = Users_EmpChk(15)
            P09.Enabled = Users_EmpChk(15)
            P10.Enabled = Users_EmpChk(15)
            P11.Enabled = Users_CheckL(153)
        Else
            P03.Enabled = False
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
            P11.Enabled = False
        End If

        ' Set after the If, so P08 follows Users_CheckL(0) even when the grid is empty, overriding
        ' the False set above.
        P08.Enabled = Users_CheckL(0)

        If SCodeR <> "" Then KindE.Enabled = False
    End Sub
#End Region

#Region "Flexgrid Result"
    ''' <summary>
    ''' Reloads the grid and totals. Any error jumps to Flex_Err, which restores the cursor and
    ''' shows the message.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error GoTo Flex_Err

        If Is_SP = False Then Exit Sub

        Me.Cursor = Cursors.WaitCursor

        Reading_Record(SWhere)

        ' The old binding is cleared before a new DataTable is created and bound.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing

        DT = New DataTable

        ' The three branches differ only in identifier quoting and in which shared command and
        ' reader are used. Each branch also leaves a Number-only query with the same filter in
        ' GSearch(2).
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT [Number], " & STable & " FROM ACC_A" & SWhere & TSFilter &
                                   " Order By [Code]", GSQLConnection)
            GSearch(2) = "SELECT [Number] FROM ACC_A" & SWhere & TSFilter & " Order By [Code]"

            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()

        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], " & STable & " FROM ACC_A" & SWhere & TSFilter &
                                    " Order By [Code]", AccessConnection)
            GSearch(2) = "SELECT [Number] FROM ACC_A" & SWhere & TSFilter & " Order By [Code]"

            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()

        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("SELECT Number, " & STable & " FROM ACC_A" & SWhere & TSFilter &
                                   " Order By Code", MySQLConnection)
            GSearch(2) = "SELECT Number FROM ACC_A" & SWhere & TSFilter & " Order By Code"

            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()

        End If

        ' Only Caption2_List is passed for captions, together with the field names and widths.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

        ' Two sum queries reuse the same command, split by the SRased value, for the debit and the
        ' credit label. A NULL sum, meaning no matching rows, shows as 0. The value is rounded to
        ' Users_Digits, e.g. 1234.567 with 2 digits shows 1234.57.
        If DG.RowCount > 0 Then
            TQty.Text = "Customers Total : " & DG.Rows.Count

            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select Sum([Rased]) AS SMaden From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'مدين'"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                Maden.Text = "Debits Balance : " & Math.Round(If(IsDBNull(GDR.Item("SMaden")), 0, GDR.Item("SMaden")), Users_Digits)
                GDR.Close()

                GSQLCmd.CommandText = "Select Sum([Rased]) AS SDaen From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'دائن'"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                Daen.Text = "Credits Balance : " & Math.Round(If(IsDBNull(GDR.Item("SDaen")), 0, GDR.Item("SDaen")), Users_Digits)
                GDR.Close()

            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum([Rased]) AS SMaden From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'مدين'"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                Maden.Text = "Debits Balance : " & Math.Round(If(IsDBNull(AccessDR.Item("SMaden")), 0, AccessDR.Item("SMaden")), Users_Digits)
                AccessDR.Close()

                AccessCmd.CommandText = "Select Sum([Rased]) AS SDaen From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'دائن'"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                Daen.Text = "Credits Balance : " & Math.Round(If(IsDBNull(AccessDR.Item("SDaen")), 0, AccessDR.Item("SDaen")), Users_Digits)
                AccessDR.Close()

            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(Rased) AS SMaden From ACC_A" & SWhere & TSFilter & " And SRased = 'مدين'"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                Maden.Text = "Debits Balance : " & Math.Round(If(IsDBNull(MyDR.Item("SMaden")), 0, MyDR.Item("SMaden")), Users_Digits)
                MyDR.Close()

                MySQLCmd.CommandText = "Select Sum(Rased) AS SDaen From ACC_A" & SWhere & TSFilter & " And SRased = 'دائن'"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                Daen.Text = "Credits Balance : " & Math.Round(If(IsDBNull(MyDR.Item("SDaen")), 0, MyDR.Item("SDaen")), Users_Digits)
                MyDR.Close()

            End If
        Else
            TQty.Text = "Customers Total : 0"
            Maden.Text = "Debits Balance : 0"
            Daen.Text = "Credits Balance : 0"
        End If

        If Users_EmpChk(16) = False Then
            Maden.Visible = False
            Daen.Visible = False
        Else
            Maden.Visible = True
            Daen.Visible = True
        End If

        Me.Cursor = Cursors.Default
        Exit Sub

Flex_Err:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub

    ''' <summary>
    ''' Runs on every cell format event and sets the grid-wide styles each time, which gives green
    ''' rows alternating with white ones.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
#End Region

#Region "Form KeyDown"
    ''' <summary>
    ''' Escape closes the form and F5 reloads the grid.
    ''' </summary>
    Private Sub FrmAAE2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
#End Region

#Region "Load Form"
    ''' <summary>
    ''' Order matters here. Is_SP is False while the combos are filled and KindE.Text is set, so
    ''' those changes cause no query. Is_SP is then set True and one explicit Flex_Ref loads the
    ''' grid.
    ''' </summary>
    Private Sub FrmAAE2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False

        Read_Ras(KindR)

        TSFilter = ""

        Read_Text_Where(Addr4, "ACC_A", "Addr4", " Where Mos = 1")
        Read_Text_Where(NameKh, "ACC_A", "NameKh", " Where Mos = 1")
        ' Data_UpDate gets an empty condition here, where DG_Click passes a Where on Number, so
        ' this SSelect reset is not limited to one row.
        Data_UpDate("ACC_A", "[SSelect] = ''", "")

        SCodeR = tCodeR
        Auto_Size()
        KindE.Text = SCodeR
        Is_SP = True
        Flex_Ref()

    End Sub
#End Region

#Region "Load Form Unload"
    Private Sub FrmAAE2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Empties the grid's table when the form closes.
        DT.Clear()
    End Sub
#End Region

#Region "Toolbar Close"
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
#End Region

#Region "Toolbar Fixed Filter"
    ''' <summary>
    ''' The filter dialog reports acceptance through PassGo and the condition text through SFilter;
    ''' that text is kept in TSFilter for all later refreshes.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 102
        FrmFilterE.ShowDialog(Me)

        If PassGo Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub
#End Region

#Region "Toolbar Delete Record"
    ''' <summary>
    ''' Deletes each selected row only after two checks on its column-1 code. First, no ACC_D_E row
    ''' may have that code in CodeD or E_Code. Second, no ACC_A row may have it in CodeR. A blocked
    ''' row shows a message and the loop goes on to the next row.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next

        If Users_Check(1) Then
            ' Without right 1, deletion goes ahead with no prompt.
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle)
        Else
            T_NumRec = MsgBoxResult.Yes
        End If

        If T_NumRec = MsgBoxResult.Yes Then
            Dim Row As DataGridViewRow
            Me.Cursor = Cursors.WaitCursor
            Open_Net()

            For Each Row In DG.SelectedRows

                ' The error state and PassGo are reset for each row, so an earlier failure does
                ' not block later rows, while any error raised during this row's lookups does
                ' block its deletion.
                Err.Clear()
                PassGo = True
                If PassGo Then

                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM ACC_D_E Where [CodeD] = '" & Replace(DG.Item(1, Row.Index).Value & "", "'", "''") & "' OR E_Code = " & "'" & Replace(DG.Item(1, Row.Index).Value & "", "'", "''") & "'"
                        GDR = GSQLCmd.ExecuteReader()
                        GDR.Read()
                        If GDR.HasRows Then PassGo = False
                        GDR.Close()

                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM ACC_D_E Where [CodeD] = '" & Replace(DG.Item(1, Row.Index).Value & "", "'", "''") & "' OR E_Code = " & "'" & Replace(DG.Item(1, Row.Index).Value & "", "'", "''") & "'"
                        AccessDR = AccessCmd.ExecuteReader
                        AccessDR.Read()
                        If AccessDR.HasRows Then PassGo = False
                        AccessDR.Close()


                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_D_E Where CodeD = '" & Sql_Text(DG.Item(1, Row.Index).Value & "") & "' OR E_Code = " & "'" & Sql_Text(DG.Item(1, Row.Index).Value & "") & "'"
                        MyDR = MySQLCmd.ExecuteReader
                        MyDR.Read()
                        If MyDR.HasRows Then PassGo = False
                        MyDR.Close()

                    End If
                End If
                If Err.Number <> 0 Then PassGo = False

                If PassGo Then

                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_A] Where [CodeR] = '" & Replace(DG.Item(1, Row.Index).Value & "", "'", "''") & "'"
                        GDR = GSQLCmd.ExecuteReader()
                        GDR.Read()
                        If GDR.HasRows Then PassGo = False
                        GDR.Close()

                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_A] Where [CodeR] = '" & Replace(DG.Item(1, Row.Index).Value & "", "'", "''") & "'"
                        AccessDR = AccessCmd.ExecuteReader
                        AccessDR.Read()
                        If AccessDR.HasRows Then PassGo = False
                        AccessDR.Close()

                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_A Where CodeR = '" & Sql_Text(DG.Item(1, Row.Index).Value & "") & "'"
                        MyDR = MySQLCmd.ExecuteReader
                        MyDR.Read()
                        If MyDR.HasRows Then PassGo = False
                        MyDR.Close()

                    End If

                    If Err.Number <> 0 Then PassGo = False
                    If PassGo Then
                        ' A permitted delete removes the ACC_A row by its Number (column 0),
                        ' removes the Stock_D rows whose CodeA equals the code, and drops the row
                        ' from the grid without a reload.
                        Data_Delete("ACC_A", " Where [Number] = " & DG.Item(0, Row.Index).Value)
                        Data_Delete("Stock_D", " Where [CodeA] = '" & Sql_Text(DG.Item(1, Row.Index).Value & "") & "'")
                        DG.Rows.RemoveAt(Row.Index)
                    Else
                        MsgBox("You can't delete the customer for the existence of the customers of subsidiary", MsgBoxStyle.Exclamation, STitle)
                    End If
                Else
                    MsgBox("You can't delete an customer related with journal entry", MsgBoxStyle.Exclamation, STitle)

                End If
                ' Lets the UI repaint and handle messages between rows.
                System.Windows.Forms.Application.DoEvents()
            Next

            Me.Cursor = Cursors.Default
            S_Enabled()

            Close_Net()

            ' The grid is not reloaded, so the count comes from the remaining grid rows. The sums
            ' are queried again with the stored SWhere and TSFilter.
            If DG.RowCount > 0 Then
                TQty.Text = "Customers Total : " & DG.Rows.Count

                If DatabaseType = DBType.SqlServer Then
                    GSQLCmd.CommandText = "Select Sum([Rased]) AS SMaden From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'مدين'"
                    GDR = GSQLCmd.ExecuteReader
                    GDR.Read()
                    Maden.Text = "Debits Balance : " & Math.Round(If(IsDBNull(GDR.Item("SMaden")), 0, GDR.Item("SMaden")), Users_Digits)
                    GDR.Close()

                    GSQLCmd.CommandText = "Select Sum([Rased]) AS SDaen From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'دائن'"
                    GDR = GSQLCmd.ExecuteReader
                    GDR.Read()
                    Daen.Text = "Credits Balance : " & Math.Round(If(IsDBNull(GDR.Item("SDaen")), 0, GDR.Item("SDaen")), Users_Digits)
                    GDR.Close()

                ElseIf DatabaseType = DBType.Access Then
                    AccessCmd.CommandText = "Select Sum([Rased]) AS SMaden From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'مدين'"
                    AccessDR = AccessCmd.ExecuteReader
                    AccessDR.Read()
                    Maden.Text = "Debits Balance : " & Math.Round(If(IsDBNull(AccessDR.Item("SMaden")), 0, AccessDR.Item("SMaden")), Users_Digits)
                    AccessDR.Close()

                    AccessCmd.CommandText = "Select Sum([Rased]) AS SDaen From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'دائن'"
                    AccessDR = AccessCmd.ExecuteReader
                    AccessDR.Read()
                    Daen.Text = "Credits Balance : " & Math.Round(If(IsDBNull(AccessDR.Item("SDaen")), 0, AccessDR.Item("SDaen")), Users_Digits)
                    AccessDR.Close()

                ElseIf DatabaseType = DBType.MySQL Then
                    MySQLCmd.CommandText = "Select Sum(Rased) AS SMaden From ACC_A" & SWhere & TSFilter & " And SRased = 'مدين'"
                    MyDR = MySQLCmd.ExecuteReader
                    MyDR.Read()
                    Maden.Text = "Debits Balance : " & Math.Round(If(IsDBNull(MyDR.Item("SMaden")), 0, MyDR.Item("SMaden")), Users_Digits)
                    MyDR.Close()

                    MySQLCmd.CommandText = "Select Sum(Rased) AS SDaen From ACC_A" & SWhere & TSFilter & " And SRased = 'دائن'"
                    MyDR = MySQLCmd.ExecuteReader
                    MyDR.Read()
                    Daen.Text = "Credits Balance : " & Math.Round(If(IsDBNull(MyDR.Item("SDaen")), 0, MyDR.Item("SDaen")), Users_Digits)
                    MyDR.Close()

                End If
            Else
                TQty.Text = "Customers Total : 0"
                Maden.Text = "Debits Balance : 0"
                Daen.Text = "Credits Balance : 0"
            End If
        End If

    End Sub
#End Region

#Region "Toolbar Edit Record"
    ''' <summary>
    ''' Handles both the Edit button and a double-click on the grid. New_Edit(1) takes P04's enabled
    ''' state, so a double-click by a user without edit rights opens the form with New_Edit(1)
    ''' False.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click, _
        DG.MouseDoubleClick
        On Error Resume Next

        If DG.RowCount = 0 Then Exit Sub
        Dim P As New FrmANE2
        tCodeR = KindE.Text

        DG.Focus()
        New_Edit(1) = P04.Enabled

        Is_Save(1) = False

        ' The editor receives the current row's Number through T_NumRec and KindE's text through
        ' tCodeR.
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        ' With right 10 the editor opens modeless and Show returns at once, so the Is_Save(1)
        ' check runs before the user can save. Only the modal path refreshes after a save.
        If Users_Check(10) Then
            P.Show(Me)
        Else
            P.ShowDialog(Me)
        End If

        If Is_Save(1) Then Flex_Ref()

    End Sub
#End Region

#Region "Toolbar Add New Record"
    ''' <summary>
    ''' Opens the same editor as P04, but with T_NumRec 0 in place of a row Number and New_Edit(1)
    ''' True; the refresh follows the same modal/modeless rule.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next

        Dim P As New FrmANE2
        tCodeR = KindE.Text

        T_NumRec = 0
        Is_Save(1) = False
        New_Edit(1) = True

        If Users_Check(10) Then
            P.Show(Me)
        Else
            P.ShowDialog(Me)
        End If
        If Is_Save(1) Then Flex_Ref()

    End Sub
#End Region

#Region "Toolbar Print"
    ''' <summary>
    ''' The shared Header and Footer globals are set before printing; the footer repeats the three
    ''' total labels.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "* Customers Table *"
        Footer = TQty.Text & "    " & Maden.Text & "    " & Daen.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub
#End Region

#Region "Toolbar Refrech Record"
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub
#End Region

#Region "Toolbar Fixed Fields"
    ''' <summary>
    ''' After the fixed-fields dialog accepts, the column lists are rebuilt before the reload so the
    ''' grid shows the new layout.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click

        T_NumRec = 102
        FrmFixedE.ShowDialog(Me)

        If PassGo Then
            Get_Fields()
            Flex_Ref()
        End If
    End Sub
#End Region

#Region "Toolbar Convert To Excel"
    ''' <summary>
    ''' The export dialog gets the grid through its DG field.
    ''' </summary>
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub
#End Region

#Region "Toolbar Preview"
    ''' <summary>
    ''' Loads all ACC_A columns with the last refresh's SWhere and TSFilter into a DataSet for
    ''' report 102, and clears the DataSet afterwards.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        Dim Data_set As New DataSet
        Read_To_DataSet("SELECT * FROM ACC_A" & SWhere & TSFilter &
                        " Order By [Code]", "ACC_A", Data_set)
        ClassReportE.Print_Crystal(Data_set, 102, True)
        Data_set.Clear()
    End Sub
#End Region

#Region "Toolbar Information"
    ''' <summary>
    ''' Looks up the Code of the current row's Number into the shared tCode before opening the
    ''' information form. If no row is found, tCode keeps its previous value.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then

            Dim P As New FrmIAE2
            DG.Focus()
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [ACC_A] Where [Number] = " & DG.Item(0, DG.CurrentRow.Index).Value
                GDR = GSQLCmd.ExecuteReader()
                GDR.Read()
                If GDR.HasRows Then tCode = GDR.Item("Code")
                GDR.Close()

            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [ACC_A] Where [Number] = " & DG.Item(0, DG.CurrentRow.Index).Value
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows Then tCode = AccessDR.Item("Code")
                AccessDR.Close()

            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM ACC_A Where Number = " & DG.Item(0, DG.CurrentRow.Index).Value
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then tCode = MyDR.Item("Code")
                MyDR.Close()

            End If
            If Users_Check(10) Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        End If
    End Sub
#End Region

#Region "Filter"
    ''' <summary>
    ''' In any filter box, only Enter triggers a reload; typing alone does not.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown, Addr6.KeyDown,
            NameKhE.KeyDown, Phones.KeyDown, NameR.KeyDown, SCode.KeyDown, Address.KeyDown, Addr4.KeyDown,
            NameKh.KeyDown, KindE.KeyDown, KindR.KeyDown

        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Guarded by Is_SP so that combo changes during Load do not query.
    ''' </summary>
    Private Sub KindE_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles KindE.SelectedIndexChanged,
        KindR.SelectedIndexChanged, NameKh.SelectedIndexChanged, Addr4.SelectedIndexChanged
        If Is_SP Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' No guard is needed here, because Flex_Ref itself returns while Is_SP is False.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged,
        CheckBox1.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Enter opens the editor for the current row, like P04. SuppressKeyPress stops the grid from
    ''' also moving down a row.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            Dim P As New FrmANE2
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            tCodeR = KindE.Text

            New_Edit(1) = P04.Enabled

            Is_Save(1) = False
            If Users_Check(10) Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If

            If Is_Save(1) Then Flex_Ref()

        End If
    End Sub

    ''' <summary>
    ''' Toggles the X mark in the last grid column, both in ACC_A by Number and in the cell, so
    ''' CheckBox3's filter sees it without a reload. This relies on the last column being SSelect.
    ''' </summary>
    Private Sub DG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.Click
        On Error Resume Next

        If DG.RowCount = 0 Then Exit Sub

        If DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "" Then
            Data_UpDate("ACC_A", "[SSelect] = 'X'", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "X"
        Else
            Data_UpDate("ACC_A", "[SSelect] = ''", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = ""
        End If
    End Sub
#End Region

End Class
