' Converts a saved record whose Stock_F CodeInv is 4 into the document type picked in OptionsA.
' CmdInv_Click deletes the record's Stock_G lines and coded Stock_D rows and rebuilds them from
' the DG grid. It then fills a new ACC_D record, rewrites the Stock_F header with the new type,
' number and totals, opens the form for that type and closes this one. Gathered items get an extra
' Stock_G line marked 'X' and their own cost handling. Sql_Text doubles single quotes in text
' values built into the SQL strings.
Imports System.Math
Partial Public Class FrmSNA5
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The order of writes matters: lines are rebuilt and ACC_D is filled before Stock_F is
    ''' changed. If an earlier step fails, the handler is reached and CodeInv is never moved off 4.
    ''' </summary>
    Private Sub CmdInv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInv.Click
        ' Any statement that fails stops the procedure and jumps to the handler at the end, so
        ' later steps do not run after an earlier insert or update has failed.
        On Error GoTo CmdInv_Error
        ' Rows(0) expects the header row to exist, and without one the error handler reports the
        ' failure. CodeInv is compared as a number, so a stored "4" matches.
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString = 4 Then
            DS.Clear()
            SumNumbers()
            ' A NumCode of 0 means no customer code has been chosen, so nothing is written.
            If NumCode = 0 Then
                MsgBox("لا تستطيع التخزين والترحيل دون إدخال الزبون", MsgBoxStyle.Exclamation, STitle)
                Ok = False
                SCode.Focus()
                Exit Sub
            End If
            ' Only these three NoInv values lead to the dialog. The branches below read
            ' RadioButton1 to RadioButton7 of that same dialog.
            If NoInv = "طلب بيع" Then
                OptionsA.Tag = 1
                OptionsA.ShowDialog(Me)
            ElseIf NoInv = "طلب مرتجع" Then
                OptionsA.Tag = 2
                OptionsA.ShowDialog(Me)
            ElseIf NoInv = "عرض سعر" Then
                OptionsA.Tag = 3
                OptionsA.ShowDialog(Me)
            End If
            ' Cancel leaves the record exactly as it was.
            If OptionsA.DialogResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
            If MsgBox(LMessage(22), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
                ' A quote with RadioButton7 is not posted at all. NoInv is set to the sales-order
                ' value and S_Save(True) stores it, so no stock or ACC_D rows are written here.
                If NoInv = "عرض سعر" And OptionsA.RadioButton7.Checked Then
                    NoInv = "طلب بيع"
                    S_Save(True)
                    Exit Sub
                End If
                Dim NumIn As Integer, T_Money As Double = 0, I As Integer, NumBD As Integer, CodeInv As Byte, BType As Byte, Frm As FrmSNA11, Frm4 As FrmSNA12, Frm5 As FrmSNA13, Frm51 As FrmSNA15
                Open_Net()
                ' SDate becomes today, and every date that defaults to SDate below uses it.
                SDate.Value = Now.Date
                Dim TTx As Double = 0
                Me.Cursor = Cursors.WaitCursor
                Dim STT As String = "", Dat1 As String = "", Dat2 As String = ""
                ' Both buttons are disabled while posting runs.
                CmdInv.Enabled = False
                CmdSave.Enabled = False
                ' NumP numbers the new Stock_G lines from 1, in grid order.
                NumP = 1
                New_Edit(17) = False
                ' The record's old lines and price rows are deleted before rebuilding, so the grid
                ' lines are not written twice.
                Data_Delete("Stock_G", " Where [Number] = " & NumRec)
                Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
                ' And binds tighter than Or, so this reads as (sales order with RadioButton1) or
                ' (quote with RadioButton6).
                If NoInv = "طلب بيع" And OptionsA.RadioButton1.Checked Or NoInv = "عرض سعر" And OptionsA.RadioButton6.Checked Then
                    ' CodeInv 2 or 0 replaces 4 in Stock_F, so the conversion branch does not run
                    ' again for this record.
                    tNoInv = "إخراج" : BType = 7 : CodeInv = 2
                    Read_NumB_Stock_F(tNoInv, NumB, "")
                    If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit <> "" Then
                        ' Example: with a year value of 3, a digit pattern of "0000" and NumRec
                        ' 57, STT becomes "3" & "1" & "0057" = "310057". Without the year it is
                        ' "10057", without the pattern "3157", and with neither it is "57".
                        STT = Users_ACC_T_Year & "1" & NumRec.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf Users_ACC_T_Year = 0 And tUsers_ACC_T_InvDigit <> "" Then
                        STT = "1" & NumRec.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit = "" Then
                        STT = Users_ACC_T_Year & "1" & NumRec
                    Else
                        STT = NumRec
                    End If
                ElseIf NoInv = "طلب بيع" And OptionsA.RadioButton2.Checked Or NoInv = "عرض سعر" And OptionsA.RadioButton5.Checked Then
                    tNoInv = "مبيعات" : BType = 5 : CodeInv = 0
                    ' STT is still empty when it is passed here and is not built from NumRec as in
                    ' the other branches.
                    Read_NumB_Stock_F("0", NumB, STT)
                ElseIf NoInv = "طلب مرتجع" And OptionsA.RadioButton4.Checked Then
                    tNoInv = "مر.إخراج" : BType = 7 : CodeInv = 2
                    Read_NumB_Stock_F(tNoInv, NumB, "")
                    If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit <> "" Then
                        ' Returns use "2" where the outgoing branch uses "1".
                        STT = Users_ACC_T_Year & "2" & NumRec.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf Users_ACC_T_Year = 0 And tUsers_ACC_T_InvDigit <> "" Then
                        STT = "2" & NumRec.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit = "" Then
                        STT = Users_ACC_T_Year & "2" & NumRec
                    Else
                        STT = NumRec
                    End If
                ElseIf NoInv = "طلب مرتجع" And OptionsA.RadioButton3.Checked Then
                    tNoInv = "مر.مبيعات" : BType = 5 : CodeInv = 0
                    Read_NumB_Stock_F("0", NumB, STT)
                End If
                Read_NumB_ACC_D(tNoInv, NumBD, Dat2)
                NumIn = Add_Rec_Empty(12, "ACC_D")
                For I = 0 To DG.RowCount - 1
                    ' Rows with an empty code cell, including the blank rows Ref adds, are
                    ' skipped.
                    If DG.Item(2, I).Value <> "" Then
                        ' Rows(0) below expects the code to exist in Stock_A. If it does not, the
                        ' handler is reached after the deletes have already run.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Sql_Text(DG.Item(2, I).Value) & "'", "Stock_A", DS)
                        ' An empty date cell falls back to SDate, which is today.
                        If DG.Item(16, I).Value = "" Then
                            Dat1 = Format(SDate.Value, S_Date)
                        Else
                            Dat1 = Format(CDate(DG.Item(16, I).Value), S_Date)
                        End If
                        If DG.Item(17, I).Value = "" Then
                            Dat2 = Format(SDate.Value, S_Date)
                        Else
                            Dat2 = Format(CDate(DG.Item(17, I).Value), S_Date)
                        End If
                        ' Rows whose group is "*" keep their typed name, and every other row is
                        ' renamed from Stock_A.
                        If DG.Item(1, I).Value <> "*" Then DG.Item(3, I).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If OptionsA.SStock <> "" Then DG.Item(0, I).Value = OptionsA.SStock
                        Dim SRet As Double
                        ' The Gather text is compared with True, so "True" takes this path.
                        If DS.Tables("Stock_A").Rows(0).Item("Gather").ToString = True Then
                            If Users_Check(11) Then
                                ' The first call passes empty Mensure, Color and Type and False
                                ' before SRet. The second call, after the 'X' line, passes the
                                ' row's values and True.
                                Add_Items_Gather(NumRec, tNoInv, SMoney.Text, Val(SolM.Text), False, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, DG.Item(0, I).Value, "", "", "", Val(DG.Item(8, I).Value), False, SRet, True, SDate.Value, Pay.Text)
                            Else
                                Add_Items_Gather11(NumRec, tNoInv, SMoney.Text, Val(SolM.Text), False, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, DG.Item(0, I).Value, "", "", Val(DG.Item(7, I).Value), Val(DG.Item(8, I).Value), Val(DG.Item(9, I).Value), False, SRet, True, SDate.Value, Pay.Text)
                            End If
                            If Val(DG.Item(8, I).Value) <> 0 And Users_Check(11) Then
                                ' Whatever SRet holds is divided by the row quantity, which is
                                ' column 8 or 9 depending on the layout. Example: 150 over 3 gives
                                ' a unit value of 50, rounded to Users_Digits.
                                SRet = Round(SRet / Val(DG.Item(8, I).Value), Users_Digits)
                            ElseIf Val(DG.Item(9, I).Value) <> 0 And Users_Check(11) = False Then
                                SRet = Round(SRet / Val(DG.Item(9, I).Value), Users_Digits)
                            Else
                                ' A zero quantity sets SRet to 0 instead of dividing.
                                SRet = 0
                            End If
                            If Users_Check(11) Then
                                ' The 'X' line stores zero discount, VAT and TVAT, a unit price of
                                ' SRet and a total of quantity times SRet. Ref's filter hides this
                                ' line.
                                Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & Sql_Text(DG.Item(0, I).Value) & "', '" & Sql_Text(DG.Item(1, I).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Text(DG.Item(2, I).Value) & "', '" & Sql_Text(DG.Item(3, I).Value) & "', '" & Sql_Text(DG.Item(5, I).Value) & "', '" & Sql_Text(DG.Item(4, I).Value) & "', '" & Sql_Text(DG.Item(15, I).Value) & "', '" & Sql_Text(DG.Item(6, I).Value) & "'" & ", '" & Sql_Text(DG.Item(7, I).Value) & "', '" & Dat1 & "', '" & Dat2 & "', '" & Sql_Text(DG.Item(9, I).Value) & "', 'X', 0, 0, " & Val(DG.Item(8, I).Value) & ", " & SRet & ", " & Round(Val(DG.Item(8, I).Value) * SRet, Users_Digits) & ", 0, 0, " & Change_To_String(True))
                            Else
                                ' In this layout Serial comes from Val(column 7) and Type from
                                ' Val(column 8), matching the column order Ref uses.
                                Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & Sql_Text(DG.Item(0, I).Value) & "', '" & Sql_Text(DG.Item(1, I).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Text(DG.Item(2, I).Value) & "', '" & Sql_Text(DG.Item(3, I).Value) & "', '" & Val(DG.Item(7, I).Value) & "'," & " '" & Sql_Text(DG.Item(4, I).Value) & "', '" & Sql_Text(DG.Item(15, I).Value) & "', '" & Sql_Text(DG.Item(5, I).Value) & "', '" & Sql_Text(DG.Item(6, I).Value) & "', '" & Dat1 & "', '" & Dat2 & "', '" & Val(DG.Item(8, I).Value) & "', 'X', 0, 0, " & Val(DG.Item(9, I).Value) & ", " & SRet & ", " & Round(Val(DG.Item(9, I).Value) * SRet, Users_Digits) & ", 0, 0, " & Change_To_String(True))
                            End If
                            If Users_Check(11) Then
                                Add_Items_Gather(NumRec, tNoInv, SMoney.Text, Val(SolM.Text), False, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, DG.Item(0, I).Value, DG.Item(6, I).Value, DG.Item(7, I).Value, DG.Item(9, I).Value, Val(DG.Item(8, I).Value), True, SRet, True, SDate.Value, Pay.Text)
                            Else
                                Add_Items_Gather11(NumRec, tNoInv, SMoney.Text, Val(SolM.Text), False, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, DG.Item(0, I).Value, DG.Item(5, I).Value, DG.Item(6, I).Value, Val(DG.Item(7, I).Value), Val(DG.Item(8, I).Value), Val(DG.Item(9, I).Value), True, SRet, True, SDate.Value, Pay.Text)
                            End If
                            ' The 'X' line uses up its own Num. Example: a first gathered row
                            ' writes Num 1 as 'X' and Num 2 as the regular line, and the next row
                            ' starts at 3.
                            NumP += 1
                        End If
                        If Users_Check(11) Then
                            Add_Items_Balance(tNoInv, SMoney.Text, SolM.Text, T_Money, False, DG.Item(2, I).Value, DG.Item(0, I).Value, DG.Item(6, I).Value, DG.Item(7, I).Value, DG.Item(9, I).Value, Val(DG.Item(8, I).Value), Val(DG.Item(12, I).Value), Val(DG.Item(13, I).Value), SRet, NumRec, SDate.Value, Pay.Text)
                            ' TTx sums the rounded SRet of every row and is stored as SolRet in
                            ' Stock_F.
                            TTx = Round(TTx + SRet, Users_Digits)
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & Sql_Text(DG.Item(0, I).Value) & "', '" & Sql_Text(DG.Item(1, I).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Text(DG.Item(2, I).Value) & "', '" & Sql_Text(DG.Item(3, I).Value) & "', '" & Sql_Text(DG.Item(5, I).Value) & "', '" & Sql_Text(DG.Item(4, I).Value) & "', '" & Sql_Text(DG.Item(15, I).Value) & "', '" & Sql_Text(DG.Item(6, I).Value) & "'" & ", '" & Sql_Text(DG.Item(7, I).Value) & "', '" & Dat1 & "', '" & Dat2 & "', '" & Sql_Text(DG.Item(9, I).Value) & "', '', " & Val(DG.Item(10, I).Value) & ", " & Val(DG.Item(11, I).Value) & "," & " " & Val(DG.Item(8, I).Value) & ", " & Val(DG.Item(12, I).Value) & ", " & Val(DG.Item(13, I).Value) & ", " & Val(DG.Item(14, I).Value) & ", " & SRet & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))
                            ' A price row goes to Stock_D only when the unit price in column 12 is
                            ' not 0.
                            If Val(DG.Item(12, I).Value) <> 0 Then
                                Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & Sql_Text(SCode.Text) & "', '" & Sql_Text(DG.Item(2, I).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(DG.Item(12, I).Value) & ", '" & Sql_Text(SMoney.Text) & "', " & Val(SolM.Text) & ", '" & Sql_Text(DG.Item(9, I).Value) & "'")
                            End If
                        Else
                            Add_Items_Balance11(tNoInv, SMoney.Text, SolM.Text, T_Money, False, DG.Item(2, I).Value, DG.Item(0, I).Value, DG.Item(5, I).Value, DG.Item(6, I).Value, Val(DG.Item(7, I).Value), Val(DG.Item(8, I).Value), Val(DG.Item(9, I).Value), Val(DG.Item(12, I).Value), Val(DG.Item(13, I).Value), SRet, NumRec, SDate.Value, Pay.Text)
                            TTx = Round(TTx + SRet, Users_Digits)
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & Sql_Text(DG.Item(0, I).Value) & "', '" & Sql_Text(DG.Item(1, I).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Text(DG.Item(2, I).Value) & "', '" & Sql_Text(DG.Item(3, I).Value) & "', '" & Val(DG.Item(7, I).Value) & "'," & " '" & Sql_Text(DG.Item(4, I).Value) & "', '" & Sql_Text(DG.Item(15, I).Value) & "', '" & Sql_Text(DG.Item(5, I).Value) & "', '" & Sql_Text(DG.Item(6, I).Value) & "', '" & Dat1 & "', '" & Dat2 & "', '" & Val(DG.Item(8, I).Value) & "', '', " & Val(DG.Item(10, I).Value) & ", " & Val(DG.Item(11, I).Value) & ", " & Val(DG.Item(9, I).Value) & ", " & Val(DG.Item(12, I).Value) & ", " & Val(DG.Item(13, I).Value) & ", " & Val(DG.Item(14, I).Value) & ", " & SRet & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))
                            If Val(DG.Item(12, I).Value) <> 0 Then
                                ' In this layout the Stock_D Type comes from Stock_A.Type1, not
                                ' from the grid.
                                Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & Sql_Text(SCode.Text) & "', '" & Sql_Text(DG.Item(2, I).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(DG.Item(12, I).Value) & ", '" & Sql_Text(SMoney.Text) & "', " & Val(SolM.Text) & ", '" & Sql_Text(DS.Tables("Stock_A").Rows(0).Item("Type1").ToString) & "'")
                            End If
                        End If
                        ' The Stock_A table is emptied before the next row's read.
                        DS.Tables("Stock_A").Clear()
                        NumP += 1
                    End If
                Next
                Data_UpDate("ACC_D", "[Code] = " & BType & ", [NumB] = " & NumBD & ", [NumRec] = '" & STT & "', [NumInv] = " & NumRec & ", [NoInv] = '" & tNoInv & "', [NoInvE] = '" & To_English(tNoInv) & "', [Money] = '" & Sql_Text(SMoney.Text) & "', [RMoney] = '" & Sql_Text(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & ", [Note] = '" & Sql_Text(Note.Text) & "', [SP] = " & Change_To_String(SP.Checked), " Where [Number] = " & NumIn)
                ' Stock_F takes the new type, NumB, STT as NumInv and NumIn as NumRec, plus the
                ' totals and the customer fields from the form.
                Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = " & CodeInv & ", [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & STT & "', [NumOrder] = '" & Sql_Text(NumInv.Text) & "', [NumRec] = " & NumIn & ", [NoInv] = '" & tNoInv & "', [NoInvE] = '" & To_English(tNoInv) & "', [Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolRet] = " & TTx & ", [MVAT] = " & MVAT & ", [Discount] = " & Val(Discount.Text) & ", [Money] = '" & Sql_Text(SMoney.Text) & "', [RMoney] = '" & Sql_Text(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & ", [NumCode] = " & NumCode & ", [Code] = '" & Sql_Text(SCode.Text) & "', [Name] = '" & Sql_Text(SName.Text) & "', [NCustomer] = " & NCustomer & ", [CCode] = '" & Sql_Text(CCode.Text) & "', [Customer] = '" & Sql_Text(Customer.Text) & "', [TSale] = '" & Sql_Text(TSale.Text) & "', [TSaleE] = '" & Sql_Text(To_English(TSale.Text)) & "', [Pay] = '" & Sql_Text(Pay.Text) & "', [TPay] = '" & Sql_Text(TPay.Text) & "', [TPayE] = '" & Sql_Text(To_English(TPay.Text)) & "', [PayTime] = " & Val(PayTime.Text) & ", [Note] = '" & Sql_Text(Note.Text) & "', [SalesMan] = '" & Sql_Text(SalesMan.Text) & "', [Audit] = " & Change_To_String(Audit.Checked) & ", [SP] = " & Change_To_String(SP.Checked) & ", [UserName] = '" & Sql_Text(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
                T_NumRec = NumRec : GSearch(3) = "" : Close_Net() : Me.Cursor = Cursors.Default
                ' Users_Check(10) is turned off while the opened form is shown and restored from
                ' Ok afterwards.
                Ok = Users_Check(10) : Users_Check(10) = False
                ' The form that opens and the New_Edit slot it uses both depend on the new type.
                If tNoInv = "مبيعات" Then
                    New_Edit(9) = Users_CheckL(62)
                    Frm = New FrmSNA11
                    Frm.ShowDialog(Me)
                ElseIf tNoInv = "مر.مبيعات" Then
                    New_Edit(10) = Users_CheckL(62)
                    Frm4 = New FrmSNA12
                    Frm4.ShowDialog(Me)
                ElseIf tNoInv = "إخراج" Then
                    New_Edit(11) = Users_CheckL(72)
                    Frm5 = New FrmSNA13
                    Frm5.ShowDialog(Me)
                ElseIf tNoInv = "مر.إخراج" Then
                    New_Edit(19) = Users_EmpChk(32)
                    Frm51 = New FrmSNA15
                    Frm51.ShowDialog(Me)
                End If
                Users_Check(10) = Ok
                Me.Close()
            End If
        Else
            ' A record whose CodeInv is not 4 only has its buttons disabled, and nothing is
            ' posted.
            DS.Clear()
            CmdInv.Enabled = False
            CmdSave.Enabled = False
            New_Edit(17) = False
        End If

        ' Exit Sub keeps a successful run from falling into the handler.
        Exit Sub

CmdInv_Error:
        ' The cursor is reset because WaitCursor may have been set before the failure.
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)

    End Sub

    Private Shared Function Sql_Text(ByVal Value As Object) As String
        ' Concatenating with "" turns Nothing into an empty string, and doubling quotes turns it's
        ' into it''s for a SQL literal.
        Dim Result As String = Value & ""
        Return Result.Replace("'", "''")
    End Function
End Class
