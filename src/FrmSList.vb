''' <summary>
''' The list of one kind of statement that FrmMain opens first when the user's right says so
''' (FrmSAA3/FrmSAE3 ... FrmSAA41/FrmSAE41, like FrmSAA12): its Stock_F rows between two dates,
''' opened, added, deleted (undoing their stock and account effects as the statement forms post
''' them) and printed. Rights of the kind start at B: B+2 edit, B+3 new, B+4 delete, B+5 print.
''' </summary>
Public Class FrmSList
    Inherits Form
    ''' <summary>
    ''' Kind chooses the filter, the statement forms and the delete path. B is the kind's first
    ''' right number, and Slot is its index in New_Edit and Is_Save, which it shares with the
    ''' statement form.
    ''' </summary>
    Private ReadOnly Kind As Integer, Arabic As Boolean, B As Integer, Slot As Integer, STitleList As String
    Friend WithEvents DG As New DataGridView
    Private ReadOnly FDate As New DateTimePicker, TDate As New DateTimePicker
    ''' <summary>
    ''' Buttons in order: New, Open, Delete, Print, Refresh, Exit. P_Click tells them apart by their
    ''' index in this array.
    ''' </summary>
    Friend ReadOnly P(5) As Button

    ''' <summary>Kind is the statement's number (3, 5, 11, 16 or 41: FrmSNAn / FrmSNEn).</summary>
    Public Sub New(ByVal Kind As Integer, ByVal Arabic As Boolean)
        Me.Kind = Kind : Me.Arabic = Arabic
        ' Case Else covers 16 and any other number. Kinds 5 and 16 share B = 110, so they share
        ' the same rights. For example, kind 11 with B = 60 uses 62 to edit, 63 for new, 64 to
        ' delete and 65 to print.
        Select Case Kind
            Case 11 : B = 60 : Slot = 9 : STitleList = If(Arabic, "قائمة فواتير المبيعات", "Sales Invoices")
            Case 3 : B = 80 : Slot = 15 : STitleList = If(Arabic, "قائمة سندات التجميع والتفكيك", "Assembly Vouchers")
            Case 41 : B = 90 : Slot = 16 : STitleList = If(Arabic, "قائمة مناقلات المواد", "Items Transfers")
            Case 5 : B = 110 : Slot = 17 : STitleList = If(Arabic, "قائمة طلبات البيع", "Sales Orders")
            Case Else : B = 110 : Slot = 4 : STitleList = If(Arabic, "قائمة طلبات الشراء", "Purchase Requests")
        End Select
        ' KeyPreview lets Escape and F5 reach the form's KeyDown even while the grid has focus.
        Text = STitleList : Width = 900 : Height = 560 : KeyPreview = True
        If Arabic Then RightToLeft = RightToLeft.Yes
        Dim Bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 34}
        Dim Caps() As String = If(Arabic, New String() {"جديد", "فتح", "حذف", "طباعة", "تحديث", "خروج"}, New String() {"New", "Open", "Delete", "Print", "Refresh", "Exit"})
        For i As Integer = 0 To 5
            P(i) = New Button With {.Text = Caps(i)}
            AddHandler P(i).Click, AddressOf P_Click
            Bar.Controls.Add(P(i))
        Next
        FDate.Format = DateTimePickerFormat.Short : TDate.Format = DateTimePickerFormat.Short : FDate.Width = 120 : TDate.Width = 120
        Bar.Controls.Add(FDate) : Bar.Controls.Add(TDate)
        ' Dates_Changed refreshes only while the form is visible.
        AddHandler FDate.ValueChanged, AddressOf Dates_Changed : AddHandler TDate.ValueChanged, AddressOf Dates_Changed
        DG.Dock = DockStyle.Fill : DG.ReadOnly = True : DG.AllowUserToAddRows = False
        DG.SelectionMode = DataGridViewSelectionMode.FullRowSelect : DG.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ' Added after DG, the bar docks first and takes the top strip; DG's Fill takes what
        ' remains.
        Controls.Add(DG) : Controls.Add(Bar)
    End Sub

    Private Sub FrmSList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The pickers are given to Get_Dates with the Stock_F table before the first query.
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub

    Private Sub Dates_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        If Visible Then Flex_Ref()
    End Sub

    ''' <summary>The kind's statements between the two dates, oldest first.</summary>
    Private Sub Flex_Ref()
        ' By default, CodeInv 4 rows other than the two request kinds @P2 and @P3 are listed. Kind
        ' 16 lists exactly those two. Kind 11 filters on NoInv alone, and kind 3 on CodeInv 6
        ' alone. Kind 41 needs CodeInv 7 and the transfer NoInv. All four parameters are passed
        ' every time, even when the filter uses fewer.
        Dim SWhere As String = " AND [CodeInv] = 4 AND [NoInv] <> @P2 AND [NoInv] <> @P3"
        If Kind = 11 Then SWhere = " AND [NoInv] = @P2"
        If Kind = 3 Then SWhere = " AND [CodeInv] = 6"
        If Kind = 41 Then SWhere = " AND [CodeInv] = 7 AND [NoInv] = @P2"
        If Kind = 16 Then SWhere = " AND [CodeInv] = 4 AND ([NoInv] = @P2 OR [NoInv] = @P3)"
        ' The column order matches Heads. Kind 16 reads Name instead of Customer under the same
        ' heading.
        Dim Cols As String = "[Number], [NumInv], [Date], [" & If(Arabic, "NoInv", "NoInvE") & "], [" & If(Kind = 16, "Name", "Customer") & "], [SolNet], [Note]"
        ' SSP gets B divided as integers by 10, for example 110 gives 11 and 60 gives 6. Both date
        ' bounds are inclusive and use the pickers' dates without the time.
        DG.DataSource = Stock_Query("SELECT " & Cols & " FROM [Stock_F] WHERE [Date] >= @P0 AND [Date] <= @P1" & SWhere & SSP(B \ 10) & " ORDER BY [Date], [NumB]", _
                                    FDate.Value.Date, TDate.Value.Date, If(Kind = 11, "مبيعات", If(Kind = 41, "مناقلة", "طلب شراء")), "عرض شراء")
        Dim Heads() As String = If(Arabic, New String() {"", "الرقم", "التاريخ", "النوع", "الزبون", "الصافي", "البيان"}, New String() {"", "No.", "Date", "Kind", "Customer", "Net", "Note"})
        For i As Integer = 0 To DG.ColumnCount - 1
            DG.Columns(i).HeaderText = Heads(i)
        Next
        DG.Columns(0).Visible = False
        ' Open needs a row and right B+2, New needs B+3, Delete needs a row and B+4, and Print
        ' needs B+5.
        P(1).Enabled = DG.RowCount > 0 And Users_CheckL(B + 2)
        P(0).Enabled = Users_CheckL(B + 3)
        P(2).Enabled = DG.RowCount > 0 And Users_CheckL(B + 4)
        P(3).Enabled = Users_CheckL(B + 5)
    End Sub

    ''' <summary>Opens statement Number (0 for a new one) in the kind's form, as FrmMain does.</summary>
    Private Sub Open_Statement(ByVal Number As Integer)
        Dim F As Form
        Select Case Kind
            Case 11 : F = If(Arabic, New FrmSNA11, CType(New FrmSNE11, Form)) : tNoInv = If(Arabic, "مبيعات", "Sales")
            Case 3 : F = If(Arabic, New FrmSNA3, CType(New FrmSNE3, Form)) : tNoInv = If(Arabic, "تجميع", "Collection Of Items")
            Case 41 : F = If(Arabic, New FrmSNA41, CType(New FrmSNE41, Form))
            Case 5 : F = If(Arabic, New FrmSNA5, CType(New FrmSNE5, Form)) : tNoInv = If(Arabic, "طلب بيع", "Draft Order")
            Case Else : F = If(Arabic, New FrmSNA16, CType(New FrmSNE16, Form)) : tNoInv = If(Arabic, "طلب شراء", "Purchase Order")
        End Select
        ' Comparison binds before Or, so New_Edit(Slot) is True for a new statement, or for any
        ' statement when the user has right B+2.
        New_Edit(Slot) = Number = 0 Or Users_CheckL(B + 2)
        Is_Save(Slot) = False : T_NumRec = Number : GSearch(3) = ""
        ' Opened modeless under Users_Check(10), Show returns at once. The refresh check below
        ' then runs before any save.
        If Users_Check(10) Then F.Show(Me) Else F.ShowDialog(Me)
        If Is_Save(Slot) Then Flex_Ref()
    End Sub

    ''' <summary>Deletes the selected statements with their lines, stock and account effects.</summary>
    Private Sub Delete_Selected()
        ' AndAlso asks the question only when Users_Check(1) is set. Answering anything but Yes
        ' cancels the whole delete.
        If Users_Check(1) AndAlso MsgBox(LMessage(6), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, STitle) <> MsgBoxResult.Yes Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        For Each R As DataGridViewRow In DG.SelectedRows
            Dim N As Integer = R.Cells(0).Value
            Dim F As DataTable = Stock_Query("SELECT * FROM [Stock_F] WHERE [Number] = @P0", N)
            ' A statement already removed since the list was read is skipped.
            If F.Rows.Count = 0 Then Continue For
            Dim H As DataRow = F.Rows(0)
            Select Case Kind
                Case 11
                    ' NumRec links a sales invoice to its ACC_D voucher Q. NumB starts at 0 and is
                    ' handed to the balance removal with N and Q.
                    Dim Q As Integer = Val(H("NumRec").ToString), NumB As Integer
                    RemoveItemsAndAccountsBalance(N, Q, NumB, 0)
                    Data_Execute("DELETE FROM [ACC_D] WHERE [Number] = @P0", Q)
                    Data_Execute("DELETE FROM [Stock_I] WHERE [Number] = @P0", N)
                    Data_Execute("DELETE FROM [Stock_J] WHERE [NumInv] = @P0", N)
                    ' These are the voucher's currency rows, matched the same way FrmSEA3 reads a
                    ' voucher's rates: UPrice equal to the voucher number with CodeA empty.
                    Data_Execute("DELETE FROM [Stock_D] WHERE [NumInv] = 0 AND [CodeA] = '' AND [UPrice] = @P0", Q)
                    RemoveVouchersBalance(N)
                Case 41
                    RemoveTransferItemsBalance(N)
                Case Else
                    ' An assembly voucher's lines are undone in the stock unless its NoInv is
                    ' "نموذج صنع". The lines and their Stock_D rows with a non-empty CodeB are
                    ' then deleted for every kind except 11 and 41.
                    If Kind = 3 And H("NoInv").ToString <> "نموذج صنع" Then Remove_Assembly_Lines(H)
                    Data_Execute("DELETE FROM [Stock_G] WHERE [Number] = @P0", N)
                    Data_Execute("DELETE FROM [Stock_D] WHERE [CodeB] <> '' AND [NumInv] = @P0", N)
            End Select
            ' The Stock_F header goes last, for every kind.
            Data_Execute("DELETE FROM [Stock_F] WHERE [Number] = @P0", N)
        Next
        Me.Cursor = Cursors.Default
        Flex_Ref()
    End Sub

    ''' <summary>Undoes an assembly voucher's lines in the stock, as FrmSNA3 does before it saves again.</summary>
    Private Sub Remove_Assembly_Lines(ByVal H As DataRow)
        ' The header's currency, rate, payment, posting flag and totals are read once and passed
        ' to every line.
        Dim N As Integer = H("Number"), Send As Boolean = CBool(H("Send")), Money As String = H("Money").ToString, SolM As Double = Val(H("SolM").ToString), Pay As String = H("Pay").ToString
        For Each G As DataRow In Stock_Query("SELECT * FROM [Stock_G] WHERE [Number] = @P0 ORDER BY [Num]", N).Rows
            Dim Code As String = G("Code").ToString, Stock As String = G("Stock").ToString, Mensure As String = G("Mensure").ToString, SColor As String = G("Color").ToString
            Dim Qty As Double = Val(G("Qty").ToString), Total As Double = Val(G("Total").ToString)
            ' Lines with an empty TypeE go through the balance routines, the others through the
            ' gather routines. Users_Check(11) picks the variant that takes the line's Type over
            ' the one that takes its Serial.
            If G("TypeE").ToString = "" And Users_Check(11) Then
                Remove_Balance_Items(Val(G("VAT").ToString), Val(H("SolNet").ToString), Val(H("SolOther").ToString), Send, Code, Stock, Mensure, SColor, G("Type").ToString, Qty, Total, Money, SolM, N, Pay)
            ElseIf G("TypeE").ToString = "" Then
                Remove_Balance_Items11(Val(G("VAT").ToString), Val(H("SolNet").ToString), Val(H("SolOther").ToString), Send, Code, Stock, Mensure, SColor, Val(G("Serial").ToString), Qty, Total, Money, SolM, N, Pay)
            ElseIf Users_Check(11) Then
                Remove_Gather_Items(Send, Code, Stock, Mensure, SColor, G("Type").ToString, Qty, Total, CBool(G("Gather")), Money, SolM, N, Pay)
            Else
                Remove_Gather_Items11(Send, Code, Stock, Mensure, SColor, Val(G("Serial").ToString), Qty, Total, CBool(G("Gather")), Money, SolM, N, Pay)
            End If
        Next
    End Sub

    Private Sub P_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Select Case Array.IndexOf(P, sender)
            Case 0 : Open_Statement(0)
            ' Rights are not checked here; the button is enabled only when Flex_Ref found a row
            ' and right B+2.
            Case 1 : If DG.CurrentRow IsNot Nothing Then Open_Statement(DG.CurrentRow.Cells(0).Value)
            Case 2 : Delete_Selected()
            ' Header and Footer are set just before printing; the footer is left empty.
            Case 3 : Header = "* " & STitleList & " *" : Footer = "" : Print_DataGridView(DG)
            Case 4 : Flex_Ref()
            Case 5 : Close()
        End Select
    End Sub

    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        ' The header row has index -1 and is ignored. A double click opens only what the Open
        ' button would.
        If e.RowIndex >= 0 And P(1).Enabled Then Open_Statement(DG.Rows(e.RowIndex).Cells(0).Value)
    End Sub

    Private Sub FrmSList_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Close()
        If e.KeyCode = Keys.F5 Then Flex_Ref()
    End Sub
