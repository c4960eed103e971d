Imports System.Data.Common
Imports System.Data.SQLite
Imports System.Text.RegularExpressions

''' <summary>
''' Stand-in for System.Data.OleDb with the Microsoft.Jet.OLEDB.4.0 provider, which Mono lacks.
''' Being a module of the root namespace, its classes win over Imports System.Data.OleDb in every
''' file, both as OleDbCommand and as OleDb.OleDbCommand. Each Jet file (.mdb) named by Data
''' Source is an SQLite file at that path (found whatever the case of its letters, as on Windows),
''' and the Jet SQL the program sends is turned into SQLite's: #date# literals, 'yyyy/MM/dd' texts,
''' day-first texts written to date columns, DELETE * FROM, @name and ? parameters, INSERT INTO t
''' IN 'file' SELECT * and the functions CDate, Val, IsNumeric and DateAdd.
''' </summary>
Public Module OleDb

    ' Dates are kept as SQLite keeps DateTime parameters, so that they compare as text.
    Private Const Jet_Stamp As String = "yyyy-MM-dd HH:mm:ss"
    ''' <summary>
    ''' TryParseExact tries these formats in order and keeps the first that fits. A year-first text
    ''' is read as year-month-day. A slash date with the year last is read month first. It falls
    ''' back to day first only when the month would be impossible, so "03/04/2020" is 4 March but
    ''' "13/04/2020" is 13 April.
    ''' </summary>
    Private ReadOnly Jet_Formats() As String = {"yyyy/M/d", "yyyy-M-d", "M/d/yyyy", "d/M/yyyy"}

    ''' <summary>The file of a Jet connection string's Data Source, with this system's separators.</summary>
    Friend Function Jet_File(ByVal ConnectionString As String) As String
        ' Takes everything after "Data Source=" up to the next semicolon, whatever the case of the
        ' key. For example, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\data\sales.mdb;"
        ' yields "C:\data\sales.mdb". A string without Data Source yields the empty string,
        ' because the group of a failed match is empty.
        Dim M As Match = Regex.Match(ConnectionString, "Data Source\s*=\s*([^;]*)", RegexOptions.IgnoreCase)
        ' Backslashes become the system's separator, so on Linux "C:\data\sales.mdb" becomes
        ' "C:/data/sales.mdb". On Windows the text is unchanged.
        Return M.Groups(1).Value.Trim().Replace("\"c, IO.Path.DirectorySeparatorChar)
    End Function

    ''' <summary>An existing file found whatever the case of its letters, as Jet finds it on Windows; else Path.</summary>
    Friend Function Jet_Found(ByVal Path As String) As String
        ' Resolves the path one level at a time from the top. For example,
        ' "/home/u/Data/Sales.mdb" with "/home/u/data/SALES.MDB" on disk first resolves
        ' "/home/u/Data" to "/home/u/data", then finds "SALES.MDB" in that folder.
        Dim Folder As String = IO.Path.GetDirectoryName(Path)
        ' The recursion stops at a path that exists as written, or at one with no folder part
        ' left, such as a root.
        If IO.File.Exists(Path) OrElse IO.Directory.Exists(Path) OrElse String.IsNullOrEmpty(Folder) Then Return Path
        Folder = Jet_Found(Folder)
        ' If no folder can be matched, the path is returned as given, and Open then reports the
        ' file as missing.
        If Not IO.Directory.Exists(Folder) Then Return Path
        ' The first entry whose name equals the wanted one, ignoring case, wins. If nothing
        ' matches, the path comes back unchanged.
        Return If(IO.Directory.GetFileSystemEntries(Folder).FirstOrDefault(Function(E) String.Equals(IO.Path.GetFileName(E), IO.Path.GetFileName(Path), StringComparison.OrdinalIgnoreCase)), Path)
    End Function

    ''' <summary>A date as Jet reads it (a 4-digit year first, else month first, else day first).</summary>
    Friend Function Jet_Date(ByVal Text As String, Optional ByVal DayFirst As Boolean = False) As Object
        ' Splits at the first space only, so "2020/3/4 13:05:00" gives the date part "2020/3/4"
        ' and the time part "13:05:00".
        Dim Parts() As String = Text.Trim().Split(New Char() {" "c}, 2)
        ' With DayFirst the month-first format is left out, so "04/03/2020" is read as 4 March.
        ' This is how CDate reads regional text.
        Dim Formats() As String = If(DayFirst, {"yyyy/M/d", "yyyy-M-d", "d/M/yyyy"}, Jet_Formats)
        Dim D As Date, T As Date
        ' Returns Nothing, not DBNull, when the date part fits no format. Callers choose their own
        ' fallback.
        If Not Date.TryParseExact(Parts(0), Formats, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, D) Then Return Nothing
        ' The time part is read loosely, and only its time of day is added. An unreadable time is
        ' dropped, and the date keeps midnight.
        If Parts.Length > 1 AndAlso Date.TryParse(Parts(1), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.NoCurrentDateDefault, T) Then D = D.Add(T.TimeOfDay)
        ' The result is text in Jet_Stamp, so "2020/3/4 13:05:00" becomes "2020-03-04 13:05:00",
        ' and seconds fractions are lost.
        Return D.ToString(Jet_Stamp)
    End Function

    ''' <summary>Jet SQL as SQLite takes it; text in quotes and [names] are kept but for dates.</summary>
    Friend Function Jet_Sql(ByVal Sql As String) As String
        Dim S As New System.Text.StringBuilder, I As Integer = 0, J As Integer
        Do While I < Sql.Length
            Dim C As Char = Sql(I)
            J = I + 1
            If C = "'"c Then
                ' A doubled quote inside a literal, as in 'O''Brien', is skipped as an escaped
                ' quote rather than taken as the end.
                Do While J < Sql.Length AndAlso (Sql(J) <> "'"c OrElse (J + 1 < Sql.Length AndAlso Sql(J + 1) = "'"c))
                    J += If(Sql(J) = "'"c, 2, 1)
                Loop
                ' Steps past the closing quote. An unclosed literal runs to the end of the text.
                J = Math.Min(J + 1, Sql.Length)
                Dim Text As String = Sql.Substring(I, J - I)
                ' Only a whole literal that is a year-first date, with an optional time, is
                ' rewritten. For example, '2020/3/4' becomes '2020-03-04 00:00:00'. Day-first
                ' texts such as '04/03/2020' pass through here and are handled after the write by
                ' Jet_Dates.
                Dim D As Object = If(Regex.IsMatch(Text, "^'\d{4}[-/]\d{1,2}[-/]\d{1,2}( [\d:]+)?'$"), Jet_Date(Text.Trim("'"c)), Nothing)
                S.Append(If(D Is Nothing, Text, "'" & D & "'"))
            ElseIf C = "["c Then
                ' A bracketed name is copied through its closing bracket, so an @ or # inside it
                ' is left alone. An unclosed bracket takes the rest of the text.
                J = Sql.IndexOf("]"c, I) + 1 : If J = 0 Then J = Sql.Length
                S.Append(Sql, I, J - I)
            ElseIf C = "#"c AndAlso Sql.IndexOf("#"c, J) > 0 Then
                J = Sql.IndexOf("#"c, J) + 1
                ' The text between the marks is read month first, so #3/4/2020# becomes
                ' '2020-03-04 00:00:00'. Text that is not a date becomes the empty literal ''.
                S.Append("'" & Jet_Date(Sql.Substring(I + 1, J - I - 2)) & "'")
            ElseIf C = "@"c Then
                ' A name is the letters, digits and underscores after the @. Each occurrence
                ' becomes its own ? mark, so a name used twice needs two parameters.
                Do While J < Sql.Length AndAlso (Char.IsLetterOrDigit(Sql(J)) OrElse Sql(J) = "_"c)
                    J += 1
                Loop
                S.Append("?")
            Else
                S.Append(C)
            End If
            I = J
        Loop
        ' Only a leading DELETE * FROM is rewritten, to the form SQLite accepts.
        Sql = Regex.Replace(S.ToString(), "^\s*DELETE\s+\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
        ' SQLite's reader knows datetime, not smalldatetime, as a date.
        If Regex.IsMatch(Sql, "^\s*CREATE\s+TABLE\b", RegexOptions.IgnoreCase) Then Sql = Regex.Replace(Sql, "\bsmalldatetime\b", "datetime", RegexOptions.IgnoreCase)
        Return Sql
    End Function

    ' The Jet functions the program's SQL calls that SQLite has not.
    Private Function Jet_CDate(ByVal Name As String, ByVal Args() As Object) As Object
        ' A NULL argument stays NULL, as in Jet.
        If IsDBNull(Args(0)) Then Return DBNull.Value
        ' Reads day first, so '04/03/2020' gives '2020-03-04 00:00:00'. Text that cannot be read
        ' becomes NULL rather than raising an error inside SQLite.
        Return If(Jet_Date(Args(0).ToString(), True), DBNull.Value)
    End Function

    Private Function Jet_Val(ByVal Name As String, ByVal Args() As Object) As Object
        If IsDBNull(Args(0)) Then Return DBNull.Value
        ' VB's Val reads only the leading number, so "12abc" gives 12 and "abc" gives 0.
        Return Val(Args(0).ToString())
    End Function

    Private Function Jet_IsNumeric(ByVal Name As String, ByVal Args() As Object) As Object
        ' SQLite has no boolean type, so the answer is returned as 1 or 0.
        Return If(IsNumeric(Args(0)), 1, 0)
    End Function

    Private Function Jet_DateAdd(ByVal Name As String, ByVal Args() As Object) As Object
        ' A NULL count or date gives NULL, whatever the interval.
        If IsDBNull(Args(1)) OrElse IsDBNull(Args(2)) Then Return DBNull.Value
        ' The date is first read as Jet reads it, then by invariant parsing of the raw text. If
        ' both fail, Date.Parse throws, and the SQL statement fails.
        Dim D As Date = Date.Parse(If(Jet_Date(Args(2).ToString()), Args(2).ToString()), Globalization.CultureInfo.InvariantCulture)
        Dim N As Integer = CInt(Args(1))
        ' Interval codes ignore case. Codes listed nowhere here, including "d", "y" and "w", add
        ' days.
        Select Case LCase(Args(0).ToString())
            Case "yyyy" : D = D.AddYears(N)
            ' A quarter is three months.
            Case "q" : D = D.AddMonths(3 * N)
            ' AddMonths clamps to the month's last day, so adding 1 month to '2020-01-31' gives
            ' '2020-02-29 00:00:00'.
            Case "m" : D = D.AddMonths(N)
            Case "ww" : D = D.AddDays(7 * N)
            Case "h" : D = D.AddHours(N)
            Case "n" : D = D.AddMinutes(N)
            Case "s" : D = D.AddSeconds(N)
            Case Else : D = D.AddDays(N)
        End Select
        ' Returned in Jet_Stamp so that it compares as text with stored dates.
        Return D.ToString(Jet_Stamp)
    End Function

    Public Class OleDbConnection
        Inherits DbConnection

        ''' <summary>
        ''' The connection string is kept as given. Lite is Nothing while the connection is closed,
        ''' and State is derived from it.
        ''' </summary>
        Private Text As String = ""
        Friend Lite As SQLiteConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal ConnectionString As String)
            Text = ConnectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return Text
            End Get
            Set(ByVal Value As String)
                Text = Value
            End Set
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                ' The Data Source path with this system's separators, before any case matching.
                Return Jet_File(Text)
            End Get
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return "04.00.0000"
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                ' Only Closed and Open are ever reported.
                Return If(Lite Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        ''' <summary>Opens the file of Data Source, whatever the case of its letters; like Jet, a missing file is an error.</summary>
        Public Overrides Sub Open()
            ' Opening an open connection throws, so callers must Close first.
            If Lite IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            ' FailIfMissing stops SQLite from creating an empty file at a wrong path. Jet_Found
            ' first matches the path's case to what is on disk.
            Dim B As New SQLiteConnectionStringBuilder With {.DataSource = Jet_Found(DataSource), .FailIfMissing = True}
            Dim L As New SQLiteConnection(B.ConnectionString)
            L.Open()
            ' These functions are bound on each connection as it opens, so they exist only on
            ' connections opened here. Their argument counts are fixed: three for DateAdd and one
            ' for each of the others.
            L.BindFunction(New SQLiteFunctionAttribute("CDate", 1, FunctionType.Scalar), New SQLiteInvokeDelegate(AddressOf Jet_CDate), Nothing)
            L.BindFunction(New SQLiteFunctionAttribute("Val", 1, FunctionType.Scalar), New SQLiteInvokeDelegate(AddressOf Jet_Val), Nothing)
            L.BindFunction(New SQLiteFunctionAttribute("IsNumeric", 1, FunctionType.Scalar), New SQLiteInvokeDelegate(AddressOf Jet_IsNumeric), Nothing)
            L.BindFunction(New SQLiteFunctionAttribute("DateAdd", 3, FunctionType.Scalar), New SQLiteInvokeDelegate(AddressOf Jet_DateAdd), Nothing)
            ' Lite is set only after the open and the bindings succeed, so a failed Open still
            ' reports Closed.
            Lite = L
        End Sub

        Public Overrides Sub Close()
            ' Closing an already closed connection does nothing.
            If Lite IsNot Nothing Then Lite.Dispose()
            Lite = Nothing
        End Sub

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            ' Works only on an open connection. The SQLite transaction it returns is what the
            ' command's DbTransaction setter expects.
            Return Lite.BeginTransaction(isolationLevel)
        End Function

        ''' <summary>
        ''' The new command carries empty text and is bound to this connection.
        ''' </summary>
        Public Shadows Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return CreateCommand()
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class OleDbCommand
        Inherits DbCommand

        ''' <summary>
        ''' The SQLite command keeps its parameters across runs. Its SQL is rebuilt from Text on
        ''' every run.
        ''' </summary>
        Private ReadOnly Lite As New SQLiteCommand
        Private Con As OleDbConnection
        Private Text As String = ""
        ''' <summary>
        ''' Set by Ready when it attaches a file, so that ExecuteNonQuery's Finally detaches it.
        ''' </summary>
        Private Attached As Boolean

        Public Sub New()
        End Sub

        Public Sub New(ByVal CommandText As String, Optional ByVal Connection As OleDbConnection = Nothing)
            Text = CommandText : Con = Connection
        End Sub

        Public Overrides Property CommandText As String
            Get
                Return Text
            End Get
            Set(ByVal Value As String)
                Text = Value
            End Set
        End Property

        Public Shadows Property Connection As OleDbConnection
            Get
                Return Con
            End Get
            Set(ByVal Value As OleDbConnection)
                Con = Value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return Con
            End Get
            Set(ByVal Value As DbConnection)
                ' Any connection that is not an OleDbConnection makes this cast throw.
                Con = CType(Value, OleDbConnection)
            End Set
        End Property

        ''' <summary>Like OleDb's, the parameters fill the ? marks in the order they were added.</summary>
        Public Shadows ReadOnly Property Parameters As SQLiteParameterCollection
            Get
                Return Lite.Parameters
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return Lite.Parameters
            End Get
        End Property

        Public Overrides Property CommandTimeout As Integer
            Get
                Return Lite.CommandTimeout
            End Get
            Set(ByVal Value As Integer)
                Lite.CommandTimeout = Value
            End Set
        End Property

        Public Overrides Property CommandType As CommandType
            Get
                ' Only text commands exist here, so the setter ignores its value.
                Return CommandType.Text
            End Get
            Set(ByVal Value As CommandType)
            End Set
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return Lite.Transaction
            End Get
            Set(ByVal Value As DbTransaction)
                ' Accepts only SQLite transactions, such as those from
                ' OleDbConnection.BeginDbTransaction.
                Lite.Transaction = CType(Value, SQLiteTransaction)
            End Set
        End Property

        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource

        Public Overrides Sub Cancel()
            Lite.Cancel()
        End Sub

        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New SQLiteParameter
        End Function

        ''' <summary>The SQLite command of the text, on the open file; INSERT INTO t IN 'file' attaches that file first.</summary>
        Private Function Ready() As SQLiteCommand
            ' Text is translated on each call, so a CommandText changed between runs takes effect.
            If Con Is Nothing OrElse Con.Lite Is Nothing Then Throw New InvalidOperationException("The connection is not open.")
            Dim Sql As String = Jet_Sql(Text)
            ' Groups are the target table, the file holding it, the source table, and any trailing
            ' clause. For example, INSERT INTO Sales IN 'C:\old.mdb' SELECT * FROM Sales WHERE
            ' Y=2019 attaches old.mdb and runs INSERT INTO Jet_In.Sales ([Id], [Y]) SELECT [Id],
            ' [Y] FROM Sales WHERE Y=2019.
            Dim M As Match = Regex.Match(Sql, "^\s*INSERT\s+INTO\s+(\[[^\]]+\]|\S+)\s+IN\s+'([^']*)'\s+SELECT\s+\*\s+FROM\s+(\[[^\]]+\]|\S+)(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If M.Success Then
                ' Jet appends SELECT * by column name, so the source's names are listed.
                Dim Names As String = String.Join(", ", Columns(M.Groups(3).Value))
                Using Attach As New SQLiteCommand("ATTACH DATABASE ? AS Jet_In", Con.Lite)
                    ' The path is passed as a parameter, so quotes in it need no escaping.
                    Attach.Parameters.AddWithValue(Nothing, M.Groups(2).Value.Replace("\"c, IO.Path.DirectorySeparatorChar))
                    Attach.ExecuteNonQuery()
                End Using
                Attached = True
                ' The target needs columns with the same names as the source's columns. Their
                ' order may differ.
                Sql = "INSERT INTO Jet_In." & M.Groups(1).Value & " (" & Names & ") SELECT " & Names & " FROM " & M.Groups(3).Value & M.Groups(4).Value
            End If
            Lite.Connection = Con.Lite
            Lite.CommandText = Sql
            ' Named marks became ?, so every parameter is bound by its place.
            For Each P As SQLiteParameter In Lite.Parameters
                ' For example, with "Id = @Id AND Name = @Name", adding Name before Id binds
                ' Name's value to Id.
                P.ParameterName = Nothing
            Next
            Return Lite
        End Function

        ''' <summary>The [names] of the columns of Table, only those whose type holds Kind when one is given.</summary>
        Private Function Columns(ByVal Table As String, Optional ByVal Kind As String = "") As List(Of String)
            ' Kind is matched against the upper-cased type, so "DATE" also matches DATETIME and
            ' SMALLDATETIME. An empty Kind matches every column.
            Columns = New List(Of String)
            Using Info As New SQLiteCommand("PRAGMA table_info(" & Table & ")", Con.Lite), R As SQLiteDataReader = Info.ExecuteReader()
                Do While R.Read()
                    If R("type").ToString().ToUpper().Contains(Kind) Then Columns.Add("[" & R("name").ToString() & "]")
                Loop
            End Using
        End Function

        Private Sub Detach()
            If Attached Then
                ' The flag is cleared before detaching, so a failed DETACH is not tried again.
                Attached = False
                Using D As New SQLiteCommand("DETACH DATABASE Jet_In", Con.Lite) : D.ExecuteNonQuery() : End Using
            End If
        End Sub

        Public Overrides Function ExecuteNonQuery() As Integer
            Try
                ' Runs the statement, then the date pass on the translated SQL, and detaches in
                ' Finally even when a step throws. The count returned is that of the main
                ' statement only.
                Dim N As Integer = Ready().ExecuteNonQuery()
                Jet_Dates(Lite.CommandText)
                Return N
            Finally
                Detach()
            End Try
        End Function

        ''' <summary>
        ''' Like Jet, a date column takes a date written as text in the regional order (day first), as
        ''' the export to an Access file writes them: such texts in the date columns of the table
        ''' written are kept as dates.
        ''' </summary>
        Private Sub Jet_Dates(ByVal Sql As String)
            ' The target is the first name after INSERT INTO or UPDATE, either bracketed or a
            ' single word.
            Dim M As Match = Regex.Match(Sql, "^\s*(?:INSERT\s+INTO|UPDATE)\s+(\[[^\]]+\]|\w+)", RegexOptions.IgnoreCase)
            ' Runs only when the statement holds a quoted slash date with the year last, such as
            ' '04/03/2020'.
            If Not M.Success OrElse Not Regex.IsMatch(Sql, "'\d{1,2}/\d{1,2}/\d{4}'") Then Return
            For Each C As String In Columns(M.Groups(1).Value, "DATE")
                ' Every row of the column whose value has two slashes is re-read day first, not
                ' only the rows just written. For example, '04/03/2020' becomes '2020-03-04
                ' 00:00:00', and unreadable text becomes NULL.
                Using Fix As New SQLiteCommand("UPDATE " & M.Groups(1).Value & " SET " & C & " = CDate(" & C & ") WHERE " & C & " LIKE '%/%/%'", Con.Lite) : Fix.ExecuteNonQuery() : End Using
            Next
        End Sub

        Public Overrides Function ExecuteScalar() As Object
            ' Translated like every command, but without the date pass that ExecuteNonQuery runs.
            Return Ready().ExecuteScalar()
        End Function

        Public Shadows Function ExecuteReader(Optional ByVal Behavior As CommandBehavior = CommandBehavior.Default) As OleDbDataReader
            ' Behavior is passed through to SQLite, and the rows come back under the OleDb type.
            Return New OleDbDataReader(Ready().ExecuteReader(Behavior))
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Return ExecuteReader(behavior)
        End Function
    End Class

    ''' <summary>The rows of an OleDbCommand, read from SQLite's reader.</summary>
    Public Class OleDbDataReader
        Inherits DbDataReader

        Private ReadOnly R As SQLiteDataReader

        Friend Sub New(ByVal Reader As SQLiteDataReader)
            R = Reader
        End Sub

        Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return R.GetValue(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                ' The name is resolved through SQLite's ordinal lookup.
                Return R.GetValue(R.GetOrdinal(name))
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return R.Depth
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return R.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return R.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return R.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return R.RecordsAffected
            End Get
        End Property

        Public Overrides Sub Close()
            R.Close()
        End Sub

        Public Overrides Function Read() As Boolean
            Return R.Read()
        End Function

        Public Overrides Function NextResult() As Boolean
            Return R.NextResult()
        End Function

        Public Overrides Function GetSchemaTable() As DataTable
            Return R.GetSchemaTable()
        End Function

        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return R.GetName(ordinal)
        End Function

        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Return R.GetOrdinal(name)
        End Function

        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            Return R.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            Return R.GetFieldType(ordinal)
        End Function

        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            Return R.GetValue(ordinal)
        End Function

        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Return R.GetValues(values)
        End Function

        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return R.IsDBNull(ordinal)
        End Function

        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return R.GetBoolean(ordinal)
        End Function

        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return R.GetByte(ordinal)
        End Function

        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return R.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Return R.GetChar(ordinal)
        End Function

        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return R.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
            Return R.GetDateTime(ordinal)
        End Function

        Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
            Return R.GetDecimal(ordinal)
        End Function

        Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
            Return R.GetDouble(ordinal)
        End Function

        Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
            Return R.GetFloat(ordinal)
        End Function

        Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
            Return R.GetGuid(ordinal)
        End Function

        Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
            Return R.GetInt16(ordinal)
        End Function

        Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
            Return R.GetInt32(ordinal)
        End Function

        Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
            Return R.GetInt64(ordinal)
        End Function

        Public Overrides Function GetString(ByVal ordinal As Integer) As String
            Return R.GetString(ordinal)
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            ' Enumeration is delegated to the SQLite reader.
            Return CType(R, IEnumerable).GetEnumerator()
        End Function
    End Class

    Public Class OleDbDataAdapter
        Inherits DbDataAdapter

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Fill reads through this command, so its SQL is translated like any other.
        ''' </summary>
        Public Sub New(ByVal SelectCommandText As String, ByVal SelectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(SelectCommandText, SelectConnection)
        End Sub

        Public Shadows Property SelectCommand As OleDbCommand
            Get
                ' The base property keeps the command, and this typed view casts it back.
                Return CType(MyBase.SelectCommand, OleDbCommand)
            End Get
            Set(ByVal Value As OleDbCommand)
                MyBase.SelectCommand = Value
            End Set
        End Property
    End Class

End Module
