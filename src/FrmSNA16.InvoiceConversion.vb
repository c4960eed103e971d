' Posts a document whose Stock_F row has CodeInv 4. After checks and a confirmation, it rebuilds
' the item lines in Stock_G and Stock_D from the grid DG, fills a reserved ACC_D row, and marks
' the Stock_F header with CodeInv 2 and a composed number T_Num. Control runs from the Stock_F
' lookup through the supplier check and the OptionsA dialog. It then deletes the old lines,
' reserves the ACC_D row and walks the grid, and only after that writes ACC_D and Stock_F, so the
' header changes last. The one DataSet DS is reused for every table and cleared between uses, so
' each Rows(0) refers to the latest read. On success FrmSNA14 opens modally and this form closes.
Imports SALES.Module1
Imports SALES.MdlConnection

Partial Public Class FrmSNA16
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every path either leaves early without writing anything or ends with this form closing.
    ''' </summary>
    Private Sub CmdInv_Click(sender As Object, e As EventArgs) Handles CmdInv.Click
        ' A failed read, insert or update stops the posting before the document is marked posted.
        On Error GoTo CmdInv_Err
        ' If no Stock_F row has this Number, Rows(0) on the next line raises and control jumps to
        ' CmdInv_Err.
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)

        ' The field text is compared with 4 through VB conversion. Only documents with this code
        ' are posted; any other value takes the Else branch, which just disables both buttons.
        If DS.Tables("Stock_F").Rows(0)("CodeInv").ToString = 4 Then
            DS.Clear()
            ' SumNumbers runs before the supplier test so the totals are current. NumCode 0 means
            ' no supplier is set, so nothing is written and focus goes back to SCode.
            SumNumbers()
            If NumCode = 0 Then
                MsgBox("لا تستطيع التخزين والترحيل دون إدخال المورد", MsgBoxStyle.Exclamation, STitle)
                Ok = False
                SCode.Focus()
                Exit Sub
            Else
                'Ask Choses = =
                If NoInv = "عرض شراء" Then
                    ' Only a quotation (عرض شراء) shows OptionsA, with Tag 5. Other types preset
                    ' DialogResult to OK, so the Cancel test below lets them through with no
                    ' dialog.
                    OptionsA.Tag = 5
                    OptionsA.ShowDialog(Me)
                Else
                    OptionsA.DialogResult = Windows.Forms.DialogResult.OK
                End If
                If OptionsA.DialogResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
            End If

            'Update Date
            If MsgBox(LMessage(22), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then

                ' When RadioButton9 was chosen for a quotation, the document is only retyped as
                ' طلب شراء and saved through S_Save. No stock or account rows are touched.
                If NoInv = "عرض شراء" And OptionsA.RadioButton9.Checked = True Then
                    NoInv = "طلب شراء"
                    S_Save(True)
                    Exit Sub
                End If

                Open_Net()
                Dim NumRec_E As Integer
                Dim SolRet As Double = 0
                Dim Gather As Double
                Dim SolRet_I As Double
                ' SDate is reset to today before any write. The header, every Stock_D row and
                ' every empty grid date therefore use today's date.
                SDate.Value = Now.Date
                Gather = 0
                Me.Cursor = Cursors.WaitCursor
                Dim T_Num As String = ""
                ' The buttons stay disabled for the rest of the posting; only the error handler
                ' turns them back on.
                CmdInv.Enabled = False : CmdSave.Enabled = False
                Dim SDate1, SDate2 As String : SDate1 = "" : SDate2 = ""
                NumP = 1
                New_Edit(4) = False
                ' The Stock_G lines and linked Stock_D rows of this document are removed first, so
                ' posting again rebuilds them instead of adding duplicates.
                Data_Delete("Stock_G", " Where [Number] = " & NumRec)
                Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)

                'Add To ACC_D Payment In Begin Of Table
                tNoInv = "إدخال"
                Dim NumB_ACC_F As Integer
                Dim Code_ACC_D As Byte = 7
                Dim CodeInv As Byte = 2
                ' Code_ACC_D and CodeInv are the codes written later to the ACC_D row and to
                ' Stock_F. NumB goes into the Stock_F header.
                Read_NumB_Stock_F(tNoInv, NumB, "")
                If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit <> "" Then
                    ' Example: with Users_ACC_T_Year 24, tUsers_ACC_T_InvDigit "0000" and NumRec
                    ' 15, the result is "24" & "3" & "0015" = "2430015". With no digit format it
                    ' is "24315". With neither setting it is just "15".
                    T_Num = Users_ACC_T_Year & "3" & NumRec.ToString(tUsers_ACC_T_InvDigit)
                Else
                    If Users_ACC_T_Year = 0 And tUsers_ACC_T_InvDigit <> "" Then
                        T_Num = "3" & NumRec.ToString(tUsers_ACC_T_InvDigit)
                    Else
                        If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit = "" Then
                            T_Num = Users_ACC_T_Year & "3" & NumRec
                        Else
                            T_Num = NumRec
                        End If
                    End If
                End If

                'Add To ACC_D Debtor Credit Bank Gather
                Read_NumB_ACC_D(tNoInv, NumB_ACC_F, SDate2)
                ' An empty ACC_D row is reserved before the loop. It is filled after the loop, and
                ' its number NumRec_E is also stored in Stock_F.NumRec to link the two.
                NumRec_E = Add_Rec_Empty(12, "ACC_D")

                'Add To Stock_G From DataGrid
                Dim I As Integer
                With DG
                    For I = 0 To .RowCount - 1
                        'Clear Empty Cells
                        If .Item(2, I).Value <> "" Then 'Clear Empty Cells
                            ' This item's Stock_A row supplies Name, NumCode and Gather. The table
                            ' is cleared at the end of each grid row, so Rows(0) always means the
                            ' current item.
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, I).Value & "", "'", "''") & "'", "Stock_A", DS)
                            ' Empty date cells 16 and 17 fall back to SDate; filled ones are
                            ' parsed with CDate and reformatted with S_Date.
                            If .Item(16, I).Value = "" Then
                                SDate1 = Format(SDate.Value, S_Date)
                            Else
                                SDate1 = Format(CDate(.Item(16, I).Value), S_Date)
                            End If
                            If .Item(17, I).Value = "" Then
                                SDate2 = Format(SDate.Value, S_Date)
                            Else
                                SDate2 = Format(CDate(.Item(17, I).Value), S_Date)
                            End If

                            'Update Name
                            If .Item(1, I).Value <> "*" Then 'Empty
                                ' Rows whose group cell is "*" keep the name typed in the grid;
                                ' all other rows take NameA from Stock_A.
                                .Item(3, I).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                            End If

                            'Update Stock If Choose From Options
                            If OptionsA.SStock <> "" Then .Item(0, I).Value = OptionsA.SStock

                            ' The two branches read different column layouts. With Users_Check(11)
                            ' set, Serial, Type and Qty come from cells 5, 9 and 8. Otherwise
                            ' Stock_G.Serial gets Val of cell 7, Type gets Val of cell 8 and Qty
                            ' gets cell 9, matching how Activation_FrmAL6 fills those columns.
                            If Users_Check(11) = True Then 'Check Banck PActive
                                'Add To ACC_D Debtor Credit Bank Gather
                                Add_Items_Balance(tNoInv, SMoney.Text, SolM.Text, Gather, False, .Item(2, I).Value, .Item(0, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value, Val(.Item(8, I).Value), Val(.Item(12, I).Value), Val(.Item(13, I).Value), SolRet_I, NumRec, SDate.Value, Pay.Text)
                                ' SolRet adds each row's SolRet_I and is re-rounded to
                                ' Users_Digits every time. Example: with 2 digits, 1.005 + 2.333 =
                                ' 3.338 rounds to 3.34.
                                SolRet = System.Math.Round((SolRet + SolRet_I), Users_Digits)
                                'Add To Stock_G
                                Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", _
                                             NumRec & ", " & _
                                    NumP & ", '" & Replace(.Item(0, I).Value & "", "'", "''") & "', '" & Replace(.Item(1, I).Value & "", "'", "''") & "', " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & Replace(.Item(2, I).Value & "", "'", "''") & "', '" & Replace(.Item(3, I).Value & "", "'", "''") & "', '" & Replace(.Item(5, I).Value & "", "'", "''") & "', '" & Replace(.Item(4, I).Value & "", "'", "''") & "', '" & Replace(.Item(15, I).Value & "", "'", "''") & "', '" & Replace(.Item(6, I).Value & "", "'", "''") & "'" & ", '" & Replace(.Item(7, I).Value & "", "'", "''") & "', '" & SDate1 & "', '" & SDate2 & "', '" & Replace(.Item(9, I).Value & "", "'", "''") & "', '', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & "," & " " & Val(.Item(8, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & SolRet_I & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString))

                                'Add Items QTY Input And Balance
                                If Val(.Item(12, I).Value) <> 0 Then
                                    ' A Stock_D row is written only for lines with a non-zero unit
                                    ' price in cell 12. It carries the supplier SCode, the item
                                    ' code, the currency and rate, and the line type from cell 9.
                                    Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & Replace(SCode.Text, "'", "''") & "', '" & Replace(.Item(2, I).Value & "", "'", "''") & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, I).Value) & ", '" & Replace(SMoney.Text, "'", "''") & "', " & Val(SolM.Text) & ", '" & Replace(.Item(9, I).Value & "", "'", "''") & "'")
                                End If

                            Else
                                Add_Items_Balance11(tNoInv, SMoney.Text, SolM.Text, Gather, False, .Item(2, I).Value, .Item(0, I).Value, .Item(5, I).Value, .Item(6, I).Value, Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), Val(.Item(12, I).Value), Val(.Item(13, I).Value), SolRet_I, NumRec, SDate.Value, Pay.Text)
                                SolRet = System.Math.Round((SolRet + SolRet_I), Users_Digits)

                                'Add To Stock_G
                                Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", _
                                             NumRec & ", " & _
                                    NumP & ", '" & Replace(.Item(0, I).Value & "", "'", "''") & "', '" & Replace(.Item(1, I).Value & "", "'", "''") & "', " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & Replace(.Item(2, I).Value & "", "'", "''") & "', '" & Replace(.Item(3, I).Value & "", "'", "''") & "', '" & Val(.Item(7, I).Value) & "'," & " '" & Replace(.Item(4, I).Value & "", "'", "''") & "', '" & Replace(.Item(15, I).Value & "", "'", "''") & "', '" & Replace(.Item(5, I).Value & "", "'", "''") & "', '" & Replace(.Item(6, I).Value & "", "'", "''") & "', '" & SDate1 & "', '" & SDate2 & "', '" & Val(.Item(8, I).Value) & "', '', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & ", " & Val(.Item(9, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & SolRet_I & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString))
                                'Add Items QTY Input And Balance
                                If Val(.Item(12, I).Value) <> 0 Then
                                    ' In this layout the Stock_D type comes from Stock_A.Type1,
                                    ' because cell 9 holds the quantity here.
                                    Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & Replace(SCode.Text, "'", "''") & "', '" & Replace(.Item(2, I).Value & "", "'", "''") & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, I).Value) & ", '" & Replace(SMoney.Text, "'", "''") & "', " & Val(SolM.Text) & ", '" & Replace(DS.Tables("Stock_A").Rows(0)("Type1").ToString, "'", "''") & "'")
                                End If
                            End If
                            DS.Tables("Stock_A").Clear()
                            ' NumP counts only non-empty rows, so saved line numbers run 1, 2, 3
                            ' with no gaps even when blank grid rows sit between items.
                            NumP = NumP + 1
                        End If
                    Next
                End With

                'Update ACC_D Debtor Credit Bank Gather
                Data_UpDate("ACC_D", "[Code] = " & Code_ACC_D & ", [NumB] = " & NumB_ACC_F & ", [NumRec] = '" & T_Num & "', [NumInv] = " & NumRec & ", [NoInv] = '" & tNoInv & "', [NoInvE] = '" & To_English(tNoInv) & "', [Money] = '" & Replace(SMoney.Text, "'", "''") & "', [RMoney] = '" & Replace(RMoney.Text, "'", "''") & "', [SolM] = " & Val(SolM.Text) & ", [Note] = '" & Replace(Note.Text, "'", "''") & "', [SP] = " & Change_To_String(SP.Checked), " Where [Number] = " & NumRec_E)
                'Update Stock_F
                Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = " & CodeInv & ", [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & T_Num & "', [NumOrder] = '" & Replace(NumInv.Text, "'", "''") & "', [NumRec] = " & NumRec_E & ", [NoInv] = '" & tNoInv & "', [NoInvE] = '" & To_English(tNoInv) & "', [Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolRet] = " & SolRet & ", [MVAT] = " & MVAT & ", [Discount] = " & Val(Discount.Text) & ", [Money] = '" & Replace(SMoney.Text, "'", "''") & "', [RMoney] = '" & Replace(RMoney.Text, "'", "''") & "', [SolM] = " & Val(SolM.Text) & ", [NumCode] = " & NumCode & ", [Code] = '" & Replace(SCode.Text, "'", "''") & "', [Name] = '" & Replace(SName.Text, "'", "''") & "', [Customer] = '" & Replace(Customer.Text, "'", "''") & "', [TSale] = '" & Replace(TSale.Text, "'", "''") & "', [TSaleE] = '" & Replace(To_English(TSale.Text), "'", "''") & "', [Pay] = '" & Replace(Pay.Text, "'", "''") & "', [TPay] = '" & Replace(TPay.Text, "'", "''") & "', [TPayE] = '" & Replace(To_English(TPay.Text), "'", "''") & "', [PayTime] = " & Val(PayTime.Text) & ", [Note] = '" & Replace(Note.Text, "'", "''") & "', [SalesMan] = '" & Replace(SalesMan.Text, "'", "''") & "', [Audit] = " & Change_To_String(Audit.Checked) & ", [SP] = " & Change_To_String(SP.Checked) & ", [UserName] = '" & Replace(Users_UserName, "'", "''") & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
                ' Stock_F now holds CodeInv 2, so the code-4 test at the top no longer matches
                ' this document. T_NumRec and GSearch(3) are set before FrmSNA14 opens.
                T_NumRec = NumRec
                GSearch(3) = "" 'Seacrh By NumInv
                'End Data_UpDate
                Close_Net()
                Me.Cursor = Cursors.Default
                ' Ok is reused as a temporary here. Users_Check(10) is saved in it, forced False
                ' while FrmSNA14 is open, then restored.
                Ok = Users_Check(10)
                Users_Check(10) = False
                New_Edit(13) = Users_CheckL(52) 'Print
                Dim FrmSNA14 As New FrmSNA14
                FrmSNA14.ShowDialog(Me)
                Users_Check(10) = Ok
                ' The form closes once FrmSNA14 returns.
                Me.Close()
            End If

        Else
            ' Any other CodeInv leaves the document unposted and blocks both actions.
            DS.Clear()
            CmdInv.Enabled = False : CmdSave.Enabled = False
            New_Edit(4) = False
            Exit Sub
        End If
        Exit Sub
' The cursor and buttons are restored so the user can try again, and the error text is shown.
CmdInv_Err:
        Me.Cursor = Cursors.Default
        CmdInv.Enabled = True : CmdSave.Enabled = True
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub

End Class
