Partial Public Class FrmCNA1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes every setting on this screen back to the database for the record in NumRec, using one
    ''' UPDATE per table or per ACC_T row, and then refreshes the in-memory copies. Each Data_UpDate
    ''' call is separate. A failure part way through therefore leaves the earlier tables already
    ''' changed while the later ones keep their old values.
    ''' </summary>
    Private Sub S_Save()
        ' Any error jumps to S_Save_Failed at the end. The ACC_T writes still pending and the
        ' Users_EmpChk refresh are then skipped.
        On Error GoTo S_Save_Failed
        ' One connection is opened here and used by every Data_UpDate below. It is closed again
        ' before Read_Constants runs.
        Open_Net()
        ' Builds a single SET list for the Constants row of NumRec. The Check columns are not fed
        ' in list order: [Check6] comes from List1 item 6, but [Check7] comes from item 3 and
        ' [Check8] from item 2. Reordering the items of List1, List2 or List3 would silently move
        ' flags into other columns. In text values each single quote is doubled, so it's is
        ' written as 'it''s'. Digits goes through Val and is written unquoted, so "4x" stores 4
        ' and an empty box stores 0. Only ListNum(1) to ListNum(14) are written; slot 0 is not.
        Data_UpDate("Constants", "[Check0] = " & Change_To_String(Check0.Checked) _
        & ", [Check1] = " & Change_To_String(Check1.Checked) _
        & ", [Check2] = " & Change_To_String(Check2.Checked) _
        & ", [Check3] = " & Change_To_String(Check3.Checked) _
        & ", [Check4] = " & Change_To_String(Check4.Checked) _
        & ", [Check5] = " & Change_To_String(Check5.Checked) _
        & ", [Check6] = " & Change_To_String(List1.GetItemChecked(6)) _
        & ", [Check7] = " & Change_To_String(List1.GetItemChecked(3)) _
        & ", [Check8] = " & Change_To_String(List1.GetItemChecked(2)) _
        & ", [Check9] = " & Change_To_String(Check9.Checked) _
        & ", [Check10] = " & Change_To_String(Check10.Checked) _
        & ", [Check11] = " & Change_To_String(Check11.Checked) _
        & ", [Check12] = " & Change_To_String(Check12.Checked) _
        & ", [Check15] = " & Change_To_String(List2.GetItemChecked(0)) _
        & ", [Check16] = " & Change_To_String(List1.GetItemChecked(7)) _
        & ", [Check17] = " & Change_To_String(List1.GetItemChecked(5)) _
        & ", [Check18] = " & Change_To_String(List2.GetItemChecked(2)) _
        & ", [Check19] = " & Change_To_String(List2.GetItemChecked(1)) _
        & ", [Check20] = " & Change_To_String(List1.GetItemChecked(4)) _
        & ", [Check21] = " & Change_To_String(List2.GetItemChecked(4)) _
        & ", [Check22] = " & Change_To_String(List2.GetItemChecked(3)) _
        & ", [Check23] = " & Change_To_String(Check23.Checked) _
        & ", [Check24] = " & Change_To_String(Check24.Checked) _
        & ", [Check25] = " & Change_To_String(List1.GetItemChecked(1)) _
        & ", [Check26] = " & Change_To_String(List1.GetItemChecked(0)) _
        & ", [Check27] = " & Change_To_String(List3.GetItemChecked(7)) _
        & ", [Check28] = " & Change_To_String(Check28.Checked) _
        & ", [Check29] = " & Change_To_String(Check29.Checked) _
        & ", [Check33] = " & Change_To_String(Check33.Checked) _
        & ", [Check34] = " & Change_To_String(Check34.Checked) _
        & ", [Check35] = " & Change_To_String(List3.GetItemChecked(8)) _
        & ", [Check36] = " & Change_To_String(Check36.Checked) _
        & ", [Check37] = " & Change_To_String(Check37.Checked) _
        & ", [Kind] = '" & Replace(Kind.Text, "'", "''") & "'" _
        & ", [SGroup] = '" & Replace(SGroup.Text, "'", "''") & "'" _
        & ", [Stock] = '" & Replace(Stock.Text, "'", "''") & "'" _
        & ", [Money] = '" & Replace(Money.Text, "'", "''") & "'" _
        & ", [Digits] = " & Val(Digits.Text) _
        & ", [SalePrice] = '" & Replace(SalePrice.Text, "'", "''") & "'" _
        & ", [SalePriceE] = '" & Replace(Money1.Text, "'", "''") & "'" _
        & ", [PurPrice] = '" & Replace(PurPrice.Text, "'", "''") & "'" _
        & ", [Code1] = '" & Replace(Code1.Text, "'", "''") & "'" _
        & ", [Name1] = '" & Replace(Name1.Text, "'", "''") & "'" _
        & ", [Code2] = '" & Replace(Code2.Text, "'", "''") & "'" _
        & ", [Name2] = '" & Replace(Name2.Text, "'", "''") & "'" _
        & ", [Code3] = '" & Replace(Code3.Text, "'", "''") & "'" _
        & ", [Name3] = '" & Replace(Name3.Text, "'", "''") & "'" _
        & ", [Code4] = '" & Replace(Code4.Text, "'", "''") & "'" _
        & ", [Name4] = '" & Replace(Name4.Text, "'", "''") & "'" _
        & ", [Code7] = '" & Replace(Code7.Text, "'", "''") & "'" _
        & ", [Name7] = '" & Replace(Name7.Text, "'", "''") & "'" _
        & ", [Code8] = '" & Replace(Code8.Text, "'", "''") & "'" _
        & ", [Name8] = '" & Replace(Name8.Text, "'", "''") & "'" _
        & ", [Code9] = '" & Replace(Code9.Text, "'", "''") & "'" _
        & ", [Name9] = '" & Replace(Name9.Text, "'", "''") & "'" _
        & ", [Code10] = '" & Replace(Code10.Text, "'", "''") & "'" _
        & ", [Name10] = '" & Replace(Name10.Text, "'", "''") & "'" _
        & ", [Code11] = '" & Replace(Code11.Text, "'", "''") & "'" _
        & ", [Name11] = '" & Replace(Name11.Text, "'", "''") & "'" _
        & ", [Code12] = '" & Replace(Code12.Text, "'", "''") & "'" _
        & ", [Name12] = '" & Replace(Name12.Text, "'", "''") & "'" _
        & ", [Code13] = '" & Replace(Code13.Text, "'", "''") & "'" _
        & ", [Name13] = '" & Replace(Name13.Text, "'", "''") & "'" _
        & ", [Code14] = '" & Replace(Code14.Text, "'", "''") & "'" _
        & ", [Name14] = '" & Replace(Name14.Text, "'", "''") & "'" _
        & ", [NumCode1] = " & ListNum(1) _
        & ", [NumCode2] = " & ListNum(2) _
        & ", [NumCode3] = " & ListNum(3) _
        & ", [NumCode4] = " & ListNum(4) _
        & ", [NumCode5] = " & ListNum(5) _
        & ", [NumCode6] = " & ListNum(6) _
        & ", [NumCode7] = " & ListNum(7) _
        & ", [NumCode8] = " & ListNum(8) _
        & ", [NumCode9] = " & ListNum(9) _
        & ", [NumCode10] = " & ListNum(10) _
        & ", [NumCode11] = " & ListNum(11) _
        & ", [NumCode12] = " & ListNum(12) _
        & ", [NumCode13] = " & ListNum(13) _
        & ", [NumCode14] = " & ListNum(14) _
        & ", [Title1] = '" & Replace(Title1.Text, "'", "''") & "'" _
        & ", [Title2] = '" & Replace(Title2.Text, "'", "''") & "'" _
        & ", [Title3] = '" & Replace(Title3.Text, "'", "''") & "'" _
        & ", [SDataBase] = '" & Replace(SDataBase.Text, "'", "''") & "'", " Where [Number] = " & NumRec)
        ' Writes six text fields of the Others row. Text03 goes through Val before it is quoted,
        ' so "12.5 kg" is stored as the text '12.5' and non-numeric input is stored as '0'.
        Data_UpDate("Others", "[Text01] = '" & Replace(Text01.Text, "'", "''") & "'" _
        & ", [Text02] = '" & Replace(Text02.Text, "'", "''") & "'" _
        & ", [Text03] = '" & Val(Text03.Text) & "'" _
        & ", [Text04] = '" & Replace(Text04.Text, "'", "''") & "'" _
        & ", [Text05] = '" & Replace(Text05.Text, "'", "''") & "'" _
        & ", [Text06] = '" & Replace(Text06.Text, "'", "''") & "'", " Where [Number] = " & NumRec)
        'Users
        Data_UpDate("Emp_Users", "[U81] = " & Change_To_String(List3.GetItemChecked(10)) _
        & ", [U82] = " & Change_To_String(List3.GetItemChecked(11)) _
        & ", [U83] = " & Change_To_String(List3.GetItemChecked(12)) _
        & ", [U84] = " & Change_To_String(List3.GetItemChecked(13)) _
        & ", [U85] = " & Change_To_String(List3.GetItemChecked(14)) _
        & ", [U86] = " & Change_To_String(List3.GetItemChecked(15)) _
        & ", [U87] = " & Change_To_String(List2.GetItemChecked(7)) _
        & ", [U88] = " & Change_To_String(List3.GetItemChecked(16)) _
        & ", [U90] = " & Change_To_String(List3.GetItemChecked(6)) _
        & ", [U91] = " & Change_To_String(List3.GetItemChecked(5)) _
        & ", [U92] = " & Change_To_String(List3.GetItemChecked(4)) _
        & ", [U93] = " & Change_To_String(List3.GetItemChecked(9)) _
        & ", [U94] = " & Change_To_String(List2.GetItemChecked(8)) _
        & ", [U95] = " & Change_To_String(List2.GetItemChecked(6)) _
        & ", [U96] = " & Change_To_String(List3.GetItemChecked(0)) _
        & ", [U97] = " & Change_To_String(List3.GetItemChecked(3)) _
        & ", [U98] = " & Change_To_String(List3.GetItemChecked(1)) _
        & ", [U99] = " & Change_To_String(List2.GetItemChecked(5)) _
        & ", [U100] = " & Change_To_String(List3.GetItemChecked(2)), " Where [Number] = " & NumRec)
        'ACC_T
        If txtUsers_ACC_T_Scale_Type1.Checked = True Then
            ' ACC_T settings sit in rows whose Number is 0, and each row is picked out by Num. Row
            ' 1 stores Amount 0 when the first scale radio button is selected and 1 otherwise,
            ' next to the first header note.
            Data_UpDate("ACC_T", "[Amount] = 0" _
           & ", [Note] = '" & Replace(ACC_T_Users_Header0.Text, "'", "''") & "'", " Where [Number] = " & 0 & " And [Num] = 1")
        Else
            ' Both branches write the same Note; only the Amount differs.
            Data_UpDate("ACC_T", "[Amount] = 1" _
           & ", [Note] = '" & Replace(ACC_T_Users_Header0.Text, "'", "''") & "'", " Where [Number] = " & 0 & " And [Num] = 1")
        End If
        ' Rows 2 to 8 each pair a numeric Amount, read with Val from a BarCode box, with a header
        ' or footer note. A box holding "abc" stores 0.
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode1.Text) _
           & ", [Note] = '" & Replace(ACC_T_Users_Header1.Text, "'", "''") & "'", " Where [Number] = " & 0 & " And [Num] = 2")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode2.Text) _
           & ", [Note] = '" & Replace(ACC_T_Users_Header2.Text, "'", "''") & "'", " Where [Number] = " & 0 & " And [Num] = 3")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode3.Text) _
           & ", [Note] = '" & Replace(ACC_T_Users_Header3.Text, "'", "''") & "'", " Where [Number] = " & 0 & " And [Num] = 4")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode4.Text) _
           & ", [Note] = '" & Replace(ACC_T_Users_Header4.Text, "'", "''") & "'", " Where [Number] = " & 0 & " And [Num] = 5")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode5.Text) _
           & ", [Note] = '" & Replace(ACC_T_Users_Footer0.Text, "'", "''") & "'", " Where [Number] = " & 0 & " And [Num] = 6")
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode6.Text) _
           & ", [Note] = '" & Replace(ACC_T_Users_Footer1.Text, "'", "''") & "'", " Where [Number] = " & 0 & " And [Num] = 7")
        ' txtUsers_ACC_T_BarCode7 is a ComboBox, but Val reads its Text the same way as the text
        ' boxes above.
        Data_UpDate("ACC_T", "[Amount] = " & Val(txtUsers_ACC_T_BarCode7.Text) _
           & ", [Note] = '" & Replace(ACC_T_Users_Footer2.Text, "'", "''") & "'", " Where [Number] = " & 0 & " And [Num] = 8")
        ' Row 9 stores two numbers at once: the year in NumK and the VAT value in Amount.
        Data_UpDate("ACC_T", "[NumK] = " & Val(txtUsers_ACC_T_Year.Text) _
        & ", [Amount] = " & Val(txtUsers_ACC_T_VAT.Text) _
        & ", [Note] = '" & Replace(ACC_T_Users_Footer3.Text, "'", "''") & "'", " Where [Number] = " & 0 & " And [Num] = 9")
        ' Row 10 stores the invoice digit count in NumK and the Part text in NumDoc. This method
        ' does not touch rows with Num 11 or 12.
        Data_UpDate("ACC_T", "[NumK] = " & Val(txtUsers_ACC_T_InvDigit.Text) _
       & ", [Note] = '" & Replace(ACC_T_Users_Footer4.Text, "'", "''") & "'" _
       & ", [NumDoc] = '" & Replace(txtUsers_ACC_T_Part.Text, "'", "''") & "'", " Where [Number] = " & 0 & " And [Num] = 10")
        ' Only NumK of row 13 is written, so its Note and NumDoc keep whatever they held before.
        Data_UpDate("ACC_T", "[NumK] = " & Val(txtUsers_ACC_T_ACC_A.Text), " Where [Number] = " & 0 & " And [Num] = 13")

        ' Row 14 stores the sender password in Note and the sender address in NumDoc, both as
        ' quoted text.
        Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_FromPassword.Text, "'", "''") & "'" _
           & ", [NumDoc] = '" & Replace(txtUsers_ACC_T_FromEmail.Text, "'", "''") & "'", " Where [Number] = " & 0 & " And [Num] = 14")
        ' Row 15 records the mail route as the literal 'Outlook' when Option1 is selected and
        ' 'GMail' otherwise. Code that reads it back must compare against these exact spellings.
        If Option1.Checked = True Then
            Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_ToEmail.Text, "'", "''") & "'" _
           & ", [NumDoc] = 'Outlook'", " Where [Number] = " & 0 & " And [Num] = 15")
        Else
            Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_ToEmail.Text, "'", "''") & "'" _
           & ", [NumDoc] = 'GMail'", " Where [Number] = " & 0 & " And [Num] = 15")
        End If
        ' Row 16 stores the welcome text in Note and the port name in NumDoc. NumK is set to 1 or
        ' 0 from the txtUsers_ACC_T_Pole check box.
        If txtUsers_ACC_T_Pole.Checked = True Then
            Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_WelcomeText.Text, "'", "''") & "'" _
           & ", [NumDoc] = '" & Replace(txtUsers_ACC_T_ComPort.Text, "'", "''") & "'" _
           & ", [NumK] = 1", " Where [Number] = " & 0 & " And [Num] = 16")
        Else
            Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_WelcomeText.Text, "'", "''") & "'" _
           & ", [NumDoc] = '" & Replace(txtUsers_ACC_T_ComPort.Text, "'", "''") & "'" _
           & ", [NumK] = 0", " Where [Number] = " & 0 & " And [Num] = 16")
        End If
        ' Row 17 combines a caption, a currency text and a maximum character count parsed with
        ' Val.
        Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_AmountDueText.Text, "'", "''") & "'" _
         & ", [NumDoc] = '" & Replace(txtUsers_ACC_T_Currency.Text, "'", "''") & "'" _
         & ", [NumK] = " & Val(txtUsers_ACC_T_MaxChar.Text), " Where [Number] = " & 0 & " And [Num] = 17")
        ' Rows 18 and 19 carry only a Note each.
        Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_TotalText.Text, "'", "''") & "'", " Where [Number] = " & 0 & " And [Num] = 18")
        Data_UpDate("ACC_T", "[Note] = '" & Replace(txtUsers_ACC_T_ChangeText.Text, "'", "''") & "'", " Where [Number] = " & 0 & " And [Num] = 19")
        ' By this point every write above has been issued, so the tables Read_Constants reads
        ' already hold the new values.
        Close_Net()
        Read_Constants()
        ' Users_EmpChk is filled from the same list items as the Emp_Users update above (81 from
        ' List3 item 10, 87 from List2 item 7, and so on). The two mappings must change together,
        ' or the in-memory flags will no longer match what was saved. Slot 89 is neither written
        ' nor refreshed here.
        Users_EmpChk(81) = List3.GetItemChecked(10)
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
        Exit Sub
S_Save_Failed:
        ' This is reached only through On Error. After the message is shown, the connection opened
        ' at the start is closed here as well.
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        Close_Net()
    End Sub
End Class
