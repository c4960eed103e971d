' Shows a card for one stock group (table Stock_W) and lets the user create, edit and save it on
' SQL Server, Access or MySQL, picked by DatabaseType. Loading sets NumRec from T_NumRec, and
' Fill_Card reads that row into the controls and into LCode/LName, which hold the last saved
' values. S_Save validates the input, calls Is_Older for a duplicate check and then writes the
' row. When the group name changes, S_Save carries the new name into other tables. The shared Ok
' flag tells the New and Exit handlers whether their optional save went through. The Note column
' holds either a picture file name under Users_Text04 or a colour code.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Public Class FrmANE4
    ''' <summary>
    ''' Record number of the group being edited; 0 means a new group with no row yet.
    ''' </summary>
    Dim NumRec As Long = 0
    ''' <summary>
    ''' Set by S_Save and Is_Older; callers set it True first and go on only if it is still True
    ''' afterwards.
    ''' </summary>
    Dim Ok As Boolean = False
    ''' <summary>
    ''' Values as last read or saved, compared in S_Save to detect a rename; LCode stays empty for a
    ''' group that was never saved.
    ''' </summary>
    Dim LCode As String, LName As String
    ''' <summary>
    ''' Either a picture file name relative to Users_Text04 or a colour written as "RRR; GGG; BBB";
    ''' saved into the Note column.
    ''' </summary>
    Dim FileName As String
    ' The card's title and messages; FrmANA4 sets them in Arabic.
    Protected SCard As String = "Group Card / ", SNew As String = "New", SMsg() As String = {"Type the group code !", "Type the group name !", "Code or group name already exists"}
    ''' <summary>
    ''' Resets the controls, then fills them from row NumRec when it exists. With no row (NumRec 0)
    ''' the card keeps the code from Read_SCode_Stock and the title ends in SNew. Errors do not stop
    ''' the method; a failed query blanks the code and leaves the bare title.
    ''' </summary>
    Private Sub Fill_Card()
        On Error Resume Next
        UserName.Checked = True
        SCode.Text = "" : SName.Text = ""
        LCode = "" : LName = ""
        FileName = ""

        SCode.Text = Read_SCode_Stock("Stock_W")
        Picx1.ImageLocation = "" : Picx1.Refresh()

        Me.Text = SCard & SNew

        ' Clears any error left by the steps above, so the Err checks after each query only
        ' reflect that query.
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM Stock_W Where [Number] = " & NumRec : GDR = GSQLCmd.ExecuteReader : GDR.Read()
            If Err.Number <> 0 Then SCode.Text = "" : Me.Text = SCard : Exit Sub

            If GDR.HasRows = True Then
                LCode = GDR.Item("Code") : LName = GDR.Item("Name")
                SCode.Text = GDR.Item("Code") : SName.Text = GDR.Item("Name")
                FileName = GDR.Item("Note")
                If GDR.Item("UserName") = "" Then
                    UserName.Checked = False
                Else
                    UserName.Checked = True
                End If

                ' With a row, the title shows the last save date in place of SNew.
                Me.Text = SCard & GDR.Item("LastDate")
                Picx1.Load(Users_Text04 & FileName)
            End If
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM Stock_W Where [Number] = " & NumRec : AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
            If Err.Number <> 0 Then SCode.Text = "" : Me.Text = SCard : Exit Sub

            If AccessDR.HasRows = True Then
                LCode = AccessDR.Item("Code") : LName = AccessDR.Item("Name")
                SCode.Text = AccessDR.Item("Code") : SName.Text = AccessDR.Item("Name")
                FileName = AccessDR.Item("Note")
                If AccessDR.Item("UserName") = "" Then
                    UserName.Checked = False
                Else
                    UserName.Checked = True
                End If

                Me.Text = SCard & AccessDR.Item("LastDate")
                Picx1.Load(Users_Text04 & FileName)
            End If
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_W Where Number = " & NumRec : MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
            If Err.Number <> 0 Then SCode.Text = "" : Me.Text = SCard : Exit Sub

            If MyDR.HasRows = True Then
                LCode = MyDR.Item("Code") : LName = MyDR.Item("Name")
                SCode.Text = MyDR.Item("Code") : SName.Text = MyDR.Item("Name")
                FileName = MyDR.Item("Note")
                If MyDR.Item("UserName") = "" Then
                    UserName.Checked = False
                Else
                    UserName.Checked = True
                End If

                Me.Text = SCard & MyDR.Item("LastDate")
                Picx1.Load(Users_Text04 & FileName)
            End If
            MyDR.Close()
        End If

        ' A Note naming an existing file is a picture and can be removed. Otherwise a 13-character
        ' value with ';' at positions 3 and 8 is read as a colour, e.g. "012; 128; 255" gives R
        ' 12, G 128, B 255.
        If System.IO.File.Exists(Users_Text04 & FileName) = True And FileName <> "" Then
            Cmd_Del.Enabled = True
        Else
            If FileName.Length = 13 Then
                If FileName.Substring(3, 1) = ";" And FileName.Substring(8, 1) = ";" Then
                    LColor.BackColor = System.Drawing.Color.FromArgb(FileName.Substring(0, 3), FileName.Substring(5, 3), FileName.Substring(10, 3))
                End If
            End If
        End If

        Majed()
    End Sub
    ''' <summary>
    ''' Turns the Save and New buttons on or off through the rights checks New_Edit(7) and
    ''' Users_CheckL(137).
    ''' </summary>
    Private Sub Majed()
        CmdSave.Enabled = New_Edit(7)
        CmdNew.Enabled = Users_CheckL(137)

    End Sub
    ''' <summary>
    ''' Sets Ok to True when no other row has the same code or name, and to False on a match or on
    ''' any error, through the handler label.
    ''' </summary>
    Private Sub Is_Older()
        On Error GoTo Is_OlderFailed
        If DatabaseType = DBType.SqlServer Then
            ' Clears the shared command's parameters before and after use, so that no earlier or
            ' later query picks up these values.
            GSQLCmd.Parameters.Clear()
            ' Code and name are checked in one query that leaves out this record itself. Saving
            ' is allowed when there is no match.
            GSQLCmd.CommandText = "Select [Number] From [Stock_W] Where ([Code] = @Code Or [Name] = @Name) And [Number] <> @Number"
            GSQLCmd.Parameters.AddWithValue("@Code", SCode.Text) : GSQLCmd.Parameters.AddWithValue("@Name", SName.Text) : GSQLCmd.Parameters.AddWithValue("@Number", NumRec)
            GDR = GSQLCmd.ExecuteReader() : GDR.Read()

            If GDR.HasRows = False Then
                Ok = True
            Else
                ' The query leaves out NumRec, so any row read here belongs to another group and
                ' this test gives False.
                If GDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf GDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            GDR.Close() : GSQLCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.Parameters.Clear()
            ' OleDb binds '?' markers by position, so the three values must be added in the order
            ' code, name, number.
            AccessCmd.CommandText = "Select [Number] From [Stock_W] Where ([Code] = ? Or [Name] = ?) And [Number] <> ?"
            AccessCmd.Parameters.AddWithValue("@Code", SCode.Text) : AccessCmd.Parameters.AddWithValue("@Name", SName.Text) : AccessCmd.Parameters.AddWithValue("@Number", NumRec)
            AccessDR = AccessCmd.ExecuteReader() : AccessDR.Read()

            If AccessDR.HasRows = False Then
                Ok = True
            Else
                If AccessDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf AccessDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            AccessDR.Close() : AccessCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.Parameters.Clear()
            MySQLCmd.CommandText = "Select Number From Stock_W Where (Code = @Code Or Name = @Name) And Number <> @Number"
            MySQLCmd.Parameters.AddWithValue("@Code", SCode.Text) : MySQLCmd.Parameters.AddWithValue("@Name", SName.Text) : MySQLCmd.Parameters.AddWithValue("@Number", NumRec)
            MyDR = MySQLCmd.ExecuteReader() : MyDR.Read()

            If MyDR.HasRows = False Then
                Ok = True
            Else
                If MyDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf MyDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            MyDR.Close() : MySQLCmd.Parameters.Clear()
        End If
        Exit Sub
