' Holds the form's shared state and designer plumbing: the form-level fields the toolbar and
' printing handlers read and write, the constructor that builds the controls, and disposal of the
' component container. Values such as i, j, NumRec and DS are handed from one handler step to the
' next through these fields rather than through parameters.
Imports ADODB
Imports MySql.Data
Imports MySql.Data.MySqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNE11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' NoInv starts as "Sales". DS is a single DataSet that queries reuse, and CmdPrint clears it
    ''' after its report.
    ''' </summary>
    Dim NoInv$ = "Sales", MVAT As Double, DS As New DataSet
    Dim CPay% = 0
    Dim Id_Number As New ListBox
    Dim Ok As Boolean, Send As Boolean
    Dim dano As Boolean
    Dim Width_List, Field_List, Caption1_List, Caption2_List As New ListBox
    ''' <summary>
    ''' MSolM takes the value of Users_SolM when the form is created, so later changes to Users_SolM
    ''' do not reach a form that is already open.
    ''' </summary>
    Dim MSolM As Double = Users_SolM
    Dim SFind$, PayE$, CodeR$
    Dim Maden#, Daen#, Betwen#
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' CmdNew sets NumRec to 0 for a new record. CmdPrint uses it to select the Stock_F_G rows, and
    ''' the free-item calls receive it.
    ''' </summary>
    Dim NumRec As Integer
    Dim NumCode, NCustomer, NumQ As Integer
    Dim LRMoney As New ListBox, LSolM As New ListBox
    ''' <summary>
    ''' i and j are shared cursors. CmdQty keeps its multiplier in j, and CmdXls uses i for the
    ''' insert row and j for the source column, so neither value survives from one handler to
    ''' another.
    ''' </summary>
    Dim LastCol%, LastRow%, i%, j%
    Dim NumB, ACC_D_NumB As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on explicit disposal. The Finally block ensures the
            ' base form is disposed even if that step throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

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
    Friend WithEvents SumKg As System.Windows.Forms.TextBox
End Class
