' Declares the FrmSNE42 state shared by its partial files: NoInv, which defaults to "Loading" and
' is replaced from tNoInv on load, the edited cell position LastCol/LastRow, the class-level
' counter i used by the editor key handlers, and NumRec and NumB for the open record. The
' ListBoxes serve as string lists; Caption2_List supplies the grid headers. Dispose releases the
' designer components before the base form.
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNE42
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
    ''' Selects report 172 or 173 when printing, and decides whether SName or Customer sets
    ''' SalesMan.
    ''' </summary>
    Dim NoInv As String = "Loading"
    Dim SFind As String
    Dim DS As New DataSet
    Dim CPay As Integer = 0
    Dim Payment As Integer = 0
    Dim Ok As Boolean
    Dim Send As Boolean
    Dim dano As Boolean

    'EXL
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    Dim bDoNotEdit As Boolean = False
    Dim LastCol As Integer
    Dim LastRow As Integer
    ''' <summary>
    ''' Form-wide rather than local, so the three editor handlers share it for the column index
    ''' CCell returns.
    ''' </summary>
    Dim i As Integer
    Dim j As Integer
    Dim NumB As Integer
    Dim NumRec As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
