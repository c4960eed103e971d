' Shows a searchable list of Emp_A records and lets the user pick, edit or add one. Flex_Ref reads
' the filter text and combo boxes, runs a LIKE query on whichever backend DatabaseType selects
' (SQL Server, Access or MySQL), and binds the result into the reused DT table. Closing with Yes
' or OK tells the caller a row was chosen; Cancel means none was. P04 edits the current row in
' FrmANA7 and then redraws only that row through Write_DG, while P05 adds a record and reloads the
' whole list. Is_SP blocks refreshes while Load fills the controls, and Ek holds Users_Check(10)
' until the form closes.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmALA7

    ''' <summary>
    ''' Keeps the value Users_Check(10) had when the form opened, so FormClosing can put it back
    ''' after Load has set it to False.
    ''' </summary>
    Private Ek As Boolean
    ''' <summary>
    ''' Xi is the change in grid width during a resize. Ni is the Number of the row last sent to
    ''' FrmANA7, which Write_DG reads back.
    ''' </summary>
    Private Xi, Ni As Integer
    ''' <summary>
    ''' Reused on every refresh: it is cleared and refilled, never replaced.
    ''' </summary>
    Private DT As New DataTable
    ''' <summary>
    ''' Stays False until Load has filled the combo boxes and the prefilled text, so their change
    ''' events do not start queries early.
    ''' </summary>
    Private Is_SP As Boolean = False

    ''' <summary>
    ''' Reloads one record by Number = Ni and copies columns 1 to 8 into the grid's current row.
    ''' Column 0, the Number, does not change. This relies on the current row still being the one
    ''' P04 opened.
    ''' </summary>
    Private Sub Write_DG()

        '____________Update DataGrid____________
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM [Emp_A] Where [Number] = " & Ni

            GDR = GSQLCmd.ExecuteReader()
            GDR.Read()
            DG(1, DG.CurrentRow.Index).Value = GDR("Ccode")
            DG(2, DG.CurrentRow.Index).Value = GDR("Customer")
            DG(3, DG.CurrentRow.Index).Value = GDR("Shift")
            DG(4, DG.CurrentRow.Index).Value = GDR("Date")
            DG(5, DG.CurrentRow.Index).Value = GDR("LastDate")
            DG(6, DG.CurrentRow.Index).Value = GDR("Times")
            DG(7, DG.CurrentRow.Index).Value = GDR("UserName")
            DG(8, DG.CurrentRow.Index).Value = GDR("Note")

            GDR.Close()

        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM [Emp_A] Where [Number] = " & Ni

            AccessDR = AccessCmd.ExecuteReader()
            AccessDR.Read()
            DG(1, DG.CurrentRow.Index).Value = AccessDR("Ccode")
            DG(2, DG.CurrentRow.Index).Value = AccessDR("Customer")
            DG(3, DG.CurrentRow.Index).Value = AccessDR("Shift")
            DG(4, DG.CurrentRow.Index).Value = AccessDR("Date")
            DG(5, DG.CurrentRow.Index).Value = AccessDR("LastDate")
            DG(6, DG.CurrentRow.Index).Value = AccessDR("Times")
            DG(7, DG.CurrentRow.Index).Value = AccessDR("UserName")
            DG(8, DG.CurrentRow.Index).Value = AccessDR("Note")

            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM Emp_A Where Number = " & Ni

            MyDR = MySQLCmd.ExecuteReader()
            MyDR.Read()
            DG(1, DG.CurrentRow.Index).Value = MyDR("Ccode")
            DG(2, DG.CurrentRow.Index).Value = MyDR("Customer")
            DG(3, DG.CurrentRow.Index).Value = MyDR("Shift")
            DG(4, DG.CurrentRow.Index).Value = MyDR("Date")
            DG(5, DG.CurrentRow.Index).Value = MyDR("LastDate")
            DG(6, DG.CurrentRow.Index).Value = MyDR("Times")
            DG(7, DG.CurrentRow.Index).Value = MyDR("UserName")
            DG(8, DG.CurrentRow.Index).Value = MyDR("Note")

            MyDR.Close()
        End If

    End Sub

    ''' <summary>
    ''' Add (P05) depends only on permission 23. Choose (P03) needs at least one row. Edit (P04)
    ''' needs a row and also permission 22.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        P05.Enabled = Users_CheckL(23)

        If DG.RowCount > 0 Then
            P03.Enabled = True
            P04.Enabled = Users_CheckL(22)
        Else
            P03.Enabled = False
            P04.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the five filters and then sets button states, column layout and the
    ''' row count. The early exit on Is_SP avoids queries during Load.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error GoTo Flex_Err
        If Is_SP = False Then Exit Sub
        Me.Cursor = Cursors.WaitCursor

        ' The grid is unbound before DT.Clear so it does not react to a table being emptied under
        ' it.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing

        DT.Clear()

        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT [Number], [Ccode], [Customer], [Shift], [Date], [LastDate], [Times], [UserName], [Note] FROM Emp_A Where [CCode] Like @CCode And [Customer] Like @Customer And [UserName] Like @UserName And [Note] Like @Note And [Shift] Like @Shift Order By [CCode]", GSQLConnection)
            ' Each filter is wrapped in % wildcards, so an empty box becomes '%%' and matches any
            ' non-null value. Rows with NULL in a filtered column are still left out.
            GSQLCmd.Parameters.AddWithValue("@CCode", "%" & CCode.Text & "%")
            GSQLCmd.Parameters.AddWithValue("@Customer", "%" & Customer.Text & "%")
            GSQLCmd.Parameters.AddWithValue("@UserName", "%" & UserName.Text & "%")
            GSQLCmd.Parameters.AddWithValue("@Note", "%" & Note.Text & "%")
            GSQLCmd.Parameters.AddWithValue("@Shift", "%" & Shift.Text & "%")
            GDR = GSQLCmd.ExecuteReader()
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            ' Clearing the parameters lets the shared command object be reused without stale
            ' parameters.
            GSQLCmd.Parameters.Clear()

            S_Enabled()

        ElseIf DatabaseType = DBType.Access Then
            ' OleDb binds ? placeholders by position and ignores the names, so these AddWithValue
            ' calls must keep the same order as the WHERE clause.
            AccessCmd = New OleDbCommand("SELECT [Number], [Ccode], [Customer], [Shift], [Date], [LastDate], [Times], [UserName], [Note] FROM Emp_A Where [CCode] Like ? And [Customer] Like ? And [UserName] Like ? And [Note] Like ? And [Shift] Like ? Order By [CCode]", AccessConnection)
            AccessCmd.Parameters.AddWithValue("@CCode", "%" & CCode.Text & "%")
            AccessCmd.Parameters.AddWithValue("@Customer", "%" & Customer.Text & "%")
            AccessCmd.Parameters.AddWithValue("@UserName", "%" & UserName.Text & "%")
            AccessCmd.Parameters.AddWithValue("@Note", "%" & Note.Text & "%")
            AccessCmd.Parameters.AddWithValue("@Shift", "%" & Shift.Text & "%")
            AccessDR = AccessCmd.ExecuteReader()
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            AccessCmd.Parameters.Clear()

            S_Enabled()

        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("SELECT Number, Ccode, Customer, Shift, Date, LastDate, Times, UserName, Note FROM Emp_A Where CCode Like @CCode And Customer Like @Customer And UserName Like @UserName And Note Like @Note And Shift Like @Shift Order By CCode", MySQLConnection)
            MySQLCmd.Parameters.AddWithValue("@CCode", "%" & CCode.Text & "%")
            MySQLCmd.Parameters.AddWithValue("@Customer", "%" & Customer.Text & "%")
            MySQLCmd.Parameters.AddWithValue("@UserName", "%" & UserName.Text & "%")
            MySQLCmd.Parameters.AddWithValue("@Note", "%" & Note.Text & "%")
            MySQLCmd.Parameters.AddWithValue("@Shift", "%" & Shift.Text & "%")
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            MySQLCmd.Parameters.Clear()

            S_Enabled()

        End If
