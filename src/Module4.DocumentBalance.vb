' Keeps document records in ACC_K and currency-rate rows in Stock_D in step with posted
' transactions. Add_Doc_Balance and Remove_Doc_Balance mirror each other: each builds a SET clause
' in the shared gStr1 according to the operation kind, updates the ACC_K row whose Number is NumK,
' then re-reads that row into the shared DS and recomputes its status columns SPay and SPayE from
' the stored values. Add_Money_To_Stock_D inserts a Stock_D rate row for an invoice whose currency
' differs from BMoney when none exists yet. On Error Resume Next is used throughout, so a failing
' statement is skipped and execution continues with the next one.
Partial Module Module4

    Sub Add_Doc_Balance(NoInv As String, SDate As Date, SolM As Double, NumK As Integer, Amount As Double, NumRec As Integer, Code3 As String, Name3 As String, NumCode3 As Integer)
        On Error Resume Next
        gStr1 = ""
        ' Operation names are matched in both Arabic and English; any other value leaves only the
        ' Code3, Name3 and NumCode3 assignment appended below.
        Select Case NoInv
            Case "تسديد", "مصالحة", "Payment", "Conciliation"
                ' The amount is converted with the rates before it is added to SolPay. With
                ' Users_Check(33) set, Amount is scaled by SolM/[SolM], otherwise by [SolM]/SolM.
                ' For example, Amount 100, SolM 1.5 and a stored [SolM] of 3 add 50 in the first
                ' mode and 200 in the second, rounded to Users_Digits places.
                If Users_Check(33) = True Then
                    gStr1 = "[PDate] = '" & Format(SDate, S_Date) & "', [NumRec2] = " & NumRec & ", [SolPay] = Round([SolPay] + (" & Amount & " * (" & SolM & " / [SolM])), " & Users_Digits & "), "
                Else
                    gStr1 = "[PDate] = '" & Format(SDate, S_Date) & "', [NumRec2] = " & NumRec & ", [SolPay] = Round([SolPay] + (" & Amount & " * ([SolM] / " & SolM & ")), " & Users_Digits & "), "
                End If
            Case "تظهير", "Endorsement"
                gStr1 = "[EnDate] = '" & Format(SDate, S_Date) & "', [NumRec4] = " & NumRec & ", "
            Case "إعادة من التظهير", "Re-Endorsement"
                gStr1 = "[EmDate] = '" & Format(SDate, S_Date) & "', [NumRec5] = " & NumRec & ", "
            Case "مرتجع", "Returned"
                gStr1 = "[RDate] = '" & Format(SDate, S_Date) & "', [NumRec3] = " & NumRec & ", "
        End Select
        ' This is appended for every operation kind, and quotes are doubled so names containing
        ' apostrophes still form a valid SQL string literal.
        gStr1 = gStr1 & "[Code3] = '" & Replace(Code3, "'", "''") & "', [Name3] = '" & Replace(Name3, "'", "''") & "', [NumCode3] = " & NumCode3
        Data_UpDate("ACC_K", gStr1, " Where [Number] = " & NumK)
        ' The row is read back after the update so the status is derived from the new SolPay, not
        ' from the value before this call.
        Read_To_DataSet("SELECT * FROM [ACC_K] Where [Number] = " & NumK, "ACC_K", DS)
        If DS.Tables("ACC_K").Rows.Count > 0 Then
            ' Branch order decides the status. A zero balance on an endorsed, not re-endorsed
            ' document is Endorsement. Any other zero balance is UnPaid and also clears PDate and
            ' NumRec2. A nonzero balance with Code1 equal to Code3 is Returned. Otherwise SolPay
            ' equal to Amount is Paid, and anything else is Partly.
            If Val(DS.Tables("ACC_K").Rows(0)("SolPay").ToString) = 0 And DS.Tables("ACC_K").Rows(0)("EnDate").ToString <> "" And DS.Tables("ACC_K").Rows(0)("EmDate").ToString = "" Then
                gStr1 = "[SPay] = 'مظهر', [SPayE] = '_Endorsement'"
            Else
                If Val(DS.Tables("ACC_K").Rows(0)("SolPay").ToString) = 0 Then
                    gStr1 = "[SPay] = 'غير مسدد', [SPayE] = 'UnPaid', [PDate] = '', [NumRec2] = 0"
                Else
                    If DS.Tables("ACC_K").Rows(0)("Code1").ToString = DS.Tables("ACC_K").Rows(0)("Code3").ToString Then
                        gStr1 = "[SPay] = 'مرتجع', [SPayE] = 'Returned'"
                    Else
                        If Val(DS.Tables("ACC_K").Rows(0)("SolPay").ToString) = Val(DS.Tables("ACC_K").Rows(0)("Amount").ToString) Then
                            gStr1 = "[SPay] = 'مسدد', [SPayE] = 'Paid'"
                        Else
                            gStr1 = "[SPay] = 'جزئي', [SPayE] = 'Partly'"
                        End If
                    End If
                End If
            End If
            Data_UpDate("ACC_K", gStr1, " Where [Number] = " & NumK)
        End If
        ' Empties the shared DataSet so the next reader of DS starts without these rows.
        DS.Clear()
    End Sub

    ''' <summary>
    ''' Reverses Add_Doc_Balance for the same operation kind. It empties the date and receipt fields
    ''' that method set, subtracts the converted amount from SolPay and blanks Code3, Name3 and
    ''' NumCode3. The subtraction cancels the earlier addition only when SolM and Users_Check(33)
    ''' match the values used then.
    ''' </summary>
    Sub Remove_Doc_Balance(NoInv As String, SolM As Double, NumK As Integer, Amount As Double)
        On Error Resume Next
        gStr1 = ""
        Select Case NoInv
            Case "تسديد", "مصالحة", "Payment", "Conciliation"
                If Users_Check(33) = True Then
                    gStr1 = "[PDate] = '', [NumRec2] = 0, [SolPay] = Round([SolPay] - (" & Amount & " * (" & SolM & " / [SolM])), " & Users_Digits & "), "
                Else
                    gStr1 = "[PDate] = '', [NumRec2] = 0, [SolPay] = Round([SolPay] - (" & Amount & " * ([SolM] / " & SolM & ")), " & Users_Digits & "), "
                End If
            Case "تظهير", "Endorsement"
                gStr1 = "[EnDate] = '', [NumRec4] = 0, "
            Case "إعادة من التظهير", "Re-Endorsement"
                gStr1 = "[EmDate] = '', [NumRec5] = 0, "
            Case "مرتجع", "Returned"
                gStr1 = "[RDate] = '', [NumRec3] = 0, "
        End Select
        gStr1 = gStr1 & "[Code3] = '', [Name3] = '', [NumCode3] = 0"
        Data_UpDate("ACC_K", gStr1, " Where [Number] = " & NumK)
        ' Applies the same status derivation as Add_Doc_Balance to the row after the reversal.
        ' Code3 is now empty, so the Returned branch is taken only when Code1 also reads as empty.
        Read_To_DataSet("SELECT * FROM [ACC_K] Where [Number] = " & NumK, "ACC_K", DS)
        If DS.Tables("ACC_K").Rows.Count > 0 Then
            If Val(DS.Tables("ACC_K").Rows(0)("SolPay").ToString) = 0 And DS.Tables("ACC_K").Rows(0)("EnDate").ToString <> "" And DS.Tables("ACC_K").Rows(0)("EmDate").ToString = "" Then
                gStr1 = "[SPay] = 'مظهر', [SPayE] = '_Endorsement'"
            Else
                If Val(DS.Tables("ACC_K").Rows(0)("SolPay").ToString) = 0 Then
                    gStr1 = "[SPay] = 'غير مسدد', [SPayE] = 'UnPaid', [PDate] = '', [NumRec2] = 0"
                Else
                    If DS.Tables("ACC_K").Rows(0)("Code1").ToString = DS.Tables("ACC_K").Rows(0)("Code3").ToString Then
                        gStr1 = "[SPay] = 'مرتجع', [SPayE] = 'Returned'"
                    Else
                        If Val(DS.Tables("ACC_K").Rows(0)("SolPay").ToString) = Val(DS.Tables("ACC_K").Rows(0)("Amount").ToString) Then
                            gStr1 = "[SPay] = 'مسدد', [SPayE] = 'Paid'"
                        Else
                            gStr1 = "[SPay] = 'جزئي', [SPayE] = 'Partly'"
                        End If
                    End If
                End If
            End If
            Data_UpDate("ACC_K", gStr1, " Where [Number] = " & NumK)
        End If
        DS.Clear()
    End Sub

    ''' <summary>
    ''' This runs only when SMoney differs from BMoney. Ok picks the layout: True keys the invoice
    ''' by [NumInv] with an empty CodeB, and False keys it by [UPrice] with an empty CodeA. The
    ''' insert below puts NumInv in the matching column and 0 in the other.
    ''' </summary>
    Sub Add_Money_To_Stock_D(SMoney As String, SDate As Date, NumInv As Integer, BMoney As String, Ok As Boolean)
        On Error Resume Next
        If SMoney <> BMoney Then
            Dim SolM As Double
            If Ok = True Then
                Read_To_DataSet("SELECT * FROM [Stock_D] Where [NumInv] = " & NumInv & " And [Money] = '" & Replace(BMoney, "'", "''") & "' And [CodeB] = ''", "Stock_D", DS)
            Else
                Read_To_DataSet("SELECT * FROM [Stock_D] Where [UPrice] = " & NumInv & " And [Money] = '" & Replace(BMoney, "'", "''") & "' And [CodeA] = ''", "Stock_D", DS)
            End If
            ' An existing row for this invoice and currency is left untouched, so repeated calls
            ' add at most one such row.
            If DS.Tables("Stock_D").Rows.Count = 0 Then
                SolM = 1
                Read_To_DataSet("SELECT * FROM [ACC_Y] Where [Money] = '" & Replace(BMoney, "'", "''") & "'", "ACC_Y", DS)
                ' The rate SolM and the Type value RMoney both come from the ACC_Y row for BMoney;
                ' when there is no such row, nothing is inserted.
                If DS.Tables("ACC_Y").Rows.Count > 0 Then
                    SolM = CDbl(DS.Tables("ACC_Y").Rows(0)("SolM").ToString)
                    If Ok = True Then
                        Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumInv & ", '', '', '" & Format(SDate, S_Date) & "', 0, '" & Replace(BMoney, "'", "''") & "', " & SolM & ", '" & Replace(DS.Tables("ACC_Y").Rows(0)("RMoney").ToString, "'", "''") & "'")
                    Else
                        Data_Insert("Stock_D", "[UPrice], [CodeA], [CodeB], [Date], [NumInv], [Money], [SolM], [Type]", NumInv & ", '', '', '" & Format(SDate, S_Date) & "', 0, '" & Replace(BMoney, "'", "''") & "', " & SolM & ", '" & Replace(DS.Tables("ACC_Y").Rows(0)("RMoney").ToString, "'", "''") & "'")
                    End If
                End If
                DS.Tables("ACC_Y").Clear()
            End If
            DS.Tables("Stock_D").Clear()
        End If
    End Sub

End Module
