Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Data.DataTable
Imports System.Data.SqlClient
Public Class FrmALA2

    ''' <summary>
    ''' Ek holds the value of Users_Check(10) captured at load, so FormClosing can put it back after
    ''' Load has forced that flag to False for as long as this form is open.
    ''' </summary>
    Private Ek As Boolean
    ''' <summary>
    ''' Xi is scratch space for the width change in SizeChanged; Ni is the Number of the row being
    ''' edited, which Write_DG uses to re-read that one record.
    ''' </summary>
    Private Xi As Integer, Ni As Integer
    ''' <summary>
    ''' DT is reused: Flex_Ref clears it, reloads it on every refresh and binds the grid to it.
    ''' </summary>
    Private DT As New DataTable()
    ''' <summary>
    ''' Is_SP stays False while Load fills the combos and search boxes, so neither Flex_Ref nor the
    ''' combo handlers run a query before the filters are ready.
    ''' </summary>
    Private Is_SP As Boolean = False
    ''' <summary>
    ''' TSFilter carries extra WHERE text from the filter dialog, S2 carries the CodeR restriction
    ''' set at load, S1 is rebuilt on each refresh, and SCodeR keeps tCodeR as it was read at load.
    ''' </summary>
    Private TSFilter, S1, S2, SCodeR As String

    ''' <summary>
    ''' Escapes a value for use inside a single-quoted SQL literal. Quotes are doubled for every
    ''' engine, and on MySQL backslashes are doubled first. Example: O'Neil\ becomes O''Neil\\ on
    ''' MySQL and O''Neil\ elsewhere.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        If DatabaseType = DBType.MySQL Then Value = Replace(Value, "\", "\\")
        Return Replace(Value, "'", "''")
    End Function

    ''' <summary>
    ''' Refreshes only the current grid row after an edit. It re-reads record Ni with the active
    ''' engine's reader and copies eleven fields into columns 1 to 11, in the same order Flex_Ref
    ''' selects them; column 0, the hidden Number, is left unchanged.
    ''' </summary>
    Private Sub Write_DG()

        On Error GoTo Write_Err
        If DatabaseType = DBType.SqlServer Then

            GSQLCmd.CommandText = "SELECT * FROM [ACC_A] Where [Number] = " & Ni
            GDR = GSQLCmd.ExecuteReader
            ' Read's result is not checked; if no row comes back, Item raises and control jumps to
            ' Write_Err, which closes the reader.
            GDR.Read()

            DG(1, DG.CurrentRow.Index).Value = GDR.Item("Code")
            DG(2, DG.CurrentRow.Index).Value = GDR.Item("Name")
            DG(3, DG.CurrentRow.Index).Value = GDR.Item("Addr6")
            DG(4, DG.CurrentRow.Index).Value = GDR.Item("Kind")
            DG(5, DG.CurrentRow.Index).Value = GDR.Item("NameKh")
            DG(6, DG.CurrentRow.Index).Value = GDR.Item("KindR")
            DG(7, DG.CurrentRow.Index).Value = GDR.Item("Rased")
            DG(8, DG.CurrentRow.Index).Value = GDR.Item("RMoney")
            DG(9, DG.CurrentRow.Index).Value = GDR.Item("SRased")
            DG(10, DG.CurrentRow.Index).Value = GDR.Item("Addr4")
            DG(11, DG.CurrentRow.Index).Value = GDR.Item("SSelect")

            GDR.Close()

        ElseIf DatabaseType = DBType.Access Then

            AccessCmd.CommandText = "SELECT * FROM [ACC_A] Where [Number] = " & Ni
            AccessDR = AccessCmd.ExecuteReader

            AccessDR.Read()

            DG(1, DG.CurrentRow.Index).Value = AccessDR.Item("Code")
            DG(2, DG.CurrentRow.Index).Value = AccessDR.Item("Name")
            DG(3, DG.CurrentRow.Index).Value = AccessDR.Item("Addr6")
            DG(4, DG.CurrentRow.Index).Value = AccessDR.Item("Kind")
            DG(5, DG.CurrentRow.Index).Value = AccessDR.Item("NameKh")
            DG(6, DG.CurrentRow.Index).Value = AccessDR.Item("KindR")
            DG(7, DG.CurrentRow.Index).Value = AccessDR.Item("Rased")
            DG(8, DG.CurrentRow.Index).Value = AccessDR.Item("RMoney")
            DG(9, DG.CurrentRow.Index).Value = AccessDR.Item("SRased")
            DG(10, DG.CurrentRow.Index).Value = AccessDR.Item("Addr4")
            DG(11, DG.CurrentRow.Index).Value = AccessDR.Item("SSelect")

            AccessDR.Close()

        ElseIf DatabaseType = DBType.MySQL Then

            MySQLCmd.CommandText = "SELECT * FROM ACC_A Where Number = " & Ni
            MyDR = MySQLCmd.ExecuteReader()

            MyDR.Read()

            DG(1, DG.CurrentRow.Index).Value = MyDR.Item("Code")
            DG(2, DG.CurrentRow.Index).Value = MyDR.Item("Name")
            DG(3, DG.CurrentRow.Index).Value = MyDR.Item("Addr6")
            DG(4, DG.CurrentRow.Index).Value = MyDR.Item("Kind")
            DG(5, DG.CurrentRow.Index).Value = MyDR.Item("NameKh")
            DG(6, DG.CurrentRow.Index).Value = MyDR.Item("KindR")
            DG(7, DG.CurrentRow.Index).Value = MyDR.Item("Rased")
            DG(8, DG.CurrentRow.Index).Value = MyDR.Item("RMoney")
            DG(9, DG.CurrentRow.Index).Value = MyDR.Item("SRased")
            DG(10, DG.CurrentRow.Index).Value = MyDR.Item("Addr4")
            DG(11, DG.CurrentRow.Index).Value = MyDR.Item("SSelect")

            MyDR.Close()

        End If
        Exit Sub

