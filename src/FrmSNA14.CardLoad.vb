' Fills the form's header from one Stock_F record, writes a fixed seven-row layout into DG2 from
' the header figures, and checks an invoice number for reuse. Fill_Card resets the header, reads
' the Stock_F row whose Number equals NumRec, or calls Read_NumB_Stock_F when there is none, and
' then runs Ref and SumNumbers. Ins_To_Flex2 reads the same header controls (Total, SolOther,
' SolH, SolD, RMoney, TPay, SCode, SName), so its rows follow whatever those controls hold when it
' is called. Is_Older compares the shared NoInv, NumInv and NumRec against Stock_F and reports
' through the shared Ok flag.
#Region "Imports"
Imports SALES.MdlConnection
Imports SALES.Module1
Imports SALES.Module2
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports System.IO.File
Imports System.Drawing.Printing
#End Region

Partial Public Class FrmSNA14
    Inherits System.Windows.Forms.Form

#Region "Definitions"
#End Region

#Region "Controls"
#End Region

#Region "تسجيل حسابات المخزون "
    ''' <summary>
    ''' Rows 0 to 5 form three pairs, each carrying one amount twice: once in Item(0, r) of the
    ''' first row and once in Item(1, r) of the next row, with the other slot blanked. Rows 0/1
    ''' carry the total, rows 2/3 carry SolH and rows 4/5 carry SolD. Row 6 carries only MVAT, and
    ''' every row gets RMoney in slot 8. CH True overwrites the code and name in rows 0, 3, 5 and 6
    ''' with the user defaults; CH False fills them only when the code cell is empty, so a chosen
    ''' code is kept.
    ''' </summary>
    Private Sub Ins_To_Flex2(ByVal CH As Boolean)
        ' A failing assignment, for example to a row DG2 does not have, is skipped and the
        ' remaining cells are still written.
        On Error Resume Next
        With DG2
            ' With Users_EmpChk(99) set, SolOther is added and the sum is rounded to Users_Digits:
            ' Total "100.456", SolOther "5" and Users_Digits 2 give 105.46. Otherwise Total's text
            ' is copied as it is.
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
            .Item(4, 0).Value = "مذكرة إدخال"
            If Users_EmpChk(99) = True Then
                .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
            Else
                .Item(1, 1).Value = Total.Text
            End If
            .Item(2, 1).Value = SCode.Text
            .Item(3, 1).Value = SName.Text
            .Item(0, 1).Value = ""
            .Item(5, 1).Value = ""
            .Item(8, 1).Value = RMoney.Text
            .Item(9, 1).Value = 0
            .Item(4, 1).Value = "مذكرة إدخال"

            .Item(0, 2).Value = SolH.Text
            .Item(2, 2).Value = SCode.Text
            .Item(3, 2).Value = SName.Text
            .Item(1, 2).Value = ""
            .Item(5, 2).Value = ""
            .Item(8, 2).Value = RMoney.Text
            .Item(9, 2).Value = 0
            .Item(4, 2).Value = "حسم عن مذكرة إدخال"
            .Item(1, 3).Value = SolH.Text
            If .Item(2, 3).Value = "" Or CH = True Then
                .Item(2, 3).Value = Users_Code14
                .Item(3, 3).Value = Users_Name14
            End If
            .Item(0, 3).Value = ""
            .Item(5, 3).Value = ""
            .Item(8, 3).Value = RMoney.Text
            .Item(9, 3).Value = 0
            .Item(4, 3).Value = "حسم عن مذكرة إدخال"

            .Item(0, 4).Value = SolD.Text
            .Item(5, 4).Value = ""
            .Item(2, 4).Value = SCode.Text
            .Item(3, 4).Value = SName.Text
            ' Row 4 is the only row that gets NumInv in slot 5, replacing the blank written two
            ' lines up, and NumRec in slot 9. Every other row gets a blank in slot 5 and 0 in slot
            ' 9.
            .Item(5, 4).Value = NumInv.Text
            .Item(9, 4).Value = NumRec
            .Item(1, 4).Value = ""
            .Item(8, 4).Value = RMoney.Text
            .Item(4, 4).Value = "دفعة نقدية عن مذكرة إدخال"

            .Item(1, 5).Value = SolD.Text
            .Item(5, 5).Value = ""
            .Item(9, 5).Value = 0
            If .Item(2, 5).Value = "" Or CH = True Then
                ' A non-zero numeric TPay is used as the code itself, with the name left blank, so
                ' TPay "1201" puts 1201 in slot 2. Non-numeric text, such as the default Fill_Card
                ' writes, gives Val 0 and falls back to Users_Code1 and Users_Name1.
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
            .Item(4, 5).Value = "دفعة نقدية عن مذكرة إدخال"

            If .Item(2, 6).Value = "" Or CH = True Then
                .Item(2, 6).Value = Users_Code12
                .Item(3, 6).Value = Users_Name12
            End If
            ' The MVAT amount is written only while column 11 of DG is visible. When the column is
            ' hidden, row 6 keeps its code but both amount slots are blank.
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
            .Item(4, 6).Value = "ضريبة القيمة المضافة عن مذكرة إدخال"
        End With
    End Sub
