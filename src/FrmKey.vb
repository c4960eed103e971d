''' <summary>
''' Builds an on-screen keyboard at load time and forwards each click as a keystroke into Text1
''' through SendKeys. Every key button's Tag holds either a row identifier (T0–T46) or a SendKeys
''' token. Row identifiers map to captions in four parallel arrays per row: English plain, English
''' shifted, Arabic plain and Arabic shifted. Change_Kays_Text relabels the row buttons whenever the
''' language toggle, caps lock or Shift changes. Ctrl, Alt and Shift arm the shared Special field,
''' which the next ordinary key uses and then clears. Ctrl followed by S saves Text1 as a note row
''' in ACC_T, and choosing a note in ComboBox1 copies it back into Text1.
''' </summary>
Public Class FrmKey
#Region "Array1"
    Private RowOne1() As String = {"`", "1", "2", "3", "4", "5", "6", "7", "8", "9", "0", "-", "="}
    ''' <summary>
    ''' "&amp;&amp;" is used because a single ampersand in Button text is taken as a mnemonic
    ''' prefix; Key_Click turns "&amp;&amp;" back into "&amp;" before sending it.
    ''' </summary>
    Private RowOne2() As String = {"`", "!", "@", "#", "$", "%", "^", "&&", "*", "(", ")", "_", "+"}
    Private RowOne3() As String = {"ذ", "1", "2", "3", "4", "5", "6", "7", "8", "9", "0", "-", "="}
    Private RowOne4() As String = {"ذ", "!", "@", "#", "$", "%", "^", "&&", "*", "(", ")", "_", "+"}
    ''' <summary>
    ''' Tags must be unique across all four Tag arrays, because Change_Kays_Text stops at the first
    ''' match; this row has 13 entries, matching the loops 0 To 12.
    ''' </summary>
    Private TagOne() As String = {"T0", "T1", "T2", "T3", "T4", "T5", "T6", "T7", "T8", "T9", "T10", "T11", "T12"}


    Private RowTwo1() As String = {"q", "w", "e", "r", "t", "y", "u", "i", "o", "p", "[", "]", "\"}
    Private RowTwo2() As String = {"Q", "W", "E", "R", "T", "Y", "U", "I", "O", "P", "{", "}", "|"}
    Private RowTwo3() As String = {"ض", "ص", "ث", "ق", "ف", "غ", "ع", "ه", "خ", "ح", "ج", "د", "\"}
    Private RowTwo4() As String = {"ض", "ص", "ث", "ق", "ف", "إ", "ع", "÷", "×", "؛", "<", ">", "|"}
    Private TagTwo() As String = {"T13", "T14", "T15", "T16", "T17", "T18", "T19", "T20", "T21", "T22", "T23", "T24", "T25"}


    ''' <summary>
    ''' Row three has 11 keys and row four has 10, matching the loops 0 To 10 and 0 To 9 in
    ''' Change_Kays_Text and FrmKey_Load.
    ''' </summary>
    Private RowThree1() As String = {"a", "s", "d", "f", "g", "h", "j", "k", "l", ";", "'"}
    Private RowThree2() As String = {"A", "S", "D", "F", "G", "H", "J", "K", "L", ":", """"}
    Private RowThree3() As String = {"ش", "س", "ي", "ب", "ل", "ا", "ت", "ن", "م", "ك", "ط"}
    Private RowThree4() As String = {"ش", "س", "ي", "ب", "لأ", "أ", "ـ", "،", "/", ":", """"}
    Private TagThree() As String = {"T26", "T27", "T28", "T29", "T30", "T31", "T32", "T33", "T34", "T35", "T36"}


    Private RowFour1() As String = {"z", "x", "c", "v", "b", "n", "m", ",", ".", "/"}
    Private RowFour2() As String = {"Z", "X", "C", "V", "B", "N", "M", "<", ">", "?"}
    Private RowFour3() As String = {"ئ", "ء", "ؤ", "ر", "لا", "ى", "ة", "و", "ز", "ظ"}
    Private RowFour4() As String = {"ئ", "ء", "}", "{", "لآ", "آ", "’", ",", ".", "؟"}
    Private TagFour() As String = {"T37", "T38", "T39", "T40", "T41", "T42", "T43", "T44", "T45", "T46"}
#End Region
    ''' <summary>
    ''' Key is the string built for the current click and passed to SendKeys.
    ''' </summary>
    Private Key As String
    ''' <summary>
    ''' Special is the pending modifier prefix, "^", "%" or "+", or "" when none is armed;
    ''' Key_Special sets it and Key_Click consumes it.
    ''' </summary>
    Private Special As String
    ''' <summary>
    ''' CapsLock and xKeyLang are created in code and shown as toggle buttons; xKeyLang checked
    ''' means Arabic captions.
    ''' </summary>
    Private CapsLock As New CheckBox
    Private xKeyLang As New CheckBox

    ''' <summary>
    ''' Captions come from the Tag match rather than button order. Caps is a parameter, not read
    ''' from CapsLock, so Shift can ask for the inverse of caps lock. Buttons tagged with tokens
    ''' such as {TAB} match no row and keep their text. Example: with Arabic active and Caps False,
    ''' Tag "T15" is index 2 of TagTwo, so the button shows RowTwo3(2), "ث".
    ''' </summary>
    Private Sub Change_Kays_Text(ByVal Caps As Boolean)
        Dim I As Integer
        For Each Ctrl As Control In Me.Controls
            If TypeOf Ctrl Is Button Then
                If xKeyLang.Checked = True Then
                    ' Fnd lets the search skip the remaining rows once this control's tag is
                    ' found; Continue For then moves on to the next control.
                    Dim Fnd As Boolean = False
                    xKeyLang.Text = "عربي"
                    Text1.TextAlign = HorizontalAlignment.Right
                    For I = 0 To 12
                        If Ctrl.Tag = TagOne(I) Then
                            If Caps = True Then
                                Ctrl.Text = RowOne4(I)
                            Else
                                Ctrl.Text = RowOne3(I)
                            End If
                            Fnd = True
                            Exit For
                        End If
                    Next I

                    If Fnd = True Then
                        Continue For
                    End If

                    For I = 0 To 12
                        If Ctrl.Tag = TagTwo(I) Then
                            If Caps = True Then
                                Ctrl.Text = RowTwo4(I)
                            Else
                                Ctrl.Text = RowTwo3(I)
                            End If
                            Fnd = True
                            Exit For
                        End If
                    Next I

                    If Fnd = True Then
                        Continue For
                    End If

                    For I = 0 To 10
                        If Ctrl.Tag = TagThree(I) Then
                            If Caps = True Then
                                Ctrl.Text = RowThree4(I)
                            Else
                                Ctrl.Text = RowThree3(I)
                            End If
                            Fnd = True
                            Exit For
                        End If
                    Next I

                    If Fnd = True Then
                        Continue For
                    End If

                    For I = 0 To 9
                        If Ctrl.Tag = TagFour(I) Then
                            If Caps = True Then
                                Ctrl.Text = RowFour4(I)
                            Else
                                Ctrl.Text = RowFour3(I)
                            End If
                            Fnd = True
                            Exit For
                        End If
                    Next I

                    If Fnd = True Then
                        Continue For
                    End If
                Else
                    Dim Fnd As Boolean = False
                    xKeyLang.Text = "English"
                    Text1.TextAlign = HorizontalAlignment.Left
                    For I = 0 To 12
                        If Ctrl.Tag = TagOne(I) Then
                            If Caps = True Then
                                Ctrl.Text = RowOne2(I)
                            Else
                                Ctrl.Text = RowOne1(I)
                            End If
                            Fnd = True
                            Exit For
                        End If
                    Next I

                    If Fnd = True Then
                        Continue For
                    End If

                    For I = 0 To 12
                        If Ctrl.Tag = TagTwo(I) Then
                            If Caps = True Then
                                Ctrl.Text = RowTwo2(I)
                            Else
                                Ctrl.Text = RowTwo1(I)
                            End If
                            Fnd = True
                            Exit For
                        End If
                    Next I

                    If Fnd = True Then
                        Continue For
                    End If

                    For I = 0 To 10
                        If Ctrl.Tag = TagThree(I) Then
                            If Caps = True Then
                                Ctrl.Text = RowThree2(I)
                            Else
                                Ctrl.Text = RowThree1(I)
                            End If
                            Fnd = True
                            Exit For
                        End If
                    Next I

                    If Fnd = True Then
                        Continue For
                    End If

                    For I = 0 To 9
                        If Ctrl.Tag = TagFour(I) Then
                            If Caps = True Then
                                Ctrl.Text = RowFour2(I)
                            Else
                                Ctrl.Text = RowFour1(I)
                            End If
                            Fnd = True
                            Exit For
                        End If
                    Next I

                    If Fnd = True Then
                        Continue For
                    End If
                End If
            End If
        Next Ctrl
    End Sub
    ''' <summary>
    ''' Modifier buttons (Special True) are wired to Key_Special and all other buttons to Key_Click.
    ''' Tag carries either a row identifier or the token Key_Click sends.
    ''' </summary>
    Private Sub KeyboardButton(ByVal Width As Integer,
       ByVal Height As Integer,
       ByVal Top As Integer,
       ByVal Left As Integer,
       Optional ByVal Text As String = "",
       Optional ByVal Tag As String = "",
       Optional ByVal Special As Boolean = False)

        Dim oButton As New Button()

        oButton.Size = New Size(Width, Height)
        oButton.Location = New Point(Left, Top)
        oButton.BackColor = Color.Black
        oButton.ForeColor = Color.White
        oButton.Cursor = Cursors.Hand
        oButton.Font = New Font("Tahoma", 12, FontStyle.Bold)
        oButton.TextAlign = ContentAlignment.MiddleCenter
        oButton.Text = Text
        oButton.Tag = Tag

        If Special = True Then
            AddHandler oButton.Click, AddressOf Key_Special
        Else
            AddHandler oButton.Click, AddressOf Key_Click
        End If

        Me.Controls.Add(oButton)

    End Sub
    ''' <summary>
    ''' Escape and Enter close the dialog with Cancel and OK, matching the on-screen ESC and Enter
    ''' buttons.
    ''' </summary>
    Private Sub FrmKey_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        ElseIf e.KeyCode = Keys.Enter Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Rows are laid out at Top 60, 104, 148, 192 and 236. Each 50-pixel key steps 55 pixels, and
    ''' the row's start offset sets its stagger. Initial captions follow MdlConnection.xLang: 0
    ''' selects the Arabic arrays, any other value selects English.
    ''' </summary>
    Private Sub FrmKey_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        KeyboardButton(65, 40, 60, 12, "ESC", "{ESC}")

        Dim I As Integer

        ' Example: the first row starts at 60+17+4 = 81, so key I = 12 sits at 81+660 = 741 and
        ' ends at 791.
        For I = 0 To 12
            If MdlConnection.xLang = 0 Then
                KeyboardButton(50, 40, 60, 60 + 17 + I * (40 + 15) + 4, RowOne3(I), TagOne(I))
            Else
                KeyboardButton(50, 40, 60, 60 + 17 + I * (40 + 15) + 4, RowOne1(I), TagOne(I))
            End If
        Next I

        KeyboardButton(95, 40, 60, 60 + 17 + I * (40 + 15) + 4, "BkSp", "{BACKSPACE}")

        KeyboardButton(85, 40, 104, 12, "Tab", "{TAB}")
        For I = 0 To 12
            If MdlConnection.xLang = 0 Then
                KeyboardButton(50, 40, 104, 80 + 17 + I * (40 + 15) + 4, RowTwo3(I), TagTwo(I))
            Else
                KeyboardButton(50, 40, 104, 80 + 17 + I * (40 + 15) + 4, RowTwo1(I), TagTwo(I))
            End If
        Next I

        ' Same trailing-position trick: with I = 13 and row offset 101, Del is placed at 101+715 =
        ' 816.
        KeyboardButton(75, 40, 104, 80 + 17 + I * (40 + 15) + 4, "Del", "{Delete}")

        CapsLock.Appearance = Appearance.Button
        CapsLock.Size = New Size(118, 40)
        CapsLock.Location = New Point(12, 148)
        CapsLock.BackColor = Color.Black
        CapsLock.ForeColor = Color.White
        CapsLock.Cursor = Cursors.Hand
        CapsLock.Font = New Font("Tahoma", 12, FontStyle.Bold)
        CapsLock.TextAlign = ContentAlignment.MiddleCenter
        CapsLock.Text = "Caps"
        Me.Controls.Add(CapsLock)
        ' Checked is set before the handler is attached, so building the form does not trigger a
        ' relabel.
        CapsLock.Checked = False
        AddHandler CapsLock.CheckedChanged, AddressOf CapsLock_CheckedChanged

        For I = 0 To 10
            If MdlConnection.xLang = 0 Then
                KeyboardButton(50, 40, 148, 113 + 17 + I * (40 + 15) + 4, RowThree3(I), TagThree(I))
            Else
                KeyboardButton(50, 40, 148, 113 + 17 + I * (40 + 15) + 4, RowThree1(I), TagThree(I))
            End If
        Next I

        KeyboardButton(152, 40, 148, 113 + 17 + I * (40 + 15) + 4, "Enter", "{ENTER}")

        ' Both Shift buttons carry "+" and route to Key_Special, like the Ctrl ("^") and Alt ("%")
        ' buttons below.
        KeyboardButton(150, 40, 192, 12, "Shift", "+", True)

        For I = 0 To 9
            If MdlConnection.xLang = 0 Then
                KeyboardButton(50, 40, 192, 145 + 17 + I * (40 + 15) + 4, RowFour3(I), TagFour(I))
            Else
                KeyboardButton(50, 40, 192, 145 + 17 + I * (40 + 15) + 4, RowFour1(I), TagFour(I))
            End If
        Next I

        KeyboardButton(175, 40, 192, 145 + 17 + I * (40 + 15) + 4, "Shift", "+", True)

        KeyboardButton(75, 40, 236, 12, "Ctrl", "^", True)
        KeyboardButton(75, 40, 236, 91, "Alt", "%", True)
        KeyboardButton(404, 40, 236, 170, "Space", "{SPACE}")
        KeyboardButton(75, 40, 236, 578, "Alt", "%", True)
        KeyboardButton(75, 40, 236, 657, "Ctrl", "^", True)

        xKeyLang.Appearance = Appearance.Button
        xKeyLang.Size = New Size(155, 40)
        xKeyLang.Location = New Point(736, 236)
        xKeyLang.BackColor = Color.Black
        xKeyLang.ForeColor = Color.White
        xKeyLang.Cursor = Cursors.Hand
        xKeyLang.Font = New Font("Tahoma", 12, FontStyle.Bold)
        xKeyLang.TextAlign = ContentAlignment.MiddleCenter
        Me.Controls.Add(xKeyLang)
        ' The toggle is set before its handler is attached, so no relabel runs here; the row
        ' captions were already chosen from xLang above.
        If MdlConnection.xLang = 0 Then
            xKeyLang.Text = "عربي"
            xKeyLang.Checked = True
            Text1.TextAlign = HorizontalAlignment.Right
        Else
            xKeyLang.Text = "English"
            xKeyLang.Checked = False
            Text1.TextAlign = HorizontalAlignment.Left
        End If
        AddHandler xKeyLang.CheckedChanged, AddressOf xKeyLang_CheckedChanged

        ' Starting with no dialog result and no armed modifier means the first click is handled as
        ' a plain key.
        Me.DialogResult = System.Windows.Forms.DialogResult.None
        Special = ""
        ' The filter matches the rows inserted by Ctrl+S in Key_Click, so previously saved notes
        ' fill ComboBox1.
        Call Read_Text_Where(ComboBox1, "ACC_T", "Note", " Where Number = 0 And Num = 0")
    End Sub
    ''' <summary>
    ''' Token tags (ESC, ENTER, SPACE, TAB, BACKSPACE, Delete) are handled by tag. Every other key
    ''' sends its current caption, so the character follows the active language and shift state.
    ''' </summary>
    Private Sub Key_Click(ByVal Sender As Button, ByVal e As System.EventArgs)

        Key = Sender.Tag

        If Key = "{ESC}" Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        ElseIf Key = "{ENTER}" Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        ElseIf Key = "{SPACE}" Then
            Key = " "
        ElseIf Key = "{TAB}" Then
            ' Tab is typed as six spaces rather than sent as a {TAB} keystroke.
            Key = "      "
        ElseIf Key = "{BACKSPACE}" Or Key = "{Delete}" Then
            ' {BACKSPACE} and {Delete} are already valid SendKeys tokens, so the tag is sent
            ' unchanged.
            Key = CStr(Sender.Tag)
        Else
            Key = Sender.Text

            ' Characters with special meaning to SendKeys are wrapped in braces so they are typed
            ' literally. Example: the shifted key "(" becomes "{(}" instead of opening a group.
            If Key = "&&" Then
                Key = "&"
            ElseIf Key = "(" Then
                Key = "{(}"
            ElseIf Key = ")" Then
                Key = "{)}"
            ElseIf Key = "^" Then
                Key = "{^}"
            ElseIf Key = "+" Then
                Key = "{+}"
            ElseIf Key = "%" Then
                Key = "{%}"
            ElseIf Key = "{" Then
                Key = "{{}"
            ElseIf Key = "}" Then
                Key = "{}}"
            End If
        End If


        ' ESC and ENTER have already closed the form, so only typing keys continue.
        If Key <> "{ESC}" And Key <> "{ENTER}" Then

            ' Ctrl then S, in either language, saves Text1 when it is not empty. The row gets
            ' zeros, an empty NumDoc and the note passed as a parameter, so its text is never
            ' spliced into the SQL.
            If Special = "^" And (Key = "s" Or Key = "S" Or Key = "س") And Not Text1.Text = "" Then
                If DatabaseType = DBType.SqlServer Then

                    GSQLCmd = New SqlClient.SqlCommand("Insert Into [ACC_T] ([Number], [Num], [NumK], [NumDoc], [Amount], [Note]) Values (0, 0, 0, '', 0, @Note)", GSQLConnection)
                    GSQLCmd.Parameters.AddWithValue("@Note", Text1.Text)
                    GSQLCmd.ExecuteNonQuery()

                ElseIf DatabaseType = DBType.Access Then

                    ' OleDb binds ? placeholders by position; the "@Note" name is not used for
                    ' matching.
                    AccessCmd = New OleDb.OleDbCommand("Insert Into [ACC_T] ([Number], [Num], [NumK], [NumDoc], [Amount], [Note]) Values (0, 0, 0, '', 0, ?)", AccessConnection)
                    AccessCmd.Parameters.AddWithValue("@Note", Text1.Text)
                    AccessCmd.ExecuteNonQuery()

                ElseIf DatabaseType = DBType.MySQL Then

                    MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("Insert Into ACC_T (Number, Num, NumK, NumDoc, Amount, Note) Values (0, 0, 0, '', 0, @Note)", MySQLConnection)
                    MySQLCmd.Parameters.AddWithValue("@Note", Text1.Text)
                    MySQLCmd.ExecuteNonQuery()

                End If

                ' The list is reloaded so the new note appears, and Ctrl is disarmed without
                ' sending any keystroke.
                Call Read_Text_Where(ComboBox1, "ACC_T", "Note", " Where Number = 0 And Num = 0")
                Special = ""
            Else
                ' Text1 must have focus first because SendKeys types into the focused control.
                ' Ctrl and Alt are prepended, so Ctrl then "a" sends "^a". Shift is not prepended
                ' because the shifted caption already is the character to type.
                Text1.Focus()
                SendKeys.Send(If(Special = "^" Or Special = "%", Special & Key, Key))

                ' Any armed modifier lasts for one key only. Clearing it and relabeling from
                ' CapsLock undoes the shifted captions that Shift showed.
                If Not Special = "" Then
                    Special = ""
                    Change_Kays_Text(CapsLock.Checked)
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' The first modifier press arms Special from the tag. Any second modifier press disarms it and
    ''' restores the captions. Shift relabels with the inverse of caps lock. Example: with caps off,
    ''' Shift shows uppercase captions, the next letter sends "Q", and Key_Click reverts the
    ''' captions.
    ''' </summary>
    Private Sub Key_Special(ByVal Sender As Button, ByVal e As System.EventArgs)
        If Special = "" Then
            Special = CStr(Sender.Tag)
        Else
            Special = ""
            Change_Kays_Text(CapsLock.Checked)
        End If

        If Special = "+" Then
            Change_Kays_Text(Not CapsLock.Checked)
        End If
    End Sub
    ''' <summary>
    ''' Both toggles rerun the relabel with the current caps state; Change_Kays_Text reads the
    ''' language from xKeyLang itself.
    ''' </summary>
    Private Sub CapsLock_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Change_Kays_Text(CapsLock.Checked)
    End Sub
    Private Sub xKeyLang_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Change_Kays_Text(CapsLock.Checked)
    End Sub
    Private Sub Text1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        ' A typed single quote is discarded by marking the key press handled.
        If CStr(e.KeyChar) = "'" Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Choosing a saved note copies it into Text1 for editing or return.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Text1.Text = ComboBox1.Text
    End Sub
End Class
