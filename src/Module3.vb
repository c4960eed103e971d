Imports ADODB
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

''' <summary>
''' The three procedures of this module keep no state of their own. Create_Tables_Data sends its
''' statements through GSQLCmd or MySQLCmd on the company connection, while Create_Tables and
''' Get_TableName work on dbTemp. Those objects, along with gStr, DatabaseType, DataName,
''' Replace_MySql and Open_Rec, are not declared in this module. A VB.NET Module is shared, so its
''' public procedures are called from anywhere in the project without naming the module.
''' </summary>
Module Module3
    ''' <summary>
    ''' Builds every company table and then the views ACC_D_E, Stock_0, Stock_1, Stock_2, Stock_F_G
    ''' and Stock_L_M. Tables come first because a view can only be created over tables that already
    ''' exist. The connection chosen by DatabaseType must be open beforehand, and DataName must name
    ''' the MySQL database. On SQL Server the statements name no database and run in whichever one
    ''' GSQLConnection has selected.
    ''' </summary>
    Public Sub Create_Tables_Data()

        ' Every failing statement is skipped and the next one runs, so a table that cannot be
        ' built does not stop the others, and the caller is not told. A view whose tables are
        ' missing fails in the same silent way and is simply absent afterwards.
        On Error Resume Next

        ' M is only the counter of the two For loops that name flag columns: 1 to 99 for Emp_Users
        ' and 1 to 169 for Users. Each For sets it back to 1, so the 100 it holds when the first
        ' loop ends never reaches the second.
        Dim M As Long
        ' As in every VB.NET Dim list, SN, PU, NO, PR, PRU and CreateSQL all get the String type,
        ' not only the last.
        Dim SN, PU, NO, PR, PRU, CreateSQL As String

        ' DatabaseType 0 takes the SqlClient path on GSQLConnection, and any other value takes
        ' MySql.Data on MySQLConnection. Only the MySQL path drops the table first, so rerunning
        ' on MySQL empties and rebuilds every table listed here. On SQL Server an existing table
        ' makes CREATE TABLE fail, the error is skipped, and the old table keeps its rows and its
        ' old columns.
        If DatabaseType = DBType.SqlServer Then
            ' The key is declared inline and numbered by IDENTITY (1, 1): the first row gets 1,
            ' and each insert adds 1.
            CreateSQL = "CREATE TABLE [ACC_A] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            ' The three statements go in one command. The USE stays in effect on MySQLConnection
            ' after this command, and the view commands further down depend on that.
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_A]; " & "CREATE TABLE [ACC_A] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' The column text is shared by both engines and written in SQL Server dialect with square
        ' brackets. Each line ends in ", " except the last, because the closing text differs per
        ' engine. On SQL Server tinyint holds 0 to 255; if it reaches MySQL unchanged it holds
        ' -128 to 127, so a Mos of 200 fits only on SQL Server. SQL Server float has 8 bytes and
        ' MySQL FLOAT has 4, so unless Replace_MySql changes the type, MySQL keeps about 7
        ' significant digits and 1234567.89 loses its cents.
        CreateSQL += "[Code] nvarchar (9) NULL, " &
                     "[Name] nvarchar (50) NULL, " &
                     "[CodeR] nvarchar (9) NULL, " &
                     "[NameR] nvarchar (50) NULL, " &
                     "[Mos] tinyint NULL, " &
                     "[NoName] bit NOT NULL, " &
                     "[SNoName] nvarchar (5) NULL, " &
                     "[SNoNameE] nvarchar (4) NULL, " &
                     "[NameKh] nvarchar (20) NULL, " &
                     "[NameKhE] nvarchar (20) NULL, " &
                     "[Maden] float NULL, " &
                     "[Daen] float NULL, " &
                     "[Sol] float NULL, " &
                     "[Bak] float NULL, " &
                     "[Rased] float NULL, " &
                     "[SRased] nvarchar (4) NULL, " &
                     "[SRasedE] nvarchar (6) NULL, " &
                     "[Money] nvarchar (25) NULL, " &
                     "[RMoney] nvarchar (10) NULL, " &
                     "[Kind] nvarchar (20) NULL, " &
                     "[KindE] nvarchar (20) NULL, " &
                     "[KindR] nvarchar (50) NULL, " &
                     "[Date] date NULL, " &
                     "[Note] nvarchar (120) NULL, " &
                     "[Nationality] nvarchar (25) NULL, " &
                     "[Phone1] nvarchar (15) NULL, " &
                     "[Phone2] nvarchar (15) NULL, " &
                     "[Phone3] nvarchar (15) NULL, " &
                     "[Fax] nvarchar (15) NULL, " &
                     "[Identity] nvarchar (25) NULL, " &
                     "[EMail] nvarchar (80) NULL, " &
                     "[Web] nvarchar (80) NULL, " &
                     "[Addr1] nvarchar (50) NULL, " &
                     "[Addr2] nvarchar (50) NULL, " &
                     "[Addr3] nvarchar (50) NULL, " &
                     "[Addr4] nvarchar (80) NULL, " &
                     "[Addr5] nvarchar (30) NULL, " &
                     "[Addr6] nvarchar (120) NULL, " &
                     "[TSale] nvarchar (25) NULL, " &
                     "[TSaleE] nvarchar (25) NULL, " &
                     "[Discount] float NULL, " &
                     "[Gift] bit NOT NULL, " &
                     "[TPay] nvarchar (20) NULL, " &
                     "[TPayE] nvarchar (20) NULL, " &
                     "[Day] nvarchar (10) NULL, " &
                     "[PayPer] float NULL, " &
                     "[SP] bit NOT NULL, " &
                     "[Tools] bit NOT NULL, " &
                     "[SSelect] nvarchar (1) NULL, " &
                     "[UserName] nvarchar (50) NULL, " &
                     "[LastDate] date NULL"

        ' DatabaseType is tested again here rather than remembered from the opening test. Nothing
        ' in this procedure assigns it, so the closing text always belongs to the same engine as
        ' the opening text. Every later table repeats this same pair of tests, and an edit to one
        ' branch has to be mirrored in the other.
        If DatabaseType = DBType.SqlServer Then
            ' The key was declared inline in the SQL Server opening, so one closing parenthesis
            ' completes the statement. The command holds a single statement, so no semicolon is
            ' needed.
            CreateSQL += ")"

            ' GSQLCmd is replaced by a new command for every table and view. Only GSQLConnection
            ' carries over from one statement to the next, so it has to stay open for the whole
            ' procedure.
            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            ' The count that ExecuteNonQuery returns is ignored, and for a CREATE TABLE SqlClient
            ' returns -1 anyway. If GSQLConnection is closed, every call throws and On Error
            ' Resume Next skips it. The procedure then ends having built nothing and reported
            ' nothing.
            GSQLCmd.ExecuteNonQuery()
        Else
            ' MySQL accepts an AUTO_INCREMENT column only if it is part of a key, so the key is
            ' added here instead of inline. The second ")" closes the column list, and ";" ends
            ' the last of the three statements.
            CreateSQL += ", Primary Key ([Number]));"
            ' Replace_MySql receives the whole text, including the USE and DROP statements and the
            ' name taken from DataName, not only the column list. MySQL does not accept square
            ' brackets around names, so the command below can succeed only if the text
            ' Replace_MySql returns no longer has them.
            CreateSQL = Replace_MySql(CreateSQL)
            ' This runs after Replace_MySql and matches only the exact text "bit NOT", case
            ' included, so it relies on Replace_MySql leaving that text as it is. It also swallows
            ' the NOT: "[NoName] bit NOT NULL" becomes "[NoName] TINYINT(1) NULL". On MySQL these
            ' flag columns therefore accept NULL, while on SQL Server every insert must give each
            ' of them a value.
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            ' Like GSQLCmd, MySQLCmd is rebuilt for each statement, and only MySQLConnection is
            ' shared between tables. The USE, DROP and CREATE of this text reach MySQL as one
            ' command.
            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            ' The DROP and the CREATE in this command run one after the other, and a DROP is not
            ' undone when a later statement fails. If the CREATE fails after a successful DROP,
            ' the error is skipped and the table is simply gone with its rows, whereas on SQL
            ' Server a failing CREATE leaves the old table in place.
            MySQLCmd.ExecuteNonQuery()
        End If

        ' ACC_B takes a wider Code (20) and Name (255) than ACC_A (9 and 50). These are the widths
        ' that CCode and Customer have in the other tables.
        If DatabaseType = DBType.SqlServer Then
            ' Every Number-keyed table opens the same way on SQL Server, and only the table name
            ' differs. NOT FOR REPLICATION affects only inserts made by replication agents, so
            ' ordinary inserts still take the next identity value. A failed insert still uses up
            ' its value, so Number can have gaps: after a rejected third row, the next saved row
            ' gets 4.
            CreateSQL = "CREATE TABLE [ACC_B] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            ' Each MySQL table text starts with its own USE, so every command selects DataName
            ' again before it drops anything. With IF EXISTS, a table that is not there yet is not
            ' an error, which is what lets a first run on an empty database get past the DROP.
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_B]; " &
                        "CREATE TABLE [ACC_B] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' ACC_B has only two NOT NULL bits, NoName and SP, against four in ACC_A, so on SQL Server
        ' an insert must supply just those two flags. FRased is a float that ACC_A lacks, and
        ' Allow is its only int column. ACC_A's Kind, Date, EMail, Web and sale and pay columns
        ' are absent.
        CreateSQL += "[Code] nvarchar (20) NULL, " &
                     "[Name] nvarchar (255) NULL, " &
                     "[CodeR] nvarchar (20) NULL, " &
                     "[NameR] nvarchar (255) NULL, " &
                     "[Mos] tinyint NULL, " &
                     "[NoName] bit NOT NULL, " &
                     "[SNoName] nvarchar (5) NULL, " &
                     "[SNoNameE] nvarchar (4) NULL, " &
                     "[Maden] float NULL, " &
                     "[Daen] float NULL, " &
                     "[Rased] float NULL, " &
                     "[SRased] nvarchar (4) NULL, " &
                     "[SRasedE] nvarchar (6) NULL, " &
                     "[FRased] float NULL, " &
                     "[Money] nvarchar (25) NULL, " &
                     "[RMoney] nvarchar (10) NULL, " &
                     "[KindR] nvarchar (50) NULL, " &
                     "[Note] nvarchar (120) NULL, " &
                     "[Nationality] nvarchar (25) NULL, " &
                     "[Phone1] nvarchar (15) NULL, " &
                     "[Phone2] nvarchar (15) NULL, " &
                     "[Phone3] nvarchar (15) NULL, " &
                     "[Fax] nvarchar (15) NULL, " &
                     "[Identity] nvarchar (25) NULL, " &
                     "[Addr1] nvarchar (50) NULL, " &
                     "[Addr2] nvarchar (50) NULL, " &
                     "[Addr3] nvarchar (50) NULL, " &
                     "[Addr4] nvarchar (80) NULL, " &
                     "[Addr5] nvarchar (30) NULL, " &
                     "[Addr6] nvarchar (120) NULL, " &
                     "[Allow] int NULL, " &
                     "[SP] bit NOT NULL, " &
                     "[SSelect] nvarchar (1) NULL, " &
                     "[UserName] nvarchar (50) NULL, " &
                     "[LastDate] date NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            ' As in ACC_A, the key clause names [Number], the AUTO_INCREMENT column of the MySQL
            ' opening. The two must always name the same column, or MySQL rejects the table.
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            ' The two columns rewritten here are NoName and SP.
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' ACC_D.Number is the value that ACC_E.Number is matched against in ACC_D_E. CodeD is 9
        ' wide, the same width as ACC_A.Code.
        If DatabaseType = DBType.SqlServer Then
            CreateSQL = "CREATE TABLE [ACC_D] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            ' ACC_D is dropped and rebuilt on every MySQL run. The ACC_D_E view created later
            ' refers to it by name, so after a rerun that view reads the new, empty ACC_D.
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_D]; " &
                        "CREATE TABLE [ACC_D] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' ACC_D.Code is a tinyint, while ACC_E.Code is nvarchar(9), and ACC_D_E keeps both, as
        ' Code and E_Code. NumRec here is text of up to 15 characters and NumInv a bigint, the
        ' reverse of ACC_S. Abeer, SP, Audit and Send are its four NOT NULL bits.
        CreateSQL += "[Date] date NULL, " &
                     "[NumB] bigint NULL, " &
                     "[NumRec] nvarchar (15) NULL, " &
                     "[NumInv] bigint NULL, " &
                     "[Code] tinyint NULL, " &
                     "[NoInv] nvarchar (20) NULL, " &
                     "[NoInvE] nvarchar (30) NULL, " &
                     "[Maden] float NULL, " &
                     "[Daen] float NULL, " &
                     "[Betwen] float NULL, " &
                     "[Money] nvarchar (25) NULL, " &
                     "[RMoney] nvarchar (10) NULL, " &
                     "[SolM] float NULL, " &
                     "[NumCodeD] bigint NULL, " &
                     "[CodeD] nvarchar (9) NULL, " &
                     "[NameD] nvarchar (50) NULL, " &
                     "[Note] nvarchar (255) NULL, " &
                     "[Abeer] bit NOT NULL, " &
                     "[SP] bit NOT NULL, " &
                     "[Audit] bit NOT NULL, " &
                     "[Send] bit NOT NULL, " &
                     "[SSend] nvarchar (8) NULL, " &
                     "[SSendE] nvarchar (8) NULL, " &
                     "[UserName] nvarchar (50) NULL, " &
                     "[LastDate] date NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            ' ACC_D's AUTO_INCREMENT Number is what ACC_E rows must carry in their own Number to
            ' appear in ACC_D_E, so this key clause decides which column that view joins on.
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            ' Abeer, SP, Audit and Send are the four columns rewritten here.
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' ACC_E is keyed by Id. Its Number is not unique, so many ACC_E lines can share one ACC_D
        ' Number. No constraint enforces that link, and a line whose Number matches no ACC_D row
        ' is absent from ACC_D_E.
        If DatabaseType = DBType.SqlServer Then
            ' Unlike ACC_D, ACC_E numbers its Id by IDENTITY. Its Number is left as an ordinary
            ' nullable bigint with no generated value, so nothing here stops two lines from
            ' sharing a Number or leaving it NULL. A NULL Number never equals any ACC_D.Number, so
            ' such a line stays out of ACC_D_E.
            CreateSQL = "CREATE TABLE [ACC_E] ([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_E]; " & "CREATE TABLE [ACC_E] ([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' NumInv is an int here but a bigint in ACC_D, and ACC_D_E carries both, as NumInv and
        ' E_NumInv. A value above 2,147,483,647 therefore fits only the header column. CCode (20)
        ' and Customer (255) have the same widths as in ACC_K, Emp_A, Emp_C, Stock_F and Stock_L.
        ' Abeer is the only NOT NULL bit.
        CreateSQL += "[Number] bigint NULL, " &
                     "[Num] int NULL, " &
                     "[Money] nvarchar (25) NULL, " &
                     "[RMoney] nvarchar (10) NULL, " &
                     "[SolM] float NULL, " &
                     "[NumCode] bigint NULL, " &
                     "[Code] nvarchar (9) NULL, " &
                     "[Name] nvarchar (50) NULL, " &
                     "[Maden] float NULL, " &
                     "[Daen] float NULL, " &
                     "[Note] nvarchar (255) NULL, " &
                     "[Abeer] bit NOT NULL, " &
                     "[SNumInv] nvarchar (15) NULL, " &
                     "[NumInv] int NULL, " &
                     "[SNumDoc] nvarchar (15) NULL, " &
                     "[NumDoc] int NULL, " &
                     "[Type] tinyint NULL, " &
                     "[NCustomer] int NULL, " &
                     "[CCode] nvarchar (20) NULL, " &
                     "[Customer] nvarchar (255) NULL, " &
                     "[Date] date NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            ' The key column here is [Id], not [Number]. Copying the Number form would leave the
            ' AUTO_INCREMENT Id outside any key, and MySQL would reject the table.
            CreateSQL += ", Primary Key ([Id]));"
            CreateSQL = Replace_MySql(CreateSQL)
            ' Abeer is the only column here that contains "bit NOT", so it is the single column
            ' this Replace rewrites.
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' ACC_K is keyed by an identity Number like ACC_D. None of the views built at the end
            ' of this procedure reads it.
            CreateSQL = "CREATE TABLE [ACC_K] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_K]; " &
                        "CREATE TABLE [ACC_K] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Only FDate and TDate are real date columns. PDate, RDate, EnDate and EmDate are text of
        ' at most 10 characters, so they sort and compare one character at a time and follow
        ' calendar order only when the stored text puts year before month before day. Part1,
        ' Audit, SP and Send are NOT NULL bits. NCustomer is a bigint here.
        CreateSQL += "[NumB] bigint NULL, " &
                     "[NumDoc] nvarchar (15) NULL, " &
                     "[Type] nvarchar (30) NULL, " &
                     "[NoInv] nvarchar (20) NULL, " &
                     "[NoInvE] nvarchar (30) NULL, " &
                     "[FDate] date NULL, " &
                     "[TDate] date NULL, " &
                     "[PDate] nvarchar (10) NULL, " &
                     "[RDate] nvarchar (10) NULL, " &
                     "[EnDate] nvarchar (10) NULL, " &
                     "[EmDate] nvarchar (10) NULL, " &
                     "[NumRec1] bigint NULL, " &
                     "[NumRec2] bigint NULL, " &
                     "[NumRec3] bigint NULL, " &
                     "[NumRec4] bigint NULL, " &
                     "[NumRec5] bigint NULL, " &
                     "[Part1] bit NOT NULL, " &
                     "[Amount] float NULL, " &
                     "[SolPay] float NULL, " &
                     "[Money] nvarchar (25) NULL, " &
                     "[RMoney] nvarchar (10) NULL, " &
                     "[SolM] float NULL, " &
                     "[NumCode1] bigint NULL, " &
                     "[Code1] nvarchar (9) NULL, " &
                     "[Name1] nvarchar (50) NULL, " &
                     "[NumCode2] bigint NULL, " &
                     "[Code2] nvarchar (9) NULL, " &
                     "[Name2] nvarchar (50) NULL, " &
                     "[NumCode3] bigint NULL, " &
                     "[Code3] nvarchar (9) NULL, " &
                     "[Name3] nvarchar (50) NULL, " &
                     "[NCustomer] bigint NULL, " &
                     "[CCode] nvarchar (20) NULL, " &
                     "[Customer] nvarchar (255) NULL, " &
                     "[Note] nvarchar (255) NULL, " &
                     "[TypeInv] tinyint NULL, " &
                     "[NumInv] bigint NULL, " &
                     "[SNumInv] nvarchar (15) NULL, " &
                     "[Audit] bit NOT NULL, " &
                     "[SP] bit NOT NULL, " &
                     "[Send] bit NOT NULL, " &
                     "[SSend] nvarchar (8) NULL, " &
                     "[SSendE] nvarchar (8) NULL, " &
                     "[SPay] nvarchar (20) NULL, " &
                     "[SPayE] nvarchar (20) NULL, " &
                     "[UserName] nvarchar (50) NULL, " &
                     "[LastDate] date NULL, " &
                     "[SAmount] nvarchar (255) NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            ' Part1, Audit, SP and Send are the four columns rewritten here.
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' ACC_S has an identity Number like ACC_D, and none of the views below reads it.
            CreateSQL = "CREATE TABLE [ACC_S] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_S]; " & "CREATE TABLE [ACC_S] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' NumInv is text of up to 15 characters and NumRec a bigint, the reverse of ACC_D, so code
        ' that copies one of these between the two tables changes its type. The two code and name
        ' pairs take the 9 and 50 widths of ACC_A.Code and ACC_A.Name. Audit, SP and Send are the
        ' NOT NULL bits.
        CreateSQL += "[Date] date NULL, " &
                     "[NumB] bigint NULL, " &
                     "[NumInv] nvarchar (15) NULL, " &
                     "[NumRec] bigint NULL, " &
                     "[CodeInv] tinyint NULL, " &
                     "[NoInv] nvarchar (20) NULL, " &
                     "[NoInvE] nvarchar (30) NULL, " &
                     "[Total] float NULL, " &
                     "[NDoc] bigint NULL, " &
                     "[Money] nvarchar (25) NULL, " &
                     "[RMoney] nvarchar (10) NULL, " &
                     "[SolM] float NULL, " &
                     "[NumCode1] bigint NULL, " &
                     "[Code1] nvarchar (9) NULL, " &
                     "[Name1] nvarchar (50) NULL, " &
                     "[NumCode2] bigint NULL, " &
                     "[Code2] nvarchar (9) NULL, " &
                     "[Name2] nvarchar (50) NULL, " &
                     "[Note] nvarchar (255) NULL, " &
                     "[Audit] bit NOT NULL, " &
                     "[SP] bit NOT NULL, " &
                     "[Send] bit NOT NULL, " &
                     "[SSend] nvarchar (8) NULL, " &
                     "[SSendE] nvarchar (8) NULL, " &
                     "[UserName] nvarchar (50) NULL, " &
                     "[LastDate] date NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            ' The three flags Audit, SP and Send are rewritten here.
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' ACC_T is keyed by Id. Its Number, Num and NumK are plain nullable numbers that
            ' nothing in this procedure generates or checks.
            CreateSQL = "CREATE TABLE [ACC_T] ([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_T]; " & "CREATE TABLE [ACC_T] ([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' ACC_T declares no bit column and no UserName or LastDate, unlike most tables here.
        ' NumDoc is text of at most 15 characters, the same width as ACC_K.NumDoc.
        CreateSQL += "[Number] bigint NULL, " &
                     "[Num] int NULL, " &
                     "[NumK] int NULL, " &
                     "[NumDoc] nvarchar (15) NULL, " &
                     "[Amount] float NULL, " &
                     "[Note] nvarchar (255) NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Id]));"
            CreateSQL = Replace_MySql(CreateSQL)
            ' ACC_T has no bit column, so this Replace changes nothing. It would still rewrite a
            ' NOT NULL bit added to the list above.
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' Apart from the key and the user stamp, ACC_X has a single column of its own: Note,
            ' 255 characters of text.
            CreateSQL = "CREATE TABLE [ACC_X] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_X]; " & "CREATE TABLE [ACC_X] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' These columns write nvarchar(255) and nvarchar(50) with no space before the parenthesis,
        ' while most other lists in this procedure write "nvarchar (". A text replacement aimed at
        ' one spelling does not match the other, just as the bit Replace matches only "bit NOT".
        CreateSQL += "[Note] nvarchar(255) NULL, " &
                     "[UserName] nvarchar(50) NULL, " &
                     "[LastDate] date NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            ' ACC_X has no bit column, so this Replace leaves its text as it was.
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' ACC_Y must hold at most one row per Money. Stock_0, Stock_1 and Stock_2 inner-join it on
        ' Money, so two ACC_Y rows with the same Money double every Stock_B row before the sums.
        ' For example, Stock_B NumNow1 values 5 and 3 would give SNumNow1 16 instead of 8. A Money
        ' with no ACC_Y row drops the item from those views altogether.
        If DatabaseType = DBType.SqlServer Then
            CreateSQL = "CREATE TABLE [ACC_Y] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_Y]; " & "CREATE TABLE [ACC_Y] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Money is 25 wide, the same as Stock_A.Money, so any Stock_A.Money value can find an
        ' equal ACC_Y value in the stock view joins. SolM is the float those three views return as
        ' their last column. SolO is a smallint, which holds -32,768 to 32,767.
        CreateSQL += "[Money] nvarchar (25) NULL, " &
                     "[RMoney] nvarchar (10) NULL, " &
                     "[PMoney] nvarchar (10) NULL, " &
                     "[SolM] float NULL, " &
                     "[SolN] float NULL, " &
                     "[SolO] smallint NULL, " &
                     "[UserName] nvarchar (50) NULL, " &
                     "[LastDate] date NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            ' With no bit column in ACC_Y, this Replace changes nothing.
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' ACC_Z has a single column of its own, Ras, 50 characters of text.
            CreateSQL = "CREATE TABLE [ACC_Z] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [ACC_Z]; " &
                        "CREATE TABLE [ACC_Z] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Like ACC_X, these columns write nvarchar(50) without a space before the parenthesis.
        CreateSQL += "[Ras] nvarchar(50) NULL, " &
                     "[UserName] nvarchar(50) NULL, " &
                     "[LastDate] date NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' The forty flags Check0 to Check39 are NOT NULL bits with no default, so on SQL Server
        ' any insert into this table has to set all forty. Code1 to Code14 are 9 wide, the same
        ' width as ACC_A.Code.
        If DatabaseType = DBType.SqlServer Then
            ' Constants is dropped and rebuilt on MySQL like every other table here, so a MySQL
            ' rerun also discards whatever rows it held.
            CreateSQL = "CREATE TABLE [Constants] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Constants]; " & "CREATE TABLE [Constants] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' The list declares Code1 to Code14, each with its Name column, first, and NumCode1 to
        ' NumCode14 after them, so the three columns sharing a number are not adjacent. Digits is
        ' a tinyint, 0 to 255 on SQL Server. Constants has UserName but no LastDate.
        CreateSQL += "[Check0] bit NOT NULL, " &
                     "[Check1] bit NOT NULL, " &
                     "[Check2] bit NOT NULL, " &
                     "[Check3] bit NOT NULL, " &
                     "[Check4] bit NOT NULL, " &
                     "[Check5] bit NOT NULL, " &
                     "[Check6] bit NOT NULL, " &
                     "[Check7] bit NOT NULL, " &
                     "[Check8] bit NOT NULL, " &
                     "[Check9] bit NOT NULL, " &
                     "[Check10] bit NOT NULL, " &
                     "[Check11] bit NOT NULL, " &
                     "[Check12] bit NOT NULL, " &
                     "[Check13] bit NOT NULL, " &
                     "[Check14] bit NOT NULL, " &
                     "[Check15] bit NOT NULL, " &
                     "[Check16] bit NOT NULL, " &
                     "[Check17] bit NOT NULL, " &
                     "[Check18] bit NOT NULL, " &
                     "[Check19] bit NOT NULL, " &
                     "[Check20] bit NOT NULL, " &
                     "[Check21] bit NOT NULL, " &
                     "[Check22] bit NOT NULL, " &
                     "[Check23] bit NOT NULL, " &
                     "[Check24] bit NOT NULL, " &
                     "[Check25] bit NOT NULL, " &
                     "[Check26] bit NOT NULL, " &
                     "[Check27] bit NOT NULL, " &
                     "[Check28] bit NOT NULL, " &
                     "[Check29] bit NOT NULL, " &
                     "[Check30] bit NOT NULL, " &
                     "[Check31] bit NOT NULL, " &
                     "[Check32] bit NOT NULL, " &
                     "[Check33] bit NOT NULL, " &
                     "[Check34] bit NOT NULL, " &
                     "[Check35] bit NOT NULL, " &
                     "[Check36] bit NOT NULL, " &
                     "[Check37] bit NOT NULL, " &
                     "[Check38] bit NOT NULL, " &
                     "[Check39] bit NOT NULL, " &
                     "[Stock] nvarchar (50) NULL, " &
                     "[SGroup] nvarchar (50) NULL, " &
                     "[Kind] nvarchar (50) NULL, " &
                     "[Money] nvarchar (25) NULL, " &
                     "[SalePrice] nvarchar (50) NULL, " &
                     "[SalePriceE] nvarchar (50) NULL, " &
                     "[PurPrice] nvarchar (50) NULL, " &
                     "[PurPriceE] nvarchar (50) NULL, " &
                     "[Code1] nvarchar (9) NULL, " &
                     "[Name1] nvarchar (50) NULL, " &
                     "[Code2] nvarchar (9) NULL, " &
                     "[Name2] nvarchar (50) NULL, " &
                     "[Code3] nvarchar (9) NULL, " &
                     "[Name3] nvarchar (50) NULL, " &
                     "[Code4] nvarchar (9) NULL, " &
                     "[Name4] nvarchar (50) NULL, " &
                     "[Code5] nvarchar (9) NULL, " &
                     "[Name5] nvarchar (50) NULL, " &
                     "[Code6] nvarchar (9) NULL, " &
                     "[Name6] nvarchar (50) NULL, " &
                     "[Code7] nvarchar (9) NULL, " &
                     "[Name7] nvarchar (50) NULL, " &
                     "[Code8] nvarchar (9) NULL, " &
                     "[Name8] nvarchar (50) NULL, " &
                     "[Code9] nvarchar (9) NULL, " &
                     "[Name9] nvarchar (50) NULL, " &
                     "[Code10] nvarchar (9) NULL, " &
                     "[Name10] nvarchar (50) NULL, " &
                     "[Code11] nvarchar (9) NULL, " &
                     "[Name11] nvarchar (50) NULL, " &
                     "[Code12] nvarchar (9) NULL, " &
                     "[Name12] nvarchar (50) NULL, " &
                     "[Code13] nvarchar (9) NULL, " &
                     "[Name13] nvarchar (50) NULL, " &
                     "[Code14] nvarchar (9) NULL, " &
                     "[Name14] nvarchar (50) NULL, " &
                     "[NumCode1] bigint NULL, " &
                     "[NumCode2] bigint NULL, " &
                     "[NumCode3] bigint NULL, " &
                     "[NumCode4] bigint NULL, " &
                     "[NumCode5] bigint NULL, " &
                     "[NumCode6] bigint NULL, " &
                     "[NumCode7] bigint NULL, " &
                     "[NumCode8] bigint NULL, " &
                     "[NumCode9] bigint NULL, " &
                     "[NumCode10] bigint NULL, " &
                     "[NumCode11] bigint NULL, " &
                     "[NumCode12] bigint NULL, " &
                     "[NumCode13] bigint NULL, " &
                     "[NumCode14] bigint NULL, " &
                     "[UserName] nvarchar (50) NULL, " &
                     "[Title1] nvarchar (255) NULL, " &
                     "[Title2] nvarchar (255) NULL, " &
                     "[Title3] nvarchar (255) NULL, " &
                     "[Digits] tinyint NULL, " &
                     "[SDataBase] nvarchar (255) NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            ' Replace changes every occurrence, not just the first, so this single call rewrites
            ' all forty Check columns, each matched by its own "bit NOT".
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' Emp_A and Emp_S declare Shift, Hour1, Hour2, Times and Hours with the same types and
            ' widths.
            CreateSQL = "CREATE TABLE [Emp_A] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Emp_A]; " &
                        "CREATE TABLE [Emp_A] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Hour1 and Hour2 hold at most five characters of text, and Hours, Hours1 and Hours2 at
        ' most ten, while Times, Times1 and Times2 are bigint. NCustomer here is a bigint and
        ' CCode 20 wide. Audit is the only NOT NULL bit.
        CreateSQL += "[Date] date NULL, " &
                     "[Hour1] nvarchar (5) NULL, " &
                     "[Hour2] nvarchar (5) NULL, " &
                     "[Times] bigint NULL, " &
                     "[Hours] nvarchar (10) NULL, " &
                     "[Times1] bigint NULL, " &
                     "[Hours1] nvarchar (10) NULL, " &
                     "[Times2] bigint NULL, " &
                     "[Hours2] nvarchar (10) NULL, " &
                     "[Shift] nvarchar (20) NULL, " &
                     "[NCustomer] bigint NULL, " &
                     "[CCode] nvarchar (20) NULL, " &
                     "[Customer] nvarchar (255) NULL, " &
                     "[Note] nvarchar (255) NULL, " &
                     "[Audit] bit NOT NULL, " &
                     "[UserName] nvarchar (50) NULL, " &
                     "[LastDate] date NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            ' Audit is the only column rewritten here.
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' Emp_B is keyed by an identity Number and declares no bit column.
            CreateSQL = "CREATE TABLE [Emp_B] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Emp_B]; " &
                        "CREATE TABLE [Emp_B] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Its three code and name pairs are 20 and 255 wide, the widths of ACC_B.Code and
        ' ACC_B.Name, not the 9 and 50 of the pairs in ACC_K and ACC_S. SQty, SMonth, SWeek and
        ' SYear are bigint, and SSum and SPaid are floats.
        CreateSQL += "[Date] date NULL, " &
                     "[NumRec1] bigint NULL, " &
                     "[NumRec2] bigint NULL, " &
                     "[NoInv] nvarchar (20) NULL, " &
                     "[SQty] bigint NULL, " &
                     "[SMonth] bigint NULL, " &
                     "[SWeek] bigint NULL, " &
                     "[SYear] bigint NULL, " &
                     "[SSum] float NULL, " &
                     "[SPaid] float NULL, " &
                     "[NumCode1] bigint NULL, " &
                     "[Code1] nvarchar (20) NULL, " &
                     "[Name1] nvarchar (255) NULL, " &
                     "[NumCode2] bigint NULL, " &
                     "[Code2] nvarchar (20) NULL, " &
                     "[Name2] nvarchar (255) NULL, " &
                     "[NumCode3] bigint NULL, " &
                     "[Code3] nvarchar (20) NULL, " &
                     "[Name3] nvarchar (255) NULL, " &
                     "[Note] nvarchar (255) NULL, " &
                     "[UserName] nvarchar (50) NULL, " &
                     "[LastDate] date NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            ' Emp_B has no bit column, so this Replace changes nothing.
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' Emp_C is keyed by Id, so its Number is a nullable bigint that may repeat across
            ' rows.
            CreateSQL = "CREATE TABLE [Emp_C] ([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Emp_C]; " & "CREATE TABLE [Emp_C] ([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' NCustomer is an int here, as in ACC_E, but a bigint in Emp_A, ACC_K, Stock_F and
        ' Stock_L, so a value above 2,147,483,647 fits those tables and not this one. SRate,
        ' SHour, SPaid, Wages, Extra, Rased1 and Rased2 are all floats.
        CreateSQL += "[Number] bigint NULL, " &
                     "[NumP] int NULL, " &
                     "[Money] nvarchar (25) NULL, " &
                     "[RMoney] nvarchar (10) NULL, " &
                     "[SolM] float NULL, " &
                     "[NCustomer] int NULL, " &
                     "[CCode] nvarchar (20) NULL, " &
                     "[Customer] nvarchar (255) NULL, " &
                     "[SRate] float NULL, " &
                     "[SHour] float NULL, " &
                     "[SPaid] float NULL, " &
                     "[Wages] float NULL, " &
                     "[Extra] float NULL, " &
                     "[Rased1] float NULL, " &
                     "[Rased2] float NULL, " &
                     "[Note] nvarchar (255) NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Id]));"
            CreateSQL = Replace_MySql(CreateSQL)
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' Emp_S has no bit column, so on SQL Server any of its columns other than the key may
            ' be left out of an insert.
            CreateSQL = "CREATE TABLE [Emp_S] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Emp_S]; " &
                        "CREATE TABLE [Emp_S] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Rate1 and Rate2 are floats. Hour1, Hour2 and Hours repeat Emp_A's text widths of 5, 5
        ' and 10, and Times is a bigint there too.
        CreateSQL += "[Shift] nvarchar (20) NULL, " &
                     "[Hour1] nvarchar (5) NULL, " &
                     "[Hour2] nvarchar (5) NULL, " &
                     "[Times] bigint NULL, " &
                     "[Hours] nvarchar (10) NULL, " &
                     "[Rate1] float NULL, " &
                     "[Rate2] float NULL, " &
                     "[Note] nvarchar (255) NULL, " &
                     "[UserName] nvarchar (50) NULL, " &
                     "[LastDate] date NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Emp_Users holds only the key and 100 flag columns. On SQL Server all of them are NOT
        ' NULL bits with no default.
        If DatabaseType = DBType.SqlServer Then
            CreateSQL = "CREATE TABLE [Emp_Users] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Emp_Users]; " & "CREATE TABLE [Emp_Users] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Builds U1 to U99, each followed by ", ", and then U100 without it, so the list ends
        ' cleanly before the closing text. Str puts a leading space before a positive number
        ' (Str(7) is " 7"), and Trim removes it so the name is [U7] and not [U 7].
        For M = 1 To 99
            CreateSQL += "[U" & Trim(Str(M)) & "] bit NOT NULL, "
        Next
        ' If the loop bound becomes 100, [U100] appears twice and the CREATE TABLE fails.
        CreateSQL += "[U100] bit NOT NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            ' The key clause comes after [U100], which the line above writes with no trailing
            ' comma, so the comma at the start of this text is the only separator between them.
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            ' Here the Replace rewrites all 100 U columns of Emp_Users.
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' Employee is keyed by an identity Number. Its Code is 20 wide, and NameA and NameE
            ' are 200.
            CreateSQL = "CREATE TABLE [Employee] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Employee]; " & "CREATE TABLE [Employee] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Every date column here is a real date type, unlike the text dates of Phones and ACC_K.
        ' Mos is a tinyint, 0 to 255 on SQL Server, and Text01 to Text10 are 50-wide text. There
        ' is no bit column, so every column may be left out of an insert. Number must be left out,
        ' since IDENTITY fills it.
        CreateSQL += "[Mos] tinyint NULL, " &
                     "[Code] nvarchar (20) NULL, " &
                     "[NameA] nvarchar (200) NULL, " &
                     "[NameE] nvarchar (200) NULL, " &
                     "[Salary] float NULL, " &
                     "[JobType] nvarchar (50) NULL, " &
                     "[Nationality] nvarchar (50) NULL, " &
                     "[PassportNo] nvarchar (25) NULL, " &
                     "[IDNumber] nvarchar (25) NULL, " &
                     "[ResidentFileNo] nvarchar (20) NULL, " &
                     "[JoiningDate] date NULL, " &
                     "[LeavingDate] date NULL, " &
                     "[PassportIssueDate] date NULL, " &
                     "[PassportExpiryDate] date NULL, " &
                     "[ResidentIssueDate] date NULL, " &
                     "[ResidentExpiryDate] date NULL, " &
                     "[IDIssueDate] date NULL, " &
                     "[IDExpiryDate] date NULL, " &
                     "[Notes] nvarchar (255) NULL, " &
                     "[Text01] nvarchar (50) NULL, " &
                     "[Text02] nvarchar (50) NULL, " &
                     "[Text03] nvarchar (50) NULL, " &
                     "[Text04] nvarchar (50) NULL, " &
                     "[Text05] nvarchar (50) NULL, " &
                     "[Text06] nvarchar (50) NULL, " &
                     "[Text07] nvarchar (50) NULL, " &
                     "[Text08] nvarchar (50) NULL, " &
                     "[Text09] nvarchar (50) NULL, " &
                     "[Text10] nvarchar (50) NULL, " &
                     "[UserName] nvarchar (50) NULL, " &
                     "[LastDate] date NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            ' Employee has no bit column, so the text comes back from this Replace unchanged.
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' List is keyed by Id, and its Table_Number and Serial_Number are plain nullable ints
            ' with no generated values.
            CreateSQL = "CREATE TABLE [List] ([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [List]; " & "CREATE TABLE [List] ([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Field_Type holds a single character. Field_Width and Def_Field_Width are ints, and
        ' Def_Field_Caption2 has the same 255 width as Field_Caption2.
        CreateSQL += "[Table_Number] int NULL, " &
                     "[Serial_Number] int NULL, " &
                     "[Field_Name] nvarchar (255) NULL, " &
                     "[Field_Caption1] nvarchar (255) NULL, " &
                     "[Field_Caption2] nvarchar (255) NULL, " &
                     "[Field_Width] int NULL, " &
                     "[Def_Field_Caption2] nvarchar (255) NULL, " &
                     "[Def_Field_Width] int NULL, " &
                     "[Field_Type] nvarchar (1) NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Id]));"
            CreateSQL = Replace_MySql(CreateSQL)
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' Others is keyed by an identity Number and has no bit column.
            CreateSQL = "CREATE TABLE [Others] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Others]; " & "CREATE TABLE [Others] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Others holds twenty 255-wide text columns, Text01 to Text20, and nothing else besides
        ' the key. Its rows carry no UserName or LastDate.
        CreateSQL += "[Text01] nvarchar (255) NULL, " &
                     "[Text02] nvarchar (255) NULL, " &
                     "[Text03] nvarchar (255) NULL, " &
                     "[Text04] nvarchar (255) NULL, " &
                     "[Text05] nvarchar (255) NULL, " &
                     "[Text06] nvarchar (255) NULL, " &
                     "[Text07] nvarchar (255) NULL, " &
                     "[Text08] nvarchar (255) NULL, " &
                     "[Text09] nvarchar (255) NULL, " &
                     "[Text10] nvarchar (255) NULL, " &
                     "[Text11] nvarchar (255) NULL, " &
                     "[Text12] nvarchar (255) NULL, " &
                     "[Text13] nvarchar (255) NULL, " &
                     "[Text14] nvarchar (255) NULL, " &
                     "[Text15] nvarchar (255) NULL, " &
                     "[Text16] nvarchar (255) NULL, " &
                     "[Text17] nvarchar (255) NULL, " &
                     "[Text18] nvarchar (255) NULL, " &
                     "[Text19] nvarchar (255) NULL, " &
                     "[Text20] nvarchar (255) NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' Panel is keyed by an identity Number and has no bit column.
            CreateSQL = "CREATE TABLE [Panel] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Panel]; " &
                        "CREATE TABLE [Panel] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Alert is an int and SAlert text of at most 10 characters. Date is a real date column.
        CreateSQL += "[SDesc] nvarchar (100) NULL, " &
                     "[Type] nvarchar (50) NULL, " &
                     "[Alert] int NULL, " &
                     "[SAlert] nvarchar (10) NULL, " &
                     "[Date] date NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' Phones is keyed by an identity Number and has no bit column, so every column other
            ' than the key is optional on insert.
            CreateSQL = "CREATE TABLE [Phones] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Phones]; " & "CREATE TABLE [Phones] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Birthday, DateBegin and DateEnd are text of at most 10 characters, not date columns, so
        ' they sort character by character. LastDate is the only date column. Code is 50 wide
        ' here, wider than any other Code column this procedure creates.
        CreateSQL += "[Code] nvarchar (50) NULL, " &
                     "[FirstName] nvarchar (100) NULL, " &
                     "[LastName] nvarchar (100) NULL, " &
                     "[Father] nvarchar (100) NULL, " &
                     "[Mother] nvarchar (100) NULL, " &
                     "[Palce] nvarchar (100) NULL, " &
                     "[Birthday] nvarchar (10) NULL, " &
                     "[DateBegin] nvarchar (10) NULL, " &
                     "[DateEnd] nvarchar (10) NULL, " &
                     "[Nationality] nvarchar (25) NULL, " &
                     "[Phone1] nvarchar (15) NULL, " &
                     "[Phone2] nvarchar (15) NULL, " &
                     "[Phone3] nvarchar (15) NULL, " &
                     "[Fax] nvarchar (15) NULL, " &
                     "[EMail] nvarchar (80) NULL, " &
                     "[Web] nvarchar (80) NULL, " &
                     "[Addr1] nvarchar (50) NULL, " &
                     "[Addr2] nvarchar (50) NULL, " &
                     "[Addr3] nvarchar (50) NULL, " &
                     "[Addr4] nvarchar (80) NULL, " &
                     "[Addr5] nvarchar (30) NULL, " &
                     "[Addr6] nvarchar (120) NULL, " &
                     "[Job] nvarchar (120) NULL, " &
                     "[Mark] nvarchar (120) NULL, " &
                     "[ByName] nvarchar (120) NULL, " &
                     "[Note] nvarchar (120) NULL, " &
                     "[UserName] nvarchar (50) NULL, " &
                     "[LastDate] date NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' Save is keyed by Id and has no bit column.
            CreateSQL = "CREATE TABLE [Save] ([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Save]; " & "CREATE TABLE [Save] ([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Stock and SGroup are 70 wide here, wider than the 50 of Stock_A.SGroup, Stock_B.Stock
        ' and the Stock_G pair, so a 60-character value fits Save but not those columns. FDate and
        ' TDate are real dates.
        CreateSQL += "[CodeA] nvarchar (50) NULL, " &
                     "[FDate] date NULL, " &
                     "[TDate] date NULL, " &
                     "[SMoney] nvarchar (50) NULL, " &
                     "[AMoney] nvarchar (50) NULL, " &
                     "[SName] nvarchar (255) NULL, " &
                     "[Stock] nvarchar (70) NULL, " &
                     "[SGroup] nvarchar (70) NULL, " &
                     "[Text01] nvarchar (255) NULL, " &
                     "[Text02] nvarchar (255) NULL, " &
                     "[Text03] nvarchar (255) NULL, " &
                     "[Text04] nvarchar (255) NULL, " &
                     "[Text05] nvarchar (255) NULL, " &
                     "[Text06] nvarchar (255) NULL, " &
                     "[Text07] nvarchar (255) NULL, " &
                     "[Text08] nvarchar (255) NULL, " &
                     "[Text09] nvarchar (255) NULL, " &
                     "[Text10] nvarchar (255) NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Id]));"
            CreateSQL = Replace_MySql(CreateSQL)
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Stock_A is the item table the stock views are built on. Its Number is what
        ' Stock_B.Number refers to. Its Money must match an ACC_Y.Money for the item to appear in
        ' Stock_0, Stock_1 or Stock_2.
        If DatabaseType = DBType.SqlServer Then
            CreateSQL = "CREATE TABLE [Stock_A] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_A]; " & "CREATE TABLE [Stock_A] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Stock_A has its own NumNow1, NumIn1 and other count columns. The stock views ignore
        ' them, take those sums from Stock_B instead, and read only NumType, DefType, NumLow and
        ' NumHigh from this group. Gather, DefType and SP are the NOT NULL bits. Gift here is a
        ' float, while ACC_A.Gift is a bit.
        CreateSQL += "[Code] nvarchar (20) NULL, " &
                     "[NameA] nvarchar (50) NULL, " &
                     "[NameE] nvarchar (50) NULL, " &
                     "[NoPec] nvarchar (9) NULL, " &
                     "[NoPecE] nvarchar (9) NULL, " &
                     "[Gather] bit NOT NULL, " &
                     "[FileName] nvarchar (255) NULL, " &
                     "[GNum] bigint NULL, " &
                     "[GCode] nvarchar (10) NULL, " &
                     "[SGroup] nvarchar (50) NULL, " &
                     "[Quality] nvarchar (80) NULL, " &
                     "[Mensure] nvarchar (50) NULL, " &
                     "[Source] nvarchar (50) NULL, " &
                     "[Place] nvarchar (50) NULL, " &
                     "[Maker] nvarchar (50) NULL, " &
                     "[Color] nvarchar (50) NULL, " &
                     "[Origin] nvarchar (50) NULL, " &
                     "[Style] nvarchar (50) NULL, " &
                     "[Type1] nvarchar (10) NULL, " &
                     "[Type2] nvarchar (10) NULL, " &
                     "[Serial1] nvarchar (30) NULL, " &
                     "[Serial2] nvarchar (30) NULL, " &
                     "[NumType] float NULL, " &
                     "[DefType] bit NOT NULL, " &
                     "[NumLow] float NULL, " &
                     "[NumHigh] float NULL, " &
                     "[FNum1] float NULL, " &
                     "[FNum2] float NULL, " &
                     "[NumIn1] float NULL, " &
                     "[NumIn2] float NULL, " &
                     "[NumOut1] float NULL, " &
                     "[NumOut2] float NULL, " &
                     "[NumNow1] float NULL, " &
                     "[NumNow2] float NULL, " &
                     "[UFNum1] float NULL, " &
                     "[UFNum2] float NULL, " &
                     "[UNumIn1] float NULL, " &
                     "[UNumIn2] float NULL, " &
                     "[UNumOut1] float NULL, " &
                     "[UNumOut2] float NULL, " &
                     "[UNumNow1] float NULL, " &
                     "[UNumNow2] float NULL, " &
                     "[NH] float NULL, " &
                     "[VAT] float NULL, " &
                     "[Gift] float NULL, " &
                     "[NumG] bigint NULL, " &
                     "[CodeG] nvarchar (20) NULL, " &
                     "[TypeG1] nvarchar (10) NULL, " &
                     "[NumT] float NULL, " &
                     "[TypeG2] nvarchar (10) NULL, " &
                     "[Money] nvarchar (25) NULL, " &
                     "[RMoney] nvarchar (10) NULL, " &
                     "[NoTK] nvarchar (25) NULL, " &
                     "[NoTKE] nvarchar (25) NULL, " &
                     "[Pur01] float NULL, " &
                     "[Pur02] float NULL, " &
                     "[Pur03] float NULL, " &
                     "[Pur04] float NULL, " &
                     "[Pur05] float NULL, " &
                     "[Pur06] float NULL, " &
                     "[Pur11] float NULL, " &
                     "[Pur12] float NULL, " &
                     "[Pur13] float NULL, " &
                     "[Pur14] float NULL, " &
                     "[Pur15] float NULL, " &
                     "[Pur16] float NULL, " &
                     "[PurF11] float NULL, " &
                     "[PurF12] float NULL, " &
                     "[PurF21] float NULL, " &
                     "[PurF22] float NULL, " &
                     "[Sale01] float NULL, " &
                     "[Sale02] float NULL, " &
                     "[Sale03] float NULL, " &
                     "[Sale04] float NULL, " &
                     "[Sale05] float NULL, " &
                     "[Sale06] float NULL, " &
                     "[Sale11] float NULL, " &
                     "[Sale12] float NULL, " &
                     "[Sale13] float NULL, " &
                     "[Sale14] float NULL, " &
                     "[Sale15] float NULL, " &
                     "[Sale16] float NULL, " &
                     "[LSale1] float NULL, " &
                     "[OSale1] float NULL, " &
                     "[WSale1] float NULL, " &
                     "[ASale1] float NULL, " &
                     "[LSale2] float NULL, " &
                     "[OSale2] float NULL, " &
                     "[WSale2] float NULL, " &
                     "[ASale2] float NULL, " &
                     "[Rased1] float NULL, " &
                     "[Rased2] float NULL, " &
                     "[SolRet] float NULL, " &
                     "[Note] nvarchar (120) NULL, " &
                     "[SP] bit NOT NULL, " &
                     "[SSelect] nvarchar (1) NULL, " &
                     "[UserName] nvarchar (50) NULL, " &
                     "[LastDate] date NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            ' Gather, DefType and SP are the three columns rewritten here.
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Stock_B rows are keyed by Id. Number is not unique and ties each row to a Stock_A item.
        ' The views sum its count columns per item and group by Pay in every view, by Stock from
        ' Stock_1 on, and by Mensure and Color in Stock_2.
        If DatabaseType = DBType.SqlServer Then
            CreateSQL = "CREATE TABLE [Stock_B] ([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_B]; " & "CREATE TABLE [Stock_B] ([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Pay is text of at most 7 characters, the same width as Stock_F.Pay. Stock_B has no bit
        ' column and no UserName or LastDate. Its count and price columns repeat those of Stock_A
        ' by name. The views sum only its count columns and Rased1, Rased2 and SolRet, and read
        ' the Pur and Sale prices from Stock_A.
        CreateSQL += "[Number] bigint NULL, " &
                     "[Code] nvarchar (20) NULL, " &
                     "[Pay] nvarchar (7) NULL, " &
                     "[Stock] nvarchar (50) NULL, " &
                     "[Mensure] nvarchar (50) NULL, " &
                     "[Color] nvarchar (50) NULL, " &
                     "[FNum1] float NULL, " &
                     "[FNum2] float NULL, " &
                     "[NumIn1] float NULL, " &
                     "[NumIn2] float NULL, " &
                     "[NumOut1] float NULL, " &
                     "[NumOut2] float NULL, " &
                     "[NumNow1] float NULL, " &
                     "[NumNow2] float NULL, " &
                     "[UFNum1] float NULL, " &
                     "[UFNum2] float NULL, " &
                     "[UNumIn1] float NULL, " &
                     "[UNumIn2] float NULL, " &
                     "[UNumOut1] float NULL, " &
                     "[UNumOut2] float NULL, " &
                     "[UNumNow1] float NULL, " &
                     "[UNumNow2] float NULL, " &
                     "[Pur01] float NULL, " &
                     "[Pur02] float NULL, " &
                     "[Pur03] float NULL, " &
                     "[Pur04] float NULL, " &
                     "[Pur05] float NULL, " &
                     "[Pur06] float NULL, " &
                     "[Pur11] float NULL, " &
                     "[Pur12] float NULL, " &
                     "[Pur13] float NULL, " &
                     "[Pur14] float NULL, " &
                     "[Pur15] float NULL, " &
                     "[Pur16] float NULL, " &
                     "[PurF11] float NULL, " &
                     "[PurF12] float NULL, " &
                     "[PurF21] float NULL, " &
                     "[PurF22] float NULL, " &
                     "[Sale01] float NULL, " &
                     "[Sale02] float NULL, " &
                     "[Sale03] float NULL, " &
                     "[Sale04] float NULL, " &
                     "[Sale05] float NULL, " &
                     "[Sale06] float NULL, " &
                     "[Sale11] float NULL, " &
                     "[Sale12] float NULL, " &
                     "[Sale13] float NULL, " &
                     "[Sale14] float NULL, " &
                     "[Sale15] float NULL, " &
                     "[Sale16] float NULL, " &
                     "[LSale1] float NULL, " &
                     "[OSale1] float NULL, " &
                     "[WSale1] float NULL, " &
                     "[ASale1] float NULL, " &
                     "[LSale2] float NULL, " &
                     "[OSale2] float NULL, " &
                     "[WSale2] float NULL, " &
                     "[ASale2] float NULL, " &
                     "[Rased1] float NULL, " &
                     "[Rased2] float NULL, " &
                     "[SolRet] float NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Id]));"
            CreateSQL = Replace_MySql(CreateSQL)
            ' Stock_B has no bit column, so nothing is rewritten here.
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' Stock_C is keyed by Id and has no bit column.
            CreateSQL = "CREATE TABLE [Stock_C] ([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_C]; " & "CREATE TABLE [Stock_C] ([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' TPrice is text of at most 25 characters, while UPrice and Total are floats. Code and
        ' Name keep the 20 and 50 widths of Stock_A.Code and Stock_A.NameA.
        CreateSQL += "[Number] bigint NULL, " &
                     "[NumCode] bigint NULL, " &
                     "[Code] nvarchar (20) NULL, " &
                     "[Name] nvarchar (50) NULL, " &
                     "[Mensure] nvarchar (50) NULL, " &
                     "[Color] nvarchar (50) NULL, " &
                     "[Type] nvarchar (10) NULL, " &
                     "[Qty] float NULL, " &
                     "[TPrice] nvarchar (25) NULL, " &
                     "[UPrice] float NULL, " &
                     "[Total] float NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Id]));"
            CreateSQL = Replace_MySql(CreateSQL)
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' Stock_D is keyed by Id and has no bit column.
            CreateSQL = "CREATE TABLE [Stock_D] ([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_D]; " & "CREATE TABLE [Stock_D] ([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' NumInv here is a bigint, while Stock_F.NumInv and Stock_L.NumInv are text of at most 15
        ' characters. CodeA and CodeB are 20 wide, the width of Stock_A.Code.
        CreateSQL += "[NumInv] bigint NULL, " &
                     "[CodeA] nvarchar (20) NULL, " &
                     "[CodeB] nvarchar (20) NULL, " &
                     "[Date] date NULL, " &
                     "[UPrice] float NULL, " &
                     "[Money] nvarchar (25) NULL, " &
                     "[SolM] float NULL, " &
                     "[Type] nvarchar (10) NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Id]));"
            CreateSQL = Replace_MySql(CreateSQL)
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Stock_F is the document header that Stock_G lines join on Number in Stock_F_G. NoInv and
        ' CodeInv here drive that view's in and out rules.
        If DatabaseType = DBType.SqlServer Then
            CreateSQL = "CREATE TABLE [Stock_F] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_F]; " & "CREATE TABLE [Stock_F] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Pay is 7 wide like Stock_B.Pay. CodeInv is a tinyint, and Stock_F_G compares it only
        ' with 6 and 7. NumInv and NumOrder are text of at most 15 characters. Audit, SP and Send
        ' are the NOT NULL bits.
        CreateSQL += "[Date] date NULL, " &
                     "[NumB] bigint NULL, " &
                     "[NumInv] nvarchar (15) NULL, " &
                     "[NumOrder] nvarchar (15) NULL, " &
                     "[NumRec] bigint NULL, " &
                     "[CodeInv] tinyint NULL, " &
                     "[NoInv] nvarchar (20) NULL, " &
                     "[NoInvE] nvarchar (30) NULL, " &
                     "[Total] float NULL, " &
                     "[SolNet] float NULL, " &
                     "[SolH] float NULL, " &
                     "[SolOther] float NULL, " &
                     "[SolD] float NULL, " &
                     "[SolPay] float NULL, " &
                     "[SolRet] float NULL, " &
                     "[MVAT] float NULL, " &
                     "[Discount] float NULL, " &
                     "[Money] nvarchar (25) NULL, " &
                     "[RMoney] nvarchar (10) NULL, " &
                     "[SolM] float NULL, " &
                     "[NumCode] bigint NULL, " &
                     "[Code] nvarchar (9) NULL, " &
                     "[Name] nvarchar (50) NULL, " &
                     "[NCustomer] bigint NULL, " &
                     "[CCode] nvarchar (20) NULL, " &
                     "[Customer] nvarchar (255) NULL, " &
                     "[TSale] nvarchar (25) NULL, " &
                     "[TSaleE] nvarchar (25) NULL, " &
                     "[TPay] nvarchar (20) NULL, " &
                     "[TPayE] nvarchar (20) NULL, " &
                     "[PayTime] int NULL, " &
                     "[Note] nvarchar (255) NULL, " &
                     "[SalesMan] nvarchar (50) NULL, " &
                     "[Audit] bit NOT NULL, " &
                     "[SP] bit NOT NULL, " &
                     "[Send] bit NOT NULL, " &
                     "[SSend] nvarchar (8) NULL, " &
                     "[SSendE] nvarchar (8) NULL, " &
                     "[Pay] nvarchar (7) NULL, " &
                     "[PayE] nvarchar (7) NULL, " &
                     "[Payment] float NULL, " &
                     "[CPay] int NULL, " &
                     "[FPay] date NULL, " &
                     "[UserName] nvarchar (50) NULL, " &
                     "[LastDate] date NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            ' Audit, SP and Send are rewritten here.
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Stock_G lines are keyed by Id and tied to a Stock_F header through the non-unique
        ' Number. Qty, TVAT, VAT, TypeE, Gather and Serial feed the computed columns of Stock_F_G.
        If DatabaseType = DBType.SqlServer Then
            CreateSQL = "CREATE TABLE [Stock_G] ([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_G]; " & "CREATE TABLE [Stock_G] ([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' NumCode is an int here but a bigint in Stock_F, and Stock_F_G returns both, as NumCode
        ' and G_NumCode. Serial is text of at most 30 characters, which Stock_F_G turns into a
        ' number for SerialIn and SerialOut. Gather is the only NOT NULL bit.
        CreateSQL += "[Number] bigint NULL, " &
                     "[Num] int NULL, " &
                     "[Stock] nvarchar (50) NULL, " &
                     "[SGroup] nvarchar (50) NULL, " &
                     "[NumCode] int NULL, " &
                     "[Code] nvarchar (20) NULL, " &
                     "[Name] nvarchar (50) NULL, " &
                     "[Serial] nvarchar (30) NULL, " &
                     "[BarCode] nvarchar (30) NULL, " &
                     "[Note] nvarchar (50) NULL, " &
                     "[Mensure] nvarchar (50) NULL, " &
                     "[Color] nvarchar (50) NULL, " &
                     "[Date1] date NULL, " &
                     "[Date2] date NULL, " &
                     "[Type] nvarchar (10) NULL, " &
                     "[TypeE] nvarchar (10) NULL, " &
                     "[Discount] float NULL, " &
                     "[VAT] float NULL, " &
                     "[Qty] float NULL, " &
                     "[UPrice] float NULL, " &
                     "[Total] float NULL, " &
                     "[TVAT] float NULL, " &
                     "[SolRet] float NULL, " &
                     "[Gather] bit NOT NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Id]));"
            CreateSQL = Replace_MySql(CreateSQL)
            ' Gather is the only column rewritten here, and it is the column Stock_F_G compares
            ' with 'True' and 'False'.
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' Stock_I is keyed by Id and has no bit column.
            CreateSQL = "CREATE TABLE [Stock_I] ([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_I]; " & "CREATE TABLE [Stock_I] ([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Besides the key, its Number and its Num, Stock_I has only SDesc, Amount and Note.
        CreateSQL += "[Number] bigint NULL, " &
                     "[Num] int NULL, " &
                     "[SDesc] nvarchar (50) NULL, " &
                     "[Amount] float NULL, " &
                     "[Note] nvarchar (80) NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Id]));"
            CreateSQL = Replace_MySql(CreateSQL)
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' Stock_J is keyed by Id and has no bit column.
            CreateSQL = "CREATE TABLE [Stock_J] ([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_J]; " & "CREATE TABLE [Stock_J] ([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Code is 9 wide, like ACC_A.Code, and CCode 20, like ACC_B.Code. Payment is a float.
        CreateSQL += "[NumInv] bigint NULL, " &
                     "[NumDoc] bigint NULL, " &
                     "[NumCode] bigint NULL, " &
                     "[Code] nvarchar (9) NULL, " &
                     "[CCode] nvarchar (20) NULL, " &
                     "[Date] date NULL, " &
                     "[Payment] float NULL, " &
                     "[Note] nvarchar (255) NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Id]));"
            CreateSQL = Replace_MySql(CreateSQL)
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Stock_L is the header that Stock_M lines join on Number in Stock_L_M.
        If DatabaseType = DBType.SqlServer Then
            CreateSQL = "CREATE TABLE [Stock_L] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_L]; " &
                        "CREATE TABLE [Stock_L] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Every Stock_L column also appears in Stock_F with the same type and width. Stock_F adds
        ' NumOrder, CodeInv, SolOther, SolPay, SolRet, MVAT, the TSale and TPay columns, PayTime
        ' and the Pay and payment columns. Audit, SP and Send are the NOT NULL bits.
        CreateSQL += "[Date] date NULL, " &
                     "[NumB] bigint NULL, " &
                     "[NumInv] nvarchar (15) NULL, " &
                     "[NumRec] bigint NULL, " &
                     "[NoInv] nvarchar (20) NULL, " &
                     "[NoInvE] nvarchar (30) NULL, " &
                     "[Total] float NULL, " &
                     "[SolNet] float NULL, " &
                     "[SolH] float NULL, " &
                     "[SolD] float NULL, " &
                     "[Discount] float NULL, " &
                     "[Money] nvarchar (25) NULL, " &
                     "[RMoney] nvarchar (10) NULL, " &
                     "[SolM] float NULL, " &
                     "[NumCode] bigint NULL, " &
                     "[Code] nvarchar (9) NULL, " &
                     "[Name] nvarchar (50) NULL, " &
                     "[NCustomer] bigint NULL, " &
                     "[CCode] nvarchar (20) NULL, " &
                     "[Customer] nvarchar (255) NULL, " &
                     "[Note] nvarchar (255) NULL, " &
                     "[SalesMan] nvarchar (50) NULL, " &
                     "[Audit] bit NOT NULL, " &
                     "[SP] bit NOT NULL, " &
                     "[Send] bit NOT NULL, " &
                     "[SSend] nvarchar (8) NULL, " &
                     "[SSendE] nvarchar (8) NULL, " &
                     "[UserName] nvarchar (50) NULL, " &
                     "[LastDate] date NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            ' Audit, SP and Send are rewritten here.
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Keyed by Id; Number is not unique and ties each line to a Stock_L header.
        If DatabaseType = DBType.SqlServer Then
            CreateSQL = "CREATE TABLE [Stock_M] ([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_M]; " & "CREATE TABLE [Stock_M] ([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Name is 75 wide here. Qty, UPrice and Total are floats, and nothing in the table makes
        ' Total equal to Qty times UPrice.
        CreateSQL += "[Number] bigint NULL, " &
                     "[Num] int NULL, " &
                     "[Name] nvarchar (75) NULL, " &
                     "[Qty] float NULL, " &
                     "[UPrice] float NULL, " &
                     "[Total] float NULL, " &
                     "[Note] nvarchar (80) NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Id]));"
            CreateSQL = Replace_MySql(CreateSQL)
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' Stock_V and Stock_W are declared with identical column lists, and neither has a bit
            ' column.
            CreateSQL = "CREATE TABLE [Stock_V] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_V]; " & "CREATE TABLE [Stock_V] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Code is 10 wide here, narrower than Stock_A.Code's 20.
        CreateSQL += "[Code] nvarchar (10) NULL, " &
                     "[Name] nvarchar (50) NULL, " &
                     "[Note] nvarchar (80) NULL, " &
                     "[UserName] nvarchar (50) NULL, " &
                     "[LastDate] date NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' Stock_W repeats Stock_V's columns exactly, so a change to one list has to be
            ' mirrored in the other for the two to stay alike.
            CreateSQL = "CREATE TABLE [Stock_W] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Stock_W]; " & "CREATE TABLE [Stock_W] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        CreateSQL += "[Code] nvarchar (10) NULL, " &
                     "[Name] nvarchar (50) NULL, " &
                     "[Note] nvarchar (80) NULL, " &
                     "[UserName] nvarchar (50) NULL, " &
                     "[LastDate] date NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' This [Temp] is created on the company connection. Get_TableName reads a [Temp] through
        ' dbTemp instead.
        If DatabaseType = DBType.SqlServer Then
            CreateSQL = "CREATE TABLE [Temp] ([Id] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Temp]; " & "CREATE TABLE [Temp] ([Id] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' In the [Temp] built here only Id fills itself. Number is a plain nullable bigint, so a
        ' row saved with no values has a NULL Number. Total1 and Total2 are text, not numbers.
        CreateSQL += "[Number] bigint NULL, " &
                     "[Total1] nvarchar (255) NULL, " &
                     "[Total2] nvarchar (255) NULL, " &
                     "[Money1] nvarchar (50) NULL, " &
                     "[Money2] nvarchar (50) NULL, " &
                     "[Text01] nvarchar (255) NULL, " &
                     "[Text02] nvarchar (255) NULL, " &
                     "[Text03] nvarchar (255) NULL, " &
                     "[Text04] nvarchar (255) NULL, " &
                     "[Text05] nvarchar (255) NULL, " &
                     "[Text06] nvarchar (255) NULL, " &
                     "[Text07] nvarchar (255) NULL, " &
                     "[Text08] nvarchar (255) NULL, " &
                     "[Text09] nvarchar (255) NULL, " &
                     "[Text10] nvarchar (255) NULL"

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Id]));"
            CreateSQL = Replace_MySql(CreateSQL)
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        If DatabaseType = DBType.SqlServer Then
            CreateSQL = "CREATE TABLE [Users] ([Number] bigint Primary Key NOT NULL IDENTITY (1, 1) NOT FOR REPLICATION, "
        Else
            CreateSQL = "USE " & DataName & "; DROP TABLE IF EXISTS [Users]; " & "CREATE TABLE [Users] ([Number] bigint NOT NULL AUTO_INCREMENT, "
        End If

        ' Net and Code are NOT NULL bits. Code is a flag here, unlike the text Code columns of the
        ' other tables.
        CreateSQL += "[UserName] nvarchar (50) NULL, " &
                     "[PassWord] nvarchar (50) NULL, " &
                     "[Net] bit NOT NULL, " &
                     "[Code] bit NOT NULL"

        ' Adds U1 to U169 after [Code]. The comma comes before each name because [Code] ends
        ' without one, which is the opposite order from the Emp_Users loop. The table ends up with
        ' 174 columns: Number, UserName, PassWord, Net, Code and the 169 flags. None of the 171
        ' bit columns has a default, so on SQL Server every insert must set all of them.
        For M = 1 To 169
            CreateSQL += ", [U" & Trim(Str(M)) & "] bit NOT NULL"
        Next

        If DatabaseType = DBType.SqlServer Then
            CreateSQL += ")"

            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL += ", Primary Key ([Number]));"
            CreateSQL = Replace_MySql(CreateSQL)
            ' This one Replace rewrites all 171 bit columns of Users, Net and Code included.
            CreateSQL = Replace(CreateSQL, "bit NOT", "TINYINT(1)")

            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Yields one row per ACC_E line together with its ACC_D header, so an ACC_D row with no
        ' ACC_E line is absent. ACC_E columns whose names also exist in ACC_D get an E_ prefix,
        ' because a view cannot have two columns of the same name. Amount is the header's Maden +
        ' Daen: 150 and 0 give 150, but a NULL in either gives NULL.
        CreateSQL = "CREATE VIEW ACC_D_E " &
                    "([Number], " &
                    "[Date], " &
                    "[NumB], " &
                    "[NumRec], " &
                    "[NumInv], " &
                    "[Code], " &
                    "[NoInv], " &
                    "[NoInvE], " &
                    "[Maden], " &
                    "[Daen], " &
                    "[Betwen], " &
                    "[Money], " &
                    "[RMoney], " &
                    "[SolM], " &
                    "[NumCodeD], " &
                    "[CodeD], " &
                    "[NameD], " &
                    "[Note], " &
                    "[Abeer], " &
                    "[SP], " &
                    "[Audit], " &
                    "[Send], " &
                    "[SSend], " &
                    "[SSendE], " &
                    "[UserName], " &
                    "[LastDate], " &
                    "[E_Number], " &
                    "[Num], " &
                    "[E_Money], " &
                    "[E_RMoney], " &
                    "[E_SolM], " &
                    "[NumCode], " &
                    "[E_Code], " &
                    "[Name], " &
                    "[E_Maden], " &
                    "[E_Daen], " &
                    "[E_Note], " &
                    "[E_Abeer], " &
                    "[SNumInv], " &
                    "[E_NumInv], " &
                    "[SNumDoc], " &
                    "[NumDoc], " &
                    "[Type], " &
                    "[NCustomer], " &
                    "[CCode], " &
                    "[Customer], " &
                    "[E_Date], " &
                    "[Amount]) " &
                    "AS SELECT ACC_D.Number, " &
                    "ACC_D.Date, " &
                    "ACC_D.NumB, " &
                    "ACC_D.NumRec, " &
                    "ACC_D.NumInv, " &
                    "ACC_D.Code, " &
                    "ACC_D.NoInv, " &
                    "ACC_D.NoInvE, " &
                    "ACC_D.Maden, " &
                    "ACC_D.Daen, " &
                    "ACC_D.Betwen, " &
                    "ACC_D.Money, " &
                    "ACC_D.RMoney, " &
                    "ACC_D.SolM, " &
                    "ACC_D.NumCodeD, " &
                    "ACC_D.CodeD, " &
                    "ACC_D.NameD, " &
                    "ACC_D.Note, " &
                    "ACC_D.Abeer, " &
                    "ACC_D.SP, " &
                    "ACC_D.Audit, " &
                    "ACC_D.Send, " &
                    "ACC_D.SSend, " &
                    "ACC_D.SSendE, " &
                    "ACC_D.UserName, " &
                    "ACC_D.LastDate, " &
                    "ACC_E.Number, " &
                    "ACC_E.Num, " &
                    "ACC_E.Money, " &
                    "ACC_E.RMoney, " &
                    "ACC_E.SolM, " &
                    "ACC_E.NumCode, " &
                    "ACC_E.Code, " &
                    "ACC_E.Name, " &
                    "ACC_E.Maden, " &
                    "ACC_E.Daen, " &
                    "ACC_E.Note, " &
                    "ACC_E.Abeer, " &
                    "ACC_E.SNumInv, " &
                    "ACC_E.NumInv, " &
                    "ACC_E.SNumDoc, " &
                    "ACC_E.NumDoc, " &
                    "ACC_E.Type, " &
                    "ACC_E.NCustomer, " &
                    "ACC_E.CCode, " &
                    "ACC_E.Customer, " &
                    "ACC_E.Date, " &
                    "(ACC_D.Maden + ACC_D.Daen) " &
                    "FROM ACC_D INNER JOIN ACC_E " &
                    "ON ACC_D.Number = ACC_E.Number"

        ' On SQL Server CREATE VIEW must be the only statement in its batch, so each view goes as
        ' a command of its own, without USE or DROP. Neither engine drops an existing view first.
        ' In that case CREATE VIEW fails and is skipped, and the existing view keeps its old
        ' definition.
        If DatabaseType = DBType.SqlServer Then
            ' The join requires ACC_D.Number = ACC_E.Number, so E_Number repeats Number in every
            ' row. The header columns also repeat on each line, so a sum of the header's Maden
            ' over the view counts it once per line: a header with Maden 100 and three lines adds
            ' 300. Amount is computed from the header only and repeats in the same way.
            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            ' The MySQL view commands carry no USE. They run in the database selected by the USE
            ' at the head of the table commands above.
            CreateSQL = Replace_MySql(CreateSQL)
            ' MySQL's DROP TABLE leaves views in place. On a MySQL rerun, ACC_D and ACC_E are
            ' rebuilt empty, this CREATE fails because ACC_D_E exists, and the old view keeps
            ' reading the new tables by name.
            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' SN mixes four plain Stock_A columns, which are listed separately in each GROUP BY, with
        ' Stock_B sums rounded to 3 places. Rows of 1.2345 and 2.0001 sum to 3.2346 and show as
        ' 3.235. Sum skips NULLs, and an item whose rows are all NULL gets NULL, not 0. SN is used
        ' by Stock_0 and Stock_1 only.
        SN = "Stock_A.NumType, " &
             "Stock_A.DefType, " &
             "Stock_A.NumLow, " &
             "Stock_A.NumHigh, " &
             "Round(Sum(Stock_B.FNum1), 3), " &
             "Round(Sum(Stock_B.FNum2), 3), " &
             "Round(Sum(Stock_B.NumIn1), 3), " &
             "Round(Sum(Stock_B.NumIn2), 3), " &
             "Round(Sum(Stock_B.NumOut1), 3), " &
             "Round(Sum(Stock_B.NumOut2), 3), " &
             "Round(Sum(Stock_B.NumNow1), 3), " &
             "Round(Sum(Stock_B.NumNow2), 3), " &
             "Round(Sum(Stock_B.UFNum1), 3), " &
             "Round(Sum(Stock_B.UFNum2), 3), " &
             "Round(Sum(Stock_B.UNumIn1), 3), " &
             "Round(Sum(Stock_B.UNumIn2), 3), " &
             "Round(Sum(Stock_B.UNumOut1), 3), " &
             "Round(Sum(Stock_B.UNumOut2), 3), " &
             "Round(Sum(Stock_B.UNumNow1), 3), " &
             "Round(Sum(Stock_B.UNumNow2), 3), "

        ' PU serves both the select list and the GROUP BY, so its columns must stay plain, with no
        ' aggregates. Its trailing comma is correct in both places because PRU or PR always
        ' follows it.
        PU = "Stock_A.Pur01, " &
             "Stock_A.Pur02, " &
             "Stock_A.Pur03, " &
             "Stock_A.Pur04, " &
             "Stock_A.Pur05, " &
             "Stock_A.Pur06, " &
             "Stock_A.Pur11, " &
             "Stock_A.Pur12, " &
             "Stock_A.Pur13, " &
             "Stock_A.Pur14, " &
             "Stock_A.Pur15, " &
             "Stock_A.Pur16, " &
             "Stock_A.PurF11, " &
             "Stock_A.PurF12, " &
             "Stock_A.PurF21, " &
             "Stock_A.PurF22, "

        ' PRU ends with the three Stock_B sums. Its plain Stock_A columns must reappear in PR.
        PRU = "Stock_A.Sale01, " &
              "Stock_A.Sale02, " &
              "Stock_A.Sale03, " &
              "Stock_A.Sale04, " &
              "Stock_A.Sale05, " &
              "Stock_A.Sale06, " &
              "Stock_A.Sale11, " &
              "Stock_A.Sale12, " &
              "Stock_A.Sale13, " &
              "Stock_A.Sale14, " &
              "Stock_A.Sale15, " &
              "Stock_A.Sale16, " &
              "Stock_A.LSale1, " &
              "Stock_A.OSale1, " &
              "Stock_A.WSale1, " &
              "Stock_A.ASale1, " &
              "Stock_A.LSale2, " &
              "Stock_A.OSale2, " &
              "Stock_A.WSale2, " &
              "Stock_A.ASale2, " &
              "Round(Sum(Stock_B.Rased1), 3), " &
              "Round(Sum(Stock_B.Rased2), 3), " &
              "Round(Sum(Stock_B.SolRet), 3), "

        ' NO is the last select fragment. It ends with a space instead of a comma so that the FROM
        ' text that follows stays a separate word. ACC_Y.SolM comes from the ACC_Y row matched on
        ' Money.
        NO = "Stock_A.Note, " &
             "Stock_A.SP, " &
             "Stock_A.SSelect " & ", " &
             "Stock_A.UserName, " &
             "Stock_A.LastDate, " &
             "ACC_Y.SolM "

        ' PR is the GROUP BY counterpart of PRU and NO. It holds the same plain columns without
        ' the three Sum expressions, and it ends without a comma because it closes the statement.
        ' SQL Server rejects a view whose select list has a plain column missing from GROUP BY, so
        ' a column added to PRU or NO must be added here too.
        PR = "Stock_A.Sale01, " &
             "Stock_A.Sale02, " &
             "Stock_A.Sale03, " &
             "Stock_A.Sale04, " &
             "Stock_A.Sale05, " &
             "Stock_A.Sale06, " &
             "Stock_A.Sale11, " &
             "Stock_A.Sale12, " &
             "Stock_A.Sale13, " &
             "Stock_A.Sale14, " &
             "Stock_A.Sale15, " &
             "Stock_A.Sale16, " &
             "Stock_A.LSale1, " &
             "Stock_A.OSale1, " &
             "Stock_A.WSale1, " &
             "Stock_A.ASale1, " &
             "Stock_A.LSale2, " &
             "Stock_A.OSale2, " &
             "Stock_A.WSale2, " &
             "Stock_A.ASale2, " &
             "Stock_A.Note, " &
             "Stock_A.SP, " &
             "Stock_A.SSelect, " &
             "Stock_A.UserName, " &
             "Stock_A.LastDate, " &
             "ACC_Y.SolM"

        ' Stock_0 gives one row per Stock_A item and Stock_B.Pay value, with the Stock_B counts
        ' summed. Both joins are inner, so an item with no Stock_B row, or whose Money matches no
        ' ACC_Y.Money, is left out. The column list in parentheses must name exactly as many
        ' columns as the select list yields, in the same order, or the view is not created.
        CreateSQL = "CREATE VIEW Stock_0 " &
                    "([Number], " &
                    "[Code], " &
                    "[Pay], " &
                    "[NameA], " &
                    "[NameE], " &
                    "[NoPec], " &
                    "[NoPecE], " &
                    "[Gather], " &
                    "[Stock], " &
                    "[GNum], " &
                    "[GCode], " &
                    "SGroup , " &
                    "[Quality], " &
                    "[Mensure], " &
                    "[Source], " &
                    "[Place], " &
                    "[Maker], " &
                    "[Color], " &
                    "[Origin], " &
                    "[Style], " &
                    "[Type1], " &
                    "[Type2], " &
                    "[Serial1], " &
                    "[Serial2], " &
                    "[NumType], " &
                    "[DefType], " &
                    "[NumLow], " &
                    "[NumHigh], " &
                    "[SFNum1], " &
                    "[SFNum2], " &
                    "[SNumIn1], " &
                    "[SNumIn2], " &
                    "[SNumOut1], " &
                    "[SNumOut2], " &
                    "[SNumNow1], " &
                    "[SNumNow2], " &
                    "[SUFNum1], " &
                    "[SUFNum2], " &
                    "[SUNumIn1], " &
                    "[SUNumIn2], " &
                    "[SUNumOut1], " &
                    "[SUNumOut2], " &
                    "[SUNumNow1], " &
                    "[SUNumNow2], " &
                    "[NH], " &
                    "[VAT], " &
                    "[Gift], " &
                    "[NumG], " &
                    "[CodeG], " &
                    "[TypeG1], " &
                    "[NumT], " &
                    "[TypeG2], " &
                    "[Money], " &
                    "[RMoney], " &
                    "[NoTK], " &
                    "[NoTKE], " &
                    "[Pur01], " &
                    "[Pur02], " &
                    "[Pur03], " &
                    "[Pur04], " &
                    "[Pur05], " &
                    "[Pur06], " &
                    "[Pur11], " &
                    "[Pur12], " &
                    "[Pur13], " &
                    "[Pur14], " &
                    "[Pur15], " &
                    "[Pur16], " &
                    "[PurF11], " &
                    "[PurF12], " &
                    "[PurF21], " &
                    "[PurF22], " &
                    "[Sale01], " &
                    "[Sale02], " &
                    "[Sale03], " &
                    "[Sale04], " &
                    "[Sale05], " &
                    "[Sale06], " &
                    "[Sale11], " &
                    "[Sale12], " &
                    "[Sale13], " &
                    "[Sale14], " &
                    "[Sale15], " &
                    "[Sale16], " &
                    "[LSale1], " &
                    "[OSale1], " &
                    "[WSale1], " &
                    "[ASale1], " &
                    "[LSale2], " &
                    "[OSale2], " &
                    "[WSale2], " &
                    "[ASale2], " &
                    "[SRased1], " &
                    "[SRased2], " &
                    "[SSolRet], " &
                    "[Note], " &
                    "[SP], " &
                    "SSelect , " &
                    "[UserName], " &
                    "[LastDate], " &
                    "[SolM]) " &
                    "AS SELECT Stock_A.Number, " &
                    "Stock_A.Code, " &
                    "Stock_B.Pay, " &
                    "Stock_A.NameA, " &
                    "Stock_A.NameE, " &
                    "Stock_A.NoPec, " &
                    "Stock_A.NoPecE, " &
                    "Stock_A.Gather, " &
                    "Stock_A.FileName, " &
                    "Stock_A.GNum, " &
                    "Stock_A.GCode, " &
                    "Stock_A.SGroup , " &
                    "Stock_A.Quality, " &
                    "Stock_A.Mensure, " &
                    "Stock_A.Source, " &
                    "Stock_A.Place, " &
                    "Stock_A.Maker, " &
                    "Stock_A.Color, " &
                    "Stock_A.Origin, " &
                    "Stock_A.Style, " &
                    "Stock_A.Type1, " &
                    "Stock_A.Type2, " &
                    "Stock_A.Serial1, " &
                    "Stock_A.Serial2, " &
                    SN &
                    "Stock_A.NH, " &
                    "Stock_A.VAT, " &
                    "Stock_A.Gift, " &
                    "Stock_A.NumG, " &
                    "Stock_A.CodeG, " &
                    "Stock_A.TypeG1, " &
                    "Stock_A.NumT, " &
                    "Stock_A.TypeG2, " &
                    "Stock_A.Money, " &
                    "Stock_A.RMoney, " &
                    "Stock_A.NoTK, " &
                    "Stock_A.NoTKE, " &
                    PU &
                    PRU &
                    NO &
                    "FROM (Stock_A INNER JOIN Stock_B ON Stock_A.Number = Stock_B.Number) " &
                    "INNER JOIN ACC_Y ON ACC_Y.Money = Stock_A.Money " &
                    "GROUP BY Stock_A.Number, " &
                    "Stock_A.Code, " &
                    "Stock_B.Pay, " &
                    "Stock_A.NameA, " &
                    "Stock_A.NameE, " &
                    "Stock_A.NoPec, " &
                    "Stock_A.NoPecE, " &
                    "Stock_A.Gather, " &
                    "Stock_A.FileName, " &
                    "Stock_A.GNum, " &
                    "Stock_A.GCode, " &
                    "Stock_A.SGroup , " &
                    "Stock_A.Quality, " &
                    "Stock_A.Mensure, " &
                    "Stock_A.Source, " &
                    "Stock_A.Place, " &
                    "Stock_A.Maker, " &
                    "Stock_A.Color, " &
                    "Stock_A.Origin, " &
                    "Stock_A.Style, " &
                    "Stock_A.Type1, " &
                    "Stock_A.Type2, " &
                    "Stock_A.Serial1, " &
                    "Stock_A.Serial2, " &
                    "Stock_A.NumType, " &
                    "Stock_A.DefType, " &
                    "Stock_A.NumLow, " &
                    "Stock_A.NumHigh, " &
                    "Stock_A.NH, " &
                    "Stock_A.VAT, " &
                    "Stock_A.Gift, " &
                    "Stock_A.NumG, " &
                    "Stock_A.CodeG, " &
                    "Stock_A.TypeG1, " &
                    "Stock_A.NumT, " &
                    "Stock_A.TypeG2, " &
                    "Stock_A.Money, " &
                    "Stock_A.RMoney, " &
                    "Stock_A.NoTK, " &
                    "Stock_A.NoTKE, " &
                    PU &
                    PR

        ' Same engine switch as for the tables. There is no type replacement because a view text
        ' declares no column types.
        If DatabaseType = DBType.SqlServer Then
            ' On SQL Server, Stock_A.Number is the primary key, so grouping by it and Stock_B.Pay
            ' gives one row per item and Pay value; the other Stock_A columns are fixed for each
            ' Number and split nothing. Stock_B rows whose Pay is NULL form one group of their
            ' own. If two ACC_Y rows share an item's Money but differ in SolM, the GROUP BY on
            ' ACC_Y.SolM yields two rows, each with the full sums.
            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            ' The Stock_0 text reaches Replace_MySql with its bracketed column list, its Round and
            ' Sum calls and its GROUP BY. MySQL has ROUND and SUM under the same names.
            CreateSQL = Replace_MySql(CreateSQL)
            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Stock_1 also groups by Stock_B.Stock and takes [Stock] from Stock_B, so the sums split
        ' per stock value. For example, Stock_B rows with the same Pay of 5 and 2 in one stock and
        ' 3 in another give two rows, 7 and 3. Stock_0 gives a single row of 10 for the same data.
        CreateSQL = "CREATE VIEW Stock_1 " &
                    "([Number], " &
                    "[Code], " &
                    "[Pay], " &
                    "[NameA], " &
                    "[NameE], " &
                    "[NoPec], " &
                    "[NoPecE], " &
                    "[Gather], " &
                    "[Stock], " &
                    "[GNum], " &
                    "[GCode], " &
                    "SGroup , " &
                    "[Quality], " &
                    "[Mensure], " &
                    "[Source], " &
                    "[Place], " &
                    "[Maker], " &
                    "[Color], " &
                    "[Origin], " &
                    "[Style], " &
                    "[Type1], " &
                    "[Type2], " &
                    "[Serial1], " &
                    "[Serial2], " &
                    "[NumType], " &
                    "[DefType], " &
                    "[NumLow], " &
                    "[NumHigh], " &
                    "[SFNum1], " &
                    "[SFNum2], " &
                    "[SNumIn1], " &
                    "[SNumIn2], " &
                    "[SNumOut1], " &
                    "[SNumOut2], " &
                    "[SNumNow1], " &
                    "[SNumNow2], " &
                    "[SUFNum1], " &
                    "[SUFNum2], " &
                    "[SUNumIn1], " &
                    "[SUNumIn2], " &
                    "[SUNumOut1], " &
                    "[SUNumOut2], " &
                    "[SUNumNow1], " &
                    "[SUNumNow2], " &
                    "[NH], " &
                    "[VAT], " &
                    "[Gift], " &
                    "[NumG], " &
                    "[CodeG], " &
                    "[TypeG1], " &
                    "[NumT], " &
                    "[TypeG2], " &
                    "[Money], " &
                    "[RMoney], " &
                    "[NoTK], " &
                    "[NoTKE], " &
                    "[Pur01], " &
                    "[Pur02], " &
                    "[Pur03], " &
                    "[Pur04], " &
                    "[Pur05], " &
                    "[Pur06], " &
                    "[Pur11], " &
                    "[Pur12], " &
                    "[Pur13], " &
                    "[Pur14], " &
                    "[Pur15], " &
                    "[Pur16], " &
                    "[PurF11], " &
                    "[PurF12], " &
                    "[PurF21], " &
                    "[PurF22], " &
                    "[Sale01], " &
                    "[Sale02], " &
                    "[Sale03], " &
                    "[Sale04], " &
                    "[Sale05], " &
                    "[Sale06], " &
                    "[Sale11], " &
                    "[Sale12], " &
                    "[Sale13], " &
                    "[Sale14], " &
                    "[Sale15], " &
                    "[Sale16], " &
                    "[LSale1], " &
                    "[OSale1], " &
                    "[WSale1], " &
                    "[ASale1], " &
                    "[LSale2], " &
                    "[OSale2], " &
                    "[WSale2], " &
                    "[ASale2], " &
                    "[SRased1], " &
                    "[SRased2], " &
                    "[SSolRet], " &
                    "[Note], " &
                    "[SP], " &
                    "SSelect , " &
                    "[UserName], " &
                    "[LastDate], " &
                    "[SolM]) " &
                    "AS SELECT Stock_A.Number, " &
                    "Stock_A.Code, " &
                    "Stock_B.Pay, " &
                    "Stock_A.NameA, " &
                    "Stock_A.NameE, " &
                    "Stock_A.NoPec, " &
                    "Stock_A.NoPecE, " &
                    "Stock_A.Gather, " &
                    "Stock_B.Stock, " &
                    "Stock_A.GNum, " &
                    "Stock_A.GCode, " &
                    "Stock_A.SGroup , " &
                    "Stock_A.Quality, " &
                    "Stock_A.Mensure, " &
                    "Stock_A.Source, " &
                    "Stock_A.Place, " &
                    "Stock_A.Maker, " &
                    "Stock_A.Color, " &
                    "Stock_A.Origin, " &
                    "Stock_A.Style, " &
                    "Stock_A.Type1, " &
                    "Stock_A.Type2, " &
                    "Stock_A.Serial1, " &
                    "Stock_A.Serial2, " &
                    SN &
                    "Stock_A.NH, " &
                    "Stock_A.VAT, " &
                    "Stock_A.Gift, " &
                    "Stock_A.NumG, " &
                    "Stock_A.CodeG, " &
                    "Stock_A.TypeG1, " &
                    "Stock_A.NumT, " &
                    "Stock_A.TypeG2, " &
                    "Stock_A.Money, " &
                    "Stock_A.RMoney, " &
                    "Stock_A.NoTK, " &
                    "Stock_A.NoTKE, " &
                    PU &
                    PRU &
                    NO &
                    "FROM (Stock_A INNER JOIN Stock_B ON Stock_A.Number = Stock_B.Number) " &
                    "INNER JOIN ACC_Y ON ACC_Y.Money = Stock_A.Money " &
                    "GROUP BY Stock_A.Number, " &
                    "Stock_A.Code, " &
                    "Stock_B.Pay, " &
                    "Stock_A.NameA, " &
                    "Stock_A.NameE, " &
                    "Stock_A.NoPec, " &
                    "Stock_A.NoPecE, " &
                    "Stock_A.Gather, " &
                    "Stock_B.Stock, " &
                    "Stock_A.GNum, " &
                    "Stock_A.GCode, " &
                    "Stock_A.SGroup , " &
                    "Stock_A.Quality, " &
                    "Stock_A.Mensure, " &
                    "Stock_A.Source, " &
                    "Stock_A.Place, " &
                    "Stock_A.Maker, " &
                    "Stock_A.Color, " &
                    "Stock_A.Origin, " &
                    "Stock_A.Style, " &
                    "Stock_A.Type1, " &
                    "Stock_A.Type2, " &
                    "Stock_A.Serial1, " &
                    "Stock_A.Serial2, " &
                    "Stock_A.NumType, " &
                    "Stock_A.DefType, " &
                    "Stock_A.NumLow, " &
                    "Stock_A.NumHigh, " &
                    "Stock_A.NH, " &
                    "Stock_A.VAT, " &
                    "Stock_A.Gift, " &
                    "Stock_A.NumG, " &
                    "Stock_A.CodeG, " &
                    "Stock_A.TypeG1, " &
                    "Stock_A.NumT, " &
                    "Stock_A.TypeG2, " &
                    "Stock_A.Money, " &
                    "Stock_A.RMoney, " &
                    "Stock_A.NoTK, " &
                    "Stock_A.NoTKE, " &
                    PU &
                    PR

        ' Stock_1 gives one row per item for each distinct pair of Stock_B Pay and Stock among its
        ' rows, and NULL counts as one value for each. Its select list has the same column count
        ' and order as Stock_0, so the same parenthesised column list serves both, with [Stock]
        ' now filled from Stock_B.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            ' As for Stock_0, the MySQL text differs from the SQL Server one only by what
            ' Replace_MySql changes.
            CreateSQL = Replace_MySql(CreateSQL)
            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Stock_2 further groups by Stock_B.Mensure and Stock_B.Color and takes both from Stock_B
        ' instead of Stock_A. Its sum columns are written out in full instead of using SN, so any
        ' change to SN has to be copied here by hand.
        CreateSQL = "CREATE VIEW Stock_2 " &
                    "([Number], " &
                    "[Code], " &
                    "[Pay], " &
                    "[NameA], " &
                    "[NameE], " &
                    "[NoPec], " &
                    "[NoPecE], " &
                    "[Gather], " &
                    "[Stock], " &
                    "[GNum], " &
                    "[GCode], " &
                    "SGroup , " &
                    "[Quality], " &
                    "[Mensure], " &
                    "[Source], " &
                    "[Place], " &
                    "[Maker], " &
                    "[Color], " &
                    "[Origin], " &
                    "[Style], " &
                    "[Type1], " &
                    "[Type2], " &
                    "[Serial1], " &
                    "[Serial2], " &
                    "[NumType], " &
                    "[DefType], " &
                    "[NumLow], " &
                    "[NumHigh], " &
                    "[SFNum1], " &
                    "[SFNum2], " &
                    "[SNumIn1], " &
                    "[SNumIn2], " &
                    "[SNumOut1], " &
                    "[SNumOut2], " &
                    "[SNumNow1], " &
                    "[SNumNow2], " &
                    "[SUFNum1], " &
                    "[SUFNum2], " &
                    "[SUNumIn1], " &
                    "[SUNumIn2], " &
                    "[SUNumOut1], " &
                    "[SUNumOut2], " &
                    "[SUNumNow1], " &
                    "[SUNumNow2], " &
                    "[NH], " &
                    "[VAT], " &
                    "[Gift], " &
                    "[NumG], " &
                    "[CodeG], " &
                    "[TypeG1], " &
                    "[NumT], " &
                    "[TypeG2], " &
                    "[Money], " &
                    "[RMoney], " &
                    "[NoTK], " &
                    "[NoTKE], " &
                    "[Pur01], " &
                    "[Pur02], " &
                    "[Pur03], " &
                    "[Pur04], " &
                    "[Pur05], " &
                    "[Pur06], " &
                    "[Pur11], " &
                    "[Pur12], " &
                    "[Pur13], " &
                    "[Pur14], " &
                    "[Pur15], " &
                    "[Pur16], " &
                    "[PurF11], " &
                    "[PurF12], " &
                    "[PurF21], " &
                    "[PurF22], " &
                    "[Sale01], " &
                    "[Sale02], " &
                    "[Sale03], " &
                    "[Sale04], " &
                    "[Sale05], " &
                    "[Sale06], " &
                    "[Sale11], " &
                    "[Sale12], " &
                    "[Sale13], " &
                    "[Sale14], " &
                    "[Sale15], " &
                    "[Sale16], " &
                    "[LSale1], " &
                    "[OSale1], " &
                    "[WSale1], " &
                    "[ASale1], " &
                    "[LSale2], " &
                    "[OSale2], " &
                    "[WSale2], " &
                    "[ASale2], " &
                    "[SRased1], " &
                    "[SRased2], " &
                    "[SSolRet], " &
                    "[Note], " &
                    "[SP], " &
                    "SSelect , " &
                    "[UserName], " &
                    "[LastDate], " &
                    "[SolM]) " &
                    "AS SELECT Stock_A.Number, " &
                    "Stock_A.Code, " &
                    "Stock_B.Pay, " &
                    "Stock_A.NameA, " &
                    "Stock_A.NameE, " &
                    "Stock_A.NoPec, " &
                    "Stock_A.NoPecE, " &
                    "Stock_A.Gather, " &
                    "Stock_B.Stock, " &
                    "Stock_A.GNum, " &
                    "Stock_A.GCode, " &
                    "Stock_A.SGroup , " &
                    "Stock_A.Quality, " &
                    "Stock_B.Mensure, " &
                    "Stock_A.Source, " &
                    "Stock_A.Place, " &
                    "Stock_A.Maker, " &
                    "Stock_B.Color, " &
                    "Stock_A.Origin, " &
                    "Stock_A.Style, " &
                    "Stock_A.Type1, " &
                    "Stock_A.Type2, " &
                    "Stock_A.Serial1, " &
                    "Stock_A.Serial2, " &
                    "Stock_A.NumType, " &
                    "Stock_A.DefType, " &
                    "Stock_A.NumLow, " &
                    "Stock_A.NumHigh, " &
                    "Round(Sum(Stock_B.FNum1), 3), " &
                    "Round(Sum(Stock_B.FNum2), 3), " &
                    "Round(Sum(Stock_B.NumIn1), 3), " &
                    "Round(Sum(Stock_B.NumIn2), 3), " &
                    "Round(Sum(Stock_B.NumOut1), 3), " &
                    "Round(Sum(Stock_B.NumOut2), 3), " &
                    "Round(Sum(Stock_B.NumNow1), 3), " &
                    "Round(Sum(Stock_B.NumNow2), 3), " &
                    "Round(Sum(Stock_B.UFNum1), 3), " &
                    "Round(Sum(Stock_B.UFNum2), 3), " &
                    "Round(Sum(Stock_B.UNumIn1), 3), " &
                    "Round(Sum(Stock_B.UNumIn2), 3), " &
                    "Round(Sum(Stock_B.UNumOut1), 3), " &
                    "Round(Sum(Stock_B.UNumOut2), 3), " &
                    "Round(Sum(Stock_B.UNumNow1), 3), " &
                    "Round(Sum(Stock_B.UNumNow2), 3), " &
                    "Stock_A.NH, " &
                    "Stock_A.VAT, " &
                    "Stock_A.Gift, " &
                    "Stock_A.NumG, " &
                    "Stock_A.CodeG, " &
                    "Stock_A.TypeG1, " &
                    "Stock_A.NumT, " &
                    "Stock_A.TypeG2, " &
                    "Stock_A.Money, " &
                    "Stock_A.RMoney, " &
                    "Stock_A.NoTK, " &
                    "Stock_A.NoTKE, " &
                    PU &
                    PRU &
                    NO &
                    "FROM (Stock_A INNER JOIN Stock_B ON Stock_A.Number = Stock_B.Number) " &
                    "INNER JOIN ACC_Y ON ACC_Y.Money = Stock_A.Money " &
                    "GROUP BY Stock_A.Number, " &
                    "Stock_A.Code, " &
                    "Stock_B.Pay, " &
                    "Stock_A.NameA, " &
                    "Stock_A.NameE, " &
                    "Stock_A.NoPec, " &
                    "Stock_A.NoPecE, " &
                    "Stock_A.Gather, " &
                    "Stock_B.Stock, " &
                    "Stock_A.GNum, " &
                    "Stock_A.GCode, " &
                    "Stock_A.SGroup , " &
                    "Stock_A.Quality, " &
                    "Stock_B.Mensure, " &
                    "Stock_A.Source, " &
                    "Stock_A.Place, " &
                    "Stock_A.Maker, " &
                    "Stock_B.Color, " &
                    "Stock_A.Origin, " &
                    "Stock_A.Style, " &
                    "Stock_A.Type1, " &
                    "Stock_A.Type2, " &
                    "Stock_A.Serial1, " &
                    "Stock_A.Serial2, " &
                    "Stock_A.NumType, " &
                    "Stock_A.DefType, " &
                    "Stock_A.NumLow, " &
                    "Stock_A.NumHigh, " &
                    "Stock_A.NH, " &
                    "Stock_A.VAT, " &
                    "Stock_A.Gift, " &
                    "Stock_A.NumG, " &
                    "Stock_A.CodeG, " &
                    "Stock_A.TypeG1, " &
                    "Stock_A.NumT, " &
                    "Stock_A.TypeG2, " &
                    "Stock_A.Money, " &
                    "Stock_A.RMoney, " &
                    "Stock_A.NoTK, " &
                    "Stock_A.NoTKE, " &
                    PU &
                    PR

        ' Stock_2 gives one row per item for each distinct combination of Stock_B Pay, Stock,
        ' Mensure and Color. For one item, Pay and Stock, rows with NumNow1 4 under Mensure m1 and
        ' 6 under m2 give two rows, 4 and 6, where Stock_1 gives a single row of 10. Stock_A's own
        ' Mensure and Color are neither selected nor grouped here.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            ' Stock_2 still builds its select list from PU, PRU and NO and its GROUP BY from PU
            ' and PR, so changes to those strings reach all three stock views. Only the SN sums
            ' are written out here.
            CreateSQL = Replace_MySql(CreateSQL)
            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Every name in this list is a String.
        Dim str01, str02, str03, str07, str08, str10 As String

        ' These lists are pasted into the view text as raw SQL, so each entry keeps its own single
        ' quotes and each IN list keeps its parentheses. A document type listed in str01 makes
        ' NNoInv -1. That negates QtyIn, QtyOut, SerialIn, SerialOut and GG_Total for every line
        ' of that type.
        str01 = "('مر.مشتريات','مر.مبيعات','مر.مبيعات نقدية', 'مر.إخراج')"
        ' A document type in str02 counts in only when CodeInv is neither 6 nor 7 and TypeE is ''.
        ' str02 has no outbound branch.
        str02 = "('مشتريات','إدخال','إدخال أمانات','أول المدة','مر.مشتريات')"
        ' Types in str03 count in only for lines with TypeE 'X' and Gather true. The same types
        ' count out through str10.
        str03 = "('مبيعات','إخراج','إخراج أمانات','مبيعات نقدية','نقاط البيع','مر.مبيعات','مر.مبيعات نقدية', 'مر.إخراج')"
        ' str07 rows ignore CodeInv. They count in when VAT = 1 and TypeE = '', or when VAT = 0,
        ' TypeE = 'X' and Gather is true. They count out when VAT = 0 and TypeE = '', or when VAT
        ' = 0, TypeE = 'X' and Gather is false. A str07 row with VAT 1 and TypeE 'X', or with any
        ' VAT other than 0 or 1, counts on neither side.
        str07 = "('تجميع','تفكيك')"
        ' str08 is a single quoted value, not a parenthesised list, because every use compares it
        ' with =. Its rows match both the inbound and the outbound filter, with the split decided
        ' by the sign of Qty. A second entry here would need each of those comparisons changed to
        ' IN.
        str08 = "'تصحيح'"
        ' str10 holds exactly the entries of str03. str03 feeds the inbound columns and str10
        ' feeds the outbound ones, so an entry added to only one of them changes only that side.
        str10 = "('مبيعات','إخراج','إخراج أمانات','مبيعات نقدية','نقاط البيع','مر.مبيعات','مر.مبيعات نقدية', 'مر.إخراج')"

        ' Each row is one Stock_G line with its Stock_F header, joined on Number. The last seven
        ' columns are computed. NNoInv is the sign applied to quantities and totals: it is -1 when
        ' NoInv is in str01, or when NoInv is str08 and Qty is negative, and 1 otherwise. GG_Total
        ' is Total × NNoInv, so a total of 250 on a str01 document shows as -250. QtyIn and
        ' SerialIn share one row filter, and QtyOut and SerialOut share another. A row that
        ' matches no branch gets 0.
        CreateSQL = "CREATE VIEW Stock_F_G " &
                    "([Number], " &
                    "[Date], " &
                    "[NumB], " &
                    "[NumInv], " &
                    "[NumOrder], " &
                    "[NumRec], " &
                    "[CodeInv], " &
                    "[NoInv], " &
                    "[NoInvE], " &
                    "[Total], " &
                    "[SolNet], " &
                    "[SolH], " &
                    "[SolOther], " &
                    "SolD, " &
                    "SolPay, " &
                    "SolRet, " &
                    "MVAT, " &
                    "[Discount], " &
                    "[Money], " &
                    "[RMoney], " &
                    "[SolM], " &
                    "[NumCode], " &
                    "[Code], " &
                    "[Name], " &
                    "[NCustomer], " &
                    "[CCode], " &
                    "[Customer], " &
                    "[TSale], " &
                    "[TSaleE], " &
                    "[TPay], " &
                    "[TPayE], " &
                    "[PayTime], " &
                    "[Note], " &
                    "[SalesMan], " &
                    "[SP], " &
                    "[Audit], " &
                    "[Send], " &
                    "[SSend], " &
                    "[SSendE], " &
                    "[Pay], " &
                    "[PayE], " &
                    "[Payment], " &
                    "[CPay], " &
                    "[FPay], " &
                    "[UserName], " &
                    "[LastDate], " &
                    "[G_Number], " &
                    "[Num], " &
                    "[Stock], " &
                    "SGroup , " &
                    "[G_NumCode], " &
                    "[G_Code], " &
                    "[G_Name], " &
                    "[Serial], " &
                    "[BarCode], " &
                    "[G_Note], " &
                    "[Mensure], " &
                    "[Color], " &
                    "[Date1], " &
                    "[Date2], " &
                    "[Type], " &
                    "[TypeE], " &
                    "[G_Discount], " &
                    "[VAT], " &
                    "[Qty], " &
                    "[UPrice], " &
                    "G_Total, " &
                    "TVAT, " &
                    "G_SolRet, " &
                    "Gather, " &
                    "NNoInv, " &
                    "[QtyIn], " &
                    "[QtyOut], " &
                    "[SerialIn], " &
                    "[SerialOut], " &
                    "G_VAT, " &
                    "GG_Total) AS Select Stock_F.Number, " &
                    "Stock_F.Date, " &
                    "Stock_F.NumB, " &
                    "Stock_F.NumInv, " &
                    "Stock_F.NumOrder, " &
                    "Stock_F.NumRec, " &
                    "Stock_F.CodeInv, " &
                    "Stock_F.NoInv, " &
                    "Stock_F.NoInvE, " &
                    "Stock_F.Total, " &
                    "Stock_F.SolNet, " &
                    "Stock_F.SolH, " &
                    "Stock_F.SolOther, " &
                    "Stock_F.SolD, " &
                    "Stock_F.SolPay, " &
                    "Stock_F.SolRet, " &
                    "Stock_F.MVAT, " &
                    "Stock_F.Discount, " &
                    "Stock_F.Money, " &
                    "Stock_F.RMoney, " &
                    "Stock_F.SolM, " &
                    "Stock_F.NumCode, " &
                    "Stock_F.Code, " &
                    "Stock_F.Name, " &
                    "Stock_F.NCustomer, " &
                    "Stock_F.CCode, " &
                    "Stock_F.Customer, " &
                    "Stock_F.TSale, " &
                    "Stock_F.TSaleE, " &
                    "Stock_F.TPay, " &
                    "Stock_F.TPayE, " &
                    "Stock_F.PayTime, " &
                    "Stock_F.Note, " &
                    "Stock_F.SalesMan, " &
                    "Stock_F.SP, " &
                    "Stock_F.Audit, " &
                    "Stock_F.Send, " &
                    "Stock_F.SSend, " &
                    "Stock_F.SSendE, " &
                    "Stock_F.Pay, " &
                    "Stock_F.PayE, " &
                    "Stock_F.Payment, " &
                    "Stock_F.CPay, " &
                    "Stock_F.FPay, " &
                    "Stock_F.UserName, " &
                    "Stock_F.LastDate, " &
                    "Stock_G.Number, " &
                    "Stock_G.Num, " &
                    "Stock_G.Stock, " &
                    "Stock_G.SGroup, " &
                    "Stock_G.NumCode, " &
                    "Stock_G.Code, " &
                    "Stock_G.Name, " &
                    "Stock_G.Serial, " &
                    "Stock_G.BarCode, " &
                    "Stock_G.Note, " &
                    "Stock_G.Mensure, " &
                    "Stock_G.Color, " &
                    "Stock_G.Date1, " &
                    "Stock_G.Date2, " &
                    "Stock_G.Type, " &
                    "Stock_G.TypeE, " &
                    "Stock_G.Discount, " &
                    "Stock_G.VAT, " &
                    "Stock_G.Qty, " &
                    "Stock_G.UPrice, " &
                    "Stock_G.Total, " &
                    "Stock_G.TVAT, " &
                    "Stock_G.SolRet, " &
                    "Stock_G.Gather, " &
                    "CASE WHEN Stock_F.NoInv IN " & str01 & " Or " &
                                "(Stock_F.NoInv = " & str08 & " AND Stock_G.Qty < 0) " &
                                "THEN -1 ELSE 1 END, " &
                    "CASE WHEN (Stock_F.NoInv IN " & str02 & " And (Stock_F.CodeInv <> 6 And Stock_F.CodeInv <> 7 And Stock_G.TypeE = '')) Or " &
                               "(Stock_F.NoInv IN " & str03 & " And (Stock_F.CodeInv <> 6 And Stock_F.CodeInv <> 7 And Stock_G.TypeE = 'X' And Stock_G.Gather = 'True')) Or " &
                               "(Stock_F.NoInv IN " & str07 & " And (Stock_G.VAT = 1 And Stock_G.TypeE = '')) Or " &
                               "(Stock_F.NoInv IN " & str07 & " And (Stock_G.VAT = 0 And Stock_G.TypeE = 'X' And Stock_G.Gather = 'True')) Or " &
                               "((Stock_F.NoInv = " & str08 & ") Or (Stock_F.CodeInv = 7 And Stock_G.TypeE = 'X')) " &
                                "THEN Stock_G.Qty * CASE WHEN Stock_F.NoInv IN " & str01 & " Or " &
                                "(Stock_F.NoInv = " & str08 & " AND Stock_G.Qty < 0) " &
                                "THEN -1 ELSE 1 END * " &
                                "CASE WHEN Stock_F.NoInv = " & str08 & " AND Stock_G.Qty < 0 " &
                                "THEN Stock_G.TVAT ELSE 1 END " &
                                "ELSE 0 END, " &
                    "CASE WHEN (Stock_F.NoInv IN " & str10 & " And (Stock_F.CodeInv <> 6 And Stock_F.CodeInv <> 7 And Stock_G.TypeE = '')) Or " &
                                "(Stock_F.NoInv IN " & str10 & " And (Stock_F.CodeInv <> 6 And Stock_F.CodeInv <> 7 And Stock_G.TypeE = 'X' And Stock_G.Gather = 'False')) Or " &
                                "(Stock_F.NoInv IN " & str07 & " And (Stock_G.VAT = 0 And Stock_G.TypeE = '')) Or " &
                                "(Stock_F.NoInv IN " & str07 & " And (Stock_G.VAT = 0 And Stock_G.TypeE = 'X' And Stock_G.Gather = 'False')) Or " &
                                "( (Stock_F.NoInv = " & str08 & ") Or (Stock_F.CodeInv = 7 And Stock_G.TypeE = '')) " &
                                "THEN Stock_G.Qty * CASE WHEN Stock_F.NoInv IN " & str01 & " Or " &
                                "(Stock_F.NoInv = " & str08 & " AND Stock_G.Qty < 0) " &
                                "THEN -1 ELSE 1 END * " &
                                "CASE WHEN Stock_F.NoInv = " & str08 & " AND Stock_G.Qty > 0 " &
                                "THEN Stock_G.TVAT ELSE 1 END " &
                                "ELSE 0 END, " &
                    "CASE WHEN (Stock_F.NoInv IN " & str02 & " And (Stock_F.CodeInv <> 6 And Stock_F.CodeInv <> 7 And Stock_G.TypeE = '')) Or " &
                                "(Stock_F.NoInv IN " & str03 & " And (Stock_F.CodeInv <> 6 And Stock_F.CodeInv <> 7 And Stock_G.TypeE = 'X' And Stock_G.Gather = 'True')) Or " &
                                "(Stock_F.NoInv IN " & str07 & " And (Stock_G.VAT = 1 And Stock_G.TypeE = '')) Or " &
                                "(Stock_F.NoInv IN " & str07 & " And (Stock_G.VAT = 0 And Stock_G.TypeE = 'X' And Stock_G.Gather = 'True')) Or " &
                                "((Stock_F.NoInv = " & str08 & ") Or (Stock_F.CodeInv = 7 And Stock_G.TypeE = 'X')) " &
                                "THEN (CASE WHEN Isnumeric(Stock_G.Serial) = 1 " &
                                "THEN CAST(Stock_G.Serial AS float) ELSE 0 END) * " &
                                "CASE WHEN Stock_F.NoInv IN " & str01 & " Or " &
                                "(Stock_F.NoInv = " & str08 & " AND Stock_G.Qty < 0) " &
                                "THEN -1 ELSE 1 END * " &
                                "CASE WHEN Stock_F.NoInv = " & str08 & " AND Stock_G.Qty < 0 " &
                                "THEN Stock_G.TVAT ELSE 1 END " &
                                "ELSE 0 END, " &
                    "CASE WHEN (Stock_F.NoInv IN " & str10 & " And (Stock_F.CodeInv <> 6 And Stock_F.CodeInv <> 7 And Stock_G.TypeE = '')) Or " &
                                "(Stock_F.NoInv IN " & str10 & " And (Stock_F.CodeInv <> 6 And Stock_F.CodeInv <> 7 And Stock_G.TypeE = 'X' And Stock_G.Gather = 'False')) Or " &
                                "(Stock_F.NoInv IN " & str07 & " And (Stock_G.VAT = 0 And Stock_G.TypeE = '')) Or " &
                                "(Stock_F.NoInv IN  " & str07 & " And (Stock_G.VAT = 0 And Stock_G.TypeE = 'X' And Stock_G.Gather = 'False')) Or " &
                                "(( Stock_F.NoInv = " & str08 & " ) Or (Stock_F.CodeInv = 7 And Stock_G.TypeE = '')) " &
                                "THEN (CASE WHEN Isnumeric(Stock_G.Serial) = 1 " &
                                "THEN CAST(Stock_G.Serial AS float) ELSE 0 END) * " &
                                "CASE  WHEN Stock_F.NoInv  IN  " & str01 & "  Or ( Stock_F.NoInv = " & str08 & " AND Stock_G.Qty < 0) " &
                                "THEN -1 ELSE 1 END * " &
                                "CASE WHEN Stock_F.NoInv = " & str08 & " AND Stock_G.Qty > 0 " &
                                "THEN Stock_G.TVAT ELSE 1 END " &
                                "ELSE 0 END, " &
                    "CASE WHEN Stock_F.CodeInv <> 6 And Stock_F.CodeInv <> 7 " &
                                "THEN Stock_G.VAT ELSE 0 END, " &
                    "Stock_G.Total * CASE WHEN Stock_F.NoInv IN " & str01 & " Or " &
                                "( Stock_F.NoInv = " & str08 & " AND Stock_G.Qty < 0) " &
                                "THEN -1 ELSE 1 END " &
                    "FROM Stock_F INNER JOIN Stock_G " &
                    "ON Stock_F.Number = Stock_G.Number"

        ' Traces for a line whose NoInv is in str02 but not str01, with CodeInv 1 and TypeE '':
        ' Qty 5 gives QtyIn 5 and QtyOut 0. For a str03 line with TypeE '', Qty 5 gives QtyOut 5.
        ' With TypeE 'X', Qty 5 gives QtyIn 5 if Gather is true and QtyOut 5 if it is false. The
        ' first entry of str01 is also the last of str02, so such a line gets QtyIn -5 from Qty 5.
        ' The last three entries of str03 and str10 are also in str01, so their QtyOut comes out
        ' negated too.
        If DatabaseType = DBType.SqlServer Then
            ' A str08 line matches both filters, and TVAT decides the rest. With Qty -4 and TVAT
            ' 0, QtyIn is -4 × -1 × 0 = 0 and QtyOut is -4 × -1 × 1 = 4. With Qty 4 and TVAT 0,
            ' QtyIn is 4 × 1 × 1 = 4 and QtyOut is 4 × 1 × 0 = 0. A CodeInv 7 line counts in with
            ' TypeE 'X' and out with TypeE '', whatever its NoInv. A CodeInv 6 line counts only
            ' through the str07 and str08 branches.
            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            ' NULLs fall to the ELSE branches. A NULL NoInv matches no IN or =, so NNoInv is 1. A
            ' NULL CodeInv fails every <> test, so G_VAT is 0 and the str02, str03 and str10
            ' branches are false. A NULL TypeE equals neither '' nor 'X', so only a str08 line
            ' still counts. On SQL Server, Gather = 'True' converts the text to bit 1, and =
            ' ignores trailing spaces, so a TypeE of one space matches ''.
            GSQLCmd.ExecuteNonQuery()
        Else
            ' Replace_MySql runs first, and the two Replace calls after it must find their text in
            ' what it returns.
            CreateSQL = Replace_MySql(CreateSQL)
            ' On MySQL the numeric test becomes a non-empty test, because MySQL has no ISNUMERIC.
            ' Replace is case-sensitive and replaces every occurrence, so it catches both Serial
            ' columns only while both spell "Isnumeric(Stock_G.Serial) = 1" exactly. A changed
            ' spelling leaves ISNUMERIC in the text, and the view is not created.
            CreateSQL = Replace(CreateSQL, "Isnumeric(Stock_G.Serial) = 1", "Stock_G.Serial <> ''")
            ' DECIMAL(12, 2) keeps two decimals and up to ten integer digits. A Serial of '3.456'
            ' becomes 3.46 on MySQL but stays 3.456 as a SQL Server float.
            CreateSQL = Replace(CreateSQL, "CAST(Stock_G.Serial AS float)", "CAST(Stock_G.Serial AS DECIMAL(12, 2))")
            ' A Serial of '' gives 0 on both engines: ISNUMERIC('') is 0 on SQL Server, and the <>
            ' '' test fails on MySQL. A Serial of '12' gives 12 on both.
            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

        ' Joins each Stock_M line to its Stock_L header on Number, so a header without lines is
        ' absent. Stock_M columns that share a name with a Stock_L column get an M_ prefix.
        CreateSQL = "CREATE VIEW Stock_L_M " &
                    "([Number], " &
                    "[Date], " &
                    "[NumB], " &
                    "[NumInv], " &
                    "[NumRec], " &
                    "[NoInv], " &
                    "[NoInvE], " &
                    "[Total], " &
                    "[SolNet], " &
                    "[SolH], " &
                    "[SolD], " &
                    "[Discount], " &
                    "[Money], " &
                    "[RMoney], " &
                    "[SolM], " &
                    "[NumCode], " &
                    "[Code], " &
                    "[Name], " &
                    "[NCustomer], " &
                    "[CCode], " &
                    "[Customer], " &
                    "[Note], " &
                    "[SalesMan], " &
                    "[Audit], " &
                    "[SP], " &
                    "[Send], " &
                    "[SSend], " &
                    "[SSendE], " &
                    "[UserName], " &
                    "[LastDate], " &
                    "[M_Number], " &
                    "[Num], " &
                    "[M_Name], " &
                    "[Qty], " &
                    "[UPrice], " &
                    "[M_Total], " &
                    "[M_Note]) " &
                    "AS SELECT Stock_L.Number, " &
                    "Stock_L.Date, " &
                    "Stock_L.NumB, " &
                    "Stock_L.NumInv, " &
                    "Stock_L.NumRec, " &
                    "Stock_L.NoInv, " &
                    "Stock_L.NoInvE, " &
                    "Stock_L.Total, " &
                    "Stock_L.SolNet, " &
                    "Stock_L.SolH, " &
                    "Stock_L.SolD, " &
                    "Stock_L.Discount, " &
                    "Stock_L.Money, " &
                    "Stock_L.RMoney, " &
                    "Stock_L.SolM, " &
                    "Stock_L.NumCode, " &
                    "Stock_L.Code, " &
                    "Stock_L.Name, " &
                    "Stock_L.NCustomer, " &
                    "Stock_L.CCode, " &
                    "Stock_L.Customer, " &
                    "Stock_L.Note, " &
                    "Stock_L.SalesMan, " &
                    "Stock_L.Audit, " &
                    "Stock_L.SP, " &
                    "Stock_L.Send, " &
                    "Stock_L.SSend, " &
                    "Stock_L.SSendE, " &
                    "Stock_L.UserName, " &
                    "Stock_L.LastDate, " &
                    "Stock_M.Number, " &
                    "Stock_M.Num, " &
                    "Stock_M.Name, " &
                    "Stock_M.Qty, " &
                    "Stock_M.UPrice, " &
                    "Stock_M.Total, " &
                    "Stock_M.Note " &
                    "FROM Stock_L INNER JOIN Stock_M ON Stock_L.Number = Stock_M.Number;"

        ' The join requires equal Numbers, so M_Number repeats Number in every row. The header
        ' columns repeat on each line: a Stock_L header with Total 500 and two Stock_M lines
        ' appears twice, and summing Total over the view gives 1000. This is the only view text
        ' that ends in ';'. Both engines accept a trailing semicolon on a single statement.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand(CreateSQL, GSQLConnection)
            GSQLCmd.ExecuteNonQuery()
        Else
            CreateSQL = Replace_MySql(CreateSQL)
            MySQLCmd = New MySqlCommand(CreateSQL, MySQLConnection)
            MySQLCmd.ExecuteNonQuery()
        End If

    End Sub

    ''' <summary>
    ''' Creates one report table named TableName on dbTemp, in one of six layouts chosen by A. An A
    ''' outside 1 to 6 creates nothing. Nothing is dropped first, so if the name is taken the
    ''' Execute fails, the error is skipped, and the old table stays with its rows and columns.
    ''' </summary>
    Public Sub Create_Tables(ByVal TableName As String, ByVal A As Byte)

        ' A failed Execute is skipped silently, and the caller cannot tell whether the table now
        ' exists.
        On Error Resume Next

        ' A is a Byte, so it can only be 0 to 255. A value of 0 or 7 to 255 matches no Case,
        ' nothing runs, and gStr keeps whatever text it held before the call. gStr is not declared
        ' in this procedure, so the text built here also stays in it after the call.
        Select Case A
            ' Layout 1 uses int for Number and NumInv, so a value above 2,147,483,647 from the
            ' bigint columns of the company tables does not fit. CodeA is 9 wide and CCode 20, the
            ' widths of ACC_A.Code and ACC_B.Code. The text uses square brackets, nvarchar and
            ' smalldatetime, so dbTemp must run on an engine that accepts that dialect.
            Case 1
                ' Layout 1 keeps quantities in separate QtyIn and QtyOut columns, named like the
                ' computed columns of Stock_F_G. Date, Date1 and Date2 are smalldatetime.
                gStr = "CREATE TABLE [" & TableName & "] " &
                       "(" &
                       "[Number] int NULL, " &
                       "[NumInv] int NULL, " &
                       "[RecInv] nvarchar (15) NULL, " &
                       "[CodeInv] tinyint NULL, " &
                       "[NoInv] nvarchar (30) NULL, " &
                       "[Date] smalldatetime NULL, " &
                       "[Money] nvarchar (25) NULL, " &
                       "[RMoney] nvarchar (10) NULL, " &
                       "[SolM] float NULL, " &
                       "[CodeA] nvarchar (9) NULL, " &
                       "[NameA] nvarchar (50) NULL, " &
                       "[CCode] nvarchar (20) NULL, " &
                       "[Customer] nvarchar (255) NULL, " &
                       "[SalesMan] nvarchar (50) NULL, " &
                       "[Pay] nvarchar (10) NULL, " &
                       "[NoteA] nvarchar (255) NULL, " &
                       "[Stock] nvarchar (50) NULL, " &
                       "[SGroup] nvarchar (50) NULL, " &
                       "[NumCodeI] int NULL, " &
                       "[CodeI] nvarchar (20) NULL, " &
                       "[NameI] nvarchar (50) NULL, " &
                       "[Type] nvarchar (10) NULL, " &
                       "[Serial] nvarchar (30) NULL, " &
                       "[Note] nvarchar (50) NULL, " &
                       "[Mensure] nvarchar (50) NULL, " &
                       "[Color] nvarchar (50) NULL, " &
                       "[Discount] float NULL, " &
                       "[VAT] float NULL, " &
                       "[QtyIn] float NULL, " &
                       "[QtyOut] float NULL, " &
                       "[UPrice] float NULL, " &
                       "[Total] float NULL, " &
                       "[SolRet] float NULL, " &
                       "[SSend] nvarchar (8) NULL, " &
                       "[Date1] smalldatetime NULL, " &
                       "[Date2] smalldatetime NULL, " &
                       "[Rased1] float NULL, " &
                       "[Rased2] float NULL" &
                       ")"
                ' The text goes to dbTemp exactly as written. It never passes through
                ' Replace_MySql or the bit replacement, whatever DatabaseType is.
                dbTemp.Execute(gStr)

            ' Code here is a tinyint, like ACC_D.Code. NumCodeA, NCustomer and NumDoc are ints.
            ' CodeI and NameI are 50 and 75 wide, against 20 and 50 in layout 1, and Note is 80
            ' against 50. Cheque is 255-wide text, with its amount kept in the float ChequeV.
            Case 2
                ' Detail, IsView and IsInvoice are NOT NULL bits with no default, so every insert
                ' into this layout must set all three. Date1 and Date2 are 10-wide text here,
                ' unlike the smalldatetime Date1 and Date2 of layout 1.
                gStr = "CREATE TABLE [" & TableName & "] " &
                       "(" &
                       "[Number] int NULL, " &
                       "[NumRec] int NULL, " &
                       "[NumInv] int NULL, " &
                       "[RecInv] nvarchar (15) NULL, " &
                       "[NoInv] nvarchar (30) NULL, " &
                       "[Code] tinyint NULL, " &
                       "[Date] smalldatetime NULL, " &
                       "[Maden] float NULL, " &
                       "[Daen] float NULL, " &
                       "[Rased] float NULL, " &
                       "[SRased] nvarchar (6) NULL, " &
                       "[Money] nvarchar (25) NULL, " &
                       "[RMoney] nvarchar (10) NULL, " &
                       "[SolM] float NULL, " &
                       "[NumCodeA] int NULL, " &
                       "[CodeA] nvarchar (9) NULL, " &
                       "[NameA] nvarchar (50) NULL, " &
                       "[NoteA] nvarchar (255) NULL, " &
                       "[NCustomer] int NULL, " &
                       "[CCode] nvarchar (20) NULL, " &
                       "[Customer] nvarchar (255) NULL, " &
                       "[SalesMan] nvarchar (50) NULL, " &
                       "[Pay] nvarchar (10) NULL, " &
                       "[Detail] bit Not NULL, " &
                       "[Stock] nvarchar (50) NULL, " &
                       "[SGroup] nvarchar (50) NULL, " &
                       "[NumCodeI] int NULL, " &
                       "[CodeI] nvarchar (50) NULL, " &
                       "[NameI] nvarchar (75) NULL, " &
                       "[Type] nvarchar (10) NULL, " &
                       "[Serial] nvarchar (30) NULL, " &
                       "[Note] nvarchar (80) NULL, " &
                       "[Mensure] nvarchar (50) NULL, " &
                       "[Color] nvarchar (50) NULL, " &
                       "[Discount] float NULL, " &
                       "[VAT] float NULL, " &
                       "[Qty] float NULL, " &
                       "[UPrice] float NULL, " &
                       "[Total] float NULL, " &
                       "[SSend] nvarchar (8) NULL, " &
                       "[Date1] nvarchar (10) NULL, " &
                       "[Date2] nvarchar (10) NULL, " &
                       "[TDate] nvarchar (20) NULL, " &
                       "[Cheque] nvarchar (255) NULL, " &
                       "[ChequeV] float NULL, " &
                       "[SNumInv] nvarchar (25) NULL, " &
                       "[SNumDoc] nvarchar (15) NULL, " &
                       "[NumDoc] int NULL, " &
                       "[IsView] bit Not NULL, " &
                       "[IsInvoice] bit Not NULL" &
                       ")"
                ' Layout 2 writes "bit Not NULL" where the company tables write "bit NOT NULL".
                ' SQL keywords ignore case, so both declare NOT NULL, but a case-sensitive text
                ' search such as the "bit NOT" Replace finds only the second spelling.
                dbTemp.Execute(gStr)

            ' As in every layout here, Number is an int. Code and CodeR are 9 wide, like
            ' ACC_A.Code and ACC_A.CodeR, and Maden, Daen, RMaden and RDaen are floats.
            Case 3
                ' Layouts 3, 4 and 6 share these columns: 4 adds NameKh after CodeR, and 6 adds
                ' Moving at the end. NoName is a NOT NULL bit, so every insert must give it.
                gStr = "CREATE TABLE [" & TableName & "] " &
                       "(" &
                       "[Number] int NULL, " &
                       "[Code] nvarchar (9) NULL, " &
                       "[Name] nvarchar (50) NULL, " &
                       "[CodeR] nvarchar (9) NULL, " &
                       "[NoName] bit NOT NULL, " &
                       "[Maden] float NULL, " &
                       "[Daen] float NULL, " &
                       "[RMaden] float NULL, " &
                       "[RDaen] float NULL, " &
                       "[Money] nvarchar (25) NULL, " &
                       "[RMoney] nvarchar (10) NULL, " &
                       "[SolM] float NULL" &
                       ")"
                dbTemp.Execute(gStr)

            ' NameKh takes the 20-character width of ACC_A.NameKh.
            Case 4
                gStr = "CREATE TABLE [" & TableName & "] " &
                       "(" &
                       "[Number] int NULL, " &
                       "[Code] nvarchar (9) NULL, " &
                       "[Name] nvarchar (50) NULL, " &
                       "[CodeR] nvarchar (9) NULL, " &
                       "[NameKh] nvarchar (20) NULL, " &
                       "[NoName] bit NOT NULL, " &
                       "[Maden] float NULL, " &
                       "[Daen] float NULL, " &
                       "[RMaden] float NULL, " &
                       "[RDaen] float NULL, " &
                       "[Money] nvarchar (25) NULL, " &
                       "[RMoney] nvarchar (10) NULL, " &
                       "[SolM] float NULL" &
                       ")"
                dbTemp.Execute(gStr)

            ' With Number, Code, Name, CodeR and NoName before the amounts and Money, RMoney and
            ' SolM after them, layout 5 has 60 columns, the most of the six layouts.
            Case 5
                ' Layout 5 repeats Maden, Daen, RMaden and RDaen once unnumbered and then numbered
                ' 1 to 12, giving 52 amount columns in all.
                gStr = "CREATE TABLE [" & TableName & "] " &
                       "(" &
                       "[Number] int NULL, " &
                       "[Code] nvarchar (9) NULL, " &
                       "[Name] nvarchar (50) NULL, " &
                       "[CodeR] nvarchar (9) NULL, " &
                       "[NoName] bit NOT NULL, " &
                       "[Maden] float NULL, " &
                       "[Daen] float NULL, " &
                       "[RMaden] float NULL, " &
                       "[RDaen] float NULL, " &
                       "[Maden1] float NULL, " &
                       "[Daen1] float NULL, " &
                       "[RMaden1] float NULL, " &
                       "[RDaen1] float NULL, " &
                       "[Maden2] float NULL, " &
                       "[Daen2] float NULL, " &
                       "[RMaden2] float NULL, " &
                       "[RDaen2] float NULL, " &
                       "[Maden3] float NULL, " &
                       "[Daen3] float NULL, " &
                       "[RMaden3] float NULL, " &
                       "[RDaen3] float NULL, " &
                       "[Maden4] float NULL, " &
                       "[Daen4] float NULL, " &
                       "[RMaden4] float NULL, " &
                       "[RDaen4] float NULL, " &
                       "[Maden5] float NULL, " &
                       "[Daen5] float NULL, " &
                       "[RMaden5] float NULL, " &
                       "[RDaen5] float NULL, " &
                       "[Maden6] float NULL, " &
                       "[Daen6] float NULL, " &
                       "[RMaden6] float NULL, " &
                       "[RDaen6] float NULL, " &
                       "[Maden7] float NULL, " &
                       "[Daen7] float NULL, " &
                       "[RMaden7] float NULL, " &
                       "[RDaen7] float NULL, " &
                       "[Maden8] float NULL, " &
                       "[Daen8] float NULL, " &
                       "[RMaden8] float NULL, " &
                       "[RDaen8] float NULL, " &
                       "[Maden9] float NULL, " &
                       "[Daen9] float NULL, " &
                       "[RMaden9] float NULL, " &
                       "[RDaen9] float NULL, " &
                       "[Maden10] float NULL, " &
                       "[Daen10] float NULL, " &
                       "[RMaden10] float NULL, " &
                       "[RDaen10] float NULL, " &
                       "[Maden11] float NULL, " &
                       "[Daen11] float NULL, " &
                       "[RMaden11] float NULL, " &
                       "[RDaen11] float NULL, " &
                       "[Maden12] float NULL, " &
                       "[Daen12] float NULL, " &
                       "[RMaden12] float NULL, " &
                       "[RDaen12] float NULL, " &
                       "[Money] nvarchar (25) NULL, " &
                       "[RMoney] nvarchar (10) NULL, " &
                       "[SolM] float NULL" &
                       ")"
                dbTemp.Execute(gStr)

            ' Apart from the int Moving at the end, layout 6's twelve columns match layout 3 in
            ' name, type and order.
            Case 6
                gStr = "CREATE TABLE [" & TableName & "] " &
                       "(" &
                       "[Number] int NULL, " &
                       "[Code] nvarchar (9) NULL, " &
                       "[Name] nvarchar (50) NULL, " &
                       "[CodeR] nvarchar (9) NULL, " &
                       "[NoName] bit NOT NULL, " &
                       "[Maden] float NULL, " &
                       "[Daen] float NULL, " &
                       "[RMaden] float NULL, " &
                       "[RDaen] float NULL, " &
                       "[Money] nvarchar (25) NULL, " &
                       "[RMoney] nvarchar (10) NULL, " &
                       "[SolM] float NULL, " &
                       "[Moving] int NULL" &
                       ")"
                dbTemp.Execute(gStr)
        End Select

    End Sub

    ''' <summary>
    ''' Adds an empty row to [Temp] in dbTemp and returns that row's Number as text. Each call
    ''' leaves one more row in [Temp], and nothing here deletes it.
    ''' </summary>
    Function Get_TableName() As String

        ' If any step fails, the rest still run. When the field read fails, the function returns
        ' Nothing, the default of a String result that was never assigned.
        On Error Resume Next

        ' Rec is an ADODB Recordset local to this call. Because it is declared As New, the object
        ' exists before Open_Rec receives it, and the last step closes it.
        Dim Rec As New Recordset

        ' Open_Rec is given dbTemp, the recordset and the query. For the AddNew below to work, the
        ' recordset it opens must allow new rows. The query has no WHERE, so it spans every row of
        ' [Temp], and [Temp] grows by one row per call.
        Open_Rec(dbTemp, Rec, "Select * From [Temp]")
        ' AddNew followed by Update saves a row with no values set, so every column of [Temp]
        ' other than the one that fills itself must accept a missing value.
        Rec.AddNew()
        ' Update saves the pending row to [Temp] in dbTemp, and until then it exists only in the
        ' recordset. If the row's Number comes back NULL, converting DBNull to the String result
        ' raises an error, the error is skipped, and the function returns Nothing.
        Rec.Update()
        ' The value is read from whatever row MoveLast reaches. The query has no ORDER BY, so that
        ' is the new row only while new rows come last.
        Rec.MoveLast()

        ' The field value is converted to String on return, so a Number of 42 gives "42".
        Get_TableName = Rec.Fields("Number").Value

        ' Close is reached on every path because On Error Resume Next lets execution fall through.
        ' If Open_Rec failed and Rec was never opened, Close raises an error of its own, which is
        ' skipped in the same way.
        Rec.Close()
    End Function

End Module
