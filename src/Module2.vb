''' <summary>
''' Shared data helpers for the stock and accounts forms: most routines send one SQL query through
''' Read_To_DataSet into the module's single DataSet, read the rows they need, and clear the DataSet
''' (or the one table they used) before returning. The routines produce the next free item, account,
''' voucher and invoice codes, look up prices converted between currencies, load combo and list
''' boxes, translate stored labels between Arabic and English, and spell amounts out in words.
''' Because every query fills and clears the same DataSet, one routine must finish with it before
''' another starts; Get_UPrice clears it before handing over to Get_Price for that reason. Number
''' layouts come from global user settings such as Users_ACC_T_Year, Users_ACC_T_Part and
''' tUsers_ACC_T_InvDigit.
''' </summary>
Module Module2
    ''' <summary>
    ''' Scratch DataSet shared by every query in the module. DataSet.Clear removes rows but keeps
    ''' the tables, so a table name used earlier still exists afterwards with no rows; each routine
    ''' clears it after reading so the next routine starts from empty tables.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Escapes a value for a single-quoted SQL literal by doubling each apostrophe, e.g. it's
    ''' becomes it''s.
    ''' </summary>
    Private Function SqlStr(ByVal S As String) As String
        Return Replace(S, "'", "''")
    End Function
    ''' <summary>
    ''' A typed key as SendKeys replays it: + ^ % ~ ( ) { } [ ] are key syntax there, so they are
    ''' wrapped in braces to be sent as the characters themselves.
    ''' </summary>
    Public Function SendKeyText(ByVal C As Char) As String
        ' Example: '%' comes back as "{%}", while 'a' comes back as "a".
        If "+^%~(){}[]".IndexOf(C) >= 0 Then Return "{" & C & "}"
        Return C.ToString
    End Function
    ''' <summary>
    ''' A grid's date cell as the forms write it (dd/MM/yyyy), or any other date text it holds, such
    ''' as an imported "25/12/2026 00:00:00".
    ''' </summary>
    Public Function Cell_Date(ByVal Value As Object) As Date
        Dim D As Date
        ' Value & "" turns Nothing into empty text, so TryParseExact always gets a string. The
        ' exact pattern needs a two-digit day and month, so a one-digit day or a trailing time
        ' part fails here and falls through to CDate.
        If Date.TryParseExact(Value & "", "dd/MM/yyyy", Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.None, D) Then Return D
        ' CDate parses with the current culture and, since this function sets no On Error handler,
        ' throws to the caller when the text is not a date.
        Return CDate(Value)
    End Function
    ''' <summary>
    ''' Next item code for STable: reads every Code sorted descending, takes the numeric value of
    ''' the first row and adds one, e.g. a top code of 1050 gives "1051". Val reads only the leading
    ''' number in the text. An empty table starts numbering at "1001".
    ''' </summary>
    Function Read_SCode_Stock(ByVal STable As String) As String
        On Error Resume Next
        Call Read_To_DataSet("SELECT [Code] FROM " & STable & " Order By [Code] DESC", STable, DS)
        If DS.Tables(STable).Rows.Count > 0 Then
            Read_SCode_Stock = Val(DS.Tables(STable).Rows(0).Item("Code").ToString) + 1
        Else
            Read_SCode_Stock = "1001"
        End If

        ' Cleared so the next routine that uses DS starts from empty tables.
        DS.Clear()
    End Function
    ''' <summary>
    ''' Same scheme as Read_SCode_Stock but on the CCode column, with "1000001" as the first code
    ''' when the table has no rows; e.g. a highest CCode of 1000040 yields "1000041".
    ''' </summary>
    Function Read_CCode(ByVal STable As String) As String
        On Error Resume Next
        Call Read_To_DataSet("SELECT [CCode] FROM " & STable & " Order By [CCode] DESC", STable, DS)
        If DS.Tables(STable).Rows.Count > 0 Then
            Read_CCode = Val(DS.Tables(STable).Rows(0).Item("CCode").ToString) + 1
        Else
            Read_CCode = "1000001"
        End If

        DS.Clear()
    End Function
    ''' <summary>
    ''' Proposes the next code in a group and fills the caller's ByRef fields with defaults taken
    ''' from the newest row of that group. NameKh and Kind are both read to choose the query and
    ''' overwritten as results, so callers set them before the call and read them after it. Stock_A
    ''' rows are grouped by SGroup; other tables by CodeR, by the Allow flag, or, for ACC_A with
    ''' Kind "1" or "2", by Mos and a code prefix built from user settings. If no combination
    ''' matches, no query runs. With no rows found the code falls back to fixed starting values.
    ''' </summary>
    Function Read_SCode(ByVal CodeR As String, ByRef NameKh As String, ByRef SMoney As String, ByRef Kind As String, ByRef Option1 As Boolean, ByVal STable As String) As String
        On Error Resume Next
        If STable = "Stock_A" Then
            ' For Stock_A the CodeR argument carries the stock group name.
            Call Read_To_DataSet("SELECT * FROM [" & STable & "] Where [SGroup] = '" & SqlStr(CodeR) & "' Order By [Code] DESC", STable, DS)
        Else
            ' This Arabic label in NameKh switches to the rows with [Allow] = 1, whatever CodeR
            ' holds.
            If NameKh = "بائع" Then
                Call Read_To_DataSet("SELECT * FROM [" & STable & "] Where [Allow] = 1 Order By [Code] DESC", STable, DS)
            Else
                ' Kind "0" selects the rows under the parent account CodeR; any other Kind is used
                ' as a Mos value in the branches below.
                If Kind = "0" Then
                    Call Read_To_DataSet("SELECT * FROM [" & STable & "] Where [CodeR] = '" & SqlStr(CodeR) & "' Order By [Code] DESC", STable, DS)
                Else
                    If STable = "ACC_A" And Kind = "1" Then
                        ' Like with the prefix and a trailing % keeps only codes that begin with
                        ' Users_Code13 & tUsers_ACC_T_ACC_A, so row 0 of the descending sort is
                        ' the top code in that range.
                        Call Read_To_DataSet("SELECT * FROM [" & STable & "] Where [Mos] = " & Val(Kind) & " And [Code] Like '" & SqlStr(Users_Code13 & tUsers_ACC_T_ACC_A) & "%' Order By [Code] DESC", STable, DS)
                    Else
                        If STable = "ACC_A" And Kind = "2" Then
                            Call Read_To_DataSet("SELECT * FROM [" & STable & "] Where [Mos] = " & Val(Kind) & " And [Code] Like '" & SqlStr(Users_Code2 & tUsers_ACC_T_ACC_A) & "%' Order By [Code] DESC", STable, DS)
                        End If
                    End If
                End If
            End If
        End If
        If DS.Tables(STable).Rows.Count > 0 Then
            ' String + 1 converts the stored code to a number before adding, so "20015" gives
            ' "20016".
            Read_SCode = DS.Tables(STable).Rows(0).Item("Code").ToString + 1
            If STable = "Stock_A" Then
                ' For items NameKh returns the unit (Mensure) and Kind the piece-count column: the
                ' non-E column when xLang is 0, the E column otherwise.
                NameKh = DS.Tables(STable).Rows(0).Item("Mensure").ToString
                If xLang = 0 Then
                    Kind = DS.Tables(STable).Rows(0).Item("NoPec").ToString
                Else
                    Kind = DS.Tables(STable).Rows(0).Item("NoPecE").ToString
                End If
                ' The group's next code may already belong to another group; this second query
                ' checks whether that code exists anywhere in Stock_A.
                DS.Clear()
                Call Read_To_DataSet("SELECT * FROM [" & STable & "] Where [Code] = '" & SqlStr(Read_SCode) & "'", STable, DS)
                If DS.Tables(STable).Rows.Count > 0 Then
                    DS.Clear()
                    ' On a clash the whole table is scanned for the largest numeric code and the
                    ' result becomes that maximum plus one. Example: the group's top is 1005, 1006
                    ' is taken elsewhere and the table maximum is 2010, so the code is 2011.
                    Call Read_To_DataSet("SELECT * FROM [" & STable & "] Order By [Code] DESC", STable, DS)
                    Dim MaxCode As Double = 0
                    For X As Integer = 0 To DS.Tables(STable).Rows.Count - 1
                        If Val(DS.Tables(STable).Rows(X).Item("Code").ToString) > MaxCode Then MaxCode = Val(DS.Tables(STable).Rows(X).Item("Code").ToString)
                    Next X
                    Read_SCode = MaxCode + 1
                End If
            Else
                If xLang = 0 Then
                    NameKh = DS.Tables(STable).Rows(0).Item("NameKh").ToString
                    ' Kind is replaced only when the caller passed "0"; a Mos value of "1" or "2"
                    ' is returned as given.
                    If Kind = "0" Then Kind = DS.Tables(STable).Rows(0).Item("Kind").ToString
                Else
                    NameKh = DS.Tables(STable).Rows(0).Item("NameKhE").ToString
                    If Kind = "0" Then Kind = DS.Tables(STable).Rows(0).Item("KindE").ToString
                End If
                ' The NoName text is converted to Boolean for the caller's option flag.
                Option1 = DS.Tables(STable).Rows(0).Item("NoName").ToString
            End If
        Else
            ' No existing rows, so a starting code is picked. The Arabic and English branches
            ' differ only in the placeholder text for ACC_A and Stock_A and in the NameKh label;
            ' any other table with no rows leaves the function result unset (Nothing).
            If xLang = 0 Then
                If STable = "ACC_B" And NameKh = "بائع" Then
                    Read_SCode = "80001"
                Else
                    If STable = "ACC_A" And Kind = "1" Then
                        ' First code in a prefixed range: with Users_Code13 "12" and
                        ' tUsers_ACC_T_ACC_A "3" the result is "1230001".
                        Read_SCode = Users_Code13 & tUsers_ACC_T_ACC_A & "0001"
                    Else
                        If STable = "ACC_A" And Kind = "2" Then
                            Read_SCode = Users_Code2 & tUsers_ACC_T_ACC_A & "0001"
                        Else
                            If STable = "ACC_A" Then
                                ' Placeholder text rather than a number.
                                Read_SCode = "حساب_جديد"
                            Else
                                If STable = "Stock_A" Then
                                    Read_SCode = "مادة_جديدة"
                                End If
                            End If
                        End If
                    End If
                End If
                NameKh = "الميزانية"
            Else
                If STable = "ACC_B" And NameKh = "بائع" Then
                    Read_SCode = "80001"
                Else
                    If STable = "ACC_A" And Kind = "1" Then
                        Read_SCode = Users_Code13 & tUsers_ACC_T_ACC_A & "0001"
                    Else
                        If STable = "ACC_A" And Kind = "2" Then
                            Read_SCode = Users_Code2 & tUsers_ACC_T_ACC_A & "0001"
                        Else
                            If STable = "ACC_A" Then
                                Read_SCode = "New_AC"
                            Else
                                If STable = "Stock_A" Then
                                    Read_SCode = "New_Product"
                                End If
                            End If
                        End If
                    End If
                End If
                NameKh = "Balance Sheet"
            End If
            ' Defaults for a fresh group: the user's currency, an empty kind and the option turned
            ' off.
            SMoney = Users_Money
            Kind = ""
            Option1 = False
        End If

        DS.Clear()
    End Function
    ''' <summary>
    ''' Builds two numbers for a new ACC_D voucher. NumRec counts the rows whose NoInv or NoInvE
    ''' equals the voucher type, adds one and decorates the count with year, part and digit format;
    ''' NumB is the last NumB in the whole table plus one, so it runs across all voucher types.
    ''' </summary>
    Sub Read_NumB_ACC_D(ByVal NoInv As String, ByRef NumB As Integer, ByRef NumRec As String)
        On Error Resume Next
        Call Read_To_DataSet("SELECT [NumB] FROM ACC_D Where ([NoInv] = '" & SqlStr(NoInv) & "' Or [NoInvE] = '" & SqlStr(NoInv) & "') Order By [NumB], [Number]", "ACC_D", DS)
        ' Four layouts: the year is left out when Users_ACC_T_Year is 0, and the count is
        ' zero-padded only when tUsers_ACC_T_InvDigit holds a format. Example: year 3, part "A",
        ' format "0000" and four matching rows give "3A0005"; with an empty format it becomes
        ' "3A5".
        If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit <> "" Then
            NumRec = Users_ACC_T_Year & Users_ACC_T_Part & (DS.Tables("ACC_D").Rows.Count + 1).ToString(tUsers_ACC_T_InvDigit)
        Else
            If Users_ACC_T_Year = 0 And tUsers_ACC_T_InvDigit <> "" Then
                NumRec = Users_ACC_T_Part & (DS.Tables("ACC_D").Rows.Count + 1).ToString(tUsers_ACC_T_InvDigit)
            Else
                If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit = "" Then
                    NumRec = Users_ACC_T_Year & Users_ACC_T_Part & (DS.Tables("ACC_D").Rows.Count + 1)
                Else
                    NumRec = Users_ACC_T_Part & (DS.Tables("ACC_D").Rows.Count + 1)
                End If
            End If
        End If
        DS.Clear()

        ' Sorting by NumB then Number puts the highest NumB last, which is why the last row is
        ' read rather than the first.
        Call Read_To_DataSet("SELECT [NumB] FROM ACC_D Order By [NumB], [Number]", "ACC_D", DS)
        If DS.Tables("ACC_D").Rows.Count = 0 Then
            NumB = 1
        Else
            ' Val reads the leading number of the stored NumB; an empty table starts the sequence
            ' at 1.
            NumB = Val(DS.Tables("ACC_D").Rows(DS.Tables("ACC_D").Rows.Count - 1).Item("NumB").ToString) + 1
        End If
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Computes the next batch number NumB for a Stock_F document type and, when Users_Check(4) is
    ''' on, a formatted document number NumInv. NoInv is either a numeric type code or a type label:
    ''' codes "0" and "8" share one sequence, codes "1", "2", "4" and "7" each have their own, and
    ''' any other value is matched against the stored labels.
    ''' </summary>
    Sub Read_NumB_Stock_F(ByVal NoInv As String, ByRef NumB As Integer, ByRef NumInv As String)
        On Error Resume Next
        Dim Y As Integer = 0
        Dim X As Integer = 1
        If NoInv = "0" Or NoInv = "8" Then
            Call Read_To_DataSet("Select [NumB] From [Stock_F] Where [CodeInv] = 0 Or [CodeInv] = 8 Order by [NumB], [Number]", "Stock_F", DS)
        Else
            If NoInv = "1" Then
                Call Read_To_DataSet("Select [NumB] From [Stock_F] Where [CodeInv] = 1 Order by [NumB], [Number]", "Stock_F", DS)
            Else
                If NoInv = "2" Then
                    Call Read_To_DataSet("Select [NumB] From [Stock_F] Where [CodeInv] = 2 Order by [NumB], [Number]", "Stock_F", DS)
                Else
                    If NoInv = "4" Then
                        Call Read_To_DataSet("Select [NumB] From [Stock_F] Where [CodeInv] = 4 Order by [NumB], [Number]", "Stock_F", DS)
                    Else
                        If NoInv = "7" Then
                            Call Read_To_DataSet("Select [NumB] From [Stock_F] Where [CodeInv] = 7 Order by [NumB], [Number]", "Stock_F", DS)
                        Else
                            ' Any other NoInv is matched as a label against both language columns,
                            ' so the Arabic and English labels of one type share one sequence.
                            Call Read_To_DataSet("Select [NumB] From [Stock_F] Where ([NoInv] = '" & SqlStr(NoInv) & "' Or [NoInvE] = '" & SqlStr(NoInv) & "') Order by [NumB], [Number]", "Stock_F", DS)
                        End If
                    End If
                End If
            End If
        End If

        ' The last row holds the highest NumB because of the ascending sort; no rows means the
        ' sequence starts at 1.
        If DS.Tables("Stock_F").Rows.Count = 0 Then
            NumB = 1
        Else
            NumB = Val(DS.Tables("Stock_F").Rows(DS.Tables("Stock_F").Rows.Count - 1).Item("NumB").ToString) + 1
        End If
        NumInv = ""
        DS.Clear()
        ' X is the largest Number in the whole table plus one (1 when empty); the types marked
        ' below with Y = 2 or Y = 4 are numbered with X instead of NumB.
        Call Read_To_DataSet("Select [Number] From [Stock_F] Order by [Number] DESC", "Stock_F", DS)
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            X = Val(DS.Tables("Stock_F").Rows(0).Item("Number").ToString) + 1
        End If
        If Users_Check(4) = True Then
            ' Each label gets a one-digit type prefix, and Y marks the types whose number comes
            ' from the table-wide X. A label not listed keeps an empty prefix.
            Select Case NoInv
                Case "إخراج", "Products Out"
                    NumInv = "1" : Y = 2
                Case "مر.إخراج", "Returned Out"
                    NumInv = "2" : Y = 2
                Case "إدخال", "Products In"
                    NumInv = "3"
                Case "إخراج أمانات", "Secretariats Out"
                    NumInv = "4"
                Case "إدخال أمانات", "Secretariats In"
                    NumInv = "5"
                Case "4"
                    NumInv = "6" : Y = 4
            End Select
            ' Example for Products Out: year 9, prefix "1", part "-", format "000" and X = 42 give
            ' "91-042". The last layout uses neither year nor prefix, only part and number.
            If Y = 2 Or Y = 4 Then
                If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit <> "" Then
                    NumInv = Users_ACC_T_Year & NumInv & Users_ACC_T_Part & X.ToString(tUsers_ACC_T_InvDigit)
                Else
                    If Users_ACC_T_Year = 0 And tUsers_ACC_T_InvDigit <> "" Then
                        NumInv = NumInv & Users_ACC_T_Part & X.ToString(tUsers_ACC_T_InvDigit)
                    Else
                        If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit = "" Then
                            NumInv = Users_ACC_T_Year & NumInv & Users_ACC_T_Part & X
                        Else
                            NumInv = Users_ACC_T_Part & X
                        End If
                    End If
                End If
            Else
                ' Same four layouts, numbered by the type's own NumB: Products In with year 9,
                ' part "-", format "000" and NumB 12 gives "93-012".
                If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit <> "" Then
                    NumInv = Users_ACC_T_Year & NumInv & Users_ACC_T_Part & NumB.ToString(tUsers_ACC_T_InvDigit)
                Else
                    If Users_ACC_T_Year = 0 And tUsers_ACC_T_InvDigit <> "" Then
                        NumInv = NumInv & Users_ACC_T_Part & NumB.ToString(tUsers_ACC_T_InvDigit)
                    Else
                        If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit = "" Then
                            NumInv = Users_ACC_T_Year & NumInv & Users_ACC_T_Part & NumB
                        Else
                            NumInv = Users_ACC_T_Part & NumB
                        End If
                    End If
                End If
            End If
        End If

        DS.Clear()
    End Sub
    ''' <summary>
    ''' Batch numbering for CodeInv 0 and 8 that counts only rows whose SSendE is 'Confirm', so the
    ''' number advances with confirmed documents alone. NumInv is built from year, part and NumB
    ''' with no type prefix, because it starts as empty text.
    ''' </summary>
    Sub Read_Send_NumB_Stock_F(ByVal NoInv As String, ByRef NumB As Integer, ByRef NumInv As String)
        On Error Resume Next
        Call Read_To_DataSet("Select [NumB] From [Stock_F] Where ([CodeInv] = 0 Or [CodeInv] = 8) And [SSendE] = 'Confirm' Order by [NumB], [Number]", "Stock_F", DS)

        If DS.Tables("Stock_F").Rows.Count = 0 Then
            NumB = 1
        Else
            NumB = Val(DS.Tables("Stock_F").Rows(DS.Tables("Stock_F").Rows.Count - 1).Item("NumB").ToString) + 1
        End If
        NumInv = ""
        If Users_Check(4) = True Then
            If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit <> "" Then
                NumInv = Users_ACC_T_Year & NumInv & Users_ACC_T_Part & NumB.ToString(tUsers_ACC_T_InvDigit)
            Else
                If Users_ACC_T_Year = 0 And tUsers_ACC_T_InvDigit <> "" Then
                    NumInv = NumInv & Users_ACC_T_Part & NumB.ToString(tUsers_ACC_T_InvDigit)
                Else
                    If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit = "" Then
                        NumInv = Users_ACC_T_Year & NumInv & Users_ACC_T_Part & NumB
                    Else
                        NumInv = Users_ACC_T_Part & NumB
                    End If
                End If
            End If
        End If

        DS.Clear()
    End Sub
    ''' <summary>
    ''' Next PayTime sequence number within one day: rows of the same document-type group as in
    ''' Read_NumB_Stock_F, the same TPay (either language column) and exactly the same Date. Codes
    ''' "4" and "7" have no case of their own here and are matched as labels against NoInv/NoInvE.
    ''' </summary>
    Sub Read_PayTime_Stock_F(ByVal NoInv As String, ByVal SDate As Date, ByVal TPay As String, ByRef PayTime As String)
        On Error Resume Next
        If NoInv = "0" Or NoInv = "8" Then
            ' SQL Server and MySQL take the date as a quoted string, Access as a #...# literal;
            ' the text comes from R_Date. For any other DatabaseType no query runs.
            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                Call Read_To_DataSet("Select [PayTime] From [Stock_F] Where ([CodeInv] = 0 Or [CodeInv] = 8) And ([TPay] = '" & SqlStr(TPay) & "' Or [TPayE] = '" & SqlStr(TPay) & "') And [Date] = '" & Format(SDate, R_Date) & "' Order by [PayTime], [Number]", "Stock_F", DS)
            Else
                If DatabaseType = DBType.Access Then
                    Call Read_To_DataSet("Select [PayTime] From [Stock_F] Where ([CodeInv] = 0 Or [CodeInv] = 8) And ([TPay] = '" & SqlStr(TPay) & "' Or [TPayE] = '" & SqlStr(TPay) & "') And [Date] = #" & Format(SDate, R_Date) & "# Order by [PayTime], [Number]", "Stock_F", DS)
                End If
            End If
        Else
            If NoInv = "1" Then
                If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                    Call Read_To_DataSet("Select [PayTime] From [Stock_F] Where [CodeInv] = 1 And ([TPay] = '" & SqlStr(TPay) & "' Or [TPayE] = '" & SqlStr(TPay) & "') And [Date] = '" & Format(SDate, R_Date) & "' Order by [PayTime], [Number]", "Stock_F", DS)
                Else
                    If DatabaseType = DBType.Access Then
                        Call Read_To_DataSet("Select [PayTime] From [Stock_F] Where [CodeInv] = 1 And ([TPay] = '" & SqlStr(TPay) & "' Or [TPayE] = '" & SqlStr(TPay) & "') And [Date] = #" & Format(SDate, R_Date) & "# Order by [PayTime], [Number]", "Stock_F", DS)
                    End If
                End If
            Else
                If NoInv = "2" Then
                    If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                        Call Read_To_DataSet("Select [PayTime] From [Stock_F] Where [CodeInv] = 2 And ([TPay] = '" & SqlStr(TPay) & "' Or [TPayE] = '" & SqlStr(TPay) & "') And [Date] = '" & Format(SDate, R_Date) & "' Order by [PayTime], [Number]", "Stock_F", DS)
                    Else
                        If DatabaseType = DBType.Access Then
                            Call Read_To_DataSet("Select [PayTime] From [Stock_F] Where [CodeInv] = 2 And ([TPay] = '" & SqlStr(TPay) & "' Or [TPayE] = '" & SqlStr(TPay) & "') And [Date] = #" & Format(SDate, R_Date) & "# Order by [PayTime], [Number]", "Stock_F", DS)
                        End If
                    End If
                Else
                    If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                        Call Read_To_DataSet("Select [PayTime] From [Stock_F] Where ([NoInv] = '" & SqlStr(NoInv) & "' Or [NoInvE] = '" & SqlStr(NoInv) & "') And ([TPay] = '" & SqlStr(TPay) & "' Or [TPayE] = '" & SqlStr(TPay) & "') And [Date] = '" & Format(SDate, R_Date) & "' Order by [PayTime], [Number]", "Stock_F", DS)
                    Else
                        If DatabaseType = DBType.Access Then
                            Call Read_To_DataSet("Select [PayTime] From [Stock_F] Where ([NoInv] = '" & SqlStr(NoInv) & "' Or [NoInvE] = '" & SqlStr(NoInv) & "') And ([TPay] = '" & SqlStr(TPay) & "' Or [TPayE] = '" & SqlStr(TPay) & "') And [Date] = #" & Format(SDate, R_Date) & "# Order by [PayTime], [Number]", "Stock_F", DS)
                        End If
                    End If
                End If
            End If
        End If
        ' PayTime is a String; the number is converted on assignment, e.g. a last PayTime of 3
        ' gives "4".
        If DS.Tables("Stock_F").Rows.Count = 0 Then
            PayTime = 1
        Else
            PayTime = Val(DS.Tables("Stock_F").Rows(DS.Tables("Stock_F").Rows.Count - 1).Item("PayTime").ToString) + 1
        End If

        DS.Clear()
    End Sub
    ''' <summary>
    ''' Earliest and latest Date in STable, found by sorting ascending and taking the first and last
    ''' rows; with no rows both become today's date. The values pass through ToString and back to
    ''' Date, so the current culture must be able to read its own date text.
    ''' </summary>
    Sub Get_Dates(ByRef F_Date As Date, ByRef T_Date As Date, ByVal STable As String)
        On Error Resume Next
        Call Read_To_DataSet("SELECT [Date] FROM " & STable & " Order By [Date]", STable, DS)
        If DS.Tables(STable).Rows.Count > 0 Then
            F_Date = DS.Tables(STable).Rows(0).Item("Date").ToString
            T_Date = DS.Tables(STable).Rows(DS.Tables(STable).Rows.Count - 1).Item("Date").ToString
        Else
            F_Date = Now.Date
            T_Date = Now.Date
        End If
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Same as Get_Dates for any date column SS_Date. SWhere is appended right after the table
    ''' name, so it must be empty or begin with a space and the Where keyword, e.g. " Where [Kind] =
    ''' 1".
    ''' </summary>
    Sub Get_Dates_As_Name(ByRef F_Date As Date, ByRef T_Date As Date, ByVal STable As String, ByVal SS_Date As String, ByVal SWhere As String)
        On Error Resume Next
        Call Read_To_DataSet("SELECT [" & SS_Date & "] FROM " & STable & SWhere & " Order By [" & SS_Date & "]", STable, DS)
        If DS.Tables(STable).Rows.Count > 0 Then
            F_Date = DS.Tables(STable).Rows(0).Item(SS_Date).ToString
            T_Date = DS.Tables(STable).Rows(DS.Tables(STable).Rows.Count - 1).Item(SS_Date).ToString
        Else
            F_Date = Now.Date
            T_Date = Now.Date
        End If
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Price of item CodeB from the price list named by TSale, converted to the caller's currency.
    ''' When the item's currency differs from Money, a rate is found either in the currency table
    ''' ACC_Y (Ok True) or in the document's rate row in Stock_D for t_NumInv (Ok False). The stored
    ''' price is multiplied by the ratio of the two rates and rounded to Users_Digits; a label with
    ''' no case gives 0.
    ''' </summary>
    Function Get_Price(ByVal CodeB As String, ByVal SType As String, ByVal TSale As String, ByVal SolM As Double, ByVal Money As String, ByVal Ok As Boolean) As Double
        On Error Resume Next
        Dim STypeS As String = ""
        ' Starts equal to SolM so that, when the currencies match or no rate row is found, the
        ' ratio computed below is 1.
        Dim CSolM As Double = SolM
        Get_Price = 0

        Call Read_To_DataSet("Select * FROM [Stock_A] Where [Code] = '" & SqlStr(CodeB) & "'", "Stock_A", DS)
        If DS.Tables("Stock_A").Rows(0).Item("Money").ToString <> Money Then
            If Ok = True Then
                ' The item's own currency is the key for the rate lookup.
                Call Read_To_DataSet("SELECT * FROM [ACC_Y] Where [Money] = '" & SqlStr(DS.Tables("Stock_A").Rows(0).Item("Money").ToString) & "'", "ACC_Y", DS)
                If DS.Tables("ACC_Y").Rows.Count > 0 Then
                    CSolM = DS.Tables("ACC_Y").Rows(0).Item("SolM").ToString
                End If
                ' Only the rate table is cleared; the Stock_A row is still needed for the price
                ' columns read below.
                DS.Tables("ACC_Y").Clear()
            Else
                ' The Stock_D row with empty CodeB for this currency and document supplies the
                ' rate.
                Call Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & SqlStr(DS.Tables("Stock_A").Rows(0).Item("Money").ToString) & "' And [NumInv] = " & t_NumInv, "Stock_D", DS)
                If DS.Tables("Stock_D").Rows.Count > 0 Then
                    CSolM = DS.Tables("Stock_D").Rows(0).Item("SolM").ToString
                End If
                DS.Tables("Stock_D").Clear()
            End If
        End If

        ' Users_Check(33) chooses which way the rates divide. Example: item currency rate 15,
        ' document rate 3; with the flag off the ratio is 3 / 15 = 0.2, so a stored price of 100
        ' becomes 20; with it on the ratio is 5 and the price 500.
        If Users_Check(33) = True Then
            CSolM = Math.Round(CSolM / SolM, 5)
        Else
            CSolM = Math.Round(SolM / CSolM, 5)
        End If

        ' STypeS is "1" when SType is the item's second unit (Type2) and "0" otherwise; it forms
        ' column names such as Sale01 versus Sale11.
        If DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = SType Then STypeS = "1" Else STypeS = "0"
        Select Case TSale
            Case "آخر سعر شراء", "Last Purchases Price"
                Get_Price = DS.Tables("Stock_A").Rows(0).Item("Pur" & STypeS & "1").ToString
            Case "آخر سعر تكلفة", "Last Cost Price"
                Get_Price = DS.Tables("Stock_A").Rows(0).Item("Pur" & STypeS & "2").ToString
            Case "أعلى سعر تكلفة", "Maximum Cost Price"
                Get_Price = DS.Tables("Stock_A").Rows(0).Item("Pur" & STypeS & "3").ToString
            Case "وسطي التكلفة", "Average Cost"
                Get_Price = DS.Tables("Stock_A").Rows(0).Item("Pur" & STypeS & "4").ToString
            Case "أدنى سعر تكلفة", "Minimum Cost Price"
                Get_Price = DS.Tables("Stock_A").Rows(0).Item("Pur" & STypeS & "5").ToString
            Case "سعر تكلفة ثابت", "Fixed Cost Price"
                Get_Price = DS.Tables("Stock_A").Rows(0).Item("Pur" & STypeS & "6").ToString
            Case "جملة", "Wholesale Price"
                Get_Price = DS.Tables("Stock_A").Rows(0).Item("Sale" & STypeS & "1").ToString
            Case "نصف جملة", "Semi-Wholesale Price"
                Get_Price = DS.Tables("Stock_A").Rows(0).Item("Sale" & STypeS & "2").ToString
            Case "موزع", "Distributor Price"
                Get_Price = DS.Tables("Stock_A").Rows(0).Item("Sale" & STypeS & "3").ToString
            Case "تصدير", "Export Price"
                Get_Price = DS.Tables("Stock_A").Rows(0).Item("Sale" & STypeS & "4").ToString
            Case "مفرق", "Retail"
                Get_Price = DS.Tables("Stock_A").Rows(0).Item("Sale" & STypeS & "5").ToString
            ' Empty TSale falls back to the consumer price columns.
            Case "المستهلك", "Consumer Price", ""
                Get_Price = DS.Tables("Stock_A").Rows(0).Item("Sale" & STypeS & "6").ToString
            ' Here STypeS + 1 is numeric addition, so the first unit reads LSale1 and the second
            ' LSale2.
            Case "آخر سعر مبيع", "آخر سعر", "Last Price", "Last Sale Price"
                Get_Price = DS.Tables("Stock_A").Rows(0).Item("LSale" & (STypeS + 1)).ToString
            Case "أعلى سعر مبيع", "Maximum Sale Price"
                Get_Price = DS.Tables("Stock_A").Rows(0).Item("OSale" & (STypeS + 1)).ToString
            Case "أدنى سعر مبيع", "Minimum Sale Price"
                Get_Price = DS.Tables("Stock_A").Rows(0).Item("WSale" & (STypeS + 1)).ToString
            Case "وسطي سعر المبيع", "Average Sale Price"
                Get_Price = DS.Tables("Stock_A").Rows(0).Item("ASale" & (STypeS + 1)).ToString
        End Select
        DS.Clear()

        ' Rounded after conversion; e.g. 12.3456 with Users_Digits 2 gives 12.35.
        Get_Price = Math.Round(Get_Price * CSolM, Users_Digits)
    End Function
    ''' <summary>
    ''' Unit price for a document line. For the "Last Price" label with an account code SCode, the
    ''' latest UPrice charged to that account for the same item, unit and currency is used;
    ''' otherwise, or when no such line exists, the result comes from Get_Price.
    ''' </summary>
    Function Get_UPrice(ByVal CodeB As String, ByVal SCode As String, ByVal SType As String, ByVal TSale As String, ByVal SolM As Double, ByVal Money As String, ByVal Ok As Boolean) As Double
        On Error Resume Next
        If (TSale = "آخر سعر" Or TSale = "Last Price") And SCode <> "" Then
            ' Newest first, so row 0 is the most recent line for this account, item, unit and
            ' currency.
            Call Read_To_DataSet("Select * FROM [Stock_D] Where [CodeA] = '" & SqlStr(SCode) & "' And [CodeB] = '" & SqlStr(CodeB) & "' And [Type] = '" & SqlStr(SType) & "' And [Money] = '" & SqlStr(Money) & "' Order By [Date] DESC", "Stock_D", DS)
            If DS.Tables("Stock_D").Rows.Count > 0 Then
                Get_UPrice = DS.Tables("Stock_D").Rows(0).Item("UPrice").ToString
                DS.Clear()
            Else
                ' DS is cleared before Get_Price runs because Get_Price fills the same DataSet and
                ' reads row 0 of its tables.
                DS.Clear()
                Get_UPrice = Get_Price(CodeB, SType, TSale, SolM, Money, Ok)
            End If
        Else
            Get_UPrice = Get_Price(CodeB, SType, TSale, SolM, Money, Ok)
        End If
    End Function
    ''' <summary>
    ''' Fills a combo with the distinct values of one column; Group By removes duplicates and the
    ''' list is cleared first. Unlike most routines here, no On Error handler is set.
    ''' </summary>
    Sub Read_Text(ByRef Text As ComboBox, ByVal STable As String, ByVal FieldName As String)
        Call Read_To_DataSet("SELECT [" & FieldName & "] FROM " & STable & " Group By [" & FieldName & "]", STable, DS)
        Text.Items.Clear()
        For X As Integer = 0 To DS.Tables(STable).Rows.Count - 1
            Text.Items.Add(DS.Tables(STable).Rows(X).Item(FieldName).ToString)
        Next X
        DS.Clear()
    End Sub
    ''' <summary>
    ''' SWhere is inserted between the table name and Group By, so it must be empty or begin with a
    ''' space, as in " Where [Kind] = 1".
    ''' </summary>
    Sub Read_Text_Where(ByRef Text As ComboBox, ByVal STable As String, ByVal FieldName As String, ByVal SWhere As String)
        Call Read_To_DataSet("SELECT [" & FieldName & "] FROM " & STable & SWhere & " Group By [" & FieldName & "]", STable, DS)
        Text.Items.Clear()
        For X As Integer = 0 To DS.Tables(STable).Rows.Count - 1
            Text.Items.Add(DS.Tables(STable).Rows(X).Item(FieldName).ToString)
        Next X
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Serial numbers for one item code, or for all items when SCode is empty.
    ''' </summary>
    Sub Read_Serial(ByRef Text As ComboBox, ByVal SCode As String)
        If SCode <> "" Then
            Call Read_To_DataSet("SELECT [Serial] FROM [Stock_G] Where [Code] = '" & SqlStr(SCode) & "' Group By [Serial]", "Stock_G", DS)
        Else
            Call Read_To_DataSet("SELECT [Serial] FROM [Stock_G] Group By [Serial]", "Stock_G", DS)
        End If
        Text.Items.Clear()
        For X As Integer = 0 To DS.Tables("Stock_G").Rows.Count - 1
            Text.Items.Add(DS.Tables("Stock_G").Rows(X).Item("Serial").ToString)
        Next X
        DS.Clear()
    End Sub
    Sub Read_Ras(ByRef KindR As ComboBox)
        Call Read_To_DataSet("SELECT * FROM [ACC_Z] Order By [Ras]", "ACC_Z", DS)
        KindR.Items.Clear()
        ' The blank first entry lets the user pick no value.
        KindR.Items.Add("")
        For X As Integer = 0 To DS.Tables("ACC_Z").Rows.Count - 1
            KindR.Items.Add(DS.Tables("ACC_Z").Rows(X).Item("Ras").ToString)
        Next X
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Store-group names from Stock_W sorted by name; Read_Group loads the same list.
    ''' </summary>
    Sub Read_SGroup(ByRef SGroup As ComboBox)
        Call Read_To_DataSet("SELECT * FROM [Stock_W] Order By [Name]", "Stock_W", DS)
        SGroup.Items.Clear()
        For X As Integer = 0 To DS.Tables("Stock_W").Rows.Count - 1
            SGroup.Items.Add(DS.Tables("Stock_W").Rows(X).Item("Name").ToString)
        Next X
        DS.Clear()
    End Sub
    Sub Read_Group(ByRef SGroup As ComboBox)
        Call Read_To_DataSet("SELECT * FROM [Stock_W] Order By [Name]", "Stock_W", DS)
        SGroup.Items.Clear()
        For X As Integer = 0 To DS.Tables("Stock_W").Rows.Count - 1
            SGroup.Items.Add(DS.Tables("Stock_W").Rows(X).Item("Name").ToString)
        Next X
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Store names from Stock_V sorted by name.
    ''' </summary>
    Sub Read_Stock(ByRef Stock As ComboBox)
        Call Read_To_DataSet("SELECT * FROM [Stock_V] Order By [Name]", "Stock_V", DS)
        Stock.Items.Clear()
        For X As Integer = 0 To DS.Tables("Stock_V").Rows.Count - 1
            Stock.Items.Add(DS.Tables("Stock_V").Rows(X).Item("Name").ToString)
        Next X
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Currency names from ACC_Y in Number order.
    ''' </summary>
    Sub Read_SMoney(ByRef SMoney As ComboBox)
        Call Read_To_DataSet("SELECT * FROM [ACC_Y] Order By [Number]", "ACC_Y", DS)
        SMoney.Items.Clear()
        For X As Integer = 0 To DS.Tables("ACC_Y").Rows.Count - 1
            SMoney.Items.Add(DS.Tables("ACC_Y").Rows(X).Item("Money").ToString)
        Next X
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Loads three lists from ACC_Y in Number order; index X in each list comes from the same row,
    ''' so a currency's RMoney and SolM are found by its index in SMoney.
    ''' </summary>
    Sub Read_Money(ByRef SMoney As ComboBox, ByRef RMoney As ListBox, ByRef SolM As ListBox)
        Call Read_To_DataSet("SELECT * FROM [ACC_Y] Order By [Number]", "ACC_Y", DS)
        SMoney.Items.Clear() : RMoney.Items.Clear() : SolM.Items.Clear()
        For X As Integer = 0 To DS.Tables("ACC_Y").Rows.Count - 1
            SMoney.Items.Add(DS.Tables("ACC_Y").Rows(X).Item("Money").ToString)
            RMoney.Items.Add(DS.Tables("ACC_Y").Rows(X).Item("RMoney").ToString)
            SolM.Items.Add(DS.Tables("ACC_Y").Rows(X).Item("SolM").ToString)
        Next X
        DS.Clear()
    End Sub
    ''' <summary>
    ''' The item's two units: index 0 holds Type1 and index 1 holds Type2; an unknown code leaves
    ''' the list empty.
    ''' </summary>
    Sub Read_Type(ByRef SType As ComboBox, ByVal SCode As String)
        On Error Resume Next
        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlStr(SCode) & "'", "Stock_A", DS)
        SType.Items.Clear()
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            SType.Items.Add(DS.Tables("Stock_A").Rows(0).Item("Type1").ToString)
            SType.Items.Add(DS.Tables("Stock_A").Rows(0).Item("Type2").ToString)
        End If
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Distinct unit names across all items: every Type1 first, then each Type2 not already in the
    ''' list.
    ''' </summary>
    Sub Read_SType(ByRef SType As ComboBox)
        On Error Resume Next

        Call Read_To_DataSet("SELECT [Type1] FROM [Stock_A] Group By [Type1]", "Stock_A", DS)
        SType.Items.Clear()
        For X As Integer = 0 To DS.Tables("Stock_A").Rows.Count - 1
            SType.Items.Add(DS.Tables("Stock_A").Rows(X).Item("Type1").ToString)
        Next X
        DS.Clear()

        ' Second pass over Type2; each value is checked against the entries already added, so a
        ' name used as Type1 on one item and Type2 on another appears once.
        Call Read_To_DataSet("SELECT [Type2] FROM [Stock_A] Group By [Type2]", "Stock_A", DS)
        For X As Integer = 0 To DS.Tables("Stock_A").Rows.Count - 1
            ' PassGo serves as the not-yet-listed marker for one Type2 value and turns False on
            ' the first match.
            PassGo = True
            For Y As Integer = 0 To SType.Items.Count - 1
                If SType.Items(Y) = DS.Tables("Stock_A").Rows(X).Item("Type2").ToString Then PassGo = False : Exit For
            Next Y
            If PassGo = True Then SType.Items.Add(DS.Tables("Stock_A").Rows(X).Item("Type2").ToString)
        Next X
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Fixed payment-method choices in a fixed order.
    ''' </summary>
    Sub Read_MOfPay(ByRef ACombo1 As ComboBox)
        ACombo1.Items.Clear()
        ACombo1.Items.Add(" Cheques")
        ACombo1.Items.Add("Cash")
        ACombo1.Items.Add("Bank")
    End Sub
    ''' <summary>
    ''' Blank first entry, then each printer installed on the machine by name.
    ''' </summary>
    Sub Read_Printer(ByRef Kind As ComboBox)
        Dim sPrinter As String
        Kind.Items.Clear()
        Kind.Items.Add("")
        If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
            For Each sPrinter In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                Kind.Items.Add(sPrinter)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Maps a price-list label in either language to the column names for the first unit (SPrice1)
    ''' and the second unit (SPrice2), written into shared variables. A label not listed leaves both
    ''' as they were, and SalePrice itself is not changed. Unlike Get_Price, this also covers the
    ''' two opening-period prices.
    ''' </summary>
    Sub Get_Prices(ByRef SalePrice As String)
        Select Case SalePrice
            Case "جملة", "Wholesale Price" : SPrice1 = "Sale01" : SPrice2 = "Sale11"
            Case "نصف جملة", "Semi-Wholesale Price" : SPrice1 = "Sale02" : SPrice2 = "Sale12"
            Case "موزع", "Distributor Price" : SPrice1 = "Sale03" : SPrice2 = "Sale13"
            Case "تصدير", "Export Price" : SPrice1 = "Sale04" : SPrice2 = "Sale14"
            Case "مفرق", "Retail" : SPrice1 = "Sale05" : SPrice2 = "Sale15"
            ' Empty text maps to the consumer price, as in Get_Price.
            Case "المستهلك", "Consumer Price", "" : SPrice1 = "Sale06" : SPrice2 = "Sale16"
            Case "آخر سعر مبيع", "آخر سعر", "Last Price", "Last Sale Price" : SPrice1 = "LSale1" : SPrice2 = "LSale2"
            Case "أعلى سعر مبيع", "Maximum Sale Price" : SPrice1 = "OSale1" : SPrice2 = "OSale2"
            Case "وسطي سعر المبيع", "Average Sale Price" : SPrice1 = "ASale1" : SPrice2 = "ASale2"
            Case "أدنى سعر مبيع", "Minimum Sale Price" : SPrice1 = "WSale1" : SPrice2 = "WSale2"
            Case "آخر سعر شراء", "Last Purchases Price" : SPrice1 = "Pur01" : SPrice2 = "Pur11"
            Case "آخر سعر تكلفة", "Last Cost Price" : SPrice1 = "Pur02" : SPrice2 = "Pur12"
            Case "أعلى سعر تكلفة", "Maximum Cost Price" : SPrice1 = "Pur03" : SPrice2 = "Pur13"
            Case "وسطي التكلفة", "Average Cost" : SPrice1 = "Pur04" : SPrice2 = "Pur14"
            Case "أدنى سعر تكلفة", "Minimum Cost Price" : SPrice1 = "Pur05" : SPrice2 = "Pur15"
            Case "سعر تكلفة ثابت", "Fixed Cost Price" : SPrice1 = "Pur06" : SPrice2 = "Pur16"
            ' Opening-period prices use PurF columns: the digit after PurF picks the unit and the
            ' last digit picks purchase (1) or cost (2).
            Case "شراء أول المدة", "Opening Purchase Price" : SPrice1 = "PurF11" : SPrice2 = "PurF21"
            Case "تكلفة أول المدة", "Opening Cost Price" : SPrice1 = "PurF12" : SPrice2 = "PurF22"
        End Select
    End Sub
    ''' <summary>
    ''' Fills the price-list choices in the active language: sale lists when Users_CheckL(18) is
    ''' set, cost lists when Users_CheckL(17) is set, both, or neither. The texts must match the
    ''' Case labels in Get_Price, Get_Prices and To_English exactly, or the chosen list is not
    ''' recognised there.
    ''' </summary>
    Sub Read_TSale(ByRef Combo1 As ComboBox)
        Combo1.Items.Clear()
        If Users_CheckL(18) = True Then
            If xLang = 0 Then
                Combo1.Items.Add("جملة")
                Combo1.Items.Add("نصف جملة")
                Combo1.Items.Add("موزع")
                Combo1.Items.Add("تصدير")
                Combo1.Items.Add("مفرق")
                Combo1.Items.Add("المستهلك")
                Combo1.Items.Add("آخر سعر")
                Combo1.Items.Add("آخر سعر مبيع")
                Combo1.Items.Add("أعلى سعر مبيع")
                Combo1.Items.Add("أدنى سعر مبيع")
                Combo1.Items.Add("وسطي سعر المبيع")
            Else
                Combo1.Items.Add("Wholesale Price")
                Combo1.Items.Add("Semi-Wholesale Price")
                Combo1.Items.Add("Distributor Price")
                Combo1.Items.Add("Export Price")
                Combo1.Items.Add("Retail")
                Combo1.Items.Add("Consumer Price")
                Combo1.Items.Add("Last Price")
                Combo1.Items.Add("Last Sale Price")
                Combo1.Items.Add("Maximum Sale Price")
                Combo1.Items.Add("Minimum Sale Price")
                Combo1.Items.Add("Average Sale Price")
            End If
        End If

        If Users_CheckL(17) = True Then
            If xLang = 0 Then
                Combo1.Items.Add("آخر سعر شراء")
                Combo1.Items.Add("آخر سعر تكلفة")
                Combo1.Items.Add("أعلى سعر تكلفة")
                Combo1.Items.Add("وسطي التكلفة")
                Combo1.Items.Add("أدنى سعر تكلفة")
                Combo1.Items.Add("سعر تكلفة ثابت")
                Combo1.Items.Add("شراء أول المدة")
                Combo1.Items.Add("تكلفة أول المدة")
            Else
                Combo1.Items.Add("Last Purchases Price")
                Combo1.Items.Add("Last Cost Price")
                Combo1.Items.Add("Maximum Cost Price")
                Combo1.Items.Add("Average Cost")
                Combo1.Items.Add("Minimum Cost Price")
                Combo1.Items.Add("Fixed Cost Price")
                Combo1.Items.Add("Opening Purchase Price")
                Combo1.Items.Add("Opening Cost Price")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Appends account choices to TPay without clearing it: the accounts sharing a parent CodeR
    ''' with Users_Code1's account, then those under Users_Text05's parent when that is a different
    ''' parent. Each entry is Code followed by Name, cut to 20 characters, and accounts whose NoName
    ''' is True are left out.
    ''' </summary>
    Sub Add_TPay(ByRef TPay As ComboBox)
        On Error Resume Next
        ' tCodeR remembers the first parent so the second block does not add the same accounts
        ' again.
        tCodeR = ""
        If Users_Code1 <> "" Then
            Call Read_To_DataSet("SELECT * FROM ACC_A Where [Code] = '" & SqlStr(Users_Code1) & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                tCodeR = DS.Tables("ACC_A").Rows(0).Item("CodeR").ToString
                DS.Clear()
                Call Read_To_DataSet("SELECT * FROM ACC_A Where [CodeR] = '" & SqlStr(tCodeR) & "' Order By [Code]", "ACC_A", DS)
                For Y As Integer = 0 To DS.Tables("ACC_A").Rows.Count - 1
                    ' The NoName text is compared with False, which converts it to Boolean first.
                    If DS.Tables("ACC_A").Rows(Y).Item("NoName").ToString = False Then
                        ' Mid(..., 1, 20) keeps at most the first 20 characters, so after a
                        ' four-digit code only 16 name characters remain.
                        TPay.Items.Add(Mid(DS.Tables("ACC_A").Rows(Y).Item("Code").ToString & DS.Tables("ACC_A").Rows(Y).Item("Name").ToString, 1, 20))
                    End If
                Next Y
            End If
            DS.Clear()
        End If
        If Users_Text05 <> "" Then
            Call Read_To_DataSet("SELECT * FROM ACC_A Where [Code] = '" & SqlStr(Users_Text05) & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                ' Skipped when Users_Text05's parent is the one already listed.
                If tCodeR <> DS.Tables("ACC_A").Rows(0).Item("CodeR").ToString Then
                    tCodeR = DS.Tables("ACC_A").Rows(0).Item("CodeR").ToString
                    DS.Clear()
                    Call Read_To_DataSet("SELECT * FROM ACC_A Where [CodeR] = '" & SqlStr(tCodeR) & "' Order By [Code]", "ACC_A", DS)
                    For Y As Integer = 0 To DS.Tables("ACC_A").Rows.Count - 1
                        If DS.Tables("ACC_A").Rows(Y).Item("NoName").ToString = False Then
                            TPay.Items.Add(Mid(DS.Tables("ACC_A").Rows(Y).Item("Code").ToString & DS.Tables("ACC_A").Rows(Y).Item("Name").ToString, 1, 20))
                        End If
                    Next Y
                End If
            End If
            DS.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Current quantity of one item in one store for a given measure, colour and Pay value. Stock_2
    ''' keeps both units in one row, so SNumNow1 is returned when SType is the row's Type1 and
    ''' SNumNow2 otherwise, rounded to Users_Digits; no row gives 0. Only the Stock_2 table is
    ''' cleared.
    ''' </summary>
    Function Read_Balance(ByVal SCode As String, ByVal Stock As String, ByVal Mensure As String, ByVal SColor As String, ByVal SType As String, ByVal Pay As String) As Double
        On Error Resume Next
        Call Read_To_DataSet("SELECT [Type1], [SNumNow1], [Type2], [SNumNow2] FROM [Stock_2] Where [Code] = '" & SqlStr(SCode) & "' And [Stock] = '" & SqlStr(Stock) & "' And [Mensure] = '" & SqlStr(Mensure) & "' And [Color] = '" & SqlStr(SColor) & "' And [Pay] = '" & SqlStr(Pay) & "'", "Stock_2", DS)
        If DS.Tables("Stock_2").Rows.Count > 0 Then
            ' Comparing with Type1 decides which unit the caller asked for.
            If DS.Tables("Stock_2").Rows(0).Item("Type1").ToString = SType Then
                Read_Balance = Math.Round(Val(DS.Tables("Stock_2").Rows(0).Item("SNumNow1").ToString), Users_Digits)
            Else
                Read_Balance = Math.Round(Val(DS.Tables("Stock_2").Rows(0).Item("SNumNow2").ToString), Users_Digits)
            End If
        Else
            Read_Balance = 0
        End If
        DS.Tables("Stock_2").Clear()
    End Function
    ''' <summary>
    ''' English item name for SCode; as a side effect sets tKg to the item's weight for unit SType
    ''' through Read_KG, or to empty text when the item is not found.
    ''' </summary>
    Function Read_NameE(ByVal SCode As String, ByVal SType As String) As String
        On Error Resume Next
        Call Read_To_DataSet("SELECT [NameE], [Type1], [GCode], [NumType] FROM [Stock_A] Where [Code] = '" & SqlStr(SCode) & "'", "Stock_A", DS)
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            ' tKg is a variable outside this function, so callers read the weight from there
            ' rather than from the return value.
            tKg = Read_KG(DS, 0, SType)
            Read_NameE = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
        Else
            Read_NameE = ""
            tKg = ""
        End If
        DS.Tables("Stock_A").Clear()
    End Function
    ''' <summary>
    ''' Weight from row X of the Stock_A table in tDS. With Users_Check(11) on, the second unit's
    ''' weight is GCode divided by NumType and rounded to 3 places, e.g. GCode 12 and NumType 24
    ''' give 0.5; the first unit, or the flag off, returns GCode as is. No rows gives 0.
    ''' </summary>
    Function Read_KG(ByVal tDS As DataSet, ByVal X As Integer, ByVal SType As String) As Double
        On Error Resume Next
        If tDS.Tables("Stock_A").Rows.Count > 0 Then
            If Users_Check(11) = True Then
                If SType = tDS.Tables("Stock_A").Rows(X).Item("Type1").ToString Then
                    Read_KG = Val(tDS.Tables("Stock_A").Rows(X).Item("GCode").ToString)
                Else
                    Read_KG = Math.Round(Val(tDS.Tables("Stock_A").Rows(X).Item("GCode").ToString) / Val(tDS.Tables("Stock_A").Rows(X).Item("NumType").ToString), 3)
                End If
            Else
                Read_KG = Val(tDS.Tables("Stock_A").Rows(X).Item("GCode").ToString)
            End If
        Else
            Read_KG = 0
        End If
    End Function
    ''' <summary>
    ''' Translates a stored Arabic label to its English form; text with no match, including labels
    ''' already in English, comes back unchanged. Entries must stay paired with To_Arabic so that a
    ''' label survives a round trip.
    ''' </summary>
    Function To_English(ByVal SS As String) As String
        Select Case SS
            Case "زبون تجزئة" : Return "Retail Customer"
            Case "زبون جملة" : Return "Wholesale Customer"
            Case "كبار الزبائن" : Return "Top Customers"
            Case "فريق التجزئة" : Return "Retail Team"
            Case "فريق الجملة" : Return "Wholesale Team"
            Case "كبار الزبائن" : Return "Top Customers"
            Case "فريق الترويج" : Return "Promotion Team"
            Case "التشغيل" : Return "Operating Account"
            Case "المتاجرة" : Return "Trading Account"
            Case "الأرباح والخسائر" : Return "Gains & Losses"
            Case "الميزانية" : Return "Balance Sheet"
            Case "قائمة الدخل" : Return "Income Statement"
            Case "رئيسي" : Return "Main"
            Case "فرعي" : Return "Part"
            Case "مدين" : Return "Debit"
            Case "دائن" : Return "Credit"
            Case "مرحل" : Return "Confirm"
            Case "غير مرحل" : Return "Draft"
            Case "جملة" : Return "Wholesale Price"
            Case "نصف جملة" : Return "Semi-Wholesale Price"
            Case "تصدير" : Return "Export Price"
            Case "موزع" : Return "Distributor Price"
            Case "مفرق" : Return "Retail"
            Case "المستهلك" : Return "Consumer Price"
            Case "آخر سعر" : Return "Last Price"
            Case "وسطي التكلفة" : Return "Average Cost"
            Case "آخر سعر شراء" : Return "Last Purchases Price"
            Case "آخر سعر تكلفة" : Return "Last Cost Price"
            Case "سعر تكلفة ثابت" : Return "Fixed Cost Price"
            Case "أعلى سعر تكلفة" : Return "Maximum Cost Price"
            Case "أدنى سعر تكلفة" : Return "Minimum Cost Price"
            Case "آخر سعر مبيع" : Return "Last Sale Price"
            Case "أعلى سعر مبيع" : Return "Maximum Sale Price"
            Case "أدنى سعر مبيع" : Return "Minimum Sale Price"
            Case "وسطي سعر المبيع" : Return "Average Sale Price"
            Case "نقدي" : Return "Cash"
            Case "مسبق الدفع" : Return "Advance Payment"
            Case "على الحساب" : Return "By Credit"
            Case "حسب الفاتورة" : Return "By Bill"
            Case "الفاتورة 28 يوم" : Return "Bill 28 Days"
            Case "الفاتورة 45 يوم" : Return "Bill 45 Days"
            Case "الفاتورة 60 يوم" : Return "Bill 60 Days"
            Case "الفاتورة 90 يوم" : Return "Bill 90 Days"
            Case "تقسيط" : Return "Installment"
            Case "حوالة" : Return "Transfer"
            Case "جمعية" : Return "Weekly Pay"
            Case "مخزنية" : Return "Stock"
            Case "لامخزنية" : Return "Unstock"
            Case "سند قيد" : Return "Journal Voucher"
            Case "سند نقدي" : Return "Cash Voucher"
            Case "إيصال قبض" : Return "Receipt Voucher"
            Case "إيصال دفع" : Return "Payment Voucher"
            Case "أوراق قبض" : Return "Chq. Receivable"
            Case "أوراق دفع" : Return "Chq. Payable"
            Case "أول المدة" : Return "Opening Inventory"
            Case "مبيعات" : Return "Sales"
            Case "مر.مبيعات" : Return "Returned Sales"
            Case "مشتريات" : Return "Purchases"
            Case "مر.مشتريات" : Return "Returned Purchases"
            Case "إخراج" : Return "Products Out"
            Case "مر.إخراج" : Return "Returned Out"
            Case "إدخال" : Return "Products In"
            Case "إخراج أمانات" : Return "Secretariats Out"
            Case "إدخال أمانات" : Return "Secretariats In"
            Case "مبيعات نقدية" : Return "Cash Sales"
            Case "مر.مبيعات نقدية" : Return "Returned Cash Sales"
            Case "نقاط البيع" : Return "POS Cash"
            Case "كشف صيانة" : Return "Revealed Maintenance"
            Case "طلب شراء" : Return "Purchase Order"
            Case "عرض شراء" : Return "Purchase Quote"
            Case "عرض سعر" : Return "Quote"
            Case "طلب بيع" : Return "Draft Order"
            Case "طلب مرتجع" : Return "Return Draft"
            Case "فاتورة شراء" : Return "Purchase Invoice"
            Case "فاتورة مصروف" : Return "Expenses Invoice"
            Case "مرتجع شراء" : Return "Purchase Return"
            Case "تجميع" : Return "Collection Of Items"
            Case "تفكيك" : Return "Dismantling Items"
            Case "تصحيح" : Return "Correction Items"
            Case "نموذج صنع" : Return "Produce Sample"
            Case "مناقلة" : Return "Transfers Of Items"
            Case "تحميل" : Return "Loading"
            Case "تفريغ" : Return "Unloading"
            Case "يتضمن" : Return "Include"
            Case "لايتضمن" : Return "Add It"
            Case "أسبوعي" : Return "Weekly"
            Case "شهري" : Return "Monthly"
            Case "تسديد" : Return "Payment"
            Case "تظهير" : Return "Endorsement"
            Case "إعادة من التظهير" : Return "Re-Endorsement"
            Case "مرتجع" : Return "Returned"
            Case "مصالحة" : Return "Conciliation"
            Case "مسدد" : Return "Paid"
            Case "غير مسدد" : Return "UnPaid"
            Case "مظهر" : Return "_Endorsement"
            Case "جزئي" : Return "Partly"
            Case "وردية 1" : Return "Shift 1"
            Case "وردية 2" : Return "Shift 2"
            Case "وردية 3" : Return "Shift 3"
            Case "ترحيل أجور" : Return "Credit Wages"
            Case "تسديد رواتب" : Return "Pay Wages"
            Case "سلفة" : Return "Advances"
            Case "السبت" : Return "Saturday"
            Case "الأحد" : Return "Sunday"
            Case "الإثنين" : Return "Monday"
            Case "الثلاثاء" : Return "Tuesday"
            Case "الأربعاء" : Return "Wednesday"
            Case "الخميس" : Return "Thursday"
            Case "الجمعة" : Return "Friday"
            Case Else
                Return SS
        End Select
    End Function
    ''' <summary>
    ''' Inverse of To_English: English label to Arabic, with unmatched text returned as given.
    ''' </summary>
    Function To_Arabic(ByVal SS As String) As String
        Select Case SS
            Case "Retail Customer" : Return "زبون تجزئة"
            Case "Wholesale Customer" : Return "زبون جملة"
            Case "Top Customers" : Return "كبار الزبائن"
            Case "Retail Team" : Return "فريق التجزئة"
            Case "Wholesale Team" : Return "فريق الجملة"
            Case "Top Customers" : Return "كبار الزبائن"
            Case "Promotion Team" : Return "فريق الترويج"
            Case "Operating Account" : Return "التشغيل"
            Case "Trading Account" : Return "المتاجرة"
            Case "Gains & Losses" : Return "الأرباح والخسائر"
            Case "Balance Sheet" : Return "الميزانية"
            Case "Income Statement" : Return "قائمة الدخل"
            Case "Main" : Return "رئيسي"
            Case "Part" : Return "فرعي"
            Case "Debit" : Return "مدين"
            Case "Credit" : Return "دائن"
            Case "Confirm" : Return "مرحل"
            Case "Draft" : Return "غير مرحل"
            Case "Wholesale Price" : Return "جملة"
            Case "Semi-Wholesale Price" : Return "نصف جملة"
            Case "Export Price" : Return "تصدير"
            Case "Distributor Price" : Return "موزع"
            Case "Retail" : Return "مفرق"
            Case "Consumer Price" : Return "المستهلك"
            Case "Last Price" : Return "آخر سعر"
            Case "Average Cost" : Return "وسطي التكلفة"
            Case "Last Purchases Price" : Return "آخر سعر شراء"
            Case "Last Cost Price" : Return "آخر سعر تكلفة"
            Case "Fixed Cost Price" : Return "سعر تكلفة ثابت"
            Case "Maximum Cost Price" : Return "أعلى سعر تكلفة"
            Case "Minimum Cost Price" : Return "أدنى سعر تكلفة"
            Case "Last Sale Price" : Return "آخر سعر مبيع"
            Case "Maximum Sale Price" : Return "أعلى سعر مبيع"
            Case "Minimum Sale Price" : Return "أدنى سعر مبيع"
            Case "Average Sale Price" : Return "وسطي سعر المبيع"
            Case "Cash" : Return "نقدي"
            Case "Advance Payment" : Return "مسبق الدفع"
            Case "By Credit" : Return "على الحساب"
            Case "By Bill" : Return "حسب الفاتورة"
            Case "Bill 28 Days" : Return "الفاتورة 28 يوم"
            Case "Bill 45 Days" : Return "الفاتورة 45 يوم"
            Case "Bill 60 Days" : Return "الفاتورة 60 يوم"
            Case "Bill 90 Days" : Return "الفاتورة 90 يوم"
            Case "Installment" : Return "تقسيط"
            Case "Weekly Pay" : Return "جمعية"
            Case "Transfer" : Return "حوالة"
            Case "Stock" : Return "مخزنية"
            Case "Unstock" : Return "لامخزنية"
            Case "Journal Voucher" : Return "سند قيد"
            Case "Cash Voucher" : Return "سند نقدي"
            Case "Receipt Voucher" : Return "إيصال قبض"
            Case "Payment Voucher" : Return "إيصال دفع"
            Case "Chq. Receivable" : Return "أوراق قبض"
            Case "Chq. Payable" : Return "أوراق دفع"
            Case "Opening Inventory" : Return "أول المدة"
            Case "Sales" : Return "مبيعات"
            Case "Returned Sales" : Return "مر.مبيعات"
            Case "Purchases" : Return "مشتريات"
            Case "Returned Purchases" : Return "مر.مشتريات"
            Case "Products Out" : Return "إخراج"
            Case "Returned Out" : Return "مر.إخراج"
            Case "Products In" : Return "إدخال"
            Case "Secretariats Out" : Return "إخراج أمانات"
            Case "Secretariats In" : Return "إدخال أمانات"
            Case "Cash Sales" : Return "مبيعات نقدية"
            Case "Returned Cash Sales" : Return "مر.مبيعات نقدية"
            Case "POS Cash" : Return "نقاط البيع"
            Case "Revealed Maintenance" : Return "كشف صيانة"
            Case "Purchase Order" : Return "طلب شراء"
            Case "Purchase Quote" : Return "عرض شراء"
            Case "Quote" : Return "عرض سعر"
            Case "Draft Order" : Return "طلب بيع"
            Case "Return Draft" : Return "طلب مرتجع"
            Case "Purchase Invoice" : Return "فاتورة شراء"
            Case "Expenses Invoice" : Return "فاتورة مصروف"
            Case "Purchase Return" : Return "مرتجع شراء"
            Case "Collection Of Items" : Return "تجميع"
            Case "Dismantling Items" : Return "تفكيك"
            Case "Correction Items" : Return "تصحيح"
            Case "Produce Sample" : Return "نموذج صنع"
            Case "Transfers Of Items" : Return "مناقلة"
            Case "Loading" : Return "تحميل"
            Case "Unloading" : Return "تفريغ"
            Case "Include" : Return "يتضمن"
            Case "Add It" : Return "لايتضمن"
            Case "Weekly" : Return "أسبوعي"
            Case "Monthly" : Return "شهري"
            Case "Payment" : Return "تسديد"
            Case "Endorsement" : Return "تظهير"
            Case "Re-Endorsement" : Return "إعادة من التظهير"
            Case "Returned" : Return "مرتجع"
            Case "Conciliation" : Return "مصالحة"
            Case "Paid" : Return "مسدد"
            Case "UnPaid" : Return "غير مسدد"
            Case "_Endorsement" : Return "مظهر"
            Case "Partly" : Return "جزئي"
            Case "Shift 1" : Return "وردية 1"
            Case "Shift 2" : Return "وردية 2"
            Case "Shift 3" : Return "وردية 3"
            Case "Credit Wages" : Return "ترحيل أجور"
            Case "Pay Wages" : Return "تسديد رواتب"
            Case "Advances" : Return "سلفة"
            Case "Saturday" : Return "السبت"
            Case "Sunday" : Return "الأحد"
            Case "Monday" : Return "الإثنين"
            Case "Tuesday" : Return "الثلاثاء"
            Case "Wednesday" : Return "الأربعاء"
            Case "Thursday" : Return "الخميس"
            Case "Friday" : Return "الجمعة"
            Case Else
                Return SS
        End Select
    End Function
    ''' <summary>
    ''' Text after the first '=' in S, e.g. "Key=Val=1" gives "Val=1"; with no '=' the result is
    ''' empty.
    ''' </summary>
    Function CutS(ByVal S As String) As String
        On Error Resume Next
        CutS = ""
        For X As Integer = 1 To Len(S)
            ' Setting X to Len(S) makes Next end the loop after the first match.
            If Mid(S, X, 1) = "=" Then CutS = Mid(S, X + 1, Len(S) - X) : X = Len(S)
        Next X
    End Function
    ''' <summary>
    ''' Spells two amounts out in words for currency Money, using ACC_Y for its unit name (Money),
    ''' sub-unit name (PMoney) and sub-units per unit (SolO). SolNet fills Total1, Total2, Total5
    ''' and Total6; Total fills Total3, Total4, Total7 and Total8. Odd slots are Arabic and even
    ''' slots English (NumberToArWord, NumberToEnWord); slots 1 to 4 carry the currency names, 5 to
    ''' 8 only the words.
    ''' </summary>
    Sub NumberToWords(ByVal SolNet As String, ByVal Total As String, ByVal Money As String, ByRef Total1 As String, ByRef Total2 As String, ByRef Total3 As String, ByRef Total4 As String, ByRef Total5 As String, ByRef Total6 As String, ByRef Total7 As String, ByRef Total8 As String)
        On Error Resume Next
        Dim Sols As String = ""
        Call Read_To_DataSet("SELECT * FROM [ACC_Y] Where [Money] = '" & SqlStr(Money) & "'", "ACC_Y", DS)
        ' Only '.' is treated as the decimal separator; text without one is spelled as a whole
        ' number with no sub-unit part.
        If SolNet.Contains(".") Then
            Total1 = SolNet.Substring(0, SolNet.IndexOf("."))
            ' The fraction text starts at the point, so Val(".25") is 0.25; with SolO 100 that
            ' becomes 25 sub-units. Example: "12.25" gives twelve units and twenty-five sub-units.
            Sols = Val(SolNet.Substring(SolNet.IndexOf("."))) * Val(DS.Tables("ACC_Y").Rows(0).Item("SolO").ToString)
            ' Result shape: integer words, unit name, a comma, sub-unit words, sub-unit name.
            Total1 = NumberToArWord(Val(Total1), True) & " " & DS.Tables("ACC_Y").Rows(0).Item("Money").ToString
            Sols = NumberToArWord(Val(Sols), True) & " " & DS.Tables("ACC_Y").Rows(0).Item("PMoney").ToString
            Total1 = Total1 & ", " & Sols

            Total2 = SolNet.Substring(0, SolNet.IndexOf("."))
            Sols = Val(SolNet.Substring(SolNet.IndexOf("."))) * Val(DS.Tables("ACC_Y").Rows(0).Item("SolO").ToString)
            Total2 = NumberToEnWord(Val(Total2), True) & " " & DS.Tables("ACC_Y").Rows(0).Item("Money").ToString
            Sols = NumberToEnWord(Val(Sols), True) & " " & DS.Tables("ACC_Y").Rows(0).Item("PMoney").ToString
            Total2 = Total2 & ", " & Sols

            Total5 = SolNet.Substring(0, SolNet.IndexOf("."))
            Sols = Val(SolNet.Substring(SolNet.IndexOf("."))) * Val(DS.Tables("ACC_Y").Rows(0).Item("SolO").ToString)
            Total5 = NumberToArWord(Val(Total5), True)
            Sols = NumberToArWord(Val(Sols), True)
            Total5 = Total5 & ", " & Sols

            Total6 = SolNet.Substring(0, SolNet.IndexOf("."))
            Sols = Val(SolNet.Substring(SolNet.IndexOf("."))) * Val(DS.Tables("ACC_Y").Rows(0).Item("SolO").ToString)
            Total6 = NumberToEnWord(Val(Total6), True)
            Sols = NumberToEnWord(Val(Sols), True)
            Total6 = Total6 & ", " & Sols
        Else
            ' Whole amounts get no sub-unit part: "12" becomes the words for twelve followed by
            ' the unit name.
            Total1 = NumberToArWord(Val(SolNet), True) & " " & DS.Tables("ACC_Y").Rows(0).Item("Money").ToString
            Total2 = NumberToEnWord(Val(SolNet), True) & " " & DS.Tables("ACC_Y").Rows(0).Item("Money").ToString
            Total5 = NumberToArWord(Val(SolNet), True)
            Total6 = NumberToEnWord(Val(SolNet), True)
        End If

        ' Same split and spelling for Total into the remaining four outputs.
        If Total.Contains(".") Then
            Total3 = Total.Substring(0, Total.IndexOf("."))
            Sols = Val(Total.Substring(Total.IndexOf("."))) * Val(DS.Tables("ACC_Y").Rows(0).Item("SolO").ToString)
            Total3 = NumberToArWord(Val(Total3), True) & " " & DS.Tables("ACC_Y").Rows(0).Item("Money").ToString
            Sols = NumberToArWord(Val(Sols), True) & " " & DS.Tables("ACC_Y").Rows(0).Item("PMoney").ToString
            Total3 = Total3 & ", " & Sols

            Total4 = Total.Substring(0, Total.IndexOf("."))
            Sols = Val(Total.Substring(Total.IndexOf("."))) * Val(DS.Tables("ACC_Y").Rows(0).Item("SolO").ToString)
            Total4 = NumberToEnWord(Val(Total4), True) & " " & DS.Tables("ACC_Y").Rows(0).Item("Money").ToString
            Sols = NumberToEnWord(Val(Sols), True) & " " & DS.Tables("ACC_Y").Rows(0).Item("PMoney").ToString
            Total4 = Total4 & ", " & Sols

            Total7 = Total.Substring(0, Total.IndexOf("."))
            Sols = Val(Total.Substring(Total.IndexOf("."))) * Val(DS.Tables("ACC_Y").Rows(0).Item("SolO").ToString)
            Total7 = NumberToArWord(Val(Total7), True)
            Sols = NumberToArWord(Val(Sols), True)
            Total7 = Total7 & ", " & Sols

            Total8 = Total.Substring(0, Total.IndexOf("."))
            Sols = Val(Total.Substring(Total.IndexOf("."))) * Val(DS.Tables("ACC_Y").Rows(0).Item("SolO").ToString)
            Total8 = NumberToEnWord(Val(Total8), True)
            Sols = NumberToEnWord(Val(Sols), True)
            Total8 = Total8 & ", " & Sols
        Else
            Total3 = NumberToArWord(Val(Total), True) & " " & DS.Tables("ACC_Y").Rows(0).Item("Money").ToString
            Total4 = NumberToEnWord(Val(Total), True) & " " & DS.Tables("ACC_Y").Rows(0).Item("Money").ToString
            Total7 = NumberToArWord(Val(Total), True)
            Total8 = NumberToEnWord(Val(Total), True)
        End If
        DS.Clear()
    End Sub

End Module
