' Loads a point-of-sale invoice card for record NumRec into the form, and checks whether an
' invoice number is already in use. Fill_Card first resets the fields and counters to defaults,
' then reads the Stock_F row whose Number is NumRec. When that row exists its columns overwrite
' the defaults; otherwise helpers supply a new NumB and pay time. The dano flag stays False while
' the fields are filled, so change handlers in the class that test it skip their recalculation; it
' turns True only after Majed runs. Is_Older runs the same lookup against whichever of three
' database engines DatabaseType selects and reports the result through Ok.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Partial Public Class FrmSNA22
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' MR True also resets SolM, PayE, TSale, SCode/SName, the customer fields and SMoney/RMoney
    ''' from the Users_ defaults, and always reruns Ref and SumNumbers. MR False keeps those fields
    ''' as they were and reruns them only when Users_Check(24) is False. Load passes True; CmdNew
    ''' passes Not Users_Check(24).
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        ' A failing statement is skipped and the rest still run, so a bad column value leaves the
        ' earlier default in place. Only the Stock_F read is checked explicitly.
        On Error Resume Next
        ' Audit starts as the inverse of Users_EmpChk(95); a loaded record replaces it near the
        ' end of the row copy.
        Audit.Checked = Not Users_EmpChk(95)
        dano = False

        SDate.Value = Now.Date

        SalesMan.Text = Users_UserName
        NumQ = 0

        Send = False
        NumB = 0

        NumInv.Text = ""
        Note.Text = ""
        Discount = 0
        SolH.Text = 0
        SolOther.Text = 0
        MVAT.Text = 0

        CPay = 0
        Payment = 0
        CheckBox1.Checked = False
        ' tTPay still holds the TPay of the last loaded record, so a new card inherits that pay
        ' type.
        TPay.Text = tTPay
        Pay = "صالحة"
        SolD = 0
        SolPay = 0
        PCash = 0
        PCredit = 0
        PDebit = 0

        ' Up to 05:59 the default date is the previous day; for example, 02:30 gives yesterday's
        ' date. A loaded record overrides SDate anyway.
        If Now.Hour <= 5 Then SDate.Value = DateAdd("D", -1, Now.Date)

        If MR Then
            SolM.Text = Users_SolM1
            PayE = "Cash"
            NumCode = 0
            TSale.Text = Users_SalePrice
            SCode = Users_Code3
            SName.Text = Users_Name3
            NCustomer = 0
            CCode = ""
            Customer.Text = ""
            SMoney.Text = Users_Money1
            RMoney.Text = Users_RmzMoney1
        End If

        ' Err is cleared so the check below reflects only the Stock_F read. If the read fails, the
        ' sub exits with the defaults shown and dano still False, so the change handlers stay
        ' inactive.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub

        ' Only row 0 is used. Each column is read as text and converted on assignment where the
        ' target is not a string; a failed conversion leaves the prior value.
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            NumB = DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0).Item("CPay").ToString
            NumQ = DS.Tables("Stock_F").Rows(0).Item("NumRec").ToString
            NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
            PayTime.Text = DS.Tables("Stock_F").Rows(0).Item("PayTime").ToString
            SDate.Value = CDate(DS.Tables("Stock_F").Rows(0).Item("Date").ToString)
            NumCode = DS.Tables("Stock_F").Rows(0).Item("NumCode").ToString
            SName.Text = DS.Tables("Stock_F").Rows(0).Item("Name").ToString
            SCode = DS.Tables("Stock_F").Rows(0).Item("Code").ToString
            NCustomer = DS.Tables("Stock_F").Rows(0).Item("NCustomer").ToString
            Customer.Text = DS.Tables("Stock_F").Rows(0).Item("Customer").ToString
            CCode = DS.Tables("Stock_F").Rows(0).Item("CCode").ToString
            TSale.Text = DS.Tables("Stock_F").Rows(0).Item("TSale").ToString
            ' SMoney is set before SolM and RMoney, so any values its change handler copies from
            ' the lists are then overwritten by the stored ones.
            SMoney.Text = DS.Tables("Stock_F").Rows(0).Item("Money").ToString
            RMoney.Text = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString
            SolM.Text = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            ' LRMoney and LSolM get the same stored values as RMoney and SolM.
            LRMoney.Text = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString
            LSolM.Text = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            Discount = DS.Tables("Stock_F").Rows(0).Item("Discount").ToString
            SolOther.Text = DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString
            MVAT.Text = DS.Tables("Stock_F").Rows(0).Item("MVAT").ToString
            SolH.Text = DS.Tables("Stock_F").Rows(0).Item("SolH").ToString
            SalesMan.Text = DS.Tables("Stock_F").Rows(0).Item("SalesMan").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0).Item("Note").ToString
            Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString
            tTPay = DS.Tables("Stock_F").Rows(0).Item("TPay").ToString
            tNoInv = DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString
            PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
            Pay = DS.Tables("Stock_F").Rows(0).Item("Pay").ToString
            SolD = DS.Tables("Stock_F").Rows(0).Item("SolD").ToString
            SolPay = DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString
            Payment = DS.Tables("Stock_F").Rows(0).Item("Payment").ToString

            ' The title joins UserName, NumB, LastDate in dd/MM/yyyy form, and NumOrder.
            Me.Text = "فاتورة نقاط البيع / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & _
                       DS.Tables("Stock_F").Rows(0).Item("NumB").ToString & " - آخر تحديث : " & _
                       Format(CDate(DS.Tables("Stock_F").Rows(0).Item("LastDate").ToString), "dd/MM/yyyy") & " - " & _
                       DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString

            TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPay").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString
        Else
            ' No stored row: the NumB and PayTime set up here are what the title and the card show
            ' for the new invoice.
            Read_NumB_Stock_F("8", NumB, "")
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            Me.Text = "فاتورة نقاط البيع / " & Users_UserName & " - جديد - " & NumB
        End If

        ' DS is cleared so the next Read_To_DataSet into it starts from empty tables.
        DS.Clear()
        Majed()
        dano = True
        ' For example, SolPay 150 and Payment 100 give PCash 100 and PCredit 50. A new card gives
        ' 0 and 0.
        PCash = Payment
        PCredit = Math.Round(SolPay - PCash, Users_Digits)

        If MR Then
            Ref(1)
            Ref(2)
            SumNumbers(1)
            SumNumbers(2)
        Else
            If Not Users_Check(24) Then
                Ref(1)
                Ref(2)
                SumNumbers(1)
                SumNumbers(2)
            End If
        End If

        ' The loop runs RowCount times and removes row 0 each time, so OldDG ends empty without
        ' the index shifts that removing by i would cause.
        For i = 0 To OldDG.RowCount - 1
            OldDG.Rows.RemoveAt(0)
        Next

        CmdAddOrder.BackColor = Color.White
        BBarCode.Focus()

        Open_Pole()
    End Sub

    ''' <summary>
    ''' Sets Ok True when NumInv is free or belongs only to record NumRec; Ok is set False before the
    ''' check, so if a statement fails the number is treated as taken.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        ' The three branches share the same logic. Access uses positional ? placeholders, so there
        ' the parameter is matched by order and not by the name passed to AddWithValue.
        If DatabaseType = DBType.SqlServer Then

            ' When TPay.Text equals that fixed text, only rows with the fixed NoInv text are
            ' searched; otherwise only rows with CodeInv 0 or 8 are searched.
            If TPay.Text = "وردية 4" Then

                GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'إخراج' And [NumInv] = @NumInv"
            Else
                GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where ([CodeInv] = 0 Or [CodeInv] = 8) And [NumInv] = @NumInv"
            End If

            GSQLCmd.Parameters.Clear()
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            GDR = GSQLCmd.ExecuteReader
            ' The first Read positions the reader on the first row so its Number can be compared
            ' before the loop walks the rest.
            GDR.Read()
            Ok = False

            ' For example, with NumRec 12: no rows gives True; rows {12} gives True; rows {12, 15}
            ' gives True here, then the loop reaches 15 and sets False.
            If GDR.HasRows = False Then
                Ok = Not GDR.HasRows
            Else
                ' Every returned row is compared with NumRec.
                If GDR.Item("Number") = NumRec Then
                    Ok = (GDR.Item("Number") = NumRec)
                ElseIf GDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If

            ' The loop stops at the first row owned by another record.
            Do While Ok AndAlso GDR.Read()
                If GDR.Item("Number") <> NumRec Then Ok = False
            Loop
            ' The reader is closed and the parameters cleared so the shared command is ready for
            ' its next use.
            GDR.Close()
            GSQLCmd.Parameters.Clear()

        ElseIf DatabaseType = DBType.Access Then

            If TPay.Text = "وردية 4" Then
                AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'إخراج' And [NumInv] = ?"
            Else
                AccessCmd.CommandText = "Select [Number] from [Stock_F] Where ([CodeInv] = 0 Or [CodeInv] = 8) And [NumInv] = ?"
            End If

            AccessCmd.Parameters.Clear()
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            Ok = False

            If AccessDR.HasRows = False Then
                Ok = Not AccessDR.HasRows
            Else
                If AccessDR.Item("Number") = NumRec Then
                    Ok = (AccessDR.Item("Number") = NumRec)
                ElseIf AccessDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If

            Do While Ok AndAlso AccessDR.Read()
                If AccessDR.Item("Number") <> NumRec Then Ok = False
            Loop
            AccessDR.Close()
            AccessCmd.Parameters.Clear()

        ElseIf DatabaseType = DBType.MySQL Then

            If TPay.Text = "وردية 4" Then
                MySQLCmd.CommandText = "Select Number from Stock_F Where NoInv = 'إخراج' And NumInv = @NumInv"
            Else
                MySQLCmd.CommandText = "Select Number from Stock_F Where (CodeInv = 0 Or CodeInv = 8) And NumInv = @NumInv"
            End If

            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            Ok = False

            If MyDR.HasRows = False Then
                Ok = Not MyDR.HasRows
            Else
                If MyDR.Item("Number") = NumRec Then
                    Ok = (MyDR.Item("Number") = NumRec)
                ElseIf MyDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If

            Do While Ok AndAlso MyDR.Read()
                If MyDR.Item("Number") <> NumRec Then Ok = False
            Loop
            MyDR.Close()
            MySQLCmd.Parameters.Clear()
        End If
        ' If DatabaseType matches none of the three values, no branch runs and Ok keeps whatever
        ' value it had before the call.
        If Err.Number <> 0 Then Ok = False
    End Sub

End Class
