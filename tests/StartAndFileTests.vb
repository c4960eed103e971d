
''' <summary>The start and the File menu's own jobs, driven through FrmMain as a user would.</summary>
Public Class StartAndFileTests

    ''' <summary>
    ''' Show runs the form's Load, so the settings are read before any assert looks at the caption
    ''' or the menus.
    ''' </summary>
    Private Shared Function Start() As FrmMain
        Dim F As New FrmMain
        F.Show()
        Return F
    End Function

    Private Shared Sub Run(ByVal F As Object, ByVal Name As String)
        ' Calls a non-public instance handler by name, passing Nothing for both sender and e, so
        ' it only suits handlers with exactly two parameters.
        F.GetType().GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, New Object() {Nothing, Nothing})
    End Sub

    Private Shared Sub Open(ByVal F As FrmMain, ByVal Name As String)
        GetConnection()
        ' Dropping the database first means the server's list sees Name as new, so the open goes
        ' through its create path on every run.
        Using Con As New MySqlConnection(SrvrConnectionString), Com As New MySqlCommand("DROP DATABASE IF EXISTS `" & Name & "`", Con)
            Con.Open() : Com.ExecuteNonQuery()
        End Using
        ' The server's list: a new name; create it: Yes; sign in: Admin with no password.
        Answer(Name, "Yes", "")
        ' The answers are queued before the click because the dialogs appear during it.
        F.MenuF2.PerformClick()
    End Sub

    <Fact>
    Public Sub Start_ReadsSettingsAndKeepsCommandsOff()
        Dim F = Start()
        ' With no database open, the caption is LMessage(0), the account commands are off and only
        ' File > Open is available.
        Assert.Equal(LMessage(0), F.Text)
        Assert.False(F.MenuA1.Enabled)
        Assert.True(F.MenuF2.Enabled)
        F.Close()
    End Sub

    <Fact>
    Public Sub OpenNewName_CreatesDatabase_SignsIn_AndCloseTurnsCommandsOff()
        Dim F = Start()
        Open(F, "p1_open")
        Assert.Equal("p1_open", DataName)
        Assert.True(F.MenuA1.Enabled)
        Assert.Equal("Admin", Users_UserName)
        Assert.True(CLng(Scalar("SELECT COUNT(*) FROM [Users]")) = 1)
        ' A fresh database holds one user and 19 ACC_T rows numbered 0.
        Assert.True(CLng(Scalar("SELECT COUNT(*) FROM [ACC_T] WHERE [Number] = 0")) = 19)
        ' File > Close clears DataName and turns the commands off again.
        F.MenuF3.PerformClick()
        Assert.Equal("", DataName)
        Assert.False(F.MenuA1.Enabled)
        F.Close()
    End Sub

    <Fact>
    Public Sub SignIn_RefusesWrongPassword()
        NewDatabase("p1_login")
        Assert.False(Users_Login("Admin", "x"))
        Assert.False(Users_Login("Nobody", ""))
        ' Admin's U61 column is written to False; the sign-in that follows is what makes
        ' Users_CheckL(61) read False, while 62 keeps its default True.
        Data_UpDate("Users", "[U61] = " & Change_To_String(False), " Where [UserName] = 'Admin'")
        Assert.True(Users_Login("Admin", ""))
        Assert.False(Users_CheckL(61))
        Assert.True(Users_CheckL(62))
    End Sub

    <Fact>
    Public Sub CreateMenu_MakesAnotherDatabase()
        Dim F = Start()
        Open(F, "p1_first")
        Using Con As New MySqlConnection(SrvrConnectionString), Com As New MySqlCommand("DROP DATABASE IF EXISTS `p1_second`", Con)
            Con.Open() : Com.ExecuteNonQuery()
        End Using
        ' p1_second was dropped just above, so File > New sees a new name and creates it as the
        ' open database.
        Answer("p1_second", "Yes", "")
        F.MenuF1.PerformClick()
        Assert.Equal("p1_second", DataName)
        Assert.True(CLng(Scalar("SELECT COUNT(*) FROM [Constants]")) = 1)
        F.Close()
    End Sub

    <Fact>
    Public Sub CreateAccessFile_FromTemplate()
        Dim File As String = IO.Path.Combine(IO.Path.GetTempPath(), "p1_access.DAT")
        IO.File.Delete(File)
        ' DatabaseType is shared by all tests, so the Finally closes the Access connection and
        ' sets MySQL back even if an assert fails.
        DatabaseType = DBType.Access
        Try
            Create_Database(File)
            Assert.True(PassGo)
            Assert.True(Users_Login("Admin", ""))
            Assert.True(IO.File.Exists(File))
        Finally
            AccessConnection.Close()
            DatabaseType = DBType.MySQL
        End Try
    End Sub

    <Fact>
    Public Sub Maintain_EmptiesTheStagingFiles()
        Dim F = Start()
        Open(F, "p1_maint")
        ReportCon.Open()
        ' A row is put into the Save staging table, so maintenance has something to empty.
        Using C As New OleDbCommand("INSERT INTO [Save] ([SName]) VALUES ('x')", ReportCon) : C.ExecuteNonQuery() : End Using
        ReportCon.Close()
        ' Yes answers the maintenance confirmation that the click shows.
        Answer("Yes")
        F.MenuF4.PerformClick()
        ReportCon.Open()
        Using C As New OleDbCommand("SELECT COUNT(*) FROM [Save]", ReportCon) : Assert.Equal(0L, CLng(C.ExecuteScalar())) : End Using
        ReportCon.Close()
        F.Close()
    End Sub

    <Fact>
    Public Sub Language_SwitchesAndIsKept()
        Dim F = Start()
        Dim Before As Byte = xLang
        Dim Caption As String = F.MenuF2.Text
        ' Two clicks bring xLang back to Before, so the toggle moves between exactly two
        ' languages, and the second click also leaves the language as later tests expect.
        F.xLangMenu.PerformClick()
        Assert.NotEqual(Before, xLang)
        Assert.NotEqual(Caption, F.MenuF2.Text)
        F.xLangMenu.PerformClick()
        Assert.Equal(Before, xLang)
        F.Close()
    End Sub

    <Fact>
    Public Sub ToolbarChooser_HidesAButton()
        Dim Chooser As New FrmFixed1
        Chooser.Show()
        Dim Row As Integer = 0
        ' Row stops at the first grid row whose column 0 reads ToolF2.
        While Chooser.DG(0, Row).Value.ToString <> "ToolF2" : Row += 1 : End While
        Dim Width As Object = Chooser.DG(2, Row).Value
        ' A width of 0 hides the button, and the main form started next reads that setting; the
        ' old Width is kept to put back.
        Chooser.DG(2, Row).Value = 0
        Chooser.OK_Button.PerformClick()
        Dim F = Start()
        Assert.False(F.ToolF2.Visible)
        Chooser = New FrmFixed1 : Chooser.Show()
        Chooser.DG(2, Row).Value = Width
        Chooser.OK_Button.PerformClick()
        Answer("Cancel")
        ' The toolbar's double-click makes the running form take up the restored width; Cancel
        ' answers the box it shows.
        F.GetType().GetMethod("ToolStrip1_MouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, New Object() {Nothing, Nothing})
        Assert.True(F.ToolF2.Visible)
        F.Close()
    End Sub

    <Fact>
    Public Sub Panel_KeepsItsLinesAndShowsThem()
        Dim F = Start()
        Open(F, "p1_panel")
        Dim Editor As New FrmPanelA
        Editor.Show()
        Editor.DG.Rows.Add("Pay the rent")
        Editor.OK_Button.PerformClick()
        Assert.Equal("Pay the rent", Scalar("SELECT [SDesc] FROM [Panel]"))
        Answer("Cancel")
        F.GetType().GetMethod("Panel1_MouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, New Object() {Nothing, Nothing})
        ' The tick is run by hand rather than waiting on the timer, so Label1 shows the panel's
        ' saved line at once.
        Run(F, "Timer1_Tick")
        Assert.Contains("Pay the rent", F.Label1.Text)
        F.Close()
    End Sub

    <Fact>
    Public Sub Exit_AsksAndCloses()
        Dim F = Start()
        ' No leaves the form open; Yes closes it, which may leave it disposed or only hidden.
        Answer("No")
        F.MenuExit.PerformClick()
        Assert.True(F.Visible)
        Answer("Yes")
        F.MenuExit.PerformClick()
        Assert.True(F.IsDisposed OrElse Not F.Visible)
    End Sub

    ''' <summary>Types Text into cell (Col, Row) of DG as a user does, leaving the cell in edit.</summary>
    Friend Shared Sub Type_In(ByVal DG As DataGridView, ByVal Col As Integer, ByVal Row As Integer, ByVal Text As String)
        DG.CurrentCell = DG(Col, Row)
        ' BeginEdit(True) selects the cell's text, and setting the editing control's text leaves
        ' the value uncommitted, so whatever runs next (OK, a cell move) must commit it.
        DG.BeginEdit(True)
        DG.EditingControl.Text = Text
    End Sub

    <Fact>
    Public Sub Panel_GridKeepsWhatIsTyped_AddsNoBlankLine_ShowsCaptions()
        Dim F = Start()
        Open(F, "i14_panel")
        ' @P0 is today's date, giving the grid one saved row to edit.
        Data_Execute("INSERT INTO [Panel] ([SDesc], [Type], [Alert], [SAlert], [Date]) VALUES ('Old', '', 0, '', @P0)", Now.Date)
        Dim Editor As New FrmPanelA
        Editor.Show()
        Assert.Equal("النص", Editor.DG.Columns(0).HeaderText)
        ' If a hidden column existed, Tab could stop on a cell the user cannot see.
        Assert.True(Editor.DG.Columns.Cast(Of DataGridViewColumn).All(Function(C) C.Visible))  ' Tab finds no hidden cell
        Editor.DG.CurrentCell = Editor.DG(0, Editor.DG.NewRowIndex)    ' the new row entered and left
        Type_In(Editor.DG, 0, 0, "Old line")
        Type_In(Editor.DG, 0, Editor.DG.NewRowIndex, "Pay the rent")   ' not left before OK
        Editor.OK_Button.PerformClick()
        ' Two rows: the edited old line and the pending new one; the blank new row visited earlier
        ' is not saved.
        Assert.Equal(2L, CLng(Scalar("SELECT COUNT(*) FROM [Panel]")))
        Assert.Equal(1L, CLng(Scalar("SELECT COUNT(*) FROM [Panel] WHERE [SDesc] = 'Old line'")))
        Assert.Equal(1L, CLng(Scalar("SELECT COUNT(*) FROM [Panel] WHERE [SDesc] = 'Pay the rent'")))
        F.Close()
    End Sub

    <Fact>
    Public Sub Panel_RefusesAValueItsColumnCantHold_KeepsItOpen()
        Dim F = Start()
        Open(F, "i20_panel")
        Dim Editor As New FrmPanelA
        Editor.Show()
        Type_In(Editor.DG, 0, Editor.DG.NewRowIndex, "Pay the rent")
        ' For each column a value it cannot hold is typed first, then the right one replaces it in
        ' the same open editor.
        For Each Typed In {New With {.Col = 2, .Wrong = "abc", .Right = "3"}, New With {.Col = 4, .Wrong = "45/45/2026", .Right = "01/03/2026"}}
            Type_In(Editor.DG, Typed.Col, 0, Typed.Wrong)
            Editor.OK_Button.PerformClick()
            Assert.True(Editor.Visible)
            ' The refused text stays in the editor, so the user can correct it where it was typed.
            Assert.Equal(Typed.Wrong, Editor.DG.EditingControl.Text)
            Editor.DG.EditingControl.Text = Typed.Right
        Next
        Assert.Equal(0L, CLng(Scalar("SELECT COUNT(*) FROM [Panel]")))
        Editor.OK_Button.PerformClick()
        ' 01/03/2026 is stored as 2026-03-01, so the grid reads the day first.
        Assert.Equal(3, CInt(Scalar("SELECT [Alert] FROM [Panel] WHERE [SDesc] = 'Pay the rent' AND [Date] = '2026-03-01'")))
        F.Close()
    End Sub

    <Fact>
    Public Sub NewWithAnExistingName_AndOpenOfAForeignDatabase_AreRefused()
        Dim F = Start()
        Open(F, "i13_have")
        ' File > New with the name of a database that is there: LMessage(26), the open one stays.
        Answer("i13_have")
        ' The name already exists, so the open database and its single user stay as they were.
        F.MenuF1.PerformClick()
        Assert.Equal("i13_have", DataName)
        Assert.True(F.MenuA1.Enabled)
        Assert.True(CLng(Scalar("SELECT COUNT(*) FROM [Users]")) = 1)
        ' File > Open of a database of the server without the program's tables: LMessage(28), none open.
        Using Con As New MySqlConnection(SrvrConnectionString), Com As New MySqlCommand("CREATE DATABASE IF NOT EXISTS `i13_other`; CREATE TABLE IF NOT EXISTS `i13_other`.`x` (`a` INT)", Con)
            Con.Open() : Com.ExecuteNonQuery()
        End Using
        Answer("i13_other")
        F.MenuF2.PerformClick()
        Assert.Equal("", DataName)
        Assert.False(F.MenuA1.Enabled)
        F.Close()
    End Sub

End Class
