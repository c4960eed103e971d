''' <summary>
''' Receipts list (menu Q1): the receipt and payment vouchers of FrmQNA1 (ACC_D_E rows of Code 2
''' that settle no invoice), filtered by date, account, kind, method and note, with their totals.
''' New, edit, delete and print follow the rights of "جدول إيصالات القبض والدفع": 32 edit, 33 new,
''' 34 delete, 35 print, 36 special, 37 posted, 38 unposted, 40 exported.
''' </summary>
Public Class FrmQAA1
    ''' <summary>True in FrmQAE1: English texts, the NoInvE kind and the English card.</summary>
    Protected English As Boolean = False
    ''' <summary>
    ''' Shared by Flex_Ref and P03_Click. The list lives in table ACC_D_E, and a delete reads the
    ''' ACC_D and ACC_E tables of each voucher into the same DataSet.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Stays False until Load has set the texts and the dates. Until then Flex_Ref returns at once,
    ''' so filter events raised while the form is being set up run no query.
    ''' </summary>
    Dim Is_SP As Boolean = False

    ''' <summary>
    ''' FrmQAE1 overrides this to return FrmQNE1. Open_Card only needs the result as a Form to show.
    ''' </summary>
    Protected Overridable Function New_Card() As Form
        Return New FrmQNA1
    End Function

    Private Function T(ByVal Ar As String, ByVal En As String) As String
        Return IIf(English, En, Ar)
    End Function

    Private Sub Flex_Ref()
        On Error Resume Next
        If Not Is_SP Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Dim Kind As String = T("[NoInv]", "[NoInvE]")
        ' Only Code 2 rows with NumDoc 0 are listed. Each filter text is wrapped in % so it may
        ' match anywhere in its column. The notes box is tested against both E_Note and Note, so
        ' the same text is passed twice, as @P6 and @P7.
        Dim SWhere As String = " Where [Date] Between @P0 And @P1 And [Code] = 2 And [NumDoc] = 0 And [E_Code] Like @P2 And [Name] Like @P3 And " & Kind & " Like @P4 And [SNumInv] Like @P5 And ([E_Note] Like @P6 Or [Note] Like @P7)"
        ' Without right 36, special vouchers are left out. Without 37, posted ones are left out;
        ' without 38, unposted ones are. A user lacking both 37 and 38 gets Send = False And Send
        ' = True, which matches no row.
        If Not Users_CheckL(36) Then SWhere &= " And [SP] = " & Change_To_String(False)
        If Not Users_CheckL(37) Then SWhere &= " And [Send] = " & Change_To_String(False)
        If Not Users_CheckL(38) Then SWhere &= " And [Send] = " & Change_To_String(True)
        ' The Posted and Unposted boxes add the same kind of conditions. With both checked, the
        ' list is empty.
        If CheckBox1.Checked Then SWhere &= " And [Send] = " & Change_To_String(True)
        If CheckBox2.Checked Then SWhere &= " And [Send] = " & Change_To_String(False)
        If CheckBox5.Checked Then SWhere &= " And [SP] = " & Change_To_String(True)
        ' The column order matches Captions. Number, NumRec, kind, Date, E_Code, Name, Amount,
        ' Money, SNumInv, E_Note, Note and the posting text get the 12 captions. Maden, Daen and
        ' SolM come last and are hidden, yet they feed the totals. The dates are passed with
        ' .Date, so any time of day on the pickers is dropped.
        Read_To_DataSet_P("SELECT [Number], [NumRec], " & Kind & ", [Date], [E_Code], [Name], [Amount], [Money], [SNumInv], [E_Note], [Note], " & T("[SSend]", "[SSendE]") & ", [Maden], [Daen], [SolM] FROM [ACC_D_E]" & SWhere & " Order By [Date], [NumB]", "ACC_D_E", DS, FDate.Value.Date, TDate.Value.Date, "%" & SCode.Text & "%", "%" & SName.Text & "%", "%" & NoInv.Text & "%", "%" & SNumInv.Text & "%", "%" & Note.Text & "%", "%" & Note.Text & "%")
        DG.DataSource = DS.Tables("ACC_D_E")
        Dim Captions() As String = IIf(English, New String() {"", "Receipt No", "Kind", "Date", "Code", "Account Name", "Amount", "Currency", "Method", "Notes", "Reference", "Posting"}, New String() {"", "رقم الإيصال", "نوع الإيصال", "التاريخ", "رمز الحساب", "إسم الحساب", "المبلغ", "العملة", "طريقة الدفع", "ملاحظات", "المرجع", "الترحيل"})
        For I As Integer = 0 To DG.ColumnCount - 1
            If I < Captions.Length Then DG.Columns(I).HeaderText = Captions(I) Else DG.Columns(I).Visible = False
        Next
        ' Column 0 holds the voucher Number. P04 and P03 read it as the key.
        DG.Columns(0).Visible = False
        ' The totals are in the local currency: each amount times or divided by its rate, as
        ' Users_Check(33) says (the rule FrmQAA2 uses).
        Dim SMaden, SDaen As Double
        For Each R As DataRow In DS.Tables("ACC_D_E").Rows
            ' A zero or unreadable rate counts as 1, so the division below never divides by zero.
            ' For example, Maden 100 with SolM 4 adds 25 without right 33. With right 33, SolM
            ' becomes 0.25 and the same line adds 400.
            Dim SolM As Double = IIf(Val(R("SolM").ToString) = 0, 1, Val(R("SolM").ToString))
            If Users_Check(33) Then SolM = 1 / SolM
            SMaden += Val(R("Maden").ToString) / SolM
            SDaen += Val(R("Daen").ToString) / SolM
        Next
        ' Total is received minus paid, each rounded to Users_Digits places.
        TQty.Text = T("عدد الإيصالات : ", "Receipts : ") & DG.RowCount
        TotalIn.Text = T("إجمالي المقبوض : ", "Total Received : ") & Math.Round(SMaden, Users_Digits)
        TotalOut.Text = T("إجمالي المدفوع : ", "Total Paid : ") & Math.Round(SDaen, Users_Digits)
        Total.Text = T("المبلغ الإجمالي : ", "Total : ") & Math.Round(SMaden - SDaen, Users_Digits)
        ' New needs right 33 only. Delete, edit and print also need at least one row. P04.Enabled
        ' then also serves as the edit flag that P04_Click passes to the card.
        P05.Enabled = Users_CheckL(33)
        P03.Enabled = DG.RowCount > 0 And Users_CheckL(34)
        P04.Enabled = DG.RowCount > 0 And Users_CheckL(32)
        P06.Enabled = DG.RowCount > 0 And Users_CheckL(35)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub FrmQAA1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = T("قائمة الإيصالات", "Receipts Table")
        P01.Text = T("إغلاق", "Close") : P03.Text = T("حذف", "Delete") : P04.Text = T("تعديل", "Edit")
        P05.Text = T("جديد", "New") : P06.Text = T("طباعة", "Print") : P07.Text = T("كل التواريخ", "All Dates")
        Label1.Text = T("من تاريخ", "From Date") : Label2.Text = T("إلى تاريخ", "To Date") : Label3.Text = T("الحساب", "Account")
        Label4.Text = T("نوع الإيصال", "Kind") : Label5.Text = T("طريقة الدفع", "Method") : Label6.Text = T("ملاحظات", "Notes")
        CheckBox1.Text = T("المرحلة", "Posted") : CheckBox2.Text = T("غير المرحلة", "Unposted") : CheckBox5.Text = T("الخاصة", "Special")
        NoInv.Items.AddRange(IIf(English, New Object() {"", "Receipt Voucher", "Payment Voucher"}, New Object() {"", "إيصال قبض", "إيصال دفع"}))
        ' Both pickers start at today, so the first list shows only today's vouchers. All Dates
        ' widens the range.
        FDate.Value = Now.Date : TDate.Value = Now.Date
        ' Set just before the refresh, so the list is read only once the texts and dates are in
        ' place.
        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmQAA1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Text and date filters refresh on Enter. The combo boxes and check boxes below refresh as
    ''' soon as they change.
    ''' </summary>
    Private Sub Filter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, Note.KeyDown, FDate.KeyDown, TDate.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    Private Sub Filter_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoInv.SelectedIndexChanged, SNumInv.SelectedIndexChanged, CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox5.CheckedChanged
        Flex_Ref()
    End Sub

    Private Sub P01_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>Opens the card on voucher NumRec (0 = a new one) and refreshes when it was saved.</summary>
    Private Sub Open_Card(ByVal NumRec As Integer, ByVal Edit As Boolean)
        Dim F As Form = New_Card()
        ' Slot 12 of New_Edit and Is_Save is shared with the card. Is_Save(12) is cleared here and
        ' read again after the card returns, to decide whether to refresh.
        New_Edit(12) = Edit
        Is_Save(12) = False
        T_NumRec = NumRec
        ' Every card opened from this list is given the receipt voucher kind, whether it is new or
        ' existing.
        tNoInv = T("إيصال قبض", "Receipt Voucher")
        ' With Users_Check(10), Show returns at once. The check on the next line then runs before
        ' the user can save, so a later save does not refresh the list from here.
        If Users_Check(10) Then F.Show(Me) Else F.ShowDialog(Me)
        If Is_Save(12) Then Flex_Ref()
    End Sub

    Private Sub P04_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P04.Click, DG.CellDoubleClick
        If DG.CurrentRow Is Nothing Then Exit Sub
        ' A double click also lands here. Passing P04.Enabled means that without right 32, or with
        ' an empty list, the card opens with New_Edit(12) False.
        Open_Card(Val(DG.Item(0, DG.CurrentRow.Index).Value), P04.Enabled)
    End Sub

    Private Sub P05_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P05.Click
        Open_Card(0, True)
    End Sub

    ''' <summary>
    ''' Deletes the selected vouchers. A posted one first has its postings undone, line by line as
    ''' FrmQNA1 undoes them before a save; an exported (audited) one stays without right 40.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next
        ' The confirmation is asked only when Users_Check(1) is set; otherwise the delete goes
        ' ahead at once.
        If Users_Check(1) Then
            If MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle) <> MsgBoxResult.Yes Then Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        ' Open_Net and Close_Net bracket the whole loop over the selected rows.
        Open_Net()
        For Each K As DataGridViewRow In DG.SelectedRows
            Dim NumRec As Integer = Val(DG.Item(0, K.Index).Value)
            Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & NumRec, "ACC_D", DS)
            ' The Audit flag of the ACC_D header marks an exported voucher. Without right 40, such
            ' a voucher is skipped with a message and the loop moves on to the next row.
            If CBool(DS.Tables("ACC_D").Rows(0).Item("Audit").ToString) And Not Users_CheckL(40) Then
                MsgBox(T("لا تستطيع حذف الإيصال لأنه مصدّر", "You can't delete the receipt because it is exported"), MsgBoxStyle.Exclamation, STitle)
                Continue For
            End If
            ' For a posted voucher, each ACC_E line is reversed twice with the negated amount:
            ' once on the line's own Code and once on the header's CodeD, with the side flag
            ' flipped. For example, a line with Maden 50 and Daen 0 gives Amount 50. The first
            ' call uses -50 with True on Code, and the second uses -50 with False on CodeD.
            If CBool(DS.Tables("ACC_D").Rows(0).Item("Send").ToString) Then
                Dim CodeD As String = DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString
                Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumRec, "ACC_E", DS)
                For Each R As DataRow In DS.Tables("ACC_E").Rows
                    Dim Maden As Double = Val(R("Maden").ToString), Amount As Double = Maden + Val(R("Daen").ToString)
                    Make_HR(-Amount, Val(R("SolM").ToString), R("Money").ToString, Maden <> 0, R("Code").ToString, NumRec, CDate(R("Date").ToString))
                    Make_HR(-Amount, Val(R("SolM").ToString), R("Money").ToString, Maden = 0, CodeD, NumRec, CDate(R("Date").ToString))
                Next
            End If
            ' The header and its lines share the same Number, so both go together.
            Data_Delete("ACC_D", " Where [Number] = " & NumRec)
            Data_Delete("ACC_E", " Where [Number] = " & NumRec)
        Next
        Close_Net()
        Me.Cursor = Cursors.Default
        Flex_Ref()
    End Sub

    Private Sub P06_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = T("* قائمة الإيصالات *", "* Receipts List *")
        ' The printout's footer repeats the count and the three totals shown under the grid.
        Footer = TQty.Text & "    " & TotalIn.Text & "    " & TotalOut.Text & "    " & Total.Text
        If English Then ClassPrinterE.Print_DataGridView(DG) Else ClassPrinterA.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Get_Dates is handed both pickers' values and the ACC_D table, and the list is then read
        ' again with the pickers' dates.
        Get_Dates(FDate.Value, TDate.Value, "ACC_D")
        Flex_Ref()
    End Sub
End Class
