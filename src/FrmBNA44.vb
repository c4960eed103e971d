' Shows the movement of one item over a date range and totals its purchases, sales and profit.
' Rows come from the temporary table TableName, plus TableName1 when OldDG is visible, and are
' bound to DG and OldDG through DataSet1. Load fills the header labels from shared globals. It
' then calls Auto_Size, which runs Get_Fields to build the column lists, and then Flex_Ref, which
' queries the rows and fills the six SubTotal labels. Toolbar buttons re-filter, print, export or
' build a report from whichever grid Index points to. Closing the form drops the temporary tables.
#Region "Imports"
Imports System.Data.OleDb
Imports System.Math
#End Region

Public Class FrmBNA44
    ''' <summary>
    ''' Set to 0 by a click in DG and to 1 by a click in OldDG; P06, P09 and P12 use it to pick
    ''' which grid they work on.
    ''' </summary>
    Dim Index As Byte = 0
    ''' <summary>
    ''' DataSet1 holds the bound rows of both grids, DataSet2 the aggregate rows, and DataSet3 the
    ''' aggregates of the correction rows, which are only filled when Users_Check(11) is true.
    ''' </summary>
    Dim DataSet1 As New DataSet, DataSet2 As New DataSet, DataSet3 As New DataSet
    ''' <summary>
    ''' NumCode keeps the T_NumRec value from load time, so that P04 can restore it after P02 and
    ''' P08 overwrite T_NumRec with 29.
    ''' </summary>
    Dim TableName As String = "", TableName1 As String = "", i As Integer, Xi As Integer, NumCode As Integer
    ''' <summary>
    ''' The four ListBoxes are parallel lists read index by index. TSFilter is appended straight
    ''' after "Where [Number] &gt; 0", so a non-empty value must continue that WHERE clause; empty
    ''' means no filter.
    ''' </summary>
    Dim Width_List As New ListBox, Field_List As New ListBox, TSFilter As String
    Dim STable As String, LastCol As Integer, LastRow As Integer
    Dim Caption1_List As New ListBox, Caption2_List As New ListBox
    Dim DataRc As New OleDbDataAdapter
    ''' <summary>
    ''' Qn/Qt hold quantity in/out and Sn/St value in/out. Suffix 1 is filled from the first
    ''' aggregate row or the first correction part, suffix 2 from the second.
    ''' </summary>
    Dim Qn1 As Double, Qn2 As Double, Qt1 As Double, Qt2 As Double
    Dim Sn1 As Double, Sn2 As Double, St1 As Double, St2 As Double
    ''' <summary>
    ''' SR1 and SR2 hold the SumRet profit of the first and second aggregate rows.
    ''' </summary>
    Dim SR1 As Double, SR2 As Double

#Region "Get_Fields"
    ''' <summary>
    ''' Rebuilds the four lists in the same order as the SELECT in Flex_Ref: Number first, then the
    ''' fields Read_Records returns for 29, then NumInv and CodeInv last with width 0. Open_Form
    ''' depends on those last two positions.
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
        Call Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 29)
        Field_List.Items.Add("NumInv")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        Field_List.Items.Add("CodeInv")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        ' Sets width 0, the same value the fixed trailing columns get, for optional columns whose
        ' Checks flag is off. SolRet also needs Users_CheckL(0).
        For i = 0 To Field_List.Items.Count - 1
            Select Case Field_List.Items(i)

                Case "SolRet"
                    If Not Checks(1) Or Not Users_CheckL(0) Then Width_List.Items(i) = 0

                Case "Uprice", "Total"
                    If Not Checks(2) Then Width_List.Items(i) = 0

                Case "Note"
                    If Not Checks(3) Then Width_List.Items(i) = 0

                Case "VAT", "Discount"
                    If Not Checks(4) Then Width_List.Items(i) = 0

                Case "Serial"
                    If Not Checks(5) Then Width_List.Items(i) = 0

                Case "Stock"
                    If Not Checks(6) Then Width_List.Items(i) = 0

                Case "Color", "Mensure"
                    If Not Checks(7) Then Width_List.Items(i) = 0
                    If Not Checks(7) Then Width_List.Items(i) = 0

                Case "Rased2"
                    If Not Checks(8) Then Width_List.Items(i) = 0

                Case "SalesMan"
                    If Not Checks(10) Then Width_List.Items(i) = 0

            End Select
        Next
    End Sub