#End Region
#Region "مقال السند"
    ''' <summary>
    ''' Resets the header to defaults, then overwrites them from the Stock_F row numbered NumRec. MR
    ''' True also resets SolM, TPay, SMoney, RMoney, SCode, SName, TSale and Customer. MR False
    ''' leaves those controls as they were whenever no stored row is found. Ref and SumNumbers run
    ''' for 1 and 2 whenever MR is True; with MR False they run only if Users_Check(24) is False.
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
        ' dano stays False from here until Majed has run, and it stays False if the read below
        ' fails.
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
        NumQ = 0
        CPay = 0
        If MR = True Then
            SolM.Text = Users_SolM1
            TPay.Text = "على الحساب"
            SMoney.Text = Users_Money1
            RMoney.Text = Users_RmzMoney1
            NumCode = 0
            SCode.Text = ""
            SName.Text = ""
            TSale.Text = Users_PurPrice
            Customer.Text = ""
        End If
        ' Err is cleared so that the check below sees only an error from Read_To_DataSet. On
        ' failure the sub returns with the defaults shown, before DS.Clear, Majed and the
        ' recalculation run.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub
        ' Stored text is assigned to non-text targets such as SP.Checked and Audit.Checked by
        ' implicit conversion. A value that fails to convert is skipped by On Error Resume Next,
        ' and that target keeps its default from above.
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            NumB = DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0).Item("CPay").ToString
            PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
            MSolM = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            NumQ = DS.Tables("Stock_F").Rows(0).Item("NumRec").ToString
            NoInv = DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString

            NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
            NumOrder.Text = DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0).Item("Date").ToString
            NumCode = DS.Tables("Stock_F").Rows(0).Item("NumCode").ToString
            SName.Text = DS.Tables("Stock_F").Rows(0).Item("Name").ToString
            SCode.Text = DS.Tables("Stock_F").Rows(0).Item("Code").ToString
            Customer.Text = DS.Tables("Stock_F").Rows(0).Item("Customer").ToString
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
            SolOther.Text = DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString
            SolD.Text = DS.Tables("Stock_F").Rows(0).Item("SolD").ToString
            SolPay.Text = DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString
            SalesMan.Text = DS.Tables("Stock_F").Rows(0).Item("SalesMan").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0).Item("Note").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0).Item("SP").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString
            Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString
            ' Both spellings accepted here map to the Arabic value used in the reset above. Any
            ' other stored value, including an empty one, maps to the second Arabic value.
            If DS.Tables("Stock_F").Rows(0).Item("Pay").ToString = "صالحة" Or DS.Tables("Stock_F").Rows(0).Item("Pay").ToString = "Valid" Then
                Pay.Text = "صالحة"
            Else
                Pay.Text = "تالفة"
            End If
            Me.Text = "مذكرة إدخال المواد / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
        Else
            ' When no row is stored, Read_NumB_Stock_F is called with NoInv, NumB and NumInv.Text.
            ' The title is then built from the current user and NumB instead of the stored
            ' UserName.
            Read_NumB_Stock_F(NoInv, NumB, NumInv.Text)
            Me.Text = "مذكرة إدخال المواد / " & Users_UserName & " - جديد - " & NumB
        End If
        DS.Clear()
        Majed()
        dano = True
        If MR = True Then
            Ref(1)
            Ref(2)
            SumNumbers(1, False)
            SumNumbers(2, False)
        Else
            If Users_Check(24) = False Then
                Ref(1)
                Ref(2)
                SumNumbers(1, False)
                SumNumbers(2, False)
            End If
        End If

    End Sub
#End Region
#Region "Check Number By NoInv , NumInv"
    ''' <summary>
    ''' Sets Ok True when no Stock_F row has this NoInv and NumInv pair, or when the first matching
    ''' row is NumRec itself, and sets it False when that row has another Number. For example,
    ''' NumRec 15 with a match numbered 12 gives False, and a match numbered 15 gives True. If
    ''' DatabaseType matches none of the branches and no error occurs, Ok keeps its earlier value.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.Parameters.Clear()
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = @NoInv And [NumInv] = @NumInv"
            ' Appending "" turns a Nothing value into an empty string, so the parameter always
            ' receives a string.
            GSQLCmd.Parameters.AddWithValue("@NoInv", NoInv & "")
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text & "")
            GDR = GSQLCmd.ExecuteReader
            ' Only the first matching row is examined; other rows that share the pair are not
            ' checked.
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
            ' OleDb binds ? placeholders by position, not by name, so the two AddWithValue calls
            ' must stay in this order.
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = ? And [NumInv] = ?"
            AccessCmd.Parameters.AddWithValue("@NoInv", NoInv & "")
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text & "")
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
            MySQLCmd.Parameters.AddWithValue("@NoInv", NoInv & "")
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text & "")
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
        ' A failed query cannot confirm the number is free.
        If Err.Number <> 0 Then Ok = False
    End Sub
#End Region

End Class
