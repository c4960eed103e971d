''' <summary>
''' Edits one salesman, whose data lives in two tables: an ACC_B account row found by its Number and
''' an Employee row matched to it by code. Load takes the record number from T_NumRec, fills the
''' combo lists, shows the record through Fill_Card, then builds the ordered list of ACC_B numbers
''' in Id_Number that the four move buttons step through. Saving runs S_Save, which checks the code
''' and name with Is_Older, calls Add_Rec_Empty for a new record, writes both rows, and on a rename
''' copies the new name into ACC_Z, ACC_A, ACC_K and Stock_F. NumRec, NumQ, LCode, LName and the Ok
''' flags carry state between these steps and the New and Exit buttons.
''' </summary>
Public Class FrmANE3
    ''' <summary>
    ''' Shared by Fill_Card and FillDataSetAndView, and cleared after each use so the next read
    ''' starts with empty tables.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Result of the code check in Is_Older, also set False when a save is refused; CmdNew and
    ''' CmdExit only carry on when it is still True after S_Save.
    ''' </summary>
    Dim Ok As Boolean
    ''' <summary>
    ''' Result of the name check in Is_Older; it is only tested when Ok is True.
    ''' </summary>
    Dim Oky1 As Boolean
    Dim SolM As New ListBox
    ''' <summary>
    ''' NumRec is the ACC_B Number of the shown record, with 0 meaning a new record; NumQ is the
    ''' Number of the matching Employee row.
    ''' </summary>
    Dim NumRec, NumQ As Long
    ''' <summary>
    ''' Code and name as last loaded or saved; S_Save compares LName with the current name to detect
    ''' a rename.
    ''' </summary>
    Dim LCode, LName As String
    ''' <summary>
    ''' Never displayed; holds ACC_B Number values in query order so its SelectedIndex acts as the
    ''' record position.
    ''' </summary>
    Dim Id_Number As New ListBox

#Region "Card Form"
    ''' <summary>
    ''' MR True presets team and nationality from tCodeR; with False those two boxes keep their
    ''' current text, because the reset below does not clear them.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        If MR = True Then E_UserName.Text = tCodeR : E_Nationality.Text = tCodeR
        Option1.Checked = True
        Option2.Checked = False

        ' Clears every field first, so if a read fails or finds no row the form shows a blank card
        ' instead of the previous record.
        SCode.Text = "" : SName.Text = "" : LCode = "" : LName = "" : NumQ = 0
        Phone1.Text = "" : E_Salary.Text = 0 : FRased.Text = 0
        Addr1.Text = ""
        SP.Checked = False : Addr6.Text = ""

        E_JoiningDate.Value = Now.Date : E_NameA.Text = ""
        E_LeavingDate.Value = Now.Date : E_NameE.Text = ""
        Note.Text = ""

        CodeR.Text = "" : NameR.Text = "" : A_Shift.Text = ""
        A_SDate.Text = "" : A_Times.Text = "" : A_LastDate.Text = ""
        A_UserName.Text = "" : A_Note.Text = ""

        ' Err is cleared just before the read so that, under On Error Resume Next, Err.Number
        ' reflects only this query.
        Err.Clear()
        Call Read_To_DataSet("SELECT * FROM ACC_B Where " & "[Number] = " & NumRec, "ACC_B", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("ACC_B").Rows.Count > 0 Then
            ' Mos 1 selects Option1 and any other value selects Option2, matching the 1 or 2 that
            ' S_Save writes.
            If DS.Tables("ACC_B").Rows(0)("Mos").ToString = 1 Then
                Option1.Checked = True
                Option2.Checked = False
            Else
                Option1.Checked = False
                Option2.Checked = True
            End If

            LCode = DS.Tables("ACC_B").Rows(0)("Code").ToString
            LName = DS.Tables("ACC_B").Rows(0)("Name").ToString
            ' The Employee row is found by the account code, not by number; if none exists, the
            ' reads from it fail quietly and NumQ stays 0.
            Read_To_DataSet("SELECT * FROM Employee Where " & "[Code] = '" & Replace(LCode, "'", "''") & "'", "Employee", DS)
            NumQ = CLng(DS.Tables("Employee").Rows(0)("Number").ToString)

            SCode.Text = DS.Tables("ACC_B").Rows(0)("Code").ToString
            SName.Text = DS.Tables("ACC_B").Rows(0)("Name").ToString

            Phone1.Text = DS.Tables("ACC_B").Rows(0)("Phone1").ToString
            FRased.Text = DS.Tables("ACC_B").Rows(0)("FRased").ToString

            Addr1.Text = DS.Tables("ACC_B").Rows(0)("Addr1").ToString
            Addr6.Text = DS.Tables("ACC_B").Rows(0)("Addr6").ToString

            CodeR.Text = DS.Tables("ACC_B").Rows(0)("CodeR").ToString
            Note.Text = DS.Tables("ACC_B").Rows(0)("Note").ToString
            ' SP is stored through Change_To_String and read back here as text converted by CBool.
            SP.Checked = CBool(DS.Tables("ACC_B").Rows(0)("SP").ToString)

            E_NameA.Text = DS.Tables("Employee").Rows(0)("NameA").ToString
            E_NameE.Text = DS.Tables("Employee").Rows(0)("NameE").ToString

            E_UserName.Text = DS.Tables("Employee").Rows(0)("UserName").ToString
            E_Salary.Text = DS.Tables("Employee").Rows(0)("Salary").ToString
            E_Nationality.Text = DS.Tables("Employee").Rows(0)("Nationality").ToString
            E_JoiningDate.Value = CDate(DS.Tables("Employee").Rows(0)("JoiningDate").ToString)
            E_LeavingDate.Value = CDate(DS.Tables("Employee").Rows(0)("LeavingDate").ToString)

            ' The title shows who last saved the row and its LastDate in R_Date format, both
            ' written by S_Save.
            Me.Text = "Salesman Card / " & DS.Tables("ACC_B").Rows(0)("UserName").ToString & " - " & Format(CDate(DS.Tables("ACC_B").Rows(0)("LastDate").ToString), R_Date)
        Else
            ' No ACC_B row for NumRec, so the card is treated as new and Read_SCode proposes a
            ' code.
            Me.Text = "Salesman Card / " & Users_UserName & " - New"
            SCode.Text = Read_SCode("", "بائع", "", "", True, "ACC_B")
        End If
        ' Empties both ACC_B and Employee tables so the next Fill_Card or navigation read does not
        ' see these rows.
        DS.Clear()
        Majed()
    End Sub
    ''' <summary>
    ''' Refreshes the Save and New buttons from permissions; called after every fill and after a
    ''' successful save.
    ''' </summary>
    Private Sub Majed()
        CmdSave.Enabled = New_Edit(23)
        CmdNew.Enabled = Users_EmpChk(3)
    End Sub
    ''' <summary>
    ''' Sets Ok False when another ACC_B row already uses the code in SCode, and Oky1 False when
    ''' another uses the name; a row whose Number equals NumRec is the same record and passes.
    ''' Example: editing record 7, a code held by 7 gives Ok True, one held by 12 gives Ok False.
    ''' Only the first matching row is read, and each database type runs the same logic on its own
    ''' reader.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        ' Both start True, so a database type outside the three branches passes the check.
        Ok = True : Oky1 = True
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] From [ACC_B] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows = False Then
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
            AccessCmd.CommandText = "Select [Number] From [ACC_B] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows = False Then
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
            MySQLCmd.CommandText = "Select Number From ACC_B Where Code = '" & Replace(SCode.Text, "'", "''") & "'"
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows = False Then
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
        '************************* SName
        If Ok = True And SName.Text <> "" Then
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select [Number] From [ACC_B] Where [Name] = '" & Replace(SName.Text, "'", "''") & "'"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                If GDR.HasRows = False Then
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
                AccessCmd.CommandText = "Select [Number] From [ACC_B] Where [Name] = '" & Replace(SName.Text, "'", "''") & "'"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows = False Then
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
                MySQLCmd.CommandText = "Select Number From ACC_B Where Name = '" & Replace(SName.Text, "'", "''") & "'"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows = False Then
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
    ''' Open_Net and Close_Net bracket the whole save, and every exit path reaches Close_Net because
    ''' the branches fall through rather than return.
    ''' </summary>
    Private Sub S_Save()
        On Error Resume Next
        Call Open_Net()
        Dim TNo As Byte
        ' A blank code is replaced by a generated one before validation, so only the name and team
        ' are required.
        If SCode.Text.Trim = "" Then SCode.Text = Read_SCode("", "بائع", "", "", True, "ACC_B")
        ' Setting Ok False here stops CmdNew and CmdExit from clearing or closing the form after a
        ' failed save.
        If SName.Text.Trim = "" Then
            MsgBox("Type salesman name !", vbExclamation, Stitle) : SName.Focus() : Ok = False
        ElseIf E_UserName.Text = "" Then
            MsgBox("Type the team !", vbExclamation, Stitle) : E_UserName.Focus() : Ok = False
        Else
            Call Is_Older()
            If Ok = True And Oky1 = True Then
                ' A new record gets empty rows in ACC_B, Employee and ACC_Z first; the updates
                ' below then fill them by Number, and the ACC_Z row only receives the name in Ras.
                If NumRec = 0 Then
                    NumRec = Add_Rec_Empty(19, "ACC_B")
                    NumQ = Add_Rec_Empty(21, "Employee")
                    T_NumRec = CInt(Add_Rec_Empty(9, "ACC_Z"))
                    Data_UpDate("ACC_Z", "[Ras] = '" & Replace(SName.Text, "'", "''") & "'", " Where [Number] = " & T_NumRec)
                End If

                ' 1 or 2 from the option buttons, read back by Fill_Card through the Mos column.
                If Option1.Checked = True Then TNo = 1 Else TNo = 2
                ' Allow = 1 makes the row appear in the default navigation query; UserName and
                ' LastDate record the logged-in user and today's date for the title shown by
                ' Fill_Card.
                Data_UpDate("ACC_B", _
                                "Allow = 1, " & _
                                "Mos = " & TNo & ", " & _
                                "[Code] = '" & Replace(SCode.Text, "'", "''") & "', " & _
                                "[Name] = '" & Replace(SName.Text, "'", "''") & "', " & _
                                "[CodeR] = '" & Replace(CodeR.Text, "'", "''") & "', " & _
                                "[NameR] = '" & Replace(NameR.Text, "'", "''") & "', " & _
                                "[KindR] = '" & Replace(SName.Text, "'", "''") & "', " & _
                                "[NoName] = " & Change_To_String(False) & ", " & _
                                "[SNoName] = '" & "فرعي" & "', " & _
                                "[SNoNameE] = '" & "Part" & "', " & _
                                "[FRased] = " & Val(FRased.Text) & ", " & _
                                "[Addr1] = '" & Replace(Addr1.Text, "'", "''") & "', " & _
                                "[Addr6] = '" & Replace(Addr6.Text, "'", "''") & "', " & _
                                "[Note] = '" & Replace(Note.Text, "'", "''") & "', " & _
                                "[Phone1] = '" & Replace(Phone1.Text, "'", "''") & "', " & _
                                "[SP] = " & Change_To_String(SP.Checked) & ", " & _
                                "[UserName] = '" & Users_UserName & "', " & _
                                "[LastDate] = '" & Format(Now.Date, S_Date) & "'", _
                                " Where " & "[Number] = " & NumRec)

                '****************************************************************************
                '*********************** Employee *******************************************
                Data_UpDate("Employee", "[Mos] = 0, " & _
                            "[Code] = '" & Replace(SCode.Text, "'", "''") & "', " & _
                            "[NameA] = '" & Replace(E_NameA.Text, "'", "''") & "', " & _
                            "[NameE] = '" & Replace(E_NameE.Text, "'", "''") & "', " & _
                            "[Salary] = " & Val(E_Salary.Text) & ", " & _
                            "[JobType] = '" & To_Arabic(E_UserName.Text) & "', " & _
                            "[Nationality] = '" & Replace(E_Nationality.Text, "'", "''") & "', " & _
                            "[JoiningDate] = '" & Format(E_JoiningDate.Value, S_Date) & "', " & _
                            "[LeavingDate] = '" & Format(E_LeavingDate.Value, S_Date) & "', " & _
                            "[UserName] = '" & Replace(E_UserName.Text, "'", "''") & "'", _
                         " Where [Number] = " & NumQ)
                '****************************************************************************
                Is_Save(23) = True
                ' Runs only for an existing record whose name changed; new records have LName
                ' empty. Example: LName "A" and SName "B" turn every "A" in ACC_Z.Ras,
                ' ACC_A.KindR, ACC_K.UserName and Stock_F.SalesMan into "B".
                If LName <> "" And LName <> SName.Text Then
                    Data_UpDate("ACC_Z", "[Ras] = '" & Replace(SName.Text, "'", "''") & "'", " Where [Ras] = '" & Replace(LName, "'", "''") & "'")
                    Data_UpDate("ACC_A", "[KindR] = '" & Replace(SName.Text, "'", "''") & "'", " Where [KindR] = '" & Replace(LName, "'", "''") & "'")
                    Data_UpDate("ACC_K", "[UserName] = '" & Replace(SName.Text, "'", "''") & "'", " Where [UserName] = '" & Replace(LName, "'", "''") & "'")
                    Data_UpDate("Stock_F", "[SalesMan] = '" & Replace(SName.Text, "'", "''") & "'", " Where [SalesMan] = '" & Replace(LName, "'", "''") & "'")
                End If
                ' Updating LCode and LName means a second save of the same card does not repeat
                ' the rename.
                SCode.Focus() : LCode = SCode.Text : LName = SName.Text
                Call Majed()
            ElseIf Ok = False Then
                ' A code clash takes precedence over a name clash; a fresh code is proposed and Ok
                ' stays False, so the user must press Save again.
                MsgBox("Salesman code entry already exists, will be changed automatically, save again !", vbExclamation, Stitle)
                SCode.Text = Read_SCode("", "بائع", "", "", True, "ACC_B")
                SCode.Focus() : Ok = False
            ElseIf Oky1 = False Then
                MsgBox("Salesman name entry already exists !", vbExclamation, Stitle)
                SName.Focus() : Ok = False
            End If
        End If
        Call Close_Net()
    End Sub
    ''' <summary>
    ''' Ok starts True so that, when no save prompt is shown, the card is always cleared.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            ' The answer is kept in the global T_NumRec; Cancel aborts, Yes saves first, and any
            ' other answer discards the edits.
            T_NumRec = MsgBox(LMessage(18), vbQuestion + vbOKCancel + vbAbortRetryIgnore, Stitle)
            If T_NumRec = vbCancel Then Exit Sub
            Cursor = Cursors.WaitCursor
            If T_NumRec = vbYes Then Call S_Save()
        End If
        ' Only after a save that did not fail: NumRec 0 marks the card as new, and
        ' Fill_Card(False) keeps the team and nationality just used.
        If Ok = True Then New_Edit(23) = True : NumRec = 0 : Call Fill_Card(False) : SCode.Focus()
        Cursor = Cursors.Default
    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Cursor = Cursors.WaitCursor
        Call S_Save()
        Cursor = Cursors.Default
    End Sub
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' Same prompt as New; the form closes without asking when Save is disabled or
        ' Users_Check(3) is False.
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            T_NumRec = MsgBox(LMessage(17), vbQuestion + vbOKCancel + vbAbortRetryIgnore, Stitle)
            If T_NumRec = vbCancel Then Exit Sub
            Ok = True
            Cursor = Cursors.WaitCursor
            If T_NumRec = vbYes Then Call S_Save()
            Cursor = Cursors.Default
            If Ok = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    Private Sub FrmANE3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' KeyPreview lets the form see these keys before the focused control does.
        If e.KeyCode = Keys.Escape Then
            ' Focusing a button and sending Enter presses it, so the keys go through the same
            ' handlers and checks as a mouse click.
            Me.CmdExit.Focus() : System.Windows.Forms.SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And Me.CmdNew.Enabled = True Then
            Me.CmdNew.Focus() : System.Windows.Forms.SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And Me.CmdSave.Enabled = True Then
            Me.CmdSave.Focus() : System.Windows.Forms.SendKeys.Send("{Enter}")
        End If
    End Sub
    Private Sub FrmANE3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The empty item added after Read_Stock lets Addr1 be set back to blank.
        Call Read_Stock(Addr1) : Addr1.Items.Add("")
        ' T_NumRec is set before the form opens; 0 opens a blank new card.
        NumRec = T_NumRec
        ' Lists come from Employee rows with Mos = 0, the value S_Save writes for salesmen.
        Call Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
        Call Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
        Call Read_Text_Where(E_Nationality, "Employee", "Nationality", " Where Mos = 0")
        ' Fill_Card runs before the list is built, and ShowPosition last because it reads the
        ' index set by FillDataSetAndView.
        Call Fill_Card(True)
        Call FillDataSetAndView()
        Call ShowPosition()
    End Sub
    Private Sub E_UserName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles E_UserName.SelectedIndexChanged
        ' Choosing a team copies it into the nationality box, the same preset Fill_Card(True)
        ' applies from tCodeR.
        E_Nationality.Text = E_UserName.Text
    End Sub
    Private Sub SP_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SP.CheckedChanged
        ' The leaving date can only be edited while SP is checked.
        E_LeavingDate.Enabled = SP.Checked
    End Sub
#End Region

#Region "Salesman Path"
    ''' <summary>
    ''' Looks up the route row in Emp_A by CCode and fills the route fields, clearing them when
    ''' there is no match or the code is blank; it also fires when Fill_Card sets CodeR, so loading
    ''' a record fills this panel.
    ''' </summary>
    Private Sub CodeR_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CodeR.TextChanged
        On Error Resume Next
        ' The local DS hides the form field, so this lookup never clears or adds tables to the
        ' shared dataset.
        Dim DS As New DataSet
        If CodeR.Text <> "" Then
            Call Read_To_DataSet("SELECT * FROM [Emp_A] Where " & "[CCode] = '" & Replace(CodeR.Text, "'", "''") & "'", "Emp_A", DS)
            If DS.Tables("Emp_A").Rows.Count > 0 Then
                NameR.Text = DS.Tables("Emp_A").Rows(0)("Customer").ToString
                A_Shift.Text = DS.Tables("Emp_A").Rows(0)("Shift").ToString
                ' Dates go through CDate before being put in Text, so they show in the current
                ' culture's date format.
                A_SDate.Text = CDate(DS.Tables("Emp_A").Rows(0)("Date").ToString)
                A_LastDate.Text = CDate(DS.Tables("Emp_A").Rows(0)("LastDate").ToString)
                A_Times.Text = Val(DS.Tables("Emp_A").Rows(0)("Times").ToString)
                A_Note.Text = DS.Tables("Emp_A").Rows(0)("Note").ToString
                A_UserName.Text = DS.Tables("Emp_A").Rows(0)("UserName").ToString
            Else
                NameR.Text = "" : A_Shift.Text = "" : A_SDate.Text = "" : A_Times.Text = "" : A_LastDate.Text = ""
                A_UserName.Text = "" : A_Note.Text = ""
            End If
            DS.Clear()
        Else
            NameR.Text = "" : A_Shift.Text = "" : A_SDate.Text = "" : A_Times.Text = "" : A_LastDate.Text = ""
            A_UserName.Text = "" : A_Note.Text = ""
        End If
    End Sub
    Private Sub CodeR_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CodeR.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            System.Windows.Forms.SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(21) Then
            ' F4 needs permission 21; FrmALE7 is seeded through tCode and tName, and on OK or Yes
            ' the second grid column of its current row becomes the code, which fires
            ' CodeR_TextChanged.
            Dim F As New FrmALE7, Res As Integer
            tCode = CodeR.Text : tName = NameR.Text
            Res = F.ShowDialog(Me)
            If Res = vbOK Or Res = vbYes Then CodeR.Text = F.DG.Item(1, F.DG.CurrentRow.Index).Value
        End If
    End Sub
