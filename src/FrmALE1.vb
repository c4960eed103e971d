Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmALE1
    ''' <summary>
    ''' Ek holds Users_Check(10) as it was at load, so FormClosing can put it back. Xi is DG's width
    ''' change during a resize. Ni is the Number of the record being edited, which Write_DG reads.
    ''' DT receives every query's rows. TSFilter is an extra condition appended after the built-in
    ''' ones; it starts empty and is replaced by the filter dialog's result.
    ''' </summary>
    Dim Ek As Boolean, Xi As Integer, Ni As Integer, DT As New DataTable, TSFilter As String
    ''' <summary>
    ''' S1 is rebuilt from SSP(0) on each refresh. Is_SP stays False while Load fills the controls,
    ''' so the change events those assignments fire do not run queries early.
    ''' </summary>
    Dim S1 As String, Is_SP As Boolean = False

    ''' <summary>
    ''' Escapes a value for use inside a single-quoted SQL literal by doubling each quote, so O'Neil
    ''' becomes O''Neil. For MySQL, backslashes are doubled as well, because MySQL treats a
    ''' backslash inside a string as an escape.
    ''' </summary>
    Private Function SqlText(ByVal s As String) As String
        SqlText = Replace(s, "'", "''")
        If DatabaseType = DBType.MySQL Then SqlText = Replace(SqlText, "\", "\\")
    End Function

    ''' <summary>
    ''' Refreshes only the current row after an edit by re-reading the ACC_A record whose Number is
    ''' Ni. It copies nine fields into columns 1 to 9, in the order Flex_Ref selects them, and
    ''' leaves column 0 (Number) unchanged.
    ''' </summary>
    Private Sub Write_DG()
        ' Because errors are resumed, a missing record or a missing current row leaves the row's
        ' cells as they were instead of raising an error.
        On Error Resume Next

        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM [ACC_A] Where [Number] = " & Ni
            GDR = GSQLCmd.ExecuteReader
            ' Read is called once, so only the first record with that Number is copied.
            GDR.Read()
            DG(1, DG.CurrentRow.Index).Value = GDR("Code")
            DG(2, DG.CurrentRow.Index).Value = GDR("Name")
            DG(3, DG.CurrentRow.Index).Value = GDR("Addr6")
            DG(4, DG.CurrentRow.Index).Value = GDR("NameKh")
            DG(5, DG.CurrentRow.Index).Value = GDR("Rased")
            DG(6, DG.CurrentRow.Index).Value = GDR("RMoney")
            DG(7, DG.CurrentRow.Index).Value = GDR("SRasedE")
            DG(8, DG.CurrentRow.Index).Value = GDR("Phone1")
            DG(9, DG.CurrentRow.Index).Value = GDR("SSelect")
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM [ACC_A] Where [Number] = " & Ni
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            DG(1, DG.CurrentRow.Index).Value = AccessDR("Code")
            DG(2, DG.CurrentRow.Index).Value = AccessDR("Name")
            DG(3, DG.CurrentRow.Index).Value = AccessDR("Addr6")
            DG(4, DG.CurrentRow.Index).Value = AccessDR("NameKh")
            DG(5, DG.CurrentRow.Index).Value = AccessDR("Rased")
            DG(6, DG.CurrentRow.Index).Value = AccessDR("RMoney")
            DG(7, DG.CurrentRow.Index).Value = AccessDR("SRasedE")
            DG(8, DG.CurrentRow.Index).Value = AccessDR("Phone1")
            DG(9, DG.CurrentRow.Index).Value = AccessDR("SSelect")
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM ACC_A Where Number = " & Ni
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            DG(1, DG.CurrentRow.Index).Value = MyDR("Code")
            DG(2, DG.CurrentRow.Index).Value = MyDR("Name")
            DG(3, DG.CurrentRow.Index).Value = MyDR("Addr6")
            DG(4, DG.CurrentRow.Index).Value = MyDR("NameKh")
            DG(5, DG.CurrentRow.Index).Value = MyDR("Rased")
            DG(6, DG.CurrentRow.Index).Value = MyDR("RMoney")
            DG(7, DG.CurrentRow.Index).Value = MyDR("SRasedE")
            DG(8, DG.CurrentRow.Index).Value = MyDR("Phone1")
            DG(9, DG.CurrentRow.Index).Value = MyDR("SSelect")
            MyDR.Close()
        End If

    End Sub

    ''' <summary>
    ''' P05 depends only on permission 3. P03 needs at least one row, and P04 needs a row plus
    ''' permission 2.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        P05.Enabled = Users_CheckL(3)
        If DG.RowCount > 0 Then
            P03.Enabled = True
            P04.Enabled = Users_CheckL(2)
        Else
            P03.Enabled = False
            P04.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Requeries ACC_A from the search boxes, the checkboxes and TSFilter, and rebinds DG. It also
    ''' stores the same selection as a Number-only query in GSearch(0). It runs from Load, F5, P06,
    ''' the filter dialog, text and checkbox changes, and after a record is added.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        If Is_SP = False Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        ' S1 restarts from SSP(0) on every call, so checkbox conditions are appended fresh and do
        ' not pile up across refreshes.
        S1 = SSP(0)
        Dim QErr As String = ""

        ' Unbinds DG and empties DT before loading, so DT.Load does not merge the new rows into
        ' the previous result.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()

        ' The SP literal differs by database: the SQL Server query compares SP with the string
        ' 'True', the other two with the bare True keyword.
        If CheckBox1.Checked = True And DatabaseType = DBType.SqlServer Then S1 = S1 & " And SP = 'True'"
        If CheckBox1.Checked = True And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And SP = True"
        If CheckBox2.Checked = True Then S1 = S1 & " And Rased <> 0"
        ' Err is cleared here so the checks after ExecuteReader report only a failure of this
        ' query, not an error left over from an earlier statement.
        Err.Clear()

        If DatabaseType = DBType.SqlServer Then
            ' Code, Name and NameKhE match anywhere in the value, but NameKh matches only as a
            ' prefix: "Ret" finds "Retail" but not "Preretail". S1 and TSFilter are appended as
            ' they are, so each must be empty or start with " And". The SELECT order fixes DG's
            ' column indexes 0 to 9, which the header setup below and Write_DG rely on.
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], [Code], [Name], [Addr6], " & _
                                               "[NameKh], [Rased], [RMoney], [SRasedE], " & _
                                               "[Phone1], [SSelect] " & _
                                               "FROM ACC_A Where [Code] Like '%" & SqlText(SCode.Text) & _
                                               "%' And [Name] Like '%" & SqlText(SName.Text) & _
                                               "%' And [NameKh] Like '" & SqlText(NameKh.Text) & _
                                               "%' And [NameKhE] Like '%" & SqlText(NameKhE.Text) & _
                                               "%' And [Mos] = 2" & S1 & TSFilter & " Order By [Code]", _
                                               GSQLConnection)
            ' Uses the same WHERE and ORDER BY as the grid query but returns only Number.
            GSearch(0) = "SELECT [Number] FROM ACC_A Where [Code] Like '%" & SqlText(SCode.Text) & _
                         "%' And [Name] Like '%" & SqlText(SName.Text) & _
                         "%' And [NameKh] Like '" & SqlText(NameKh.Text) & _
                         "%' And [NameKhE] Like '%" & SqlText(NameKhE.Text) & _
                         "%' And [Mos] = 2" & S1 & TSFilter & " Order By [Code]"
            GDR = GSQLCmd.ExecuteReader
            ' Captured right after ExecuteReader. When the query fails, the following Load and
            ' Close fail too and are skipped, and QErr drives the error exit below.
            If Err.Number <> 0 Then QErr = Err.Description
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()

        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT [Number], [Code], [Name], [Addr6], " & _
                                         "[NameKh], [Rased], [RMoney], [SRasedE], " & _
                                         "[Phone1], [SSelect] " & _
                                         "FROM ACC_A Where [Code] Like '%" & SqlText(SCode.Text) & _
                                         "%' And [Name] Like '%" & SqlText(SName.Text) & _
                                         "%' And [NameKh] Like '" & SqlText(NameKh.Text) & _
                                         "%' And [NameKhE] Like '%" & SqlText(NameKhE.Text) & _
                                         "%' And [Mos] = 2" & S1 & TSFilter & " Order By [Code]", _
                                         AccessConnection)
            GSearch(0) = "SELECT [Number] FROM ACC_A Where [Code] Like '%" & SqlText(SCode.Text) & _
                         "%' And [Name] Like '%" & SqlText(SName.Text) & _
                         "%' And [NameKh] Like '" & SqlText(NameKh.Text) & _
                         "%' And [NameKhE] Like '%" & SqlText(NameKhE.Text) & _
                         "%' And [Mos] = 2" & S1 & TSFilter & " Order By [Code]"
            AccessDR = AccessCmd.ExecuteReader
            If Err.Number <> 0 Then QErr = Err.Description
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()

        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("SELECT Number, Code, Name, Addr6, " & _
                                        "NameKh, Rased, RMoney, SRasedE, " & _
                                        "Phone1, SSelect " & _
                                        "FROM ACC_A Where Code Like '%" & SqlText(SCode.Text) & _
                                        "%' And Name Like '%" & SqlText(SName.Text) & _
                                        "%' And NameKh Like '" & SqlText(NameKh.Text) & _
                                        "%' And NameKhE Like '%" & SqlText(NameKhE.Text) & _
                                        "%' And Mos = 2" & S1 & TSFilter & " Order By Code", _
                                        MySQLConnection)
            GSearch(0) = "SELECT Number FROM ACC_A Where Code Like '%" & SqlText(SCode.Text) & _
                         "%' And Name Like '%" & SqlText(SName.Text) & _
                         "%' And NameKh Like '" & SqlText(NameKh.Text) & _
                         "%' And NameKhE Like '%" & SqlText(NameKhE.Text) & _
                         "%' And Mos = 2" & S1 & TSFilter & " Order By Code"
            MyDR = MySQLCmd.ExecuteReader
            If Err.Number <> 0 Then QErr = Err.Description
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If

        ' On a failed query, the grid is unbound and the count reset to zero before the message is
        ' shown. Returning here skips the column setup, whose columns would not exist.
        If QErr <> "" Then
            DG.DataSource = Nothing
            S_Enabled()
            TQty.Text = "Suppliers Total : 0"
            Me.Cursor = Cursors.Default
            MsgBox(QErr, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' Column indexes follow the SELECT list. Column 0 (Number) is hidden but is read as the
        ' record key by P04 and DG_Click; column 9 is SSelect, the select mark.
        DG.Columns(1).HeaderText = "Supplier Code"
        DG.Columns(2).HeaderText = "Supplier Name"
        DG.Columns(3).HeaderText = "Contact Name"
        DG.Columns(4).HeaderText = "Business Type"
        DG.Columns(5).HeaderText = "Balance"
        DG.Columns(6).HeaderText = "Curr Code"
        DG.Columns(7).HeaderText = "BLNC Type"
        DG.Columns(8).HeaderText = "Phone 1"
        DG.Columns(9).HeaderText = "#"
        DG.Columns(0).Visible = False
        DG.Columns(1).Width = 65
        DG.Columns(3).Width = 130
        DG.Columns(4).Width = 75
        DG.Columns(5).Width = 90
        DG.Columns(6).Width = 45
        DG.Columns(7).Width = 40
        DG.Columns(8).Width = 110
        DG.Columns(9).Width = 20
        ' The Balance and BLNC Type columns are shown only when permission 6 is granted.
        DG.Columns(5).Visible = Users_CheckL(6)
        DG.Columns(7).Visible = Users_CheckL(6)
        DG.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        If DG.RowCount > 0 Then
            TQty.Text = "Suppliers Total : " & DG.Rows.Count
        Else
            TQty.Text = "Suppliers Total : 0"
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs for every cell being formatted and reassigns grid-wide styles, giving yellow rows
    ''' alternating with white. The values never change, so repeating the assignment has no
    ''' cumulative effect.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Yellow
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Keeps GroupBox1 40 px narrower than the form and matches DG to it. If DG grows from 600 to
    ''' 700 px, Xi is 100, so the right-hand labels, boxes and checkboxes move 100 px right, and
    ''' SName and SubTotal grow by 100. DG's height takes whatever remains after the toolbar, the
    ''' group box, SubTotal and a fixed 62 px margin.
    ''' </summary>
    Private Sub FrmALE1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        GroupBox1.Width = Me.Width - 40
        Xi = DG.Width
        DG.Width = GroupBox1.Width
        Xi = DG.Width - Xi

        Label5.Left = Label5.Left + Xi
        NameKh.Left = NameKh.Left + Xi
        Label6.Left = Label6.Left + Xi
        NameKhE.Left = NameKhE.Left + Xi
        SName.Width = SName.Width + Xi
        CheckBox1.Left = CheckBox1.Left + Xi
        CheckBox2.Left = CheckBox2.Left + Xi
        SubTotal.Width = SubTotal.Width + Xi
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        TQty.Width = SubTotal.Width / 3
    End Sub

    ''' <summary>
    ''' Escape cancels and closes the form; F5 re-runs the search.
    ''' </summary>
    Private Sub FrmALE1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub


    ''' <summary>
    ''' Order matters here. SSelect is first cleared in every ACC_A row. NameKh's list is then
    ''' filled from Mos = 2 rows while Is_SP is False, so filling it triggers no query. Finally,
    ''' SCode and SName are seeded from tCode and tName, and exactly one Flex_Ref runs after Is_SP
    ''' becomes True.
    ''' </summary>
    Private Sub FrmALE1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Data_UpDate("ACC_A", "[SSelect] = ''", "")
        Is_SP = False
        Read_Text_Where(NameKh, "ACC_A", "NameKh", " Where Mos = 2")

        ' Turns permission 10 off for as long as this form is open. FormClosing writes Ek back, so
        ' every way of closing restores the previous value.
        Ek = Users_Check(10)
        Users_Check(10) = False

        SCode.Text = tCode
        TSFilter = ""
        SName.Text = tName
        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmALE1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Users_Check(10) = Ek
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Passes T_NumRec = 101 to FrmFilterE. When the dialog sets PassGo, its SFilter replaces
    ''' TSFilter rather than being appended, and the list is requeried.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click

        T_NumRec = 101
        FrmFilterE.ShowDialog(Me)
        If PassGo Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Returns Yes, unlike Enter and double-click, which return OK. With an empty grid the button
    ''' does nothing.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        If DG.RowCount > 0 Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Yes
            DG.Focus()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Opens FrmANE1 on the current row: its hidden Number goes into T_NumRec and Ni, and
    ''' New_Edit(0) follows P04's enabled state. Is_Save(0) is reset first, so only a save made in
    ''' the dialog triggers Write_DG, which refreshes this one row without requerying.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        Dim ANE As New FrmANE1
        tCodeR = ""
        DG.Focus()
        New_Edit(0) = P04.Enabled
        Is_Save(0) = False
        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
        Ni = T_NumRec
        ANE.ShowDialog(Me)
        If Is_Save(0) Then Write_DG()
    End Sub

    ''' <summary>
    ''' Opens FrmANE1 for a new record, with T_NumRec = 0 and New_Edit(0) True. After a save the
    ''' whole list is requeried, so the new record appears in Code order if it matches the current
    ''' filters.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim ANE As New FrmANE1
        tCodeR = ""
        Is_Save(0) = False
        New_Edit(0) = True
        T_NumRec = 0
        ANE.ShowDialog(Me)
        If Is_Save(0) Then Flex_Ref()
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' One handler covers the three boxes, so every keystroke in any of them requeries. NameKhE is
    ''' not among them, so a change there takes effect only on the next refresh.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NameKh.TextChanged, SName.TextChanged, SCode.TextChanged
        Flex_Ref()
    End Sub


    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged, CheckBox1.CheckedChanged
        Flex_Ref()
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NameKh.KeyDown, SName.KeyDown, SCode.KeyDown
        If e.KeyCode = Keys.Enter Then DG.Focus()
    End Sub

    ''' <summary>
    ''' Choosing an item from NameKh's list requeries, but only once Load has set Is_SP.
    ''' </summary>
    Private Sub NameKh_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NameKh.SelectedIndexChanged
        If Is_SP Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' SuppressKeyPress keeps DG from moving to the next row before the form closes, so the current
    ''' row stays the one Enter was pressed on.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub DG_MouseDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.MouseDoubleClick
        If DG.RowCount > 0 Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Toggles the select mark in the last column (SSelect) for the clicked row. The change is made
    ''' both in ACC_A, through Data_UpDate keyed by the hidden Number, and in the grid cell: an
    ''' empty mark becomes 'X', and 'X' becomes empty. Load clears every mark when the form opens.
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
End Class
