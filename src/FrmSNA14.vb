' Holds the designer side of FrmSNA14. The constructor builds the controls through
' InitializeComponent. Dispose releases the designer component container and then the base form.
' The class also keeps the grid column references and the per-instance fields that hold totals,
' flags, loop counters and helper lists.
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNA14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Field initializers below run before this constructor body, so MSolM, DS and the helper
    ''' ListBox objects already exist when InitializeComponent runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is disposed even if releasing the container throws.
        ' The container is released only when disposing is True, not when the call comes from
        ' finalization.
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

    Private NoInv As String = "إدخال"
    Private MVAT As Double
    Private DS As New DataSet
    Private CPay As Integer = 0
    Private SFind As String
    Private PayE As String
    ''' <summary>
    ''' These ListBox objects are created with every form instance as plain objects; nothing here
    ''' adds them to the form's controls.
    ''' </summary>
    Private Id_Number As New ListBox
    Private Ok As Boolean
    Private Send As Boolean
    Private dano As Boolean
    Private Width_List As New ListBox
    Private Field_List As New ListBox
    Private Caption1_List As New ListBox
    Private Caption2_List As New ListBox
    ''' <summary>
    ''' Users_SolM is read once, when the instance is built; MSolM is a Double, so later changes to
    ''' Users_SolM don't reach it unless MSolM is reassigned.
    ''' </summary>
    Private MSolM As Double = Users_SolM
    Private Maden As Double
    Private Daen As Double
    Private Betwen As Double
    Private bDoNotEdit As Boolean = False
    Private NumRec As Integer
    Private NumCode As Integer
    Private NumQ As Integer
    Private LRMoney As New ListBox
    Private LSolM As New ListBox
    Private LastCol As Integer
    Private LastRow As Integer
    Private i As Integer
    Private j As Integer
    Dim NumB As Integer
    Dim ACC_D_NumB As Integer

End Class
