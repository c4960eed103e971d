' Event handlers for a user settings form: they load the lookup lists and the user list, switch
' which user's record is shown, pick a database or output folder, save or close, and filter
' keystrokes in text boxes. Users_List and List_Id are kept at the same index, so NumRec takes the
' id stored beside the chosen name before Read_Card fills the fields. Loading fills the lists
' first, then selecting the first user triggers the first Read_Card.
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient

Partial Public Class FrmCNA1
    Inherits System.Windows.Forms.Form

    Private Sub Users_List_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Users_List.SelectedIndexChanged
        List_Id.SelectedIndex = Users_List.SelectedIndex
        ' NumRec takes the id at the matching position. For example, picking the third name reads
        ' List_Id item 2.
        NumRec = List_Id.Items(List_Id.SelectedIndex)
        Read_Card()
    End Sub
    Private Sub CmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdEdit.Click
        ' Any error in the dialogs is skipped, and SDataBase keeps its old text.
        On Error Resume Next
        ' Non-Access types take a database name chosen in FrmLServer. Access opens a .DAT file
        ' picker rooted at the Data folder under the startup path.
        If DatabaseType <> DBType.Access Then
            If FrmLServer.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then SDataBase.Text = UCase(FrmLServer.List1.Text)
        Else
            FrmMain.OpenFileDialog1.Filter = "Database Access Files (*.DAT) | *.DAT"
            FrmMain.OpenFileDialog1.FileName = ""
            FrmMain.OpenFileDialog1.Title = LMessage(5)
            FrmMain.OpenFileDialog1.InitialDirectory = Application.StartupPath & "\Data"
            FrmMain.OpenFileDialog1.ValidateNames = False
            FrmMain.OpenFileDialog1.ShowDialog()
            ' SafeFileName is empty when the dialog is cancelled, so only a chosen file replaces
            ' the text, stored as its uppercased full path.
            If FrmMain.OpenFileDialog1.SafeFileName <> "" Then SDataBase.Text = UCase(FrmMain.OpenFileDialog1.FileName)
        End If
    End Sub
    Private Sub CmdEdit1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdEdit1.Click
        On Error Resume Next
        FrmMain.FolderBrowserDialog1.ShowDialog()
        If FrmMain.FolderBrowserDialog1.SelectedPath <> "" Then
            ' Text04 always ends with a backslash. For example, C:\Out becomes C:\Out\, while D:\
            ' is kept as is.
            If Mid(FrmMain.FolderBrowserDialog1.SelectedPath, Len(FrmMain.FolderBrowserDialog1.SelectedPath), 1) = "\" Then
                Text04.Text = FrmMain.FolderBrowserDialog1.SelectedPath
            Else : Text04.Text = FrmMain.FolderBrowserDialog1.SelectedPath & "\"
            End If
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim UserForm As New FrmUserA
        If UserForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The chosen user's settings are read into the fields, and then NumRec is restored, so
            ' the form still refers to the originally selected record.
            T_NumRec = NumRec
            UserForm.List_Id.SelectedIndex = UserForm.List1.SelectedIndex
            NumRec = UserForm.List_Id.Items(UserForm.List_Id.SelectedIndex)
            Read_Card()
            NumRec = T_NumRec
        End If
        UserForm.Dispose()
    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        'עדכון נתוני המשתמש בגיליון ובמסד הנתונים
        S_Save()
    End Sub
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If Users_Check(3) = True Then
            Dim Msg_Ans As Integer
            ' OkCancel (1) plus AbortRetryIgnore (2) gives style 3, which is YesNoCancel. Cancel
            ' keeps the form open, 6 is Yes and saves before closing, and No closes without
            ' saving.
            Msg_Ans = MsgBox(LMessage(17), MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel + MsgBoxStyle.Question, STitle)
            If Msg_Ans = vbCancel Then Exit Sub
            If Msg_Ans = 6 Then S_Save()
            Me.Close()
        Else : Me.Close()
        End If
    End Sub
    Private Sub FrmCNA1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Focusing a button and sending Enter clicks it. F10 does this only while saving is
        ' enabled.
        If e.KeyCode = Keys.Escape Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub
    Private Sub FrmCNA1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Read_SGroup(SGroup)
        Read_Stock(Stock)
        Read_SMoney(Money)
        Read_SMoney(Money1)
        Read_Printer(Text01)
        ' An empty item is added at the end of SGroup's list after it is filled.
        SGroup.Items.Add("")
        Read_Users()
        ' Setting index 0 raises SelectedIndexChanged, which reads the first user's card.
        Users_List.SelectedIndex = 0
    End Sub
    Private Sub Title1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Title1.KeyPress, Title2.KeyPress, Title3.KeyPress, ACC_T_Users_Footer1.KeyPress, ACC_T_Users_Footer2.KeyPress, ACC_T_Users_Footer3.KeyPress, ACC_T_Users_Footer4.KeyPress, ACC_T_Users_Header0.KeyPress, ACC_T_Users_Header1.KeyPress, ACC_T_Users_Header2.KeyPress, ACC_T_Users_Header3.KeyPress, ACC_T_Users_Header4.KeyPress, txtUsers_ACC_T_ToEmail.KeyPress, txtUsers_ACC_T_FromEmail.KeyPress, txtUsers_ACC_T_FromPassword.KeyPress, txtUsers_ACC_T_Currency.KeyPress, txtUsers_ACC_T_ChangeText.KeyPress, txtUsers_ACC_T_TotalText.KeyPress, txtUsers_ACC_T_AmountDueText.KeyPress, txtUsers_ACC_T_WelcomeText.KeyPress, txtUsers_ACC_T_ComPort.KeyPress, ACC_T_Users_Footer0.KeyPress, Text04.KeyPress
        ' Typed apostrophes are discarded in these boxes. Pasted text is not filtered here.
        If CStr(e.KeyChar) = "'" Then e.Handled = True
    End Sub
    Private Sub Name1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Name1.KeyPress, Name2.KeyPress, Name3.KeyPress, Name4.KeyPress, Name10.KeyPress, Name11.KeyPress, Name12.KeyPress, Name13.KeyPress, Name14.KeyPress, Name7.KeyPress, Name8.KeyPress, Name9.KeyPress, Text06.KeyPress, txtUsers_ACC_T_Part.KeyPress
        If CStr(e.KeyChar) = "'" Then e.Handled = True
    End Sub
    Private Sub Code1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Code1.KeyPress, Code2.KeyPress, Code3.KeyPress, Code4.KeyPress, Code7.KeyPress, Code8.KeyPress, Code9.KeyPress, Code10.KeyPress, Code11.KeyPress, Code12.KeyPress, Code13.KeyPress, Code14.KeyPress, Text03.KeyPress, Text05.KeyPress, txtUsers_ACC_T_Year.KeyPress, txtUsers_ACC_T_MaxChar.KeyPress, txtUsers_ACC_T_InvDigit.KeyPress
        ' Only backspace (8), minus (45) and digits 0–9 (48–57) get through. For example, "a" (97)
        ' is rejected. The minus sign's position is not checked.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then e.Handled = False Else e.Handled = True
    End Sub
End Class
