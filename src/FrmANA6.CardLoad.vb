' Loads stock items from the Stock_A table into this form's item grid and item card.
' Activation_FrmAL6 opens an item picker dialog and writes the chosen non-gathered items into DG2,
' pricing each through Get_UPrice before calling SumNumbers. pEditGrid opens the matching combo or
' text editor over a DG2 or DG4 cell and feeds it keystrokes through SendKeys. Fill_Card clears
' the card and can reset it to new-item defaults; it then fills the card from the record numbered
' NumRec, or generates a code when no such record exists. Read_TypeG1 and Read_TypeG2 fill the
' gathered-unit list TypeG1 from DS1 and TypeG2 from the card's own type boxes. DS serves as a
' scratch data set and is emptied after use.
Partial Public Class FrmANA6
    Inherits Form

    ''' <summary>
    ''' Runs only when Users_CheckL(11) is true. ttCode and ttName reach the dialog through tCode
    ''' and tName, and tGroup is emptied first. The Row argument is replaced by DG2's current row
    ''' index, so writing starts at the user's row. A Yes result reads the Stock_A rows whose
    ''' SSelect is 'X'. An OK result reads the rows selected in the dialog's DG. Any other result
    ''' writes nothing.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal Row As Integer)
        ' With errors resumed, a failing read or cell write is skipped and the loop goes on, so
        ' Frm.Dispose is still reached.
        On Error Resume Next
        If Users_CheckL(11) = True Then
            Dim Frm As New FrmALA6
            Dim Added As Boolean = False
            tCode = ttCode
            tName = ttName
            tGroup = ""
            ' i is not a local here; it holds the dialog result for the branch test below.
            i = Frm.ShowDialog(Me)
            If i = DialogResult.Yes Then
                Row = DG2.CurrentRow.Index
                ' SSP(1) is appended as further filter text after the SSelect test, and ordering
                ' by Code sets the order in which items land in the grid.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
                For j As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                    If DS.Tables("Stock_A").Rows(j - 1).Item("Gather").ToString = False Then
                        ' A new grid row is inserted only once an item has been written, so
                        ' gathered items take no grid row and no empty row is left behind.
                        If Added Then
                            Row = Row + 1
                            DG2.Rows.Insert(Row)
                            ' Moving CurrentCell onto the inserted row, keeping the same column,
                            ' keeps the grid's current row in step with Row.
                            DG2.CurrentCell = DG2.Rows(Row).Cells(DG2.CurrentCell.ColumnIndex)
                        End If
                        Added = True
                        ' Columns 0 to 4 take Code, NameA, Mensure, Color and NoTK straight from
                        ' the record.
                        DG2.Item(0, Row).Value = DS.Tables("Stock_A").Rows(j - 1).Item("Code").ToString
                        DG2.Item(1, Row).Value = DS.Tables("Stock_A").Rows(j - 1).Item("NameA").ToString
                        DG2.Item(2, Row).Value = DS.Tables("Stock_A").Rows(j - 1).Item("Mensure").ToString
                        DG2.Item(3, Row).Value = DS.Tables("Stock_A").Rows(j - 1).Item("Color").ToString
                        DG2.Item(4, Row).Value = DS.Tables("Stock_A").Rows(j - 1).Item("NoTK").ToString
                        ' Column 6 is written only when Users_Check(11) is true: a true DefType
                        ' picks Type1 and a false one picks Type2. Otherwise column 6 keeps what
                        ' it held, and that value goes into the price lookup.
                        If Users_Check(11) = True Then
                            If DS.Tables("Stock_A").Rows(j - 1).Item("DefType").ToString Then
                                DG2.Item(6, Row).Value = DS.Tables("Stock_A").Rows(j - 1).Item("Type1").ToString
                            Else
                                DG2.Item(6, Row).Value = DS.Tables("Stock_A").Rows(j - 1).Item("Type2").ToString
                            End If
                        End If
                        ' The unit price in column 7 depends on the item code, the column 6 type,
                        ' the NoTK value, LSolM, SMoney and the fixed arguments "" and True.
                        DG2.Item(7, Row).Value = Get_UPrice(DG2.Item(0, Row).Value, "", DG2.Item(6, Row).Value, DG2.Item(4, Row).Value, LSolM.Text, SMoney.Text, True)
                        ' Column 5 is not written here, so the total uses whatever it already
                        ' holds. A quantity of 3 at a price of 2.5 with Users_Digits 2 gives 7.5,
                        ' and an empty column 5 gives Val 0 and a total of 0.
                        DG2.Item(8, Row).Value = Math.Round(Val(DG2.Item(5, Row).Value) * Val(DG2.Item(7, Row).Value), Users_Digits)
                    End If
                    ' DoEvents lets the form repaint and handle input between records while a long
                    ' selection is loading.
                    System.Windows.Forms.Application.DoEvents()
                Next
                ' DS is emptied only after the loop, because the loop indexes its Stock_A rows on
                ' every pass.
                DS.Clear()
                ' SumNumbers runs once, after every item is written.
                SumNumbers()
            ElseIf i = DialogResult.OK Then
                i = 0
                Row = DG2.CurrentRow.Index
                ' Each selected dialog row gives a record Number from its column 0, and these
                ' records are read one at a time.
                For Each r As DataGridViewRow In Frm.DG.SelectedRows
                    ' The Number is joined into the SQL without quotes, so column 0 must hold a
                    ' numeric value.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & Frm.DG.Item(0, r.Index).Value, "Stock_A", DS)
                    i = i + 1
                    ' A Number with no matching record adds nothing and does not move Row.
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If DS.Tables("Stock_A").Rows(0).Item("Gather").ToString = False Then
                            If Added Then
                                Row = Row + 1
                                DG2.Rows.Insert(Row)
                                DG2.CurrentCell = DG2.Rows(Row).Cells(DG2.CurrentCell.ColumnIndex)
                            End If
                            Added = True
                            DG2.Item(0, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                            DG2.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                            DG2.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            DG2.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            DG2.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString
                            If Users_Check(11) = True Then
                                If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                    DG2.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                Else
                                    DG2.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                End If
                            End If
                            DG2.Item(7, Row).Value = Get_UPrice(DG2.Item(0, Row).Value, "", DG2.Item(6, Row).Value, DG2.Item(4, Row).Value, LSolM.Text, SMoney.Text, True)
                            DG2.Item(8, Row).Value = Math.Round(Val(DG2.Item(5, Row).Value) * Val(DG2.Item(7, Row).Value), Users_Digits)
                        End If
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    ' DS is emptied after each record, so the next pass does not start with this
                    ' record's rows still in the table.
                    DS.Clear()
                Next
                SumNumbers()
            End If
            ' Needed because a form shown with ShowDialog is not disposed when it closes.
            Frm.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Index selects the grid: 2 means DG2 with ACombo2 and Text2, and 4 means DG4 with ACombo4 and
    ''' Text4. Any other Index does nothing. Enter (13) and Escape (27) open no editor.
    ''' Activation_Item receives 1 for the combo editor and 2 for the text box. SendKeys queues keys
    ''' for whichever control has focus when they are processed, so keys are sent only after the
    ''' editor has been activated and filled.
    ''' </summary>
    Private Sub pEditGrid(ByVal Index As Integer, ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        ' Errors from the list readers or SendKeys are passed over, leaving the editor as far as
        ' it got.
        On Error Resume Next
        If Index = 2 Then
            If Not Asc(KeyCode) = 13 And Not Asc(KeyCode) = 27 Then
                ' Code 0 (F2) opens the editor with the cell's current value and the caret
                ' at the end. Any other character opens it empty and replays that character into
                ' it as the first typed key.
                If Asc(KeyCode) = 0 Then
                    ' Column 2 lists Stock_B Mensure values, column 3 lists Stock_B Color values
                    ' and column 4 uses Read_TSale. Column 6 gets the combo only when
                    ' Users_Check(11) is true, and its list depends on the row's item code in
                    ' column 0. Every other column, including column 6 without that right, uses
                    ' the text box.
                    If Col = 2 Then
                        Read_Text(ACombo2, "Stock_B", "Mensure")
                        Activation_Item(Index, 1)
                        ACombo2.Text = DG2.Item(Col, Row).Value
                    ElseIf Col = 3 Then
                        Read_Text(ACombo2, "Stock_B", "Color")
                        Activation_Item(Index, 1)
                        ACombo2.Text = DG2.Item(Col, Row).Value
                    ElseIf Col = 4 Then
                        Read_TSale(ACombo2)
                        Activation_Item(Index, 1)
                        ACombo2.Text = DG2.Item(Col, Row).Value
                    ElseIf Col = 6 And Users_Check(11) = True Then
                        Read_Type(ACombo2, DG2.Item(0, Row).Value)
                        Activation_Item(Index, 1)
                        ACombo2.Text = DG2.Item(Col, Row).Value
                    Else
                        Activation_Item(Index, 2)
                        Text2.Text = DG2.Item(Col, Row).Value
                    End If
                    SendKeys.Send("{End}")
                Else
                    If Col = 2 Then
                        Read_Text(ACombo2, "Stock_B", "Mensure")
                        Activation_Item(Index, 1)
                        ' Emptying the combo first makes the replayed key its whole text.
                        ACombo2.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 3 Then
                        Read_Text(ACombo2, "Stock_B", "Color")
                        Activation_Item(Index, 1)
                        ACombo2.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 4 Then
                        Read_TSale(ACombo2)
                        Activation_Item(Index, 1)
                        ACombo2.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 6 And Users_Check(11) = True Then
                        Read_Type(ACombo2, DG2.Item(0, Row).Value)
                        Activation_Item(Index, 1)
                        ACombo2.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    Else
                        Activation_Item(Index, 2)
                        Text2.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                        ' Only the text box gets {End} after the replayed key; the combo branches
                        ' leave the caret where that key put it.
                        SendKeys.Send("{End}")
                    End If
                End If
            End If
            ElseIf Index = 4 Then
                ' DG4 follows the same Enter, Escape and code-0 rules as DG2.
                If Not Asc(KeyCode) = 13 And Not Asc(KeyCode) = 27 Then
                    If Asc(KeyCode) = 0 Then
                        ' Column 3 of DG4 offers only the card's current Type1 and Type2 texts.
                        ' The list is rebuilt on each open, so later edits to those boxes appear;
                        ' other columns use Text4.
                        If Col = 3 Then
                            ACombo4.Items.Clear()
                            ACombo4.Items.Add(Type1.Text)
                            ACombo4.Items.Add(Type2.Text)
                            Activation_Item(Index, 1)
                            ACombo4.Text = DG4.Item(Col, Row).Value
                        Else
                            Activation_Item(Index, 2)
                            Text4.Text = DG4.Item(Col, Row).Value
                        End If
                        SendKeys.Send("{End}")
                    Else
                        If Col = 3 Then
                            ACombo4.Items.Clear()
                            ACombo4.Items.Add(Type1.Text)
                            ACombo4.Items.Add(Type2.Text)
                            Activation_Item(Index, 1)
                            ACombo4.Text = ""
                            SendKeys.Send(SendKeyText(KeyCode))
                        Else
                            Activation_Item(Index, 2)
                            Text4.Text = ""
                            SendKeys.Send(SendKeyText(KeyCode))
                            SendKeys.Send("{End}")
                        End If
                    End If
                End If
            End If
    End Sub

    ''' <summary>
    ''' DS1 must hold a Stock_A table with at least one row; this method has no error handler, so an
    ''' empty table makes Rows(0) throw. The list gets that row's Type1 and then Type2, and its
    ''' DefType text, converted to Boolean, picks which one is shown.
    ''' </summary>
    Private Sub Read_TypeG1()
        TypeG1.Items.Clear()
        TypeG1.Items.Add(DS1.Tables("Stock_A").Rows(0).Item("Type1").ToString)
        TypeG1.Items.Add(DS1.Tables("Stock_A").Rows(0).Item("Type2").ToString)
        If DS1.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
            TypeG1.Text = DS1.Tables("Stock_A").Rows(0).Item("Type1").ToString
        Else
            TypeG1.Text = DS1.Tables("Stock_A").Rows(0).Item("Type2").ToString
        End If
    End Sub
    ''' <summary>
    ''' Unlike Read_TypeG1, the choices come from the card's own Type1 and Type2 boxes rather than a
    ''' loaded record, and no selection is made.
    ''' </summary>
    Private Sub Read_TypeG2()
        TypeG2.Items.Clear()
        TypeG2.Items.Add(Type1.Text)
        TypeG2.Items.Add(Type2.Text)
    End Sub
    ''' <summary>
    ''' A true MR also resets the identity fields to new-card defaults, taking the group from
    ''' tGroup; a false MR leaves them as they are. Either way, the serials, prices, quantities,
    ''' gathered-item fields, L values and picture are cleared, and then record NumRec is read.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        If MR Then
            GCode.Text = ""
            SCode.Text = ""
            NameA.Text = ""
            NameE.Text = ""
            Quality.Text = ""
            SGroup.Text = tGroup
            Mensure.Text = ""
            VAT.Text = 0
            Source.Text = ""
            Place.Text = ""
            Maker.Text = ""
            SColor.Text = ""
            Origin.Text = ""
            ' Style is a plain field rather than a control and is reset only here. With MR false
            ' and no record found, it keeps its previous value for the colour test below.
            Style = ""
            NoPec.Text = "مخزنية"
            NoTK.Text = "آخر سعر تكلفة"
            DefType1.Checked = True
            DefType2.Checked = False
            SMoney.Text = Users_Money
            NumLow.Text = 0
            NumHigh.Text = 0
            NH.Text = 0
            NumType.Text = 1
            Type1.Text = "قطعة"
            Type2.Text = ""
        End If
        Serial1.Text = ""
        Serial2.Text = ""
        Stock.Text = ""
        Note.Text = ""
        SP.Checked = False
        Gift.Text = 0
        CodeG.Text = ""
        TypeG1.Text = ""
        NameG.Text = ""
        NumT.Text = 0
        TypeG2.Text = ""
        Gather.Checked = False
        Sale01.Text = 0
        Sale02.Text = 0
        Sale03.Text = 0
        Sale04.Text = 0
        Sale05.Text = 0
        Sale06.Text = 0
        Sale11.Text = 0
        Sale12.Text = 0
        Sale13.Text = 0
        Sale14.Text = 0
        Sale15.Text = 0
        Sale16.Text = 0
        Pur01.Text = 0
        Pur02.Text = 0
        Pur03.Text = 0
        Pur04.Text = 0
        Pur05.Text = 0
        Pur06.Text = 0
        Pur11.Text = 0
        Pur12.Text = 0
        Pur13.Text = 0
        Pur14.Text = 0
        Pur15.Text = 0
        Pur16.Text = 0
        LSale1.Text = 0
        OSale1.Text = 0
        WSale1.Text = 0
        ASale1.Text = 0
        LSale2.Text = 0
        OSale2.Text = 0
        WSale2.Text = 0
        ASale2.Text = 0
        FNum1.Text = 0
        PurF11.Text = 0
        PurF12.Text = 0
        FNum2.Text = 0
        PurF21.Text = 0
        PurF22.Text = 0
        NumG = 0
        LPurF12 = 0
        Label79.Text = "الوحدة (1)"
        Label80.Text = "الوحدة (2)"
        NumIn1.Text = 0
        NumIn2.Text = 0
        NumOut1.Text = 0
        NumOut2.Text = 0
        NumNow1.Text = 0
        NumNow2.Text = 0
        Rased1.Text = 0
        Rased2.Text = 0
        Option1.Checked = True
        SolRet.Text = "ربح المادة"
        ' The L fields keep the values as stored in the record, separate from what the user types
        ' into the boxes, so they are emptied for a card with no record.
        LCode = ""
        LNameA = ""
        LGroup = ""
        LType1 = ""
        LType2 = ""
        LRased1 = 0
        LPurF22 = 0
        Picx1.ImageLocation = ""
        Picx1.Refresh()
        ' Err is cleared first so that the test below sees only a failure of this read. On failure
        ' the card stays cleared, and Majed and the Ref calls do not run.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumRec, "Stock_A", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            LCode = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
            LNameA = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
            LGroup = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
            LType1 = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
            LType2 = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
            LRased1 = DS.Tables("Stock_A").Rows(0).Item("Rased1").ToString
            LPurF12 = DS.Tables("Stock_A").Rows(0).Item("PurF12").ToString
            LPurF22 = DS.Tables("Stock_A").Rows(0).Item("PurF22").ToString
            SCode.Text = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
            NameA.Text = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
            NameE.Text = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
            Quality.Text = DS.Tables("Stock_A").Rows(0).Item("Quality").ToString
            GCode.Text = DS.Tables("Stock_A").Rows(0).Item("GCode").ToString
            SGroup.Text = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
            Mensure.Text = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
            Source.Text = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
            Place.Text = DS.Tables("Stock_A").Rows(0).Item("Place").ToString
            Maker.Text = DS.Tables("Stock_A").Rows(0).Item("Maker").ToString
            SColor.Text = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
            Origin.Text = DS.Tables("Stock_A").Rows(0).Item("Origin").ToString
            Style = DS.Tables("Stock_A").Rows(0).Item("Style").ToString
            NoPec.Text = DS.Tables("Stock_A").Rows(0).Item("NoPec").ToString
            NoTK.Text = DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString
            SMoney.Text = DS.Tables("Stock_A").Rows(0).Item("Money").ToString
            LRMoney.Text = DS.Tables("Stock_A").Rows(0).Item("RMoney").ToString
            NumLow.Text = DS.Tables("Stock_A").Rows(0).Item("NumLow").ToString
            NumHigh.Text = DS.Tables("Stock_A").Rows(0).Item("NumHigh").ToString
            NH.Text = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
            VAT.Text = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
            SP.Checked = DS.Tables("Stock_A").Rows(0).Item("SP").ToString
            Note.Text = DS.Tables("Stock_A").Rows(0).Item("Note").ToString
            Type1.Text = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
            Serial1.Text = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
            Type2.Text = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
            Serial2.Text = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
            NumType.Text = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
            ' DefType is converted with CBool, and the two radio buttons are set as opposites so
            ' that exactly one of them reflects it.
            DefType1.Checked = CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString)
            DefType2.Checked = Not CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString)
            Gift.Text = DS.Tables("Stock_A").Rows(0).Item("Gift").ToString
            NumG = DS.Tables("Stock_A").Rows(0).Item("NumG").ToString
            CodeG.Text = DS.Tables("Stock_A").Rows(0).Item("CodeG").ToString
            TypeG1.Text = DS.Tables("Stock_A").Rows(0).Item("TypeG1").ToString
            TypeG2.Text = DS.Tables("Stock_A").Rows(0).Item("TypeG2").ToString
            NumT.Text = DS.Tables("Stock_A").Rows(0).Item("NumT").ToString
            Gather.Checked = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
            Sale01.Text = DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString
            Sale02.Text = DS.Tables("Stock_A").Rows(0).Item("Sale02").ToString
            Sale03.Text = DS.Tables("Stock_A").Rows(0).Item("Sale03").ToString
            Sale04.Text = DS.Tables("Stock_A").Rows(0).Item("Sale04").ToString
            Sale05.Text = DS.Tables("Stock_A").Rows(0).Item("Sale05").ToString
            Sale06.Text = DS.Tables("Stock_A").Rows(0).Item("Sale06").ToString
            Sale11.Text = DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString
            Sale12.Text = DS.Tables("Stock_A").Rows(0).Item("Sale12").ToString
            Sale13.Text = DS.Tables("Stock_A").Rows(0).Item("Sale13").ToString
            Sale14.Text = DS.Tables("Stock_A").Rows(0).Item("Sale14").ToString
            Sale15.Text = DS.Tables("Stock_A").Rows(0).Item("Sale15").ToString
            Sale16.Text = DS.Tables("Stock_A").Rows(0).Item("Sale16").ToString
            Pur01.Text = DS.Tables("Stock_A").Rows(0).Item("Pur01").ToString
            Pur02.Text = DS.Tables("Stock_A").Rows(0).Item("Pur02").ToString
            Pur03.Text = DS.Tables("Stock_A").Rows(0).Item("Pur03").ToString
            Pur04.Text = DS.Tables("Stock_A").Rows(0).Item("Pur04").ToString
            Pur05.Text = DS.Tables("Stock_A").Rows(0).Item("Pur05").ToString
            Pur06.Text = DS.Tables("Stock_A").Rows(0).Item("Pur06").ToString
            Pur11.Text = DS.Tables("Stock_A").Rows(0).Item("Pur11").ToString
            Pur12.Text = DS.Tables("Stock_A").Rows(0).Item("Pur12").ToString
            Pur13.Text = DS.Tables("Stock_A").Rows(0).Item("Pur13").ToString
            Pur14.Text = DS.Tables("Stock_A").Rows(0).Item("Pur14").ToString
            Pur15.Text = DS.Tables("Stock_A").Rows(0).Item("Pur15").ToString
            Pur16.Text = DS.Tables("Stock_A").Rows(0).Item("Pur16").ToString
            LSale1.Text = DS.Tables("Stock_A").Rows(0).Item("LSale1").ToString
            ASale1.Text = DS.Tables("Stock_A").Rows(0).Item("ASale1").ToString
            WSale1.Text = DS.Tables("Stock_A").Rows(0).Item("WSale1").ToString
            OSale1.Text = DS.Tables("Stock_A").Rows(0).Item("OSale1").ToString
            LSale2.Text = DS.Tables("Stock_A").Rows(0).Item("LSale2").ToString
            ASale2.Text = DS.Tables("Stock_A").Rows(0).Item("ASale2").ToString
            WSale2.Text = DS.Tables("Stock_A").Rows(0).Item("WSale2").ToString
            OSale2.Text = DS.Tables("Stock_A").Rows(0).Item("OSale2").ToString
            PurF11.Text = DS.Tables("Stock_A").Rows(0).Item("PurF11").ToString
            PurF12.Text = DS.Tables("Stock_A").Rows(0).Item("PurF12").ToString
            PurF21.Text = DS.Tables("Stock_A").Rows(0).Item("PurF21").ToString
            PurF22.Text = DS.Tables("Stock_A").Rows(0).Item("PurF22").ToString
            Rased1.Text = DS.Tables("Stock_A").Rows(0).Item("Rased1").ToString
            Rased2.Text = DS.Tables("Stock_A").Rows(0).Item("Rased2").ToString
            FileName = DS.Tables("Stock_A").Rows(0).Item("FileName").ToString
            SolRet.Text = "ربح المادة : " & DS.Tables("Stock_A").Rows(0).Item("SolRet").ToString
            ' A LastDate that CDate cannot read raises an error that the handler skips, so the
            ' title is left as it was.
            Me.Text = "بطاقة مادة /  " & DS.Tables("Stock_A").Rows(0).Item("UserName").ToString & " - " & Format(CDate(DS.Tables("Stock_A").Rows(0).Item("LastDate").ToString), R_Date)
            ' A load that fails is skipped by the handler, leaving the picture box empty as set
            ' above.
            Picx1.Load(Users_Text04 & FileName)
        Else
            ' With no record for NumRec the card is new: the title shows the current user, and a
            ' code is generated from SGroup, which a true MR has set to tGroup.
            Me.Text = "بطاقة مادة /  " & Users_UserName & " - جديد"
            SCode.Text = Read_SCode(SGroup.Text, "", "", "", True, "Stock_A")
        End If
        ' Style holds a colour in 13 characters: three-digit red at 0, green at 5 and blue at 10,
        ' with ';' at 3 and 8. For example, "255; 128; 000" gives red 255, green 128 and blue 0. A
        ' 13-character Style without both semicolons leaves LColor unchanged, and any other length
        ' resets it to white.
        If Style.Length = 13 Then
            If Style.Substring(3, 1) = ";" And Style.Substring(8, 1) = ";" Then
                LColor.BackColor = System.Drawing.Color.FromArgb(CInt(Style.Substring(0, 3)), CInt(Style.Substring(5, 3)), CInt(Style.Substring(10, 3)))
            End If
        Else
            LColor.BackColor = System.Drawing.Color.White
        End If
        ' DS is emptied before Majed and the four Ref calls, which run after every control is set,
        ' for both loaded and new cards.
        DS.Clear()
        Majed()
        Ref(1)
        Ref(2)
        Ref(3)
        Ref(4)
    End Sub
End Class
