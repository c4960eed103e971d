' Lists records of the Emp_A table in a grid, filtered by five text boxes, and runs the same query
' against SQL Server, Access or MySQL depending on DatabaseType. Load fills the three drop-down
' filters, sizes the form, then calls Flex_Ref, which has Reading_Record build the WHERE clause
' into SWhere before loading a fresh DataTable into DG. Get_Fields fills the parallel field,
' caption and width lists that Flex_Ref later applies to the grid. Adding and editing go through
' FrmANA7, with the shared New_Edit(24), Is_Save(24) and T_NumRec values passing the mode, record
' number and saved flag between the forms.
Imports System
Imports System.Data
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Data.DataRow
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Drawing.Drawing2D.DashStyle
Public Class FrmAAA7
    Dim Xi     As Integer
    Dim DT     As New DataTable
    Dim SWhere As String
    Dim STable As String
    ''' <summary>
    ''' While False, any query built by Reading_Record is limited to [Number] = 0, and drop-down
    ''' selection changes do not trigger a refresh.
    ''' </summary>
    Dim Is_SP  As Boolean = False

    Dim Width_List   As New ListBox
    Dim Field_List   As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox

    ''' <summary>
    ''' Doubles single quotes so the text stays inside a quoted literal, e.g. O'Neil becomes
    ''' O''Neil; for MySQL it also doubles backslashes, since MySQL reads a backslash as an escape
    ''' in string literals.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        S = Replace(S, "'", "''")
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return S
    End Function
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        ' An empty box adds no condition, so rows with NULL in that column are still listed.
        S1 = " Where 1 = 1"
        If CCode.Text <> "" Then S1 = S1 & " And [CCode] Like '%" & Sql_Text(CCode.Text) & "%'"
        If Customer.Text <> "" Then S1 = S1 & " And [Customer] Like '%" & Sql_Text(Customer.Text) & "%'"
        If UserName.Text <> "" Then S1 = S1 & " And [UserName] Like '%" & Sql_Text(UserName.Text) & "%'"
        If Note.Text <> "" Then S1 = S1 & " And [Note] Like '%" & Sql_Text(Note.Text) & "%'"
        If Shift.Text <> "" Then S1 = S1 & " And [Shift] Like '%" & Sql_Text(Shift.Text) & "%'"
        If Is_SP = False Then S1 = S1 & " And [Number] = 0"
        If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)
    End Sub
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()

        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        ' Number is seeded at index 0 with width "0" so the list lines up with the first column of
        ' the query, which Flex_Ref always selects first and which delete and edit read as DG(0,
        ' row).
        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        ' The 51 is the same value P08 passes to FrmFixedA through T_NumRec before this layout is
        ' reloaded.
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 51)
    End Sub
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Me.Top = 20
        Me.Left = 20

        ' Changing Width and Height raises SizeChanged, which lays out the controls.
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40

    End Sub
    Private Sub FrmAAA7_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        ' Xi first holds the old group box width, then the change. For example, an 800 wide box
        ' becoming 960 gives Xi = 160, so the grid widens by 160 and Label1, CCode and Label2 move
        ' 160 to the right.
        Xi = GroupBox1.Width

        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi

        DG.Width = DG.Width + Xi
        Label1.Left = Label1.Left + Xi
        CCode.Left = CCode.Left + Xi
        Label2.Left = Label2.Left + Xi
        Customer.Width = Customer.Width + Xi

        SubTotal.Width = SubTotal.Width + Xi

        ' The grid takes the height left after the toolbar, filter group and totals strip, minus a
        ' 62 pixel margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        TQty.Width = SubTotal.Width / 3
    End Sub
    Private Sub S_Enabled()
        On Error Resume Next
        ' Adding a record depends only on permission; the buttons below need at least one row.
        P05.Enabled = Users_EmpChk(23)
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
        ' P08 is set last, so its permission check overrides the False given above when the grid
        ' is empty.
        P08.Enabled = Users_CheckL(0)
    End Sub
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)

        ' The old binding is cleared before a new DataTable replaces DT, so the grid never holds a
        ' table that has been discarded.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing

        DT = New DataTable

        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT [Number], " & STable & " FROM Emp_A" & SWhere & " Order By [CCode]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT [Number], " & STable & " FROM Emp_A" & SWhere & " Order By [CCode]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            ' MySQL gets the same query as the other two branches but without bracketed
            ' identifiers.
            MySQLCmd = New MySqlCommand("SELECT Number, " & STable & " FROM Emp_A" & SWhere & " Order By CCode", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader()
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If

        ' Applies the captions and widths from Get_Fields; because of On Error Resume Next this
        ' also runs after a failed query, leaving an empty grid and a count of 0.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

        If DG.RowCount > 0 Then
            TQty.Text = "عدد المسارات : " & DG.Rows.Count
        Else
            TQty.Text = "عدد المسارات : " & "0"
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DG_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightPink
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White

    End Sub
    Private Sub FrmAAA7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    Private Sub FrmAAA7_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        Read_Text(Note, "Emp_A", "Note")
        Read_Text(UserName, "Emp_A", "UserName")
        Read_Text(Shift, "Emp_A", "Shift")

        Auto_Size()
        Is_SP = True

        Flex_Ref()
    End Sub

    Private Sub FrmAAA7_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Only the rows are cleared; the table object stays until the form is disposed.
        DT.Clear()

    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next
        ' When Users_Check(1) is False the rows are deleted without a confirmation prompt.
        If Users_Check(1) = True Then
            T_NumRec = MsgBox(LMessage(6), vbCritical + vbYesNo, STitle)
        Else
            T_NumRec = vbYes
        End If
        If T_NumRec = vbYes Then
            Dim DR As DataGridViewRow
            Me.Cursor = Cursors.WaitCursor
            Open_Net()
            For Each DR In DG.SelectedRows

                ' Clearing Err before each delete means a grid row is removed only when its own
                ' Data_Delete raised no error, so rows that fail to delete stay visible.
                Err.Clear()
                Data_Delete("Emp_A", " Where [Number] = " & DG(0, DR.Index).Value)

                If Err.Number = 0 Then DG.Rows.RemoveAt(DR.Index)
                Application.DoEvents()
            Next
            Me.Cursor = Cursors.Default
            S_Enabled()
            Close_Net()

            If DG.RowCount > 0 Then
                TQty.Text = "عدد المسارات : " & DG.Rows.Count
            Else
                TQty.Text = "عدد المسارات : " & "0"
            End If

        End If
    End Sub
    ''' <summary>
    ''' Also runs on a grid double-click. Edit mode follows P04's enabled state, so a user without
    ''' edit permission can still open the record.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.MouseDoubleClick, P04.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim FN As New FrmANA7
        DG.Focus()
        New_Edit(24) = P04.Enabled
        Is_Save(24) = False
        ' Val turns an empty or null Number into 0.
        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
        ' Show returns at once, so in modeless mode the grid is refreshed when the form closes.
        If Users_Check(10) = True Then
            AddHandler FN.FormClosed, AddressOf Edit_Closed
            FN.Show(Me)
        Else
            FN.ShowDialog(Me)
        End If
        ' In modal mode this runs after FrmANA7 closes; in modeless mode Is_Save(24) is still
        ' False here, so Edit_Closed does the refresh.
        If Is_Save(24) = True Then Flex_Ref()
    End Sub
    Private Sub Edit_Closed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        If Is_Save(24) = True Then Flex_Ref()
    End Sub
    Private Sub P05_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim FN As New FrmANA7
        New_Edit(24) = True
        ' A record number of 0 tells FrmANA7 to start a new record.
        T_NumRec = 0
        Is_Save(24) = False
        If Users_Check(10) = True Then
            AddHandler FN.FormClosed, AddressOf Edit_Closed
            FN.Show(Me)
        Else
            FN.ShowDialog(Me)
        End If
        If Is_Save(24) = True Then Flex_Ref()
    End Sub
    Private Sub P06_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are set before printing so the printout carries a title and the
        ' current row count.
        Header = "* جدول المسارات *"

        Footer = TQty.Text
        ClassPrinterA.Print_DataGridView(DG)

    End Sub
    Private Sub P07_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub
    Private Sub P08_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 51
        FrmFixedA.ShowDialog(Me)
        ' The layout is reloaded and the grid requeried only when FrmFixedA sets PassGo.
        If PassGo = True Then
            Get_Fields()
            Flex_Ref()
        End If
    End Sub
    Private Sub P09_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub
    Private Sub CCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown, Customer.KeyDown, Note.KeyDown, UserName.KeyDown, Shift.KeyDown
        ' Pressing Enter in any filter box reruns the query with the current filters.
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub
    Private Sub Note_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Note.SelectedIndexChanged, UserName.SelectedIndexChanged, Shift.SelectedIndexChanged
        ' The Is_SP check keeps Read_Text in Load from querying once for each drop-down it fills.
        If Is_SP = True Then Flex_Ref()
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Suppressing the key stops the grid from moving to the next row, so CurrentRow is
            ' still the row the user pressed Enter on.
            e.SuppressKeyPress = True

            Dim FN As New FrmANA7
            New_Edit(24) = P04.Enabled
            Is_Save(24) = False
            T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
            If Users_Check(10) = True Then
                AddHandler FN.FormClosed, AddressOf Edit_Closed
                FN.Show(Me)
            Else
                FN.ShowDialog(Me)
            End If
            If Is_Save(24) = True Then Flex_Ref()
        End If
    End Sub

End Class