' Closes whichever reader belongs to the active engine so it does not stay open on the connection,
' then shows the error text.
Write_Err:
        If DatabaseType = DBType.SqlServer AndAlso GDR IsNot Nothing Then GDR.Close()
        If DatabaseType = DBType.Access AndAlso AccessDR IsNot Nothing Then AccessDR.Close()
        If DatabaseType = DBType.MySQL AndAlso MyDR IsNot Nothing Then MyDR.Close()
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)

    End Sub
    ''' <summary>
    ''' P05 follows Users_EmpChk(13) whether or not there are rows. P03 and P04 need at least one
    ''' row, and P04 is further gated by Users_EmpChk(12).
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
    ''' Rebuilds the list. It clears the grid and DT, then builds one WHERE clause from every search
    ''' box, the three check boxes, S2 and TSFilter. It runs the query on the active engine, rebinds
    ''' the grid, then reapplies captions, widths and the row count. A Number-only form of the same
    ''' query is kept in GSearch(2).
    ''' </summary>
    Private Sub Flex_Ref()
        On Error GoTo Flex_Err
        If Is_SP = False Then Exit Sub
        Me.Cursor = Cursors.WaitCursor

        S1 = SSP(14)

        ' The grid is detached from DT before DT.Clear, so the grid does not follow the table
        ' while it is emptied and reloaded.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()

        ' On SQL Server the SP and NoName columns are compared with the string 'True'; the other
        ' engines use the literal True.
        If CheckBox1.Checked = True And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [SP] = 'True'"
        If CheckBox1.Checked = True And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [SP] = True"
        If CheckBox2.Checked = True Then S1 = S1 & " And [Rased] <> 0"
        If CheckBox4.Checked = True And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [NoName] = 'True'"
        If CheckBox4.Checked = True And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [NoName] = True"

        ' Each text filter is wrapped in %...%, so an empty box matches any non-null value. The
        ' phone box matches if Phone1, Phone2, Phone3 or Fax contains the text. The check-box
        ' clauses collected in S1 and the load-time S2 are appended after the fixed Mos = 1 test.
        S1 = " Where [Code] Like '%" & SqlText(SCode.Text) & "%' And [Name] Like '%" & SqlText(SName.Text) & "%' And [Addr6] Like '%" & SqlText(Addr6.Text) & "%' And [KindR] Like '%" & SqlText(KindR.Text) & "%' And [NameKhE] Like '%" & SqlText(NameKhE.Text) & "%' And ([Phone1] Like '%" & SqlText(Phones.Text) & "%' Or [Phone2] Like '%" & SqlText(Phones.Text) & "%' Or [Phone3] Like '%" & SqlText(Phones.Text) & "%' Or [Fax] Like '%" & SqlText(Phones.Text) & "%') And [Kind] Like '%" & SqlText(Kind.Text) & "%' And [NameKh] Like '%" & SqlText(NameKh.Text) & "%' And [Addr4] Like '%" & SqlText(Addr4.Text) & "%' And [Mos] = 1" & S1 & S2

        If DatabaseType = DBType.SqlServer Then

            ' The selected column order defines grid columns 0 to 11, which the caption, width and
            ' Write_DG indexes all rely on.
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], [Code], [Name], [Addr6], [Kind], [NameKh], [KindR], [Rased], [Rmoney], [Srased], [Addr4], [SSelect] FROM [ACC_A]" & S1 & TSFilter & " Order By [Code]", GSQLConnection)
            GSearch(2) = "SELECT [Number] FROM ACC_A" & S1 & TSFilter & " Order By [Code]"

            GDR = GSQLCmd.ExecuteReader()

            DT.Load(GDR)
            DG.DataSource = DT

            GDR.Close()

            S_Enabled()

        ElseIf DatabaseType = DBType.Access Then

            AccessCmd = New OleDbCommand("SELECT [Number], [Code], [Name], [Addr6], [Kind], [NameKh], [KindR], [Rased], [Rmoney], [Srased], [Addr4], [SSelect] FROM [ACC_A]" & S1 & TSFilter & " Order By [Code]", AccessConnection)
            GSearch(2) = "SELECT [Number] FROM ACC_A" & S1 & TSFilter & " Order By [Code]"

            AccessDR = AccessCmd.ExecuteReader

            DT.Load(AccessDR)
            DG.DataSource = DT

            AccessDR.Close()

            S_Enabled()

        ElseIf DatabaseType = DBType.MySQL Then

            ' Only the MySQL branch passes the clause through Replace_MySql, and its statement is
            ' written without brackets.
            S1 = Replace_MySql(S1)
            MySQLCmd = New MySqlCommand("SELECT Number, Code, Name, Addr6, Kind, NameKh, KindR, Rased, Rmoney, Srased, Addr4, SSelect FROM ACC_A" & S1 & TSFilter & " Order By Code", MySQLConnection)
            GSearch(2) = "SELECT Number FROM ACC_A" & S1 & TSFilter & " Order By Code"

            MyDR = MySQLCmd.ExecuteReader

            DT.Load(MyDR)
            DG.DataSource = DT

            MyDR.Close()

            S_Enabled()

        End If

        ' Captions and widths are set by position and assume the twelve selected columns. Column 0
        ' holds Number; it is hidden but is still read by P04_Click and DG_Click.
        DG.Columns(1).HeaderText = "رمز الزبون"
        DG.Columns(2).HeaderText = "إسم الزبون"
        DG.Columns(3).HeaderText = "إسم المسؤول"
        DG.Columns(4).HeaderText = "نوع الزبون"
        DG.Columns(5).HeaderText = "طبيعة العمل"
        DG.Columns(6).HeaderText = "إسم البائع"
        DG.Columns(7).HeaderText = "الرصيد"
        DG.Columns(8).HeaderText = "العملة"
        DG.Columns(9).HeaderText = "نوعه"
        DG.Columns(10).HeaderText = "المنطقة"
        DG.Columns(11).HeaderText = "#"

        DG.Columns(0).Visible = False
        DG.Columns(1).Width = 65
        DG.Columns(3).Width = 130
        DG.Columns(4).Width = 65
        DG.Columns(5).Width = 75
        DG.Columns(6).Width = 90
        DG.Columns(7).Width = 90
        DG.Columns(8).Width = 45
        DG.Columns(9).Width = 40
        DG.Columns(10).Width = 90
        DG.Columns(11).Width = 20

        ' Columns 7 and 9, Rased and SRased, are shown only when Users_EmpChk(16) is true.
        DG.Columns(7).Visible = Users_EmpChk(16)
        DG.Columns(9).Visible = Users_EmpChk(16)
        DG.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill


        If DG.RowCount > 0 Then
            TQty.Text = "عدد الزبائن : " & DG.Rows.Count
        Else
            TQty.Text = "عدد الزبائن : 0"
        End If

        Me.Cursor = Cursors.Default
        Exit Sub

