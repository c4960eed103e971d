Imports System.Security.Cryptography
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.Sql
Partial Public Class FrmExpA1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies one source row, tDS.Tables(S).Rows(Y), into the destination table that has the same
    ''' name, at destination key NumRec. It builds the whole SQL statement as text and hands it to
    ''' Data_UpDate (table, SET list, Where clause) or Data_Insert (table, column list, value list).
    ''' ACC_A, ACC_D, ACC_Z, Stock_A, Stock_F, Stock_W and Stock_V are updated in place where
    ''' [Number] = NumRec, so an update whose NumRec matches no row changes nothing. ACC_E, Stock_C,
    ''' Stock_D and Stock_G get a new row that carries NumRec as its key column. Text cells are
    ''' quoted with apostrophes doubled, numeric cells go in bare, and dates are reformatted with
    ''' S_Date.
    ''' </summary>
    Private Sub Add_To_Data(ByVal NumRec As Integer, ByVal S As String, ByVal Y As Integer)
        ' A failing step rises to the export's handler in CmdOk_Click, which stops the copy and
        ' says so.
        On Error GoTo 0
        ' Zero is treated as having no destination row, so nothing is read or written. Shared
        ' state such as FoFo and the tables in DS keeps whatever it held before. For example,
        ' Add_To_Data(0, "Stock_G", 3) returns at once even when row 3 exists in tDS.
        If NumRec = 0 Then Exit Sub

        ' S is both the case label and the table name, on the source side in tDS and on the
        ' destination side in the SQL. A value that matches none of the cases falls through the
        ' Select and writes nothing.
        Select Case S
            ' Every text value goes through Replace("'", "''"), so a name such as O'Hara is sent
            ' as 'O''Hara' and stays a single literal. Numeric columns such as Sol, Discount and
            ' PayPer are pasted without quotes. An empty numeric cell therefore leaves a gap like
            ' "[Sol] = ," that the database rejects, and that error rises like any other failure
            ' here.
            Case "ACC_A"
                ' The two radio buttons pick between two column sets. With RadioButton1 the
                ' statement writes a shorter list and takes Mos from the form-level Mos, and
                ' CodeR/NameR from Users_Code13 and Users_Name13, instead of from the source row.
                ' With RadioButton3 those three values come from the source row, and the extra
                ' name, kind and address columns are copied as well. If neither button is checked,
                ' the ACC_A row is left as it was.
                If RadioButton1.Checked = True Then
                    ' Tools is written as Change_To_String(True) whatever the source row holds.
                    ' Gift and SP also pass through Change_To_String and are placed unquoted.
                    ' LastDate is parsed with CDate and written back out in the S_Date pattern, so
                    ' an empty or unparsable LastDate raises before the update is sent.
                    Data_UpDate("ACC_A", _
                              "[Mos] = " & Mos _
                            & ", [Code] = '" & tDS.Tables("ACC_A").Rows(Y)("Code").ToString.Replace("'", "''") _
                            & "', [Name] = '" & tDS.Tables("ACC_A").Rows(Y)("Name").ToString.Replace("'", "''") _
                            & "', [CodeR] = '" & Users_Code13 _
                            & "', [NameR] = '" & Users_Name13.Replace("'", "''") _
                            & "', [Sol] = " & tDS.Tables("ACC_A").Rows(Y)("Sol").ToString _
                            & ", [Money] = '" & tDS.Tables("ACC_A").Rows(Y)("Money").ToString.Replace("'", "''") _
                            & "', [RMoney] = '" & tDS.Tables("ACC_A").Rows(Y)("RMoney").ToString.Replace("'", "''") _
                            & "', [KindR] = '" & tDS.Tables("ACC_A").Rows(Y)("KindR").ToString.Replace("'", "''") _
                            & "', [Note] = '" & tDS.Tables("ACC_A").Rows(Y)("Note").ToString.Replace("'", "''") _
                            & "', [Nationality] = '" & tDS.Tables("ACC_A").Rows(Y)("Nationality").ToString.Replace("'", "''") _
                            & "', [Phone1] = '" & tDS.Tables("ACC_A").Rows(Y)("Phone1").ToString.Replace("'", "''") _
                            & "', [Phone2] = '" & tDS.Tables("ACC_A").Rows(Y)("Phone2").ToString.Replace("'", "''") _
                            & "', [Phone3] = '" & tDS.Tables("ACC_A").Rows(Y)("Phone3").ToString.Replace("'", "''") _
                            & "', [Fax] = '" & tDS.Tables("ACC_A").Rows(Y)("Fax").ToString.Replace("'", "''") _
                            & "', [Identity] = '" & tDS.Tables("ACC_A").Rows(Y)("Identity").ToString.Replace("'", "''") _
                            & "', [EMail] = '" & tDS.Tables("ACC_A").Rows(Y)("EMail").ToString.Replace("'", "''") _
                            & "', [Web] = '" & tDS.Tables("ACC_A").Rows(Y)("Web").ToString.Replace("'", "''") _
                            & "', [Addr2] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr1").ToString.Replace("'", "''") _
                            & "', [Addr3] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr4").ToString.Replace("'", "''") _
                            & "', [Addr4] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr2").ToString.Replace("'", "''") _
                            & "', [Addr5] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr5").ToString.Replace("'", "''") _
                            & "', [Addr6] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr3").ToString.Replace("'", "''") _
                            & "', [TSale] = '" & tDS.Tables("ACC_A").Rows(Y)("TSale").ToString.Replace("'", "''") _
                            & "', [TSaleE] = '" & tDS.Tables("ACC_A").Rows(Y)("TSaleE").ToString.Replace("'", "''") _
                            & "', [Discount] = " & tDS.Tables("ACC_A").Rows(Y)("Discount").ToString _
                            & ", [Gift] = " & Change_To_String(tDS.Tables("ACC_A").Rows(Y)("Gift").ToString) _
                            & ", [TPay] = '" & tDS.Tables("ACC_A").Rows(Y)("TPay").ToString.Replace("'", "''") _
                            & "', [TPayE] = '" & tDS.Tables("ACC_A").Rows(Y)("TPayE").ToString.Replace("'", "''") _
                            & "', [Day] = '" & tDS.Tables("ACC_A").Rows(Y)("Day").ToString.Replace("'", "''") _
                            & "', [PayPer] = " & tDS.Tables("ACC_A").Rows(Y)("PayPer").ToString _
                            & ", [SP] = " & Change_To_String(tDS.Tables("ACC_A").Rows(Y)("SP").ToString) _
                            & ", [Tools] = " & Change_To_String(True) _
                            & ", [UserName] = '" & tDS.Tables("ACC_A").Rows(Y)("UserName").ToString.Replace("'", "''") _
                            & "', [LastDate] = '" & Format(CDate(tDS.Tables("ACC_A").Rows(Y)("LastDate").ToString), S_Date) _
                            & "'", " Where [Number] = " & NumRec)
                ElseIf RadioButton3.Checked = True Then
                    ' Column-for-column copy of the source ACC_A row onto the row keyed by NumRec;
                    ' only Tools is fixed rather than copied. NoName, Gift and SP go through
                    ' Change_To_String and are inserted without quotes, so that helper's result
                    ' has to be usable as a bare SQL value. Mos is copied as a bare number from
                    ' the source instead of taken from the form.
                    Data_UpDate("ACC_A", _
                              "[Code] = '" & tDS.Tables("ACC_A").Rows(Y)("Code").ToString.Replace("'", "''") _
                            & "', [Name] = '" & tDS.Tables("ACC_A").Rows(Y)("Name").ToString.Replace("'", "''") _
                            & "', [CodeR] = '" & tDS.Tables("ACC_A").Rows(Y)("CodeR").ToString.Replace("'", "''") _
                            & "', [NameR] = '" & tDS.Tables("ACC_A").Rows(Y)("NameR").ToString.Replace("'", "''") _
                            & "', [Mos] = " & tDS.Tables("ACC_A").Rows(Y)("Mos").ToString _
                            & ", [SNoName] = '" & tDS.Tables("ACC_A").Rows(Y)("SNoName").ToString.Replace("'", "''") _
                            & "', [SNoNameE] = '" & tDS.Tables("ACC_A").Rows(Y)("SNoNameE").ToString.Replace("'", "''") _
                            & "', [NameKh] = '" & tDS.Tables("ACC_A").Rows(Y)("NameKh").ToString.Replace("'", "''") _
                            & "', [NameKhE] = '" & tDS.Tables("ACC_A").Rows(Y)("NameKhE").ToString.Replace("'", "''") _
                            & "', [NoName] = " & Change_To_String(tDS.Tables("ACC_A").Rows(Y)("NoName").ToString) _
                            & ", [Sol] = " & tDS.Tables("ACC_A").Rows(Y)("Sol").ToString _
                            & ", [Money] = '" & tDS.Tables("ACC_A").Rows(Y)("Money").ToString.Replace("'", "''") _
                            & "', [RMoney] = '" & tDS.Tables("ACC_A").Rows(Y)("RMoney").ToString.Replace("'", "''") _
                            & "', [Kind] = '" & tDS.Tables("ACC_A").Rows(Y)("Kind").ToString.Replace("'", "''") _
                            & "', [KindE] = '" & tDS.Tables("ACC_A").Rows(Y)("KindE").ToString.Replace("'", "''") _
                            & "', [KindR] = '" & tDS.Tables("ACC_A").Rows(Y)("KindR").ToString.Replace("'", "''") _
                            & "', [Note] = '" & tDS.Tables("ACC_A").Rows(Y)("Note").ToString.Replace("'", "''") _
                            & "', [Nationality] = '" & tDS.Tables("ACC_A").Rows(Y)("Nationality").ToString.Replace("'", "''") _
                            & "', [Phone1] = '" & tDS.Tables("ACC_A").Rows(Y)("Phone1").ToString.Replace("'", "''") _
                            & "', [Phone2] = '" & tDS.Tables("ACC_A").Rows(Y)("Phone2").ToString.Replace("'", "''") _
                            & "', [Phone3] = '" & tDS.Tables("ACC_A").Rows(Y)("Phone3").ToString.Replace("'", "''") _
                            & "', [Fax] = '" & tDS.Tables("ACC_A").Rows(Y)("Fax").ToString.Replace("'", "''") _
                            & "', [Identity] = '" & tDS.Tables("ACC_A").Rows(Y)("Identity").ToString.Replace("'", "''") _
                            & "', [EMail] = '" & tDS.Tables("ACC_A").Rows(Y)("EMail").ToString.Replace("'", "''") _
                            & "', [Web] = '" & tDS.Tables("ACC_A").Rows(Y)("Web").ToString.Replace("'", "''") _
                            & "', [Addr1] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr1").ToString.Replace("'", "''") _
                            & "', [Addr2] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr2").ToString.Replace("'", "''") _
                            & "', [Addr3] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr3").ToString.Replace("'", "''") _
                            & "', [Addr4] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr4").ToString.Replace("'", "''") _
                            & "', [Addr5] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr5").ToString.Replace("'", "''") _
                            & "', [Addr6] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr6").ToString.Replace("'", "''") _
                            & "', [TSale] = '" & tDS.Tables("ACC_A").Rows(Y)("TSale").ToString.Replace("'", "''") _
                            & "', [TSaleE] = '" & tDS.Tables("ACC_A").Rows(Y)("TSaleE").ToString.Replace("'", "''") _
                            & "', [Discount] = " & tDS.Tables("ACC_A").Rows(Y)("Discount").ToString _
                            & ", [Gift] = " & Change_To_String(tDS.Tables("ACC_A").Rows(Y)("Gift").ToString) _
                            & ", [TPay] = '" & tDS.Tables("ACC_A").Rows(Y)("TPay").ToString.Replace("'", "''") _
                            & "', [TPayE] = '" & tDS.Tables("ACC_A").Rows(Y)("TPayE").ToString.Replace("'", "''") _
                            & "', [Day] = '" & tDS.Tables("ACC_A").Rows(Y)("Day").ToString.Replace("'", "''") _
                            & "', [PayPer] = " & tDS.Tables("ACC_A").Rows(Y)("PayPer").ToString _
                            & ", [SP] = " & Change_To_String(tDS.Tables("ACC_A").Rows(Y)("SP").ToString) _
                            & ", [Tools] = " & Change_To_String(True) _
                            & ", [UserName] = '" & tDS.Tables("ACC_A").Rows(Y)("UserName").ToString.Replace("'", "''") _
                            & "', [LastDate] = '" & Format(CDate(tDS.Tables("ACC_A").Rows(Y)("LastDate").ToString), S_Date) _
                            & "'", " Where [Number] = " & NumRec)
                End If
            ' The ACC_D row is updated in place. Its NumCodeD is not copied from the source; it is
            ' looked up in the destination ACC_A using the row's CodeD, so it points at whatever
            ' Number that code has there.
            Case "ACC_D"
                ' Queries the destination ACC_A for rows whose Code equals this row's CodeD,
                ' escaped the same way as the values. The result is loaded into the shared DS
                ' under the table name ACC_A.
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & tDS.Tables("ACC_D").Rows(Y)("CodeD").ToString.Replace("'", "''") & "'", "ACC_A", DS)
                ' FoFo becomes the first match's Number, or 0 if nothing matches. Example: if the
                ' destination row with Code 'C-10' has Number 57, NumCodeD is written as 57; a
                ' CodeD found nowhere writes 0. FoFo lives at form level, so this overwrites
                ' whatever a caller had left in it.
                If DS.Tables("ACC_A").Rows.Count > 0 Then FoFo = DS.Tables("ACC_A").Rows(0).Item("Number").ToString Else FoFo = 0
                ' Empties DS's ACC_A table once its Number has been read, so the lookup leaves no
                ' rows behind in DS for the next Add_To_Data call or for other readers of DS.
                DS.Tables("ACC_A").Clear()
                ' NumInv is written from the form-level t_NumInv rather than from the source
                ' column. NoInvE is rebuilt by To_English from NoInv instead of copying the source
                ' NoInvE. The quoted [NumRec] column comes from the source row and is distinct
                ' from the NumRec parameter used in the Where clause. Date and LastDate both go
                ' through CDate, so if either is empty or unparsable, no update is sent.
                Data_UpDate("ACC_D", _
                         "[Date] = '" & Format(CDate(tDS.Tables("ACC_D").Rows(Y)("Date").ToString), S_Date) _
                       & "', [NumB] = " & tDS.Tables("ACC_D").Rows(Y)("NumB").ToString _
                       & ", [NumRec] = '" & tDS.Tables("ACC_D").Rows(Y)("NumRec").ToString.Replace("'", "''") _
                       & "', [NumInv] = " & t_NumInv _
                       & ", [Code] = " & tDS.Tables("ACC_D").Rows(Y)("Code").ToString _
                       & ", [NoInv] = '" & tDS.Tables("ACC_D").Rows(Y)("NoInv").ToString.Replace("'", "''") _
                       & "', [NoInvE] = '" & To_English(tDS.Tables("ACC_D").Rows(Y)("NoInv").ToString) _
                       & "', [Maden] = " & tDS.Tables("ACC_D").Rows(Y)("Maden").ToString _
                       & ", [Daen] = " & tDS.Tables("ACC_D").Rows(Y)("Daen").ToString _
                       & ", [Betwen] = " & tDS.Tables("ACC_D").Rows(Y)("Betwen").ToString _
                       & ", [Money] = '" & tDS.Tables("ACC_D").Rows(Y)("Money").ToString.Replace("'", "''") _
                       & "', [RMoney] = '" & tDS.Tables("ACC_D").Rows(Y)("RMoney").ToString.Replace("'", "''") _
                       & "', [SolM] = " & tDS.Tables("ACC_D").Rows(Y)("SolM").ToString _
                       & ", [NumCodeD] = " & FoFo _
                       & ", [CodeD] = '" & tDS.Tables("ACC_D").Rows(Y)("CodeD").ToString.Replace("'", "''") _
                       & "', [NameD] = '" & tDS.Tables("ACC_D").Rows(Y)("NameD").ToString.Replace("'", "''") _
                       & "', [Note] = '" & tDS.Tables("ACC_D").Rows(Y)("Note").ToString.Replace("'", "''") _
                       & "', [Abeer] = " & Change_To_String(tDS.Tables("ACC_D").Rows(Y)("Abeer").ToString) _
                       & ", [SP] = " & Change_To_String(tDS.Tables("ACC_D").Rows(Y)("SP").ToString) _
                       & ", [Audit] = " & Change_To_String(tDS.Tables("ACC_D").Rows(Y)("Audit").ToString) _
                       & ", [Send] = " & Change_To_String(tDS.Tables("ACC_D").Rows(Y)("Send").ToString) _
                       & ", [SSend] = '" & tDS.Tables("ACC_D").Rows(Y)("SSend").ToString.Replace("'", "''") _
                       & "', [SSendE] = '" & tDS.Tables("ACC_D").Rows(Y)("SSendE").ToString.Replace("'", "''") _
                       & "', [UserName] = '" & tDS.Tables("ACC_D").Rows(Y)("UserName").ToString.Replace("'", "''") _
                       & "', [LastDate] = '" & Format(CDate(tDS.Tables("ACC_D").Rows(Y)("LastDate").ToString), S_Date) _
                       & "'", " Where [Number] = " & NumRec)

            ' ACC_E rows are inserted, not updated. Each call issues one INSERT, so repeating a
            ' call for the same NumRec and Y asks for a second identical row.
            Case "ACC_E"
                ' Resolves NumCode the same way as the ACC_D case: a lookup in the destination
                ' ACC_A by this row's Code, reusing the shared DS table.
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & tDS.Tables("ACC_E").Rows(Y)("Code").ToString.Replace("'", "''") & "'", "ACC_A", DS)
                ' The first match's Number goes into FoFo, or 0 when the code is unknown at the
                ' destination. This value overwrites any FoFo the caller had set.
                If DS.Tables("ACC_A").Rows.Count > 0 Then FoFo = DS.Tables("ACC_A").Rows(0).Item("Number").ToString Else FoFo = 0
                ' Clears the lookup result so that DS's ACC_A table holds no rows from this call
                ' once the insert below runs.
                DS.Tables("ACC_A").Clear()
                ' The value list must stay in the same order as the column list; there are
                ' twenty-one of each. [Number] receives NumRec, the same key the update cases
                ' match on, and [NumDoc] receives t_NumInv. Abeer is forced to False, NCustomer to
                ' 0, and CCode and Customer to empty text (the two '' literals), whatever the
                ' source holds. Date is the only date column and is reformatted through S_Date.
                Data_Insert("ACC_E", _
                            "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", _
                             NumRec & ", " _
                            & tDS.Tables("ACC_E").Rows(Y)("Num").ToString & ", '" _
                            & tDS.Tables("ACC_E").Rows(Y)("Money").ToString.Replace("'", "''") & "', '" _
                            & tDS.Tables("ACC_E").Rows(Y)("RMoney").ToString.Replace("'", "''") & "', " _
                            & tDS.Tables("ACC_E").Rows(Y)("SolM").ToString & ", " _
                            & FoFo & ", '" _
                            & tDS.Tables("ACC_E").Rows(Y)("Code").ToString.Replace("'", "''") & "', '" _
                            & tDS.Tables("ACC_E").Rows(Y)("Name").ToString.Replace("'", "''") & "', " _
                            & tDS.Tables("ACC_E").Rows(Y)("Maden").ToString & ", " _
                            & tDS.Tables("ACC_E").Rows(Y)("Daen").ToString & ", '" _
                            & tDS.Tables("ACC_E").Rows(Y)("Note").ToString.Replace("'", "''") & "', " _
                            & Change_To_String(False) & ", '" _
                            & tDS.Tables("ACC_E").Rows(Y)("SNumInv").ToString.Replace("'", "''") & "', " _
                            & tDS.Tables("ACC_E").Rows(Y)("NumInv").ToString & ", '" _
                            & tDS.Tables("ACC_E").Rows(Y)("SNumDoc").ToString.Replace("'", "''") & "', " _
                            & t_NumInv & ", " _
                            & tDS.Tables("ACC_E").Rows(Y)("Type").ToString & ", " _
                            & "0" & ", " _
                            & "''" & ", " _
                            & "''" & ", '" _
                            & Format(CDate(tDS.Tables("ACC_E").Rows(Y)("Date").ToString), S_Date) & "'")

            ' Only Ras, UserName and LastDate are copied; every other ACC_Z column in the
            ' destination row keeps its current value.
            Case "ACC_Z"
                Data_UpDate("ACC_Z", _
                         "[Ras] = '" & tDS.Tables("ACC_Z").Rows(Y)("Ras").ToString.Replace("'", "''") _
                       & "', [UserName] = '" & tDS.Tables("ACC_Z").Rows(Y)("UserName").ToString.Replace("'", "''") _
                       & "', [LastDate] = '" & Format(CDate(tDS.Tables("ACC_Z").Rows(Y)("LastDate").ToString), S_Date) _
                       & "'", " Where [Number] = " & NumRec)

            ' The Stock_A row is updated in place at [Number] = NumRec. The update covers its
            ' descriptive text columns, its numeric price, limit and count columns, and its flags.
            Case "Stock_A"
                ' NoTKE is derived with To_English from NoTK rather than copied. Gather, DefType
                ' and SP go through Change_To_String, while Gift here is placed as a plain number.
                ' The NumType, NumLow, NumHigh, NH, VAT, Pur, Sale and other Sale columns are all
                ' bare, so each needs a value in the source row or the statement fails.
                Data_UpDate("Stock_A", _
                         "[Code] = '" & tDS.Tables("Stock_A").Rows(Y)("Code").ToString.Replace("'", "''") _
                       & "', [NameA] = '" & tDS.Tables("Stock_A").Rows(Y)("NameA").ToString.Replace("'", "''") _
                       & "', [NameE] = '" & tDS.Tables("Stock_A").Rows(Y)("NameE").ToString.Replace("'", "''") _
                       & "', [NoPec] = '" & tDS.Tables("Stock_A").Rows(Y)("NoPec").ToString.Replace("'", "''") _
                       & "', [NoPecE] = '" & tDS.Tables("Stock_A").Rows(Y)("NoPecE").ToString.Replace("'", "''") _
                       & "', [SGroup] = '" & tDS.Tables("Stock_A").Rows(Y)("SGroup").ToString.Replace("'", "''") _
                       & "', [Gather] = " & Change_To_String(tDS.Tables("Stock_A").Rows(Y)("Gather").ToString) _
                       & ", [FileName] = '" & tDS.Tables("Stock_A").Rows(Y)("FileName").ToString.Replace("'", "''") _
                       & "', [GNum] = " & tDS.Tables("Stock_A").Rows(Y)("GNum").ToString _
                       & ", [GCode] = '" & tDS.Tables("Stock_A").Rows(Y)("GCode").ToString.Replace("'", "''") _
                       & "', [Quality] = '" & tDS.Tables("Stock_A").Rows(Y)("Quality").ToString.Replace("'", "''") _
                       & "', [Mensure] = '" & tDS.Tables("Stock_A").Rows(Y)("Mensure").ToString.Replace("'", "''") _
                       & "', [Source] = '" & tDS.Tables("Stock_A").Rows(Y)("Source").ToString.Replace("'", "''") _
                       & "', [Place] = '" & tDS.Tables("Stock_A").Rows(Y)("Place").ToString.Replace("'", "''") _
                       & "', [Maker] = '" & tDS.Tables("Stock_A").Rows(Y)("Maker").ToString.Replace("'", "''") _
                       & "', [Color] = '" & tDS.Tables("Stock_A").Rows(Y)("Color").ToString.Replace("'", "''") _
                       & "', [Origin] = '" & tDS.Tables("Stock_A").Rows(Y)("Origin").ToString.Replace("'", "''") _
                       & "', [Style] = '" & tDS.Tables("Stock_A").Rows(Y)("Style").ToString.Replace("'", "''") _
                       & "', [Type1] = '" & tDS.Tables("Stock_A").Rows(Y)("Type1").ToString.Replace("'", "''") _
                       & "', [Type2] = '" & tDS.Tables("Stock_A").Rows(Y)("Type2").ToString.Replace("'", "''") _
                       & "', [Serial1] = '" & tDS.Tables("Stock_A").Rows(Y)("Serial1").ToString.Replace("'", "''") _
                       & "', [Serial2] = '" & tDS.Tables("Stock_A").Rows(Y)("Serial2").ToString.Replace("'", "''") _
                       & "', [NumType] = " & tDS.Tables("Stock_A").Rows(Y)("NumType").ToString _
                       & ", [DefType] = " & Change_To_String(tDS.Tables("Stock_A").Rows(Y)("DefType").ToString) _
                       & ", [NumLow] = " & tDS.Tables("Stock_A").Rows(Y)("NumLow").ToString _
                       & ", [NumHigh] = " & tDS.Tables("Stock_A").Rows(Y)("NumHigh").ToString _
                       & ", [NH] = " & tDS.Tables("Stock_A").Rows(Y)("NH").ToString _
                       & ", [VAT] = " & tDS.Tables("Stock_A").Rows(Y)("VAT").ToString _
                       & ", [Gift] = " & tDS.Tables("Stock_A").Rows(Y)("Gift").ToString _
                       & ", [NumG] = " & tDS.Tables("Stock_A").Rows(Y)("NumG").ToString _
                       & ", [CodeG] = '" & tDS.Tables("Stock_A").Rows(Y)("CodeG").ToString.Replace("'", "''") _
                       & "', [TypeG1] = '" & tDS.Tables("Stock_A").Rows(Y)("TypeG1").ToString.Replace("'", "''") _
                       & "', [NumT] = " & tDS.Tables("Stock_A").Rows(Y)("NumT").ToString _
                       & ", [TypeG2] = '" & tDS.Tables("Stock_A").Rows(Y)("TypeG2").ToString.Replace("'", "''") _
                       & "', [Money] = '" & tDS.Tables("Stock_A").Rows(Y)("Money").ToString.Replace("'", "''") _
                       & "', [RMoney] = '" & tDS.Tables("Stock_A").Rows(Y)("RMoney").ToString.Replace("'", "''") _
                       & "', [NoTK] = '" & tDS.Tables("Stock_A").Rows(Y)("NoTK").ToString.Replace("'", "''") _
                       & "', [NoTKE] = '" & To_English(tDS.Tables("Stock_A").Rows(Y)("NoTK").ToString) _
                       & "', [Pur06] = " & tDS.Tables("Stock_A").Rows(Y)("Pur06").ToString _
                       & ", [Pur16] = " & tDS.Tables("Stock_A").Rows(Y)("Pur16").ToString _
                       & ", [Sale01] = " & tDS.Tables("Stock_A").Rows(Y)("Sale01").ToString _
                       & ", [Sale02] = " & tDS.Tables("Stock_A").Rows(Y)("Sale02").ToString _
                       & ", [Sale03] = " & tDS.Tables("Stock_A").Rows(Y)("Sale03").ToString _
                       & ", [Sale04] = " & tDS.Tables("Stock_A").Rows(Y)("Sale04").ToString _
                       & ", [Sale05] = " & tDS.Tables("Stock_A").Rows(Y)("Sale05").ToString _
                       & ", [Sale06] = " & tDS.Tables("Stock_A").Rows(Y)("Sale06").ToString _
                       & ", [Sale11] = " & tDS.Tables("Stock_A").Rows(Y)("Sale11").ToString _
                       & ", [Sale12] = " & tDS.Tables("Stock_A").Rows(Y)("Sale12").ToString _
                       & ", [Sale13] = " & tDS.Tables("Stock_A").Rows(Y)("Sale13").ToString _
                       & ", [Sale14] = " & tDS.Tables("Stock_A").Rows(Y)("Sale14").ToString _
                       & ", [Sale15] = " & tDS.Tables("Stock_A").Rows(Y)("Sale15").ToString _
                       & ", [Sale16] = " & tDS.Tables("Stock_A").Rows(Y)("Sale16").ToString _
                       & ", [LSale1] = " & tDS.Tables("Stock_A").Rows(Y)("LSale1").ToString _
                       & ", [OSale1] = " & tDS.Tables("Stock_A").Rows(Y)("OSale1").ToString _
                       & ", [WSale1] = " & tDS.Tables("Stock_A").Rows(Y)("WSale1").ToString _
                       & ", [ASale1] = " & tDS.Tables("Stock_A").Rows(Y)("ASale1").ToString _
                       & ", [LSale2] = " & tDS.Tables("Stock_A").Rows(Y)("LSale2").ToString _
                       & ", [OSale2] = " & tDS.Tables("Stock_A").Rows(Y)("OSale2").ToString _
                       & ", [WSale2] = " & tDS.Tables("Stock_A").Rows(Y)("WSale2").ToString _
                       & ", [ASale2] = " & tDS.Tables("Stock_A").Rows(Y)("ASale2").ToString _
                       & ", [SolRet] = " & tDS.Tables("Stock_A").Rows(Y)("SolRet").ToString _
                       & ", [Note] = '" & tDS.Tables("Stock_A").Rows(Y)("Note").ToString.Replace("'", "''") _
                       & "', [SP] = " & Change_To_String(tDS.Tables("Stock_A").Rows(Y)("SP").ToString) _
                       & ", [UserName] = '" & tDS.Tables("Stock_A").Rows(Y)("UserName").ToString.Replace("'", "''") _
                       & "', [LastDate] = '" & Format(CDate(tDS.Tables("Stock_A").Rows(Y)("LastDate").ToString), S_Date) _
                       & "'", " Where [Number] = " & NumRec)

            ' Stock_C rows are inserted with NumRec as [Number]. NumCode is copied from the source
            ' as it stands, with no lookup against the destination Stock_A, unlike the Stock_G
            ' case below.
            Case "Stock_C"
                ' Type and TPrice are quoted as text, while NumCode, Qty, UPrice and Total are
                ' bare. The eleven columns and eleven values must stay aligned whenever either
                ' list changes.
                Data_Insert("Stock_C", _
                             "[Number], [NumCode], [Code], [Name], [Mensure], [Color], [Type], [Qty], [TPrice], [UPrice], [Total]", _
                             NumRec & ", " _
                            & tDS.Tables("Stock_C").Rows(Y)("NumCode").ToString & ", '" _
                            & tDS.Tables("Stock_C").Rows(Y)("Code").ToString.Replace("'", "''") & "', '" _
                            & tDS.Tables("Stock_C").Rows(Y)("Name").ToString.Replace("'", "''") & "', '" _
                            & tDS.Tables("Stock_C").Rows(Y)("Mensure").ToString.Replace("'", "''") & "', '" _
                            & tDS.Tables("Stock_C").Rows(Y)("Color").ToString.Replace("'", "''") & "', '" _
                            & tDS.Tables("Stock_C").Rows(Y)("Type").ToString.Replace("'", "''") & "', " _
                            & tDS.Tables("Stock_C").Rows(Y)("Qty").ToString & ", '" _
                            & tDS.Tables("Stock_C").Rows(Y)("TPrice").ToString.Replace("'", "''") & "', " _
                            & tDS.Tables("Stock_C").Rows(Y)("UPrice").ToString & ", " _
                            & tDS.Tables("Stock_C").Rows(Y)("Total").ToString)

            ' This case reads from two places. The header fields come from
            ' tDS.Tables("Stock_F").Rows(FoFo) and the line fields from
            ' DS.Tables("Stock_G").Rows(Y). FoFo must therefore hold a row index into tDS's
            ' Stock_F when this case runs, not a looked-up Number. The ACC_D, ACC_E, Stock_F and
            ' Stock_G cases all overwrite FoFo, so a caller has to set it again after any of them.
            ' DS must also hold a Stock_G table with a row Y.
            Case "Stock_D"
                ' NumRec goes into [NumInv]. Example: with FoFo = 2 and Y = 0, CodeA, Date, Money
                ' and SolM come from the third Stock_F row of tDS. CodeB, UPrice and Type come
                ' from the first Stock_G row in DS. Date is reformatted through S_Date.
                Data_Insert("Stock_D", _
                            "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", _
                            NumRec & ", '" _
                            & tDS.Tables("Stock_F").Rows(FoFo)("Code").ToString.Replace("'", "''") & "', '" _
                            & DS.Tables("Stock_G").Rows(Y)("Code").ToString.Replace("'", "''") & "', '" _
                            & Format(CDate(tDS.Tables("Stock_F").Rows(FoFo)("Date").ToString), S_Date) & "', " _
                            & DS.Tables("Stock_G").Rows(Y)("UPrice").ToString & ", '" _
                            & tDS.Tables("Stock_F").Rows(FoFo)("Money").ToString.Replace("'", "''") & "', " _
                            & tDS.Tables("Stock_F").Rows(FoFo)("SolM").ToString & ", '" _
                            & DS.Tables("Stock_G").Rows(Y)("Type").ToString.Replace("'", "''") & "'")

            ' The Stock_F row is updated in place. Its NumCode is looked up again in the
            ' destination ACC_A by the row's Code, following the same pattern as the ACC_D case.
            Case "Stock_F"
                ' Loads matching destination ACC_A rows into the shared DS, using the escaped Code
                ' from this source row.
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & tDS.Tables("Stock_F").Rows(Y)("Code").ToString.Replace("'", "''") & "'", "ACC_A", DS)
                ' This sets FoFo to an ACC_A Number or to 0. That is why the Stock_D case cannot
                ' rely on FoFo still holding a Stock_F row index after this case has run.
                If DS.Tables("ACC_A").Rows.Count > 0 Then FoFo = DS.Tables("ACC_A").Rows(0).Item("Number").ToString Else FoFo = 0
                ' Clears the lookup table in DS once FoFo has been taken from it.
                DS.Tables("ACC_A").Clear()
                ' [NumRec] takes the form-level NumQ instead of the source value, while NumInv and
                ' NumOrder are copied as quoted text. Two dates, FPay and LastDate, are parsed by
                ' CDate, so an empty FPay in the source stops the whole update. Audit, SP and Send
                ' pass through Change_To_String, and the many Sol, PayTime, Payment and CPay
                ' columns are bare numbers.
                Data_UpDate("Stock_F", _
                         "[Date] = '" & Format(CDate(tDS.Tables("Stock_F").Rows(Y)("Date").ToString), S_Date) _
                       & "', [NumB] = " & tDS.Tables("Stock_F").Rows(Y)("NumB").ToString _
                       & ", [NumInv] = '" & tDS.Tables("Stock_F").Rows(Y)("NumInv").ToString.Replace("'", "''") _
                       & "', [NumOrder] = '" & tDS.Tables("Stock_F").Rows(Y)("NumOrder").ToString.Replace("'", "''") _
                       & "', [NumRec] = " & NumQ _
                       & ", [CodeInv] = " & tDS.Tables("Stock_F").Rows(Y)("CodeInv").ToString _
                       & ", [NoInv] = '" & tDS.Tables("Stock_F").Rows(Y)("NoInv").ToString.Replace("'", "''") _
                       & "', [NoInvE] = '" & tDS.Tables("Stock_F").Rows(Y)("NoInvE").ToString.Replace("'", "''") _
                       & "', [Total] = " & tDS.Tables("Stock_F").Rows(Y)("Total").ToString _
                       & ", [SolNet] = " & tDS.Tables("Stock_F").Rows(Y)("SolNet").ToString _
                       & ", [SolH] = " & tDS.Tables("Stock_F").Rows(Y)("SolH").ToString _
                       & ", [SolOther] = " & tDS.Tables("Stock_F").Rows(Y)("SolOther").ToString _
                       & ", [SolD] = " & tDS.Tables("Stock_F").Rows(Y)("SolD").ToString _
                       & ", [SolPay] = " & tDS.Tables("Stock_F").Rows(Y)("SolPay").ToString _
                       & ", [SolRet] = " & tDS.Tables("Stock_F").Rows(Y)("SolRet").ToString _
                       & ", [MVAT] = " & tDS.Tables("Stock_F").Rows(Y)("MVAT").ToString _
                       & ", [Discount] = " & tDS.Tables("Stock_F").Rows(Y)("Discount").ToString _
                       & ", [Money] = '" & tDS.Tables("Stock_F").Rows(Y)("Money").ToString.Replace("'", "''") _
                       & "', [RMoney] = '" & tDS.Tables("Stock_F").Rows(Y)("RMoney").ToString.Replace("'", "''") _
                       & "', [SolM] = " & tDS.Tables("Stock_F").Rows(Y)("SolM").ToString _
                       & ", [NumCode] = " & FoFo _
                       & ", [Code] = '" & tDS.Tables("Stock_F").Rows(Y)("Code").ToString.Replace("'", "''") _
                       & "', [Name] = '" & tDS.Tables("Stock_F").Rows(Y)("Name").ToString.Replace("'", "''") _
                       & "', [Customer] = '" & tDS.Tables("Stock_F").Rows(Y)("Customer").ToString.Replace("'", "''") _
                       & "', [TSale] = '" & tDS.Tables("Stock_F").Rows(Y)("TSale").ToString.Replace("'", "''") _
                       & "', [TSaleE] = '" & tDS.Tables("Stock_F").Rows(Y)("TSaleE").ToString.Replace("'", "''") _
                       & "', [TPay] = '" & tDS.Tables("Stock_F").Rows(Y)("TPay").ToString.Replace("'", "''") _
                       & "', [TPayE] = '" & tDS.Tables("Stock_F").Rows(Y)("TPayE").ToString.Replace("'", "''") _
                       & "', [PayTime] = " & tDS.Tables("Stock_F").Rows(Y)("PayTime").ToString _
                       & ", [Note] = '" & tDS.Tables("Stock_F").Rows(Y)("Note").ToString.Replace("'", "''") _
                       & "', [SalesMan] = '" & tDS.Tables("Stock_F").Rows(Y)("SalesMan").ToString.Replace("'", "''") _
                       & "', [Audit] = " & Change_To_String(tDS.Tables("Stock_F").Rows(Y)("Audit").ToString) _
                       & ", [SP] = " & Change_To_String(tDS.Tables("Stock_F").Rows(Y)("SP").ToString) _
                       & ", [Send] = " & Change_To_String(tDS.Tables("Stock_F").Rows(Y)("Send").ToString) _
                       & ", [SSend] = '" & tDS.Tables("Stock_F").Rows(Y)("SSend").ToString.Replace("'", "''") _
                       & "', [SSendE] = '" & tDS.Tables("Stock_F").Rows(Y)("SSendE").ToString.Replace("'", "''") _
                       & "', [Pay] = '" & tDS.Tables("Stock_F").Rows(Y)("Pay").ToString.Replace("'", "''") _
                       & "', [PayE] = '" & tDS.Tables("Stock_F").Rows(Y)("PayE").ToString.Replace("'", "''") _
                       & "', [Payment] = " & tDS.Tables("Stock_F").Rows(Y)("Payment").ToString _
                       & ", [CPay] = " & tDS.Tables("Stock_F").Rows(Y)("CPay").ToString _
                       & ", [FPay] = '" & Format(CDate(tDS.Tables("Stock_F").Rows(Y)("FPay").ToString), S_Date) _
                       & "', [UserName] = '" & tDS.Tables("Stock_F").Rows(Y)("UserName").ToString.Replace("'", "''") _
                       & "', [LastDate] = '" & Format(CDate(tDS.Tables("Stock_F").Rows(Y)("LastDate").ToString), S_Date) _
                       & "'", " Where [Number] = " & NumRec)

            ' Stock_G rows are inserted with NumRec as [Number]. Their NumCode is looked up in the
            ' destination Stock_A by Code rather than copied.
            Case "Stock_G"
                ' Queries the destination Stock_A with this row's escaped Code and puts the result
                ' into the shared DS as table Stock_A.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & tDS.Tables("Stock_G").Rows(Y)("Code").ToString.Replace("'", "''") & "'", "Stock_A", DS)
                ' The first match's Number, or 0, becomes FoFo. For example, a row whose Code sits
                ' at Number 12 in the destination Stock_A is inserted with NumCode 12. FoFo is
                ' overwritten here as well.
                If DS.Tables("Stock_A").Rows.Count > 0 Then FoFo = DS.Tables("Stock_A").Rows(0).Item("Number").ToString Else FoFo = 0
                ' Clears DS's Stock_A table so that no rows from this lookup are left behind for
                ' the next call.
                DS.Tables("Stock_A").Clear()
                ' There are twenty-four columns and twenty-four values, and their order must
                ' match. Date1 and Date2 both go through CDate and S_Date, so both must be present
                ' in every source row. Gather is the only flag and goes through Change_To_String.
                ' Num, Discount, VAT, Qty, UPrice, Total, TVAT and SolRet are bare numbers.
                Data_Insert("Stock_G", _
                            "[Number], [Num], [Stock], [SGroup], [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", _
                             NumRec & ", " _
                            & tDS.Tables("Stock_G").Rows(Y)("Num").ToString & ", '" _
                            & tDS.Tables("Stock_G").Rows(Y)("Stock").ToString.Replace("'", "''") & "', '" _
                            & tDS.Tables("Stock_G").Rows(Y)("SGroup").ToString.Replace("'", "''") & "', " _
                            & FoFo & ", '" _
                            & tDS.Tables("Stock_G").Rows(Y)("Code").ToString.Replace("'", "''") & "', '" _
                            & tDS.Tables("Stock_G").Rows(Y)("Name").ToString.Replace("'", "''") & "', '" _
                            & tDS.Tables("Stock_G").Rows(Y)("Serial").ToString.Replace("'", "''") & "', '" _
                            & tDS.Tables("Stock_G").Rows(Y)("BarCode").ToString.Replace("'", "''") & "', '" _
                            & tDS.Tables("Stock_G").Rows(Y)("Note").ToString.Replace("'", "''") & "', '" _
                            & tDS.Tables("Stock_G").Rows(Y)("Mensure").ToString.Replace("'", "''") & "', '" _
                            & tDS.Tables("Stock_G").Rows(Y)("Color").ToString.Replace("'", "''") & "', '" _
                            & Format(CDate(tDS.Tables("Stock_G").Rows(Y)("Date1").ToString), S_Date) & "', '" _
                            & Format(CDate(tDS.Tables("Stock_G").Rows(Y)("Date2").ToString), S_Date) & "', '" _
                            & tDS.Tables("Stock_G").Rows(Y)("Type").ToString.Replace("'", "''") & "', '" _
                            & tDS.Tables("Stock_G").Rows(Y)("TypeE").ToString.Replace("'", "''") & "', " _
                            & tDS.Tables("Stock_G").Rows(Y)("Discount").ToString & ", " _
                            & tDS.Tables("Stock_G").Rows(Y)("VAT").ToString & ", " _
                            & tDS.Tables("Stock_G").Rows(Y)("Qty").ToString & ", " _
                            & tDS.Tables("Stock_G").Rows(Y)("UPrice").ToString & ", " _
                            & tDS.Tables("Stock_G").Rows(Y)("Total").ToString & ", " _
                            & tDS.Tables("Stock_G").Rows(Y)("TVAT").ToString & ", " _
                            & tDS.Tables("Stock_G").Rows(Y)("SolRet").ToString & ", " _
                            & Change_To_String(tDS.Tables("Stock_G").Rows(Y)("Gather").ToString))

            ' Stock_W uses a short update: Code, Name, Note and UserName as escaped text, plus
            ' LastDate through S_Date, matched on [Number] = NumRec. All other columns stay as
            ' they were.
            Case "Stock_W"
                Data_UpDate("Stock_W", _
                         "[Code] = '" & tDS.Tables("Stock_W").Rows(Y)("Code").ToString.Replace("'", "''") _
                       & "', [Name] = '" & tDS.Tables("Stock_W").Rows(Y)("Name").ToString.Replace("'", "''") _
                       & "', [Note] = '" & tDS.Tables("Stock_W").Rows(Y)("Note").ToString.Replace("'", "''") _
                       & "', [UserName] = '" & tDS.Tables("Stock_W").Rows(Y)("UserName").ToString.Replace("'", "''") _
                       & "', [LastDate] = '" & Format(CDate(tDS.Tables("Stock_W").Rows(Y)("LastDate").ToString), S_Date) _
                       & "'", " Where [Number] = " & NumRec)

            ' This case has the same shape as Stock_W but targets Stock_V, reading its source row
            ' from tDS.Tables("Stock_V"). An empty LastDate raises in CDate here too.
            Case "Stock_V"
                Data_UpDate("Stock_V", _
                         "[Code] = '" & tDS.Tables("Stock_V").Rows(Y)("Code").ToString.Replace("'", "''") _
                       & "', [Name] = '" & tDS.Tables("Stock_V").Rows(Y)("Name").ToString.Replace("'", "''") _
                       & "', [Note] = '" & tDS.Tables("Stock_V").Rows(Y)("Note").ToString.Replace("'", "''") _
                       & "', [UserName] = '" & tDS.Tables("Stock_V").Rows(Y)("UserName").ToString.Replace("'", "''") _
                       & "', [LastDate] = '" & Format(CDate(tDS.Tables("Stock_V").Rows(Y)("LastDate").ToString), S_Date) _
                       & "'", " Where [Number] = " & NumRec)

        End Select
    End Sub

End Class
