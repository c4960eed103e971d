''' <summary>
''' Shows a customer statement for the period F_Date to T_Date, read from the temporary tables TTi
''' and TTi1 through TempCon. Get_Fields builds the column lists, Flex_Ref fills DG (and OldDG when
''' Checks(19) is set) and the total labels, and New_Ref fills NewDG with the detail rows of a
''' clicked record. Get_Fields has to run before Flex_Ref, because Flex_Ref uses STable and the W1
''' to W4 column positions that Get_Fields sets. Index records which grid was clicked last;
''' printing, export and the report read it to pick their source. Closing the form drops the
''' temporary tables.
''' </summary>
Public Class FrmINE2
    ''' <summary>
    ''' Selects the active grid: 0 for DG, 1 for OldDG, 2 for NewDG. The cell click handlers set it,
    ''' and P06, P09, P12 and New_Ref read it.
    ''' </summary>
    Dim Index As Byte = 0

    ''' <summary>
    ''' DataSet1 holds both main tables under their own table names, so one Clear empties DG's and
    ''' OldDG's data together. DataSet2 holds only the one-row sum query. DataSet3 holds NewDG's
    ''' detail rows.
    ''' </summary>
    Dim DataSet1 As New System.Data.DataSet
    Dim DataSet2 As New System.Data.DataSet
    Dim DataSet3 As New System.Data.DataSet
    ''' <summary>
    ''' Set at load from TTi and TTi1 and used unchanged by every query, by the report copy and by
    ''' the DROP TABLE statements run when the form closes.
    ''' </summary>
    Dim TableName As String = "", TableName1 As String = ""

    ''' <summary>
    ''' W1, W2, W3 and W4 are the positions of Serial, Qty, NoInv and SNumInv in Field_List, and the
    ''' code uses them directly as grid column indexes. That only works while Field_List has the
    ''' same order as the columns of the SELECT in Flex_Ref. NumCode keeps the T_NumRec value seen
    ''' at load, because T_NumRec is overwritten later.
    ''' </summary>
    Dim W1, W2, W3, W4, i, Xi, NumCode As Integer
    ''' <summary>
    ''' Parallel lists, kept in memory: entry k of Field_List, Width_List, Caption1_List and
    ''' Caption2_List all describe column k of DG and OldDG.
    ''' </summary>
    Dim Width_List, Field_List As New ListBox
    ''' <summary>
    ''' TSFilter is appended straight after a WHERE condition in every query, so it must be empty or
    ''' start with a joining operator such as And. STable is the column list placed between [Number]
    ''' and [NumInv] in the main SELECTs.
    ''' </summary>
    Dim TSFilter, STable As String
    Dim LastCol, LastRow As Integer
    Dim Caption1_List, Caption2_List As New ListBox

    ''' <summary>
    ''' A single adapter that each query replaces. Each Fill uses whichever command was assigned
    ''' just before it.
    ''' </summary>
    Dim DataRc As New OleDb.OleDbDataAdapter

    ''' <summary>
    ''' Rebuilds the four parallel lists in the order [Number], the STable fields, [NumInv], [Code]
    ''' and, when flagged, [IsInvoice], which is the SELECT order in Flex_Ref. It then sets widths
    ''' to 0 for columns that the option flags turn off.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next

        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        ' [Number] comes first in every main SELECT, so its entry is added first, with width 0.
        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        ' Read_Records fills the middle entries, one per field, in the order the grids show them.
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 113)

        ' NumInv and Code come after the STable fields, with width 0. Open_Form finds them by
        ' counting from the end of the row.
        Field_List.Items.Add("NumInv")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        Field_List.Items.Add("Code")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        ' Only added when both flags are set, which matches the SELECT branch that also returns
        ' [IsInvoice]. This column then becomes the last one, the column DG_CellClick watches.
        If Checks(2) And Checks(3) Then
            Field_List.Items.Add("IsInvoice")
            Width_List.Items.Add("30")
            Caption1_List.Items.Add("#")
            Caption2_List.Items.Add("#")
        End If

        ' Inside a case, later tests can only set the width to 0 and never restore it, so a column
        ' stays visible only if every test in its case passes. For example, Stock stays visible
        ' only when Checks(5) and Checks(2) are true and Checks(3) is false.
        For i As Integer = 0 To Field_List.Items.Count - 1
            Select Case Field_List.Items(i)

                Case "CodeA", "NameA"
                    If Checks(14) = False Then Width_List.Items(i) = 0

                Case "SNumInv", "SNumDoc", "Cheque", "ChequeV", "Tdate"
                    If Checks(13) = False Then Width_List.Items(i) = 0
                    ' Open_Form reads this column for tNumInv 2 to choose between FrmQNE1 and
                    ' FrmQNE2.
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
                    ' Checks(9) only matters when Users_Check(11) is true; otherwise Serial
                    ' depends only on Checks(2) and Checks(3).
                    If Users_Check(11) = True Then
                        If Checks(9) = False Then Width_List.Items(i) = 0
                    End If
                    ' Recorded whether or not the column is hidden, because Flex_Ref moves this
                    ' column's display position either way.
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
                    ' Qty's position, paired with W1 when Flex_Ref reorders the display.
                    If Field_List.Items(i) = "Qty" Then W2 = i

                Case "NoInv"
                    ' NoInv is never hidden here; Open_Form reads its text to choose a form.
                    W3 = i
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Builds the field lists first, then moves and sizes the form. The size change raises
    ''' SizeChanged, which lays out the child controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next

        Get_Fields()

        ' Keeps a 20-pixel margin on the top and left; the 40 taken from width and height leaves
        ' the same margin on the opposite sides.
        Me.Top = 20 : Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub

    ''' <summary>
    ''' Works out how much GroupBox1's width changed and applies that same change to the grids,
    ''' SubTotal and AMoney's left edge. For example, if GroupBox1 was 760 wide and the form becomes
    ''' 1000 wide, GroupBox1 becomes 960, so Xi is 200. Each grid and SubTotal then grows by 200,
    ''' and AMoney moves 200 to the right.
    ''' </summary>
    Private Sub FrmINE2_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        On Error Resume Next

        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width += Xi
        NewDG.Width += Xi
        OldDG.Width += Xi
        AMoney.Left += Xi

        SubTotal.Width += Xi

        ' When OldDG is shown, DG sits 10 pixels below it and loses OldDG's height plus that gap,
        ' which is why 72 is used here instead of 62.
        If OldDG.Visible = True Then
            DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height _
                        - SubTotal.Height - OldDG.Height - 72
            DG.Top = OldDG.Top + OldDG.Height + 10

        Else
            DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height _
                        - SubTotal.Height - 62
        End If

        ' The three total labels share SubTotal's width equally; with SubTotal 900 wide, each
        ' label is 300.
        Maden.Width = SubTotal.Width / 3
        Daen.Width = SubTotal.Width / 3
        Rased.Width = SubTotal.Width / 3
    End Sub

    ''' <summary>
    ''' Enables the toolbar actions from the permission checks only when DG has rows; with no rows
    ''' they are all disabled.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next

        If DG.RowCount > 0 Then
            P04.Enabled = Users_EmpChk(12)
            P06.Enabled = Users_CheckL(154)
            P09.Enabled = Users_CheckL(154)
            P10.Enabled = Users_EmpChk(12)
            P12.Enabled = Users_CheckL(154)
        Else
            P04.Enabled = False
            P12.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
        End If

        ' Comes after the If block, so P08 follows Users_CheckL(0) whether or not DG has rows, and
        ' overrides the False set in the Else branch.
        P08.Enabled = Users_CheckL(0)
    End Sub

    ''' <summary>
    ''' Reloads OldDG (when visible) and DG from their temporary tables, applies captions and
    ''' widths, then fills the balance and total labels. Clearing DataSet1 first is required,
    ''' because Fill adds rows to an existing table, so without it every refresh would duplicate the
    ''' rows.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next

        Me.Cursor = Cursors.WaitCursor
        DataSet1.Clear()
        TempCon.Open()

        If OldDG.Visible = True Then
            ' The grid is detached from DataSet1 before the table is refilled, and bound again
            ' only after Fill finishes.
            OldDG.DataBindings.Clear()
            OldDG.DataMember = ""
            OldDG.ClearSelection()
            OldDG.DataSource = Nothing

            ' With both flags set, the query returns the non-detail rows plus [IsInvoice];
            ' otherwise it returns rows with [Number] > 0 and no [IsInvoice]. That one extra
            ' column is why Open_Form and the click handlers use different offsets from the end of
            ' the row.
            If Checks(2) And Checks(3) Then
                DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], " & STable & _
                                        ", [NumInv], [Code], [IsInvoice] FROM [" & _
                                          TableName1 & "] Where [Detail] = False" & _
                                          TSFilter & " Order By [Number]", TempCon)

            Else
                DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], " & STable & _
                                        ", [NumInv], [Code] FROM [" & _
                                          TableName1 & "] Where [Number] > 0" & _
                                          TSFilter & " Order By [Number]", TempCon)
            End If

            DataRc.Fill(DataSet1, TableName1)
            OldDG.DataSource = DataSet1
            OldDG.DataMember = TableName1
            Flex_Size_Caption(OldDG, Field_List, Caption2_List, Width_List)

            ' DisplayIndex changes only where Serial and Qty appear on screen. Their column
            ' indexes stay W1 and W2, so code that reads cells by index is unaffected.
            If Users_Check(11) = False Then
                OldDG.Columns(W1).DisplayIndex = W1 + 2
                OldDG.Columns(W2).DisplayIndex = W2 + 1
            End If
        End If

        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing

        If Checks(2) And Checks(3) Then
            DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], " & STable & _
                                        ", [NumInv], [Code], [IsInvoice] FROM [" & _
                                          TableName & "] Where [Detail] = False" & _
                                          TSFilter & " Order By [Number]", TempCon)
        Else
            DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], " & STable & _
                                        ", [NumInv], [Code] FROM [" & _
                                          TableName & "] Where [Number] > 0" & _
                                          TSFilter & " Order By [Number]", TempCon)
        End If

        ' Under On Error Resume Next, Err may still hold an earlier error; clearing it here means
        ' the message box reports only a failure of DG's Fill.
        Err.Clear()
        DataRc.Fill(DataSet1, TableName)
        If Err.Number <> 0 Then MsgBox(Err.Description, vbCritical, STitle)
        DG.DataSource = DataSet1
        DG.DataMember = TableName
        S_Enabled()
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

        If Users_Check(11) = False Then
            DG.Columns(W1).DisplayIndex = W1 + 2
            DG.Columns(W2).DisplayIndex = W2 + 1
        End If

        ' Rows are ordered by [Number], so the balance is the Rased and SRased value of the
        ' highest-numbered row, not a sum.
        If DG.RowCount > 0 Then
            Rased.Text = "Balance : " & Format(Val(DataSet1.Tables(TableName).Rows(DataSet1.Tables(TableName).Rows.Count - 1)("Rased").ToString), "0.00") & _
                                   " " & DataSet1.Tables(TableName).Rows(DataSet1.Tables(TableName).Rows.Count - 1)("SRased").ToString

            ' The exact SMoney text picks the conversion. For mixed currencies each amount is
            ' scaled by SolM: Maden 100 with SolM 3.75 gives 375 when multiplied (Users_Check(33)
            ' true) and about 26.67 when divided.
            If SMoney.Text = "Currency Used : Different" Then
                If Users_Check(33) = True Then
                    DataRc = New OleDb.OleDbDataAdapter("Select Sum([Maden] * [SolM]) AS SMaden, Sum([Daen] * [SolM]) AS SDaen FROM [" & TableName & _
                                                        "] Where [Number] > 0" & TSFilter, TempCon)
                    DataRc.Fill(DataSet2, TableName)

                Else
                    DataRc = New OleDb.OleDbDataAdapter("Select Sum([Maden] / [SolM]) AS SMaden, Sum([Daen] / [SolM]) AS SDaen FROM [" & TableName & _
                                                        "] Where [Number] > 0" & TSFilter, TempCon)
                    DataRc.Fill(DataSet2, TableName)
                End If

            Else
                ' With a single currency, both branches run the same query, so Users_Check(33) has
                ' no effect on the totals here.
                If Users_Check(33) = True Then
                    DataRc = New OleDb.OleDbDataAdapter("Select Sum([Maden]) AS SMaden, Sum([Daen]) AS SDaen FROM [" & TableName & _
                                                        "] Where [Number] > 0" & TSFilter, TempCon)
                    DataRc.Fill(DataSet2, TableName)

                Else
                    DataRc = New OleDb.OleDbDataAdapter("Select Sum([Maden]) AS SMaden, Sum([Daen]) AS SDaen FROM [" & TableName & _
                                                        "] Where [Number] > 0" & TSFilter, TempCon)
                    DataRc.Fill(DataSet2, TableName)
                End If
            End If

            ' The sum is rounded to Users_Digits places and then always shown with two decimals.
            ' With 3 digits, 12.3456 becomes 12.346 and is displayed as 12.35.
            Maden.Text = "Debits Total : " & _
                         Format(System.Math.Round(Val(DataSet2.Tables(TableName).Rows(0).Item("SMaden").ToString), CInt(Users_Digits)), "0.00")
            Daen.Text = "Credits Total : " & _
                        Format(System.Math.Round(Val(DataSet2.Tables(TableName).Rows(0).Item("SDaen").ToString), CInt(Users_Digits)), "0.00")
            ' Cleared so that the next refresh's Fill does not add a second row, because Rows(0)
            ' would then still return the old totals.
            DataSet2.Clear()
        Else
            Rased.Text = "Balance : 0.00"
            Maden.Text = "Debits Total : 0.00"
            Daen.Text = "Credits Total : 0.00"
        End If

        TempCon.Close()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Loads the detail rows whose [NumInv] equals T_NumRec and whose [Code] equals tNumInv into
    ''' NewDG, then titles, sizes and hides its columns by fixed position. Callers set T_NumRec and
    ''' tNumInv from the clicked row, and only set Index to 2 after this returns, so Index still
    ''' tells which grid was clicked.
    ''' </summary>
    Private Sub New_Ref()
        On Error Resume Next

        Me.Cursor = Cursors.WaitCursor
        NewDG.DataBindings.Clear()
        TempCon.Open()
        NewDG.DataMember = ""
        NewDG.ClearSelection()
        NewDG.DataSource = Nothing
        DataSet3.Clear()

        ' Index 1 means the click came from OldDG, so its table TableName1 is read; any other
        ' value reads DG's table.
        If Index = 1 Then
            ' Users_Check(11) picks the column order; the headers and widths below are assigned by
            ' position, so they must follow the order chosen here.
            If Users_Check(11) = True Then
                DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], [Stock], SGroup , [CodeI], " & _
                                              "[NameI], [Serial], [Mensure], [Color], [Qty], " & _
                                              "[Type], [Discount], [VAT], [UPrice], [Total], [Note], " & _
                                              "[Date1], [Date2], [Detail] FROM [" & _
                                               TableName1 & "] Where [NumInv] = " & T_NumRec & _
                                               " And [Code] = " & tNumInv & " And [Detail] = True" & _
                                               TSFilter & " Order By [Number]", TempCon)

            Else
                DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], [Stock], SGroup , [CodeI], " & _
                                              "[NameI], [Mensure], [Color], [Serial], [Type], [Qty], " & _
                                              "[Discount], [VAT], [UPrice], [Total], [Note], " & _
                                              "[Date1], [Date2], [Detail] FROM [" & _
                                               TableName1 & "] Where [NumInv] = " & T_NumRec & _
                                               " And [Code] = " & tNumInv & " And [Detail] = True" & _
                                               TSFilter & " Order By [Number]", TempCon)
            End If

            DataRc.Fill(DataSet3, TableName1)
            NewDG.DataSource = DataSet3
            NewDG.DataMember = TableName1

        Else
            If Users_Check(11) = True Then
                DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], [Stock], SGroup , [CodeI], " & _
                                              "[NameI], [Serial], [Mensure], [Color], [Qty], " & _
                                              "[Type], [Discount], [VAT], [UPrice], [Total], [Note], " & _
                                              "[Date1], [Date2], [Detail] FROM [" & _
                                               TableName & "] Where [NumInv] = " & T_NumRec & _
                                               " And [Code] = " & tNumInv & " And [Detail] = True" & _
                                               TSFilter & " Order By [Number]", TempCon)

            Else
                DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], [Stock], SGroup , [CodeI], " & _
                                              "[NameI], [Mensure], [Color], [Serial], [Type], [Qty], " & _
                                              "[Discount], [VAT], [UPrice], [Total], [Note], " & _
                                              "[Date1], [Date2], [Detail] FROM [" & _
                                               TableName & "] Where [NumInv] = " & T_NumRec & _
                                               " And [Code] = " & tNumInv & " And [Detail] = True" & _
                                               TSFilter & " Order By [Number]", TempCon)
            End If

            DataRc.Fill(DataSet3, TableName)
            NewDG.DataSource = DataSet3
            NewDG.DataMember = TableName
        End If

        ' Column positions are fixed by the SELECT: 0 is [Number] and 17 is [Detail], and both are
        ' hidden further down.
        NewDG.Columns(1).HeaderText = "Warehouse"
        NewDG.Columns(2).HeaderText = "Group"
        NewDG.Columns(3).HeaderText = "Product Code"
        ' When tNumInv is 9, column 4 is titled Description, and the code below hides the
        ' warehouse, group, code, serial, size, color, discount, VAT and date columns and widens
        ' the price, total and notes columns.
        If tNumInv = 9 Then
            NewDG.Columns(4).HeaderText = "Description"
        Else
            NewDG.Columns(4).HeaderText = "Product Name"
        End If

        If Users_Check(11) = True Then
            NewDG.Columns(5).HeaderText = "Serial No"
            NewDG.Columns(6).HeaderText = "Size"
            NewDG.Columns(7).HeaderText = "Color"
            NewDG.Columns(8).HeaderText = "Qty"
            NewDG.Columns(9).HeaderText = "Type"
        Else
            NewDG.Columns(5).HeaderText = "Size"
            NewDG.Columns(6).HeaderText = "Color"
            NewDG.Columns(7).HeaderText = "Qty"
            NewDG.Columns(8).HeaderText = "Conver sion"
            NewDG.Columns(9).HeaderText = "Equal"
        End If

        NewDG.Columns(10).HeaderText = "Discount"
        NewDG.Columns(11).HeaderText = "VAT"
        NewDG.Columns(12).HeaderText = "Unit Price"
        NewDG.Columns(13).HeaderText = "Total Amount"
        NewDG.Columns(14).HeaderText = "Notes"
        NewDG.Columns(15).HeaderText = "Date Of Production"
        NewDG.Columns(16).HeaderText = "Expiry Date"
        NewDG.Columns(0).Visible = False

        If Checks(5) = True And tNumInv <> 9 Then
            NewDG.Columns(1).Width = 100
        Else
            NewDG.Columns(1).Visible = False
        End If

        If Checks(4) = True And tNumInv <> 9 Then
            NewDG.Columns(2).Width = 100
        Else
            NewDG.Columns(2).Visible = False
        End If

        If tNumInv <> 9 Then
            NewDG.Columns(3).Width = 100
        Else
            NewDG.Columns(3).Visible = False
        End If

        ' The two branches handle the same columns as the two SELECT orders, so the same
        ' information ends up at different positions in each branch.
        If Users_Check(11) = True Then
            If Checks(9) = True And tNumInv <> 9 Then
                NewDG.Columns(5).Width = 100
            Else
                NewDG.Columns(5).Visible = False
            End If

            If Checks(7) = True And tNumInv <> 9 Then
                NewDG.Columns(6).Width = 100
            Else
                NewDG.Columns(6).Visible = False
            End If

            If Checks(8) = True And tNumInv <> 9 Then
                NewDG.Columns(7).Width = 100
            Else
                NewDG.Columns(7).Visible = False
            End If

            If tNumInv <> 9 Then
                NewDG.Columns(8).Width = 70
                NewDG.Columns(9).Width = 60
            Else
                NewDG.Columns(8).Width = 100
                NewDG.Columns(9).Visible = False
            End If
        Else
            If Checks(7) = True And tNumInv <> 9 Then
                NewDG.Columns(5).Width = 100
            Else
                NewDG.Columns(5).Visible = False
            End If

            If Checks(8) = True And tNumInv <> 9 Then
                NewDG.Columns(6).Width = 100
            Else
                NewDG.Columns(6).Visible = False
            End If

            If tNumInv <> 9 Then
                NewDG.Columns(7).Width = 70
            Else
                NewDG.Columns(7).Visible = False
            End If

            If tNumInv <> 9 Then
                NewDG.Columns(8).Width = 60
                NewDG.Columns(9).Width = 70
            Else
                NewDG.Columns(9).Width = 100
                NewDG.Columns(8).Visible = False
            End If
        End If

        If Users_Check(20) = True And tNumInv <> 9 Then
            NewDG.Columns(10).Width = 60
        Else
            NewDG.Columns(10).Visible = False
        End If

        If Users_Check(17) = True And tNumInv <> 9 Then
            NewDG.Columns(11).Width = 60
        Else
            NewDG.Columns(11).Visible = False
        End If

        If tNumInv <> 9 Then
            NewDG.Columns(12).Width = 80
            NewDG.Columns(13).Width = 80
        Else
            NewDG.Columns(12).Width = 100
            NewDG.Columns(13).Width = 110
        End If

        ' Notes get 110 pixels normally and 150 when tNumInv is 9; they are hidden whenever
        ' Checks(12) is false.
        If Checks(12) = True And tNumInv <> 9 Then
            NewDG.Columns(14).Width = 110
        Else
            If Checks(12) = True And tNumInv = 9 Then
                NewDG.Columns(14).Width = 150
            Else
                NewDG.Columns(14).Visible = False
            End If
        End If

        If Checks(11) = True And tNumInv <> 9 Then
            NewDG.Columns(15).Width = 90
            NewDG.Columns(16).Width = 90
        Else
            NewDG.Columns(15).Visible = False
            NewDG.Columns(16).Visible = False
        End If

        NewDG.Columns(17).Visible = False

        ' Column 4 takes whatever width the fixed-width columns leave over.
        NewDG.Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        TempCon.Close()
        Me.Cursor = Cursors.Default
        NewDG.Focus()
    End Sub

    ''' <summary>
    ''' Escape closes the form, which also runs the table cleanup in FormClosing. F5 hides the
    ''' detail grid and reloads the main grids.
    ''' </summary>
    Private Sub FrmINE2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
            Exit Sub
        End If

        If e.KeyCode = Keys.F5 Then
            NewDG.Visible = False
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' The order matters: the table names come before Auto_Size and Flex_Ref, OldDG's visibility is
    ''' set before Flex_Ref decides whether to load it, and NumCode copies T_NumRec before any
    ''' handler overwrites it.
    ''' </summary>
    Private Sub FrmINE2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        NewDG.Visible = False
        OldDG.Visible = Checks(19)
        TSFilter = ""
        TableName = TTi
        TableName1 = TTi1
        Auto_Size()
        ' Flex_Ref compares the combined SMoney text with a fixed string, so its currency branch
        ' depends on the tCodeR value appended here.
        SMoney.Text += tCodeR : AMoney.Text += tMoney
        NumCode = T_NumRec
        Flex_Ref()

        SName.Text += tCode & " - " & tName
        Me.Text = "Customer Statement - From " & F_Date & " To " & T_Date
    End Sub

    ''' <summary>
    ''' Reopens dbTemp on Temp.mdb (state 1 means it is already open, so it is closed first) and
    ''' drops the form's temporary tables. TableName1 is dropped only when OldDG is visible, the
    ''' same condition under which Flex_Ref reads it.
    ''' </summary>
    Private Sub FrmINE2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
                     Application.StartupPath & "\Temp\Temp.mdb")
        dbTemp.Execute("Drop table [" & TableName & "]")
        If OldDG.Visible = True Then dbTemp.Execute("Drop table [" & TableName1 & "]")
        dbTemp.Close()

        DataSet1.Clear()
        DataSet3.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' T_NumRec is set to 113 before the filter dialog opens; NumCode still holds the record
    ''' number. If the dialog sets PassGo, its SFilter becomes TSFilter for every later query.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 113 : NewDG.Visible = False
        FrmFilterE.ShowDialog(Me)

        If PassGo = True Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' T_NumRec is set back to NumCode before FrmANE2 opens, because earlier clicks may have
    ''' changed it. Users_Check(10) decides whether the form opens modeless or modal.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next

        Dim FrmANE As New FrmANE2
        New_Edit(1) = Users_EmpChk(12)
        T_NumRec = NumCode : GSearch(2) = ""
        If Users_Check(10) = True Then FrmANE.Show(Me) Else FrmANE.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Prints the grid picked by Index; only the DG printout gets the totals footer, built from the
    ''' three label texts.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "Statement For " & SName.Text & " - From " & _
        F_Date & " To " & T_Date

        If Index = 0 Then
            Footer = Maden.Text & "   " & Daen.Text & "   " & Rased.Text
            ClassPrinterE.Print_DataGridView(DG)

        ElseIf Index = 1 Then
            Footer = ""
            ClassPrinterE.Print_DataGridView(OldDG)

        ElseIf Index = 2 Then
            Footer = ""
            ClassPrinterE.Print_DataGridView(NewDG)
        End If
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        NewDG.Visible = False
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' If the dialog sets PassGo, Get_Fields rereads the field lists through Read_Records before
    ''' Flex_Ref, so the grids use the new widths and captions.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 113 : NewDG.Visible = False
        FrmFixedE.ShowDialog(Me)

        If PassGo = True Then
            Get_Fields()
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Hands the grid picked by Index to the export dialog before showing it.
    ''' </summary>
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        If Index = 0 Then
            ExpExcelE.DG = DG
            ExpExcelE.ShowDialog(Me)

        ElseIf Index = 1 Then
            ExpExcelE.DG = OldDG
            ExpExcelE.ShowDialog(Me)

        ElseIf Index = 2 Then
            ExpExcelE.DG = NewDG
            ExpExcelE.ShowDialog(Me)

        End If
    End Sub

    ''' <summary>
    ''' After the user confirms, it writes T_Date into the ACC_A row for NumCode and sets [Abeer] on
    ''' that record's ACC_E rows dated from F_Date to T_Date. The literal syntax differs by
    ''' database: SQL Server gets quoted 'True', Access gets # date delimiters and True, and MySQL
    ''' gets quoted dates with True.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        On Error GoTo P10_Err

        If MsgBox("Balance conformity for " & SName.Text & " in : " & T_Date & vbCr & _
                      "Are you sure for conformity ?", vbQuestion + vbYesNo, STitle) = vbNo Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Open_Net()

        Data_Update("ACC_A", "[Date] = '" & Format(T_Date, S_Date) & "'", _
                    " Where [Number] = " & NumCode)

        If DatabaseType = DBType.SqlServer Then
            Data_Update("ACC_E", "[Abeer] = 'True'", _
                        " Where [Date] >= '" & Format(F_Date, R_Date) & _
                        "' And [Date] <= '" & _
                        Format(T_Date, R_Date) & "' And [NumCode] = " & NumCode)

        ElseIf DatabaseType = DBType.Access Then
            Data_Update("ACC_E", "[Abeer] = True", _
                        " Where [Date] >= #" & Format(F_Date, R_Date) & _
                        "# And [Date] <= #" & Format(T_Date, R_Date) & _
                        "# And [NumCode] = " & NumCode)

        ElseIf DatabaseType = DBType.MySQL Then
            Data_Update("ACC_E", "[Abeer] = True", _
                        " Where [Date] >= '" & Format(F_Date, R_Date) & _
                        "' And [Date] <= '" & _
                        Format(T_Date, R_Date) & "' And [NumCode] = " & NumCode)

        End If

        Me.Cursor = Cursors.Default
        Close_Net()
        Exit Sub

