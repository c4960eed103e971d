' Designer half of FrmSNE16. It declares the form's controls: the context menu and its items, the
' header combos and text boxes, the navigation buttons, and the grid column objects that the
' toolbar handlers read by index. It also declares the form-level working state those handlers
' share. The ListBox fields serve as in-memory lists rather than on-screen controls, and i and j
' live at class level so their values persist across handler calls. The constructor only calls
' InitializeComponent, and Dispose releases the designer components before the base form.
Option Strict Off
Option Explicit On
Imports MySql.Data.MySqlClient
Imports System
Imports System.Data
Imports Microsoft.VisualBasic.Compatibility.VB6

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNE16
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The PopMnu context menu holds the edit and move items below, separated by the two separator
    ''' items between them.
    ''' </summary>
    Public WithEvents PopMnu As System.Windows.Forms.ContextMenuStrip
    Public WithEvents EditAC As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents MoveAC As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents Edit_E As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents Move_E As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Pay As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TPay As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Customer As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    ''' <summary>
    ''' Discount holds the percentage that CmdCDiscount applies to every line price; that handler
    ''' resets it to 0 afterwards.
    ''' </summary>
    Friend WithEvents Discount As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    ''' <summary>
    ''' SolH is zeroed together with Discount once a discount has been folded into the lines.
    ''' </summary>
    Friend WithEvents SolH As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents SalesMan As System.Windows.Forms.ComboBox
    Friend WithEvents CmdCDiscount As System.Windows.Forms.Button
    Friend WithEvents CmdNew As System.Windows.Forms.Button
    Friend WithEvents SolNet As System.Windows.Forms.Label
    Friend WithEvents CmdRef As System.Windows.Forms.Button
    Friend WithEvents SumLines As System.Windows.Forms.TextBox
    ''' <summary>
    ''' These column objects belong to DG, which the toolbar handlers address by numeric index (3, 8
    ''' to 14) rather than by these names, so reordering the columns changes which values those
    ''' handlers compute.
    ''' </summary>
    Friend WithEvents DGStock As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGGroup As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGBarCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGSerial As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGMensure As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGColor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGQty As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGDiscount As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGVAT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGUPrice As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGTotal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGMVAT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGNote As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGDate1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGDate2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents MoveFirst As System.Windows.Forms.Button
    Friend WithEvents MovePrevious As System.Windows.Forms.Button
    Friend WithEvents SFindText As System.Windows.Forms.TextBox
    Friend WithEvents MoveNext As System.Windows.Forms.Button
    Friend WithEvents MoveLast As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents PayTime As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents SumKg As System.Windows.Forms.TextBox

    ''' <summary>
    ''' The field is initialised to this text when the form instance is created.
    ''' </summary>
    Dim NoInv As String = "Purchase Order"
    Dim MVAT As Double
    Dim SFind As String
    ''' <summary>
    ''' DS is the DataSet filled by CmdPrint and cleared after each report, so its table definitions
    ''' persist between prints but its rows do not.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' CmdNew sets Ok True before calling S_Save and reads it afterwards to decide whether to reset
    ''' the form.
    ''' </summary>
    Dim Ok As Boolean
    Dim dano As Boolean
    Dim Id_Number As New ListBox
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    ''' <summary>
    ''' NumRec is 0 for a new record and filters the Stock_F_G query when printing.
    ''' </summary>
    Dim NumRec As Integer
    ''' <summary>
    ''' NumCode filters the ACC_A query used by the printed report.
    ''' </summary>
    Dim NumCode As Integer
    Dim Caption1_List As New ListBox
    ''' <summary>
    ''' Caption2_List supplies header texts for grid columns 0 to 17 by index in CmdFields, so it
    ''' needs at least 18 entries.
    ''' </summary>
    Dim Caption2_List As New ListBox
    ''' <summary>
    ''' MSolM copies Users_SolM once, when the form instance is created; later changes to Users_SolM
    ''' do not reach it.
    ''' </summary>
    Dim MSolM As Double = Users_SolM
    Dim bDoNotEdit As Boolean = False
    Dim LastCol As Integer
    Dim LastRow As Integer
    ''' <summary>
    ''' i is the row cursor for CmdXls; as a class field it keeps the last inserted index after that
    ''' handler returns.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' j counts visible columns while CmdXls copies one imported row.
    ''' </summary>
    Dim j As Integer
    Dim NumB As Integer
    '------------------------------------------------------------------------------------------------------------------------------
    Dim LRMoney As New ListBox
    Dim LSolM As New ListBox
    '------------------------------------------------------------------------------------------------------------------------------ 

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose (disposing True), not when
            ' called from finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
