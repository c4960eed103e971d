Imports System.Data.SQLite
Imports System.Text.RegularExpressions

''' <summary>
''' Stand-in for the ADODB library (Microsoft ActiveX Data Objects), which has no COM here. Its
''' Connection and Recordset work on Jet files through the OleDb stand-in (SQLite files), with the
''' members the program calls: a Recordset reads all rows of its SELECT, and AddNew / Update write
''' the current row back to the one table it reads.
''' </summary>
Namespace Global.ADODB

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Enum ConnectOptionEnum
        adConnectUnspecified = -1
        adAsyncConnect = 16
    End Enum

    Public Class Connection
        ''' <summary>
        ''' Each Connection owns one inner connection. Recordset reads through it, and Update
        ''' reaches its Lite member directly, so rows are written on the same open connection.
        ''' </summary>
        Friend ReadOnly Jet As New SALES.OleDbConnection

        Public ReadOnly Property State As Integer
            Get
                ' Any inner state other than Open reports as closed (0).
                Return If(Jet.State = ConnectionState.Open, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
            End Get
        End Property

        Public Sub Open(ByVal ConnectionString As String, Optional ByVal UserID As String = "", Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
            Jet.ConnectionString = ConnectionString
            Jet.Open()
        End Sub

        Public Sub Close()
            Jet.Close()
        End Sub

        ''' <summary>
        ''' Runs a statement that returns no rows. The command is disposed as soon as it finishes.
        ''' </summary>
        Public Sub Execute(ByVal CommandText As String)
            Using C As New SALES.OleDbCommand(CommandText, Jet)
                C.ExecuteNonQuery()
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' A Recordset holds every row of its query in memory. Names, Types and each row array share
    ''' one column order, and Ids runs in step with Rows.
    ''' </summary>
    Public Class Recordset
        Private Con As Connection
        Private Table As String = ""
        Private ReadOnly Names As New List(Of String)
        Private ReadOnly Rows As New List(Of Object())
        ''' <summary>
        ''' The rowid of each row in Rows. A value of -1 marks a row made by AddNew that has not yet
        ''' been inserted.
        ''' </summary>
        Private ReadOnly Ids As New List(Of Long)
        ''' <summary>
        ''' Indexes of the columns assigned since the last Update, in assignment order and each
        ''' listed once. Update writes only these columns.
        ''' </summary>
        Private ReadOnly Changed As New List(Of Integer)
        Private ReadOnly Types As New List(Of String)
        ''' <summary>
        ''' Index of the current row. When it equals Rows.Count, EOF is true.
        ''' </summary>
        Private Pos As Integer

        Public ReadOnly Property State As Integer
            Get
                ' Con is set only after the read loop has finished, so a failed Open leaves the
                ' recordset closed.
                Return If(Con Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                ' Counts rows held in memory, including rows added by AddNew and not yet saved.
                Return Rows.Count
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return Pos >= Rows.Count
            End Get
        End Property

        Public ReadOnly Property Fields As New Fields(Me)

        ''' <summary>Reads the rows of Source (SELECT * FROM one table ...) on ActiveConnection.</summary>
        Public Sub Open(ByVal Source As String, ByVal ActiveConnection As Connection, Optional ByVal CursorType As Integer = -1, Optional ByVal LockType As Integer = -1, Optional ByVal Options As Integer = -1)
            ' Close empties the lists, so a reused recordset does not mix in rows from an earlier
            ' query.
            Close()
            ' Takes the name after the first FROM, with its brackets if it has any. For example,
            ' "SELECT * FROM [Stock_A] Where ..." yields "[Stock_A]".
            Table = Regex.Match(Source, "\bFROM\s+(\[[^\]]+\]|\S+)", RegexOptions.IgnoreCase).Groups(1).Value
            ' A leading "SELECT *" becomes "SELECT rowid AS [Jet_RowId], *", so each row carries
            ' the key that Update needs to find it again.
            Using C As New SALES.OleDbCommand(Regex.Replace(Source, "^\s*SELECT\s+\*", "SELECT rowid AS [Jet_RowId], *", RegexOptions.IgnoreCase), ActiveConnection.Jet), R As SALES.OleDbDataReader = C.ExecuteReader()
                ' The loop starts at 1 to skip the rowid column, so column metadata starts at
                ' index 0 like the stored rows.
                For I As Integer = 1 To R.FieldCount - 1
                    Names.Add(R.GetName(I))
                    Types.Add(R.GetDataTypeName(I).ToUpper())
                Next
                Do While R.Read()
                    Dim V(R.FieldCount - 1) As Object
                    R.GetValues(V)
                    Ids.Add(CLng(V(0)))
                    Rows.Add(V.Skip(1).ToArray())
                Loop
            End Using
            Con = ActiveConnection
            ' With no rows, Pos 0 equals Rows.Count, so EOF is true at once.
            Pos = 0
        End Sub

        Public Sub Close()
            Con = Nothing
            Names.Clear() : Types.Clear() : Rows.Clear() : Ids.Clear() : Changed.Clear()
        End Sub

        Public Sub AddNew()
            ' The new row starts as all DBNull with one slot per column. Ids gets -1 so that
            ' Update inserts it.
            Rows.Add(Enumerable.Repeat(Of Object)(DBNull.Value, Names.Count).ToArray())
            Ids.Add(-1)
            Pos = Rows.Count - 1
        End Sub

        ''' <summary>Writes the fields set on the current row; a new row gets back what the table filled in (its counter).</summary>
        Public Sub Update()
            ' Parameters are positional (?) and are added in Changed order, so they match Cols one
            ' for one.
            Using C As New SQLiteCommand("", Con.Jet.Lite)
                Dim Cols As New List(Of String)
                For Each I As Integer In Changed
                    Cols.Add("[" & Names(I) & "]")
                    C.Parameters.AddWithValue(Nothing, Rows(Pos)(I))
                Next
                ' For example, if Changed is [2, 0] on rowid 7, the command is "UPDATE T SET [c2]
                ' = ?, [c0] = ? WHERE rowid = 7". It runs only when some column was set.
                If Ids(Pos) >= 0 Then
                    C.CommandText = "UPDATE " & Table & " SET " & String.Join(" = ?, ", Cols) & " = ? WHERE rowid = " & Ids(Pos)
                    If Cols.Count > 0 Then C.ExecuteNonQuery()
                Else
                    C.CommandText = "INSERT INTO " & Table & If(Cols.Count = 0, " DEFAULT VALUES", " (" & String.Join(", ", Cols) & ") VALUES (" & String.Join(", ", Enumerable.Repeat("?", Cols.Count)) & ")")
                    C.ExecuteNonQuery()
                    ' Storing the new rowid means later Updates on this row become UPDATEs instead
                    ' of a second INSERT.
                    Ids(Pos) = Con.Jet.Lite.LastInsertRowId
                    C.Parameters.Clear()
                    ' The row is read back so that values filled in by the table appear in Rows.
                    ' Plain SELECT * has no rowid column, so the columns line up with Names, and
                    ' GetValues fills the existing array in place.
                    C.CommandText = "SELECT * FROM " & Table & " WHERE rowid = " & Ids(Pos)
                    Using R As SQLiteDataReader = C.ExecuteReader()
                        If R.Read() Then R.GetValues(Rows(Pos))
                    End Using
                End If
            End Using
            Changed.Clear()
        End Sub

        Public Sub MoveNext()
            Pos += 1
        End Sub

        Public Sub MoveLast()
            Pos = Rows.Count - 1
        End Sub

        Friend Property Value(ByVal Name As String) As Object
            Get
                ' Names are matched without regard to case, and the first match wins.
                Return Rows(Pos)(Names.FindIndex(Function(N) String.Equals(N, Name, StringComparison.OrdinalIgnoreCase)))
            End Get
            Set(ByVal NewValue As Object)
                Dim I As Integer = Names.FindIndex(Function(N) String.Equals(N, Name, StringComparison.OrdinalIgnoreCase))
                ' Like Jet, a date field takes a date written as text in the regional order (day first),
                ' and a yes/no field takes True or False written as text.
                If Types(I).Contains("DATE") AndAlso TypeOf NewValue Is String Then NewValue = If(SALES.Jet_Date(NewValue, True), NewValue)
                ' Text such as "True" or "False" becomes a Boolean through CBool.
                If Types(I) = "BIT" AndAlso TypeOf NewValue Is String Then NewValue = CBool(NewValue)
                ' Nothing is stored as DBNull.Value, so an unset field and a cleared field read
                ' the same.
                Rows(Pos)(I) = If(NewValue, DBNull.Value)
                If Not Changed.Contains(I) Then Changed.Add(I)
            End Set
        End Property
    End Class

    Public Class Fields
        Private ReadOnly Rs As Recordset

        Friend Sub New(ByVal Recordset As Recordset)
            Rs = Recordset
        End Sub

        ''' <summary>
        ''' Each access makes a new Field that holds only the recordset and the name. Its Value
        ''' therefore always reads the row that is current at that moment.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Name As String) As Field
            Get
                Return New Field(Rs, Name)
            End Get
        End Property
    End Class

    Public Class Field
        Private ReadOnly Rs As Recordset
        Private ReadOnly Name As String

        Friend Sub New(ByVal Recordset As Recordset, ByVal FieldName As String)
            Rs = Recordset : Name = FieldName
        End Sub

        Public Property Value As Object
            Get
                Return Rs.Value(Name)
            End Get
            Set(ByVal NewValue As Object)
                ' Writing through Field goes to Recordset.Value, which marks the column for the
                ' next Update.
                Rs.Value(Name) = NewValue
            End Set
        End Property
    End Class

End Namespace
