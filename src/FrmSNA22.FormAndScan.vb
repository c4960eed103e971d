' Handles the point-of-sale form's buttons, keys and field edits, and adds scanned or picked items
' to the DG1 grid. Load copies T_NumRec into NumRec and calls Fill_Card; New and Exit may first
' offer to save through S_Save and then test Ok to decide whether to go on. Edits to the totals
' fields rerun SumNumbers only when dano is True, so they stay idle while Fill_Card fills the
' form. Add_To_DG1 takes an item already loaded into DS and either changes the count on a matching
' grid row or writes a new row with price, balance and VAT. Closing is gated by SExit, which
' Sub_Exit sets.
Partial Public Class FrmSNA22
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' NumberToWords turns SolNet, Total and SMoney into eight strings. These are written as
    ''' Text01–Text08 of a single Save row so the report can read them. The account, item, Stock_F_G
    ''' and Save tables are then loaded into DS and passed to Print_Crystal_Over.
    ''' </summary>
    Private Sub CmdPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error Resume Next
        Dim Str1 As String = ""
        Dim Str2 As String = ""
        Dim Str3 As String = ""
        Dim Str4 As String = ""
        Dim Str5 As String = ""
        Dim Str6 As String = ""
        Dim Str7 As String = ""
        Dim Str8 As String = ""

        NumberToWords(SolNet.Text, Total.Text, SMoney.Text, Str1, Str2, Str3, Str4, Str5, Str6, Str7, Str8)

        ' Save is emptied first so the report sees only the row inserted next.
        Call Data_Delete("Save", "")

        Call Data_Insert("Save", "[CodeA], [FDate], [TDate], [SMoney], [AMoney], [SName], [Stock], SGroup , [Text01], [Text02], [Text03], [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10]", "'', '" & Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '', '', '', '', '', '" & Str1 & "', '" & Str2 & "', '" & Str3 & "', '" & Str4 & "', '" & Str5 & "', '" & Str6 & "', '" & Str7 & "', '" & Str8 & "', '', ''")

        ' The account row comes from NCustomer when NumCode is 0 and NCustomer is nonzero,
        ' otherwise from NumCode. For example, NumCode 0 and NCustomer 7 read ACC_A row 7.
        If NumCode = 0 And NCustomer <> 0 Then
            Call Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NCustomer, "ACC_A", DS)
        Else
            Call Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumCode, "ACC_A", DS)
        End If

        Call Read_To_DataSet("SELECT * FROM ACC_B Where [Number] = " & NCustomer, "ACC_B", DS)

        Call Read_To_DataSet("SELECT * FROM Stock_A", "Stock_A", DS)

        Call Read_To_DataSet("SELECT * FROM Stock_F_G Where [Number] = " & NumRec, "Stock_F_G", DS)

        Call Read_To_DataSet("SELECT * FROM [Save]", "Save", DS)

        Call Print_Crystal_Over(Me, DS, 75, True)

        ' DS is cleared after printing so later reads into it start empty.
        DS.Clear()
        BBarCode.Focus()
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Ok is preset True so the card resets when no prompt appears or the answer is No. After
        ' Yes, the value left by S_Save decides.
        Ok = True
        If CmdCash.Enabled And Users_Check(0) Then
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            ' Cancel leaves the current card untouched; the wait cursor has not been set yet.
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub

            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = MsgBoxResult.Yes Then Call S_Save(False)
        End If
        If Ok Then
            ' New_Edit(18) True is what lets ButtonHandler add items from the item buttons.
            New_Edit(18) = True

            ' NumRec 0 makes Fill_Card query Number = 0, which takes its new-card branch when no
            ' such row exists.
            NumRec = 0
            Call Fill_Card(Not Users_Check(24))
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        Call OpenCashdrawer()
    End Sub

    ''' <summary>
    ''' Cancel leaves the form open with SExit unchanged. Yes saves and closes only if Ok stays
    ''' True. No closes without saving. Without the prompt condition, the form closes directly.
    ''' </summary>
    Private Sub Sub_Exit()
        If CmdCash.Enabled And Users_Check(3) Then
            Dim Answer As Integer = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If Answer = MsgBoxResult.Cancel Then
                Exit Sub
            End If

            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If Answer = MsgBoxResult.Yes Then Call S_Save(False)
            Me.Cursor = Cursors.Default

            ' SExit is set before Close because FormClosing runs inside Close and must see it;
            ' otherwise it would call Sub_Exit and prompt again.
            SExit = Ok
            If Ok Then Me.Close()
        Else
            SExit = True
            Me.Close()
        End If
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' Clearing SExit first means a Cancel leaves it False, so a later close by other means
        ' still prompts.
        SExit = False
        Call Sub_Exit()
    End Sub

    ''' <summary>
    ''' Dynamic buttons are told apart by Name and used late-bound through sender. Group buttons
    ''' reload the item panel; item buttons add to the grid only while New_Edit(18) is True.
    ''' </summary>
    Sub ButtonHandler(ByVal sender As Object, ByVal e As EventArgs)
        If sender.Name = "btn_Group" Then
            ' Every button in the panel must carry its normal Color in Tag; the loop restores it
            ' before the clicked one is highlighted.
            For Each DynamicButton As Button In Panel2.Controls
                DynamicButton.BackColor = CType(DynamicButton.Tag, Color)
            Next

            sender.BackColor = Color.Cyan
            Call Read_Items(sender.Text, True)
            GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Item" And New_Edit(18) Then
            For Each DynamicButton As Button In Panel1.Controls
                DynamicButton.BackColor = CType(DynamicButton.Tag, Color)
            Next

            sender.BackColor = Color.Yellow

            ' The item button's TabIndex is used as the Stock_A Number.
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & sender.TabIndex, "Stock_A", DS)
            ' Def -1 makes Add_To_DG1 match an existing row by serial or by code.
            Call Add_To_DG1("Stock_A", -1)
            DS.Clear()
        End If
    End Sub

    Private Sub FrmSNA22_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F10, F9 and F12 focus a button and send Enter to it, so the key acts exactly like a
        ' click, and F10/F9 only while that button is enabled.
        If e.KeyCode = Keys.F10 And CmdDraftSave.Enabled Then
            CmdDraftSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            ' The search starts one column right of the current cell and scans visible columns to
            ' the row's end, then the next row from column 0, down to the last row with no wrap to
            ' the top. For example, from row 2, column 3 it checks row 2 from column 4, then row 3
            ' from column 0. No match leaves the selection unchanged.
            Dim XX As Integer = DG1.CurrentCell.ColumnIndex + 1
            For YY As Integer = DG1.CurrentRow.Index To DG1.RowCount - 1
                For XX = XX To DG1.ColumnCount - 1
                    If DG1.Columns.Item(XX).Visible = False Then
                        Continue For
                    End If
                    Ok = InStr(DG1.Rows.Item(YY).Cells.Item(XX).FormattedValue, SFind) <> 0
                    If Ok Then
                        DG1.CurrentCell = DG1.Rows.Item(YY).Cells.Item(XX)
                        DG1.Focus()
                        Exit Sub
                    End If
                Next
                ' Later rows start from column 0.
                XX = 0
            Next
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    Private Sub FrmSNA22_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dano = False
        ' The caller sets T_NumRec before showing the form; 0 opens a new card.
        NumRec = T_NumRec
        Call Open_Pole()
        Call Read_Money(SMoney, LRMoney, LSolM)
        Call Read_Text(SalesMan, "Stock_F", "SalesMan")
        ' An empty SFind keeps F11 searching inactive until it is set.
        SFind = ""

        Call Auto_Size()
        Call Fill_Card(True)
    End Sub

    Private Sub FrmSNA22_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A close from the window frame arrives with SExit False, so Sub_Exit asks first. The
        ' close is cancelled unless it ends with SExit True.
        If SExit = False Then Call Sub_Exit()

        If SExit Then Call Close_Pole()
        e.Cancel = Not SExit

        ' The second screen is resized only on a real close, when Users_ACC_T_Pole is 1 and more
        ' than one screen exists.
        If SExit And Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then Second_Screen.Set_Size(0)
    End Sub

    Private Sub Audit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        ' The dano check skips recalculation while Fill_Card is loading the card.
        If dano = False Then Exit Sub

        Call SumNumbers(1, False)
        Call SumNumbers(2, False)
    End Sub

    Private Sub TPay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged
        If dano = False Then Exit Sub

        Call SumNumbers(1, False)
        Call SumNumbers(2, False)
    End Sub

    Private Sub Money_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' The three lists are kept aligned by index, so picking an entry in SMoney copies the
        ' matching SolM and RMoney values. This handler has no dano check and also runs during
        ' loading.
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex

        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    Private Sub SolM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        If dano = False Then Exit Sub

        Call SumNumbers(2, False)
    End Sub

    ''' <summary>
    ''' Shared by SolH, SolOther and MVAT. Val treats non-numeric text as 0.
    ''' </summary>
    Private Sub SolH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, SolOther.TextChanged, MVAT.TextChanged
        If dano = False Then Exit Sub

        ' For example, Total 100, SolH 10, SolOther 5 and MVAT 15 give 95 with Audit unchecked and
        ' 110 with it checked.
        If Audit.Checked = False Then
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
        End If

        Call SumNumbers(1, False)
        Call SumNumbers(2, False)
    End Sub

    ''' <summary>
    ''' Adds row 0 of DS.Tables(STable) to DG1. With Def -1 the scanned BBarCode is compared with
    ''' the item's Serial1/Serial2, or its Code is matched. With Def 0 or 1 BBarCode is taken as the
    ''' serial itself; in Users_Check(11) mode, 0 and 1 select Type1 or Type2. An empty table only
    ''' beeps.
    ''' </summary>
    Private Sub Add_To_DG1(ByVal STable As String, ByVal Def As Integer)
        On Error Resume Next

        With DG1
            ' An empty grid gets one row so CurrentRow exists.
            If .RowCount = 0 Then .Rows.Insert(0)

            If DS.Tables(STable).Rows.Count > 0 Then
                .Focus()
                ' i starts at the current row. The Stock_A scan moves it to the last row with a
                ' non-empty code seen before any match, so a new item goes after it.
                i = .CurrentRow.Index
                Ok = False
                ' Only Stock_A items read from a non-scale barcode can merge into an existing row;
                ' scale items and other tables always add a row.
                If STable = "Stock_A" And Is_Scale = False Then
                    For k As Integer = 0 To .RowCount - 1
                        If .Item(2, k).Value <> "" Then i = k
                        ' The conditions are tried in order and the first true one decides. When
                        ' BBarCode equals Serial1 but no row's column 4 equals it, the code match
                        ' below is not tried for that row. It is reached only when the scan
                        ' matches neither serial.
                        If BBarCode.Text = DS.Tables(STable).Rows(0).Item("Serial1").ToString And BBarCode.Text <> "" And Def = -1 Then
                            If .Item(4, k).Value = DS.Tables(STable).Rows(0).Item("Serial1").ToString Then
                                j = k
                                Ok = True
                                Exit For
                            End If
                        ElseIf BBarCode.Text = DS.Tables(STable).Rows(0).Item("Serial2").ToString And BBarCode.Text <> "" And Def = -1 Then
                            If .Item(4, k).Value = DS.Tables(STable).Rows(0).Item("Serial2").ToString Then
                                j = k
                                Ok = True
                                Exit For
                            End If
                        ElseIf BBarCode.Text = .Item(4, k).Value And BBarCode.Text <> "" And Def <> -1 Then
                            j = k
                            Ok = True
                            Exit For
                        ElseIf Def = -1 Then
                            If .Item(2, k).Value = DS.Tables(STable).Rows(0).Item("Code").ToString Then
                                j = k
                                Ok = True
                                Exit For
                            End If
                        End If
                    Next
                End If

                ' The matched row's count goes down by 1 when CheckBox1 is checked and up by 1
                ' otherwise. In Users_Check(11) mode the count is column 8. Otherwise it is column
                ' 7 and column 9 becomes column 7 × column 8; for example, 2→3 with column 8 at 6
                ' gives 18.
                If Ok = True Then
                    If Users_Check(11) Then
                        If CheckBox1.Checked = True Then
                            .Item(8, j).Value = Val(.Item(8, j).Value) - 1
                        Else
                            .Item(8, j).Value = Val(.Item(8, j).Value) + 1
                        End If

                        ' The current cell moves to the matched row so Sum_Qty gets its indices,
                        ' then returns to row i.
                        .CurrentCell = .Rows(j).Cells(8)
                        Call Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)

                        .CurrentCell = .Rows(i).Cells(8)
                        i = j
                    Else
                        If CheckBox1.Checked = True Then
                            .Item(7, j).Value = Val(.Item(7, j).Value) - 1
                        Else
                            .Item(7, j).Value = Val(.Item(7, j).Value) + 1
                        End If

                        .Item(9, j).Value = Math.Round(Val(.Item(7, j).Value) * Val(.Item(8, j).Value), Users_Digits)

                        .CurrentCell = .Rows(j).Cells(7)
                        Call Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)

                        .CurrentCell = .Rows(i).Cells(7)
                        i = j
                    End If
                Else
                    ' Row i is reused when its code is empty; otherwise a new row is inserted
                    ' below it.
                    If .Item(2, i).Value <> "" Then
                        i += 1
                        .Rows.Insert(i)
                    End If

                    If Users_Check(11) Then
                        .CurrentCell = .Rows(i).Cells(8)
                    Else
                        .CurrentCell = .Rows(i).Cells(7)
                    End If

                    ' An existing stock value in column 0 is kept; only an empty one takes
                    ' Users_Stock.
                    If .Item(0, i).Value = "" Then .Item(0, i).Value = Users_Stock
                    .Item(1, i).Value = DS.Tables(STable).Rows(0).Item("SGroup").ToString
                    .Item(2, i).Value = DS.Tables(STable).Rows(0).Item("Code").ToString

                    If STable = "Stock_A" Then
                        .Item(3, i).Value = DS.Tables(STable).Rows(0).Item("NameA").ToString
                        ' A scan matching a serial stores that serial with its type. Def 0 or 1
                        ' stores the scanned text with Type1 or Type2. Otherwise DefType picks
                        ' Serial1/Type1 when it converts to True, or Serial2/Type2.
                        If Users_Check(11) Then
                            If BBarCode.Text = DS.Tables(STable).Rows(0).Item("Serial1").ToString And BBarCode.Text <> "" And Def = -1 Then
                                .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type1").ToString
                                .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial1").ToString
                            ElseIf BBarCode.Text = DS.Tables(STable).Rows(0).Item("Serial2").ToString And BBarCode.Text <> "" And Def = -1 Then
                                .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type2").ToString
                                .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial2").ToString
                            ElseIf BBarCode.Text <> "" And Def = 0 Then
                                .Item(4, i).Value = BBarCode.Text
                                .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type1").ToString
                            ElseIf BBarCode.Text <> "" And Def = 1 Then
                                .Item(4, i).Value = BBarCode.Text
                                .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type2").ToString
                            ElseIf DS.Tables(STable).Rows(0).Item("DefType").ToString Then
                                .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type1").ToString
                                .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial1").ToString
                            Else
                                .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type2").ToString
                                .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial2").ToString
                            End If
                        Else
                            If BBarCode.Text = DS.Tables(STable).Rows(0).Item("Serial1").ToString And BBarCode.Text <> "" And Def = -1 Then
                                .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial1").ToString
                            ElseIf BBarCode.Text = DS.Tables(STable).Rows(0).Item("Serial2").ToString And BBarCode.Text <> "" And Def = -1 Then
                                .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial2").ToString
                            ElseIf BBarCode.Text <> "" And Def <> -1 Then
                                .Item(4, i).Value = BBarCode.Text
                            ElseIf DS.Tables(STable).Rows(0).Item("DefType").ToString Then
                                .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial1").ToString
                            Else
                                .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial2").ToString
                            End If
                            ' Outside mode 11, column 8 is the NumType factor that multiplies the
                            ' count into column 9.
                            .Item(8, i).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                        End If
                    Else
                        .Item(3, i).Value = DS.Tables(STable).Rows(0).Item("Name").ToString
                        .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("BarCode").ToString
                        If Users_Check(11) Then .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type").ToString

                        ' Stock_A is reloaded by this Code, with quotes doubled, so the later
                        ' Stock_A reads refer to the same item.
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, i).Value), "'", "''") & "'", "Stock_A", DS)
                    End If

                    ' The columns shift by one between modes: Mensure/Color go in 6/7 in mode 11
                    ' and in 5/6 otherwise.
                    If Users_Check(11) Then
                        .Item(6, i).Value = DS.Tables(STable).Rows(0).Item("Mensure").ToString
                        .Item(7, i).Value = DS.Tables(STable).Rows(0).Item("Color").ToString
                    Else
                        .Item(5, i).Value = DS.Tables(STable).Rows(0).Item("Mensure").ToString
                        .Item(6, i).Value = DS.Tables(STable).Rows(0).Item("Color").ToString
                    End If

                    .Item(10, i).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString

                    ' A nonzero Users_ACC_T_VAT overrides each item's own VAT.
                    If Users_ACC_T_VAT <> 0 Then
                        .Item(11, i).Value = Users_ACC_T_VAT
                    Else
                        .Item(11, i).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    End If

                    If Users_Check(11) Then
                        ' The price in column 12 uses the row's type in mode 11 and Stock_A Type1
                        ' otherwise. Read_Balance fills column 17 from the matching stock,
                        ' measure, color and type columns.
                        .Item(12, i).Value = Get_UPrice(.Item(2, i).Value, SCode, .Item(9, i).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        .Item(17, i).Value = Read_Balance(.Item(2, i).Value, .Item(0, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value, Pay)
                    Else
                        .Item(12, i).Value = Get_UPrice(.Item(2, i).Value, SCode, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        .Item(17, i).Value = Read_Balance(.Item(2, i).Value, .Item(0, i).Value, .Item(5, i).Value, .Item(6, i).Value, "", Pay)
                    End If

                    .Item(16, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(18, i).Value = DS.Tables("Stock_A").Rows(0).Item("GCode").ToString

                    ' A new row starts at -1 when CheckBox1 is checked, otherwise at 1.
                    If Users_Check(11) Then
                        If CheckBox1.Checked Then
                            .Item(8, i).Value = -1
                        Else
                            .Item(8, i).Value = 1
                        End If
                    Else
                        If CheckBox1.Checked Then
                            .Item(7, i).Value = -1
                        Else
                            .Item(7, i).Value = 1
                        End If

                        .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                    End If

                    ' With no barcode price, the weight BarCode_Kg becomes the count. With a price
                    ' and no unit price, the barcode price fills columns 12 and 13. Otherwise the
                    ' count is the price ÷ unit price; for example, 15 ÷ 6 with Users_Digits 2
                    ' gives 2.5, and mode 11 multiplies that by the ±1 already in column 8.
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
                                .Item(12, i).Value = Val(BarCode_Price)
                                .Item(13, i).Value = Val(BarCode_Price)
                                If Users_Check(11) = False Then
                                    .Item(8, i).Value = 1
                                    .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                                End If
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

                    ' Sum_Qty runs once for the new row at the current cell.
                    Call Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)
                End If
            Else
                ' Beep.Wav is played from the startup folder without blocking when the item table
                ' is empty.
                My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", Microsoft.VisualBasic.AudioPlayMode.Background)
            End If

            ' Focus returns to BBarCode so the next scan can follow at once.
            BBarCode.Focus()
        End With
    End Sub
End Class
