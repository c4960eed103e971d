' Checks and opens the export target described in the local Access file's ConnectionExport table,
' then sets which export options and buttons the form allows. Check_Connection picks the table row
' by language (RadioButton3), reads its SType to choose SQL Server, Access or MySQL, opens that
' connection to prove it is reachable, and records the database name in FileName and a date format
' in S_Date. CmdServer_Click runs that check again only after FrmCServer returns OK. CmdSave_Click
' passes the nine checkbox states to POS_Export_Database_Access.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.SqlClient
Partial Public Class FrmExpA1
    Inherits System.Windows.Forms.Form

    Private Sub Check_Connection()
        PassGo = Open_DatabaseAccess(Cn, System.Windows.Forms.Application.StartupPath & "\DataBase.Mdb")
        ' RadioButton3 reads the Lang = 1 row and leaves only options 1, 2 and 6 enabled, with
        ' CheckBox10 shown; otherwise the Lang = 2 row enables all nine options.
        If RadioButton3.Checked = True Then
            CheckBox10.Visible = True
            Cmd.CommandText = "SELECT * FROM ConnectionExport Where Lang = 1"
            CheckBox1.Enabled = True
            CheckBox2.Enabled = True
            CheckBox3.Enabled = False
            CheckBox4.Enabled = False
            CheckBox5.Enabled = False
            CheckBox6.Enabled = True
            CheckBox7.Enabled = False
            CheckBox8.Enabled = False
            CheckBox9.Enabled = False
        Else
            CheckBox10.Visible = False
            Cmd.CommandText = "SELECT * FROM ConnectionExport Where Lang = 2"
            CheckBox1.Enabled = True
            CheckBox2.Enabled = True
            CheckBox3.Enabled = True
            CheckBox4.Enabled = True
            CheckBox5.Enabled = True
            CheckBox6.Enabled = True
            CheckBox7.Enabled = True
            CheckBox8.Enabled = True
            CheckBox9.Enabled = True
        End If
        Cmd.Connection = Cn
        DR = Cmd.ExecuteReader
        ' Only the first returned row is used, and its SType decides the branch below: 0 is SQL
        ' Server, 1 is Access, 2 is a MySQL-style server on port 3306.
        DR.Read()
        tDatabaseType = CByte(DR.Item("SType"))

        Try
            If tDatabaseType = 0 Then
                If CBool(DR.Item("OnLocalComputer")) Then
                    ' A local server uses Windows authentication against this machine's name; a
                    ' network server uses TCP with stored credentials; otherwise the SQLExpress
                    ' named instance on ServerIPAddress is used.
                    tSrvrConnectionString = "Data Source=" & My.Computer.Name & ";Integrated Security=SSPI;"
                ElseIf CBool(DR.Item("OnComputerServer")) Then
                    tSrvrConnectionString = "Data Source=" + DR.Item("ServerIPAddress") + ";Network Library=" & "DBMSSOCN;User Id=" & DR.Item("UserName") & ";Password=" & DR.Item("UserPassword") & ";"
                Else
                    tSrvrConnectionString = "Data Source=" + DR.Item("ServerIPAddress") + "\SQLExpress;User Id=" & DR.Item("UserName") & ";Password=" & DR.Item("UserPassword") & ";"
                End If
                ' ServerName is the catalog, so a ServerName of Shop appends "Initial
                ' Catalog=Shop;" to the chosen server string.
                tGSQLConnection.ConnectionString = tSrvrConnectionString & "Initial Catalog=" & DR.Item("ServerName") & ";"
                tGSQLConnection.Open()
                FileName.Text = DR.Item("ServerName")
                ' S_Date holds the date pattern for the chosen engine: month-first for SQL Server,
                ' day-first for Access, ISO order for MySQL.
                S_Date = "MM/dd/yyyy"
            ElseIf tDatabaseType = 1 Then
                tAccessConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:DataBase Password=DB_PASSWORD_PLACEHOLDER;Data Source=" & DR.Item("ServerName") & ";")
                tAccessConnection.Open()
                FileName.Text = DR.Item("ServerName")
                S_Date = "dd/MM/yyyy"
            ElseIf tDatabaseType = 2 Then
                If CBool(DR.Item("OnLocalComputer")) Then
                    tSrvrConnectionString = "Server=localhost;Port=3306;User Id=" & DR.Item("UserName") & ";Pwd=" & DR.Item("UserPassword") & ";"
                ElseIf CBool(DR.Item("OnComputerServer")) Then
                    tSrvrConnectionString = "Server=" + DR.Item("ServerIPAddress") + ";Port=3306;User Id=" & DR.Item("UserName") & ";Pwd=" & DR.Item("UserPassword") & ";"
                Else
                    tSrvrConnectionString = "Server=" + DR.Item("ServerIPAddress") + ";Port=3306;User Id=" & DR.Item("UserName") & ";Pwd=" & DR.Item("UserPassword") & ";"
                End If

                tMySQLConnection.ConnectionString = tSrvrConnectionString & "Database=" & DR.Item("ServerName") & ";"
                tMySQLConnection.Open()
                FileName.Text = DR.Item("ServerName")
                S_Date = "yyyy-MM-dd"
            End If
            CmdOk.Enabled = True
        Catch ex As Exception
            ' Any failure while opening clears FileName, which keeps CmdOk disabled by the checks
            ' below.
            FileName.Text = ""
        End Try

        ' Save needs at least one export option ticked, and OK also needs a non-empty FileName,
        ' meaning the connection opened.
        CmdSave.Enabled = CheckBox1.Checked Or CheckBox2.Checked Or CheckBox3.Checked Or CheckBox4.Checked Or CheckBox5.Checked Or CheckBox6.Checked Or CheckBox7.Checked Or CheckBox8.Checked Or CheckBox9.Checked
        CmdOk.Enabled = CmdSave.Enabled
        If CmdOk.Enabled = True Then
            If FileName.Text = "" Then
                CmdOk.Enabled = False
            Else
                CmdOk.Enabled = True
            End If
        End If

        ' All connections are closed, because this method only tests whether the target can be
        ' reached.
        DR.Close()
        Cn.Close()
        tGSQLConnection.Close()
        tAccessConnection.Close()
        tMySQLConnection.Close()
    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        ' The form is hidden while the export runs and closed afterwards.
        Me.Visible = False
        POS_Export_Database_Access(CheckBox1.Checked, CheckBox2.Checked, CheckBox3.Checked, CheckBox4.Checked, CheckBox5.Checked, CheckBox6.Checked, CheckBox7.Checked, CheckBox8.Checked, CheckBox9.Checked)
        Me.Visible = True
        Me.Close()
    End Sub

    Private Sub CmdServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdServer.Click
        Bar1.Value = 0
        FileName.Text = ""
        CmdOk.Enabled = False
        If RadioButton3.Checked = True Then
            ' The Tag tells FrmCServer the language: 0 for RadioButton3, 1 otherwise.
            FrmCServer.Tag = 0
        Else
            FrmCServer.Tag = 1
        End If

        If FrmCServer.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Check_Connection()
        End If
    End Sub
End Class
