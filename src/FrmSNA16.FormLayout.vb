' Stretches the form to fill the main window and shifts its controls by the size change so the
' layout keeps its proportions. Auto_Size first reloads the field lists through Get_Fields. It
' then records the form's old width and height, resizes the form, and takes the differences as W
' and H. Controls on the right edge move by W, controls in the middle move or grow by half of W,
' and controls along the bottom move by H, while the grid and group boxes grow. Errors at any step
' are skipped and the next line runs.
#Region "Imports"
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports System.Drawing
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.SQLite
Imports System.Management

#End Region

Partial Public Class FrmSNA16
    Inherits System.Windows.Forms.Form

    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        Dim H As Integer
        ' W and H first hold the old size and, after the resize, become the growth. For example, a
        ' form 800 wide under a toolbar 1240 wide becomes 1200 wide, so W is 400.
        Dim W As Integer = Me.Width
        H = Me.Height
        Me.Width = My.Forms.FrmMain.ToolStrip1.Width - 40
        Me.Height = My.Forms.FrmMain.Height - 40
        H = Me.Height - H
        W = Me.Width - W
        GroupBox2.Width = GroupBox2.Width + W
        GroupBox3.Width = GroupBox3.Width + W
        GroupBox4.Width = GroupBox4.Width + W
        GroupBox3.Top = GroupBox3.Top + H
        Label11.Left = Label11.Left + W
        SCode.Left = SCode.Left + W
        ' Middle controls take half the growth. With W = 400, SName moves right by 200 and widens
        ' by 200, so its right edge shifts the full 400 like the right-side controls. CInt rounds
        ' a .5 result to the even integer.
        SName.Left = CInt(SName.Left + W / 2)
        SName.Width = CInt(SName.Width + W / 2)
        Label9.Left = CInt(Label9.Left + W / 2)
        Customer.Width = CInt(Customer.Width + W / 2)
        Label6.Left = Label6.Left + W
        SDate.Left = SDate.Left + W
        Label4.Left = Label4.Left + W
        Pay.Left = Pay.Left + W
        Label7.Left = Label7.Left + W
        TPay.Left = TPay.Left + W
        Label40.Left = CInt(Label40.Left + W / 2)
        SMoney.Left = CInt(SMoney.Left + W / 2)
        Label39.Left = CInt(Label39.Left + W / 2)
        RMoney.Left = CInt(RMoney.Left + W / 2)
        SolM.Left = CInt(SolM.Left + W / 2)
        Label1.Left = CInt(Label1.Left + W / 2)
        TSale.Left = CInt(TSale.Left + W / 2)
        FlowLayoutPanel1.Left = FlowLayoutPanel1.Left + W
        ' The grid absorbs both the full width and the full height growth, which is why the
        ' buttons and totals below it move down by H.
        DG.Width = DG.Width + W
        DG.Height = DG.Height + H
        CmdRef.Top = CmdRef.Top + H
        CmdFields.Top = CmdFields.Top + H
        CmdXls.Top = CmdXls.Top + H
        CmdXls1.Top = CmdXls1.Top + H
        CmdQty.Top = CmdQty.Top + H
        CmdFind.Top = CmdFind.Top + H
        CmdCMoney.Top = CmdCMoney.Top + H
        CmdDel.Top = CmdDel.Top + H
        CmdPast.Top = CmdPast.Top + H
        CmdCut.Top = CmdCut.Top + H
        CmdCopy.Top = CmdCopy.Top + H
        CmdInsert.Top = CmdInsert.Top + H
        CmdCDiscount.Top = CmdCDiscount.Top + H
        CmdRef.Left = CmdRef.Left + W
        CmdFields.Left = CmdFields.Left + W
        CmdXls.Left = CmdXls.Left + W
        CmdXls1.Left = CmdXls1.Left + W
        CmdQty.Left = CmdQty.Left + W
        CmdFind.Left = CmdFind.Left + W
        CmdCMoney.Left = CmdCMoney.Left + W
        CmdDel.Left = CmdDel.Left + W
        CmdPast.Left = CmdPast.Left + W
        CmdCut.Left = CmdCut.Left + W
        CmdCopy.Left = CmdCopy.Left + W
        CmdInsert.Left = CmdInsert.Left + W
        CmdCDiscount.Left = CmdCDiscount.Left + W
        Total.Top = Total.Top + H
        SumNum.Top = SumNum.Top + H
        SumLines.Top = SumLines.Top + H
        SumKg.Top = SumKg.Top + H
        Label20.Left = Label20.Left + W
        SolH.Left = SolH.Left + W
        Label17.Left = Label17.Left + W
        Note.Width = Note.Width + W
        CmdPrint.Top = CmdPrint.Top + H
        CmdNew.Top = CmdNew.Top + H
        CmdSave.Top = CmdSave.Top + H
        CmdInv.Top = CmdInv.Top + H
        CmdExit.Top = CmdExit.Top + H
        CmdPrint.Left = CmdPrint.Left + W
        CmdSave.Left = CmdSave.Left + W
        CmdInv.Left = CmdInv.Left + W
        CmdNew.Left = CmdNew.Left + W
    End Sub
End Class
