''' <summary>
''' Collects payment for a sale. SolNet holds the amount due, and the operator enters cash and card
''' amounts with the on-screen keypad or the keyboard. On each edit the remainder or change is
''' recomputed and mirrored to a serial pole display and, when one is attached, a second screen. FF
''' records which field receives keypad input, and the GotFocus handlers of Cash, Credit and CPrint
''' set it. On load the port is opened and the keypad is built; closing the form closes the port.
''' The caller reads the dialog result: OK from print or Enter, Yes once a payment button ran or Ok
''' is set, Cancel otherwise.
''' </summary>
Public Class FrmSEA6
    Dim Key As String
    ''' <summary>
    ''' Target of keypad input: 0 means Cash, 1 means Credit, any other value means CPrint; it
    ''' starts at Cash.
    ''' </summary>
    Dim FF As Byte = 0
    ''' <summary>
    ''' Set only by the cash, card and drawer buttons; Escape and CmdExit read it to choose Yes over
    ''' Cancel.
    ''' </summary>
    Dim Ok As Boolean
    Dim Pole As New IO.Ports.SerialPort

    ''' <summary>
    ''' Filled from the account picker in CmdAccount_Click; Customer is only overwritten there while
    ''' it is still empty.
    ''' </summary>
    Public SCode As String
    Public Customer As String
    Public NumCode As Integer

    ''' <summary>
    ''' Runs only when the pole flag is 1 and a port name is set. Each written line is a label cut
    ''' to MaxChar-10 characters and left-padded to that width, then two spaces or a space plus the
    ''' currency, then the amount right-aligned in 8 columns. With MaxChar 20 and no currency, 10 +
    ''' 2 + 8 gives exactly 20 characters, one display line per write.
    ''' </summary>
    Private Sub Open_Pole()
        ' Errors while opening or writing are skipped, so a missing or busy port does not stop the
        ' form from loading.
        On Error Resume Next
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = 9600
            Pole.Parity = IO.Ports.Parity.None
            Pole.DataBits = 8
            Pole.StopBits = IO.Ports.StopBits.One
            ' Opening an already open port would raise an error, so it is only opened when closed.
            If Pole.IsOpen = False Then
                Pole.Open()
            End If

            Dim Stx As String = ""
            Stx = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                Stx = Stx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
            Else
                Stx = Stx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
            End If
            ' Val takes the leading number of the text and Format gives two decimals, so 12.5
            ' becomes "12.50", then padded to 8 characters.
            Stx = Stx & Format(Val(SolNet.Text), "0.00").PadLeft(8)
            Pole.Write(Stx)

            ' The second line uses the amount-due label with the same layout.
            Stx = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                Stx = Stx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
            Else
                Stx = Stx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
            End If
            Stx = Stx & Format(Val(SolNet.Text), "0.00").PadLeft(8)
            Pole.Write(Stx)
        End If
    End Sub
    ''' <summary>
    ''' Called from FormClosing; errors are ignored so closing still works when the port never
    ''' opened.
    ''' </summary>
    Private Sub Close_Pole()
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub


    ''' <summary>
    ''' Tag holds what a press means (a digit, a SendKeys code or an amount code in braces) and Text
    ''' only what is shown; every button shares Key_Click.
    ''' </summary>
    Private Sub KeyboardButton(ByVal Width As Integer, ByVal Height As Integer, ByVal Top As Integer, ByVal Left As Integer, Optional ByVal Text As String = "", Optional ByVal Tag As String = "")
        Dim MyButton As New Button
        MyButton.Size = New Size(Width, Height)
        MyButton.Location = New Point(Left, Top)
        MyButton.BackColor = Color.Black
        MyButton.ForeColor = Color.White
        MyButton.Cursor = Cursors.Hand
        MyButton.Font = New Font("Tahoma", 16, FontStyle.Bold)
        MyButton.TextAlign = ContentAlignment.MiddleCenter

        MyButton.Text = Text
        MyButton.Tag = Tag
        AddHandler MyButton.Click, AddressOf Key_Click
        Me.Controls.Add(MyButton)
    End Sub
    ''' <summary>
    ''' Amount codes add their value to the field chosen by FF and return, doing nothing when FF is
    ''' 2. Every other key is sent by SendKeys after focusing its target so the keystroke lands
    ''' there. Example: Cash holds "20" and {50} is pressed, so Val gives 20, Cash becomes 70 and
    ''' TextChanged recalculates.
    ''' </summary>
    Private Sub Key_Click(ByVal Sender As Button, ByVal e As System.EventArgs)
        Key = Sender.Tag
        ' The backspace tag is itself a SendKeys code, so it is sent as a key and not as the
        ' caption BkSp.
        If Key = "{BACKSPACE}" Then
            Key = Sender.Tag
        ElseIf Key = "{1000}" Then
            If FF = 0 Then
                Cash.Focus()
                Cash.Text = Val(Cash.Text) + 1000
                Exit Sub
            ElseIf FF = 1 Then
                Credit.Focus()
                Credit.Text = Val(Credit.Text) + 1000
                Exit Sub
            Else
                Exit Sub
            End If
        ElseIf Key = "{500}" Then
            If FF = 0 Then
                Cash.Focus()
                Cash.Text = Val(Cash.Text) + 500
                Exit Sub
            ElseIf FF = 1 Then
                Credit.Focus()
                Credit.Text = Val(Credit.Text) + 500
                Exit Sub
            Else
                Exit Sub
            End If
        ElseIf Key = "{100}" Then
            If FF = 0 Then
                Cash.Focus()
                Cash.Text = Val(Cash.Text) + 100
                Exit Sub
            ElseIf FF = 1 Then
                Credit.Focus()
                Credit.Text = Val(Credit.Text) + 100
                Exit Sub
            Else
                Exit Sub
            End If
        ElseIf Key = "{50}" Then
            If FF = 0 Then
                Cash.Focus()
                Cash.Text = Val(Cash.Text) + 50
                Exit Sub
            ElseIf FF = 1 Then
                Credit.Focus()
                Credit.Text = Val(Credit.Text) + 50
                Exit Sub
            Else
                Exit Sub
            End If

        Else
            ' Digits and the dot send their caption, which equals their tag.
            Key = Sender.Text
        End If
        If FF = 0 Then
            Cash.Focus()
            SendKeys.Send(Key)
        ElseIf FF = 1 Then
            Credit.Focus()
            SendKeys.Send(Key)
        Else
            ' Focusing CPrint moves FF to 2 through its GotFocus handler.
            CPrint.Focus()
            SendKeys.Send(Key)
        End If
    End Sub


    ''' <summary>
    ''' Returns OK without setting Ok, after opening the drawer.
    ''' </summary>
    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        OpenCashdrawer()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If Ok = True Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If
        Me.Close()
    End Sub
    Private Sub FrmSEA6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape behaves like CmdExit and Enter like CmdPrint.
        If e.KeyCode = Keys.Escape Then
            If Ok = True Then
                Me.DialogResult = System.Windows.Forms.DialogResult.Yes
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            End If
            Me.Close()
        ElseIf e.KeyCode = Keys.Enter Then
            OpenCashdrawer()
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' x moves the whole keypad down by 100 pixels; rows are 79 pixels apart for 75-pixel buttons
    ''' and columns 130 pixels apart for 126-pixel buttons.
    ''' </summary>
    Private Sub FrmSEA6_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim x = 100
        ' All three payment buttons depend on the same permission check.
        CmdCash.Enabled = Users_EmpChk(92)
        CmdCard.Enabled = Users_EmpChk(92)
        CmdCashDrawer.Enabled = Users_EmpChk(92)
        CPrint.Text = Val(Users_Text02)
        Ok = False
        ' The amount due comes from the shared tColor value, formatted to two decimals.
        SolNet.Text = Format(Val(tColor), "0.00")
        ' Called after SolNet is set so the pole shows the amount due.
        Open_Pole()

        KeyboardButton(126, 75, 195 + x, 12, "9", "9")
        KeyboardButton(126, 75, 195 + x, 142, "8", "8")
        KeyboardButton(126, 75, 195 + x, 272, "7", "7")
        KeyboardButton(126, 75, 195 + x, 402, "1000" & Users_RmzMoney1, "{1000}")

        KeyboardButton(126, 75, 274 + x, 12, "6", "6")
        KeyboardButton(126, 75, 274 + x, 142, "5", "5")
        KeyboardButton(126, 75, 274 + x, 272, "4", "4")
        KeyboardButton(126, 75, 274 + x, 402, "500" & Users_RmzMoney1, "{500}")

        KeyboardButton(126, 75, 353 + x, 12, "3", "3")
        KeyboardButton(126, 75, 353 + x, 142, "2", "2")
        KeyboardButton(126, 75, 353 + x, 272, "1", "1")
        KeyboardButton(126, 75, 353 + x, 402, "100" & Users_RmzMoney1, "{100}")

        KeyboardButton(126, 75, 432 + x, 12, "BkSp", "{BACKSPACE}")
        KeyboardButton(126, 75, 432 + x, 142, ".", ".")
        KeyboardButton(126, 75, 432 + x, 272, "0", "0")
        KeyboardButton(126, 75, 432 + x, 402, "50" & Users_RmzMoney1, "{50}")

        ' With Cash and Credit empty this is the full amount due, rounded to Users_Digits places.
        Debit.Text = Math.Round(Val(SolNet.Text) - (Val(Credit.Text) + Val(Cash.Text)), Users_Digits)
    End Sub
    Private Sub FrmSEA6_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Close_Pole()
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
    ''' Handles both Cash and Credit. When the amount due is positive, Credit is capped at it; that
    ''' assignment raises this handler again, which then finds Credit within the cap. If the paid
    ''' total does not exceed the amount due, Debit and Balance show the rest and change is zero;
    ''' otherwise change is the overpayment. Example: due 45, cash 50, card 0 gives Debit 0, Balance
    ''' 0.00 and change 5.00.
    ''' </summary>
    Private Sub Cash_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cash.TextChanged, Credit.TextChanged
        ' Errors are skipped, so pole writes on a port that failed to open do not interrupt
        ' typing.
        On Error Resume Next
        If Val(SolNet.Text) > 0 Then
            If Val(Credit.Text) > Val(SolNet.Text) Then
                Credit.Text = Val(SolNet.Text)
            End If
        End If
        If Val(Credit.Text) + Val(Cash.Text) <= Val(SolNet.Text) Then
            Debit.Text = Math.Round(Val(SolNet.Text) - (Val(Credit.Text) + Val(Cash.Text)), Users_Digits)
            Balance.Text = Format(Val(Debit.Text), "0.00")
            VChange.Text = "0.00"
        Else
            Debit.Text = 0
            Balance.Text = "0.00"
            VChange.Text = Math.Round(Val(Credit.Text) + Val(Cash.Text) - Val(SolNet.Text), Users_Digits)
            VChange.Text = Format(Val(VChange.Text), "0.00")
        End If

        ' With change, the pole shows the change line followed by a blank line of MaxChar spaces;
        ' with none it shows the total and amount due again.
        If Users_ACC_T_Pole = 1 And Val(VChange.Text) <> 0 Then
            Dim Stx As String = ""
            Stx = Mid(Users_ACC_T_ChangeText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                Stx = Stx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
            Else
                Stx = Stx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
            End If
            Stx = Stx & Format(Val(VChange.Text), "0.00").PadLeft(8)
            Pole.Write(Stx)
            Pole.Write("".PadLeft(Users_ACC_T_MaxChar, " "))
        ElseIf Users_ACC_T_Pole = 1 And Val(VChange.Text) = 0 Then

            Dim Stx As String = ""
            Stx = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                Stx = Stx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
            Else
                Stx = Stx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
            End If
            Stx = Stx & Format(Val(SolNet.Text), "0.00").PadLeft(8)
            Pole.Write(Stx)

            Stx = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                Stx = Stx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
            Else
                Stx = Stx.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
            End If
            Stx = Stx & Format(Val(SolNet.Text), "0.00").PadLeft(8)
            Pole.Write(Stx)
        End If
        ' The second screen is updated only when more than one monitor is attached.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then Second_Screen.Set_Paid(Val(Credit.Text) + Val(Cash.Text), VChange.Text)
    End Sub

    ''' <summary>
    ''' Confirms with Yes and leaves the entered amounts as they are.
    ''' </summary>
    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        OpenCashdrawer()
        Ok = True
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub
    Private Sub CmdCash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCash.Click
        ' When permission 86 is granted, a cash amount below the amount due is refused with a
        ' message and the form stays open.
        If Users_EmpChk(86) = True And Val(Cash.Text) < Val(SolNet.Text) Then
            MsgBox("أدخل المبلغ المطلوب كاملاً", MsgBoxStyle.Exclamation, STitle)
            Exit Sub
        End If
        OpenCashdrawer()
        Ok = True
        ' Cash settles the sale: card is zeroed, and if something still remained, cash becomes the
        ' full amount due. These edits raise TextChanged, which refreshes the displays before
        ' closing.
        Credit.Text = 0
        If Val(Balance.Text) > 0 Then Cash.Text = SolNet.Text
        Debit.Text = 0
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub
    Private Sub CmdCard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCard.Click
        If Users_EmpChk(86) = True And Val(Credit.Text) < Val(SolNet.Text) Then
            MsgBox("أدخل المبلغ المطلوب كاملاً", MsgBoxStyle.Exclamation, STitle)
            Exit Sub
        End If
        OpenCashdrawer()
        Ok = True
        ' Card settles the sale: cash is zeroed and card is set to the full amount due.
        Cash.Text = 0
        Credit.Text = SolNet.Text
        Debit.Text = 0
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub
    ''' <summary>
    ''' Clears the shared tCode and tName and sets FoFo to 1 before showing FrmALA2 modally; on OK
    ''' or Yes the chosen row is read from its grid DG.
    ''' </summary>
    Private Sub CmdAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAccount.Click
        Dim Su2 As New FrmALA2
        tCode = ""
        tName = ""
        FoFo = 1
        Dim Dr As Integer = Su2.ShowDialog(Me)
        ' Columns 0, 1 and 2 of the current row give the number, the code and the name.
        If Dr = Windows.Forms.DialogResult.OK Or Dr = Windows.Forms.DialogResult.Yes Then
            SCode = Su2.DG.Item(1, Su2.DG.CurrentRow.Index).Value
            NumCode = Su2.DG.Item(0, Su2.DG.CurrentRow.Index).Value
            SName.Text = Su2.DG.Item(2, Su2.DG.CurrentRow.Index).Value
            If Customer = "" Then _
            Customer = Su2.DG.Item(2, Su2.DG.CurrentRow.Index).Value
            ' The yellow button shows that an account has been chosen.
            CmdAccount.BackColor = Color.Yellow
        End If
        ' Disposed only after its grid values have been read.
        Su2.Dispose()
    End Sub

End Class
