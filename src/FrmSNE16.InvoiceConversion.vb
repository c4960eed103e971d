Imports MySql.Data.MySqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports SALES.Module1
Imports SALES.Module2
Imports SALES.Class_BasicOperation
Partial Public Class FrmSNE16
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Posts a saved document as "Products In" when its Stock_F record has CodeInv 4. Its lines are
    ''' rewritten from the grid into Stock_G, unit prices are recorded in Stock_D, an ACC_D entry is
    ''' filled, and the Stock_F header is updated. It then opens FrmSNE14 and closes this form.
    ''' </summary>
    Private Sub CmdInv_Click(sender As System.Object, e As System.EventArgs) Handles CmdInv.Click
        ' A failed read, insert or update stops the posting before the document is marked posted.
        On Error GoTo CmdInv_Err
        Dim i As Integer
        ' If no Stock_F record has this NumRec, Rows(0) fails and the handler below runs.
        Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        ' Only CodeInv 4 is converted. Any other value takes the Else branch, which disables both
        ' buttons.
        If DS.Tables("Stock_F").Rows(0)("CodeInv").ToString = 4 Then
            DS.Clear()
            ' Totals are recomputed from the grid first, because Total, SolNet and the other
            ' totals written to Stock_F come from these boxes.
            Call SumNumbers()
            If NumCode = 0 Then
                MsgBox("You cannot save, without the supplier entry", MsgBoxStyle.Exclamation, STitle)
                Ok = False
                SCode.Focus()
                Exit Sub
            End If
            ' Only a "Purchase Quote" shows the options dialog. Any other document presets OK, so
            ' the Cancel test passes without a prompt.
            If NoInv = "Purchase Quote" Then
                OptionsE.Tag = 5
                OptionsE.ShowDialog(Me)
            Else
                OptionsE.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
            If OptionsE.DialogResult = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
            If MsgBox(LMessage(22), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.No Then Exit Sub
            ' Choosing RadioButton9 on a quote only renames it "Purchase Order" and saves it
            ' through S_Save. No stock lines are posted and the form stays open.
            If NoInv = "Purchase Quote" And OptionsE.RadioButton9.Checked = True Then
                NoInv = "Purchase Order"
                Call S_Save(True)
                Exit Sub
            End If
            Call Open_Net()

            Dim NumR As Double, NumRet As Double = 0, NRet As Double
            ' Posting uses today's date, not the date the document had, for Stock_D, Stock_F and
            ' empty line dates.
            SDate.Value = Now.Date
            NumR = 0
            Dim NumS As Integer, CodeM As Byte, DateST As String, DateET As String
            Dim Type As Byte, InvNo As String, AccRec As Integer, SNumInv As String, AccNumB As Integer, Barc As String
            Cursor = Cursors.WaitCursor
            InvNo = ""
            ' Both buttons stay disabled while posting runs. Only the error handler turns them
            ' back on.
            CmdInv.Enabled = False
            CmdSave.Enabled = False

            DateST = ""
            DateET = ""
            ' NumP numbers the posted lines from 1. It rises only for rows with an item code, so
            ' blank grid rows leave no gaps.
            NumP = 1

            New_Edit(4) = False
            'Clear Old Rec
            Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            ' Old Stock_G lines and Stock_D price rows for this record are removed first, so the
            ' grid's current lines replace them rather than add to them.
            Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
            ' The kind "Products In" is used for numbering, for the balance update and for the
            ' labels written to ACC_D and Stock_F.
            tNoInv = "Products In"
            Type = 7
            CodeM = 2
            ' NumB, as it stands after this call, is written to Stock_F.
            Call Read_NumB_Stock_F(tNoInv, NumB, "")
            ' For example, with year 7, digit format "00000" and NumRec 12, InvNo is "7" & 3 &
            ' "00012" = "7300012". With no year it is "300012", with no format "7312", and with
            ' neither just "12".
            If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit <> "" Then
                InvNo = Users_ACC_T_Year & 3 & NumRec.ToString(tUsers_ACC_T_InvDigit)
            ElseIf Users_ACC_T_Year = 0 And tUsers_ACC_T_InvDigit <> "" Then
                InvNo = 3 & NumRec.ToString(tUsers_ACC_T_InvDigit)
            ElseIf Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit = "" Then
                InvNo = Users_ACC_T_Year & 3 & NumRec
            Else
                InvNo = NumRec
            End If
            Call Read_NumB_ACC_D(tNoInv, AccNumB, SNumInv)
            ' The value returned here is used as the ACC_D Number that gets filled in after the
            ' lines are posted.
            AccRec = Add_Rec_Empty(12, "ACC_D")
            ' The loop walks every grid row, including the 50 blank rows added on load. Rows with
            ' an empty item code are skipped.
            For i = 0 To DG.RowCount - 1
                If DG.Item(2, i).Value <> "" Then
                    ' Rows(0) below is this item's master record. If the code is not in Stock_A,
                    ' the handler runs after earlier lines were already inserted.
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Sql_Str(DG.Item(2, i).Value) & "'", "Stock_A", DS)
                    ' An empty order or expected date takes today's posting date.
                    If DG.Item(16, i).Value = "" Then
                        DateST = Format(SDate.Value, S_Date)
                    Else
                        DateST = Format(CDate(DG.Item(16, i).Value), S_Date)
                    End If
                    If DG.Item(17, i).Value = "" Then
                        DateET = Format(SDate.Value, S_Date)
                    Else
                        DateET = Format(CDate(DG.Item(17, i).Value), S_Date)
                    End If
                    ' A group of "*" keeps the name typed on the line. Otherwise the master name
                    ' NameA replaces it.
                    If DG.Item(1, i).Value <> "*" Then
                        DG.Item(3, i).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    End If
                    ' A stock chosen in the options dialog overrides the stock on every line.
                    If OptionsE.SStock <> "" Then DG.Item(0, i).Value = OptionsE.SStock
                    ' The two branches follow the column layouts set in Ref. With option 11 on,
                    ' qty is column 8 and type column 9. With it off, mensure is 5, colour 6,
                    ' serial 7, type 8 and qty 9.
                    If Users_Check(11) = True Then
                        'Add Items
                        Call Add_Items_Balance(tNoInv, SMoney.Text, SolM.Text, NumR, False,
                                               DG.Item(2, i).Value, DG.Item(0, i).Value, DG.Item(6, i).Value,
                                               DG.Item(7, i).Value, DG.Item(9, i).Value,
                                               Val(DG.Item(8, i).Value), Val(DG.Item(12, i).Value), Val(DG.Item(13, i).Value), NRet, NumRec, SDate.Value, Pay.Text)
                        ' Each line's NRet, as left by the balance call, is added up and rounded
                        ' to Users_Digits at every step. The sum is written to Stock_F as SolRet.
                        NumRet = Math.Round(NumRet + NRet, Users_Digits)
                        'Add to Stock_G
                        Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & Sql_Str(DG.Item(0, i).Value) & "', '" & Sql_Str(DG.Item(1, i).Value) & "', " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & Sql_Str(DG.Item(2, i).Value) & "', '" & Sql_Str(DG.Item(3, i).Value) & "', '" & Sql_Str(DG.Item(5, i).Value) & "', '" & Sql_Str(DG.Item(4, i).Value) & "', '" & Sql_Str(DG.Item(15, i).Value) & "', '" & Sql_Str(DG.Item(6, i).Value) & "'" & ", '" & Sql_Str(DG.Item(7, i).Value) & "', '" & DateST & "', '" & DateET & "', '" & Sql_Str(DG.Item(9, i).Value) & "', '', " & Val(DG.Item(10, i).Value) & ", " & Val(DG.Item(11, i).Value) & "," & " " & Val(DG.Item(8, i).Value) & ", " & Val(DG.Item(12, i).Value) & ", " & Val(DG.Item(13, i).Value) & ", " & Val(DG.Item(14, i).Value) & ", " & NRet & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString))
                        ' A price row goes into Stock_D only for lines with a non-zero unit price.
                        ' Here its Type comes from grid column 9, while in the other layout it
                        ' comes from the master Type1.
                        If Val(DG.Item(12, i).Value) <> 0 Then
                            'Insert In Stock_D
                            Call Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & Sql_Str(SCode.Text) & "', '" & Sql_Str(DG.Item(2, i).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(DG.Item(12, i).Value) & ", '" & SMoney.Text & "', " & Val(SolM.Text) & ", '" & Sql_Str(DG.Item(9, i).Value) & "'")
                        End If
                    Else
                        Call Add_Items_Balance11(tNoInv, SMoney.Text, SolM.Text, NumR, False, DG.Item(2, i).Value, DG.Item(0, i).Value, DG.Item(5, i).Value, DG.Item(6, i).Value, Val(DG.Item(7, i).Value), Val(DG.Item(8, i).Value), Val(DG.Item(9, i).Value), Val(DG.Item(12, i).Value), Val(DG.Item(13, i).Value), NRet, NumRec, SDate.Value, Pay.Text)
                        NumRet = Math.Round(NumRet + NRet, Users_Digits)
                        'Add to Stock_G
                        Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & Sql_Str(DG.Item(0, i).Value) & "', '" & Sql_Str(DG.Item(1, i).Value) & "', " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & Sql_Str(DG.Item(2, i).Value) & "', '" & Sql_Str(DG.Item(3, i).Value) & "', '" & Val(DG.Item(7, i).Value) & "'," & " '" & Sql_Str(DG.Item(4, i).Value) & "', '" & Sql_Str(DG.Item(15, i).Value) & "', '" & Sql_Str(DG.Item(5, i).Value) & "', '" & Sql_Str(DG.Item(6, i).Value) & "', '" & DateST & "', '" & DateET & "', '" & Val(DG.Item(8, i).Value) & "', '', " & Val(DG.Item(10, i).Value) & ", " & Val(DG.Item(11, i).Value) & ", " & Val(DG.Item(9, i).Value) & ", " & Val(DG.Item(12, i).Value) & ", " & Val(DG.Item(13, i).Value) & ", " & Val(DG.Item(14, i).Value) & ", " & NRet & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString))
                        If Val(DG.Item(12, i).Value) <> 0 Then
                            'Insert In Stock_D
                            Call Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & Sql_Str(SCode.Text) & "', '" & Sql_Str(DG.Item(2, i).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(DG.Item(12, i).Value) & ", '" & SMoney.Text & "', " & Val(SolM.Text) & ", '" & DS.Tables("Stock_A").Rows(0)("Type1").ToString & "'")
                        End If
                    End If
                    ' Clearing Stock_A makes the next row's read hold only that item, so Rows(0)
                    ' stays correct.
                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1
                End If
            Next
            Call Data_UpDate("ACC_D", "[Code] = " & Type & ", [NumB] = " & AccNumB & ", [NumRec] = '" & InvNo & "', [NumInv] = " & NumRec & ", [NoInvE] = '" & tNoInv & "', [NoInv] = '" & To_Arabic(tNoInv) & "', [Money] = '" & SMoney.Text & "', [RMoney] = '" & RMoney.Text & "', [SolM] = " & Val(SolM.Text) & ", [Note] = '" & Sql_Str(Note.Text) & "', [SP] = " & Change_To_String(SP.Checked), " Where [Number] = " & AccRec)
            ' CodeInv is set to CodeM, so this record no longer passes the CodeInv 4 test.
            Call Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = " & CodeM & ", [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & InvNo & "', [NumOrder] = '" & Sql_Str(NumInv.Text) & "', [NumRec] = " & AccRec & ", [NoInvE] = '" & tNoInv & "', [NoInv] = '" & To_Arabic(tNoInv) & "', [Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolRet] = " & NumRet & ", [MVAT] = " & MVAT & ", [Discount] = " & Val(Discount.Text) & ", [Money] = '" & SMoney.Text & "', [RMoney] = '" & RMoney.Text & "', [SolM] = " & Val(SolM.Text) & ", [NumCode] = " & NumCode & ", " & "[Code] = '" & Sql_Str(SCode.Text) & "', [Name] = '" & Sql_Str(SName.Text) & "', " & "[Customer] = '" & Sql_Str(Customer.Text) & "', " & "[TSaleE] = '" & Sql_Str(TSale.Text) & "', [TSale] = '" & Sql_Str(To_Arabic(TSale.Text)) & "', " & "[Pay] = '" & Sql_Str(Pay.Text) & "', [TPayE] = '" & Sql_Str(TPay.Text) & "', " & "[TPay] = '" & Sql_Str(To_Arabic(TPay.Text)) & "', [PayTime] = " & Val(PayTime.Text) & ", " & "[Note] = '" & Sql_Str(Note.Text) & "', [SalesMan] = '" & Sql_Str(SalesMan.Text) & "', " & "[Audit] = " & Change_To_String(Audit.Checked) & ", [SP] = " & Change_To_String(SP.Checked) & ", [UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
            T_NumRec = NumRec
            ' Clearing GSearch(3) makes FillDataSetAndView build its navigation query again.
            GSearch(3) = ""
            Call Close_Net()
            Cursor = Cursors.Default
            ' Option 10 is saved in Ok and forced off while FrmSNE14 is shown, then restored
            ' before this form closes.
            Ok = Users_Check(10)
            Users_Check(10) = False
            New_Edit(13) = Users_CheckL(52)
            Dim DM As New FrmSNE14
            DM.ShowDialog(Me)
            Users_Check(10) = Ok
            Me.Close()
        Else
            DS.Clear()
            CmdInv.Enabled = False
            CmdSave.Enabled = False
            New_Edit(4) = False
            Exit Sub
        End If
        Exit Sub
' Restores the cursor and both buttons so the user can try again after reading the error.
CmdInv_Err:
        Cursor = Cursors.Default
        CmdInv.Enabled = True : CmdSave.Enabled = True
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub

End Class
