''' <summary>
''' Lists rows of the Emp_A table in a grid, filtered by five text boxes, and opens FrmANE7 to add
''' or edit one row. Flex_Ref is the central path: Reading_Record builds a WHERE clause with named
''' placeholders, Add_Filters binds a matching parameter for each non-empty box, and the query runs
''' on whichever of SQL Server, Access or MySQL DatabaseType selects. Get_Fields fills four
''' index-aligned ListBoxes and must run before the first refresh, since the grid layout depends on
''' them. Is_SP holds off automatic refreshes while Load is still filling the boxes.
''' </summary>
Public Class FrmAAE7
    ''' <summary>
    ''' Holds the change in GroupBox1 width during a resize, so every dependent control moves or
    ''' grows by the same amount.
    ''' </summary>
    Dim Xi As Integer
    Dim DT As New DataTable
    Dim SWhere As String
    Dim STable As String
    ''' <summary>
    ''' While False, Reading_Record limits the query to [Number] = 0 and the combo-box handlers skip
    ''' refreshing.
    ''' </summary>
    Dim Is_SP As Boolean = False

    ''' <summary>
    ''' The four lists are parallel: entry i of each one describes the same grid column.
    ''' </summary>
    Private Width_List As New ListBox
    Private Field_List As New ListBox
    Private Caption1_List As New ListBox
    Private Caption2_List As New ListBox

    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        ' An empty box adds no condition, so rows with NULL in that column are still listed.
        S1 = " Where 1 = 1"
        If CCode.Text <> "" Then S1 = S1 & " And [CCode] Like @CCode"
        If Customer.Text <> "" Then S1 = S1 & " And [Customer] Like @Customer"
        If UserName.Text <> "" Then S1 = S1 & " And [UserName] Like @UserName"
        If Note.Text <> "" Then S1 = S1 & " And [Note] Like @Note"
        If Shift.Text <> "" Then S1 = S1 & " And [Shift] Like @Shift"

        ' Load sets Is_SP to True before its only Flex_Ref, so this clause applies only if a
        ' refresh runs earlier.
        If Is_SP = False Then S1 = S1 & " And [Number] = 0"
        If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)
    End Sub

    ''' <summary>
    ''' Each value is wrapped in % on both sides, so a typed % or _ acts as a wildcard. An empty
    ''' box adds no parameter, as Reading_Record adds no placeholder for it.
    ''' </summary>
    Private Sub Add_Filter(ByVal Cmd As IDbCommand, ByVal PName As String, ByVal PValue As String)
        If PValue = "" Then Exit Sub
        Dim P As IDbDataParameter = Cmd.CreateParameter()
        P.ParameterName = PName
        ' Typing ab sends %ab% to the server, so the Like finds ab anywhere in the column.
        P.Value = "%" & PValue & "%"
        Cmd.Parameters.Add(P)
    End Sub

    Private Sub Add_Filters(ByVal Cmd As IDbCommand)
        Add_Filter(Cmd, "@CCode", CCode.Text)
        Add_Filter(Cmd, "@Customer", Customer.Text)
        Add_Filter(Cmd, "@UserName", UserName.Text)
        Add_Filter(Cmd, "@Note", Note.Text)
        Add_Filter(Cmd, "@Shift", Shift.Text)
    End Sub

    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        ' Entry 0 describes the [Number] column that every SELECT puts first, so list indexes line
        ' up with grid columns; DG.Item(0, ...) elsewhere reads this column as the row key.
        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 151)
    End Sub

    Private Sub Auto_Size()
        On Error Resume Next

        ' The field lists must be filled before Flex_Ref, which passes them to Flex_Size_Caption.
        Get_Fields()

        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    Private Sub FrmAAE7_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        ' Worked example: with the group box at 800 and the form resized to 1000, the new width is
        ' 960, so Xi is 160. Controls to its right shift by 160, and the stretching ones widen by
        ' 160.
        Xi = GroupBox1.Width - Xi

        DG.Width = DG.Width + Xi
        Label1.Left = Label1.Left + Xi
        UserName.Left = UserName.Left + Xi
        Label2.Left = Label2.Left + Xi
        Note.Left = Note.Left + Xi
        Label12.Left = Label12.Left + Xi
        Shift.Left = Shift.Left + Xi
        Customer.Width = Customer.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi

        ' The grid takes whatever height is left after the toolbar, the filter group and the
        ' SubTotal strip.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The division gives a Double that VB rounds to an Integer width, for example 500 / 3 =
        ' 166.67 becomes 167.
        TQty.Width = SubTotal.Width / 3
    End Sub

    Private Sub S_Enabled()
        On Error Resume Next
        P05.Enabled = Users_EmpChk(23)

        ' Row-dependent buttons are enabled only when the grid has rows, and then only as the
        ' permission checks allow.
        If DG.RowCount > 0 Then
            P03.Enabled = Users_EmpChk(24)
            P04.Enabled = Users_EmpChk(22)
            P06.Enabled = Users_EmpChk(25)
            P09.Enabled = Users_EmpChk(25)
        Else
            P09.Enabled = False
            P03.Enabled = False
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
        End If
        P08.Enabled = Users_CheckL(0)
    End Sub

    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor

        Reading_Record(SWhere)

        ' The grid is unbound before DT is replaced, so it does not react to rows vanishing under it.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT = New DataTable

        If DatabaseType = DBType.SqlServer Then
            ' STable and SWhere are concatenated into the SQL text. The user-typed values reach
            ' the server only as the parameters Add_Filters binds.
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], " & STable & " FROM Emp_A" & SWhere & " Order By [CCode]", GSQLConnection)
            Add_Filters(GSQLCmd)
            GDR = GSQLCmd.ExecuteReader
            ' DT.Load reads every row before the reader is closed, so the grid is bound to a
            ' complete in-memory table.
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()

            S_Enabled()

        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], " & STable & " FROM Emp_A" & SWhere & " Order By [CCode]", AccessConnection)
            Add_Filters(AccessCmd)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()

            S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            ' MySQL gets the same query without square brackets around the column names.
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, " & STable & " FROM Emp_A" & SWhere & " Order By CCode", MySQLConnection)
            Add_Filters(MySQLCmd)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()

            S_Enabled()
        End If

        ' Captions and widths can only be applied after binding, because the grid's columns exist
        ' only once DataSource is set.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

        If DG.RowCount > 0 Then
            TQty.Text = "Paths Total : " & DG.Rows.Count
        Else
            TQty.Text = "Paths Total : 0"
        End If

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DG_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Both styles are reassigned on every formatting event, giving pink rows that alternate
        ' with white ones.
        DG.DefaultCellStyle.BackColor = Color.LightPink
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub FrmAAE7_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    Private Sub FrmAAE7_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Filling the combo boxes can raise SelectedIndexChanged, and with Is_SP False those
        ' events do not start a query.
        Is_SP = False

        Read_Text(Note, "Emp_A", "Note")
        Read_Text(UserName, "Emp_A", "UserName")
        Read_Text(Shift, "Emp_A", "Shift")

        Auto_Size()
        ' Set to True just before the first refresh, so that refresh is not limited to [Number] =
        ' 0.
        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmAAE7_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(sender As Object, e As EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    Private Sub P03_Click(sender As Object, e As EventArgs) Handles P03.Click
        On Error Resume Next
        ' When Users_Check(1) is set, the user confirms first; otherwise T_NumRec is set to 6, the
        ' value MsgBox returns for Yes, so deletion goes ahead.
        If Users_Check(1) Then
            T_NumRec = MsgBox(LMessage(6), vbYesNo + vbCritical, STitle)
        Else
            T_NumRec = 6
        End If

        If T_NumRec = 6 Then
            Me.Cursor = Cursors.WaitCursor

            Open_Net()

            For Each Mrow As DataGridViewRow In DG.SelectedRows
                Err.Clear()
                ' Each row is deleted by the Number in column 0. On Error Resume Next keeps the
                ' loop running, and the row leaves the grid only when no error was raised.
                Data_Delete("Emp_A", " Where [Number] = " & DG.Item(0, Mrow.Index).Value)

                If Err.Number = 0 Then DG.Rows.RemoveAt(Mrow.Index)
                ' DoEvents lets the form repaint between deletes of a large selection.
                System.Windows.Forms.Application.DoEvents()
            Next

            Me.Cursor = Cursors.Default

            S_Enabled()

            Close_Net()

            If DG.RowCount > 0 Then
                TQty.Text = "Paths Total : " & DG.Rows.Count
            Else
                TQty.Text = "Paths Total : 0"
            End If
        End If
    End Sub

    Private Sub P04_Click(sender As Object, e As EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim F As New FrmANE7

        DG.Focus()
        New_Edit(24) = P04.Enabled
        Is_Save(24) = False
        ' T_NumRec carries the current row's Number; P05 sets it to 0 and New_Edit(24) to True to
        ' start a new record instead.
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        ' With Show, the grid is refreshed when the form closes.
        If Users_Check(10) Then
            AddHandler F.FormClosed, AddressOf Edit_Closed
            F.Show(Me)
        Else
            F.ShowDialog(Me)
        End If

        ' After ShowDialog this runs once the dialog has closed. After Show it runs at once, while
        ' Is_Save(24) is still False, so in that case only Edit_Closed refreshes.
        If Is_Save(24) = True Then Flex_Ref()
    End Sub

    Private Sub P05_Click(sender As Object, e As EventArgs) Handles P05.Click
        On Error Resume Next
        Dim F As New FrmANE7

        New_Edit(24) = True
        T_NumRec = 0
        Is_Save(24) = False
        If Users_Check(10) Then
            AddHandler F.FormClosed, AddressOf Edit_Closed
            F.Show(Me)
        Else
            F.ShowDialog(Me)
        End If

        If Is_Save(24) = True Then Flex_Ref()
    End Sub

    Private Sub Edit_Closed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        ' Runs when a non-modal FrmANE7 closes and reloads the grid only if Is_Save(24) was set.
        If Is_Save(24) = True Then Flex_Ref()
    End Sub

    Private Sub P06_Click(sender As Object, e As EventArgs) Handles P06.Click
        ' Header and Footer are set before printing so they go with this grid's printout.
        Header = "* Paths Table *"
        Footer = TQty.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(sender As Object, e As EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub

    Private Sub P08_Click(sender As Object, e As EventArgs) Handles P08.Click
        T_NumRec = 151
        FrmFixedE.ShowDialog(Me)
        ' The column setup and grid are reloaded only when PassGo is set after FrmFixedE closes.
        If PassGo Then
            Get_Fields()
            Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(sender As Object, e As EventArgs) Handles P09.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Pressing Enter in any of the five filter boxes reruns the query with the current filters.
    ''' </summary>
    Private Sub CCode_KeyDown(sender As Object, e As KeyEventArgs) Handles CCode.KeyDown, Customer.KeyDown, Note.KeyDown, UserName.KeyDown, Shift.KeyDown
        If e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub

    Private Sub Note_SelectedIndexChanged(sender As Object, e As EventArgs) Handles UserName.SelectedIndexChanged, Note.SelectedIndexChanged, Shift.SelectedIndexChanged
        ' Is_SP keeps these handlers from querying while Load is still filling the combo boxes.
        If Is_SP Then Flex_Ref()
    End Sub

    Private Sub DG_KeyDown(sender As Object, e As KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Suppressing the key stops the grid from moving to the next row, so CurrentRow is
            ' still the row where Enter was pressed.
            e.SuppressKeyPress = True

            Dim F As New FrmANE7

            New_Edit(24) = P04.Enabled
            Is_Save(24) = False
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            If Users_Check(10) Then
                AddHandler F.FormClosed, AddressOf Edit_Closed
                F.Show(Me)
            Else
                F.ShowDialog(Me)
            End If

            If Is_Save(24) = True Then Flex_Ref()
        End If
    End Sub

End Class