#End Region

#Region "Auto_Size"
    ''' <summary>
    ''' Get_Fields runs here so the lists are ready before Load calls Flex_Ref. Setting Width and
    ''' Height raises SizeChanged, which lays out the child controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        ' Keeps a 20-pixel margin from the main window's toolstrip width and height.
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
#End Region

#Region "FrmBNA44_SizeChanged"
    ''' <summary>
    ''' Xi is the change in GroupBox1 width. For example, if GroupBox1 goes from 960 to 1160, Xi is
    ''' 200: both grids and SubTotal grow by 200 and the header labels move 200 to the right.
    ''' </summary>
    Private Sub FrmBNA44_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        OldDG.Width = OldDG.Width + Xi
        NameI.Left = NameI.Left + Xi
        SName.Left = SName.Left + Xi
        Customer.Left = Customer.Left + Xi
        SMoney.Left = SMoney.Left + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' DG fills the remaining height. With OldDG shown, DG sits 10 pixels below it, which is
        ' why the constant is 72 instead of 62.
        If OldDG.Visible Then
            DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - OldDG.Height - 72
            DG.Top = OldDG.Top + OldDG.Height + 10
        Else
            DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        End If
        ' Each of the six total labels gets a sixth of SubTotal; a width of 1200 gives 200 each.
        TQtyIn.Width = SubTotal.Width / 6
        TQtyOut.Width = SubTotal.Width / 6
        SumIn.Width = SubTotal.Width / 6
        SumOut.Width = SubTotal.Width / 6
        SumRet.Width = SubTotal.Width / 6
        NH.Width = SubTotal.Width / 6
    End Sub
#End Region

#Region "S_Enabled"
    ''' <summary>
    ''' P04, P06, P09 and P12 depend on the grid having rows. P08 is set after the If, so its state
    ''' ends up depending only on Users_CheckL(0), even when there are no rows.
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
        P08.Enabled = Users_CheckL(0)
        NH.Visible = Users_CheckL(0)
        SumRet.Visible = Users_CheckL(0)
    End Sub
#End Region