Is_OlderFailed:
        Ok = False
    End Sub
    ''' <summary>
    ''' Saves the card. Empty code or name, or a duplicate found by Is_Older, shows the matching
    ''' SMsg text and sets Ok False. A new group first gets a blank row from Add_Rec_Empty, and that
    ''' row is then updated like an existing one.
    ''' </summary>
    Private Sub S_Save()
        On Error Resume Next
        Call Open_Net()
        gStr = ""
        ' "X" is stored when UserName is checked; Fill_Card reads an empty UserName back as
        ' unchecked.
        If UserName.Checked = True Then gStr = "X"

        If SCode.Text.Trim = "" Then
            MsgBox(SMsg(0), MsgBoxStyle.Exclamation, STitle)
            SCode.Focus() : SCode.SelectAll() : Ok = False
        ElseIf SName.Text.Trim = "" Then
            MsgBox(SMsg(1), MsgBoxStyle.Exclamation, STitle)
            SName.Focus() : SName.SelectAll() : Ok = False
        Else
            Call Is_Older()
            If Ok = True Then
                ' Clears earlier errors so the check after the updates reports only failures from
                ' the save itself.
                Err.Clear()
                If NumRec = 0 Then NumRec = Add_Rec_Empty(17, "Stock_W")
                ' Quotes are doubled so that names containing apostrophes keep the SQL string
                ' literals intact.
                Call Data_UpDate("Stock_W", "[Code] = '" & SCode.Text.Replace("'", "''") & "', [Name] = '" & SName.Text.Replace("'", "''") & "', [Note] = '" & FileName.Replace("'", "''") & "', [UserName] = '" & gStr & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)

                ' Only a group that was already saved can be renamed. When its code or name
                ' changed, every SGroup value equal to the old name in Stock_A, Stock_G and
                ' Constants becomes the new name.
                If LCode <> "" Then
                    If LCode <> SCode.Text Or LName <> SName.Text Then
                        Call Data_UpDate("Stock_A", "[SGroup] = '" & SName.Text.Replace("'", "''") & "'", " Where [SGroup] = '" & LName.Replace("'", "''") & "'")
                        Call Data_UpDate("Stock_G", "[SGroup] = '" & SName.Text.Replace("'", "''") & "'", " Where [SGroup] = '" & LName.Replace("'", "''") & "'")
                        Call Data_UpDate("Constants", "[SGroup] = '" & SName.Text.Replace("'", "''") & "'", " Where [SGroup] = '" & LName.Replace("'", "''") & "'")
                    End If
                End If
                If Err.Number <> 0 Then
                    MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
                    SCode.Focus() : Ok = False
                Else
                    ' Keeps the current user's group in step when that group was just renamed.
                    If Users_Group = LName Then Users_Group = SName.Text

                    ' The saved values become the new baseline, so a second save with no edits
                    ' does not rename again.
                    LCode = SCode.Text : LName = SName.Text
                    Is_Save(7) = True : SCode.Focus()
                End If
            Else
                MsgBox(SMsg(2), MsgBoxStyle.Exclamation, STitle)
                SCode.Focus() : Ok = False
            End If
        End If
        Call Close_Net()
    End Sub
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        ' Asks about saving only when Save is enabled and Users_Check(0) holds. OkCancel Or
        ' AbortRetryIgnore is 1 Or 2 = 3, the Yes/No/Cancel style. Cancel (2) aborts, Yes (6)
        ' saves and No (7) goes on without saving.
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            Dim Msg As Integer = MsgBox(LMessage(18), MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, STitle)
            If Msg = 2 Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If Msg = 6 Then Call S_Save()
        End If
        ' Ok is still True unless the save failed, so an empty or duplicate entry keeps the
        ' current card on screen.
        If Ok = True Then
            ' Clears the card and resets NumRec to 0, so the next save creates a new row.
            New_Edit(7) = True : NumRec = 0
            Call Fill_Card() : SCode.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor
        Call S_Save()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' Same Yes/No/Cancel prompt as CmdNew_Click, under Users_Check(3); the form closes only if
        ' no save was attempted or the save succeeded.
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            Dim Msg As Integer = MsgBox(LMessage(17), MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, STitle)
            If Msg = 2 Then Exit Sub
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If Msg = 6 Then Call S_Save()
            Me.Cursor = Cursors.Default
            If Ok = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Only the chosen file's name, not its folder, is stored, and the picture is then loaded from
    ''' Users_Text04 with that name. Load errors are ignored.
    ''' </summary>
    Private Sub Cmd_Photo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Photo.Click
        On Error Resume Next

        FrmMain.OpenFileDialog1.Filter = "JPEG Files|*.jpg|Bitmap Files|*.bmp|GIF Files|*.GIF|PNG Files|*.PNG"
        FrmMain.OpenFileDialog1.FileName = ""
        FrmMain.OpenFileDialog1.DefaultExt = "JPEG"
        FrmMain.OpenFileDialog1.Title = "Add a photo from file ..."
        FrmMain.OpenFileDialog1.ValidateNames = False
        FrmMain.OpenFileDialog1.InitialDirectory = Users_Text04

        FrmMain.OpenFileDialog1.ShowDialog()
        If FrmMain.OpenFileDialog1.FileName <> "" Then
            FileName = FrmMain.OpenFileDialog1.SafeFileName : Cmd_Del.Enabled = True
            Picx1.Load(Users_Text04 & FileName)
        End If
    End Sub
    ''' <summary>
    ''' Clears the stored picture name; the change reaches the database only on the next save.
    ''' </summary>
    Private Sub Cmd_Del_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Del.Click
        FileName = "" : Cmd_Del.Enabled = False
        Picx1.ImageLocation = "" : Picx1.Refresh()
    End Sub
    ''' <summary>
    ''' Opens the picture with the program the system has registered for its file type; errors are
    ''' ignored.
    ''' </summary>
    Private Sub Picx1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Picx1.DoubleClick
        On Error Resume Next
        If FileName <> "" Then
            System.Diagnostics.Process.Start(Users_Text04 & FileName)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Escape, F9 and F10 focus Exit, New or Save and send Enter to press it, so the prompts in
    ''' those handlers still run.
    ''' </summary>
    Private Sub FrmANE4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            CmdExit.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus() : SendKeys.Send("{Enter}")
        End If
    End Sub
    ''' <summary>
    ''' T_NumRec tells the card which group to open; 0 opens a new one.
    ''' </summary>
    Private Sub FrmANE4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        NumRec = T_NumRec
        Call Fill_Card()
    End Sub
    ''' <summary>
    ''' Enter moves to the next field as Tab would.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown, SCode.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        End If
    End Sub
    ''' <summary>
    ''' Blocks typing an apostrophe into the code or name.
    ''' </summary>
    Private Sub SCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SName.KeyPress, SCode.KeyPress
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Stores the chosen colour in FileName as three zero-padded parts joined by "; ". That gives
    ''' 13 characters, e.g. "012; 128; 255", which Fill_Card reads back into LColor.
    ''' </summary>
    Private Sub LColor_Click(sender As Object, e As EventArgs) Handles LColor.Click
        If ColorDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            FileName = Format(ColorDialog1.Color.R, "000") & "; " & Format(ColorDialog1.Color.G, "000") & "; " & Format(ColorDialog1.Color.B, "000")
            LColor.BackColor = Color.FromArgb(ColorDialog1.Color.R, ColorDialog1.Color.G, Format(ColorDialog1.Color.B, ""))
        End If
    End Sub
End Class
