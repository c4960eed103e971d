''' <summary>
''' The English settling of invoices that FrmQAE2 opens for a new entry: FrmQMA2 with English
''' captions; the rows, their checks and their vouchers are FrmQMA2's.
''' </summary>
Public Class FrmQME2
    Inherits FrmQMA2

    Private Sub FrmQME2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = "Invoices Payments ..."
        CmdExit.Text = "Close" : CmdPrint.Text = "Print" : CmdNew.Text = "New"
        EditAC.Text = "Open Customer Card" : MoveAC.Text = "Customer Movement"
        Dim Captions() As String = {"Payment Date", "Account Code", "Account Name", "Invoice No", "Invoice Value", "Amount Paid", "Currency", "Rate", "Method", "Notes", "Invoice Date", "Reference", "Currency Code"}
        For I As Integer = 0 To Captions.Length - 1
            DG.Columns(I).HeaderText = Captions(I)
        Next
    End Sub

    ''' <summary>FrmQMA2 marks a payment full or partial in Arabic in the reference column (11): here in English.</summary>
    Private Sub DG_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DG.CellValueChanged
        If e.ColumnIndex <> 11 OrElse e.RowIndex < 0 Then Exit Sub
        If DG(11, e.RowIndex).Value = "دفعة كاملة" Then DG(11, e.RowIndex).Value = "Full Payment"
        If DG(11, e.RowIndex).Value = "دفعة جزئية" Then DG(11, e.RowIndex).Value = "Partial Payment"
    End Sub
End Class
