' Fills and edits rows of the grid DG for one Stock_F record and loads that record's header.
' Activation_FrmAL6 runs an item picker dialog and writes the chosen Stock_A items into
' consecutive grid rows. pEditGrid routes a keystroke on a cell to one of three overlay editors
' (ACombo1, Text1 or TDate). Fill_Card reloads the header fields from Stock_F for NumRec and then
' refreshes the grid, and Is_Older sets Ok to say whether NumInv is free for this record. All four
' share the form fields DS, i, NumRec, NumB and Ok, and run under On Error Resume Next, so a
' failing statement is skipped rather than stopping the method.
Partial Public Class FrmSNA41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens FrmALA6 only when Users_CheckL(11) is True, then acts on its result as an integer. 6
    ''' (DialogResult.Yes) imports every Stock_A row marked SSelect = 'X', 1 (DialogResult.OK)
    ''' imports the rows selected in the dialog's own grid, and any other result changes nothing.
    ''' The Row argument is overwritten with the current row index before use, so the caller's value
    ''' is ignored.
    ''' </summary>
    Private Sub Activation_FrmAL6(ttCode As String, ttName As String, ttGroup As String, Row As Integer)
        '````````````````````````````````````````````````````````````````````````````````````````
        On Error Resume Next
        '````````````````````````````````````````````````````````````````````````````````````````
        If Users_CheckL(11) = True Then
            Dim Frm As FrmALA6
            Frm = New FrmALA6

            ' The search values go into shared globals before ShowDialog, so they are already set
            ' while the dialog is open.
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup

            i = Frm.ShowDialog(Me)

            If i = 6 Then

                Row = DG.CurrentRow.Index

                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)

                ' Items fill consecutive rows starting at the current one; for example, three
                ' matching rows with the cursor on row 5 fill rows 5, 6 and 7, inserting 6 and 7
                ' as new rows.
                For pp = 1 To DS.Tables("Stock_A").Rows.Count
                    ' Columns 0 and 10 get Users_Stock only when empty, so a store already chosen
                    ' on the row is kept.
                    If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                    DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(pp - 1).Item("SGroup").ToString
                    DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(pp - 1).Item("Code").ToString
                    DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(pp - 1).Item("NameA").ToString
                    ' The column layout depends on Users_Check(11). When True, column 9 holds the
                    ' type, 4 the serial, 6 and 7 measure and colour, and 8 the quantity. When
                    ' False, 5 and 6 hold measure and colour, 7 the quantity, 8 NumType and 9
                    ' their product.
                    If Users_Check(11) = True Then
                        ' DefType is tested through its string form, which VB converts to Boolean,
                        ' so True picks Type1 and Serial1 and False picks Type2 and Serial2.
                        If DS.Tables("Stock_A").Rows(pp - 1).Item("DefType").ToString Then
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(pp - 1).Item("Type1").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(pp - 1).Item("Serial1").ToString
                        Else
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(pp - 1).Item("Type2").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(pp - 1).Item("Serial2").ToString
                        End If
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(pp - 1).Item("Mensure").ToString
                        DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(pp - 1).Item("Color").ToString
                        ' A zero or empty quantity becomes 1, while a quantity already typed on
                        ' the row is kept.
                        If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                        DG.Item(14, Row).Value = Get_UPrice(DG.Item(2, Row).Value, "", DG.Item(9, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                        DG.Item(16, Row).Value = Read_KG(DS, pp - 1, DG.Item(9, Row).Value)
                    Else
                        If DS.Tables("Stock_A").Rows(pp - 1).Item("DefType").ToString Then
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(pp - 1).Item("Serial1").ToString
                        Else
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(pp - 1).Item("Serial2").ToString
                        End If
                        DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(pp - 1).Item("Mensure").ToString
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(pp - 1).Item("Color").ToString
                        If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                        DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(pp - 1).Item("NumType").ToString
                        ' For example, quantity 3 and NumType 12 give 36, rounded to Users_Digits
                        ' decimals.
                        DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                        ' In this layout the price lookup takes Type1 straight from the record,
                        ' because column 9 now holds the computed quantity rather than a type.
                        DG.Item(14, Row).Value = Get_UPrice(DG.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(pp - 1).Item("Type1").ToString, Users_PurPrice, Users_SolM, Users_Money, True)
                        DG.Item(16, Row).Value = Read_KG(DS, pp - 1, DG.Item(9, Row).Value)
                    End If
                    If DG.Item(10, Row).Value = "" Then DG.Item(10, Row).Value = Users_Stock
                    ' Sum_Qty runs once per row, after that row's quantity columns are set.
                    Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                    ' No row is inserted after the last item, so no blank row is left behind.
                    If pp < DS.Tables("Stock_A").Rows.Count Then
                        Row = Row + 1
                        DG.Rows.Insert(Row)
                        DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                    End If

                    ' DoEvents lets the grid repaint between rows, and also lets other queued
                    ' events run in the middle of the loop.
                    Application.DoEvents()

                Next
                ' Clearing empties the shared DataSet after the import so these rows are not left
                ' in DS for later reads.
                DS.Clear()

            ElseIf i = 1 Then

                ' i, which just held the dialog result, is reused as the count of selected rows
                ' handled so far.
                i = 0
                Row = DG.CurrentRow.Index

                For Each xx As DataGridViewRow In Frm.DG.SelectedRows

                    ' Each selected dialog row is looked up by the Number in its first column,
                    ' with one query per row.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & Frm.DG.Item(0, xx.Index).Value, "Stock_A", DS)

                    ' i counts every selected row, found or not, so a row with no Stock_A match
                    ' uses up a position without writing or inserting anything.
                    i += 1
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                        DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Users_Check(11) = True Then
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            Else
                                DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            End If
                            DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                            DG.Item(14, Row).Value = Get_UPrice(DG.Item(2, Row).Value, "", DG.Item(9, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                            DG.Item(16, Row).Value = Read_KG(DS, 0, DG.Item(9, Row).Value)
                        Else
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            Else
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            End If
                            DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                            DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                            DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                            DG.Item(14, Row).Value = Get_UPrice(DG.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, Users_PurPrice, Users_SolM, Users_Money, True)
                            DG.Item(16, Row).Value = Read_KG(DS, 0, DG.Item(9, Row).Value)
                        End If
                        If DG.Item(10, Row).Value = "" Then DG.Item(10, Row).Value = Users_Stock
                        Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                        If i < Frm.DG.SelectedRows.Count Then
                            Row = Row + 1
                            DG.Rows.Insert(Row)
                            DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                        End If
                        Application.DoEvents()
                    End If
                    ' Clearing after each lookup keeps the next query's result at row index 0.
                    DS.Clear()

                Next
            End If

            ' A form shown with ShowDialog is not disposed when it closes, and its grid is still
            ' read above, so disposal comes last.
            Frm.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Called from DG_KeyDown with Chr(0) for F2 and from DG_KeyPress with the typed character;
    ''' Enter (13) and Escape (27) are ignored here because the KeyDown handlers deal with them.
    ''' Activation_Item(1) is always followed by filling ACombo1, 2 by Text1 and 3 by TDate, so each
    ''' column gets a list, free text or a date editor.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, Row As Integer)
        '``````````````````````````````````````````````````
        On Error Resume Next
        '``````````````````````````````````````````````````
        If Not Asc(KeyCode) = 13 And Not Asc(KeyCode) = 27 Then
            ' Code 0 (F2) opens the editor preloaded with the cell's value. Any other key opens it
            ' empty and replays the key, so the first keystroke becomes the new value.
            If Asc(KeyCode) = 0 Then
                If Col = 0 Then

                    Read_Stock(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value

                ElseIf Col = 1 Then

                    Read_SGroup(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value

                ElseIf Col = 5 And Users_Check(11) = True Then

                    Read_Serial(ACombo1, DG.Item(2, Row).Value)
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value

                ElseIf Col = 6 And Users_Check(11) = True Then

                    Read_Text(ACombo1, "Stock_B", "Mensure")
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value

                ElseIf Col = 7 And Users_Check(11) = True Then

                    Read_Text(ACombo1, "Stock_B", "Color")
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value

                ElseIf Col = 5 And Users_Check(11) = False Then

                    Read_Text(ACombo1, "Stock_B", "Mensure")
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value

                ElseIf Col = 6 And Users_Check(11) = False Then

                    Read_Text(ACombo1, "Stock_B", "Color")
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value

                ElseIf Col = 9 And Users_Check(11) = True Then

                    Read_Type(ACombo1, DG.Item(2, Row).Value)
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value

                ElseIf Col = 10 Then

                    Read_Stock(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value

                ElseIf Col = 12 Or Col = 13 Then

                    Activation_Item(3)

                    ' An empty date cell starts the picker at the header date SDate.
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = DG.Item(Col, Row).Value
                    End If

                Else

                    Activation_Item(2)
                    Text1.Text = DG.Item(Col, Row).Value

                End If

                ' {End} puts the caret after the preloaded text; date columns skip it because
                ' their editor is the picker.
                If Not Col = 12 And Not Col = 13 Then SendKeys.Send("{End}")

            Else

                If Col = 0 Then

                    Read_Stock(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))


                ElseIf Col = 1 Then


                    Read_SGroup(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))

                ElseIf Col = 4 And Asc(KeyCode) = 22 Then

                    Activation_Item(2)

                    Text1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                    SendKeys.Send("{End}")

                ElseIf Col = 4 And Not Asc(KeyCode) = 22 Then

                    Activation_Item(2)

                    ' Any other key in column 4 becomes the text directly, with the caret placed
                    ' after it, rather than being replayed through SendKeys.
                    Text1.Text = KeyCode
                    Text1.SelectionStart = Text1.Text.Length

                ElseIf Col = 5 And Users_Check(11) Then

                    Read_Serial(ACombo1, DG.Item(2, Row).Value)
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))

                ElseIf Col = 6 And Users_Check(11) Then

                    Read_Text(ACombo1, "Stock_B", "Mensure")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))

                ElseIf Col = 7 And Users_Check(11) Then

                    Read_Text(ACombo1, "Stock_B", "Color")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))

                ElseIf Col = 5 And Users_Check(11) = False Then

                    Read_Text(ACombo1, "Stock_B", "Mensure")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))

                ElseIf Col = 6 And Users_Check(11) = False Then

                    Read_Text(ACombo1, "Stock_B", "Color")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))

                ElseIf Col = 9 And Users_Check(11) = True Then

                    Read_Type(ACombo1, DG.Item(2, Row).Value)
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))

                ElseIf Col = 10 Then

                    Read_Stock(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))

                ElseIf Col = 12 Or Col = 13 Then

                    ' Date columns ignore the typed key and just open the picker on the cell's
                    ' date or on SDate.
                    Activation_Item(3)

                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = DG.Item(Col, Row).Value
                    End If

                Else

                    ' Columns without a list, such as 2, 3 and 8, get the plain text box.
                    Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                    SendKeys.Send("{End}")

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Resets the header controls and counters, then loads the Stock_F row whose Number equals
    ''' NumRec. MR True always reloads and totals the grid, while False does so only when
    ''' Users_Check(24) is False.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        '--------------------------------------------------------------------------------------
        On Error Resume Next
        '--------------------------------------------------------------------------------------
        SDate.Value = Now.Date
        Send = False
        dano = False
        NumB = 0
        NumInv.Text = ""
        CPay = 0
        SP.Checked = False
        Note.Text = ""
        Audit.Checked = False

        ' Clearing first makes Err.Number reflect only this read; if the read fails, the method
        ' stops with the reset defaults and dano still False.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub

        If DS.Tables("Stock_F").Rows.Count > 0 Then
            ' Stored values arrive as strings and are converted implicitly to the number, date and
            ' Boolean types of their targets.
            NumB = DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0).Item("CPay").ToString
            NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0).Item("Date").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0).Item("Note").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0).Item("SP").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString
            Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString
            Text = "مناقلة المواد / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
        Else
            ' With no stored record, NumB and NumInv.Text are passed to Read_NumB_Stock_F with
            ' code "7", the same CodeInv that Is_Older checks, and NumB then appears in the title.
            Read_NumB_Stock_F("7", NumB, NumInv.Text)
            Text = "مناقلة المواد / " & Users_UserName & " - جديد - " & NumB
        End If

        DS.Clear()

        Majed()

        ' dano turns True only after the header and Majed() have run.
        dano = True

        If MR = True Then

            Ref()
            SumNumbers()

        Else

            If Users_Check(24) = False Then

                Ref()
                SumNumbers()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Sets Ok to True when no Stock_F row with CodeInv 7 has this NumInv, or when the first such
    ''' row is this record. It sets Ok to False when that row belongs to another record or the query
    ''' fails. For example, NumInv 120 stored on record 45 gives True while NumRec is 45 and False
    ''' while it is 0.
    ''' </summary>
    Private Sub Is_Older()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        On Error Resume Next
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        If DatabaseType = DBType.SqlServer Then

            ' The same check is repeated for each database type with its own command and reader,
            ' and only the first returned row is compared.
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [CodeInv] = 7 And [NumInv] = @NumInv"
            GSQLCmd.Parameters.Clear()
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()

            ' Under Resume Next, a failure in ExecuteReader or Read shows up here and counts as
            ' the number being taken.
            If Err.Number <> 0 Then

                Ok = False

            ElseIf GDR.HasRows = False Then

                Ok = True

            Else

                If GDR.Item("Number") = NumRec Then

                    Ok = True

                ElseIf Not GDR.Item("Number") = NumRec Then

                    Ok = False

                End If

            End If
            GDR.Close()
            GSQLCmd.Parameters.Clear()

        ElseIf DatabaseType = DBType.Access Then

            ' OleDb binds parameters by position, so the ? receives the value whatever name the
            ' parameter is given.
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [CodeInv] = 7 And [NumInv] = ?"
            AccessCmd.Parameters.Clear()
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()

            If Err.Number <> 0 Then

                Ok = False

            ElseIf AccessDR.HasRows = False Then

                Ok = True

            Else

                If AccessDR.Item("Number") = NumRec Then

                    Ok = True

                ElseIf Not AccessDR.Item("Number") = NumRec Then

                    Ok = False

                End If

            End If
            AccessDR.Close()
            AccessCmd.Parameters.Clear()

        ElseIf DatabaseType = DBType.MySQL Then

            MySQLCmd.CommandText = "Select Number from Stock_F Where CodeInv = 7 And NumInv = @NumInv"
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()

            If Err.Number <> 0 Then

                Ok = False

            ElseIf MyDR.HasRows = False Then

                Ok = True

            Else

                If MyDR.Item("Number") = NumRec Then

                    Ok = True

                ElseIf Not MyDR.Item("Number") = NumRec Then

                    Ok = False

                End If

            End If
            MyDR.Close()
            MySQLCmd.Parameters.Clear()

        End If

    End Sub

End Class
