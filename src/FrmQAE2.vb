' Shows a filtered grid of ACC_D_E payment entries joined to their Stock_F invoices, with totals,
' and lets the user open, add, delete, print, export or report them. Reading_Record turns the
' filter controls into a WHERE clause kept in SWhere. Flex_Ref runs that clause against whichever
' of SQL Server, Access or MySQL DatabaseType selects, binds the rows to DG, then sums the same
' filter into the totals labels. Filter edits, checkbox changes and saves from the child forms all
' end in Flex_Ref, after which S_Enabled gates the buttons by permission and row count. The hidden
' first grid column carries ACC_D_E.Number, the key that editing and deleting pass on.
Imports System.Data
Imports System.Drawing
Imports System.Data.SqlClient
Imports MySql.Data
Imports System.Windows.Forms
Imports System.Drawing.Color
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Public Class FrmQAE2
    ''' <summary>
    ''' Scratch value for the resize handler: it first holds the old GroupBox1 width, then the
    ''' change in that width.
    ''' </summary>
    Private Xi As Integer
    ''' <summary>
    ''' Backs DG. Flex_Ref clears and reloads it rather than replacing it, so the grid's DataSource
    ''' is rebound to the same table each time.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' Shared by the delete loop and the report. Both clear it after use, so tables read for one
    ''' record or run don't carry rows into the next.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Stays False while Load fills the controls, so combo-box change events don't run queries
    ''' early. While False, Reading_Record also limits the filter to Number = 0.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' The last clause built by Reading_Record. The totals queries in Flex_Ref and P03_Click reuse
    ''' it, so the sums always match the rows last loaded.
    ''' </summary>
    Dim SWhere As String
    Dim STable As String
    ''' <summary>
    ''' Doubles single quotes so typed text stays inside its SQL literal, e.g. O'Neil becomes
    ''' O''Neil. On MySQL, backslashes are doubled first, so a\b becomes a\\b.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return Replace(S, "'", "''")
    End Function
    ''' <summary>
    ''' Writes the full WHERE clause into the ByRef argument; Flex_Ref passes SWhere. The date
    ''' range, text filters, fixed codes, permission flags and checkboxes are all ANDed together.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        ' Only the date literal differs by provider: Access wraps dates in #, SQL Server and MySQL
        ' in quotes. Both use the R_Date format.
        If DatabaseType = DBType.SqlServer Then
            S1 = " Where ACC_D_E.E_Date Between '" & Format(FDate.Value, R_Date) & _
                 "' And '" & Format(TDate.Value, R_Date) & "' And ACC_D_E.Amount <> 0"
        ElseIf DatabaseType = DBType.Access Then
            S1 = " Where ACC_D_E.E_Date Between #" & Format(FDate.Value, R_Date) & _
                 "# And #" & Format(TDate.Value, R_Date) & "# And ACC_D_E.Amount <> 0"
        ElseIf DatabaseType = DBType.MySQL Then
            S1 = " Where ACC_D_E.E_Date Between '" & Format(FDate.Value, R_Date) & _
                 "' And '" & Format(TDate.Value, R_Date) & "' And ACC_D_E.Amount <> 0"
        End If
        ' An empty box gives Like '%%', which matches any non-null value, so blank filters add no
        ' limit. The Note box is checked against three note columns with OR.
        S1 = S1 & " And ACC_D_E.E_Code Like '%" & Sql_Text(SCode.Text) & "%' And ACC_D_E.Name Like '%" & _
                  Sql_Text(SName.Text) & "%' And Stock_F.SalesMan Like '%" & Sql_Text(SalesMan.Text) & _
                  "%' And Stock_F.NoInvE Like '%" & Sql_Text(NoInv.Text) & _
                  "%' And ACC_D_E.SNumInv Like '%" & Sql_Text(SNumInv.Text) & _
                  "%' And Stock_F.NumInv Like '%" & Sql_Text(SNumDoc.Text) & _
                  "%' And (ACC_D_E.E_Note Like '%" & Sql_Text(Note.Text) & _
                  "%' Or ACC_D_E.Note Like '%" & Sql_Text(Note.Text) & _
                  "%' Or Stock_F.Note Like '%" & Sql_Text(Note.Text) & _
                  "%') And ACC_D_E.Code = 2 And ACC_D_E.Type = 0"
        ' Keeps only invoices whose CodeInv is 0 to 2, or exactly 8.
        S1 = S1 & " And (Stock_F.CodeInv <= 2 Or Stock_F.CodeInv = 8)"
        ' On SQL Server these flags are compared with quoted 'True'/'False' text; the other
        ' providers use bare boolean literals.
        If Not Users_CheckL(26) And DatabaseType = DBType.SqlServer Then S1 = S1 & " And ACC_D_E.SP = 'False'"
        If Not Users_CheckL(26) And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And ACC_D_E.SP = False"
        If Not Users_CheckL(27) And DatabaseType = DBType.SqlServer Then S1 = S1 & " And ACC_D_E.Send = 'False'"
        If Not Users_CheckL(27) And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And ACC_D_E.Send = False"
        If Not Users_CheckL(28) And DatabaseType = DBType.SqlServer Then S1 = S1 & " And ACC_D_E.Send = 'True'"
        If Not Users_CheckL(28) And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And ACC_D_E.Send = True"
        ' These clauses add to the permission clauses above. With both CheckBox1 and CheckBox2
        ' ticked, Send must be both True and False, so no rows come back.
        If CheckBox1.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And ACC_D_E.Send = 'True'"
        If CheckBox1.Checked And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And ACC_D_E.Send = True"
        If CheckBox2.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And ACC_D_E.Send = 'False'"
        If CheckBox2.Checked And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And ACC_D_E.Send = False"
        If CheckBox5.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And ACC_D_E.SP = 'True'"
        If CheckBox5.Checked And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And ACC_D_E.SP = True"
        ' Only reached with Is_SP False, i.e. while the form is still loading.
        If Is_SP = False Then S1 = S1 & " And ACC_D_E.Number = 0"
    End Sub
    ''' <summary>
    ''' Places the form 20 pixels in from FrmMain and sizes it 40 pixels smaller than FrmMain's
    ''' toolbar width and window height.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    ''' <summary>
    ''' Grows GroupBox1 with the form and moves everything else by the same change. For example,
    ''' with GroupBox1 at 900 and the form resized to 1000, the box becomes 960 and Xi is 60. DG and
    ''' the text boxes then widen by 60, and the right-hand labels, boxes and checkboxes shift right
    ''' by 60.
    ''' </summary>
    Private Sub FrmQAE2_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        Label7.Left = Label7.Left + Xi
        NoInv.Left = NoInv.Left + Xi
        Label9.Left = Label9.Left + Xi
        SNumDoc.Left = SNumDoc.Left + Xi
        CheckBox1.Left = CheckBox1.Left + Xi
        CheckBox2.Left = CheckBox2.Left + Xi
        CheckBox5.Left = CheckBox5.Left + Xi
        SName.Width = SName.Width + Xi
        Note.Width = Note.Width + Xi
        SalesMan.Width = SalesMan.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' Gives DG whatever height is left after the toolbar, filter box, totals strip and a
        ' 62-pixel margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' Splits the totals strip into four equal labels; an 800-wide strip gives each label 200.
        TQty.Width = SubTotal.Width / 4
        TotalIn.Width = SubTotal.Width / 4
        TotalOut.Width = SubTotal.Width / 4
        Total.Width = SubTotal.Width / 4
    End Sub
    ''' <summary>
    ''' The new-entry button depends only on its permission. Edit, delete, print, export and report
    ''' also need at least one row, so they are disabled on an empty grid.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        P05.Enabled = Users_CheckL(23)
        If DG.RowCount > 0 Then
            P03.Enabled = Users_CheckL(24)
            P04.Enabled = Users_CheckL(22)
            P06.Enabled = Users_CheckL(25)
            P09.Enabled = Users_CheckL(25)
            P10.Enabled = Users_CheckL(25)
        Else
            P03.Enabled = False
            P04.Enabled = False
            P06.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds SWhere, reloads DT through the provider-specific command and reader, relabels the
    ''' columns, then runs a second aggregate query for the totals. Errors are collected by On Error
    ''' Resume Next and shown once after loading.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Windows.Forms.Cursors.WaitCursor
        Reading_Record(SWhere)

        ' The grid is unbound before DT.Clear, so it never shows a half-cleared table.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        ' Drops any error raised above, so the check after loading reports only a failure of the
        ' query itself.
        Err.Clear()
        ' All three branches select the same twelve columns in the same order. The header and
        ' width settings below address them by index 0 to 11, so the order must stay in step with
        ' those settings.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT ACC_D_E.Number, Stock_F.NumInv, Stock_F.NoInvE, Stock_F.Date, " & _
                "Stock_F.Code, Stock_F.Name, ACC_D_E.Amount, ACC_D_E.SNumInv, " & _
                "Stock_F.SalesMan, ACC_D_E.E_Note, ACC_D_E.Note, ACC_D_E.E_Date FROM ACC_D_E INNER JOIN " & _
                "Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere & " Order By ACC_D_E.E_Date, " & _
                "ACC_D_E.NumB", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader()
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            ' Runs after binding, so S_Enabled sees the new row count.
            Call S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand("SELECT ACC_D_E.Number, Stock_F.NumInv, Stock_F.NoInvE, Stock_F.Date, " & _
                "Stock_F.Code, Stock_F.Name, ACC_D_E.Amount, ACC_D_E.SNumInv, " & _
                "Stock_F.SalesMan, ACC_D_E.E_Note, ACC_D_E.Note, ACC_D_E.E_Date FROM ACC_D_E INNER JOIN " & _
                "Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere & " Order By ACC_D_E.E_Date, " & _
                "ACC_D_E.NumB", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader()
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            Call S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT ACC_D_E.Number, Stock_F.NumInv, Stock_F.NoInvE, Stock_F.Date, " & _
                "Stock_F.Code, Stock_F.Name, ACC_D_E.Amount, ACC_D_E.SNumInv, " & _
                "Stock_F.SalesMan, ACC_D_E.E_Note, ACC_D_E.Note, ACC_D_E.E_Date FROM ACC_D_E INNER JOIN " & _
                "Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere & " Order By ACC_D_E.E_Date, " & _
                "ACC_D_E.NumB", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader()
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            Call S_Enabled()
        End If
        ' On a failed load the cursor is reset and the method stops before touching columns that
        ' may not exist.
        If Err.Number <> 0 Then
            Me.Cursor = Windows.Forms.Cursors.Default
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
            Exit Sub
        End If
        DG.Columns(1).HeaderText = "Invoice No"
        DG.Columns(2).HeaderText = "Invoice Type"
        DG.Columns(3).HeaderText = "Invoice Date"
        DG.Columns(4).HeaderText = "Account Code"
        DG.Columns(5).HeaderText = "Account Name"
        DG.Columns(6).HeaderText = "Payment"
        DG.Columns(7).HeaderText = "Method Of Pay"
        DG.Columns(8).HeaderText = "Salesman"
        DG.Columns(9).HeaderText = "Notes"
        DG.Columns(10).HeaderText = "Reference"
        DG.Columns(11).HeaderText = "Date"
        ' Column 0 is ACC_D_E.Number, hidden but read by the edit and delete handlers as the
        ' record key.
        DG.Columns(0).Visible = False
        DG.Columns(1).Width = 90
        DG.Columns(2).Width = 90
        DG.Columns(3).Width = 100
        DG.Columns(4).Width = 90
        DG.Columns(5).Width = 200
        DG.Columns(6).Width = 80
        DG.Columns(7).Width = 80
        DG.Columns(8).Width = 120
        DG.Columns(10).Width = 120
        DG.Columns(11).Width = 100
        ' The notes column takes any width the fixed columns leave.
        DG.Columns(9).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        ' The count is taken from the grid, while the sums come from a fresh query with the same
        ' SWhere. Each branch reuses the command object just created for the load.
        If DG.RowCount > 0 Then
            TQty.Text = "Payments Total : " & DG.Rows.Count
            If DatabaseType = DBType.SqlServer Then
                ' Users_Check(33) chooses whether Maden and Daen are multiplied or divided by
                ' SolM. For a row with Maden 100 and SolM 2, the first gives 200 and the second
                ' 50.
                If Users_Check(33) = True Then
                    GSQLCmd.CommandText = "Select Sum(ACC_D_E.Maden * ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen * ACC_D_E.SolM) AS SDaen" & _
                            " FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                Else
                    GSQLCmd.CommandText = "Select Sum(ACC_D_E.Maden / ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen / ACC_D_E.SolM) AS SDaen" & _
                            " FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                End If
                GDR = GSQLCmd.ExecuteReader()
                GDR.Read()
                ' SDaen feeds Total Out and SMaden feeds Total In; the total is their difference.
                ' Each is rounded to Users_Digits places, e.g. 12.3456 at 2 digits shows 12.35.
                TotalOut.Text = "Total Out : " & Math.Round(GDR("SDaen"), Users_Digits)
                TotalIn.Text = "Total In : " & Math.Round(GDR("SMaden"), Users_Digits)
                Total.Text = "Total Amount : " & Math.Round((GDR("SMaden") - GDR("SDaen")), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                If Users_Check(33) = True Then
                    AccessCmd.CommandText = "Select Sum(ACC_D_E.Maden * ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen * ACC_D_E.SolM) AS SDaen" & _
                            " FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                Else
                    AccessCmd.CommandText = "Select Sum(ACC_D_E.Maden / ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen / ACC_D_E.SolM) AS SDaen" & _
                            " FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                End If
                AccessDR = AccessCmd.ExecuteReader()
                AccessDR.Read()
                TotalOut.Text = "Total Out : " & Math.Round(AccessDR("SDaen"), Users_Digits)
                TotalIn.Text = "Total In : " & Math.Round(AccessDR("SMaden"), Users_Digits)
                Total.Text = "Total Amount : " & Math.Round((AccessDR("SMaden") - AccessDR("SDaen")), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                If Users_Check(33) = True Then
                    MySQLCmd.CommandText = "Select Sum(ACC_D_E.Maden * ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen * ACC_D_E.SolM) AS SDaen" & _
                            " FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                Else
                    MySQLCmd.CommandText = "Select Sum(ACC_D_E.Maden / ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen / ACC_D_E.SolM) AS SDaen" & _
                            " FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                End If
                MyDR = MySQLCmd.ExecuteReader()
                MyDR.Read()
                TotalOut.Text = "Total Out : " & Math.Round(MyDR("SDaen"), Users_Digits)
                TotalIn.Text = "Total In : " & Math.Round(MyDR("SMaden"), Users_Digits)
                Total.Text = "Total Amount : " & Math.Round((MyDR("SMaden") - MyDR("SDaen")), Users_Digits)
                MyDR.Close()
            End If
        Else
            ' With no rows the aggregate query is skipped and all labels show zero.
            TQty.Text = "Payments Total : 0"
            TotalOut.Text = "Total Out : 0"
            TotalIn.Text = "Total In : 0"
            Total.Text = "Total Amount : 0"
        End If
        Me.Cursor = Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Gives rows alternating pink and white backgrounds.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightPink
        DG.AlternatingRowsDefaultCellStyle.BackColor = White
    End Sub

    ''' <summary>
    ''' Escape closes the form and F5 reloads the grid with the current filters.
    ''' </summary>
    Private Sub FrmQAE2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Is_SP is held False while the dates and SalesMan list are filled, then set True before the
    ''' first load. Change events raised during setup therefore do nothing, and the first query runs
    ''' with the full filter.
    ''' </summary>
    Private Sub FrmQAE2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        FDate.Value = Now.Date
        TDate.Value = Now.Date
        Call Read_Text(SalesMan, "Stock_F", "SalesMan")
        Auto_Size()
        Is_SP = True
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Empties the grid's table as the form closes.
    ''' </summary>
    Private Sub FrmQAE2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Deletes every selected payment after an optional confirmation. For entries whose SSend
    ''' matches the status text compared below, each ACC_E line is first reversed through Make_HR
    ''' and Ins_To_Pay with negated amounts. Afterwards the buttons and totals are refreshed without
    ''' reloading the grid.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next
        If Users_Check(1) Then
            ' When Users_Check(1) is off, no question is asked and T_NumRec is set to 6, the value
            ' of vbYes, so the delete goes ahead.
            T_NumRec = MsgBox(LMessage(6), vbYesNo + vbCritical, STitle)
        Else
            T_NumRec = 6
        End If
        If T_NumRec = vbYes Then
            Me.Cursor = Windows.Forms.Cursors.WaitCursor
            Call Open_Net()
            Dim I1 As Integer
            ' Each selected row's hidden Number picks the ACC_D header, whose Audit flag can block
            ' the delete unless Users_CheckL(29) allows it.
            For Each RT As DataGridViewRow In DG.SelectedRows()
                Call Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & DG.Item(0, RT.Index).Value, "ACC_D", DS)
                If DS.Tables("ACC_D").Rows(0)("Audit").ToString And Not Users_CheckL(29) Then
                    MsgBox("You can't delete, because it was exported", MsgBoxStyle.Exclamation, STitle)
                    DS.Clear()
                Else
                    Err.Clear()
                    ' Only entries with this SSend text have their ACC_E lines reversed before
                    ' deletion; other entries are deleted directly.
                    If DS.Tables("ACC_D").Rows(0)("SSend").ToString = "مرحل" Then
                        Call Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & DG.Item(0, RT.Index).Value, "ACC_E", DS)
                        For I1 = 0 To DS.Tables("ACC_E").Rows.Count - 1
                            ' A line with Maden 0 is reversed by its Daen amount, and any other
                            ' line by its Maden. In both cases the value is negated, so 150 is
                            ' posted as -150.
                            If Val(DS.Tables("ACC_E").Rows(I1)("Maden").ToString) = 0 Then
                                ' Each line gets two Make_HR calls with opposite boolean flags:
                                ' one for the line's own Code and one for the header's CodeD.
                                ' Ins_To_Pay is then called with the same negated amount.
                                Call Make_HR(-Val(DS.Tables("ACC_E").Rows(I1)("Daen").ToString), Val(DS.Tables("ACC_E").Rows(I1)("SolM").ToString), DS.Tables("ACC_E").Rows(I1)("Money").ToString, False, DS.Tables("ACC_E").Rows(I1)("Code").ToString, DS.Tables("ACC_E").Rows(I1)("Number").ToString, DS.Tables("ACC_E").Rows(I1)("Date").ToString)
                                Call Make_HR(-Val(DS.Tables("ACC_E").Rows(I1)("Daen").ToString), Val(DS.Tables("ACC_E").Rows(I1)("SolM").ToString), DS.Tables("ACC_E").Rows(I1)("Money").ToString, True, DS.Tables("ACC_D").Rows(0)("CodeD").ToString, DS.Tables("ACC_E").Rows(I1)("Number").ToString, DS.Tables("ACC_E").Rows(I1)("Date").ToString)
                                Call Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(I1)("Daen").ToString), Val(DS.Tables("ACC_E").Rows(I1)("Type").ToString), Val(DS.Tables("ACC_E").Rows(I1)("NumDoc").ToString), True, Val(DS.Tables("ACC_E").Rows(I1)("SolM").ToString), Val(DS.Tables("ACC_E").Rows(I1)("Number").ToString), DS.Tables("ACC_E").Rows(I1)("Date").ToString, DS.Tables("ACC_E").Rows(I1)("Code").ToString, DS.Tables("ACC_E").Rows(I1)("Name").ToString, Val(DS.Tables("ACC_E").Rows(I1)("NumCode").ToString))
                            Else
                                Call Make_HR(-Val(DS.Tables("ACC_E").Rows(I1)("Maden").ToString), Val(DS.Tables("ACC_E").Rows(I1)("SolM").ToString), DS.Tables("ACC_E").Rows(I1)("Money").ToString, True, DS.Tables("ACC_E").Rows(I1)("Code").ToString, DS.Tables("ACC_E").Rows(I1)("Number").ToString, DS.Tables("ACC_E").Rows(I1)("Date").ToString)
                                Call Make_HR(-Val(DS.Tables("ACC_E").Rows(I1)("Maden").ToString), Val(DS.Tables("ACC_E").Rows(I1)("SolM").ToString), DS.Tables("ACC_E").Rows(I1)("Money").ToString, False, DS.Tables("ACC_D").Rows(0)("CodeD").ToString, DS.Tables("ACC_E").Rows(I1)("Number").ToString, DS.Tables("ACC_E").Rows(I1)("Date").ToString)
                                Call Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(I1)("Maden").ToString), Val(DS.Tables("ACC_E").Rows(I1)("Type").ToString), Val(DS.Tables("ACC_E").Rows(I1)("NumDoc").ToString), False, Val(DS.Tables("ACC_E").Rows(I1)("SolM").ToString), Val(DS.Tables("ACC_E").Rows(I1)("Number").ToString), DS.Tables("ACC_E").Rows(I1)("Date").ToString, DS.Tables("ACC_E").Rows(I1)("Code").ToString, DS.Tables("ACC_E").Rows(I1)("Name").ToString, Val(DS.Tables("ACC_E").Rows(I1)("NumCode").ToString))
                            End If
                            Application.DoEvents()
                        Next
                    End If
                    ' An error during reversal stops the whole batch before anything for this
                    ' entry is deleted.
                    If Err.Number <> 0 Then
                        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
                        DS.Clear()
                        Exit For
                    End If
                    ' Removes the header, its lines, and the Stock_D rows tied to this number
                    ' through UPrice, where NumInv is 0 and CodeA is empty.
                    Call Data_Delete("ACC_D", " Where [Number] = " & DG.Item(0, RT.Index).Value)
                    Call Data_Delete("ACC_E", " Where [Number] = " & DG.Item(0, RT.Index).Value)
                    Call Data_Delete("Stock_D", " Where [NumInv] = 0 And [CodeA] = '' And [UPrice] = " & DG.Item(0, RT.Index).Value)
                    DS.Clear()
                    If Err.Number <> 0 Then
                        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
                        Exit For
                    End If
                    ' The row is taken out of the grid directly instead of reloading, so DT and
                    ' the grid stay in step with the deletes.
                    DG.Rows.RemoveAt(RT.Index)
                    Application.DoEvents()
                End If
            Next
            Me.Cursor = Windows.Forms.Cursors.Default
            Call S_Enabled()
            Call Close_Net()
            ' Recomputes totals with the SWhere and command objects from the last Flex_Ref. This
            ' relies on a load having run first, which S_Enabled guarantees, since the button
            ' needs rows.
            If DG.RowCount > 0 Then
                TQty.Text = "Payments Total : " & DG.Rows.Count
                If DatabaseType = DBType.SqlServer Then
                    If Users_Check(33) = True Then
                        GSQLCmd.CommandText = "Select Sum(ACC_D_E.Maden * ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen * ACC_D_E.SolM) AS SDaen" & _
                                " FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                    Else
                        GSQLCmd.CommandText = "Select Sum(ACC_D_E.Maden / ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen / ACC_D_E.SolM) AS SDaen" & _
                                " FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                    End If
                    GDR = GSQLCmd.ExecuteReader()
                    GDR.Read()
                    TotalOut.Text = "Total Out : " & Math.Round(GDR("SDaen"), Users_Digits)
                    TotalIn.Text = "Total In : " & Math.Round(GDR("SMaden"), Users_Digits)
                    Total.Text = "Total Amount : " & Math.Round((GDR("SMaden") - GDR("SDaen")), Users_Digits)
                    GDR.Close()
                ElseIf DatabaseType = DBType.Access Then
                    If Users_Check(33) = True Then
                        AccessCmd.CommandText = "Select Sum(ACC_D_E.Maden * ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen * ACC_D_E.SolM) AS SDaen" & _
                                " FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                    Else
                        AccessCmd.CommandText = "Select Sum(ACC_D_E.Maden / ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen / ACC_D_E.SolM) AS SDaen" & _
                                " FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                    End If
                    AccessDR = AccessCmd.ExecuteReader()
                    AccessDR.Read()
                    TotalOut.Text = "Total Out : " & Math.Round(AccessDR("SDaen"), Users_Digits)
                    TotalIn.Text = "Total In : " & Math.Round(AccessDR("SMaden"), Users_Digits)
                    Total.Text = "Total Amount : " & Math.Round((AccessDR("SMaden") - AccessDR("SDaen")), Users_Digits)
                    AccessDR.Close()
                ElseIf DatabaseType = DBType.MySQL Then
                    If Users_Check(33) = True Then
                        MySQLCmd.CommandText = "Select Sum(ACC_D_E.Maden * ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen * ACC_D_E.SolM) AS SDaen" & _
                                " FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                    Else
                        MySQLCmd.CommandText = "Select Sum(ACC_D_E.Maden / ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen / ACC_D_E.SolM) AS SDaen" & _
                                " FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                    End If
                    MyDR = MySQLCmd.ExecuteReader()
                    MyDR.Read()
                    TotalOut.Text = "Total Out : " & Math.Round(MyDR("SDaen"), Users_Digits)
                    TotalIn.Text = "Total In : " & Math.Round(MyDR("SMaden"), Users_Digits)
                    Total.Text = "Total Amount : " & Math.Round((MyDR("SMaden") - MyDR("SDaen")), Users_Digits)
                    MyDR.Close()
                End If
            Else
                TQty.Text = "Payments Total : 0"
                TotalOut.Text = "Total Out : 0"
                TotalIn.Text = "Total In : 0"
                Total.Text = "Total Amount : 0"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the current row in FrmQNE2, from the button or a double-click. The target record is
    ''' passed through T_NumRec, and edit rights through New_Edit(21).
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim F2 As New FrmQNE2
        DG.Focus()
        ' The edit form may save only when the edit button itself is enabled.
        New_Edit(21) = P04.Enabled
        Is_Save(21) = False
        ' Passes the hidden Number of the current row.
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        ' Users_Check(10) opens the form non-modally; otherwise it opens as a dialog. The grid
        ' reloads if Is_Save(21) comes back True.
        If Users_Check(10) Then
            F2.Show(Me)
        Else
            F2.ShowDialog(Me)
        End If
        If Is_Save(21) Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Opens FrmQME2 for a new entry. T_NumRec 0 and New_Edit(21) True mark it as new, and a save
    ''' reloads the grid.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim F2 As New FrmQME2
        New_Edit(21) = True
        T_NumRec = 0
        Is_Save(21) = False
        If Users_Check(10) Then
            F2.Show(Me)
        Else
            F2.ShowDialog(Me)
        End If
        If Is_Save(21) Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Sets the shared Header and Footer before printing; the footer repeats the four totals
    ''' labels.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "* Paid Invoices List *"
        Footer = TQty.Text & "    " & TotalOut.Text & "    " & TotalIn.Text & "    " & Total.Text
        Call ClassPrinterE.Print_DataGridView(DG)
    End Sub

    ''' <summary>
    ''' Get_Dates receives both date values and the ACC_D table name, then the grid is reloaded with
    ''' whatever range the pickers then hold.
    ''' </summary>
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Call Get_Dates(FDate.Value, TDate.Value, "ACC_D")
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Hands the grid itself to the export dialog.
    ''' </summary>
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Builds the report's data separately from the grid. ACC_D_E and Stock_F are read as two
    ''' single-table queries into DS, and ClassReportE.Print_Crystal receives them.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        On Error Resume Next
        Dim STR, STR2 As String
        STR = "" : STR2 = ""
        If DatabaseType = DBType.SqlServer Then
            STR = " Where E_Date Between '" & Format(FDate.Value, R_Date) & _
                  "' And '" & Format(TDate.Value, R_Date) & "' And Amount <> 0"
        ElseIf DatabaseType = DBType.Access Then
            STR = " Where E_Date Between #" & Format(FDate.Value, R_Date) & _
                  "# And #" & Format(TDate.Value, R_Date) & "# And Amount <> 0"
        ElseIf DatabaseType = DBType.MySQL Then
            STR = " Where E_Date Between '" & Format(FDate.Value, R_Date) & _
                  "' And '" & Format(TDate.Value, R_Date) & "' And Amount <> 0"
        End If
        ' Column names carry no table prefix because each query reads one table. NumDoc <> 0 keeps
        ' only entries linked to a document.
        STR = STR & " And E_Code Like '%" & Sql_Text(SCode.Text) & _
                    "%' And Name Like '%" & Sql_Text(SName.Text) & _
                    "%' And SNumInv Like '%" & Sql_Text(SNumInv.Text) & _
                    "%' And (E_Note Like '%" & Sql_Text(Note.Text) & _
                    "%' Or Note Like '%" & Sql_Text(Note.Text) & _
                    "%') And Code = 2 And Type = 0 And NumDoc <> 0"
        If Not Users_CheckL(26) And DatabaseType = DBType.SqlServer Then STR = STR & " And SP = 'False'"
        If Not Users_CheckL(26) And DatabaseType <> DBType.SqlServer Then STR = STR & " And SP = False"
        If Not Users_CheckL(27) And DatabaseType = DBType.SqlServer Then STR = STR & " And Send = 'False'"
        If Not Users_CheckL(27) And DatabaseType <> DBType.SqlServer Then STR = STR & " And Send = False"
        If Not Users_CheckL(28) And DatabaseType = DBType.SqlServer Then STR = STR & " And Send = 'True'"
        If Not Users_CheckL(28) And DatabaseType <> DBType.SqlServer Then STR = STR & " And Send = True"
        If CheckBox1.Checked And DatabaseType = DBType.SqlServer Then STR = STR & " And Send = 'True'"
        If CheckBox1.Checked And DatabaseType <> DBType.SqlServer Then STR = STR & " And Send = True"
        If CheckBox2.Checked And DatabaseType = DBType.SqlServer Then STR = STR & " And Send = 'False'"
        If CheckBox2.Checked And DatabaseType <> DBType.SqlServer Then STR = STR & " And Send = False"
        If CheckBox5.Checked And DatabaseType = DBType.SqlServer Then STR = STR & " And SP = 'True'"
        If CheckBox5.Checked And DatabaseType <> DBType.SqlServer Then STR = STR & " And SP = True"
        ' The invoice-side filter matches its Note box only against Stock_F.Note, unlike the grid
        ' filter, which ORs three note columns.
        STR2 = " Where SalesMan Like '%" & Sql_Text(SalesMan.Text) & "%' And NoInvE Like '%" & _
               Sql_Text(NoInv.Text) & "%' And Stock_F.NumInv Like '%" & Sql_Text(SNumDoc.Text) & _
               "%' And Note Like '%" & Sql_Text(Note.Text) & "%' And (CodeInv <= 2 Or CodeInv = 8)"
        Call Read_To_DataSet("SELECT * FROM ACC_D_E" & STR, "ACC_D_E", DS)
        Call Read_To_DataSet("SELECT * FROM Stock_F" & STR2, "Stock_F", DS)
        ' DS is cleared right after printing, so the next report starts from empty tables.
        Call ClassReportE.Print_Crystal(DS, 105, True)
        DS.Clear()
    End Sub

    ''' <summary>
    ''' Reloads when one of these combo boxes changes, but only once loading has finished (Is_SP
    ''' True).
    ''' </summary>
    Private Sub NoInv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoInv.SelectedIndexChanged, SNumInv.SelectedIndexChanged, SalesMan.SelectedIndexChanged
        If Is_SP = False Then
            Exit Sub
        Else
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Text and date filters apply only when Enter is pressed, not on every keystroke.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown, SCode.KeyDown, SNumDoc.KeyDown, TDate.KeyDown, FDate.KeyDown, Note.KeyDown, SalesMan.KeyDown
        If e.KeyCode = Keys.Enter Then Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' The checkboxes reload immediately, without the Is_SP guard.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckedChanged, CheckBox2.CheckedChanged, CheckBox1.CheckedChanged
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Enter opens the current row the same way P04_Click does.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Stops the grid's own Enter handling, which would move the selection down a row.
            e.SuppressKeyPress = True
            Dim F2 As New FrmQNE2
            New_Edit(21) = P04.Enabled
            Is_Save(21) = False
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            If Users_Check(10) Then
                F2.Show(Me)
            Else
                F2.ShowDialog(Me)
            End If
            If Is_Save(21) Then Flex_Ref()
        End If
    End Sub
End Class
