' Fills the product card form and its invoice-style grids from the Stock_A table.
' Activation_FrmAL6 opens a product picker and writes each chosen product into consecutive DG2
' rows with its price and line total. pEditGrid opens a combo or text editor over a DG2 or DG4
' cell, loading its choices first. Fill_Card resets the card's controls, loads the record whose
' Number is NumRec, and then calls Majed and Ref(1) to Ref(4). The members share the form-level
' DataSets DS and DS1 and fields such as tGroup, NumRec and Style.
Imports System.Data.OleDb
Imports ADODB
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class FrmANE6
    Inherits System.Windows.Forms.Form

    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal Row As Integer)
        ' With Resume Next, any failing statement is skipped and the next one runs, so one bad row
        ' or cell does not stop the rest of the fill.
        On Error Resume Next

        ' The picker only opens when Users_CheckL(11) returns True; otherwise the grid is left
        ' untouched.
        If Users_CheckL(11) = True Then
            Dim dlg = New FrmALE6
            Dim Added As Boolean = False
            ' tGroup is cleared here, and Fill_Card copies tGroup into SGroup when it resets the
            ' main records.
            tCode = ttCode : tName = ttName : tGroup = ""

            ' ShowDialog returns a DialogResult: 6 is Yes and 1 is OK, and any other result adds
            ' nothing.
            i = dlg.ShowDialog(Me)
            If i = 6 Then '✘✘✘ Full

                ' Row is reset to the grid's current row, so the passed-in value is not used. The
                ' query takes every Stock_A row marked 'X' in SSelect, plus the SSP(1) text, in
                ' Code order.
                Row = DG2.CurrentRow.Index : Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = " & "'" & "X" & "'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
                ' j runs from 1 and the row index is j - 1, so a table of 4 rows reads indexes 0
                ' to 3.
                For j As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                    ' The text of Gather is converted to Boolean for the comparison, so only
                    ' products whose Gather is false are written.
                    If DS.Tables("Stock_A").Rows(j - 1)("Gather").ToString = False Then
                        '........................Row new
                        If Added Then
                            ' A row is inserted below only once a product has been written, so
                            ' no empty trailing row is left. The current cell moves down in the
                            ' same column so this pass writes there.
                            Row = Row + 1 : DG2.Rows.Insert(Row) : DG2.CurrentCell = DG2.Rows(Row).Cells(DG2.CurrentCell.ColumnIndex)
                        End If : Added = True
                        ' Columns 0 to 4 take the product's code, name, Mensure, Color and NoTKE.
                        DG2.Item(0, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("Code").ToString
                        DG2.Item(1, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("NameA").ToString
                        DG2.Item(2, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("Mensure").ToString
                        DG2.Item(3, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("Color").ToString
                        DG2.Item(4, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("NoTKE").ToString
                        ' Column 6 is only written when Users_Check(11) is True; otherwise it
                        ' keeps whatever the row already held.
                        If Users_Check(11) = True Then
                            ' DefType chooses between the two types, true giving Type1 and false
                            ' Type2, the same rule Read_TypeG1 uses.
                            If DS.Tables("Stock_A").Rows(j - 1)("DefType").ToString = True Then
                                DG2.Item(6, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("Type1").ToString
                            Else
                                DG2.Item(6, Row).Value = DS.Tables("Stock_A").Rows(j - 1)("Type2").ToString
                            End If
                        End If

                        ' The price lookup runs after column 6 is set, so Get_UPrice receives the
                        ' type just chosen together with the code and column 4.
                        DG2.Item(7, Row).Value = Get_UPrice(DG2.Item(0, Row).Value, "", DG2.Item(6, Row).Value, DG2.Item(4, Row).Value, LSolM.Text, SMoney.Text, True)
                        ' Column 5 is not written here, so the total uses the quantity already in
                        ' the row. For example, a quantity of 3 at a price of 2.5 gives 7.5,
                        ' rounded to Users_Digits places.
                        DG2.Item(8, Row).Value = Math.Round(Val(DG2.Item(5, Row).Value) * Val(DG2.Item(7, Row).Value), Users_Digits)
                    End If
                    ' Lets the form repaint and handle input between products during a long pass.
                    Application.DoEvents()
                Next : DS.Clear()

                ' Totals are recalculated once, after every product has been written.
                SumNumbers()

            ElseIf i = 1 Then '✘✘✘ Select Items

                ' i is reused here as a counter. It counts every selected row, found or not.
                i = 0 : Row = DG2.CurrentRow.Index
                ' Each selected picker row supplies its column 0 value as the Stock_A Number to
                ' look up.
                For Each row1 As DataGridViewRow In dlg.DG.SelectedRows
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & dlg.DG.Item(0, row1.Index).Value, "Stock_A", DS)
                    ' If no record matches, nothing is written and Added stays as it was, so no
                    ' empty row is inserted for that item.
                    i += 1 : If DS.Tables("Stock_A").Rows.Count > 0 Then
                        ' The same Gather rule as the full pass applies, so gathered products are
                        ' skipped here too.
                        If DS.Tables("Stock_A").Rows(0)("Gather").ToString = False Then
                            '........................Row new
                            If Added Then
                                ' This uses the same insert-below step as the full pass, so the
                                ' first product goes into the current row and each later one into
                                ' a new row under it.
                                Row = Row + 1 : DG2.Rows.Insert(Row) : DG2.CurrentCell = DG2.Rows(Row).Cells(DG2.CurrentCell.ColumnIndex)
                            End If : Added = True

                            DG2.Item(0, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                            DG2.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                            DG2.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                            DG2.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                            DG2.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("NoTKE").ToString
                            If Users_Check(11) = True Then
                                ' A true DefType takes Type1 and a false one takes Type2.
                                If DS.Tables("Stock_A").Rows(0)("DefType").ToString = True Then
                                    DG2.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                                Else
                                    DG2.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                                End If
                            End If

                            ' The price is looked up only after column 6 holds the chosen type.
                            DG2.Item(7, Row).Value = Get_UPrice(DG2.Item(0, Row).Value, "", DG2.Item(6, Row).Value, DG2.Item(4, Row).Value, LSolM.Text, SMoney.Text, True)
                            DG2.Item(8, Row).Value = Math.Round(Val(DG2.Item(5, Row).Value) * Val(DG2.Item(7, Row).Value), Users_Digits)
                        End If
                        ' Keeps the form responsive between lookups.
                        Application.DoEvents()
                    End If : DS.Clear()
                Next

                ' Totals are recalculated once, after all selected items have been processed.
                SumNumbers()

            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' once its result and selection have been read.
            dlg.Dispose()
        End If
    End Sub
    Private Sub pEditGrid(ByVal Index As Integer, ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        ' A failing list load or SendKeys call is skipped, and the rest of the editor setup still
        ' runs.
        On Error Resume Next

        ' Index 2 edits DG2 through ACombo2 and Text2, and Index 4 edits DG4 through ACombo4 and
        ' Text4; other values do nothing.
        If Index = 2 Then

            ' Enter (13) and Escape (27) never open an editor.
            If Not Asc(KeyCode) = 13 And Not Asc(KeyCode) = 27 Then
                ' Code 0 (F2) opens the editor holding the cell's current text. Any other key opens
                ' it empty and sends the key on, so the typed character lands in the editor.
                If Asc(KeyCode) = 0 Then

                    ' Each list is loaded before the cell text is copied in. Column 6 only gets
                    ' the type list when Users_Check(11) is True; otherwise it falls through to
                    ' the plain text box.
                    If Col = 2 Then
                        Read_Text(ACombo2, "Stock_B", "Mensure") : Activation_Item(Index, 1) : ACombo2.Text = DG2.Item(Col, Row).Value
                    ElseIf Col = 3 Then
                        Read_Text(ACombo2, "Stock_B", "Color") : Activation_Item(Index, 1) : ACombo2.Text = DG2.Item(Col, Row).Value
                    ElseIf Col = 4 Then
                        ' Column 4 gets its choices from Read_TSale rather than a Stock_B column.
                        Read_TSale(ACombo2) : Activation_Item(Index, 1) : ACombo2.Text = DG2.Item(Col, Row).Value
                    ElseIf Col = 6 And Users_Check(11) = True Then
                        ' The type choices depend on the row's product code in column 0.
                        Read_Type(ACombo2, DG2.Item(0, Row).Value) : Activation_Item(Index, 1) : ACombo2.Text = DG2.Item(Col, Row).Value
                    Else : Activation_Item(Index, 2) : Text2.Text = DG2.Item(Col, Row).Value
                    End If : SendKeys.Send("{End}")

                Else
                    If Col = 2 Then
                        ' Typing the key into an emptied combo replaces the cell's value. For
                        ' example, pressing 7 on column 2 opens ACombo2 blank and sends the 7 into
                        ' it.
                        Read_Text(ACombo2, "Stock_B", "Mensure") : Activation_Item(Index, 1) : ACombo2.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 3 Then
                        Read_Text(ACombo2, "Stock_B", "Color") : Activation_Item(Index, 1) : ACombo2.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 4 Then
                        Read_TSale(ACombo2) : Activation_Item(Index, 1) : ACombo2.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 6 And Users_Check(11) = True Then
                        ' The key still uses the row's column 0 code for the type list.
                        Read_Type(ACombo2, DG2.Item(0, Row).Value) : Activation_Item(Index, 1) : ACombo2.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    Else : Activation_Item(Index, 2) : Text2.Text = "" : SendKeys.Send(SendKeyText(KeyCode)) : SendKeys.Send("{End}")
                    End If

                End If
            End If

        ElseIf Index = 4 Then

            ' Enter and Escape are ignored for DG4 as well.
            If Not Asc(KeyCode) = 13 And Not Asc(KeyCode) = 27 Then
                If Asc(KeyCode) = 0 Then

                    ' Only column 3 uses the combo. Its two choices are rebuilt on every open from
                    ' the card's current Type1 and Type2, so edits to those boxes show up at once.
                    If Col = 3 Then
                        ACombo4.Items.Clear() : ACombo4.Items.Add(Type1.Text) : ACombo4.Items.Add(Type2.Text)
                        Activation_Item(Index, 1) : ACombo4.Text = DG4.Item(Col, Row).Value
                    Else
                        ' Every other DG4 column is edited as plain text.
                        Activation_Item(Index, 2) : Text4.Text = DG4.Item(Col, Row).Value
                    End If : SendKeys.Send("{End}")

                Else
                    ' The typed-key path rebuilds the same two choices before sending the key.
                    If Col = 3 Then
                        ACombo4.Items.Clear() : ACombo4.Items.Add(Type1.Text) : ACombo4.Items.Add(Type2.Text)
                        Activation_Item(Index, 1) : ACombo4.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    Else : Activation_Item(Index, 2) : Text4.Text = "" : SendKeys.Send(SendKeyText(KeyCode)) : SendKeys.Send("{End}")
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the first Stock_A row of DS1, so DS1 must already hold one; there is no error handler
    ''' in this method. Both types are offered, and the DefType rule chooses which one is shown.
    ''' </summary>
    Private Sub Read_TypeG1()
        TypeG1.Items.Clear() : TypeG1.Items.Add(DS1.Tables("Stock_A").Rows(0)("Type1").ToString) : TypeG1.Items.Add(DS1.Tables("Stock_A").Rows(0)("Type2").ToString)
        If DS1.Tables("Stock_A").Rows(0)("DefType").ToString = True Then TypeG1.Text = DS1.Tables("Stock_A").Rows(0)("Type1").ToString Else TypeG1.Text = DS1.Tables("Stock_A").Rows(0)("Type2").ToString
    End Sub
    ''' <summary>
    ''' Unlike Read_TypeG1, the choices come from the card's own Type1 and Type2 boxes, and no
    ''' default is selected.
    ''' </summary>
    Private Sub Read_TypeG2()
        TypeG2.Items.Clear() : TypeG2.Items.Add(Type1.Text) : TypeG2.Items.Add(Type2.Text)
    End Sub
    ''' <summary>
    ''' When MR is True, the main fields are also reset to new-product defaults before the load.
    ''' When it is False, they keep their current values unless a record is found.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next

        If MR = True Then '✘✘✘ Main records
            ' SGroup starts from tGroup, and that value also feeds Read_SCode when no record is
            ' found.
            GCode.Text = "" : SCode.Text = "" : NameA.Text = "" : NameE.Text = "" : Quality.Text = "" : SGroup.Text = tGroup : Mensure.Text = ""
            VAT.Text = 0 : Source.Text = "" : Place.Text = "" : Maker.Text = "" : SColor.Text = "" : Origin.Text = "" : Style = ""
            ' New cards default to DefType1 checked, DefType2 unchecked and the user's money.
            NoPecE.Text = "Stock" : NoTKE.Text = "Last Cost Price" : DefType1.Checked = True : DefType2.Checked = False : SMoney.Text = Users_Money
            ' NumType starts at 1 and Type1 starts as Piece.
            NumLow.Text = 0 : NumHigh.Text = 0 : NH.Text = 0 : NumType.Text = 1 : Type1.Text = "Piece" : Type2.Text = ""
        End If

        ' These fields are cleared on every call, whatever MR is.
        Serial1.Text = "" : Serial2.Text = "" : Stock.Text = "" : Note.Text = "" : SP.Checked = False : Gift.Text = 0 : CodeG.Text = ""
        TypeG1.Text = "" : NameG.Text = "" : NumT.Text = 0 : TypeG2.Text = "" : Gather.Checked = False _
                        : Sale01.Text = 0 : Sale02.Text = 0 : Sale03.Text = 0 : Sale04.Text = 0 : Sale05.Text = 0 : Sale06.Text = 0 _
                        : Sale11.Text = 0 : Sale12.Text = 0 : Sale13.Text = 0 : Sale14.Text = 0 : Sale15.Text = 0 : Sale16.Text = 0 _
                        : Pur01.Text = 0 : Pur02.Text = 0 : Pur03.Text = 0 : Pur04.Text = 0 : Pur05.Text = 0 : Pur06.Text = 0 _
                        : Pur11.Text = 0 : Pur12.Text = 0 : Pur13.Text = 0 : Pur14.Text = 0 : Pur15.Text = 0 : Pur16.Text = 0

        LSale1.Text = 0 : OSale1.Text = 0 : WSale1.Text = 0 : ASale1.Text = 0 : LSale2.Text = 0 : OSale2.Text = 0 : WSale2.Text = 0 : ASale2.Text = 0
        FNum1.Text = 0 : PurF11.Text = 0 : PurF12.Text = 0 : FNum2.Text = 0 : PurF21.Text = 0 : PurF22.Text = 0

        ' NumG and the L-prefixed values are reset, so a missing record leaves no figures from the
        ' previous card.
        NumG = 0 : LPurF12 = 0

        Label79.Text = "Type (1)" : Label80.Text = "Type (2)"

        NumIn1.Text = 0 : NumIn2.Text = 0 : NumOut1.Text = 0 : NumOut2.Text = 0 : NumNow1.Text = 0 : NumNow2.Text = 0 : Rased1.Text = 0 : Rased2.Text = 0
        Option1.Checked = True

        SolRet.Text = "Product Profit"

        LCode = "" : LNameA = "" : LGroup = "" : LType1 = "" : LType2 = "" : LRased1 = 0 : LPurF22 = 0 : Picx1.ImageLocation = "" : Picx1.Refresh()
        ' Err is cleared first so the check below reflects only the read.
        Err.Clear()
        ' NumRec is joined into the query as a number to pick the record.
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumRec, "Stock_A", DS)
        ' If the read fails, the method returns before the DS.Clear, Majed and Ref calls at its
        ' end.
        If Err.Number <> 0 Then Exit Sub

        ' Each field of the found row is copied into its control, and a few values are also kept
        ' in the L-prefixed fields as copies taken at load time.
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            LCode = DS.Tables("Stock_A").Rows(0)("Code").ToString : LNameA = DS.Tables("Stock_A").Rows(0)("NameA").ToString
            LGroup = DS.Tables("Stock_A").Rows(0)("SGroup").ToString : LType1 = DS.Tables("Stock_A").Rows(0)("Type1").ToString : LType2 = DS.Tables("Stock_A").Rows(0)("Type2").ToString
            ' These three are converted from the column text into the types of their fields.
            LRased1 = DS.Tables("Stock_A").Rows(0)("Rased1").ToString : LPurF12 = DS.Tables("Stock_A").Rows(0)("PurF12").ToString : LPurF22 = DS.Tables("Stock_A").Rows(0)("PurF22").ToString

            '✘✘✘ Main records
            SCode.Text = DS.Tables("Stock_A").Rows(0)("Code").ToString : NameA.Text = DS.Tables("Stock_A").Rows(0)("NameA").ToString : NameE.Text = DS.Tables("Stock_A").Rows(0)("NameE").ToString _
                                          : Quality.Text = DS.Tables("Stock_A").Rows(0)("Quality").ToString : GCode.Text = DS.Tables("Stock_A").Rows(0)("GCode").ToString : SGroup.Text = DS.Tables("Stock_A").Rows(0)("SGroup").ToString _
                                          : Mensure.Text = DS.Tables("Stock_A").Rows(0)("Mensure").ToString : Source.Text = DS.Tables("Stock_A").Rows(0)("Source").ToString : Place.Text = DS.Tables("Stock_A").Rows(0)("Place").ToString _
                                          : Maker.Text = DS.Tables("Stock_A").Rows(0)("Maker").ToString : SColor.Text = DS.Tables("Stock_A").Rows(0)("Color").ToString : Origin.Text = DS.Tables("Stock_A").Rows(0)("Origin").ToString _
                                          : Style = DS.Tables("Stock_A").Rows(0)("Style").ToString : NoPecE.Text = DS.Tables("Stock_A").Rows(0)("NoPecE").ToString : NoTKE.Text = DS.Tables("Stock_A").Rows(0)("NoTKE").ToString _
                                          : SMoney.Text = DS.Tables("Stock_A").Rows(0)("Money").ToString : LRMoney.Text = DS.Tables("Stock_A").Rows(0)("RMoney").ToString : NumLow.Text = DS.Tables("Stock_A").Rows(0)("NumLow").ToString _
                                          : NumHigh.Text = DS.Tables("Stock_A").Rows(0)("NumHigh").ToString : NH.Text = DS.Tables("Stock_A").Rows(0)("NH").ToString : VAT.Text = DS.Tables("Stock_A").Rows(0)("VAT").ToString _
                                          : SP.Checked = DS.Tables("Stock_A").Rows(0)("SP").ToString : Note.Text = DS.Tables("Stock_A").Rows(0)("Note").ToString : Type1.Text = DS.Tables("Stock_A").Rows(0)("Type1").ToString : Serial1.Text = DS.Tables("Stock_A").Rows(0)("Serial1").ToString _
                                          : Type2.Text = DS.Tables("Stock_A").Rows(0)("Type2").ToString : Serial2.Text = DS.Tables("Stock_A").Rows(0)("Serial2").ToString : NumType.Text = DS.Tables("Stock_A").Rows(0)("NumType").ToString _
                                          : DefType1.Checked = DS.Tables("Stock_A").Rows(0)("DefType").ToString : DefType2.Checked = Not DS.Tables("Stock_A").Rows(0)("DefType").ToString
            Gift.Text = DS.Tables("Stock_A").Rows(0)("Gift").ToString
            ' The gift and sale/purchase columns map one to one onto controls of the same name.
            NumG = DS.Tables("Stock_A").Rows(0)("NumG").ToString : CodeG.Text = DS.Tables("Stock_A").Rows(0)("CodeG").ToString : TypeG1.Text = DS.Tables("Stock_A").Rows(0)("TypeG1").ToString _
                                        : TypeG2.Text = DS.Tables("Stock_A").Rows(0)("TypeG2").ToString : NumT.Text = DS.Tables("Stock_A").Rows(0)("NumT").ToString : Gather.Checked = DS.Tables("Stock_A").Rows(0)("Gather").ToString _
                                        : Sale01.Text = DS.Tables("Stock_A").Rows(0)("Sale01").ToString : Sale02.Text = DS.Tables("Stock_A").Rows(0)("Sale02").ToString : Sale03.Text = DS.Tables("Stock_A").Rows(0)("Sale03").ToString _
                                        : Sale04.Text = DS.Tables("Stock_A").Rows(0)("Sale04").ToString : Sale05.Text = DS.Tables("Stock_A").Rows(0)("Sale05").ToString : Sale06.Text = DS.Tables("Stock_A").Rows(0)("Sale06").ToString _
                                        : Sale11.Text = DS.Tables("Stock_A").Rows(0)("Sale11").ToString : Sale12.Text = DS.Tables("Stock_A").Rows(0)("Sale12").ToString : Sale13.Text = DS.Tables("Stock_A").Rows(0)("Sale13").ToString _
                                        : Sale14.Text = DS.Tables("Stock_A").Rows(0)("Sale14").ToString : Sale15.Text = DS.Tables("Stock_A").Rows(0)("Sale15").ToString : Sale16.Text = DS.Tables("Stock_A").Rows(0)("Sale16").ToString _
                                        : Pur01.Text = DS.Tables("Stock_A").Rows(0)("Pur01").ToString : Pur02.Text = DS.Tables("Stock_A").Rows(0)("Pur02").ToString : Pur03.Text = DS.Tables("Stock_A").Rows(0)("Pur03").ToString _
                                        : Pur04.Text = DS.Tables("Stock_A").Rows(0)("Pur04").ToString : Pur05.Text = DS.Tables("Stock_A").Rows(0)("Pur05").ToString : Pur06.Text = DS.Tables("Stock_A").Rows(0)("Pur06").ToString _
                                        : Pur11.Text = DS.Tables("Stock_A").Rows(0)("Pur11").ToString : Pur12.Text = DS.Tables("Stock_A").Rows(0)("Pur12").ToString : Pur13.Text = DS.Tables("Stock_A").Rows(0)("Pur13").ToString _
                                        : Pur14.Text = DS.Tables("Stock_A").Rows(0)("Pur14").ToString : Pur15.Text = DS.Tables("Stock_A").Rows(0)("Pur15").ToString : Pur16.Text = DS.Tables("Stock_A").Rows(0)("Pur16").ToString

            LSale1.Text = DS.Tables("Stock_A").Rows(0)("LSale1").ToString : ASale1.Text = DS.Tables("Stock_A").Rows(0)("ASale1").ToString : WSale1.Text = DS.Tables("Stock_A").Rows(0)("WSale1").ToString _
                                      : OSale1.Text = DS.Tables("Stock_A").Rows(0)("OSale1").ToString : LSale2.Text = DS.Tables("Stock_A").Rows(0)("LSale2").ToString : ASale2.Text = DS.Tables("Stock_A").Rows(0)("ASale2").ToString _
                                      : WSale2.Text = DS.Tables("Stock_A").Rows(0)("WSale2").ToString : OSale2.Text = DS.Tables("Stock_A").Rows(0)("OSale2").ToString

            '✘✘✘ Mv. Fast
            PurF11.Text = DS.Tables("Stock_A").Rows(0)("PurF11").ToString : PurF12.Text = DS.Tables("Stock_A").Rows(0)("PurF12").ToString : PurF21.Text = DS.Tables("Stock_A").Rows(0)("PurF21").ToString _
                                   : PurF22.Text = DS.Tables("Stock_A").Rows(0)("PurF22").ToString : Rased1.Text = DS.Tables("Stock_A").Rows(0)("Rased1").ToString : Rased2.Text = DS.Tables("Stock_A").Rows(0)("Rased2").ToString

            '✘✘✘ Picture
            FileName = DS.Tables("Stock_A").Rows(0)("FileName").ToString

            '✘✘✘ Profit
            SolRet.Text = "Product Profit : " & DS.Tables("Stock_A").Rows(0)("SolRet").ToString

            ' The title shows who last saved the record and when, formatted with R_Date.
            Me.Text = "Product Card /  " & DS.Tables("Stock_A").Rows(0)("UserName").ToString & " - " & Format(CDate(DS.Tables("Stock_A").Rows(0)("LastDate").ToString), R_Date)
            ' The picture path is Users_Text04 followed by the stored file name. If the load
            ' fails, the error is passed over and the remaining steps still run.
            Picx1.Load(Users_Text04 & FileName)

        Else
            ' When no record matches, the card is treated as new and gets a code from Read_SCode
            ' for the current SGroup.
            Me.Text = "Product Card /  " & Users_UserName & " - New"
            SCode.Text = Read_SCode(SGroup.Text, "", "", "", True, "Stock_A")
        End If

        ' Style must be exactly 13 characters with ';' at indexes 3 and 8. For example, "255; 128;
        ' 064" gives Color.FromArgb(255, 128, 64). A 13-character Style without those separators
        ' leaves BackColor as it was, and any other length sets it to white.
        If Style.Length = 13 Then
            If Style.Substring(3, 1) = ";" And Style.Substring(8, 1) = ";" Then
                LColor.BackColor = Color.FromArgb(Style.Substring(0, 3), Style.Substring(5, 3), Style.Substring(10, 3))
            End If
        Else : LColor.BackColor = Color.White
        End If

        ' DS is emptied only after every field has been copied. Majed and the four Ref calls then
        ' run on the filled card.
        DS.Clear() : Majed()
        Ref(1) : Ref(2) : Ref(3) : Ref(4)

    End Sub

End Class
