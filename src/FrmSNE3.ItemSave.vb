Imports System.Windows.Forms
Imports MySql.Data.MySqlClient
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.OleDb

Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the form's document as header row NumRec in Stock_F, with its lines in Stock_G. For a
    ''' record that already exists, it first reverses the stock effect of the stored lines through
    ''' the Remove_* methods and deletes those lines, so a resave replaces the lines instead of
    ''' adding to them. It then writes DG1 and DG2 (or DG3 alone for "Correction Items") one line at
    ''' a time, passes each line to the Add_* methods, and updates the header last.
    ''' </summary>
    Private Sub SS_Save()
        ' Any runtime error from here on, including one raised inside a helper call, jumps to
        ' SS_Save_Err. The rest of the save is then skipped and Ok becomes False.
        On Error GoTo SS_Save_Err
        ' The wait cursor stays on until the success path or the error handler puts back the
        ' default cursor.
        Me.Cursor = Cursors.WaitCursor
        ' SNSN is reused for several values in turn: a new Stock_V or Stock_W code, then each
        ' line's first date, and finally the send label written to the header. SNSN1 holds each
        ' line's second date.
        Dim SNSN, SNSN1 As String
        ' NetSold is read after each Add_Gather_Items or Add_Gather_Items11 call, where it is
        ' turned into a unit price for the gather line. In DG2 it is set to each line's share of
        ' SolOther.
        Dim NetSold As Double
        Dim I, N, Y, X, Z As Integer
        '==================================================================
        '==================================================================
        If NumRec > 0 Then
            ' NumRec above zero means the document was saved before. Its header and lines are
            ' reloaded, with the lines ordered by Num, the position each was given through NumP.
            Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
            Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " Order By [Num]", "Stock_G", DS)
            '==================================================================
            If DS.Tables("Stock_F").Rows(0)("NoInv").ToString <> "نموذج صنع" Then
                ' This loop runs only when the stored header's NoInv differs from the Arabic label
                ' tested just above. For that label the old lines are deleted without any stock
                ' reversal. Stock_F Rows(0) must exist; if it does not, the error handler ends the
                ' save.
                For I = 0 To DS.Tables("Stock_G").Rows.Count - 1
                    ' An empty TypeE marks a normal line, which is reversed through
                    ' Remove_Balance_Items*. Any other TypeE, such as the 'X' written for gather
                    ' lines below, is reversed through Remove_Gather_Items*. The stored VAT field
                    ' holds 0, 1 or 2 for the grid the line came from, and it is handed back as
                    ' the first argument.
                    If DS.Tables("Stock_G").Rows(I)("TypeE").ToString = "" Then
                        ' Users_Check(11) must pick the same layout used when the lines were
                        ' written. The true form passes the line's Type, and the other form passes
                        ' its Serial in that position. In the false layout, the inserts below
                        ' store the quantity in Serial and NumType in Type.
                        If Users_Check(11) = True Then
                            ' Header values (SolNet, SolOther, Send, Money, SolM, Number, Pay) are
                            ' passed along with the line's own stock, code, mensure, colour,
                            ' quantity and total.
                            Remove_Balance_Items(DS.Tables("Stock_G").Rows(I)("VAT").ToString,
                                                 DS.Tables("Stock_F").Rows(0)("SolNet").ToString,
                                                 DS.Tables("Stock_F").Rows(0)("SolOther").ToString,
                                                 DS.Tables("Stock_F").Rows(0)("Send").ToString,
                                                 DS.Tables("Stock_G").Rows(I)("Code").ToString,
                                                 DS.Tables("Stock_G").Rows(I)("Stock").ToString,
                                                 DS.Tables("Stock_G").Rows(I)("Mensure").ToString,
                                                 DS.Tables("Stock_G").Rows(I)("Color").ToString,
                                                 DS.Tables("Stock_G").Rows(I)("Type").ToString,
                                                 DS.Tables("Stock_G").Rows(I)("Qty").ToString,
                                                 DS.Tables("Stock_G").Rows(I)("Total").ToString,
                                                 DS.Tables("Stock_F").Rows(0)("Money").ToString,
                                                 DS.Tables("Stock_F").Rows(0)("SolM").ToString,
                                                 DS.Tables("Stock_F").Rows(0)("Number").ToString,
                                                 DS.Tables("Stock_F").Rows(0)("Pay").ToString)
                        Else
                            ' This is the same reversal for the second layout, with the stored
                            ' Serial in place of Type.
                            Remove_Balance_Items11(DS.Tables("Stock_G").Rows(I)("VAT").ToString,
                                                   DS.Tables("Stock_F").Rows(0)("SolNet").ToString,
                                                   DS.Tables("Stock_F").Rows(0)("SolOther").ToString,
                                                   DS.Tables("Stock_F").Rows(0)("Send").ToString,
                                                   DS.Tables("Stock_G").Rows(I)("Code").ToString,
                                                   DS.Tables("Stock_G").Rows(I)("Stock").ToString,
                                                   DS.Tables("Stock_G").Rows(I)("Mensure").ToString,
                                                   DS.Tables("Stock_G").Rows(I)("Color").ToString,
                                                   DS.Tables("Stock_G").Rows(I)("Serial").ToString,
                                                   DS.Tables("Stock_G").Rows(I)("Qty").ToString,
                                                   DS.Tables("Stock_G").Rows(I)("Total").ToString,
                                                   DS.Tables("Stock_F").Rows(0)("Money").ToString,
                                                   DS.Tables("Stock_F").Rows(0)("SolM").ToString,
                                                   DS.Tables("Stock_F").Rows(0)("Number").ToString,
                                                   DS.Tables("Stock_F").Rows(0)("Pay").ToString)
                        End If

                    Else
                        ' Gather lines also pass the stored Gather field. They do not pass VAT,
                        ' SolNet or SolOther, because they were written with zeros there.
                        If Users_Check(11) = True Then
                            ' This is the first-layout gather reversal, which passes the line's
                            ' Type.
                            Remove_Gather_Items(DS.Tables("Stock_F").Rows(0)("Send").ToString,
                                                DS.Tables("Stock_G").Rows(I)("Code").ToString,
                                                DS.Tables("Stock_G").Rows(I)("Stock").ToString,
                                                DS.Tables("Stock_G").Rows(I)("Mensure").ToString,
                                                DS.Tables("Stock_G").Rows(I)("Color").ToString,
                                                DS.Tables("Stock_G").Rows(I)("Type").ToString,
                                                DS.Tables("Stock_G").Rows(I)("Qty").ToString,
                                                DS.Tables("Stock_G").Rows(I)("Total").ToString,
                                                DS.Tables("Stock_G").Rows(I)("Gather").ToString, DS.Tables("Stock_F").Rows(0)("Money").ToString, DS.Tables("Stock_F").Rows(0)("SolM").ToString, DS.Tables("Stock_F").Rows(0)("Number").ToString, DS.Tables("Stock_F").Rows(0)("Pay").ToString)
                        Else
                            ' This is the second-layout gather reversal, which passes the line's
                            ' Serial.
                            Remove_Gather_Items11(DS.Tables("Stock_F").Rows(0)("Send").ToString,
                                                  DS.Tables("Stock_G").Rows(I)("Code").ToString,
                                                  DS.Tables("Stock_G").Rows(I)("Stock").ToString,
                                                  DS.Tables("Stock_G").Rows(I)("Mensure").ToString,
                                                  DS.Tables("Stock_G").Rows(I)("Color").ToString,
                                                  DS.Tables("Stock_G").Rows(I)("Serial").ToString,
                                                  DS.Tables("Stock_G").Rows(I)("Qty").ToString,
                                                  DS.Tables("Stock_G").Rows(I)("Total").ToString,
                                                  DS.Tables("Stock_G").Rows(I)("Gather").ToString, DS.Tables("Stock_F").Rows(0)("Money").ToString, DS.Tables("Stock_F").Rows(0)("SolM").ToString, DS.Tables("Stock_F").Rows(0)("Number").ToString, DS.Tables("Stock_F").Rows(0)("Pay").ToString)
                        End If

                    End If
                Next
            End If
            ' The reloaded header and lines are emptied from DS before the delete, so later reads
            ' into DS never see these rows.
            DS.Clear()
            ' Every stored line of the record is removed, so the grid loops below can rewrite the
            ' whole line set numbered again from NumP = 1.
            Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            ' Only Stock_D rows whose NumInv equals this record and whose CodeB is not empty are
            ' deleted. Rows with NumInv 0 are never matched.
            Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        End If
        ' A new document first goes through Read_NumB_Stock_F with NoInv.Text and NumB. It then
        ' gets an empty Stock_F row whose Number becomes NumRec, and every line below is keyed to
        ' it. The header fields are filled in only at the end.
        If NumRec = 0 Then
            Read_NumB_Stock_F(NoInv.Text, NumB, "")
            ' NumRec takes the return value of Add_Rec_Empty, so the lines and the final header
            ' update point at the row just created.
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If
        ' NumP numbers the Stock_G lines in write order and is shared across DG1 and DG2, so DG2
        ' continues after DG1. For example, one gather line and one plain line in DG1, then one
        ' DG2 line, give Num 1 and 2 to the gather line, 3 to the plain line and 4 to the DG2
        ' line.
        NumP = 1
        '===================================================================================
        '===================================================================================
        If NoInv.Text <> "Correction Items" Then
            ' Outside "Correction Items", DG1 and DG2 are both written and DG3 is ignored. For
            ' "Correction Items", only DG3 is written.
            With DG1
                ' A row is written only if its code cell (column 2) is not empty. Blank rows and
                ' the grid's new-row placeholder are passed over.
                For N = 0 To .RowCount - 1
                    ' Comparing a cell's value with "" treats an empty cell as blank, so such rows
                    ' never reach the queries below.
                    If .Item(2, N).Value <> "" Then
                        ' Single quotes in the code are doubled for the SQL literal. Joining the
                        ' cell value with "" turns an empty cell into an empty string before
                        ' Replace.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, N).Value & "", "'", "''") & "'", "Stock_A", DS)
                        ' A code not found in Stock_A becomes a new stock item. The column 0 name
                        ' is added to Stock_V if it is missing there, the column 1 name is added
                        ' to Stock_W if it is missing there, and then a Stock_A row is created and
                        ' filled from the grid row.
                        If DS.Tables("Stock_A").Rows.Count = 0 Then
                            ' The empty Stock_A result is cleared so that the reread at the end of
                            ' this branch leaves the new item as Rows(0).
                            DS.Tables("Stock_A").Clear()
                            Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Replace(.Item(0, N).Value & "", "'", "''") & "'", "Stock_V", DS)
                            If DS.Tables("Stock_V").Rows.Count = 0 Then
                                ' A new Stock_V entry gets its code from Read_SCode_Stock. It is
                                ' created empty, then updated with that code and the column 0
                                ' name.
                                SNSN = Read_SCode_Stock("Stock_V")
                                T_NumRec = Add_Rec_Empty(17, "Stock_V")
                                Data_UpDate("Stock_V", "[Code] = '" & SNSN & "', [Name] = '" & Replace(.Item(0, N).Value & "", "'", "''") & "'", " Where [Number] = " & T_NumRec)
                            End If
                            ' Stock_V is cleared so the next row's name lookup starts empty.
                            DS.Tables("Stock_V").Clear()
                            Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Replace(.Item(1, N).Value & "", "'", "''") & "'", "Stock_W", DS)
                            ' If no Stock_W row has the column 1 name, one is created the same way
                            ' as the Stock_V entry. Otherwise the existing row's Code and Number
                            ' are taken.
                            If DS.Tables("Stock_W").Rows.Count = 0 Then
                                SNSN = Read_SCode_Stock("Stock_W")
                                T_NumRec = Add_Rec_Empty(17, "Stock_W")
                                Data_UpDate("Stock_W", "[Code] = '" & SNSN & "', [Name] = '" & Replace(.Item(1, N).Value & "", "'", "''") & "'", " Where [Number] = " & T_NumRec)
                            Else
                                ' After either branch, SNSN and T_NumRec refer to the Stock_W row
                                ' for this group name.
                                SNSN = DS.Tables("Stock_W").Rows(0)("Code").ToString
                                T_NumRec = DS.Tables("Stock_W").Rows(0)("Number").ToString
                            End If
                            ' Stock_W is cleared for the same reason as Stock_V.
                            DS.Tables("Stock_W").Clear()
                            ' tNumInv holds the Number of the empty Stock_A row that the update
                            ' below fills.
                            tNumInv = Add_Rec_Empty(1, "Stock_A")
                            ' The grid layout decides which columns feed Stock_A. When true,
                            ' mensure comes from 6, colour from 7 and Type1 from 9. When false,
                            ' mensure comes from 5 and colour from 6, and Type1 is not written. In
                            ' both cases Serial1 comes from column 4.
                            If Users_Check(11) = True Then
                                Data_UpDate("Stock_A", "[Code] = '" & Replace(.Item(2, N).Value & "", "'", "''") & "', " &
                                                       "[NameA] = '" & Replace(.Item(3, N).Value & "", "'", "''") & "', " &
                                                       "[SGroup] = '" & Replace(.Item(1, N).Value & "", "'", "''") & "', " &
                                                       "[Mensure] = '" & Replace(.Item(6, N).Value & "", "'", "''") & "', " &
                                                       "[Color] = '" & Replace(.Item(7, N).Value & "", "'", "''") & "', " &
                                                       "[Money] = '" & Users_Money & "', " &
                                                       "[RMoney] = '" & Users_RmzMoney & "', " &
                                                       "[Type1] = '" & Replace(.Item(9, N).Value & "", "'", "''") & "', " &
                                                       "[Serial1] = '" & Replace(.Item(4, N).Value & "", "'", "''") & "'",
                                                       " Where [Number] = " & tNumInv)
                            Else
                                ' In the second layout, columns 5 and 6 hold mensure and colour,
                                ' and no type is written.
                                Data_UpDate("Stock_A", "[Code] = '" & Replace(.Item(2, N).Value & "", "'", "''") & "', " &
                                                       "[NameA] = '" & Replace(.Item(3, N).Value & "", "'", "''") & "', " &
                                                       "[SGroup] = '" & Replace(.Item(1, N).Value & "", "'", "''") & "', " &
                                                       "[Mensure] = '" & Replace(.Item(5, N).Value & "", "'", "''") & "', " &
                                                       "[Color] = '" & Replace(.Item(6, N).Value & "", "'", "''") & "', " &
                                                       "[Money] = '" & Users_Money & "', " &
                                                       "[RMoney] = '" & Users_RmzMoney & "', " &
                                                       "[Serial1] = '" & Replace(.Item(4, N).Value & "", "'", "''") & "'",
                                                       " Where [Number] = " & tNumInv)
                            End If

                            ' The new item is read back so that Stock_A Rows(0) supplies NameA,
                            ' Number, Gather and NumType for the code below, the same as for an
                            ' item that already existed.
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, N).Value & "", "'", "''") & "'", "Stock_A", DS)
                        End If
                        '=====================================================================================
                        If .Item(13, N).Value = "" Then
                            ' Date1 comes from column 13, or from the form date SDate when that
                            ' cell is blank, and is formatted with S_Date. Text in column 13 that
                            ' CDate cannot convert ends the save through the error handler.
                            SNSN = Format(SDate.Value, S_Date)
                        Else
                            SNSN = Format(CDate(.Item(13, N).Value), S_Date)
                        End If
                        ' Date2 follows the same rule using column 14.
                        If .Item(14, N).Value = "" Then
                            SNSN1 = Format(SDate.Value, S_Date)
                        Else
                            SNSN1 = Format(CDate(.Item(14, N).Value), S_Date)
                        End If
                        ' Unless the group cell is "*", the name in column 3 is replaced with
                        ' Stock_A's NameA, so the saved line carries the stock table's name. With
                        ' "*", the typed name is kept.
                        If .Item(1, N).Value <> "*" Then .Item(3, N).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                        '----------------------------------------------------------------
                        If DS.Tables("Stock_A").Rows(0)("Gather").ToString = True And NoInv.Text <> "Produce Sample" Then
                            ' An item whose Stock_A Gather text converts to True gets an extra
                            ' line with TypeE 'X', written before its normal line, except under
                            ' "Produce Sample". This happens only in DG1.
                            If Users_Check(11) = True Then
                                ' The first gather call passes empty mensure, colour and type with
                                ' the flag False. The second call, made after the 'X' line is
                                ' written, passes the row's values with True.
                                Add_Gather_Items(NumRec, Send, CInt(DS.Tables("Stock_A").Rows(0)("Number").ToString), .Item(0, N).Value, "", "", "", Val(.Item(8, N).Value), False, NetSold, True, Users_Money, Users_SolM, SDate.Value, "Valid")
                            Else
                                ' In the second layout, the quantity (7), NumType (8) and their
                                ' product (9) are all passed.
                                Add_Gather_Items11(NumRec, Send, CInt(DS.Tables("Stock_A").Rows(0)("Number").ToString), .Item(0, N).Value, "", "", Val(.Item(7, N).Value), Val(.Item(8, N).Value), Val(.Item(9, N).Value), False, NetSold, True, Users_Money, Users_SolM, SDate.Value, "Valid")
                            End If

                            ' NetSold is divided by the line quantity to give a unit price,
                            ' rounded to Users_Digits. That quantity is column 8 in the first
                            ' layout and column 9 (quantity times NumType) in the second. For
                            ' example, NetSold 90 with quantity 3 gives 30. A zero quantity gives
                            ' 0, so there is no division by zero.
                            If Val(.Item(8, N).Value) <> 0 And Users_Check(11) = True Then
                                NetSold = Math.Round(NetSold / Val(.Item(8, N).Value), Users_Digits)
                            ElseIf Val(.Item(9, N).Value) <> 0 And Users_Check(11) = False Then
                                NetSold = Math.Round(NetSold / Val(.Item(9, N).Value), Users_Digits)
                            Else
                                NetSold = 0
                            End If
                            If Users_Check(11) = True Then
                                ' The gather line stores TypeE 'X', Discount 0, VAT 0, UPrice
                                ' NetSold, Total as quantity times NetSold rounded (3 × 30 = 90),
                                ' TVAT 0, SolRet 0 and Gather True. Serial takes column 5, BarCode
                                ' column 4 and Note column 12.
                                Data_Insert("Stock_G",
                            "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note]," &
                            " [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total]," &
                            " [TVAT], [SolRet], [Gather]",
                            "" & NumRec & ", " & NumP & ", '" & Replace(.Item(0, N).Value & "", "'", "''") & "', '" & Replace(.Item(1, N).Value & "", "'", "''") & "', " &
                            DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & Replace(.Item(2, N).Value & "", "'", "''") & "', '" & Replace(.Item(3, N).Value & "", "'", "''") & "', " &
                            "'" & Replace(.Item(5, N).Value & "", "'", "''") & "', '" & Replace(.Item(4, N).Value & "", "'", "''") & "', '" & Replace(.Item(12, N).Value & "", "'", "''") & "', '" & Replace(.Item(6, N).Value & "", "'", "''") & "'" &
                            ", '" & Replace(.Item(7, N).Value & "", "'", "''") & "', '" & SNSN & "', '" & SNSN1 & "', '" & Replace(.Item(9, N).Value & "", "'", "''") & "'," &
                            " 'X', 0, 0, " & Val(.Item(8, N).Value) & ", " & NetSold & ", " & Math.Round(Val(.Item(8, N).Value) * NetSold, Users_Digits) & ", 0, 0, " & Change_To_String(True))
                            Else
                                ' In the second layout, Serial gets Val of column 7, Type gets Val
                                ' of column 8 and Qty gets column 9. The reversal at the start of
                                ' a resave reads those same fields.
                                Data_Insert("Stock_G",
                            "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note]," &
                            " [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total]," &
                            " [TVAT], [SolRet], [Gather]",
                            "" & NumRec & ", " & NumP & ", '" & Replace(.Item(0, N).Value & "", "'", "''") & "', '" & Replace(.Item(1, N).Value & "", "'", "''") & "', " &
                            DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & Replace(.Item(2, N).Value & "", "'", "''") & "', '" & Replace(.Item(3, N).Value & "", "'", "''") & "', '" &
                            Val(.Item(7, N).Value) & "'," & " '" & Replace(.Item(4, N).Value & "", "'", "''") & "', '" & Replace(.Item(12, N).Value & "", "'", "''") & "', '" & Replace(.Item(5, N).Value & "", "'", "''") & "'" &
                            ", '" & Replace(.Item(6, N).Value & "", "'", "''") & "', '" & SNSN & "', '" & SNSN1 & "', '" & Val(.Item(8, N).Value) & "', " &
                            "'X', 0, 0, " & Val(.Item(9, N).Value) & ", " & NetSold & ", " & Math.Round(Val(.Item(9, N).Value) * NetSold, Users_Digits) & ", 0, 0, " & Change_To_String(True))
                            End If

                            ' The second gather call comes after the 'X' line is in Stock_G and
                            ' repeats NetSold with the row's own mensure, colour and type.
                            If Users_Check(11) = True Then
                                Add_Gather_Items(NumRec, Send, DS.Tables("Stock_A").Rows(0)("Number").ToString, .Item(0, N).Value, .Item(6, N).Value, .Item(7, N).Value, .Item(9, N).Value, Val(.Item(8, N).Value), True, NetSold, True, Users_Money, Users_SolM, SDate.Value, "Valid")
                            Else
                                Add_Gather_Items11(NumRec, Send, DS.Tables("Stock_A").Rows(0)("Number").ToString, .Item(0, N).Value, .Item(5, N).Value, .Item(6, N).Value, Val(.Item(7, N).Value), Val(.Item(8, N).Value), Val(.Item(9, N).Value), True, NetSold, True, Users_Money, Users_SolM, SDate.Value, "Valid")
                            End If
                            ' The gather line takes one Num, and the normal line written next
                            ' takes the following Num.
                            NumP += 1
                        End If
                        '-----------------------------------------------------------------------------------
                        If NoInv.Text <> "Produce Sample" Then
                            ' The normal line's balance effect is skipped for "Produce Sample".
                            ' DG1 passes 0 as the grid marker and 0 for NetSold, with UPrice from
                            ' column 10 and Total from column 11.
                            If Users_Check(11) = True Then
                                Add_Balance_Items(0, 0, Send, .Item(2, N).Value, .Item(0, N).Value, .Item(6, N).Value, .Item(7, N).Value, .Item(9, N).Value, Val(.Item(8, N).Value), Val(.Item(10, N).Value), Val(.Item(11, N).Value), Users_Money, Users_SolM, NumRec, SDate.Value, "Valid")
                            Else
                                ' The second-layout call passes quantity, NumType and their
                                ' product separately, then price and total.
                                Add_Balance_Items11(0, 0, Send, .Item(2, N).Value, .Item(0, N).Value, .Item(5, N).Value, .Item(6, N).Value, Val(.Item(7, N).Value), Val(.Item(8, N).Value), Val(.Item(9, N).Value), Val(.Item(10, N).Value), Val(.Item(11, N).Value), Users_Money, Users_SolM, NumRec, SDate.Value, "Valid")
                            End If
                        End If
                        '----------------------------------------
                        If Users_Check(11) = True Then
                            ' The normal DG1 line stores TypeE '', Discount 0, VAT 0 (the DG1
                            ' marker), Qty, UPrice and Total from the grid, and the item's Gather
                            ' flag converted by Change_To_String.
                            Data_Insert("Stock_G",
                            "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note]," &
                            " [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total]," &
                            " [TVAT], [SolRet], [Gather]",
                            "" & NumRec & ", " & NumP & ", '" & Replace(.Item(0, N).Value & "", "'", "''") & "', '" & Replace(.Item(1, N).Value & "", "'", "''") & "', " &
                            DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & Replace(.Item(2, N).Value & "", "'", "''") & "', '" & Replace(.Item(3, N).Value & "", "'", "''") & "', " &
                            "'" & Replace(.Item(5, N).Value & "", "'", "''") & "', '" & Replace(.Item(4, N).Value & "", "'", "''") & "', '" & Replace(.Item(12, N).Value & "", "'", "''") & "', '" & Replace(.Item(6, N).Value & "", "'", "''") & "'" &
                            ", '" & Replace(.Item(7, N).Value & "", "'", "''") & "', '" & SNSN & "', '" & SNSN1 & "', '" & Replace(.Item(9, N).Value & "", "'", "''") & "'," &
                            " '', 0, 0, " & Val(.Item(8, N).Value) & ", " & Val(.Item(10, N).Value) & ", " & Val(.Item(11, N).Value) & ", 0, 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString))
                        Else
                            ' This is the same normal line in the second layout, with quantity in
                            ' Serial, NumType in Type and column 9 in Qty.
                            Data_Insert("Stock_G",
                            "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note]," &
                            " [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total]," &
                            " [TVAT], [SolRet], [Gather]",
                            "" & NumRec & ", " & NumP & ", '" & Replace(.Item(0, N).Value & "", "'", "''") & "', '" & Replace(.Item(1, N).Value & "", "'", "''") & "', " &
                            DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & Replace(.Item(2, N).Value & "", "'", "''") & "', '" & Replace(.Item(3, N).Value & "", "'", "''") & "', '" &
                            Val(.Item(7, N).Value) & "'," & " '" & Replace(.Item(4, N).Value & "", "'", "''") & "', '" & Replace(.Item(12, N).Value & "", "'", "''") & "', '" & Replace(.Item(5, N).Value & "", "'", "''") & "'" &
                            ", '" & Replace(.Item(6, N).Value & "", "'", "''") & "', '" & SNSN & "', '" & SNSN1 & "', '" & Val(.Item(8, N).Value) & "', " &
                            "'', 0, 0, " & Val(.Item(9, N).Value) & ", " & Val(.Item(10, N).Value) & ", " & Val(.Item(11, N).Value) & ", 0, 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString))
                        End If
                        ' Stock_A is cleared so the next row's lookup leaves its own item as
                        ' Rows(0).
                        DS.Tables("Stock_A").Clear()
                        ' NumP advances once for each normal line, whether or not a gather line
                        ' came before it.
                        NumP += 1
                        ' PassGo is read here but not set in this method. When it is true outside
                        ' "Produce Sample", a warning with the row's code and name is shown, and
                        ' saving continues with the next row.
                        If PassGo = True And NoInv.Text <> "Produce Sample" Then

                            MsgBox("The product qty " & .Item(2, N).Value & " - " & .Item(3, N).Value & " is negative", MsgBoxStyle.Exclamation, STitle)
                        End If
                    End If
                Next
            End With

            '======================================================================
            '======================================================================
            With DG2
                ' DG2 follows the same rules as DG1, with three differences: it never writes a
                ' gather line, each line gets a share of SolOther as NetSold, and 1 marks its
                ' lines.
                For N = 0 To .RowCount - 1
                    ' Rows with an empty code cell are skipped, as in DG1.
                    If .Item(2, N).Value <> "" Then
                        ' The code lookup and creation of a missing item match the DG1 loop.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, N).Value & "", "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count = 0 Then
                            ' The empty result is cleared before the reread, as in DG1.
                            DS.Tables("Stock_A").Clear()
                            Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Replace(.Item(0, N).Value & "", "'", "''") & "'", "Stock_V", DS)
                            If DS.Tables("Stock_V").Rows.Count = 0 Then
                                ' A missing Stock_V name is created as in DG1.
                                SNSN = Read_SCode_Stock("Stock_V")
                                T_NumRec = Add_Rec_Empty(17, "Stock_V")
                                Data_UpDate("Stock_V", "[Code] = '" & SNSN & "', [Name] = '" & Replace(.Item(0, N).Value & "", "'", "''") & "'", " Where [Number] = " & T_NumRec)
                            End If
                            DS.Tables("Stock_V").Clear()
                            ' The Stock_W group lookup or creation matches DG1.
                            Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Replace(.Item(1, N).Value & "", "'", "''") & "'", "Stock_W", DS)
                            If DS.Tables("Stock_W").Rows.Count = 0 Then
                                SNSN = Read_SCode_Stock("Stock_W")
                                T_NumRec = Add_Rec_Empty(17, "Stock_W")
                                Data_UpDate("Stock_W", "[Code] = '" & SNSN & "', [Name] = '" & Replace(.Item(1, N).Value & "", "'", "''") & "'", " Where [Number] = " & T_NumRec)
                            Else
                                SNSN = DS.Tables("Stock_W").Rows(0)("Code").ToString
                                T_NumRec = DS.Tables("Stock_W").Rows(0)("Number").ToString
                            End If
                            DS.Tables("Stock_W").Clear()
                            ' The new Stock_A row for DG2 is filled using the same column layout
                            ' rules as DG1.
                            tNumInv = Add_Rec_Empty(1, "Stock_A")
                            If Users_Check(11) = True Then
                                Data_UpDate("Stock_A", "[Code] = '" & Replace(.Item(2, N).Value & "", "'", "''") & "', " &
                                                       "[NameA] = '" & Replace(.Item(3, N).Value & "", "'", "''") & "', " &
                                                       "[SGroup] = '" & Replace(.Item(1, N).Value & "", "'", "''") & "', " &
                                                       "[Mensure] = '" & Replace(.Item(6, N).Value & "", "'", "''") & "', " &
                                                       "[Color] = '" & Replace(.Item(7, N).Value & "", "'", "''") & "', " &
                                                       "[Money] = '" & Users_Money & "', " &
                                                       "[RMoney] = '" & Users_RmzMoney & "', " &
                                                       "[Type1] = '" & Replace(.Item(9, N).Value & "", "'", "''") & "', " &
                                                       "[Serial1] = '" & Replace(.Item(4, N).Value & "", "'", "''") & "'",
                                                       " Where [Number] = " & tNumInv)
                            Else
                                Data_UpDate("Stock_A", "[Code] = '" & Replace(.Item(2, N).Value & "", "'", "''") & "', " &
                                                       "[NameA] = '" & Replace(.Item(3, N).Value & "", "'", "''") & "', " &
                                                       "[SGroup] = '" & Replace(.Item(1, N).Value & "", "'", "''") & "', " &
                                                       "[Mensure] = '" & Replace(.Item(5, N).Value & "", "'", "''") & "', " &
                                                       "[Color] = '" & Replace(.Item(6, N).Value & "", "'", "''") & "', " &
                                                       "[Money] = '" & Users_Money & "', " &
                                                       "[RMoney] = '" & Users_RmzMoney & "', " &
                                                       "[Serial1] = '" & Replace(.Item(4, N).Value & "", "'", "''") & "'",
                                                       " Where [Number] = " & tNumInv)
                            End If

                            ' The new item is reread so that Rows(0) serves the rest of this row.
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, N).Value & "", "'", "''") & "'", "Stock_A", DS)
                        End If
                        If .Item(13, N).Value = "" Then
                            ' Date1 falls back to SDate when column 13 is blank.
                            SNSN = Format(SDate.Value, S_Date)
                        Else
                            SNSN = Format(CDate(.Item(13, N).Value), S_Date)
                        End If
                        If .Item(14, N).Value = "" Then
                            ' Date2 falls back to SDate when column 14 is blank.
                            SNSN1 = Format(SDate.Value, S_Date)
                        Else
                            SNSN1 = Format(CDate(.Item(14, N).Value), S_Date)
                        End If
                        ' Each DG2 line gets a share of SolOther in proportion to its total: line
                        ' total times SolOther divided by Total2, rounded. For example, a total of
                        ' 200 with SolOther 50 and Total2 1000 gives 10. A zero Total2 gives 0.
                        If Val(Total2.Text) <> 0 Then
                            NetSold = Math.Round(Val(.Item(11, N).Value) * Val(SolOther.Text) / Val(Total2.Text), Users_Digits)
                        Else
                            NetSold = 0
                        End If
                        ' The name replacement with NameA works as in DG1, and "*" keeps the typed
                        ' name.
                        If .Item(1, N).Value <> "*" Then .Item(3, N).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString

                        ' Balance is skipped for "Produce Sample". Otherwise DG2 passes marker 1
                        ' and this line's NetSold share.
                        If NoInv.Text <> "Produce Sample" Then
                            If Users_Check(11) = True Then
                                Add_Balance_Items(1, NetSold, Send, .Item(2, N).Value, .Item(0, N).Value,
                                                  .Item(6, N).Value, .Item(7, N).Value, .Item(9, N).Value,
                                                  Val(.Item(8, N).Value), Val(.Item(10, N).Value), Val(.Item(11, N).Value), Users_Money, Users_SolM, NumRec, SDate.Value, "Valid")
                            Else
                                ' The second-layout call has the same argument order as in DG1,
                                ' with marker 1.
                                Add_Balance_Items11(1, NetSold, Send, .Item(2, N).Value, .Item(0, N).Value,
                                                 .Item(5, N).Value, .Item(6, N).Value,
                                                 Val(.Item(7, N).Value), Val(.Item(8, N).Value), Val(.Item(9, N).Value), Val(.Item(10, N).Value), Val(.Item(11, N).Value), Users_Money, Users_SolM, NumRec, SDate.Value, "Valid")
                            End If

                        End If

                        If Users_Check(11) = True Then
                            ' The DG2 line stores VAT 1 so a later reversal knows its grid. Its
                            ' Gather flag comes from Stock_A, and TVAT and SolRet are 0.
                            Data_Insert("Stock_G",
                            "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note]," &
                            " [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total]," &
                            " [TVAT], [SolRet], [Gather]",
                            "" & NumRec & ", " & NumP & ", '" & Replace(.Item(0, N).Value & "", "'", "''") & "', '" & Replace(.Item(1, N).Value & "", "'", "''") & "', " &
                            DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & Replace(.Item(2, N).Value & "", "'", "''") & "', '" & Replace(.Item(3, N).Value & "", "'", "''") & "', " &
                            "'" & Replace(.Item(5, N).Value & "", "'", "''") & "', '" & Replace(.Item(4, N).Value & "", "'", "''") & "', '" & Replace(.Item(12, N).Value & "", "'", "''") & "', '" & Replace(.Item(6, N).Value & "", "'", "''") & "'" &
                            ", '" & Replace(.Item(7, N).Value & "", "'", "''") & "', '" & SNSN & "', '" & SNSN1 & "', '" & Replace(.Item(9, N).Value & "", "'", "''") & "'," &
                            " '', 0, 1, " & Val(.Item(8, N).Value) & ", " & Val(.Item(10, N).Value) & ", " & Val(.Item(11, N).Value) & ", 0, 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString))
                        Else
                            ' This is the second-layout form of the DG2 line.
                            Data_Insert("Stock_G",
                            "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note]," &
                            " [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total]," &
                            " [TVAT], [SolRet], [Gather]",
                            "" & NumRec & ", " & NumP & ", '" & Replace(.Item(0, N).Value & "", "'", "''") & "', '" & Replace(.Item(1, N).Value & "", "'", "''") & "', " &
                            DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & Replace(.Item(2, N).Value & "", "'", "''") & "', '" & Replace(.Item(3, N).Value & "", "'", "''") & "', '" &
                            Val(.Item(7, N).Value) & "'," & " '" & Replace(.Item(4, N).Value & "", "'", "''") & "', '" & Replace(.Item(12, N).Value & "", "'", "''") & "', '" & Replace(.Item(5, N).Value & "", "'", "''") & "'" &
                            ", '" & Replace(.Item(6, N).Value & "", "'", "''") & "', '" & SNSN & "', '" & SNSN1 & "', '" & Val(.Item(8, N).Value) & "', " &
                            "'', 0, 1, " & Val(.Item(9, N).Value) & ", " & Val(.Item(10, N).Value) & ", " & Val(.Item(11, N).Value) & ", 0, 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString))
                        End If
                        ' Stock_A is cleared after each DG2 row.
                        DS.Tables("Stock_A").Clear()
                        ' NumP continues from where DG1 stopped.
                        NumP += 1
                        ' The negative-quantity warning works as in DG1.
                        If PassGo = True And NoInv.Text <> "Produce Sample" Then

                            MsgBox("The product qty " & .Item(2, N).Value & " - " & .Item(3, N).Value & " is negative", MsgBoxStyle.Exclamation, STitle)
                        End If
                    End If
                Next
            End With

            '===============================================================
            '===============================================================
        Else
            ' DG3 is written only for "Correction Items". It has no gather lines and no SolOther
            ' share, and 2 marks its lines.
            With DG3
                ' Rows with an empty code cell are skipped.
                For N = 0 To .RowCount - 1
                    If .Item(2, N).Value <> "" Then
                        ' The code lookup and creation of a missing item match DG1.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, N).Value & "", "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count = 0 Then
                            ' The empty result is cleared before the reread.
                            DS.Tables("Stock_A").Clear()
                            Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Replace(.Item(0, N).Value & "", "'", "''") & "'", "Stock_V", DS)
                            If DS.Tables("Stock_V").Rows.Count = 0 Then
                                ' A missing Stock_V name is created as in DG1.
                                SNSN = Read_SCode_Stock("Stock_V")
                                T_NumRec = Add_Rec_Empty(17, "Stock_V")
                                Data_UpDate("Stock_V", "[Code] = '" & SNSN & "', [Name] = '" & Replace(.Item(0, N).Value & "", "'", "''") & "'", " Where [Number] = " & T_NumRec)
                            End If
                            DS.Tables("Stock_V").Clear()
                            ' The Stock_W group lookup or creation matches DG1.
                            Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Replace(.Item(1, N).Value & "", "'", "''") & "'", "Stock_W", DS)
                            If DS.Tables("Stock_W").Rows.Count = 0 Then
                                SNSN = Read_SCode_Stock("Stock_W")
                                T_NumRec = Add_Rec_Empty(17, "Stock_W")
                                Data_UpDate("Stock_W", "[Code] = '" & SNSN & "', [Name] = '" & Replace(.Item(1, N).Value & "", "'", "''") & "'", " Where [Number] = " & T_NumRec)
                            Else
                                SNSN = DS.Tables("Stock_W").Rows(0)("Code").ToString
                                T_NumRec = DS.Tables("Stock_W").Rows(0)("Number").ToString
                            End If
                            DS.Tables("Stock_W").Clear()
                            ' The new Stock_A row follows the same layout rules as the other
                            ' grids.
                            tNumInv = Add_Rec_Empty(1, "Stock_A")
                            If Users_Check(11) = True Then
                                Data_UpDate("Stock_A", "[Code] = '" & Replace(.Item(2, N).Value & "", "'", "''") & "', " &
                                                       "[NameA] = '" & Replace(.Item(3, N).Value & "", "'", "''") & "', " &
                                                       "[SGroup] = '" & Replace(.Item(1, N).Value & "", "'", "''") & "', " &
                                                       "[Mensure] = '" & Replace(.Item(6, N).Value & "", "'", "''") & "', " &
                                                       "[Color] = '" & Replace(.Item(7, N).Value & "", "'", "''") & "', " &
                                                       "[Money] = '" & Users_Money & "', " &
                                                       "[RMoney] = '" & Users_RmzMoney & "', " &
                                                       "[Type1] = '" & Replace(.Item(9, N).Value & "", "'", "''") & "', " &
                                                       "[Serial1] = '" & Replace(.Item(4, N).Value & "", "'", "''") & "'",
                                                       " Where [Number] = " & tNumInv)
                            Else
                                Data_UpDate("Stock_A", "[Code] = '" & Replace(.Item(2, N).Value & "", "'", "''") & "', " &
                                                       "[NameA] = '" & Replace(.Item(3, N).Value & "", "'", "''") & "', " &
                                                       "[SGroup] = '" & Replace(.Item(1, N).Value & "", "'", "''") & "', " &
                                                       "[Mensure] = '" & Replace(.Item(5, N).Value & "", "'", "''") & "', " &
                                                       "[Color] = '" & Replace(.Item(6, N).Value & "", "'", "''") & "', " &
                                                       "[Money] = '" & Users_Money & "', " &
                                                       "[RMoney] = '" & Users_RmzMoney & "', " &
                                                       "[Serial1] = '" & Replace(.Item(4, N).Value & "", "'", "''") & "'",
                                                       " Where [Number] = " & tNumInv)
                            End If

                            ' The reread leaves the new item as Rows(0).
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, N).Value & "", "'", "''") & "'", "Stock_A", DS)
                        End If
                        If .Item(13, N).Value = "" Then
                            ' Date1 falls back to SDate when column 13 is blank.
                            SNSN = Format(SDate.Value, S_Date)
                        Else
                            SNSN = Format(CDate(.Item(13, N).Value), S_Date)
                        End If
                        If .Item(14, N).Value = "" Then
                            ' Date2 falls back to SDate when column 14 is blank.
                            SNSN1 = Format(SDate.Value, S_Date)
                        Else
                            SNSN1 = Format(CDate(.Item(14, N).Value), S_Date)
                        End If

                        '----------------------------------------------------------------------------------

                        If .Item(1, N).Value <> "*" Then .Item(3, N).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString

                        ' DG3 always posts its balance with marker 2 and NetSold 0. There is no
                        ' "Produce Sample" test here, because this branch runs only for
                        ' "Correction Items".
                        If Users_Check(11) = True Then
                            Add_Balance_Items(2, 0, Send, .Item(2, N).Value, .Item(0, N).Value,
                                              .Item(6, N).Value, .Item(7, N).Value, .Item(9, N).Value,
                                              Val(.Item(8, N).Value), Val(.Item(10, N).Value), Val(.Item(11, N).Value), Users_Money, Users_SolM, NumRec, SDate.Value, "Valid")
                        Else
                            ' The second-layout call uses marker 2.
                            Add_Balance_Items11(2, 0, Send, .Item(2, N).Value, .Item(0, N).Value,
                                             .Item(5, N).Value, .Item(6, N).Value,
                                             Val(.Item(7, N).Value), Val(.Item(8, N).Value), Val(.Item(9, N).Value), Val(.Item(10, N).Value), Val(.Item(11, N).Value), Users_Money, Users_SolM, NumRec, SDate.Value, "Valid")
                        End If

                        If Users_Check(11) = True Then
                            ' In the first layout, the DG3 line stores VAT 2 and puts Stock_A's
                            ' NumType into TVAT. That value is joined in without quotes, so it
                            ' must be numeric text.
                            Data_Insert("Stock_G",
                            "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note]," &
                            " [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total]," &
                            " [TVAT], [SolRet], [Gather]",
                            "" & NumRec & ", " & NumP & ", '" & Replace(.Item(0, N).Value & "", "'", "''") & "', '" & Replace(.Item(1, N).Value & "", "'", "''") & "', " &
                            DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & Replace(.Item(2, N).Value & "", "'", "''") & "', '" & Replace(.Item(3, N).Value & "", "'", "''") & "', " &
                            "'" & Replace(.Item(5, N).Value & "", "'", "''") & "', '" & Replace(.Item(4, N).Value & "", "'", "''") & "', '" & Replace(.Item(12, N).Value & "", "'", "''") & "', '" & Replace(.Item(6, N).Value & "", "'", "''") & "'" &
                            ", '" & Replace(.Item(7, N).Value & "", "'", "''") & "', '" & SNSN & "', '" & SNSN1 & "', '" & Replace(.Item(9, N).Value & "", "'", "''") & "'," &
                            " '', 0, 2, " & Val(.Item(8, N).Value) & ", " & Val(.Item(10, N).Value) & ", " & Val(.Item(11, N).Value) & ", " & DS.Tables("Stock_A").Rows(0)("NumType").ToString & ", 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString))
                        Else
                            ' The second-layout DG3 line stores VAT 2 and TVAT 0.
                            Data_Insert("Stock_G",
                            "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note]," &
                            " [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total]," &
                            " [TVAT], [SolRet], [Gather]",
                            "" & NumRec & ", " & NumP & ", '" & Replace(.Item(0, N).Value & "", "'", "''") & "', '" & Replace(.Item(1, N).Value & "", "'", "''") & "', " &
                            DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & Replace(.Item(2, N).Value & "", "'", "''") & "', '" & Replace(.Item(3, N).Value & "", "'", "''") & "', '" &
                            Val(.Item(7, N).Value) & "'," & " '" & Replace(.Item(4, N).Value & "", "'", "''") & "', '" & Replace(.Item(12, N).Value & "", "'", "''") & "', '" & Replace(.Item(5, N).Value & "", "'", "''") & "'" &
                            ", '" & Replace(.Item(6, N).Value & "", "'", "''") & "', '" & SNSN & "', '" & SNSN1 & "', '" & Val(.Item(8, N).Value) & "', " &
                            "'', 0, 2, " & Val(.Item(9, N).Value) & ", " & Val(.Item(10, N).Value) & ", " & Val(.Item(11, N).Value) & ", 0, 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString))
                        End If
                        ' Stock_A is cleared after each DG3 row.
                        DS.Tables("Stock_A").Clear()
                        ' NumP numbers DG3 lines from 1, because DG1 and DG2 are not written on
                        ' this path.
                        NumP += 1
                        ' This test is always true on the NoInv side here, so only PassGo decides
                        ' whether the warning shows.
                        If PassGo = True And NoInv.Text <> "Produce Sample" Then

                            ' The warning does not stop the loop.
                            MsgBox("The product qty " & .Item(2, N).Value & " - " & .Item(3, N).Value & " is negative", MsgBoxStyle.Exclamation, STitle)
                        End If
                    End If
                Next

            End With

        End If
        '============================================================================
        '============================================================================
        If Send = True Then
            ' Send picks one of two Arabic labels, and that label is stored in SSend. Its
            ' To_English form is stored in SSendE.
            SNSN = "مرحل"
        Else
            SNSN = "غير مرحل"
        End If
        ' For "Correction Items", Total1 is copied from Total3 before the header is written, so
        ' the header Total comes from Total3.
        If NoInv.Text = "Correction Items" Then
            ' This changes the visible Total1 box as well as the saved value.
            Total1.Text = Total3.Text
        End If
        ' The header is written last, after all lines. NoInvE keeps NoInv.Text as typed, and NoInv
        ' stores its To_Arabic form, which is the field the Arabic-label test at the start of a
        ' resave reads. SolNet comes from Total2, CPay is 0 and Pay is 'Valid', the same value the
        ' line calls pass.
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 6, [Date] = '" & Format(SDate.Value, S_Date) & "', " &
                    "[NumInv] = '" & NumInv.Text.Replace("'", "''") & "', [NoInvE] = '" & NoInv.Text.Replace("'", "''") & "', [NoInv] = '" & To_Arabic(NoInv.Text).Replace("'", "''") & "', [Total] = " & Val(Total1.Text) & ", " &
                    "[SolNet] = " & Val(Total2.Text) & ", [SolOther] = " & Val(SolOther.Text) & ", [TSaleE] = '" & TSale.Text.Replace("'", "''") & "', " &
                    "[TSale] = '" & To_Arabic(TSale.Text).Replace("'", "''") & "', [Note] = '" & Note.Text.Replace("'", "''") & "', " &
                    "[CPay] = 0, [Money] = '" & Users_Money & "', [SolM] = " & Users_SolM & ", [Audit] = " & Change_To_String(Audit.Checked) & ", [SP] = " & Change_To_String(SP.Checked) & ", " &
                    "[Send] = " & Change_To_String(Send) & ", [SSend] = '" & SNSN & "', [Pay] = 'Valid', " &
                    "[SSendE] = '" & To_English(SNSN) & "', [UserName] = '" & Users_UserName & "', " &
                    "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
        ' Majed runs only on the success path, after the header update.
        Majed()
        Me.Cursor = Cursors.Default
        ' The title shows the user and NumB, which for a new document is the number obtained
        ' before its header row was created.
        Me.Text = "Collection & Dismantling / " & Users_UserName & " - " & NumB
        ' Exit Sub keeps the success path from running into the error handler.
        Exit Sub
SS_Save_Err:
        ' The cursor is put back even when the save stops partway.
        Me.Cursor = Cursors.Default
        ' Ok is set to False here and nowhere else in this method, so a caller that checks it sees
        ' only failures flagged by this method.
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub
End Class
