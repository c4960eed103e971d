' Edits and loads the FrmSNE5 card. pEditGrid opens an in-place editor for a grid cell: ACombo1
' filled from a lookup, Text1 for free text, or TDate for the date columns, chosen by column and
' by Users_Check(11). Fill_Card resets the header controls and then loads the Stock_F record
' NumRec, or prepares a new number when that record is not found. It leaves dano True only when
' the load gets through, and refreshes the grid and totals as MR and Users_Check(24) decide.
' Is_Older runs the same duplicate invoice-number query through whichever of the three database
' connections DatabaseType selects.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Public Class FrmSNE5
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter (13) and Escape (27) are ignored and columns 18 and up are never edited. Code 0 (F2)
    ''' opens the editor holding the cell's current value. Any other key opens it empty and replays
    ''' that key into it.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next

        If Col >= 18 Then Exit Sub

        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
            ' Code 0 opens the editor with the cell's value. The combo columns are filled before
            ' their text is set, and Users_Check(11) moves the lookups: when on, column 5 lists
            ' serials for the item named in column 2, 6 lists Mensure, 7 lists Color and 9 lists
            ' types; when off, 5 lists Mensure and 6 lists Color.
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
                    Read_Serial(ACombo1, DG.Rows(Row).Cells.Item(2).Value)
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
                    Read_Type(ACombo1, DG.Rows(Row).Cells.Item(2).Value)
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 16 Or Col = 17 Then
                    Activation_Item(3)
                    ' An empty date cell opens the picker on the card's own date, SDate, rather
                    ' than today.
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = DG.Item(Col, Row).Value
                    End If
                Else
                    Activation_Item(2)
                    Text1.Text = DG.Item(Col, Row).Value
                End If
                ' {End} puts the caret after the loaded text so typing appends to it; the date
                ' picker is left alone.
                If Col <> 16 And Col <> 17 Then
                    SendKeys.Send("{End}")
                End If
            Else
                ' A typed key opens the editor empty and then replays that key through SendKeyText
                ' and SendKeys, so the first keystroke becomes the first character.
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
                ElseIf Col = 4 And Asc(KeyCode) <> 22 Then
                    Activation_Item(2)
                    Text1.Text = KeyCode
                    Text1.SelectionStart = Len(Text1.Text)
                ElseIf Col = 5 And Users_Check(11) = True Then
                    Read_Serial(ACombo1, DG.Rows(Row).Cells.Item(2).Value)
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
                    Read_Type(ACombo1, DG.Rows(Row).Cells.Item(2).Value)
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 16 Or Col = 17 Then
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

    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        Dim Sql As String
        dano = False
        ' These header fields are reset on every call. The customer, seller, currency and
        ' sale-price fields below are reset to the user's defaults only when MR is True, so with
        ' MR False a new card keeps the previous party.
        PayTime.Text = 0
        Pay.Text = "Valid"
        CodeR = ""
        SP.Checked = False
        Note.Text = ""
        Discount.Text = 0
        NumInv.Text = ""
        SDate.Value = Now.Date
        Audit.Checked = Not Users_EmpChk(95)
        NumB = 0
        SolH.Text = 0
        SalesMan.Text = Users_UserName

        If MR = True Then
            SolM.Text = Users_SolM1
            TPay.Text = "By Credit"
            NCustomer = 0
            CCode.Text = ""
            Customer.Text = ""
            SMoney.Text = Users_Money1
            RMoney.Text = Users_RmzMoney1
            NumCode = 0
            SCode.Text = ""
            SName.Text = ""
            TSale.Text = Users_SalePriceE
        End If

        ' NumRec is an Integer, so it is concatenated into the SQL as a bare number.
        Sql = "SELECT * FROM [Stock_F] Where [Number] = " & NumRec
        Err.Clear()
        Read_To_DataSet(Sql, "Stock_F", DS)
        ' If the query fails, the method leaves here with dano still False, and the grid and
        ' totals are not refreshed.
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            NumB = DS.Tables("Stock_F").Rows(0)("NumB").ToString
            MSolM = DS.Tables("Stock_F").Rows(0)("SolM").ToString
            NoInv = DS.Tables("Stock_F").Rows(0)("NoInvE").ToString
            NumInv.Text = DS.Tables("Stock_F").Rows(0)("NumInv").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0)("Date").ToString
            NumCode = DS.Tables("Stock_F").Rows(0)("NumCode").ToString
            SName.Text = DS.Tables("Stock_F").Rows(0)("Name").ToString
            SCode.Text = DS.Tables("Stock_F").Rows(0)("Code").ToString
            NCustomer = DS.Tables("Stock_F").Rows(0)("NCustomer").ToString
            Customer.Text = DS.Tables("Stock_F").Rows(0)("Customer").ToString
            CCode.Text = DS.Tables("Stock_F").Rows(0)("CCode").ToString
            TPay.Text = DS.Tables("Stock_F").Rows(0)("TPayE").ToString
            TSale.Text = DS.Tables("Stock_F").Rows(0)("TSaleE").ToString
            SMoney.Text = DS.Tables("Stock_F").Rows(0)("Money").ToString
            RMoney.Text = DS.Tables("Stock_F").Rows(0)("RMoney").ToString
            SolM.Text = DS.Tables("Stock_F").Rows(0)("SolM").ToString
            LRMoney.Text = DS.Tables("Stock_F").Rows(0)("RMoney").ToString
            LSolM.Text = DS.Tables("Stock_F").Rows(0)("SolM").ToString
            Discount.Text = DS.Tables("Stock_F").Rows(0)("Discount").ToString
            PayTime.Text = DS.Tables("Stock_F").Rows(0)("PayTime").ToString
            SolH.Text = DS.Tables("Stock_F").Rows(0)("SolH").ToString
            SalesMan.Text = DS.Tables("Stock_F").Rows(0)("SalesMan").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0)("Note").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0)("SP").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0)("Audit").ToString
            ' The Pay column can hold either stored spelling of a valid status, and both become
            ' Valid; any other value, including empty, becomes InValid.
            If DS.Tables("Stock_F").Rows(0)("Pay").ToString = "صالحة" Or DS.Tables("Stock_F").Rows(0)("Pay").ToString = "Valid" Then
                Pay.Text = "Valid"
            Else
                Pay.Text = "InValid"
            End If
            Me.Text = NoInv & " / " & DS.Tables("Stock_F").Rows(0)("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0)("NumB").ToString
        Else
            ' When no Stock_F row has this NumRec, the card is treated as new: Read_NumB_Stock_F
            ' is called with code "4", and the title shows NumB marked New.
            Read_NumB_Stock_F("4", NumB, NumInv.Text)
            Me.Text = NoInv & " / " & Users_UserName & " - New - " & NumB
        End If
        ' DS is a form field that Read_To_DataSet fills by table name, so it is cleared to keep
        ' this row from lingering into the next load.
        DS.Clear()
        Majed()
        dano = True
        ' With MR True the grid and totals are always refreshed. With MR False they are refreshed
        ' only when Users_Check(24) is off, so the grid keeps its rows otherwise.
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
    ''' Sets Ok to True when no code-4 invoice uses this NumInv, or when the one found is this
    ''' record (NumRec), and to False otherwise. For any other DatabaseType Ok keeps its previous
    ''' value. A failed query sets Ok to False.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next

        If DatabaseType = DBType.SqlServer Then

            GSQLCmd.Parameters.Clear()
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [CodeInv] = 4 And [NumInv] = @NumInv"
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            GDR = GSQLCmd.ExecuteReader()
            ' Read moves to the first matching row. Only that row's Number is compared, so when
            ' several invoices share this NumInv, the first one returned decides Ok.
            GDR.Read()
            If Not GDR.HasRows Then
                Ok = True
            Else
                If GDR("Number") = NumRec Then
                    Ok = True
                ElseIf GDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            GDR.Close()
            GSQLCmd.Parameters.Clear()

        ElseIf DatabaseType = DBType.Access Then

            AccessCmd.Parameters.Clear()
            ' OleDb parameters for Access are matched by position to ?, so the name given to
            ' AddWithValue is not used in the SQL.
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [CodeInv] = 4 And [NumInv] = ?"
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            AccessDR = AccessCmd.ExecuteReader()
            AccessDR.Read()
            If Not AccessDR.HasRows Then
                Ok = True
            Else
                If AccessDR("Number") = NumRec Then
                    Ok = True
                ElseIf AccessDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            AccessDR.Close()
            AccessCmd.Parameters.Clear()

        ElseIf DatabaseType = DBType.MySQL Then

            MySQLCmd.Parameters.Clear()
            ' The MySQL form drops the square brackets, which MySQL does not take as identifier
            ' quotes.
            MySQLCmd.CommandText = "Select Number from Stock_F Where CodeInv = 4 And NumInv = @NumInv"
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader()
            MyDR.Read()
            If Not MyDR.HasRows Then
                Ok = True
            Else
                If MyDR("Number") = NumRec Then
                    Ok = True
                ElseIf MyDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            MyDR.Close()
            MySQLCmd.Parameters.Clear()

        End If
        ' This runs after whichever branch was taken, so an error in opening the reader or reading
        ' Number sets Ok to False, even if Ok was set to True before the error.
        If Err.Number <> 0 Then Ok = False
    End Sub

End Class
