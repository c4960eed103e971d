' Drives the toolbar and header of the same form, which edits one stock document across the three
' item grids DG1 to DG3. New, Make and Exit share one pattern: when Save is enabled and a user
' option allows it, the user is asked whether to save, S_Save runs on Yes, and the shared Ok flag
' decides whether the reset or close goes ahead. NumRec holds the open document number, copied
' from T_NumRec on load. The NoInv document type switches the form between correction mode and
' normal mode. In correction mode the Master button rebuilds DG3 from stock balances read from SQL
' Server, Access or MySQL according to DatabaseType.
Imports ADODB
Imports System.Math

Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    Private Sub CmdFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFields3.Click, CmdFields2.Click, CmdFields1.Click
        Dim j As Integer

        ' T_NumRec is set before FrmFixedE opens, and the field setup continues only when PassGo
        ' is True afterwards.
        T_NumRec = 119
        FrmFixedE.ShowDialog(Me)

        If PassGo = True Then
            Get_Fields()
            DG_Size(1)
            DG_Size(2)
            DG_Size(3)

            ' Columns 0 to 14 of each grid take the caption with the same index.
            For j = 0 To 14
                DG1.Columns(j).HeaderText = Caption2_List.Items(j)
                DG2.Columns(j).HeaderText = Caption2_List.Items(j)
                DG3.Columns(j).HeaderText = Caption2_List.Items(j)
            Next
            ' Without Users_Check(11), the grids lay out columns 5 to 9 differently, so their
            ' headers are reassigned: column 5 shows caption 6, 6 shows 7, 7 shows 5, 8 shows 9
            ' and 9 shows 8.
            If Users_Check(11) = False Then
                DG1.Columns(5).HeaderText = Caption2_List.Items(6)
                DG1.Columns(6).HeaderText = Caption2_List.Items(7)
                DG1.Columns(7).HeaderText = Caption2_List.Items(5)
                DG1.Columns(8).HeaderText = Caption2_List.Items(9)
                DG1.Columns(9).HeaderText = Caption2_List.Items(8)

                DG2.Columns(5).HeaderText = Caption2_List.Items(6)
                DG2.Columns(6).HeaderText = Caption2_List.Items(7)
                DG2.Columns(7).HeaderText = Caption2_List.Items(5)
                DG2.Columns(8).HeaderText = Caption2_List.Items(9)
                DG2.Columns(9).HeaderText = Caption2_List.Items(8)

                DG3.Columns(5).HeaderText = Caption2_List.Items(6)
                DG3.Columns(6).HeaderText = Caption2_List.Items(7)
                DG3.Columns(7).HeaderText = Caption2_List.Items(5)
                DG3.Columns(8).HeaderText = Caption2_List.Items(9)
                DG3.Columns(9).HeaderText = Caption2_List.Items(8)
            End If
        End If
    End Sub

    Private Sub CmdRef1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef1.Click
        On Error Resume Next

        ' The loop below looks only at row 0. After the ascending sort on column 3, it removes
        ' leading rows whose column 3 is empty or Nothing and stops at the first filled one.
        DG1.Sort(DG1.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        Dim i As Integer
        For i = 0 To DG1.RowCount - 1
            If DG1(3, 0).Value = "" Or DG1(3, 0).Value Is Nothing Then
                DG1.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next

        ' Fifty blank rows are appended for further entry before the totals are recomputed.
        DG1.RowCount += 50

        SumNumbers(1)
    End Sub

    Private Sub CmdRef2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef2.Click
        On Error Resume Next

        ' Same compaction as CmdRef1_Click, applied to DG2.
        DG2.Sort(DG2.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        Dim i As Integer
        For i = 0 To DG2.RowCount - 1
            If DG2(3, 0).Value = "" Or DG2(3, 0).Value Is Nothing Then
                DG2.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next

        DG2.RowCount += 50

        SumNumbers(2)
    End Sub

    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error Resume Next

        ' NumRec is concatenated into the query text, so it must be the numeric record number of
        ' the open document.
        Read_To_DataSet("SELECT * FROM Stock_F_G Where [Number] = " & NumRec, "Stock_F_G", DS)

        ' The value passed to Print_Crystal depends on whether the type is Correction Items. DS is
        ' emptied afterwards so the next print starts from an empty data set.
        If NoInv.Text = "Correction Items" Then
            Print_Crystal(DS, 170, True)
            DS.Clear()
        Else
            Print_Crystal(DS, 169, True)
            DS.Clear()
        End If
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click

        ' Ok starts True, so only the optional save below can stop the reset.
        Ok = True

        If CmdSave.Enabled = True And Users_Check(0) = True Then
            ' T_NumRec holds the answer here. MsgBox returns 2 for Cancel and 6 for Yes: Cancel
            ' aborts, Yes saves first, and No continues without saving.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            If T_NumRec = 2 Then Exit Sub
            Cursor = Cursors.WaitCursor
            If T_NumRec = 6 Then S_Save(False)
        End If

        If Ok = True Then
            ' A NumRec of 0 marks a new, unsaved document; Fill_Card receives the negation of
            ' Users_Check(24).
            New_Edit(15) = True
            NumRec = 0
            Fill_Card(Not Users_Check(24))
            NumInv.Focus()
        End If

        ' Restores the cursor on every path that reaches here, including when no prompt was shown.
        Cursor = Cursors.Default
    End Sub

    Private Sub CmdMake_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdMake.Click
        ' Uses the same save prompt as CmdNew_Click, then resets the header by hand to a fresh
        ' Collection Of Items document instead of calling Fill_Card.
        Ok = True

        If CmdSave.Enabled = True And Users_Check(0) = True Then
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            If T_NumRec = 2 Then Exit Sub
            Cursor = Cursors.WaitCursor
            If T_NumRec = 6 Then S_Save(False)
        End If

        If Ok = True Then
            New_Edit(15) = True
            NumRec = 0
            tNoInv = "Collection Of Items"
            NoInv.Text = tNoInv
            TSale.Text = Users_PurPriceE
            NumInv.Text = ""
            SDate.Value = Now.Date
            Send = False

            SP.Checked = False
            Audit.Checked = False
            ' Read_NumB_Stock_F receives the type and the now-empty NumInv, and NumB is then shown
            ' in the window title.
            Read_NumB_Stock_F(NoInv.Text, NumB, NumInv.Text)
            Me.Text = "Collection & Dismantling / " & Users_UserName & " - New - " & NumB
            Majed()
            NumInv.Focus()
        End If

        Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        ' The Save button passes True, while the prompt paths call S_Save(False).
        S_Save(True)
    End Sub

    Private Sub CmdMaster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdMaster.Click
        Dim dt As DataTable, Val1 As Double, Val2 As Double
        Dim X As Integer, Y As Integer
        Dim FrmSEE4 As FrmSEE4
        On Error Resume Next

        ' In correction mode the button rebuilds DG3 from current stock; in other modes it opens
        ' FrmSEE4, but only for a saved document.
        If NoInv.Text = "Correction Items" Then
            dt = New DataTable
            If MsgBox("Are you sure for correction ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
                Cursor = Cursors.WaitCursor
                With DG3
                    ' Removes row 0 once per existing row, emptying DG3 before it is refilled.
                    For X = 0 To .RowCount - 1
                        .Rows.RemoveAt(0)
                    Next

                    If DatabaseType = DBType.SqlServer Then
                        ' All three engines run the same query: items whose Stock_B balance
                        ' NumNow1 or NumNow2 is non-zero, with a fixed NoPec value and NumType
                        ' above 1, ordered by group, code and stock. Requiring NumType above 1
                        ' keeps the divisions below away from zero.
                        GSQLCmd = New SqlClient.SqlCommand("Select Stock_A.Code AS SCode, Stock_B.Stock AS SStock, Stock_A.Type1 AS SType1, Stock_A.Type2 AS SType2, Stock_B.Mensure AS SMensure, Stock_B.Color AS SColor, Stock_B.NumNow1 AS SNumNow1, Stock_B.NumNow2 AS SNumNow2, Stock_A.NumType AS SNumType, Stock_A.NameA AS SNameA, Stock_A.SGroup AS SSGroup, Stock_A.Serial1 AS SSerial1, Stock_A.Serial2 AS SSerial2, Stock_A.Money AS SMoney FROM Stock_A INNER JOIN Stock_B ON Stock_A.Number = Stock_B.Number Where (Stock_B.NumNow1 <> 0 OR Stock_B.NumNow2 <> 0) And Stock_A.NoPec = 'مخزنية' And Stock_A.NumType > 1 Order By Stock_A.SGroup, Stock_A.Code, Stock_B.Stock", GSQLConnection)
                        GDR = GSQLCmd.ExecuteReader()
                        dt.Load(GDR)
                        GDR.Close()
                        ' i is the index of the last filled row, so -1 means none yet; it is set
                        ' only inside an engine branch.
                        i = -1
                    Else
                        If DatabaseType = DBType.Access Then
                            AccessCmd = New OleDb.OleDbCommand("Select Stock_A.Code AS SCode, Stock_B.Stock AS SStock, Stock_A.Type1 AS SType1, Stock_A.Type2 AS SType2, Stock_B.Mensure AS SMensure, Stock_B.Color AS SColor, Stock_B.NumNow1 AS SNumNow1, Stock_B.NumNow2 AS SNumNow2, Stock_A.NumType AS SNumType, Stock_A.NameA AS SNameA, Stock_A.SGroup AS SSGroup, Stock_A.Serial1 AS SSerial1, Stock_A.Serial2 AS SSerial2, Stock_A.Money AS SMoney FROM Stock_A INNER JOIN Stock_B ON Stock_A.Number = Stock_B.Number Where (Stock_B.NumNow1 <> 0 OR Stock_B.NumNow2 <> 0) And Stock_A.NoPec = 'مخزنية' And Stock_A.NumType > 1 Order By Stock_A.SGroup, Stock_A.Code, Stock_B.Stock", AccessConnection)
                            AccessDR = AccessCmd.ExecuteReader()
                            dt.Load(AccessDR)
                            AccessDR.Close()
                            i = -1
                        Else
                            If DatabaseType = DBType.MySQL Then
                                MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("Select Stock_A.Code AS SCode, Stock_B.Stock AS SStock, Stock_A.Type1 AS SType1, Stock_A.Type2 AS SType2, Stock_B.Mensure AS SMensure, Stock_B.Color AS SColor, Stock_B.NumNow1 AS SNumNow1, Stock_B.NumNow2 AS SNumNow2, Stock_A.NumType AS SNumType, Stock_A.NameA AS SNameA, Stock_A.SGroup AS SSGroup, Stock_A.Serial1 AS SSerial1, Stock_A.Serial2 AS SSerial2, Stock_A.Money AS SMoney FROM Stock_A INNER JOIN Stock_B ON Stock_A.Number = Stock_B.Number Where (Stock_B.NumNow1 <> 0 OR Stock_B.NumNow2 <> 0) And Stock_A.NoPec = 'مخزنية' And Stock_A.NumType > 1 Order By Stock_A.SGroup, Stock_A.Code, Stock_B.Stock", MySQLConnection)
                                MyDR = MySQLCmd.ExecuteReader()
                                dt.Load(MyDR)
                                MyDR.Close()
                                i = -1
                            End If
                        End If
                    End If
                    ' Each stock row yields at most one grid row. A row added with quantity 0 is
                    ' removed again and i is stepped back.
                    For Y = 0 To dt.Rows.Count - 1
                        ' With Users_Check(11), a negative NumNow2 is covered by reducing whole
                        ' units: the shortfall divided by NumType, rounded up. For NumNow2 = -25
                        ' and NumType = 12, Val1 = 1 and Val2 = 2, which is raised to 3.
                        If Val(dt.Rows(Y).Item("SNumNow2").ToString) < 0 And Users_Check(11) = True Then
                            .RowCount += 1
                            i += 1
                            Val1 = Abs(Val(dt.Rows(Y).Item("SNumNow2").ToString)) Mod Val(dt.Rows(Y).Item("SNumType").ToString)
                            Val2 = Abs(Val(dt.Rows(Y).Item("SNumNow2").ToString)) \ Val(dt.Rows(Y).Item("SNumType").ToString)
                            If Val1 <> 0 Then
                                Val2 += 1
                            End If
                            .Item(0, i).Value = dt.Rows(Y).Item("SStock").ToString
                            .Item(1, i).Value = dt.Rows(Y).Item("SSGroup").ToString
                            .Item(2, i).Value = dt.Rows(Y).Item("SCode").ToString
                            .Item(3, i).Value = dt.Rows(Y).Item("SNameA").ToString
                            .Item(4, i).Value = dt.Rows(Y).Item("SSerial1").ToString
                            .Item(6, i).Value = dt.Rows(Y).Item("SMensure").ToString
                            .Item(7, i).Value = dt.Rows(Y).Item("SColor").ToString
                            ' The reduction is capped at NumNow1 and stored as a negative number:
                            ' NumNow1 = 10 gives -3, and NumNow1 = 2 gives -2.
                            If Val(dt.Rows(Y).Item("SNumNow1").ToString) > Val2 Then
                                .Item(8, i).Value = -Round(Val2, Users_Digits)
                            Else
                                .Item(8, i).Value = -Round(Val(dt.Rows(Y).Item("SNumNow1").ToString), Users_Digits)
                            End If
                            .Item(9, i).Value = dt.Rows(Y).Item("SType1").ToString
                            ' The unit price comes from Get_UPrice for the code and the Type1 unit
                            ' under the TSale price type; column 11 is quantity times price.
                            .Item(10, i).Value = Get_UPrice(.Item(2, i).Value, "", .Item(9, i).Value, TSale.Text, Users_SolM, Users_Money, True)

                            .Item(11, i).Value = Round(Val(.Item(8, i).Value) * Val(.Item(10, i).Value), Users_Digits)

                            If Val(.Item(8, i).Value) = 0 Then
                                .Rows.RemoveAt(i)
                                i -= 1
                            End If
                        Else
                            ' With Users_Check(11) and a negative NumNow1, units are restored from
                            ' NumNow2. Val1 is the shortfall in the small unit, so NumNow1 = -2
                            ' and NumType = 12 give 24.
                            If Val(dt.Rows(Y).Item("SNumNow1").ToString) < 0 And Users_Check(11) = True Then
                                .RowCount += 1
                                i += 1
                                Val1 = Abs(Val(dt.Rows(Y).Item("SNumNow1").ToString)) * Val(dt.Rows(Y).Item("SNumType").ToString)
                                .Item(0, i).Value = dt.Rows(Y).Item("SStock").ToString
                                .Item(1, i).Value = dt.Rows(Y).Item("SSGroup").ToString
                                .Item(2, i).Value = dt.Rows(Y).Item("SCode").ToString
                                .Item(3, i).Value = dt.Rows(Y).Item("SNameA").ToString
                                .Item(4, i).Value = dt.Rows(Y).Item("SSerial1").ToString
                                .Item(6, i).Value = dt.Rows(Y).Item("SMensure").ToString
                                .Item(7, i).Value = dt.Rows(Y).Item("SColor").ToString
                                ' If NumNow2 covers that shortfall, all of |NumNow1| is restored
                                ' (2 when NumNow2 = 30); otherwise only NumNow2 \ NumType is
                                ' restored, so 15 \ 12 = 1.
                                If Val(dt.Rows(Y).Item("SNumNow2").ToString) >= Val1 Then
                                    .Item(8, i).Value = Round(Abs(Val(dt.Rows(Y).Item("SNumNow1").ToString)), Users_Digits)
                                Else
                                    .Item(8, i).Value = Round(Val(dt.Rows(Y).Item("SNumNow2").ToString) \ Val(dt.Rows(Y).Item("SNumType").ToString), Users_Digits)
                                End If
                                .Item(9, i).Value = dt.Rows(Y).Item("SType1").ToString
                                .Item(10, i).Value = Get_UPrice(.Item(2, i).Value, "", .Item(9, i).Value, TSale.Text, Users_SolM, Users_Money, True)

                                .Item(11, i).Value = Round(Val(.Item(8, i).Value) * Val(.Item(10, i).Value), Users_Digits)

                                If Val(.Item(8, i).Value) = 0 Then
                                    .Rows.RemoveAt(i)
                                    i -= 1
                                End If
                            Else
                                ' Without Users_Check(11), the difference between NumNow1 and
                                ' NumNow2 in small units is corrected, and rows where both are
                                ' negative are skipped. With Users_Check(11) set and neither
                                ' balance negative, no row is added.
                                If Users_Check(11) = False Then
                                    Val1 = Val(dt.Rows(Y).Item("SNumNow1").ToString)
                                    Val2 = Val(dt.Rows(Y).Item("SNumNow2").ToString) * Val(dt.Rows(Y).Item("SNumType").ToString)

                                    If Val1 < 0 And Val2 < 0 Then

                                    Else
                                        ' Integer division by NumType gives the whole units. For
                                        ' NumNow1 = 50, NumNow2 = 2 and NumType = 12: 50 - 24 = 26
                                        ' and 26 \ 12 = 2, so column 7 is 2, column 8 is 12 and
                                        ' column 9 is 24.
                                        If ((Val1 - Val2) \ Val(dt.Rows(Y).Item("SNumType").ToString)) <> 0 Then
                                            .RowCount += 1
                                            i += 1
                                            .Item(0, i).Value = dt.Rows(Y).Item("SStock").ToString
                                            .Item(1, i).Value = dt.Rows(Y).Item("SSGroup").ToString
                                            .Item(2, i).Value = dt.Rows(Y).Item("SCode").ToString
                                            .Item(3, i).Value = dt.Rows(Y).Item("SNameA").ToString
                                            .Item(4, i).Value = dt.Rows(Y).Item("SSerial1").ToString
                                            .Item(5, i).Value = dt.Rows(Y).Item("SMensure").ToString
                                            .Item(6, i).Value = dt.Rows(Y).Item("SColor").ToString
                                            .Item(7, i).Value = (Val1 - Val2) \ Val(dt.Rows(Y).Item("SNumType").ToString)
                                            .Item(8, i).Value = dt.Rows(Y).Item("SNumType").ToString
                                            .Item(9, i).Value = Val(.Item(7, i).Value) * Val(.Item(8, i).Value)
                                            ' Type1 is taken straight from the query because, in
                                            ' this layout, column 9 holds the small-unit quantity.
                                            .Item(10, i).Value = Get_UPrice(.Item(2, i).Value, "", dt.Rows(Y).Item("SType1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                                            .Item(11, i).Value = Round(Val(.Item(9, i).Value) * Val(.Item(10, i).Value), Users_Digits)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' Keeps the form responsive while a long stock list is processed.
                        System.Windows.Forms.Application.DoEvents()
                    Next
                    ' Fifty blank rows follow the generated ones for manual entry.
                    .RowCount += 50
                    dt.Clear()

                End With
                SumNumbers(3)
                Cursor = Cursors.Default
            End If
        Else
            ' NumRec is 0 for an unsaved document, so FrmSEE4 opens only for a stored one and
            ' receives its number through T_NumRec.
            If NumRec <> 0 Then
                FrmSEE4 = New FrmSEE4
                T_NumRec = NumRec
                FrmSEE4.ShowDialog(Me)
            End If
        End If
    End Sub


    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim Ch As Integer

        ' Same Yes/No/Cancel pattern as CmdNew_Click, gated by Users_Check(3); the form closes
        ' unless a save left Ok False.
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            Ch = MsgBox(LMessage(17), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            If Ch = 2 Then
                Exit Sub
            Else
                Ok = True
                Cursor = Cursors.WaitCursor
                If Ch = 6 Then S_Save(False)
                Cursor = Cursors.Default
                If Ok = True Then
                    Me.Close()
                End If
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub FrmSNE3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Each shortcut focuses its button and sends Enter, so the button's own Click handler does
        ' the work. F12 has no Enabled check.
        If e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")

        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")

        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    Private Sub FrmSNE3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' NumRec is copied from T_NumRec, so T_NumRec must hold the document number to open before
        ' the form loads.
        dano = False
        NumRec = T_NumRec
        Read_TSale(TSale)
        SFind = ""

        Auto_Size()
        Fill_Card(True)
    End Sub

    Private Sub NoInv_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoInv.SelectedIndexChanged
        CmdMaster.Enabled = True
        ' Correction mode hides the tab control, locks TSale on Last Cost Price and relabels the
        ' master button.
        If NoInv.Text = "Correction Items" Then
            CmdMaster.Text = "Correction"
            TabControl1.Visible = False
            TSale.Enabled = False
            TSale.Text = "Last Cost Price"
        Else
            ' Outside correction mode the button opens FrmSEE4, which needs a saved document, so
            ' it stays disabled while NumRec is 0.
            If NumRec = 0 Then CmdMaster.Enabled = False
            CmdMaster.Text = "Photos Table"
            TabControl1.Visible = True
            TSale.Enabled = True
            TSale.Text = Users_PurPrice
        End If

        ' The Make button is offered only for the Produce Sample type.
        If NoInv.Text = "Produce Sample" Then
            CmdMake.Visible = True
        Else
            CmdMake.Visible = False
        End If

    End Sub

    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _
        NumInv.KeyDown, SDate.KeyDown, SolOther.KeyDown, NoInv.KeyDown
        ' Enter acts as Tab in these header fields.
        If e.KeyCode = Keys.Return Then SendKeys.Send("{TAB}")
    End Sub

    Private Sub TSale_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TSale.KeyDown
        On Error Resume Next

        If e.KeyCode = Keys.Return Then
            ' Enter moves on, then fills the first row of each grid with Users_Stock and
            ' Users_Group wherever stock or group is still empty.
            SendKeys.Send("{TAB}")

            If DG1(0, 0).Value = "" Then DG1(0, 0).Value = Users_Stock
            If DG1(1, 0).Value = "" Then DG1(1, 0).Value = Users_Group

            If DG2(0, 0).Value = "" Then DG2(0, 0).Value = Users_Stock
            If DG2(1, 0).Value = "" Then DG2(1, 0).Value = Users_Group

            If DG3(0, 0).Value = "" Then DG3(0, 0).Value = Users_Stock
            If DG3(1, 0).Value = "" Then DG3(1, 0).Value = Users_Group

        End If
    End Sub

    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next

        Select Case e.KeyCode
            Case Keys.Return
                ' Return writes the editor value back at LastCol and LastRow, then moves on like
                ' Enter in DG3_KeyDown: it wraps to the next row when CCell yields -1 and carries
                ' stock and group over.
                PSetCellValue(1, LastCol, LastRow)
                DG1.Focus()
                i = CCell(DG1, DG1.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG1(0, DG1.CurrentRow.Index).Value
                    gStr1 = DG1(1, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(CCell(DG1, -1))
                    If DG1(0, DG1.CurrentRow.Index).Value = "" Then
                        DG1(0, DG1.CurrentRow.Index).Value = gStr
                    End If

                    If DG1(1, DG1.CurrentRow.Index).Value = "" And Not Users_Group = "" Then
                        DG1(1, DG1.CurrentRow.Index).Value = gStr1
                    End If
                Else
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                ' Escape drops the edit, hiding the editor without writing its value back.
                bDoNotEdit = False
                Text1.Visible = False
                DG1.Focus()
            Case Keys.Up
                ' Up and Down first write the value back, then replay the arrow key in DG1 to move
                ' the current cell.
                PSetCellValue(1, LastCol, LastRow)
                DG1.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Down
                PSetCellValue(1, LastCol, LastRow)
                DG1.Focus()
                SendKeys.Send("{Down}")
        End Select

    End Sub


End Class
