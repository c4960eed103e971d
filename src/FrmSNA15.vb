' Designer half of the sales-return invoice form. It declares the extra grid controls and the
' form-level state shared by the toolbar handlers. The handlers communicate through these fields:
' DS holds query results until it is cleared, Ok carries success between steps and dialogs, NumRec
' and NumCode identify the invoice and customer, and i and j serve as shared loop and insertion
' counters.
Imports ADODB
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Compatibility
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Printing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNA15
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PopMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Pay As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Journal grid filled by CmdInv with the amount, account and note lines for posting.
    ''' </summary>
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

    Private NoInv As String = "مر.إخراج"
    ''' <summary>
    ''' VAT amount that CmdInv puts on its own journal row and subtracts from row 0 unless Audit is
    ''' checked.
    ''' </summary>
    Private MVAT As Double
    ''' <summary>
    ''' Filled by Read_To_DataSet and cleared after each print or posting so tables do not
    ''' accumulate.
    ''' </summary>
    Private DS As New DataSet
    Private CPay As Integer = 0
    Private Id_Number As New ListBox
    ''' <summary>
    ''' Success flag set by the save routines and checked by the New and invoicing handlers. CmdInv
    ''' also uses it to hold a saved permission value.
    ''' </summary>
    Private Ok As Boolean
    Private Send As Boolean
    Private dano As Boolean
    Private Width_List As New ListBox
    Private Field_List As New ListBox
    Private Caption1_List As New ListBox
    ''' <summary>
    ''' Column captions; indexes 0 to 17 are used as grid headers.
    ''' </summary>
    Private Caption2_List As New ListBox
    ''' <summary>
    ''' Taken from Users_SolM when the form is constructed.
    ''' </summary>
    Private MSolM As Double = Users_SolM
    Private SFind As String
    Private PayE As String
    Private CodeR As String
    Private Maden As Double
    Private Daen As Double
    Private Betwen As Double
    Private bDoNotEdit As Boolean = False
    ''' <summary>
    ''' Current invoice record number; 0 marks a new card.
    ''' </summary>
    Private NumRec As Integer
    ''' <summary>
    ''' Customer account number; 0 blocks posting.
    ''' </summary>
    Private NumCode As Integer
    Private NCustomer As Integer
    Private NumQ As Integer
    Private LRMoney As New ListBox
    Private LSolM As New ListBox
    Private LastCol As Integer
    Private LastRow As Integer
    ''' <summary>
    ''' Form-level counters shared by several handlers; CmdXls uses i as the row insertion index.
    ''' </summary>
    Dim i As Integer, j As Integer
    Dim NumB As Integer
    ''' <summary>
    ''' Journal document number filled by Read_NumB_ACC_D during posting.
    ''' </summary>
    Dim ACC_D_NumB As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The base Dispose runs even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
