' Validates the product entry form and writes it to the Stock_A row numbered NumRec, creating that
' row first when NumRec is 0. After the main row it rebuilds the record's Stock_C rows from grids
' DG2 and DG4. When an existing product's code, name, group or either type changed, it carries the
' new code, name and types into the rows of Stock_A, Stock_B, Stock_C, Stock_D and Stock_G that
' point at the product. The L-prefixed fields hold the values from the last load or save: they
' decide whether that step runs and feed the Rased1 recalculation, so they are refreshed at the
' end of each successful save. Sql_Text quotes every text value placed in the built statements.
Partial Public Class FrmANE6
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns a value into text for a quoted SQL literal: prefixing "" makes Nothing become an empty
    ''' string, and each single quote is doubled, so Kid's becomes Kid''s and cannot end the literal
    ''' early.
    ''' </summary>
    Private Function Sql_Text(ByVal Value As Object) As String
        Return Replace(CStr("" & Value), "'", "''")
    End Function

    Private Sub S_Save()

        On Error GoTo S_Save_Err

        Call Open_Net()

        ' A blank code is filled from the group before any check runs, so an empty code never
        ' blocks the save; the group itself is only checked afterwards.
        If SCode.Text.Trim = "" Then
            SCode.Text = Read_SCode(SGroup.Text, "", "", "", True, "Stock_A")
        End If

        If NameA.Text.Trim = "" Then
            MsgBox("Type the product name !", MsgBoxStyle.Exclamation, STitle)
            NameA.Focus()
            Ok = False
            GoTo cok
        End If

        If SGroup.Text.Trim = "" Then
            MsgBox("Type the group name !", MsgBoxStyle.Exclamation, STitle)
            SGroup.Focus()
            Ok = False
            GoTo cok
        End If

        If SMoney.Text = "" Then
            MsgBox("Type the currency name !", MsgBoxStyle.Exclamation, STitle)
            SMoney.Focus()
            Ok = False
            GoTo cok
        End If

        ' A nonzero gift quantity is rejected while NumG is still 0; a Gift of 0 passes whatever
        ' NumG holds.
        If NumG = 0 And Val(Gift.Text) <> 0 Then
            MsgBox("Type the gift product code !", MsgBoxStyle.Exclamation, STitle)
            CodeG.Focus()
            Ok = False
            GoTo cok
        End If

        ' Two blank types count as equal here, so at least one type must be entered to save.
        If Type1.Text = Type2.Text Then
            MsgBox("You cannot save because first and second types are equal !", MsgBoxStyle.Exclamation, STitle)
            Type1.Focus()
            Ok = False
            GoTo cok
        End If

        ' Barcodes are only compared when both are filled, so two blank barcodes are allowed.
        If Serial1.Text <> "" And Serial2.Text <> "" And Serial1.Text = Serial2.Text Then
            MsgBox("You cannot save because first and second barcodes are equal !", MsgBoxStyle.Exclamation, STitle)
            Serial1.Focus()
            Ok = False
            GoTo cok
        End If

        Call Is_Older()

        ' All three flags must be True to write anything; otherwise the branches below report a
        ' duplicate product code (Ok), first barcode (Oky1) or second barcode (Oky2), in that
        ' order.
        If Ok And Oky1 And Oky2 Then
            Dim Show_Win As Boolean
            ' Compared against the values kept from the last load or save; only these five fields
            ' trigger the propagation step after the grids are written.
            If LCode <> SCode.Text Or LNameA <> NameA.Text Or LGroup <> SGroup.Text Or LType1 <> Type1.Text Or LType2 <> Type2.Text Then
                Show_Win = True
            Else
                Show_Win = False
            End If

            ' Swaps the old prices' share of Rased1 for the new prices' share. E.g. LRased1 100,
            ' FNum1 10, LPurF12 2, PurF12 3, FNum2 0 gives 100 - 20 + 30 = 110, rounded to
            ' Users_Digits places.
            Rased1.Text = Math.Round(LRased1 - (Val(FNum1.Text) * LPurF12) - (Val(FNum2.Text) * LPurF22) + (Val(FNum1.Text) * Val(PurF12.Text)) + (Val(FNum2.Text) * Val(PurF22.Text)), Users_Digits)
            ' With no record number yet, a blank Stock_A row is added first and its number kept,
            ' so the update below always has a row to target.
            If NumRec = 0 Then
                NumRec = Add_Rec_Empty(1, "Stock_A")
            End If
            ' Text goes through Sql_Text inside quotes, while numbers go through Val and are
            ' written bare, so an empty or non-numeric entry is stored as 0. NoPec and NoTK are
            ' stored both as typed and after To_Arabic, and LastDate keeps only the date.
            Call Data_UpDate("Stock_A", "GNum = 0, " & _
                             "[Code] = '" & Sql_Text(SCode.Text) & "', " & _
                             "[NameA] = '" & Sql_Text(NameA.Text) & "', " & _
                             "[NameE] = '" & Sql_Text(NameE.Text) & "', " & _
                             "[Quality] = '" & Sql_Text(Quality.Text) & "', " & _
                             "[GCode] = '" & Val(GCode.Text) & "', " & _
                             "[SGroup] = '" & Sql_Text(SGroup.Text) & "', " & _
                             "[Mensure] = '" & Sql_Text(Mensure.Text) & "', " & _
                             "[Source] = '" & Sql_Text(Source.Text) & "', " & _
                             "[Place] = '" & Sql_Text(Place.Text) & "', " & _
                             "[Maker] = '" & Sql_Text(Maker.Text) & "', " & _
                             "[Color] = '" & Sql_Text(SColor.Text) & "', " & _
                             "[Origin] = '" & Sql_Text(Origin.Text) & "', " & _
                             "[Style] = '" & Sql_Text(Style) & "', " & _
                             "[NoPecE] = '" & Sql_Text(NoPecE.Text) & "', " & _
                             "[NoPec] = '" & Sql_Text(To_Arabic(NoPecE.Text)) & "', " & _
                             "[NoTKE] = '" & Sql_Text(NoTKE.Text) & "', " & _
                             "[NoTK] = '" & Sql_Text(To_Arabic(NoTKE.Text)) & "', " & _
                             "[Money] = '" & Sql_Text(SMoney.Text) & "', " & _
                             "[RMoney] = '" & Sql_Text(LRMoney.Text) & "', " & _
                             "[NumLow] = " & Val(NumLow.Text) & ", " & _
                             "[NumHigh] = " & Val(NumHigh.Text) & ", " & _
                             "[NH] = " & Val(NH.Text) & ", " & _
                             "[VAT] = " & Val(VAT.Text) & ", " & _
                             "[Note] = '" & Sql_Text(Note.Text) & "', " & _
                             "[FileName] = '" & Sql_Text(FileName) & "', " & _
                             "[Type1] = '" & Sql_Text(Type1.Text) & "', " & _
                             "[Serial1] = '" & Sql_Text(Serial1.Text) & "', " & _
                             "[Type2] = '" & Sql_Text(Type2.Text) & "', " & _
                             "[Serial2] = '" & Sql_Text(Serial2.Text) & "', " & _
                             "[DefType] = " & Change_To_String(DefType1.Checked) & ", " & _
                             "[NumType] = " & Val(NumType.Text) & ", " & _
                             "[Gift] = " & Val(Gift.Text) & ", " & _
                             "[NumG] = " & NumG & ", " & _
                             "[CodeG] = '" & Sql_Text(CodeG.Text) & "', " & _
                             "[TypeG1] = '" & Sql_Text(TypeG1.Text) & "', " & _
                             "[NumT] = " & Val(NumT.Text) & ", " & _
                             "[TypeG2] = '" & Sql_Text(TypeG2.Text) & "', " & _
                             "[Gather] = " & Change_To_String(Gather.Checked) & ", " & _
                             "[Sale01] = " & Val(Sale01.Text) & ", " & _
                             "[Sale02] = " & Val(Sale02.Text) & ", " & _
                             "[Sale03] = " & Val(Sale03.Text) & ", " & _
                             "[Sale04] = " & Val(Sale04.Text) & ", " & _
                             "[Sale05] = " & Val(Sale05.Text) & ", " & _
                             "[Sale06] = " & Val(Sale06.Text) & ", " & _
                             "[Sale11] = " & Val(Sale11.Text) & ", " & _
                             "[Sale12] = " & Val(Sale12.Text) & ", " & _
                             "[Sale13] = " & Val(Sale13.Text) & ", " & _
                             "[Sale14] = " & Val(Sale14.Text) & ", " & _
                             "[Sale15] = " & Val(Sale15.Text) & ", " & _
                             "[Sale16] = " & Val(Sale16.Text) & ", " & _
                             "[Pur01] = " & Val(Pur01.Text) & ", " & _
                             "[Pur02] = " & Val(Pur02.Text) & ", " & _
                             "[Pur03] = " & Val(Pur03.Text) & ", " & _
                             "[Pur04] = " & Val(Pur04.Text) & ", " & _
                             "[Pur05] = " & Val(Pur05.Text) & ", " & _
                             "[Pur06] = " & Val(Pur06.Text) & ", " & _
                             "[Pur11] = " & Val(Pur11.Text) & ", " & _
                             "[Pur12] = " & Val(Pur12.Text) & ", " & _
                             "[Pur13] = " & Val(Pur13.Text) & ", " & _
                             "[Pur14] = " & Val(Pur14.Text) & ", " & _
                             "[Pur15] = " & Val(Pur15.Text) & ", " & _
                             "[Pur16] = " & Val(Pur16.Text) & ", " & _
                             "[PurF11] = " & Val(PurF11.Text) & ", " & _
                             "[PurF12] = " & Val(PurF12.Text) & ", " & _
                             "[PurF21] = " & Val(PurF21.Text) & ", " & _
                             "[PurF22] = " & Val(PurF22.Text) & ", " & _
                             "[LSale1] = " & Val(LSale1.Text) & ", " & _
                             "[OSale1] = " & Val(OSale1.Text) & ", " & _
                             "[WSale1] = " & Val(WSale1.Text) & ", " & _
                             "[ASale1] = " & Val(ASale1.Text) & ", " & _
                             "[LSale2] = " & Val(LSale2.Text) & ", " & _
                             "[OSale2] = " & Val(OSale2.Text) & ", " & _
                             "[WSale2] = " & Val(WSale2.Text) & ", " & _
                             "[ASale2] = " & Val(ASale2.Text) & ", " & _
                             "[Rased1] = " & Val(Rased1.Text) & ", " & _
                             "[SP] = " & Change_To_String(SP.Checked) & ", " & _
                             "[UserName] = '" & Sql_Text(Users_UserName) & "', " & _
                             "[LastDate] = '" & Format(Now.Date, S_Date) & "'", _
                             " Where [Number] = " & NumRec)

            ' DG2 rows are the record's Stock_C rows with a nonzero NumCode; all are deleted and
            ' rewritten from the grid, so removed grid rows disappear from the table.
            Call Data_Delete("Stock_C", " Where [Number] = " & NumRec & " And [NumCode] <> 0") : Dim i As Integer
            For i = 0 To DG2.RowCount - 1
                ' Rows with no code or a zero quantity in column 5 are skipped and not stored.
                If DG2.Item(0, i).Value <> "" And Val(DG2.Item(5, i).Value) <> 0 Then
                    ' The row's code must match a Stock_A product; NumCode takes that product's
                    ' Number, and a code with no match is dropped silently.
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Sql_Text(DG2.Item(0, i).Value) & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        ' Grid columns map as 0 code, 1 name, 2 Mensure, 3 colour, 6 type, 5 Qty,
                        ' 4 TPrice after To_Arabic, 7 UPrice, 8 Total.
                        Call Data_Insert("Stock_C", "[Number], [NumCode], [Code], [Name], [Mensure], [Color], [Type], [Qty], [TPrice], [UPrice], [Total]", NumRec & ", " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & Sql_Text(DG2.Item(0, i).Value) & "', '" & Sql_Text(DG2.Item(1, i).Value) & "', '" & Sql_Text(DG2.Item(2, i).Value) & "', '" & Sql_Text(DG2.Item(3, i).Value) & "', '" & Sql_Text(DG2.Item(6, i).Value) & "', " & Val(DG2.Item(5, i).Value) & ", '" & Sql_Text(To_Arabic(DG2.Item(4, i).Value)) & "', " & Val(DG2.Item(7, i).Value) & ", " & Val(DG2.Item(8, i).Value))
                    End If : DS.Clear()
                End If
            Next

            ' DG4 rows are stored with NumCode 0 and a non-empty Mensure. Only those are deleted,
            ' matching the rows rewritten below, which need a non-empty column 0.
            Call Data_Delete("Stock_C", " Where [Number] = " & NumRec & " And [NumCode] = 0 And [Mensure] <> ''")
            For i = 0 To DG4.RowCount - 1
                If DG4.Item(0, i).Value <> "" Then
                    ' A blank type defaults to the first type, and then column 5 becomes 0 for the
                    ' first type and 1 for the second. Any other type keeps its column 5 value,
                    ' which is what goes into [Type].
                    If DG4.Item(3, i).Value = "" Then
                        DG4.Item(3, i).Value = Type1.Text
                    End If
                    If DG4.Item(3, i).Value = Type1.Text Then
                        DG4.Item(5, i).Value = 0
                    ElseIf DG4.Item(3, i).Value = Type2.Text Then
                        DG4.Item(5, i).Value = 1
                    End If
                    ' Column 0 is stored as Mensure, 1 as Name, 2 as Color and 4 as UPrice, under
                    ' the product's own code, with Qty 0, an empty TPrice and Total 0.
                    Call Data_Insert("Stock_C", "[Number], [NumCode], [Code], [Name], [Mensure], [Color], [Type], [Qty], [TPrice], [UPrice], [Total]", NumRec & ", 0, '" & Sql_Text(SCode.Text) & "', '" & Sql_Text(DG4.Item(1, i).Value) & "'" & ", '" & Sql_Text(DG4.Item(0, i).Value) & "', '" & Sql_Text(DG4.Item(2, i).Value) & "', '" & Sql_Text(DG4.Item(5, i).Value) & "', 0, '', " & Val(DG4.Item(4, i).Value) & ", 0")
                End If
            Next

            ' Runs only for a product saved before, since LCode is empty until a load or save sets
            ' it. A first save has no older rows to rename.
            If LCode <> "" And Show_Win = True Then
                ' First-type rows are parked under a placeholder so a swap of the two types keeps
                ' them apart.
                Dim Temp_Type As String = Chr(1)
                ' The code is renamed before the type swaps because the swaps filter on the new
                ' code. The same order holds for Stock_D.
                Call Data_UpDate("Stock_A", "[CodeG] = '" & Sql_Text(SCode.Text) & "'", " Where [CodeG] = '" & Sql_Text(LCode) & "'")
                Call Data_UpDate("Stock_A", "[TypeG1] = '" & Temp_Type & "'", " Where [CodeG] = '" & Sql_Text(SCode.Text) & "' And [TypeG1] = '" & Sql_Text(LType1) & "'")
                ' E.g. old types Box and Piece swapped to Piece and Box: Box rows become the
                ' placeholder, Piece rows become Box, then the placeholder becomes Piece. Without
                ' the placeholder the Box rows would end as Box again.
                Call Data_UpDate("Stock_A", "[TypeG1] = '" & Sql_Text(Type2.Text) & "'", " Where [CodeG] = '" & Sql_Text(SCode.Text) & "' And [TypeG1] = '" & Sql_Text(LType2) & "'")
                Call Data_UpDate("Stock_A", "[TypeG1] = '" & Sql_Text(Type1.Text) & "'", " Where [CodeG] = '" & Sql_Text(SCode.Text) & "' And [TypeG1] = '" & Temp_Type & "'")
                Call Data_UpDate("Stock_B", "[Code] = '" & Sql_Text(SCode.Text) & "'", " Where [Code] = '" & Sql_Text(LCode) & "'")
                ' Rows with NumCode equal to this record are other products' DG2 rows that use
                ' this product, so they get its new code and name.
                Call Data_UpDate("Stock_C", "[Code] = '" & Sql_Text(SCode.Text) & "', [Name] = '" & Sql_Text(NameA.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)
                ' The record's own DG4 rows, stored with NumCode 0, also take the new code and
                ' name.
                Call Data_UpDate("Stock_C", "[Code] = '" & Sql_Text(SCode.Text) & "', [Name] = '" & Sql_Text(NameA.Text) & "'", " Where [NumCode] = 0 And [Number] = " & NumRec)
                Call Data_UpDate("Stock_C", "[Type] = '" & Temp_Type & "'", " Where [NumCode] = " & NumRec & " And [Type] = '" & Sql_Text(LType1) & "'")
                Call Data_UpDate("Stock_C", "[Type] = '" & Sql_Text(Type2.Text) & "'", " Where [NumCode] = " & NumRec & " And [Type] = '" & Sql_Text(LType2) & "'")
                Call Data_UpDate("Stock_C", "[Type] = '" & Sql_Text(Type1.Text) & "'", " Where [NumCode] = " & NumRec & " And [Type] = '" & Temp_Type & "'")
                Call Data_UpDate("Stock_D", "[CodeB] = '" & Sql_Text(SCode.Text) & "'", " Where [CodeB] = '" & Sql_Text(LCode) & "'")
                Call Data_UpDate("Stock_D", "[Type] = '" & Temp_Type & "'", " Where [CodeB] = '" & Sql_Text(SCode.Text) & "' And [Type] = '" & Sql_Text(LType1) & "'")
                Call Data_UpDate("Stock_D", "[Type] = '" & Sql_Text(Type2.Text) & "'", " Where [CodeB] = '" & Sql_Text(SCode.Text) & "' And [Type] = '" & Sql_Text(LType2) & "'")
                Call Data_UpDate("Stock_D", "[Type] = '" & Sql_Text(Type1.Text) & "'", " Where [CodeB] = '" & Sql_Text(SCode.Text) & "' And [Type] = '" & Temp_Type & "'")
                ' Stock_G rows only get the new code, name and group when the group is not "*";
                ' their type swap below runs either way.
                If SGroup.Text <> "*" Then
                    Call Data_UpDate("Stock_G", "[Code] = '" & Sql_Text(SCode.Text) & "', [Name] = '" & Sql_Text(NameA.Text) & "', [SGroup] = '" & Sql_Text(SGroup.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)
                End If
                Call Data_UpDate("Stock_G", "[Type] = '" & Temp_Type & "'", " Where [NumCode] = " & NumRec & " And [Type] = '" & Sql_Text(LType1) & "'")
                Call Data_UpDate("Stock_G", "[Type] = '" & Sql_Text(Type2.Text) & "'", " Where [NumCode] = " & NumRec & " And [Type] = '" & Sql_Text(LType2) & "'")
                Call Data_UpDate("Stock_G", "[Type] = '" & Sql_Text(Type1.Text) & "'", " Where [NumCode] = " & NumRec & " And [Type] = '" & Temp_Type & "'")
            End If
            ' Lines from here run only after a save that reached the database.
            Is_Save(3) = True
            SCode.Focus()
            ' The baselines become the values just saved, so the next save tests for changes
            ' against them. The next Rased1 update also subtracts these prices, not the old ones.
            LCode = SCode.Text
            LNameA = NameA.Text
            LGroup = SGroup.Text
            LType1 = Type1.Text
            LType2 = Type2.Text
            LRased1 = Rased1.Text
            LPurF12 = PurF12.Text
            LPurF22 = PurF22.Text
            Call Majed()
        ElseIf Ok = False Then
            MsgBox("Product code entry already exists, will be changed automatically, save again !", MsgBoxStyle.Exclamation, STitle)
            SCode.Text = Read_SCode(SGroup.Text, "", "", "", True, "Stock_A")
            SCode.Focus()
            Ok = False
        ElseIf Oky1 = False Then
            MsgBox("The first barcode entry already exists", MsgBoxStyle.Exclamation, STitle)
            Serial1.Focus()
            Ok = False
        ElseIf Oky2 = False Then
            MsgBox("The second barcode entry already exists", MsgBoxStyle.Exclamation, STitle)
            Serial2.Focus()
            Ok = False
        End If
' Every path but a failing statement, including failed checks, ends here so the connection opened at the start is closed.
cok:    Call Close_Net()
        Exit Sub
' Any runtime error in the method lands here, shows its description and leaves Ok False.
S_Save_Err:
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub

End Class
