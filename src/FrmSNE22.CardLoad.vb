' Resets the point-of-sale form to a blank sale, then fills it from the Stock_F row whose Number
' equals NumRec. When no such row exists, it gets a new NumB and pay time and titles the form as
' new. dano stays False throughout the load, so the change handlers in the other part of the class
' skip their recalculations until the totals are rebuilt at the end. Is_Older sets the shared Ok
' flag to say whether the invoice number in NumInv is unused, or is used only by record NumRec. It
' runs the same query against whichever of SQL Server, Access or MySQL DatabaseType selects. Both
' methods run under On Error Resume Next, so a failing statement is skipped and leaves its target
' unchanged.
Partial Public Class FrmSNE22
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' MR chooses whether the currency, price list, store and customer fields are also reset from
    ''' the user's defaults. With MR False they keep what the previous sale left, unless a stored
    ''' record overwrites them below.
    ''' </summary>
    Private Sub Fill_Card(MR As Boolean)
        On Error Resume Next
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
        ' tTPay is also set from a loaded record's TPayE further down, so a new card opened after
        ' viewing a record starts with that record's pay type.
        TPay.Text = tTPay
        Pay = "Valid"
        SolD = 0
        SolPay = 0
        PCash = 0
        PCredit = 0
        PDebit = 0
        ' Sales made before 06:00 are dated the previous day. At 03:00 on the 10th SDate becomes
        ' the 9th, while at 06:00 it stays the 10th.
        If Now.Hour > 5 Then
        Else
            SDate.Value = DateAdd("D", -1, Now.Date)
        End If

        If MR Then
            SolM.Text = Users_SolM1
            PayE = "Cash"
            NumCode = 0
            TSale.Text = Users_SalePriceE
            SCode = Users_Code3
            SName.Text = Users_Name3
            NCustomer = 0
            CCode = ""
            Customer.Text = ""
            SMoney.Text = Users_Money1
            RMoney.Text = Users_RmzMoney1
        End If

        ' Err is cleared so the check after the read sees only a failure of the read itself, not
        ' one suppressed earlier in the resets.
        Err.Clear()
        ' When no row has this Number, as happens for a new sale started with NumRec 0 by CmdNew,
        ' the Else branch below runs.
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            ' Each column is read as text and converted implicitly to the target's type. A
            ' conversion that fails is skipped and leaves that field at its reset value.
            NumB = DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0).Item("CPay").ToString
            NumQ = DS.Tables("Stock_F").Rows(0).Item("NumRec").ToString
            NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
            PayTime.Text = DS.Tables("Stock_F").Rows(0).Item("PayTime").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0).Item("Date").ToString
            NumCode = DS.Tables("Stock_F").Rows(0).Item("NumCode").ToString
            SName.Text = DS.Tables("Stock_F").Rows(0).Item("Name").ToString
            SCode = DS.Tables("Stock_F").Rows(0).Item("Code").ToString
            NCustomer = DS.Tables("Stock_F").Rows(0).Item("NCustomer").ToString
            Customer.Text = DS.Tables("Stock_F").Rows(0).Item("Customer").ToString
            CCode = DS.Tables("Stock_F").Rows(0).Item("CCode").ToString
            TSale.Text = DS.Tables("Stock_F").Rows(0).Item("TSaleE").ToString
            SMoney.Text = DS.Tables("Stock_F").Rows(0).Item("Money").ToString
            RMoney.Text = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString
            SolM.Text = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            ' LRMoney and LSolM receive the same stored values as RMoney and SolM, so the paired
            ' lists agree with the record.
            LRMoney.Text = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString
            LSolM.Text = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            Discount = DS.Tables("Stock_F").Rows(0).Item("Discount").ToString
            SolOther.Text = DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString
            MVAT.Text = DS.Tables("Stock_F").Rows(0).Item("MVAT").ToString
            SolH.Text = DS.Tables("Stock_F").Rows(0).Item("SolH").ToString
            SalesMan.Text = DS.Tables("Stock_F").Rows(0).Item("SalesMan").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0).Item("Note").ToString
            Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString
            tTPay = DS.Tables("Stock_F").Rows(0).Item("TPayE").ToString
            tNoInv = DS.Tables("Stock_F").Rows(0).Item("NoInvE").ToString
            PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
            Pay = DS.Tables("Stock_F").Rows(0).Item("Pay").ToString
            SolD = DS.Tables("Stock_F").Rows(0).Item("SolD").ToString
            SolPay = DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString
            Payment = DS.Tables("Stock_F").Rows(0).Item("Payment").ToString
            ' The title shows the user, NumB, LastDate as dd/MM/yyyy and NumOrder. If LastDate
            ' cannot be converted, the title keeps its previous text.
            Me.Text = "Point of Sale Cash / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0).Item("NumB").ToString & " - Last Update : " & Format(CDate(DS.Tables("Stock_F").Rows(0).Item("LastDate").ToString), "dd/MM/yyyy") & " - " & DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString
            TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPay").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString
        Else
            ' NumB and PayTime are produced by these helpers for a new record, and the title line
            ' below shows NumB as it comes back.
            Read_NumB_Stock_F("8", NumB, "")
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            Me.Text = "Point of Sale Cash / " & Users_UserName & " - New" & " - " & NumB
        End If

        ' DS is shared by the whole form, so its tables are emptied before any later
        ' Read_To_DataSet call reuses it.
        DS.Clear()

        Garsarex()

        ' dano stays False from the start of the reload until Garsarex has run.
        dano = True
        ' PCredit is the unpaid part of SolPay. SolPay 150 with Payment 100 gives PCash 100 and
        ' PCredit 50. A new card gives 0 and 0.
        PCash = Payment
        PCredit = Math.Round(SolPay - PCash, Users_Digits)
        ' CmdNew passes Not Users_Check(24). With flag 24 set, MR is False and the Else test also
        ' fails, so no Ref or SumNumbers recalculation happens.
        If MR Then
            Ref(1)
            Ref(2)
            SumNumbers(1, False)
            SumNumbers(2, False)
        Else
            If Not Users_Check(24) Then
                Ref(1)
                Ref(2)
                SumNumbers(1, False)
                SumNumbers(2, False)
            End If
        End If

        Dim i As Integer
        ' RowCount is evaluated once, and removing row 0 that many times empties OldDG.
        For i = 0 To OldDG.RowCount - 1
            OldDG.Rows.RemoveAt(0)
        Next i
        CmdAddOrder.BackColor = Color.White
        BBarCode.Focus()

        Open_Pole()
    End Sub

    ''' <summary>
    ''' Ok ends True only if no candidate row has this NumInv, or every returned row has Number
    ''' equal to NumRec. With TPay "Shift 4" the candidates are rows with the fixed NoInv text;
    ''' otherwise they are rows with CodeInv 0 or 8.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.Parameters.Clear()
            If TPay.Text = "Shift 4" Then
                GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'إخراج' And [NumInv] = @NumInv"
            Else
                GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where ([CodeInv] = 0 Or [CodeInv] = 8) And [NumInv] = @NumInv"
            End If
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)

            GDR = GSQLCmd.ExecuteReader
            ' HasRows reports whether the query matched anything, independent of this first Read,
            ' which positions the reader on the first row.
            GDR.Read()
            Ok = False
            If GDR.HasRows = False Then
                Ok = Not GDR.HasRows
            Else
                ' Every returned row is compared with NumRec. Only a match with the record
                ' being edited counts as free.
                If GDR("Number") = NumRec Then
                    Ok = (GDR("Number") = NumRec)
                ElseIf GDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            ' Rows 12 and 12 with NumRec 12 leave Ok True. Rows 12 and 30, or a single row 30,
            ' leave it False.
            Do While Ok AndAlso GDR.Read()
                If GDR("Number") <> NumRec Then Ok = False
            Loop
            GDR.Close()
            GSQLCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.Access Then
            ' Same test as the SQL Server branch, through AccessCmd and AccessDR.
            AccessCmd.Parameters.Clear()
            If TPay.Text = "Shift 4" Then
                AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'إخراج' And [NumInv] = @NumInv"
            Else
                AccessCmd.CommandText = "Select [Number] from [Stock_F] Where ([CodeInv] = 0 Or [CodeInv] = 8) And [NumInv] = @NumInv"
            End If
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            Ok = False
            If AccessDR.HasRows = False Then
                Ok = Not AccessDR.HasRows
            Else
                If AccessDR("Number") = NumRec Then
                    Ok = (AccessDR("Number") = NumRec)
                ElseIf AccessDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            Do While Ok AndAlso AccessDR.Read()
                If AccessDR("Number") <> NumRec Then Ok = False
            Loop
            AccessDR.Close()
            AccessCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.MySQL Then
            ' Same test again through MySQLCmd and MyDR, with the column names unbracketed.
            MySQLCmd.Parameters.Clear()
            If TPay.Text = "Shift 4" Then
                MySQLCmd.CommandText = "Select Number from Stock_F Where NoInv = 'إخراج' And NumInv = @NumInv"
            Else
                MySQLCmd.CommandText = "Select Number from Stock_F Where (CodeInv = 0 Or CodeInv = 8) And NumInv = @NumInv"
            End If
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            Ok = False
            If MyDR.HasRows = False Then
                Ok = Not MyDR.HasRows
            Else
                If MyDR("Number") = NumRec Then
                    Ok = (MyDR("Number") = NumRec)
                ElseIf MyDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            Do While Ok AndAlso MyDR.Read()
                If MyDR("Number") <> NumRec Then Ok = False
            Loop
            MyDR.Close()
            MySQLCmd.Parameters.Clear()
        End If
        ' Any suppressed error in the chosen branch forces Ok to False, so a failed query never
        ' reports the number as free.
        If Err.Number <> 0 Then Ok = False
    End Sub

End Class
