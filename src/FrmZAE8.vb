''' <summary>
''' Moves every reference from one account code to another across several tables. Typing or picking
''' a source code (F_Code) or target code (T_Code) looks up an ACC_A row with Mos = 1, fills in its
''' name and Number, and enables CmdOk only while both sides have matched. F4 in either code box
''' opens the FrmALE2 picker, and the chosen code goes back through the same lookup. After
''' confirmation, CmdOk rewrites the number, code and name columns in each listed table wherever
''' they still hold the source code, then closes the form.
''' </summary>
Public Class FrmZAE8
    ''' <summary>
    ''' One DataSet serves both lookups, and its ACC_A table is emptied after each read.
    ''' </summary>
    Private DS As New DataSet
    ''' <summary>
    ''' Number of the matched source account; zero means no match, and then the target lookup will
    ''' not enable CmdOk.
    ''' </summary>
    Private FNumCode As Integer
    ''' <summary>
    ''' Number of the matched target account, written into every NumCode column by CmdOk.
    ''' </summary>
    Private TNumCode As Integer

    ''' <summary>
    ''' Doubles single quotes so that text can sit inside a quoted SQL literal; for example, O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Starts with both numbers at zero, so CmdOk stays disabled until both codes resolve.
    ''' </summary>
    Private Sub FrmZAE8_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TNumCode = 0
        F_Name.Text = ""
        FNumCode = 0
        T_Name.Text = ""
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        ' A failed update stops the ones after it, and the error is shown instead of the success
        ' message.
        On Error GoTo UpdateFailed
        ' Answering No leaves every table untouched and keeps the form open.
        If MsgBox(LMessage(35), vbQuestion + vbYesNo, STitle) = vbYes Then
            Me.Cursor = Cursors.WaitCursor

            ' Each call passes a table, a SET list with the target's number, code and name, and a
            ' WHERE clause that matches the source code.
            Data_UpDate("ACC_D", "[NumCodeD] = " & TNumCode & ", " &
                        "[CodeD] = '" & SqlText(T_Code.Text) & "', " &
                        "[NameD] = '" & SqlText(T_Name.Text) & "'", " Where [CodeD] = '" & SqlText(F_Code.Text) & "'")

            Data_UpDate("ACC_E", "[NumCode] = " & TNumCode & ", " &
                        "[Code] = '" & SqlText(T_Code.Text) & "', " &
                        "[Name] = '" & SqlText(T_Name.Text) & "'", " Where [Code] = '" & SqlText(F_Code.Text) & "'")

            ' ACC_K has three code slots, and each one gets its own update, so a row that refers
            ' to the source in any slot is moved.
            Data_UpDate("ACC_K", "[NumCode1] = " & TNumCode & ", " &
                        "[Code1] = '" & SqlText(T_Code.Text) & "', " &
                        "[Name1] = '" & SqlText(T_Name.Text) & "'", " Where [Code1] = '" & SqlText(F_Code.Text) & "'")
            Data_UpDate("ACC_K", "[NumCode2] = " & TNumCode & ", " &
                        "[Code2] = '" & SqlText(T_Code.Text) & "', " &
                        "[Name2] = '" & SqlText(T_Name.Text) & "'", " Where [Code2] = '" & SqlText(F_Code.Text) & "'")
            Data_UpDate("ACC_K", "[NumCode3] = " & TNumCode & ", " &
                        "[Code3] = '" & SqlText(T_Code.Text) & "', " &
                        "[Name3] = '" & SqlText(T_Name.Text) & "'", " Where [Code3] = '" & SqlText(F_Code.Text) & "'")

            Data_UpDate("ACC_S", "[NumCode1] = " & TNumCode & ", " &
                        "[Code1] = '" & SqlText(T_Code.Text) & "', " &
                        "[Name1] = '" & SqlText(T_Name.Text) & "'", " Where [Code1] = '" & SqlText(F_Code.Text) & "'")
            Data_UpDate("ACC_S", "[NumCode2] = " & TNumCode & ", " &
                        "[Code2] = '" & SqlText(T_Code.Text) & "', " &
                        "[Name2] = '" & SqlText(T_Name.Text) & "'", " Where [Code2] = '" & SqlText(F_Code.Text) & "'")

            Data_UpDate("Emp_B", "[NumCode1] = " & TNumCode & ", " &
                        "[Code1] = '" & SqlText(T_Code.Text) & "', " &
                        "[Name1] = '" & SqlText(T_Name.Text) & "'", " Where [Code1] = '" & SqlText(F_Code.Text) & "'")
            Data_UpDate("Emp_B", "[NumCode2] = " & TNumCode & ", " &
                        "[Code2] = '" & SqlText(T_Code.Text) & "', " &
                        "[Name2] = '" & SqlText(T_Name.Text) & "'", " Where [Code2] = '" & SqlText(F_Code.Text) & "'")
            Data_UpDate("Emp_B", "[NumCode3] = " & TNumCode & ", " &
                        "[Code3] = '" & SqlText(T_Code.Text) & "', " &
                        "[Name3] = '" & SqlText(T_Name.Text) & "'", " Where [Code3] = '" & SqlText(F_Code.Text) & "'")

            ' Stock_D moves only its code column, and Stock_J below moves number and code but no
            ' name.
            Data_UpDate("Stock_D", "[CodeA] = '" & SqlText(T_Code.Text) & "'", " Where [CodeA] = '" & SqlText(F_Code.Text) & "'")

            Data_UpDate("Stock_F", "[NumCode] = " & TNumCode & ", " &
                        "[Code] = '" & SqlText(T_Code.Text) & "', " &
                        "[Name] = '" & SqlText(T_Name.Text) & "'", " Where [Code] = '" & SqlText(F_Code.Text) & "'")

            Data_UpDate("Stock_J", "[NumCode] = " & TNumCode & ", [Code] = '" & SqlText(T_Code.Text) & "'", " Where [Code] = '" & SqlText(F_Code.Text) & "'")

            Data_UpDate("Stock_L", "[NumCode] = " & TNumCode & ", " &
                        "[Code] = '" & SqlText(T_Code.Text) & "', " &
                        "[Name] = '" & SqlText(T_Name.Text) & "'", " Where [Code] = '" & SqlText(F_Code.Text) & "'")

            Me.Cursor = Cursors.Default
            MessageBox.Show("The moving process was successful, Re-Order the arrangement", STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        End If
        Exit Sub
' Updates that finished before the error stay applied, and the form stays open.
UpdateFailed:
        Me.Cursor = Cursors.Default
        MessageBox.Show(Err.Description, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    Private Sub F_Code_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F_Code.TextChanged
        On Error Resume Next
        ' An empty box clears the source and disables CmdOk without querying.
        If F_Code.Text <> "" Then
            ' Only ACC_A rows with Mos = 1 count as a match.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlText(F_Code.Text) & "' And [Mos] = 1", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                F_Name.Text = DS.Tables("ACC_A").Rows(0)("Name").ToString
                ' Val reads the leading numeric part, so "12a" gives 12 and text with no leading
                ' digits gives 0.
                FNumCode = Val(DS.Tables("ACC_A").Rows(0)("Number").ToString)
                ' CmdOk turns on only when the target has already matched as well.
                If TNumCode <> 0 Then CmdOk.Enabled = True
            Else
                F_Name.Text = ""
                FNumCode = 0
                CmdOk.Enabled = False
            End If
            ' Emptied so the next lookup's Rows(0) comes only from that query.
            DS.Tables("ACC_A").Clear()
        Else
            F_Name.Text = ""
            FNumCode = 0
            CmdOk.Enabled = False
        End If
    End Sub

    Private Sub T_Code_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles T_Code.TextChanged
        On Error Resume Next
        If T_Code.Text <> "" Then
            ' Same lookup as for the source, but it fills the target name and TNumCode.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlText(T_Code.Text) & "' And [Mos] = 1", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                T_Name.Text = DS.Tables("ACC_A").Rows(0)("Name").ToString
                TNumCode = Val(DS.Tables("ACC_A").Rows(0)("Number").ToString)
                ' Requires a matched source too; for example, with FNumCode at 0 the button stays
                ' disabled.
                If FNumCode <> 0 Then CmdOk.Enabled = True
            Else
                T_Name.Text = ""
                TNumCode = 0
                CmdOk.Enabled = False
            End If
            DS.Tables("ACC_A").Clear()
        Else
            T_Name.Text = ""
            TNumCode = 0
            CmdOk.Enabled = False
        End If
    End Sub

    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        ' F4 opens the picker only when Users_EmpChk(11) returns true.
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim ShowEmp As New FrmALE2
            tCode = F_Code.Text
            tName = F_Name.Text

            Dim result As Integer = ShowEmp.ShowDialog(Me)
            If result = DialogResult.OK Or result = DialogResult.Yes Then
                ' Column 1 of the selected grid row becomes the code, and the TextChanged lookup
                ' then runs on it.
                F_Code.Text = ShowEmp.DG.Item(1, ShowEmp.DG.CurrentRow.Index).Value
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
            ShowEmp.Dispose()
        End If
    End Sub

    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim ShowEmp As New FrmALE2
            tCode = T_Code.Text
            tName = T_Name.Text

            Dim result As Integer = ShowEmp.ShowDialog(Me)
            If result = DialogResult.OK Or result = DialogResult.Yes Then
                ' The picked code triggers the target lookup through T_Code_TextChanged.
                T_Code.Text = ShowEmp.DG.Item(1, ShowEmp.DG.CurrentRow.Index).Value
            End If
            ShowEmp.Dispose()
        End If
    End Sub

End Class
