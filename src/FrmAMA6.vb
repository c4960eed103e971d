''' <summary>
''' The barcode of the item card's first (Tag 0) or second (Tag 1) barcode box: the item tCode,
''' tName and the barcode read from Stock_A row T_NumRec, shown large and printed as a label.
''' </summary>
Public Class FrmAMA6
    Inherits System.Windows.Forms.Form

    Friend LCode As New Label, LName As New Label, LBarCode As New Label
    Friend WithEvents CmdPrint As New Button, CmdExit As New Button
    ''' <summary>
    ''' FrmAME6 clears this in its constructor, which runs before Load, so Load builds the English
    ''' texts.
    ''' </summary>
    Protected Arabic As Boolean = True
    Private WithEvents Doc As New Printing.PrintDocument

    Public Sub New()
        LCode.SetBounds(10, 10, 360, 22) : LName.SetBounds(10, 35, 360, 22)
        LBarCode.SetBounds(10, 62, 360, 50) : LBarCode.Font = New Font("Courier New", 24, FontStyle.Bold) : LBarCode.TextAlign = ContentAlignment.MiddleCenter
        CmdPrint.SetBounds(90, 122, 100, 30) : CmdExit.SetBounds(200, 122, 100, 30)
        Controls.AddRange(New Control() {LCode, LName, LBarCode, CmdPrint, CmdExit})
        ClientSize = New Size(380, 165) : StartPosition = FormStartPosition.CenterParent
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog : MaximizeBox = False : MinimizeBox = False
    End Sub

    Private Sub FrmAMA6_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When no Stock_A row matches T_NumRec, the barcode read fails and is skipped, so LBarCode
        ' stays empty and printing is disabled.
        On Error Resume Next
        If Arabic Then RightToLeft = Windows.Forms.RightToLeft.Yes : RightToLeftLayout = True
        ' Tag 0 gives title number 1 and column Serial1; Tag 1 gives number 2 and Serial2.
        Text = IIf(Arabic, "الباركود ", "Barcode ") & (Val(Tag) + 1)
        CmdPrint.Text = IIf(Arabic, "طباعة", "Print") : CmdExit.Text = IIf(Arabic, "إغلاق", "Close")
        LCode.Text = tCode : LName.Text = tName
        LBarCode.Text = Read_Table("SELECT * FROM [Stock_A] WHERE [Number] = @P0", T_NumRec).Rows(0)("Serial" & (Val(Tag) + 1)).ToString
        ' An item without a barcode in the chosen column cannot be printed.
        CmdPrint.Enabled = LBarCode.Text <> ""
    End Sub

    Private Sub CmdPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error Resume Next
        ' Print goes straight to the default printer with no dialog, and a failure is ignored.
        Doc.Print()
    End Sub

    Private Sub Doc_PrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs) Handles Doc.PrintPage
        ' The label draws name, barcode and code top to bottom at fixed offsets; the gap from 30
        ' to 75 leaves room for the large barcode font.
        e.Graphics.DrawString(LName.Text, Font, Brushes.Black, 10, 10)
        e.Graphics.DrawString(LBarCode.Text, LBarCode.Font, Brushes.Black, 10, 30)
        e.Graphics.DrawString(LCode.Text, Font, Brushes.Black, 10, 75)
    End Sub

    Private Sub CmdExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' Close only hides a form shown with ShowDialog; disposing it is left to the caller.
        Close()
    End Sub
End Class
