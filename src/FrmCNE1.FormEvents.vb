' Event handlers for the FrmCNE1 form. Users_List and List_Id are kept as parallel lists: an index
' chosen in Users_List is mirrored into List_Id, whose item becomes NumRec, the shared record
' number that Read_Card uses to fill the form. Load fills the combo boxes and the user list, then
' selects the first entry, which fires the selection handler and loads the first record. Other
' handlers fill path fields from dialogs, route saving and closing through S_Save, and filter
' keystrokes in text boxes.
Partial Public Class FrmCNE1
    Inherits System.Windows.Forms.Form

    Private Sub Users_List_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Users_List.SelectedIndexChanged
        ' List_Id holds each user's record key at the same position as the name shown in
        ' Users_List.
        List_Id.SelectedIndex = Users_List.SelectedIndex
        NumRec = List_Id.Items(List_Id.SelectedIndex)
        Read_Card() 'Go to procedure Read_card
    End Sub

    Private Sub CmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdEdit.Click
        ' Any error raised in this handler is skipped and execution continues with the next
        ' statement.
        On Error Resume Next
        ' For a server database, the name comes from the FrmLServer list; for an Access database,
        ' a .DAT file is chosen. Both results are stored in upper case.
        Select Case DatabaseType
            Case Is <> DBType.Access
                If FrmLServer.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    SDataBase.Text = UCase(FrmLServer.List1.Text)
                End If
            Case Else
                With FrmMain.OpenFileDialog1
                    .Filter = "Database Access Files (*.DAT) | *.DAT"
                    ' Clearing FileName first means a cancelled dialog leaves SafeFileName empty,
                    ' so SDataBase keeps its text.
                    .FileName = ""
                    .Title = LMessage(5)
                    .InitialDirectory = Application.StartupPath & "\Data"
                    .ValidateNames = False
                    .ShowDialog()
                    If .SafeFileName <> "" Then
                        SDataBase.Text = UCase(.FileName)
                    End If
                End With
        End Select
    End Sub

    Private Sub CmdEdit1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdEdit1.Click
        On Error Resume Next
        With FrmMain.FolderBrowserDialog1
            .ShowDialog()
            If .SelectedPath <> "" Then
                ' Ensures a trailing backslash, so "C:\Out" becomes "C:\Out\" while "C:\" stays
                ' unchanged.
                If Mid(.SelectedPath, Len(.SelectedPath), 1) = "\" Then
                    Text04.Text = .SelectedPath
                Else
                    Text04.Text = .SelectedPath & "\"
                End If
            End If
        End With
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim MyUsers As New FrmUserE
        If MyUsers.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The current NumRec is saved so it can be restored after Read_Card has filled the
            ' fields from the user picked in FrmUserE.
            T_NumRec = NumRec
            ' FrmUserE uses the same parallel-list scheme, with List1 for display and List_Id for
            ' keys.
            MyUsers.List_Id.SelectedIndex = MyUsers.List1.SelectedIndex
            NumRec = MyUsers.List_Id.Items(MyUsers.List_Id.SelectedIndex)
            Read_Card() 'Go to procedure Read_card
            NumRec = T_NumRec
        End If
        MyUsers.Dispose()
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save()
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim Msg As Integer
        ' When Users_Check(3) is True, the user is asked whether to save: Cancel keeps the form
        ' open, Yes saves and then closes, and No closes without saving.
        If Users_Check(3) = True Then
            Msg = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If Msg = vbCancel Then Exit Sub
            If Msg = vbYes Then S_Save()
        End If
        Me.Close()
    End Sub

    Private Sub FrmCNE1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape and F10 focus a button and send Enter, so they run the same code as clicking it.
        ' F10 works only while saving is enabled.
        If e.KeyCode = Keys.Escape Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        End If

    End Sub

    Private Sub FrmCNE1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Read_SGroup(SGroup)                       'Go procedure Read_Group
        Read_Stock(Stock)                          'Go procedure Read_Stock
        Read_SMoney(Money)                         'Go procedure Read_Money
        Read_SMoney(Money1)
        Read_Printer(Text01)
        ' A blank entry is added last, so an empty group can be chosen.
        SGroup.Items.Add("")
        Read_Users() 'Go to procedure Read_Users
        ' Setting index 0 raises SelectedIndexChanged, which loads the first user's record.
        Users_List.SelectedIndex = 0
    End Sub

    Private Sub Title1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
Text04.KeyPress, Title1.KeyPress, Title2.KeyPress, Title3.KeyPress, ACC_T_Users_Header0.KeyPress, ACC_T_Users_Header1.KeyPress, ACC_T_Users_Header2.KeyPress, ACC_T_Users_Header3.KeyPress, ACC_T_Users_Header4.KeyPress, ACC_T_Users_Footer0.KeyPress, _
             ACC_T_Users_Footer1.KeyPress, ACC_T_Users_Footer2.KeyPress, ACC_T_Users_Footer3.KeyPress, ACC_T_Users_Footer4.KeyPress, txtUsers_ACC_T_WelcomeText.KeyPress, txtUsers_ACC_T_AmountDueText.KeyPress, txtUsers_ACC_T_TotalText.KeyPress, txtUsers_ACC_T_ChangeText.KeyPress, txtUsers_ACC_T_Currency.KeyPress, txtUsers_ACC_T_FromEmail.KeyPress, txtUsers_ACC_T_FromPassword.KeyPress, txtUsers_ACC_T_ToEmail.KeyPress, txtUsers_ACC_T_ComPort.KeyPress
        ' Only the apostrophe is rejected; every other character is passed to the box.
        If CChar(e.KeyChar) = "'"c Then e.Handled = True
    End Sub

    Private Sub Name1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
Text06.KeyPress, Name1.KeyPress, Name2.KeyPress, Name3.KeyPress, Name4.KeyPress, Name7.KeyPress, Name8.KeyPress, Name9.KeyPress, Name10.KeyPress, Name11.KeyPress, Name12.KeyPress, Name13.KeyPress, Name14.KeyPress, txtUsers_ACC_T_Part.KeyPress
        If CChar(e.KeyChar) = "'"c Then e.Handled = True
    End Sub

    Private Sub Code1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
Code1.KeyPress, Text05.KeyPress, Code2.KeyPress, Code4.KeyPress, Code7.KeyPress, Code8.KeyPress, Code9.KeyPress, Code10.KeyPress, Code11.KeyPress, Code12.KeyPress, Code13.KeyPress, Code14.KeyPress, Text03.KeyPress, txtUsers_ACC_T_InvDigit.KeyPress, txtUsers_ACC_T_Year.KeyPress, txtUsers_ACC_T_MaxChar.KeyPress, Code3.KeyPress
        ' Accepts backspace (8), minus (45) and digits 48–57. For example, "a" (97) is blocked,
        ' while "-" is allowed in any position, so "5-" can be typed.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

End Class
