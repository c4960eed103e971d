Imports System.Data.SQLite
Partial Public Class FrmSNA42
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the voucher: it writes one header row in Stock_F and, for each grid row with a code,
    ''' creates the item in Stock_A if needed, then writes two Stock_G lines. All records are tied
    ''' together by NumRec, and each line gets its position from NumP.
    ''' </summary>
    Private Sub SS_Save()
        On Error GoTo SS_Save_Err
        Cursor = Cursors.WaitCursor
        ' NumP numbers the Stock_G lines of this voucher. It starts at 1 on every save.
        NumP = 1
        RemoveTransferItemsBalance(NumRec)
        Dim T_Mensure As String
        ' NumRec is 0 when the voucher has not been saved yet. A new empty Stock_F record is then
        ' created, and its number becomes NumRec for every insert below. The "7" passed here
        ' matches the CodeInv of 7 written to Stock_F at the end.
        If NumRec = 0 Then
            Call Read_NumB_Stock_F("7", NumB, "")
            NumRec = Add_Rec_Empty(13, "Stock_F")

        End If
        ' The loop runs from 0 to RowCount - 1 inclusive, so every grid row is visited, including
        ' blank rows.
        Dim Rows = DG.RowCount - 1
        For I = 0 To Rows
            ' Rows with an empty code in column 1 are skipped and do not advance NumP.
            If DG.Item(1, I).Value <> "" Then
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlStr(DG.Item(1, I).Value) & "'", "Stock_A", DS)
                ' An unknown code creates a new Stock_A item. Its group (column 0) is first found
                ' in Stock_W by name, or added to Stock_W with a fresh code.
                If DS.Tables("Stock_A").Rows.Count = 0 Then
                    DS.Tables("Stock_A").Clear()
                    Call Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlStr(DG.Item(0, I).Value) & "'", "Stock_W", DS)
                    If DS.Tables("Stock_W").Rows.Count = 0 Then
                        T_Mensure = Read_SCode_Stock("Stock_W")
                        T_NumRec = Add_Rec_Empty(17, "Stock_W")
                        Data_UpDate("Stock_W", "[Code] = '" & T_Mensure & "', " & "[Name] = '" & SqlStr(DG.Item(0, I).Value) & "'", " Where [Number] = " & T_NumRec)
                    Else
                        T_Mensure = DS.Tables("Stock_W").Rows(0).Item("Code").ToString
                        T_NumRec = DS.Tables("Stock_W").Rows(0).Item("Number").ToString
                    End If
                    DS.Tables("Stock_W").Clear()
                    ' tNumInv is the number of the new empty Stock_A record, which the update
                    ' below fills in.
                    tNumInv = Add_Rec_Empty(1, "Stock_A")
                    ' Users_Check(11) selects the column layout: True reads Mensure and Color from
                    ' columns 5 and 6 and Type1 from column 8; False reads Mensure and Color from
                    ' columns 4 and 5. This mapping must agree with the Users_Check(11) branches
                    ' in CmdFields_Click and CmdPrint_Click.
                    If Users_Check(11) = True Then
                        Data_UpDate("Stock_A", "[Code] = '" & SqlStr(DG.Item(1, I).Value) & "', " & "[NameA] = '" & SqlStr(DG.Item(2, I).Value) & "', " & "[SGroup] = '" & SqlStr(DG.Item(0, I).Value) & "', " & "[Mensure] = '" & SqlStr(DG.Item(5, I).Value) & "', " & "[Color] = '" & SqlStr(DG.Item(6, I).Value) & "', " & "[Money] = '" & Users_Money & "', " & "[RMoney] = '" & Users_RmzMoney & "', " & "[Type1] = '" & SqlStr(DG.Item(8, I).Value) & "', " & "[Serial1] = '" & SqlStr(DG.Item(3, I).Value) & "'", " Where [Number] = " & tNumInv)
                    Else
                        Data_UpDate("Stock_A", "[Code] = '" & SqlStr(DG.Item(1, I).Value) & "', " & "[NameA] = '" & SqlStr(DG.Item(2, I).Value) & "', " & "[SGroup] = '" & SqlStr(DG.Item(0, I).Value) & "', " & "[Mensure] = '" & SqlStr(DG.Item(4, I).Value) & "', " & "[Color] = '" & SqlStr(DG.Item(5, I).Value) & "', " & "[Money] = '" & Users_Money & "', " & "[RMoney] = '" & Users_RmzMoney & "', " & "[Serial1] = '" & SqlStr(DG.Item(3, I).Value) & "'", " Where [Number] = " & tNumInv)
                    End If
                    ' The item is read again so that DS.Tables("Stock_A").Rows(0) holds it for the
                    ' name lookup and the NumCode values below.
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlStr(DG.Item(1, I).Value) & "'", "Stock_A", DS)
                End If
                Dim X1, X2 As String
                ' An empty date cell falls back to the voucher date. For example, if column 10 is
                ' blank, X1 becomes SDate.Value formatted with S_Date.
                If DG.Item(10, I).Value = "" Then X1 = Format(SDate.Value, S_Date) Else X1 = Format(CDate(DG.Item(10, I).Value), S_Date)
                If DG.Item(11, I).Value = "" Then X2 = Format(SDate.Value, S_Date) Else X2 = Format(CDate(DG.Item(11, I).Value), S_Date)
                ' When the group is anything but "*", the grid name is replaced by the stored
                ' NameA, so the Stock_G lines carry the catalogue name.
                If DG.Item(0, I).Value <> "*" Then DG.Item(2, I).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                If Users_Check(11) = True Then
                    Call Add_Moving_Items(Send, DG.Item(1, I).Value, SName.Text, Customer.Text, DG.Item(5, I).Value, DG.Item(6, I).Value, DG.Item(8, I).Value, Val(DG.Item(7, I).Value), Pay.Text)
                    ' Each grid row writes two Stock_G lines with the same item data. The first
                    ' uses SName as Stock with TypeE empty, and the second uses Customer as Stock
                    ' with TypeE 'X'.
                    Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlStr(SName.Text) & "', '" & SqlStr(DG.Item(0, I).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlStr(DG.Item(1, I).Value) & "', '" & SqlStr(DG.Item(2, I).Value) & "', '" & SqlStr(DG.Item(4, I).Value) & "', '" & SqlStr(DG.Item(3, I).Value) & "', '" & SqlStr(DG.Item(9, I).Value) & "', '" & SqlStr(DG.Item(5, I).Value) & "', '" & SqlStr(DG.Item(6, I).Value) & "', '" & X1 & "', '" & X2 & "', '" & SqlStr(DG.Item(8, I).Value) & "', '', 0, 0, " & Val(DG.Item(7, I).Value) & ", " & Val(DG.Item(12, I).Value) & ", " & Val(DG.Item(13, I).Value) & ", 0, 0, " & Change_To_String(False))
                    ' NumP is advanced between the two inserts and again after them, so grid rows
                    ' take Num pairs 1 and 2, 3 and 4, and so on.
                    NumP = NumP + 1
                    Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlStr(Customer.Text) & "','" & SqlStr(DG.Item(0, I).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlStr(DG.Item(1, I).Value) & "', '" & SqlStr(DG.Item(2, I).Value) & "', '" & SqlStr(DG.Item(4, I).Value) & "', '" & SqlStr(DG.Item(3, I).Value) & "', '" & SqlStr(DG.Item(9, I).Value) & "', '" & SqlStr(DG.Item(5, I).Value) & "', '" & SqlStr(DG.Item(6, I).Value) & "', '" & X1 & "', '" & X2 & "', '" & SqlStr(DG.Item(8, I).Value) & "', 'X', 0, 0, " & Val(DG.Item(7, I).Value) & ", " & Val(DG.Item(12, I).Value) & ", " & Val(DG.Item(13, I).Value) & ", 0, 0, " & Change_To_String(False))
                Else
                    ' In this layout Qty comes from column 8, and the Serial and Type fields are
                    ' written as the numeric Val of columns 6 and 7.
                    Call Add_Moving_Items11(Send, DG.Item(1, I).Value, SName.Text, Customer.Text, DG.Item(4, I).Value, DG.Item(5, I).Value, Val(DG.Item(6, I).Value), Val(DG.Item(8, I).Value), Pay.Text)
                    Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlStr(SName.Text) & "', '" & SqlStr(DG.Item(0, I).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlStr(DG.Item(1, I).Value) & "', '" & SqlStr(DG.Item(2, I).Value) & "', '" & Val(DG.Item(6, I).Value) & "', '" & SqlStr(DG.Item(3, I).Value) & "', '" & SqlStr(DG.Item(9, I).Value) & "', '" & SqlStr(DG.Item(4, I).Value) & "', '" & SqlStr(DG.Item(5, I).Value) & "', '" & X1 & "', '" & X2 & "', '" & Val(DG.Item(7, I).Value) & "', '', 0, 0, " & Val(DG.Item(8, I).Value) & ", " & Val(DG.Item(12, I).Value) & ", " & Val(DG.Item(13, I).Value) & ", 0, 0, " & Change_To_String(False))
                    NumP = NumP + 1
                    Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlStr(Customer.Text) & "','" & SqlStr(DG.Item(0, I).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlStr(DG.Item(1, I).Value) & "', '" & SqlStr(DG.Item(2, I).Value) & "', '" & Val(DG.Item(6, I).Value) & "', '" & SqlStr(DG.Item(3, I).Value) & "', '" & SqlStr(DG.Item(9, I).Value) & "', '" & SqlStr(DG.Item(4, I).Value) & "', '" & SqlStr(DG.Item(5, I).Value) & "', '" & X1 & "', '" & X2 & "', '" & Val(DG.Item(7, I).Value) & "', 'X', 0, 0, " & Val(DG.Item(8, I).Value) & ", " & Val(DG.Item(12, I).Value) & ", " & Val(DG.Item(13, I).Value) & ", 0, 0, " & Change_To_String(False))

                End If
                ' The table is cleared so the next row's lookup starts from an empty Stock_A
                ' table.
                DS.Tables("Stock_A").Clear()

                NumP = NumP + 1
            End If
        Next
        Dim TS As String
        ' TS holds one of two status texts chosen by Send. It is stored in SSend, and its
        ' To_English form in SSendE.
        If Send = True Then TS = "مرحل" Else TS = "غير مرحل"

        ' The header is written last, after all lines. Total comes from Val(SumNum.Text), so
        ' non-numeric text becomes 0.
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 7, [Date] = '" & Format(SDate.Value, S_Date) & "', " & "[NumInv] = '" & SqlStr(NumInv.Text) & "', " & "[NumOrder] = '" & SqlStr(NumOrder.Text) & "', " & "[NoInv] = '" & NoInv & "', " & "[NoInvE] = '" & To_English(NoInv) & "', " & "[Name] = '" & SqlStr(SName.Text) & "', " & "[Customer] = '" & SqlStr(Customer.Text) & "', " & "[Total] = " & Val(SumNum.Text) & ", " & "[Pay] = '" & SqlStr(Pay.Text) & "', " & "[SalesMan] = '" & SqlStr(SalesMan.Text) & "', " & "[Note] = '" & SqlStr(Note.Text) & "', " & "[CPay] = 0, " & "[Audit] = " & Change_To_String(Audit.Checked) & ", " & "[SP] = " & Change_To_String(SP.Checked) & ", " & "[Send] = " & Change_To_String(Send) & ", " & "[SSend] = '" & TS & "', " & "[Payment] = 0, " & "[SSendE] = '" & To_English(TS) & "', " & "[UserName] = '" & Users_UserName & "', " & "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
        Call Majed()
        Cursor = Cursors.Default
        ' The form caption shows NoInv, the user name and the voucher number NumB.
        Me.Text = "مذكرة " & NoInv & " / " & Users_UserName & " - " & NumB
        Exit Sub
' Any runtime error jumps here and stops the loop. Rows already inserted or updated before the
' error are not undone in this method. Ok is set to False to mark the save as failed.
SS_Save_Err:
        Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub

    ''' <summary>
    ''' Joining the value onto "" turns Nothing into an empty string, and each single quote is
    ''' doubled so the text stays inside a SQL literal. For example, it's becomes it''s.
    ''' </summary>
    Private Function SqlStr(ByVal V As Object) As String
        Return ("" & V).Replace("'", "''")
    End Function
End Class
