''' <summary>
''' Edits two ACC_T rows, those with Num 11 and 12 under Number 0, through six text boxes. Loading
''' copies the shared Users_ACC_T_* values into the boxes. Saving writes each row back with
''' Data_UpDate, then calls Read_ACC_T for both rows with those same variables. Exit asks whether to
''' save when Users_Check(3) is true. Escape and F10 act on the exit and save buttons by focusing
''' them and sending Enter.
''' </summary>
Public Class FrmZNE1

    Private Sub Reading()

        Me.ACC_T_Num11.Text = Users_ACC_T_Num11
        Me.ACC_T_Num12.Text = Users_ACC_T_Num12

        Me.ACC_T_Note11.Text = Users_ACC_T_Note11
        Me.ACC_T_Note12.Text = Users_ACC_T_Note12

        Me.ACC_T_NumDoc11.Text = Users_ACC_T_NumDoc11
        Me.ACC_T_NumDoc12.Text = Users_ACC_T_NumDoc12

    End Sub
    Private Sub S_Save()

        ' Single quotes are doubled so an apostrophe stays inside the SQL string literal, e.g.
        ' O'Neil becomes O''Neil.
        Call Data_UpDate("ACC_T", "[NumK] = " & Me.ACC_T_Num11.Text & ", " & "[Note] = '" & Replace(Me.ACC_T_Note11.Text, "'", "''") & "', [NumDoc] = '" & Replace(Me.ACC_T_NumDoc11.Text, "'", "''") & "'", " Where [Number] = 0 And [Num] = 11")
        Call Data_UpDate("ACC_T", "[NumK] = " & Me.ACC_T_Num12.Text & ", " & "[Note] = '" & Replace(Me.ACC_T_Note12.Text, "'", "''") & "', [NumDoc] = '" & Replace(Me.ACC_T_NumDoc12.Text, "'", "''") & "'", " Where [Number] = 0 And [Num] = 12")

        ' Runs after both updates, passing the shared variables that Reading later copies into the
        ' boxes.
        Call Read_ACC_T(11, Users_ACC_T_Num11, Users_ACC_T_Note11, Users_ACC_T_NumDoc11, 0)
        Call Read_ACC_T(12, Users_ACC_T_Num12, Users_ACC_T_Note12, Users_ACC_T_NumDoc12, 0)

    End Sub
    Private Sub CmdSave_Click(sender As System.Object, e As System.EventArgs) Handles CmdSave.Click
        Call S_Save()
    End Sub

    Private Sub CmdExit_Click(sender As System.Object, e As System.EventArgs) Handles CmdExit.Click

        Dim R As Integer
        If Users_Check(3) = True Then

            R = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel, STitle)
            ' A result of 2 (Cancel) keeps the form open; 6 (Yes) saves first; any other result
            ' closes without saving.
            If R = 2 Then Exit Sub

            If R = 6 Then
                Call S_Save()
            End If

            Me.Close()

        Else
            Me.Close()
        End If

    End Sub

    Private Sub FrmZNE1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Pressing Enter on the focused button runs its click handler.
        If e.KeyCode = Keys.Escape Then
            Me.CmdExit.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And Me.CmdSave.Enabled = True Then
            Me.CmdSave.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    Private Sub FrmZNE1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Call Reading()
    End Sub


    Private Sub NH_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ACC_T_Note12.KeyPress, ACC_T_NumDoc12.KeyPress, ACC_T_Note11.KeyPress, ACC_T_NumDoc11.KeyPress
        ' Accepts only backspace (8), '-' (45), '.' (46) and digits; this handler covers the Note
        ' and NumDoc boxes, not the Num boxes.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= Asc("0") And Asc(e.KeyChar) <= Asc("9")) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
End Class
