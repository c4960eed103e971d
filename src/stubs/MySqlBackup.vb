' Stand-in for MySqlBackup (the MySqlBackup.NET library, not served for MySql.Data here).
' ExportToFile writes every table of the command's connection database as DROP/CREATE TABLE and
' INSERT statements to a file; ImportFromFile runs such a file back on that connection.
Imports MySql.Data.MySqlClient

Public Class MySqlBackup
    Implements IDisposable
    Private ReadOnly Cmd As MySqlCommand

    ''' <summary>Cmd's Connection may be set after this; it is read when exporting or importing.</summary>
    Public Sub New(ByVal Cmd As MySqlCommand)
        Me.Cmd = Cmd
    End Sub

    Public Sub ExportToFile(ByVal FileName As String)
        Dim Sql As New Text.StringBuilder("SET FOREIGN_KEY_CHECKS=0;" & vbLf)
        Dim Tables As New List(Of String)
        Dim WasClosed As Boolean = Cmd.Connection.State = ConnectionState.Closed
        If WasClosed Then Cmd.Connection.Open()
        Try
            Cmd.CommandText = "SHOW FULL TABLES WHERE Table_type = 'BASE TABLE'"
            Using R As MySqlDataReader = Cmd.ExecuteReader
                While R.Read : Tables.Add(R.GetString(0)) : End While
            End Using
            For Each T As String In Tables
                Dim Name As String = "`" & T.Replace("`", "``") & "`"
                Cmd.CommandText = "SHOW CREATE TABLE " & Name
                Using R As MySqlDataReader = Cmd.ExecuteReader
                    R.Read()
                    Sql.Append("DROP TABLE IF EXISTS " & Name & ";" & vbLf & R.GetString(1) & ";" & vbLf)
                End Using
                Cmd.CommandText = "SELECT * FROM " & Name
                Using R As MySqlDataReader = Cmd.ExecuteReader
                    While R.Read
                        Dim Values(R.FieldCount - 1) As String
                        For i As Integer = 0 To R.FieldCount - 1
                            Values(i) = SqlValue(R.GetValue(i))
                        Next
                        Sql.Append("INSERT INTO " & Name & " VALUES (" & String.Join(", ", Values) & ");" & vbLf)
                    End While
                End Using
            Next
        Finally
            If WasClosed Then Cmd.Connection.Close()
        End Try
        Sql.Append("SET FOREIGN_KEY_CHECKS=1;" & vbLf)
        IO.File.WriteAllText(FileName, Sql.ToString, New Text.UTF8Encoding(False))
    End Sub

    Public Sub ImportFromFile(ByVal FileName As String)
        Dim WasClosed As Boolean = Cmd.Connection.State = ConnectionState.Closed
        If WasClosed Then Cmd.Connection.Open()
        Try
            Dim Script As New MySqlScript(Cmd.Connection, IO.File.ReadAllText(FileName, Text.Encoding.UTF8))
            Script.Execute()
        Finally
            If WasClosed Then Cmd.Connection.Close()
        End Try
    End Sub

    ''' <summary>A value as a MySQL literal: NULL, a number, 0x.. for bytes, else a quoted, escaped string.</summary>
    Private Shared Function SqlValue(ByVal V As Object) As String
        Dim Invariant As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Select Case Type.GetTypeCode(V.GetType)
            Case TypeCode.DBNull : Return "NULL"
            Case TypeCode.Boolean : Return If(CBool(V), "1", "0")
            Case TypeCode.SByte To TypeCode.Decimal : Return Convert.ToString(V, Invariant)
            Case TypeCode.DateTime : Return "'" & CDate(V).ToString("yyyy-MM-dd HH:mm:ss.ffffff", Invariant) & "'"
        End Select
        If TypeOf V Is Byte() Then Return "0x" & BitConverter.ToString(CType(V, Byte())).Replace("-", "")
        Return "'" & MySqlHelper.EscapeString(Convert.ToString(V, Invariant)) & "'"
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
