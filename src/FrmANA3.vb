' Provides a card form for creating, editing and browsing one salesperson, whose data spans an
' ACC_B row and an Employee row joined by the same code. FrmANA3_Load takes the current ACC_B
' Number from T_NumRec, fills the card with Fill_Card and builds an ordered list of record numbers
' for the navigation buttons. S_Save checks the code and name for clashes with Is_Older, creates
' empty rows for a new record, then writes both rows and carries a rename into other tables. The
' shared flags Ok and Oky1 carry the outcome of the checks and the save back to the New and Exit
' handlers, which act only when Ok is still True.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmANA3
    ''' <summary>
    ''' Shared DataSet that Fill_Card and FillDataSetAndView fill and then clear after each read, so
    ''' the next read of the same table starts with no leftover rows.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Ok reports whether the code check and the save went through; Oky1 reports whether the name
    ''' check did. Callers read Ok after S_Save returns.
    ''' </summary>
    Dim Ok, Oky1 As Boolean
    Dim SolM As New ListBox
    ''' <summary>
    ''' NumRec is the ACC_B Number on the card, where zero marks a record not yet saved; NumQ is the
    ''' Number of the matching Employee row.
    ''' </summary>
    Dim NumRec, NumQ As Long
    ''' <summary>
    ''' Code and name as last loaded or saved; S_Save compares LName with the new name to decide
    ''' whether the rename has to be carried into other tables.
    ''' </summary>
    Dim LCode, LName As String
    ''' <summary>
    ''' Hidden list holding the ACC_B Numbers in browse order; its selected index is the card's
    ''' position for the navigation buttons.
    ''' </summary>
    Dim Id_Number As New ListBox
    ''' <summary>
    ''' With MR True, E_JobType and E_Nationality are seeded from tCodeR first; these are the only
    ''' fields the reset below leaves alone, so a new card keeps them.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next

        If MR = True Then
            E_JobType.Text = tCodeR
            E_Nationality.Text = tCodeR
        End If

        Option1.Checked = True
        Option2.Checked = False

        SCode.Text = "" : SName.Text = ""
        LCode = "" : LName = "" : NumQ = 0
        Phone1.Text = ""
        E_Salary.Text = 0 : FRased.Text = 0
        Addr1.Text = ""
        SP.Checked = False : Addr6.Text = ""
        E_JoiningDate.Value = Now.Date : E_NameA.Text = ""
        E_LeavingDate.Value = Now.Date : E_NameE.Text = ""
        Note.Text = ""

        CodeR.Text = "" : NameR.Text = ""
        A_Shift.Text = "" : A_SDate.Text = ""
        A_Times.Text = "" : A_LastDate.Text = ""
        A_UserName.Text = "" : A_Note.Text = ""

        ' Err is cleared so the check below sees only a failure of this read; on a failure the
        ' card stays cleared.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM ACC_B Where [Number] = " & NumRec, "ACC_B", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("ACC_B").Rows.Count > 0 Then

            ' A Mos of 1 selects Option1 and any other value selects Option2, the same two values
            ' that S_Save writes back.
            If DS.Tables("ACC_B").Rows(0).Item("Mos").ToString = 1 Then
                Option1.Checked = True
                Option2.Checked = False
            Else
                Option1.Checked = False
                Option2.Checked = True
            End If

            LCode = DS.Tables("ACC_B").Rows(0).Item("Code").ToString
            LName = DS.Tables("ACC_B").Rows(0).Item("Name").ToString

            ' The Employee row is found by the ACC_B code rather than by its own Number, and NumQ
            ' keeps its Number so S_Save updates that row. If no row matches, Rows(0) raises an
            ' error and On Error Resume Next carries on with the next line.
            Read_To_DataSet("SELECT * FROM Employee Where [Code] = '" & SqlText(LCode) & "'", "Employee", DS)
            NumQ = DS.Tables("Employee").Rows(0).Item("Number").ToString

            SCode.Text = DS.Tables("ACC_B").Rows(0).Item("Code").ToString
            SName.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
            Phone1.Text = DS.Tables("ACC_B").Rows(0).Item("Phone1").ToString
            FRased.Text = DS.Tables("ACC_B").Rows(0).Item("FRased").ToString
            Addr1.Text = DS.Tables("ACC_B").Rows(0).Item("Addr1").ToString
            Addr6.Text = DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString
            CodeR.Text = DS.Tables("ACC_B").Rows(0).Item("CodeR").ToString
            Note.Text = DS.Tables("ACC_B").Rows(0).Item("Note").ToString
            SP.Checked = DS.Tables("ACC_B").Rows(0).Item("SP").ToString

            E_NameA.Text = DS.Tables("Employee").Rows(0).Item("NameA").ToString
            E_NameE.Text = DS.Tables("Employee").Rows(0).Item("NameE").ToString
            E_JobType.Text = DS.Tables("Employee").Rows(0).Item("JobType").ToString
            E_Salary.Text = DS.Tables("Employee").Rows(0).Item("Salary").ToString
            E_Nationality.Text = DS.Tables("Employee").Rows(0).Item("Nationality").ToString
            E_JoiningDate.Value = DS.Tables("Employee").Rows(0).Item("JoiningDate").ToString
            E_LeavingDate.Value = DS.Tables("Employee").Rows(0).Item("LeavingDate").ToString
            MyBase.Text = "بطاقة البائع / " & DS.Tables("ACC_B").Rows(0).Item("UserName").ToString & " - " & Format(CDate(DS.Tables("ACC_B").Rows(0).Item("LastDate").ToString), R_Date)
        Else
            ' No ACC_B row means a new record: the caption shows the current user and a fresh code
            ' is generated.
            MyBase.Text = "بطاقة البائع / " & Users_UserName & " - جديد"
            SCode.Text = Read_SCode("", "بائع", "", "", True, "ACC_B")
        End If
        DS.Clear()
        ' Majed runs after every fill, so the Save and New buttons always reflect the current
        ' permissions.
        Majed()
    End Sub
    ''' <summary>
    ''' Escapes a value before it is placed between single quotes in SQL. MySQL uses
    ''' MySqlHelper.EscapeString, and other databases double the quote, so O'Neil becomes O''Neil.
    ''' Nothing becomes an empty string.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        If DatabaseType = DBType.MySQL Then Return MySqlHelper.EscapeString(Value)
        Return Value.Replace("'", "''")
    End Function
    Private Sub Majed()

        CmdSave.Enabled = New_Edit(23)
        CmdNew.Enabled = Users_EmpChk(3)

    End Sub
    ''' <summary>
    ''' Sets Ok to False when the entered code is held by a different ACC_B row, and Oky1 to False
    ''' when the name is. A matching row whose Number equals NumRec is the card itself, so it does
    ''' not count. For example, with NumRec 5, a code found on Number 7 gives Ok = False. Only the
    ''' first row returned is read.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        Ok = True
        Oky1 = True
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] From [ACC_B] Where [Code] = '" & SqlText(SCode.Text) & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If Not GDR.HasRows Then
                Ok = True
            Else
                If GDR("Number") = NumRec Then
                    Ok = True
                ElseIf GDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "Select [Number] From [ACC_B] Where [Code] = '" & SqlText(SCode.Text) & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If Not AccessDR.HasRows Then
                Ok = True
            Else
                If AccessDR("Number") = NumRec Then
                    Ok = True
                ElseIf AccessDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "Select Number From ACC_B Where Code = '" & SqlText(SCode.Text) & "'"
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If Not MyDR.HasRows Then
                Ok = True
            Else
                If MyDR("Number") = NumRec Then
                    Ok = True
                ElseIf MyDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            MyDR.Close()
        End If
        ' The name is checked only when the code passed and a name was entered, so Oky1 stays True
        ' in every other case.
        If Ok = True And SName.Text <> "" Then

            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select [Number] From [ACC_B] Where [Name] = '" & SqlText(SName.Text) & "'"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                If Not GDR.HasRows Then
                    Oky1 = True
                Else
                    If GDR("Number") = NumRec Then
                        Oky1 = True
                    ElseIf GDR("Number") <> NumRec Then
                        Oky1 = False
                    End If
                End If
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select [Number] From [ACC_B] Where [Name] = '" & SqlText(SName.Text) & "'"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If Not AccessDR.HasRows Then
                    Oky1 = True
                Else
                    If AccessDR("Number") = NumRec Then
                        Oky1 = True
                    ElseIf AccessDR("Number") <> NumRec Then
                        Oky1 = False
                    End If
                End If
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Number From ACC_B Where Name = '" & SqlText(SName.Text) & "'"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If Not MyDR.HasRows Then
                    Oky1 = True
                Else
                    If MyDR("Number") = NumRec Then
                        Oky1 = True
                    ElseIf MyDR("Number") <> NumRec Then
                        Oky1 = False
                    End If
                End If
                MyDR.Close()
            End If
        End If

    End Sub
    ''' <summary>
    ''' The code is filled in automatically when blank, then the name and job type are required.
    ''' Every failing branch sets Ok to False so the caller does not go on to a new card or close
    ''' the form.
    ''' </summary>
    Private Sub S_Save()
        On Error Resume Next
        Open_Net()
        If SCode.Text.Trim = "" Then
            SCode.Text = Read_SCode("", "بائع", "", "", True, "ACC_B")
        End If
        If SName.Text.Trim = "" Then
            MsgBox("أدخل إسم البائع أولاً", MsgBoxStyle.Exclamation, STitle)
            SName.Focus()
            Ok = False
        ElseIf E_JobType.Text = "" Then
            MsgBox("أدخل فريق العمل أولاً", MsgBoxStyle.Exclamation, STitle)
            E_JobType.Focus()
            Ok = False
        Else
            Is_Older()
            Dim Mos As Byte
            If Ok = True And Oky1 = True Then
                ' A new record gets empty rows in ACC_B, Employee and ACC_Z first, and the updates
                ' below fill them. The ACC_Z row is tagged with the salesperson name.
                If NumRec = 0 Then
                    NumRec = Add_Rec_Empty(19, "ACC_B")
                    NumQ = Add_Rec_Empty(21, "Employee")
                    T_NumRec = Add_Rec_Empty(9, "ACC_Z")
                    Data_UpDate("ACC_Z", "[Ras] = '" & SqlText(SName.Text) & "'", " Where [Number] = " & T_NumRec)
                End If
                ' Option1 is stored as Mos 1 and Option2 as Mos 2, matching how Fill_Card reads
                ' the value back.
                If Option1.Checked = True Then
                    Mos = 1
                Else
                    Mos = 2
                End If
                Data_UpDate("ACC_B", "Allow = 1, Mos = " & Mos & ", [Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "', [CodeR] = '" & SqlText(CodeR.Text) & "', [NameR] = '" & SqlText(NameR.Text) & "', [KindR] = '" & SqlText(SName.Text) & "', [NoName] = " & Change_To_String(False) & ", [SNoName] = 'فرعي', [SNoNameE] = 'Part', [FRased] = " & Val(FRased.Text) & ", [Addr1] = '" & SqlText(Addr1.Text) & "', [Addr6] = '" & SqlText(Addr6.Text) & "', [Note] = '" & SqlText(Note.Text) & "', [Phone1] = '" & SqlText(Phone1.Text) & "', [SP] = " & Change_To_String(SP.Checked) & ", [UserName] = '" & SqlText(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
                ' The Employee row is written with Mos = 0, which is the filter FrmANA3_Load uses
                ' to fill the name and nationality lists.
                Data_UpDate("Employee", "[Mos] = 0, [Code] = '" & SqlText(SCode.Text) & "', [NameA] = '" & SqlText(E_NameA.Text) & "', [NameE] = '" & SqlText(E_NameE.Text) & "', [Salary] = " & Val(E_Salary.Text) & ", [JobType] = '" & SqlText(E_JobType.Text) & "', [Nationality] = '" & SqlText(E_Nationality.Text) & "', [JoiningDate] = '" & Format(E_JoiningDate.Value, S_Date) & "', [LeavingDate] = '" & Format(E_LeavingDate.Value, S_Date) & "', [UserName] = '" & SqlText(To_English(E_JobType.Text)) & "'", " Where [Number] = " & NumQ)
                Is_Save(23) = True
                ' On a rename of an existing record, rows in ACC_Z, ACC_A, ACC_K and Stock_F that
                ' still hold the old name are moved to the new one. A new record has an empty
                ' LName and skips this.
                If LName <> "" And LName <> SName.Text Then
                    Data_UpDate("ACC_Z", "[Ras] = '" & SqlText(SName.Text) & "'", " Where [Ras] = '" & SqlText(LName) & "'")
                    Data_UpDate("ACC_A", "[KindR] = '" & SqlText(SName.Text) & "'", " Where [KindR] = '" & SqlText(LName) & "'")
                    Data_UpDate("ACC_K", "[UserName] = '" & SqlText(SName.Text) & "'", " Where [UserName] = '" & SqlText(LName) & "'")
                    Data_UpDate("Stock_F", "[SalesMan] = '" & SqlText(SName.Text) & "'", " Where [SalesMan] = '" & SqlText(LName) & "'")
                End If
                SCode.Focus()
                ' The saved values become the new baseline, so a later rename is compared against
                ' this name.
                LCode = SCode.Text
                LName = SName.Text
                Majed()
            ElseIf Ok = False Then
                ' The code clash branch replaces the code with a generated one, and the user has
                ' to save again.
                MsgBox("رمز البائع المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد", MsgBoxStyle.Exclamation, STitle)
                SCode.Text = Read_SCode("", "بائع", "", "", True, "ACC_B")
                SCode.Focus()
                Ok = False
            ElseIf Oky1 = False Then
                MsgBox("إسم البائع المدخل موجود مسبقاً", MsgBoxStyle.Exclamation, STitle)
                SName.Focus()
                Ok = False
            End If
        End If
        Close_Net()
    End Sub
    ''' <summary>
    ''' Ok is set to True first so that a new card opens when no save is offered. T_NumRec is reused
    ''' to hold the answer to the message box.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click

        Ok = True
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub
            MyBase.Cursor = Cursors.WaitCursor
            If T_NumRec = MsgBoxResult.Yes Then S_Save()
        End If

        If Ok = True Then
            ' Setting NumRec to zero puts the card in new-record mode. Fill_Card(False) skips the
            ' tCodeR seeding, so the job type and nationality keep their current values.
            New_Edit(23) = True
            NumRec = 0
            Fill_Card(False)
            SCode.Focus()
        End If

        MyBase.Cursor = Cursors.Default
    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click

        MyBase.Cursor = Cursors.WaitCursor
        S_Save()
        MyBase.Cursor = Cursors.Default

    End Sub
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click

        ' Shows the save prompt only when saving is enabled and Users_Check(3) is True. After a
        ' Yes, the form closes only if S_Save left Ok True.
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            T_NumRec = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub
            Ok = True
            MyBase.Cursor = Cursors.WaitCursor
            If T_NumRec = MsgBoxResult.Yes Then S_Save()
            MyBase.Cursor = Cursors.Default
            If Ok = True Then MyBase.Close()
        Else
            MyBase.Close()
        End If

    End Sub
    ''' <summary>
    ''' Escape, F9 and F10 focus a button and send Enter, so they go through the same click
    ''' handlers, permission checks and Enabled states as a mouse click.
    ''' </summary>
    Private Sub FrmANA3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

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
    ''' <summary>
    ''' NumRec comes from T_NumRec, which is set before the form opens; zero opens a blank card.
    ''' </summary>
    Private Sub FrmANA3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Read_Stock(Addr1)
        Addr1.Items.Add("")
        NumRec = T_NumRec

        Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
        Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
        Read_Text_Where(E_Nationality, "Employee", "Nationality", " Where Mos = 0")
        Fill_Card(True)

        FillDataSetAndView()
        ShowPosition()
    End Sub
    ''' <summary>
    ''' Choosing a job type copies its text into E_Nationality.
    ''' </summary>
    Private Sub E_JobType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles E_JobType.SelectedIndexChanged
        E_Nationality.Text = E_JobType.Text
    End Sub
    ''' <summary>
    ''' The leaving date can be edited only while SP is checked.
    ''' </summary>
    Private Sub SP_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SP.CheckedChanged
        E_LeavingDate.Enabled = SP.Checked
    End Sub
    ''' <summary>
    ''' Looks up the Emp_A row whose CCode matches the entered code and shows its details. The
    ''' fields are cleared when the code is empty or not found. A local DataSet shadows the
    ''' form-level DS.
    ''' </summary>
    Private Sub CodeR_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CodeR.TextChanged
        On Error Resume Next
        If CodeR.Text <> "" Then
            Dim DS As New DataSet
            Read_To_DataSet("SELECT * FROM [Emp_A] Where [CCode] = '" & SqlText(CodeR.Text) & "'", "Emp_A", DS)
            If DS.Tables("Emp_A").Rows.Count > 0 Then
                NameR.Text = DS.Tables("Emp_A").Rows(0).Item("Customer").ToString
                A_Shift.Text = DS.Tables("Emp_A").Rows(0).Item("Shift").ToString
                A_SDate.Text = CDate(DS.Tables("Emp_A").Rows(0).Item("Date").ToString)
                A_LastDate.Text = CDate(DS.Tables("Emp_A").Rows(0).Item("LastDate").ToString)
                A_Times.Text = Val(DS.Tables("Emp_A").Rows(0).Item("Times").ToString)
                A_Note.Text = DS.Tables("Emp_A").Rows(0).Item("Note").ToString
                A_UserName.Text = DS.Tables("Emp_A").Rows(0).Item("UserName").ToString
            Else
                NameR.Text = "" : A_Shift.Text = "" : A_SDate.Text = ""
                A_Times.Text = "" : A_LastDate.Text = "" : A_UserName.Text = ""
                A_Note.Text = ""
            End If
            DS.Clear()
        Else
            NameR.Text = "" : A_Shift.Text = "" : A_SDate.Text = ""
            A_Times.Text = "" : A_LastDate.Text = "" : A_UserName.Text = ""
            A_Note.Text = ""
        End If
    End Sub
    Private Sub CodeR_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CodeR.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(21) = True Then
            Dim F1 As New FrmALA7
            tCode = CodeR.Text
            tName = NameR.Text
            Dim Res As DialogResult = F1.ShowDialog(Me)
            If Res = Windows.Forms.DialogResult.OK Or Res = Windows.Forms.DialogResult.Yes Then
                CodeR.Text = F1.DG.Item(1, F1.DG.CurrentRow.Index).Value
            End If
        End If


    End Sub
    Private Sub SCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, Phone1.KeyDown, Addr1.KeyDown, Addr6.KeyDown, E_Nationality.KeyDown, E_NameE.KeyDown, E_NameA.KeyDown, E_JobType.KeyDown, SP.KeyDown, E_LeavingDate.KeyDown, E_JoiningDate.KeyDown, FRased.KeyDown, E_Salary.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    ''' <summary>
    ''' Lets through only backspace (8), minus (45), period (46) and the digits 48 to 57, so typing
    ''' "a" is dropped while "-1.5" gets through.
    ''' </summary>
    Private Sub E_Salary_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles E_Salary.KeyPress, FRased.KeyPress
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Drops typed apostrophes in the free-text boxes; pasted text is still passed through SqlText
    ''' before saving.
    ''' </summary>
    Private Sub SCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress, SName.KeyPress, E_NameA.KeyPress, E_NameE.KeyPress, CodeR.KeyPress, Phone1.KeyPress, E_Nationality.KeyPress, Addr6.KeyPress, Note.KeyPress
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Loads the record numbers from GSearch(4), which defaults to all ACC_B rows with Allow = 1
    ''' ordered by code. The list index of NumRec is taken as the start position and stays 0 when
    ''' NumRec is not in the list. A new card hides the navigation panel.
    ''' </summary>
    Private Sub FillDataSetAndView()
        On Error Resume Next
        Dim I1 As Integer = 0
        If NumRec <> 0 Then
            Id_Number.Sorted = False
            If GSearch(4) = "" Then GSearch(4) = "SELECT Number FROM ACC_B Where Allow = 1 Order By Code"
            Read_To_DataSet(GSearch(4), "ACC_B", DS)

            For I As Integer = 0 To DS.Tables("ACC_B").Rows.Count - 1
                Id_Number.Items.Add(DS.Tables("ACC_B").Rows(I).Item("Number").ToString)

                If NumRec = DS.Tables("ACC_B").Rows(I).Item("Number").ToString Then I1 = I
            Next
            DS.Clear()
            Id_Number.SelectedIndex = I1
        Else
            FlowLayoutPanel1.Visible = False
        End If
    End Sub
    Private Sub ShowPosition()
        ' Shows a one-based position, so index 2 of 10 items reads "3  Of  10".
        SFindText.Text = Id_Number.SelectedIndex + 1 & "  Of  " & Id_Number.Items.Count
    End Sub
    ''' <summary>
    ''' Each move selects a list entry, reads its Number from Id_Number.Text into NumRec and reloads
    ''' the card with tCodeR seeding.
    ''' </summary>
    Private Sub MoveFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveFirst.Click
        Id_Number.SelectedIndex = 0
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub
    Private Sub MovePrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovePrevious.Click
        ' Previous and Next do nothing at the ends of the list; First and Last jump straight to
        ' index 0 or the last index.
        If Id_Number.SelectedIndex > 0 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex - 1
            ShowPosition()
            NumRec = Id_Number.Text
            Fill_Card(True)
        End If
    End Sub
    Private Sub MoveNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveNext.Click
        If Id_Number.SelectedIndex < Id_Number.Items.Count - 1 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex + 1
            ShowPosition()
            NumRec = Id_Number.Text
            Fill_Card(True)
        End If
    End Sub
    Private Sub MoveLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveLast.Click
        Id_Number.SelectedIndex = Id_Number.Items.Count - 1
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub
End Class
