' Runs the sale form's lifetime, its toolbar commands and the scanning of items into DG1. Load
' reads setup values and fills the card. While dano is False, every change handler skips the
' SumNumbers totals. The scan handlers query Stock_A (or Stock_C, then Stock_A) into the shared
' dataset DS and call Add_To_DG1. Add_To_DG1 either changes the quantity on a matching line or
' fills a new line with price, balance and scale-barcode adjustments, then calls Sum_Qty. Closing
' always passes through Sub_Exit, which may save with S_Save and sets SExit; FormClosing cancels
' the close while SExit is False.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports SALES.ClassReportE

Partial Public Class FrmSNE21
    Inherits System.Windows.Forms.Form

    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error Resume Next
        Dim Parag01 As String = ""
        Dim Parag02 As String = ""
        Dim Parag03 As String = ""
        Dim Parag04 As String = ""
        Dim Parag05 As String = ""
        Dim Parag06 As String = ""
        Dim Parag07 As String = ""
        Dim Parag08 As String = ""

        ' Parag01 to Parag08 are passed in empty and then written into the Save row, so
        ' NumberToWords is what fills them from the totals.
        Call NumberToWords(SolNet.Text, Total.Text, SMoney.Text, Parag01, Parag02, Parag03, Parag04, Parag05, Parag06, Parag07, Parag08)
        ' Emptying Save first means the SELECT on [Save] below returns only this one row: today's
        ' date as both FDate and TDate, the eight texts in Text01–Text08, and empty strings
        ' elsewhere.
        Data_Delete("Save", "")
        Data_Insert("Save", "[CodeA], [FDate], [TDate], [SMoney], [AMoney], [SName], [Stock], SGroup , " & _
                    "[Text01], [Text02], [Text03], [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10]", _
                    "'', '" & Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '', '', '', '', '', '" & Replace(Parag01, "'", "''") & "', '" & _
                    Replace(Parag02, "'", "''") & "', '" & Replace(Parag03, "'", "''") & "', '" & Replace(Parag04, "'", "''") & "', '" & _
                    Replace(Parag05, "'", "''") & "', '" & Replace(Parag06, "'", "''") & "', '" & _
                    Replace(Parag07, "'", "''") & "', '" & Replace(Parag08, "'", "''") & "', '', ''")

        ' When no account number is set (NumCode = 0), the customer number NCustomer picks the
        ' ACC_A row instead. ACC_B is always read by NCustomer.
        If NumCode = 0 And NCustomer <> 0 Then
            Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NCustomer, "ACC_A", DS)
        Else
            Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumCode, "ACC_A", DS)
        End If
        Read_To_DataSet("SELECT * FROM ACC_B Where [Number] = " & NCustomer, "ACC_B", DS)
        Read_To_DataSet("SELECT * FROM Stock_A", "Stock_A", DS)
        Read_To_DataSet("SELECT * FROM Stock_F_G Where [Number] = " & NumRec, "Stock_F_G", DS)
        Read_To_DataSet("SELECT * FROM [Save]", "Save", DS)
        ' All five tables share DS for report 175, and DS is cleared afterwards so later scans
        ' start empty.
        Print_Crystal_Over(Me, DS, 175, True)
        DS.Clear()

        BBarCode.Focus()
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Ok is tested only after S_Save may have run, so its value after the save decides whether
        ' the card is reset.
        Ok = True
        If CmdCash.Enabled And Users_Check(0) = True Then
            ' OkCancel (1) plus AbortRetryIgnore (2) gives style value 3, which is YesNoCancel.
            ' Yes saves first, No drops the changes, and Cancel keeps the card. The answer goes
            ' into the shared T_NumRec.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question, STitle)
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub
            Cursor = Cursors.WaitCursor
            If T_NumRec = MsgBoxResult.Yes Then Call S_Save(False)
        End If
        If Ok = True Then
            New_Edit(18) = True
            NumRec = 0
            ' A new card calls Fill_Card with Not Users_Check(24), while Load always passes True.
            Call Fill_Card(Not Users_Check(24))
        End If
        Cursor = Cursors.Default
    End Sub

    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        Call OpenCashdrawer()
    End Sub

    Private Sub Sub_Exit()
        ' The save prompt appears only when CmdCash is enabled and Users_Check(3) is set;
        ' otherwise the form closes at once.
        If CmdCash.Enabled And Users_Check(3) = True Then
            ' The style sum is again 1 + 2 = 3 (Yes/No/Cancel). Cancel returns with SExit
            ' unchanged, so the close is refused.
            Dim iExcute As Integer = MsgBox(LMessage(17), MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question, STitle)
            If iExcute = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            Ok = True

            Cursor = Cursors.WaitCursor
            If iExcute = MsgBoxResult.Yes Then Call S_Save(False)

            Cursor = Cursors.Default
            ' SExit takes the save result, so the FormClosing raised by Me.Close sees True and
            ' does not prompt a second time.
            SExit = Ok
            If Ok = True Then Me.Close()
        Else
            SExit = True
            Me.Close()
        End If
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' SExit is set False before Sub_Exit so that a Cancel answer leaves it False and
        ' FormClosing refuses the close.
        SExit = False
        Sub_Exit()
    End Sub

    Private Sub FrmSNE21_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F10, F9 and F12 press their buttons by focusing them and sending Enter, and only while
        ' the button is enabled.
        If e.KeyCode = Keys.F10 And CmdDraftSave.Enabled = True Then
            CmdDraftSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F11 And Not SFind = "" Then
            ' The search starts one column right of the current cell. Each later row is searched
            ' from column 0, through visible columns only, using InStr on the shown text. For
            ' example, from row 2 column 3 it checks row 2 columns 4 and up, then row 3 from
            ' column 0. It stops at the last row without wrapping round.
            Dim II As Integer = DG1.CurrentCell.ColumnIndex + 1
            For JB As Integer = DG1.CurrentRow.Index To DG1.RowCount - 1
                For IB As Integer = II To DG1.ColumnCount - 1
                    If DG1.Columns(IB).Visible Then
                        Ok = InStr(DG1.Rows(JB).Cells(IB). _
                         FormattedValue, SFind) <> 0
                        If Ok Then
                            DG1.CurrentCell = DG1.Rows(JB).Cells(IB)
                            DG1.Focus()
                            Exit Sub
                        End If
                    End If
                Next IB
                II = 0
            Next JB
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    Private Sub FrmSNE21_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' dano is False during loading, and every change handler exits while it is False, so
        ' filling the fields triggers no recalculation.
        dano = False
        NumRec = T_NumRec
        Call Open_Pole()
        Call Read_Money(SMoney, LRMoney, LSolM)
        Call Read_Text(SalesMan, "Stock_F", "SalesMan")
        SFind = ""
        Call Auto_Size()
        Call Fill_Card(True)
    End Sub

    Private Sub FrmSNE21_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' When SExit is still False, the prompt runs here. The close is cancelled unless SExit has
        ' become True, and the pole is closed only on a real exit.
        If SExit = False Then Call Sub_Exit()
        If SExit = True Then Call Close_Pole()
        e.Cancel = Not SExit
        ' The second screen is resized only when Users_ACC_T_Pole is 1 and more than one screen is
        ' attached.
        If SExit = True And Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then Second_Screen.Set_Size(0)
    End Sub

    Private Sub Audit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        If dano = False Then Exit Sub
        ' Both totals are recomputed, 1 first and then 2, whenever the Audit box changes after
        ' loading.
        Call SumNumbers(1, False)
        Call SumNumbers(2, False)
    End Sub

    Private Sub TPay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged
        If dano = False Then Exit Sub
        Call SumNumbers(1, False)
        Call SumNumbers(2, False)
    End Sub

    Private Sub Money_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' LRMoney and LSolM are lists kept in step with SMoney by index. Picking currency 2 copies
        ' the third entry of each into RMoney and SolM, and the SolM change then recomputes total
        ' 2 through SolM_TextChanged.
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    Private Sub SolM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        If dano = False Then Exit Sub
        Call SumNumbers(2, False)
    End Sub

    Private Sub SolH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolOther.TextChanged, SolH.TextChanged, MVAT.TextChanged
        If dano = False Then Exit Sub
        If Audit.Checked = False Then
            ' Val reads the leading number and gives 0 for text that is not a number. For example,
            ' with Total 100, SolH 10, SolOther 5 and MVAT 14, SolNet is 95 when Audit is
            ' unchecked and 109 when it is checked, rounded to Users_Digits places.
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
        End If
        Call SumNumbers(1, False)
        Call SumNumbers(2, False)
    End Sub

    ''' <summary>
    ''' Works from row 0 of DS.Tables(STable), which is either Stock_A or Stock_G. Def is -1 for a
    ''' direct lookup; 0 or 1 come from a Stock_C Type and force Type1 or Type2 with the raw
    ''' barcode. Beeps when the table has no row.
    ''' </summary>
    Private Sub Add_To_DG1(ByVal STable As String, ByVal Def As Integer)
        On Error Resume Next
        With DG1
            If .RowCount = 0 Then
                ' An empty grid gets one row, so CurrentRow and the insert position i below exist.
                .Rows.Insert(0)
            End If
            If DS.Tables(STable).Rows.Count > 0 Then
                .Focus()
                ' i starts at the current row, and the loop moves it to the last row with a code
                ' in column 2 that it reaches before any match, so new lines go after the filled
                ' lines.
                i = .CurrentRow.Index
                Ok = False
                ' Only non-scale Stock_A scans merge. A barcode equal to Serial1 or Serial2
                ' matches a line with that serial in column 4. A Def of 0 or 1 matches column 4
                ' against the barcode. A Def of -1 with no serial match falls back to comparing
                ' column 2 with the code.
                If STable = "Stock_A" And Is_Scale = False Then
                    For R As Integer = 0 To .RowCount - 1
                        If .Item(2, R).Value <> "" Then
                            i = R
                        End If
                        If BBarCode.Text = DS.Tables(STable).Rows(0).Item("Serial1").ToString And Not BBarCode.Text = "" And Def = -1 Then
                            If .Item(4, R).Value = DS.Tables(STable).Rows(0).Item("Serial1").ToString Then
                                j = R
                                Ok = True
                                Exit For
                            End If
                        ElseIf BBarCode.Text = DS.Tables(STable).Rows(0).Item("Serial2").ToString And Not BBarCode.Text = "" And Def = -1 Then
                            If .Item(4, R).Value = DS.Tables(STable).Rows(0).Item("Serial2").ToString Then
                                j = R
                                Ok = True
                                Exit For
                            End If
                        Else
                            If BBarCode.Text = .Item(4, R).Value And Not BBarCode.Text = "" And Not Def = -1 Then
                                j = R
                                Ok = True
                                Exit For
                            Else
                                If Def = -1 Then
                                    If .Item(2, R).Value = DS.Tables(STable).Rows(0).Item("Code").ToString Then
                                        j = R
                                        Ok = True
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next R
                End If

                If Ok = True Then
                    ' When Users_Check(11) is set, the count is in column 8. Otherwise it is in
                    ' column 7, and column 9 is column 7 times column 8: for example 2 becomes 3
                    ' and, with column 8 at 3.5, column 9 becomes 10.5. CheckBox1 makes each scan
                    ' subtract 1 instead of adding 1.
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
                    ' The current cell is moved to the merged line so that Sum_Qty gets that
                    ' line's indices, and is then restored to row i.
                    .CurrentCell = .Rows(j).Cells(2)
                    Call Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)
                    .CurrentCell = .Rows(i).Cells(2)
                    i = j
                Else
                    ' If row i already holds a code, a new row is inserted below it; a blank row i
                    ' is reused.
                    If .Item(2, i).Value <> "" Then
                        i += 1
                        .Rows.Insert(i)
                    End If
                    .CurrentCell = .Rows(i).Cells(2)
                    ' The store is filled only when empty, but the group and code are always
                    ' overwritten from the stock row.
                    If .Item(0, i).Value = "" Then .Item(0, i).Value = Users_Stock
                    .Item(1, i).Value = DS.Tables(STable).Rows(0).Item("SGroup").ToString
                    .Item(2, i).Value = DS.Tables(STable).Rows(0).Item("Code").ToString
                    If STable = "Stock_A" Then
                        .Item(3, i).Value = DS.Tables(STable).Rows(0).Item("NameA").ToString
                        If Users_Check(11) = True Then
                            ' Serial1 gives Type1 and Serial2 gives Type2. A Def of 0 or 1 stores
                            ' the raw barcode with Type1 or Type2. Otherwise the DefType flag
                            ' picks the pair: True gives Type1 with Serial1, and any other value
                            ' gives Type2 with Serial2.
                            If BBarCode.Text = DS.Tables(STable).Rows(0).Item("Serial1").ToString And Not BBarCode.Text = "" And Def = -1 Then
                                .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type1").ToString
                                .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial1").ToString
                            ElseIf BBarCode.Text = DS.Tables(STable).Rows(0).Item("Serial2").ToString And Not BBarCode.Text = "" And Def = -1 Then
                                .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type2").ToString
                                .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial2").ToString
                            Else
                                If Not BBarCode.Text = "" And Def = 0 Then
                                    .Item(4, i).Value = BBarCode.Text
                                    .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type1").ToString
                                ElseIf Not BBarCode.Text = "" And Def = 1 Then
                                    .Item(4, i).Value = BBarCode.Text
                                    .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type2").ToString
                                Else
                                    If DS.Tables(STable).Rows(0).Item("DefType").ToString = True Then
                                        .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type1").ToString
                                        .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial1").ToString
                                    Else
                                        .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type2").ToString
                                        .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial2").ToString
                                    End If
                                End If
                            End If
                        Else
                            If BBarCode.Text = DS.Tables(STable).Rows(0).Item("Serial1").ToString And Not BBarCode.Text = "" And Def = -1 Then
                                .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial1").ToString
                            ElseIf BBarCode.Text = DS.Tables(STable).Rows(0).Item("Serial2").ToString And Not BBarCode.Text = "" And Def = -1 Then
                                .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial2").ToString
                            Else
                                If Not BBarCode.Text = "" And Not Def = -1 Then
                                    .Item(4, i).Value = BBarCode.Text
                                Else
                                    If DS.Tables(STable).Rows(0).Item("DefType").ToString = True Then
                                        .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial1").ToString
                                    Else
                                        .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("Serial2").ToString
                                    End If
                                End If
                            End If
                            ' Without Users_Check(11) there is no type column, and column 8 takes
                            ' NumType instead.
                            .Item(8, i).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                        End If
                    Else
                        .Item(3, i).Value = DS.Tables(STable).Rows(0).Item("Name").ToString
                        .Item(4, i).Value = DS.Tables(STable).Rows(0).Item("BarCode").ToString
                        If Users_Check(11) = True Then
                            .Item(9, i).Value = DS.Tables(STable).Rows(0).Item("Type").ToString
                        End If
                        ' After the Stock_G columns are copied, Stock_A is read by code into DS,
                        ' so the NH, VAT, NameE and GCode lines below find a Stock_A row.
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, i).Value), "'", "''") & "'", "Stock_A", DS)
                    End If

                    If Users_Check(11) = True Then
                        ' Mensure and Color come from STable. Users_Check(11) shifts them one
                        ' column right, into 6 and 7.
                        .Item(6, i).Value = DS.Tables(STable).Rows(0).Item("Mensure").ToString
                        .Item(7, i).Value = DS.Tables(STable).Rows(0).Item("Color").ToString
                    Else
                        .Item(5, i).Value = DS.Tables(STable).Rows(0).Item("Mensure").ToString
                        .Item(6, i).Value = DS.Tables(STable).Rows(0).Item("Color").ToString
                    End If
                    .Item(10, i).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    ' A non-zero Users_ACC_T_VAT replaces each item's own VAT rate.
                    If Users_ACC_T_VAT <> 0 Then
                        .Item(11, i).Value = Users_ACC_T_VAT
                    Else
                        .Item(11, i).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    End If
                    If Users_Check(11) = True Then
                        ' The price type is column 9 when Users_Check(11) is set, and otherwise
                        ' the item's Type1. Read_Balance gets the store, measure and colour
                        ' columns, whose positions shift the same way.
                        .Item(12, i).Value = Get_UPrice(.Item(2, i).Value, SCode, .Item(9, i).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        .Item(17, i).Value = Read_Balance(.Item(2, i).Value, .Item(0, i).Value, .Item(6, i).Value, _
                                                          .Item(7, i).Value, .Item(9, i).Value, Pay)
                    Else
                        .Item(12, i).Value = Get_UPrice(.Item(2, i).Value, SCode, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, _
                                                        TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        .Item(17, i).Value = Read_Balance(.Item(2, i).Value, .Item(0, i).Value, .Item(5, i).Value, _
                                                          .Item(6, i).Value, "", Pay)
                    End If
                    .Item(16, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(18, i).Value = DS.Tables("Stock_A").Rows(0).Item("GCode").ToString
                    ' A new line starts at 1, or at -1 when CheckBox1 is checked.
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

                    If Is_Scale = True Then
                        ' A scale code with price 0 sets the quantity from BarCode_Kg. With a
                        ' price and an item unit price of 0, the barcode price becomes the unit
                        ' price in columns 12 and 13. Otherwise the quantity is price ÷ unit
                        ' price: 7.50 ÷ 2.50 puts 3 in column 8, and column 9 becomes 1 × 3 = 3.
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
                                If Not Users_Check(11) = True Then
                                    .Item(8, i).Value = 1
                                    .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                                End If
                            Else
                                If Users_Check(11) = True Then
                                    ' With Users_Check(11), the ratio multiplies the ±1 already in
                                    ' column 8, so a return scan gives -3 rather than 3.
                                    .Item(8, i).Value = Val(.Item(8, i).Value) * Math.Round(Val(BarCode_Price) / Val(.Item(12, i).Value), Users_Digits)
                                Else
                                    .Item(8, i).Value = Math.Round(Val(BarCode_Price) / Val(.Item(12, i).Value), Users_Digits)
                                    .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                                End If
                            End If
                        End If
                    End If
                    ' The current cell is on the new line here, so Sum_Qty works on row i.
                    Call Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)
                End If
            Else
                ' The sound file is looked up next to the executable and played without blocking.
                My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", AudioPlayMode.Background)
            End If
            BBarCode.Focus()
        End With
    End Sub

    Private Sub BBarCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BBarCode.TextChanged
        On Error Resume Next
        ' Busy keeps the TextChanged that the rewritten text raises from adding the item itself.
        Static Busy As Boolean
        If Busy Then Exit Sub
        If Users_Check(23) = False And Not BBarCode.Text = "" Then
            ' The text is rewritten by Check_Scale_BarCode before the query, and the lookup uses
            ' the rewritten value.
            Busy = True : BBarCode.Text = Check_Scale_BarCode(BBarCode.Text) : Busy = False
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Serial1] = '" & _
                                 Replace(BBarCode.Text, "'", "''") & "' Or [Serial2] = '" & Replace(BBarCode.Text, "'", "''") & "'" & SSP(1), "Stock_A", DS)
            ' When nothing matches, the partial text stays with no beep, so each further typed
            ' character retries the lookup.
            If DS.Tables("Stock_A").Rows.Count = 0 Then Exit Sub
            Call Add_To_DG1("Stock_A", -1)
            DS.Clear()
            BBarCode.Text = ""
            BBarCode.Focus()
        End If
    End Sub

    Private Sub BBarCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BBarCode.KeyDown
        On Error Resume Next
        ' Enter also tries the Stock_C fallback, which TextChanged does not.
        If e.KeyCode = Keys.Enter And Not BBarCode.Text = "" Then
            BBarCode.Text = Check_Scale_BarCode(BBarCode.Text)
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Serial1] = '" & _
                                 Replace(BBarCode.Text, "'", "''") & "' Or [Serial2] = '" & Replace(BBarCode.Text, "'", "''") & "'" & SSP(1), "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Call Add_To_DG1("Stock_A", -1)
            Else
                ' DS is cleared before the Stock_C query so that the empty Stock_A result does not
                ' stay alongside it.
                DS.Clear()
                Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & _
                                     Replace(BBarCode.Text, "'", "''") & "'", "Stock_C", DS)
                If DS.Tables("Stock_C").Rows.Count > 0 Then
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & _
                                         Replace(DS.Tables("Stock_C").Rows(0).Item("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                    ' Val turns the Stock_C Type into Def, so 0 or 1 picks the Type1 or Type2
                    ' branch in Add_To_DG1.
                    Call Add_To_DG1("Stock_A", Val(DS.Tables("Stock_C").Rows(0).Item("Type").ToString))
                Else
                    My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", AudioPlayMode.Background)
                End If
            End If
            ' DS and the field are cleared on every branch, including the beep, so the next scan
            ' starts fresh.
            DS.Clear()
            BBarCode.Text = ""
            BBarCode.Focus()
        End If
    End Sub

    Private Sub BCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BCode.TextChanged
        On Error Resume Next
        ' Only runs when Users_Check(23) is False. A code with no match leaves the text in place
        ' so more characters can complete it.
        If Users_Check(23) = False And Not BCode.Text = "" Then
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & _
                                 Replace(BCode.Text, "'", "''") & "'" & SSP(1), "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count = 0 Then Exit Sub
            Is_Scale = False
            Call Add_To_DG1("Stock_A", -1)
            DS.Clear()
            BCode.Text = ""
            BCode.Focus()
        End If
    End Sub
End Class
