Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Management
Imports System.Data.OleDb
Imports System.Convert
Imports System.Data
Imports Microsoft.SqlServer.Management.Smo

Imports System.Windows.Forms.MessageBox

Partial Module Module6
    ''' <summary>
    ''' Runs SQLite insert, update and delete statements built by joining caller text, each on the
    ''' shared module-level connection. Only table names are bracketed, so callers supply quoted
    ''' values. Each call replaces the shared command, and the connection must already be open.
    ''' </summary>
    Private DS As New DataSet
    Private Adapt As New SqlDataAdapter
    Private AAdapt As New OleDbDataAdapter()
    Private MAdapt As New MySqlDataAdapter()
    Private SQLiteConnection As New SQLite.SQLiteConnection

    Private SQLiteCmd As SQLite.SQLiteCommand = SQLiteConnection.CreateCommand
    Private SQLiteDR As SQLite.SQLiteDataReader = Nothing


    Public Sub SQLite_Data_Insert(ByVal STable As String, ByVal Fields_Name As String, ByVal Fields_Value As String)
        ' Fields "Name, Age" and values "'Ann', 30" give Insert Into [People] (Name, Age) Values
        ' ('Ann', 30).
        SQLiteCmd = New SQLite.SQLiteCommand("Insert Into [" + STable + "] (" + Fields_Name + ") Values (" + Fields_Value + ")", SQLiteConnection)
        SQLiteCmd.ExecuteNonQuery()

    End Sub

    Public Sub SQLite_Data_UpDate(ByVal STable As String, ByVal Fields_Value As String, ByVal SWhare As String)
        ' SWhare is appended with no space, so it must start with one, such as " Where Id=3".
        SQLiteCmd = New SQLite.SQLiteCommand("Update [" + STable + "] Set " + Fields_Value + SWhare, SQLiteConnection)
        SQLiteCmd.ExecuteNonQuery()

    End Sub
    Public Sub SQLite_Data_Delete(ByVal STable As String, ByVal SWhare As String)
        ' An empty SWhare deletes every row of the table.
        SQLiteCmd = New SQLite.SQLiteCommand("Delete From [" + STable + "]" + SWhare, SQLiteConnection)
        SQLiteCmd.ExecuteNonQuery()

    End Sub




End Module
