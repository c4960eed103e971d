Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

''' <summary>
''' Lists the databases of a server in List1 to choose one, or to type the name of a new one.
''' SType is the server's kind (0 SQL Server, 2 MySQL) and tSrvrConnectionString its connection.
''' </summary>
Public Class FrmCLServer

    ''' <summary>
    ''' Values of SType other than 0 and 2 run no query and leave List1 empty without an error.
    ''' </summary>
    Public SType As Byte
    Public tSrvrConnectionString As String = ""

    Private Sub FrmCLServer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        List1.Items.Clear()
        List1.Text = ""
        Me.Text = LMessage(5)
        Try
            If SType = 0 Then
                ' A database_id above 4 skips master, tempdb, model and msdb, the four system
                ' databases SQL Server creates, and the names come back sorted.
                Using Con As New SqlConnection(tSrvrConnectionString), Com As New SqlCommand("SELECT [name] FROM sys.databases WHERE [database_id] > 4 ORDER BY [name]", Con)
                    Con.Open()
                    Using Rd As SqlDataReader = Com.ExecuteReader
                        While Rd.Read : List1.Items.Add(Rd(0).ToString) : End While
                    End Using
                End Using
            ElseIf SType = 2 Then
                Using Con As New MySqlConnection(tSrvrConnectionString), Com As New MySqlCommand("SHOW DATABASES", Con)
                    Con.Open()
                    Using Rd As MySqlDataReader = Com.ExecuteReader
                        While Rd.Read
                            ' SHOW DATABASES has no such filter, so MySQL's own schemas are
                            ' dropped by name, and the order is whatever the server returns.
                            If Array.IndexOf(New String() {"information_schema", "mysql", "performance_schema", "sys"}, Rd(0).ToString) < 0 Then List1.Items.Add(Rd(0).ToString)
                        End While
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' On a failed connection or query the message is shown and the dialog stays open.
            ' List1 keeps any rows read before the failure, and a name can still be typed.
            MsgBox(ex.Message, MsgBoxStyle.Critical, STitle)
        End Try
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' A blank or all-space entry keeps the dialog open. Otherwise the chosen or typed name
        ' stays in List1.Text.
        If Trim(List1.Text) = "" Then Exit Sub
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
