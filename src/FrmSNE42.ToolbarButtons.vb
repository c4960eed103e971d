' Handles the toolbar and keyboard actions of the FrmSNE42 card: relabelling grid columns after
' FrmFixedE, tidying the grid, exporting the card into Report.mdb and printing it, starting a new
' card, saving and closing. FrmSNE42_Load copies the caller's T_NumRec and tNoInv into NumRec and
' NoInv before Fill_Card runs. NoInv later picks the report layout and decides which combo sets
' SalesMan. The three cell editors (Text1, ACombo1, TDate) share LastCol, LastRow and the form
' field i: Enter writes the value back through PSetCellValue and moves to the column CCell
' returns. Users_Check(11) sets the order of grid columns 4 to 8, both in the headers and in the
' print export.
Imports ADODB
Partial Public Class FrmSNE42
    Inherits System.Windows.Forms.Form

    Private Sub CmdFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFields.Click
        ' The shared T_NumRec is set to 137 before FrmFixedE is shown modally, and PassGo is read
        ' once the dialog closes; nothing is relabelled unless PassGo is True.
        T_NumRec = 137 : FrmFixedE.ShowDialog(Me)
        If PassGo Then
            Get_Fields()
            DG_Size()
            ' Only columns 0 to 11 are relabelled, each from the caption at the same index in
            ' Caption2_List; the columns after 11 keep their headers.
            For i As Integer = 0 To 11
                DG.Columns(i).HeaderText = CStr(Caption2_List.Items(i))
            Next
            ' When Users_Check(11) is off, columns 4 to 8 take captions 5, 6, 4, 8, 7 instead of 4
            ' to 8. This is the same reordering CmdPrint uses when it reads Mensure, Color,
            ' Serial, Type and Qty from columns 4 to 8.
            If Not Users_Check(11) Then
                DG.Columns(4).HeaderText = CStr(Caption2_List.Items(5))
                DG.Columns(5).HeaderText = CStr(Caption2_List.Items(6))
                DG.Columns(6).HeaderText = CStr(Caption2_List.Items(4))
                DG.Columns(7).HeaderText = CStr(Caption2_List.Items(8))
                DG.Columns(8).HeaderText = CStr(Caption2_List.Items(7))
            End If
        End If
    End Sub
    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next
        ' Sorting on the name column brings rows with an empty name to the top, where the loop
        ' below removes them.
        DG.Sort(DG.Columns(2), System.ComponentModel.ListSortDirection.Ascending)
        ' The loop always tests row 0 and removes it while its name is empty, so the first named
        ' row stops it; RowCount only caps how many removals can happen.
        For i As Integer = 0 To DG.RowCount - 1
            If DG.Item(2, 0).Value = "" Or DG.Item(2, 0).Value Is Nothing Then
                DG.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next
        ' Fifty blank rows are added after the trim so there is room to enter more lines, and then
        ' the totals are recomputed.
        DG.RowCount += 50
        SumNumbers()
    End Sub
    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error Resume Next
        Dim rsP As New Recordset
        ' A State of 1 means dbTemp is already open, so it is closed before being reopened on the
        ' report database in the Report folder under the startup path.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
        dbTemp.Execute("Delete * From [Stock_F]") : dbTemp.Execute("Delete * From [Stock_G]") : dbTemp.Execute("Delete * From [Constants]")
        ' Under On Error Resume Next, this check stops the print only if opening the file or
        ' clearing the three tables failed; errors after this point are passed over silently.
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            Exit Sub
        End If
        '--------------------------------------------------------------------------------------------------------------------------------
        Open_Rec(dbTemp, rsP, "Select * From [Stock_F]")
        With rsP
            .AddNew()
            ' One header row goes to Stock_F, keyed by NumRec, which also links the item rows in
            ' Stock_G and the Constants row below.
            .Fields("Number").Value = NumRec
            .Fields("Date").Value = SDate.Value
            .Fields("NumB").Value = NumB
            .Fields("Pay").Value = Pay.Text
            .Fields("Name").Value = SName.Text
            .Fields("NumInv").Value = NumInv.Text
            .Fields("SalesMan").Value = SalesMan.Text
            .Fields("Customer").Value = Customer.Text
            .Fields("NumOrder").Value = NumOrder.Text
            .Fields("Total").Value = SumNum.Text
            .Fields("Note").Value = Note.Text
            .Update()
        End With
        '--------------------------------------------------------------------------------------------------------------------------------
        Open_Rec(dbTemp, rsP, "Select * From [Stock_G]")
        With DG
            For i As Integer = 0 To .RowCount - 1
                ' Only rows with a name are exported. Num is the grid index plus one, so blank
                ' rows leave gaps: filled rows 0 and 2 give Num 1 and 3.
                If .Item(2, i).Value <> "" Then
                    rsP.AddNew()
                    rsP.Fields("Num").Value = i + 1
                    rsP.Fields("Number").Value = NumRec
                    rsP.Fields("SGroup").Value = .Item(0, i).Value
                    rsP.Fields("Code").Value = .Item(1, i).Value
                    rsP.Fields("Name").Value = .Item(2, i).Value
                    ' The field-to-column mapping must match the header order set in
                    ' CmdFields_Click for the same Users_Check(11) value.
                    If Users_Check(11) Then
                        rsP.Fields("Serial").Value = .Item(4, i).Value
                        rsP.Fields("Mensure").Value = .Item(5, i).Value
                        rsP.Fields("Color").Value = .Item(6, i).Value
                        rsP.Fields("Qty").Value = Val(.Item(7, i).Value)
                        rsP.Fields("Type").Value = .Item(8, i).Value
                    Else
                        rsP.Fields("Mensure").Value = .Item(4, i).Value
                        rsP.Fields("Color").Value = .Item(5, i).Value
                        rsP.Fields("Serial").Value = .Item(6, i).Value
                        rsP.Fields("Type").Value = .Item(7, i).Value
                        rsP.Fields("Qty").Value = Val(.Item(8, i).Value)
                    End If
                    rsP.Fields("Note").Value = .Item(9, i).Value
                    ' CDate parses the cell text and Format stores it as yyyy/MM/dd. If a date
                    ' cell cannot be parsed, CDate raises an error and, under Resume Next, that
                    ' field is left unset.
                    rsP.Fields("Date1").Value = Format(CDate(.Item(10, i).Value), "yyyy/MM/dd")
                    rsP.Fields("Date2").Value = Format(CDate(.Item(11, i).Value), "yyyy/MM/dd")
                    rsP.Fields("UPrice").Value = Val(.Item(12, i).Value)
                    rsP.Fields("Total").Value = Val(.Item(13, i).Value)
                    rsP.Fields("VAT").Value = Val(.Item(14, i).Value)
                    rsP.Update()
                End If
            Next
        End With
        '--------------------------------------------------------------------------------------------------------------------------------
        Open_Rec(dbTemp, rsP, "Select * From [Constants]")
        With rsP
            .AddNew()
            .Fields("Number").Value = NumRec
            .Fields("Title1").Value = Users_Title1 : .Fields("Title2").Value = Users_Title2 : .Fields("Title3").Value = Users_Title3
            .Fields("Digits").Value = Users_Digits
            .Update()
        End With
        rsP.Close()
        dbTemp.Close()

        ' Both reports read the Stock_F_G query over ReportCon, not over dbTemp, which is closed
        ' just before.
        ReportCon.Open() : DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_F_G]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Stock_F_G") : ReportCon.Close()
        ' Report 172 is printed for a Loading card and 173 for any other NoInv value.
        ' DataReportSet is cleared afterwards because Fill adds rows to the existing table, so the
        ' next print would otherwise include these rows too.
        If NoInv = "Loading" Then
            ClassReportE.Print_Crystal(DataReportSet, 172, False)
            DataReportSet.Clear()
        Else
            ClassReportE.Print_Crystal(DataReportSet, 173, False)
            DataReportSet.Clear()
        End If
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Ok starts True so the card resets when there is no prompt or the answer is No; with Yes
        ' it is checked again after S_Save(False).
        Ok = True
        If CmdSave.Enabled And Users_Check(0) Then
            ' T_NumRec is reused to hold the answer; NumRec already took its value on load.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            If T_NumRec = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                Cursor = System.Windows.Forms.Cursors.WaitCursor
                If T_NumRec = MsgBoxResult.Yes Then S_Save(False)
            End If
        End If
        If Ok Then
            ' NumRec goes back to 0 before Fill_Card, and Users_Check(24) decides the argument
            ' passed to it.
            New_Edit(20) = True : NumRec = 0
            Fill_Card(Not Users_Check(24))
            NumInv.Focus()
        End If
        ' The cursor is reset here on every path except Cancel, which leaves before the wait
        ' cursor is set.
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save(True)
    End Sub
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim Answer As Integer
        ' The save prompt appears only while CmdSave is enabled and Users_Check(3) holds;
        ' otherwise the form closes at once.
        If CmdSave.Enabled And Users_Check(3) Then
            Answer = MsgBox(LMessage(17), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            If Answer = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                Ok = True : Cursor = System.Windows.Forms.Cursors.WaitCursor
                If Answer = MsgBoxResult.Yes Then S_Save(False)
                ' On Yes, the form closes only if Ok is still True after S_Save(False); on No, Ok
                ' was just set True, so it always closes.
                Cursor = System.Windows.Forms.Cursors.Default : If Ok Then Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub
    Private Sub FrmSNE42_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' Each shortcut focuses its button and sends Enter to it, so it goes through the same
        ' Click handler and the same enabled check. F12 does not check whether CmdExit is enabled.
        If e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            CmdNew.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus() : SendKeys.Send("{Enter}")
        End If
    End Sub
    Private Sub FrmSNE42_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' dano stays False while the combos are filled and the card is loaded.
        dano = False
        ' NumRec and NoInv come from the shared T_NumRec and tNoInv, which must be set before the
        ' form is shown.
        NumRec = T_NumRec
        NoInv = tNoInv
        Read_Stock(SName) : Read_Stock(Customer)
        Read_Text_Where(SalesMan, "ACC_B", "Name", " Where [Allow] = 1")
        SFind = ""
        Auto_Size() : Fill_Card(True)
    End Sub
    Private Sub SName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SName.SelectedIndexChanged
        On Error Resume Next
        ' On an Unloading card, choosing a name looks up an allowed ACC_B row whose Addr1 equals
        ' that name and copies the first match's Name into SalesMan; Customer does the same on a
        ' Loading card. Single quotes are doubled so a name such as O'Neil keeps the SQL string
        ' literal intact.
        If NoInv = "Unloading" And SName.Text <> "" Then
            Dim temp As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_B] Where [Addr1] = '" & SName.Text.Replace("'", "''") & "' And [Allow] = 1", "ACC_B", temp)
            If temp.Tables("ACC_B").Rows.Count > 0 Then SalesMan.Text = temp.Tables("ACC_B").Rows(0).Item("Name").ToString
            temp.Clear()
        End If
    End Sub
    Private Sub Customer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Customer.SelectedIndexChanged
        On Error Resume Next
        If NoInv = "Loading" And Customer.Text <> "" Then
            Dim temp As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_B] Where [Addr1] = '" & Customer.Text.Replace("'", "''") & "' And [Allow] = 1", "ACC_B", temp)
            If temp.Tables("ACC_B").Rows.Count > 0 Then SalesMan.Text = temp.Tables("ACC_B").Rows(0).Item("Name").ToString
            temp.Clear()
        End If
    End Sub
    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles NumInv.KeyDown, Customer.KeyDown, _
        SName.KeyDown, Pay.KeyDown, SalesMan.KeyDown, NumOrder.KeyDown, SDate.KeyDown
        ' Enter becomes Tab so the user moves through the header fields in tab order.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' Enter writes the editor's value back to the cell it was opened on (LastCol,
                ' LastRow) and asks CCell for the next column. A result of -1 moves to the next
                ' row, at the column CCell gives for -1; on the last row that line fails and is
                ' skipped under Resume Next.
                PSetCellValue(LastCol, LastRow) : DG.Focus() : i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                ' Escape hides the editor without writing back, so the cell keeps its old value.
                bDoNotEdit = False : Text1.Visible = False : DG.Focus()
            Case Keys.Up
                ' Up and Down write the value back first, then pass the arrow key on to the grid
                ' so it moves the current row.
                PSetCellValue(LastCol, LastRow) : DG.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Down
                PSetCellValue(LastCol, LastRow) : DG.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        ' Arrow keys are not handled here, so they are left to the combo's own list.
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow) : DG.Focus() : i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False : ACombo1.Visible = False : DG.Focus()
        End Select
    End Sub
    Private Sub TDate_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TDate.KeyDown
        On Error Resume Next
        ' Only Enter and Escape are handled, so the arrow keys still change the date picker's
        ' value.
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow) : DG.Focus() : i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False : TDate.Visible = False : DG.Focus()
        End Select
    End Sub
End Class
