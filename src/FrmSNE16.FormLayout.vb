' Resizes the form to fit the main window and then moves its controls by how much the form's size
' changed. The old width and height are read first, the form is sized from FrmMain, and the
' differences are applied to the controls. Controls on the right shift by the full width change
' and controls in the middle by half of it. Controls along the bottom move down by the height
' change, while DG and the group boxes grow.
Imports VB = Microsoft.VisualBasic
Partial Public Class FrmSNE16
    Inherits System.Windows.Forms.Form

    Private Sub Auto_Size()
        ' A failing line is skipped, so one missing or failing control does not stop the rest of
        ' the layout.
        On Error Resume Next
        Get_Fields()

        Me.Top = 20
        Me.Left = 20
        '-----------------------------------------------------------------------
        Dim HM As Integer
        Dim WM As Integer
        ' The size must be read before the resize. HM takes the width and WM the height, and both
        ' become differences below.
        HM = Me.Width
        WM = Me.Height

        Me.Width = FrmMain.ToolStrip1.Width() - 40
        Me.Height = FrmMain.Height - 40

        ' Going from 800 to 1000 wide gives HM = 200. Shrinking gives a negative change, which
        ' moves controls back.
        WM = Me.Height - WM
        HM = Me.Width - HM

        GroupBox2.Width = GroupBox2.Width + HM
        GroupBox3.Width = GroupBox3.Width + HM
        GroupBox4.Width = GroupBox4.Width + HM
        GroupBox3.Top = GroupBox3.Top + WM

        ' Half the width change goes to the middle column. With HM = 200, SName widens by 100 and
        ' Customer moves and widens by 100, so the two share the new space. An odd HM gives a half
        ' that VB rounds when it stores the integer.
        SName.Width = SName.Width + HM / 2
        Label9.Left = Label9.Left + HM / 2
        Customer.Left = Customer.Left + HM / 2
        Customer.Width = Customer.Width + HM / 2

        Label40.Left = Label40.Left + HM / 2
        SMoney.Left = SMoney.Left + HM / 2
        Label39.Left = Label39.Left + HM / 2
        RMoney.Left = RMoney.Left + HM / 2
        SolM.Left = SolM.Left + HM / 2
        Label1.Left = Label1.Left + HM / 2
        TSale.Left = TSale.Left + HM / 2

        Label10.Left = Label10.Left + HM
        Discount.Left = Discount.Left + HM
        Label13.Left = Label13.Left + HM
        Label12.Left = Label12.Left + HM
        PayTime.Left = PayTime.Left + HM
        Label14.Left = Label14.Left + HM
        SP.Left = SP.Left + HM
        Audit.Left = Audit.Left + HM
        FlowLayoutPanel1.Left = FlowLayoutPanel1.Left + HM

        ' The grid takes both the width and the height change.
        DG.Width = DG.Width + HM
        DG.Height = DG.Height + WM

        CmdRef.Top = CmdRef.Top + WM
        CmdFields.Top = CmdFields.Top + WM

        CmdXls.Top = CmdXls.Top + WM
        CmdXls1.Top = CmdXls1.Top + WM

        CmdQty.Top = CmdQty.Top + WM
        CmdFind.Top = CmdFind.Top + WM
        CmdCMoney.Top = CmdCMoney.Top + WM
        CmdDel.Top = CmdDel.Top + WM
        CmdPast.Top = CmdPast.Top + WM
        CmdCut.Top = CmdCut.Top + WM
        CmdCopy.Top = CmdCopy.Top + WM
        CmdInsert.Top = CmdInsert.Top + WM
        CmdCDiscount.Top = CmdCDiscount.Top + WM

        CmdRef.Left = CmdRef.Left + HM
        CmdFields.Left = CmdFields.Left + HM

        CmdXls.Left = CmdXls.Left + HM
        CmdXls1.Left = CmdXls1.Left + HM

        CmdQty.Left = CmdQty.Left + HM
        CmdFind.Left = CmdFind.Left + HM
        CmdCMoney.Left = CmdCMoney.Left + HM
        CmdDel.Left = CmdDel.Left + HM
        CmdPast.Left = CmdPast.Left + HM
        CmdCut.Left = CmdCut.Left + HM
        CmdCopy.Left = CmdCopy.Left + HM
        CmdInsert.Left = CmdInsert.Left + HM
        CmdCDiscount.Left = CmdCDiscount.Left + HM

        Total.Top = Total.Top + WM
        SumNum.Top = SumNum.Top + WM
        SumLines.Top = SumLines.Top + WM
        SumKg.Top = SumKg.Top + WM

        Label18.Left = Label18.Left + HM
        SalesMan.Left = SalesMan.Left + HM
        Note.Width = Note.Width + HM
        CmdPrint.Top = CmdPrint.Top + WM
        CmdNew.Top = CmdNew.Top + WM
        CmdSave.Top = CmdSave.Top + WM
        CmdInv.Top = CmdInv.Top + WM
        CmdExit.Top = CmdExit.Top + WM

        CmdPrint.Left = CmdPrint.Left + HM
        CmdSave.Left = CmdSave.Left + HM
        CmdInv.Left = CmdInv.Left + HM
        CmdNew.Left = CmdNew.Left + HM

    End Sub

End Class
