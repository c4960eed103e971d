Imports System.Data.SQLite

''' <summary>
''' Stand-in for JRO.JetEngine (Jet and Replication Objects), made by CreateObject("JRO.JetEngine").
''' CompactDatabase writes a compacted copy of a Jet file (an SQLite file, see the OleDb stand-in)
''' to a new file; like Jet it will not write over a file that is already there.
''' </summary>
Namespace Global.JRO

    <System.Runtime.InteropServices.ProgId("JRO.JetEngine")>
    Public Class JetEngine

        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
            Dim Target As String = SALES.Jet_File(Destconnection)
            If IO.File.Exists(Target) Then Throw New IO.IOException("Database already exists: " & Target)
            Using Source As New SALES.OleDbConnection(SourceConnection)
                Source.Open()
                Using C As New SQLiteCommand("VACUUM INTO ?", Source.Lite)
                    C.Parameters.AddWithValue(Nothing, Target)
                    C.ExecuteNonQuery()
                End Using
            End Using
        End Sub

    End Class

End Namespace