#Region "Flex_Ref"
    ''' <summary>
    ''' Reloads both grids and recomputes the totals. All adapters share TempCon, which is opened
    ''' once here and closed at the end.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        ' Clears the rows so that the Fills below replace the previous results instead of
        ' appending to them.
        DataSet1.Clear()
        TempCon.Open()
        If OldDG.Visible Then
            ' Unbinds OldDG before refilling so the grid does not track the table while it is
            ' emptied and reloaded.
            OldDG.DataBindings.Clear()
            OldDG.DataMember = ""
            OldDG.ClearSelection()
            OldDG.DataSource = Nothing
            DataRc = New OleDbDataAdapter("SELECT [Number], " + STable + ", [NumInv], [CodeInv] FROM [" & TableName1 & "] Where [Number] > 0" _
            & TSFilter & " Order By [Number]", TempCon)
            DataRc.Fill(DataSet1, TableName1)
            OldDG.DataSource = DataSet1
            OldDG.DataMember = TableName1
            Flex_Size_Caption(OldDG, Field_List, Caption2_List, Width_List)
            ' Unless Users_Check(11) is true, column 16 is shown at display position 4.
            If Not Users_Check(11) Then OldDG.Columns(16).DisplayIndex = 4
        End If
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DataRc = New OleDbDataAdapter("SELECT [Number], " + STable + ", [NumInv], [CodeInv] FROM [" & TableName & "] Where [Number] > 0" _
         & TSFilter & " Order By [Number]", TempCon)
        DataRc.Fill(DataSet1, TableName)
        DG.DataSource = DataSet1
        DG.DataMember = TableName
        S_Enabled()
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If Not Users_Check(11) Then DG.Columns(16).DisplayIndex = 4
        ' Resets the labels so they read zero when the grid has no rows and no aggregates run.
        TQtyIn.Text = "مجموع المشتريات : 0"
        SumIn.Text = "قيمة المشتريات : 0"
        TQtyOut.Text = "مجموع المبيعات : 0"
        SumOut.Text = "قيمة المبيعات : 0"
        SumRet.Text = "قيمة الربح : 0"
        NH.Text = "نسبة الربح : 0"
        ' Four query variants. When Users_Check(11) is true, rows are grouped by Type and rows
        ' whose NoInv equals the literal are left out, because those are summed separately into
        ' DataSet3. Otherwise one ungrouped row is returned, which also sums Val(Serial) for in
        ' and out rows. Users_Check(33) chooses whether Total and SolRet are multiplied or divided
        ' by SolM. TotalIn sums rows with QtyOut = 0 and TotalOut sums rows with QtyIn = 0, in
        ' both cases leaving out CodeInv 7.
        If DG.RowCount > 0 Then
            If Users_Check(11) Then
                If Users_Check(33) Then
                    DataRc = New OleDbDataAdapter("Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([SolRet] * [SolM]) AS SumRet, " _
                                                & "Sum(IIf ([QtyOut] = 0 And CodeInv <> 7, [Total] * [SolM], 0)) AS TotalIn, " _
                                                & "Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [Total] * [SolM], 0)) AS TotalOut, [Type] From [" & TableName & "] Where [Number] > 0" _
                                                & TSFilter & " And [NoInv] <> 'تصحيح' Group By [Type]", TempCon)
                Else
                    DataRc = New OleDbDataAdapter("Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([SolRet] / [SolM]) AS SumRet, " _
                                                & "Sum(IIf ([QtyOut] = 0 And CodeInv <> 7, [Total] / [SolM], 0)) AS TotalIn, " _
                                                & "Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [Total] / [SolM], 0)) AS TotalOut, [Type] From [" & TableName & "] Where [Number] > 0" _
                                                & TSFilter & " And [NoInv] <> 'تصحيح' Group By [Type]", TempCon)
                End If
            Else
                If Users_Check(33) Then
                    DataRc = New OleDbDataAdapter("Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, " _
                                                  & "Sum(IIf ([QtyOut] = 0, Val([Serial]), 0)) AS SerialIn, Sum(IIf ([QtyIn] = 0, Val([Serial]), 0)) AS SerialOut, Sum([SolRet] * [SolM]) AS SumRet, " _
                                                  & "Sum(IIf ([QtyOut] = 0  And CodeInv <> 7, [Total] * [SolM], 0)) AS TotalIn, " _
                                                  & "Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [Total] * [SolM], 0)) AS TotalOut From [" & TableName & "] Where [Number] > 0" _
                                                  & TSFilter, TempCon)
                Else
                    DataRc = New OleDbDataAdapter("Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, " _
                                                  & "Sum(IIf ([QtyOut] = 0, Val([Serial]), 0)) AS SerialIn, Sum(IIf ([QtyIn] = 0, Val([Serial]), 0)) AS SerialOut, Sum([SolRet] / [SolM]) AS SumRet, " _
                                                  & "Sum(IIf ([QtyOut] = 0 And CodeInv <> 7, [Total] / [SolM], 0)) AS TotalIn, " _
                                                  & "Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [Total] / [SolM], 0)) AS TotalOut From [" & TableName & "] Where [Number] > 0" _
                                                  & TSFilter, TempCon)
                End If
            End If
            DataRc.Fill(DataSet2, TableName)
            If Users_Check(11) Then
                If Users_Check(33) Then
                    ' Splits the correction rows by comparing their quantities. For example, a row
                    ' with QtyIn 5 and QtyOut 8 adds 5 to SQtyIn1, 0 to SQtyOut1 and 8 to
                    ' SQtyOut2. Its converted Total goes to both TotalIn1 and TotalOut2.
                    DataRc = New OleDbDataAdapter("Select Sum(IIf ([QtyOut] > [QtyIn], [QtyIn], 0)) AS SQtyIn1, Sum(IIf ([QtyOut] > [QtyIn], 0, [QtyIn])) AS SQtyIn2, " _
                                                 & "Sum(IIf ([QtyOut] < [QtyIn], [QtyOut], 0)) AS SQtyOut1, Sum(IIf ([QtyOut] < [QtyIn], 0, [QtyOut])) AS SQtyOut2, " _
                                                 & "Sum(IIf ([QtyOut] > [QtyIn], [Total] * [SolM], 0)) AS TotalIn1, Sum(IIf ([QtyOut] > [QtyIn], 0, [Total] * [SolM])) AS TotalIn2, " _
                                                 & "Sum(IIf ([QtyOut] < [QtyIn], [Total] * [SolM], 0)) AS TotalOut1, Sum(IIf ([QtyOut] < [QtyIn], 0, [Total] * [SolM])) AS TotalOut2 " _
                                                 & "From [" & TableName & "] Where [Number] > 0" & TSFilter & " And [NoInv] = 'تصحيح'", TempCon)
                Else
                    DataRc = New OleDbDataAdapter("Select Sum(IIf ([QtyOut] > [QtyIn], [QtyIn], 0)) AS SQtyIn1, Sum(IIf ([QtyOut] > [QtyIn], 0, [QtyIn])) AS SQtyIn2, " _
                                                 & "Sum(IIf ([QtyOut] < [QtyIn], [QtyOut], 0)) AS SQtyOut1, Sum(IIf ([QtyOut] < [QtyIn], 0, [QtyOut])) AS SQtyOut2, " _
                                                 & "Sum(IIf ([QtyOut] > [QtyIn], [Total] / [SolM], 0)) AS TotalIn1, Sum(IIf ([QtyOut] > [QtyIn], 0, [Total] / [SolM])) AS TotalIn2, " _
                                                 & "Sum(IIf ([QtyOut] < [QtyIn], [Total] / [SolM], 0)) AS TotalOut1, Sum(IIf ([QtyOut] < [QtyIn], 0, [Total] / [SolM])) AS TotalOut2 " _
                                                 & "From [" & TableName & "] Where [Number] > 0" & TSFilter & " And [NoInv] = 'تصحيح'", TempCon)
                End If
                DataRc.Fill(DataSet3, TableName)
            End If
            ' These are form fields reused across refreshes, so they must be zeroed before
            ' accumulating.
            Qn1 = 0 : Qn2 = 0 : Qt1 = 0 : Qt2 = 0
            Sn1 = 0 : Sn2 = 0 : St1 = 0 : St2 = 0 : SR1 = 0 : SR2 = 0
            ' Row 0 feeds the suffix-1 values and row 1 the suffix-2 values; any further Type
            ' groups are not read. With the ungrouped query there is only row 0, so suffix 2 stays
            ' 0 here.
            If DataSet2.Tables(TableName).Rows.Count > 0 Then _
            Qn1 = Round(Val(DataSet2.Tables(TableName).Rows(0).Item("SQtyIn").ToString), Users_Digits) : _
            Qt1 = Round(Val(DataSet2.Tables(TableName).Rows(0).Item("SQtyOut").ToString), Users_Digits) : _
            Sn1 = Round(Val(DataSet2.Tables(TableName).Rows(0).Item("TotalIn").ToString), Users_Digits) : _
            St1 = Round(Val(DataSet2.Tables(TableName).Rows(0).Item("TotalOut").ToString), Users_Digits) : _
            SR1 = Round(Val(DataSet2.Tables(TableName).Rows(0).Item("SumRet").ToString), Users_Digits)
            If DataSet2.Tables(TableName).Rows.Count > 1 Then _
            Qn2 = Round(Val(DataSet2.Tables(TableName).Rows(1).Item("SQtyIn").ToString), Users_Digits) : _
            Qt2 = Round(Val(DataSet2.Tables(TableName).Rows(1).Item("SQtyOut").ToString), Users_Digits) : _
            Sn2 = Round(Val(DataSet2.Tables(TableName).Rows(1).Item("TotalIn").ToString), Users_Digits) : _
            St2 = Round(Val(DataSet2.Tables(TableName).Rows(1).Item("TotalOut").ToString), Users_Digits) : _
            SR2 = Round(Val(DataSet2.Tables(TableName).Rows(1).Item("SumRet").ToString), Users_Digits)
            ' The correction parts are added on top: part 1 to the suffix-1 values and part 2 to
            ' the suffix-2 values, each rounded to Users_Digits.
            If Users_Check(11) Then
                If DataSet3.Tables(TableName).Rows.Count > 0 Then
                    Qn1 = Round(Qn1 + Val(DataSet3.Tables(TableName).Rows(0).Item("SQtyIn1").ToString), Users_Digits)
                    Qt1 = Round(Qt1 + Val(DataSet3.Tables(TableName).Rows(0).Item("SQtyOut1").ToString), Users_Digits)
                    Sn1 = Round(Sn1 + Val(DataSet3.Tables(TableName).Rows(0).Item("TotalIn1").ToString), Users_Digits)
                    St1 = Round(St1 + Val(DataSet3.Tables(TableName).Rows(0).Item("TotalOut1").ToString), Users_Digits)
                    Qn2 = Round(Qn2 + Val(DataSet3.Tables(TableName).Rows(0).Item("SQtyIn2").ToString), Users_Digits)
                    Qt2 = Round(Qt2 + Val(DataSet3.Tables(TableName).Rows(0).Item("SQtyOut2").ToString), Users_Digits)
                    Sn2 = Round(Sn2 + Val(DataSet3.Tables(TableName).Rows(0).Item("TotalIn2").ToString), Users_Digits)
                    St2 = Round(St2 + Val(DataSet3.Tables(TableName).Rows(0).Item("TotalOut2").ToString), Users_Digits)
                End If
            Else
                ' Without Users_Check(11), Qn2 and Qt2 are replaced by the serial sums from row 0,
                ' so they show beside the quantities.
                Qn2 = Round(Val(DataSet2.Tables(TableName).Rows(0).Item("SerialIn").ToString), Users_Digits) : _
                Qt2 = Round(Val(DataSet2.Tables(TableName).Rows(0).Item("SerialOut").ToString), Users_Digits)
            End If
            ' Shows a single quantity when both second parts are zero, otherwise "first/second",
            ' for example Qn1 12 and Qn2 3 give "12/3".
            If Qn2 = 0 And Qt2 = 0 Then
                TQtyIn.Text = "مجموع المشتريات : " & Qn1
                TQtyOut.Text = "مجموع المبيعات : " & Qt1
            Else
                TQtyIn.Text = "مجموع المشتريات : " & Qn1 & "/" & Qn2
                TQtyOut.Text = "مجموع المبيعات : " & Qt1 & "/" & Qt2
            End If
            SumIn.Text = "قيمة المشتريات : " & Round(Sn1 + Sn2, Users_Digits)
            SumOut.Text = "قيمة المبيعات : " & Round(St1 + St2, Users_Digits)
            SumRet.Text = "قيمة الربح : " & Round(SR1 + SR2, Users_Digits)
            ' The percentage is sales divided by (sales minus profit), minus 1, times 100. Sales
            ' of 1200 with profit 200 give 1200/1000 - 1 = 0.2, shown as 20 %. It is skipped when
            ' the divisor is zero, so the label keeps the zero set above.
            If St1 + St2 - (SR1 + SR2) <> 0 Then NH.Text = "نسبة الربح : " & Round((((St1 + St2) / (St1 + St2 - (SR1 + SR2))) - 1) * 100, Users_Digits) & " %"
            ' Emptied so the next refresh's Fill starts from no rows and rows 0 and 1 again mean
            ' the current query.
            DataSet2.Clear()
            DataSet3.Clear()
        End If
        TempCon.Close()
        Me.Cursor = Cursors.Default
    End Sub
#End Region

#Region "Frms_KeyDown"
    ''' <summary>
    ''' Escape closes the form and F5 re-runs Flex_Ref.
    ''' </summary>
    Private Sub FrmBNA44_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
