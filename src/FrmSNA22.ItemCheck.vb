' Loads saved rows into the form's grids and commits values typed into the floating cell editors.
' Ref rebuilds DG1 from Stock_G for NumRec or DG2 from ACC_E for NumQ. Activation_Item places
' Text1 or ACombo1 over the current DG1 cell and sets bDoNotEdit; PSetCellValue later reads that
' editor back, validates numeric columns, passes text columns to Check_Wafa, then hides the editor
' and clears bDoNotEdit, so the two are used as a pair. Check_Wafa resolves a typed item name or
' unit type against Stock_A and falls back to the Activation_FrmAL6 picker when a name does not
' match exactly one item.
Partial Public Class FrmSNA22
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index 1 reloads DG1 and Index 2 reloads DG2; any other value does nothing.
    ''' </summary>
    Private Sub Ref(ByVal Index As Integer)
        On Error Resume Next
        ' Starts at -1 and is incremented before use, so it equals both the new grid row index and
        ' the matching record index.
        Dim c As Integer = -1
        If Index = 1 Then
            With DG1
                Dim RowNumb As Integer
                RowNumb = .RowCount - 1

                ' Removing row 0 once per existing row empties the grid whatever its size.
                For i As Integer = 0 To RowNumb
                    .Rows.RemoveAt(0)
                Next

                ' When Users_Check(11) is false columns 5 to 9 hold different fields, so their
                ' headers are reassigned from Caption2_List to match the fill below.
                If Users_Check(11) = False Then
                    .Columns(5).HeaderText = Caption2_List.Items(6)
                    .Columns(6).HeaderText = Caption2_List.Items(7)
                    .Columns(7).HeaderText = Caption2_List.Items(5)
                    .Columns(8).HeaderText = Caption2_List.Items(9)
                    .Columns(9).HeaderText = Caption2_List.Items(8)
                End If

                DG_Size()

                ' Only rows of document NumRec whose TypeE is empty are loaded, in Num order.
                Read_To_DataSet("SELECT * FROM [Stock_G] " & _
                                "Where [Number] = " & CStr(NumRec) & " And [TypeE] = '' " & _
                                "Order By [Num]", "Stock_G", DS)
                For i As Integer = 1 To DS.Tables("Stock_G").Rows.Count
                    ' The grid grows by one row per record, so row c exists before its cells are
                    ' written.
                    .RowCount = .RowCount + 1
                    c += 1
                    ' Row headers are numbered from 1, so record 0 shows as row 1.
                    .Rows(c).HeaderCell.Value = (c + 1).ToString
                    .Item(0, c).Value = DS.Tables("Stock_G").Rows(c).Item("Stock").ToString
                    .Item(1, c).Value = DS.Tables("Stock_G").Rows(c).Item("SGroup").ToString
                    .Item(2, c).Value = DS.Tables("Stock_G").Rows(c).Item("Code").ToString
                    .Item(3, c).Value = DS.Tables("Stock_G").Rows(c).Item("Name").ToString
                    .Item(4, c).Value = DS.Tables("Stock_G").Rows(c).Item("BarCode").ToString
                    If Users_Check(11) = True Then
                        .Item(5, c).Value = DS.Tables("Stock_G").Rows(c).Item("Serial").ToString
                        .Item(6, c).Value = DS.Tables("Stock_G").Rows(c).Item("Mensure").ToString
                        .Item(7, c).Value = DS.Tables("Stock_G").Rows(c).Item("Color").ToString
                        .Item(8, c).Value = DS.Tables("Stock_G").Rows(c).Item("Qty").ToString
                        .Item(9, c).Value = DS.Tables("Stock_G").Rows(c).Item("Type").ToString
                    Else
                        .Item(5, c).Value = DS.Tables("Stock_G").Rows(c).Item("Mensure").ToString
                        .Item(6, c).Value = DS.Tables("Stock_G").Rows(c).Item("Color").ToString
                        .Item(7, c).Value = DS.Tables("Stock_G").Rows(c).Item("Serial").ToString
                        .Item(8, c).Value = DS.Tables("Stock_G").Rows(c).Item("Type").ToString
                        .Item(9, c).Value = DS.Tables("Stock_G").Rows(c).Item("Qty").ToString
                    End If
                    .Item(10, c).Value = DS.Tables("Stock_G").Rows(c).Item("Discount").ToString
                    .Item(11, c).Value = DS.Tables("Stock_G").Rows(c).Item("VAT").ToString
                    .Item(12, c).Value = DS.Tables("Stock_G").Rows(c).Item("UPrice").ToString
                    .Item(13, c).Value = DS.Tables("Stock_G").Rows(c).Item("Total").ToString
                    .Item(14, c).Value = DS.Tables("Stock_G").Rows(c).Item("TVAT").ToString
                    .Item(15, c).Value = DS.Tables("Stock_G").Rows(c).Item("Note").ToString
                    ' Column 16 is looked up from the item code and the value in column 9, which
                    ' is the unit type in one layout and the quantity in the other.
                    .Item(16, c).Value = Read_NameE(.Item(2, c).Value, .Item(9, c).Value)
                    If Users_Check(11) = True Then
                        .Item(17, c).Value = Read_Balance(.Item(2, c).Value, .Item(0, c).Value, .Item(6, c).Value, .Item(7, c).Value, .Item(9, c).Value, Pay)
                    Else
                        .Item(17, c).Value = Read_Balance(.Item(2, c).Value, .Item(0, c).Value, .Item(5, c).Value, .Item(6, c).Value, "", Pay)
                    End If
                    ' Column 18 takes the tKg field as it stands after the calls above.
                    .Item(18, c).Value = tKg
                Next

                ' Fifty empty rows are appended so new lines can be typed after the loaded ones.
                .RowCount = .RowCount + 50
                ' Only this table is cleared, leaving other tables in DS in place.
                DS.Tables("Stock_G").Clear()
            End With
        ElseIf Index = 2 Then
            With DG2
                Dim RowNumb1 As Integer
                RowNumb1 = .RowCount - 1

                For i As Integer = 0 To RowNumb1
                    .Rows.RemoveAt(0)
                Next
                Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & CStr(NumQ) & " " & _
                "Order By [Num]", "ACC_E", DS)
                For i As Integer = 1 To DS.Tables("ACC_E").Rows.Count
                    .RowCount = .RowCount + 1
                    c += 1
                    .Item(0, c).Value = DS.Tables("ACC_E").Rows(c).Item("Maden").ToString
                    .Item(1, c).Value = DS.Tables("ACC_E").Rows(c).Item("Daen").ToString
                    .Item(2, c).Value = DS.Tables("ACC_E").Rows(c).Item("Code").ToString
                    .Item(3, c).Value = DS.Tables("ACC_E").Rows(c).Item("Name").ToString
                    .Item(4, c).Value = DS.Tables("ACC_E").Rows(c).Item("Note").ToString
                    .Item(5, c).Value = DS.Tables("ACC_E").Rows(c).Item("SNumDoc").ToString
                    ' Currency and rate columns are filled only when the entry's Money differs
                    ' from SMoney.Text; an entry in the form's own currency shows them empty.
                    If DS.Tables("ACC_E").Rows(c).Item("Money").ToString <> SMoney.Text Then
                        .Item(6, c).Value = DS.Tables("ACC_E").Rows(c).Item("Money").ToString
                        .Item(7, c).Value = DS.Tables("ACC_E").Rows(c).Item("SolM").ToString
                    Else
                        .Item(6, c).Value = ""
                        .Item(7, c).Value = ""
                    End If
                    .Item(8, c).Value = DS.Tables("ACC_E").Rows(c).Item("RMoney").ToString
                    .Item(9, c).Value = DS.Tables("ACC_E").Rows(c).Item("NumDoc").ToString
                    .Item(10, c).Value = DS.Tables("ACC_E").Rows(c).Item("NumInv").ToString
                Next
                .RowCount = .RowCount + 50
                DS.Tables("ACC_E").Clear()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Commits text for column 3 (item name) or column 9 (unit type) with a Stock_A lookup; any
    ''' other column stores the text unchanged.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' Errors jump to the handler below, which clears DS and shows the message instead of
        ' skipping lines.
        On Error GoTo Check_Wafa_Error
        With DG1
            ' A name is searched only when the row has no item code yet, so retyping the name on a
            ' filled row does not replace the item.
            If Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' Quotes in the typed text are doubled so they stay inside the LIKE pattern, which
                ' matches the text anywhere in NameA or NameE.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & Replace(TextValue, "'", "''") & "%' Or [NameE] like '%" & Replace(TextValue, "'", "''") & "%')" & SSP(1), "Stock_A", DS)
                ' Exactly one match fills the row directly; zero or several matches go to the
                ' picker below.
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then
                        .Item(0, Row).Value = Users_Stock
                    End If
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If Users_Check(11) = True Then
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        ' A row without a quantity gets 1 so the price and totals are not zero.
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        End If
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        .Item(16, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay)
                        .Item(18, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Else
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        Else
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                        ' With the default quantity 1 and NumType 6, column 9 becomes 6.
                        .Item(9, Row).Value = Math.Round((Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value)), Users_Digits)
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        End If
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        .Item(16, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay)
                        .Item(18, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    End If
                    Sum_Qty(Col, Row)
                Else
                    ' DS is emptied before the picker opens because Activation_FrmAL6 runs its own
                    ' queries into it; the typed text and the row's group are passed as the search
                    ' start.
                    DS.Clear()
                    Activation_FrmAL6("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 9 And TextValue <> "" And .Item(2, Row).Value <> "" And Users_Check(11) = True Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Row).Value & ""), "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    ' Only Type1 or Type2 of this item are accepted; anything else reverts to the
                    ' default type chosen by DefType.
                    If TextValue = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString Then
                        .Item(9, Row).Value = TextValue
                    Else
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                        End If
                    End If
                    ' Price, balance and column 18 are recomputed because they depend on the unit
                    ' type.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay)
                    .Item(18, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                End If
                DS.Clear()
            Else
                .Item(Col, Row).Value = TextValue
            End If
        End With
        Exit Sub
Check_Wafa_Error:
        ' Clears DS so a failed lookup does not leave stale rows for the next query.
        DS.Clear()
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
    End Sub

    ''' <summary>
    ''' Reads the visible editor back into cell (Col, Row); numeric columns are stored as numbers
    ''' and checked, other columns go through Check_Wafa.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        Dim bOk As Boolean, bLow1 As Boolean, bLow2 As Boolean
        With DG1
            If Text1.Visible = True Then
                ' In the Users_Check(11) layout the numeric columns are 8 and 10 to 14; in the
                ' other layout they are 7 to 14.
                If (Col = 8 Or (Col >= 10 And Col <= 14)) And Users_Check(11) = True Then
                    ' With Users_EmpChk(94) on and Users_CheckL(0) off, a quantity above the
                    ' balance in column 17 is refused and the cell's previous value is put back
                    ' before storing.
                    If Users_EmpChk(94) = True And Col = 8 And Users_CheckL(0) = False Then
                        If Val(Text1.Text) > .Item(17, Row).Value Then
                            MsgBox("الكمية المطلوبة أكثر من الكمية المتوفرة في المستودع", MsgBoxStyle.Exclamation, STitle)
                            Text1.Text = .Item(Col, Row).Value
                        End If
                    End If
                    ' Val keeps a leading number and drops the rest, so "12abc" stores 12 and
                    ' non-numeric text stores 0.
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                    ' With Users_Check(18) on, editing column 10, 12 or 13 checks the unit price
                    ' in column 12 against the item's minimum.
                    If Users_Check(18) = True And (Col = 10 Or Col = 12 Or Col = 13) And Users_CheckL(0) = False Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Row).Value & ""), "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        bOk = False : bOk = DS.Tables("Stock_A").Rows.Count > 0
                        If bOk Then
                            ' The minimum depends on the row's unit type: Sale01 applies when it
                            ' equals Type1 and Sale11 when it equals Type2; with Sale01 50 and a
                            ' price of 45 on Type1 the price is reset to 50 and totals recomputed.
                            bLow1 = False : bLow1 = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = .Item(9, Row).Value And Val(DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString) > Val(.Item(12, Row).Value)
                            bLow2 = False : bLow2 = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = .Item(9, Row).Value And Val(DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString) > Val(.Item(12, Row).Value)
                            If bLow1 Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString
                                Sum_Qty(Col, Row)
                            ElseIf bLow2 Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString
                                Sum_Qty(Col, Row)
                            End If
                        End If
                        DS.Clear()
                    End If
                ElseIf Col >= 7 And Col <= 14 And Users_Check(11) = False Then
                    If Users_EmpChk(94) = True And Col = 7 And Users_CheckL(0) = False Then
                        If Val(Text1.Text) > .Item(17, Row).Value Then
                            MsgBox("الكمية المطلوبة أكثر من الكمية المتوفرة في المستودع", MsgBoxStyle.Exclamation, STitle)
                            Text1.Text = .Item(Col, Row).Value
                        End If
                    End If
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                    If Users_Check(18) = True And (Col = 10 Or Col = 12 Or Col = 13) And Users_CheckL(0) = False Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Row).Value & ""), "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        bOk = False : bOk = DS.Tables("Stock_A").Rows.Count > 0
                        If bOk Then
                            ' This layout has no unit-type column, so DefType alone decides
                            ' whether Sale01 or Sale11 is the minimum.
                            bLow1 = False : bLow1 = DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True And Val(DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString) > Val(.Item(12, Row).Value)
                            bLow2 = False : bLow2 = DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = False And Val(DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString) > Val(.Item(12, Row).Value)
                            If bLow1 Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString
                                Sum_Qty(Col, Row)
                            ElseIf bLow2 Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString
                                Sum_Qty(Col, Row)
                            End If
                        End If
                        DS.Clear()
                    End If
                Else
                    Check_Wafa(Text1.Text, Col, Row)
                End If
                ' The editor is hidden only after its text has been used, since Check_Wafa reads
                ' the text passed in.
                Text1.Visible = False
            ElseIf ACombo1.Visible = True Then
                Check_Wafa(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If

            ' Clears the flag set by Activation_Item, ending the edit whether or not a value was
            ' stored.
            bDoNotEdit = False
        End With
    End Sub

    ''' <summary>
    ''' A = 1 opens ACombo1 and A = 2 opens Text1 over the current DG1 cell, recording LastRow and
    ''' LastCol and setting bDoNotEdit until PSetCellValue clears it.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        bDoNotEdit = True
        LastRow = DG1.CurrentCell.RowIndex
        LastCol = DG1.CurrentCell.ColumnIndex
        If A = 1 Then
            Dim aRect As Rectangle
            Dim CurrentCell As DataGridViewCell = DG1.CurrentCell
            aRect = Me.DG1.GetCellDisplayRectangle(CurrentCell.ColumnIndex, CurrentCell.RowIndex, True)

            ' Columns with no branch here keep whatever MaxLength the combo had from its last use.
            If LastCol = 0 Or LastCol = 1 Then
                ACombo1.MaxLength = 50
            ElseIf LastCol = 5 And Users_Check(11) = True Then
                ACombo1.MaxLength = 30
            ElseIf (LastCol = 6 Or LastCol = 7) And Users_Check(11) = True Then
                ACombo1.MaxLength = 50
            ElseIf (LastCol = 5 Or LastCol = 6) And Users_Check(11) = False Then
                ACombo1.MaxLength = 50
            ElseIf LastCol = 9 And Users_Check(11) = True Then
                ACombo1.MaxLength = 10
            End If

            With ACombo1
                .Size = DG1.CurrentCell.Size
                ' The horizontal position is mirrored within the grid: with DG1 800 wide at Left
                ' 10 and a cell at Left 100 of width 80, the editor's Left is 800 - 80 - 100 + 10
                ' = 630.
                .Left = DG1.Width - aRect.Width - aRect.Left + DG1.Left
                .Top = aRect.Top + DG1.Top
                .BackColor = DG1.CurrentCell.Style.BackColor
                .ForeColor = DG1.CurrentCell.Style.ForeColor
                .Visible = True
                .Focus()
            End With
        ElseIf A = 2 Then
            Dim aRect As Rectangle
            Dim CurrentCell As DataGridViewCell = DG1.CurrentCell
            aRect = Me.DG1.GetCellDisplayRectangle(CurrentCell.ColumnIndex, CurrentCell.RowIndex, True)
            If LastCol = 2 Then
                Text1.MaxLength = 20
            ElseIf LastCol = 3 Or LastCol = 15 Then
                Text1.MaxLength = 50
            ElseIf LastCol = 4 Then
                Text1.MaxLength = 30
            Else
                ' Numeric and other short columns default to a 12-character limit.
                Text1.MaxLength = 12
            End If

            With Text1
                .Size = DG1.CurrentCell.Size
                .Left = DG1.Width - aRect.Width - aRect.Left + DG1.Left
                .Top = aRect.Top + DG1.Top
                .BackColor = DG1.CurrentCell.Style.BackColor
                .ForeColor = DG1.CurrentCell.Style.ForeColor
                .Visible = True
                .Focus()
            End With
        End If
    End Sub

End Class
