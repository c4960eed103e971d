' Holds the designer-side part of the form: it declares the grid column and text box fields, the
' form's working state, and a Dispose override that releases designer components before the base
' form. The constructor runs InitializeComponent, which must happen before any of the declared
' controls are used. The other fields start with the values shown here and are changed by other
' parts of the class. Examples are PayE, which starts as "Cash", the shared dataset DS, and the
' list boxes and serial port that are created along with the form.
Imports ADODB
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Drawing.Printing
Imports System.Management
Imports System.Data.Sql

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNE21
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Disposes the designer's component container only on an explicit dispose, not during
        ' finalization, and only if it was created.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The Finally block makes sure the base form is always disposed, even if disposing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Grid columns declared WithEvents, so handlers elsewhere in the class can attach to them with
    ''' Handles clauses.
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

    Private SExit As Boolean
    ''' <summary>
    ''' One dataset is shared by the form's queries, so code that fills it is expected to clear it
    ''' before reusing a table name.
    ''' </summary>
    Private DS As DataSet = New DataSet
    Dim CPay As Integer = 0
    Private SFind As String
    Private Pay As String
    Private SCode As String
    Private CCode As String
    ''' <summary>
    ''' The payment kind starts as "Cash", so code that branches on it sees cash until something
    ''' else assigns it.
    ''' </summary>
    Private PayE As String = "Cash"
    Private Discount As Double = 0.0
    Private Ok As Boolean
    Private Send As Boolean
    Private dano As Boolean
    ''' <summary>
    ''' These ListBox instances are created in code and never added to the form's Controls here, so
    ''' they only serve as in-memory item lists.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    Dim bDoNotEdit As Boolean = False
    Dim Maden As Double
    Dim Daen As Double
    Dim Betwen As Double
    Dim Payment As Double
    Dim NumRec As Integer
    Dim NumQ As Integer
    Dim NumCode As Integer
    Dim NCustomer As Integer
    Dim LRMoney As New ListBox
    Dim LSolM As New ListBox
    Dim SolD As Double
    Dim SolPay As Double
    Dim PCash As Double
    Dim PCredit As Double
    Dim PDebit As Double
    Dim LastCol As Integer
    Dim LastRow As Integer
    Dim i As Integer
    Dim j As Integer
    Dim NumB As Integer
    ''' <summary>
    ''' Kept as written: Acc_D'sNumB.
    ''' </summary>
    Dim ACC_D_NumB As Integer '=> Acc_D'sNumB
    ''' <summary>
    ''' The serial port object is created with the form but is not configured or opened in this part
    ''' of the class.
    ''' </summary>
    Dim Pole As New IO.Ports.SerialPort

    ''' <summary>
    ''' Every other designer-declared field is Nothing until InitializeComponent has run.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
