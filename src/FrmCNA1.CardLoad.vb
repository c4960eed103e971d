' Read_Card loads the record numbered NumRec into the form. It first zeroes the ListNum counters,
' clears the Users_Check and Users_EmpChk flag arrays and blanks every loaded text field. It then
' reads the Constants, Others and Emp_Users rows through whichever provider DatabaseType selects,
' copying columns into text boxes and the two arrays. Next it copies fixed array entries onto
' individual check boxes and items of List1, List2 and List3. Finally it calls Read_ACC_T for
' settings records 1–10 and 13–19 and copies the Users_ACC_T_ fields that follow those calls into
' text boxes, option buttons and the pole check box.
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.Compatibility
Imports System.Management

Partial Public Class FrmCNA1
    Inherits System.Windows.Forms.Form

    Private Sub Read_Card()
        ' Because of this statement, any line that raises an error is skipped and the next one
        ' runs. If a query returns no row, Read returns False, every Item call fails, and the
        ' fields keep the blanks set below. A DBNull column assigned to a Text property also fails
        ' conversion and is skipped.
        On Error Resume Next
        Dim I As Integer
#Region "Reset"
        ' Every counter from 1 to 14 is zeroed; only the order of the statements is irregular.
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
        ' The arrays are reset to their element type's default value. Without this, a failed read
        ' would leave flags from the previously loaded record, because the loops below only
        ' overwrite entries whose read succeeds.
        Array.Clear(Users_Check, 0, Users_Check.Length)
        Array.Clear(Users_EmpChk, 0, Users_EmpChk.Length)
#End Region
#Region "Setting Stock Header"
        ' Every loaded field is cleared first, so a failed read leaves it empty instead of showing
        ' the previously loaded record.
        Code1.Text = ""
        ' Only codes and names 1–4 and 7–14 are cleared here and loaded below.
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

        ' These fields, and the stock, money, price and title fields after them, are filled from
        ' the Constants and Others rows. They are cleared for the same reason as the codes.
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
        SalePrice.Text = ""
        PurPrice.Text = ""
        Title1.Text = ""
        Title2.Text = ""
        Title3.Text = ""
        SDataBase.Text = ""

#End Region
#Region "Read Stock Table"
        ' The three branches run the same three queries and column mappings and differ only in
        ' provider objects and identifier quoting. A change to one mapping has to be repeated in
        ' all three. If DatabaseType matches none of them, the form stays blank and every flag
        ' stays cleared.
        If DatabaseType = DBType.SqlServer Then
            ' NumRec is concatenated straight into the SQL text, so it must hold a plain number
            ' for the WHERE clause to parse.
            GSQLCmd.CommandText = "SELECT * FROM [Constants] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            ' Only the first returned row is used; later rows with the same Number are ignored.
            GDR.Read()
#Region "Setting Permission"
            ' The column names are Check0 to Check39. Trim is needed because Str gives a positive
            ' number a leading space: Str(7) is " 7", which Trim turns into "7", so the column
            ' read is Check7.
            For I = 0 To 39
                Users_Check(I) = GDR.Item("Check" & Trim(Str(I)))
            Next I
            Kind.Text = GDR.Item("Kind")
            SGroup.Text = GDR.Item("SGroup")
            Stock.Text = GDR.Item("Stock")
            Digits.Text = GDR.Item("Digits")
            Money.Text = GDR.Item("Money")
            Money1.Text = GDR.Item("SalePriceE")
            SalePrice.Text = GDR.Item("SalePrice")
            PurPrice.Text = GDR.Item("PurPrice")
            Code1.Text = GDR.Item("Code1")
            Code2.Text = GDR.Item("Code2")
            Code3.Text = GDR.Item("Code3")
            Code4.Text = GDR.Item("Code4")
            Code7.Text = GDR.Item("Code7")
            Code8.Text = GDR.Item("Code8")
            Code9.Text = GDR.Item("Code9")
            Code10.Text = GDR.Item("Code10")
            Code11.Text = GDR.Item("Code11")
            Code12.Text = GDR.Item("Code12")
            Code13.Text = GDR.Item("Code13")
            Code14.Text = GDR.Item("Code14")
            Name1.Text = GDR.Item("Name1")
            Name2.Text = GDR.Item("Name2")
            Name3.Text = GDR.Item("Name3")
            Name4.Text = GDR.Item("Name4")
            Name7.Text = GDR.Item("Name7")
            Name8.Text = GDR.Item("Name8")
            Name9.Text = GDR.Item("Name9")
            Name10.Text = GDR.Item("Name10")
            Name11.Text = GDR.Item("Name11")
            Name12.Text = GDR.Item("Name12")
            Name13.Text = GDR.Item("Name13")
            Name14.Text = GDR.Item("Name14")
            Title1.Text = GDR.Item("Title1")
            Title2.Text = GDR.Item("Title2")
            Title3.Text = GDR.Item("Title3")
            SDataBase.Text = GDR.Item("SDataBase")
            ' The reader is closed before the same command runs its next query. An open reader on
            ' the connection would make the following ExecuteReader fail, and that whole block
            ' would then be skipped.
            GDR.Close()
