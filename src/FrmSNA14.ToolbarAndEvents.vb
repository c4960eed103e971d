' Handles the toolbar commands, shortcut keys and field changes of the supplier document form.
' Bulk edits to the item grid rewrite cells row by row, then call SumNumbers so the totals catch
' up; these cover the quantity factor, discount, currency rate, Excel import and row cleanup. The
' total-related change handlers return while dano is false, which FrmSNA14_Load sets before
' filling the card. Supplier code and name look each other up in ACC_A. The save, new and exit
' paths all go through S_Save and test Ok afterwards.
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports System.Data.OleDb

Partial Public Class FrmSNA14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Multiplies each line's quantity by a factor the user types; a 0, or text that is not a
    ''' number, leaves the grid unchanged. Only rows with a non-zero quantity are touched. That is
    ''' column 8 when Users_Check(11) is true; otherwise column 7, with column 9 rebuilt, so 2 × 6
    ''' at factor 3 becomes 6 × 6 = 36.
    ''' </summary>
    Private Sub CmdQty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdQty.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            j = Val(InputBox(LMessage(23), STitle, "1"))
            If j <> 0 Then
                For i As Integer = 0 To DG.RowCount - 1
                    With DG
                        If Val(.Item(8, i).Value) <> 0 And Users_Check(11) = True Then
                            .Item(8, i).Value = Val(.Item(8, i).Value) * j
                            ' With a price present, the amount is recomputed less the column 10
                            ' percentage, and column 14 is derived from column 11. Without a
                            ' price, the existing amount is kept and the price is derived from it.
                            If Val(.Item(12, i).Value) <> 0 Then
                                .Item(13, i).Value = Val(.Item(8, i).Value) * Val(.Item(12, i).Value)
                                .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                                .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                            Else
                                ' The empty Then branch means the price is derived only for a
                                ' non-zero quantity.
                                If Val(.Item(8, i).Value) = 0 Then Else .Item(12, i).Value = Math.Round(Val(.Item(13, i).Value) / Val(.Item(8, i).Value), Users_Digits)
                            End If
                        ElseIf Val(.Item(7, i).Value) <> 0 And Users_Check(11) = False Then
                            .Item(7, i).Value = Val(.Item(7, i).Value) * j
                            .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                            If Val(.Item(12, i).Value) <> 0 Then
                                .Item(13, i).Value = Val(.Item(9, i).Value) * Val(.Item(12, i).Value)
                                .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                                .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                            Else
                                If Val(.Item(9, i).Value) = 0 Then Else .Item(12, i).Value = Math.Round(Val(.Item(13, i).Value) / Val(.Item(9, i).Value), Users_Digits)
                            End If
                        End If
                    End With
                Next i
                SumNumbers(1, False)
                SumNumbers(2, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the document Discount percentage into each unit price (50 at 10 becomes 45) and
    ''' rebuilds amounts and column 14. It then zeroes Discount and SolH so the same discount is not
    ''' taken again at document level.
    ''' </summary>
    Private Sub CmdCDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCDiscount.Click
        On Error Resume Next
        If MsgBox(LMessage(22), vbYesNo + vbQuestion, STitle) = vbYes Then
            With DG
                For i As Integer = 0 To .RowCount - 1
                    .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) - (Val(.Item(12, i).Value) * Val(Discount.Text)) / 100, Users_Digits)
                    If Users_Check(11) = True Then
                        .Item(13, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    Else
                        .Item(13, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    End If
                    .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - (Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100), Users_Digits)
                    .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                Next
                Discount.Text = 0
                SolH.Text = 0
                SumNumbers(1, False)
                SumNumbers(2, False)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Imports the rows returned by FrmExcelA below the current row, keeping their order; in an
    ''' empty grid, the first row goes to the top and the rest follow. Import columns are matched in
    ''' order to the grid's visible columns only, so hidden columns receive nothing.
    ''' </summary>
    Private Sub CmdXls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls.Click
        On Error Resume Next
        Dim C01 As New FrmExcelA
        Dim Isave As Integer
        If C01.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then
            Cursor = Cursors.WaitCursor
            If DG.RowCount = 0 Then
                i = 0
            Else
                i = DG.CurrentRow.Index
            End If
            For Isave = 0 To C01.DG.RowCount - 1
                If DG.RowCount = 0 Then
                    DG.Rows.Insert(0)
                Else
                    ' i moves down one row per imported row, so each row lands below the one
                    ' before it.
                    i += 1
                    DG.Rows.Insert(i)
                End If
                j = 0
                For k As Integer = 0 To DG.ColumnCount - 1
                    If DG.Columns(k).Visible = True Then
                        DG.Item(k, i).Value = C01.DG.Item(j, Isave).Value.ToString
                        j += 1
                    End If
                Next
                Application.DoEvents()
            Next
            SumNumbers(1, False)
            SumNumbers(2, False)
            Cursor = Cursors.Default
        End If
        C01.Dispose()
    End Sub

    Private Sub CmdXls1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls1.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' When FrmFixedA returns with PassGo set, the field settings and grid size are reloaded and
    ''' columns 0 to 17 are relabelled from Caption2_List.
    ''' </summary>
    Private Sub CmdFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFields.Click
        T_NumRec = 5
        FrmFixedA.ShowDialog(Me)
        If PassGo = True Then
            Get_Fields()
            DG_Size()
            For i As Integer = 0 To 17
                DG.Columns(i).HeaderText = Caption2_List.Items(i)
            Next
            ' When Users_Check(11) is false, columns 5 to 9 take their captions in a different
            ' order. This matches SumNumbers, which in that mode reads the line counts from
            ' columns 7 and 9 instead of 8.
            If Users_Check(11) = False Then
                DG.Columns(5).HeaderText = Caption2_List.Items(6)
                DG.Columns(6).HeaderText = Caption2_List.Items(7)
                DG.Columns(7).HeaderText = Caption2_List.Items(5)
                DG.Columns(8).HeaderText = Caption2_List.Items(9)
                DG.Columns(9).HeaderText = Caption2_List.Items(8)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sorts lines by column 3 and removes rows from the top while their column 3 is empty,
    ''' stopping at the first filled one. It then adds 50 empty rows for new entries. Only the item
    ''' totals are redone.
    ''' </summary>
    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next
        DG.Sort(DG.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For i As Integer = 0 To DG.RowCount - 1
            If DG.Item(3, 0).Value = "" Or DG.Item(3, 0).Value Is Nothing Then
                DG.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next
        DG.RowCount += 50
        SumNumbers(1, False)
    End Sub

    ''' <summary>
    ''' Prepares the data for report 61. NumberToWords is given SolNet, Total and SMoney together
    ''' with Text07 to Text14. Those eight texts are written as a Save row, in its Text01 to Text08
    ''' fields, next to today's date. The supplier account, Stock_A, this document's Stock_F_G rows
    ''' and the Save table are then loaded into DS for Print_Crystal.
    ''' </summary>
    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error Resume Next
        Dim Text07 As String = ""
        Dim Text08 As String = ""
        Dim Text09 As String = ""
        Dim Text10 As String = ""
        Dim Text11 As String = ""
        Dim Text12 As String = ""
        Dim Text13 As String = ""
        Dim Text14 As String = ""
        NumberToWords(SolNet.Text, Total.Text, SMoney.Text, Text07, Text08, Text09, Text10, Text11, Text12, Text13, Text14)

        Data_Delete("Save", "")
        Data_Insert("Save", "[CodeA], [FDate], [TDate], [SMoney], [AMoney], [SName], [Stock], SGroup , [Text01], [Text02], [Text03], [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10]", "'', '" & Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '', '', '', '', '', '" & Text07 & "', '" & Text08 & "', '" & Text09 & "', '" & Text10 & "', '" & Text11 & "', '" & Text12 & "', '" & Text13 & "', '" & Text14 & "', '', ''")

        Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumCode, "ACC_A", DS)
        Read_To_DataSet("SELECT * FROM Stock_A", "Stock_A", DS)
        Read_To_DataSet("SELECT * FROM Stock_F_G Where [Number] = " & NumRec, "Stock_F_G", DS)
        Read_To_DataSet("SELECT * FROM [Save]", "Save", DS)
        Print_Crystal(DS, 61, True)
        ' DS is cleared after printing so that the next print starts without these tables' rows.
        DS.Clear()
    End Sub

    ''' <summary>
    ''' Asks whether to save first, but only when saving is enabled and Users_Check(0) is on. The
    ''' two button flags add up to the Yes/No/Cancel set (1 + 2 = 3), and T_NumRec briefly holds the
    ''' answer. 2 is Cancel and stops; 6 is Yes and saves; No moves on without saving.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Ok starts as True so that answering No, which skips S_Save, still resets the card. A
        ' failed save leaves Ok False and keeps the current document.
        Ok = True
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            T_NumRec = MsgBox(LMessage(18), vbOKCancel + vbQuestion + vbAbortRetryIgnore, STitle)
            If T_NumRec = 2 Then Exit Sub
            Cursor = Cursors.WaitCursor
            If T_NumRec = 6 Then
                S_Save(False)
            End If
        End If
        If Ok = True Then
            New_Edit(13) = True
            NumRec = 0
            Fill_Card(Not Users_Check(24))
            NumInv.Focus()
        End If
        Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save(True)
    End Sub

    ''' <summary>
    ''' Uses the same Yes/No/Cancel prompt as CmdNew_Click. Cancel keeps the form open, Yes saves
    ''' and closes only if Ok stays True, and No closes without saving.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            Dim ESTR As Integer
            ESTR = MsgBox(LMessage(17), vbOKCancel + vbQuestion + vbAbortRetryIgnore, STitle)
            If ESTR = vbCancel Then Exit Sub
            Ok = True
            Cursor = Cursors.WaitCursor
            If ESTR = vbYes Then S_Save(False)
            Cursor = Cursors.Default
            If Ok = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' F10, F9 and F12 focus their button and send Enter, so that button's own click handler runs.
    ''' F10 and F9 first check that the button is enabled. F11 repeats the last CmdFind search from
    ''' the cell right of the current one, and InStr's position converts to True for any match.
    ''' </summary>
    Private Sub FrmSNA14_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Windows.Forms.Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Windows.Forms.Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Windows.Forms.Keys.F11 And SFind <> "" Then
            Dim I1 As Integer = DG.CurrentCell.ColumnIndex + 1
            For I As Integer = DG.CurrentRow.Index To DG.RowCount - 1
                For J As Integer = I1 To DG.ColumnCount - 1
                    If Not DG.Columns(J).Visible Then Continue For
                    Ok = InStr(DG.Rows(I).Cells(J).FormattedValue, SFind)
                    If Ok = True Then
                        DG.CurrentCell = DG.Rows(I).Cells(J)
                        DG.Rows(I).Cells(J).Selected = True
                        DG.Focus()
                        Exit Sub
                    End If
                Next
                I1 = 0
            Next
        ElseIf e.KeyCode = Windows.Forms.Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    ''' <summary>
    ''' dano is cleared first, so change handlers fired while the lists and the card are filled skip
    ''' recalculation.
    ''' </summary>
    Private Sub FrmSNA14_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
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
    ''' Switching Audit changes the column 14 formula and whether MVAT is part of SolNet, so both
    ''' totals are redone.
    ''' </summary>
    Private Sub Audit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        If dano = False Then Exit Sub
        SumNumbers(1, False)
        SumNumbers(2, False)
    End Sub

    ''' <summary>
    ''' Looks up an ACC_A account with this code and Mos = 2 and fills the supplier fields from it.
    ''' No match, or a blank code, sets NumCode to 0, which S_Save rejects. Single quotes are
    ''' doubled so the SQL literal stays intact.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        If SCode.Text <> "" Then
            Dim DS As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "' And [Mos] = 2", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                NumCode = DS.Tables("ACC_A").Rows(0)("Number").ToString
                ' Writing SName does not start a name lookup, because SName_TextChanged acts only
                ' while SCode is blank.
                SName.Text = DS.Tables("ACC_A").Rows(0)("Name").ToString
                ' Writing Discount fires Discount_TextChanged, which recomputes SolH from the
                ' current total when dano is True.
                Discount.Text = DS.Tables("ACC_A").Rows(0)("Discount").ToString
                TSale.Text = DS.Tables("ACC_A").Rows(0)("TSale").ToString
                Customer.Text = DS.Tables("ACC_A").Rows(0)("Addr6").ToString
                Ins_To_Flex2(True)
            Else
                SName.Text = ""
                NumCode = 0
            End If
            DS.Clear()
        Else
            SName.Text = ""
            NumCode = 0
        End If
    End Sub

    ''' <summary>
    ''' Acts only while SCode is blank: it finds an ACC_A account with exactly this name and Mos =
    ''' 2. Writing that account's code into SCode then runs SCode_TextChanged, which fills in the
    ''' other fields.
    ''' </summary>
    Private Sub SName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SName.TextChanged
        On Error Resume Next
        If SName.Text <> "" And SCode.Text = "" Then
            Dim DS As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Replace(SName.Text, "'", "''") & "' And [Mos] = 2", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                NumCode = DS.Tables("ACC_A").Rows(0)("Number").ToString
                SCode.Text = DS.Tables("ACC_A").Rows(0)("Code").ToString
            Else
                NumCode = 0
            End If
            DS.Clear()
        End If
    End Sub

    ''' <summary>
    ''' When TPay is "نقدي" or a non-zero number, SolD follows SolNet. Each of the four invoice-term
    ''' entries sets PayTime to its day count.
    ''' </summary>
    Private Sub TPay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged
        If dano = False Then Exit Sub
        If TPay.Text = "نقدي" Or Val(TPay.Text) <> 0 Then
            SolD.Text = SolNet.Text
        End If
        If TPay.Text = "الفاتورة 28 يوم" Then
            PayTime.Text = 28
        ElseIf TPay.Text = "الفاتورة 45 يوم" Then
            PayTime.Text = 45
        ElseIf TPay.Text = "الفاتورة 60 يوم" Then
            PayTime.Text = 60
        ElseIf TPay.Text = "الفاتورة 90 يوم" Then
            PayTime.Text = 90
        End If
        ' The True flag has no effect here, since SumNumbers reads Sam only in the ledger pass.
        SumNumbers(1, True)
        SumNumbers(2, False)
    End Sub

    ''' <summary>
    ''' MSolM keeps the rate in force before the currency change so that CmdCMoney_Click can rescale
    ''' prices from it. LRMoney and LSolM are kept in step with SMoney by index. Writing SolM then
    ''' fires SolM_TextChanged, which redoes the ledger totals.
    ''' </summary>
    Private Sub Money_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        MSolM = Val(SolM.Text)
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    ''' <summary>
    ''' Changing SolH here in turn fires SolH_TextChanged, which refreshes SolNet and both totals.
    ''' </summary>
    Private Sub Discount_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Discount.TextChanged
        If dano = False Then Exit Sub
        SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)
    End Sub

    ''' <summary>
    ''' Shared by SolH and SolOther. SolNet is written at once with the same formula SumNumbers
    ''' uses, and is then recomputed by the calls below.
    ''' </summary>
    Private Sub SolH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, SolOther.TextChanged
        If dano = False Then Exit Sub
        If Audit.Checked = False Then
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        End If
        SumNumbers(1, False)
        SumNumbers(2, False)
    End Sub

    Private Sub SolD_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolD.TextChanged
        If dano = False Then Exit Sub
        SumNumbers(1, False)
        SumNumbers(2, False)
    End Sub

    ''' <summary>
    ''' A rate change affects only the DG2 conversions, so only the ledger pass runs.
    ''' </summary>
    Private Sub SolM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        If dano = False Then Exit Sub
        SumNumbers(2, False)
    End Sub

    ''' <summary>
    ''' For these inputs, Enter moves to the next field in tab order.
    ''' </summary>
    Private Sub NumOrder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumOrder.KeyDown, Pay.KeyDown, Discount.KeyDown, SDate.KeyDown, TSale.KeyDown, SMoney.KeyDown, RMoney.KeyDown, SolM.KeyDown, SolH.KeyDown, SolD.KeyDown, SolOther.KeyDown, TPay.KeyDown, SalesMan.KeyDown, Customer.KeyDown
        If e.KeyCode = Keys.Return Then SendKeys.Send("{TAB}")
    End Sub

    ''' <summary>
    ''' On F4, asks for a document number and looks up its record among the Stock_F rows of this
    ''' NoInv, with the same query for each database type. A match loads the record through
    ''' Fill_Card; no match leaves the form unchanged. In both outcomes, the reader is closed before
    ''' Fill_Card runs.
    ''' </summary>
    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Return Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 Then
            SFind = InputBox("... أدخل رقم المذكرة", STitle, SFind)
            If SFind = "" Then Exit Sub
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = '" & Replace(SFind, "'", "''") & "' And [NoInv] = '" & NoInv & "'"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                If GDR.HasRows = True Then
                    NumRec = GDR("Number")
                    GDR.Close()
                    Fill_Card(True)
                Else
                    GDR.Close()
                End If
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = '" & Replace(SFind, "'", "''") & "' And [NoInv] = '" & NoInv & "'"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows = True Then
                    NumRec = AccessDR("Number")
                    AccessDR.Close()
                    Fill_Card(True)
                Else
                    AccessDR.Close()
                End If
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Number From Stock_F Where NumInv = '" & Replace(SFind, "'", "''") & "' And NoInv = '" & NoInv & "'"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows = True Then
                    NumRec = MyDR("Number")
                    MyDR.Close()
                    Fill_Card(True)
                Else
                    MyDR.Close()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' F4, when Users_CheckL(1) allows it, opens the FrmALA1 picker, passing the current code and
    ''' name in tCode and tName. On Yes or OK, the chosen row's column 1 goes into SCode, and its
    ''' change handler then loads the account.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Return Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_CheckL(1) = True Then
            Dim FrmALA1 As New FrmALA1
            tCode = SCode.Text : tName = SName.Text
            i = FrmALA1.ShowDialog(Me)
            If i = vbYes Or i = vbOK Then
                SCode.Text = FrmALA1.DG.Item(1, FrmALA1.DG.CurrentRow.Index).Value
            End If
            FrmALA1.Dispose()
        End If
    End Sub

End Class
