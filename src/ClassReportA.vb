' Shows a report-options dialog, loads a one-row Constants table of the current user's report
' settings into a caller-supplied DataSet, binds that DataSet to a Crystal report file, and then
' prints, exports to PDF, exports for e-mail or previews it. Both public methods run the same
' sequence. The second one also owns its dialog and preview to a given form, and it writes a few
' different values to the Check columns. Depending on the Ok flag, the Constants row is read from
' the main database (SQL Server, Access or MySQL, chosen by DatabaseType) or rebuilt in the
' separate OleDb report connection. The ReportDocument is closed and disposed on every exit except
' a preview, because the open viewer window still uses it.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports MySql.Data.MySqlClient


''' <summary>
''' Holds only shared members, so no instance is created; all state it reads comes from module-level
''' user settings and connections.
''' </summary>
Public Class ClassReportA
    ''' <summary>
    ''' Doubles each single quote so that a value can sit between single quotes in the concatenated
    ''' SQL below; for example, it's becomes it''s. A conversion that yields Nothing gives an empty
    ''' string, so an unset setting is written as ''.
    ''' </summary>
    Private Shared Function SqlText(ByVal Value As Object) As String
        Dim Text As String = CStr(Value)
        If Text Is Nothing Then Return ""
        Return Text.Replace("'", "''")
    End Function

    ''' <summary>
    ''' DataSet1 receives a "Constants" table and becomes the report's data source, so any tables
    ''' the caller already filled stay available to the report. SType is passed to the options
    ''' dialog, and Ok picks where the Constants row comes from.
    ''' </summary>
    Public Shared Sub Print_Crystal(ByVal DataSet1 As DataSet, ByVal SType As Byte, ByVal Ok As Boolean)
        Dim Rep As ReportDocument = Nothing
        Dim Previewed As Boolean = False
        Try
            ' The dialog supplies every later choice: the report file and name, the preview-header
            ' flag and the output mode flags.
            Dim Door As New FrmRepA(SType)
            Dim i As Integer
            ' Cancelling returns before any database write; Rep is still Nothing, so the Finally
            ' block has nothing to dispose.
            If Door.ShowDialog <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            Dim AdoAdapter1 As New SqlDataAdapter
            Dim AdoAdapter As New OleDbDataAdapter
            Dim MySqlAdapter As New MySqlDataAdapter
            ' When True, the user's own row is updated and read in the main database; when False,
            ' a row is rebuilt in the report database from the in-memory settings.
            If Ok = True Then
                ' The dialog's header choice and one employee flag are stored in Check39 and
                ' Check38 of this user's row before it is read back, so the filled table reflects
                ' them.
                Call Data_UpDate("Constants", "[Check39] = " & Change_To_String(Door.Preview_Header) & ", [Check38] = " & Change_To_String(Users_EmpChk(99)), " Where [Number] = " & Users_Number)
                ' Each branch reads the same row through the connection of the active database
                ' type, and MySQL gets Number without brackets because it does not accept
                ' bracketed identifiers. If DatabaseType matches none of the three, no Constants
                ' table is filled.
                If DatabaseType = DBType.SqlServer Then
                    AdoAdapter1 = New SqlDataAdapter("SELECT * FROM Constants Where [Number] = " & Users_Number, GSQLConnection)
                    AdoAdapter1.Fill(DataSet1, "Constants")
                ElseIf DatabaseType = DBType.Access Then
                    AdoAdapter = New OleDbDataAdapter("SELECT * FROM Constants Where [Number] = " & Users_Number, AccessConnection)
                    AdoAdapter.Fill(DataSet1, "Constants")
                ElseIf DatabaseType = DBType.MySQL Then
                    MySqlAdapter = New MySqlDataAdapter("SELECT * FROM Constants Where Number = " & Users_Number, MySQLConnection)
                    MySqlAdapter.Fill(DataSet1, "Constants")
                End If
            Else
                ' S1 collects the column list and S2 the matching value list; both must keep the
                ' same order because the insert pairs columns and values by position.
                Dim S1 As String = "[Number], "
                Dim S2 As String = Users_Number & ", "
                For i = 0 To 39
                    ' Str puts a leading space before non-negative numbers, so Trim is needed; for
                    ' i = 7 this yields "[Check7], ". The loop adds Check0 through Check39, which
                    ' is forty columns.
                    S1 = S1 & "[Check" & Trim(Str(i)) & "], "
                    S2 = S2 & Users_Check(i) & ", "
                Next
                ' The inner Try/Finally closes ReportCon even when a delete, insert or fill
                ' throws, and the exception then reaches the outer Catch.
                ReportCon.Open()
                Try
                Call Data_Report_Delete("Constants", "")
                ' Text settings go through SqlText and are quoted, while NumCode1 to NumCode14 and
                ' Digits are joined without quotes. Pairing is purely positional, so [SalePriceE]
                ' takes Users_Money1, [PurPriceE] takes Users_WeekEnd and [UserName] takes STitle.
                ' Adding a column means adding its value at the same position.
                Call Data_Report_Insert("Constants", _
                                        S1 & "[Stock], [SGroup], [Kind], [Money], [SalePrice], [SalePriceE], [PurPrice], [PurPriceE], [Code1], [Name1], [Code2], [Name2], [Code3], [Name3], [Code4], [Name4], [Code5], [Name5], [Code6], [Name6], [Code7], [Name7], [Code8], [Name8], [Code9], [Name9], [Code10], [Name10], [Code11], [Name11], [Code12], [Name12], [Code13], [Name13], [Code14], [Name14], [NumCode1], [NumCode2], [NumCode3], [NumCode4], [NumCode5], [NumCode6], [NumCode7], [NumCode8], [NumCode9], [NumCode10], [NumCode11], [NumCode12], [NumCode13], [NumCode14], [UserName], [Title1], [Title2], [Title3], [Digits], SDataBase", _
                                        S2 & "'" & SqlText(Users_Stock) & "', '" & SqlText(Users_Group) & "', '" & SqlText(Users_Kind) & "', '" & SqlText(Users_Money) & "', '" & SqlText(Users_SalePrice) & "', '" & SqlText(Users_Money1) & "', '" & SqlText(Users_PurPrice) & "', '" & SqlText(Users_WeekEnd) & "', '" & SqlText(Users_Code1) & "', '" & SqlText(Users_Name1) & "', '" & SqlText(Users_Code2) & "', '" & SqlText(Users_Name2) & "', '" & SqlText(Users_Code3) & "', '" & SqlText(Users_Name3) & "', '" & SqlText(Users_Code4) & "', '" & SqlText(Users_Name4) & "', '" & SqlText(Users_Code5) & "', '" & SqlText(Users_Name5) & "', '" & SqlText(Users_Code6) & "', '" & SqlText(Users_Name6) & "', '" & SqlText(Users_Code7) & "', '" & SqlText(Users_Name7) & "', '" & SqlText(Users_Code8) & "', '" & SqlText(Users_Name8) & "', '" & SqlText(Users_Code9) & "', '" & SqlText(Users_Name9) & "', '" & SqlText(Users_Code10) & "', '" & SqlText(Users_Name10) & "', '" & SqlText(Users_Code11) & "', '" & SqlText(Users_Name11) & "', '" & SqlText(Users_Code12) & "', '" & SqlText(Users_Name12) & "', '" & SqlText(Users_Code13) & "', '" & SqlText(Users_Name13) & "', '" & SqlText(Users_Code14) & "', '" & SqlText(Users_Name14) & "', " & Users_NumCode1 & ", " & Users_NumCode2 & ", " & Users_NumCode3 & ", " & Users_NumCode4 & ", " & Users_NumCode5 & ", " & Users_NumCode6 & ", " & Users_NumCode7 & ", " & Users_NumCode8 & ", " & Users_NumCode9 & ", " & Users_NumCode10 & ", " & Users_NumCode11 & ", " & Users_NumCode12 & ", " & Users_NumCode13 & ", " & Users_NumCode14 & ", '" & SqlText(STitle) & "', '" & SqlText(Users_Title1) & "', '" & SqlText(Users_Title2) & "', '" & SqlText(Users_Title3) & "', " & Users_Digits & ", '" & SqlText(Users_DataBase) & "'")
                ' Runs after the insert, so the Check39 and Check38 values from the Users_Check
                ' loop are replaced by the dialog's header choice and the employee flag.
                Call Data_Report_UpDate("Constants", "[Check39] = " & Door.Preview_Header & ", [Check38] = " & Users_EmpChk(99), "")
                ' Reads back what was just written; because the connection is already open, Fill
                ' leaves it open and the Finally below closes it.
                AdoAdapter = New OleDbDataAdapter("SELECT * FROM [Constants]", ReportCon)
                AdoAdapter.Fill(DataSet1, "Constants")
                Finally
                ReportCon.Close()
                End Try
            End If
            ' The viewer form is created for every output because printing goes through its
            ' CrystalReportViewer, but the form is shown only in the preview branch.
            Dim Report1 As New FrmReport
            Rep = New ReportDocument
            ' The report path is relative to the application folder, and any load error is
            ' reported by the Catch.
            Rep.Load(Application.StartupPath & "\Report\" & Door.Report_File)
            ' Binds the whole DataSet, so the report reads the Constants table filled above along
            ' with any tables the caller supplied.
            Rep.SetDataSource(DataSet1)
            Report1.Text = Door.Report_Name & "  -  " & Application.StartupPath & "\Report\" & Door.Report_File
            Report1.CrystalReportViewer1.ReportSource = Rep
            ' Exactly one output is produced, checked in this order: printer, PDF file, e-mail,
            ' and otherwise preview.
            If Door.Print_To_Printer = True Then
                Report1.CrystalReportViewer1.PrintReport()
            ElseIf (Door.Save_To_PDF = True) Then
                ' Reuses the main form's save dialog, so its filter, name, title and folder are
                ' reset before each use.
                FrmMain.SaveFileDialog1.Filter = "Adobe Acrobat (*.PDF) | *.PDF"
                FrmMain.SaveFileDialog1.FileName = ""
                FrmMain.SaveFileDialog1.Title = "Export Report"
                FrmMain.SaveFileDialog1.InitialDirectory = ""
                FrmMain.SaveFileDialog1.ValidateNames = False
                FrmMain.SaveFileDialog1.ShowDialog()
                ' The dialog result is not checked; an empty file name after the dialog closes is
                ' treated as cancel, and the Finally block still disposes Rep.
                If FrmMain.SaveFileDialog1.FileName = "" Then Exit Sub
                Dim DiskOptions As New CrystalDecisions.Shared.DiskFileDestinationOptions
                DiskOptions.DiskFileName = FrmMain.SaveFileDialog1.FileName
                ' The options are set on the report's own ExportOptions object, so the Export call
                ' below writes a PDF to the chosen disk file.
                Dim ExpOptions As CrystalDecisions.Shared.ExportOptions = Rep.ExportOptions
                With ExpOptions
                    .DestinationOptions = DiskOptions
                    .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                    .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                End With
                Rep.Export()
                MsgBox("تم حفظ التقرير بنجاح", MsgBoxStyle.Exclamation, STitle)
            ElseIf (Door.Send_Email = True) Then
                ' Uses the same PDF export as the branch above but writes to a fixed file with no
                ' save dialog.
                Dim MailDiskOptions As New CrystalDecisions.Shared.DiskFileDestinationOptions
                ' The e-mail copy goes to the Temp folder under the startup path, named after the
                ' report. A later export with the same report name writes to the same path.
                MailDiskOptions.DiskFileName = Application.StartupPath & "\Temp\" & Door.Report_Name & ".PDF"
                Dim MailExpOptions As CrystalDecisions.Shared.ExportOptions = Rep.ExportOptions
                With MailExpOptions
                    .DestinationOptions = MailDiskOptions
                    .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                    .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                End With
                Rep.Export()
                ' The mail form receives the exported file path, the stored recipient and the user
                ' name as subject, and its label asks the user to confirm sending; what happens
                ' after that is decided inside the form.
                Dim Outlook As New FrmOutlookA
                With Outlook
                    .sCC = ""
                    .sTo = Users_ACC_T_ToEmail
                    .sSubject = Users_UserName
                    .sFilename = MailDiskOptions.DiskFileName
                    .Label1.Text = "هل أنت متأكد من إرسال التقرير بالإيميل ؟"
                    .sBody = ""
                    .ShowDialog()
                End With
            Else
                ' Preview is the only branch that leaves the report open; Previewed stops the
                ' Finally block from closing the document the visible viewer still shows.
                Report1.Show()
                Previewed = True
            End If
        Catch ex As Exception
            ' Errors from the dialog, database work, loading or export all end here as a message
            ' box, and nothing is rethrown to the caller.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, STitle)
        Finally
            ' Runs on every exit, including the Exit Sub after an empty file name, so the print
            ' and export paths release the report here.
            If Rep IsNot Nothing AndAlso Not Previewed Then
                Rep.Close()
                Rep.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same flow as Print_Crystal, but the options dialog and the preview window are
    ''' owned by F. On the main-database path it stores Users_EmpChk(95) in Check38. In the report
    ''' database it converts each Users_Check value with Change_To_String and writes Check38 as
    ''' False.
    ''' </summary>
    Public Shared Sub Print_Crystal_Over(ByVal F As Windows.Forms.Form, ByVal DataSet1 As DataSet, ByVal SType As Byte, ByVal Ok As Boolean)
        Dim Rep As ReportDocument = Nothing
        Dim Previewed As Boolean = False
        Try
            Dim Door As New FrmRepA(SType)
            Dim i As Integer
            ' Passing F as the owner keeps the dialog modal to that form.
            If Door.ShowDialog(F) <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            Dim AdoAdapter1 As New SqlDataAdapter
            Dim AdoAdapter As New OleDbDataAdapter
            Dim MySqlAdapter As New MySqlDataAdapter
            If Ok = True Then
                Call Data_UpDate("Constants", "[Check39] = " & Change_To_String(Door.Preview_Header) & ", [Check38] = " & Change_To_String(Users_EmpChk(95)), " Where [Number] = " & Users_Number)
                If DatabaseType = DBType.SqlServer Then
                    AdoAdapter1 = New SqlDataAdapter("SELECT * FROM Constants Where [Number] = " & Users_Number, GSQLConnection)
                    AdoAdapter1.Fill(DataSet1, "Constants")
                ElseIf DatabaseType = DBType.Access Then
                    AdoAdapter = New OleDbDataAdapter("SELECT * FROM Constants Where [Number] = " & Users_Number, AccessConnection)
                    AdoAdapter.Fill(DataSet1, "Constants")
                ElseIf DatabaseType = DBType.MySQL Then
                    MySqlAdapter = New MySqlDataAdapter("SELECT * FROM Constants Where Number = " & Users_Number, MySQLConnection)
                    MySqlAdapter.Fill(DataSet1, "Constants")
                End If
            Else
                Dim S1 As String = "[Number], "
                Dim S2 As String = Users_Number & ", "
                For i = 0 To 39
                    S1 = S1 & "[Check" & Trim(Str(i)) & "], "
                    ' Unlike Print_Crystal, each check value goes through Change_To_String before
                    ' it is joined into the value list.
                    S2 = S2 & Change_To_String(Users_Check(i)) & ", "
                Next
                ReportCon.Open()
                Try
                Call Data_Report_Delete("Constants", "")
                Call Data_Report_Insert("Constants", _
                                        S1 & "[Stock], [SGroup], [Kind], [Money], [SalePrice], [SalePriceE], [PurPrice], [PurPriceE], [Code1], [Name1], [Code2], [Name2], [Code3], [Name3], [Code4], [Name4], [Code5], [Name5], [Code6], [Name6], [Code7], [Name7], [Code8], [Name8], [Code9], [Name9], [Code10], [Name10], [Code11], [Name11], [Code12], [Name12], [Code13], [Name13], [Code14], [Name14], [NumCode1], [NumCode2], [NumCode3], [NumCode4], [NumCode5], [NumCode6], [NumCode7], [NumCode8], [NumCode9], [NumCode10], [NumCode11], [NumCode12], [NumCode13], [NumCode14], [UserName], [Title1], [Title2], [Title3], [Digits], SDataBase", _
                                        S2 & "'" & SqlText(Users_Stock) & "', '" & SqlText(Users_Group) & "', '" & SqlText(Users_Kind) & "', '" & SqlText(Users_Money) & "', '" & SqlText(Users_SalePrice) & "', '" & SqlText(Users_Money1) & "', '" & SqlText(Users_PurPrice) & "', '" & SqlText(Users_WeekEnd) & "', '" & SqlText(Users_Code1) & "', '" & SqlText(Users_Name1) & "', '" & SqlText(Users_Code2) & "', '" & SqlText(Users_Name2) & "', '" & SqlText(Users_Code3) & "', '" & SqlText(Users_Name3) & "', '" & SqlText(Users_Code4) & "', '" & SqlText(Users_Name4) & "', '" & SqlText(Users_Code5) & "', '" & SqlText(Users_Name5) & "', '" & SqlText(Users_Code6) & "', '" & SqlText(Users_Name6) & "', '" & SqlText(Users_Code7) & "', '" & SqlText(Users_Name7) & "', '" & SqlText(Users_Code8) & "', '" & SqlText(Users_Name8) & "', '" & SqlText(Users_Code9) & "', '" & SqlText(Users_Name9) & "', '" & SqlText(Users_Code10) & "', '" & SqlText(Users_Name10) & "', '" & SqlText(Users_Code11) & "', '" & SqlText(Users_Name11) & "', '" & SqlText(Users_Code12) & "', '" & SqlText(Users_Name12) & "', '" & SqlText(Users_Code13) & "', '" & SqlText(Users_Name13) & "', '" & SqlText(Users_Code14) & "', '" & SqlText(Users_Name14) & "', " & Users_NumCode1 & ", " & Users_NumCode2 & ", " & Users_NumCode3 & ", " & Users_NumCode4 & ", " & Users_NumCode5 & ", " & Users_NumCode6 & ", " & Users_NumCode7 & ", " & Users_NumCode8 & ", " & Users_NumCode9 & ", " & Users_NumCode10 & ", " & Users_NumCode11 & ", " & Users_NumCode12 & ", " & Users_NumCode13 & ", " & Users_NumCode14 & ", '" & SqlText(STitle) & "', '" & SqlText(Users_Title1) & "', '" & SqlText(Users_Title2) & "', '" & SqlText(Users_Title3) & "', " & Users_Digits & ", '" & SqlText(Users_DataBase) & "'")
                ' Check38 is set to the literal False here, whatever the employee flags hold.
                Call Data_Report_UpDate("Constants", "[Check39] = " & Door.Preview_Header & ", [Check38] = False", "")
                AdoAdapter = New OleDbDataAdapter("SELECT * FROM [Constants]", ReportCon)
                AdoAdapter.Fill(DataSet1, "Constants")
                Finally
                ReportCon.Close()
                End Try
            End If
            Dim Report1 As New FrmReport
            Rep = New ReportDocument
            Rep.Load(Application.StartupPath & "\Report\" & Door.Report_File)
            Rep.SetDataSource(DataSet1)
            Report1.Text = Door.Report_Name & "  -  " & Application.StartupPath & "\Report\" & Door.Report_File
            Report1.CrystalReportViewer1.ReportSource = Rep
            If Door.Print_To_Printer = True Then
                Report1.CrystalReportViewer1.PrintReport()
            ElseIf (Door.Save_To_PDF = True) Then
                FrmMain.SaveFileDialog1.Filter = "Adobe Acrobat (*.PDF) | *.PDF"
                FrmMain.SaveFileDialog1.FileName = ""
                FrmMain.SaveFileDialog1.Title = "Export Report"
                FrmMain.SaveFileDialog1.InitialDirectory = ""
                FrmMain.SaveFileDialog1.ValidateNames = False
                FrmMain.SaveFileDialog1.ShowDialog()
                ' As in Print_Crystal, an empty file name ends the method and Rep is disposed in
                ' Finally.
                If FrmMain.SaveFileDialog1.FileName = "" Then Exit Sub
                Dim DiskOptions As New CrystalDecisions.Shared.DiskFileDestinationOptions
                DiskOptions.DiskFileName = FrmMain.SaveFileDialog1.FileName
                Dim ExpOptions As CrystalDecisions.Shared.ExportOptions = Rep.ExportOptions
                With ExpOptions
                    .DestinationOptions = DiskOptions
                    .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                    .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                End With
                Rep.Export()
                MsgBox("تم حفظ التقرير بنجاح", MsgBoxStyle.Exclamation, STitle)
            ElseIf (Door.Send_Email = True) Then
                Dim MailDiskOptions As New CrystalDecisions.Shared.DiskFileDestinationOptions
                ' Builds the same Temp path as Print_Crystal, so both methods write to one file
                ' for a report of the same name.
                MailDiskOptions.DiskFileName = Application.StartupPath & "\Temp\" & Door.Report_Name & ".PDF"
                Dim MailExpOptions As CrystalDecisions.Shared.ExportOptions = Rep.ExportOptions
                With MailExpOptions
                    .DestinationOptions = MailDiskOptions
                    .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                    .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                End With
                Rep.Export()
                Dim Outlook As New FrmOutlookA
                With Outlook
                    .sCC = ""
                    .sTo = Users_ACC_T_ToEmail
                    .sSubject = Users_UserName
                    .sFilename = MailDiskOptions.DiskFileName
                    .Label1.Text = "هل أنت متأكد من إرسال التقرير بالإيميل ؟"
                    .sBody = ""
                    .ShowDialog()
                End With
            Else
                ' Showing the preview owned by F keeps it above that form; the preview stays open
                ' after this method returns, so Rep is not disposed.
                Report1.Show(F)
                Previewed = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, STitle)
        Finally
            ' Follows the same cleanup rule as Print_Crystal: only a shown preview keeps the
            ' document alive.
            If Rep IsNot Nothing AndAlso Not Previewed Then
                Rep.Close()
                Rep.Dispose()
            End If
        End Try
    End Sub
End Class
