''' <summary>
''' Lists ACC_D_E entries joined to their Stock_F documents in the grid DG, filtered by a date
''' range, the search boxes, the check boxes and several permission checks, and shows a count and
''' three totals under the grid. Reading_Record builds the filter into SWhere, and Flex_Ref runs it
''' twice: once for the grid rows and once for the sums. Every filter box, check box and the F5 key
''' leads back to Flex_Ref. The add and edit buttons pass their context to FrmQMA2 and FrmQNA2
''' through the shared New_Edit(21), Is_Save(21) and T_NumRec values, and refresh afterwards only
''' when Is_Save(21) has been set. P03 deletes the selected rows, reversing their ACC_E lines first
''' where needed, and then recomputes the totals with the SWhere of the last refresh.
''' </summary>
Public Class FrmQAA2
    ''' <summary>
    ''' Holds GroupBox1's old width during a resize, then the number of pixels it grew or shrank,
    ''' which is applied to the dependent controls.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' Backs DG. Flex_Ref clears and reloads it, and FormClosing empties it.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' Scratch DataSet shared by the delete and report handlers. It is cleared after each use so
    ''' that tables from one row or report do not carry into the next.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Stays False while Load sets up the controls, so the combo handlers skip refreshing. While it
    ''' is False, Reading_Record also limits rows to ACC_D_E.Number = 0.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' WHERE text from the last Reading_Record call. Both queries in Flex_Ref and the totals after
    ''' a delete reuse it, so they see the same rows.
    ''' </summary>
    Dim SWhere As String
    Dim STable As String

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a quoted SQL literal, for example
    ''' O'Neil becomes O''Neil. On MySQL it also doubles backslashes, because MySQL reads a
    ''' backslash as an escape inside string literals, so a\b becomes a\\b.
    ''' </summary>
    Private Function Safe_Text(ByVal S As String) As String
        Safe_Text = Replace(S, "'", "''")
        If DatabaseType = DBType.MySQL Then Safe_Text = Replace(Safe_Text, "\", "\\")
    End Function

    ''' <summary>
    ''' Overwrites S1 with the full WHERE clause for the current filters. Flex_Ref passes SWhere by
    ''' reference, so the result lands in that field.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        ' Any error skips only the failing step, so S1 can come back with fewer conditions than
        ' intended.
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            ' SQL Server and MySQL take the dates as quoted strings in R_Date format, while Access
            ' needs them between # delimiters. Rows with a zero Amount are always excluded.
            S1 = " Where ACC_D_E.E_Date Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' And ACC_D_E.Amount <> 0"
        ElseIf DatabaseType = DBType.Access Then
            S1 = " Where ACC_D_E.E_Date Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "# And ACC_D_E.Amount <> 0"
        ElseIf DatabaseType = DBType.MySQL Then
            S1 = " Where ACC_D_E.E_Date Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' And ACC_D_E.Amount <> 0"
        End If
        ' Each box is wrapped as '%text%', so an empty box adds a LIKE '%%' test that matches any
        ' non-null value. The Note box is searched in three note columns joined by Or, and Code =
        ' 2 and Type = 0 are fixed conditions.
        S1 &= " And ACC_D_E.E_Code Like '%" & Safe_Text(SCode.Text) & "%' And ACC_D_E.Name Like '%" & Safe_Text(SName.Text) & "%' And Stock_F.SalesMan Like '%" & Safe_Text(SalesMan.Text) & "%' And Stock_F.NoInv Like '%" & Safe_Text(NoInv.Text) & "%' And ACC_D_E.SNumInv Like '%" & Safe_Text(SNumInv.Text) & "%' And Stock_F.NumInv Like '%" & Safe_Text(SNumDoc.Text) & "%' And (ACC_D_E.E_Note Like '%" & Safe_Text(Note.Text) & "%' Or ACC_D_E.Note Like '%" & Safe_Text(Note.Text) & "%' Or Stock_F.Note Like '%" & Safe_Text(Note.Text) & "%') And ACC_D_E.Code = 2 And ACC_D_E.Type = 0"
        ' Keeps documents whose CodeInv is 0, 1, 2 or 8 (any value up to 2, plus 8).
        S1 &= " And (Stock_F.CodeInv <= 2 Or Stock_F.CodeInv = 8)"
        ' SQL Server compares these flags against the quoted strings 'True' and 'False', while
        ' Access and MySQL use bare True and False. Each check below therefore comes as a pair,
        ' one per syntax.
        If Not Users_CheckL(26) And DatabaseType = DBType.SqlServer Then S1 &= " And ACC_D_E.SP = 'False'"
        If Not Users_CheckL(26) And DatabaseType <> DBType.SqlServer Then S1 &= " And ACC_D_E.SP = False"
        If Not Users_CheckL(27) And DatabaseType = DBType.SqlServer Then S1 &= " And ACC_D_E.Send = 'False'"
        If Not Users_CheckL(27) And DatabaseType <> DBType.SqlServer Then S1 &= " And ACC_D_E.Send = False"
        If Not Users_CheckL(28) And DatabaseType = DBType.SqlServer Then S1 &= " And ACC_D_E.Send = 'True'"
        If Not Users_CheckL(28) And DatabaseType <> DBType.SqlServer Then S1 &= " And ACC_D_E.Send = True"
        ' The check boxes add further And conditions on top of the permission ones: CheckBox1
        ' keeps Send true, CheckBox2 keeps Send false, and CheckBox5 keeps SP true.
        If CheckBox1.Checked And DatabaseType = DBType.SqlServer Then S1 &= " And ACC_D_E.Send = 'True'"
        If CheckBox1.Checked And DatabaseType <> DBType.SqlServer Then S1 &= " And ACC_D_E.Send = True"
        If CheckBox2.Checked And DatabaseType = DBType.SqlServer Then S1 &= " And ACC_D_E.Send = 'False'"
        If CheckBox2.Checked And DatabaseType <> DBType.SqlServer Then S1 &= " And ACC_D_E.Send = False"
        If CheckBox5.Checked And DatabaseType = DBType.SqlServer Then S1 &= " And ACC_D_E.SP = 'True'"
        If CheckBox5.Checked And DatabaseType <> DBType.SqlServer Then S1 &= " And ACC_D_E.SP = True"
        ' Number = 0 is added only when Flex_Ref runs before Load has switched Is_SP to True.
        If Not Is_SP Then
            S1 &= " And ACC_D_E.Number = 0"
        End If
    End Sub

    ''' <summary>
    ''' Places the form 20 px from the top-left and sizes it from FrmMain's toolbar width and
    ''' FrmMain's height, minus 40 px. The size change then fires FrmQAA2_SizeChanged, which lays
    ''' out the controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub

    ''' <summary>
    ''' Grows GroupBox1 to the form width minus 40 and shifts or widens the other controls by the
    ''' same delta. For example, an old width of 900 on a 1000 px form gives a new width of 960, so
    ''' Xi is 60 and every control listed moves 60 px right or gets 60 px wider.
    ''' </summary>
    Private Sub FrmQAA2_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        ' The delta is the new width minus the old one, and it is negative when the form shrinks.
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        Label3.Left = Label3.Left + Xi
        FDate.Left = FDate.Left + Xi
        Label4.Left = Label4.Left + Xi
        TDate.Left = TDate.Left + Xi
        Label5.Left = Label5.Left + Xi
        SNumInv.Left = SNumInv.Left + Xi
        Label1.Left = Label1.Left + Xi
        SCode.Left = SCode.Left + Xi
        SName.Width = SName.Width + Xi
        Label2.Left = Label2.Left + Xi
        SalesMan.Width = SalesMan.Width + Xi
        Label6.Left = Label6.Left + Xi
        Note.Width = Note.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' DG takes the height left after the toolbar, the group box, the summary strip and a fixed
        ' 62 px margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The four summary labels each get a quarter of SubTotal's width; for example, 800 px
        ' gives 200 px each. A fractional quotient is converted to the Integer Width on
        ' assignment.
        TQty.Width = SubTotal.Width / 4
        TotalIn.Width = SubTotal.Width / 4
        TotalOut.Width = SubTotal.Width / 4
        Total.Width = SubTotal.Width / 4
    End Sub

    ''' <summary>
    ''' P05 depends only on permission 23. The other buttons need at least one grid row as well as
    ''' their own permission, and with an empty grid they are disabled whatever the permissions say.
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
    ''' Rebuilds SWhere, unbinds and empties the grid, loads the rows for the active DatabaseType
    ''' into DT, labels the columns and fills the summary labels from a second query.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        ' Must run before the queries below, because both of them append SWhere.
        Reading_Record(SWhere)
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        ' DT is cleared rather than replaced, so DG is rebound to the same table object each time.
        DT.Clear()
        ' Clears any error left over from the steps above, so the check after the queries reflects
        ' only the database calls.
        Err.Clear()
        ''''''''''''''''''''''''''''''''''''''''' SELECT SQL '''''''''''''''''''''''''''''''''''''''''''''
        If DatabaseType = DBType.SqlServer Then
            ' The select list fixes the column positions that the header and width code below uses
            ' by index, with Number at position 0. Rows are sorted by E_Date, then NumB.
            GSQLCmd = New SqlClient.SqlCommand("SELECT ACC_D_E.Number, Stock_F.NumInv, Stock_F.NoInv, Stock_F.Date, Stock_F.Code, Stock_F.Name, ACC_D_E.Amount, ACC_D_E.SNumInv, Stock_F.SalesMan, ACC_D_E.E_Note, ACC_D_E.Note, ACC_D_E.E_Date FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere & " Order By ACC_D_E.E_Date, ACC_D_E.NumB", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            ' The reader is closed before the sum query below reuses the same command and
            ' connection.
            GDR.Close()
            S_Enabled()
            ''''''''''''''''''''''''''''''''''''''''' SELECT Access '''''''''''''''''''''''''''''''''''''''''''''
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand("SELECT ACC_D_E.Number, Stock_F.NumInv, Stock_F.NoInv, Stock_F.Date, Stock_F.Code, Stock_F.Name, ACC_D_E.Amount, ACC_D_E.SNumInv, Stock_F.SalesMan, ACC_D_E.E_Note, ACC_D_E.Note, ACC_D_E.E_Date FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere & " Order By ACC_D_E.E_Date, ACC_D_E.NumB", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
            ''''''''''''''''''''''''''''''''''''''''' SELECT MySQL '''''''''''''''''''''''''''''''''''''''''''''
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT ACC_D_E.Number, Stock_F.NumInv, Stock_F.NoInv, Stock_F.Date, Stock_F.Code, Stock_F.Name, ACC_D_E.Amount, ACC_D_E.SNumInv, Stock_F.SalesMan, ACC_D_E.E_Note, ACC_D_E.Note, ACC_D_E.E_Date FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere & " Order By ACC_D_E.E_Date, ACC_D_E.NumB", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If
        ' On failure the cursor is reset, the message is shown and the method stops, so the
        ' headers and totals keep their previous values.
        If Err.Number <> 0 Then
            Me.Cursor = Cursors.Default
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
            Exit Sub
        End If
        ' The indexes follow the SELECT order above; a change to the select list has to be
        ' mirrored here.
        DG.Columns(1).HeaderText = "رقم الفاتورة"
        DG.Columns(2).HeaderText = "نوع الفاتورة"
        DG.Columns(3).HeaderText = "تاريخ الفاتورة"
        DG.Columns(4).HeaderText = "رمز الحساب"
        DG.Columns(5).HeaderText = "إسم الحساب"
        DG.Columns(6).HeaderText = "قيمة الدفعة"
        DG.Columns(7).HeaderText = "طريقة الدفع"
        DG.Columns(8).HeaderText = "إسم البائع"
        DG.Columns(9).HeaderText = "ملاحظات"
        DG.Columns(10).HeaderText = "المرجع"
        DG.Columns(11).HeaderText = "التاريخ"

        ' Number stays hidden but is still read by delete, edit and Enter, which take it from
        ' column 0 as the record key.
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
        ' Column 9 takes whatever width the fixed-width columns leave over.
        DG.Columns(9).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        ' The totals come from a separate aggregate query over the same join and SWhere, not from
        ' summing the grid cells.
        If DG.RowCount > 0 Then
            TQty.Text = "عدد الدفعات : " & DG.Rows.Count()
            If DatabaseType = DBType.SqlServer Then
                ' Users_Check(33) chooses between multiplying and dividing each amount by SolM.
                ' For example, Maden 100 with SolM 2 adds 200 when multiplying and 50 when
                ' dividing.
                If Users_Check(33) Then
                    GSQLCmd.CommandText = "Select Sum(ACC_D_E.Maden * ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen * ACC_D_E.SolM) AS SDaen FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                Else
                    GSQLCmd.CommandText = "Select Sum(ACC_D_E.Maden / ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen / ACC_D_E.SolM) AS SDaen FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                End If
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' SDaen fills TotalOut and SMaden fills TotalIn, and Total is SMaden minus SDaen,
                ' each rounded to Users_Digits places. For example, SMaden 500 and SDaen 120 give
                ' 380.
                TotalOut.Text = "إجمالي المدفوع : " & Math.Round(GDR.Item("SDaen"), Users_Digits)
                TotalIn.Text = "إجمالي المقبوض : " & Math.Round(GDR.Item("SMaden"), Users_Digits)
                Total.Text = "المبلغ الإجمالي : " & Math.Round(GDR.Item("SMaden") - GDR.Item("SDaen"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                If Users_Check(33) Then
                    AccessCmd.CommandText = "Select Sum(ACC_D_E.Maden * ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen * ACC_D_E.SolM) AS SDaen FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                Else
                    AccessCmd.CommandText = "Select Sum(ACC_D_E.Maden / ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen / ACC_D_E.SolM) AS SDaen FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                End If
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                TotalOut.Text = "إجمالي المدفوع : " & Math.Round(AccessDR.Item("SDaen"), Users_Digits)
                TotalIn.Text = "إجمالي المقبوض : " & Math.Round(AccessDR.Item("SMaden"), Users_Digits)
                Total.Text = "المبلغ الإجمالي : " & Math.Round(AccessDR.Item("SMaden") - AccessDR.Item("SDaen"), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                If Users_Check(33) Then
                    MySQLCmd.CommandText = "Select Sum(ACC_D_E.Maden * ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen * ACC_D_E.SolM) AS SDaen FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                Else
                    MySQLCmd.CommandText = "Select Sum(ACC_D_E.Maden / ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen / ACC_D_E.SolM) AS SDaen FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                End If
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                TotalOut.Text = "إجمالي المدفوع : " & Math.Round(MyDR.Item("SDaen"), Users_Digits)
                TotalIn.Text = "إجمالي المقبوض : " & Math.Round(MyDR.Item("SMaden"), Users_Digits)
                Total.Text = "المبلغ الإجمالي : " & Math.Round(MyDR.Item("SMaden") - MyDR.Item("SDaen"), Users_Digits)
                MyDR.Close()
            End If
        Else
            ' With no rows, the sum query is skipped and all four labels show zero.
            TQty.Text = "عدد الدفعات : 0"
            TotalOut.Text = "إجمالي المدفوع : 0"
            TotalIn.Text = "إجمالي المقبوض : 0"
            Total.Text = "المبلغ الإجمالي : 0"
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Resets the row colours on every formatting event, so rows alternate between light pink and
    ''' white.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightPink
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Escape closes the form and F5 re-runs the current filters.
    ''' </summary>
    Private Sub FrmQAA2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Load keeps Is_SP False while it fills the dates and the SalesMan list, so the combo handler
    ''' cannot refresh early. It then turns Is_SP on and refreshes once.
    ''' </summary>
    Private Sub FrmQAA2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        ' Both dates start at today, so the first listing shows only today's entries.
        FDate.Value = [Now].Date
        TDate.Value = [Now].Date
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Auto_Size()
        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmQAA2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Deletes each selected row. When an ACC_D record carries the marker in SSend, its ACC_E lines
    ''' are reversed first; then the ACC_D, ACC_E and related Stock_D rows are deleted and the grid
    ''' row is removed.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next
        ' Users_Check(1) decides whether the user is asked first. Without it, 6 (the Yes result)
        ' is assumed and the delete goes ahead.
        If Users_Check(1) Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle)
        Else
            T_NumRec = 6
        End If
        If T_NumRec = 6 Then
            Me.Cursor = Cursors.WaitCursor
            ' Open_Net is paired with the Close_Net call after the loop.
            Open_Net()
            Dim K As DataGridViewRow
            For Each K In DG.SelectedRows
                ' The record key is the hidden column 0 value of the current selected row.
                Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & DG.Item(0, K.Index).Value, "ACC_D", DS)
                ' The Audit text is converted to Boolean, so an audited record is refused unless
                ' Users_CheckL(29) holds. The record is then skipped and its row stays in the
                ' grid.
                If DS.Tables("ACC_D").Rows(0).Item("Audit").ToString And Not Users_CheckL(29) Then
                    MsgBox("لا تستطيع حذف الإيصال لأنه مصدّر", MsgBoxStyle.Exclamation, STitle)
                    DS.Clear()
                Else
                    Err.Clear()
                    ' Only records whose SSend equals the marker string checked here have their
                    ' ACC_E lines reversed before deletion.
                    If DS.Tables("ACC_D").Rows(0).Item("SSend").ToString = "مرحل" Then
                        Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & DG.Item(0, K.Index).Value, "ACC_E", DS)
                        For I As Integer = 0 To DS.Tables("ACC_E").Rows.Count - 1
                            ' Each line is undone with its amount negated; for example, Maden 150
                            ' is passed as -150. A non-zero Maden uses the flags True/False/False,
                            ' and otherwise Daen is used with the flags swapped.
                            If Val(DS.Tables("ACC_E").Rows(I).Item("Maden").ToString) <> 0 Then
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(I).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(I).Item("SolM").ToString), DS.Tables("ACC_E").Rows(I).Item("Money").ToString, True, DS.Tables("ACC_E").Rows(I).Item("Code").ToString, DS.Tables("ACC_E").Rows(I).Item("Number").ToString, DS.Tables("ACC_E").Rows(I).Item("Date").ToString)
                                ' The second Make_HR call targets the ACC_D record's CodeD rather
                                ' than the line's own Code.
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(I).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(I).Item("SolM").ToString), DS.Tables("ACC_E").Rows(I).Item("Money").ToString, False, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, DS.Tables("ACC_E").Rows(I).Item("Number").ToString, DS.Tables("ACC_E").Rows(I).Item("Date").ToString)
                                Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(I).Item("Maden").ToString), Math.Round(Val(DS.Tables("ACC_E").Rows(I).Item("Type").ToString)), Math.Round(Val(DS.Tables("ACC_E").Rows(I).Item("NumDoc").ToString)), False, Val(DS.Tables("ACC_E").Rows(I).Item("SolM").ToString), Math.Round(Val(DS.Tables("ACC_E").Rows(I).Item("Number").ToString)), DS.Tables("ACC_E").Rows(I).Item("Date").ToString, DS.Tables("ACC_E").Rows(I).Item("Code").ToString, DS.Tables("ACC_E").Rows(I).Item("Name").ToString, Math.Round(Val(DS.Tables("ACC_E").Rows(I).Item("NumCode").ToString)))
                            Else
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(I).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(I).Item("SolM").ToString), DS.Tables("ACC_E").Rows(I).Item("Money").ToString, False, DS.Tables("ACC_E").Rows(I).Item("Code").ToString, DS.Tables("ACC_E").Rows(I).Item("Number").ToString, DS.Tables("ACC_E").Rows(I).Item("Date").ToString)
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(I).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(I).Item("SolM").ToString), DS.Tables("ACC_E").Rows(I).Item("Money").ToString, True, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, DS.Tables("ACC_E").Rows(I).Item("Number").ToString, DS.Tables("ACC_E").Rows(I).Item("Date").ToString)
                                Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(I).Item("Daen").ToString), Math.Round(Val(DS.Tables("ACC_E").Rows(I).Item("Type").ToString)), Math.Round(Val(DS.Tables("ACC_E").Rows(I).Item("NumDoc").ToString)), True, Val(DS.Tables("ACC_E").Rows(I).Item("SolM").ToString), Math.Round(Val(DS.Tables("ACC_E").Rows(I).Item("Number").ToString)), DS.Tables("ACC_E").Rows(I).Item("Date").ToString, DS.Tables("ACC_E").Rows(I).Item("Code").ToString, DS.Tables("ACC_E").Rows(I).Item("Name").ToString, Math.Round(Val(DS.Tables("ACC_E").Rows(I).Item("NumCode").ToString)))
                            End If
                            Application.DoEvents()
                        Next
                    End If
                    ' An error during the reversal stops the whole loop before this record's rows
                    ' are deleted.
                    If Err.Number <> 0 Then
                        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
                        DS.Clear()
                        Exit For
                    End If
                    ' The three deletes all key on the same Number; for Stock_D it is matched
                    ' against UPrice, together with NumInv = 0 and CodeA = ''.
                    Data_Delete("ACC_D", " Where [Number] = " & DG.Item(0, K.Index).Value)
                    Data_Delete("ACC_E", " Where [Number] = " & DG.Item(0, K.Index).Value)
                    Data_Delete("Stock_D", " Where [NumInv] = 0 And [CodeA] = '' And [UPrice] = " & DG.Item(0, K.Index).Value)
                    DS.Clear()
                    If Err.Number <> 0 Then
                        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
                        Exit For
                    End If
                    ' The row is dropped from the grid directly, with no re-query, so DT and the
                    ' grid stay in step without reloading.
                    DG.Rows.RemoveAt(K.Index)
                    Application.DoEvents()
                End If
            Next K
            Me.Cursor = Cursors.Default
            S_Enabled()
            Close_Net()
            ' The totals are recomputed from the saved SWhere, so edits made in the filter boxes
            ' since the last refresh are not applied here.
            If DG.RowCount > 0 Then
                TQty.Text = "عدد الدفعات : " & DG.Rows.Count()
                If DatabaseType = DBType.SqlServer Then
                    If Users_Check(33) Then
                        GSQLCmd.CommandText = "Select Sum(ACC_D_E.Maden * ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen * ACC_D_E.SolM) AS SDaen FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                    Else
                        GSQLCmd.CommandText = "Select Sum(ACC_D_E.Maden / ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen / ACC_D_E.SolM) AS SDaen FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                    End If
                    GDR = GSQLCmd.ExecuteReader
                    GDR.Read()
                    TotalOut.Text = "إجمالي المدفوع : " & Math.Round(GDR.Item("SDaen"), Users_Digits)
                    TotalIn.Text = "إجمالي المقبوض : " & Math.Round(GDR.Item("SMaden"), Users_Digits)
                    Total.Text = "المبلغ الإجمالي : " & Math.Round(GDR.Item("SMaden") - GDR.Item("SDaen"), Users_Digits)
                    GDR.Close()
                ElseIf DatabaseType = DBType.Access Then
                    If Users_Check(33) Then
                        AccessCmd.CommandText = "Select Sum(ACC_D_E.Maden * ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen * ACC_D_E.SolM) AS SDaen FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                    Else
                        AccessCmd.CommandText = "Select Sum(ACC_D_E.Maden / ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen / ACC_D_E.SolM) AS SDaen FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                    End If
                    AccessDR = AccessCmd.ExecuteReader
                    AccessDR.Read()
                    TotalOut.Text = "إجمالي المدفوع : " & Math.Round(AccessDR.Item("SDaen"), Users_Digits)
                    TotalIn.Text = "إجمالي المقبوض : " & Math.Round(AccessDR.Item("SMaden"), Users_Digits)
                    Total.Text = "المبلغ الإجمالي : " & Math.Round(AccessDR.Item("SMaden") - AccessDR.Item("SDaen"), Users_Digits)
                    AccessDR.Close()
                ElseIf DatabaseType = DBType.MySQL Then
                    If Users_Check(33) Then
                        MySQLCmd.CommandText = "Select Sum(ACC_D_E.Maden * ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen * ACC_D_E.SolM) AS SDaen FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                    Else
                        MySQLCmd.CommandText = "Select Sum(ACC_D_E.Maden / ACC_D_E.SolM) AS SMaden, Sum(ACC_D_E.Daen / ACC_D_E.SolM) AS SDaen FROM ACC_D_E INNER JOIN Stock_F ON ACC_D_E.NumDoc = Stock_F.Number" & SWhere
                    End If
                    MyDR = MySQLCmd.ExecuteReader
                    MyDR.Read()
                    TotalOut.Text = "إجمالي المدفوع : " & Math.Round(MyDR.Item("SDaen"), Users_Digits)
                    TotalIn.Text = "إجمالي المقبوض : " & Math.Round(MyDR.Item("SMaden"), Users_Digits)
                    Total.Text = "المبلغ الإجمالي : " & Math.Round(MyDR.Item("SMaden") - MyDR.Item("SDaen"), Users_Digits)
                    MyDR.Close()
                End If
            Else
                TQty.Text = "عدد الدفعات : 0"
                TotalOut.Text = "إجمالي المدفوع : 0"
                TotalIn.Text = "إجمالي المقبوض : 0"
                Total.Text = "المبلغ الإجمالي : 0"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles both the P04 button and a double-click on the grid. The selected Number is passed to
    ''' FrmQNA2 through T_NumRec, and New_Edit(21) takes P04's enabled state.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click, _
        DG.MouseDoubleClick
        On Error Resume Next
        ' With an empty grid there is no current row to read, so the handler returns at once.
        If DG.RowCount = 0 Then Exit Sub
        Dim F As New FrmQNA2
        DG.Focus()
        New_Edit(21) = P04.Enabled
        Is_Save(21) = False
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        ' Users_Check(10) opens the form modeless. Show returns at once while Is_Save(21) is still
        ' False, so only the modal path can trigger the refresh below.
        If Users_Check(10) Then
            F.Show(Me)
        Else
            F.ShowDialog(Me)
        End If
        If Is_Save(21) Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Opens FrmQMA2 with T_NumRec set to 0 and New_Edit(21) set to True, and refreshes afterwards
    ''' under the same Is_Save(21) rule as edit.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim F As New FrmQMA2
        New_Edit(21) = True
        T_NumRec = 0
        Is_Save(21) = False
        If Users_Check(10) Then
            F.Show(Me)
        Else
            F.ShowDialog(Me)
        End If
        If Is_Save(21) Then
            Flex_Ref()
        End If

    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are shared values read by the printer class. The footer repeats the
        ' four summary labels in one line.
        Header = "* قائمة الفواتير المسددة *"
        Footer = TQty.Text & "    " & TotalOut.Text & "    " & TotalIn.Text & "    " & Total.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Get_Dates receives both date pickers and the table name, and the list is then refreshed
        ' with whatever dates they hold.
        Get_Dates(FDate.Value, TDate.Value, "ACC_D")
        Flex_Ref()
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' The grid itself is handed to the export dialog, so the export sees the current rows and
        ' columns.
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Builds report filters without the join: SWhere1 applies to ACC_D_E and SWhere2 to Stock_F.
    ''' Each table is loaded into DS on its own and passed to Print_Crystal as report 5.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        On Error Resume Next
        Dim SWhere1, SWhere2 As String
        SWhere1 = ""
        SWhere2 = ""
        If DatabaseType = DBType.SqlServer Then
            ' These are the same date, amount, text and flag rules as in Reading_Record, but with
            ' unqualified column names, because each query reads a single table.
            SWhere1 = " Where E_Date Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' And Amount <> 0"
        ElseIf DatabaseType = DBType.Access Then
            SWhere1 = " Where E_Date Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "# And Amount <> 0"
        ElseIf DatabaseType = DBType.MySQL Then
            SWhere1 = " Where E_Date Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' And Amount <> 0"
        End If
        ' NumDoc <> 0 appears only here, and this filter has no Is_SP condition.
        SWhere1 &= " And E_Code Like '%" & Safe_Text(SCode.Text) & "%' And Name Like '%" & Safe_Text(SName.Text) & "%' And SNumInv Like '%" & Safe_Text(SNumInv.Text) & "%' And (E_Note Like '%" & Safe_Text(Note.Text) & "%' Or Note Like '%" & Safe_Text(Note.Text) & "%') And Code = 2 And Type = 0 And NumDoc <> 0"
        If Not Users_CheckL(26) And DatabaseType = DBType.SqlServer Then SWhere1 &= " And SP = 'False'"
        If Not Users_CheckL(26) And DatabaseType <> DBType.SqlServer Then SWhere1 &= " And SP = False"
        If Not Users_CheckL(27) And DatabaseType = DBType.SqlServer Then SWhere1 &= " And Send = 'False'"
        If Not Users_CheckL(27) And DatabaseType <> DBType.SqlServer Then SWhere1 &= " And Send = False"
        If Not Users_CheckL(28) And DatabaseType = DBType.SqlServer Then SWhere1 &= " And Send = 'True'"
        If Not Users_CheckL(28) And DatabaseType <> DBType.SqlServer Then SWhere1 &= " And Send = True"
        If CheckBox1.Checked And DatabaseType = DBType.SqlServer Then SWhere1 &= " And Send = 'True'"
        If CheckBox1.Checked And DatabaseType <> DBType.SqlServer Then SWhere1 &= " And Send = True"
        If CheckBox2.Checked And DatabaseType = DBType.SqlServer Then SWhere1 &= " And Send = 'False'"
        If CheckBox2.Checked And DatabaseType <> DBType.SqlServer Then SWhere1 &= " And Send = False"
        If CheckBox5.Checked And DatabaseType = DBType.SqlServer Then SWhere1 &= " And SP = 'True'"
        If CheckBox5.Checked And DatabaseType <> DBType.SqlServer Then SWhere1 &= " And SP = True"
        ' The SalesMan, NoInv, document number, Note and CodeInv filters move to the Stock_F
        ' query, and here Note is matched only against Stock_F's own column.
        SWhere2 = " Where SalesMan Like '%" & Safe_Text(SalesMan.Text) & "%' And NoInv Like '%" & Safe_Text(NoInv.Text) & "%' And Stock_F.NumInv Like '%" & Safe_Text(SNumDoc.Text) & "%' And Note Like '%" & Safe_Text(Note.Text) & "%' And (CodeInv <= 2 Or CodeInv = 8)"
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''' SELECT
        Read_To_DataSet("SELECT * FROM ACC_D_E" & SWhere1, "ACC_D_E", DS)
        Read_To_DataSet("SELECT * FROM Stock_F" & SWhere2, "Stock_F", DS)
        ClassReportA.Print_Crystal(DS, 5, True)
        ' Clearing DS afterwards keeps the next report or delete from seeing these tables.
        DS.Clear()
    End Sub

    Private Sub NoInv_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        NoInv.SelectedIndexChanged, SalesMan.SelectedIndexChanged, SNumInv.SelectedIndexChanged
        ' Until Load sets Is_SP, selection changes while the lists are being filled do not trigger
        ' a query.
        If Not Is_SP Then Exit Sub
        Flex_Ref()
    End Sub

    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _
        SName.KeyDown, SNumDoc.KeyDown, FDate.KeyDown, TDate.KeyDown, SCode.KeyDown, Note.KeyDown, SalesMan.KeyDown
        ' Enter in any of these boxes or date pickers re-runs the search; every other key is
        ' ignored here.
        If Not e.KeyCode = Keys.Enter Then Exit Sub
        Flex_Ref()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox5.CheckedChanged
        ' Each tick change refreshes at once, and this handler does not check Is_SP.
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Enter opens the selected row in FrmQNA2, the same way P04 does.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If Not e.KeyCode = Keys.Enter Or DG.RowCount <= 0 Then Exit Sub
        ' Suppressing the key keeps the grid from moving to the next row, so CurrentRow is still
        ' the row on which Enter was pressed.
        e.SuppressKeyPress = True
        Dim F As New FrmQNA2
        New_Edit(21) = P04.Enabled
        Is_Save(21) = False
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        If Users_Check(10) Then
            F.Show(Me)
        Else
            F.ShowDialog(Me)
        End If
        If Is_Save(21) Then
            Flex_Ref()
        End If
    End Sub
End Class
