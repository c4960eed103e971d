Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.IO

''' <summary>
''' Form that copies records into the working database, either from an outside database named by the
''' saved connection settings or from database files dropped into C:\InBox. Check_Connection reads
''' the settings and test-opens the source. CmdOk_Click reopens it and runs the master-data import
''' or Import_From_SalesMan. Add_To_Data writes one source row into a working table. Source rows
''' arrive through the t-prefixed helpers into tDS, and matching working rows through the plain
''' helpers into DS. Module-level values such as T_NumRec, t_NumInv and FoFo carry keys between
''' these steps.
''' </summary>
Public Class FrmImpA2
    ''' <summary>
    ''' Working-database number of the voucher (ACC_D) tied to the invoice being imported, or 0 when
    ''' the invoice kind has none. Import_From_SalesMan sets it before calling Add_To_Data for
    ''' Stock_F, which stores it in the invoice's [NumRec] column. It is later used as the target
    ''' number for the voucher header and its ACC_E lines.
    ''' </summary>
    Dim NumQ As Integer
    ''' <summary>
    ''' Per-invoice values in Import_From_SalesMan. R is one line's share of invoice-level charges,
    ''' SolRet carries the per-line value stored in that Stock_G line's SolRet, and SumRate is the
    ''' rounded running sum written to the invoice's SolRet. All three are reset to 0 before each
    ''' invoice's lines are processed.
    ''' </summary>
    Dim R, SumRate, SolRet As Double
    ''' <summary>
    ''' Holds rows read from the working database, both lookups by natural key that decide whether a
    ''' record already exists and the current lines of an invoice. Its tables are reused by name, so
    ''' the code clears a table, or the whole set, once a lookup has been read. Later code relies on
    ''' Rows(0) belonging to the latest lookup.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Holds rows read from the import source. For most table names Add_To_Data reads row Y of
    ''' tDS.Tables(S), so that table must still be loaded when it is called. Each import phase
    ''' clears it when the phase ends.
    ''' </summary>
    Dim tDS As New DataSet
    ''' <summary>
    ''' Source connection string without the database name, built by Check_Connection. CmdOk_Click
    ''' appends "Initial Catalog=" or "Database=" plus FileName.Text when it reopens the source, so
    ''' Check_Connection must have succeeded for the current settings first.
    ''' </summary>
    Dim tSrvrConnectionString As String = ""

    ''' <summary>
    ''' Chooses and test-opens the import source, enabling CmdOk only when a source name was
    ''' obtained. In inbox mode no database is touched. Otherwise the ConnectionImport row is read
    ''' from DataBase.Mdb beside the executable, tDatabaseType is set from its SType, and the
    ''' matching connection is built and opened. FileName then shows the stored ServerName. Every
    ''' source connection is closed at the end, so this is only a check. All callers clear FileName
    ''' first, so a failure or an unhandled SType leaves OK disabled.
    ''' </summary>
    Private Sub Check_Connection()
        ' RadioButton3 is the inbox mode: the import will scan C:\InBox for files, so there is
        ' nothing to test and the button is enabled at once.
        If RadioButton3.Checked = True Then
            FileName.Text = "C:\InBox"
            CmdOk.Enabled = True
        Else
            ' The settings database is opened on the shared Cn connection; PassGo receives the
            ' result, but this method does not test it.
            PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
            ' RadioButton4 reads the settings row with Lang = 1 and every other database mode the
            ' row with Lang = 2, so the two modes can point at different sources.
            If RadioButton4.Checked Then
                Cmd.CommandText = "SELECT * FROM ConnectionImport Where Lang = 1"
            Else
                Cmd.CommandText = "SELECT * FROM ConnectionImport Where Lang = 2"
            End If
            Cmd.Connection = Cn
            DR = Cmd.ExecuteReader
            ' The result of Read is not tested. When no row matches, the first field access inside
            ' the Try throws, the Catch clears FileName, and OK ends up disabled.
            DR.Read()
            Try
                tDatabaseType = DR("SType")
                ' SType 0 builds the string for tGSQLConnection in one of three layouts.
                ' OnLocalComputer uses Windows integrated security against this computer's name.
                ' OnComputerServer uses a TCP/IP (DBMSSOCN network library) connection to
                ' ServerIPAddress with user name and password. Otherwise it uses the SQLExpress
                ' named instance on ServerIPAddress with user name and password.
                If tDatabaseType = 0 Then
                    If DR("OnLocalComputer") Then
                        tSrvrConnectionString = "Data Source=" & My.Computer.Name & ";Integrated Security=SSPI;"
                    Else
                        If DR("OnComputerServer") Then
                            tSrvrConnectionString = "Data Source=" + DR("ServerIPAddress") + ";Network Library=" & _
                                "DBMSSOCN;User Id=" & DR("UserName") & ";Password=" & DR("UserPassword") & ";"
                        Else
                            tSrvrConnectionString = "Data Source=" + DR("ServerIPAddress") + "\SQLExpress;" & _
                                "User Id=" & DR("UserName") & ";Password=" & DR("UserPassword") & ";"
                        End If
                    End If
                    ' The catalog is appended only for this test open; tSrvrConnectionString keeps
                    ' the part without it. If the server or catalog cannot be reached, Open throws
                    ' into the Catch.
                    tGSQLConnection.ConnectionString = tSrvrConnectionString + "Initial Catalog=" & DR("ServerName") & ";"
                    tGSQLConnection.Open()
                    ' FileName.Text doubles as the database name that CmdOk_Click appends later,
                    ' so it must stay equal to ServerName.
                    FileName.Text = DR("ServerName")
                ElseIf tDatabaseType = 1 Then
                    ' SType 1 treats ServerName as the path of a Jet .mdb file opened through OLE
                    ' DB, with the database password written into the string. A new connection
                    ' object is created on every check.
                    tAccessConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" & _
                                                      "Jet OLEDB:DataBase Password=MyPassowrd;" & _
                                                      "Data Source=" & DR("ServerName") & ";")
                    tAccessConnection.Open()
                    FileName.Text = DR("ServerName")
                ElseIf tDatabaseType = 2 Then
                    ' SType 2 builds a MySQL-style string on port 3306, against localhost when
                    ' OnLocalComputer is set and against ServerIPAddress otherwise. Both remote
                    ' branches build the same string, so OnComputerServer makes no difference for
                    ' this type. ServerName becomes the Database value.
                    If DR("OnLocalComputer") Then
                        tSrvrConnectionString = "Server=localhost;Port=3306;User Id=" & DR("UserName") & _
                                                ";Pwd=" & DR("UserPassword") & ";"
                    Else
                        If DR("OnComputerServer") Then
                            tSrvrConnectionString = "Server=" + DR("ServerIPAddress") + ";Port=3306;User Id=" & _
                                                    DR("UserName") & ";" & _
                                                    "Pwd=" & DR("UserPassword") & ";"
                        Else
                            tSrvrConnectionString = "Server=" + DR("ServerIPAddress") + ";Port=3306;User Id=" & _
                                                    DR("UserName") & ";" & _
                                                    "Pwd=" & DR("UserPassword") & ";"
                        End If
                    End If
                    tMySQLConnection.ConnectionString = tSrvrConnectionString + "Database=" & DR("ServerName") & ";"
                    tMySQLConnection.Open()
                    FileName.Text = DR("ServerName")
                End If
                ' Reaching this point means the open succeeded, or SType matched none of the
                ' cases; the test below makes the final decision from FileName.
                CmdOk.Enabled = True
            Catch ex As Exception
                ' Any failure, from a missing column to a refused login, ends here; clearing
                ' FileName is what disables the button below.
                FileName.Text = ""
            End Try
            ' OK is enabled exactly when FileName holds a name, so an empty ServerName disables it
            ' even after a successful open.
            If FileName.Text = "" Then
                CmdOk.Enabled = False
            Else
                CmdOk.Enabled = True
            End If
            ' All connections are closed, including ones not opened on this pass. CmdOk_Click
            ' reopens the source from tSrvrConnectionString and FileName.Text.
            DR.Close()
            Cn.Close()
            tGSQLConnection.Close()
            tAccessConnection.Close()
            tMySQLConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Lets the user edit the connection settings. Progress and FileName are reset and OK is
    ''' disabled first, so the form never offers an import against settings that have not been
    ''' checked. When the dialog returns OK, the settings are read and tested again through
    ''' Check_Connection. Cancelling leaves OK disabled until the mode is changed or the form
    ''' reloads.
    ''' </summary>
    Private Sub CmdServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdServer.Click
        Bar1.Value = 0
        FileName.Text = ""
        CmdOk.Enabled = False
        If RadioButton4.Checked Then
            ' FrmCServer receives 2 through its Tag in the RadioButton4 mode and 3 otherwise; this
            ' is the same split that selects Lang 1 or 2 in Check_Connection.
            FrmCServer.Tag = 2
        Else
            FrmCServer.Tag = 3
        End If
        ' Check_Connection runs only on OK, so a cancelled dialog keeps the cleared name and the
        ' disabled button.
        If FrmCServer.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then Check_Connection()
    End Sub

    ''' <summary>
    ''' Copies row Y of tDS.Tables(S) into the working table of the same name. Header tables update
    ''' the working row whose [Number] is NumRec, which the caller must already have created or
    ''' found. Line tables (ACC_E, Stock_C, Stock_D, Stock_G) insert a new row keyed by NumRec. Text
    ''' values have single quotes doubled. Numeric columns are concatenated unquoted, so their
    ''' string form must already be a valid SQL number. An S not listed does nothing.
    ''' </summary>
    Private Sub Add_To_Data(ByVal NumRec As Integer, ByVal S As String, ByVal Y As Integer)
        ' Error handling is switched off here, so a bad date for CDate, a missing column or a
        ' rejected statement passes up to the caller. During an import that is the ImportFailed
        ' block in CmdOk_Click, which stops the whole run.
        On Error GoTo 0
        Dim i As Integer
        ' A NumRec of 0 is the callers' signal to skip the row; they pass it when the working copy
        ' has a later LastDate than the source.
        If NumRec = 0 Then Exit Sub
        Select Case S
            Case "ACC_A"
                ' Every column is copied from the source row except [Tools], which is always
                ' written as true in the working copy. LastDate goes through CDate and the S_Date
                ' format, so an empty or unparsable date raises an error.
                Data_UpDate("ACC_A", "[Code] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Code").ToString.Replace("'", "''") & "', " & _
                                     "[Name] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Name").ToString.Replace("'", "''") & "', " & _
                                     "[CodeR] = '" & tDS.Tables("ACC_A").Rows(Y).Item("CodeR").ToString.Replace("'", "''") & "', " & _
                                     "[NameR] = '" & tDS.Tables("ACC_A").Rows(Y).Item("NameR").ToString.Replace("'", "''") & "', " & _
                                     "[Mos] = " & tDS.Tables("ACC_A").Rows(Y).Item("Mos").ToString & ", " & _
                                     "[NoName] = " & Change_To_String(tDS.Tables("ACC_A").Rows(Y).Item("NoName").ToString) & ", " & _
                                     "[SNoName] = '" & tDS.Tables("ACC_A").Rows(Y).Item("SNoName").ToString.Replace("'", "''") & "', " & _
                                     "[SNoNameE] = '" & tDS.Tables("ACC_A").Rows(Y).Item("SNoNameE").ToString.Replace("'", "''") & "', " & _
                                     "[NameKh] = '" & tDS.Tables("ACC_A").Rows(Y).Item("NameKh").ToString.Replace("'", "''") & "', " & _
                                     "[NameKhE] = '" & tDS.Tables("ACC_A").Rows(Y).Item("NameKhE").ToString.Replace("'", "''") & "', " & _
                                     "[Sol] = " & tDS.Tables("ACC_A").Rows(Y).Item("Sol").ToString & ", " & _
                                     "[Money] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Money").ToString.Replace("'", "''") & "', " & _
                                     "[RMoney] = '" & tDS.Tables("ACC_A").Rows(Y).Item("RMoney").ToString.Replace("'", "''") & "', " & _
                                     "[Kind] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Kind").ToString.Replace("'", "''") & "', " & _
                                     "[KindE] = '" & tDS.Tables("ACC_A").Rows(Y).Item("KindE").ToString.Replace("'", "''") & "', " & _
                                     "[KindR] = '" & tDS.Tables("ACC_A").Rows(Y).Item("KindR").ToString.Replace("'", "''") & "', " & _
                                     "[Note] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Note").ToString.Replace("'", "''") & "', " & _
                                     "[Nationality] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Nationality").ToString.Replace("'", "''") & "', " & _
                                     "[Phone1] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Phone1").ToString.Replace("'", "''") & "', " & _
                                     "[Phone2] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Phone2").ToString.Replace("'", "''") & "', " & _
                                     "[Phone3] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Phone3").ToString.Replace("'", "''") & "', " & _
                                     "[Fax] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Fax").ToString.Replace("'", "''") & "', " & _
                                     "[Identity] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Identity").ToString.Replace("'", "''") & "', " & _
                                     "[EMail] = '" & tDS.Tables("ACC_A").Rows(Y).Item("EMail").ToString.Replace("'", "''") & "', " & _
                                     "[Web] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Web").ToString.Replace("'", "''") & "', " & _
                                     "[Addr1] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr1").ToString.Replace("'", "''") & "', " & _
                                     "[Addr2] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr2").ToString.Replace("'", "''") & "', " & _
                                     "[Addr3] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr3").ToString.Replace("'", "''") & "', " & _
                                     "[Addr4] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr4").ToString.Replace("'", "''") & "', " & _
                                     "[Addr5] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr5").ToString.Replace("'", "''") & "', " & _
                                     "[Addr6] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr6").ToString.Replace("'", "''") & "', " & _
                                     "[TSale] = '" & tDS.Tables("ACC_A").Rows(Y).Item("TSale").ToString.Replace("'", "''") & "', " & _
                                     "[TSaleE] = '" & tDS.Tables("ACC_A").Rows(Y).Item("TSaleE").ToString.Replace("'", "''") & "', " & _
                                     "[Discount] = " & tDS.Tables("ACC_A").Rows(Y).Item("Discount").ToString & ", " & _
                                     "[Gift] = " & Change_To_String(tDS.Tables("ACC_A").Rows(Y).Item("Gift").ToString) & ", " & _
                                     "[TPay] = '" & tDS.Tables("ACC_A").Rows(Y).Item("TPay").ToString.Replace("'", "''") & "', " & _
                                     "[TPayE] = '" & tDS.Tables("ACC_A").Rows(Y).Item("TPayE").ToString.Replace("'", "''") & "', " & _
                                     "[Day] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Day").ToString.Replace("'", "''") & "', " & _
                                     "[PayPer] = " & tDS.Tables("ACC_A").Rows(Y).Item("PayPer").ToString & ", " & _
                                     "[SP] = " & Change_To_String(tDS.Tables("ACC_A").Rows(Y).Item("SP").ToString()) & ", " & _
                                     "[Tools] = " & Change_To_String(True) & ", " & _
                                     "[UserName] = '" & tDS.Tables("ACC_A").Rows(Y)("UserName").ToString.Replace("'", "''") & "', " & _
                                     "[LastDate] = '" & Format(CDate(tDS.Tables("ACC_A").Rows(Y)("LastDate").ToString), S_Date) & "'", _
                                     " Where [Number] = " & NumRec)
            Case "ACC_D"
                ' [NumInv] comes from the module-level t_NumInv, which callers set before each
                ' call: the working invoice number, or 0 for receipt vouchers. [NoInvE] is derived
                ' from NoInv through To_English rather than copied, and [NumCodeD] is reset to 0.
                Data_UpDate("ACC_D", "[Date] = '" & Format(CDate(tDS.Tables("ACC_D").Rows(Y).Item("Date").ToString), S_Date) & "', " & _
                                     "[NumB] = " & tDS.Tables("ACC_D").Rows(Y).Item("NumB").ToString & ", " & _
                                     "[NumRec] = '" & tDS.Tables("ACC_D").Rows(Y).Item("NumRec").ToString.Replace("'", "''") & "', " & _
                                     "[NumInv] = " & t_NumInv & ", " & _
                                     "[Code] = " & tDS.Tables("ACC_D").Rows(Y).Item("Code").ToString & ", " & _
                                     "[NoInv] = '" & tDS.Tables("ACC_D").Rows(Y).Item("NoInv").ToString.Replace("'", "''") & "', " & _
                                     "[NoInvE] = '" & To_English(tDS.Tables("ACC_D").Rows(Y).Item("NoInv").ToString).Replace("'", "''") & "', " & _
                                     "[Maden] = " & tDS.Tables("ACC_D").Rows(Y).Item("Maden").ToString & ", " & _
                                     "[Daen] = " & tDS.Tables("ACC_D").Rows(Y).Item("Daen").ToString & ", " & _
                                     "[Betwen] = " & tDS.Tables("ACC_D").Rows(Y).Item("Betwen").ToString & ", " & _
                                     "[Money] = '" & tDS.Tables("ACC_D").Rows(Y).Item("Money").ToString.Replace("'", "''") & "', " & _
                                     "[RMoney] = '" & tDS.Tables("ACC_D").Rows(Y).Item("RMoney").ToString.Replace("'", "''") & "', " & _
                                     "[SolM] = " & tDS.Tables("ACC_D").Rows(Y).Item("SolM").ToString & ", " & _
                                     "NumCodeD = 0, " & _
                                     "[CodeD] = '" & tDS.Tables("ACC_D").Rows(Y).Item("CodeD").ToString.Replace("'", "''") & "', " & _
                                     "[NameD] = '" & tDS.Tables("ACC_D").Rows(Y).Item("NameD").ToString.Replace("'", "''") & "', " & _
                                     "[Note] = '" & tDS.Tables("ACC_D").Rows(Y).Item("Note").ToString.Replace("'", "''") & "', " & _
                                     "[Abeer] = " & Change_To_String(tDS.Tables("ACC_D").Rows(Y).Item("Abeer").ToString()) & ", " & _
                                     "[SP] = " & Change_To_String(tDS.Tables("ACC_D").Rows(Y).Item("SP").ToString()) & ", " & _
                                     "[Audit] = " & Change_To_String(tDS.Tables("ACC_D").Rows(Y).Item("Audit").ToString()) & ", " & _
                                     "[Send] = " & Change_To_String(tDS.Tables("ACC_D").Rows(Y).Item("Send").ToString()) & ", " & _
                                     "[SSend] = '" & tDS.Tables("ACC_D").Rows(Y).Item("SSend").ToString.Replace("'", "''") & "', " & _
                                     "[SSendE] = '" & tDS.Tables("ACC_D").Rows(Y).Item("SSendE").ToString.Replace("'", "''") & "', " & _
                                     "[UserName] = '" & tDS.Tables("ACC_D").Rows(Y).Item("UserName").ToString.Replace("'", "''") & "', " & _
                                     "[LastDate] = '" & Format(CDate(tDS.Tables("ACC_D").Rows(Y).Item("LastDate").ToString), S_Date) & "'", _
                                     " Where [Number] = " & NumRec)
            Case "ACC_E"
                ' A line's [NumCode] must hold the account's working number, not the source
                ' number, so the account is looked up by Code. FoFo becomes its Number, or 0 when
                ' that code does not exist in the working database.
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & tDS.Tables("ACC_E").Rows(Y).Item("Code").ToString.Replace("'", "''") & "'", "ACC_A", DS)
                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    FoFo = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
                Else
                    FoFo = 0
                End If
                DS.Tables("ACC_A").Clear()
                ' [Number] is NumRec, the working voucher number, and [Abeer] is always written
                ' false. [NumDoc] is t_NumInv, which the caller has already mapped to a working
                ' invoice number or 0, so the source NumDoc value itself is never stored.
                Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", _
                                                NumRec & ", " & tDS.Tables("ACC_E").Rows(Y).Item("Num").ToString & ", " & _
                                                    "'" & tDS.Tables("ACC_E").Rows(Y).Item("Money").ToString.Replace("'", "''") & "', " & _
                                                    "'" & tDS.Tables("ACC_E").Rows(Y).Item("RMoney").ToString.Replace("'", "''") & "', " & _
                                                    "" & tDS.Tables("ACC_E").Rows(Y).Item("SolM").ToString & ", " & _
                                                    "" & FoFo & ", '" & tDS.Tables("ACC_E").Rows(Y).Item("Code").ToString.Replace("'", "''") & "', " & _
                                                    "'" & tDS.Tables("ACC_E").Rows(Y).Item("Name").ToString.Replace("'", "''") & "', " & _
                                                    "" & tDS.Tables("ACC_E").Rows(Y).Item("Maden").ToString & ", " & _
                                                    "" & tDS.Tables("ACC_E").Rows(Y).Item("Daen").ToString & ", " & _
                                                    "'" & tDS.Tables("ACC_E").Rows(Y).Item("Note").ToString.Replace("'", "''") & "', " & _
                                                    "" & Change_To_String(False) & ", " & _
                                                    "'" & tDS.Tables("ACC_E").Rows(Y).Item("SNumInv").ToString.Replace("'", "''") & "', " & _
                                                    "" & tDS.Tables("ACC_E").Rows(Y).Item("NumInv").ToString & ", " & _
                                                    "'" & tDS.Tables("ACC_E").Rows(Y).Item("SNumDoc").ToString.Replace("'", "''") & "', " & _
                                                    "" & t_NumInv & ", " & _
                                                    "" & tDS.Tables("ACC_E").Rows(Y).Item("Type").ToString & ", " & _
                                                    "" & tDS.Tables("ACC_E").Rows(Y).Item("NCustomer").ToString & ", " & _
                                                    "'" & tDS.Tables("ACC_E").Rows(Y).Item("CCode").ToString.Replace("'", "''") & "', " & _
                                                    "'" & tDS.Tables("ACC_E").Rows(Y).Item("Customer").ToString.Replace("'", "''") & "', " & _
                                                    "'" & Format(CDate(tDS.Tables("ACC_E").Rows(Y).Item("Date").ToString), S_Date) & "'")
            Case "ACC_K"
                ' This is the same account lookup as for ACC_E, but by Code1, and FoFo becomes the
                ' working number stored in [NumCode1]. NumCode2 and NumCode3 are copied from the
                ' source unchanged.
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & tDS.Tables("ACC_K").Rows(Y).Item("Code1").ToString.Replace("'", "''") & "'", "ACC_A", DS)
                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    FoFo = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
                Else
                    FoFo = 0
                End If
                DS.Tables("ACC_A").Clear()
                ' NoInvE is derived from NoInv through To_English. FDate, TDate and LastDate must
                ' parse as dates, while PDate, RDate, EnDate and EmDate are copied as plain text.
                Data_UpDate("ACC_K", "[NumB] = " & tDS.Tables("ACC_K").Rows(Y).Item("NumB").ToString & ", " & _
                                              "[NumDoc] = '" & tDS.Tables("ACC_K").Rows(Y).Item("NumDoc").ToString.Replace("'", "''") & "', " & _
                                              "[Type] = '" & tDS.Tables("ACC_K").Rows(Y).Item("Type").ToString.Replace("'", "''") & "', " & _
                                              "[NoInv] = '" & tDS.Tables("ACC_K").Rows(Y).Item("NoInv").ToString.Replace("'", "''") & "', " & _
                                              "[NoInvE] = '" & To_English(tDS.Tables("ACC_K").Rows(Y).Item("NoInv").ToString).Replace("'", "''") & "', " & _
                                              "[FDate] = '" & Format(CDate(tDS.Tables("ACC_K").Rows(Y).Item("FDate").ToString), S_Date) & "', " & _
                                              "[TDate] = '" & Format(CDate(tDS.Tables("ACC_K").Rows(Y).Item("TDate").ToString), S_Date) & "', " & _
                                              "[PDate] = '" & tDS.Tables("ACC_K").Rows(Y).Item("PDate").ToString.Replace("'", "''") & "', " & _
                                              "[RDate] = '" & tDS.Tables("ACC_K").Rows(Y).Item("RDate").ToString.Replace("'", "''") & "', " & _
                                              "[EnDate] = '" & tDS.Tables("ACC_K").Rows(Y).Item("EnDate").ToString.Replace("'", "''") & "', " & _
                                              "[EmDate] = '" & tDS.Tables("ACC_K").Rows(Y).Item("EmDate").ToString.Replace("'", "''") & "', " & _
                                              "[Part1] = " & Change_To_String(tDS.Tables("ACC_K").Rows(Y).Item("Part1").ToString()) & ", " & _
                                              "[Amount] = " & tDS.Tables("ACC_K").Rows(Y).Item("Amount").ToString & ", " & _
                                              "[SolPay] = " & tDS.Tables("ACC_K").Rows(Y).Item("SolPay").ToString & ", " & _
                                              "[Money] = '" & tDS.Tables("ACC_K").Rows(Y).Item("Money").ToString.Replace("'", "''") & "', " & _
                                              "[RMoney] = '" & tDS.Tables("ACC_K").Rows(Y).Item("RMoney").ToString.Replace("'", "''") & "', " & _
                                              "[SolM] = " & tDS.Tables("ACC_K").Rows(Y).Item("SolM").ToString & ", " & _
                                              "[NumCode1] = " & FoFo & ", " & _
                                              "[Code1] = '" & tDS.Tables("ACC_K").Rows(Y).Item("Code1").ToString.Replace("'", "''") & "', " & _
                                              "[Name1] = '" & tDS.Tables("ACC_K").Rows(Y).Item("Name1").ToString.Replace("'", "''") & "', " & _
                                              "[NumCode2] = " & tDS.Tables("ACC_K").Rows(Y).Item("NumCode2").ToString & ", " & _
                                              "[Code2] = '" & tDS.Tables("ACC_K").Rows(Y).Item("Code2").ToString.Replace("'", "''") & "', " & _
                                              "[Name2] = '" & tDS.Tables("ACC_K").Rows(Y).Item("Name2").ToString.Replace("'", "''") & "', " & _
                                              "[NumCode3] = " & tDS.Tables("ACC_K").Rows(Y).Item("NumCode3").ToString & ", " & _
                                              "[Code3] = '" & tDS.Tables("ACC_K").Rows(Y).Item("Code3").ToString.Replace("'", "''") & "', " & _
                                              "[Name3] = '" & tDS.Tables("ACC_K").Rows(Y).Item("Name3").ToString.Replace("'", "''") & "', " & _
                                              "[NCustomer] = " & tDS.Tables("ACC_K").Rows(Y).Item("NCustomer").ToString & ", " & _
                                              "[CCode] = '" & tDS.Tables("ACC_K").Rows(Y).Item("CCode").ToString.Replace("'", "''") & "', " & _
                                              "[Customer] = '" & tDS.Tables("ACC_K").Rows(Y).Item("Customer").ToString.Replace("'", "''") & "', " & _
                                              "[Note] = '" & tDS.Tables("ACC_K").Rows(Y).Item("Note").ToString.Replace("'", "''") & "', " & _
                                              "[TypeInv] = " & tDS.Tables("ACC_K").Rows(Y).Item("TypeInv").ToString & ", " & _
                                              "[NumInv] = " & tDS.Tables("ACC_K").Rows(Y).Item("NumInv").ToString & ", " & _
                                              "[SNumInv] = '" & tDS.Tables("ACC_K").Rows(Y).Item("SNumInv").ToString.Replace("'", "''") & "', " & _
                                              "[Audit] = " & Change_To_String(tDS.Tables("ACC_K").Rows(Y).Item("Audit").ToString()) & ", " & _
                                              "[SP] = " & Change_To_String(tDS.Tables("ACC_K").Rows(Y).Item("SP").ToString()) & ", " & _
                                              "[Send] = " & Change_To_String(tDS.Tables("ACC_K").Rows(Y).Item("Send").ToString()) & ", " & _
                                              "[SSend] = '" & tDS.Tables("ACC_K").Rows(Y).Item("SSend").ToString.Replace("'", "''") & "', " & _
                                              "[SSendE] = '" & tDS.Tables("ACC_K").Rows(Y).Item("SSendE").ToString.Replace("'", "''") & "', " & _
                                              "[SPay] = '" & tDS.Tables("ACC_K").Rows(Y).Item("SPay").ToString.Replace("'", "''") & "', " & _
                                              "[SPayE] = '" & tDS.Tables("ACC_K").Rows(Y).Item("SPayE").ToString.Replace("'", "''") & "', " & _
                                              "[UserName] = '" & tDS.Tables("ACC_K").Rows(Y).Item("UserName").ToString.Replace("'", "''") & "', " & _
                                              "[LastDate] = '" & Format(CDate(tDS.Tables("ACC_K").Rows(Y).Item("LastDate").ToString), S_Date) & "'", _
                                     " Where [Number] = " & NumRec)
            Case "ACC_Z"
                ' Only Ras, UserName and LastDate are written; the caller finds the target row by
                ' Ras.
                Data_UpDate("ACC_Z", "[Ras] = '" & tDS.Tables("ACC_Z").Rows(Y).Item("Ras").ToString.Replace("'", "''") & "', " & _
                                     "[UserName] = '" & tDS.Tables("ACC_Z").Rows(Y)("UserName").ToString.Replace("'", "''") & "', " & _
                                     "[LastDate] = '" & Format(CDate(tDS.Tables("ACC_Z").Rows(Y)("LastDate").ToString), S_Date) & "'", _
                                     " Where [Number] = " & NumRec)
            Case "Stock_A"
                ' NoTKE is derived from NoTK through To_English; every other field is copied as
                ' the source holds it. That includes NumG, which CmdOk_Click rebuilds from CodeG
                ' once all items are in.
                Data_UpDate("Stock_A", "[Code] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Code").ToString.Replace("'", "''") & "', " & _
                                   "[NameA] = '" & tDS.Tables("Stock_A").Rows(Y).Item("NameA").ToString.Replace("'", "''") & "', " & _
                                   "[NameE] = '" & tDS.Tables("Stock_A").Rows(Y).Item("NameE").ToString.Replace("'", "''") & "', " & _
                                   "[NoPec] = '" & tDS.Tables("Stock_A").Rows(Y).Item("NoPec").ToString.Replace("'", "''") & "', " & _
                                   "[NoPecE] = '" & tDS.Tables("Stock_A").Rows(Y).Item("NoPecE").ToString.Replace("'", "''") & "', " & _
                                   "[SGroup] = '" & tDS.Tables("Stock_A").Rows(Y).Item("SGroup").ToString.Replace("'", "''") & "', " & _
                                   "[Gather] = " & Change_To_String(tDS.Tables("Stock_A").Rows(Y).Item("Gather").ToString()) & ", " & _
                                   "[FileName] = '" & tDS.Tables("Stock_A").Rows(Y).Item("FileName").ToString.Replace("'", "''") & "', " & _
                                   "[GNum] = " & tDS.Tables("Stock_A").Rows(Y).Item("GNum").ToString & ", " & _
                                   "[GCode] = '" & tDS.Tables("Stock_A").Rows(Y).Item("GCode").ToString.Replace("'", "''") & "', " & _
                                   "[Quality] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Quality").ToString.Replace("'", "''") & "', " & _
                                   "[Mensure] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Mensure").ToString.Replace("'", "''") & "', " & _
                                   "[Source] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Source").ToString.Replace("'", "''") & "', " & _
                                   "[Place] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Place").ToString.Replace("'", "''") & "', " & _
                                   "[Maker] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Maker").ToString.Replace("'", "''") & "', " & _
                                   "[Color] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Color").ToString.Replace("'", "''") & "', " & _
                                   "[Origin] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Origin").ToString.Replace("'", "''") & "', " & _
                                   "[Style] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Style").ToString.Replace("'", "''") & "', " & _
                                   "[Type1] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Type1").ToString.Replace("'", "''") & "', " & _
                                   "[Type2] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Type2").ToString.Replace("'", "''") & "', " & _
                                   "[Serial1] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Serial1").ToString.Replace("'", "''") & "', " & _
                                   "[Serial2] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Serial2").ToString.Replace("'", "''") & "', " & _
                                   "[NumType] = " & tDS.Tables("Stock_A").Rows(Y).Item("NumType").ToString & ", " & _
                                   "[DefType] = " & Change_To_String(tDS.Tables("Stock_A").Rows(Y).Item("DefType").ToString()) & ", " & _
                                   "[NumLow] = " & tDS.Tables("Stock_A").Rows(Y).Item("NumLow").ToString & ", " & _
                                   "[NumHigh] = " & tDS.Tables("Stock_A").Rows(Y).Item("NumHigh").ToString & ", " & _
                                   "[NH] = " & tDS.Tables("Stock_A").Rows(Y).Item("NH").ToString & ", " & _
                                   "[VAT] = " & tDS.Tables("Stock_A").Rows(Y).Item("VAT").ToString & ", " & _
                                   "[Gift] = " & tDS.Tables("Stock_A").Rows(Y).Item("Gift").ToString & ", " & _
                                   "[NumG] = " & tDS.Tables("Stock_A").Rows(Y).Item("NumG").ToString & ", " & _
                                   "[CodeG] = '" & tDS.Tables("Stock_A").Rows(Y).Item("CodeG").ToString.Replace("'", "''") & "', " & _
                                   "[TypeG1] = '" & tDS.Tables("Stock_A").Rows(Y).Item("TypeG1").ToString.Replace("'", "''") & "', " & _
                                   "[NumT] = " & tDS.Tables("Stock_A").Rows(Y).Item("NumT").ToString & ", " & _
                                   "[TypeG2] = '" & tDS.Tables("Stock_A").Rows(Y).Item("TypeG2").ToString.Replace("'", "''") & "', " & _
                                   "[Money] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Money").ToString.Replace("'", "''") & "', " & _
                                   "[RMoney] = '" & tDS.Tables("Stock_A").Rows(Y).Item("RMoney").ToString.Replace("'", "''") & "', " & _
                                   "[NoTK] = '" & tDS.Tables("Stock_A").Rows(Y).Item("NoTK").ToString.Replace("'", "''") & "', " & _
                                   "[NoTKE] = '" & To_English(tDS.Tables("Stock_A").Rows(Y).Item("NoTK").ToString).Replace("'", "''") & "', " & _
                                   "[Pur06] = " & tDS.Tables("Stock_A").Rows(Y).Item("Pur06").ToString & ", " & _
                                   "[Pur16] = " & tDS.Tables("Stock_A").Rows(Y).Item("Pur16").ToString & ", " & _
                                   "[Sale01] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale01").ToString & ", " & _
                                   "[Sale02] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale02").ToString & ", " & _
                                   "[Sale03] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale03").ToString & ", " & _
                                   "[Sale04] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale04").ToString & ", " & _
                                   "[Sale05] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale05").ToString & ", " & _
                                   "[Sale06] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale06").ToString & ", " & _
                                   "[Sale11] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale11").ToString & ", " & _
                                   "[Sale12] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale12").ToString & ", " & _
                                   "[Sale13] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale13").ToString & ", " & _
                                   "[Sale14] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale14").ToString & ", " & _
                                   "[Sale15] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale15").ToString & ", " & _
                                   "[Sale16] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale16").ToString & ", " & _
                                   "[LSale1] = " & tDS.Tables("Stock_A").Rows(Y).Item("LSale1").ToString & ", " & _
                                   "[OSale1] = " & tDS.Tables("Stock_A").Rows(Y).Item("OSale1").ToString & ", " & _
                                   "[WSale1] = " & tDS.Tables("Stock_A").Rows(Y).Item("WSale1").ToString & ", " & _
                                   "[ASale1] = " & tDS.Tables("Stock_A").Rows(Y).Item("ASale1").ToString & ", " & _
                                   "[LSale2] = " & tDS.Tables("Stock_A").Rows(Y).Item("LSale2").ToString & ", " & _
                                   "[OSale2] = " & tDS.Tables("Stock_A").Rows(Y).Item("OSale2").ToString & ", " & _
                                   "[WSale2] = " & tDS.Tables("Stock_A").Rows(Y).Item("WSale2").ToString & ", " & _
                                   "[ASale2] = " & tDS.Tables("Stock_A").Rows(Y).Item("ASale2").ToString & ", " & _
                                   "[SolRet] = " & tDS.Tables("Stock_A").Rows(Y).Item("SolRet").ToString & ", " & _
                                   "[Note] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Note").ToString.Replace("'", "''") & "', " & _
                                   "[SP] = " & Change_To_String(tDS.Tables("Stock_A").Rows(Y).Item("SP").ToString()) & ", " & _
                                   "[UserName] = '" & tDS.Tables("Stock_A").Rows(Y).Item("UserName").ToString.Replace("'", "''") & "', " & _
                                   "[LastDate] = '" & Format(CDate(tDS.Tables("Stock_A").Rows(Y).Item("LastDate").ToString), S_Date) & "'", _
                             " Where [Number] = " & NumRec)
            Case "Stock_C"
                ' Inserts one component line under working item NumRec. NumCode is copied from the
                ' source here; the renumbering pass in CmdOk_Click later resets it from the
                ' matching item code wherever it is non-zero.
                Data_Insert("Stock_C", "[Number], [NumCode], [Code], [Name], [Mensure], [Color], [Type], [Qty], [TPrice], [UPrice], [Total]", _
                                       NumRec & ", " & tDS.Tables("Stock_C").Rows(Y).Item("NumCode").ToString & ", " & _
                                           "'" & tDS.Tables("Stock_C").Rows(Y).Item("Code").ToString.Replace("'", "''") & "', " & _
                                           "'" & tDS.Tables("Stock_C").Rows(Y).Item("Name").ToString.Replace("'", "''") & "', " & _
                                           "'" & tDS.Tables("Stock_C").Rows(Y).Item("Mensure").ToString.Replace("'", "''") & "', " & _
                                           "'" & tDS.Tables("Stock_C").Rows(Y).Item("Color").ToString.Replace("'", "''") & "', " & _
                                           "'" & tDS.Tables("Stock_C").Rows(Y).Item("Type").ToString.Replace("'", "''") & "', " & _
                                           "" & tDS.Tables("Stock_C").Rows(Y).Item("Qty").ToString & ", " & _
                                           "'" & tDS.Tables("Stock_C").Rows(Y).Item("TPrice").ToString.Replace("'", "''") & "', " & _
                                           "" & tDS.Tables("Stock_C").Rows(Y).Item("UPrice").ToString & ", " & _
                                           "" & tDS.Tables("Stock_C").Rows(Y).Item("Total").ToString)
            Case "Stock_D"
                ' Here Y indexes the working lines in DS.Tables("Stock_G"), and the invoice row is
                ' tDS.Tables("Stock_F").Rows(FoFo), so the caller must set FoFo to the source
                ' invoice index just before this call. For example, while the third source invoice
                ' is handled FoFo is 2, and working line Y of that invoice supplies CodeB, UPrice
                ' and Type.
                Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", _
                                        NumRec & ", " & _
                                            "'" & tDS.Tables("Stock_F").Rows(FoFo)("Code").ToString.Replace("'", "''") & "', " & _
                                            "'" & DS.Tables("Stock_G").Rows(Y)("Code").ToString.Replace("'", "''") & "', " & _
                                            "'" & Format(CDate(tDS.Tables("Stock_F").Rows(FoFo)("Date").ToString), S_Date) & "', " & _
                                                  DS.Tables("Stock_G").Rows(Y)("UPrice").ToString & ", " & _
                                            "'" & tDS.Tables("Stock_F").Rows(FoFo)("Money").ToString.Replace("'", "''") & "', " & _
                                                  tDS.Tables("Stock_F").Rows(FoFo)("SolM").ToString & ", " & _
                                            "'" & DS.Tables("Stock_G").Rows(Y)("Type").ToString.Replace("'", "''") & "'")
            Case "Stock_F"
                ' Looks up the customer account by Code so that [NumCode] gets its working number.
                ' This overwrites FoFo, which is why the Stock_D case needs FoFo set again
                ' afterwards.
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & tDS.Tables("Stock_F").Rows(Y).Item("Code").ToString.Replace("'", "''") & "'", "ACC_A", DS)
                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    FoFo = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
                Else
                    FoFo = 0
                End If
                DS.Tables("ACC_A").Clear()
                ' [NumRec] takes the field NumQ, the working voucher number chosen by the caller,
                ' instead of the source value. [SolPay] is filled from the source SolD column.
                ' Date, FPay and LastDate must parse as dates.
                Data_UpDate("Stock_F", "[Date] = '" & Format(CDate(tDS.Tables("Stock_F").Rows(Y).Item("Date").ToString), S_Date) & "', " & _
                                       "[NumB] = " & tDS.Tables("Stock_F").Rows(Y).Item("NumB").ToString & ", " & _
                                       "[NumInv] = '" & tDS.Tables("Stock_F").Rows(Y).Item("NumInv").ToString.Replace("'", "''") & "', " & _
                                       "[NumOrder] = '" & tDS.Tables("Stock_F").Rows(Y).Item("NumOrder").ToString.Replace("'", "''") & "', " & _
                                       "[NumRec] = " & NumQ & ", " & _
                                       "[CodeInv] = " & tDS.Tables("Stock_F").Rows(Y).Item("CodeInv").ToString & ", " & _
                                       "[NoInv] = '" & tDS.Tables("Stock_F").Rows(Y).Item("NoInv").ToString.Replace("'", "''") & "', " & _
                                       "[NoInvE] = '" & tDS.Tables("Stock_F").Rows(Y).Item("NoInvE").ToString.Replace("'", "''") & "', " & _
                                       "[Total] = " & tDS.Tables("Stock_F").Rows(Y).Item("Total").ToString & ", " & _
                                       "[SolNet] = " & tDS.Tables("Stock_F").Rows(Y).Item("SolNet").ToString & ", " & _
                                       "[SolH] = " & tDS.Tables("Stock_F").Rows(Y).Item("SolH").ToString & ", " & _
                                       "[SolOther] = " & tDS.Tables("Stock_F").Rows(Y)("SolOther").ToString & ", " & _
                                       "[SolD] = " & tDS.Tables("Stock_F").Rows(Y)("SolD").ToString & ", " & _
                                       "[SolPay] = " & tDS.Tables("Stock_F").Rows(Y)("SolD").ToString & ", " & _
                                       "[SolRet] = " & tDS.Tables("Stock_F").Rows(Y)("SolRet").ToString & ", " & _
                                       "[MVAT] = " & tDS.Tables("Stock_F").Rows(Y)("MVAT").ToString & ", " & _
                                       "[Discount] = " & tDS.Tables("Stock_F").Rows(Y)("Discount").ToString & ", " & _
                                       "[Money] = '" & tDS.Tables("Stock_F").Rows(Y)("Money").ToString.Replace("'", "''") & "', " & _
                                       "[RMoney] = '" & tDS.Tables("Stock_F").Rows(Y)("RMoney").ToString.Replace("'", "''") & "', " & _
                                       "[SolM] = " & tDS.Tables("Stock_F").Rows(Y)("SolM").ToString & ", " & _
                                       "[NumCode] = " & FoFo & ", " & _
                                       "[Code] = '" & tDS.Tables("Stock_F").Rows(Y)("Code").ToString.Replace("'", "''") & "', " & _
                                       "[Name] = '" & tDS.Tables("Stock_F").Rows(Y)("Name").ToString.Replace("'", "''") & "', " & _
                                       "[Customer] = '" & tDS.Tables("Stock_F").Rows(Y)("Customer").ToString.Replace("'", "''") & "', " & _
                                       "[TSale] = '" & tDS.Tables("Stock_F").Rows(Y)("TSale").ToString.Replace("'", "''") & "', " & _
                                       "[CCode] = '" & tDS.Tables("Stock_F").Rows(Y)("CCode").ToString.Replace("'", "''") & "', " & _
                                       "[TSaleE] = '" & tDS.Tables("Stock_F").Rows(Y)("TSaleE").ToString.Replace("'", "''") & "', " & _
                                       "[TPay] = '" & tDS.Tables("Stock_F").Rows(Y)("TPay").ToString.Replace("'", "''") & "', " & _
                                       "[TPayE] = '" & tDS.Tables("Stock_F").Rows(Y)("TPayE").ToString.Replace("'", "''") & "', " & _
                                       "[PayTime] = " & tDS.Tables("Stock_F").Rows(Y)("PayTime").ToString & ", " & _
                                       "[Note] = '" & tDS.Tables("Stock_F").Rows(Y)("Note").ToString.Replace("'", "''") & "', " & _
                                       "[SalesMan] = '" & tDS.Tables("Stock_F").Rows(Y)("SalesMan").ToString.Replace("'", "''") & "', " & _
                                       "[Audit] = " & Change_To_String(tDS.Tables("Stock_F").Rows(Y).Item("Audit").ToString()) & ", " & _
                                       "[SP] = " & Change_To_String(tDS.Tables("Stock_F").Rows(Y).Item("SP").ToString()) & ", " & _
                                       "[Send] = " & Change_To_String(tDS.Tables("Stock_F").Rows(Y).Item("Send").ToString()) & ", " & _
                                       "[SSend] = '" & tDS.Tables("Stock_F").Rows(Y)("SSend").ToString.Replace("'", "''") & "', " & _
                                       "[SSendE] = '" & tDS.Tables("Stock_F").Rows(Y)("SSendE").ToString.Replace("'", "''") & "', " & _
                                       "[Pay] = '" & tDS.Tables("Stock_F").Rows(Y)("Pay").ToString.Replace("'", "''") & "', " & _
                                       "[PayE] = '" & tDS.Tables("Stock_F").Rows(Y)("PayE").ToString.Replace("'", "''") & "', " & _
                                       "[Payment] = " & tDS.Tables("Stock_F").Rows(Y)("Payment").ToString & ", " & _
                                       "[CPay] = " & tDS.Tables("Stock_F").Rows(Y)("CPay").ToString & ", " & _
                                       "[FPay] = '" & Format(CDate(tDS.Tables("Stock_F").Rows(Y).Item("FPay").ToString), S_Date) & "', " & _
                                       "[UserName] = '" & tDS.Tables("Stock_F").Rows(Y)("UserName").ToString.Replace("'", "''") & "', " & _
                                       "[LastDate] = '" & Format(CDate(tDS.Tables("Stock_F").Rows(Y)("LastDate").ToString), S_Date) & "'", _
                                 " Where [Number] = " & NumRec)
            Case "Stock_G"
                ' i starts at 0, so a line whose item code is missing from the working Stock_A
                ' gets NumCode 0; otherwise it gets the working item number.
                i = 0
                Read_To_DataSet("SELECT [Number] FROM [Stock_A] Where [Code] = '" & tDS.Tables("Stock_G").Rows(Y)("Code").ToString.Replace("'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    i = DS.Tables("Stock_A").Rows(0)("Number").ToString
                End If
                DS.Tables("Stock_A").Clear()
                ' Inserts the line under working invoice NumRec and keeps the source Num, so later
                ' reads ordered by [Num] see the original line order.
                Data_Insert("Stock_G", "[Number], [Num], [Stock], [SGroup], [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", _
                                       NumRec & ", " & tDS.Tables("Stock_G").Rows(Y).Item("Num").ToString & ", " & _
                                            "'" & tDS.Tables("Stock_G").Rows(Y).Item("Stock").ToString.Replace("'", "''") & "', " & _
                                            "'" & tDS.Tables("Stock_G").Rows(Y).Item("SGroup").ToString.Replace("'", "''") & "', " & _
                                                   i & ", " & _
                                            "'" & tDS.Tables("Stock_G").Rows(Y).Item("Code").ToString.Replace("'", "''") & "', " & _
                                            "'" & tDS.Tables("Stock_G").Rows(Y).Item("Name").ToString.Replace("'", "''") & "', " & _
                                            "'" & tDS.Tables("Stock_G").Rows(Y).Item("Serial").ToString.Replace("'", "''") & "', " & _
                                            "'" & tDS.Tables("Stock_G").Rows(Y).Item("BarCode").ToString.Replace("'", "''") & "', " & _
                                            "'" & tDS.Tables("Stock_G").Rows(Y).Item("Note").ToString.Replace("'", "''") & "', " & _
                                            "'" & tDS.Tables("Stock_G").Rows(Y).Item("Mensure").ToString.Replace("'", "''") & "', " & _
                                            "'" & tDS.Tables("Stock_G").Rows(Y).Item("Color").ToString.Replace("'", "''") & "', " & _
                                            "'" & Format(CDate(tDS.Tables("Stock_G").Rows(Y)("Date1").ToString), S_Date) & "', " & _
                                            "'" & Format(CDate(tDS.Tables("Stock_G").Rows(Y)("Date2").ToString), S_Date) & "', " & _
                                            "'" & tDS.Tables("Stock_G").Rows(Y)("Type").ToString.Replace("'", "''") & "', " & _
                                            "'" & tDS.Tables("Stock_G").Rows(Y)("TypeE").ToString.Replace("'", "''") & "', " & _
                                                  tDS.Tables("Stock_G").Rows(Y)("Discount").ToString & ", " & _
                                                  tDS.Tables("Stock_G").Rows(Y)("VAT").ToString & ", " & _
                                                  tDS.Tables("Stock_G").Rows(Y)("Qty").ToString & ", " & _
                                                  tDS.Tables("Stock_G").Rows(Y)("UPrice").ToString & ", " & _
                                                  tDS.Tables("Stock_G").Rows(Y)("Total").ToString & ", " & _
                                                  tDS.Tables("Stock_G").Rows(Y)("TVAT").ToString & ", " & _
                                                  tDS.Tables("Stock_G").Rows(Y)("SolRet").ToString & ", " & _
                                                  Change_To_String(tDS.Tables("Stock_G").Rows(Y)("Gather").ToString()))
            Case "Stock_W"
                ' Stock_W and Stock_V rows carry only Code, Name, Note, UserName and LastDate;
                ' callers locate the target row by Name.
                Data_UpDate("Stock_W", "[Code] = '" & tDS.Tables("Stock_W").Rows(Y).Item("Code").ToString.Replace("'", "''") & "', " & _
                                       "[Name] = '" & tDS.Tables("Stock_W").Rows(Y).Item("Name").ToString.Replace("'", "''") & "', " & _
                                       "[Note] = '" & tDS.Tables("Stock_W").Rows(Y).Item("Note").ToString.Replace("'", "''") & "', " & _
                                       "[UserName] = '" & tDS.Tables("Stock_W").Rows(Y)("UserName").ToString.Replace("'", "''") & "', " & _
                                       "[LastDate] = '" & Format(CDate(tDS.Tables("Stock_W").Rows(Y)("LastDate").ToString), S_Date) & "'", _
                                     " Where [Number] = " & NumRec)
            Case "Stock_V"
                Data_UpDate("Stock_V", "[Code] = '" & tDS.Tables("Stock_V").Rows(Y).Item("Code").ToString.Replace("'", "''") & "', " & _
                                       "[Name] = '" & tDS.Tables("Stock_V").Rows(Y).Item("Name").ToString.Replace("'", "''") & "', " & _
                                       "[Note] = '" & tDS.Tables("Stock_V").Rows(Y).Item("Note").ToString.Replace("'", "''") & "', " & _
                                       "[UserName] = '" & tDS.Tables("Stock_V").Rows(Y)("UserName").ToString.Replace("'", "''") & "', " & _
                                       "[LastDate] = '" & Format(CDate(tDS.Tables("Stock_V").Rows(Y)("LastDate").ToString), S_Date) & "'", _
                                     " Where [Number] = " & NumRec)
        End Select
    End Sub

    ''' <summary>
    ''' Returns a path in C:\InBox\Temp with a nine-digit random name and no extension, drawing
    ''' again while a file of that name exists. Random.Next excludes its upper bound, so names run
    ''' from 100000000 to 999999998. The folder must exist; CmdOk_Click creates it before calling.
    ''' </summary>
    Private Function Temp_Dest_FileName() As String
        Dim I As String = ""
        Dim RndNo As New Random
        Temp_Dest_FileName = ""
        I = Convert.ToString(RndNo.Next(100000000, 999999999))
        ' A fresh number is drawn on every collision, so the loop ends as soon as an unused name
        ' turns up.
        Do While File.Exists("C:\InBox\Temp\" + I)
            I = Convert.ToString(RndNo.Next(100000000, 999999999))
        Loop
        Temp_Dest_FileName = "C:\InBox\Temp\" + I
    End Function

    ''' <summary>
    ''' Imports accounts, ACC_Z, stores, invoices with their lines and vouchers, receipt vouchers
    ''' and visits, in that order. Accounts come first because later phases look them up by code.
    ''' Each source row is matched by a natural key. A missing row gets a fresh number from
    ''' Add_Rec_Empty. An existing row is overwritten only when the source LastDate is not earlier;
    ''' otherwise T_NumRec is 0 and Add_To_Data skips it. Each source row is then deleted or flagged
    ''' as imported.
    ''' </summary>
    Private Sub Import_From_SalesMan()
        ' Errors are not handled here. The first failure stops the import and surfaces in the
        ' ImportFailed block of CmdOk_Click, and the phases already finished stay written.
        On Error GoTo 0
        Dim K As Integer
        Dim A As Integer
        Dim B, C, D, E, F As Integer
        Dim J As Integer

        '------------------------------------------------- ACC_A Importing ----------------------------------------------
        Label1.Text = "جاري استيراد جدول الزبائن"
        ' Boolean flags are matched as the strings 'False' or 'false' for tDatabaseType 0 and 3 (3
        ' is set for .BAK inbox files), and as the literal False otherwise. Only rows with Mos = 1
        ' not yet marked through [Tools] are read, so an account flagged by a previous run is
        ' skipped.
        If tDatabaseType = 0 Or tDatabaseType = 3 Then
            tRead_To_DataSet("SELECT * FROM [ACC_A] Where ([Tools] = 'False' Or [Tools] = 'false') And [Mos] = 1", "ACC_A", tDS)
        Else
            tRead_To_DataSet("SELECT * FROM [ACC_A] Where [Mos] = 1 And [Tools] = False", "ACC_A", tDS)
        End If
        ' The progress bar counts the source rows of the current phase and is reset at the start
        ' of each phase.
        Bar1.Maximum = tDS.Tables("ACC_A").Rows.Count
        Bar1.Value = 0
        For A = 0 To tDS.Tables("ACC_A").Rows.Count - 1
            ' Accounts are matched on Code. A source row dated one day after the working row
            ' overwrites it, and equal dates also overwrite because the test is >=. An earlier
            ' source date leaves the working row untouched.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & tDS.Tables("ACC_A").Rows(A).Item("Code").ToString.Replace("'", "''") & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count = 0 Then
                ' A missing account gets an empty working row from Add_Rec_Empty; its result is
                ' the new row's number, which Add_To_Data then fills.
                T_NumRec = CInt(Add_Rec_Empty(10, "ACC_A"))
            Else
                If CDate(tDS.Tables("ACC_A").Rows(A)("LastDate").ToString) >= CDate(DS.Tables("ACC_A").Rows(0)("LastDate").ToString) Then
                    T_NumRec = CInt(DS.Tables("ACC_A").Rows(0)("Number").ToString)
                Else
                    T_NumRec = 0
                End If
            End If
            ' DS is cleared in full before Add_To_Data, so no lookup row from this iteration is
            ' visible to the next one.
            DS.Clear()
            Bar1.Value = Bar1.Value + 1
            Add_To_Data(T_NumRec, "ACC_A", A)
            ' With CheckBox10 checked the source row is removed. Otherwise [Tools] is set true on
            ' it, which the filter above uses to skip it next time. The checkbox is read in every
            ' mode, even when it is hidden.
            If CheckBox10.Checked Then
                tData_Delete("ACC_A", " Where [Number] = " & tDS.Tables("ACC_A").Rows(A)("Number").ToString)
            Else
                tData_UpDate("ACC_A", "[Tools] = " & tChange_To_String(True), " Where [Number] = " & tDS.Tables("ACC_A").Rows(A)("Number").ToString)
            End If
            ' DoEvents lets the form repaint the label and progress bar during the loop.
            ' CmdOk_Click has disabled the buttons, so a second import cannot be started
            ' meanwhile.
            Application.DoEvents()
        Next A
        tDS.Clear()

        '------------------------------------------------ ACC_Z Importing --------------------------------------------------
        Label1.Text = "جاري استيراد جدول مندوبين المبيعات"
        ' ACC_Z rows are matched on Ras and always overwrite, with no LastDate test. Unless
        ' CheckBox10 deletes them, nothing marks them, so every run reads all of them again.
        tRead_To_DataSet("SELECT * FROM [ACC_Z]", "ACC_Z", tDS)
        Bar1.Maximum = tDS.Tables("ACC_Z").Rows.Count
        Bar1.Value = 0
        For J = 0 To tDS.Tables("ACC_Z").Rows.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & tDS.Tables("ACC_Z").Rows(J).Item("Ras").ToString.Replace("'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count = 0 Then
                T_NumRec = CInt(Add_Rec_Empty(9, "ACC_Z"))
            Else
                T_NumRec = DS.Tables("ACC_Z").Rows(0)("Number").ToString
            End If
            DS.Clear()
            Bar1.Value = Bar1.Value + 1
            Add_To_Data(T_NumRec, "ACC_Z", J)
            If CheckBox10.Checked Then
                tData_Delete("ACC_Z", " Where [Number] = " & tDS.Tables("ACC_Z").Rows(J)("Number").ToString)
            End If
            Application.DoEvents()
        Next J
        tDS.Clear()

        '------------------------------------------- Stock_V Importing -------------------------------------------------
        Label1.Text = "جاري استيراد جدول المستودعات"
        ' Stores are matched on Name and always overwritten. As with ACC_Z, the whole table is
        ' read and nothing marks a kept row as imported.
        tRead_To_DataSet("SELECT * FROM [Stock_V]", "Stock_V", tDS)
        Bar1.Maximum = tDS.Tables("Stock_V").Rows.Count
        Bar1.Value = 0
        For B = 0 To tDS.Tables("Stock_V").Rows.Count - 1
            Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & tDS.Tables("Stock_V").Rows(B).Item("Name").ToString.Replace("'", "''") & "'", "Stock_V", DS)
            If DS.Tables("Stock_V").Rows.Count = 0 Then
                T_NumRec = CInt(Add_Rec_Empty(17, "Stock_V"))
            Else
                T_NumRec = DS.Tables("Stock_V").Rows(0)("Number").ToString
            End If
            DS.Clear()
            Bar1.Value = Bar1.Value + 1
            Add_To_Data(T_NumRec, "Stock_V", B)
            If CheckBox10.Checked Then
                tData_Delete("Stock_V", " Where [Number] = " & tDS.Tables("Stock_V").Rows(B)("Number").ToString)
            End If
            Application.DoEvents()
        Next B
        tDS.Clear()

        '-------------------------------------------- Stock_F Importing ------------------------------------------------
        Label1.Text = "جاري استيراد جداول الفواتير"
        ' Only invoices whose CPay is not -1 are taken; -1 is the value this method writes back
        ' when it keeps an imported invoice. Ordering by Date and NumB applies invoices to stock
        ' in date order.
        tRead_To_DataSet("SELECT * FROM [Stock_F] Where [CPay] <> -1 Order By [Date], [NumB]", "Stock_F", tDS)
        Bar1.Maximum = tDS.Tables("Stock_F").Rows.Count
        Bar1.Value = 0
        For C = 0 To tDS.Tables("Stock_F").Rows.Count - 1
            ' Two invoices count as the same when both NumInv and NoInv match, compared as text.
            Read_To_DataSet("SELECT * FROM [Stock_F] Where [NumInv] = '" & tDS.Tables("Stock_F").Rows(C).Item("NumInv").ToString.Replace("'", "''") & "' And " & _
                            "[NoInv] = '" & tDS.Tables("Stock_F").Rows(C).Item("NoInv").ToString.Replace("'", "''") & "'", "Stock_F", DS)
            If DS.Tables("Stock_F").Rows.Count = 0 Then
                ' A new invoice gets an empty working Stock_F row. For CodeInv 0, 1, 2 or 8 it
                ' also gets an empty ACC_D voucher, whose number goes into NumQ. Other kinds keep
                ' NumQ 0 and get no voucher.
                T_NumRec = CInt(Add_Rec_Empty(13, "Stock_F"))
                NumQ = 0
                If CDbl(tDS.Tables("Stock_F").Rows(C)("CodeInv").ToString) = 0 Or CDbl(tDS.Tables("Stock_F").Rows(C)("CodeInv").ToString) = 1 _
                Or CDbl(tDS.Tables("Stock_F").Rows(C)("CodeInv").ToString) = 2 Or CDbl(tDS.Tables("Stock_F").Rows(C)("CodeInv").ToString) = 8 Then
                    NumQ = CInt(Add_Rec_Empty(12, "ACC_D"))
                End If
            Else
                ' Before a newer version of an existing invoice is written, the effects of the
                ' working version (ledger postings and stock calls) are undone and its lines
                ' deleted. This keeps a re-imported invoice from counting twice.
                If CDate(tDS.Tables("Stock_F").Rows(C)("LastDate").ToString) >= CDate(DS.Tables("Stock_F").Rows(0)("LastDate").ToString) Then
                    T_NumRec = CInt(DS.Tables("Stock_F").Rows(0)("Number").ToString)
                    If CDbl(tDS.Tables("Stock_F").Rows(C)("CodeInv").ToString) = 0 Or CDbl(tDS.Tables("Stock_F").Rows(C)("CodeInv").ToString) = 1 _
                    Or CDbl(tDS.Tables("Stock_F").Rows(C)("CodeInv").ToString) = 2 Or CDbl(tDS.Tables("Stock_F").Rows(C)("CodeInv").ToString) = 8 Then
                        ' The voucher already linked to the working invoice is reused through its
                        ' [NumRec] value.
                        NumQ = CInt(DS.Tables("Stock_F").Rows(0)("NumRec").ToString)
                        '------------------------ Saving Data From Balance ---------------------------
                        Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & NumQ, "ACC_D", DS)
                        ' Only a working invoice marked Send has its ACC_E lines replayed with
                        ' Make_HR, in Num order. Each call uses the negated Maden or Daen, as the
                        ' counterpart of the positive calls made when lines are imported below. An
                        ' empty Send value cannot convert to a Boolean and raises an error.
                        If DS.Tables("Stock_F").Rows(0)("Send").ToString Then
                            Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumQ & " Order By [Num]", "ACC_E", DS)
                            For D = 0 To DS.Tables("ACC_E").Rows.Count - 1
                                If Val(DS.Tables("ACC_E").Rows(D).Item("Maden").ToString) <> 0 Then
                                    Make_HR(-Val(DS.Tables("ACC_E").Rows(D).Item("Maden").ToString), _
                                            Val(DS.Tables("ACC_E").Rows(D).Item("SolM").ToString), _
                                                DS.Tables("ACC_E").Rows(D).Item("Money").ToString, True, _
                                                DS.Tables("ACC_E").Rows(D).Item("Code").ToString, _
                                                CInt(DS.Tables("ACC_E").Rows(D).Item("Number").ToString), _
                                                CDate(DS.Tables("ACC_E").Rows(D).Item("Date").ToString))
                                Else
                                    Make_HR(-Val(DS.Tables("ACC_E").Rows(D).Item("Daen").ToString), _
                                                      Val(DS.Tables("ACC_E").Rows(D).Item("SolM").ToString), _
                                                DS.Tables("ACC_E").Rows(D).Item("Money").ToString, False, _
                                                DS.Tables("ACC_E").Rows(D).Item("Code").ToString, _
                                                CInt(DS.Tables("ACC_E").Rows(D).Item("Number").ToString), _
                                                CDate(DS.Tables("ACC_E").Rows(D).Item("Date").ToString))
                                End If
                            Next D
                            ' The ACC_E table in DS is emptied so the later receipts phase starts
                            ' with no leftover lines.
                            DS.Tables("ACC_E").Clear()
                        End If
                        ' If the linked voucher no longer exists in the working database, a new
                        ' empty one is created and NumQ points to it. ACC_E lines are then deleted
                        ' for whichever NumQ is in effect.
                        If DS.Tables("ACC_D").Rows.Count = 0 Then
                            NumQ = CInt(Add_Rec_Empty(12, "ACC_D"))
                        End If
                        DS.Tables("ACC_D").Clear()
                        '-----------------------------------------------------------------------------
                        Data_Delete("ACC_E", " Where [Number] = " & NumQ)
                    Else
                        ' Invoices of other kinds carry no voucher, so NumQ is 0 and the voucher
                        ' import further down is skipped.
                        NumQ = 0
                    End If
                    ' The working lines are read in Num order and undone one by one with the
                    ' Remove_ call that matches the invoice kind. The calls use the working
                    ' invoice's own stored values from DS, not the incoming source values.
                    Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & T_NumRec & " Order By [Num]", "Stock_G", DS)
                    For K = 0 To DS.Tables("Stock_G").Rows.Count - 1
                        ' CodeInv decides how the lines are undone. Kinds 0, 1, 2, 5, 8 and 9 use
                        ' the Remove_Items and gather calls with the invoice totals. Kind 6 uses
                        ' the Remove_Balance and gather variants with SolNet. Kind 7 passes the
                        ' Stock of two adjacent lines. Any other kind triggers no call.
                        Select Case Val(DS.Tables("Stock_F").Rows(0)("CodeInv").ToString)
                            Case 0, 1, 2, 5, 8, 9
                                ' Lines with an empty TypeE go through Remove_Items_Balance with
                                ' the invoice totals. Lines with a TypeE go through
                                ' Remove_Items_Gather, which also receives the line's Gather flag.
                                If DS.Tables("Stock_G").Rows(K)("TypeE").ToString = "" Then
                                    ' Users_Check(11) picks between two call families. When it is
                                    ' true the Type column is passed; otherwise the 11-suffixed
                                    ' variant receives Serial converted with CDbl in that
                                    ' position, so Serial must be numeric in that setting.
                                    If Users_Check(11) Then
                                        Remove_Items_Balance(DS.Tables("Stock_F").Rows(0)("NoInv").ToString, DS.Tables("Stock_F").Rows(0)("Money").ToString, _
                                                             CDbl(DS.Tables("Stock_F").Rows(0)("SolM").ToString), CDbl(DS.Tables("Stock_F").Rows(0)("Total").ToString), _
                                                             CDbl(DS.Tables("Stock_F").Rows(0)("SolOther").ToString), CDbl(DS.Tables("Stock_F").Rows(0)("SolH").ToString), _
                                                             CBool(DS.Tables("Stock_F").Rows(0)("Send").ToString), _
                                                             DS.Tables("Stock_G").Rows(K)("Code").ToString, DS.Tables("Stock_G").Rows(K)("Stock").ToString, _
                                                             DS.Tables("Stock_G").Rows(K)("Mensure").ToString, DS.Tables("Stock_G").Rows(K)("Color").ToString, _
                                                             DS.Tables("Stock_G").Rows(K)("Type").ToString, CDbl(DS.Tables("Stock_G").Rows(K)("Qty").ToString), _
                                                             CDbl(DS.Tables("Stock_G").Rows(K)("Total").ToString), _
                                                             CDbl(DS.Tables("Stock_G").Rows(K)("SolRet").ToString), CInt(DS.Tables("Stock_F").Rows(0)("Number").ToString), _
                                                             DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                    Else
                                        Remove_Items_Balance11(DS.Tables("Stock_F").Rows(0)("NoInv").ToString, DS.Tables("Stock_F").Rows(0)("Money").ToString, _
                                                             CDbl(DS.Tables("Stock_F").Rows(0)("SolM").ToString), CDbl(DS.Tables("Stock_F").Rows(0)("Total").ToString), _
                                                             CDbl(DS.Tables("Stock_F").Rows(0)("SolOther").ToString), CDbl(DS.Tables("Stock_F").Rows(0)("SolH").ToString), _
                                                             CBool(DS.Tables("Stock_F").Rows(0)("Send").ToString), _
                                                             DS.Tables("Stock_G").Rows(K)("Code").ToString, DS.Tables("Stock_G").Rows(K)("Stock").ToString, _
                                                             DS.Tables("Stock_G").Rows(K)("Mensure").ToString, DS.Tables("Stock_G").Rows(K)("Color").ToString, _
                                                             CDbl(DS.Tables("Stock_G").Rows(K)("Serial").ToString), CDbl(DS.Tables("Stock_G").Rows(K)("Qty").ToString), _
                                                             CDbl(DS.Tables("Stock_G").Rows(K)("Total").ToString), _
                                                             CDbl(DS.Tables("Stock_G").Rows(K)("SolRet").ToString), CInt(DS.Tables("Stock_F").Rows(0)("Number").ToString), _
                                                             DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                    End If
                                Else
                                    If Users_Check(11) Then
                                        Remove_Items_Gather(DS.Tables("Stock_F").Rows(0)("NoInv").ToString, DS.Tables("Stock_F").Rows(0)("Money").ToString, _
                                                            CDbl(DS.Tables("Stock_F").Rows(0)("SolM").ToString), CBool(DS.Tables("Stock_F").Rows(0)("Send").ToString), _
                                                            DS.Tables("Stock_G").Rows(K)("Code").ToString, DS.Tables("Stock_G").Rows(K)("Stock").ToString, _
                                                            DS.Tables("Stock_G").Rows(K)("Mensure").ToString, DS.Tables("Stock_G").Rows(K)("Color").ToString, _
                                                            DS.Tables("Stock_G").Rows(K)("Type").ToString, CDbl(DS.Tables("Stock_G").Rows(K)("Qty").ToString), _
                                                            CDbl(DS.Tables("Stock_G").Rows(K)("Total").ToString), CBool(DS.Tables("Stock_G").Rows(K)("Gather").ToString), _
                                                            CInt(DS.Tables("Stock_F").Rows(0)("Number").ToString), DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                    Else
                                        Remove_Items_Gather11(DS.Tables("Stock_F").Rows(0)("NoInv").ToString, DS.Tables("Stock_F").Rows(0)("Money").ToString, _
                                                            CDbl(DS.Tables("Stock_F").Rows(0)("SolM").ToString), CBool(DS.Tables("Stock_F").Rows(0)("Send").ToString), _
                                                            DS.Tables("Stock_G").Rows(K)("Code").ToString, DS.Tables("Stock_G").Rows(K)("Stock").ToString, _
                                                            DS.Tables("Stock_G").Rows(K)("Mensure").ToString, DS.Tables("Stock_G").Rows(K)("Color").ToString, _
                                                            CDbl(DS.Tables("Stock_G").Rows(K)("Serial").ToString), CDbl(DS.Tables("Stock_G").Rows(K)("Qty").ToString), _
                                                            CDbl(DS.Tables("Stock_G").Rows(K)("Total").ToString), CBool(DS.Tables("Stock_G").Rows(K)("Gather").ToString), _
                                                            CInt(DS.Tables("Stock_F").Rows(0)("Number").ToString), DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                    End If
                                End If
                            ' Kind 6 uses the Remove_Balance_Items family. It receives the line
                            ' VAT as a Byte, so VAT must fit in 0 to 255, plus the invoice SolNet
                            ' and SolOther.
                            Case 6
                                If DS.Tables("Stock_G").Rows(K)("TypeE").ToString = "" Then
                                    If Users_Check(11) Then
                                        Remove_Balance_Items(CByte(DS.Tables("Stock_G").Rows(K)("VAT").ToString), CDbl(DS.Tables("Stock_F").Rows(0)("SolNet").ToString), _
                                                    CDbl(DS.Tables("Stock_F").Rows(0)("SolOther").ToString), _
                                                    CBool(DS.Tables("Stock_F").Rows(0)("Send").ToString), DS.Tables("Stock_G").Rows(K)("Code").ToString, _
                                                    DS.Tables("Stock_G").Rows(K)("Stock").ToString, DS.Tables("Stock_G").Rows(K)("Mensure").ToString, _
                                                    DS.Tables("Stock_G").Rows(K)("Color").ToString, DS.Tables("Stock_G").Rows(K)("Type").ToString, _
                                                    CDbl(DS.Tables("Stock_G").Rows(K)("Qty").ToString), CDbl(DS.Tables("Stock_G").Rows(K)("Total").ToString), _
                                                    DS.Tables("Stock_F").Rows(0)("Money").ToString, CDbl(DS.Tables("Stock_F").Rows(0)("SolM").ToString), _
                                                    CInt(DS.Tables("Stock_F").Rows(0)("Number").ToString), DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                    Else
                                        Remove_Balance_Items11(CByte(DS.Tables("Stock_G").Rows(K)("VAT").ToString), CDbl(DS.Tables("Stock_F").Rows(0)("SolNet").ToString), _
                                                    CDbl(DS.Tables("Stock_F").Rows(0)("SolOther").ToString), _
                                                    CBool(DS.Tables("Stock_F").Rows(0)("Send").ToString), DS.Tables("Stock_G").Rows(K)("Code").ToString, _
                                                    DS.Tables("Stock_G").Rows(K)("Stock").ToString, DS.Tables("Stock_G").Rows(K)("Mensure").ToString, _
                                                    DS.Tables("Stock_G").Rows(K)("Color").ToString, CDbl(DS.Tables("Stock_G").Rows(K)("Serial").ToString), _
                                                    CDbl(DS.Tables("Stock_G").Rows(K)("Qty").ToString), CDbl(DS.Tables("Stock_G").Rows(K)("Total").ToString), _
                                                    DS.Tables("Stock_F").Rows(0)("Money").ToString, CDbl(DS.Tables("Stock_F").Rows(0)("SolM").ToString), _
                                                    CInt(DS.Tables("Stock_F").Rows(0)("Number").ToString), DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                    End If
                                Else
                                    If Users_Check(11) Then
                                        Remove_Gather_Items(CBool(DS.Tables("Stock_F").Rows(0)("Send").ToString), _
                                                    DS.Tables("Stock_G").Rows(K)("Code").ToString, DS.Tables("Stock_G").Rows(K)("Stock").ToString, _
                                                    DS.Tables("Stock_G").Rows(K)("Mensure").ToString, DS.Tables("Stock_G").Rows(K)("Color").ToString, _
                                                    DS.Tables("Stock_G").Rows(K)("Type").ToString, CDbl(DS.Tables("Stock_G").Rows(K)("Qty").ToString), _
                                                    CDbl(DS.Tables("Stock_G").Rows(K)("Total").ToString), CBool(DS.Tables("Stock_G").Rows(K)("Gather").ToString), _
                                                    DS.Tables("Stock_F").Rows(0)("Money").ToString, CDbl(DS.Tables("Stock_F").Rows(0)("SolM").ToString), _
                                                    CInt(DS.Tables("Stock_F").Rows(0)("Number").ToString), DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                    Else
                                        Remove_Gather_Items11(CBool(DS.Tables("Stock_F").Rows(0)("Send").ToString), _
                                                    DS.Tables("Stock_G").Rows(K)("Code").ToString, DS.Tables("Stock_G").Rows(K)("Stock").ToString, _
                                                    DS.Tables("Stock_G").Rows(K)("Mensure").ToString, DS.Tables("Stock_G").Rows(K)("Color").ToString, _
                                                    CDbl(DS.Tables("Stock_G").Rows(K)("Serial").ToString), CDbl(DS.Tables("Stock_G").Rows(K)("Qty").ToString), _
                                                    CDbl(DS.Tables("Stock_G").Rows(K)("Total").ToString), CBool(DS.Tables("Stock_G").Rows(K)("Gather").ToString), _
                                                    DS.Tables("Stock_F").Rows(0)("Money").ToString, CDbl(DS.Tables("Stock_F").Rows(0)("SolM").ToString), _
                                                    CInt(DS.Tables("Stock_F").Rows(0)("Number").ToString), DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                    End If
                                End If
                            ' Kind 7 lines come in pairs: row K supplies the item, quantity and
                            ' first Stock, and row K+1 supplies the second Stock. The pair must be
                            ' adjacent in Num order and the line count even, or Rows(K + 1) raises
                            ' an error.
                            Case 7
                                If Users_Check(11) Then
                                    Remove_Moving_Items(CBool(DS.Tables("Stock_F").Rows(0)("Send").ToString), DS.Tables("Stock_G").Rows(K)("Code").ToString, _
                                                DS.Tables("Stock_G").Rows(K)("Stock").ToString, DS.Tables("Stock_G").Rows(K + 1)("Stock").ToString, _
                                                DS.Tables("Stock_G").Rows(K)("Mensure").ToString, DS.Tables("Stock_G").Rows(K)("Color").ToString, _
                                                DS.Tables("Stock_G").Rows(K)("Type").ToString, CDbl(DS.Tables("Stock_G").Rows(K)("Qty").ToString), _
                                                DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                Else
                                    Remove_Moving_Items11(CBool(DS.Tables("Stock_F").Rows(0)("Send").ToString), DS.Tables("Stock_G").Rows(K)("Code").ToString, _
                                                DS.Tables("Stock_G").Rows(K)("Stock").ToString, DS.Tables("Stock_G").Rows(K + 1)("Stock").ToString, _
                                                DS.Tables("Stock_G").Rows(K)("Mensure").ToString, DS.Tables("Stock_G").Rows(K)("Color").ToString, _
                                                CDbl(DS.Tables("Stock_G").Rows(K)("Serial").ToString), CDbl(DS.Tables("Stock_G").Rows(K)("Qty").ToString), _
                                                DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                End If
                                ' Changing the loop variable inside a For loop is allowed in VB.
                                ' Together with Next it moves K past the second row of the pair,
                                ' so a pair at rows 0 and 1 is handled once and the loop continues
                                ' at row 2.
                                K = K + 1
                        End Select
                    Next K
                    ' With the old effects undone, the working lines are removed, along with the
                    ' Stock_D rows linked to this invoice by a non-empty CodeB. The incoming lines
                    ' are inserted fresh below.
                    DS.Tables("Stock_G").Clear()
                    Data_Delete("Stock_G", " Where [Number] = " & T_NumRec)
                    Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & T_NumRec)
                Else
                    ' When the working copy is newer, T_NumRec 0 makes Add_To_Data skip the header
                    ' and the block below skip lines and voucher. The source invoice is still
                    ' deleted or marked as imported further down.
                    T_NumRec = 0
                    NumQ = 0
                End If
            End If
            ' Every DS table is emptied before the header is written, so the working-line reads
            ' below start from nothing.
            DS.Clear()
            Bar1.Value = Bar1.Value + 1
            ' Writes the invoice header, including [NumRec] = NumQ; with T_NumRec 0 nothing is
            ' written.
            Add_To_Data(T_NumRec, "Stock_F", C)
            If T_NumRec > 0 Then
                '------------------------------------------------ Stock_G Importing -------------------------------------------------
                SumRate = 0
                ' R and SolRet are per line and SumRate is per invoice; resetting them here keeps
                ' the previous invoice's values out of this one.
                SolRet = 0
                R = 0
                ' Source lines are selected by the source invoice Number and inserted under the
                ' working number T_NumRec, because the two databases number invoices
                ' independently.
                tRead_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & tDS.Tables("Stock_F").Rows(C).Item("Number").ToString & " Order By [Num]", "Stock_G", tDS)
                For D = 0 To tDS.Tables("Stock_G").Rows.Count - 1
                    Add_To_Data(T_NumRec, "Stock_G", D)
                Next D
                tDS.Tables("Stock_G").Clear()
                ' The lines are read back from the working database so the stock calls below see
                ' the stored values, including the NumCode resolved from the working Stock_A.
                Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & T_NumRec & " Order By [Num]", "Stock_G", DS)
                For D = 0 To DS.Tables("Stock_G").Rows.Count - 1
                    ' The kind comes from the source header, which is the version just written to
                    ' the working database.
                    Select Case Val(tDS.Tables("Stock_F").Rows(C).Item("CodeInv").ToString)
                        Case 0, 1, 2, 5, 8, 9
                            ' FoFo is set to the source invoice index because the Stock_D case of
                            ' Add_To_Data reads the header through it. This overrides whatever
                            ' value the Stock_F account lookup left there.
                            FoFo = C
                            ' One Stock_D row is inserted for every line, gather or not, before
                            ' that line's stock call.
                            Add_To_Data(T_NumRec, "Stock_D", D)
                            If DS.Tables("Stock_G").Rows(D).Item("TypeE").ToString = "" Then
                                If Val(tDS.Tables("Stock_F").Rows(C).Item("Total").ToString) <> 0 Then
                                    ' R gives the line its share of SolOther minus SolH, in
                                    ' proportion to line Total over invoice Total, rounded to
                                    ' Users_Digits. A line Total of 200 on an invoice Total of
                                    ' 1000, with SolOther 60 and SolH 10, gives 200 × 50 / 1000 =
                                    ' 10. A zero invoice Total sets R to 0 instead of dividing.
                                    R = Math.Round(Val(DS.Tables("Stock_G").Rows(D).Item("Total").ToString) * (Val(tDS.Tables("Stock_F").Rows(C).Item("SolOther").ToString) - Val(tDS.Tables("Stock_F").Rows(C).Item("SolH").ToString)) / Val(tDS.Tables("Stock_F").Rows(C).Item("Total").ToString), Users_Digits)
                                Else
                                    R = 0
                                End If
                                ' Add_Items_Balance receives SolRet after R. Whatever SolRet holds
                                ' when the call returns is stored on the line and added to SumRate
                                ' below.
                                If Users_Check(11) Then
                                    Add_Items_Balance(tDS.Tables("Stock_F").Rows(C).Item("NoInv").ToString, _
                                                  tDS.Tables("Stock_F").Rows(C).Item("Money").ToString, _
                                                  Val(tDS.Tables("Stock_F").Rows(C).Item("SolM").ToString), R, _
                                                  CBool(tDS.Tables("Stock_F").Rows(C).Item("Send").ToString), _
                                                  DS.Tables("Stock_G").Rows(D).Item("Code").ToString, _
                                                  DS.Tables("Stock_G").Rows(D).Item("Stock").ToString, _
                                                  DS.Tables("Stock_G").Rows(D).Item("Mensure").ToString, _
                                                  DS.Tables("Stock_G").Rows(D).Item("Color").ToString, _
                                                  DS.Tables("Stock_G").Rows(D).Item("Type").ToString, _
                                                  Val(DS.Tables("Stock_G").Rows(D).Item("Qty").ToString), _
                                                  Val(DS.Tables("Stock_G").Rows(D).Item("UPrice").ToString), _
                                                  Val(DS.Tables("Stock_G").Rows(D).Item("Total").ToString), SolRet, _
                                                  T_NumRec, CDate(tDS.Tables("Stock_F").Rows(C).Item("Date").ToString), _
                                                  tDS.Tables("Stock_F").Rows(C).Item("Pay").ToString)
                                Else
                                    Add_Items_Balance11(tDS.Tables("Stock_F").Rows(C).Item("NoInv").ToString, _
                                                  tDS.Tables("Stock_F").Rows(C).Item("Money").ToString, _
                                                  Val(tDS.Tables("Stock_F").Rows(C).Item("SolM").ToString), R, _
                                                  CBool(tDS.Tables("Stock_F").Rows(C).Item("Send").ToString), _
                                                  DS.Tables("Stock_G").Rows(D).Item("Code").ToString, _
                                                  DS.Tables("Stock_G").Rows(D).Item("Stock").ToString, _
                                                  DS.Tables("Stock_G").Rows(D).Item("Mensure").ToString, _
                                                  DS.Tables("Stock_G").Rows(D).Item("Color").ToString, _
                                                  Val(DS.Tables("Stock_G").Rows(D).Item("Serial").ToString), _
                                                  Val(DS.Tables("Stock_G").Rows(D).Item("Type").ToString), _
                                                  Val(DS.Tables("Stock_G").Rows(D).Item("Qty").ToString), _
                                                  Val(DS.Tables("Stock_G").Rows(D).Item("UPrice").ToString), _
                                                  Val(DS.Tables("Stock_G").Rows(D).Item("Total").ToString), SolRet, _
                                                  T_NumRec, CDate(tDS.Tables("Stock_F").Rows(C).Item("Date").ToString), _
                                                  tDS.Tables("Stock_F").Rows(C).Item("Pay").ToString)
                                End If
                                ' The line is found by invoice number and Num, restricted to an
                                ' empty TypeE, and its SolRet is set to the rounded value.
                                Data_UpDate("Stock_G", "SolRet = " & Math.Round(SolRet, Users_Digits), " Where [TypeE] = '' And [Number] = " & T_NumRec & " And [Num] = " & Val(DS.Tables("Stock_G").Rows(D).Item("Num").ToString))
                                ' The running total is rounded after each addition. With
                                ' Users_Digits 2, line values 1.234 and 2.342 give 1.23 and then
                                ' 3.57.
                                SumRate = Math.Round(SumRate + SolRet, Users_Digits)
                            Else
                                ' Lines with a TypeE go through the gather call. It receives the
                                ' working item number (NumCode) instead of the code, and False
                                ' where the balance call passes SolRet. These lines add nothing to
                                ' SumRate.
                                If Users_Check(11) Then
                                    Add_Items_Gather(T_NumRec, tDS.Tables("Stock_F").Rows(C).Item("NoInv").ToString, _
                                                  tDS.Tables("Stock_F").Rows(C).Item("Money").ToString, _
                                                  Val(tDS.Tables("Stock_F").Rows(C).Item("SolM").ToString), _
                                                  CBool(tDS.Tables("Stock_F").Rows(C).Item("Send").ToString), _
                                                  CInt(DS.Tables("Stock_G").Rows(D).Item("NumCode").ToString), _
                                                  DS.Tables("Stock_G").Rows(D).Item("Stock").ToString, _
                                                  DS.Tables("Stock_G").Rows(D).Item("Mensure").ToString, _
                                                  DS.Tables("Stock_G").Rows(D).Item("Color").ToString, _
                                                  DS.Tables("Stock_G").Rows(D).Item("Type").ToString, _
                                                  Val(DS.Tables("Stock_G").Rows(D).Item("Qty").ToString), _
                                                  CBool(DS.Tables("Stock_G").Rows(D).Item("Gather").ToString), _
                                                  Val(DS.Tables("Stock_G").Rows(D).Item("UPrice").ToString), False, _
                                                  CDate(tDS.Tables("Stock_F").Rows(C).Item("Date").ToString), _
                                                  tDS.Tables("Stock_F").Rows(C).Item("Pay").ToString)
                                Else
                                    Add_Items_Gather11(T_NumRec, tDS.Tables("Stock_F").Rows(C).Item("NoInv").ToString, _
                                                  tDS.Tables("Stock_F").Rows(C).Item("Money").ToString, _
                                                  Val(tDS.Tables("Stock_F").Rows(C).Item("SolM").ToString), _
                                                  CBool(tDS.Tables("Stock_F").Rows(C).Item("Send").ToString), _
                                                  CInt(DS.Tables("Stock_G").Rows(D).Item("NumCode").ToString), _
                                                  DS.Tables("Stock_G").Rows(D).Item("Stock").ToString, _
                                                  DS.Tables("Stock_G").Rows(D).Item("Mensure").ToString, _
                                                  DS.Tables("Stock_G").Rows(D).Item("Color").ToString, _
                                                  Val(DS.Tables("Stock_G").Rows(D).Item("Serial").ToString), _
                                                  Val(DS.Tables("Stock_G").Rows(D).Item("Type").ToString), _
                                                  Val(DS.Tables("Stock_G").Rows(D).Item("Qty").ToString), _
                                                  CBool(DS.Tables("Stock_G").Rows(D).Item("Gather").ToString), _
                                                  Val(DS.Tables("Stock_G").Rows(D).Item("UPrice").ToString), False, _
                                                  CDate(tDS.Tables("Stock_F").Rows(C).Item("Date").ToString), _
                                                  tDS.Tables("Stock_F").Rows(C).Item("Pay").ToString)
                                End If
                            End If
                            ' The invoice SolRet is rewritten with SumRate after every line of
                            ' these kinds, so once the loop ends it holds the sum over all lines
                            ' with an empty TypeE.
                            Data_UpDate("Stock_F", "SolRet = " & Math.Round(SumRate, Users_Digits), " Where [Number] = " & T_NumRec)
                        Case 6
                            If DS.Tables("Stock_G").Rows(D).Item("TypeE").ToString = "" Then
                                ' Kind 6 spreads only SolOther, in proportion to line Total over
                                ' the invoice SolNet. A line of 300 with SolOther 45 and SolNet
                                ' 900 gives 300 × 45 / 900 = 15. A SolNet of 0 gives R 0.
                                If Val(tDS.Tables("Stock_F").Rows(C).Item("SolNet").ToString) <> 0 Then
                                    R = Math.Round(Val(DS.Tables("Stock_G").Rows(D).Item("Total").ToString) * Val(tDS.Tables("Stock_F").Rows(C).Item("SolOther").ToString) / Val(tDS.Tables("Stock_F").Rows(C).Item("SolNet").ToString), Users_Digits)
                                Else
                                    R = 0
                                End If
                                If Users_Check(11) Then
                                    ' VAT is rounded with Math.Round before being passed, and kind
                                    ' 6 leaves SolRet and SumRate untouched.
                                    Add_Balance_Items(Math.Round(Val(DS.Tables("Stock_G").Rows(D).Item("VAT").ToString)), R, _
                                                      CBool(tDS.Tables("Stock_F").Rows(C).Item("Send").ToString), _
                                                      DS.Tables("Stock_G").Rows(D).Item("Code").ToString, _
                                                      DS.Tables("Stock_G").Rows(D).Item("Stock").ToString, _
                                                      DS.Tables("Stock_G").Rows(D).Item("Mensure").ToString, _
                                                      DS.Tables("Stock_G").Rows(D).Item("Color").ToString, _
                                                      DS.Tables("Stock_G").Rows(D).Item("Type").ToString, _
                                                      Val(DS.Tables("Stock_G").Rows(D).Item("Qty").ToString), _
                                                      Val(DS.Tables("Stock_G").Rows(D).Item("UPrice").ToString), _
                                                      Val(DS.Tables("Stock_G").Rows(D).Item("Total").ToString), _
                                                      tDS.Tables("Stock_F").Rows(C).Item("Money").ToString, _
                                                      CDbl(tDS.Tables("Stock_F").Rows(C).Item("SolM").ToString), T_NumRec, _
                                                      CDate(tDS.Tables("Stock_F").Rows(C).Item("Date").ToString), _
                                                      tDS.Tables("Stock_F").Rows(C).Item("Pay").ToString)
                                Else
                                    Add_Balance_Items11(Math.Round(Val(DS.Tables("Stock_G").Rows(D).Item("VAT").ToString)), R, _
                                                      CBool(tDS.Tables("Stock_F").Rows(C).Item("Send").ToString), _
                                                      DS.Tables("Stock_G").Rows(D).Item("Code").ToString, _
                                                      DS.Tables("Stock_G").Rows(D).Item("Stock").ToString, _
                                                      DS.Tables("Stock_G").Rows(D).Item("Mensure").ToString, _
                                                      DS.Tables("Stock_G").Rows(D).Item("Color").ToString, _
                                                      Val(DS.Tables("Stock_G").Rows(D).Item("Serial").ToString), _
                                                      Val(DS.Tables("Stock_G").Rows(D).Item("Type").ToString), _
                                                      Val(DS.Tables("Stock_G").Rows(D).Item("Qty").ToString), _
                                                      Val(DS.Tables("Stock_G").Rows(D).Item("UPrice").ToString), _
                                                      Val(DS.Tables("Stock_G").Rows(D).Item("Total").ToString), _
                                                      tDS.Tables("Stock_F").Rows(C).Item("Money").ToString, _
                                                      CDbl(tDS.Tables("Stock_F").Rows(C).Item("SolM").ToString), T_NumRec, _
                                                      CDate(tDS.Tables("Stock_F").Rows(C).Item("Date").ToString), _
                                                      tDS.Tables("Stock_F").Rows(C).Item("Pay").ToString)
                                End If
                            Else
                                If Users_Check(11) Then
                                    Add_Gather_Items(T_NumRec, CBool(tDS.Tables("Stock_F").Rows(C).Item("Send").ToString), _
                                                      CInt(DS.Tables("Stock_G").Rows(D).Item("NumCode").ToString), _
                                                      DS.Tables("Stock_G").Rows(D).Item("Stock").ToString, _
                                                      DS.Tables("Stock_G").Rows(D).Item("Mensure").ToString, _
                                                      DS.Tables("Stock_G").Rows(D).Item("Color").ToString, _
                                                      DS.Tables("Stock_G").Rows(D).Item("Type").ToString, _
                                                      Val(DS.Tables("Stock_G").Rows(D).Item("Qty").ToString), _
                                                      CBool(DS.Tables("Stock_G").Rows(D).Item("Gather").ToString), _
                                                      Val(DS.Tables("Stock_G").Rows(D).Item("UPrice").ToString), False, tDS.Tables("Stock_F").Rows(C).Item("Money").ToString, _
                                                      CDbl(tDS.Tables("Stock_F").Rows(C).Item("SolM").ToString), CDate(tDS.Tables("Stock_F").Rows(C).Item("Date").ToString), _
                                                      tDS.Tables("Stock_F").Rows(C).Item("Pay").ToString)
                                Else
                                    Add_Gather_Items11(T_NumRec, CBool(tDS.Tables("Stock_F").Rows(C).Item("Send").ToString), _
                                                      CInt(DS.Tables("Stock_G").Rows(D).Item("NumCode").ToString), _
                                                      DS.Tables("Stock_G").Rows(D).Item("Stock").ToString, _
                                                      DS.Tables("Stock_G").Rows(D).Item("Mensure").ToString, _
                                                      DS.Tables("Stock_G").Rows(D).Item("Color").ToString, _
                                                      Val(DS.Tables("Stock_G").Rows(D).Item("Serial").ToString), _
                                                      Val(DS.Tables("Stock_G").Rows(D).Item("Type").ToString), _
                                                      Val(DS.Tables("Stock_G").Rows(D).Item("Qty").ToString), _
                                                      CBool(DS.Tables("Stock_G").Rows(D).Item("Gather").ToString), _
                                                      Val(DS.Tables("Stock_G").Rows(D).Item("UPrice").ToString), False, tDS.Tables("Stock_F").Rows(C).Item("Money").ToString, _
                                                      CDbl(tDS.Tables("Stock_F").Rows(C).Item("SolM").ToString), CDate(tDS.Tables("Stock_F").Rows(C).Item("Date").ToString), _
                                                      tDS.Tables("Stock_F").Rows(C).Item("Pay").ToString)
                                End If
                            End If
                        ' As in the undo loop, kind 7 lines are taken two at a time, and the
                        ' second row supplies only its Stock. An odd line count makes Rows(D + 1)
                        ' fail.
                        Case 7
                            If Users_Check(11) Then
                                Add_Moving_Items(CBool(tDS.Tables("Stock_F").Rows(C).Item("Send").ToString), _
                                                  DS.Tables("Stock_G").Rows(D).Item("Code").ToString, _
                                                  DS.Tables("Stock_G").Rows(D).Item("Stock").ToString, _
                                                  DS.Tables("Stock_G").Rows(D + 1).Item("Stock").ToString, _
                                                  DS.Tables("Stock_G").Rows(D).Item("Mensure").ToString, _
                                                  DS.Tables("Stock_G").Rows(D).Item("Color").ToString, _
                                                  DS.Tables("Stock_G").Rows(D).Item("Type").ToString, _
                                                  Val(DS.Tables("Stock_G").Rows(D).Item("Qty").ToString), _
                                                  tDS.Tables("Stock_F").Rows(C).Item("Pay").ToString)
                            Else
                                Add_Moving_Items11(CBool(tDS.Tables("Stock_F").Rows(C).Item("Send").ToString), _
                                                  DS.Tables("Stock_G").Rows(D).Item("Code").ToString, _
                                                  DS.Tables("Stock_G").Rows(D).Item("Stock").ToString, _
                                                  DS.Tables("Stock_G").Rows(D + 1).Item("Stock").ToString, _
                                                  DS.Tables("Stock_G").Rows(D).Item("Mensure").ToString, _
                                                  DS.Tables("Stock_G").Rows(D).Item("Color").ToString, _
                                                  Val(DS.Tables("Stock_G").Rows(D).Item("Serial").ToString), _
                                                  Val(DS.Tables("Stock_G").Rows(D).Item("Qty").ToString), _
                                                  tDS.Tables("Stock_F").Rows(C).Item("Pay").ToString)
                            End If
                            ' Skips the second row of the pair, the same way K = K + 1 does in the
                            ' undo loop.
                            D = D + 1
                    End Select
                Next D
                ' The working lines are no longer needed; the table is cleared so the next
                ' invoice's read starts empty.
                DS.Tables("Stock_G").Clear()
                '-------------------------------------------------------------------------------
                t_NumInv = T_NumRec
                ' Only kinds 0, 1, 2 and 8 have a voucher, so only they reach this block with a
                ' non-zero NumQ. t_NumInv already holds the working invoice number, so the voucher
                ' header written next records which working invoice it belongs to.
                If NumQ <> 0 Then
                    ' The source voucher is the one the source invoice points to through its
                    ' NumRec; it is written onto working voucher NumQ from row 0.
                    tRead_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & tDS.Tables("Stock_F").Rows(C)("NumRec").ToString, "ACC_D", tDS)
                    Add_To_Data(NumQ, "ACC_D", 0)
                    tDS.Tables("ACC_D").Clear()
                    '------------------------------------------------------ ACC_E Importing -------------------------------------------------
                    tRead_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & tDS.Tables("Stock_F").Rows(C)("NumRec").ToString & " Order By [Num]", "ACC_E", tDS)
                    For D = 0 To tDS.Tables("ACC_E").Rows.Count - 1
                        ' A line with a non-zero NumDoc refers to an invoice, and here that
                        ' invoice is the one just imported, so the link is replaced with the
                        ' working number T_NumRec. Lines with NumDoc 0 keep 0.
                        t_NumInv = tDS.Tables("ACC_E").Rows(D).Item("NumDoc").ToString
                        If t_NumInv <> 0 Then t_NumInv = T_NumRec
                        ' Each source line is inserted under the working voucher and then posted
                        ' with Make_HR. A non-zero Maden is posted with True; otherwise a non-zero
                        ' Daen is posted with False. A line with both amounts zero is inserted but
                        ' not posted.
                        Add_To_Data(NumQ, "ACC_E", D)
                        If Val(tDS.Tables("ACC_E").Rows(D)("Maden").ToString) <> 0 Then
                            Make_HR(Val(tDS.Tables("ACC_E").Rows(D)("Maden").ToString), Val(tDS.Tables("ACC_E").Rows(D)("SolM").ToString), _
                            tDS.Tables("ACC_E").Rows(D)("Money").ToString, True, tDS.Tables("ACC_E").Rows(D)("Code").ToString, _
                            NumQ, CDate(tDS.Tables("ACC_E").Rows(D)("Date").ToString))
                        Else
                            If Val(tDS.Tables("ACC_E").Rows(D)("Daen").ToString) <> 0 Then
                                Make_HR(Val(tDS.Tables("ACC_E").Rows(D)("Daen").ToString), Val(tDS.Tables("ACC_E").Rows(D)("SolM").ToString), _
                                tDS.Tables("ACC_E").Rows(D)("Money").ToString, False, tDS.Tables("ACC_E").Rows(D)("Code").ToString, _
                                NumQ, CDate(tDS.Tables("ACC_E").Rows(D)("Date").ToString))
                            End If
                        End If
                    Next D
                    ' The source lines are cleared so the next invoice reads only its own voucher
                    ' lines into tDS.
                    tDS.Tables("ACC_E").Clear()
                End If
            End If
            '---------------------------------------------------------------------------------------------------------------------------------
            If CheckBox10.Checked Then
                ' The source invoice is consumed whether or not the working copy was updated. With
                ' CheckBox10 its header, lines and Stock_D rows are deleted; otherwise CPay is set
                ' to -1 so the filter above skips it next run.
                tData_Delete("Stock_F", " Where [Number] = " & tDS.Tables("Stock_F").Rows(C).Item("Number").ToString)
                tData_Delete("Stock_G", " Where [Number] = " & tDS.Tables("Stock_F").Rows(C).Item("Number").ToString)
                tData_Delete("Stock_D", " Where [NumInv] = " & tDS.Tables("Stock_F").Rows(C)("Number").ToString)
            Else
                tData_UpDate("Stock_F", "[CPay] = -1", " Where [Number] = " & tDS.Tables("Stock_F").Rows(C)("Number").ToString)
            End If
            ' For the voucher-bearing kinds the source voucher is consumed as well. It is either
            ' deleted with its ACC_E lines and related Stock_D rows, or marked Audited. Either way
            ' the receipts phase, which reads only unaudited vouchers, will not take it again.
            If CDbl(tDS.Tables("Stock_F").Rows(C)("CodeInv").ToString) = 0 Or CDbl(tDS.Tables("Stock_F").Rows(C)("CodeInv").ToString) = 1 _
            Or CDbl(tDS.Tables("Stock_F").Rows(C)("CodeInv").ToString) = 2 Or CDbl(tDS.Tables("Stock_F").Rows(C)("CodeInv").ToString) = 8 Then
            '------------------------------------------------------ ACC_D Importing -------------------------------------------------
                If CheckBox10.Checked Then
                    tData_Delete("ACC_D", " Where [Number] = " & tDS.Tables("Stock_F").Rows(C)("NumRec").ToString)
                    tData_Delete("ACC_E", " Where [Number] = " & tDS.Tables("Stock_F").Rows(C)("NumRec").ToString)
                    tData_Delete("Stock_D", " Where [NumInv] = 0 And [CodeA] = '' And [UPrice] = " & tDS.Tables("Stock_F").Rows(C).Item("NumRec").ToString)
                Else
                    tData_UpDate("ACC_D", "[Audit] = " & tChange_To_String(True), " Where [Number] = " & tDS.Tables("Stock_F").Rows(C).Item("NumRec").ToString)
                End If
            End If
            ' DoEvents lets the form repaint once per invoice.
            Application.DoEvents()
        Next C
        tDS.Clear()

        '------------------------------------------------- ACC_D Importing ----------------------------------------------
        Label1.Text = "جاري استيراد جداول الإيصالات"
        ' Reads vouchers with [Code] = 2 that are not yet audited, using the same
        ' string-or-literal rule for the flag as the account filter. Vouchers consumed in the
        ' invoice phase are already excluded.
        If tDatabaseType = 0 Or tDatabaseType = 3 Then
            tRead_To_DataSet("SELECT * FROM [ACC_D] Where ([Audit] = 'False' Or [Audit] = 'false') And [Code] = 2", "ACC_D", tDS)
        Else
            tRead_To_DataSet("SELECT * FROM [ACC_D] Where [Code] = 2 And [Audit] = False", "ACC_D", tDS)
        End If
        Bar1.Maximum = tDS.Tables("ACC_D").Rows.Count
        Bar1.Value = 0
        For E = 0 To tDS.Tables("ACC_D").Rows.Count - 1
            ' Vouchers are matched on NumRec and NoInv, both compared as text.
            Read_To_DataSet("SELECT * FROM [ACC_D] Where [NumRec] = '" & tDS.Tables("ACC_D").Rows(E).Item("NumRec").ToString.Replace("'", "''") & "' And " & _
                            "[NoInv] = '" & tDS.Tables("ACC_D").Rows(E).Item("NoInv").ToString.Replace("'", "''") & "'", "ACC_D", DS)
            If DS.Tables("ACC_D").Rows.Count = 0 Then
                ' A missing voucher gets a fresh empty ACC_D row.
                T_NumRec = CInt(Add_Rec_Empty(12, "ACC_D"))
            Else
                ' When the source voucher is not older, the working one is reused, and its earlier
                ' postings are undone before its lines are replaced.
                If CDate(tDS.Tables("ACC_D").Rows(E)("LastDate").ToString) >= CDate(DS.Tables("ACC_D").Rows(0)("LastDate").ToString) Then
                    T_NumRec = CInt(DS.Tables("ACC_D").Rows(0)("Number").ToString)
                    ' For a sent voucher, every working ACC_E line is undone with three calls, all
                    ' using negated amounts. Make_HR runs on the line's Code, Make_HR runs on the
                    ' voucher's CodeD with the opposite flag, and Ins_To_Pay follows, mirroring
                    ' the three calls made on import below.
                    If CBool(DS.Tables("ACC_D").Rows(0)("Send").ToString) Then
                        Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & T_NumRec & " Order By [Num]", "ACC_E", DS)
                        For F = 0 To DS.Tables("ACC_E").Rows.Count - 1
                            If Val(DS.Tables("ACC_E").Rows(F).Item("Maden").ToString) <> 0 Then
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(F).Item("Maden").ToString), _
                                                  Val(DS.Tables("ACC_E").Rows(F).Item("SolM").ToString), _
                                            DS.Tables("ACC_E").Rows(F).Item("Money").ToString, True, _
                                            DS.Tables("ACC_E").Rows(F).Item("Code").ToString, _
                                            CInt(DS.Tables("ACC_E").Rows(F).Item("Number").ToString), _
                                            CDate(DS.Tables("ACC_E").Rows(F).Item("Date").ToString))
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(F).Item("Maden").ToString), _
                                                  Val(DS.Tables("ACC_E").Rows(F).Item("SolM").ToString), _
                                            DS.Tables("ACC_E").Rows(F).Item("Money").ToString, False, _
                                            DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, _
                                            CInt(DS.Tables("ACC_E").Rows(F).Item("Number").ToString), _
                                            CDate(DS.Tables("ACC_E").Rows(F).Item("Date").ToString))
                                ' Here Ins_To_Pay runs for every line, with NumDoc passed through
                                ' Val and CInt. On import it runs only when the line maps to a
                                ' working invoice.
                                Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(F).Item("Maden").ToString), _
                                                  CByte(Val(DS.Tables("ACC_E").Rows(F).Item("Type").ToString)), _
                                                  CInt(Val(DS.Tables("ACC_E").Rows(F).Item("NumDoc").ToString)), False, _
                                                  Val(DS.Tables("ACC_E").Rows(F).Item("SolM").ToString), _
                                                  CInt(Val(DS.Tables("ACC_E").Rows(F).Item("Number").ToString)), _
                                                  DS.Tables("ACC_E").Rows(F).Item("Date").ToString, _
                                                  DS.Tables("ACC_E").Rows(F).Item("Code").ToString, _
                                                  DS.Tables("ACC_E").Rows(F).Item("Name").ToString, _
                                                  CInt(Val(DS.Tables("ACC_E").Rows(F).Item("NumCode").ToString)))
                            Else
                                ' A line with a zero Maden takes the Daen branch, with the flags
                                ' of both Make_HR calls swapped and True passed to Ins_To_Pay.
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(F).Item("Daen").ToString), _
                                                  Val(DS.Tables("ACC_E").Rows(F).Item("SolM").ToString), _
                                                  DS.Tables("ACC_E").Rows(F).Item("Money").ToString, False, _
                                                  DS.Tables("ACC_E").Rows(F).Item("Code").ToString, _
                                                  CInt(DS.Tables("ACC_E").Rows(F).Item("Number").ToString), _
                                                  CDate(DS.Tables("ACC_E").Rows(F).Item("Date").ToString))
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(F).Item("Daen").ToString), _
                                                  Val(DS.Tables("ACC_E").Rows(F).Item("SolM").ToString), _
                                                  DS.Tables("ACC_E").Rows(F).Item("Money").ToString, True, _
                                                  DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, _
                                                  CInt(DS.Tables("ACC_E").Rows(F).Item("Number").ToString), _
                                                  CDate(DS.Tables("ACC_E").Rows(F).Item("Date").ToString))
                                Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(F).Item("Daen").ToString), _
                                                  CByte(Val(DS.Tables("ACC_E").Rows(F).Item("Type").ToString)), _
                                                  CInt(Val(DS.Tables("ACC_E").Rows(F).Item("NumDoc").ToString)), True, _
                                                  Val(DS.Tables("ACC_E").Rows(F).Item("SolM").ToString), _
                                                  CInt(Val(DS.Tables("ACC_E").Rows(F).Item("Number").ToString)), _
                                                  DS.Tables("ACC_E").Rows(F).Item("Date").ToString, _
                                                  DS.Tables("ACC_E").Rows(F).Item("Code").ToString, _
                                                  DS.Tables("ACC_E").Rows(F).Item("Name").ToString, _
                                                  CInt(Val(DS.Tables("ACC_E").Rows(F).Item("NumCode").ToString)))
                            End If
                        Next F
                        DS.Tables("ACC_E").Clear()
                    End If
                    ' The old lines are deleted whether or not the voucher was sent; the source
                    ' lines are inserted again below.
                    Data_Delete("ACC_E", " Where [Number] = " & T_NumRec)
                Else
                    T_NumRec = 0
                End If
            End If
            DS.Clear()
            Bar1.Value = Bar1.Value + 1
            ' t_NumInv is reset so the header's [NumInv] is written as 0 for these vouchers.
            t_NumInv = 0
            ' With T_NumRec 0 (working copy newer) nothing is written, and the line import below
            ' is skipped.
            Add_To_Data(T_NumRec, "ACC_D", E)
            '------------------------------------------------------ ACC_E Importing -------------------------------------------------
            If T_NumRec > 0 Then
                ' The source lines are selected by the source voucher Number and inserted under
                ' the working number T_NumRec.
                tRead_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & tDS.Tables("ACC_D").Rows(E).Item("Number").ToString & " Order By [Num]", "ACC_E", tDS)
                For F = 0 To tDS.Tables("ACC_E").Rows.Count - 1
                    ' A line with a non-zero NumDoc refers to an invoice. The working invoice is
                    ' found by matching its NumInv text with the line's SNumDoc, and t_NumInv
                    ' becomes that working number, or 0 when the invoice has not been imported.
                    t_NumInv = tDS.Tables("ACC_E").Rows(F).Item("NumDoc").ToString
                    If t_NumInv <> 0 Then
                        Read_To_DataSet("SELECT * FROM [Stock_F] Where [NumInv] = '" & tDS.Tables("ACC_E").Rows(F)("SNumDoc").ToString.Replace("'", "''") & "'", "Stock_F", DS)
                        If DS.Tables("Stock_F").Rows.Count > 0 Then
                            t_NumInv = DS.Tables("Stock_F").Rows(0)("Number").ToString
                        Else
                            t_NumInv = 0
                        End If
                        DS.Tables("Stock_F").Clear()
                    End If
                    ' The line is inserted with [NumDoc] = t_NumInv and then posted.
                    Add_To_Data(T_NumRec, "ACC_E", F)
                    ' A line with a non-zero Maden is posted twice: to its Code with True and to
                    ' the voucher's CodeD with False. Ins_To_Pay follows only when the line maps
                    ' to a working invoice.
                    If Val(tDS.Tables("ACC_E").Rows(F)("Maden").ToString) <> 0 Then
                        Make_HR(Val(tDS.Tables("ACC_E").Rows(F)("Maden").ToString), _
                                          Val(tDS.Tables("ACC_E").Rows(F)("SolM").ToString), _
                                          tDS.Tables("ACC_E").Rows(F)("Money").ToString, True, _
                                          tDS.Tables("ACC_E").Rows(F)("Code").ToString, _
                                          T_NumRec, CDate(tDS.Tables("ACC_E").Rows(F)("Date").ToString))
                        Make_HR(Val(tDS.Tables("ACC_E").Rows(F)("Maden").ToString), _
                                          Val(tDS.Tables("ACC_E").Rows(F)("SolM").ToString), _
                                          tDS.Tables("ACC_E").Rows(F)("Money").ToString, False, _
                                          tDS.Tables("ACC_D").Rows(E)("CodeD").ToString, _
                                          T_NumRec, CDate(tDS.Tables("ACC_E").Rows(F)("Date").ToString))
                        If t_NumInv <> 0 Then
                            Ins_To_Pay(Val(tDS.Tables("ACC_E").Rows(F)("Maden").ToString), _
                                              CByte(Val(tDS.Tables("ACC_E").Rows(F)("Type").ToString)), _
                                              t_NumInv, False, Val(tDS.Tables("ACC_E").Rows(F)("SolM").ToString), _
                                              T_NumRec, tDS.Tables("ACC_E").Rows(F).Item("Date").ToString, _
                                              tDS.Tables("ACC_E").Rows(F).Item("Code").ToString, _
                                              tDS.Tables("ACC_E").Rows(F).Item("Name").ToString, _
                                              CInt(Val(tDS.Tables("ACC_E").Rows(F).Item("NumCode").ToString)))
                        End If
                    Else
                        ' A Daen line repeats the same steps with the flags swapped, and a line
                        ' with both amounts zero is stored without postings.
                        If Val(tDS.Tables("ACC_E").Rows(F)("Daen").ToString) <> 0 Then
                            Make_HR(Val(tDS.Tables("ACC_E").Rows(F)("Daen").ToString), _
                                              Val(tDS.Tables("ACC_E").Rows(F)("SolM").ToString), _
                                              tDS.Tables("ACC_E").Rows(F)("Money").ToString, False, _
                                              tDS.Tables("ACC_E").Rows(F)("Code").ToString, _
                                              T_NumRec, CDate(tDS.Tables("ACC_E").Rows(F)("Date").ToString))
                            Make_HR(Val(tDS.Tables("ACC_E").Rows(F)("Daen").ToString), _
                                              Val(tDS.Tables("ACC_E").Rows(F)("SolM").ToString), _
                                              tDS.Tables("ACC_E").Rows(F)("Money").ToString, True, _
                                              tDS.Tables("ACC_D").Rows(E)("CodeD").ToString, _
                                              T_NumRec, CDate(tDS.Tables("ACC_E").Rows(F)("Date").ToString))
                            If t_NumInv <> 0 Then
                                Ins_To_Pay(Val(tDS.Tables("ACC_E").Rows(F)("Daen").ToString), _
                                                  CByte(Val(tDS.Tables("ACC_E").Rows(F)("Type").ToString)), _
                                                  t_NumInv, True, Val(tDS.Tables("ACC_E").Rows(F)("SolM").ToString), _
                                                  T_NumRec, tDS.Tables("ACC_E").Rows(F).Item("Date").ToString, _
                                                  tDS.Tables("ACC_E").Rows(F).Item("Code").ToString, _
                                                  tDS.Tables("ACC_E").Rows(F).Item("Name").ToString, _
                                                  CInt(Val(tDS.Tables("ACC_E").Rows(F).Item("NumCode").ToString)))
                            End If
                        End If
                    End If
                Next F
                ' The voucher's lines are cleared so the next voucher reads only its own.
                tDS.Tables("ACC_E").Clear()
            End If
            '---------------------------------------------------------------------------------------------------------------------------------
            If CheckBox10.Checked Then
                '------------------------------------------------------ ACC_D Importing -------------------------------------------------
                tData_Delete("ACC_D", " Where [Number] = " & tDS.Tables("ACC_D").Rows(E)("Number").ToString)
                ' With CheckBox10 the source voucher is deleted along with its lines and the
                ' Stock_D rows whose UPrice holds its number, NumInv is 0 and CodeA is empty.
                tData_Delete("ACC_E", " Where [Number] = " & tDS.Tables("ACC_D").Rows(E)("Number").ToString)
                tData_Delete("Stock_D", " Where [NumInv] = 0 And [CodeA] = '' And [UPrice] = " & tDS.Tables("ACC_D").Rows(E).Item("Number").ToString)
            Else
                ' Without CheckBox10 the source voucher is marked Audited, which the filter uses
                ' to skip it next run.
                tData_UpDate("ACC_D", "[Audit] = " & tChange_To_String(True), " Where [Number] = " & tDS.Tables("ACC_D").Rows(E).Item("Number").ToString)
            End If
            Application.DoEvents()
        Next E
        tDS.Clear()

        '-------------------------------------------- ACC_K Importing ------------------------------------------------
        Label1.Text = "جاري استيراد جدول الزيارات"
        ' Reads visits not yet audited, using the same string-or-literal rule for the flag as the
        ' other filters.
        If tDatabaseType = 0 Or tDatabaseType = 3 Then
            tRead_To_DataSet("SELECT * FROM [ACC_K] Where [Audit] = 'False' Or [Audit] = 'false'", "ACC_K", tDS)
        Else
            tRead_To_DataSet("SELECT * FROM [ACC_K] Where [Audit] = False", "ACC_K", tDS)
        End If
        Bar1.Maximum = tDS.Tables("ACC_K").Rows.Count
        Bar1.Value = 0
        For D = 0 To tDS.Tables("ACC_K").Rows.Count - 1
            ' Visits are never matched. Each source row gets a new working row, so a visit is
            ' written once for every run in which it is still unaudited in the source.
            T_NumRec = Add_Rec_Empty(3, "ACC_K")
            Add_To_Data(T_NumRec, "ACC_K", D)
            Bar1.Value = Bar1.Value + 1
            ' Consumes the visit by deleting it or marking it Audited.
            If CheckBox10.Checked Then
                tData_Delete("ACC_K", " Where [Number] = " & tDS.Tables("ACC_K").Rows(D)("Number").ToString)
            Else
                tData_UpDate("ACC_K", "[Audit] = " & tChange_To_String(True), " Where [Number] = " & tDS.Tables("ACC_K").Rows(D).Item("Number").ToString)
            End If
            Application.DoEvents()
        Next D
        tDS.Clear()
    End Sub

    ''' <summary>
    ''' Runs the import after confirmation, with the buttons disabled for the duration. In database
    ''' modes the source is reopened: RadioButton1 runs the master-data import here, RadioButton4
    ''' calls Import_From_SalesMan, and RadioButton2 does nothing. In inbox mode each file in
    ''' C:\InBox is imported from a temporary copy. On success the form closes. On an error the
    ''' ImportFailed block reports it, closes the connections and re-enables the buttons, and rows
    ''' already written stay in place.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        ' This handler also catches failures in Import_From_SalesMan and Add_To_Data, which turn
        ' off their own handling.
        On Error GoTo ImportFailed
        Dim A, B, D, F As Integer

        ' Answering No falls through to Exit Sub with nothing changed.
        If MsgBox(LMessage(16), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            Cursor = Cursors.WaitCursor
            CmdServer.Enabled = False
            CmdCancel.Enabled = False
            CmdOk.Enabled = False
            If Not RadioButton3.Checked Then
                ' tDatabaseType and tSrvrConnectionString still hold what the last
                ' Check_Connection set, and FileName.Text is that source's ServerName, so the same
                ' database is reopened.
                If tDatabaseType = 0 Then
                    tGSQLConnection.ConnectionString = tSrvrConnectionString & "Initial Catalog=" & FileName.Text & ";"
                    tGSQLConnection.Open()
                ElseIf tDatabaseType = 1 Then
                    tAccessConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" & _
                                                      "Jet OLEDB:DataBase Password=MyPassowrd;" & _
                                                      "Data Source=" + FileName.Text + ";")
                    tAccessConnection.Open()
                ElseIf tDatabaseType = 2 Then
                    tMySQLConnection.ConnectionString = tSrvrConnectionString + "Database=" & FileName.Text & ";"
                    tMySQLConnection.Open()
                End If
                ' RadioButton1 imports stores, groups, items and item components. These source
                ' rows are neither deleted nor flagged, so every run reads the whole tables again.
                If RadioButton1.Checked Then
                    '-------------------------------------- Stock_V Importing -----------------------------------------
                    Label1.Text = "جاري استيراد جدول المستودعات"
                    tRead_To_DataSet("SELECT * FROM [Stock_V]", "Stock_V", tDS)
                    Bar1.Maximum = tDS.Tables("Stock_V").Rows.Count
                    Bar1.Value = 0
                    For A = 0 To tDS.Tables("Stock_V").Rows.Count - 1
                        ' Stores are matched on Name and always overwritten.
                        Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & tDS.Tables("Stock_V").Rows(A).Item("Name").ToString.Replace("'", "''") & "'", "Stock_V", DS)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            T_NumRec = CInt(Add_Rec_Empty(17, "Stock_V"))
                        Else
                            T_NumRec = DS.Tables("Stock_V").Rows(0)("Number").ToString
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Add_To_Data(T_NumRec, "Stock_V", A)
                        Application.DoEvents()
                    Next A
                    tDS.Clear()

                    '-------------------------------------- Stock_W Importing -----------------------------------------
                    Label1.Text = "جاري استيراد جدول المجموعات"
                    tRead_To_DataSet("SELECT * FROM [Stock_W]", "Stock_W", tDS)
                    Bar1.Maximum = tDS.Tables("Stock_W").Rows.Count
                    Bar1.Value = 0
                    For B = 0 To tDS.Tables("Stock_W").Rows.Count - 1
                        Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & tDS.Tables("Stock_W").Rows(B).Item("Name").ToString.Replace("'", "''") & "'", "Stock_W", DS)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            T_NumRec = CInt(Add_Rec_Empty(17, "Stock_W"))
                        Else
                            ' Groups are matched on Name and, unlike stores, are overwritten only
                            ' when the source LastDate is not earlier.
                            If CDate(tDS.Tables("Stock_W").Rows(B)("LastDate").ToString) >= CDate(DS.Tables("Stock_W").Rows(0)("LastDate").ToString) Then
                                T_NumRec = CInt(DS.Tables("Stock_W").Rows(0)("Number").ToString)
                            Else
                                T_NumRec = 0
                            End If
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        Add_To_Data(T_NumRec, "Stock_W", B)
                        Application.DoEvents()
                    Next B
                    tDS.Clear()

                    '-------------------------------------------- Stock_A Importing -------------------------------------
                    Label1.Text = "جاري استيراد جداول المواد"
                    ' Items are read in full from the source; their components are imported per
                    ' item inside the loop.
                    tRead_To_DataSet("SELECT * FROM [Stock_A]", "Stock_A", tDS)
                    Bar1.Maximum = tDS.Tables("Stock_A").Rows.Count
                    Bar1.Value = 0
                    For D = 0 To tDS.Tables("Stock_A").Rows.Count - 1
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & tDS.Tables("Stock_A").Rows(D)("Code").ToString.Replace("'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count = 0 Then
                            T_NumRec = CInt(Add_Rec_Empty(1, "Stock_A"))
                        Else
                            If CDate(tDS.Tables("Stock_A").Rows(D)("LastDate").ToString) >= CDate(DS.Tables("Stock_A").Rows(0)("LastDate").ToString) Then
                                T_NumRec = CInt(DS.Tables("Stock_A").Rows(0)("Number").ToString)
                                ' When the source item wins, the working item's component rows are
                                ' deleted first. Add_To_Data only inserts component rows, so
                                ' without this step they would pile up.
                                Data_Delete("Stock_C", " Where [Number] = " & T_NumRec)
                            Else
                                T_NumRec = 0
                            End If
                        End If
                        DS.Clear()
                        Bar1.Value = Bar1.Value + 1
                        ' A working item that is newer gets T_NumRec 0, so both the item and its
                        ' components are skipped.
                        Add_To_Data(T_NumRec, "Stock_A", D)
                        '-------------------------------------------- Stock_C Importing -------------------------------------
                        If T_NumRec <> 0 Then
                            ' Components are selected by the source item Number and inserted under
                            ' the working item number.
                            tRead_To_DataSet("Select * From Stock_C Where [Number] = " & tDS.Tables("Stock_A").Rows(D).Item("Number").ToString & " Order By [Code]", "Stock_C", tDS)
                            For F = 0 To tDS.Tables("Stock_C").Rows.Count - 1
                                Add_To_Data(T_NumRec, "Stock_C", F)
                            Next F
                            tDS.Tables("Stock_C").Clear()
                        End If
                        Application.DoEvents()
                    Next D
                    ' tDS still holds the source Stock_A table here, so the renumbering pass runs
                    ' only when the source had at least one item.
                    If tDS.Tables("Stock_A").Rows.Count > 0 Then
                        '-------------------------------------- Stock_A NumG Maker -----------------------------------------
                        Label1.Text = "جاري ترتيب أرقام المواد"
                        ' NumG and NumCode were copied as the source numbered them, so they are
                        ' rebuilt from codes. The pass walks every working item, including items
                        ' that were not part of this import.
                        Read_To_DataSet("SELECT * FROM [Stock_A]", "Stock_A", DS)
                        Bar1.Maximum = DS.Tables("Stock_A").Rows.Count
                        For F = 0 To DS.Tables("Stock_A").Rows.Count - 1
                            tCode = DS.Tables("Stock_A").Rows(F)("Code").ToString
                            T_NumRec = CInt(DS.Tables("Stock_A").Rows(F)("Number").ToString)
                            ' Items whose CodeG equals this item's Code get NumG set to this
                            ' item's working Number.
                            Data_UpDate("Stock_A", "[NumG] = " & T_NumRec, " Where [CodeG] = '" & tCode.Replace("'", "''") & "'")
                            ' Components with this Code and a non-zero NumCode get the working
                            ' Number and the current NameA; rows with NumCode 0 are left as they
                            ' are.
                            Data_UpDate("Stock_C", "[NumCode] = " & T_NumRec & ", " & _
                                                   "[Name] = '" & DS.Tables("Stock_A").Rows(F)("NameA").ToString.Replace("'", "''") & "'", _
                                         " Where [Code] = '" & tCode.Replace("'", "''") & "' And [NumCode] <> 0")
                            ' Invoice lines with this Code get the working Number, SGroup and
                            ' NameA, except those whose SGroup is '*'.
                            Data_UpDate("Stock_G", "[NumCode] = " & T_NumRec & ", " & _
                                                   "[SGroup] = '" & DS.Tables("Stock_A").Rows(F)("SGroup").ToString.Replace("'", "''") & "', " & _
                                                   "[Name] = '" & DS.Tables("Stock_A").Rows(F)("NameA").ToString.Replace("'", "''") & "'", _
                             " Where [Code] = '" & tCode.Replace("'", "''") & "' And [SGroup] <> '*'")
                            ' Progress shows items processed; Maximum was set to the working item
                            ' count above.
                            Bar1.Value = F + 1
                            Application.DoEvents()
                        Next F
                        DS.Clear()
                    End If
                    ' tDS is cleared only after the renumbering check, which depends on its
                    ' Stock_A row count.
                    tDS.Clear()
                ElseIf RadioButton2.Checked Then

                ElseIf RadioButton4.Checked Then
                    Import_From_SalesMan()
                End If
                ' Source connections are closed on success; a failure skips this step and closes
                ' them in ImportFailed instead.
                tGSQLConnection.Close()
                tAccessConnection.Close()
                tMySQLConnection.Close()
            Else
                ' Inbox mode creates C:\InBox and its Temp subfolder on first use, so the
                ' enumeration and Temp_Dest_FileName below find them.
                If Not Directory.Exists("C:\InBox") Then
                    Directory.CreateDirectory("C:\InBox")
                End If
                If Not Directory.Exists("C:\InBox\Temp") Then
                    Directory.CreateDirectory("C:\InBox\Temp")
                End If
                ' Only files directly in C:\InBox are enumerated; the Temp subfolder's contents
                ' are not included.
                For Each Filename1 As String In Directory.EnumerateFiles("C:\InBox")
                    ' Each file is opened through a copy with a fresh random name, so the original
                    ' is not held open and can be deleted after a successful import. The copies
                    ' are left in Temp.
                    Dim Filename2 As String = Temp_Dest_FileName()
                    If File.Exists(Filename2) Then
                        File.Delete(Filename2)
                    End If
                    File.Copy(Filename1, Filename2)
                    ' The extension, compared in upper case, selects the reader. .BAK files open
                    ' as SQLite databases (tDatabaseType 3) and .MDB files open through Jet
                    ' (tDatabaseType 1). Any other file is copied to Temp but neither imported nor
                    ' deleted.
                    If Path.GetExtension(Filename1).ToUpper = ".BAK" Then
                        tDatabaseType = 3
                        FrmMain.OpenFileDialog1.FilterIndex = 3
                        ' The SQLite string opens the temporary copy, not the original. The main
                        ' form's open-dialog FilterIndex is set to 3 here and to 1 for .MDB files.
                        tSQLiteConnection.ConnectionString = "Data Source=" & Filename2 & ";Version=3;"
                        tSQLiteConnection.Open()
                        If tSQLiteConnection.State = ConnectionState.Open Then
                            Import_From_SalesMan()
                            ' The original is deleted only after Import_From_SalesMan returns. If
                            ' it raises an error, the file stays in C:\InBox. Flags and deletions
                            ' were applied to the copy, so a retry reads all of the original's
                            ' rows again, and its visits are added again.
                            File.Delete(Filename1)
                        End If
                        tSQLiteConnection.Close()
                    ElseIf Path.GetExtension(Filename1).ToUpper = ".MDB" Then
                        tDatabaseType = 1
                        FrmMain.OpenFileDialog1.FilterIndex = 1
                        tAccessConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" & _
                                                          "Jet OLEDB:DataBase Password=MyPassowrd;" & _
                                                          "Data Source=" + Filename2 + ";")
                        ' The Jet connection likewise opens the copy, and the original is deleted
                        ' only after a completed import.
                        tAccessConnection.Open()
                        If tAccessConnection.State = ConnectionState.Open Then
                            Import_From_SalesMan()
                            File.Delete(Filename1)
                        End If
                        tAccessConnection.Close()
                    End If
                Next Filename1
            End If
            Cursor = Cursors.Default
            ' The success message is shown only after every phase and, in inbox mode, every file
            ' has finished.
            MessageBox.Show("تمت عملية الإستيراد بنجاح", STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            CmdOk.Enabled = True
            CmdCancel.Enabled = True
            CmdServer.Enabled = True
            ' The form closes after a completed import; the buttons were re-enabled first.
            Me.Close()
        End If
        Exit Sub
' Any runtime error in the import lands here. The cursor is restored, the error text is shown, all
' four source connections are closed, and the buttons are re-enabled so the user can retry after
' changing settings.
ImportFailed:
        Cursor = Cursors.Default
        MessageBox.Show(Err.Description, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        tGSQLConnection.Close()
        tAccessConnection.Close()
        tMySQLConnection.Close()
        tSQLiteConnection.Close()
        CmdOk.Enabled = True
        CmdCancel.Enabled = True
        CmdServer.Enabled = True
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' FileName is cleared before Check_Connection on opening, so a failed check leaves OK
    ''' disabled.
    ''' </summary>
    Private Sub FrmImpA2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CmdServer.Enabled = True
        Bar1.Value = 0
        FileName.Text = ""

        Check_Connection()
    End Sub

    ''' <summary>
    ''' One handler serves all four mode buttons. CheckBox10, which deletes source rows instead of
    ''' marking them, is shown only for RadioButton4, yet Import_From_SalesMan also reads its state
    ''' in inbox mode.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged, RadioButton3.CheckedChanged, _
    RadioButton2.CheckedChanged, RadioButton1.CheckedChanged
        CheckBox10.Visible = RadioButton4.Checked
        ' FileName is cleared and the connection rechecked, because the mode decides both the
        ' settings row (Lang) and whether a database is used at all.
        FileName.Text = ""

        Check_Connection()
    End Sub
End Class