#End Region

            GSQLCmd.CommandText = "SELECT * FROM [Others] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
#Region "Setting Prices"
            Text01.Text = GDR.Item("Text01")
            Text02.Text = GDR.Item("Text02")
            ' Only this field is passed through Val, so it shows just the leading number of the
            ' stored text. For example, "12.5kg" displays as 12.5, and text with no leading digits
            ' displays as 0.
            Text03.Text = Val(GDR.Item("Text03"))
            Text04.Text = GDR.Item("Text04")
            Text05.Text = GDR.Item("Text05")
            Text06.Text = GDR.Item("Text06")
#End Region
            GDR.Close()

            GSQLCmd.CommandText = "SELECT * FROM [Emp_Users] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
#Region "Setting Prices"
            ' The Emp_Users columns are U1 to U100, so the array is filled from index 1 and index
            ' 0 keeps its cleared value. Convert.ToString adds no leading space, so no Trim is
            ' needed here.
            For I = 1 To 100
                Users_EmpChk(I) = GDR.Item("U" & Convert.ToString(I))
            Next I
#End Region
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            ' This is the Access branch. It uses the same bracketed table names and the same
            ' column-to-field mapping as the SQL Server branch.
            AccessCmd.CommandText = "SELECT * FROM [Constants] Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
#Region "Setting Permission"
            For I = 0 To 39
                Users_Check(I) = AccessDR.Item("Check" & Trim(Str(I)))
            Next I
            Kind.Text = AccessDR.Item("Kind")
            SGroup.Text = AccessDR.Item("SGroup")
            Stock.Text = AccessDR.Item("Stock")
            Digits.Text = AccessDR.Item("Digits")
            Money.Text = AccessDR.Item("Money")
            Money1.Text = AccessDR.Item("SalePriceE")
            SalePrice.Text = AccessDR.Item("SalePrice")
            PurPrice.Text = AccessDR.Item("PurPrice")
            Code1.Text = AccessDR.Item("Code1")
            Code2.Text = AccessDR.Item("Code2")
            Code3.Text = AccessDR.Item("Code3")
            Code4.Text = AccessDR.Item("Code4")
            Code7.Text = AccessDR.Item("Code7")
            Code8.Text = AccessDR.Item("Code8")
            Code9.Text = AccessDR.Item("Code9")
            Code10.Text = AccessDR.Item("Code10")
            Code11.Text = AccessDR.Item("Code11")
            Code12.Text = AccessDR.Item("Code12")
            Code13.Text = AccessDR.Item("Code13")
            Code14.Text = AccessDR.Item("Code14")
            Name1.Text = AccessDR.Item("Name1")
            Name2.Text = AccessDR.Item("Name2")
            Name3.Text = AccessDR.Item("Name3")
            Name4.Text = AccessDR.Item("Name4")
            Name7.Text = AccessDR.Item("Name7")
            Name8.Text = AccessDR.Item("Name8")
            Name9.Text = AccessDR.Item("Name9")
            Name10.Text = AccessDR.Item("Name10")
            Name11.Text = AccessDR.Item("Name11")
            Name12.Text = AccessDR.Item("Name12")
            Name13.Text = AccessDR.Item("Name13")
            Name14.Text = AccessDR.Item("Name14")
            Title1.Text = AccessDR.Item("Title1")
            Title2.Text = AccessDR.Item("Title2")
            Title3.Text = AccessDR.Item("Title3")
            SDataBase.Text = AccessDR.Item("SDataBase")
            AccessDR.Close()
#End Region

            AccessCmd.CommandText = "SELECT * FROM [Others] Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
#Region "Setting Prices"
            Text01.Text = AccessDR.Item("Text01")
            Text02.Text = AccessDR.Item("Text02")
            Text03.Text = Val(AccessDR.Item("Text03"))
            Text04.Text = AccessDR.Item("Text04")
            Text05.Text = AccessDR.Item("Text05")
            Text06.Text = AccessDR.Item("Text06")
#End Region
            AccessDR.Close()

            AccessCmd.CommandText = "SELECT * FROM [Emp_Users] Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
