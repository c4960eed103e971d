' Handles in-place editing of two grids on the form, DG2 holding Stock_A items and DG4 holding
' ACC_A accounts. Activation_Item lays a combo box or text box over the current cell and sets
' bDoNotEdit. PSetCellValue then takes that editor's text and either writes a number straight into
' the cell or passes the text to Check_Wafa; it then hides the editor and clears bDoNotEdit.
' Check_Wafa resolves a typed code or name against the database, fills the row, reprices it
' through Get_UPrice and calls SumNumbers; if a code or name lookup does not find exactly one
' record, it opens a picker form instead. Activation_FrmAL1 is that picker for DG4, and it writes
' each chosen account into its own row. Every method runs under On Error Resume Next, so a failing
' step is skipped rather than stopping the edit.
Partial Public Class FrmANA6
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies TextValue to cell (Col, Row) of DG2 when Index is 2 or of DG4 when Index is 4; any
    ''' other Index does nothing. Each lookup reads into DS and clears it afterwards, so the next
    ''' query starts from empty tables.
    ''' </summary>
    Private Sub Check_Wafa(ByVal Index As Integer, ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Index = 2 Then
            With DG2
                Dim A As Integer
                ' A code typed in column 0 is matched anywhere inside [Code] with LIKE, with
                ' single quotes doubled so the text stays one SQL literal; SSP(1) is appended to
                ' the WHERE clause as it stands.
                If Col = 0 And TextValue <> "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & Replace(TextValue, "'", "''") & "%'" & SSP(1), "Stock_A", DS)
                    ' Only a single match fills the row; zero or several matches go to the else
                    ' branch, which hands the text to Activation_FrmAL6 as the code argument.
                    If DS.Tables("Stock_A").Rows.Count() = 1 Then
                        ' The Gather text is converted to Boolean; a true value rejects the item
                        ' with a message and leaves the row as it was.
                        If DS.Tables("Stock_A").Rows(0).Item("Gather").ToString Then
                            MsgBox("المادة التي أدخلتها مرفوضة ، لأنها مادة تجميعية", vbExclamation, STitle)
                        Else
                            .Item(0, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                            .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                            .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString
                            ' Column 6 is filled only when Users_Check(11) holds; a true DefType
                            ' picks Type1, otherwise Type2.
                            If Users_Check(11) Then
                                If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                    .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                Else
                                    .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                End If
                            End If
                            ' The price is fetched only after code, NoTK and type are in place,
                            ' because Get_UPrice is given columns 0, 6 and 4 of this row.
                            .Item(7, Row).Value = Get_UPrice(.Item(0, Row).Value, "", .Item(6, Row).Value, .Item(4, Row).Value, LSolM.Text, SMoney.Text, True)
                            ' The line total is quantity (column 5) times price (column 7),
                            ' rounded to Users_Digits places; quantity 3 at price 2.456 with
                            ' Users_Digits 2 gives 7.37. Val turns an empty quantity into 0, so
                            ' the total is then 0.
                            .Item(8, Row).Value = Math.Round(Val(.Item(5, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)
                            SumNumbers()
                        End If
                    Else
                        DS.Clear()
                        Activation_FrmAL6(TextValue, "", Row)
                    End If
                    DS.Clear()
                ElseIf Col = 1 And TextValue <> "" Then
                    ' Same steps as the code branch, but the text is matched inside [NameA] and is
                    ' passed to Activation_FrmAL6 as the name argument.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [NameA] like '%" & Replace(TextValue, "'", "''") & "%'" & SSP(1), "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count = 1 Then
                        If DS.Tables("Stock_A").Rows(0).Item("Gather").ToString Then
                            MsgBox("المادة التي أدخلتها مرفوضة ، لأنها مادة تجميعية", vbExclamation, STitle)
                        Else
                            .Item(0, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                            .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                            .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString
                            If Users_Check(11) Then
                                If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                    .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                Else
                                    .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                End If
                            End If
                            .Item(7, Row).Value = Get_UPrice(.Item(0, Row).Value, "", .Item(6, Row).Value, .Item(4, Row).Value, LSolM.Text, SMoney.Text, True)
                            .Item(8, Row).Value = Math.Round(Val(.Item(5, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)
                            SumNumbers()
                        End If
                    Else
                        DS.Clear()
                        Activation_FrmAL6("", TextValue, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 4 And TextValue <> "" Then
                    ' Editing column 4 on the first row applies the choice to every row that has a
                    ' code; on any other row, only that row changes.
                    If Row = 0 Then
                        For A = 0 To .RowCount - 1 Step 1
                            If .Item(0, A).Value <> "" Then
                                ' Here the row's own code is matched exactly rather than with
                                ' LIKE, and SSP(1) is not added; the & "" turns an empty cell
                                ' value into an empty string before quoting.
                                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(0, A).Value & "", "'", "''") & "'", "Stock_A", DS)
                                If DS.Tables("Stock_A").Rows.Count > 0 Then
                                    ' Only one of these sixteen fixed labels is kept as typed; any
                                    ' other text is replaced by the item's stored NoTK, and the
                                    ' row is repriced either way.
                                    If TextValue = "آخر سعر شراء" Or TextValue = "آخر سعر تكلفة" Or TextValue = "أعلى سعر تكلفة" Or TextValue = "وسطي التكلفة" Or TextValue = "أدنى سعر تكلفة" Or TextValue = "سعر تكلفة ثابت" Or TextValue = "جملة" Or TextValue = "نصف جملة" Or TextValue = "موزع" Or TextValue = "تصدير" Or TextValue = "مفرق" Or TextValue = "المستهلك" Or TextValue = "آخر سعر مبيع" Or TextValue = "أعلى سعر مبيع" Or TextValue = "أدنى سعر مبيع" Or TextValue = "وسطي سعر المبيع" Then
                                        .Item(4, A).Value = TextValue
                                    Else
                                        .Item(4, A).Value = DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString
                                    End If
                                    .Item(7, A).Value = Get_UPrice(.Item(0, A).Value, "", .Item(6, A).Value, .Item(4, A).Value, LSolM.Text, SMoney.Text, True)
                                    .Item(8, A).Value = Math.Round(Val(.Item(5, A).Value) * Val(.Item(7, A).Value), Users_Digits)
                                End If
                                DS.Clear()
                            End If
                        Next
                        ' Totals are summed once after the loop, not once per row.
                        SumNumbers()
                    Else
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(0, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            If TextValue = "آخر سعر شراء" Or TextValue = "آخر سعر تكلفة" Or TextValue = "أعلى سعر تكلفة" Or TextValue = "وسطي التكلفة" Or TextValue = "أدنى سعر تكلفة" Or TextValue = "سعر تكلفة ثابت" Or TextValue = "جملة" Or TextValue = "نصف جملة" Or TextValue = "موزع" Or TextValue = "تصدير" Or TextValue = "مفرق" Or TextValue = "المستهلك" Or TextValue = "آخر سعر مبيع" Or TextValue = "أعلى سعر مبيع" Or TextValue = "أدنى سعر مبيع" Or TextValue = "وسطي سعر المبيع" Then
                                .Item(4, Row).Value = TextValue
                            Else
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString
                            End If
                            .Item(7, Row).Value = Get_UPrice(.Item(0, Row).Value, "", .Item(6, Row).Value, .Item(4, Row).Value, LSolM.Text, SMoney.Text, True)
                            .Item(8, Row).Value = Math.Round(Val(.Item(5, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)
                            SumNumbers()
                        End If
                        DS.Clear()
                    End If
                ElseIf Col = 6 And TextValue <> "" And Users_Check(11) Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(0, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        ' The typed type is kept only if it equals the item's Type1 or Type2;
                        ' otherwise the DefType default is restored. The row is then repriced
                        ' because Get_UPrice depends on the type.
                        If TextValue = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString Then
                            .Item(6, Row).Value = TextValue
                        Else
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            Else
                                .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            End If
                        End If
                        .Item(7, Row).Value = Get_UPrice(.Item(0, Row).Value, "", .Item(6, Row).Value, .Item(4, Row).Value, LSolM.Text, SMoney.Text, True)
                        .Item(8, Row).Value = Math.Round(Val(.Item(5, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)
                        SumNumbers()
                    End If
                    DS.Clear()
                Else
                    ' Any other column, and empty text in a lookup column, is stored as typed with
                    ' no lookup or repricing; when Users_Check(11) is false, column 6 also ends up
                    ' here.
                    .Item(Col, Row).Value = TextValue
                End If
            End With
        ElseIf Index = 4 Then
            With DG4
                If Col = 0 And TextValue <> "" Then
                    ' Accounts are matched only among records with [Mos] = 2. One match fills code
                    ' and name; zero or several open Activation_FrmAL1 with the text as the code.
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] like '%" & Replace(TextValue, "'", "''") & "%' And [Mos] = 2", "ACC_A", DS)
                    If DS.Tables("ACC_A").Rows.Count() = 1 Then
                        .Item(0, Row).Value = DS.Tables("ACC_A").Rows(0).Item("Code").ToString
                        .Item(1, Row).Value = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
                    Else
                        ' DS is cleared before the picker opens, because Activation_FrmAL1 reads
                        ' its own ACC_A rows into DS.
                        DS.Clear()
                        Activation_FrmAL1(TextValue, "", Row)
                    End If
                    DS.Clear()
                ElseIf Col = 1 And TextValue <> "" Then
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] like '%" & Replace(TextValue, "'", "''") & "%' And [Mos] = 2", "ACC_A", DS)
                    If DS.Tables("ACC_A").Rows.Count() = 1 Then
                        .Item(0, Row).Value = DS.Tables("ACC_A").Rows(0).Item("Code").ToString
                        .Item(1, Row).Value = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
                    Else
                        DS.Clear()
                        Activation_FrmAL1("", TextValue, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 3 And TextValue <> "" Then
                    ' Column 3 accepts only the text of Type1 or Type2 and mirrors the choice as 0
                    ' or 1 in column 5; any other text leaves both cells unchanged.
                    If TextValue = Type1.Text Or TextValue = Type2.Text Then
                        .Item(3, Row).Value = TextValue
                        If TextValue = Type1.Text Then
                            .Item(5, Row).Value = 0
                        ElseIf TextValue = Type2.Text Then
                            .Item(5, Row).Value = 1
                        End If
                    End If
                Else
                    .Item(Col, Row).Value = TextValue
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Commits the in-place editor of the grid chosen by Index at (Col, Row). The text box is
    ''' checked before the combo box, and only the visible one is read and then hidden. bDoNotEdit
    ''' is set back to False even when neither editor was visible, which undoes what Activation_Item
    ''' set.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Index As Integer, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Index = 2 Then
            With DG2
                If Text2.Visible Then
                    ' With Users_Check(11), column 6 holds the type and goes to Check_Wafa, so the
                    ' numeric columns are 5, 7 and above; without it, every column from 5 up is
                    ' numeric.
                    If (Col = 5 Or Col >= 7) And Users_Check(11) Then
                        ' Val keeps only the leading number of the text, so an empty or
                        ' non-numeric entry stores 0.
                        .Item(Col, Row).Value = Val(Text2.Text)
                        If Col = 5 Or Col = 7 Then
                            .Item(8, Row).Value = Math.Round(Val(.Item(5, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)
                        ElseIf Col = 8 And Val(.Item(5, Row).Value) <> 0 Then
                            .Item(7, Row).Value = Math.Round(Val(.Item(8, Row).Value) / Val(.Item(5, Row).Value), Users_Digits)
                        End If
                        SumNumbers()
                    ElseIf Col >= 5 And Not Users_Check(11) Then
                        .Item(Col, Row).Value = Val(Text2.Text)
                        If Col = 5 Or Col = 7 Then
                            .Item(8, Row).Value = Math.Round(Val(.Item(5, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)
                        ElseIf Col = 8 And Val(.Item(5, Row).Value) <> 0 Then
                            .Item(7, Row).Value = Math.Round(Val(.Item(8, Row).Value) / Val(.Item(5, Row).Value), Users_Digits)
                        End If
                        SumNumbers()
                    Else
                        Check_Wafa(Index, Text2.Text, Col, Row)
                    End If
                    Text2.Visible = False
                ElseIf ACombo2.Visible Then
                    Check_Wafa(Index, ACombo2.Text, Col, Row)
                    ACombo2.Visible = False
                End If
                bDoNotEdit = False
            End With
        ElseIf Index = 4 Then
            With DG4
                If Text4.Visible Then
                    ' Column 4 is the only numeric column of DG4; text for any other column goes
                    ' to Check_Wafa.
                    If Col = 4 Then
                        .Item(Col, Row).Value = Val(Text4.Text)
                    Else
                        Check_Wafa(Index, Text4.Text, Col, Row)
                    End If
                    Text4.Visible = False
                ElseIf ACombo4.Visible Then
                    Check_Wafa(Index, ACombo4.Text, Col, Row)
                    ACombo4.Visible = False
                End If
                bDoNotEdit = False
            End With
        End If
    End Sub

    ''' <summary>
    ''' Opens an editor over the current cell of DG2 or DG4: A = 1 uses the combo box, A = 2 the
    ''' text box, and any other A only records LastRow and LastCol. bDoNotEdit is set first and
    ''' stays True until PSetCellValue clears it.
    ''' </summary>
    Private Sub Activation_Item(ByVal Index As Integer, ByVal A As Byte)
        On Error Resume Next
        bDoNotEdit = True
        If Index = 2 Then
            LastRow = DG2.CurrentCell.RowIndex : LastCol = DG2.CurrentCell.ColumnIndex
            If A = 1 Then
                Dim MyCell As DataGridViewCell = DG2.CurrentCell
                Dim thisCellRectangle As Rectangle = DG2.GetCellDisplayRectangle(MyCell.ColumnIndex, MyCell.RowIndex, True)
                ' MaxLength is set only for the listed columns; for any other column, the combo
                ' keeps the limit from its previous use.
                If LastCol = 2 Or LastCol = 3 Then
                    ACombo2.MaxLength = 50
                ElseIf LastCol = 4 Then
                    ACombo2.MaxLength = 25
                ElseIf LastCol = 6 And Users_Check(11) Then
                    ACombo2.MaxLength = 10
                End If
                ACombo2.Size = DG2.CurrentCell.Size
                ' GetCellDisplayRectangle gives the cell's position inside the grid, so the grid's
                ' Left and Top are added to express it in the same coordinates as the grid's own
                ' position.
                ACombo2.Left = thisCellRectangle.Left + DG2.Left : ACombo2.Top = thisCellRectangle.Top + DG2.Top
                ' Copying the cell's colours makes the editor match the cell it covers.
                ACombo2.BackColor = DG2.CurrentCell.Style.BackColor
                ACombo2.ForeColor = DG2.CurrentCell.Style.ForeColor
                ACombo2.Visible = True
                ACombo2.Focus()
            ElseIf A = 2 Then
                Dim MyCell As DataGridViewCell = DG2.CurrentCell
                Dim thisCellRectangle As Rectangle = DG2.GetCellDisplayRectangle(MyCell.ColumnIndex, MyCell.RowIndex, True)
                ' The text box allows 20 characters in column 0, 50 in column 1 and 12 in every
                ' other column.
                If LastCol = 0 Then
                    Text2.MaxLength = 20
                ElseIf LastCol = 1 Then
                    Text2.MaxLength = 50
                Else
                    Text2.MaxLength = 12
                End If
                Text2.Size = DG2.CurrentCell.Size
                Text2.Left = thisCellRectangle.Left + DG2.Left : Text2.Top = thisCellRectangle.Top + DG2.Top
                Text2.BackColor = DG2.CurrentCell.Style.BackColor
                Text2.ForeColor = DG2.CurrentCell.Style.ForeColor
                Text2.Visible = True
                Text2.Focus()
            End If
        ElseIf Index = 4 Then
            LastRow = DG4.CurrentCell.RowIndex : LastCol = DG4.CurrentCell.ColumnIndex
            If A = 1 Then
                Dim MyCell As DataGridViewCell = DG4.CurrentCell
                Dim thisCellRectangle As Rectangle = DG4.GetCellDisplayRectangle(MyCell.ColumnIndex, MyCell.RowIndex, True)
                ' Only column 3 sets a combo limit, 10 characters; other columns keep the previous
                ' limit.
                If LastCol = 3 Then
                    ACombo4.MaxLength = 10
                End If
                ACombo4.Size = DG4.CurrentCell.Size
                ACombo4.Left = thisCellRectangle.Left + DG4.Left : ACombo4.Top = thisCellRectangle.Top + DG4.Top
                ACombo4.BackColor = DG4.CurrentCell.Style.BackColor
                ACombo4.ForeColor = DG4.CurrentCell.Style.ForeColor
                ACombo4.Visible = True
                ACombo4.Focus()
            ElseIf A = 2 Then
                Dim MyCell As DataGridViewCell = DG4.CurrentCell
                Dim thisCellRectangle As Rectangle = DG4.GetCellDisplayRectangle(MyCell.ColumnIndex, MyCell.RowIndex, True)
                If LastCol = 0 Then
                    Text4.MaxLength = 20
                ElseIf LastCol = 1 Then
                    Text4.MaxLength = 50
                ElseIf LastCol = 2 Then
                    Text4.MaxLength = 50
                Else
                    Text4.MaxLength = 12
                End If
                Text4.Size = DG4.CurrentCell.Size
                Text4.Left = thisCellRectangle.Left + DG4.Left : Text4.Top = thisCellRectangle.Top + DG4.Top
                Text4.BackColor = DG4.CurrentCell.Style.BackColor
                Text4.ForeColor = DG4.CurrentCell.Style.ForeColor
                Text4.Visible = True
                Text4.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows FrmALA1 modally, only when Users_CheckL(1) holds, after storing the typed code or name
    ''' in tCode and tName; the dialog's result decides how the chosen accounts reach DG4.
    ''' </summary>
    Private Sub Activation_FrmAL1(ByVal ttCode As String, ByVal ttName As String, ByVal Row As Integer)
        On Error Resume Next
        If Users_CheckL(1) Then
            Dim X As New FrmALA1
            tCode = ttCode : tName = ttName
            ' The result is compared with 6, the value of DialogResult.Yes, and with
            ' MsgBoxResult.Ok, whose value 1 equals DialogResult.OK; any other result writes
            ' nothing to the grid.
            i = X.ShowDialog(Me)
            If i = 6 Then
                ' Filling starts at the grid's current row, whose code and name are overwritten by
                ' the first account.
                Row = DG4.CurrentRow.Index
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [SSelect] = 'X' Order By [Code]", "ACC_A", DS)
                ' Every account marked with SSelect = 'X' gets its own row, in code order; each
                ' further account gets a row inserted below, so no row under it is overwritten.
                For j As Integer = 1 To DS.Tables("ACC_A").Rows.Count
                    If j > 1 Then Row = Row + 1 : DG4.Rows.Insert(Row)
                    DG4.Item(0, Row).Value = DS.Tables("ACC_A").Rows(j - 1).Item("Code").ToString
                    DG4.Item(1, Row).Value = DS.Tables("ACC_A").Rows(j - 1).Item("Name").ToString
                    ' DoEvents lets the form repaint between rows.
                    Application.DoEvents()
                Next
                DS.Clear()
            ElseIf i = MsgBoxResult.Ok Then
                ' i is reset and reused to count matches, so a row is inserted only from the
                ' second account found onward.
                i = 0
                Row = DG4.CurrentRow.Index
                ' Each row selected in the picker is looked up by Number; each account found gets
                ' its own grid row, inserted below the one before.
                For Each DRow As DataGridViewRow In X.DG.SelectedRows
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where [Number] = " & X.DG.Item(0, DRow.Index).Value, "ACC_A", DS)
                    If DS.Tables("ACC_A").Rows.Count > 0 Then
                        i = i + 1
                        If i > 1 Then Row = Row + 1 : DG4.Rows.Insert(Row)
                        DG4.Item(0, Row).Value = DS.Tables("ACC_A").Rows(0).Item("Code").ToString
                        DG4.Item(1, Row).Value = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
                        Application.DoEvents()
                    End If
                    DS.Clear()
                Next
            End If
            ' The dialog is disposed only after its selected rows have been read.
            X.Dispose()
        End If
    End Sub

End Class
