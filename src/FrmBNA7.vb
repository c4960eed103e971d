' Shows and edits one visit record from the ACC_K table in a form. Fill_Card loads the row whose
' Number equals NumRec into the controls, or blanks them when no row matches. S_Save validates the
' input and writes every field back, first creating an empty row when NumRec is 0. Code1 and Name1
' resolve a customer from ACC_A into NumCode1, and each lookup can fill in the other box. PDate
' and RDate drive the STime minute count.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports ADODB
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Public Class FrmBNA7
    ''' <summary>
    ''' Result flag for S_Save. The New and Exit handlers only reset or close the form when it is
    ''' still True afterwards.
    ''' </summary>
    Dim Ok As Boolean
    ''' <summary>
    ''' DS holds the loaded ACC_K row between the read and the clear. SPay and SPayE are carried
    ''' from load to save unchanged, and they control whether CmdLoc is shown.
    ''' </summary>
    Dim DS As New DataSet, SPay As String, SPayE As String
    ''' <summary>
    ''' NumRec is the ACC_K Number being edited, with 0 meaning not yet stored. NumCode1 is the
    ''' ACC_A Number of the chosen customer and must be nonzero to save.
    ''' </summary>
    Dim NumRec, NumCode1 As Long, i As Long

    Private Function SqlText(ByVal S As String) As String
        Return Replace(S, "'", "''")
    End Function
    Private Sub Fill_Card()
        On Error Resume Next
        PDate.Value = CDate(FDate.Value & " 8:0") : RDate.Value = CDate(FDate.Value & " 8:0")
        UserName.Text = "" : FDate.Value = Now.Date : Code1.Text = "" : Name1.Text = "" : NumCode1 = 0
        STime.Text = "" : NumDoc.Text = "" : Amount.Text = "" : NoInv.Text = "" : Note.Text = "" : SPay = "" : SPayE = ""
        ' The error state is cleared here so that the check after the read reflects only the read,
        ' not the resets above it.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM ACC_K Where [Number] = " & NumRec, "ACC_K", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("ACC_K").Rows.Count > 0 Then
            SPay = DS.Tables("ACC_K").Rows(0).Item("SPay").ToString
            SPayE = DS.Tables("ACC_K").Rows(0).Item("SPayE").ToString
            Note.Text = DS.Tables("ACC_K").Rows(0).Item("Note").ToString
            NoInv.Text = DS.Tables("ACC_K").Rows(0).Item("NoInv").ToString
            Code1.Text = DS.Tables("ACC_K").Rows(0).Item("Code1").ToString
            Name1.Text = DS.Tables("ACC_K").Rows(0).Item("Name1").ToString
            NumCode1 = DS.Tables("ACC_K").Rows(0).Item("NumCode1").ToString
            NumDoc.Text = DS.Tables("ACC_K").Rows(0).Item("NumDoc").ToString
            Amount.Text = DS.Tables("ACC_K").Rows(0).Item("Amount").ToString
            UserName.Text = DS.Tables("ACC_K").Rows(0).Item("UserName").ToString
            FDate.Value = DS.Tables("ACC_K").Rows(0).Item("FDate").ToString
            ' The times are stored as "H:M" text, so they are joined to the record date to rebuild
            ' full values. For example, "9:5" on the record date becomes 9:05 that day.
            PDate.Value = FDate.Value & " " & DS.Tables("ACC_K").Rows(0).Item("PDate").ToString
            RDate.Value = FDate.Value & " " & DS.Tables("ACC_K").Rows(0).Item("RDate").ToString
            Me.Text = "بطاقة زيارة / " & Format(CDate(DS.Tables("ACC_K").Rows(0).Item("LastDate").ToString), R_Date)
        Else
            Me.Text = "بطاقة زيارة - جديد"
        End If
        ' Removes the loaded rows so the next Fill_Card read starts with an empty DS.
        DS.Clear()
        Majed()
    End Sub
    ''' <summary>
    ''' Refreshes the buttons after a load or a save.
    ''' </summary>
    Private Sub Majed()
        CmdSave.Enabled = New_Edit(2)
        CmdNew.Enabled = Users_CheckL(145)

        ' The location button appears only when both SPay and SPayE are non-empty.
        If SPay <> "" And SPayE <> "" Then CmdLoc.Visible = True Else CmdLoc.Visible = False
    End Sub
    ''' <summary>
    ''' Sets Ok to False when validation or the update fails. Callers set it to True beforehand and read it
    ''' after the call.
    ''' </summary>
    Private Sub S_Save()
        On Error Resume Next
        Open_Net()
        If UserName.Text.Trim = "" Then
            MsgBox("أدخل إسم البائع أولاً", MsgBoxStyle.Exclamation, STitle) : UserName.Focus() : Ok = False
        ElseIf NumCode1 = 0 Then
            MsgBox("أدخل رمز الزبون أولاً", MsgBoxStyle.Exclamation, STitle) : Code1.Focus() : Ok = False
        Else
            ' For a new card, a blank ACC_K row is created first and its Number is kept. The
            ' update below then fills that row, and later saves overwrite it.
            If NumRec = 0 Then NumRec = Add_Rec_Empty(3, "ACC_K")
            ' The hour and minute are not padded, so 8:05 is stored as "8:5". Fill_Card parses
            ' this form back.
            Dim PDate2 As String = PDate.Value.Hour & ":" & PDate.Value.Minute
            Dim RDate2 As String = RDate.Value.Hour & ":" & RDate.Value.Minute
            ' TDate is given the same value as FDate. Amount goes through Val, so "12.5" saves
            ' 12.5 and non-numeric text saves 0. LastDate records today's date.
            Data_UpDate("ACC_K", "[NumDoc] = '" & SqlText(NumDoc.Text) & "', [NoInv] = '" & SqlText(NoInv.Text) & "', [NoInvE] = '" & SqlText(To_English(NoInv.Text)) & "', [FDate] = '" & Format(FDate.Value, S_Date) & _
                   "', [TDate] = '" & Format(FDate.Value, S_Date) & "', [PDate] = '" & PDate2 & "', [RDate] = '" & RDate2 & "', [Amount] = " & Val(Amount.Text) & _
                   ", [NumCode1] = " & NumCode1 & ", [Code1] = '" & SqlText(Code1.Text) & "', [Name1] = '" & SqlText(Name1.Text) & "', [Note] = '" & SqlText(Note.Text) & "', [SPay] = '" & SqlText(SPay) & "', [SPayE] = '" & SqlText(SPayE) & "', [UserName] = '" & SqlText(UserName.Text) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
            If Err.Number <> 0 Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
            Else
                ' Marks the save and re-evaluates the buttons.
                Is_Save(2) = True : Majed()
            End If
        End If
        Close_Net()
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Starts as True so the card resets even when no save prompt is shown.
        Ok = True
        If CmdSave.Enabled And Users_Check(0) Then
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question + vbAbortRetryIgnore + MsgBoxStyle.OkCancel, STitle)
            If T_NumRec = vbCancel Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            ' Only a Yes answer saves. Cancel has already left, and any other answer resets the
            ' card without saving.
            If T_NumRec = vbYes Then S_Save()
        End If
        If Ok = True Then
            ' Sets NumRec to 0 before Fill_Card, so no row matches and a blank "new" card is
            ' shown.
            New_Edit(2) = True : NumRec = 0 : Fill_Card() : Code1.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub CmdLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLoc.Click
        ' Opens the default browser on a map query built from SPay and SPayE, joined by an encoded
        ' comma.
        Process.Start("http://maps.google.com/maps?q=" & SPay & "%2C" & SPayE, "Default")
    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor : S_Save() : Me.Cursor = Cursors.Default
    End Sub
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' The save prompt appears only when saving is enabled and Users_Check(3) passes. Otherwise
        ' the form closes at once.
        If CmdSave.Enabled And Users_Check(3) Then
            T_NumRec = MsgBox(LMessage(17), MsgBoxStyle.Question + vbAbortRetryIgnore + MsgBoxStyle.OkCancel, STitle)
            If T_NumRec = vbCancel Then Exit Sub
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = vbYes Then S_Save()
            Me.Cursor = Cursors.Default
            ' The form stays open if the save failed.
            If Ok = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' The shortcuts act through the buttons, by focusing one and sending Enter, so each uses the
    ''' same handler and enable checks as a click.
    ''' </summary>
    Private Sub FrmBNA7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            CmdExit.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            CmdNew.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus() : SendKeys.Send("{Enter}")
        End If
    End Sub
    Private Sub FrmBNA7_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Read_Ras(UserName)
        ' T_NumRec carries the record number in at load. The New and Exit handlers later reuse it
        ' for the message box answer.
        NumRec = T_NumRec
        Fill_Card()
    End Sub

    Private Sub Code1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Code1.TextChanged
        On Error Resume Next
        ' Clearing the code also clears the customer, so S_Save refuses the card until a new one
        ' is chosen.
        If Code1.Text = "" = True Then
            Name1.Text = "" : NumCode1 = 0
            Exit Sub
        End If
        Dim DT As New DataSet
        ' Only ACC_A rows with Mos = 1 count. Setting Name1 below fires Name1_TextChanged, which
        ' does nothing while Code1 is filled.
        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlText(Code1.Text) & "' And [Mos] = 1", "ACC_A", DT)
        If DT.Tables("ACC_A").Rows.Count > 0 Then
            NumCode1 = DT.Tables("ACC_A").Rows(0).Item("Number").ToString
            Name1.Text = DT.Tables("ACC_A").Rows(0).Item("Name").ToString
            ' The customer's KindR value replaces the user name only when it is non-empty.
            If DT.Tables("ACC_A").Rows(0).Item("KindR").ToString <> "" Then UserName.Text = DT.Tables("ACC_A").Rows(0).Item("KindR").ToString
        Else
            Name1.Text = "" : NumCode1 = 0
        End If
        DT.Clear()
    End Sub
    Private Sub Name1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Name1.TextChanged
        On Error Resume Next
        ' Searches by name only when no code is typed. Setting Code1 then runs Code1_TextChanged,
        ' which sets NumCode1 and Name1 again from the code.
        If Name1.Text <> "" And Code1.Text = "" Then
            Dim DT As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & SqlText(Name1.Text) & "' And [Mos] = 1", "ACC_A", DT)
            If DT.Tables("ACC_A").Rows.Count > 0 Then
                NumCode1 = DT.Tables("ACC_A").Rows(0).Item("Number").ToString
                Code1.Text = DT.Tables("ACC_A").Rows(0).Item("Code").ToString
            Else
                NumCode1 = 0
            End If
            DT.Clear()
        End If

    End Sub
    Private Sub PDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PDate.ValueChanged, RDate.ValueChanged
        ' Counts the minutes from PDate to RDate, wrapping past midnight. For example, 22:30
        ' (1350) to 01:15 (75) gives 1440 - 1350 + 75 = 165.
        If (RDate.Value.Hour * 60) + RDate.Value.Minute >= (PDate.Value.Hour * 60) + PDate.Value.Minute Then
            STime.Text = CStr((RDate.Value.Hour * 60) + RDate.Value.Minute - ((PDate.Value.Hour * 60) + PDate.Value.Minute))
        Else
            STime.Text = CStr(1440 - ((PDate.Value.Hour * 60) + PDate.Value.Minute) + ((RDate.Value.Hour * 60) + RDate.Value.Minute))
        End If
    End Sub
    Private Sub Code1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Code1.KeyDown
        On Error Resume Next
        ' Enter acts as Tab, moving focus to the next control.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}") : Exit Sub
        ' F4 opens the FrmALA2 picker, seeded through tCode and tName. On OK or Yes, column 1 of
        ' the selected row becomes the code, which starts the lookup in Code1_TextChanged.
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim FEL As New FrmALA2 : tCode = Code1.Text : tName = Name1.Text : i = FEL.ShowDialog(Me)
            If i = vbOK Or i = vbYes Then Code1.Text = FEL.DG.Item(1, FEL.DG.CurrentRow.Index).Value
            FEL.Dispose()
        End If
    End Sub
    Private Sub Name1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Name1.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}") : Exit Sub
        ' Works the same as the F4 picker on Code1, and the result also goes into Code1.
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim FEL As New FrmALA2 : tCode = Code1.Text : tName = Name1.Text : i = FEL.ShowDialog(Me)
            If i = vbOK Or i = vbYes Then Code1.Text = FEL.DG.Item(1, FEL.DG.CurrentRow.Index).Value
            FEL.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Note is not in this list, so Enter in Note is not turned into Tab.
    ''' </summary>
    Private Sub Note_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumDoc.KeyDown, UserName.KeyDown, NoInv.KeyDown, RDate.KeyDown, PDate.KeyDown, FDate.KeyDown, STime.KeyDown, Amount.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    Private Sub Amount_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Amount.KeyPress
        ' Allows only backspace (8), minus (45), period (46) and the digits 48 to 57. All other
        ' keys are swallowed.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then e.Handled = False Else e.Handled = True
    End Sub
    Private Sub Code1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NumDoc.KeyPress, Code1.KeyPress, Name1.KeyPress, Note.KeyPress, UserName.KeyPress, Note.KeyPress
        ' Blocks the apostrophe in these text boxes.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
End Class
