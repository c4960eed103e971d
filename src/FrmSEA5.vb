' Payment dialog that shows the amount due (tColor) in SolNet, lets the user enter the amount paid
' in SolD, and returns the outcome through DialogResult. On load it writes two lines (total and
' amount due) to a serial customer display and mirrors the amount on a second monitor. It closes
' the port when the form closes. Print or Enter returns OK, the cash-drawer button returns Yes,
' and Exit or Escape returns Cancel unless Ok is set.
Imports System.IO.Ports

Public Class FrmSEA5
    Dim Ok As Boolean
    Dim Pole As New System.IO.Ports.SerialPort
    ''' <summary>
    ''' Sends the text only when the display option is 1 and a port name is set. With MaxChar 20
    ''' each line is the label cut and left-padded to 10 characters, then two spaces or a space and
    ''' the currency, then the amount right-aligned in 8 characters. Any error moves on to the next
    ''' statement, so a failed port open does not stop the form from loading.
    ''' </summary>
    Private Sub Open_Pole()
        On Error Resume Next
        If Users_ACC_T_Pole = 1 And (Users_ACC_T_ComPort <> "") Then
            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = 9600
            Pole.Parity = System.IO.Ports.Parity.None
            Pole.DataBits = 8
            Pole.StopBits = System.IO.Ports.StopBits.One


            If Pole.IsOpen = False Then Pole.Open()
            Dim txt As String = ""
            txt = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                txt = txt.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
            Else
                txt = txt.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
            End If
            txt = txt & Format(Val(tColor), "0.00").PadLeft(8)
            Pole.Write(txt)
            txt = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                txt = txt.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
            Else
                txt = txt.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
            End If
            txt = txt & Format(Val(tColor), "0.00").PadLeft(8)
            Pole.Write(txt)
        End If
        ' The second-screen update depends only on the display option and the screen count, not on
        ' the serial port.
        If Users_ACC_T_Pole = 1 And (Screen.AllScreens.Length > 1) Then
            Second_Screen.Set_Paid(tColor, "")
        End If

    End Sub
    Private Sub Close_Pole()
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub
    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        ' Checks run only if permission 86 is set: a paid amount below the net amount blocks
        ' closing with a warning.
        If Users_EmpChk(86) And Val(SolD.Text) < Val(SolNet.Text) Then
            MsgBox("أدخل المبلغ المطلوب كاملاً", MsgBoxStyle.Exclamation, STitle)
            Exit Sub
        End If
        OpenCashdrawer()
        ' A blank or zero paid amount is taken as exact payment.
        If (Val(SolD.Text) = 0) Then
            SolD.Text = SolNet.Text
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' Ok is reset on load and set only by the cash-drawer path.
        If Ok Then
            Me.DialogResult = Windows.Forms.DialogResult.Yes
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Escape repeats CmdExit and Return repeats CmdPrint, including the full-payment check.
    ''' </summary>
    Private Sub FrmSEA5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Ok Then
                Me.DialogResult = Windows.Forms.DialogResult.Yes
            Else
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End If
            Me.Close()
            Exit Sub
        ElseIf (e.KeyCode = Keys.Return) Then
            If Users_EmpChk(86) And Val(SolD.Text) < Val(SolNet.Text) Then
                MsgBox("أدخل المبلغ المطلوب كاملاً", MsgBoxStyle.Exclamation, STitle)
                Exit Sub
            End If
            OpenCashdrawer()
            If (Val(SolD.Text) = 0) Then
                SolD.Text = SolNet.Text
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub FrmSEA5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Permission 92 controls whether the drawer button can be used.
        CmdCashDrawer.Enabled = Users_EmpChk(92)
        Ok = False
        Open_Pole()
        CPrint.Text = Val(Users_Text02)
        SolNet.Text = tColor
    End Sub

    Private Sub FrmSEA5_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Close_Pole()
    End Sub

    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        If Users_EmpChk(86) And Val(SolD.Text) < Val(SolNet.Text) Then
            MsgBox("أدخل المبلغ المطلوب كاملاً", MsgBoxStyle.Exclamation, STitle)
            Exit Sub
        End If
        OpenCashdrawer()
        Ok = True
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub SolD_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolD.TextChanged
        ' Caps the paid amount at the net amount. With net 50, typing 75 changes SolD back to 50,
        ' which raises this event once more with no further change.
        If (Val(SolD.Text) > Val(SolNet.Text)) Then
            SolD.Text = SolNet.Text
        End If
    End Sub
End Class
