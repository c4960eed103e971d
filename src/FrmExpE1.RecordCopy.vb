Partial Public Class FrmExpE1
    Inherits System.Windows.Forms.Form

    Private Sub Add_To_Data(ByVal NumRec As Integer, ByVal S As String, ByVal Y As Integer)
        ' A failing step rises to the export's handler in CmdOk_Click, which stops the copy and
        ' says so.
        On Error GoTo 0

        ' NumRec 0 means there is no record to write to. The method returns before touching tDS,
        ' DS or FoFo, so nothing is written for that row and FoFo keeps whatever value it had.
        If NumRec = 0 Then Exit Sub
        ' S names both the tDS table that row Y is read from and the table that is updated or
        ' inserted into. A name not matched by any Case falls through with nothing written and no
        ' error raised.
        Select Case S
            ' ACC_A rows are copied in one of two modes picked by the form's radio buttons. If
            ' neither RadioButton1 nor RadioButton3 is checked, no statement is built and the
            ' ACC_A record is left as it is.
            Case "ACC_A"

                ' RadioButton1 mode writes a partial copy. [Mos] takes the form-level Mos, and
                ' [CodeR] and [NameR] take Users_Code13 and Users_Name13 instead of the source
                ' row. SNoName, SNoNameE, NameKh, NameKhE, NoName, Kind, KindE and Addr1 are not
                ' in this SET list, so they keep their current values.
                If RadioButton1.Checked = True Then

                    ' Text cells are quoted after each single quote is doubled, so a Name of
                    ' O'Hara becomes 'O''Hara' and the literal stays closed. Sol, Discount and
                    ' PayPer go in unquoted as their ToString text, so an empty cell leaves
                    ' nothing after the equals sign. Addresses are taken crosswise: Addr2 from
                    ' Addr1, Addr3 from Addr4, Addr4 from Addr2, Addr5 from Addr5 and Addr6 from
                    ' Addr3. Gift and SP pass through CBool, which throws on an empty cell, and
                    ' Tools is written as True whatever the source holds.
                    Data_UpDate("ACC_A",
                                 "[Mos] = " & Mos &
                                ", [Code] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Code").ToString.Replace("'", "''") &
                                   "', [Name] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Name").ToString.Replace("'", "''") &
                                   "', [CodeR] = '" & Users_Code13 &
                                   "', [NameR] = '" & Users_Name13.Replace("'", "''") &
                                    "', [Sol] = " & tDS.Tables("ACC_A").Rows(Y).Item("Sol").ToString &
                                   ", [Money] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Money").ToString.Replace("'", "''") &
                                   "', [RMoney] = '" & tDS.Tables("ACC_A").Rows(Y).Item("RMoney").ToString.Replace("'", "''") &
                                   "', [KindR] = '" & tDS.Tables("ACC_A").Rows(Y).Item("KindR").ToString.Replace("'", "''") &
                                   "', [Note] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Note").ToString.Replace("'", "''") &
                                   "', [Nationality] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Nationality").ToString.Replace("'", "''") &
                                   "', [Phone1] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Phone1").ToString.Replace("'", "''") &
                                   "', [Phone2] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Phone2").ToString.Replace("'", "''") &
                                   "', [Phone3] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Phone3").ToString.Replace("'", "''") &
                                   "', [Fax] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Fax").ToString.Replace("'", "''") &
                                   "', [Identity] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Identity").ToString.Replace("'", "''") &
                                   "', [EMail] = '" & tDS.Tables("ACC_A").Rows(Y).Item("EMail").ToString.Replace("'", "''") &
                                   "', [Web] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Web").ToString.Replace("'", "''") &
                                   "', [Addr2] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr1").ToString.Replace("'", "''") &
                                   "', [Addr3] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr4").ToString.Replace("'", "''") &
                                   "', [Addr4] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr2").ToString.Replace("'", "''") &
                                   "', [Addr5] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr5").ToString.Replace("'", "''") &
                                   "', [Addr6] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr3").ToString.Replace("'", "''") &
                                   "', [TSale] = '" & tDS.Tables("ACC_A").Rows(Y).Item("TSale").ToString.Replace("'", "''") &
                                   "', [TSaleE] = '" & tDS.Tables("ACC_A").Rows(Y).Item("TSaleE").ToString.Replace("'", "''") &
                                   "', [Discount] = " & tDS.Tables("ACC_A").Rows(Y).Item("Discount").ToString &
                                   ", [Gift] = " & Change_To_String(CBool(tDS.Tables("ACC_A").Rows(Y).Item("Gift").ToString)) &
                                   ", [TPay] = '" & tDS.Tables("ACC_A").Rows(Y).Item("TPay").ToString.Replace("'", "''") &
                                   "', [TPayE] = '" & tDS.Tables("ACC_A").Rows(Y).Item("TPayE").ToString.Replace("'", "''") &
                                   "', [Day] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Day").ToString.Replace("'", "''") &
                                   "', [PayPer] = " & tDS.Tables("ACC_A").Rows(Y).Item("PayPer").ToString &
                                   ", [SP] = " & Change_To_String(CBool(tDS.Tables("ACC_A").Rows(Y).Item("SP").ToString)) &
                                   ", [Tools] = " & Change_To_String(True) &
                                   ", [UserName] = '" & tDS.Tables("ACC_A").Rows(Y).Item("UserName").ToString.Replace("'", "''") &
                                   "', [LastDate] = '" & CDate(tDS.Tables("ACC_A").Rows(Y).Item("LastDate").ToString).ToString(S_Date) & "'",
                                " Where [Number] = " & NumRec)

                ElseIf RadioButton3.Checked = True Then

                    ' RadioButton3 mode copies the source row whole, including its own Mos, CodeR
                    ' and NameR, the name and kind columns the other mode skips, and Addr1 to
                    ' Addr6 each to the same-numbered column. Tools is again forced to True.
                    ' LastDate is read back with CDate from its text and reformatted with S_Date,
                    ' so a null or unparsable LastDate raises an error before Data_UpDate is
                    ' reached.
                    Data_UpDate("ACC_A",
                                 "[Code] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Code").ToString.Replace("'", "''") &
                                   "', [Name] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Name").ToString.Replace("'", "''") &
                                   "', [CodeR] = '" & tDS.Tables("ACC_A").Rows(Y).Item("CodeR").ToString.Replace("'", "''") &
                                   "', [NameR] = '" & tDS.Tables("ACC_A").Rows(Y).Item("NameR").ToString.Replace("'", "''") &
                                   "', [Mos] = " & tDS.Tables("ACC_A").Rows(Y).Item("Mos").ToString &
                                   ", [SNoName] = '" & tDS.Tables("ACC_A").Rows(Y).Item("SNoName").ToString.Replace("'", "''") &
                                   "', [SNoNameE] = '" & tDS.Tables("ACC_A").Rows(Y).Item("SNoNameE").ToString.Replace("'", "''") &
                                   "', [NameKh] = '" & tDS.Tables("ACC_A").Rows(Y).Item("NameKh").ToString.Replace("'", "''") &
                                   "', [NameKhE] = '" & tDS.Tables("ACC_A").Rows(Y).Item("NameKhE").ToString.Replace("'", "''") &
                                   "', [NoName] = " & Change_To_String(CBool(tDS.Tables("ACC_A").Rows(Y).Item("NoName").ToString)) &
                                   ", [Sol] = " & tDS.Tables("ACC_A").Rows(Y).Item("Sol").ToString &
                                   ", [Money] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Money").ToString.Replace("'", "''") &
                                   "', [RMoney] = '" & tDS.Tables("ACC_A").Rows(Y).Item("RMoney").ToString.Replace("'", "''") &
                                   "', [Kind] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Kind").ToString.Replace("'", "''") &
                                   "', [KindE] = '" & tDS.Tables("ACC_A").Rows(Y).Item("KindE").ToString.Replace("'", "''") &
                                   "', [KindR] = '" & tDS.Tables("ACC_A").Rows(Y).Item("KindR").ToString.Replace("'", "''") &
                                   "', [Note] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Note").ToString.Replace("'", "''") &
                                   "', [Nationality] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Nationality").ToString.Replace("'", "''") &
                                   "', [Phone1] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Phone1").ToString.Replace("'", "''") &
                                   "', [Phone2] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Phone2").ToString.Replace("'", "''") &
                                   "', [Phone3] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Phone3").ToString.Replace("'", "''") &
                                   "', [Fax] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Fax").ToString.Replace("'", "''") &
                                   "', [Identity] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Identity").ToString.Replace("'", "''") &
                                   "', [EMail] = '" & tDS.Tables("ACC_A").Rows(Y).Item("EMail").ToString.Replace("'", "''") &
                                   "', [Web] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Web").ToString.Replace("'", "''") &
                                    "', [Addr1] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr1").ToString.Replace("'", "''") &
                                   "', [Addr2] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr2").ToString.Replace("'", "''") &
                                   "', [Addr3] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr3").ToString.Replace("'", "''") &
                                   "', [Addr4] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr4").ToString.Replace("'", "''") &
                                   "', [Addr5] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr5").ToString.Replace("'", "''") &
                                   "', [Addr6] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr6").ToString.Replace("'", "''") &
                                   "', [TSale] = '" & tDS.Tables("ACC_A").Rows(Y).Item("TSale").ToString.Replace("'", "''") &
                                   "', [TSaleE] = '" & tDS.Tables("ACC_A").Rows(Y).Item("TSaleE").ToString.Replace("'", "''") &
                                   "', [Discount] = " & tDS.Tables("ACC_A").Rows(Y).Item("Discount").ToString &
                                   ", [Gift] = " & Change_To_String(CBool(tDS.Tables("ACC_A").Rows(Y).Item("Gift").ToString)) &
                                   ", [TPay] = '" & tDS.Tables("ACC_A").Rows(Y).Item("TPay").ToString.Replace("'", "''") &
                                   "', [TPayE] = '" & tDS.Tables("ACC_A").Rows(Y).Item("TPayE").ToString.Replace("'", "''") &
                                   "', [Day] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Day").ToString.Replace("'", "''") &
                                   "', [PayPer] = " & tDS.Tables("ACC_A").Rows(Y).Item("PayPer").ToString &
                                   ", [SP] = " & Change_To_String(CBool(tDS.Tables("ACC_A").Rows(Y).Item("SP").ToString)) &
                                   ", [Tools] = " & Change_To_String(True) &
                                   ", [UserName] = '" & tDS.Tables("ACC_A").Rows(Y).Item("UserName").ToString.Replace("'", "''") &
                                   "', [LastDate] = '" & CDate(tDS.Tables("ACC_A").Rows(Y).Item("LastDate").ToString).ToString(S_Date) & "'",
                                " Where [Number] = " & NumRec)

                End If

            ' ACC_D rows point at an account through the CodeD text. The [NumCodeD] written is
            ' therefore taken from an ACC_A lookup by that code, not from the source row.
            Case "ACC_D"

                ' Fills DS.Tables("ACC_A") with the ACC_A rows whose Code equals this row's CodeD.
                ' The code is quote-doubled because it sits inside a quoted SQL literal.
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" &
                          tDS.Tables("ACC_D").Rows(Y).Item("CodeD").ToString.Replace("'", "''") & "'", "ACC_A", DS)

                ' When several accounts share the code, only the first returned row is used. With
                ' no match FoFo becomes 0, which is then written as [NumCodeD] = 0.
                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    ' Number is read as text and converted with CInt, so a value that is not
                    ' numeric or lies outside Integer range raises an error here.
                    FoFo = CInt(DS.Tables("ACC_A").Rows(0).Item("Number").ToString)

                Else
                    ' Setting 0 on a miss, rather than leaving FoFo alone, keeps a Number found
                    ' for an earlier row from being written for this one.
                    FoFo = 0
                End If
                ' Emptying the table leaves DS.Tables("ACC_A") with no rows between calls. The
                ' Rows.Count test of the next lookup then sees only that lookup's rows and cannot
                ' pick up this call's match.
                DS.Tables("ACC_A").Clear()

                ' Most columns copy straight across, with three exceptions. [NumInv] takes the
                ' shared t_NumInv instead of the source NumInv. [NumCodeD] takes the looked-up
                ' FoFo. [NoInvE] is rebuilt by To_English from the source NoInv instead of copying
                ' the source NoInvE. [NumRec] is quoted as text, while NumB, Code, Maden, Daen,
                ' Betwen and SolM go in bare, so those cells must hold numbers. Abeer, SP, Audit
                ' and Send pass through CBool, and Date and LastDate are reformatted with S_Date.
                Data_UpDate("ACC_D",
                                "[Date] = '" & CDate(tDS.Tables("ACC_D").Rows(Y).Item("Date").ToString).ToString(S_Date) &
                                   "', [NumB] = " & tDS.Tables("ACC_D").Rows(Y).Item("NumB").ToString &
                                       ", [NumRec] = '" & tDS.Tables("ACC_D").Rows(Y).Item("NumRec").ToString.Replace("'", "''") &
                                       "', [NumInv] = " & t_NumInv &
                                       ", [Code] = " & tDS.Tables("ACC_D").Rows(Y).Item("Code").ToString &
                                       ", [NoInv] = '" & tDS.Tables("ACC_D").Rows(Y).Item("NoInv").ToString.Replace("'", "''") &
                                       "', [NoInvE] = '" & To_English(tDS.Tables("ACC_D").Rows(Y).Item("NoInv").ToString) &
                                       "', [Maden] = " & tDS.Tables("ACC_D").Rows(Y).Item("Maden").ToString &
                                       ", [Daen] = " & tDS.Tables("ACC_D").Rows(Y).Item("Daen").ToString &
                                       ", [Betwen] = " & tDS.Tables("ACC_D").Rows(Y).Item("Betwen").ToString &
                                       ", [Money] = '" & tDS.Tables("ACC_D").Rows(Y).Item("Money").ToString.Replace("'", "''") &
                                       "', [RMoney] = '" & tDS.Tables("ACC_D").Rows(Y).Item("RMoney").ToString.Replace("'", "''") &
                                       "', [SolM] = " & tDS.Tables("ACC_D").Rows(Y).Item("SolM").ToString &
                                       ", [NumCodeD] = " & FoFo &
                                       ", [CodeD] = '" & tDS.Tables("ACC_D").Rows(Y).Item("CodeD").ToString.Replace("'", "''") &
                                       "', [NameD] = '" & tDS.Tables("ACC_D").Rows(Y).Item("NameD").ToString.Replace("'", "''") &
                                       "', [Note] = '" & tDS.Tables("ACC_D").Rows(Y).Item("Note").ToString.Replace("'", "''") &
                                       "', [Abeer] = " & Change_To_String(CBool(tDS.Tables("ACC_D").Rows(Y).Item("Abeer").ToString)) &
                                       ", [SP] = " & Change_To_String(CBool(tDS.Tables("ACC_D").Rows(Y).Item("SP").ToString)) &
                                       ", [Audit] = " & Change_To_String(CBool(tDS.Tables("ACC_D").Rows(Y).Item("Audit").ToString)) &
                                       ", [Send] = " & Change_To_String(CBool(tDS.Tables("ACC_D").Rows(Y).Item("Send").ToString)) &
                                       ", [SSend] = '" & tDS.Tables("ACC_D").Rows(Y).Item("SSend").ToString.Replace("'", "''") &
                                       "', [SSendE] = '" & tDS.Tables("ACC_D").Rows(Y).Item("SSendE").ToString.Replace("'", "''") &
                                       "', [UserName] = '" & tDS.Tables("ACC_D").Rows(Y).Item("UserName").ToString.Replace("'", "''") &
                                       "', [LastDate] = '" & CDate(tDS.Tables("ACC_D").Rows(Y).Item("LastDate").ToString).ToString(S_Date) & "'",
                                " Where [Number] = " & NumRec)

            ' ACC_E rows are inserted, not updated: each call adds one line whose [Number] column
            ' holds NumRec. Calling twice with the same NumRec and Y adds two identical lines.
            Case "ACC_E"

                ' The account is found by the line's own Code column, not a CodeD column. The
                ' Number found is stored in [NumCode].
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" &
                          tDS.Tables("ACC_E").Rows(Y).Item("Code").ToString.Replace("'", "''") & "'", "ACC_A", DS)

                ' For example, if the lookup returns accounts numbered 14 and then 20, FoFo is 14.
                ' If it returns none, [NumCode] is inserted as 0.
                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    FoFo = CInt(DS.Tables("ACC_A").Rows(0).Item("Number").ToString)

                Else
                    FoFo = 0
                End If
                ' The ACC_D, ACC_E and Stock_F cases all look up into the same DS table name.
                ' Clearing it here keeps each lookup's result apart from the next one.
                DS.Tables("ACC_A").Clear()

                ' SqlD holds the column names and Sql the values. The two lists are matched by
                ' position.
                Dim Sql, SqlD As String

                ' The 21 column names here and the 21 values built below must stay in the same
                ' order. Adding a column means adding its value at the same position in Sql.
                SqlD = "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], " &
                    "[Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], " &
                    "[SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]"

                ' Several values do not come from the source row. [Abeer] is False, [NCustomer] is
                ' 0, [CCode] and [Customer] are empty text, [NumCode] is FoFo and [NumDoc] is
                ' t_NumInv, while [SNumDoc] is still copied. Num, SolM, Maden, Daen, NumInv and
                ' Type are inserted unquoted. Date goes through CDate and S_Date, so an empty Date
                ' raises an error before the insert.
                Sql = "" & NumRec & ", " & tDS.Tables("ACC_E").Rows(Y).Item("Num").ToString & ", '" &
            tDS.Tables("ACC_E").Rows(Y).Item("Money").ToString.Replace("'", "''") & "', '" & tDS.Tables("ACC_E").Rows(Y).Item("RMoney").ToString.Replace("'", "''") & "', " &
           tDS.Tables("ACC_E").Rows(Y).Item("SolM").ToString & ", " & FoFo & ", '" & tDS.Tables("ACC_E").Rows(Y).Item("Code").ToString.Replace("'", "''") & "', '" &
             tDS.Tables("ACC_E").Rows(Y).Item("Name").ToString.Replace("'", "''") & "', " & tDS.Tables("ACC_E").Rows(Y).Item("Maden").ToString & ", " &
              tDS.Tables("ACC_E").Rows(Y).Item("Daen").ToString & ", '" & tDS.Tables("ACC_E").Rows(Y).Item("Note").ToString.Replace("'", "''") & "', " &
              Change_To_String(False) & ", '" & tDS.Tables("ACC_E").Rows(Y).Item("SNumInv").ToString.Replace("'", "''") & "', " & tDS.Tables("ACC_E").Rows(Y).Item("NumInv").ToString & ", '" &
              tDS.Tables("ACC_E").Rows(Y).Item("SNumDoc").ToString.Replace("'", "''") & "', " & t_NumInv & ", " & tDS.Tables("ACC_E").Rows(Y).Item("Type").ToString & ", 0, '', '', '" &
        CDate(tDS.Tables("ACC_E").Rows(Y).Item("Date").ToString).ToString(S_Date) & "'"
                ' This method makes no check for a line already stored under this Number and Num,
                ' so running the copy again inserts the line again.
                Data_Insert("ACC_E", SqlD, Sql)

            ' ACC_Z copies only [Ras] plus the UserName and LastDate stamp. Every other column of
            ' the target record keeps its current value.
            Case "ACC_Z"

                ' Ras is written as quoted text after quote-doubling, whatever its type in the
                ' source row.
                Data_UpDate("ACC_Z",
                               "[Ras] = '" & tDS.Tables("ACC_Z").Rows(Y).Item("Ras").ToString.Replace("'", "''") &
                                              "', [UserName] = '" & tDS.Tables("ACC_Z").Rows(Y).Item("UserName").ToString.Replace("'", "''") &
                                              "', [LastDate] = '" & CDate(tDS.Tables("ACC_Z").Rows(Y).Item("LastDate").ToString).ToString(S_Date) & "'",
                               " Where [Number] = " & NumRec)
            ' Stock_A items are updated in place by Number. Every listed column is taken from the
            ' source row except [NoTKE].
            Case "Stock_A"

                ' [NoTKE] is rebuilt by To_English from NoTK rather than copied. Unlike in ACC_A,
                ' [Gift] here goes in unquoted without CBool, while Gather, DefType and SP are
                ' flags passed through CBool. GNum, NumType, NumLow, NumHigh, NH, VAT, NumG, NumT
                ' and the price columns from Pur06 through SolRet are all spliced bare, so each
                ' must hold a number in the source row. Money, RMoney and the text columns are
                ' quoted after quote-doubling.
                Data_UpDate("Stock_A",
                            "[Code] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Code").ToString.Replace("'", "''") &
                                  "', [NameA] = '" & tDS.Tables("Stock_A").Rows(Y).Item("NameA").ToString.Replace("'", "''") &
                                  "', [NameE] = '" & tDS.Tables("Stock_A").Rows(Y).Item("NameE").ToString.Replace("'", "''") &
                                 "', [NoPec] = '" & tDS.Tables("Stock_A").Rows(Y).Item("NoPec").ToString.Replace("'", "''") &
                                 "', [NoPecE] = '" & tDS.Tables("Stock_A").Rows(Y).Item("NoPecE").ToString.Replace("'", "''") &
                                 "', [SGroup] = '" & tDS.Tables("Stock_A").Rows(Y).Item("SGroup").ToString.Replace("'", "''") &
                                 "', [Gather] = " & Change_To_String(CBool(tDS.Tables("Stock_A").Rows(Y).Item("Gather").ToString)) &
                                 ", [FileName] = '" & tDS.Tables("Stock_A").Rows(Y).Item("FileName").ToString.Replace("'", "''") &
                                 "', [GNum] = " & tDS.Tables("Stock_A").Rows(Y).Item("GNum").ToString &
                                 ", [GCode] = '" & tDS.Tables("Stock_A").Rows(Y).Item("GCode").ToString.Replace("'", "''") &
                                 "', [Quality] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Quality").ToString.Replace("'", "''") &
                                 "', [Mensure] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Mensure").ToString.Replace("'", "''") &
                                 "', [Source] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Source").ToString.Replace("'", "''") &
                                 "', [Place] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Place").ToString.Replace("'", "''") &
                                 "', [Maker] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Maker").ToString.Replace("'", "''") &
                                 "', [Color] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Color").ToString.Replace("'", "''") &
                                 "', [Origin] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Origin").ToString.Replace("'", "''") &
                                 "', [Style] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Style").ToString.Replace("'", "''") &
                                 "', [Type1] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Type1").ToString.Replace("'", "''") &
                                 "', [Type2] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Type2").ToString.Replace("'", "''") &
                                 "', [Serial1] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Serial1").ToString.Replace("'", "''") &
                                 "', [Serial2] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Serial2").ToString.Replace("'", "''") &
                                 "', [NumType] = " & tDS.Tables("Stock_A").Rows(Y).Item("NumType").ToString &
                                 ", [DefType] = " & Change_To_String(CBool(tDS.Tables("Stock_A").Rows(Y).Item("DefType").ToString)) &
                                 ", [NumLow] = " & tDS.Tables("Stock_A").Rows(Y).Item("NumLow").ToString &
                                 ", [NumHigh] = " & tDS.Tables("Stock_A").Rows(Y).Item("NumHigh").ToString &
                                 ", [NH] = " & tDS.Tables("Stock_A").Rows(Y).Item("NH").ToString &
                                   ", [VAT] = " & tDS.Tables("Stock_A").Rows(Y).Item("VAT").ToString &
                                 ", [Gift] = " & tDS.Tables("Stock_A").Rows(Y).Item("Gift").ToString &
                                 ", [NumG] = " & tDS.Tables("Stock_A").Rows(Y).Item("NumG").ToString &
                                 ", [CodeG] = '" & tDS.Tables("Stock_A").Rows(Y).Item("CodeG").ToString.Replace("'", "''") &
                                 "', [TypeG1] = '" & tDS.Tables("Stock_A").Rows(Y).Item("TypeG1").ToString.Replace("'", "''") &
                                 "', [NumT] = " & tDS.Tables("Stock_A").Rows(Y).Item("NumT").ToString &
                                 ", [TypeG2] = '" & tDS.Tables("Stock_A").Rows(Y).Item("TypeG2").ToString.Replace("'", "''") &
                                 "', [Money] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Money").ToString.Replace("'", "''") &
                                 "', [RMoney] = '" & tDS.Tables("Stock_A").Rows(Y).Item("RMoney").ToString.Replace("'", "''") &
                                 "', [NoTK] = '" & tDS.Tables("Stock_A").Rows(Y).Item("NoTK").ToString.Replace("'", "''") &
                                 "', [NoTKE] = '" & To_English(tDS.Tables("Stock_A").Rows(Y).Item("NoTK").ToString) &
                                 "', [Pur06] = " & tDS.Tables("Stock_A").Rows(Y).Item("Pur06").ToString &
                                 ", [Pur16] = " & tDS.Tables("Stock_A").Rows(Y).Item("Pur16").ToString &
                                 ", [Sale01] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale01").ToString &
                                 ", [Sale02] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale02").ToString &
                                 ", [Sale03] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale03").ToString &
                                 ", [Sale04] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale04").ToString &
                                 ", [Sale05] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale05").ToString &
                                 ", [Sale06] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale06").ToString &
                                 ", [Sale11] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale11").ToString &
                                 ", [Sale12] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale12").ToString &
                                 ", [Sale13] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale13").ToString &
                                 ", [Sale14] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale14").ToString &
                                 ", [Sale15] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale15").ToString &
                                 ", [Sale16] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale16").ToString &
                                 ", [LSale1] = " & tDS.Tables("Stock_A").Rows(Y).Item("LSale1").ToString &
                                   ", [OSale1] = " & tDS.Tables("Stock_A").Rows(Y).Item("OSale1").ToString &
                                    ", [WSale1] = " & tDS.Tables("Stock_A").Rows(Y).Item("WSale1").ToString &
                                   ", [ASale1] = " & tDS.Tables("Stock_A").Rows(Y).Item("ASale1").ToString &
                                   ", [LSale2] = " & tDS.Tables("Stock_A").Rows(Y).Item("LSale2").ToString &
                                   ", [OSale2] = " & tDS.Tables("Stock_A").Rows(Y).Item("OSale2").ToString &
                                    ", [WSale2] = " & tDS.Tables("Stock_A").Rows(Y).Item("WSale2").ToString &
                                   ", [ASale2] = " & tDS.Tables("Stock_A").Rows(Y).Item("ASale2").ToString &
                                 ", [SolRet] = " & tDS.Tables("Stock_A").Rows(Y).Item("SolRet").ToString &
                                 ", [Note] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Note").ToString.Replace("'", "''") &
                                    "', [SP] = " & Change_To_String(CBool(tDS.Tables("Stock_A").Rows(Y).Item("SP").ToString)) &
                                   ", [UserName] = '" & tDS.Tables("Stock_A").Rows(Y).Item("UserName").ToString.Replace("'", "''") &
                                   "', [LastDate] = '" & CDate(tDS.Tables("Stock_A").Rows(Y).Item("LastDate").ToString).ToString(S_Date) & "'",
                              " Where [Number] = " & NumRec)

            ' Stock_C lines are inserted under [Number] = NumRec. [NumCode] is copied from the
            ' source row as it is, not looked up as in Stock_G.
            Case "Stock_C"

                ' The 11 columns and 11 values are in matching order. TPrice is quoted as text,
                ' while Qty, UPrice, Total and NumCode go in bare.
                Data_Insert("Stock_C",
                           "[Number], [NumCode], [Code], [Name], [Mensure], [Color], [Type], " &
                           "[Qty], [TPrice], [UPrice], [Total]",
                             NumRec & ", " & tDS.Tables("Stock_C").Rows(Y).Item("NumCode").ToString & ", '" & tDS.Tables("Stock_C").Rows(Y).Item("Code").ToString.Replace("'", "''") & "', '" &
                                       tDS.Tables("Stock_C").Rows(Y).Item("Name").ToString.Replace("'", "''") & "', '" & tDS.Tables("Stock_C").Rows(Y).Item("Mensure").ToString.Replace("'", "''") & "', '" &
                                       tDS.Tables("Stock_C").Rows(Y).Item("Color").ToString.Replace("'", "''") & "', '" & tDS.Tables("Stock_C").Rows(Y).Item("Type").ToString.Replace("'", "''") & "', " &
                                       tDS.Tables("Stock_C").Rows(Y).Item("Qty").ToString & ", '" & tDS.Tables("Stock_C").Rows(Y).Item("TPrice").ToString.Replace("'", "''") & "', " &
                                       tDS.Tables("Stock_C").Rows(Y).Item("UPrice").ToString & ", " & tDS.Tables("Stock_C").Rows(Y).Item("Total").ToString)

            ' Stock_D reads from two places set up before this call. The header is row FoFo of
            ' tDS.Tables("Stock_F"), and the line is row Y of DS.Tables("Stock_G"), not of tDS. So
            ' FoFo must hold a Stock_F row index when S is Stock_D. Any ACC_D, ACC_E, Stock_F or
            ' Stock_G call in between overwrites FoFo with a record Number and changes which
            ' header row is read.
            Case "Stock_D"

                ' The inserted row pairs the header's Code (as CodeA), Date, Money and SolM with
                ' the line's Code (as CodeB), UPrice and Type, under [NumInv] = NumRec. For
                ' example, with FoFo = 2 and Y = 0, the header fields come from Stock_F row 2 of
                ' tDS and the line fields from Stock_G row 0 of DS.
                Data_Insert("Stock_D",
                           "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]",
                                       NumRec & ", '" & tDS.Tables("Stock_F").Rows(FoFo).Item("Code").ToString.Replace("'", "''") & "', '" &
                                       DS.Tables("Stock_G").Rows(Y).Item("Code").ToString.Replace("'", "''") & "', '" &
                                       CDate(tDS.Tables("Stock_F").Rows(FoFo).Item("Date").ToString).ToString(S_Date) & "', " &
                                       DS.Tables("Stock_G").Rows(Y).Item("UPrice").ToString & ", '" &
                                      tDS.Tables("Stock_F").Rows(FoFo).Item("Money").ToString.Replace("'", "''") & "', " &
                                       tDS.Tables("Stock_F").Rows(FoFo).Item("SolM").ToString & ", '" &
                                       DS.Tables("Stock_G").Rows(Y).Item("Type").ToString.Replace("'", "''") & "'")

            ' Stock_F updates the header record numbered NumRec. It first resolves the header's
            ' account code to an ACC_A Number for [NumCode].
            Case "Stock_F"

                ' This is the same lookup into DS.Tables("ACC_A") as in ACC_D and ACC_E, keyed
                ' here by the header's Code.
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" &
                           tDS.Tables("Stock_F").Rows(Y).Item("Code").ToString.Replace("'", "''") & "'", "ACC_A", DS)

                ' The first match wins, and no match gives FoFo = 0. After this case FoFo holds an
                ' account Number, not a Stock_F row index.
                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    FoFo = CInt(DS.Tables("ACC_A").Rows(0).Item("Number").ToString)

                Else
                    FoFo = 0
                End If
                ' Cleared before Data_UpDate so that no ACC_A rows from this header stay in DS for
                ' the next call.
                DS.Tables("ACC_A").Clear()
                ' [NumRec] takes the shared NumQ instead of the source cell, and [NumCode] takes
                ' FoFo. NumInv and NumOrder are quoted text, while NumB, CodeInv, Total through
                ' Discount, SolM, PayTime, Payment and CPay go in bare. Date, FPay and LastDate
                ' all go through CDate and S_Date, so an empty FPay raises an error and stops the
                ' update. NoInvE is copied from the source, unlike ACC_D, where it is rebuilt from
                ' NoInv.
                Data_UpDate("Stock_F",
                                "[Date] = '" & CDate(tDS.Tables("Stock_F").Rows(Y).Item("Date").ToString).ToString(S_Date) & "', [NumB] = " & tDS.Tables("Stock_F").Rows(Y).Item("NumB").ToString &
                                ", [NumInv] = '" & tDS.Tables("Stock_F").Rows(Y).Item("NumInv").ToString.Replace("'", "''") &
                                "', [NumOrder] = '" & tDS.Tables("Stock_F").Rows(Y).Item("NumOrder").ToString.Replace("'", "''") &
                                "', [NumRec] = " & NumQ &
                                ", [CodeInv] = " & tDS.Tables("Stock_F").Rows(Y).Item("CodeInv").ToString &
                                ", [NoInv] = '" & tDS.Tables("Stock_F").Rows(Y).Item("NoInv").ToString.Replace("'", "''") &
                                "', [NoInvE] = '" & tDS.Tables("Stock_F").Rows(Y).Item("NoInvE").ToString.Replace("'", "''") &
                                "', [Total] = " & tDS.Tables("Stock_F").Rows(Y).Item("Total").ToString &
                              ", [SolNet] = " & tDS.Tables("Stock_F").Rows(Y).Item("SolNet").ToString &
                               ", [SolH] = " & tDS.Tables("Stock_F").Rows(Y).Item("SolH").ToString &
                                ", [SolOther] = " & tDS.Tables("Stock_F").Rows(Y).Item("SolOther").ToString &
                                ", [SolD] = " & tDS.Tables("Stock_F").Rows(Y).Item("SolD").ToString &
                                ", [SolPay] = " & tDS.Tables("Stock_F").Rows(Y).Item("SolPay").ToString &
                                ", [SolRet] = " & tDS.Tables("Stock_F").Rows(Y).Item("SolRet").ToString &
                                ", [MVAT] = " & tDS.Tables("Stock_F").Rows(Y).Item("MVAT").ToString &
                                ", [Discount] = " & tDS.Tables("Stock_F").Rows(Y).Item("Discount").ToString &
                                ", [Money] = '" & tDS.Tables("Stock_F").Rows(Y).Item("Money").ToString.Replace("'", "''") &
                                "', [RMoney] = '" & tDS.Tables("Stock_F").Rows(Y).Item("RMoney").ToString.Replace("'", "''") &
                                "', [SolM] = " & tDS.Tables("Stock_F").Rows(Y).Item("SolM").ToString &
                                ", [NumCode] = " & FoFo &
                                ", [Code] = '" & tDS.Tables("Stock_F").Rows(Y).Item("Code").ToString.Replace("'", "''") &
                                "', [Name] = '" & tDS.Tables("Stock_F").Rows(Y).Item("Name").ToString.Replace("'", "''") &
                                "', [Customer] = '" & tDS.Tables("Stock_F").Rows(Y).Item("Customer").ToString.Replace("'", "''") &
                                "', [TSale] = '" & tDS.Tables("Stock_F").Rows(Y).Item("TSale").ToString.Replace("'", "''") &
                                "', [TSaleE] = '" & tDS.Tables("Stock_F").Rows(Y).Item("TSaleE").ToString.Replace("'", "''") &
                                "', [TPay] = '" & tDS.Tables("Stock_F").Rows(Y).Item("TPay").ToString.Replace("'", "''") &
                                "', [TPayE] = '" & tDS.Tables("Stock_F").Rows(Y).Item("TPayE").ToString.Replace("'", "''") &
                                "', [PayTime] = " & tDS.Tables("Stock_F").Rows(Y).Item("PayTime").ToString &
                                ", [Note] = '" & tDS.Tables("Stock_F").Rows(Y).Item("Note").ToString.Replace("'", "''") &
                                "', [SalesMan] = '" & tDS.Tables("Stock_F").Rows(Y).Item("SalesMan").ToString.Replace("'", "''") &
                                "', [Audit] = " & Change_To_String(CBool(tDS.Tables("Stock_F").Rows(Y).Item("Audit").ToString)) &
                                ", [SP] = " & Change_To_String(CBool(tDS.Tables("Stock_F").Rows(Y).Item("SP").ToString)) &
                                ", [Send] = " & Change_To_String(CBool(tDS.Tables("Stock_F").Rows(Y).Item("Send").ToString)) &
                                ", [SSend] = '" & tDS.Tables("Stock_F").Rows(Y).Item("SSend").ToString.Replace("'", "''") &
                                "', [SSendE] = '" & tDS.Tables("Stock_F").Rows(Y).Item("SSendE").ToString.Replace("'", "''") &
                                "', [Pay] = '" & tDS.Tables("Stock_F").Rows(Y).Item("Pay").ToString.Replace("'", "''") &
                                "', [PayE] = '" & tDS.Tables("Stock_F").Rows(Y).Item("PayE").ToString.Replace("'", "''") &
                                "', [Payment] = " & tDS.Tables("Stock_F").Rows(Y).Item("Payment").ToString &
                                ", [CPay] = " & tDS.Tables("Stock_F").Rows(Y).Item("CPay").ToString &
                                ", [FPay] = '" & CDate(tDS.Tables("Stock_F").Rows(Y).Item("FPay").ToString).ToString(S_Date) & "', [UserName] = '" & tDS.Tables("Stock_F").Rows(Y).Item("UserName").ToString.Replace("'", "''") &
                                "', [LastDate] = '" & CDate(tDS.Tables("Stock_F").Rows(Y).Item("LastDate").ToString).ToString(S_Date) & "'",
                            " Where [Number] = " & NumRec)

            ' Stock_G lines are inserted, with the item code resolved to a Stock_A Number for
            ' [NumCode]. This lookup fills DS.Tables("Stock_A"), a different table from the ACC_A
            ' lookups.
            Case "Stock_G"

                ' Finds the items whose Code matches the line's Code, with quotes doubled so the
                ' literal stays closed.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" &
                            tDS.Tables("Stock_G").Rows(Y).Item("Code").ToString.Replace("'", "''") & "'", "Stock_A", DS)

                ' For example, a line for code A1 whose item has Number 37 gets [NumCode] = 37,
                ' and an unknown code gives 0. FoFo then holds that item Number, which a later
                ' Stock_D call would read as a Stock_F row index.
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    FoFo = CInt(DS.Tables("Stock_A").Rows(0).Item("Number").ToString)

                Else
                    ' Setting 0 on a miss keeps the previous line's item Number from being stored
                    ' for this line.
                    FoFo = 0
                End If
                ' Cleared for the same reason as the ACC_A lookups, so the next Stock_G line
                ' starts from an empty table.
                DS.Tables("Stock_A").Clear()

                ' The 24 columns and 24 values are in matching order. Date1 and Date2 both pass
                ' through CDate and S_Date, so a line with an empty date raises an error. Gather
                ' is passed through CBool. Num, Discount, VAT, Qty, UPrice, Total, TVAT and SolRet
                ' go in bare, and the text columns are quoted after quote-doubling.
                Data_Insert("Stock_G",
                           "[Number], [Num], [Stock], [SGroup], [NumCode], [Code], [Name], " &
                           "[Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], " &
                           "[Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], " &
                           "[SolRet], [Gather]",
                             NumRec & ", " & tDS.Tables("Stock_G").Rows(Y).Item("Num").ToString & ", '" &
                             tDS.Tables("Stock_G").Rows(Y).Item("Stock").ToString.Replace("'", "''") & "', '" &
                             tDS.Tables("Stock_G").Rows(Y).Item("SGroup").ToString.Replace("'", "''") & "', " &
                           FoFo & ", '" & tDS.Tables("Stock_G").Rows(Y).Item("Code").ToString.Replace("'", "''") & "', '" &
                           tDS.Tables("Stock_G").Rows(Y).Item("Name").ToString.Replace("'", "''") & "', '" &
                            tDS.Tables("Stock_G").Rows(Y).Item("Serial").ToString.Replace("'", "''") & "', '" &
                           tDS.Tables("Stock_G").Rows(Y).Item("BarCode").ToString.Replace("'", "''") & "', '" &
                            tDS.Tables("Stock_G").Rows(Y).Item("Note").ToString.Replace("'", "''") & "', '" &
                              tDS.Tables("Stock_G").Rows(Y).Item("Mensure").ToString.Replace("'", "''") & "', '" &
                             tDS.Tables("Stock_G").Rows(Y).Item("Color").ToString.Replace("'", "''") & "', '" &
                             CDate(tDS.Tables("Stock_G").Rows(Y).Item("Date1").ToString).ToString(S_Date) & "', '" &
                             CDate(tDS.Tables("Stock_G").Rows(Y).Item("Date2").ToString).ToString(S_Date) & "', '" &
                             tDS.Tables("Stock_G").Rows(Y).Item("Type").ToString.Replace("'", "''") & "', '" &
                             tDS.Tables("Stock_G").Rows(Y).Item("TypeE").ToString.Replace("'", "''") & "', " &
                             tDS.Tables("Stock_G").Rows(Y).Item("Discount").ToString & ", " &
                             tDS.Tables("Stock_G").Rows(Y).Item("VAT").ToString & ", " &
                             tDS.Tables("Stock_G").Rows(Y).Item("Qty").ToString & ", " &
                             tDS.Tables("Stock_G").Rows(Y).Item("UPrice").ToString & ", " &
                             tDS.Tables("Stock_G").Rows(Y).Item("Total").ToString & ", " &
                             tDS.Tables("Stock_G").Rows(Y).Item("TVAT").ToString & ", " &
                             tDS.Tables("Stock_G").Rows(Y).Item("SolRet").ToString & ", " &
                             Change_To_String(CBool(tDS.Tables("Stock_G").Rows(Y).Item("Gather").ToString)))

            ' Stock_W and Stock_V share one shape: Code, Name and Note plus the UserName and
            ' LastDate stamp, updated in the record numbered NumRec.
            Case "Stock_W"

                ' Only these five columns are set. Any other column of the Stock_W record keeps
                ' its value.
                Data_UpDate("Stock_W",
                             "[Code] = '" & tDS.Tables("Stock_W").Rows(Y).Item("Code").ToString.Replace("'", "''") &
                                          "', [Name] = '" & tDS.Tables("Stock_W").Rows(Y).Item("Name").ToString.Replace("'", "''") &
                                          "', [Note] = '" & tDS.Tables("Stock_W").Rows(Y).Item("Note").ToString.Replace("'", "''") &
                                 "', [UserName] = '" & tDS.Tables("Stock_W").Rows(Y).Item("UserName").ToString.Replace("'", "''") &
                                 "', [LastDate] = '" & CDate(tDS.Tables("Stock_W").Rows(Y).Item("LastDate").ToString).ToString(S_Date) & "'",
                                 " Where [Number] = " & NumRec)

            ' The same five columns as Stock_W, read from tDS.Tables("Stock_V") and written to
            ' Stock_V.
            Case "Stock_V"

                ' As in every update here, LastDate is reformatted by S_Date after CDate reads the
                ' source text. The UserName written is the one stored in the source row, not the
                ' current user's.
                Data_UpDate("Stock_V",
                             "[Code] = '" & tDS.Tables("Stock_V").Rows(Y).Item("Code").ToString.Replace("'", "''") &
                                          "', [Name] = '" & tDS.Tables("Stock_V").Rows(Y).Item("Name").ToString.Replace("'", "''") &
                                          "', [Note] = '" & tDS.Tables("Stock_V").Rows(Y).Item("Note").ToString.Replace("'", "''") &
                                 "', [UserName] = '" & tDS.Tables("Stock_V").Rows(Y).Item("UserName").ToString.Replace("'", "''") &
                                 "', [LastDate] = '" & CDate(tDS.Tables("Stock_V").Rows(Y).Item("LastDate").ToString).ToString(S_Date) & "'",
                                 " Where [Number] = " & NumRec)

        End Select

    End Sub

End Class
