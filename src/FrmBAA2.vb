' Lists stock items from one of three views (Stock_0, Stock_1 or Stock_2, picked by Option5,
' Option6 or Option7), filtered by the search boxes, and shows an item count and total value under
' the list. Get_Fields loads the column definitions into four index-aligned ListBoxes. Read_Table
' turns them into the select list STable. Reading_Record builds the WHERE text SWhere, and
' Flex_Ref runs the query for the current database type and binds the rows. Is_SP stays False
' while Load fills the combo boxes so the change handlers do not query early, and column changes
' must go through Read_Table before Flex_Ref.
Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports MySql.Data.MySqlClient

Public Class FrmBAA2

    ''' <summary>
    ''' Receives the full rows for the printed report in P03 and is cleared after each print.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Replaced with a new table on each Flex_Ref and bound as DG.DataSource; FormClosing clears
    ''' it.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' False only during the first part of Load: Flex_Ref exits at once, the combo and price
    ''' handlers return, and Reading_Record adds [Number] = 0.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' Change in DG width during one SizeChanged event, used to shift or widen the other controls.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' W1, W2 and W3 keep the configured widths of the Stock, Mensure and Color columns, taken in
    ''' Get_Fields, so Read_Table can restore them after a grouping option hid them with width 0.
    ''' </summary>
    Dim W1 As Integer
    Dim W2 As Integer
    Dim W3 As Integer

    ''' <summary>
    ''' Four parallel lists where the same index describes one column: field name, width, a "N"
    ''' marker in Caption1 for numeric fields, and header text in Caption2. Index 0 is always the
    ''' Number column added by Get_Fields.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox

    ''' <summary>
    ''' TSFilter is extra SQL appended after SWhere, taken from the filter dialog; SWhere is rebuilt
    ''' by Reading_Record on every refresh; STable is the select list built by Read_Table.
    ''' </summary>
    Dim TSFilter As String
    Dim SWhere As String
    Dim STable As String

    ''' <summary>
    ''' Doubles single quotes so text can sit inside '...' literals, e.g. O'Neil becomes O''Neil;
    ''' for MySQL, backslashes are doubled too because MySQL treats them as escapes inside string
    ''' literals.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return Replace(S, "'", "''")
    End Function

    ''' <summary>
    ''' Writes the complete WHERE clause into S1 (callers pass SWhere), starting with a leading
    ''' space so it can follow the table name directly.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next

        ' Each text box is a substring match, and an empty box gives Like '%%'. Name matches NameA
        ' or NameE, type matches Type1 or Type2, and serial matches Serial1 or Serial2. NoPec must
        ' equal a fixed Arabic value, and SSP(1) is appended after it.
        S1 = " Where [Code] Like '%" & Sql_Text(SCode.Text) & "%' And ([NameA] Like '%" & Sql_Text(SName.Text) & "%' Or [NameE] Like '%" & Sql_Text(SName.Text) & "%') And ([Type1] Like '%" & Sql_Text(SType.Text) & "%' Or [Type2] Like '%" & Sql_Text(SType.Text) & "%') And ([Serial1] Like '%" & Sql_Text(Serial.Text) & "%' Or [Serial2] Like '%" & Sql_Text(Serial.Text) & "%') And [NoPec] = 'مخزنية'" & SSP(1)

        ' Accepts the Arabic value or its English pair; any other Pay text, including empty, adds
        ' no condition.
        If Pay.Text = "صالحة" Then
            S1 &= " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        Else
            If Pay.Text = "تالفة" Then
                S1 &= " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
            End If
        End If

        ' Keeps only rows where the chosen quantity pair is non-zero; with US empty and Option3
        ' checked, the columns are SNumOut1 and SNumOut2.
        If Check1.Checked = True Then
            If Option2.Checked = True Then
                S1 &= " And ([S" & US & "NumIn1] <> 0 OR [S" & US & "NumIn2] <> 0)"
            Else
                If Option3.Checked = True Then
                    S1 &= " And ([S" & US & "NumOut1] <> 0 OR [S" & US & "NumOut2] <> 0)"
                Else
                    If Option4.Checked = True Then
                        S1 &= " And ([S" & US & "NumNow1] <> 0 OR [S" & US & "NumNow2] <> 0)"
                    End If
                End If
            End If
        End If

        ' SQL Server compares the SP and Gather columns to the string 'True' or 'False', while the
        ' other databases use the boolean literal. Checking both Check2 and Check5 asks for SP
        ' true and false at once, so no rows return.
        If Check2.Checked = True And DatabaseType = DBType.SqlServer Then S1 &= " And [SP] = 'True'"
        If Check2.Checked = True And DatabaseType <> DBType.SqlServer Then S1 &= " And [SP] = True"

        If Check3.Checked = True And DatabaseType = DBType.SqlServer Then S1 &= " And [Gather] = 'True'"
        If Check3.Checked = True And DatabaseType <> DBType.SqlServer Then S1 &= " And [Gather] = True"

        If Check5.Checked = True And DatabaseType = DBType.SqlServer Then S1 &= " And [SP] = 'False'"
        If Check5.Checked = True And DatabaseType <> DBType.SqlServer Then S1 &= " And [SP] = False"

        ' These are exact matches, unlike the Like filters above. Stock is filtered only when the
        ' view is grouped by Stock (Option6 or Option7), and Color and Mensure only for Stock_2,
        ' the same columns that appear in each view's ORDER BY.
        If SGroup.Text <> "" Then S1 &= " And [SGroup] = '" & Sql_Text(SGroup.Text) & "'"

        If SStock.Text <> "" And Option5.Checked = False Then S1 &= " And [Stock] = '" & Sql_Text(SStock.Text) & "'"

        If SColor.Text <> "" And Option7.Checked = True Then S1 &= " And [Color] = '" & Sql_Text(SColor.Text) & "'"
        If Mensure.Text <> "" And Option7.Checked = True Then S1 &= " And [Mensure] = '" & Sql_Text(Mensure.Text) & "'"

        If Is_SP = False Then S1 &= " And [Number] = 0"

        ' Runs after every part has been appended, so the whole clause, bracketed names included,
        ' goes through Replace_MySql in one pass.
        If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)

    End Sub

    ''' <summary>
    ''' Builds STable from Field_List and, for the same indexes, updates the Caption2 header of the
    ''' price columns and the widths of Stock, Mensure and Color. The price names, quantity names
    ''' and US are written into the text here, so this must run again before Flex_Ref whenever any
    ''' of them changes.
    ''' </summary>
    Private Sub Read_Table()
        Dim X As Integer

        STable = ""

        ' Called with the chosen price list before SPrice1 and SPrice2 are read in the loop below.
        Get_Prices(PriceType.Text)

        ' Picks the quantity column pair; with US = "U" and Option4 checked they are SUNumNow1 and
        ' SUNumNow2. If none of Option2 to Option4 is checked, SQty1 and SQty2 keep their previous
        ' values.
        If Option2.Checked = True Then
            SQty1 = "S" & US & "NumIn1" : SQty2 = "S" & US & "NumIn2"
        Else
            If Option3.Checked = True Then
                SQty1 = "S" & US & "NumOut1" : SQty2 = "S" & US & "NumOut2"
            Else
                If Option4.Checked = True Then
                    SQty1 = "S" & US & "NumNow1" : SQty2 = "S" & US & "NumNow2"
                End If
            End If
        End If


        ' Starts at index 1 because Flex_Ref already selects [Number] explicitly as the first
        ' column.
        For X = 1 To Field_List.Items.Count - 1
            If STable <> "" Then STable &= ", "

            ' The computed columns are aliased to the names stored in Field_List, so the grid
            ' columns keep matching the lists whichever price or quantity column is the source.
            If Field_List.Items(X) = "Price1" Then
                STable &= "Round([" & SPrice1 & "], " & Users_Digits & ") AS Price1"
                Caption2_List.Items(X) = PriceType.Text
            Else
                If Field_List.Items(X) = "Price2" Then
                    STable &= "Round([" & SPrice2 & "], " & Users_Digits & ") AS Price2"
                    Caption2_List.Items(X) = PriceType.Text
                Else
                    If Field_List.Items(X) = "Qty1" Then
                        STable &= "Round([" & SQty1 & "], " & Users_Digits & ") AS Qty1"
                    Else
                        If Field_List.Items(X) = "Qty2" Then
                            STable &= "Round([" & SQty2 & "], " & Users_Digits & ") AS Qty2"
                        Else
                            ' With Users_Check(11) the total adds the second-unit pair: Qty1 = 10,
                            ' Price1 = 2, Qty2 = 3, Price2 = 5 gives 10*2 + 3*5 = 35. Otherwise
                            ' only 10*2 = 20.
                            If Field_List.Items(X) = "Total" And Users_Check(11) = True Then
                                STable &= "Round(([" & SQty1 & "] * [" & SPrice1 & "]) + ([" & SQty2 & "] * [" & SPrice2 & "]), " & Users_Digits & ") AS Total"
                            Else
                                If Field_List.Items(X) = "Total" And Users_Check(11) = False Then
                                    STable &= "Round([" & SQty1 & "] * [" & SPrice1 & "], " & Users_Digits & ") AS Total"
                                Else
                                    If Caption1_List.Items(X) = "N" Then
                                        STable &= "Round([" & Field_List.Items(X) & "], " & Users_Digits & ")"
                                    Else
                                        STable &= "[" & Field_List.Items(X) & "]"
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Option5 hides Stock, Mensure and Color (width 0), Option6 restores Stock from W1 and
            ' hides the other two, and Option7 restores all three from W1, W2 and W3.
            If Option5.Checked = True Then
                If Field_List.Items(X) = "Stock" Or Field_List.Items(X) = "Mensure" Or Field_List.Items(X) = "Color" Then Width_List.Items(X) = 0
            Else
                If Option6.Checked = True Then
                    If Field_List.Items(X) = "Stock" Then Width_List.Items(X) = W1
                    If Field_List.Items(X) = "Mensure" Or Field_List.Items(X) = "Color" Then Width_List.Items(X) = 0
                Else
                    If Option7.Checked = True Then
                        If Field_List.Items(X) = "Stock" Then Width_List.Items(X) = W1
                        If Field_List.Items(X) = "Mensure" Then Width_List.Items(X) = W2
                        If Field_List.Items(X) = "Color" Then Width_List.Items(X) = W3
                    End If
                End If
            End If
        Next


        If DatabaseType = DBType.MySQL Then STable = Replace_MySql(STable)
    End Sub

    ''' <summary>
    ''' Resets the four lists, puts Number at index 0 with width "0" and blank captions, then lets
    ''' Read_Records append the rest for record set 16. That is the same number passed as T_NumRec
    ''' to the filter and column dialogs.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Dim X As Integer
        Field_List.Items.Clear() : Width_List.Items.Clear()
        Caption1_List.Items.Clear() : Caption2_List.Items.Clear()

        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 16)


        ' Hiding only sets the width to 0; the columns stay in STable and in the query.
        ' Users_CheckL(16) hides quantities, 17 purchase columns, 18 sale columns, 17 and 18
        ' together also price and total, and Users_Check(9) hides second-unit columns.
        For X = 0 To Field_List.Items.Count - 1
            If Users_CheckL(16) = False Then
                If Field_List.Items(X) = "SNumIn1" Or Field_List.Items(X) = "SNumOut1" Or _
                    Field_List.Items(X) = "SNumNow1" Or Field_List.Items(X) = "SFNum1" Or _
                    Field_List.Items(X) = "SNumIn2" Or Field_List.Items(X) = "SNumOut2" Or _
                    Field_List.Items(X) = "SNumNow2" Or Field_List.Items(X) = "SFNum2" Or _
                    Field_List.Items(X) = "Qty1" Or Field_List.Items(X) = "Qty2" Then
                    Width_List.Items(X) = 0
                End If
            End If

            If Users_CheckL(17) = False Then
                If Field_List.Items(X) = "Pur01" Or Field_List.Items(X) = "Pur02" Or _
                    Field_List.Items(X) = "Pur03" Or Field_List.Items(X) = "Pur04" Or _
                    Field_List.Items(X) = "Pur05" Or Field_List.Items(X) = "Pur06" Or _
                    Field_List.Items(X) = "Pur11" Or Field_List.Items(X) = "Pur12" Or _
                    Field_List.Items(X) = "Pur13" Or Field_List.Items(X) = "Pur14" Or _
                    Field_List.Items(X) = "Pur15" Or Field_List.Items(X) = "Pur16" Or _
                    Field_List.Items(X) = "PurF11" Or Field_List.Items(X) = "PurF12" Or _
                    Field_List.Items(X) = "PurF21" Or Field_List.Items(X) = "PurF22" Or _
                    Field_List.Items(X) = "SRased1" Or Field_List.Items(X) = "SSolRet" Then
                    Width_List.Items(X) = 0
                End If
            End If

            If Users_CheckL(18) = False Then
                If Field_List.Items(X) = "Sale01" Or Field_List.Items(X) = "Sale02" Or _
                    Field_List.Items(X) = "Sale03" Or Field_List.Items(X) = "Sale04" Or _
                    Field_List.Items(X) = "Sale05" Or Field_List.Items(X) = "Sale06" Or _
                    Field_List.Items(X) = "Sale11" Or Field_List.Items(X) = "Sale12" Or _
                    Field_List.Items(X) = "Sale13" Or Field_List.Items(X) = "Sale14" Or _
                    Field_List.Items(X) = "Sale15" Or Field_List.Items(X) = "Sale16" Or _
                    Field_List.Items(X) = "LSale1" Or Field_List.Items(X) = "OSale1" Or _
                    Field_List.Items(X) = "WSale1" Or Field_List.Items(X) = "ASale1" Or _
                    Field_List.Items(X) = "LSale2" Or Field_List.Items(X) = "OSale2" Or _
                    Field_List.Items(X) = "WSale2" Or Field_List.Items(X) = "ASale2" Or _
                    Field_List.Items(X) = "SRased2" Or Field_List.Items(X) = "SSolRet" Then
                    Width_List.Items(X) = 0
                End If
            End If

            If Users_CheckL(17) = False And Users_CheckL(18) = False Then
                If Field_List.Items(X) = "Price1" Or Field_List.Items(X) = "Price2" Or _
                    Field_List.Items(X) = "Total" Then
                    Width_List.Items(X) = 0
                End If
            End If

            If Users_Check(9) = False Then
                If Field_List.Items(X) = "SNumIn2" Or _
                   Field_List.Items(X) = "SNumOut2" Or _
                   Field_List.Items(X) = "SNumNow2" Or _
                   Field_List.Items(X) = "SFNum2" Or _
                   Field_List.Items(X) = "Price2" Or _
                   Field_List.Items(X) = "Type2" Or _
                   Field_List.Items(X) = "Qty2" Then
                    Width_List.Items(X) = 0
                End If
            End If

            ' Taken on each Get_Fields run, so after the column dialog in P08 the saved widths
            ' follow the new settings.
            If Field_List.Items(X) = "Stock" Then W1 = Width_List.Items(X)
            If Field_List.Items(X) = "Mensure" Then W2 = Width_List.Items(X)
            If Field_List.Items(X) = "Color" Then W3 = Width_List.Items(X)
        Next
    End Sub

    ''' <summary>
    ''' Loads the column lists first, then sizes the form against FrmMain. The size change raises
    ''' SizeChanged, which lays out the controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()

        Me.Top = 5
        Me.Left = 5

        Me.Width = FrmMain.ToolStrip1.Width - 10
        Me.Height = FrmMain.Height - 20
    End Sub

    ''' <summary>
    ''' DG always gets the form width minus 40, and Xi is how much that changed. Controls at the
    ''' right move by Xi and middle ones by Xi/2. For example, growing by 100 moves GroupBox3 right
    ''' by 100 and Mensure by 50; the half values are rounded when stored in the integer Left.
    ''' </summary>
    Private Sub FrmBAA2_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next

        Xi = DG.Width
        DG.Width = Me.Width - 40
        Xi = DG.Width - Xi

        GroupBox1.Width = GroupBox1.Width + Xi

        GroupBox2.Width = GroupBox2.Width + Xi

        GroupBox3.Left = GroupBox3.Left + Xi
        GroupBox4.Left = GroupBox4.Left + Xi

        Label2.Left = Label2.Left + Xi
        SGroup.Left = SGroup.Left + Xi

        Label5.Left = Label5.Left + Xi
        SStock.Left = SStock.Left + Xi

        Label3.Left = Label3.Left + Xi
        Serial.Left = Serial.Left + Xi

        Label4.Left = Label4.Left + (Xi / 2)
        Mensure.Left = Mensure.Left + (Xi / 2)

        Label15.Left = Label15.Left + (Xi / 2)
        SColor.Left = SColor.Left + (Xi / 2)

        Label14.Left = Label14.Left + (Xi / 2)
        SType.Left = SType.Left + (Xi / 2)

        Label11.Left = Label11.Left + Xi
        SCode.Left = SCode.Left + Xi


        Label12.Left = Label12.Left + Xi
        SName.Width = SName.Width + Xi

        Label6.Left = Label6.Left + (Xi / 2)
        Pay.Left = Pay.Left + (Xi / 2)
        

        SubTotal.Width = SubTotal.Width + Xi

        ' DG fills the height left after the tool strip, both group boxes, the SubTotal strip and
        ' a fixed margin of 68.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - GroupBox2.Height - 68

        ' The two footer labels each take one third of the SubTotal width.
        TQty.Width = SubTotal.Width / 3
        STotal.Width = SubTotal.Width / 3
    End Sub

    ''' <summary>
    ''' Called after each data load so the buttons follow the new row count: with rows, each button
    ''' follows its permission flag; without rows, all are off.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P04.Enabled = Users_CheckL(12)
            P03.Enabled = Users_CheckL(160) : P06.Enabled = Users_CheckL(160)
            P09.Enabled = Users_CheckL(160)
            P11.Enabled = Users_CheckL(161)
            P12.Enabled = Users_CheckL(52)
        Else
            P03.Enabled = False : P04.Enabled = False
            P06.Enabled = False : P08.Enabled = False
            P09.Enabled = False : P11.Enabled = False
            P12.Enabled = False
        End If

        ' P08 depends only on Users_CheckL(0), with or without rows, and P12 also needs a Pay
        ' value.
        P08.Enabled = Users_CheckL(0)
        If Pay.Text = "" Then P12.Enabled = False


    End Sub

    ''' <summary>
    ''' Main refresh: rebuilds only the WHERE clause, runs the list query and then a count/total
    ''' query with the same WHERE and TSFilter, and fills the footer labels. Under On Error Resume
    ''' Next a failing statement is skipped and the rest still runs, including the cursor reset at
    ''' the end.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next

        Dim SSQL As String = ""

        If Is_SP = False Then Exit Sub

        Me.Cursor = Cursors.WaitCursor

        ' STable is not rebuilt here; changes that affect columns must call Read_Table first.
        Reading_Record(SWhere)

        ' Unbinds DG and starts a fresh DT so the new result does not merge with the old columns.
        DG.DataBindings.Clear() : DG.DataMember = "" : DG.ClearSelection() : DG.DataSource = Nothing : DT = New DataTable

        ' Each database runs the same query; the view and the ORDER BY depend on the grouping
        ' option. [Number] always comes first, so column 0 of DG is the record number read by P04,
        ' P11 and DG_KeyDown.
        If DatabaseType = DBType.SqlServer Then
            If Option5.Checked = True Then
                GSQLCmd = New SqlCommand("SELECT [Number], " & STable & " FROM Stock_0" & SWhere & TSFilter & " Order By [SGroup], [Code]", GSQLConnection)
            Else
                If Option6.Checked = True Then
                    GSQLCmd = New SqlCommand("SELECT [Number], " & STable & " FROM Stock_1" & SWhere & TSFilter & " Order By [SGroup], [Code], [Stock]", GSQLConnection)
                Else
                    If Option7.Checked = True Then
                        GSQLCmd = New SqlCommand("SELECT [Number], " & STable & " FROM Stock_2" & SWhere & TSFilter & " Order By [SGroup], [Code], [Stock], [Mensure], [Color]", GSQLConnection)
                    End If
                End If
            End If

            ' The reader is closed after loading so the same command object can be reused for the
            ' totals query below.
            GDR = GSQLCmd.ExecuteReader

            DT.Load(GDR) : DG.DataSource = DT

            GDR.Close()

            S_Enabled()
        Else
            If DatabaseType = DBType.Access Then
                If Option5.Checked = True Then
                    AccessCmd = New OleDbCommand("SELECT [Number], " & STable & " FROM Stock_0" & SWhere & TSFilter & " Order By [SGroup], [Code]", AccessConnection)
                Else
                    If Option6.Checked = True Then
                        AccessCmd = New OleDbCommand("SELECT [Number], " & STable & " FROM Stock_1" & SWhere & TSFilter & " Order By [SGroup], [Code], [Stock]", AccessConnection)
                    Else
                        If Option7.Checked = True Then
                            AccessCmd = New OleDbCommand("SELECT [Number], " & STable & " FROM Stock_2" & SWhere & TSFilter & " Order By [SGroup], [Code], [Stock], [Mensure], [Color]", AccessConnection)
                        End If
                    End If
                End If

                AccessDR = AccessCmd.ExecuteReader

                DT.Load(AccessDR) : DG.DataSource = DT

                AccessDR.Close()
                S_Enabled()
            Else
                If DatabaseType = DBType.MySQL Then
                    If Option5.Checked = True Then
                        MySQLCmd = New MySqlCommand("SELECT Number, " & STable & " FROM Stock_0" & SWhere & TSFilter & " Order By SGroup, Code", MySQLConnection)
                    Else
                        If Option6.Checked = True Then
                            MySQLCmd = New MySqlCommand("SELECT Number, " & STable & " FROM Stock_1" & SWhere & TSFilter & " Order By SGroup, Code, Stock", MySQLConnection)
                        Else
                            If Option7.Checked = True Then
                                MySQLCmd = New MySqlCommand("SELECT Number, " & STable & " FROM Stock_2" & SWhere & TSFilter & " Order By SGroup, Code, Stock, Mensure, Color", MySQLConnection)
                            End If
                        End If
                    End If

                    MyDR = MySQLCmd.ExecuteReader

                    DT.Load(MyDR) : DG.DataSource = DT

                    MyDR.Close() : S_Enabled()
                End If
            End If
        End If


        ' Receives the three lists that are index-aligned with the selected columns, Number
        ' included at index 0.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

        ' The view digit matches the list query above. Each row's value is multiplied or divided
        ' by [SolM] depending on Users_Check(33): Qty1 = 10, Price1 = 4, SolM = 2 gives 80 when
        ' multiplied and 20 when divided.
        If DG.RowCount > 0 Then
            If Option5.Checked = True Then SSQL = "0"
            If Option6.Checked = True Then SSQL = "1"
            If Option7.Checked = True Then SSQL = "2"

            If Users_Check(11) = True Then
                If Users_Check(33) = True Then
                    SSQL = "Select Count([Number]) AS CNumber, Sum(((" & SQty1 & " * " & SPrice1 & ") + (" & SQty2 & " * " & SPrice2 & ")) * [SolM]) AS STotal From Stock_" & SSQL & SWhere & TSFilter
                Else
                    SSQL = "Select Count([Number]) AS CNumber, Sum(((" & SQty1 & " * " & SPrice1 & ") + (" & SQty2 & " * " & SPrice2 & ")) / [SolM]) AS STotal From Stock_" & SSQL & SWhere & TSFilter
                End If
            Else
                If Users_Check(33) = True Then
                    SSQL = "Select Count([Number]) AS CNumber, Sum((" & SQty1 & " * " & SPrice1 & ") * [SolM]) AS STotal From Stock_" & SSQL & SWhere & TSFilter
                Else
                    SSQL = "Select Count([Number]) AS CNumber, Sum((" & SQty1 & " * " & SPrice1 & ") / [SolM]) AS STotal From Stock_" & SSQL & SWhere & TSFilter
                End If
            End If

            ' The count goes into TQty and the total, rounded to Users_Digits and followed by
            ' Users_Money, into STotal.
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = SSQL : GDR = GSQLCmd.ExecuteReader : GDR.Read()

                TQty.Text = ("عدد المواد : ") & GDR("CNumber")
                STotal.Text = "القيمة الإجمالية : " & Math.Round(GDR("STotal"), Users_Digits) & " " & Users_Money

                GDR.Close()
            Else
                If DatabaseType = DBType.Access Then
                    AccessCmd.CommandText = SSQL : AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()

                    TQty.Text = ("عدد المواد : ") & AccessDR("CNumber")
                    STotal.Text = "القيمة الإجمالية : " & Math.Round(AccessDR("STotal"), Users_Digits) & " " & Users_Money

                    AccessDR.Close()
                Else
                    If DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = Replace_MySql(SSQL) : MyDR = MySQLCmd.ExecuteReader : MyDR.Read()

                        TQty.Text = ("عدد المواد : ") & MyDR("CNumber")
                        STotal.Text = "القيمة الإجمالية : " & Math.Round(MyDR("STotal"), Users_Digits) & " " & Users_Money

                        MyDR.Close()
                    End If
                End If
            End If
        Else
            ' With no rows the totals query is skipped and both labels show zero.
            TQty.Text = "عدد المواد : 0" : STotal.Text = "القيمة الإجمالية : 0"
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sets the pink default and white alternating row colours on every formatting event.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Pink
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub FrmBAA2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Is_SP, US and TSFilter are reset first so the handlers raised while the combo boxes are
    ''' filled and PriceType is set return at once. Then Is_SP becomes True and Read_Table and
    ''' Flex_Ref load the first list.
    ''' </summary>
    Private Sub FrmBAA2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False : US = "" : TSFilter = ""
        Auto_Size()

        Read_SType(SType) : Read_Text(SColor, "Stock_B", "Color") : Read_Text(Mensure, "Stock_B", "Mensure")
        Read_SGroup(SGroup) : Read_Stock(SStock) : Read_TSale(PriceType)

        PriceType.Text = Users_PurPrice
        Is_SP = True

        Read_Table()

        Flex_Ref()
    End Sub

    Private Sub FrmBAA2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' On a single-line If, both TSFilter = SFilter and Flex_Ref run only when the dialog set
        ' PassGo.
        T_NumRec = 16 : FrmFilterA.ShowDialog(Me)
        If PassGo = True Then TSFilter = SFilter : Flex_Ref()
    End Sub

    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        ' This user's Constants row holds the quantity column and price list name while the report
        ' prints. The Finally block puts back Users_SalePrice and Users_Money1.
        Data_UpDate("Constants", "[SalePrice] = '" & SQty1 & "', [SalePriceE] = '" & PriceType.Text & "'", " Where [Number] = " & Users_Number)
        Try

        ' Uses SWhere and TSFilter from the last refresh but selects every column. Reports 77, 78
        ' and 79 correspond to Stock_0, Stock_1 and Stock_2.
        If Option5.Checked = True Then
            Read_To_DataSet("SELECT * FROM Stock_0" & SWhere & TSFilter & " Order By [SGroup], [Code]", "Stock_0", DS)
            ClassReportA.Print_Crystal(DS, 77, True) : DS.Clear()
        Else
            If Option6.Checked = True Then
                Read_To_DataSet("SELECT * FROM Stock_1" & SWhere & TSFilter & " Order By [SGroup], [Code], [Stock]", "Stock_1", DS)
                ClassReportA.Print_Crystal(DS, 78, True) : DS.Clear()
            Else
                If Option7.Checked = True Then
                    Read_To_DataSet("SELECT * FROM Stock_2" & SWhere & TSFilter & " Order By [SGroup], [Code], [Stock], [Mensure], [Color]", "Stock_2", DS)
                    ClassReportA.Print_Crystal(DS, 79, True) : DS.Clear()
                End If
            End If
        End If

        Finally
        Data_UpDate("Constants", "[SalePrice] = '" & Users_SalePrice & "', [SalePriceE] = '" & Users_Money1 & "'", " Where [Number] = " & Users_Number)
        End Try
    End Sub

    ''' <summary>
    ''' Also handles double-click. It passes the current row's Number from column 0 and the editing
    ''' state through globals, then opens FrmANA6 modeless or modal depending on Users_Check(10).
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub

        Dim X As New FrmANA6

        Me.DG.Focus() : tGroup = SGroup.Text : GSearch(1) = "" : New_Edit(3) = P04.Enabled : Is_Save(3) = False : T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        If Users_Check(10) = True Then X.Show(Me) Else X.ShowDialog(Me)

        ' Is_Save(3) was set False just above, so this refresh depends on the other form having
        ' set it by the time the call returns; with ShowDialog that is after the form closes.
        If Is_Save(3) = True Then Flex_Ref()
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are set before printing, and the footer repeats the count and total
        ' labels.
        Header = "* جرد المستودعات *" : Footer = TQty.Text & "    " & STotal.Text

        ClassPrinterA.Print_DataGridView(Me.DG)
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub

    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 16 : FrmFixedA.ShowDialog(Me)
        ' After the column dialog, all three run in the needed order: lists, then select list,
        ' then query.
        If PassGo = True Then Get_Fields() : Read_Table() : Flex_Ref()
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG : ExpExcelA.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Looks up Code and SGroup in Stock_A for the current row's Number, stores them in tCode and
    ''' tGroup, clears tColor and tMensure, then opens FrmBAA44. If no row is found, tCode and
    ''' tGroup keep their earlier values.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next

        If DG.RowCount <= 0 Then Exit Sub
        Dim X As New FrmBAA44

        Me.DG.Focus()

        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Number] = " & DG.Item(0, DG.CurrentRow.Index).Value : GDR = GSQLCmd.ExecuteReader : GDR.Read()
            If GDR.HasRows Then
                tCode = GDR("Code") : tGroup = GDR("SGroup")
            End If

            GDR.Close()
        Else
            If DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Number] = " & DG.Item(0, DG.CurrentRow.Index).Value : AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
                If AccessDR.HasRows Then
                    tCode = AccessDR("Code") : tGroup = AccessDR("SGroup")
                End If

                AccessDR.Close()
            Else
                If DatabaseType = DBType.MySQL Then
                    MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Number = " & DG.Item(0, DG.CurrentRow.Index).Value : MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
                    If MyDR.HasRows Then
                        tCode = MyDR("Code") : tGroup = MyDR("SGroup")
                    End If

                    MyDR.Close()
                End If
            End If
        End If


        tColor = "" : tMensure = ""

        If Users_Check(10) = True Then X.Show(Me) Else X.ShowDialog(Me)
    End Sub

    Private Sub P12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P12.Click
        Dim X As New FrmBNA2
        ' DG is handed over through TempDG, and the list is refreshed after the modal dialog
        ' closes.
        TempDG = DG : X.ShowDialog(Me)
        Flex_Ref()
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, SType.KeyDown, SGroup.KeyDown, SStock.KeyDown, Serial.KeyDown, SColor.KeyDown, Mensure.KeyDown, Pay.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' These boxes change only the WHERE clause, so Read_Table is not needed.
    ''' </summary>
    Private Sub Check1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check1.CheckedChanged, Check2.CheckedChanged, Check3.CheckedChanged, Check5.CheckedChanged
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Switching US changes the quantity column names, e.g. SNumIn1 to SUNumIn1, so STable must be
    ''' rebuilt before the refresh.
    ''' </summary>
    Private Sub Check4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check4.CheckedChanged
        If Check4.Checked = True Then US = "" Else US = "U"
        Read_Table()
        Flex_Ref()
    End Sub

    Private Sub Option1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Option2.CheckedChanged, Option3.CheckedChanged, Option4.CheckedChanged, Option5.CheckedChanged, Option6.CheckedChanged, Option7.CheckedChanged
        ' A switch raises CheckedChanged on both the old and the new option; testing
        ' sender.checked runs the rebuild only once, for the new one.
        If Is_SP = True And sender.checked = True Then Read_Table() : Flex_Ref()
    End Sub

    Private Sub SGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SGroup.SelectedIndexChanged, SType.SelectedIndexChanged, _
                                                                               SColor.SelectedIndexChanged, Mensure.SelectedIndexChanged, SStock.SelectedIndexChanged, Pay.SelectedIndexChanged

        If Is_SP = False Then Exit Sub
        Flex_Ref()
    End Sub

    Private Sub PriceType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PriceType.SelectedIndexChanged

        ' The price columns are written into STable, so a new price list needs Read_Table before
        ' the query.
        If Is_SP = False Then Exit Sub
        Read_Table()
        Flex_Ref()
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next

        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Suppressing the key stops DG from moving to the next row, so CurrentRow is still the
            ' row the user pressed Enter on.
            e.SuppressKeyPress = True

            Dim X As New FrmANA6

            tGroup = SGroup.Text : GSearch(1) = "" : New_Edit(3) = P04.Enabled : Is_Save(3) = False : T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            If Users_Check(10) = True Then X.Show(Me) Else X.ShowDialog(Me)

            If Is_Save(3) = True Then Flex_Ref()
        End If
    End Sub
End Class
