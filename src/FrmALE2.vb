''' <summary>
''' Shows a searchable list of customer records from ACC_A and lets the user pick one, add one, edit
''' one or mark rows. Load fills the lookup combos while Is_SP is False, so the change handlers they
''' fire do not query, then sets Is_SP and calls Flex_Ref once. After that, every filter box, combo,
''' checkbox, F5 and P06 rebuilds the grid through Flex_Ref, which queries SQL Server, Access or
''' MySQL according to DatabaseType. P04 edits the current row in FrmANE2 and Write_DG redraws only
''' that row. Clicking a row toggles its SSelect mark in both the table and the grid.
''' </summary>
Public Class FrmALE2
    Private Ek As Boolean, Xi As Integer, Ni As Integer
    Private DT As New DataTable
    Private Is_SP As Boolean = False
    Private TSFilter As String
    Private S1 As String, S2 As String
    Private SCodeR As String

    ''' <summary>
    ''' Makes a value safe to embed in a quoted SQL literal by doubling single quotes, so O'Brien
    ''' becomes O''Brien. For MySQL it also doubles backslashes, because MySQL treats a backslash in
    ''' a string literal as an escape, so a\b becomes a\\b.
    ''' </summary>
    Private Function Sql_Text(ByVal Value As String) As String
        If DatabaseType = DBType.MySQL Then Value = Replace(Value, "\", "\\")
        Return Replace(Value, "'", "''")
    End Function

    ''' <summary>
    ''' Redraws cells 1 to 11 of the current row from the record whose Number is Ni, instead of
    ''' reloading the whole list. Ni and the current row must still be the ones P04 set before
    ''' opening the editor. The result of Read() is not checked, so if the record is gone the first
    ''' Item call raises and control goes to ErrH.
    ''' </summary>
    Private Sub Write_DG()
        On Error GoTo ErrH

        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM [ACC_A] Where [Number] = " & Ni
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()

            DG.Item(1, DG.CurrentRow.Index).Value = GDR.Item("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = GDR.Item("Name")
            DG.Item(3, DG.CurrentRow.Index).Value = GDR.Item("Addr6")
            DG.Item(4, DG.CurrentRow.Index).Value = GDR.Item("KindE")
            DG.Item(5, DG.CurrentRow.Index).Value = GDR.Item("NameKh")
            DG.Item(6, DG.CurrentRow.Index).Value = GDR.Item("KindR")
            DG.Item(7, DG.CurrentRow.Index).Value = GDR.Item("Rased")
            DG.Item(8, DG.CurrentRow.Index).Value = GDR.Item("RMoney")
            DG.Item(9, DG.CurrentRow.Index).Value = GDR.Item("SRasedE")
            DG.Item(10, DG.CurrentRow.Index).Value = GDR.Item("Addr4")
            DG.Item(11, DG.CurrentRow.Index).Value = GDR.Item("SSelect")
            GDR.Close()
            Return

        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM [ACC_A] Where [Number] = " & Ni
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()

            DG.Item(1, DG.CurrentRow.Index).Value = AccessDR.Item("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = AccessDR.Item("Name")
            DG.Item(3, DG.CurrentRow.Index).Value = AccessDR.Item("Addr6")
            DG.Item(4, DG.CurrentRow.Index).Value = AccessDR.Item("KindE")
            DG.Item(5, DG.CurrentRow.Index).Value = AccessDR.Item("NameKh")
            DG.Item(6, DG.CurrentRow.Index).Value = AccessDR.Item("KindR")
            DG.Item(7, DG.CurrentRow.Index).Value = AccessDR.Item("Rased")
            DG.Item(8, DG.CurrentRow.Index).Value = AccessDR.Item("RMoney")
            DG.Item(9, DG.CurrentRow.Index).Value = AccessDR.Item("SRasedE")
            DG.Item(10, DG.CurrentRow.Index).Value = AccessDR.Item("Addr4")
            DG.Item(11, DG.CurrentRow.Index).Value = AccessDR.Item("SSelect")
            AccessDR.Close()
            Return

        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM ACC_A Where Number = " & Ni
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()

            DG.Item(1, DG.CurrentRow.Index).Value = MyDR.Item("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = MyDR.Item("Name")
            DG.Item(3, DG.CurrentRow.Index).Value = MyDR.Item("Addr6")
            DG.Item(4, DG.CurrentRow.Index).Value = MyDR.Item("KindE")
            DG.Item(5, DG.CurrentRow.Index).Value = MyDR.Item("NameKh")
            DG.Item(6, DG.CurrentRow.Index).Value = MyDR.Item("KindR")
            DG.Item(7, DG.CurrentRow.Index).Value = MyDR.Item("Rased")
            DG.Item(8, DG.CurrentRow.Index).Value = MyDR.Item("RMoney")
            DG.Item(9, DG.CurrentRow.Index).Value = MyDR.Item("SRasedE")
            DG.Item(10, DG.CurrentRow.Index).Value = MyDR.Item("Addr4")
            DG.Item(11, DG.CurrentRow.Index).Value = MyDR.Item("SSelect")
            MyDR.Close()

        End If
        Exit Sub
' Reports the failure and closes whichever reader is open for the active database, so the shared
' reader object does not stay open for the next command.
ErrH:
        MsgBox("Unable to reload the edited record: " & Err.Description, MsgBoxStyle.Exclamation)
        If DatabaseType = DBType.SqlServer AndAlso GDR IsNot Nothing Then GDR.Close()
        If DatabaseType = DBType.Access AndAlso AccessDR IsNot Nothing Then AccessDR.Close()
        If DatabaseType = DBType.MySQL AndAlso MyDR IsNot Nothing Then MyDR.Close()
    End Sub

    ''' <summary>
    ''' P05 (new record) depends only on permission 13. P03 (select) and P04 (edit) also need at
    ''' least one row, and P04 further needs permission 12.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next

        P05.Enabled = Users_EmpChk(13)

        If DG.RowCount > 0 Then
            P03.Enabled = True
            P04.Enabled = Users_EmpChk(12)
        Else
            P03.Enabled = False
            P04.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the current filters. Every text filter becomes a Like '%...%' test,
    ''' so an empty box matches everything. The Phones box is checked against all four phone and fax
    ''' columns. Calls are ignored until Is_SP is True.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error GoTo ErrH
        If Not Is_SP Then Return
        Me.Cursor = Cursors.WaitCursor
        S1 = SSP(14)

        ' Unbinds the grid before clearing DT, so the grid is not bound to the table while its
        ' rows are removed. DT is reused for every load.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing

        DT.Clear()

        ' SQL Server compares the flag against the string 'True'; Access and MySQL take the
        ' literal True.
        If CheckBox1.Checked And DatabaseType = DBType.SqlServer Then S1 &= " And [SP] = 'True'"
        If CheckBox1.Checked And DatabaseType <> DBType.SqlServer Then S1 &= " And [SP] = True"

        If CheckBox2.Checked Then S1 &= " And [Rased] <> 0"

        If CheckBox4.Checked And DatabaseType = DBType.SqlServer Then S1 &= " And [NoName] = 'True'"
        If CheckBox4.Checked And DatabaseType <> DBType.SqlServer Then S1 &= " And [NoName] = True"

        ' S1 at this point holds SSP(14) plus the checkbox conditions. It is appended after the
        ' text filters, so those conditions stay in the final Where clause. S2 adds the CodeR
        ' restriction when Load set one.
        S1 = " Where [Code] Like '%" & Sql_Text(SCode.Text) & "%' And [Name] Like '%" & Sql_Text(SName.Text) & "%' And [Addr6] Like '%" & Sql_Text(Addr6.Text) & "%' And [KindR] Like '%" & Sql_Text(KindR.Text) & "%' And [NameKhE] Like '%" & Sql_Text(NameKhE.Text) & _
             "%' And ([Phone1] Like '%" & Sql_Text(Phones.Text) & "%' Or [Phone2] Like '%" & Sql_Text(Phones.Text) & "%' Or [Phone3] Like '%" & Sql_Text(Phones.Text) & "%' Or [Fax] Like '%" & Sql_Text(Phones.Text) & "%') And [KindE] Like '%" & Sql_Text(KindE.Text) & _
             "%' And [NameKh] Like '%" & Sql_Text(NameKh.Text) & "%' And [Addr4] Like '%" & Sql_Text(Addr4.Text) & "%' And [Mos] = 1" & S1 & S2

        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], [Code], [Name], [Addr6], [KindE], [NameKh], [KindR], [Rased], [Rmoney], [SrasedE], [Addr4], [SSelect] FROM [ACC_A]" & S1 & TSFilter & " Order By [Code]", GSQLConnection)
            ' Stores a Number-only query with the same filters and ordering in GSearch(2).
            GSearch(2) = "SELECT [Number] FROM ACC_A" & S1 & TSFilter & " Order By [Code]"
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()

        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], [Code], [Name], [Addr6], [KindE], [NameKh], [KindR], [Rased], [Rmoney], [SrasedE], [Addr4], [SSelect] FROM [ACC_A]" & S1 & TSFilter & " Order By [Code]", AccessConnection)
            GSearch(2) = "SELECT [Number] FROM ACC_A" & S1 & TSFilter & " Order By [Code]"
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()

        ElseIf DatabaseType = DBType.MySQL Then
            ' Only the MySQL Where clause passes through Replace_MySql, because it is written with
            ' square-bracketed names.
            S1 = Replace_MySql(S1)

            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, Code, Name, Addr6, KindE, NameKh, KindR, Rased, Rmoney, SrasedE, Addr4, SSelect FROM ACC_A" & S1 & TSFilter & " Order By Code", MySQLConnection)
            GSearch(2) = "SELECT Number FROM ACC_A" & S1 & TSFilter & " Order By Code"
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If

        ' Column indexes follow the select list: 0 is Number and is hidden, and 1 to 11 run from
        ' Code to SSelect. Changing the column order in the queries means changing these indexes
        ' too.
        DG.Columns(1).HeaderText = "Customer Code"
        DG.Columns(2).HeaderText = "Customer Name"
        DG.Columns(3).HeaderText = "Contact Name"
        DG.Columns(4).HeaderText = "Customer Type"
        DG.Columns(5).HeaderText = "Business Type"
        DG.Columns(6).HeaderText = "Salesman"
        DG.Columns(7).HeaderText = "Balance"
        DG.Columns(8).HeaderText = "Curr Code"
        DG.Columns(9).HeaderText = "BLNC Type"
        DG.Columns(10).HeaderText = "Area Code"
        DG.Columns(11).HeaderText = "#"
        DG.Columns(0).Visible = False

        DG.Columns(1).Width = 75
        DG.Columns(3).Width = 130
        DG.Columns(4).Width = 75
        DG.Columns(5).Width = 75
        DG.Columns(6).Width = 90
        DG.Columns(7).Width = 90
        DG.Columns(8).Width = 45
        DG.Columns(9).Width = 40
        DG.Columns(10).Width = 90
        DG.Columns(11).Width = 20

        ' Balance and balance type are shown only to users with permission 16.
        DG.Columns(7).Visible = Users_EmpChk(16)
        DG.Columns(9).Visible = Users_EmpChk(16)

        DG.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        If DG.RowCount > 0 Then
            TQty.Text = "Customers Total : " & DG.Rows.Count
        Else
            TQty.Text = "Customers Total : 0"
        End If

        Me.Cursor = Cursors.Default
        Exit Sub
