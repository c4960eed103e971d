''' <summary>
''' Renames an account code everywhere it is referenced: the user enters a source code in F_Code and
''' a target code in T_Code, and each is looked up in ACC_A among rows with Mos = 1 to show its name
''' and numeric Number. The two TextChanged handlers share the DataSet DS and the fields FNumCode
''' and TNumCode, and each enables CmdOk only when its own lookup succeeds and the other side
''' already holds a nonzero number, so the codes can be entered in either order. After confirmation,
''' CmdOk_Click rewrites each code slot equal to the source code across the ACC, Emp and Stock
''' tables with the target's number, code and name. F4 in either code box opens a picker dialog
''' whose chosen code is written back into the box.
''' </summary>
Public Class FrmZAA8

    ''' <summary>
    ''' Holds one ACC_A table reused by both lookups, cleared after each read so the next lookup
    ''' sees only its own rows.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Number of the matched source account, or 0 when no active ACC_A row matched; 0 keeps CmdOk
    ''' disabled.
    ''' </summary>
    Dim FNumCode As Integer
    Dim TNumCode As Integer
    Private Sub FrmZAA8_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TNumCode = 0
        F_Name.Text = ""
        FNumCode = 0
        T_Name.Text = ""
    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value such as O'Neil becomes O''Neil and stays inside its quoted
    ''' SQL literal.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        ' A statement that fails stops the remaining updates and reports the error instead of the
        ' success message.
        On Error GoTo UpdateFailed

        ' Answering No skips every update and reaches Exit Sub with nothing changed.
        If MsgBox(LMessage(35), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then

            Cursor = Cursors.WaitCursor

            ' Each call sets the numeric code, code and name in rows whose code column equals the
            ' source code; TNumCode is concatenated unquoted as a number.
            Data_UpDate("ACC_D", "[NumCodeD] = " & TNumCode & ", [CodeD] = '" & SqlText(T_Code.Text) & "', [NameD] = '" & SqlText(T_Name.Text) & "'", " Where [CodeD] = '" & SqlText(F_Code.Text) & "'")
            Data_UpDate("ACC_E", "[NumCode] = " & TNumCode & ", [Code] = '" & SqlText(T_Code.Text) & "', [Name] = '" & SqlText(T_Name.Text) & "'", " Where [Code] = '" & SqlText(F_Code.Text) & "'")

            ' ACC_K has three code slots, each updated by its own statement, so a row holding the
            ' source code in slot 2 only has slot 2 rewritten.
            Data_UpDate("ACC_K", "[NumCode1] = " & TNumCode & ", [Code1] = '" & SqlText(T_Code.Text) & "', [Name1] = '" & SqlText(T_Name.Text) & "'", " Where [Code1] = '" & SqlText(F_Code.Text) & "'")
            Data_UpDate("ACC_K", "[NumCode2] = " & TNumCode & ", [Code2] = '" & SqlText(T_Code.Text) & "', [Name2] = '" & SqlText(T_Name.Text) & "'", " Where [Code2] = '" & SqlText(F_Code.Text) & "'")
            Data_UpDate("ACC_K", "[NumCode3] = " & TNumCode & ", [Code3] = '" & SqlText(T_Code.Text) & "', [Name3] = '" & SqlText(T_Name.Text) & "'", " Where [Code3] = '" & SqlText(F_Code.Text) & "'")

            Data_UpDate("ACC_S", "[NumCode1] = " & TNumCode & ", [Code1] = '" & SqlText(T_Code.Text) & "', [Name1] = '" & SqlText(T_Name.Text) & "'", " Where [Code1] = '" & SqlText(F_Code.Text) & "'")
            Data_UpDate("ACC_S", "[NumCode2] = " & TNumCode & ", [Code2] = '" & SqlText(T_Code.Text) & "', [Name2] = '" & SqlText(T_Name.Text) & "'", " Where [Code2] = '" & SqlText(F_Code.Text) & "'")

            Data_UpDate("Emp_B", "[NumCode1] = " & TNumCode & ", [Code1] = '" & SqlText(T_Code.Text) & "', [Name1] = '" & SqlText(T_Name.Text) & "'", " Where [Code1] = '" & SqlText(F_Code.Text) & "'")
            Data_UpDate("Emp_B", "[NumCode2] = " & TNumCode & ", [Code2] = '" & SqlText(T_Code.Text) & "', [Name2] = '" & SqlText(T_Name.Text) & "'", " Where [Code2] = '" & SqlText(F_Code.Text) & "'")
            Data_UpDate("Emp_B", "[NumCode3] = " & TNumCode & ", [Code3] = '" & SqlText(T_Code.Text) & "', [Name3] = '" & SqlText(T_Name.Text) & "'", " Where [Code3] = '" & SqlText(F_Code.Text) & "'")

            ' Stock_D carries only a code column, so no number or name is written there.
            Data_UpDate("Stock_D", "[CodeA] = '" & SqlText(T_Code.Text) & "'", " Where [CodeA] = '" & SqlText(F_Code.Text) & "'")

            Data_UpDate("Stock_F", "[NumCode] = " & TNumCode & ", [Code] = '" & SqlText(T_Code.Text) & "', [Name] = '" & SqlText(T_Name.Text) & "'", " Where [Code] = '" & SqlText(F_Code.Text) & "'")

            ' Stock_J gets the number and code but no name.
            Data_UpDate("Stock_J", "[NumCode] = " & TNumCode & ", [Code] = '" & SqlText(T_Code.Text) & "'", " Where [Code] = '" & SqlText(F_Code.Text) & "'")

            Data_UpDate("Stock_L", "[NumCode] = " & TNumCode & ", [Code] = '" & SqlText(T_Code.Text) & "', [Name] = '" & SqlText(T_Name.Text) & "'", " Where [Code] = '" & SqlText(F_Code.Text) & "'")

            Cursor = Cursors.Default
            MessageBox.Show("تمت عملية النقل بنجاح ، قم بإعادة ترتيب الأرصدة", STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

            Me.Close()
        End If

        Exit Sub
UpdateFailed:
        Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    Private Sub F_Code_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F_Code.TextChanged
        ' Any error in the lookup continues with the next statement instead of raising.
        On Error Resume Next
        If F_Code.Text <> "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlText(F_Code.Text) & "' And [Mos] = 1", "ACC_A", DS)
            ' For example, a source code matching an active row with Number 57 sets FNumCode to
            ' 57, and CmdOk turns on only if TNumCode is already nonzero; a matched Number of 0
            ' behaves like no match.
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                F_Name.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
                FNumCode = Val(DS.Tables("ACC_A").Rows(0).Item("Number").ToString)
                If TNumCode <> 0 Then CmdOk.Enabled = True
            Else
                F_Name.Text = ""
                FNumCode = 0
                CmdOk.Enabled = False
            End If
            ' Clearing the shared table keeps stale rows from being read by the next lookup on
            ' either box.
            DS.Tables("ACC_A").Clear()
        Else
            F_Name.Text = ""
            FNumCode = 0
            CmdOk.Enabled = False
        End If
    End Sub

    Private Sub T_Code_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles T_Code.TextChanged
        On Error Resume Next
        ' Mirrors the source lookup, filling T_Name and TNumCode, whose value is written into
        ' every updated row.
        If T_Code.Text <> "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlText(T_Code.Text) & "' And [Mos] = 1", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                T_Name.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
                TNumCode = Val(DS.Tables("ACC_A").Rows(0).Item("Number").ToString)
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

        ' The picker opens only for F4 when Users_EmpChk(11) is True.
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) = True Then
            Dim F1 As New FrmALA2
            Dim X As Integer
            ' Sets the shared tCode and tName to the box's current values before the dialog opens.
            tCode = F_Code.Text
            tName = F_Name.Text
            X = F1.ShowDialog(Me)
            If X = Windows.Forms.DialogResult.OK Or X = Windows.Forms.DialogResult.Yes Then
                ' Writes column 1 of the picker's current row into F_Code, which, when the text
                ' changes, runs the lookup in F_Code_TextChanged.
                F_Code.Text = F1.DG.Item(1, F1.DG.CurrentRow.Index).Value
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
            F1.Dispose()
        End If

    End Sub

    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown

        On Error Resume Next

        If e.KeyCode = Keys.F4 And Users_EmpChk(11) = True Then
            Dim F1 As New FrmALA2
            Dim X As Integer
            ' Same flow as the source box, filling T_Code and so triggering the target lookup.
            tCode = T_Code.Text
            tName = T_Name.Text
            X = F1.ShowDialog(Me)
            If X = Windows.Forms.DialogResult.OK Or X = Windows.Forms.DialogResult.Yes Then
                T_Code.Text = F1.DG.Item(1, F1.DG.CurrentRow.Index).Value
            End If
            F1.Dispose()
        End If

    End Sub

End Class
