Imports ADODB
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Data.SQLite
Module Module5
    ''' <summary>
    ''' Module-level Dim fields are private single instances, created once per process.
    ''' </summary>
    Dim DS As New DataSet
    Dim Adapt As New SqlDataAdapter
    Dim AAdapt As New OleDbDataAdapter
    Dim MAdapt As New MySqlDataAdapter
    Dim TDataRc As New Recordset
    Dim TDataRc1 As New Recordset
    Dim TDataRc2 As New Recordset

    ''' <summary>The root of the first removable drive that is ready (a flash disk), "" when none is.</summary>
    Private Function Flash_Driver() As String
        Dim D As IO.DriveInfo = IO.DriveInfo.GetDrives.FirstOrDefault(Function(X) X.DriveType = IO.DriveType.Removable AndAlso X.IsReady)
        Return If(D Is Nothing, "", D.RootDirectory.FullName.TrimEnd("\"c))
    End Function
End Module
