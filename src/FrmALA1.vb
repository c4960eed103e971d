Imports System.Data.SqlClient

''' <summary>
''' Lists ACC_A rows whose Mos is 2, filtered live by four text boxes, two check boxes and an
''' optional extra filter, and closes with a DialogResult that tells the caller how it ended: Yes
''' from P03, OK from Enter or double-click on the grid, Cancel from P01 or Escape.
''' </summary>
Public Class FrmALA1
    ''' <summary>
    ''' Holds the value Users_Check(10) had at load; Load sets that flag False while the form is
    ''' open and FormClosing puts this value back.
    ''' </summary>
    Private Ek As Boolean
    ''' <summary>
    ''' Scratch value used only by FrmALA1_SizeChanged, where it ends up holding the change in grid
    ''' width.
    ''' </summary>
    Private Xi As Integer
    ''' <summary>
    ''' Number of the row sent to the edit dialog by P04; Write_DG reads that row back by this key.
    ''' </summary>
    Private Ni As Integer
    ''' <summary>
    ''' One table reused by every refresh: cleared, reloaded and rebound each time Flex_Ref runs.
    ''' </summary>
    Private DT As New DataTable
    ''' <summary>
    ''' Extra SQL text appended verbatim after S1. It is empty at load and replaced by SFilter
    ''' whenever the filter dialog returns with PassGo set.
    ''' </summary>
    Private TSFilter As String
    ''' <summary>
    ''' Rebuilt by each refresh, starting from SSP(0) and then adding the check box conditions.
    ''' </summary>
    Private S1 As String
    ''' <summary>
    ''' Gate for Flex_Ref. Load keeps it False while it fills NameKh and sets SCode and SName, whose
    ''' change events would otherwise each run a query, then sets it True and refreshes once.
    ''' </summary>
    Private Is_SP As Boolean = False
    ''' <summary>
    ''' Prepares text for a single-quoted SQL literal by doubling quotes, so O'Neil becomes O''Neil;
    ''' on MySQL backslashes are doubled first, so a\b becomes a\\b. Typed % and _ pass through
    ''' unchanged and keep their LIKE meaning.
    ''' </summary>
    Private Function SqlText(ByVal S As String) As String
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return Replace(S, "'", "''")
    End Function
    ''' <summary>
    ''' Reads the one ACC_A row whose Number is Ni and copies its fields into columns 1 to 9 of the
    ''' current grid row, so a saved edit shows without re-running the search. It relies on the
    ''' current row still being the one that was edited.
    ''' </summary>
    Private Sub Write_DG()
        ' If no row is found, Read returns False and each Item call fails; those errors are
        ' skipped, so the cells keep their old values and the reader is still closed.
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then '------------------------------------------------SQl
            GSQLCmd.CommandText = "SELECT * FROM [ACC_A] Where [Number] = " & Ni
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = GDR.Item("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = GDR.Item("Name")
            DG.Item(3, DG.CurrentRow.Index).Value = GDR.Item("Addr6")
            DG.Item(4, DG.CurrentRow.Index).Value = GDR.Item("NameKh")
            DG.Item(5, DG.CurrentRow.Index).Value = GDR.Item("Rased")
            DG.Item(6, DG.CurrentRow.Index).Value = GDR.Item("RMoney")
            DG.Item(7, DG.CurrentRow.Index).Value = GDR.Item("SRased")
            DG.Item(8, DG.CurrentRow.Index).Value = GDR.Item("Phone1")
            DG.Item(9, DG.CurrentRow.Index).Value = GDR.Item("SSelect")
            GDR.Close()
            ' Jumps past the other provider checks, which could not match anyway because
            ' DatabaseType holds one value.
            GoTo OKIREF
        End If
        If DatabaseType = DBType.Access Then '------------------------------------------------Access
            AccessCmd.CommandText = "SELECT * FROM [ACC_A] Where [Number] = " & Ni
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = AccessDR.Item("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = AccessDR.Item("Name")
            DG.Item(3, DG.CurrentRow.Index).Value = AccessDR.Item("Addr6")
            DG.Item(4, DG.CurrentRow.Index).Value = AccessDR.Item("NameKh")
            DG.Item(5, DG.CurrentRow.Index).Value = AccessDR.Item("Rased")
            DG.Item(6, DG.CurrentRow.Index).Value = AccessDR.Item("RMoney")
            DG.Item(7, DG.CurrentRow.Index).Value = AccessDR.Item("SRased")
            DG.Item(8, DG.CurrentRow.Index).Value = AccessDR.Item("Phone1")
            DG.Item(9, DG.CurrentRow.Index).Value = AccessDR.Item("SSelect")
            AccessDR.Close()
            GoTo OKIREF
        End If
        If DatabaseType = DBType.MySQL Then '------------------------------------------------MySQL
            MySQLCmd.CommandText = "SELECT * FROM ACC_A Where Number = " & Ni
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = MyDR.Item("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = MyDR.Item("Name")
            DG.Item(3, DG.CurrentRow.Index).Value = MyDR.Item("Addr6")
            DG.Item(4, DG.CurrentRow.Index).Value = MyDR.Item("NameKh")
            DG.Item(5, DG.CurrentRow.Index).Value = MyDR.Item("Rased")
            DG.Item(6, DG.CurrentRow.Index).Value = MyDR.Item("RMoney")
            DG.Item(7, DG.CurrentRow.Index).Value = MyDR.Item("SRased")
            DG.Item(8, DG.CurrentRow.Index).Value = MyDR.Item("Phone1")
            DG.Item(9, DG.CurrentRow.Index).Value = MyDR.Item("SSelect")
            MyDR.Close()
            GoTo OKIREF
        End If
OKIREF:
    End Sub
    ''' <summary>
    ''' P05 depends only on Users_CheckL(3). P03 needs at least one row, and P04 needs a row and
    ''' Users_CheckL(2).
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
    ''' Builds the search from the four text boxes, S1 and TSFilter, loads the result into DT and
    ''' binds it to DG. It also stores the same WHERE clause, selecting only Number, in GSearch(0),
    ''' then sets headers, widths and the row count.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        If Not Is_SP Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        S1 = SSP(0)
        ' The grid is detached from DT before DT.Clear and rebound only after the new rows are
        ' loaded.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        ' SQL Server compares SP with the string 'True', the other providers with a boolean
        ' literal. With both boxes checked on SQL Server, S1 becomes SSP(0) & " And SP = 'True'
        ' And Rased <> 0".
        If CheckBox1.Checked And Not DatabaseType = DBType.SqlServer Then S1 = S1 & " And SP = True"
        If CheckBox1.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And SP = 'True'"
        If CheckBox2.Checked Then S1 = S1 & " And Rased <> 0"
        If DatabaseType = DBType.SqlServer Then '------------------------------------------------SQl
            ' Code, Name and NameKhE match anywhere in the value (%text%), but NameKh matches only
            ' as a prefix (text%). An empty box gives a pattern that matches every non-null value.
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], [Code], [Name], [Addr6], [NameKh], [Rased], [RMoney], [SRased], [Phone1], [SSelect] FROM ACC_A Where [Code] Like '%" & SqlText(Me.SCode.Text) & "%' And [Name] Like '%" & SqlText(Me.SName.Text) & "%' And [NameKh] Like '" & SqlText(NameKh.Text) & "%' And [NameKhE] Like '%" & SqlText(NameKhE.Text) & "%' And [Mos] = 2" & S1 & TSFilter _
                                                & " Order By [Code]", GSQLConnection)
            GSearch(0) = "SELECT [Number] FROM ACC_A Where [Code] Like '%" & SqlText(Me.SCode.Text) & "%' And [Name] Like '%" & SqlText(Me.SName.Text) & "%' And [NameKh] Like '" & SqlText(NameKh.Text) & "%' And [NameKhE] Like '%" & SqlText(NameKhE.Text) & "%' And [Mos] = 2" & S1 & TSFilter _
                       & " Order By [Code]"
            GDR = GSQLCmd.ExecuteReader
            ' Errors resume to this check, so a failed query is shown once and cleared; the Load
            ' and bind lines below still run.
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical) : Err.Clear()
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
            GoTo JATABL
        End If
        If DatabaseType = DBType.Access Then '------------------------------------------------Access
            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], [Code], [Name], [Addr6], [NameKh], [Rased], [RMoney], [SRased], [Phone1], [SSelect] FROM ACC_A Where [Code] Like '%" & SqlText(Me.SCode.Text) & "%' And [Name] Like '%" & SqlText(Me.SName.Text) & "%' And [NameKh] Like '" & SqlText(NameKh.Text) & "%' And [NameKhE] Like '%" & SqlText(NameKhE.Text) & "%' And [Mos] = 2" & S1 & TSFilter _
                                                & " Order By [Code]", AccessConnection)
            GSearch(0) = "SELECT [Number] FROM ACC_A Where [Code] Like '%" & SqlText(Me.SCode.Text) & "%' And [Name] Like '%" & SqlText(Me.SName.Text) & "%' And [NameKh] Like '" & SqlText(NameKh.Text) & "%' And [NameKhE] Like '%" & SqlText(NameKhE.Text) & "%' And [Mos] = 2" & S1 & TSFilter _
                       & " Order By [Code]"
            AccessDR = AccessCmd.ExecuteReader
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical) : Err.Clear()
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
            GoTo JATABL
        End If
        If DatabaseType = DBType.MySQL Then '------------------------------------------------MySQL
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, Code, Name, Addr6, NameKh, Rased, RMoney, SRased, Phone1, SSelect FROM ACC_A Where Code Like '%" & SqlText(Me.SCode.Text) & "%' And Name Like '%" & SqlText(Me.SName.Text) & "%' And NameKh Like '" & SqlText(NameKh.Text) & "%' And NameKhE Like '%" & SqlText(NameKhE.Text) & "%' And Mos = 2" & S1 & TSFilter _
                                               & " Order By Code", MySQLConnection)
            GSearch(0) = "SELECT Number FROM ACC_A Where Code Like '%" & SqlText(Me.SCode.Text) & "%' And Name Like '%" & SqlText(Me.SName.Text) & "%' And NameKh Like '" & SqlText(NameKh.Text) & "%' And NameKhE Like '%" & SqlText(NameKhE.Text) & "%' And Mos = 2" & S1 & TSFilter _
                       & " Order By Code"
            MyDR = MySQLCmd.ExecuteReader
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical) : Err.Clear()
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
            GoTo JATABL
        End If