#End Region

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
                                                    Handles Addr1.KeyDown, E_UserName.KeyDown, SCode.KeyDown, SName.KeyDown, _
                                                            E_Nationality.KeyDown, E_NameA.KeyDown, E_NameE.KeyDown, E_JoiningDate.KeyDown, E_LeavingDate.KeyDown, _
                                                            SP.KeyDown, Phone1.KeyDown, E_Salary.KeyDown, FRased.KeyDown, Addr6.KeyDown
        ' Enter moves to the next control in tab order for all the listed inputs.
        If e.KeyCode = Keys.Enter Then System.Windows.Forms.SendKeys.Send("{TAB}")
    End Sub
    Private Sub E_Salary_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles E_Salary.KeyPress, FRased.KeyPress
        ' Allows backspace (8), minus (45), dot (46) and digits 48 to 57; any other key is
        ' dropped. Example: typing "1a5" leaves "15", which S_Save reads with Val.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then e.Handled = False Else e.Handled = True
    End Sub
    Private Sub SCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                                                       Handles SCode.KeyPress, SName.KeyPress, Note.KeyPress, CodeR.KeyPress, E_NameA.KeyPress, E_NameE.KeyPress, _
                                                               E_Nationality.KeyPress, Phone1.KeyPress, Addr6.KeyPress
        ' Apostrophes cannot be typed in these boxes; S_Save still doubles any apostrophe in the
        ' text it writes.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Builds the navigation list only for an existing record; the query comes from GSearch(4),
    ''' which defaults to the allowed rows ordered by code.
    ''' </summary>
    Private Sub FillDataSetAndView()
        On Error Resume Next
        Dim SLocation As Integer = 0
        If NumRec <> 0 Then
            ' Sorted False keeps the query order; a text sort would put "12" before "3".
            Id_Number.Sorted = False
            If GSearch(4) = "" Then GSearch(4) = "SELECT Number FROM ACC_B Where Allow = 1 Order By Code"
            Call Read_To_DataSet(GSearch(4), "ACC_B", DS)
            For I As Integer = 0 To DS.Tables("ACC_B").Rows.Count - 1
                Id_Number.Items.Add(DS.Tables("ACC_B").Rows(I)("Number").ToString)
                ' Remembers where NumRec sits; if it is not found, SLocation stays 0. Example:
                ' numbers 3, 7, 12 and NumRec 7 give index 1, shown as "2 Of 3".
                If NumRec = CDbl(DS.Tables("ACC_B").Rows(I)("Number").ToString) Then SLocation = I
            Next
            DS.Clear()
            Id_Number.SelectedIndex = SLocation
        Else
            ' A new card has no place in the list, so the move buttons are hidden.
            FlowLayoutPanel1.Visible = False
        End If
    End Sub
    Private Sub ShowPosition()
        ' Shows the one-based position and the count; an empty list shows "0 Of 0".
        SFindText.Text = Id_Number.SelectedIndex + 1 & "  " & _
                          "Of" & "  " & Id_Number.Items.Count
    End Sub

    Private Sub MoveFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveFirst.Click
        ' First and Last set the index directly, while Previous and Next check the bounds first;
        ' each then reads the Number from Id_Number.Text and reloads the card.
        Id_Number.SelectedIndex = 0 : Call ShowPosition()
        NumRec = CLng(Id_Number.Text) : Call Fill_Card(True)
    End Sub
    Private Sub MovePrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovePrevious.Click
        ' Index 0 is already the first record, so Previous does nothing there.
        If Id_Number.SelectedIndex > 0 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex - 1 : Call ShowPosition()
            NumRec = CLng(Id_Number.Text) : Call Fill_Card(True)
        End If
    End Sub
    Private Sub MoveNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveNext.Click
        ' Next stops at the last index, Items.Count - 1.
        If Id_Number.SelectedIndex < Id_Number.Items.Count - 1 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex + 1 : Call ShowPosition()
            NumRec = CLng(Id_Number.Text) : Call Fill_Card(True)
        End If
    End Sub
    Private Sub MoveLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveLast.Click
        ' Count - 1 is the last position; the selected text gives the ACC_B Number passed to
        ' Fill_Card through NumRec.
        Id_Number.SelectedIndex = Id_Number.Items.Count - 1 : Call ShowPosition()
        NumRec = CLng(Id_Number.Text) : Call Fill_Card(True)
    End Sub
End Class
