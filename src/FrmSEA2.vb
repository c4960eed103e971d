''' <summary>
''' Takes the amount tendered for a sale whose net total comes from tColor, works out the change,
''' and shows both on a serial customer display and, when there are several monitors, on a
''' second-screen form. Load opens the display port, fills SolNet and builds a 4x4 grid of on-screen
''' keys. Each key either types into whichever of SolD or CPrint last had focus, or adds a fixed
''' amount to SolD. Every change to SolD or SolNet recomputes Balance and rewrites the display.
''' Print or Enter returns OK, the cash-drawer button returns Yes, and Exit or Escape returns Cancel
''' unless Ok is set; every close shuts the port.
''' </summary>
Public Class FrmSEA2
    ''' <summary>
    ''' Keystroke string built by Key_Click and passed to SendKeys.
    ''' </summary>
    Private Key As String
    ''' <summary>
    ''' True when SolD last got focus and False when CPrint did; decides where keypad keystrokes go.
    ''' </summary>
    Private FF As Boolean
    ''' <summary>
    ''' Set only by the cash-drawer button; makes Exit and Escape return Yes instead of Cancel.
    ''' </summary>
    Private Ok As Boolean
    ''' <summary>
    ''' Serial link to the customer display, set up and opened in Open_Pole and closed and disposed
    ''' in FormClosing.
    ''' </summary>
    Private Pole As New IO.Ports.SerialPort

    Private Sub Open_Pole()
        ' Port errors are ignored so the dialog still opens when no display answers.
        On Error Resume Next

        If Users_ACC_T_Pole = 1 And (Users_ACC_T_ComPort <> "") Then
            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = 9600
            Pole.Parity = IO.Ports.Parity.None
            Pole.DataBits = 8
            Pole.StopBits = IO.Ports.StopBits.One
            If Pole.IsOpen = False Then
                Pole.Open()
            End If

            Dim ttxt As String = ""
            ' Each display line is the label, cut and left-padded to MaxChar-10 characters, then
            ' two spaces or a space plus the currency, then the amount as 0.00 right-aligned in 8.
            ' For example, MaxChar 20, currency "$" and total 12.5 give a 10-character label, " $"
            ' and "   12.50", 20 characters in all.
            ttxt = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                ttxt = ttxt.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
            Else
                ttxt = ttxt.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
            End If

            ttxt = ttxt & Format(Val(tColor), "0.00").PadLeft(8)
            Pole.Write(ttxt)

            ' The second line shows the amount due in the same layout, also taken from tColor.
            ttxt = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                ttxt = ttxt.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
            Else
                ttxt = ttxt.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
            End If

            ttxt = ttxt & Format(Val(tColor), "0.00").PadLeft(8)
            Pole.Write(ttxt)

        End If

    End Sub

    Private Sub Close_Pole()
        ' Close errors are ignored, as when the port was never opened.
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub

    Private Sub KeyboardButton(ByVal Width As Integer, ByVal Height As Integer, ByVal Top As Integer, ByVal Left As Integer, Optional ByVal Text As String = "", Optional ByVal Tag As String = "")
        ' Every key shares Key_Click; Tag carries the command and Text the caption.
        Dim mBtn As New Button With {.Size = New Size(Width, Height), .Location = New Point(Left, Top), .BackColor = Color.Black, .ForeColor = Color.White, .Cursor = Cursors.Hand, .Font = New Font("Tahoma", 16, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleCenter, .Text = Text, .Tag = Tag}
        AddHandler mBtn.Click, AddressOf Key_Click
        Me.Controls.Add(mBtn)

    End Sub

    Private Sub Key_Click(ByVal Sender As System.Windows.Forms.Button, ByVal e As System.EventArgs)
        Key = Sender.Tag
        ' {BACKSPACE} is kept as a SendKeys code. Denomination tags add to SolD and return. Any
        ' other key sends its caption, a digit or ".".
        If Key = "{BACKSPACE}" Then
            Key = Sender.Tag
        ElseIf Key = "{1000}" Then
            SolD.Focus()
            ' If SolD is "20", this gives 1020; an empty SolD counts as 0.
            SolD.Text = Val(SolD.Text) + 1000
            Exit Sub
        ElseIf Key = "{500}" Then
            SolD.Focus()
            SolD.Text = Val(SolD.Text) + 500
            Exit Sub
        ElseIf Key = "{100}" Then
            SolD.Focus()
            SolD.Text = Val(SolD.Text) + 100
            Exit Sub
        ElseIf Key = "{50}" Then
            SolD.Focus()
            SolD.Text = Val(SolD.Text) + 50
            Exit Sub
        Else
            Key = Sender.Text
        End If

        ' Clicking the button takes focus, so the last-focused box is focused again first;
        ' otherwise SendKeys would type into the button.
        If FF = True Then
            SolD.Focus()
            SendKeys.Send(Key)
        Else
            CPrint.Focus()
            SendKeys.Send(Key)
        End If
    End Sub

    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        ' Refuses a paid amount below the net amount while Users_EmpChk(86) is True.
        If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then
            MsgBox("أدخل المبلغ المطلوب كاملاً", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, STitle)
            Exit Sub
        End If

        OpenCashdrawer()

        ' A zero or empty paid amount counts as exact payment, so the caller reads SolD equal to
        ' SolNet.
        If Val(SolD.Text) = 0 Then SolD.Text = SolNet.Text
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If Ok = True Then
            DialogResult = Windows.Forms.DialogResult.Yes
        Else
            DialogResult = Windows.Forms.DialogResult.Cancel
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Escape repeats CmdExit and Enter repeats CmdPrint, including the shortfall check and the
    ''' drawer opening.
    ''' </summary>
    Private Sub FrmSEA2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Ok = True Then
                DialogResult = Windows.Forms.DialogResult.Yes
            Else
                DialogResult = Windows.Forms.DialogResult.Cancel
            End If
            Me.Close()
        ElseIf e.KeyCode = Keys.Enter Then
            If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then
                MsgBox("أدخل المبلغ المطلوب كاملاً", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, STitle)
                Exit Sub
            End If

            OpenCashdrawer()

            If Val(SolD.Text) = 0 Then SolD.Text = SolNet.Text
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

    Private Sub FrmSEA2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        CPrint.Text = Val(Users_Text02)

        ' The display opens before SolNet is set, so the TextChanged handler fired by that
        ' assignment can already write to it.
        Open_Pole()

        SolNet.Text = tColor
        Ok = False
        CmdCashDrawer.Enabled = Users_EmpChk(92)
        ' The keypad has rows at top 195, 279, 363 and 447 (84 apart) and columns at left 12, 142,
        ' 272 and 402 (130 apart). Digits are passed as numbers and become both caption and tag.
        KeyboardButton(126, 80, 195, 12, 9, 9)
        KeyboardButton(126, 80, 195, 142, 8, 8)
        KeyboardButton(126, 80, 195, 272, 7, 7)
        KeyboardButton(126, 80, 195, 402, "1000" & Users_RmzMoney1, "{1000}")

        KeyboardButton(126, 80, 279, 12, 6, 6)
        KeyboardButton(126, 80, 279, 142, 5, 5)
        KeyboardButton(126, 80, 279, 272, 4, 4)
        KeyboardButton(126, 80, 279, 402, "500" & Users_RmzMoney1, "{500}")

        KeyboardButton(126, 80, 363, 12, 3, 3)
        KeyboardButton(126, 80, 363, 142, 2, 2)
        KeyboardButton(126, 80, 363, 272, 1, 1)
        KeyboardButton(126, 80, 363, 402, "100" & Users_RmzMoney1, "{100}")

        KeyboardButton(126, 80, 447, 12, "BkSp", "{BACKSPACE}")
        KeyboardButton(126, 80, 447, 142, ".", ".")
        KeyboardButton(126, 80, 447, 272, 0, 0)
        KeyboardButton(126, 80, 447, 402, "50" & Users_RmzMoney1, "{50}")

    End Sub

    Private Sub FrmSEA2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Close_Pole()
    End Sub

    Private Sub CPrint_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CPrint.GotFocus
        FF = False
    End Sub

    Private Sub SolD_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolD.GotFocus
        FF = True
    End Sub

    ''' <summary>
    ''' Handles both SolNet and SolD, so typing a payment or changing the net both refresh the
    ''' change.
    ''' </summary>
    Private Sub SolNet_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolNet.TextChanged, SolD.TextChanged
        On Error Resume Next

        ' Change is paid minus net, rounded to Users_Digits. Paid 50 and net 37.25 give 12.75; the
        ' result is negative while underpaid.
        Balance.Text = Math.Round(Val(SolD.Text) - Val(SolNet.Text), Users_Digits)

        ' Once money is entered, the display shows the change line followed by MaxChar spaces to
        ' blank the next row. At zero it goes back to total and amount due.
        If Users_ACC_T_Pole = 1 And Val(SolD.Text) <> 0 Then
            Dim s As String = ""
            s = Mid(Users_ACC_T_ChangeText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                s = s.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
            Else
                s = s.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
            End If

            s = s & Format(Val(Balance.Text), "0.00").PadLeft(8)
            Pole.Write(s)
            Pole.Write(("").PadLeft(Users_ACC_T_MaxChar, " "))
        Else
            If Users_ACC_T_Pole = 1 And Val(SolD.Text) = 0 Then
                Dim s As String = ""
                s = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    s = s.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                Else
                    s = s.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                End If

                s = s & Format(Val(tColor), "0.00").PadLeft(8)
                Pole.Write(s)

                s = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
                If Users_ACC_T_Currency = "" Then
                    s = s.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                Else
                    s = s.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                End If

                s = s & Format(Val(tColor), "0.00").PadLeft(8)
                Pole.Write(s)

            End If
        End If

        ' Sends paid and balance to the second-screen form only when more than one monitor is
        ' attached.
        If Users_ACC_T_Pole = 1 And System.Windows.Forms.Screen.AllScreens.Length > 1 Then
            My.Forms.Second_Screen.Set_Paid(SolD.Text, Balance.Text)
        End If

    End Sub

    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then
            MsgBox("أدخل المبلغ المطلوب كاملاً", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, STitle)
            Exit Sub
        End If

        OpenCashdrawer()
        ' Returns Yes rather than OK, and SolD is left as typed rather than defaulted to SolNet.
        Ok = True
        DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub
End Class
