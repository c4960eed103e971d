' Fills the form with one numbered record, selected by NumRec. Read_Card clears the list indexes
' and text boxes, then picks a branch by DatabaseType (SQL Server, Access or MySQL). Each branch
' reads the Constants, Others and Emp_Users rows for NumRec through that engine's shared command
' and reader fields. Yes/no flags go into Users_Check and Users_EmpChk and are then spread over
' single check boxes and three checked lists. Last, it calls Read_ACC_T for numbered settings and
' copies the results into text boxes and option buttons.
Partial Public Class FrmCNE1
    Inherits System.Windows.Forms.Form

     Private Sub Read_Card()
        ' Because of this line, any statement that raises is skipped and the next one runs. A
        ' missing row, a null column or a failed query therefore leaves that field at the cleared
        ' value set below instead of stopping the load.
        On Error Resume Next

        ' ListNum, the Code and Name boxes and the other loaded fields are cleared first, so a
        ' field the database fails to fill shows empty rather than the previous value.
        ListNum(1) = 0
        ListNum(2) = 0
        ListNum(10) = 0

        ListNum(3) = 0
        ListNum(4) = 0
        ListNum(11) = 0

        ListNum(5) = 0
        ListNum(6) = 0
        ListNum(12) = 0

        ListNum(7) = 0
        ListNum(8) = 0
        ListNum(13) = 0

        ListNum(9) = 0
        ListNum(14) = 0

        Code1.Text = ""
        Code2.Text = ""
        Code10.Text = ""

        Code4.Text = ""
        Code11.Text = ""
        Code12.Text = ""

        Code7.Text = ""
        Code8.Text = ""
        Code13.Text = ""

        Code9.Text = ""
        Code14.Text = ""
        Code3.Text = ""

        Name1.Text = ""
        Name2.Text = ""
        Name10.Text = ""

        Name4.Text = ""
        Name11.Text = ""
        Name12.Text = ""

        Name7.Text = ""
        Name8.Text = ""
        Name13.Text = ""

        Name9.Text = ""
        Name14.Text = ""
        Name3.Text = ""

        Text05.Text = ""
        Text06.Text = ""
        Text01.Text = ""
        Text02.Text = ""
        Text03.Text = ""
        Text04.Text = ""

        Kind.Text = ""
        SGroup.Text = ""
        Stock.Text = ""
        Digits.Text = ""
        Money.Text = ""
        Money1.Text = ""
        SalePriceE.Text = ""
        PurPriceE.Text = ""
        Title1.Text = ""
        Title2.Text = ""
        Title3.Text = ""
        SDataBase.Text = ""

        If DatabaseType = DBType.SqlServer Then

            ' The record number is joined into the SQL as plain text. The same NumRec selects the
            ' row in all three tables, so the three reads together describe one record.
            GSQLCmd.CommandText = "SELECT * FROM [Constants] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()

            ' Clearing sets every element to its type's default before the columns are read. A
            ' flag whose column fails to read then holds the default, not the value from the
            ' previous record.
            Array.Clear(Users_Check, 0, Users_Check.Length)
            Dim l As Integer
            For l = 0 To 39
                ' Str puts a leading space before non-negative numbers, and Trim removes it. For
                ' example, Str(7) gives " 7", so the column name becomes "Check7" rather than
                ' "Check 7".
                Users_Check(l) = GDR("Check" & Trim(Str(l)))
            Next

            Kind.Text = To_English(GDR("Kind"))
            SGroup.Text = GDR("SGroup")
            Stock.Text = GDR("Stock")
            Digits.Text = GDR("Digits")

            Money.Text = GDR("Money")
            ' The mapping is crossed by name: the Money1 box takes the SalePriceE column, while
            ' the SalePriceE box takes the SalePrice column.
            Money1.Text = GDR("SalePriceE")
            SalePriceE.Text = To_English(GDR("SalePrice"))
            PurPriceE.Text = To_English(GDR("PurPrice"))

            Code1.Text = GDR("Code1")
            Code2.Text = GDR("Code2")
            Code3.Text = GDR("Code3")
            Code4.Text = GDR("Code4")
            Code7.Text = GDR("Code7")
            Code8.Text = GDR("Code8")
            Code9.Text = GDR("Code9")
            Code10.Text = GDR("Code10")
            Code11.Text = GDR("Code11")
            Code12.Text = GDR("Code12")
            Code13.Text = GDR("Code13")
            Code14.Text = GDR("Code14")

            Name1.Text = GDR("Name1")
            Name2.Text = GDR("Name2")
            Name3.Text = GDR("Name3")
            Name4.Text = GDR("Name4")
            Name7.Text = GDR("Name7")
            Name8.Text = GDR("Name8")
            Name9.Text = GDR("Name9")
            Name10.Text = GDR("Name10")
            Name11.Text = GDR("Name11")
            Name12.Text = GDR("Name12")
            Name13.Text = GDR("Name13")
            Name14.Text = GDR("Name14")

            Title1.Text = GDR("Title1")
            Title2.Text = GDR("Title2")
            Title3.Text = GDR("Title3")
            SDataBase.Text = GDR("SDataBase")

            ' The reader is closed before GSQLCmd runs its next query, because an open data reader
            ' keeps the connection busy for another ExecuteReader.
            GDR.Close()

            GSQLCmd.CommandText = "SELECT * FROM [Others] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()

            Text01.Text = (GDR("Text01"))
            Text02.Text = (GDR("Text02"))
            ' Only Text03 goes through Val, so the box shows the numeric part of the stored text.
            ' For example, "12abc" becomes 12 and "" becomes 0.
            Text03.Text = Val(GDR("Text03"))
            Text04.Text = (GDR("Text04"))
            Text05.Text = (GDR("Text05"))
            Text06.Text = (GDR("Text06"))

            GDR.Close()

            GSQLCmd.CommandText = "SELECT * FROM [Emp_Users] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            ' The loop starts at 1 and reads columns U1 to U100, so element 0 of Users_EmpChk is
            ' never loaded from the database. The mappings below use indexes 81 to 100.
            Array.Clear(Users_EmpChk, 0, Users_EmpChk.Length)
            Dim h As Integer
            For h = 1 To 100
                Users_EmpChk(h) = GDR("U" & Convert.ToString(h))
            Next
            GDR.Close()

        ElseIf DatabaseType = DBType.Access Then

            ' The Access branch runs the same three queries in the same order through AccessCmd
            ' and AccessDR, and fills the same fields as the SQL Server branch.
            AccessCmd.CommandText = "SELECT * FROM [Constants] Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            Array.Clear(Users_Check, 0, Users_Check.Length)
            Dim j As Integer
            For j = 0 To 39
                Users_Check(j) = AccessDR("Check" & Trim(Str(j)))
            Next

            Kind.Text = To_English(AccessDR("Kind"))
            SGroup.Text = AccessDR("SGroup")
            Stock.Text = AccessDR("Stock")
            Digits.Text = AccessDR("Digits")
            Money.Text = AccessDR("Money")
            Money1.Text = AccessDR("SalePriceE")
            SalePriceE.Text = To_English(AccessDR("SalePrice"))
            PurPriceE.Text = To_English(AccessDR("PurPrice"))

            Code1.Text = AccessDR("Code1")
            Code2.Text = AccessDR("Code2")
            Code3.Text = AccessDR("Code3")
            Code4.Text = AccessDR("Code4")
            Code7.Text = AccessDR("Code7")
            Code8.Text = AccessDR("Code8")
            Code9.Text = AccessDR("Code9")
            Code10.Text = AccessDR("Code10")
            Code11.Text = AccessDR("Code11")
            Code12.Text = AccessDR("Code12")
            Code13.Text = AccessDR("Code13")
            Code14.Text = AccessDR("Code14")

            Name1.Text = AccessDR("Name1")
            Name2.Text = AccessDR("Name2")
            Name3.Text = AccessDR("Name3")
            Name4.Text = AccessDR("Name4")
            Name7.Text = AccessDR("Name7")
            Name8.Text = AccessDR("Name8")
            Name9.Text = AccessDR("Name9")
            Name10.Text = AccessDR("Name10")
            Name11.Text = AccessDR("Name11")
            Name12.Text = AccessDR("Name12")
            Name13.Text = AccessDR("Name13")
            Name14.Text = AccessDR("Name14")

            Title1.Text = AccessDR("Title1")
            Title2.Text = AccessDR("Title2")
            Title3.Text = AccessDR("Title3")

            SDataBase.Text = AccessDR("SDataBase")
            AccessDR.Close()

            AccessCmd.CommandText = "SELECT * FROM [Others] Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()

            Text01.Text = (AccessDR("Text01"))
            Text02.Text = (AccessDR("Text02"))
            Text03.Text = Val(AccessDR("Text03"))
            Text04.Text = (AccessDR("Text04"))
            Text05.Text = (AccessDR("Text05"))
            Text06.Text = (AccessDR("Text06"))

            AccessDR.Close()

            AccessCmd.CommandText = "SELECT * FROM [Emp_Users] Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            Array.Clear(Users_EmpChk, 0, Users_EmpChk.Length)
            Dim z4 As Integer
            For z4 = 1 To 100
                Users_EmpChk(z4) = AccessDR("U" & Convert.ToString(z4))
            Next
            AccessDR.Close()

        ElseIf DatabaseType = DBType.MySQL Then

            ' The MySQL text leaves out the square brackets; the table and column names are the
            ' same as in the other two branches.
            MySQLCmd.CommandText = "SELECT * FROM Constants Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()

            Array.Clear(Users_Check, 0, Users_Check.Length)
            Dim l As Integer
            For l = 0 To 39
                Users_Check(l) = MyDR("Check" & Trim(Str(l)))
            Next

            Kind.Text = To_English(MyDR("Kind"))
            SGroup.Text = MyDR("SGroup")
            Stock.Text = MyDR("Stock")
            Digits.Text = MyDR("Digits")

            Money.Text = MyDR("Money")
            Money1.Text = MyDR("SalePriceE")
            SalePriceE.Text = To_English(MyDR("SalePrice"))
            PurPriceE.Text = To_English(MyDR("PurPrice"))

            Code1.Text = MyDR("Code1")
            Code2.Text = MyDR("Code2")
            Code3.Text = MyDR("Code3")
            Code4.Text = MyDR("Code4")
            Code7.Text = MyDR("Code7")
            Code8.Text = MyDR("Code8")
            Code9.Text = MyDR("Code9")
            Code10.Text = MyDR("Code10")
            Code11.Text = MyDR("Code11")
            Code12.Text = MyDR("Code12")
            Code13.Text = MyDR("Code13")
            Code14.Text = MyDR("Code14")

            Name1.Text = MyDR("Name1")
            Name2.Text = MyDR("Name2")
            Name3.Text = MyDR("Name3")
            Name4.Text = MyDR("Name4")
            Name7.Text = MyDR("Name7")
            Name8.Text = MyDR("Name8")
            Name9.Text = MyDR("Name9")
            Name10.Text = MyDR("Name10")
            Name11.Text = MyDR("Name11")
            Name12.Text = MyDR("Name12")
            Name13.Text = MyDR("Name13")
            Name14.Text = MyDR("Name14")

            Title1.Text = MyDR("Title1")
            Title2.Text = MyDR("Title2")
            Title3.Text = MyDR("Title3")

            SDataBase.Text = MyDR("SDataBase")
            MyDR.Close()

            MySQLCmd.CommandText = "SELECT * FROM Others Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()

            Text01.Text = (MyDR("Text01"))
            Text02.Text = (MyDR("Text02"))
            Text03.Text = Val(MyDR("Text03"))
            Text04.Text = (MyDR("Text04"))
            Text05.Text = (MyDR("Text05"))
            Text06.Text = (MyDR("Text06"))

            MyDR.Close()

            MySQLCmd.CommandText = "SELECT * FROM Emp_Users Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            Array.Clear(Users_EmpChk, 0, Users_EmpChk.Length)
            Dim z1 As Integer
            For z1 = 1 To 100
                Users_EmpChk(z1) = MyDR("U" & Convert.ToString(z1))
            Next
            MyDR.Close()
        End If

        ' Only some flags have their own check box. The remaining ones are shown as items in
        ' List1, List2 and List3 below. The check box number matches the flag index, for example
        ' Check28 shows Users_Check(28).
        Check0.Checked = Users_Check(0)
        Check1.Checked = Users_Check(1)
        Check2.Checked = Users_Check(2)
        Check3.Checked = Users_Check(3)
        Check4.Checked = Users_Check(4)
        Check5.Checked = Users_Check(5)
        Check9.Checked = Users_Check(9)
        Check10.Checked = Users_Check(10)
        Check11.Checked = Users_Check(11)
        Check12.Checked = Users_Check(12)
        Check23.Checked = Users_Check(23)
        Check24.Checked = Users_Check(24)
        Check28.Checked = Users_Check(28)
        Check29.Checked = Users_Check(29)
        Check33.Checked = Users_Check(33)
        Check34.Checked = Users_Check(34)
        Check36.Checked = Users_Check(36)
        Check37.Checked = Users_Check(37)

        ' Here the list position does not follow the flag number: item 0 shows flag 26 and item 2
        ' shows flag 8. These lines are the only link between a list position and its flag, so
        ' adding or reordering items in List1 changes which flag each item shows.
        List1.SetItemChecked(0, Users_Check(26))
        List1.SetItemChecked(1, Users_Check(25))
        List1.SetItemChecked(2, Users_Check(8))
        List1.SetItemChecked(3, Users_Check(7))
        List1.SetItemChecked(4, Users_Check(20))
        List1.SetItemChecked(5, Users_Check(17))
        List1.SetItemChecked(6, Users_Check(6))
        List1.SetItemChecked(7, Users_Check(16))

        List2.SetItemChecked(0, Users_Check(15))
        List2.SetItemChecked(1, Users_Check(19))
        List2.SetItemChecked(2, Users_Check(18))
        List2.SetItemChecked(3, Users_Check(22))
        List2.SetItemChecked(4, Users_Check(21))
        ' List2 mixes two sources: items 0 to 4 come from the Constants flags and items 5 to 8
        ' come from the Emp_Users flags.
        List2.SetItemChecked(5, Users_EmpChk(99))
        List2.SetItemChecked(6, Users_EmpChk(95))
        List2.SetItemChecked(7, Users_EmpChk(87))
        List2.SetItemChecked(8, Users_EmpChk(94))

        ' In List3, items 7 and 8 come from Users_Check and every other item comes from
        ' Users_EmpChk. Index 89 is not shown in any list.
        List3.SetItemChecked(0, Users_EmpChk(96))
        List3.SetItemChecked(1, Users_EmpChk(98))
        List3.SetItemChecked(2, Users_EmpChk(100))
        List3.SetItemChecked(3, Users_EmpChk(97))
        List3.SetItemChecked(4, Users_EmpChk(92))
        List3.SetItemChecked(5, Users_EmpChk(91))
        List3.SetItemChecked(6, Users_EmpChk(90))
        List3.SetItemChecked(7, Users_Check(27))
        List3.SetItemChecked(8, Users_Check(35))
        List3.SetItemChecked(9, Users_EmpChk(93))

        List3.SetItemChecked(10, Users_EmpChk(81))
        List3.SetItemChecked(11, Users_EmpChk(82))
        List3.SetItemChecked(12, Users_EmpChk(83))
        List3.SetItemChecked(13, Users_EmpChk(84))
        List3.SetItemChecked(14, Users_EmpChk(85))
        List3.SetItemChecked(15, Users_EmpChk(86))
        List3.SetItemChecked(16, Users_EmpChk(88))

        ' Setting numbers 1 to 10 and 13 to 19 are read; 11 and 12 are skipped. Later lines read
        ' values back from the variables passed here, for example Users_ACC_T_Year is copied to a
        ' text box. The code therefore relies on Read_ACC_T writing through its arguments. When a
        ' property such as a Text is passed ByRef, VB writes the result back to that property
        ' after the call.
        Call Read_ACC_T(1, 0, ACC_T_Users_Header0.Text, "", Users_ACC_T_Scale_Type)
        Call Read_ACC_T(2, 0, ACC_T_Users_Header1.Text, "", Users_ACC_T_BarCode1)
        Call Read_ACC_T(3, 0, ACC_T_Users_Header2.Text, "", Users_ACC_T_BarCode2)
        Call Read_ACC_T(4, 0, ACC_T_Users_Header3.Text, "", Users_ACC_T_BarCode3)
        Call Read_ACC_T(5, 0, ACC_T_Users_Header4.Text, "", Users_ACC_T_BarCode4)
        Call Read_ACC_T(6, 0, ACC_T_Users_Footer0.Text, "", Users_ACC_T_BarCode5)
        Call Read_ACC_T(7, 0, ACC_T_Users_Footer1.Text, "", Users_ACC_T_BarCode6)
        Call Read_ACC_T(8, 0, ACC_T_Users_Footer2.Text, "", Users_ACC_T_BarCode7)
        ' Setting 9 passes a text box's Text in the last slot, where the other calls pass a
        ' variable or 0.
        Call Read_ACC_T(9, Users_ACC_T_Year, ACC_T_Users_Footer3.Text, "", txtUsers_ACC_T_VAT.Text)
        Call Read_ACC_T(10, Users_ACC_T_InvDigit, ACC_T_Users_Footer4.Text, txtUsers_ACC_T_Part.Text, 0)
        Call Read_ACC_T(13, Users_ACC_T_ACC_A, Users_Name15, Users_Code15, 0)
        Call Read_ACC_T(14, 0, txtUsers_ACC_T_FromPassword.Text, txtUsers_ACC_T_FromEmail.Text, 0)
        Call Read_ACC_T(15, 0, txtUsers_ACC_T_ToEmail.Text, Users_ACC_T_EmailType, 0)

        ' These copies show values that the Read_ACC_T calls above have just filled, so they must
        ' stay after those calls.
        txtUsers_ACC_T_Year.Text = Users_ACC_T_Year
        txtUsers_ACC_T_ACC_A.Text = Users_ACC_T_ACC_A
        txtUsers_ACC_T_InvDigit.Text = Users_ACC_T_InvDigit

        ' Any value other than "Outlook", including an empty one, selects Option2.
        If Users_ACC_T_EmailType = "Outlook" Then
            Option1.Checked = True
        Else
            Option2.Checked = True
        End If

        txtUsers_ACC_T_BarCode1.Text = Users_ACC_T_BarCode1
        txtUsers_ACC_T_BarCode2.Text = Users_ACC_T_BarCode2
        txtUsers_ACC_T_BarCode3.Text = Users_ACC_T_BarCode3
        txtUsers_ACC_T_BarCode4.Text = Users_ACC_T_BarCode4
        txtUsers_ACC_T_BarCode5.Text = Users_ACC_T_BarCode5
        txtUsers_ACC_T_BarCode6.Text = Users_ACC_T_BarCode6
        txtUsers_ACC_T_BarCode7.Text = Users_ACC_T_BarCode7

        ' A scale type of 0 or 1 selects one of the two radio buttons. Any other value leaves both
        ' as they were, because neither is cleared in this method.
        If Users_ACC_T_Scale_Type = 0 Then
            txtUsers_ACC_T_Scale_Type1.Checked = True
        End If

        If Users_ACC_T_Scale_Type = 1 Then
            txtUsers_ACC_T_Scale_Type2.Checked = True
        End If

        ' Settings 16 to 19 fill the welcome, port, amount-due, currency, total and change texts
        ' directly. They also fill Users_ACC_T_Pole and Users_ACC_T_MaxChar, which the lines below
        ' display.
        Call Read_ACC_T(16, Users_ACC_T_Pole, txtUsers_ACC_T_WelcomeText.Text, txtUsers_ACC_T_ComPort.Text, 0)
        Call Read_ACC_T(17, Users_ACC_T_MaxChar, txtUsers_ACC_T_AmountDueText.Text, txtUsers_ACC_T_Currency.Text, 0)
        Call Read_ACC_T(18, 0, txtUsers_ACC_T_TotalText.Text, "", 0)
        Call Read_ACC_T(19, 0, txtUsers_ACC_T_ChangeText.Text, "", 0)

        ' This copy depends on setting 17 having filled Users_ACC_T_MaxChar just above.
        txtUsers_ACC_T_MaxChar.Text = Users_ACC_T_MaxChar

        ' Any nonzero value checks the box. For example, a value of 2 gives Checked = True, and
        ' only 0 leaves it unchecked.
        If Users_ACC_T_Pole = 0 Then
            txtUsers_ACC_T_Pole.Checked = False
        Else
            txtUsers_ACC_T_Pole.Checked = True
        End If

    End Sub

End Class
