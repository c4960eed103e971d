' Copies one row of an in-memory DataSet table into a new record of the shared recordset TDataRc,
' so that a caller can move a whole table by calling Add_To_Temp once for each row index. The
' table name S does two jobs: it picks the DataTable inside DS, and it picks which hard-coded list
' of names to copy, with each name used for both the source column and the destination field.
' Before each call, DS must hold a table named S and TDataRc must be open on a destination whose
' fields carry those same names. Every value travels as text, and a field that fails to copy is
' skipped rather than reported.
Imports System.Security.Cryptography
Imports System.Resources
Imports MySql.Data.MySqlClient
Imports Microsoft.Win32
Imports System.Data.SqlClient

Partial Module Module5

    ''' <summary>
    ''' Builds one new record per call: AddNew opens it, the Case matching S fills it field by field
    ''' from DS.Tables(S).Rows(X), and Update saves it. X is a zero-based row index, valid from 0 to
    ''' Rows.Count - 1, so for a table of 10 rows the caller passes 0 through 9. Nothing is
    ''' returned, so the caller learns of trouble only if Update raises an error. For example, S =
    ''' "Stock_V" and X = 3 sets six fields from the fourth row of that table and then saves the
    ''' record.
    ''' </summary>
    Private Sub Add_To_Temp(ByVal X As Integer, ByVal S As String)
        ' Makes every statement up to the On Error GoTo 0 below best-effort. When one line fails,
        ' control moves on to the next line, and the field that line was setting keeps the new
        ' record's default. A column absent from the source row, a field absent from the
        ' destination, a row index out of range, and a value the destination field can't take all
        ' end the same way, with no message. If X is out of range, every assignment fails, and
        ' Update still runs on a record that holds no copied values.
        On Error Resume Next
        ' AddNew must come before any Fields assignment, because the assignments below write into
        ' the record it starts. It sits above the Select, so if S matches none of the Case labels,
        ' no field is set but the record begun here still goes on to Update. If AddNew itself
        ' fails, Resume Next lets the assignments run anyway, on whatever record TDataRc is on at
        ' that moment.
        TDataRc.AddNew()
        ' Chooses the list of names by table name. The string comparison follows the project's
        ' Option Compare setting, so under the default binary compare "acc_a" would match nothing.
        ' One literal serves both sides, so each name must exist, spelled alike, both as a column
        ' of DS.Tables(S) and as a field of TDataRc. A name changed on only one side is caught
        ' nowhere: its line fails, Resume Next skips it, and the destination field keeps its
        ' default.
        Select Case S
            ' ACC_A copies 52 columns, the most of any ACC_ case. The lookup DS.Tables(S).Rows(X)
            ' is repeated on every line instead of being held in a variable, so an invalid S or X
            ' makes each line fail on its own, and each failure is skipped on its own. Because the
            ' DataSet is searched by the same S that chose this Case, the source table must carry
            ' exactly this Case label as its name.
            Case "ACC_A"
                ' Each value is copied as the text that ToString gives for it, never in its
                ' original type. A DBNull column becomes an empty string, so a null in the source
                ' reaches the destination as empty text rather than as null. A destination field
                ' that won't accept empty text for its type raises an error at that line, and the
                ' line is skipped.
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("CodeR").Value = DS.Tables(S).Rows(X).Item("CodeR").ToString
                TDataRc.Fields("NameR").Value = DS.Tables(S).Rows(X).Item("NameR").ToString
                TDataRc.Fields("Mos").Value = DS.Tables(S).Rows(X).Item("Mos").ToString
                TDataRc.Fields("NoName").Value = DS.Tables(S).Rows(X).Item("NoName").ToString
                TDataRc.Fields("SNoName").Value = DS.Tables(S).Rows(X).Item("SNoName").ToString
                ' A plain name and its E-suffixed partner, such as SNoName and SNoNameE here or
                ' NoInv and NoInvE further down, are two separate columns copied by two separate
                ' lines. Nothing in this method keeps them consistent, so if one of the pair fails
                ' and is skipped, the other still lands in the new record.
                TDataRc.Fields("SNoNameE").Value = DS.Tables(S).Rows(X).Item("SNoNameE").ToString
                TDataRc.Fields("NameKh").Value = DS.Tables(S).Rows(X).Item("NameKh").ToString
                TDataRc.Fields("NameKhE").Value = DS.Tables(S).Rows(X).Item("NameKhE").ToString
                TDataRc.Fields("Maden").Value = DS.Tables(S).Rows(X).Item("Maden").ToString
                TDataRc.Fields("Daen").Value = DS.Tables(S).Rows(X).Item("Daen").ToString
                TDataRc.Fields("Sol").Value = DS.Tables(S).Rows(X).Item("Sol").ToString
                TDataRc.Fields("Bak").Value = DS.Tables(S).Rows(X).Item("Bak").ToString
                TDataRc.Fields("Rased").Value = DS.Tables(S).Rows(X).Item("Rased").ToString
                TDataRc.Fields("SRased").Value = DS.Tables(S).Rows(X).Item("SRased").ToString
                TDataRc.Fields("SRasedE").Value = DS.Tables(S).Rows(X).Item("SRasedE").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("Kind").Value = DS.Tables(S).Rows(X).Item("Kind").ToString
                TDataRc.Fields("KindE").Value = DS.Tables(S).Rows(X).Item("KindE").ToString
                TDataRc.Fields("KindR").Value = DS.Tables(S).Rows(X).Item("KindR").ToString
                ' Dates, like numbers, are turned into text in the format of the current culture,
                ' and the destination has to read that text back into its own field type. The
                ' result therefore depends on the regional settings of the machine running the
                ' copy. The same DateTime can come out as day-first text on one machine and
                ' month-first text on another, and a destination that reads it the other way gets
                ' a different date or an assignment that fails and is skipped.
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("Nationality").Value = DS.Tables(S).Rows(X).Item("Nationality").ToString
                TDataRc.Fields("Phone1").Value = DS.Tables(S).Rows(X).Item("Phone1").ToString
                TDataRc.Fields("Phone2").Value = DS.Tables(S).Rows(X).Item("Phone2").ToString
                TDataRc.Fields("Phone3").Value = DS.Tables(S).Rows(X).Item("Phone3").ToString
                TDataRc.Fields("Fax").Value = DS.Tables(S).Rows(X).Item("Fax").ToString
                TDataRc.Fields("Identity").Value = DS.Tables(S).Rows(X).Item("Identity").ToString
                TDataRc.Fields("EMail").Value = DS.Tables(S).Rows(X).Item("EMail").ToString
                TDataRc.Fields("Web").Value = DS.Tables(S).Rows(X).Item("Web").ToString
                TDataRc.Fields("Addr1").Value = DS.Tables(S).Rows(X).Item("Addr1").ToString
                TDataRc.Fields("Addr2").Value = DS.Tables(S).Rows(X).Item("Addr2").ToString
                TDataRc.Fields("Addr3").Value = DS.Tables(S).Rows(X).Item("Addr3").ToString
                TDataRc.Fields("Addr4").Value = DS.Tables(S).Rows(X).Item("Addr4").ToString
                TDataRc.Fields("Addr5").Value = DS.Tables(S).Rows(X).Item("Addr5").ToString
                TDataRc.Fields("Addr6").Value = DS.Tables(S).Rows(X).Item("Addr6").ToString
                TDataRc.Fields("TSale").Value = DS.Tables(S).Rows(X).Item("TSale").ToString
                TDataRc.Fields("TSaleE").Value = DS.Tables(S).Rows(X).Item("TSaleE").ToString
                ' Numeric columns such as Discount also travel as text. A value of 12.5 becomes
                ' "12.5" under a culture that uses a point as the decimal separator and "12,5"
                ' under one that uses a comma, and the destination field has to read it back under
                ' the same convention.
                TDataRc.Fields("Discount").Value = DS.Tables(S).Rows(X).Item("Discount").ToString
                TDataRc.Fields("Gift").Value = DS.Tables(S).Rows(X).Item("Gift").ToString
                TDataRc.Fields("TPay").Value = DS.Tables(S).Rows(X).Item("TPay").ToString
                TDataRc.Fields("TPayE").Value = DS.Tables(S).Rows(X).Item("TPayE").ToString
                TDataRc.Fields("Day").Value = DS.Tables(S).Rows(X).Item("Day").ToString
                TDataRc.Fields("PayPer").Value = DS.Tables(S).Rows(X).Item("PayPer").ToString
                TDataRc.Fields("SP").Value = DS.Tables(S).Rows(X).Item("SP").ToString
                TDataRc.Fields("Tools").Value = DS.Tables(S).Rows(X).Item("Tools").ToString
                TDataRc.Fields("SSelect").Value = DS.Tables(S).Rows(X).Item("SSelect").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                ' LastDate and UserName are copied from the source row like any other column, so
                ' the new record keeps the values the source held; this method stamps no new user
                ' name or time onto the copy.
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString
            ' ACC_B starts with the same nine names as ACC_A, Number through SNoNameE and in the
            ' same order, then goes its own way. FRased and Allow appear in no other Case of this
            ' method, so those two lines are the only place where either is carried across.
            Case "ACC_B"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("CodeR").Value = DS.Tables(S).Rows(X).Item("CodeR").ToString
                TDataRc.Fields("NameR").Value = DS.Tables(S).Rows(X).Item("NameR").ToString
                TDataRc.Fields("Mos").Value = DS.Tables(S).Rows(X).Item("Mos").ToString
                TDataRc.Fields("NoName").Value = DS.Tables(S).Rows(X).Item("NoName").ToString
                TDataRc.Fields("SNoName").Value = DS.Tables(S).Rows(X).Item("SNoName").ToString
                TDataRc.Fields("SNoNameE").Value = DS.Tables(S).Rows(X).Item("SNoNameE").ToString
                TDataRc.Fields("Maden").Value = DS.Tables(S).Rows(X).Item("Maden").ToString
                TDataRc.Fields("Daen").Value = DS.Tables(S).Rows(X).Item("Daen").ToString
                TDataRc.Fields("Rased").Value = DS.Tables(S).Rows(X).Item("Rased").ToString
                TDataRc.Fields("SRased").Value = DS.Tables(S).Rows(X).Item("SRased").ToString
                TDataRc.Fields("SRasedE").Value = DS.Tables(S).Rows(X).Item("SRasedE").ToString
                TDataRc.Fields("FRased").Value = DS.Tables(S).Rows(X).Item("FRased").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("KindR").Value = DS.Tables(S).Rows(X).Item("KindR").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("Nationality").Value = DS.Tables(S).Rows(X).Item("Nationality").ToString
                TDataRc.Fields("Phone1").Value = DS.Tables(S).Rows(X).Item("Phone1").ToString
                TDataRc.Fields("Phone2").Value = DS.Tables(S).Rows(X).Item("Phone2").ToString
                TDataRc.Fields("Phone3").Value = DS.Tables(S).Rows(X).Item("Phone3").ToString
                TDataRc.Fields("Fax").Value = DS.Tables(S).Rows(X).Item("Fax").ToString
                TDataRc.Fields("Identity").Value = DS.Tables(S).Rows(X).Item("Identity").ToString
                TDataRc.Fields("Addr1").Value = DS.Tables(S).Rows(X).Item("Addr1").ToString
                TDataRc.Fields("Addr2").Value = DS.Tables(S).Rows(X).Item("Addr2").ToString
                TDataRc.Fields("Addr3").Value = DS.Tables(S).Rows(X).Item("Addr3").ToString
                TDataRc.Fields("Addr4").Value = DS.Tables(S).Rows(X).Item("Addr4").ToString
                TDataRc.Fields("Addr5").Value = DS.Tables(S).Rows(X).Item("Addr5").ToString
                TDataRc.Fields("Addr6").Value = DS.Tables(S).Rows(X).Item("Addr6").ToString
                TDataRc.Fields("Allow").Value = DS.Tables(S).Rows(X).Item("Allow").ToString
                TDataRc.Fields("SP").Value = DS.Tables(S).Rows(X).Item("SP").ToString
                TDataRc.Fields("SSelect").Value = DS.Tables(S).Rows(X).Item("SSelect").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString
            ' ACC_D copies 26 columns, and the order of the lines within a Case has no effect on
            ' the result. Fields are matched by name, and nothing is saved until Update runs after
            ' all of them. A new column can therefore be added anywhere in the list, as long as
            ' its name exists on both sides.
            Case "ACC_D"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
                TDataRc.Fields("NumB").Value = DS.Tables(S).Rows(X).Item("NumB").ToString
                TDataRc.Fields("NumRec").Value = DS.Tables(S).Rows(X).Item("NumRec").ToString
                TDataRc.Fields("NumInv").Value = DS.Tables(S).Rows(X).Item("NumInv").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("NoInv").Value = DS.Tables(S).Rows(X).Item("NoInv").ToString
                TDataRc.Fields("NoInvE").Value = DS.Tables(S).Rows(X).Item("NoInvE").ToString
                TDataRc.Fields("Maden").Value = DS.Tables(S).Rows(X).Item("Maden").ToString
                TDataRc.Fields("Daen").Value = DS.Tables(S).Rows(X).Item("Daen").ToString
                TDataRc.Fields("Betwen").Value = DS.Tables(S).Rows(X).Item("Betwen").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("SolM").Value = DS.Tables(S).Rows(X).Item("SolM").ToString
                TDataRc.Fields("NumCodeD").Value = DS.Tables(S).Rows(X).Item("NumCodeD").ToString
                TDataRc.Fields("CodeD").Value = DS.Tables(S).Rows(X).Item("CodeD").ToString
                TDataRc.Fields("NameD").Value = DS.Tables(S).Rows(X).Item("NameD").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("Abeer").Value = DS.Tables(S).Rows(X).Item("Abeer").ToString
                TDataRc.Fields("SP").Value = DS.Tables(S).Rows(X).Item("SP").ToString
                TDataRc.Fields("Audit").Value = DS.Tables(S).Rows(X).Item("Audit").ToString
                TDataRc.Fields("Send").Value = DS.Tables(S).Rows(X).Item("Send").ToString
                TDataRc.Fields("SSend").Value = DS.Tables(S).Rows(X).Item("SSend").ToString
                TDataRc.Fields("SSendE").Value = DS.Tables(S).Rows(X).Item("SSendE").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString
            ' Unlike ACC_A, ACC_B and ACC_D, the ACC_E list sets neither UserName nor LastDate. If
            ' the destination has those fields, they keep whatever default the new record gives
            ' them.
            Case "ACC_E"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Num").Value = DS.Tables(S).Rows(X).Item("Num").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("SolM").Value = DS.Tables(S).Rows(X).Item("SolM").ToString
                TDataRc.Fields("NumCode").Value = DS.Tables(S).Rows(X).Item("NumCode").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("Maden").Value = DS.Tables(S).Rows(X).Item("Maden").ToString
                TDataRc.Fields("Daen").Value = DS.Tables(S).Rows(X).Item("Daen").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("Abeer").Value = DS.Tables(S).Rows(X).Item("Abeer").ToString
                TDataRc.Fields("SNumInv").Value = DS.Tables(S).Rows(X).Item("SNumInv").ToString
                TDataRc.Fields("NumInv").Value = DS.Tables(S).Rows(X).Item("NumInv").ToString
                TDataRc.Fields("SNumDoc").Value = DS.Tables(S).Rows(X).Item("SNumDoc").ToString
                TDataRc.Fields("NumDoc").Value = DS.Tables(S).Rows(X).Item("NumDoc").ToString
                TDataRc.Fields("Type").Value = DS.Tables(S).Rows(X).Item("Type").ToString
                TDataRc.Fields("NCustomer").Value = DS.Tables(S).Rows(X).Item("NCustomer").ToString
                TDataRc.Fields("CCode").Value = DS.Tables(S).Rows(X).Item("CCode").ToString
                TDataRc.Fields("Customer").Value = DS.Tables(S).Rows(X).Item("Customer").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
            ' ACC_K copies 49 columns. Its repeated groups, NumRec1 to NumRec5 and the NumCode,
            ' Code and Name triple numbered 1 to 3, are written out one per line instead of
            ' looped. Every name can therefore be found by a text search, but a new member of a
            ' group has to be added by hand in this Case and in the tables on both sides.
            Case "ACC_K"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("NumB").Value = DS.Tables(S).Rows(X).Item("NumB").ToString
                TDataRc.Fields("NumDoc").Value = DS.Tables(S).Rows(X).Item("NumDoc").ToString
                TDataRc.Fields("Type").Value = DS.Tables(S).Rows(X).Item("Type").ToString
                TDataRc.Fields("NoInv").Value = DS.Tables(S).Rows(X).Item("NoInv").ToString
                TDataRc.Fields("NoInvE").Value = DS.Tables(S).Rows(X).Item("NoInvE").ToString
                TDataRc.Fields("FDate").Value = DS.Tables(S).Rows(X).Item("FDate").ToString
                TDataRc.Fields("TDate").Value = DS.Tables(S).Rows(X).Item("TDate").ToString
                TDataRc.Fields("PDate").Value = DS.Tables(S).Rows(X).Item("PDate").ToString
                TDataRc.Fields("RDate").Value = DS.Tables(S).Rows(X).Item("RDate").ToString
                TDataRc.Fields("EnDate").Value = DS.Tables(S).Rows(X).Item("EnDate").ToString
                TDataRc.Fields("EmDate").Value = DS.Tables(S).Rows(X).Item("EmDate").ToString
                TDataRc.Fields("NumRec1").Value = DS.Tables(S).Rows(X).Item("NumRec1").ToString
                TDataRc.Fields("NumRec2").Value = DS.Tables(S).Rows(X).Item("NumRec2").ToString
                TDataRc.Fields("NumRec3").Value = DS.Tables(S).Rows(X).Item("NumRec3").ToString
                TDataRc.Fields("NumRec4").Value = DS.Tables(S).Rows(X).Item("NumRec4").ToString
                TDataRc.Fields("NumRec5").Value = DS.Tables(S).Rows(X).Item("NumRec5").ToString
                TDataRc.Fields("Part1").Value = DS.Tables(S).Rows(X).Item("Part1").ToString
                TDataRc.Fields("Amount").Value = DS.Tables(S).Rows(X).Item("Amount").ToString
                TDataRc.Fields("SolPay").Value = DS.Tables(S).Rows(X).Item("SolPay").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("SolM").Value = DS.Tables(S).Rows(X).Item("SolM").ToString
                TDataRc.Fields("NumCode1").Value = DS.Tables(S).Rows(X).Item("NumCode1").ToString
                TDataRc.Fields("Code1").Value = DS.Tables(S).Rows(X).Item("Code1").ToString
                TDataRc.Fields("Name1").Value = DS.Tables(S).Rows(X).Item("Name1").ToString
                TDataRc.Fields("NumCode2").Value = DS.Tables(S).Rows(X).Item("NumCode2").ToString
                TDataRc.Fields("Code2").Value = DS.Tables(S).Rows(X).Item("Code2").ToString
                TDataRc.Fields("Name2").Value = DS.Tables(S).Rows(X).Item("Name2").ToString
                TDataRc.Fields("NumCode3").Value = DS.Tables(S).Rows(X).Item("NumCode3").ToString
                TDataRc.Fields("Code3").Value = DS.Tables(S).Rows(X).Item("Code3").ToString
                TDataRc.Fields("Name3").Value = DS.Tables(S).Rows(X).Item("Name3").ToString
                TDataRc.Fields("NCustomer").Value = DS.Tables(S).Rows(X).Item("NCustomer").ToString
                TDataRc.Fields("CCode").Value = DS.Tables(S).Rows(X).Item("CCode").ToString
                TDataRc.Fields("Customer").Value = DS.Tables(S).Rows(X).Item("Customer").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("TypeInv").Value = DS.Tables(S).Rows(X).Item("TypeInv").ToString
                TDataRc.Fields("NumInv").Value = DS.Tables(S).Rows(X).Item("NumInv").ToString
                TDataRc.Fields("SNumInv").Value = DS.Tables(S).Rows(X).Item("SNumInv").ToString
                TDataRc.Fields("Audit").Value = DS.Tables(S).Rows(X).Item("Audit").ToString
                TDataRc.Fields("SP").Value = DS.Tables(S).Rows(X).Item("SP").ToString
                TDataRc.Fields("Send").Value = DS.Tables(S).Rows(X).Item("Send").ToString
                TDataRc.Fields("SSend").Value = DS.Tables(S).Rows(X).Item("SSend").ToString
                TDataRc.Fields("SSendE").Value = DS.Tables(S).Rows(X).Item("SSendE").ToString
                TDataRc.Fields("SPay").Value = DS.Tables(S).Rows(X).Item("SPay").ToString
                TDataRc.Fields("SPayE").Value = DS.Tables(S).Rows(X).Item("SPayE").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString
                ' SAmount comes after LastDate, out of step with the other fields. Its position
                ' makes no difference, since fields are matched by name and the record is saved
                ' only once, at Update.
                TDataRc.Fields("SAmount").Value = DS.Tables(S).Rows(X).Item("SAmount").ToString
            ' ACC_S copies 27 columns. Its closing run, Audit, SP, Send, SSend, SSendE, UserName
            ' and LastDate, appears in the same order in Stock_L, so the destinations of both
            ' tables need all of those fields for the run to copy in full.
            Case "ACC_S"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
                TDataRc.Fields("NumB").Value = DS.Tables(S).Rows(X).Item("NumB").ToString
                TDataRc.Fields("NumInv").Value = DS.Tables(S).Rows(X).Item("NumInv").ToString
                TDataRc.Fields("NumRec").Value = DS.Tables(S).Rows(X).Item("NumRec").ToString
                TDataRc.Fields("CodeInv").Value = DS.Tables(S).Rows(X).Item("CodeInv").ToString
                TDataRc.Fields("NoInv").Value = DS.Tables(S).Rows(X).Item("NoInv").ToString
                TDataRc.Fields("NoInvE").Value = DS.Tables(S).Rows(X).Item("NoInvE").ToString
                TDataRc.Fields("Total").Value = DS.Tables(S).Rows(X).Item("Total").ToString
                TDataRc.Fields("NDoc").Value = DS.Tables(S).Rows(X).Item("NDoc").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("SolM").Value = DS.Tables(S).Rows(X).Item("SolM").ToString
                TDataRc.Fields("NumCode1").Value = DS.Tables(S).Rows(X).Item("NumCode1").ToString
                TDataRc.Fields("Code1").Value = DS.Tables(S).Rows(X).Item("Code1").ToString
                TDataRc.Fields("Name1").Value = DS.Tables(S).Rows(X).Item("Name1").ToString
                TDataRc.Fields("NumCode2").Value = DS.Tables(S).Rows(X).Item("NumCode2").ToString
                TDataRc.Fields("Code2").Value = DS.Tables(S).Rows(X).Item("Code2").ToString
                TDataRc.Fields("Name2").Value = DS.Tables(S).Rows(X).Item("Name2").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("Audit").Value = DS.Tables(S).Rows(X).Item("Audit").ToString
                TDataRc.Fields("SP").Value = DS.Tables(S).Rows(X).Item("SP").ToString
                TDataRc.Fields("Send").Value = DS.Tables(S).Rows(X).Item("Send").ToString
                TDataRc.Fields("SSend").Value = DS.Tables(S).Rows(X).Item("SSend").ToString
                TDataRc.Fields("SSendE").Value = DS.Tables(S).Rows(X).Item("SSendE").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString
            ' ACC_T copies only six fields and, like Stock_I and Stock_M, carries no UserName or
            ' LastDate, so those destination fields, if present, stay at their defaults.
            Case "ACC_T"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Num").Value = DS.Tables(S).Rows(X).Item("Num").ToString
                TDataRc.Fields("NumK").Value = DS.Tables(S).Rows(X).Item("NumK").ToString
                TDataRc.Fields("NumDoc").Value = DS.Tables(S).Rows(X).Item("NumDoc").ToString
                TDataRc.Fields("Amount").Value = DS.Tables(S).Rows(X).Item("Amount").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
            ' ACC_X and ACC_Z each copy four fields: Number, one other column (Note here, Ras in
            ' ACC_Z), and the UserName and LastDate pair.
            Case "ACC_X"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString
            ' ACC_Y copies nine fields in three groups: Number, the Money, RMoney and PMoney
            ' group, the SolM, SolN and SolO group, and the UserName and LastDate pair. The money
            ' values pass through ToString like everything else, so their decimal separator
            ' follows the current culture.
            Case "ACC_Y"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("PMoney").Value = DS.Tables(S).Rows(X).Item("PMoney").ToString
                TDataRc.Fields("SolM").Value = DS.Tables(S).Rows(X).Item("SolM").ToString
                TDataRc.Fields("SolN").Value = DS.Tables(S).Rows(X).Item("SolN").ToString
                TDataRc.Fields("SolO").Value = DS.Tables(S).Rows(X).Item("SolO").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString
            ' If the source table has no Ras column, that one line fails and is skipped, and the
            ' record is still saved with Number, UserName and LastDate set.
            Case "ACC_Z"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Ras").Value = DS.Tables(S).Rows(X).Item("Ras").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString
            ' Constants copies Number, then 40 Check columns through a loop, then 56 named
            ' columns, 97 fields in all. The loop works here because the names run without a break
            ' from Check0 to Check39. The Code, Name and NumCode groups below are also numbered, 1
            ' to 14, but are still listed one by one.
            Case "Constants"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                ' CStr gives the number with no leading space, so I = 0 builds "Check0" and I = 39
                ' builds "Check39", 40 names in all; unlike the Str-based loops further down, no
                ' Trim is needed. The range must match the tables exactly: a Check40 column would
                ' be left behind, and a Check39 absent from either side would only cause one
                ' skipped error.
                For I As Integer = 0 To 39
                    ' An error on one pass, such as a Check column absent from the source, resumes
                    ' at the statement after the failing one, which is the Next. The loop
                    ' therefore carries on with the following index instead of stopping, and only
                    ' that one Check field is left at its default.
                    TDataRc.Fields("Check" & CStr(I)).Value = DS.Tables(S).Rows(X).Item("Check" & CStr(I)).ToString
                Next
                ' After the loop, Stock, SGroup, Kind and Money are read from the same row X. An
                ' error during the loop does not change X or S, so these lines are unaffected by
                ' any Check failure above.
                TDataRc.Fields("Stock").Value = DS.Tables(S).Rows(X).Item("Stock").ToString
                TDataRc.Fields("SGroup").Value = DS.Tables(S).Rows(X).Item("SGroup").ToString
                TDataRc.Fields("Kind").Value = DS.Tables(S).Rows(X).Item("Kind").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("SalePrice").Value = DS.Tables(S).Rows(X).Item("SalePrice").ToString
                TDataRc.Fields("SalePriceE").Value = DS.Tables(S).Rows(X).Item("SalePriceE").ToString
                TDataRc.Fields("PurPrice").Value = DS.Tables(S).Rows(X).Item("PurPrice").ToString
                TDataRc.Fields("PurPriceE").Value = DS.Tables(S).Rows(X).Item("PurPriceE").ToString
                TDataRc.Fields("Code1").Value = DS.Tables(S).Rows(X).Item("Code1").ToString
                TDataRc.Fields("Name1").Value = DS.Tables(S).Rows(X).Item("Name1").ToString
                TDataRc.Fields("Code2").Value = DS.Tables(S).Rows(X).Item("Code2").ToString
                TDataRc.Fields("Name2").Value = DS.Tables(S).Rows(X).Item("Name2").ToString
                TDataRc.Fields("Code3").Value = DS.Tables(S).Rows(X).Item("Code3").ToString
                TDataRc.Fields("Name3").Value = DS.Tables(S).Rows(X).Item("Name3").ToString
                TDataRc.Fields("Code4").Value = DS.Tables(S).Rows(X).Item("Code4").ToString
                TDataRc.Fields("Name4").Value = DS.Tables(S).Rows(X).Item("Name4").ToString
                TDataRc.Fields("Code5").Value = DS.Tables(S).Rows(X).Item("Code5").ToString
                TDataRc.Fields("Name5").Value = DS.Tables(S).Rows(X).Item("Name5").ToString
                TDataRc.Fields("Code6").Value = DS.Tables(S).Rows(X).Item("Code6").ToString
                TDataRc.Fields("Name6").Value = DS.Tables(S).Rows(X).Item("Name6").ToString
                TDataRc.Fields("Code7").Value = DS.Tables(S).Rows(X).Item("Code7").ToString
                TDataRc.Fields("Name7").Value = DS.Tables(S).Rows(X).Item("Name7").ToString
                TDataRc.Fields("Code8").Value = DS.Tables(S).Rows(X).Item("Code8").ToString
                TDataRc.Fields("Name8").Value = DS.Tables(S).Rows(X).Item("Name8").ToString
                TDataRc.Fields("Code9").Value = DS.Tables(S).Rows(X).Item("Code9").ToString
                TDataRc.Fields("Name9").Value = DS.Tables(S).Rows(X).Item("Name9").ToString
                TDataRc.Fields("Code10").Value = DS.Tables(S).Rows(X).Item("Code10").ToString
                TDataRc.Fields("Name10").Value = DS.Tables(S).Rows(X).Item("Name10").ToString
                TDataRc.Fields("Code11").Value = DS.Tables(S).Rows(X).Item("Code11").ToString
                TDataRc.Fields("Name11").Value = DS.Tables(S).Rows(X).Item("Name11").ToString
                TDataRc.Fields("Code12").Value = DS.Tables(S).Rows(X).Item("Code12").ToString
                TDataRc.Fields("Name12").Value = DS.Tables(S).Rows(X).Item("Name12").ToString
                TDataRc.Fields("Code13").Value = DS.Tables(S).Rows(X).Item("Code13").ToString
                TDataRc.Fields("Name13").Value = DS.Tables(S).Rows(X).Item("Name13").ToString
                TDataRc.Fields("Code14").Value = DS.Tables(S).Rows(X).Item("Code14").ToString
                TDataRc.Fields("Name14").Value = DS.Tables(S).Rows(X).Item("Name14").ToString
                TDataRc.Fields("NumCode1").Value = DS.Tables(S).Rows(X).Item("NumCode1").ToString
                TDataRc.Fields("NumCode2").Value = DS.Tables(S).Rows(X).Item("NumCode2").ToString
                TDataRc.Fields("NumCode3").Value = DS.Tables(S).Rows(X).Item("NumCode3").ToString
                TDataRc.Fields("NumCode4").Value = DS.Tables(S).Rows(X).Item("NumCode4").ToString
                TDataRc.Fields("NumCode5").Value = DS.Tables(S).Rows(X).Item("NumCode5").ToString
                TDataRc.Fields("NumCode6").Value = DS.Tables(S).Rows(X).Item("NumCode6").ToString
                TDataRc.Fields("NumCode7").Value = DS.Tables(S).Rows(X).Item("NumCode7").ToString
                TDataRc.Fields("NumCode8").Value = DS.Tables(S).Rows(X).Item("NumCode8").ToString
                TDataRc.Fields("NumCode9").Value = DS.Tables(S).Rows(X).Item("NumCode9").ToString
                TDataRc.Fields("NumCode10").Value = DS.Tables(S).Rows(X).Item("NumCode10").ToString
                TDataRc.Fields("NumCode11").Value = DS.Tables(S).Rows(X).Item("NumCode11").ToString
                TDataRc.Fields("NumCode12").Value = DS.Tables(S).Rows(X).Item("NumCode12").ToString
                TDataRc.Fields("NumCode13").Value = DS.Tables(S).Rows(X).Item("NumCode13").ToString
                TDataRc.Fields("NumCode14").Value = DS.Tables(S).Rows(X).Item("NumCode14").ToString
                ' In Constants, UserName sits before the Title fields and Digits rather than at
                ' the end, and this Case copies no LastDate at all. Any LastDate field in the
                ' destination keeps its default.
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("Title1").Value = DS.Tables(S).Rows(X).Item("Title1").ToString
                TDataRc.Fields("Title2").Value = DS.Tables(S).Rows(X).Item("Title2").ToString
                TDataRc.Fields("Title3").Value = DS.Tables(S).Rows(X).Item("Title3").ToString
                TDataRc.Fields("Digits").Value = DS.Tables(S).Rows(X).Item("Digits").ToString
                TDataRc.Fields("SDataBase").Value = DS.Tables(S).Rows(X).Item("SDataBase").ToString
            ' Emp_A copies 18 columns. Hour1, Hour2, Times and Hours also appear in Emp_S, but
            ' each Case reads only DS.Tables(S) for its own S, so columns of the same name in
            ' different tables never mix within one call.
            Case "Emp_A"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
                TDataRc.Fields("Hour1").Value = DS.Tables(S).Rows(X).Item("Hour1").ToString
                TDataRc.Fields("Hour2").Value = DS.Tables(S).Rows(X).Item("Hour2").ToString
                TDataRc.Fields("Times").Value = DS.Tables(S).Rows(X).Item("Times").ToString
                TDataRc.Fields("Hours").Value = DS.Tables(S).Rows(X).Item("Hours").ToString
                TDataRc.Fields("Times1").Value = DS.Tables(S).Rows(X).Item("Times1").ToString
                TDataRc.Fields("Hours1").Value = DS.Tables(S).Rows(X).Item("Hours1").ToString
                TDataRc.Fields("Times2").Value = DS.Tables(S).Rows(X).Item("Times2").ToString
                TDataRc.Fields("Hours2").Value = DS.Tables(S).Rows(X).Item("Hours2").ToString
                TDataRc.Fields("Shift").Value = DS.Tables(S).Rows(X).Item("Shift").ToString
                TDataRc.Fields("NCustomer").Value = DS.Tables(S).Rows(X).Item("NCustomer").ToString
                TDataRc.Fields("CCode").Value = DS.Tables(S).Rows(X).Item("CCode").ToString
                TDataRc.Fields("Customer").Value = DS.Tables(S).Rows(X).Item("Customer").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("Audit").Value = DS.Tables(S).Rows(X).Item("Audit").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString
            ' Emp_B copies 23 columns. Its NumCode, Code and Name triple, numbered 1 to 3, is
            ' written out line by line as in ACC_K, and it ends with the usual UserName and
            ' LastDate pair.
            Case "Emp_B"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
                TDataRc.Fields("NumRec1").Value = DS.Tables(S).Rows(X).Item("NumRec1").ToString
                TDataRc.Fields("NumRec2").Value = DS.Tables(S).Rows(X).Item("NumRec2").ToString
                TDataRc.Fields("NoInv").Value = DS.Tables(S).Rows(X).Item("NoInv").ToString
                TDataRc.Fields("SQty").Value = DS.Tables(S).Rows(X).Item("SQty").ToString
                TDataRc.Fields("SMonth").Value = DS.Tables(S).Rows(X).Item("SMonth").ToString
                TDataRc.Fields("SWeek").Value = DS.Tables(S).Rows(X).Item("SWeek").ToString
                TDataRc.Fields("SYear").Value = DS.Tables(S).Rows(X).Item("SYear").ToString
                TDataRc.Fields("SSum").Value = DS.Tables(S).Rows(X).Item("SSum").ToString
                TDataRc.Fields("SPaid").Value = DS.Tables(S).Rows(X).Item("SPaid").ToString
                TDataRc.Fields("NumCode1").Value = DS.Tables(S).Rows(X).Item("NumCode1").ToString
                TDataRc.Fields("Code1").Value = DS.Tables(S).Rows(X).Item("Code1").ToString
                TDataRc.Fields("Name1").Value = DS.Tables(S).Rows(X).Item("Name1").ToString
                TDataRc.Fields("NumCode2").Value = DS.Tables(S).Rows(X).Item("NumCode2").ToString
                TDataRc.Fields("Code2").Value = DS.Tables(S).Rows(X).Item("Code2").ToString
                TDataRc.Fields("Name2").Value = DS.Tables(S).Rows(X).Item("Name2").ToString
                TDataRc.Fields("NumCode3").Value = DS.Tables(S).Rows(X).Item("NumCode3").ToString
                TDataRc.Fields("Code3").Value = DS.Tables(S).Rows(X).Item("Code3").ToString
                TDataRc.Fields("Name3").Value = DS.Tables(S).Rows(X).Item("Name3").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString
            ' Emp_C copies 16 columns and ends at Note, setting no UserName or LastDate. Rased1
            ' and Rased2 share their names with Stock_A and Stock_B, but here they are read from
            ' the Emp_C table only.
            Case "Emp_C"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("NumP").Value = DS.Tables(S).Rows(X).Item("NumP").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("SolM").Value = DS.Tables(S).Rows(X).Item("SolM").ToString
                TDataRc.Fields("NCustomer").Value = DS.Tables(S).Rows(X).Item("NCustomer").ToString
                TDataRc.Fields("CCode").Value = DS.Tables(S).Rows(X).Item("CCode").ToString
                TDataRc.Fields("Customer").Value = DS.Tables(S).Rows(X).Item("Customer").ToString
                TDataRc.Fields("SRate").Value = DS.Tables(S).Rows(X).Item("SRate").ToString
                TDataRc.Fields("SHour").Value = DS.Tables(S).Rows(X).Item("SHour").ToString
                TDataRc.Fields("SPaid").Value = DS.Tables(S).Rows(X).Item("SPaid").ToString
                TDataRc.Fields("Wages").Value = DS.Tables(S).Rows(X).Item("Wages").ToString
                TDataRc.Fields("Extra").Value = DS.Tables(S).Rows(X).Item("Extra").ToString
                TDataRc.Fields("Rased1").Value = DS.Tables(S).Rows(X).Item("Rased1").ToString
                TDataRc.Fields("Rased2").Value = DS.Tables(S).Rows(X).Item("Rased2").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
            ' Emp_S copies 11 fields, including Rate1 and Rate2, which no other Case copies; like
            ' all the rest, they are sent as culture-formatted text.
            Case "Emp_S"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Shift").Value = DS.Tables(S).Rows(X).Item("Shift").ToString
                TDataRc.Fields("Hour1").Value = DS.Tables(S).Rows(X).Item("Hour1").ToString
                TDataRc.Fields("Hour2").Value = DS.Tables(S).Rows(X).Item("Hour2").ToString
                TDataRc.Fields("Times").Value = DS.Tables(S).Rows(X).Item("Times").ToString
                TDataRc.Fields("Hours").Value = DS.Tables(S).Rows(X).Item("Hours").ToString
                TDataRc.Fields("Rate1").Value = DS.Tables(S).Rows(X).Item("Rate1").ToString
                TDataRc.Fields("Rate2").Value = DS.Tables(S).Rows(X).Item("Rate2").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString
            ' Emp_Users copies Number and then 100 columns named U1 to U100 through the loop
            ' below, 101 fields in all.
            Case "Emp_Users"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                ' Str puts a leading space before a positive number, so Str(7) is " 7", and Trim
                ' removes that space to give "U7". Without the Trim the name would be "U 7", which
                ' matches no column, and under Resume Next all 100 assignments would fail with no
                ' message. The loop starts at 1, so no U0 is read or written.
                For I As Integer = 1 To 100
                    TDataRc.Fields("U" & Trim(Str(I))).Value = DS.Tables(S).Rows(X).Item("U" & Trim(Str(I))).ToString
                Next
            ' Employee copies 32 columns, using NameA and NameE where most other Cases use Name.
            ' Text01 to Text10 carry a leading zero, so they are listed by hand. A loop built with
            ' Str or CStr would produce "Text1", not "Text01".
            Case "Employee"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Mos").Value = DS.Tables(S).Rows(X).Item("Mos").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("NameA").Value = DS.Tables(S).Rows(X).Item("NameA").ToString
                TDataRc.Fields("NameE").Value = DS.Tables(S).Rows(X).Item("NameE").ToString
                TDataRc.Fields("Salary").Value = DS.Tables(S).Rows(X).Item("Salary").ToString
                TDataRc.Fields("JobType").Value = DS.Tables(S).Rows(X).Item("JobType").ToString
                TDataRc.Fields("Nationality").Value = DS.Tables(S).Rows(X).Item("Nationality").ToString
                TDataRc.Fields("PassportNo").Value = DS.Tables(S).Rows(X).Item("PassportNo").ToString
                TDataRc.Fields("IDNumber").Value = DS.Tables(S).Rows(X).Item("IDNumber").ToString
                TDataRc.Fields("ResidentFileNo").Value = DS.Tables(S).Rows(X).Item("ResidentFileNo").ToString
                TDataRc.Fields("JoiningDate").Value = DS.Tables(S).Rows(X).Item("JoiningDate").ToString
                TDataRc.Fields("LeavingDate").Value = DS.Tables(S).Rows(X).Item("LeavingDate").ToString
                TDataRc.Fields("PassportIssueDate").Value = DS.Tables(S).Rows(X).Item("PassportIssueDate").ToString
                TDataRc.Fields("PassportExpiryDate").Value = DS.Tables(S).Rows(X).Item("PassportExpiryDate").ToString
                TDataRc.Fields("ResidentIssueDate").Value = DS.Tables(S).Rows(X).Item("ResidentIssueDate").ToString
                TDataRc.Fields("ResidentExpiryDate").Value = DS.Tables(S).Rows(X).Item("ResidentExpiryDate").ToString
                TDataRc.Fields("IDIssueDate").Value = DS.Tables(S).Rows(X).Item("IDIssueDate").ToString
                TDataRc.Fields("IDExpiryDate").Value = DS.Tables(S).Rows(X).Item("IDExpiryDate").ToString
                TDataRc.Fields("Notes").Value = DS.Tables(S).Rows(X).Item("Notes").ToString
                TDataRc.Fields("Text01").Value = DS.Tables(S).Rows(X).Item("Text01").ToString
                TDataRc.Fields("Text02").Value = DS.Tables(S).Rows(X).Item("Text02").ToString
                TDataRc.Fields("Text03").Value = DS.Tables(S).Rows(X).Item("Text03").ToString
                TDataRc.Fields("Text04").Value = DS.Tables(S).Rows(X).Item("Text04").ToString
                TDataRc.Fields("Text05").Value = DS.Tables(S).Rows(X).Item("Text05").ToString
                TDataRc.Fields("Text06").Value = DS.Tables(S).Rows(X).Item("Text06").ToString
                TDataRc.Fields("Text07").Value = DS.Tables(S).Rows(X).Item("Text07").ToString
                TDataRc.Fields("Text08").Value = DS.Tables(S).Rows(X).Item("Text08").ToString
                TDataRc.Fields("Text09").Value = DS.Tables(S).Rows(X).Item("Text09").ToString
                TDataRc.Fields("Text10").Value = DS.Tables(S).Rows(X).Item("Text10").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString
            ' List and Stock_J are the only Cases that set no Number field. List copies
            ' Table_Number and Serial_Number instead, so a Number field in its destination, if
            ' there is one, keeps its default.
            Case "List"
                TDataRc.Fields("Table_Number").Value = DS.Tables(S).Rows(X).Item("Table_Number").ToString
                TDataRc.Fields("Serial_Number").Value = DS.Tables(S).Rows(X).Item("Serial_Number").ToString
                TDataRc.Fields("Field_Name").Value = DS.Tables(S).Rows(X).Item("Field_Name").ToString
                TDataRc.Fields("Field_Caption1").Value = DS.Tables(S).Rows(X).Item("Field_Caption1").ToString
                TDataRc.Fields("Field_Caption2").Value = DS.Tables(S).Rows(X).Item("Field_Caption2").ToString
                TDataRc.Fields("Field_Width").Value = DS.Tables(S).Rows(X).Item("Field_Width").ToString
                TDataRc.Fields("Def_Field_Caption2").Value = DS.Tables(S).Rows(X).Item("Def_Field_Caption2").ToString
                TDataRc.Fields("Def_Field_Width").Value = DS.Tables(S).Rows(X).Item("Def_Field_Width").ToString
                TDataRc.Fields("Field_Type").Value = DS.Tables(S).Rows(X).Item("Field_Type").ToString
            ' Others copies Number and Text01 to Text20, 21 fields. Like Employee's text columns,
            ' these two-digit names are written out one per line rather than generated.
            Case "Others"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Text01").Value = DS.Tables(S).Rows(X).Item("Text01").ToString
                TDataRc.Fields("Text02").Value = DS.Tables(S).Rows(X).Item("Text02").ToString
                TDataRc.Fields("Text03").Value = DS.Tables(S).Rows(X).Item("Text03").ToString
                TDataRc.Fields("Text04").Value = DS.Tables(S).Rows(X).Item("Text04").ToString
                TDataRc.Fields("Text05").Value = DS.Tables(S).Rows(X).Item("Text05").ToString
                TDataRc.Fields("Text06").Value = DS.Tables(S).Rows(X).Item("Text06").ToString
                TDataRc.Fields("Text07").Value = DS.Tables(S).Rows(X).Item("Text07").ToString
                TDataRc.Fields("Text08").Value = DS.Tables(S).Rows(X).Item("Text08").ToString
                TDataRc.Fields("Text09").Value = DS.Tables(S).Rows(X).Item("Text09").ToString
                TDataRc.Fields("Text10").Value = DS.Tables(S).Rows(X).Item("Text10").ToString
                TDataRc.Fields("Text11").Value = DS.Tables(S).Rows(X).Item("Text11").ToString
                TDataRc.Fields("Text12").Value = DS.Tables(S).Rows(X).Item("Text12").ToString
                TDataRc.Fields("Text13").Value = DS.Tables(S).Rows(X).Item("Text13").ToString
                TDataRc.Fields("Text14").Value = DS.Tables(S).Rows(X).Item("Text14").ToString
                TDataRc.Fields("Text15").Value = DS.Tables(S).Rows(X).Item("Text15").ToString
                TDataRc.Fields("Text16").Value = DS.Tables(S).Rows(X).Item("Text16").ToString
                TDataRc.Fields("Text17").Value = DS.Tables(S).Rows(X).Item("Text17").ToString
                TDataRc.Fields("Text18").Value = DS.Tables(S).Rows(X).Item("Text18").ToString
                TDataRc.Fields("Text19").Value = DS.Tables(S).Rows(X).Item("Text19").ToString
                TDataRc.Fields("Text20").Value = DS.Tables(S).Rows(X).Item("Text20").ToString
            ' Panel copies six fields. Its Date value arrives as culture-formatted text, and the
            ' destination field has to read it back under the same regional settings.
            Case "Panel"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("SDesc").Value = DS.Tables(S).Rows(X).Item("SDesc").ToString
                TDataRc.Fields("Type").Value = DS.Tables(S).Rows(X).Item("Type").ToString
                TDataRc.Fields("Alert").Value = DS.Tables(S).Rows(X).Item("Alert").ToString
                TDataRc.Fields("SAlert").Value = DS.Tables(S).Rows(X).Item("SAlert").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
            ' Phones copies 29 columns, from Code through the address lines to UserName and
            ' LastDate. Birthday, DateBegin and DateEnd are all passed as text, so they depend on
            ' the current culture in the same way as the other dates here.
            Case "Phones"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("FirstName").Value = DS.Tables(S).Rows(X).Item("FirstName").ToString
                TDataRc.Fields("LastName").Value = DS.Tables(S).Rows(X).Item("LastName").ToString
                TDataRc.Fields("Father").Value = DS.Tables(S).Rows(X).Item("Father").ToString
                TDataRc.Fields("Mother").Value = DS.Tables(S).Rows(X).Item("Mother").ToString
                ' Palce is looked up exactly as spelled, for both the source column and the
                ' destination field. If either side uses any other spelling, this line fails and
                ' is skipped, and only this field is left at its default.
                TDataRc.Fields("Palce").Value = DS.Tables(S).Rows(X).Item("Palce").ToString
                TDataRc.Fields("Birthday").Value = DS.Tables(S).Rows(X).Item("Birthday").ToString
                TDataRc.Fields("DateBegin").Value = DS.Tables(S).Rows(X).Item("DateBegin").ToString
                TDataRc.Fields("DateEnd").Value = DS.Tables(S).Rows(X).Item("DateEnd").ToString
                TDataRc.Fields("Nationality").Value = DS.Tables(S).Rows(X).Item("Nationality").ToString
                TDataRc.Fields("Phone1").Value = DS.Tables(S).Rows(X).Item("Phone1").ToString
                TDataRc.Fields("Phone2").Value = DS.Tables(S).Rows(X).Item("Phone2").ToString
                TDataRc.Fields("Phone3").Value = DS.Tables(S).Rows(X).Item("Phone3").ToString
                TDataRc.Fields("Fax").Value = DS.Tables(S).Rows(X).Item("Fax").ToString
                TDataRc.Fields("EMail").Value = DS.Tables(S).Rows(X).Item("EMail").ToString
                TDataRc.Fields("Web").Value = DS.Tables(S).Rows(X).Item("Web").ToString
                TDataRc.Fields("Addr1").Value = DS.Tables(S).Rows(X).Item("Addr1").ToString
                TDataRc.Fields("Addr2").Value = DS.Tables(S).Rows(X).Item("Addr2").ToString
                TDataRc.Fields("Addr3").Value = DS.Tables(S).Rows(X).Item("Addr3").ToString
                TDataRc.Fields("Addr4").Value = DS.Tables(S).Rows(X).Item("Addr4").ToString
                TDataRc.Fields("Addr5").Value = DS.Tables(S).Rows(X).Item("Addr5").ToString
                TDataRc.Fields("Addr6").Value = DS.Tables(S).Rows(X).Item("Addr6").ToString
                TDataRc.Fields("Job").Value = DS.Tables(S).Rows(X).Item("Job").ToString
                TDataRc.Fields("Mark").Value = DS.Tables(S).Rows(X).Item("Mark").ToString
                TDataRc.Fields("ByName").Value = DS.Tables(S).Rows(X).Item("ByName").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString
            ' Stock_A is the longest fixed list, 99 columns. Its quantity fields, FNum1 to
            ' UNumNow2, and its price fields, Pur01 to SolRet, reappear in the same order in
            ' Stock_B. A name changed in both tables therefore has to be changed in both Cases.
            Case "Stock_A"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("NameA").Value = DS.Tables(S).Rows(X).Item("NameA").ToString
                TDataRc.Fields("NameE").Value = DS.Tables(S).Rows(X).Item("NameE").ToString
                TDataRc.Fields("NoPec").Value = DS.Tables(S).Rows(X).Item("NoPec").ToString
                TDataRc.Fields("NoPecE").Value = DS.Tables(S).Rows(X).Item("NoPecE").ToString
                TDataRc.Fields("Gather").Value = DS.Tables(S).Rows(X).Item("Gather").ToString
                TDataRc.Fields("FileName").Value = DS.Tables(S).Rows(X).Item("FileName").ToString
                TDataRc.Fields("GNum").Value = DS.Tables(S).Rows(X).Item("GNum").ToString
                TDataRc.Fields("GCode").Value = DS.Tables(S).Rows(X).Item("GCode").ToString
                TDataRc.Fields("SGroup").Value = DS.Tables(S).Rows(X).Item("SGroup").ToString
                TDataRc.Fields("Quality").Value = DS.Tables(S).Rows(X).Item("Quality").ToString
                TDataRc.Fields("Mensure").Value = DS.Tables(S).Rows(X).Item("Mensure").ToString
                TDataRc.Fields("Source").Value = DS.Tables(S).Rows(X).Item("Source").ToString
                TDataRc.Fields("Place").Value = DS.Tables(S).Rows(X).Item("Place").ToString
                TDataRc.Fields("Maker").Value = DS.Tables(S).Rows(X).Item("Maker").ToString
                TDataRc.Fields("Color").Value = DS.Tables(S).Rows(X).Item("Color").ToString
                TDataRc.Fields("Origin").Value = DS.Tables(S).Rows(X).Item("Origin").ToString
                TDataRc.Fields("Style").Value = DS.Tables(S).Rows(X).Item("Style").ToString
                TDataRc.Fields("Type1").Value = DS.Tables(S).Rows(X).Item("Type1").ToString
                TDataRc.Fields("Type2").Value = DS.Tables(S).Rows(X).Item("Type2").ToString
                TDataRc.Fields("Serial1").Value = DS.Tables(S).Rows(X).Item("Serial1").ToString
                TDataRc.Fields("Serial2").Value = DS.Tables(S).Rows(X).Item("Serial2").ToString
                TDataRc.Fields("NumType").Value = DS.Tables(S).Rows(X).Item("NumType").ToString
                TDataRc.Fields("DefType").Value = DS.Tables(S).Rows(X).Item("DefType").ToString
                TDataRc.Fields("NumLow").Value = DS.Tables(S).Rows(X).Item("NumLow").ToString
                TDataRc.Fields("NumHigh").Value = DS.Tables(S).Rows(X).Item("NumHigh").ToString
                TDataRc.Fields("FNum1").Value = DS.Tables(S).Rows(X).Item("FNum1").ToString
                TDataRc.Fields("FNum2").Value = DS.Tables(S).Rows(X).Item("FNum2").ToString
                TDataRc.Fields("NumIn1").Value = DS.Tables(S).Rows(X).Item("NumIn1").ToString
                TDataRc.Fields("NumIn2").Value = DS.Tables(S).Rows(X).Item("NumIn2").ToString
                TDataRc.Fields("NumOut1").Value = DS.Tables(S).Rows(X).Item("NumOut1").ToString
                TDataRc.Fields("NumOut2").Value = DS.Tables(S).Rows(X).Item("NumOut2").ToString
                TDataRc.Fields("NumNow1").Value = DS.Tables(S).Rows(X).Item("NumNow1").ToString
                TDataRc.Fields("NumNow2").Value = DS.Tables(S).Rows(X).Item("NumNow2").ToString
                TDataRc.Fields("UFNum1").Value = DS.Tables(S).Rows(X).Item("UFNum1").ToString
                TDataRc.Fields("UFNum2").Value = DS.Tables(S).Rows(X).Item("UFNum2").ToString
                TDataRc.Fields("UNumIn1").Value = DS.Tables(S).Rows(X).Item("UNumIn1").ToString
                TDataRc.Fields("UNumIn2").Value = DS.Tables(S).Rows(X).Item("UNumIn2").ToString
                TDataRc.Fields("UNumOut1").Value = DS.Tables(S).Rows(X).Item("UNumOut1").ToString
                TDataRc.Fields("UNumOut2").Value = DS.Tables(S).Rows(X).Item("UNumOut2").ToString
                TDataRc.Fields("UNumNow1").Value = DS.Tables(S).Rows(X).Item("UNumNow1").ToString
                TDataRc.Fields("UNumNow2").Value = DS.Tables(S).Rows(X).Item("UNumNow2").ToString
                TDataRc.Fields("NH").Value = DS.Tables(S).Rows(X).Item("NH").ToString
                TDataRc.Fields("VAT").Value = DS.Tables(S).Rows(X).Item("VAT").ToString
                TDataRc.Fields("Gift").Value = DS.Tables(S).Rows(X).Item("Gift").ToString
                TDataRc.Fields("NumG").Value = DS.Tables(S).Rows(X).Item("NumG").ToString
                TDataRc.Fields("CodeG").Value = DS.Tables(S).Rows(X).Item("CodeG").ToString
                TDataRc.Fields("TypeG1").Value = DS.Tables(S).Rows(X).Item("TypeG1").ToString
                TDataRc.Fields("NumT").Value = DS.Tables(S).Rows(X).Item("NumT").ToString
                TDataRc.Fields("TypeG2").Value = DS.Tables(S).Rows(X).Item("TypeG2").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("NoTK").Value = DS.Tables(S).Rows(X).Item("NoTK").ToString
                TDataRc.Fields("NoTKE").Value = DS.Tables(S).Rows(X).Item("NoTKE").ToString
                ' Pur01 to Pur06 are followed by Pur11 to Pur16, with no Pur07 to Pur10, and the
                ' Sale columns below skip the same range. Because of these gaps, a single counting
                ' loop would not produce these names; listing them by hand matches them exactly.
                TDataRc.Fields("Pur01").Value = DS.Tables(S).Rows(X).Item("Pur01").ToString
                TDataRc.Fields("Pur02").Value = DS.Tables(S).Rows(X).Item("Pur02").ToString
                TDataRc.Fields("Pur03").Value = DS.Tables(S).Rows(X).Item("Pur03").ToString
                TDataRc.Fields("Pur04").Value = DS.Tables(S).Rows(X).Item("Pur04").ToString
                TDataRc.Fields("Pur05").Value = DS.Tables(S).Rows(X).Item("Pur05").ToString
                TDataRc.Fields("Pur06").Value = DS.Tables(S).Rows(X).Item("Pur06").ToString
                TDataRc.Fields("Pur11").Value = DS.Tables(S).Rows(X).Item("Pur11").ToString
                TDataRc.Fields("Pur12").Value = DS.Tables(S).Rows(X).Item("Pur12").ToString
                TDataRc.Fields("Pur13").Value = DS.Tables(S).Rows(X).Item("Pur13").ToString
                TDataRc.Fields("Pur14").Value = DS.Tables(S).Rows(X).Item("Pur14").ToString
                TDataRc.Fields("Pur15").Value = DS.Tables(S).Rows(X).Item("Pur15").ToString
                TDataRc.Fields("Pur16").Value = DS.Tables(S).Rows(X).Item("Pur16").ToString
                TDataRc.Fields("PurF11").Value = DS.Tables(S).Rows(X).Item("PurF11").ToString
                TDataRc.Fields("PurF12").Value = DS.Tables(S).Rows(X).Item("PurF12").ToString
                TDataRc.Fields("PurF21").Value = DS.Tables(S).Rows(X).Item("PurF21").ToString
                TDataRc.Fields("PurF22").Value = DS.Tables(S).Rows(X).Item("PurF22").ToString
                TDataRc.Fields("Sale01").Value = DS.Tables(S).Rows(X).Item("Sale01").ToString
                TDataRc.Fields("Sale02").Value = DS.Tables(S).Rows(X).Item("Sale02").ToString
                TDataRc.Fields("Sale03").Value = DS.Tables(S).Rows(X).Item("Sale03").ToString
                TDataRc.Fields("Sale04").Value = DS.Tables(S).Rows(X).Item("Sale04").ToString
                TDataRc.Fields("Sale05").Value = DS.Tables(S).Rows(X).Item("Sale05").ToString
                TDataRc.Fields("Sale06").Value = DS.Tables(S).Rows(X).Item("Sale06").ToString
                TDataRc.Fields("Sale11").Value = DS.Tables(S).Rows(X).Item("Sale11").ToString
                TDataRc.Fields("Sale12").Value = DS.Tables(S).Rows(X).Item("Sale12").ToString
                TDataRc.Fields("Sale13").Value = DS.Tables(S).Rows(X).Item("Sale13").ToString
                TDataRc.Fields("Sale14").Value = DS.Tables(S).Rows(X).Item("Sale14").ToString
                TDataRc.Fields("Sale15").Value = DS.Tables(S).Rows(X).Item("Sale15").ToString
                TDataRc.Fields("Sale16").Value = DS.Tables(S).Rows(X).Item("Sale16").ToString
                TDataRc.Fields("LSale1").Value = DS.Tables(S).Rows(X).Item("LSale1").ToString
                TDataRc.Fields("OSale1").Value = DS.Tables(S).Rows(X).Item("OSale1").ToString
                TDataRc.Fields("WSale1").Value = DS.Tables(S).Rows(X).Item("WSale1").ToString
                TDataRc.Fields("ASale1").Value = DS.Tables(S).Rows(X).Item("ASale1").ToString
                TDataRc.Fields("LSale2").Value = DS.Tables(S).Rows(X).Item("LSale2").ToString
                TDataRc.Fields("OSale2").Value = DS.Tables(S).Rows(X).Item("OSale2").ToString
                TDataRc.Fields("WSale2").Value = DS.Tables(S).Rows(X).Item("WSale2").ToString
                TDataRc.Fields("ASale2").Value = DS.Tables(S).Rows(X).Item("ASale2").ToString
                TDataRc.Fields("Rased1").Value = DS.Tables(S).Rows(X).Item("Rased1").ToString
                TDataRc.Fields("Rased2").Value = DS.Tables(S).Rows(X).Item("Rased2").ToString
                TDataRc.Fields("SolRet").Value = DS.Tables(S).Rows(X).Item("SolRet").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("SP").Value = DS.Tables(S).Rows(X).Item("SP").ToString
                TDataRc.Fields("SSelect").Value = DS.Tables(S).Rows(X).Item("SSelect").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString
            ' Stock_B copies 61 columns. It has Stock_A's quantity and price runs but none of
            ' Stock_A's Note, SP, SSelect, UserName or LastDate, so those destination fields, if
            ' present, keep their defaults.
            Case "Stock_B"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Pay").Value = DS.Tables(S).Rows(X).Item("Pay").ToString
                TDataRc.Fields("Stock").Value = DS.Tables(S).Rows(X).Item("Stock").ToString
                TDataRc.Fields("Mensure").Value = DS.Tables(S).Rows(X).Item("Mensure").ToString
                TDataRc.Fields("Color").Value = DS.Tables(S).Rows(X).Item("Color").ToString
                TDataRc.Fields("FNum1").Value = DS.Tables(S).Rows(X).Item("FNum1").ToString
                TDataRc.Fields("FNum2").Value = DS.Tables(S).Rows(X).Item("FNum2").ToString
                TDataRc.Fields("NumIn1").Value = DS.Tables(S).Rows(X).Item("NumIn1").ToString
                TDataRc.Fields("NumIn2").Value = DS.Tables(S).Rows(X).Item("NumIn2").ToString
                TDataRc.Fields("NumOut1").Value = DS.Tables(S).Rows(X).Item("NumOut1").ToString
                TDataRc.Fields("NumOut2").Value = DS.Tables(S).Rows(X).Item("NumOut2").ToString
                TDataRc.Fields("NumNow1").Value = DS.Tables(S).Rows(X).Item("NumNow1").ToString
                TDataRc.Fields("NumNow2").Value = DS.Tables(S).Rows(X).Item("NumNow2").ToString
                TDataRc.Fields("UFNum1").Value = DS.Tables(S).Rows(X).Item("UFNum1").ToString
                TDataRc.Fields("UFNum2").Value = DS.Tables(S).Rows(X).Item("UFNum2").ToString
                TDataRc.Fields("UNumIn1").Value = DS.Tables(S).Rows(X).Item("UNumIn1").ToString
                TDataRc.Fields("UNumIn2").Value = DS.Tables(S).Rows(X).Item("UNumIn2").ToString
                TDataRc.Fields("UNumOut1").Value = DS.Tables(S).Rows(X).Item("UNumOut1").ToString
                TDataRc.Fields("UNumOut2").Value = DS.Tables(S).Rows(X).Item("UNumOut2").ToString
                TDataRc.Fields("UNumNow1").Value = DS.Tables(S).Rows(X).Item("UNumNow1").ToString
                TDataRc.Fields("UNumNow2").Value = DS.Tables(S).Rows(X).Item("UNumNow2").ToString
                TDataRc.Fields("Pur01").Value = DS.Tables(S).Rows(X).Item("Pur01").ToString
                TDataRc.Fields("Pur02").Value = DS.Tables(S).Rows(X).Item("Pur02").ToString
                TDataRc.Fields("Pur03").Value = DS.Tables(S).Rows(X).Item("Pur03").ToString
                TDataRc.Fields("Pur04").Value = DS.Tables(S).Rows(X).Item("Pur04").ToString
                TDataRc.Fields("Pur05").Value = DS.Tables(S).Rows(X).Item("Pur05").ToString
                TDataRc.Fields("Pur06").Value = DS.Tables(S).Rows(X).Item("Pur06").ToString
                TDataRc.Fields("Pur11").Value = DS.Tables(S).Rows(X).Item("Pur11").ToString
                TDataRc.Fields("Pur12").Value = DS.Tables(S).Rows(X).Item("Pur12").ToString
                TDataRc.Fields("Pur13").Value = DS.Tables(S).Rows(X).Item("Pur13").ToString
                TDataRc.Fields("Pur14").Value = DS.Tables(S).Rows(X).Item("Pur14").ToString
                TDataRc.Fields("Pur15").Value = DS.Tables(S).Rows(X).Item("Pur15").ToString
                TDataRc.Fields("Pur16").Value = DS.Tables(S).Rows(X).Item("Pur16").ToString
                TDataRc.Fields("PurF11").Value = DS.Tables(S).Rows(X).Item("PurF11").ToString
                TDataRc.Fields("PurF12").Value = DS.Tables(S).Rows(X).Item("PurF12").ToString
                TDataRc.Fields("PurF21").Value = DS.Tables(S).Rows(X).Item("PurF21").ToString
                TDataRc.Fields("PurF22").Value = DS.Tables(S).Rows(X).Item("PurF22").ToString
                TDataRc.Fields("Sale01").Value = DS.Tables(S).Rows(X).Item("Sale01").ToString
                TDataRc.Fields("Sale02").Value = DS.Tables(S).Rows(X).Item("Sale02").ToString
                TDataRc.Fields("Sale03").Value = DS.Tables(S).Rows(X).Item("Sale03").ToString
                TDataRc.Fields("Sale04").Value = DS.Tables(S).Rows(X).Item("Sale04").ToString
                TDataRc.Fields("Sale05").Value = DS.Tables(S).Rows(X).Item("Sale05").ToString
                TDataRc.Fields("Sale06").Value = DS.Tables(S).Rows(X).Item("Sale06").ToString
                TDataRc.Fields("Sale11").Value = DS.Tables(S).Rows(X).Item("Sale11").ToString
                TDataRc.Fields("Sale12").Value = DS.Tables(S).Rows(X).Item("Sale12").ToString
                TDataRc.Fields("Sale13").Value = DS.Tables(S).Rows(X).Item("Sale13").ToString
                TDataRc.Fields("Sale14").Value = DS.Tables(S).Rows(X).Item("Sale14").ToString
                TDataRc.Fields("Sale15").Value = DS.Tables(S).Rows(X).Item("Sale15").ToString
                TDataRc.Fields("Sale16").Value = DS.Tables(S).Rows(X).Item("Sale16").ToString
                TDataRc.Fields("LSale1").Value = DS.Tables(S).Rows(X).Item("LSale1").ToString
                TDataRc.Fields("OSale1").Value = DS.Tables(S).Rows(X).Item("OSale1").ToString
                TDataRc.Fields("WSale1").Value = DS.Tables(S).Rows(X).Item("WSale1").ToString
                TDataRc.Fields("ASale1").Value = DS.Tables(S).Rows(X).Item("ASale1").ToString
                TDataRc.Fields("LSale2").Value = DS.Tables(S).Rows(X).Item("LSale2").ToString
                TDataRc.Fields("OSale2").Value = DS.Tables(S).Rows(X).Item("OSale2").ToString
                TDataRc.Fields("WSale2").Value = DS.Tables(S).Rows(X).Item("WSale2").ToString
                TDataRc.Fields("ASale2").Value = DS.Tables(S).Rows(X).Item("ASale2").ToString
                TDataRc.Fields("Rased1").Value = DS.Tables(S).Rows(X).Item("Rased1").ToString
                TDataRc.Fields("Rased2").Value = DS.Tables(S).Rows(X).Item("Rased2").ToString
                TDataRc.Fields("SolRet").Value = DS.Tables(S).Rows(X).Item("SolRet").ToString
            ' Stock_C copies 11 fields: Qty, TPrice, UPrice and Total are copied as they stand.
            ' Total is not recomputed from Qty and UPrice here, so the new record holds whatever
            ' the source row held.
            Case "Stock_C"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("NumCode").Value = DS.Tables(S).Rows(X).Item("NumCode").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("Mensure").Value = DS.Tables(S).Rows(X).Item("Mensure").ToString
                TDataRc.Fields("Color").Value = DS.Tables(S).Rows(X).Item("Color").ToString
                TDataRc.Fields("Type").Value = DS.Tables(S).Rows(X).Item("Type").ToString
                TDataRc.Fields("Qty").Value = DS.Tables(S).Rows(X).Item("Qty").ToString
                TDataRc.Fields("TPrice").Value = DS.Tables(S).Rows(X).Item("TPrice").ToString
                TDataRc.Fields("UPrice").Value = DS.Tables(S).Rows(X).Item("UPrice").ToString
                TDataRc.Fields("Total").Value = DS.Tables(S).Rows(X).Item("Total").ToString
            ' Stock_D copies eight fields, with two code fields, CodeA and CodeB, and no UserName
            ' or LastDate.
            Case "Stock_D"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("CodeA").Value = DS.Tables(S).Rows(X).Item("CodeA").ToString
                TDataRc.Fields("CodeB").Value = DS.Tables(S).Rows(X).Item("CodeB").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
                TDataRc.Fields("UPrice").Value = DS.Tables(S).Rows(X).Item("UPrice").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("SolM").Value = DS.Tables(S).Rows(X).Item("SolM").ToString
                TDataRc.Fields("Type").Value = DS.Tables(S).Rows(X).Item("Type").ToString
            ' Stock_F copies 46 columns, the longest of the Cases that start with Number, Date and
            ' NumB. Its Money, RMoney and SolM group and its NumCode, Code and Name group use the
            ' same names as Stock_L, but each Case reads only its own table.
            Case "Stock_F"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
                TDataRc.Fields("NumB").Value = DS.Tables(S).Rows(X).Item("NumB").ToString
                TDataRc.Fields("NumInv").Value = DS.Tables(S).Rows(X).Item("NumInv").ToString
                TDataRc.Fields("NumOrder").Value = DS.Tables(S).Rows(X).Item("NumOrder").ToString
                TDataRc.Fields("NumRec").Value = DS.Tables(S).Rows(X).Item("NumRec").ToString
                TDataRc.Fields("CodeInv").Value = DS.Tables(S).Rows(X).Item("CodeInv").ToString
                TDataRc.Fields("NoInv").Value = DS.Tables(S).Rows(X).Item("NoInv").ToString
                TDataRc.Fields("NoInvE").Value = DS.Tables(S).Rows(X).Item("NoInvE").ToString
                TDataRc.Fields("Total").Value = DS.Tables(S).Rows(X).Item("Total").ToString
                TDataRc.Fields("SolNet").Value = DS.Tables(S).Rows(X).Item("SolNet").ToString
                TDataRc.Fields("SolH").Value = DS.Tables(S).Rows(X).Item("SolH").ToString
                TDataRc.Fields("SolOther").Value = DS.Tables(S).Rows(X).Item("SolOther").ToString
                TDataRc.Fields("SolD").Value = DS.Tables(S).Rows(X).Item("SolD").ToString
                TDataRc.Fields("SolPay").Value = DS.Tables(S).Rows(X).Item("SolPay").ToString
                TDataRc.Fields("SolRet").Value = DS.Tables(S).Rows(X).Item("SolRet").ToString
                TDataRc.Fields("MVAT").Value = DS.Tables(S).Rows(X).Item("MVAT").ToString
                TDataRc.Fields("Discount").Value = DS.Tables(S).Rows(X).Item("Discount").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("SolM").Value = DS.Tables(S).Rows(X).Item("SolM").ToString
                TDataRc.Fields("NumCode").Value = DS.Tables(S).Rows(X).Item("NumCode").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("NCustomer").Value = DS.Tables(S).Rows(X).Item("NCustomer").ToString
                TDataRc.Fields("CCode").Value = DS.Tables(S).Rows(X).Item("CCode").ToString
                TDataRc.Fields("Customer").Value = DS.Tables(S).Rows(X).Item("Customer").ToString
                TDataRc.Fields("TSale").Value = DS.Tables(S).Rows(X).Item("TSale").ToString
                TDataRc.Fields("TSaleE").Value = DS.Tables(S).Rows(X).Item("TSaleE").ToString
                TDataRc.Fields("TPay").Value = DS.Tables(S).Rows(X).Item("TPay").ToString
                TDataRc.Fields("TPayE").Value = DS.Tables(S).Rows(X).Item("TPayE").ToString
                TDataRc.Fields("PayTime").Value = DS.Tables(S).Rows(X).Item("PayTime").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("SalesMan").Value = DS.Tables(S).Rows(X).Item("SalesMan").ToString
                TDataRc.Fields("Audit").Value = DS.Tables(S).Rows(X).Item("Audit").ToString
                TDataRc.Fields("SP").Value = DS.Tables(S).Rows(X).Item("SP").ToString
                TDataRc.Fields("Send").Value = DS.Tables(S).Rows(X).Item("Send").ToString
                TDataRc.Fields("SSend").Value = DS.Tables(S).Rows(X).Item("SSend").ToString
                TDataRc.Fields("SSendE").Value = DS.Tables(S).Rows(X).Item("SSendE").ToString
                ' Pay, PayE, Payment, CPay and FPay are copied only for Stock_F, although Pay also
                ' appears in Stock_B and Payment in Stock_J. Each value comes from the row of the
                ' table named by S.
                TDataRc.Fields("Pay").Value = DS.Tables(S).Rows(X).Item("Pay").ToString
                TDataRc.Fields("PayE").Value = DS.Tables(S).Rows(X).Item("PayE").ToString
                TDataRc.Fields("Payment").Value = DS.Tables(S).Rows(X).Item("Payment").ToString
                TDataRc.Fields("CPay").Value = DS.Tables(S).Rows(X).Item("CPay").ToString
                TDataRc.Fields("FPay").Value = DS.Tables(S).Rows(X).Item("FPay").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString
            ' Stock_G copies 24 columns, among them Qty, UPrice, Total, VAT and TVAT. All of them
            ' are copied as text without any arithmetic, so the copy keeps the source's own
            ' totals.
            Case "Stock_G"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Num").Value = DS.Tables(S).Rows(X).Item("Num").ToString
                TDataRc.Fields("Stock").Value = DS.Tables(S).Rows(X).Item("Stock").ToString
                TDataRc.Fields("SGroup").Value = DS.Tables(S).Rows(X).Item("SGroup").ToString
                TDataRc.Fields("NumCode").Value = DS.Tables(S).Rows(X).Item("NumCode").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("Serial").Value = DS.Tables(S).Rows(X).Item("Serial").ToString
                TDataRc.Fields("BarCode").Value = DS.Tables(S).Rows(X).Item("BarCode").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("Mensure").Value = DS.Tables(S).Rows(X).Item("Mensure").ToString
                TDataRc.Fields("Color").Value = DS.Tables(S).Rows(X).Item("Color").ToString
                TDataRc.Fields("Date1").Value = DS.Tables(S).Rows(X).Item("Date1").ToString
                TDataRc.Fields("Date2").Value = DS.Tables(S).Rows(X).Item("Date2").ToString
                TDataRc.Fields("Type").Value = DS.Tables(S).Rows(X).Item("Type").ToString
                TDataRc.Fields("TypeE").Value = DS.Tables(S).Rows(X).Item("TypeE").ToString
                TDataRc.Fields("Discount").Value = DS.Tables(S).Rows(X).Item("Discount").ToString
                TDataRc.Fields("VAT").Value = DS.Tables(S).Rows(X).Item("VAT").ToString
                TDataRc.Fields("Qty").Value = DS.Tables(S).Rows(X).Item("Qty").ToString
                TDataRc.Fields("UPrice").Value = DS.Tables(S).Rows(X).Item("UPrice").ToString
                TDataRc.Fields("Total").Value = DS.Tables(S).Rows(X).Item("Total").ToString
                TDataRc.Fields("TVAT").Value = DS.Tables(S).Rows(X).Item("TVAT").ToString
                TDataRc.Fields("SolRet").Value = DS.Tables(S).Rows(X).Item("SolRet").ToString
                TDataRc.Fields("Gather").Value = DS.Tables(S).Rows(X).Item("Gather").ToString
            ' Stock_I copies five fields and, like ACC_T and Stock_M, has no UserName or LastDate.
            Case "Stock_I"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Num").Value = DS.Tables(S).Rows(X).Item("Num").ToString
                TDataRc.Fields("SDesc").Value = DS.Tables(S).Rows(X).Item("SDesc").ToString
                TDataRc.Fields("Amount").Value = DS.Tables(S).Rows(X).Item("Amount").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
            ' Stock_J starts at NumInv and, with List, is one of the two Cases that set no Number
            ' field. Its eight fields include CCode and Payment, both read from the Stock_J table.
            Case "Stock_J"
                TDataRc.Fields("NumInv").Value = DS.Tables(S).Rows(X).Item("NumInv").ToString
                TDataRc.Fields("NumDoc").Value = DS.Tables(S).Rows(X).Item("NumDoc").ToString
                TDataRc.Fields("NumCode").Value = DS.Tables(S).Rows(X).Item("NumCode").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("CCode").Value = DS.Tables(S).Rows(X).Item("CCode").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
                TDataRc.Fields("Payment").Value = DS.Tables(S).Rows(X).Item("Payment").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
            ' Stock_L copies 30 columns, ending with the same Audit, SP, Send, SSend, SSendE,
            ' UserName and LastDate run as ACC_S. Its destination needs every one of those fields
            ' for the run to copy in full.
            Case "Stock_L"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Date").Value = DS.Tables(S).Rows(X).Item("Date").ToString
                TDataRc.Fields("NumB").Value = DS.Tables(S).Rows(X).Item("NumB").ToString
                TDataRc.Fields("NumInv").Value = DS.Tables(S).Rows(X).Item("NumInv").ToString
                TDataRc.Fields("NumRec").Value = DS.Tables(S).Rows(X).Item("NumRec").ToString
                TDataRc.Fields("NoInv").Value = DS.Tables(S).Rows(X).Item("NoInv").ToString
                TDataRc.Fields("NoInvE").Value = DS.Tables(S).Rows(X).Item("NoInvE").ToString
                TDataRc.Fields("Total").Value = DS.Tables(S).Rows(X).Item("Total").ToString
                TDataRc.Fields("SolNet").Value = DS.Tables(S).Rows(X).Item("SolNet").ToString
                TDataRc.Fields("SolH").Value = DS.Tables(S).Rows(X).Item("SolH").ToString
                TDataRc.Fields("SolD").Value = DS.Tables(S).Rows(X).Item("SolD").ToString
                TDataRc.Fields("Discount").Value = DS.Tables(S).Rows(X).Item("Discount").ToString
                TDataRc.Fields("Money").Value = DS.Tables(S).Rows(X).Item("Money").ToString
                TDataRc.Fields("RMoney").Value = DS.Tables(S).Rows(X).Item("RMoney").ToString
                TDataRc.Fields("SolM").Value = DS.Tables(S).Rows(X).Item("SolM").ToString
                TDataRc.Fields("NumCode").Value = DS.Tables(S).Rows(X).Item("NumCode").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("NCustomer").Value = DS.Tables(S).Rows(X).Item("NCustomer").ToString
                TDataRc.Fields("CCode").Value = DS.Tables(S).Rows(X).Item("CCode").ToString
                TDataRc.Fields("Customer").Value = DS.Tables(S).Rows(X).Item("Customer").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("SalesMan").Value = DS.Tables(S).Rows(X).Item("SalesMan").ToString
                TDataRc.Fields("Audit").Value = DS.Tables(S).Rows(X).Item("Audit").ToString
                TDataRc.Fields("SP").Value = DS.Tables(S).Rows(X).Item("SP").ToString
                TDataRc.Fields("Send").Value = DS.Tables(S).Rows(X).Item("Send").ToString
                TDataRc.Fields("SSend").Value = DS.Tables(S).Rows(X).Item("SSend").ToString
                TDataRc.Fields("SSendE").Value = DS.Tables(S).Rows(X).Item("SSendE").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString
            ' Stock_M copies seven fields, and its Qty, UPrice and Total are passed across as
            ' text, just as in Stock_C and Stock_G.
            Case "Stock_M"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Num").Value = DS.Tables(S).Rows(X).Item("Num").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("Qty").Value = DS.Tables(S).Rows(X).Item("Qty").ToString
                TDataRc.Fields("UPrice").Value = DS.Tables(S).Rows(X).Item("UPrice").ToString
                TDataRc.Fields("Total").Value = DS.Tables(S).Rows(X).Item("Total").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
            ' Stock_V and Stock_W copy the same six names in the same order: Number, Code, Name,
            ' Note, UserName and LastDate.
            Case "Stock_V"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString
            ' Although the list matches Stock_V, the values come from DS.Tables("Stock_W"),
            ' because every line reads the table named by S.
            Case "Stock_W"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                TDataRc.Fields("Name").Value = DS.Tables(S).Rows(X).Item("Name").ToString
                TDataRc.Fields("Note").Value = DS.Tables(S).Rows(X).Item("Note").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                TDataRc.Fields("LastDate").Value = DS.Tables(S).Rows(X).Item("LastDate").ToString
            ' Users copies Number, UserName, PassWord, Net and Code, then U1 to U169 through the
            ' loop, 174 fields in all, the most of any Case.
            Case "Users"
                TDataRc.Fields("Number").Value = DS.Tables(S).Rows(X).Item("Number").ToString
                TDataRc.Fields("UserName").Value = DS.Tables(S).Rows(X).Item("UserName").ToString
                ' PassWord is copied as the text that ToString gives, with no change made here, so
                ' the destination receives exactly what the source column holds in string form.
                TDataRc.Fields("PassWord").Value = DS.Tables(S).Rows(X).Item("PassWord").ToString
                TDataRc.Fields("Net").Value = DS.Tables(S).Rows(X).Item("Net").ToString
                TDataRc.Fields("Code").Value = DS.Tables(S).Rows(X).Item("Code").ToString
                ' U1 to U169 are built the same way as in Emp_Users. The upper bound 169 has to
                ' match the number of U columns in both tables: a U170 would not be copied, and a
                ' U169 absent from either side causes only one skipped error.
                For I As Integer = 1 To 169
                    TDataRc.Fields("U" & Trim(Str(I))).Value = DS.Tables(S).Rows(X).Item("U" & Trim(Str(I))).ToString
                Next
        End Select
        ' Saves the record started by AddNew with whatever fields were set. Because of On Error
        ' Resume Next, this runs even when some assignments above were skipped. A record that can't
        ' be saved is not skipped: the error rises to the caller, which stops the copy and says so.
        On Error GoTo 0
        TDataRc.Update()
    End Sub

End Module
