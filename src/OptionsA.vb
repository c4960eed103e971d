''' <summary>
''' Shows one of six control groups picked by the form's Tag, fills it from shared values, and on OK
''' either returns the chosen text in SStock or checks a cheque number against ACC_D_E before
''' closing with DialogResult.OK. Tag 0 sets a date range, either a whole month or a seven-day week
''' depending on FoFo. Tags 1, 2, 3 and 5 load a list through Read_Text. Tag 4 edits cheque details.
''' Tag must be set before the form loads, since Load reads it to choose the group.
''' </summary>
Public Class OptionsA
    Public SStock As String = ""
    Private Sub OptionsA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each branch makes exactly one group visible. A Tag outside 0 to 5 changes no group's
        ' visibility and sets no title.
        If Me.Tag = 0 Then
            If FoFo = 0 Then
                ' Month mode, with t_NumInv as the month number. FDate becomes day 1 of that month
                ' in CardG_Date1's year.
                FDate.Value = "01/" & t_NumInv & "/" & CardG_Date1.Year
                ' CardG_Date1 must be updated before the next line, so that Days_In_Month gets the
                ' chosen month rather than the old date. With t_NumInv = 2, TDate becomes the day
                ' count it returns, then /2/ and the year.
                CardG_Date1 = FDate.Value
                TDate.Value = Days_In_Month(CardG_Date1) & "/" & t_NumInv & "/" & CardG_Date1.Year
            Else
                ' Week mode. The start is the first day of the year plus t_NumInv - 1 weeks. FDate
                ' is that day and TDate six days after FDate, so the span is seven days.
                ' With t_NumInv = 1 this gives day 1 through day 7 of the year.
                CardG_Date1 = "01/01/" & CardG_Date1.Year
                CardG_Date1 = DateAdd(DateInterval.WeekOfYear, t_NumInv - 1, CardG_Date1)
                FDate.Value = CardG_Date1
                TDate.Value = DateAdd("D", 6, FDate.Value)
            End If
            Me.Text = "حدد الفترة الزمنية ..."
            Group1.Visible = True
            Group2.Visible = False
            Group3.Visible = False
            Group4.Visible = False
            Group5.Visible = False
            Group6.Visible = False
        ElseIf Me.Tag = 1 Then
            Me.Text = "حدد نوع التغيير ..."
            Read_Text(SStock2, "Stock_V", "Name")
            Group1.Visible = False
            Group2.Visible = True
            Group3.Visible = False
            Group4.Visible = False
            Group5.Visible = False
            Group6.Visible = False
        ElseIf Me.Tag = 2 Then
            Me.Text = "حدد نوع التغيير ..."
            Read_Text(SStock3, "Stock_V", "Name")
            Group1.Visible = False
            Group2.Visible = False
            Group3.Visible = True
            Group4.Visible = False
            Group5.Visible = False
            Group6.Visible = False
        ElseIf Me.Tag = 3 Then
            Me.Text = "حدد نوع التغيير ..."
            Read_Text(SStock4, "Stock_V", "Name")
            Group1.Visible = False
            Group2.Visible = False
            Group3.Visible = False
            Group4.Visible = True
            Group5.Visible = False
            Group6.Visible = False
        ElseIf Me.Tag = 4 Then
            Me.Text = "معلومات الشيك ..."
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
            Me.Text = "حدد نوع التغيير ..."
            Read_Text(SStock6, "Stock_V", "Name")
            Group1.Visible = False
            Group2.Visible = False
            Group3.Visible = False
            Group4.Visible = False
            Group5.Visible = False
            Group6.Visible = True
        End If
        ' Enter now triggers BtnOK_Click.
        Me.AcceptButton = BtnOK
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        ' An error shows its message and leaves the dialog open.
        On Error GoTo ChqErr
        If Me.Tag = 1 Then
            SStock = SStock2.Text
        ElseIf Me.Tag = 2 Then
            SStock = SStock3.Text
        ElseIf Me.Tag = 3 Then
            SStock = SStock4.Text
        ElseIf Me.Tag = 4 Then
            Dim tmpDataSet As New DataSet
            ' This query looks for the same cheque number in the Customer column, with Code 2 and
            ' Type 0, under an E_Code other than tMoney. A match blocks OK and names the holder
            ' from the first row. Single quotes are doubled so the typed text stays inside the SQL
            ' literal.
            Read_To_DataSet("SELECT * FROM [ACC_D_E] Where [Customer] = '" & Replace(SNumChq.Text, "'", "''") & "' And E_Code <> '" & Replace(tMoney, "'", "''") & "' And [Code] = 2 And [Type] = 0", "ACC_D_E", tmpDataSet)
            If tmpDataSet.Tables("ACC_D_E").Rows.Count > 0 Then
                MsgBox("رقم الشيك المدخل موجود مسبقاً لصالح " & vbCr & tmpDataSet.Tables("ACC_D_E").Rows(0).Item("Name").ToString, MsgBoxStyle.Exclamation, STitle)
                tmpDataSet.Clear()
                Exit Sub
            End If
            tmpDataSet.Clear()
            ' A match with the same E_Code only warns. The user may go on, and No leaves the
            ' dialog open.
            Read_To_DataSet("SELECT * FROM [ACC_D_E] Where [Customer] = '" & Replace(SNumChq.Text, "'", "''") & "' And E_Code = '" & Replace(tMoney, "'", "''") & "' And [Code] = 2 And [Type] = 0", "ACC_D_E", tmpDataSet)
            If tmpDataSet.Tables("ACC_D_E").Rows.Count > 0 Then
                T_NumRec = MsgBox("رقم الشيك المدخل موجود مسبقاً لصالح نفس الزبون !" & vbCr & "هل تريد المتابعة على أي حال ؟", MsgBoxStyle.Question + vbYesNo, STitle)
                tmpDataSet.Clear()
                ' T_NumRec is reused here to hold the Yes/No answer.
                If T_NumRec = vbNo Then Exit Sub
            Else
                tmpDataSet.Clear()
            End If
        ElseIf Me.Tag = 5 Then
            SStock = SStock6.Text
        End If
        ' Only reached when no check above exited, so Cancel and a blocked cheque never return OK.
        Me.DialogResult = DialogResult.OK
        Me.Close()
        Exit Sub
ChqErr:
        ' Err.Description is shown and the form stays open with no DialogResult set.
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ChqPay_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ChqPay.KeyPress
        ' Lets through backspace (8), minus (45) and the digits 48 to 57, so a decimal point or
        ' letters can't be typed. Pasted text is not filtered.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub SNumChq_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SNumChq.KeyPress
        ' Blocks only a typed apostrophe. The Replace calls in BtnOK_Click still handle quotes
        ' that arrive by pasting.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

End Class
