''' <summary>
''' A record card for one row of table ACC_A with Mos = 2, identified by NumRec, where 0 means a new
''' row not yet saved. On load it fills the currency lists, takes NumRec from T_NumRec, fills the
''' fields through Fill_Card, and builds a list of record Numbers that the navigation buttons step
''' through. S_Save checks that the code is not used by another row, then writes every field. When
''' an existing row's code or name changes, it copies the new values into rows of ACC_E, ACC_K,
''' ACC_S, Stock_D, Stock_F and Stock_L that refer to it. Ok, NumRec, LCode and LName are shared
''' between the save, new and exit paths, and DS is reused and cleared after each read.
''' </summary>
Public Class FrmANA1
    ''' <summary>
    ''' S_Save and Is_Older set this. CmdNew and CmdExit set it to True before they may call S_Save,
    ''' so choosing not to save still lets them go on.
    ''' </summary>
    Dim Ok As Boolean
    ''' <summary>
    ''' One DataSet serves every read. Each reader clears it afterwards so that the next query's
    ''' "ACC_A" table starts with no rows.
    ''' </summary>
    Dim DS As New DataSet

    Dim NumRec As Long = 0
    ''' <summary>
    ''' SolM and RMoney are hidden lists that Read_Money fills in step with SMoney.
    ''' SMoney_SelectedIndexChanged keeps their indexes aligned, and RMoney.Text is what S_Save
    ''' stores in [RMoney].
    ''' </summary>
    Dim SolM As New ListBox
    Dim RMoney As New ListBox

    ''' <summary>
    ''' LCode and LName hold the code and name as last loaded or saved. S_Save compares them with
    ''' the fields to decide whether to update the referencing tables, and Stock_D is matched on
    ''' LCode.
    ''' </summary>
    Dim LCode As String
    Dim LName As String
    ''' <summary>
    ''' Holds the Number of each row from the navigation query, in query order. Its SelectedIndex is
    ''' the current position.
    ''' </summary>
    Dim Id_Number As New ListBox

#Region "Functions"

    ''' <summary>
    ''' Doubles single quotes so the value can sit inside a '...' literal, for example O'Neil
    ''' becomes O''Neil. On MySQL it also doubles backslashes, because MySQL reads a backslash as an
    ''' escape inside string literals.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        Value = Replace(Value, "'", "''")
        If DatabaseType = DBType.MySQL Then Value = Replace(Value, "\", "\\")
        Return Value
    End Function

    ''' <summary>
    ''' MR = True resets NameKh, SMoney and TSale to the user's defaults. CmdNew passes False so
    ''' those three keep what was last shown. All other fields are cleared first, so a row that is
    ''' missing or unreadable leaves a blank card.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next

        If MR = True Then
            NameKh.Text = ""
            SMoney.Text = Users_Money
            TSale.Text = Users_PurPrice
        End If

        Discount.Text = 0
        SP.Checked = False
        SCode.Text = ""
        SName.Text = ""
        LCode = ""

        Addr1.Text = ""
        Addr2.Text = ""
        Addr3.Text = ""
        Addr6.Text = ""
        Fax.Text = ""
        Phone1.Text = ""
        Phone2.Text = ""
        Phone3.Text = ""
        Note.Text = ""
        Maden.Text = 0
        SRased.Text = ""
        Daen.Text = 0
        Rased.Text = 0
        NameKhE.Text = ""
        LName = ""

        ' Errors are resumed in this method, so the error state is cleared here. The check after
        ' the read then reacts only to a failure of the read itself, which exits before DS.Clear
        ' and Majed run.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumRec, "ACC_A", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("ACC_A").Rows.Count > 0 Then

            LCode = DS.Tables("ACC_A").Rows(0).Item("Code").ToString
            LName = DS.Tables("ACC_A").Rows(0).Item("Name").ToString

            SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
            SCode.Text = DS.Tables("ACC_A").Rows(0).Item("Code").ToString
            NameKh.Text = DS.Tables("ACC_A").Rows(0).Item("NameKh").ToString
            NameKhE.Text = DS.Tables("ACC_A").Rows(0).Item("NameKhE").ToString
            SMoney.Text = DS.Tables("ACC_A").Rows(0).Item("Money").ToString
            ' Checked is a Boolean, so the stored text such as "True" is converted implicitly.
            SP.Checked = DS.Tables("ACC_A").Rows(0).Item("SP").ToString

            Maden.Text = DS.Tables("ACC_A").Rows(0).Item("Maden").ToString
            Daen.Text = DS.Tables("ACC_A").Rows(0).Item("Daen").ToString
            Rased.Text = DS.Tables("ACC_A").Rows(0).Item("Rased").ToString
            SRased.Text = DS.Tables("ACC_A").Rows(0).Item("SRased").ToString


            Note.Text = DS.Tables("ACC_A").Rows(0).Item("Note").ToString

            Phone1.Text = DS.Tables("ACC_A").Rows(0).Item("Phone1").ToString
            Phone2.Text = DS.Tables("ACC_A").Rows(0).Item("Phone2").ToString
            Phone3.Text = DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
            Fax.Text = DS.Tables("ACC_A").Rows(0).Item("Fax").ToString
            Addr1.Text = DS.Tables("ACC_A").Rows(0).Item("Addr1").ToString
            Addr2.Text = DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString
            Addr3.Text = DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString
            Addr6.Text = DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString

            TSale.Text = DS.Tables("ACC_A").Rows(0).Item("TSale").ToString
            Discount.Text = DS.Tables("ACC_A").Rows(0).Item("Discount").ToString

            ' LastDate goes through CDate before Format with R_Date. If it is not a date, the
            ' error is resumed and the title keeps its old text.
            Me.Text = "بطاقة المورد / " & DS.Tables("ACC_A").Rows(0).Item("UserName").ToString & " - " & Format(CDate(DS.Tables("ACC_A").Rows(0).Item("LastDate").ToString), R_Date)
        Else
            ' No row exists for NumRec, which is the case for NumRec = 0, so a new code is
            ' generated by Read_SCode and the title marks the card as new.
            SCode.Text = Read_SCode("", "", "", "2", True, "ACC_A")
            Me.Text = "بطاقة المورد /  " & Users_UserName & " - جديد"
        End If
        DS.Clear()

        Call Majed()
    End Sub

    ''' <summary>
    ''' Sets the buttons and the balance fields from New_Edit(0) and the user's permission checks.
    ''' CmdMove needs a saved row, so it stays disabled while NumRec is 0.
    ''' </summary>
    Private Sub Majed()
        CmdSave.Enabled = New_Edit(0)

        CmdNew.Enabled = Users_CheckL(1)
        CmdMove.Enabled = If(NumRec > 0, Users_CheckL(153), False)

        Maden.Visible = Users_CheckL(6)
        Daen.Visible = Users_CheckL(6)
        Rased.Visible = Users_CheckL(6)
        SRased.Visible = Users_CheckL(6)
    End Sub
#End Region

#Region "SAVE"
    ''' <summary>
    ''' Sets Ok to True when SCode is unused, or when it is used by the row being edited. It sets Ok
    ''' to False when the row holding that code has a different Number. Example: code "105" found on
    ''' Number 7 while NumRec is 0 gives False. The same test is repeated for each of the three
    ''' database types.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] From [ACC_A] Where [Code] = '" & SqlText(SCode.Text) & "'"

            GDR = GSQLCmd.ExecuteReader
            ' The return of Read is ignored, because HasRows decides whether a match exists. Only
            ' the first matching row is compared.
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

            AccessCmd.CommandText = "Select [Number] From [ACC_A] Where [Code] = '" & SqlText(SCode.Text) & "'"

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

            MySQLCmd.CommandText = "Select Number From ACC_A Where Code = '" & SqlText(SCode.Text) & "'"

            MyDR = MySQLCmd.ExecuteReader()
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

    End Sub

    ''' <summary>
    ''' The order is: open the connection, fill a blank code, check the name and currency, check
    ''' uniqueness, create the row if it is new, then update it. Close_Net at the end runs on every
    ''' path, including a failed check.
    ''' </summary>
    Private Sub S_Save()
        On Error Resume Next

        Call Open_Net()
        ' A blank code is replaced before Is_Older, so the uniqueness test always sees a real
        ' code.
        If SCode.Text.Trim = "" Then SCode.Text = Read_SCode("", "", "", "2", True, "ACC_A")
        If SName.Text.Trim = "" Then
            MsgBox("أدخل إسم المورد أولاً", MsgBoxStyle.Exclamation, STitle)
            SName.Focus()
            Ok = False
        ElseIf SMoney.Text = "" Then
            MsgBox("أدخل العملة المعتمدة أولاً", MsgBoxStyle.Exclamation, STitle)
            SMoney.Focus()
            Ok = False
        Else
            Call Is_Older()

            If Ok = True Then
                ' Add_Rec_Empty supplies the new row's Number. Because NumRec is then nonzero,
                ' later saves update the same row instead of adding another.
                If NumRec = 0 Then NumRec = Add_Rec_Empty(10, "ACC_A")

                ' Discount is written unquoted through Val, which reads leading numeric text, so
                ' "12.5x" is stored as 12.5 and "abc" as 0. LastDate is set to today's date,
                ' formatted with S_Date.
                Call Data_UpDate("ACC_A", "[Mos] = 2, [Code] = '" & SqlText(SCode.Text) & "', " & _
                                    "[Name] = '" & SqlText(SName.Text) & "', [NameKh] = '" & SqlText(NameKh.Text) & "', [NameKhE] = '" & SqlText(NameKhE.Text) & "', " & _
                                    "[Money] = '" & SqlText(SMoney.Text) & "', [RMoney] = '" & SqlText(RMoney.Text) & "', " & _
                                    "[Note] = '" & SqlText(Note.Text) & "', [Phone1] = '" & SqlText(Phone1.Text) & "', [Phone2] = '" & SqlText(Phone2.Text) & "', [Phone3] = '" & SqlText(Phone3.Text) & "', " & _
                                    "[Fax] = '" & SqlText(Fax.Text) & "', [Addr1] = '" & SqlText(Addr1.Text) & "', " & _
                                    "[Addr2] = '" & SqlText(Addr2.Text) & "', [Addr3] = '" & SqlText(Addr3.Text) & "', [Addr6] = '" & SqlText(Addr6.Text) & "', " & _
                                    "[TSale] = '" & SqlText(TSale.Text) & "', [TSaleE] = '" & SqlText(To_English(TSale.Text)) & "', [Discount] = " & Val(Discount.Text) & ", " & _
                                    "[SP] = " & Change_To_String(SP.Checked) & ", [Tools] = " & Change_To_String(False) & ", " & _
                                    "[UserName] = '" & SqlText(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)

                Is_Save(0) = True

                ' The copy runs only for a row that had a code when loaded or last saved (LCode
                ' not empty) and whose code or name has changed. A first save is skipped because
                ' Fill_Card left LCode empty.
                If LCode <> "" And (LCode <> SCode.Text Or LName <> SName.Text) Then

                    Call Data_UpDate("ACC_E", "[Code] = '" & SqlText(SCode.Text) & "', " & _
                                     "[Name] = '" & SqlText(SName.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)

                    Call Data_UpDate("ACC_K", "[Code1] = '" & SqlText(SCode.Text) & "', " & _
                                     "[Name1] = '" & SqlText(SName.Text) & "'", " Where [Code1] <> '' And [NumCode1] = " & NumRec)

                    Call Data_UpDate("ACC_K", "[Code2] = '" & SqlText(SCode.Text) & "', " & _
                                     "[Name2] = '" & SqlText(SName.Text) & "'", " Where [Code2] <> '' And [NumCode2] = " & NumRec)


                    Call Data_UpDate("ACC_K", "[Code3] = '" & SqlText(SCode.Text) & "', " & _
                                     "[Name3] = '" & SqlText(SName.Text) & "'", " Where [Code3] <> '' And [NumCode3] = " & NumRec)



                    Call Data_UpDate("ACC_S", "[Code1] = '" & SqlText(SCode.Text) & "', " & _
                                     "[Name1] = '" & SqlText(SName.Text) & "'", " Where [Code1] <> '' And [NumCode1] = " & NumRec)

                    Call Data_UpDate("ACC_S", "[Code2] = '" & SqlText(SCode.Text) & "', " & _
                                     "[Name2] = '" & SqlText(SName.Text) & "'", " Where [Code2] <> '' And [NumCode2] = " & NumRec)


                    ' Stock_D is matched by the old code rather than by NumCode. This is why LCode
                    ' is refreshed only after this block.
                    Call Data_UpDate("Stock_D", "[CodeA] = '" & SqlText(SCode.Text) & "'", " Where [CodeA] = '" & SqlText(LCode) & "'")

                    Call Data_UpDate("Stock_F", "[Code] = '" & SqlText(SCode.Text) & "', " & _
                                     "[Name] = '" & SqlText(SName.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)

                    Call Data_UpDate("Stock_L", "[Code] = '" & SqlText(SCode.Text) & "', " & _
                                     "[Name] = '" & SqlText(SName.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)

                End If

                SCode.Focus()

                ' The saved values become the new baseline, so saving again without edits does not
                ' repeat the copying.
                LCode = SCode.Text

                LName = SName.Text


                Call Majed()
            Else
                ' Another row already has this code. The user is warned, a fresh code is put in
                ' the box, and Ok = False stops CmdNew and CmdExit from going on, so the user has
                ' to save again.
                MsgBox("رمز المورد المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد", MsgBoxStyle.Exclamation, STitle)
                SCode.Text = Read_SCode("", "", "", "2", True, "ACC_A")
                SCode.Focus()
                Ok = False
            End If
        End If
        Call Close_Net()

    End Sub

#End Region

    ''' <summary>
    ''' If the card may hold unsaved edits, the user is asked first. AbortRetryIgnore (2) plus
    ''' OkCancel (1) gives 3, the Yes/No/Cancel buttons. Cancel stops, Yes saves, and No goes on
    ''' without saving. The answer is kept in T_NumRec, replacing its earlier value.
    ''' </summary>
    Private Sub CmdNew_Click(sender As System.Object, e As System.EventArgs) Handles CmdNew.Click
        Ok = True

        If CmdSave.Enabled And Users_Check(0) Then
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question + MsgBoxStyle.OkCancel, STitle)
            If T_NumRec = vbCancel Then Exit Sub

            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = vbYes Then Call S_Save()
        End If

        If Ok = True Then
            New_Edit(0) = True

            ' NumRec = 0 makes Fill_Card find no row, so it shows a blank card with a newly
            ' generated code.
            NumRec = 0
            Call Fill_Card(False)
            SCode.Focus()
        End If

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(sender As System.Object, e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor

        Call S_Save()

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' The current code is passed to FrmIAA1 through tCode. Users_Check(10) chooses a modeless
    ''' window over a modal one.
    ''' </summary>
    Private Sub CmdMove_Click(sender As System.Object, e As System.EventArgs) Handles CmdMove.Click
        Dim ThreadEdit As New FrmIAA1

        tCode = SCode.Text

        If Users_Check(10) = True Then
            ThreadEdit.Show(Me)
        Else
            ThreadEdit.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same Yes/No/Cancel prompt as CmdNew. The form closes only if the save succeeded or
    ''' was skipped, so a rejected save keeps the form open.
    ''' </summary>
    Private Sub CmdExit_Click(sender As System.Object, e As System.EventArgs) Handles CmdExit.Click
        If CmdSave.Enabled And Users_Check(3) Then

            T_NumRec = MsgBox(LMessage(17), MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question + MsgBoxStyle.OkCancel, STitle)
            If T_NumRec = vbCancel Then Exit Sub

            Ok = True

            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = vbYes Then Call S_Save()
            Me.Cursor = Cursors.Default

            If Ok = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Esc, F9 and F10 focus Exit, New or Save and send Enter to press them. New and Save respond
    ''' only while enabled.
    ''' </summary>
    Private Sub FrmANA1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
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

    ''' <summary>
    ''' The order matters. The currency lists must exist before Fill_Card sets SMoney.Text, NumRec
    ''' must be set before Fill_Card reads it, and the Number list must be built before ShowPosition
    ''' counts it.
    ''' </summary>
    Private Sub FrmANA1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Call Read_Money(SMoney, RMoney, SolM)

        NumRec = T_NumRec
        ' Fills NameKh with the NameKh values already used by rows where Mos = 2.
        Call Read_Text_Where(NameKh, "ACC_A", "NameKh", " Where Mos = 2")

        Call Fill_Card(True)

        Call FillDataSetAndView()
        Call ShowPosition()

    End Sub

    ''' <summary>
    ''' Keeps the hidden lists on the same index as SMoney, so that the RMoney.Text stored on save
    ''' belongs to the chosen currency.
    ''' </summary>
    Private Sub SMoney_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        RMoney.SelectedIndex = SMoney.SelectedIndex
        SolM.SelectedIndex = SMoney.SelectedIndex
    End Sub

    ''' <summary>
    ''' Enter acts like Tab and moves focus to the next field.
    ''' </summary>
    Private Sub SCode_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, NameKh.KeyDown, NameKhE.KeyDown, SMoney.KeyDown, TSale.KeyDown, _
        Addr1.KeyDown, Addr2.KeyDown, Addr3.KeyDown, Addr6.KeyDown, Phone1.KeyDown, Phone2.KeyDown, Phone3.KeyDown, Fax.KeyDown, Discount.KeyDown

        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    ''' <summary>
    ''' The code box accepts only backspace (8), hyphen (45) and the digits 0 to 9 (48 to 57). All
    ''' other keys are swallowed.
    ''' </summary>
    Private Sub SCode_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress

        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub SName_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles SName.KeyPress, Note.KeyPress, NameKh.KeyPress, NameKhE.KeyPress _
                  , Addr1.KeyPress, Addr2.KeyPress, Addr3.KeyPress, Addr6.KeyPress, Phone1.KeyPress, Phone2.KeyPress, Phone3.KeyPress, Fax.KeyPress
        ' Blocks the apostrophe in these text fields.
        If e.KeyChar = Chr(39) Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Works like the code filter but also allows the period (46), so decimal values can be typed.
    ''' </summary>
    Private Sub Discount_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Discount.KeyPress

        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

#Region " DataSet (Search & View) "
    ''' <summary>
    ''' Runs only for an existing row. New cards hide the navigation panel and leave Id_Number
    ''' empty. Count stays 0 if NumRec is not in the result, so the first entry is selected.
    ''' </summary>
    Private Sub FillDataSetAndView()
        On Error Resume Next

        Dim Count As Integer = 0
        If NumRec <> 0 Then
            Dim i As Integer

            Id_Number.Sorted = False

            If GSearch(0) = "" Then
                ' The default query is stored in GSearch(0), so later loads reuse it. A query
                ' already set there is used as it stands.
                GSearch(0) = "SELECT Number FROM ACC_A Where Mos = 2" & SSP(0) & " Order By Code"
            End If

            Read_To_DataSet(GSearch(0), "ACC_A", DS)
            For i = 0 To DS.Tables("ACC_A").Rows.Count - 1

                Id_Number.Items.Add(DS.Tables("ACC_A").Rows(i).Item("Number").ToString)

                ' A Long is compared with the Number text, and Visual Basic converts between them
                ' implicitly.
                If NumRec = DS.Tables("ACC_A").Rows(i).Item("Number").ToString Then Count = i
            Next
            DS.Clear()

            Id_Number.SelectedIndex = Count
        Else
            FlowLayoutPanel1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Shows a one-based position, so index 2 of 10 reads "3  Of  10". An empty list shows "0  Of
    ''' 0".
    ''' </summary>
    Private Sub ShowPosition()

        SFindText.Text = (Id_Number.SelectedIndex + 1) & "  Of  " & Id_Number.Items.Count
    End Sub

    ''' <summary>
    ''' Each move button selects an entry, updates the position text, takes the Number from
    ''' Id_Number.Text and reloads the card with the default fields.
    ''' </summary>
    Private Sub MoveFirst_Click(sender As System.Object, e As System.EventArgs) Handles MoveFirst.Click
        Id_Number.SelectedIndex = 0
        Call ShowPosition()

        NumRec = CLng(Id_Number.Text)
        Call Fill_Card(True)
    End Sub

    Private Sub MovePrevious_Click(sender As System.Object, e As System.EventArgs) Handles MovePrevious.Click
        ' The guard keeps the index from going below 0.
        If Id_Number.SelectedIndex > 0 Then
            Id_Number.SelectedIndex = (Id_Number.SelectedIndex - 1)
            Call ShowPosition()

            NumRec = CLng(Id_Number.Text)
            Call Fill_Card(True)
        End If
    End Sub

    Private Sub MoveNext_Click(sender As System.Object, e As System.EventArgs) Handles MoveNext.Click
        ' The guard keeps the index at or below the last entry.
        If Id_Number.SelectedIndex < (Id_Number.Items.Count - 1) Then
            Id_Number.SelectedIndex = (Id_Number.SelectedIndex + 1)
            Call ShowPosition()

            NumRec = CLng(Id_Number.Text)
            Call Fill_Card(True)
        End If
    End Sub

    Private Sub MoveLast_Click(sender As System.Object, e As System.EventArgs) Handles MoveLast.Click
        Id_Number.SelectedIndex = Id_Number.Items.Count - 1
        Call ShowPosition()

        NumRec = CLng(Id_Number.Text)
        Call Fill_Card(True)
    End Sub
#End Region

End Class
