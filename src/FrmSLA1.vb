''' <summary>
''' Picks an unpaid invoice for FrmQMA2 / FrmQME2: Stock_F rows of CodeInv up to 2 or 8 whose
''' SolPay is below SolNet, seeded with the account code and name (tCode, tName) and the invoice
''' number (gStr). Column 0 of DG is the invoice's Number; OK returns DialogResult.OK.
''' </summary>
Public Class FrmSLA1
    Dim DS As New DataSet

    Private Sub Flex_Ref()
        Read_To_DataSet_P("SELECT [Number], [NumInv], [NoInv], [Date], [Code], [Name], [SolNet], [SolPay] FROM [Stock_F] Where [Code] Like @P0 And [Name] Like @P1 And [NumInv] Like @P2 And [SolPay] < [SolNet] And ([CodeInv] <= 2 Or [CodeInv] = 8) Order By [Date], [NumInv]", "Stock_F", DS, "%" & SCode.Text & "%", "%" & SName.Text & "%", "%" & SNumInv.Text & "%")
        DG.DataSource = DS.Tables("Stock_F")
        Dim Captions() As String = IIf(xLang = 0, New String() {"", "رقم الفاتورة", "نوع الفاتورة", "التاريخ", "رمز الحساب", "إسم الحساب", "الصافي", "المسدد"}, New String() {"", "Invoice No", "Kind", "Date", "Code", "Name", "Net", "Paid"})
        For I As Integer = 0 To DG.ColumnCount - 1
            DG.Columns(I).HeaderText = Captions(I)
        Next
        DG.Columns(0).Visible = False
        CmdOk.Enabled = DG.RowCount > 0
    End Sub

    Private Sub FrmSLA1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = IIf(xLang = 0, "الفواتير غير المسددة", "Unpaid Invoices")
        CmdOk.Text = IIf(xLang = 0, "موافق", "OK")
        CmdCancel.Text = IIf(xLang = 0, "إلغاء", "Cancel")
        If xLang = 0 Then Me.RightToLeft = RightToLeft.Yes : Me.RightToLeftLayout = True
        SCode.Text = tCode : SName.Text = tName : SNumInv.Text = gStr
        Flex_Ref()
        AddHandler SCode.TextChanged, AddressOf Filter_Changed
        AddHandler SName.TextChanged, AddressOf Filter_Changed
        AddHandler SNumInv.TextChanged, AddressOf Filter_Changed
    End Sub

    Private Sub Filter_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        Flex_Ref()
    End Sub

    Private Sub CmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdOk.Click, DG.CellDoubleClick
        If DG.CurrentRow Is Nothing Then Exit Sub
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
