' Declares a form with a grid of text columns, a print button, a group box and a total text box.
' It also holds the state fields the form keeps between events. It releases its designer-managed
' components when the form is disposed.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNE12
    Inherits System.Windows.Forms.Form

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

    Private NoInv As String = "Returned Sales"
    Private MVAT As Double
    Private DS As New DataSet
    Private CPay As Integer = 0
    ''' <summary>
    ''' These in-memory ListBox objects are created with each instance, before the constructor body
    ''' runs InitializeComponent.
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
    ''' Copied from Users_SolM when the instance is built, so a later change to Users_SolM does not
    ''' reach a form that is already open.
    ''' </summary>
    Private MSolM As Double = Users_SolM
    Private SFind As String
    Private PayE As String
    Private CodeR As String
    Private Maden As Double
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
    ''' Field initializers above run before this body, so their values are already set when
    ''' InitializeComponent runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components is Nothing when the form has no designer components to release, and
            ' disposing is False when called from a finalizer, where managed objects must not be
            ' touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Kept in Finally so the base form is disposed even if releasing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