' Reached after a normal load and, through Resume, after an error, so headers, widths, the count
' and the cursor are always reset.
Flex_End:
        On Error Resume Next

        DG.Columns(1).HeaderText = "رمز المسار"
        DG.Columns(2).HeaderText = "إسم المسار"
        DG.Columns(3).HeaderText = "نوع المسار"
        DG.Columns(4).HeaderText = "من التاريخ"
        DG.Columns(5).HeaderText = "إلى التاريخ"
        DG.Columns(6).HeaderText = "مدة المسار"
        DG.Columns(7).HeaderText = "المدينة"
        DG.Columns(8).HeaderText = "المنطقة"

        ' Column 0 holds the record Number. P04 still reads it as the key even though it is
        ' hidden.
        DG.Columns(0).Visible = False

        DG.Columns(1).Width = 65
        DG.Columns(3).Width = 80
        DG.Columns(4).Width = 90
        DG.Columns(5).Width = 90
        DG.Columns(6).Width = 60
        DG.Columns(7).Width = 200
        DG.Columns(8).Width = 200

        ' The name column takes whatever width the fixed-width columns leave.
        DG.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        If DG.RowCount > 0 Then
            TQty.Text = "عدد المسارات : " & DG.Rows.Count
        Else
            TQty.Text = "عدد المسارات : 0"
        End If
        Me.Cursor = Cursors.Default
        Exit Sub
