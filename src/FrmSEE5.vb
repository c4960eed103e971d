''' <summary>
''' Shows a payment dialog for the amount in tColor and lets the user confirm it, optionally opening
''' the cash drawer. On load it shows that amount as the net total and, when enabled, writes it to a
''' serial customer display and to a second screen. The serial port is closed whenever the form
''' closes. Print and Enter accept with DialogResult OK and the cash drawer button accepts with Yes.
''' Exit and Escape return Yes if Ok is set, else Cancel.
''' </summary>
Public Class FrmSEE5
    ''' <summary>
    ''' Set to True only on the cash drawer path, just before the form closes. Exit and Escape read
    ''' it to choose Yes over Cancel.
    ''' </summary>
    Dim Ok As Boolean
    Dim Pole As New System.IO.Ports.SerialPort

    Private Sub Open_Pole()
        ' Any serial error, such as a missing or busy port, is skipped so the form still loads
        ' without the display.
        On Error Resume Next
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = 9600
            Pole.Parity = IO.Ports.Parity.None
            Pole.DataBits = 8
            Pole.StopBits = IO.Ports.StopBits.One

            If Pole.IsOpen = False Then
                Pole.Open()
            End If

            Dim _Disp As String = ""
            ' Each display line is the label cut to MaxChar-10 characters, left-padded to that
            ' width, then two characters, then the amount padded to 8. With MaxChar 20 and no
            ' currency, 10 + 2 + 8 = 20 characters, one full line.
            _Disp = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                _Disp = _Disp.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
            Else
                _Disp = _Disp.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
            End If
            ' Val then "0.00" turns "12.5" into "12.50", padded to "   12.50".
            _Disp = _Disp & Format(Val(tColor), "0.00").PadLeft(8)
            Pole.Write(_Disp)

            ' The second line shows the same amount under the amount-due label.
            _Disp = Mid(Users_ACC_T_AmountDueText, 1, Users_ACC_T_MaxChar - 10)
            If Users_ACC_T_Currency = "" Then
                _Disp = _Disp.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
            Else
                _Disp = _Disp.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
            End If
            _Disp = _Disp & Format(Val(tColor), "0.00").PadLeft(8)
            Pole.Write(_Disp)
        End If

        ' The second screen is used whenever the display flag is set and more than one monitor
        ' exists, even without a COM port.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Paid(tColor, "")
        End If
    End Sub

    Private Sub Close_Pole()
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub

    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        ' When permission 86 is set, a paid amount below the net total blocks closing.
        If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then
            MsgBox("Please enter total required Value ", MsgBoxStyle.Exclamation, STitle)
        Else
            OpenCashdrawer()
            ' A blank or zero paid amount counts as exact payment.
            If Val(SolD.Text) = 0 Then
                SolD.Text = SolNet.Text
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If Ok = True Then
            Me.DialogResult = Windows.Forms.DialogResult.Yes
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If

        Me.Close()
    End Sub

    Private Sub FrmSEE5_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Ok = True Then
                Me.DialogResult = Windows.Forms.DialogResult.Yes
            Else
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End If
            Me.Close()
        ElseIf e.KeyCode = Keys.Return Then
            If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then
                MsgBox("Please enter total required Value ", MsgBoxStyle.Exclamation, STitle)
            Else
                OpenCashdrawer()
                If Val(SolD.Text) = 0 Then
                    SolD.Text = SolNet.Text
                End If
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    Private Sub FrmSEE5_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The drawer button is enabled only for users holding permission 92.
        CmdCashDrawer.Enabled = Users_EmpChk(92)
        Ok = False
        Open_Pole()
        CPrint.Text = Val(Users_Text02)
        SolNet.Text = tColor
    End Sub

    Private Sub FrmSEE5_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Close_Pole()
    End Sub

    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        If Users_EmpChk(86) = True And Val(SolD.Text) < Val(SolNet.Text) Then
            MsgBox("Please enter total required Value ", MsgBoxStyle.Exclamation, STitle)
        Else
            OpenCashdrawer()
            If Val(SolD.Text) = 0 Then
                SolD.Text = SolNet.Text
            End If
            Ok = True
            ' Yes, not OK, tells the caller the drawer path was taken.
            Me.DialogResult = Windows.Forms.DialogResult.Yes
            Me.Close()
        End If
    End Sub

    Private Sub SolD_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolD.TextChanged
        ' Caps the paid amount at the net total. Resetting Text fires this handler again, but the
        ' values are then equal, so it stops.
        If Val(SolD.Text) > Val(SolNet.Text) Then
            SolD.Text = SolNet.Text
        End If
    End Sub
End Class
