''' <summary>
''' Lists the Stock_F records whose CodeInv is 7 in the grid DG, filtered by a date range, several
''' text filters, a Pay choice, Send/SP check boxes, the NoInv mode and an optional extra filter,
''' and shows their count and summed Total. Flex_Ref is the central path: Reading_Record builds
''' SWhere, the matching provider's reader fills DT, DT is bound to DG, and a Sum query with the
''' same clause fills STotal. Get_Fields must run before Flex_Ref, because it fills STable, the
''' column list the SELECT uses, and the caption and width lists. The buttons open FrmSNA42 to add
''' or edit records, delete or renumber records, print, export, or change the filter and columns,
''' and they pass data through shared globals such as T_NumRec, Is_Save(20), New_Edit(20) and
''' tNoInv. Is_SP stays False while Load fills the controls, so change events cannot query before
''' setup is finished.
''' </summary>
Public Class FrmSAA42

    ''' <summary>
    ''' SizeChanged first stores the old GroupBox1 width here, then the change in width, and moves
    ''' or widens the other controls by that amount.
    ''' </summary>
    Dim Xi As Integer

    ''' <summary>
    ''' Scratch set for one-record reads in P03 and the full read in P11; it is cleared after each
    ''' use.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Same table on every refresh: Flex_Ref clears it and reloads it, and DG is bound to it.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' False during Load, so the SelectedIndexChanged handlers and Flex_Ref return early; Load sets
    ''' it True just before the first refresh.
    ''' </summary>
    Dim Is_SP As Boolean = False

    ''' <summary>
    ''' These four lists stay parallel by index: field name, width, and two captions. Index 0 is
    ''' always Number with width 0, so grid column 0 holds the record number that P03, P04 and
    ''' DG_KeyDown read.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox

    Dim Caption2_List As New ListBox

    ''' <summary>
    ''' Extra SQL placed after SWhere. It is set from SFilter when FrmFilterA returns PassGo and
    ''' kept until it is replaced, even when NoInv changes.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' Rebuilt by Reading_Record on every Flex_Ref, then reused by the Sum queries in Flex_Ref and
    ''' P03 so the total matches the listed rows.
    ''' </summary>
    Dim SWhere As String
    ''' <summary>
    ''' Passed to Read_Records in Get_Fields and put after "[Number], " as the column list of the
    ''' SELECT.
    ''' </summary>
    Dim STable As String

    ''' <summary>
    ''' Doubles single quotes so typed text stays inside a quoted SQL literal, e.g. O'Hara becomes
    ''' O''Hara; for MySQL, backslashes are doubled as well, because MySQL treats them as escape
    ''' characters in string literals.
    ''' </summary>
    Private Function SqlText(ByVal S As String) As String
        SqlText = Replace(S, "'", "''")
        If DatabaseType = DBType.MySQL Then SqlText = Replace(SqlText, "\", "\\")
    End Function

    ''' <summary>
    ''' Builds the full WHERE clause into S1 (ByRef). Date literals use quotes for SQL Server and
    ''' MySQL and # delimiters for Access.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next


        If DatabaseType = DBType.SqlServer Then
            S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            S1 = " Where [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
        End If

        ' Each text filter becomes Like '%text%', so an empty box gives '%%', which matches any
        ' non-null value. The NumInv box matches either NumInv or NumOrder.
        S1 = S1 & " And [Name] Like '%" & SqlText(SName.Text) & "%' And [Note] Like '%" & SqlText(Note.Text) & "%' And [Customer] Like '%" & SqlText(Customer.Text) & "%' And [SalesMan] Like '%" & SqlText(SalesMan.Text) & "%' And ([NumInv] Like '%" & SqlText(NumInv.Text) & "%' Or [NumOrder] Like '%" & SqlText(NumInv.Text) & "%') And [CodeInv] = 7" & SSP(12)

        ' Accepts both the Arabic and the English stored Pay values; any other Pay text adds no
        ' condition.
        If Pay.Text = "صالحة" Then
            S1 = S1 & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "تالفة" Then
            S1 = S1 & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If

        ' NoInv is compared exactly, not with Like, so the two modes never mix.
        S1 = S1 & " And [NoInv] = '" & NoInv.Text & "'"

        ' Boolean literals are quoted for SQL Server and bare for the other providers. All
        ' conditions are joined with And, so a True and a False Send condition together return no
        ' rows.
        If Not Users_CheckL(127) And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'False'"
        If Not Users_CheckL(127) And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Send] = False"
        If Not Users_CheckL(128) And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'True'"
        If Not Users_CheckL(128) And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Send] = True"
        If CheckBox1.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'True'"
        If CheckBox1.Checked And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Send] = True"
        If CheckBox2.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'False'"
        If CheckBox2.Checked And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Send] = False"
        If CheckBox5.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [SP] = 'True'"
        If CheckBox5.Checked And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [SP] = True"

        If Not Is_SP Then S1 = S1 & " And [Number] = 0"

        ' Only the MySQL clause goes through Replace_MySql; the clause above is written with
        ' bracketed names.
        If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)

    End Sub

    ''' <summary>
    ''' Rebuilds the column lists and STable for the current NoInv mode: 17 for the first mode and
    ''' 23 for the other. P02 and P08 pass the same numbers through T_NumRec. The two labels are
    ''' also swapped to match the mode.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next

        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        If NoInv.Text = "تحميل" Then
            Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 17)
        Else
            Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 23)
        End If

        If NoInv.Text = "تحميل" Then
            Label3.Text = "مســتودع التحميل : "
            Label4.Text = "السيارة الشــاحنة : "
        Else
            Label3.Text = "السيارة الشــاحنة : "
            Label4.Text = "مســتودع التفــريغ : "
        End If

    End Sub

    ''' <summary>
    ''' Calls Get_Fields so STable and the lists are ready before Load's first Flex_Ref. It then
    ''' sizes the form from FrmMain, which raises SizeChanged and lays out the controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next

        Get_Fields()

        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40

        CheckBox5.Visible = Users_CheckL(126)

    End Sub

    ''' <summary>
    ''' Moves the right-side controls and widens the grid by the change in GroupBox1 width. For
    ''' example, old width 900 and new width 1100 give Xi = 200, so each label and box moves 200
    ''' right and DG, Note and SubTotal grow by 200.
    ''' </summary>
    Private Sub FrmSAA42_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next

        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi

        DG.Width = DG.Width + Xi
        Label8.Left = Label8.Left + Xi
        FDate.Left = FDate.Left + Xi
        Label7.Left = Label7.Left + Xi
        TDate.Left = TDate.Left + Xi
        Label6.Left = Label6.Left + Xi
        NoInv.Left = NoInv.Left + Xi
        Label3.Left = Label3.Left + Xi
        SName.Left = SName.Left + Xi
        Label4.Left = Label4.Left + Xi
        Customer.Left = Customer.Left + Xi
        Label5.Left = Label5.Left + Xi
        Note.Width = Note.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi

        ' The grid takes the height left after the tool strip, the filter box and the totals bar,
        ' with a 62 pixel margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        TQty.Width = SubTotal.Width / 3
        STotal.Width = SubTotal.Width / 3

    End Sub

    ''' <summary>
    ''' P05 (new) depends only on a permission. The row-dependent buttons are enabled by permission
    ''' only when DG has rows.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next

        P05.Enabled = Users_CheckL(123)
        If DG.RowCount > 0 Then
            P11.Enabled = Users_CheckL(0)
            P03.Enabled = Users_CheckL(124)
            P04.Enabled = Users_CheckL(122)
            P06.Enabled = Users_CheckL(125)
            P09.Enabled = Users_CheckL(125)
            P10.Enabled = Users_CheckL(125)
        Else
            P03.Enabled = False
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
            P11.Enabled = False
        End If
        ' Set after the If, so P08's final state depends only on Users_CheckL(0), whatever the row
        ' count.
        P08.Enabled = Users_CheckL(0)

    End Sub

    Private Sub Flex_Ref()
        On Error GoTo Flex_Ref_Error

        ' Stops queries during Load until every filter control has its starting value.
        If Not Is_SP Then Exit Sub

        Cursor = Cursors.WaitCursor

        Reading_Record(SWhere)

        ' The grid is detached before DT is cleared, so it does not react while the table is
        ' emptied and reloaded.
        DG.DataBindings.Clear()
        DG.DataMember = ""

        DG.ClearSelection()
        DG.DataSource = Nothing

        DT.Clear()

        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            ' Each provider branch follows the same order: load, bind, then close the reader
            ' before the Sum query below, which runs another ExecuteReader on the same command.
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By Date, NumB", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If

        ' Applies the widths and captions to the newly bound columns; this must follow the binding
        ' because the columns exist only after it.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

        If DG.RowCount > 0 Then
            TQty.Text = "عدد المذكرات : " & DG.Rows.Count

            If DatabaseType = DBType.SqlServer Then
                ' Uses the same SWhere and TSFilter as the SELECT, so STotal covers exactly the
                ' listed records.
                GSQLCmd.CommandText = "Select Sum([Total]) AS STotal From [Stock_F]" & SWhere & TSFilter
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                STotal.Text = "إجمالي المذكرات : " & Math.Round(GDR("STotal"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum([Total]) AS STotal From [Stock_F]" & SWhere & TSFilter
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                STotal.Text = "إجمالي المذكرات : " & Math.Round(AccessDR("STotal"), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(Total) AS STotal From Stock_F" & SWhere & TSFilter
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                STotal.Text = "إجمالي المذكرات : " & Math.Round(MyDR("STotal"), Users_Digits)
                MyDR.Close()
            End If
        Else
            TQty.Text = "عدد المذكرات : 0"
            STotal.Text = "إجمالي المذكرات : 0"
        End If

        Cursor = Cursors.Default

        Exit Sub

' Any error in the refresh restores the cursor and shows the message; the grid may be left
' unbound.
Flex_Ref_Error:
        Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)

    End Sub

    ''' <summary>
    ''' Runs for each cell being formatted and only resets the grid-wide alternating row colours.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Chartreuse
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub FrmSAA42_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Setup order matters: Is_SP is False while dates and combo lists are filled and NoInv gets
    ''' its first item, then Auto_Size builds the fields, and only then is Is_SP set True and the
    ''' list loaded.
    ''' </summary>
    Private Sub FrmSAA42_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Is_SP = False

        Get_Dates(FDate.Value, TDate.Value, "Stock_F")

        Read_Text_Where(SalesMan, "ACC_B", "Name", " Where [Allow] = 1")
        Read_Text_Where(SName, "Stock_F", "Name", " Where [CodeInv] = 7")
        Read_Text_Where(Customer, "Stock_F", "Customer", " Where [CodeInv] = 7")
        NoInv.Text = NoInv.Items(0)

        Auto_Size()

        TSFilter = ""

        Is_SP = True

        Flex_Ref()

    End Sub

    Private Sub FrmSAA42_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Tells FrmFilterA which layout (17 or 23) to filter through T_NumRec; only a PassGo result
    ''' replaces TSFilter and refreshes.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        If NoInv.Text = "تحميل" Then
            T_NumRec = 17
            FrmFilterA.ShowDialog(Me)
        Else
            T_NumRec = 23
            FrmFilterA.ShowDialog(Me)
        End If

        If PassGo Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation only when Users_Check(1) is set; a Yes reply is 6, the same value used
    ''' when the question is skipped. On Error Resume Next lets the loop go on after a failed row.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next

        If Users_Check(1) Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle)
        Else
            T_NumRec = 6
        End If

        If T_NumRec = 6 Then

            Cursor = Cursors.WaitCursor

            Open_Net()

            Dim DRow As DataGridViewRow

            For Each DRow In DG.SelectedRows

                ' T_NumRec now holds the record Number from hidden column 0, not the reply code.
                T_NumRec = DG.Item(0, DRow.Index).Value

                Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & T_NumRec, "Stock_F", DS)

                ' A record with CPay = -1 is kept and a warning shown, unless Users_CheckL(130)
                ' allows deleting it.
                If Val(DS.Tables("Stock_F").Rows(0).Item("CPay").ToString) = -1 And Not Users_CheckL(130) Then
                    MsgBox("لا تستطيع حذف المذكرة لأنها مصدّرة", MsgBoxStyle.Exclamation, STitle)
                    DS.Clear()
                Else
                    ' Item balances are removed before the record row is deleted, then the row is
                    ' dropped from the view so the grid updates without a full refresh.
                    RemoveTransferItemsBalance(T_NumRec)
                    Data_Delete("Stock_F", " Where [Number] = " & T_NumRec)
                    DS.Clear()

                    Application.DoEvents()

                    DT.DefaultView.Delete(DRow.Index)
                End If

            Next

            Cursor = Cursors.Default

            S_Enabled()

            Close_Net()

            ' Recounts and resums with the command objects left by the last Flex_Ref, so it relies
            ' on at least one earlier refresh.
            If DG.RowCount > 0 Then
                TQty.Text = "عدد المذكرات : " & DG.Rows.Count

                If DatabaseType = DBType.SqlServer Then
                    GSQLCmd.CommandText = "Select Sum([Total]) AS STotal From [Stock_F]" & SWhere & TSFilter
                    GDR = GSQLCmd.ExecuteReader
                    GDR.Read()
                    STotal.Text = "إجمالي المذكرات : " & Math.Round(GDR("STotal"), Users_Digits)
                    GDR.Close()
                ElseIf DatabaseType = DBType.Access Then
                    AccessCmd.CommandText = "Select Sum([Total]) AS STotal From [Stock_F]" & SWhere & TSFilter
                    AccessDR = AccessCmd.ExecuteReader
                    AccessDR.Read()
                    STotal.Text = "إجمالي المذكرات : " & Math.Round(AccessDR("STotal"), Users_Digits)
                    AccessDR.Close()
                ElseIf DatabaseType = DBType.MySQL Then
                    MySQLCmd.CommandText = "Select Sum(Total) AS STotal From Stock_F" & SWhere & TSFilter
                    MyDR = MySQLCmd.ExecuteReader
                    MyDR.Read()
                    STotal.Text = "إجمالي المذكرات : " & Math.Round(MyDR("STotal"), Users_Digits)
                    MyDR.Close()
                End If
            Else
                TQty.Text = "عدد المذكرات : 0"
                STotal.Text = "إجمالي المذكرات : 0"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Also handles a grid double-click. Before opening FrmSNA42 it sets the globals that form
    ''' reads: the record number from column 0, the mode text, and New_Edit(20) taken from
    ''' P04.Enabled.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next

        If DG.RowCount = 0 Then Exit Sub

        Dim NewFrm As New FrmSNA42
        Is_Save(20) = False
        tNoInv = NoInv.Text
        DG.Focus()
        New_Edit(20) = P04.Enabled
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        ' With Show (when Users_Check(10) is set) this method continues at once, so the refresh
        ' below runs only if Is_Save(20) is already True at that moment.
        If Users_Check(10) Then NewFrm.Show(Me) Else NewFrm.ShowDialog(Me)
        If Is_Save(20) Then Flex_Ref()

    End Sub

    ''' <summary>
    ''' Opens FrmSNA42 for a new record: T_NumRec = 0 and New_Edit(20) = True.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next

        Dim NewFrm As New FrmSNA42
        Is_Save(20) = False
        tNoInv = NoInv.Text
        New_Edit(20) = True
        T_NumRec = 0
        If Users_Check(10) Then NewFrm.Show(Me) Else NewFrm.ShowDialog(Me)
        If Is_Save(20) Then Flex_Ref()

    End Sub

    ''' <summary>
    ''' Header and Footer are set before the print call so the page shows the mode title and the
    ''' current count and total.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        If NoInv.Text = "تحميل" Then Header = "* قائمة مذكرات التحميل *" Else Header = "* قائمة مذكرات التفريغ *"
        Footer = TQty.Text & "    " & STotal.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub

    ''' <summary>
    ''' Resets the date range from Get_Dates and reloads.
    ''' </summary>
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Column layout changes can add or remove fields, so a PassGo result rebuilds STable through
    ''' Get_Fields before refreshing.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        If NoInv.Text = "تحميل" Then
            T_NumRec = 17
            FrmFixedA.ShowDialog(Me)
        Else
            T_NumRec = 23
            FrmFixedA.ShowDialog(Me)
        End If

        If PassGo Then
            Get_Fields()
            Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Renumbers every CodeInv 7 record, not just the listed ones, in Date then NumB order: NumB
    ''' becomes 1, 2, 3 and so on. When Users_Check(4) is set, NumInv is rebuilt from year, part and
    ''' J; otherwise the existing NumInv is written back.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error GoTo Renum_Err

        Dim sInvNum As String = ""

        If MsgBox(LMessage(19), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then

            Cursor = Cursors.WaitCursor

            Open_Net()

            Dim J As Integer = 1

            Read_To_DataSet("SELECT * FROM [Stock_F] Where [CodeInv] = 7 Order By [Date], [NumB]", "Stock_F", DS)

            For I = 0 To DS.Tables("Stock_F").Rows.Count - 1
                If Users_Check(4) Then
                    If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit <> "" Then
                        ' With year 5, part A, digit format "000" and J = 7, this gives "5A007".
                        ' Without a digit format, J is appended as is, giving "5A7".
                        sInvNum = Users_ACC_T_Year & Users_ACC_T_Part & J.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf Users_ACC_T_Year = 0 And tUsers_ACC_T_InvDigit <> "" Then
                        sInvNum = Users_ACC_T_Part & J.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit = "" Then
                        sInvNum = Users_ACC_T_Year & Users_ACC_T_Part & J
                    Else
                        sInvNum = Users_ACC_T_Part & J
                    End If
                Else
                    sInvNum = DS.Tables("Stock_F").Rows(I).Item("NumInv").ToString
                End If

                T_NumRec = DS.Tables("Stock_F").Rows(I).Item("Number").ToString
                Data_UpDate("Stock_F", "[NumB] = " & J & ", [NumInv] = '" & sInvNum & "'", " Where [Number] = " & T_NumRec)
                Application.DoEvents()

                J = J + 1
            Next I

            DS.Clear()

            Flex_Ref()

            Close_Net()

            Cursor = Cursors.Default
        End If
        Exit Sub
' On failure, clears the scratch set, closes the connection and restores the cursor before showing
' the error.
Renum_Err:
        DS.Clear() : Close_Net() : Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub

    ''' <summary>
    ''' The two NoInv modes use different column layouts, so the fields are rebuilt before the
    ''' reload.
    ''' </summary>
    Private Sub NoInv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoInv.SelectedIndexChanged
        If Is_SP = False Then Exit Sub
        Get_Fields()
        Flex_Ref()
    End Sub

    Private Sub SName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SName.SelectedIndexChanged, Pay.SelectedIndexChanged, SalesMan.SelectedIndexChanged, Customer.SelectedIndexChanged
        If Is_SP = False Then Exit Sub
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Typed filters apply only when Enter is pressed, not on every keystroke.
    ''' </summary>
    Private Sub Note_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown, Note.KeyDown, FDate.KeyDown, TDate.KeyDown, NumInv.KeyDown, Pay.KeyDown, SalesMan.KeyDown, Customer.KeyDown, NoInv.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' This has no Is_SP check of its own; Flex_Ref's guard covers check changes made during Load.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox5.CheckedChanged
        Flex_Ref()
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next

        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Suppressing the key stops the grid from moving to the next row, so CurrentRow is
            ' still the row the user chose.
            e.SuppressKeyPress = True
            Dim NewFrm As New FrmSNA42
            New_Edit(20) = P04.Enabled
            Is_Save(20) = False
            tNoInv = NoInv.Text
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            If Users_Check(10) Then NewFrm.Show(Me) Else NewFrm.ShowDialog(Me)
            If Is_Save(20) Then Flex_Ref()
        End If

    End Sub

End Class
