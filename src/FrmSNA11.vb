' Declares the designer-side half of the FrmSNA11 form: the controls it holds as fields and the
' private working state that its other partial files use. The WithEvents fields are a context
' menu, a combo box, a second grid with its text columns and a text box. The plain fields are
' counters, flags, totals and helper ListBox objects that live as long as the form instance. The
' constructor only builds the designer layout, and Dispose releases the designer's component
' container before the base form is disposed.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Math
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNA11
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring these WithEvents lets handlers in other partial files attach with Handles clauses
    ''' instead of AddHandler calls.
    ''' </summary>
    Friend WithEvents PopMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Pay As System.Windows.Forms.ComboBox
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
    Friend WithEvents SumKg As System.Windows.Forms.TextBox

    ''' <summary>
    ''' NoInv starts as the Arabic word for sales.
    ''' </summary>
    Dim NoInv As String = "مبيعات"
    Private MVAT As Double
    Dim DS As New DataSet
    Dim CPay As Integer = 0
    ''' <summary>
    ''' These ListBox objects are created with each form instance but are not added to any container
    ''' here, so they serve only as in-memory lists.
    ''' </summary>
    Private Id_Number As New ListBox
    Private Width_List As New ListBox
    Private Field_List As New ListBox
    Private Caption1_List As New ListBox
    Private Caption2_List As New ListBox
    Private Ok As Boolean
    Private Send As Boolean
    Private dano As Boolean
    ''' <summary>
    ''' The value of Users_SolM is copied once, when the instance is constructed, so later changes
    ''' to Users_SolM do not reach MSolM.
    ''' </summary>
    Private MSolM As Double = Users_SolM
    Private SFind As String
    Private PayE As String
    Private CodeR As String
    Private Daen As Double
    Private Betwen As Double
    Private bDoNotEdit As Boolean = False
    Private NumCode As Integer
    Private NCustomer As Integer
    Private NumQ As Integer
    Private LRMoney As New ListBox
    Private LSolM As New ListBox
    Private LastCol As Integer
    Private LastRow As Integer
    Private i As Integer
    Private j As Integer
    Private NumB As Integer
    Private ACC_D_NumB As Integer

    ''' <summary>
    ''' InitializeComponent must run first so every WithEvents control field above is set before any
    ''' other code of the form touches it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base form's Dispose run even if disposing the component container
        ' throws.
        Try
            ' The container is released only on an explicit Dispose, where disposing is True, and
            ' only if the designer created one.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
