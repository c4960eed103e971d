' Starts in-cell editing for the three item grids. pEditGrid takes a grid number, the key that
' started editing and the target cell, and picks an editor for that column: the grid's combo box,
' text box or date picker. Combo editors are filled first by Read_Stock, Read_SGroup, Read_Serial,
' Read_Type or Read_Text, then shown through Activation_Item, then given their text. Flag 11 of
' Users_Check moves the serial, measure, colour and type lists between columns, the same shift
' DG_Size applies to column widths and visibility. Keys other than code 0 are replayed into the
' new editor with SendKeys.
Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index picks the grid and its editors: 1 uses DG1, ACombo1, Text1 and TDate1, and 2 and 3 use
    ''' their numbered twins. Code 0 fills the editor from the cell. Any other key empties the
    ''' editor and replays the key, with two exceptions: column 4 writes an ordinary character
    ''' directly, and the date columns 13 and 14 drop the key. Grid 3 has no type-list editor, and
    ''' it refuses column 9 always and column 8 without flag 11.
    ''' </summary>
    Private Sub pEditGrid(ByVal Index As Integer, ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        ' A failing statement is skipped and the next one runs. For example, a date-column cell
        ' whose text cannot convert to a date leaves the picker at its previous value.
        On Error Resume Next
        If Index = 1 Then
            ' Codes 13 and 27 fail this test, so those two keys open no editor at all.
            If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then

                ' Code 0 (F2) opens the editor already holding the cell's current value. Any other
                ' key opens an empty editor and passes that key on.
                If Asc(KeyCode) = 0 Then
                    ' Columns 0 and 1 load their lists from Read_Stock and Read_SGroup. Every
                    ' combo path follows the same order: it loads the choices, then calls
                    ' Activation_Item with kind 1, then sets the text, so the cell value is
                    ' written into the freshly loaded combo.
                    If Col = 0 Then
                        Read_Stock(ACombo1)
                        Activation_Item(1, 1)
                        ACombo1.Text = DG1.Item(Col, Row).Value
                    ElseIf Col = 1 Then
                        Read_SGroup(ACombo1)
                        Activation_Item(1, 1)
                        ACombo1.Text = DG1.Item(Col, Row).Value
                    ElseIf Col = 5 And Users_Check(11) Then
                        ' The serial choices depend on the row: the value in column 2 of that same
                        ' row is passed to Read_Serial.
                        Read_Serial(ACombo1, DG1.Item(2, Row).Value)
                        Activation_Item(1, 1)
                        ACombo1.Text = DG1.Item(Col, Row).Value
                    ElseIf Col = 6 And Users_Check(11) Then
                        ' With flag 11 set, columns 6 and 7 get the measure and colour lists read
                        ' from Stock_B. The flag-off branches below move these lists one column
                        ' left.
                        Read_Text(ACombo1, "Stock_B", "Mensure")
                        Activation_Item(1, 1)
                        ACombo1.Text = DG1.Item(Col, Row).Value
                    ElseIf Col = 7 And Users_Check(11) Then
                        Read_Text(ACombo1, "Stock_B", "Color")
                        Activation_Item(1, 1)
                        ACombo1.Text = DG1.Item(Col, Row).Value
                    ElseIf Col = 5 And Users_Check(11) = False Then
                        ' Without flag 11 there is no serial column, so column 5 takes the measure
                        ' list and column 6 the colour list. Columns 7 and 9 then fall through to
                        ' the plain text box.
                        Read_Text(ACombo1, "Stock_B", "Mensure")
                        Activation_Item(1, 1)
                        ACombo1.Text = DG1.Item(Col, Row).Value
                    ElseIf Col = 6 And Users_Check(11) = False Then
                        Read_Text(ACombo1, "Stock_B", "Color")
                        Activation_Item(1, 1)
                        ACombo1.Text = DG1.Item(Col, Row).Value
                    ElseIf Col = 9 And Users_Check(11) Then
                        ' Column 9 offers the type list only under flag 11, and like the serial
                        ' list it is keyed by the row's column 2 value.
                        Read_Type(ACombo1, DG1.Item(2, Row).Value)
                        Activation_Item(1, 1)
                        ACombo1.Text = DG1.Item(Col, Row).Value


                    ElseIf Col = 13 Or Col = 14 Then
                        ' Kind 3 pairs with the date picker. An empty cell starts the picker at
                        ' the form-level SDate value, so a new row's date defaults to it.
                        Activation_Item(1, 3)
                        If DG1.Item(Col, Row).Value = "" Then
                            TDate1.Value = SDate.Value
                        Else
                            ' The cell value is converted implicitly. Text that is not a date
                            ' fails here and is skipped by On Error Resume Next.
                            TDate1.Value = DG1.Item(Col, Row).Value
                        End If


                    Else
                        ' Kind 2 pairs with the text box, which catches column 4 and every column
                        ' not listed above, including 7 and 9 when flag 11 is off.
                        Activation_Item(1, 2)
                        Text1.Text = DG1.Item(Col, Row).Value

                    End If
                    ' The date picker has no caret, so only the text and combo editors get End,
                    ' which moves the caret past the loaded value instead of leaving it at the
                    ' start.
                    If Col <> 13 And Col <> 14 Then
                        SendKeys.Send("{End}")
                    End If
                Else
                    ' Typing branch: the editor starts empty and the typed character is converted
                    ' by SendKeyText and sent with SendKeys. SendKeys delivers to the control that
                    ' holds focus when it is processed, so the key is sent after the editor is set
                    ' up.
                    If Col = 0 Then
                        Read_Stock(ACombo1)
                        Activation_Item(1, 1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 1 Then
                        Read_SGroup(ACombo1)
                        Activation_Item(1, 1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 4 And Asc(KeyCode) = 22 Then
                        ' In column 4, key code 22 is handled like ordinary typing elsewhere: the
                        ' box is cleared, the key is replayed, and End is sent.
                        Activation_Item(1, 2)

                        Text1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))

                        SendKeys.Send("{End}")
                    ElseIf Col = 4 And Asc(KeyCode) <> 22 Then
                        Activation_Item(1, 2)
                        ' Other keys in column 4 skip SendKeys: the character itself becomes the
                        ' text and the caret is placed after it. For example, typing 7 gives Text1
                        ' "7" with SelectionStart 1.
                        Text1.Text = KeyCode
                        Text1.SelectionStart = Text1.Text.Length

                    ElseIf Col = 5 And Users_Check(11) Then
                        Read_Serial(ACombo1, DG1.Item(2, Row).Value)
                        Activation_Item(1, 1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 6 And Users_Check(11) Then
                        Read_Text(ACombo1, "Stock_B", "Mensure")
                        Activation_Item(1, 1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 7 And Users_Check(11) Then
                        Read_Text(ACombo1, "Stock_B", "Color")
                        Activation_Item(1, 1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 5 And Users_Check(11) = False Then
                        Read_Text(ACombo1, "Stock_B", "Mensure")
                        Activation_Item(1, 1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 6 And Users_Check(11) = False Then
                        Read_Text(ACombo1, "Stock_B", "Color")
                        Activation_Item(1, 1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 9 And Users_Check(11) Then
                        Read_Type(ACombo1, DG1.Item(2, Row).Value)
                        Activation_Item(1, 1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))

                    ElseIf Col = 13 Or Col = 14 Then
                        ' The date columns ignore the typed key. The picker opens with the cell's
                        ' date, or SDate when the cell is empty, exactly as in the code 0 branch.
                        Activation_Item(1, 3)
                        If DG1.Item(Col, Row).Value = "" Then
                            TDate1.Value = SDate.Value
                        Else
                            TDate1.Value = DG1.Item(Col, Row).Value
                        End If


                    Else
                        ' The fallback replays the key and then sends End. Combo paths send no End
                        ' after their replayed key.
                        Activation_Item(1, 2)
                        Text1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                        SendKeys.Send("{End}")
                    End If
                End If
            End If
        ElseIf Index = 2 Then
            ' Grid 2 repeats grid 1's column rules with DG2, ACombo2, Text2 and TDate2, and passes
            ' grid number 2 to Activation_Item.
            If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then

                If Asc(KeyCode) = 0 Then
                    If Col = 0 Then
                        Read_Stock(ACombo2)
                        Activation_Item(2, 1)
                        ACombo2.Text = DG2.Item(Col, Row).Value
                    ElseIf Col = 1 Then
                        Read_SGroup(ACombo2)
                        Activation_Item(2, 1)
                        ACombo2.Text = DG2.Item(Col, Row).Value
                    ElseIf Col = 5 And Users_Check(11) Then
                        ' The serial list for grid 2 is keyed by column 2 of DG2's row, not of
                        ' DG1.
                        Read_Serial(ACombo2, DG2.Item(2, Row).Value)
                        Activation_Item(2, 1)
                        ACombo2.Text = DG2.Item(Col, Row).Value
                    ElseIf Col = 6 And Users_Check(11) Then
                        Read_Text(ACombo2, "Stock_B", "Mensure")
                        Activation_Item(2, 1)
                        ACombo2.Text = DG2.Item(Col, Row).Value
                    ElseIf Col = 7 And Users_Check(11) Then
                        Read_Text(ACombo2, "Stock_B", "Color")
                        Activation_Item(2, 1)
                        ACombo2.Text = DG2.Item(Col, Row).Value
                    ElseIf Col = 5 And Users_Check(11) = False Then
                        Read_Text(ACombo2, "Stock_B", "Mensure")
                        Activation_Item(2, 1)
                        ACombo2.Text = DG2.Item(Col, Row).Value
                    ElseIf Col = 6 And Users_Check(11) = False Then
                        Read_Text(ACombo2, "Stock_B", "Color")
                        Activation_Item(2, 1)
                        ACombo2.Text = DG2.Item(Col, Row).Value
                    ElseIf Col = 9 And Users_Check(11) Then
                        Read_Type(ACombo2, DG2.Item(2, Row).Value)
                        Activation_Item(2, 1)
                        ACombo2.Text = DG2.Item(Col, Row).Value

                    ElseIf Col = 13 Or Col = 14 Then
                        Activation_Item(2, 3)
                        If DG2.Item(Col, Row).Value = "" Then
                            ' All three grids share the single SDate value as the default for
                            ' empty date cells.
                            TDate2.Value = SDate.Value
                        Else
                            TDate2.Value = DG2.Item(Col, Row).Value
                        End If


                    Else
                        Activation_Item(2, 2)
                        ' The text box receives the raw cell value; the End sent next puts the
                        ' caret after it.
                        Text2.Text = DG2.Item(Col, Row).Value

                    End If
                    If Col <> 13 And Col <> 14 Then
                        SendKeys.Send("{End}")
                    End If
                Else
                    If Col = 0 Then
                        Read_Stock(ACombo2)
                        Activation_Item(2, 1)
                        ACombo2.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 1 Then
                        Read_SGroup(ACombo2)
                        Activation_Item(2, 1)
                        ACombo2.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 4 And Asc(KeyCode) = 22 Then
                        Activation_Item(2, 2)

                        Text2.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))

                        SendKeys.Send("{End}")
                    ElseIf Col = 4 And Asc(KeyCode) <> 22 Then
                        Activation_Item(2, 2)
                        ' The typed character replaces Text2 entirely; SelectionStart equal to the
                        ' length keeps further typing appended.
                        Text2.Text = KeyCode
                        Text2.SelectionStart = Text2.Text.Length

                    ElseIf Col = 5 And Users_Check(11) Then
                        Read_Serial(ACombo2, DG2.Item(2, Row).Value)
                        Activation_Item(2, 1)
                        ACombo2.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 6 And Users_Check(11) Then
                        Read_Text(ACombo2, "Stock_B", "Mensure")
                        Activation_Item(2, 1)
                        ACombo2.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 7 And Users_Check(11) Then
                        Read_Text(ACombo2, "Stock_B", "Color")
                        Activation_Item(2, 1)
                        ACombo2.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 5 And Users_Check(11) = False Then
                        Read_Text(ACombo2, "Stock_B", "Mensure")
                        Activation_Item(2, 1)
                        ACombo2.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 6 And Users_Check(11) = False Then
                        Read_Text(ACombo2, "Stock_B", "Color")
                        Activation_Item(2, 1)
                        ACombo2.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 9 And Users_Check(11) Then
                        Read_Type(ACombo2, DG2.Item(2, Row).Value)
                        Activation_Item(2, 1)
                        ACombo2.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))

                    ElseIf Col = 13 Or Col = 14 Then
                        Activation_Item(2, 3)
                        If DG2.Item(Col, Row).Value = "" Then
                            TDate2.Value = SDate.Value
                        Else
                            TDate2.Value = DG2.Item(Col, Row).Value
                        End If


                    Else
                        Activation_Item(2, 2)
                        Text2.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                        SendKeys.Send("{End}")
                    End If
                End If
            End If
        ElseIf Index = 3 Then
            ' These checks run before the key test, so grid 3 never opens an editor for column 9
            ' whatever key is pressed.
            If Col = 9 Then Exit Sub
            ' Column 8 of grid 3 is editable only while flag 11 is set.
            If Col = 8 And Users_Check(11) = False Then Exit Sub

            If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then

                If Asc(KeyCode) = 0 Then
                    If Col = 0 Then
                        Read_Stock(ACombo3)
                        Activation_Item(3, 1)
                        ACombo3.Text = DG3.Item(Col, Row).Value
                    ElseIf Col = 1 Then
                        Read_SGroup(ACombo3)
                        Activation_Item(3, 1)
                        ACombo3.Text = DG3.Item(Col, Row).Value
                    ElseIf Col = 5 And Users_Check(11) Then
                        ' Grid 3 has combo lists for columns 0, 1, 5, 6 and 7 only. With flag 11
                        ' off, column 7 falls through to Text3.
                        Read_Serial(ACombo3, DG3.Item(2, Row).Value)
                        Activation_Item(3, 1)
                        ACombo3.Text = DG3.Item(Col, Row).Value
                    ElseIf Col = 6 And Users_Check(11) Then
                        Read_Text(ACombo3, "Stock_B", "Mensure")
                        Activation_Item(3, 1)
                        ACombo3.Text = DG3.Item(Col, Row).Value
                    ElseIf Col = 7 And Users_Check(11) Then
                        Read_Text(ACombo3, "Stock_B", "Color")
                        Activation_Item(3, 1)
                        ACombo3.Text = DG3.Item(Col, Row).Value
                    ElseIf Col = 5 And Users_Check(11) = False Then
                        Read_Text(ACombo3, "Stock_B", "Mensure")
                        Activation_Item(3, 1)
                        ACombo3.Text = DG3.Item(Col, Row).Value
                    ElseIf Col = 6 And Users_Check(11) = False Then
                        Read_Text(ACombo3, "Stock_B", "Color")
                        Activation_Item(3, 1)
                        ACombo3.Text = DG3.Item(Col, Row).Value

                    ElseIf Col = 13 Or Col = 14 Then
                        Activation_Item(3, 3)
                        If DG3.Item(Col, Row).Value = "" Then
                            ' An empty date cell in grid 3 also starts from SDate.
                            TDate3.Value = SDate.Value
                        Else
                            TDate3.Value = DG3.Item(Col, Row).Value
                        End If

                    Else
                        Activation_Item(3, 2)
                        ' Kind 2 for grid 3 pairs with Text3, which receives the cell value
                        ' unchanged.
                        Text3.Text = DG3.Item(Col, Row).Value

                    End If
                    If Col <> 13 And Col <> 14 Then
                        SendKeys.Send("{End}")
                    End If
                Else
                    If Col = 0 Then
                        Read_Stock(ACombo3)
                        Activation_Item(3, 1)
                        ACombo3.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 1 Then
                        Read_SGroup(ACombo3)
                        Activation_Item(3, 1)
                        ACombo3.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 4 And Asc(KeyCode) = 22 Then
                        Activation_Item(3, 2)

                        Text3.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))

                        SendKeys.Send("{End}")
                    ElseIf Col = 4 And Asc(KeyCode) <> 22 Then
                        Activation_Item(3, 2)
                        ' The same column 4 rule as grids 1 and 2: the key becomes Text3's first
                        ' character without being replayed.
                        Text3.Text = KeyCode
                        Text3.SelectionStart = Text3.Text.Length

                    ElseIf Col = 5 And Users_Check(11) Then
                        Read_Serial(ACombo3, DG3.Item(2, Row).Value)
                        Activation_Item(3, 1)
                        ACombo3.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 6 And Users_Check(11) Then
                        Read_Text(ACombo3, "Stock_B", "Mensure")
                        Activation_Item(3, 1)
                        ACombo3.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 7 And Users_Check(11) Then
                        Read_Text(ACombo3, "Stock_B", "Color")
                        Activation_Item(3, 1)
                        ACombo3.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 5 And Users_Check(11) = False Then
                        Read_Text(ACombo3, "Stock_B", "Mensure")
                        Activation_Item(3, 1)
                        ACombo3.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 6 And Users_Check(11) = False Then
                        Read_Text(ACombo3, "Stock_B", "Color")
                        Activation_Item(3, 1)
                        ACombo3.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))

                    ElseIf Col = 13 Or Col = 14 Then
                        Activation_Item(3, 3)
                        If DG3.Item(Col, Row).Value = "" Then
                            ' As in the other grids, the typed key is discarded and only the
                            ' picker is prepared.
                            TDate3.Value = SDate.Value
                        Else
                            TDate3.Value = DG3.Item(Col, Row).Value
                        End If



                    Else
                        ' Grid 3's fallback clears Text3, replays the key and sends End, like the
                        ' other grids.
                        Activation_Item(3, 2)
                        Text3.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                        SendKeys.Send("{End}")
                    End If
                End If
            End If
        End If
    End Sub

End Class
