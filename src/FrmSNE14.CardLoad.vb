' Loads a stock entry into the form and builds the posting rows of the DG2 grid from the form's
' amounts. Fill_Card resets the header fields to defaults. It then reads the Stock_F row whose
' Number equals NumRec, or calls Read_NumB_Stock_F when there is none. It finishes with Majed,
' sets dano and refreshes both grids. Ins_To_Flex2 reads Total, SolOther, SolH, SolD, TPay, MVAT
' and RMoney from the controls. Is_Older uses NoInv, NumInv and NumRec on the shared command
' objects to set Ok.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Partial Public Class FrmSNE14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes rows 0 to 6 of DG2. Rows 0 and 1 carry the total, rows 2 and 3 the SolH discount, and
    ''' rows 4 and 5 the SolD payment, each amount in column 0 of one row and column 1 of its
    ''' partner. Row 6 carries VAT. Column 4 holds a fixed description and column 8 the RMoney text.
    ''' With CH False, the account codes in rows 0, 3, 5 and 6 are filled only when empty, so a code
    ''' the user typed survives a rebuild; CH True overwrites them with the defaults.
    ''' </summary>
    Private Sub Ins_To_Flex2(ByVal CH As Boolean)
        ' A failing cell write, such as DG2 having fewer than seven rows, is skipped and the
        ' remaining writes still run.
        On Error Resume Next
        With DG2
            ' With Users_EmpChk(99), the other money discount is added into the posted total and
            ' rounded to Users_Digits places; for example Total 100 and SolOther 5 post 105. Row 1
            ' repeats the same rule, so both total rows carry the same amount.
            If Users_EmpChk(99) = True Then
                .Item(0, 0).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
            Else
                .Item(0, 0).Value = Total.Text
            End If
            If .Item(2, 0).Value = "" Or CH = True Then
                .Item(2, 0).Value = Users_Code9
                .Item(3, 0).Value = Users_Name9
            End If
            .Item(1, 0).Value = ""
            .Item(5, 0).Value = ""
            .Item(8, 0).Value = RMoney.Text
            .Item(9, 0).Value = 0
            .Item(4, 0).Value = "Products In"

            If Users_EmpChk(99) = True Then
                .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
            Else
                .Item(1, 1).Value = Total.Text
            End If
            ' Rows 1, 2 and 4 always take the supplier from SCode and SName, whatever CH is.
            .Item(2, 1).Value = SCode.Text
            .Item(3, 1).Value = SName.Text
            .Item(0, 1).Value = ""
            .Item(5, 1).Value = ""
            .Item(8, 1).Value = RMoney.Text
            .Item(9, 1).Value = 0
            .Item(4, 1).Value = "Products In"


            .Item(0, 2).Value = SolH.Text
            .Item(2, 2).Value = SCode.Text
            .Item(3, 2).Value = SName.Text
            .Item(1, 2).Value = ""
            .Item(5, 2).Value = ""
            .Item(8, 2).Value = RMoney.Text
            .Item(9, 2).Value = 0
            .Item(4, 2).Value = "Discount For Products In"

            .Item(1, 3).Value = SolH.Text
            If .Item(2, 3).Value = "" Or CH = True Then
                .Item(2, 3).Value = Users_Code14
                .Item(3, 3).Value = Users_Name14
            End If
            .Item(0, 3).Value = ""
            .Item(5, 3).Value = ""
            .Item(8, 3).Value = RMoney.Text
            .Item(9, 3).Value = 0
            .Item(4, 3).Value = "Discount For Products In"

            ' Column 5 is blanked and then set to NumInv. This is the only row that carries NumRec
            ' in column 9; every other row gets 0 there.
            .Item(0, 4).Value = SolD.Text
            .Item(5, 4).Value = ""
            .Item(2, 4).Value = SCode.Text
            .Item(3, 4).Value = SName.Text
            .Item(5, 4).Value = NumInv.Text
            .Item(9, 4).Value = NumRec
            .Item(1, 4).Value = ""
            .Item(8, 4).Value = RMoney.Text
            .Item(4, 4).Value = "Payment For Products In"

            .Item(1, 5).Value = SolD.Text
            .Item(5, 5).Value = ""
            .Item(9, 5).Value = 0
            If .Item(2, 5).Value = "" Or CH = True Then
                ' A nonzero numeric TPay is used as the account code itself, with an empty name.
                ' Text such as "By Credit" gives 0 under Val, so it falls back to the Users_Code1
                ' default.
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
            .Item(4, 5).Value = "Payment For Products In"

            If .Item(2, 6).Value = "" Or CH = True Then
                .Item(2, 6).Value = Users_Code12
                .Item(3, 6).Value = Users_Name12
            End If
            ' MVAT is posted only while DG column 11 is visible; otherwise both amount cells of
            ' row 6 are cleared. Unlike the other amounts it has no partner row.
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
            .Item(4, 6).Value = "VAT For Products In"
        End With
    End Sub

    ''' <summary>
    ''' MR True also clears the supplier, restores the user's default rate, currency and price type,
    ''' and always runs the grid refresh at the end. With MR False those fields keep their current
    ''' values until a stored record overwrites them.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next

        SolOther.Text = 0  'monay discount not virtual
        SolD.Text = 0
        PayTime.Text = 0 'days
        Pay.Text = "Valid"
        SP.Checked = False
        Note.Text = ""
        Discount.Text = 0
        PayE = "Cash"
        dano = False
        SDate.Value = Now.Date
        ' A new entry is audited unless Users_EmpChk(95) is set; a loaded record replaces this
        ' with its stored Audit value.
        Audit.Checked = Not (Users_EmpChk(95))
        Send = False
        NumB = 0
        NumInv.Text = ""
        NumOrder.Text = ""
        SolH.Text = 0  '%خصم
        SolPay.Text = 0 'القيمة المدفوعة
        SalesMan.Text = Users_UserName
        NumQ = 0
        CPay = 0

        If MR = True Then
            SolM.Text = Users_SolM1
            TPay.Text = "By Credit"
            SMoney.Text = Users_Money1
            RMoney.Text = Users_RmzMoney1
            NumCode = 0
            SCode.Text = ""
            SName.Text = ""
            TSale.Text = Users_PurPriceE
            Customer.Text = ""
        End If

        ' Clearing Err here means the check below sees only a failure of the read, not an error
        ' left from the resets above. On failure the form keeps the defaults.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            NumB = DS.Tables("Stock_F").Rows(0).Item("NumB").ToString

            CPay = DS.Tables("Stock_F").Rows(0).Item("CPay").ToString
            PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
            MSolM = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString

            NumQ = DS.Tables("Stock_F").Rows(0).Item("NumRec").ToString
            NoInv = DS.Tables("Stock_F").Rows(0).Item("NoInvE").ToString
            NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
            NumOrder.Text = DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0).Item("Date").ToString
            NumCode = DS.Tables("Stock_F").Rows(0).Item("NumCode").ToString
            SName.Text = DS.Tables("Stock_F").Rows(0).Item("Name").ToString
            SCode.Text = DS.Tables("Stock_F").Rows(0).Item("Code").ToString
            Customer.Text = DS.Tables("Stock_F").Rows(0).Item("Customer").ToString
            TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPayE").ToString
            TSale.Text = DS.Tables("Stock_F").Rows(0).Item("TSaleE").ToString
            SMoney.Text = DS.Tables("Stock_F").Rows(0).Item("Money").ToString
            RMoney.Text = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString
            SolM.Text = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            ' LRMoney, LSolM and MSolM hold a second copy of the stored currency and rate beside
            ' the editable fields.
            LRMoney.Text = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString
            LSolM.Text = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            Discount.Text = DS.Tables("Stock_F").Rows(0).Item("Discount").ToString
            PayTime.Text = DS.Tables("Stock_F").Rows(0).Item("PayTime").ToString
            SolH.Text = DS.Tables("Stock_F").Rows(0).Item("SolH").ToString 'Discount
            SolOther.Text = DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString 'money Discount
            SolD.Text = DS.Tables("Stock_F").Rows(0).Item("SolD").ToString
            SolPay.Text = DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString
            SalesMan.Text = DS.Tables("Stock_F").Rows(0).Item("SalesMan").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0).Item("Note").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0).Item("SP").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString
            Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString
            ' Either of the two stored spellings of the valid state shows as Valid; any other
            ' value, including empty, shows as InValid.
            If DS.Tables("Stock_F").Rows(0).Item("Pay").ToString = "صالحة" Or DS.Tables("Stock_F").Rows(0).Item("Pay").ToString = "Valid" Then
                Pay.Text = "Valid"
            Else
                Pay.Text = "InValid"
            End If
            Me.Text = "Entry Note / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
        Else
            ' With no stored row, Read_NumB_Stock_F is given NoInv, NumB and NumInv for the new
            ' entry, and the title marks it New with NumB.
            Read_NumB_Stock_F(NoInv, NumB, NumInv.Text)
            Me.Text = "Entry Note / " & Users_UserName & " - New - " & NumB
        End If

        ' DS is cleared once the row is in the controls, so the next read into this dataset starts
        ' empty.
        DS.Clear()

        Majed()
        ' dano stays False while the fields are filled. It becomes True only after Garsarex has
        ' run.
        dano = True

        ' The grid refresh and both totals run for every MR load; other loads skip them when
        ' Users_Check(24) is True.
        If MR = True Then
            Ref(1)
            Ref(2)
            SumNumbers(1, False) 'flex,false
            SumNumbers(2, False) 'flex2,false
        Else
            If Users_Check(24) <> True Then
                Ref(1)
                Ref(2)
                SumNumbers(1, False) 'flex,false
                SumNumbers(2, False) 'flex2,false
            End If
        End If

    End Sub

    ''' <summary>
    ''' Ok is True when no Stock_F row shares this NoInvE and NumInv, or when the match is this
    ''' record itself, so re-saving the entry being edited is not a duplicate. The same query runs
    ''' on whichever command object matches DatabaseType.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        ' Database types other than 0, 1 and 2 leave Ok unchanged. A failed query sets Ok False.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.Parameters.Clear()
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInvE] = @NoInv And [NumInv] = @NumInv"
            ' A Nothing NoInv is sent as an empty string. Parameters are cleared before and after
            ' so no leftover value binds to the next command that shares GSQLCmd.
            GSQLCmd.Parameters.AddWithValue("@NoInv", If(NoInv, ""))
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            GDR = GSQLCmd.ExecuteReader
            GSQLCmd.Parameters.Clear()
            GDR.Read()

            If GDR.HasRows = False Then
                Ok = True
            Else
                ' Only the first matching row is compared: with NumRec 15, a first match numbered
                ' 15 gives True and one numbered 12 gives False.
                If GDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf GDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If

            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.Parameters.Clear()
            ' OleDb binds ? placeholders by position, so the two parameters must be added in this
            ' order; their names are not used for binding.
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInvE] = ? And [NumInv] = ?"
            AccessCmd.Parameters.AddWithValue("@NoInv", If(NoInv, ""))
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            AccessDR = AccessCmd.ExecuteReader
            AccessCmd.Parameters.Clear()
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
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.Parameters.Clear()
            MySQLCmd.CommandText = "Select Number from Stock_F Where NoInvE = @NoInv And NumInv = @NumInv"
            MySQLCmd.Parameters.AddWithValue("@NoInv", If(NoInv, ""))
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MySQLCmd.Parameters.Clear()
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
        End If
        If Err.Number <> 0 Then Ok = False
    End Sub

End Class
