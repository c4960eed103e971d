' Converts the loaded draft order, return draft or quote into a final document when CmdInv is
' clicked. The conversion runs only when the Stock_F record's CodeInv is 4, and the OptionsE
' dialog chooses the target. The target is Products Out, Sales, Returned Out or Returned Sales;
' for a quote, it can instead be plain re-saving as a draft order. The record's Stock_G lines and
' its Stock_D price rows are deleted, and each grid row is posted through the balance routines and
' written back. Items flagged Gather also get an extra component line. Afterwards, a new ACC_D
' record and the Stock_F header are filled with the new type, numbers and totals, and the form for
' that type opens before this form closes.
Partial Public Class FrmSNE5
    Inherits System.Windows.Forms.Form

    Private Sub CmdInv_Click(sender As Object, e As EventArgs) Handles CmdInv.Click
        ' Any statement that fails stops the procedure and jumps to the handler at the end, so
        ' later steps do not run after an earlier insert or update has failed.
        On Error GoTo CmdInv_Error
        ' Rows(0) assumes the record exists. A missing record raises an error, which goes to the
        ' handler at the end.
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString() = 4 Then

            ' The whole DataSet is cleared, including the header row just read, before the loop
            ' reuses it for Stock_A lookups.
            DS.Clear()

            SumNumbers()

            Dim TypeA As Byte, STotal As Double
            Dim NumBB As Integer, CodeBB As Byte, tDate As String = "", tDate2 As String = "", TotalItem As Double
            Dim I As Integer, SNum As String, NumRec2 As Integer

            ' A NumCode of 0 means no customer is chosen. Ok is reset and focus goes to SCode so
            ' the user can enter one.
            If NumCode = 0 Then
                MsgBox("You cannot save, without the customer entry", MsgBoxStyle.Exclamation, STitle) : Ok = False : Me.SCode.Focus()
                Exit Sub
            End If

            ' The Tag tells OptionsE which kind of source document is being converted: 1, 2 or 3.
            If NoInv = "Draft Order" Then
                OptionsE.Tag = 1 : OptionsE.ShowDialog(Me)
            ElseIf NoInv = "Return Draft" Then
                OptionsE.Tag = 2 : OptionsE.ShowDialog(Me)
            ElseIf NoInv = "Quote" Then
                OptionsE.Tag = 3 : OptionsE.ShowDialog(Me)
            End If

            If OptionsE.DialogResult = Windows.Forms.DialogResult.Cancel Then Exit Sub

            If MsgBox(LMessage(22), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.No Then Exit Sub

            ' Choosing the draft-order option for a quote only re-saves the record as a Draft
            ' Order through S_Save. Nothing is posted to stock or accounts.
            If NoInv = "Quote" And OptionsE.RadioButton7.Checked = True Then
                NoInv = "Draft Order"
                S_Save(True)
                Exit Sub
            End If

            Open_Net()

            Dim MSZ As Double = 0D

            ' The converted document is dated today. Empty line dates in the grid also fall back
            ' to this value.
            SDate.Value = Now.Date
            STotal = 0

            Me.Cursor = Cursors.WaitCursor
            SNum = ""

            ' Both buttons stay disabled from here on. On success the form closes, so they are
            ' never turned back on.
            CmdInv.Enabled = False : CmdSave.Enabled = False
            tDate = "" : tDate2 = ""
            ' NumP numbers the rewritten Stock_G lines from 1, in grid order.
            NumP = 1 : New_Edit(17) = False

            ' The existing lines of this record are deleted and then rewritten in full from the
            ' grid. The loop below re-inserts the Stock_D rows as well.
            Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)

            If (NoInv = "Draft Order" And OptionsE.RadioButton1.Checked) Or (NoInv = "Quote" And OptionsE.RadioButton6.Checked) Then

                ' TypeA becomes the ACC_D code, and CodeBB becomes the new CodeInv in Stock_F.
                tNoInv = "Products Out" : TypeA = 7

                CodeBB = 2

                Read_NumB_Stock_F(tNoInv, NumB, "")

                ' The number is built as year, then the type digit "1", then NumRec in the digit
                ' format. For example, year 7, format "0000" and NumRec 57 give "710057". Without
                ' a format the number is not padded, and without a year the prefix is dropped.
                If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit <> "" Then
                    SNum = Users_ACC_T_Year & "1" & NumRec.ToString(tUsers_ACC_T_InvDigit)
                ElseIf Users_ACC_T_Year = 0 And tUsers_ACC_T_InvDigit <> "" Then
                    SNum = "1" & NumRec.ToString(tUsers_ACC_T_InvDigit)
                ElseIf Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit = "" Then
                    SNum = Users_ACC_T_Year & "1" & NumRec
                Else
                    SNum = NumRec
                End If

            ElseIf (NoInv = "Draft Order" And OptionsE.RadioButton2.Checked) Or (NoInv = "Quote" And OptionsE.RadioButton5.Checked) Then

                tNoInv = "Sales" : TypeA = 5

                CodeBB = 0

                ' For sales, SNum is not built here. It is passed to Read_NumB_Stock_F together
                ' with "0".
                Read_NumB_Stock_F("0", NumB, SNum)

            ElseIf NoInv = "Return Draft" And OptionsE.RadioButton4.Checked Then

                tNoInv = "Returned Out" : TypeA = 7

                CodeBB = 2

                Read_NumB_Stock_F(tNoInv, NumB, "")

                If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit <> "" Then
                    ' Returned Out uses the type digit "2" in the same scheme.
                    SNum = Users_ACC_T_Year & "2" & NumRec.ToString(tUsers_ACC_T_InvDigit)
                ElseIf Users_ACC_T_Year = 0 And tUsers_ACC_T_InvDigit <> "" Then
                    SNum = "2" & NumRec.ToString(tUsers_ACC_T_InvDigit)
                ElseIf Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit = "" Then
                    SNum = Users_ACC_T_Year & "2" & NumRec
                Else
                    SNum = NumRec
                End If

            ElseIf NoInv = "Return Draft" And OptionsE.RadioButton3.Checked Then

                tNoInv = "Returned Sales" : TypeA = 5

                CodeBB = 0

                Read_NumB_Stock_F("0", NumB, SNum)

            End If

            ' The tDate2 passed here is replaced for each row inside the loop.
            Read_NumB_ACC_D(tNoInv, NumBB, tDate2)

            ' An empty ACC_D record is created now. Its number, NumRec2, is filled at the ACC_D
            ' update after the loop and stored in Stock_F.
            NumRec2 = Add_Rec_Empty(12, "ACC_D")

            With DG
                For I = 0 To .RowCount - 1 Step 1
                    ' Rows with an empty code are skipped, which includes the blank rows Ref
                    ' appends.
                    If .Item(2, I).Value <> "" Then

                        ' Rows(0) of this lookup must exist. An unknown code stops the whole
                        ' procedure through the error handler.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(.Item(2, I).Value) & "'", "Stock_A", DS)

                        If .Item(16, I).Value = "" Then
                            tDate = Format(SDate.Value, S_Date)
                        Else
                            tDate = Format(CDate(.Item(16, I).Value), S_Date)
                        End If

                        If .Item(17, I).Value = "" Then
                            tDate2 = Format(SDate.Value, S_Date)
                        Else
                            tDate2 = Format(CDate(.Item(17, I).Value), S_Date)
                        End If

                        ' Unless the group cell is "*", the name is refreshed from NameA in
                        ' Stock_A.
                        If .Item(1, I).Value <> "*" Then .Item(3, I).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString()

                        ' A stock chosen in OptionsE replaces the stock on every line.
                        If OptionsE.SStock <> "" Then .Item(0, I).Value = OptionsE.SStock

                        ' The Gather text is converted to a Boolean. For these items, the first
                        ' call (flag False) yields a total in TotalItem, which is then turned into
                        ' a per-unit value.
                        If DS.Tables("Stock_A").Rows(0).Item("Gather").ToString() Then
                            If Users_Check(11) Then
                                Add_Items_Gather(NumRec, tNoInv, SMoney.Text, Val(SolM.Text), False, CInt(DS.Tables("Stock_A").Rows(0).Item("Number").ToString()), .Item(0, I).Value, "", "", "", Val(.Item(8, I).Value), False, TotalItem, True, SDate.Value, Pay.Text)
                            Else
                                Add_Items_Gather11(NumRec, tNoInv, SMoney.Text, Val(SolM.Text), False, CInt(DS.Tables("Stock_A").Rows(0).Item("Number").ToString()), .Item(0, I).Value, "", "", Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), False, TotalItem, True, SDate.Value, Pay.Text)
                            End If

                            ' Quantity is column 8 in one layout and column 9 in the other. For
                            ' example, a TotalItem of 120 for a quantity of 4 becomes 30 per unit.
                            ' A quantity of 0 gives 0 instead of dividing.
                            If Val(.Item(8, I).Value) <> 0 And Users_Check(11) Then
                                TotalItem = Math.Round(TotalItem / Val(.Item(8, I).Value), Users_Digits)
                            ElseIf Val(.Item(9, I).Value) <> 0 And Users_Check(11) = False Then
                                TotalItem = Math.Round(TotalItem / Val(.Item(9, I).Value), Users_Digits)
                            Else
                                TotalItem = 0
                            End If

                            ' This component line is marked with TypeE 'X', so Ref will not
                            ' display it. Its Total is the quantity times the unit value, for
                            ' example 4 × 30 = 120.
                            If Users_Check(11) Then
                                Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlText(.Item(0, I).Value) & "', '" & SqlText(.Item(1, I).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString() & ", '" & SqlText(.Item(2, I).Value) & "', '" & SqlText(.Item(3, I).Value) & "', '" & SqlText(.Item(5, I).Value) & "', '" & SqlText(.Item(4, I).Value) & "', '" & SqlText(.Item(15, I).Value) & "', '" & SqlText(.Item(6, I).Value) & "'" & ", '" & SqlText(.Item(7, I).Value) & "', '" & tDate & "', '" & tDate2 & "', '" & SqlText(.Item(9, I).Value) & "', 'X', 0, 0, " & Val(.Item(8, I).Value) & ", " & TotalItem & ", " & Math.Round(Val(.Item(8, I).Value) * TotalItem, Users_Digits) & ", 0, 0, " & Change_To_String(True))
                            Else
                                Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlText(.Item(0, I).Value) & "', '" & SqlText(.Item(1, I).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString() & ", '" & SqlText(.Item(2, I).Value) & "', '" & SqlText(.Item(3, I).Value) & "', '" & Val(.Item(7, I).Value) & "'," & " '" & SqlText(.Item(4, I).Value) & "', '" & SqlText(.Item(15, I).Value) & "', '" & SqlText(.Item(5, I).Value) & "', '" & SqlText(.Item(6, I).Value) & "', '" & tDate & "', '" & tDate2 & "', '" & Val(.Item(8, I).Value) & "', 'X', 0, 0, " & Val(.Item(9, I).Value) & ", " & TotalItem & ", " & Math.Round(Val(.Item(9, I).Value) * TotalItem, Users_Digits) & ", 0, 0, " & Change_To_String(True))
                            End If

                            ' The second call passes True and includes the line's measure, color
                            ' and type cells.
                            If Users_Check(11) Then
                                Add_Items_Gather(NumRec, tNoInv, SMoney.Text, Val(SolM.Text), False, CInt(DS.Tables("Stock_A").Rows(0).Item("Number").ToString()), .Item(0, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value, Val(.Item(8, I).Value), True, TotalItem, True, SDate.Value, Pay.Text)
                            Else
                                Add_Items_Gather11(NumRec, tNoInv, SMoney.Text, Val(SolM.Text), False, CInt(DS.Tables("Stock_A").Rows(0).Item("Number").ToString()), .Item(0, I).Value, .Item(5, I).Value, .Item(6, I).Value, Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), True, TotalItem, True, SDate.Value, Pay.Text)
                            End If

                            ' NumP is advanced so that the main line written next gets its own
                            ' Num.
                            NumP = NumP + 1
                        End If

                        If Users_Check(11) Then
                            ' Each line is posted through the balance routine. The TotalItem it
                            ' yields is added into MSZ, rounded to Users_Digits, and MSZ becomes
                            ' SolRet in the Stock_F header.
                            Add_Items_Balance(tNoInv, SMoney.Text, CDbl(SolM.Text), STotal, False, .Item(2, I).Value, .Item(0, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value, Val(.Item(8, I).Value), Val(.Item(12, I).Value), Val(.Item(13, I).Value), TotalItem, NumRec, SDate.Value, Pay.Text) : MSZ = Math.Round(MSZ + TotalItem, Users_Digits)

                            ' The main line has an empty TypeE, so Ref shows it. TotalItem is
                            ' stored in its SolRet column.
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlText(.Item(0, I).Value) & "', '" & SqlText(.Item(1, I).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString() & ", '" & SqlText(.Item(2, I).Value) & "', '" & SqlText(.Item(3, I).Value) & "', '" & SqlText(.Item(5, I).Value) & "', '" & SqlText(.Item(4, I).Value) & "', '" & SqlText(.Item(15, I).Value) & "', '" & SqlText(.Item(6, I).Value) & "'" & ", '" & SqlText(.Item(7, I).Value) & "', '" & tDate & "', '" & tDate2 & "', '" & SqlText(.Item(9, I).Value) & "', '', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & "," & " " & Val(.Item(8, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & TotalItem & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString()))
                            ' A Stock_D price row is written only when the unit price is non-zero.
                            ' Its Type comes from column 9 here, but from Type1 in Stock_A in the
                            ' other layout.
                            If Val(.Item(12, I).Value) <> 0 Then
                                Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & SqlText(SCode.Text) & "', '" & SqlText(.Item(2, I).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, I).Value) & ", '" & SqlText(SMoney.Text) & "', " & Val(SolM.Text) & ", '" & SqlText(.Item(9, I).Value) & "'")
                            End If
                        Else
                            Add_Items_Balance11(tNoInv, SMoney.Text, CDbl(SolM.Text), STotal, False, .Item(2, I).Value, .Item(0, I).Value, .Item(5, I).Value, .Item(6, I).Value, Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), Val(.Item(12, I).Value), Val(.Item(13, I).Value), TotalItem, NumRec, SDate.Value, Pay.Text) : MSZ = Math.Round(MSZ + TotalItem, Users_Digits)

                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlText(.Item(0, I).Value) & "', '" & SqlText(.Item(1, I).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString() & ", '" & SqlText(.Item(2, I).Value) & "', '" & SqlText(.Item(3, I).Value) & "', '" & Val(.Item(7, I).Value) & "'," & " '" & SqlText(.Item(4, I).Value) & "', '" & SqlText(.Item(15, I).Value) & "', '" & SqlText(.Item(5, I).Value) & "', '" & SqlText(.Item(6, I).Value) & "', '" & tDate & "', '" & tDate2 & "', '" & Val(.Item(8, I).Value) & "', '', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & ", " & Val(.Item(9, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & TotalItem & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString()))
                            If Val(.Item(12, I).Value) <> 0 Then
                                Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & SqlText(SCode.Text) & "', '" & SqlText(.Item(2, I).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, I).Value) & ", '" & SqlText(SMoney.Text) & "', " & Val(SolM.Text) & ", '" & SqlText(DS.Tables("Stock_A").Rows(0).Item("Type1").ToString()) & "'")
                            End If
                        End If

                        ' Stock_A is cleared so that the next row's lookup starts again at
                        ' Rows(0).
                        DS.Tables("Stock_A").Clear() : NumP = NumP + 1
                    End If
                Next I
            End With

            Data_UpDate("ACC_D", "[Code] = " & TypeA & ", [NumB] = " & NumBB & ", [NumRec] = '" & SqlText(SNum) & "', [NumInv] = " & NumRec & ", [NoInvE] = '" & SqlText(tNoInv) & "', [NoInv] = '" & SqlText(To_Arabic(tNoInv)) & "', [Money] = '" & SqlText(SMoney.Text) & "', [RMoney] = '" & SqlText(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & ", [Note] = '" & SqlText(Note.Text) & "', [SP] = " & Change_To_String(SP.Checked), " Where [Number] = " & NumRec2)
            ' NumOrder keeps the text of the original draft's number, while NumInv receives the
            ' new SNum.
            Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = " & CodeBB & ", [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & SqlText(SNum) & "', [NumOrder] = '" & SqlText(NumInv.Text) & "', [NumRec] = " & NumRec2 & ", [NoInvE] = '" & SqlText(tNoInv) & "', [NoInv] = '" & SqlText(To_Arabic(tNoInv)) & "', [Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolRet] = " & MSZ & ", [MVAT] = " & MVAT & ", [Discount] = " & Val(Discount.Text) & ", [Money] = '" & SqlText(SMoney.Text) & "', [RMoney] = '" & SqlText(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & ", [NumCode] = " & NumCode & ", [Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "', [NCustomer] = " & NCustomer & ", [CCode] = '" & SqlText(CCode.Text) & "', [Customer] = '" & SqlText(Customer.Text) & "', [TSaleE] = '" & SqlText(TSale.Text) & "', [TSale] = '" & SqlText(To_Arabic(TSale.Text)) & "', [Pay] = '" & SqlText(Pay.Text) & "', [TPayE] = '" & SqlText(TPay.Text) & "', [TPay] = '" & SqlText(To_Arabic(TPay.Text)) & "', [PayTime] = " & Val(PayTime.Text) & ", [Note] = '" & SqlText(Note.Text) & "', [SalesMan] = '" & SqlText(SalesMan.Text) & "', [Audit] = " & Change_To_String(Audit.Checked) & ", [SP] = " & Change_To_String(SP.Checked) & ", [UserName] = '" & SqlText(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)

            ' T_NumRec carries the converted record to the form opened below. The connection
            ' closes only after every write is done.
            T_NumRec = NumRec : GSearch(3) = "" : Close_Net()

            ' Users_Check(10) is saved in Ok and cleared while the target form is open, then
            ' restored before this form closes.
            Me.Cursor = Cursors.Default : Ok = Users_Check(10) : Users_Check(10) = False

            ' The form that opens matches the converted type. Its New_Edit flag is first set from
            ' a permission check.
            If tNoInv = "Sales" Then
                New_Edit(9) = Users_CheckL(62)
                Dim FrmSNE11 As New FrmSNE11 : FrmSNE11.ShowDialog(Me)

            ElseIf tNoInv = "Returned Sales" Then
                New_Edit(10) = Users_CheckL(62)
                Dim FrmSNE12 As New FrmSNE12 : FrmSNE12.ShowDialog(Me)

            ElseIf tNoInv = "Products Out" Then
                New_Edit(11) = Users_CheckL(72)
                Dim FrmSNE13 As New FrmSNE13 : FrmSNE13.ShowDialog(Me)

            ElseIf tNoInv = "Returned Out" Then

                New_Edit(19) = Users_EmpChk(32)

                Dim FrmSNE15 As New FrmSNE15 : FrmSNE15.ShowDialog(Me)

            End If

            Users_Check(10) = Ok : Me.Close()

        Else
            ' When the record is not convertible, nothing is written, and both buttons are
            ' disabled.
            DS.Clear() : CmdInv.Enabled = False : CmdSave.Enabled = False : New_Edit(17) = False
        End If

        Exit Sub

CmdInv_Error:
        ' The cursor is restored and the error text is shown. If the failure happened after the
        ' buttons were disabled, they stay disabled.
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)

    End Sub

End Class
