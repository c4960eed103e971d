Imports System.Data.OleDb

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    Private Sub FrmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        View_By_Lang()
        STitle = LMessage(0)
        Read_Tools()
        Majeda()
        Timer1.Start()
        Timer2.Start()
    End Sub

    Private Sub FrmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Close_Net()
        GSQLConnection.Close() : AccessConnection.Close() : MySQLConnection.Close()
    End Sub

    Private Sub FrmMain_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' The clock stays in the middle of the window, above the panel.
        AnalogClock1.Left = (ClientSize.Width - AnalogClock1.Width) \ 2
        AnalogClock1.Top = (ClientSize.Height - AnalogClock1.Height) \ 2
    End Sub

    ''' <summary>Creates a new database on the server of the settings (or a new Access file) and opens it.</summary>
    Private Sub MenuF1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuF1.Click
        GetConnection()
        Dim SName As String
        If DatabaseType = DBType.Access Then
            SaveFileDialog1.Filter = "Database Access Files (*.DAT) | *.DAT"
            SaveFileDialog1.FileName = ""
            SaveFileDialog1.InitialDirectory = Application.StartupPath & "\Data"
            If SaveFileDialog1.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
            SName = SaveFileDialog1.FileName
        Else
            SName = Trim(InputBox(LMessage(4), STitle))
        End If
        If SName = "" Then Exit Sub
        If Database_Exists(SName) Then MsgBox(LMessage(26), MsgBoxStyle.Exclamation, STitle) : Exit Sub
        If MsgBox(LMessage(8), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) <> MsgBoxResult.Yes Then Exit Sub
        Open_Database(SName, True)
    End Sub

    ''' <summary>Opens a database of the server of the settings and signs a user in; a name that is not there yet is created.</summary>
    Private Sub MenuF2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuF2.Click, ToolF2.Click
        GetConnection()
        If Not PassGo Then Exit Sub
        Dim SName As String, Exists As Boolean
        If DatabaseType = DBType.Access Then
            OpenFileDialog1.Filter = "Database Access Files (*.DAT) | *.DAT"
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.Title = LMessage(5)
            OpenFileDialog1.InitialDirectory = Application.StartupPath & "\Data"
            OpenFileDialog1.CheckFileExists = False
            If OpenFileDialog1.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
            SName = OpenFileDialog1.FileName
            Exists = IO.File.Exists(SName)
        Else
            If FrmLServer.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
            SName = Trim(FrmLServer.List1.Text)
            Exists = FrmLServer.List1.Items.Contains(SName)
        End If
        If Not Exists AndAlso MsgBox(LMessage(8), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) <> MsgBoxResult.Yes Then Exit Sub
        Open_Database(SName, Not Exists)
    End Sub

    ''' <summary>
    ''' Opens database SName (creating it, its tables and its first rows when NewData), then signs a
    ''' user in. The commands are turned on only once both have succeeded.
    ''' </summary>
    Private Sub Open_Database(ByVal SName As String, ByVal NewData As Boolean)
        Me.Cursor = Cursors.WaitCursor
        Majeda()
        DataName = ""
        If NewData Then Create_Database(SName) Else GeneralConnection(SName, False)
        Me.Cursor = Cursors.Default
        If Not PassGo Then Exit Sub
        ' A database without the program's Users table is not one of its own: none stays open.
        Try
            Read_To_DataSet("SELECT [Number] FROM [Users] WHERE 1 = 0", "Users", New DataSet)
        Catch ex As Exception
            MsgBox(LMessage(28), MsgBoxStyle.Critical, STitle)
            MenuF3_Click(Nothing, Nothing)
            Exit Sub
        End Try
        Dim Login As Form
        If xLang = 0 Then Login = New FrmUserA Else Login = New FrmUserE
        Login.Tag = 1
        If Login.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
            MenuF3_Click(Nothing, Nothing)
            Exit Sub
        End If
        Open_AC()
    End Sub

    ''' <summary>Drops the report tables that Get_TableName numbered in Temp.mdb, which dbTemp has open.</summary>
    Private Sub Delete_Temp_Tables()
        On Error Resume Next
        Dim Rec As New ADODB.Recordset
        Open_Rec(dbTemp, Rec, "Select * From [Temp]")
        Do While Not Rec.EOF
            dbTemp.Execute("Drop Table [" & Rec.Fields("Number").Value & "]")
            Rec.MoveNext()
        Loop
        Rec.Close()
    End Sub

    Private Sub MenuF3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuF3.Click
        Close_Net()
        GSQLConnection.Close() : AccessConnection.Close() : MySQLConnection.Close()
        DataName = "" : NameData = "" : Users_UserName = ""
        Label1.Text = ""
        Majeda()
    End Sub

    ''' <summary>The status bar's keys, time and date; the panel's lines again after it changed.</summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        SP2.Enabled = Control.IsKeyLocked(Keys.CapsLock)
        SP3.Enabled = Control.IsKeyLocked(Keys.NumLock)
        SP4.Enabled = Control.IsKeyLocked(Keys.Scroll)
        SP5.Text = Format(Now, "HH:mm:ss")
        SP6.Text = Format(Now, R_Date)
        If Panel_Open And DataName <> "" Then
            Panel_Open = False
            Dim DSP As New DataSet
            Read_To_DataSet("SELECT * FROM [Panel] ORDER BY [Date]", "Panel", DSP)
            Label1.Text = ""
            For Each Row As DataRow In DSP.Tables("Panel").Rows
                Label1.Text &= Row("SDesc").ToString & " (" & Format(Row("Date"), R_Date) & ")     "
            Next
            Label1.Left = Panel1.Width
        End If
    End Sub

    ''' <summary>Moves the panel's lines across it, starting again from the edge once they have left it.</summary>
    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Label1.Left -= 1
        If Label1.Right < 0 Then Label1.Left = Panel1.Width
    End Sub

End Class
