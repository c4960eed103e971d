' Writes the settings on this form back to the database in one pass. S_Save opens the connection,
' then makes a fixed series of Data_UpDate calls. It first updates one row each in Constants,
' Others and Emp_Users, chosen by NumRec, and then several ACC_T rows that share [Number] = 0 and
' differ by [Num]. Text values go through SqlText before being placed between quotes and numeric
' fields go through Val, while check states come from standalone check boxes or from fixed item
' indexes of List1, List2 and List3. On success the connection is closed, Read_Constants runs and
' the Users_EmpChk entries are refreshed; on an error the message is shown and the connection is
' closed.
Partial Public Class FrmCNE1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Doubles each single quote so that text typed by the user stays inside the quoted SQL literal
    ''' it is joined into; for example it's becomes it''s. Most quoted text values in S_Save pass
    ''' through here, but Kind, SalePriceE and PurPriceE go through To_Arabic instead and Text03
    ''' goes through Val.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    Private Sub S_Save()
        ' A failing step stops the ones after it. The user is shown the error and the connection
        ' is closed. Read_Constants and the Users_EmpChk copy are skipped.
        On Error GoTo S_Save_Failed
        ' Each Data_UpDate call below takes the table name, then a comma-separated list of
        ' [column] = value pairs, then a Where clause. They all run after this single Open_Net.
        Call Open_Net()
        ' Constants row for NumRec. The check columns do not follow the list order: [Check6] reads
        ' List1 item 6, [Check7] reads item 3 and [Check26] reads item 0, so reordering list items
        ' changes which column gets which state. Digits is written unquoted through Val, so an
        ' empty box writes 0 and "3 places" writes 3. NumRec is joined unquoted, so it must hold a
        ' numeric value.
        Call Data_UpDate("Constants", "" & _
                        "[Check0] = " & Change_To_String(Check0.Checked) & ", " & _
                        "[Check1] = " & Change_To_String(Check1.Checked) & ", " & _
                        "[Check2] = " & Change_To_String(Check2.Checked) & ", " & _
                        "[Check3] = " & Change_To_String(Check3.Checked) & ", " & _
                        "[Check4] = " & Change_To_String(Check4.Checked) & ", " & _
                        "[Check5] = " & Change_To_String(Check5.Checked) & ", " & _
                        "[Check6] = " & Change_To_String(List1.GetItemChecked(6)) & ", " & _
                        "[Check7] = " & Change_To_String(List1.GetItemChecked(3)) & ", " & _
                        "[Check8] = " & Change_To_String(List1.GetItemChecked(2)) & ", " & _
                        "[Check9] = " & Change_To_String(Check9.Checked) & ", " & _
                        "[Check10] = " & Change_To_String(Check10.Checked) & ", " & _
                        "[Check11] = " & Change_To_String(Check11.Checked) & ", " & _
                        "[Check12] = " & Change_To_String(Check12.Checked) & ", " & _
                        "[Check15] = " & Change_To_String(List2.GetItemChecked(0)) & ", " & _
                        "[Check16] = " & Change_To_String(List1.GetItemChecked(7)) & ", " & _
                        "[Check17] = " & Change_To_String(List1.GetItemChecked(5)) & ", " & _
                        "[Check18] = " & Change_To_String(List2.GetItemChecked(2)) & ", " & _
                        "[Check19] = " & Change_To_String(List2.GetItemChecked(1)) & ", " & _
                        "[Check20] = " & Change_To_String(List1.GetItemChecked(4)) & ", " & _
                        "[Check21] = " & Change_To_String(List2.GetItemChecked(4)) & ", " & _
                        "[Check22] = " & Change_To_String(List2.GetItemChecked(3)) & ", " & _
                        "[Check23] = " & Change_To_String(Check23.Checked) & ", " & _
                        "[Check24] = " & Change_To_String(Check24.Checked) & ", " & _
                        "[Check25] = " & Change_To_String(List1.GetItemChecked(1)) & ", " & _
                        "[Check26] = " & Change_To_String(List1.GetItemChecked(0)) & ", " & _
                        "[Check27] = " & Change_To_String(List3.GetItemChecked(7)) & ", " & _
                        "[Check28] = " & Change_To_String(Check28.Checked) & ", " & _
                        "[Check29] = " & Change_To_String(Check29.Checked) & ", " & _
                        "[Check33] = " & Change_To_String(Check33.Checked) & ", " & _
                        "[Check34] = " & Change_To_String(Check34.Checked) & ", " & _
                        "[Check35] = " & Change_To_String(List3.GetItemChecked(8)) & ", " & _
                        "[Check36] = " & Change_To_String(Check36.Checked) & ", " & _
                        "[Check37] = " & Change_To_String(Check37.Checked) & ", " & _
                        "[Kind] = '" & To_Arabic(Kind.Text) & "', " & _
                        "[SGroup] = '" & SqlText(SGroup.Text) & "', " & _
                        "[Stock] = '" & SqlText(Stock.Text) & "', " & _
                        "[Money] = '" & SqlText(Money.Text) & "', " & _
                        "[Digits] = " & Val(Digits.Text) & ", " & _
                        "[SalePrice] = '" & To_Arabic(SalePriceE.Text) & "', " & _
                        "[SalePriceE] = '" & SqlText(Money1.Text) & "', " & _
                        "[PurPrice] = '" & To_Arabic(PurPriceE.Text) & "', " & _
                        "[Code1] = '" & SqlText(Code1.Text) & "', " & _
                        "[Name1] = '" & SqlText(Name1.Text) & "', " & _
                        "[Code2] = '" & SqlText(Code2.Text) & "', " & _
                        "[Name2] = '" & SqlText(Name2.Text) & "', " & _
                        "[Code3] = '" & SqlText(Code3.Text) & "', " & _
                        "[Name3] = '" & SqlText(Name3.Text) & "', " & _
                        "[Code4] = '" & SqlText(Code4.Text) & "', " & _
                        "[Name4] = '" & SqlText(Name4.Text) & "', " & _
                        "[Code7] = '" & SqlText(Code7.Text) & "', " & _
                        "[Name7] = '" & SqlText(Name7.Text) & "', " & _
                        "[Code8] = '" & SqlText(Code8.Text) & "', " & _
                        "[Name8] = '" & SqlText(Name8.Text) & "', " & _
                        "[Code9] = '" & SqlText(Code9.Text) & "', " & _
                        "[Name9] = '" & SqlText(Name9.Text) & "', " & _
                        "[Code10] = '" & SqlText(Code10.Text) & "', " & _
                        "[Name10] = '" & SqlText(Name10.Text) & "', " & _
                        "[Code11] = '" & SqlText(Code11.Text) & "', " & _
                        "[Name11] = '" & SqlText(Name11.Text) & "', " & _
                        "[Code12] = '" & SqlText(Code12.Text) & "', " & _
                        "[Name12] = '" & SqlText(Name12.Text) & "', " & _
                        "[Code13] = '" & SqlText(Code13.Text) & "', " & _
                        "[Name13] = '" & SqlText(Name13.Text) & "', " & _
                        "[Code14] = '" & SqlText(Code14.Text) & "', " & _
                        "[Name14] = '" & SqlText(Name14.Text) & "', " & _
                        "[NumCode1] = " & ListNum(1) & ", " & _
                        "[NumCode2] = " & ListNum(2) & ", " & _
                        "[NumCode3] = " & ListNum(3) & ", " & _
                        "[NumCode4] = " & ListNum(4) & ", " & _
                        "[NumCode5] = " & ListNum(5) & ", " & _
                        "[NumCode6] = " & ListNum(6) & ", " & _
                        "[NumCode7] = " & ListNum(7) & ", " & _
                        "[NumCode8] = " & ListNum(8) & ", " & _
                        "[NumCode9] = " & ListNum(9) & ", " & _
                        "[NumCode10] = " & ListNum(10) & ", " & _
                        "[NumCode11] = " & ListNum(11) & ", " & _
                        "[NumCode12] = " & ListNum(12) & ", " & _
                        "[NumCode13] = " & ListNum(13) & ", " & _
                        "[NumCode14] = " & ListNum(14) & ", " & _
                        "[Title1] = '" & SqlText(Title1.Text) & "', " & _
                        "[Title2] = '" & SqlText(Title2.Text) & "', " & _
                        "[Title3] = '" & SqlText(Title3.Text) & "', " & _
                        "[SDataBase] = '" & SqlText(SDataBase.Text) & "'" _
                        , " Where [Number] = " & NumRec)
        ' Others row for the same NumRec. Text03 goes through Val but is still written between
        ' quotes, so "12.5abc" is stored as '12.5' and an empty box as '0'.
        Call Data_UpDate("Others", "" & _
                        "[Text01] = '" & SqlText(Text01.Text) & "', " & _
                        "[Text02] = '" & SqlText(Text02.Text) & "', " & _
                        "[Text03] = '" & Val(Text03.Text) & "', " & _
                        "[Text04] = '" & SqlText(Text04.Text) & "', " & _
                        "[Text05] = '" & SqlText(Text05.Text) & "', " & _
                        "[Text06] = '" & SqlText(Text06.Text) & "'" _
                        , " Where [Number] = " & NumRec)

        ' Emp_Users row for NumRec holds U81 to U100 without U89, each taken from a fixed List2 or
        ' List3 index. The same index mapping is repeated for Users_EmpChk at the end of this
        ' method, so a change to one index has to be made in both places.
        Call Data_UpDate("Emp_Users", "" & _
                        "[U81] = " & Change_To_String(List3.GetItemChecked(10)) & ", " & _
                        "[U82] = " & Change_To_String(List3.GetItemChecked(11)) & ", " & _
                        "[U83] = " & Change_To_String(List3.GetItemChecked(12)) & ", " & _
                        "[U84] = " & Change_To_String(List3.GetItemChecked(13)) & ", " & _
                        "[U85] = " & Change_To_String(List3.GetItemChecked(14)) & ", " & _
                        "[U86] = " & Change_To_String(List3.GetItemChecked(15)) & ", " & _
                        "[U87] = " & Change_To_String(List2.GetItemChecked(7)) & ", " & _
                        "[U88] = " & Change_To_String(List3.GetItemChecked(16)) & ", " & _
                        "[U90] = " & Change_To_String(List3.GetItemChecked(6)) & ", " & _
                        "[U91] = " & Change_To_String(List3.GetItemChecked(5)) & ", " & _
                        "[U92] = " & Change_To_String(List3.GetItemChecked(4)) & ", " & _
                        "[U93] = " & Change_To_String(List3.GetItemChecked(9)) & ", " & _
                        "[U94] = " & Change_To_String(List2.GetItemChecked(8)) & ", " & _
                        "[U95] = " & Change_To_String(List2.GetItemChecked(6)) & ", " & _
                        "[U96] = " & Change_To_String(List3.GetItemChecked(0)) & ", " & _
                        "[U97] = " & Change_To_String(List3.GetItemChecked(3)) & ", " & _
                        "[U98] = " & Change_To_String(List3.GetItemChecked(1)) & ", " & _
                        "[U99] = " & Change_To_String(List2.GetItemChecked(5)) & ", " & _
                        "[U100] = " & Change_To_String(List3.GetItemChecked(2)) & "" _
                        , " Where [Number] = " & NumRec)

        If txtUsers_ACC_T_Scale_Type1.Checked Then
            Call Data_UpDate("ACC_T", "[Amount] = 0, [Note] = '" & SqlText(ACC_T_Users_Header0.Text) & "'", " Where [Number] = 0 And [Num] = 1")
        Else
            Call Data_UpDate("ACC_T", "[Amount] = 1, [Note] = '" & SqlText(ACC_T_Users_Header0.Text) & "'", " Where [Number] = 0 And [Num] = 1")
        End If

        ' Rows 2 to 8 pair a numeric Amount from the seven barcode boxes with a Note: headers 1 to
        ' 4 go to rows 2 to 5 and footers 0 to 2 go to rows 6 to 8. Val turns an empty or
        ' non-numeric box into 0.
        Call Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode1.Text) & ", [Note] = '" & SqlText(ACC_T_Users_Header1.Text) & "'", " Where [Number] = 0 And [Num] = 2")
        Call Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode2.Text) & ", [Note] = '" & SqlText(ACC_T_Users_Header2.Text) & "'", " Where [Number] = 0 And [Num] = 3")
        Call Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode3.Text) & ", [Note] = '" & SqlText(ACC_T_Users_Header3.Text) & "'", " Where [Number] = 0 And [Num] = 4")
        Call Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode4.Text) & ", [Note] = '" & SqlText(ACC_T_Users_Header4.Text) & "'", " Where [Number] = 0 And [Num] = 5")
        Call Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode5.Text) & ", [Note] = '" & SqlText(ACC_T_Users_Footer0.Text) & "'", " Where [Number] = 0 And [Num] = 6")
        Call Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode6.Text) & ", [Note] = '" & SqlText(ACC_T_Users_Footer1.Text) & "'", " Where [Number] = 0 And [Num] = 7")
        Call Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode7.Text) & ", [Note] = '" & SqlText(ACC_T_Users_Footer2.Text) & "'", " Where [Number] = 0 And [Num] = 8")

        ' Row 9 keeps two numbers in one row, the year box in NumK and the VAT box in Amount, so a
        ' VAT box of 15 writes Amount = 15; footer 3 goes to Note.
        Call Data_UpDate("ACC_T", "[NumK] = " & Val(txtUsers_ACC_T_Year.Text) & ", [Amount] = " & Val(txtUsers_ACC_T_VAT.Text) & ", [Note] = '" & SqlText(ACC_T_Users_Footer3.Text) & "'", " Where [Number] = 0 And [Num] = 9")
        ' Row 10 holds the invoice digit count in NumK, footer 4 in Note and the Part text in
        ' NumDoc.
        Call Data_UpDate("ACC_T", "[NumK] = " & Val(txtUsers_ACC_T_InvDigit.Text) & ", [Note] = '" & SqlText(ACC_T_Users_Footer4.Text) & "', [NumDoc] = '" & SqlText(txtUsers_ACC_T_Part.Text) & "'", " Where [Number] = 0 And [Num] = 10")
        ' Row 13 changes only NumK and leaves its other columns as they are.
        Call Data_UpDate("ACC_T", "[NumK] = " & Val(txtUsers_ACC_T_ACC_A.Text), " Where [Number] = 0 And [Num] = 13")

        ' Row 14 keeps the sending account, with the password text in Note and the sender address
        ' in NumDoc.
        Call Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_FromPassword.Text) & "', [NumDoc] = '" & SqlText(txtUsers_ACC_T_FromEmail.Text) & "'", " Where [Number] = 0 And [Num] = 14")
        ' Row 15 keeps the recipient address in Note and a provider name in NumDoc. That name is
        ' written as the exact literal 'Outlook' when Option1 is checked and 'GMail' otherwise.
        If Option1.Checked Then
            Call Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_ToEmail.Text) & "', [NumDoc] = 'Outlook'", " Where [Number] = 0 And [Num] = 15")
        Else
            Call Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_ToEmail.Text) & "', [NumDoc] = 'GMail'", " Where [Number] = 0 And [Num] = 15")
        End If

        ' Row 16 stores the welcome text, the COM port text and a NumK flag that is 1 when
        ' txtUsers_ACC_T_Pole is checked and 0 otherwise. Both branches write the same Note and
        ' NumDoc.
        If txtUsers_ACC_T_Pole.Checked Then
            Call Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_WelcomeText.Text) & "', [NumDoc] = '" & SqlText(txtUsers_ACC_T_ComPort.Text) & "', [NumK] = 1", " Where [Number] = 0 And [Num] = 16")
        Else
            Call Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_WelcomeText.Text) & "', [NumDoc] = '" & SqlText(txtUsers_ACC_T_ComPort.Text) & "', [NumK] = 0", " Where [Number] = 0 And [Num] = 16")
        End If
        ' Row 17 holds the amount-due label, the currency text and a numeric maximum character
        ' count in NumK. Rows 18 and 19 update only their Note labels.
        Call Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_AmountDueText.Text) & "', [NumDoc] = '" & SqlText(txtUsers_ACC_T_Currency.Text) & "', [NumK] = " & Val(txtUsers_ACC_T_MaxChar.Text), " Where [Number] = 0 And [Num] = 17")
        Call Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_TotalText.Text) & "'", " Where [Number] = 0 And [Num] = 18")
        Call Data_UpDate("ACC_T", "[Note] = '" & SqlText(txtUsers_ACC_T_ChangeText.Text) & "'", " Where [Number] = 0 And [Num] = 19")

        ' This is reached only if every update succeeded, and the connection is closed before
        ' Read_Constants runs.
        Call Close_Net()
        Call Read_Constants()
        ' These in-memory flags are set from the same list items that were just written to
        ' Emp_Users. They are set only after every update has run without error.
        Users_EmpChk(81) = List3.GetItemChecked(10)
        ' Index 89 is not set here, matching the absence of U89 in the Emp_Users update.
        Users_EmpChk(82) = List3.GetItemChecked(11)
        Users_EmpChk(83) = List3.GetItemChecked(12)
        Users_EmpChk(84) = List3.GetItemChecked(13)
        Users_EmpChk(85) = List3.GetItemChecked(14)
        Users_EmpChk(86) = List3.GetItemChecked(15)
        Users_EmpChk(87) = List2.GetItemChecked(7)
        Users_EmpChk(88) = List3.GetItemChecked(16)
        Users_EmpChk(90) = List3.GetItemChecked(6)
        Users_EmpChk(91) = List3.GetItemChecked(5)
        Users_EmpChk(92) = List3.GetItemChecked(4)
        Users_EmpChk(93) = List3.GetItemChecked(9)
        Users_EmpChk(94) = List2.GetItemChecked(8)
        Users_EmpChk(95) = List2.GetItemChecked(6)
        Users_EmpChk(96) = List3.GetItemChecked(0)
        Users_EmpChk(97) = List3.GetItemChecked(3)
        Users_EmpChk(98) = List3.GetItemChecked(1)
        Users_EmpChk(99) = List2.GetItemChecked(5)
        Users_EmpChk(100) = List3.GetItemChecked(2)
        ' Without this the success path would fall into the handler, show a message box and call
        ' Close_Net a second time.
        Exit Sub
S_Save_Failed:
        ' Err.Description holds the message from the step that raised the error. Updates that
        ' completed before that step are not undone by this routine.
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        ' Close_Net is called here even when Open_Net itself was the step that failed.
        Call Close_Net()
    End Sub

End Class
