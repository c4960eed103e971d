Imports System.Data.OleDb
Imports System.IO
''' <summary>
''' Import form that merges rows from an outside source into the program's own tables. Source rows
''' are read into tDS with tRead_To_DataSet while one of the t connections is open. The matching
''' local rows are looked up into DS with Read_To_DataSet, and Add_To_Data turns one tDS row into an
''' UPDATE or INSERT on the local side. After a row is merged, the source copy is either deleted
''' (CheckBox10) or flagged so that the next run's query skips it.
''' </summary>
Public Class FrmImpE2

    ''' <summary>
    ''' Local ACC_D record Number tied to the invoice being imported. It is set while matching a
    ''' Stock_F row, written into the invoice's NumRec by Add_To_Data's Stock_F case, and used at
    ''' the end of the invoice to import its ACC_D/ACC_E rows. Zero means the invoice has no linked
    ''' ACC_D record (CodeInv outside 0, 1, 2 and 8) or the invoice was skipped.
    ''' </summary>
    Dim NumQ As Integer
    ''' <summary>
    ''' Share of the invoice's extra charges given to one Stock_G line. It is rounded to
    ''' Users_Digits and passed to the Add_* helpers. It is recomputed for each plain line and reset
    ''' to 0 at the start of each written invoice.
    ''' </summary>
    Dim R As Double
    ''' <summary>
    ''' Running total of SolRet over the plain (empty TypeE) lines of one invoice. It is written
    ''' back to the invoice header after every line, so the stored value is the full sum once the
    ''' last line is done.
    ''' </summary>
    Dim SumRate As Double
    ''' <summary>
    ''' Per-line value passed to Add_Items_Balance / Add_Items_Balance11 and then stored in that
    ''' line's SolRet column. It is reset to 0 only once per invoice, before the invoice's lines are
    ''' posted.
    ''' </summary>
    Dim SolRet As Double

    ''' <summary>
    ''' Holds rows read from the local tables by Read_To_DataSet. Each lookup table is cleared after
    ''' use, so Rows(0) in the next lookup refers to the new result and not to a leftover row.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Holds rows read through tRead_To_DataSet. The loops index into it by row number, and
    ''' Add_To_Data reads its fields by table name. The table being processed must therefore stay
    ''' filled until Add_To_Data and the source clean-up for that row have run.
    ''' </summary>
    Dim tDS As New DataSet
    ''' <summary>
    ''' Connection string prefix built by Check_Connection, without the database part. CmdOk_Click
    ''' appends Initial Catalog= or Database= with FileName.Text to reopen the same server, so a
    ''' successful Check_Connection must come first.
    ''' </summary>
    Dim tSrvrConnectionString As String = ""

    ''' <summary>
    ''' Reads the settings row from ConnectionImport in the local DataBase.Mdb and builds a
    ''' connection string for its SType. It opens that connection as a test and shows the database
    ''' name in FileName. CmdOk ends enabled only when FileName is non-empty. Every connection used
    ''' here is closed again at the end, and CmdOk_Click reopens the one it needs.
    ''' </summary>
    Private Sub Check_Connection()

        ' Inbox mode: the source is every file in C:\InBox, which CmdOk_Click handles, so there is
        ' no connection to test and CmdOk is enabled at once.
        If RadioButton3.Checked Then
            Me.FileName.Text = "C:\InBox"
            Me.CmdOk.Enabled = True
        Else
            ' Opens the settings database next to the executable. Cn must be open before the
            ' reader below is executed.
            PassGo = Open_DatabaseAccess(Cn, Application.StartupPath + "\DataBase.Mdb")
            ' RadioButton4 selects the settings row with Lang = 1, and every other choice the row
            ' with Lang = 2. CmdServer_Click maps the same radio choice to FrmCServer's Tag.
            If RadioButton4.Checked Then
                Cmd.CommandText = "SELECT * FROM ConnectionImport Where Lang = 1"
            Else
                Cmd.CommandText = "SELECT * FROM ConnectionImport Where Lang = 2"
            End If
            Cmd.Connection = Cn
            DR = Cmd.ExecuteReader()
            ' Only the first matching row is used. If no row matches, reading a column below
            ' throws, and the Catch clears FileName, which disables CmdOk.
            DR.Read()

            Try
                tDatabaseType = DR("SType")
                ' SType picks the driver: 0 fills tGSQLConnection, 1 builds a Jet OLE DB string
                ' for tAccessConnection, and 2 fills tMySQLConnection on port 3306. Any other
                ' value opens nothing and leaves FileName as the caller left it. All three callers
                ' clear it first, so CmdOk ends disabled.
                If tDatabaseType = 0 Then
                    ' OnLocalComputer uses this machine's name with Windows integrated login.
                    ' OnComputerServer uses ServerIPAddress over the TCP network library with the
                    ' stored user and password. Otherwise the SQLExpress instance on
                    ' ServerIPAddress is used, with the same user and password.
                    If DR("OnLocalComputer") Then
                        tSrvrConnectionString = "Data Source=" + My.Computer.Name + ";" +
                                                "Integrated Security=SSPI;"
                    ElseIf DR("OnComputerServer") Then
                        tSrvrConnectionString = "Data Source=" + DR("ServerIPAddress") + ";Network Library=" &
                                                "DBMSSOCN;User Id=" & DR("UserName") &
                                                ";Password=" & DR("UserPassword") & ";"
                    Else
                        tSrvrConnectionString = "Data Source=" + DR("ServerIPAddress") + "\SQLExpress;" &
                                                "User Id=" & DR("UserName") &
                                                ";Password=" & DR("UserPassword") & ";"
                    End If
                    ' The database name comes from the ServerName column and is appended after the
                    ' server prefix. Open throws on a bad server, login or database name, and that
                    ' lands in the Catch.
                    tGSQLConnection.ConnectionString = tSrvrConnectionString + "Initial Catalog=" & DR("ServerName") & ";"
                    tGSQLConnection.Open()
                    ' FileName both displays the database name and supplies it to CmdOk_Click,
                    ' which appends it to tSrvrConnectionString when reopening.
                    Me.FileName.Text = DR("ServerName")
                ElseIf tDatabaseType = 1 Then
                    ' For SType 1, ServerName holds the path of the database file.
                    ' tSrvrConnectionString is not used here, because CmdOk_Click rebuilds the Jet
                    ' string from FileName.Text.
                    tAccessConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" &
                                              "Jet OLEDB:DataBase Password=MyPassowrd;" &
                                              "Data Source=" & DR("ServerName") & ";")
                    tAccessConnection.Open()
                    Me.FileName.Text = DR("ServerName")
                ElseIf tDatabaseType = 2 Then
                    ' All three SType 2 branches produce a Server/Port/User Id/Pwd prefix. Only
                    ' the local case differs, using localhost instead of ServerIPAddress.
                    If DR("OnLocalComputer") Then
                        tSrvrConnectionString = "Server=localhost;" &
                                                "Port=3306;" &
                                                "User Id=" & DR("UserName") & ";Pwd=" & DR("UserPassword") & ";"
                    ElseIf DR("OnComputerServer") Then
                        tSrvrConnectionString = "Server=" + DR("ServerIPAddress") + ";Port=3306;User Id=" &
                                                DR("UserName") & ";Pwd=" & DR("UserPassword") & ";"
                    Else
                        tSrvrConnectionString = "Server=" + DR("ServerIPAddress") + ";Port=3306;User Id=" &
                                                DR("UserName") & ";Pwd=" & DR("UserPassword") & ";"
                    End If
                    ' The database name is appended as Database=, which CmdOk_Click repeats with
                    ' FileName.Text.
                    tMySQLConnection.ConnectionString = tSrvrConnectionString + "Database=" & DR("ServerName") & ";"
                    tMySQLConnection.Open()
                    Me.FileName.Text = DR("ServerName")
                End If

                ' Enabling here is provisional; the FileName test after the Try has the final
                ' word.
                Me.CmdOk.Enabled = True
            Catch ex As Exception
                ' Any failure while reading the settings or opening the source clears FileName,
                ' and the test below then disables CmdOk.
                Me.FileName.Text = ""
            End Try
            ' The final state of CmdOk depends on FileName alone, whatever happened inside the
            ' Try.
            If Me.FileName.Text = "" Then
                Me.CmdOk.Enabled = False
            Else
                Me.CmdOk.Enabled = True
            End If
            ' Reader, settings connection and all three source connections are closed, so the test
            ' leaves nothing open.
            DR.Close()
            Cn.Close()
            tGSQLConnection.Close()
            tAccessConnection.Close()
            tMySQLConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Lets the user edit the connection settings in FrmCServer and then re-tests them. The
    ''' progress bar, FileName and CmdOk are reset first, so a stale database name cannot be
    ''' imported if the dialog is cancelled.
    ''' </summary>
    Private Sub CmdServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdServer.Click

        Me.Bar1.Value = 0
        Me.FileName.Text = ""

        Me.CmdOk.Enabled = False
        ' Tag follows the same radio choice that selects Lang 1 or Lang 2 in Check_Connection: 2
        ' with RadioButton4, 3 otherwise.
        If RadioButton4.Checked Then
            FrmCServer.Tag = 2
        Else
            FrmCServer.Tag = 3
        End If
        ' Only an OK result re-tests the connection. After a cancel, CmdOk stays disabled until a
        ' radio change or a later OK re-runs the test.
        If FrmCServer.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Check_Connection()
        End If

    End Sub

    ''' <summary>
    ''' Writes row Y of tDS table S into the local table of the same name. NumRec is the local
    ''' record Number: most cases update the record whose [Number] equals it, while ACC_E, Stock_C,
    ''' Stock_D and Stock_G insert a new row carrying it in the first listed column. Text is quoted
    ''' with apostrophes doubled, numbers go in as their ToString text, Boolean columns pass through
    ''' Change_To_String, and dates through Format with S_Date. Some columns come from module state,
    ''' so the caller must set t_NumInv, NumQ and FoFo first.
    ''' </summary>
    Private Sub Add_To_Data(ByVal NumRec As Integer, ByVal S As String, ByVal Y As Integer)
        ' Disables any local error handler, so a failed conversion or statement here is passed to
        ' the caller's handler, ImportFailed in CmdOk_Click.
        On Error GoTo 0
        ' Zero is the callers' signal to leave the local record alone. They use it when the local
        ' copy has a later LastDate than the source.
        If NumRec = 0 Then
            Exit Sub
        End If
        ' A table name not listed below matches no Case and writes nothing.
        Select Case S
            Case "ACC_A"
                ' Customer update. Tools is written as True whatever the source holds; the other
                ' columns are copied. Example of the quoting: a Name of 10' pipe becomes '10''
                ' pipe' in the SET clause.
                Data_UpDate("ACC_A", "[Code] = '" + tDS.Tables("ACC_A").Rows(Y).Item("Code").ToString.Replace("'", "''") +
                                     "', [Name] = '" + tDS.Tables("ACC_A").Rows(Y).Item("Name").ToString.Replace("'", "''") +
                                     "', [CodeR] = '" + tDS.Tables("ACC_A").Rows(Y).Item("CodeR").ToString.Replace("'", "''") +
                                     "', [NameR] = '" + tDS.Tables("ACC_A").Rows(Y).Item("NameR").ToString.Replace("'", "''") +
                                     "', [Mos] = " + tDS.Tables("ACC_A").Rows(Y).Item("Mos").ToString +
                                     ", [NoName] = " + Change_To_String(CBool(tDS.Tables("ACC_A").Rows(Y).Item("NoName").ToString)) +
                                     ", [SNoName] = '" + tDS.Tables("ACC_A").Rows(Y).Item("SNoName").ToString.Replace("'", "''") +
                                     "', [SNoNameE] = '" + tDS.Tables("ACC_A").Rows(Y).Item("SNoNameE").ToString.Replace("'", "''") +
                                     "', [NameKh] = '" + tDS.Tables("ACC_A").Rows(Y).Item("NameKh").ToString.Replace("'", "''") +
                                     "', [NameKhE] = '" + tDS.Tables("ACC_A").Rows(Y).Item("NameKhE").ToString.Replace("'", "''") +
                                     "', [Sol] = " + tDS.Tables("ACC_A").Rows(Y).Item("Sol").ToString +
                                     ", [Money] = '" + tDS.Tables("ACC_A").Rows(Y).Item("Money").ToString.Replace("'", "''") +
                                     "', [RMoney] = '" + tDS.Tables("ACC_A").Rows(Y).Item("RMoney").ToString.Replace("'", "''") +
                                     "', [Kind] = '" + tDS.Tables("ACC_A").Rows(Y).Item("Kind").ToString.Replace("'", "''") +
                                     "', [KindE] = '" + tDS.Tables("ACC_A").Rows(Y).Item("KindE").ToString.Replace("'", "''") +
                                     "', [KindR] = '" + tDS.Tables("ACC_A").Rows(Y).Item("KindR").ToString.Replace("'", "''") +
                                     "', [Note] = '" + tDS.Tables("ACC_A").Rows(Y).Item("Note").ToString.Replace("'", "''") +
                                     "', [Nationality] = '" + tDS.Tables("ACC_A").Rows(Y).Item("Nationality").ToString.Replace("'", "''") +
                                     "', [Phone1] = '" + tDS.Tables("ACC_A").Rows(Y).Item("Phone1").ToString.Replace("'", "''") +
                                     "', [Phone2] = '" + tDS.Tables("ACC_A").Rows(Y).Item("Phone2").ToString.Replace("'", "''") +
                                     "', [Phone3] = '" + tDS.Tables("ACC_A").Rows(Y).Item("Phone3").ToString.Replace("'", "''") +
                                     "', [Fax] = '" + tDS.Tables("ACC_A").Rows(Y).Item("Fax").ToString.Replace("'", "''") +
                                     "', [Identity] = '" + tDS.Tables("ACC_A").Rows(Y).Item("Identity").ToString.Replace("'", "''") +
                                     "', [EMail] = '" + tDS.Tables("ACC_A").Rows(Y).Item("EMail").ToString.Replace("'", "''") +
                                     "', [Web] = '" + tDS.Tables("ACC_A").Rows(Y).Item("Web").ToString.Replace("'", "''") +
                                     "', [Addr1] = '" + tDS.Tables("ACC_A").Rows(Y).Item("Addr1").ToString.Replace("'", "''") +
                                     "', [Addr2] = '" + tDS.Tables("ACC_A").Rows(Y).Item("Addr2").ToString.Replace("'", "''") +
                                     "', [Addr3] = '" + tDS.Tables("ACC_A").Rows(Y).Item("Addr3").ToString.Replace("'", "''") +
                                     "', [Addr4] = '" + tDS.Tables("ACC_A").Rows(Y).Item("Addr4").ToString.Replace("'", "''") +
                                     "', [Addr5] = '" + tDS.Tables("ACC_A").Rows(Y).Item("Addr5").ToString.Replace("'", "''") +
                                     "', [Addr6] = '" + tDS.Tables("ACC_A").Rows(Y).Item("Addr6").ToString.Replace("'", "''") +
                                     "', [TSale] = '" + tDS.Tables("ACC_A").Rows(Y).Item("TSale").ToString.Replace("'", "''") +
                                     "', [TSaleE] = '" + tDS.Tables("ACC_A").Rows(Y).Item("TSaleE").ToString.Replace("'", "''") +
                                     "', [Discount] = " + tDS.Tables("ACC_A").Rows(Y).Item("Discount").ToString +
                                     ", [Gift] = " + Change_To_String(CBool(tDS.Tables("ACC_A").Rows(Y).Item("Gift").ToString)) +
                                     ", [TPay] = '" + tDS.Tables("ACC_A").Rows(Y).Item("TPay").ToString.Replace("'", "''") +
                                     "', [TPayE] = '" + tDS.Tables("ACC_A").Rows(Y).Item("TPayE").ToString.Replace("'", "''") +
                                     "', [Day] = '" + tDS.Tables("ACC_A").Rows(Y).Item("Day").ToString.Replace("'", "''") +
                                     "', [PayPer] = " + tDS.Tables("ACC_A").Rows(Y).Item("PayPer").ToString +
                                     ", [SP] = " + Change_To_String(CBool(tDS.Tables("ACC_A").Rows(Y).Item("SP").ToString)) +
                                     ", [Tools] = " + Change_To_String(True) +
                                     ", [UserName] = '" + tDS.Tables("ACC_A").Rows(Y).Item("UserName").ToString.Replace("'", "''") +
                                     "', [LastDate] = '" + Format(CDate(tDS.Tables("ACC_A").Rows(Y).Item("LastDate").ToString), S_Date) + "'",
                                     " Where [Number] = " + CStr(NumRec))

            Case "ACC_D"
                ' NumInv is not copied from the source but taken from t_NumInv. The invoice stage
                ' sets it to the local invoice Number, and the receipts stage sets it to 0. NoInvE
                ' is rebuilt from NoInv with To_English instead of copying the source NoInvE, and
                ' NumCodeD is reset to 0.
                Data_UpDate("ACC_D", "[Date] = '" + Format(CDate(tDS.Tables("ACC_D").Rows(Y).Item("Date").ToString), S_Date) +
                                     "', [NumB] = " + tDS.Tables("ACC_D").Rows(Y).Item("NumB").ToString +
                                     ", [NumRec] = '" + tDS.Tables("ACC_D").Rows(Y).Item("NumRec").ToString.Replace("'", "''") +
                                     "', [NumInv] = " + CStr(t_NumInv) +
                                     ", [Code] = " + tDS.Tables("ACC_D").Rows(Y).Item("Code").ToString +
                                     ", [NoInv] = '" + tDS.Tables("ACC_D").Rows(Y).Item("NoInv").ToString.Replace("'", "''") +
                                     "', [NoInvE] = '" + To_English(tDS.Tables("ACC_D").Rows(Y).Item("NoInv").ToString).Replace("'", "''") +
                                     "', [Maden] = " + tDS.Tables("ACC_D").Rows(Y).Item("Maden").ToString +
                                     ", [Daen] = " + tDS.Tables("ACC_D").Rows(Y).Item("Daen").ToString +
                                     ", [Betwen] = " + tDS.Tables("ACC_D").Rows(Y).Item("Betwen").ToString +
                                     ", [Money] = '" + tDS.Tables("ACC_D").Rows(Y).Item("Money").ToString.Replace("'", "''") +
                                     "', [RMoney] = '" + tDS.Tables("ACC_D").Rows(Y).Item("RMoney").ToString.Replace("'", "''") +
                                     "', [SolM] = " + tDS.Tables("ACC_D").Rows(Y).Item("SolM").ToString +
                                     ", NumCodeD = 0, [CodeD] = '" + tDS.Tables("ACC_D").Rows(Y).Item("CodeD").ToString.Replace("'", "''") +
                                     "', [NameD] = '" + tDS.Tables("ACC_D").Rows(Y).Item("NameD").ToString.Replace("'", "''") +
                                     "', [Note] = '" + tDS.Tables("ACC_D").Rows(Y).Item("Note").ToString.Replace("'", "''") +
                                     "', [Abeer] = " + Change_To_String(CBool(tDS.Tables("ACC_D").Rows(Y).Item("Abeer").ToString)) +
                                     ", [SP] = " + Change_To_String(CBool(tDS.Tables("ACC_D").Rows(Y).Item("SP").ToString)) +
                                     ", [Audit] = " + Change_To_String(CBool(tDS.Tables("ACC_D").Rows(Y).Item("Audit").ToString)) +
                                     ", [Send] = " + Change_To_String(CBool(tDS.Tables("ACC_D").Rows(Y).Item("Send").ToString)) +
                                     ", [SSend] = '" + tDS.Tables("ACC_D").Rows(Y).Item("SSend").ToString.Replace("'", "''") +
                                     "', [SSendE] = '" + tDS.Tables("ACC_D").Rows(Y).Item("SSendE").ToString.Replace("'", "''") +
                                     "', [UserName] = '" + tDS.Tables("ACC_D").Rows(Y).Item("UserName").ToString.Replace("'", "''") +
                                     "', [LastDate] = '" + Format(CDate(tDS.Tables("ACC_D").Rows(Y).Item("LastDate").ToString), S_Date) + "'",
                                     " Where [Number] = " + CStr(NumRec))

            Case "ACC_E"
                ' Resolves the entry's account Code to the local ACC_A Number and keeps it in
                ' FoFo; FoFo is 0 when no local customer has that code.
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" + tDS.Tables("ACC_E").Rows(Y).Item("Code").ToString.Replace("'", "''") + "'", "ACC_A", DS)
                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    FoFo = CInt(DS.Tables("ACC_A").Rows(0).Item("Number").ToString)
                Else
                    FoFo = 0
                End If
                ' Clearing keeps this row out of Rows(0) in the next lookup into
                ' DS.Tables("ACC_A").
                DS.Tables("ACC_A").Clear()
                ' Entries are inserted, not updated; both callers delete the record's existing
                ' local ACC_E rows first. NumCode gets the FoFo lookup, Abeer is always False, and
                ' NumDoc is t_NumInv, which the caller sets for each entry to the local invoice
                ' Number or 0.
                Data_Insert("ACC_E",
                            "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], " & _
                            "[Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], " & _
                            "[Type], [NCustomer], [CCode], [Customer], [Date]",
                            CStr(NumRec) + ", " + tDS.Tables("ACC_E").Rows(Y).Item("Num").ToString +
                            ", '" + tDS.Tables("ACC_E").Rows(Y).Item("Money").ToString.Replace("'", "''") +
                            "', '" + tDS.Tables("ACC_E").Rows(Y).Item("RMoney").ToString.Replace("'", "''") +
                            "', " + tDS.Tables("ACC_E").Rows(Y).Item("SolM").ToString +
                            ", " + CStr(FoFo) +
                            ", '" + tDS.Tables("ACC_E").Rows(Y).Item("Code").ToString.Replace("'", "''") +
                            "', '" + tDS.Tables("ACC_E").Rows(Y).Item("Name").ToString.Replace("'", "''") +
                            "', " + tDS.Tables("ACC_E").Rows(Y).Item("Maden").ToString +
                            ", " + tDS.Tables("ACC_E").Rows(Y).Item("Daen").ToString +
                            ", '" + tDS.Tables("ACC_E").Rows(Y).Item("Note").ToString.Replace("'", "''") +
                            "', " + Change_To_String(False) +
                            ", '" + tDS.Tables("ACC_E").Rows(Y).Item("SNumInv").ToString.Replace("'", "''") +
                            "', " + tDS.Tables("ACC_E").Rows(Y).Item("NumInv").ToString +
                            ", '" + tDS.Tables("ACC_E").Rows(Y).Item("SNumDoc").ToString.Replace("'", "''") +
                            "', " + CStr(t_NumInv) +
                            ", " + tDS.Tables("ACC_E").Rows(Y).Item("Type").ToString +
                            ", " + tDS.Tables("ACC_E").Rows(Y).Item("NCustomer").ToString +
                            ", '" + tDS.Tables("ACC_E").Rows(Y).Item("CCode").ToString.Replace("'", "''") +
                            "', '" + tDS.Tables("ACC_E").Rows(Y).Item("Customer").ToString.Replace("'", "''") +
                            "', '" + Format(CDate(tDS.Tables("ACC_E").Rows(Y).Item("Date").ToString), S_Date) + "'")

            Case "ACC_K"
                ' Same Code-to-Number lookup as for ACC_E, here for Code1 only. NumCode2 and
                ' NumCode3 are copied from the source unchanged.
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" + tDS.Tables("ACC_K").Rows(Y).Item("Code1").ToString.Replace("'", "''") + "'", "ACC_A", DS)
                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    FoFo = CInt(DS.Tables("ACC_A").Rows(0).Item("Number").ToString)
                Else
                    FoFo = 0
                End If
                DS.Tables("ACC_A").Clear()
                ' Visits are updated in place on a record the caller has just created. FDate,
                ' TDate and LastDate are reformatted with S_Date, while PDate, RDate, EnDate and
                ' EmDate are copied as quoted text.
                Data_UpDate("ACC_K", "[NumB] = " + tDS.Tables("ACC_K").Rows(Y).Item("NumB").ToString +
                                     ", [NumDoc] = '" + tDS.Tables("ACC_K").Rows(Y).Item("NumDoc").ToString.Replace("'", "''") +
                                     "', [Type] = '" + tDS.Tables("ACC_K").Rows(Y).Item("Type").ToString.Replace("'", "''") +
                                     "', [NoInv] = '" + tDS.Tables("ACC_K").Rows(Y).Item("NoInv").ToString.Replace("'", "''") +
                                     "', [NoInvE] = '" + To_English(tDS.Tables("ACC_K").Rows(Y).Item("NoInv").ToString).Replace("'", "''") +
                                     "', [FDate] = '" + Format(CDate(tDS.Tables("ACC_K").Rows(Y).Item("FDate").ToString), S_Date) +
                                     "', [TDate] = '" + Format(CDate(tDS.Tables("ACC_K").Rows(Y).Item("TDate").ToString), S_Date) +
                                     "', [PDate] = '" + tDS.Tables("ACC_K").Rows(Y).Item("PDate").ToString.Replace("'", "''") +
                                     "', [RDate] = '" + tDS.Tables("ACC_K").Rows(Y).Item("RDate").ToString.Replace("'", "''") +
                                     "', [EnDate] = '" + tDS.Tables("ACC_K").Rows(Y).Item("EnDate").ToString.Replace("'", "''") +
                                     "', [EmDate] = '" + tDS.Tables("ACC_K").Rows(Y).Item("EmDate").ToString.Replace("'", "''") +
                                     "', [Part1] = " + Change_To_String(CBool(tDS.Tables("ACC_K").Rows(Y).Item("Part1").ToString)) +
                                     ", [Amount] = " + tDS.Tables("ACC_K").Rows(Y).Item("Amount").ToString +
                                     ", [SolPay] = " + tDS.Tables("ACC_K").Rows(Y).Item("SolPay").ToString +
                                     ", [Money] = '" + tDS.Tables("ACC_K").Rows(Y).Item("Money").ToString.Replace("'", "''") +
                                     "', [RMoney] = '" + tDS.Tables("ACC_K").Rows(Y).Item("RMoney").ToString.Replace("'", "''") +
                                     "', [SolM] = " + tDS.Tables("ACC_K").Rows(Y).Item("SolM").ToString +
                                     ", [NumCode1] = " + CStr(FoFo) +
                                     ", [Code1] = '" + tDS.Tables("ACC_K").Rows(Y).Item("Code1").ToString.Replace("'", "''") +
                                     "', [Name1] = '" + tDS.Tables("ACC_K").Rows(Y).Item("Name1").ToString.Replace("'", "''") +
                                     "', [NumCode2] = " + tDS.Tables("ACC_K").Rows(Y).Item("NumCode2").ToString +
                                     ", [Code2] = '" + tDS.Tables("ACC_K").Rows(Y).Item("Code2").ToString.Replace("'", "''") +
                                     "', [Name2] = '" + tDS.Tables("ACC_K").Rows(Y).Item("Name2").ToString.Replace("'", "''") +
                                     "', [NumCode3] = " + tDS.Tables("ACC_K").Rows(Y).Item("NumCode3").ToString +
                                     ", [Code3] = '" + tDS.Tables("ACC_K").Rows(Y).Item("Code3").ToString.Replace("'", "''") +
                                     "', [Name3] = '" + tDS.Tables("ACC_K").Rows(Y).Item("Name3").ToString.Replace("'", "''") +
                                     "', [NCustomer] = " + tDS.Tables("ACC_K").Rows(Y).Item("NCustomer").ToString +
                                     ", [CCode] = '" + tDS.Tables("ACC_K").Rows(Y).Item("CCode").ToString.Replace("'", "''") +
                                     "', [Customer] = '" + tDS.Tables("ACC_K").Rows(Y).Item("Customer").ToString.Replace("'", "''") +
                                     "', [Note] = '" + tDS.Tables("ACC_K").Rows(Y).Item("Note").ToString.Replace("'", "''") +
                                     "', [TypeInv] = " + tDS.Tables("ACC_K").Rows(Y).Item("TypeInv").ToString +
                                     ", [NumInv] = " + tDS.Tables("ACC_K").Rows(Y).Item("NumInv").ToString +
                                     ", [SNumInv] = '" + tDS.Tables("ACC_K").Rows(Y).Item("SNumInv").ToString.Replace("'", "''") +
                                     "', [Audit] = " + Change_To_String(CBool(tDS.Tables("ACC_K").Rows(Y).Item("Audit").ToString)) +
                                     ", [SP] = " + Change_To_String(CBool(tDS.Tables("ACC_K").Rows(Y).Item("SP").ToString)) +
                                     ", [Send] = " + Change_To_String(CBool(tDS.Tables("ACC_K").Rows(Y).Item("Send").ToString)) +
                                     ", [SSend] = '" + tDS.Tables("ACC_K").Rows(Y).Item("SSend").ToString.Replace("'", "''") +
                                     "', [SSendE] = '" + tDS.Tables("ACC_K").Rows(Y).Item("SSendE").ToString.Replace("'", "''") +
                                     "', [SPay] = '" + tDS.Tables("ACC_K").Rows(Y).Item("SPay").ToString.Replace("'", "''") +
                                     "', [SPayE] = '" + tDS.Tables("ACC_K").Rows(Y).Item("SPayE").ToString.Replace("'", "''") +
                                     "', [UserName] = '" + tDS.Tables("ACC_K").Rows(Y).Item("UserName").ToString.Replace("'", "''") +
                                     "', [LastDate] = '" + Format(CDate(tDS.Tables("ACC_K").Rows(Y).Item("LastDate").ToString), S_Date) + "'",
                                     " Where [Number] = " + CStr(NumRec))

            Case "ACC_Z"
                ' Salesman record: only Ras, UserName and LastDate are written.
                Data_UpDate("ACC_Z", "[Ras] = '" + tDS.Tables("ACC_Z").Rows(Y).Item("Ras").ToString.Replace("'", "''") +
                                     "', [UserName] = '" + tDS.Tables("ACC_Z").Rows(Y).Item("UserName").ToString.Replace("'", "''") +
                                     "', [LastDate] = '" + Format(CDate(tDS.Tables("ACC_Z").Rows(Y).Item("LastDate").ToString), S_Date) + "'",
                                     " Where [Number] = " + CStr(NumRec))

            Case "Stock_A"
                ' Product update that copies the source columns, including GNum and NumG.
                ' CmdOk_Click's renumbering pass later rewrites NumG from CodeG against local
                ' Numbers. NoTKE is rebuilt from NoTK with To_English.
                Data_UpDate("Stock_A", "[Code] = '" + tDS.Tables("Stock_A").Rows(Y).Item("Code").ToString.Replace("'", "''") +
                                       "', [NameA] = '" + tDS.Tables("Stock_A").Rows(Y).Item("NameA").ToString.Replace("'", "''") +
                                       "', [NameE] = '" + tDS.Tables("Stock_A").Rows(Y).Item("NameE").ToString.Replace("'", "''") +
                                       "', [NoPec] = '" + tDS.Tables("Stock_A").Rows(Y).Item("NoPec").ToString.Replace("'", "''") +
                                       "', [NoPecE] = '" + tDS.Tables("Stock_A").Rows(Y).Item("NoPecE").ToString.Replace("'", "''") +
                                       "', [SGroup] = '" + tDS.Tables("Stock_A").Rows(Y).Item("SGroup").ToString.Replace("'", "''") +
                                       "', [Gather] = " + Change_To_String(CBool(tDS.Tables("Stock_A").Rows(Y).Item("Gather").ToString)) +
                                       ", [FileName] = '" + tDS.Tables("Stock_A").Rows(Y).Item("FileName").ToString.Replace("'", "''") +
                                       "', [GNum] = " + tDS.Tables("Stock_A").Rows(Y).Item("GNum").ToString +
                                       ", [GCode] = '" + tDS.Tables("Stock_A").Rows(Y).Item("GCode").ToString.Replace("'", "''") +
                                       "', [Quality] = '" + tDS.Tables("Stock_A").Rows(Y).Item("Quality").ToString.Replace("'", "''") +
                                       "', [Mensure] = '" + tDS.Tables("Stock_A").Rows(Y).Item("Mensure").ToString.Replace("'", "''") +
                                       "', [Source] = '" + tDS.Tables("Stock_A").Rows(Y).Item("Source").ToString.Replace("'", "''") +
                                       "', [Place] = '" + tDS.Tables("Stock_A").Rows(Y).Item("Place").ToString.Replace("'", "''") +
                                       "', [Maker] = '" + tDS.Tables("Stock_A").Rows(Y).Item("Maker").ToString.Replace("'", "''") +
                                       "', [Color] = '" + tDS.Tables("Stock_A").Rows(Y).Item("Color").ToString.Replace("'", "''") +
                                       "', [Origin] = '" + tDS.Tables("Stock_A").Rows(Y).Item("Origin").ToString.Replace("'", "''") +
                                       "', [Style] = '" + tDS.Tables("Stock_A").Rows(Y).Item("Style").ToString.Replace("'", "''") +
                                       "', [Type1] = '" + tDS.Tables("Stock_A").Rows(Y).Item("Type1").ToString.Replace("'", "''") +
                                       "', [Type2] = '" + tDS.Tables("Stock_A").Rows(Y).Item("Type2").ToString.Replace("'", "''") +
                                       "', [Serial1] = '" + tDS.Tables("Stock_A").Rows(Y).Item("Serial1").ToString.Replace("'", "''") +
                                       "', [Serial2] = '" + tDS.Tables("Stock_A").Rows(Y).Item("Serial2").ToString.Replace("'", "''") +
                                       "', [NumType] = " + tDS.Tables("Stock_A").Rows(Y).Item("NumType").ToString +
                                       ", [DefType] = " + Change_To_String(CBool(tDS.Tables("Stock_A").Rows(Y).Item("DefType").ToString)) +
                                       ", [NumLow] = " + tDS.Tables("Stock_A").Rows(Y).Item("NumLow").ToString +
                                       ", [NumHigh] = " + tDS.Tables("Stock_A").Rows(Y).Item("NumHigh").ToString +
                                       ", [NH] = " + tDS.Tables("Stock_A").Rows(Y).Item("NH").ToString +
                                       ", [VAT] = " + tDS.Tables("Stock_A").Rows(Y).Item("VAT").ToString +
                                       ", [Gift] = " + tDS.Tables("Stock_A").Rows(Y).Item("Gift").ToString +
                                       ", [NumG] = " + tDS.Tables("Stock_A").Rows(Y).Item("NumG").ToString +
                                       ", [CodeG] = '" + tDS.Tables("Stock_A").Rows(Y).Item("CodeG").ToString.Replace("'", "''") +
                                       "', [TypeG1] = '" + tDS.Tables("Stock_A").Rows(Y).Item("TypeG1").ToString.Replace("'", "''") +
                                       "', [NumT] = " + tDS.Tables("Stock_A").Rows(Y).Item("NumT").ToString +
                                       ", [TypeG2] = '" + tDS.Tables("Stock_A").Rows(Y).Item("TypeG2").ToString.Replace("'", "''") +
                                       "', [Money] = '" + tDS.Tables("Stock_A").Rows(Y).Item("Money").ToString.Replace("'", "''") +
                                       "', [RMoney] = '" + tDS.Tables("Stock_A").Rows(Y).Item("RMoney").ToString.Replace("'", "''") +
                                       "', [NoTK] = '" + tDS.Tables("Stock_A").Rows(Y).Item("NoTK").ToString.Replace("'", "''") +
                                       "', [NoTKE] = '" + To_English(tDS.Tables("Stock_A").Rows(Y).Item("NoTK").ToString).Replace("'", "''") +
                                       "', [Pur06] = " + tDS.Tables("Stock_A").Rows(Y).Item("Pur06").ToString +
                                       ", [Pur16] = " + tDS.Tables("Stock_A").Rows(Y).Item("Pur16").ToString +
                                       ", [Sale01] = " + tDS.Tables("Stock_A").Rows(Y).Item("Sale01").ToString +
                                       ", [Sale02] = " + tDS.Tables("Stock_A").Rows(Y).Item("Sale02").ToString +
                                       ", [Sale03] = " + tDS.Tables("Stock_A").Rows(Y).Item("Sale03").ToString +
                                       ", [Sale04] = " + tDS.Tables("Stock_A").Rows(Y).Item("Sale04").ToString +
                                       ", [Sale05] = " + tDS.Tables("Stock_A").Rows(Y).Item("Sale05").ToString +
                                       ", [Sale06] = " + tDS.Tables("Stock_A").Rows(Y).Item("Sale06").ToString +
                                       ", [Sale11] = " + tDS.Tables("Stock_A").Rows(Y).Item("Sale11").ToString +
                                       ", [Sale12] = " + tDS.Tables("Stock_A").Rows(Y).Item("Sale12").ToString +
                                       ", [Sale13] = " + tDS.Tables("Stock_A").Rows(Y).Item("Sale13").ToString +
                                       ", [Sale14] = " + tDS.Tables("Stock_A").Rows(Y).Item("Sale14").ToString +
                                       ", [Sale15] = " + tDS.Tables("Stock_A").Rows(Y).Item("Sale15").ToString +
                                       ", [Sale16] = " + tDS.Tables("Stock_A").Rows(Y).Item("Sale16").ToString +
                                       ", [LSale1] = " + tDS.Tables("Stock_A").Rows(Y).Item("LSale1").ToString +
                                       ", [OSale1] = " + tDS.Tables("Stock_A").Rows(Y).Item("OSale1").ToString +
                                       ", [WSale1] = " + tDS.Tables("Stock_A").Rows(Y).Item("WSale1").ToString +
                                       ", [ASale1] = " + tDS.Tables("Stock_A").Rows(Y).Item("ASale1").ToString +
                                       ", [LSale2] = " + tDS.Tables("Stock_A").Rows(Y).Item("LSale2").ToString +
                                       ", [OSale2] = " + tDS.Tables("Stock_A").Rows(Y).Item("OSale2").ToString +
                                       ", [WSale2] = " + tDS.Tables("Stock_A").Rows(Y).Item("WSale2").ToString +
                                       ", [ASale2] = " + tDS.Tables("Stock_A").Rows(Y).Item("ASale2").ToString +
                                       ", [SolRet] = " + tDS.Tables("Stock_A").Rows(Y).Item("SolRet").ToString +
                                       ", [Note] = '" + tDS.Tables("Stock_A").Rows(Y).Item("Note").ToString.Replace("'", "''") +
                                       "', [SP] = " + Change_To_String(CBool(tDS.Tables("Stock_A").Rows(Y).Item("SP").ToString)) +
                                       ", [UserName] = '" + tDS.Tables("Stock_A").Rows(Y).Item("UserName").ToString.Replace("'", "''") +
                                       "', [LastDate] = '" + Format(CDate(tDS.Tables("Stock_A").Rows(Y).Item("LastDate").ToString), S_Date) + "'",
                                       " Where [Number] = " + CStr(NumRec))

            Case "Stock_C"
                ' Inserted as a child of product NumRec; CmdOk_Click deletes the product's old
                ' Stock_C rows before calling this. NumCode is copied from the source and is later
                ' rewritten by the renumbering pass where it is non-zero.
                Data_Insert("Stock_C",
                            "[Number], [NumCode], [Code], [Name], [Mensure], [Color], [Type], [Qty], [TPrice], [UPrice], [Total]",
                            CStr(NumRec) + ", " + tDS.Tables("Stock_C").Rows(Y).Item("NumCode").ToString +
                            ", '" + tDS.Tables("Stock_C").Rows(Y).Item("Code").ToString.Replace("'", "''") +
                            "', '" + tDS.Tables("Stock_C").Rows(Y).Item("Name").ToString.Replace("'", "''") +
                            "', '" + tDS.Tables("Stock_C").Rows(Y).Item("Mensure").ToString.Replace("'", "''") +
                            "', '" + tDS.Tables("Stock_C").Rows(Y).Item("Color").ToString.Replace("'", "''") +
                            "', '" + tDS.Tables("Stock_C").Rows(Y).Item("Type").ToString.Replace("'", "''") +
                            "', " + tDS.Tables("Stock_C").Rows(Y).Item("Qty").ToString +
                            ", '" + tDS.Tables("Stock_C").Rows(Y).Item("TPrice").ToString.Replace("'", "''") +
                            "', " + tDS.Tables("Stock_C").Rows(Y).Item("UPrice").ToString +
                            ", " + tDS.Tables("Stock_C").Rows(Y).Item("Total").ToString + "")

            Case "Stock_D"
                ' Unlike the other cases, this one reads from two places: the invoice header from
                ' tDS.Tables("Stock_F") at row FoFo, and the line from the local
                ' DS.Tables("Stock_G") at row Y. The caller must set FoFo to the invoice's tDS row
                ' index and keep the local lines loaded in DS.
                Data_Insert("Stock_D",
                            "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]",
                             CStr(NumRec) + ", '" + tDS.Tables("Stock_F").Rows(FoFo).Item("Code").ToString.Replace("'", "''") +
                             "', '" + DS.Tables("Stock_G").Rows(Y).Item("Code").ToString.Replace("'", "''") +
                             "', '" + Format(CDate(tDS.Tables("Stock_F").Rows(FoFo).Item("Date").ToString), S_Date) +
                             "', " + DS.Tables("Stock_G").Rows(Y).Item("UPrice").ToString +
                             ", '" + tDS.Tables("Stock_F").Rows(FoFo).Item("Money").ToString.Replace("'", "''") +
                             "', " + tDS.Tables("Stock_F").Rows(FoFo).Item("SolM").ToString +
                             ", '" + DS.Tables("Stock_G").Rows(Y).Item("Type").ToString.Replace("'", "''") + "'")

            Case "Stock_F"
                ' FoFo receives the local ACC_A Number of the invoice's customer Code, or 0. The
                ' caller later overwrites FoFo with a row index before it reaches the Stock_D
                ' case.
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" + tDS.Tables("Stock_F").Rows(Y).Item("Code").ToString.Replace("'", "''") + "'", "ACC_A", DS)
                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    FoFo = CInt(DS.Tables("ACC_A").Rows(0).Item("Number").ToString)
                Else
                    FoFo = 0
                End If
                DS.Tables("ACC_A").Clear()
                ' NumRec is set to NumQ, linking the invoice to its local ACC_D record rather than
                ' the source's. NumCode gets the customer lookup just made. Every other column
                ' comes from the source row.
                Data_UpDate("Stock_F", "[Date] = '" + Format(CDate(tDS.Tables("Stock_F").Rows(Y).Item("Date").ToString), S_Date) +
                                       "', [NumB] = " + tDS.Tables("Stock_F").Rows(Y).Item("NumB").ToString +
                                       ", [NumInv] = '" + tDS.Tables("Stock_F").Rows(Y).Item("NumInv").ToString.Replace("'", "''") +
                                       "', [NumOrder] = '" + tDS.Tables("Stock_F").Rows(Y).Item("NumOrder").ToString.Replace("'", "''") +
                                       "', [NumRec] = " + CStr(NumQ) +
                                       ", [CodeInv] = " + tDS.Tables("Stock_F").Rows(Y).Item("CodeInv").ToString +
                                       ", [NoInv] = '" + tDS.Tables("Stock_F").Rows(Y).Item("NoInv").ToString.Replace("'", "''") +
                                       "', [NoInvE] = '" + tDS.Tables("Stock_F").Rows(Y).Item("NoInvE").ToString.Replace("'", "''") +
                                       "', [Total] = " + tDS.Tables("Stock_F").Rows(Y).Item("Total").ToString +
                                       ", [SolNet] = " + tDS.Tables("Stock_F").Rows(Y).Item("SolNet").ToString +
                                       ", [SolH] = " + tDS.Tables("Stock_F").Rows(Y).Item("SolH").ToString +
                                       ", [SolOther] = " + tDS.Tables("Stock_F").Rows(Y).Item("SolOther").ToString +
                                       ", [SolD] = " + tDS.Tables("Stock_F").Rows(Y).Item("SolD").ToString +
                                       ", [SolPay] = " + tDS.Tables("Stock_F").Rows(Y).Item("SolD").ToString +
                                       ", [SolRet] = " + tDS.Tables("Stock_F").Rows(Y).Item("SolRet").ToString +
                                       ", [MVAT] = " + tDS.Tables("Stock_F").Rows(Y).Item("MVAT").ToString +
                                       ", [Discount] = " + tDS.Tables("Stock_F").Rows(Y).Item("Discount").ToString +
                                       ", [Money] = '" + tDS.Tables("Stock_F").Rows(Y).Item("Money").ToString.Replace("'", "''") +
                                       "', [RMoney] = '" + tDS.Tables("Stock_F").Rows(Y).Item("RMoney").ToString.Replace("'", "''") +
                                       "', [SolM] = " + tDS.Tables("Stock_F").Rows(Y).Item("SolM").ToString +
                                       ", [NumCode] = " + CStr(FoFo) +
                                       ", [Code] = '" + tDS.Tables("Stock_F").Rows(Y).Item("Code").ToString.Replace("'", "''") +
                                       "', [Name] = '" + tDS.Tables("Stock_F").Rows(Y).Item("Name").ToString.Replace("'", "''") +
                                       "', [Customer] = '" + tDS.Tables("Stock_F").Rows(Y).Item("Customer").ToString.Replace("'", "''") +
                                       "', [TSale] = '" + tDS.Tables("Stock_F").Rows(Y).Item("TSale").ToString.Replace("'", "''") +
                                       "', [CCode] = '" + tDS.Tables("Stock_F").Rows(Y).Item("CCode").ToString.Replace("'", "''") +
                                       "', [TSaleE] = '" + tDS.Tables("Stock_F").Rows(Y).Item("TSaleE").ToString.Replace("'", "''") +
                                       "', [TPay] = '" + tDS.Tables("Stock_F").Rows(Y).Item("TPay").ToString.Replace("'", "''") +
                                       "', [TPayE] = '" + tDS.Tables("Stock_F").Rows(Y).Item("TPayE").ToString.Replace("'", "''") +
                                       "', [PayTime] = " + tDS.Tables("Stock_F").Rows(Y).Item("PayTime").ToString +
                                       ", [Note] = '" + tDS.Tables("Stock_F").Rows(Y).Item("Note").ToString.Replace("'", "''") +
                                       "', [SalesMan] = '" + tDS.Tables("Stock_F").Rows(Y).Item("SalesMan").ToString.Replace("'", "''") +
                                       "', [Audit] = " + Change_To_String(CBool(tDS.Tables("Stock_F").Rows(Y).Item("Audit").ToString)) +
                                       ", [SP] = " + Change_To_String(CBool(tDS.Tables("Stock_F").Rows(Y).Item("SP").ToString)) +
                                       ", [Send] = " + Change_To_String(CBool(tDS.Tables("Stock_F").Rows(Y).Item("Send").ToString)) +
                                       ", [SSend] = '" + tDS.Tables("Stock_F").Rows(Y).Item("SSend").ToString.Replace("'", "''") +
                                       "', [SSendE] = '" + tDS.Tables("Stock_F").Rows(Y).Item("SSendE").ToString.Replace("'", "''") +
                                       "', [Pay] = '" + tDS.Tables("Stock_F").Rows(Y).Item("Pay").ToString.Replace("'", "''") +
                                       "', [PayE] = '" + tDS.Tables("Stock_F").Rows(Y).Item("PayE").ToString.Replace("'", "''") +
                                       "', [Payment] = " + tDS.Tables("Stock_F").Rows(Y).Item("Payment").ToString +
                                       ", [CPay] = " + tDS.Tables("Stock_F").Rows(Y).Item("CPay").ToString +
                                       ", [FPay] = '" + Format(CDate(tDS.Tables("Stock_F").Rows(Y).Item("FPay").ToString), S_Date) +
                                       "', [UserName] = '" + tDS.Tables("Stock_F").Rows(Y).Item("UserName").ToString.Replace("'", "''") +
                                       "', [LastDate] = '" + Format(CDate(tDS.Tables("Stock_F").Rows(Y).Item("LastDate").ToString), S_Date) + "'",
                                       " Where [Number] = " + CStr(NumRec))

            Case "Stock_G"
                ' ItemNumber stays 0 when the product Code has no local Stock_A record.
                Dim ItemNumber As Integer = 0
                ' Only [Number] is selected. The table is cleared right after, so later Stock_A
                ' lookups into DS start empty.
                Read_To_DataSet("SELECT [Number] FROM [Stock_A] Where [Code] = '" + tDS.Tables("Stock_G").Rows(Y).Item("Code").ToString.Replace("'", "''") + "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    ItemNumber = CInt(DS.Tables("Stock_A").Rows(0).Item("Number").ToString)
                End If
                DS.Tables("Stock_A").Clear()
                ' Lines are inserted under invoice NumRec; the invoice stage deletes the invoice's
                ' old local lines before re-importing. NumCode holds the local product Number
                ' found above, and the dates are reformatted with S_Date.
                Data_Insert("Stock_G",
                            "[Number], [Num], [Stock], [SGroup], [NumCode], [Code], [Name], " & _
                            "[Serial], [BarCode], [Note], [Mensure], [Color], " & _
                            "[Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], " & _
                            "[UPrice], [Total], [TVAT], [SolRet], [Gather]",
                            CStr(NumRec) + ", " + tDS.Tables("Stock_G").Rows(Y).Item("Num").ToString +
                            ", '" + tDS.Tables("Stock_G").Rows(Y).Item("Stock").ToString.Replace("'", "''") +
                            "', '" + tDS.Tables("Stock_G").Rows(Y).Item("SGroup").ToString.Replace("'", "''") +
                            "', " + CStr(ItemNumber) +
                            ", '" + tDS.Tables("Stock_G").Rows(Y).Item("Code").ToString.Replace("'", "''") +
                            "', '" + tDS.Tables("Stock_G").Rows(Y).Item("Name").ToString.Replace("'", "''") +
                            "', '" + tDS.Tables("Stock_G").Rows(Y).Item("Serial").ToString.Replace("'", "''") +
                            "', '" + tDS.Tables("Stock_G").Rows(Y).Item("BarCode").ToString.Replace("'", "''") +
                            "', '" + tDS.Tables("Stock_G").Rows(Y).Item("Note").ToString.Replace("'", "''") +
                            "', '" + tDS.Tables("Stock_G").Rows(Y).Item("Mensure").ToString.Replace("'", "''") +
                            "', '" + tDS.Tables("Stock_G").Rows(Y).Item("Color").ToString.Replace("'", "''") +
                            "', '" + Format(CDate(tDS.Tables("Stock_G").Rows(Y).Item("Date1").ToString), S_Date) +
                            "', '" + Format(CDate(tDS.Tables("Stock_G").Rows(Y).Item("Date2").ToString), S_Date) +
                            "', '" + tDS.Tables("Stock_G").Rows(Y).Item("Type").ToString.Replace("'", "''") +
                            "', '" + tDS.Tables("Stock_G").Rows(Y).Item("TypeE").ToString.Replace("'", "''") +
                            "', " + tDS.Tables("Stock_G").Rows(Y).Item("Discount").ToString +
                            ", " + tDS.Tables("Stock_G").Rows(Y).Item("VAT").ToString +
                            ", " + tDS.Tables("Stock_G").Rows(Y).Item("Qty").ToString +
                            ", " + tDS.Tables("Stock_G").Rows(Y).Item("UPrice").ToString +
                            ", " + tDS.Tables("Stock_G").Rows(Y).Item("Total").ToString +
                            ", " + tDS.Tables("Stock_G").Rows(Y).Item("TVAT").ToString +
                            ", " + tDS.Tables("Stock_G").Rows(Y).Item("SolRet").ToString +
                            ", " + Change_To_String(CBool(tDS.Tables("Stock_G").Rows(Y).Item("Gather").ToString)))

            Case "Stock_W"
                ' Group record: Code, Name, Note, UserName and LastDate only.
                Data_UpDate("Stock_W", "[Code] = '" + tDS.Tables("Stock_W").Rows(Y).Item("Code").ToString.Replace("'", "''") +
                                       "', [Name] = '" + tDS.Tables("Stock_W").Rows(Y).Item("Name").ToString.Replace("'", "''") +
                                       "', [Note] = '" + tDS.Tables("Stock_W").Rows(Y).Item("Note").ToString.Replace("'", "''") +
                                       "', [UserName] = '" + tDS.Tables("Stock_W").Rows(Y).Item("UserName").ToString.Replace("'", "''") +
                                       "', [LastDate] = '" + Format(CDate(tDS.Tables("Stock_W").Rows(Y).Item("LastDate").ToString), S_Date) + "'",
                                       " Where [Number] = " + CStr(NumRec))

            Case "Stock_V"
                ' Warehouse record, with the same five columns as Stock_W.
                Data_UpDate("Stock_V", "[Code] = '" + tDS.Tables("Stock_V").Rows(Y).Item("Code").ToString.Replace("'", "''") +
                                       "', [Name] = '" + tDS.Tables("Stock_V").Rows(Y).Item("Name").ToString.Replace("'", "''") +
                                       "', [Note] = '" + tDS.Tables("Stock_V").Rows(Y).Item("Note").ToString.Replace("'", "''") +
                                       "', [UserName] = '" + tDS.Tables("Stock_V").Rows(Y).Item("UserName").ToString.Replace("'", "''") +
                                       "', [LastDate] = '" + Format(CDate(tDS.Tables("Stock_V").Rows(Y).Item("LastDate").ToString), S_Date) + "'",
                                       " Where [Number] = " + CStr(NumRec))

        End Select

    End Sub

    ''' <summary>
    ''' Returns a path in C:\InBox\Temp named with a random nine-digit number that no file there
    ''' uses yet. The caller must have created the folder.
    ''' </summary>
    Private Function Temp_Dest_FileName() As String

        Dim V As String = ""
        ' This local R hides the class field R inside this function.
        Dim R As New Random

        ' Random.Next excludes its upper bound, so names run from 100000000 to 999999998.
        V = Convert.ToString(R.Next(100000000, 999999999))
        ' Draws again until File.Exists is False, so the loop ends only on a free name.
        Do While (System.IO.File.Exists("C:\InBox\Temp\" + V))
            V = Convert.ToString(R.Next(100000000, 999999999))
        Loop
        Temp_Dest_FileName = "C:\InBox\Temp\" + V

    End Function

    ''' <summary>
    ''' Merges a salesman source into the local tables in a fixed order: customers, salesmen,
    ''' warehouses, invoices with their lines and ledger entries, receipts, then visits. Each stage
    ''' reads pending source rows into tDS and finds the local match in DS. It then picks the target
    ''' Number (a new empty record, the existing one, or 0 to skip), calls Add_To_Data, and deletes
    ''' or marks the source row. Customers are merged first because the invoice and receipt stages
    ''' resolve customer codes against local ACC_A.
    ''' </summary>
    Private Sub Import_From_SalesMan()

        ' No handler of its own, so errors go to ImportFailed in CmdOk_Click.
        On Error GoTo 0

        Label1.Text = "Import Customers Table ..."
        ' With tDatabaseType 0 or 3 the flag is compared with the text 'False'/'false', and with
        ' other types with the Boolean literal False. The same split recurs for Audit in the
        ' receipts and visits stages.
        If tDatabaseType = 0 Or tDatabaseType = 3 Then
            tRead_To_DataSet("SELECT * FROM [ACC_A] Where ([Tools] = 'False' Or [Tools] = 'false') And [Mos] = 1", "ACC_A", tDS)
        Else
            tRead_To_DataSet("SELECT * FROM [ACC_A] Where [Mos] = 1 And [Tools] = False", "ACC_A", tDS)
        End If
        ' The progress bar counts the source rows of the current stage and is reset at each stage.
        Me.Bar1.Maximum = tDS.Tables("ACC_A").Rows.Count
        Me.Bar1.Value = 0
        For I As Integer = 0 To tDS.Tables("ACC_A").Rows.Count - 1
            ' Customers are matched on Code.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" + tDS.Tables("ACC_A").Rows(I).Item("Code").ToString.Replace("'", "''") + "'", "ACC_A", DS)
            ' With no local match, an empty record is created and then filled. With a match, the
            ' local record is overwritten only when the source LastDate is the same or later;
            ' otherwise T_NumRec is 0 and Add_To_Data skips the row.
            If DS.Tables("ACC_A").Rows.Count = 0 Then
                T_NumRec = Add_Rec_Empty(10, "ACC_A")
            Else
                ' Example: a source row edited after the local copy has the later LastDate and
                ' wins. On equal LastDate values the source also wins, because the test is >=.
                If CDate(tDS.Tables("ACC_A").Rows(I).Item("LastDate").ToString) >= CDate(DS.Tables("ACC_A").Rows(0).Item("LastDate").ToString) Then
                    T_NumRec = CInt(DS.Tables("ACC_A").Rows(0).Item("Number").ToString)
                Else
                    T_NumRec = 0
                End If
            End If
            ' DS is emptied before Add_To_Data, which makes its own lookups into DS.
            DS.Clear()
            Me.Bar1.Value += 1
            ' Called even when T_NumRec is 0; Add_To_Data then returns at once.
            Add_To_Data(T_NumRec, "ACC_A", I)
            ' The source row is handled whether or not it was written locally. With CheckBox10
            ' ticked it is deleted; otherwise Tools = True keeps it out of the Tools = False query
            ' on later runs.
            If CheckBox10.Checked Then
                tData_Delete("ACC_A", " Where [Number] = " + tDS.Tables("ACC_A").Rows(I).Item("Number").ToString)
            Else
                tData_UpDate("ACC_A", "[Tools] = " + tChange_To_String(True), " Where [Number] = " + tDS.Tables("ACC_A").Rows(I).Item("Number").ToString)
            End If
            Application.DoEvents()
        Next
        tDS.Clear()

        Label1.Text = "Import Salesmen Table ..."
        ' Salesmen are read in full on every run with no flag filter and matched on Ras. An
        ' existing match is always overwritten, with no LastDate test.
        tRead_To_DataSet("SELECT * FROM [ACC_Z]", "ACC_Z", tDS)
        Me.Bar1.Maximum = tDS.Tables("ACC_Z").Rows.Count
        Me.Bar1.Value = 0
        For I As Integer = 0 To tDS.Tables("ACC_Z").Rows.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" + tDS.Tables("ACC_Z").Rows(I).Item("Ras").ToString.Replace("'", "''") + "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count = 0 Then
                T_NumRec = Add_Rec_Empty(9, "ACC_Z")
            Else
                T_NumRec = CInt(DS.Tables("ACC_Z").Rows(0).Item("Number").ToString)
            End If
            DS.Clear()
            Me.Bar1.Value += 1
            Add_To_Data(T_NumRec, "ACC_Z", I)
            ' Without CheckBox10 the source salesmen are left unchanged, so later runs read them
            ' again and overwrite the same local records.
            If CheckBox10.Checked Then
                tData_Delete("ACC_Z", " Where [Number] = " + tDS.Tables("ACC_Z").Rows(I).Item("Number").ToString)
            End If
            Application.DoEvents()
        Next
        tDS.Clear()

        Label1.Text = "Import Warehouses Table ..."
        tRead_To_DataSet("SELECT * FROM [Stock_V]", "Stock_V", tDS)
        Me.Bar1.Maximum = tDS.Tables("Stock_V").Rows.Count
        Me.Bar1.Value = 0
        For I As Integer = 0 To tDS.Tables("Stock_V").Rows.Count - 1
            ' Warehouses are matched on Name and, like salesmen, overwritten without a LastDate
            ' test.
            Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" + tDS.Tables("Stock_V").Rows(I).Item("Name").ToString.Replace("'", "''") + "'", "Stock_V", DS)
            If DS.Tables("Stock_V").Rows.Count = 0 Then
                T_NumRec = Add_Rec_Empty(17, "Stock_V")
            Else
                T_NumRec = CInt(DS.Tables("Stock_V").Rows(0).Item("Number").ToString)
            End If
            DS.Clear()
            Me.Bar1.Value += 1
            Add_To_Data(T_NumRec, "Stock_V", I)
            If CheckBox10.Checked Then
                tData_Delete("Stock_V", " Where [Number] = " + tDS.Tables("Stock_V").Rows(I).Item("Number").ToString)
            End If
            Application.DoEvents()
        Next
        tDS.Clear()

        Label1.Text = "Import Invoices Tables ..."
        ' Only invoices not yet imported (CPay <> -1) are read, in Date then NumB order. Rows
        ' marked CPay = -1 at the end of this loop drop out of later runs.
        tRead_To_DataSet("SELECT * FROM [Stock_F] Where [CPay] <> -1 Order By [Date], [NumB]", "Stock_F", tDS)
        Me.Bar1.Maximum = tDS.Tables("Stock_F").Rows.Count
        Me.Bar1.Value = 0
        For I As Integer = 0 To tDS.Tables("Stock_F").Rows.Count - 1
            ' An invoice is matched on the pair NumInv and NoInv.
            Read_To_DataSet("SELECT * FROM [Stock_F] Where [NumInv] = '" + tDS.Tables("Stock_F").Rows(I).Item("NumInv").ToString.Replace("'", "''") +
                            "' And [NoInv] = '" + tDS.Tables("Stock_F").Rows(I).Item("NoInv").ToString.Replace("'", "''") + "'", "Stock_F", DS)
            If DS.Tables("Stock_F").Rows.Count = 0 Then
                ' New invoice: an empty Stock_F record, plus an empty ACC_D record for its ledger
                ' entries when CodeInv is 0, 1, 2 or 8. NumQ is zeroed first so that other kinds
                ' carry no ACC_D link.
                T_NumRec = Add_Rec_Empty(13, "Stock_F")
                NumQ = 0
                ' CodeInv is compared as text against numbers, so VB converts the text to a number
                ' for each test.
                If tDS.Tables("Stock_F").Rows(I).Item("CodeInv").ToString = 0 Or tDS.Tables("Stock_F").Rows(I).Item("CodeInv").ToString = 1 _
                Or tDS.Tables("Stock_F").Rows(I).Item("CodeInv").ToString = 2 Or tDS.Tables("Stock_F").Rows(I).Item("CodeInv").ToString = 8 Then
                    NumQ = Add_Rec_Empty(12, "ACC_D")
                End If
            Else
                ' Existing invoice with an equal or later source LastDate. Before overwriting, the
                ' old local record is unwound: its ACC_D entries are reversed and deleted, each
                ' old line goes through a Remove_* helper, and then its lines and its line Stock_D
                ' rows are deleted.
                If CDate(tDS.Tables("Stock_F").Rows(I).Item("LastDate").ToString) >= CDate(DS.Tables("Stock_F").Rows(0).Item("LastDate").ToString) Then
                    T_NumRec = CInt(DS.Tables("Stock_F").Rows(0).Item("Number").ToString)

                    If tDS.Tables("Stock_F").Rows(I).Item("CodeInv").ToString = 0 Or tDS.Tables("Stock_F").Rows(I).Item("CodeInv").ToString = 1 _
                    Or tDS.Tables("Stock_F").Rows(I).Item("CodeInv").ToString = 2 Or tDS.Tables("Stock_F").Rows(I).Item("CodeInv").ToString = 8 Then
                        ' The existing invoice's NumRec gives the local ACC_D Number to reuse.
                        NumQ = CInt(DS.Tables("Stock_F").Rows(0).Item("NumRec").ToString)
                        Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " + CStr(NumQ), "ACC_D", DS)
                        ' The local invoice's Send value decides whether its entries were posted.
                        ' If they were, each is reversed through Make_HR with the negated amount:
                        ' Maden entries with True, others with their Daen and False. For example a
                        ' Maden of 150 is posted again as -150.
                        If DS.Tables("Stock_F").Rows(0).Item("Send").ToString Then
                            Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " + CStr(NumQ) + " Order By [Num]", "ACC_E", DS)
                            For M As Integer = 0 To DS.Tables("ACC_E").Rows.Count - 1
                                If Val(DS.Tables("ACC_E").Rows(M).Item("Maden").ToString) <> 0 Then
                                    Make_HR(-Val(DS.Tables("ACC_E").Rows(M).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(M).Item("SolM").ToString), DS.Tables("ACC_E").Rows(M).Item("Money").ToString,
                                            True, DS.Tables("ACC_E").Rows(M).Item("Code").ToString, CInt(DS.Tables("ACC_E").Rows(M).Item("Number").ToString),
                                            CDate(DS.Tables("ACC_E").Rows(M).Item("Date").ToString))
                                Else
                                    Make_HR(-Val(DS.Tables("ACC_E").Rows(M).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(M).Item("SolM").ToString), DS.Tables("ACC_E").Rows(M).Item("Money").ToString,
                                            False, DS.Tables("ACC_E").Rows(M).Item("Code").ToString, CInt(DS.Tables("ACC_E").Rows(M).Item("Number").ToString),
                                            CDate(DS.Tables("ACC_E").Rows(M).Item("Date").ToString))
                                End If
                            Next M
                            DS.Tables("ACC_E").Clear()
                        End If
                        ' If the linked ACC_D record is gone locally, a fresh empty one is created
                        ' and NumQ points to it.
                        If DS.Tables("ACC_D").Rows.Count = 0 Then
                            NumQ = Add_Rec_Empty(12, "ACC_D")
                        End If
                        DS.Tables("ACC_D").Clear()
                        ' The old entry rows are removed; the source entries are inserted later in
                        ' this iteration.
                        Data_Delete("ACC_E", " Where [Number] = " + CStr(NumQ))
                    Else
                        ' Invoices of other kinds carry no ACC_D link.
                        NumQ = 0
                    End If
                    ' The old local lines are read so each can go through its Remove_* helper
                    ' before deletion.
                    Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " + CStr(T_NumRec) + " Order By [Num]", "Stock_G", DS)
                    For I2 As Integer = 0 To DS.Tables("Stock_G").Rows.Count - 1
                        ' CodeInv picks the helper family: 0, 1, 2, 5, 8 and 9 use the
                        ' Remove_Items_* helpers, 6 the Remove_*_Items helpers, and 7 the
                        ' Remove_Moving_* helpers; any other value calls nothing. An empty TypeE
                        ' picks the Balance helper and a non-empty one the Gather helper.
                        ' Users_Check(11) chooses the plain helper, which takes Type, over the
                        ' 11-suffixed one, which takes Serial.
                        Select Case Val(DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString)
                            Case 0, 1, 2, 5, 8, 9
                                If DS.Tables("Stock_G").Rows(I2).Item("TypeE").ToString = "" Then
                                    If Users_Check(11) Then
                                        Remove_Items_Balance(DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString, DS.Tables("Stock_F").Rows(0).Item("Money").ToString, DS.Tables("Stock_F").Rows(0).Item("SolM").ToString,
                                                             DS.Tables("Stock_F").Rows(0).Item("Total").ToString, DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString, DS.Tables("Stock_F").Rows(0).Item("SolH").ToString,
                                                             DS.Tables("Stock_F").Rows(0).Item("Send").ToString, DS.Tables("Stock_G").Rows(I2).Item("Code").ToString,
                                                             DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString, DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(I2).Item("Color").ToString,
                                                             DS.Tables("Stock_G").Rows(I2).Item("Type").ToString, DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString,
                                                             DS.Tables("Stock_G").Rows(I2).Item("Total").ToString, DS.Tables("Stock_G").Rows(I2).Item("SolRet").ToString, CInt(DS.Tables("Stock_F").Rows(0).Item("Number").ToString),
                                                             DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                    Else
                                        Remove_Items_Balance11(DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString, DS.Tables("Stock_F").Rows(0).Item("Money").ToString, DS.Tables("Stock_F").Rows(0).Item("SolM").ToString,
                                                               DS.Tables("Stock_F").Rows(0).Item("Total").ToString, DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString, DS.Tables("Stock_F").Rows(0).Item("SolH").ToString,
                                                               DS.Tables("Stock_F").Rows(0).Item("Send").ToString, DS.Tables("Stock_G").Rows(I2).Item("Code").ToString,
                                                               DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString, DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(I2).Item("Color").ToString,
                                                               DS.Tables("Stock_G").Rows(I2).Item("Serial").ToString, DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString,
                                                               DS.Tables("Stock_G").Rows(I2).Item("Total").ToString, DS.Tables("Stock_G").Rows(I2).Item("SolRet").ToString, CInt(DS.Tables("Stock_F").Rows(0).Item("Number").ToString),
                                                               DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                    End If
                                Else
                                    If Users_Check(11) Then
                                        Remove_Items_Gather(DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString, DS.Tables("Stock_F").Rows(0).Item("Money").ToString, DS.Tables("Stock_F").Rows(0).Item("SolM").ToString,
                                                            DS.Tables("Stock_F").Rows(0).Item("Send").ToString, DS.Tables("Stock_G").Rows(I2).Item("Code").ToString,
                                                            DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString, DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(I2).Item("Color").ToString,
                                                            DS.Tables("Stock_G").Rows(I2).Item("Type").ToString, DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString,
                                                            DS.Tables("Stock_G").Rows(I2).Item("Total").ToString, DS.Tables("Stock_G").Rows(I2).Item("Gather").ToString, CInt(DS.Tables("Stock_F").Rows(0).Item("Number").ToString),
                                                            DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                    Else
                                        Remove_Items_Gather11(DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString, DS.Tables("Stock_F").Rows(0).Item("Money").ToString, DS.Tables("Stock_F").Rows(0).Item("SolM").ToString,
                                                              DS.Tables("Stock_F").Rows(0).Item("Send").ToString, DS.Tables("Stock_G").Rows(I2).Item("Code").ToString,
                                                              DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString, DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(I2).Item("Color").ToString,
                                                              DS.Tables("Stock_G").Rows(I2).Item("Serial").ToString, DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString,
                                                              DS.Tables("Stock_G").Rows(I2).Item("Total").ToString, DS.Tables("Stock_G").Rows(I2).Item("Gather").ToString, CInt(DS.Tables("Stock_F").Rows(0).Item("Number").ToString),
                                                              DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                    End If
                                End If
                            Case 6
                                If DS.Tables("Stock_G").Rows(I2).Item("TypeE").ToString = "" Then
                                    If Users_Check(11) Then
                                        Remove_Balance_Items(DS.Tables("Stock_G").Rows(I2).Item("VAT").ToString, DS.Tables("Stock_F").Rows(0).Item("SolNet").ToString,
                                                             DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString, DS.Tables("Stock_F").Rows(0).Item("Send").ToString,
                                                             DS.Tables("Stock_G").Rows(I2).Item("Code").ToString, DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString, DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString,
                                                             DS.Tables("Stock_G").Rows(I2).Item("Color").ToString, DS.Tables("Stock_G").Rows(I2).Item("Type").ToString, DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString,
                                                             DS.Tables("Stock_G").Rows(I2).Item("Total").ToString,
                                                             DS.Tables("Stock_F").Rows(0).Item("Money").ToString, DS.Tables("Stock_F").Rows(0).Item("SolM").ToString, CInt(DS.Tables("Stock_F").Rows(0).Item("Number").ToString),
                                                             DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                    Else
                                        Remove_Balance_Items11(DS.Tables("Stock_G").Rows(I2).Item("VAT").ToString, DS.Tables("Stock_F").Rows(0).Item("SolNet").ToString,
                                                               DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString, DS.Tables("Stock_F").Rows(0).Item("Send").ToString,
                                                               DS.Tables("Stock_G").Rows(I2).Item("Code").ToString, DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString, DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString,
                                                               DS.Tables("Stock_G").Rows(I2).Item("Color").ToString, DS.Tables("Stock_G").Rows(I2).Item("Serial").ToString, DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString,
                                                               DS.Tables("Stock_G").Rows(I2).Item("Total").ToString,
                                                               DS.Tables("Stock_F").Rows(0).Item("Money").ToString, DS.Tables("Stock_F").Rows(0).Item("SolM").ToString, CInt(DS.Tables("Stock_F").Rows(0).Item("Number").ToString),
                                                               DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                    End If
                                Else
                                    If Users_Check(11) Then
                                        Remove_Gather_Items(DS.Tables("Stock_F").Rows(0).Item("Send").ToString,
                                                            DS.Tables("Stock_G").Rows(I2).Item("Code").ToString, DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString, DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString,
                                                            DS.Tables("Stock_G").Rows(I2).Item("Color").ToString, DS.Tables("Stock_G").Rows(I2).Item("Type").ToString, DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString,
                                                            DS.Tables("Stock_G").Rows(I2).Item("Total").ToString, DS.Tables("Stock_G").Rows(I2).Item("Gather").ToString,
                                                            DS.Tables("Stock_F").Rows(0).Item("Money").ToString, DS.Tables("Stock_F").Rows(0).Item("SolM").ToString, CInt(DS.Tables("Stock_F").Rows(0).Item("Number").ToString),
                                                            DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                    Else
                                        Remove_Gather_Items11(DS.Tables("Stock_F").Rows(0).Item("Send").ToString,
                                                              DS.Tables("Stock_G").Rows(I2).Item("Code").ToString, DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString, DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString,
                                                              DS.Tables("Stock_G").Rows(I2).Item("Color").ToString, DS.Tables("Stock_G").Rows(I2).Item("Serial").ToString, DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString,
                                                              DS.Tables("Stock_G").Rows(I2).Item("Total").ToString, DS.Tables("Stock_G").Rows(I2).Item("Gather").ToString,
                                                              DS.Tables("Stock_F").Rows(0).Item("Money").ToString, DS.Tables("Stock_F").Rows(0).Item("SolM").ToString, CInt(DS.Tables("Stock_F").Rows(0).Item("Number").ToString),
                                                              DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                    End If
                                End If

                            ' Kind 7 treats consecutive lines as pairs: row I2 gives the first
                            ' Stock value and row I2 + 1 the second. The lines are therefore
                            ' expected in pairs when ordered by Num.
                            Case 7
                                If Users_Check(11) Then
                                    Remove_Moving_Items(DS.Tables("Stock_F").Rows(0).Item("Send").ToString,
                                                        DS.Tables("Stock_G").Rows(I2).Item("Code").ToString, DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString, DS.Tables("Stock_G").Rows(I2 + 1).Item("Stock").ToString,
                                                        DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(I2).Item("Color").ToString, DS.Tables("Stock_G").Rows(I2).Item("Type").ToString,
                                                        DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString, DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                Else
                                    Remove_Moving_Items11(DS.Tables("Stock_F").Rows(0).Item("Send").ToString,
                                                          DS.Tables("Stock_G").Rows(I2).Item("Code").ToString, DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString, DS.Tables("Stock_G").Rows(I2 + 1).Item("Stock").ToString,
                                                          DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(I2).Item("Color").ToString, DS.Tables("Stock_G").Rows(I2).Item("Serial").ToString,
                                                          DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString, DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                End If
                                ' Skips the partner row just used. Changing the For variable
                                ' inside the body shifts the loop in VB, so the pairs (0,1), (2,3)
                                ' and so on are each handled once.
                                I2 += 1

                        End Select

                    Next I2
                    ' Cleared before the deletes, so the later lookup of the re-imported lines
                    ' fills an empty table.
                    DS.Tables("Stock_G").Clear()

                    ' Deletes the old lines; the source lines are inserted below under the same
                    ' T_NumRec.
                    Data_Delete("Stock_G", " Where [Number] = " + CStr(T_NumRec))
                    ' Removes this invoice's Stock_D rows that have a non-empty CodeB. Rows with
                    ' NumInv 0 are not touched, since T_NumRec is positive here.
                    Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " + CStr(T_NumRec))

                Else
                    ' The local copy is newer, so nothing is written locally; the source row is
                    ' still deleted or marked below.
                    T_NumRec = 0
                    NumQ = 0
                End If
            End If
            ' Empties every DS table before Add_To_Data's Stock_F case makes its own customer
            ' lookup.
            DS.Clear()
            Me.Bar1.Value += 1
            ' Writes the header. Add_To_Data's Stock_F case reads NumQ, so NumQ must already be
            ' settled above.
            Add_To_Data(T_NumRec, "Stock_F", I)
            If T_NumRec > 0 Then
                ' Per-invoice accumulators are reset only when the invoice is actually written.
                SumRate = 0.0
                SolRet = 0.0
                R = 0.0

                ' Source lines are selected by the source invoice Number and inserted under the
                ' local T_NumRec.
                tRead_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " + tDS.Tables("Stock_F").Rows(I).Item("Number").ToString + " Order By [Num]", "Stock_G", tDS)
                For I2 As Integer = 0 To tDS.Tables("Stock_G").Rows.Count - 1
                    Add_To_Data(T_NumRec, "Stock_G", I2)
                Next
                tDS.Tables("Stock_G").Clear()

                ' The lines are read back from the local table, so posting uses the local values,
                ' including the NumCode resolved on insert.
                Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " + CStr(T_NumRec) + " Order By [Num]", "Stock_G", DS)
                For I2 As Integer = 0 To DS.Tables("Stock_G").Rows.Count - 1
                    Select Case Val(tDS.Tables("Stock_F").Rows(I).Item("CodeInv").ToString)
                        Case 0, 1, 2, 5, 8, 9
                            FoFo = I
                            ' One Stock_D row is written for each line of these invoice kinds.
                            Add_To_Data(T_NumRec, "Stock_D", I2)
                            If DS.Tables("Stock_G").Rows(I2).Item("TypeE").ToString = "" Then
                                ' R spreads the invoice's SolOther minus SolH over the lines in
                                ' proportion to their Total. Example: line Total 200, SolOther 30,
                                ' SolH 10 and invoice Total 1000 give 200 × 20 / 1000 = 4. An
                                ' invoice Total of 0 gives R = 0 instead of a division by zero.
                                If Val(tDS.Tables("Stock_F").Rows(I).Item("Total").ToString) <> 0 Then
                                    R = Math.Round(Val(DS.Tables("Stock_G").Rows(I2).Item("Total").ToString) * (Val(tDS.Tables("Stock_F").Rows(I).Item("SolOther").ToString) - Val(tDS.Tables("Stock_F").Rows(I).Item("SolH").ToString)) /
                                                   Val(tDS.Tables("Stock_F").Rows(I).Item("Total").ToString), Users_Digits)
                                Else
                                    R = 0.0
                                End If
                                ' Users_Check(11) picks the helper family. The 11-suffixed variant
                                ' receives Val(Serial) as an extra argument and Type as a number
                                ' instead of text.
                                If Users_Check(11) Then
                                    Add_Items_Balance(tDS.Tables("Stock_F").Rows(I).Item("NoInv").ToString, tDS.Tables("Stock_F").Rows(I).Item("Money").ToString, Val(tDS.Tables("Stock_F").Rows(I).Item("SolM").ToString), R,
                                                      tDS.Tables("Stock_F").Rows(I).Item("Send").ToString, DS.Tables("Stock_G").Rows(I2).Item("Code").ToString,
                                                      DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString, DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(I2).Item("Color").ToString,
                                                      DS.Tables("Stock_G").Rows(I2).Item("Type").ToString, Val(DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString),
                                                      Val(DS.Tables("Stock_G").Rows(I2).Item("UPrice").ToString), Val(DS.Tables("Stock_G").Rows(I2).Item("Total").ToString), SolRet, T_NumRec,
                                                      CDate(tDS.Tables("Stock_F").Rows(I).Item("Date").ToString), tDS.Tables("Stock_F").Rows(I).Item("Pay").ToString)
                                Else
                                    Add_Items_Balance11(tDS.Tables("Stock_F").Rows(I).Item("NoInv").ToString, tDS.Tables("Stock_F").Rows(I).Item("Money").ToString, Val(tDS.Tables("Stock_F").Rows(I).Item("SolM").ToString), R,
                                                        tDS.Tables("Stock_F").Rows(I).Item("Send").ToString, DS.Tables("Stock_G").Rows(I2).Item("Code").ToString,
                                                        DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString, DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(I2).Item("Color").ToString,
                                                        Val(DS.Tables("Stock_G").Rows(I2).Item("Serial").ToString), Val(DS.Tables("Stock_G").Rows(I2).Item("Type").ToString), Val(DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString),
                                                        Val(DS.Tables("Stock_G").Rows(I2).Item("UPrice").ToString), Val(DS.Tables("Stock_G").Rows(I2).Item("Total").ToString), SolRet, T_NumRec,
                                                        CDate(tDS.Tables("Stock_F").Rows(I).Item("Date").ToString), tDS.Tables("Stock_F").Rows(I).Item("Pay").ToString)
                                End If
                                ' Stores the line's SolRet, rounded to Users_Digits, on the local
                                ' line identified by its Num. The TypeE = '' condition limits the
                                ' update to plain lines.
                                Data_UpDate("Stock_G", "SolRet = " + CStr(Math.Round(SolRet, Users_Digits)), " Where [TypeE] = '' And [Number] = " +
                                            CStr(T_NumRec) + " And [Num] = " + CStr(Val(DS.Tables("Stock_G").Rows(I2).Item("Num").ToString)))
                                ' Example: two plain lines whose SolRet ends at 1.25 and 2.5 leave
                                ' SumRate at 3.75, rounded to Users_Digits.
                                SumRate = Math.Round(SumRate + SolRet, Users_Digits)

                            Else
                                If Users_Check(11) Then
                                    Add_Items_Gather(CInt(T_NumRec), tDS.Tables("Stock_F").Rows(I).Item("NoInv").ToString, tDS.Tables("Stock_F").Rows(I).Item("Money").ToString, Val(tDS.Tables("Stock_F").Rows(I).Item("SolM").ToString),
                                                     tDS.Tables("Stock_F").Rows(I).Item("Send").ToString, CInt(DS.Tables("Stock_G").Rows(I2).Item("NumCode").ToString), DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString,
                                                     DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(I2).Item("Color").ToString, DS.Tables("Stock_G").Rows(I2).Item("Type").ToString,
                                                     Val(DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString), DS.Tables("Stock_G").Rows(I2).Item("Gather").ToString,
                                                     Val(DS.Tables("Stock_G").Rows(I2).Item("UPrice").ToString), False, CDate(tDS.Tables("Stock_F").Rows(I).Item("Date").ToString), tDS.Tables("Stock_F").Rows(I).Item("Pay").ToString)
                                Else
                                    Add_Items_Gather11(CInt(T_NumRec), tDS.Tables("Stock_F").Rows(I).Item("NoInv").ToString, tDS.Tables("Stock_F").Rows(I).Item("Money").ToString, Val(tDS.Tables("Stock_F").Rows(I).Item("SolM").ToString),
                                                       tDS.Tables("Stock_F").Rows(I).Item("Send").ToString, CInt(DS.Tables("Stock_G").Rows(I2).Item("NumCode").ToString), DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString,
                                                       DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(I2).Item("Color").ToString,
                                                       Val(DS.Tables("Stock_G").Rows(I2).Item("Serial").ToString), Val(DS.Tables("Stock_G").Rows(I2).Item("Type").ToString),
                                                       Val(DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString), DS.Tables("Stock_G").Rows(I2).Item("Gather").ToString,
                                                       Val(DS.Tables("Stock_G").Rows(I2).Item("UPrice").ToString), False, CDate(tDS.Tables("Stock_F").Rows(I).Item("Date").ToString), tDS.Tables("Stock_F").Rows(I).Item("Pay").ToString)
                                End If
                            End If
                            ' Runs for every line of these kinds, so the header's SolRet is
                            ' rewritten each time and holds the full SumRate after the last line.
                            ' Gather lines write it without adding to SumRate.
                            Data_UpDate("Stock_F", "SolRet = " + CStr(Math.Round(SumRate, Users_Digits)), " Where [Number] = " + CStr(T_NumRec))
                        Case 6
                            If DS.Tables("Stock_G").Rows(I2).Item("TypeE").ToString = "" Then
                                ' For kind 6, R is the line's share of SolOther in proportion to
                                ' SolNet. Example: line Total 200, SolOther 50 and SolNet 1000
                                ' give 10. A SolNet of 0 gives 0.
                                If Val(tDS.Tables("Stock_F").Rows(I).Item("SolNet").ToString) <> 0 Then
                                    R = Math.Round(Val(DS.Tables("Stock_G").Rows(I2).Item("Total").ToString) * Val(tDS.Tables("Stock_F").Rows(I).Item("SolOther").ToString) / Val(tDS.Tables("Stock_F").Rows(I).Item("SolNet").ToString), Users_Digits)
                                Else
                                    R = 0.0
                                End If
                                If Users_Check(11) Then
                                    Add_Balance_Items(CByte(Val(DS.Tables("Stock_G").Rows(I2).Item("VAT").ToString)), R, tDS.Tables("Stock_F").Rows(I).Item("Send").ToString, DS.Tables("Stock_G").Rows(I2).Item("Code").ToString,
                                                      DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString, DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(I2).Item("Color").ToString,
                                                      DS.Tables("Stock_G").Rows(I2).Item("Type").ToString, Val(DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString), Val(DS.Tables("Stock_G").Rows(I2).Item("UPrice").ToString),
                                                      Val(DS.Tables("Stock_G").Rows(I2).Item("Total").ToString),
                                                      tDS.Tables("Stock_F").Rows(I).Item("Money").ToString, tDS.Tables("Stock_F").Rows(I).Item("SolM").ToString, T_NumRec,
                                                      CDate(tDS.Tables("Stock_F").Rows(I).Item("Date").ToString), tDS.Tables("Stock_F").Rows(I).Item("Pay").ToString)
                                Else
                                    Add_Balance_Items11(CByte(Val(DS.Tables("Stock_G").Rows(I2).Item("VAT").ToString)), R, tDS.Tables("Stock_F").Rows(I).Item("Send").ToString, DS.Tables("Stock_G").Rows(I2).Item("Code").ToString,
                                                        DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString, DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(I2).Item("Color").ToString,
                                                        Val(DS.Tables("Stock_G").Rows(I2).Item("Serial").ToString), Val(DS.Tables("Stock_G").Rows(I2).Item("Type").ToString),
                                                        Val(DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString), Val(DS.Tables("Stock_G").Rows(I2).Item("UPrice").ToString), Val(DS.Tables("Stock_G").Rows(I2).Item("Total").ToString),
                                                        tDS.Tables("Stock_F").Rows(I).Item("Money").ToString, tDS.Tables("Stock_F").Rows(I).Item("SolM").ToString, T_NumRec,
                                                        CDate(tDS.Tables("Stock_F").Rows(I).Item("Date").ToString), tDS.Tables("Stock_F").Rows(I).Item("Pay").ToString)
                                End If
                            Else
                                If Users_Check(11) Then
                                    Add_Gather_Items(CInt(T_NumRec), tDS.Tables("Stock_F").Rows(I).Item("Send").ToString, CInt(DS.Tables("Stock_G").Rows(I2).Item("NumCode").ToString), DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString, DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString,
                                                     DS.Tables("Stock_G").Rows(I2).Item("Color").ToString, DS.Tables("Stock_G").Rows(I2).Item("Type").ToString,
                                                     Val(DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString), DS.Tables("Stock_G").Rows(I2).Item("Gather").ToString, Val(DS.Tables("Stock_G").Rows(I2).Item("UPrice").ToString), False,
                                                     tDS.Tables("Stock_F").Rows(I).Item("Money").ToString, CDbl(tDS.Tables("Stock_F").Rows(I).Item("SolM").ToString),
                                                     CDate(tDS.Tables("Stock_F").Rows(I).Item("Date").ToString), tDS.Tables("Stock_F").Rows(I).Item("Pay").ToString)
                                Else
                                    Add_Gather_Items11(CInt(T_NumRec), tDS.Tables("Stock_F").Rows(I).Item("Send").ToString, CInt(DS.Tables("Stock_G").Rows(I2).Item("NumCode").ToString), DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString, DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString,
                                                       DS.Tables("Stock_G").Rows(I2).Item("Color").ToString, Val(DS.Tables("Stock_G").Rows(I2).Item("Serial").ToString), Val(DS.Tables("Stock_G").Rows(I2).Item("Type").ToString),
                                                       Val(DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString), DS.Tables("Stock_G").Rows(I2).Item("Gather").ToString, Val(DS.Tables("Stock_G").Rows(I2).Item("UPrice").ToString), False,
                                                       tDS.Tables("Stock_F").Rows(I).Item("Money").ToString, CDbl(tDS.Tables("Stock_F").Rows(I).Item("SolM").ToString),
                                                       CDate(tDS.Tables("Stock_F").Rows(I).Item("Date").ToString), tDS.Tables("Stock_F").Rows(I).Item("Pay").ToString)
                                End If
                            End If
                        ' Same pairing as in the removal loop: row I2 + 1 supplies the second
                        ' Stock value and is skipped by the increment below.
                        Case 7
                            If Users_Check(11) Then
                                Add_Moving_Items(tDS.Tables("Stock_F").Rows(I).Item("Send").ToString, DS.Tables("Stock_G").Rows(I2).Item("Code").ToString, DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString,
                                                 DS.Tables("Stock_G").Rows(I2 + 1).Item("Stock").ToString,
                                                 DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(I2).Item("Color").ToString, DS.Tables("Stock_G").Rows(I2).Item("Type").ToString,
                                                 Val(DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString), tDS.Tables("Stock_F").Rows(I).Item("Pay").ToString)
                            Else
                                Add_Moving_Items11(tDS.Tables("Stock_F").Rows(I).Item("Send").ToString, DS.Tables("Stock_G").Rows(I2).Item("Code").ToString, DS.Tables("Stock_G").Rows(I2).Item("Stock").ToString,
                                                   DS.Tables("Stock_G").Rows(I2 + 1).Item("Stock").ToString,
                                                   DS.Tables("Stock_G").Rows(I2).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(I2).Item("Color").ToString, Val(DS.Tables("Stock_G").Rows(I2).Item("Serial").ToString),
                                                   Val(DS.Tables("Stock_G").Rows(I2).Item("Qty").ToString), tDS.Tables("Stock_F").Rows(I).Item("Pay").ToString)
                            End If
                            I2 += 1
                    End Select
                Next I2
                DS.Tables("Stock_G").Clear()
                ' From here t_NumInv is the local invoice Number, which Add_To_Data's ACC_D case
                ' stores in NumInv.
                t_NumInv = T_NumRec

                ' The ledger part is imported only when the invoice has an ACC_D link. The source
                ' ACC_D and ACC_E rows are found through the source invoice's NumRec, not through
                ' NumQ.
                If NumQ <> 0 Then
                    tRead_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " + tDS.Tables("Stock_F").Rows(I).Item("NumRec").ToString, "ACC_D", tDS)
                    ' Only row 0 is used: one ACC_D record per invoice.
                    Add_To_Data(NumQ, "ACC_D", 0)
                    tDS.Tables("ACC_D").Clear()
                    tRead_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " + tDS.Tables("Stock_F").Rows(I).Item("NumRec").ToString + " Order By [Num]", "ACC_E", tDS)
                    For I2 As Integer = 0 To tDS.Tables("ACC_E").Rows.Count - 1
                        ' For each entry, NumDoc decides the link. A non-zero source NumDoc is
                        ' replaced by the local invoice Number, and zero stays zero; ACC_E's case
                        ' stores the result as NumDoc.
                        t_NumInv = tDS.Tables("ACC_E").Rows(I2).Item("NumDoc").ToString
                        If t_NumInv <> 0 Then
                            t_NumInv = T_NumRec
                        End If
                        Add_To_Data(NumQ, "ACC_E", I2)
                        ' Entries are posted through Make_HR with the positive amount: Maden
                        ' entries with True, otherwise Daen entries with False. An entry whose two
                        ' amounts are both zero posts nothing.
                        If Val(tDS.Tables("ACC_E").Rows(I2).Item("Maden").ToString) <> 0 Then
                            Make_HR(Val(tDS.Tables("ACC_E").Rows(I2).Item("Maden").ToString), Val(tDS.Tables("ACC_E").Rows(I2).Item("SolM").ToString), tDS.Tables("ACC_E").Rows(I2).Item("Money").ToString,
                                    True, tDS.Tables("ACC_E").Rows(I2).Item("Code").ToString, NumQ, CDate(tDS.Tables("ACC_E").Rows(I2).Item("Date").ToString))
                        Else
                            If Val(tDS.Tables("ACC_E").Rows(I2).Item("Daen").ToString) <> 0 Then
                                Make_HR(Val(tDS.Tables("ACC_E").Rows(I2).Item("Daen").ToString), Val(tDS.Tables("ACC_E").Rows(I2).Item("SolM").ToString), tDS.Tables("ACC_E").Rows(I2).Item("Money").ToString,
                                        False, tDS.Tables("ACC_E").Rows(I2).Item("Code").ToString, NumQ, CDate(tDS.Tables("ACC_E").Rows(I2).Item("Date").ToString))
                            End If
                        End If
                    Next I2
                    tDS.Tables("ACC_E").Clear()
                End If
            End If
            ' Source clean-up runs even when T_NumRec was 0. With CheckBox10 the header, lines and
            ' Stock_D rows are deleted from the source; otherwise CPay = -1 keeps the invoice out
            ' of the next run's query.
            If CheckBox10.Checked Then
                tData_Delete("Stock_F", " Where [Number] = " + tDS.Tables("Stock_F").Rows(I).Item("Number").ToString)
                tData_Delete("Stock_G", " Where [Number] = " + tDS.Tables("Stock_F").Rows(I).Item("Number").ToString)
                tData_Delete("Stock_D", " Where [NumInv] = " + tDS.Tables("Stock_F").Rows(I).Item("Number").ToString)
            Else
                tData_UpDate("Stock_F", "[CPay] = -1", " Where [Number] = " + tDS.Tables("Stock_F").Rows(I).Item("Number").ToString)
            End If
            ' For the ledger-linked kinds, the source ACC_D/ACC_E are also deleted, or the ACC_D
            ' is marked Audit = True. The mark takes it out of the receipts stage's Audit = False
            ' query.
            If tDS.Tables("Stock_F").Rows(I).Item("CodeInv").ToString = 0 Or tDS.Tables("Stock_F").Rows(I).Item("CodeInv").ToString = 1 _
            Or tDS.Tables("Stock_F").Rows(I).Item("CodeInv").ToString = 2 Or tDS.Tables("Stock_F").Rows(I).Item("CodeInv").ToString = 8 Then
                If CheckBox10.Checked Then
                    tData_Delete("ACC_D", " Where [Number] = " + tDS.Tables("Stock_F").Rows(I).Item("NumRec").ToString)
                    tData_Delete("ACC_E", " Where [Number] = " + tDS.Tables("Stock_F").Rows(I).Item("NumRec").ToString)
                    ' The receipts clean-up below uses the same NumInv 0 / empty CodeA filter,
                    ' keyed there by the receipt's own Number in UPrice.
                    tData_Delete("Stock_D", " Where [NumInv] = 0 And [CodeA] = ''" + " And [UPrice] = " + tDS.Tables("Stock_F").Rows(I).Item("NumRec").ToString)
                Else
                    tData_UpDate("ACC_D", "[Audit] = " + tChange_To_String(True), " Where [Number] = " + tDS.Tables("Stock_F").Rows(I).Item("NumRec").ToString)
                End If
            End If
            Application.DoEvents()
        Next
        tDS.Clear()

        Label1.Text = "Import Receipts Table ..."
        ' Receipts are the ACC_D records with Code 2 that are not yet audited. The text or Boolean
        ' form of the Audit test again depends on tDatabaseType.
        If tDatabaseType = 0 Or tDatabaseType = 3 Then
            tRead_To_DataSet("SELECT * FROM [ACC_D] Where ([Audit] = 'False' Or [Audit] = 'false') And [Code] = 2", "ACC_D", tDS)
        Else
            tRead_To_DataSet("SELECT * FROM [ACC_D] Where [Code] = 2 And [Audit] = False", "ACC_D", tDS)
        End If
        Me.Bar1.Maximum = tDS.Tables("ACC_D").Rows.Count
        Me.Bar1.Value = 0
        For I As Integer = 0 To tDS.Tables("ACC_D").Rows.Count - 1
            ' Receipts are matched on NumRec and NoInv.
            Read_To_DataSet("SELECT * FROM [ACC_D] Where [NumRec] = '" + tDS.Tables("ACC_D").Rows(I).Item("NumRec").ToString.Replace("'", "''") +
                            "' And [NoInv] = '" + tDS.Tables("ACC_D").Rows(I).Item("NoInv").ToString.Replace("'", "''") + "'", "ACC_D", DS)
            If DS.Tables("ACC_D").Rows.Count = 0 Then
                T_NumRec = Add_Rec_Empty(12, "ACC_D")
            Else
                ' Same LastDate rule as for customers and invoices: an equal or later source wins;
                ' otherwise T_NumRec is 0 and nothing local is written.
                If CDate(tDS.Tables("ACC_D").Rows(I).Item("LastDate").ToString) >= CDate(DS.Tables("ACC_D").Rows(0).Item("LastDate").ToString) Then
                    T_NumRec = CInt(DS.Tables("ACC_D").Rows(0).Item("Number").ToString)
                    ' If the local receipt was posted (Send), each entry is reversed before
                    ' deletion. That means one Make_HR with the negated amount on the entry's
                    ' Code, a second with the opposite flag on the receipt's CodeD, and Ins_To_Pay
                    ' with the negated amount. A Maden of 80 thus posts -80 to Code with True and
                    ' -80 to CodeD with False.
                    If CBool(DS.Tables("ACC_D").Rows(0).Item("Send").ToString) Then
                        Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " + CStr(T_NumRec) + " Order By [Num]", "ACC_E", DS)
                        For M As Integer = 0 To DS.Tables("ACC_E").Rows.Count - 1
                            If Val(DS.Tables("ACC_E").Rows(M).Item("Maden").ToString) <> 0 Then
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(M).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(M).Item("SolM").ToString), DS.Tables("ACC_E").Rows(M).Item("Money").ToString,
                                        True, DS.Tables("ACC_E").Rows(M).Item("Code").ToString, CInt(DS.Tables("ACC_E").Rows(M).Item("Number").ToString),
                                        CDate(DS.Tables("ACC_E").Rows(M).Item("Date").ToString))
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(M).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(M).Item("SolM").ToString), DS.Tables("ACC_E").Rows(M).Item("Money").ToString,
                                        False, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, CInt(DS.Tables("ACC_E").Rows(M).Item("Number").ToString),
                                        CDate(DS.Tables("ACC_E").Rows(M).Item("Date").ToString))
                                Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(M).Item("Maden").ToString), CByte(Val(DS.Tables("ACC_E").Rows(M).Item("Type").ToString)), CInt(Val(DS.Tables("ACC_E").Rows(M).Item("NumDoc").ToString)), False,
                                           Val(DS.Tables("ACC_E").Rows(M).Item("SolM").ToString), CInt(Val(DS.Tables("ACC_E").Rows(M).Item("Number").ToString)),
                                           CStr(DS.Tables("ACC_E").Rows(M).Item("Date").ToString), DS.Tables("ACC_E").Rows(M).Item("Code").ToString, DS.Tables("ACC_E").Rows(M).Item("Name").ToString,
                                           CInt(Val(DS.Tables("ACC_E").Rows(M).Item("NumCode").ToString)))
                            Else
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(M).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(M).Item("SolM").ToString), DS.Tables("ACC_E").Rows(M).Item("Money").ToString,
                                        False, DS.Tables("ACC_E").Rows(M).Item("Code").ToString, CInt(DS.Tables("ACC_E").Rows(M).Item("Number").ToString),
                                        CDate(DS.Tables("ACC_E").Rows(M).Item("Date").ToString))
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(M).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(M).Item("SolM").ToString), DS.Tables("ACC_E").Rows(M).Item("Money").ToString,
                                        True, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, CInt(DS.Tables("ACC_E").Rows(M).Item("Number").ToString),
                                        CDate(DS.Tables("ACC_E").Rows(M).Item("Date").ToString))
                                Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(M).Item("Daen").ToString), CByte(Val(DS.Tables("ACC_E").Rows(M).Item("Type").ToString)), CInt(Val(DS.Tables("ACC_E").Rows(M).Item("NumDoc").ToString)), True,
                                           Val(DS.Tables("ACC_E").Rows(M).Item("SolM").ToString), CInt(Val(DS.Tables("ACC_E").Rows(M).Item("Number").ToString)),
                                           CStr(DS.Tables("ACC_E").Rows(M).Item("Date").ToString), DS.Tables("ACC_E").Rows(M).Item("Code").ToString, DS.Tables("ACC_E").Rows(M).Item("Name").ToString,
                                           CInt(Val(DS.Tables("ACC_E").Rows(M).Item("NumCode").ToString)))
                            End If
                        Next M
                        DS.Tables("ACC_E").Clear()
                    End If
                    ' The old entries are deleted whether or not they were posted; the source
                    ' entries replace them below.
                    Data_Delete("ACC_E", " Where [Number] = " + CStr(T_NumRec))
                Else
                    T_NumRec = 0
                End If
            End If
            DS.Clear()
            Me.Bar1.Value += 1
            ' Receipts are stored with NumInv 0, because t_NumInv is cleared before the ACC_D
            ' write.
            t_NumInv = 0
            Add_To_Data(T_NumRec, "ACC_D", I)
            If T_NumRec > 0 Then
                tRead_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " + tDS.Tables("ACC_D").Rows(I).Item("Number").ToString + " Order By [Num]", "ACC_E", tDS)
                For I2 As Integer = 0 To tDS.Tables("ACC_E").Rows.Count - 1
                    ' A non-zero NumDoc means the entry refers to an invoice. Its SNumDoc is
                    ' looked up as a local Stock_F NumInv, and t_NumInv becomes that local Number,
                    ' or 0 when no such invoice exists.
                    t_NumInv = tDS.Tables("ACC_E").Rows(I2).Item("NumDoc").ToString
                    If t_NumInv <> 0 Then
                        Read_To_DataSet("SELECT * FROM [Stock_F] Where [NumInv] = '" + tDS.Tables("ACC_E").Rows(I2).Item("SNumDoc").ToString.Replace("'", "''") + "'", "Stock_F", DS)
                        If DS.Tables("Stock_F").Rows.Count > 0 Then
                            t_NumInv = CInt(DS.Tables("Stock_F").Rows(0).Item("Number").ToString)
                        Else
                            t_NumInv = 0
                        End If
                        DS.Tables("Stock_F").Clear()
                    End If
                    ' ACC_E's case stores t_NumInv as NumDoc, so the link resolved above is saved
                    ' with the entry.
                    Add_To_Data(T_NumRec, "ACC_E", I2)
                    ' Each entry is posted twice, on its own Code and on the receipt's CodeD with
                    ' the opposite flag, matching the reversal above. Ins_To_Pay runs only when a
                    ' local invoice was found.
                    If Val(tDS.Tables("ACC_E").Rows(I2).Item("Maden").ToString) <> 0 Then
                        Make_HR(Val(tDS.Tables("ACC_E").Rows(I2).Item("Maden").ToString), Val(tDS.Tables("ACC_E").Rows(I2).Item("SolM").ToString), tDS.Tables("ACC_E").Rows(I2).Item("Money").ToString,
                                True, tDS.Tables("ACC_E").Rows(I2).Item("Code").ToString, T_NumRec, CDate(tDS.Tables("ACC_E").Rows(I2).Item("Date").ToString))
                        Make_HR(Val(tDS.Tables("ACC_E").Rows(I2).Item("Maden").ToString), Val(tDS.Tables("ACC_E").Rows(I2).Item("SolM").ToString), tDS.Tables("ACC_E").Rows(I2).Item("Money").ToString,
                                False, tDS.Tables("ACC_D").Rows(I).Item("CodeD").ToString, T_NumRec, CDate(tDS.Tables("ACC_E").Rows(I2).Item("Date").ToString))
                        If t_NumInv <> 0 Then
                            Ins_To_Pay(Val(tDS.Tables("ACC_E").Rows(I2).Item("Maden").ToString), CByte(Val(tDS.Tables("ACC_E").Rows(I2).Item("Type").ToString)), CInt(t_NumInv), False,
                                       Val(tDS.Tables("ACC_E").Rows(I2).Item("SolM").ToString), CInt(T_NumRec),
                                       CStr(tDS.Tables("ACC_E").Rows(I2).Item("Date").ToString), tDS.Tables("ACC_E").Rows(I2).Item("Code").ToString, tDS.Tables("ACC_E").Rows(I2).Item("Name").ToString,
                                       CInt(Val(tDS.Tables("ACC_E").Rows(I2).Item("NumCode").ToString)))
                        End If
                    Else
                        If Val(tDS.Tables("ACC_E").Rows(I2).Item("Daen").ToString) <> 0 Then
                            Make_HR(Val(tDS.Tables("ACC_E").Rows(I2).Item("Daen").ToString), Val(tDS.Tables("ACC_E").Rows(I2).Item("SolM").ToString), tDS.Tables("ACC_E").Rows(I2).Item("Money").ToString,
                                    False, tDS.Tables("ACC_E").Rows(I2).Item("Code").ToString, T_NumRec, CDate(tDS.Tables("ACC_E").Rows(I2).Item("Date").ToString))
                            Make_HR(Val(tDS.Tables("ACC_E").Rows(I2).Item("Daen").ToString), Val(tDS.Tables("ACC_E").Rows(I2).Item("SolM").ToString), tDS.Tables("ACC_E").Rows(I2).Item("Money").ToString,
                                    True, tDS.Tables("ACC_D").Rows(I).Item("CodeD").ToString, T_NumRec, CDate(tDS.Tables("ACC_E").Rows(I2).Item("Date").ToString))
                            If t_NumInv <> 0 Then
                                Ins_To_Pay(Val(tDS.Tables("ACC_E").Rows(I2).Item("Daen").ToString), CByte(Val(tDS.Tables("ACC_E").Rows(I2).Item("Type").ToString)), CInt(t_NumInv), True,
                                           Val(tDS.Tables("ACC_E").Rows(I2).Item("SolM").ToString), CInt(T_NumRec),
                                           CStr(tDS.Tables("ACC_E").Rows(I2).Item("Date").ToString), tDS.Tables("ACC_E").Rows(I2).Item("Code").ToString, tDS.Tables("ACC_E").Rows(I2).Item("Name").ToString,
                                           CInt(Val(tDS.Tables("ACC_E").Rows(I2).Item("NumCode").ToString)))
                            End If
                        End If
                    End If
                Next
                tDS.Tables("ACC_E").Clear()
            End If
            ' Source clean-up mirrors the invoice stage: the receipt, its entries and its Stock_D
            ' rows are deleted, or the receipt is marked Audit = True.
            If CheckBox10.Checked Then
                tData_Delete("ACC_D", " Where [Number] = " + tDS.Tables("ACC_D").Rows(I).Item("Number").ToString)
                tData_Delete("ACC_E", " Where [Number] = " + tDS.Tables("ACC_D").Rows(I).Item("Number").ToString)
                tData_Delete("Stock_D", " Where [NumInv] = 0 And [CodeA] = '' And [UPrice] = " + tDS.Tables("ACC_D").Rows(I).Item("Number").ToString)
            Else
                tData_UpDate("ACC_D", "[Audit] = " + tChange_To_String(True), " Where [Number] = " + tDS.Tables("ACC_D").Rows(I).Item("Number").ToString)
            End If
            Application.DoEvents()
        Next
        tDS.Clear()

        Label1.Text = "Import Visits Table ..."
        ' Visits are selected by Audit only, with the same text or Boolean split.
        If tDatabaseType = 0 Or tDatabaseType = 3 Then
            tRead_To_DataSet("SELECT * FROM [ACC_K] Where [Audit] = 'False' Or [Audit] = 'false'", "ACC_K", tDS)
        Else
            tRead_To_DataSet("SELECT * FROM [ACC_K] Where [Audit] = False", "ACC_K", tDS)
        End If
        Me.Bar1.Maximum = tDS.Tables("ACC_K").Rows.Count
        Me.Bar1.Value = 0
        For I As Integer = 0 To tDS.Tables("ACC_K").Rows.Count - 1
            ' Visits are not matched against local records. Each unaudited source visit gets a new
            ' local record, and repeat imports are avoided only by the deletion or the Audit mark
            ' below.
            T_NumRec = Add_Rec_Empty(3, "ACC_K")
            Add_To_Data(T_NumRec, "ACC_K", I)
            Me.Bar1.Value += 1
            If CheckBox10.Checked Then
                tData_Delete("ACC_K", " Where [Number] = " + tDS.Tables("ACC_K").Rows(I).Item("Number").ToString)
            Else
                tData_UpDate("ACC_K", "[Audit] = " + tChange_To_String(True), " Where [Number] = " + tDS.Tables("ACC_K").Rows(I).Item("Number").ToString)
            End If
            Application.DoEvents()
        Next
        tDS.Clear()

    End Sub

    ''' <summary>
    ''' Runs the import after confirmation. For a configured source it reopens the connection
    ''' Check_Connection tested, with FileName.Text as the database. It then runs the products
    ''' import (RadioButton1) or Import_From_SalesMan (RadioButton4); RadioButton2 does nothing. In
    ''' inbox mode it imports each .BAK or .MDB file in C:\InBox from a temporary copy. Any runtime
    ''' error jumps to ImportFailed.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click

        ' Covers this procedure and, since Add_To_Data and Import_From_SalesMan have no handler of
        ' their own, errors raised inside them too.
        On Error GoTo ImportFailed

        ' Any answer but Yes leaves before any data or button is touched.
        If MsgBox(LMessage(16), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, STitle) <> vbYes Then
            Exit Sub
        End If

        ' The buttons stay disabled for the whole run, so no second import or close can start
        ' while Application.DoEvents lets the form handle events.
        Me.Cursor = Cursors.WaitCursor
        Me.CmdServer.Enabled = False
        Me.CmdCancel.Enabled = False
        Me.CmdOk.Enabled = False

        ' tDatabaseType and tSrvrConnectionString still hold the values left by the last
        ' Check_Connection.
        If Not RadioButton3.Checked Then
            If tDatabaseType = 0 Then
                tGSQLConnection.ConnectionString = tSrvrConnectionString + "Initial Catalog=" + FileName.Text + ";"
                tGSQLConnection.Open()
            ElseIf tDatabaseType = 1 Then
                tAccessConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" +
                                          "Jet OLEDB:DataBase Password=MyPassowrd;" +
                                          "Data Source=" + FileName.Text + ";")
                tAccessConnection.Open()
            ElseIf tDatabaseType = 2 Then
                tMySQLConnection.ConnectionString = tSrvrConnectionString + "Database=" + FileName.Text + ";"
                tMySQLConnection.Open()
            End If

            ' Products import: warehouses, then groups, then products with their Stock_C rows,
            ' then a pass that points number columns at local Numbers. Source rows are neither
            ' deleted nor flagged in this mode, so each run reads them all again.
            If RadioButton1.Checked Then

                Label1.Text = "Import Warehouses Table ..."
                tRead_To_DataSet("SELECT * FROM [Stock_V]", "Stock_V", tDS)
                Me.Bar1.Maximum = tDS.Tables("Stock_V").Rows.Count
                Me.Bar1.Value = 0
                For I As Integer = 0 To tDS.Tables("Stock_V").Rows.Count - 1
                    ' Warehouses are matched on Name and overwritten without a LastDate test.
                    Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" + tDS.Tables("Stock_V").Rows(I).Item("Name").ToString.Replace("'", "''") + "'", "Stock_V", DS)
                    If DS.Tables("Stock_V").Rows.Count = 0 Then
                        T_NumRec = Add_Rec_Empty(17, "Stock_V")
                    Else
                        T_NumRec = CInt(DS.Tables("Stock_V").Rows(0).Item("Number").ToString)
                    End If
                    DS.Clear()
                    Me.Bar1.Value += 1
                    Add_To_Data(T_NumRec, "Stock_V", I)
                    Application.DoEvents()
                Next
                tDS.Clear()

                Label1.Text = "Import Groups Table ..."
                tRead_To_DataSet("SELECT * FROM [Stock_W]", "Stock_W", tDS)
                Me.Bar1.Maximum = tDS.Tables("Stock_W").Rows.Count
                Me.Bar1.Value = 0
                ' Groups are matched on Name. An existing group is overwritten only when the
                ' source LastDate is equal or later.
                For I As Integer = 0 To tDS.Tables("Stock_W").Rows.Count - 1
                    Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" + tDS.Tables("Stock_W").Rows(I).Item("Name").ToString.Replace("'", "''") + "'", "Stock_W", DS)
                    If DS.Tables("Stock_W").Rows.Count = 0 Then
                        T_NumRec = Add_Rec_Empty(17, "Stock_W")
                    Else
                        If CDate(tDS.Tables("Stock_W").Rows(I).Item("LastDate").ToString) >= CDate(DS.Tables("Stock_W").Rows(0).Item("LastDate").ToString) Then
                            T_NumRec = CInt(DS.Tables("Stock_W").Rows(0).Item("Number").ToString)
                        Else
                            T_NumRec = 0
                        End If
                    End If
                    DS.Clear()
                    Me.Bar1.Value += 1
                    Add_To_Data(T_NumRec, "Stock_W", I)
                    Application.DoEvents()
                Next
                tDS.Clear()

                Label1.Text = "Import Products Table ..."
                tRead_To_DataSet("SELECT * FROM [Stock_A]", "Stock_A", tDS)
                Me.Bar1.Maximum = tDS.Tables("Stock_A").Rows.Count
                Me.Bar1.Value = 0
                For I As Integer = 0 To tDS.Tables("Stock_A").Rows.Count - 1
                    ' Products are matched on Code.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" + tDS.Tables("Stock_A").Rows(I).Item("Code").ToString.Replace("'", "''") + "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        T_NumRec = Add_Rec_Empty(1, "Stock_A")
                    Else
                        ' On an equal or later source LastDate, the existing product's Stock_C
                        ' rows are deleted so the insert loop below can rebuild them.
                        If CDate(tDS.Tables("Stock_A").Rows(I).Item("LastDate").ToString) >= CDate(DS.Tables("Stock_A").Rows(0).Item("LastDate").ToString) Then
                            T_NumRec = CInt(DS.Tables("Stock_A").Rows(0).Item("Number").ToString)
                            Data_Delete("Stock_C", " Where [Number] = " + CStr(T_NumRec))
                        Else
                            T_NumRec = 0
                        End If
                    End If
                    DS.Clear()
                    Me.Bar1.Value += 1
                    Add_To_Data(T_NumRec, "Stock_A", I)
                    ' Child rows are copied only when the product itself was written.
                    If T_NumRec <> 0 Then
                        ' Source Stock_C rows are selected by the source product Number and
                        ' inserted under the local one.
                        tRead_To_DataSet("Select * From Stock_C Where [Number] = " + tDS.Tables("Stock_A").Rows(I).Item("Number").ToString + " Order By [Code]", "Stock_C", tDS)
                        For I2 As Integer = 0 To tDS.Tables("Stock_C").Rows.Count - 1
                            Add_To_Data(T_NumRec, "Stock_C", I2)
                        Next I2
                        tDS.Tables("Stock_C").Clear()
                    End If
                    Application.DoEvents()
                Next I
                ' The renumbering pass runs only if the source had at least one product. It then
                ' covers every local product, not only the imported ones.
                If tDS.Tables("Stock_A").Rows.Count > 0 Then
                    Label1.Text = "Arrangement Products Numbers ..."
                    Read_To_DataSet("SELECT * FROM [Stock_A]", "Stock_A", DS)
                    Me.Bar1.Maximum = DS.Tables("Stock_A").Rows.Count
                    For I As Integer = 0 To DS.Tables("Stock_A").Rows.Count - 1
                        tCode = DS.Tables("Stock_A").Rows(I).Item("Code").ToString
                        T_NumRec = CInt(DS.Tables("Stock_A").Rows(I).Item("Number").ToString)
                        ' Copied rows still hold the source's numbers. Each local product's Number
                        ' is written into the NumG of the products whose CodeG names it.
                        Data_UpDate("Stock_A", "[NumG] = " + CStr(T_NumRec), " Where [CodeG] = '" + tCode.Replace("'", "''") + "'")
                        ' Stock_C rows with this Code get the local Number and the current NameA;
                        ' rows with NumCode 0 are left as they are.
                        Data_UpDate("Stock_C", "[NumCode] = " + CStr(T_NumRec) + ", [Name] = '" + DS.Tables("Stock_A").Rows(I).Item("NameA").ToString.Replace("'", "''") +
                                               "'",
                                    " Where [Code] = '" + tCode.Replace("'", "''") + "' And [NumCode] <> 0")
                        ' Invoice lines with this Code get the local Number, SGroup and NameA,
                        ' except lines whose SGroup is '*'.
                        Data_UpDate("Stock_G", "[NumCode] = " + CStr(T_NumRec) + ", [SGroup] = '" + DS.Tables("Stock_A").Rows(I).Item("SGroup").ToString.Replace("'", "''") + "', [Name] = '" +
                                               DS.Tables("Stock_A").Rows(I).Item("NameA").ToString.Replace("'", "''") + "'",
                                    " Where [Code] = '" + tCode.Replace("'", "''") + "' And [SGroup] <> '*'")
                        ' Bar1 is set to I + 1 instead of incremented, so it reaches Maximum on
                        ' the last product without a reset to 0 first.
                        Me.Bar1.Value = I + 1
                        Application.DoEvents()
                    Next
                    DS.Clear()
                End If
                tDS.Clear()

            ElseIf RadioButton2.Checked Then

            ElseIf RadioButton4.Checked Then
                ' tDatabaseType is still the tested SType, which decides the text or Boolean form
                ' of Import_From_SalesMan's flag filters.
                Import_From_SalesMan()
            End If

            ' All three are closed, whichever one was opened.
            tGSQLConnection.Close()
            tAccessConnection.Close()
            tMySQLConnection.Close()
        Else
            ' Inbox mode creates the folders when missing, so the enumeration and the temporary
            ' copies have somewhere to work.
            If Not Directory.Exists("C:\InBox") Then
                Directory.CreateDirectory("C:\InBox")
            End If
            If Not Directory.Exists("C:\InBox\Temp") Then
                Directory.CreateDirectory("C:\InBox\Temp")
            End If
            Dim I As String
            Dim F As String
            ' Each file is imported from a copy in C:\InBox\Temp, and the original is deleted only
            ' after its import ran. Files with any other extension are neither imported nor
            ' deleted.
            For Each I In Directory.EnumerateFiles("C:\InBox")
                Dim Imported As Boolean = False
                F = Temp_Dest_FileName()
                ' Clears any file that took the name between the check in Temp_Dest_FileName and
                ' the copy.
                If File.Exists(F) Then
                    File.Delete(F)
                End If
                File.Copy(I, F)
                ' .BAK files are opened through tSQLiteConnection with tDatabaseType 3, so
                ' Import_From_SalesMan uses the text form of its flag filters.
                If Path.GetExtension(I).ToUpper = ".BAK" Then
                    tDatabaseType = 3
                    FrmMain.OpenFileDialog1.FilterIndex = 3
                    tSQLiteConnection.ConnectionString = "Data Source=" + F + ";Version=3;"
                    tSQLiteConnection.Open()
                    If tSQLiteConnection.State = ConnectionState.Open Then
                        Import_From_SalesMan()
                        Imported = True
                    End If
                    tSQLiteConnection.Close()
                ElseIf Path.GetExtension(I).ToUpper = ".MDB" Then
                    ' .MDB files go through the Jet OLE DB provider with tDatabaseType 1 and the
                    ' Boolean form of the filters.
                    tDatabaseType = 1
                    FrmMain.OpenFileDialog1.FilterIndex = 1
                    tAccessConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" +
                                              "Jet OLEDB:DataBase Password=MyPassowrd;" +
                                              "Data Source=" + F + ";")
                    tAccessConnection.Open()
                    If tAccessConnection.State = ConnectionState.Open Then
                        Import_From_SalesMan()
                        Imported = True
                    End If
                    tAccessConnection.Close()
                End If
                ' An import error jumps to ImportFailed before this line, so that original stays
                ' in C:\InBox and is retried on the next run.
                If Imported Then
                    File.Delete(I)
                End If
            Next
        End If

        ' Success path: the buttons are re-enabled and the form closes.
        Me.Cursor = Cursors.Default
        MessageBox.Show("The import process was successful", STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.CmdOk.Enabled = True
        Me.CmdCancel.Enabled = True
        Me.CmdServer.Enabled = True
        Me.Close()
        ' Keeps the success path from running into the error handler below.
        Exit Sub

' Closes every source connection whether or not it was open, shows Err.Description and re-enables
' the buttons so the user can retry. The form stays open.
ImportFailed:
        Me.Cursor = Cursors.Default
        tGSQLConnection.Close()
        tAccessConnection.Close()
        tMySQLConnection.Close()
        tSQLiteConnection.Close()
        MessageBox.Show(Err.Description, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Me.CmdOk.Enabled = True
        Me.CmdCancel.Enabled = True
        Me.CmdServer.Enabled = True

    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Resets the form and tests the source for whichever radio option is selected at start.
    ''' </summary>
    Private Sub FrmImpE2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.CmdServer.Enabled = True
        Me.Bar1.Value = 0
        Me.FileName.Text = ""
        Check_Connection()

    End Sub

    ''' <summary>
    ''' Shared by all four radio buttons. CheckBox10 is shown only with RadioButton4, FileName is
    ''' cleared, and the connection is re-tested for the new choice. The hidden checkbox keeps its
    ''' Checked value, and the inbox mode's Import_From_SalesMan still reads it.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged, RadioButton4.CheckedChanged
        Me.CheckBox10.Visible = Me.RadioButton4.Checked
        Me.FileName.Text = ""
        Check_Connection()
    End Sub

End Class