' Column indexes follow the SELECT order: 0 is Number, which is hidden, and 9 is SSelect, the mark
' column that DG_Click toggles.
JATABL:
        DG.Columns(1).HeaderText = "رمز المورد"
        DG.Columns(2).HeaderText = "إسم المورد"
        DG.Columns(3).HeaderText = "إسم المسؤول"
        DG.Columns(4).HeaderText = "طبيعة العمل"
        DG.Columns(5).HeaderText = "الرصيد"
        DG.Columns(6).HeaderText = "العملة"
        DG.Columns(7).HeaderText = "نوعه"
        DG.Columns(8).HeaderText = "هاتف 1"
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
        ' The Rased and SRased columns are visible only when Users_CheckL(6) is True.
        DG.Columns(5).Visible = Users_CheckL(6)
        DG.Columns(7).Visible = Users_CheckL(6)
        DG.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        If DG.RowCount > 0 Then
            TQty.Text = "عدد الموردون : " & DG.Rows.Count
        Else
            TQty.Text = "عدد الموردون : 0"
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Every formatting event reapplies the grid-wide styles, which gives yellow rows alternating
    ''' with white ones.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object,
                                  ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Yellow
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Widens GroupBox1 and DG to the form width minus 40, then moves or stretches the header
    ''' controls by the grid's width change. For example, if DG grows from 500 to 600, Xi is 100, so
    ''' Label1, SCode and Label2 move 100 to the right and SName and SubTotal grow by 100.
    ''' </summary>
    Private Sub FrmALA1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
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
    ''' Escape closes with Cancel and F5 re-runs the search.
    ''' </summary>
    Private Sub FrmALA1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
            Exit Sub
        End If
        If e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub
    Private Sub FrmALA1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Resets SSelect to empty. The third argument, which DG_Click uses for a Where on one
        ' Number, is empty here.
        Call Data_UpDate("ACC_A", "[SSelect] = ''", "")
        Is_SP = False
        Call Read_Text_Where(NameKh, "ACC_A", "NameKh", " Where Mos = 2")
        ' The flag is turned off while this form is open; FormClosing restores the saved value.
        Ek = Users_Check(10)
        Users_Check(10) = False
        ' tCode and tName prefill the search boxes. Their change events do nothing yet because
        ' Is_SP is still False.
        Me.SCode.Text = tCode
        TSFilter = ""
        Me.SName.Text = tName
        Is_SP = True
        Flex_Ref()
    End Sub
    Private Sub FrmALA1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Users_Check(10) = Ek
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' T_NumRec is set to 1 before the filter dialog opens. A confirmed filter replaces the
        ' previous TSFilter rather than adding to it.
        T_NumRec = 1
        FrmFilterA.ShowDialog(Me)
        If PassGo Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        ' Closes with Yes, which the caller can tell apart from the OK given by Enter or a
        ' double-click.
        If DG.RowCount <= 0 Then Exit Sub
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        DG.Focus()
        Me.Close()
    End Sub
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        ' Edits the current row. Is_Save(0) is reset first, so only a save made in this dialog
        ' triggers Write_DG. The key comes from hidden column 0 and is also kept in Ni for
        ' Write_DG.
        On Error Resume Next
        Dim F As New FrmANA1
        tCodeR = ""
        DG.Focus()
        New_Edit(0) = P04.Enabled
        Is_Save(0) = False
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        Ni = T_NumRec
        F.ShowDialog(Me)
        If Is_Save(0) Then
            Call Write_DG()
        End If
    End Sub
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        ' Opens the same dialog for a new record, with T_NumRec 0 and New_Edit(0) True. After a
        ' save the whole list is reloaded, because Write_DG can only overwrite the current row.
        On Error Resume Next
        Dim F As New FrmANA1
        tCodeR = ""
        Is_Save(0) = False
        New_Edit(0) = True
        T_NumRec = 0
        F.ShowDialog(Me)
        If Is_Save(0) Then
            Call Flex_Ref()
            Exit Sub
        End If
    End Sub
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' Each keystroke in any of the four search boxes re-runs the query.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SCode.TextChanged, SName.TextChanged, NameKh.TextChanged, NameKhE.TextChanged
        Call Flex_Ref()
    End Sub
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged
        Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' Enter moves focus to the grid, where a second Enter selects the row.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, NameKh.KeyDown, NameKhE.KeyDown
        If e.KeyCode = Keys.Enter Then DG.Focus()
    End Sub
    Private Sub NameKh_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NameKh.SelectedIndexChanged
        ' Gated on Is_SP so the list fill during Load does not query.
        If Is_SP Then Call Flex_Ref()
    End Sub
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' SuppressKeyPress stops the grid from moving to the next row, so the row the caller reads
        ' stays current.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
            Exit Sub
        End If
    End Sub
    Private Sub DG_MouseDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.MouseDoubleClick
        If DG.RowCount > 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Toggles the mark in the last column for the clicked row, both in ACC_A (by Number) and in
    ''' the cell. An empty cell becomes X and X becomes empty, so clicking the same row twice leaves
    ''' it unmarked.
    ''' </summary>
    Private Sub DG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        If DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "" Then
            Call Data_UpDate("ACC_A", "[SSelect] = 'X'", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "X"
        Else
            Call Data_UpDate("ACC_A", "[SSelect] = ''", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = ""
        End If
    End Sub
End Class
