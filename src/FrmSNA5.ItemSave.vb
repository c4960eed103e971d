Imports MySql.Data.MySqlClient

Partial Public Class FrmSNA5
    Inherits System.Windows.Forms.Form

    Private Sub SS_Save()
        On Error Resume Next
        Cursor = Cursors.WaitCursor
        Dim Sn As String = "", Se As String = "", nRow As Integer
        NumP = 1
        Data_Delete("Stock_G", " Where [Number] = " & NumRec)
        Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        If NumRec = 0 Then
            Read_NumB_Stock_F("4", NumB, "")
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If
        With DG
            For nRow = 0 To .RowCount - 1
                If .Item(2, nRow).Value <> "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & .Item(2, nRow).Value & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & .Item(0, nRow).Value & "'", "Stock_V", DS)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            Sn = Read_SCode_Stock("Stock_V")
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                            Data_UpDate("Stock_V", "[Code] = '" & Sn & "', [Name] = '" & .Item(0, nRow).Value & "'", " Where [Number] = " & T_NumRec)
                        End If
                        DS.Tables("Stock_V").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & .Item(1, nRow).Value & "'", "Stock_W", DS)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            Sn = Read_SCode_Stock("Stock_W")
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                            Data_UpDate("Stock_W", "[Code] = '" & Sn & "', [Name] = '" & .Item(1, nRow).Value & "'", " Where [Number] = " & T_NumRec)
                        Else
                            Sn = DS.Tables("Stock_W").Rows(0).Item("Code").ToString
                            T_NumRec = DS.Tables("Stock_W").Rows(0).Item("Number").ToString
                        End If
                        DS.Tables("Stock_W").Clear()
                        tNumInv = Add_Rec_Empty(1, "Stock_A")
                        If Users_Check(11) Then
                            Data_UpDate("Stock_A", "[Code] = '" & .Item(2, nRow).Value & "', " &
                                                   "[NameA] = '" & .Item(3, nRow).Value & "', " &
                                                   "[SGroup] = '" & .Item(1, nRow).Value & "', " &
                                                   "[Mensure] = '" & .Item(6, nRow).Value & "', " &
                                                   "[Color] = '" & .Item(7, nRow).Value & "', " &
                                                   "[Money] = '" & SMoney.Text & "', " &
                                                   "[RMoney] = '" & RMoney.Text & "', " &
                                                   "[Type1] = '" & .Item(9, nRow).Value & "', " &
                                                   "[Serial1] = '" & .Item(4, nRow).Value & "'",
                                                   " Where [Number] = " & tNumInv)
                        Else
                            Data_UpDate("Stock_A", "[Code] = '" & .Item(2, nRow).Value & "', " &
                                                   "[NameA] = '" & .Item(3, nRow).Value & "', " &
                                                   "[SGroup] = '" & .Item(1, nRow).Value & "', " &
                                                   "[Mensure] = '" & .Item(5, nRow).Value & "', " &
                                                   "[Color] = '" & .Item(6, nRow).Value & "', " &
                                                   "[Money] = '" & SMoney.Text & "', " &
                                                   "[RMoney] = '" & RMoney.Text & "', " &
                                                   "[Serial1] = '" & .Item(4, nRow).Value & "'",
                                                   " Where [Number] = " & tNumInv)
                        End If
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & .Item(2, nRow).Value & "'", "Stock_A", DS)
                    End If
                    If .Item(16, nRow).Value = "" Then Sn = Format(SDate.Value, S_Date) Else Sn = Format(CDate(.Item(16, nRow).Value), S_Date)
                    If .Item(17, nRow).Value = "" Then Se = Format(SDate.Value, S_Date) Else Se = Format(CDate(.Item(17, nRow).Value), S_Date)
                    If .Item(1, nRow).Value <> "*" Then .Item(3, nRow).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If Users_Check(11) Then
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , " &
                                           "[NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], " &
                                           "[Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]",
                                           NumRec & ", " & NumP & ", '" & .Item(0, nRow).Value & "', '" & .Item(1, nRow).Value & "', " &
                                           DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & .Item(2, nRow).Value & "', '" & .Item(3, nRow).Value & "', " &
                                           "'" & .Item(5, nRow).Value & "', '" & .Item(4, nRow).Value & "', '" & .Item(15, nRow).Value & "', '" & .Item(6, nRow).Value & "'," &
                                           " '" & .Item(7, nRow).Value & "', '" & Sn & "', '" & Se & "', '" & .Item(9, nRow).Value & "', '', " &
                                           Val(.Item(10, nRow).Value) & ", " & Val(.Item(11, nRow).Value) & "," & " " & Val(.Item(8, nRow).Value) & ", " &
                                           Val(.Item(12, nRow).Value) & ", " & Val(.Item(13, nRow).Value) & ", " & Val(.Item(14, nRow).Value) & ", 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))
                    Else
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , " &
                                           "[NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], " &
                                           "[Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]",
                                           NumRec & ", " & NumP & ", '" & .Item(0, nRow).Value & "', '" & .Item(1, nRow).Value & "', " &
                                           DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & .Item(2, nRow).Value & "', '" & .Item(3, nRow).Value & "', '" &
                                           Val(.Item(7, nRow).Value) & "'," & " '" & .Item(4, nRow).Value & "', '" & .Item(15, nRow).Value & "', '" & .Item(5, nRow).Value & "', '" & .Item(6, nRow).Value & "'," &
                                           " '" & Sn & "', '" & Se & "', '" & Val(.Item(8, nRow).Value) & "', '', " &
                                           Val(.Item(10, nRow).Value) & ", " & Val(.Item(11, nRow).Value) & ", " & Val(.Item(9, nRow).Value) & ", " &
                                           Val(.Item(12, nRow).Value) & ", " & Val(.Item(13, nRow).Value) & ", " & Val(.Item(14, nRow).Value) & ", 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))
                    End If
                    DS.Tables("Stock_A").Clear()
                    NumP += 1
                End If
            Next
        End With

        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 4, " &
                               "[Date] = '" & Format(SDate.Value, S_Date) & "', " &
                               "[NumInv] = '" & NumInv.Text & "', " &
                               "[NoInv] = '" & NoInv & "', " &
                               "[NoInvE] = '" & To_English(NoInv) & "', " &
                               "[Total] = " & Val(Total.Text) & ", " &
                               "[SolNet] = " & Val(SolNet.Text) & ", " &
                               "[SolH] = " & Val(SolH.Text) & ", " &
                               "[MVAT] = " & MVAT & ", " &
                               "[Discount] = " & Val(Discount.Text) & ", " &
                               "[Money] = '" & SMoney.Text & "', " &
                               "[RMoney] = '" & RMoney.Text & "', " &
                               "[SolM] = " & Val(SolM.Text) & ", " &
                               "[NumCode] = " & NumCode & ", " &
                               "[Code] = '" & SCode.Text & "', " &
                               "[Name] = '" & SName.Text & "', " &
                               "[NCustomer] = " & NCustomer & ", " &
                               "[CCode] = '" & CCode.Text & "', " &
                               "[Customer] = '" & Customer.Text & "', " &
                               "[TSale] = '" & TSale.Text & "', " &
                               "[TSaleE] = '" & To_English(TSale.Text) & "', " &
                               "[Pay] = '" & Pay.Text & "', " &
                               "[TPay] = '" & TPay.Text & "', " &
                               "[TPayE] = '" & To_English(TPay.Text) & "', " &
                               "[PayTime] = " & Val(PayTime.Text) & ", " &
                               "[Note] = '" & Note.Text & "', " &
                               "[SalesMan] = '" & SalesMan.Text & "', " &
                               "[Audit] = " & Change_To_String(Audit.Checked) & ", " &
                               "[SP] = " & Change_To_String(SP.Checked) & ", " &
                               "[UserName] = '" & Users_UserName & "', " &
                               "[LastDate] = '" & Format(Now.Date, S_Date) & "'",
                               " Where [Number] = " & NumRec)
        Garsarex()
        Cursor = Cursors.Default
        Text = NoInv & " / " & Users_UserName & " - " & NumB
    End Sub

    Private Sub S_Save(IsRef As Boolean)
        On Error Resume Next
        Open_Net()
        SumNumbers()
        If NumCode = 0 Then
            MsgBox("لا تستطيع التخزين والترحيل دون إدخال الزبون", MsgBoxStyle.Exclamation, STitle)
            Ok = False
            SCode.Focus()
            Close_Net()
            Exit Sub
        End If
        If Trim(NumInv.Text) <> "" Then Is_Older() Else Ok = True
        If Ok Then
            SS_Save()
            Garsarex()
            MSolM = Val(SolM.Text)
            Is_Save(17) = True
            NumInv.Focus()
        Else
            MsgBox("رقم الطلب المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد", MsgBoxStyle.Exclamation, STitle)
            Read_NumB_Stock_F("4", NumB, NumInv.Text)
            NumInv.Focus()
            Ok = False
            If IsRef Then Ref()
        End If
        Close_Net()
    End Sub

    Private Sub Garsarex()
        On Error Resume Next
        If Not Users_CheckL(0) And New_Edit(17) And Val(Users_Text03) > 0 Then
            Dim MDate As DateTime = SDate.Value
            MDate = DateAdd("D", Val(Users_Text03) - 1, MDate)
            If Now.Date > MDate Then New_Edit(17) = False
        End If
        CmdSave.Enabled = New_Edit(17)
        Audit.Enabled = Users_CheckL(118)
        CmdNew.Enabled = Users_CheckL(113)
        CmdPrint.Enabled = Users_CheckL(115)
        SP.Visible = Users_CheckL(116)
        CmdInv.Enabled = New_Edit(17)
        EditAC.Enabled = Users_EmpChk(12)
        Edit_E.Enabled = Users_CheckL(12)
        Move_E.Enabled = Users_CheckL(161)
        MoveAC.Enabled = Users_CheckL(153)
        NumInv.ReadOnly = Not Users_CheckL(0)
        If NumRec = 0 Then CmdPrint.Enabled = False
        If NumRec = 0 Then CmdInv.Enabled = False
    End Sub

End Class
