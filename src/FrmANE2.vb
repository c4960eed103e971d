' A customer card form that loads one ACC_A row into its controls, checks and saves edits back to
' it, and steps through a list of customer rows. Fill_Card reads the row picked by NumRec, or
' prepares a blank card when none matches, then calls Majed to set which buttons and balance
' fields are available. S_Save validates the card, runs Is_Older for duplicate checks, writes the
' row, and carries a changed code or name over to the other tables that refer to it. The
' module-level Ok flag tells CmdNew and CmdExit whether that save went through. Navigation uses
' the off-screen Id_Number list filled once at load.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports SALES.MdlConnection
''' <summary>
''' Works on SQL Server, Access or MySQL through the shared command and reader objects of
''' MdlConnection, switching on DatabaseType for each direct query.
''' </summary>
Public Class FrmANE2
    ''' <summary>
    ''' Shared by Fill_Card and FillDataSetAndView; each clears it after reading, so the next read
    ''' starts from an empty table.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' NumRec is the Number of the row on the card, with 0 meaning a card not yet stored. Ok and
    ''' Oky1 carry the results of Is_Older and S_Save to the callers. SolM and RMoney are off-form
    ''' lists kept at the same index as SMoney. LCode and LName hold the code and name as last
    ''' loaded or saved, so S_Save can spot a rename. Id_Number holds row Numbers in navigation
    ''' order.
    ''' </summary>
    Dim NumRec As Long = 0, Ok, Oky1 As Boolean, SolM As New ListBox, RMoney As New ListBox, LCode, LName As String, Id_Number As New ListBox
    ''' <summary>
    ''' Doubles each single quote so the value stays inside a quoted SQL literal, e.g. O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Function Sql_Text(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function
    ''' <summary>
    ''' MR True resets currency, customer type, sale type and the reference fields to the user's
    ''' defaults. MR False, used by CmdNew, keeps them from the previous card so a run of similar
    ''' customers needs less typing.
    ''' </summary>
    Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        If MR = True Then
            SMoney.Text = Users_Money
            KindE.Text = tCodeR
            TSaleE.Text = Users_SalePriceE
            NameKh.Text = ""
            CodeR.Text = ""
            NameR.Text = ""
            KindR.Text = ""
        End If
        ' Falls back to the first customer type when no default text was set.
        If KindE.Text = "" Then KindE.SelectedIndex = 0
        SCode.Text = ""
        SName.Text = ""
        LCode = ""
        TPayE.Text = "By Credit"
        ' Numeric boxes are reset to 0 and PayPer to 20, so a new card never saves empty numeric
        ' text.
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
        SRasedE.Text = ""
        Web.Text = ""
        PayPer.Text = 20
        Daen.Text = 0
        Bak.Text = 0
        Rased.Text = 0
        NoName.Checked = False
        NameKhE.Text = ""
        LName = ""
        ' Clearing first means only a failure of this read ends the sub early, and in that case DS
        ' is not cleared and Majed is not called.
        Err.Clear()
        ' With NumRec 0 no row matches, so the Else branch below prepares a new card.
        Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumRec, "ACC_A", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("ACC_A").Rows.Count > 0 Then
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
            KindE.Text = DS.Tables("ACC_A").Rows(0).Item("KindE").ToString
            KindR.Text = DS.Tables("ACC_A").Rows(0).Item("KindR").ToString
            ' The stored text is converted to Boolean implicitly; under On Error Resume Next a
            ' value that can't be converted leaves the box as it was reset above.
            SP.Checked = DS.Tables("ACC_A").Rows(0).Item("SP").ToString
            NoName.Checked = DS.Tables("ACC_A").Rows(0).Item("NoName").ToString
            Maden.Text = DS.Tables("ACC_A").Rows(0).Item("Maden").ToString
            Daen.Text = DS.Tables("ACC_A").Rows(0).Item("Daen").ToString
            Bak.Text = DS.Tables("ACC_A").Rows(0).Item("Bak").ToString
            Rased.Text = DS.Tables("ACC_A").Rows(0).Item("Rased").ToString
            SRasedE.Text = DS.Tables("ACC_A").Rows(0).Item("SRasedE").ToString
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
            TSaleE.Text = DS.Tables("ACC_A").Rows(0).Item("TSaleE").ToString
            Discount.Text = DS.Tables("ACC_A").Rows(0).Item("Discount").ToString
            ' Gift picks one of the two option buttons, and both are set explicitly so they never
            ' end up checked together.
            If CBool(DS.Tables("ACC_A").Rows(0).Item("Gift").ToString) Then
                Option4.Checked = True : Option3.Checked = False
            Else
                Option3.Checked = True : Option4.Checked = False
            End If
            TPayE.Text = DS.Tables("ACC_A").Rows(0).Item("TPayE").ToString
            SDay.Text = DS.Tables("ACC_A").Rows(0).Item("Day").ToString
            PayPer.Text = DS.Tables("ACC_A").Rows(0).Item("PayPer").ToString
            ' The title shows who last saved the row and when; if LastDate can't be parsed as a
            ' date, the statement is skipped and the previous title stays.
            Me.Text = "Customer Card / " & DS.Tables("ACC_A").Rows(0).Item("UserName").ToString & " - " & Format(CDate(DS.Tables("ACC_A").Rows(0).Item("LastDate").ToString), R_Date)
        Else
            ' A blank card gets its code from Read_SCode, the same call S_Save uses when the code
            ' box is empty or taken.
            SCode.Text = Read_SCode("", "", "", "1", True, "ACC_A")
            Me.Text = "Customer Card /  " & Users_UserName & " - New"
        End If
        DS.Clear()
        ' Runs after loading because Majed reads NumRec to decide which buttons apply.
        Majed()
    End Sub
    ''' <summary>
    ''' Sets permissions for the current card and is called again after every save, since a first
    ''' save turns NumRec from 0 into a real Number.
    ''' </summary>
    Sub Majed()
        CmdSave.Enabled = New_Edit(1)
        CmdNew.Enabled = Users_EmpChk(13)
        ' Price and Move work on the stored code, so they stay off until the card has a row.
        If NumRec > 0 Then
            CmdPrice.Enabled = Users_CheckL(0)
            CmdMove.Enabled = Users_CheckL(153)
        Else
            CmdPrice.Enabled = False
            CmdMove.Enabled = False
        End If
        ' All five balance fields share a single permission check, so they are shown or hidden
        ' together.
        Maden.Visible = Users_EmpChk(16)
        Daen.Visible = Users_EmpChk(16)
        Rased.Visible = Users_EmpChk(16)
        SRasedE.Visible = Users_EmpChk(16)
        Bak.Visible = Users_EmpChk(16)
    End Sub
    ''' <summary>
    ''' Sets Ok False when another row already has this code, and Oky1 False when another row has
    ''' this Nationality text. Both start True, so a check that is skipped counts as passed.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        Ok = True : Oky1 = True
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] From [ACC_A] Where [Code] = '" & Sql_Text(SCode.Text) & "'"
            GDR = GSQLCmd.ExecuteReader
            ' Only the first matching row is read; a match whose Number equals NumRec is the card
            ' itself, so saving an unchanged code is allowed.
            GDR.Read()
            If GDR.HasRows = False Then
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
            AccessCmd.CommandText = "Select [Number] From [ACC_A] Where [Code] = '" & Sql_Text(SCode.Text) & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows = False Then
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
            MySQLCmd.CommandText = "Select Number From ACC_A Where Code = '" & Sql_Text(SCode.Text) & "'"
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows = False Then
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
        ' The second lookup runs only when the code passed and Nationality is filled in, so an
        ' empty Nationality never counts as a duplicate.
        If Ok = True And Nationality.Text <> "" Then
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select [Number] From [ACC_A] Where [Nationality] = '" & Sql_Text(Nationality.Text) & "'"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                If GDR.HasRows = False Then
                    Oky1 = True
                Else
                    If GDR.Item("Number") = NumRec Then
                        Oky1 = True
                    ElseIf GDR.Item("Number") <> NumRec Then
                        Oky1 = False
                    End If
                End If
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select [Number] From [ACC_A] Where [Nationality] = '" & Sql_Text(Nationality.Text) & "'"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows = False Then
                    Oky1 = True
                Else
                    If AccessDR.Item("Number") = NumRec Then
                        Oky1 = True
                    ElseIf AccessDR.Item("Number") <> NumRec Then
                        Oky1 = False
                    End If
                End If
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Number From ACC_A Where Nationality = '" & Sql_Text(Nationality.Text) & "'"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows = False Then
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
    End Sub
    ''' <summary>
    ''' Opens the connection, validates, inserts an empty row when the card is new, then updates
    ''' every column, all before Close_Net. Leaves Ok False on any validation failure so CmdNew and
    ''' CmdExit keep the card open.
    ''' </summary>
    Private Sub S_Save()
        On Error Resume Next
        Open_Net()
        Dim vExists As Boolean
        ' An empty code is filled before the duplicate checks, so it is the generated code that
        ' gets checked and saved.
        If SCode.Text.Trim = "" Then SCode.Text = Read_SCode("", "", "", "1", True, "ACC_A")
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM ACC_A Where [CodeR] = '" & Sql_Text(LCode) & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            ' vExists is True when no row has the old code LCode in CodeR, and False when some
            ' rows still refer to it.
            vExists = GDR.HasRows <> True
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM ACC_A Where [CodeR] = '" & Sql_Text(LCode) & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            vExists = AccessDR.HasRows <> True
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM ACC_A Where CodeR = '" & Sql_Text(LCode) & "'"
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            vExists = MyDR.HasRows <> True
            MyDR.Close()
        End If
        If SName.Text.Trim = "" Then
            MsgBox("Type customer name !", MsgBoxStyle.Exclamation, STitle)
            SName.Focus() : Ok = False
        ElseIf KindE.Text = "" Then
            MsgBox("Type customer type !", MsgBoxStyle.Exclamation, STitle)
            KindE.Focus() : Ok = False
        ElseIf SMoney.Text = "" Then
            MsgBox("Type the currency name !", MsgBoxStyle.Exclamation, STitle)
            SMoney.Focus() : Ok = False
        Else
            ' Is_Older only runs once name, type and currency are filled in.
            Is_Older()
            If Ok = True And Oky1 = True Then
                ' Add_Rec_Empty gives a new Number, and the full update below then fills that row,
                ' so saving inserts a row and then updates it.
                If NumRec = 0 Then NumRec = Add_Rec_Empty(10, "ACC_A")
                ' Rows that name this customer through CodeR are pointed to the new code and name
                ' before the main update; this is skipped for a card that was never stored, where
                ' LCode is empty.
                If vExists = False And LCode <> "" Then
                    Data_UpDate("ACC_A", "[NameR] = '" & Sql_Text(SName.Text) & "', [CodeR] = '" & Sql_Text(SCode.Text) & "'", _
                                " Where [CodeR] = '" & Sql_Text(LCode) & "'")
                End If
                ' NameR is filled by the CodeR lookup only when the code matches a Mos = 1 row, so
                ' an unmatched CodeR is saved as empty.
                If NameR.Text = "" Then CodeR.Text = ""
                ' Numeric fields go through Val, so text that isn't a number is saved as 0, and
                ' "12abc" as 12. Kind, TSale and TPay are written through To_Arabic next to their
                ' E columns. Mos is set to 1, which the CodeR lookup, the load-time lists and the
                ' navigation query all filter on. RMoney.Text is the entry at the same index as
                ' the chosen SMoney.
                Data_UpDate("ACC_A", "[Mos] = 1, [Code] = '" & Sql_Text(SCode.Text) & "', [Name] = '" & Sql_Text(SName.Text) & "', [CodeR] = '" & Sql_Text(CodeR.Text) & "', [NameR] = '" & Sql_Text(NameR.Text) _
                            & "', [NameKh] = '" & Sql_Text(NameKh.Text) & "', [NameKhE] = '" & Sql_Text(NameKhE.Text) & "', [Sol] = " & Val(Sol.Text) _
                            & ", [Bak] = " & Val(Bak.Text) & ", [Money] = '" & Sql_Text(SMoney.Text) & "', [RMoney] = '" & Sql_Text(RMoney.Text) & "', [KindE] = '" & Sql_Text(KindE.Text) & "', [Kind] = '" & To_Arabic(KindE.Text) & "', [KindR] = '" & Sql_Text(KindR.Text) & "', [Note] = '" & Sql_Text(Note.Text) _
                            & "', [Nationality] = '" & Sql_Text(Nationality.Text) & "', [Phone1] = '" & Sql_Text(Phone1.Text) & "', [Phone2] = '" & Sql_Text(Phone2.Text) _
                            & "', [Phone3] = '" & Sql_Text(Phone3.Text) & "', [Fax] = '" & Sql_Text(Fax.Text) & "', [Identity] = '" & Sql_Text(Identity.Text) & "', [EMail] = '" & Sql_Text(EMail.Text) _
                            & "', [Web] = '" & Sql_Text(Web.Text) & "', [Addr1] = '" & Sql_Text(Addr1.Text) & "', [Addr2] = '" & Sql_Text(Addr2.Text) & "', [Addr3] = '" & Sql_Text(Addr3.Text) _
                            & "', [Addr4] = '" & Sql_Text(Addr4.Text) & "', [Addr5] = '" & Sql_Text(Addr5.Text) & "', [Addr6] = '" & Sql_Text(Addr6.Text) & "', [TSaleE] = '" & Sql_Text(TSaleE.Text) _
                            & "', [TSale] = '" & To_Arabic(TSaleE.Text) & "', [Discount] = " & Val(Discount.Text) & ", [Gift] = " & Change_To_String(Option4.Checked) _
                            & ", [TPayE] = '" & Sql_Text(TPayE.Text) & "', [TPay] = '" & To_Arabic(TPayE.Text) & "', [Day] = '" & Sql_Text(SDay.Text) & "', [PayPer] = " & Val(PayPer.Text) _
                            & ", [SP] = " & Change_To_String(SP.Checked) & ", [Tools] = " & Change_To_String(False) & ", [NoName] = " & Change_To_String(NoName.Checked) _
                            & ", [UserName] = '" & Sql_Text(Users_UserName) & "'" & ", [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
                Is_Save(1) = True
                ' Copies a changed code or name to the linked tables. Most matches use the card's
                ' Number, but Stock_D is matched by the old code, so LCode must still hold the
                ' code as loaded at this point.
                If LCode <> "" And (LCode <> SCode.Text Or LName <> SName.Text) Then
                    Data_UpDate("ACC_E", "[Code] = '" & Sql_Text(SCode.Text) & "', [Name] = '" & Sql_Text(SName.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)
                    Data_UpDate("ACC_K", "[Code1] = '" & Sql_Text(SCode.Text) & "', [Name1] = '" & Sql_Text(SName.Text) & "'", " Where [Code1] <> '' And [NumCode1] = " & NumRec)
                    Data_UpDate("ACC_K", "[Code2] = '" & Sql_Text(SCode.Text) & "', [Name2] = '" & Sql_Text(SName.Text) & "'", " Where [Code2] <> '' And [NumCode2] = " & NumRec)
                    Data_UpDate("ACC_K", "[Code3] = '" & Sql_Text(SCode.Text) & "', [Name3] = '" & Sql_Text(SName.Text) & "'", " Where [Code3] <> '' And [NumCode3] = " & NumRec)
                    Data_UpDate("ACC_S", "[Code1] = '" & Sql_Text(SCode.Text) & "', [Name1] = '" & Sql_Text(SName.Text) & "'", " Where [Code1] <> '' And [NumCode1] = " & NumRec)
                    Data_UpDate("ACC_S", "[Code2] = '" & Sql_Text(SCode.Text) & "', [Name2] = '" & Sql_Text(SName.Text) & "'", " Where [Code2] <> '' And [NumCode2] = " & NumRec)
                    Data_UpDate("Stock_D", "[CodeA] = '" & Sql_Text(SCode.Text) & "'", " Where [CodeA] = '" & Sql_Text(LCode) & "'")
                    Data_UpDate("Stock_F", "[Code] = '" & Sql_Text(SCode.Text) & "', [Name] = '" & Sql_Text(SName.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)
                    Data_UpDate("Stock_F", "[CCode] = '" & Sql_Text(SCode.Text) & "', [Customer] = '" & Sql_Text(SName.Text) & "'", " Where [CCode] <> '' And [NCustomer] = " & NumRec)
                    Data_UpDate("Stock_L", "[Code] = '" & Sql_Text(SCode.Text) & "', [Name] = '" & Sql_Text(SName.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)
                End If
                ' Updating LCode and LName here makes the next save compare against what was just
                ' written, so an unchanged card doesn't run the copy again.
                SCode.Focus() : LCode = SCode.Text : LName = SName.Text : Majed()
            ElseIf Ok = False Then
                MsgBox("Customer code entry already exists, will be changed automatically, save again !", MsgBoxStyle.Exclamation, STitle)
                ' The box gets a fresh value from Read_SCode and the user must save again; nothing
                ' was written.
                SCode.Text = Read_SCode("", "", "", "1", True, "ACC_A")
                SCode.Focus()
                Ok = False
            ElseIf Oky1 = False Then
                MsgBox("Barcode entry already exists !", MsgBoxStyle.Exclamation, STitle)
                Nationality.Focus()
                Ok = False
            End If
        End If
        Close_Net()
    End Sub
    ''' <summary>
    ''' If saving is possible and Users_Check(0) allows the prompt, the user picks Yes, No or
    ''' Cancel, the MsgBox results 6, 7 and 2. Cancel keeps the card, Yes saves first, and No
    ''' discards the edits.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            ' T_NumRec is reused here for the dialog result; the form takes it as the record
            ' number only when it loads.
            If T_NumRec = 2 Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = 6 Then S_Save()
        End If
        ' A save that failed validation leaves Ok False, so the edited card stays on screen.
        If Ok = True Then
            ' Fill_Card(False) keeps the previous card's currency, type and reference fields on
            ' the new blank card.
            New_Edit(1) = True : NumRec = 0 : Fill_Card(False) : SCode.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor
        S_Save()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub CmdMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdMove.Click
        Dim ID As New FrmIAE2
        ' The code goes through the global tCode, so FrmIAE2 must read it before anything else
        ' changes it.
        tCode = SCode.Text
        ' Users_Check(10) decides whether the window is modeless or modal.
        If MdlConnection.Users_Check(10) = True Then
            ID.Show(Me)
        Else
            ID.ShowDialog(Me)
        End If
    End Sub
    Private Sub CmdPrice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrice.Click
        On Error Resume Next
        If SCode.Text = "" Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.No Then Exit Sub
        Open_Net()
        ' Deletes every Stock_D row whose CodeA is this card's code, the same key S_Save updates
        ' when the code changes.
        Data_Delete("Stock_D", " Where [CodeA] = '" & Sql_Text(SCode.Text) & "'")
        Close_Net()
    End Sub
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' Same Yes, No or Cancel prompt as CmdNew; a failed save leaves Ok False and keeps the
        ' form open.
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            T_NumRec = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If T_NumRec = 2 Then Exit Sub
            Ok = True : Me.Cursor = Cursors.WaitCursor
            If T_NumRec = 6 Then S_Save()
            Me.Cursor = Cursors.Default
            If Ok = True Then Me.Close()
        Else : Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Each shortcut focuses its button and sends Enter, so F9 and F10 act only while those buttons
    ''' are enabled, and Escape always goes through the exit prompt.
    ''' </summary>
    Private Sub FrmANE2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            CmdExit.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus() : SendKeys.Send("{Enter}")
        End If
    End Sub
    ''' <summary>
    ''' The currency lists and lookup lists are filled before Fill_Card, so text set from the row or
    ''' from the defaults can match their entries. The caller hands over the Number to open through
    ''' T_NumRec.
    ''' </summary>
    Private Sub FrmANE2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Read_Money(SMoney, RMoney, SolM)
        Read_Text_Where(SDay, "ACC_A", "Day", " Where Mos = 1")
        Read_Text_Where(Addr4, "ACC_A", "Addr4", " Where Mos = 1")
        Read_Text_Where(NameKh, "ACC_A", "NameKh", " Where Mos = 1")
        Read_Ras(KindR)
        NumRec = T_NumRec : Fill_Card(True)
        ' Builds the navigation list after the card is loaded, because it looks for NumRec to find
        ' the starting position.
        FillDataSetAndView()
        ShowPosition()
    End Sub
    ''' <summary>
    ''' Runs on every change to CodeR, including one set by Fill_Card or the F4 picker, and fills
    ''' NameR from the Mos = 1 row with that code. The local DS keeps this lookup apart from the
    ''' form's shared DataSet.
    ''' </summary>
    Private Sub CodeR_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CodeR.TextChanged
        On Error Resume Next
        If CodeR.Text <> "" Then
            Dim DS As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Sql_Text(CodeR.Text) & "' And [Mos] = 1", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                NameR.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
            Else : NameR.Text = ""
            End If
            DS.Clear()
        Else : NameR.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Recomputes Bak from Sol and Rased, with the direction set by comparing Maden and Daen. For
    ''' example Maden 500, Daen 200, Sol 100, Rased 300 gives Bak = 100 - 300 = -200. When Maden
    ''' equals Daen and both Sol and Rased are non-zero, no branch matches and Bak keeps its value.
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
    ''' Keeps RMoney and SolM at the same index as SMoney, which S_Save relies on when it saves
    ''' RMoney.Text.
    ''' </summary>
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        RMoney.SelectedIndex = SMoney.SelectedIndex : SolM.SelectedIndex = SMoney.SelectedIndex
    End Sub
    Private Sub CodeR_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CodeR.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
        ' F4 opens the FrmALE2 picker and passes the current code, name and customer type through
        ' globals. Setting CodeR.Text afterwards fires CodeR_TextChanged, which fills NameR.
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) = True Then
            Dim ID As New FrmALE2, RT As Integer
            tCode = CodeR.Text : tName = NameR.Text : tCodeR = KindE.Text
            ' The dialog result is stored as an Integer and compared with OK or Yes, so any other
            ' way of closing the picker leaves CodeR unchanged.
            RT = ID.ShowDialog(Me)
            ' Column 1 of the picker's current row is taken as the main customer code.
            If RT = Windows.Forms.DialogResult.OK Or RT = Windows.Forms.DialogResult.Yes Then
                CodeR.Text = ID.DG(1, ID.DG.CurrentRow.Index).Value
            End If
        End If
    End Sub
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Phone3.KeyDown, Phone2.KeyDown, Phone1.KeyDown, _
    Addr6.KeyDown, Addr5.KeyDown, Addr4.KeyDown, Addr3.KeyDown, Addr2.KeyDown, Addr1.KeyDown, Option4.KeyDown, Option3.KeyDown, Nationality.KeyDown, NameKhE.KeyDown, _
    TSaleE.KeyDown, Discount.KeyDown, TPayE.KeyDown, SDay.KeyDown, PayPer.KeyDown, SCode.KeyDown, NameKh.KeyDown, SName.KeyDown, Identity.KeyDown, _
    KindR.KeyDown, Sol.KeyDown, EMail.KeyDown, Web.KeyDown, Fax.KeyDown, KindE.KeyDown, SMoney.KeyDown
        ' Enter moves focus to the next control in tab order, across all the listed fields.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    ''' <summary>
    ''' Code boxes accept only backspace (8), hyphen (45) and digits (48 to 57); any other key, such
    ''' as "A", is dropped.
    ''' </summary>
    Private Sub SCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress, CodeR.KeyPress
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else : e.Handled = True
        End If
    End Sub
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles EMail.KeyPress, Phone3.KeyPress, Phone2.KeyPress, _
    Phone1.KeyPress, Addr6.KeyPress, Addr5.KeyPress, Addr4.KeyPress, Addr3.KeyPress, Addr2.KeyPress, Addr1.KeyPress, Note.KeyPress, NameKhE.KeyPress, NameKh.KeyPress, _
    SDay.KeyPress, Web.KeyPress, Fax.KeyPress, Identity.KeyPress, Nationality.KeyPress, SName.KeyPress
        ' Typing an apostrophe is blocked in the free-text fields.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
    Private Sub Sol_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Sol.KeyPress, _
    Discount.KeyPress, PayPer.KeyPress
        ' Numeric boxes also accept a period (46), so decimals such as 12.5 can be typed.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Loads the Number column of the navigation query into Id_Number and selects the entry equal
    ''' to NumRec. A new card (NumRec 0) gets no list, and the navigation panel is hidden.
    ''' </summary>
    Private Sub FillDataSetAndView()
        On Error Resume Next
        Dim I, S As Integer : S = 0
        If NumRec <> 0 Then
            Id_Number.Sorted = False
            ' A query already in GSearch(2) is reused as given; only when it is empty is the
            ' default Mos = 1 list, ordered by Code with SSP(14) added, built and stored there.
            If GSearch(2) = "" Then GSearch(2) = "SELECT Number FROM ACC_A Where Mos = 1" & SSP(14) & " Order By Code"
            Read_To_DataSet(GSearch(2), "ACC_A", DS)
            For I = 0 To DS.Tables("ACC_A").Rows.Count - 1
                Id_Number.Items.Add(DS.Tables("ACC_A").Rows(I).Item("Number").ToString)
                ' The Number text is compared with NumRec by implicit conversion; if nothing
                ' matches, S stays 0 and the first entry is selected.
                If NumRec = DS.Tables("ACC_A").Rows(I).Item("Number").ToString Then S = I
            Next I
            DS.Clear()
            Id_Number.SelectedIndex = S
        Else
            FlowLayoutPanel1.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Shows a 1-based position, e.g. index 2 in a list of 10 reads "3  Of  10".
    ''' </summary>
    Private Sub ShowPosition()
        SFindText.Text = Id_Number.SelectedIndex + 1 & "  Of  " & Id_Number.Items.Count
    End Sub
    Private Sub MoveFirst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveFirst.Click
        Id_Number.SelectedIndex = 0 : ShowPosition()
        ' Each move selects an entry, refreshes the position text, converts the entry's Number to
        ' NumRec and reloads the card with Fill_Card(True), which drops unsaved edits without a
        ' prompt.
        NumRec = Id_Number.Text : Fill_Card(True)
    End Sub
    Private Sub MovePrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MovePrevious.Click
        ' Stops at the first entry instead of wrapping around.
        If Id_Number.SelectedIndex > 0 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex - 1 : ShowPosition()
            NumRec = Id_Number.Text : Fill_Card(True)
        End If
    End Sub
    Private Sub MoveNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveNext.Click
        ' Stops at the last entry instead of wrapping around.
        If Id_Number.SelectedIndex < (Id_Number.Items.Count - 1) Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex + 1 : ShowPosition()
            NumRec = Id_Number.Text : Fill_Card(True)
        End If
    End Sub
    Private Sub MoveLast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveLast.Click
        ' Selects the last index, which is Count - 1, then reloads the card the same way as the
        ' other moves.
        Id_Number.SelectedIndex = Id_Number.Items.Count - 1 : ShowPosition()
        NumRec = Id_Number.Text : Fill_Card(True)
    End Sub
End Class
