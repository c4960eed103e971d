' Designer-generated declarations for the form: its grid, buttons and text box, plus form-level
' state shared with its other partial parts. The print handler reads MVAT, reuses DS for its
' database lookups and uses the field i as its vertical drawing position, so these fields keep
' their values between calls. Dispose releases the designer's components before the base form
' cleans up.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNE13
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents CmdBillPrint As System.Windows.Forms.Button
    Friend WithEvents DG2 As System.Windows.Forms.DataGridView
    Friend WithEvents DGMaden As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGDaen As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGCode1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGName1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGNote1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGSNumDoc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGMoney As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGSolM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGRMoney As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGNumDoc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CmdInv As System.Windows.Forms.Button
    Friend WithEvents SumKg As System.Windows.Forms.TextBox

    Dim NoInv As String = "Products Out"
    ''' <summary>
    ''' Total VAT amount. The print handler tests it against zero to choose its total and VAT lines,
    ''' then adds it to or subtracts it from the footer totals.
    ''' </summary>
    Dim MVAT As Double
    ''' <summary>
    ''' One DataSet reused by every lookup made while printing. Each lookup is followed by DS.Clear
    ''' so its rows are not read by the next one.
    ''' </summary>
    Dim DS As New DataSet
    Dim CPay As Integer = 0
    Dim Id_Number As New ListBox
    Dim Ok As Boolean
    Dim Send As Boolean
    Dim dano As Boolean
    Dim Width_List As New ListBox, Field_List As New ListBox, Caption1_List As New ListBox, Caption2_List As New ListBox
    ''' <summary>
    ''' Copied from Users_SolM once, when the form instance is built. Later changes to Users_SolM do
    ''' not reach this field.
    ''' </summary>
    Dim MSolM As Double = Users_SolM
    Dim SFind As String
    Dim PayE As String
    Dim CodeR As String
    Dim Maden As Double
    Dim Daen As Double
    Dim Betwen As Double
    Dim bDoNotEdit As Boolean = False
    Dim NumRec, NumCode As Integer
    Dim NCustomer As Integer
    Dim NumQ As Integer
    Dim LRMoney As New ListBox, LSolM As New ListBox
    Dim LastCol As Integer
    Dim LastRow As Integer
    ''' <summary>
    ''' Holds the printer's vertical position. The print handler resets it to 10 or 110 at the start
    ''' of each page, because a field keeps its value from the previous print.
    ''' </summary>
    Dim i As Integer
    Dim j As Integer
    Dim NumB As Integer
    Dim ACC_D_NumB As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base form's disposal run even if releasing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