#End Region

#Region "Frms_Load"
    ''' <summary>
    ''' Appends the global values to each label's designer text. OldDG visibility must be set before
    ''' Auto_Size and Flex_Ref, because SizeChanged, Flex_Ref and FormClosing all branch on it. The
    ''' table names are assigned before Flex_Ref uses them.
    ''' </summary>
    Private Sub FrmBNA44_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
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
        NumCode = T_NumRec
        Call Flex_Ref()
        Me.Text = "حركة مادة محددة - خلال الفترة من " & F_Date & " ولغاية " & T_Date
    End Sub
#End Region

#Region "FrmBNA44_FormClosing"
    ''' <summary>
    ''' dbTemp may still point at Report.mdb after P12, so it is closed when open (ADO state 1) and
    ''' reopened on Temp.mdb before the drops. TableName1 is only dropped when OldDG is visible, the
    ''' same condition under which it was queried.
    ''' </summary>
    Private Sub FrmBNA44_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If dbTemp.State = 1 Then dbTemp.Close()
        Call dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        dbTemp.Execute("Drop table [" & TableName & "]")
        If OldDG.Visible Then dbTemp.Execute("Drop table [" & TableName1 & "]")
        dbTemp.Close()
        DataSet1.Clear()
    End Sub
#End Region

