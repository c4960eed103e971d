' Edits one Emp_A record at a time, chosen by its Number. Load reads the record number from
' T_NumRec, and Fill_Card loads that row into the controls, or prepares a fresh code when no row
' exists. S_Save checks the code against other rows through Is_Older, inserts an empty row when
' needed, and then writes every column. The shared Ok flag carries the outcome of validation and
' saving back to the New and Exit handlers, which only move on when it is True. Majed runs after
' each load and save to set which buttons are enabled.
Imports System.Data.SqlClient
Public Class FrmANA7

    Dim DS As New DataSet
    ''' <summary>
    ''' The Number of the record being edited; 0 means the record has not been saved yet, so S_Save
    ''' must create its row first.
    ''' </summary>
    Dim NumRec As Integer

    Dim LCode As String = ""
    ''' <summary>
    ''' Set by Is_Older and S_Save, and read by the New and Exit handlers to decide whether to
    ''' continue.
    ''' </summary>
    Dim Ok As Boolean = False
    Private Sub Fill_Card()
        On Error Resume Next
        Customer.Text = ""
        Shift.Text = ""
        LCode = ""
        Times.Text = ""
        UserName.Text = ""
        SDate.Value = Now.Date
        CCode.Text = ""
        LastDate.Value = Now.Date
        Note.Text = ""
        Err.Clear()
        ' The same DS is reused on every call, which is why it is cleared at the end.
        Read_To_DataSet("SELECT * FROM [Emp_A] Where [Number] = " & NumRec, "Emp_A", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("Emp_A").Rows.Count > 0 Then
            LCode = DS.Tables("Emp_A").Rows(0)("CCode").ToString
            CCode.Text = DS.Tables("Emp_A").Rows(0)("CCode").ToString
            Shift.Text = DS.Tables("Emp_A").Rows(0)("Shift").ToString
            Customer.Text = DS.Tables("Emp_A").Rows(0)("Customer").ToString
            ' Setting each date fires SDate_ValueChanged, which recomputes Times, but the stored
            ' Times assigned two lines later overrides that value.
            SDate.Value = CDate(DS.Tables("Emp_A").Rows(0)("Date").ToString)
            LastDate.Value = CDate(DS.Tables("Emp_A").Rows(0)("LastDate").ToString)
            Times.Text = Val(DS.Tables("Emp_A").Rows(0)("Times").ToString)
            Note.Text = DS.Tables("Emp_A").Rows(0)("Note").ToString
            UserName.Text = DS.Tables("Emp_A").Rows(0)("UserName").ToString
        Else
            ' No row exists for this Number, so a fresh code is proposed for the new record.
            CCode.Text = Read_CCode("Emp_A")
        End If
        DS.Clear()
        Majed()
    End Sub
    Private Sub Majed()
        On Error Resume Next
        ' Editing is switched off once the allowed number of days has passed since SDate. For
        ' example, with Users_Text03 = 3 and SDate on the 10th, the limit is the 12th, so on the
        ' 13th New_Edit(24) becomes False and CmdSave is disabled.
        If Users_CheckL(0) = False And New_Edit(24) = True And Val(Users_Text03) > 0 Then
            Dim Days As Date = DateAdd("D", Val(Users_Text03) - 1, SDate.Value)
            If Now.Date > Days Then New_Edit(24) = False
        End If
        CmdSave.Enabled = New_Edit(24)
        CmdNew.Enabled = Users_EmpChk(23)
    End Sub
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            ' Only the first row with this code is read. The code counts as free when no row has
            ' it or when that row is the current record.
            GSQLCmd.CommandText = "Select [Number] From [Emp_A] Where [CCode] = '" & Sql_Text(CCode.Text) & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows = False Then
                Ok = True
            ElseIf GDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf GDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "Select [Number] From [Emp_A] Where [CCode] = '" & Sql_Text(CCode.Text) & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows = False Then
                Ok = True
            ElseIf AccessDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf AccessDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "Select Number From Emp_A Where CCode = '" & Sql_Text(CCode.Text) & "'"
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows = False Then
                Ok = True
            ElseIf MyDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf MyDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            MyDR.Close()
        End If
        ' Any database error marks the code as not usable, so the save does not go ahead.
        If Err.Number <> 0 Then Ok = False
    End Sub
    Private Function Sql_Text(ByVal Value As String) As String
        Sql_Text = Value
        ' On MySQL, backslashes are doubled before quotes, so a\'b becomes a\\''b. On the other
        ' backends only quotes are doubled, so O'Neil becomes O''Neil.
        If DatabaseType = DBType.MySQL Then Sql_Text = Sql_Text.Replace("\", "\\")
        Sql_Text = Sql_Text.Replace("'", "''")
    End Function
    Private Sub S_Save()
        On Error Resume Next
        ' Open_Net is paired with Close_Net on every exit path below.
        Open_Net()
        If CCode.Text.Trim = "" Then CCode.Text = Read_CCode("Emp_A")
        If Customer.Text.Trim = "" Then
            MsgBox("أدخل إسم المسار أولاً", MsgBoxStyle.Exclamation, STitle)
            Customer.Focus()
            Ok = False
            Close_Net()
            Exit Sub
        Else
            Is_Older()
        End If
        If Ok = True Then
            ' A new record first gets an empty row and its Number from Add_Rec_Empty, and the
            ' UPDATE below then fills it.
            If NumRec = 0 Then NumRec = Add_Rec_Empty(7, "Emp_A")
            Err.Clear()
            Data_UpDate("Emp_A", "[CCode] = '" & Sql_Text(CCode.Text) & "', " & _
                                 "[Shift] = '" & Sql_Text(Shift.Text) & "', " & _
                                 "[Customer] = '" & Sql_Text(Customer.Text) & "', " & _
                                 "[Date] = '" & Format(SDate.Value, S_Date) & "', " & _
                                 "[LastDate] = '" & Format(LastDate.Value, S_Date) & "', " & _
                                 "[Times] = " & Val(Times.Text) & ", " & _
                                 "[UserName] = '" & Sql_Text(UserName.Text) & "', " & _
                                 "[Note] = '" & Sql_Text(Note.Text) & "'", _
                                 " Where [Number] = " & NumRec)
            If Err.Number <> 0 Then
                MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
                Ok = False
                Close_Net()
                Exit Sub
            End If
            Is_Save(24) = True
            CCode.Focus()
            LCode = CCode.Text
            Majed()
        Else
            ' The code belongs to another record, so a new code replaces it and Ok stays False,
            ' which stops callers from clearing or closing the form.
            MsgBox("رمز المسار المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد", MsgBoxStyle.Exclamation, STitle)
            CCode.Text = Read_CCode("Emp_A")
            CCode.Focus()
            Ok = False
        End If
        Close_Net()
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Starts as True, so the form is cleared when no save prompt is shown or when the user
        ' answers No.
        Ok = True
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            Dim Msg As Integer = MsgBox(LMessage(18), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            ' Cancel leaves the current record and the cursor unchanged.
            If Msg = vbCancel Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If Msg = vbYes Then S_Save()
        End If
        If Ok = True Then
            New_Edit(24) = True
            NumRec = 0
            Fill_Card()
            CCode.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor
        S_Save()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            ' The MsgBox answer is stored in T_NumRec, the same variable Load reads to choose the
            ' record.
            T_NumRec = MsgBox(LMessage(17), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            If T_NumRec = vbCancel Then Exit Sub
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = vbYes Then S_Save()
            Me.Cursor = Cursors.Default
            ' The form only closes when the save succeeded, or when no save was attempted.
            If Ok = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    Private Sub FrmANA7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' The shortcut keys press buttons by focusing them and sending Enter, so they follow the
        ' same path as a mouse click.
        If e.KeyCode = Keys.Escape Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    Private Sub FrmANA7_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Read_Text(Note, "Emp_A", "Note")
        Read_Text(Shift, "Emp_A", "Shift")
        Read_Text(UserName, "Emp_A", "UserName")
        ' With T_NumRec = 0, Fill_Card finds no row and the form opens as a new record.
        NumRec = T_NumRec
        Fill_Card()
    End Sub

    Private Sub SDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SDate.ValueChanged, LastDate.ValueChanged
        Dim Days As TimeSpan = (LastDate.Value - SDate.Value)
        ' Whole days between the two dates, truncated toward zero. For example, the 1st to the 5th
        ' gives 4, and it is negative when LastDate is before SDate.
        Times.Text = Days.Days
    End Sub

    Private Sub CCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown, LastDate.KeyDown, SDate.KeyDown, Times.KeyDown, Shift.KeyDown, Customer.KeyDown, UserName.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    Private Sub CCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CCode.KeyPress, Times.KeyPress
        ' Allows only Backspace (8), the minus sign (45) and the digits 0 to 9 (48 to 57).
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub Customer_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Customer.KeyPress, UserName.KeyPress, Shift.KeyPress, Note.KeyPress
        ' Typed apostrophes are rejected. Text that still contains quotes is escaped by Sql_Text
        ' when saved.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
End Class