' On any failure the cursor is restored, the count shows zero, and the buttons are re-evaluated
' against whatever rows the grid still holds.
Flex_Err:
        Me.Cursor = Cursors.Default
        TQty.Text = "عدد الزبائن : 0"
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        S_Enabled()

    End Sub

    ''' <summary>
    ''' Sets the grid-wide row colours on every formatted cell, which gives alternating light green
    ''' and white rows.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Widens the group box to the form, then measures how much the grid grew and shifts or
    ''' stretches the search controls by that amount. Example: if the grid grows from 600 to 700, Xi
    ''' is 100, so SCode moves 100 to the right and SName widens by 100. The grid height takes what
    ''' is left after the toolbar, group box, SubTotal and a 62-pixel margin.
    ''' </summary>
    Private Sub FrmALA2_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        GroupBox1.Width = Me.Width - 40
        Xi = DG.Width
        DG.Width = GroupBox1.Width
        Xi = DG.Width - Xi

        Label1.Left = Label1.Left + Xi
        SCode.Left = SCode.Left + Xi
        Label2.Left = Label2.Left + Xi
        SName.Width = SName.Width + Xi
        Label8.Left = Label8.Left + Xi
        Addr6.Width = Addr6.Width + Xi
        Label7.Left = Label7.Left + Xi
        NameKhE.Left = NameKhE.Left + Xi

        SubTotal.Width = SubTotal.Width + Xi
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        TQty.Width = SubTotal.Width / 3
    End Sub

    ''' <summary>
    ''' Escape closes the form with Cancel; F5 reruns the query with the current filters.
    ''' </summary>
    Private Sub FrmALA2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' The order matters here. SSelect is cleared, the combos are filled while Is_SP is False so
    ''' their change events do not query, then the filters are set. Only after that is Is_SP turned
    ''' on, followed by the single initial Flex_Ref.
    ''' </summary>
    Private Sub FrmALA2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Data_UpDate is given no Where text here, unlike the per-row calls in DG_Click.
        Data_UpDate("ACC_A", "[SSelect] = ''", "")
        Is_SP = False

        Read_Text_Where(Addr4, "ACC_A", "Addr4", " Where Mos = 1")
        Read_Text_Where(NameKh, "ACC_A", "NameKh", " Where Mos = 1")
        Read_Ras(KindR)

        SCodeR = tCodeR
        Kind.Text = SCodeR

        TSFilter = ""
        Ek = Users_Check(10)

        ' Users_Check(10) is held False while this form is open; FormClosing restores the saved
        ' Ek.
        Users_Check(10) = False
        ' With Tag "CodeR", the list is limited to rows whose CodeR equals tCode. Otherwise tCode
        ' and tName prefill the code and name boxes; their TextChanged events reach Flex_Ref,
        ' which returns at once because Is_SP is still False.
        If Me.Tag = "CodeR" Then
            S2 = " And [CodeR] = '" & SqlText(tCode) & "'"
        Else
            S2 = ""
            SCode.Text = tCode
            SName.Text = tName
        End If
        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmALA2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Users_Check(10) = Ek
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets T_NumRec to 2 before showing FrmFilterA. If PassGo comes back True, SFilter replaces
    ''' TSFilter and is appended to the WHERE clause on the next refresh.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 2
        FrmFilterA.ShowDialog(Me)

        If PassGo = True Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Closes with DialogResult Yes, which differs from the OK returned by Enter or a double-click
    ''' in the grid.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        If DG.RowCount > 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.Yes
            DG.Focus()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Opens FrmANA2 on the current row. T_NumRec and Ni take the hidden Number from column 0, and
    ''' New_Edit(1) follows whether P04 is enabled. Is_Save(1) is reset first, so only a save inside
    ''' the dialog makes Write_DG refresh that single row.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        Dim F As New FrmANA2
        tCodeR = Kind.Text
        DG.Focus()

        New_Edit(1) = P04.Enabled
        Is_Save(1) = False
        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
        Ni = T_NumRec
        F.ShowDialog(Me)

        If Is_Save(1) = True Then Write_DG()
    End Sub

    ''' <summary>
    ''' Opens the same dialog with T_NumRec 0 and New_Edit(1) True. After a save the whole list is
    ''' reloaded rather than a single row.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim F As New FrmANA2
        tCodeR = Kind.Text
        T_NumRec = 0
        Is_Save(1) = False
        New_Edit(1) = True
        F.ShowDialog(Me)

        If Is_Save(1) = True Then Flex_Ref()
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Every keystroke in these five boxes reruns the full query; Kind, NameKh, Addr4 and KindR
    ''' refresh through SelectedIndexChanged instead.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SCode.TextChanged, SName.TextChanged, Addr6.TextChanged, NameKhE.TextChanged, Phones.TextChanged
        Flex_Ref()
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, Addr6.KeyDown, NameKh.KeyDown, Kind.KeyDown, Addr4.KeyDown, KindR.KeyDown, NameKhE.KeyDown, Phones.KeyDown
        ' Enter moves focus to the grid, where a second Enter picks the row through DG_KeyDown.
        If e.KeyCode = Keys.Enter Then DG.Focus()
    End Sub

    Private Sub Kind_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Kind.SelectedIndexChanged, NameKh.SelectedIndexChanged, Addr4.SelectedIndexChanged, KindR.SelectedIndexChanged
        If Is_SP = True Then Flex_Ref()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox4.CheckedChanged
        Flex_Ref()
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' SuppressKeyPress keeps the grid from moving to the next row before the form closes
            ' with OK, so the current row stays on the one the user chose.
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
    ''' Toggles the mark in the last column, SSelect, between "X" and empty. The change is written
    ''' to ACC_A for that row's Number and then to the cell, so the grid matches without a reload.
    ''' Load clears all marks each time the form opens.
    ''' </summary>
    Private Sub DG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.Click
        On Error Resume Next

        If DG.RowCount = 0 Then Exit Sub

        If DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "" Then
            Data_UpDate("ACC_A", "[SSelect] = 'X'", " Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value))
            DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "X"

        Else
            Data_UpDate("ACC_A", "[SSelect] = ''", " Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value))
            DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = ""
        End If

    End Sub

End Class