#Region "P01_Click"
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
#End Region

#Region "P02_Click"
    ''' <summary>
    ''' 29 is the same number Get_Fields passes to Read_Records. The filter dialog sets PassGo and
    ''' SFilter, and only an accepted dialog replaces TSFilter and refreshes.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 29
        FrmFilterA.ShowDialog(Me)
        If PassGo Then TSFilter = SFilter : Call Flex_Ref()
    End Sub
#End Region

#Region "P04_Click"
    ''' <summary>
    ''' Restores T_NumRec from NumCode before opening FrmANA6. Users_Check(10) chooses modeless Show
    ''' over modal ShowDialog, the same pattern Open_Form uses.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        Dim ID As New FrmANA6
        New_Edit(3) = P04.Enabled : GSearch(1) = "" : Is_Save(3) = False : T_NumRec = NumCode
        If Users_Check(10) Then ID.Show(Me) Else ID.ShowDialog(Me)
    End Sub
#End Region

#Region "P06_Click"
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Only the DG printout gets the totals as footer; OldDG prints with an empty footer.
        Header = "حركة " & NameI.Text & " - خلال الفترة من " & F_Date & " ولغاية " & T_Date
        If Index = 0 Then
            Footer = TQtyIn.Text & "    " & SumIn.Text & "    " & TQtyOut.Text & "    " & SumOut.Text & "    " & SumRet.Text & "    " & NH.Text
            Call Print_DataGridView(DG)
        ElseIf Index = 1 Then
            Footer = "" : Call Print_DataGridView(OldDG)
        End If
    End Sub
