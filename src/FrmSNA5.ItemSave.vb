Imports MySql.Data.MySqlClient

Partial Public Class FrmSNA5
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the grid and header of the current invoice to the database. It first deletes this
    ''' invoice's existing Stock_G lines and its Stock_D rows that have a CodeB. If the invoice has
    ''' no record yet (NumRec is 0), it takes a new NumB and creates an empty Stock_F record. It
    ''' then inserts one Stock_G line per filled grid row and finally updates the Stock_F header.
    ''' Any error jumps to SS_Save_Err, which sets Ok to False.
    ''' </summary>
    Private Sub SS_Save()
        On Error GoTo SS_Save_Err
        Cursor = Cursors.WaitCursor
        Dim Sn As String = "", Se As String = "", nRow As Integer
        NumP = 1
        Data_Delete("Stock_G", " Where [Number] = " & NumRec)
        Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        ' NumRec 0 means the invoice has never been saved. Add_Rec_Empty returns the new Stock_F
        ' record number, and the header update at the end writes to that number.
        If NumRec = 0 Then
            Read_NumB_Stock_F("4", NumB, "")
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If
        With DG
            For nRow = 0 To .RowCount - 1
                ' Rows with an empty code in column 2 are skipped entirely and do not advance
                ' NumP.
                If .Item(2, nRow).Value <> "" Then
                    ' Prefixing "" turns a Nothing cell into an empty string before it is used as
                    ' the parameter.
                    Read_To_DataSet_P("SELECT * FROM [Stock_A] Where [Code] = @P0", "Stock_A", DS, "" & .Item(2, nRow).Value)
                    ' An unknown code creates a new item. Stock_V gets the column 0 name and
                    ' Stock_W gets the column 1 name, each only if that name is not already there.
                    ' A Stock_A row is then added.
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet_P("SELECT * FROM [Stock_V] Where [Name] = @P0", "Stock_V", DS, "" & .Item(0, nRow).Value)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            Sn = Read_SCode_Stock("Stock_V")
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                            Data_UpDate("Stock_V", "[Code] = '" & Sn & "', [Name] = @P0", " Where [Number] = " & T_NumRec, .Item(0, nRow).Value)
                        End If
                        DS.Tables("Stock_V").Clear()
                        Read_To_DataSet_P("SELECT * FROM [Stock_W] Where [Name] = @P0", "Stock_W", DS, "" & .Item(1, nRow).Value)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            Sn = Read_SCode_Stock("Stock_W")
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                            Data_UpDate("Stock_W", "[Code] = '" & Sn & "', [Name] = @P0", " Where [Number] = " & T_NumRec, .Item(1, nRow).Value)
                        Else
                            Sn = DS.Tables("Stock_W").Rows(0).Item("Code").ToString
                            T_NumRec = DS.Tables("Stock_W").Rows(0).Item("Number").ToString
                        End If
                        DS.Tables("Stock_W").Clear()
                        tNumInv = Add_Rec_Empty(1, "Stock_A")
                        ' Users_Check(11) selects the grid layout, the same one CmdFields uses for
                        ' the captions. With it, Mensure and Color come from columns 6 and 7 and
                        ' Type1 from column 9. Without it, Mensure and Color come from columns 5
                        ' and 6 and no Type1 is written.
                        If Users_Check(11) Then
                            Data_UpDate("Stock_A", "[Code] = @P0, " &
                                                   "[NameA] = @P1, " &
                                                   "[SGroup] = @P2, " &
                                                   "[Mensure] = @P3, " &
                                                   "[Color] = @P4, " &
                                                   "[Money] = @P5, " &
                                                   "[RMoney] = @P6, " &
                                                   "[Type1] = @P7, " &
                                                   "[Serial1] = @P8",
                                                   " Where [Number] = " & tNumInv, .Item(2, nRow).Value, .Item(3, nRow).Value, .Item(1, nRow).Value, .Item(6, nRow).Value, .Item(7, nRow).Value, SMoney.Text, RMoney.Text, .Item(9, nRow).Value, .Item(4, nRow).Value)
                        Else
                            Data_UpDate("Stock_A", "[Code] = @P0, " &
                                                   "[NameA] = @P1, " &
                                                   "[SGroup] = @P2, " &
                                                   "[Mensure] = @P3, " &
                                                   "[Color] = @P4, " &
                                                   "[Money] = @P5, " &
                                                   "[RMoney] = @P6, " &
                                                   "[Serial1] = @P7",
                                                   " Where [Number] = " & tNumInv, .Item(2, nRow).Value, .Item(3, nRow).Value, .Item(1, nRow).Value, .Item(5, nRow).Value, .Item(6, nRow).Value, SMoney.Text, RMoney.Text, .Item(4, nRow).Value)
                        End If
                        ' The new item is read back so that Stock_A Rows(0) exists for the name
                        ' and the Number and Gather values used below. Without this read, Rows(0)
                        ' would throw and the save would end in the error handler.
                        Read_To_DataSet_P("SELECT * FROM [Stock_A] Where [Code] = @P0", "Stock_A", DS, "" & .Item(2, nRow).Value)
                    End If
                    ' Columns 16 and 17 become Date1 and Date2 and fall back to the invoice date
                    ' SDate when empty. Text that CDate cannot parse raises an error and ends the
                    ' save.
                    If .Item(16, nRow).Value = "" Then Sn = Format(SDate.Value, S_Date) Else Sn = Format(CDate(.Item(16, nRow).Value), S_Date)
                    If .Item(17, nRow).Value = "" Then Se = Format(SDate.Value, S_Date) Else Se = Format(CDate(.Item(17, nRow).Value), S_Date)
                    ' Unless column 1 is "*", the grid's name cell is overwritten with the stored
                    ' NameA before the line is inserted.
                    If .Item(1, nRow).Value <> "*" Then .Item(3, nRow).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    ' Numeric cells pass through Val, so non-numeric text is saved as 0. With
                    ' Users_Check(11), Serial is column 5, BarCode is column 4, Type is column 9
                    ' and Qty is column 8. Without it, Serial is Val of column 7, Type is Val of
                    ' column 8 and Qty is column 9. Note is always column 15.
                    If Users_Check(11) Then
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , " &
                                           "[NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], " &
                                           "[Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]",
                                           NumRec & ", " & NumP & ", @P0, @P1, " &
                                           DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, @P3, " &
                                           "@P4, @P5, @P6, @P7," &
                                           " @P8, '" & Sn & "', '" & Se & "', @P9, '', " &
                                           Val(.Item(10, nRow).Value) & ", " & Val(.Item(11, nRow).Value) & "," & " " & Val(.Item(8, nRow).Value) & ", " &
                                           Val(.Item(12, nRow).Value) & ", " & Val(.Item(13, nRow).Value) & ", " & Val(.Item(14, nRow).Value) & ", 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString), .Item(0, nRow).Value, .Item(1, nRow).Value, .Item(2, nRow).Value, .Item(3, nRow).Value, .Item(5, nRow).Value, .Item(4, nRow).Value, .Item(15, nRow).Value, .Item(6, nRow).Value, .Item(7, nRow).Value, .Item(9, nRow).Value)
                    Else
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , " &
                                           "[NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], " &
                                           "[Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]",
                                           NumRec & ", " & NumP & ", @P0, @P1, " &
                                           DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, @P3, '" &
                                           Val(.Item(7, nRow).Value) & "'," & " @P4, @P5, @P6, @P7," &
                                           " '" & Sn & "', '" & Se & "', '" & Val(.Item(8, nRow).Value) & "', '', " &
                                           Val(.Item(10, nRow).Value) & ", " & Val(.Item(11, nRow).Value) & ", " & Val(.Item(9, nRow).Value) & ", " &
                                           Val(.Item(12, nRow).Value) & ", " & Val(.Item(13, nRow).Value) & ", " & Val(.Item(14, nRow).Value) & ", 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString), .Item(0, nRow).Value, .Item(1, nRow).Value, .Item(2, nRow).Value, .Item(3, nRow).Value, .Item(4, nRow).Value, .Item(15, nRow).Value, .Item(5, nRow).Value, .Item(6, nRow).Value)
                    End If
                    ' Clearing the table means the next row's lookup at the top of the loop starts
                    ' from an empty Stock_A table.
                    DS.Tables("Stock_A").Clear()
                    NumP += 1
                End If
            Next
        End With

        ' CodeInv 4 matches the "4" passed to Read_NumB_Stock_F. LastDate is today's date, not the
        ' invoice date, and UserName is the current user.
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 4, " &
                               "[Date] = '" & Format(SDate.Value, S_Date) & "', " &
                               "[NumInv] = @P0, " &
                               "[NoInv] = '" & NoInv & "', " &
                               "[NoInvE] = '" & To_English(NoInv) & "', " &
                               "[Total] = " & Val(Total.Text) & ", " &
                               "[SolNet] = " & Val(SolNet.Text) & ", " &
                               "[SolH] = " & Val(SolH.Text) & ", " &
                               "[MVAT] = " & MVAT & ", " &
                               "[Discount] = " & Val(Discount.Text) & ", " &
                               "[Money] = @P1, " &
                               "[RMoney] = @P2, " &
                               "[SolM] = " & Val(SolM.Text) & ", " &
                               "[NumCode] = " & NumCode & ", " &
                               "[Code] = @P3, " &
                               "[Name] = @P4, " &
                               "[NCustomer] = " & NCustomer & ", " &
                               "[CCode] = @P5, " &
                               "[Customer] = @P6, " &
                               "[TSale] = @P7, " &
                               "[TSaleE] = @P8, " &
                               "[Pay] = @P9, " &
                               "[TPay] = @P10, " &
                               "[TPayE] = @P11, " &
                               "[PayTime] = " & Val(PayTime.Text) & ", " &
                               "[Note] = @P12, " &
                               "[SalesMan] = @P13, " &
                               "[Audit] = " & Change_To_String(Audit.Checked) & ", " &
                               "[SP] = " & Change_To_String(SP.Checked) & ", " &
                               "[UserName] = @P14, " &
                               "[LastDate] = '" & Format(Now.Date, S_Date) & "'",
                               " Where [Number] = " & NumRec, NumInv.Text, SMoney.Text, RMoney.Text, SCode.Text, SName.Text, CCode.Text, Customer.Text, TSale.Text, To_English(TSale.Text), Pay.Text, TPay.Text, To_English(TPay.Text), Note.Text, SalesMan.Text, Users_UserName)
        ' Garsarex runs again now that NumRec is set, so print and CmdInv can become enabled.
        Garsarex()
        Cursor = Cursors.Default
        Text = NoInv & " / " & Users_UserName & " - " & NumB
        Exit Sub
' Ok set to False here is what keeps S_Save from recording MSolM and Is_Save(17) after a failed
' save.
SS_Save_Err:
        Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub

    ''' <summary>
    ''' IsRef decides whether Ref runs after a number clash. CmdSave passes True and CmdNew passes
    ''' False. On Error Resume Next means any error in this method is skipped silently.
    ''' </summary>
    Private Sub S_Save(IsRef As Boolean)
        On Error Resume Next
        Open_Net()
        SumNumbers()
        ' A NumCode of 0 means no customer is chosen. The save is refused, Ok is False, and the
        ' connection opened above is closed before leaving.
        If NumCode = 0 Then
            MsgBox("لا تستطيع التخزين والترحيل دون إدخال الزبون", MsgBoxStyle.Exclamation, STitle)
            Ok = False
            SCode.Focus()
            Close_Net()
            Exit Sub
        End If
        ' When a number has been entered, Is_Older is left to set Ok. An empty number passes
        ' straight through.
        If Trim(NumInv.Text) <> "" Then Is_Older() Else Ok = True
        If Ok Then
            SS_Save()
            Garsarex()
            ' Ok is checked again because SS_Save sets it to False on failure.
            If Ok Then MSolM = Val(SolM.Text)
            If Ok Then Is_Save(17) = True
            NumInv.Focus()
        Else
            ' On a clash, Read_NumB_Stock_F is called with the entered number and Ok stays False,
            ' so the user has to save again.
            MsgBox("رقم الطلب المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد", MsgBoxStyle.Exclamation, STitle)
            Read_NumB_Stock_F("4", NumB, NumInv.Text)
            NumInv.Focus()
            Ok = False
            If IsRef Then Ref()
        End If
        ' This close covers both branches. Only the customer check closes early on its own.
        Close_Net()
    End Sub

    Private Sub Garsarex()
        On Error Resume Next
        ' When the user lacks Users_CheckL(0) and Users_Text03 is positive, editing ends after
        ' Users_Text03 days, with the invoice day counted as day 1. For example, invoice day 10
        ' with Users_Text03 3 gives MDate day 12, and from day 13 New_Edit(17) becomes False.
        If Not Users_CheckL(0) And New_Edit(17) And Val(Users_Text03) > 0 Then
            Dim MDate As DateTime = SDate.Value
            MDate = DateAdd("D", Val(Users_Text03) - 1, MDate)
            If Now.Date > MDate Then New_Edit(17) = False
        End If
        ' Save and CmdInv follow New_Edit(17). The other controls follow their own permission
        ' flags.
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
        ' Only users with Users_CheckL(0) may type the invoice number.
        NumInv.ReadOnly = Not Users_CheckL(0)
        ' These two lines must stay after the permission assignments above. An unsaved invoice can
        ' never print or use CmdInv, whatever the permissions.
        If NumRec = 0 Then CmdPrint.Enabled = False
        If NumRec = 0 Then CmdInv.Enabled = False
    End Sub

End Class
