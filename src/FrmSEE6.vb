''' <summary>
''' Payment dialog: the amount due is loaded into SolNet, cash and card amounts are entered with an
''' on-screen keypad or the keyboard, and every edit of either field recomputes the remaining
''' balance and the change. When a pole display is configured, a serial port is opened on load,
''' rewritten with total or change lines as the values change, and closed when the form closes. FF
''' records which input last had focus so that keypad buttons type into it. Buttons close the form
''' with OK, Yes or Cancel, and an account lookup fills SCode, NumCode and Customer.
''' </summary>
Public Class FrmSEE6
    Dim Key As String
    ''' <summary>
    ''' Keypad target: 0 is Cash, 1 is Credit and 2 is CPrint, set by the GotFocus handlers; it
    ''' starts at 0, so keys go to Cash before any field is focused.
    ''' </summary>
    Dim FF As Byte = 0
    ''' <summary>
    ''' Set True only by the cash, card and drawer buttons; Exit and Escape then return Yes instead
    ''' of Cancel.
    ''' </summary>
    Dim Ok As Boolean
    Public SCode$, Customer$, NumCode%
    ''' <summary>
    ''' One port object per form: opened in Open_Pole, written again from Cash_TextChanged, and
    ''' closed and disposed in Close_Pole on FormClosing.
    ''' </summary>
    Dim Pole As New IO.Ports.SerialPort
#Region "Form Proc"
    Private Sub Open_Pole()
        ' A failure such as a missing port skips just that statement, so the form still loads and
        ' later writes are skipped the same way.
        On Error Resume Next
        If Users_ACC_T_Pole = 1 And Not Users_ACC_T_ComPort = "" Then
            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = 9600
            Pole.Parity = IO.Ports.Parity.None
            Pole.DataBits = 8
            Pole.StopBits = IO.Ports.StopBits.One
            If Pole.IsOpen = False Then
                Pole.Open()
            End If
            Dim MyString$ = ""
            ' Each display line is a label right-aligned in MaxChar-10 characters, two characters
            ' of separator or currency, then an 8-wide amount; with MaxChar 20, no currency and
            ' SolNet 12.5 this gives "     Total" & "  " & "   12.50".
            MyString = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                MyString = MyString.PadLeft(Users_ACC_T_MaxChar - 10) & "  "
            Else
                MyString = MyString.PadLeft(Users_ACC_T_MaxChar - 10) & " " & Users_ACC_T_Currency
            End If
            ' Both lines sent on open show the same SolNet amount under different labels.
            MyString = MyString & Format((Val(SolNet.Text)), "0.00").PadLeft(8)
            ' Mid cuts the line to MaxChar, so a currency text longer than one character cannot
            ' spill into the next display line.
            Pole.Write(Mid(MyString, 1, Users_ACC_T_MaxChar))
            MyString = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                MyString = MyString.PadLeft(Users_ACC_T_MaxChar - 10) & "  "
            Else
                MyString = MyString.PadLeft(Users_ACC_T_MaxChar - 10) & " " & Users_ACC_T_Currency
            End If
            MyString = MyString & Format((Val(SolNet.Text)), "0.00").PadLeft(8)
            Pole.Write(Mid(MyString, 1, Users_ACC_T_MaxChar))
        End If
    End Sub
    Private Sub Close_Pole()
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub
    ''' <summary>
    ''' Every button built here shares Key_Click; Text is what is shown, Tag decides what the click
    ''' does.
    ''' </summary>
    Private Sub KeyboardButton(ByVal Width As Integer, ByVal Height As Integer, ByVal Top As Integer, ByVal Left As Integer, Optional ByVal Text As String = "", Optional ByVal Tag As String = "")
        Dim Btn As New Button
        With Btn
            .Size = New Size(Width, Height)
            .Location = New Point(Left, Top)
            .BackColor = Color.Black
            .ForeColor = Color.White
            .Cursor = Cursors.Hand
            .Font = New Font("Tahoma", 16, FontStyle.Bold)
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = Text
            .Tag = Tag
            AddHandler .Click, AddressOf Key_Click
            Controls.Add(Btn)
        End With
    End Sub
    Private Sub Key_Click(ByVal Sender As Button, ByVal e As System.EventArgs)
        Key = Sender.Tag
        If Key = "{BACKSPACE}" Then
            Key = Sender.Tag
        ElseIf Key = "{50}" Then
            If FF = 0 Then
                Cash.Focus()
                Cash.Text = Val(Cash.Text) + 50
                Exit Sub
            ElseIf FF = 1 Then
                Credit.Focus()
                Credit.Text = Val(Credit.Text) + 50
                Exit Sub
            End If
        ElseIf Key = "{20}" Then
            If FF = 0 Then
                Cash.Focus()
                Cash.Text = Val(Cash.Text) + 20
                Exit Sub
            ElseIf FF = 1 Then
                Credit.Focus()
                Credit.Text = Val(Credit.Text) + 20
                Exit Sub
            End If
        ElseIf Key = "{10}" Then
            If FF = 0 Then
                Cash.Focus()
                Cash.Text = Val(Cash.Text) + 10
                Exit Sub
            ElseIf FF = 1 Then
                Credit.Focus()
                Credit.Text = Val(Credit.Text) + 10
                Exit Sub
            End If
        ElseIf Key = "{5}" Then
            If FF = 0 Then
                Cash.Focus()
                Cash.Text = Val(Cash.Text) + 5
                Exit Sub
            ElseIf FF = 1 Then
                Credit.Focus()
                Credit.Text = Val(Credit.Text) + 5
                Exit Sub
            End If
        Else
            ' For digit and dot keys Text and Tag are equal, so the shown text is what gets typed.
            Key = Sender.Text
        End If
        ' Focus must move first because SendKeys delivers the keystroke to whichever control has
        ' focus, and clicking the button took it away.
        If FF = 0 Then
            Cash.Focus()
            SendKeys.Send(Key)
        ElseIf FF = 1 Then
            Credit.Focus()
            SendKeys.Send(Key)
        Else
            CPrint.Focus()
            ' With CPrint as the target, the 50, 20 and 10 tags are not typed in.
            If Key = "{50}" Or Key = "{20}" Or Key = "{10}" Then Exit Sub
            SendKeys.Send(Key)
        End If
    End Sub
