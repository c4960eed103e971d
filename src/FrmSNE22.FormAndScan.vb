' Handles the point-of-sale form's buttons, function keys, load and close, and adds items to the
' DG1 grid. Load copies T_NumRec into NumRec and calls Fill_Card(True). CmdNew and the exit path
' may offer to save through S_Save, whose outcome arrives in the shared Ok flag. The handlers for
' Audit, TPay, SolM and the SolH, MVAT and SolOther boxes recompute totals through SumNumbers only
' while dano is True. Add_To_DG1 takes the first row of a table already read into DS and either
' changes the quantity of a matching grid line or fills a new one; with Users_Check(11) set its
' quantity and price columns move one place right. Closing goes through Sub_Exit unless SExit is
' already True, and the close is cancelled while SExit stays False.
Partial Public Class FrmSNE22
    Inherits System.Windows.Forms.Form

    '============================================================
    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error Resume Next
        Dim BathText01, BathText02, BathText03, BathText04, BathText05, BathText06, BathText07, BathText08 As String
        BathText01 = "" : BathText02 = "" : BathText03 = "" : BathText04 = ""
        BathText05 = "" : BathText06 = "" : BathText07 = "" : BathText08 = ""
        ' NumberToWords fills up to eight text parts from SolNet, Total and SMoney. They are
        ' stored as the only row of the Save table, which the report reads, with single quotes
        ' doubled so the text cannot end the SQL literal.
        NumberToWords(SolNet.Text, Total.Text, SMoney.Text, BathText01, BathText02, BathText03, BathText04, BathText05, BathText06, BathText07, BathText08)
        Data_Delete("Save", "")
        Data_Insert("Save", "[CodeA], [FDate], [TDate], [SMoney], [AMoney], [SName], [Stock], SGroup , [Text01], [Text02], [Text03], [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10]",
                           "'', '" & Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '', '', '', '', '', '" &
                           Replace(BathText01, "'", "''") & "', '" & Replace(BathText02, "'", "''") & "', '" & Replace(BathText03, "'", "''") & "', '" & Replace(BathText04, "'", "''") & "', '" &
                           Replace(BathText05, "'", "''") & "', '" & Replace(BathText06, "'", "''") & "', '" & Replace(BathText07, "'", "''") & "', '" & Replace(BathText08, "'", "''") & "', '', ''")
        ' ACC_A is read by NCustomer only when NumCode is 0 and a customer number is set;
        ' otherwise it is read by NumCode, even when that is 0.
        If NumCode = 0 And NCustomer <> 0 Then
            Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NCustomer, "ACC_A", DS)
        Else
            Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumCode, "ACC_A", DS)
        End If
        Read_To_DataSet("SELECT * FROM ACC_B Where [Number] = " & NCustomer, "ACC_B", DS)
        Read_To_DataSet("SELECT * FROM Stock_A", "Stock_A", DS)
        Read_To_DataSet("SELECT * FROM Stock_F_G Where [Number] = " & NumRec, "Stock_F_G", DS)
        Read_To_DataSet("SELECT * FROM [Save]", "Save", DS)
        ' The report uses all five tables just loaded into DS, and DS is emptied afterwards for
        ' the next reader.
        ClassReportE.Print_Crystal_Over(Me, DS, 175, True)
        DS.Clear()
        BBarCode.Focus()
    End Sub
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Ok is preset True, and only S_Save on a Yes answer can change it before the test below.
        ' A No answer, or no prompt at all, therefore always resets the card.
        Ok = True
        If CmdCash.Enabled And Users_Check(0) Then
            ' The prompt appears only when CmdCash is enabled and user flag 0 is set. T_NumRec,
            ' which Load copies into NumRec, holds the dialog result here, and Cancel leaves the
            ' current sale untouched.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, STitle)
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub
            Cursor = Cursors.WaitCursor
            If T_NumRec = MsgBoxResult.Yes Then S_Save(False)
        End If
        If Ok Then
            New_Edit(18) = True : NumRec = 0
            ' NumRec 0 makes Fill_Card take its new-record branch. With user flag 24 set, MR is
            ' False, so currency, price list and customer carry over from the previous sale.
            Fill_Card(Not Users_Check(24))
        End If
        Cursor = Cursors.Default
    End Sub
    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        OpenCashdrawer()
    End Sub
    ''' <summary>
    ''' SExit records whether the form may close. A Cancel answer returns with SExit unchanged, and
    ''' a save that clears Ok keeps the form open.
    ''' </summary>
    Private Sub Sub_Exit()
        Dim Reply As Integer
        If CmdCash.Enabled And Users_Check(3) Then
            Reply = MsgBox(LMessage(17), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, STitle)
            If Reply = MsgBoxResult.Cancel Then Exit Sub
            Ok = True
            Cursor = Cursors.WaitCursor
            If Reply = MsgBoxResult.Yes Then S_Save(False)
            Cursor = Cursors.Default
            SExit = Ok
            If Ok Then Close()
        Else
            SExit = True
            Close()
        End If
    End Sub
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' SExit is cleared first so a True value left from an earlier attempt cannot skip the
        ' prompt.
        SExit = False
        Sub_Exit()
    End Sub
    ''' <summary>
    ''' Buttons are told apart by Name. Group buttons in Panel2 restore each button's colour from
    ''' its Tag, mark the clicked one cyan and load its items. Item buttons in Panel1 act only while
    ''' New_Edit(18) is True and look up Stock_A by the number held in TabIndex.
    ''' </summary>
    Public Sub ButtonHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.Name = "btn_Group" Then
            Dim C As Button
            For Each C In Panel2.Controls
                C.BackColor = CType(C.Tag, Color)
            Next
            sender.BackColor = Color.Cyan
            Read_Items(sender.Text, True)
            GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Item" And New_Edit(18) Then
            Dim C As Button
            For Each C In Panel1.Controls
                C.BackColor = CType(C.Tag, Color)
            Next
            sender.BackColor = Color.Yellow
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & sender.TabIndex, "Stock_A", DS)
            ' Def -1 lets Add_To_DG1 match the item against existing lines by serial or code.
            Add_To_DG1("Stock_A", -1)
            DS.Clear()
        End If
    End Sub
    Private Sub FrmSNE22_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim i, j, Lop1, Lop2 As Integer
        ' F10 and F9 act only when their buttons are enabled, while F12 always triggers Exit, each
        ' by focusing the button and sending Enter.
        If e.KeyCode = Keys.F10 And CmdDraftSave.Enabled Then
            CmdDraftSave.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            CmdNew.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            ' F11 searches for SFind from the cell right of the current one, across visible
            ' columns and then down the rows. i drops to 0 after the first row, so later rows are
            ' searched from column 0; a search that reaches the last row without a hit does
            ' nothing.
            i = DG1.CurrentCell.ColumnIndex + 1 : j = DG1.CurrentRow.Index
            For Lop1 = j To DG1.RowCount - 1
                For Lop2 = i To DG1.ColumnCount - 1
                    If DG1.Columns(Lop2).Visible = False Then Continue For
                    Ok = InStr(DG1.Rows(Lop1).Cells(Lop2).FormattedValue, SFind) <> 0
                    If Ok Then
                        DG1.CurrentCell = DG1.Rows(Lop1).Cells(Lop2) : DG1.Focus() : Exit Sub
                    End If
                Next Lop2
                i = 0
            Next Lop1
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus() : SendKeys.Send("{Enter}")
        End If
    End Sub
    Private Sub FrmSNE22_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' dano stays False so filling the money lists and text boxes during load triggers no
        ' recalculation before Fill_Card finishes.
        dano = False : NumRec = T_NumRec
        Open_Pole()
        Read_Money(SMoney, LRMoney, LSolM)
        Read_Text(SalesMan, "Stock_F", "SalesMan") : SFind = ""
        Auto_Size()
        Fill_Card(True)
    End Sub
    Private Sub FrmSNE22_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A close not started by Sub_Exit, such as the window's close box, is sent through the
        ' save prompt first.
        If SExit = False Then Sub_Exit()
        If SExit = True Then Close_Pole()
        ' The form stays open whenever SExit is still False, for example after Cancel or a failed
        ' save.
        e.Cancel = Not SExit
        If SExit And Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then Second_Screen.Set_Size(0)
    End Sub
    Private Sub Audit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        If dano = False Then Exit Sub
        SumNumbers(1, False) : SumNumbers(2, False)
    End Sub
    Private Sub TPay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged
        If dano = False Then Exit Sub
        SumNumbers(1, False) : SumNumbers(2, False)
    End Sub
    Private Sub Money_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' The three money lists are kept on one index. Setting SolM.Text raises SolM_TextChanged,
        ' which recalculates once dano is True.
        LRMoney.SelectedIndex = SMoney.SelectedIndex : LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text : RMoney.Text = LRMoney.Text
    End Sub
    Private Sub SolM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        If dano = False Then Exit Sub
        SumNumbers(2, False)
    End Sub
    '====================================================
    Private Sub SolH_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, MVAT.TextChanged, SolOther.TextChanged
        If dano = False Then Exit Sub
        If Audit.Checked = False Then
            ' Without Audit, Total 100, SolH 10 and SolOther 5 give 95. With Audit and MVAT 15 the
            ' result is 110. Val turns non-numeric text into 0.
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
        End If
        SumNumbers(1, False) : SumNumbers(2, False)
    End Sub
    '======================================================================================================
    Private Sub Add_To_DG1(ByVal STable As String, ByVal Def As Integer)
        On Error Resume Next
        Dim Lop As Integer
        With DG1
            ' An empty grid gets one row so CurrentRow is never Nothing below.
            If .RowCount = 0 Then .Rows.Insert(0)
            If DS.Tables(STable).Rows.Count > 0 Then
                ' i is a form field starting at the current row, and Ok is the shared flag reused
                ' here to mean a matching line was found.
                .Focus() : i = .CurrentRow.Index : Ok = False
                ' Scale barcodes skip matching, so each weighed scan gets its own line.
                If STable = "Stock_A" And Is_Scale = False Then
                    For Lop = 0 To .RowCount - 1
                        ' i tracks the last line with a code reached so far, which is where a new
                        ' line is inserted if nothing matches.
                        If .Item(2, Lop).Value <> "" Then i = Lop
                        If BBarCode.Text = DS.Tables(STable).Rows(0).Item("Serial1").ToString And BBarCode.Text <> "" And Def = -1 Then
                            If .Item(4, Lop).Value = DS.Tables(STable).Rows(0).Item("Serial1").ToString Then Me.j = Lop : Ok = True : Exit For
                        ElseIf BBarCode.Text = DS.Tables(STable).Rows(0).Item("Serial2").ToString And BBarCode.Text <> "" And Def = -1 Then
                            If .Item(4, Lop).Value = DS.Tables(STable).Rows(0).Item("Serial2").ToString Then Me.j = Lop : Ok = True : Exit For
                        Else
                            ' When neither serial matches, Def other than -1 compares BBarCode
                            ' with column 4, while Def -1 falls back to comparing the item code in
                            ' column 2.
                            If BBarCode.Text = .Item(4, Lop).Value And BBarCode.Text <> "" And Def <> -1 Then
                                Me.j = Lop : Ok = True : Exit For
                            ElseIf Def = -1 Then
                                If .Item(2, Lop).Value = DS.Tables(STable).Rows(0).Item("Code").ToString Then
                                    Me.j = Lop : Ok = True : Exit For
                                End If
                            End If
                        End If
                    Next Lop
                End If
                '===================================================================================
                If Ok Then
                    ' Under flag 11 the quantity sits in column 8, otherwise in column 7 with the
                    ' line total in column 9. CheckBox1 makes each scan subtract 1 instead of
                    ' adding it.
                    If Users_Check(11) Then
                        If CheckBox1.Checked Then
                            .Item(8, Me.j).Value = Val(.Item(8, Me.j).Value) - 1
                        Else
                            .Item(8, Me.j).Value = Val(.Item(8, Me.j).Value) + 1
                        End If
                        ' Sum_Qty runs on the changed line, then the current cell moves back to
                        ' row i and i takes the matched row.
                        .CurrentCell = .Rows(Me.j).Cells(8) : Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)
                        .CurrentCell = .Rows(i).Cells(8) : i = Me.j
                    Else
                        If CheckBox1.Checked Then
                            .Item(7, Me.j).Value = Val(.Item(7, Me.j).Value) - 1
                        Else
                            .Item(7, Me.j).Value = Val(.Item(7, Me.j).Value) + 1
                        End If
                        ' A quantity of 2 at 3.5 gives a line total of 7, rounded to Users_Digits.
                        .Item(9, Me.j).Value = Math.Round(Val(.Item(7, Me.j).Value) * Val(.Item(8, Me.j).Value), Users_Digits)
                        .CurrentCell = .Rows(Me.j).Cells(7) : Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)
                        .CurrentCell = .Rows(i).Cells(7) : i = Me.j
                    End If
                Else
                    ' A row that already holds a code is kept and the item goes into a new row
                    ' after it; an empty row i is reused.
                    If .Item(2, i).Value <> "" Then i = i + 1 : .Rows.Insert(i)
                    If Users_Check(11) Then .CurrentCell = .Rows(i).Cells(8) Else .CurrentCell = .Rows(i).Cells(7)
                    If .Item(0, i).Value = "" Then .Item(0, i).Value = Users_Stock
                    .Item(1, i).Value = DS.Tables(STable).Rows(0).Item("SGroup").ToString
                    .Item(2, i).Value = DS.Tables(STable).Rows(0).Item("Code").ToString
                    If STable = "Stock_A" Then
                        .Item(3, i).Value = DS.Tables(STable).Rows(0).Item("NameA").ToString
                        If Users_Check(11) Then
                            If BBarCode.Text = DS.Tables(STable).Rows(0).Item("Serial1").ToString And BBarCode.Text <> "" And Def = -1 Then
                                .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type1").ToString : .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial1").ToString
                            ElseIf BBarCode.Text = DS.Tables(STable).Rows(0).Item("Serial2").ToString And BBarCode.Text <> "" And Def = -1 Then
                                .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type2").ToString : .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial2").ToString
                            ElseIf BBarCode.Text <> "" And Def = 0 Then
                                .Item(4, i).Value = BBarCode.Text : .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type1").ToString
                            ElseIf BBarCode.Text <> "" And Def = 1 Then
                                .Item(4, i).Value = BBarCode.Text : .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type2").ToString
                            Else
                                ' DefType is read as text and coerced to Boolean; True picks
                                ' Serial1 and Type1, False picks Serial2 and Type2.
                                If DS.Tables(STable).Rows(0).Item("DefType").ToString Then
                                    .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type1").ToString : .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial1").ToString
                                Else
                                    .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type2").ToString : .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial2").ToString
                                End If
                            End If
                        Else
                            If BBarCode.Text = DS.Tables(STable).Rows(0).Item("Serial1").ToString And BBarCode.Text <> "" And Def = -1 Then
                                .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial1").ToString
                            ElseIf BBarCode.Text = DS.Tables(STable).Rows(0).Item("Serial2").ToString And BBarCode.Text <> "" And Def = -1 Then
                                .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial2").ToString
                            ElseIf BBarCode.Text <> "" And Def <> -1 Then
                                .Item(4, i).Value = BBarCode.Text
                            Else
                                If DS.Tables(STable).Rows(0).Item("DefType").ToString Then
                                    .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial1").ToString
                                Else
                                    .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial2").ToString
                                End If
                            End If
                            .Item(8, i).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                        End If
                    Else
                        .Item(3, i).Value = DS.Tables(STable).Rows(0).Item("Name").ToString
                        .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("BarCode").ToString
                        If Users_Check(11) Then .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type").ToString
                        ' Stock_A is re-read by the line's code so the columns taken from Stock_A
                        ' below come from the item itself.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, i).Value, "'", "''") & "'", "Stock_A", Me.DS)
                    End If
                    If Users_Check(11) Then
                        .Item(6, i).Value = DS.Tables(STable).Rows(0).Item("Mensure").ToString
                        .Item(7, i).Value = DS.Tables(STable).Rows(0).Item("Color").ToString
                    Else
                        .Item(5, i).Value = DS.Tables(STable).Rows(0).Item("Mensure").ToString
                        .Item(6, i).Value = DS.Tables(STable).Rows(0).Item("Color").ToString
                    End If
                    .Item(10, i).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    ' A nonzero user-wide VAT rate overrides the item's own VAT.
                    If Users_ACC_T_VAT <> 0 Then .Item(11, i).Value = Users_ACC_T_VAT Else .Item(11, i).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    '====================================================================================================================
                    If Users_Check(11) Then
                        .Item(12, i).Value = Get_UPrice(.Item(2, i).Value, SCode, .Item(9, i).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        .Item(17, i).Value = Read_Balance(.Item(2, i).Value, .Item(0, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value, Pay)
                    Else
                        .Item(12, i).Value = Get_UPrice(.Item(2, i).Value, SCode, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        .Item(17, i).Value = Read_Balance(.Item(2, i).Value, .Item(0, i).Value, .Item(5, i).Value, .Item(6, i).Value, "", Pay)
                    End If
                    .Item(16, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(18, i).Value = DS.Tables("Stock_A").Rows(0).Item("GCode").ToString
                    If Users_Check(11) Then
                        ' A new line starts at quantity 1, or -1 while CheckBox1 is checked.
                        If CheckBox1.Checked Then .Item(8, i).Value = -1 Else .Item(8, i).Value = 1
                    Else
                        If CheckBox1.Checked Then .Item(7, i).Value = -1 Else .Item(7, i).Value = 1
                        .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                    End If
                    ' For scale barcodes with no price part, BarCode_Kg sets the quantity, and
                    ' under flag 11 multiplies it. Otherwise the price part becomes the unit price
                    ' if column 12 is 0; if not, the quantity is price over unit price, so 12.50
                    ' over 5 gives 2.5.
                    If Is_Scale Then
                        If Val(BarCode_Price) = 0 Then
                            If Users_Check(11) Then
                                .Item(8, i).Value = Val(.Item(8, i).Value) * Val(BarCode_Kg)
                            Else
                                .Item(8, i).Value = Val(BarCode_Kg)
                                .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                            End If
                        Else
                            If Val(.Item(12, i).Value) = 0 Then
                                .Item(12, i).Value = Val(BarCode_Price) : .Item(13, i).Value = Val(BarCode_Price)
                                If Users_Check(11) = False Then .Item(8, i).Value = 1 : .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                            Else
                                If Users_Check(11) Then
                                    .Item(8, i).Value = Val(.Item(8, i).Value) * Math.Round(Val(BarCode_Price) / Val(.Item(12, i).Value), Users_Digits)
                                Else
                                    .Item(8, i).Value = Math.Round(Val(BarCode_Price) / Val(.Item(12, i).Value), Users_Digits)
                                    .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                                End If
                            End If
                        End If
                    End If
                    Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)
                End If
            Else
                ' The beep signals that the lookup returned no row, and the grid is left
                ' unchanged.
                My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", AudioPlayMode.Background)
            End If
        End With
        BBarCode.Focus()
    End Sub
End Class
