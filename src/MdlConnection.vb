Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

''' <summary>
''' The data layer every form calls: the open database (SQL Server, Access or MySQL, chosen by
''' DatabaseType), its commands and readers, the signed-in user's rights and settings, and the
''' program's own settings file DataBase.Mdb beside the exe.
''' </summary>
Public Module MdlConnection

    Public Enum DBType As Byte
        SqlServer = 0
        Access = 1
        MySQL = 2
    End Enum

    Public DatabaseType As DBType
    ' DataName is the open database: its name on a server, or its file for Access. NameData is
    ' what the status bar and the title show of it.
    Public DataName As String = ""
    Public NameData As String = ""
    Public SrvrConnectionString As String = ""
    Public xLang As Byte = 0
    Public STitle As String = ""
    Public LMessage(100) As String

    ' The open database, one connection, command and reader for each back end.
    Public GSQLConnection As New SqlConnection
    Public GSQLCmd As SqlCommand
    Public GDR As SqlDataReader
    Public AccessConnection As New OleDbConnection
    Public AccessCmd As OleDbCommand
    Public AccessDR As OleDbDataReader
    Public MySQLConnection As New MySqlConnection
    Public MySQLCmd As MySqlCommand
    Public MyDR As MySqlDataReader

    ' An earlier year's database on the same server, opened by OldGeneralConnection.
    Public OldGSQLConnection As New SqlConnection
    Public OldGSQLCmd As SqlCommand
    Public OldGDR As SqlDataReader
    Public OldAccessConnection As New OleDbConnection
    Public OldAccessCmd As OleDbCommand
    Public OldAccessDR As OleDbDataReader
    Public OldMySQLConnection As New MySqlConnection
    Public OldMySQLCmd As MySqlCommand
    Public OldMyDR As MySqlDataReader

    ' An external database for import and export, opened by the import and export forms.
    Public tDatabaseType As Byte
    Public tGSQLConnection As New SqlConnection
    Public tAccessConnection As New OleDbConnection
    Public tMySQLConnection As New MySqlConnection
    Public tSQLiteConnection As New System.Data.SQLite.SQLiteConnection

    ' The program's settings file DataBase.Mdb, opened by Open_DatabaseAccess.
    Public Cn As New OleDbConnection
    Public Cmd As New OleDbCommand
    Public DR As OleDbDataReader

    ' The staging files of the reports.
    Public dbTemp As New ADODB.Connection
    Public ReportCon As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
    Public TempCon As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
    Public DataReportAdapter As OleDbDataAdapter
    Public DataReportSet As New DataSet

    ' Date formats of the dates the forms write into SQL (S_Date) and read back, filter by and
    ' show (R_Date); all three back ends take a date written year first.
    Public S_Date As String = "yyyy/MM/dd"
    Public R_Date As String = "yyyy/MM/dd"

    ' The signed-in user: Users (rights U1 to U169, Code as 0), Emp_Users (U1 to U100) and
    ' Constants (Check0 to Check39) rows of the same Number.
    Public Users_Number As Integer
    Public Users_UserName As String = ""
    Public Users_CheckL(169) As Boolean
    Public Users_EmpChk(100) As Boolean
    Public Users_Check(39) As Boolean
    Public SSP(20) As String

    ' The user's settings from Constants and Others.
    Public Users_Stock, Users_Group, Users_Kind, Users_Money, Users_RmzMoney As String
    Public Users_SalePrice, Users_SalePriceE, Users_PurPrice, Users_PurPriceE As String
    Public Users_Money1, Users_RmzMoney1, Users_WeekEnd As String
    Public Users_SolM, Users_SolM1 As Double
    Public Users_Digits As Byte = 2
    Public Users_Title1, Users_Title2, Users_Title3, Users_DataBase As String
    Public Users_Code1, Users_Code2, Users_Code3, Users_Code4, Users_Code5, Users_Code6, Users_Code7, Users_Code8 As String
    Public Users_Code9, Users_Code10, Users_Code11, Users_Code12, Users_Code13, Users_Code14, Users_Code15 As String
    Public Users_Name1, Users_Name2, Users_Name3, Users_Name4, Users_Name5, Users_Name6, Users_Name7, Users_Name8 As String
    Public Users_Name9, Users_Name10, Users_Name11, Users_Name12, Users_Name13, Users_Name14, Users_Name15 As String
    Public Users_NumCode1, Users_NumCode2, Users_NumCode3, Users_NumCode4, Users_NumCode5, Users_NumCode6, Users_NumCode7 As Long
    Public Users_NumCode8, Users_NumCode9, Users_NumCode10, Users_NumCode11, Users_NumCode12, Users_NumCode13, Users_NumCode14 As Long
    Public Users_Text01, Users_Text02, Users_Text03, Users_Text04, Users_Text05, Users_Text06 As String

    ' The ACC_T rows of Number 0, read by Read_ACC_T.
    Public Users_ACC_T_Scale_Type, Users_ACC_T_Year, Users_ACC_T_InvDigit, Users_ACC_T_ACC_A As Integer
    Public Users_ACC_T_Pole, Users_ACC_T_MaxChar As Integer
    Public Users_ACC_T_BarCode1, Users_ACC_T_BarCode2, Users_ACC_T_BarCode3, Users_ACC_T_BarCode4 As Integer
    Public Users_ACC_T_BarCode5, Users_ACC_T_BarCode6, Users_ACC_T_BarCode7 As Integer
    Public Users_ACC_T_VAT As Double
    Public Users_ACC_T_Part, Users_ACC_T_FromEmail, Users_ACC_T_FromPassword, Users_ACC_T_ToEmail As String
    Public Users_ACC_T_EmailType, Users_ACC_T_WelcomeText, Users_ACC_T_ComPort, Users_ACC_T_AmountDueText As String
    Public Users_ACC_T_Currency, Users_ACC_T_TotalText, Users_ACC_T_ChangeText As String
    Public Users_ACC_T_Users_Header(4), Users_ACC_T_Users_Footer(4) As String
    Public Users_ACC_T_Num11, Users_ACC_T_Num12 As Integer
    Public Users_ACC_T_NumDoc11, Users_ACC_T_NumDoc12, Users_ACC_T_Note11, Users_ACC_T_Note12 As String
    Public tUsers_ACC_T_InvDigit As String = ""
    Public tUsers_ACC_T_ACC_A As String = ""

    ' Shared state of the forms: what a search list hands back, what a card was opened for, and
    ' the flags each form keeps by its number.
    Public PassGo As Boolean
    Public T_NumRec As Integer
    Public F_Date, T_Date As Date
    Public New_Edit(30) As Boolean
    Public Is_Save(30) As Boolean
    Public GSearch(10) As String
    Public Checks(30) As Boolean
    Public SFilter As String = ""
    Public Header, Footer As String
    Public gStr, gStr1 As String
    Public tCode, tName, tCodeR, tGroup, tColor, tMensure, tMoney, tNoInv, tTPay, tKg As String
    Public tNumInv, t_NumInv As Integer
    Public tSolM, MSolM As Double
    Public TTi, TTi1 As String
    Public NumP As Integer
    Public FoFo As Integer
    Public US As String = ""
    Public SPrice1, SPrice2, SQty1, SQty2 As String
    Public TempDG As DataGridView
    Public Exporter As Boolean
    Public Is_Scale As Boolean
    Public BarCode_Kg, BarCode_Price As String

    Public Function Change_To_String(ByVal Value As Boolean) As String
        ' SQL Server keeps a bit as the text 'True' or 'False'; Access and MySQL take the word bare.
        If DatabaseType = DBType.SqlServer Then Return "'" & Value.ToString & "'"
        Return Value.ToString
    End Function

    Public Function Replace_MySql(ByVal SQL As String) As String
        Return SQL.Replace("[", "`").Replace("]", "`")
    End Function

    Private Function Net_SQL(ByVal SQL As String) As String
        If DatabaseType = DBType.MySQL Then Return Replace_MySql(SQL)
        Return SQL
    End Function

    ''' <summary>Opens the settings file (or any Access file) on Con; False when it can't.</summary>
    Public Function Open_DatabaseAccess(ByRef Con As OleDbConnection, ByVal FileName As String) As Boolean
        Try
            If Con.State <> ConnectionState.Closed Then Con.Close()
            Con.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName
            Con.Open()
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, STitle)
            Return False
        End Try
    End Function

    ''' <summary>Reads the server settings of ConnectionToServer into DatabaseType and SrvrConnectionString.</summary>
    Public Sub GetConnection()
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        If Not PassGo Then Exit Sub
        Cmd.CommandText = "Select * From [ConnectionToServer]"
        Cmd.Connection = Cn
        DR = Cmd.ExecuteReader
        DR.Read()
        DatabaseType = CByte(DR("SType"))
        Dim Server As String = "localhost"
        If Not CBool(DR("OnLocalComputer")) Then Server = DR("ServerIPAddress").ToString
        If DatabaseType = DBType.SqlServer Then
            If CBool(DR("OnLocalComputer")) Then
                SrvrConnectionString = "Data Source=" & My.Computer.Name & ";Integrated Security=SSPI;"
            Else
                SrvrConnectionString = "Data Source=" & Server & ";Network Library=DBMSSOCN;User Id=" & DR("UserName").ToString & ";Password=" & DR("UserPassword").ToString & ";"
            End If
        ElseIf DatabaseType = DBType.MySQL Then
            SrvrConnectionString = "Server=" & Server & ";Port=3306;User Id=" & DR("UserName").ToString & ";Pwd=" & DR("UserPassword").ToString & ";"
        End If
        DR.Close()
        Cn.Close()
    End Sub

    ''' <summary>
    ''' Opens database DBName on the connection DatabaseType selects and binds its command to it.
    ''' With NewData the database is created first. PassGo tells whether it opened.
    ''' </summary>
    Public Sub GeneralConnection(ByVal DBName As String, ByVal NewData As Boolean)
        Try
            GSQLConnection.Close() : AccessConnection.Close() : MySQLConnection.Close()
            If DatabaseType = DBType.SqlServer Then
                If NewData Then
                    Using Con As New SqlConnection(SrvrConnectionString), Com As New SqlCommand("CREATE DATABASE [" & DBName & "]", Con)
                        Con.Open() : Com.ExecuteNonQuery()
                    End Using
                End If
                GSQLConnection.ConnectionString = SrvrConnectionString & "Initial Catalog=" & DBName & ";"
                GSQLConnection.Open()
                GSQLCmd = GSQLConnection.CreateCommand
            ElseIf DatabaseType = DBType.Access Then
                If NewData Then CreateObject("JRO.JetEngine").CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Backup.dat", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBName)
                AccessConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBName & ";"
                AccessConnection.Open()
                AccessCmd = AccessConnection.CreateCommand
            Else
                If NewData Then
                    Using Con As New MySqlConnection(SrvrConnectionString), Com As New MySqlCommand("CREATE DATABASE `" & DBName & "` CHARACTER SET utf8mb4", Con)
                        Con.Open() : Com.ExecuteNonQuery()
                    End Using
                End If
                MySQLConnection.ConnectionString = SrvrConnectionString & "Database=" & DBName & ";"
                MySQLConnection.Open()
                MySQLCmd = MySQLConnection.CreateCommand
            End If
            DataName = DBName
            NameData = IO.Path.GetFileNameWithoutExtension(DBName)
            PassGo = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, STitle)
            PassGo = False
        End Try
    End Sub

    ''' <summary>Opens an earlier year's database DBName on the Old* connections. PassGo tells whether it opened.</summary>
    Public Sub OldGeneralConnection(ByVal DBName As String, ByVal NewData As Boolean)
        Try
            OldGSQLConnection.Close() : OldAccessConnection.Close() : OldMySQLConnection.Close()
            If DBName = "" Then PassGo = False : Exit Sub
            If DatabaseType = DBType.SqlServer Then
                OldGSQLConnection.ConnectionString = SrvrConnectionString & "Initial Catalog=" & DBName & ";"
                OldGSQLConnection.Open()
                OldGSQLCmd = OldGSQLConnection.CreateCommand
            ElseIf DatabaseType = DBType.Access Then
                OldAccessConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBName & ";"
                OldAccessConnection.Open()
                OldAccessCmd = OldAccessConnection.CreateCommand
            Else
                OldMySQLConnection.ConnectionString = SrvrConnectionString & "Database=" & DBName & ";"
                OldMySQLConnection.Open()
                OldMySQLCmd = OldMySQLConnection.CreateCommand
            End If
            PassGo = True
        Catch ex As Exception
            PassGo = False
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure the open database's connection is open before a form works on it. A database
    ''' that can't be reached again ends the program (LMessage(11)).
    ''' </summary>
    Public Sub Open_Net()
        Try
            If DatabaseType = DBType.SqlServer Then
                If GSQLConnection.State <> ConnectionState.Open Then GSQLConnection.Open()
            ElseIf DatabaseType = DBType.Access Then
                If AccessConnection.State <> ConnectionState.Open Then AccessConnection.Open()
            Else
                If MySQLConnection.State <> ConnectionState.Open Then MySQLConnection.Open()
            End If
        Catch ex As Exception
            MsgBox(LMessage(11), MsgBoxStyle.Critical, STitle)
            End
        End Try
    End Sub

    ''' <summary>Closes the readers left open, so the connection can take the next command.</summary>
    Public Sub Close_Net()
        If GDR IsNot Nothing AndAlso Not GDR.IsClosed Then GDR.Close()
        If AccessDR IsNot Nothing AndAlso Not AccessDR.IsClosed Then AccessDR.Close()
        If MyDR IsNot Nothing AndAlso Not MyDR.IsClosed Then MyDR.Close()
    End Sub

    ''' <summary>
    ''' Loads the rows of a join of two tables into DT as Jet names their columns, which the
    ''' statement forms read: a name that both tables give is Table.Name (ACC_D_E.NoInv), the first
    ''' one of First, the second of Second; any other keeps its own name.
    ''' </summary>
    Public Sub Load_Joined(ByVal DT As DataTable, ByVal R As IDataReader, ByVal First As String, ByVal Second As String)
        Dim Names(R.FieldCount - 1) As String, V(R.FieldCount - 1) As Object
        For I As Integer = 0 To R.FieldCount - 1
            Names(I) = R.GetName(I)
            For J As Integer = 0 To R.FieldCount - 1
                If J <> I And String.Equals(R.GetName(J), Names(I), StringComparison.OrdinalIgnoreCase) Then Names(I) = IIf(J > I, First, Second) & "." & Names(I) : Exit For
            Next
            If Not DT.Columns.Contains(Names(I)) Then DT.Columns.Add(Names(I), R.GetFieldType(I))
        Next
        Do While R.Read()
            R.GetValues(V)
            Dim Row As DataRow = DT.NewRow()
            For I As Integer = 0 To V.Length - 1 : Row(Names(I)) = V(I) : Next
            DT.Rows.Add(Row)
        Loop
    End Sub

    ''' <summary>Fills table TableName of DSet with the rows of SQL, replacing the rows it held.</summary>
    Public Sub Read_To_DataSet(ByVal SQL As String, ByVal TableName As String, ByRef DSet As DataSet)
        If DSet.Tables.Contains(TableName) Then DSet.Tables(TableName).Clear()
        Close_Net()
        If DatabaseType = DBType.SqlServer Then
            Using Adapter As New SqlDataAdapter(SQL, GSQLConnection)
                Adapter.Fill(DSet, TableName)
            End Using
        ElseIf DatabaseType = DBType.Access Then
            Using Adapter As New OleDbDataAdapter(SQL, AccessConnection)
                Adapter.Fill(DSet, TableName)
            End Using
        Else
            Using Adapter As New MySqlDataAdapter(Replace_MySql(SQL), MySQLConnection)
                Adapter.Fill(DSet, TableName)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Runs SQL. Texts, when given, go through Data_Execute to its marks @P0, @P1 ..., each as the
    ''' text a quoted literal would hold, so the shared commands keep no parameters.
    ''' </summary>
    Private Sub Execute_SQL(ByVal SQL As String, ByVal ParamArray Texts() As Object)
        If Texts.Length > 0 Then Data_Execute(SQL, Array.ConvertAll(Texts, Function(T) CObj("" & T))) : Return
        Close_Net()
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand(SQL, GSQLConnection) : GSQLCmd.ExecuteNonQuery()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand(SQL, AccessConnection) : AccessCmd.ExecuteNonQuery()
        Else
            MySQLCmd = New MySqlCommand(Replace_MySql(SQL), MySQLConnection) : MySQLCmd.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>Runs SQL on the open database with Values bound in order to its marks @P0, @P1 ...</summary>
    Public Sub Data_Execute(ByVal SQL As String, ByVal ParamArray Values() As Object)
        Close_Net()
        Dim C As IDbCommand
        If DatabaseType = DBType.SqlServer Then
            C = GSQLConnection.CreateCommand
        ElseIf DatabaseType = DBType.Access Then
            C = AccessConnection.CreateCommand
        Else
            C = MySQLConnection.CreateCommand
        End If
        C.CommandText = Net_SQL(SQL)
        For i As Integer = 0 To Values.Length - 1
            Dim P As IDbDataParameter = C.CreateParameter
            P.ParameterName = "@P" & i : P.Value = Values(i)
            C.Parameters.Add(P)
        Next
        C.ExecuteNonQuery()
    End Sub

    Public Sub Data_Insert(ByVal TableName As String, ByVal Fields As String, ByVal Values As String, ByVal ParamArray Texts() As Object)
        Execute_SQL("INSERT INTO [" & TableName & "] (" & Fields & ") VALUES (" & Values & ")", Texts)
    End Sub

    Public Sub Data_UpDate(ByVal TableName As String, ByVal SetList As String, ByVal SWhere As String, ByVal ParamArray Texts() As Object)
        Execute_SQL("UPDATE [" & TableName & "] SET " & SetList & SWhere, Texts)
    End Sub

    Public Sub Data_Delete(ByVal TableName As String, ByVal SWhere As String)
        Execute_SQL("DELETE FROM [" & TableName & "]" & SWhere)
    End Sub

    ''' <summary>
    ''' Adds a blank row to TableName, every column but the numbered key set to its type's empty
    ''' value (0, False, '' or today), and returns the new row's Number. Kind is the caller's form.
    ''' </summary>
    Public Function Add_Rec_Empty(ByVal Kind As Integer, ByVal TableName As String) As Integer
        Dim Schema As New DataSet
        Read_To_DataSet("SELECT * FROM [" & TableName & "] WHERE 1 = 0", TableName, Schema)
        Dim Fields As String = "", Values As String = ""
        For Each Col As DataColumn In Schema.Tables(TableName).Columns
            If Col.ColumnName = "Number" OrElse Col.ColumnName = "Id" Then Continue For
            Fields &= ", [" & Col.ColumnName & "]"
            If Col.DataType Is GetType(Boolean) Then
                Values &= ", " & Change_To_String(False)
            ElseIf Col.DataType Is GetType(String) Then
                Values &= ", ''"
            ElseIf Col.DataType Is GetType(Date) OrElse Col.DataType Is GetType(DateTime) Then
                Values &= ", '" & Format(Now.Date, S_Date) & "'"
            Else
                Values &= ", 0"
            End If
        Next
        Data_Insert(TableName, Mid(Fields, 3), Mid(Values, 3))
        Read_To_DataSet("SELECT Max([Number]) AS LastNumber FROM [" & TableName & "]", TableName, Schema)
        Return CInt(Schema.Tables(TableName).Rows(0)("LastNumber"))
    End Function

    ''' <summary>Opens Rs on Con with SQL and returns its number of rows.</summary>
    Public Function Open_Rec(ByRef Con As ADODB.Connection, ByRef Rs As ADODB.Recordset, ByVal SQL As String) As Integer
        If Rs.State = ADODB.ObjectStateEnum.adStateOpen Then Rs.Close()
        Rs.Open(SQL, Con)
        Return Rs.RecordCount
    End Function

    ''' <summary>
    ''' Adds the columns of grid TableNumber from the List table to the lists, in Serial_Number
    ''' order, each with its caption and width in the interface language, and returns them in
    ''' STable as the select list.
    ''' </summary>
    Public Sub Read_Records(ByRef STable As String, ByRef Field_List As ListBox, ByRef Caption1_List As ListBox, ByRef Caption2_List As ListBox, ByRef Width_List As ListBox, ByVal TableNumber As Integer)
        Dim DSL As New DataSet
        Read_To_DataSet("SELECT * FROM [List] WHERE [Table_Number] = " & TableNumber & " ORDER BY [Serial_Number]", "List", DSL)
        STable = ""
        For Each Row As DataRow In DSL.Tables("List").Rows
            Field_List.Items.Add(Row("Field_Name").ToString)
            Caption1_List.Items.Add(Row("Field_Caption1").ToString)
            If xLang = 0 Then
                Caption2_List.Items.Add(Row("Field_Caption2").ToString)
                Width_List.Items.Add(Row("Field_Width").ToString)
            Else
                Caption2_List.Items.Add(Row("Def_Field_Caption2").ToString)
                Width_List.Items.Add(Row("Def_Field_Width").ToString)
            End If
            STable &= IIf(STable = "", "", ", ") & Report_Column(TableNumber, Row("Field_Name").ToString)
        Next
        STable = Net_SQL(STable)
    End Sub

    ''' <summary>Gives each grid column the caption and width at the same index of the lists; width 0 hides it.</summary>
    Public Sub Flex_Size_Caption(ByRef DG As DataGridView, ByRef Field_List As ListBox, ByRef Caption2_List As ListBox, ByRef Width_List As ListBox)
        For i As Integer = 0 To Math.Min(DG.ColumnCount, Field_List.Items.Count) - 1
            DG.Columns(i).HeaderText = Caption2_List.Items(i).ToString
            DG.Columns(i).Visible = Val(Width_List.Items(i)) > 0
            If DG.Columns(i).Visible Then DG.Columns(i).Width = Val(Width_List.Items(i))
        Next
    End Sub

    ''' <summary>Turns every item of the list to the opposite check.</summary>
    Public Function Change_CheckedListBox(ByVal List1 As CheckedListBox) As CheckedListBox
        For i As Integer = 0 To List1.Items.Count - 1
            List1.SetItemChecked(i, Not List1.GetItemChecked(i))
        Next
        Return List1
    End Function

    ''' <summary>
    ''' Reads ACC_T row Num of the shared settings (Number 0) into the arguments; a missing row
    ''' leaves them as they were.
    ''' </summary>
    Public Sub Read_ACC_T(ByVal Num As Integer, ByRef NumK As Object, ByRef Note As Object, ByRef NumDoc As Object, ByRef Amount As Object)
        Dim DST As New DataSet
        Read_To_DataSet("SELECT * FROM [ACC_T] WHERE [Number] = 0 AND [Num] = " & Num, "ACC_T", DST)
        If DST.Tables("ACC_T").Rows.Count = 0 Then Exit Sub
        With DST.Tables("ACC_T").Rows(0)
            NumK = Val(.Item("NumK").ToString)
            Note = .Item("Note").ToString
            NumDoc = .Item("NumDoc").ToString
            Amount = Val(.Item("Amount").ToString)
        End With
    End Sub

    ''' <summary>
    ''' Loads the signed-in user's settings: Constants and Others of Users_Number, the rates of its
    ''' two currencies from ACC_Y, and the shared ACC_T settings.
    ''' </summary>
    Public Sub Read_Constants()
        Dim DSC As New DataSet
        Read_To_DataSet("SELECT * FROM [Constants] WHERE [Number] = " & Users_Number, "Constants", DSC)
        If DSC.Tables("Constants").Rows.Count > 0 Then
            With DSC.Tables("Constants").Rows(0)
                For i As Integer = 0 To 39
                    Users_Check(i) = CBool(.Item("Check" & i))
                Next
                Users_Stock = .Item("Stock").ToString : Users_Group = .Item("SGroup").ToString
                Users_Kind = .Item("Kind").ToString : Users_Money = .Item("Money").ToString
                Users_SalePrice = .Item("SalePrice").ToString : Users_Money1 = .Item("SalePriceE").ToString
                Users_PurPrice = .Item("PurPrice").ToString : Users_WeekEnd = .Item("PurPriceE").ToString
                Users_SalePriceE = To_English(Users_SalePrice) : Users_PurPriceE = To_English(Users_PurPrice)
                Users_Code1 = .Item("Code1").ToString : Users_Name1 = .Item("Name1").ToString
                Users_Code2 = .Item("Code2").ToString : Users_Name2 = .Item("Name2").ToString
                Users_Code3 = .Item("Code3").ToString : Users_Name3 = .Item("Name3").ToString
                Users_Code4 = .Item("Code4").ToString : Users_Name4 = .Item("Name4").ToString
                Users_Code5 = .Item("Code5").ToString : Users_Name5 = .Item("Name5").ToString
                Users_Code6 = .Item("Code6").ToString : Users_Name6 = .Item("Name6").ToString
                Users_Code7 = .Item("Code7").ToString : Users_Name7 = .Item("Name7").ToString
                Users_Code8 = .Item("Code8").ToString : Users_Name8 = .Item("Name8").ToString
                Users_Code9 = .Item("Code9").ToString : Users_Name9 = .Item("Name9").ToString
                Users_Code10 = .Item("Code10").ToString : Users_Name10 = .Item("Name10").ToString
                Users_Code11 = .Item("Code11").ToString : Users_Name11 = .Item("Name11").ToString
                Users_Code12 = .Item("Code12").ToString : Users_Name12 = .Item("Name12").ToString
                Users_Code13 = .Item("Code13").ToString : Users_Name13 = .Item("Name13").ToString
                Users_Code14 = .Item("Code14").ToString : Users_Name14 = .Item("Name14").ToString
                Users_NumCode1 = Val(.Item("NumCode1").ToString) : Users_NumCode2 = Val(.Item("NumCode2").ToString)
                Users_NumCode3 = Val(.Item("NumCode3").ToString) : Users_NumCode4 = Val(.Item("NumCode4").ToString)
                Users_NumCode5 = Val(.Item("NumCode5").ToString) : Users_NumCode6 = Val(.Item("NumCode6").ToString)
                Users_NumCode7 = Val(.Item("NumCode7").ToString) : Users_NumCode8 = Val(.Item("NumCode8").ToString)
                Users_NumCode9 = Val(.Item("NumCode9").ToString) : Users_NumCode10 = Val(.Item("NumCode10").ToString)
                Users_NumCode11 = Val(.Item("NumCode11").ToString) : Users_NumCode12 = Val(.Item("NumCode12").ToString)
                Users_NumCode13 = Val(.Item("NumCode13").ToString) : Users_NumCode14 = Val(.Item("NumCode14").ToString)
                Users_Title1 = .Item("Title1").ToString : Users_Title2 = .Item("Title2").ToString
                Users_Title3 = .Item("Title3").ToString
                Users_Digits = Val(.Item("Digits").ToString) : Users_DataBase = .Item("SDataBase").ToString
            End With
        End If
        Read_To_DataSet("SELECT * FROM [Others] WHERE [Number] = " & Users_Number, "Others", DSC)
        If DSC.Tables("Others").Rows.Count > 0 Then
            With DSC.Tables("Others").Rows(0)
                Users_Text01 = .Item("Text01").ToString : Users_Text02 = .Item("Text02").ToString
                Users_Text03 = .Item("Text03").ToString : Users_Text04 = .Item("Text04").ToString
                Users_Text05 = .Item("Text05").ToString : Users_Text06 = .Item("Text06").ToString
            End With
        End If
        Read_To_DataSet("SELECT * FROM [ACC_Y]", "ACC_Y", DSC)
        For Each Row As DataRow In DSC.Tables("ACC_Y").Rows
            If Row("Money").ToString = Users_Money Then Users_RmzMoney = Row("RMoney").ToString : Users_SolM = Val(Row("SolM").ToString)
            If Row("Money").ToString = Users_Money1 Then Users_RmzMoney1 = Row("RMoney").ToString : Users_SolM1 = Val(Row("SolM").ToString)
        Next
        For i As Integer = 0 To 4
            Read_ACC_T(i + 1, 0, Users_ACC_T_Users_Header(i), "", 0)
            Read_ACC_T(i + 6, 0, Users_ACC_T_Users_Footer(i), "", 0)
        Next
        Read_ACC_T(1, 0, "", "", Users_ACC_T_Scale_Type)
        Read_ACC_T(2, 0, "", "", Users_ACC_T_BarCode1)
        Read_ACC_T(3, 0, "", "", Users_ACC_T_BarCode2)
        Read_ACC_T(4, 0, "", "", Users_ACC_T_BarCode3)
        Read_ACC_T(5, 0, "", "", Users_ACC_T_BarCode4)
        Read_ACC_T(6, 0, "", "", Users_ACC_T_BarCode5)
        Read_ACC_T(7, 0, "", "", Users_ACC_T_BarCode6)
        Read_ACC_T(8, 0, "", "", Users_ACC_T_BarCode7)
        Read_ACC_T(9, Users_ACC_T_Year, "", "", Users_ACC_T_VAT)
        Read_ACC_T(10, Users_ACC_T_InvDigit, "", Users_ACC_T_Part, 0)
        Read_ACC_T(11, Users_ACC_T_Num11, Users_ACC_T_Note11, Users_ACC_T_NumDoc11, 0)
        Read_ACC_T(12, Users_ACC_T_Num12, Users_ACC_T_Note12, Users_ACC_T_NumDoc12, 0)
        Read_ACC_T(13, Users_ACC_T_ACC_A, Users_Name15, Users_Code15, 0)
        Read_ACC_T(14, 0, Users_ACC_T_FromPassword, Users_ACC_T_FromEmail, 0)
        Read_ACC_T(15, 0, Users_ACC_T_ToEmail, Users_ACC_T_EmailType, 0)
        Read_ACC_T(16, Users_ACC_T_Pole, Users_ACC_T_WelcomeText, Users_ACC_T_ComPort, 0)
        Read_ACC_T(17, Users_ACC_T_MaxChar, Users_ACC_T_AmountDueText, Users_ACC_T_Currency, 0)
        Read_ACC_T(18, 0, Users_ACC_T_TotalText, "", 0)
        Read_ACC_T(19, 0, Users_ACC_T_ChangeText, "", 0)
        ' A count of invoice digits becomes the format the statements are numbered with: 4 gives "0000".
        tUsers_ACC_T_InvDigit = StrDup(Users_ACC_T_InvDigit, "0")
        tUsers_ACC_T_ACC_A = StrDup(Users_ACC_T_ACC_A, "_")
    End Sub

    ''' <summary>
    ''' Signs UserName in with PassWord on the open database: reads the user's rights from Users
    ''' and Emp_Users, the hidden-row filters SSP that follow from them, then the settings. False,
    ''' with nothing changed, when no user has that name and password.
    ''' </summary>
    Public Function Users_Login(ByVal UserName As String, ByVal PassWord As String) As Boolean
        Dim DSU As New DataSet
        Read_To_DataSet("SELECT * FROM [Users]", "Users", DSU)
        Dim User As DataRow = Nothing
        For Each Row As DataRow In DSU.Tables("Users").Rows
            If Row("UserName").ToString = UserName And Row("PassWord").ToString = PassWord Then User = Row : Exit For
        Next
        If User Is Nothing Then Return False
        Users_Number = CInt(User("Number")) : Users_UserName = UserName
        Users_CheckL(0) = CBool(User("Code"))
        For i As Integer = 1 To 169
            Users_CheckL(i) = CBool(User("U" & i))
        Next
        Read_To_DataSet("SELECT * FROM [Emp_Users] WHERE [Number] = " & Users_Number, "Emp_Users", DSU)
        For i As Integer = 1 To 100
            If DSU.Tables("Emp_Users").Rows.Count > 0 Then Users_EmpChk(i) = CBool(DSU.Tables("Emp_Users").Rows(0)("U" & i))
        Next
        ' Each of these rights that is off hides the [SP] rows from the list it belongs to, as the
        ' users form sets SSP when it saves the signed-in user: 13 general rights, then 3 employee ones.
        Dim C As Integer = 0
        For Each i As Integer In New Integer() {7, 19, 26, 36, 46, 56, 66, 76, 86, 96, 106, 116, 126, 7, 17, 36}
            SSP(C) = IIf(If(C < 13, Users_CheckL(i), Users_EmpChk(i)), "", " And [SP] = " & Change_To_String(False)) : C += 1
        Next
        Read_Constants()
        Return True
    End Function

    ''' <summary>Whether database SName is already on the server of the settings (for Access: its file); False when the server can't be asked.</summary>
    Public Function Database_Exists(ByVal SName As String) As Boolean
        If DatabaseType = DBType.Access Then Return IO.File.Exists(SName)
        Try
            Using Con As Common.DbConnection = If(DatabaseType = DBType.SqlServer, CType(New SqlConnection(SrvrConnectionString), Common.DbConnection), New MySqlConnection(SrvrConnectionString)), Com As Common.DbCommand = Con.CreateCommand
                Com.CommandText = IIf(DatabaseType = DBType.SqlServer, "SELECT COUNT(*) FROM sys.databases WHERE [name] = @P0", "SELECT COUNT(*) FROM information_schema.SCHEMATA WHERE SCHEMA_NAME = @P0")
                Dim P As Common.DbParameter = Com.CreateParameter : P.ParameterName = "@P0" : P.Value = SName : Com.Parameters.Add(P)
                Con.Open()
                Return CInt(Com.ExecuteScalar()) > 0
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Creates database SName with its tables and first rows, and leaves it open. PassGo tells whether it worked.</summary>
    Public Sub Create_Database(ByVal SName As String)
        GeneralConnection(SName, True)
        If Not PassGo Then Exit Sub
        If DatabaseType <> DBType.Access Then Create_Tables_Data()
        New_Data_Rows()
    End Sub

    ''' <summary>
    ''' The first rows of a new database: the grid columns of List from the settings file, the
    ''' shared settings of ACC_T, and a user "Admin" with an empty password and every right, whose
    ''' item units are linked by their conversion rate (option 11), as the grids' columns read them.
    ''' </summary>
    Public Sub New_Data_Rows()
        Dim Rights As String = "[UserName] = 'Admin', [PassWord] = '', [Net] = " & Change_To_String(True) & ", [Code] = " & Change_To_String(True)
        For i As Integer = 1 To 169
            Rights &= ", [U" & i & "] = " & Change_To_String(True)
        Next
        Dim N As Integer = Add_Rec_Empty(2, "Users")
        Data_UpDate("Users", Rights, " Where [Number] = " & N)
        N = Add_Rec_Empty(4, "Constants")
        Data_UpDate("Constants", "[Digits] = 2, [UserName] = 'Admin', [Check11] = " & Change_To_String(True), " Where [Number] = " & N)
        Add_Rec_Empty(6, "Others")
        N = Add_Rec_Empty(15, "Emp_Users")
        Rights = "[U1] = " & Change_To_String(True)
        For i As Integer = 2 To 100
            Rights &= ", [U" & i & "] = " & Change_To_String(True)
        Next
        Data_UpDate("Emp_Users", Rights, " Where [Number] = " & N)
        For i As Integer = 1 To 19
            Data_Insert("ACC_T", "[Number], [Num], [NumK], [NumDoc], [Amount], [Note]", "0, " & i & ", 0, '', 0, ''")
        Next
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Dim Rows As New DataTable
        Using Adapter As New OleDbDataAdapter("Select * From [List] Order By [Table_Number], [Serial_Number]", Cn)
            Adapter.Fill(Rows)
        End Using
        Cn.Close()
        For Each Row As DataRow In Rows.Rows
            Data_Insert("List", "[Table_Number], [Serial_Number], [Field_Name], [Field_Caption1], [Field_Caption2], [Field_Width], [Def_Field_Caption2], [Def_Field_Width], [Field_Type]",
                        Row("Table_Number") & ", " & Row("Serial_Number") & ", '" & Row("Field_Name").ToString.Replace("'", "''") & "', '" &
                        Row("Field_Caption1").ToString.Replace("'", "''") & "', '" & Row("Field_Caption2").ToString.Replace("'", "''") & "', " & Val(Row("Field_Width").ToString) & ", '" &
                        Row("Def_Field_Caption2").ToString.Replace("'", "''") & "', " & Val(Row("Def_Field_Width").ToString) & ", '" & Row("Field_Type").ToString.Replace("'", "''") & "'")
        Next
        PassGo = True
    End Sub

End Module
