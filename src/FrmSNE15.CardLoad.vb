' Loads one returned-out record from the Stock_F table into this form and lays out its account
' entries in the DG2 grid. Fill_Card first resets the form to defaults, then reads the row whose
' Number equals NumRec, or asks for a new NumB when no row exists. Ins_To_Flex2 turns the form
' totals into seven grid rows. Is_Older checks whether another return already uses the same NoInv
' and NumInv pair. The routines share NumRec, NoInv, the DS dataset and shared command objects,
' and Is_Older reads the NoInv and NumInv values that Fill_Card sets.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Partial Public Class FrmSNE15
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills DG2 rows 0 to 6 as pairs: an amount goes in column 0 on one row and in column 1 on its
    ''' partner. Column 2 holds an account code, column 3 its name, column 4 a label, column 8 the
    ''' currency from RMoney and column 9 a record number. With On Error Resume Next, any assignment
    ''' that fails is skipped and the rest still runs.
    ''' </summary>
    Private Sub Ins_To_Flex2(ByVal CH As Boolean)
        On Error Resume Next
        With DG2
            If Not Audit.Checked Then
                ' Val returns 0 for non-numeric text. With Total 100 and SolOther 5, the result is
                ' 105; with Audit checked and MVAT 15, it is 120. It is rounded to Users_Digits
                ' places.
                .Item(0, 0).Value = System.Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
            Else
                .Item(0, 0).Value = System.Math.Round(Val(Total.Text) + MVAT + Val(SolOther.Text), Users_Digits)
            End If
            ' In a single-line If, every colon-separated statement belongs to Then. A code the
            ' user already chose is kept unless CH is True.
            If .Item(2, 0).Value = "" Or CH Then .Item(2, 0).Value = Users_Code10 : .Item(3, 0).Value = Users_Name10
            .Item(1, 0).Value = "" : .Item(5, 0).Value = ""
            .Item(8, 0).Value = RMoney.Text : .Item(9, 0).Value = 0
            .Item(4, 0).Value = "Returned Out"
            '----------------------------------------------------------------------------------------
            If Not Audit.Checked Then
                .Item(1, 1).Value = System.Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
            Else
                .Item(1, 1).Value = System.Math.Round(Val(Total.Text) + MVAT + Val(SolOther.Text), Users_Digits)
            End If
            .Item(2, 1).Value = SCode.Text
            .Item(3, 1).Value = SName.Text
            .Item(0, 1).Value = "" : .Item(5, 1).Value = ""
            .Item(8, 1).Value = RMoney.Text : .Item(9, 1).Value = 0
            .Item(4, 1).Value = "Returned Out"
            '-----------------------------------------------------------------------------------------
            .Item(0, 2).Value = SolH.Text
            .Item(2, 2).Value = SCode.Text
            .Item(3, 2).Value = SName.Text
            .Item(1, 2).Value = "" : .Item(5, 2).Value = ""
            .Item(8, 2).Value = RMoney.Text : .Item(9, 2).Value = 0
            .Item(4, 2).Value = "Discount For Returned Out"
            '-----------------------------------------------------------------------------------------
            .Item(1, 3).Value = SolH.Text
            If .Item(2, 3).Value = "" Or CH Then .Item(2, 3).Value = Users_Code14 : .Item(3, 3).Value = Users_Name14
            .Item(0, 3).Value = "" : .Item(5, 3).Value = ""
            .Item(8, 3).Value = RMoney.Text : .Item(9, 3).Value = 0
            .Item(4, 3).Value = "Discount For Returned Out"
            '------------------------------------------------------------------------------------------
            .Item(0, 4).Value = SolD.Text
            .Item(5, 4).Value = ""
            .Item(2, 4).Value = SCode.Text
            .Item(3, 4).Value = SName.Text
            ' Only row 4 carries the invoice number and NumRec. Every other row gets 0 in column
            ' 9.
            .Item(5, 4).Value = NumInv.Text
            .Item(9, 4).Value = NumRec
            .Item(1, 4).Value = ""
            .Item(8, 4).Value = RMoney.Text
            .Item(4, 4).Value = "Payment For Returned Out"
            '------------------------------------------------------------------------------------------
            .Item(1, 5).Value = SolD.Text
            .Item(5, 5).Value = ""
            .Item(9, 5).Value = 0
            If .Item(2, 5).Value = "" Or CH Then
                ' A numeric TPay becomes the account code with a blank name. The default "By
                ' Credit" gives Val 0, so the code falls back to Users_Code1.
                If Val(TPay.Text) <> 0 Then .Item(2, 5).Value = Val(TPay.Text) : .Item(3, 5).Value = "" Else .Item(2, 5).Value = Users_Code1 : .Item(3, 5).Value = Users_Name1
            End If
            .Item(0, 5).Value = ""
            .Item(8, 5).Value = RMoney.Text
            .Item(4, 5).Value = "Payment For Returned Out"
            '------------------------------------------------------------------------------------------
            If .Item(2, 6).Value = "" Or CH Then .Item(2, 6).Value = Users_Code12 : .Item(3, 6).Value = Users_Name12
            ' MVAT is entered only while the VAT column of DG is visible. Otherwise both amount
            ' cells of row 6 are left blank.
            If DG.Columns(11).Visible Then .Item(0, 6).Value = MVAT : .Item(1, 6).Value = "" Else .Item(0, 6).Value = "" : .Item(1, 6).Value = ""
            .Item(5, 6).Value = ""
            .Item(8, 6).Value = RMoney.Text
            .Item(9, 6).Value = 0
            .Item(4, 6).Value = "VAT For Returned Out"
        End With
    End Sub
    ''' <summary>
    ''' Resets every field, then loads the Stock_F row for NumRec. When MR is True, the currency,
    ''' customer, supplier and price-type fields also return to the user's defaults; otherwise they
    ''' keep their current values unless a stored row overwrites them.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        SolOther.Text = 0 : SolD.Text = 0 : PayTime.Text = 0 : Pay.Text = "Valid"
        SP.Checked = False : Note.Text = ""
        Discount.Text = 0
        PayE = "Cash" : dano = False : SDate.Value = Now.Date
        ' New records start audited unless user permission 95 is set. A loaded row replaces this
        ' with its stored Audit value.
        Audit.Checked = Not Users_EmpChk(95)
        Send = False : NumB = 0
        NumInv.Text = "" : NumOrder.Text = ""
        SolH.Text = 0 : SolPay.Text = 0 : SalesMan.Text = Users_UserName
        CodeR = "" : NumQ = 0 : CPay = 0
        If MR Then
            SolM.Text = Users_SolM1 : TPay.Text = "By Credit" : NCustomer = 0 : CCode.Text = "" : Customer.Text = ""
            SMoney.Text = Users_Money1 : RMoney.Text = Users_RmzMoney1 : NumCode = 0
            SCode.Text = "" : SName.Text = "" : TSale.Text = Users_SalePriceE
        End If
        ' Clears any error left by the resets, so the check below reacts only to the read.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        ' On a failed read, dano stays False and the form keeps the defaults set above.
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            NumB = DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0).Item("CPay").ToString : PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
            MSolM = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            NumQ = DS.Tables("Stock_F").Rows(0).Item("NumRec").ToString : NoInv = DS.Tables("Stock_F").Rows(0).Item("NoInvE").ToString
            NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString : NumOrder.Text = DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0).Item("Date").ToString
            NumCode = DS.Tables("Stock_F").Rows(0).Item("NumCode").ToString
            SName.Text = DS.Tables("Stock_F").Rows(0).Item("Name").ToString : SCode.Text = DS.Tables("Stock_F").Rows(0).Item("Code").ToString
            NCustomer = DS.Tables("Stock_F").Rows(0).Item("NCustomer").ToString
            Customer.Text = DS.Tables("Stock_F").Rows(0).Item("Customer").ToString : CCode.Text = DS.Tables("Stock_F").Rows(0).Item("CCode").ToString
            TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPayE").ToString : TSale.Text = DS.Tables("Stock_F").Rows(0).Item("TSaleE").ToString
            SMoney.Text = DS.Tables("Stock_F").Rows(0).Item("Money").ToString : RMoney.Text = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString
            SolM.Text = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            LRMoney.Text = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString : LSolM.Text = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            Discount.Text = DS.Tables("Stock_F").Rows(0).Item("Discount").ToString : PayTime.Text = DS.Tables("Stock_F").Rows(0).Item("PayTime").ToString
            SolH.Text = DS.Tables("Stock_F").Rows(0).Item("SolH").ToString : SolOther.Text = DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString
            SolD.Text = DS.Tables("Stock_F").Rows(0).Item("SolD").ToString : SolPay.Text = DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString
            SalesMan.Text = DS.Tables("Stock_F").Rows(0).Item("SalesMan").ToString : Note.Text = DS.Tables("Stock_F").Rows(0).Item("Note").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0).Item("SP").ToString : Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString
            Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString
            ' Either of two stored spellings counts as valid. Any other value, including empty,
            ' shows InValid.
            If DS.Tables("Stock_F").Rows(0).Item("Pay").ToString = "صالحة" Or DS.Tables("Stock_F").Rows(0).Item("Pay").ToString = "Valid" Then
                Pay.Text = "Valid"
            Else
                Pay.Text = "InValid"
            End If
            Text = "Return List / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
        Else
            ' No stored row means a new record: Read_NumB_Stock_F supplies NumB, and the title
            ' marks it New.
            Call Read_NumB_Stock_F(NoInv, NumB, NumInv.Text)
            Text = "Return List / " & Users_UserName & " - New - " & NumB
        End If
        ' dano is False for the whole load and becomes True only here.
        DS.Clear() : Call Majed() : dano = True
        If MR Then
            Call Ref(1) : Call Ref(2) : Call SumNumbers(1, False) : Call SumNumbers(2, False)
        Else
            ' Single-line If: all four calls run only when user check 24 is off. Together with the
            ' MR branch, both grids are refreshed and summed unless MR is False and check 24 is
            ' set.
            If Not Users_Check(24) Then Call Ref(1) : Call Ref(2) : Call SumNumbers(1, False) : Call SumNumbers(2, False)
        End If
    End Sub
    ''' <summary>
    ''' Sets Ok to True when no return shares this NoInvE and NumInv, or when the match is this
    ''' record itself. Only the first matching row is compared. Ok is not reset first, so an
    ''' unknown DatabaseType leaves its earlier value. A failed query sets Ok to False.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.Parameters.Clear()
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInvE] = @NoInv And [NumInv] = @NumInv"
            ' When NoInv is Nothing, an empty string is passed instead of a null parameter.
            GSQLCmd.Parameters.AddWithValue("@NoInv", If(NoInv, ""))
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            GDR = GSQLCmd.ExecuteReader : GDR.Read()
            ' Only the first returned row is read. Reading Number from an empty reader would raise
            ' an error, but HasRows is tested first.
            If Not GDR.HasRows Then Ok = True Else If GDR("Number") = NumRec Then Ok = True Else If GDR("Number") <> NumRec Then Ok = False
            GDR.Close()
            ' The command object is shared, so its parameters are cleared before and after use to
            ' keep them out of the next query.
            GSQLCmd.Parameters.Clear()
            '-------
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.Parameters.Clear()
            ' OleDb binds ? placeholders by position, so the parameters must be added in this
            ' order; their names are ignored.
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInvE] = ? And [NumInv] = ?"
            AccessCmd.Parameters.AddWithValue("@NoInv", If(NoInv, ""))
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
            If Not AccessDR.HasRows Then Ok = True Else If AccessDR("Number") = NumRec Then Ok = True Else If AccessDR("Number") <> NumRec Then Ok = False
            AccessDR.Close()
            AccessCmd.Parameters.Clear()
            '-------
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.Parameters.Clear()
            MySQLCmd.CommandText = "Select Number from Stock_F Where NoInvE = @NoInv And NumInv = @NumInv"
            MySQLCmd.Parameters.AddWithValue("@NoInv", If(NoInv, ""))
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
            If Not MyDR.HasRows Then Ok = True Else If MyDR("Number") = NumRec Then Ok = True Else If MyDR("Number") <> NumRec Then Ok = False
            MyDR.Close()
            MySQLCmd.Parameters.Clear()
        End If
        If Err.Number <> 0 Then Ok = False
    End Sub
End Class
