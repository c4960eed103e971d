' Designer half of the entry form: it declares the grid column fields and the SumKg box, and it
' holds the form-level state that the event handlers share. The plain Dim fields act as shared
' flags and scratch values rather than per-call locals, so a value left by one handler is still
' there in the next.
Imports ADODB
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNE14
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents SumKg As TextBox

    ''' <summary>
    ''' NoInv is the fixed NoInvE value that the F4 search matches in Stock_F. MVAT is added to
    ''' SolNet when Audit is checked.
    ''' </summary>
    Dim NoInv As String = "Products In" : Dim MVAT As Double
    ''' <summary>
    ''' DS is one DataSet reused for printing and cleared after use; SFind keeps the last search
    ''' text for both F4 and F11.
    ''' </summary>
    Dim DS As New DataSet : Dim CPay As Integer = 0 : Dim SFind As String
    Dim PayE As String
    ''' <summary>
    ''' Ok tells New and Exit whether to go on after the optional save; dano gates the recalculating
    ''' handlers.
    ''' </summary>
    Dim Id_Number As New ListBox : Dim Ok As Boolean : Dim Send As Boolean : Dim dano As Boolean
    Dim Width_List As New ListBox : Dim Field_List As New ListBox : Dim Caption1_List As New ListBox : Dim Caption2_List As New ListBox
    ''' <summary>
    ''' MSolM starts at Users_SolM and later holds SolM's value from before the last currency
    ''' change.
    ''' </summary>
    Dim MSolM As Double = Users_SolM
    Dim Maden As Double : Dim Daen As Double : Dim Betwen As Double
    Dim bDoNotEdit As Boolean = False
    Dim NumRec As Integer : Dim NumCode As Integer : Dim NumQ As Integer
    Dim LRMoney As New ListBox : Dim LSolM As New ListBox
    Dim LastCol As Integer : Dim LastRow As Integer
    ''' <summary>
    ''' i and j are shared counters: j is also the quantity multiplier in CmdQty, and i the dialog
    ''' result in SCode_KeyDown.
    ''' </summary>
    Dim i As Integer : Dim j As Integer
    Dim NumB As Integer : Dim ACC_D_NumB As Integer    'رقم قيد اليومية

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
