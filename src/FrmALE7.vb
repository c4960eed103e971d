' Lists the records of table Emp_A that match five filter boxes, selects one and hands it back to
' the caller, using whichever of SQL Server, Access or MySQL DatabaseType names. Flex_Ref rebuilds
' the whole grid and runs on load, F5, P06, typing in CCode or Customer, and a list choice in
' UserName, Shift or Note. P04 opens FrmANE7 on the current record and Write_DG then re-reads only
' that row, while P05 opens FrmANE7 for a new record and reloads everything. Closing sets
' DialogResult: Yes from P03, OK from Enter or a double-click in the grid, Cancel from P01 or
' Escape. Users_Check(10) is saved at load, held False while the form is open, and restored on
' closing.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Public Class FrmALE7
    ''' <summary>
    ''' Keeps the Users_Check(10) value found at load so FormClosing can put it back.
    ''' </summary>
    Dim Ek As Boolean
    Dim Xi As Integer
    ''' <summary>
    ''' Number of the record being edited, set by P04_Click before the dialog opens and read by
    ''' Write_DG.
    ''' </summary>
    Dim Ni As Integer
    ''' <summary>
    ''' One table is reused across refreshes: it is cleared and reloaded, never replaced.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' While False, Flex_Ref does nothing. Load fills the lists and sets CCode and Customer with it
    ''' False, so their change events run no query, then sets it True and refreshes once.
    ''' </summary>
    Dim Is_SP As Boolean = False

    ''' <summary>
    ''' Re-reads the record whose Number is Ni and copies its fields into cells 1 to 8 of the
    ''' current row, in the order of Flex_Ref's SELECT list. It relies on the current row still
    ''' being the edited one. If no record matches, Read finds nothing, each failing cell assignment
    ''' is skipped, and the row keeps its old values.
    ''' </summary>
    Private Sub Write_DG()
        On Error Resume Next
        ' The three branches differ only in command, reader and identifier quoting.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM [Emp_A] Where [Number] = " & Ni
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = GDR.Item("Ccode")
            DG.Item(2, DG.CurrentRow.Index).Value = GDR.Item("Customer")
            DG.Item(3, DG.CurrentRow.Index).Value = GDR.Item("Shift")
            DG.Item(4, DG.CurrentRow.Index).Value = GDR.Item("Date")
            DG.Item(5, DG.CurrentRow.Index).Value = GDR.Item("LastDate")
            DG.Item(6, DG.CurrentRow.Index).Value = GDR.Item("Times")
            DG.Item(7, DG.CurrentRow.Index).Value = GDR.Item("UserName")
            DG.Item(8, DG.CurrentRow.Index).Value = GDR.Item("Note")
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM [Emp_A] Where [Number] = " & Ni
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = AccessDR.Item("Ccode")
            DG.Item(2, DG.CurrentRow.Index).Value = AccessDR.Item("Customer")
            DG.Item(3, DG.CurrentRow.Index).Value = AccessDR.Item("Shift")
            DG.Item(4, DG.CurrentRow.Index).Value = AccessDR.Item("Date")
            DG.Item(5, DG.CurrentRow.Index).Value = AccessDR.Item("LastDate")
            DG.Item(6, DG.CurrentRow.Index).Value = AccessDR.Item("Times")
            DG.Item(7, DG.CurrentRow.Index).Value = AccessDR.Item("UserName")
            DG.Item(8, DG.CurrentRow.Index).Value = AccessDR.Item("Note")
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM Emp_A Where Number = " & Ni
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = MyDR.Item("Ccode")
            DG.Item(2, DG.CurrentRow.Index).Value = MyDR.Item("Customer")
            DG.Item(3, DG.CurrentRow.Index).Value = MyDR.Item("Shift")
            DG.Item(4, DG.CurrentRow.Index).Value = MyDR.Item("Date")
            DG.Item(5, DG.CurrentRow.Index).Value = MyDR.Item("LastDate")
            DG.Item(6, DG.CurrentRow.Index).Value = MyDR.Item("Times")
            DG.Item(7, DG.CurrentRow.Index).Value = MyDR.Item("UserName")
            DG.Item(8, DG.CurrentRow.Index).Value = MyDR.Item("Note")
            MyDR.Close()
        End If
    End Sub
    ''' <summary>
    ''' P05 (new) depends only on Users_CheckL(23). P03 (select) and P04 (edit) need at least one
    ''' row, and P04 also needs Users_CheckL(22).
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
    ''' The grid is unbound before DT is emptied, then rebound once DT is reloaded from the reader.
    ''' Each filter is wrapped in %, so an empty box matches any non-null value and "12" matches
    ''' "A120". Rows with a null in a filtered column are left out even when that box is empty.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error GoTo Flex_Err
        If Is_SP = False Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT [Number], [Ccode], [Customer], [Shift], [Date], [LastDate], [Times], [UserName], [Note] FROM Emp_A Where [CCode] Like @CCode And [Customer] Like @Customer And [UserName] Like @UserName And [Note] Like @Note And [Shift] Like @Shift Order By [CCode]", GSQLConnection)
            GSQLCmd.Parameters.AddWithValue("@CCode", "%" & CCode.Text & "%")
            GSQLCmd.Parameters.AddWithValue("@Customer", "%" & Customer.Text & "%")
            GSQLCmd.Parameters.AddWithValue("@UserName", "%" & UserName.Text & "%")
            GSQLCmd.Parameters.AddWithValue("@Note", "%" & Note.Text & "%")
            GSQLCmd.Parameters.AddWithValue("@Shift", "%" & Shift.Text & "%")
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            ' Write_DG reuses this same command object with new text, so the parameters are
            ' removed here.
            GSQLCmd.Parameters.Clear()
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT [Number], [Ccode], [Customer], [Shift], [Date], [LastDate], [Times], [UserName], [Note] FROM Emp_A Where [CCode] Like ? And [Customer] Like ? And [UserName] Like ? And [Note] Like ? And [Shift] Like ? Order By [CCode]", AccessConnection)
            ' OleDb binds ? parameters by position, so these calls must follow the order of the
            ' WHERE clause.
            AccessCmd.Parameters.AddWithValue("?", "%" & CCode.Text & "%")
            AccessCmd.Parameters.AddWithValue("?", "%" & Customer.Text & "%")
            AccessCmd.Parameters.AddWithValue("?", "%" & UserName.Text & "%")
            AccessCmd.Parameters.AddWithValue("?", "%" & Note.Text & "%")
            AccessCmd.Parameters.AddWithValue("?", "%" & Shift.Text & "%")
            AccessDR = AccessCmd.ExecuteReader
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
' Reached both on success and by Resume from the error handler. Errors are ignored from here,
' because after a failed load the indexed columns may not exist.
Flex_End:
        On Error Resume Next

        ' Captions and widths are set by column index, so they depend on the SELECT column order.
        DG.Columns(1).HeaderText = "Path Code"
        DG.Columns(2).HeaderText = "Path Name"
        DG.Columns(3).HeaderText = "Path Type"
        DG.Columns(4).HeaderText = "From Date"
        DG.Columns(5).HeaderText = "To Date"
        DG.Columns(6).HeaderText = "Path Days"
        DG.Columns(7).HeaderText = "City"
        DG.Columns(8).HeaderText = "Area Code"

        ' Number stays in the grid but hidden, because P04_Click reads it from cell 0.
        DG.Columns(0).Visible = False
        DG.Columns(1).Width = 65
        DG.Columns(3).Width = 80
        DG.Columns(4).Width = 90
        DG.Columns(5).Width = 90
        DG.Columns(6).Width = 60
        DG.Columns(7).Width = 200
        DG.Columns(8).Width = 200

        DG.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill


        If DG.RowCount > 0 Then TQty.Text = ("Paths Total : " & DG.Rows.Count) Else TQty.Text = "Paths Total : 0"

        Me.Cursor = Cursors.Default
        Exit Sub
' Closes the reader left open for the active database so a later command on the shared connection
' can run, then resumes at Flex_End to format the grid and restore the cursor.
Flex_Err:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
        If DatabaseType = DBType.SqlServer AndAlso GDR IsNot Nothing Then GDR.Close()
        If DatabaseType = DBType.Access AndAlso AccessDR IsNot Nothing Then AccessDR.Close()
        If DatabaseType = DBType.MySQL AndAlso MyDR IsNot Nothing Then MyDR.Close()
        Call S_Enabled()
        Resume Flex_End
    End Sub
    ''' <summary>
    ''' Gives pink rows alternating with white, reapplied on every formatted cell.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightPink
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Xi becomes the change in grid width. When the grid grows from 600 to 700, Xi is 100: the
    ''' right-hand labels and boxes move 100 right, and Customer and SubTotal widen by 100.
    ''' </summary>
    Private Sub FrmALE7_SizeChanged(sender As Object, e As System.EventArgs) Handles MyBase.SizeChanged
        On Error Resume Next
        GroupBox1.Width = Me.Width - 40


        Xi = DG.Width
        DG.Width = GroupBox1.Width
        Xi = DG.Width - Xi
        Label5.Left = Label5.Left + Xi
        UserName.Left = UserName.Left + Xi
        Label6.Left = Label6.Left + Xi
        Note.Left = Note.Left + Xi
        Customer.Width = Customer.Width + Xi
        Label12.Left = Label12.Left + Xi
        Shift.Left = Shift.Left + Xi
        SubTotal.Width = SubTotal.Width + Xi

        ' The grid takes the form height left after the toolbar, filter group and total bar, less
        ' a fixed 62.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        TQty.Width = SubTotal.Width / 3
    End Sub
    Private Sub FrmALE7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub
    Private Sub FrmALE7_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        Call Read_Text(Note, "Emp_A", "Note")
        Call Read_Text(UserName, "Emp_A", "UserName")
        Call Read_Text(Shift, "Emp_A", "Shift")
        ' Users_Check(10) is turned off only while this form is open.
        Ek = Users_Check(10)
        Users_Check(10) = False

        ' tCode and tName are copied in as the starting filters.
        CCode.Text = tCode
        Customer.Text = tName
        Is_SP = True
        Call Flex_Ref()
    End Sub

    Private Sub FrmALE7_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Users_Check(10) = Ek
    End Sub

    Private Sub P01_Click(sender As System.Object, e As System.EventArgs) Handles P01.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Gives Yes, while selecting from the grid gives OK, so the caller can tell the two apart.
    ''' </summary>
    Private Sub P03_Click(sender As System.Object, e As System.EventArgs) Handles P03.Click
        If DG.RowCount > 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.Yes
            DG.Focus()
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' The edit dialog learns the record from T_NumRec, taken from the hidden Number cell.
    ''' Is_Save(24) is reset first, so only a save made in this dialog refreshes the row.
    ''' </summary>
    Private Sub P04_Click(sender As System.Object, e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        Dim DG_Dialog As New FrmANE7
        DG.Focus()
        ' The dialog gets whether editing is allowed from the state S_Enabled set on P04.
        New_Edit(24) = P04.Enabled
        Is_Save(24) = False
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        Ni = T_NumRec
        DG_Dialog.ShowDialog(Me)
        If Is_Save(24) = True Then
            Call Write_DG()
        End If
    End Sub
    ''' <summary>
    ''' T_NumRec 0 with New_Edit(24) True opens the dialog for a new record. A save reloads the
    ''' whole grid because the new record is not in it yet.
    ''' </summary>
    Private Sub P05_Click(sender As System.Object, e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim DG_Dialog As New FrmANE7
        New_Edit(24) = True
        T_NumRec = 0
        Is_Save(24) = False
        DG_Dialog.ShowDialog(Me)
        If Is_Save(24) = True Then Call Flex_Ref()
    End Sub
    Private Sub P06_Click(sender As System.Object, e As System.EventArgs) Handles P06.Click
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' CCode and Customer requery on every keystroke. UserName, Shift and Note requery only on a
    ''' list choice, so text typed there counts from the next refresh.
    ''' </summary>
    Private Sub SCode_TextChanged(sender As System.Object, e As System.EventArgs) Handles Customer.TextChanged, CCode.TextChanged
        Call Flex_Ref()
    End Sub
    Private Sub SCode_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles UserName.KeyDown, Shift.KeyDown, Note.KeyDown, CCode.KeyDown, Customer.KeyDown
        If e.KeyCode = Keys.Enter Then DG.Focus()
    End Sub
    Private Sub Note_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles UserName.SelectedIndexChanged, Shift.SelectedIndexChanged, Note.SelectedIndexChanged
        If Is_SP = True Then Call Flex_Ref()
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' The key press is suppressed so the grid does not move to the next row before the form
        ' closes.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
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
End Class
