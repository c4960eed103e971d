''' <summary>
''' Lists customer account rows from ACC_A in a grid, filtered by the search boxes and check boxes,
''' and shows their count and two balance totals. It also opens the card, filter, column-setup,
''' print, export and report forms for those rows. Every refresh runs through Flex_Ref:
''' Reading_Record builds SWhere, TSFilter from the filter dialog is appended after it, the grid is
''' rebound, and the totals are requeried with the same clause. Is_SP holds refreshes back until
''' FrmAAA2_Load has filled the combos. Get_Fields must run before the first refresh so that the
''' column lists match the SELECT.
''' </summary>
Public Class FrmAAA2
    ''' <summary>
    ''' Xi holds the GroupBox1 width change in the resize handler. SCodeR is the tCodeR value
    ''' captured at load; when it is not empty, Kind is locked.
    ''' </summary>
    Dim Xi As Integer, SCodeR As String

    Dim DT As New DataTable
    Dim Is_SP As Boolean = False

    ''' <summary>
    ''' The four lists are kept index-aligned, one entry per grid column. Entry 0 is always the
    ''' Number column.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    ''' <summary>
    ''' TSFilter is extra criteria from FrmFilterA. It is spliced right after SWhere with no
    ''' separator, so it must continue that Where clause.
    ''' </summary>
    Dim TSFilter As String

    Dim SWhere As String, STable As String

    ''' <summary>
    ''' Doubles single quotes so the text stays inside a quoted literal. On MySQL it also doubles
    ''' backslashes, because MySQL treats them as escapes. For example, O'B\x becomes O''B\\x on
    ''' MySQL and O''B\x elsewhere.
    ''' </summary>
    Private Function SqlText(ByVal S As String) As String
        S = Replace(S, "'", "''")
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return S
    End Function

    ''' <summary>
    ''' Writes the full Where clause into S1 by reference. Each text box adds a Like '%text%' test,
    ''' so an empty box matches any non-NULL value. A row whose column is NULL fails even an empty
    ''' pattern, because NULL never satisfies Like.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next

        ' Address is tested against Addr1 to Addr3, and Phones against Phone1 to Phone3 and Fax. A
        ' hit in any one of them is enough. Only rows with Mos = 1 are listed.
        S1 = " Where [Code] Like '%" & SqlText(SCode.Text) & "%' And [Name] Like '%" & SqlText(SName.Text) & "%' And " & _
             "[Addr6] Like '%" & SqlText(Addr6.Text) & "%' And [KindR] Like '%" & SqlText(KindR.Text) & "%' And ([Addr1] Like '%" & SqlText(Address.Text) & "%' Or [Addr2] Like '%" & SqlText(Address.Text) & "%' Or [Addr3] Like '%" & SqlText(Address.Text) & "%') And " & _
             "[NameKhE] Like '%" & SqlText(NameKhE.Text) & "%' And ([Phone1] Like '%" & SqlText(Phones.Text) & "%' Or [Phone2] Like '%" & SqlText(Phones.Text) & "%' Or [Phone3] Like '%" & SqlText(Phones.Text) & "%' Or [Fax] Like '%" & SqlText(Phones.Text) & "%') And " & _
            "[NameR] Like '%" & SqlText(NameR.Text) & "%' And [Kind] Like '%" & SqlText(Kind.Text) & "%' And [NameKh] Like '%" & SqlText(NameKh.Text) & "%' And [Addr4] Like '%" & SqlText(Addr4.Text) & "%' And [Mos] = 1"

        S1 = S1 & SSP(14)
        ' SQL Server compares the flag with the string 'True', which it converts to a bit. Access
        ' and MySQL take the bare True literal instead.
        If CheckBox1.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [SP] = 'True'"
        If CheckBox1.Checked And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [SP] = True"

        If CheckBox2.Checked Then S1 = S1 & " And [Rased] <> 0"
        If CheckBox3.Checked Then S1 = S1 & " And [SSelect] = 'X'"
        If CheckBox4.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [NoName] = 'True'"
        If CheckBox4.Checked And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [NoName] = True"

        ' While Is_SP is False, this clause forces Number = 0.
        If Is_SP = False Then S1 = S1 & " And [Number] = 0"


        ' Replace_MySql rewrites the finished clause for MySQL. It must run last, after every part
        ' has been appended.
        If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)

    End Sub

    ''' <summary>
    ''' Rebuilds the four column lists. Flex_Ref selects [Number] first and then STable, which is
    ''' passed to Read_Records here, so these lists and that SELECT stay in step.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        ' The Number column is added with width 0 and no captions, matching the [Number] column
        ' that Flex_Ref always selects first.
        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 2)

        Dim i As Integer

        ' When Users_EmpChk(16) is False, the balance-related columns get width 0. This pairs with
        ' Flex_Ref hiding the Maden and Daen totals in the same case.
        If Users_EmpChk(16) = False Then
            For i = 0 To Field_List.Items.Count - 1
                If Field_List.Items(i) = "Maden" Or Field_List.Items(i) = "Daen" Or Field_List.Items(i) = "Bak" Or
                   Field_List.Items(i) = "Rased" Or Field_List.Items(i) = "Srased" Then Width_List.Items(i) = 0
            Next
        End If

    End Sub
    ''' <summary>
    ''' Loads the column setup and fills the main form's area with a 20-pixel margin. Setting Width
    ''' and Height raises SizeChanged, which lays out the controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40

        CheckBox1.Visible = Users_EmpChk(17)
    End Sub

    ''' <summary>
    ''' Measures how much GroupBox1 grows, then widens or shifts the other controls by that amount.
    ''' For example, if GroupBox1 is 800 wide and the form becomes 900, GroupBox1 becomes 860 and Xi
    ''' is 60, so DG widens by 60 and Label1 moves right by 60.
    ''' </summary>
    Private Sub FrmAAA2_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        Label1.Left = Label1.Left + Xi
        SCode.Left = SCode.Left + Xi
        Label2.Left = Label2.Left + Xi
        SName.Width = SName.Width + Xi
        Label8.Left = Label8.Left + Xi
        Addr6.Width = Addr6.Width + Xi
        Label24.Left = Label24.Left + Xi
        Address.Width = Address.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' DG takes whatever height is left below the tool strip, the search group and the totals
        ' bar. The constant 62 covers the remaining margins.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The totals bar is split into three equal widths for the count and the two balance
        ' labels.
        TQty.Width = SubTotal.Width / 3
        Daen.Width = SubTotal.Width / 3
        Maden.Width = SubTotal.Width / 3
    End Sub
    ''' <summary>
    ''' Enables each action button from its check result. The row-dependent buttons are enabled only
    ''' while the grid has rows.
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
        ' P08 is set after the branch, so its state depends only on Users_CheckL(0), even when the
        ' grid is empty.
        P08.Enabled = Users_CheckL(0)
        If SCodeR <> "" Then Kind.Enabled = False
    End Sub
    ''' <summary>
    ''' Rebuilds SWhere, rebinds the grid to a new DataTable and recomputes the totals. It does
    ''' nothing until Is_SP is True, which shields it from the combo and check-box events raised
    ''' during load.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error GoTo Flex_Err
        If Is_SP = False Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)

        ' The old binding is released before DT is replaced, so the grid never points at a
        ' discarded table.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT = New DataTable

        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], " & STable & " FROM ACC_A" & SWhere & TSFilter & " Order By [Code]", GSQLConnection)
            ' GSearch(2) receives the same filter and order as the grid query, but selects only
            ' Number.
            GSearch(2) = "SELECT [Number] FROM ACC_A" & SWhere & TSFilter & " Order By [Code]"
            GDR = GSQLCmd.ExecuteReader()
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], " & STable & " FROM ACC_A" & SWhere & TSFilter & " Order By [Code]", AccessConnection)
            GSearch(2) = "SELECT [Number] FROM ACC_A" & SWhere & TSFilter & " Order By [Code]"
            AccessDR = AccessCmd.ExecuteReader()
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, " & STable & " FROM ACC_A" & SWhere & TSFilter & " Order By Code", MySQLConnection)
            GSearch(2) = "SELECT Number FROM ACC_A" & SWhere & TSFilter & " Order By Code"
            MyDR = MySQLCmd.ExecuteReader()
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If

        ' Applies captions and widths by position from the lists that Get_Fields built.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)


        If DG.RowCount > 0 Then
            ' The count comes from the grid rows, but the two sums are requeried. Each sum reuses
            ' the open command and adds one SRased value to the same SWhere and TSFilter.
            TQty.Text = "عدد الزبائن : " & DG.Rows.Count
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select Sum([Rased]) AS SMaden From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'مدين'"
                GDR = GSQLCmd.ExecuteReader()
                GDR.Read()
                ' Sum returns NULL when no row matches, so the value is read as 0. It is then
                ' rounded to Users_Digits places; for example, 1234.567 with 2 digits shows
                ' 1234.57.
                Maden.Text = "الأرصدة المدينة : " & Math.Round(If(IsDBNull(GDR("SMaden")), 0, GDR("SMaden")), Users_Digits)
                GDR.Close()
                GSQLCmd.CommandText = "Select Sum([Rased]) AS SDaen From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'دائن'"
                GDR = GSQLCmd.ExecuteReader()
                GDR.Read()
                Daen.Text = "الأرصدة الدائنة : " & Math.Round(If(IsDBNull(GDR("SDaen")), 0, GDR("SDaen")), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum([Rased]) AS SMaden From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'مدين'"
                AccessDR = AccessCmd.ExecuteReader()
                AccessDR.Read()
                Maden.Text = "الأرصدة المدينة : " & Math.Round(If(IsDBNull(AccessDR("SMaden")), 0, AccessDR("SMaden")), Users_Digits)
                AccessDR.Close()
                AccessCmd.CommandText = "Select Sum([Rased]) AS SDaen From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'دائن'"
                AccessDR = AccessCmd.ExecuteReader()
                AccessDR.Read()
                Daen.Text = "الأرصدة الدائنة : " & Math.Round(If(IsDBNull(AccessDR("SDaen")), 0, AccessDR("SDaen")), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(Rased) AS SMaden From ACC_A" & SWhere & TSFilter & " And SRased = 'مدين'"
                MyDR = MySQLCmd.ExecuteReader()
                MyDR.Read()
                Maden.Text = "الأرصدة المدينة : " & Math.Round(If(IsDBNull(MyDR("SMaden")), 0, MyDR("SMaden")), Users_Digits)
                MyDR.Close()
                MySQLCmd.CommandText = "Select Sum(Rased) AS SDaen From ACC_A" & SWhere & TSFilter & " And SRased = 'دائن'"
                MyDR = MySQLCmd.ExecuteReader()
                MyDR.Read()
                Daen.Text = "الأرصدة الدائنة : " & Math.Round(If(IsDBNull(MyDR("SDaen")), 0, MyDR("SDaen")), Users_Digits)
                MyDR.Close()
            End If
        Else
            TQty.Text = "عدد الزبائن : 0"
            Maden.Text = "الأرصدة المدينة : 0"
            Daen.Text = "الأرصدة الدائنة : 0"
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

' Any error in the refresh restores the cursor and shows the error text, leaving the grid as far
' as it got.
Flex_Err:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' The colors are set again on every cell-formatting event. Rows alternate between light
        ' green and white.
        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub FrmAAA2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
        If e.KeyCode = Keys.F5 Then Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' The order matters here. Is_SP stays False while the combos are filled, the selection marks
    ''' are cleared and Kind is set, so none of their events refreshes the grid. Then exactly one
    ''' Flex_Ref runs.
    ''' </summary>
    Private Sub FrmAAA2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        Read_Ras(KindR)

        TSFilter = ""
        Read_Text_Where(Addr4, "ACC_A", "Addr4", " Where Mos = 1")
        Read_Text_Where(NameKh, "ACC_A", "NameKh", " Where Mos = 1")
        ' Clears every SSelect mark in ACC_A. Each session starts with no rows ticked, and
        ' CheckBox3 filters on those ticks.
        Data_UpDate("ACC_A", "[SSelect] = ''", "")

        ' tCodeR is read once at load. P04, P05 and DG_KeyDown write Kind.Text back into it before
        ' opening a card.
        SCodeR = tCodeR
        Call Auto_Size()
        Kind.Text = SCodeR

        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmAAA2_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P01.Click
        Close()
    End Sub

    ''' <summary>
    ''' T_NumRec = 2 is passed to the filter dialog. A True PassGo afterward means new criteria are
    ''' in SFilter.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 2
        FrmFilterA.ShowDialog(Me)
        If PassGo = True Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected customers after a Yes answer. The prompt appears only when
    ''' Users_Check(1) is True; otherwise the answer is taken as 6, the MsgBox Yes value.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next

        If Users_Check(1) Then T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle) Else T_NumRec = 6

        If T_NumRec <> 6 Then Exit Sub

        Dim R As DataGridViewRow
        Me.Cursor = Cursors.WaitCursor
        Open_Net()
        ' Each row passes two checks before it is deleted. Column 1, its code, must not appear in
        ' ACC_D_E as CodeD or E_Code, and it must not be the CodeR of another ACC_A row.
        For Each R In DG.SelectedRows
            Err.Clear()
            PassGo = True
            If PassGo Then

                If DatabaseType = DBType.SqlServer Then
                    GSQLCmd.CommandText = "SELECT * FROM ACC_D_E Where [CodeD] = '" & SqlText(DG(1, R.Index).Value & "") & "' OR E_Code = " & "'" & SqlText(DG(1, R.Index).Value & "") & "'"
                    GDR = GSQLCmd.ExecuteReader()
                    GDR.Read()
                    If GDR.HasRows Then PassGo = False
                    GDR.Close()
                ElseIf DatabaseType = DBType.Access Then
                    AccessCmd.CommandText = "SELECT * FROM ACC_D_E Where [CodeD] = '" & SqlText(DG(1, R.Index).Value & "") & "' OR E_Code = " & "'" & SqlText(DG(1, R.Index).Value & "") & "'"
                    AccessDR = AccessCmd.ExecuteReader()
                    AccessDR.Read()
                    If AccessDR.HasRows Then PassGo = False
                    AccessDR.Close()
                ElseIf DatabaseType = DBType.MySQL Then
                    MySQLCmd.CommandText = "SELECT * FROM ACC_D_E Where CodeD = '" & SqlText(DG(1, R.Index).Value & "") & "' OR E_Code = " & "'" & SqlText(DG(1, R.Index).Value & "") & "'"
                    MyDR = MySQLCmd.ExecuteReader()
                    MyDR.Read()
                    If MyDR.HasRows Then PassGo = False
                    MyDR.Close()
                End If

            End If
            ' Under Resume Next, a failed lookup sets Err. Treating that as a block means a row is
            ' kept whenever a check could not run.
            If Err.Number <> 0 Then PassGo = False

            If PassGo Then
                If DatabaseType = DBType.SqlServer Then
                    GSQLCmd.CommandText = "SELECT * FROM [ACC_A] Where [CodeR] = '" & SqlText(DG(1, R.Index).Value & "") & "'"
                    GDR = GSQLCmd.ExecuteReader()
                    GDR.Read()
                    If GDR.HasRows Then PassGo = False
                    GDR.Close()
                ElseIf DatabaseType = DBType.Access Then
                    AccessCmd.CommandText = "SELECT * FROM [ACC_A] Where [CodeR] = '" & SqlText(DG(1, R.Index).Value & "") & "'"
                    AccessDR = AccessCmd.ExecuteReader()
                    AccessDR.Read()
                    If AccessDR.HasRows Then PassGo = False
                    AccessDR.Close()
                ElseIf DatabaseType = DBType.MySQL Then
                    MySQLCmd.CommandText = "SELECT * FROM ACC_A Where CodeR = '" & SqlText(DG(1, R.Index).Value & "") & "'"
                    MyDR = MySQLCmd.ExecuteReader()
                    MyDR.Read()
                    If MyDR.HasRows Then PassGo = False
                    MyDR.Close()
                End If
                If Err.Number <> 0 Then PassGo = False
                If PassGo Then
                    ' The account row is removed by its Number in column 0, and its Stock_D rows
                    ' by code. Then the row is taken out of the grid without a full refresh.
                    Data_Delete("ACC_A", " Where [Number] = " & DG(0, R.Index).Value)
                    Data_Delete("Stock_D", " Where [CodeA] = '" & SqlText(DG(1, R.Index).Value & "") & "'")
                    DG.Rows.RemoveAt(R.Index)
                Else
                    MsgBox("لا تستطيع حذف الزبون لوجود زبائن تابعة له", MsgBoxStyle.Exclamation, STitle)
                End If
            Else
                MsgBox("لا تستطيع حذف زبون مرتبط بعمليات حسابية", MsgBoxStyle.Exclamation, STitle)
            End If
            ' DoEvents keeps the form responsive between rows during long deletions.
            Application.DoEvents()
        Next
        Me.Cursor = Cursors.Default

        S_Enabled()
        Close_Net()

        ' The totals are recomputed here the same way as in Flex_Ref. The count reflects the rows
        ' left in the grid.
        If DG.RowCount > 0 Then
            TQty.Text = "عدد الزبائن : " & DG.Rows.Count
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select Sum([Rased]) AS SMaden From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'مدين'"
                GDR = GSQLCmd.ExecuteReader()
                GDR.Read()
                Maden.Text = "الأرصدة المدينة : " & Math.Round(If(IsDBNull(GDR("SMaden")), 0, GDR("SMaden")), Users_Digits)
                GDR.Close()
                GSQLCmd.CommandText = "Select Sum([Rased]) AS SDaen From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'دائن'"
                GDR = GSQLCmd.ExecuteReader()
                GDR.Read()
                Daen.Text = "الأرصدة الدائنة : " & Math.Round(If(IsDBNull(GDR("SDaen")), 0, GDR("SDaen")), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum([Rased]) AS SMaden From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'مدين'"
                AccessDR = AccessCmd.ExecuteReader()
                AccessDR.Read()
                Maden.Text = "الأرصدة المدينة : " & Math.Round(If(IsDBNull(AccessDR("SMaden")), 0, AccessDR("SMaden")), Users_Digits)
                AccessDR.Close()
                AccessCmd.CommandText = "Select Sum([Rased]) AS SDaen From [ACC_A]" & SWhere & TSFilter & " And [SRased] = 'دائن'"
                AccessDR = AccessCmd.ExecuteReader()
                AccessDR.Read()
                Daen.Text = "الأرصدة الدائنة : " & Math.Round(If(IsDBNull(AccessDR("SDaen")), 0, AccessDR("SDaen")), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(Rased) AS SMaden From ACC_A" & SWhere & TSFilter & " And SRased = 'مدين'"
                MyDR = MySQLCmd.ExecuteReader()
                MyDR.Read()
                Maden.Text = "الأرصدة المدينة : " & Math.Round(If(IsDBNull(MyDR("SMaden")), 0, MyDR("SMaden")), Users_Digits)
                MyDR.Close()
                MySQLCmd.CommandText = "Select Sum(Rased) AS SDaen From ACC_A" & SWhere & TSFilter & " And SRased = 'دائن'"
                MyDR = MySQLCmd.ExecuteReader()
                MyDR.Read()
                Daen.Text = "الأرصدة الدائنة : " & Math.Round(If(IsDBNull(MyDR("SDaen")), 0, MyDR("SDaen")), Users_Digits)
                MyDR.Close()
            End If
        Else
            TQty.Text = "عدد الزبائن : 0"
            Maden.Text = "الأرصدة المدينة : 0"
            Daen.Text = "الأرصدة الدائنة : 0"
        End If

    End Sub

    ''' <summary>
    ''' Opens FrmANA2 on the current row, identified by its Number passed through T_NumRec. It is
    ''' editable only when P04 is enabled.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim xFrmANA2 As New FrmANA2

        tCodeR = Kind.Text

        DG.Focus()
        New_Edit(1) = P04.Enabled
        Is_Save(1) = False
        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
        ' With Show, the call returns at once, so Is_Save(1) is checked before the card is used.
        ' Only the ShowDialog path waits for the user to save.
        If Users_Check(10) Then
            xFrmANA2.Show(Me)
        Else
            xFrmANA2.ShowDialog(Me)
        End If
        If Is_Save(1) Then Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' T_NumRec = 0 opens FrmANA2 for a new customer. Kind.Text is passed through tCodeR.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim xFrmANA2 As New FrmANA2

        tCodeR = Kind.Text

        T_NumRec = 0
        Is_Save(1) = False
        New_Edit(1) = True
        If Users_Check(10) Then
            xFrmANA2.Show(Me)
        Else
            xFrmANA2.ShowDialog(Me)
        End If
        If Is_Save(1) Then Call Flex_Ref()
    End Sub

    Private Sub P06_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are shared values that are set before printing. The footer repeats the
        ' three totals shown on screen.
        Header = "* قائمة بطاقات الزبائن *"
        Footer = TQty.Text & "    " & Maden.Text & "    " & Daen.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P07.Click
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' After the column-setup dialog reports success, the column lists must be rebuilt before the
    ''' refresh. Otherwise the captions and widths would not match the new SELECT.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P08.Click

        T_NumRec = 2
        FrmFixedA.ShowDialog(Me)
        If PassGo Then
            Get_Fields()
            Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    Private Sub P10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P10.Click
        Dim DSt As New DataSet
        ' The report reuses the last SWhere and TSFilter, so it lists the same rows as the last
        ' refresh but with every column.
        Call Read_To_DataSet("SELECT * FROM ACC_A" & SWhere & TSFilter & " Order By [Code]", "ACC_A", DSt)
        ClassReportA.Print_Crystal(DSt, 2, True)
        DSt.Clear()
    End Sub

    ''' <summary>
    ''' Looks up the current row's Code by its Number and leaves it in tCode for FrmIAA2, then opens
    ''' that form. If no row is found, tCode keeps its old value.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            Dim xFrmIAA As New FrmIAA2

            DG.Focus()
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [ACC_A] Where [Number] = " & DG(0, DG.CurrentRow.Index).Value
                GDR = GSQLCmd.ExecuteReader()
                GDR.Read()
                If GDR.HasRows Then tCode = GDR("Code")
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [ACC_A] Where [Number] = " & DG(0, DG.CurrentRow.Index).Value
                AccessDR = AccessCmd.ExecuteReader()
                AccessDR.Read()
                If AccessDR.HasRows Then tCode = AccessDR("Code")
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM ACC_A Where Number = " & DG(0, DG.CurrentRow.Index).Value
                MyDR = MySQLCmd.ExecuteReader()
                MyDR.Read()
                If MyDR.HasRows Then tCode = MyDR("Code")
                MyDR.Close()
            End If
            If Users_Check(10) Then
                xFrmIAA.Show(Me)
            Else
                xFrmIAA.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter in any search box runs the search. Typing alone does not.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, _
     SName.KeyDown, KindR.KeyDown, Address.KeyDown, NameR.KeyDown, NameKhE.KeyDown, Phones.KeyDown, Addr6.KeyDown, _
     Kind.KeyDown, NameKh.KeyDown, Addr4.KeyDown
        If e.KeyCode = Keys.Enter Then Call Flex_Ref()
    End Sub
    Private Sub Kind_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
     Kind.SelectedIndexChanged, KindR.SelectedIndexChanged, NameKh.SelectedIndexChanged, Addr4.SelectedIndexChanged
        ' The Is_SP check stops combo changes made during load from refreshing the grid.
        If Is_SP Then Call Flex_Ref()
    End Sub
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox2.CheckedChanged
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Pressing Enter in the grid opens the current card, the same way P04 does. SuppressKeyPress
    ''' stops the grid from also moving to the next row.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            Dim xFrmANA2 As New FrmANA2
            T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)

            tCodeR = Kind.Text

            New_Edit(1) = P04.Enabled
            Is_Save(1) = False
            If Users_Check(10) Then
                xFrmANA2.Show(Me)
            Else
                xFrmANA2.ShowDialog(Me)
            End If
            If Is_Save(1) Then Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Toggles the selection mark on the clicked row. The last grid column is treated as SSelect:
    ''' it is written to ACC_A by Number and updated in the grid without a refresh, so CheckBox3
    ''' sees the change on its next refresh.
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
