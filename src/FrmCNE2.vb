Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

''' <summary>
''' Windows form for editing user accounts: the name, password, an owner flag (Code) and two sets of
''' permission flags, saved to the Users, Emp_Users and Constants tables. The flags live in
''' CheckList and ChkEmpList. Check1–Check10 are only a ten-slot window onto them: Checks remaps the
''' slots whenever List1 changes, and every Check handler writes back through the same mapping.
''' NumRec names the record being edited, and 0 means a new user that has not been saved.
''' </summary>
Public Class FrmCNE2
    ''' <summary>
    ''' NumRec is the Number key shared by the user's rows in Users, Constants, Others and
    ''' Emp_Users, and 0 marks a user that S_Save must first create. PassW holds the password loaded
    ''' by Read_Card. S_Save always writes PassW back, so it must stay current even when the
    ''' password is not being changed.
    ''' </summary>
    Dim NumRec As Long = 0, PassW As String = ""
    ''' <summary>
    ''' List_Id is never shown. Read_Users fills it in step with Users_List, so the same index gives
    ''' a user's name in one and that user's Number in the other. CheckList spans 0–169 and
    ''' ChkEmpList 0–100, but every loop starts at 1, so index 0 of both is never read or written.
    ''' Flag i corresponds to the database column "U" &amp; i.
    ''' </summary>
    Dim List_Id As New ListBox, CheckList(169) As Boolean, ChkEmpList(100) As Boolean
    ''' <summary>
    ''' Reloads both lists from the whole Users table. Both are cleared together and then appended
    ''' pairwise in reader order, which keeps the index link with List_Id. No ORDER BY is given, so
    ''' the order is whatever the database returns. If DatabaseType matches none of the three
    ''' branches, both lists stay empty.
    ''' </summary>
    Private Sub Read_Users()
        Users_List.Items.Clear() : List_Id.Items.Clear()
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM Users"
            ' The same read loop is written three times because each provider has its own command
            ' and reader globals (GSQLCmd/GDR, AccessCmd/AccessDR, MySQLCmd/MyDR). Any change to
            ' the query or the columns read must be repeated in all three branches.
            GDR = GSQLCmd.ExecuteReader
            While GDR.Read
                List_Id.Items.Add(GDR("Number")) : Users_List.Items.Add(GDR("UserName"))
            End While : GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM Users"
            AccessDR = AccessCmd.ExecuteReader
            While AccessDR.Read
                List_Id.Items.Add(AccessDR("Number")) : Users_List.Items.Add(AccessDR("UserName"))
            End While : AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM Users"
            MyDR = MySQLCmd.ExecuteReader
            While MyDR.Read
                List_Id.Items.Add(MyDR("Number")) : Users_List.Items.Add(MyDR("UserName"))
            End While : MyDR.Close()
        End If
    End Sub
    ''' <summary>
    ''' Writes the form's state to the database. For a new user it first creates the rows, then
    ''' rewrites the name, password, Code and all flags with UPDATE statements built as text and
    ''' keyed by NumRec. If the edited record is the signed-in user (Users_Number), it also
    ''' refreshes that user's in-memory rights and the SSP filter fragments.
    ''' </summary>
    Private Sub S_Save()
        ' Up accumulates "[Column] = value, " pairs. The last column of each statement is appended
        ' separately so the list never ends in a trailing comma. Open_Net is paired with the
        ' Close_Net after the updates.
        Dim Up As String = "", Add_Record As Boolean = False : Open_Net()
        ' NumRec = 0 is the new-user case that CmdNew sets up. Each Add_Rec_Empty call overwrites
        ' NumRec, so only the value returned for Emp_Users survives. Every later UPDATE here, and
        ' the deletes in CmdDel, use that single number for all four tables, so the rows created
        ' here are expected to share it.
        If NumRec = 0 Then
            Add_Record = True
            NumRec = Add_Rec_Empty(2, "Users")
            NumRec = Add_Rec_Empty(4, "Constants")
            NumRec = Add_Rec_Empty(6, "Others")
            NumRec = Add_Rec_Empty(15, "Emp_Users")
        End If
        ' Only a newly created user gets its Constants row filled in. Check0–Check39 are copied
        ' from Users_Check(0)–(39), giving 40 columns, and UserName is set to STitle. S_Save
        ' leaves an existing user's Constants row alone.
        If Add_Record = True Then
            For i = 0 To 39
                ' Concatenating a Boolean yields "True" or "False". SQL Server gets the value
                ' quoted, e.g. [Check3] = 'True', while Access and MySQL get the bare keyword,
                ' [Check3] = True. The same split recurs throughout S_Save and in the SSP
                ' fragments.
                If DatabaseType = DBType.SqlServer Then
                    Up += "[Check" & Trim(Str(i)) & "] = '" & Users_Check(i) & "', "
                Else
                    Up += "[Check" & Trim(Str(i)) & "] = " & Users_Check(i) & ", "
                End If
            Next : Data_UpDate("Constants", Up & "[UserName] = '" & STitle & "'", " Where [Number] = " & NumRec)
        End If
        ' The password changes only when the old-password box matches the stored one. Otherwise
        ' PassW keeps its loaded value and is written back unchanged. For a new user PassW is "",
        ' so an empty OldPass accepts NewPass. When they match, an empty NewPass sets the password
        ' to "".
        If OldPass.Text = PassW Then PassW = NewPass.Text
        ' On SQL Server each table gets a single UPDATE: Users receives UserName, PassWord, Code
        ' and U1–U169, and Emp_Users receives U1–U100. Single quotes in the name and password are
        ' doubled, so O'Neil is written as 'O''Neil'.
        If DatabaseType = DBType.SqlServer Then : Up = ""
            For i = 1 To 168
                ' Trim(Str(i)) gives the column number without the leading space that Str adds to
                ' positive values. Str(12) is " 12", so the fragment becomes [U12] = 'False', .
                Up += "[U" & Trim(Str(i)) & "] = '" & CheckList(i) & "', "
            Next : Data_UpDate("Users", "[UserName] = '" & UserName.Text.Replace("'", "''") & "', " & _
                "[PassWord] = '" & PassW.Replace("'", "''") & "', " & "[Code] = '" & Check0.Checked & "', " & Up & "[U169] = '" & CheckList(169) & "'", " Where [Number] = " & NumRec)
            ' Up must be reset before each statement, or the Users pairs would be carried into the
            ' Emp_Users statement and name columns that table is never given here.
            Up = ""
            For i = 1 To 99
                Up += "[U" & Trim(Str(i)) & "] = '" & ChkEmpList(i) & "', "
            Next : Data_UpDate("Emp_Users", Up & "[U100] = '" & ChkEmpList(100) & "'", " Where [Number] = " & NumRec)
        Else : Up = ""
            For i = 1 To 84
                Up += "[U" & Trim(Str(i)) & "] = " & CheckList(i) & ", "
            Next
            ' In this branch Code and the flags are bare True/False rather than quoted, matching
            ' the literal style of the non-SQL Server providers. The name and password remain
            ' quoted strings with doubled apostrophes.
            Data_UpDate("Users", "[UserName] = '" & UserName.Text.Replace("'", "''") & "', " & _
                "[PassWord] = '" & PassW.Replace("'", "''") & "', " & "[Code] = " & Check0.Checked & ", " & Up & "[U169] = " & CheckList(169), " Where [Number] = " & NumRec)
            ' Reset so the second Users statement carries only U85–U168 and not the pairs already
            ' sent.
            Up = ""
            For i = 85 To 168
                Up += "[U" & Trim(Str(i)) & "] = " & CheckList(i) & ", "
            Next
            ' Second half of the Users update, covering U85–U168. It again includes the name,
            ' password, Code and U169, so the row ends up fully written.
            Data_UpDate("Users", "[UserName] = '" & UserName.Text.Replace("'", "''") & "', " & _
                "[PassWord] = '" & PassW.Replace("'", "''") & "', " & "[Code] = " & Check0.Checked & ", " & Up & "[U169] = " & CheckList(169), " Where [Number] = " & NumRec)
            ' Reset before switching to Emp_Users, whose statements must not include the Users
            ' columns.
            Up = ""
            For i = 1 To 84
                Up += "[U" & Trim(Str(i)) & "] = " & ChkEmpList(i) & ", "
            Next
            ' Emp_Users U1–U84 plus U100. The next statement writes U85–U99 and U100 again.
            Data_UpDate("Emp_Users", Up & "[U100] = " & ChkEmpList(100), " Where [Number] = " & NumRec)
            Up = ""
            For i = 85 To 99
                Up += "[U" & Trim(Str(i)) & "] = " & ChkEmpList(i) & ", "
            Next
            Data_UpDate("Emp_Users", Up & "[U100] = " & ChkEmpList(100), " Where [Number] = " & NumRec)
        End If
        ' Closes the connection opened at the start, before the in-memory refresh below, which
        ' does not use the database.
        Close_Net()
        ' The global rights are refreshed only when the edited record is the signed-in user, so
        ' the session's in-memory copy matches what was just saved. Edits to other users change
        ' only the database. Users_CheckL(0) takes the owner flag, and indices 1–169 take
        ' CheckList.
        If NumRec = Users_Number Then
            ' C is the next free slot in SSP. It advances once for each watched flag, whatever the
            ' flag's value, so each watched index always lands in the same slot. The 13 CheckList
            ' indices fill SSP(0)–SSP(12), and the 3 ChkEmpList indices fill SSP(13)–SSP(15).
            Dim C As Byte = 0 : Users_UserName = UserName.Text : Users_CheckL(0) = Check0.Checked
            For i = 1 To 169
                Users_CheckL(i) = CheckList(i)
                ' Most watched indices are the flags that Checks labels Special Record, e.g.
                ' CheckList(66) for List1 item 9 and CheckList(126) for item 16. CheckList(19) is
                ' item 6's Not Available. An allowed flag leaves its SSP slot empty. A denied flag
                ' stores a clause that, appended to a WHERE, keeps only rows whose SP is false.
                ' For example, CheckList(7) = False on SQL Server gives SSP(0) = " And [SP] =
                ' 'False'".
                If (i = 7 Or i = 19 Or i = 26 Or i = 36 Or i = 46 Or i = 56 Or i = 66 Or i = 76 Or i = 86 Or i = 96 Or i = 106 Or i = 116 Or i = 126) And Users_CheckL(i) = True Then
                    SSP(C) = ""
                    C += 1
                ElseIf (i = 7 Or i = 19 Or i = 26 Or i = 36 Or i = 46 Or i = 56 Or i = 66 Or i = 76 Or i = 86 Or i = 96 Or i = 106 Or i = 116 Or i = 126) And Users_CheckL(i) = False Then
                    ' In a single-line If, everything after Then, including the GoTo, runs only
                    ' when the condition holds. The GoTo therefore jumps past the remaining
                    ' provider checks to the shared C += 1. If DatabaseType matches none of them,
                    ' the slot keeps its previous content but C still advances.
                    If DatabaseType = DBType.SqlServer Then SSP(C) = " And [SP] = 'False'" : GoTo 2226
                    If DatabaseType = DBType.Access Then SSP(C) = " And [SP] = False" : GoTo 2226
                    If DatabaseType = DBType.MySQL Then SSP(C) = " And SP = False"
2226:               C += 1
                End If
            Next : For i = 1 To 100
                Users_EmpChk(i) = ChkEmpList(i)
                If (i = 7 Or i = 17 Or i = 36) And Users_EmpChk(i) = True Then
                    SSP(C) = ""
                    C += 1
                ElseIf (i = 7 Or i = 17 Or i = 36) And Users_EmpChk(i) = False Then
                    If DatabaseType = DBType.SqlServer Then SSP(C) = " And [SP] = 'False'" : GoTo 2228
                    If DatabaseType = DBType.Access Then SSP(C) = " And [SP] = False" : GoTo 2228
                    If DatabaseType = DBType.MySQL Then SSP(C) = " And SP = False"
2228:               C += 1
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Turns the List1 selection into a view of ten checkboxes. Each case sets which of
    ''' Check1–Check10 are visible, their captions, and their Checked state from a fixed range of
    ''' CheckList or ChkEmpList. Assigning Checked can raise each CheckedChanged handler, which
    ''' writes the same value back through the identical mapping, so the arrays are unchanged. Cases
    ''' compare List1.Text with item text, so two items with identical text would both resolve to
    ''' the first matching case.
    ''' </summary>
    Private Sub Checks()
        ' If the text matches no item, for instance with nothing selected, no case runs. The boxes
        ' then keep their previous captions and states, and the handlers, doing the same Select,
        ' write nothing either.
        Select Case List1.Text
            ' Item 0 shows ChkEmpList(11)–(18) as eight boxes. Check9 and Check10 are hidden but
            ' still loaded from ChkEmpList(19) and (20), and their handlers write them back to the
            ' same indices.
            Case Is = List1.Items(0)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "Print"
                Check6.Text = "Reading Balances" : Check7.Text = "Special Record"
                Check8.Text = "View As Table" : Check9.Text = "" : Check10.Text = ""
                If ChkEmpList(11) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If ChkEmpList(12) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If ChkEmpList(13) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If ChkEmpList(14) = True Then : Check4.Checked = True
                Else : Check4.Checked = False : End If : If ChkEmpList(15) = True Then : Check5.Checked = True
                Else : Check5.Checked = False : End If : If ChkEmpList(16) = True Then : Check6.Checked = True
                Else : Check6.Checked = False : End If : If ChkEmpList(17) = True Then : Check7.Checked = True
                Else : Check7.Checked = False : End If : If ChkEmpList(18) = True Then : Check8.Checked = True
                Else : Check8.Checked = False : End If : If ChkEmpList(19) = True Then : Check9.Checked = True
                Else : Check9.Checked = False : End If : If ChkEmpList(20) = True Then : Check10.Checked = True
                Else : Check10.Checked = False
                End If
            ' Item 1 shows CheckList(1)–(8), and CheckList(9) and (10) are loaded into the hidden
            ' Check9 and Check10. CheckList(7), the Special Record box here, feeds SSP(0) in
            ' S_Save.
            Case Is = List1.Items(1)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "Print"
                Check6.Text = "Reading Balances" : Check7.Text = "Special Record"
                Check8.Text = "View As Table" : Check9.Text = "" : Check10.Text = ""
                If CheckList(1) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(2) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If CheckList(3) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If CheckList(4) = True Then : Check4.Checked = True
                Else : Check4.Checked = False : End If : If CheckList(5) = True Then : Check5.Checked = True
                Else : Check5.Checked = False : End If : If CheckList(6) = True Then : Check6.Checked = True
                Else : Check6.Checked = False : End If : If CheckList(7) = True Then : Check7.Checked = True
                Else : Check7.Checked = False : End If : If CheckList(8) = True Then : Check8.Checked = True
                Else : Check8.Checked = False : End If : If CheckList(9) = True Then : Check9.Checked = True
                Else : Check9.Checked = False : End If : If CheckList(10) = True Then : Check10.Checked = True
                Else : Check10.Checked = False
                End If
            ' Item 2 uses ChkEmpList(1)–(6), with View As Table at position 6. Check7–Check10 are
            ' hidden but loaded from ChkEmpList(7)–(10), and ChkEmpList(7) drives SSP(13).
            Case Is = List1.Items(2)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "Print"
                Check6.Text = "View As Table" : Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If ChkEmpList(1) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If ChkEmpList(2) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If ChkEmpList(3) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If ChkEmpList(4) = True Then : Check4.Checked = True
                Else : Check4.Checked = False : End If : If ChkEmpList(5) = True Then : Check5.Checked = True
                Else : Check5.Checked = False : End If : If ChkEmpList(6) = True Then : Check6.Checked = True
                Else : Check6.Checked = False : End If : If ChkEmpList(7) = True Then : Check7.Checked = True
                Else : Check7.Checked = False : End If : If ChkEmpList(8) = True Then : Check8.Checked = True
                Else : Check8.Checked = False : End If : If ChkEmpList(9) = True Then : Check9.Checked = True
                Else : Check9.Checked = False : End If : If ChkEmpList(10) = True Then : Check10.Checked = True
                Else : Check10.Checked = False
                End If
            ' Item 3 has five boxes from ChkEmpList(21)–(25). Check6–Check10 are neither loaded
            ' nor written back for this item, so they stay hidden with whatever state the previous
            ' item left.
            Case Is = List1.Items(3)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = True : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "Print"
                Check6.Text = "" : Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If ChkEmpList(21) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If ChkEmpList(22) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If ChkEmpList(23) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If ChkEmpList(24) = True Then : Check4.Checked = True
                Else : Check4.Checked = False : End If : If ChkEmpList(25) = True Then : Check5.Checked = True
                Else : Check5.Checked = False
                End If
            ' Item 4 has four boxes, CheckList(135)–(138). The small four-flag and two-flag blocks
            ' are not numbered in item order. The handlers hard-code the same numbers, so any
            ' renumbering must be made in Checks and in every affected handler together.
            Case Is = List1.Items(4)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = ""
                Check6.Text = "" : Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(135) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(136) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If CheckList(137) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If CheckList(138) = True Then : Check4.Checked = True
                Else : Check4.Checked = False
                End If
            ' Item 5 has four boxes, CheckList(131)–(134), captioned View/Edit/Add/Delete.
            Case Is = List1.Items(5)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = ""
                Check6.Text = "" : Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(131) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(132) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If CheckList(133) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If CheckList(134) = True Then : Check4.Checked = True
                Else : Check4.Checked = False
                End If
            ' Item 6 shows all ten boxes from CheckList(11)–(20). CheckList(16) is Reading
            ' Balances, and CheckList(19), Not Available, feeds SSP(1).
            Case Is = List1.Items(6)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True
                Check10.Visible = True : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "Print"
                Check6.Text = "Reading Balances" : Check7.Text = "Reading Cost Price"
                Check8.Text = "Reading Sale Price" : Check9.Text = "Not Available"
                Check10.Text = "View As Table"
                If CheckList(11) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(12) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If CheckList(13) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If CheckList(14) = True Then : Check4.Checked = True
                Else : Check4.Checked = False : End If : If CheckList(15) = True Then : Check5.Checked = True
                Else : Check5.Checked = False : End If : If CheckList(16) = True Then : Check6.Checked = True
                Else : Check6.Checked = False : End If : If CheckList(17) = True Then : Check7.Checked = True
                Else : Check7.Checked = False : End If : If CheckList(18) = True Then : Check8.Checked = True
                Else : Check8.Checked = False : End If : If CheckList(19) = True Then : Check9.Checked = True
                Else : Check9.Checked = False : End If : If CheckList(20) = True Then : Check10.Checked = True
                Else : Check10.Checked = False
                End If
            ' Item 7 has four boxes, CheckList(139)–(142).
            Case Is = List1.Items(7)          ' Currencies 
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = ""
                Check6.Text = "" : Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(139) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(140) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If CheckList(141) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If CheckList(142) = True Then : Check4.Checked = True
                Else : Check4.Checked = False
                End If
            ' Item 8 has four boxes, CheckList(147)–(150).
            Case Is = List1.Items(8)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = ""
                Check6.Text = "" : Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(147) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(148) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If CheckList(149) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If CheckList(150) = True Then : Check4.Checked = True
                Else : Check4.Checked = False
                End If
            ' Item 9 uses CheckList(61)–(70). Position 6, Special Record (CheckList(66)), is one
            ' of the flags that feed an SSP slot.
            Case Is = List1.Items(9)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True
                Check10.Visible = True : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "Print"
                Check6.Text = "Special Record" : Check7.Text = "Confirm"
                Check8.Text = "Draft" : Check9.Text = "View As Table" : Check10.Text = "Exported"
                If CheckList(61) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(62) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If CheckList(63) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If CheckList(64) = True Then : Check4.Checked = True
                Else : Check4.Checked = False : End If : If CheckList(65) = True Then : Check5.Checked = True
                Else : Check5.Checked = False : End If : If CheckList(66) = True Then : Check6.Checked = True
                Else : Check6.Checked = False : End If : If CheckList(67) = True Then : Check7.Checked = True
                Else : Check7.Checked = False : End If : If CheckList(68) = True Then : Check8.Checked = True
                Else : Check8.Checked = False : End If : If CheckList(69) = True Then : Check9.Checked = True
                Else : Check9.Checked = False : End If : If CheckList(70) = True Then : Check10.Checked = True
                Else : Check10.Checked = False
                End If
            ' Item 10 has the same captions as item 9 over CheckList(71)–(80), and CheckList(76)
            ' feeds an SSP slot.
            Case Is = List1.Items(10)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True
                Check10.Visible = True : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "Print"
                Check6.Text = "Special Record" : Check7.Text = "Confirm"
                Check8.Text = "Draft" : Check9.Text = "View As Table" : Check10.Text = "Exported"
                If CheckList(71) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(72) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If CheckList(73) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If CheckList(74) = True Then : Check4.Checked = True
                Else : Check4.Checked = False : End If : If CheckList(75) = True Then : Check5.Checked = True
                Else : Check5.Checked = False : End If : If CheckList(76) = True Then : Check6.Checked = True
                Else : Check6.Checked = False : End If : If CheckList(77) = True Then : Check7.Checked = True
                Else : Check7.Checked = False : End If : If CheckList(78) = True Then : Check8.Checked = True
                Else : Check8.Checked = False : End If : If CheckList(79) = True Then : Check9.Checked = True
                Else : Check9.Checked = False : End If : If CheckList(80) = True Then : Check10.Checked = True
                Else : Check10.Checked = False
                End If
            ' Item 11 is the ChkEmpList block with these captions, ChkEmpList(31)–(40).
            ' ChkEmpList(36) is its Special Record flag and fills SSP(15).
            Case Is = List1.Items(11)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True
                Check10.Visible = True : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "Print"
                Check6.Text = "Special Record" : Check7.Text = "Confirm"
                Check8.Text = "Draft" : Check9.Text = "View As Table" : Check10.Text = "Exported"
                If ChkEmpList(31) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If ChkEmpList(32) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If ChkEmpList(33) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If ChkEmpList(34) = True Then : Check4.Checked = True
                Else : Check4.Checked = False : End If : If ChkEmpList(35) = True Then : Check5.Checked = True
                Else : Check5.Checked = False : End If : If ChkEmpList(36) = True Then : Check6.Checked = True
                Else : Check6.Checked = False : End If : If ChkEmpList(37) = True Then : Check7.Checked = True
                Else : Check7.Checked = False : End If : If ChkEmpList(38) = True Then : Check8.Checked = True
                Else : Check8.Checked = False : End If : If ChkEmpList(39) = True Then : Check9.Checked = True
                Else : Check9.Checked = False : End If : If ChkEmpList(40) = True Then : Check10.Checked = True
                Else : Check10.Checked = False
                End If
            ' Item 12 uses CheckList(51)–(60). Position 6, CheckList(56), is one of the SSP flags.
            Case Is = List1.Items(12)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True
                Check10.Visible = True : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "Print"
                Check6.Text = "Special Record" : Check7.Text = "Confirm"
                Check8.Text = "Draft" : Check9.Text = "View As Table" : Check10.Text = "Exported"
                If CheckList(51) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(52) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If CheckList(53) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If CheckList(54) = True Then : Check4.Checked = True
                Else : Check4.Checked = False : End If : If CheckList(55) = True Then : Check5.Checked = True
                Else : Check5.Checked = False : End If : If CheckList(56) = True Then : Check6.Checked = True
                Else : Check6.Checked = False : End If : If CheckList(57) = True Then : Check7.Checked = True
                Else : Check7.Checked = False : End If : If CheckList(58) = True Then : Check8.Checked = True
                Else : Check8.Checked = False : End If : If CheckList(59) = True Then : Check9.Checked = True
                Else : Check9.Checked = False : End If : If CheckList(60) = True Then : Check10.Checked = True
                Else : Check10.Checked = False
                End If
            ' Item 13 has eight captions over CheckList(111)–(118), and CheckList(119) and (120)
            ' are loaded into hidden boxes. CheckList(116) is its Special Record flag.
            Case Is = List1.Items(13)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "Print"
                Check6.Text = "Special Record" : Check7.Text = "View As Table"
                Check8.Text = "Exported" : Check9.Text = "" : Check10.Text = ""
                If CheckList(111) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(112) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If CheckList(113) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If CheckList(114) = True Then : Check4.Checked = True
                Else : Check4.Checked = False : End If : If CheckList(115) = True Then : Check5.Checked = True
                Else : Check5.Checked = False : End If : If CheckList(116) = True Then : Check6.Checked = True
                Else : Check6.Checked = False : End If : If CheckList(117) = True Then : Check7.Checked = True
                Else : Check7.Checked = False : End If : If CheckList(118) = True Then : Check8.Checked = True
                Else : Check8.Checked = False : End If : If CheckList(119) = True Then : Check9.Checked = True
                Else : Check9.Checked = False : End If : If CheckList(120) = True Then : Check10.Checked = True
                Else : Check10.Checked = False
                End If
            ' Item 14 uses CheckList(81)–(90), with CheckList(86) as its Special Record flag.
            Case Is = List1.Items(14)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True
                Check10.Visible = True : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "Print"
                Check6.Text = "Special Record" : Check7.Text = "Confirm"
                Check8.Text = "Draft" : Check9.Text = "View As Table" : Check10.Text = "Exported"
                If CheckList(81) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(82) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If CheckList(83) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If CheckList(84) = True Then : Check4.Checked = True
                Else : Check4.Checked = False : End If : If CheckList(85) = True Then : Check5.Checked = True
                Else : Check5.Checked = False : End If : If CheckList(86) = True Then : Check6.Checked = True
                Else : Check6.Checked = False : End If : If CheckList(87) = True Then : Check7.Checked = True
                Else : Check7.Checked = False : End If : If CheckList(88) = True Then : Check8.Checked = True
                Else : Check8.Checked = False : End If : If CheckList(89) = True Then : Check9.Checked = True
                Else : Check9.Checked = False : End If : If CheckList(90) = True Then : Check10.Checked = True
                Else : Check10.Checked = False
                End If
            ' Item 15 uses CheckList(91)–(100), with CheckList(96) as its Special Record flag.
            Case Is = List1.Items(15)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True
                Check10.Visible = True : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "Print"
                Check6.Text = "Special Record" : Check7.Text = "Confirm"
                Check8.Text = "Draft" : Check9.Text = "View As Table" : Check10.Text = "Exported"
                If CheckList(91) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(92) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If CheckList(93) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If CheckList(94) = True Then : Check4.Checked = True
                Else : Check4.Checked = False : End If : If CheckList(95) = True Then : Check5.Checked = True
                Else : Check5.Checked = False : End If : If CheckList(96) = True Then : Check6.Checked = True
                Else : Check6.Checked = False : End If : If CheckList(97) = True Then : Check7.Checked = True
                Else : Check7.Checked = False : End If : If CheckList(98) = True Then : Check8.Checked = True
                Else : Check8.Checked = False : End If : If CheckList(99) = True Then : Check9.Checked = True
                Else : Check9.Checked = False : End If : If CheckList(100) = True Then : Check10.Checked = True
                Else : Check10.Checked = False
                End If
            ' Item 16 uses CheckList(121)–(130), with CheckList(126) as its Special Record flag.
            Case Is = List1.Items(16)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True
                Check10.Visible = True : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "Print"
                Check6.Text = "Special Record" : Check7.Text = "Confirm"
                Check8.Text = "Draft" : Check9.Text = "View As Table" : Check10.Text = "Exported"
                If CheckList(121) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(122) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If CheckList(123) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If CheckList(124) = True Then : Check4.Checked = True
                Else : Check4.Checked = False : End If : If CheckList(125) = True Then : Check5.Checked = True
                Else : Check5.Checked = False : End If : If CheckList(126) = True Then : Check6.Checked = True
                Else : Check6.Checked = False : End If : If CheckList(127) = True Then : Check7.Checked = True
                Else : Check7.Checked = False : End If : If CheckList(128) = True Then : Check8.Checked = True
                Else : Check8.Checked = False : End If : If CheckList(129) = True Then : Check9.Checked = True
                Else : Check9.Checked = False : End If : If CheckList(130) = True Then : Check10.Checked = True
                Else : Check10.Checked = False
                End If
            ' Item 17 uses CheckList(101)–(110), with CheckList(106) as its Special Record flag.
            Case Is = List1.Items(17)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True
                Check10.Visible = True : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "Print"
                Check6.Text = "Special Record" : Check7.Text = "Confirm"
                Check8.Text = "Draft" : Check9.Text = "View As Table" : Check10.Text = "Exported"
                If CheckList(101) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(102) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If CheckList(103) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If CheckList(104) = True Then : Check4.Checked = True
                Else : Check4.Checked = False : End If : If CheckList(105) = True Then : Check5.Checked = True
                Else : Check5.Checked = False : End If : If CheckList(106) = True Then : Check6.Checked = True
                Else : Check6.Checked = False : End If : If CheckList(107) = True Then : Check7.Checked = True
                Else : Check7.Checked = False : End If : If CheckList(108) = True Then : Check8.Checked = True
                Else : Check8.Checked = False : End If : If CheckList(109) = True Then : Check9.Checked = True
                Else : Check9.Checked = False : End If : If CheckList(110) = True Then : Check10.Checked = True
                Else : Check10.Checked = False
                End If
            ' Item 18 uses CheckList(31)–(40), and CheckList(36) feeds an SSP slot.
            Case Is = List1.Items(18)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True
                Check10.Visible = True : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "Print"
                Check6.Text = "Special Record" : Check7.Text = "Confirm"
                Check8.Text = "Draft" : Check9.Text = "View As Table" : Check10.Text = "Exported"
                If CheckList(31) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(32) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If CheckList(33) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If CheckList(34) = True Then : Check4.Checked = True
                Else : Check4.Checked = False : End If : If CheckList(35) = True Then : Check5.Checked = True
                Else : Check5.Checked = False : End If : If CheckList(36) = True Then : Check6.Checked = True
                Else : Check6.Checked = False : End If : If CheckList(37) = True Then : Check7.Checked = True
                Else : Check7.Checked = False : End If : If CheckList(38) = True Then : Check8.Checked = True
                Else : Check8.Checked = False : End If : If CheckList(39) = True Then : Check9.Checked = True
                Else : Check9.Checked = False : End If : If CheckList(40) = True Then : Check10.Checked = True
                Else : Check10.Checked = False
                End If
            ' Item 19 has nine visible boxes over CheckList(21)–(29) and no View As Table, while
            ' CheckList(30) goes into the hidden Check10. Position 6, CheckList(26), feeds SSP(2).
            Case Is = List1.Items(19)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = True : Check6.Visible = True
                Check7.Visible = True : Check8.Visible = True : Check9.Visible = True
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = "Print"
                Check6.Text = "Special Record" : Check7.Text = "Confirm"
                Check8.Text = "Draft" : Check9.Text = "Exported" : Check10.Text = ""
                If CheckList(21) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(22) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If CheckList(23) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If CheckList(24) = True Then : Check4.Checked = True
                Else : Check4.Checked = False : End If : If CheckList(25) = True Then : Check5.Checked = True
                Else : Check5.Checked = False : End If : If CheckList(26) = True Then : Check6.Checked = True
                Else : Check6.Checked = False : End If : If CheckList(27) = True Then : Check7.Checked = True
                Else : Check7.Checked = False : End If : If CheckList(28) = True Then : Check8.Checked = True
                Else : Check8.Checked = False : End If : If CheckList(29) = True Then : Check9.Checked = True
                Else : Check9.Checked = False : End If : If CheckList(30) = True Then : Check10.Checked = True
                Else : Check10.Checked = False
                End If
            ' Items 20–28 each expose only View and Print as a consecutive pair. Item 20 uses
            ' CheckList(41)/(42), and items 21–28 use pairs between 151 and 166 in the
            ' non-sequential order shown below.
            Case Is = List1.Items(20)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = False
                Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Print"
                Check3.Text = "" : Check4.Text = ""
                Check5.Text = "" : Check6.Text = "" : Check7.Text = ""
                Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(41) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(42) = True Then : Check2.Checked = True
                Else : Check2.Checked = False
                End If
            ' Item 21 uses CheckList(157)/(158).
            Case Is = List1.Items(21)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = False
                Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Print"
                Check3.Text = "" : Check4.Text = ""
                Check5.Text = "" : Check6.Text = "" : Check7.Text = ""
                Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(157) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(158) = True Then : Check2.Checked = True
                Else : Check2.Checked = False
                End If
            ' Item 22 uses CheckList(153)/(154).
            Case Is = List1.Items(22)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = False
                Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Print"
                Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(153) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(154) = True Then : Check2.Checked = True
                Else : Check2.Checked = False
                End If
            ' Item 23 uses CheckList(155)/(156).
            Case Is = List1.Items(23)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = False
                Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Print"
                Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(155) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(156) = True Then : Check2.Checked = True
                Else : Check2.Checked = False
                End If
            ' Item 24 uses CheckList(159)/(160).
            Case Is = List1.Items(24)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = False
                Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Print"
                Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(159) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(160) = True Then : Check2.Checked = True
                Else : Check2.Checked = False
                End If
            ' Item 25 uses CheckList(151)/(152), the lowest pair in this group despite its later
            ' position.
            Case Is = List1.Items(25)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = False
                Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Print"
                Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(151) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(152) = True Then : Check2.Checked = True
                Else : Check2.Checked = False
                End If
            ' Item 26 uses CheckList(161)/(162).
            Case Is = List1.Items(26)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = False
                Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Print"
                Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(161) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(162) = True Then : Check2.Checked = True
                Else : Check2.Checked = False
                End If
            ' Item 27 uses CheckList(163)/(164).
            Case Is = List1.Items(27)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = False
                Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Print"
                Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(163) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(164) = True Then : Check2.Checked = True
                Else : Check2.Checked = False
                End If
            ' Item 28 uses CheckList(165)/(166).
            Case Is = List1.Items(28)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = False
                Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Print"
                Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(165) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(166) = True Then : Check2.Checked = True
                Else : Check2.Checked = False
                End If
            ' Item 29 has four boxes, CheckList(143)–(146).
            Case Is = List1.Items(29)
                Check1.Visible = True : Check2.Visible = True : Check3.Visible = True
                Check4.Visible = True : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = "Edit"
                Check3.Text = "Add" : Check4.Text = "Delete" : Check5.Text = ""
                Check6.Text = "" : Check7.Text = "" : Check8.Text = "" : Check9.Text = ""
                Check10.Text = ""
                If CheckList(143) = True Then : Check1.Checked = True
                Else : Check1.Checked = False : End If : If CheckList(144) = True Then : Check2.Checked = True
                Else : Check2.Checked = False : End If : If CheckList(145) = True Then : Check3.Checked = True
                Else : Check3.Checked = False : End If : If CheckList(146) = True Then : Check4.Checked = True
                Else : Check4.Checked = False
                End If
            ' Item 30 has a single View box over CheckList(167).
            Case Is = List1.Items(30)
                Check1.Visible = True : Check2.Visible = False : Check3.Visible = False
                Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = ""
                Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(167) = True Then : Check1.Checked = True
                Else : Check1.Checked = False
                End If
            ' Item 31 has a single View box over CheckList(169). S_Save appends U169 separately to
            ' every Users statement.
            Case Is = List1.Items(31)
                Check1.Visible = True : Check2.Visible = False : Check3.Visible = False
                Check4.Visible = False : Check5.Visible = False : Check6.Visible = False
                Check7.Visible = False : Check8.Visible = False : Check9.Visible = False
                Check10.Visible = False : Check1.Text = "View" : Check2.Text = ""
                Check3.Text = "" : Check4.Text = "" : Check5.Text = "" : Check6.Text = ""
                Check7.Text = "" : Check8.Text = "" : Check9.Text = "" : Check10.Text = ""
                If CheckList(169) = True Then : Check1.Checked = True
                Else : Check1.Checked = False
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Checking the owner box grants everything: all flags in both arrays become True, and Checks
    ''' redisplays them. Unchecking only relabels the box and leaves the flags as they were.
    ''' Read_Card sets Check0 before reading the flag columns, so during a load the stored flags
    ''' overwrite anything this handler sets.
    ''' </summary>
    Private Sub Check0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check0.CheckedChanged
        If Check0.Checked = True Then
            For i = 1 To 169
                CheckList(i) = True
            Next
            For i = 1 To 100
                ChkEmpList(i) = True
            Next : Check0.Text = "Owner" : Checks()
        Else : Check0.Text = "User"
        End If
    End Sub
    ''' <summary>
    ''' Copies Check1's state into the flag that Checks loaded it from for the current List1 item.
    ''' This table and the matching block in Checks must use the same index for each item, or a box
    ''' would show one flag and save another. Check1 is visible for every item, so all 32 items
    ''' appear here.
    ''' </summary>
    Private Sub Check1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check1.CheckedChanged
        Select Case List1.Text
            Case Is = List1.Items(0) : ChkEmpList(11) = Check1.Checked
            Case Is = List1.Items(1) : CheckList(1) = Check1.Checked
            Case Is = List1.Items(2) : ChkEmpList(1) = Check1.Checked
            Case Is = List1.Items(3) : ChkEmpList(21) = Check1.Checked
            Case Is = List1.Items(4) : CheckList(135) = Check1.Checked
            Case Is = List1.Items(5) : CheckList(131) = Check1.Checked
            Case Is = List1.Items(6) : CheckList(11) = Check1.Checked
            Case Is = List1.Items(7) : CheckList(139) = Check1.Checked
            Case Is = List1.Items(8) : CheckList(147) = Check1.Checked
            Case Is = List1.Items(9) : CheckList(61) = Check1.Checked
            Case Is = List1.Items(10) : CheckList(71) = Check1.Checked
            Case Is = List1.Items(11) : ChkEmpList(31) = Check1.Checked
            Case Is = List1.Items(12) : CheckList(51) = Check1.Checked
            Case Is = List1.Items(13) : CheckList(111) = Check1.Checked
            Case Is = List1.Items(14) : CheckList(81) = Check1.Checked
            Case Is = List1.Items(15) : CheckList(91) = Check1.Checked
            Case Is = List1.Items(16) : CheckList(121) = Check1.Checked
            Case Is = List1.Items(17) : CheckList(101) = Check1.Checked
            Case Is = List1.Items(18) : CheckList(31) = Check1.Checked
            Case Is = List1.Items(19) : CheckList(21) = Check1.Checked
            Case Is = List1.Items(20) : CheckList(41) = Check1.Checked
            Case Is = List1.Items(21) : CheckList(157) = Check1.Checked
            Case Is = List1.Items(22) : CheckList(153) = Check1.Checked
            Case Is = List1.Items(23) : CheckList(155) = Check1.Checked
            Case Is = List1.Items(24) : CheckList(159) = Check1.Checked
            Case Is = List1.Items(25) : CheckList(151) = Check1.Checked
            Case Is = List1.Items(26) : CheckList(161) = Check1.Checked
            Case Is = List1.Items(27) : CheckList(163) = Check1.Checked
            Case Is = List1.Items(28) : CheckList(165) = Check1.Checked
            Case Is = List1.Items(29) : CheckList(143) = Check1.Checked
            Case Is = List1.Items(30) : CheckList(167) = Check1.Checked
            Case Is = List1.Items(31) : CheckList(169) = Check1.Checked
        End Select
    End Sub
    ''' <summary>
    ''' Check2 mapping. Items 30 and 31 are absent because Check2 is hidden there, so nothing is
    ''' written for them.
    ''' </summary>
    Private Sub Check2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check2.CheckedChanged
        Select Case List1.Text
            Case Is = List1.Items(0) : ChkEmpList(12) = Check2.Checked
            Case Is = List1.Items(1) : CheckList(2) = Check2.Checked
            Case Is = List1.Items(2) : ChkEmpList(2) = Check2.Checked
            Case Is = List1.Items(3) : ChkEmpList(22) = Check2.Checked
            Case Is = List1.Items(4) : CheckList(136) = Check2.Checked
            Case Is = List1.Items(5) : CheckList(132) = Check2.Checked
            Case Is = List1.Items(6) : CheckList(12) = Check2.Checked
            Case Is = List1.Items(7) : CheckList(140) = Check2.Checked
            Case Is = List1.Items(8) : CheckList(148) = Check2.Checked
            Case Is = List1.Items(9) : CheckList(62) = Check2.Checked
            Case Is = List1.Items(10) : CheckList(72) = Check2.Checked
            Case Is = List1.Items(11) : ChkEmpList(32) = Check2.Checked
            Case Is = List1.Items(12) : CheckList(52) = Check2.Checked
            Case Is = List1.Items(13) : CheckList(112) = Check2.Checked
            Case Is = List1.Items(14) : CheckList(82) = Check2.Checked
            Case Is = List1.Items(15) : CheckList(92) = Check2.Checked
            Case Is = List1.Items(16) : CheckList(122) = Check2.Checked
            Case Is = List1.Items(17) : CheckList(102) = Check2.Checked
            Case Is = List1.Items(18) : CheckList(32) = Check2.Checked
            Case Is = List1.Items(19) : CheckList(22) = Check2.Checked
            Case Is = List1.Items(20) : CheckList(42) = Check2.Checked
            Case Is = List1.Items(21) : CheckList(158) = Check2.Checked
            Case Is = List1.Items(22) : CheckList(154) = Check2.Checked
            Case Is = List1.Items(23) : CheckList(156) = Check2.Checked
            Case Is = List1.Items(24) : CheckList(160) = Check2.Checked
            Case Is = List1.Items(25) : CheckList(152) = Check2.Checked
            Case Is = List1.Items(26) : CheckList(162) = Check2.Checked
            Case Is = List1.Items(27) : CheckList(164) = Check2.Checked
            Case Is = List1.Items(28) : CheckList(166) = Check2.Checked
            Case Is = List1.Items(29) : CheckList(144) = Check2.Checked
        End Select
    End Sub
    ''' <summary>
    ''' Check3 mapping, covering items 0–19 and 29, where Checks loads a third box. For other items,
    ''' changes to Check3 are not stored.
    ''' </summary>
    Private Sub Check3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check3.CheckedChanged
        Select Case List1.Text
            Case Is = List1.Items(0) : ChkEmpList(13) = Check3.Checked
            Case Is = List1.Items(1) : CheckList(3) = Check3.Checked
            Case Is = List1.Items(2) : ChkEmpList(3) = Check3.Checked
            Case Is = List1.Items(3) : ChkEmpList(23) = Check3.Checked
            Case Is = List1.Items(4) : CheckList(137) = Check3.Checked
            Case Is = List1.Items(5) : CheckList(133) = Check3.Checked
            Case Is = List1.Items(6) : CheckList(13) = Check3.Checked
            Case Is = List1.Items(7) : CheckList(141) = Check3.Checked
            Case Is = List1.Items(8) : CheckList(149) = Check3.Checked
            Case Is = List1.Items(9) : CheckList(63) = Check3.Checked
            Case Is = List1.Items(10) : CheckList(73) = Check3.Checked
            Case Is = List1.Items(11) : ChkEmpList(33) = Check3.Checked
            Case Is = List1.Items(12) : CheckList(53) = Check3.Checked
            Case Is = List1.Items(13) : CheckList(113) = Check3.Checked
            Case Is = List1.Items(14) : CheckList(83) = Check3.Checked
            Case Is = List1.Items(15) : CheckList(93) = Check3.Checked
            Case Is = List1.Items(16) : CheckList(123) = Check3.Checked
            Case Is = List1.Items(17) : CheckList(103) = Check3.Checked
            Case Is = List1.Items(18) : CheckList(33) = Check3.Checked
            Case Is = List1.Items(19) : CheckList(23) = Check3.Checked
            Case Is = List1.Items(29) : CheckList(145) = Check3.Checked
        End Select
    End Sub
    ''' <summary>
    ''' Check4 mapping, covering the same items as Check3, e.g. CheckList(138) for item 4's Delete
    ''' box.
    ''' </summary>
    Private Sub Check4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check4.CheckedChanged
        Select Case List1.Text
            Case Is = List1.Items(0) : ChkEmpList(14) = Check4.Checked
            Case Is = List1.Items(1) : CheckList(4) = Check4.Checked
            Case Is = List1.Items(2) : ChkEmpList(4) = Check4.Checked
            Case Is = List1.Items(3) : ChkEmpList(24) = Check4.Checked
            Case Is = List1.Items(4) : CheckList(138) = Check4.Checked
            Case Is = List1.Items(5) : CheckList(134) = Check4.Checked
            Case Is = List1.Items(6) : CheckList(14) = Check4.Checked
            Case Is = List1.Items(7) : CheckList(142) = Check4.Checked
            Case Is = List1.Items(8) : CheckList(150) = Check4.Checked
            Case Is = List1.Items(9) : CheckList(64) = Check4.Checked
            Case Is = List1.Items(10) : CheckList(74) = Check4.Checked
            Case Is = List1.Items(11) : ChkEmpList(34) = Check4.Checked
            Case Is = List1.Items(12) : CheckList(54) = Check4.Checked
            Case Is = List1.Items(13) : CheckList(114) = Check4.Checked
            Case Is = List1.Items(14) : CheckList(84) = Check4.Checked
            Case Is = List1.Items(15) : CheckList(94) = Check4.Checked
            Case Is = List1.Items(16) : CheckList(124) = Check4.Checked
            Case Is = List1.Items(17) : CheckList(104) = Check4.Checked
            Case Is = List1.Items(18) : CheckList(34) = Check4.Checked
            Case Is = List1.Items(19) : CheckList(24) = Check4.Checked
            Case Is = List1.Items(29) : CheckList(146) = Check4.Checked
        End Select
    End Sub
    ''' <summary>
    ''' Check5 mapping. Items 4, 5, 7, 8 and 20–31 are absent because Check5 is hidden and unloaded
    ''' there.
    ''' </summary>
    Private Sub Check5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check5.CheckedChanged
        Select Case List1.Text
            Case Is = List1.Items(0) : ChkEmpList(15) = Check5.Checked
            Case Is = List1.Items(1) : CheckList(5) = Check5.Checked
            Case Is = List1.Items(2) : ChkEmpList(5) = Check5.Checked
            Case Is = List1.Items(3) : ChkEmpList(25) = Check5.Checked
            Case Is = List1.Items(6) : CheckList(15) = Check5.Checked
            Case Is = List1.Items(9) : CheckList(65) = Check5.Checked
            Case Is = List1.Items(10) : CheckList(75) = Check5.Checked
            Case Is = List1.Items(11) : ChkEmpList(35) = Check5.Checked
            Case Is = List1.Items(12) : CheckList(55) = Check5.Checked
            Case Is = List1.Items(13) : CheckList(115) = Check5.Checked
            Case Is = List1.Items(14) : CheckList(85) = Check5.Checked
            Case Is = List1.Items(15) : CheckList(95) = Check5.Checked
            Case Is = List1.Items(16) : CheckList(125) = Check5.Checked
            Case Is = List1.Items(17) : CheckList(105) = Check5.Checked
            Case Is = List1.Items(18) : CheckList(35) = Check5.Checked
            Case Is = List1.Items(19) : CheckList(25) = Check5.Checked
        End Select
    End Sub
    ''' <summary>
    ''' Check6 mapping. Item 2 is included (ChkEmpList(6)), and item 3 is absent because Checks
    ''' leaves Check6 hidden and unloaded for it.
    ''' </summary>
    Private Sub Check6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check6.CheckedChanged
        Select Case List1.Text
            Case Is = List1.Items(0) : ChkEmpList(16) = Check6.Checked
            Case Is = List1.Items(1) : CheckList(6) = Check6.Checked
            Case Is = List1.Items(2) : ChkEmpList(6) = Check6.Checked
            Case Is = List1.Items(6) : CheckList(16) = Check6.Checked
            Case Is = List1.Items(9) : CheckList(66) = Check6.Checked
            Case Is = List1.Items(10) : CheckList(76) = Check6.Checked
            Case Is = List1.Items(11) : ChkEmpList(36) = Check6.Checked
            Case Is = List1.Items(12) : CheckList(56) = Check6.Checked
            Case Is = List1.Items(13) : CheckList(116) = Check6.Checked
            Case Is = List1.Items(14) : CheckList(86) = Check6.Checked
            Case Is = List1.Items(15) : CheckList(96) = Check6.Checked
            Case Is = List1.Items(16) : CheckList(126) = Check6.Checked
            Case Is = List1.Items(17) : CheckList(106) = Check6.Checked
            Case Is = List1.Items(18) : CheckList(36) = Check6.Checked
            Case Is = List1.Items(19) : CheckList(26) = Check6.Checked
        End Select
    End Sub
    ''' <summary>
    ''' Check7 mapping. Item 2 writes ChkEmpList(7) although Check7 is hidden there; the box only
    ''' changes when Checks loads it, so the flag round-trips unchanged.
    ''' </summary>
    Private Sub Check7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check7.CheckedChanged
        Select Case List1.Text
            Case Is = List1.Items(0) : ChkEmpList(17) = Check7.Checked
            Case Is = List1.Items(1) : CheckList(7) = Check7.Checked
            Case Is = List1.Items(2) : ChkEmpList(7) = Check7.Checked
            Case Is = List1.Items(6) : CheckList(17) = Check7.Checked
            Case Is = List1.Items(9) : CheckList(67) = Check7.Checked
            Case Is = List1.Items(10) : CheckList(77) = Check7.Checked
            Case Is = List1.Items(11) : ChkEmpList(37) = Check7.Checked
            Case Is = List1.Items(12) : CheckList(57) = Check7.Checked
            Case Is = List1.Items(13) : CheckList(117) = Check7.Checked
            Case Is = List1.Items(14) : CheckList(87) = Check7.Checked
            Case Is = List1.Items(15) : CheckList(97) = Check7.Checked
            Case Is = List1.Items(16) : CheckList(127) = Check7.Checked
            Case Is = List1.Items(17) : CheckList(107) = Check7.Checked
            Case Is = List1.Items(18) : CheckList(37) = Check7.Checked
            Case Is = List1.Items(19) : CheckList(27) = Check7.Checked
        End Select
    End Sub
    ''' <summary>
    ''' Check8 mapping, for items 0, 1, 2, 6 and 9–19, the eighth flag of each block.
    ''' </summary>
    Private Sub Check8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check8.CheckedChanged
        Select Case List1.Text
            Case Is = List1.Items(0) : ChkEmpList(18) = Check8.Checked
            Case Is = List1.Items(1) : CheckList(8) = Check8.Checked
            Case Is = List1.Items(2) : ChkEmpList(8) = Check8.Checked
            Case Is = List1.Items(6) : CheckList(18) = Check8.Checked
            Case Is = List1.Items(9) : CheckList(68) = Check8.Checked
            Case Is = List1.Items(10) : CheckList(78) = Check8.Checked
            Case Is = List1.Items(11) : ChkEmpList(38) = Check8.Checked
            Case Is = List1.Items(12) : CheckList(58) = Check8.Checked
            Case Is = List1.Items(13) : CheckList(118) = Check8.Checked
            Case Is = List1.Items(14) : CheckList(88) = Check8.Checked
            Case Is = List1.Items(15) : CheckList(98) = Check8.Checked
            Case Is = List1.Items(16) : CheckList(128) = Check8.Checked
            Case Is = List1.Items(17) : CheckList(108) = Check8.Checked
            Case Is = List1.Items(18) : CheckList(38) = Check8.Checked
            Case Is = List1.Items(19) : CheckList(28) = Check8.Checked
        End Select
    End Sub
    ''' <summary>
    ''' Check9 mapping. For items 0, 1, 2 and 13 the box is hidden, and these entries only write
    ''' back the value Checks loaded.
    ''' </summary>
    Private Sub Check9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check9.CheckedChanged
        Select Case List1.Text
            Case Is = List1.Items(0) : ChkEmpList(19) = Check9.Checked
            Case Is = List1.Items(1) : CheckList(9) = Check9.Checked
            Case Is = List1.Items(2) : ChkEmpList(9) = Check9.Checked
            Case Is = List1.Items(6) : CheckList(19) = Check9.Checked
            Case Is = List1.Items(9) : CheckList(69) = Check9.Checked
            Case Is = List1.Items(10) : CheckList(79) = Check9.Checked
            Case Is = List1.Items(11) : ChkEmpList(39) = Check9.Checked
            Case Is = List1.Items(12) : CheckList(59) = Check9.Checked
            Case Is = List1.Items(13) : CheckList(119) = Check9.Checked
            Case Is = List1.Items(14) : CheckList(89) = Check9.Checked
            Case Is = List1.Items(15) : CheckList(99) = Check9.Checked
            Case Is = List1.Items(16) : CheckList(129) = Check9.Checked
            Case Is = List1.Items(17) : CheckList(109) = Check9.Checked
            Case Is = List1.Items(18) : CheckList(39) = Check9.Checked
            Case Is = List1.Items(19) : CheckList(29) = Check9.Checked
        End Select
    End Sub
    ''' <summary>
    ''' Check10 mapping, the tenth flag of each block, e.g. CheckList(30) for item 19 and
    ''' ChkEmpList(20) for item 0.
    ''' </summary>
    Private Sub Check10_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check10.CheckedChanged
        Select Case List1.Text
            Case Is = List1.Items(0) : ChkEmpList(20) = Check10.Checked
            Case Is = List1.Items(1) : CheckList(10) = Check10.Checked
            Case Is = List1.Items(2) : ChkEmpList(10) = Check10.Checked
            Case Is = List1.Items(6) : CheckList(20) = Check10.Checked
            Case Is = List1.Items(9) : CheckList(70) = Check10.Checked
            Case Is = List1.Items(10) : CheckList(80) = Check10.Checked
            Case Is = List1.Items(11) : ChkEmpList(40) = Check10.Checked
            Case Is = List1.Items(12) : CheckList(60) = Check10.Checked
            Case Is = List1.Items(13) : CheckList(120) = Check10.Checked
            Case Is = List1.Items(14) : CheckList(90) = Check10.Checked
            Case Is = List1.Items(15) : CheckList(100) = Check10.Checked
            Case Is = List1.Items(16) : CheckList(130) = Check10.Checked
            Case Is = List1.Items(17) : CheckList(110) = Check10.Checked
            Case Is = List1.Items(18) : CheckList(40) = Check10.Checked
            Case Is = List1.Items(19) : CheckList(30) = Check10.Checked
        End Select
    End Sub
    ''' <summary>
    ''' Redisplays the boxes for the newly selected item. The flags already sit in the arrays, so
    ''' switching items loses no edits.
    ''' </summary>
    Private Sub List1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedIndexChanged
        Checks()
    End Sub
    ''' <summary>
    ''' Loads record NumRec's flags from Users (U1–U169) and Emp_Users (U1–U100) into the arrays.
    ''' With Change True it also loads the name, password and owner flag and clears both password
    ''' boxes. With Change False only the flags are replaced; Button1 uses this to copy another
    ''' user's rights onto the form. It finishes by refreshing the password boxes and showing List1
    ''' item 0.
    ''' </summary>
    Private Sub Read_Card(ByVal Change As Boolean)
        ' Any runtime error jumps to Read_Card_Err, skipping the remaining steps. The result of
        ' Read() is not tested, so if a row is missing, the first column access raises an error
        ' and control lands there.
        On Error GoTo Read_Card_Err
        If DatabaseType = DBType.SqlServer Then '0
            GSQLCmd.CommandText = "SELECT * FROM [Users] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader : GDR.Read()
            If Change = True Then
                PassW = GDR("PassWord") : UserName.Text = GDR("UserName")
                ' Check0 is assigned before the flag loop. If that raises Check0_CheckedChanged
                ' and sets every flag True, the loop below overwrites them with the stored values.
                Check0.Checked = GDR("Code") : OldPass.Clear() : NewPass.Clear()
            End If : For i = 1 To 169
                ' Column names are built the same way as in S_Save, so i = 5 reads "U5". Each
                ' reader is closed before the next ExecuteReader, because the command's connection
                ' holds one open reader at a time.
                CheckList(i) = GDR("U" & Trim(Str(i)))
            Next : GDR.Close() : GSQLCmd.CommandText = "SELECT * FROM [Emp_Users] Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader : GDR.Read()
            For i = 1 To 100
                ChkEmpList(i) = GDR("U" & Trim(Str(i)))
            Next : GDR.Close()
        ElseIf DatabaseType = DBType.Access Then '1
            ' The Access path runs the same two queries, with bracketed identifiers and its own
            ' command and reader.
            AccessCmd.CommandText = "SELECT * FROM [Users] Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
            If Change = True Then
                PassW = AccessDR("PassWord") : UserName.Text = AccessDR("UserName")
                Check0.Checked = AccessDR("Code") : OldPass.Clear() : NewPass.Clear()
            End If : For i = 1 To 169
                CheckList(i) = AccessDR("U" & Trim(Str(i)))
            Next : AccessDR.Close()
            AccessCmd.CommandText = "SELECT * FROM [Emp_Users] Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
            For i = 1 To 100
                ChkEmpList(i) = AccessDR("U" & Trim(Str(i)))
            Next : AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then '2
            ' The MySQL path writes identifiers without square brackets, which MySQL does not
            ' accept as quoting.
            MySQLCmd.CommandText = "SELECT * FROM Users Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
            If Change = True Then
                PassW = MyDR("PassWord") : UserName.Text = MyDR("UserName")
                Check0.Checked = MyDR("Code") : OldPass.Clear() : NewPass.Clear()
            End If : For i = 1 To 169
                CheckList(i) = MyDR("U" & Trim(Str(i)))
            Next : MyDR.Close()
            MySQLCmd.CommandText = "SELECT * FROM Emp_Users Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
            For i = 1 To 100
                ChkEmpList(i) = MyDR("U" & Trim(Str(i)))
            Next : MyDR.Close()
        End If
        ' With Change True, OldPass has just been cleared, so NewPass is enabled only when the
        ' stored password is empty. Otherwise the user must first type the current password, which
        ' OldPass_TextChanged re-tests.
        If OldPass.Text = PassW Then
            Label2.Enabled = True : NewPass.Enabled = True
        Else : Label2.Enabled = False : NewPass.Enabled = False
        End If : If Check0.Checked Then : Check0.Text = "Owner"
        Else : Check0.Text = "User"
        End If : List1.SelectedIndex = 0 : Checks()
        ' The normal path ends here, so the error block runs only after a failure. The line above
        ' calls Checks directly as well as setting SelectedIndex, because
        ' List1_SelectedIndexChanged fires only when the index actually changes.
        Exit Sub
Read_Card_Err:
        ' On failure, closes the shared connection and shows the error text under the application
        ' title.
        Close_Net()
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub
    ''' <summary>
    ''' Users_List and List_Id are filled in parallel, so copying the index yields the Number of the
    ''' clicked user. Read_Card(1) passes 1, which converts to Boolean True, so the full card
    ''' including the password loads.
    ''' </summary>
    Private Sub Users_List_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Users_List.SelectedIndexChanged
        List_Id.SelectedIndex = Users_List.SelectedIndex
        NumRec = List_Id.Items(List_Id.SelectedIndex)
        Read_Card(1)
    End Sub
    ''' <summary>
    ''' Prepares a blank new user. NumRec = 0 makes S_Save create the rows, every flag defaults to
    ''' True, and because PassW is empty the new-password box is enabled at once. Setting Check0
    ''' True may raise Check0_CheckedChanged, which sets the same all-True flags.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        NumRec = 0 : PassW = ""
        UserName.Clear() : Check0.Checked = True
        OldPass.Clear() : NewPass.Clear()
        For i = 1 To 169
            CheckList(i) = True
        Next
        For i = 1 To 100
            ChkEmpList(i) = True
        Next : Label2.Enabled = True : NewPass.Enabled = True
        List1.SelectedIndex = 0 : Checks() : UserName.Focus()
    End Sub
    ''' <summary>
    ''' After saving, the list is rebuilt and index 0 is selected. Through
    ''' Users_List_SelectedIndexChanged this loads the first listed user, not necessarily the one
    ''' just saved. S_Save had already set NumRec to the new record, but this selection replaces it
    ''' with the first user's Number.
    ''' </summary>
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save()
        Read_Users()
        Users_List.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Refuses to delete the signed-in user, and does nothing when NumRec is 0, an unsaved new
    ''' user. The confirmation prompt appears only when Users_Check(1) is True; otherwise the delete
    ''' proceeds without asking. It removes the rows sharing NumRec in all four tables that S_Save
    ''' creates together, then reloads the list on its first user.
    ''' </summary>
    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        If NumRec = Users_Number Then
            MsgBox("You can't delete this user !", vbExclamation, STitle) : Exit Sub
        End If : Dim i As Integer
        If NumRec <> 0 Then
            If Users_Check(1) = True Then
                i = MsgBox(LMessage(6), vbCritical + vbYesNo, STitle)
            Else
                i = vbYes
            End If
            If i = vbYes Then
                Data_Delete("Users", " Where [Number] = " & NumRec)
                Data_Delete("Constants", " Where [Number] = " & NumRec)
                Data_Delete("Others", " Where [Number] = " & NumRec)
                Data_Delete("Emp_Users", " Where [Number] = " & NumRec)
                Read_Users()
                Users_List.SelectedIndex = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies another user's permissions. FrmUserE is shown modally, and on OK its parallel List1
    ''' and List_Id give the chosen user's Number. Read_Card(False) loads only that user's flags,
    ''' and NumRec is then restored from T_NumRec so the next save writes them to the user being
    ''' edited, not to the source. The name, password and owner flag on screen stay unchanged.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Frm As New FrmUserE
        If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            T_NumRec = NumRec
            Frm.List_Id.SelectedIndex = Frm.List1.SelectedIndex
            NumRec = Frm.List_Id.Items(Frm.List_Id.SelectedIndex)
            Read_Card(False) : NumRec = T_NumRec
        End If
    End Sub
    ''' <summary>
    ''' Offers to save before closing only when Users_Check(3) is True. Cancel keeps the form open,
    ''' Yes saves and then closes, and No closes without saving. Otherwise the form closes at once
    ''' and unsaved edits are discarded.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim i As Integer
        If Users_Check(3) = True Then
            i = MsgBox(LMessage(17), vbQuestion + vbYesNoCancel, STitle)
            If i = vbCancel Then Exit Sub
            If i = vbYes Then S_Save()
            Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Keyboard shortcuts that press buttons by focusing them and sending Enter. Escape triggers
    ''' CmdExit, and F10 triggers CmdSave only while it is enabled. In these single-line Ifs, the
    ''' SendKeys call after the colon is also conditional.
    ''' </summary>
    Private Sub FrmCNE2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then CmdExit.Focus() : SendKeys.Send("{Enter}")
        If e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then CmdSave.Focus() : SendKeys.Send("{Enter}")
    End Sub
    ''' <summary>
    ''' Fills the user list and selects the first entry, which loads that user's card through
    ''' Users_List_SelectedIndexChanged.
    ''' </summary>
    Private Sub FrmCNE2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Read_Users() : Me.Users_List.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Re-tests on every keystroke. NewPass and its label unlock only while OldPass exactly equals
    ''' the stored password, the same test S_Save applies before accepting NewPass.
    ''' </summary>
    Private Sub OldPass_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OldPass.TextChanged
        If OldPass.Text = PassW Then
            Label2.Enabled = True : NewPass.Enabled = True
        Else : Label2.Enabled = False : NewPass.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Blocks typing an apostrophe in the name and both password boxes. Pasted text does not pass
    ''' through KeyPress, so S_Save still doubles quotes in the name and password.
    ''' </summary>
    Private Sub UserName_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles UserName.KeyPress, OldPass.KeyPress, NewPass.KeyPress
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
End Class