' Resets the cursor and the count, closes any open reader, and re-applies the button states so
' actions stay consistent with whatever rows remain.
ErrH:
        Me.Cursor = Cursors.Default
        TQty.Text = "Customers Total : 0"
        MsgBox("Unable to load the customer list: " & Err.Description, MsgBoxStyle.Exclamation)
        If DatabaseType = DBType.SqlServer AndAlso GDR IsNot Nothing Then GDR.Close()
        If DatabaseType = DBType.Access AndAlso AccessDR IsNot Nothing Then AccessDR.Close()
        If DatabaseType = DBType.MySQL AndAlso MyDR IsNot Nothing Then MyDR.Close()
        S_Enabled()
    End Sub

    ''' <summary>
    ''' Gives light green and white alternating rows. It runs on every cell format, not once.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Xi is how much the grid widened. For example, if the form grows by 100 and the grid matched
    ''' GroupBox1, Xi is 100. Controls on the right then move right by 100 and the stretchable boxes
    ''' grow by 100. The grid height takes whatever the toolbar, group box and SubTotal leave, minus
    ''' a 62 pixel margin.
    ''' </summary>
    Private Sub FrmALE2_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        On Error Resume Next

        GroupBox1.Width = Me.Width - 40
        Xi = DG.Width
        DG.Width = GroupBox1.Width
        Xi = DG.Width - Xi

        Label18.Left += Xi
        KindE.Left += Xi
        Label3.Left += Xi
        NameKh.Left += Xi
        Label6.Left += Xi
        KindR.Left += Xi

        Label29.Left += Xi
        Addr4.Left += Xi

        SName.Width += Xi
        Addr6.Width += Xi

        Label7.Left += Xi
        Phones.Left += Xi

        SubTotal.Width += Xi

        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        TQty.Width = SubTotal.Width / 3
    End Sub

    ''' <summary>
    ''' Escape closes with Cancel, and F5 reloads the list with the current filters.
    ''' </summary>
    Private Sub FrmALE2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()

        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    Private Sub FrmALE2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Data_UpDate is called with no Where clause, so SSelect marks left from earlier use are
        ' cleared before the list is shown.
        Data_UpDate("ACC_A", "[SSelect] = ''", "")

        ' Is_SP stays False while the combos and text boxes are filled, so their change events do
        ' not start queries. Flex_Ref itself also returns early in that case.
        Is_SP = False
        Read_Text_Where(Addr4, "ACC_A", "Addr4", " Where Mos = 1")
        Read_Text_Where(NameKh, "ACC_A", "NameKh", " Where Mos = 1")
        Read_Ras(KindR)
        ' The default KindE filter comes from tCodeR.
        SCodeR = tCodeR
        KindE.Text = SCodeR

        TSFilter = ""

        ' Users_Check(10) is saved in Ek and forced to False while this form is open. FormClosing
        ' restores it.
        Ek = Users_Check(10)
        Users_Check(10) = False

        ' With Tag "CodeR", the list is limited to records whose CodeR equals tCode. Otherwise
        ' tCode and tName prefill the code and name boxes as search text.
        If Me.Tag = "CodeR" Then
            S2 = " And [CodeR] = '" & Sql_Text(tCode) & "'"
        Else
            S2 = ""
            SCode.Text = tCode
            SName.Text = tName
        End If

        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmALE2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Users_Check(10) = Ek
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' T_NumRec is set to 102 before the filter dialog opens. If that dialog sets PassGo, SFilter
    ''' is kept in TSFilter and appended after the Where clause on every later load.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 102
        FrmFilterE.ShowDialog(Me)
        If PassGo Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Returns Yes, while Enter or a double-click on the grid returns OK.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        If DG.RowCount > 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.Yes
            DG.Focus()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The record number comes from hidden column 0 and is kept in Ni so Write_DG can reload that
    ''' one row. New_Edit(1) follows P04.Enabled. Is_Save(1) is cleared first so only a save made in
    ''' FrmANE2 triggers the redraw.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next

        Dim F As New FrmANE2
        tCodeR = KindE.Text

        DG.Focus()
        New_Edit(1) = P04.Enabled
        Is_Save(1) = False

        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        Ni = T_NumRec
        F.ShowDialog(Me)

        If Is_Save(1) Then Write_DG()
    End Sub

    ''' <summary>
    ''' T_NumRec = 0 with New_Edit(1) = True opens FrmANE2 for a new record. After a save the whole
    ''' list is reloaded, since the new row's place depends on its Code.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next

        Dim F As New FrmANE2
        tCodeR = KindE.Text
        T_NumRec = 0
        Is_Save(1) = False
        New_Edit(1) = True
        F.ShowDialog(Me)

        If Is_Save(1) Then Flex_Ref()
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' The text boxes refresh on every keystroke. When Load sets SCode and SName, Is_SP is still
    ''' False, so no query runs.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SCode.TextChanged, SName.TextChanged, Phones.TextChanged, NameKhE.TextChanged, Addr6.TextChanged
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Enter in any filter moves focus to the grid, where a second Enter picks the current row.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, Phones.KeyDown, NameKhE.KeyDown, KindR.KeyDown, Addr6.KeyDown, Addr4.KeyDown, NameKh.KeyDown, KindE.KeyDown
        If e.KeyCode = Keys.Return Then DG.Focus()
    End Sub

    Private Sub KindE_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KindE.SelectedIndexChanged, NameKh.SelectedIndexChanged, Addr4.SelectedIndexChanged, KindR.SelectedIndexChanged
        If Is_SP Then Flex_Ref()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox4.CheckedChanged, CheckBox2.CheckedChanged
        Flex_Ref()
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Return And DG.RowCount > 0 Then
            ' Suppressing the key stops the grid from moving to the next row, so the row the user
            ' chose is the one current when the form closes.
            e.SuppressKeyPress = True

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub DG_MouseDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.MouseDoubleClick
        If DG.RowCount > 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Toggles the row's SSelect mark between "X" and empty in the table, then mirrors it in the
    ''' last grid column. That column is SSelect because it is last in the select list.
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
