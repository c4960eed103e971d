' Loads saved invoice lines and journal entries into the form's two grids, and commits values
' typed into DG1's floating editors. Activation_Item places Text1 or ACombo1 over the current cell
' and sets bDoNotEdit. PSetCellValue later reads the editor back, checks quantity against balance
' and price against item minimums, writes the cell, hides the editor and clears bDoNotEdit.
' Entries it does not handle go to Check_Wafa, which resolves a typed name to an item or opens the
' item picker. Ref rebuilds DG1 from Stock_G or DG2 from ACC_E, and all lookups share the
' form-level DS.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports System.Management
Partial Public Class FrmSNE22
    Inherits System.Windows.Forms.Form

#Region "Reference"

    ''' <summary>
    ''' Index 1 reloads DG1 with the lines of invoice NumRec, and Index 2 reloads DG2 with journal
    ''' entry NumQ; any other Index does nothing.
    ''' </summary>
    Private Sub Ref(ByVal Index As Integer)
        On Error Resume Next
        ' A starts at -1 and is raised before each use, so grid row A and data row A stay aligned.
        Dim A As Integer = -1, i, RRow, cRow As Integer
        If Index = 1 Then
            With DG1
                ' Removes row 0 once for each existing row, which empties the grid whatever its
                ' size.
                For i = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next i
                ' Without Users_Check(11), columns 5 to 9 get captions from Caption2_List that
                ' match the column order filled below.
                If Not Users_Check(11) Then
                    .Columns(5).HeaderText = Caption2_List.Items(6)
                    .Columns(6).HeaderText = Caption2_List.Items(7)
                    .Columns(7).HeaderText = Caption2_List.Items(5)
                    .Columns(8).HeaderText = Caption2_List.Items(9)
                    .Columns(9).HeaderText = Caption2_List.Items(8)
                End If
                DG_Size()
                ' Only lines whose TypeE is empty are loaded, in Num order.
                Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
                For RRow = 1 To DS.Tables("Stock_G").Rows.Count
                    .RowCount += 1 : A += 1
                    .Rows(A).HeaderCell.Value = (A + 1).ToString
                    .Item(0, A).Value = DS.Tables("Stock_G").Rows(A)("Stock").ToString
                    .Item(1, A).Value = DS.Tables("Stock_G").Rows(A)("SGroup").ToString
                    .Item(2, A).Value = DS.Tables("Stock_G").Rows(A)("Code").ToString
                    .Item(3, A).Value = DS.Tables("Stock_G").Rows(A)("Name").ToString
                    .Item(4, A).Value = DS.Tables("Stock_G").Rows(A)("BarCode").ToString
                    ' With Users_Check(11), columns 5 to 9 are Serial, Mensure, Color, Qty, Type;
                    ' otherwise they are Mensure, Color, Serial, Type, Qty.
                    If Users_Check(11) Then
                        .Item(5, A).Value = DS.Tables("Stock_G").Rows(A)("Serial").ToString
                        .Item(6, A).Value = DS.Tables("Stock_G").Rows(A)("Mensure").ToString
                        .Item(7, A).Value = DS.Tables("Stock_G").Rows(A)("Color").ToString
                        .Item(8, A).Value = DS.Tables("Stock_G").Rows(A)("Qty").ToString
                        .Item(9, A).Value = DS.Tables("Stock_G").Rows(A)("Type").ToString
                    Else
                        .Item(5, A).Value = DS.Tables("Stock_G").Rows(A)("Mensure").ToString
                        .Item(6, A).Value = DS.Tables("Stock_G").Rows(A)("Color").ToString
                        .Item(7, A).Value = DS.Tables("Stock_G").Rows(A)("Serial").ToString
                        .Item(8, A).Value = DS.Tables("Stock_G").Rows(A)("Type").ToString
                        .Item(9, A).Value = DS.Tables("Stock_G").Rows(A)("Qty").ToString
                    End If
                    .Item(10, A).Value = DS.Tables("Stock_G").Rows(A)("Discount").ToString
                    .Item(11, A).Value = DS.Tables("Stock_G").Rows(A)("VAT").ToString
                    .Item(12, A).Value = DS.Tables("Stock_G").Rows(A)("UPrice").ToString
                    .Item(13, A).Value = DS.Tables("Stock_G").Rows(A)("Total").ToString
                    .Item(14, A).Value = DS.Tables("Stock_G").Rows(A)("TVAT").ToString
                    .Item(15, A).Value = DS.Tables("Stock_G").Rows(A)("Note").ToString
                    ' The English name is looked up again from the code and type instead of being
                    ' read from the saved line.
                    .Item(16, A).Value = Read_NameE(.Item(2, A).Value, If(Users_Check(11), .Item(9, A).Value, .Item(8, A).Value))
                    If Users_Check(11) Then
                        .Item(17, A).Value = Read_Balance(.Item(2, A).Value, .Item(0, A).Value, .Item(6, A).Value, .Item(7, A).Value, .Item(9, A).Value, Pay)
                    Else
                        .Item(17, A).Value = Read_Balance(.Item(2, A).Value, .Item(0, A).Value, .Item(5, A).Value, .Item(6, A).Value, "", Pay)
                    End If
                    ' Column 18 takes the form field tKg as it stands, not a value from the line.
                    .Item(18, A).Value = tKg
                Next RRow
                ' Adds 50 empty rows after the loaded lines so entry can continue below them.
                .RowCount += 50
                DS.Tables("Stock_G").Clear()
            End With
        ElseIf Index = 2 Then
            With DG2
                For i = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next i
                Call Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumQ & " Order By [Num]", "ACC_E", DS)
                For cRow = 1 To DS.Tables("ACC_E").Rows.Count
                    .RowCount += 1 : A += 1
                    .Item(0, A).Value = DS.Tables("ACC_E").Rows(A)("Maden").ToString
                    .Item(1, A).Value = DS.Tables("ACC_E").Rows(A)("Daen").ToString
                    .Item(2, A).Value = DS.Tables("ACC_E").Rows(A)("Code").ToString
                    .Item(3, A).Value = DS.Tables("ACC_E").Rows(A)("Name").ToString
                    .Item(4, A).Value = DS.Tables("ACC_E").Rows(A)("Note").ToString
                    .Item(5, A).Value = DS.Tables("ACC_E").Rows(A)("SNumDoc").ToString
                    ' Columns 6 and 7 show Money and SolM only when the entry's currency text
                    ' differs from the form's SMoney; for the form's own currency they stay blank.
                    If DS.Tables("ACC_E").Rows(A)("Money").ToString <> SMoney.Text Then
                        .Item(6, A).Value = DS.Tables("ACC_E").Rows(A)("Money").ToString
                        .Item(7, A).Value = DS.Tables("ACC_E").Rows(A)("SolM").ToString
                    Else
                        .Item(6, A).Value = "" : .Item(7, A).Value = ""
                    End If
                    .Item(8, A).Value = DS.Tables("ACC_E").Rows(A)("RMoney").ToString
                    .Item(9, A).Value = DS.Tables("ACC_E").Rows(A)("NumDoc").ToString
                    .Item(10, A).Value = DS.Tables("ACC_E").Rows(A)("NumInv").ToString
                Next cRow
                .RowCount += 50
                DS.Tables("ACC_E").Clear()
            End With
        End If
    End Sub

    ''' <summary>
    ''' A name typed in column 3 of a row with no code is searched in Stock_A. A type entered in
    ''' column 9 of an existing item is checked in the Users_Check(11) layout. Any other entry is
    ''' stored as typed.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' Unlike the other handlers here, errors jump to the handler at the end, which empties DS
        ' and shows the message.
        On Error GoTo Check_Wafa_Error
        With DG1
            If (Col = 3 And Not TextValue = "") And (.Item(2, Row).Value = "") Then
                ' Matches the text anywhere in NameA or NameE; single quotes are doubled so a name
                ' with an apostrophe stays inside the SQL string literal.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & Replace(TextValue, "'", "''") & "%' Or [NameE] like '%" & Replace(TextValue, "'", "''") & "%')" & SSP(1), "Stock_A", DS)
                ' Exactly one match fills the row directly; zero or several matches go to the
                ' picker, with the typed text as its name filter and the row's group.
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) Then
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        ' A quantity of 0 or empty becomes 1 so the new line has a usable
                        ' quantity.
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Not Users_ACC_T_VAT = 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        End If
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        .Item(16, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                        .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay)
                        .Item(18, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Else
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        ' The same default applies in this layout, where quantity is column 7.
                        ' Example: an empty quantity becomes 1, and with NumType 12 column 9
                        ' becomes 12.
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Not Users_ACC_T_VAT = 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        End If
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        .Item(16, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                        .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay)
                        .Item(18, Row).Value = Read_KG(DS, 0, DS.Tables("Stock_A").Rows(0)("Type1").ToString)
                    End If
                    Call Sum_Qty(Col, Row)
                Else
                    ' DS is emptied before the picker runs because Activation_FrmAL6 reads into
                    ' the same data set.
                    DS.Clear()
                    Call Activation_FrmAL6("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf (Col = 9 And Not TextValue = "") And (Not .Item(2, Row).Value = "") And Users_Check(11) Then
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    ' A type equal to Type1 or Type2 is kept; anything else is replaced by the
                    ' default that DefType selects. Example: Type1 "BOX", Type2 "PC", typed "KG"
                    ' with DefType true gives "BOX".
                    If TextValue = DS.Tables("Stock_A").Rows(0)("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0)("Type2").ToString Then
                        .Item(9, Row).Value = TextValue
                    Else
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                        End If
                    End If
                    ' Price, balance and weight are refreshed for the final type before the row is
                    ' retotalled.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay)
                    .Item(18, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                End If
                DS.Clear()
            Else
                ' Entries outside the two lookup cases are written to the cell unchanged.
                .Item(Col, Row).Value = TextValue
            End If
        End With
        Exit Sub
Check_Wafa_Error:
        DS.Clear()
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
    End Sub

    ''' <summary>
    ''' Numeric columns (8 and 10 to 14 with Users_Check(11), 7 to 14 without) are stored with Val
    ''' and retotalled here; other columns go through Check_Wafa. The method always ends by clearing
    ''' bDoNotEdit, which Activation_Item set.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        Dim bOk As Boolean, bLow1 As Boolean, bLow2 As Boolean
        With DG1
            If Text1.Visible Then
                If ((Col = 8 Or (Col >= 10 And Col <= 14)) And Users_Check(11)) Then
                    ' When Users_EmpChk(94) holds and Users_CheckL(0) does not, a quantity above
                    ' column 17's balance is refused with a message and the old value is restored.
                    ' Example: balance 5 and typed 8 keep the previous quantity.
                    If Users_EmpChk(94) And Col = 8 And Not Users_CheckL(0) Then
                        If Val(Text1.Text) > .Item(17, Row).Value Then
                            MsgBox("The required quantity is more than available in warehouse", MsgBoxStyle.Exclamation, STitle)
                            Text1.Text = .Item(Col, Row).Value
                        End If
                    End If
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Call Sum_Qty(Col, Row)
                    ' When Users_Check(18) holds and Users_CheckL(0) does not, a change in column
                    ' 10, 12 or 13 is followed by a check of the unit price against the item's
                    ' minimum.
                    If Users_Check(18) And (Col = 10 Or Col = 12 Or Col = 13) And Not Users_CheckL(0) Then
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Row).Value), "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        ' Presetting False means that if the next assignment fails under On Error
                        ' Resume Next, the flag stays False and no check runs.
                        bOk = False : bOk = DS.Tables("Stock_A").Rows.Count > 0
                        If bOk Then
                            ' The row's type decides the minimum: Sale01 when it equals Type1,
                            ' Sale11 when it equals Type2. Example: Sale01 10 and price 8 set
                            ' bLow1, and the price is raised to 10 and the row retotalled.
                            bLow1 = False : bLow1 = DS.Tables("Stock_A").Rows(0)("Type1").ToString = .Item(9, Row).Value And Val(DS.Tables("Stock_A").Rows(0)("Sale01").ToString) > Val(.Item(12, Row).Value)
                            bLow2 = False : bLow2 = DS.Tables("Stock_A").Rows(0)("Type2").ToString = .Item(9, Row).Value And _
                            Val(DS.Tables("Stock_A").Rows(0)("Sale11").ToString) > Val(.Item(12, Row).Value)
                            If bLow1 Then
                                MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0)("Sale01").ToString
                                Call Sum_Qty(Col, Row)
                            ElseIf bLow2 Then
                                MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0)("Sale11").ToString
                                Call Sum_Qty(Col, Row)
                            End If
                        End If
                        DS.Clear()
                    End If
                ElseIf (Col >= 7 And Col <= 14) And Not Users_Check(11) Then
                    If Users_EmpChk(94) And Col = 7 And Not Users_CheckL(0) Then
                        If Val(Text1.Text) > .Item(17, Row).Value Then
                            MsgBox("The required quantity is more than available in warehouse", MsgBoxStyle.Exclamation, STitle)
                            Text1.Text = .Item(Col, Row).Value
                        End If
                    End If
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Call Sum_Qty(Col, Row)
                    If Users_Check(18) And (Col = 10 Or Col = 12 Or Col = 13) And Not Users_CheckL(0) Then
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Row).Value), "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        bOk = False : bOk = DS.Tables("Stock_A").Rows.Count > 0
                        If bOk Then
                            ' With no type column, DefType decides the minimum: Sale01 when true,
                            ' Sale11 when false.
                            bLow1 = False : bLow1 = DS.Tables("Stock_A").Rows(0)("DefType").ToString And _
                            Val(DS.Tables("Stock_A").Rows(0)("Sale01").ToString) > Val(.Item(12, Row).Value)
                            bLow2 = False : bLow2 = Not CBool(DS.Tables("Stock_A").Rows(0)("DefType").ToString) And _
                            Val(DS.Tables("Stock_A").Rows(0)("Sale11").ToString) > Val(.Item(12, Row).Value)
                            If bLow1 Then
                                MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0)("Sale01").ToString
                                Call Sum_Qty(Col, Row)
                            ElseIf bLow2 Then
                                MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0)("Sale11").ToString
                                Call Sum_Qty(Col, Row)
                            End If
                        End If
                        DS.Clear()
                    End If
                Else
                    ' Non-numeric columns such as item name or code go through the lookups in
                    ' Check_Wafa.
                    Call Check_Wafa(Text1.Text, Col, Row)
                End If
                Text1.Visible = False
            ElseIf ACombo1.Visible Then
                Call Check_Wafa(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
            ' Clears the flag raised in Activation_Item once the edit is committed.
            bDoNotEdit = False
        End With
    End Sub

    ''' <summary>
    ''' A = 1 shows ACombo1 and A = 2 shows Text1 over DG1's current cell. Any other value only sets
    ''' bDoNotEdit, LastRow and LastCol, which record where the edit began.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        bDoNotEdit = True
        LastRow = DG1.CurrentCell.RowIndex : LastCol = DG1.CurrentCell.ColumnIndex
        If A = 1 Then
            With DG1.CurrentCell
                ' GetCellDisplayRectangle is relative to the grid, so adding DG1.Left and Top
                ' places the editor in the grid's container coordinates; this holds while the
                ' editor shares DG1's parent.
                Dim Rec As Rectangle = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' A column not listed keeps whatever MaxLength the combo had from its previous
                ' use.
                If LastCol = 0 Or LastCol = 1 Then
                    ACombo1.MaxLength = 50
                ElseIf LastCol = 5 And Users_Check(11) Then
                    ACombo1.MaxLength = 30
                ElseIf (LastCol = 6 Or LastCol = 7) And Users_Check(11) Then
                    ACombo1.MaxLength = 50
                ElseIf (LastCol = 5 Or LastCol = 6) And Not Users_Check(11) Then
                    ACombo1.MaxLength = 50
                ElseIf LastCol = 9 And Users_Check(11) Then
                    ACombo1.MaxLength = 10
                End If
                ACombo1.Size = DG1.CurrentCell.Size
                ACombo1.Left = Rec.Left + DG1.Left
                ACombo1.Top = Rec.Top + DG1.Top
                ACombo1.BackColor = DG1.CurrentCell.Style.BackColor
                ACombo1.ForeColor = DG1.CurrentCell.Style.ForeColor
                ACombo1.Visible = True
                ACombo1.Focus()
            End With
        ElseIf A = 2 Then
            With DG1.CurrentCell
                Dim Rec As Rectangle = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' The code column allows 20 characters, the name and note columns 50, the serial
                ' column 30, and every other column 12.
                If LastCol = 2 Then
                    Text1.MaxLength = 20
                ElseIf LastCol = 3 Or LastCol = 15 Then
                    Text1.MaxLength = 50
                ElseIf LastCol = 4 Then
                    Text1.MaxLength = 30
                Else
                    Text1.MaxLength = 12
                End If
                ' The editor takes the cell's size and colours so it sits exactly over the cell
                ' being edited.
                Text1.Size = DG1.CurrentCell.Size
                Text1.Left = Rec.Left + DG1.Left
                Text1.Top = Rec.Top + DG1.Top
                Text1.BackColor = DG1.CurrentCell.Style.BackColor
                Text1.ForeColor = DG1.CurrentCell.Style.ForeColor
                Text1.Visible = True
                Text1.Focus()
            End With
        End If
    End Sub

#End Region

End Class
