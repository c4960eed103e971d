''' <summary>
''' Lets the user pick one product field, choose a fixed value or a formula for it, and apply that
''' change to the rows of Stock_A selected by SFilter. List1, Field_List and Types_List are filled
''' in step at load, so one index gives a field's label, its bracketed column name and its type code
''' ("S" or "N"). List3 and Field_List3 mirror the same order and supply the source field for
''' formulas. Selecting a field configures the input control and formula choices. Each change to the
''' value, date, formula or source field then rebuilds both the preview in Label5 and the SQL
''' assignment in SSet, which OK_Button_Click passes to Data_UpDate.
''' </summary>
Public Class FrmChangeE
    ''' <summary>
    ''' SQL assignment fragment such as "[Color] = 'Red'" or "[Sale01] = Round([Pur02] * 1.1, 2)".
    ''' Every input handler rewrites it, and OK_Button_Click appends the LastDate and GNum
    ''' assignments before sending it.
    ''' </summary>
    Dim SSet As String = ""
    ''' <summary>
    ''' Type code per field, index-aligned with List1: "N" gets numeric key filtering and arithmetic
    ''' formulas, "S" gets quoted text and concatenation formulas.
    ''' </summary>
    Dim Types_List As New ListBox
    ''' <summary>
    ''' Bracketed column names, index-aligned with List1. Its Text is the target column on the left
    ''' of every SSet assignment.
    ''' </summary>
    Dim Field_List As New ListBox

    ''' <summary>
    ''' Escapes a value for a single-quoted SQL literal by doubling each quote, so O'Neil becomes
    ''' O''Neil. Only the shown quoted text values go through it; numbers from Val and formatted
    ''' dates are inserted directly.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Dim s As String = value
        ' MySQL treats a backslash inside a string literal as an escape, so it is doubled first.
        ' For example, a\b is stored as a\b instead of losing the backslash.
        If DatabaseType = DBType.MySQL Then s = s.Replace("\", "\\")
        Return s.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Fills the formula source lists: List3 holds labels and Field_List3 holds column names, in
    ''' exactly the order used at load for List1. Because of that, setting List3.SelectedIndex to
    ''' List1.SelectedIndex picks the same field as the default source.
    ''' </summary>
    Private Sub Read_List3()
        On Error Resume Next
        List3.Items.Clear()
        Field_List3.Items.Clear()
        ' Each line adds a label and its column at the same index. Inserting or reordering one
        ' entry here requires the same change in FrmChangeE_Load, or formulas will read the wrong
        ' column.
        List3.Items.Add("Product Name1") : Field_List3.Items.Add("[NameA]")
        List3.Items.Add("Product Name2") : Field_List3.Items.Add("[NameE]")
        List3.Items.Add("Product Type") : Field_List3.Items.Add("[NoPecE]")
        List3.Items.Add("Group") : Field_List3.Items.Add("[SGroup]")
        List3.Items.Add("Specifications") : Field_List3.Items.Add("[Quality]")
        List3.Items.Add("Size") : Field_List3.Items.Add("[Mensure]")
        List3.Items.Add("Source") : Field_List3.Items.Add("[Source]")
        List3.Items.Add("Place") : Field_List3.Items.Add("[Place]")
        List3.Items.Add("Manufacturer") : Field_List3.Items.Add("[Maker]")
        List3.Items.Add("Color") : Field_List3.Items.Add("[Color]")
        List3.Items.Add("Origin") : Field_List3.Items.Add("[Origin]")
        List3.Items.Add("Weight") : Field_List3.Items.Add("[GCode]")
        List3.Items.Add("Type 1") : Field_List3.Items.Add("[Type1]")
        List3.Items.Add("Type 2") : Field_List3.Items.Add("[Type2]")
        List3.Items.Add("Conversion Rate") : Field_List3.Items.Add("[NumType]")
        List3.Items.Add("Minimum") : Field_List3.Items.Add("[NumLow]")
        List3.Items.Add("Maximum") : Field_List3.Items.Add("[NumHigh]")
        List3.Items.Add("Discount Rate") : Field_List3.Items.Add("[NH]")
        List3.Items.Add("VAT") : Field_List3.Items.Add("[VAT]")
        List3.Items.Add("Currency") : Field_List3.Items.Add("[Money]")
        List3.Items.Add("Pricing Method") : Field_List3.Items.Add("[NoTKE]")
        List3.Items.Add("Last Purchases Type1") : Field_List3.Items.Add("[Pur01]")
        List3.Items.Add("Last Cost Type1") : Field_List3.Items.Add("[Pur02]")
        List3.Items.Add("Maximum Cost Type1") : Field_List3.Items.Add("[Pur03]")
        List3.Items.Add("Average Cost Type1") : Field_List3.Items.Add("[Pur04]")
        List3.Items.Add("Minimum Cost Type1") : Field_List3.Items.Add("[Pur05]")
        List3.Items.Add("Fixed Cost Type1") : Field_List3.Items.Add("[Pur06]")
        List3.Items.Add("Last Purchases Type2") : Field_List3.Items.Add("[Pur11]")
        List3.Items.Add("Last Cost Type2") : Field_List3.Items.Add("[Pur12]")
        List3.Items.Add("Maximum Cost Type2") : Field_List3.Items.Add("[Pur13]")
        List3.Items.Add("Average Cost Type2") : Field_List3.Items.Add("[Pur14]")
        List3.Items.Add("Minimum Cost Type2") : Field_List3.Items.Add("[Pur15]")
        List3.Items.Add("Fixed Cost Type2") : Field_List3.Items.Add("[Pur16]")
        List3.Items.Add("Opening Purchase Price Type1") : Field_List3.Items.Add("[PurF11]")
        List3.Items.Add("Opening Cost Price Type1") : Field_List3.Items.Add("[PurF12]")
        List3.Items.Add("Opening Purchase Price Type2") : Field_List3.Items.Add("[PurF21]")
        List3.Items.Add("Opening Cost Price Type2") : Field_List3.Items.Add("[PurF22]")
        List3.Items.Add("Wholesale Price Type1") : Field_List3.Items.Add("[Sale01]")
        List3.Items.Add("Semi-Wholesale Price Type1") : Field_List3.Items.Add("[Sale02]")
        List3.Items.Add("Distributor Price Type1") : Field_List3.Items.Add("[Sale03]")
        List3.Items.Add("Export Price Type1") : Field_List3.Items.Add("[Sale04]")
        List3.Items.Add("Retail Price Type1") : Field_List3.Items.Add("[Sale05]")
        List3.Items.Add("Consumer Price Type1") : Field_List3.Items.Add("[Sale06]")
        List3.Items.Add("Wholesale Price Type2") : Field_List3.Items.Add("[Sale11]")
        List3.Items.Add("Semi-Wholesale Price Type2") : Field_List3.Items.Add("[Sale12]")
        List3.Items.Add("Distributor Price Type2") : Field_List3.Items.Add("[Sale13]")
        List3.Items.Add("Export Price Type2") : Field_List3.Items.Add("[Sale14]")
        List3.Items.Add("Retail Price Type2") : Field_List3.Items.Add("[Sale15]")
        List3.Items.Add("Consumer Price Type2") : Field_List3.Items.Add("[Sale16]")
        List3.Items.Add("Last Sale Type1") : Field_List3.Items.Add("[LSale1]")
        List3.Items.Add("Maximum Sale Type1") : Field_List3.Items.Add("[OSale1]")
        List3.Items.Add("Minimum Sale Type1") : Field_List3.Items.Add("[WSale1]")
        List3.Items.Add("Average Sale Type1") : Field_List3.Items.Add("[ASale1]")
        List3.Items.Add("Last Sale Type2") : Field_List3.Items.Add("[LSale2]")
        List3.Items.Add("Maximum Sale Type2") : Field_List3.Items.Add("[OSale2]")
        List3.Items.Add("Minimum Sale Type2") : Field_List3.Items.Add("[WSale2]")
        List3.Items.Add("Average Sale Type2") : Field_List3.Items.Add("[ASale2]")
        List3.Items.Add("Notes") : Field_List3.Items.Add("[Note]")
    End Sub
    ''' <summary>
    ''' Chooses the input control for the field now selected in Field_List. Lookup fields get the
    ''' List2 drop-down, a date field gets Date1, and every other field gets Text1 with a
    ''' type-appropriate start value. List1_SelectedIndexChanged reads List2.Visible afterwards to
    ''' decide which formulas to offer, so the visibility set here matters beyond display.
    ''' </summary>
    Private Sub Read_List2()
        On Error Resume Next
        List2.Items.Clear()
        ' Currency choices come from the Money column of every ACC_Y row. The same table later
        ' supplies RMoney in OK_Button_Click.
        If Field_List.Text = "[Money]" Then
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [ACC_Y]"
                GDR = GSQLCmd.ExecuteReader
                Do While GDR.Read
                    List2.Items.Add(GDR("Money"))
                Loop
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [ACC_Y]"
                AccessDR = AccessCmd.ExecuteReader
                Do While AccessDR.Read
                    List2.Items.Add(AccessDR("Money"))
                Loop
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM ACC_Y"
                MyDR = MySQLCmd.ExecuteReader
                Do While MyDR.Read
                    List2.Items.Add(MyDR("Money"))
                Loop
                MyDR.Close()
            End If
            Text1.Visible = False
            Date1.Visible = False
            List2.Visible = True
            ' Defaults to the first row read. If the table returns no rows, Items(0) raises an
            ' error that On Error Resume Next skips, so List2 is left without a value and the sub
            ' still exits here.
            List2.Text = List2.Items(0).ToString
            Exit Sub
        End If

        ' Group choices are the Name column of every Stock_W row.
        If Field_List.Text = "[SGroup]" Then
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_W]"
                GDR = GSQLCmd.ExecuteReader
                Do While GDR.Read
                    List2.Items.Add(GDR("Name"))
                Loop
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_W]"
                AccessDR = AccessCmd.ExecuteReader
                Do While AccessDR.Read
                    List2.Items.Add(AccessDR("Name"))
                Loop
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_W"
                MyDR = MySQLCmd.ExecuteReader
                Do While MyDR.Read
                    List2.Items.Add(MyDR("Name"))
                Loop
                MyDR.Close()
            End If
            Text1.Visible = False
            Date1.Visible = False
            List2.Visible = True
            List2.Text = List2.Items(0).ToString
            Exit Sub
        End If

        ' Fixed two-item list. OK_Button_Click also writes To_Arabic of the chosen text into
        ' [NoPec].
        If Field_List.Text = "[NoPecE]" Then
            List2.Items.Add("Stock")
            List2.Items.Add("Unstock")
            Text1.Visible = False
            Date1.Visible = False
            List2.Visible = True
            List2.Text = "Stock"
            Exit Sub
        End If
        ' Fixed list of five pricing methods. OK_Button_Click also writes To_Arabic of the chosen
        ' text into [NoTK].
        If Field_List.Text = "[NoTKE]" Then
            List2.Items.Add("Last Cost Price")
            List2.Items.Add("Maximum Cost Price")
            List2.Items.Add("Average Cost")
            List2.Items.Add("Minimum Cost Price")
            List2.Items.Add("Fixed Cost Price")
            Text1.Visible = False
            Date1.Visible = False
            List2.Visible = True
            List2.Text = "Last Cost Price"
            Exit Sub
        End If

        ' A [Date] field switches to the date picker set to today, and Date1_ValueChanged then
        ' formats the value for the current database.
        If Field_List.Text = "[Date]" Then
            List2.Visible = False : Text1.Visible = False : Date1.Visible = True
            Date1.Text = Now.Date
        Else
            ' Every unmatched field uses free text. The reset gives "S" fields an empty box and
            ' "N" fields "0", so the first numeric preview shows a valid number.
            List2.Visible = False : Date1.Visible = False : Text1.Visible = True
            If Types_List.Text = "S" Then Text1.Text = ""
            If Types_List.Text = "N" Then Text1.Text = "0"
        End If
    End Sub

    ''' <summary>
    ''' Builds the three index-aligned field lists and then selects the first field. That selection
    ''' drives all later setup through List1_SelectedIndexChanged.
    ''' </summary>
    Private Sub FrmChangeE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        List1.Items.Clear() : Text1.Clear()
        ' List3 must be filled before List1 gets a selection, because the selection handler copies
        ' List1.SelectedIndex into List3.
        Read_List3()
        Field_List.Items.Clear() : Types_List.Items.Clear()
        ' Each line adds the label, the column name and the type code at one shared index. All
        ' three lists must keep the same count and order as Read_List3.
        List1.Items.Add("Product Name1") : Field_List.Items.Add("[NameA]") : Types_List.Items.Add("S")
        List1.Items.Add("Product Name2") : Field_List.Items.Add("[NameE]") : Types_List.Items.Add("S")
        List1.Items.Add("Product Type") : Field_List.Items.Add("[NoPecE]") : Types_List.Items.Add("S")
        List1.Items.Add("Group") : Field_List.Items.Add("[SGroup]") : Types_List.Items.Add("S")
        List1.Items.Add("Specifications") : Field_List.Items.Add("[Quality]") : Types_List.Items.Add("S")
        List1.Items.Add("Size") : Field_List.Items.Add("[Mensure]") : Types_List.Items.Add("S")
        List1.Items.Add("Source") : Field_List.Items.Add("[Source]") : Types_List.Items.Add("S")
        List1.Items.Add("Place") : Field_List.Items.Add("[Place]") : Types_List.Items.Add("S")
        List1.Items.Add("Manufacturer") : Field_List.Items.Add("[Maker]") : Types_List.Items.Add("S")
        List1.Items.Add("Color") : Field_List.Items.Add("[Color]") : Types_List.Items.Add("S")
        List1.Items.Add("Origin") : Field_List.Items.Add("[Origin]") : Types_List.Items.Add("S")
        List1.Items.Add("Weight") : Field_List.Items.Add("[GCode]") : Types_List.Items.Add("S")
        List1.Items.Add("Type 1") : Field_List.Items.Add("[Type1]") : Types_List.Items.Add("S")
        List1.Items.Add("Type 2") : Field_List.Items.Add("[Type2]") : Types_List.Items.Add("S")
        List1.Items.Add("Conversion Rate") : Field_List.Items.Add("[NumType]") : Types_List.Items.Add("N")
        List1.Items.Add("Minimum") : Field_List.Items.Add("[NumLow]") : Types_List.Items.Add("N")
        List1.Items.Add("Maximum") : Field_List.Items.Add("[NumHigh]") : Types_List.Items.Add("N")
        List1.Items.Add("Discount Rate") : Field_List.Items.Add("[NH]") : Types_List.Items.Add("N")
        List1.Items.Add("VAT") : Field_List.Items.Add("[VAT]") : Types_List.Items.Add("N")
        List1.Items.Add("Currency") : Field_List.Items.Add("[Money]") : Types_List.Items.Add("S")
        List1.Items.Add("Pricing Method") : Field_List.Items.Add("[NoTKE]") : Types_List.Items.Add("S")
        List1.Items.Add("Last Purchases Type1") : Field_List.Items.Add("[Pur01]") : Types_List.Items.Add("N")
        List1.Items.Add("Last Cost Type1") : Field_List.Items.Add("[Pur02]") : Types_List.Items.Add("N")
        List1.Items.Add("Maximum Cost Type1") : Field_List.Items.Add("[Pur03]") : Types_List.Items.Add("N")
        List1.Items.Add("Average Cost Type1") : Field_List.Items.Add("[Pur04]") : Types_List.Items.Add("N")
        List1.Items.Add("Minimum Cost Type1") : Field_List.Items.Add("[Pur05]") : Types_List.Items.Add("N")
        List1.Items.Add("Fixed Cost Type1") : Field_List.Items.Add("[Pur06]") : Types_List.Items.Add("N")
        List1.Items.Add("Last Purchases Type2") : Field_List.Items.Add("[Pur11]") : Types_List.Items.Add("N")
        List1.Items.Add("Last Cost Type2") : Field_List.Items.Add("[Pur12]") : Types_List.Items.Add("N")
        List1.Items.Add("Maximum Cost Type2") : Field_List.Items.Add("[Pur13]") : Types_List.Items.Add("N")
        List1.Items.Add("Average Cost Type2") : Field_List.Items.Add("[Pur14]") : Types_List.Items.Add("N")
        List1.Items.Add("Minimum Cost Type2") : Field_List.Items.Add("[Pur15]") : Types_List.Items.Add("N")
        List1.Items.Add("Fixed Cost Type2") : Field_List.Items.Add("[Pur16]") : Types_List.Items.Add("N")
        List1.Items.Add("Opening Purchase Price Type1") : Field_List.Items.Add("[PurF11]") : Types_List.Items.Add("N")
        List1.Items.Add("Opening Cost Price Type1") : Field_List.Items.Add("[PurF12]") : Types_List.Items.Add("N")
        List1.Items.Add("Opening Purchase Price Type2") : Field_List.Items.Add("[PurF21]") : Types_List.Items.Add("N")
        List1.Items.Add("Opening Cost Price Type2") : Field_List.Items.Add("[PurF22]") : Types_List.Items.Add("N")
        List1.Items.Add("Wholesale Price Type1") : Field_List.Items.Add("[Sale01]") : Types_List.Items.Add("N")
        List1.Items.Add("Semi-Wholesale Price Type1") : Field_List.Items.Add("[Sale02]") : Types_List.Items.Add("N")
        List1.Items.Add("Distributor Price Type1") : Field_List.Items.Add("[Sale03]") : Types_List.Items.Add("N")
        List1.Items.Add("Export Price Type1") : Field_List.Items.Add("[Sale04]") : Types_List.Items.Add("N")
        List1.Items.Add("Retail Price Type1") : Field_List.Items.Add("[Sale05]") : Types_List.Items.Add("N")
        List1.Items.Add("Consumer Price Type1") : Field_List.Items.Add("[Sale06]") : Types_List.Items.Add("N")
        List1.Items.Add("Wholesale Price Type2") : Field_List.Items.Add("[Sale11]") : Types_List.Items.Add("N")
        List1.Items.Add("Semi-Wholesale Price Type2") : Field_List.Items.Add("[Sale12]") : Types_List.Items.Add("N")
        List1.Items.Add("Distributor Price Type2") : Field_List.Items.Add("[Sale13]") : Types_List.Items.Add("N")
        List1.Items.Add("Export Price Type2") : Field_List.Items.Add("[Sale14]") : Types_List.Items.Add("N")
        List1.Items.Add("Retail Price Type2") : Field_List.Items.Add("[Sale15]") : Types_List.Items.Add("N")
        List1.Items.Add("Consumer Price Type2") : Field_List.Items.Add("[Sale16]") : Types_List.Items.Add("N")
        List1.Items.Add("Last Sale Type1") : Field_List.Items.Add("[LSale1]") : Types_List.Items.Add("N")
        List1.Items.Add("Maximum Sale Type1") : Field_List.Items.Add("[OSale1]") : Types_List.Items.Add("N")
        List1.Items.Add("Minimum Sale Type1") : Field_List.Items.Add("[WSale1]") : Types_List.Items.Add("N")
        List1.Items.Add("Average Sale Type1") : Field_List.Items.Add("[ASale1]") : Types_List.Items.Add("N")
        List1.Items.Add("Last Sale Type2") : Field_List.Items.Add("[LSale2]") : Types_List.Items.Add("N")
        List1.Items.Add("Maximum Sale Type2") : Field_List.Items.Add("[OSale2]") : Types_List.Items.Add("N")
        List1.Items.Add("Minimum Sale Type2") : Field_List.Items.Add("[WSale2]") : Types_List.Items.Add("N")
        List1.Items.Add("Average Sale Type2") : Field_List.Items.Add("[ASale2]") : Types_List.Items.Add("N")
        List1.Items.Add("Notes") : Field_List.Items.Add("[Note]") : Types_List.Items.Add("S")
        ' Selecting index 0 raises List1_SelectedIndexChanged, which sets up the input control,
        ' the formula list and the source field for the first field.
        List1.SelectedIndex = 0
        ' Starts the dialog in fixed-value mode so the value typed or chosen replaces the field
        ' outright.
        ComboBox1.Text = "= Fixed Value"
    End Sub

    ''' <summary>
    ''' Runs when the user picks a target field. It aligns the hidden lists and resets the input,
    ''' then rebuilds the formula choices from the type code and from whether a lookup list is
    ''' shown. Finally it points the source list at the same field.
    ''' </summary>
    Private Sub List1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedIndexChanged
        On Error Resume Next
        ' Types_List.Text and Field_List.Text follow the selected index, and every later handler
        ' reads them as the current field's type and column.
        Types_List.SelectedIndex = List1.SelectedIndex
        Field_List.SelectedIndex = List1.SelectedIndex
        ' No formula is active while Read_List2 resets the input box.
        ComboBox1.SelectedIndex = -1
        Read_List2()
        ComboBox1.Items.Clear()
        ComboBox1.Items.Add("= Fixed Value")
        ' Types_List holds only "S" or "N", so this depends only on List2. Lookup fields are
        ' offered a fixed value, not a formula.
        If (Types_List.Items(List1.SelectedIndex) = "N" Or Types_List.Items(List1.SelectedIndex) = "S") And Not List2.Visible Then ComboBox1.Items.Add("= Field + Value")
        If Types_List.Items(List1.SelectedIndex) = "N" Then ComboBox1.Items.Add("= Field - Value")
        ' Numeric fields also get subtraction, multiplication, division and the reversed forms
        ' where the typed value is the left operand.
        If Types_List.Items(List1.SelectedIndex) = "N" Then
            ComboBox1.Items.Add("= Field × Value") : ComboBox1.Items.Add("= Field ÷ Value")
            ComboBox1.Items.Add("= Value - Field") : ComboBox1.Items.Add("= Value ÷ Field")
        End If

        ' Prefixing text is only offered for free-text string fields.
        If Types_List.Items(List1.SelectedIndex) = "S" And Not List2.Visible Then ComboBox1.Items.Add("= Value + Field")
        ' The string formulas join text with &, which MySQL reads as bitwise AND, so for MySQL
        ' string fields the list is cut back to the fixed value alone.
        If DatabaseType = DBType.MySQL And Types_List.Items(List1.SelectedIndex) = "S" Then
            ComboBox1.Items.Clear()
            ComboBox1.Items.Add("= Fixed Value")
        End If
        ' Restores fixed-value mode after the list was rebuilt.
        ComboBox1.Text = "= Fixed Value"
        ' Defaults the formula source to the target field itself. For example, Maximum Cost Type1
        ' becomes [Pur03] = Round([Pur03] + value, digits) when a formula is chosen.
        List3.SelectedIndex = List1.SelectedIndex
        Field_List3.SelectedIndex = List3.SelectedIndex
    End Sub
    ''' <summary>
    ''' Rebuilds SSet from the List2 choice. It also runs on List3 changes, together with the Text1
    ''' and ComboBox1 handlers, and exits when List2 is hidden so the Text1 handler covers free-text
    ''' fields.
    ''' </summary>
    Private Sub List2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles List2.SelectedIndexChanged, List3.SelectedIndexChanged
        If List2.Visible = False Then Exit Sub
        ' Keeps the column list in step with the visible source list, because SSet uses
        ' Field_List3.Text.
        Field_List3.SelectedIndex = List3.SelectedIndex
        Select Case ComboBox1.Text
            Case "= Fixed Value"
                Label5.Text = List1.Text & " = '" & List2.Text & "'"
                ' For example, choosing "Tools" for Group gives [SGroup] = 'Tools'.
                SSet = Field_List.Text & " = '" & SqlText(List2.Text) & "'"
            Case "= Field + Value"
                Label5.Text = List1.Text & " = " & List3.Text & " + '" & List2.Text & "'"
                ' With Notes as the source this gives [SGroup] = [Note] & 'Tools', which appends
                ' the chosen text to the source column's current value.
                SSet = Field_List.Text & " = " & Field_List3.Text & " & '" & SqlText(List2.Text) & "'"
            Case "= Value + Field"
                Label5.Text = List1.Text & " = " & List2.Text & " + '" & List3.Text & "'"
                SSet = Field_List.Text & " = " & List2.Text & " & '" & Field_List3.Text & "'"
        End Select
    End Sub
    ''' <summary>
    ''' Rebuilds SSet when the date changes. The preview uses a fixed display format, and SSet uses
    ''' S_Date with the literal delimiters of each database.
    ''' </summary>
    Private Sub Date1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Date1.ValueChanged
        If DatabaseType = DBType.SqlServer Then
            Label5.Text = List1.Text & " = '" & Format(Date1.Value, "dd/MM/yyyy") & "'"
            SSet = Field_List.Text & " = '" & Format(Date1.Value, S_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            ' Access (Jet) SQL marks date literals with # rather than quotes.
            Label5.Text = List1.Text & " = #" & Format(Date1.Value, "dd/MM/yyyy") & "#"
            SSet = Field_List.Text & " = #" & Format(Date1.Value, S_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            Label5.Text = List1.Text & " = '" & Format(Date1.Value, "yyyy-MM-dd") & "'"
            SSet = Field_List.Text & " = '" & Format(Date1.Value, S_Date) & "'"
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds SSet from Text1 for the current formula. It also runs on List3 changes, so a new
    ''' source field updates the preview and the assignment.
    ''' </summary>
    Private Sub Text1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text1.TextChanged, List3.SelectedIndexChanged
        Field_List3.SelectedIndex = List3.SelectedIndex
        Select Case ComboBox1.Text
            Case "= Fixed Value"

                If Types_List.Text = "S" Then
                    Label5.Text = List1.Text & " = '" & Text1.Text & "'" : SSet = Field_List.Text & " = '" & SqlText(Text1.Text) & "'"
                ElseIf Types_List.Text = "N" Then
                    ' Val reads the leading number and ignores the rest: "12.5kg" gives 12.5, and
                    ' an empty box gives 0, so a numeric assignment always has a number.
                    Label5.Text = List1.Text & " = " & Val(Text1.Text) : SSet = Field_List.Text & " = " & Val(Text1.Text)
                End If

            Case "= Field + Value"
                If Types_List.Text = "S" Then
                    Label5.Text = List1.Text & " = " & List3.Text & " + '" & Text1.Text & "'" : SSet = Field_List.Text & " = " & Field_List3.Text & " & '" & SqlText(Text1.Text) & "'"
                ElseIf Types_List.Text = "N" Then
                    ' Numeric formulas are wrapped in Round to Users_Digits places. For example,
                    ' Last Cost Type1 plus 5 with 2 digits gives [Pur01] = Round([Pur02] + 5, 2).
                    Label5.Text = List1.Text & " = " & List3.Text & " + " & Val(Text1.Text) : SSet = Field_List.Text & " = Round(" & Field_List3.Text & " + " & Val(Text1.Text) & ", " & Users_Digits & ")"
                End If
            Case "= Field - Value"
                Label5.Text = List1.Text & " = " & List3.Text & " - " & Val(Text1.Text) : SSet = Field_List.Text & " = Round(" & Field_List3.Text & " - " & Val(Text1.Text) & ", " & Users_Digits & ")"
            Case "= Field × Value"
                Label5.Text = List1.Text & " = " & List3.Text & " × " & Val(Text1.Text) : SSet = Field_List.Text & " = Round(" & Field_List3.Text & " * " & Val(Text1.Text) & ", " & Users_Digits & ")"
            Case "= Field ÷ Value"
                ' A zero or empty divisor is replaced by 1. Setting Text1.Text raises TextChanged
                ' again, and that pass builds SSet with the divisor 1.
                If Val(Text1.Text) = 0 Then Text1.Text = 1
                Label5.Text = List1.Text & " = " & List3.Text & " ÷ " & Val(Text1.Text) : SSet = Field_List.Text & " = Round(" & Field_List3.Text & " / " & Val(Text1.Text) & ", " & Users_Digits & ")"
            Case "= Value - Field"
                ' Reversed forms put the typed value on the left. For example, 100 - Discount Rate
                ' gives Round(100 - [NH], digits).
                Label5.Text = List1.Text & " = " & Val(Text1.Text) & " - " & List3.Text : SSet = Field_List.Text & " = Round(" & Val(Text1.Text) & " - " & Field_List3.Text & ", " & Users_Digits & ")"
            Case "= Value ÷ Field"
                Label5.Text = List1.Text & " = " & Val(Text1.Text) & " ÷ " & List3.Text : SSet = Field_List.Text & " = Round(" & Val(Text1.Text) & " / " & Field_List3.Text & ", " & Users_Digits & ")"
            Case "= Value + Field"
                ' Puts quoted text in front of the source column's value. It is offered only for
                ' free-text string fields.
                Label5.Text = List1.Text & " = '" & Text1.Text & "' + " & List3.Text : SSet = Field_List.Text & " = '" & SqlText(Text1.Text) & "' & " & Field_List3.Text
        End Select
    End Sub

    ''' <summary>
    ''' Runs when the formula kind changes, and also on List3 changes. It shows the source list only
    ''' for formulas and rebuilds Label5 and SSet from whichever input control Read_List2 left
    ''' visible.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged, List3.SelectedIndexChanged
        Field_List3.SelectedIndex = List3.SelectedIndex
        Select Case ComboBox1.Text
            Case "= Fixed Value"
                ' A fixed value has no source field, so the source list is hidden.
                List3.Visible = False
                ' The branches follow the visible control: the lookup list, then the date picker
                ' by database, then the text box by type code.
                If List2.Visible = True Then
                    Label5.Text = List1.Text & " = '" & List2.Text & "'"
                    SSet = Field_List.Text & " = '" & SqlText(List2.Text) & "'"
                ElseIf Date1.Visible = True And DatabaseType = DBType.SqlServer Then
                    Label5.Text = List1.Text & " = '" & Format(Date1.Value, "dd/MM/yyyy") & "'"
                    SSet = Field_List.Text & " = '" & Format(Date1.Value, S_Date) & "'"
                ElseIf Date1.Visible = True And DatabaseType = DBType.Access Then
                    Label5.Text = List1.Text & " = #" & Format(Date1.Value, "dd/MM/yyyy") & "#"
                    SSet = Field_List.Text & " = #" & Format(Date1.Value, S_Date) & "#"
                ElseIf Date1.Visible = True And DatabaseType = DBType.MySQL Then
                    Label5.Text = List1.Text & " = '" & Format(Date1.Value, "yyyy-MM-dd") & "'"
                    SSet = Field_List.Text & " = '" & Format(Date1.Value, S_Date) & "'"
                ElseIf Text1.Visible = True Then
                    If Types_List.Text = "S" Then
                        Label5.Text = List1.Text & " = '" & Text1.Text & "'" : SSet = Field_List.Text & " = '" & SqlText(Text1.Text) & "'"
                    ElseIf Types_List.Text = "N" Then
                        Label5.Text = List1.Text & " = " & Val(Text1.Text) : SSet = Field_List.Text & " = " & Val(Text1.Text)
                    End If
                End If
            Case "= Field + Value"
                List3.Visible = True
                ' Types_List holds only "S" or "N", so this branch runs whenever the lookup list
                ' is shown.
                If List2.Visible = True And Types_List.Text = "B" = False Then
                    Label5.Text = List1.Text & " = " & List3.Text & " + '" & List2.Text & "'"
                    SSet = Field_List.Text & " = " & Field_List3.Text & " & '" & SqlText(List2.Text) & "'"
                ElseIf Text1.Visible = True Then
                    If Types_List.Text = "S" Then
                        Label5.Text = List1.Text & " = " & List3.Text & " + '" & Text1.Text & "'" : SSet = Field_List.Text & " = " & Field_List3.Text & " & '" & SqlText(Text1.Text) & "'"
                    ElseIf Types_List.Text = "N" Then
                        Label5.Text = List1.Text & " = " & List3.Text & " + " & Val(Text1.Text) : SSet = Field_List.Text & " = Round(" & Field_List3.Text & " + " & Val(Text1.Text) & ", " & Users_Digits & ")"
                    End If
                End If
            ' The arithmetic formulas appear only for "N" fields, so they use Val without checking
            ' the type.
            Case "= Field - Value"
                List3.Visible = True
                Label5.Text = List1.Text & " = " & List3.Text & " - " & Val(Text1.Text) : SSet = Field_List.Text & " = Round(" & Field_List3.Text & " - " & Val(Text1.Text) & ", " & Users_Digits & ")"
            Case "= Field × Value"
                List3.Visible = True
                Label5.Text = List1.Text & " = " & List3.Text & " × " & Val(Text1.Text) : SSet = Field_List.Text & " = Round(" & Field_List3.Text & " * " & Val(Text1.Text) & ", " & Users_Digits & ")"
            Case "= Field ÷ Value"
                List3.Visible = True
                ' Same zero-divisor guard as in Text1_TextChanged, applied when division is first
                ' picked.
                If Val(Text1.Text) = 0 Then Text1.Text = 1
                Label5.Text = List1.Text & " = " & List3.Text & " ÷ " & Val(Text1.Text) : SSet = Field_List.Text & " = Round(" & Field_List3.Text & " / " & Val(Text1.Text) & ", " & Users_Digits & ")"
            Case "= Value - Field"
                List3.Visible = True
                Label5.Text = List1.Text & " = " & Val(Text1.Text) & " - " & List3.Text : SSet = Field_List.Text & " = Round(" & Val(Text1.Text) & " - " & Field_List3.Text & ", " & Users_Digits & ")"
            Case "= Value ÷ Field"
                List3.Visible = True
                Label5.Text = List1.Text & " = " & Val(Text1.Text) & " ÷ " & List3.Text : SSet = Field_List.Text & " = Round(" & Val(Text1.Text) & " / " & Field_List3.Text & ", " & Users_Digits & ")"
            Case "= Value + Field"
                List3.Visible = True
                Label5.Text = List1.Text & " = '" & Text1.Text & "' + " & List3.Text : SSet = Field_List.Text & " = '" & SqlText(Text1.Text) & "' & " & Field_List3.Text
        End Select
    End Sub

    ''' <summary>
    ''' Applies the built change after confirmation. It sends SSet to Stock_A under SFilter, then
    ''' updates a companion column for the three lookup fields, and on success closes with
    ''' DialogResult.Yes.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' A failing step stops the remaining updates, reports the error and leaves the dialog open.
        On Error GoTo UpdateFailed
        ' Only Yes proceeds; No and Cancel both leave the dialog open with nothing written.
        If MsgBox("Attention ! You will changing, you can't go back, are you sure of change ?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
            ' The same call also sets [LastDate] to today in S_Date format and resets GNum to 0 on
            ' every row SFilter selects.
            Data_UpDate("Stock_A", SSet & ", [LastDate] = '" & Format(Now.Date, S_Date) & "', GNum = 0", SFilter)

            ' Three fields have a second stored column that must change with them, so an extra
            ' update follows for each.
            Select Case Field_List.Text
                Case "[NoPecE]"
                    Data_UpDate("Stock_A", "[NoPec] = '" & To_Arabic(List2.Text) & "', GNum = 0", SFilter)
                Case "[Money]"
                    ' Looks up the RMoney value of the chosen currency with a parameter rather
                    ' than by joining the text into the SQL string.
                    Dim SC As String = ""
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_Y] Where [Money] = @Money"
                        GSQLCmd.Parameters.Clear()
                        GSQLCmd.Parameters.AddWithValue("@Money", List2.Text)
                        GDR = GSQLCmd.ExecuteReader
                        ' The code expects a matching row. If Read finds none, reading RMoney
                        ' raises an error that jumps to UpdateFailed after the first update has
                        ' already been applied.
                        GDR.Read()
                        SC = GDR("RMoney")
                        GDR.Close()
                        GSQLCmd.Parameters.Clear()
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_Y] Where [Money] = ?"
                        AccessCmd.Parameters.Clear()
                        AccessCmd.Parameters.AddWithValue("@Money", List2.Text)
                        AccessDR = AccessCmd.ExecuteReader
                        AccessDR.Read()
                        SC = AccessDR("RMoney")
                        AccessDR.Close()
                        AccessCmd.Parameters.Clear()
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_Y Where Money = @Money"
                        MySQLCmd.Parameters.Clear()
                        MySQLCmd.Parameters.AddWithValue("@Money", List2.Text)
                        MyDR = MySQLCmd.ExecuteReader
                        MyDR.Read()
                        SC = MyDR("RMoney")
                        MyDR.Close()
                        ' Parameters are cleared after use because the command object is shared
                        ' and later queries would otherwise carry @Money.
                        MySQLCmd.Parameters.Clear()
                    End If
                    ' Copies the looked-up RMoney value into every filtered Stock_A row.
                    Data_UpDate("Stock_A", "[RMoney] = '" & SqlText(SC) & "', GNum = 0", SFilter)
                Case "[NoTKE]"
                    Data_UpDate("Stock_A", "[NoTK] = '" & To_Arabic(List2.Text) & "', GNum = 0", SFilter)
            End Select
            ' Yes tells the caller that rows were changed.
            DialogResult = System.Windows.Forms.DialogResult.Yes
            Me.Close()
        End If
        Exit Sub
UpdateFailed:
        ' Shows the error text and keeps the dialog open so the user can adjust and try again.
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
        ' Closes any reader left open by the failed step and clears parameters. The shared command
        ' and connection objects can then be reused, because ADO.NET allows only one open reader
        ' per connection by default.
        If DatabaseType = DBType.SqlServer Then
            If GDR IsNot Nothing AndAlso Not GDR.IsClosed Then GDR.Close()
            GSQLCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.Access Then
            If AccessDR IsNot Nothing AndAlso Not AccessDR.IsClosed Then AccessDR.Close()
            AccessCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.MySQL Then
            If MyDR IsNot Nothing AndAlso Not MyDR.IsClosed Then MyDR.Close()
            MySQLCmd.Parameters.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Closes without writing anything and reports Cancel to the caller.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Filters keystrokes in Text1 by the selected field's type, so numeric input stays parseable
    ''' by Val and string input cannot carry a single quote.
    ''' </summary>
    Private Sub Text1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        If Types_List.Items(List1.SelectedIndex) = "N" Then
            ' For numeric fields, only backspace (8), minus (45), period (46) and the digits 0 to
            ' 9 (48 to 57) are accepted. Every other key is discarded.
            If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
                e.Handled = False
            Else
                e.Handled = True
            End If
        Else
            ' For string fields, only the single quote is blocked, the character SqlText would
            ' otherwise have to double. Pasted text does not pass through this handler.
            If e.KeyChar = "'" Then
                e.Handled = True
            End If
        End If
    End Sub
End Class
