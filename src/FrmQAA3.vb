' Lists cheque entries from ACC_D_E whose cheque date falls in a chosen range, filtered by text
' boxes, and shows their count plus receipt and payment totals. Load and P07 set the range from
' the earliest and latest cheque dates in ACC_E, then call Flex_Ref. Flex_Ref takes its WHERE
' clause from Reading_Record, binds the text filters through Add_Params, loads the rows into DT
' for the grid and runs a second totals query over the same filtered rows. Get_Fields must run
' before a refresh, because its lists give the grid columns their captions and widths.
Imports MySql.Data.MySqlClient

Public Class FrmQAA3
    ''' <summary>
    ''' Holds the old GroupBox1 width during a resize and then the change in width, which every
    ''' dependent control is shifted or stretched by.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' Scratch dataset for the cheque-date lookup. It is cleared after each use so a later lookup
    ''' starts from an empty table.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' DataTable bound to DG. It is reused across refreshes, so Flex_Ref unbinds and clears it
    ''' before loading new rows.
    ''' </summary>
    Dim DT As New DataTable
    '==========================================
    Dim SWhere As String
    ''' <summary>
    ''' Column list spliced after NoInv into every SELECT and every totals subquery, and passed to
    ''' Read_Records with the same table number 12 that P08 uses.
    ''' </summary>
    Dim STable As String
    '==========================================
    Dim Is_SP As Boolean = False
    '==========================================
    Dim Width_List As New ListBox
    ''' <summary>
    ''' These four lists stay index-aligned, with one entry per grid column. Get_Fields refills them
    ''' together and Flex_Size_Caption reads them in step.
    ''' </summary>
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    '==========================================
    Private Sub Reading_Record(ByRef S1 As String)
        ' Builds the WHERE clause into S1 (Flex_Ref passes SWhere). CCode holds the cheque date as
        ' day/month/year text, so each engine converts it before comparing. For example,
        ' '05/03/2024' becomes 5 March 2024. FDate and TDate are both inclusive bounds.
        On Error Resume Next
        '------------------------------------------
        S1 = " Where [SNumInv] = ' Cheques'" & " And [Code] = 2 And [CCode] <> ''"
        '------------------------------------------
        If DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And convert(date, CCode, 103) >= '" & Format(FDate.Value, R_Date) & "' And convert(date, CCode, 103) <= '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            S1 = S1 & " And CDate([CCode]) >= #" & Format(FDate.Value, R_Date) & "# And CDate([CCode]) <= #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            S1 = S1 & " And STR_TO_DATE(CCode, '%d/%m/%Y') >= '" & Format(FDate.Value, R_Date) & "' And STR_TO_DATE(CCode, '%d/%m/%Y') <= '" & Format(TDate.Value, R_Date) & "'"
        End If
        '------------------------------------------
        S1 = S1 & " And E_Code Like @SCode And [Name] Like @SName And E_Note Like @E_Note And [Customer] Like @Customer"
        '-------------------------------------------------------------------
        If Val(NCustomer.Text) <> 0 Then
            S1 = S1 & " And [NCustomer] = " & Val(NCustomer.Text)
        End If
        '------------------------------------------
        If (Is_SP = False) Then
            ' Is_SP is set True in Load before the first Flex_Ref and is not reset anywhere else
            ' in this form. The Number = 0 filter therefore applies only to a refresh that runs
            ' before that point.
            S1 = S1 & " And [Number] = 0"
        End If
        '-------------------------------------------------------------------
        If DatabaseType = DBType.MySQL Then
            ' Only MySQL passes the finished clause through Replace_MySql. Its branch in Flex_Ref
            ' writes the rest of the SQL without bracketed names.
            S1 = Replace_MySql(S1)
        End If
        '-------------------------------------------------------------------
    End Sub
    '==========================================
    Private Sub Add_Params(ByVal Cmd As System.Data.Common.DbCommand)
        ' Works on any provider's command, so the SqlClient, OleDb and MySQL branches of Flex_Ref
        ' share it.
        Add_Param(Cmd, "@SCode", SCode.Text)
        Add_Param(Cmd, "@SName", SName.Text)
        Add_Param(Cmd, "@E_Note", E_Note.Text)
        Add_Param(Cmd, "@Customer", Customer.Text)
    End Sub
    Private Sub Add_Param(ByVal Cmd As System.Data.Common.DbCommand, ByVal PName As String, ByVal PValue As String)
        Dim P As System.Data.Common.DbParameter = Cmd.CreateParameter()
        P.ParameterName = PName
        ' Wraps the text as a contains pattern, so "Ali" becomes "%Ali%" and an empty box becomes
        ' "%%". Under standard SQL, rows whose column is NULL still fail the LIKE.
        P.Value = "%" & PValue & "%"
        Cmd.Parameters.Add(P)
    End Sub
    '==========================================
    Private Sub Get_Fields()
        ' Rebuilds the column metadata. NoInv is always selected first, so its entry is added
        ' ahead of the Read_Records rows to keep list positions matched to grid columns. It gets
        ' width "0" and empty captions.
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        '-------------------------------
        Field_List.Items.Add("NoInv")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        '-------------------------------
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 12)
        '-------------------------------
    End Sub
    '==========================================
    Private Sub Auto_Size()
        ' Loads the column metadata and then fits the form inside the main window with a 20-pixel
        ' margin. The resulting size change fires FrmQAA3_SizeChanged, which lays out the
        ' controls.
        On Error Resume Next
        '======================
        Get_Fields()
        '======================
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
        '======================
    End Sub
    ''' <summary>
    ''' Moves controls by the change in GroupBox1 width instead of by absolute positions. For
    ''' example, a GroupBox1 of 900 on a form resized to 1000 becomes 960, so Xi = 60 and each
    ''' listed control shifts or widens by 60.
    ''' </summary>
    Private Sub FrmQAA3_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        '======================
        Xi = GroupBox1.Width
        '======================
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        '======================
        DG.Width = DG.Width + Xi
        Label3.Left = Label3.Left + Xi
        FDate.Left = FDate.Left + Xi
        Label4.Left = Label4.Left + Xi
        TDate.Left = TDate.Left + Xi
        Label1.Left = Label1.Left + Xi
        SCode.Left = SCode.Left + Xi
        SName.Width = SName.Width + Xi
        Label24.Left = Label24.Left + Xi
        E_Note.Width = E_Note.Width + Xi
        '======================
        SubTotal.Width = SubTotal.Width + Xi
        '======================
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        '======================
        TQty.Width = SubTotal.Width / 3
        Daen.Width = SubTotal.Width / 3
        Maden.Width = SubTotal.Width / 3
        '==========================================
    End Sub
    '==========================================
    Private Sub S_Enabled()
        ' Print (P06) and export (P09) need both at least one grid row and permission 42. P08
        ' depends only on permission 0.
        On Error Resume Next
        '============================
        If DG.RowCount > 0 Then
            P06.Enabled = Users_CheckL(42)
            P09.Enabled = Users_CheckL(42)
        Else
            P06.Enabled = False
            P09.Enabled = False
        End If
        '============================ 
        P08.Enabled = Users_CheckL(0)
        '============================
    End Sub
    '==========================================
    Private Sub Flex_Ref()
        ' Errors are resumed, so the cursor is always reset at the end. A failed query is shown in
        ' a message and leaves the grid empty with zero totals.
        On Error Resume Next
        '-----------------------------------------
        Cursor = Cursors.WaitCursor
        '================================
        Reading_Record(SWhere)
        '================================
        DG.DataBindings.Clear()
        '---------------------------
        DG.DataMember = ""
        '---------------------------
        DG.ClearSelection()
        '---------------------------
        DG.DataSource = Nothing
        '---------------------------
        DT.Clear()
        '================================
        Err.Clear()
        ' Err.Clear just above means the Err.Number test after loading reports only a failure of
        ' this query. Group By collapses rows that are identical in all listed columns, and the
        ' order is by converted cheque date, then Customer.
        If DatabaseType = DBType.SqlServer Then
            '-------------------------------------
            GSQLCmd = New SqlClient.SqlCommand("SELECT [NoInv]," & " " & STable & " " & "FROM ACC_D_E" & SWhere & " Group By [NoInv], [Customer], [Ccode], [Ncustomer], [E_Code], [Name], [E_Note], [Money], [Rmoney], [SolM], [Date], [Ssend] Order By convert(date, CCode, 103), [Customer]", GSQLConnection)
            ' The same command object is reused for the totals query below by changing only
            ' CommandText. The parameters attached here therefore stay bound for it.
            Add_Params(GSQLCmd)
            GDR = GSQLCmd.ExecuteReader
            '----------------------------------------
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            S_Enabled()
            '----------------------------
        ElseIf DatabaseType = DBType.Access Then
            '-------------------------------------
            AccessCmd = New OleDb.OleDbCommand("SELECT [NoInv]," & " " & STable & " " & "FROM ACC_D_E" & SWhere & " Group By [NoInv], [Customer], [Ccode], [Ncustomer], [E_Code], [Name], [E_Note], [Money], [Rmoney], [SolM], [Date], [Ssend] Order By CDate([CCode]), [Customer]", AccessConnection)
            Add_Params(AccessCmd)
            AccessDR = AccessCmd.ExecuteReader
            '----------------------------------------
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            S_Enabled()
            '----------------------------
        ElseIf DatabaseType = DBType.MySQL Then
            '-------------------------------------
            MySQLCmd = New MySqlCommand("SELECT NoInv," & " " & STable & " " & "FROM ACC_D_E" & SWhere & " Group By NoInv, Customer, Ccode, Ncustomer, E_Code, Name, E_Note, Money, Rmoney, SolM, Date, Ssend Order By STR_TO_DATE(CCode, '%d/%m/%Y'), Customer", MySQLConnection)
            Add_Params(MySQLCmd)
            MyDR = MySQLCmd.ExecuteReader
            '----------------------------------------
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            S_Enabled()
            '----------------------------
        End If
        '-----------------------------------------
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        '-----------------------------------------
        If DG.RowCount > 0 Then
            ' Label reads "number of cheques", taken from the grid's row count.
            TQty.Text = "عدد الشيكات : " & DG.Rows.Count
            '-------------------------------------
            If DatabaseType = DBType.SqlServer Then
                '-----------------------------------------
                If Users_Check(33) = True Then
                    '-------------------------------------
                    GSQLCmd.CommandText = "Select Sum(CASE WHEN [NoInv] = 'إيصال قبض' THEN [NCustomer] * [SolM] ELSE 0 END) AS SMaden, Sum(CASE WHEN [NoInv] = 'إيصال دفع' THEN [NCustomer] * [SolM] ELSE 0 END) AS SDaen " & "From (SELECT [NoInv]," & " " & STable & " " & "FROM ACC_D_E" & SWhere & " Group By [NoInv], [Customer], [Ccode], [Ncustomer], [E_Code], [Name], [E_Note], [Money], [Rmoney], [SolM], [Date], [Ssend]) AS AA"
                Else
                    ' The totals subquery repeats the grid's SELECT and WHERE, so the sums cover
                    ' exactly the listed rows. Rows whose NoInv is 'إيصال قبض' add to receipts
                    ' (SMaden) and rows whose NoInv is 'إيصال دفع' add to payments (SDaen). With
                    ' Users_Check(33), each row contributes NCustomer * SolM; otherwise it
                    ' contributes NCustomer / SolM. For example, NCustomer 100 and SolM 4 give 400
                    ' or 25.
                    GSQLCmd.CommandText = "Select Sum(CASE WHEN [NoInv] = 'إيصال قبض' THEN [NCustomer] / [SolM] ELSE 0 END) AS SMaden, Sum(CASE WHEN [NoInv] = 'إيصال دفع' THEN [NCustomer] / [SolM] ELSE 0 END) AS SDaen " & "From (SELECT [NoInv]," & " " & STable & " " & "FROM ACC_D_E" & SWhere & " Group By [NoInv], [Customer], [Ccode], [Ncustomer], [E_Code], [Name], [E_Note], [Money], [Rmoney], [SolM], [Date], [Ssend]) AS AA"
                End If
                '------------------------------------------
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' The sums are rounded to Users_Digits places before display. The labels read
                ' "total receipts" and "total payments".
                Maden.Text = "مجموع المقبوضات : " & Math.Round(GDR.Item("SMaden"), Users_Digits)
                Daen.Text = "مجموع المدفوعات : " & Math.Round(GDR.Item("SDaen"), Users_Digits)
                '--------------------------------
                GDR.Close()
                '--------------------------------
            ElseIf DatabaseType = DBType.Access Then
                '-----------------------------------------
                If Users_Check(33) = True Then
                    '-------------------------------------
                    AccessCmd.CommandText = "Select Sum(IIF([NoInv] = 'إيصال قبض', [NCustomer] * [SolM], 0)) AS SMaden, Sum(IIF([NoInv] = 'إيصال دفع', [NCustomer] * [SolM], 0)) AS SDaen " & "From (SELECT [NoInv]," & " " & STable & " " & "FROM ACC_D_E" & SWhere & " Group By [NoInv], [Customer], [Ccode], [Ncustomer], [E_Code], [Name], [E_Note], [Money], [Rmoney], [SolM], [Date], [Ssend])"
                Else
                    ' Access version of the same totals, using IIF in place of CASE. Its derived
                    ' table needs no alias.
                    AccessCmd.CommandText = "Select Sum(IIF([NoInv] = 'إيصال قبض', [NCustomer] / [SolM], 0)) AS SMaden, Sum(IIF([NoInv] = 'إيصال دفع', [NCustomer] / [SolM], 0)) AS SDaen " & "From (SELECT [NoInv]," & " " & STable & " " & "FROM ACC_D_E" & SWhere & " Group By [NoInv], [Customer], [Ccode], [Ncustomer], [E_Code], [Name], [E_Note], [Money], [Rmoney], [SolM], [Date], [Ssend])"
                End If
                '------------------------------------------
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                Maden.Text = "مجموع المقبوضات : " & Math.Round(AccessDR.Item("SMaden"), Users_Digits)
                Daen.Text = "مجموع المدفوعات : " & Math.Round(AccessDR.Item("SDaen"), Users_Digits)
                '--------------------------------
                AccessDR.Close()
                '--------------------------------
            ElseIf DatabaseType = DBType.MySQL Then
                '-----------------------------------------
                If Users_Check(33) = True Then
                    '-------------------------------------
                    MySQLCmd.CommandText = "Select Sum(CASE WHEN NoInv = 'إيصال قبض' THEN NCustomer * SolM ELSE 0 END) AS SMaden, Sum(CASE WHEN NoInv = 'إيصال دفع' THEN NCustomer * SolM ELSE 0 END) AS SDaen " & "From (SELECT NoInv," & " " & STable & " " & "FROM ACC_D_E" & SWhere & " Group By NoInv, Customer, Ccode, Ncustomer, E_Code, Name, E_Note, Money, Rmoney, SolM, Date, Ssend) AS AA"
                Else
                    ' MySQL version of the same totals, with unbracketed names to match the MySQL
                    ' grid query.
                    MySQLCmd.CommandText = "Select Sum(CASE WHEN NoInv = 'إيصال قبض' THEN NCustomer / SolM ELSE 0 END) AS SMaden, Sum(CASE WHEN NoInv = 'إيصال دفع' THEN NCustomer / SolM ELSE 0 END) AS SDaen " & "From (SELECT NoInv," & " " & STable & " " & "FROM ACC_D_E" & SWhere & " Group By NoInv, Customer, Ccode, Ncustomer, E_Code, Name, E_Note, Money, Rmoney, SolM, Date, Ssend) AS AA"
                End If
                '------------------------------------------
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                Maden.Text = "مجموع المقبوضات : " & Math.Round(MyDR.Item("SMaden"), Users_Digits)
                Daen.Text = "مجموع المدفوعات : " & Math.Round(MyDR.Item("SDaen"), Users_Digits)
                '--------------------------------
                MyDR.Close()
                '--------------------------------
            End If
            '-------------------------------------
        Else
            ' With no rows, no totals query runs and all three labels show zero.
            TQty.Text = "عدد الشيكات : 0"
            Maden.Text = "مجموع المقبوضات : 0"
            Daen.Text = "مجموع المدفوعات : 0"
        End If
        '--------------------------------
        Cursor = Cursors.Default
        '--------------------------------
    End Sub
    '==========================================
    Private Sub DG_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        '----------------------
        DG.DefaultCellStyle.BackColor = Color.Cyan
        '----------------------
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub FrmQAA3_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the form and F5 reruns the current search.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Order matters here. Auto_Size runs while Is_SP is False, the date range is set before Is_SP
    ''' becomes True, and only then does the first refresh run.
    ''' </summary>
    Private Sub FrmQAA3_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        '------------------------------------
        Is_SP = False
        '------------------------------------
        Call Auto_Size()
        '================================
        If DatabaseType = DBType.SqlServer Then
            ' Reads cheque dates from ACC_E sorted ascending. The first and last rows then become
            ' the default range, so the opening view covers every cheque.
            Call Read_To_DataSet("SELECT convert(date, CCode, 103) AS SDate FROM ACC_E Where SNumInv = ' Cheques' And CCode <> '' Order By convert(date, CCode, 103)", "ACC_E", DS)
        ElseIf DatabaseType = DBType.Access Then
            Call Read_To_DataSet("SELECT CDate([CCode]) AS SDate FROM ACC_E Where SNumInv = ' Cheques' And CCode <> '' Order By CDate([CCode])", "ACC_E", DS)
        ElseIf DatabaseType = DBType.MySQL Then
            Call Read_To_DataSet("SELECT STR_TO_DATE(CCode, '%d/%m/%Y') AS SDate FROM ACC_E Where SNumInv = ' Cheques' And CCode <> '' Order By STR_TO_DATE(CCode, '%d/%m/%Y')", "ACC_E", DS)
        End If
        '================================
        If DS.Tables("ACC_E").Rows.Count > 0 Then
            ' The date comes back as text and is converted when assigned to the picker.
            FDate.Value = DS.Tables("ACC_E").Rows(0).Item("SDate").ToString
            TDate.Value = DS.Tables("ACC_E").Rows(DS.Tables("ACC_E").Rows.Count - 1).Item("SDate").ToString
        Else
            ' With no cheques, both bounds fall back to today.
            FDate.Value = Now().Date
            TDate.Value = Now().Date
        End If
        '================================
        DS.Clear()
        '================================
        Is_SP = True
        '================================
        Call Flex_Ref()
        '================================
    End Sub
    ''' <summary>
    ''' Drops the loaded rows when the form closes.
    ''' </summary>
    Private Sub FrmQAA3_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    '==========================================
    Private Sub P01_Click(sender As System.Object, e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P06_Click(sender As Object, e As EventArgs) Handles P06.Click
        ' The printout header reads "cheque list", and the footer joins the count and both totals
        ' as currently shown.
        Header = "* قائمة الشيكات *"
        Footer = TQty.Text & "    " & Maden.Text & "    " & Daen.Text
        '------------------------------------------
        Call ClassPrinterA.Print_DataGridView(DG)
        '------------------------------------------
    End Sub
    ''' <summary>
    ''' Resets the range to the full span of cheque dates, using the same lookup as Load, and
    ''' refreshes. The text filters are left as they are.
    ''' </summary>
    Private Sub P07_Click(sender As Object, e As EventArgs) Handles P07.Click
        On Error Resume Next
        '================================
        If DatabaseType = DBType.SqlServer Then
            Call Read_To_DataSet("SELECT convert(date, CCode, 103) AS SDate FROM ACC_E Where SNumInv = ' Cheques' And CCode <> '' Order By convert(date, CCode, 103)", "ACC_E", DS)
        ElseIf DatabaseType = DBType.Access Then
            Call Read_To_DataSet("SELECT CDate([CCode]) AS SDate FROM ACC_E Where SNumInv = ' Cheques' And CCode <> '' Order By CDate([CCode])", "ACC_E", DS)
        ElseIf DatabaseType = DBType.MySQL Then
            Call Read_To_DataSet("SELECT STR_TO_DATE(CCode, '%d/%m/%Y') AS SDate FROM ACC_E Where SNumInv = ' Cheques' And CCode <> '' Order By STR_TO_DATE(CCode, '%d/%m/%Y')", "ACC_E", DS)
        End If
        '================================
        If DS.Tables("ACC_E").Rows.Count > 0 Then
            FDate.Value = DS.Tables("ACC_E").Rows(0).Item("SDate").ToString
            TDate.Value = DS.Tables("ACC_E").Rows(DS.Tables("ACC_E").Rows.Count - 1).Item("SDate").ToString
        Else
            FDate.Value = Now().Date
            TDate.Value = Now().Date
        End If
        '================================
        DS.Clear()
        '================================
        Call Flex_Ref()
        '==========================================
    End Sub
    ''' <summary>
    ''' Opens the column setup dialog for table 12, the number Get_Fields passes to Read_Records.
    ''' The columns are rebuilt and the grid reloaded only when PassGo comes back True.
    ''' </summary>
    Private Sub P08_Click(sender As System.Object, e As System.EventArgs) Handles P08.Click
        '===========================================
        T_NumRec = 12
        '===========================================
        FrmFixedA.ShowDialog(Me)
        '===========================================
        If PassGo = True Then
            Call Get_Fields()
            Call Flex_Ref()
        End If
        '===========================================
    End Sub
    ''' <summary>
    ''' Hands the grid itself to the export dialog, so the export reflects the currently loaded
    ''' rows.
    ''' </summary>
    Private Sub P09_Click(sender As System.Object, e As System.EventArgs) Handles P09.Click
        '=============================================
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
        '=============================================
    End Sub
    '==========================================
    Private Sub SName_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown, SCode.KeyDown, FDate.KeyDown, TDate.KeyDown, E_Note.KeyDown, Customer.KeyDown, NCustomer.KeyDown
        ' Pressing Enter in any of the filter boxes or date pickers reruns the search with the
        ' current values.
        If e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    '==========================================
End Class
