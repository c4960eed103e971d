''' <summary>
''' Builds a SQL filter condition in the shared SFilter from the fields the user ticks, using the
''' rows of the List table whose Table_Number equals T_NumRec. Load fills the checked list List1
''' with captions and four parallel, index-aligned lists with each field's name, type code, current
''' value and operator. Selecting a row in List1 moves those lists to the same row, rebuilds the
''' operator choices in ComboBox1 and lets Read_List2 show the matching editor. The List2, Text1,
''' Date1 and ComboBox1 handlers write edits back into the parallel lists at List1's selected index.
''' OK turns every ticked row into an ' And &lt;expr&gt; &lt;op&gt; &lt;value&gt;' clause and sets
''' PassGo to True, while Cancel closes with PassGo still False.
''' </summary>
Public Class FrmFilterE

    ''' <summary>
    ''' Bookkeeping lists with one entry per field row loaded in FrmFilterE_Load, kept in the same
    ''' order as List1 so index i in each describes the same field. Field_List holds Field_Name,
    ''' Types_List the one-letter Field_Type, Value_List the value being edited and Equality_List
    ''' the chosen operator text. Dim with As New gives each name its own ListBox instance, and
    ''' their SelectedIndex and Text act as a cursor on the current field.
    ''' </summary>
    Dim Types_List, Value_List, Field_List, Equality_List As New ListBox

    ''' <summary>
    ''' Chooses and fills the value editor for the field selected in List1. It clears List2, then,
    ''' by table number and the field name in Field_List.Text, either loads a fixed choice list,
    ''' loads choices from a database table, shows the date picker or falls back to the free-text
    ''' box. In each branch exactly one of List2, Text1 and Date1 is left visible and receives the
    ''' stored Value_List.Text, so Value_List's selection must already be on the current row.
    ''' </summary>
    Private Sub Read_List2(ByVal i As Byte)
        ' Any runtime error, such as a failed date conversion or a query that cannot run, is
        ' skipped and execution continues with the next statement, so the user sees no error and a
        ' branch may stop partway.
        On Error Resume Next
        ' Cleared first because every branch appends to List2; without this, choices from the
        ' previously selected field would stay mixed in with the new ones.
        List2.Items.Clear()
        ' T_NumRec is the same table number FrmFilterE_Load used to pick the field rows, so the
        ' names tested below are those registered for that number; a number with no Case gets the
        ' free-text box.
        Select Case T_NumRec
            Case 101
                ' A two-choice field: List2 offers Debit or Credit, and the chosen text itself is
                ' what OK_Button_Click later quotes as the compared value.
                If Field_List.Text = "SrasedE" Then
                    List2.Items.Add("Debit")
                    List2.Items.Add("Credit")
                    ' Showing List2 and hiding the other two editors keeps one input visible at a
                    ' time; all three change handlers write into the same Value_List slot.
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    ' Assigning the stored text selects the matching entry when there is one, and
                    ' a resulting selection change writes the same text back through
                    ' List2_SelectedIndexChanged, so revisiting a row leaves its value unchanged.
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Money" Then
                    ' Choices come from the Money column of every ACC_Y row. The three dialect
                    ' branches differ only in bracketed table names and in which shared command
                    ' and reader run the query; a DatabaseType matching none of them leaves List2
                    ' empty but still shown.
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        ' Each row adds its value as one item, so repeated values in the table
                        ' appear as repeated choices and an empty table leaves List2 with no
                        ' entries.
                        While GDR.Read = True
                            List2.Items.Add(GDR("Money"))
                        End While
                        ' Closing the shared reader here matters because GSQLCmd and GDR are
                        ' reused by the next query this form runs.
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        While AccessDR.Read = True
                            List2.Items.Add(AccessDR("Money"))
                        End While
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        While MyDR.Read = True
                            List2.Items.Add(MyDR("Money"))
                        End While
                        MyDR.Close()
                    End If
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "TsaleE" Then
                    ' The fixed list of price kinds; the chosen wording is stored and compared as
                    ' a quoted string, so an equality filter only matches records holding exactly
                    ' this text.
                    List2.Items.Add("Wholesale Price")
                    List2.Items.Add("Semi-Wholesale Price")
                    List2.Items.Add("Distributor Price")
                    List2.Items.Add("Export Price")
                    List2.Items.Add("Retail")
                    List2.Items.Add("Consumer Price")
                    List2.Items.Add("Last Price")
                    List2.Items.Add("Last Sale Price")
                    List2.Items.Add("Maximum Sale Price")
                    List2.Items.Add("Minimum Sale Price")
                    List2.Items.Add("Average Sale Price")
                    List2.Items.Add("Last Purchases Price")
                    List2.Items.Add("Last Cost Price")
                    List2.Items.Add("Maximum Cost Price")
                    List2.Items.Add("Average Cost")
                    List2.Items.Add("Minimum Cost Price")
                    List2.Items.Add("Fixed Cost Price")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Or Field_List.Text = "Date" Then
                    List2.Visible = False : Text1.Visible = False : Date1.Visible = True
                    ' Assigning the stored text converts it to a date; if it cannot be converted
                    ' the error is skipped, Date1 keeps its previous value and Value_List keeps
                    ' its text because no ValueChanged occurs.
                    Date1.Value = Value_List.Text
                ElseIf Field_List.Text = "SSelect" Then
                    ' An empty entry and X are the only choices, so this flag field is filtered on
                    ' a blank or X as text.
                    List2.Items.Add("")
                    List2.Items.Add("X")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                Else
                    ' Any other field gets the free-text box; setting Text1.Text raises
                    ' Text1_TextChanged, which copies the same text back, and Text1_KeyPress
                    ' limits typing for numeric fields.
                    List2.Visible = False : Date1.Visible = False : Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Same handling as 101, plus KindE with fixed customer kinds, KindR loaded from the
            ' Ras column of ACC_Z and TpayE with payment terms.
            Case 102
                If Field_List.Text = "SrasedE" Then
                    List2.Items.Add("Debit")
                    List2.Items.Add("Credit")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Money" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        While GDR.Read = True
                            List2.Items.Add(GDR("Money"))
                        End While
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        While AccessDR.Read = True
                            List2.Items.Add(AccessDR("Money"))
                        End While
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        While MyDR.Read = True
                            List2.Items.Add(MyDR("Money"))
                        End While
                        MyDR.Close()
                    End If
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "KindE" Then
                    List2.Items.Add("")
                    List2.Items.Add("Retail Customer")
                    List2.Items.Add("Wholesale Customer")
                    List2.Items.Add("Top Customers")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "KindR" Then
                    ' KindR choices are read from the Ras column of every ACC_Z row through the
                    ' dialect-specific command, the same way as the Money branch.
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Z]"
                        GDR = GSQLCmd.ExecuteReader
                        While GDR.Read = True
                            List2.Items.Add(GDR("Ras"))
                        End While
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Z]"
                        AccessDR = AccessCmd.ExecuteReader
                        While AccessDR.Read = True
                            List2.Items.Add(AccessDR("Ras"))
                        End While
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Z"
                        MyDR = MySQLCmd.ExecuteReader
                        While MyDR.Read = True
                            List2.Items.Add(MyDR("Ras"))
                        End While
                        MyDR.Close()
                    End If
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "TpayE" Then
                    ' Payment-term choices; as everywhere in List2, the chosen text itself becomes
                    ' the compared value.
                    List2.Items.Add("Cash")
                    List2.Items.Add("Weekly Pay")
                    List2.Items.Add("Advance Payment")
                    List2.Items.Add("By Credit")
                    List2.Items.Add("By Bill")
                    List2.Items.Add("Bill 28 Days")
                    List2.Items.Add("Bill 45 Days")
                    List2.Items.Add("Bill 60 Days")
                    List2.Items.Add("Bill 90 Days")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "TsaleE" Then
                    List2.Items.Add("Wholesale Price")
                    List2.Items.Add("Semi-Wholesale Price")
                    List2.Items.Add("Distributor Price")
                    List2.Items.Add("Export Price")
                    List2.Items.Add("Retail")
                    List2.Items.Add("Consumer Price")
                    List2.Items.Add("Last Price")
                    List2.Items.Add("Last Sale Price")
                    List2.Items.Add("Maximum Sale Price")
                    List2.Items.Add("Minimum Sale Price")
                    List2.Items.Add("Average Sale Price")
                    List2.Items.Add("Last Purchases Price")
                    List2.Items.Add("Last Cost Price")
                    List2.Items.Add("Maximum Cost Price")
                    List2.Items.Add("Average Cost")
                    List2.Items.Add("Minimum Cost Price")
                    List2.Items.Add("Fixed Cost Price")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Or Field_List.Text = "Date" Then
                    List2.Visible = False : Text1.Visible = False : Date1.Visible = True
                    Date1.Value = Value_List.Text
                ElseIf Field_List.Text = "SSelect" Then
                    List2.Items.Add("")
                    List2.Items.Add("X")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                Else
                    List2.Visible = False : Date1.Visible = False : Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Tables 103 and 135 share one branch: SGroup takes names from Stock_W, NoPecE and
            ' NoTKE get fixed lists, and only LastDate, not Date, uses the picker.
            Case 103, 135
                If Field_List.Text = "SGroup" Then
                    If DatabaseType = DBType.SqlServer Then
                        ' Group names are read from the Name column of every Stock_W row.
                        GSQLCmd.CommandText = "SELECT * FROM [Stock_W]"
                        GDR = GSQLCmd.ExecuteReader
                        While GDR.Read = True
                            List2.Items.Add(GDR("Name"))
                        End While
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [Stock_W]"
                        AccessDR = AccessCmd.ExecuteReader
                        While AccessDR.Read = True
                            List2.Items.Add(AccessDR("Name"))
                        End While
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM Stock_W"
                        MyDR = MySQLCmd.ExecuteReader
                        While MyDR.Read = True
                            List2.Items.Add(MyDR("Name"))
                        End While
                        MyDR.Close()
                    End If
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Money" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        While GDR.Read = True
                            List2.Items.Add(GDR("Money"))
                        End While
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        While AccessDR.Read = True
                            List2.Items.Add(AccessDR("Money"))
                        End While
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        While MyDR.Read = True
                            List2.Items.Add(MyDR("Money"))
                        End While
                        MyDR.Close()
                    End If
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoPecE" Then
                    List2.Items.Add("Stock")
                    List2.Items.Add("Unstock")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoTKE" Then
                    ' NoTKE offers only the five cost-price kinds that also close the longer
                    ' TsaleE list.
                    List2.Items.Add("Last Cost Price")
                    List2.Items.Add("Maximum Cost Price")
                    List2.Items.Add("Average Cost")
                    List2.Items.Add("Minimum Cost Price")
                    List2.Items.Add("Fixed Cost Price")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Then
                    List2.Visible = False : Text1.Visible = False : Date1.Visible = True
                    Date1.Value = Value_List.Text
                ElseIf Field_List.Text = "SSelect" Then
                    List2.Items.Add("")
                    List2.Items.Add("X")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                Else
                    List2.Visible = False : Date1.Visible = False : Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Table 104 uses qualified field names such as ACC_K.Fdate, which OK_Button_Click
            ' inserts without brackets for this table and for 150.
            Case 104
                If Field_List.Text = "ACC_K.Fdate" Then
                    List2.Visible = False : Text1.Visible = False : Date1.Visible = True
                    Date1.Value = Value_List.Text
                Else
                    List2.Visible = False : Date1.Visible = False : Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' These seven table numbers share one branch. DueDate joins LastDate and Date on the
            ' picker, and OK_Button_Click replaces DueDate with a computed date for all seven and
            ' Balance with a computed amount for all but 139.
            Case 106, 107, 108, 110, 111, 138, 139
                If Field_List.Text = "Money" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        While GDR.Read = True
                            List2.Items.Add(GDR("Money"))
                        End While
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        While AccessDR.Read = True
                            List2.Items.Add(AccessDR("Money"))
                        End While
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        While MyDR.Read = True
                            List2.Items.Add(MyDR("Money"))
                        End While
                        MyDR.Close()
                    End If
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoInvE" Then
                    ' NoInvE offers document kinds; the extra POS Cash entry depends on the
                    ' T_NumRec test below.
                    List2.Items.Add("Sales")
                    List2.Items.Add("Returned Sales")
                    List2.Items.Add("Products Out")
                    List2.Items.Add("Returned Out")
                    List2.Items.Add("Products In")
                    If T_NumRec >= 38 Then List2.Items.Add("POS Cash")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "TpayE" Then
                    List2.Items.Add("Cash")
                    List2.Items.Add("Weekly Pay")
                    List2.Items.Add("Advance Payment")
                    List2.Items.Add("By Credit")
                    List2.Items.Add("By Bill")
                    List2.Items.Add("Bill 28 Days")
                    List2.Items.Add("Bill 45 Days")
                    List2.Items.Add("Bill 60 Days")
                    List2.Items.Add("Bill 90 Days")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "TsaleE" Then
                    List2.Items.Add("Wholesale Price")
                    List2.Items.Add("Semi-Wholesale Price")
                    List2.Items.Add("Distributor Price")
                    List2.Items.Add("Export Price")
                    List2.Items.Add("Retail")
                    List2.Items.Add("Consumer Price")
                    List2.Items.Add("Last Price")
                    List2.Items.Add("Last Sale Price")
                    List2.Items.Add("Maximum Sale Price")
                    List2.Items.Add("Minimum Sale Price")
                    List2.Items.Add("Average Sale Price")
                    List2.Items.Add("Last Purchases Price")
                    List2.Items.Add("Last Cost Price")
                    List2.Items.Add("Maximum Cost Price")
                    List2.Items.Add("Average Cost")
                    List2.Items.Add("Minimum Cost Price")
                    List2.Items.Add("Fixed Cost Price")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "SsendE" Then
                    List2.Items.Add("Confirm")
                    List2.Items.Add("Draft")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Or Field_List.Text = "Date" Or Field_List.Text = "DueDate" Then
                    List2.Visible = False : Text1.Visible = False : Date1.Visible = True
                    Date1.Value = Value_List.Text
                Else
                    List2.Visible = False : Date1.Visible = False : Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Table 109 offers only the two voucher kinds for NoInvE.
            Case 109
                If Field_List.Text = "NoInvE" Then
                    List2.Items.Add("Receipt Voucher")
                    List2.Items.Add("Payment Voucher")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Money" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        While GDR.Read = True
                            List2.Items.Add(GDR("Money"))
                        End While
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        While AccessDR.Read = True
                            List2.Items.Add(AccessDR("Money"))
                        End While
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        While MyDR.Read = True
                            List2.Items.Add(MyDR("Money"))
                        End While
                        MyDR.Close()
                    End If
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Or Field_List.Text = "Date" Then
                    List2.Visible = False : Text1.Visible = False : Date1.Visible = True
                    Date1.Value = Value_List.Text
                ElseIf Field_List.Text = "SsendE" Then
                    List2.Items.Add("Confirm")
                    List2.Items.Add("Draft")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                Else
                    List2.Visible = False : Date1.Visible = False : Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Tables 113 and 114 test field names without the E suffix (Srased, NoInv) and fill
            ' the Rmoney field's choices from the RMoney column of ACC_Y.
            Case 113, 114
                If Field_List.Text = "Rmoney" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        While GDR.Read = True
                            List2.Items.Add(GDR("RMoney"))
                        End While
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        While AccessDR.Read = True
                            List2.Items.Add(AccessDR("RMoney"))
                        End While
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        While MyDR.Read = True
                            List2.Items.Add(MyDR("RMoney"))
                        End While
                        MyDR.Close()
                    End If
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Srased" Then
                    List2.Items.Add("Debit")
                    List2.Items.Add("Credit")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoInv" Then
                    ' NoInv combines the voucher kinds and the stock document kinds in one list.
                    List2.Items.Add("Receipt Voucher")
                    List2.Items.Add("Payment Voucher")
                    List2.Items.Add("Sales")
                    List2.Items.Add("Returned Sales")
                    List2.Items.Add("Products Out")
                    List2.Items.Add("Returned Out")
                    List2.Items.Add("Products In")
                    List2.Items.Add("POS Cash")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Date" Then
                    List2.Visible = False : Text1.Visible = False : Date1.Visible = True
                    Date1.Value = Value_List.Text
                Else
                    List2.Visible = False : Date1.Visible = False : Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Table 116 follows the 103 layout and adds Stock, whose choices are the Name column
            ' of Stock_V.
            Case 116
                If Field_List.Text = "SGroup" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [Stock_W]"
                        GDR = GSQLCmd.ExecuteReader
                        While GDR.Read = True
                            List2.Items.Add(GDR("Name"))
                        End While
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [Stock_W]"
                        AccessDR = AccessCmd.ExecuteReader
                        While AccessDR.Read = True
                            List2.Items.Add(AccessDR("Name"))
                        End While
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM Stock_W"
                        MyDR = MySQLCmd.ExecuteReader
                        While MyDR.Read = True
                            List2.Items.Add(MyDR("Name"))
                        End While
                        MyDR.Close()
                    End If
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Stock" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [Stock_V]"
                        GDR = GSQLCmd.ExecuteReader
                        While GDR.Read = True
                            List2.Items.Add(GDR("Name"))
                        End While
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [Stock_V]"
                        AccessDR = AccessCmd.ExecuteReader
                        While AccessDR.Read = True
                            List2.Items.Add(AccessDR("Name"))
                        End While
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM Stock_V"
                        MyDR = MySQLCmd.ExecuteReader
                        While MyDR.Read = True
                            List2.Items.Add(MyDR("Name"))
                        End While
                        MyDR.Close()
                    End If
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Money" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        While GDR.Read = True
                            List2.Items.Add(GDR("Money"))
                        End While
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        While AccessDR.Read = True
                            List2.Items.Add(AccessDR("Money"))
                        End While
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        While MyDR.Read = True
                            List2.Items.Add(MyDR("Money"))
                        End While
                        MyDR.Close()
                    End If
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoPecE" Then
                    List2.Items.Add("Stock")
                    List2.Items.Add("Unstock")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoTKE" Then
                    List2.Items.Add("Last Cost Price")
                    List2.Items.Add("Maximum Cost Price")
                    List2.Items.Add("Average Cost")
                    List2.Items.Add("Minimum Cost Price")
                    List2.Items.Add("Fixed Cost Price")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Then
                    List2.Visible = False : Text1.Visible = False : Date1.Visible = True
                    Date1.Value = Value_List.Text
                ElseIf Field_List.Text = "SSelect" Then
                    List2.Items.Add("")
                    List2.Items.Add("X")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                Else
                    List2.Visible = False : Date1.Visible = False : Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Table 144 offers Rmoney from the RMoney column of ACC_Y and NoName as True or False
            ' text.
            Case 144
                If Field_List.Text = "Rmoney" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        While GDR.Read = True
                            List2.Items.Add(GDR("RMoney"))
                        End While
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        While AccessDR.Read = True
                            List2.Items.Add(AccessDR("RMoney"))
                        End While
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        While MyDR.Read = True
                            List2.Items.Add(MyDR("RMoney"))
                        End While
                        MyDR.Close()
                    End If
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoName" Then
                    ' These are offered as text; if NoName's type code is B, OK_Button_Click
                    ' converts the text with CBool, which accepts True and False.
                    List2.Items.Add("True")
                    List2.Items.Add("False")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                Else
                    List2.Visible = False : Date1.Visible = False : Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Table 118 lists item-processing document kinds for NoInvE.
            Case 118
                If Field_List.Text = "NoInvE" Then
                    List2.Items.Add("Collection Of Items")
                    List2.Items.Add("Dismantling Items")
                    List2.Items.Add("Correction Items")
                    List2.Items.Add("Produce Sample")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "SsendE" Then
                    List2.Items.Add("Confirm")
                    List2.Items.Add("Draft")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Or Field_List.Text = "Date" Then
                    List2.Visible = False : Text1.Visible = False : Date1.Visible = True
                    Date1.Value = Value_List.Text
                Else
                    List2.Visible = False : Date1.Visible = False : Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Tables 117, 120 and 123 only distinguish the SsendE status and the two date fields.
            Case 117, 120, 123
                If Field_List.Text = "SsendE" Then
                    List2.Items.Add("Confirm")
                    List2.Items.Add("Draft")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Or Field_List.Text = "Date" Then
                    List2.Visible = False : Text1.Visible = False : Date1.Visible = True
                    Date1.Value = Value_List.Text
                Else
                    List2.Visible = False : Date1.Visible = False : Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Table 122 chooses its NoInvE list by T_NumRec, adds Pay as Valid or InValid, offers
            ' payment terms and the full price list, and puts DueDate on the picker.
            Case 122
                If Field_List.Text = "Money" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        While GDR.Read = True
                            List2.Items.Add(GDR("Money"))
                        End While
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        While AccessDR.Read = True
                            List2.Items.Add(AccessDR("Money"))
                        End While
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        While MyDR.Read = True
                            List2.Items.Add(MyDR("Money"))
                        End While
                        MyDR.Close()
                    End If
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoInvE" And T_NumRec = 122 Then
                    List2.Items.Add("Draft Order")
                    List2.Items.Add("Return Draft")
                    List2.Items.Add("Quote")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoInvE" And T_NumRec = 139 Then
                    List2.Items.Add("Purchase Order")
                    List2.Items.Add("Purchase Quote")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Pay" Then
                    List2.Items.Add("Valid")
                    List2.Items.Add("InValid")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "TpayE" Then
                    List2.Items.Add("Cash")
                    List2.Items.Add("Weekly Pay")
                    List2.Items.Add("Advance Payment")
                    List2.Items.Add("By Credit")
                    List2.Items.Add("By Bill")
                    List2.Items.Add("Bill 28 Days")
                    List2.Items.Add("Bill 45 Days")
                    List2.Items.Add("Bill 60 Days")
                    List2.Items.Add("Bill 90 Days")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "TsaleE" Then
                    List2.Items.Add("Wholesale Price")
                    List2.Items.Add("Semi-Wholesale Price")
                    List2.Items.Add("Distributor Price")
                    List2.Items.Add("Export Price")
                    List2.Items.Add("Retail")
                    List2.Items.Add("Consumer Price")
                    List2.Items.Add("Last Price")
                    List2.Items.Add("Last Sale Price")
                    List2.Items.Add("Maximum Sale Price")
                    List2.Items.Add("Minimum Sale Price")
                    List2.Items.Add("Average Sale Price")
                    List2.Items.Add("Last Purchases Price")
                    List2.Items.Add("Last Cost Price")
                    List2.Items.Add("Maximum Cost Price")
                    List2.Items.Add("Average Cost")
                    List2.Items.Add("Minimum Cost Price")
                    List2.Items.Add("Fixed Cost Price")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Or Field_List.Text = "Date" Or Field_List.Text = "DueDate" Then
                    List2.Visible = False : Text1.Visible = False : Date1.Visible = True
                    Date1.Value = Value_List.Text
                Else
                    List2.Visible = False : Date1.Visible = False : Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Table 124's TsaleE list stops after Last Price, seven entries rather than the
            ' seventeen offered elsewhere.
            Case 124
                If Field_List.Text = "Money" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        While GDR.Read = True
                            List2.Items.Add(GDR("Money"))
                        End While
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        While AccessDR.Read = True
                            List2.Items.Add(AccessDR("Money"))
                        End While
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        While MyDR.Read = True
                            List2.Items.Add(MyDR("Money"))
                        End While
                        MyDR.Close()
                    End If
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "TsaleE" Then
                    List2.Items.Add("Wholesale Price")
                    List2.Items.Add("Semi-Wholesale Price")
                    List2.Items.Add("Distributor Price")
                    List2.Items.Add("Export Price")
                    List2.Items.Add("Retail")
                    List2.Items.Add("Consumer Price")
                    List2.Items.Add("Last Price")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "SsendE" Then
                    List2.Items.Add("Confirm")
                    List2.Items.Add("Draft")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Or Field_List.Text = "Date" Then
                    List2.Visible = False : Text1.Visible = False : Date1.Visible = True
                    Date1.Value = Value_List.Text
                Else
                    List2.Visible = False : Date1.Visible = False : Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Tables 126 to 131 accept both the E-suffixed and plain names for document kind and
            ' status, list twelve document kinds, and offer Gather as True or False.
            Case 126, 127, 128, 129, 130, 131
                If Field_List.Text = "Rmoney" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        While GDR.Read = True
                            List2.Items.Add(GDR("RMoney"))
                        End While
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        While AccessDR.Read = True
                            List2.Items.Add(AccessDR("RMoney"))
                        End While
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        While MyDR.Read = True
                            List2.Items.Add(MyDR("RMoney"))
                        End While
                        MyDR.Close()
                    End If
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoInvE" Or Field_List.Text = "NoInv" Then
                    List2.Items.Add("Sales")
                    List2.Items.Add("Returned Sales")
                    List2.Items.Add("Products Out")
                    List2.Items.Add("Returned Out")
                    List2.Items.Add("Products In")
                    List2.Items.Add("POS Cash")
                    List2.Items.Add("Collection Of Items")
                    List2.Items.Add("Dismantling Items")
                    List2.Items.Add("Correction Items")
                    List2.Items.Add("Transfers Of Items")
                    List2.Items.Add("Loading")
                    List2.Items.Add("Unloading")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Or Field_List.Text = "Date" Then
                    List2.Visible = False : Text1.Visible = False : Date1.Visible = True
                    Date1.Value = Value_List.Text
                ElseIf Field_List.Text = "SsendE" Or Field_List.Text = "Ssend" Then
                    List2.Items.Add("Confirm")
                    List2.Items.Add("Draft")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Gather" Then
                    List2.Items.Add("True")
                    List2.Items.Add("False")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                Else
                    List2.Visible = False : Date1.Visible = False : Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Table 150 uses table-qualified names: Employee.UserName gets team choices,
            ' ACC_B.Addr1 reads names from Stock_V, and three Employee date fields use the picker.
            Case 150
                If Field_List.Text = "Employee.UserName" Then
                    List2.Items.Add("")
                    List2.Items.Add("Retail Team")
                    List2.Items.Add("Wholesale Team")
                    List2.Items.Add("Top Customers")
                    List2.Items.Add("Promotion Team")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "ACC_B.Addr1" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [Stock_V]"
                        GDR = GSQLCmd.ExecuteReader
                        While GDR.Read = True
                            List2.Items.Add(GDR("Name"))
                        End While
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [Stock_V]"
                        AccessDR = AccessCmd.ExecuteReader
                        While AccessDR.Read = True
                            List2.Items.Add(AccessDR("Name"))
                        End While
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM Stock_V"
                        MyDR = MySQLCmd.ExecuteReader
                        While MyDR.Read = True
                            List2.Items.Add(MyDR("Name"))
                        End While
                        MyDR.Close()
                    End If
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Employee.LastDate" Or Field_List.Text = "Employee.JoiningDate" Or Field_List.Text = "Employee.LeavingDate" Then
                    List2.Visible = False : Text1.Visible = False : Date1.Visible = True
                    Date1.Value = Value_List.Text
                ElseIf Field_List.Text = "ACC_B.Sselect" Then
                    List2.Items.Add("")
                    List2.Items.Add("X")
                    Text1.Visible = False : Date1.Visible = False : List2.Visible = True
                    List2.Text = Value_List.Text
                Else
                    List2.Visible = False : Date1.Visible = False : Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Table 151 only distinguishes its two date fields.
            Case 151
                If Field_List.Text = "LastDate" Or Field_List.Text = "Date" Then
                    List2.Visible = False : Text1.Visible = False : Date1.Visible = True
                    Date1.Value = Value_List.Text
                Else
                    List2.Visible = False : Date1.Visible = False : Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Any other table number always gets the free-text box.
            Case Else
                List2.Visible = False : Date1.Visible = False : Text1.Visible = True
                Text1.Text = Value_List.Text
        End Select
    End Sub


    ''' <summary>
    ''' Resets the dialog and loads one entry per field registered for T_NumRec in the List table,
    ''' ordered by Serial_Number, into List1 and the four parallel lists, giving each field a
    ''' default value by type code and the equality operator.
    ''' </summary>
    Private Sub FrmFilterE_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error Resume Next
        ' PassGo starts False here, so closing by Cancel or the window's close box leaves it
        ' False; only OK_Button_Click sets it True.
        List1.Items.Clear() : Text1.Clear() : PassGo = False
        ' All five lists are cleared together so a reopened form cannot leave them with different
        ' lengths, which would break the shared index.
        Field_List.Items.Clear() : Types_List.Items.Clear()
        Value_List.Items.Clear() : Equality_List.Items.Clear()
        If DatabaseType = DBType.SqlServer Then
            ' T_NumRec is concatenated into the query text as a number; SQL Server and Access use
            ' bracketed names while the MySQL text below omits the brackets.
            GSQLCmd.CommandText = "SELECT * FROM [List] Where [Table_Number] = " & T_NumRec & " Order By [Serial_Number]"
            GDR = GSQLCmd.ExecuteReader
            While GDR.Read = True
                ' Adding with False puts the caption in List1 unticked; only ticked rows reach the
                ' filter.
                List1.Items.Add(GDR("Field_Caption2"), False)
                Field_List.Items.Add(GDR("Field_Name"))
                Types_List.Items.Add(GDR("Field_Type"))
                ' Defaults by type code, the same in each dialect branch: N gets 0, B gets True, D
                ' gets today's date at midnight, and any other code gets an empty string.
                If GDR("Field_Type") = "N" Then
                    Value_List.Items.Add("0")
                ElseIf GDR("Field_Type") = "B" Then
                    Value_List.Items.Add("True")
                ElseIf GDR("Field_Type") = "D" Then
                    Value_List.Items.Add(Now.Date)
                Else : Value_List.Items.Add("")
                End If
                ' Every field starts with the equality operator text, which must equal one of the
                ' Case labels in OK_Button_Click to produce an operator.
                Equality_List.Items.Add("equality =")
            End While
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM [List] Where [Table_Number] = " & T_NumRec & " Order By [Serial_Number]"
            AccessDR = AccessCmd.ExecuteReader
            While AccessDR.Read = True
                List1.Items.Add(AccessDR("Field_Caption2"), False)
                Field_List.Items.Add(AccessDR("Field_Name"))
                Types_List.Items.Add(AccessDR("Field_Type"))
                If AccessDR("Field_Type") = "N" Then
                    Value_List.Items.Add("0")
                ElseIf AccessDR("Field_Type") = "B" Then
                    Value_List.Items.Add("True")
                ElseIf AccessDR("Field_Type") = "D" Then
                    Value_List.Items.Add(Now.Date)
                Else : Value_List.Items.Add("")
                End If
                Equality_List.Items.Add("equality =")
            End While
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM List Where Table_Number = " & T_NumRec & " Order By Serial_Number"
            MyDR = MySQLCmd.ExecuteReader
            While MyDR.Read = True
                List1.Items.Add(MyDR("Field_Caption2"), False)
                Field_List.Items.Add(MyDR("Field_Name"))
                Types_List.Items.Add(MyDR("Field_Type"))
                If MyDR("Field_Type") = "N" Then
                    Value_List.Items.Add("0")
                ElseIf MyDR("Field_Type") = "B" Then
                    Value_List.Items.Add("True")
                ElseIf MyDR("Field_Type") = "D" Then
                    Value_List.Items.Add(Now.Date)
                Else : Value_List.Items.Add("")
                End If
                Equality_List.Items.Add("equality =")
            End While
            MyDR.Close()
        End If
        ' Selecting the first row raises List1_SelectedIndexChanged, which moves the parallel
        ' lists and shows the first field's editor; with no rows the assignment fails, the error
        ' is skipped and the editors stay as they were.
        List1.SelectedIndex = 0
        ' Repeats the default operator text in ComboBox1; it is the same value every row starts
        ' with.
        ComboBox1.Text = "equality ="
    End Sub

    ''' <summary>
    ''' Moves all four parallel lists to the selected row, rebuilds the operator choices for that
    ''' field's type, restores the row's saved operator and shows its value editor. Order matters:
    ''' Equality_List and Value_List must be on the new row before their Text is read here and
    ''' inside Read_List2.
    ''' </summary>
    Private Sub List1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles List1.SelectedIndexChanged
        On Error Resume Next
        Types_List.SelectedIndex = List1.SelectedIndex
        Field_List.SelectedIndex = List1.SelectedIndex
        Value_List.SelectedIndex = List1.SelectedIndex
        Equality_List.SelectedIndex = List1.SelectedIndex

        ' Every type gets equality and inequality; N and S also get the four ordering comparisons
        ' and only S gets Like, so a D field, for example, offers just = and <>.
        ComboBox1.Items.Clear()
        ComboBox1.Items.Add("equality =")
        ComboBox1.Items.Add("not equality <>")
        If Types_List.Items.Item(List1.SelectedIndex) = "N" Or Types_List.Items.Item(List1.SelectedIndex) = "S" Then
            ComboBox1.Items.Add("bigger than >")
            ComboBox1.Items.Add("smaller than <")
            ComboBox1.Items.Add("bigger than or equality >=")
            ComboBox1.Items.Add("smaller than or equality <=")
        End If
        If Types_List.Items.Item(List1.SelectedIndex) = "S" Then ComboBox1.Items.Add("Like")
        ' Restores this row's saved operator; if that text matches an item, a resulting selection
        ' change writes the same text back through ComboBox1_SelectedIndexChanged.
        ComboBox1.Text = Equality_List.Text

        Read_List2(List1.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Stores the chosen List2 text as the current row's value; with no row selected the index is
    ''' -1 and the failing assignment is skipped.
    ''' </summary>
    Private Sub List2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles List2.SelectedIndexChanged
        On Error Resume Next
        Value_List.Items.Item(List1.SelectedIndex) = List2.Text
    End Sub

    ''' <summary>
    ''' Stores the picked date as a Date object rather than text; OK_Button_Click converts it back
    ''' with CDate and formats it with R_Date.
    ''' </summary>
    Private Sub Date1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Date1.ValueChanged
        On Error Resume Next
        Value_List.Items.Item(List1.SelectedIndex) = Date1.Value
    End Sub

    ''' <summary>
    ''' Stores the text after every keystroke, so the value is current even when the user clicks OK
    ''' without leaving the box.
    ''' </summary>
    Private Sub Text1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text1.TextChanged
        On Error Resume Next
        Value_List.Items.Item(List1.SelectedIndex) = Text1.Text
    End Sub

    ''' <summary>
    ''' Saves the operator text for the current row whenever ComboBox1's selection changes; it is
    ''' read back in List1_SelectedIndexChanged and by the operator Select Case in OK_Button_Click.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        On Error Resume Next
        Equality_List.Items.Item(List1.SelectedIndex) = ComboBox1.Text
    End Sub

    ''' <summary>
    ''' Builds SFilter by walking List1 in order and, for each ticked row, appending And, a field
    ''' expression, an operator and a formatted value. The field expression is usually the bracketed
    ''' field name, but for some table numbers computed or aggregate fields are replaced by the SQL
    ''' that produces them, with dialect variants chosen by DatabaseType. There is no On Error
    ''' Resume Next here, so a conversion failure such as CDate on text that is not a date raises an
    ''' exception.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' SFilter is reset so each OK starts from an empty condition, and PassGo is set before the
        ' loop, so it is True even when no row is ticked and SFilter stays empty.
        Dim Value As String = "" : SFilter = "" : PassGo = True
        For I As Integer = 0 To List1.Items.Count - 1
            If List1.GetItemChecked(I) = True Then
                ' Balance is not read as a column but computed as SolNet minus SolPay, so with
                ' SolNet 500 and SolPay 350 a row passes Balance > 100 because 150 > 100.
                If (T_NumRec = 106 Or T_NumRec = 107 Or T_NumRec = 108 Or T_NumRec = 110 Or T_NumRec = 111 Or T_NumRec = 124 Or T_NumRec = 138) And Field_List.Items(I) = "Balance" Then
                    SFilter += " And ([SolNet] - [SolPay])"

                ElseIf (T_NumRec = 106 Or T_NumRec = 107 Or T_NumRec = 108 Or T_NumRec = 110 Or T_NumRec = 111 Or T_NumRec = 122 Or T_NumRec = 139 Or T_NumRec = 138) And Field_List.Items(I) = "DueDate" Then
                    ' DueDate is computed as Date plus PayTime days using each dialect's date
                    ' function; a row with PayTime 30 is compared on the day 30 days after its
                    ' Date.
                    If DatabaseType = DBType.SqlServer Then
                        SFilter += "And DateAdd(Day, [PayTime], [Date])"
                    ElseIf DatabaseType = DBType.Access Then
                        SFilter += "And DateAdd('d', [PayTime], [Date])"
                    ElseIf DatabaseType = DBType.MySQL Then
                        SFilter += "And Date_Add([Date], INTERVAL + [PayTime] DAY)"
                    End If

                ElseIf T_NumRec = 124 And Field_List.Items(I) = "Credit" Then
                    ' For table 124, Credit is SolPay minus Payment, so SolPay 400 with Payment
                    ' 150 compares 250.
                    SFilter += " And ([SolPay] - [Payment])"

                ElseIf (T_NumRec = 127 Or T_NumRec = 128) And Field_List.Items(I) = "SQtyIn" Then
                    ' For tables 127 and 128 these S-prefixed fields are totals, so the field is
                    ' replaced by Sum of the underlying column and the condition compares the
                    ' aggregate rather than each row.
                    SFilter += " And Sum([QtyIn])"

                ElseIf (T_NumRec = 127 Or T_NumRec = 128) And Field_List.Items(I) = "SQtyOut" Then
                    SFilter += " And Sum([QtyOut])"

                ElseIf (T_NumRec = 127 Or T_NumRec = 128) And Field_List.Items(I) = "STVAT" Then
                    SFilter += " And Sum([TVAT])"

                ElseIf (T_NumRec = 127 Or T_NumRec = 128) And Field_List.Items(I) = "SGG_Total" Then
                    SFilter += " And Sum([GG_Total])"

                ElseIf (T_NumRec = 127 Or T_NumRec = 128) And Field_List.Items(I) = "SG_SolRet" Then
                    SFilter += " And Sum([G_SolRet])"
                ElseIf (T_NumRec = 132 Or T_NumRec = 133 Or T_NumRec = 134 Or T_NumRec = 140) And Field_List.Items(I) = "QtyNow" Then
                    ' QtyNow is the summed difference of incoming and outgoing quantity; two rows
                    ' with QtyIn 10 and 0 and QtyOut 0 and 4 give 6.
                    SFilter += " And Sum([QtyIn] - [QtyOut])"

                ElseIf (T_NumRec = 132 Or T_NumRec = 133 Or T_NumRec = 134 Or T_NumRec = 140) And Field_List.Items(I) = "SG_SolRet" Then
                    ' Users_Check(33) chooses whether amounts are multiplied or divided by SolM;
                    ' with G_SolRet 200 and SolM 4 a row contributes 800 in the first case and 50
                    ' in the second. The same switch recurs in every SolM branch below.
                    If Users_Check(33) Then
                        SFilter += " And Sum([G_SolRet] * [SolM])"
                    Else
                        SFilter += " And Sum([G_SolRet] / [SolM])"
                    End If
                ElseIf (T_NumRec = 132 Or T_NumRec = 133 Or T_NumRec = 134 Or T_NumRec = 140) And DatabaseType = DBType.Access And Field_List.Items(I) = "SQtyIn" Then
                    ' Access variants use IIf where the SQL Server and MySQL variants use CASE.
                    ' Rows whose NoInv equals the quoted literal are excluded, and only rows with
                    ' QtyOut 0 add their QtyIn.
                    SFilter += " And Sum(IIf([NoInv] <> 'أول المدة' And [QtyOut] = 0, [QtyIn], 0))"
                ElseIf (T_NumRec = 132 Or T_NumRec = 133 Or T_NumRec = 134 Or T_NumRec = 140) And DatabaseType = DBType.Access And Field_List.Items(I) = "SQtyOut" Then
                    ' Mirror of SQtyIn: only rows with QtyIn 0 and a NoInv other than the literal
                    ' add their QtyOut.
                    SFilter += " And Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, [QtyOut], 0))"
                ElseIf (T_NumRec = 132 Or T_NumRec = 133 Or T_NumRec = 134 Or T_NumRec = 140) And DatabaseType = DBType.Access And Field_List.Items(I) = "SumIn1" Then
                    ' SumIn1 sums scaled GG_Total over the rows that SQtyIn counts.
                    If Users_Check(33) Then
                        SFilter += " And Sum(IIf([NoInv] <> 'أول المدة' And [QtyOut] = 0, [GG_Total] * [SolM], 0))"
                    Else
                        SFilter += " And Sum(IIf([NoInv] <> 'أول المدة' And [QtyOut] = 0, [GG_Total] / [SolM], 0))"
                    End If
                ElseIf (T_NumRec = 132 Or T_NumRec = 133 Or T_NumRec = 134 Or T_NumRec = 140) And DatabaseType = DBType.Access And Field_List.Items(I) = "SumIn2" Then
                    ' SumIn2 takes rows with QtyIn 0, CodeInv not 7 and NoInv other than the
                    ' literal, and sums GG_Total minus G_SolRet, both scaled by SolM; GG_Total 120
                    ' and G_SolRet 20 with SolM 1 add 100.
                    If Users_Check(33) Then
                        SFilter += " And Sum(IIf([NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0, ([GG_Total] * [SolM]) - ([G_SolRet] * [SolM]), 0))"
                    Else
                        SFilter += " And Sum(IIf([NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0, ([GG_Total] / [SolM]) - ([G_SolRet] / [SolM]), 0))"
                    End If
                ElseIf (T_NumRec = 132 Or T_NumRec = 133 Or T_NumRec = 134 Or T_NumRec = 140) And DatabaseType = DBType.Access And Field_List.Items(I) = "SumIn3" Then
                    ' SumIn3 adds three terms per row: scaled GG_Total for rows whose NoInv equals
                    ' the literal, plus scaled GG_Total for other rows with QtyOut 0 and CodeInv
                    ' not 7, minus scaled GG_Total less G_SolRet for other rows with QtyIn 0 and
                    ' CodeInv not 7. With SolM 1, rows of 100 (literal), 50 (QtyOut 0) and 30 with
                    ' G_SolRet 10 (QtyIn 0) give 100 + 50 - 20 = 130.
                    If Users_Check(33) Then
                        SFilter += " And Sum(IIf([NoInv] = 'أول المدة', [GG_Total] * [SolM], 0) + IIf([NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyOut] = 0, [GG_Total] * [SolM], 0) - IIf([NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0, ([GG_Total] * [SolM]) - ([G_SolRet] * [SolM]), 0))"
                    Else
                        SFilter += " And Sum(IIf([NoInv] = 'أول المدة', [GG_Total] / [SolM], 0) + IIf([NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyOut] = 0, [GG_Total] / [SolM], 0) - IIf([NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0, ([GG_Total] / [SolM]) - ([G_SolRet] / [SolM]), 0))"
                    End If
                ElseIf (T_NumRec = 132 Or T_NumRec = 133 Or T_NumRec = 134 Or T_NumRec = 140) And DatabaseType = DBType.Access And Field_List.Items(I) = "SumOut" Then
                    ' SumOut is the scaled GG_Total of rows with QtyIn 0 and CodeInv not 7,
                    ' without subtracting G_SolRet as SumIn2 does.
                    If Users_Check(33) Then
                        SFilter += " And Sum(IIf([NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0, [GG_Total] * [SolM], 0))"
                    Else
                        SFilter += " And Sum(IIf([NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0, [GG_Total] / [SolM], 0))"
                    End If

                ElseIf (T_NumRec = 132 Or T_NumRec = 133 Or T_NumRec = 134 Or T_NumRec = 140) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(I) = "Fqty" Then
                    ' Fqty and SFQty only have SQL Server and MySQL branches; on Access they reach
                    ' the final Else and are used as plain bracketed column names. Fqty sums QtyIn
                    ' of rows whose NoInv equals the literal.
                    SFilter += " And Sum(CASE WHEN [NoInv] = 'أول المدة' THEN [QtyIn] ELSE 0 END)"
                ElseIf (T_NumRec = 132 Or T_NumRec = 133 Or T_NumRec = 134 Or T_NumRec = 140) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(I) = "SQtyIn" Then
                    SFilter += " And Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyOut] = 0 THEN [QtyIn] ELSE 0 END)"
                ElseIf (T_NumRec = 132 Or T_NumRec = 133 Or T_NumRec = 134 Or T_NumRec = 140) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(I) = "SQtyOut" Then
                    SFilter += " And Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN [QtyOut] ELSE 0 END)"
                ElseIf (T_NumRec = 132 Or T_NumRec = 133 Or T_NumRec = 134 Or T_NumRec = 140) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(I) = "SFQty" Then
                    ' SFQty is the scaled GG_Total of the same rows that Fqty counts.
                    If Users_Check(33) Then
                        SFilter += " And Sum(CASE WHEN [NoInv] = 'أول المدة' THEN [GG_Total] * [SolM] ELSE 0 END)"
                    Else
                        SFilter += " And Sum(CASE WHEN [NoInv] = 'أول المدة' THEN [GG_Total] / [SolM] ELSE 0 END)"
                    End If
                ElseIf (T_NumRec = 132 Or T_NumRec = 133 Or T_NumRec = 134 Or T_NumRec = 140) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(I) = "SumIn1" Then
                    If Users_Check(33) Then
                        SFilter += " And Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyOut] = 0 THEN [GG_Total] * [SolM] ELSE 0 END)"
                    Else
                        SFilter += " And Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyOut] = 0 THEN [GG_Total] / [SolM] ELSE 0 END)"
                    End If
                ElseIf (T_NumRec = 132 Or T_NumRec = 133 Or T_NumRec = 134 Or T_NumRec = 140) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(I) = "SumIn2" Then
                    If Users_Check(33) Then
                        SFilter += " And Sum(CASE WHEN [NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0 THEN ([GG_Total] * [SolM]) - ([G_SolRet] * [SolM]) ELSE 0 END)"
                    Else
                        SFilter += " And Sum(CASE WHEN [NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0 THEN ([GG_Total] / [SolM]) - ([G_SolRet] / [SolM]) ELSE 0 END)"
                    End If
                ElseIf (T_NumRec = 132 Or T_NumRec = 133 Or T_NumRec = 134 Or T_NumRec = 140) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(I) = "SumIn3" Then
                    If Users_Check(33) Then
                        SFilter += " And Sum(CASE WHEN [NoInv] = 'أول المدة' THEN [GG_Total] * [SolM] ELSE 0 END + CASE WHEN [NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyOut] = 0 THEN [GG_Total] * [SolM] ELSE 0 END - CASE WHEN [NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0 THEN ([GG_Total] * [SolM]) - ([G_SolRet] * [SolM]) ELSE 0 END)"
                    Else
                        SFilter += " And Sum(CASE WHEN [NoInv] = 'أول المدة' THEN [GG_Total] / [SolM] ELSE 0 END + CASE WHEN [NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyOut] = 0 THEN [GG_Total] / [SolM] ELSE 0 END - CASE WHEN [NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0 THEN ([GG_Total] / [SolM]) - ([G_SolRet] / [SolM]) ELSE 0 END)"
                    End If
                ElseIf (T_NumRec = 132 Or T_NumRec = 133 Or T_NumRec = 134 Or T_NumRec = 140) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(I) = "SumOut" Then
                    If Users_Check(33) Then
                        SFilter += " And Sum(CASE WHEN [NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0 THEN [GG_Total] * [SolM] ELSE 0 END)"
                    Else
                        SFilter += " And Sum(CASE WHEN [NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0 THEN [GG_Total] / [SolM] ELSE 0 END)"
                    End If
                ElseIf (T_NumRec = 136 Or T_NumRec = 115) And Field_List.Items(I) = "SSolRet" Then
                    ' For tables 136 and 115, SSolRet is the summed SolRet scaled by SolM.
                    If Users_Check(33) Then
                        SFilter += " And Sum([SolRet] * [SolM])"
                    Else
                        SFilter += " And Sum([SolRet] / [SolM])"
                    End If
                ElseIf (T_NumRec = 136 Or T_NumRec = 115) And DatabaseType = DBType.Access And Field_List.Items(I) = "Maden" Then
                    If Users_Check(33) Then
                        ' Maden sums SolNet with a sign: rows whose NoInv is one of the two quoted
                        ' literals count negative, others positive, then the SolM scaling applies;
                        ' SolNet 100 with SolM 2 contributes -200 when multiplying or -50 when
                        ' dividing for such a row.
                        SFilter += " And Sum([SolNet] * (IIf([NoInv] = 'مر.مبيعات' Or [NoInv] = 'مر.إخراج', -1, 1)) * [SolM])"
                    Else
                        SFilter += " And Sum([SolNet] * (IIf([NoInv] = 'مر.مبيعات' Or [NoInv] = 'مر.إخراج', -1, 1)) / [SolM])"
                    End If
                ElseIf (T_NumRec = 136 Or T_NumRec = 115) And DatabaseType = DBType.Access And Field_List.Items(I) = "Daen" Then
                    If Users_Check(33) Then
                        ' Daen applies the same sign rule and SolM scaling to SolPay.
                        SFilter += " And Sum([SolPay] * (IIf([NoInv] = 'مر.مبيعات' Or [NoInv] = 'مر.إخراج', -1, 1)) * [SolM])"
                    Else
                        SFilter += " And Sum([SolPay] * (IIf([NoInv] = 'مر.مبيعات' Or [NoInv] = 'مر.إخراج', -1, 1)) / [SolM])"
                    End If
                ElseIf (T_NumRec = 136 Or T_NumRec = 115) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(I) = "Maden" Then
                    If Users_Check(33) Then
                        ' The SQL Server and MySQL form qualifies the column as Stock_F.NoInv and
                        ' tests both literals with IN, equivalent to the two Or comparisons in the
                        ' Access IIf.
                        SFilter += " And Sum([SolNet] * (CASE WHEN Stock_F.NoInv IN ('مر.مبيعات','مر.إخراج') THEN -1 ELSE 1 END) * [SolM])"
                    Else
                        SFilter += " And Sum([SolNet] * (CASE WHEN Stock_F.NoInv IN ('مر.مبيعات','مر.إخراج') THEN -1 ELSE 1 END) / [SolM])"
                    End If
                ElseIf (T_NumRec = 136 Or T_NumRec = 115) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(I) = "Daen" Then
                    If Users_Check(33) Then
                        SFilter += " And Sum([SolPay] * (CASE WHEN Stock_F.NoInv IN ('مر.مبيعات','مر.إخراج') THEN -1 ELSE 1 END) * [SolM])"
                    Else
                        SFilter += " And Sum([SolPay] * (CASE WHEN Stock_F.NoInv IN ('مر.مبيعات','مر.إخراج') THEN -1 ELSE 1 END) / [SolM])"
                    End If
                ElseIf T_NumRec = 140 And Field_List.Items(I) = "Cnumber" Then
                    ' For table 140, Cnumber is a count of Number values.
                    SFilter += " And Count([Number])"

                ElseIf T_NumRec = 141 And DatabaseType = DBType.Access And Field_List.Items(I) = "Discount" And Checks(25) Then
                    ' For table 141, Discount is Rased times PayPer percent when Bak is zero or
                    ' more; when Bak is negative the absolute percentage is used and Checks(25)
                    ' adds the absolute Bak. Rased 500, PayPer 10 and Bak -20 give 70 with
                    ' Checks(25) and 50 without.
                    SFilter += " And IIf([Bak] >= 0, [Rased] * [PayPer] / 100, ABS([Rased] * [PayPer] / 100) + ABS(Bak))"
                ElseIf T_NumRec = 141 And DatabaseType = DBType.Access And Field_List.Items(I) = "Discount" And Not Checks(25) Then
                    SFilter += " And IIf([Bak] >= 0, [Rased] * [PayPer] / 100, ABS([Rased] * [PayPer] / 100))"
                ElseIf T_NumRec = 141 And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(I) = "Discount" And Checks(25) Then
                    SFilter += " And CASE WHEN [Bak] >= 0 THEN [Rased] * [PayPer] / 100 ELSE ABS([Rased] * [PayPer] / 100) + ABS(Bak) END"
                ElseIf T_NumRec = 141 And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(I) = "Discount" And Not Checks(25) Then
                    SFilter += " And CASE WHEN [Bak] >= 0 THEN [Rased] * [PayPer] / 100 ELSE ABS([Rased] * [PayPer] / 100) END"
                ElseIf T_NumRec = 142 And DatabaseType = DBType.Access And Field_List.Items(I) = "Discount" Then
                    ' For table 142, Discount is Rased less STable2.SPayment when that payment is
                    ' below Rased, otherwise Rased; Rased 300 gives 200 for SPayment 100 and 300
                    ' for SPayment 400.
                    SFilter += " And IIf(STable2.SPayment < [Rased], [Rased] - STable2.SPayment, [Rased])"
                ElseIf T_NumRec = 142 And Not DatabaseType = DBType.Access And Field_List.Items(I) = "Discount" Then
                    SFilter += " And CASE WHEN STable2.SPayment < [Rased] THEN [Rased] - STable2.SPayment ELSE [Rased] END"

                ElseIf T_NumRec = 104 Or T_NumRec = 150 Then
                    ' Tables 104 and 150 store qualified names such as ACC_K.Fdate, so they are
                    ' inserted as is; bracketing the whole text would turn it into a single name.
                    SFilter = SFilter & " And " & Field_List.Items(I)
                Else
                    ' Default: the field name in brackets, which SQL Server and Access accept even
                    ' for names containing spaces or reserved words.
                    SFilter = SFilter & " And [" & Field_List.Items(I) & "]"
                End If

                ' Value formatting follows the type code; N, D and B are tested before Like, so
                ' Like only changes the formatting of other codes. Val keeps the leading number,
                ' so 12abc becomes 12 and an empty value becomes 0.
                If Types_List.Items(I) = "N" Then
                    Value = Val(Value_List.Items(I))
                ElseIf Types_List.Items(I) = "D" And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) Then
                    ' Dates are formatted with the shared R_Date pattern and wrapped in quotes for
                    ' SQL Server and MySQL or in # delimiters for Access.
                    Value = "'" + Format(CDate(Value_List.Items(I)), R_Date) + "'"
                ElseIf Types_List.Items(I) = "D" And DatabaseType = DBType.Access Then
                    Value = "#" + Format(CDate(Value_List.Items(I)), R_Date) + "#"
                ElseIf Types_List.Items(I) = "B" And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) Then
                    ' CBool accepts True or False text and CStr turns it back into True or False;
                    ' SQL Server and MySQL receive it quoted, Access without quotes.
                    Value = "'" + CStr(CBool(Value_List.Items(I))) + "'"
                ElseIf Types_List.Items(I) = "B" And DatabaseType = DBType.Access Then
                    Value = CStr(CBool(Value_List.Items(I)))
                ElseIf Equality_List.Items(I) = "Like" Then
                    ' Like wraps the value in % on both sides for a contains match, and each
                    ' single quote is doubled so it stays inside the literal, turning it's into
                    ' '%it''s%'.
                    Value = "'%" & Replace(Value_List.Items(I) & "", "'", "''") & "%'"
                Else
                    ' Any other type code is compared as quoted text with quotes doubled the same
                    ' way; an empty value compares to ''.
                    Value = "'" & Replace(Value_List.Items(I) & "", "'", "''") & "'"
                End If
                ' Maps the operator text saved by ComboBox1_SelectedIndexChanged to its SQL
                ' symbol; text matching none of these seven labels appends no operator or value.
                Select Case Equality_List.Items(I)
                    Case "equality =" : SFilter += " = " + Value
                    Case "not equality <>" : SFilter += " <> " + Value
                    Case "bigger than >" : SFilter += " > " + Value
                    Case "smaller than <" : SFilter += " < " + Value
                    Case "bigger than or equality >=" : SFilter += " >= " + Value
                    Case "smaller than or equality <=" : SFilter += " <= " + Value
                    Case "Like" : SFilter += " Like " + Value
                End Select
            End If
        Next
        ' For MySQL, the whole condition, built with bracketed names, is passed once through
        ' Replace_MySql after every row is appended.
        If DatabaseType = DBType.MySQL Then SFilter = Replace_MySql(SFilter)
        ' Closing leaves SFilter and PassGo set in the shared state for the code that opened the
        ' form.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without touching SFilter; PassGo keeps the False set in FrmFilterE_Load.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' For numeric fields only backspace (8), minus (45), period (46) and the digits 0 to 9 (48 to
    ''' 57) are let through, the characters Val in OK_Button_Click reads; for every other type only
    ''' the single quote is blocked.
    ''' </summary>
    Private Sub Text1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Text1.KeyPress
        If Types_List.Items.Item(List1.SelectedIndex) = "N" Then
            e.Handled = Not ((Asc(e.KeyChar) = 8) Or _
                             (Asc(e.KeyChar) = 45) Or _
                             (Asc(e.KeyChar) = 46) Or _
                             ((Asc(e.KeyChar) >= 48) And (Asc(e.KeyChar) <= 57)))
        Else
            ' Quotes that still reach the stored value are doubled by OK_Button_Click when it
            ' quotes the text.
            If CStr(e.KeyChar) = "'" Then e.Handled = True
        End If
    End Sub

End Class
