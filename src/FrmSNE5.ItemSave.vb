' Saves the order on this form and sets which of its buttons and fields can be used. S_Save is the
' entry point: it opens the connection, checks that a customer is chosen and that the order number
' is free, then calls SS_Save and finally Majed. SS_Save writes the grid lines to Stock_G,
' creating any missing stock, Stock_V and Stock_W records on the way, and then updates the Stock_F
' header row. The shared NumRec links the header and its lines, and the shared Ok flag reports
' failure back to the callers.
Imports SALES.Check
Imports SALES.Check_Ref
Imports SALES.Module1
Imports SALES.Module2
Imports SALES.GrdCellValue
Imports SALES.MdlConnection
Imports SALES.GControl
Imports SALES.Print_Pages

Partial Public Class FrmSNE5
    Inherits Form

    ''' <summary>
    ''' Replaces all lines of the order: the old rows are deleted and every grid row is written
    ''' again. A failing statement stops the save and is shown to the user.
    ''' </summary>
    Private Sub SS_Save()
        On Error GoTo SS_Save_Err
        Cursor = Cursors.WaitCursor
        Dim Q1 As String = ""
        Dim Q2 As String = ""
        Dim I As Integer
        NumP = 1
        ' These deletes run before a new number is taken, so for a new order (NumRec = 0) they
        ' target number 0. The NumInv <> 0 test means the Stock_D delete removes nothing in that
        ' case.
        Data_Delete("Stock_G", " Where [Number] = " & NumRec)
        Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        ' A new order gets its header row here. The number returned becomes the key for every
        ' inserted line and for the header update at the end.
        If NumRec = 0 Then
            Read_NumB_Stock_F("4", NumB, "")
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If
        With DG
            For I = 0 To .RowCount - 1
                ' Rows with an empty code in column 2 are skipped completely.
                If .Item(2, I).Value <> "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(.Item(2, I).Value) & "'", "Stock_A", DS)
                    ' The code is not in Stock_A yet, so a stock item is created from the row,
                    ' along with its Stock_V and Stock_W entries if those names are new.
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & SqlText(.Item(0, I).Value) & "'", "Stock_V", DS)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            Q1 = Read_SCode_Stock("Stock_V")
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                            Data_UpDate("Stock_V", "[Code] = '" & SqlText(Q1) & "', [Name] = '" & SqlText(.Item(0, I).Value) & "'", " Where [Number] = " & T_NumRec)
                        End If
                        DS.Tables("Stock_V").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlText(.Item(1, I).Value) & "'", "Stock_W", DS)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            Q1 = Read_SCode_Stock("Stock_W")
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                            Data_UpDate("Stock_W", "[Code] = '" & SqlText(Q1) & "', [Name] = '" & SqlText(.Item(1, I).Value) & "'", " Where [Number] = " & T_NumRec)
                        Else
                            Q1 = DS.Tables("Stock_W").Rows(0).Item("Code").ToString
                            T_NumRec = DS.Tables("Stock_W").Rows(0).Item("Number").ToString
                        End If
                        DS.Tables("Stock_W").Clear()
                        tNumInv = Add_Rec_Empty(1, "Stock_A")
                        ' Users_Check(11) chooses between two column layouts. With it, unit and
                        ' colour are in columns 6 and 7 and column 9 is the type. Without it, unit
                        ' and colour are in columns 5 and 6 and no type is stored. CmdFields_Click
                        ' labels the headers to match.
                        If Users_Check(11) Then
                            Data_UpDate("Stock_A", "[Code] = '" & SqlText(.Item(2, I).Value) & "', " & "[NameA] = '" & SqlText(.Item(3, I).Value) & "', " & "[SGroup] = '" & SqlText(.Item(1, I).Value) & "', " & "[Mensure] = '" & SqlText(.Item(6, I).Value) & "', " & "[Color] = '" & SqlText(.Item(7, I).Value) & "', " & "[Money] = '" & SqlText(SMoney.Text) & "', " & "[RMoney] = '" & SqlText(RMoney.Text) & "', " & "[Type1] = '" & SqlText(.Item(9, I).Value) & "', " & "[Serial1] = '" & SqlText(.Item(4, I).Value) & "'", " Where [Number] = " & tNumInv)
                        Else
                            Data_UpDate("Stock_A", "[Code] = '" & SqlText(.Item(2, I).Value) & "', " & "[NameA] = '" & SqlText(.Item(3, I).Value) & "', " & "[SGroup] = '" & SqlText(.Item(1, I).Value) & "', " & "[Mensure] = '" & SqlText(.Item(5, I).Value) & "', " & "[Color] = '" & SqlText(.Item(6, I).Value) & "', " & "[Money] = '" & SqlText(SMoney.Text) & "', " & "[RMoney] = '" & SqlText(RMoney.Text) & "', " & "[Serial1] = '" & SqlText(.Item(4, I).Value) & "'", " Where [Number] = " & tNumInv)
                        End If
                        ' The new item is read back so that Rows(0) exists for the name copy and
                        ' the line insert below.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(.Item(2, I).Value) & "'", "Stock_A", DS)
                    End If
                    ' An empty Date1 or Date2 cell takes the order date. A filled cell must parse
                    ' with CDate, otherwise the error handler ends the save.
                    If .Item(16, I).Value = "" Then
                        Q1 = Format(SDate.Value, S_Date)
                    Else
                        Q1 = Format(CDate(.Item(16, I).Value), S_Date)
                    End If
                    If .Item(17, I).Value = "" Then
                        Q2 = Format(SDate.Value, S_Date)
                    Else
                        Q2 = Format(CDate(.Item(17, I).Value), S_Date)
                    End If
                    ' Unless the group is "*", the name typed in column 3 is replaced by the stock
                    ' item's NameA, both in the grid and in the saved line.
                    If .Item(1, I).Value <> "*" Then
                        .Item(3, I).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    End If
                    If Users_Check(11) Then
                        ' Column mapping for this layout: Serial from column 5, BarCode from 4,
                        ' Note from 15, Qty from 8, Discount, VAT, UPrice, Total and TVAT from 10
                        ' to 14. SolRet is always 0 and Gather is copied from the stock item.
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlText(.Item(0, I).Value) & "', '" & SqlText(.Item(1, I).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlText(.Item(2, I).Value) & "', '" & SqlText(.Item(3, I).Value) & "', '" & SqlText(.Item(5, I).Value) & "', '" & SqlText(.Item(4, I).Value) & "', '" & SqlText(.Item(15, I).Value) & "', '" & SqlText(.Item(6, I).Value) & "'" & ", '" & SqlText(.Item(7, I).Value) & "', '" & SqlText(Q1) & "', '" & SqlText(Q2) & "', '" & SqlText(.Item(9, I).Value) & "', '', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & "," & " " & Val(.Item(8, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString) & "")
                    Else
                        ' In this layout Serial comes from Val of column 7, Type from Val of
                        ' column 8 and Qty from column 9.
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlText(.Item(0, I).Value) & "', '" & SqlText(.Item(1, I).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlText(.Item(2, I).Value) & "', '" & SqlText(.Item(3, I).Value) & "', '" & Val(.Item(7, I).Value) & "'," & " '" & SqlText(.Item(4, I).Value) & "', '" & SqlText(.Item(15, I).Value) & "', '" & SqlText(.Item(5, I).Value) & "', '" & SqlText(.Item(6, I).Value) & "', '" & SqlText(Q1) & "', '" & SqlText(Q2) & "', '" & Val(.Item(8, I).Value) & "', '', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & ", " & Val(.Item(9, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString) & "")
                    End If
                    ' The cached table is cleared so the next row's lookup starts from an empty
                    ' table.
                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1
                End If
            Next
        End With
        ' CodeInv 4 matches the "4" passed to Read_NumB_Stock_F. The order number, sale text and
        ' pay text are each stored twice, as typed (the E fields) and through To_Arabic.
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 4, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & SqlText(NumInv.Text) & "', [NoInvE] = '" & SqlText(NoInv) & "', [NoInv] = '" & SqlText(To_Arabic(NoInv)) & "', [Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [MVAT] = " & MVAT & ", [Discount] = " & Val(Discount.Text) & ", [Money] = '" & SqlText(SMoney.Text) & "', [RMoney] = '" & SqlText(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & ", [NumCode] = " & NumCode & ", [Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "', [NCustomer] = " & NCustomer & ", [CCode] = '" & SqlText(CCode.Text) & "', [Customer] = '" & SqlText(Customer.Text) & "', [TSaleE] = '" & SqlText(TSale.Text) & "', [TSale] = '" & SqlText(To_Arabic(TSale.Text)) & "', [Pay] = '" & SqlText(Pay.Text) & "', [TPayE] = '" & SqlText(TPay.Text) & "', [TPay] = '" & SqlText(To_Arabic(TPay.Text)) & "', [PayTime] = " & Val(PayTime.Text) & ", [Note] = '" & SqlText(Note.Text) & "', [SalesMan] = '" & SqlText(SalesMan.Text) & "', [Audit] = " & Change_To_String(Audit.Checked) & ", [SP] = " & Change_To_String(SP.Checked) & ", [UserName] = '" & SqlText(MdlConnection.Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
        ' NumRec is now set, so Majed can re-enable print and invoice for the saved order.
        Majed()
        Cursor = Cursors.Default
        Text = NoInv & " / " & Users_UserName & " - " & NumB
        Exit Sub
' Statements that ran before the failure are not undone here. Ok = False tells S_Save and
' CmdNew_Click that the save did not complete.
SS_Save_Err:
        Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal. Nothing becomes an
    ''' empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    Private Sub S_Save(ByVal IsRef As Boolean)
        ' Errors do not stop this method, so Close_Net still runs. Failures inside SS_Save are
        ' reported there through Ok.
        On Error Resume Next
        Open_Net()
        SumNumbers()
        ' NumCode 0 means no customer has been chosen, so nothing is written.
        If NumCode = 0 Then
            MsgBox("You cannot save, without the customer entry", MsgBoxStyle.Exclamation, MdlConnection.STitle)
            Ok = False
            SCode.Focus()
        Else
            ' An empty order number skips the duplicate check. Otherwise Ok, read on the next
            ' line, decides whether the save goes ahead.
            If Trim(NumInv.Text) = "" Then Ok = True Else Is_Older()
            If Ok Then
                SS_Save()
                Majed()
                ' MSolM keeps the SolM value of the last successful save.
                If Ok Then MSolM = Val(SolM.Text)
                If Ok Then Is_Save(17) = True
                NumInv.Focus()
            Else
                MsgBox("Order number entry already exists, will be changed automatically, save again !", MsgBoxStyle.Exclamation, MdlConnection.STitle)
                ' A fresh order number is read into the form. Ref() runs only when IsRef is True:
                ' the Save button passes True and CmdNew_Click passes False.
                Read_NumB_Stock_F("4", NumB, NumInv.Text)
                NumInv.Focus()
                Ok = False
                If IsRef = True Then Ref()
            End If
        End If
        Close_Net()
    End Sub

    Private Sub Majed()
        On Error Resume Next
        ' Users without right 0 may edit an order only for Users_Text03 days, counting the order
        ' date as day one. For example, with 3 days the limit is day 3, so from day 4 on Now.Date
        ' > sd and saving is locked.
        If Not Users_CheckL(0) And New_Edit(17) = True And Val(Users_Text03) > 0 Then
            Dim sd As Date
            sd = SDate.Value
            sd = DateAdd("D", Val(Users_Text03) - 1, sd)
            If Now.Date > sd Then
                New_Edit(17) = False
            End If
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
        ' An unsaved order (NumRec 0) cannot be printed or invoiced, whatever the user's rights.
        If NumRec = 0 Then CmdPrint.Enabled = False
        If NumRec = 0 Then CmdInv.Enabled = False
    End Sub

End Class