' The message is saved before Resume, because Resume clears Err. Resuming to P10_Fail also ends
' the error handler, so the cleanup runs under Resume Next.
P10_Err:
        Dim ErrText As String = Err.Description
        Resume P10_Fail
P10_Fail:
        On Error Resume Next
        Me.Cursor = Cursors.Default
        Close_Net()
        MsgBox(ErrText, MsgBoxStyle.Critical, STitle)
    End Sub

    ''' <summary>
    ''' Builds a report in Report.mdb: it empties three tables, writes one [Save] row with the
    ''' period and the label texts, copies the ACC_A row for NumCode, and copies the active grid's
    ''' temporary table into FrmAN2. It then loads all three into DataReportSet and prints report
    ''' 109 or 110 depending on Checks(2).
    ''' </summary>
    Private Sub P12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P12.Click
        On Error Resume Next

        Dim DataSet As New System.Data.DataSet
        Dim Rs As New ADODB.Recordset

        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
                     Application.StartupPath & "\Report\Report.mdb")
        dbTemp.Execute("Delete * From ACC_A")
        dbTemp.Execute("Delete * From [Save]")
        dbTemp.Execute("Delete * From FrmAN2")

        ' A row is added only when Open_Rec returns 0.
        If Open_Rec(dbTemp, Rs, "Select * From [Save]") = 0 Then
            Rs.AddNew()
            Rs.Fields("FDate").Value = F_Date
            Rs.Fields("TDate").Value = T_Date
            Rs.Fields("SMoney").Value = SMoney.Text
            Rs.Fields("AMoney").Value = AMoney.Text
            Rs.Fields("SName").Value = SName.Text
            Rs.Fields("Text01").Value = Maden.Text
            Rs.Fields("Text02").Value = Daen.Text
            Rs.Fields("Text03").Value = Rased.Text
            Rs.Update()
        End If

        ' Every field below reads Rows(0). If no ACC_A row matches NumCode, each of those reads
        ' raises an error that On Error Resume Next skips, so the fields are left unset.
        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Number] = " & NumCode, "ACC_A", DataSet)

        If Open_Rec(dbTemp, Rs, "Select * From ACC_A") = 0 Then
            Rs.AddNew()
            Rs.Fields("Number").Value = NumCode
            Rs.Fields("Code").Value = DataSet.Tables("ACC_A").Rows(0).Item("Code").ToString
            Rs.Fields("Name").Value = DataSet.Tables("ACC_A").Rows(0).Item("Name").ToString
            Rs.Fields("CodeR").Value = DataSet.Tables("ACC_A").Rows(0).Item("CodeR").ToString
            Rs.Fields("NameR").Value = DataSet.Tables("ACC_A").Rows(0).Item("NameR").ToString
            Rs.Fields("Mos").Value = DataSet.Tables("ACC_A").Rows(0).Item("Mos").ToString
            Rs.Fields("NoName").Value = DataSet.Tables("ACC_A").Rows(0).Item("NoName").ToString
            Rs.Fields("SNoName").Value = DataSet.Tables("ACC_A").Rows(0).Item("SNoName").ToString
            Rs.Fields("SNoNameE").Value = DataSet.Tables("ACC_A").Rows(0).Item("SNoNameE").ToString
            Rs.Fields("NameKh").Value = DataSet.Tables("ACC_A").Rows(0).Item("NameKh").ToString
            Rs.Fields("NameKhE").Value = DataSet.Tables("ACC_A").Rows(0).Item("NameKhE").ToString
            Rs.Fields("Maden").Value = DataSet.Tables("ACC_A").Rows(0).Item("Maden").ToString
            Rs.Fields("Daen").Value = DataSet.Tables("ACC_A").Rows(0).Item("Daen").ToString
            Rs.Fields("Sol").Value = DataSet.Tables("ACC_A").Rows(0).Item("Sol").ToString
            Rs.Fields("Bak").Value = DataSet.Tables("ACC_A").Rows(0).Item("Bak").ToString
            Rs.Fields("Rased").Value = DataSet.Tables("ACC_A").Rows(0).Item("Rased").ToString
            Rs.Fields("SRased").Value = DataSet.Tables("ACC_A").Rows(0).Item("SRased").ToString
            Rs.Fields("SRasedE").Value = DataSet.Tables("ACC_A").Rows(0).Item("SRasedE").ToString
            Rs.Fields("Money").Value = DataSet.Tables("ACC_A").Rows(0).Item("Money").ToString
            Rs.Fields("RMoney").Value = DataSet.Tables("ACC_A").Rows(0).Item("RMoney").ToString
            Rs.Fields("Kind").Value = DataSet.Tables("ACC_A").Rows(0).Item("Kind").ToString
            Rs.Fields("KindE").Value = DataSet.Tables("ACC_A").Rows(0).Item("KindE").ToString
            Rs.Fields("KindR").Value = DataSet.Tables("ACC_A").Rows(0).Item("KindR").ToString
            Rs.Fields("Note").Value = DataSet.Tables("ACC_A").Rows(0).Item("Note").ToString
            Rs.Fields("Nationality").Value = DataSet.Tables("ACC_A").Rows(0).Item("Nationality").ToString
            Rs.Fields("Phone1").Value = DataSet.Tables("ACC_A").Rows(0).Item("Phone1").ToString
            Rs.Fields("Phone2").Value = DataSet.Tables("ACC_A").Rows(0).Item("Phone2").ToString
            Rs.Fields("Phone3").Value = DataSet.Tables("ACC_A").Rows(0).Item("Phone3").ToString
            Rs.Fields("Fax").Value = DataSet.Tables("ACC_A").Rows(0).Item("Fax").ToString
            Rs.Fields("Identity").Value = DataSet.Tables("ACC_A").Rows(0).Item("Identity").ToString
            Rs.Fields("EMail").Value = DataSet.Tables("ACC_A").Rows(0).Item("EMail").ToString
            Rs.Fields("Web").Value = DataSet.Tables("ACC_A").Rows(0).Item("Web").ToString
            Rs.Fields("Addr1").Value = DataSet.Tables("ACC_A").Rows(0).Item("Addr1").ToString
            Rs.Fields("Addr2").Value = DataSet.Tables("ACC_A").Rows(0).Item("Addr2").ToString
            Rs.Fields("Addr3").Value = DataSet.Tables("ACC_A").Rows(0).Item("Addr3").ToString
            Rs.Fields("Addr4").Value = DataSet.Tables("ACC_A").Rows(0).Item("Addr4").ToString
            Rs.Fields("Addr5").Value = DataSet.Tables("ACC_A").Rows(0).Item("Addr5").ToString
            Rs.Fields("Addr6").Value = DataSet.Tables("ACC_A").Rows(0).Item("Addr6").ToString
            Rs.Fields("TSale").Value = DataSet.Tables("ACC_A").Rows(0).Item("TSale").ToString
            Rs.Fields("TSaleE").Value = DataSet.Tables("ACC_A").Rows(0).Item("TSaleE").ToString
            Rs.Fields("Discount").Value = DataSet.Tables("ACC_A").Rows(0).Item("Discount").ToString
            Rs.Fields("Gift").Value = DataSet.Tables("ACC_A").Rows(0).Item("Gift").ToString
            Rs.Fields("TPay").Value = DataSet.Tables("ACC_A").Rows(0).Item("TPay").ToString
            Rs.Fields("TPayE").Value = DataSet.Tables("ACC_A").Rows(0).Item("TPayE").ToString
            Rs.Fields("Day").Value = DataSet.Tables("ACC_A").Rows(0).Item("Day").ToString
            Rs.Fields("PayPer").Value = DataSet.Tables("ACC_A").Rows(0).Item("PayPer").ToString
            Rs.Update()
        End If

        Rs.Close()
        DataSet.Clear()
        dbTemp.Close()

        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
                    Application.StartupPath & "\Temp\Temp.mdb")

        ' Jet's INSERT INTO with an IN clause writes straight into Report.mdb while dbTemp is open
        ' on Temp.mdb. Index 1 copies OldDG's table, and both 0 and 2 copy DG's table.
        If Index = 1 Then
            dbTemp.Execute("INSERT INTO FrmAN2 IN '" & Application.StartupPath & _
                           "\Report\Report.mdb' SELECT * FROM [" & _
                           TableName1 & "] Where [Number] > 0" & _
                           TSFilter & " Order By [Number]")

        Else
            dbTemp.Execute("INSERT INTO FrmAN2 IN '" & Application.StartupPath & _
                           "\Report\Report.mdb' SELECT * FROM [" & _
                            TableName & "] Where [Number] > 0" & _
                            TSFilter & " Order By [Number]")
        End If

        dbTemp.Close()
        ReportCon.Open()
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM ACC_A", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "ACC_A")
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [FrmAN2]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "FrmAN2")
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [Save]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Save")
        ReportCon.Close()

        If Checks(2) = False Then
            ClassReportE.Print_Crystal(DataReportSet, 109, False)
        Else
            ClassReportE.Print_Crystal(DataReportSet, 110, False)
        End If

        ' Cleared after printing, because Fill adds rows and the next report would otherwise
        ' contain this one's rows too.
        DataReportSet.Clear()
    End Sub

    ''' <summary>
    ''' Opens the source document for DG's current row. Code and NumInv are read by counting from
    ''' the end of the row: with [IsInvoice] present, Code is second-last and NumInv third-last (in
    ''' 12 columns, indexes 10 and 9); without it, they are last and second-last. tNumInv then picks
    ''' the form family and the NoInv text picks the form, and values other than 2, 5, 7 and 8 open
    ''' nothing.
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

        tNoInv = DG(W3, DG.CurrentRow.Index).Value

        Select Case tNumInv
            Case 2
                ' An empty SNumInv cell opens FrmQNE1; any other value opens FrmQNE2.
                If DG(W4, DG.CurrentRow.Index).Value = "" Then
                    Dim FrmQNE As New FrmQNE1
                    ' Each branch sets its Is_Save and New_Edit slot before showing the form;
                    ' Users_Check(10) chooses between a modeless and a modal form.
                    Is_Save(12) = False
                    New_Edit(12) = Users_CheckL(32)

                    If Users_Check(10) = True Then FrmQNE.Show(Me) Else FrmQNE.ShowDialog(Me)

                Else
                    Dim FrmQNE As New FrmQNE2
                    Is_Save(21) = False
                    New_Edit(21) = Users_CheckL(22)

                    If Users_Check(10) = True Then FrmQNE.Show(Me) Else FrmQNE.ShowDialog(Me)
                End If

            Case 5
                If tNoInv = "Sales" Then
                    Dim FrmSNE As New FrmSNE11
                    New_Edit(9) = Users_CheckL(62)
                    Is_Save(9) = False : GSearch(3) = ""

                    If Users_Check(10) = True Then FrmSNE.Show(Me) Else FrmSNE.ShowDialog(Me)

                ElseIf tNoInv = "Returned Sales" Then
                    Dim FrmSNE As New FrmSNE12
                    New_Edit(10) = Users_CheckL(62)
                    Is_Save(10) = False : GSearch(3) = ""

                    If Users_Check(10) = True Then FrmSNE.Show(Me) Else FrmSNE.ShowDialog(Me)
                End If

            Case 7
                If tNoInv = "Products Out" Then
                    Dim FrmSNE As New FrmSNE13
                    New_Edit(11) = Users_CheckL(72)
                    Is_Save(11) = False : GSearch(3) = ""

                    If Users_Check(10) = True Then FrmSNE.Show(Me) Else FrmSNE.ShowDialog(Me)

                ElseIf tNoInv = "Products In" Then
                    Dim FrmSNE As New FrmSNE14
                    New_Edit(13) = Users_CheckL(52)
                    Is_Save(13) = False : GSearch(3) = ""

                    If Users_Check(10) = True Then FrmSNE.Show(Me) Else FrmSNE.ShowDialog(Me)

                ElseIf tNoInv = "Returned Out" Then
                    Dim FrmSNE As New FrmSNE15
                    New_Edit(19) = Users_EmpChk(32)
                    Is_Save(19) = False : GSearch(3) = ""

                    If Users_Check(10) = True Then FrmSNE.Show(Me) Else FrmSNE.ShowDialog(Me)
                End If

            Case 8
                New_Edit(18) = Users_CheckL(102)

                ' For tNumInv 8, Users_EmpChk(100) chooses between FrmSNE21 and FrmSNE22.
                If Users_EmpChk(100) = False Then
                    Dim FrmSNE As New FrmSNE21
                    If Users_Check(10) = True Then FrmSNE.Show(Me) Else FrmSNE.ShowDialog(Me)

                Else
                    Dim FrmSNE As New FrmSNE22
                    If Users_Check(10) = True Then FrmSNE.Show(Me) Else FrmSNE.ShowDialog(Me)
                End If
        End Select
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Suppressing Enter stops the grid from moving down a row, so Open_Form reads the row
            ' the user pressed Enter on.
            e.SuppressKeyPress = True
            Open_Form()
            Exit Sub
        End If
    End Sub

    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then
            Open_Form()
        End If
    End Sub

    ''' <summary>
    ''' Any click on DG makes it the active grid and hides the detail grid. A click on the last
    ''' column of a data row (RowIndex -1 is the header) that holds True then opens NewDG for that
    ''' row.
    ''' </summary>
    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        Index = 0 : NewDG.Visible = False

        If e.ColumnIndex = DG.ColumnCount - 1 And e.RowIndex >= 0 And Checks(2) And Checks(3) = True Then
            If DG(DG.ColumnCount - 1, e.RowIndex).Value Then
                Dim Cell As DataGridViewCell, rect As Rectangle
                Cell = DG.CurrentCell
                rect = DG.GetCellDisplayRectangle(Cell.ColumnIndex, Cell.RowIndex, True)
                ' Puts NewDG just under the clicked cell and moves it up if it would pass DG's
                ' bottom. With rect.Top 200, DG.Top 100 and a row height of 22, Top becomes 322;
                ' if NewDG is 150 tall and DG ends at 400, Top becomes 250.
                NewDG.Top = rect.Top + DG.Top + rect.Height
                If NewDG.Bottom > DG.Bottom Then NewDG.Top = DG.Top + DG.Height - NewDG.Height
                ' Here [IsInvoice] is present, so Code is second-last and NumInv third-last.
                tNumInv = DG(DG.ColumnCount - 2, e.RowIndex).Value
                T_NumRec = DG(DG.ColumnCount - 3, e.RowIndex).Value
                NewDG.Visible = True
                ' Index becomes 2 only after New_Ref, which needs Index 0 to read DG's table.
                New_Ref() : Index = 2
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works like DG_CellClick but sets Index to 1 so New_Ref reads TableName1. The position limit
    ''' still uses DG's bottom edge.
    ''' </summary>
    Private Sub OldDG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles OldDG.CellClick
        Index = 1 : NewDG.Visible = False

        If e.ColumnIndex = OldDG.ColumnCount - 1 And e.RowIndex >= 0 And Checks(2) And Checks(3) = True Then
            If OldDG(OldDG.ColumnCount - 1, e.RowIndex).Value Then
                Dim Cell As DataGridViewCell, rect As Rectangle
                Cell = OldDG.CurrentCell
                rect = OldDG.GetCellDisplayRectangle(Cell.ColumnIndex, Cell.RowIndex, True)

                NewDG.Top = rect.Top + OldDG.Top + rect.Height
                If NewDG.Bottom > DG.Bottom Then NewDG.Top = DG.Top + DG.Height - NewDG.Height
                tNumInv = OldDG(OldDG.ColumnCount - 2, e.RowIndex).Value
                T_NumRec = OldDG(OldDG.ColumnCount - 3, e.RowIndex).Value
                NewDG.Visible = True
                New_Ref() : Index = 2
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes NewDG the target of printing and export; P12 then copies DG's table.
    ''' </summary>
    Private Sub NewDG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles NewDG.CellClick
        Index = 2
    End Sub

    ''' <summary>
    ''' One handler serves both DG and OldDG. Every formatting event sets the same row colors on
    ''' both grids, so the result does not depend on which grid raised it.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting, OldDG.CellFormatting
        DG.DefaultCellStyle.BackColor = System.Drawing.Color.PaleTurquoise
        OldDG.DefaultCellStyle.BackColor = System.Drawing.Color.PaleTurquoise
        DG.AlternatingRowsDefaultCellStyle.BackColor = System.Drawing.Color.White
        OldDG.AlternatingRowsDefaultCellStyle.BackColor = System.Drawing.Color.White
    End Sub

    ''' <summary>
    ''' Gives the detail grid yellow and white rows so it stands out over the grid it covers.
    ''' </summary>
    Private Sub NewDG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles NewDG.CellFormatting
        NewDG.DefaultCellStyle.BackColor = System.Drawing.Color.Yellow
        NewDG.AlternatingRowsDefaultCellStyle.BackColor = System.Drawing.Color.White
    End Sub
End Class
