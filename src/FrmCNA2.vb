''' <summary>
''' Maintains user accounts and their permission flags. Users_List shows the names, and a hidden
''' List_Id holds the matching record numbers. Choosing a user loads columns U1–U169 of Users into
''' CheckList and U1–U100 of Emp_Users into ChkEmpList. List1 picks a permission group; Checks then
''' loads ten shared check boxes from that group's slots, and each box's CheckedChanged handler
''' writes back to the same slot. The arrays are the real state, and S_Save writes them to the
''' database. S_Save creates rows in four tables for a new user and, when the saved user is the one
''' in Users_Number, refreshes the global flag arrays and the SSP filter strings.
''' </summary>
Public Class FrmCNA2

    ''' <summary>
    ''' NumRec is the Number of the user being edited, with 0 meaning a new user that has not been
    ''' saved yet. PassW holds that user's stored password; S_Save replaces it with NewPass only
    ''' when OldPass matches it.
    ''' </summary>
    Dim NumRec As Long = 0, PassW As String = ""
    ''' <summary>
    ''' A list box that is never shown. Item i holds the record Number of the name at item i of
    ''' Users_List, which is how a selected name is turned into a record number.
    ''' </summary>
    Dim List_Id As New System.Windows.Forms.ListBox

    ''' <summary>
    ''' CheckList mirrors columns U1 to U169 of Users, and ChkEmpList mirrors U1 to U100 of
    ''' Emp_Users. Element 0 of either array is not read or written here. S_Save writes these
    ''' arrays, not the check boxes, which only show one group at a time.
    ''' </summary>
    Dim CheckList(169) As Boolean, ChkEmpList(100) As Boolean
    ''' <summary>
    ''' Refills Users_List and List_Id from the Users table, using whichever command object matches
    ''' DatabaseType. A DatabaseType other than the three handled leaves both lists empty. Errors
    ''' are not trapped here, so they reach the caller.
    ''' </summary>
    Private Sub Read_Users()
        ' Both lists are cleared together so that the rows read below start at index 0 in each,
        ' keeping the pairing by index.
        Users_List.Items.Clear() : List_Id.Items.Clear()
        ' Every branch runs the same query through its own engine's command and reader. Only the
        ' objects differ.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM Users"
            GDR = GSQLCmd.ExecuteReader
            While GDR.Read
                ' Number and UserName from the same row are added in the same pass, so item i of
                ' each list describes one user.
                List_Id.Items.Add(GDR.Item("Number"))
                Users_List.Items.Add(GDR.Item("UserName"))
            End While
            ' The reader is closed so the shared command and connection can run the next query.
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM Users"
            AccessDR = AccessCmd.ExecuteReader
            While AccessDR.Read
                List_Id.Items.Add(AccessDR.Item("Number"))
                Users_List.Items.Add(AccessDR.Item("UserName"))
            End While
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM Users"
            MyDR = MySQLCmd.ExecuteReader
            While MyDR.Read
                List_Id.Items.Add(MyDR.Item("Number"))
                Users_List.Items.Add(MyDR.Item("UserName"))
            End While
            MyDR.Close()
        End If
    End Sub
    ''' <summary>
    ''' Saves the user being edited. It creates empty rows for a new user, writes the flag arrays
    ''' into Users and Emp_Users, and refreshes the global copies when the saved user is the one in
    ''' Users_Number. There is no error handler: a failing update goes to the caller, and the
    ''' statements after it, including Close_Net, are skipped.
    ''' </summary>
    Private Sub S_Save()
        ' SRec collects "column = value, " pieces. ChE remembers that rows were just created,
        ' after NumRec has already been replaced. S is the running index into SSP.
        Dim SRec As String = "", ChE As Boolean = False, I As Integer, S As Byte, N As Integer
        Call Open_Net()
        ' NumRec 0 marks the unsaved user set up by CmdNew. Each Add_Rec_Empty call reassigns
        ' NumRec, so the value kept is the one returned for Emp_Users. Every Where clause below
        ' then uses that one number for all four tables.
        If NumRec = 0 Then
            ChE = True
            NumRec = Add_Rec_Empty(2, "Users")
            NumRec = Add_Rec_Empty(4, "Constants")
            NumRec = Add_Rec_Empty(6, "Others")
            NumRec = Add_Rec_Empty(15, "Emp_Users")
        End If
        ' Only for a new user, the Constants row is filled from the current global Users_Check(0)
        ' to Users_Check(39), and its UserName column is set to STitle.
        If ChE Then
            For I = 0 To 39
                If DatabaseType = DBType.SqlServer Then
                    ' Str puts a leading space before positive numbers and Trim removes it, so I =
                    ' 7 gives "[Check7]" rather than "[Check 7]". SQL Server receives the Boolean
                    ' as quoted text, such as [Check7] = 'True'; the other engines receive it
                    ' unquoted.
                    SRec += "[Check" & Trim(Str(I)) & "] = '" & Users_Check(I) & "', "
                Else
                    SRec += "[Check" & Trim(Str(I)) & "] = " & Users_Check(I) & ", "
                End If
            Next
            ' SRec ends with ", ", so adding the [UserName] term last closes the list without a
            ' trailing comma.
            Call Data_UpDate("Constants", SRec & "[UserName] = '" & STitle & "'", " Where [Number] = " & NumRec)
        End If
        ' The password changes only when OldPass equals the stored one. For a new user both are
        ' empty, so NewPass becomes the password. For an existing user with a mistyped OldPass,
        ' the old password is written back unchanged.
        If OldPass.Text = PassW Then PassW = NewPass.Text
        ' On SQL Server each table is written in one statement with quoted 'True'/'False' values.
        ' The other engines get unquoted values, spread over two statements per table.
        If DatabaseType = DBType.SqlServer Then
            SRec = ""
            ' U1 to U168 come from the loop, and U169 is appended last so the list ends without a
            ' comma. For example, CheckList(3) = True gives "[U3] = 'True', ".
            For I = 1 To 168
                SRec += "[U" & Trim(Str(I)) & "] = '" & CheckList(I) & "', "
            Next
            ' UserName and the password are written with single quotes doubled. Code takes
            ' Check0.Checked as 'True' or 'False'.
            Call Data_UpDate("Users", "[UserName] = '" & Replace(UserName.Text, "'", "''") & "', [PassWord] = '" & Replace(PassW, "'", "''") & "', [Code] = '" & Check0.Checked & "', " & SRec & "[U169] = '" & CheckList(169) & "'", " Where [Number] = " & NumRec)
            SRec = ""
            ' Emp_Users follows the same pattern: U1 to U99 from the loop, with U100 closing the
            ' list.
            For I = 1 To 99
                SRec += "[U" & Trim(Str(I)) & "] = '" & ChkEmpList(I) & "', "
            Next
            ' This uses the same NumRec as the Users row, so a user's two flag rows share one
            ' Number.
            Call Data_UpDate("Emp_Users", SRec & "[U100] = '" & ChkEmpList(100) & "'", " Where [Number] = " & NumRec)
        Else
            ' For Access and MySQL the Users columns go out in two UPDATEs, first U1 to U84 and
            ' then U85 to U168.
            SRec = ""
            For I = 1 To 84
                SRec += "[U" & Trim(Str(I)) & "] = " & CheckList(I) & ", "
            Next
            ' Besides its half of the U columns, each statement also writes UserName, PassWord,
            ' Code and U169. The second statement rewrites them with the same values.
            Call Data_UpDate("Users", "[UserName] = '" & Replace(UserName.Text, "'", "''") & "', [PassWord] = '" & Replace(PassW, "'", "''") & "', [Code] = " & Check0.Checked & ", " & SRec & "[U169] = " & CheckList(169), " Where [Number] = " & NumRec)
            SRec = ""
            For I = 85 To 168
                SRec += "[U" & Trim(Str(I)) & "] = " & CheckList(I) & ", "
            Next
            Call Data_UpDate("Users", "[UserName] = '" & Replace(UserName.Text, "'", "''") & "', [PassWord] = '" & Replace(PassW, "'", "''") & "', [Code] = " & Check0.Checked & ", " & SRec & "[U169] = " & CheckList(169), " Where [Number] = " & NumRec)
            SRec = ""
            ' Emp_Users is split the same way, U1 to U84 and then U85 to U99, with U100 in both
            ' statements.
            For I = 1 To 84
                SRec += "[U" & Trim(Str(I)) & "] = " & ChkEmpList(I) & ", "
            Next
            Call Data_UpDate("Emp_Users", SRec & "[U100] = " & ChkEmpList(100), " Where [Number] = " & NumRec)
            SRec = ""
            For I = 85 To 99
                SRec += "[U" & Trim(Str(I)) & "] = " & ChkEmpList(I) & ", "
            Next
            Call Data_UpDate("Emp_Users", SRec & "[U100] = " & ChkEmpList(100), " Where [Number] = " & NumRec)
        End If
        ' The connection is closed before the refresh below, which only touches memory.
        Call Close_Net()
        ' The global copies are refreshed only when the saved user is the one in Users_Number.
        ' Saving any other user leaves them as they were.
        If NumRec = Users_Number Then
            ' S counts the SSP slots filled: 13 indices in the first loop and 3 in the second.
            ' SSP(0) to SSP(15) are therefore rewritten on each such save, always in the same
            ' order.
            S = 0
            Users_UserName = UserName.Text
            ' Users_CheckL(0) takes Code from Check0, while slots 1 to 169 come from CheckList.
            Users_CheckL(0) = Check0.Checked
            For I = 1 To 169
                Users_CheckL(I) = CheckList(I)
                ' For each listed index, an allowed flag stores an empty filter and a denied flag
                ' stores an extra condition on SP. For example, on SQL Server with CheckList(7)
                ' True and CheckList(19) False, SSP(0) = "" and SSP(1) = " And [SP] = 'False'".
                If (I = 7 Or I = 19 Or I = 26 Or I = 36 Or I = 46 Or I = 56 Or I = 66 Or I = 76 Or I = 86 Or I = 96 Or I = 106 Or I = 116 Or I = 126) And Users_CheckL(I) Then : SSP(S) = "" : S += 1
                ElseIf (I = 7 Or I = 19 Or I = 26 Or I = 36 Or I = 46 Or I = 56 Or I = 66 Or I = 76 Or I = 86 Or I = 96 Or I = 106 Or I = 116 Or I = 126) And Not Users_CheckL(I) Then
                    ' SQL Server compares SP against quoted text, Access against an unquoted
                    ' bracketed Boolean, and MySQL against a Boolean without brackets. With any
                    ' other DatabaseType the slot keeps its old string, but S still advances, so
                    ' later slots keep their positions.
                    If DatabaseType = DBType.SqlServer Then : SSP(S) = " And [SP] = 'False'"
                    ElseIf DatabaseType = DBType.Access Then : SSP(S) = " And [SP] = False"
                    ElseIf DatabaseType = DBType.MySQL Then : SSP(S) = " And SP = False"
                    End If : S += 1
                End If
            Next
            ' Emp flags 7, 17 and 36 fill the last three slots, SSP(13) to SSP(15).
            For N = 1 To 100
                ' Users_EmpChk receives all 100 ChkEmpList values, not just the three that produce
                ' filters.
                Users_EmpChk(N) = ChkEmpList(N)
                If (N = 7 Or N = 17 Or N = 36) And Users_EmpChk(N) Then : SSP(S) = "" : S += 1
                ElseIf (N = 7 Or N = 17 Or N = 36) And Not Users_EmpChk(N) Then
                    If DatabaseType = DBType.SqlServer Then : SSP(S) = " And [SP] = 'False'"
                    ElseIf DatabaseType = DBType.Access Then : SSP(S) = " And [SP] = False"
                    ElseIf DatabaseType = DBType.MySQL Then : SSP(S) = " And SP = False"
                    End If : S += 1
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Redraws the ten shared check boxes for the group selected in List1. It sets which boxes are
    ''' visible, their captions, and their Checked states from that group's slots in CheckList or
    ''' ChkEmpList. Setting Checked fires the CheckN_CheckedChanged handlers, which write the same
    ''' value back into the same slot. Redrawing a group therefore leaves the arrays as they were.
    ''' </summary>
    Private Sub Checks()
        ' Cases are matched on item text, and the first item whose text equals List1.Text wins.
        ' With no selection, no Case matches and the boxes stay as they are.
        Select Case List1.Text
            ' Item 0 is backed by ChkEmpList(11) to (20) rather than CheckList. Items 2, 3 and 11
            ' also use ChkEmpList, and every other item uses CheckList.
            Case List1.Items(0) 'جدول بطاقات الزبائن
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "طباعة" : Check6.Text = "قراءة الأرصدة"
                Check7.Text = "الخاصة" : Check8.Text = "بشكل جدول" : Check9.Text = "" : Check10.Text = ""
                If ChkEmpList(11) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If ChkEmpList(12) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If ChkEmpList(13) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If ChkEmpList(14) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                If ChkEmpList(15) Then : Check5.Checked = True : Else : Check5.Checked = False : End If
                If ChkEmpList(16) Then : Check6.Checked = True : Else : Check6.Checked = False : End If
                ' ChkEmpList(17), shown here in Check7, is one of the three Emp flags S_Save turns
                ' into SSP filters.
                If ChkEmpList(17) Then : Check7.Checked = True : Else : Check7.Checked = False : End If
                If ChkEmpList(18) Then : Check8.Checked = True : Else : Check8.Checked = False : End If
                ' Check9 and Check10 are hidden for this group but still receive ChkEmpList(19)
                ' and (20), and their handlers write those slots back.
                If ChkEmpList(19) Then : Check9.Checked = True : Else : Check9.Checked = False : End If
                If ChkEmpList(20) Then : Check10.Checked = True : Else : Check10.Checked = False : End If
                'جدول بطاقات الموردون
            Case List1.Items(1)
                ' Item 1 loads CheckList(1) to (10) into all ten boxes, although Check9 and
                ' Check10 are hidden. CheckList(7), in Check7, is one of the SSP filter indices.
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "طباعة" : Check6.Text = "قراءة الأرصدة"
                Check7.Text = "الخاصة" : Check8.Text = "بشكل جدول" : Check9.Text = "" : Check10.Text = ""
                If CheckList(1) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(2) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If CheckList(3) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If CheckList(4) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                If CheckList(5) Then : Check5.Checked = True : Else : Check5.Checked = False : End If
                If CheckList(6) Then : Check6.Checked = True : Else : Check6.Checked = False : End If
                If CheckList(7) Then : Check7.Checked = True : Else : Check7.Checked = False : End If
                If CheckList(8) Then : Check8.Checked = True : Else : Check8.Checked = False : End If
                If CheckList(9) Then : Check9.Checked = True : Else : Check9.Checked = False : End If
                If CheckList(10) Then : Check10.Checked = True : Else : Check10.Checked = False : End If
                'جدول بطاقات البائعين
            Case List1.Items(2)
                ' Item 2 uses ChkEmpList(1) to (10) and shows six boxes. ChkEmpList(7) goes into
                ' the hidden Check7 and still feeds an SSP filter.
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "طباعة" : Check6.Text = "بشكل جدول"
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If ChkEmpList(1) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If ChkEmpList(2) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If ChkEmpList(3) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If ChkEmpList(4) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                If ChkEmpList(5) Then : Check5.Checked = True : Else : Check5.Checked = False : End If
                If ChkEmpList(6) Then : Check6.Checked = True : Else : Check6.Checked = False : End If
                If ChkEmpList(7) Then : Check7.Checked = True : Else : Check7.Checked = False : End If
                If ChkEmpList(8) Then : Check8.Checked = True : Else : Check8.Checked = False : End If
                If ChkEmpList(9) Then : Check9.Checked = True : Else : Check9.Checked = False : End If
                If ChkEmpList(10) Then : Check10.Checked = True : Else : Check10.Checked = False : End If
                'جدول بطاقات المسارات
            Case List1.Items(3)
                ' Item 3 shows five boxes backed by ChkEmpList(21) to (25). Check6 to Check10 are
                ' not loaded and keep the previous group's states. Their handlers have no branch
                ' for this item, so those stale states are never written anywhere.
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = True : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "طباعة" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If ChkEmpList(21) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If ChkEmpList(22) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If ChkEmpList(23) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If ChkEmpList(24) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                If ChkEmpList(25) Then : Check5.Checked = True : Else : Check5.Checked = False : End If
                'جدول بطاقات المجموعات
            Case List1.Items(4)
                ' Items 4, 5, 7 and 8 each show four boxes over four consecutive CheckList slots:
                ' 135–138, 131–134, 139–142 and 147–150. Check5 to Check10 keep earlier states,
                ' and their handlers have no branch for these items.
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(135) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(136) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If CheckList(137) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If CheckList(138) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                'جدول بطاقات المستودعات
            Case List1.Items(5)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(131) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(132) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If CheckList(133) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If CheckList(134) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                'جدول بطاقات المواد والأصناف
            Case List1.Items(6)
                ' Item 6 uses all ten boxes over CheckList(11) to (20). CheckList(19), shown in
                ' Check9, is among the indices S_Save turns into SSP filters.
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True : Check10.Visible = True
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "طباعة" : Check6.Text = "قراءة الأرصدة"
                Check7.Text = "قراءة أسعار الشراء" : Check8.Text = "قراءة أسعار البيع" : Check9.Text = "غير المتوفرة" : Check10.Text = "بشكل جدول"
                If CheckList(11) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(12) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If CheckList(13) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If CheckList(14) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                If CheckList(15) Then : Check5.Checked = True : Else : Check5.Checked = False : End If
                If CheckList(16) Then : Check6.Checked = True : Else : Check6.Checked = False : End If
                If CheckList(17) Then : Check7.Checked = True : Else : Check7.Checked = False : End If
                If CheckList(18) Then : Check8.Checked = True : Else : Check8.Checked = False : End If
                If CheckList(19) Then : Check9.Checked = True : Else : Check9.Checked = False : End If
                If CheckList(20) Then : Check10.Checked = True : Else : Check10.Checked = False : End If
                'جدول بطاقات العملات
            Case List1.Items(7)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(139) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(140) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If CheckList(141) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If CheckList(142) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                'جدول الاختصارات الخاصة
            Case List1.Items(8)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(147) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(148) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If CheckList(149) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If CheckList(150) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                'جدول فواتير المبيعات والمرتجعات
            Case List1.Items(9)
                ' Items 9, 10, 12, 14, 15, 16, 17 and 18 share this ten-box layout, each over its
                ' own block of ten CheckList slots (61–70 here). The sixth slot of each block —
                ' 66, 76, 56, 86, 96, 126, 106 and 36 — is one of the indices S_Save turns into
                ' SSP filters.
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True : Check10.Visible = True
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "طباعة" : Check6.Text = "الخاصة"
                Check7.Text = "المرحلة" : Check8.Text = "غير المرحلة" : Check9.Text = "بشكل جدول" : Check10.Text = "المصدّرة"
                If CheckList(61) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(62) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If CheckList(63) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If CheckList(64) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                If CheckList(65) Then : Check5.Checked = True : Else : Check5.Checked = False : End If
                If CheckList(66) Then : Check6.Checked = True : Else : Check6.Checked = False : End If
                If CheckList(67) Then : Check7.Checked = True : Else : Check7.Checked = False : End If
                If CheckList(68) Then : Check8.Checked = True : Else : Check8.Checked = False : End If
                If CheckList(69) Then : Check9.Checked = True : Else : Check9.Checked = False : End If
                If CheckList(70) Then : Check10.Checked = True : Else : Check10.Checked = False : End If
                'جدول مذكرات التسليم والإخراج
            Case List1.Items(10)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True : Check10.Visible = True
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "طباعة" : Check6.Text = "الخاصة"
                Check7.Text = "المرحلة" : Check8.Text = "غير المرحلة" : Check9.Text = "بشكل جدول" : Check10.Text = "المصدّرة"
                If CheckList(71) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(72) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If CheckList(73) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If CheckList(74) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                If CheckList(75) Then : Check5.Checked = True : Else : Check5.Checked = False : End If
                If CheckList(76) Then : Check6.Checked = True : Else : Check6.Checked = False : End If
                If CheckList(77) Then : Check7.Checked = True : Else : Check7.Checked = False : End If
                If CheckList(78) Then : Check8.Checked = True : Else : Check8.Checked = False : End If
                If CheckList(79) Then : Check9.Checked = True : Else : Check9.Checked = False : End If
                If CheckList(80) Then : Check10.Checked = True : Else : Check10.Checked = False : End If
                'جدول مرتجعات الإخراج
            Case List1.Items(11)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True : Check10.Visible = True
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "طباعة" : Check6.Text = "الخاصة"
                Check7.Text = "المرحلة" : Check8.Text = "غير المرحلة" : Check9.Text = "بشكل جدول" : Check10.Text = "المصدّرة"
                ' Item 11 uses the same layout but is backed by ChkEmpList(31) to (40).
                ' ChkEmpList(36), in the sixth box, feeds one of the last three SSP slots.
                If ChkEmpList(31) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If ChkEmpList(32) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If ChkEmpList(33) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If ChkEmpList(34) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                If ChkEmpList(35) Then : Check5.Checked = True : Else : Check5.Checked = False : End If
                If ChkEmpList(36) Then : Check6.Checked = True : Else : Check6.Checked = False : End If
                If ChkEmpList(37) Then : Check7.Checked = True : Else : Check7.Checked = False : End If
                If ChkEmpList(38) Then : Check8.Checked = True : Else : Check8.Checked = False : End If
                If ChkEmpList(39) Then : Check9.Checked = True : Else : Check9.Checked = False : End If
                If ChkEmpList(40) Then : Check10.Checked = True : Else : Check10.Checked = False : End If
                'جدول مذكرات الإدخال
            Case List1.Items(12)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True : Check10.Visible = True
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "طباعة" : Check6.Text = "الخاصة"
                Check7.Text = "المرحلة" : Check8.Text = "غير المرحلة" : Check9.Text = "بشكل جدول" : Check10.Text = "المصدّرة"
                If CheckList(51) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(52) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If CheckList(53) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If CheckList(54) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                If CheckList(55) Then : Check5.Checked = True : Else : Check5.Checked = False : End If
                If CheckList(56) Then : Check6.Checked = True : Else : Check6.Checked = False : End If
                If CheckList(57) Then : Check7.Checked = True : Else : Check7.Checked = False : End If
                If CheckList(58) Then : Check8.Checked = True : Else : Check8.Checked = False : End If
                If CheckList(59) Then : Check9.Checked = True : Else : Check9.Checked = False : End If
                If CheckList(60) Then : Check10.Checked = True : Else : Check10.Checked = False : End If
                'جدول طلبات البيع والإخراج
            Case List1.Items(13)
                ' Item 13 shows eight boxes over CheckList(111) to (118) but still loads (119) and
                ' (120) into the hidden Check9 and Check10. CheckList(116), in the sixth box, is
                ' an SSP filter index.
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "طباعة" : Check6.Text = "الخاصة"
                Check7.Text = "بشكل جدول" : Check8.Text = "المصدّرة" : Check9.Text = "" : Check10.Text = ""
                If CheckList(111) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(112) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If CheckList(113) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If CheckList(114) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                If CheckList(115) Then : Check5.Checked = True : Else : Check5.Checked = False : End If
                If CheckList(116) Then : Check6.Checked = True : Else : Check6.Checked = False : End If
                If CheckList(117) Then : Check7.Checked = True : Else : Check7.Checked = False : End If
                If CheckList(118) Then : Check8.Checked = True : Else : Check8.Checked = False : End If
                If CheckList(119) Then : Check9.Checked = True : Else : Check9.Checked = False : End If
                If CheckList(120) Then : Check10.Checked = True : Else : Check10.Checked = False : End If
                'جدول تجميع وتفكيك المواد
            Case List1.Items(14)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True : Check10.Visible = True
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "طباعة" : Check6.Text = "الخاصة"
                Check7.Text = "المرحلة" : Check8.Text = "غير المرحلة" : Check9.Text = "بشكل جدول" : Check10.Text = "المصدّرة"
                If CheckList(81) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(82) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If CheckList(83) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If CheckList(84) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                If CheckList(85) Then : Check5.Checked = True : Else : Check5.Checked = False : End If
                If CheckList(86) Then : Check6.Checked = True : Else : Check6.Checked = False : End If
                If CheckList(87) Then : Check7.Checked = True : Else : Check7.Checked = False : End If
                If CheckList(88) Then : Check8.Checked = True : Else : Check8.Checked = False : End If
                If CheckList(89) Then : Check9.Checked = True : Else : Check9.Checked = False : End If
                If CheckList(90) Then : Check10.Checked = True : Else : Check10.Checked = False : End If
                'جدول مذكرات مناقلة المواد
            Case List1.Items(15)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True : Check10.Visible = True
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "طباعة" : Check6.Text = "الخاصة"
                Check7.Text = "المرحلة" : Check8.Text = "غير المرحلة" : Check9.Text = "بشكل جدول" : Check10.Text = "المصدّرة"
                If CheckList(91) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(92) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If CheckList(93) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If CheckList(94) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                If CheckList(95) Then : Check5.Checked = True : Else : Check5.Checked = False : End If
                If CheckList(96) Then : Check6.Checked = True : Else : Check6.Checked = False : End If
                If CheckList(97) Then : Check7.Checked = True : Else : Check7.Checked = False : End If
                If CheckList(98) Then : Check8.Checked = True : Else : Check8.Checked = False : End If
                If CheckList(99) Then : Check9.Checked = True : Else : Check9.Checked = False : End If
                If CheckList(100) Then : Check10.Checked = True : Else : Check10.Checked = False : End If
                'جدول مذكرات التحميل والتفريغ
            Case List1.Items(16)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True : Check10.Visible = True
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "طباعة" : Check6.Text = "الخاصة"
                Check7.Text = "المرحلة" : Check8.Text = "غير المرحلة" : Check9.Text = "بشكل جدول" : Check10.Text = "المصدّرة"
                If CheckList(121) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(122) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If CheckList(123) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If CheckList(124) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                If CheckList(125) Then : Check5.Checked = True : Else : Check5.Checked = False : End If
                If CheckList(126) Then : Check6.Checked = True : Else : Check6.Checked = False : End If
                If CheckList(127) Then : Check7.Checked = True : Else : Check7.Checked = False : End If
                If CheckList(128) Then : Check8.Checked = True : Else : Check8.Checked = False : End If
                If CheckList(129) Then : Check9.Checked = True : Else : Check9.Checked = False : End If
                If CheckList(130) Then : Check10.Checked = True : Else : Check10.Checked = False : End If
                'جدول فواتير نقاط البيع
            Case List1.Items(17)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True : Check10.Visible = True
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "طباعة" : Check6.Text = "الخاصة"
                Check7.Text = "المرحلة" : Check8.Text = "غير المرحلة" : Check9.Text = "بشكل جدول" : Check10.Text = "المصدّرة"
                If CheckList(101) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(102) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If CheckList(103) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If CheckList(104) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                If CheckList(105) Then : Check5.Checked = True : Else : Check5.Checked = False : End If
                If CheckList(106) Then : Check6.Checked = True : Else : Check6.Checked = False : End If
                If CheckList(107) Then : Check7.Checked = True : Else : Check7.Checked = False : End If
                If CheckList(108) Then : Check8.Checked = True : Else : Check8.Checked = False : End If
                If CheckList(109) Then : Check9.Checked = True : Else : Check9.Checked = False : End If
                If CheckList(110) Then : Check10.Checked = True : Else : Check10.Checked = False : End If
                'جدول إيصالات القبض والدفع
            Case List1.Items(18)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True : Check10.Visible = True
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "طباعة" : Check6.Text = "الخاصة"
                Check7.Text = "المرحلة" : Check8.Text = "غير المرحلة" : Check9.Text = "بشكل جدول" : Check10.Text = "المصدّرة"
                If CheckList(31) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(32) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If CheckList(33) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If CheckList(34) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                If CheckList(35) Then : Check5.Checked = True : Else : Check5.Checked = False : End If
                If CheckList(36) Then : Check6.Checked = True : Else : Check6.Checked = False : End If
                If CheckList(37) Then : Check7.Checked = True : Else : Check7.Checked = False : End If
                If CheckList(38) Then : Check8.Checked = True : Else : Check8.Checked = False : End If
                If CheckList(39) Then : Check9.Checked = True : Else : Check9.Checked = False : End If
                If CheckList(40) Then : Check10.Checked = True : Else : Check10.Checked = False : End If
                'جدول تسديد فواتير المواد
            Case List1.Items(19)
                ' Item 19 hides only Check10 but still loads CheckList(30) into it. CheckList(26),
                ' in Check6, is an SSP filter index.
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True : Check10.Visible = False
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "طباعة" : Check6.Text = "الخاصة"
                Check7.Text = "المرحلة" : Check8.Text = "غير المرحلة" : Check9.Text = "المصدّرة" : Check10.Text = ""
                If CheckList(21) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(22) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If CheckList(23) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If CheckList(24) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                If CheckList(25) Then : Check5.Checked = True : Else : Check5.Checked = False : End If
                If CheckList(26) Then : Check6.Checked = True : Else : Check6.Checked = False : End If
                If CheckList(27) Then : Check7.Checked = True : Else : Check7.Checked = False : End If
                If CheckList(28) Then : Check8.Checked = True : Else : Check8.Checked = False : End If
                If CheckList(29) Then : Check9.Checked = True : Else : Check9.Checked = False : End If
                If CheckList(30) Then : Check10.Checked = True : Else : Check10.Checked = False : End If
                'كشف جدول الشيكات
            Case List1.Items(20)
                ' Items 20 to 28 are two-box groups over pairs of CheckList slots: 41–42, 157–158,
                ' 153–154, 155–156, 159–160, 151–152, 161–162, 163–164 and 165–166 in item order.
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = False : Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "إظهار" : Check2.Text = "طباعة" : Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(41) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(42) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                'كشف التقرير اليومي
            Case List1.Items(21)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = False : Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "إظهار" : Check2.Text = "طباعة" : Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(157) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(158) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                'حركة زبون محدد
            Case List1.Items(22)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = False : Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "إظهار" : Check2.Text = "طباعة" : Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(153) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(154) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                'كشوف الحساب
            Case List1.Items(23)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = False : Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "إظهار" : Check2.Text = "طباعة" : Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(155) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(156) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                'جرد المستودعات
            Case List1.Items(24)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = False : Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "إظهار" : Check2.Text = "طباعة" : Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(159) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(160) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                'تقارير المبيعات
            Case List1.Items(25)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = False : Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "إظهار" : Check2.Text = "طباعة" : Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(151) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(152) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                'تقارير حركة المواد
            Case List1.Items(26)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = False : Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "إظهار" : Check2.Text = "طباعة" : Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(161) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(162) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                'تقارير أرباح المواد
            Case List1.Items(27)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = False : Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "إظهار" : Check2.Text = "طباعة" : Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(163) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(164) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                'تقارير مختلفة للمواد
            Case List1.Items(28)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = False : Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "إظهار" : Check2.Text = "طباعة" : Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(165) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(166) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                'كشف زيارات البائع
            Case List1.Items(29)
                ' Item 29 shows four boxes over CheckList(143) to (146).
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True : Check4.Visible = True : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "قراءة" : Check2.Text = "تعديل" : Check3.Text = "جديد" : Check4.Text = "حذف" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(143) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                If CheckList(144) Then : Check2.Checked = True : Else : Check2.Checked = False : End If
                If CheckList(145) Then : Check3.Checked = True : Else : Check3.Checked = False : End If
                If CheckList(146) Then : Check4.Checked = True : Else : Check4.Checked = False : End If
                'خدمات الثوابت العامة
            Case List1.Items(30)
                ' Items 30 and 31 show a single box each, bound to CheckList(167) and
                ' CheckList(169) respectively.
                Check1.Visible = True : Check2.Visible = False : Check3.Visible = False : Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "تمكين" : Check2.Text = "" : Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(167) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
                'خدمات الملفات
            Case List1.Items(31)
                Check1.Visible = True : Check2.Visible = False : Check3.Visible = False : Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False : Check10.Visible = False
                Check1.Text = "تمكين" : Check2.Text = "" : Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(169) Then : Check1.Checked = True : Else : Check1.Checked = False : End If
        End Select
    End Sub
    ''' <summary>
    ''' Ticking Check0 grants everything: all 169 CheckList slots and all 100 ChkEmpList slots
    ''' become True, and the current group is redrawn. Clearing it only changes the caption and
    ''' leaves the flags as they were, so individual rights must be cleared by hand.
    ''' </summary>
    Private Sub Check0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check0.CheckedChanged
        If Check0.Checked Then
            Dim I As Integer, N As Integer
            For I = 1 To 169
                CheckList(I) = True
            Next
            For N = 1 To 100
                ChkEmpList(N) = True
            Next
            Check0.Text = "مالك"
            Call Checks()
        Else
            Check0.Text = "مستثمر"
        End If
    End Sub
    ''' <summary>
    ''' Copies Check1 into the slot that Checks loaded it from, for the group selected in List1. A
    ''' click therefore changes only the array, and S_Save stores it later. Groups are matched on
    ''' List1.Text, so two items with the same text would both use the first matching branch.
    ''' </summary>
    Private Sub Check1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check1.CheckedChanged
        Dim S As String = List1.Text
        If S = List1.Items(0) Then 'جدول بطاقات الزبائن
            ' Items 0, 2, 3 and 11 write into ChkEmpList, and all other items write into
            ' CheckList, matching where Checks reads them.
            ChkEmpList(11) = Check1.Checked
        ElseIf S = List1.Items(1) Then 'جدول بطاقات الموردون
            CheckList(1) = Check1.Checked
        ElseIf S = List1.Items(2) Then 'جدول بطاقات البائعين
            ChkEmpList(1) = Check1.Checked
        ElseIf S = List1.Items(3) Then 'جدول بطاقات المسارات
            ChkEmpList(21) = Check1.Checked
        ElseIf S = List1.Items(4) Then 'جدول بطاقات المجموعات
            CheckList(135) = Check1.Checked
        ElseIf S = List1.Items(5) Then 'جدول بطاقات المستودعات
            CheckList(131) = Check1.Checked
        ElseIf S = List1.Items(6) Then 'جدول بطاقات المواد والأصناف
            CheckList(11) = Check1.Checked
        ElseIf S = List1.Items(7) Then 'جدول بطاقات العملات
            CheckList(139) = Check1.Checked
        ElseIf S = List1.Items(8) Then 'جدول الاختصارات الخاصة
            CheckList(147) = Check1.Checked
        ElseIf S = List1.Items(9) Then 'جدول فواتير المبيعات والمرتجعات
            CheckList(61) = Check1.Checked
        ElseIf S = List1.Items(10) Then 'جدول مذكرات التسليم والإخراج
            CheckList(71) = Check1.Checked
        ElseIf S = List1.Items(11) Then 'جدول مرتجعات الإخراج
            ChkEmpList(31) = Check1.Checked
        ElseIf S = List1.Items(12) Then 'جدول مذكرات الإدخال
            CheckList(51) = Check1.Checked
        ElseIf S = List1.Items(13) Then 'جدول طلبات البيع والإخراج
            CheckList(111) = Check1.Checked
        ElseIf S = List1.Items(14) Then 'جدول تجميع وتفكيك المواد
            CheckList(81) = Check1.Checked
        ElseIf S = List1.Items(15) Then 'جدول مذكرات مناقلة المواد
            CheckList(91) = Check1.Checked
        ElseIf S = List1.Items(16) Then 'جدول مذكرات التحميل والتفريغ
            CheckList(121) = Check1.Checked
        ElseIf S = List1.Items(17) Then 'جدول فواتير نقاط البيع
            CheckList(101) = Check1.Checked
        ElseIf S = List1.Items(18) Then 'جدول إيصالات القبض والدفع
            CheckList(31) = Check1.Checked
        ElseIf S = List1.Items(19) Then 'جدول تسديد فواتير المواد
            CheckList(21) = Check1.Checked
        ElseIf S = List1.Items(20) Then 'كشف جدول الشيكات
            CheckList(41) = Check1.Checked
        ElseIf S = List1.Items(21) Then 'كشف التقرير اليومي
            CheckList(157) = Check1.Checked
        ElseIf S = List1.Items(22) Then 'حركة زبون محدد
            CheckList(153) = Check1.Checked
        ElseIf S = List1.Items(23) Then 'كشوف الحساب
            CheckList(155) = Check1.Checked
        ElseIf S = List1.Items(24) Then 'جرد المستودعات
            CheckList(159) = Check1.Checked
        ElseIf S = List1.Items(25) Then 'تقارير المبيعات
            CheckList(151) = Check1.Checked
        ElseIf S = List1.Items(26) Then 'تقارير حركة المواد
            CheckList(161) = Check1.Checked
        ElseIf S = List1.Items(27) Then 'تقارير أرباح المواد
            CheckList(163) = Check1.Checked
        ElseIf S = List1.Items(28) Then 'تقارير مختلفة للمواد
            CheckList(165) = Check1.Checked
        ElseIf S = List1.Items(29) Then 'كشف زيارات البائع
            CheckList(143) = Check1.Checked
        ElseIf S = List1.Items(30) Then 'خدمات الثوابت العامة
            CheckList(167) = Check1.Checked
        ElseIf S = List1.Items(31) Then 'خدمات الملفات
            CheckList(169) = Check1.Checked
        End If
    End Sub
    ''' <summary>
    ''' Check2 uses the same routing, with branches for items 0 to 29. On items 30 and 31, where
    ''' Check2 is hidden, a change is not recorded.
    ''' </summary>
    Private Sub Check2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check2.CheckedChanged
        Dim S As String = List1.Text
        If S = List1.Items(0) Then 'جدول بطاقات الزبائن
            ChkEmpList(12) = Check2.Checked
        ElseIf S = List1.Items(1) Then 'جدول بطاقات الموردون
            CheckList(2) = Check2.Checked
        ElseIf S = List1.Items(2) Then 'جدول بطاقات البائعين
            ChkEmpList(2) = Check2.Checked
        ElseIf S = List1.Items(3) Then 'جدول بطاقات المسارات
            ChkEmpList(22) = Check2.Checked
        ElseIf S = List1.Items(4) Then 'جدول بطاقات المجموعات
            CheckList(136) = Check2.Checked
        ElseIf S = List1.Items(5) Then 'جدول بطاقات المستودعات
            CheckList(132) = Check2.Checked
        ElseIf S = List1.Items(6) Then 'جدول بطاقات المواد والأصناف
            CheckList(12) = Check2.Checked
        ElseIf S = List1.Items(7) Then 'جدول بطاقات العملات
            CheckList(140) = Check2.Checked
        ElseIf S = List1.Items(8) Then 'جدول الاختصارات الخاصة
            CheckList(148) = Check2.Checked
        ElseIf S = List1.Items(9) Then 'جدول فواتير المبيعات والمرتجعات
            CheckList(62) = Check2.Checked
        ElseIf S = List1.Items(10) Then 'جدول مذكرات التسليم والإخراج
            CheckList(72) = Check2.Checked
        ElseIf S = List1.Items(11) Then 'جدول مرتجعات الإخراج
            ChkEmpList(32) = Check2.Checked
        ElseIf S = List1.Items(12) Then 'جدول مذكرات الإدخال
            CheckList(52) = Check2.Checked
        ElseIf S = List1.Items(13) Then 'جدول طلبات البيع والإخراج
            CheckList(112) = Check2.Checked
        ElseIf S = List1.Items(14) Then 'جدول تجميع وتفكيك المواد
            CheckList(82) = Check2.Checked
        ElseIf S = List1.Items(15) Then 'جدول مذكرات مناقلة المواد
            CheckList(92) = Check2.Checked
        ElseIf S = List1.Items(16) Then 'جدول مذكرات التحميل والتفريغ
            CheckList(122) = Check2.Checked
        ElseIf S = List1.Items(17) Then 'جدول فواتير نقاط البيع
            CheckList(102) = Check2.Checked
        ElseIf S = List1.Items(18) Then 'جدول إيصالات القبض والدفع
            CheckList(32) = Check2.Checked
        ElseIf S = List1.Items(19) Then 'جدول تسديد فواتير المواد
            CheckList(22) = Check2.Checked
        ElseIf S = List1.Items(20) Then 'كشف جدول الشيكات
            CheckList(42) = Check2.Checked
        ElseIf S = List1.Items(21) Then 'كشف التقرير اليومي
            CheckList(158) = Check2.Checked
        ElseIf S = List1.Items(22) Then 'حركة زبون محدد
            CheckList(154) = Check2.Checked
        ElseIf S = List1.Items(23) Then 'كشوف الحساب
            CheckList(156) = Check2.Checked
        ElseIf S = List1.Items(24) Then 'جرد المستودعات
            CheckList(160) = Check2.Checked
        ElseIf S = List1.Items(25) Then 'تقارير المبيعات
            CheckList(152) = Check2.Checked
        ElseIf S = List1.Items(26) Then 'تقارير حركة المواد
            CheckList(162) = Check2.Checked
        ElseIf S = List1.Items(27) Then 'تقارير أرباح المواد
            CheckList(164) = Check2.Checked
        ElseIf S = List1.Items(28) Then 'تقارير مختلفة للمواد
            CheckList(166) = Check2.Checked
        ElseIf S = List1.Items(29) Then 'كشف زيارات البائع
            CheckList(144) = Check2.Checked
        End If
    End Sub
    ''' <summary>
    ''' Check3 routes items 0 to 19 and item 29. On the two-box and one-box groups (items 20 to 28,
    ''' 30 and 31) it writes nothing.
    ''' </summary>
    Private Sub Check3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check3.CheckedChanged
        Dim S As String = List1.Text
        If S = List1.Items(0) Then 'جدول بطاقات الزبائن
            ChkEmpList(13) = Check3.Checked
        ElseIf S = List1.Items(1) Then 'جدول بطاقات الموردون
            CheckList(3) = Check3.Checked
        ElseIf S = List1.Items(2) Then 'جدول بطاقات البائعين
            ChkEmpList(3) = Check3.Checked
        ElseIf S = List1.Items(3) Then 'جدول بطاقات المسارات
            ChkEmpList(23) = Check3.Checked
        ElseIf S = List1.Items(4) Then 'جدول بطاقات المجموعات
            CheckList(137) = Check3.Checked
        ElseIf S = List1.Items(5) Then 'جدول بطاقات المستودعات
            CheckList(133) = Check3.Checked
        ElseIf S = List1.Items(6) Then 'جدول بطاقات المواد والأصناف
            CheckList(13) = Check3.Checked
        ElseIf S = List1.Items(7) Then 'جدول بطاقات العملات
            CheckList(141) = Check3.Checked
        ElseIf S = List1.Items(8) Then 'جدول الاختصارات الخاصة
            CheckList(149) = Check3.Checked
        ElseIf S = List1.Items(9) Then 'جدول فواتير المبيعات والمرتجعات
            CheckList(63) = Check3.Checked
        ElseIf S = List1.Items(10) Then 'جدول مذكرات التسليم والإخراج
            CheckList(73) = Check3.Checked
        ElseIf S = List1.Items(11) Then 'جدول مرتجعات الإخراج
            ChkEmpList(33) = Check3.Checked
        ElseIf S = List1.Items(12) Then 'جدول مذكرات الإدخال
            CheckList(53) = Check3.Checked
        ElseIf S = List1.Items(13) Then 'جدول طلبات البيع والإخراج
            CheckList(113) = Check3.Checked
        ElseIf S = List1.Items(14) Then 'جدول تجميع وتفكيك المواد
            CheckList(83) = Check3.Checked
        ElseIf S = List1.Items(15) Then 'جدول مذكرات مناقلة المواد
            CheckList(93) = Check3.Checked
        ElseIf S = List1.Items(16) Then 'جدول مذكرات التحميل والتفريغ
            CheckList(123) = Check3.Checked
        ElseIf S = List1.Items(17) Then 'جدول فواتير نقاط البيع
            CheckList(103) = Check3.Checked
        ElseIf S = List1.Items(18) Then 'جدول إيصالات القبض والدفع
            CheckList(33) = Check3.Checked
        ElseIf S = List1.Items(19) Then 'جدول تسديد فواتير المواد
            CheckList(23) = Check3.Checked
        ElseIf S = List1.Items(29) Then 'كشف زيارات البائع
            CheckList(145) = Check3.Checked
        End If
    End Sub
    ''' <summary>
    ''' Check4 covers the same items as Check3, one slot further along inside each block.
    ''' </summary>
    Private Sub Check4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check4.CheckedChanged
        Dim S As String = List1.Text
        If S = List1.Items(0) Then 'جدول بطاقات الزبائن
            ChkEmpList(14) = Check4.Checked
        ElseIf S = List1.Items(1) Then 'جدول بطاقات الموردون
            CheckList(4) = Check4.Checked
        ElseIf S = List1.Items(2) Then 'جدول بطاقات البائعين
            ChkEmpList(4) = Check4.Checked
        ElseIf S = List1.Items(3) Then 'جدول بطاقات المسارات
            ChkEmpList(24) = Check4.Checked
        ElseIf S = List1.Items(4) Then 'جدول بطاقات المجموعات
            CheckList(138) = Check4.Checked
        ElseIf S = List1.Items(5) Then 'جدول بطاقات المستودعات
            CheckList(134) = Check4.Checked
        ElseIf S = List1.Items(6) Then 'جدول بطاقات المواد والأصناف
            CheckList(14) = Check4.Checked
        ElseIf S = List1.Items(7) Then 'جدول بطاقات العملات
            CheckList(142) = Check4.Checked
        ElseIf S = List1.Items(8) Then 'جدول الاختصارات الخاصة
            CheckList(150) = Check4.Checked
        ElseIf S = List1.Items(9) Then 'جدول فواتير المبيعات والمرتجعات
            CheckList(64) = Check4.Checked
        ElseIf S = List1.Items(10) Then 'جدول مذكرات التسليم والإخراج
            CheckList(74) = Check4.Checked
        ElseIf S = List1.Items(11) Then 'جدول مرتجعات الإخراج
            ChkEmpList(34) = Check4.Checked
        ElseIf S = List1.Items(12) Then 'جدول مذكرات الإدخال
            CheckList(54) = Check4.Checked
        ElseIf S = List1.Items(13) Then 'جدول طلبات البيع والإخراج
            CheckList(114) = Check4.Checked
        ElseIf S = List1.Items(14) Then 'جدول تجميع وتفكيك المواد
            CheckList(84) = Check4.Checked
        ElseIf S = List1.Items(15) Then 'جدول مذكرات مناقلة المواد
            CheckList(94) = Check4.Checked
        ElseIf S = List1.Items(16) Then 'جدول مذكرات التحميل والتفريغ
            CheckList(124) = Check4.Checked
        ElseIf S = List1.Items(17) Then 'جدول فواتير نقاط البيع
            CheckList(104) = Check4.Checked
        ElseIf S = List1.Items(18) Then 'جدول إيصالات القبض والدفع
            CheckList(34) = Check4.Checked
        ElseIf S = List1.Items(19) Then 'جدول تسديد فواتير المواد
            CheckList(24) = Check4.Checked
        ElseIf S = List1.Items(29) Then 'كشف زيارات البائع
            CheckList(146) = Check4.Checked
        End If
    End Sub
    ''' <summary>
    ''' Check5 has no branch for items 4, 5, 7, 8 or anything from 20 on, which are the groups where
    ''' Checks hides it.
    ''' </summary>
    Private Sub Check5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check5.CheckedChanged
        Dim S As String = List1.Text
        If S = List1.Items(0) Then 'جدول بطاقات الزبائن
            ChkEmpList(15) = Check5.Checked
        ElseIf S = List1.Items(1) Then 'جدول بطاقات الموردون
            CheckList(5) = Check5.Checked
        ElseIf S = List1.Items(2) Then 'جدول بطاقات البائعين
            ChkEmpList(5) = Check5.Checked
        ElseIf S = List1.Items(3) Then 'جدول بطاقات المسارات
            ChkEmpList(25) = Check5.Checked
        ElseIf S = List1.Items(6) Then 'جدول بطاقات المواد والأصناف
            CheckList(15) = Check5.Checked
        ElseIf S = List1.Items(9) Then 'جدول فواتير المبيعات والمرتجعات
            CheckList(65) = Check5.Checked
        ElseIf S = List1.Items(10) Then 'جدول مذكرات التسليم والإخراج
            CheckList(75) = Check5.Checked
        ElseIf S = List1.Items(11) Then 'جدول مرتجعات الإخراج
            ChkEmpList(35) = Check5.Checked
        ElseIf S = List1.Items(12) Then 'جدول مذكرات الإدخال
            CheckList(55) = Check5.Checked
        ElseIf S = List1.Items(13) Then 'جدول طلبات البيع والإخراج
            CheckList(115) = Check5.Checked
        ElseIf S = List1.Items(14) Then 'جدول تجميع وتفكيك المواد
            CheckList(85) = Check5.Checked
        ElseIf S = List1.Items(15) Then 'جدول مذكرات مناقلة المواد
            CheckList(95) = Check5.Checked
        ElseIf S = List1.Items(16) Then 'جدول مذكرات التحميل والتفريغ
            CheckList(125) = Check5.Checked
        ElseIf S = List1.Items(17) Then 'جدول فواتير نقاط البيع
            CheckList(105) = Check5.Checked
        ElseIf S = List1.Items(18) Then 'جدول إيصالات القبض والدفع
            CheckList(35) = Check5.Checked
        ElseIf S = List1.Items(19) Then 'جدول تسديد فواتير المواد
            CheckList(25) = Check5.Checked
        End If
    End Sub
    ''' <summary>
    ''' Check6 also skips item 3, where only five boxes are shown.
    ''' </summary>
    Private Sub Check6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check6.CheckedChanged
        Dim S As String = List1.Text
        If S = List1.Items(0) Then 'جدول بطاقات الزبائن
            ChkEmpList(16) = Check6.Checked
        ElseIf S = List1.Items(1) Then 'جدول بطاقات الموردون
            CheckList(6) = Check6.Checked
        ElseIf S = List1.Items(2) Then 'جدول بطاقات البائعين
            ChkEmpList(6) = Check6.Checked
        ElseIf S = List1.Items(6) Then 'جدول بطاقات المواد والأصناف
            CheckList(16) = Check6.Checked
        ElseIf S = List1.Items(9) Then 'جدول فواتير المبيعات والمرتجعات
            CheckList(66) = Check6.Checked
        ElseIf S = List1.Items(10) Then 'جدول مذكرات التسليم والإخراج
            CheckList(76) = Check6.Checked
        ElseIf S = List1.Items(11) Then 'جدول مرتجعات الإخراج
            ChkEmpList(36) = Check6.Checked
        ElseIf S = List1.Items(12) Then 'جدول مذكرات الإدخال
            CheckList(56) = Check6.Checked
        ElseIf S = List1.Items(13) Then 'جدول طلبات البيع والإخراج
            CheckList(116) = Check6.Checked
        ElseIf S = List1.Items(14) Then 'جدول تجميع وتفكيك المواد
            CheckList(86) = Check6.Checked
        ElseIf S = List1.Items(15) Then 'جدول مذكرات مناقلة المواد
            CheckList(96) = Check6.Checked
        ElseIf S = List1.Items(16) Then 'جدول مذكرات التحميل والتفريغ
            CheckList(126) = Check6.Checked
        ElseIf S = List1.Items(17) Then 'جدول فواتير نقاط البيع
            CheckList(106) = Check6.Checked
        ElseIf S = List1.Items(18) Then 'جدول إيصالات القبض والدفع
            CheckList(36) = Check6.Checked
        ElseIf S = List1.Items(19) Then 'جدول تسديد فواتير المواد
            CheckList(26) = Check6.Checked
        End If
    End Sub
    ''' <summary>
    ''' For item 1 this sets CheckList(7), for item 0 ChkEmpList(17), and for item 2 ChkEmpList(7).
    ''' All three are flags that S_Save turns into SSP filters.
    ''' </summary>
    Private Sub Check7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check7.CheckedChanged
        Dim S As String = List1.Text
        If S = List1.Items(0) Then 'جدول بطاقات الزبائن
            ChkEmpList(17) = Check7.Checked
        ElseIf S = List1.Items(1) Then 'جدول بطاقات الموردون
            CheckList(7) = Check7.Checked
        ElseIf S = List1.Items(2) Then 'جدول بطاقات البائعين
            ChkEmpList(7) = Check7.Checked
        ElseIf S = List1.Items(6) Then 'جدول بطاقات المواد والأصناف
            CheckList(17) = Check7.Checked
        ElseIf S = List1.Items(9) Then 'جدول فواتير المبيعات والمرتجعات
            CheckList(67) = Check7.Checked
        ElseIf S = List1.Items(10) Then 'جدول مذكرات التسليم والإخراج
            CheckList(77) = Check7.Checked
        ElseIf S = List1.Items(11) Then 'جدول مرتجعات الإخراج
            ChkEmpList(37) = Check7.Checked
        ElseIf S = List1.Items(12) Then 'جدول مذكرات الإدخال
            CheckList(57) = Check7.Checked
        ElseIf S = List1.Items(13) Then 'جدول طلبات البيع والإخراج
            CheckList(117) = Check7.Checked
        ElseIf S = List1.Items(14) Then 'جدول تجميع وتفكيك المواد
            CheckList(87) = Check7.Checked
        ElseIf S = List1.Items(15) Then 'جدول مذكرات مناقلة المواد
            CheckList(97) = Check7.Checked
        ElseIf S = List1.Items(16) Then 'جدول مذكرات التحميل والتفريغ
            CheckList(127) = Check7.Checked
        ElseIf S = List1.Items(17) Then 'جدول فواتير نقاط البيع
            CheckList(107) = Check7.Checked
        ElseIf S = List1.Items(18) Then 'جدول إيصالات القبض والدفع
            CheckList(37) = Check7.Checked
        ElseIf S = List1.Items(19) Then 'جدول تسديد فواتير المواد
            CheckList(27) = Check7.Checked
        End If
    End Sub
    ''' <summary>
    ''' Check8 follows the same item set as Check6 and Check7, at the eighth slot of each block.
    ''' </summary>
    Private Sub Check8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check8.CheckedChanged
        Dim S As String = List1.Text
        If S = List1.Items(0) Then 'جدول بطاقات الزبائن
            ChkEmpList(18) = Check8.Checked
        ElseIf S = List1.Items(1) Then 'جدول بطاقات الموردون
            CheckList(8) = Check8.Checked
        ElseIf S = List1.Items(2) Then 'جدول بطاقات البائعين
            ChkEmpList(8) = Check8.Checked
        ElseIf S = List1.Items(6) Then 'جدول بطاقات المواد والأصناف
            CheckList(18) = Check8.Checked
        ElseIf S = List1.Items(9) Then 'جدول فواتير المبيعات والمرتجعات
            CheckList(68) = Check8.Checked
        ElseIf S = List1.Items(10) Then 'جدول مذكرات التسليم والإخراج
            CheckList(78) = Check8.Checked
        ElseIf S = List1.Items(11) Then 'جدول مرتجعات الإخراج
            ChkEmpList(38) = Check8.Checked
        ElseIf S = List1.Items(12) Then 'جدول مذكرات الإدخال
            CheckList(58) = Check8.Checked
        ElseIf S = List1.Items(13) Then 'جدول طلبات البيع والإخراج
            CheckList(118) = Check8.Checked
        ElseIf S = List1.Items(14) Then 'جدول تجميع وتفكيك المواد
            CheckList(88) = Check8.Checked
        ElseIf S = List1.Items(15) Then 'جدول مذكرات مناقلة المواد
            CheckList(98) = Check8.Checked
        ElseIf S = List1.Items(16) Then 'جدول مذكرات التحميل والتفريغ
            CheckList(128) = Check8.Checked
        ElseIf S = List1.Items(17) Then 'جدول فواتير نقاط البيع
            CheckList(108) = Check8.Checked
        ElseIf S = List1.Items(18) Then 'جدول إيصالات القبض والدفع
            CheckList(38) = Check8.Checked
        ElseIf S = List1.Items(19) Then 'جدول تسديد فواتير المواد
            CheckList(28) = Check8.Checked
        End If
    End Sub
    ''' <summary>
    ''' For item 6 this writes CheckList(19), another SSP filter index.
    ''' </summary>
    Private Sub Check9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check9.CheckedChanged
        Dim S As String = List1.Text
        If S = List1.Items(0) Then 'جدول بطاقات الزبائن
            ChkEmpList(19) = Check9.Checked
        ElseIf S = List1.Items(1) Then 'جدول بطاقات الموردون
            CheckList(9) = Check9.Checked
        ElseIf S = List1.Items(2) Then 'جدول بطاقات البائعين
            ChkEmpList(9) = Check9.Checked
        ElseIf S = List1.Items(6) Then 'جدول بطاقات المواد والأصناف
            CheckList(19) = Check9.Checked
        ElseIf S = List1.Items(9) Then 'جدول فواتير المبيعات والمرتجعات
            CheckList(69) = Check9.Checked
        ElseIf S = List1.Items(10) Then 'جدول مذكرات التسليم والإخراج
            CheckList(79) = Check9.Checked
        ElseIf S = List1.Items(11) Then 'جدول مرتجعات الإخراج
            ChkEmpList(39) = Check9.Checked
        ElseIf S = List1.Items(12) Then 'جدول مذكرات الإدخال
            CheckList(59) = Check9.Checked
        ElseIf S = List1.Items(13) Then 'جدول طلبات البيع والإخراج
            CheckList(119) = Check9.Checked
        ElseIf S = List1.Items(14) Then 'جدول تجميع وتفكيك المواد
            CheckList(89) = Check9.Checked
        ElseIf S = List1.Items(15) Then 'جدول مذكرات مناقلة المواد
            CheckList(99) = Check9.Checked
        ElseIf S = List1.Items(16) Then 'جدول مذكرات التحميل والتفريغ
            CheckList(129) = Check9.Checked
        ElseIf S = List1.Items(17) Then 'جدول فواتير نقاط البيع
            CheckList(109) = Check9.Checked
        ElseIf S = List1.Items(18) Then 'جدول إيصالات القبض والدفع
            CheckList(39) = Check9.Checked
        ElseIf S = List1.Items(19) Then 'جدول تسديد فواتير المواد
            CheckList(29) = Check9.Checked
        End If
    End Sub
    ''' <summary>
    ''' Check10 writes the last slot of each ten-slot block, such as CheckList(70) for item 9 and
    ''' ChkEmpList(20) for item 0.
    ''' </summary>
    Private Sub Check10_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check10.CheckedChanged
        Dim S As String = List1.Text
        If S = List1.Items(0) Then 'جدول بطاقات الزبائن
            ChkEmpList(20) = Check10.Checked
        ElseIf S = List1.Items(1) Then 'جدول بطاقات الموردون
            CheckList(10) = Check10.Checked
        ElseIf S = List1.Items(2) Then 'جدول بطاقات البائعين
            ChkEmpList(10) = Check10.Checked
        ElseIf S = List1.Items(6) Then 'جدول بطاقات المواد والأصناف
            CheckList(20) = Check10.Checked
        ElseIf S = List1.Items(9) Then 'جدول فواتير المبيعات والمرتجعات
            CheckList(70) = Check10.Checked
        ElseIf S = List1.Items(10) Then 'جدول مذكرات التسليم والإخراج
            CheckList(80) = Check10.Checked
        ElseIf S = List1.Items(11) Then 'جدول مرتجعات الإخراج
            ChkEmpList(40) = Check10.Checked
        ElseIf S = List1.Items(12) Then 'جدول مذكرات الإدخال
            CheckList(60) = Check10.Checked
        ElseIf S = List1.Items(13) Then 'جدول طلبات البيع والإخراج
            CheckList(120) = Check10.Checked
        ElseIf S = List1.Items(14) Then 'جدول تجميع وتفكيك المواد
            CheckList(90) = Check10.Checked
        ElseIf S = List1.Items(15) Then 'جدول مذكرات مناقلة المواد
            CheckList(100) = Check10.Checked
        ElseIf S = List1.Items(16) Then 'جدول مذكرات التحميل والتفريغ
            CheckList(130) = Check10.Checked
        ElseIf S = List1.Items(17) Then 'جدول فواتير نقاط البيع
            CheckList(110) = Check10.Checked
        ElseIf S = List1.Items(18) Then 'جدول إيصالات القبض والدفع
            CheckList(40) = Check10.Checked
        ElseIf S = List1.Items(19) Then 'جدول تسديد فواتير المواد
            CheckList(30) = Check10.Checked
        End If
    End Sub
    ''' <summary>
    ''' Switching groups redraws the boxes from the arrays. Earlier clicks are already stored there,
    ''' so nothing is lost when moving between groups.
    ''' </summary>
    Private Sub List1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles List1.SelectedIndexChanged
        Call Checks()
    End Sub

    ''' <summary>
    ''' Loads the Users and Emp_Users rows of NumRec into CheckList and ChkEmpList, then redraws
    ''' group 0. With Change True it also loads the name, the stored password and Code, and clears
    ''' both password boxes. With Change False only the flag arrays change, which is how Button1
    ''' copies another user's rights onto the user being edited.
    ''' </summary>
    Private Sub Read_Card(ByVal Change As Boolean)
        ' On any error the connection is closed and the message shown. By then the arrays may be
        ' only partly refilled.
        On Error GoTo Read_Card_Err
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM [Users] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            ' The result of Read is not checked. If NumRec has no row, the first Item access fails
            ' and control jumps to Read_Card_Err.
            GDR.Read()
            If Change Then
                PassW = GDR.Item("PassWord")
                UserName.Text = GDR.Item("UserName")
                ' Code is assigned before the flags are read. If this turns Check0 on, its handler
                ' first sets every flag True and redraws. The loops below then overwrite all 269
                ' values with the stored ones, so the stored values win.
                Check0.Checked = GDR.Item("Code")
                OldPass.Clear() : NewPass.Clear()
            End If
            Dim I As Integer
            For I = 1 To 169
                ' Each column name is "U" plus the trimmed number, so I = 12 reads U12. The value
                ' is converted implicitly to Boolean.
                CheckList(I) = GDR.Item("U" & Trim(Str(I)))
            Next
            GDR.Close()

            ' The second query runs only after the first reader is closed, because the same
            ' command object is reused.
            GSQLCmd.CommandText = "SELECT * FROM [Emp_Users] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            For I = 1 To 100
                ChkEmpList(I) = GDR.Item("U" & Trim(Str(I)))
            Next
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            ' The Access branch follows the same steps and column naming as the SQL Server branch
            ' above.
            AccessCmd.CommandText = "SELECT * FROM [Users] Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If Change Then
                PassW = AccessDR.Item("PassWord")
                UserName.Text = AccessDR.Item("UserName")
                Check0.Checked = AccessDR.Item("Code")
                OldPass.Clear() : NewPass.Clear()
            End If
            Dim I As Integer
            For I = 1 To 169
                CheckList(I) = AccessDR.Item("U" & Trim(Str(I)))
            Next
            AccessDR.Close()

            AccessCmd.CommandText = "SELECT * FROM [Emp_Users] Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            For I = 1 To 100
                ChkEmpList(I) = AccessDR.Item("U" & Trim(Str(I)))
            Next
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            ' MySQL queries are written without square brackets, while the other two engines
            ' bracket table and column names.
            MySQLCmd.CommandText = "SELECT * FROM Users Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If Change Then
                PassW = MyDR.Item("PassWord")
                UserName.Text = MyDR.Item("UserName")
                Check0.Checked = MyDR.Item("Code")
                OldPass.Clear() : NewPass.Clear()
            End If
            Dim I As Integer
            For I = 1 To 169
                CheckList(I) = MyDR.Item("U" & Trim(Str(I)))
            Next
            MyDR.Close()

            MySQLCmd.CommandText = "SELECT * FROM Emp_Users Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            For I = 1 To 100
                ChkEmpList(I) = MyDR.Item("U" & Trim(Str(I)))
            Next
            MyDR.Close()
        End If
        ' After a load with Change True, OldPass is empty. NewPass therefore becomes editable only
        ' when the stored password is empty; otherwise the old password must be typed first, which
        ' OldPass_TextChanged checks.
        If OldPass.Text = PassW Then
            Label2.Enabled = True
            NewPass.Enabled = True
        Else
            Label2.Enabled = False
            NewPass.Enabled = False
        End If
        ' The caption is set here as well, because assigning Check0.Checked above fires its
        ' handler only when the value actually changes.
        If Check0.Checked Then
            Check0.Text = "مالك"
        Else
            Check0.Text = "مستثمر"
        End If
        ' Setting SelectedIndex to 0 raises SelectedIndexChanged only when the index changes, so
        ' Checks is called directly to redraw in every case.
        List1.SelectedIndex = 0
        Call Checks()
        Exit Sub
Read_Card_Err:
        Close_Net()
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub
    ''' <summary>
    ''' Users_List and List_Id share indexes, so the picked name's record number is read from
    ''' List_Id at the same position. The full card, including name and password, is then loaded.
    ''' </summary>
    Private Sub Users_List_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Users_List.SelectedIndexChanged
        List_Id.SelectedIndex = Users_List.SelectedIndex
        NumRec = List_Id.Items(List_Id.SelectedIndex) : Call Read_Card(True)
    End Sub
    ''' <summary>
    ''' Prepares an unsaved user. NumRec 0 makes the next S_Save create rows in Users, Constants,
    ''' Others and Emp_Users, and every right starts out granted.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        NumRec = 0 : PassW = ""
        ' Setting Check0 to True may already fire its handler and fill the arrays. The loops below
        ' set them anyway, so the result is the same either way.
        UserName.Clear() : Check0.Checked = True : OldPass.Clear() : NewPass.Clear()
        Dim I As Integer, NC As Integer
        For I = 1 To 169
            CheckList(I) = True
        Next
        For NC = 1 To 100
            ChkEmpList(NC) = True
        Next
        ' With PassW empty there is nothing to verify, so NewPass is enabled straight away.
        Label2.Enabled = True : NewPass.Enabled = True
        List1.SelectedIndex = 0 : Call Checks()
        UserName.Focus()
    End Sub
    ''' <summary>
    ''' After saving, the list is reloaded and the first user selected. That loads the first user's
    ''' card, not necessarily the one just saved.
    ''' </summary>
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Call S_Save() : Call Read_Users() : Users_List.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Deletes the rows of NumRec from the four tables that S_Save writes. The user held in
    ''' Users_Number cannot be deleted, and NumRec 0 (an unsaved user) does nothing.
    ''' </summary>
    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        Dim Msg As Integer
        If NumRec = Users_Number Then
            MsgBox("! لا تستطيع حذف هذا المستثمر", MsgBoxStyle.Exclamation, STitle)
        ElseIf NumRec <> 0 Then
            ' Users_Check(1) decides whether to ask for confirmation. When it is off, Msg is set
            ' to 6, the Yes result, and the delete goes ahead without a prompt.
            If Users_Check(1) Then : Msg = MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle) : Else : Msg = 6 : End If
            If Msg = 6 Then
                Call Data_Delete("Users", " Where [Number] = " & NumRec)
                Call Data_Delete("Constants", " Where [Number] = " & NumRec)
                Call Data_Delete("Others", " Where [Number] = " & NumRec)
                Call Data_Delete("Emp_Users", " Where [Number] = " & NumRec)
                ' Reloading the list and selecting the first user replaces the deleted card on
                ' screen.
                Call Read_Users() : Users_List.SelectedIndex = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the rights of a user picked in FrmUserA into the arrays of the user being edited.
    ''' Nothing is written until S_Save runs.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim FUA As New FrmUserA
        If FUA.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' NumRec is parked in T_NumRec so Read_Card can read the source user's rows. It is
            ' restored afterwards so a later save goes to the current user, not the source one.
            T_NumRec = NumRec
            ' FrmUserA pairs its List1 and List_Id by index in the same way this form does.
            FUA.List_Id.SelectedIndex = FUA.List1.SelectedIndex
            NumRec = FUA.List_Id.Items(FUA.List_Id.SelectedIndex)
            Call Read_Card(False)
            NumRec = T_NumRec
        End If
    End Sub
    ''' <summary>
    ''' Asks before closing only when Users_Check(3) is set. The style adds Question (32),
    ''' AbortRetryIgnore (2) and OkCancel (1) for 35, which MsgBox shows as Yes/No/Cancel with a
    ''' question icon. Cancel (2) keeps the form open, Yes (6) saves and closes, and No closes
    ''' without saving.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim Msg As Integer
        If Users_Check(3) Then
            Msg = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel, STitle)
            If Msg = 2 Then : Exit Sub
            ElseIf Msg = 6 Then : Call S_Save() : End If : Me.Close()
        Else : Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Escape and F10 act as button clicks by focusing the button and sending Enter. F10 does
    ''' nothing while CmdSave is disabled.
    ''' </summary>
    Private Sub FrmCNA2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            CmdExit.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus() : SendKeys.Send("{Enter}")
        End If
    End Sub
    ''' <summary>
    ''' Opening the form fills the user list and selects the first entry. That loads the first
    ''' user's card through Users_List_SelectedIndexChanged.
    ''' </summary>
    Private Sub FrmCNA2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Read_Users() : Users_List.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' This runs on every change to OldPass. NewPass unlocks as soon as OldPass matches the stored
    ''' password and locks again on any further edit.
    ''' </summary>
    Private Sub OldPass_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OldPass.TextChanged
        If OldPass.Text = PassW Then
            Label2.Enabled = True
            NewPass.Enabled = True
        Else
            Label2.Enabled = False
            NewPass.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' One handler serves three boxes and swallows the single-quote key, so apostrophes cannot be
    ''' typed there. Text that arrives without a key press, such as a paste, skips this handler;
    ''' S_Save still doubles any quotes it contains.
    ''' </summary>
    Private Sub UserName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UserName.KeyPress, NewPass.KeyPress, OldPass.KeyPress
        If e.KeyChar = "'" Then : e.Handled = True : End If
    End Sub
End Class
