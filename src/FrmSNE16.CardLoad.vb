' Loads one Stock_F record, chosen by NumRec, into the form's controls, or resets the form for a
' new record when no row with that number exists. It also checks whether an invoice number is
' already taken. Fill_Card clears dano while it writes the controls and sets it again at the end,
' so handlers that check dano stay idle during loading. Is_Older runs the same lookup against
' whichever of the three database types is configured and reports through the shared Ok field.
Partial Public Class FrmSNE16
    Inherits System.Windows.Forms.Form

#Region "Database  Declaration"
#End Region

#Region "Fill_Card"
    ''' <summary>
    ''' With MR True, the currency, payment type, account and price list are also reset to the
    ''' user's defaults before the read. With MR False, those controls keep their current values
    ''' when no row is found.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        ' Any failing step, such as a column value that will not convert, is skipped and the rest
        ' of the loading continues.
        On Error Resume Next
        dano = False

        PayTime.Text = 0
        Pay.Text = "Valid"
        SP.Checked = False
        Note.Text = ""
        Discount.Text = 0
        NumInv.Text = ""
        SDate.Value = Now().Date
        ' The audit box defaults to the opposite of permission 95 for the current user.
        Audit.Checked = Not Users_EmpChk(95)
        NumB = 0
        SolH.Text = 0
        SalesMan.Text = Users_UserName

        If MR Then
            SolM.Text = Users_SolM1
            TPay.Text = "By Credit"
            SMoney.Text = Users_Money1
            RMoney.Text = Users_RmzMoney1

            NumCode = 0
            SCode.Text = ""
            SName.Text = ""

            TSale.Text = Users_SalePriceE
            Customer.Text = ""
        End If

        Err.Clear()
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        ' A failed read exits while dano is still False, so the recalculating handlers stay
        ' switched off.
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
            Customer.Text = DS.Tables("Stock_F").Rows(0)("Customer").ToString
            TPay.Text = DS.Tables("Stock_F").Rows(0)("TPayE").ToString
            TSale.Text = DS.Tables("Stock_F").Rows(0)("TSaleE").ToString
            SMoney.Text = DS.Tables("Stock_F").Rows(0)("Money").ToString
            RMoney.Text = DS.Tables("Stock_F").Rows(0)("RMoney").ToString
            SolM.Text = DS.Tables("Stock_F").Rows(0)("SolM").ToString
            ' Setting Text on these two list boxes selects the item with that text, keeping their
            ' selection in step with the stored currency.
            LRMoney.Text = DS.Tables("Stock_F").Rows(0)("RMoney").ToString
            LSolM.Text = DS.Tables("Stock_F").Rows(0)("SolM").ToString
            Discount.Text = DS.Tables("Stock_F").Rows(0)("Discount").ToString
            PayTime.Text = DS.Tables("Stock_F").Rows(0)("PayTime").ToString
            SolH.Text = DS.Tables("Stock_F").Rows(0)("SolH").ToString
            SalesMan.Text = DS.Tables("Stock_F").Rows(0)("SalesMan").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0)("Note").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0)("SP").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0)("Audit").ToString

            ' Either of the two stored spellings counts as Valid; any other value, including
            ' empty, shows InValid.
            If DS.Tables("Stock_F").Rows(0)("Pay").ToString = "صالحة" Or DS.Tables("Stock_F").Rows(0)("Pay").ToString = "Valid" Then
                Pay.Text = "Valid"
            Else
                Pay.Text = "InValid"
            End If
            Me.Text = NoInv & " / " & DS.Tables("Stock_F").Rows(0)("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0)("NumB").ToString
        Else
            ' With no row, a new number is requested with code 4, the same CodeInv value Is_Older
            ' filters on, and the title is marked New.
            Read_NumB_Stock_F(4, NumB, NumInv.Text)
            Me.Text = NoInv & " / " & Users_UserName & " - New - " & NumB
        End If
        ' Clearing DS drops this record's rows, so they are not left in the shared dataset for the
        ' next read.
        DS.Clear()

        Majed()

        dano = True

        ' With MR False, the two refresh calls are skipped when permission 24 is granted to the
        ' user.
        If MR Then
            Ref()
            SumNumbers()
        Else
            If Not Users_Check(24) Then
                Ref()
                SumNumbers()
            End If
        End If

    End Sub
#End Region

#Region "Is_Older"
    ''' <summary>
    ''' Sets Ok to True when no CodeInv 4 row has this NumInv or the first row found is the current
    ''' record NumRec. Sets it to False when that row belongs to another record or any error occurs.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.Parameters.Clear()
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [CodeInv] = 4 And [NumInv] = @NumInv"
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            GDR = GSQLCmd.ExecuteReader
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
            ' Access takes positional ? markers, so the parameter name here does not bind by name;
            ' only its order matters.
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [CodeInv] = 4 And [NumInv] = ?"
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            AccessDR = AccessCmd.ExecuteReader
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
            MySQLCmd.CommandText = "Select Number from Stock_F Where CodeInv = 4 And NumInv = @NumInv"
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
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
        If Err.Number <> 0 Then Ok = False

    End Sub
#End Region

End Class
