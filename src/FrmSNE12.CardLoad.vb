' Loads one returned-sales invoice record into the form and builds the seven posting rows of DG2
' from the form's totals. Fill_Card resets the fields, reads the Stock_F row whose Number equals
' NumRec and copies its columns into the controls. While it does so, dano stays False so the
' guarded change handlers stay idle; at the end it sets dano True and recalculates through Ref and
' SumNumbers. Ins_To_Flex2 rewrites DG2 from Total, SolOther, MVAT, SolH, SolD and the account and
' currency fields. Is_Older asks the active database provider whether NumInv is already used by
' another record and reports the answer through Ok.
Partial Public Class FrmSNE12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes rows 0 to 6 of DG2 as three pairs plus a VAT row. In each pair one row holds the
    ''' amount in column 0 and the other holds it in column 1; column 4 holds a fixed description
    ''' and column 8 the RMoney text. CH True forces the default account codes back into rows 0, 3,
    ''' 5 and 6. With CH False those codes are set only when their cell is empty, so an account the
    ''' user chose survives a recalculation.
    ''' </summary>
    Private Sub Ins_To_Flex2(ByVal CH As Boolean)
        ' A cell write that fails is skipped and the remaining rows are still written, so a grid
        ' with fewer than seven rows ends up partly filled.
        On Error Resume Next
        With DG2
            ' Row 1 always exceeds row 0 by MVAT. With Audit unchecked, Total 100, SolOther 5 and
            ' MVAT 14 give row 0 = 91 and row 1 = 105; with Audit checked they give 105 and 119.
            If Not Audit.Checked Then
                .Item(0, 0).Value = Math.Round((Val(Total.Text) + Val(SolOther.Text) - MVAT), Users_Digits)
            Else
                .Item(0, 0).Value = Math.Round((Val(Total.Text) + Val(SolOther.Text)), Users_Digits)
            End If
            If .Item(2, 0).Value = "" Or CH = True Then .Item(2, 0).Value = Users_Code8 : .Item(3, 0).Value = Users_Name8
            .Item(1, 0).Value = "" : .Item(5, 0).Value = ""
            .Item(8, 0).Value = RMoney.Text : .Item(9, 0).Value = 0 : .Item(4, 0).Value = "Returned Sales Invoice"
            '=======================================
            If Not Audit.Checked Then
                .Item(1, 1).Value = Math.Round((Val(Total.Text) + Val(SolOther.Text)), Users_Digits)
            Else
                .Item(1, 1).Value = Math.Round((Val(Total.Text) + MVAT + Val(SolOther.Text)), Users_Digits)
            End If
            .Item(2, 1).Value = SCode.Text : .Item(3, 1).Value = SName.Text : .Item(0, 1).Value = "" : .Item(5, 1).Value = ""
            .Item(8, 1).Value = RMoney.Text : .Item(9, 1).Value = 0 : .Item(4, 1).Value = "Returned Sales Invoice"
            '=======================================
            .Item(0, 2).Value = SolH.Text
            .Item(2, 2).Value = SCode.Text : .Item(3, 2).Value = SName.Text : .Item(1, 2).Value = "" : .Item(5, 2).Value = ""
            .Item(8, 2).Value = RMoney.Text : .Item(9, 2).Value = 0 : .Item(4, 2).Value = "Discount For Returned Sales Invoice"
            '=======================================
            .Item(1, 3).Value = SolH.Text
            If .Item(2, 3).Value = "" Or CH = True Then .Item(2, 3).Value = Users_Code14 : .Item(3, 3).Value = Users_Name14
            .Item(0, 3).Value = "" : .Item(5, 3).Value = ""
            .Item(8, 3).Value = RMoney.Text : .Item(9, 3).Value = 0 : .Item(4, 3).Value = "Discount For Returned Sales Invoice"
            '=======================================
            .Item(0, 4).Value = SolD.Text : .Item(5, 4).Value = ""
            .Item(2, 4).Value = SCode.Text : .Item(3, 4).Value = SName.Text : .Item(5, 4).Value = NumInv.Text : .Item(9, 4).Value = NumRec
            .Item(1, 4).Value = "" : .Item(8, 4).Value = RMoney.Text : .Item(4, 4).Value = "Payment For Returned Sales Invoice"
            '=======================================
            .Item(1, 5).Value = SolD.Text : .Item(5, 5).Value = "" : .Item(9, 5).Value = 0
            If .Item(2, 5).Value = "" Or CH = True Then
                ' A nonzero numeric TPay is used as the account code itself, with a blank name.
                ' Text such as Cash or By Credit gives Val 0 and falls back to Users_Code1.
                If Val(TPay.Text) <> 0 Then
                    .Item(2, 5).Value = Val(TPay.Text) : .Item(3, 5).Value = ""
                Else
                    .Item(2, 5).Value = Users_Code1 : .Item(3, 5).Value = Users_Name1
                End If
            End If
            .Item(0, 5).Value = ""
            .Item(8, 5).Value = RMoney.Text : .Item(4, 5).Value = "Payment For Returned Sales Invoice"
            '=======================================
            If .Item(2, 6).Value = "" Or CH = True Then .Item(2, 6).Value = Users_Code12 : .Item(3, 6).Value = Users_Name12
            ' Row 6 gets MVAT in column 0 only while DG column 11 is shown; when that column is
            ' hidden, both amount cells of row 6 are blank.
            If DG.Columns(11).Visible = True Then .Item(0, 6).Value = MVAT : .Item(1, 6).Value = ""
            If DG.Columns(11).Visible = False Then .Item(0, 6).Value = "" : .Item(1, 6).Value = ""
            .Item(5, 6).Value = ""
            .Item(8, 6).Value = RMoney.Text : .Item(9, 6).Value = 0
            .Item(4, 6).Value = "VAT For Returned Sales Invoice"
        End With
    End Sub

    ''' <summary>
    ''' Resets the form to a blank returned-sales invoice, then overlays the Stock_F row for NumRec
    ''' if one exists. MR True also resets the payment type, account, customer and currency fields
    ''' to user defaults; MR False leaves them as they were when no row is found.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        SolOther.Text = Val(0) : SolD.Text = Val(0)
        PayTime.Text = Val(0) : Pay.Text = "Valid" : SP.Checked = False : Note.Text = ""
        Discount.Text = Val(0)
        ' dano False keeps the handlers that check it from recalculating while fields are half
        ' reset or half loaded; it becomes True only near the end.
        PayE = "Cash" : dano = False : SDate.Value = Now.Date
        ' The Audit default is the opposite of Users_EmpChk(95).
        Audit.Checked = Not Users_EmpChk(95)
        Send = False : NumB = 0 : NumInv.Text = "" : NumOrder.Text = ""
        SolH.Text = Val(0) : SolPay.Text = Val(0)
        SalesMan.Text = Users_UserName
        CodeR = "" : NumQ = 0
        CPay = 0
        If MR = True Then
            SolM.Text = Users_SolM1 : TPay.Text = "By Credit"
            NCustomer = 0 : CCode.Text = "" : Me.Customer.Text = ""
            SMoney.Text = Users_Money1 : RMoney.Text = Users_RmzMoney1 : NumCode = 0 : SCode.Text = "" : SName.Text = "" : TSale.Text = Users_SalePriceE
        End If
        Err.Clear()
        ' If the read fails, the method exits here with dano still False, so the guarded handlers
        ' stay off until a later Fill_Card succeeds.
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            NumB = DS.Tables("Stock_F").Rows(0).Item("NumB").ToString : CPay = DS.Tables("Stock_F").Rows(0).Item("CPay").ToString
            PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString : MSolM = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            NumQ = DS.Tables("Stock_F").Rows(0).Item("NumRec").ToString : NoInv = DS.Tables("Stock_F").Rows(0).Item("NoInvE").ToString
            NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
            NumOrder.Text = DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString : SDate.Value = DS.Tables("Stock_F").Rows(0).Item("Date").ToString
            NumCode = DS.Tables("Stock_F").Rows(0).Item("NumCode").ToString : SName.Text = DS.Tables("Stock_F").Rows(0).Item("Name").ToString
            ' SName, set just before, may already have filled SCode through a name lookup; this
            ' line then writes the stored code. Setting SCode fires SCode_TextChanged, which fills
            ' Discount, TSale, TPay, SalesMan and CCode from the account and rebuilds DG2. The
            ' stored values assigned after this line overwrite those, so this order must stay.
            SCode.Text = DS.Tables("Stock_F").Rows(0).Item("Code").ToString
            NCustomer = DS.Tables("Stock_F").Rows(0).Item("NCustomer").ToString : Me.Customer.Text = DS.Tables("Stock_F").Rows(0).Item("Customer").ToString
            CCode.Text = DS.Tables("Stock_F").Rows(0).Item("CCode").ToString : TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPayE").ToString : TSale.Text = DS.Tables("Stock_F").Rows(0).Item("TSaleE").ToString
            SMoney.Text = DS.Tables("Stock_F").Rows(0).Item("Money").ToString : RMoney.Text = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString
            SolM.Text = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            LRMoney.Text = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString : LSolM.Text = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            Discount.Text = DS.Tables("Stock_F").Rows(0).Item("Discount").ToString
            PayTime.Text = DS.Tables("Stock_F").Rows(0).Item("PayTime").ToString
            SolH.Text = DS.Tables("Stock_F").Rows(0).Item("SolH").ToString : SolOther.Text = DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString
            SolD.Text = DS.Tables("Stock_F").Rows(0).Item("SolD").ToString : SolPay.Text = DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString
            SalesMan.Text = DS.Tables("Stock_F").Rows(0).Item("SalesMan").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0).Item("Note").ToString
            ' Boolean columns arrive as strings, and VB converts "True" and "False". A value that
            ' does not convert is skipped by On Error Resume Next, leaving the default set during
            ' the reset.
            SP.Checked = DS.Tables("Stock_F").Rows(0).Item("SP").ToString : Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString : Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString
            ' Any stored Pay value other than the two accepted strings shows as InValid.
            If DS.Tables("Stock_F").Rows(0).Item("Pay").ToString = "صالحة" Or DS.Tables("Stock_F").Rows(0).Item("Pay").ToString = "Valid" Then Pay.Text = "Valid" Else Pay.Text = "InValid"
            Me.Text = "Returned Sales Invoice / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
        Else
            ' With no stored row, Read_NumB_Stock_F supplies the next NumB and the title marks the
            ' invoice as New.
            Read_NumB_Stock_F("0", NumB, NumInv.Text)
            Me.Text = "Returned Sales Invoice / " & Users_UserName & " - New - " & NumB
        End If
        ' DS is cleared so the next read into it starts empty; dano is set only after Majed has
        ' run.
        DS.Clear() : Majed() : dano = True
        ' MR True always recalculates; MR False recalculates only when Users_Check(24) is False.
        If MR = True Then
            Ref(1) : Ref(2) : SumNumbers(1, False) : SumNumbers(2, False)
        Else
            If Users_Check(24) = False Then
                Ref(1) : Ref(2) : SumNumbers(1, False) : SumNumbers(2, False)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Sets Ok to False when another invoice of CodeInv 0 or 8 already uses this NumInv. A row for
    ''' the same record (Number = NumRec) does not count as a clash. Only the first returned row is
    ''' read, so with several matches the result depends on that row. Ok is assigned only on these
    ''' paths, so an unknown DatabaseType leaves its earlier value. A failed query sets Ok to False.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            '-----------------------------------------------------------
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where ([CodeInv] = 0 Or [CodeInv] = 8) And [NumInv] = @NumInv"
            ' The shared command is cleared before use so leftover parameters don't bind, and
            ' cleared again afterwards so its next use starts empty.
            GSQLCmd.Parameters.Clear()
            GSQLCmd.Parameters.AddWithValue("@NumInv", Me.NumInv.Text)
            ' Read moves to the first row before HasRows is checked, so Number comes from that
            ' first row.
            GDR = GSQLCmd.ExecuteReader : GDR.Read()
            If GDR.HasRows = False Then
                Ok = True
            Else
                If GDR("Number") = NumRec Then
                    Ok = True
                Else
                    If GDR("Number") <> NumRec Then Ok = False
                End If
            End If
            GDR.Close()
            GSQLCmd.Parameters.Clear()
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        ElseIf DatabaseType = DBType.Access Then
            '-------------------------------------------------------------
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where ([CodeInv] = 0 Or [CodeInv] = 8) And [NumInv] = ?"
            AccessCmd.Parameters.Clear()
            AccessCmd.Parameters.AddWithValue("@NumInv", Me.NumInv.Text)
            AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
            If AccessDR.HasRows = False Then
                Ok = True
            Else
                If AccessDR("Number") = NumRec Then
                    Ok = True
                Else
                    If AccessDR("Number") <> NumRec Then Ok = False
                End If
            End If
            AccessDR.Close()
            AccessCmd.Parameters.Clear()
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        ElseIf DatabaseType = DBType.MySQL Then
            '-------------------------------------------------------------
            MySQLCmd.CommandText = "Select Number from Stock_F Where (CodeInv = 0 Or CodeInv = 8) And NumInv = @NumInv"
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NumInv", Me.NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
            If MyDR.HasRows = False Then
                Ok = True
            Else
                If MyDR("Number") = NumRec Then
                    Ok = True
                Else
                    If MyDR("Number") <> NumRec Then Ok = False
                End If
            End If
            MyDR.Close()
            MySQLCmd.Parameters.Clear()
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        End If
        If Err.Number <> 0 Then Ok = False
    End Sub
End Class