Flex_Err:
        ' Closes whichever reader is open for the current backend, so the next refresh can run a
        ' new command on the same connection.
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
        If DatabaseType = DBType.SqlServer AndAlso GDR IsNot Nothing Then GDR.Close()
        If DatabaseType = DBType.Access AndAlso AccessDR IsNot Nothing Then AccessDR.Close()
        If DatabaseType = DBType.MySQL AndAlso MyDR IsNot Nothing Then MyDR.Close()
        Call S_Enabled()
        Resume Flex_End
    End Sub

    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Together these give alternating pink and white rows.
        DG.DefaultCellStyle.BackColor = Color.LightPink
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Spreads the form's width change across the controls. For example, if the form grows by 100
    ''' and the grid goes from 600 to 700, then Xi = 100. Label1 and CCode move 100 to the right,
    ''' and Customer and SubTotal grow by 100.
    ''' </summary>
    Private Sub FrmALA7_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        GroupBox1.Width = Me.Width - 40

        Xi = DG.Width
        DG.Width = GroupBox1.Width : Xi = DG.Width - Xi

        Label1.Left = Label1.Left + Xi : CCode.Left = CCode.Left + Xi
        Label2.Left = Label2.Left + Xi : Customer.Width = Customer.Width + Xi

        SubTotal.Width = SubTotal.Width + Xi
        ' The grid gets the height left over after the toolbar, filter box and footer, less a
        ' fixed 62.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        TQty.Width = (SubTotal.Width / 3)
    End Sub

    Private Sub FrmALA7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Esc closes the form with no choice, and F5 reruns the current filters.
        If e.KeyCode = Keys.Escape Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    Private Sub FrmALA7_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False

        ' Fills the three combo boxes with values from Emp_A. This happens while Is_SP is False,
        ' so their selection events do not query.
        Read_Text(Me.Note, "Emp_A", "Note")
        Read_Text(Me.UserName, "Emp_A", "UserName")
        Read_Text(Me.Shift, "Emp_A", "Shift")

        Ek = Users_Check(10) : Users_Check(10) = False
        ' tCode and tName prefill the filters. The TextChanged events this raises return at once
        ' because Is_SP is still False, so the single Flex_Ref below does the first load.
        Me.CCode.Text = tCode
        Me.Customer.Text = tName
        Is_SP = True
        Flex_Ref()

    End Sub

    Private Sub FrmALA7_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Users_Check(10) = Ek
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        If DG.RowCount > 0 Then
            ' Yes comes from the button, while OK comes from Enter or a double-click in the grid,
            ' so the caller can tell which gesture chose the row.
            DialogResult = Windows.Forms.DialogResult.Yes
            DG.Focus()
            Me.Close()
        End If
    End Sub


    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        Dim F As New FrmANA7

        DG.Focus()
        ' FrmANA7 reads New_Edit(24) to decide whether editing is allowed, and sets Is_Save(24) to
        ' True when it saves.
        New_Edit(24) = P04.Enabled
        Is_Save(24) = False
        ' Val turns the hidden Number cell into the record key. Ni keeps a copy so Write_DG can
        ' reload the same record.
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        Ni = T_NumRec

        F.ShowDialog(Me)
        If Is_Save(24) = True Then Write_DG()


    End Sub

    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim F As New FrmANA7

        New_Edit(24) = True
        ' A zero record number, together with New_Edit True, sends FrmANA7 into add mode.
        T_NumRec = 0
        Is_Save(24) = False

        F.ShowDialog(Me)

        ' A full reload is used here because the new row's place in the CCode order is not known.
        If Is_Save(24) = True Then Flex_Ref()

    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Every keystroke in the code or name box runs a fresh query.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CCode.TextChanged, Customer.TextChanged
        Flex_Ref()
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown, Customer.KeyDown, UserName.KeyDown, Note.KeyDown, Shift.KeyDown
        ' Enter in a filter box moves focus to the grid, so a second Enter picks the current row.
        If e.KeyCode = Keys.Enter Then DG.Focus()
    End Sub

    Private Sub Note_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Note.SelectedIndexChanged, UserName.SelectedIndexChanged, Shift.SelectedIndexChanged
        If Is_SP = True Then Flex_Ref()
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Stops the grid from also handling Enter and moving down a row before the form
            ' closes.
            e.SuppressKeyPress = True
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub DG_MouseDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.MouseDoubleClick
        If DG.RowCount > 0 Then
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

End Class
