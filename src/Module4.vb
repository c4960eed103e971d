' Posts money amounts to a chain of accounts and to the paid or settled totals of documents,
' working through the module's shared DataSet. Make_HR converts an amount into each account's
' currency and adds it to the debit or credit side of the account and of each parent reached
' through CodeR. It then rewrites each account's remaining balance, its side and a Bak value.
' Ins_To_Pay picks a document table from SType, finds the document by number and moves its SolPay
' or SolD by the amount converted to the document's rate. For SType 2 it then sets the payment
' status from the new SolPay. Both routines clear DS after use and on error.
Imports system.Math
Imports System.Drawing.Printing
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine

Partial Module Module4
    ''' <summary>
    ''' Refers to the same DataSet object as Stock_DS, so tables loaded and cleared here are the
    ''' ones held there too.
    ''' </summary>
    Dim DS As DataSet = Stock_DS

    ''' <summary>
    ''' Soler is the amount in currency Money at rate SolM, and Cod True posts it as debit, False as
    ''' credit. The result is the Bak value written to the starting account SCode, or 0 when a code
    ''' in the chain has no row.
    ''' </summary>
    Function Make_HR(ByVal Soler As Double, ByVal SolM As Double, ByVal Money As String, ByVal Cod As Boolean, ByVal SCode As String, ByVal NumRec As Integer, ByVal SDate As Date) As Double
        ' An error stops the walk and is passed to the caller. Accounts already posted keep their
        ' updates.
        On Error GoTo Make_HR_Error

        Dim NewSol, MyDebit, MyCredit, MyRased, Solf As Double
        Dim SRased, SRasedE, MyCode As String
        'البحث عن رقم الحساب الفرعي
        MyCode = SCode
        ' The walk starts at SCode, and each pass moves to the account's CodeR, ending when CodeR
        ' is empty.
        While MyCode <> ""
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(MyCode, "'", "''") & "'", "ACC_A", DS)
            ' Resetting MSolM to SolM at each level means that when no Stock_D rate row is found,
            ' the conversion below gives back Soler unchanged (100 * 2 / 2 = 100).
            MSolM = SolM
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                ' Sol, Daen and Maden are read as text and turned into Double by implicit
                ' conversion, so an empty field fails here and goes to the error handler.
                Solf = DS.Tables("ACC_A").Rows(0).Item("Sol").ToString
                '------------------------------------------
                'For HR
                MyCredit = DS.Tables("ACC_A").Rows(0).Item("Daen").ToString
                MyDebit = DS.Tables("ACC_A").Rows(0).Item("Maden").ToString
                'العمله مختلفه
                If DS.Tables("ACC_A").Rows(0).Item("Money").ToString <> Money Then

                    ' The account's currency differs from Money, so Add_Money_To_Stock_D is called
                    ' with both currencies, SDate and NumRec. The rate row is then read back by
                    ' empty CodeA, the account's currency and UPrice equal to NumRec.
                    Add_Money_To_Stock_D(Money, SDate, NumRec, DS.Tables("ACC_A").Rows(0).Item("Money").ToString, False)
                    Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeA] = '' And [Money] = '" & Replace(DS.Tables("ACC_A").Rows(0).Item("Money").ToString, "'", "''") & "' And [UPrice] = " & NumRec, "Stock_D", DS)
                    If DS.Tables("Stock_D").Rows.Count > 0 Then
                        MSolM = DS.Tables("Stock_D").Rows(0).Item("SolM").ToString
                    End If
                    ' With Soler 100, SolM 1 and account rate MSolM 4, Users_Check(33) True gives
                    ' 100 * 1 / 4 = 25, and False gives 100 / 1 * 4 = 400.
                    If Users_Check(33) = True Then 'Multi
                        'New_Sol Of Detail
                        NewSol = Round(Soler * SolM / MSolM, Users_Digits)
                    Else 'Div
                        'New_Sol Of Detail
                        NewSol = Round(Soler / SolM * MSolM, Users_Digits)
                    End If
                Else
                    'New_Sol Of Detail
                    NewSol = Round(Soler, Users_Digits)
                End If

                ' The converted amount is added to the stored debit total when Cod is True,
                ' otherwise to the stored credit total.
                If Cod = True Then
                    ' Every sum is rounded to Users_Digits places with Math.Round's default mode,
                    ' which sends halves to the even digit (2.5 at 0 places becomes 2).
                    MyDebit = Round(MyDebit + NewSol, Users_Digits)
                Else
                    MyCredit = Round(MyCredit + NewSol, Users_Digits)
                End If
                'Remain
                'Debit or Credit
                If MyDebit > MyCredit Then
                    ' The remainder is the gap between the totals, with its side: debit 500 and
                    ' credit 200 give 300 Debit, and equal totals give 0 with empty side texts.
                    MyRased = Round(MyDebit - MyCredit, Users_Digits)
                    SRased = "مدين"
                    SRasedE = "Debit"
                ElseIf MyDebit < MyCredit Then
                    MyRased = Round(MyCredit - MyDebit, Users_Digits)
                    SRased = "دائن"
                    SRasedE = "Credit"
                Else
                    MyRased = 0
                    SRased = ""
                    SRasedE = ""
                End If
                '------------------------------------------


                If MyDebit > MyCredit And Solf > 0 Then '------------------------------------------------------> نفس الرصيد (+)
                    ' Bak depends on the sign of the earlier Sol and the new side. With Sol 1000
                    ' and a 300 debit remainder this branch gives 1000 - 300 = 700, while a 300
                    ' credit remainder gives the next branch's 1000 + 300 = 1300.
                    NewSol = Round(Abs(Solf) - MyRased, Users_Digits)

                ElseIf MyDebit < MyCredit And Solf > 0 Then '------------------------------------------------> تغير الرصيد (+)
                    NewSol = Round(Solf + MyRased, Users_Digits)

                ElseIf MyDebit > MyCredit And Solf < 0 Then '------------------------------------------------> تغير الرصيد (-)
                    ' With a negative Sol of -1000, a 300 debit remainder gives -1000 + 300 =
                    ' -700, while a 300 credit remainder gives the next branch's 1000 - 300 = 700.
                    NewSol = Round(Solf + MyRased, Users_Digits)

                ElseIf MyDebit < MyCredit And Solf < 0 Then '------------------------------------------------> نفس الرصيد (-)
                    NewSol = Round(Abs(Solf) - MyRased, Users_Digits)

                Else '----------------------------------------------------------------------------------------> عملية جديدة
                    ' Reached when debit equals credit or Sol is 0. A zero remainder keeps the
                    ' size of Sol, and a nonzero remainder with Sol 0 gives 0.
                    If MyRased = 0 Then
                        NewSol = Round(Abs(Solf), Users_Digits)
                    Else
                        NewSol = 0
                    End If

                End If
                ' Only this level's row is rewritten, with both totals, the remainder, the side
                ' text in both languages and Bak, before the walk moves up.
                Data_UpDate("ACC_A", "[Bak] = " & NewSol & ", [Maden] = " & MyDebit & ", [Daen] = " & MyCredit & ", [Rased] = " & MyRased & ", [SRased] = '" & SRased & "', [SRasedE] = '" & SRasedE & "'", " Where [Code] = '" & Replace(MyCode, "'", "''") & "'")
                ' Only the starting account's Bak becomes the result, and parent levels are posted
                ' without changing it.
                If MyCode = SCode Then Make_HR = NewSol

                ' CodeR must be read before DS.Clear, which empties the row it comes from.
                MyCode = DS.Tables("ACC_A").Rows(0).Item("CodeR").ToString
                DS.Clear()
            Else
                DS.Clear()
                ' A code with no row ends the walk and sets the result to 0, even when lower
                ' levels were already posted and had set the result.
                Make_HR = 0
                Exit While
            End If
        End While
        Exit Function
Make_HR_Error:
        ' The shared DataSet is emptied before the error is rethrown, so the next caller does not
        ' find this call's rows in it.
        DS.Clear()
        Throw Err.GetException()
    End Function
    ''' <summary>
    ''' Amount is at rate SolM, and NumDoc selects the document row. PDate, NumRec, SCode, SName and
    ''' NumCode are stored only when an SType 2 document becomes fully paid.
    ''' </summary>
    Sub Ins_To_Pay(ByVal Amount As Double, ByVal SType As Byte, ByVal NumDoc As Integer, ByVal Cod As Boolean, ByVal SolM As Double, ByVal NumRec As Integer, ByVal PDate As String, ByVal SCode As String, ByVal SName As String, ByVal NumCode As Integer)
        On Error GoTo Ins_To_Pay_Error

        ' A zero NumDoc or Amount skips everything, including the DS.Clear at the end.
        If NumDoc <> 0 And Amount <> 0 Then 'تسجيل العملية
            Dim STable As String = ""
            ' SType 1 and 3 both use Stock_L, and any other value leaves STable empty, so the
            ' query names an empty table.
            If SType = 0 Then '--------------------------------------------------------------------> فواتير
                STable = "Stock_F"
            ElseIf SType = 1 Then
                STable = "Stock_L"
            ElseIf SType = 2 Then '------------------------------------------------------------------> سندات
                STable = "ACC_K"
            ElseIf SType = 3 Then '------------------------------------------------------------------> أوراق مالية
                STable = "Stock_L"
            End If

            Read_To_DataSet("SELECT * FROM [" & STable & "] Where [Number] = " & NumDoc, STable, DS)
            If DS.Tables(STable).Rows.Count > 0 Then
                'اكمال المستحقات
                Select Case DS.Tables(STable).Rows(0).Item("NoInv").ToString
                    ' NoInv decides which column moves and in which direction. For this group,
                    ' SType 0 and 2 change SolPay and SType 1 changes SolD, adding when Cod is
                    ' True; SType 3 matches no branch and changes nothing.
                    Case "مبيعات", "مر.مشتريات", "أوراق قبض", "كشف صيانة", "نقاط البيع", "إخراج"
                        If SType = 0 Or SType = 2 Then '--------------------------------------------------------------------------> فاتورة مبيعات
                            If Cod = True Then
                                If Users_Check(33) = True Then 'Multi
                                    ' Amount is brought to the document's rate. Amount 100, SolM 2
                                    ' and document SolM 4 give 100 * 2 / 4 = 50 when
                                    ' Users_Check(33) is True, or 100 * 4 / 2 = 200 when False.
                                    Data_UpDate(STable, "[SolPay] = [SolPay] + " & Round(Amount * (SolM / Val(DS.Tables(STable).Rows(0).Item("SolM").ToString)), Users_Digits), " Where [Number] = " & NumDoc)
                                Else 'Div
                                    Data_UpDate(STable, "[SolPay] = [SolPay] + " & Round(Amount * (Val(DS.Tables(STable).Rows(0).Item("SolM").ToString) / SolM), Users_Digits), " Where [Number] = " & NumDoc)
                                End If
                            Else
                                If Users_Check(33) = True Then 'Multi
                                    Data_UpDate(STable, "[SolPay] = [SolPay] - " & Round(Amount * (SolM / Val(DS.Tables(STable).Rows(0).Item("SolM").ToString)), Users_Digits), " Where [Number] = " & NumDoc)
                                Else 'Div
                                    Data_UpDate(STable, "[SolPay] = [SolPay] - " & Round(Amount * (Val(DS.Tables(STable).Rows(0).Item("SolM").ToString) / SolM), Users_Digits), " Where [Number] = " & NumDoc)
                                End If
                            End If
                        ElseIf SType = 1 Then '-------------------------------------------------------------------------------------> إذن مبيعات
                            If Cod = True Then
                                If Users_Check(33) = True Then 'Multi
                                    Data_UpDate(STable, "[SolD] = [SolD] + " & Round(Amount * (SolM / Val(DS.Tables(STable).Rows(0).Item("SolM").ToString)), Users_Digits), " Where [Number] = " & NumDoc)
                                Else 'Div
                                    Data_UpDate(STable, "[SolD] = [SolD] + " & Round(Amount * (Val(DS.Tables(STable).Rows(0).Item("SolM").ToString) / SolM), Users_Digits), " Where [Number] = " & NumDoc)
                                End If
                            Else
                                If Users_Check(33) = True Then 'Multi
                                    Data_UpDate(STable, "[SolD] = [SolD] - " & Round(Amount * (SolM / Val(DS.Tables(STable).Rows(0).Item("SolM").ToString)), Users_Digits), " Where [Number] = " & NumDoc)
                                Else 'Div
                                    Data_UpDate(STable, "[SolD] = [SolD] - " & Round(Amount * (Val(DS.Tables(STable).Rows(0).Item("SolM").ToString) / SolM), Users_Digits), " Where [Number] = " & NumDoc)
                                End If
                            End If
                        End If

                    ' This group mirrors the one above with the signs reversed: Cod True subtracts
                    ' and False adds.
                    Case "مر.مبيعات", "مشتريات", "أوراق دفع", "مر.إخراج", "إدخال"
                        If SType = 0 Or SType = 2 Then '--------------------------------------------------------------------------> فاتورة مشتريات
                            If Cod = True Then
                                If Users_Check(33) = True Then 'Multi
                                    Data_UpDate(STable, "[SolPay] = [SolPay] - " & Round(Amount * (SolM / Val(DS.Tables(STable).Rows(0).Item("SolM").ToString)), Users_Digits), " Where [Number] = " & NumDoc)
                                Else 'Div
                                    Data_UpDate(STable, "[SolPay] = [SolPay] - " & Round(Amount * (Val(DS.Tables(STable).Rows(0).Item("SolM").ToString) / SolM), Users_Digits), " Where [Number] = " & NumDoc)
                                End If
                            Else
                                If Users_Check(33) = True Then 'Multi
                                    Data_UpDate(STable, "[SolPay] = [SolPay] + " & Round(Amount * (SolM / Val(DS.Tables(STable).Rows(0).Item("SolM").ToString)), Users_Digits), " Where [Number] = " & NumDoc)
                                Else 'Div
                                    Data_UpDate(STable, "[SolPay] = [SolPay] + " & Round(Amount * (Val(DS.Tables(STable).Rows(0).Item("SolM").ToString) / SolM), Users_Digits), " Where [Number] = " & NumDoc)
                                End If
                            End If
                        ElseIf SType = 1 Then '-------------------------------------------------------------------------------------> إذن مشتريات
                            If Cod = True Then
                                If Users_Check(33) = True Then 'Multi
                                    Data_UpDate(STable, "[SolD] = [SolD] - " & Round(Amount * (SolM / Val(DS.Tables(STable).Rows(0).Item("SolM").ToString)), Users_Digits), " Where [Number] = " & NumDoc)
                                Else 'Div
                                    Data_UpDate(STable, "[SolD] = [SolD] - " & Round(Amount * (Val(DS.Tables(STable).Rows(0).Item("SolM").ToString) / SolM), Users_Digits), " Where [Number] = " & NumDoc)
                                End If
                            Else
                                If Users_Check(33) = True Then 'Multi
                                    Data_UpDate(STable, "[SolD] = [SolD] + " & Round(Amount * (SolM / Val(DS.Tables(STable).Rows(0).Item("SolM").ToString)), Users_Digits), " Where [Number] = " & NumDoc)

                                Else 'Div
                                    Data_UpDate(STable, "[SolD] = [SolD] + " & Round(Amount * (Val(DS.Tables(STable).Rows(0).Item("SolM").ToString) / SolM), Users_Digits), " Where [Number] = " & NumDoc)
                                End If
                            End If
                        End If

                    ' This kind changes SolD whatever SType is, adding when Cod is True.
                    Case "مرتجع شراء"
                        If Cod = True Then
                            If Users_Check(33) = True Then 'Multi
                                Data_UpDate(STable, "[SolD] = [SolD] + " & Round(Amount * (SolM / Val(DS.Tables(STable).Rows(0).Item("SolM").ToString)), Users_Digits), " Where [Number] = " & NumDoc)

                            Else 'Div
                                Data_UpDate(STable, "[SolD] = [SolD] + " & Round(Amount * (Val(DS.Tables(STable).Rows(0).Item("SolM").ToString) / SolM), Users_Digits), " Where [Number] = " & NumDoc)
                            End If
                        Else
                            If Users_Check(33) = True Then 'Multi
                                Data_UpDate(STable, "[SolD] = [SolD] - " & Round(Amount * (SolM / Val(DS.Tables(STable).Rows(0).Item("SolM").ToString)), Users_Digits), " Where [Number] = " & NumDoc)

                            Else 'Div
                                Data_UpDate(STable, "[SolD] = [SolD] - " & Round(Amount * (Val(DS.Tables(STable).Rows(0).Item("SolM").ToString) / SolM), Users_Digits), " Where [Number] = " & NumDoc)
                            End If
                        End If

                    ' These kinds also change SolD for every SType, but subtract when Cod is True.
                    ' A NoInv not named in any case leaves the document untouched.
                    Case "فاتورة شراء", "فاتورة مصروف"
                        If Cod = True Then
                            If Users_Check(33) = True Then 'Multi
                                Data_UpDate(STable, "[SolD] = [SolD] - " & Round(Amount * (SolM / Val(DS.Tables(STable).Rows(0).Item("SolM").ToString)), Users_Digits), " Where [Number] = " & NumDoc)

                            Else 'Div
                                Data_UpDate(STable, "[SolD] = [SolD] - " & Round(Amount * (Val(DS.Tables(STable).Rows(0).Item("SolM").ToString) / SolM), Users_Digits), " Where [Number] = " & NumDoc)
                            End If
                        Else
                            If Users_Check(33) = True Then 'Multi
                                Data_UpDate(STable, "[SolD] = [SolD] + " & Round(Amount * (SolM / Val(DS.Tables(STable).Rows(0).Item("SolM").ToString)), Users_Digits), " Where [Number] = " & NumDoc)

                            Else 'Div
                                Data_UpDate(STable, "[SolD] = [SolD] + " & Round(Amount * (Val(DS.Tables(STable).Rows(0).Item("SolM").ToString) / SolM), Users_Digits), " Where [Number] = " & NumDoc)
                            End If
                        End If
                End Select

                ' Only SType 2 documents get a payment status. The table is cleared and the row
                ' read again, so the checks below see the updated SolPay.
                If SType = 2 Then
                    DS.Clear()
                    Read_To_DataSet("SELECT * FROM [" & STable & "] Where [Number] = " & NumDoc, STable, DS)
                    ' The checks run in order and the first match wins. A zero SolPay with EnDate
                    ' set and EmDate empty is endorsed, and any other zero SolPay is unpaid and
                    ' loses PDate and NumRec2. After that, Code1 equal to Code3 marks Returned
                    ' before the full-payment test.
                    If Val(DS.Tables(STable).Rows(0).Item("SolPay").ToString) = 0 And DS.Tables(STable).Rows(0).Item("EnDate").ToString <> "" And DS.Tables(STable).Rows(0).Item("EmDate").ToString = "" Then
                        Data_UpDate(STable, "[SPay] = 'مظهر', [SPayE] = '_Endorsement'", " Where [Number] = " & NumDoc)
                    ElseIf Val(DS.Tables(STable).Rows(0).Item("SolPay").ToString) = 0 Then
                        Data_UpDate(STable, "[SPay] = 'غير مسدد', [SPayE] = 'UnPaid', [PDate] = '', [NumRec2] = 0", " Where [Number] = " & NumDoc)
                    ElseIf DS.Tables(STable).Rows(0).Item("Code1").ToString = DS.Tables(STable).Rows(0).Item("Code3").ToString Then
                        Data_UpDate(STable, "[SPay] = 'مرتجع', [SPayE] = 'Returned'", " Where [Number] = " & NumDoc)
                    ElseIf Val(DS.Tables(STable).Rows(0).Item("SolPay").ToString) = Val(DS.Tables(STable).Rows(0).Item("Amount").ToString) Then
                        ' A SolPay equal to Amount records the payment date, receipt and payer:
                        ' Amount 1000 with SolPay 1000 is Paid, while SolPay 400 falls through to
                        ' Partly.
                        Data_UpDate(STable, "[SPay] = 'مسدد', [SPayE] = 'Paid', [PDate] = '" & Replace(PDate, "'", "''") & "', [NumRec2] = " & NumRec & ", [Code3] = '" & Replace(SCode, "'", "''") & "', [Name3] = '" & Replace(SName, "'", "''") & "', [NumCode3] = " & NumCode, " Where [Number] = " & NumDoc)
                    Else
                        Data_UpDate(STable, "[SPay] = 'جزئي', [SPayE] = 'Partly'", " Where [Number] = " & NumDoc)
                    End If

                End If
            End If
            ' The shared tables are emptied whether or not a document row was found.
            DS.Clear()
        End If
        Exit Sub
Ins_To_Pay_Error:
        ' Emptying DS here keeps the document row from staying in the shared DataSet after the
        ' exception is rethrown to the caller.
        DS.Clear()
        Throw Err.GetException()
    End Sub
End Module
