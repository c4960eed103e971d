' Lets the user pick and test the database an export or import connection should use, then saves
' that choice in the local DataBase.Mdb. The form's Tag selects the settings table and row. Load
' reads that row into the controls. OK_Button test-opens the chosen SQL Server, Access file or
' MySQL database and, only when that open succeeds, writes the controls back to the same row. The
' radio-button handlers keep at most one of the server-name and IP-address boxes enabled. The
' shared Cn, Cmd and DR objects are opened and closed inside each handler, and Load must set tTag
' before OK_Button runs.
Imports System.Data.OleDb
Imports CrystalDecisions.Shared
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Public Class FrmCServer

    ''' <summary>
    ''' Holds the UPDATE statement that OK_Button_Click builds for the chosen location and row.
    ''' </summary>
    Dim Sql As String
    ''' <summary>
    ''' Settings table chosen in Load from Tag: ConnectionExport for Tag up to 1, ConnectionImport
    ''' otherwise. Both the SELECT and the UPDATE use it.
    ''' </summary>
    Dim tTag As String = ""
    ''' <summary>
    ''' For SQL Server (SType 0) or MySQL (SType 2), fills FileName with an entry picked in
    ''' FrmCLServer. For the Access choice, fills it with a .DAT path from the main form's file
    ''' dialog. FrmCLServer gets the same connection string as OK_Button_Click, but without a
    ''' database part.
    ''' </summary>
    Private Sub CmdEdit_Click(sender As System.Object, e As System.EventArgs) Handles CmdEdit.Click
        ' When a statement fails, including the dialogs, execution skips it and continues with the
        ' next one.
        On Error Resume Next
        If Option1.Checked Then
            FrmCLServer.SType = 0
            If RdoLocalComputer.Checked Then
                ' A local SQL Server uses Windows authentication, so the user name and password
                ' boxes are ignored in this case.
                FrmCLServer.tSrvrConnectionString = "Data Source=" & My.Computer.Name & ";Integrated Security=SSPI;"
            ElseIf RdoServerIPAddress.Checked Then
                ' DBMSSOCN selects the TCP/IP network library, so the box is used as a network
                ' address.
                FrmCLServer.tSrvrConnectionString = "Data Source=" & TxtServerIPAddess.Text & ";Network Library=DBMSSOCN;User Id=" & txtServerUserName.Text & ";Password=" & txtServerUserPassword.Text & ";"
            ElseIf RdoServerName.Checked Then
                ' A server name is always joined to the SQLExpress instance, so SRV1 becomes Data
                ' Source=SRV1\SQLExpress.
                FrmCLServer.tSrvrConnectionString = "Data Source=" & TxtServerName.Text & "\SQLExpress;User Id=" & txtServerUserName.Text & ";Password=" & txtServerUserPassword.Text & ";"
            End If

            If FrmCLServer.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' The chosen list entry is stored upper-cased. Any other dialog result leaves
                ' FileName as it was.
                FileName.Text = UCase(FrmCLServer.List1.Text)
            End If
        ElseIf Option3.Checked Then
            FrmCLServer.SType = 2
            If RdoLocalComputer.Checked Then
                ' MySQL always uses port 3306. For a local server only the host changes to
                ' localhost, and the credentials are still sent.
                FrmCLServer.tSrvrConnectionString = "Server=localhost;Port=3306;User Id=" & txtServerUserName.Text & ";Pwd=" & txtServerUserPassword.Text & ";"
            ElseIf RdoServerIPAddress.Checked Then
                FrmCLServer.tSrvrConnectionString = "Server=" & TxtServerIPAddess.Text & ";Port=3306;User Id=" & txtServerUserName.Text & ";Pwd=" & txtServerUserPassword.Text & ";"
            ElseIf RdoServerName.Checked Then
                FrmCLServer.tSrvrConnectionString = "Server=" & TxtServerName.Text & ";Port=3306;User Id=" & txtServerUserName.Text & ";Pwd=" & txtServerUserPassword.Text & ";"
            End If

            If FrmCLServer.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                FileName.Text = UCase(FrmCLServer.List1.Text)
            End If
        Else
            With FrmMain.OpenFileDialog1
                .Filter = "Database Access Files (*.DAT) | *.DAT"
                .FileName = ""
                .Title = LMessage(5)
                ' The file dialog starts in the Data folder beside the executable.
                .InitialDirectory = Application.StartupPath & "\Data"
                .ValidateNames = False
                'Display the dialogue for file selection
                .ShowDialog()
                ' SafeFileName is empty when the dialog is cancelled, so the previous path is
                ' kept.
                If .SafeFileName <> "" Then
                    FileName.Text = UCase(.FileName)
                End If
            End With
        End If
    End Sub
    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        Dim exportedDatabase As MySqlConnection
        Dim exportedDatabase2 As SqlConnection
        Dim command As MySqlCommand
        Dim Command2 As SqlCommand
        Dim reader2 As SqlDataReader = Nothing
        Dim reader As MySqlDataReader = Nothing
        ' Records the target type that is saved as SType: 0 for SQL Server, 1 for the Access file,
        ' 2 for MySQL.
        Dim Value As Byte = 0
        Dim ConnString As String = ""
        Dim MyDatabase As OleDbConnection
        Dim accessCommand As OleDbCommand
        Dim reader3 As OleDbDataReader = Nothing
        ' All three connections are created up front, so the Close calls after the test work
        ' whichever branch ran.
        exportedDatabase2 = New SqlConnection
        Command2 = exportedDatabase2.CreateCommand
        exportedDatabase = New MySqlConnection
        command = exportedDatabase.CreateCommand
        MyDatabase = New OleDbConnection
        accessCommand = MyDatabase.CreateCommand
        Me.Cursor = Cursors.WaitCursor
        Try 'Verify Connection
            If Option1.Checked Then
                If RdoLocalComputer.Checked Then
                    ConnString = "Data Source=" & My.Computer.Name & ";Integrated Security=SSPI;"
                ElseIf RdoServerIPAddress.Checked Then
                    ConnString = "Data Source=" & TxtServerIPAddess.Text & ";Network Library=DBMSSOCN;User Id=" & txtServerUserName.Text & ";Password=" & txtServerUserPassword.Text & ";"
                ElseIf RdoServerName.Checked Then
                    ConnString = "Data Source=" & TxtServerName.Text & "\SQLExpress;User Id=" & txtServerUserName.Text & ";Password=" & txtServerUserPassword.Text & ";"
                End If
                ' Example: server name SRV1 with FileName SALES gives Data
                ' Source=SRV1\SQLExpress;User Id=..;Password=..;Initial Catalog=SALES;.
                exportedDatabase2.ConnectionString = ConnString & "Initial Catalog=" & FileName.Text & ";"
                Value = 0
                exportedDatabase2.Open()
                PassGo = True ' Connection Established
            ElseIf Option2.Checked Then
                ' The Access branch opens the file in FileName through the Jet 4.0 provider, and
                ' the server settings play no part.
                MyDatabase = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:DataBase Password=YOUR_DB_PASSWORD;Data Source=" & FileName.Text & ";")
                Value = 1
                MyDatabase.Open()
                PassGo = True ' Connection Established
            ElseIf Option3.Checked Then
                If RdoLocalComputer.Checked Then
                    ConnString = "Server=localhost;Port=3306;User Id=" & txtServerUserName.Text & ";Pwd=" & txtServerUserPassword.Text & ";"
                ElseIf RdoServerIPAddress.Checked Then
                    ConnString = "Server=" & TxtServerIPAddess.Text & ";Port=3306;User Id=" & txtServerUserName.Text & ";Pwd=" & txtServerUserPassword.Text & ";"
                ElseIf RdoServerName.Checked Then
                    ConnString = "Server=" & TxtServerName.Text & ";Port=3306;User Id=" & txtServerUserName.Text & ";Pwd=" & txtServerUserPassword.Text & ";"
                End If
                exportedDatabase.ConnectionString = ConnString & "Database=" & FileName.Text & ";"
                Value = 2
                exportedDatabase.Open()
                PassGo = True ' Connection Established
            End If
        Catch ex As Exception
            ' On failure the message is shown and the check below leaves the method, so the dialog
            ' stays open for correction.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, STitle)
            PassGo = False ' Connection Failed
        End Try

        Me.Cursor = Cursors.Default
        If PassGo = False Then Exit Sub
        ' The test connections only prove the settings work, so they are closed before saving.
        ' Closing one that was never opened has no effect.
        exportedDatabase2.Close()
        MyDatabase.Close()
        exportedDatabase.Close()

        Try
            ' Reopens the local settings database through the shared Cn.
            PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
            Cmd.Connection = Cn
            ' Tag 0 and 2 update the Lang = 1 row, other tags the Lang = 2 row, matching the row
            ' Load read. The two flags encode the location: True/False for local, False/True for
            ' IP address, False/False for server name.
            If Me.Tag = 0 Or Me.Tag = 2 Then
                If RdoLocalComputer.Checked = True Then
                    Sql = "UPDATE " & tTag & " SET OnLocalComputer = True, OnComputerServer = False, ServerIPAddress = ?, ServerName = ?, UserName = ?, UserPassword = ?, SType = ? Where Lang = 1"
                ElseIf RdoServerIPAddress.Checked Then
                    Sql = "UPDATE " & tTag & " SET OnLocalComputer = False, OnComputerServer = True, ServerIPAddress = ?, ServerName = ?, UserName = ?, UserPassword = ?, SType = ? Where Lang = 1"
                ElseIf RdoServerName.Checked Then
                    Sql = "UPDATE " & tTag & " SET OnLocalComputer = False, OnComputerServer = False, ServerIPAddress = ?, ServerName = ?, UserName = ?, UserPassword = ?, SType = ? Where Lang = 1"
                End If
            Else
                If RdoLocalComputer.Checked = True Then
                    Sql = "UPDATE " & tTag & " SET OnLocalComputer = True, OnComputerServer = False, ServerIPAddress = ?, ServerName = ?, UserName = ?, UserPassword = ?, SType = ? Where Lang = 2"
                ElseIf RdoServerIPAddress.Checked Then
                    Sql = "UPDATE " & tTag & " SET OnLocalComputer = False, OnComputerServer = True, ServerIPAddress = ?, ServerName = ?, UserName = ?, UserPassword = ?, SType = ? Where Lang = 2"
                ElseIf RdoServerName.Checked Then
                    Sql = "UPDATE " & tTag & " SET OnLocalComputer = False, OnComputerServer = False, ServerIPAddress = ?, ServerName = ?, UserName = ?, UserPassword = ?, SType = ? Where Lang = 2"
                End If
            End If

            Cmd.CommandText = Sql
            Cmd.Parameters.Clear()
            ' OleDb binds ? placeholders by position, so these must stay in the column order used
            ' in Sql. The ServerIPAddress column holds the server name when that option is chosen,
            ' and Load uses OnComputerServer to tell the two apart.
            Cmd.Parameters.AddWithValue("@ServerIPAddress", If(RdoServerName.Checked, TxtServerName.Text, TxtServerIPAddess.Text))
            ' The ServerName column stores FileName: a database name for the servers, or the file
            ' path for Access.
            Cmd.Parameters.AddWithValue("@ServerName", FileName.Text)
            Cmd.Parameters.AddWithValue("@UserName", txtServerUserName.Text)
            Cmd.Parameters.AddWithValue("@UserPassword", txtServerUserPassword.Text)
            Cmd.Parameters.AddWithValue("@SType", CInt(Value))
            Cmd.ExecuteNonQuery()
            Cmd.Parameters.Clear()
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Cn.Close()
            ' The dialog closes with OK only when the update succeeded.
            Me.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Cancel saves nothing, and FormClosing still runs afterwards.
    ''' </summary>
    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs on every close: after Cancel, after a successful save and after a failed one.
    ''' </summary>
    Private Sub FrmCServer_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        GetConnection()
    End Sub
    Private Sub FrmCServer_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Tag is compared as a number. For example, Tag 3 reads ConnectionImport Where Lang = 2,
        ' and Tag 0 reads ConnectionExport Where Lang = 1.
        If Me.Tag <= 1 Then
            tTag = "ConnectionExport"
        Else
            tTag = "ConnectionImport"
        End If

        txtServerUserName.Text = ""
        txtServerUserPassword.Text = ""
        FileName.Text = ""
        ' Checking this first fires its handler, which disables and clears the remote-server
        ' controls before the stored values are applied.
        RdoLocalComputer.Checked = True
        TxtServerIPAddess.Text = ""
        TxtServerName.Text = ""
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        If Me.Tag = 0 Or Me.Tag = 2 Then
            Cmd.CommandText = "SELECT * FROM " & tTag & " Where Lang = 1"
        Else
            Cmd.CommandText = "SELECT * FROM " & tTag & " Where Lang = 2"
        End If
        Cmd.Connection = Cn
        DR = Cmd.ExecuteReader
        ' Only the first matching row is read.
        DR.Read()
        If DR("SType") = 0 Then
            Option1.Checked = True
        ElseIf DR("SType") = 1 Then
            Option2.Checked = True
        ElseIf DR("SType") = 2 Then
            Option3.Checked = True
        End If
        ' Setting RdoServerComputer fires its handler, which re-enables the server radios. The
        ' stored OnComputerServer flag then picks the final option and which box receives
        ' ServerIPAddress.
        RdoLocalComputer.Checked = DR("OnLocalComputer")
        If Not RdoLocalComputer.Checked Then
            RdoServerComputer.Checked = True
            If DR("OnComputerServer") Then
                RdoServerIPAddress.Checked = True
                TxtServerIPAddess.Text = DR("ServerIPAddress")
            Else
                RdoServerName.Checked = True
                TxtServerName.Text = DR("ServerIPAddress")
            End If
        End If

        txtServerUserName.Text = DR("UserName")
        txtServerUserPassword.Text = DR("UserPassword")
        FileName.Text = DR("ServerName")
        DR.Close()
        Cn.Close()
    End Sub

    ''' <summary>
    ''' Nothing here re-enables these controls. RdoServerComputer_CheckedChanged does that when the
    ''' remote option is chosen.
    ''' </summary>
    Private Sub RdoLocalComputer_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RdoLocalComputer.CheckedChanged
        If RdoLocalComputer.Checked Then
            RdoServerIPAddress.Enabled = False
            TxtServerIPAddess.Enabled = False
            TxtServerIPAddess.Text = ""
            RdoServerName.Enabled = False
            TxtServerName.Enabled = False
            TxtServerName.Text = ""
        End If
    End Sub

    Private Sub RdoServerComputer_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RdoServerComputer.CheckedChanged
        If RdoServerComputer.Checked Then
            RdoServerName.Enabled = True
            RdoServerIPAddress.Enabled = True
            If RdoServerIPAddress.Checked = True Then
                TxtServerIPAddess.Enabled = True
                TxtServerName.Enabled = False
            Else
                ' With neither server option checked, the name option becomes the default.
                RdoServerName.Checked = True
                TxtServerName.Enabled = True
                TxtServerIPAddess.Enabled = False
            End If
        End If
    End Sub
    Private Sub RdoServerName_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RdoServerName.CheckedChanged
        If RdoServerName.Checked Then
            TxtServerName.Enabled = True
            TxtServerIPAddess.Enabled = False
            ' Clearing the other box leaves a single address value, which the UPDATE stores in the
            ' one ServerIPAddress column.
            TxtServerIPAddess.Text = ""
        End If
    End Sub
    Private Sub RdoServerIPAddress_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RdoServerIPAddress.CheckedChanged
        If RdoServerIPAddress.Checked Then
            TxtServerIPAddess.Enabled = True
            TxtServerName.Enabled = False
            ' Same rule as the name option: only the IP box keeps a value.
            TxtServerName.Text = ""
        End If
    End Sub
    Private Sub TxtServerIPAddess_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtServerName.KeyPress, TxtServerIPAddess.KeyPress
        ' An apostrophe keystroke is swallowed, so it cannot be typed into either server box.
        If e.KeyChar = "'" Then
            e.Handled = True
        End If
    End Sub

    Private Sub Option1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Option1.CheckedChanged, Option2.CheckedChanged, Option3.CheckedChanged
        ' All three options share this handler. The Access file choice disables GroupBox1, and
        ' either server choice enables it.
        If Option2.Checked Then
            GroupBox1.Enabled = False
        Else
            GroupBox1.Enabled = True
        End If
    End Sub

End Class
