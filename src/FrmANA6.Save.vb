Partial Public Class FrmANA6
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' S_Save checks the card and stops at the first failed check. It then writes the item row and
    ''' rebuilds this item's Stock_C rows from DG2 and DG4. If the code, name, group or units
    ''' changed, it carries the change into the other stock tables. On exit, Ok tells callers such
    ''' as CmdNew_Click and CmdExit_Click whether to go on, and a False value keeps the current card
    ''' open.
    ''' </summary>
    Private Sub S_Save()
        ' Any runtime error in the steps below jumps to S_Save_Err, which shows the error text and
        ' clears Ok.
        On Error GoTo S_Save_Err
        Open_Net()
        Dim O As Integer, I As Integer
        ' A blank code is filled in from Read_SCode using the selected group. This happens before
        ' validation, so an empty code never reaches the checks or the update.
        If SCode.Text.Trim = "" Then _
        SCode.Text = Read_SCode(SGroup.Text, "", "", "", True, "Stock_A")
        '------------------------------------------
        If NameA.Text.Trim = "" Then
            ' Only one check fires per save, in this order: name, group, currency, gift link,
            ' equal units, equal barcodes. Each one shows its message, focuses the field and sets
            ' Ok to False.
            MsgBox("أدخل إسم المادة أولاً", MsgBoxStyle.Exclamation, STitle) : NameA.Focus() : Ok = False
        ElseIf SGroup.Text.Trim = "" Then
            MsgBox("أدخل إسم المجموعة أولاً", MsgBoxStyle.Exclamation, STitle) : SGroup.Focus() : Ok = False
        ElseIf SMoney.Text = "" Then
            MsgBox("أدخل العملة المعتمدة أولاً", MsgBoxStyle.Exclamation, STitle) : SMoney.Focus() : Ok = False
        ElseIf NumG = 0 And Val(Gift.Text) <> 0 Then
            ' A non-zero gift quantity needs a linked item. NumG is set only when
            ' CodeG_TextChanged or NameG_TextChanged finds a non-gathered item.
            MsgBox("أدخل رمز المادة الهدية", MsgBoxStyle.Exclamation, STitle) : CodeG.Focus() : Ok = False
        ElseIf Type1.Text = Type2.Text Then
            ' The units must differ, so that DG4's 0/1 unit marks and the type swap further down
            ' can tell them apart.
            MsgBox("لا تستطيع الحفظ لأن الوحدة الأولى والثانية متطابقتين", MsgBoxStyle.Exclamation, STitle) : Type1.Focus() : Ok = False
        ElseIf Serial1.Text <> "" And Serial2.Text <> "" And Serial1.Text = Serial2.Text Then
            ' Two empty barcodes are allowed. Only equal non-empty ones are refused.
            MsgBox("لا تستطيع الحفظ لأن الباركود الأول والثاني متساويان", MsgBoxStyle.Exclamation, STitle) : Serial1.Focus() : Ok = False
        Else
            ' The branches below read Ok as "code not taken" and Oky1 and Oky2 as "first/second
            ' barcode not taken", as their messages show.
            Is_Older()
            If Ok And Oky1 And Oky2 Then
                Dim IsChanged As Boolean
                ' Each L value holds what was last loaded or saved. Any difference from the card
                ' turns on the cross-table update below.
                If LCode <> SCode.Text Or LNameA <> NameA.Text Or LGroup <> SGroup.Text Or LType1 <> Type1.Text Or LType2 <> Type2.Text Then
                    'استعادة العناصر المختلفة
                    IsChanged = True
                Else
                    'عدم استعادة العناصر المختلفة
                    IsChanged = False
                End If
                'الرصيد الحالي= الرصيد الاول الجديد المدخل - المدفوعات السابقة+المدفوعات ، والمشتريات أيضاً
                Rased1.Text = Math.Round(LRased1 - _
                            Val(FNum1.Text) * LPurF12 - _
                            Val(FNum2.Text) * LPurF22 + _
                            Val(FNum1.Text) * Val(PurF12.Text) + _
                            Val(FNum2.Text) * Val(PurF22.Text), Users_Digits)
                ' A NumRec of 0 marks a new item. Add_Rec_Empty supplies the row number, so the
                ' update below has a row to target by Number.
                If NumRec = 0 Then NumRec = Add_Rec_Empty(1, "Stock_A")
                ' Text fields go through @P0 to @P27, which match the trailing arguments by
                ' position. For example, SCode.Text is @P0, the two To_English values are @P13 and
                ' @P15, and Users_UserName is @P27, so adding a field means keeping both lists in
                ' step. Numeric fields are inlined through Val, so blank or non-numeric input is
                ' stored as 0. Rased1 is the balance worked out just above. For example, LRased1 =
                ' 1000, FNum1 = 10, an old PurF12 of 5 and a new PurF12 of 6, with FNum2 = 0, give
                ' 1000 - 50 + 60 = 1010.
                Data_UpDate("Stock_A", "GNum = 0, [Code] = @P0" & _
                            ", [NameA] = @P1" & _
                            ", [NameE] = @P2" & _
                            ", [Quality] = @P3" & _
                            ", [GCode] = '" & Val(GCode.Text) & _
                            "', [SGroup] = @P4" & _
                            ", [Mensure] = @P5" & _
                            ", [Source] = @P6" & _
                            ", [Place] = @P7" & _
                            ", [Maker] = @P8" & _
                            ", [Color] = @P9" & _
                            ", [Origin] = @P10" & _
                            ", [Style] = @P11" & _
                            ", [NoPec] = @P12" & _
                            ", [NoPecE] = @P13" & _
                            ", [NoTK] = @P14" & _
                            ", [NoTKE] = @P15" & _
                            ", [Money] = @P16" & _
                            ", [RMoney] = @P17" & _
                            ", [NumLow] = " & Val(NumLow.Text) & _
                            ", [NumHigh] = " & Val(NumHigh.Text) & _
                            ", [NH] = " & Val(NH.Text) & _
                            ", [VAT] = " & Val(VAT.Text) & _
                            ", [Note] = @P18" & _
                            ", [FileName] = @P19" & _
                            ", [Type1] = @P20" & _
                            ", [Serial1] = @P21" & _
                            ", [Type2] = @P22" & _
                            ", [Serial2] = @P23" & _
                            ", [DefType] = " & Change_To_String(DefType1.Checked) & _
                            ", [NumType] = " & Val(NumType.Text) & _
                            ", [Gift] = " & Val(Gift.Text) & _
                            ", [NumG] = " & NumG & _
                            ", [CodeG] = @P24" & _
                            ", [TypeG1] = @P25" & _
                            ", [NumT] = " & Val(NumT.Text) & _
                            ", [TypeG2] = @P26" & _
                            ", [Gather] = " & Change_To_String(Gather.Checked) & _
                            ", [Sale01] = " & Val(Sale01.Text) & _
                            ", [Sale02] = " & Val(Sale02.Text) & _
                            ", [Sale03] = " & Val(Sale03.Text) & _
                            ", [Sale04] = " & Val(Sale04.Text) & _
                            ", [Sale05] = " & Val(Sale05.Text) & _
                            ", [Sale06] = " & Val(Sale06.Text) & _
                            ", [Sale11] = " & Val(Sale11.Text) & _
                            ", [Sale12] = " & Val(Sale12.Text) & _
                            ", [Sale13] = " & Val(Sale13.Text) & _
                            ", [Sale14] = " & Val(Sale14.Text) & _
                            ", [Sale15] = " & Val(Sale15.Text) & _
                            ", [Sale16] = " & Val(Sale16.Text) & _
                            ", [Pur01] = " & Val(Pur01.Text) & _
                            ", [Pur02] = " & Val(Pur02.Text) & _
                            ", [Pur03] = " & Val(Pur03.Text) & _
                            ", [Pur04] = " & Val(Pur04.Text) & _
                            ", [Pur05] = " & Val(Pur05.Text) & _
                            ", [Pur06] = " & Val(Pur06.Text) & _
                            ", [Pur11] = " & Val(Pur11.Text) & _
                            ", [Pur12] = " & Val(Pur12.Text) & _
                            ", [Pur13] = " & Val(Pur13.Text) & _
                            ", [Pur14] = " & Val(Pur14.Text) & _
                            ", [Pur15] = " & Val(Pur15.Text) & _
                            ", [Pur16] = " & Val(Pur16.Text) & _
                            ", [PurF11] = " & Val(PurF11.Text) & _
                            ", [PurF12] = " & Val(PurF12.Text) & _
                            ", [PurF21] = " & Val(PurF21.Text) & _
                            ", [PurF22] = " & Val(PurF22.Text) & _
                            ", [LSale1] = " & Val(LSale1.Text) & _
                            ", [OSale1] = " & Val(OSale1.Text) & _
                            ", [WSale1] = " & Val(WSale1.Text) & _
                            ", [ASale1] = " & Val(ASale1.Text) & _
                            ", [LSale2] = " & Val(LSale2.Text) & _
                            ", [OSale2] = " & Val(OSale2.Text) & _
                            ", [WSale2] = " & Val(WSale2.Text) & _
                            ", [ASale2] = " & Val(ASale2.Text) & _
                            ", [Rased1] = " & Val(Rased1.Text) & _
                            ", [SP] = " & Change_To_String(SP.Checked) & _
                            ", [UserName] = @P27" & _
                            ", [LastDate] = '" & Format(Now.Date, S_Date) & _
                            "'", " Where [Number] = " & NumRec, _
                            SCode.Text, NameA.Text, NameE.Text, Quality.Text, SGroup.Text, Mensure.Text, Source.Text, Place.Text, Maker.Text, SColor.Text, Origin.Text, Style, NoPec.Text, To_English(NoPec.Text), NoTK.Text, To_English(NoTK.Text), SMoney.Text, LRMoney.Text, Note.Text, FileName, Type1.Text, Serial1.Text, Type2.Text, Serial2.Text, CodeG.Text, TypeG1.Text, TypeG2.Text, Users_UserName)
                ' DG2's rows are written with a non-zero NumCode. All of them are deleted first
                ' and then re-inserted, so rows removed from the grid disappear from the table.
                Data_Delete("Stock_C", " Where [Number] = " & NumRec & " And [NumCode] <> 0")
                With DG2
                    For I = 0 To .RowCount - 1
                        ' Rows with no code in column 0 or a zero quantity in column 5 are
                        ' skipped.
                        If .Item(0, I).Value <> "" And Val(.Item(5, I).Value) <> 0 Then
                            ' The component is looked up by its code to get its Number for
                            ' NumCode. A code with no Stock_A row is skipped without a message.
                            Read_To_DataSet_P("SELECT * FROM [Stock_A] Where [Code] = @P0", "Stock_A", DS, "" & .Item(0, I).Value)
                            If DS.Tables("Stock_A").Rows.Count > 0 Then
                                ' The column mapping is not in grid order. Type comes from column
                                ' 6 (@P4) and TPrice from column 4 (@P5). Qty, UPrice and Total
                                ' come from columns 5, 7 and 8 through Val.
                                Data_Insert("Stock_C", "[Number], [NumCode], [Code], [Name], [Mensure], [Color], [Type], [Qty], [TPrice], [UPrice], [Total]", _
                                            NumRec & ", " & DS.Tables("Stock_A").Rows(0)("Number").ToString() & ", " & _
                                            "@P0, " & _
                                            "@P1, " & _
                                            "@P2, " & _
                                            "@P3, " & _
                                            "@P4, " & _
                                            Val(.Item(5, I).Value) & ", " & _
                                            "@P5, " & _
                                            Val(.Item(7, I).Value) & ", " & _
                                            Val(.Item(8, I).Value), _
                                            .Item(0, I).Value, .Item(1, I).Value, .Item(2, I).Value, .Item(3, I).Value, .Item(6, I).Value, .Item(4, I).Value)
                            End If
                            ' The table is cleared so that Rows(0) in the next row's lookup is
                            ' that row's own result.
                            DS.Clear()
                        End If
                    Next
                End With
                ' This removes only the rows that DG4 writes. Those always have NumCode 0 and a
                ' non-empty Mensure taken from column 0. Rows with NumCode 0 and an empty Mensure
                ' are kept.
                Data_Delete("Stock_C", " Where [Number] = " & NumRec & " And [NumCode] = 0 And [Mensure] <> ''")
                With DG4
                    For O = 0 To .RowCount - 1
                        If .Item(0, O).Value <> "" Then
                            ' A blank unit in column 3 defaults to Type1. Column 5 then gets 0 for
                            ' Type1 or 1 for Type2. Any other text leaves column 5 unchanged. For
                            ' example, with Type1 "Piece" and Type2 "Box", a row marked "Box" is
                            ' stored with Type '1'.
                            If .Item(3, O).Value = "" Then .Item(3, O).Value = Type1.Text
                            If .Item(3, O).Value = Type1.Text Then
                                .Item(5, O).Value = 0
                            Else
                                If .Item(3, O).Value = Type2.Text Then _
                                .Item(5, O).Value = 1
                            End If
                            ' These rows are stored under this item's own code, with Qty and Total
                            ' set to 0, an empty TPrice, and UPrice taken from column 4.
                            Data_Insert("Stock_C", "[Number], [NumCode], [Code], [Name], [Mensure], [Color], [Type], [Qty], [TPrice], [UPrice], [Total]", _
                                        NumRec & ", 0, " & _
                                        "@P0, " & _
                                        "@P1, " & _
                                        "@P2, " & _
                                        "@P3, '" & _
                                        .Item(5, O).Value & "', " & _
                                        "0" & ", '', " & _
                                        Val(.Item(4, O).Value) & ", " & _
                                        "0", _
                                        SCode.Text, .Item(1, O).Value, .Item(0, O).Value, .Item(2, O).Value)
                        End If
                    Next
                End With
                ' This runs only when the item had a saved code (LCode is not empty) and something
                ' tracked in IsChanged differs.
                If LCode <> "" And IsChanged Then
                    ' First-type rows are parked under a placeholder so a swap of the two types
                    ' keeps them apart.
                    Dim Temp_Type As String = Chr(1)
                    ' Items that use this one as their gift are re-pointed first. The type updates
                    ' that follow filter on the new code, so this order is required.
                    Data_UpDate("Stock_A", "[CodeG] = @P0", " Where [CodeG] = @P1", SCode.Text, LCode)

                    'Type1 Stock_A
                    Data_UpDate("Stock_A", "[TypeG1] = '" & Temp_Type & "'", " Where [CodeG] = @P0 And [TypeG1] = @P1", SCode.Text, LType1)
                    'Type2 Stock_A
                    Data_UpDate("Stock_A", "[TypeG1] = @P0", " Where [CodeG] = @P1 And [TypeG1] = @P2", Type2.Text, SCode.Text, LType2)
                    ' For a swap, take old Type1 "Piece" and Type2 "Box" becoming "Box" and
                    ' "Piece". Piece is parked as Chr(1), Box becomes Piece, and the parked rows
                    ' become Box. A direct rename would turn both sets into Piece.
                    Data_UpDate("Stock_A", "[TypeG1] = @P0", " Where [CodeG] = @P1 And [TypeG1] = '" & Temp_Type & "'", Type1.Text, SCode.Text)

                    Data_UpDate("Stock_B", "[Code] = @P0", " Where [Code] = @P1", SCode.Text, LCode)

                    ' These are rows in other items where this item appears as a component
                    ' (NumCode = NumRec).
                    Data_UpDate("Stock_C", "[Code] = @P0" & _
                                ", [Name] = @P1", " Where [Code] <> '' And [NumCode] = " & NumRec, SCode.Text, NameA.Text)

                    ' These are this item's own DG4 rows, which get the new code and name.
                    Data_UpDate("Stock_C", "[Code] = @P0" & _
                                ", [Name] = @P1", " Where [NumCode] = 0 And [Number] = " & NumRec, SCode.Text, NameA.Text)
                    'Type1 Stock_C
                    Data_UpDate("Stock_C", "[Type] = '" & Temp_Type & "'", " Where [NumCode] = " & NumRec & " And [Type] = @P0", LType1)
                    'Type2 Stock_C
                    Data_UpDate("Stock_C", "[Type] = @P0", " Where [NumCode] = " & NumRec & " And [Type] = @P1", Type2.Text, LType2)
                    Data_UpDate("Stock_C", "[Type] = @P0", " Where [NumCode] = " & NumRec & " And [Type] = '" & Temp_Type & "'", Type1.Text)

                    ' As with Stock_A, the code is renamed before the type steps, because those
                    ' steps match on the new code.
                    Data_UpDate("Stock_D", "[CodeB] = @P0", " Where [CodeB] = @P1", SCode.Text, LCode)
                    'Type1 Stock_D
                    Data_UpDate("Stock_D", "[Type] = '" & Temp_Type & "'", " Where [CodeB] = @P0 And [Type] = @P1", SCode.Text, LType1)
                    'Type2 Stock_D
                    Data_UpDate("Stock_D", "[Type] = @P0", " Where [CodeB] = @P1 And [Type] = @P2", Type2.Text, SCode.Text, LType2)
                    Data_UpDate("Stock_D", "[Type] = @P0", " Where [CodeB] = @P1 And [Type] = '" & Temp_Type & "'", Type1.Text, SCode.Text)

                    ' The line continuation puts only this update under the "*" test. The three
                    ' Stock_G type updates below run either way.
                    If SGroup.Text <> "*" Then _
                    Data_UpDate("Stock_G", "[Code] = @P0" & _
                                ", [Name] = @P1" & _
                                ", [SGroup] = @P2", _
                                " Where [Code] <> '' And [NumCode] = " & NumRec, SCode.Text, NameA.Text, SGroup.Text)
                    'Type1 Stock_G
                    Data_UpDate("Stock_G", "[Type] = '" & Temp_Type & "'", " Where [NumCode] = " & NumRec & " And [Type] = @P0", LType1)
                    'Type2 Stock_G
                    Data_UpDate("Stock_G", "[Type] = @P0", " Where [NumCode] = " & NumRec & " And [Type] = @P1", Type2.Text, LType2)
                    Data_UpDate("Stock_G", "[Type] = @P0", " Where [NumCode] = " & NumRec & " And [Type] = '" & Temp_Type & "'", Type1.Text)

                End If
                ' Index 3 is the same slot that CmdNew_Click uses in New_Edit(3).
                Is_Save(3) = True
                SCode.Focus()
                ' These become the baseline for the next save's IsChanged test.
                LCode = SCode.Text
                LNameA = NameA.Text
                LGroup = SGroup.Text
                LType1 = Type1.Text
                LType2 = Type2.Text
                ' The next save's balance formula subtracts with these values, so a second save
                ' without edits leaves Rased1 unchanged.
                LRased1 = Rased1.Text
                LPurF12 = PurF12.Text
                LPurF22 = PurF22.Text
                Majed()
            ElseIf Not Ok Then
                ' Ok stays False, so a pending New or Exit stops. A fresh code is generated, and
                ' the user must save again.
                MsgBox("رمز المادة المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد", MsgBoxStyle.Exclamation, STitle)
                SCode.Text = Read_SCode(SGroup.Text, "", "", "", True, "Stock_A") : SCode.Focus() : Ok = False
            ElseIf Not Oky1 Then
                MsgBox("الباركود الأول المدخل موجود مسبقاً", MsgBoxStyle.Exclamation, STitle) : Serial1.Focus() : Ok = False
            ElseIf Not Oky2 Then
                MsgBox("الباركود الثاني المدخل موجود مسبقاً", MsgBoxStyle.Exclamation, STitle) : Serial2.Focus() : Ok = False
            End If
        End If
        ' Close_Net closes the connection opened by Open_Net at the start.
        Close_Net()
        ' Exit Sub keeps a normal run from falling into the error block.
        Exit Sub
S_Save_Err:
        ' Setting Ok to False makes callers keep the card open after any error.
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub

End Class