#End Region

#Region "P07_Click"
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub
#End Region

#Region "P08_Click"
    ''' <summary>
    ''' After an accepted FrmFixedA dialog, Get_Fields must run before Flex_Ref, because Flex_Ref
    ''' sizes and captions the grids from the rebuilt lists.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 29
        FrmFixedA.ShowDialog(Me)
        If PassGo Then Get_Fields() : Call Flex_Ref()
    End Sub
#End Region

#Region "P09_Click"
    ''' <summary>
    ''' Exports whichever grid was last clicked; Index starts at 0, so DG is used until OldDG is
    ''' clicked.
    ''' </summary>
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        If Index = 0 Then
            ExpExcelA.DG = DG : ExpExcelA.ShowDialog(Me)
        ElseIf Index = 1 Then
            ExpExcelA.DG = OldDG : ExpExcelA.ShowDialog(Me)
        End If
    End Sub
#End Region

#Region "P12_Click"
    ''' <summary>
    ''' Builds the report data in Report.mdb. It empties Save and FrmIN24 and writes one Save row
    ''' with the dates and the current label texts. It then copies the selected temp table's rows,
    ''' using the same TSFilter, into FrmIN24 with INSERT ... IN. Both tables are loaded into
    ''' DataReportSet for Print_Crystal with 66.
    ''' </summary>
    Private Sub P12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P12.Click
        On Error Resume Next
        Dim RecAdd As New ADODB.Recordset
        If dbTemp.State = 1 Then dbTemp.Close()
        Call dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
        dbTemp.Execute("Delete * From [Save]")
        dbTemp.Execute("Delete * From FrmIN24")
        ' The header row is only written when Open_Rec returns 0.
        If Open_Rec(dbTemp, RecAdd, "Select * From [Save]") = 0 Then
            RecAdd.AddNew()
            RecAdd.Fields("FDate").Value = F_Date
            RecAdd.Fields("TDate").Value = T_Date
            RecAdd.Fields("SMoney").Value = SMoney.Text
            RecAdd.Fields("AMoney").Value = AMoney.Text
            RecAdd.Fields("SName").Value = NameI.Text
            RecAdd.Fields("Text01").Value = TQtyIn.Text
            RecAdd.Fields("Text02").Value = TQtyOut.Text
            RecAdd.Fields("Text03").Value = SumIn.Text
            RecAdd.Fields("Text04").Value = SumOut.Text
            RecAdd.Fields("Text05").Value = SumRet.Text
            RecAdd.Fields("Text06").Value = NH.Text & "ِ"
            RecAdd.Update()
        End If
        RecAdd.Close()
        dbTemp.Close()
        ' The copy runs from the Temp.mdb connection because the source table lives there and the
        ' target is reached through the IN clause.
        Call dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        If Index = 1 Then
            dbTemp.Execute("INSERT INTO FrmIN24 IN '" & Application.StartupPath & "\Report\Report.mdb" & "' SELECT * FROM [" & TableName1 & "] Where [Number] > 0" _
            & TSFilter & " Order By [Number]")
        Else
            dbTemp.Execute("INSERT INTO FrmIN24 IN '" & Application.StartupPath & "\Report\Report.mdb" & "' SELECT * FROM [" & TableName & "] Where [Number] > 0" _
            & TSFilter & " Order By [Number]")
        End If
        dbTemp.Close()
        ReportCon.Open()
        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [FrmIN24]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "FrmIN24")
        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [Save]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Save")
        ReportCon.Close()
        Call Print_Crystal(DataReportSet, 66, False)
        ' Cleared so the next report does not accumulate rows in DataReportSet.
        DataReportSet.Clear()
    End Sub
#End Region

#Region "Open_Form"
    ''' <summary>
    ''' Reads cell 22 as tNoInv, the last column (CodeInv) as tNumInv and the second-to-last
    ''' (NumInv) as T_NumRec. It then picks the form from the code, with tNoInv choosing between
    ''' forms that share a code. Each branch sets the New_Edit and Is_Save slot of the form it
    ''' opens. Codes other than 0, 2, 6, 7 and 8 open nothing.
    ''' </summary>
    Private Sub Open_Form()
        On Error Resume Next
        tNoInv = DG.Item(22, DG.CurrentRow.Index).Value
        tNumInv = DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value
        T_NumRec = DG.Item(DG.ColumnCount - 2, DG.CurrentRow.Index).Value
        Select Case tNumInv
            Case 0
                If tNoInv = "مبيعات" Then
                    Dim ID As New FrmSNA11
                    New_Edit(9) = Users_CheckL(62) : Is_Save(9) = False : GSearch(3) = ""
                    If Users_Check(10) Then ID.Show(Me) Else ID.ShowDialog(Me)
                ElseIf tNoInv = "مر.مبيعات" Then
                    Dim ID As New FrmSNA12
                    New_Edit(10) = Users_CheckL(62) : Is_Save(10) = False : GSearch(3) = ""
                    If Users_Check(10) Then ID.Show(Me) Else ID.ShowDialog(Me)
                End If
            Case 2
                If tNoInv = "إخراج" Then
                    Dim ID As New FrmSNA13
                    New_Edit(11) = Users_CheckL(72) : Is_Save(11) = False : GSearch(3) = ""
                    If Users_Check(10) Then ID.Show(Me) Else ID.ShowDialog(Me)
                ElseIf tNoInv = "إدخال" Then
                    Dim ID As New FrmSNA14
                    New_Edit(13) = Users_CheckL(52) : Is_Save(13) = False : GSearch(3) = ""
                    If Users_Check(10) Then ID.Show(Me) Else ID.ShowDialog(Me)
                ElseIf tNoInv = "مر.إخراج" Then
                    Dim ID As New FrmSNA15
                    New_Edit(19) = Users_EmpChk(32) : Is_Save(19) = False : GSearch(3) = ""
                    If Users_Check(10) Then ID.Show(Me) Else ID.ShowDialog(Me)
                End If
            Case 6
                Dim ID As New FrmSNA3
                Is_Save(15) = False : New_Edit(15) = Users_CheckL(82)
                If Users_Check(10) Then ID.Show(Me) Else ID.ShowDialog(Me)
            ' For code 7, only the first tNoInv literal opens FrmSNA41; every other text opens
            ' FrmSNA42.
            Case 7
                If tNoInv = "مناقلة" Then
                    Dim ID As New FrmSNA41
                    Is_Save(16) = False : New_Edit(16) = Users_CheckL(92)
                    If Users_Check(10) Then ID.Show(Me) Else ID.ShowDialog(Me)
                Else
                    Dim ID As New FrmSNA42
                    Is_Save(20) = False : New_Edit(20) = Users_CheckL(122)
                    If Users_Check(10) Then ID.Show(Me) Else ID.ShowDialog(Me)
                End If
            ' For code 8, Users_EmpChk(100) chooses between FrmSNA21 and FrmSNA22.
            Case 8
                New_Edit(18) = Users_CheckL(102)
                If Not Users_EmpChk(100) Then
                    Dim ID As New FrmSNA21
                    If Users_Check(10) Then ID.Show(Me) Else ID.ShowDialog(Me)
                Else
                    Dim ID As New FrmSNA22
                    If Users_Check(10) Then ID.Show(Me) Else ID.ShowDialog(Me)
                End If
        End Select
    End Sub
#End Region

#Region "DG_KeyDown"
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' SuppressKeyPress stops Enter from moving DG to the next row, so Open_Form reads the row
        ' the user pressed Enter on.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then e.SuppressKeyPress = True : Call Open_Form()
    End Sub
#End Region

#Region "DG_CellDoubleClick"
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then Call Open_Form()
    End Sub
#End Region

#Region "DG_CellClick"
    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        Index = 0
    End Sub
#End Region

#Region "OldDG_CellClick"
    Private Sub OldDG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles OldDG.CellClick
        Index = 1
    End Sub
#End Region

#Region "DG_CellFormatting"
    ''' <summary>
    ''' Shared by both grids. Each time any cell is formatted, it reassigns cyan rows alternating
    ''' with white on both grids.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting, OldDG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Cyan
        OldDG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
        OldDG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
#End Region

End Class
