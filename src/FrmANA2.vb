''' <summary>
''' Edits one ACC_A record on a card, loading it by its Number, saving it with checks, and stepping
''' through a list of record Numbers. Fill_Card resets the controls and reads the row for NumRec;
''' Majed then sets which buttons and balance fields are available. S_Save validates the input and
''' calls Is_Older to reject a duplicate Code or Nationality. It then writes the row and, when the
''' code or name changed, copies them into other tables that refer to this record. NumRec, LCode,
''' LName and the Ok flag are shared between these routines: Ok tells CmdNew_Click and CmdExit_Click
''' whether a save they asked for went through.
''' </summary>
Public Class FrmANA2
    ''' <summary>
    ''' Shared by Fill_Card and FillDataSetAndView as the target of Read_To_DataSet; each clears it
    ''' after reading so the next fill starts empty.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Number of the record on the card; 0 means a new, unsaved record, which S_Save turns into a
    ''' real Number through Add_Rec_Empty.
    ''' </summary>
    Dim NumRec As Long = 0
    ''' <summary>
    ''' Ok is set False by S_Save on any failed check and by Is_Older on a duplicate Code; Oky1 is
    ''' set False by Is_Older on a duplicate Nationality.
    ''' </summary>
    Dim Ok, Oky1 As Boolean

    ''' <summary>
    ''' Hidden list kept at the same index as SMoney by SMoney_SelectedIndexChanged.
    ''' </summary>
    Dim SolM As New ListBox
    ''' <summary>
    ''' Hidden list kept at the same index as SMoney; its Text is what S_Save writes to the RMoney
    ''' column.
    ''' </summary>
    Dim RMoney As New ListBox
    ''' <summary>
    ''' Code and name as last loaded or saved, so S_Save can tell whether either changed and find
    ''' rows that still carry the old code.
    ''' </summary>
    Dim LCode, LName As String
    ''' <summary>
    ''' Hidden list of record Numbers in browse order; its selected index is the position shown in
    ''' SFindText and used by the Move buttons.
    ''' </summary>
    Dim Id_Number As New ListBox

    ''' <summary>
    ''' Clears every input to its default, then fills the controls from the ACC_A row whose Number
    ''' is NumRec. With MR True, the currency, kind and sale type come from the user's defaults and
    ''' the referral fields are blanked. With MR False, those controls keep what they already show,
    ''' so CmdNew_Click carries them over to the new card. When no row matches, which includes
    ''' NumRec = 0, a fresh code is generated and the title marks the card as new.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        If MR Then
            SMoney.Text = Users_Money
            Kind.Text = tCodeR
            TSale.Text = Users_SalePrice
            NameKh.Text = ""
            CodeR.Text = ""
            NameR.Text = ""
            KindR.Text = ""
        End If

        ' Picks the first kind when neither the defaults nor the previous card supplied one.
        If Kind.Text = "" Then Kind.SelectedIndex = 0
        SCode.Text = ""
        SName.Text = ""
        LCode = ""
        TPay.Text = "على الحساب"
        Discount.Text = 0
        SDay.Text = ""
        Sol.Text = 0
        SP.Checked = False
        Option3.Checked = True
        Option4.Checked = False
        Addr1.Text = ""
        Addr2.Text = ""
        Addr3.Text = ""
        Addr4.Text = ""
        Addr5.Text = ""
        Addr6.Text = ""
        Identity.Text = ""
        EMail.Text = ""
        Fax.Text = ""
        Phone1.Text = ""
        Phone2.Text = ""
        Phone3.Text = ""
        Note.Text = ""
        Nationality.Text = ""
        Maden.Text = 0
        SRased.Text = ""
        Web.Text = ""
        PayPer.Text = 20
        Daen.Text = 0
        Bak.Text = 0
        Rased.Text = 0
        NoName.Checked = False
        NameKhE.Text = ""
        LName = ""

        ' Clears the error state so the check below reacts only to a failure of this read, not to
        ' an earlier skipped error.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumRec, "ACC_A", DS)
        ' On a failed read the controls stay at their defaults and Majed is not run, so the
        ' buttons keep their previous state.
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("ACC_A").Rows.Count > 0 Then
            ' LCode and LName record the stored values so that S_Save can later detect a renamed
            ' or recoded record.
            LCode = DS.Tables("ACC_A").Rows(0).Item("Code").ToString
            LName = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
            SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
            SCode.Text = DS.Tables("ACC_A").Rows(0).Item("Code").ToString
            NameR.Text = DS.Tables("ACC_A").Rows(0).Item("NameR").ToString
            CodeR.Text = DS.Tables("ACC_A").Rows(0).Item("CodeR").ToString
            Sol.Text = DS.Tables("ACC_A").Rows(0).Item("Sol").ToString
            NameKh.Text = DS.Tables("ACC_A").Rows(0).Item("NameKh").ToString
            NameKhE.Text = DS.Tables("ACC_A").Rows(0).Item("NameKhE").ToString
            SMoney.Text = DS.Tables("ACC_A").Rows(0).Item("Money").ToString
            Kind.Text = DS.Tables("ACC_A").Rows(0).Item("Kind").ToString
            KindR.Text = DS.Tables("ACC_A").Rows(0).Item("KindR").ToString
            ' SP and NoName take the column's text form, which is converted to Boolean when
            ' assigned to Checked.
            SP.Checked = DS.Tables("ACC_A").Rows(0).Item("SP").ToString
            NoName.Checked = DS.Tables("ACC_A").Rows(0).Item("NoName").ToString
            Maden.Text = DS.Tables("ACC_A").Rows(0).Item("Maden").ToString
            Daen.Text = DS.Tables("ACC_A").Rows(0).Item("Daen").ToString
            Bak.Text = DS.Tables("ACC_A").Rows(0).Item("Bak").ToString
            Rased.Text = DS.Tables("ACC_A").Rows(0).Item("Rased").ToString
            SRased.Text = DS.Tables("ACC_A").Rows(0).Item("SRased").ToString
            Note.Text = DS.Tables("ACC_A").Rows(0).Item("Note").ToString
            Nationality.Text = DS.Tables("ACC_A").Rows(0).Item("Nationality").ToString
            Identity.Text = DS.Tables("ACC_A").Rows(0).Item("Identity").ToString
            Phone1.Text = DS.Tables("ACC_A").Rows(0).Item("Phone1").ToString
            Phone2.Text = DS.Tables("ACC_A").Rows(0).Item("Phone2").ToString
            Phone3.Text = DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
            Fax.Text = DS.Tables("ACC_A").Rows(0).Item("Fax").ToString
            EMail.Text = DS.Tables("ACC_A").Rows(0).Item("EMail").ToString
            Web.Text = DS.Tables("ACC_A").Rows(0).Item("Web").ToString
            Addr1.Text = DS.Tables("ACC_A").Rows(0).Item("Addr1").ToString
            Addr2.Text = DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString
            Addr3.Text = DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString
            Addr4.Text = DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
            Addr5.Text = DS.Tables("ACC_A").Rows(0).Item("Addr5").ToString
            Addr6.Text = DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString
            TSale.Text = DS.Tables("ACC_A").Rows(0).Item("TSale").ToString
            Discount.Text = DS.Tables("ACC_A").Rows(0).Item("Discount").ToString
            ' Gift picks one of two option buttons: True selects Option4, anything else selects
            ' Option3.
            If DS.Tables("ACC_A").Rows(0).Item("Gift").ToString Then
                Option4.Checked = True
                Option3.Checked = False
            Else
                Option3.Checked = True
                Option4.Checked = False
            End If
            TPay.Text = DS.Tables("ACC_A").Rows(0).Item("TPay").ToString
            SDay.Text = DS.Tables("ACC_A").Rows(0).Item("Day").ToString
            PayPer.Text = DS.Tables("ACC_A").Rows(0).Item("PayPer").ToString
            ' The title shows the user name and LastDate stored on the row, formatted with R_Date.
            Me.Text = "بطاقة الزبون / " & DS.Tables("ACC_A").Rows(0).Item("UserName").ToString & " - " & Format(CDate(DS.Tables("ACC_A").Rows(0).Item("LastDate").ToString), R_Date)
        Else
            SCode.Text = Read_SCode("", "", "", "1", True, "ACC_A")
            Me.Text = "بطاقة الزبون /  " & Users_UserName & " - " & "جديد"
        End If
        ' Clearing DS leaves it empty for FillDataSetAndView, which reads into the same DataSet.
        DS.Clear()
        Majed()
    End Sub

    ''' <summary>
    ''' Sets which buttons can be used and whether the balance fields are visible, from New_Edit and
    ''' the user permission checks. It runs after every load and every successful save.
    ''' </summary>
    Private Sub Majed()
        CmdSave.Enabled = New_Edit(1)
        CmdNew.Enabled = Users_EmpChk(13)

        ' CmdPrice and CmdMove act on the stored code, so they stay disabled until the record
        ' exists (NumRec > 0).
        If NumRec > 0 Then
            CmdPrice.Enabled = Users_CheckL(0)
            CmdMove.Enabled = Users_CheckL(153)
        Else
            CmdPrice.Enabled = False
            CmdMove.Enabled = False
        End If
        ' The five balance fields share a single permission check, so they are shown or hidden
        ' together.
        Maden.Visible = Users_EmpChk(16)
        Daen.Visible = Users_EmpChk(16)
        Rased.Visible = Users_EmpChk(16)
        SRased.Visible = Users_EmpChk(16)
        Bak.Visible = Users_EmpChk(16)
    End Sub

    ''' <summary>
    ''' Prepares text for a quoted SQL literal by doubling each single quote, so O'Neil becomes
    ''' O''Neil. For MySQL it first doubles backslashes. Nothing becomes an empty string.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        If DatabaseType = DBType.MySQL Then Value = Value.Replace("\", "\\")
        Return Value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Checks that no other ACC_A row already uses the card's Code and, if that passes, its
    ''' Nationality. The result goes into Ok and Oky1, with True meaning no clash. A match counts as
    ''' a clash only when its Number differs from NumRec, so a record may keep its own values. Only
    ''' the first returned row is compared.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        ' Both flags start True, so a database type outside the three branches, or a blank
        ' Nationality, counts as no clash.
        Ok = True
        Oky1 = True
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] From [ACC_A] Where [Code] = '" & SqlText(SCode.Text) & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If Not GDR.HasRows Then
                Ok = True
            Else
                ' The row found is the record being edited, so reusing its own code is allowed.
                If GDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf GDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            GDR.Close()
        Else
            If DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select [Number] From [ACC_A] Where [Code] = '" & SqlText(SCode.Text) & "'"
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
            Else
                If DatabaseType = DBType.MySQL Then
                    MySQLCmd.CommandText = "Select Number From ACC_A Where Code = '" & SqlText(SCode.Text) & "'"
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
            End If
        End If
        ' Nationality is checked only when the code passed and the field is not blank, so blank
        ' values never clash with each other.
        If Ok And Nationality.Text <> "" Then
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select [Number] From [ACC_A] Where [Nationality] = '" & SqlText(Nationality.Text) & "'"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                If Not GDR.HasRows Then
                    Oky1 = True
                Else
                    If GDR.Item("Number") = NumRec Then
                        Oky1 = True
                    ElseIf GDR.Item("Number") <> NumRec Then
                        Oky1 = False
                    End If
                End If
                GDR.Close()
            Else
                If DatabaseType = DBType.Access Then
                    AccessCmd.CommandText = "Select [Number] From [ACC_A] Where [Nationality] = '" & SqlText(Nationality.Text) & "'"
                    AccessDR = AccessCmd.ExecuteReader
                    AccessDR.Read()
                    If Not AccessDR.HasRows Then
                        Oky1 = True
                    Else
                        If AccessDR.Item("Number") = NumRec Then
                            Oky1 = True
                        ElseIf AccessDR.Item("Number") <> NumRec Then
                            Oky1 = False
                        End If
                    End If
                    AccessDR.Close()
                Else
                    If DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "Select Number From ACC_A Where Nationality = '" & SqlText(Nationality.Text) & "'"
                        MyDR = MySQLCmd.ExecuteReader
                        MyDR.Read()
                        If Not MyDR.HasRows Then
                            Oky1 = True
                        Else
                            If MyDR.Item("Number") = NumRec Then
                                Oky1 = True
                            ElseIf MyDR.Item("Number") <> NumRec Then
                                Oky1 = False
                            End If
                        End If
                        MyDR.Close()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validates the card and writes it to ACC_A, creating the row first when NumRec is 0. Ok is
    ''' left False when a check fails, which callers use to cancel a reset or close. After a
    ''' successful save it updates LCode and LName, so the next save compares against the values now
    ''' stored.
    ''' </summary>
    Private Sub S_Save()
        On Error Resume Next
        ' Open_Net and Close_Net bracket the whole routine; there is no early exit, so Close_Net
        ' is reached on every path.
        Open_Net()
        Dim No1yR As Boolean
        ' A blank code is replaced by a generated one before the checks, so a code is never
        ' missing.
        If SCode.Text.Trim = "" Then SCode.Text = Read_SCode("", "", "", "1", True, "ACC_A")

        ' No1yR becomes True when no row has CodeR equal to the old code, that is, when no other
        ' record points at this one as its referrer.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM ACC_A Where [CodeR] = '" & SqlText(LCode) & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            No1yR = Not GDR.HasRows
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM ACC_A Where [CodeR] = '" & SqlText(LCode) & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            No1yR = Not AccessDR.HasRows
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM ACC_A Where CodeR = '" & SqlText(LCode) & "'"
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            No1yR = Not MyDR.HasRows
            MyDR.Close()
        End If

        ' The checks run in order: name, then kind, then currency. The first one that fails shows
        ' its message, moves focus to that field and stops the save.
        If SName.Text.Trim = "" Then
            MsgBox("أدخل إسم الزبون أولاً", MsgBoxStyle.Exclamation, STitle)
            SName.Focus()
            Ok = False
        ElseIf Kind.Text = "" Then
            MsgBox("أدخل نوع الزبون أولاً", MsgBoxStyle.Exclamation, STitle)
            Kind.Focus()
            Ok = False
        ElseIf SMoney.Text = "" Then
            MsgBox("أدخل العملة المعتمدة أولاً", MsgBoxStyle.Exclamation, STitle)
            SMoney.Focus()
            Ok = False
        Else
            Is_Older()
            If Ok And Oky1 Then
                ' A new record gets an empty row and its Number first, so the single UPDATE below
                ' serves both new and existing records.
                If NumRec = 0 Then NumRec = Add_Rec_Empty(10, "ACC_A")

                ' Rows that name this record as referrer get the new code and name. The LCode
                ' check matters: with an empty old code the lookup above would match every row
                ' whose CodeR is blank.
                If Not No1yR And LCode <> "" Then Data_UpDate("ACC_A", "[NameR] = '" & SqlText(SName.Text) & "', [CodeR] = '" & SqlText(SCode.Text) & "'", " Where [CodeR] = '" & SqlText(LCode) & "'")
                ' A referrer code that CodeR_TextChanged could not resolve to a name is dropped
                ' rather than saved.
                If NameR.Text = "" Then CodeR.Text = ""

                ' Writes every field of the card. Mos is forced to 1, KindE, TSaleE and TPayE hold
                ' To_English of their fields, and UserName and LastDate record who saved the row
                ' and when.
                Data_UpDate("ACC_A", "[Mos] = 1, [Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "', [CodeR] = '" & SqlText(CodeR.Text) & "', [NameR] = '" & SqlText(NameR.Text) & "', [NameKh] = '" & SqlText(NameKh.Text) & "', [NameKhE] = '" & SqlText(NameKhE.Text) & "', [Sol] = " & Val(Sol.Text) & ", [Bak] = " & Val(Bak.Text) & ", [Money] = '" & SqlText(SMoney.Text) & "', [RMoney] = '" & SqlText(RMoney.Text) & "', [Kind] = '" & SqlText(Kind.Text) & "', [KindE] = '" & SqlText(To_English(Kind.Text)) & "', [KindR] = '" & SqlText(KindR.Text) & "', [Note] = '" & SqlText(Note.Text) & "', [Nationality] = '" & SqlText(Nationality.Text) & "', [Phone1] = '" & SqlText(Phone1.Text) & "', [Phone2] = '" & SqlText(Phone2.Text) & "', [Phone3] = '" & SqlText(Phone3.Text) & "', [Fax] = '" & SqlText(Fax.Text) & "', [Identity] = '" & SqlText(Identity.Text) & "', [EMail] = '" & SqlText(EMail.Text) & "', [Web] = '" & SqlText(Web.Text) & "', [Addr1] = '" & SqlText(Addr1.Text) & "', [Addr2] = '" & SqlText(Addr2.Text) & "', [Addr3] = '" & SqlText(Addr3.Text) & "', [Addr4] = '" & SqlText(Addr4.Text) & "', [Addr5] = '" & SqlText(Addr5.Text) & "', [Addr6] = '" & SqlText(Addr6.Text) & "', [TSale] = '" & SqlText(TSale.Text) & "', [TSaleE] = '" & SqlText(To_English(TSale.Text)) & "', [Discount] = " & Val(Discount.Text) & ", [Gift] = " & Change_To_String(Option4.Checked) & ", [TPay] = '" & SqlText(TPay.Text) & "', [TPayE] = '" & SqlText(To_English(TPay.Text)) & "', [Day] = '" & SqlText(SDay.Text) & "', [PayPer] = " & Val(PayPer.Text) & ", [SP] = " & Change_To_String(SP.Checked) & ", [Tools] = " & Change_To_String(False) & ", [NoName] = " & Change_To_String(NoName.Checked) & ", [UserName] = '" & SqlText(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
                Is_Save(1) = True

                ' Runs only for a record that was loaded or saved before (LCode not empty) and
                ' only when its code or name changed. The stored copies of code and name in the
                ' other tables are updated, mostly found by Number columns equal to NumRec.
                If LCode <> "" And (LCode <> SCode.Text Or LName <> SName.Text) Then
                    Data_UpDate("ACC_E", "[Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)
                    Data_UpDate("ACC_K", "[Code1] = '" & SqlText(SCode.Text) & "', [Name1] = '" & SqlText(SName.Text) & "'", " Where [Code1] <> '' And [NumCode1] = " & NumRec)
                    Data_UpDate("ACC_K", "[Code2] = '" & SqlText(SCode.Text) & "', [Name2] = '" & SqlText(SName.Text) & "'", " Where [Code2] <> '' And [NumCode2] = " & NumRec)
                    Data_UpDate("ACC_K", "[Code3] = '" & SqlText(SCode.Text) & "', [Name3] = '" & SqlText(SName.Text) & "'", " Where [Code3] <> '' And [NumCode3] = " & NumRec)
                    Data_UpDate("ACC_S", "[Code1] = '" & SqlText(SCode.Text) & "', [Name1] = '" & SqlText(SName.Text) & "'", " Where [Code1] <> '' And [NumCode1] = " & NumRec)
                    Data_UpDate("ACC_S", "[Code2] = '" & SqlText(SCode.Text) & "', [Name2] = '" & SqlText(SName.Text) & "'", " Where [Code2] <> '' And [NumCode2] = " & NumRec)
                    ' Stock_D has no Number column for this record, so its rows are found by the
                    ' old code string instead.
                    Data_UpDate("Stock_D", "[CodeA] = '" & SqlText(SCode.Text) & "'", " Where [CodeA] = '" & SqlText(LCode) & "'")
                    Data_UpDate("Stock_F", "[Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)
                    Data_UpDate("Stock_F", "[CCode] = '" & SqlText(SCode.Text) & "', [Customer] = '" & SqlText(SName.Text) & "'", " Where [CCode] <> '' And [NCustomer] = " & NumRec)
                    Data_UpDate("Stock_L", "[Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)
                End If
                SCode.Focus()
                LCode = SCode.Text
                LName = SName.Text
                Majed()
            Else
                ' On a duplicate code a new code is generated at once, and the user must save
                ' again. On a duplicate Nationality focus goes to that field. Ok is left False in
                ' both cases.
                If Not Ok Then
                    MsgBox("رمز الزبون المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد", MsgBoxStyle.Exclamation, STitle)
                    SCode.Text = Read_SCode("", "", "", "1", True, "ACC_A")
                    SCode.Focus()
                    Ok = False
                Else
                    If Not Oky1 Then
                        MsgBox("الباركود المدخل موجود مسبقاً", MsgBoxStyle.Exclamation, STitle)
                        Nationality.Focus()
                        Ok = False
                    End If
                End If
            End If
        End If
        Close_Net()
    End Sub

    ''' <summary>
    ''' Starts a blank card. When saving is possible and the user check allows it, it first asks
    ''' whether to save, with Cancel aborting everything.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Ok starts True so the reset goes ahead when no save is asked for; a save that fails its
        ' checks sets it False and keeps the current card.
        Ok = True
        If CmdSave.Enabled And Users_Check(0) Then
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            If T_NumRec = vbCancel Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = vbYes Then S_Save()
        End If
        If Ok Then
            ' New_Edit(1) is set before Fill_Card, so Majed, called from there, enables the save
            ' button for the new card.
            New_Edit(1) = True
            NumRec = 0
            Fill_Card(False)
            SCode.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Saves without a prompt; the wait cursor is shown only for the save.
    ''' </summary>
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor
        S_Save()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Passes the current code to the next form through the shared tCode. The form is opened
    ''' modeless or modal depending on Users_Check(10).
    ''' </summary>
    Private Sub CmdMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdMove.Click
        Dim newfrmMO As New FrmIAA2
        tCode = SCode.Text
        If Users_Check(10) Then
            newfrmMO.Show(Me)
        Else
            newfrmMO.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' After confirmation, deletes every Stock_D row whose CodeA is the card's code. Nothing is
    ''' deleted when the code is blank.
    ''' </summary>
    Private Sub CmdPrice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrice.Click
        On Error Resume Next
        If SCode.Text = "" Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle) = vbYes Then
            Open_Net()
            Data_Delete("Stock_D", " Where [CodeA] = '" & SqlText(SCode.Text) & "'")
            Close_Net()
        End If
    End Sub

    ''' <summary>
    ''' Closes the card, first offering to save when saving is possible and the user check allows
    ''' it. Cancel keeps the form open. Answering Yes closes only if the save succeeded (Ok still
    ''' True); answering No closes without saving.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If CmdSave.Enabled And Users_Check(3) Then
            T_NumRec = MsgBox(LMessage(17), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            If T_NumRec = vbCancel Then Exit Sub
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = vbYes Then S_Save()
            Me.Cursor = Cursors.Default
            If Ok Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Turns Escape, F9 and F10 into presses of Exit, New and Save by focusing the button and
    ''' sending Enter to it. F9 and F10 do nothing while their button is disabled.
    ''' </summary>
    Private Sub FrmANA2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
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
    ''' Fills the currency, day, address, name and referral-kind lists, then loads the record chosen
    ''' by the caller through T_NumRec.
    ''' </summary>
    Private Sub FrmANA2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Read_Money(SMoney, RMoney, SolM)
        Read_Text_Where(SDay, "ACC_A", "Day", " Where Mos = 1")
        Read_Text_Where(Addr4, "ACC_A", "Addr4", " Where Mos = 1")
        Read_Text_Where(NameKh, "ACC_A", "NameKh", " Where Mos = 1")
        Read_Ras(KindR)

        NumRec = T_NumRec
        Fill_Card(True)
        ' Must run after NumRec is set, since it uses NumRec both to decide whether to show
        ' navigation and to find the starting position.
        FillDataSetAndView()
        ShowPosition()
    End Sub

    ''' <summary>
    ''' Looks up the name for a typed referrer code among ACC_A rows with Mos = 1. NameR becomes
    ''' empty when the code is blank or not found, and S_Save then drops the code.
    ''' </summary>
    Private Sub CodeR_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CodeR.TextChanged
        On Error Resume Next
        If CodeR.Text <> "" Then
            Dim RR As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlText(CodeR.Text) & "' And [Mos] = 1", "ACC_A", RR)
            If RR.Tables("ACC_A").Rows.Count > 0 Then
                NameR.Text = RR.Tables("ACC_A").Rows(0).Item("Name").ToString
            Else
                NameR.Text = ""
            End If
            RR.Clear()
        Else
            NameR.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Recomputes Bak from Sol, Rased and whether Maden is above or below Daen. Example: with Maden
    ''' 500, Daen 200, Sol 1000 and Rased 300, the first branch gives Bak = 1000 - 300 = 700. When
    ''' Maden equals Daen, only the last two branches can apply.
    ''' </summary>
    Private Sub Sol_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Sol.TextChanged
        On Error Resume Next
        If Val(Maden.Text) > Val(Daen.Text) And Val(Sol.Text) > 0 Then
            Bak.Text = Math.Abs(Val(Sol.Text)) - Val(Rased.Text)
        ElseIf Val(Maden.Text) < Val(Daen.Text) And Val(Sol.Text) > 0 Then
            Bak.Text = Val(Sol.Text) + Val(Rased.Text)
        ElseIf Val(Maden.Text) > Val(Daen.Text) And Val(Sol.Text) < 0 Then
            Bak.Text = Math.Abs(Val(Sol.Text)) + Val(Rased.Text)
        ElseIf Val(Maden.Text) < Val(Daen.Text) And Val(Sol.Text) < 0 Then
            Bak.Text = Math.Abs(Val(Sol.Text)) - Val(Rased.Text)
        ElseIf Val(Rased.Text) = 0 Then
            Bak.Text = Math.Abs(Val(Sol.Text))
        ElseIf Val(Sol.Text) = 0 Then
            Bak.Text = 0
        End If
    End Sub

    ''' <summary>
    ''' Keeps RMoney and SolM at the same position as SMoney, which relies on the three lists
    ''' holding matching entries in the same order.
    ''' </summary>
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        RMoney.SelectedIndex = SMoney.SelectedIndex
        SolM.SelectedIndex = SMoney.SelectedIndex
    End Sub

    ''' <summary>
    ''' Enter moves to the next control. F4, when the user check allows it, opens a lookup form and
    ''' copies the chosen code back.
    ''' </summary>
    Private Sub CodeR_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CodeR.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            ' The lookup form receives the current code, name and kind through the shared tCode,
            ' tName and tCodeR.
            Dim FrmALA As New FrmALA2
            tCode = CodeR.Text
            tName = NameR.Text
            tCodeR = Kind.Text
            Dim d As Integer = FrmALA.ShowDialog(Me)
            ' The DialogResult values OK (1) and Yes (6) match vbOK and vbYes. Column 1 of the
            ' selected grid row holds the chosen code, and setting it triggers CodeR_TextChanged
            ' to fill NameR.
            If d = vbOK Or d = vbYes Then CodeR.Text = FrmALA.DG.Item(1, FrmALA.DG.CurrentRow.Index).Value
        End If
    End Sub

    ''' <summary>
    ''' Enter in any of these controls acts as Tab, moving to the next control in tab order.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown, SCode.KeyDown, Addr1.KeyDown, Addr2.KeyDown, Addr3.KeyDown, Addr4.KeyDown, Addr5.KeyDown, Addr6.KeyDown, Fax.KeyDown, Nationality.KeyDown, Sol.KeyDown, Kind.KeyDown, Web.KeyDown, Identity.KeyDown, KindR.KeyDown, TSale.KeyDown, NameKh.KeyDown, NameKhE.KeyDown, SMoney.KeyDown, Phone1.KeyDown, Phone2.KeyDown, Phone3.KeyDown, SDay.KeyDown, TPay.KeyDown, Option3.KeyDown, Option4.KeyDown, PayPer.KeyDown, EMail.KeyDown, Discount.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    ''' <summary>
    ''' Lets through only backspace (8), minus (45) and the digits 0 to 9 (48 to 57); every other
    ''' key is dropped.
    ''' </summary>
    Private Sub SCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress, CodeR.KeyPress
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Drops the apostrophe key in these text fields, so it can only arrive by pasting.
    ''' </summary>
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Note.KeyPress, SName.KeyPress, Addr1.KeyPress, Addr2.KeyPress, Addr3.KeyPress, Addr4.KeyPress, Addr5.KeyPress, Addr6.KeyPress, Fax.KeyPress, Nationality.KeyPress, Web.KeyPress, Identity.KeyPress, NameKh.KeyPress, NameKhE.KeyPress, Phone1.KeyPress, Phone2.KeyPress, Phone3.KeyPress, SDay.KeyPress, EMail.KeyPress
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Same filter as for codes, plus the period (46), so decimal numbers can be typed.
    ''' </summary>
    Private Sub Sol_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Sol.KeyPress, PayPer.KeyPress, Discount.KeyPress
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Loads the browse list of record Numbers, ordered by Code, and selects the entry for NumRec.
    ''' A new card (NumRec 0) gets no list and the navigation panel is hidden.
    ''' </summary>
    Private Sub FillDataSetAndView()
        On Error Resume Next
        Dim RMO As Integer = 0
        If NumRec <> 0 Then
            Id_Number.Sorted = False
            ' A query already stored in GSearch(2) is reused as is, so a filtered set chosen
            ' elsewhere decides the browse order; the default query is stored there for later
            ' calls.
            If GSearch(2) = "" Then
                GSearch(2) = "SELECT Number FROM ACC_A Where Mos = 1" & SSP(14) & " Order By Code"
            End If
            Read_To_DataSet(GSearch(2), "ACC_A", DS)
            For I As Integer = 0 To DS.Tables("ACC_A").Rows.Count - 1
                Id_Number.Items.Add(DS.Tables("ACC_A").Rows(I).Item("Number").ToString)
                ' When NumRec is not in the list, RMO stays 0 and the first entry is selected.
                If NumRec = DS.Tables("ACC_A").Rows(I).Item("Number").ToString Then RMO = I
            Next
            DS.Clear()
            Id_Number.SelectedIndex = RMO
        Else
            FlowLayoutPanel1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Shows a one-based position, for example index 4 of 10 items gives "5  Of  10".
    ''' </summary>
    Private Sub ShowPosition()
        SFindText.Text = Id_Number.SelectedIndex + 1 & "  Of  " & Id_Number.Items.Count
    End Sub

    ''' <summary>
    ''' Each Move button changes the selected index, updates the position text, and loads the Number
    ''' at that index via the list's Text. Previous and Next do nothing at either end of the list.
    ''' </summary>
    Private Sub MoveFirst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveFirst.Click
        Id_Number.SelectedIndex = 0
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub

    Private Sub MovePrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MovePrevious.Click
        If Id_Number.SelectedIndex > 0 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex - 1
            ShowPosition()
            NumRec = Id_Number.Text
            Fill_Card(True)
        End If
    End Sub

    Private Sub MoveNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveNext.Click
        If Id_Number.SelectedIndex < Id_Number.Items.Count - 1 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex + 1
            ShowPosition()
            NumRec = Id_Number.Text
            Fill_Card(True)
        End If
    End Sub

    Private Sub MoveLast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveLast.Click
        Id_Number.SelectedIndex = Id_Number.Items.Count - 1
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub

    ''' <summary>
    ''' Reads two numbers from Web and opens a Google Maps query for that point. The text must have
    ''' six characters before each number, with a comma between the two parts. For example,
    ''' "AAAAAA12.5,BBBBBB30.2" gives 12.5 and 30.2.
    ''' </summary>
    Private Sub Label11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label11.Click
        If Web.Text.Trim.IndexOf(",") < 6 Then Exit Sub
        ' The first number sits between the sixth character and the comma; in the example the
        ' comma is at index 10, so four characters from position 7 give "12.5".
        Dim x1 As String = Mid(Web.Text.Trim, 7, Web.Text.Trim.IndexOf(",") - 6)
        Dim xx1 As Double = Val(x1)

        ' The second number starts seven characters after the comma (the comma plus a
        ' six-character prefix); in the example R = 21 - 10 - 7 = 4, read from position 18.
        Dim R As Integer = Web.Text.Trim.Length - Web.Text.Trim.IndexOf(",") - 7
        If R < 0 Then R = 0
        Dim x2 As String = Mid(Web.Text.Trim, Web.Text.Trim.IndexOf(",") + 8, R)
        Dim xx2 As Double = Val(x2)

        ' A value that Val reads as zero, including text that is not a number, stops the map from
        ' opening.
        If xx1 <> 0 And xx2 <> 0 Then Process.Start("http://maps.google.com/maps?q=" & xx1 & "%2C" & xx2, "Default")
    End Sub

End Class
