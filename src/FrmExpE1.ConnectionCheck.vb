' Checks that the configured export target can be reached and sets up the form from the result.
' Check_Connection reads one ConnectionExport row from the local DataBase.Mdb, chosen by the
' language radio button. It builds a SQL Server, Access or MySQL connection string from that row,
' opens it as a test, and records the target name and a date format in S_Date. CmdServer_Click
' clears the form, shows FrmCServer and re-runs the check when that dialog returns OK.
' CmdSave_Click passes the nine checkbox states to POS_Export_Database_Access.
Imports System.Data.OleDb
Imports System
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.Data.SQLite


Partial Public Class FrmExpE1
    Inherits System.Windows.Forms.Form

    Private Sub Check_Connection()
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        ' RadioButton3 selects the Lang = 1 settings row, shows CheckBox10 and allows only options
        ' 1, 2 and 6; otherwise the Lang = 2 row is used with all nine options enabled.
        If RadioButton3.Checked Then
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
        ' Only the first matching row is used; the result of Read is not checked.
        DR.Read()

        ' SType picks the target: 0 is SQL Server, 1 is an Access file whose path is in
        ' ServerName, 2 is MySQL on port 3306. Any other value opens nothing but still reaches the
        ' line that enables CmdOk.
        tDatabaseType = DR("SType")
        Try
            If tDatabaseType = 0 Then
                If DR("OnLocalComputer") Then
                    ' A local SQL Server uses Windows authentication; remote servers use the
                    ' stored user name and password, either over TCP (DBMSSOCN) or to the
                    ' SQLExpress instance.
                    tSrvrConnectionString = "Data Source=" & My.Computer.Name & ";Integrated Security=SSPI;"
                ElseIf DR("OnComputerServer") Then
                    tSrvrConnectionString = "Data Source=" + DR("ServerIPAddress") + ";Network Library=" & "DBMSSOCN;User Id=" & DR("UserName") & ";Password=" & DR("UserPassword") & ";"
                Else
                    tSrvrConnectionString = "Data Source=" + DR("ServerIPAddress") + "\SQLExpress;User Id=" & DR("UserName") & ";Password=" & DR("UserPassword") & ";"
                End If

                tGSQLConnection.ConnectionString = tSrvrConnectionString & "Initial Catalog=" & DR("ServerName") & ";"
                tGSQLConnection.Open()

                FileName.Text = DR("ServerName")
                ' S_Date follows the target's date order: for day 5 of month 3, SQL Server gets
                ' 03/05, Access 05/03, and MySQL puts the year first and ends in -03-05.
                S_Date = "MM/dd/yyyy"
            ElseIf tDatabaseType = 1 Then
                tAccessConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:DataBase Password=YOUR_DB_PASSWORD;" & "Data Source=" & DR("ServerName") & ";")
                tAccessConnection.Open()
                FileName.Text = DR("ServerName")
                S_Date = "dd/MM/yyyy"
            ElseIf tDatabaseType = 2 Then
                If DR("OnLocalComputer") Then
                    tSrvrConnectionString = "Server=localhost;Port=3306;User Id=" & DR("UserName") & ";Pwd=" & DR("UserPassword") & ";"
                ElseIf DR("OnComputerServer") Then
                    tSrvrConnectionString = "Server=" + DR("ServerIPAddress") + ";Port=3306;User Id=" & DR("UserName") & ";Pwd=" & DR("UserPassword") & ";"
                Else
                    tSrvrConnectionString = "Server=" + DR("ServerIPAddress") + ";Port=3306;User Id=" & DR("UserName") & ";Pwd=" & DR("UserPassword") & ";"
                End If
                tMySQLConnection.ConnectionString = tSrvrConnectionString & "Database=" & DR("ServerName") & ";"
                tMySQLConnection.Open()
                FileName.Text = DR("ServerName")
                S_Date = "yyyy-MM-dd"
            End If

            CmdOk.Enabled = True
        Catch ex As Exception
            ' A failed open clears FileName, which keeps CmdOk disabled below.
            FileName.Text = ""
        End Try

        ' CmdSave needs at least one option checked, and CmdOk also needs a non-empty FileName,
        ' which only a successful open leaves set.
        CmdSave.Enabled = CheckBox1.Checked Or CheckBox2.Checked _
                       Or CheckBox3.Checked Or CheckBox4.Checked _
                       Or CheckBox5.Checked Or CheckBox6.Checked _
                       Or CheckBox7.Checked Or CheckBox8.Checked _
                       Or CheckBox9.Checked

        CmdOk.Enabled = CmdSave.Enabled
        If CmdOk.Enabled = True Then
            If FileName.Text = "" Then
                CmdOk.Enabled = False
            Else
                CmdOk.Enabled = True
            End If
        End If

        ' The check only proves the target opens; the connections are not kept open for the
        ' export.
        DR.Close()
        Cn.Close()
        tGSQLConnection.Close()
        tAccessConnection.Close()
        tMySQLConnection.Close()

    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        ' The form is hidden while the export runs and is closed once it returns.
        Visible = False
        Call POS_Export_Database_Access(CheckBox1.Checked, CheckBox2.Checked, CheckBox3.Checked, CheckBox4.Checked, _
                    CheckBox5.Checked, CheckBox6.Checked, CheckBox7.Checked, CheckBox8.Checked, CheckBox9.Checked)
        Visible = True
        Me.Close()
    End Sub
    Private Sub CmdServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdServer.Click
        ' Clearing the progress, the target name and CmdOk first means a cancelled dialog leaves
        ' CmdOk disabled until a later check succeeds.
        Bar1.Value = 0
        FileName.Text = ""
        CmdOk.Enabled = False
        If RadioButton3.Checked = True Then
            ' Tag 0 goes with RadioButton3, the same choice that selects the Lang = 1 row in
            ' Check_Connection.
            FrmCServer.Tag = 0
        Else
            FrmCServer.Tag = 1
        End If
        If FrmCServer.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Call Check_Connection()

        End If
    End Sub
End Class
