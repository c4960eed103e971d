' Declares the designer half of FrmSNE15: the Dispose override, the controls the designer creates,
' form-level fields shared by the form's handlers, and the constructor. The list boxes among those
' fields are created as plain objects when the form is built. Nothing here places them on the
' form.
Imports ADODB
Imports System.Data.OleDb
Imports System.Math
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNE15
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the component container
        ' throws. When disposing is False, only the base class is called and components is left
        ' alone.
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

    Dim NoInv As String = "Returned Out"
    Dim MVAT As Double
    Dim DS As New DataSet
    Dim CPay As Integer = 0
    ''' <summary>
    ''' Each of these ListBox fields gets its own new instance per form, so two open FrmSNE15
    ''' windows never share list contents.
    ''' </summary>
    Dim Id_Number As ListBox = New ListBox
    Dim Ok As Boolean
    Dim Send As Boolean
    Dim dano As Boolean
    Dim Width_List As ListBox = New ListBox
    Dim Field_List As ListBox = New ListBox
    Dim Caption1_List As ListBox = New ListBox
    Dim Caption2_List As ListBox = New ListBox
    ''' <summary>
    ''' Field initializers run when the instance is constructed, before InitializeComponent in New.
    ''' MSolM therefore takes whatever MdlConnection.Users_SolM holds at that moment, and later
    ''' changes to it are not picked up.
    ''' </summary>
    Dim MSolM As Double = MdlConnection.Users_SolM
    Dim SFind As String
    Dim PayE As String
    Dim CodeR As String
    Dim Maden, Daen, Betwen As Double
    Dim bDoNotEdit As Boolean = False
    Dim NumRec As Integer
    Dim NumCode As Integer
    Dim NCustomer As Integer
    Dim NumQ As Integer
    Dim LRMoney As ListBox = New ListBox
    Dim LSolM As ListBox = New ListBox
    Dim LastCol As Integer
    Dim LastRow As Integer
    Dim i As Integer
    Dim j As Integer
    Dim NumB As Integer
    Dim ACC_D_NumB As Integer

    ''' <summary>
    ''' InitializeComponent creates and lays out the designer controls, so it must run before any
    ''' code touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
