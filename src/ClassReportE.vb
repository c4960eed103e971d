' Shows a report-options dialog, then fills a "Constants" table in the caller's DataSet. It binds
' that DataSet to a Crystal Reports file and then prints it, saves it as PDF, mails it or previews
' it. When Ok is True, the two check columns are written to the current user's row in the live
' database, chosen by DatabaseType, and that row is read back. Otherwise the ReportCon store's
' Constants table is rebuilt from the in-memory Users_ values and read back. ReportCon must
' therefore be closed on entry. Print_Crystal_Over repeats this flow with its dialogs and preview
' owned by a given form, and SqlText quotes the text values of the rebuilt row.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
''' <summary>
''' Has only shared members, so callers use it without an instance; each call depends on names
''' declared outside this class, such as Users_Number, DatabaseType and the connections.
''' </summary>
Public Class ClassReportE
    ''' <summary>
    ''' SType goes straight to the FrmRepE constructor and Ok picks how Constants is filled.
    ''' DataSet1 must already hold every other table the chosen report reads. Errors never reach the
    ''' caller; they end in a message box.
    ''' </summary>
    Public Shared Sub Print_Crystal(ByVal DataSet1 As DataSet, ByVal SType As Byte, ByVal Ok As Boolean)
        ' Declared outside the inner Try so it can outlive it: in the preview case the viewer
        ' keeps using the document after this method returns.
        Dim objRpt As ReportDocument
        Try
            Dim cryRpt As FrmReport
            Dim _FrmReportE As FrmRepE
            Dim MySqlDataAdapter1 As MySqlDataAdapter
            Dim DiskOpts As DiskFileDestinationOptions
            Dim CrExportOptions As ExportOptions
            Dim DiskOpts_Mail As DiskFileDestinationOptions
            Dim CrExportOptions_Mail As ExportOptions
            Dim FrmOutlookE As FrmOutlookE
            Dim Strings As String
            Dim Strings1 As String
            Dim Counter As Integer
            Try
                _FrmReportE = New FrmRepE(SType)
                With _FrmReportE
                    ' Cancelling leaves before any database write or connection open, so nothing
                    ' is changed.
                    If .ShowDialog <> DialogResult.OK Then
                        Exit Sub
                    End If
                End With

                ' One adapter per provider is created up front; only the one matching DatabaseType
                ' is replaced and used below.
                Dim sqlDA As New SqlDataAdapter
                Dim aDA As New OleDbDataAdapter
                MySqlDataAdapter1 = New MySqlDataAdapter
                If Ok = True Then
                    ' The update must run before the select below so that the row read back
                    ' carries the new Check39 and Check38 values. Users_Number is concatenated
                    ' unquoted into the Where clause, so it has to convert to a plain number.
                    Call Data_UpDate("Constants", "[Check39] = " & Change_To_String(_FrmReportE.Preview_Header) _
                    & ", [Check38] = " & Change_To_String(Users_EmpChk(99)), " Where [Number] = " & Users_Number)
                    ' If DatabaseType matches none of the three, no Constants row is filled. Fill
                    ' appends to an existing "Constants" table, or merges by primary key if that
                    ' table has one, so a DataSet reused across calls can end up with more than
                    ' one row.
                    If DatabaseType = DBType.SqlServer Then
                        sqlDA = New SqlDataAdapter("SELECT * FROM Constants Where [Number] = @Number", GSQLConnection)
                        sqlDA.SelectCommand.Parameters.AddWithValue("@Number", Users_Number)
                        sqlDA.Fill(DataSet1, "Constants")
                    ElseIf DatabaseType = DBType.Access Then
                        ' OLE DB parameters are positional, so the "?" name given to AddWithValue
                        ' is not matched; only the order of parameters counts.
                        aDA = New OleDbDataAdapter("SELECT * FROM Constants Where [Number] = ?", AccessConnection)
                        aDA.SelectCommand.Parameters.AddWithValue("?", Users_Number)
                        aDA.Fill(DataSet1, "Constants")
                    ElseIf DatabaseType = DBType.MySQL Then
                        ' The MySQL text leaves Number without square brackets, which MySQL does
                        ' not accept as identifier quotes.
                        MySqlDataAdapter1 = New MySqlDataAdapter("SELECT * FROM Constants Where Number = @Number", MySQLConnection)
                        MySqlDataAdapter1.SelectCommand.Parameters.AddWithValue("@Number", Users_Number)
                        MySqlDataAdapter1.Fill(DataSet1, "Constants")
                    End If
                Else
                    ' Builds the column list and the value list in step so they stay paired. After
                    ' the loop, Strings is "[Number], [Check0], ... [Check39], " and both lists
                    ' end in ", ", so the fixed parts can be appended directly.
                    Strings = "[Number], "
                    Strings1 = Users_Number & ", "
                    For Counter = 0 To 39
                        ' Str puts a leading space before non-negative numbers, so Trim is needed:
                        ' Str(5) is " 5", which becomes "[Check5]".
                        Strings = Strings & "[Check" & Trim(Str(Counter)) & "], "
                        ' Each check value is appended as its default string conversion, without
                        ' quoting; Print_Crystal_Over passes the same values through
                        ' Change_To_String instead.
                        Strings1 = Strings1 & Users_Check(Counter) & ", "
                    Next

                    ' Opening an already open connection throws; the Catch below then reports the
                    ' error and closes ReportCon.
                    ReportCon.Open()
                    ' The delete runs before the insert on the same table, and the select further
                    ' down reads every row of that table with no Where clause.
                    Call Data_Report_Delete("Constants", "")
                    ' The two lists pair by position: 41 leading columns (Number plus Check0 to
                    ' Check39) and 56 fixed ones, 97 in all. Any column added must be added at the
                    ' same place in both lists. By position, SalePriceE receives Users_Money1,
                    ' PurPriceE receives Users_WeekEnd and UserName receives STitle. The NumCode
                    ' and Digits values go in unquoted, so they must convert to text the database
                    ' reads as numbers.
                    Call Data_Report_Insert("Constants", _
                    Strings & _
                    "[Stock], [SGroup], [Kind], [Money], [SalePrice], [SalePriceE], [PurPrice], [PurPriceE], [Code1], [Name1], [Code2], [Name2], [Code3], [Name3], [Code4], [Name4], [Code5], [Name5], [Code6], [Name6], [Code7], [Name7], [Code8], [Name8], " & _
                    "[Code9], [Name9], [Code10], [Name10], [Code11], [Name11], [Code12], [Name12], [Code13], [Name13], [Code14], [Name14], [NumCode1], [NumCode2], [NumCode3], [NumCode4], [NumCode5], [NumCode6], [NumCode7], [NumCode8], [NumCode9], [NumCode10], [NumCode11], [NumCode12], [NumCode13], [NumCode14], [UserName], [Title1], [Title2], [Title3], [Digits], SDataBase", _
                        Strings1 & SqlText(Users_Stock) & ", " & SqlText(Users_Group) & ", " & SqlText(Users_Kind) & ", " & SqlText(Users_Money) & ", " & SqlText(Users_SalePrice) & ", " & SqlText(Users_Money1) & ", " & SqlText(Users_PurPrice) & ", " & _
                        SqlText(Users_WeekEnd) & ", " & SqlText(Users_Code1) & ", " & SqlText(Users_Name1) & ", " & SqlText(Users_Code2) & ", " & SqlText(Users_Name2) & ", " & _
                        SqlText(Users_Code3) & ", " & SqlText(Users_Name3) & ", " & SqlText(Users_Code4) & ", " & SqlText(Users_Name4) & ", " & SqlText(Users_Code5) & ", " & SqlText(Users_Name5) & ", " & SqlText(Users_Code6) & ", " & _
                        SqlText(Users_Name6) & ", " & SqlText(Users_Code7) & ", " & SqlText(Users_Name7) & ", " & SqlText(Users_Code8) & ", " & SqlText(Users_Name8) & ", " & _
                        SqlText(Users_Code9) & ", " & SqlText(Users_Name9) & ", " & SqlText(Users_Code10) & ", " & SqlText(Users_Name10) & ", " & SqlText(Users_Code11) & ", " & SqlText(Users_Name11) & ", " & SqlText(Users_Code12) & ", " & _
                        SqlText(Users_Name12) & ", " & SqlText(Users_Code13) & ", " & SqlText(Users_Name13) & ", " & SqlText(Users_Code14) & ", " & SqlText(Users_Name14) & ", " & Users_NumCode1 & ", " & Users_NumCode2 & ", " & Users_NumCode3 & ", " & _
                        Users_NumCode4 & ", " & Users_NumCode5 & ", " & Users_NumCode6 & ", " & Users_NumCode7 & ", " & Users_NumCode8 & ", " & Users_NumCode9 & ", " & Users_NumCode10 & ", " & Users_NumCode11 & ", " & _
                        Users_NumCode12 & ", " & Users_NumCode13 & ", " & Users_NumCode14 & ", " & SqlText(STitle) & ", " & SqlText(Users_Title1) & ", " & SqlText(Users_Title2) & ", " & _
                        SqlText(Users_Title3) & ", " & Users_Digits & ", " & SqlText(Users_DataBase))
                    ' Runs after the insert, so these two values replace the Check39 and Check38
                    ' values that came from Users_Check. Unlike the Ok path, they are written
                    ' without Change_To_String.
                    Call Data_Report_UpDate("Constants", "[Check39] = " & _FrmReportE.Preview_Header _
                    & ", [Check38] = " & Users_EmpChk(99), "")

                    ' Fill runs while ReportCon is still open, so it leaves the connection open
                    ' and the Close below is still needed.
                    aDA = New OleDbDataAdapter("SELECT * FROM [Constants]", ReportCon)
                    aDA.Fill(DataSet1, "Constants")

                    ' Closed here only on success; if any earlier step throws, the Catch closes it
                    ' instead.
                    ReportCon.Close()
                End If

                ' The report file is looked up by the name FrmRepE returns, in the Report folder
                ' under the application path; a missing file makes Load throw, and the message box
                ' reports it.
                cryRpt = New FrmReport
                objRpt = New ReportDocument
                objRpt.Load(Application.StartupPath & "\Report\" & _FrmReportE.Report_File)

                ' Binds every table in DataSet1, so it must come after Constants has been filled.
                objRpt.SetDataSource(DataSet1)
                cryRpt.Text = _FrmReportE.Report_Name & "  -  " & Application.StartupPath & "\Report\" & _FrmReportE.Report_File
                cryRpt.CrystalReportViewer1.ReportSource = objRpt
                ' The output flags are tested in order: printer, PDF, e-mail, then preview as the
                ' fallback. Only the first one that is True acts.
                If _FrmReportE.Print_To_Printer = True Then
                    ' Prints through the viewer without ever showing the form, so the clean-up
                    ' below disposes both the form and the report.
                    cryRpt.CrystalReportViewer1.PrintReport()
                ElseIf _FrmReportE.Save_To_PDF = True Then
                    ' Reuses the main form's save dialog and ignores its result. FileName is reset
                    ' to "" first, so a cancel leaves it empty and the export below is skipped.
                    With FrmMain.SaveFileDialog1
                        .Filter = "Adobe Acrobat (*.PDF) | *.PDF"
                        .FileName = ""
                        .Title = "Export Report"
                        .InitialDirectory = ""
                        .ValidateNames = False
                        .ShowDialog()
                    End With
                    If FrmMain.SaveFileDialog1.FileName <> "" Then
                        DiskOpts = New DiskFileDestinationOptions
                        DiskOpts.DiskFileName = FrmMain.SaveFileDialog1.FileName
                        ' Changes the report's own ExportOptions object in place; Export then
                        ' reads these settings.
                        CrExportOptions = objRpt.ExportOptions
                        With CrExportOptions
                            .DestinationOptions = DiskOpts
                            .ExportDestinationType = ExportDestinationType.DiskFile
                            .ExportFormatType = ExportFormatType.PortableDocFormat
                        End With
                        objRpt.Export()
                        MsgBox("File Saved ...", MsgBoxStyle.Exclamation, STitle)
                    End If

                ElseIf _FrmReportE.Send_Email = True Then
                    ' The file name is built from Report_Name alone, so the Temp folder must exist
                    ' under the application path for Export to succeed.
                    DiskOpts_Mail = New DiskFileDestinationOptions
                    ' Every e-mail export for the same report name writes to the same file under
                    ' Temp, replacing the last one.
                    DiskOpts_Mail.DiskFileName = Application.StartupPath & "\Temp\" & _FrmReportE.Report_Name & ".PDF"
                    CrExportOptions_Mail = objRpt.ExportOptions
                    With CrExportOptions_Mail
                        .DestinationOptions = DiskOpts_Mail
                        .ExportDestinationType = ExportDestinationType.DiskFile
                        .ExportFormatType = ExportFormatType.PortableDocFormat
                    End With
                    objRpt.Export()
                    ' Gets the exported file path and the recipient, and is shown modally, so this
                    ' method goes on only after the form closes.
                    FrmOutlookE = New FrmOutlookE
                    FrmOutlookE.sCC = ""
                    FrmOutlookE.sTo = Users_ACC_T_ToEmail
                    FrmOutlookE.sSubject = Users_UserName
                    FrmOutlookE.sFilename = DiskOpts_Mail.DiskFileName
                    FrmOutlookE.Label1.Text = "Are You Sure To Send Email ?"
                    FrmOutlookE.sBody = ""
                    FrmOutlookE.ShowDialog()
                Else
                    cryRpt.Show()
                End If
                ' Only the preview branch leaves the form visible. Printing, PDF and e-mail
                ' release the report and the form here, while a previewed report stays open for
                ' its viewer.
                If Not cryRpt.Visible Then
                    objRpt.Close()
                    objRpt.Dispose()
                    cryRpt.Dispose()
                End If
            Catch ex As Exception
                ' Closes ReportCon only on the rebuild path, the only path that opens it. This
                ' also closes it if it was already open when the call began.
                If Ok = False AndAlso ReportCon.State = System.Data.ConnectionState.Open Then ReportCon.Close()
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, STitle)
            End Try
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Follows Print_Crystal step for step, with four differences. FrmRepE and the preview are
    ''' shown with F as owner, and the Ok path writes Users_EmpChk(95). The rebuilt row passes each
    ''' check through Change_To_String, and its Check38 is always False.
    ''' </summary>
    Public Shared Sub Print_Crystal_Over(ByVal F As Form, ByVal DataSet1 As DataSet, ByVal SType As Byte, ByVal Ok As Boolean)
        Dim objRpt As ReportDocument
        Try
            Dim cryRpt As FrmReport
            Dim _FrmReportE As FrmRepE
            Dim MySqlDataAdapter1 As MySqlDataAdapter
            Dim DiskOpts As DiskFileDestinationOptions
            Dim CrExportOptions As ExportOptions
            Dim DiskOpts_Mail As DiskFileDestinationOptions
            Dim CrExportOptions_Mail As ExportOptions
            Dim FrmOutlookE As FrmOutlookE
            Dim Strings As String
            Dim Strings1 As String
            Dim Counter As Integer
            Try
                _FrmReportE = New FrmRepE(SType)
                With _FrmReportE
                    ' Passing F makes the options dialog modal to that form rather than to the
                    ' active window.
                    If .ShowDialog(F) <> DialogResult.OK Then
                        Exit Sub
                    End If
                End With

                Dim sqlDA As New SqlDataAdapter
                Dim aDA As New OleDbDataAdapter
                MySqlDataAdapter1 = New MySqlDataAdapter
                If Ok = True Then
                    ' Same update as in Print_Crystal, except that Check38 takes Users_EmpChk(95).
                    Call Data_UpDate("Constants", "[Check39] = " & Change_To_String(_FrmReportE.Preview_Header) _
                    & ", [Check38] = " & Change_To_String(Users_EmpChk(95)), " Where [Number] = " & Users_Number)
                    If DatabaseType = DBType.SqlServer Then
                        sqlDA = New SqlDataAdapter("SELECT * FROM Constants Where [Number] = @Number", GSQLConnection)
                        sqlDA.SelectCommand.Parameters.AddWithValue("@Number", Users_Number)
                        sqlDA.Fill(DataSet1, "Constants")
                    ElseIf DatabaseType = DBType.Access Then
                        aDA = New OleDbDataAdapter("SELECT * FROM Constants Where [Number] = ?", AccessConnection)
                        aDA.SelectCommand.Parameters.AddWithValue("?", Users_Number)
                        aDA.Fill(DataSet1, "Constants")
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySqlDataAdapter1 = New MySqlDataAdapter("SELECT * FROM Constants Where Number = @Number", MySQLConnection)
                        MySqlDataAdapter1.SelectCommand.Parameters.AddWithValue("@Number", Users_Number)
                        MySqlDataAdapter1.Fill(DataSet1, "Constants")
                    End If
                Else
                    Strings = "[Number], "
                    Strings1 = Users_Number & ", "
                    For Counter = 0 To 39
                        Strings = Strings & "[Check" & Trim(Str(Counter)) & "], "
                        ' Converts each check value with Change_To_String before appending it,
                        ' unlike the loop in Print_Crystal.
                        Strings1 = Strings1 & Change_To_String(Users_Check(Counter)) & ", "
                    Next

                    ReportCon.Open()
                    Call Data_Report_Delete("Constants", "")
                    Call Data_Report_Insert("Constants", _
                    Strings & _
                    "[Stock], [SGroup], [Kind], [Money], [SalePrice], [SalePriceE], [PurPrice], [PurPriceE], [Code1], [Name1], [Code2], [Name2], [Code3], [Name3], [Code4], [Name4], [Code5], [Name5], [Code6], [Name6], [Code7], [Name7], [Code8], [Name8], " & _
                    "[Code9], [Name9], [Code10], [Name10], [Code11], [Name11], [Code12], [Name12], [Code13], [Name13], [Code14], [Name14], [NumCode1], [NumCode2], [NumCode3], [NumCode4], [NumCode5], [NumCode6], [NumCode7], [NumCode8], [NumCode9], [NumCode10], [NumCode11], [NumCode12], [NumCode13], [NumCode14], [UserName], [Title1], [Title2], [Title3], [Digits], SDataBase", _
                        Strings1 & SqlText(Users_Stock) & ", " & SqlText(Users_Group) & ", " & SqlText(Users_Kind) & ", " & SqlText(Users_Money) & ", " & SqlText(Users_SalePrice) & ", " & SqlText(Users_Money1) & ", " & SqlText(Users_PurPrice) & ", " & _
                        SqlText(Users_WeekEnd) & ", " & SqlText(Users_Code1) & ", " & SqlText(Users_Name1) & ", " & SqlText(Users_Code2) & ", " & SqlText(Users_Name2) & ", " & _
                        SqlText(Users_Code3) & ", " & SqlText(Users_Name3) & ", " & SqlText(Users_Code4) & ", " & SqlText(Users_Name4) & ", " & SqlText(Users_Code5) & ", " & SqlText(Users_Name5) & ", " & SqlText(Users_Code6) & ", " & _
                        SqlText(Users_Name6) & ", " & SqlText(Users_Code7) & ", " & SqlText(Users_Name7) & ", " & SqlText(Users_Code8) & ", " & SqlText(Users_Name8) & ", " & _
                        SqlText(Users_Code9) & ", " & SqlText(Users_Name9) & ", " & SqlText(Users_Code10) & ", " & SqlText(Users_Name10) & ", " & SqlText(Users_Code11) & ", " & SqlText(Users_Name11) & ", " & SqlText(Users_Code12) & ", " & _
                        SqlText(Users_Name12) & ", " & SqlText(Users_Code13) & ", " & SqlText(Users_Name13) & ", " & SqlText(Users_Code14) & ", " & SqlText(Users_Name14) & ", " & Users_NumCode1 & ", " & Users_NumCode2 & ", " & Users_NumCode3 & ", " & _
                        Users_NumCode4 & ", " & Users_NumCode5 & ", " & Users_NumCode6 & ", " & Users_NumCode7 & ", " & Users_NumCode8 & ", " & Users_NumCode9 & ", " & Users_NumCode10 & ", " & Users_NumCode11 & ", " & _
                        Users_NumCode12 & ", " & Users_NumCode13 & ", " & Users_NumCode14 & ", " & SqlText(STitle) & ", " & SqlText(Users_Title1) & ", " & SqlText(Users_Title2) & ", " & _
                        SqlText(Users_Title3) & ", " & Users_Digits & ", " & SqlText(Users_DataBase))
                    ' Check38 is set to the literal False here, whatever Users_EmpChk holds.
                    Call Data_Report_UpDate("Constants", "[Check39] = " & _FrmReportE.Preview_Header _
                    & ", [Check38] = False", "")

                    aDA = New OleDbDataAdapter("SELECT * FROM [Constants]", ReportCon)
                    aDA.Fill(DataSet1, "Constants")

                    ReportCon.Close()
                End If

                cryRpt = New FrmReport
                objRpt = New ReportDocument
                objRpt.Load(Application.StartupPath & "\Report\" & _FrmReportE.Report_File)

                objRpt.SetDataSource(DataSet1)
                cryRpt.Text = _FrmReportE.Report_Name & "  -  " & Application.StartupPath & "\Report\" & _FrmReportE.Report_File
                cryRpt.CrystalReportViewer1.ReportSource = objRpt
                If _FrmReportE.Print_To_Printer = True Then
                    cryRpt.CrystalReportViewer1.PrintReport()
                ElseIf _FrmReportE.Save_To_PDF = True Then
                    With FrmMain.SaveFileDialog1
                        .Filter = "Adobe Acrobat (*.PDF) | *.PDF"
                        .FileName = ""
                        .Title = "Export Report"
                        .InitialDirectory = ""
                        .ValidateNames = False
                        .ShowDialog()
                    End With
                    If FrmMain.SaveFileDialog1.FileName <> "" Then
                        DiskOpts = New DiskFileDestinationOptions
                        DiskOpts.DiskFileName = FrmMain.SaveFileDialog1.FileName
                        CrExportOptions = objRpt.ExportOptions
                        With CrExportOptions
                            .DestinationOptions = DiskOpts
                            .ExportDestinationType = ExportDestinationType.DiskFile
                            .ExportFormatType = ExportFormatType.PortableDocFormat
                        End With
                        objRpt.Export()
                        MsgBox("File Saved ...", MsgBoxStyle.Exclamation, STitle)
                    End If

                ElseIf _FrmReportE.Send_Email = True Then
                    DiskOpts_Mail = New DiskFileDestinationOptions
                    DiskOpts_Mail.DiskFileName = Application.StartupPath & "\Temp\" & _FrmReportE.Report_Name & ".PDF"
                    CrExportOptions_Mail = objRpt.ExportOptions
                    With CrExportOptions_Mail
                        .DestinationOptions = DiskOpts_Mail
                        .ExportDestinationType = ExportDestinationType.DiskFile
                        .ExportFormatType = ExportFormatType.PortableDocFormat
                    End With
                    objRpt.Export()
                    FrmOutlookE = New FrmOutlookE
                    FrmOutlookE.sCC = ""
                    FrmOutlookE.sTo = Users_ACC_T_ToEmail
                    FrmOutlookE.sSubject = Users_UserName
                    FrmOutlookE.sFilename = DiskOpts_Mail.DiskFileName
                    FrmOutlookE.Label1.Text = "Are You Sure To Send Email ?"
                    FrmOutlookE.sBody = ""
                    FrmOutlookE.ShowDialog()
                Else
                    ' The preview opens as an owned window of F, so it stays above that form.
                    cryRpt.Show(F)
                End If
                If Not cryRpt.Visible Then
                    objRpt.Close()
                    objRpt.Dispose()
                    cryRpt.Dispose()
                End If
            Catch ex As Exception
                If Ok = False AndAlso ReportCon.State = System.Data.ConnectionState.Open Then ReportCon.Close()
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, STitle)
            End Try
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Wraps a value in single quotes and doubles any quote inside, so O'Neil becomes 'O''Neil'.
    ''' Nothing becomes '' because CStr turns it into an empty string, while a DBNull value makes
    ''' CStr throw.
    ''' </summary>
    Private Shared Function SqlText(ByVal Value As Object) As String
        Return "'" & Replace(CStr(Value), "'", "''") & "'"
    End Function
End Class
