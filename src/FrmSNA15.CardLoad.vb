' Loads one Stock_F record into the form and lays out a fixed seven-row posting grid in DG2 from
' the form's amounts. Fill_Card resets the header fields and reads the row whose Number equals
' NumRec. It then either copies that row's columns into the controls or captions the form as new,
' and only then sets dano to True so the change handlers start recalculating. Ins_To_Flex2 fills
' DG2 in pairs, with the same amount in column 0 of one row and column 1 of the next. Is_Older
' reports through the shared Ok flag whether the NoInv/NumInv pair belongs to another record.
Imports System.Data.OleDb
Imports SALES.MdlConnection
Imports SALES.Module1
Imports SALES.Module2
Imports MySql.Data.MySqlClient

Partial Public Class FrmSNA15
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows 0–1 carry the total, rows 2–3 the discount SolH, rows 4–5 the cash amount SolD, and row
    ''' 6 the VAT. Column 2/3 holds an account code and name, column 8 the currency RMoney, and
    ''' column 4 a fixed description. With CH False, the default accounts only fill empty cells, so
    ''' an account chosen earlier survives; CH True overwrites them. Under On Error Resume Next, a
    ''' missing cell just skips that assignment.
    ''' </summary>
    Private Sub Ins_To_Flex2(ByVal CH As Boolean)
        On Error Resume Next
        With DG2
            ' With Audit checked the amount includes MVAT: Total 100, MVAT 15 and SolOther 5 give
            ' 120, or 105 unchecked, rounded to Users_Digits places.
            If Not Audit.Checked Then
                .Item(0, 0).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
            Else
                .Item(0, 0).Value = Math.Round(Val(Total.Text) + MVAT + Val(SolOther.Text), Users_Digits)
            End If
            If .Item(2, 0).Value = "" Or CH Then
                .Item(2, 0).Value = Users_Code10
                .Item(3, 0).Value = Users_Name10
            End If
            .Item(1, 0).Value = ""
            .Item(5, 0).Value = ""
            .Item(8, 0).Value = RMoney.Text
            .Item(9, 0).Value = 0
            .Item(4, 0).Value = "مذكرة مرتجع إخراج"
            If Not Audit.Checked Then
                ' Row 1 repeats row 0's amount in column 1, against the account in SCode/SName, so
                ' each pair balances.
                .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
            Else
                .Item(1, 1).Value = Math.Round(Val(Total.Text) + MVAT + Val(SolOther.Text), Users_Digits)
            End If
            .Item(2, 1).Value = SCode.Text
            .Item(3, 1).Value = SName.Text
            .Item(0, 1).Value = ""
            .Item(5, 1).Value = ""
            .Item(8, 1).Value = RMoney.Text
            .Item(9, 1).Value = 0

            .Item(4, 1).Value = "مذكرة مرتجع إخراج"
            'SolH
            .Item(0, 2).Value = SolH.Text
            ' The discount pair puts SCode on the column-0 row and the Users_Code14 default on the
            ' column-1 row.
            .Item(2, 2).Value = SCode.Text
            .Item(3, 2).Value = SName.Text
            .Item(1, 2).Value = ""
            .Item(5, 2).Value = ""
            .Item(8, 2).Value = RMoney.Text
            .Item(9, 2).Value = 0
            .Item(4, 2).Value = "حسم عن مذكرة مرتجع إخراج"
            .Item(1, 3).Value = SolH.Text
            If .Item(2, 3).Value = "" Or CH Then
                .Item(2, 3).Value = Users_Code14
                .Item(3, 3).Value = Users_Name14
            End If
            .Item(0, 3).Value = ""
            .Item(5, 3).Value = ""
            .Item(8, 3).Value = RMoney.Text
            .Item(9, 3).Value = 0
            .Item(4, 3).Value = "حسم عن مذكرة مرتجع إخراج"
            'SolD

            .Item(0, 4).Value = SolD.Text
            ' Column 5 of row 4 ends up holding NumInv, and row 4 is the only row whose column 9
            ' gets NumRec instead of 0.
            .Item(5, 4).Value = ""
            .Item(2, 4).Value = SCode.Text
            .Item(3, 4).Value = SName.Text
            .Item(5, 4).Value = NumInv.Text
            .Item(9, 4).Value = NumRec
            .Item(1, 4).Value = ""
            .Item(8, 4).Value = RMoney.Text
            .Item(4, 4).Value = "دفعة نقدية عن مذكرة مرتجع إخراج"
            .Item(1, 5).Value = SolD.Text
            .Item(5, 5).Value = ""
            .Item(9, 5).Value = 0
            If .Item(2, 5).Value = "" Or CH Then
                ' A TPay whose text begins with a nonzero number, such as "1810", becomes row 5's
                ' account code with a blank name; non-numeric text gives Val 0 and falls back to
                ' Users_Code1.
                If Val(TPay.Text) <> 0 Then
                    .Item(2, 5).Value = Val(TPay.Text)
                    .Item(3, 5).Value = ""
                Else
                    .Item(2, 5).Value = Users_Code1
                    .Item(3, 5).Value = Users_Name1
                End If
            End If
            .Item(0, 5).Value = ""
            .Item(8, 5).Value = RMoney.Text
            .Item(4, 5).Value = "دفعة نقدية عن مذكرة مرتجع إخراج"
            'VAT
            If .Item(2, 6).Value = "" Or CH Then
                .Item(2, 6).Value = Users_Code12
                .Item(3, 6).Value = Users_Name12
            End If
            ' The VAT amount shows only while DG column 11 is visible; otherwise both amount cells
            ' of row 6 are blank, though its account still gets its default.
            If DG.Columns(11).Visible = True Then
                .Item(0, 6).Value = MVAT
                .Item(1, 6).Value = ""
            Else
                .Item(0, 6).Value = ""
                .Item(1, 6).Value = ""
            End If
            .Item(5, 6).Value = ""
            .Item(8, 6).Value = RMoney.Text
            .Item(9, 6).Value = 0
            .Item(4, 6).Value = "ضريبة القيمة المضافة عن مذكرة مرتجع إخراج"
        End With

    End Sub

    ''' <summary>
    ''' MR True also resets currency, supplier, customer and sale type to the user defaults; MR
    ''' False keeps whatever those controls held, which then stays on screen if no row is found.
    ''' Grid refresh and totals always run for MR True, but for MR False only when Users_Check(24)
    ''' is not set.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        '*******************
        SolOther.Text = 0 : SolD.Text = 0
        PayTime.Text = 0 : Pay.Text = "صالحة"
        SP.Checked = False : Note.Text = ""
        Discount.Text = 0 : PayE = "Cash"
        dano = False
        SDate.Value = Now.Date
        ' A fresh card starts with Audit set to the inverse of the user's permission 95; a loaded
        ' row overrides it.
        Audit.Checked = Not Users_EmpChk(95)
        Send = False : NumB = 0
        NumInv.Text = "" : NumOrder.Text = ""
        SolH.Text = 0 : SolPay.Text = 0
        SalesMan.Text = Users_UserName
        '*******************
        CodeR = "" : NumQ = 0 : CPay = 0
        If MR Then
            SolM.Text = Users_SolM1
            TPay.Text = "على الحساب" : NCustomer = 0 : CCode.Text = ""
            Customer.Text = "" : SMoney.Text = Users_Money1
            RMoney.Text = Users_RmzMoney1
            NumCode = 0 : SCode.Text = "" : SName.Text = ""
            TSale.Text = Users_SalePrice
        End If
        ' Clearing Err first lets the next test see only a failure of this read; on failure the
        ' method returns with dano still False, so handlers stay inert.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub
        ' Each column is read as text and converted implicitly to the target type, so SP, Audit
        ' and Send expect stored values such as "True" or "False".
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            NumB = DS.Tables("Stock_F").Rows(0)("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0)("CPay").ToString
            PayE = DS.Tables("Stock_F").Rows(0)("PayE").ToString
            MSolM = DS.Tables("Stock_F").Rows(0)("SolM").ToString
            NumQ = DS.Tables("Stock_F").Rows(0)("NumRec").ToString
            NoInv = DS.Tables("Stock_F").Rows(0)("NoInv").ToString
            NumInv.Text = DS.Tables("Stock_F").Rows(0)("NumInv").ToString
            NumOrder.Text = DS.Tables("Stock_F").Rows(0)("NumOrder").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0)("Date").ToString
            NumCode = DS.Tables("Stock_F").Rows(0)("NumCode").ToString
            SName.Text = DS.Tables("Stock_F").Rows(0)("Name").ToString
            SCode.Text = DS.Tables("Stock_F").Rows(0)("Code").ToString
            NCustomer = DS.Tables("Stock_F").Rows(0)("NCustomer").ToString
            Customer.Text = DS.Tables("Stock_F").Rows(0)("Customer").ToString
            CCode.Text = DS.Tables("Stock_F").Rows(0)("CCode").ToString
            TPay.Text = DS.Tables("Stock_F").Rows(0)("TPay").ToString
            TSale.Text = DS.Tables("Stock_F").Rows(0)("TSale").ToString
            SMoney.Text = DS.Tables("Stock_F").Rows(0)("Money").ToString
            RMoney.Text = DS.Tables("Stock_F").Rows(0)("RMoney").ToString
            SolM.Text = DS.Tables("Stock_F").Rows(0)("SolM").ToString
            LRMoney.Text = DS.Tables("Stock_F").Rows(0)("RMoney").ToString
            LSolM.Text = DS.Tables("Stock_F").Rows(0)("SolM").ToString
            Discount.Text = DS.Tables("Stock_F").Rows(0)("Discount").ToString
            PayTime.Text = DS.Tables("Stock_F").Rows(0)("PayTime").ToString
            SolH.Text = DS.Tables("Stock_F").Rows(0)("SolH").ToString
            SolOther.Text = DS.Tables("Stock_F").Rows(0)("SolOther").ToString
            SolD.Text = DS.Tables("Stock_F").Rows(0)("SolD").ToString
            SolPay.Text = DS.Tables("Stock_F").Rows(0)("SolPay").ToString
            SalesMan.Text = DS.Tables("Stock_F").Rows(0)("SalesMan").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0)("Note").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0)("SP").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0)("Audit").ToString
            Send = DS.Tables("Stock_F").Rows(0)("Send").ToString
            ' Either the Arabic word or "Valid" counts as the first Pay state; any other stored
            ' value, including empty, selects the second.
            If DS.Tables("Stock_F").Rows(0)("Pay").ToString = "صالحة" Or DS.Tables("Stock_F").Rows(0)("Pay").ToString = "Valid" Then
                Pay.Text = "صالحة"
            Else
                Pay.Text = "تالفة"
            End If
            Me.Text = "مذكرة مرتجع إخراج مواد / " & DS.Tables("Stock_F").Rows(0)("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0)("NumB").ToString
        Else
            ' No matching row: NoInv, NumB and NumInv.Text go to Read_NumB_Stock_F, and the
            ' caption then shows the user, a new marker and NumB.
            Read_NumB_Stock_F(NoInv, NumB, NumInv.Text)
            Me.Text = "مذكرة مرتجع إخراج مواد / " & Users_UserName & " - جديد - " & NumB
        End If
        ' DS is shared, so it is emptied here before the grids are refreshed and before any later
        ' read.
        DS.Clear()
        Majed()

        ' dano turns True only after every field is set, so TextChanged handlers fired by the
        ' assignments above did not recalculate half-loaded data.
        dano = True
        If MR Then
            Ref(1)
            Ref(2)
            SumNumbers(1, False) : SumNumbers(2, False)
        Else
            If Not Users_Check(24) Then
                Ref(1)
                Ref(2)
                SumNumbers(1, False) : SumNumbers(2, False)
            End If
        End If
        '*************************************
    End Sub

    ''' <summary>
    ''' Ok ends True when no Stock_F row has this NoInv/NumInv pair or the first one read is NumRec
    ''' itself, and False when it is another record. A Nothing NoInv is sent as an empty string.
    ''' With an unknown DatabaseType, Ok keeps its previous value.
    ''' </summary>
    Private Sub Is_Older()
        ' If the query throws, Ok is left False.
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then

            GSQLCmd.Parameters.Clear()
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = @NoInv And [NumInv] = @NumInv"
            GSQLCmd.Parameters.AddWithValue("@NoInv", If(NoInv, ""))
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            GDR = GSQLCmd.ExecuteReader
            ' HasRows reports whether the query returned anything, so an empty result is detected
            ' even though Read found no row.
            GDR.Read()
            If GDR.HasRows = False Then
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
            ' OleDb binds the ? placeholders by position, not by name, so the parameters must be
            ' added in NoInv, NumInv order.
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = ? And [NumInv] = ?"
            AccessCmd.Parameters.AddWithValue("@NoInv", If(NoInv, ""))
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()

            If AccessDR.HasRows = False Then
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
            MySQLCmd.CommandText = "Select Number from Stock_F Where NoInv = @NoInv And NumInv = @NumInv"
            MySQLCmd.Parameters.AddWithValue("@NoInv", If(NoInv, ""))
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows = False Then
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

End Class
