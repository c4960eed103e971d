' Handles the toolbar commands of a stock card form whose item grid DG has two column layouts,
' chosen by Users_Check(11). Editing commands (insert, cut, paste, delete, scale quantities,
' import, tidy) change DG and then call SumNumbers to refresh the footer totals. Saving goes
' through S_Save, which checks the card number, asks whether to send the card, and then runs
' SS_Save, Majed and, if requested, Ref. CmdNew and CmdExit can call S_Save first and use the
' shared Ok flag to decide whether to go on. CmdPrint copies the card into a local report database
' and prints it from there.
Partial Public Class FrmSNA41
    Inherits System.Windows.Forms.Form

    Private Sub S_Save(ByVal IsRef As Boolean)
        ' Totals are recomputed before saving so the footer matches the grid. Open_Net is paired
        ' with the Close_Net at the end, and the Cancel path also closes it before leaving.
        On Error Resume Next
        Open_Net()
        Call SumNumbers()

        ' An empty card number always passes. Otherwise the rest of the method relies on the value
        ' Is_Older leaves in Ok.
        If Trim(NumInv.Text) = "" Then
            Ok = True
        Else
            Call Is_Older()
        End If
        If Ok Then
            ' The send question is skipped when Users_Check(12) is set or Send is already True. In
            ' both cases Send becomes True. Without Users_Check(37) the answer is taken as No.
            If Not Users_Check(12) And Not Send Then

                If Users_Check(37) Then
                    i = MsgBox("هل تريد ترحيل البطاقة ؟", vbQuestion + vbYesNoCancel, STitle)
                Else
                    i = vbNo
                End If

                ' The value 2 is vbCancel. It aborts with Ok False, so CmdNew and CmdExit do not
                ' go on either.
                If i = 2 Then
                    Ok = False : Call Close_Net() : Exit Sub
                Else
                    Send = (i = vbYes)
                End If
            Else
                Send = True
            End If

            If Ok Then
                Call SS_Save()
                Call Majed()
                Is_Save(16) = True : NumInv.Focus()
                If IsRef Then Call Ref()
            End If
        Else
            MsgBox("رقم البطاقة المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد", vbExclamation, STitle)
            ' The number is taken as a duplicate. A fresh number is read into NumInv, and Ok stays
            ' False so the caller stops and the user must save again.
            Call Read_NumB_Stock_F("7", NumB, NumInv.Text)
            NumInv.Focus()
            Ok = False
        End If
        Call Close_Net()
    End Sub

    Private Sub Majed()
        On Error Resume Next
        ' Decides whether Save stays enabled. A card with CPay = -1 is locked unless
        ' Users_CheckL(100) allows it. When Users_Text03 holds a positive day count, the card can
        ' be edited only within that many days of SDate, counting the card's own day. For example,
        ' a count of 3 on a day-1 card allows days 1 to 3; on day 4 Now.Date is past SDate1 and
        ' saving is turned off.
        If CPay = -1 And Not Users_CheckL(100) Then New_Edit(16) = False
        If Not Users_CheckL(0) And New_Edit(16) And Val(Users_Text03) > 0 Then
            Dim SDate1 As Date = SDate.Value
            SDate1 = DateAdd("D", Val(Users_Text03) - 1, SDate1)
            If Now.Date > SDate1 Then New_Edit(16) = False
        End If

        CmdSave.Enabled = New_Edit(16)
        Audit.Enabled = Users_CheckL(96)
        CmdNew.Enabled = Users_CheckL(93)
        CmdPrint.Enabled = Users_CheckL(95)
        SP.Visible = Users_CheckL(96)
        Edit_E.Enabled = Users_CheckL(12)
        Move_E.Enabled = Users_CheckL(161)
        NumInv.ReadOnly = Not Users_CheckL(0)

        ' A card with no saved record number cannot be printed.
        If NumRec = 0 Then CmdPrint.Enabled = False
    End Sub

    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            ' Rows with no code in column 2 are ignored. In the default layout, editing column 7
            ' or 8 sets column 9 to their product. For example, 3 × 2.5 gives 7.5. Editing column
            ' 9 sets column 8 back to 9 / 7, but only when column 7 is not zero, so there is no
            ' division by zero. Column 15 is then the quantity column times column 14.
            If .Item(2, Row).Value <> "" Then
                If (Col = 7 Or Col = 8) And Not Users_Check(11) Then
                    .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                ElseIf Col = 9 And Val(.Item(7, Row).Value) <> 0 And Not Users_Check(11) Then
                    .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)
                End If
                If Users_Check(11) Then
                    .Item(15, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(14, Row).Value), Users_Digits)
                Else
                    .Item(15, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(14, Row).Value), Users_Digits)
                End If
                Call SumNumbers()
            End If
        End With
    End Sub

    Private Sub SumNumbers()
        On Error Resume Next
        ' dano acts as a guard: while a pass is running it is False, so a nested call returns at
        ' once. It must be True before the first call. With On Error Resume Next, the pass still
        ' reaches the line that sets it back to True.
        Dim SumNum1 As Double = 0 : If Not dano Then Exit Sub
        dano = False : SumNum.Text = 0 : SumLines.Text = 0 : SumKg.Text = 0

        With DG
            If .RowCount > 0 Then
                For i As Integer = 0 To .RowCount - 1
                    If Users_Check(11) Then
                        SumNum.Text = Val(SumNum.Text) + Val(.Item(8, i).Value)
                        SumKg.Text = Val(SumKg.Text) + Val(.Item(8, i).Value) * Val(.Item(16, i).Value)
                    Else
                        ' In the default layout, SumNum shows the sum of column 9 followed by the
                        ' sum of column 7, for example "12 / 5". SumKg weights each row's quantity
                        ' by column 16.
                        SumNum1 += Val(.Item(7, i).Value)
                        SumKg.Text = Val(SumKg.Text) + Val(.Item(9, i).Value) * Val(.Item(16, i).Value)
                        SumNum.Text = Val(SumNum.Text) + Val(.Item(9, i).Value)
                    End If
                    ' Only rows with a code are counted as lines. Every row still gets its 1-based
                    ' number in the row header.
                    If .Item(2, i).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                    .Rows(i).HeaderCell.Value = (i + 1).ToString
                Next i
                SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)
                SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
                If SumNum1 <> 0 Then SumNum.Text = SumNum.Text & " / " & CStr(SumNum1)
            End If
        End With
        dano = True
    End Sub

    Private Sub CmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInsert.Click
        On Error Resume Next
        With DG
            If .RowCount = 0 Then
                .Rows.Insert(0) : .CurrentCell = .Rows(0).Cells(0)
            Else
                ' The new empty row goes directly below the current one. Focus moves to it and
                ' keeps the same column.
                .Rows.Insert(.CurrentRow.Index + 1) : .CurrentCell = .Rows(.CurrentRow.Index + 1).Cells(.CurrentCell.ColumnIndex)
            End If
        End With
    End Sub

    Private Sub CmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCopy.Click
        Call Cmd_Copy_SN4(Me.DG, Me.SDate)
    End Sub

    Private Sub CmdCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCut.Click
        ' The shared clipboard helpers return True only when the grid changed. Totals are
        ' recomputed only in that case.
        If Cmd_Cut_SN4(Me.DG, Me.SDate) Then Call SumNumbers()
    End Sub

    Private Sub CmdPast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPast.Click
        If Cmd_Past_SN4(Me.DG, True) Then Call SumNumbers()
    End Sub

    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        If DG.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), vbCritical + vbYesNo, STitle) = vbYes Then
            DG.Rows.RemoveAt(DG.CurrentRow.Index)
            Call SumNumbers()
            DG.Focus()
        End If
    End Sub

    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        Dim i, j As Integer
        If DG.RowCount = 0 Then Exit Sub

        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind = "" Then Exit Sub

        ' The search starts in the cell right after the current one and scans only visible
        ' columns. From the second row on it starts at column 0. It stops at the first cell whose
        ' displayed text contains the search text. It does not wrap back to the top.
        j = DG.CurrentCell.ColumnIndex + 1
        For i = DG.CurrentRow.Index To DG.RowCount - 1
            For j = j To DG.ColumnCount - 1
                If DG.Columns(j).Visible Then
                    Ok = InStr(DG.Rows(i).Cells(j).FormattedValue, SFind)
                    If Ok Then
                        DG.CurrentCell = DG.Rows(i).Cells(j)
                        DG.Focus()
                        Exit Sub
                    End If
                End If
            Next
            j = 0
            Application.DoEvents()
        Next i

    End Sub

    Private Sub CmdQty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdQty.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            ' A factor of zero or non-numeric input gives Val = 0 and cancels the command.
            ' Otherwise, rows with a nonzero quantity are multiplied by the factor. For example,
            ' factor 2 turns quantity 3 into 6, and the default layout then recomputes column 9 as
            ' 6 × price. Column 15 is refreshed for every row.
            j = Val(InputBox(LMessage(23), STitle, "1"))
            If j = 0 Then Exit Sub

            With DG
                For i As Integer = 0 To .RowCount - 1
                    If Val(.Item(8, i).Value) <> 0 And Users_Check(11) Then
                        .Item(8, i).Value = Val(.Item(8, i).Value) * j
                    ElseIf Val(.Item(7, i).Value) <> 0 And Not Users_Check(11) Then
                        .Item(7, i).Value = Val(.Item(7, i).Value) * j
                        .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                    End If

                    If Users_Check(11) Then
                        .Item(15, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(14, i).Value), Users_Digits)
                    Else
                        .Item(15, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(14, i).Value), Users_Digits)
                    End If
                Next i
            End With

            Call SumNumbers()
        End If
    End Sub

    Private Sub CmdXls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls.Click
        On Error Resume Next
        Dim FrmExcelA1 As New FrmExcelA
        If FrmExcelA1.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            ' Imported rows are inserted one after another below the current row, or from row 0
            ' when the grid is empty. The import grid's columns are copied in order into DG's
            ' visible columns only, so their order must match the visible column order.
            If DG.RowCount = 0 Then
                i = 0
            Else
                i = DG.CurrentRow.Index
            End If
            Dim R, C As Integer

            For R = 0 To FrmExcelA1.DG.RowCount - 1
                If DG.RowCount = 0 Then
                    DG.Rows.Insert(0)
                Else
                    i = i + 1 : DG.Rows.Insert(i)
                End If
                j = 0
                For C = 0 To DG.ColumnCount - 1
                    If DG.Columns(C).Visible Then
                        DG.Item(C, i).Value = FrmExcelA1.DG.Item(j, R).Value.ToString : j = j + 1
                    End If
                Next C
                Application.DoEvents()
            Next

            Call SumNumbers()
            Me.Cursor = Cursors.Default
        End If
        FrmExcelA1.Dispose()
    End Sub

    Private Sub CmdXls1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls1.Click
        ' The export form is handed a reference to this grid and is shown modally.
        My.Forms.ExpExcelA.DG = DG
        My.Forms.ExpExcelA.ShowDialog(Me)
    End Sub

    Private Sub CmdFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFields.Click
        ' The value 21 passed through T_NumRec selects which field set FrmFixedA edits. PassGo
        ' tells whether the user accepted.
        T_NumRec = 21
        FrmFixedA.ShowDialog(Me)

        If PassGo Then
            Call Get_Fields() : Call DG_Size()
            For i As Integer = 0 To 13
                DG.Columns(i).HeaderText = Caption2_List.Items(i)
            Next i

            If Not Users_Check(11) Then
                ' The default layout places columns 5 to 9 as 5←6, 6←7, 7←5, 8←9 and 9←8 relative
                ' to the caption list. This matches the field mapping CmdPrint uses for that
                ' layout.
                DG.Columns(5).HeaderText = Caption2_List.Items(6)
                DG.Columns(6).HeaderText = Caption2_List.Items(7)
                DG.Columns(7).HeaderText = Caption2_List.Items(5)

                DG.Columns(8).HeaderText = Caption2_List.Items(9)
                DG.Columns(9).HeaderText = Caption2_List.Items(8)
            End If
        End If
    End Sub

    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next

        With DG
            ' After an ascending sort on column 3, blank names come first. They are removed from
            ' the top until the first named row. Then 50 empty rows are appended so there is room
            ' for new entries.
            .Sort(.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
            For i As Integer = 0 To .RowCount - 1
                If .Item(3, 0).Value = "" Or .Item(3, 0).Value Is Nothing Then
                    .Rows.RemoveAt(0)
                Else
                    Exit For
                End If
            Next
            .RowCount += 50
        End With

        Call SumNumbers()
    End Sub

    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error Resume Next

        Dim RS As New ADODB.Recordset

        If dbTemp.State = 1 Then dbTemp.Close()
        ' The report database next to the executable is emptied and refilled with only this card.
        ' The report then reads it back through the Stock_F_G query.
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
        dbTemp.Execute("Delete * From [Stock_F]")
        dbTemp.Execute("Delete * From [Stock_G]")
        dbTemp.Execute("Delete * From [Constants]")

        '-----------------------------------------------------Stock_F
        Call Open_Rec(dbTemp, RS, "Select * From [Stock_F]")
        With RS
            .AddNew()
            .Fields("Number").Value = NumRec
            .Fields("Date").Value = SDate.Value
            .Fields("NumB").Value = NumB
            .Fields("NumInv").Value = NumInv.Text
            .Fields("Total").Value = SumNum.Text
            .Fields("Note").Value = Note.Text
            .Update()
        End With
        '-----------------------------------------------------Stock_G
        Call Open_Rec(dbTemp, RS, "Select * From [Stock_G]")
        With DG
            For i As Integer = 0 To .RowCount - 1
                If .Item(2, i).Value <> "" Then
                    RS.AddNew()
                    ' Num is the row's position in the grid, so rows skipped for having no code
                    ' leave gaps in the numbering.
                    RS.Fields("Num").Value = i + 1
                    RS.Fields("Number").Value = NumRec
                    RS.Fields("Stock").Value = .Item(0, i).Value
                    RS.Fields("SGroup").Value = .Item(1, i).Value
                    RS.Fields("Code").Value = .Item(2, i).Value
                    RS.Fields("Name").Value = .Item(3, i).Value
                    ' The same database fields are read from different grid columns depending on
                    ' the layout. In the default layout, Serial takes the numeric value of column
                    ' 7 and Qty takes column 9.
                    If Users_Check(11) Then
                        RS.Fields("Serial").Value = .Item(5, i).Value
                        RS.Fields("Mensure").Value = .Item(6, i).Value
                        RS.Fields("Color").Value = .Item(7, i).Value
                        RS.Fields("Qty").Value = Val(.Item(8, i).Value)
                        RS.Fields("Type").Value = .Item(9, i).Value
                    Else
                        RS.Fields("Mensure").Value = .Item(5, i).Value
                        RS.Fields("Color").Value = .Item(6, i).Value
                        RS.Fields("Serial").Value = Val(.Item(7, i).Value)
                        RS.Fields("Type").Value = .Item(8, i).Value
                        RS.Fields("Qty").Value = Val(.Item(9, i).Value)
                    End If
                    RS.Fields("BarCode").Value = .Item(10, i).Value
                    RS.Fields("Note").Value = .Item(11, i).Value
                    ' The date cells must convert with CDate. Any failure is passed over because
                    ' of On Error Resume Next.
                    RS.Fields("Date1").Value = Format(CDate(.Item(12, i).Value), "yyyy/MM/dd")
                    RS.Fields("Date2").Value = Format(CDate(.Item(13, i).Value), "yyyy/MM/dd")
                    RS.Fields("UPrice").Value = Val(.Item(14, i).Value)
                    RS.Fields("Total").Value = Val(.Item(15, i).Value)
                    RS.Fields("VAT").Value = Val(.Item(16, i).Value)

                    RS.Update()
                End If
            Next i
        End With

        '-----------------------------------------------------Constants
        Call Open_Rec(dbTemp, RS, "Select * From [Constants]")
        With RS
            .AddNew()
            .Fields("Number").Value = NumRec
            .Fields("Title1").Value = Users_Title1
            .Fields("Title2").Value = Users_Title2
            .Fields("Title3").Value = Users_Title3
            .Fields("Digits").Value = Users_Digits
            .Update()
            .Close()
        End With
        dbTemp.Close()

        '-----------------------------------------------------Start_PRINT
        ReportCon.Open()
        '------------------------------------------------------------------------------------------Crystal_report
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_F_G]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Stock_F_G")
        ReportCon.Close()

        ' The filled DataSet is passed to the shared Crystal printing helper and cleared
        ' afterwards, so the next print starts empty.
        ClassReportA.Print_Crystal(DataReportSet, 71, False)

        DataReportSet.Clear()
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        If CmdSave.Enabled And Users_Check(0) Then
            ' T_NumRec holds the message box answer here: 2 is Cancel, 6 is Yes. After a Yes, Ok
            ' reflects whether S_Save succeeded. After a No, Ok stays True and unsaved changes are
            ' dropped.
            T_NumRec = MsgBox(LMessage(18), vbQuestion + vbYesNoCancel, STitle)

            If T_NumRec = 2 Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = 6 Then Call S_Save(False)
        End If

        If Ok Then
            New_Edit(16) = True : NumRec = 0
            ' A new card starts with record number 0 and edit rights enabled. The argument to
            ' Fill_Card comes from the negation of Users_Check(24).
            Call Fill_Card(Not Users_Check(24)) : NumInv.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        ' A save from the Save button also calls Ref afterwards. Saves started from New or Exit do
        ' not.
        Call S_Save(True)
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim MsgAns As Integer
        ' The prompt appears only when Save is enabled and Users_Check(3) is set. Cancel keeps the
        ' form open, and a failed save (Ok False) also keeps it open.
        If CmdSave.Enabled And Users_Check(3) Then
            MsgAns = MsgBox(LMessage(17), vbQuestion + vbYesNoCancel, STitle)

            If MsgAns = 2 Then Exit Sub
            Ok = True : Me.Cursor = Cursors.WaitCursor
            If MsgAns = 6 Then Call S_Save(False)

            Me.Cursor = Cursors.Default
            If Ok Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub
End Class
