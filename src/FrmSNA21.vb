' Defines the designer part of a Windows Forms form: releasing its component container, a set of
' grid text columns and a text box, and private state for payment type, discount, money and count
' totals, grid positions, helper lists and a serial port. The constructor builds the designer
' controls through InitializeComponent before any other initialization runs. Every field starts
' either at its type's default or at the initializer shown, so a new form starts with payment type
' "Cash", a discount of 0 and a counter of 0.
Imports System.Drawing.Printing
Imports System.IO.Ports

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNA21
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form is disposed even if releasing the component
        ' container throws.
        Try
            ' Components are released only on an explicit Dispose call; during finalization
            ' (disposing False) they are left alone, and a form with no designer components has a
            ' Nothing container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Grid columns and the total box declared WithEvents, so handlers in the class can bind to
    ''' them with Handles clauses.
    ''' </summary>
    Friend WithEvents DGUPrice As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGTotal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGMVAT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGNote As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SumKg As System.Windows.Forms.TextBox

    ''' <summary>
    ''' The flags below start False and the numbers start at 0 until other code in the class sets
    ''' them.
    ''' </summary>
    Private SExit As Boolean
    ''' <summary>
    ''' One DataSet instance kept for the form's lifetime rather than created per query.
    ''' </summary>
    Private DS As New DataSet
    Private CPay As Integer = 0
    Private SFind As String
    Private Pay As String
    Private SCode As String
    Private CCode As String
    ''' <summary>
    ''' Starts as "Cash", so a form whose payment type is never changed behaves as a cash sale.
    ''' </summary>
    Private PayE As String = "Cash"
    Private Discount As Double = 0
    Private Ok As Boolean
    Private Send As Boolean
    Private dano As Boolean
    ''' <summary>
    ''' ListBox objects created in code and never placed on the form; they serve only as item lists.
    ''' </summary>
    Private Width_List As New ListBox
    Private Field_List As New ListBox
    Private Caption1_List As New ListBox
    Private Caption2_List As New ListBox
    Private bDoNotEdit As Boolean = False

    Private Maden As Double
    Private Daen As Double
    Private Betwen As Double
    Private Payment As Double
    Private NumRec As Integer
    Private NumQ As Integer
    Private NumCode As Integer
    Private NCustomer As Integer
    ''' <summary>
    ''' Two more in-memory ListBox lists, created empty with the form.
    ''' </summary>
    Private LRMoney As New ListBox
    Private LSolM As New ListBox
    Private SolD As Double
    Private SolPay As Double
    Private PCash As Double
    Private PCredit As Double
    Private PDebit As Double
    Private LastCol As Integer
    Private LastRow As Integer
    Private i As Integer
    Private j As Integer
    Private NumB As Integer
    Private ACC_D_NumB As Integer
    ''' <summary>
    ''' The SerialPort is created with the form but not opened or configured here.
    ''' </summary>
    Private Pole As New SerialPort

    ''' <summary>
    ''' InitializeComponent must run first so that the designer-created controls exist before any
    ''' code touches them.
    ''' </summary>
    Public Sub New()


        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub


End Class
