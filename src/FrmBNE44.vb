' Shows a product statement: two grids bound to temporary tables whose names arrive in shared
' variables, plus totals for purchases, sales, profit and profit ratio built from aggregate SQL.
' On load, shared header values are copied into labels, the form is sized, and Flex_Ref fills both
' grids and the totals. The filter (P02) and column settings (P08) dialogs re-run Flex_Ref. Enter
' or a double-click on a DG row opens a document form chosen from that row's last two columns and
' column 22. Print, export and report act on whichever grid was clicked last, and closing the form
' drops the temporary tables.
Imports ADODB

Public Class FrmBNE44

    ''' <summary>
    ''' 0 when DG was clicked last and 1 when OldDG was; P06, P09 and P12 use it to pick the grid or
    ''' table. It starts at 0, so DG is the default.
    ''' </summary>
    Dim Index As Byte = 0

    ''' <summary>
    ''' DataSet1 holds both grid tables, keyed by TableName and TableName1; DataSet2 receives the
    ''' main totals query and DataSet3 the correction-items breakdown.
    ''' </summary>
    Dim DataSet1 As New DataSet()
    Dim DataSet2 As New DataSet()
    Dim DataSet3 As New DataSet()

    ''' <summary>
    ''' Copied from TTi and TTi1 on load; Flex_Ref reads these tables through TempCon, and
    ''' FormClosing drops them from Temp.mdb.
    ''' </summary>
    Dim TableName As String = ""
    Dim TableName1 As String = ""

    Dim i As Integer
    ''' <summary>
    ''' Scratch value: SizeChanged uses it to hold the change in GroupBox1 width.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' Keeps T_NumRec as it was at load. P04 restores it before opening FrmANE6 because P02, P08
    ''' and Open_Form overwrite T_NumRec.
    ''' </summary>
    Dim NumCode As Integer

    ''' <summary>
    ''' Hidden list boxes used as parallel lists: item k of Field_List, Width_List, Caption1_List
    ''' and Caption2_List all describe the same column. Get_Fields builds them and Flex_Size_Caption
    ''' consumes them.
    ''' </summary>
    Dim Width_List As New ListBox()
    Dim Field_List As New ListBox()

    ''' <summary>
    ''' Appended directly after "Where [Number] &gt; 0" in every query, so it must be empty or start
    ''' with a connective such as " And". It takes SFilter after the filter dialog succeeds.
    ''' </summary>
    Dim TSFilter As String

    ''' <summary>
    ''' Spliced into the SELECT lists of Flex_Ref between [Number] and [NumInv], and passed to
    ''' Read_Records by Get_Fields.
    ''' </summary>
    Dim STable As String
    Dim LastCol As Integer
    Dim LastRow As Integer

    Dim Caption1_List As New ListBox()
    Dim Caption2_List As New ListBox()

    ''' <summary>
    ''' Reassigned with a new adapter for each query in Flex_Ref.
    ''' </summary>
    Dim DataRc As New OleDb.OleDbDataAdapter()

    ''' <summary>
    ''' Suffix 1 and 2 hold the first and second part of each total: quantities in (Qn) and out
    ''' (Qt), values in (Sn) and out (St), and SolRet sums (SR). In grouped mode they come from the
    ''' first two [Type] rows plus the correction split; otherwise Qn2 and Qt2 hold Serial sums.
    ''' </summary>
    Dim Qn1, Qn2, Qt1, Qt2 As Double
    Dim Sn1, Sn2, St1, St2 As Double
    Dim SR1, SR2 As Double

    ''' <summary>
    ''' Rebuilds the four parallel lists. [Number] goes first, then whatever Read_Records appends
    ''' for code 129, then NumInv and CodeInv, all three with width 0. This makes NumInv and CodeInv
    ''' the last two columns, which Open_Form reads by position. The loop then zeroes the width of
    ''' flagged columns, hiding them while still querying their data.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next

        Field_List.Items.Clear()
        Width_List.Items.Clear()

        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Field_List.Items.Add("Number") : Width_List.Items.Add("0")
        Caption1_List.Items.Add("") : Caption2_List.Items.Add("")

        Call Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 129)

        Field_List.Items.Add("NumInv") : Width_List.Items.Add("0")
        Caption1_List.Items.Add("") : Caption2_List.Items.Add("")

        Field_List.Items.Add("CodeInv") : Width_List.Items.Add("0")
        Caption1_List.Items.Add("") : Caption2_List.Items.Add("")

        ' Each column whose Checks flag is off gets width 0. For example, with Checks(2) false
        ' both Uprice and Total are hidden.
        For i = 0 To Field_List.Items.Count - 1
            Select Case Field_List.Items(i)
                Case "SolRet"
                    ' SolRet needs both Checks(1) and Users_CheckL(0); either one being false
                    ' hides it.
                    If Not Checks(1) Or Not Users_CheckL(0) Then
                        Width_List.Items(i) = 0
                    End If
                Case "Uprice", "Total"
                    If Not Checks(2) Then
                        Width_List.Items(i) = 0
                    End If
                Case "Note"
                    If Not Checks(3) Then
                        Width_List.Items(i) = 0
                    End If
                Case "VAT", "Discount"
                    If Not Checks(4) Then
                        Width_List.Items(i) = 0
                    End If
                Case "Serial"
                    If Not Checks(5) Then
                        Width_List.Items(i) = 0
                    End If
                Case "Stock"
                    If Not Checks(6) Then
                        Width_List.Items(i) = 0
                    End If
                Case "Color", "Mensure"
                    If Not Checks(7) Then
                        Width_List.Items(i) = 0
                    End If
                    If Not Checks(7) Then
                        Width_List.Items(i) = 0
                    End If
                Case "Rased2"
                    If Not Checks(8) Then
                        Width_List.Items(i) = 0
                    End If
                Case "SalesMan"
                    If Not Checks(10) Then
                        Width_List.Items(i) = 0
                    End If
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the field lists, then places the form at 20,20 and sizes it 40 pixels smaller than
    ''' FrmMain's toolbar width and FrmMain's height. Changing Width and Height raises SizeChanged,
    ''' which lays out the controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next

        Call Get_Fields()

        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    Private Sub FrmBNE44_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next

        ' Records the old width so that, after GroupBox1 is set to Me.Width - 40, Xi becomes the
        ' change. For example, 800 going to 1000 gives Xi = 200: both grids grow by 200 and AMoney
        ' moves 200 to the right.
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi

        DG.Width = DG.Width + Xi
        OldDG.Width = OldDG.Width + Xi
        AMoney.Left = AMoney.Left + Xi
        SubTotal.Width = SubTotal.Width + Xi

        ' With OldDG shown, DG sits just below it and takes the height that is left, minus 72;
        ' otherwise the margin is 62.
        If OldDG.Visible Then
            DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - OldDG.Height - 72
            DG.Top = OldDG.Top + OldDG.Height + 10
        Else
            DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        End If

        ' The six total labels each take a sixth of SubTotal's width; for example, 1200 gives 200
        ' each, and the Double result is rounded to the Integer width.
        TQtyIn.Width = SubTotal.Width / 6
        TQtyOut.Width = SubTotal.Width / 6

        SumIn.Width = SubTotal.Width / 6
        SumOut.Width = SubTotal.Width / 6

        SumRet.Width = SubTotal.Width / 6
        NH.Width = SubTotal.Width / 6

    End Sub
    ''' <summary>
    ''' P04, P06, P09 and P12 are enabled only when DG has rows and the matching Users_CheckL entry
    ''' allows it.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next

        If DG.RowCount > 0 Then
            P04.Enabled = Users_CheckL(12)
            P06.Enabled = Users_CheckL(162)
            P09.Enabled = Users_CheckL(162)
            P12.Enabled = Users_CheckL(162)
        Else
            P04.Enabled = False
            P12.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
        End If
        ' Set after the If, so P08 depends only on Users_CheckL(0) and the False in the empty
        ' branch is overridden.
        P08.Enabled = Users_CheckL(0)

        NH.Visible = Users_CheckL(0)
        SumRet.Visible = Users_CheckL(0)
    End Sub
    ''' <summary>
    ''' Reloads both grids and the totals through TempCon, which is opened here and closed at the
    ''' end. Under On Error Resume Next, a failing step is skipped and the Close still runs.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next

        Me.Cursor = Cursors.WaitCursor

        DataSet1.Clear()
        TempCon.Open()

        ' OldDG reads TableName1 with the same column list and filter as DG. It is detached first
        ' and then rebound to the refilled table, so Flex_Size_Caption works on columns that match
        ' the current STable list.
        If OldDG.Visible Then
            OldDG.DataBindings.Clear()
            OldDG.DataMember = ""
            OldDG.ClearSelection()
            OldDG.DataSource = Nothing
            DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], " & STable & ", [NumInv], [CodeInv] FROM [" & TableName1 & "] Where [Number] > 0" & TSFilter & " Order By [Number]", TempCon)
            DataRc.Fill(DataSet1, TableName1)
            OldDG.DataSource = DataSet1
            OldDG.DataMember = TableName1
            Call Flex_Size_Caption(OldDG, Field_List, Caption2_List, Width_List)
            ' Unless Users_Check(11) holds, column 16 of the SELECT result is displayed at
            ' position 4.
            If Not Users_Check(11) Then OldDG.Columns(16).DisplayIndex = 4
        End If

        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing

        DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], " & STable & ", [NumInv], [CodeInv] FROM [" & TableName & "] Where [Number] > 0" & TSFilter & " Order By [Number]", TempCon)
        DataRc.Fill(DataSet1, TableName)
        DG.DataSource = DataSet1
        DG.DataMember = TableName

        Call S_Enabled()
        Call Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If Not Users_Check(11) Then DG.Columns(16).DisplayIndex = 4

        ' Reset to zero first, because the totals are computed only when DG has rows.
        TQtyIn.Text = "Total Purchases : 0"
        SumIn.Text = "Purchases Value : 0"
        TQtyOut.Text = "Total Sales : 0"
        SumOut.Text = "Sales Value : 0"
        SumRet.Text = "Profit Value : 0"
        NH.Text = "Profit Ratio : 0"

        If DG.RowCount > 0 Then

            ' Users_Check(11) groups by [Type], giving one row per type and leaving out
            ' 'Correction Items' rows, which are summed separately below; the other branch returns
            ' one row and adds Serial sums. Users_Check(33) multiplies Total and SolRet by SolM;
            ' otherwise they are divided. TotalIn sums rows with QtyOut = 0 and TotalOut sums rows
            ' with QtyIn = 0, both skipping CodeInv 7.
            If Users_Check(11) Then
                If Users_Check(33) Then
                    DataRc = New OleDb.OleDbDataAdapter("Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([SolRet] * [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0 And CodeInv <> 7, [Total] * [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [Total] * [SolM], 0)) AS TotalOut, [Type] From [" & TableName & "] Where [Number] > 0" & TSFilter & " And [NoInv] <> 'Correction Items' Group By [Type]", TempCon)
                Else
                    DataRc = New OleDb.OleDbDataAdapter("Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([SolRet] / [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0 And CodeInv <> 7, [Total] / [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [Total] / [SolM], 0)) AS TotalOut, [Type] From [" & TableName & "] Where [Number] > 0" & TSFilter & " And [NoInv] <> 'Correction Items' Group By [Type]", TempCon)
                End If
            Else
                If Users_Check(33) Then
                    DataRc = New OleDb.OleDbDataAdapter("Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum(IIf ([QtyOut] = 0, Val([Serial]), 0)) AS SerialIn, Sum(IIf ([QtyIn] = 0, Val([Serial]), 0)) AS SerialOut, Sum([SolRet] * [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0  And CodeInv <> 7, [Total] * [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [Total] * [SolM], 0)) AS TotalOut From [" & TableName & "] Where [Number] > 0" & TSFilter, TempCon)
                Else
                    DataRc = New OleDb.OleDbDataAdapter("Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum(IIf ([QtyOut] = 0, Val([Serial]), 0)) AS SerialIn, Sum(IIf ([QtyIn] = 0, Val([Serial]), 0)) AS SerialOut, Sum([SolRet] / [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0 And CodeInv <> 7, [Total] / [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [Total] / [SolM], 0)) AS TotalOut From [" & TableName & "] Where [Number] > 0" & TSFilter, TempCon)
                End If
            End If

            DataRc.Fill(DataSet2, TableName)

            If Users_Check(11) Then
                If Users_Check(33) Then
                    ' Splits each correction row by direction. Take QtyIn 3, QtyOut 5, Total 10,
                    ' SolM 2 in multiply mode: SQtyIn1 gains 3, SQtyOut2 gains 5, TotalIn1 gains
                    ' 20 and TotalOut2 gains 20.
                    DataRc = New OleDb.OleDbDataAdapter("Select Sum(IIf ([QtyOut] > [QtyIn], [QtyIn], 0)) AS SQtyIn1, Sum(IIf ([QtyOut] > [QtyIn], 0, [QtyIn])) AS SQtyIn2, Sum(IIf ([QtyOut] < [QtyIn], [QtyOut], 0)) AS SQtyOut1, Sum(IIf ([QtyOut] < [QtyIn], 0, [QtyOut])) AS SQtyOut2, Sum(IIf ([QtyOut] > [QtyIn], [Total] * [SolM], 0)) AS TotalIn1, Sum(IIf ([QtyOut] > [QtyIn], 0, [Total] * [SolM])) AS TotalIn2, Sum(IIf ([QtyOut] < [QtyIn], [Total] * [SolM], 0)) AS TotalOut1, Sum(IIf ([QtyOut] < [QtyIn], 0, [Total] * [SolM])) AS TotalOut2 From [" & TableName & "] Where [Number] > 0" & TSFilter & " And [NoInv] = 'Correction Items'", TempCon)
                Else
                    DataRc = New OleDb.OleDbDataAdapter("Select Sum(IIf ([QtyOut] > [QtyIn], [QtyIn], 0)) AS SQtyIn1, Sum(IIf ([QtyOut] > [QtyIn], 0, [QtyIn])) AS SQtyIn2, Sum(IIf ([QtyOut] < [QtyIn], [QtyOut], 0)) AS SQtyOut1, Sum(IIf ([QtyOut] < [QtyIn], 0, [QtyOut])) AS SQtyOut2, Sum(IIf ([QtyOut] > [QtyIn], [Total] / [SolM], 0)) AS TotalIn1, Sum(IIf ([QtyOut] > [QtyIn], 0, [Total] / [SolM])) AS TotalIn2, Sum(IIf ([QtyOut] < [QtyIn], [Total] / [SolM], 0)) AS TotalOut1, Sum(IIf ([QtyOut] < [QtyIn], 0, [Total] / [SolM])) AS TotalOut2 From [" & TableName & "] Where [Number] > 0" & TSFilter & " And [NoInv] = 'Correction Items'", TempCon)
                End If

                DataRc.Fill(DataSet3, TableName)
            End If

            ' These are form fields, so they are zeroed on every refresh to stop the last
            ' refresh's figures carrying over.
            Qn1 = 0
            Qn2 = 0
            Qt1 = 0
            Qt2 = 0

            Sn1 = 0
            Sn2 = 0
            St1 = 0
            St2 = 0
            SR1 = 0

            SR2 = 0

            ' Row 0 of the result feeds the suffix-1 totals and row 1 feeds suffix 2; any further
            ' rows are ignored. Each value is read through Val of its text and rounded to
            ' Users_Digits.
            If DataSet2.Tables(TableName).Rows.Count > 0 Then
                Qn1 = Val(DataSet2.Tables(TableName).Rows(0).Item("SQtyIn").ToString)
                Qn1 = Math.Round(Qn1, Users_Digits)
                Qt1 = Val(DataSet2.Tables(TableName).Rows(0).Item("SQtyOut").ToString)
                Qt1 = Math.Round(Qt1, Users_Digits)

                Sn1 = Val(DataSet2.Tables(TableName).Rows(0).Item("TotalIn").ToString)
                Sn1 = Math.Round(Sn1, Users_Digits)
                St1 = Val(DataSet2.Tables(TableName).Rows(0).Item("TotalOut").ToString)
                St1 = Math.Round(St1, Users_Digits)

                SR1 = Val(DataSet2.Tables(TableName).Rows(0).Item("SumRet").ToString)
                SR1 = Math.Round(SR1, Users_Digits)
            End If

            If DataSet2.Tables(TableName).Rows.Count > 1 Then
                Qn2 = Val(DataSet2.Tables(TableName).Rows(1).Item("SQtyIn").ToString)
                Qn2 = Math.Round(Qn2, Users_Digits)
                Qt2 = Val(DataSet2.Tables(TableName).Rows(1).Item("SQtyOut").ToString)
                Qt2 = Math.Round(Qt2, Users_Digits)

                Sn2 = Val(DataSet2.Tables(TableName).Rows(1).Item("TotalIn").ToString)
                Sn2 = Math.Round(Sn2, Users_Digits)
                St2 = Val(DataSet2.Tables(TableName).Rows(1).Item("TotalOut").ToString)
                St2 = Math.Round(St2, Users_Digits)

                SR2 = Val(DataSet2.Tables(TableName).Rows(1).Item("SumRet").ToString)
                SR2 = Math.Round(SR2, Users_Digits)
            End If

            ' In grouped mode, the "1" parts of the correction split are added to the row-0 totals
            ' and the "2" parts to the row-1 totals. Otherwise Qn2 and Qt2 are replaced by the
            ' Serial sums of the single row.
            If Users_Check(11) Then
                If DataSet3.Tables(TableName).Rows.Count > 0 Then
                    Qn1 = Math.Round(Qn1 + Val(DataSet3.Tables(TableName).Rows(0).Item("SQtyIn1").ToString), Users_Digits)
                    Qt1 = Math.Round(Qt1 + Val(DataSet3.Tables(TableName).Rows(0).Item("SQtyOut1").ToString), Users_Digits)
                    Sn1 = Math.Round(Sn1 + Val(DataSet3.Tables(TableName).Rows(0).Item("TotalIn1").ToString), Users_Digits)
                    St1 = Math.Round(St1 + Val(DataSet3.Tables(TableName).Rows(0).Item("TotalOut1").ToString), Users_Digits)

                    Qn2 = Math.Round(Qn2 + Val(DataSet3.Tables(TableName).Rows(0).Item("SQtyIn2").ToString), Users_Digits)
                    Qt2 = Math.Round(Qt2 + Val(DataSet3.Tables(TableName).Rows(0).Item("SQtyOut2").ToString), Users_Digits)
                    Sn2 = Math.Round(Sn2 + Val(DataSet3.Tables(TableName).Rows(0).Item("TotalIn2").ToString), Users_Digits)
                    St2 = Math.Round(St2 + Val(DataSet3.Tables(TableName).Rows(0).Item("TotalOut2").ToString), Users_Digits)
                End If
            Else
                Qn2 = Math.Round(Val(DataSet2.Tables(TableName).Rows(0).Item("SerialIn").ToString), Users_Digits)
                Qt2 = Math.Round(Val(DataSet2.Tables(TableName).Rows(0).Item("SerialOut").ToString), Users_Digits)
            End If

            ' The second part is shown only when it is not zero; for example, Qn1 = 12 and Qn2 = 4
            ' display "Total Purchases : 12/4".
            If Qn2 = 0 And Qt2 = 0 Then
                TQtyIn.Text = "Total Purchases : " & Qn1
                TQtyOut.Text = "Total Sales : " & Qt1
            Else
                TQtyIn.Text = "Total Purchases : " & Qn1 & "/" & Qn2
                TQtyOut.Text = "Total Sales : " & Qt1 & "/" & Qt2
            End If

            SumIn.Text = "Purchases Value : " & Format(Math.Round(Sn1 + Sn2, Users_Digits), "0.00")
            SumOut.Text = "Sales Value : " & Format(Math.Round(St1 + St2, Users_Digits), "0.00")

            SumRet.Text = "Profit Value : " & Format(Math.Round(SR1 + SR2, Users_Digits), "0.00")

            ' Ratio = (sales / (sales - profit) - 1) * 100. Sales of 1200 with profit of 200 give
            ' 1200 / 1000 = 1.2, so 20 %. When the divisor is zero the label keeps its reset text.
            If Not St1 + St2 - (SR1 + SR2) = 0 Then
                NH.Text = "Profit Ratio : " & Math.Round((((St1 + St2) / (St1 + St2 - (SR1 + SR2))) - 1) * 100, Users_Digits) & " %"
            End If

            ' Fill adds rows to an existing table, so these are emptied to keep the next refresh
            ' from reading stale rows 0 and 1.
            DataSet2.Clear()
            DataSet3.Clear()
        End If

        TempCon.Close()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Escape closes the form and F5 reloads it, the same as P01 and P07.
    ''' </summary>
    Private Sub FrmBNE44_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Order matters here. OldDG's visibility is set before Auto_Size because the layout branches
    ''' on it, and the table names and NumCode are captured before Flex_Ref reads them.
    ''' </summary>
    Private Sub FrmBNE44_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        NameI.Text = NameI.Text & tGroup & " - " & tCode & " - " & tName
        SMoney.Text = SMoney.Text & tCodeR
        AMoney.Text = AMoney.Text & tMoney
        SName.Text = SName.Text & tColor
        Customer.Text = Customer.Text & tMensure

        OldDG.Visible = Checks(19)

        TSFilter = ""
        Call Auto_Size()

        TableName = TTi
        TableName1 = TTi1

        ' Captured now because P02, P08 and Open_Form later overwrite T_NumRec.
        NumCode = T_NumRec

        Call Flex_Ref()
        Me.Text = "Product Statement - From " & F_Date & " To " & T_Date
    End Sub
    ''' <summary>
    ''' Reopens dbTemp on Temp.mdb and drops the grid tables, so they exist only while this form is
    ''' open. dbTemp is closed first if it is already open, because ADO will not open a connection
    ''' that is already open.
    ''' </summary>
    Private Sub FrmBNE44_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If dbTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
            dbTemp.Close()
        End If

        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")

        dbTemp.Execute("Drop table [" & TableName & "]")
        ' Dropped only under the same condition in which Flex_Ref reads TableName1.
        If OldDG.Visible Then dbTemp.Execute("Drop table [" & TableName1 & "]")
        dbTemp.Close()

        DataSet1.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Sets T_NumRec to 129, the same code Get_Fields passes to Read_Records, before showing the
    ''' filter dialog. Only when PassGo is set does SFilter become the active filter, followed by a
    ''' reload.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 129
        FrmFilterE.ShowDialog(Me)

        If PassGo Then
            TSFilter = SFilter
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Opens FrmANE6 with T_NumRec restored from NumCode and New_Edit(3) taken from P04's enabled
    ''' state. Users_Check(10) chooses between a modeless and a modal form.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next

        Dim Form1 As New FrmANE6

        New_Edit(3) = P04.Enabled

        GSearch(1) = ""

        Is_Save(3) = False
        T_NumRec = NumCode

        If Users_Check(10) Then
            Form1.Show(Me)
        Else
            Form1.ShowDialog(Me)
        End If
    End Sub
    ''' <summary>
    ''' Prints the grid chosen by Index. Only DG gets the totals footer, because the totals are
    ''' computed from TableName.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "Statement For " & NameI.Text & " - From " & F_Date & " To " & T_Date
        If Index = 0 Then
            Footer = TQtyIn.Text & "    " & SumIn.Text & "    " & TQtyOut.Text & "    " & SumOut.Text & "    " & SumRet.Text & "    " & NH.Text
            Call ClassPrinterE.Print_DataGridView(DG)
        ElseIf Index = 1 Then
            Footer = ""
            Call ClassPrinterE.Print_DataGridView(OldDG)
        End If
    End Sub
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' After FrmFixedE reports PassGo, Get_Fields rebuilds the widths and captions before Flex_Ref
    ''' rebinds, so the new settings apply to the fresh columns.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 129
        FrmFixedE.ShowDialog(Me)
        If PassGo Then
            Call Get_Fields()
            Call Flex_Ref()
        End If
    End Sub
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        If Index = 0 Then
            ExpExcelE.DG = DG
            ExpExcelE.ShowDialog(Me)
        ElseIf Index = 1 Then
            ExpExcelE.DG = OldDG
            ExpExcelE.ShowDialog(Me)
        End If
    End Sub
    ''' <summary>
    ''' Builds report data in Report.mdb: it empties Save and FrmIN24, writes one Save row of header
    ''' and total texts, and copies the filtered rows of the grid selected by Index into FrmIN24.
    ''' Both tables are then loaded into DataReportSet for Print_Crystal with code 166.
    ''' </summary>
    Private Sub P12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P12.Click
        On Error Resume Next

        Dim RecReport As New ADODB.Recordset()

        If dbTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
            dbTemp.Close()
        End If
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")

        dbTemp.Execute("Delete * From [Save]")
        dbTemp.Execute("Delete * From FrmIN24")

        ' The Save row is written only when Open_Rec returns 0.
        If Open_Rec(dbTemp, RecReport, "Select * From [Save]") = 0 Then
            RecReport.AddNew()

            RecReport.Fields("FDate").Value = F_Date
            RecReport.Fields("TDate").Value = T_Date

            RecReport.Fields("SMoney").Value = SMoney.Text
            RecReport.Fields("AMoney").Value = AMoney.Text

            RecReport.Fields("SName").Value = NameI.Text

            RecReport.Fields("Text01").Value = TQtyIn.Text
            RecReport.Fields("Text02").Value = TQtyOut.Text

            RecReport.Fields("Text03").Value = SumIn.Text
            RecReport.Fields("Text04").Value = SumOut.Text
            RecReport.Fields("Text05").Value = SumRet.Text
            RecReport.Fields("Text06").Value = NH.Text

            RecReport.Update()

        End If

        RecReport.Close()
        dbTemp.Close()

        ' Switched back to Temp.mdb because the grid tables live there; INSERT ... IN writes the
        ' selected rows across into Report.mdb.
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")

        If Index = 1 Then
            dbTemp.Execute("INSERT INTO FrmIN24 IN '" & Application.StartupPath & "\Report\Report.mdb' SELECT * FROM [" & TableName1 & "] Where [Number] > 0" & TSFilter & " Order By [Number]")
        Else
            dbTemp.Execute("INSERT INTO FrmIN24 IN '" & Application.StartupPath & "\Report\Report.mdb' SELECT * FROM [" & TableName & "] Where [Number] > 0" & TSFilter & " Order By [Number]")
        End If

        dbTemp.Close()

        ReportCon.Open()

        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [FrmIN24]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "FrmIN24")

        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [Save]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Save")

        ReportCon.Close()

        ClassReportE.Print_Crystal(DataReportSet, 166, False)

        ' Cleared after printing so the next report does not add to these rows.
        DataReportSet.Clear()
    End Sub
    ''' <summary>
    ''' Reads the current DG row: column 22 goes to tNoInv, the last column (CodeInv) to tNumInv,
    ''' and the second-last (NumInv) to T_NumRec. This depends on Get_Fields appending NumInv and
    ''' CodeInv last.
    ''' </summary>
    Private Sub Open_Form()
        On Error Resume Next

        tNoInv = DG.Item(22, DG.CurrentRow.Index).Value
        tNumInv = DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value

        T_NumRec = DG.Item(DG.ColumnCount - 2, DG.CurrentRow.Index).Value

        ' CodeInv 0 handles "Sales" and "Returned Sales"; 2 handles "Products Out", "Products In"
        ' and "Returned Out"; 6 opens FrmSNE3; 7 opens FrmSNE41 for "Transfers Of Items" and
        ' FrmSNE42 otherwise; 8 opens FrmSNE21 or FrmSNE22. Other codes and unmatched texts open
        ' nothing.
        Select Case tNumInv
            Case 0
                If tNoInv = "Sales" Then

                    Dim Form1 As New FrmSNE11

                    New_Edit(9) = Users_CheckL(62)

                    Is_Save(9) = False

                    GSearch(3) = ""

                    If Users_Check(10) Then
                        Form1.Show(Me)
                    Else
                        Form1.ShowDialog(Me)
                    End If

                ElseIf tNoInv = "Returned Sales" Then

                    Dim Form1 As New FrmSNE12

                    New_Edit(10) = Users_CheckL(62)

                    Is_Save(10) = False

                    GSearch(3) = ""

                    If Users_Check(10) Then
                        Form1.Show(Me)
                    Else
                        Form1.ShowDialog(Me)
                    End If

                End If

            Case 2
                If tNoInv = "Products Out" Then

                    Dim Form1 As New FrmSNE13

                    New_Edit(11) = Users_CheckL(72)

                    Is_Save(11) = False
                    GSearch(3) = ""

                    If Users_Check(10) Then
                        Form1.Show(Me)
                    Else
                        Form1.ShowDialog(Me)
                    End If

                ElseIf tNoInv = "Products In" Then

                    Dim Form1 As New FrmSNE14

                    New_Edit(13) = Users_CheckL(52)

                    Is_Save(13) = False
                    GSearch(3) = ""

                    If Users_Check(10) Then
                        Form1.Show(Me)
                    Else
                        Form1.ShowDialog(Me)
                    End If

                ElseIf tNoInv = "Returned Out" Then

                    Dim Form1 As New FrmSNE15

                    New_Edit(19) = Users_EmpChk(32)

                    Is_Save(19) = False
                    GSearch(3) = ""

                    If Users_Check(10) Then
                        Form1.Show(Me)
                    Else
                        Form1.ShowDialog(Me)
                    End If

                End If

            Case 6
                Dim Form1 As New FrmSNE3

                Is_Save(15) = False

                New_Edit(15) = Users_CheckL(82)

                If Users_Check(10) Then
                    Form1.Show(Me)
                Else
                    Form1.ShowDialog(Me)
                End If

            Case 7
                If tNoInv = "Transfers Of Items" Then

                    Dim Form1 As New FrmSNE41

                    Is_Save(16) = False

                    New_Edit(16) = Users_CheckL(92)

                    If Users_Check(10) Then
                        Form1.Show(Me)
                    Else
                        Form1.ShowDialog(Me)
                    End If

                Else
                    Dim Form1 As New FrmSNE42

                    Is_Save(20) = False

                    New_Edit(20) = Users_CheckL(122)

                    If Users_Check(10) Then
                        Form1.Show(Me)
                    Else
                        Form1.ShowDialog(Me)
                    End If
                End If
            ' This case sets New_Edit(18) only, and Users_EmpChk(100) chooses which form opens.
            Case 8
                New_Edit(18) = Users_CheckL(102)

                If Not Users_EmpChk(100) Then
                    Dim Form1 As New FrmSNE21
                    If Users_Check(10) Then
                        Form1.Show(Me)
                    Else
                        Form1.ShowDialog(Me)
                    End If
                Else
                    Dim Form1 As New FrmSNE22
                    If Users_Check(10) Then
                        Form1.Show(Me)
                    Else
                        Form1.ShowDialog(Me)
                    End If
                End If

        End Select
    End Sub
    ''' <summary>
    ''' SuppressKeyPress stops the grid moving to the next row on Enter, so Open_Form reads the row
    ''' the user chose.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            Call Open_Form()
        End If
    End Sub
    Private Sub DG_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then Call Open_Form()
    End Sub
    ''' <summary>
    ''' Records the grid clicked last, which P06, P09 and P12 act on.
    ''' </summary>
    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        Index = 0
    End Sub
    Private Sub OldDG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles OldDG.CellClick
        Index = 1
    End Sub
    ''' <summary>
    ''' Shared by both grids and run for each formatted cell; it sets cyan rows with white
    ''' alternating rows on both grids.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting, OldDG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Cyan
        OldDG.DefaultCellStyle.BackColor = Color.Cyan

        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
        OldDG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

End Class
