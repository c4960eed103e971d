Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports System.Data.SQLite


''' <summary>
''' Each instance is a filter dialog for the report chosen by the shared T_NumRec. Load reads that
''' report's field rows into List1 and the four hidden lists. Selecting a row shows one value editor
''' and an operator list. The editors write their values back into the hidden lists. OK walks the
''' checked rows, builds one And-joined condition into the shared SFilter and sets PassGo. Load and
''' Read_List2 share the commands GSQLCmd, AccessCmd and MySQLCmd and their readers, so every reader
''' they open is closed before the next query runs.
''' </summary>
Public Class FrmFilterA
    ''' <summary>
    ''' These four hidden list boxes act as parallel arrays beside List1. Row i of each holds the
    ''' field name, its type code (N, S, D, B), the current value and the operator caption for List1
    ''' row i. Every add and every index must keep all five in the same order and count, because
    ''' everything else looks them up by List1.SelectedIndex.
    ''' </summary>
    Dim Types_List, Value_List, Field_List, Equality_List As New ListBox
    ''' <summary>
    ''' This chooses the value editor for the current row: List2 for fields with a fixed or
    ''' looked-up set of values, Date1 for date fields, and Text1 otherwise. The three share one
    ''' position on the form, so exactly one is left visible. The choice depends on both the report
    ''' number T_NumRec and the field name.
    ''' </summary>
    Private Sub Read_List2(ByVal i As Byte)
        ' Under On Error Resume Next, a value that does not convert, such as text assigned to
        ' Date1.Value, is skipped and the picker keeps its previous date.
        On Error Resume Next
        ' List2 is cleared first so items from the previous field never mix into this one. The
        ' Date1 and Text1 branches leave it empty and hidden.
        List2.Items.Clear()
        ' The outer choice is the report number and the inner one is the exact field name from
        ' Field_List.Text, which is the row List1 last pointed the hidden lists at. A field name
        ' handled in one report's block has no effect in another. For example, Kind gets a List2
        ' only under report 2, and any other report sends it to Text1. A report number with no
        ' Case of its own, such as 5, reaches Case Else.
        Select Case T_NumRec
            Case 1
                ' Srased offers two fixed captions, and the same pair appears under reports 2, 13
                ' and 14. The chosen caption is stored as text, and OK quotes it unless the row's
                ' type is N, D or B.
                If Field_List.Text = "Srased" Then
                    List2.Items.Add("مدين")
                    List2.Items.Add("دائن")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    ' Setting Text selects the item whose text matches exactly, restoring the
                    ' saved choice. With no match, nothing is selected.
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Money" Then
                    ' The Money choices come from the database rather than a fixed list. If
                    ' DatabaseType matches none of the three branches, no query runs. List2 is
                    ' still shown, but it stays empty, so no stored value can be reselected.
                    If DatabaseType = DBType.SqlServer Then
                        ' Every row of ACC_Y adds one item in reader order, with no
                        ' de-duplication. With repeated values, List2.Text picks the first equal
                        ' item.
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        ' SELECT * returns every column, but only Money is read. A table without a
                        ' Money column makes each Item call fail. On Error Resume Next then skips
                        ' the whole Add statement, so nothing is added for that row.
                        GDR = GSQLCmd.ExecuteReader
                        Do While GDR.Read
                            ' Item returns an Object, so List2 displays its string form.
                            ' List2.Text later compares the stored value against that displayed
                            ' text.
                            List2.Items.Add(GDR.Item("Money"))
                        Loop
                        ' The reader is closed before leaving so the shared command is free for
                        ' the next ExecuteReader.
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        ' The Access branch sends the same bracketed SQL through the OLE DB
                        ' command and reader. Only the reader type differs from the SQL Server
                        ' branch.
                        AccessDR = AccessCmd.ExecuteReader
                        Do While AccessDR.Read
                            List2.Items.Add(AccessDR.Item("Money"))
                        Loop
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        ' The MySQL branch names the table without brackets, since MySQL does not
                        ' accept [ ] quoting.
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        ' Comparing Read to True is the same test as the bare Read calls in the
                        ' other two branches.
                        Do While MyDR.Read = True
                            List2.Items.Add(MyDR.Item("Money"))
                        Loop
                        MyDR.Close()
                    End If
                    ' Hiding the other two editors leaves their contents as they were. Only the
                    ' editor made visible is refreshed from Value_List.
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    ' List2.Text is assigned after the items exist so that the saved value can be
                    ' found. When a match changes the selection, List2_SelectedIndexChanged runs
                    ' and writes the same text back into Value_List. With no match, the stored
                    ' value stays unchanged even though nothing is highlighted.
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Tsale" Then
                    ' These seventeen Tsale captions, in this order, also appear under reports 2
                    ' and 22 and the group of reports 6 to 39. Report 24 uses a shorter list. The
                    ' caption text itself is the value OK places in the filter.
                    List2.Items.Add("جملة")
                    List2.Items.Add("نصف جملة")
                    List2.Items.Add("موزع")
                    List2.Items.Add("تصدير")
                    List2.Items.Add("مفرق")
                    List2.Items.Add("المستهلك")
                    List2.Items.Add("آخر سعر")
                    List2.Items.Add("آخر سعر مبيع")
                    List2.Items.Add("أعلى سعر مبيع")
                    List2.Items.Add("أدنى سعر مبيع")
                    List2.Items.Add("وسطي سعر المبيع")
                    List2.Items.Add("آخر سعر شراء")
                    List2.Items.Add("آخر سعر تكلفة")
                    List2.Items.Add("أعلى سعر تكلفة")
                    List2.Items.Add("وسطي التكلفة")
                    List2.Items.Add("أدنى سعر تكلفة")
                    List2.Items.Add("سعر تكلفة ثابت")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Or Field_List.Text = "Date" Then
                    ' Date rows hide List2 and Text1 before showing Date1, so the value is edited
                    ' only through the picker, and Date1_ValueChanged stores it as a Date.
                    List2.Visible = False
                    Text1.Visible = False
                    Date1.Visible = True
                    ' The stored value may be a Date or text, and the assignment converts it
                    ' implicitly. A value that does not convert is skipped by On Error Resume
                    ' Next.
                    Date1.Value = Value_List.Text
                ElseIf Field_List.Text = "SSelect" Then
                    ' The empty item lets the user filter on an empty value; the other choice is
                    ' "X".
                    List2.Items.Add("")
                    ' SSelect gets this empty-or-X choice under reports 1, 2, 3, 35 and 16. Report
                    ' 50 offers the same pair for its prefixed ACC_B.Sselect.
                    List2.Items.Add("X")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                Else
                    List2.Visible = False
                    Date1.Visible = False
                    Text1.Visible = True
                    ' Assigning Text1.Text raises Text1_TextChanged when the text differs, so the
                    ' stored value is written straight back unchanged. From then on, every
                    ' keystroke updates Value_List.
                    Text1.Text = Value_List.Text
                End If
            ' Report 2 repeats report 1's Srased, Money, Tsale, date and SSelect editors. It adds
            ' Kind, KindR and Tpay, and any other field still goes to Text1.
            Case 2
                If Field_List.Text = "Srased" Then
                    List2.Items.Add("مدين")
                    List2.Items.Add("دائن")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Money" Then
                    If DatabaseType = DBType.SqlServer Then
                        ' This is the same ACC_Y Money lookup as report 1, run once each time the
                        ' row is selected, so List2 reflects the table's rows at that moment.
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        Do While GDR.Read
                            List2.Items.Add(GDR.Item("Money"))
                        Loop
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        Do While AccessDR.Read
                            List2.Items.Add(AccessDR.Item("Money"))
                        Loop
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        Do While MyDR.Read = True
                            List2.Items.Add(MyDR.Item("Money"))
                        Loop
                        MyDR.Close()
                    End If
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Kind" Then
                    ' The leading empty item lets the user choose, and store, an empty Kind value.
                    ' The three captions after it are matched as exact text.
                    List2.Items.Add("")
                    List2.Items.Add("زبون تجزئة")
                    List2.Items.Add("زبون جملة")
                    List2.Items.Add("كبار الزبائن")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "KindR" Then
                    If DatabaseType = DBType.SqlServer Then
                        ' KindR takes its choices from the Ras column of ACC_Z.
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Z]"
                        GDR = GSQLCmd.ExecuteReader
                        Do While GDR.Read
                            ' Ras values are added in reader order with no sorting and no removal
                            ' of duplicates. If two rows share a value, List2.Text selects the
                            ' first one.
                            List2.Items.Add(GDR.Item("Ras"))
                        Loop
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Z]"
                        AccessDR = AccessCmd.ExecuteReader
                        Do While AccessDR.Read
                            List2.Items.Add(AccessDR.Item("Ras"))
                        Loop
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Z"
                        MyDR = MySQLCmd.ExecuteReader
                        Do While MyDR.Read = True
                            List2.Items.Add(MyDR.Item("Ras"))
                        Loop
                        MyDR.Close()
                    End If
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Tpay" Then
                    ' These nine Tpay captions appear unchanged under reports 2 and 22 and the
                    ' group of reports 6 to 39, and each is stored as its text.
                    List2.Items.Add("نقدي")
                    List2.Items.Add("جمعية")
                    List2.Items.Add("مسبق الدفع")
                    List2.Items.Add("على الحساب")
                    List2.Items.Add("حسب الفاتورة")
                    List2.Items.Add("الفاتورة 28 يوم")
                    List2.Items.Add("الفاتورة 45 يوم")
                    List2.Items.Add("الفاتورة 60 يوم")
                    List2.Items.Add("الفاتورة 90 يوم")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Tsale" Then
                    List2.Items.Add("جملة")
                    List2.Items.Add("نصف جملة")
                    List2.Items.Add("موزع")
                    List2.Items.Add("تصدير")
                    List2.Items.Add("مفرق")
                    List2.Items.Add("المستهلك")
                    List2.Items.Add("آخر سعر")
                    List2.Items.Add("آخر سعر مبيع")
                    List2.Items.Add("أعلى سعر مبيع")
                    List2.Items.Add("أدنى سعر مبيع")
                    List2.Items.Add("وسطي سعر المبيع")
                    List2.Items.Add("آخر سعر شراء")
                    List2.Items.Add("آخر سعر تكلفة")
                    List2.Items.Add("أعلى سعر تكلفة")
                    List2.Items.Add("وسطي التكلفة")
                    List2.Items.Add("أدنى سعر تكلفة")
                    List2.Items.Add("سعر تكلفة ثابت")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Or Field_List.Text = "Date" Then
                    List2.Visible = False
                    Text1.Visible = False
                    Date1.Visible = True
                    Date1.Value = Value_List.Text
                ElseIf Field_List.Text = "SSelect" Then
                    List2.Items.Add("")
                    List2.Items.Add("X")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                Else
                    List2.Visible = False
                    Date1.Visible = False
                    Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Reports 3 and 35 share one set of editors.
            Case 3, 35
                ' Reports 3 and 35 fill SGroup from the Name column of Stock_W, and report 16 does
                ' the same. The list is read again each time the row is selected.
                If Field_List.Text = "SGroup" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [Stock_W]"
                        GDR = GSQLCmd.ExecuteReader
                        Do While GDR.Read
                            List2.Items.Add(GDR.Item("Name"))
                        Loop
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [Stock_W]"
                        AccessDR = AccessCmd.ExecuteReader
                        Do While AccessDR.Read
                            List2.Items.Add(AccessDR.Item("Name"))
                        Loop
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM Stock_W"
                        MyDR = MySQLCmd.ExecuteReader
                        Do While MyDR.Read = True
                            List2.Items.Add(MyDR.Item("Name"))
                        Loop
                        MyDR.Close()
                    End If
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Money" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        Do While GDR.Read
                            List2.Items.Add(GDR.Item("Money"))
                        Loop
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        Do While AccessDR.Read
                            List2.Items.Add(AccessDR.Item("Money"))
                        Loop
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        Do While MyDR.Read = True
                            List2.Items.Add(MyDR.Item("Money"))
                        Loop
                        MyDR.Close()
                    End If
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoPec" Then
                    ' NoPec has two fixed captions, the same pair used by report 16.
                    List2.Items.Add("مخزنية")
                    List2.Items.Add("لامخزنية")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoTK" Then
                    ' The five NoTK captions are the last five Tsale captions, in the same order.
                    List2.Items.Add("آخر سعر تكلفة")
                    List2.Items.Add("أعلى سعر تكلفة")
                    List2.Items.Add("وسطي التكلفة")
                    List2.Items.Add("أدنى سعر تكلفة")
                    List2.Items.Add("سعر تكلفة ثابت")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Then
                    ' Reports 3, 35 and 16 treat only LastDate as a date field. A field named Date
                    ' in these reports falls through to Text1 and is edited as text.
                    List2.Visible = False
                    Text1.Visible = False
                    Date1.Visible = True
                    Date1.Value = Value_List.Text
                ElseIf Field_List.Text = "SSelect" Then
                    List2.Items.Add("")
                    List2.Items.Add("X")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                Else
                    List2.Visible = False
                    Date1.Visible = False
                    Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            Case 4
                ' Report 4 names fields with a table prefix, so the date field is matched as
                ' "ACC_K.Fdate".
                If Field_List.Text = "ACC_K.Fdate" Then
                    ' Every report 4 field other than ACC_K.Fdate goes to Text1. OK appends report
                    ' 4 field names without brackets, so Field_List must hold names the database
                    ' can read as they are.
                    List2.Visible = False
                    Text1.Visible = False
                    Date1.Visible = True
                    Date1.Value = Value_List.Text
                Else
                    List2.Visible = False
                    Date1.Visible = False
                    Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Reports 6, 7, 8, 10, 11, 38 and 39 share these editors. NoInv differs only by the
            ' extra item for 38 and 39.
            Case 6, 7, 8, 10, 11, 38, 39
                ' This group reads the same ACC_Y Money column as report 1, and it reads it on
                ' every selection of the row.
                If Field_List.Text = "Money" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        Do While GDR.Read
                            List2.Items.Add(GDR.Item("Money"))
                        Loop
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        Do While AccessDR.Read
                            List2.Items.Add(AccessDR.Item("Money"))
                        Loop
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        Do While MyDR.Read = True
                            List2.Items.Add(MyDR.Item("Money"))
                        Loop
                        MyDR.Close()
                    End If
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoInv" Then
                    ' Every report in this group gets these five NoInv captions. Only the T_NumRec
                    ' test below makes the list longer.
                    List2.Items.Add("مبيعات")
                    List2.Items.Add("مر.مبيعات")
                    List2.Items.Add("إخراج")
                    List2.Items.Add("مر.إخراج")
                    List2.Items.Add("إدخال")
                    ' Among the listed cases, only 38 and 39 reach this line, adding one more
                    ' NoInv value.
                    If T_NumRec >= 38 Then List2.Items.Add("نقاط البيع")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Tpay" Then
                    List2.Items.Add("نقدي")
                    List2.Items.Add("جمعية")
                    List2.Items.Add("مسبق الدفع")
                    List2.Items.Add("على الحساب")
                    List2.Items.Add("حسب الفاتورة")
                    List2.Items.Add("الفاتورة 28 يوم")
                    List2.Items.Add("الفاتورة 45 يوم")
                    List2.Items.Add("الفاتورة 60 يوم")
                    List2.Items.Add("الفاتورة 90 يوم")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Tsale" Then
                    List2.Items.Add("جملة")
                    List2.Items.Add("نصف جملة")
                    List2.Items.Add("موزع")
                    List2.Items.Add("تصدير")
                    List2.Items.Add("مفرق")
                    List2.Items.Add("المستهلك")
                    List2.Items.Add("آخر سعر")
                    List2.Items.Add("آخر سعر مبيع")
                    List2.Items.Add("أعلى سعر مبيع")
                    List2.Items.Add("أدنى سعر مبيع")
                    List2.Items.Add("وسطي سعر المبيع")
                    List2.Items.Add("آخر سعر شراء")
                    List2.Items.Add("آخر سعر تكلفة")
                    List2.Items.Add("أعلى سعر تكلفة")
                    List2.Items.Add("وسطي التكلفة")
                    List2.Items.Add("أدنى سعر تكلفة")
                    List2.Items.Add("سعر تكلفة ثابت")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Ssend" Then
                    ' Ssend offers two fixed captions. The same pair is used by reports 9, 18, 17,
                    ' 20, 23, 24 and 26 to 31.
                    List2.Items.Add("مرحل")
                    List2.Items.Add("غير مرحل")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Or Field_List.Text = "Date" Or Field_List.Text = "DueDate" Then
                    ' DueDate is picked like a stored date here. Only in OK does it turn into the
                    ' [Date] plus [PayTime] expression for the reports that list it.
                    List2.Visible = False
                    Text1.Visible = False
                    Date1.Visible = True
                    Date1.Value = Value_List.Text
                Else
                    List2.Visible = False
                    Date1.Visible = False
                    Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            Case 9
                ' Report 9's NoInv list has only these two captions. Reports 13 and 14 start their
                ' longer list with the same two.
                If Field_List.Text = "NoInv" Then
                    List2.Items.Add("إيصال قبض")
                    List2.Items.Add("إيصال دفع")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Money" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        Do While GDR.Read
                            List2.Items.Add(GDR.Item("Money"))
                        Loop
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        Do While AccessDR.Read
                            List2.Items.Add(AccessDR.Item("Money"))
                        Loop
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        Do While MyDR.Read = True
                            List2.Items.Add(MyDR.Item("Money"))
                        Loop
                        MyDR.Close()
                    End If
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Or Field_List.Text = "Date" Then
                    List2.Visible = False
                    Text1.Visible = False
                    Date1.Visible = True
                    Date1.Value = Value_List.Text
                ElseIf Field_List.Text = "Ssend" Then
                    List2.Items.Add("مرحل")
                    List2.Items.Add("غير مرحل")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                Else
                    List2.Visible = False
                    Date1.Visible = False
                    Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            Case 13, 14
                ' Rmoney takes its choices from the RMoney column of ACC_Y, the same table that
                ' feeds Money elsewhere.
                If Field_List.Text = "Rmoney" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        Do While GDR.Read
                            List2.Items.Add(GDR.Item("RMoney"))
                        Loop
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        Do While AccessDR.Read
                            List2.Items.Add(AccessDR.Item("RMoney"))
                        Loop
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        Do While MyDR.Read = True
                            List2.Items.Add(MyDR.Item("RMoney"))
                        Loop
                        MyDR.Close()
                    End If
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Srased" Then
                    List2.Items.Add("مدين")
                    List2.Items.Add("دائن")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoInv" Then
                    ' This list is report 9's two captions followed by the six captions of reports
                    ' 38 and 39, eight in all.
                    List2.Items.Add("إيصال قبض")
                    List2.Items.Add("إيصال دفع")
                    List2.Items.Add("مبيعات")
                    List2.Items.Add("مر.مبيعات")
                    List2.Items.Add("إخراج")
                    List2.Items.Add("مر.إخراج")
                    List2.Items.Add("إدخال")
                    List2.Items.Add("نقاط البيع")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Date" Then
                    ' For reports 13 and 14, only Date is a date field, so LastDate goes to Text1.
                    List2.Visible = False
                    Text1.Visible = False
                    Date1.Visible = True
                    Date1.Value = Value_List.Text
                Else
                    List2.Visible = False
                    Date1.Visible = False
                    Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            Case 16
                ' Report 16 repeats the report 3 editors for SGroup, Money, NoPec, NoTK, LastDate
                ' and SSelect. It adds Stock, which is filled below.
                If Field_List.Text = "SGroup" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [Stock_W]"
                        GDR = GSQLCmd.ExecuteReader
                        Do While GDR.Read
                            List2.Items.Add(GDR.Item("Name"))
                        Loop
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [Stock_W]"
                        AccessDR = AccessCmd.ExecuteReader
                        Do While AccessDR.Read
                            List2.Items.Add(AccessDR.Item("Name"))
                        Loop
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM Stock_W"
                        MyDR = MySQLCmd.ExecuteReader
                        Do While MyDR.Read = True
                            List2.Items.Add(MyDR.Item("Name"))
                        Loop
                        MyDR.Close()
                    End If
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Stock" Then
                    ' Stock takes its choices from the Name column of Stock_V. Report 50 uses the
                    ' same column for ACC_B.Addr1.
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [Stock_V]"
                        GDR = GSQLCmd.ExecuteReader
                        Do While GDR.Read
                            List2.Items.Add(GDR.Item("Name"))
                        Loop
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [Stock_V]"
                        AccessDR = AccessCmd.ExecuteReader
                        Do While AccessDR.Read
                            List2.Items.Add(AccessDR.Item("Name"))
                        Loop
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM Stock_V"
                        MyDR = MySQLCmd.ExecuteReader
                        Do While MyDR.Read = True
                            List2.Items.Add(MyDR.Item("Name"))
                        Loop
                        MyDR.Close()
                    End If
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Money" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        Do While GDR.Read
                            List2.Items.Add(GDR.Item("Money"))
                        Loop
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        Do While AccessDR.Read
                            List2.Items.Add(AccessDR.Item("Money"))
                        Loop
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        Do While MyDR.Read = True
                            List2.Items.Add(MyDR.Item("Money"))
                        Loop
                        MyDR.Close()
                    End If
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoPec" Then
                    List2.Items.Add("مخزنية")
                    List2.Items.Add("لامخزنية")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoTK" Then
                    List2.Items.Add("آخر سعر تكلفة")
                    List2.Items.Add("أعلى سعر تكلفة")
                    List2.Items.Add("وسطي التكلفة")
                    List2.Items.Add("أدنى سعر تكلفة")
                    List2.Items.Add("سعر تكلفة ثابت")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Then
                    List2.Visible = False
                    Text1.Visible = False
                    Date1.Visible = True
                    Date1.Value = Value_List.Text
                ElseIf Field_List.Text = "SSelect" Then
                    List2.Items.Add("")
                    List2.Items.Add("X")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                Else
                    List2.Visible = False
                    Date1.Visible = False
                    Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Report 44 has a Rmoney lookup and a True/False choice for NoName. Every other field
            ' is text.
            Case 44
                If Field_List.Text = "Rmoney" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        Do While GDR.Read
                            List2.Items.Add(GDR.Item("RMoney"))
                        Loop
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        Do While AccessDR.Read
                            List2.Items.Add(AccessDR.Item("RMoney"))
                        Loop
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        Do While MyDR.Read = True
                            List2.Items.Add(MyDR.Item("RMoney"))
                        Loop
                        MyDR.Close()
                    End If
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoName" Then
                    ' The item text becomes the stored value; "True" and "False" are strings that
                    ' CBool accepts.
                    List2.Items.Add("True")
                    List2.Items.Add("False")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                Else
                    List2.Visible = False
                    Date1.Visible = False
                    Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Report 18 has its own four NoInv captions. Reports 26 to 31 reuse the first three of
            ' them.
            Case 18
                If Field_List.Text = "NoInv" Then
                    List2.Items.Add("تجميع")
                    List2.Items.Add("تفكيك")
                    List2.Items.Add("تصحيح")
                    List2.Items.Add("نموذج صنع")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Ssend" Then
                    List2.Items.Add("مرحل")
                    List2.Items.Add("غير مرحل")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Or Field_List.Text = "Date" Then
                    List2.Visible = False
                    Text1.Visible = False
                    Date1.Visible = True
                    Date1.Value = Value_List.Text
                Else
                    List2.Visible = False
                    Date1.Visible = False
                    Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Reports 17, 20 and 23 have only Ssend and the two date fields as special editors.
            ' Everything else is text.
            Case 17, 20, 23
                If Field_List.Text = "Ssend" Then
                    List2.Items.Add("مرحل")
                    List2.Items.Add("غير مرحل")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Or Field_List.Text = "Date" Then
                    List2.Visible = False
                    Text1.Visible = False
                    Date1.Visible = True
                    Date1.Value = Value_List.Text
                Else
                    List2.Visible = False
                    Date1.Visible = False
                    Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Report 22 shares the Money, Tpay and Tsale editors with other reports. It adds Pay
            ' with two fixed captions, plus its own NoInv captions, and treats DueDate as a date.
            Case 22
                If Field_List.Text = "Money" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        Do While GDR.Read
                            List2.Items.Add(GDR.Item("Money"))
                        Loop
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        Do While AccessDR.Read
                            List2.Items.Add(AccessDR.Item("Money"))
                        Loop
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        Do While MyDR.Read = True
                            List2.Items.Add(MyDR.Item("Money"))
                        Loop
                        MyDR.Close()
                    End If
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoInv" And T_NumRec = 22 Then
                    List2.Items.Add("طلب بيع")
                    List2.Items.Add("طلب مرتجع")
                    List2.Items.Add("عرض سعر")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoInv" And T_NumRec = 39 Then
                    List2.Items.Add("طلب شراء")
                    List2.Items.Add("عرض شراء")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Pay" Then
                    ' Pay offers two fixed captions, stored as text.
                    List2.Items.Add("صالحة")
                    List2.Items.Add("تالفة")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Tpay" Then
                    List2.Items.Add("نقدي")
                    List2.Items.Add("جمعية")
                    List2.Items.Add("مسبق الدفع")
                    List2.Items.Add("على الحساب")
                    List2.Items.Add("حسب الفاتورة")
                    List2.Items.Add("الفاتورة 28 يوم")
                    List2.Items.Add("الفاتورة 45 يوم")
                    List2.Items.Add("الفاتورة 60 يوم")
                    List2.Items.Add("الفاتورة 90 يوم")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Tsale" Then
                    List2.Items.Add("جملة")
                    List2.Items.Add("نصف جملة")
                    List2.Items.Add("موزع")
                    List2.Items.Add("تصدير")
                    List2.Items.Add("مفرق")
                    List2.Items.Add("المستهلك")
                    List2.Items.Add("آخر سعر")
                    List2.Items.Add("آخر سعر مبيع")
                    List2.Items.Add("أعلى سعر مبيع")
                    List2.Items.Add("أدنى سعر مبيع")
                    List2.Items.Add("وسطي سعر المبيع")
                    List2.Items.Add("آخر سعر شراء")
                    List2.Items.Add("آخر سعر تكلفة")
                    List2.Items.Add("أعلى سعر تكلفة")
                    List2.Items.Add("وسطي التكلفة")
                    List2.Items.Add("أدنى سعر تكلفة")
                    List2.Items.Add("سعر تكلفة ثابت")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Or Field_List.Text = "Date" Or Field_List.Text = "DueDate" Then
                    List2.Visible = False
                    Text1.Visible = False
                    Date1.Visible = True
                    Date1.Value = Value_List.Text
                Else
                    List2.Visible = False
                    Date1.Visible = False
                    Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Report 24 offers Money, a shortened Tsale list, Ssend and two date fields.
            Case 24
                If Field_List.Text = "Money" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        Do While GDR.Read
                            List2.Items.Add(GDR.Item("Money"))
                        Loop
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        Do While AccessDR.Read
                            List2.Items.Add(AccessDR.Item("Money"))
                        Loop
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        Do While MyDR.Read = True
                            List2.Items.Add(MyDR.Item("Money"))
                        Loop
                        MyDR.Close()
                    End If
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Tsale" Then
                    List2.Items.Add("جملة")
                    List2.Items.Add("نصف جملة")
                    List2.Items.Add("موزع")
                    List2.Items.Add("تصدير")
                    List2.Items.Add("مفرق")
                    ' Report 24 offers only the first seven Tsale items of the full list used
                    ' elsewhere.
                    List2.Items.Add("المستهلك")
                    List2.Items.Add("آخر سعر")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Ssend" Then
                    List2.Items.Add("مرحل")
                    List2.Items.Add("غير مرحل")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Or Field_List.Text = "Date" Then
                    List2.Visible = False
                    Text1.Visible = False
                    Date1.Visible = True
                    Date1.Value = Value_List.Text
                Else
                    List2.Visible = False
                    Date1.Visible = False
                    Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Reports 26 to 31 share these editors, and their NoInv list is the widest in this
            ' method.
            Case 26, 27, 28, 29, 30, 31
                ' Reports 26 to 31 read RMoney from ACC_Y, as reports 13, 14 and 44 do.
                If Field_List.Text = "Rmoney" Then
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        GDR = GSQLCmd.ExecuteReader
                        Do While GDR.Read
                            List2.Items.Add(GDR.Item("RMoney"))
                        Loop
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                        AccessDR = AccessCmd.ExecuteReader
                        Do While AccessDR.Read
                            List2.Items.Add(AccessDR.Item("RMoney"))
                        Loop
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                        MyDR = MySQLCmd.ExecuteReader
                        Do While MyDR.Read = True
                            List2.Items.Add(MyDR.Item("RMoney"))
                        Loop
                        MyDR.Close()
                    End If
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "NoInv" Then
                    ' The first six captions match the list for reports 38 and 39. They are
                    ' followed by report 18's first three and three more.
                    List2.Items.Add("مبيعات")
                    List2.Items.Add("مر.مبيعات")
                    List2.Items.Add("إخراج")
                    List2.Items.Add("مر.إخراج")
                    List2.Items.Add("إدخال")
                    List2.Items.Add("نقاط البيع")
                    List2.Items.Add("تجميع")
                    List2.Items.Add("تفكيك")
                    List2.Items.Add("تصحيح")
                    List2.Items.Add("مناقلة")
                    List2.Items.Add("تحميل")
                    List2.Items.Add("تفريغ")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "LastDate" Or Field_List.Text = "Date" Then
                    List2.Visible = False
                    Text1.Visible = False
                    Date1.Visible = True
                    Date1.Value = Value_List.Text
                ElseIf Field_List.Text = "Ssend" Then
                    List2.Items.Add("مرحل")
                    List2.Items.Add("غير مرحل")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Gather" Then
                    ' Gather uses the same True and False strings as NoName in report 44.
                    List2.Items.Add("True")
                    List2.Items.Add("False")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                Else
                    List2.Visible = False
                    Date1.Visible = False
                    Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            Case 50
                ' Report 50 also uses prefixed names such as "Employee.JobType", matching what OK
                ' writes unbracketed.
                If Field_List.Text = "Employee.JobType" Then
                    ' The leading empty item allows an empty JobType. The four captions after it
                    ' are matched as exact text.
                    List2.Items.Add("")
                    List2.Items.Add("فريق التجزئة")
                    List2.Items.Add("فريق الجملة")
                    List2.Items.Add("كبار الزبائن")
                    List2.Items.Add("فريق الترويج")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "ACC_B.Addr1" Then
                    ' ACC_B.Addr1 draws its choices from the Name column of Stock_V.
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [Stock_V]"
                        GDR = GSQLCmd.ExecuteReader
                        Do While GDR.Read
                            List2.Items.Add(GDR.Item("Name"))
                        Loop
                        GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [Stock_V]"
                        AccessDR = AccessCmd.ExecuteReader
                        Do While AccessDR.Read
                            List2.Items.Add(AccessDR.Item("Name"))
                        Loop
                        AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM Stock_V"
                        MyDR = MySQLCmd.ExecuteReader
                        Do While MyDR.Read = True
                            List2.Items.Add(MyDR.Item("Name"))
                        Loop
                        MyDR.Close()
                    End If
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                ElseIf Field_List.Text = "Employee.LastDate" Or Field_List.Text = "Employee.JoiningDate" Or Field_List.Text = "Employee.LeavingDate" Then
                    List2.Visible = False
                    Text1.Visible = False
                    Date1.Visible = True
                    Date1.Value = Value_List.Text
                ElseIf Field_List.Text = "ACC_B.Sselect" Then
                    ' The prefixed ACC_B.Sselect gets the same empty-or-X choice as SSelect in
                    ' other reports.
                    List2.Items.Add("")
                    List2.Items.Add("X")
                    Text1.Visible = False
                    Date1.Visible = False
                    List2.Visible = True
                    List2.Text = Value_List.Text
                Else
                    List2.Visible = False
                    Date1.Visible = False
                    Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            Case 51
                ' Report 51 has only the two date fields as special editors.
                If Field_List.Text = "LastDate" Or Field_List.Text = "Date" Then
                    List2.Visible = False
                    Text1.Visible = False
                    Date1.Visible = True
                    Date1.Value = Value_List.Text
                Else
                    List2.Visible = False
                    Date1.Visible = False
                    Text1.Visible = True
                    Text1.Text = Value_List.Text
                End If
            ' Reports not listed above get a plain text box for every field.
            Case Else
                ' Text1 is shown for every field of such a report, whatever its type. A D row's
                ' value is therefore shown and edited as text.
                List2.Visible = False
                Date1.Visible = False
                Text1.Visible = True
                Text1.Text = Value_List.Text
        End Select
    End Sub
    ''' <summary>
    ''' This fills List1 and the four parallel lists with one row per field of report T_NumRec.
    ''' Field_Caption2 is what the user sees, and Field_Name is what goes into SQL.
    ''' </summary>
    Private Sub FrmFilterA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A failing query or a missing column skips that statement and carries on, so the form can
        ' open with fewer rows or none.
        On Error Resume Next
        ' List1 is cleared together with the four hidden lists, so all five start empty and grow
        ' in step from the query below.
        List1.Items.Clear()
        ' If Text1 held text, clearing it raises Text1_TextChanged. That handler's write at List1
        ' index -1 fails and is skipped under its own On Error Resume Next.
        Text1.Clear()
        ' PassGo stays False unless OK runs, so closing by Cancel or the close box reports no
        ' filter.
        PassGo = False
        Field_List.Items.Clear()
        Types_List.Items.Clear()
        Value_List.Items.Clear()
        Equality_List.Items.Clear()
        ' T_NumRec is concatenated into the SQL without quotes, so it must hold a number when the
        ' form loads. Read_List2 and OK branch on the same value later.
        If DatabaseType = DBType.SqlServer Then
            ' Rows come ordered by Serial_Number so that List1 and the hidden lists share one
            ' order.
            GSQLCmd.CommandText = "SELECT * FROM [List] Where [Table_Number] = " & T_NumRec & " Order By [Serial_Number]"
            GDR = GSQLCmd.ExecuteReader
            Do While GDR.Read
                ' Each caption is added unchecked, so no row enters the filter until the user
                ' ticks it.
                List1.Items.Add(GDR.Item("Field_Caption2"), False)
                ' Field_Name is what OK places into the SQL, either bracketed or, for reports 4
                ' and 50, as written.
                Field_List.Items.Add(GDR.Item("Field_Name"))
                ' OK and ComboBox1 compare the type code against "N", "S", "D" and "B". Any other
                ' code gets only = and <> and is quoted as text in OK.
                Types_List.Items.Add(GDR.Item("Field_Type"))
                ' Each type gets a default value: N starts at "0", B at "True", D at today's date
                ' (stored as a Date, not text), and any other type at "".
                If GDR.Item("Field_Type") = "N" Then
                    Value_List.Items.Add("0")
                ElseIf GDR.Item("Field_Type") = "B" Then
                    Value_List.Items.Add("True")
                ElseIf GDR.Item("Field_Type") = "D" Then
                    ' Now().Date is today with the time set to midnight. It stays a Date object in
                    ' the list until CDate reads it in OK.
                    Value_List.Items.Add(Now().Date)
                Else
                    Value_List.Items.Add("")
                End If
                ' Every row starts with the equality operator, so a checked row left untouched
                ' filters with "=".
                Equality_List.Items.Add("يساوي =")
            Loop
            ' The reader is closed before the form finishes loading, so the shared command is free
            ' for the lookups in Read_List2.
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            ' Access runs the same bracketed query through the OLE DB command. The loop body is
            ' identical apart from the reader.
            AccessCmd.CommandText = "SELECT * FROM [List] Where [Table_Number] = " & T_NumRec & " Order By [Serial_Number]"
            AccessDR = AccessCmd.ExecuteReader
            Do While AccessDR.Read
                List1.Items.Add(AccessDR.Item("Field_Caption2"), False)
                Field_List.Items.Add(AccessDR.Item("Field_Name"))
                Types_List.Items.Add(AccessDR.Item("Field_Type"))
                ' The default values mirror the SQL Server branch exactly, so a row starts with
                ' the same value whichever engine is in use.
                If AccessDR.Item("Field_Type") = "N" Then
                    Value_List.Items.Add("0")
                ElseIf AccessDR.Item("Field_Type") = "B" Then
                    Value_List.Items.Add("True")
                ElseIf AccessDR.Item("Field_Type") = "D" Then
                    Value_List.Items.Add(Now().Date)
                Else
                    Value_List.Items.Add("")
                End If
                Equality_List.Items.Add("يساوي =")
            Loop
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            ' MySQL does not accept [ ] quoting, so this query names the table and columns bare.
            MySQLCmd.CommandText = "SELECT * FROM List Where Table_Number = " & T_NumRec & " Order By Serial_Number"
            MyDR = MySQLCmd.ExecuteReader
            Do While MyDR.Read = True
                ' MySQL reads the same column names, and its rows are added in the same order.
                List1.Items.Add(MyDR.Item("Field_Caption2"), False)
                Field_List.Items.Add(MyDR.Item("Field_Name"))
                Types_List.Items.Add(MyDR.Item("Field_Type"))
                If MyDR.Item("Field_Type") = "N" Then
                    Value_List.Items.Add("0")
                ElseIf MyDR.Item("Field_Type") = "B" Then
                    Value_List.Items.Add("True")
                ElseIf MyDR.Item("Field_Type") = "D" Then
                    Value_List.Items.Add(Now().Date)
                Else
                    Value_List.Items.Add("")
                End If
                Equality_List.Items.Add("يساوي =")
            Loop
            ' This MySQL reader is closed for the same reason as the others: Read_List2 reuses
            ' MySQLCmd for its lookups.
            MyDR.Close()
        End If
        ' Selecting row 0 raises List1_SelectedIndexChanged, which loads that row's editor and
        ' operator list. With no rows the assignment throws, On Error Resume Next skips it, and no
        ' editor is loaded.
        List1.SelectedIndex = 0
        ' A DropDownList only accepts text that matches an item, so this selects the existing
        ' equality caption.
        ComboBox1.Text = "يساوي ="
    End Sub

    ''' <summary>
    ''' Switching rows first points the hidden lists at the same index, because Read_List2 and
    ''' ComboBox1.Text read their .Text. Moving Read_List2 above these lines would show the previous
    ''' row's value and operator.
    ''' </summary>
    Private Sub List1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles List1.SelectedIndexChanged
        ' The handler runs on every List1 selection change, including the one Load makes by
        ' setting index 0.
        On Error Resume Next
        ' Pointing each hidden list at the same index makes its .Text return this row's entry.
        ' Read_List2 and ComboBox1 depend on that.
        Types_List.SelectedIndex = List1.SelectedIndex
        Field_List.SelectedIndex = List1.SelectedIndex
        Value_List.SelectedIndex = List1.SelectedIndex
        Equality_List.SelectedIndex = List1.SelectedIndex
        ' The operators offered depend on the type. Every field gets = and <>, N and S also get
        ' the four ordering comparisons, and only S gets Like. D and B fields offer = and <> only.
        ComboBox1.Items.Clear()
        ComboBox1.Items.Add("يساوي =")
        ComboBox1.Items.Add("لا يساوي <>")
        ' The type is read by index rather than through Types_List.Text, but both give the same
        ' row because of the assignments above.
        If Types_List.Items.Item(List1.SelectedIndex) = "N" Or Types_List.Items.Item(List1.SelectedIndex) = "S" Then
            ComboBox1.Items.Add("أكبر >")
            ComboBox1.Items.Add("أصغر <")
            ComboBox1.Items.Add("أكبر أو يساوي >=")
            ComboBox1.Items.Add("أصغر أو يساوي <=")
        End If
        If Types_List.Items.Item(List1.SelectedIndex) = "S" Then ComboBox1.Items.Add("يتضمن Like")
        ' This restores the operator saved for this row.
        ComboBox1.Text = Equality_List.Text
        ' Read_List2 runs last, after the operator list is rebuilt, so the value editor it shows
        ' belongs to the row now selected.
        Read_List2(List1.SelectedIndex)
    End Sub
    ''' <summary>
    ''' This also runs when Read_List2 assigns List2.Text and the match changes the selection.
    ''' </summary>
    Private Sub List2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles List2.SelectedIndexChanged
        ' With no List1 row selected the index is -1, the write fails, and the error is skipped.
        On Error Resume Next
        ' Each editor writes straight back into Value_List at the List1 row, so edits are kept per
        ' field when switching rows. Setting the editor's value inside Read_List2 raises this too,
        ' writing the same value back.
        Value_List.Items(List1.SelectedIndex) = List2.Text
    End Sub
    ''' <summary>
    ''' This fires when the picker value changes, whether the user changed it or Read_List2 assigned
    ''' it.
    ''' </summary>
    Private Sub Date1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Date1.ValueChanged
        On Error Resume Next
        ' This stores a Date, which OK later reads with CDate.
        Value_List.Items(List1.SelectedIndex) = Date1.Value
    End Sub
    ''' <summary>
    ''' Every keystroke the KeyPress filter lets through reaches this handler and is stored at once.
    ''' </summary>
    Private Sub Text1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text1.TextChanged
        On Error Resume Next
        ' This stores raw text; numeric rows are parsed by Val only in OK.
        Value_List.Items(List1.SelectedIndex) = Text1.Text
    End Sub
    ''' <summary>
    ''' The operator is stored per row, so switching rows and back restores it through
    ''' ComboBox1.Text in List1_SelectedIndexChanged.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        On Error Resume Next
        ' The caption text itself is stored. OK matches these exact strings, so the captions here,
        ' in Load and in the designer must stay identical.
        Equality_List.Items(List1.SelectedIndex) = ComboBox1.Text
    End Sub
    ''' <summary>
    ''' SFilter is built as a chain of pieces, each an And, an expression, an operator and a
    ''' literal, one per checked row in List1 order. The string starts with " And" whenever at least
    ''' one row is checked, so the caller must place it after an existing condition.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' ADate holds the formatted literal for the current row, not only dates.
        Dim ADate As String = ""
        ' SFilter is rebuilt from empty each time, so only the rows checked now are included. With
        ' nothing checked it stays "".
        SFilter = ""
        ' PassGo True tells the caller the filter was applied.
        PassGo = True
        ' The checked state decides which rows enter the filter; the highlighted row only decides
        ' which one is being edited.
        For i As Integer = 0 To List1.Items.Count - 1
            ' Rows are visited by index, so Field_List, Types_List, Value_List and Equality_List
            ' are read at the same i as the List1 item.
            If List1.GetItemChecked(i) = True Then
                ' Each checked row appends " And " plus an expression, then the operator and
                ' literal below. For a checked text field Code with "=" and value 7A, the result
                ' gains " And [Code] = '7A'". Computed fields are rewritten into their expression
                ' here; Balance is [SolNet] - [SolPay], for example 500 - 320 = 180.
                If (T_NumRec = 6 Or T_NumRec = 7 Or T_NumRec = 8 Or T_NumRec = 10 Or T_NumRec = 11 Or T_NumRec = 24 Or T_NumRec = 38) And Field_List.Items(i) = "Balance" Then
                    ' Balance is rewritten only for reports 6, 7, 8, 10, 11, 24 and 38. In any
                    ' other report, a field named Balance takes the bracketed default at the end.
                    SFilter = SFilter & " And ([SolNet] - [SolPay])"
                ElseIf (T_NumRec = 6 Or T_NumRec = 7 Or T_NumRec = 8 Or T_NumRec = 10 Or T_NumRec = 11 Or T_NumRec = 22 Or T_NumRec = 39 Or T_NumRec = 38) And Field_List.Items(i) = "DueDate" Then
                    ' DueDate is [Date] plus [PayTime] days, written in each engine's own date-add
                    ' syntax. A PayTime of 30 gives the date 30 days after [Date].
                    If DatabaseType = DBType.SqlServer Then
                        SFilter = SFilter & "And DateAdd(Day, [PayTime], [Date])"
                    ElseIf DatabaseType = DBType.Access Then
                        SFilter = SFilter & "And DateAdd('d', [PayTime], [Date])"
                    ElseIf DatabaseType = DBType.MySQL Then
                        SFilter = SFilter & "And Date_Add([Date], INTERVAL + [PayTime] DAY)"
                    End If
                ElseIf T_NumRec = 24 And Field_List.Items(i) = "Credit" Then
                    ' Credit is [SolPay] - [Payment], for example 300 - 120 = 180.
                    SFilter = SFilter & " And ([SolPay] - [Payment])"
                ElseIf (T_NumRec = 27 Or T_NumRec = 28) And Field_List.Items(i) = "SQtyIn" Then
                    ' The Sum and Count forms compare an aggregate, so the finished condition only
                    ' works where SQL allows aggregates, such as a HAVING clause over grouped
                    ' rows.
                    SFilter = SFilter & " And Sum([QtyIn])"
                ElseIf (T_NumRec = 27 Or T_NumRec = 28) And Field_List.Items(i) = "SQtyOut" Then
                    ' SQtyOut, STVAT, SGG_Total and SG_SolRet follow SQtyIn: each is the Sum of
                    ' one column for reports 27 and 28.
                    SFilter = SFilter & " And Sum([QtyOut])"
                ElseIf (T_NumRec = 27 Or T_NumRec = 28) And Field_List.Items(i) = "STVAT" Then
                    SFilter = SFilter & " And Sum([TVAT])"
                ElseIf (T_NumRec = 27 Or T_NumRec = 28) And Field_List.Items(i) = "SGG_Total" Then
                    SFilter = SFilter & " And Sum([GG_Total])"
                ElseIf (T_NumRec = 27 Or T_NumRec = 28) And Field_List.Items(i) = "SG_SolRet" Then
                    SFilter = SFilter & " And Sum([G_SolRet])"
                ElseIf (T_NumRec = 32 Or T_NumRec = 33 Or T_NumRec = 34 Or T_NumRec = 40) And Field_List.Items(i) = "QtyNow" Then
                    ' QtyNow is the net summed quantity. A group with 10 in and 4 out gives 10 - 4
                    ' = 6.
                    SFilter = SFilter & " And Sum([QtyIn] - [QtyOut])"
                ElseIf (T_NumRec = 32 Or T_NumRec = 33 Or T_NumRec = 34 Or T_NumRec = 40) And Field_List.Items(i) = "SG_SolRet" Then
                    ' Users_Check(33) picks whether amounts are multiplied or divided by [SolM],
                    ' and every SolM expression below makes the same choice from it. A zero [SolM]
                    ' in the divided form is left to the database to report.
                    If Users_Check(33) Then
                        SFilter = SFilter & " And Sum([G_SolRet] * [SolM])"
                    Else
                        SFilter = SFilter & " And Sum([G_SolRet] / [SolM])"
                    End If
                ElseIf (T_NumRec = 32 Or T_NumRec = 33 Or T_NumRec = 34 Or T_NumRec = 40) And DatabaseType = DBType.Access And Field_List.Items(i) = "SQtyIn" Then
                    ' DatabaseType 1 (Access) has no CASE, so these branches use IIf. The CASE
                    ' WHEN branches further down must stay logically equal to them.
                    SFilter = SFilter & " And Sum(IIf([NoInv] <> 'أول المدة' And [QtyOut] = 0, [QtyIn], 0))"
                ElseIf (T_NumRec = 32 Or T_NumRec = 33 Or T_NumRec = 34 Or T_NumRec = 40) And DatabaseType = DBType.Access And Field_List.Items(i) = "SQtyOut" Then
                    ' Only non-opening rows with [QtyIn] = 0 count here. A row with 0 in and 5 out
                    ' adds 5, and a row with 3 in adds nothing.
                    SFilter = SFilter & " And Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, [QtyOut], 0))"
                ElseIf (T_NumRec = 32 Or T_NumRec = 33 Or T_NumRec = 34 Or T_NumRec = 40) And DatabaseType = DBType.Access And Field_List.Items(i) = "SFQty" Then
                    ' SFQty sums [GG_Total], scaled by [SolM], over the opening-caption rows only.
                    ' Every other row adds 0.
                    If Users_Check(33) Then
                        SFilter = SFilter & " And Sum(IIf([NoInv] = 'أول المدة', [GG_Total] * [SolM], 0))"
                    Else
                        SFilter = SFilter & " And Sum(IIf([NoInv] = 'أول المدة', [GG_Total] / [SolM], 0))"
                    End If
                ElseIf (T_NumRec = 32 Or T_NumRec = 33 Or T_NumRec = 34 Or T_NumRec = 40) And DatabaseType = DBType.Access And Field_List.Items(i) = "SumIn1" Then
                    ' SumIn1 sums scaled [GG_Total] over incoming rows, meaning non-opening rows
                    ' with [QtyOut] = 0.
                    If Users_Check(33) Then
                        SFilter = SFilter & " And Sum(IIf([NoInv] <> 'أول المدة' And [QtyOut] = 0, [GG_Total] * [SolM], 0))"
                    Else
                        SFilter = SFilter & " And Sum(IIf([NoInv] <> 'أول المدة' And [QtyOut] = 0, [GG_Total] / [SolM], 0))"
                    End If
                ElseIf (T_NumRec = 32 Or T_NumRec = 33 Or T_NumRec = 34 Or T_NumRec = 40) And DatabaseType = DBType.Access And Field_List.Items(i) = "SumIn2" Then
                    ' SumIn2 covers outgoing rows, those with [QtyIn] = 0, except [CodeInv] 7, and
                    ' sums [GG_Total] less [G_SolRet], both scaled. A value of 30 with 5 returned
                    ' gives 25 before scaling.
                    If Users_Check(33) Then
                        SFilter = SFilter & " And Sum(IIf([NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0, ([GG_Total] * [SolM]) - ([G_SolRet] * [SolM]), 0))"
                    Else
                        SFilter = SFilter & " And Sum(IIf([NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0, ([GG_Total] / [SolM]) - ([G_SolRet] / [SolM]), 0))"
                    End If
                ElseIf (T_NumRec = 32 Or T_NumRec = 33 Or T_NumRec = 34 Or T_NumRec = 40) And DatabaseType = DBType.Access And Field_List.Items(i) = "SumIn3" Then
                    If Users_Check(33) Then
                        ' Each row contributes three terms. Rows with NoInv = 'أول المدة' add
                        ' [GG_Total] scaled by [SolM]. Other rows with [CodeInv] <> 7 and [QtyOut]
                        ' = 0 add it too. Those with [QtyIn] = 0 subtract [GG_Total] less
                        ' [G_SolRet]. With 100, 40 and an outgoing 30 of which 5 was returned, the
                        ' sum is 100 + 40 - (30 - 5) = 115.
                        SFilter = SFilter & " And Sum(IIf([NoInv] = 'أول المدة', [GG_Total] * [SolM], 0) + IIf([NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyOut] = 0, [GG_Total] * [SolM], 0) - IIf([NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0, ([GG_Total] * [SolM]) - ([G_SolRet] * [SolM]), 0))"
                    Else
                        SFilter = SFilter & " And Sum(IIf([NoInv] = 'أول المدة', [GG_Total] / [SolM], 0) + IIf([NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyOut] = 0, [GG_Total] / [SolM], 0) - IIf([NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0, ([GG_Total] / [SolM]) - ([G_SolRet] / [SolM]), 0))"
                    End If
                ElseIf (T_NumRec = 32 Or T_NumRec = 33 Or T_NumRec = 34 Or T_NumRec = 40) And DatabaseType = DBType.Access And Field_List.Items(i) = "SumOut" Then
                    ' SumOut selects the same rows as SumIn2 but does not subtract [G_SolRet]. The
                    ' same 30 with 5 returned gives 30.
                    If Users_Check(33) Then
                        SFilter = SFilter & " And Sum(IIf([NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0, [GG_Total] * [SolM], 0))"
                    Else
                        SFilter = SFilter & " And Sum(IIf([NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0, [GG_Total] / [SolM], 0))"
                    End If
                ElseIf (T_NumRec = 32 Or T_NumRec = 33 Or T_NumRec = 34 Or T_NumRec = 40) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(i) = "Fqty" Then
                    ' Fqty sums [QtyIn] only over rows whose NoInv is 'أول المدة'.
                    SFilter = SFilter & " And Sum(CASE WHEN [NoInv] = 'أول المدة' THEN [QtyIn] ELSE 0 END)"
                ElseIf (T_NumRec = 32 Or T_NumRec = 33 Or T_NumRec = 34 Or T_NumRec = 40) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(i) = "SQtyIn" Then
                    ' From SQtyIn down, these branches repeat the Access ones above with CASE in
                    ' place of IIf. Fqty, just above, has no Access twin, so under Access a row
                    ' named Fqty takes the bracketed default.
                    SFilter = SFilter & " And Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyOut] = 0 THEN [QtyIn] ELSE 0 END)"
                ElseIf (T_NumRec = 32 Or T_NumRec = 33 Or T_NumRec = 34 Or T_NumRec = 40) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(i) = "SQtyOut" Then
                    SFilter = SFilter & " And Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN [QtyOut] ELSE 0 END)"
                ElseIf (T_NumRec = 32 Or T_NumRec = 33 Or T_NumRec = 34 Or T_NumRec = 40) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(i) = "SFQty" Then
                    ' SFQty here sums scaled [GG_Total] over opening-caption rows, matching the
                    ' Access IIf form.
                    If Users_Check(33) Then
                        SFilter = SFilter & " And Sum(CASE WHEN [NoInv] = 'أول المدة' THEN [GG_Total] * [SolM] ELSE 0 END)"
                    Else
                        SFilter = SFilter & " And Sum(CASE WHEN [NoInv] = 'أول المدة' THEN [GG_Total] / [SolM] ELSE 0 END)"
                    End If
                ElseIf (T_NumRec = 32 Or T_NumRec = 33 Or T_NumRec = 34 Or T_NumRec = 40) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(i) = "SumIn1" Then
                    ' SumIn1 here matches its Access form: incoming non-opening rows with [QtyOut]
                    ' = 0 contribute scaled [GG_Total].
                    If Users_Check(33) Then
                        SFilter = SFilter & " And Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyOut] = 0 THEN [GG_Total] * [SolM] ELSE 0 END)"
                    Else
                        SFilter = SFilter & " And Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyOut] = 0 THEN [GG_Total] / [SolM] ELSE 0 END)"
                    End If
                ElseIf (T_NumRec = 32 Or T_NumRec = 33 Or T_NumRec = 34 Or T_NumRec = 40) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(i) = "SumIn2" Then
                    ' SumIn2 here keeps the same three row conditions as its Access form and the
                    ' same scaled difference.
                    If Users_Check(33) Then
                        SFilter = SFilter & " And Sum(CASE WHEN [NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0 THEN ([GG_Total] * [SolM]) - ([G_SolRet] * [SolM]) ELSE 0 END)"
                    Else
                        SFilter = SFilter & " And Sum(CASE WHEN [NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0 THEN ([GG_Total] / [SolM]) - ([G_SolRet] / [SolM]) ELSE 0 END)"
                    End If
                ElseIf (T_NumRec = 32 Or T_NumRec = 33 Or T_NumRec = 34 Or T_NumRec = 40) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(i) = "SumIn3" Then
                    If Users_Check(33) Then
                        ' The three CASE terms are added and subtracted inside one Sum, as in the
                        ' Access form. The line continuations only split the string.
                        SFilter = SFilter & " And Sum(CASE WHEN [NoInv] = 'أول المدة' THEN [GG_Total] * [SolM] ELSE 0 END + " & _
                                                 "CASE WHEN [NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyOut] = 0 THEN [GG_Total] * [SolM] ELSE 0 END - " & _
                                                 "CASE WHEN [NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0 THEN ([GG_Total] * [SolM]) - ([G_SolRet] * [SolM]) ELSE 0 END)"
                    Else
                        SFilter = SFilter & " And Sum(CASE WHEN [NoInv] = 'أول المدة' THEN [GG_Total] / [SolM] ELSE 0 END + " & _
                                                 "CASE WHEN [NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyOut] = 0 THEN [GG_Total] / [SolM] ELSE 0 END - " & _
                                                 "CASE WHEN [NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0 THEN ([GG_Total] / [SolM]) - ([G_SolRet] / [SolM]) ELSE 0 END)"
                    End If
                ElseIf (T_NumRec = 32 Or T_NumRec = 33 Or T_NumRec = 34 Or T_NumRec = 40) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(i) = "SumOut" Then
                    ' SumOut here matches its Access form, summing scaled [GG_Total] over outgoing
                    ' rows other than [CodeInv] 7.
                    If Users_Check(33) Then
                        SFilter = SFilter & " And Sum(CASE WHEN [NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0 THEN [GG_Total] * [SolM] ELSE 0 END)"
                    Else
                        SFilter = SFilter & " And Sum(CASE WHEN [NoInv] <> 'أول المدة' And [CodeInv] <> 7 And [QtyIn] = 0 THEN [GG_Total] / [SolM] ELSE 0 END)"
                    End If
                ElseIf (T_NumRec = 36 Or T_NumRec = 15) And Field_List.Items(i) = "SSolRet" Then
                    If Users_Check(33) Then
                        ' For reports 15 and 36, SSolRet sums [SolRet] scaled by [SolM]. The same
                        ' Users_Check(33) switch chooses between multiplying and dividing.
                        SFilter = SFilter & " And Sum([SolRet] * [SolM])"
                    Else
                        SFilter = SFilter & " And Sum([SolRet] / [SolM])"
                    End If
                ElseIf (T_NumRec = 36 Or T_NumRec = 15) And DatabaseType = DBType.Access And Field_List.Items(i) = "Maden" Then
                    If Users_Check(33) Then
                        ' Rows whose NoInv is 'مر.مبيعات' or 'مر.إخراج' count with sign -1, all
                        ' others with +1. So 50 on a normal row and 20 on one of those gives 50 -
                        ' 20 = 30 before scaling by [SolM].
                        SFilter = SFilter & " And Sum([SolNet] * (IIf([NoInv] = 'مر.مبيعات' Or [NoInv] = 'مر.إخراج', -1, 1)) * [SolM])"
                    Else
                        SFilter = SFilter & " And Sum([SolNet] * (IIf([NoInv] = 'مر.مبيعات' Or [NoInv] = 'مر.إخراج', -1, 1)) / [SolM])"
                    End If
                ElseIf (T_NumRec = 36 Or T_NumRec = 15) And DatabaseType = DBType.Access And Field_List.Items(i) = "Daen" Then
                    If Users_Check(33) Then
                        ' Daen is the Maden formula with [SolPay] in place of [SolNet]. The sign
                        ' rule for the two return captions is the same.
                        SFilter = SFilter & " And Sum([SolPay] * (IIf([NoInv] = 'مر.مبيعات' Or [NoInv] = 'مر.إخراج', -1, 1)) * [SolM])"
                    Else
                        SFilter = SFilter & " And Sum([SolPay] * (IIf([NoInv] = 'مر.مبيعات' Or [NoInv] = 'مر.إخراج', -1, 1)) / [SolM])"
                    End If
                ElseIf (T_NumRec = 36 Or T_NumRec = 15) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(i) = "Maden" Then
                    If Users_Check(33) Then
                        ' Unlike the Access form, these qualify the column as Stock_F.NoInv. The
                        ' query receiving the filter must therefore have a table or alias named
                        ' Stock_F.
                        SFilter = SFilter & " And Sum([SolNet] * (CASE WHEN Stock_F.NoInv IN ('مر.مبيعات','مر.إخراج') THEN -1 ELSE 1 END) * [SolM])"
                    Else
                        SFilter = SFilter & " And Sum([SolNet] * (CASE WHEN Stock_F.NoInv IN ('مر.مبيعات','مر.إخراج') THEN -1 ELSE 1 END) / [SolM])"
                    End If
                ElseIf (T_NumRec = 36 Or T_NumRec = 15) And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) And Field_List.Items(i) = "Daen" Then
                    If Users_Check(33) Then
                        ' Daen here matches the Maden CASE form above, with [SolPay] in place of
                        ' [SolNet], and also relies on Stock_F being present in the receiving
                        ' query.
                        SFilter = SFilter & " And Sum([SolPay] * (CASE WHEN Stock_F.NoInv IN ('مر.مبيعات','مر.إخراج') THEN -1 ELSE 1 END) * [SolM])"
                    Else
                        SFilter = SFilter & " And Sum([SolPay] * (CASE WHEN Stock_F.NoInv IN ('مر.مبيعات','مر.إخراج') THEN -1 ELSE 1 END) / [SolM])"
                    End If
                ElseIf T_NumRec = 40 And Field_List.Items(i) = "Cnumber" Then
                    ' Count([Number]) counts the non-null Number values in each group.
                    SFilter = SFilter & " And Count([Number])"
                ElseIf (T_NumRec = 41 And DatabaseType = DBType.Access) And Field_List.Items(i) = "Discount" And Checks(25) Then
                    ' Checks(25) only changes the negative-[Bak] case. With [Rased] 200, [PayPer]
                    ' 5 and [Bak] -3 the result is 10 + 3 = 13, and without it 10. When [Bak] >= 0
                    ' both give 200 * 5 / 100 = 10.
                    SFilter = SFilter & " And IIf([Bak] >= 0, [Rased] * [PayPer] / 100, ABS([Rased] * [PayPer] / 100) + ABS(Bak))"
                ElseIf (T_NumRec = 41 And DatabaseType = DBType.Access) And Field_List.Items(i) = "Discount" And Not Checks(25) Then
                    ' Without Checks(25), a negative [Bak] gives only the absolute percentage.
                    ' With [Rased] -200 and [PayPer] 5 that is 10.
                    SFilter = SFilter & " And IIf([Bak] >= 0, [Rased] * [PayPer] / 100, ABS([Rased] * [PayPer] / 100))"
                ElseIf (T_NumRec = 41 And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL)) And Field_List.Items(i) = "Discount" And Checks(25) Then
                    ' These two CASE forms repeat the IIf forms above for SQL Server and MySQL.
                    ' Checks(25) decides whether ABS(Bak) is added.
                    SFilter = SFilter & " And CASE WHEN [Bak] >= 0 THEN [Rased] * [PayPer] / 100 ELSE ABS([Rased] * [PayPer] / 100) + ABS(Bak) END"
                ElseIf (T_NumRec = 41 And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL)) And Field_List.Items(i) = "Discount" And Not Checks(25) Then
                    SFilter = SFilter & " And CASE WHEN [Bak] >= 0 THEN [Rased] * [PayPer] / 100 ELSE ABS([Rased] * [PayPer] / 100) END"
                ElseIf (T_NumRec = 42 And DatabaseType = DBType.Access) And Field_List.Items(i) = "Discount" Then
                    ' This uses STable2.SPayment, so the receiving query must expose STable2. With
                    ' [Rased] 80 and SPayment 30 the value is 50; when SPayment is 80 or more it
                    ' is the full 80.
                    SFilter = SFilter & " And IIf(STable2.SPayment < [Rased], [Rased] - STable2.SPayment, [Rased])"
                ElseIf (T_NumRec = 42 And Not DatabaseType = DBType.Access) And Field_List.Items(i) = "Discount" Then
                    ' Any DatabaseType other than Access takes this CASE form, not only the two
                    ' engines named elsewhere.
                    SFilter = SFilter & " And CASE WHEN STable2.SPayment < [Rased] THEN [Rased] - STable2.SPayment ELSE [Rased] END"
                ElseIf T_NumRec = 4 Or T_NumRec = 50 Then
                    ' Reports 4 and 50 hold already qualified names such as ACC_K.Fdate, so they
                    ' are appended bare. Brackets around a dotted name would be read as a single
                    ' identifier.
                    SFilter = SFilter & " And " & Field_List.Items(i)
                Else
                    ' Bracketing lets names that are reserved words, such as Date, be used as
                    ' columns in SQL Server and Access.
                    SFilter = SFilter & " And " & "[" & Field_List.Items(i) & "]"
                End If
                ' This builds the right-hand literal. The type checks come before the Like check,
                ' so Like only shapes the literal for fields whose type is not N, D or B.
                ' ComboBox1 offers Like only for type S.
                If Types_List.Items(i) = "N" Then
                    ' Val reads the leading number and ignores the rest, so "12.5kg" gives 12.5,
                    ' and "" or "abc" gives 0. The number goes in unquoted.
                    ADate = Val(Value_List.Items(i))
                ElseIf Types_List.Items(i) = "D" And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) Then
                    ' SQL Server and MySQL take the date as a quoted string, while Access needs #
                    ' delimiters; both use the R_Date format. CDate accepts the Date stored by
                    ' Load or Date1 as well as text typed earlier.
                    ADate = "'" & Format(CDate(Value_List.Items(i)), R_Date) & "'"
                ElseIf Types_List.Items(i) = "D" And DatabaseType = DBType.Access Then
                    ' Access date literals are wrapped in # signs. The text between them uses the
                    ' same R_Date format as the quoted form.
                    ADate = "#" & Format(CDate(Value_List.Items(i)), R_Date) & "#"
                ElseIf Types_List.Items(i) = "B" And (DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL) Then
                    ' CBool("True") gives True, so the literal becomes 'True' for SQL Server and
                    ' MySQL and bare True for Access.
                    ADate = "'" & CStr(CBool(Value_List.Items(i))) & "'"
                ElseIf Types_List.Items(i) = "B" And DatabaseType = DBType.Access Then
                    ' Access receives the boolean unquoted. CStr(CBool("False")) gives False,
                    ' which Access reads as a boolean constant.
                    ADate = CStr(CBool(Value_List.Items(i)))
                ElseIf Equality_List.Items(i) = "يتضمن Like" Then
                    ' Doubling single quotes keeps the value inside one literal: a'b becomes
                    ' '%a''b%' for Like and 'a''b' otherwise.
                    ADate = "'%" & Replace(CStr(Value_List.Items(i)), "'", "''") & "%'"
                Else
                    ' Type S rows, and rows with any unrecognised type code, land here as quoted
                    ' text with any single quotes doubled.
                    ADate = "'" & Replace(CStr(Value_List.Items(i)), "'", "''") & "'"
                End If
                ' This matches the exact captions that ComboBox1 and Load put into Equality_List.
                ' A caption matching none of them appends no operator and no value.
                Select Case Equality_List.Items(i)
                    Case "يساوي ="
                        ' With = on an N row holding 12, this appends " = 12". On a text row
                        ' holding ab, it appends " = 'ab'".
                        SFilter = SFilter & " = " & ADate
                    Case "لا يساوي <>"
                        SFilter = SFilter & " <> " & ADate
                    Case "أكبر >"
                        SFilter = SFilter & " > " & ADate
                    Case "أصغر <"
                        SFilter = SFilter & " < " & ADate
                    Case "أكبر أو يساوي >="
                        SFilter = SFilter & " >= " & ADate
                    Case "أصغر أو يساوي <="
                        SFilter = SFilter & " <= " & ADate
                    Case "يتضمن Like"
                        ' With value ab, this appends " Like '%ab%'". This matches ab anywhere in
                        ' the column under SQL Server and MySQL.
                        SFilter = SFilter & " Like " & ADate
                End Select
            End If
        Next
        ' MySQL gets one Replace_MySql pass over the whole finished string, which is why the
        ' expressions above are written identically for DatabaseType 0 and 2.
        If DatabaseType = DBType.MySQL Then
            ' Replace_MySql runs once, after every checked row has been appended, so it sees the
            ' whole chain rather than single pieces.
            SFilter = Replace_MySql(SFilter)
        End If
        ' The result goes back only through SFilter and PassGo; OK sets no DialogResult.
        Me.Close()
    End Sub
    ''' <summary>
    ''' OK and Cancel both end with Close. The caller tells them apart only by PassGo.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancel leaves PassGo False, as set in Load, and does not touch SFilter.
        Me.Close()
    End Sub
    ''' <summary>
    ''' For type N, only Backspace (8), minus (45), dot (46) and the digits 48–57 get through. Other
    ''' types block the single quote, and OK doubles any quote that still reaches the value.
    ''' </summary>
    Private Sub Text1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        ' Keys are tested by their Asc codes. A minus or a dot is accepted at any position, and in
        ' OK Val reads only the leading number of what was typed.
        If Types_List.Items(List1.SelectedIndex) = "N" Then
            If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
                ' Leaving Handled False lets the key reach Text1, and Text1_TextChanged then
                ' stores the new text.
                e.Handled = False
            Else
                e.Handled = True
            End If
        Else
            ' For rows that are not N, only the single quote is refused, so typing alone can never
            ' add a quote to the value.
            If e.KeyChar = "'" Then
                e.Handled = True
            End If
        End If
    End Sub
End Class
