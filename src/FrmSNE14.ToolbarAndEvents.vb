' Handles the toolbar buttons, keyboard shortcuts and field events of an entry form whose grid DG
' holds item rows and whose text boxes hold the customer, discount, VAT and payment figures. Grid
' edits recompute each row's total in column 13, and column 14 as a percentage of it, from
' quantity, unit price and two percentage columns, then call SumNumbers(1, False) and
' SumNumbers(2, False). Most field handlers return at once while dano is False, so filling the
' form does not start recalculation. Form-level fields such as i, j, Ok, NumRec, NumCode and SFind
' are shared between handlers, and several handlers set off others by assigning a control's Text.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports System.Drawing.Color
Partial Public Class FrmSNE14
    Inherits Form

    ''' <summary>
    ''' Multiplies the quantity of every row by a whole number asked from the user and recomputes
    ''' the row totals. Val turns a blank, cancelled or non-numeric answer into 0, which leaves the
    ''' grid untouched, and because j is an Integer a fractional answer is rounded to a whole number
    ''' first. With On Error Resume Next a failing statement is skipped and the loop goes on.
    ''' </summary>
    Private Sub CmdQty_Click(sender As Object, e As EventArgs) Handles CmdQty.Click
        On Error Resume Next
        Dim loopA As Integer
        If DG.RowCount > 0 Then
            j = Val(InputBox(LMessage(23), STitle, "1"))
            If Not j = 0 Then
                With DG
                    For loopA = 0 To .RowCount - 1
                        ' When Users_Check(11) is set, column 8 is the quantity and column 12 the
                        ' unit price: 2 × 3 gives 6, price 10 makes column 13 60, a 5 in column 10
                        ' takes it to 57, and a 14 in column 11 gives column 14 = 7.98. A row
                        ' whose column 8 is 0 falls to the Else, which does nothing in this mode.
                        If Not Val(.Item(8, loopA).Value) = 0 And Users_Check(11) Then
                            .Item(8, loopA).Value = Val(.Item(8, loopA).Value) * j
                            If Not Val(.Item(12, loopA).Value) = 0 Then
                                .Item(13, loopA).Value = Val(.Item(8, loopA).Value) * Val(.Item(12, loopA).Value)
                                .Item(13, loopA).Value = Math.Round(Val(.Item(13, loopA).Value) - Val(.Item(13, loopA).Value) * Val(.Item(10, loopA).Value) / 100, Users_Digits)
                                .Item(14, loopA).Value = Math.Round(Val(.Item(13, loopA).Value) * Val(.Item(11, loopA).Value) / 100, Users_Digits)
                            Else
                                ' Without a unit price, the price is worked back from the existing
                                ' total, e.g. column 13 = 60 over quantity 6 gives 10.
                                If Not Val(.Item(8, loopA).Value) = 0 Then
                                    .Item(12, loopA).Value = Math.Round(Val(.Item(13, loopA).Value) / Val(.Item(8, loopA).Value), Users_Digits)
                                End If
                            End If
                        Else
                            ' When Users_Check(11) is clear, column 7 is the count that gets
                            ' multiplied, and column 9 becomes column 7 × column 8, which then
                            ' plays the quantity's part in the same total, discount and tax steps.
                            If Not Val(.Item(7, loopA).Value) = 0 And Not Users_Check(11) Then
                                .Item(7, loopA).Value = Val(.Item(7, loopA).Value) * j
                                .Item(9, loopA).Value = Math.Round(Val(.Item(7, loopA).Value) * Val(.Item(8, loopA).Value), Users_Digits)
                                If Not Val(.Item(12, loopA).Value) = 0 Then
                                    .Item(13, loopA).Value = Val(.Item(9, loopA).Value) * Val(.Item(12, loopA).Value)
                                    .Item(13, loopA).Value = Math.Round(Val(.Item(13, loopA).Value) - Val(.Item(13, loopA).Value) * Val(.Item(10, loopA).Value) / 100, Users_Digits)
                                    .Item(14, loopA).Value = Math.Round(Val(.Item(13, loopA).Value) * Val(.Item(11, loopA).Value) / 100, Users_Digits)
                                Else
                                    If Not Val(.Item(9, loopA).Value) = 0 Then
                                        .Item(12, loopA).Value = Math.Round(Val(.Item(13, loopA).Value) / Val(.Item(9, loopA).Value), Users_Digits)
                                    End If
                                End If
                            End If
                        End If
                    Next loopA
                End With
                ' The totals pair runs once after the loop rather than per row.
                SumNumbers(1, False)
                SumNumbers(2, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' After a Yes answer, folds the percentage in Discount into every row's unit price in column
    ''' 12 and recomputes columns 13 and 14 the same way CmdQty does, taking the quantity from
    ''' column 8 or 9 according to Users_Check(11). Price 200 with Discount 10 becomes 180.
    ''' </summary>
    Private Sub CmdCDiscount_Click(sender As Object, e As EventArgs) Handles CmdCDiscount.Click
        On Error Resume Next
        Dim loopA As Integer
        If MsgBox(LMessage(22), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            With DG
                For loopA = 0 To .RowCount - 1
                    .Item(12, loopA).Value = Math.Round(Val(.Item(12, loopA).Value) - Val(.Item(12, loopA).Value) * Val(Discount.Text) / 100, Users_Digits)
                    If Users_Check(11) Then
                        .Item(13, loopA).Value = Math.Round(Val(.Item(8, loopA).Value) * Val(.Item(12, loopA).Value), Users_Digits)
                    Else
                        .Item(13, loopA).Value = Math.Round(Val(.Item(9, loopA).Value) * Val(.Item(12, loopA).Value), Users_Digits)
                    End If
                    .Item(13, loopA).Value = Math.Round(Val(.Item(13, loopA).Value) - Val(.Item(13, loopA).Value) * Val(.Item(10, loopA).Value) / 100, Users_Digits)
                    .Item(14, loopA).Value = Math.Round(Val(.Item(13, loopA).Value) * Val(.Item(11, loopA).Value) / 100, Users_Digits)
                Next loopA
                ' Discount and SolH go back to 0 because the discount now sits inside the row
                ' prices; leaving them would take it off the total a second time.
                Discount.Text = 0
                SolH.Text = 0
                SumNumbers(1, False)
                SumNumbers(2, False)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Imports rows from FrmExcelE when that dialog returns Yes. They are inserted one by one after
    ''' the current row, so they keep their order: with the current row at 4 they land at rows 5, 6,
    ''' 7 and so on.
    ''' </summary>
    Private Sub CmdXls_Click(sender As Object, e As EventArgs) Handles CmdXls.Click
        On Error Resume Next
        Dim oForm As New FrmExcelE
        If oForm.ShowDialog(Me) = DialogResult.Yes Then
            Cursor = Cursors.WaitCursor
            If DG.RowCount = 0 Then
                i = 0
            Else
                i = DG.CurrentRow.Index
            End If
            Dim LA As Integer
            For LA = 0 To oForm.DG.RowCount - 1
                ' Only the first row into an empty grid goes in at index 0; after that the grid
                ' has rows and i advances.
                If DG.RowCount = 0 Then
                    DG.Rows.Insert(0)
                Else
                    i += 1
                    DG.Rows.Insert(i)
                End If
                j = 0
                Dim LB As Integer
                With DG
                    ' The n-th visible column of DG receives column n of the import grid, so the
                    ' import's columns must follow the visible column order; j counts only visible
                    ' columns.
                    For LB = 0 To .ColumnCount - 1
                        If .Columns(LB).Visible = True Then
                            .Item(LB, i).Value = oForm.DG.Item(j, LA).Value.ToString
                            j += 1
                        End If
                    Next
                End With
                ' DoEvents lets the window repaint between rows of a long import.
                Application.DoEvents()
            Next LA
            SumNumbers(1, False)
            SumNumbers(2, False)
            Cursor = Cursors.Default
        End If
        oForm.Dispose()
    End Sub
    Private Sub CmdXls1_Click(sender As Object, e As EventArgs) Handles CmdXls1.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' T_NumRec is set to 105 before FrmFixedE opens. When PassGo comes back True, the field lists
    ''' are reloaded, the grid resized and all 18 header texts reset from Caption2_List, which must
    ''' hold at least 18 items.
    ''' </summary>
    Private Sub CmdFields_Click(sender As Object, e As EventArgs) Handles CmdFields.Click
        Dim LA As Integer
        T_NumRec = 105
        FrmFixedE.ShowDialog(Me)
        If PassGo Then
            Get_Fields()
            DG_Size()
            For LA = 0 To 17
                DG.Columns(LA).HeaderText = Caption2_List.Items(LA)
            Next LA
            ' With Users_Check(11) clear, columns 5 to 9 take their captions in another order (5
            ' from 6, 6 from 7, 7 from 5, 8 from 9, 9 from 8), in step with columns 7, 8 and 9
            ' changing roles in that mode.
            If Not Users_Check(11) Then
                DG.Columns(5).HeaderText = Caption2_List.Items(6)
                DG.Columns(6).HeaderText = Caption2_List.Items(7)
                DG.Columns(7).HeaderText = Caption2_List.Items(5)
                DG.Columns(8).HeaderText = Caption2_List.Items(9)
                DG.Columns(9).HeaderText = Caption2_List.Items(8)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sorts by column 3 and deletes leading rows whose column 3 is empty or Nothing, relying on
    ''' such rows sorting first; each pass tests row 0 and stops at the first filled row. Fifty
    ''' empty rows are then appended for new entries.
    ''' </summary>
    Private Sub CmdRef_Click(sender As Object, e As EventArgs) Handles CmdRef.Click
        On Error Resume Next
        Dim LA As Integer
        DG.Sort(DG.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For LA = 0 To DG.RowCount - 1
            If DG.Item(3, 0).Value = "" Or DG.Item(3, 0).Value Is Nothing Then
                DG.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next LA
        DG.RowCount += 50
        SumNumbers(1, False)
    End Sub
    ''' <summary>
    ''' Prints report 161 through ClassReportE.Print_Crystal. The eight strings handed to
    ''' NumberToWords with SolNet, Total and SMoney are the values written into Text01 to Text08 of
    ''' one Save row dated today. Save is emptied and refilled before it is read into DS, so the
    ''' report sees only this row, together with the customer by NumCode, all of Stock_A and this
    ''' record's Stock_F_G lines; DS is cleared afterwards.
    ''' </summary>
    Private Sub CmdPrint_Click(sender As Object, e As EventArgs) Handles CmdPrint.Click
        On Error Resume Next
        Dim LText1 As String = ""
        Dim LText2 As String = ""
        Dim LText3 As String = ""
        Dim LText4 As String = ""
        Dim LText5 As String = ""
        Dim LText6 As String = ""
        Dim LText7 As String = ""
        Dim LText8 As String = ""
        NumberToWords(SolNet.Text, Total.Text, SMoney.Text, LText1, LText2, LText3, LText4, LText5, LText6, LText7, LText8)
        Data_Delete("Save", "")
        Data_Insert("Save", "[CodeA], [FDate], [TDate], [SMoney], [AMoney], [SName], [Stock], SGroup , [Text01], [Text02], [Text03], [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10]", _
                    "'', '" & Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '', '', '', '', '', '" & LText1 & "', '" & LText2 & "', '" & LText3 & "', '" & LText4 & "', '" & LText5 & "', '" & LText6 & "', '" & LText7 & "', '" & LText8 & "', '', ''")
        Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumCode, "ACC_A", DS)
        Read_To_DataSet("SELECT * FROM Stock_A", "Stock_A", DS)
        Read_To_DataSet("SELECT * FROM Stock_F_G Where [Number] = " & NumRec, "Stock_F_G", DS)
        Read_To_DataSet("SELECT * FROM [Save]", "Save", DS)
        ClassReportE.Print_Crystal(DS, 161, True)
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Starts a blank record. Ok is set True first because the record is only started if Ok is
    ''' still True after the optional S_Save(False).
    ''' </summary>
    Private Sub CmdNew_Click(sender As Object, e As EventArgs) Handles CmdNew.Click
        Ok = True
        If CmdSave.Enabled And Users_Check(0) Then
            ' T_NumRec holds the MsgBox answer here, the same field Load reads as a record number:
            ' 2 is Cancel and stops, 6 is Yes and saves, No goes on without saving.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question _
                                   + MsgBoxStyle.YesNoCancel, STitle)
            If T_NumRec = 2 Then Exit Sub
            Cursor = Cursors.WaitCursor
            If T_NumRec = 6 Then S_Save(False)
        End If
        If Ok Then
            New_Edit(13) = True
            NumRec = 0
            Fill_Card(Not Users_Check(24))
            NumInv.Focus()
        End If
        Cursor = Cursors.Default
    End Sub
    Private Sub CmdSave_Click(sender As Object, e As EventArgs) Handles CmdSave.Click
        S_Save(True)
    End Sub
    ''' <summary>
    ''' Same pattern as CmdNew with Users_Check(3) deciding whether to ask: Cancel keeps the form
    ''' open, and after Yes the form closes only if Ok is still True after S_Save(False). With
    ''' nothing to save, or no prompt configured, it closes at once.
    ''' </summary>
    Private Sub CmdExit_Click(sender As Object, e As EventArgs) Handles CmdExit.Click
        Dim via As Integer
        If CmdSave.Enabled And Users_Check(3) Then
            via = MsgBox(LMessage(17), MsgBoxStyle.Question _
                                  + MsgBoxStyle.YesNoCancel, STitle)
            If via = 2 Then Exit Sub
            Ok = True
            Cursor = Cursors.WaitCursor
            If via = 6 Then S_Save(False)
            Cursor = Cursors.Default
            If Ok Then
                Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' F10, F9 and F12 focus the Save, New or Exit button and send Enter to it, so the shortcut
    ''' runs that button's Click handler. F11 finds the next grid cell whose displayed text contains
    ''' SFind, the text last entered with F4 in NumInv.
    ''' </summary>
    Private Sub FrmSNE14_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Dim LA As Integer
        Dim LB As Integer
        Dim LC As Integer
        If e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            Me.CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F11 And Not SFind = "" Then
            ' The search starts at the cell right of the current one, then goes row by row from
            ' column 0, visiting only visible columns, and stops at the last row without wrapping:
            ' from row 2, column 4 it checks row 2 from column 5, then row 3 from column 0. It
            ' overwrites Ok along the way.
            LA = DG.CurrentCell.ColumnIndex + 1
            For LC = DG.CurrentRow.Index To DG.RowCount - 1
                For LB = LA To DG.ColumnCount - 1
                    If Not DG.Columns(LB).Visible Then Continue For
                    Ok = InStr(DG.Rows(LC).Cells(LB).FormattedValue, SFind) <> 0
                    If Ok Then
                        DG.CurrentCell = DG.Rows(LC).Cells(LB)
                        DG.Rows(LC).Cells(LB).Selected = True
                        DG.Focus()
                        Exit Sub
                    End If
                Next LB
                LA = 0
            Next LC
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub
    ''' <summary>
    ''' dano is set False first so that the handlers checking it ignore the control changes Load
    ''' makes while filling the form; this handler never sets it back to True. NumRec takes its
    ''' starting record number from T_NumRec.
    ''' </summary>
    Private Sub FrmSNE14_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        dano = False
        Auto_Size()
        SFind = ""
        NumRec = T_NumRec
        Read_Money(SMoney, LRMoney, LSolM)
        Add_TPay(TPay)
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Read_TSale(TSale)
        Fill_Card(True)
        FillDataSetAndView()
        ShowPosition()
    End Sub
    ''' <summary>
    ''' Audit also decides in SolH_TextChanged whether MVAT goes into SolNet; here only the totals
    ''' pair reruns.
    ''' </summary>
    Private Sub Audit_CheckedChanged(sender As Object, e As EventArgs) Handles Audit.CheckedChanged
        If Not dano Then Exit Sub
        SumNumbers(1, False)
        SumNumbers(2, False)
    End Sub
    ''' <summary>
    ''' Looks the typed code up in ACC_A among rows with Mos = 2, doubling single quotes in the
    ''' literal. On a match, NumCode, the name, discount, TSale and Customer (from Addr6) are filled
    ''' in; a blank or unknown code clears SName and sets NumCode to 0.
    ''' </summary>
    Private Sub SCode_TextChanged(sender As Object, e As EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        Dim DA As New DataSet
        If SCode.Text = "" Then
            SName.Text = ""
            NumCode = 0
        Else
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "' And [Mos] = 2", "ACC_A", DA)
            If DA.Tables("ACC_A").Rows.Count > 0 Then
                NumCode = DA.Tables("ACC_A").Rows(0).Item("Number").ToString
                ' Setting SName fires SName_TextChanged, which returns at once because SCode is
                ' not blank; setting Discount fires Discount_TextChanged, which recomputes SolH
                ' while dano is True.
                SName.Text = DA.Tables("ACC_A").Rows(0).Item("Name").ToString
                Discount.Text = DA.Tables("ACC_A").Rows(0).Item("Discount").ToString
                TSale.Text = DA.Tables("ACC_A").Rows(0).Item("TSale").ToString
                Customer.Text = DA.Tables("ACC_A").Rows(0).Item("Addr6").ToString
                Ins_To_Flex2(True)
            Else
                SName.Text = ""
                NumCode = 0
            End If
            DA.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Reverse lookup by exact name, used only while SCode is blank; filling SCode then runs
    ''' SCode_TextChanged, which loads the rest of the account. The SCode check keeps the two
    ''' handlers from setting off each other in a loop.
    ''' </summary>
    Private Sub SName_TextChanged(sender As Object, e As EventArgs) Handles SName.TextChanged
        On Error Resume Next
        Dim DA As New DataSet
        If SName.Text = "" Then Exit Sub
        If Not SCode.Text = "" Then Exit Sub
        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Replace(SName.Text, "'", "''") & "' And [Mos] = 2", "ACC_A", DA)
        If DA.Tables("ACC_A").Rows.Count > 0 Then
            NumCode = DA.Tables("ACC_A").Rows(0).Item("Number").ToString
            SCode.Text = DA.Tables("ACC_A").Rows(0).Item("Code").ToString
        Else
            NumCode = 0
        End If
        DA.Clear()
    End Sub
    Private Sub TPay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TPay.SelectedIndexChanged
        If Not dano Then Exit Sub
        ' A Cash choice, or a TPay text that Val reads as a non-zero number, copies SolNet into
        ' SolD. The Bill choices set PayTime to their day count; any other choice leaves PayTime
        ' as it was.
        If TPay.Text = "Cash" Or Not Val(TPay.Text) = 0 Then SolD.Text = SolNet.Text
        If TPay.Text = "Bill 28 Days" Then
            PayTime.Text = 28
        ElseIf TPay.Text = "Bill 45 Days" Then
            PayTime.Text = 45
        ElseIf TPay.Text = "Bill 60 Days" Then
            PayTime.Text = 60
        ElseIf TPay.Text = "Bill 90 Days" Then
            PayTime.Text = 90
        End If
        ' This is the one handler here that passes True to SumNumbers(1, ...).
        SumNumbers(1, True)
        SumNumbers(2, False)
    End Sub
    ''' <summary>
    ''' MSolM keeps SolM's value from before the currency change. LRMoney and LSolM are lists kept
    ''' parallel to SMoney by index, so the chosen currency's entries are copied into RMoney and
    ''' SolM, and the SolM change then runs SolM_TextChanged.
    ''' </summary>
    Private Sub Money_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SMoney.SelectedIndexChanged
        MSolM = Val(SolM.Text)
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub
    Private Sub Discount_TextChanged(sender As Object, e As EventArgs) Handles Discount.TextChanged
        If Not dano Then Exit Sub
        ' SolH is Total × Discount %: Total 500 with Discount 10 gives 50, rounded to Users_Digits
        ' places; the change then runs SolH_TextChanged.
        SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)
    End Sub
    ''' <summary>
    ''' Serves both SolH and SolOther: SolNet = Total − SolH + SolOther, plus MVAT when Audit is
    ''' checked. Total 500, SolH 50 and SolOther 20 give 470, or 535.8 with Audit on and MVAT 65.8.
    ''' </summary>
    Private Sub SolH_TextChanged(sender As Object, e As EventArgs) Handles SolH.TextChanged, SolOther.TextChanged
        If Not dano Then Exit Sub
        If Not Audit.Checked Then
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        End If
        SumNumbers(1, False)
        SumNumbers(2, False)
    End Sub
    Private Sub SolD_TextChanged(sender As Object, e As EventArgs) Handles SolD.TextChanged
        If Not dano Then Exit Sub
        SumNumbers(1, False)
        SumNumbers(2, False)
    End Sub
    Private Sub SolM_TextChanged(sender As Object, e As EventArgs) Handles SolM.TextChanged
        If Not dano Then Exit Sub
        SumNumbers(2, False)
    End Sub
    ''' <summary>
    ''' Return in any of these fields moves to the next control by sending Tab.
    ''' </summary>
    Private Sub NumOrder_KeyDown(sender As Object, e As KeyEventArgs) Handles SolM.KeyDown, NumOrder.KeyDown, _
    Customer.KeyDown, TSale.KeyDown, SalesMan.KeyDown, SolH.KeyDown, SolOther.KeyDown, SolD.KeyDown, SDate.KeyDown, _
    SMoney.KeyDown, RMoney.KeyDown, Pay.KeyDown, TPay.KeyDown, Discount.KeyDown
        If e.KeyCode = Keys.Return Then SendKeys.Send("{TAB}")
    End Sub
    ''' <summary>
    ''' F4 asks for an entry note number, keeps it in SFind (offered again next time and used by
    ''' F11) and looks it up in Stock_F among records whose NoInvE equals NoInv. The query goes
    ''' through whichever shared command matches DatabaseType, and the MySQL branch escapes with
    ''' MySqlHelper.EscapeString rather than doubling quotes. On a hit, NumRec is set and the card
    ''' reloaded with Fill_Card(True); otherwise nothing changes.
    ''' </summary>
    Private Sub NumInv_KeyDown(sender As Object, e As KeyEventArgs) Handles NumInv.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Return Then
            SendKeys.Send("{TAB}")
            Exit Sub
        ElseIf e.KeyCode = Keys.F4 Then
            SFind = InputBox("Enter entry note no. ...", STitle, SFind)
            If SFind <> "" Then
                If DatabaseType = DBType.SqlServer Then
                    GSQLCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = '" & Replace(SFind, "'", "''") & "' And [NoInvE] = '" & NoInv & "'"
                    GDR = GSQLCmd.ExecuteReader
                    GDR.Read()
                    If GDR.HasRows Then
                        NumRec = GDR.Item("Number")
                        ' The reader is closed before Fill_Card runs so it is not still open on
                        ' the shared command while the card loads.
                        GDR.Close()
                        Fill_Card(True)
                    Else
                        GDR.Close()
                    End If
                ElseIf DatabaseType = DBType.Access Then
                    AccessCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = '" & Replace(SFind, "'", "''") & "' And [NoInvE] = '" & NoInv & "'"
                    AccessDR = AccessCmd.ExecuteReader
                    AccessDR.Read()
                    If AccessDR.HasRows Then
                        NumRec = AccessDR.Item("Number")
                        AccessDR.Close()
                        Fill_Card(True)
                    Else
                        AccessDR.Close()
                    End If
                ElseIf DatabaseType = DBType.MySQL Then
                    MySQLCmd.CommandText = "Select Number From Stock_F Where NumInv = '" & MySqlHelper.EscapeString(SFind) & "' And NoInvE = '" & NoInv & "'"
                    MyDR = MySQLCmd.ExecuteReader
                    MyDR.Read()
                    If MyDR.HasRows Then
                        NumRec = MyDR.Item("Number")
                        MyDR.Close()
                        Fill_Card(True)
                    Else
                        MyDR.Close()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' F4, when Users_CheckL(1) allows it, opens the FrmALE1 picker with tCode and tName carrying
    ''' the current code and name into it; i takes the dialog result, reusing the form-wide field.
    ''' </summary>
    Private Sub SCode_KeyDown(sender As Object, e As KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Return Then
            SendKeys.Send("{TAB}")
            Exit Sub
        ElseIf e.KeyCode = Keys.F4 And Users_CheckL(1) Then
            Dim oForm As New FrmALE1
            tCode = SCode.Text
            tName = SName.Text
            i = oForm.ShowDialog(Me)
            ' On OK or Yes, the chosen code runs the SCode lookup through its TextChanged handler.
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
                SCode.Text = oForm.DG.Item(1, oForm.DG.CurrentRow.Index).Value
            End If
            oForm.Dispose()
        End If
    End Sub
End Class
