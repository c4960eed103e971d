''' <summary>
''' A form that edits two ACC_T rows, Num 11 and 12 under Number 0. On load it fills the text boxes
''' from the matching Users_ variables. Saving writes each box set back with Data_UpDate and then
''' calls Read_ACC_T for both rows with those Users_ variables. Exit can offer to save first, Escape
''' and F10 press the exit and save buttons, and the note and document boxes accept only a limited
''' set of keys.
''' </summary>
Public Class FrmZNA1
    Private Sub Reading()
        ACC_T_Num11.Text = Users_ACC_T_Num11
        ACC_T_Num12.Text = Users_ACC_T_Num12

        ACC_T_Note11.Text = Users_ACC_T_Note11
        ACC_T_Note12.Text = Users_ACC_T_Note12

        ACC_T_NumDoc11.Text = Users_ACC_T_NumDoc11
        ACC_T_NumDoc12.Text = Users_ACC_T_NumDoc12
    End Sub
    Private Sub S_Save()
        ' NumK is spliced in unquoted, so the Num box text lands in the SQL as a bare literal,
        ' while Note and NumDoc get their single quotes doubled to stay inside their quoted
        ' values.
        Data_UpDate("ACC_T", "[NumK] = " & ACC_T_Num11.Text & ", [Note] = '" & Replace(ACC_T_Note11.Text, "'", "''") & "', [NumDoc] = '" & Replace(ACC_T_NumDoc11.Text, "'", "''") & "'", " Where [Number] = 0 And [Num] = 11")
        Data_UpDate("ACC_T", "[NumK] = " & ACC_T_Num12.Text & ", [Note] = '" & Replace(ACC_T_Note12.Text, "'", "''") & "', [NumDoc] = '" & Replace(ACC_T_NumDoc12.Text, "'", "''") & "'", " Where [Number] = 0 And [Num] = 12")
        Read_ACC_T(11, Users_ACC_T_Num11, Users_ACC_T_Note11, Users_ACC_T_NumDoc11, 0)
        Read_ACC_T(12, Users_ACC_T_Num12, Users_ACC_T_Note12, Users_ACC_T_NumDoc12, 0)

    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save()
    End Sub
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' The prompt appears only when Users_Check(3) is True: Cancel keeps the form open, Yes
        ' saves and closes, and No closes without saving.
        If Users_Check(3) = True Then
            Dim I As Integer = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If I = MsgBoxResult.Cancel Then
                Exit Sub
            ElseIf I = MsgBoxResult.Yes Then
                S_Save()
            End If
            Me.Close()
        Else
            Me.Close()
        End If

    End Sub
    Private Sub FrmZNA1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Focusing the button and sending Enter presses it, so Escape follows the same exit
            ' path and prompt as a click.
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub
    Private Sub FrmZNA1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Reading()
    End Sub
    Private Sub NH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ACC_T_Note12.KeyPress, ACC_T_NumDoc12.KeyPress, ACC_T_Note11.KeyPress, ACC_T_NumDoc11.KeyPress
        ' Codes 8, 45, 46 and 48–57 are backspace, '-', '.' and '0'–'9'; any other typed key is
        ' swallowed.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
End Class
