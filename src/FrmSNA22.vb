' Holds the form's constructor, its disposal of designer components, the grid column fields and
' the form-level state shared with the touch-button code. That state includes the DataSet reused
' by the button builders, the lists of created group and item buttons, and the serial port for the
' customer display.
Imports System.Data.SqlClient
Imports Label = System.Windows.Forms.Label
Imports System.Math
Imports Microsoft.SqlServer.Management.Smo
Imports System.Drawing.Printing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNA22
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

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

    Dim SExit As Boolean
    ''' <summary>
    ''' DS is reused by Read_Groups and Read_Items, which each load one table into it and clear it
    ''' when done.
    ''' </summary>
    Dim DS As New DataSet
    Dim CPay As Integer = 0
    Dim SFind As String
    Dim Pay As String
    Dim SCode As String
    Dim CCode As String
    Dim PayE As String = "Cash"
    Dim Discount As Double = 0
    Dim Ok As Boolean 'Yes No Disply Alert
    Dim Send As Boolean 'send info To Customer
    Dim dano As Boolean
    ''' <summary>
    ''' These list boxes are created in code and filled by Get_Fields through Read_Records.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    Dim bDoNotEdit As Boolean = False
    Dim Maden, Daen, Betwen, Payment As Double
    Dim NumRec, NumQ, NumCode As Integer
    Dim NCustomer As Integer
    Dim LRMoney As New ListBox
    Dim LSolM As New ListBox
    Dim SolD, SolPay, PCash, PCredit, PDebit As Double
    Dim LastCol, LastRow, i, j As Integer
    Dim NumB As Integer
    Dim ACC_D_NumB As Integer

    ''' <summary>
    ''' GroupList collects each group button Read_Groups creates, in row order. ItemsList is
    ''' disposed and emptied at the start of every Read_Items, so it holds only the latest group's
    ''' items.
    ''' </summary>
    Private GroupList As New List(Of Button)
    Private ItemsList As New List(Of Button)

    ''' <summary>
    ''' Pole is configured and opened by Open_Pole, then closed and disposed by Close_Pole.
    ''' </summary>
    Dim Pole As New System.IO.Ports.SerialPort

End Class
