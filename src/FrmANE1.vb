' A supplier-card form that shows, edits and saves one ACC_A row, chosen by the shared record
' number NumRec. Load fills the currency lists, takes NumRec from T_NumRec, fills the controls
' through Fill_Card, then builds the hidden Id_Number list that the Move buttons step through.
' Save checks the code with Is_Older, inserts an empty row when NumRec is 0 and then updates it.
' When the code or name has changed, it also rewrites the copies held in other tables. The Ok
' field carries the outcome of Is_Older and S_Save back to CmdNew and CmdExit, and DS is reused
' for every read and cleared after each one.
Imports System.Data
Imports System
Imports System.Data.DataTable
Imports System.Data.SqlClient
Public Class FrmANE1
    ''' <summary>
    ''' Result flag shared across methods: CmdNew and CmdExit set it True before S_Save may run, and
    ''' go on to clear or close the form only if it is still True afterwards.
    ''' </summary>
    Dim Ok As Boolean
    Dim DS As New DataSet
    ''' <summary>
    ''' Number of the row on screen; 0 means an unsaved new record, so S_Save inserts a row first
    ''' and Majed disables CmdMove.
    ''' </summary>
    Dim NumRec As Long = 0
    ''' <summary>
    ''' SolM and RMoney are hidden lists filled by Read_Money together with SMoney and kept at
    ''' SMoney's index, so RMoney.Text is the value saved to [RMoney] for the chosen currency.
    ''' </summary>
    Dim SolM As New ListBox
    Dim RMoney As New ListBox
    ''' <summary>
    ''' LCode and LName hold the code and name as last loaded or saved; S_Save compares against them
    ''' to decide whether other tables need the new values, and an empty LCode means nothing to
    ''' propagate.
    ''' </summary>
    Dim LCode As String
    Dim LName As String
    ''' <summary>
    ''' Hidden list of record numbers in navigation order; its SelectedIndex is the current
    ''' position.
    ''' </summary>
    Dim Id_Number As New ListBox
    ''' <summary>
    ''' Doubles single quotes so the text fits inside a quoted SQL literal, e.g. O'Neil becomes
    ''' O''Neil; Nothing becomes an empty string.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        Return If(Value, "").Replace("'", "''")
    End Function
    ''' <summary>
    ''' With MR True, NameKh, SMoney and TSaleE are reset to the user defaults; with False (from
    ''' CmdNew) they keep their current values. All other fields are always cleared before the row
    ''' is read.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        If MR = True Then
            NameKh.Text = ""
            SMoney.Text = Users_Money
            TSaleE.Text = Users_PurPriceE
        End If
        Discount.Text = 0
        SP.Checked = 0
        SCode.Text = "" : SName.Text = "" : LCode = "" : Addr1.Text = "" : Addr2.Text = ""
        Addr3.Text = "" : Addr6.Text = "" : Fax.Text = "" : Phone1.Text = "" : Phone2.Text = ""
        Phone3.Text = "" : Note.Text = "" : Maden.Text = 0 : SRasedE.Text = "" : Daen.Text = 0 : Rased.Text = 0 : NameKhE.Text = "" : LName = ""
        ' Err is cleared so the check below reflects only the read; if the read fails, the form
        ' stays cleared and Majed is not called.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumRec, "ACC_A", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("ACC_A").Rows.Count > 0 Then
            LCode = DS.Tables("ACC_A").Rows(0).Item("Code").ToString : LName = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
            SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString : SCode.Text = DS.Tables("ACC_A").Rows(0).Item("Code").ToString
            NameKh.Text = DS.Tables("ACC_A").Rows(0).Item("NameKh").ToString : NameKhE.Text = DS.Tables("ACC_A").Rows(0).Item("NameKhE").ToString
            SMoney.Text = DS.Tables("ACC_A").Rows(0).Item("Money").ToString : SP.Checked = DS.Tables("ACC_A").Rows(0).Item("SP").ToString
            Maden.Text = DS.Tables("ACC_A").Rows(0).Item("Maden").ToString : Daen.Text = DS.Tables("ACC_A").Rows(0).Item("Daen").ToString
            Rased.Text = DS.Tables("ACC_A").Rows(0).Item("Rased").ToString : SRasedE.Text = DS.Tables("ACC_A").Rows(0).Item("SRasedE").ToString
            Note.Text = DS.Tables("ACC_A").Rows(0).Item("Note").ToString
            Phone1.Text = DS.Tables("ACC_A").Rows(0).Item("Phone1").ToString : Phone2.Text = DS.Tables("ACC_A").Rows(0).Item("Phone2").ToString : Phone3.Text = DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString : Fax.Text = DS.Tables("ACC_A").Rows(0).Item("Fax").ToString
            Addr1.Text = DS.Tables("ACC_A").Rows(0).Item("Addr1").ToString : Addr2.Text = DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString : Addr3.Text = DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString : Addr6.Text = DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString
            TSaleE.Text = DS.Tables("ACC_A").Rows(0).Item("TSaleE").ToString : Discount.Text = DS.Tables("ACC_A").Rows(0).Item("Discount").ToString
            ' If LastDate does not convert with CDate, On Error Resume Next skips this assignment
            ' and the caption keeps its previous text.
            Text = "Supplier Card / " & DS.Tables("ACC_A").Rows(0).Item("UserName").ToString & " - " & Format(CDate(DS.Tables("ACC_A").Rows(0).Item("LastDate").ToString), R_Date)
        Else
            ' No row found (new record or missing number): a fresh code is generated and the
            ' caption marks the card as New.
            SCode.Text = Read_SCode("", "", "", "2", True, "ACC_A")
            Text = "Supplier Card /  " & Users_UserName & " - New"

        End If
        ' DS is shared with FillDataSetAndView, so it is emptied after each use.
        DS.Clear()
        Majed()
    End Sub
    Private Sub Majed()
        ' Buttons and the balance fields follow permission lookups; CmdMove is allowed only for a
        ' saved record (NumRec > 0).
        CmdSave.Enabled = New_Edit(0) : CmdNew.Enabled = Users_CheckL(1)
        If NumRec > 0 Then CmdMove.Enabled = Users_CheckL(153) Else CmdMove.Enabled = False
        Maden.Visible = Users_CheckL(6) : Daen.Visible = Users_CheckL(6) : Rased.Visible = Users_CheckL(6) : SRasedE.Visible = Users_CheckL(6)
    End Sub
    ''' <summary>
    ''' Sets Ok True when no row has this code or the first row found is this record; otherwise
    ''' False. Example: code 105 already on Number 7 while NumRec is 0 gives False. If the query
    ''' raises, Ok keeps its earlier value.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] From [ACC_A] Where [Code] = '" & SqlText(SCode.Text) & "'" : GDR = GSQLCmd.ExecuteReader : GDR.Read()
            If Not GDR.HasRows Then
                Ok = True
            Else
                If GDR.Item("Number") = NumRec Then Ok = True
                If GDR.Item("Number") <> NumRec Then Ok = False
            End If
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "Select [Number] From [ACC_A] Where [Code] = '" & SqlText(SCode.Text) & "'" : AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
            If Not AccessDR.HasRows Then
                Ok = True
            Else
                If AccessDR.Item("Number") = NumRec Then Ok = True
                If AccessDR.Item("Number") <> NumRec Then Ok = False
            End If
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "Select Number From ACC_A Where Code = '" & SqlText(SCode.Text) & "'"
            MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
            If Not MyDR.HasRows Then
                Ok = True
            Else
                If MyDR.Item("Number") = NumRec Then Ok = True
                If MyDR.Item("Number") <> NumRec Then Ok = False
            End If
            MyDR.Close()
        End If

    End Sub
    Private Sub S_Save()
        On Error Resume Next
        Open_Net()
        ' A blank code is generated before validation, so Is_Older never checks an empty code.
        If SCode.Text.Trim = "" Then SCode.Text = Read_SCode("", "", "", "2", True, "ACC_A")
        If SName.Text.Trim = "" Then
            MsgBox("Type Supplier name !", vbExclamation, STitle) : SName.Focus() : Ok = False
        ElseIf SMoney.Text = "" Then
            MsgBox("Type the currency name !", vbExclamation, STitle) : SMoney.Focus() : Ok = False
        Else
            Is_Older()
            If Ok Then
                ' Add_Rec_Empty returns the new row's Number; keeping it in NumRec makes the
                ' UPDATE below, and later saves, target that row.
                If NumRec = 0 Then NumRec = Add_Rec_Empty(10, "ACC_A")
                ' Val makes Discount numeric (Val("12.5x") is 12.5, "abc" is 0); TSale is stored
                ' as To_Arabic of TSaleE, and Mos is always written as 2.
                Data_UpDate("ACC_A", "[Mos] = 2, [Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "', [NameKh] = '" & SqlText(NameKh.Text) & "', [NameKhE] = '" & SqlText(NameKhE.Text) & "', [Money] = '" & SMoney.Text & "', [RMoney] = '" & RMoney.Text & "', [Note] = '" & SqlText(Note.Text) & "', [Phone1] = '" & SqlText(Phone1.Text) & "', [Phone2] = '" & SqlText(Phone2.Text) & "', [Phone3] = '" & SqlText(Phone3.Text) & "', [Fax] = '" & SqlText(Fax.Text) & "', [Addr1] = '" & SqlText(Addr1.Text) & "', [Addr2] = '" & SqlText(Addr2.Text) & "', [Addr3] = '" & SqlText(Addr3.Text) & "', [Addr6] = '" & SqlText(Addr6.Text) & "', [TSaleE] = '" & TSaleE.Text & "', [TSale] = '" & To_Arabic(TSaleE.Text) & "', [Discount] = " & Val(Discount.Text) & ", [SP] = " & Change_To_String(SP.Checked) & ", [Tools] = " & Change_To_String(False) & ", [UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
                Is_Save(0) = True
                ' Propagates only for a record that was already loaded or saved whose code or name
                ' changed. E.g. LCode 2001 edited to 2005 rewrites the code and name on rows whose
                ' NumCode columns equal NumRec.
                If LCode <> "" And (LCode <> SCode.Text Or LName <> SName.Text) Then
                    Data_UpDate("ACC_E", "[Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)
                    Data_UpDate("ACC_K", "[Code1] = '" & SqlText(SCode.Text) & "', [Name1] = '" & SqlText(SName.Text) & "'", " Where [Code1] <> '' And [NumCode1] = " & NumRec)
                    Data_UpDate("ACC_K", "[Code2] = '" & SqlText(SCode.Text) & "', [Name2] = '" & SqlText(SName.Text) & "'", " Where [Code2] <> '' And [NumCode2] = " & NumRec)
                    Data_UpDate("ACC_K", "[Code3] = '" & SqlText(SCode.Text) & "', [Name3] = '" & SqlText(SName.Text) & "'", " Where [Code3] <> '' And [NumCode3] = " & NumRec)
                    Data_UpDate("ACC_S", "[Code1] = '" & SqlText(SCode.Text) & "', [Name1] = '" & SqlText(SName.Text) & "'", " Where [Code1] <> '' And [NumCode1] = " & NumRec)
                    Data_UpDate("ACC_S", "[Code2] = '" & SqlText(SCode.Text) & "', [Name2] = '" & SqlText(SName.Text) & "'", " Where [Code2] <> '' And [NumCode2] = " & NumRec)


                    ' Stock_D is matched on the old code in LCode, not on NumRec, and only its
                    ' CodeA is replaced.
                    Data_UpDate("Stock_D", "[CodeA] = '" & SqlText(SCode.Text) & "'", " Where [CodeA] = '" & SqlText(LCode) & "'")
                    Data_UpDate("Stock_F", "[Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)
                    Data_UpDate("Stock_L", "[Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)
                End If
                ' The new code and name become the baseline, so the next save propagates only
                ' later edits.
                SCode.Focus() : LCode = SCode.Text : LName = SName.Text
                Majed()
            Else
                ' On a duplicate code, a new code is generated and Ok is False, so CmdNew does not
                ' clear the form and CmdExit does not close it.
                MsgBox("Supplier code entry already exists, will be changed automatically, save again !", vbExclamation, STitle)
                SCode.Text = Read_SCode("", "", "", "2", True, "ACC_A") : SCode.Focus()
                Ok = False
            End If
        End If
        Close_Net()
    End Sub
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            ' vbOKCancel (1) plus vbAbortRetryIgnore (2) equals vbYesNoCancel (3). Cancel aborts,
            ' Yes saves first, and No discards the edits.
            T_NumRec = MsgBox(LMessage(18), vbOKCancel + vbAbortRetryIgnore + vbQuestion, STitle) : If T_NumRec = vbCancel Then Exit Sub
            Me.Cursor = Cursors.WaitCursor : If T_NumRec = vbYes Then S_Save()
        End If
        ' Fill_Card(False) starts the new card while keeping the NameKh, currency and TSaleE
        ' values.
        If Ok Then New_Edit(0) = True : NumRec = 0 : Fill_Card(False) : SCode.Focus()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor
        S_Save()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub CmdMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdMove.Click
        Dim FrmList As New FrmIAE1
        ' The code is handed to FrmIAE1 through tCode; Users_Check(10) decides between a modeless
        ' and a modal window.
        tCode = SCode.Text
        If Users_Check(10) Then FrmList.Show(Me) Else FrmList.ShowDialog(Me)
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            ' Same Yes/No/Cancel prompt as CmdNew; the form closes only if no save ran or the save
            ' left Ok True.
            T_NumRec = MsgBox(LMessage(17), vbOKCancel + vbAbortRetryIgnore + vbQuestion, STitle) : If T_NumRec = vbCancel Then Exit Sub
            Ok = True : Me.Cursor = Cursors.WaitCursor : If T_NumRec = vbYes Then S_Save()
            Me.Cursor = Cursors.Default : If Ok Then Close()
        Else
            Close()
        End If
    End Sub
    Private Sub FrmANE1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Shortcuts work by focusing the button and sending Enter, so a disabled button's key does
        ' nothing.
        If e.KeyCode = Keys.Escape Then CmdExit.Focus() : SendKeys.Send("{Enter}") : Exit Sub
        If e.KeyCode = Keys.F9 And CmdNew.Enabled Then CmdNew.Focus() : SendKeys.Send("{Enter}") : Exit Sub
        If e.KeyCode = Keys.F10 And CmdSave.Enabled Then CmdSave.Focus() : SendKeys.Send("{Enter}") : Exit Sub
    End Sub
    Private Sub FrmANE1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Read_Money must fill SMoney before Fill_Card assigns its text, and NumRec comes from
        ' T_NumRec as set before the form opened.
        Read_Money(SMoney, RMoney, SolM) : NumRec = T_NumRec : Read_Text_Where(NameKh, "ACC_A", "NameKh", " Where Mos = 2")
        Fill_Card(True)
        FillDataSetAndView()
        ShowPosition()
    End Sub
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        RMoney.SelectedIndex = SMoney.SelectedIndex : SolM.SelectedIndex = SMoney.SelectedIndex
    End Sub
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, SMoney.KeyDown, Addr3.KeyDown, Addr2.KeyDown, Addr1.KeyDown, NameKhE.KeyDown, NameKh.KeyDown, Fax.KeyDown, Discount.KeyDown, Addr6.KeyDown, Phone1.KeyDown, Phone2.KeyDown, Phone3.KeyDown, TSaleE.KeyDown
        ' Enter acts as Tab across the listed fields.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    Private Sub SCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress
        ' Accepts only backspace (8), minus (45) and digits (48 to 57); And binds tighter than Or,
        ' so the digit range is tested as one condition.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then e.Handled = False Else e.Handled = True
    End Sub
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SName.KeyPress, Addr3.KeyPress, Addr2.KeyPress, Addr1.KeyPress, NameKhE.KeyPress, NameKh.KeyPress, Fax.KeyPress, Addr6.KeyPress, Phone1.KeyPress, Phone2.KeyPress, Phone3.KeyPress, Note.KeyPress
        ' Blocks the apostrophe in free-text fields.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
    Private Sub Discount_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Discount.KeyPress
        ' Same filter as SCode, plus the period (46) for decimals.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then e.Handled = False Else e.Handled = True
    End Sub

    ''' <summary>
    ''' Builds the navigation list only for an existing record. It uses GSearch(0) when set, or
    ''' otherwise rows with Mos 2 filtered by SSP(0) and ordered by Code. A new record hides the
    ''' navigation panel instead.
    ''' </summary>
    Private Sub FillDataSetAndView()
        On Error Resume Next
        Dim Index As Integer = 0

        If NumRec <> 0 Then
            Id_Number.Sorted = False
            If GSearch(0) = "" Then GSearch(0) = "SELECT Number FROM ACC_A Where Mos = 2" & SSP(0) & " Order By Code"
            Read_To_DataSet(GSearch(0), "ACC_A", DS)
            For X As Integer = 0 To DS.Tables("ACC_A").Rows.Count - 1
                Id_Number.Items.Add(DS.Tables("ACC_A").Rows(X).Item("Number").ToString)
                ' If NumRec is not in the list, Index stays 0 and the first entry is selected.
                If NumRec = DS.Tables("ACC_A").Rows(X).Item("Number").ToString Then Index = X
            Next X
            DS.Clear() : Id_Number.SelectedIndex = Index
        Else
            FlowLayoutPanel1.Visible = False
        End If

    End Sub
    Private Sub ShowPosition()
        ' E.g. SelectedIndex 2 of 10 items shows "3  Of  10"; an empty list shows "0  Of  0".
        SFindText.Text = (Id_Number.SelectedIndex + 1) & "  Of  " & Id_Number.Items.Count
    End Sub

    Private Sub MoveFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveFirst.Click
        Id_Number.SelectedIndex = 0 : ShowPosition()
        ' The selected entry's text becomes NumRec, and Fill_Card reloads that row.
        NumRec = CLng(Id_Number.Text) : Fill_Card(True)
    End Sub
    Private Sub MovePrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovePrevious.Click
        ' Moves only when a previous entry exists.
        If Id_Number.SelectedIndex > 0 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex - 1 : ShowPosition()
            NumRec = CLng(Id_Number.Text) : Fill_Card(True)
        End If
    End Sub
    Private Sub MoveNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveNext.Click
        ' Moves only when a next entry exists.
        If Id_Number.SelectedIndex < Id_Number.Items.Count - 1 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex + 1 : ShowPosition()
            NumRec = CLng(Id_Number.Text) : Fill_Card(True)
        End If
    End Sub
    Private Sub MoveLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveLast.Click
        Id_Number.SelectedIndex = Id_Number.Items.Count - 1 : ShowPosition()
        NumRec = CLng(Id_Number.Text) : Fill_Card(True)
    End Sub

End Class
