''' <summary>
''' Edits one salesman business visit record in table ACC_K, chosen by the record number NumRec that
''' the form takes from the shared T_NumRec on load. Fill_Card copies the record into the controls,
''' or blanks them for a new record, and then Majed sets the buttons. S_Save checks the salesman and
''' customer, creates an empty row when NumRec is 0, and writes every field back in one update.
''' Typing a customer code or name looks up an active ACC_A row to set NumCode1, and the start and
''' return times give the visit length in STime. The shared Ok flag lets New and Exit stay on the
''' form when a save fails.
''' </summary>
Public Class FrmBNE7
    ''' <summary>
    ''' Callers set this True before calling S_Save, which sets it False when validation or the
    ''' update fails.
    ''' </summary>
    Dim Ok As Boolean
    Dim DS As New DataSet
    ''' <summary>
    ''' Read from the record and written back unchanged; when both are non-empty they become the two
    ''' parts of the map query behind CmdLoc.
    ''' </summary>
    Dim SPay, SPayE As String
    ''' <summary>
    ''' NumRec 0 means no ACC_K row exists yet; NumCode1 is the ACC_A key of the customer and stays
    ''' 0 while no customer matches; i holds the picker dialog's result.
    ''' </summary>
    Dim NumRec, NumCode1, i As Long
    'رقم السجل, رقم الزبون

    Private Sub Fill_Card()
        On Error Resume Next
        ' Both times are set to 8:00 on the date FDate still holds, before FDate is reset to
        ' today, so a blank card shows equal times and a visit length of 0.
        PDate.Value = CDate(FDate.Value & " " & "8:0")
        RDate.Value = CDate(FDate.Value & " " & "8:0")
        UserName.Text = "" : FDate.Value = Now.Date

        Code1.Text = "" : Name1.Text = "" : NumCode1 = Nothing : STime.Text = "" : NumDoc.Text = "" : Amount.Text = "" : NoInv.Text = "" : Note.Text = "" : SPay = "" : SPayE = ""

        ' Errors are suppressed, so Err is cleared first; otherwise an older error would trigger
        ' the exit below.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM ACC_K Where [Number] = " & NumRec, "ACC_K", DS)
        ' A failed read leaves the fields blank and skips Majed, so the buttons keep their
        ' previous state.
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("ACC_K").Rows.Count > 0 Then
            SPay = DS.Tables("ACC_K").Rows(0)("SPay").ToString
            SPayE = DS.Tables("ACC_K").Rows(0)("SPayE").ToString

            Note.Text = DS.Tables("ACC_K").Rows(0)("Note").ToString
            NoInv.Text = DS.Tables("ACC_K").Rows(0)("NoInvE").ToString

            Code1.Text = DS.Tables("ACC_K").Rows(0)("Code1").ToString
            Name1.Text = DS.Tables("ACC_K").Rows(0)("Name1").ToString
            NumCode1 = DS.Tables("ACC_K").Rows(0)("NumCode1").ToString
            'رقم الزبون
            NumDoc.Text = DS.Tables("ACC_K").Rows(0)("NumDoc").ToString
            'رقم الوصل
            Amount.Text = DS.Tables("ACC_K").Rows(0)("Amount").ToString

            UserName.Text = DS.Tables("ACC_K").Rows(0)("UserName").ToString
            FDate.Value = DS.Tables("ACC_K").Rows(0)("FDate").ToString
            ' Times are stored as "H:M" text only, so each is joined with the loaded date before
            ' it is assigned.
            PDate.Value = FDate.Value & " " & DS.Tables("ACC_K").Rows(0)("PDate").ToString
            RDate.Value = FDate.Value & " " & DS.Tables("ACC_K").Rows(0)("RDate").ToString
            Me.Text = "Salesman Business Visits / " & Format(CDate(DS.Tables("ACC_K").Rows(0)("LastDate").ToString), R_Date)
        Else
            Me.Text = "Salesman Business Visits - New"
        End If
        ' DS is reused on every call, so it is emptied to make Rows(0) refer to the newly read
        ' record next time.
        DS.Clear()
        Majed()
    End Sub

    Private Sub Majed()
        CmdSave.Enabled = New_Edit(2)
        CmdNew.Enabled = Users_CheckL(145)
        ' The map button needs both parts of the location to be present.
        If SPay <> "" And SPayE <> "" Then
            CmdLoc.Visible = True
        Else
            CmdLoc.Visible = False
        End If
    End Sub

    Private Sub S_Save()
        On Error Resume Next
        Open_Net()
        If UserName.Text.Trim = "" Then
            MsgBox("Type salesman name !", MsgBoxStyle.Exclamation, STitle)
            UserName.Focus() : Ok = False
        ElseIf NumCode1 = 0 Then
            MsgBox("Type customer name !", MsgBoxStyle.Exclamation, STitle)
            Code1.Focus() : Ok = False
        Else
            ' The empty row is added only after both checks pass, so a rejected save leaves no new
            ' row.
            If NumRec = 0 Then NumRec = Add_Rec_Empty(3, "ACC_K")

            Dim PDate1, RDate1 As String
            ' Hours and minutes are not padded, so 8:05 is stored as "8:5"; Fill_Card reads this
            ' back by joining it with the date.
            PDate1 = PDate.Value.Hour & ":" & PDate.Value.Minute
            RDate1 = RDate.Value.Hour & ":" & RDate.Value.Minute

            ' Text values have their quotes doubled, and Amount goes through Val, so non-numeric
            ' text is saved as 0. TDate receives the same date as FDate, and LastDate receives
            ' today.
            Data_UpDate("ACC_K", _
                        "[NumDoc] = '" & NumDoc.Text.Replace("'", "''") & _
                        "', [NoInvE] = '" & NoInv.Text.Replace("'", "''") & _
                        "', [NoInv] = '" & To_Arabic(NoInv.Text).Replace("'", "''") & _
                        "', [FDate] = '" & Format(FDate.Value, S_Date) & _
                        "', [TDate] = '" & Format(FDate.Value, S_Date) & _
                        "', [PDate] = '" & PDate1 & _
                        "', [RDate] = '" & RDate1 & _
                        "', [Amount] = " & Val(Amount.Text) & _
                        ", [NumCode1] = " & NumCode1 & _
                        ", [Code1] = '" & Code1.Text.Replace("'", "''") & _
                        "', [Name1] = '" & Name1.Text.Replace("'", "''") & _
                        "', [Note] = '" & Note.Text.Replace("'", "''") & _
                        "', [SPay] = '" & SPay & _
                        "', [SPayE] = '" & SPayE & _
                        "', [UserName] = '" & UserName.Text.Replace("'", "''") & _
                        "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", _
                        " Where [Number] = " & NumRec)
            ' Err is not cleared at the start of this method, so an error raised earlier in the
            ' same call, for example by Open_Net or Add_Rec_Empty, is also reported here.
            If Err.Number <> 0 Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
            Else
                Is_Save(2) = True
                Majed()
            End If
        End If
        Close_Net()
    End Sub

    Private Sub CmdNew_Click(sender As Object, e As EventArgs) Handles CmdNew.Click
        ' Ok starts True, so answering No skips the save and still clears the card.
        Ok = True
        If CmdSave.Enabled And Users_Check(0) Then
            ' No goes on without saving.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = MsgBoxResult.Yes Then Call S_Save()
        End If
        ' With NumRec at 0, Fill_Card finds no row and shows the card as new.
        If Ok Then New_Edit(2) = True : NumRec = 0 : Call Fill_Card() : Code1.Focus()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdLoc_Click(sender As Object, e As EventArgs) Handles CmdLoc.Click
        ' The two location parts are joined with an encoded comma (%2C) to form the map search
        ' query.
        Process.Start("http://maps.google.com/maps?q=" & SPay & "%2C" & SPayE, "Default")
    End Sub

    Private Sub CmdSave_Click(sender As Object, e As EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor : Call S_Save() : Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdExit_Click(sender As Object, e As EventArgs) Handles CmdExit.Click
        If CmdSave.Enabled And Users_Check(3) Then
            T_NumRec = MsgBox(LMessage(17), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub
            ' Ok is reset here so that only a failed save can keep the form open.
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = MsgBoxResult.Yes Then Call S_Save()
            Me.Cursor = Cursors.Default
            If Ok Then Close()
        Else
            Close()
        End If
    End Sub

    Private Sub FrmBNE7_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Each shortcut focuses its button and sends Enter, so the button's own handler and
            ' prompts run.
            CmdExit.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            CmdNew.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus() : SendKeys.Send("{Enter}")
        End If
    End Sub

    Private Sub FrmBNE7_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Read_Ras(UserName)
        ' The caller places the record number to open in T_NumRec; 0 opens a new record.
        NumRec = T_NumRec
        Call Fill_Card()
    End Sub

    Private Sub Code1_TextChanged(sender As Object, e As EventArgs) Handles Code1.TextChanged
        On Error Resume Next
        If Code1.Text <> "" Then
            Dim TDS As New DataSet
            ' Only rows with Mos = 1 match, and the first matching row is used.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Code1.Text.Replace("'", "''") & "' And [Mos] = 1", "ACC_A", TDS)
            If TDS.Tables("ACC_A").Rows.Count > 0 Then
                NumCode1 = TDS.Tables("ACC_A").Rows(0)("Number").ToString
                Name1.Text = TDS.Tables("ACC_A").Rows(0)("Name").ToString
                ' A salesman stored on the customer replaces the typed salesman name only when it
                ' is non-empty.
                If TDS.Tables("ACC_A").Rows(0)("KindR").ToString <> "" Then UserName.Text = TDS.Tables("ACC_A").Rows(0)("KindR").ToString
            Else : Name1.Text = "" : NumCode1 = Nothing
            End If
            TDS.Clear()
        Else : Name1.Text = "" : NumCode1 = Nothing
        End If
    End Sub

    Private Sub Name1_TextChanged(sender As Object, e As EventArgs) Handles Name1.TextChanged
        On Error Resume Next
        ' The lookup runs only while Code1 is empty, so the name set by Code1's lookup does not
        ' trigger a second query. Setting Code1 below triggers that lookup, which fills the name
        ' again.
        If Name1.Text <> "" And Code1.Text = "" Then
            Dim TDS As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Name1.Text.Replace("'", "''") & "' And [Mos] = 1", "ACC_A", TDS)
            If TDS.Tables("ACC_A").Rows.Count > 0 Then
                NumCode1 = TDS.Tables("ACC_A").Rows(0)("Number").ToString
                Code1.Text = TDS.Tables("ACC_A").Rows(0)("Code").ToString
            Else : NumCode1 = Nothing
            End If
            TDS.Clear()
        End If
    End Sub

    Private Sub PDate_ValueChanged(sender As Object, e As EventArgs) Handles PDate.ValueChanged, RDate.ValueChanged
        ' Both times are turned into minutes since midnight. For example, 8:00 to 9:30 gives 570
        ' to 660, so the length is 90.
        If (RDate.Value.Hour * 60) + RDate.Value.Minute >= (PDate.Value.Hour * 60) + PDate.Value.Minute Then
            STime.Text = (RDate.Value.Hour * 60) + RDate.Value.Minute - ((PDate.Value.Hour * 60) + PDate.Value.Minute)
        Else
            ' A return time earlier than the start time is treated as the next day. For example,
            ' 22:30 to 1:15 gives (1440 − 1350) + 75 = 165.
            STime.Text = (1440 - ((PDate.Value.Hour * 60) + PDate.Value.Minute)) + ((RDate.Value.Hour * 60) + RDate.Value.Minute)
        End If
    End Sub

    Private Sub Code1_KeyDown(sender As Object, e As KeyEventArgs) Handles Code1.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            ' The current code and name are passed to the picker through the shared tCode and
            ' tName.
            Dim Frm As New FrmALA2 : tCode = Code1.Text : tName = Name1.Text
            i = Frm.ShowDialog(Me)
            ' OK or Yes takes column 1 of the selected row as the code, and the change to
            ' Code1 then triggers the customer lookup.
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then Code1.Text = Frm.DG.Item(1, Frm.DG.CurrentRow.Index).Value
            Frm.Dispose()
        End If
    End Sub

    Private Sub Name1_KeyDown(sender As Object, e As KeyEventArgs) Handles Name1.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim Frm As New FrmALA2 : tCode = Code1.Text : tName = Name1.Text
            i = Frm.ShowDialog(Me)
            ' As in Code1_KeyDown, the chosen code is written to Code1, and its change runs the
            ' customer lookup.
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then Code1.Text = Frm.DG.Item(1, Frm.DG.CurrentRow.Index).Value
            Frm.Dispose()
        End If
    End Sub

    Private Sub Note_KeyDown(sender As Object, e As KeyEventArgs) Handles NumDoc.KeyDown, Amount.KeyDown, STime.KeyDown, UserName.KeyDown, NoInv.KeyDown, FDate.KeyDown, RDate.KeyDown, PDate.KeyDown
        ' Enter moves focus to the next control, like Tab.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    Private Sub Amount_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Amount.KeyPress
        ' Accepts only backspace (8), minus (45), period (46) and the digits 0–9 (48–57).
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then e.Handled = False Else e.Handled = True
    End Sub

    Private Sub Code1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Code1.KeyPress, NumDoc.KeyPress, Name1.KeyPress, Note.KeyPress, Note.KeyPress, UserName.KeyPress
        ' Blocks the single quote in these text fields.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
End Class
