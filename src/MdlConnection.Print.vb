Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.SQLite
Imports MySql.Data.MySqlClient

Partial Public Module MdlConnection

    ''' <summary>Prints, previews, exports or mails a report through ClassReportA or ClassReportE, by the interface language.</summary>
    Public Sub Print_Crystal(ByVal DataSet1 As DataSet, ByVal SType As Byte, ByVal Ok As Boolean)
        If xLang = 0 Then ClassReportA.Print_Crystal(DataSet1, SType, Ok) Else ClassReportE.Print_Crystal(DataSet1, SType, Ok)
    End Sub

    ''' <summary>Print_Crystal with F owning the dialog and the preview.</summary>
    Public Sub Print_Crystal_Over(ByVal F As Form, ByVal DataSet1 As DataSet, ByVal SType As Byte, ByVal Ok As Boolean)
        If xLang = 0 Then ClassReportA.Print_Crystal_Over(F, DataSet1, SType, Ok) Else ClassReportE.Print_Crystal_Over(F, DataSet1, SType, Ok)
    End Sub

    ''' <summary>Prints the grid with Header above and Footer below it.</summary>
    Public Sub Print_DataGridView(ByVal DG As DataGridView)
        ClassPrinterA.Print_DataGridView(DG)
    End Sub

    ' The report staging file Report\Report.mdb, on ReportCon, which the caller opens and closes.
    Private Sub Report_Execute(ByVal SQL As String)
        Using C As New OleDbCommand(SQL, ReportCon)
            C.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub Data_Report_Insert(ByVal TableName As String, ByVal Fields As String, ByVal Values As String)
        Report_Execute("INSERT INTO [" & TableName & "] (" & Fields & ") VALUES (" & Values & ")")
    End Sub

    Public Sub Data_Report_UpDate(ByVal TableName As String, ByVal SetList As String, ByVal SWhere As String)
        Report_Execute("UPDATE [" & TableName & "] SET " & SetList & SWhere)
    End Sub

    Public Sub Data_Report_Delete(ByVal TableName As String, ByVal SWhere As String)
        Report_Execute("DELETE FROM [" & TableName & "]" & SWhere)
    End Sub

    ' The external database of import and export: tDatabaseType 0 SQL Server, 1 Access, 2 MySQL,
    ' 3 an SQLite file (a salesman's copy, made by BackUp_Database_SQLite).

    ''' <summary>Read_To_DataSet on the external database.</summary>
    Public Sub tRead_To_DataSet(ByVal SQL As String, ByVal TableName As String, ByRef DSet As DataSet)
        If DSet.Tables.Contains(TableName) Then DSet.Tables(TableName).Clear()
        Dim Adapter As IDataAdapter
        If tDatabaseType = 0 Then
            Adapter = New SqlDataAdapter(SQL, tGSQLConnection)
        ElseIf tDatabaseType = 1 Then
            Adapter = New OleDbDataAdapter(SQL, tAccessConnection)
        ElseIf tDatabaseType = 2 Then
            Adapter = New MySqlDataAdapter(Replace_MySql(SQL), tMySQLConnection)
        Else
            Adapter = New SQLiteDataAdapter(SQL, tSQLiteConnection)
        End If
        CType(Adapter, Common.DbDataAdapter).Fill(DSet, TableName)
    End Sub

    Private Sub tExecute_SQL(ByVal SQL As String)
        Dim C As IDbCommand
        If tDatabaseType = 0 Then
            C = New SqlCommand(SQL, tGSQLConnection)
        ElseIf tDatabaseType = 1 Then
            C = New OleDbCommand(SQL, tAccessConnection)
        ElseIf tDatabaseType = 2 Then
            C = New MySqlCommand(Replace_MySql(SQL), tMySQLConnection)
        Else
            C = New SQLiteCommand(SQL, tSQLiteConnection)
        End If
        C.ExecuteNonQuery()
    End Sub

    Public Sub tData_UpDate(ByVal TableName As String, ByVal SetList As String, ByVal SWhere As String)
        tExecute_SQL("UPDATE [" & TableName & "] SET " & SetList & SWhere)
    End Sub

    Public Sub tData_Delete(ByVal TableName As String, ByVal SWhere As String)
        tExecute_SQL("DELETE FROM [" & TableName & "]" & SWhere)
    End Sub

    ''' <summary>Change_To_String for the external database: SQL Server and SQLite keep a flag as the text 'True' or 'False'.</summary>
    Public Function tChange_To_String(ByVal Value As Boolean) As String
        If tDatabaseType = 0 Or tDatabaseType = 3 Then Return "'" & Value.ToString & "'"
        Return Value.ToString
    End Function

End Module
