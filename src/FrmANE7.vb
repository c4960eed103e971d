''' <summary>
''' Edits one record of the Emp_A table on a form. Fill_Card loads the row whose Number equals
''' NumRec into the controls, or blanks them and proposes a code from Read_CCode when no row
''' matches, then Majed sets which buttons are enabled. Saving goes through S_Save, which calls
''' Is_Older to check that the CCode is not held by another row, adds a row when NumRec is 0, and
''' then writes every field with Data_UpDate. The form-level Ok flag carries success out of S_Save
''' and Is_Older so the New and Exit handlers can decide whether to go on. NumRec is seeded from the
''' shared T_NumRec at load.
''' </summary>
Public Class FrmANE7
    Dim DS As New DataSet
    ''' <summary>
    ''' Number key of the record shown; 0 marks a new record that has no row yet.
    ''' </summary>
    Dim NumRec As Integer
    ''' <summary>
    ''' Code as last loaded or saved.
    ''' </summary>
    Dim LCode As String = ""
    ''' <summary>
    ''' Result flag written by S_Save and Is_Older and read by the New and Exit handlers.
    ''' </summary>
    Dim Ok As Boolean = False

    Private Sub Fill_Card()
        On Error Resume Next
        Me.Customer.Text = ""
        Me.Shift.Text = ""
        LCode = ""
        Me.Times.Text = ""
        Me.UserName.Text = ""
        Me.SDate.Value = Now.Date
        Me.CCode.Text = ""
        Me.LastDate.Value = Now.Date
        Note.Text = ""
        ' Cleared so the check after the query reflects only the read, not any error from
        ' resetting the controls under Resume Next.
        Err.Clear()
        Call Read_To_DataSet("SELECT * FROM [Emp_A] Where [Number] = " & NumRec, "Emp_A", DS)
        ' On a failed read the controls stay blank and Majed is skipped, so the button states are
        ' left as they were.
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("Emp_A").Rows.Count > 0 Then
            LCode = DS.Tables("Emp_A").Rows(0).Item("CCode").ToString
            Me.CCode.Text = DS.Tables("Emp_A").Rows(0).Item("CCode").ToString
            Me.Shift.Text = DS.Tables("Emp_A").Rows(0).Item("Shift").ToString
            Me.Customer.Text = DS.Tables("Emp_A").Rows(0).Item("Customer").ToString
            Me.SDate.Value = DS.Tables("Emp_A").Rows(0).Item("Date").ToString
            Me.LastDate.Value = DS.Tables("Emp_A").Rows(0).Item("LastDate").ToString
            ' Setting the dates above fires SDate_ValueChanged, which recomputes Times; this line
            ' runs afterwards, so the stored value wins. Val turns an empty field into 0.
            Me.Times.Text = Val(DS.Tables("Emp_A").Rows(0).Item("Times").ToString)
            Note.Text = DS.Tables("Emp_A").Rows(0).Item("Note").ToString
            UserName.Text = DS.Tables("Emp_A").Rows(0).Item("UserName").ToString
        Else
            Me.CCode.Text = Read_CCode("Emp_A")
        End If
        DS.Clear()
        Call Majed()
    End Sub

    Private Sub Majed()
        On Error Resume Next
        ' The edit window applies only when Users_CheckL(0) is False, editing is on and
        ' Users_Text03 is positive. With SDate on the 1st and Users_Text03 = 3, the deadline is
        ' the 3rd; on the 4th Now.Date is later, so editing is switched off.
        If Users_CheckL(0) = False And New_Edit(24) And Val(Users_Text03) > 0 Then
            Dim Times As Date
            Times = Me.SDate.Value
            Times = DateAdd("D", Val(Users_Text03) - 1, Times)
            If Now.Date > Times Then
                New_Edit(24) = False
            End If
        End If
        ' Save follows the edit flag and New follows the user's permission, so both are refreshed
        ' after each load and save.
        Me.CmdSave.Enabled = New_Edit(24)
        Me.CmdNew.Enabled = Users_EmpChk(23)
    End Sub

    Private Sub Is_Older()
        On Error Resume Next
        ' Only the first matching row is read. Ok is True when no row uses the code or that row is
        ' this record; for a new record NumRec is 0, so any match gives False.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] From [Emp_A] Where [CCode] = '" & Replace(CCode.Text, "'", "''") & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If Not GDR.HasRows Then
                Ok = True
            Else
                If GDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf GDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "Select [Number] From [Emp_A] Where [CCode] = '" & Replace(CCode.Text, "'", "''") & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If Not AccessDR.HasRows Then
                Ok = True
            Else
                If AccessDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf AccessDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "Select Number From Emp_A Where CCode = '" & Replace(CCode.Text, "'", "''") & "'"
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If Not MyDR.HasRows Then
                Ok = True
            Else
                If MyDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf MyDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            MyDR.Close()
        End If
        ' Any error in the lookup refuses the save. If DatabaseType matches none of the branches,
        ' Ok keeps its earlier value.
        If Err.Number <> 0 Then Ok = False
    End Sub

    Private Sub S_Save()
        On Error Resume Next
        ' Close_Net at the end is reached on every path, because no branch exits early.
        Call Open_Net()
        ' An empty code is filled before the duplicate check, so Is_Older always tests a real
        ' value.
        If Me.CCode.Text.Trim = "" Then
            Me.CCode.Text = Read_CCode("Emp_A")
        End If
        If Me.Customer.Text.Trim = "" Then
            MsgBox("Type path name !", MsgBoxStyle.Exclamation, STitle)
            Me.Customer.Focus()
            ' False keeps the New and Exit handlers from discarding the entry.
            Ok = False
        Else
            Call Is_Older()
            If Ok = True Then
                ' Cleared so the check below reports only errors from adding or updating the row.
                Err.Clear()
                If NumRec = 0 Then
                    ' A new record first gets an empty row, and its Number becomes NumRec so that
                    ' the update and later saves target that row.
                    NumRec = Add_Rec_Empty(7, "Emp_A")
                End If
                ' Text has its quotes doubled, dates use the S_Date format and Times is written
                ' unquoted as a number through Val.
                Call Data_UpDate("Emp_A", "[CCode] = '" & Replace(CCode.Text, "'", "''") & "', " & _
                                "[Shift] = '" & Replace(Shift.Text, "'", "''") & "', " & _
                                "[Customer] = '" & Replace(Customer.Text, "'", "''") & "', " & _
                                "[Date] = '" & Format(SDate.Value, S_Date) & "', " & _
                                "[LastDate] = '" & Format(LastDate.Value, S_Date) & "', " & _
                                "[Times] = " & Val(Me.Times.Text) & ", " & _
                                "[UserName] = '" & Replace(UserName.Text, "'", "''") & "', " & _
                                "[Note] = '" & Replace(Note.Text, "'", "''") & "'", " Where [Number] = " & NumRec)
                If Err.Number <> 0 Then
                    MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
                    Ok = False
                Else
                    Is_Save(24) = True
                    If LCode <> "" Then
                    End If
                    Me.CCode.Focus()
                    ' LCode now tracks the saved code, and Majed re-checks the edit window against
                    ' the saved start date.
                    LCode = Me.CCode.Text
                    Call Majed()
                End If
            Else
                MsgBox("Path code entry already exists, will be changed automatically, save again !", MsgBoxStyle.Exclamation, STitle)
                ' The user gets a fresh code and must save again; Ok False stops New or Exit from
                ' going on.
                CCode.Text = Read_CCode("Emp_A")
                Me.CCode.Focus()
                Ok = False
            End If
        End If
        Call Close_Net()
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles CmdNew.Click
        Dim T As Integer
        ' Preset to True so the form resets when no prompt is shown or the user answers No.
        Ok = True
        If Me.CmdSave.Enabled And Users_Check(0) = True Then
            T = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            ' MsgBox returns 2 for Cancel and 6 for Yes; No skips saving but still starts a new
            ' record.
            If T = 2 Then
                Exit Sub
            End If
            Me.Cursor = Cursors.WaitCursor
            If T = 6 Then
                Call S_Save()
            End If
        End If
        ' A failed save leaves the current entries in place.
        If Ok = True Then
            New_Edit(24) = True
            NumRec = 0
            Call Fill_Card()
            Me.CCode.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor
        Call S_Save()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles CmdExit.Click
        If Me.CmdSave.Enabled And Users_Check(3) = True Then
            ' The answer is kept in the shared T_NumRec, with the same Cancel and Yes codes as in
            ' CmdNew_Click.
            T_NumRec = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If T_NumRec = 2 Then
                Exit Sub
            Else
                Ok = True
                Me.Cursor = Cursors.WaitCursor
                If T_NumRec = 6 Then
                    Call S_Save()
                End If
                Me.Cursor = Cursors.Default
                ' The form closes only after a successful save or a No answer.
                If Ok = True Then
                    Me.Close()
                End If
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub FrmANE7_KeyDown(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Shortcut keys press a button by focusing it and sending Enter; F9 and F10 act only while
        ' their button is enabled.
        If e.KeyCode = Keys.Escape Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    Private Sub FrmANE7_Load(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles MyBase.Load
        Call Read_Text(Me.Note, "Emp_A", "Note")
        Call Read_Text(Me.Shift, "Emp_A", "Shift")
        Call Read_Text(Me.UserName, "Emp_A", "UserName")
        ' The shared T_NumRec picks the record to open; 0 opens a new one.
        NumRec = T_NumRec
        Call Fill_Card()
    End Sub

    Private Sub SDate_ValueChanged(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles SDate.ValueChanged, LastDate.ValueChanged
        ' Times holds the whole days between the dates; 1st to 10th gives 9, and it is negative
        ' when LastDate is earlier.
        Dim Ts As TimeSpan = Me.LastDate.Value - Me.SDate.Value
        Me.Times.Text = Ts.Days()
    End Sub

    Private Sub CCode_KeyDown(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown, _
    LastDate.KeyDown, SDate.KeyDown, Customer.KeyDown, UserName.KeyDown, Shift.KeyDown, Times.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter moves to the next control, as Tab would.
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub CCode_KeyPress(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CCode.KeyPress, Times.KeyPress
        ' Only backspace (8), minus (45) and the digits 48 to 57 get through; any other typed
        ' character is dropped.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub Customer_KeyPress(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
    Customer.KeyPress, UserName.KeyPress, Note.KeyPress, Shift.KeyPress

        ' Typed apostrophes are dropped in these free-text fields.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
End Class
