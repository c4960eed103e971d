' Fills rows of the DG grid from Stock_A records picked in a FrmALE6 dialog, opens an inline
' editor for a grid cell when a key is pressed, loads a Stock_F header record into the form
' controls, and checks whether an invoice number is already taken. DS is shared: each method reads
' into it through Read_To_DataSet and clears it afterwards, so a later read starts empty. NumRec
' identifies the record being edited for both Fill_Card and Is_Older, and Is_Older reports its
' result through the Ok field. Every method runs under On Error Resume Next, so a failing step is
' skipped and the method carries on instead of throwing.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Partial Public Class FrmSNE41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns at once unless Users_CheckL(11) is True. The dialog result selects the fill mode:
    ''' DialogResult.Yes (6) fills from every Stock_A record marked SSelect = 'X', and
    ''' DialogResult.OK (1) fills from each row selected in the dialog's grid.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        If Users_CheckL(11) = False Then Exit Sub
        Dim FrmAL6 As New FrmALE6
        ' These are set before ShowDialog, so they hold the caller's code, name and group while
        ' the dialog runs.
        tCode = ttCode
        tName = ttName
        tGroup = ttGroup
        i = FrmAL6.ShowDialog(Me)
        If i = 6 Then
            ' Filling starts at the grid's current row, whatever Row was passed in.
            Row = DG.CurrentRow.Index
            ' SSP(1) is appended as extra SQL after the SSelect test, and Order By [Code] fixes
            ' the order in which records land in consecutive grid rows.
            Read_To_DataSet("SELECT * " & _
                                 "FROM [Stock_A] " & _
                                 "Where [SSelect] = 'X'" & SSP(1) & _
                                 " Order By [Code]", "Stock_A", DS)
            ' n runs from 1, so row n - 1 is read. After each filled row, a new grid row is
            ' inserted below only if records remain. With three records and the cursor on row 4,
            ' rows 4, 5 and 6 are filled and no blank row is left after 6.
            For n As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                ' Column 0 gets Users_Stock only when it is empty, so a value already in the row
                ' is kept.
                If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("SGroup").ToString
                DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Code").ToString
                DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameA").ToString
                ' Users_Check(11) chooses between two column layouts. When True, the type goes to
                ' column 9, Mensure and Color go to 6 and 7, and the default of 1 goes to 8. When
                ' False, Mensure and Color go to 5 and 6, the default goes to 7, NumType goes to
                ' 8, and column 9 becomes the product of 7 and 8.
                If Users_Check(11) = True Then
                    ' DefType picks the Type1 and Serial1 pair when true, otherwise Type2 and
                    ' Serial2.
                    If CBool(DS.Tables("Stock_A").Rows(n - 1).Item("DefType").ToString) Then
                        DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type1").ToString
                        DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial1").ToString
                    Else
                        DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type2").ToString
                        DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial2").ToString
                    End If
                    DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Mensure").ToString
                    DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Color").ToString
                    ' Val returns 0 for an empty, non-numeric or zero cell, so only those cells
                    ' are defaulted to 1; an entered value survives.
                    If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                    ' The price lookup uses the type just written to column 9.
                    DG.Item(14, Row).Value = Get_UPrice(DG.Item(2, Row).Value, "", DG.Item(9, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                    DG.Item(16, Row).Value = Read_KG(DS, n - 1, DG.Item(9, Row).Value)
                Else
                    If CBool(DS.Tables("Stock_A").Rows(n - 1).Item("DefType").ToString) Then
                        DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial1").ToString
                    Else
                        DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial2").ToString
                    End If
                    DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Mensure").ToString
                    DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Color").ToString
                    If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                    DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NumType").ToString
                    ' Column 9 is column 7 times NumType, rounded to Users_Digits places: 2 and 12
                    ' give 24, and 1.5 and 3 with 2 digits give 4.5.
                    DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                    ' In this layout column 9 holds a product rather than a type, so the price is
                    ' looked up with the record's Type1 instead.
                    DG.Item(14, Row).Value = Get_UPrice(DG.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(n - 1).Item("Type1").ToString, Users_PurPrice, Users_SolM, Users_Money, True)
                    DG.Item(16, Row).Value = Read_KG(DS, n - 1, DG.Item(9, Row).Value)
                End If
                If DG.Item(10, Row).Value = "" Then DG.Item(10, Row).Value = Users_Stock
                ' Sum_Qty runs for each filled row before any new row is inserted, using the
                ' current cell's column.
                Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                If n < DS.Tables("Stock_A").Rows.Count Then
                    Row = Row + 1
                    DG.Rows.Insert(Row)
                    ' Moving the current cell keeps DG.CurrentCell on the row now being filled.
                    DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                End If
                ' DoEvents lets the grid repaint between records during a long fill.
                Application.DoEvents()
            Next
            ' Clearing DS stops this result from staying behind for the next read.
            DS.Clear()
        ElseIf i = 1 Then
            ' From here on, i is reused as a count of processed selections, replacing the dialog
            ' result already tested.
            i = 0
            Row = DG.CurrentRow.Index
            For Each r As DataGridViewRow In FrmAL6.DG.SelectedRows
                ' Column 0 of each selected dialog row is taken as the Stock_A Number, with one
                ' query per row.
                Read_To_DataSet("SELECT * " & _
                "FROM [Stock_A] " & _
                "Where [Number] = " & FrmAL6.DG.Item(0, r.Index).Value, "Stock_A", DS)
                ' The count rises even when no record is found, so the comparison with
                ' SelectedRows.Count below still avoids an extra blank row after the last
                ' selection.
                i = i + 1
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                    DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If Users_Check(11) = True Then
                        If CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString) Then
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
                        If CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString) Then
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
                    If i < FrmAL6.DG.SelectedRows.Count Then
                        Row = Row + 1
                        DG.Rows.Insert(Row)
                        DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                    End If
                    Application.DoEvents()
                End If
                ' Clearing after every record keeps Rows(0) pointing at the record for the current
                ' selection.
                DS.Clear()
            Next
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
        FrmAL6.Dispose()
    End Sub

    ''' <summary>
    ''' Enter (13) and Escape (27) are ignored. Code 0 (F2) opens the editor with the cell's current
    ''' value. Any other key opens it empty and replays the key into it.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
            ' In this branch the chosen editor is loaded with the cell's text. Combo lists come
            ' from Read_Stock for columns 0 and 10 and from Read_SGroup for column 1. Serial and
            ' Type lists are read for the item code in column 2, and which list columns 5, 6, 7
            ' and 9 get depends on Users_Check(11).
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
                    ' Columns 12 and 13 use the date picker, which starts from SDate when the cell
                    ' is empty.
                    Activation_Item(3)
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = DG.Item(Col, Row).Value
                    End If
                Else
                    ' Any other column is edited as plain text.
                    Activation_Item(2)
                    Text1.Text = DG.Item(Col, Row).Value
                End If
                ' {End} moves the caret to the end of the loaded text; the date columns are left
                ' out because they use the picker.
                If Col <> 12 And Col <> 13 Then SendKeys.Send("{End}")
            Else
                If Col = 0 Then
                    Read_Stock(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = ""
                    ' The key is replayed through SendKeys after the editor is activated, so it
                    ' arrives as the editor's first character.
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
                ElseIf Col = 4 And Asc(KeyCode) <> 22 Then
                    ' Other keys in column 4 are placed directly into Text1 with the caret after
                    ' them, without SendKeys.
                    Activation_Item(2)
                    Text1.Text = KeyCode
                    Text1.SelectionStart = Text1.Text.Length
                ElseIf Col = 5 And Users_Check(11) = True Then
                    Read_Serial(ACombo1, DG.Item(2, Row).Value)
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 6 And Users_Check(11) = True Then
                    Read_Text(ACombo1, "Stock_B", "Mensure")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 7 And Users_Check(11) = True Then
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
                    Activation_Item(3)
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = DG.Item(Col, Row).Value
                    End If
                Else
                    Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                    SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets the header fields, then loads the Stock_F record whose Number is NumRec, or prepares
    ''' a new one when none exists. dano stays False until loading finishes. Ref and SumNumbers run
    ''' when MR is True or Users_Check(24) is False, so with MR False and that check True they are
    ''' skipped.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        SDate.Value = Now.Date
        Send = False
        dano = False
        NumB = 0
        NumInv.Text = ""
        CPay = 0
        SP.Checked = False
        Note.Text = ""
        Audit.Checked = False
        ' Clearing Err makes the test below see only a failure of the Stock_F read. On failure the
        ' reset values stay and dano remains False.
        Err.Clear()
        Read_To_DataSet("SELECT * " & _
                             "FROM [Stock_F] " & _
                             "Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            NumB = DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0).Item("CPay").ToString
            NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
            SDate.Value = CDate(DS.Tables("Stock_F").Rows(0).Item("Date").ToString)
            Note.Text = DS.Tables("Stock_F").Rows(0).Item("Note").ToString
            SP.Checked = CBool(DS.Tables("Stock_F").Rows(0).Item("SP").ToString)
            Audit.Checked = CBool(DS.Tables("Stock_F").Rows(0).Item("Audit").ToString)
            Send = CBool(DS.Tables("Stock_F").Rows(0).Item("Send").ToString)
            ' The caption shows the record's UserName and NumB.
            Text = ("Transfer Of Products / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0).Item("NumB").ToString)
        Else
            ' When no record is found, Read_NumB_Stock_F is called with code "7", the same CodeInv
            ' value Is_Older checks, and the caption marks the card as New.
            Read_NumB_Stock_F("7", NumB, NumInv.Text)
            Text = ("Transfer Of Products / " & Users_UserName & " - " & "New" & " - " & NumB)
        End If
        DS.Clear()
        Majed()
        ' dano is set only after the header values and Majed have run.
        dano = True
        If MR = True Then
            Ref()
            SumNumbers()
        ElseIf Users_Check(24) = False Then
            Ref()
            SumNumbers()
        End If
    End Sub

    ''' <summary>
    ''' Sets Ok to True when no Stock_F row with CodeInv 7 carries this NumInv, or when the first
    ''' such row is record NumRec itself. Sets it False when another record holds the number or any
    ''' step fails. When DatabaseType matches none of the three types, Ok keeps its earlier value.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            ' Single quotes are doubled for the SQL literal, so A'B is sent as 'A''B'.
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [CodeInv] = 7 And [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'"
            GDR = GSQLCmd.ExecuteReader
            ' Only the first returned row is read, so only its Number is compared.
            GDR.Read()
            ' Err is non-zero here if ExecuteReader or Read failed, and that counts as a conflict.
            If Err.Number <> 0 Then
                Ok = False
            ElseIf GDR.HasRows = False Then
                Ok = True
            ElseIf GDR("Number") = NumRec Then
                Ok = True
            ElseIf GDR("Number") <> NumRec Then
                Ok = False
            End If
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [CodeInv] = 7 And [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If Err.Number <> 0 Then
                Ok = False
            ElseIf AccessDR.HasRows = False Then
                Ok = True
            ElseIf AccessDR("Number") = NumRec Then
                Ok = True
            ElseIf AccessDR("Number") <> NumRec Then
                Ok = False
            End If
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            ' MySQL treats a backslash in a string literal as an escape by default, so backslashes
            ' are doubled before quotes are: A\B is sent as 'A\\B'.
            MySQLCmd.CommandText = "Select Number from Stock_F Where CodeInv = 7 And NumInv = '" & Replace(Replace(NumInv.Text, "\", "\\"), "'", "''") & "'"
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If Err.Number <> 0 Then
                Ok = False
            ElseIf MyDR.HasRows = False Then
                Ok = True
            ElseIf MyDR("Number") = NumRec Then
                Ok = True
            ElseIf MyDR("Number") <> NumRec Then
                Ok = False
            End If
            MyDR.Close()
        End If
        ' A failure after the comparison, such as in Close, also leaves Ok False.
        If Err.Number <> 0 Then Ok = False
    End Sub
End Class