#End Region
#Region "Binary Proc"
    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        ' Enter in FrmSEE6_KeyDown does the same: cash drawer, then an OK result.
        OpenCashdrawer()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' Yes only if a payment button already set Ok; otherwise Cancel tells the caller nothing
        ' was paid.
        If Ok = True Then
            Me.DialogResult = Windows.Forms.DialogResult.Yes
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
        Me.Close()
    End Sub
    Private Sub FrmSEE6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Ok = True Then
                Me.DialogResult = Windows.Forms.DialogResult.Yes
            Else
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End If
            Me.Close()
        ElseIf e.KeyCode = Keys.Enter Then
            OpenCashdrawer()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub FrmSEE6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i% = 100
        ' All three payment buttons are gated by the same Users_EmpChk(92) result.
        CmdCash.Enabled = Users_EmpChk(92)
        CmdCard.Enabled = Users_EmpChk(92)
        CmdCashDrawer.Enabled = Users_EmpChk(92)
        Call Open_Pole()
        CPrint.Text = Val(Users_Text02$)
        Ok = False
        ' Val then "0.00" normalizes the amount due, e.g. "12.5" becomes "12.50"; every later
        ' calculation reads it back from SolNet.
        SolNet.Text = Format(Val(tColor), "0.00")
        ' A 4 by 4 grid: columns at x 12, 142, 272 and 402 (130 apart for 126-wide buttons) and
        ' rows 79 apart, shifted down by i; the left column holds the money keys.
        KeyboardButton(126, 75, 195 + i, 12, "50" & Users_RmzMoney1, "{50}")
        KeyboardButton(126, 75, 195 + i, 142, "7", "7")
        KeyboardButton(126, 75, 195 + i, 272, "8", "8")
        KeyboardButton(126, 75, 195 + i, 402, "9", "9")
        KeyboardButton(126, 75, 274 + i, 12, "20" & Users_RmzMoney1, "{20}")
        KeyboardButton(126, 75, 274 + i, 142, "4", "4")
        KeyboardButton(126, 75, 274 + i, 272, "5", "5")
        KeyboardButton(126, 75, 274 + i, 402, "6", "6")
        KeyboardButton(126, 75, 353 + i, 12, "10" & Users_RmzMoney1, "{10}")
        KeyboardButton(126, 75, 353 + i, 142, "1", "1")
        KeyboardButton(126, 75, 353 + i, 272, "2", "2")
        KeyboardButton(126, 75, 353 + i, 402, "3", "3")
        KeyboardButton(126, 75, 432 + i, 12, "5" & Users_RmzMoney1, "{5}")
        KeyboardButton(126, 75, 432 + i, 142, "0", "0")
        KeyboardButton(126, 75, 432 + i, 272, ".", ".")
        KeyboardButton(126, 75, 432 + i, 402, "BkSp", "{BACKSPACE}")
        ' Initial balance is the amount due minus whatever Cash and Credit already hold, rounded
        ' to Users_Digits places.
        Debit.Text = Math.Round(Val(SolNet.Text) - (Val(Credit.Text) + Val(Cash.Text)), Users_Digits)
    End Sub
    Private Sub FrmSEE6_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Call Close_Pole()
    End Sub
    Private Sub CPrint_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CPrint.GotFocus
        FF = 2
    End Sub
    Private Sub Credit_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Credit.GotFocus
        FF = 1
    End Sub
    Private Sub Cash_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cash.GotFocus
        FF = 0
    End Sub
    ''' <summary>
    ''' Handles both Cash and Credit, so a change in either recomputes balance, change and the
    ''' displays.
    ''' </summary>
    Private Sub Cash_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cash.TextChanged, Credit.TextChanged
        On Error Resume Next
        If Val(SolNet.Text) > 0 Then
            ' Card payment is capped at the amount due; assigning Credit.Text raises this handler
            ' again, and that second pass finds no excess.
            If Val(Credit.Text) > Val(SolNet.Text) Then
                Credit.Text = Val(SolNet.Text)
            End If
        End If
        ' Underpaid or exact: with SolNet 30, Cash 20 and Credit 5 the balance is 5.00 and the
        ' change is 0.00.
        If Val(Credit.Text) + Val(Cash.Text) <= Val(SolNet.Text) Then
            Debit.Text = Math.Round(Val(SolNet.Text) - (Val(Credit.Text) + Val(Cash.Text)), Users_Digits)
            Balance.Text = Format(Val(Debit.Text), "0.00")
            VChange.Text = "0.00"
        Else
            ' Overpaid: with SolNet 30 and Cash 50 the balance is 0 and the change is 20.00.
            Debit.Text = 0
            Balance.Text = "0.00"
            VChange.Text = Math.Round((Val(Credit.Text) + Val(Cash.Text)) - Val(SolNet.Text), Users_Digits)
            VChange.Text = Format(Val(VChange.Text), "0.00")
        End If
        ' A non-zero change shows the change line followed by a line of MaxChar spaces; zero
        ' change restores the total and amount-due lines.
        If Users_ACC_T_Pole = 1 And Not Val(VChange.Text) = 0 Then
            Dim MyString$ = ""
            MyString = Mid(Users_ACC_T_ChangeText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                MyString = MyString.PadLeft(Users_ACC_T_MaxChar - 10) & "  "
            Else
                MyString = MyString.PadLeft(Users_ACC_T_MaxChar - 10) & " " & Users_ACC_T_Currency
            End If
            MyString = MyString & Format((Val(VChange.Text)), "0.00").PadLeft(8)
            Pole.Write(Mid(MyString, 1, Users_ACC_T_MaxChar))
            Pole.Write("".PadLeft(Users_ACC_T_MaxChar, " "))
        ElseIf Users_ACC_T_Pole = 1 And Val(VChange.Text) = 0 Then
            Dim MyString$ = ""
            MyString = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                MyString = MyString.PadLeft(Users_ACC_T_MaxChar - 10) & "  "
            Else
                MyString = MyString.PadLeft(Users_ACC_T_MaxChar - 10) & " " & Users_ACC_T_Currency
            End If
            MyString = MyString & Format((Val(SolNet.Text)), "0.00").PadLeft(8)
            Pole.Write(Mid(MyString, 1, Users_ACC_T_MaxChar))
            MyString = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                MyString = MyString.PadLeft(Users_ACC_T_MaxChar - 10) & "  "
            Else
                MyString = MyString.PadLeft(Users_ACC_T_MaxChar - 10) & " " & Users_ACC_T_Currency
            End If
            MyString = MyString & Format((Val(SolNet.Text)), "0.00").PadLeft(8)
            Pole.Write(Mid(MyString, 1, Users_ACC_T_MaxChar))
        End If
        ' The second screen is updated only when the pole flag is set and more than one monitor is
        ' attached.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Paid(Val(Credit.Text) + Val(Cash.Text), VChange.Text)
        End If
    End Sub
#End Region
    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        OpenCashdrawer()
        Ok = True
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub
    Private Sub CmdCash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCash.Click
        ' When Users_EmpChk(86) is True, cash below the amount due blocks closing.
        If Users_EmpChk(86) = True And Val(Cash.Text) < Val(SolNet.Text) Then
            MsgBox("Please enter total required Value ", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, STitle)
            Exit Sub
        End If
        OpenCashdrawer()
        Ok = True
        ' Zeroing Credit recomputes Balance through TextChanged; if money is still owed, Cash is
        ' set to the full amount so the whole sale is recorded as cash.
        Credit.Text = 0
        If Val(Balance.Text) > 0 Then Cash.Text = SolNet.Text
        Debit.Text = 0
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub
    Private Sub CmdCard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCard.Click
        If Users_EmpChk(86) = True And Val(Credit.Text) < Val(SolNet.Text) Then
            MsgBox("Please enter total required Value ", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, STitle)
            Exit Sub
        End If
        OpenCashdrawer()
        Ok = True
        Cash.Text = 0
        ' Card payment always records the full amount due, whatever was typed.
        Credit.Text = SolNet.Text
        Debit.Text = 0
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub
    Private Sub CmdAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAccount.Click
        Dim F11 As New FrmALE2
        ' tCode, tName and FoFo are reset before the lookup form is shown.
        tCode = ""
        tName = ""
        FoFo = 1
        Select Case F11.ShowDialog(Me)
            Case Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Yes
                ' Values are read from the lookup grid's current row: column 1 gives SCode, column
                ' 0 NumCode and column 2 the name; this must happen before F11 is disposed.
                SCode = F11.DG.Item(1, F11.DG.CurrentRow.Index).Value
                NumCode = CInt(F11.DG.Item(0, F11.DG.CurrentRow.Index).Value)
                SName.Text = F11.DG.Item(2, F11.DG.CurrentRow.Index).Value
                ' Customer is filled only when empty, so a value already placed in it is kept.
                If Customer = "" Then Customer = F11.DG.Item(2, F11.DG.CurrentRow.Index).Value
                CmdAccount.BackColor = Color.Yellow
        End Select
        F11.Dispose()
    End Sub
End Class
