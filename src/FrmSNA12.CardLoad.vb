' Loads a stored invoice into the form and builds the paired amount lines in grid DG2 from its
' totals. Fill_Card resets the fields and reads the Stock_F row whose Number is NumRec, or calls
' Read_NumB_Stock_F when there is none. It then sets the dano flag True and reruns the totals.
' Ins_To_Flex2 writes seven fixed rows of DG2 from those totals. Is_Older checks NumInv against
' other invoices, choosing by DatabaseType between the SQL Server, Access and MySQL commands and
' readers the form shares.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Public Class FrmSNA12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills DG2 rows 0 to 6 as three pairs plus one MVAT row. In each pair one row holds the
    ''' amount in column 0 and the other in column 1. Columns 2 and 3 hold an account code and name,
    ''' column 8 the RMoney text and column 4 a fixed description. CH True forces the default
    ''' accounts into rows 0, 3, 5 and 6; with CH False those cells are filled only while empty, so
    ''' an account already chosen survives a rebuild.
    ''' </summary>
    Private Sub Ins_To_Flex2(ByVal CH As Boolean)
        ' A failing cell write is skipped and the remaining rows are still filled.
        On Error Resume Next
        With DG2
            If Audit.Checked = False Then
                ' Row 0 plus row 6 in column 0 equals row 1 in column 1 while DG column 11 is
                ' shown. With Total 100, SolOther 5 and MVAT 15: Audit off gives 90 here, 105 in
                ' row 1 and 15 in row 6; Audit on gives 105, 120 and 15.
                .Item(0, 0).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text) - MVAT, Users_Digits)
            Else
                .Item(0, 0).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
            End If

            ' Rows 1, 2 and 4 always take the party from SCode and SName, while this row keeps an
            ' account already set unless CH is True.
            If .Item(2, 0).Value = "" Or CH = True Then .Item(2, 0).Value = Users_Code8 : .Item(3, 0).Value = Users_Name8
            .Item(1, 0).Value = ""
            .Item(5, 0).Value = ""
            .Item(8, 0).Value = RMoney.Text
            .Item(9, 0).Value = 0
            .Item(4, 0).Value = "فاتورة مرتجع مبيعات"

            If Audit.Checked = False Then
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
            .Item(4, 1).Value = "فاتورة مرتجع مبيعات"

            .Item(0, 2).Value = SolH.Text
            .Item(2, 2).Value = SCode.Text
            .Item(3, 2).Value = SName.Text
            .Item(1, 2).Value = ""
            .Item(5, 2).Value = ""
            .Item(8, 2).Value = RMoney.Text
            .Item(9, 2).Value = 0
            .Item(4, 2).Value = "حسم عن فاتورة مرتجع مبيعات"

            ' The SolH amount is mirrored: row 2 holds it in column 0 against SCode, and row 3
            ' holds it in column 1 against the Users_Code14 account.
            .Item(1, 3).Value = SolH.Text
            If .Item(2, 3).Value = "" Or CH = True Then .Item(2, 3).Value = Users_Code14 : .Item(3, 3).Value = Users_Name14
            .Item(0, 3).Value = ""
            .Item(5, 3).Value = ""
            .Item(8, 3).Value = RMoney.Text
            .Item(9, 3).Value = 0
            .Item(4, 3).Value = "حسم عن فاتورة مرتجع مبيعات"

            .Item(0, 4).Value = SolD.Text
            .Item(5, 4).Value = ""
            .Item(2, 4).Value = SCode.Text
            .Item(3, 4).Value = SName.Text
            ' Column 5 was cleared just above and is now set to NumInv; row 4 is the only row
            ' holding NumInv in column 5 and NumRec in column 9.
            .Item(5, 4).Value = NumInv.Text
            .Item(9, 4).Value = NumRec
            .Item(1, 4).Value = ""
            .Item(8, 4).Value = RMoney.Text
            .Item(4, 4).Value = "دفعة نقدية عن فاتورة مرتجع مبيعات"

            .Item(1, 5).Value = SolD.Text
            .Item(5, 5).Value = ""
            .Item(9, 5).Value = 0
            If .Item(2, 5).Value = "" Or CH = True Then
                ' A nonzero numeric TPay becomes the account code with an empty name; any other
                ' TPay falls back to Users_Code1 and Users_Name1.
                If Val(TPay.Text) <> 0 Then .Item(2, 5).Value = Val(TPay.Text) : .Item(3, 5).Value = "" _
                Else .Item(2, 5).Value = Users_Code1 : .Item(3, 5).Value = Users_Name1
            End If
            .Item(0, 5).Value = ""
            .Item(8, 5).Value = RMoney.Text
            .Item(4, 5).Value = "دفعة نقدية عن فاتورة مرتجع مبيعات"
            If .Item(2, 6).Value = "" Or CH = True Then .Item(2, 6).Value = Users_Code12 : .Item(3, 6).Value = Users_Name12
            ' The MVAT amount is written only while DG column 11 is visible; otherwise row 6
            ' carries no amount but still gets its account.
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
            .Item(4, 6).Value = "ضريبة القيمة المضافة عن فاتورة مرتجع مبيعات"

        End With
    End Sub
    ''' <summary>
    ''' MR True also clears the party, customer and currency fields. MR False keeps them, so they
    ''' stay as they were when no record is found.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        SolOther.Text = 0
        SolD.Text = 0
        PayTime.Text = 0
        Pay.Text = "صالحة"
        SP.Checked = False
        Note.Text = ""
        Discount.Text = 0
        PayE = "Cash"
        ' dano stays False during loading, so the guarded handlers such as Audit_CheckedChanged
        ' and Discount_TextChanged do not recalculate mid-load. The SCode, SName, CCode and
        ' Customer handlers have no such guard and still run their lookups.
        dano = False

        SDate.Value = Now.Date
        Audit.Checked = Not Users_EmpChk(95)
        Send = False
        NumB = 0
        NumInv.Text = ""
        NumOrder.Text = ""
        SolH.Text = 0
        SolPay.Text = 0
        SalesMan.Text = Users_UserName
        CodeR = ""
        NumQ = 0
        CPay = 0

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

        ' Err is cleared so that only a failure of this read exits. On that exit dano stays False
        ' and the recalculating handlers remain disabled.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            NumB = DS.Tables("Stock_F").Rows(0).Item("NumB").ToString()
            CPay = DS.Tables("Stock_F").Rows(0).Item("CPay").ToString()
            PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString()
            MSolM = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString()
            NumQ = DS.Tables("Stock_F").Rows(0).Item("NumRec").ToString()
            NoInv = DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString()
            NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString()
            NumOrder.Text = DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString()
            SDate.Value = DS.Tables("Stock_F").Rows(0).Item("Date").ToString()
            NumCode = DS.Tables("Stock_F").Rows(0).Item("NumCode").ToString()
            SName.Text = DS.Tables("Stock_F").Rows(0).Item("Name").ToString()
            ' Setting SCode runs SCode_TextChanged, which overwrites Discount, TSale and TPay from
            ' the account. Those fields are assigned again below, so the stored invoice values
            ' win; keep this order.
            SCode.Text = DS.Tables("Stock_F").Rows(0).Item("Code").ToString()
            NCustomer = DS.Tables("Stock_F").Rows(0).Item("NCustomer").ToString()
            Customer.Text = DS.Tables("Stock_F").Rows(0).Item("Customer").ToString()
            CCode.Text = DS.Tables("Stock_F").Rows(0).Item("CCode").ToString()
            TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPay").ToString()
            TSale.Text = DS.Tables("Stock_F").Rows(0).Item("TSale").ToString()
            SMoney.Text = DS.Tables("Stock_F").Rows(0).Item("Money").ToString()
            RMoney.Text = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString()
            SolM.Text = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString()
            LRMoney.Text = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString()
            LSolM.Text = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString()
            Discount.Text = DS.Tables("Stock_F").Rows(0).Item("Discount").ToString()
            PayTime.Text = DS.Tables("Stock_F").Rows(0).Item("PayTime").ToString()
            SolH.Text = DS.Tables("Stock_F").Rows(0).Item("SolH").ToString()
            SolOther.Text = DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString()
            SolD.Text = DS.Tables("Stock_F").Rows(0).Item("SolD").ToString()
            SolPay.Text = DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString()
            SalesMan.Text = DS.Tables("Stock_F").Rows(0).Item("SalesMan").ToString()
            Note.Text = DS.Tables("Stock_F").Rows(0).Item("Note").ToString()
            SP.Checked = DS.Tables("Stock_F").Rows(0).Item("SP").ToString()
            Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString()
            Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString()
            ' Either of the two accepted stored spellings maps to the first Pay text; any other
            ' value, empty included, maps to the second.
            If DS.Tables("Stock_F").Rows(0).Item("Pay").ToString() = "صالحة" Or DS.Tables("Stock_F").Rows(0).Item("Pay").ToString() = "Valid" Then Pay.Text = "صالحة" _
            Else Pay.Text = "تالفة"
            Me.Text = "فاتورة مرتجع المبيعات / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString() & " - " & DS.Tables("Stock_F").Rows(0).Item("NumB").ToString()
        Else
            ' With no stored row, NumB and NumInv.Text go to Read_NumB_Stock_F, and the title
            ' shows NumB after it returns.
            Read_NumB_Stock_F("0", NumB, NumInv.Text)
            Me.Text = "فاتورة مرتجع المبيعات / " & Users_UserName & " - جديد - " & NumB
        End If

        DS.Clear()
        Majed()
        dano = True

        ' Totals are recomputed on every MR True load; on MR False they are recomputed only when
        ' Users_Check(24) is False.
        If MR = True Then Ref(1) : Ref(2) : SumNumbers(1, False) : SumNumbers(2, False) _
        Else If Users_Check(24) = False Then Ref(1) : Ref(2) : SumNumbers(1, False) : SumNumbers(2, False)
    End Sub
    ''' <summary>
    ''' Sets Ok to True when NumInv is unused by any invoice with CodeInv 0 or 8, or is used only by
    ''' this record (NumRec). Ok is not reset first, so an unknown DatabaseType leaves its earlier
    ''' value. A failed query sets Ok to False.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        ' Only the first matching row is compared with NumRec, so with several matches the result
        ' rests on the row the reader returns first.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where ([CodeInv] = 0 Or [CodeInv] = 8) And [NumInv] = @NumInv"
            GSQLCmd.Parameters.Clear()
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            GDR = GSQLCmd.ExecuteReader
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
            ' The reader is closed and the parameters cleared, so the shared command can be run
            ' again; NumInv_KeyDown reuses it and sets only CommandText.
            GDR.Close()
            GSQLCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.Access Then
            ' OleDb binds ? placeholders by position, not by name, so the one added parameter
            ' fills the one placeholder whatever it is called.
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where ([CodeInv] = 0 Or [CodeInv] = 8) And [NumInv] = ?"
            AccessCmd.Parameters.Clear()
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
            MySQLCmd.CommandText = "Select Number from Stock_F Where (CodeInv = 0 Or CodeInv = 8) And NumInv = @NumInv"
            MySQLCmd.Parameters.Clear()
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
