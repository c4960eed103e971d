' Shows stock movement rows from Stock_F_G in the grid DG, with purchase, sales and profit totals
' below it, on SQL Server, Access or MySQL as DatabaseType selects. Every refresh goes through
' Flex_Ref. Reading_Record rebuilds the shared WHERE text in SWhere while Add_Param queues typed
' values in SParams. Set_Params binds those values to the shared command, and the same bound
' command is reused for the totals query. Get_Fields has to run before a normal refresh, because
' it builds the column and caption lists that the SELECT and Flex_Size_Caption use. P10 switches
' to a serial-number summary whose columns differ, and while it is on, the row-opening actions
' exit early.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmBAE41
    ''' <summary>
    ''' Width change of GroupBox1 on the latest resize, used to shift the controls on its right side
    ''' and to widen others.
    ''' </summary>
    Private Xi As Integer
    ''' <summary>
    ''' Rows of the normal (non-serial) listing. Flex_Ref replaces it with a new DataTable on every
    ''' refresh.
    ''' </summary>
    Private DT As New DataTable
    ''' <summary>
    ''' Rows of the serial-number summary. Flex_Ref clears and reloads this same table instead of
    ''' replacing it.
    ''' </summary>
    Private DT1 As New DataTable
    Private Ok As Boolean = False
    ''' <summary>
    ''' Stays False while Load fills the combo boxes and lists, so the change handlers that exit on
    ''' False don't refresh early. While it is False, Reading_Record also adds the [Number] = 0
    ''' condition.
    ''' </summary>
    Private Is_SP As Boolean = False
    ''' <summary>
    ''' Width_List, Field_List, Caption1_List and Caption2_List are parallel lists, one entry per
    ''' grid column in SELECT order, filled by Get_Fields.
    ''' </summary>
    Private Width_List As New ListBox
    Private Field_List As New ListBox
    ''' <summary>
    ''' True while the grid shows the grouped serial-number summary rather than the movement rows.
    ''' P10 toggles it.
    ''' </summary>
    Private IsSerial As Boolean = False
    Private Caption1_List As New ListBox
    Private Caption2_List As New ListBox

    ''' <summary>
    ''' Extra condition text returned by the filter dialog (P02). Flex_Ref appends it straight after
    ''' SWhere, so it has to start with a connector such as And or be empty.
    ''' </summary>
    Private TSFilter As String
    Private SWhere As String
    ''' <summary>
    ''' Only passed to Read_Records here, then put between [Number] and [Num] as the column list of
    ''' the normal SELECT.
    ''' </summary>
    Private STable As String
    ''' <summary>
    ''' Values for the placeholders that Add_Param writes into SWhere, in the order they appear in
    ''' the text. Reading_Record clears it on every rebuild.
    ''' </summary>
    Private SParams As New System.Collections.Generic.List(Of String)

    '=========================================================
    Private Function Add_Param(ByVal Value As String) As String
        ' Index of the new value is Count - 1, so the first call after a clear returns "@P0", the
        ' second "@P1", and so on. The names line up with the ones Set_Params creates.
        SParams.Add(Value)
        ' OleDb binds Access parameters by position and not by name, so a plain "?" is enough
        ' there. The order of SParams must then match the order of the placeholders in the SQL
        ' text.
        If DatabaseType = DBType.Access Then Return "?"
        Return "@P" & (SParams.Count - 1)
    End Function
    '=========================================================
    Private Sub Set_Params(ByVal Cmd As System.Data.Common.DbCommand)
        ' Clears any leftovers from an earlier query on the same shared command before binding the
        ' values of the current SWhere.
        Cmd.Parameters.Clear()
        For I As Integer = 0 To SParams.Count - 1
            Dim P As System.Data.Common.DbParameter = Cmd.CreateParameter()
            ' Names follow the "@P" & index scheme of Add_Param. For Access the names are ignored
            ' and only the order counts.
            P.ParameterName = "@P" & I
            P.Value = SParams(I)
            Cmd.Parameters.Add(P)
        Next
    End Sub

    '=========================================================
    Private Sub Reading_Record(ByRef SS As String)
        ' Any error in a step is skipped and the remaining conditions are still appended, so the
        ' caller always gets some WHERE text.
        On Error Resume Next
        ' Cleared before any Add_Param call, so the placeholder numbering restarts at @P0 on every
        ' rebuild.
        SParams.Clear()
        If DatabaseType = DBType.SqlServer Then
            ' Dates are formatted with R_Date and inlined as literals rather than bound. Access
            ' needs # delimiters, while SQL Server and MySQL take quoted strings.
            SS = " Where [Date] Between '" & Format$(FDate.Value, R_Date) & "' And '" & Format$(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format$(FDate.Value, R_Date) & "# And #" & Format$(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format$(FDate.Value, R_Date) & "' And '" & Format$(TDate.Value, R_Date) & "'"
        End If

        ' Each unchecked entry in List1 or List2 excludes its NoInvE value, so an entry unchecked
        ' in either list hides that movement type. Types that Add_List1 puts only in List2,
        ' unchecked, are therefore always excluded.
        For I As Integer = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(I) Then
                SS &= " And [NoInvE] <> '" & List1.Items(I) & "'"
            End If
        Next
        For I As Integer = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(I) Then
                SS &= " And [NoInvE] <> '" & List2.Items(I) & "'"
            End If
        Next

        ' Each text box is wrapped in % wildcards and added as its own parameter, even when the
        ' same text feeds two columns. SCode "AB" adds "%AB%" twice, for Code and Name. An empty
        ' box gives "%%", which matches every non-null value. The fixed tail always leaves out
        ' CodeInv 4 rows and one fixed NoInv value.
        SS &= " And ([Code] Like " & Add_Param("%" & SCode.Text & "%") & " OR " & _
            "[Name] Like " & Add_Param("%" & SCode.Text & "%") & ") And " & _
            "(CCode Like " & Add_Param("%" & CCode.Text & "%") & " OR " & _
            "Customer Like " & Add_Param("%" & CCode.Text & "%") & ") And " & _
            "SalesMan Like " & Add_Param("%" & SalesMan.Text & "%") & " And " & _
            "([NumInv] Like " & Add_Param("%" & NumInv.Text & "%") & " Or " & _
            "[NumOrder] Like " & Add_Param("%" & NumInv.Text & "%") & ") And " & _
            "G_Name Like " & Add_Param("%" & BName.Text & "%") & " And CodeInv <> 4 And NoInv <> 'نموذج صنع'"

        ' Product-code range: only From gives a lower bound, only To gives an upper bound, both
        ' give a closed range, and neither adds nothing. Trim means a box holding only spaces
        ' counts as empty.
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS &= " And G_Code >= " & Add_Param(F_Code.Text)
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            SS &= " And G_Code <= " & Add_Param(T_Code.Text)
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            SS &= " And G_Code >= " & Add_Param(F_Code.Text) & " And G_Code <= " & Add_Param(T_Code.Text)
        End If

        ' Each Pay choice matches either of two stored spellings of the same state. Any other Pay
        ' text adds no condition.
        If Pay.Text = "Valid" Then
            SS &= " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "InValid" Then
            SS &= " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If

        ' When Users_Check(34) is False, [SP] rows are limited to False. SQL Server gets the
        ' quoted string 'False', the other engines get a bare boolean literal.
        If Not Users_Check(34) And DatabaseType = DBType.SqlServer Then
            SS &= " And [SP] = 'False'"
        ElseIf Not Users_Check(34) And DatabaseType <> DBType.SqlServer Then
            SS &= " And [SP] = False"
        End If

        ' Optional exact-match filters, each added only when its combo box has text. Each one adds
        ' one more bound parameter.
        If SGroup.Text <> "" Then SS &= " And [SGroup] = " & Add_Param(SGroup.Text)
        If SColor.Text <> "" Then SS &= " And [Color] = " & Add_Param(SColor.Text)
        If Mensure.Text <> "" Then SS &= " And [Mensure] = " & Add_Param(Mensure.Text)
        If SStock.Text <> "" Then SS &= " And [Stock] = " & Add_Param(SStock.Text)

        If Not Is_SP Then SS &= " And [Number] = 0"

        ' MySQL text passes through Replace_MySql only after every piece, including the bracketed
        ' column names, has been appended.
        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)
    End Sub
    '=========================================================
    Private Sub Get_Fields()
        ' Errors from Read_Records or the permission checks are skipped, which can leave the lists
        ' partly filled.
        On Error Resume Next
        Field_List.Items.Clear() : Width_List.Items.Clear()
        Caption1_List.Items.Clear() : Caption2_List.Items.Clear()
        ' Number goes first and Num last, both with width 0 so they stay hidden. P04, P11 and
        ' Open_Form read column 0 as Number and the last column as Num, so this order has to match
        ' the SELECT in Flex_Ref.
        Field_List.Items.Add("Number") : Width_List.Items.Add("0")
        Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 126)
        Field_List.Items.Add("Num") : Width_List.Items.Add("0")
        Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        ' When Users_CheckL(0) is False, the G_SolRet column stays in the query but gets width 0
        ' in the grid.
        For I As Integer = 0 To Field_List.Items.Count - 1
            If (Not Users_CheckL(0) And Field_List.Items(I) = "G_SolRet") Then Width_List.Items(I) = 0
        Next I
    End Sub
    '=========================================================
    Private Sub Auto_Size()
        ' Get_Fields runs first so the column lists exist before the resize below fires
        ' SizeChanged and Load goes on to Flex_Ref.
        On Error Resume Next
        Call Get_Fields()

        ' Setting Width and Height raises SizeChanged, which moves the child controls. Sizes come
        ' from FrmMain, with a 20-pixel margin on each side.
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    '=========================================================
    Private Sub FrmBAE41_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        ' Xi is the growth of GroupBox1. A 900 px box on a form resized to 1200 becomes 1160, so
        ' Xi = 260: DG widens by 260 and the right-hand controls shift right by 260. A shrink
        ' gives a negative Xi.
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        List1.Left = List1.Left + Xi
        List2.Left = List2.Left + Xi
        Label10.Left = Label10.Left + Xi
        F_Code.Left = F_Code.Left + Xi
        Label13.Left = Label13.Left + Xi
        T_Code.Left = T_Code.Left + Xi
        Label7.Left = Label7.Left + Xi
        Mensure.Left = Mensure.Left + Xi
        Label15.Left = Label15.Left + Xi
        SColor.Left = SColor.Left + Xi
        SCode.Width = SCode.Width + Xi
        CCode.Width = CCode.Width + Xi

        ' Pay and BName are aligned to CCode's right edge. Their labels sit 92 px (89 + 3) to the
        ' left of Pay.
        SGroup.Width = F_Code.Width
        Pay.Width = F_Code.Width
        Pay.Left = CCode.Right - Pay.Width
        Label5.Left = Pay.Left - 89 - 3
        SStock.Width = F_Code.Width
        BName.Width = F_Code.Width
        BName.Left = CCode.Right - Pay.Width
        Label12.Left = Pay.Left - 89 - 3
        SubTotal.Width = SubTotal.Width + Xi

        ' The grid fills the height left over after the toolbar, the filter box and the totals
        ' strip, less 62 px of margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The six totals labels share the totals strip equally, each taking one sixth of its
        ' width.
        TQtyIn.Width = SubTotal.Width / 6
        TQtyOut.Width = SubTotal.Width / 6
        SumIn.Width = SubTotal.Width / 6
        SumOut.Width = SubTotal.Width / 6
        SumRet.Width = SubTotal.Width / 6
        NH.Width = SubTotal.Width / 6
    End Sub
    '=========================================================
    Private Sub S_Enabled()
        On Error Resume Next
        ' With rows present, each action button follows its own permission check. With no rows
        ' they are all disabled.
        If DG.RowCount > 0 Then
            P04.Enabled = Users_CheckL(12) : P06.Enabled = Users_CheckL(162)
            P09.Enabled = Users_CheckL(162) : P11.Enabled = Users_CheckL(161)
        Else
            P04.Enabled = False : P06.Enabled = False : P08.Enabled = False
            P09.Enabled = False : P11.Enabled = False
        End If

        ' P08 is set again here from Users_CheckL(0) whatever the row count, which overrides the
        ' False set above for an empty grid.
        P08.Enabled = Users_CheckL(0) : NH.Visible = Users_CheckL(0)
        SumRet.Visible = Users_CheckL(0)

        P10.Visible = Users_Check(11)
        ToolStripSeparator6.Visible = Users_Check(11)
    End Sub
    '=========================================================
    Private Sub Flex_Ref()
        On Error Resume Next
        ' Flex_Ref rebuilds SWhere, loads the grid in one of the two modes, then fills the totals
        ' strip. It is the single refresh path used by Load, the buttons and the filter handlers.
        Cursor = Cursors.WaitCursor

        Call Reading_Record(SWhere)

        ' Clearing the bindings and the DataSource before loading keeps the grid from showing the
        ' old table while the new one loads.
        DG.DataBindings.Clear()
        DG.DataMember = ""

        DT1.Clear() : DG.ClearSelection() : DG.DataSource = Nothing
        DT = New DataTable
        ' Clears earlier errors so the Err.Number checks below only report failures from the
        ' query.
        Err.Clear()

        If IsSerial Then
            If DatabaseType = DBType.SqlServer Then
                ' Groups the rows by stock location, group, product, type, color, size and serial,
                ' and keeps only groups whose net quantity (QtyIn minus QtyOut) passes the HAVING
                ' test. Only rows with a non-empty Serial are counted.
                GSQLCmd = New SqlCommand("SELECT [Stock], SGroup , [G_Code], [G_Name], [Type], [Color], [Mensure], [Serial], Sum([QtyIn] - " & _
                                         "[QtyOut]) AS QtyNow FROM Stock_F_G" & SWhere & TSFilter & " And [Serial] <> '' Group By [Type], [Stock], SGroup , " & _
                                         "[G_Code], [G_Name], [Color], [Mensure], [Serial] Having (Sum([QtyIn] - [QtyOut]) / 2) > 0 Order By [G_Code]", GSQLConnection)
                ' Binds the SParams values that match the placeholders in SWhere to this shared
                ' command.
                Call Set_Params(GSQLCmd)
                GDR = GSQLCmd.ExecuteReader
                DT1.Load(GDR) : DG.DataSource = DT1 : GDR.Close() : Call S_Enabled()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd = New OleDbCommand("SELECT [Stock], SGroup , [G_Code], [G_Name], [Type], [Color], [Mensure], [Serial], Sum([QtyIn] - " & _
                                             "[QtyOut]) AS QtyNow FROM Stock_F_G" & SWhere & TSFilter & " And [Serial] <> '' Group By [Type], [Stock], " & _
                                             "SGroup , [G_Code], [G_Name], [Color], [Mensure], [Serial] Having (Sum([QtyIn] - [QtyOut]) / 2) > 0 Order By " & _
                                             "[G_Code]", AccessConnection)
                Call Set_Params(AccessCmd)
                AccessDR = AccessCmd.ExecuteReader
                DT1.Load(AccessDR) : DG.DataSource = DT1 : AccessDR.Close() : Call S_Enabled()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd = New MySqlCommand("SELECT Stock, SGroup, G_Code, G_Name, Type, Color, Mensure, Serial, Sum(QtyIn - QtyOut) AS QtyNow " & _
                                            "FROM Stock_F_G" & SWhere & TSFilter & " And Serial <> '' Group By Type, Stock, SGroup, G_Code, G_Name, Color, " & _
                                            "Mensure, Serial Having (Sum(QtyIn - QtyOut) / 2) > 0 Order By G_Code", MySQLConnection)
                Call Set_Params(MySQLCmd)
                MyDR = MySQLCmd.ExecuteReader
                DT1.Load(MyDR) : DG.DataSource = DT1 : MyDR.Close() : Call S_Enabled()
            End If
            ' Query errors are shown in a message box. Under Resume Next the header code below
            ' then still runs against whatever the grid holds.
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)

            ' Headers and widths are set by position, so they rely on the nine-column SELECT order
            ' above: column 8 is QtyNow, and column 3, the product name, takes the remaining
            ' width.
            DG.Columns(0).HeaderText = "Warehouse" : DG.Columns(1).HeaderText = "Group"
            DG.Columns(2).HeaderText = "Product Code" : DG.Columns(3).HeaderText = "Product Name"
            DG.Columns(4).HeaderText = "Type" : DG.Columns(5).HeaderText = "Color"
            DG.Columns(6).HeaderText = "Size" : DG.Columns(7).HeaderText = "Serial No"
            DG.Columns(8).HeaderText = "Qty Now"

            DG.Columns(0).Width = 100 : DG.Columns(1).Width = 100 : DG.Columns(2).Width = 100
            DG.Columns(4).Width = 50 : DG.Columns(5).Width = 100 : DG.Columns(6).Width = 100
            DG.Columns(7).Width = 120

            DG.Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Else
            If DatabaseType = DBType.SqlServer Then
                ' Column list is Number, then STable, then Num, which matches Field_List order.
                ' Rows are sorted by date, then by Number, Num and TypeE.
                GSQLCmd = New SqlCommand("SELECT [Number], " & STable & ", [Num] FROM Stock_F_G" & SWhere & TSFilter & " Order By [Date], [Number], [Num], [TypeE]", GSQLConnection)
                Call Set_Params(GSQLCmd)
                GDR = GSQLCmd.ExecuteReader
                DT.Load(GDR) : DG.DataSource = DT : GDR.Close() : Call S_Enabled()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd = New OleDbCommand("SELECT [Number], " & STable & ", [Num] FROM Stock_F_G" & SWhere & TSFilter & " Order By [Date], [Number], [Num], [TypeE]", AccessConnection)
                Call Set_Params(AccessCmd)
                AccessDR = AccessCmd.ExecuteReader
                DT.Load(AccessDR) : DG.DataSource = DT : AccessDR.Close() : Call S_Enabled()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd = New MySqlCommand("SELECT Number, " & STable & ", Num FROM Stock_F_G" & SWhere & TSFilter & " Order By Date, Number, Num, TypeE", MySQLConnection)
                Call Set_Params(MySQLCmd)
                MyDR = MySQLCmd.ExecuteReader
                DT.Load(MyDR) : DG.DataSource = DT : MyDR.Close() : Call S_Enabled()
            End If
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)

            ' Applies captions and widths from the lists built by Get_Fields. Widths of 0 hide
            ' Number, Num and, when that check fails, G_SolRet.
            Call Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
            ' When Users_Check(11) is False, grid column 17 is shown in fourth-from-left position.
            ' Its data position does not change.
            If Not Users_Check(11) Then DG.Columns(17).DisplayIndex = 4
        End If

        ' Totals are reset to zero first, so an empty grid, or a failed totals query, still shows
        ' zeros.
        TQtyIn.Text = "Total Purchases : " & 0 : SumIn.Text = "Purchases Value : " & 0
        TQtyOut.Text = "Total Sales : " & 0 : SumOut.Text = "Sales Value : " & 0
        SumRet.Text = "Profit Value : " & 0 : NH.Text = "Profit Ratio : " & 0

        If DG.RowCount > 0 Then
            ' Only the command text changes, so the parameters Set_Params bound earlier stay on
            ' this shared command and fill the same placeholders from SWhere. That holds for
            ' Access's positional "?" too, because SWhere comes first in both queries.
            If DatabaseType = DBType.SqlServer Then
                ' Users_Check(33) decides whether amounts are multiplied or divided by SolM.
                ' TotalIn sums GG_Total on rows with QtyOut = 0, TotalOut sums it on rows with
                ' QtyIn = 0, both skipping CodeInv 7. One fixed NoInv value is left out of the
                ' totals only.
                If Users_Check(33) Then
                    GSQLCmd.CommandText = "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SumRet, Sum(CASE WHEN [QtyOut] = 0 And CodeInv <> 7 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 And CodeInv <> 7 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalOut From Stock_F_G" & SWhere & TSFilter & " And [NoInv] <> 'تصحيح'"
                Else
                    GSQLCmd.CommandText = "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SumRet, Sum(CASE WHEN [QtyOut] = 0 And CodeInv <> 7 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 And CodeInv <> 7 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalOut From Stock_F_G" & SWhere & TSFilter & " And [NoInv] <> 'تصحيح'"
                End If

                GDR = GSQLCmd.ExecuteReader : GDR.Read()
                TQtyIn.Text = "Total Purchases : " & Math.Round(GDR("SQtyIn"), Users_Digits) : SumIn.Text = "Purchases Value : " & Math.Round(GDR("TotalIn"), Users_Digits)
                TQtyOut.Text = "Total Sales : " & Math.Round(GDR("SQtyOut"), Users_Digits) : SumOut.Text = "Sales Value : " & Math.Round(GDR("TotalOut"), Users_Digits)
                SumRet.Text = "Profit Value : " & Math.Round(GDR("SumRet"), Users_Digits)
                ' Ratio = TotalOut / (TotalOut - SumRet) - 1, as a percentage. TotalOut 1200 and
                ' SumRet 200 give 1200 / 1000 - 1 = 0.2, shown as 20 %. A zero denominator shows 0
                ' and avoids the division.
                If (GDR("TotalOut") - GDR("SumRet")) <> 0 Then
                    NH.Text = "Profit Ratio : " & Math.Round(((GDR("TotalOut") / (GDR("TotalOut") - GDR("SumRet"))) - 1) * 100, Users_Digits) & " %"
                Else
                    NH.Text = "Profit Ratio : " & 0
                End If
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                ' Same totals as the SQL Server branch, with IIf in place of CASE WHEN.
                If Users_Check(33) Then
                    AccessCmd.CommandText = "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0 And CodeInv <> 7, [GG_Total] * [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [GG_Total] * [SolM], 0)) AS TotalOut From Stock_F_G" & SWhere & TSFilter & " And [NoInv] <> 'تصحيح'"
                Else
                    AccessCmd.CommandText = "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0 And CodeInv <> 7, [GG_Total] / [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [GG_Total] / [SolM], 0)) AS TotalOut From Stock_F_G" & SWhere & TSFilter & " And [NoInv] <> 'تصحيح'"
                End If

                AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
                TQtyIn.Text = "Total Purchases : " & Math.Round(AccessDR("SQtyIn"), Users_Digits) : SumIn.Text = "Purchases Value : " & Math.Round(AccessDR("TotalIn"), Users_Digits)
                TQtyOut.Text = "Total Sales : " & Math.Round(AccessDR("SQtyOut"), Users_Digits) : SumOut.Text = "Sales Value : " & Math.Round(AccessDR("TotalOut"), Users_Digits)
                SumRet.Text = "Profit Value : " & Math.Round(AccessDR("SumRet"), Users_Digits)
                If (AccessDR("TotalOut") - AccessDR("SumRet")) <> 0 Then
                    NH.Text = "Profit Ratio : " & Math.Round(((AccessDR("TotalOut") / (AccessDR("TotalOut") - AccessDR("SumRet"))) - 1) * 100, Users_Digits) & " %"
                Else
                    NH.Text = "Profit Ratio : " & 0
                End If
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                ' Same totals without brackets for MySQL. Note that SWhere has already been
                ' through Replace_MySql.
                If Users_Check(33) Then
                    MySQLCmd.CommandText = "Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet * SolM) AS SumRet, Sum(CASE WHEN QtyOut = 0 And CodeInv <> 7 THEN GG_Total * SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 And CodeInv <> 7 THEN GG_Total * SolM ELSE 0 END) AS TotalOut From Stock_F_G" & SWhere & TSFilter & " And NoInv <> 'تصحيح'"
                Else
                    MySQLCmd.CommandText = "Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet / SolM) AS SumRet, Sum(CASE WHEN QtyOut = 0 And CodeInv <> 7 THEN GG_Total / SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 And CodeInv <> 7 THEN GG_Total / SolM ELSE 0 END) AS TotalOut From Stock_F_G" & SWhere & TSFilter & " And NoInv <> 'تصحيح'"
                End If

                MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
                TQtyIn.Text = "Total Purchases : " & Math.Round(MyDR("SQtyIn"), Users_Digits) : SumIn.Text = "Purchases Value : " & Math.Round(MyDR("TotalIn"), Users_Digits)
                TQtyOut.Text = "Total Sales : " & Math.Round(MyDR("SQtyOut"), Users_Digits) : SumOut.Text = "Sales Value : " & Math.Round(MyDR("TotalOut"), Users_Digits)
                SumRet.Text = "Profit Value : " & Math.Round(MyDR("SumRet"), Users_Digits)
                If (MyDR("TotalOut") - MyDR("SumRet")) <> 0 Then
                    NH.Text = "Profit Ratio : " & Math.Round(((MyDR("TotalOut") / (MyDR("TotalOut") - MyDR("SumRet"))) - 1) * 100, Users_Digits) & " %"
                Else
                    NH.Text = "Profit Ratio : " & 0
                End If
                MyDR.Close()
            End If
        End If

        ' Parameters are dropped from the shared command so later lookups in P04, P11 and
        ' Open_Form, which reuse it with inline SQL, run without leftover values.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.Parameters.Clear()
        End If

        Cursor = Cursors.Default
    End Sub
    '=========================================================   
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Runs for every formatted cell and sets the grid-wide colors each time: violet rows
        ' alternating with white.
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    '=========================================================
    Private Sub Add_List1()
        ' List1 holds only the movement types allowed by each check, pre-checked. List2 holds
        ' every type, checked when allowed and unchecked when not. Reading_Record excludes every
        ' unchecked entry of both lists, so disallowed types never show.
        On Error Resume Next
        List1.Items.Clear() : List2.Items.Clear()
        If Users_CheckL(61) Then
            List1.Items.Add("Sales", True) : List1.Items.Add("Returned Sales", True)
            List2.Items.Add("Sales", True) : List2.Items.Add("Returned Sales", True)
        Else
            List2.Items.Add("Sales", False) : List2.Items.Add("Returned Sales", False)
        End If
        If Users_CheckL(71) Then
            List1.Items.Add("Products Out", True)
            List2.Items.Add("Products Out", True)
        Else
            List2.Items.Add("Products Out", False)
        End If
        ' This pair is decided by Users_EmpChk(31), not by Users_CheckL like the others.
        If Users_EmpChk(31) Then
            List1.Items.Add("Returned Out", True) : List2.Items.Add("Returned Out", True)
        Else
            List2.Items.Add("Returned Out", False)
        End If
        If Users_CheckL(51) Then
            List1.Items.Add("Products In", True)
            List2.Items.Add("Products In", True)
        Else
            List2.Items.Add("Products In", False)
        End If
        If Users_CheckL(101) Then
            List1.Items.Add("POS Cash", True)
            List2.Items.Add("POS Cash", True)
        Else
            List2.Items.Add("POS Cash", False)
        End If
        If Users_CheckL(81) Then
            List1.Items.Add("Collection Of Items", True) : List1.Items.Add("Dismantling Items", True)
            List1.Items.Add("Correction Items", True)
            List2.Items.Add("Collection Of Items", True) : List2.Items.Add("Dismantling Items", True)
            List2.Items.Add("Correction Items", True)
        Else
            List2.Items.Add("Collection Of Items", False) : List2.Items.Add("Dismantling Items", False)
            List2.Items.Add("Correction Items", False)
        End If
        If Users_CheckL(91) Then
            List1.Items.Add("Transfers Of Items", True)
            List2.Items.Add("Transfers Of Items", True)
        Else
            List2.Items.Add("Transfers Of Items", False)
        End If
        If Users_CheckL(121) Then
            List1.Items.Add("Loading", True) : List1.Items.Add("Unloading", True)
            List2.Items.Add("Loading", True) : List2.Items.Add("Unloading", True)
        Else
            List2.Items.Add("Loading", False) : List2.Items.Add("Unloading", False)
        End If
        ' Selecting index 0 raises SelectedValueChanged on List1. During Load, Is_SP is still
        ' False, so that does not refresh.
        List1.SelectedIndex = 0 : List2.SelectedIndex = 0
    End Sub
    '=========================================================
    Private Sub FrmBAE41_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the form, and F5 runs the same refresh as the buttons.
        If e.KeyCode = Keys.Escape Then Me.Close() : Exit Sub
        If e.KeyCode = Keys.F5 Then Call Flex_Ref()
    End Sub
    '=========================================================
    Private Sub FrmBAE41_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Order matters here. Dates, lists and combo boxes are filled while Is_SP is False,
        ' Auto_Size builds the columns, and only then is Is_SP set True and the first refresh run.
        Is_SP = False
        ' Get_Dates fills FDate and TDate from the "Stock_F" table before Reading_Record uses
        ' them.
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Add_List1()
        Call Read_Text(SalesMan, "Stock_F", "SalesMan") : Call Read_Text(SColor, "Stock_B", "Color")
        Call Read_Text(Mensure, "Stock_B", "Mensure")
        Call Read_SGroup(SGroup) : Call Read_Stock(SStock)

        ' Starts with no extra filter, so SWhere alone decides the first listing.
        TSFilter = ""
        Call Auto_Size()
        Is_SP = True
        Call Flex_Ref()
    End Sub
    '=========================================================
    Private Sub FrmBAE41_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Empties both tables when the form closes. DG stays bound to one of them.
        DT.Clear() : DT1.Clear()
    End Sub
    '=========================================================
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    '=========================================================
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' Filtering applies only to the normal listing. T_NumRec = 126 is set for FrmFilterE
        ' before it opens, and PassGo and SFilter are read after it closes.
        If IsSerial Then Exit Sub
        T_NumRec = 126
        FrmFilterE.ShowDialog(Me) : If PassGo Then TSFilter = SFilter : Call Flex_Ref()
    End Sub
    '=========================================================
    Private Sub P04_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P04.Click
        ' Errors are skipped, so a failed lookup still opens FrmANE6 with the T_NumRec value it
        ' held before.
        On Error Resume Next
        If IsSerial Then Exit Sub
        If DG.RowCount = 0 Then Exit Sub
        ' New_Edit(3) follows P04's own enabled state, and Is_Save(3) is set False after the
        ' lookup.
        Dim F As New FrmANE6 : DG.Focus() : New_Edit(3) = P04.Enabled : GSearch(1) = ""

        If DatabaseType = DBType.SqlServer Then
            ' Finds the movement line by Number (grid column 0) and Num (last grid column). Val
            ' turns a blank or non-numeric cell into 0. G_NumCode from the match is passed on
            ' through T_NumRec.
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value) & " And [Num] = " & Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            GDR = GSQLCmd.ExecuteReader : GDR.Read()
            If GDR.HasRows Then T_NumRec = GDR("G_NumCode")
            GDR.Close() : Is_Save(3) = False
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value) & " And [Num] = " & Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
            If AccessDR.HasRows Then T_NumRec = AccessDR("G_NumCode")
            AccessDR.Close() : Is_Save(3) = False
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_F_G Where Number = " & Val(DG.Item(0, DG.CurrentRow.Index).Value) & " And Num = " & Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
            If MyDR.HasRows Then T_NumRec = MyDR("G_NumCode")
            MyDR.Close() : Is_Save(3) = False
        End If

        ' Users_Check(10) picks a modeless window. Otherwise the window is modal and blocks this
        ' form until it closes.
        If Users_Check(10) Then F.Show(Me) Else F.ShowDialog(Me)
    End Sub
    '=========================================================
    Private Sub P06_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header gets the date range, and Footer gets the six current totals labels, before the
        ' grid is handed to the printer class.
        Header = "Daily Products Statement - From " & FDate.Value & " To " & TDate.Value

        Footer = TQtyIn.Text & "    " & SumIn.Text & "    " & TQtyOut.Text & "    " & SumOut.Text & "    " & SumRet.Text & "    " & NH.Text
        Call ClassPrinterE.Print_DataGridView(DG)
    End Sub
    '=========================================================
    Private Sub P07_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Resets the date range from Stock_F and refreshes with the other filters left as they
        ' are.
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Flex_Ref()
    End Sub
    '=========================================================
    Private Sub P08_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P08.Click
        If IsSerial Then Exit Sub
        T_NumRec = 126
        ' After FrmFixedE accepts (PassGo), Get_Fields rebuilds the column lists before the
        ' refresh, so the SELECT and the captions use the new layout.
        FrmFixedE.ShowDialog(Me) : If PassGo Then Call Get_Fields() : Call Flex_Ref()
    End Sub
    '=========================================================
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' Passes this grid to the export form before showing it modally.
        ExpExcelE.DG = DG : ExpExcelE.ShowDialog(Me)
    End Sub
    '=========================================================
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        ' Switches between the grouped serial view and the normal listing, then reloads. Serial
        ' mode has no Number or Num columns, which is why the row actions exit while it is on.
        If IsSerial Then IsSerial = False Else IsSerial = True
        Call Flex_Ref()
    End Sub
    '=========================================================
    Private Sub P11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If IsSerial Then Exit Sub
        ' Reads G_Code and SGroup of the current line, by Number and Num, into tCode and tGroup,
        ' and clears tColor and tMensure before FrmBAE44 opens.
        If DG.RowCount > 0 Then
            Dim F As New FrmBAE44 : DG.Focus()

            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value) & " And [Num] = " & Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
                GDR = GSQLCmd.ExecuteReader : GDR.Read()
                If GDR.HasRows Then tCode = GDR("G_Code") : tGroup = GDR("SGroup")
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value) & " And [Num] = " & Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
                AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
                If AccessDR.HasRows Then tCode = AccessDR("G_Code") : tGroup = AccessDR("SGroup")
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_F_G Where Number = " & Val(DG.Item(0, DG.CurrentRow.Index).Value) & " And Num = " & Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
                MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
                If MyDR.HasRows Then tCode = MyDR("G_Code") : tGroup = MyDR("SGroup")
                MyDR.Close()
            End If

            tColor = "" : tMensure = ""
            If Users_Check(10) Then F.Show(Me) Else F.ShowDialog(Me)
        End If
    End Sub
    '=========================================================
    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        ' Ignored until Load has finished and set Is_SP.
        If Not Is_SP Then Exit Sub
        Call Flex_Ref()
    End Sub
    '=========================================================
    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, SColor.SelectedIndexChanged, Mensure.SelectedIndexChanged, SGroup.SelectedIndexChanged, SStock.SelectedIndexChanged, Pay.SelectedIndexChanged
        If Not Is_SP Then Exit Sub
        Call Flex_Ref()
    End Sub
    '=========================================================
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FDate.KeyDown, TDate.KeyDown, SalesMan.KeyDown, NumInv.KeyDown, SColor.KeyDown, Mensure.KeyDown, SGroup.KeyDown, SStock.KeyDown, BName.KeyDown, Pay.KeyDown
        ' Enter in any of these fields refreshes the listing. Each field's value is read again by
        ' Reading_Record.
        If e.KeyCode = Keys.Enter Then Call Flex_Ref()
    End Sub
    '=========================================================
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        ' F4 opens the lookup only when Users_EmpChk(11) passes. tName carries the current text
        ' into the lookup and tCode is cleared.
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            ' OK or Yes copies the chosen row's third column, which is F.DG column 2, into SCode.
            Dim F As New FrmALE2 : tName = SCode.Text : tCode = "" : Dim R As Integer = F.ShowDialog(Me)
            If R = Windows.Forms.DialogResult.OK Or R = Windows.Forms.DialogResult.Yes Then SCode.Text = F.DG.Item(2, F.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    '=========================================================
    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        ' F4 opens the FrmALE6 lookup seeded with the current code and group. On OK or Yes, the
        ' chosen row's second column (index 1) becomes the range start.
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim F As New FrmALE6 : tCode = F_Code.Text : tName = "" : tGroup = SGroup.Text
            Dim R As Integer = F.ShowDialog(Me) : If R = Windows.Forms.DialogResult.OK Or R = Windows.Forms.DialogResult.Yes Then F_Code.Text = F.DG.Item(1, F.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    '=========================================================
    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        ' Same lookup as F_Code, but the chosen code becomes the range end.
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim F As New FrmALE6 : tCode = T_Code.Text : tName = "" : tGroup = SGroup.Text
            Dim R As Integer = F.ShowDialog(Me) : If R = Windows.Forms.DialogResult.OK Or R = Windows.Forms.DialogResult.Yes Then T_Code.Text = F.DG.Item(1, F.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    '=========================================================
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' SuppressKeyPress stops the grid's own Enter handling from moving to the next row before
        ' Open_Form reads CurrentRow.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            If IsSerial Then Exit Sub
            e.SuppressKeyPress = True : Call Open_Form()
        End If
    End Sub
    '=========================================================
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If IsSerial Then Exit Sub
        If DG.RowCount > 0 Then Call Open_Form()
    End Sub
    '=========================================================
    Private Sub Open_Form()
        ' Reads NoInvE, CodeInv and Number of the current line's document by Number alone, then
        ' opens the matching form. The result goes through the shared tNoInv, tNumInv and
        ' T_NumRec.
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value)
            GDR = GSQLCmd.ExecuteReader : GDR.Read()
            If GDR.HasRows Then tNoInv = GDR("NoInvE") : tNumInv = GDR("CodeInv") : T_NumRec = GDR("Number")
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value)
            AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
            If AccessDR.HasRows Then tNoInv = AccessDR("NoInvE") : tNumInv = AccessDR("CodeInv") : T_NumRec = AccessDR("Number")
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_F_G Where Number = " & Val(DG.Item(0, DG.CurrentRow.Index).Value)
            MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
            If MyDR.HasRows Then tNoInv = MyDR("NoInvE") : tNumInv = MyDR("CodeInv") : T_NumRec = MyDR("Number")
            MyDR.Close()
        End If

        ' CodeInv picks the form family and NoInvE the specific form. Each opened form gets its
        ' New_Edit flag from its own permission check, and Is_Save is reset first. CodeInv values
        ' not listed here open nothing.
        Select Case tNumInv
            Case 0
                If tNoInv = "Sales" Then
                    Dim F As New FrmSNE11 : New_Edit(9) = Users_CheckL(62) : Is_Save(9) = False : GSearch(3) = ""
                    If Users_Check(10) Then F.Show(Me) Else F.ShowDialog(Me)
                ElseIf tNoInv = "Returned Sales" Then
                    Dim F As New FrmSNE12 : New_Edit(10) = Users_CheckL(62) : Is_Save(10) = False : GSearch(3) = ""
                    If Users_Check(10) Then F.Show(Me) Else F.ShowDialog(Me)
                End If
                Exit Select
            Case 2
                If tNoInv = "Products Out" Then
                    Dim F As New FrmSNE13 : New_Edit(11) = Users_CheckL(72) : Is_Save(11) = False : GSearch(3) = ""
                    If Users_Check(10) Then F.Show(Me) Else F.ShowDialog(Me)
                ElseIf tNoInv = "Products In" Then
                    Dim F As New FrmSNE14 : New_Edit(13) = Users_CheckL(52) : Is_Save(13) = False : GSearch(3) = ""
                    If Users_Check(10) Then F.Show(Me) Else F.ShowDialog(Me)
                ElseIf tNoInv = "Returned Out" Then
                    Dim F As New FrmSNE15 : New_Edit(19) = Users_EmpChk(32) : Is_Save(19) = False : GSearch(3) = ""
                    If Users_Check(10) Then F.Show(Me) Else F.ShowDialog(Me)
                End If
                Exit Select
            Case 6
                Dim F As New FrmSNE3 : Is_Save(15) = False : New_Edit(15) = Users_CheckL(82)
                If Users_Check(10) Then F.Show(Me) Else F.ShowDialog(Me)
                Exit Select
            Case 7
                ' Any CodeInv 7 document that is not a transfer opens FrmSNE42.
                If tNoInv = "Transfers Of Items" Then
                    Dim F As New FrmSNE41 : Is_Save(16) = False : New_Edit(16) = Users_CheckL(92)
                    If Users_Check(10) Then F.Show(Me) Else F.ShowDialog(Me)
                Else
                    Dim F As New FrmSNE42 : Is_Save(20) = False : New_Edit(20) = Users_CheckL(122)
                    If Users_Check(10) Then F.Show(Me) Else F.ShowDialog(Me)
                End If
                Exit Select
            Case 8
                ' For CodeInv 8, Users_EmpChk(100) chooses between the two POS forms. Both share
                ' New_Edit(18).
                New_Edit(18) = Users_CheckL(102)
                If Not Users_EmpChk(100) Then
                    Dim F As New FrmSNE21
                    If Users_Check(10) Then F.Show(Me) Else F.ShowDialog(Me)
                Else
                    Dim F As New FrmSNE22
                    If Users_Check(10) Then F.Show(Me) Else F.ShowDialog(Me)
                End If
                Exit Select
        End Select
    End Sub
    '=========================================================
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        ' Shift plus left click passes List1 to Change_CheckedListBox and assigns the returned
        ' list back to List1.
        MyBase.OnMouseDown(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' << Check for Shift Key Press >>
            If (System.Windows.Forms.Control.ModifierKeys And Keys.Shift) Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub
    '=========================================================
End Class
