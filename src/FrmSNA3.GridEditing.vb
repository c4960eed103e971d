' Turns a keystroke on one of three item grids into an in-place edit by choosing an editor for the
' focused cell: a combo box, a text box or a date picker, each paired with its grid by number (DG1
' with ACombo1, Text1 and TDate1, and so on). The caller passes the grid number, the key, and the
' cell's column and row. Activation_Item is called with the grid number and an editor kind (1
' combo, 2 text, 3 date) before the editor receives its content. A key code of 0 opens the editor
' on the cell's current value, while a typed key opens it empty and replays the key into it
' through SendKeys. Column meanings shift with Users_Check(11), which decides whether columns 5 to
' 9 carry the Serial and Type fields.
Partial Public Class FrmSNA3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index 1, 2 and 3 pick DG1, DG2 and DG3, and any other value does nothing. Col and Row
    ''' address the cell in that grid, and KeyCode carries the pressed character, with code 0
    ''' marking an edit started without a character.
    ''' </summary>
    Private Sub pEditGrid(ByVal Index As Integer, ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        ' With Resume Next a failing statement is skipped and the rest of the branch still runs,
        ' so a cell value that cannot become a date leaves the picker at its previous value
        ' instead of raising.
        On Error Resume Next
        If Index = 1 Then
            ' Enter (13) and Escape (27) open no editor and leave the cell untouched.
            If Not Asc(KeyCode) = 13 And Not Asc(KeyCode) = 27 Then
                ' Code 0 path: the editor is loaded with the cell's existing value so the user
                ' amends it rather than retyping it.
                If Asc(KeyCode) = 0 Then 'กด F2 ก่อน Edit
                    If Col = 0 Then    ' Stock No
                        ' Read_Stock receives the combo before Activation_Item(1, 1) is called,
                        ' and the cell's value is copied into the combo last.
                        Call Read_Stock(Me.ACombo1) : Activation_Item(1, 1) : Me.ACombo1.Text = Me.DG1.Item(Col, Row).Value
                    ElseIf Col = 1 Then    ' SGroup
                        Call Read_SGroup(Me.ACombo1) : Activation_Item(1, 1) : Me.ACombo1.Text = Me.DG1.Item(Col, Row).Value
                    ElseIf Col = 5 And Users_Check(11) = True Then  ' Serial
                        ' The Serial and Type lookups take column 2 of the same row as their
                        ' argument, so what the combo is given depends on the value already held
                        ' in that row's column 2.
                        Call Read_Serial(Me.ACombo1, Me.DG1.Item(2, Row).Value) : Activation_Item(1, 1) : Me.ACombo1.Text = Me.DG1.Item(Col, Row).Value
                    ElseIf Col = 6 And Users_Check(11) = True Then  ' Mensure
                        Call Read_Text(Me.ACombo1, "Stock_B", "Mensure") : Activation_Item(1, 1) : Me.ACombo1.Text = Me.DG1.Item(Col, Row).Value
                    ElseIf Col = 7 And Users_Check(11) = True Then  ' Color
                        Call Read_Text(Me.ACombo1, "Stock_B", "Color") : Activation_Item(1, 1) : Me.ACombo1.Text = Me.DG1.Item(Col, Row).Value
                    ElseIf Col = 5 And Users_Check(11) = False Then  ' Mensure
                        Call Read_Text(Me.ACombo1, "Stock_B", "Mensure") : Activation_Item(1, 1) : Me.ACombo1.Text = Me.DG1.Item(Col, Row).Value
                    ElseIf Col = 6 And Users_Check(11) = False Then  ' Color
                        Call Read_Text(Me.ACombo1, "Stock_B", "Color") : Activation_Item(1, 1) : Me.ACombo1.Text = Me.DG1.Item(Col, Row).Value
                    ElseIf Col = 9 And Users_Check(11) = True Then  ' Type ของ Stock
                        Call Read_Type(Me.ACombo1, Me.DG1.Item(2, Row).Value) : Activation_Item(1, 1) : Me.ACombo1.Text = Me.DG1.Item(Col, Row).Value
                    Else
                        ' Columns 13 and 14 are edited with the date picker. An empty cell starts
                        ' the picker at SDate's value instead of converting the empty text.
                        If Col = 13 Or Col = 14 Then
                            Activation_Item(1, 3) : If Me.DG1.Item(Col, Row).Value = "" Then Me.TDate1.Value = Me.SDate.Value Else Me.TDate1.Value = Me.DG1.Item(Col, Row).Value
                        Else
                            Activation_Item(1, 2) : Me.Text1.Text = Me.DG1.Item(Col, Row).Value
                        End If
                    End If
                    ' End moves the caret to the end of the loaded value. The date columns are
                    ' excluded, so the picker receives no End key.
                    If Not Col = 13 And Not Col = 14 Then SendKeys.Send("{End}")
                Else
                    ' Typed-key path: the editor is cleared and the key is re-sent with SendKeys
                    ' after activation, so the first character is delivered once the editor has
                    ' been activated rather than being lost to the grid.
                    If Col = 0 Then    ' Stock No
                        Call Read_Stock(Me.ACombo1) : Activation_Item(1, 1) : Me.ACombo1.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 1 Then    ' SGroup
                        Call Read_SGroup(Me.ACombo1) : Activation_Item(1, 1) : Me.ACombo1.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 4 And Asc(KeyCode) = 22 Then
                        Activation_Item(1, 2) : Me.Text1.Text = "" : SendKeys.Send(SendKeyText(KeyCode)) : SendKeys.Send("{End}")
                    ElseIf Col = 4 And Not Asc(KeyCode) = 22 Then
                        ' Any other key in column 4 is written straight into Text1 instead of
                        ' being replayed. SelectionStart is then set to the length, so typing "7"
                        ' gives the text "7" with the caret at 1, ready for the next character.
                        Activation_Item(1, 2) : Me.Text1.Text = KeyCode : Me.Text1.SelectionStart = Me.Text1.Text.Length
                    ElseIf Col = 5 And Users_Check(11) = True Then  ' Serial
                        Call Read_Serial(Me.ACombo1, Me.DG1.Item(2, Row).Value) : Activation_Item(1, 1) : Me.ACombo1.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 6 And Users_Check(11) = True Then  ' Mensure
                        Call Read_Text(Me.ACombo1, "Stock_B", "Mensure") : Activation_Item(1, 1) : Me.ACombo1.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 7 And Users_Check(11) = True Then  ' Color
                        Call Read_Text(Me.ACombo1, "Stock_B", "Color") : Activation_Item(1, 1) : Me.ACombo1.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 5 And Users_Check(11) = False Then  ' Mensure
                        Call Read_Text(Me.ACombo1, "Stock_B", "Mensure") : Activation_Item(1, 1) : Me.ACombo1.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 6 And Users_Check(11) = False Then  ' Color
                        Call Read_Text(Me.ACombo1, "Stock_B", "Color") : Activation_Item(1, 1) : Me.ACombo1.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 9 And Users_Check(11) = True Then  ' Type ของ Stock
                        Call Read_Type(Me.ACombo1, Me.DG1.Item(2, Row).Value) : Activation_Item(1, 1) : Me.ACombo1.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    Else
                        If Col = 13 Or Col = 14 Then
                            ' A typed key on a date column is not replayed. The picker opens on
                            ' the cell's date, or on SDate when the cell is empty, just as with
                            ' code 0.
                            Activation_Item(1, 3) : If Me.DG1.Item(Col, Row).Value = "" Then Me.TDate1.Value = Me.SDate.Value Else Me.TDate1.Value = Me.DG1.Item(Col, Row).Value
                        Else
                            ' Every column not matched above, for example 2, 3 and 8, gets the
                            ' text box cleared, the key replayed, and the caret pushed to the end.
                            Activation_Item(1, 2) : Me.Text1.Text = "" : SendKeys.Send(SendKeyText(KeyCode)) : SendKeys.Send("{End}")
                        End If
                    End If
                End If
            End If
        ElseIf Index = 2 Then
            ' Grid 2 repeats grid 1's rules exactly, using DG2, ACombo2, Text2 and TDate2 with 2
            ' as Activation_Item's first argument.
            If Not Asc(KeyCode) = 13 And Not Asc(KeyCode) = 27 Then
                If Asc(KeyCode) = 0 Then 'กด F2 ก่อน Edit
                    If Col = 0 Then    ' Stock No
                        Call Read_Stock(Me.ACombo2) : Activation_Item(2, 1) : Me.ACombo2.Text = Me.DG2.Item(Col, Row).Value
                    ElseIf Col = 1 Then    ' SGroup
                        Call Read_SGroup(Me.ACombo2) : Activation_Item(2, 1) : Me.ACombo2.Text = Me.DG2.Item(Col, Row).Value
                    ElseIf Col = 5 And Users_Check(11) = True Then  ' Serial
                        Call Read_Serial(Me.ACombo2, Me.DG2.Item(2, Row).Value) : Activation_Item(2, 1) : Me.ACombo2.Text = Me.DG2.Item(Col, Row).Value
                    ElseIf Col = 6 And Users_Check(11) = True Then  ' Mensure
                        Call Read_Text(Me.ACombo2, "Stock_B", "Mensure") : Activation_Item(2, 1) : Me.ACombo2.Text = Me.DG2.Item(Col, Row).Value
                    ElseIf Col = 7 And Users_Check(11) = True Then  ' Color
                        Call Read_Text(Me.ACombo2, "Stock_B", "Color") : Activation_Item(2, 1) : Me.ACombo2.Text = Me.DG2.Item(Col, Row).Value
                    ElseIf Col = 5 And Users_Check(11) = False Then  ' Mensure
                        Call Read_Text(Me.ACombo2, "Stock_B", "Mensure") : Activation_Item(2, 1) : Me.ACombo2.Text = Me.DG2.Item(Col, Row).Value
                    ElseIf Col = 6 And Users_Check(11) = False Then  ' Color
                        Call Read_Text(Me.ACombo2, "Stock_B", "Color") : Activation_Item(2, 1) : Me.ACombo2.Text = Me.DG2.Item(Col, Row).Value
                    ElseIf Col = 9 And Users_Check(11) = True Then  ' Type ของ Stock
                        Call Read_Type(Me.ACombo2, Me.DG2.Item(2, Row).Value) : Activation_Item(2, 1) : Me.ACombo2.Text = Me.DG2.Item(Col, Row).Value
                    Else
                        If Col = 13 Or Col = 14 Then
                            Activation_Item(2, 3) : If Me.DG2.Item(Col, Row).Value = "" Then Me.TDate2.Value = Me.SDate.Value Else Me.TDate2.Value = Me.DG2.Item(Col, Row).Value
                        Else
                            Activation_Item(2, 2) : Me.Text2.Text = Me.DG2.Item(Col, Row).Value
                        End If
                    End If
                    If Not Col = 13 And Not Col = 14 Then SendKeys.Send("{End}")
                Else
                    If Col = 0 Then    ' Stock No
                        Call Read_Stock(Me.ACombo2) : Activation_Item(2, 1) : Me.ACombo2.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 1 Then    ' SGroup
                        Call Read_SGroup(Me.ACombo2) : Activation_Item(2, 1) : Me.ACombo2.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 4 And Asc(KeyCode) = 22 Then
                        Activation_Item(2, 2) : Me.Text2.Text = "" : SendKeys.Send(SendKeyText(KeyCode)) : SendKeys.Send("{End}")
                    ElseIf Col = 4 And Not Asc(KeyCode) = 22 Then
                        Activation_Item(2, 2) : Me.Text2.Text = KeyCode : Me.Text2.SelectionStart = Me.Text2.Text.Length
                    ElseIf Col = 5 And Users_Check(11) = True Then  ' Serial
                        Call Read_Serial(Me.ACombo2, Me.DG2.Item(2, Row).Value) : Activation_Item(2, 1) : Me.ACombo2.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 6 And Users_Check(11) = True Then  ' Mensure
                        Call Read_Text(Me.ACombo2, "Stock_B", "Mensure") : Activation_Item(2, 1) : Me.ACombo2.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 7 And Users_Check(11) = True Then  ' Color
                        Call Read_Text(Me.ACombo2, "Stock_B", "Color") : Activation_Item(2, 1) : Me.ACombo2.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 5 And Users_Check(11) = False Then  ' Mensure
                        Call Read_Text(Me.ACombo2, "Stock_B", "Mensure") : Activation_Item(2, 1) : Me.ACombo2.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 6 And Users_Check(11) = False Then  ' Color
                        Call Read_Text(Me.ACombo2, "Stock_B", "Color") : Activation_Item(2, 1) : Me.ACombo2.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 9 And Users_Check(11) = True Then  ' Type ของ Stock
                        Call Read_Type(Me.ACombo2, Me.DG2.Item(2, Row).Value) : Activation_Item(2, 1) : Me.ACombo2.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    Else
                        If Col = 13 Or Col = 14 Then
                            Activation_Item(2, 3) : If Me.DG2.Item(Col, Row).Value = "" Then Me.TDate2.Value = Me.SDate.Value Else Me.TDate2.Value = Me.DG2.Item(Col, Row).Value
                        Else
                            Activation_Item(2, 2) : Me.Text2.Text = "" : SendKeys.Send(SendKeyText(KeyCode)) : SendKeys.Send("{End}")
                        End If
                    End If
                End If
            End If
        ElseIf Index = 3 Then
            ' Grid 3 never edits column 9, and with Users_Check(11) false it also skips column 8.
            ' Both checks run before the key test, so even code 0 opens nothing on those columns.
            If Col = 9 Then : Exit Sub : End If
            If Col = 8 And Users_Check(11) = False Then : Exit Sub : End If
            If Not Asc(KeyCode) = 13 And Not Asc(KeyCode) = 27 Then
                If Asc(KeyCode) = 0 Then 'กด F2 ก่อน Edit
                    If Col = 0 Then    ' Stock No
                        Call Read_Stock(Me.ACombo3) : Activation_Item(3, 1) : Me.ACombo3.Text = Me.DG3.Item(Col, Row).Value
                    ElseIf Col = 1 Then    ' SGroup
                        Call Read_SGroup(Me.ACombo3) : Activation_Item(3, 1) : Me.ACombo3.Text = Me.DG3.Item(Col, Row).Value
                    ElseIf Col = 5 And Users_Check(11) = True Then  ' Serial
                        Call Read_Serial(Me.ACombo3, Me.DG3.Item(2, Row).Value) : Activation_Item(3, 1) : Me.ACombo3.Text = Me.DG3.Item(Col, Row).Value
                    ElseIf Col = 6 And Users_Check(11) = True Then  ' Mensure
                        Call Read_Text(Me.ACombo3, "Stock_B", "Mensure") : Activation_Item(3, 1) : Me.ACombo3.Text = Me.DG3.Item(Col, Row).Value
                    ElseIf Col = 7 And Users_Check(11) = True Then  ' Color
                        Call Read_Text(Me.ACombo3, "Stock_B", "Color") : Activation_Item(3, 1) : Me.ACombo3.Text = Me.DG3.Item(Col, Row).Value
                    ElseIf Col = 5 And Users_Check(11) = False Then  ' Mensure
                        Call Read_Text(Me.ACombo3, "Stock_B", "Mensure") : Activation_Item(3, 1) : Me.ACombo3.Text = Me.DG3.Item(Col, Row).Value
                    ElseIf Col = 6 And Users_Check(11) = False Then  ' Color
                        Call Read_Text(Me.ACombo3, "Stock_B", "Color") : Activation_Item(3, 1) : Me.ACombo3.Text = Me.DG3.Item(Col, Row).Value
                    Else
                        ' Grid 3 has no column 9 Type branch, since that column already returned
                        ' at the top. The remaining columns reach the date picker or Text3 as in
                        ' grid 1.
                        If Col = 13 Or Col = 14 Then
                            Activation_Item(3, 3) : If Me.DG3.Item(Col, Row).Value = "" Then Me.TDate3.Value = Me.SDate.Value Else Me.TDate3.Value = Me.DG3.Item(Col, Row).Value
                        Else
                            Activation_Item(3, 2) : Me.Text3.Text = Me.DG3.Item(Col, Row).Value
                        End If
                    End If
                    If Not Col = 13 And Not Col = 14 Then SendKeys.Send("{End}")
                Else
                    If Col = 0 Then    ' Stock No
                        ' The typed-key path for grid 3 follows grid 1's, including the Ctrl+V and
                        ' direct-write cases for column 4.
                        Call Read_Stock(Me.ACombo3) : Activation_Item(3, 1) : Me.ACombo3.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 1 Then    ' SGroup
                        Call Read_SGroup(Me.ACombo3) : Activation_Item(3, 1) : Me.ACombo3.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 4 And Asc(KeyCode) = 22 Then
                        Activation_Item(3, 2) : Me.Text3.Text = "" : SendKeys.Send(SendKeyText(KeyCode)) : SendKeys.Send("{End}")
                    ElseIf Col = 4 And Not Asc(KeyCode) = 22 Then
                        Activation_Item(3, 2) : Me.Text3.Text = KeyCode : Me.Text3.SelectionStart = Me.Text3.Text.Length
                    ElseIf Col = 5 And Users_Check(11) = True Then  ' Serial
                        Call Read_Serial(Me.ACombo3, Me.DG3.Item(2, Row).Value) : Activation_Item(3, 1) : Me.ACombo3.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 6 And Users_Check(11) = True Then  ' Mensure
                        Call Read_Text(Me.ACombo3, "Stock_B", "Mensure") : Activation_Item(3, 1) : Me.ACombo3.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 7 And Users_Check(11) = True Then  ' Color
                        Call Read_Text(Me.ACombo3, "Stock_B", "Color") : Activation_Item(3, 1) : Me.ACombo3.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 5 And Users_Check(11) = False Then  ' Mensure
                        Call Read_Text(Me.ACombo3, "Stock_B", "Mensure") : Activation_Item(3, 1) : Me.ACombo3.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 6 And Users_Check(11) = False Then  ' Color
                        Call Read_Text(Me.ACombo3, "Stock_B", "Color") : Activation_Item(3, 1) : Me.ACombo3.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                    Else
                        If Col = 13 Or Col = 14 Then
                            Activation_Item(3, 3) : If Me.DG3.Item(Col, Row).Value = "" Then Me.TDate3.Value = Me.SDate.Value Else Me.TDate3.Value = Me.DG3.Item(Col, Row).Value
                        Else
                            ' Leftover columns here, such as 2, 3 and 10 to 12, are edited as
                            ' plain text starting from the replayed key.
                            Activation_Item(3, 2) : Me.Text3.Text = "" : SendKeys.Send(SendKeyText(KeyCode)) : SendKeys.Send("{End}")
                        End If
                    End If
                End If
            End If
        End If
    End Sub

End Class
