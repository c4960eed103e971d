''' <summary>
''' A multi-mode dialog whose mode the caller sets in Tag before showing it. Tag 0 fills a date
''' range from t_NumInv and CardG_Date1, and also writes the start date back into CardG_Date1. Tags
''' 1, 2, 3 and 5 load names from Stock_V into a list. Tag 4 collects cheque details. Load shows
''' only the group for the chosen mode. OK either copies the chosen name into SStock or checks the
''' cheque number against ACC_D_E before it closes with DialogResult OK.
''' </summary>
Public Class OptionsE
    ''' <summary>
    ''' Stays empty in modes 0 and 4, because OK assigns it only when Tag is 1, 2, 3 or 5.
    ''' </summary>
    Public SStock As String = ""
    Private Sub OptionsE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If Me.Tag = 0 Then
            ' Month mode treats t_NumInv as the month number. For example, month 2 of a leap year
            ' gives a range from the 1st to the 29th.
            If FoFo = 0 Then
                ' The day-first text is parsed by CDate under the current culture, so the order of
                ' day and month depends on that culture.
                FDate.Value = CDate("01/" & t_NumInv & "/" & CardG_Date1.Year)
                CardG_Date1 = FDate.Value
                ' The end day is the value returned by Days_In_Month for the month just stored in
                ' CardG_Date1.
                TDate.Value = CStr(Days_In_Month(CardG_Date1)) & "/" & t_NumInv & "/" & CardG_Date1.Year
            Else
                CardG_Date1 = CDate("01/01/" & CardG_Date1.Year)
                ' Week mode: Jan 1 plus (t_NumInv - 1) weeks, then FDate is that day and TDate
                ' six days later. Example: t_NumInv = 2 gives Jan 8, so the range is Jan 8 to Jan
                ' 14.
                CardG_Date1 = DateAdd(DateInterval.WeekOfYear, t_NumInv - 1, CardG_Date1)
                FDate.Value = CardG_Date1
                TDate.Value = DateAdd("D", 6, FDate.Value)
            End If
            Me.Text = "Select The Time Period ..."
            Group1.Visible = True
            Group2.Visible = False
            Group3.Visible = False
            Group4.Visible = False
            Group5.Visible = False
            Group6.Visible = False
        ElseIf Me.Tag = 1 Then
            Me.Text = "Select Type Of Change ..."
            Read_Text(SStock2, "Stock_V", "Name")
            Group1.Visible = False
            Group2.Visible = True
            Group3.Visible = False
            Group4.Visible = False
            Group5.Visible = False
            Group6.Visible = False
        ElseIf Me.Tag = 2 Then
            Me.Text = "Select Type Of Change ..."
            Read_Text(SStock3, "Stock_V", "Name")
            Group1.Visible = False
            Group2.Visible = False
            Group3.Visible = True
            Group4.Visible = False
            Group5.Visible = False
            Group6.Visible = False
        ElseIf Me.Tag = 3 Then
            Me.Text = "Select Type Of Change ..."
            Read_Text(SStock4, "Stock_V", "Name")
            Group1.Visible = False
            Group2.Visible = False
            Group3.Visible = False
            Group4.Visible = True
            Group5.Visible = False
            Group6.Visible = False
        ElseIf Me.Tag = 4 Then
            Me.Text = "Cheque Information ..."
            SNumChq.Text = tCode
            ChqDate.Value = F_Date
            Group1.Visible = False
            Group2.Visible = False
            Group3.Visible = False
            Group4.Visible = False
            Group5.Visible = True
            Group6.Visible = False
            ChqPay.Text = tName
        ElseIf Me.Tag = 5 Then
            Me.Text = "Select Type Of Change ..."
            Read_Text(SStock6, "Stock_V", "Name")
            Group1.Visible = False
            Group2.Visible = False
            Group3.Visible = False
            Group4.Visible = False
            Group5.Visible = False
            Group6.Visible = True

        End If
        ' Enter fires OK in every mode, including the cheque checks in mode 4.
        Me.AcceptButton = BtnOK
    End Sub
    Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnOK.Click
        ' Any error, such as a failed query, shows its message and leaves the dialog open.
        On Error GoTo ErrHandler
        If Me.Tag = 1 Then
            SStock = SStock2.Text
        ElseIf Me.Tag = 2 Then
            SStock = SStock3.Text
        ElseIf Me.Tag = 3 Then
            SStock = SStock4.Text
        ElseIf Me.Tag = 4 Then
            Dim Ds2 As New DataSet
            ' A match on the same cheque number in Customer under any E_Code other than tMoney
            ' blocks OK and shows the name on the first matching row. Single quotes are doubled so
            ' the texts stay valid SQL literals.
            Read_To_DataSet("SELECT * FROM [ACC_D_E] Where [Customer] = '" & Replace(SNumChq.Text, "'", "''") & "' And E_Code <> '" & Replace(tMoney, "'", "''") & "' And [Code] = 2 And [Type] = 0", "ACC_D_E", Ds2)
            If Ds2.Tables("ACC_D_E").Rows.Count > 0 Then
                MsgBox("The cheque no. was type earlier with " & vbCr & Ds2.Tables("ACC_D_E").Rows(0)("Name").ToString, MsgBoxStyle.Exclamation, STitle)
                Ds2.Clear()
                Exit Sub
            Else
                Ds2.Clear()
                ' Runs only when no other code used the number. A match under tMoney itself just
                ' warns, and answering No keeps the dialog open.
                Read_To_DataSet("SELECT * FROM [ACC_D_E] Where [Customer] = '" & Replace(SNumChq.Text, "'", "''") & "' And E_Code = '" & Replace(tMoney, "'", "''") & "' And [Code] = 2 And [Type] = 0", "ACC_D_E", Ds2)
                If Ds2.Tables("ACC_D_E").Rows.Count > 0 Then
                    T_NumRec = MsgBox("The cheque no. was type earlier with current customer !" & vbCr & "Do you want to continue ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle)
                    Ds2.Clear()
                    Ds2.Clear()
                    If T_NumRec = vbNo Then
                        Exit Sub
                    End If
                Else
                    Ds2.Clear()
                End If
            End If
        ElseIf Me.Tag = 5 Then
            SStock = SStock6.Text
        End If

        ' Reached in the stock modes, in mode 0, and in mode 4 once its checks pass. The caller
        ' then reads SStock or the dialog's controls.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
        Exit Sub
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
