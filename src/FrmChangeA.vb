''' <summary>
''' A dialog that builds one SQL assignment for a bulk change to the Stock_A table, previews it in
''' Label5, and applies it when confirmed. The user picks a target column in List1. The hidden
''' Field_List and Types_List hold, at the same index, that column's bracketed name and an S or N
''' type code; List3 and Field_List3 pair captions with source column names in the same way.
''' Read_List2 decides whether the new value comes from the List2 pick list, the Text1 box or the
''' Date1 picker. ComboBox1 chooses a formula, and each change handler rebuilds the SSet text and
''' the preview from whichever input is visible. OK_Button writes SSet, plus companion columns for
''' some targets, through Data_UpDate with SFilter.
''' </summary>
Public Class FrmChangeA
    ''' <summary>
    ''' SSet is the assignment text that the change handlers keep rebuilding and OK_Button sends,
    ''' and it stays "" until one of them runs. Types_List and Field_List are never placed on the
    ''' form; they serve only as index-aligned lookups beside List1.
    ''' </summary>
    Dim SSet As String = "",  Types_List As New ListBox, Field_List As New ListBox
    ''' <summary>
    ''' Fills List3 and Field_List3 in pairs with the same 58 captions and column names, in the same
    ''' order as the form load fills List1, so List1's index can be copied straight to List3 when a
    ''' target is picked.
    ''' </summary>
    Private Sub Read_List3()
        On Error Resume Next

        ' Both lists are cleared together so their indexes stay paired when the lists are rebuilt.
        List3.Items.Clear() : Field_List3.Items.Clear()
        List3.Items.Add("إسم المادة بالعربي") : Field_List3.Items.Add("[NameA]")
        List3.Items.Add("إسم المادة بالإنكليزي") : Field_List3.Items.Add("[NameE]")
        List3.Items.Add("نوع المادة") : Field_List3.Items.Add("[NoPec]")
        List3.Items.Add("المجموعة") : Field_List3.Items.Add("[SGroup]")
        List3.Items.Add("المواصفات") : Field_List3.Items.Add("[Quality]")
        List3.Items.Add("القياس") : Field_List3.Items.Add("[Mensure]")
        List3.Items.Add("المصدر") : Field_List3.Items.Add("[Source]")
        List3.Items.Add("مكان التواجد") : Field_List3.Items.Add("[Place]")
        List3.Items.Add("الشركة الصانعة") : Field_List3.Items.Add("[Maker]")
        List3.Items.Add("اللون") : Field_List3.Items.Add("[Color]")
        List3.Items.Add("بلد المنشأ") : Field_List3.Items.Add("[Origin]")
        List3.Items.Add("الوزن") : Field_List3.Items.Add("[GCode]")
        List3.Items.Add("الوحدة 1") : Field_List3.Items.Add("[Type1]")
        List3.Items.Add("الوحدة 2") : Field_List3.Items.Add("[Type2]")
        List3.Items.Add("معدل التحويل") : Field_List3.Items.Add("[NumType]")
        List3.Items.Add("الحد الأدنى") : Field_List3.Items.Add("[NumLow]")
        List3.Items.Add("الحد الأعلى") : Field_List3.Items.Add("[NumHigh]")
        List3.Items.Add("نسبة الحسم") : Field_List3.Items.Add("[NH]")
        List3.Items.Add("ضريبة المبيعات") : Field_List3.Items.Add("[VAT]")
        List3.Items.Add("العملة المعتمدة") : Field_List3.Items.Add("[Money]")
        List3.Items.Add("طريقة التكلفة") : Field_List3.Items.Add("[NoTK]")
        List3.Items.Add("آخر سعر شراء وحدة1") : Field_List3.Items.Add("[Pur01]")
        List3.Items.Add("آخر سعر كلفة وحدة1") : Field_List3.Items.Add("[Pur02]")
        List3.Items.Add("أعلى سعر كلفة وحدة1") : Field_List3.Items.Add("[Pur03]")
        List3.Items.Add("وسطي الكلفة وحدة1") : Field_List3.Items.Add("[Pur04]")
        List3.Items.Add("أدنى سعر كلفة وحدة1") : Field_List3.Items.Add("[Pur05]")
        List3.Items.Add("كلفة ثابتة وحدة1") : Field_List3.Items.Add("[Pur06]")
        List3.Items.Add("آخر سعر شراء وحدة2") : Field_List3.Items.Add("[Pur11]")
        List3.Items.Add("آخر سعر كلفة وحدة2") : Field_List3.Items.Add("[Pur12]")
        List3.Items.Add("أعلى سعر كلفة وحدة2") : Field_List3.Items.Add("[Pur13]")
        List3.Items.Add("وسطي الكلفة وحدة2") : Field_List3.Items.Add("[Pur14]")
        List3.Items.Add("أدنى سعر كلفة وحدة2") : Field_List3.Items.Add("[Pur15]")
        List3.Items.Add("كلفة ثابتة وحدة2") : Field_List3.Items.Add("[Pur16]")
        List3.Items.Add("شراء أول المدة وحدة1") : Field_List3.Items.Add("[PurF11]")
        List3.Items.Add("كلفة أول المدة وحدة1") : Field_List3.Items.Add("[PurF12]")
        List3.Items.Add("شراء أول المدة وحدة2") : Field_List3.Items.Add("[PurF21]")
        List3.Items.Add("كلفة أول المدة وحدة2") : Field_List3.Items.Add("[PurF22]")
        List3.Items.Add("جملة وحدة1") : Field_List3.Items.Add("[Sale01]")
        List3.Items.Add("نصف جملة وحدة1") : Field_List3.Items.Add("[Sale02]")
        List3.Items.Add("الموزع وحدة1") : Field_List3.Items.Add("[Sale03]")
        List3.Items.Add("التصدير وحدة1") : Field_List3.Items.Add("[Sale04]")
        List3.Items.Add("المفرق وحدة1") : Field_List3.Items.Add("[Sale05]")
        List3.Items.Add("المستهلك وحدة1") : Field_List3.Items.Add("[Sale06]")
        List3.Items.Add("جملة وحدة2") : Field_List3.Items.Add("[Sale11]")
        List3.Items.Add("نصف جملة وحدة2") : Field_List3.Items.Add("[Sale12]")
        List3.Items.Add("الموزع وحدة2") : Field_List3.Items.Add("[Sale13]")
        List3.Items.Add("التصدير وحدة2") : Field_List3.Items.Add("[Sale14]")
        List3.Items.Add("المفرق وحدة2") : Field_List3.Items.Add("[Sale15]")
        List3.Items.Add("المستهلك وحدة2") : Field_List3.Items.Add("[Sale16]")
        List3.Items.Add("آخر سعر مبيع وحدة1") : Field_List3.Items.Add("[LSale1]")
        List3.Items.Add("أعلى سعر مبيع وحدة1") : Field_List3.Items.Add("[OSale1]")
        List3.Items.Add("أدنى سعر مبيع وحدة1") : Field_List3.Items.Add("[WSale1]")
        List3.Items.Add("وسطي السعر وحدة1") : Field_List3.Items.Add("[ASale1]")
        List3.Items.Add("آخر سعر مبيع وحدة2") : Field_List3.Items.Add("[LSale2]")
        List3.Items.Add("أعلى سعر مبيع وحدة2") : Field_List3.Items.Add("[OSale2]")
        List3.Items.Add("أدنى سعر مبيع وحدة2") : Field_List3.Items.Add("[WSale2]")
        List3.Items.Add("وسطي السعر وحدة2") : Field_List3.Items.Add("[ASale2]")
        List3.Items.Add("ملاحظات") : Field_List3.Items.Add("[Note]")
    End Sub
    ''' <summary>
    ''' Chooses and resets the value input for the target column in Field_List.Text, so
    ''' Field_List.SelectedIndex must already follow List1 before this is called. Money and SGroup
    ''' targets fill List2 from the ACC_Y and Stock_W tables through the provider that DatabaseType
    ''' selects. NoPec and NoTK get fixed choices, and every other target gets Text1.
    ''' </summary>
    Private Sub Read_List2()
        ' If a lookup table returns no rows, List2.Items(0) raises an error and this setting
        ' resumes past it, leaving List2 with no preselected text.
        On Error Resume Next

        List2.Items.Clear()
        If Field_List.Text = "[Money]" Then
            If DatabaseType = DBType.SqlServer Then
                ' All three providers share the global command and reader objects, so each reader
                ' is closed before the same command is reused for another query.
                GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]" : GDR = GSQLCmd.ExecuteReader
                Do While GDR.Read : List2.Items.Add(GDR.Item("Money")) : Loop : GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [ACC_Y]" : AccessDR = AccessCmd.ExecuteReader
                Do While AccessDR.Read : List2.Items.Add(AccessDR.Item("Money")) : Loop : AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM ACC_Y" : MyDR = MySQLCmd.ExecuteReader
                ' After loading, only List2 stays visible and its first row is preselected, so the
                ' field + value choice is later withheld for this target because List2 is visible.
                Do While MyDR.Read : List2.Items.Add(MyDR.Item("Money")) : Loop : MyDR.Close()
            End If : Text1.Visible = False : Date1.Visible = False : List2.Visible = True : List2.Text = List2.Items(0).ToString

        ElseIf Field_List.Text = "[SGroup]" Then
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_W]" : GDR = GSQLCmd.ExecuteReader
                Do While GDR.Read : List2.Items.Add(GDR.Item("Name")) : Loop : GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_W]" : AccessDR = AccessCmd.ExecuteReader
                Do While AccessDR.Read : List2.Items.Add(AccessDR.Item("Name")) : Loop : AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_W" : MyDR = MySQLCmd.ExecuteReader
                Do While MyDR.Read : List2.Items.Add(MyDR.Item("Name")) : Loop : MyDR.Close()
            End If : Text1.Visible = False : Date1.Visible = False : List2.Visible = True : List2.Text = List2.Items(0).ToString

        ElseIf Field_List.Text = "[NoPec]" Then
            ' The chosen label is stored as shown in NoPec, and OK_Button also writes its
            ' To_English form into NoPecE.
            List2.Items.Add("مخزنية") : List2.Items.Add("لامخزنية")
            Text1.Visible = False : Date1.Visible = False : List2.Visible = True : List2.Text = "مخزنية"

        ElseIf Field_List.Text = "[NoTK]" Then
            ' Five costing methods, stored as text in NoTK; OK_Button also writes the To_English
            ' form into NoTKE.
            List2.Items.Add("آخر سعر تكلفة")
            List2.Items.Add("أعلى سعر تكلفة")
            List2.Items.Add("وسطي التكلفة")
            List2.Items.Add("أدنى سعر تكلفة")
            List2.Items.Add("سعر تكلفة ثابت")
            Text1.Visible = False : Date1.Visible = False : List2.Visible = True : List2.Text = "آخر سعر تكلفة"
        Else
            If Field_List.Text = "[Date]" Then
                ' The date picker starts at today's date without a time part.
                List2.Visible = False : Text1.Visible = False : Date1.Visible = True : Date1.Text = Now.Date
            Else
                ' Free-text input is used for every column not handled above.
                List2.Visible = False : Date1.Visible = False : Text1.Visible = True
                ' Types_List.Text follows the index set from List1, so an S column starts blank
                ' and an N column starts at "0", which Val reads as 0.
                If Types_List.Text = "S" Then Text1.Text = ""
                If Types_List.Text = "N" Then Text1.Text = "0"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds three lists of 58 entries each, kept index-aligned: the caption shown in List1, the
    ''' bracketed column name in Field_List, and the type code in Types_List. Of these, 42 columns
    ''' are marked N and 16 are marked S.
    ''' </summary>
    Private Sub FrmChangeA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        List1.Items.Clear() : Text1.Clear()
        ' List3 is filled before List1's index is set below, so the selection handler can copy
        ' that index into List3.
        Call Read_List3()
        Field_List.Items.Clear() : Types_List.Items.Clear()
        List1.Items.Add("إسم المادة بالعربي") : Field_List.Items.Add("[NameA]") : Types_List.Items.Add("S")
        List1.Items.Add("إسم المادة بالإنكليزي") : Field_List.Items.Add("[NameE]") : Types_List.Items.Add("S")
        List1.Items.Add("نوع المادة") : Field_List.Items.Add("[NoPec]") : Types_List.Items.Add("S")
        List1.Items.Add("المجموعة") : Field_List.Items.Add("[SGroup]") : Types_List.Items.Add("S")
        List1.Items.Add("المواصفات") : Field_List.Items.Add("[Quality]") : Types_List.Items.Add("S")
        List1.Items.Add("القياس") : Field_List.Items.Add("[Mensure]") : Types_List.Items.Add("S")
        List1.Items.Add("المصدر") : Field_List.Items.Add("[Source]") : Types_List.Items.Add("S")
        List1.Items.Add("مكان التواجد") : Field_List.Items.Add("[Place]") : Types_List.Items.Add("S")
        List1.Items.Add("الشركة الصانعة") : Field_List.Items.Add("[Maker]") : Types_List.Items.Add("S")
        List1.Items.Add("اللون") : Field_List.Items.Add("[Color]") : Types_List.Items.Add("S")
        List1.Items.Add("بلد المنشأ") : Field_List.Items.Add("[Origin]") : Types_List.Items.Add("S")
        List1.Items.Add("الوزن") : Field_List.Items.Add("[GCode]") : Types_List.Items.Add("S")
        List1.Items.Add("الوحدة 1") : Field_List.Items.Add("[Type1]") : Types_List.Items.Add("S")
        List1.Items.Add("الوحدة 2") : Field_List.Items.Add("[Type2]") : Types_List.Items.Add("S")
        List1.Items.Add("معدل التحويل") : Field_List.Items.Add("[NumType]") : Types_List.Items.Add("N")
        List1.Items.Add("الحد الأدنى") : Field_List.Items.Add("[NumLow]") : Types_List.Items.Add("N")
        List1.Items.Add("الحد الأعلى") : Field_List.Items.Add("[NumHigh]") : Types_List.Items.Add("N")
        List1.Items.Add("نسبة الحسم") : Field_List.Items.Add("[NH]") : Types_List.Items.Add("N")
        List1.Items.Add("ضريبة المبيعات") : Field_List.Items.Add("[VAT]") : Types_List.Items.Add("N")
        List1.Items.Add("العملة المعتمدة") : Field_List.Items.Add("[Money]") : Types_List.Items.Add("S")
        List1.Items.Add("طريقة التكلفة") : Field_List.Items.Add("[NoTK]") : Types_List.Items.Add("S")
        List1.Items.Add("آخر سعر شراء وحدة1") : Field_List.Items.Add("[Pur01]") : Types_List.Items.Add("N")
        List1.Items.Add("آخر سعر كلفة وحدة1") : Field_List.Items.Add("[Pur02]") : Types_List.Items.Add("N")
        List1.Items.Add("أعلى سعر كلفة وحدة1") : Field_List.Items.Add("[Pur03]") : Types_List.Items.Add("N")
        List1.Items.Add("وسطي الكلفة وحدة1") : Field_List.Items.Add("[Pur04]") : Types_List.Items.Add("N")
        List1.Items.Add("أدنى سعر كلفة وحدة1") : Field_List.Items.Add("[Pur05]") : Types_List.Items.Add("N")
        List1.Items.Add("كلفة ثابتة وحدة1") : Field_List.Items.Add("[Pur06]") : Types_List.Items.Add("N")
        List1.Items.Add("آخر سعر شراء وحدة2") : Field_List.Items.Add("[Pur11]") : Types_List.Items.Add("N")
        List1.Items.Add("آخر سعر كلفة وحدة2") : Field_List.Items.Add("[Pur12]") : Types_List.Items.Add("N")
        List1.Items.Add("أعلى سعر كلفة وحدة2") : Field_List.Items.Add("[Pur13]") : Types_List.Items.Add("N")
        List1.Items.Add("وسطي الكلفة وحدة2") : Field_List.Items.Add("[Pur14]") : Types_List.Items.Add("N")
        List1.Items.Add("أدنى سعر كلفة وحدة2") : Field_List.Items.Add("[Pur15]") : Types_List.Items.Add("N")
        List1.Items.Add("كلفة ثابتة وحدة2") : Field_List.Items.Add("[Pur16]") : Types_List.Items.Add("N")
        List1.Items.Add("شراء أول المدة وحدة1") : Field_List.Items.Add("[PurF11]") : Types_List.Items.Add("N")
        List1.Items.Add("كلفة أول المدة وحدة1") : Field_List.Items.Add("[PurF12]") : Types_List.Items.Add("N")
        List1.Items.Add("شراء أول المدة وحدة2") : Field_List.Items.Add("[PurF21]") : Types_List.Items.Add("N")
        List1.Items.Add("كلفة أول المدة وحدة2") : Field_List.Items.Add("[PurF22]") : Types_List.Items.Add("N")
        List1.Items.Add("جملة وحدة1") : Field_List.Items.Add("[Sale01]") : Types_List.Items.Add("N")
        List1.Items.Add("نصف جملة وحدة1") : Field_List.Items.Add("[Sale02]") : Types_List.Items.Add("N")
        List1.Items.Add("الموزع وحدة1") : Field_List.Items.Add("[Sale03]") : Types_List.Items.Add("N")
        List1.Items.Add("التصدير وحدة1") : Field_List.Items.Add("[Sale04]") : Types_List.Items.Add("N")
        List1.Items.Add("المفرق وحدة1") : Field_List.Items.Add("[Sale05]") : Types_List.Items.Add("N")
        List1.Items.Add("المستهلك وحدة1") : Field_List.Items.Add("[Sale06]") : Types_List.Items.Add("N")
        List1.Items.Add("جملة وحدة2") : Field_List.Items.Add("[Sale11]") : Types_List.Items.Add("N")
        List1.Items.Add("نصف جملة وحدة2") : Field_List.Items.Add("[Sale12]") : Types_List.Items.Add("N")
        List1.Items.Add("الموزع وحدة2") : Field_List.Items.Add("[Sale13]") : Types_List.Items.Add("N")
        List1.Items.Add("التصدير وحدة2") : Field_List.Items.Add("[Sale14]") : Types_List.Items.Add("N")
        List1.Items.Add("المفرق وحدة2") : Field_List.Items.Add("[Sale15]") : Types_List.Items.Add("N")
        List1.Items.Add("المستهلك وحدة2") : Field_List.Items.Add("[Sale16]") : Types_List.Items.Add("N")
        List1.Items.Add("آخر سعر مبيع وحدة1") : Field_List.Items.Add("[LSale1]") : Types_List.Items.Add("N")
        List1.Items.Add("أعلى سعر مبيع وحدة1") : Field_List.Items.Add("[OSale1]") : Types_List.Items.Add("N")
        List1.Items.Add("أدنى سعر مبيع وحدة1") : Field_List.Items.Add("[WSale1]") : Types_List.Items.Add("N")
        List1.Items.Add("وسطي السعر وحدة1") : Field_List.Items.Add("[ASale1]") : Types_List.Items.Add("N")
        List1.Items.Add("آخر سعر مبيع وحدة2") : Field_List.Items.Add("[LSale2]") : Types_List.Items.Add("N")
        List1.Items.Add("أعلى سعر مبيع وحدة2") : Field_List.Items.Add("[OSale2]") : Types_List.Items.Add("N")
        List1.Items.Add("أدنى سعر مبيع وحدة2") : Field_List.Items.Add("[WSale2]") : Types_List.Items.Add("N")
        List1.Items.Add("وسطي السعر وحدة2") : Field_List.Items.Add("[ASale2]") : Types_List.Items.Add("N")
        List1.Items.Add("ملاحظات") : Field_List.Items.Add("[Note]") : Types_List.Items.Add("S")
        ' Moving List1 from no selection to index 0 raises List1_SelectedIndexChanged, which syncs
        ' the lookups, calls Read_List2 and rebuilds the formula list before the combo text is
        ' set.
        List1.SelectedIndex = 0 : ComboBox1.Text = "= قيمة ثابتة"
    End Sub
    ''' <summary>
    ''' Keeps the hidden lookups on List1's index, resets the input through Read_List2, then offers
    ''' formulas that fit the column type. For an N column such as NumLow there are seven choices:
    ''' fixed value, field + value, field - value, field × value, field ÷ value, value - field and
    ''' value ÷ field. An S column typed in Text1, such as Note, gets fixed value, field + value and
    ''' value + field. An S column with a pick list, such as Money, gets only fixed value.
    ''' </summary>
    Private Sub List1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles List1.SelectedIndexChanged
        On Error Resume Next

        Types_List.SelectedIndex = List1.SelectedIndex
        Field_List.SelectedIndex = List1.SelectedIndex
        ' No formula is active while Read_List2 resets the input box.
        ComboBox1.SelectedIndex = -1
        ' Read_List2 must run before the checks below, because they test the List2 visibility that
        ' it has just set.
        Call Read_List2()
        ComboBox1.Items.Clear : ComboBox1.Items.Add("= قيمة ثابتة")

        ' Field + value is offered only when the value is typed, because List2 is hidden then.
        If ((Types_List.Items(List1.SelectedIndex) = "N" Or Types_List.Items(List1.SelectedIndex) = "S") And List2.Visible = False) Then _
            ComboBox1.Items.Add("= الحقل + قيمة")
        If Types_List.Items(List1.SelectedIndex) = "N" Then ComboBox1.Items.Add("= الحقل - قيمة")
        If Types_List.Items(List1.SelectedIndex) = "N" Then
            ComboBox1.Items.Add("= الحقل × قيمة")
            ComboBox1.Items.Add("= الحقل ÷ قيمة")
            ComboBox1.Items.Add("= قيمة - الحقل")
            ComboBox1.Items.Add("= قيمة ÷ الحقل")
        End If
        If Types_List.Items(List1.SelectedIndex) = "S" And List2.Visible = False Then ComboBox1.Items.Add("= قيمة + الحقل")
        ' On MySQL any S column is limited to a fixed value, and the list built above is replaced.
        If DatabaseType = DBType.MySQL And Types_List.Items(List1.SelectedIndex) = "S" Then
            ComboBox1.Items.Clear() : _
            ComboBox1.Items.Add("= قيمة ثابتة")
        End If

        ' Restoring the default text leaves List3 hidden until another formula is chosen in
        ' ComboBox1_SelectedIndexChanged.
        ComboBox1.Text = "= قيمة ثابتة"
        ' The source column defaults to the target itself, so choosing field + value with 5 on
        ' NumLow gives [NumLow] = Round([NumLow] + 5, digits).
        List3.SelectedIndex = List1.SelectedIndex : Field_List3.SelectedIndex = List3.SelectedIndex
    End Sub
    ''' <summary>
    ''' Runs for both List2 and List3 changes, but only while List2 is the visible input, since
    ''' Text1 and Date1 otherwise supply the value. Label5 gets the readable form with captions, and
    ''' SSet gets the SQL form with column names, with single quotes doubled; a group named A'B
    ''' becomes [SGroup] = 'A''B'.
    ''' </summary>
    Private Sub List2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles List2.SelectedIndexChanged, List3.SelectedIndexChanged
        If List2.Visible = False Then Exit Sub

        Field_List3.SelectedIndex = List3.SelectedIndex

        Select Case ComboBox1.Text
            Case "= قيمة ثابتة"
                Label5.Text = List1.Text & " = '" & List2.Text & "'"
                SSet = Field_List.Text & " = '" & Replace(List2.Text, "'", "''") & "'"
            Case "= الحقل + قيمة"
                Label5.Text = List1.Text & " = " & List3.Text & " + '" & List2.Text & "'"
                ' The preview shows + while the SQL joins the column and the literal with the &
                ' operator.
                SSet = Field_List.Text & " = " & Field_List3.Text & " & '" & Replace(List2.Text, "'", "''") & "'"
            Case "= قيمة + الحقل"
                Label5.Text = List1.Text & " = " & List2.Text & " + '" & List3.Text & "'"
                SSet = Field_List.Text & " = '" & Replace(List2.Text, "'", "''") & "' & " & Field_List3.Text
        End Select
    End Sub
    ''' <summary>
    ''' Writes the chosen date using each provider's literal syntax: quotes for SQL Server and
    ''' MySQL, # delimiters for Access. The preview uses a fixed display format, while SSet uses
    ''' S_Date.
    ''' </summary>
    Private Sub Date1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Date1.ValueChanged
        If DatabaseType = DBType.SqlServer Then
            Label5.Text = List1.Text & " = '" & Format(Date1.Value, "dd/MM/yyyy") & "'"
            SSet = Field_List.Text & " = '" & Format(Date1.Value, S_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            Label5.Text = List1.Text & " = #" & Format(Date1.Value, "dd/MM/yyyy") & "#"
            SSet = Field_List.Text & " = #" & Format(Date1.Value, S_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            Label5.Text = List1.Text & " = '" & Format(Date1.Value, "yyyy-MM-dd") & "'"
            SSet = Field_List.Text & " = '" & Format(Date1.Value, S_Date) & "'"
        End If
    End Sub
    ''' <summary>
    ''' Also runs on List3 changes, so SSet follows both the typed value and the chosen source
    ''' column. S values are quoted with their single quotes doubled. N values pass through Val,
    ''' which reads leading digits and gives 0 for empty or non-numeric text, and each arithmetic
    ''' result is wrapped in Round with Users_Digits places. For example, field + value on Pur01
    ''' with "2.5" and Users_Digits of 2 gives [Pur01] = Round([Pur01] + 2.5, 2).
    ''' </summary>
    Private Sub Text1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text1.TextChanged, List3.SelectedIndexChanged
        Field_List3.SelectedIndex = List3.SelectedIndex

        Select Case ComboBox1.Text
            Case "= قيمة ثابتة"
                If Types_List.Text = "S" Then
                    Label5.Text = List1.Text & " = '" & Text1.Text & "'"
                    SSet = Field_List.Text & " = '" & Replace(Text1.Text, "'", "''") & "'"
                ElseIf Types_List.Text = "N" Then
                    Label5.Text = List1.Text & " = " & Val(Text1.Text)
                    SSet = Field_List.Text & " = " & Val(Text1.Text)
                End If
            Case "= الحقل + قيمة"
                ' Field + value joins text for S columns and adds numbers for N columns.
                If Types_List.Text = "S" Then
                    Label5.Text = List1.Text & " = " & List3.Text & " + '" & Text1.Text & "'"
                    SSet = Field_List.Text & " = " & Field_List3.Text & " & '" & Replace(Text1.Text, "'", "''") & "'"
                ElseIf Types_List.Text = "N" Then
                    Label5.Text = List1.Text & " = " & List3.Text & " + " & Val(Text1.Text)
                    SSet = Field_List.Text & " = Round(" & Field_List3.Text & " + " & Val(Text1.Text) & ", " & Users_Digits & ")"
                End If
            Case "= الحقل - قيمة"
                Label5.Text = List1.Text & " = " & List3.Text & " - " & Val(Text1.Text)
                SSet = Field_List.Text & " = Round(" & Field_List3.Text & " - " & Val(Text1.Text) & ", " & Users_Digits & ")"
            Case "= الحقل × قيمة"
                Label5.Text = List1.Text & " = " & List3.Text & " × " & Val(Text1.Text)
                SSet = Field_List.Text & " = Round(" & Field_List3.Text & " * " & Val(Text1.Text) & ", " & Users_Digits & ")"
            Case "= الحقل ÷ قيمة"
                ' An empty or zero divisor is replaced by 1 before the SQL is built; setting Text1
                ' raises this handler again, and both passes produce / 1.
                If Val(Text1.Text) = 0 Then Text1.Text = 1
                Label5.Text = List1.Text & " = " & List3.Text & " ÷ " & Val(Text1.Text)
                SSet = Field_List.Text & " = Round(" & Field_List3.Text & " / " & Val(Text1.Text) & ", " & Users_Digits & ")"
            Case "= قيمة - الحقل"
                Label5.Text = List1.Text & " = " & Val(Text1.Text) & " - " & List3.Text
                SSet = Field_List.Text & " = Round(" & Val(Text1.Text) & " - " & Field_List3.Text & ", " & Users_Digits & ")"
            Case "= قيمة ÷ الحقل"
                Label5.Text = List1.Text & " = " & Val(Text1.Text) & " ÷ " & List3.Text
                SSet = Field_List.Text & " = Round(" & Val(Text1.Text) & " / " & Field_List3.Text & ", " & Users_Digits & ")"
            ' Puts the typed text in front of the source column's value, for example '[A]' &
            ' [Note] when the text is [A].
            Case "= قيمة + الحقل"
                Label5.Text = List1.Text & " = '" & Text1.Text & "' + " & List3.Text
                SSet = Field_List.Text & " = '" & Replace(Text1.Text, "'", "''") & "' & " & Field_List3.Text
        End Select
    End Sub
    ''' <summary>
    ''' Runs when the formula changes and also when List3 changes. It shows List3 for every formula
    ''' except the fixed value and rebuilds SSet from whichever input Read_List2 left visible, so
    ''' the preview is correct even before the user edits the value.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged, List3.SelectedIndexChanged
        Field_List3.SelectedIndex = List3.SelectedIndex
        Select Case ComboBox1.Text
            Case "= قيمة ثابتة"
                ' A fixed value uses no source column, so List3 is hidden.
                List3.Visible = False
                If List2.Visible = True Then
                    Label5.Text = List1.Text & " = '" & List2.Text & "'"
                    SSet = Field_List.Text & " = '" & Replace(List2.Text, "'", "''") & "'"
                ElseIf Date1.Visible = True And DatabaseType = DBType.SqlServer Then
                    Label5.Text = List1.Text & " = '" & Format(Date1.Value, "yyyy/MM/dd") & "'"
                    SSet = Field_List.Text & " = '" & Format(Date1.Value, S_Date) & "'"
                ElseIf Date1.Visible = True And DatabaseType = DBType.Access Then
                    Label5.Text = List1.Text & " = #" & Format(Date1.Value, "yyyy/MM/dd") & "#"
                    SSet = Field_List.Text & " = #" & Format(Date1.Value, S_Date) & "#"
                ElseIf Date1.Visible = True And DatabaseType = DBType.MySQL Then
                    Label5.Text = List1.Text & " = '" & Format(Date1.Value, "yyyy-MM-dd") & "'"
                    SSet = Field_List.Text & " = '" & Format(Date1.Value, S_Date) & "'"
                ElseIf Text1.Visible = True Then
                    If Types_List.Text = "S" Then
                        Label5.Text = List1.Text & " = '" & Text1.Text & "'"
                        SSet = Field_List.Text & " = '" & Replace(Text1.Text, "'", "''") & "'"
                    ElseIf Types_List.Text = "N" Then
                        Label5.Text = List1.Text & " = " & Val(Text1.Text)
                        SSet = Field_List.Text & " = " & Val(Text1.Text)
                    End If
                End If
            Case "= الحقل + قيمة"
                List3.Visible = True
                ' Uses the pick-list value when List2 is visible and otherwise falls back to the
                ' typed value in Text1.
                If List2.Visible = True And Types_List.Text <> "B" Then
                    Label5.Text = List1.Text & " = " & List3.Text & " + '" & List2.Text & "'"
                    SSet = Field_List.Text & " = " & Field_List3.Text & " & '" & Replace(List2.Text, "'", "''") & "'"
                ElseIf Text1.Visible = True Then
                    If Types_List.Text = "S" Then
                        Label5.Text = List1.Text & " = " & List3.Text & " + '" & Text1.Text & "'"
                        SSet = Field_List.Text & " = " & Field_List3.Text & " & '" & Replace(Text1.Text, "'", "''") & "'"
                    ElseIf Types_List.Text = "N" Then
                        Label5.Text = List1.Text & " = " & List3.Text & " + " & Val(Text1.Text)
                        SSet = Field_List.Text & " = Round(" & Field_List3.Text & " + " & Val(Text1.Text) & ", " & Users_Digits & ")"
                    End If
                End If
            Case "= الحقل - قيمة"
                List3.Visible = True
                Label5.Text = List1.Text & " = " & List3.Text & " - " & Val(Text1.Text)
                SSet = Field_List.Text & " = Round(" & Field_List3.Text & " - " & Val(Text1.Text) & ", " & Users_Digits & ")"
            Case "= الحقل × قيمة"
                List3.Visible = True
                Label5.Text = List1.Text & " = " & List3.Text & " × " & Val(Text1.Text)
                SSet = Field_List.Text & " = Round(" & Field_List3.Text & " * " & Val(Text1.Text) & ", " & Users_Digits & ")"
            Case "= الحقل ÷ قيمة"
                ' The same zero-divisor guard as in Text1_TextChanged; setting Text1 here also
                ' raises that handler.
                List3.Visible = True : If Val(Text1.Text) = 0 Then Text1.Text = 1
                Label5.Text = List1.Text & " = " & List3.Text & " ÷ " & Val(Text1.Text)
                SSet = Field_List.Text & " = Round(" & Field_List3.Text & " / " & Val(Text1.Text) & ", " & Users_Digits & ")"
            Case "= قيمة - الحقل"
                List3.Visible = True
                Label5.Text = List1.Text & " = " & Val(Text1.Text) & " - " & List3.Text
                SSet = Field_List.Text & " = Round(" & Val(Text1.Text) & " - " & Field_List3.Text & ", " & Users_Digits & ")"
            Case "= قيمة ÷ الحقل"
                List3.Visible = True
                Label5.Text = List1.Text & " = " & Val(Text1.Text) & " ÷ " & List3.Text
                SSet = Field_List.Text & " = Round(" & Val(Text1.Text) & " / " & Field_List3.Text & ", " & Users_Digits & ")"
            Case "= قيمة + الحقل"
                List3.Visible = True
                Label5.Text = List1.Text & " = '" & Text1.Text & "' + " & List3.Text
                SSet = Field_List.Text & " = '" & Replace(Text1.Text, "'", "''") & "' & " & Field_List3.Text
        End Select
    End Sub
    ''' <summary>
    ''' Applies the change only when the user answers Yes; No or Cancel return without changes and
    ''' leave the dialog open. The main update writes SSet, stamps LastDate with today's date in
    ''' S_Date format and sets GNum to 0 for the rows SFilter selects. Targets that have a companion
    ''' column then get a second update with the same filter.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' A failing step stops the remaining updates, reports the error and leaves the dialog open.
        On Error GoTo UpdateFailed

        If MsgBox("إنتبه ! أنت على وشك تغيير لا يمكنك الرجوع عنه  ، فهل أنت متأكد من التغيير ؟", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle) = MsgBoxResult.Yes Then
            ' SSet already starts with the target assignment, so the extra columns are joined
            ' after a comma.
            Data_UpDate("Stock_A", SSet & ", [LastDate] = '" & Format(Now.Date, S_Date) & "', GNum = 0", SFilter)

            Select Case Field_List.Text
                Case "[NoPec]"
                    ' NoPecE keeps the To_English form of the chosen type label.
                    Data_UpDate("Stock_A", "[NoPecE] = '" & To_English(List2.Text) & "', GNum = 0", SFilter)
                Case "[Money]"
                    ' The currency's RMoney value is read from the ACC_Y row whose Money equals
                    ' the chosen currency, and then copied into Stock_A.
                    Dim RMoney As String = ""
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y] Where [Money] = '" & Replace(List2.Text, "'", "''") & "'"
                        ' If no ACC_Y row matches, Read returns False and reading Item fails,
                        ' which stops the change before RMoney is written.
                        GDR = GSQLCmd.ExecuteReader() : GDR.Read() : RMoney = GDR.Item("RMoney") : GDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y] Where [Money] = '" & Replace(List2.Text, "'", "''") & "'"
                        AccessDR = AccessCmd.ExecuteReader() : AccessDR.Read() : RMoney = AccessDR.Item("RMoney") : AccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y Where Money = '" & Replace(List2.Text, "'", "''") & "'"
                        MyDR = MySQLCmd.ExecuteReader() : MyDR.Read() : RMoney = MyDR.Item("RMoney") : MyDR.Close()
                    End If
                    ' RMoney is quoted as text, in the same way the lookup returned it.
                    Data_UpDate("Stock_A", "[RMoney] = '" & RMoney & "', GNum = 0", SFilter)
                Case "[NoTK]"
                    ' NoTKE keeps the To_English form of the chosen costing method.
                    Data_UpDate("Stock_A", "[NoTKE] = '" & To_English(List2.Text) & "', GNum = 0", SFilter)
            End Select

            ' A Yes result tells the caller that rows were changed.
            Me.DialogResult = Windows.Forms.DialogResult.Yes : Me.Close()
        End If
        ' Keeps the normal path from running into the error handler below.
        Exit Sub
UpdateFailed:
        ' Shows the error text, calls Close_Net and stays in the dialog, so the user can retry or
        ' cancel.
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
        Close_Net()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Closes without writing anything.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel : Me.Close()
    End Sub
    ''' <summary>
    ''' For N columns, only backspace (8), minus (45), period (46) and digits 48 to 57 are let
    ''' through, because And binds tighter than Or, so the test reads as 8, 45, 46 or a digit. For S
    ''' columns only the single quote (39) is blocked, while the handlers above still double any
    ''' quote that reaches Text1.
    ''' </summary>
    Private Sub Text1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        If Types_List.Items(List1.SelectedIndex) = "N" Then
            If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then
                e.Handled = False
            Else
                e.Handled = True
            End If
        Else
            If e.KeyChar = Chr(39) Then e.Handled = True
        End If
    End Sub
End Class
