Imports System.Data.OleDb
Imports System.Math

''' <summary>
''' Lists the movements of one item group, one row a document, that FrmBAA45 copied into the
''' temporary table TTi (and those of the older databases from TTi1 in OldDG), with the totals of
''' purchases, sales and profit, as FrmBNA44 does for one item. FrmBNA46 shows one store the same
''' way. Both tables are dropped when the form closes.
''' </summary>
Public Class FrmBNA45
    ''' <summary>
    ''' Index is 0 when DG was clicked last and 1 for OldDG. P06, P09 and P12 act on that grid.
    ''' </summary>
    Dim Index As Byte = 0
    ''' <summary>
    ''' DataSet1 holds both grid tables, each named after its temporary table. DataSet2 holds the
    ''' one-row totals query and is cleared after it is read.
    ''' </summary>
    Dim DataSet1 As New DataSet, DataSet2 As New DataSet
    ''' <summary>
    ''' TableName and TableName1 are copied from TTi and TTi1 at Load. Every query reads them, and
    ''' FormClosing drops them.
    ''' </summary>
    Dim TableName As String = "", TableName1 As String = "", Xi As Integer
    ''' <summary>
    ''' These four lists run in parallel: item i gives the field, the captions and the width of grid
    ''' column i, in the order Flex_Ref selects them.
    ''' </summary>
    Dim Width_List As New ListBox, Field_List As New ListBox, Caption1_List As New ListBox, Caption2_List As New ListBox
    ''' <summary>
    ''' STable is the select list that Read_Records fills in Get_Fields; it is set nowhere else
    ''' here. TSFilter comes from P02.
    ''' </summary>
    Dim STable As String = "", TSFilter As String = ""
    Dim DataRc As New OleDbDataAdapter
    ' The grid of the List table, the report and the title: FrmBNA46 sets its own.
    Protected NumList As Integer = 30, NumReport As Byte = 67, FTitle As String = "حركة مجموعة محددة"

    ''' <summary>
    ''' Number first, the fields of grid NumList, then NumInv, CodeInv and NoInv last (hidden), as
    ''' Flex_Ref selects them; Open_Form reads the last three by position.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear() : Width_List.Items.Clear() : Caption1_List.Items.Clear() : Caption2_List.Items.Clear()
        ' "Number" at index 0 with width 0 matches [Number], which Flex_Ref selects first, and
        ' hides it.
        Field_List.Items.Add("Number") : Width_List.Items.Add("0") : Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, NumList)
        ' These three entries must follow the grid fields in this order. Flex_Ref selects them
        ' last, and Open_Form reads them by counting from the right.
        For Each S As String In New String() {"NumInv", "CodeInv", "NoInv"}
            Field_List.Items.Add(S) : Width_List.Items.Add("0") : Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        Next
        ' The flags only set widths to 0. The columns are still loaded, so totals and documents do
        ' not change.
        For i As Integer = 0 To Field_List.Items.Count - 1
            Select Case Field_List.Items(i)
                Case "SolRet" : If Not Checks(1) Or Not Users_CheckL(0) Then Width_List.Items(i) = 0
                Case "UPrice", "Total" : If Not Checks(2) Then Width_List.Items(i) = 0
                Case "Stock" : If Not Checks(6) Then Width_List.Items(i) = 0
                Case "SalesMan" : If Not Checks(10) Then Width_List.Items(i) = 0
            End Select
        Next
    End Sub

    Private Sub FrmBNA45_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        ' As FrmBNA44: the group box follows the form, and the grids sit under it above the totals.
        Xi = GroupBox1.Width : GroupBox1.Width = Me.Width - 40 : Xi = GroupBox1.Width - Xi
        DG.Width = GroupBox1.Width : OldDG.Width = GroupBox1.Width
        NameI.Left = NameI.Left + Xi : SName.Left = SName.Left + Xi : Customer.Left = Customer.Left + Xi : SMoney.Left = SMoney.Left + Xi
        ' When OldDG is shown, DG moves 10 below it and loses OldDG's height plus that gap, hence
        ' 72 instead of 62.
        If OldDG.Visible Then
            DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - OldDG.Height - 72
            DG.Top = OldDG.Top + OldDG.Height + 10
        Else
            DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        End If
        For Each L As ToolStripItem In SubTotal.Items
            ' The six total labels share the totals strip equally.
            L.Width = SubTotal.Width / 6
        Next
    End Sub

    Private Sub S_Enabled()
        On Error Resume Next
        ' Printing, export and the report need rows in DG and right 162. Users_CheckL(0) also
        ' governs the column layout button and both profit labels.
        P06.Enabled = DG.RowCount > 0 And Users_CheckL(162)
        P09.Enabled = P06.Enabled : P12.Enabled = P06.Enabled
        P08.Enabled = Users_CheckL(0) : NH.Visible = Users_CheckL(0) : SumRet.Visible = Users_CheckL(0)
    End Sub

    ''' <summary>
    ''' TSFilter follows "Where [Number] > 0", so it is empty or starts with " And". Values count as
    ''' purchases when QtyOut = 0 and as sales when QtyIn = 0, CodeInv 7 rows in quantities only;
    ''' Users_Check(33) multiplies by SolM instead of dividing.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        ' This empties the rows of both tables, so the Fill calls below do not add to the rows of
        ' the last refresh.
        DataSet1.Clear()
        ' One connection serves all the queries. With On Error Resume Next, a failed query still
        ' reaches the Close at the end.
        TempCon.Open()
        If OldDG.Visible Then
            OldDG.DataSource = Nothing
            ' The older movements use the same columns and filter as DG, so one field list sizes
            ' both grids. NoInv is renamed TNoInv.
            DataRc = New OleDbDataAdapter("SELECT [Number], " & STable & ", [NumInv], [CodeInv], [NoInv] AS [TNoInv] FROM [" & TableName1 & "] Where [Number] > 0" & TSFilter & " Order By [Number]", TempCon)
            DataRc.Fill(DataSet1, TableName1)
            OldDG.DataSource = DataSet1 : OldDG.DataMember = TableName1
            Flex_Size_Caption(OldDG, Field_List, Caption2_List, Width_List)
        End If
        DG.DataSource = Nothing
        DataRc = New OleDbDataAdapter("SELECT [Number], " & STable & ", [NumInv], [CodeInv], [NoInv] AS [TNoInv] FROM [" & TableName & "] Where [Number] > 0" & TSFilter & " Order By [Number]", TempCon)
        DataRc.Fill(DataSet1, TableName)
        DG.DataSource = DataSet1 : DG.DataMember = TableName
        ' Called after DG is bound, so RowCount reflects the new rows.
        S_Enabled()
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        ' The labels start at zero, so an empty result shows zeros instead of stale totals.
        TQtyIn.Text = "مجموع المشتريات : 0" : SumIn.Text = "قيمة المشتريات : 0" : TQtyOut.Text = "مجموع المبيعات : 0"
        SumOut.Text = "قيمة المبيعات : 0" : SumRet.Text = "قيمة الربح : 0" : NH.Text = "نسبة الربح : 0"
        If DG.RowCount > 0 Then
            ' M is appended to every money sum. A Total of 100 with SolM 4 counts as 25 when
            ' dividing, or 400 when Users_Check(33) is set.
            Dim M As String = IIf(Users_Check(33), " * [SolM]", " / [SolM]")
            ' The totals use the same table and filter as DG only; OldDG's rows never count.
            DataRc = New OleDbDataAdapter("Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([SolRet]" & M & ") AS SumR, " _
                                        & "Sum(IIf([QtyOut] = 0 And [CodeInv] <> 7, [Total]" & M & ", 0)) AS TotalIn, " _
                                        & "Sum(IIf([QtyIn] = 0 And [CodeInv] <> 7, [Total]" & M & ", 0)) AS TotalOut From [" & TableName & "] Where [Number] > 0" & TSFilter, TempCon)
            DataRc.Fill(DataSet2, TableName)
            ' An aggregate query without Group By returns exactly one row, read here as row 0.
            With DataSet2.Tables(TableName).Rows(0)
                Dim St As Double = Round(Val(.Item("TotalOut").ToString), Users_Digits), SR As Double = Round(Val(.Item("SumR").ToString), Users_Digits)
                TQtyIn.Text = "مجموع المشتريات : " & Round(Val(.Item("SQtyIn").ToString), Users_Digits)
                TQtyOut.Text = "مجموع المبيعات : " & Round(Val(.Item("SQtyOut").ToString), Users_Digits)
                SumIn.Text = "قيمة المشتريات : " & Round(Val(.Item("TotalIn").ToString), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & St
                SumRet.Text = "قيمة الربح : " & SR
                ' Profit over cost, as in FrmBNA44: sales 1200 with profit 200 give 20 %.
                If St - SR <> 0 Then NH.Text = "نسبة الربح : " & Round(((St / (St - SR)) - 1) * 100, Users_Digits) & " %"
            End With
            ' Cleared so that the next Fill again gives a single row at index 0.
            DataSet2.Clear()
        End If
        TempCon.Close()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub FrmBNA45_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    Private Sub FrmBNA45_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        NameI.Text = NameI.Text & tGroup
        SMoney.Text = SMoney.Text & tCodeR
        SName.Text = SName.Text & tColor
        Customer.Text = Customer.Text & tMensure
        ' OldDG's visibility is set before the size changes below, so SizeChanged already lays out
        ' for it.
        OldDG.Visible = Checks(19)
        Get_Fields()
        Me.Top = 20 : Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40 : Me.Height = FrmMain.Height - 40
        ' The table names must be set before Flex_Ref, which reads them.
        TableName = TTi : TableName1 = TTi1
        Flex_Ref()
        Me.Text = FTitle & " - خلال الفترة من " & F_Date & " ولغاية " & T_Date
    End Sub

    Private Sub FrmBNA45_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' ADO state 1 means open. dbTemp is reused for Temp.mdb, and TTi1's table is dropped only
        ' when OldDG was shown.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        dbTemp.Execute("Drop table [" & TableName & "]")
        If OldDG.Visible Then dbTemp.Execute("Drop table [" & TableName1 & "]")
        dbTemp.Close()
        DataSet1.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' T_NumRec tells the filter dialog which grid's fields to offer. SFilter is used as
        ' returned because it follows "Where [Number] > 0".
        T_NumRec = NumList
        FrmFilterA.ShowDialog(Me)
        If PassGo Then TSFilter = SFilter : Flex_Ref()
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = FTitle & " " & tGroup & " - خلال الفترة من " & F_Date & " ولغاية " & T_Date
        ' Only DG gets the totals footer; OldDG prints with an empty one, since the totals cover
        ' DG's rows alone.
        If Index = 0 Then
            Footer = TQtyIn.Text & "    " & SumIn.Text & "    " & TQtyOut.Text & "    " & SumOut.Text & "    " & SumRet.Text & "    " & NH.Text
            ClassPrinterA.Print_DataGridView(DG)
        Else
            Footer = "" : ClassPrinterA.Print_DataGridView(OldDG)
        End If
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Reruns the query on the same temporary tables; no data is copied again.
        Flex_Ref()
    End Sub

    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = NumList
        FrmFixedA.ShowDialog(Me)
        ' Get_Fields rebuilds STable and the lists before Flex_Ref queries with them.
        If PassGo Then Get_Fields() : Flex_Ref()
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' Exports the grid last clicked.
        ExpExcelA.DG = IIf(Index = 0, DG, OldDG) : ExpExcelA.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Stages the heading in [Save] and the shown grid's rows in FrmIN24 of Report.mdb, as FrmBNA44
    ''' does, and prints report NumReport.
    ''' </summary>
    Private Sub P12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P12.Click
        On Error Resume Next
        Dim RecAdd As New ADODB.Recordset
        ' Report.mdb is emptied first, so the report holds only this run's heading row and
        ' movement rows.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
        dbTemp.Execute("Delete * From [Save]")
        dbTemp.Execute("Delete * From FrmIN24")
        ' The heading row is written only when Open_Rec returns 0.
        If Open_Rec(dbTemp, RecAdd, "Select * From [Save]") = 0 Then
            RecAdd.AddNew()
            RecAdd.Fields("FDate").Value = F_Date : RecAdd.Fields("TDate").Value = T_Date
            RecAdd.Fields("SMoney").Value = SMoney.Text : RecAdd.Fields("SName").Value = NameI.Text
            RecAdd.Fields("Text01").Value = TQtyIn.Text : RecAdd.Fields("Text02").Value = TQtyOut.Text
            RecAdd.Fields("Text03").Value = SumIn.Text : RecAdd.Fields("Text04").Value = SumOut.Text
            RecAdd.Fields("Text05").Value = SumRet.Text : RecAdd.Fields("Text06").Value = NH.Text
            RecAdd.Update()
        End If
        RecAdd.Close()
        dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        ' SELECT * copies every column of the temporary table, so FrmIN24 must have the same
        ' columns. The filter and order match the chosen grid.
        dbTemp.Execute("INSERT INTO FrmIN24 IN '" & Application.StartupPath & "\Report\Report.mdb' SELECT * FROM [" & IIf(Index = 1, TableName1, TableName) & "] Where [Number] > 0" & TSFilter & " Order By [Number]")
        dbTemp.Close()
        ' Both report tables are read back into DataReportSet and printed; DataReportSet is then
        ' cleared so the next report starts empty.
        ReportCon.Open()
        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [FrmIN24]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "FrmIN24")
        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [Save]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Save")
        ReportCon.Close()
        ClassReportA.Print_Crystal(DataReportSet, NumReport, False)
        DataReportSet.Clear()
    End Sub

    ''' <summary>
    ''' Opens the document of the current row: CodeInv (second to last column) and NoInv (last)
    ''' pick the form, NumInv goes to T_NumRec, as in FrmBNA44.
    ''' </summary>
    Private Sub Open_Form()
        On Error Resume Next
        ' N is the column count, so N - 1, N - 2 and N - 3 are TNoInv, CodeInv and NumInv, in the
        ' order Get_Fields and Flex_Ref put them.
        Dim N As Integer = DG.ColumnCount, ID As Form = Nothing
        tNoInv = DG.Item(N - 1, DG.CurrentRow.Index).Value
        tNumInv = DG.Item(N - 2, DG.CurrentRow.Index).Value
        T_NumRec = DG.Item(N - 3, DG.CurrentRow.Index).Value
        ' Under CodeInv 0, 2 and 7, NoInv's text picks the form; under 6 and 8 the code alone
        ' decides. Each branch sets that form's New_Edit slot from the user's right and clears its
        ' Is_Save slot before it opens.
        Select Case tNumInv
            Case 0
                If tNoInv = "مبيعات" Then
                    ID = New FrmSNA11 : New_Edit(9) = Users_CheckL(62) : Is_Save(9) = False : GSearch(3) = ""
                ElseIf tNoInv = "مر.مبيعات" Then
                    ID = New FrmSNA12 : New_Edit(10) = Users_CheckL(62) : Is_Save(10) = False : GSearch(3) = ""
                End If
            Case 2
                If tNoInv = "إخراج" Then
                    ID = New FrmSNA13 : New_Edit(11) = Users_CheckL(72) : Is_Save(11) = False : GSearch(3) = ""
                ElseIf tNoInv = "إدخال" Then
                    ID = New FrmSNA14 : New_Edit(13) = Users_CheckL(52) : Is_Save(13) = False : GSearch(3) = ""
                ElseIf tNoInv = "مر.إخراج" Then
                    ID = New FrmSNA15 : New_Edit(19) = Users_EmpChk(32) : Is_Save(19) = False : GSearch(3) = ""
                End If
            Case 6
                ID = New FrmSNA3 : Is_Save(15) = False : New_Edit(15) = Users_CheckL(82)
            Case 7
                If tNoInv = "مناقلة" Then
                    ID = New FrmSNA41 : Is_Save(16) = False : New_Edit(16) = Users_CheckL(92)
                Else
                    ID = New FrmSNA42 : Is_Save(20) = False : New_Edit(20) = Users_CheckL(122)
                End If
            ' For CodeInv 8, Users_EmpChk(100) chooses between two forms, and Is_Save(18) is left
            ' unchanged.
            Case 8
                New_Edit(18) = Users_CheckL(102)
                If Not Users_EmpChk(100) Then ID = New FrmSNA21 Else ID = New FrmSNA22
        End Select
        ' A NoInv text that matches no branch leaves ID Nothing, and nothing opens.
        If ID Is Nothing Then Exit Sub
        ' Users_Check(10) opens the form modeless; otherwise it opens as a dialog.
        If Users_Check(10) Then ID.Show(Me) Else ID.ShowDialog(Me)
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' SuppressKeyPress stops the grid from moving to the next row, so Open_Form reads the row
        ' the user chose.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then e.SuppressKeyPress = True : Open_Form()
    End Sub

    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then Open_Form()
    End Sub

    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        ' Later print, export and report actions use DG.
        Index = 0
    End Sub

    Private Sub OldDG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles OldDG.CellClick
        ' Later print, export and report actions use OldDG.
        Index = 1
    End Sub
End Class
