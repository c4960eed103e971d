''' <summary>
''' Shows one account's movements over the F_Date–T_Date period as a statement, built from temporary
''' tables in Temp.mdb. TableName feeds the main grid DG, TableName1 feeds the optional OldDG, and
''' the names of both come from TTi and TTi1 at load. Get_Fields builds four parallel lists of field
''' name, width and two captions that line up with the SELECT column order, and Flex_Ref fills the
''' grids and the debit, credit and balance labels from them. Clicking a flagged invoice cell opens
''' a detail grid (NewDG) through New_Ref. Index tracks which of the three grids the print, export
''' and report buttons act on. The form shares globals such as T_NumRec, tNumInv and Checks with the
''' forms it opens, so NumCode keeps the account number apart from T_NumRec.
''' </summary>
Public Class FrmINA2
    ''' <summary>
    ''' Index selects the active grid: 0 is DG, 1 is OldDG and 2 is NewDG. New_Ref reads it to pick
    ''' the source table, so the click handlers set it before calling New_Ref and change it to 2
    ''' afterwards. DataSet1 holds both grid tables, DataSet2 holds the one-row totals query, and
    ''' DataSet3 holds the invoice detail rows.
    ''' </summary>
    Private Index As Byte = 0, _
    DataSet1 As New DataSet, DataSet2 As New DataSet, DataSet3 As New DataSet
    ''' <summary>
    ''' TableName is the main temporary table and TableName1 is the one shown in OldDG.
    ''' FrmINA2_FormClosing drops both, and it drops TableName1 only when OldDG is visible.
    ''' </summary>
    Dim TableName As String = "", TableName1 As String = ""
    ''' <summary>
    ''' W1, W2, W3 and W4 are the positions in Field_List of Serial, Qty, NoInv and SNumInv,
    ''' recorded by Get_Fields. Flex_Ref and Open_Form use them as grid column indexes, which is
    ''' valid because the lists follow the SELECT column order.
    ''' </summary>
    Dim i, Xi, NumCode, W1, W2, W3, W4 As Integer
    ''' <summary>
    ''' The ListBoxes are never shown; they serve as string lists kept index-aligned. Entry i of
    ''' each list describes column i of the grid query. TSFilter is appended straight after a WHERE
    ''' condition, so it must be empty or begin with its own connector.
    ''' </summary>
    Dim Width_List As New ListBox, Field_List As New ListBox, _
    TSFilter, STable As String, LastCol, LastRow As Integer
    Dim Caption1_List As New ListBox, Caption2_List As New ListBox, _
    DataRc As New OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Rebuilds the four parallel lists in the same order as the SELECT in Flex_Ref: Number, then
    ''' the entries Read_Records adds for STable, then NumInv and Code, and IsInvoice only when
    ''' Checks(2) and Checks(3) are both set. Number, NumInv and Code get width "0". The loop then
    ''' sets width 0 on fields the current options exclude.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Field_List.Items.Add("Number") : Width_List.Items.Add("0")
        Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        ' Read_Records receives all four lists in the same call, so whatever it adds stays at
        ' matching indexes in each list.
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 13)
        Field_List.Items.Add("NumInv") : Width_List.Items.Add("0")
        Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        Field_List.Items.Add("Code") : Width_List.Items.Add("0")
        Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        ' This is the same condition Flex_Ref uses to add [IsInvoice] to its SELECT, so both
        ' places must change together or the lists fall out of step with the grid columns.
        If Checks(2) And Checks(3) Then
            Field_List.Items.Add("IsInvoice") : Width_List.Items.Add("30")
            Caption1_List.Items.Add("#") : Caption2_List.Items.Add("#")
        End If
        ' The conditions in each case run one after another, so any one of them can zero the
        ' width. Item-level columns keep their width only when Checks(2) is set and Checks(3) is
        ' not. For example, Color keeps width only with Checks(8) and Checks(2) set and Checks(3)
        ' clear.
        For i As Integer = 0 To Field_List.Items.Count - 1
            Select Case Field_List.Items(i)
                Case "CodeA", "NameA"
                    If Checks(14) = False Then Width_List.Items(i) = 0
                Case "SNumInv", "SNumDoc", "Cheque", "ChequeV", "Tdate"
                    If Checks(13) = False Then Width_List.Items(i) = 0
                    ' W4 is recorded whatever the width. Open_Form reads this column to choose
                    ' between the two forms for type 2.
                    If Field_List.Items(i) = "SNumInv" Then W4 = i
                Case "Ccode", "Customer"
                    If Checks(1) = False Then Width_List.Items(i) = 0
                Case "SalesMan"
                    If Checks(6) = False Then Width_List.Items(i) = 0
                Case "Stock"
                    If Checks(5) = False Then Width_List.Items(i) = 0
                    If Checks(2) = False Then Width_List.Items(i) = 0
                    If Checks(3) Then Width_List.Items(i) = 0
                Case "SGroup"
                    If Checks(4) = False Then Width_List.Items(i) = 0
                    If Checks(2) = False Then Width_List.Items(i) = 0
                    If Checks(3) Then Width_List.Items(i) = 0
                Case "Serial"
                    If Checks(3) Then Width_List.Items(i) = 0
                    If Checks(2) = False Then Width_List.Items(i) = 0
                    ' Serial also depends on Checks(9), but only while Users_Check(11) is set. W1
                    ' is recorded in every case because Flex_Ref moves this column by index.
                    If Users_Check(11) Then If Checks(9) = False Then Width_List.Items(i) = 0
                    W1 = i
                Case "Mensure"
                    If Checks(7) = False Then Width_List.Items(i) = 0
                    If Checks(2) = False Then Width_List.Items(i) = 0
                    If Checks(3) Then Width_List.Items(i) = 0
                Case "Color"
                    If Checks(8) = False Then Width_List.Items(i) = 0
                    If Checks(2) = False Then Width_List.Items(i) = 0
                    If Checks(3) Then Width_List.Items(i) = 0
                Case "Discount"
                    If Users_Check(20) = False Then Width_List.Items(i) = 0
                    If Checks(2) = False Then Width_List.Items(i) = 0
                    If Checks(3) Then Width_List.Items(i) = 0
                Case "VAT"
                    If Users_Check(17) = False Then Width_List.Items(i) = 0
                    If Checks(2) = False Then Width_List.Items(i) = 0
                    If Checks(3) Then Width_List.Items(i) = 0
                Case "Note"
                    If Checks(12) = False Then Width_List.Items(i) = 0
                    If Checks(2) = False Then Width_List.Items(i) = 0
                    If Checks(3) Then Width_List.Items(i) = 0
                Case "Date1", "Date2"
                    If Checks(11) = False Then Width_List.Items(i) = 0
                    If Checks(2) = False Then Width_List.Items(i) = 0
                    If Checks(3) Then Width_List.Items(i) = 0
                Case "Pay", "CodeI", "NameI", "Qty", "Type", "Uprice", "Total"
                    If Checks(2) = False Then Width_List.Items(i) = 0
                    If Checks(3) Then Width_List.Items(i) = 0
                    If Field_List.Items(i) = "Qty" Then W2 = i
                Case "NoInv" : W3 = i
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Get_Fields runs before the size is set, so the lists exist when Flex_Ref later reads them.
    ''' The resize itself triggers FrmINA2_SizeChanged to lay out the controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    ''' <summary>
    ''' Works from the change in GroupBox1 width rather than absolute sizes. Xi takes the old width
    ''' and then becomes the difference, which widens the grids and moves the right-aligned labels
    ''' by that amount. Example: a form width of 1000 makes GroupBox1 960; if it was 900, each grid
    ''' grows by 60.
    ''' </summary>
    Private Sub FrmINA2_SizeChanged(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        NewDG.Width = NewDG.Width + Xi : OldDG.Width = OldDG.Width + Xi
        SName.Left = SName.Left + Xi
        SMoney.Left = SMoney.Left + Xi : SubTotal.Width = SubTotal.Width + Xi
        ' When OldDG is visible, DG sits 10 below it and loses OldDG's height. The margin is 72
        ' instead of 62 to cover that extra gap.
        If OldDG.Visible Then
            DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - _
            SubTotal.Height - OldDG.Height - 72 : DG.Top = OldDG.Top + OldDG.Height + 10
        Else
            DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - _
            SubTotal.Height - 62
        End If
        ' The three total labels share the SubTotal width in equal thirds.
        Maden.Width = SubTotal.Width / 3 : Daen.Width = SubTotal.Width / 3
        Rased.Width = SubTotal.Width / 3
    End Sub
    ''' <summary>
    ''' Enables the action buttons only when DG has rows, using the user permission checks. P08 is
    ''' set from Users_CheckL(0) after the branch, so its state ends up the same whether or not
    ''' there are rows.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P04.Enabled = Users_EmpChk(12) : P06.Enabled = Users_CheckL(154)
            P09.Enabled = Users_CheckL(154) : P10.Enabled = Users_EmpChk(12)
            P12.Enabled = Users_CheckL(154)
        Else : P04.Enabled = False : P12.Enabled = False : P06.Enabled = False
            P08.Enabled = False : P09.Enabled = False : P10.Enabled = False
        End If
        P08.Enabled = Users_CheckL(0)
    End Sub
    ''' <summary>
    ''' Reloads DG, and OldDG when visible, from the temporary tables, then recomputes the balance
    ''' and totals. DataSet1 is cleared first so a repeat fill does not add rows to the earlier
    ''' tables. TempCon stays open for every query in the method and is closed at the end.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor : DataSet1.Clear() : TempCon.Open()
        If OldDG.Visible Then
            OldDG.DataBindings.Clear() : OldDG.DataMember = "" : OldDG.ClearSelection()
            OldDG.DataSource = Nothing
            ' When IsInvoice is selected, the grid lists only header rows (Detail = False).
            ' Otherwise it lists every row with a positive Number. The column list must match
            ' Get_Fields, because Flex_Size_Caption applies widths and captions by index.
            If Checks(2) And Checks(3) Then
                DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], " & STable & _
                ", [NumInv], [Code], [IsInvoice] FROM [" & TableName1 & _
                "] Where [Detail] = False" & TSFilter & " Order By [Number]", TempCon)
            Else
                DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], " & STable & _
                ", [NumInv], [Code] FROM [" & TableName1 & "] Where [Number] > 0" _
                & TSFilter & " Order By [Number]", TempCon)
            End If
            DataRc.Fill(DataSet1, TableName1) : OldDG.DataSource = DataSet1
            OldDG.DataMember = TableName1 : Flex_Size_Caption(OldDG, Field_List, _
            Caption2_List, Width_List)
            ' Without Users_Check(11), Serial is shown two places later and Qty one place later
            ' than their data positions. For example, Serial at index 5 displays at position 7.
            If Users_Check(11) = False Then
                OldDG.Columns(W1).DisplayIndex = W1 + 2
                OldDG.Columns(W2).DisplayIndex = W2 + 1
            End If
        End If
        DG.DataBindings.Clear() : DG.DataMember = "" : DG.ClearSelection()
        DG.DataSource = Nothing
        If Checks(2) And Checks(3) Then
            DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], " & STable & _
            ", [NumInv], [Code], [IsInvoice] FROM [" & TableName & _
            "] Where [Detail] = False" & TSFilter & " Order By [Number]", TempCon)
        Else
            DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], " & STable & _
            ", [NumInv], [Code] FROM [" & TableName & "] Where [Number] > 0" _
            & TSFilter & " Order By [Number]", TempCon)
        End If
        ' Err is cleared just before the DG fill, so under On Error Resume Next only an error from
        ' this fill reaches the message box.
        Err.Clear()
        DataRc.Fill(DataSet1, TableName)
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
        DG.DataSource = DataSet1
        DG.DataMember = TableName : S_Enabled() : Flex_Size_Caption(DG, Field_List, _
        Caption2_List, Width_List)
        If Users_Check(11) = False Then
            DG.Columns(W1).DisplayIndex = W1 + 2
            DG.Columns(W2).DisplayIndex = W2 + 1
        End If
        ' The balance label takes Rased and SRased from the last row of the loaded table, which is
        ' the last row in Number order.
        If DG.RowCount > 0 Then
            Rased.Text = "الرصيد : " & DataSet1.Tables(TableName).Rows( _
            DataSet1.Tables(TableName).Rows.Count - 1)("Rased").ToString & " " & _
            DataSet1.Tables(TableName).Rows(DataSet1.Tables(TableName).Rows.Count - 1)("SRased").ToString
            ' The comparison is against the whole SMoney label text, after load has appended
            ' tCodeR to it. In that case each amount is converted by SolM before summing:
            ' multiplied when Users_Check(33) is set and divided otherwise. In the other branch
            ' both queries are plain sums.
            If SMoney.Text = "العملة المستخدمة : مختلفة" Then
                If Users_Check(33) Then
                    DataRc = New OleDb.OleDbDataAdapter("Select Sum([Maden] * [SolM]) AS SMaden, Sum([Daen] * [SolM]) AS SDaen FROM [" & _
                    TableName & "] Where [Number] > 0" & TSFilter, TempCon)
                    DataRc.Fill(DataSet2, TableName)
                Else
                    DataRc = New OleDb.OleDbDataAdapter("Select Sum([Maden] / [SolM]) AS SMaden, Sum([Daen] / [SolM]) AS SDaen FROM [" & _
                    TableName & "] Where [Number] > 0" & TSFilter, TempCon)
                    DataRc.Fill(DataSet2, TableName)
                End If
            Else
                If Users_Check(33) Then
                    DataRc = New OleDb.OleDbDataAdapter("Select Sum([Maden]) AS SMaden, Sum([Daen]) AS SDaen FROM [" & _
                    TableName & "] Where [Number] > 0" & TSFilter, TempCon)
                    DataRc.Fill(DataSet2, TableName)
                Else
                    DataRc = New OleDb.OleDbDataAdapter("Select Sum([Maden]) AS SMaden, Sum([Daen]) AS SDaen FROM [" & _
                    TableName & "] Where [Number] > 0" & TSFilter, TempCon)
                    DataRc.Fill(DataSet2, TableName)
                End If
            End If
            ' Val turns a null or empty sum into 0, and the result is rounded to Users_Digits
            ' decimals. DataSet2 is then cleared so the next refresh reads a fresh single row.
            Maden.Text = "مجموع مدين : " & Math.Round(Val(DataSet2.Tables( _
            TableName).Rows(0)("SMaden").ToString), Users_Digits)
            Daen.Text = "مجموع دائن : " & Math.Round(Val(DataSet2.Tables( _
            TableName).Rows(0)("SDaen").ToString), Users_Digits)
            DataSet2.Clear()
        Else : Rased.Text = "الرصيد : 0" : Maden.Text = "مجموع مدين : 0"
            Daen.Text = "مجموع دائن : 0"
        End If
        TempCon.Close() : Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Loads the detail rows of one invoice into NewDG. The rows are matched on NumInv = T_NumRec,
    ''' Code = tNumInv and Detail = True. The click handlers set T_NumRec and tNumInv just before
    ''' calling this. Headers, widths and visibility are then assigned by column position.
    ''' </summary>
    Private Sub New_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor : NewDG.DataBindings.Clear()
        TempCon.Open() : NewDG.DataMember = "" : NewDG.ClearSelection()
        NewDG.DataSource = Nothing : DataSet3.Clear()
        ' Index is still 1 here when the click came from OldDG, so detail comes from TableName1. A
        ' click from DG arrives with Index 0 and reads TableName.
        If Index = 1 Then
            ' The two SELECTs order the columns differently: with Users_Check(11), Serial follows
            ' NameI and Qty comes before Type. The header and width blocks below branch on the
            ' same flag so the positions match.
            If Users_Check(11) Then
                DataRc = New OleDb.OleDbDataAdapter( _
                "SELECT [Number], [Stock], SGroup , [CodeI], [NameI], [Serial], [Mensure], [Color], [Qty], [Type], [Discount], [VAT], [UPrice], [Total], [Note], [Date1], [Date2], [Detail] FROM [" & TableName1 & _
                "] Where [NumInv] = " & T_NumRec & " And [Code] = " & tNumInv & _
                " And [Detail] = True" & TSFilter & _
                " Order By [Number]", TempCon)
            Else
                DataRc = New OleDb.OleDbDataAdapter( _
                "SELECT [Number], [Stock], SGroup , [CodeI], [NameI], [Mensure], [Color], [Serial], [Type], [Qty], [Discount], [VAT], [UPrice], [Total], [Note], [Date1], [Date2], [Detail] FROM [" & TableName1 & _
                "] Where [NumInv] = " & T_NumRec & " And [Code] = " & tNumInv & _
                " And [Detail] = True" & TSFilter & _
                " Order By [Number]", TempCon)
            End If
            DataRc.Fill(DataSet3, TableName1)
            NewDG.DataSource = DataSet3 : NewDG.DataMember = TableName1
        Else
            If Users_Check(11) Then
                DataRc = New OleDb.OleDbDataAdapter( _
                "SELECT [Number], [Stock], SGroup , [CodeI], [NameI], [Serial], [Mensure], [Color], [Qty], [Type], [Discount], [VAT], [UPrice], [Total], [Note], [Date1], [Date2], [Detail] FROM [" & TableName & _
                "] Where [NumInv] = " & T_NumRec & " And [Code] = " & tNumInv & _
                " And [Detail] = True" & TSFilter & _
                " Order By [Number]", TempCon)
            Else
                DataRc = New OleDb.OleDbDataAdapter( _
                "SELECT [Number], [Stock], SGroup , [CodeI], [NameI], [Mensure], [Color], [Serial], [Type], [Qty], [Discount], [VAT], [UPrice], [Total], [Note], [Date1], [Date2], [Detail] FROM [" & TableName & _
                "] Where [NumInv] = " & T_NumRec & " And [Code] = " & tNumInv & _
                " And [Detail] = True" & TSFilter & _
                " Order By [Number]", TempCon)
            End If
            DataRc.Fill(DataSet3, TableName)
            NewDG.DataSource = DataSet3 : NewDG.DataMember = TableName
        End If
        NewDG.Columns(1).HeaderText = "المستودع" : NewDG.Columns(2).HeaderText = "المجموعة"
        NewDG.Columns(3).HeaderText = "رمز المادة"
        ' A tNumInv of 9 gets a different layout. Column 4 gets another caption, and the
        ' item-level columns are hidden or widened rather than sized as usual.
        If tNumInv = 9 Then
            NewDG.Columns(4).HeaderText = "البيــــــان"
        Else : NewDG.Columns(4).HeaderText = "إسم المادة"
        End If
        If Users_Check(11) Then
            NewDG.Columns(5).HeaderText = "Serial No" : NewDG.Columns(6).HeaderText = "القياس"
            NewDG.Columns(7).HeaderText = "اللون" : NewDG.Columns(8).HeaderText = "الكمية"
            NewDG.Columns(9).HeaderText = "الوحدة"
        Else
            NewDG.Columns(5).HeaderText = "القياس" : NewDG.Columns(6).HeaderText = "اللون"
            NewDG.Columns(7).HeaderText = "الكمية" : NewDG.Columns(8).HeaderText = "معدل التحويل"
            NewDG.Columns(9).HeaderText = "ما يعادل"
        End If
        NewDG.Columns(10).HeaderText = "الحسم" : NewDG.Columns(11).HeaderText = "الضريبة"
        NewDG.Columns(12).HeaderText = "السعر الإفرادي" : NewDG.Columns(13).HeaderText = "السعر الإجمالي"
        NewDG.Columns(14).HeaderText = "ملاحظات" : NewDG.Columns(15).HeaderText = "تاريخ الإنتاج"
        NewDG.Columns(16).HeaderText = "تاريخ الصلاحية"
        ' Column 0 (Number) and column 17 (Detail) are always hidden. Column 4 fills the remaining
        ' width.
        NewDG.Columns(0).Visible = False
        If Checks(5) And tNumInv <> 9 Then NewDG.Columns(1).Width = 100 Else NewDG.Columns(1).Visible = False
        If Checks(4) And tNumInv <> 9 Then NewDG.Columns(2).Width = 100 Else NewDG.Columns(2).Visible = False
        If tNumInv <> 9 Then NewDG.Columns(3).Width = 100 Else NewDG.Columns(3).Visible = False
        If Users_Check(11) Then
            If Checks(9) And tNumInv <> 9 Then NewDG.Columns(5).Width = 100 Else NewDG.Columns(5).Visible = False
            If Checks(7) And tNumInv <> 9 Then NewDG.Columns(6).Width = 100 Else NewDG.Columns(6).Visible = False
            If Checks(8) And tNumInv <> 9 Then NewDG.Columns(7).Width = 100 Else NewDG.Columns(7).Visible = False
            If tNumInv <> 9 Then
                NewDG.Columns(8).Width = 70 : NewDG.Columns(9).Width = 60
            Else
                NewDG.Columns(8).Width = 100 : NewDG.Columns(9).Visible = False
            End If
        Else
            If Checks(7) And tNumInv <> 9 Then NewDG.Columns(5).Width = 100 Else NewDG.Columns(5).Visible = False
            If Checks(8) And tNumInv <> 9 Then NewDG.Columns(6).Width = 100 Else NewDG.Columns(6).Visible = False
            If tNumInv <> 9 Then NewDG.Columns(7).Width = 70 Else NewDG.Columns(7).Visible = False
            If tNumInv <> 9 Then
                NewDG.Columns(8).Width = 60 : NewDG.Columns(9).Width = 70
            Else
                NewDG.Columns(9).Width = 100 : NewDG.Columns(8).Visible = False
            End If
        End If
        If Users_Check(20) And tNumInv <> 9 Then NewDG.Columns(10).Width = 60 _
        Else NewDG.Columns(10).Visible = False
        If Users_Check(17) And tNumInv <> 9 Then NewDG.Columns(11).Width = 60 _
        Else NewDG.Columns(11).Visible = False
        If tNumInv <> 9 Then
            NewDG.Columns(12).Width = 80 : NewDG.Columns(13).Width = 80
        Else : NewDG.Columns(12).Width = 100 : NewDG.Columns(13).Width = 110
        End If
        If Checks(12) And tNumInv <> 9 Then NewDG.Columns(14).Width = 110 _
        Else If Checks(12) And tNumInv = 9 Then NewDG.Columns(14).Width = 150 Else NewDG.Columns(14).Visible = False
        If Checks(11) And tNumInv <> 9 Then NewDG.Columns(15).Width = 90 : NewDG.Columns(16).Width = 90 Else NewDG.Columns(15).Visible = False : NewDG.Columns(16).Visible = False
        NewDG.Columns(17).Visible = False
        NewDG.Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        TempCon.Close() : Me.Cursor = Cursors.Default : NewDG.Focus()
    End Sub
    ''' <summary>
    ''' Escape closes the form. F5 hides the detail grid and reloads the grids with the current
    ''' filter.
    ''' </summary>
    Private Sub FrmINA2_KeyDown(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            NewDG.Visible = False : Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' The order matters. The table names must be set before Auto_Size and Flex_Ref use them.
    ''' NumCode copies T_NumRec before other handlers overwrite that shared global, so NumCode stays
    ''' the account number used by P04, P10 and P12.
    ''' </summary>
    Private Sub FrmINA2_Load(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles MyBase.Load
        NewDG.Visible = False : OldDG.Visible = Checks(19) : TSFilter = ""
        TableName = TTi : TableName1 = TTi1 : Auto_Size()
        SMoney.Text &= tCodeR : AMoney.Text &= tMoney : NumCode = T_NumRec
        Flex_Ref() : SName.Text &= tCode & " - " & tName
        Me.Text = "حركة زبون محدد - خلال الفترة من " & F_Date & " ولغاية " & T_Date
    End Sub
    ''' <summary>
    ''' Reopens dbTemp on Temp.mdb and drops the temporary tables this form read. A State of 1 means
    ''' the ADODB connection is open, so it is closed before reopening on the new path.
    ''' </summary>
    Private Sub FrmINA2_FormClosing(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        dbTemp.Execute("Drop table [" & TableName & "]")
        If OldDG.Visible Then dbTemp.Execute("Drop table [" & TableName1 & "]")
        dbTemp.Close() : DataSet1.Clear() : DataSet3.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' T_NumRec is set to 13 before the filter dialog opens. The dialog reports success through
    ''' PassGo and the condition text through SFilter, and the grids are then reloaded with that
    ''' condition.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 13 : NewDG.Visible = False : FrmFilterA.ShowDialog(Me)
        If PassGo Then TSFilter = SFilter : Flex_Ref()
    End Sub
    ''' <summary>
    ''' Opens FrmANA2 with T_NumRec restored to NumCode, because clicks in the grids reuse T_NumRec
    ''' for invoice numbers. Users_Check(10) chooses a modeless window over a modal one.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        Dim Frm As New FrmANA2
        New_Edit(1) = Users_EmpChk(12) : T_NumRec = NumCode : GSearch(2) = ""
        If Users_Check(10) Then Frm.Show(Me) Else Frm.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Prints the grid chosen by Index. Only the main grid gets the debit, credit and balance
    ''' footer.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles P06.Click
        Header = "كشف " & SName.Text & " - خلال الفترة من " & F_Date & _
        " ولغاية " & T_Date
        If Index = 0 Then
            Footer = Maden.Text & "   " & Daen.Text & "   " & Rased.Text
            Print_DataGridView(DG)
        ElseIf Index = 1 Then : Footer = "" : Print_DataGridView(OldDG)
        ElseIf Index = 2 Then : Footer = "" : Print_DataGridView(NewDG)
        End If
    End Sub
    Private Sub P07_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles P07.Click
        NewDG.Visible = False : Flex_Ref()
    End Sub
    ''' <summary>
    ''' After the dialog succeeds, the field lists are rebuilt before the reload, so the widths and
    ''' captions match any change it made.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 13 : NewDG.Visible = False : FrmFixedA.ShowDialog(Me)
        If PassGo Then Get_Fields() : Flex_Ref()
    End Sub
    Private Sub P09_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles P09.Click
        If Index = 0 Then
            ExpExcelA.DG = DG : ExpExcelA.ShowDialog(Me)
        ElseIf Index = 1 Then
            ExpExcelA.DG = OldDG : ExpExcelA.ShowDialog(Me)
        ElseIf Index = 2 Then
            ExpExcelA.DG = NewDG : ExpExcelA.ShowDialog(Me)
        End If
    End Sub
    ''' <summary>
    ''' After confirmation, stores T_Date as the account's date and marks the account's ACC_E rows
    ''' in the period via [Abeer]. The date and boolean literals follow each database's syntax:
    ''' quoted strings for SQL Server and MySQL, #-delimited dates for Access, and the string 'True'
    ''' for SQL Server.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles P10.Click
        On Error GoTo P10_Err
        ' The style value 36 is MsgBoxStyle.Question (32) plus YesNo (4).
        If MsgBox("مطابقة رصيد " & SName.Text & " بتاريخ : " & T_Date _
        & vbCr & "فهل أنت متأكد من المطابقة ؟", 36, STitle) = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor : Open_Net()
            Data_UpDate("ACC_A", "[Date] = '" & Format(T_Date, S_Date) & _
            "'", " Where [Number] = " & NumCode)
            If DatabaseType = DBType.SqlServer Then
                Data_UpDate("ACC_E", "[Abeer] = 'True'", " Where [Date] >= '" & _
    Format(F_Date, R_Date) & "' And [Date] <= '" & Format(T_Date, R_Date) & _
    "' And [NumCode] = " & NumCode)
            ElseIf DatabaseType = DBType.Access Then
                Data_UpDate("ACC_E", "[Abeer] = True", " Where [Date] >= #" & _
    Format(F_Date, R_Date) & "# And [Date] <= #" & Format(T_Date, R_Date) & _
    "# And [NumCode] = " & NumCode)
            ElseIf DatabaseType = DBType.MySQL Then
                Data_UpDate("ACC_E", "[Abeer] = True", " Where [Date] >= '" & _
    Format(F_Date, R_Date) & "' And [Date] <= '" & Format(T_Date, R_Date) & _
    "' And [NumCode] = " & NumCode)
            End If
            Me.Cursor = Cursors.Default : Close_Net()
        End If
        Exit Sub
' The error text is saved and Resume moves to P10_Fail, which clears the active error. The cleanup
' that follows then runs under Resume Next, so a failure inside Close_Net does not stop the
' message from appearing.
P10_Err:
        Dim ErrText As String = Err.Description
        Resume P10_Fail
P10_Fail:
        On Error Resume Next
        Me.Cursor = Cursors.Default : Close_Net()
        MsgBox(ErrText, MsgBoxStyle.Critical, STitle)
    End Sub
    ''' <summary>
    ''' Builds the report data in Report.mdb and prints it. First it empties ACC_A, Save and FrmAN2.
    ''' It then writes one Save row with the period and label texts, and one ACC_A row copied from
    ''' the account's record. Finally it copies the active grid's temporary rows into FrmAN2 and
    ''' loads all three tables into DataReportSet.
    ''' </summary>
    Private Sub P12_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles P12.Click
        On Error Resume Next
        Dim DataSet As New DataSet, rsRecordSet As New ADODB.Recordset
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
        dbTemp.Execute("Delete * From ACC_A") : dbTemp.Execute("Delete * From [Save]")
        dbTemp.Execute("Delete * From FrmAN2")
        ' Rows are added only when Open_Rec returns 0 for the opened recordset.
        If Open_Rec(dbTemp, rsRecordSet, "Select * From [Save]") = 0 Then
            rsRecordSet.AddNew() : rsRecordSet.Fields("FDate").Value = F_Date
            rsRecordSet.Fields("TDate").Value = T_Date : rsRecordSet.Fields("SMoney").Value = SMoney.Text
            rsRecordSet.Fields("AMoney").Value = AMoney.Text
            rsRecordSet.Fields("SName").Value = SName.Text : rsRecordSet.Fields("Text01").Value = Maden.Text
            rsRecordSet.Fields("Text02").Value = Daen.Text : rsRecordSet.Fields("Text03").Value = Rased.Text
            rsRecordSet.Update()
        End If
        ' The account record is read by NumCode, and its first row is copied field by field into
        ' the report's ACC_A table.
        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Number] = " & NumCode, _
        "ACC_A", DataSet)
        If Open_Rec(dbTemp, rsRecordSet, "Select * From ACC_A") = 0 Then
            rsRecordSet.AddNew()
            rsRecordSet.Fields("Number").Value = NumCode : rsRecordSet.Fields("Code").Value = DataSet.Tables("ACC_A").Rows( _
            0)("Code").ToString : rsRecordSet.Fields("Name").Value = _
            DataSet.Tables("ACC_A").Rows(0)("Name").ToString : rsRecordSet.Fields("CodeR").Value = _
            DataSet.Tables("ACC_A").Rows(0)("CodeR").ToString : rsRecordSet.Fields("NameR").Value = _
            DataSet.Tables("ACC_A").Rows(0)("NameR").ToString : rsRecordSet.Fields("Mos").Value = _
            DataSet.Tables("ACC_A").Rows(0)("Mos").ToString : rsRecordSet.Fields("NoName").Value = _
            DataSet.Tables("ACC_A").Rows(0)("NoName").ToString : rsRecordSet.Fields( _
            "SNoName").Value = DataSet.Tables("ACC_A").Rows(0)("SNoName").ToString : rsRecordSet.Fields( _
            "SNoNameE").Value = DataSet.Tables("ACC_A").Rows(0)("SNoNameE").ToString : rsRecordSet.Fields( _
            "NameKh").Value = DataSet.Tables("ACC_A").Rows(0)("NameKh").ToString : rsRecordSet.Fields( _
            "NameKhE").Value = DataSet.Tables("ACC_A").Rows(0)("NameKhE").ToString : rsRecordSet.Fields( _
            "Maden").Value = DataSet.Tables("ACC_A").Rows(0)("Maden").ToString : rsRecordSet.Fields( _
            "Daen").Value = DataSet.Tables("ACC_A").Rows(0)("Daen").ToString : rsRecordSet.Fields( _
            "Sol").Value = DataSet.Tables("ACC_A").Rows(0)("Sol").ToString : rsRecordSet.Fields( _
            "Bak").Value = DataSet.Tables("ACC_A").Rows(0)("Bak").ToString : rsRecordSet.Fields( _
            "Rased").Value = DataSet.Tables("ACC_A").Rows(0)("Rased").ToString : rsRecordSet.Fields( _
            "SRased").Value = DataSet.Tables("ACC_A").Rows(0)("SRased").ToString : rsRecordSet.Fields( _
            "SRasedE").Value = DataSet.Tables("ACC_A").Rows(0)("SRasedE").ToString : rsRecordSet.Fields( _
            "Money").Value = DataSet.Tables("ACC_A").Rows(0)("Money").ToString : rsRecordSet.Fields( _
            "RMoney").Value = DataSet.Tables("ACC_A").Rows(0)("RMoney").ToString : rsRecordSet.Fields( _
            "Kind").Value = DataSet.Tables("ACC_A").Rows(0)("Kind").ToString : rsRecordSet.Fields( _
            "KindE").Value = DataSet.Tables("ACC_A").Rows(0)("KindE").ToString : rsRecordSet.Fields( _
            "KindR").Value = DataSet.Tables("ACC_A").Rows(0)("KindR").ToString : rsRecordSet.Fields( _
            "Note").Value = DataSet.Tables("ACC_A").Rows(0)("Note").ToString : rsRecordSet.Fields( _
            "Nationality").Value = DataSet.Tables("ACC_A").Rows(0)("Nationality").ToString : rsRecordSet.Fields( _
            "Phone1").Value = DataSet.Tables("ACC_A").Rows(0)("Phone1").ToString : rsRecordSet.Fields( _
            "Phone2").Value = DataSet.Tables("ACC_A").Rows(0)("Phone2").ToString : rsRecordSet.Fields( _
            "Phone3").Value = DataSet.Tables("ACC_A").Rows(0)("Phone3").ToString : rsRecordSet.Fields( _
            "Fax").Value = DataSet.Tables("ACC_A").Rows(0)("Fax").ToString : rsRecordSet.Fields( _
            "Identity").Value = DataSet.Tables("ACC_A").Rows(0)("Identity").ToString : rsRecordSet.Fields( _
            "EMail").Value = DataSet.Tables("ACC_A").Rows(0)("EMail").ToString : rsRecordSet.Fields( _
            "Web").Value = DataSet.Tables("ACC_A").Rows(0)("Web").ToString : rsRecordSet.Fields( _
            "Addr1").Value = DataSet.Tables("ACC_A").Rows(0)("Addr1").ToString : rsRecordSet.Fields( _
            "Addr2").Value = DataSet.Tables("ACC_A").Rows(0)("Addr2").ToString : rsRecordSet.Fields( _
            "Addr3").Value = DataSet.Tables("ACC_A").Rows(0)("Addr3").ToString : rsRecordSet.Fields( _
            "Addr4").Value = DataSet.Tables("ACC_A").Rows(0)("Addr4").ToString : rsRecordSet.Fields( _
            "Addr5").Value = DataSet.Tables("ACC_A").Rows(0)("Addr5").ToString : rsRecordSet.Fields( _
            "Addr6").Value = DataSet.Tables("ACC_A").Rows(0)("Addr6").ToString : rsRecordSet.Fields( _
            "TSale").Value = DataSet.Tables("ACC_A").Rows(0)("TSale").ToString : rsRecordSet.Fields( _
            "TSaleE").Value = DataSet.Tables("ACC_A").Rows(0)("TSaleE").ToString : rsRecordSet.Fields( _
            "Discount").Value = DataSet.Tables("ACC_A").Rows(0)("Discount").ToString : rsRecordSet.Fields( _
            "Gift").Value = DataSet.Tables("ACC_A").Rows(0)("Gift").ToString : rsRecordSet.Fields( _
            "TPay").Value = DataSet.Tables("ACC_A").Rows(0)("TPay").ToString : rsRecordSet.Fields( _
            "TPayE").Value = DataSet.Tables("ACC_A").Rows(0)("TPayE").ToString : rsRecordSet.Fields( _
            "Day").Value = DataSet.Tables("ACC_A").Rows(0)("Day").ToString : rsRecordSet.Fields( _
            "PayPer").Value = DataSet.Tables("ACC_A").Rows(0)("PayPer").ToString
            rsRecordSet.Update()
        End If
        rsRecordSet.Close() : DataSet.Clear() : dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
        Application.StartupPath & "\Temp\Temp.mdb")
        ' The Jet IN clause lets the Temp.mdb connection insert directly into FrmAN2 in
        ' Report.mdb. Index 1 copies from TableName1, and any other Index copies from TableName.
        If Index = 1 Then
            dbTemp.Execute("INSERT INTO FrmAN2 IN '" & Application.StartupPath & _
            "\Report\Report.mdb' SELECT * FROM [" & TableName1 & _
            "] Where [Number] > 0" & TSFilter & " Order By [Number]")
        Else
            dbTemp.Execute("INSERT INTO FrmAN2 IN '" & Application.StartupPath & _
            "\Report\Report.mdb' SELECT * FROM [" & TableName & _
            "] Where [Number] > 0" & TSFilter & " Order By [Number]")
        End If
        dbTemp.Close() : ReportCon.Open()
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM ACC_A", _
        ReportCon) : DataReportAdapter.Fill(DataReportSet, "ACC_A")
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [FrmAN2]", _
        ReportCon) : DataReportAdapter.Fill(DataReportSet, "FrmAN2")
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [Save]", _
        ReportCon) : DataReportAdapter.Fill(DataReportSet, "Save")
        ReportCon.Close()
        ' Report 9 is used when Checks(2) is clear and report 10 when it is set. DataReportSet is
        ' cleared afterwards so the next run does not add to these rows.
        If Checks(2) = False Then
            Print_Crystal(DataReportSet, 9, False)
        Else
            Print_Crystal(DataReportSet, 10, False)
        End If
        DataReportSet.Clear()
    End Sub
    ''' <summary>
    ''' Opens the form for the selected DG row's document. The key columns are found from the end of
    ''' the grid: with IsInvoice present, Code is at ColumnCount - 2 and NumInv at ColumnCount - 3;
    ''' without it, each moves one place right. For example, in a 10-column grid with IsInvoice,
    ''' Code is column 8.
    ''' </summary>
    Private Sub Open_Form()
        On Error Resume Next
        If Checks(2) And Checks(3) Then
            tNumInv = DG(DG.ColumnCount - 2, DG.CurrentRow.Index).Value
            T_NumRec = DG(DG.ColumnCount - 3, DG.CurrentRow.Index).Value
        Else
            tNumInv = DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value
            T_NumRec = DG(DG.ColumnCount - 2, DG.CurrentRow.Index).Value
        End If
        ' tNoInv comes from the NoInv column recorded in W3. For types 5 and 7 its text picks the
        ' form, and a value matching none of the listed labels opens nothing.
        tNoInv = DG(W3, DG.CurrentRow.Index).Value
        Select Case tNumInv
            ' For type 2 an empty SNumInv cell (column W4) selects FrmQNA1, and any other value
            ' selects FrmQNA2. Each branch first resets its Is_Save slot and sets New_Edit from a
            ' permission check.
            Case 2
                If DG(W4, DG.CurrentRow.Index).Value = "" Then
                    Dim Frm As New FrmQNA1 : Is_Save(12) = False
                    New_Edit(12) = Users_CheckL(32)
                    If Users_Check(10) Then Frm.Show(Me) Else Frm.ShowDialog(Me)
                Else
                    Dim Frm As New FrmQNA2 : Is_Save(21) = False : New_Edit(21) = Users_CheckL(22)
                    If Users_Check(10) Then Frm.Show(Me) Else Frm.ShowDialog(Me)
                End If
            Case 5
                If tNoInv = "مبيعات" Then
                    Dim Frm As New FrmSNA11 : New_Edit(9) = Users_CheckL(62)
                    Is_Save(9) = False : GSearch(3) = ""
                    If Users_Check(10) Then Frm.Show(Me) Else Frm.ShowDialog(Me)
                ElseIf tNoInv = "مر.مبيعات" Then
                    Dim Frm As New FrmSNA12 : New_Edit(10) = Users_CheckL(62)
                    Is_Save(10) = False : GSearch(3) = ""
                    If Users_Check(10) Then Frm.Show(Me) Else Frm.ShowDialog(Me)
                End If
            Case 7
                If tNoInv = "إخراج" Then
                    Dim Frm As New FrmSNA13 : New_Edit(11) = Users_CheckL(72)
                    Is_Save(11) = False : GSearch(3) = ""
                    If Users_Check(10) Then Frm.Show(Me) Else Frm.ShowDialog(Me)
                ElseIf tNoInv = "إدخال" Then
                    Dim Frm As New FrmSNA14 : New_Edit(13) = Users_CheckL(52)
                    Is_Save(13) = False : GSearch(3) = ""
                    If Users_Check(10) Then Frm.Show(Me) Else Frm.ShowDialog(Me)
                ElseIf tNoInv = "مر.إخراج" Then
                    Dim Frm As New FrmSNA15 : New_Edit(19) = Users_EmpChk(32)
                    Is_Save(19) = False : GSearch(3) = ""
                    If Users_Check(10) Then Frm.Show(Me) Else Frm.ShowDialog(Me)
                End If
            ' Type 8 picks FrmSNA21 or FrmSNA22 from Users_EmpChk(100). Types not listed open
            ' nothing.
            Case 8
                New_Edit(18) = Users_CheckL(102)
                If Users_EmpChk(100) = False Then
                    Dim Frm As New FrmSNA21
                    If Users_Check(10) Then Frm.Show(Me) Else Frm.ShowDialog(Me)
                Else
                    Dim Frm As New FrmSNA22
                    If Users_Check(10) Then Frm.Show(Me) Else Frm.ShowDialog(Me)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' SuppressKeyPress stops the grid's own Enter handling, which would move the current row down
    ''' before Open_Form reads DG.CurrentRow.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True : Open_Form()
        End If
    End Sub
    Private Sub DG_CellDoubleClick(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then Open_Form()
    End Sub
    ''' <summary>
    ''' Any click makes DG the active grid and hides the detail grid. Only a click on a data row's
    ''' last column (IsInvoice) whose value is true, with Checks(2) and Checks(3) both set, opens
    ''' the invoice detail.
    ''' </summary>
    Private Sub DG_CellClick(ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        Index = 0 : NewDG.Visible = False
        If e.ColumnIndex = DG.ColumnCount - 1 And Checks(2) And Checks(3) And e.RowIndex >= 0 Then
            If DG(DG.ColumnCount - 1, e.RowIndex).Value Then
                Dim msG As DataGridViewCell = DG.CurrentCell
                Dim r As System.Drawing.Rectangle = _
                DG.GetCellDisplayRectangle(msG.ColumnIndex, msG.RowIndex, True)
                ' NewDG is placed just below the clicked cell. If that puts it past DG's bottom,
                ' it is lifted to end at DG's bottom. Example: a cell at r.Top 100 with height 22
                ' in a DG at Top 50 gives a NewDG Top of 172.
                NewDG.Top = r.Top + DG.Top + r.Height
                If NewDG.Bottom > DG.Bottom Then _
                    NewDG.Top = DG.Top + DG.Height - NewDG.Height
                tNumInv = DG(DG.ColumnCount - 2, e.RowIndex).Value
                T_NumRec = DG(DG.ColumnCount - 3, e.RowIndex).Value
                ' New_Ref runs while Index is still 0, so it reads TableName. Index becomes 2 only
                ' after the detail grid is filled.
                NewDG.Visible = True : New_Ref() : Index = 2
            End If
        End If
    End Sub
    ''' <summary>
    ''' Does the same as DG_CellClick for OldDG. Index is 1 during New_Ref, so detail is read from
    ''' TableName1. The overflow check still uses DG's bottom edge.
    ''' </summary>
    Private Sub OldDG_CellClick(ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles OldDG.CellClick
        Index = 1 : NewDG.Visible = False
        If e.ColumnIndex = OldDG.ColumnCount - 1 And Checks(2) And Checks(3) And e.RowIndex >= 0 Then
            If OldDG(OldDG.ColumnCount - 1, e.RowIndex).Value Then
                Dim msG As DataGridViewCell = OldDG.CurrentCell
                Dim r As System.Drawing.Rectangle = _
                OldDG.GetCellDisplayRectangle(msG.ColumnIndex, msG.RowIndex, True)
                NewDG.Top = r.Top + OldDG.Top + r.Height
                If NewDG.Bottom > DG.Bottom Then _
                    NewDG.Top = DG.Top + DG.Height - NewDG.Height
                tNumInv = OldDG(OldDG.ColumnCount - 2, e.RowIndex).Value
                T_NumRec = OldDG(OldDG.ColumnCount - 3, e.RowIndex).Value
                NewDG.Visible = True : New_Ref() : Index = 2
            End If
        End If
    End Sub
    Private Sub NewDG_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles NewDG.CellClick
        Index = 2
    End Sub
    ''' <summary>
    ''' This one handler serves both DG and OldDG and resets both grids' row colours on each
    ''' formatting event.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting, OldDG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.PaleTurquoise : OldDG.DefaultCellStyle.BackColor = Color.PaleTurquoise
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White : OldDG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub NewDG_CellFormatting(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles NewDG.CellFormatting
        NewDG.DefaultCellStyle.BackColor = Color.Yellow
        NewDG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
End Class
