''' <summary>
''' Lists stock records from one of three database views (Stock_0, Stock_1, Stock_2), filtered by
''' the search boxes, check boxes and option buttons, and shows them in DG with a product count and
''' a total amount underneath. Load calls Auto_Size, which calls Get_Fields to fill four parallel
''' ListBoxes with column names, numeric markers, captions and widths. Read_Table then turns those
''' lists into the select list STable, and Flex_Ref joins STable with the WHERE text from
''' Reading_Record and the dialog filter TSFilter, runs it on SQL Server, Access or MySQL, and fills
''' the grid. Is_SP stays False until the combo boxes are filled, so their change events don't run
''' queries early. When the field layout, price type or quantity choice changes, Read_Table must run
''' again before Flex_Ref.
''' </summary>
Public Class FrmBAE2
  ''' <summary>
  ''' Holds the rows for the Crystal report printed by P03 and is cleared after each print, so the
  ''' next print starts empty.
  ''' </summary>
  Dim DS As New DataSet
  ''' <summary>
  ''' Replaced by a new table on every refresh in Flex_Ref, and cleared when the form closes.
  ''' </summary>
  Dim DT As New DataTable
  ''' <summary>
  ''' Gate flag: Flex_Ref returns at once while it is False, and the combo and option handlers check
  ''' it too. Load sets it True only after the combo boxes are filled and PriceType is set.
  ''' </summary>
  Dim Is_SP As Boolean = False
  '--------------------------------
  Dim Xi, W1, W2, W3 As Integer
  ''' <summary>
  ''' The four ListBoxes are parallel lists: index i in each one describes the same grid column.
  ''' Index 0 is always the hidden Number column that Get_Fields adds first.
  ''' </summary>
  Dim Width_List As New ListBox
  ''' <summary>
  ''' Column names, used both to build STable in Read_Table and to match permission rules in
  ''' Get_Fields.
  ''' </summary>
  Dim Field_List As New ListBox
  ''' <summary>
  ''' An entry equal to "N" makes Read_Table wrap that column in Round with Users_Digits.
  ''' </summary>
  Dim Caption1_List As New ListBox
  ''' <summary>
  ''' Header text for each column. Read_Table overwrites the Price1 and Price2 entries with the
  ''' selected price type.
  ''' </summary>
  Dim Caption2_List As New ListBox
  '--------------------------------
  Dim TSFilter, SWhere, STable As String
  '--------------------------------
  Private Function Fix_Quote(ByVal S As String) As String
    ' Doubles each single quote so typed text stays inside its quoted SQL literal; for example
    ' it's becomes it''s.
    Return Replace(S, "'", "''")
  End Function
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub Reading_Record(ByRef S1 As String)
    ' Any failing statement is skipped and S1 keeps whatever text was built up to that point. The
    ' base clause always applies Like '%text%' on code, both names, both types and both serials,
    ' so an empty box matches every non-null value.
    On Error Resume Next
    '----------------------------------------------------------------------------------------------
    S1 = " Where [Code] Like '%" & Fix_Quote(SCode.Text) & "%' And ([NameA] Like '%" & Fix_Quote(SName.Text) & "%' Or [NameE] Like '%" & Fix_Quote(SName.Text) & "%')" & " And ([Type1] Like '%" & Fix_Quote(SType.Text) & "%' Or [Type2] Like '%" & Fix_Quote(SType.Text) & "%')" & " And ([Serial1] Like '%" & Fix_Quote(Serial.Text) & "%' Or [Serial2] Like '%" & Fix_Quote(Serial.Text) & "%') And [NoPec] = 'مخزنية'" & SSP(1)
    '----------------------------------------------------------------------------------------------
    If Pay.Text = "Valid" Then
      ' "Valid" and "InValid" each match either of two stored spellings of the Pay column. Any
      ' other text, including empty, adds no Pay condition.
      S1 = S1 & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
    ElseIf Pay.Text = "InValid" Then
      S1 = S1 & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
    End If
    '----------------------------------------------------------------------------------------------
    If Check1.Checked Then
      If Option2.Checked Then
        ' With Check1 on, only rows with a nonzero quantity in the pair picked by Option2/3/4 are
        ' kept. With US set to "U" by Check4, the pair becomes SUNumIn1 and SUNumIn2.
        S1 = S1 & " And ([S" & US & "NumIn1] <> 0 OR [S" & US & "NumIn2] <> 0)"
      ElseIf Option3.Checked Then
        S1 = S1 & " And ([S" & US & "NumOut1] <> 0 OR [S" & US & "NumOut2] <> 0)"
      ElseIf Option4.Checked Then
        S1 = S1 & " And ([S" & US & "NumNow1] <> 0 OR [S" & US & "NumNow2] <> 0)"
      End If
    End If
    '----------------------------------------------------------------------------------------------
    If Check2.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [SP] = 'True'"
    ' Flag columns are compared with the string 'True' on SQL Server and with the bare literal on
    ' Access and MySQL; each of Check2, Check3 and Check5 adds exactly one of its two lines. If
    ' Check2 and Check5 are both checked, SP must be both true and false, so no row matches.
    If Check2.Checked And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [SP] = True"
    If Check3.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Gather] = 'True'"
    If Check3.Checked And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Gather] = True"
    If Check5.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [SP] = 'False'"
    If Check5.Checked And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [SP] = False"
    '----------------------------------------------------------------------------------------------
    If SGroup.Text <> "" Then S1 = S1 & " And [SGroup] = '" & Fix_Quote(SGroup.Text) & "'"
    ' The stock filter is skipped under Option5, the view whose ordering has no Stock column.
    ' Color and Mensure filter only under Option7, the only view ordered by those columns.
    If SStock.Text <> "" And Not Option5.Checked Then S1 = S1 & " And [Stock] = '" & Fix_Quote(SStock.Text) & "'"
    If SColor.Text <> "" And Option7.Checked Then S1 = S1 & " And [Color] = '" & Fix_Quote(SColor.Text) & "'"
    If Mensure.Text <> "" And Option7.Checked Then S1 = S1 & " And [Mensure] = '" & Fix_Quote(Mensure.Text) & "'"
    ' While Is_SP is False this adds [Number] = 0 to the clause.
    If Not Is_SP Then S1 = S1 & " And [Number] = 0"
    '----------------------------------------------------------------------------------------------
    If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub Read_Table()
    '------------------------------------------------------
    STable = ""
    '------------------------------------------------------
    Get_Prices(PriceType.Text)
    '------------------------------------------------------
    If Option2.Checked Then
      ' Option2/3/4 choose the quantity column pair named with the current US. If none of them is
      ' checked, SQty1 and SQty2 keep their previous values.
      SQty1 = "S" & US & "NumIn1" : SQty2 = "S" & US & "NumIn2"
    ElseIf Option3.Checked Then
      SQty1 = "S" & US & "NumOut1" : SQty2 = "S" & US & "NumOut2"
    ElseIf Option4.Checked Then
      SQty1 = "S" & US & "NumNow1" : SQty2 = "S" & US & "NumNow2"
    End If
    '------------------------------------------------------
    For i As Integer = 1 To Field_List.Items.Count - 1
      ' Adds a comma only between items, so the list never starts or ends with one.
      If STable <> "" Then STable = STable & ", "
      '------------------------------------------------------
      If Field_List.Items(i) = "Price1" Then
        ' SPrice1 and SPrice2 come from Get_Prices for the chosen price type. They are aliased
        ' back to Price1/Price2 so the grid column names still match Field_List, and the header
        ' shows the price type's name.
        STable = STable & "Round([" & SPrice1 & "], " & Users_Digits & ") AS Price1"
        Caption2_List.Items(i) = PriceType.Text
      ElseIf Field_List.Items(i) = "Price2" Then
        STable = STable & "Round([" & SPrice2 & "], " & Users_Digits & ") AS Price2"
        Caption2_List.Items(i) = PriceType.Text
      ElseIf Field_List.Items(i) = "Qty1" Then
        STable = STable & "Round([" & SQty1 & "], " & Users_Digits & ") AS Qty1"
      ElseIf Field_List.Items(i) = "Qty2" Then
        STable = STable & "Round([" & SQty2 & "], " & Users_Digits & ") AS Qty2"
      ElseIf Field_List.Items(i) = "Total" And Users_Check(11) Then
        ' With Users_Check(11) the total covers both units: Qty1 = 3, Price1 = 10, Qty2 = 2,
        ' Price2 = 1 gives 3*10 + 2*1 = 32. Without it, only 3*10 = 30 is shown.
        STable = STable & "Round(([" & SQty1 & "] * [" & SPrice1 & "]) + (" & "[" & SQty2 & "] * [" & SPrice2 & "]), " & Users_Digits & ") AS Total"
      ElseIf Field_List.Items(i) = "Total" And Not Users_Check(11) Then
        STable = STable & "Round([" & SQty1 & "] * [" & SPrice1 & "], " & Users_Digits & ") AS Total"
      ElseIf Caption1_List.Items(i) = "N" Then
        ' Other numeric ("N") columns are rounded without an alias. Any column that matches no
        ' case is selected as it is.
        STable = STable & "Round([" & Field_List.Items(i) & "], " & Users_Digits & ")"
      Else
        STable = STable & "[" & Field_List.Items(i) & "]"
      End If
      '------------------------------------------------------
      If Option5.Checked Then
        ' Option5 hides Stock, Mensure and Color by setting width 0. Option6 and Option7 restore
        ' them from W1, W2 and W3 saved by Get_Fields, so switching views back does not lose the
        ' original widths.
        If Field_List.Items(i) = "Stock" Or Field_List.Items(i) = "Mensure" Or Field_List.Items(i) = "Color" Then Width_List.Items(i) = 0
      ElseIf Option6.Checked Then
        If Field_List.Items(i) = "Stock" Then Width_List.Items(i) = W1
        If Field_List.Items(i) = "Mensure" Or Field_List.Items(i) = "Color" Then Width_List.Items(i) = 0
      ElseIf Option7.Checked Then
        If Field_List.Items(i) = "Stock" Then Width_List.Items(i) = W1
        If Field_List.Items(i) = "Mensure" Then Width_List.Items(i) = W2
        If Field_List.Items(i) = "Color" Then Width_List.Items(i) = W3
      End If
      '------------------------------------------------------ 
    Next
    '------------------------------------------------------
    If DatabaseType = DBType.MySQL Then STable = Replace_MySql(STable)
    '------------------------------------------------------
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub Get_Fields()
    ' Errors are skipped, so a missing entry leaves the lists partly filled instead of stopping
    ' the form.
    On Error Resume Next
    '---------------------------------------------------------------------------------------------------------------
    Field_List.Items.Clear() : Width_List.Items.Clear()
    Caption1_List.Items.Clear() : Caption2_List.Items.Clear()
    '---------------------------------------------------------------------------------------------------------------
    Field_List.Items.Add("Number") : Width_List.Items.Add("0")
    Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
    '--------------------------------------------------------------------
    Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 116)
    '---------------------------------------------------------------------------------------------------------------
    For i As Integer = 0 To Field_List.Items.Count - 1
      '--------------------------------------------
      If Not Users_CheckL(16) Then
        ' Without Users_CheckL(16), every quantity column, including the computed Qty1 and Qty2,
        ' gets width 0.
        If Field_List.Items(i) = "SNumIn1" Or Field_List.Items(i) = "SNumOut1" Or _
          Field_List.Items(i) = "SNumNow1" Or Field_List.Items(i) = "SFNum1" Or _
          Field_List.Items(i) = "SNumIn2" Or Field_List.Items(i) = "SNumOut2" Or _
          Field_List.Items(i) = "SNumNow2" Or Field_List.Items(i) = "SFNum2" Or _
          Field_List.Items(i) = "Qty1" Or Field_List.Items(i) = "Qty2" Then Width_List.Items(i) = 0
      End If
      '--------------------------------------------
      If Not Users_CheckL(17) Then
        ' Without Users_CheckL(17), each listed Pur, PurF, SRased1 and SSolRet column is hidden.
        If Field_List.Items(i) = "Pur01" Or Field_List.Items(i) = "Pur02" Or _
          Field_List.Items(i) = "Pur03" Or Field_List.Items(i) = "Pur04" Or _
          Field_List.Items(i) = "Pur05" Or Field_List.Items(i) = "Pur06" Or _
          Field_List.Items(i) = "Pur11" Or Field_List.Items(i) = "Pur12" Or _
          Field_List.Items(i) = "Pur13" Or Field_List.Items(i) = "Pur14" Or _
          Field_List.Items(i) = "Pur15" Or Field_List.Items(i) = "Pur16" Or _
          Field_List.Items(i) = "PurF11" Or Field_List.Items(i) = "PurF12" Or _
          Field_List.Items(i) = "PurF21" Or Field_List.Items(i) = "PurF22" Or _
          Field_List.Items(i) = "SRased1" Or Field_List.Items(i) = "SSolRet" Then Width_List.Items(i) = 0
      End If
      '--------------------------------------------
      If Not Users_CheckL(18) Then
        ' Without Users_CheckL(18), each listed Sale-type column, SRased2 and SSolRet is hidden.
        ' SSolRet therefore stays visible only when both 17 and 18 are granted.
        If Field_List.Items(i) = "Sale01" Or Field_List.Items(i) = "Sale02" Or _
          Field_List.Items(i) = "Sale03" Or Field_List.Items(i) = "Sale04" Or _
          Field_List.Items(i) = "Sale05" Or Field_List.Items(i) = "Sale06" Or _
          Field_List.Items(i) = "Sale11" Or Field_List.Items(i) = "Sale12" Or _
          Field_List.Items(i) = "Sale13" Or Field_List.Items(i) = "Sale14" Or _
          Field_List.Items(i) = "Sale15" Or Field_List.Items(i) = "Sale16" Or _
          Field_List.Items(i) = "LSale1" Or Field_List.Items(i) = "OSale1" Or _
          Field_List.Items(i) = "WSale1" Or Field_List.Items(i) = "ASale1" Or _
          Field_List.Items(i) = "LSale2" Or Field_List.Items(i) = "OSale2" Or _
          Field_List.Items(i) = "WSale2" Or Field_List.Items(i) = "ASale2" Or _
          Field_List.Items(i) = "SRased2" Or Field_List.Items(i) = "SSolRet" Then Width_List.Items(i) = 0
      End If
      '--------------------------------------------
      If Not Users_CheckL(17) And Not Users_CheckL(18) Then
        ' Prices and Total are hidden only when both permissions 17 and 18 are missing.
        If Field_List.Items(i) = "Price1" Or Field_List.Items(i) = "Price2" Or _
          Field_List.Items(i) = "Total" Then Width_List.Items(i) = 0
      End If
      '--------------------------------------------
      If Not Users_Check(9) Then
        ' Without Users_Check(9), the second-unit columns (the ...2 fields and Type2) are hidden.
        If Field_List.Items(i) = "SNumIn2" Or Field_List.Items(i) = "SNumOut2" Or _
          Field_List.Items(i) = "SNumNow2" Or Field_List.Items(i) = "SFNum2" Or _
          Field_List.Items(i) = "Price2" Or Field_List.Items(i) = "Type2" Or _
          Field_List.Items(i) = "Qty2" Then Width_List.Items(i) = 0
      End If
      '--------------------------------------------
      If Field_List.Items(i) = "Stock" Then W1 = Width_List.Items(i)
      ' W1 to W3 are taken after the permission rules above, so a column hidden by permission is
      ' also restored as 0 when Read_Table switches views.
      If Field_List.Items(i) = "Mensure" Then W2 = Width_List.Items(i)
      If Field_List.Items(i) = "Color" Then W3 = Width_List.Items(i)
      '--------------------------------------------
    Next
    '---------------------------------------------------------------------------------------------------------------
  End Sub
  '------------------------------------------------------------------------------------------------------------
  Private Sub Auto_Size()
    ' Reloads the field lists and then fits the form inside the main window, inset by 5 pixels.
    On Error Resume Next
    '--------------------------------------------------
    Get_Fields()
    '--------------------------------------------------
    Me.Top = 5 : Me.Left = 5
    ' Width follows FrmMain's tool strip and height follows FrmMain, so this form covers the main
    ' window's work area.
    Me.Width = FrmMain.ToolStrip1.Width - 10 : Me.Height = FrmMain.Height - 20
  End Sub
  '------------------------------------------------------------------------------------------------------------
  Private Sub FrmBAE2_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
    ' Errors are skipped so a resize before the controls exist does not fail.
    On Error Resume Next
    '---------------------------------------------------------------------------------------------
    Xi = DG.Width : DG.Width = Me.Width - 40 : Xi = DG.Width - Xi
    GroupBox1.Width = GroupBox1.Width + Xi
    GroupBox2.Width = GroupBox2.Width + Xi
    GroupBox3.Left = GroupBox3.Left + Xi : GroupBox4.Left = GroupBox4.Left + Xi
    Option2.Left = Option2.Left + Xi : Option3.Left = Option3.Left + Xi : Option4.Left = Option4.Left + Xi
    ' Half shifts keep the middle controls roughly centered between the fixed left side and the
    ' right-anchored controls.
    Label4.Left = Label4.Left + Xi / 2 : Mensure.Left = Mensure.Left + Xi / 2
    Label15.Left = Label15.Left + Xi / 2 : SColor.Left = SColor.Left + Xi / 2
    Label14.Left = Label14.Left + Xi / 2 : SType.Left = SType.Left + Xi / 2
    Label8.Left = Label8.Left + Xi : PriceType.Left = PriceType.Left + Xi
    SName.Width = SName.Width + Xi
    Label1.Left = Label1.Left + Xi / 2 : Pay.Left = Pay.Left + Xi / 2
    '---------------------------------------------------------------------------------------------
    SubTotal.Width = SubTotal.Width + Xi
    ' DG gets whatever height remains after the tool strip, both group boxes and the total bar,
    ' less a fixed 68-pixel margin.
    DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - GroupBox2.Height - 68
    ' The count and amount labels each take a third of the total bar.
    TQty.Width = SubTotal.Width / 3 : STotal.Width = SubTotal.Width / 3
    '---------------------------------------------------------------------------------------------
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub S_Enabled()
    ' Errors are skipped, so a permission lookup failure leaves that button in its current state.
    On Error Resume Next
    '------------------------------------------------------------------
    If DG.RowCount > 0 Then
      ' With rows showing, each action button is enabled by its own permission; P03, P06 and P09
      ' share Users_CheckL(160).
      P04.Enabled = Users_CheckL(12)
      P03.Enabled = Users_CheckL(160) : P06.Enabled = Users_CheckL(160)
      P09.Enabled = Users_CheckL(160) : P11.Enabled = Users_CheckL(161)
      P12.Enabled = Users_CheckL(52)
    Else
      ' With no rows, all actions are disabled. After this branch P08 is set from Users_CheckL(0)
      ' alone, whatever the row count, and P12 is disabled whenever Pay is empty.
      P03.Enabled = False : P04.Enabled = False
      P06.Enabled = False : P08.Enabled = False
      P09.Enabled = False : P11.Enabled = False
      P12.Enabled = False
    End If
    '------------------------------------------------------------------
    P08.Enabled = Users_CheckL(0)
    '------------------------------------------------------------------
    If Pay.Text = "" Then P12.Enabled = False
    '------------------------------------------------------------------
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub Flex_Ref()
    ' Errors are skipped, so a failed query leaves the grid empty or partial and the cursor may
    ' stay on WaitCursor.
    On Error Resume Next
    '-------------------------------------------------------------------------------------
    Dim SSGroup As String = ""
    '-------------------------------------------------------------------------------------
    If Not Is_SP Then Exit Sub
    ' SWhere is rebuilt on every refresh, so typed text and check boxes take effect without
    ' calling Read_Table.
    Me.Cursor = Cursors.WaitCursor
    '-------------------------------------------------------------------------------------
    Reading_Record(SWhere)
    '-------------------------------------------------------------------------------------
    DG.DataBindings.Clear()
    DG.DataMember = ""
    DG.ClearSelection()
    DG.DataSource = Nothing
    DT = New DataTable
    '-------------------------------------------------------------------------------------
    If DatabaseType = DBType.SqlServer Then
      If Option5.Checked Then
        ' Option5/6/7 pick the view and its ordering. [Number] always comes first, so column 0 of
        ' the grid holds the record number read by P04, P11 and the Enter key. If no option is
        ' checked, the previous command object is reused.
        GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], " & STable & " FROM Stock_0" & SWhere & TSFilter & " Order By [SGroup], [Code]", GSQLConnection)
      ElseIf Option6.Checked Then
        GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], " & STable & " FROM Stock_1" & SWhere & TSFilter & " Order By [SGroup], [Code], [Stock]", GSQLConnection)
      ElseIf Option7.Checked Then
        GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], " & STable & " FROM Stock_2" & SWhere & TSFilter & " Order By [SGroup], [Code], [Stock], [Mensure], [Color]", GSQLConnection)
      End If
      '---------------------------------------------------------
      GDR = GSQLCmd.ExecuteReader
      ' DT.Load reads every row before the reader closes. The reader must be closed before the
      ' same command runs the summary query below.
      DT.Load(GDR)
      DG.DataSource = DT
      GDR.Close()
      '-------------------------------------------------------------------------------------
      S_Enabled()
      '-------------------------------------------------------------------------------------
    ElseIf DatabaseType = DBType.Access Then
      If Option5.Checked Then
        ' The Access branch mirrors the SQL Server one, using the OleDb command and connection.
        AccessCmd = New OleDb.OleDbCommand("SELECT [Number], " & STable & " FROM Stock_0" & SWhere & TSFilter & " Order By [SGroup], [Code]", AccessConnection)
      ElseIf Option6.Checked Then
        AccessCmd = New OleDb.OleDbCommand("SELECT [Number], " & STable & " FROM Stock_1" & SWhere & TSFilter & " Order By [SGroup], [Code], [Stock]", AccessConnection)
      ElseIf Option7.Checked Then
        AccessCmd = New OleDb.OleDbCommand("SELECT [Number], " & STable & " FROM Stock_2" & SWhere & TSFilter & " Order By [SGroup], [Code], [Stock], [Mensure], [Color]", AccessConnection)
      End If
      '---------------------------------------------------------
      AccessDR = AccessCmd.ExecuteReader
      DT.Load(AccessDR)
      DG.DataSource = DT
      AccessDR.Close()
      '-------------------------------------------------------------------------------------
      S_Enabled()
      '-------------------------------------------------------------------------------------
    ElseIf DatabaseType = DBType.MySQL Then
      If Option5.Checked Then
        ' MySQL text is written without brackets here. STable and SWhere were already passed
        ' through Replace_MySql.
        MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, " & STable & " FROM Stock_0" & SWhere & TSFilter & " Order By SGroup, Code", MySQLConnection)
      ElseIf Option6.Checked Then
        MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, " & STable & " FROM Stock_1" & SWhere & TSFilter & " Order By SGroup, Code, Stock", MySQLConnection)
      ElseIf Option7.Checked Then
        MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, " & STable & " FROM Stock_2" & SWhere & TSFilter & " Order By SGroup, Code, Stock, Mensure, Color", MySQLConnection)
      End If
      MyDR = MySQLCmd.ExecuteReader
      ' S_Enabled runs after loading, so button states reflect the new row count.
      DT.Load(MyDR)
      DG.DataSource = DT
      MyDR.Close()
      '-------------------------------------------------------------------------------------
      S_Enabled()
      '-------------------------------------------------------------------------------------
    End If
    '-------------------------------------------------------------------------------------
    Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
    '-------------------------------------------------------------------------------------
    If DG.RowCount > 0 Then
      ' SSGroup first holds only the view suffix "0", "1" or "2", then is overwritten with the
      ' summary query text.
      If Option5.Checked Then
        SSGroup = "0"
      End If
      If Option6.Checked Then
        SSGroup = "1"
      End If
      If Option7.Checked Then
        SSGroup = "2"
      End If
      ' Users_Check(11) adds the second unit's value, as in Read_Table. Users_Check(33) multiplies
      ' by [SolM] and otherwise divides: Qty1 = 4, Price1 = 5, SolM = 2 gives 40 or 10.
      If Users_Check(11) Then
        If Users_Check(33) Then
          SSGroup = "Select Count([Number]) AS CNumber, Sum(((" & SQty1 & " * " & SPrice1 & ") + (" & SQty2 & " * " & SPrice2 & ")) * [SolM]) AS STotal From Stock_" & SSGroup & SWhere & TSFilter
        Else
          SSGroup = "Select Count([Number]) AS CNumber, Sum(((" & SQty1 & " * " & SPrice1 & ") + (" & SQty2 & " * " & SPrice2 & ")) / [SolM]) AS STotal From Stock_" & SSGroup & SWhere & TSFilter
        End If
      Else
        If Users_Check(33) Then
          SSGroup = "Select Count([Number]) AS CNumber, Sum((" & SQty1 & " * " & SPrice1 & ") * [SolM]) AS STotal From Stock_" & SSGroup & SWhere & TSFilter
        Else
          SSGroup = "Select Count([Number]) AS CNumber, Sum((" & SQty1 & " * " & SPrice1 & ") / [SolM]) AS STotal From Stock_" & SSGroup & SWhere & TSFilter
        End If
      End If
      '------------------------------------------------------------------------
      If DatabaseType = DBType.SqlServer Then
        ' The listing command is reused with new text; its earlier reader is already closed.
        GSQLCmd.CommandText = SSGroup
        GDR = GSQLCmd.ExecuteReader
        GDR.Read()
        ' The count and the total, rounded to Users_Digits and followed by Users_Money, fill the
        ' two labels.
        TQty.Text = "Products Total : " & GDR("CNumber")
        STotal.Text = "Total Amount : " & Math.Round(GDR("STotal"), Users_Digits) & " " & Users_Money
        GDR.Close()
      ElseIf DatabaseType = DBType.Access Then
        AccessCmd.CommandText = SSGroup
        AccessDR = AccessCmd.ExecuteReader
        AccessDR.Read()
        TQty.Text = "Products Total : " & AccessDR("CNumber")
        STotal.Text = "Total Amount : " & Math.Round(AccessDR("STotal"), Users_Digits) & " " & Users_Money
        AccessDR.Close()
      ElseIf DatabaseType = DBType.MySQL Then
        ' The summary text contains brackets, so only the MySQL branch passes it through
        ' Replace_MySql.
        MySQLCmd.CommandText = Replace_MySql(SSGroup)
        MyDR = MySQLCmd.ExecuteReader
        MyDR.Read()
        TQty.Text = "Products Total : " & MyDR("CNumber")
        STotal.Text = "Total Amount : " & Math.Round(MyDR("STotal"), Users_Digits) & " " & Users_Money
        MyDR.Close()
      End If
      '-------------------------------------------------------------------------------------
    Else
      ' With no rows the summary query is skipped and both labels show zero.
      TQty.Text = "Products Total : 0" : STotal.Text = "Total Amount : 0"
    End If
    ' The cursor is reset only when Flex_Ref reaches its end after Is_SP was True.
    Me.Cursor = Cursors.Default
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
    ' Runs on every cell format, so the grid always shows pink rows alternating with white ones.
    DG.DefaultCellStyle.BackColor = Color.Pink
    DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub FrmBAE2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    ' Escape closes the form and F5 refreshes the grid with the current filters.
    If e.KeyCode = Keys.Escape Then
      Me.Close()
    ElseIf e.KeyCode = Keys.F5 Then
      Flex_Ref()
    End If
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub FrmBAE2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    '--------------------------------------------------------------------------------------------------------------
    Is_SP = False : US = "" : TSFilter = ""
    '-------------------------------------------------------------
    Auto_Size()
    '-------------------------------------------------------------
    Read_SType(SType) : Read_Text(SColor, "Stock_B", "Color") : Read_Text(Mensure, "Stock_B", "Mensure")
    ' The filter combos are filled while Is_SP is still False, so their SelectedIndexChanged
    ' events do not run queries.
    Module2.Read_SGroup(SGroup) : Read_Stock(SStock)
    ' Setting PriceType here also fires its change event, which is ignored for the same reason.
    Read_TSale(PriceType) : PriceType.Text = Users_PurPriceE
    '-------------------------------------------------------------
    Is_SP = True
    ' Read_Table needs the field lists already filled by Auto_Size through Get_Fields, and must
    ' finish before the first Flex_Ref.
    Read_Table()
    Flex_Ref()
    '-------------------------------------------------------------
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub FrmBAE2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    ' Empties the data table when the form closes.
    DT.Clear()
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
    ' Closes the form.
    Me.Close()
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
    '---------------------------------------------------------------------------------------
    T_NumRec = 116
    ' T_NumRec = 116 tells the filter dialog which layout to use, the same id that Get_Fields
    ' loads.
    FrmFilterE.ShowDialog(Me)
    '---------------------------------------------------------------------------------------
    If PassGo Then
      ' A confirmed filter is stored in TSFilter and appended after SWhere in the listing, summary
      ' and print queries.
      TSFilter = SFilter
      Flex_Ref()
    End If
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
    '-----------------------------------------------------------
    Data_UpDate("Constants", "[SalePrice] = '" & Fix_Quote(SQty1) & "', [SalePriceE] = '" & Fix_Quote(PriceType.Text) & "'", " Where [Number] = " & Users_Number)
    ' Before printing, the Constants row for this user temporarily holds the quantity column and
    ' price type. Finally writes back Users_SalePrice and Users_Money1 even if the report throws.
    Try
    '-----------------------------------------------------------
    If Option5.Checked Then
      ' Printing uses SELECT * with the current filters rather than STable. Report ids 177, 178
      ' and 179 match Stock_0, Stock_1 and Stock_2.
      Read_To_DataSet("SELECT * FROM Stock_0" & SWhere & TSFilter & " Order By [SGroup], [Code]", "Stock_0", DS)
      ClassReportE.Print_Crystal(DS, 177, True)
      ' Clears DS so the next print starts empty.
      DS.Clear()
    ElseIf Option6.Checked Then
      Read_To_DataSet("SELECT * FROM Stock_1" & SWhere & TSFilter & " Order By [SGroup], [Code], [Stock]", "Stock_1", DS)
      ClassReportE.Print_Crystal(DS, 178, True)
      DS.Clear()
    ElseIf Option7.Checked Then
      Read_To_DataSet("SELECT * FROM Stock_2" & SWhere & TSFilter & " Order By [SGroup], [Code], [Stock], [Mensure], [Color]", "Stock_2", DS)
      ClassReportE.Print_Crystal(DS, 179, True)
      DS.Clear()
    End If
    '-----------------------------------------------------------
    Finally
    Data_UpDate("Constants", "[SalePrice] = '" & Fix_Quote(Users_SalePrice) & "', [SalePriceE] = '" & Fix_Quote(Users_Money1) & "'", " Where [Number] = " & Users_Number)
    End Try
    '-----------------------------------------------------------
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
    ' Also handles double-clicks on DG, so it runs even while P04 is disabled.
    On Error Resume Next
    '---------------------------------------------------------------------------------------------
    If DG.RowCount = 0 Then Exit Sub
    '---------------------------------------------------------------------------------------------
    Dim FrmANE6 As New FrmANE6
    '----------------------------------------------
    DG.Focus()
    '----------------------------------------------
    tGroup = SGroup.Text
    ' Passes the selected group on and clears the search text used by the edit form.
    GSearch(1) = ""
    '----------------------------------------------
    New_Edit(3) = P04.Enabled
    Is_Save(3) = False
    ' The record number comes from grid column 0, the hidden [Number].
    T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
    '---------------------------------------------------------------------------------------------
    If Users_Check(10) Then
      ' With Users_Check(10) the form opens modeless and Show returns at once, so Is_Save(3) is
      ' still False and no refresh follows. The modal path waits and refreshes after a save.
      FrmANE6.Show(Me)
    Else
      FrmANE6.ShowDialog(Me)
    End If
    '------------------------------------------------------------------------------------------------------------
    If Is_Save(3) Then
      Flex_Ref()
    End If
    '---------------------------------------------------------------------------------------------
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
    '-------------------------------------------------------
    Header = "* Warehouse Inventory *"
    ' The header and footer are passed through shared variables. The footer repeats the count and
    ' total labels on the printout.
    Footer = TQty.Text + "    " + STotal.Text
    '-------------------------------------------------------
    ClassPrinterE.Print_DataGridView(DG)
    '-------------------------------------------------------
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
    Flex_Ref()
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
    ' Opens the field layout dialog for layout 116.
    T_NumRec = 116
    FrmFixedE.ShowDialog(Me)
    '------------------------------------------------------------
    If PassGo Then
      ' After a confirmed layout change the order matters: reload the lists, rebuild STable from
      ' them, then query.
      Get_Fields()
      Read_Table()
      Flex_Ref()
    End If
    '------------------------------------------------------------
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
    ' Hands the grid to the export dialog before showing it.
    ExpExcelE.DG = DG
    ExpExcelE.ShowDialog(Me)
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
    '--------------------------------------------------------------------------------------------
    On Error Resume Next
    '--------------------------------------------------------------------------------------------
    If DG.RowCount <= 0 Then Exit Sub
    ' Exits when the grid is empty, because CurrentRow would not point at a record.
    Dim FrmBAE44 As New FrmBAE44
    '--------------------------------------------
    DG.Focus() : tMensure = "" : tColor = ""
    '--------------------------------------------
    If DatabaseType = DBType.SqlServer Then
      ' Looks up the selected record in Stock_A to pass its Code and SGroup to FrmBAE44; tMensure
      ' and tColor were cleared first.
      GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Number] = " & DG.Item(0, DG.CurrentRow.Index).Value
      GDR = GSQLCmd.ExecuteReader
      GDR.Read()
      ' In a single-line If, both assignments after Then depend on HasRows, so a missing record
      ' leaves tCode and tGroup unchanged.
      If GDR.HasRows Then tCode = GDR("Code") : tGroup = GDR("SGroup")
      GDR.Close()
    ElseIf DatabaseType = DBType.Access Then
      AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Number] = " & DG.Item(0, DG.CurrentRow.Index).Value
      AccessDR = AccessCmd.ExecuteReader
      AccessDR.Read()
      ' The Access lookup follows the same steps as the SQL Server one.
      If AccessDR.HasRows Then tCode = AccessDR("Code") : tGroup = AccessDR("SGroup")
      AccessDR.Close()
    ElseIf DatabaseType = DBType.MySQL Then
      MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Number = " & DG.Item(0, DG.CurrentRow.Index).Value
      MyDR = MySQLCmd.ExecuteReader
      MyDR.Read()
      ' The MySQL lookup uses the unbracketed table and column names.
      If MyDR.HasRows Then tCode = MyDR("Code") : tGroup = MyDR("SGroup")
      MyDR.Close()
    End If
    '--------------------------------------------------------------------------------------------
    If Users_Check(10) Then
      ' Users_Check(10) chooses a modeless or modal window, as in P04.
      FrmBAE44.Show(Me)
    Else
      FrmBAE44.ShowDialog(Me)
    End If
    '--------------------------------------------------------------------------------------------
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub P12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P12.Click
    Dim FrmBNE2 As New FrmBNE2
    ' The grid is shared through TempDG before the dialog opens. The list is refreshed after it
    ' closes, whatever the dialog did.
    TempDG = DG
    FrmBNE2.ShowDialog(Me) : Flex_Ref()
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, Mensure.KeyDown, SColor.KeyDown, SType.KeyDown, Serial.KeyDown, SGroup.KeyDown, SStock.KeyDown, Pay.KeyDown
    ' Enter in any filter box refreshes. Flex_Ref does its own Is_SP check.
    If e.KeyCode = Keys.Return Then Flex_Ref()
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub Check1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check1.CheckedChanged, Check2.CheckedChanged, Check3.CheckedChanged, Check5.CheckedChanged
    ' Flag check boxes only change the WHERE text, so Read_Table is not needed.
    Flex_Ref()
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub Check4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check4.CheckedChanged
    ' Check4 switches US between "" and "U". Read_Table must rerun because the quantity column
    ' names in STable contain US.
    If Check4.Checked Then
      US = ""
    Else
      US = "U"
    End If
    Read_Table()
    Flex_Ref()
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub Option1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Option7.CheckedChanged, Option6.CheckedChanged, Option5.CheckedChanged, Option4.CheckedChanged, Option3.CheckedChanged, Option2.CheckedChanged
    ' A radio group fires CheckedChanged for the button turning off and for the one turning on.
    ' The late-bound sender.checked test limits the work to the newly checked one.
    If Is_SP And sender.checked Then
      Read_Table()
      Flex_Ref()
    End If
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub SGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SType.SelectedIndexChanged, SGroup.SelectedIndexChanged, SStock.SelectedIndexChanged, SColor.SelectedIndexChanged, Mensure.SelectedIndexChanged, Pay.SelectedIndexChanged
    ' Combo changes only affect the WHERE text, so a refresh alone is enough.
    If Is_SP Then Flex_Ref()
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub PriceType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PriceType.SelectedIndexChanged
    ' The price columns in STable depend on PriceType, so Read_Table runs before the refresh.
    If Is_SP Then
      Read_Table()
      Flex_Ref()
    End If
  End Sub
  '--------------------------------------------------------------------------------------------------------------------
  Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
    On Error Resume Next
    ' Enter opens the edit form the same way P04 does. SuppressKeyPress stops the grid from moving
    ' to the next row, so CurrentRow is still the row the user chose.
    If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
      '-------------------------------------------------------------------------------------------
      e.SuppressKeyPress = True
      '-------------------------------------------------------------------------------------------
      Dim FrmANE6 As New FrmANE6
      '----------------------------------------------
      tGroup = SGroup.Text
      GSearch(1) = ""
      '----------------------------------------------
      New_Edit(3) = P04.Enabled
      Is_Save(3) = False
      T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
      '----------------------------------------------
      If Users_Check(10) Then
        ' A modeless open returns before any save, so the refresh below runs only on the modal
        ' path.
        FrmANE6.Show(Me)
      Else
        FrmANE6.ShowDialog(Me)
      End If
      '-------------------------------------------------------------------------------------------
      If Is_Save(3) Then
        Flex_Ref()
      End If
      '-------------------------------------------------------------------------------------------
    End If
  End Sub
End Class
