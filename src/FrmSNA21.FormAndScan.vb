' Builds the line list in DG1 from scanned or typed item identifiers, keeps the totals current,
' prints, and restarts or leaves the document. BBarCode and BCode look the entry up into the
' shared DS and call Add_To_DG1. That method either raises the count on a matching row or fills a
' new row with a price from Get_UPrice and a balance from Read_Balance, then calls Sum_Qty. Total
' changes go through SumNumbers passes 1 then 2, and every such handler does nothing while dano is
' False. CmdNew and Sub_Exit share one save prompt that relies on the global Ok, and FormClosing
' uses SExit to decide whether the close goes ahead.
Imports SALES.Module1
Imports SALES.MdlConnection
Imports SALES.Module2
Imports SALES.ClassReportA
Imports SALES.MdlPrint

Partial Public Class FrmSNA21
    Inherits System.Windows.Forms.Form

    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error Resume Next
        Dim TXT As String = ""
        Dim ASD As String = ""
        Dim MFX As String = ""
        Dim MFM As String = ""
        Dim Ha__ As String = ""
        Dim Ho__ As String = ""
        Dim Ha_1 As String = ""
        Dim Ho_1 As String = ""
        ' NumberToWords fills these eight strings from SolNet, Total and SMoney. They become
        ' Text01 to Text08 of the single Save row that the report reads.
        NumberToWords(SolNet.Text, Total.Text, SMoney.Text, TXT, ASD, MFX, MFM, Ha__, Ho__, Ha_1, Ho_1)
        ' Save is emptied first, so the report sees only the row inserted next, with both dates
        ' set to today in S_Date format.
        Data_Delete("Save", "")
        Data_Insert("Save", "[CodeA], [FDate], [TDate], [SMoney], [AMoney], [SName], [Stock], SGroup , [Text01], [Text02], [Text03], [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10]", "'', '" & Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '', '', '', '', '', '" & TXT & "', '" & ASD & "', '" & MFX & "', '" & MFM & "', '" & Ha__ & "', '" & Ho__ & "', '" & Ha_1 & "', '" & Ho_1 & "', '', ''")
        ' The ACC_A row comes from NumCode when it is set. When NumCode is 0 and NCustomer is not,
        ' NCustomer is used instead, and ACC_B always uses NCustomer.
        If NumCode = 0 And NCustomer <> 0 Then
            Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NCustomer, "ACC_A", DS)
        Else
            Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumCode, "ACC_A", DS)
        End If
        Read_To_DataSet("SELECT * FROM ACC_B Where [Number] = " & NCustomer, "ACC_B", DS)
        ' All of Stock_A is loaded, while Stock_F_G is limited to NumRec. All five tables sit in
        ' DS for Print_Crystal_Over and are cleared afterwards.
        Read_To_DataSet("SELECT * FROM Stock_A", "Stock_A", DS)
        Read_To_DataSet("SELECT * FROM Stock_F_G Where [Number] = " & NumRec, "Stock_F_G", DS)
        Read_To_DataSet("SELECT * FROM [Save]", "Save", DS)
        Print_Crystal_Over(Me, DS, 75, True)
        DS.Clear()
        BBarCode.Focus()
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Ok starts True so that, when no prompt is shown, the document resets at once.
        Ok = True
        If CmdCash.Enabled = True And Users_Check(0) = True Then
            ' vbQuestion 32 + vbAbortRetryIgnore 2 + vbOKCancel 1 gives 35, whose button part 3 is
            ' Yes/No/Cancel. The answer is therefore 2 for Cancel, 6 for Yes or 7 for No, and
            ' T_NumRec holds it here.
            T_NumRec = MsgBox(LMessage(18), vbQuestion + vbAbortRetryIgnore + vbOKCancel, STitle)
            If T_NumRec = 2 Then Exit Sub
            Cursor = Cursors.WaitCursor
            ' Only Yes saves, and No falls through to the reset. Ok is read after S_Save, so a
            ' False left there stops the reset.
            If T_NumRec = 6 Then S_Save(False)
        End If
        If Ok = True Then
            ' The reset sets NumRec to 0 and calls Fill_Card with the inverse of Users_Check(24).
            New_Edit(18) = True
            NumRec = 0
            Fill_Card(Not Users_Check(24))
        End If
        Cursor = Cursors.Default
    End Sub

    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        OpenCashdrawer()
    End Sub

    Private Sub Sub_Exit()
        Dim TT As Integer
        ' The prompt appears only while CmdCash is enabled and Users_Check(3) is set. Otherwise
        ' SExit becomes True and the form closes at once.
        If CmdCash.Enabled = True And Users_Check(3) = True Then
            TT = MsgBox(LMessage(17), vbQuestion + vbAbortRetryIgnore + vbOKCancel, STitle)
            ' Cancel returns before SExit is set. The False left by CmdExit or FormClosing then
            ' makes FormClosing cancel the close.
            If TT = 2 Then Exit Sub
            Ok = True
            Cursor = Cursors.WaitCursor
            If TT = 6 Then S_Save(False)
            Cursor = Cursors.Default
            SExit = Ok
            ' SExit is already True when Me.Close runs, so the nested FormClosing skips Sub_Exit
            ' and lets the close proceed.
            If Ok = True Then Me.Close()
        Else
            SExit = True
            Me.Close()
        End If
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' SExit is forced False so Sub_Exit decides, whether or not a close attempt ran earlier.
        SExit = False
        Sub_Exit()
    End Sub

    Private Sub FrmSNA21_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim iColumn As Integer
        Dim iRow As Integer
        ' F10, F9 and F12 focus a button and send Enter, so its Click handler runs as if pressed.
        ' F10 and F9 act only while their buttons are enabled.
        If e.KeyCode = Keys.F10 And CmdDraftSave.Enabled = True Then
            CmdDraftSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            ' F11 looks for the next cell whose displayed text contains SFind. It starts one
            ' column right of the current cell, scans each later row from column 0, skips hidden
            ' columns, and stops at the last row without wrapping. Ok is overwritten by each test.
            iColumn = DG1.CurrentCell.ColumnIndex + 1
            With DG1
                For iRow = .CurrentRow.Index To .RowCount - 1
                    For iColumn = iColumn To .ColumnCount - 1
                        If .Columns(iColumn).Visible = False Then Continue For
                        Ok = InStr(.Rows(iRow).Cells(iColumn).FormattedValue, SFind) <> 0
                        If Ok = True Then
                            .CurrentCell = .Rows(iRow).Cells(iColumn)
                            .Focus()
                            Exit Sub
                        End If
                    Next iColumn
                    ' Rows after the first are scanned from column 0. For example, starting at row
                    ' 2, column 5 of 8 columns checks columns 6 and 7, then row 3 from column 0.
                    iColumn = 0
                Next iRow
            End With
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    Private Sub FrmSNA21_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' dano False makes the recalculation handlers below return at once. This Load never sets
        ' it True.
        dano = False
        ' NumRec is copied from T_NumRec, the same global that CmdNew reuses for its prompt
        ' answer.
        NumRec = T_NumRec
        Open_Pole()
        Read_Money(SMoney, LRMoney, LSolM)
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        SFind = ""
        Auto_Size()
        Fill_Card(True)
    End Sub

    Private Sub FrmSNA21_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A close not begun by Sub_Exit runs its prompt first. e.Cancel keeps the form open while
        ' SExit is False, and Close_Pole and the second-screen resize run only for a close that
        ' goes ahead.
        If SExit = False Then Sub_Exit()
        If SExit = True Then Close_Pole()
        e.Cancel = Not SExit
        If SExit = True And Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then Second_Screen.Set_Size(0)
    End Sub

    Private Sub Audit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        ' Both passes run in order 1 then 2 whenever this option or TPay changes, but only after
        ' dano is True.
        If dano = False Then Exit Sub
        SumNumbers(1, False)
        SumNumbers(2, False)
    End Sub

    Private Sub TPay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged
        If dano = False Then Exit Sub
        SumNumbers(1, False)
        SumNumbers(2, False)
    End Sub

    Private Sub Money_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' The index is copied, so SMoney, LRMoney and LSolM must list their entries in the same
        ' order. SolM and RMoney then show the paired rates.
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    Private Sub SolM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        If dano = False Then Exit Sub
        SumNumbers(2, False)
    End Sub

    Private Sub SolH_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolOther.TextChanged, SolH.TextChanged, MVAT.TextChanged
        If dano = False Then Exit Sub
        ' For example, Total 100, SolH 10, SolOther 5 and MVAT 7 give 95 when Audit is unchecked
        ' and 102 when it is checked. Text that Val cannot read counts as 0.
        If Audit.Checked = False Then
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
        End If
        SumNumbers(1, False)
        SumNumbers(2, False)
    End Sub

    ''' <summary>
    ''' Adds row 0 of DS.Tables(STable) to DG1. Def is -1 for a direct lookup; otherwise it tells
    ''' which scanned serial the entry stands for, with 0 and 1 picking Type1 or Type2. With
    ''' Users_Check(11) set, column 8 holds the count and 9 the type. Without it, column 7 holds the
    ''' count, 8 holds NumType and 9 holds their rounded product.
    ''' </summary>
    Private Sub Add_To_DG1(ByVal STable As String, ByVal Def As Integer)
        On Error Resume Next
        Dim iRow As Integer
        With DG1
            ' An empty grid gets one row so there is a current row to work from.
            If .RowCount = 0 Then .Rows.Insert(0)
            If DS.Tables(STable).Rows.Count > 0 Then
                .Focus()
                ' i starts at the current row. While searching it moves to the last row with a
                ' code in column 2, which is where a new line goes after if nothing matches.
                i = .CurrentRow.Index
                Ok = False
                ' Merging runs only for Stock_A and never for a scale barcode, so each weighed
                ' item and each Stock_G item gets its own row.
                If STable = "Stock_A" And Is_Scale = False Then
                    For iRow = 0 To .RowCount - 1
                        If .Item(2, iRow).Value <> "" Then i = iRow
                        ' Each row is tested in this order. A scan equal to Serial1 or Serial2
                        ' matches a row showing that serial in column 4. With Def set, column 4
                        ' must equal the scanned text. Otherwise, with Def -1, the code in column
                        ' 2 matches. A serial hit on the item skips the code test for that row,
                        ' and with BBarCode empty only the code test applies.
                        If BBarCode.Text = DS.Tables(STable).Rows(0)("Serial1").ToString And BBarCode.Text <> "" And Def = -1 Then
                            If .Item(4, iRow).Value = DS.Tables(STable).Rows(0)("Serial1").ToString Then
                                j = iRow
                                Ok = True
                                Exit For
                            End If
                        ElseIf BBarCode.Text = DS.Tables(STable).Rows(0)("Serial2").ToString And BBarCode.Text <> "" And Def = -1 Then
                            If .Item(4, iRow).Value = DS.Tables(STable).Rows(0)("Serial2").ToString Then
                                j = iRow
                                Ok = True
                                Exit For
                            End If
                        ElseIf BBarCode.Text = .Item(4, iRow).Value And BBarCode.Text <> "" And Def <> -1 Then
                            j = iRow
                            Ok = True
                            Exit For
                        ElseIf Def = -1 Then
                            If .Item(2, iRow).Value = DS.Tables(STable).Rows(0)("Code").ToString Then
                                j = iRow
                                Ok = True
                                Exit For
                            End If
                        End If
                    Next iRow
                End If
                ' A matched row changes by one, down when CheckBox1 is checked and up otherwise.
                ' Without Users_Check(11), column 9 is recomputed; for example, a count of 3 and
                ' 12 in column 8 give 36.
                If Ok = True Then
                    If Users_Check(11) = True Then
                        If CheckBox1.Checked = True Then
                            .Item(8, j).Value = Val(.Item(8, j).Value) - 1
                        Else
                            .Item(8, j).Value = Val(.Item(8, j).Value) + 1
                        End If
                    Else
                        If CheckBox1.Checked = True Then
                            .Item(7, j).Value = Val(.Item(7, j).Value) - 1
                        Else
                            .Item(7, j).Value = Val(.Item(7, j).Value) + 1
                        End If
                        .Item(9, j).Value = Math.Round(Val(.Item(7, j).Value) * Val(.Item(8, j).Value), Users_Digits)
                    End If
                    ' Sum_Qty runs with row j current, then the selection returns to row i before
                    ' i takes j.
                    .CurrentCell = .Rows(j).Cells(2)
                    Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)
                    .CurrentCell = .Rows(i).Cells(2)
                    i = j
                Else
                    ' The new line goes below row i when that row has a code, or reuses row i when
                    ' its code is empty, such as the row added for an empty grid.
                    If .Item(2, i).Value <> "" Then
                        i = i + 1
                        .Rows.Insert(i)
                    End If
                    .CurrentCell = .Rows(i).Cells(2)
                    If .Item(0, i).Value = "" Then .Item(0, i).Value = Users_Stock
                    .Item(1, i).Value = DS.Tables(STable).Rows(0)("SGroup").ToString
                    .Item(2, i).Value = DS.Tables(STable).Rows(0)("Code").ToString
                    ' Column 4, plus the type in 9 under Users_Check(11), comes from the matching
                    ' serial pair. A Def of 0 or 1 keeps the scanned text with Type1 or Type2.
                    ' Otherwise DefType True picks the first pair and anything else the second.
                    If STable = "Stock_A" Then
                        .Item(3, i).Value = DS.Tables(STable).Rows(0)("NameA").ToString
                        If Users_Check(11) = True Then
                            If BBarCode.Text = DS.Tables(STable).Rows(0)("Serial1").ToString And BBarCode.Text <> "" And Def = -1 Then
                                .Item(9, i).Value = DS.Tables(STable).Rows(0)("Type1").ToString
                                .Item(4, i).Value = DS.Tables(STable).Rows(0)("Serial1").ToString
                            ElseIf BBarCode.Text = DS.Tables(STable).Rows(0)("Serial2").ToString And BBarCode.Text <> "" And Def = -1 Then
                                .Item(9, i).Value = DS.Tables(STable).Rows(0)("Type2").ToString
                                .Item(4, i).Value = DS.Tables(STable).Rows(0)("Serial2").ToString
                            Else
                                If BBarCode.Text <> "" And Def = 0 Then
                                    .Item(4, i).Value = BBarCode.Text
                                    .Item(9, i).Value = DS.Tables(STable).Rows(0)("Type1").ToString
                                ElseIf BBarCode.Text <> "" And Def = 1 Then
                                    .Item(4, i).Value = BBarCode.Text
                                    .Item(9, i).Value = DS.Tables(STable).Rows(0)("Type2").ToString
                                Else
                                    If DS.Tables(STable).Rows(0)("DefType").ToString = True Then
                                        .Item(9, i).Value = DS.Tables(STable).Rows(0)("Type1").ToString
                                        .Item(4, i).Value = DS.Tables(STable).Rows(0)("Serial1").ToString
                                    Else
                                        .Item(9, i).Value = DS.Tables(STable).Rows(0)("Type2").ToString
                                        .Item(4, i).Value = DS.Tables(STable).Rows(0)("Serial2").ToString
                                    End If
                                End If
                            End If
                        Else
                            If BBarCode.Text = DS.Tables(STable).Rows(0)("Serial1").ToString And BBarCode.Text <> "" And Def = -1 Then
                                .Item(4, i).Value = DS.Tables(STable).Rows(0)("Serial1").ToString
                            ElseIf BBarCode.Text = DS.Tables(STable).Rows(0)("Serial2").ToString And BBarCode.Text <> "" And Def = -1 Then
                                .Item(4, i).Value = DS.Tables(STable).Rows(0)("Serial2").ToString
                            Else
                                If BBarCode.Text <> "" And Def <> -1 Then
                                    .Item(4, i).Value = BBarCode.Text
                                Else
                                    If DS.Tables(STable).Rows(0)("DefType").ToString = True Then
                                        .Item(4, i).Value = DS.Tables(STable).Rows(0)("Serial1").ToString
                                    Else
                                        .Item(4, i).Value = DS.Tables(STable).Rows(0)("Serial2").ToString
                                    End If
                                End If
                            End If
                            .Item(8, i).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                        End If
                    Else
                        ' A Stock_G row gives the name, barcode and type. Stock_A is then read by
                        ' code so that the NH, VAT, NameE, GCode and Type1 reads below find the
                        ' item's row, while Mensure and Color still come from STable.
                        .Item(3, i).Value = DS.Tables(STable).Rows(0)("Name").ToString
                        .Item(4, i).Value = DS.Tables(STable).Rows(0)("BarCode").ToString
                        If Users_Check(11) = True Then
                            .Item(9, i).Value = DS.Tables(STable).Rows(0)("Type").ToString
                        End If
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, i).Value, "'", "''") & "'", "Stock_A", DS)
                    End If
                    If Users_Check(11) = True Then
                        .Item(6, i).Value = DS.Tables(STable).Rows(0)("Mensure").ToString
                        .Item(7, i).Value = DS.Tables(STable).Rows(0)("Color").ToString
                    Else
                        .Item(5, i).Value = DS.Tables(STable).Rows(0)("Mensure").ToString
                        .Item(6, i).Value = DS.Tables(STable).Rows(0)("Color").ToString
                    End If

                    .Item(10, i).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                    ' A nonzero Users_ACC_T_VAT replaces each item's own VAT.
                    If Users_ACC_T_VAT <> 0 Then .Item(11, i).Value = Users_ACC_T_VAT Else .Item(11, i).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                    ' Under Users_Check(11), the price uses the row's type in column 9 and the
                    ' balance uses columns 0, 6, 7 and 9. Otherwise the price always uses the
                    ' item's Type1 and the balance uses columns 0, 5 and 6 with an empty type.
                    If Users_Check(11) = True Then
                        .Item(12, i).Value = Get_UPrice(.Item(2, i).Value, SCode, .Item(9, i).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        .Item(17, i).Value = Read_Balance(.Item(2, i).Value, .Item(0, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value, Pay)
                    Else
                        .Item(12, i).Value = Get_UPrice(.Item(2, i).Value, SCode, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        .Item(17, i).Value = Read_Balance(.Item(2, i).Value, .Item(0, i).Value, .Item(5, i).Value, .Item(6, i).Value, "", Pay)
                    End If
                    .Item(16, i).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    .Item(18, i).Value = DS.Tables("Stock_A").Rows(0)("GCode").ToString
                    ' A new line starts at -1 when CheckBox1 is checked, else at 1.
                    If Users_Check(11) = True Then
                        If CheckBox1.Checked = True Then
                            .Item(8, i).Value = -1
                        Else
                            .Item(8, i).Value = 1
                        End If
                    Else
                        If CheckBox1.Checked = True Then
                            .Item(7, i).Value = -1
                        Else
                            .Item(7, i).Value = 1
                        End If
                        .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                    End If
                    ' With a zero BarCode_Price, BarCode_Kg multiplies the count, or under the
                    ' other layout becomes column 8. With a nonzero price and a unit price in
                    ' column 12, the price is turned into a count; for example, 50 over 20 gives
                    ' 2.5, rounded to Users_Digits. With no unit price, the barcode price fills
                    ' columns 12 and 13.
                    If Is_Scale = True Then
                        If Val(BarCode_Price) = 0 Then
                            If Users_Check(11) = True Then
                                .Item(8, i).Value = Val(.Item(8, i).Value) * Val(BarCode_Kg)
                            Else
                                .Item(8, i).Value = Val(BarCode_Kg)
                                .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                            End If
                        Else
                            If Val(.Item(12, i).Value) = 0 Then
                                .Item(12, i).Value = Val(BarCode_Price)
                                .Item(13, i).Value = Val(BarCode_Price)
                                If Users_Check(11) = False Then
                                    .Item(8, i).Value = 1
                                    .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                                End If
                            Else
                                If Users_Check(11) = True Then
                                    .Item(8, i).Value = Val(.Item(8, i).Value) * Math.Round(Val(BarCode_Price) / Val(.Item(12, i).Value), Users_Digits)
                                Else
                                    .Item(8, i).Value = Math.Round(Val(BarCode_Price) / Val(.Item(12, i).Value), Users_Digits)
                                    .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                                End If
                            End If
                        End If
                    End If
                    ' Totals for the new line are updated through Sum_Qty at its current cell.
                    Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)
                End If
            Else
                ' When no row was found for STable, Beep.Wav from the startup folder plays and the
                ' grid is left unchanged.
                My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", AudioPlayMode.Background)
            End If
            BBarCode.Focus()
        End With
    End Sub

    Private Sub BBarCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BBarCode.TextChanged
        On Error Resume Next
        ' Busy keeps the TextChanged that the rewritten text raises from adding the item itself.
        Static Busy As Boolean
        If Busy Then Exit Sub
        ' With Users_Check(23) set, barcodes are added only on Enter, in BBarCode_KeyDown.
        If Users_Check(23) = True Then Exit Sub
        If BBarCode.Text = "" Then Exit Sub
        Busy = True : BBarCode.Text = Check_Scale_BarCode(BBarCode.Text) : Busy = False
        ' The text is matched against Serial1 or Serial2, with the SSP(1) suffix appended. A miss
        ' exits quietly, so a barcode still being typed can complete.
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Serial1] = '" & Replace(BBarCode.Text, "'", "''") & "' Or [Serial2] = '" & Replace(BBarCode.Text, "'", "''") & "'" & SSP(1), "Stock_A", DS)
        If DS.Tables("Stock_A").Rows.Count = 0 Then Exit Sub
        Add_To_DG1("Stock_A", -1)
        DS.Clear()
        ' Clearing raises TextChanged again, and that call stops at the empty-text check.
        BBarCode.Text = ""
        BBarCode.Focus()
    End Sub

    Private Sub BBarCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BBarCode.KeyDown
        On Error Resume Next
        If e.KeyCode <> Keys.Enter Then Exit Sub
        If BBarCode.Text = "" Then Exit Sub
        ' On Enter, a miss on both serials falls back to Stock_C by Color. A hit there reads
        ' Stock_A by Stock_C's Code, and a miss on both lookups beeps.
        BBarCode.Text = Check_Scale_BarCode(BBarCode.Text)
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Serial1] = '" & Replace(BBarCode.Text, "'", "''") & "' Or [Serial2] = '" & Replace(BBarCode.Text, "'", "''") & "'" & SSP(1), "Stock_A", DS)
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            Add_To_DG1("Stock_A", -1)
        Else
            ' DS is emptied before the Stock_C lookup, so the later Stock_A read starts from no
            ' rows.
            DS.Clear()
            Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & Replace(BBarCode.Text, "'", "''") & "'", "Stock_C", DS)
            If DS.Tables("Stock_C").Rows.Count > 0 Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0)("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                ' Val turns Stock_C's Type into Def. Add_To_DG1 handles 0 and 1 by type, and
                ' treats any other value as a set Def that keeps the scanned text in column 4.
                Add_To_DG1("Stock_A", Val(DS.Tables("Stock_C").Rows(0)("Type").ToString))
            Else
                My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", AudioPlayMode.Background)
            End If
        End If
        DS.Clear()
        BBarCode.Text = ""
        BBarCode.Focus()
    End Sub

    Private Sub BCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BCode.TextChanged
        On Error Resume Next
        ' A typed code is added as soon as it equals a Stock_A code, unless Users_Check(23) calls
        ' for Enter. An incomplete code matches nothing and returns quietly.
        If Users_Check(23) = True Then Exit Sub
        If BCode.Text = "" Then Exit Sub
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(BCode.Text, "'", "''") & "'" & SSP(1), "Stock_A", DS)
        If DS.Tables("Stock_A").Rows.Count = 0 Then Exit Sub
        ' Resetting Is_Scale makes Add_To_DG1 run its merge search and skip any weight or price
        ' scaling.
        Is_Scale = False
        Add_To_DG1("Stock_A", -1)
        DS.Clear()
        BCode.Text = ""
        BCode.Focus()
    End Sub

End Class