#Region "Setting Prices"
            For I = 1 To 100
                Users_EmpChk(I) = AccessDR.Item("U" & Convert.ToString(I))
            Next I
#End Region
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            ' The MySQL branch writes table and column names without square brackets, which MySQL
            ' does not accept as identifier quotes. The column mapping is otherwise identical.
            MySQLCmd.CommandText = "SELECT * FROM Constants Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
#Region "Setting Permission"
            For I = 0 To 39
                Users_Check(I) = MyDR.Item("Check" & Trim(Str(I)))
            Next I
            Kind.Text = MyDR.Item("Kind")
            SGroup.Text = MyDR.Item("SGroup")
            Stock.Text = MyDR.Item("Stock")
            Digits.Text = MyDR.Item("Digits")
            Money.Text = MyDR.Item("Money")
            Money1.Text = MyDR.Item("SalePriceE")
            SalePrice.Text = MyDR.Item("SalePrice")
            PurPrice.Text = MyDR.Item("PurPrice")
            Code1.Text = MyDR.Item("Code1")
            Code2.Text = MyDR.Item("Code2")
            Code3.Text = MyDR.Item("Code3")
            Code4.Text = MyDR.Item("Code4")
            Code7.Text = MyDR.Item("Code7")
            Code8.Text = MyDR.Item("Code8")
            Code9.Text = MyDR.Item("Code9")
            Code10.Text = MyDR.Item("Code10")
            Code11.Text = MyDR.Item("Code11")
            Code12.Text = MyDR.Item("Code12")
            Code13.Text = MyDR.Item("Code13")
            Code14.Text = MyDR.Item("Code14")
            Name1.Text = MyDR.Item("Name1")
            Name2.Text = MyDR.Item("Name2")
            Name3.Text = MyDR.Item("Name3")
            Name4.Text = MyDR.Item("Name4")
            Name7.Text = MyDR.Item("Name7")
            Name8.Text = MyDR.Item("Name8")
            Name9.Text = MyDR.Item("Name9")
            Name10.Text = MyDR.Item("Name10")
            Name11.Text = MyDR.Item("Name11")
            Name12.Text = MyDR.Item("Name12")
            Name13.Text = MyDR.Item("Name13")
            Name14.Text = MyDR.Item("Name14")
            Title1.Text = MyDR.Item("Title1")
            Title2.Text = MyDR.Item("Title2")
            Title3.Text = MyDR.Item("Title3")
            SDataBase.Text = MyDR.Item("SDataBase")
            MyDR.Close()
#End Region

            MySQLCmd.CommandText = "SELECT * FROM Others Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
#Region "Setting Prices"
            Text01.Text = MyDR.Item("Text01")
            Text02.Text = MyDR.Item("Text02")
            Text03.Text = Val(MyDR.Item("Text03"))
            Text04.Text = MyDR.Item("Text04")
            Text05.Text = MyDR.Item("Text05")
            Text06.Text = MyDR.Item("Text06")
#End Region
            MyDR.Close()

            MySQLCmd.CommandText = "SELECT * FROM Emp_Users Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
#Region "Setting Prices"
            For I = 1 To 100
                Users_EmpChk(I) = MyDR.Item("U" & Convert.ToString(I))
            Next I
#End Region
            MyDR.Close()
        End If
#End Region
#Region "Setting List1"
        ' Each control is tied to one fixed flag index, and the indices are not sequential.
        ' Indices 13, 14, 30–32, 38 and 39 of Users_Check are not shown on any control in this
        ' method.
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


        ' Item positions map to flags out of order; for example, List1 item 0 shows
        ' Users_Check(26) and item 1 shows Users_Check(25). Reordering the list items means
        ' changing these pairs. If a list has fewer items than an index used here, that call fails
        ' and is skipped.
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

        ' From here on, most list items reflect Users_EmpChk, which is filled from the U columns.
        ' The exceptions are List3 items 7 and 8, which still read Users_Check(27) and
        ' Users_Check(35).
        List2.SetItemChecked(5, Users_EmpChk(99))
        List2.SetItemChecked(6, Users_EmpChk(95))

        List2.SetItemChecked(7, Users_EmpChk(87))
        List2.SetItemChecked(8, Users_EmpChk(94))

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
#End Region
#Region "Setting Header"
        ' The first argument is a settings record number; 11 and 12 are not requested. Where a
        ' slot is not used, the calls pass literal "" or 0. Some calls pass a control's Text
        ' property. If Read_ACC_T declares that parameter ByRef, VB copies the result back into
        ' the property when the call returns.
        Call Read_ACC_T(1, 0, ACC_T_Users_Header0.Text, "", Users_ACC_T_Scale_Type)
        Call Read_ACC_T(2, 0, ACC_T_Users_Header1.Text, "", Users_ACC_T_BarCode1)
        Call Read_ACC_T(3, 0, ACC_T_Users_Header2.Text, "", Users_ACC_T_BarCode2)
        Call Read_ACC_T(4, 0, ACC_T_Users_Header3.Text, "", Users_ACC_T_BarCode3)
        Call Read_ACC_T(5, 0, ACC_T_Users_Header4.Text, "", Users_ACC_T_BarCode4)
