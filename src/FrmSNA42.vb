' Holds the designer plumbing and the form-level state of the stock card: extra grid columns, the
' card kind in NoInv, the shared Ok flag, caption and field lists, and the cell coordinates that
' the floating editors write back to.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNA42
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DataGridViewTextBoxColumn26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents G_Note As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn30 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn31 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn32 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SumKg As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Starts as "تحميل"; the Load handler replaces it with tNoInv.
    ''' </summary>
    Dim NoInv As String = "تحميل"
    Dim SFind As String
    Dim DS As New DataSet
    Dim CPay As Integer = 0
    Dim Payment As Integer = 0
    Dim Ok, Send, dano As Boolean
    ''' <summary>
    ''' These ListBoxes serve as item lists; Caption2_List supplies the grid header texts.
    ''' </summary>
    Private Width_List As New ListBox
    Private Field_List As New ListBox
    Private Caption1_List As New ListBox
    Private Caption2_List As New ListBox
    Private bDoNotEdit As Boolean = False
    ''' <summary>
    ''' LastCol and LastRow name the cell that an open editor commits to.
    ''' </summary>
    Private LastCol, LastRow, i, j, NumB, NumRec As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is disposed only when disposing is True, and the base Dispose runs in Finally
        ' either way.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