End Class

''' <summary>
''' Each subclass fixes the kind and the language, so FrmMain can create it without arguments.
''' </summary>
Public Class FrmSAA3
    Inherits FrmSList
    Public Sub New()
        MyBase.New(3, True)
    End Sub
End Class
Public Class FrmSAE3
    Inherits FrmSList
    Public Sub New()
        MyBase.New(3, False)
    End Sub
End Class
Public Class FrmSAA5
    Inherits FrmSList
    Public Sub New()
        MyBase.New(5, True)
    End Sub
End Class
Public Class FrmSAE5
    Inherits FrmSList
    Public Sub New()
        MyBase.New(5, False)
    End Sub
End Class
Public Class FrmSAA11
    Inherits FrmSList
    Public Sub New()
        MyBase.New(11, True)
    End Sub
End Class
Public Class FrmSAE11
    Inherits FrmSList
    Public Sub New()
        MyBase.New(11, False)
    End Sub
End Class
Public Class FrmSAA16
    Inherits FrmSList
    Public Sub New()
        MyBase.New(16, True)
    End Sub
End Class
Public Class FrmSAE16
    Inherits FrmSList
    Public Sub New()
        MyBase.New(16, False)
    End Sub
End Class
Public Class FrmSAA41
    Inherits FrmSList
    Public Sub New()
        MyBase.New(41, True)
    End Sub
End Class
Public Class FrmSAE41
    Inherits FrmSList
    Public Sub New()
        MyBase.New(41, False)
    End Sub
End Class
