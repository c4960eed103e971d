' Declares a Windows Forms window with its designer-managed component container and disposal,
' eight grid text columns, buttons and text boxes exposed as WithEvents fields, and a set of
' private working fields with their starting values. The constructor does nothing but run
' InitializeComponent, so the controls are built there before any other code can use them.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNA3
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Form release its handle and resources even if disposing the
        ' component container throws.
        Try
            ' The container is only disposed on an explicit Dispose call, not on the finalizer
            ' path where disposing is False and other managed objects may already be gone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DataGridViewTextBoxColumn25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn28 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn29 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn30 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn31 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn32 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CmdInsert3 As System.Windows.Forms.Button
    Friend WithEvents CmdCopy3 As System.Windows.Forms.Button
    Friend WithEvents CmdCut3 As System.Windows.Forms.Button
    Friend WithEvents CmdPast3 As System.Windows.Forms.Button
    Friend WithEvents CmdDel3 As System.Windows.Forms.Button
    Friend WithEvents CmdFind3 As System.Windows.Forms.Button
    Friend WithEvents Total3 As System.Windows.Forms.TextBox
    Friend WithEvents SumNum3 As System.Windows.Forms.TextBox
    Friend WithEvents CmdMake As System.Windows.Forms.Button
    Friend WithEvents CmdRef1 As System.Windows.Forms.Button
    Friend WithEvents CmdRef2 As System.Windows.Forms.Button
    Friend WithEvents SumLines1 As System.Windows.Forms.TextBox
    Friend WithEvents SumLines2 As System.Windows.Forms.TextBox

    Dim SFind As String
    Dim DS As New DataSet
    ''' <summary>
    ''' CPay and bDoNotEdit start at explicit values; the other working fields start at their type
    ''' defaults: Nothing for SFind, False for the Booleans and 0 for the integers.
    ''' </summary>
    Private CPay As Int32 = 0
    Dim Ok As Boolean
    Dim Send As Boolean
    Dim dano As Boolean
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    Private bDoNotEdit As Boolean = False
    Private LastCol As Int32
    Private LastRow As Int32
    Private i As Integer
    Private j As Integer
    Private NumB As Integer
    Private NumRec As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
