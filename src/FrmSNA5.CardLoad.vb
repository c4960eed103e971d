' Opens the right floating editor for a grid cell and loads a stock card into the form's fields.
' pEditGrid picks a combo, text box or date picker by column and by the Users_Check(11) layout,
' then either shows the cell's value or replays the typed key into the editor. Fill_Card resets
' the fields, then loads the Stock_F row for NumRec or takes a new number. It then runs Garsarex
' and, depending on MR and Users_Check(24), refreshes the grid and totals. Is_Older checks on the
' active database type whether NumInv is already used by another record, reporting through Ok.
Partial Public Class FrmSNA5
    Inherits System.Windows.Forms.Form

    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        ' Columns 18 and above never get an editor, and Enter (13) and Escape (27) open none
        ' either.
        If Col >= 18 Then Exit Sub
        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
            ' With code 0 (F2) the editor opens holding the cell's current value. With any other key
            ' it opens empty and the key is replayed into it.
            If Asc(KeyCode) = 0 Then
                ' Columns 0 and 1 fill ACombo1 from Read_Stock and Read_SGroup. With
                ' Users_Check(11) set, column 5 lists serials for the item named in column 2, and
                ' columns 6 and 7 list Mensure and Color from Stock_B. Without that check, those
                ' two lists sit in columns 5 and 6, and column 9 gets a type list only in the
                ' Users_Check(11) layout.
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
                ElseIf Col = 16 Or Col = 17 Then
                    Activation_Item(3)
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = DG.Item(Col, Row).Value
                    End If
                Else
                    ' Every other column is edited as plain text in Text1.
                    Activation_Item(2)
                    Text1.Text = DG.Item(Col, Row).Value
                End If
                ' {End} puts the caret after the loaded text; the date picker skips this step.
                If Col <> 16 And Col <> 17 Then
                    SendKeys.Send("{End}")
                End If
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
                ElseIf Col = 4 And Asc(KeyCode) <> 22 Then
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
        ' dano stays False while fields are being filled. It turns True only after the record is
        ' loaded and Garsarex has run.
        dano = False
        ' Header fields are reset to defaults first, so a NumRec with no Stock_F row leaves a
        ' blank card.
        PayTime.Text = 0
        Pay.Text = "صالحة"
        CodeR = ""
        SP.Checked = 0
        Note.Text = ""
        Discount.Text = 0
        NumInv.Text = ""
        SDate.Value = Now.Date
        Audit.Checked = Not Users_EmpChk(95)
        NumB = 0
        SolH.Text = 0
        SalesMan.Text = Users_UserName
        ' MR True also resets SolM, TPay, the customer and SName fields, SMoney, RMoney and TSale
        ' to the user defaults. With MR False, these keep their current values.
        If MR = True Then
            SolM.Text = Users_SolM1
            TPay.Text = "على الحساب"
            NCustomer = 0
            CCode.Text = ""
            Customer.Text = ""
            SMoney.Text = Users_Money1
            RMoney.Text = Users_RmzMoney1
            NumCode = 0
            SCode.Text = ""
            SName.Text = ""
            TSale.Text = Users_SalePrice
        End If
        ' Err is cleared so the check below reflects only the Stock_F read. A failed read leaves
        ' dano False and skips Garsarex and the refresh.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec & "", "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub
        ' The stored values are copied as text into the fields. RMoney and SolM are also mirrored
        ' into LRMoney and LSolM, and MSolM keeps the stored SolM.
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            NumB = DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
            MSolM = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            NoInv = DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString
            NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0).Item("Date").ToString
            NumCode = DS.Tables("Stock_F").Rows(0).Item("NumCode").ToString
            SName.Text = DS.Tables("Stock_F").Rows(0).Item("Name").ToString
            SCode.Text = DS.Tables("Stock_F").Rows(0).Item("Code").ToString
            NCustomer = DS.Tables("Stock_F").Rows(0).Item("NCustomer").ToString
            Customer.Text = DS.Tables("Stock_F").Rows(0).Item("Customer").ToString
            CCode.Text = DS.Tables("Stock_F").Rows(0).Item("CCode").ToString
            TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPay").ToString
            TSale.Text = DS.Tables("Stock_F").Rows(0).Item("TSale").ToString
            SMoney.Text = DS.Tables("Stock_F").Rows(0).Item("Money").ToString
            RMoney.Text = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString
            SolM.Text = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            LRMoney.Text = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString
            LSolM.Text = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            Discount.Text = DS.Tables("Stock_F").Rows(0).Item("Discount").ToString
            PayTime.Text = DS.Tables("Stock_F").Rows(0).Item("PayTime").ToString
            SolH.Text = DS.Tables("Stock_F").Rows(0).Item("SolH").ToString
            SalesMan.Text = DS.Tables("Stock_F").Rows(0).Item("SalesMan").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0).Item("Note").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0).Item("SP").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString
            ' Pay is normalised: "صالحة" and "Valid" both show as "صالحة", and any other value
            ' shows as "تالفة".
            If DS.Tables("Stock_F").Rows(0).Item("Pay").ToString = "صالحة" Or DS.Tables("Stock_F").Rows(0).Item("Pay").ToString = "Valid" Then
                Pay.Text = "صالحة"
            Else
                Pay.Text = "تالفة"
            End If
            Me.Text = NoInv & " / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
        Else
            ' With no row, a new NumB is requested through Read_NumB_Stock_F with code "4", and
            ' the title marks the card as new.
            Call Read_NumB_Stock_F("4", NumB, NumInv.Text)
            Me.Text = NoInv & " / " & Users_UserName & " - جديد - " & NumB
        End If
        ' DS is a form field, so it is cleared here for reuse by the next load.
        DS.Clear()
        Garsarex()
        dano = True
        ' The grid and totals refresh whenever MR is True. With MR False they refresh only while
        ' Users_Check(24) is off, so MR False with Users_Check(24) set leaves them untouched.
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
    ''' Sets Ok True when no Stock_F row with CodeInv 4 holds NumInv, or when the first such row is
    ''' this record. For NumRec 15, a match with Number 15 gives True and one with Number 9 gives
    ''' False. Only the first returned row is compared.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        ' The same parameterised query runs on the SQL Server, Access or MySQL command, whichever
        ' DatabaseType selects; the MySQL text drops the square brackets.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = ("Select [Number] from [Stock_F] Where [CodeInv] = 4 And [NumInv] = @NumInv")
            GSQLCmd.Parameters.Clear()
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows = False Then
                Ok = True
            Else
                If GDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf GDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            ' The reader and parameters are released so the shared command can be reused.
            GDR.Close()
            GSQLCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = ("Select [Number] from [Stock_F] Where [CodeInv] = 4 And [NumInv] = @NumInv")
            AccessCmd.Parameters.Clear()
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows = False Then
                Ok = True
            Else
                If AccessDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf AccessDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            AccessDR.Close()
            AccessCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = ("Select Number from Stock_F Where CodeInv = 4 And NumInv = @NumInv")
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows = False Then
                Ok = True
            Else
                If MyDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf MyDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            MyDR.Close()
            MySQLCmd.Parameters.Clear()
        End If
        ' Any error raised under Resume Next makes Ok False.
        If Err.Number <> 0 Then Ok = False
    End Sub
End Class
