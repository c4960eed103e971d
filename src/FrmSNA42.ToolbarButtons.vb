' Handles the toolbar buttons, keyboard shortcuts and floating cell editors of a stock card form
' whose line items sit in the DG grid. CmdNew and CmdExit set the shared Ok flag, optionally call
' S_Save, and reset or close the card only if Ok is still True afterwards. Printing copies the
' card header, each named grid row and the user constants into three emptied tables of a local
' report database, then reads Stock_F_G back and hands it to the report printer. The three editor
' key handlers write the edited value into cell LastCol, LastRow before moving the grid's current
' cell.
Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Public Class FrmSNA42
    Inherits System.Windows.Forms.Form

    Private Sub CmdFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFields.Click
        ' T_NumRec is set to 37 before FrmFixedA opens. FrmFixedA reports acceptance through
        ' PassGo, and the fields, sizes and headers are rebuilt only then.
        T_NumRec = 37
        FrmFixedA.ShowDialog(Me)
        If PassGo = True Then
            Get_Fields()
            DG_Size()
            ' Headers for the first twelve columns come straight from Caption2_List items 0 to 11.
            For n As Integer = 0 To 11
                DG.Columns(n).HeaderText = Caption2_List.Items(n)
            Next
            ' Without Users_Check(11), columns 4 to 8 show captions in a different order. Column 4
            ' takes caption 5, column 6 takes caption 4, and columns 7 and 8 swap captions 8 and
            ' 7.
            If Users_Check(11) = False Then
                DG.Columns(4).HeaderText = Caption2_List.Items(5)
                DG.Columns(5).HeaderText = Caption2_List.Items(6)
                DG.Columns(6).HeaderText = Caption2_List.Items(4)
                DG.Columns(7).HeaderText = Caption2_List.Items(8)
                DG.Columns(8).HeaderText = Caption2_List.Items(7)
            End If
        End If
    End Sub

    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next
        ' The loop only inspects row 0. It removes that row while its name cell is empty or
        ' Nothing and stops at the first named row, so it relies on the ascending sort placing
        ' blank names first.
        DG.Sort(DG.Columns(2), ComponentModel.ListSortDirection.Ascending)
        Dim n As Integer
        For n = 0 To DG.RowCount - 1
            If DG(2, 0).Value = "" Or DG(2, 0).Value Is Nothing Then
                DG.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next
        ' Fifty blank rows are appended for new entries before the totals are recomputed.
        DG.RowCount += 50
        SumNumbers()
    End Sub

    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error Resume Next
        Dim Rs As Recordset
        Rs = New ADODB.Recordset
        ' Any connection still open on dbTemp is closed first, so Report.mdb under the startup
        ' folder opens fresh.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
        ' The three report tables are emptied so the report holds only this card.
        dbTemp.Execute("Delete * From [Stock_F]")
        dbTemp.Execute("Delete * From [Stock_G]")
        dbTemp.Execute("Delete * From [Constants]")
        ' A failure while opening or emptying the report database shows its message and stops
        ' before any row is written.
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            Exit Sub
        End If
        ' One header row goes into Stock_F, keyed by NumRec and carrying the card total from
        ' SumNum.
        Open_Rec(dbTemp, Rs, "Select * From [Stock_F]")
        Rs.AddNew()
        Rs.Fields("Number").Value = NumRec
        Rs.Fields("Date").Value = SDate.Value
        Rs.Fields("NumB").Value = NumB
        Rs.Fields("Pay").Value = Pay.Text
        Rs.Fields("Name").Value = SName.Text
        Rs.Fields("NumInv").Value = NumInv.Text
        Rs.Fields("SalesMan").Value = SalesMan.Text
        Rs.Fields("Customer").Value = Customer.Text
        Rs.Fields("NumOrder").Value = NumOrder.Text
        Rs.Fields("Total").Value = SumNum.Text
        Rs.Fields("Note").Value = Note.Text
        Rs.Update()
        Open_Rec(dbTemp, Rs, "Select * From [Stock_G]")
        With DG
            For n As Integer = 0 To .RowCount - 1
                ' Only rows with a non-empty name cell are copied. Num keeps the grid position, so
                ' with rows 0 and 2 filled and row 1 blank, the written Num values are 1 and 3.
                If .Item(2, n).Value <> "" Then
                    Rs.AddNew()
                    Rs.Fields("Num").Value = n + 1
                    Rs.Fields("Number").Value = NumRec
                    Rs.Fields("SGroup").Value = .Item(0, n).Value
                    Rs.Fields("Code").Value = .Item(1, n).Value
                    Rs.Fields("Name").Value = .Item(2, n).Value
                    ' This branch must match the captions set in CmdFields_Click. Serial is
                    ' stored as entered in both branches.
                    If Users_Check(11) = True Then
                        Rs.Fields("Serial").Value = .Item(4, n).Value
                        Rs.Fields("Mensure").Value = .Item(5, n).Value
                        Rs.Fields("Color").Value = .Item(6, n).Value
                        Rs.Fields("Qty").Value = Val(.Item(7, n).Value)
                        Rs.Fields("Type").Value = .Item(8, n).Value
                    Else
                        Rs.Fields("Mensure").Value = .Item(4, n).Value
                        Rs.Fields("Color").Value = .Item(5, n).Value
                        Rs.Fields("Serial").Value = .Item(6, n).Value
                        Rs.Fields("Type").Value = .Item(7, n).Value
                        Rs.Fields("Qty").Value = Val(.Item(8, n).Value)
                    End If
                    Rs.Fields("Note").Value = .Item(9, n).Value
                    ' Both date cells pass through CDate and are written as text in yyyy/MM/dd
                    ' form, year first, so the values compare correctly as text.
                    Rs.Fields("Date1").Value = Format(CDate(.Item(10, n).Value), "yyyy/MM/dd")
                    Rs.Fields("Date2").Value = Format(CDate(.Item(11, n).Value), "yyyy/MM/dd")
                    ' Val reads the leading number of the text, so a blank cell is stored as 0 and
                    ' "12x" as 12.
                    Rs.Fields("UPrice").Value = Val(.Item(12, n).Value)
                    Rs.Fields("Total").Value = Val(.Item(13, n).Value)
                    Rs.Fields("VAT").Value = Val(.Item(14, n).Value)
                    Rs.Update()
                End If
            Next
        End With
        ' The Constants row carries the user's three titles and digit setting to the report under
        ' the same Number.
        Open_Rec(dbTemp, Rs, "Select * From [Constants]")
        Rs.AddNew()
        Rs.Fields("Number").Value = NumRec
        Rs.Fields("Title1").Value = Users_Title1
        Rs.Fields("Title2").Value = Users_Title2
        Rs.Fields("Title3").Value = Users_Title3
        Rs.Fields("Digits").Value = Users_Digits
        Rs.Update()
        ' The ADO recordset and dbTemp are closed before ReportCon reads the data back into
        ' DataReportSet.
        Rs.Close()
        dbTemp.Close()
        '''''''''''''''''''
        ReportCon.Open()
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_F_G]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Stock_F_G")
        ReportCon.Close()
        ' NoInv picks the report layout: 72 for "تحميل", 73 otherwise. DataReportSet is cleared
        ' after printing so the next Fill does not add to the old rows.
        If NoInv = "تحميل" Then
            ClassReportA.Print_Crystal(DataReportSet, 72, False)
            DataReportSet.Clear()
        Else
            ClassReportA.Print_Crystal(DataReportSet, 73, False)
            DataReportSet.Clear()
        End If
    End Sub
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Ok starts True, so the card is reset unless Ok is False after the optional save below.
        Ok = True
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            ' The prompt appears only while CmdSave is enabled and Users_Check(0) is set, and
            ' T_NumRec is reused to hold the answer. Cancel leaves the card as it is, Yes saves
            ' first, and No discards the changes.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            If T_NumRec = vbCancel Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = vbYes Then S_Save(False)
        End If
        If Ok = True Then
            ' New_Edit(20) is raised and NumRec set to 0 before the card is refilled. When
            ' Users_Check(24) is set, Fill_Card runs with False.
            New_Edit(20) = True
            NumRec = 0
            Fill_Card(Not Users_Check(24))
            NumInv.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save(True)
    End Sub
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim Answer As Integer
        ' Same flow as CmdNew_Click, using Users_Check(3) and LMessage(17): Cancel stays, Yes
        ' saves, and the form closes only if Ok is still True. With nothing to save or the check
        ' off, the form closes at once.
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            Answer = MsgBox(LMessage(17), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            If Answer = vbCancel Then Exit Sub
            Ok = True : Me.Cursor = Cursors.WaitCursor
            If Answer = vbYes Then S_Save(False)
            Me.Cursor = Cursors.Default
            If Ok = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    Private Sub FrmSNA42_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F10, F9 and F12 act by focusing the matching button and sending Enter to it. Save and
        ' new therefore work only while their button is enabled, while exit always works.
        If e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus() : SendKeys.Send("{Enter}")
        End If
    End Sub
    Private Sub FrmSNA42_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dano = False
        ' T_NumRec and tNoInv carry the record number and card kind in from the caller. They are
        ' copied before Fill_Card loads the card.
        NumRec = T_NumRec
        NoInv = tNoInv
        Read_Stock(SName)
        Read_Stock(Customer)
        ' SalesMan lists names from ACC_B, limited to rows with Allow = 1.
        Read_Text_Where(SalesMan, "ACC_B", "Name", " Where [Allow] = 1")
        SFind = ""
        Auto_Size()
        Fill_Card(True)
    End Sub
    Private Sub SName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SName.SelectedIndexChanged
        On Error Resume Next
        Dim DsAcc As DataSet
        ' For a "تفريغ" card, the chosen SName is matched against ACC_B.Addr1, and the Name of the
        ' first matching allowed row fills SalesMan. Single quotes are doubled, so ab'c becomes
        ' ab''c in the SQL text.
        If NoInv = "تفريغ" And SName.Text <> "" Then
            DsAcc = New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_B] Where [Addr1] = '" & Replace(SName.Text, "'", "''") & "' And [Allow] = 1", "ACC_B", DsAcc)
            If DsAcc.Tables("ACC_B").Rows.Count > 0 Then
                SalesMan.Text = DsAcc.Tables("ACC_B").Rows(0)("Name").ToString
            End If
            DsAcc.Clear()
        End If
    End Sub
    Private Sub Customer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Customer.SelectedIndexChanged
        On Error Resume Next
        Dim DsAcc As DataSet
        ' Same lookup as for SName, but driven by Customer on a "تحميل" card.
        If NoInv = "تحميل" And Customer.Text <> "" Then
            DsAcc = New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_B] Where [Addr1] = '" & Replace(Customer.Text, "'", "''") & "' And [Allow] = 1", "ACC_B", DsAcc)
            If DsAcc.Tables("ACC_B").Rows.Count > 0 Then
                SalesMan.Text = DsAcc.Tables("ACC_B").Rows(0)("Name").ToString
            End If
            DsAcc.Clear()
        End If
    End Sub

    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, NumInv.KeyDown, NumOrder.KeyDown, SalesMan.KeyDown, Customer.KeyDown, SName.KeyDown, Pay.KeyDown
        ' Enter in any of these header fields moves focus to the next control.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Enter Key -> Lose Focus. Cell Value Changed will store changes into table
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Case Keys.Enter

                ' The editor's value is written into cell LastCol, LastRow first. CCell then gives
                ' the next column in the row; a result of -1 moves to the next row at the column
                ' that CCell(DG, -1) returns.
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If

                '''''''''''''''''''''''
                ' Escape Key -> Restore
                '''''''''''''''''''''''
            Case Keys.Escape

                ' Escape hides the editor without writing its value back.
                bDoNotEdit = False
                Text1.Visible = False
                DG.Focus()

            Case Keys.Up
                ' Up and Down commit the value, then forward the arrow key to the grid so it moves
                ' to another row.
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Up}")

            Case Keys.Down
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Down}")

        End Select
    End Sub

    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Enter Key -> Lose Focus. Cell Value Changed will store changes into table
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Case Keys.Enter
                ' Same commit-and-advance as Text1_KeyDown, applied to the combo editor.
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If

                '''''''''''''''''''''''
                ' Escape Key -> Restore
                '''''''''''''''''''''''
            Case Keys.Escape

                bDoNotEdit = False
                ACombo1.Visible = False
                DG.Focus()

        End Select
    End Sub

    Private Sub TDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Enter Key -> Lose Focus. Cell Value Changed will store changes into table
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Case Keys.Enter
                ' Same commit-and-advance as Text1_KeyDown, applied to the date picker.
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If

                '''''''''''''''''''''''
                ' Escape Key -> Restore
                '''''''''''''''''''''''
            Case Keys.Escape

                bDoNotEdit = False
                TDate.Visible = False
                DG.Focus()
        End Select
    End Sub


End Class
