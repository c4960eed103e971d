' Holds the designer part of the touch-sale form: its grid columns and the form-wide state shared
' by the other part. The state includes the one DataSet every read reuses, the button lists
' rebuilt on each layout, the pole-display serial port and running totals. The constructor only
' builds the controls; Dispose releases the designer components before the base form.
Imports System.Data.OleDb
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports MySql.Data.MySqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNE22
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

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
    ''' Form-wide state shared by the methods of this class.
    ''' </summary>
    Dim SExit As Boolean
    ''' <summary>
    ''' DS is shared by every read. Each reader fills a named table and clears DS afterward, so the
    ''' next read starts with no rows.
    ''' </summary>
    Dim DS As New DataSet
    Dim CPay As Integer = 0
    Dim SFind As String
    Dim Pay As String
    Dim SCode As String
    Dim CCode As String
    Dim PayE As String = "Cash"
    Dim Discount As Double = 0
    Dim Ok As Boolean
    Dim Send As Boolean
    Dim dano As Boolean
    ''' <summary>
    ''' These four ListBoxes hold field names, widths and two sets of captions; Get_Fields clears
    ''' and refills them.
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
    ''' <summary>
    ''' i and j are class-level, but the loops in the button-building methods declare their own i,
    ''' which hides this one there.
    ''' </summary>
    Dim i As Integer
    Dim j As Integer
    Dim NumB As Integer
    Dim ACC_D_NumB As Integer
    ''' <summary>
    ''' GroupList holds the group buttons in creation order; Read_Groups indexes it by row number,
    ''' so it must start empty.
    ''' </summary>
    Dim GroupList As New List(Of Button)
    ''' <summary>
    ''' ItemsList holds the current item buttons; Read_Items disposes and clears them before
    ''' building new ones.
    ''' </summary>
    Dim ItemsList As New List(Of Button)
    ''' <summary>
    ''' Pole is the serial port for the customer display, set up and opened by Open_Pole and closed
    ''' and disposed by Close_Pole.
    ''' </summary>
    Dim Pole As IO.Ports.SerialPort = New IO.Ports.SerialPort

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even when disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
