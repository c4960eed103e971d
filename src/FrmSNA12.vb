' Declares the designer fields and form-level state of FrmSNA12 that the toolbar handlers share.
' DS receives report tables, Caption2_List supplies column headers by index, and i and j are
' general counters reused by several handlers. Disposal releases the designer component container
' before the base form.
Imports System.Data.SqlClient
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports MySql.Data.MySqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNA12
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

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

    Dim NoInv As String = "مر.مبيعات"
    Dim MVAT As Double
    ''' <summary>
    ''' CmdPrint loads five tables into DS for the report and clears it afterwards, so each print
    ''' starts from an empty DataSet.
    ''' </summary>
    Dim DS As New DataSet
    Dim CPay As Integer = 0

    Dim Id_Number As New ListBox
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox

    Dim Caption1_List As New ListBox
    ''' <summary>
    ''' CmdFields reads header texts from Caption2_List by index 0 to 17, so the list must be filled
    ''' with at least 18 items first.
    ''' </summary>
    Dim Caption2_List As New ListBox


    Private Ok As Boolean
    Private Send As Boolean
    Dim dano As Boolean

    ''' <summary>
    ''' Users_SolM is copied once, when the form instance is constructed; later changes to
    ''' Users_SolM do not reach MSolM.
    ''' </summary>
    Dim MSolM As Double = Users_SolM

    Dim SFind As String
    Dim PayE As String
    Dim CodeR As String
    Dim Maden As Double
    Dim Daen As Double
    Dim Betwen As Double
    Dim bDoNotEdit As Boolean = False
    Dim NumRec As Integer


    Dim NumCode As Integer
    Dim NCustomer As Integer
    Dim NumQ As Integer
    Dim LRMoney As New ListBox
    Dim LSolM As New ListBox

    Dim LastCol As Integer
    Dim LastRow As Integer

    ''' <summary>
    ''' CmdQty keeps its multiplier in j, and CmdXls keeps the insert row in i and the source column
    ''' in j. Each handler sets them before use, because the values left by another handler mean
    ''' nothing.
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
        ' Finally ensures the base form is disposed even if disposing components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
