' Runs a payment dialog: the net amount from tColor goes into SolNet, and the cashier types the
' paid amount into SolD or uses an on-screen keypad built at load. Each text change in either box
' recomputes Balance and, when Users_ACC_T_Pole is 1, rewrites a serial customer pole display. The
' load handler opens the pole port and form closing disposes it, so pole writes depend on that
' order. Print or Enter return OK, the cash drawer button returns Yes, and Escape or Exit return
' Yes or Cancel depending on Ok. FF routes keypad presses to whichever of SolD or CPrint last took
' focus.
Imports System.IO.Ports
Public Class FrmSEE2
    Dim Key As String
    ''' <summary>
    ''' True after SolD gets focus and False after CPrint gets focus; it starts False, so keypad
    ''' input goes to CPrint until SolD has been focused.
    ''' </summary>
    Dim FF As Boolean
    ''' <summary>
    ''' Set to True only in the cash drawer handler, just before it closes the form.
    ''' </summary>
    Dim Ok As Boolean
    Dim Pole As New SerialPort
    ''' <summary>
    ''' Any error, such as a port that can't be opened, is skipped silently, and the rest of the
    ''' writes still run.
    ''' </summary>
    Private Sub Open_Pole()
        On Error Resume Next
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = 9600
            Pole.Parity = Parity.None
            Pole.DataBits = 8
            Pole.StopBits = StopBits.One
            If Pole.IsOpen = False Then Pole.Open()
            Dim STR As String = ""
            ' Each pole line is the label cut and left-padded to MaxChar-10 characters, two
            ' characters of currency or spaces, then an amount padded to 8; with MaxChar 20,
            ' "Total", no currency and 12.5 it gives "     Total" + "  " + "   12.50".
            STR = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                STR = STR.PadLeft((Users_ACC_T_MaxChar - 10), " ") & "  "
            Else
                STR = STR.PadLeft((Users_ACC_T_MaxChar - 10), " ") & " " & Users_ACC_T_Currency
            End If
            ' The Total line and the Amount Due line both show the same tColor amount.
            STR = STR & Format(Val(tColor), "0.00").PadLeft(8)
            Pole.Write(STR)
            STR = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                STR = STR.PadLeft((Users_ACC_T_MaxChar - 10), " ") & "  "
            Else
                STR = STR.PadLeft((Users_ACC_T_MaxChar - 10), " ") & " " & Users_ACC_T_Currency
            End If
            STR = STR & Format(Val(tColor), "0.00").PadLeft(8)
            Pole.Write(STR)
        End If
    End Sub
    Private Sub Close_Pole()
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub
    Private Sub KeyboardButton(ByVal Width As Integer, ByVal Height As Integer, ByVal Top As Integer, ByVal Left As Integer, Optional ByVal Text As String = "", Optional ByVal Tag As String = "")
        Dim b As New Button()
        b.Size = New Size(Width, Height)
        b.Location = New Point(Left, Top)
        b.BackColor = Color.Black
        b.ForeColor = Color.White
        b.Cursor = Cursors.Hand
        b.Font = New Font("Tahoma", 16, FontStyle.Bold)
        b.TextAlign = ContentAlignment.MiddleCenter
        b.Text = Text
        b.Tag = Tag
        AddHandler b.Click, AddressOf Key_Click
        Controls.Add(b)
    End Sub
    ''' <summary>
    ''' Quick-cash tags add their value to SolD and stop, so an SolD of "12" becomes 62; the
    ''' TextChanged handler then updates Balance and the pole.
    ''' </summary>
    Private Sub Key_Click(ByVal Sender As Button, ByVal e As System.EventArgs)
        Key = Sender.Tag
        If Key = "{BACKSPACE}" Then
            ' The tag is kept because SendKeys reads "{BACKSPACE}" as the backspace key; digit and
            ' dot keys send their button text instead.
            Key = Sender.Tag
        ElseIf Key = "{50}" Then
            SolD.Focus()
            SolD.Text = Val(SolD.Text) + 50
            Exit Sub
        ElseIf Key = "{20}" Then
            SolD.Focus()
            SolD.Text = Val(SolD.Text) + 20
            Exit Sub
        ElseIf Key = "{10}" Then
            SolD.Focus()
            SolD.Text = Val(SolD.Text) + 10
            Exit Sub
        ElseIf Key = "{5}" Then
            SolD.Focus()
            SolD.Text = Val(SolD.Text) + 5
            Exit Sub
        Else
            Key = Sender.Text
        End If
        ' The button click took focus, so the box chosen by FF is focused again before SendKeys
        ' types into it.
        If FF Then
            SolD.Focus()
            System.Windows.Forms.SendKeys.Send(Key)
        Else
            CPrint.Focus()
            System.Windows.Forms.SendKeys.Send(Key)
        End If
    End Sub
    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        ' When Users_EmpChk(86) is True, paying less than the net amount is refused. An empty SolD
        ' counts as 0 here and is refused whenever the net is positive.
        If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then
            MsgBox("Please enter total required Value ", MsgBoxStyle.Exclamation, STitle)
            Exit Sub
        End If
        OpenCashdrawer()
        ' An empty or zero payment is taken as exact payment, so SolD becomes the net amount and
        ' Balance ends at 0.
        If Val(SolD.Text) = 0 Then SolD.Text = SolNet.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If Ok Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Enter repeats the Print checks, so both paths share the same validation, drawer opening and
    ''' OK result.
    ''' </summary>
    Private Sub FrmSEE2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Ok Then
                Me.DialogResult = System.Windows.Forms.DialogResult.Yes
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            End If
            Me.Close()
        ElseIf e.KeyCode = Keys.Enter Then
            If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then
                MsgBox("Please enter total required Value ", MsgBoxStyle.Exclamation, STitle)
                Exit Sub
            End If
            OpenCashdrawer()
            If Val(SolD.Text) = 0 Then SolD.Text = SolNet.Text
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub FrmSEE2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CPrint.Text = Val(Users_Text02)
        Open_Pole()
        SolNet.Text = tColor
        Ok = False
        ' The cash drawer button is enabled only when Users_EmpChk(92) is True.
        CmdCashDrawer.Enabled = Users_EmpChk(92)

        ' Keypad grid: four rows of 126x80 buttons, with quick-cash buttons in the left column and
        ' their labels suffixed by Users_RmzMoney1.
        KeyboardButton(126, 80, 195, 12, "50" & Users_RmzMoney1, "{50}")
        KeyboardButton(126, 80, 195, 142, "7", "7")
        KeyboardButton(126, 80, 195, 272, "8", "8")
        KeyboardButton(126, 80, 195, 402, "9", "9")

        KeyboardButton(126, 80, 279, 12, "20" & Users_RmzMoney1, "{20}")
        KeyboardButton(126, 80, 279, 142, "4", "4")
        KeyboardButton(126, 80, 279, 272, "5", "5")
        KeyboardButton(126, 80, 279, 402, "6", "6")

        KeyboardButton(126, 80, 363, 12, "10" & Users_RmzMoney1, "{10}")
        KeyboardButton(126, 80, 363, 142, "1", "1")
        KeyboardButton(126, 80, 363, 272, "2", "2")
        KeyboardButton(126, 80, 363, 402, "3", "3")

        KeyboardButton(126, 80, 447, 12, "5" & Users_RmzMoney1, "{5}")
        KeyboardButton(126, 80, 447, 142, "0", "0")
        KeyboardButton(126, 80, 447, 272, ".", ".")
        KeyboardButton(126, 80, 447, 402, "BkSp", "{BACKSPACE}")
    End Sub
    Private Sub FrmSEE2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Close_Pole()
    End Sub
    Private Sub CPrint_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CPrint.GotFocus
        FF = False
    End Sub
    Private Sub SolD_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolD.GotFocus
        FF = True
    End Sub
    Private Sub SolNet_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolD.TextChanged, SolNet.TextChanged
        On Error Resume Next
        ' For example, a paid amount of 100 and a net of 87.5 give a Balance of 12.5, rounded to
        ' Users_Digits places.
        Balance.Text = Math.Round(Val(SolD.Text) - Val(SolNet.Text), Users_Digits)
        If Users_ACC_T_Pole = 1 And Val(SolD.Text) <> 0 Then
            Dim STR As String = ""
            STR = Mid(Users_ACC_T_ChangeText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                STR = STR.PadLeft((Users_ACC_T_MaxChar - 10), " ") & "  "
            Else
                STR = STR.PadLeft((Users_ACC_T_MaxChar - 10), " ") & " " & Users_ACC_T_Currency
            End If
            STR = STR & Format(Val(Balance.Text), "0.00").PadLeft(8)
            Pole.Write(STR)
            ' After the change line, a blank line of MaxChar spaces is written to the pole.
            Pole.Write("".PadLeft(Users_ACC_T_MaxChar, " "))
        ElseIf Users_ACC_T_Pole = 1 And Val(SolD.Text) = 0 Then
            Dim STR As String = ""
            STR = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                STR = STR.PadLeft((Users_ACC_T_MaxChar - 10), " ") & "  "
            Else
                STR = STR.PadLeft((Users_ACC_T_MaxChar - 10), " ") & " " & Users_ACC_T_Currency
            End If
            STR = STR & Format(Val(tColor), "0.00").PadLeft(8)
            Pole.Write(STR)
            STR = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                STR = STR.PadLeft((Users_ACC_T_MaxChar - 10), " ") & "  "
            Else
                STR = STR.PadLeft((Users_ACC_T_MaxChar - 10), " ") & " " & Users_ACC_T_Currency
            End If
            STR = STR & Format(Val(tColor), "0.00").PadLeft(8)
            Pole.Write(STR)
        End If
        ' The second screen is updated only when the pole option is on and more than one monitor
        ' is attached.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then Second_Screen.Set_Paid(SolD.Text, Balance.Text)
    End Sub
    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then
            MsgBox("Please enter total required Value ", MsgBoxStyle.Exclamation, STitle)
            Exit Sub
        End If
        OpenCashdrawer()
        ' Ok is set before closing, so this path returns Yes.
        Ok = True
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub
End Class