#End Region
#Region "Setting Footer"
        ' The calls for records 6–8 pass the BarCode5 to BarCode7 fields, which are shown in text
        ' boxes further down.
        Call Read_ACC_T(6, 0, ACC_T_Users_Footer0.Text, "", Users_ACC_T_BarCode5)
        Call Read_ACC_T(7, 0, ACC_T_Users_Footer1.Text, "", Users_ACC_T_BarCode6)
        Call Read_ACC_T(8, 0, ACC_T_Users_Footer2.Text, "", Users_ACC_T_BarCode7)
        ' Record 9 passes Users_ACC_T_Year in its second slot and the VAT text box in its last
        ' slot. Record 10 passes Users_ACC_T_InvDigit and the Part text box. Both fields are
        ' copied into their own text boxes below.
        Call Read_ACC_T(9, Users_ACC_T_Year, ACC_T_Users_Footer3.Text, "", txtUsers_ACC_T_VAT.Text)
        Call Read_ACC_T(10, Users_ACC_T_InvDigit, ACC_T_Users_Footer4.Text, txtUsers_ACC_T_Part.Text, 0)
#End Region
        ' Record 13 passes Users_ACC_T_ACC_A, Users_Name15 and Users_Code15, none of which are
        ' bound to a control in this method except ACC_A.
        Call Read_ACC_T(13, Users_ACC_T_ACC_A, Users_Name15, Users_Code15, 0)

        Call Read_ACC_T(14, 0, txtUsers_ACC_T_FromPassword.Text, txtUsers_ACC_T_FromEmail.Text, 0)

        ' Users_ACC_T_EmailType, passed here, is tested right after, so this call must run before
        ' the option buttons are set.
        Call Read_ACC_T(15, 0, txtUsers_ACC_T_ToEmail.Text, Users_ACC_T_EmailType, 0)

        ' These copies run only after the Read_ACC_T calls above. Moving them earlier would show
        ' the values the fields held before this load.
        txtUsers_ACC_T_Year.Text = Users_ACC_T_Year
        txtUsers_ACC_T_ACC_A.Text = Users_ACC_T_ACC_A
        txtUsers_ACC_T_InvDigit.Text = Users_ACC_T_InvDigit

        ' Only the exact text Outlook selects Option1. Any other value, including an empty one,
        ' selects Option2.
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

        ' A scale type of 0 or 1 checks the matching button. Any other value checks neither, and
        ' neither is cleared here, so whatever was selected before stays.
        If Users_ACC_T_Scale_Type = 0 Then txtUsers_ACC_T_Scale_Type1.Checked = True
        If Users_ACC_T_Scale_Type = 1 Then txtUsers_ACC_T_Scale_Type2.Checked = True
        ' Records 16 and 17 pass Users_ACC_T_Pole and Users_ACC_T_MaxChar, which are used below.
        ' These calls must therefore stay ahead of the MaxChar copy and the pole test.
        Call Read_ACC_T(16, Users_ACC_T_Pole, txtUsers_ACC_T_WelcomeText.Text, txtUsers_ACC_T_ComPort.Text, 0)
        Call Read_ACC_T(17, Users_ACC_T_MaxChar, txtUsers_ACC_T_AmountDueText.Text, txtUsers_ACC_T_Currency.Text, 0)
        Call Read_ACC_T(18, 0, txtUsers_ACC_T_TotalText.Text, "", 0)
        Call Read_ACC_T(19, 0, txtUsers_ACC_T_ChangeText.Text, "", 0)

        ' MaxChar is shown through the default numeric-to-string conversion, so a value of 20
        ' displays as 20.
        txtUsers_ACC_T_MaxChar.Text = Users_ACC_T_MaxChar

        ' Only a pole value of exactly 0 leaves the box unchecked; any other number, such as 1 or
        ' -1, checks it.
        If Users_ACC_T_Pole = 0 Then
            txtUsers_ACC_T_Pole.Checked = False
        Else
            txtUsers_ACC_T_Pole.Checked = True
        End If
    End Sub

End Class
