' Designer part of FrmSNA13 that declares its controls and the form-level state the toolbar
' handlers share. Dispose releases the components container only on explicit disposal and calls
' the base Dispose in Finally. Counters i and j are fields, so their values persist between
' handlers. DS is one data set reused by the report and posting reads. The ListBox fields hold
' lists in memory.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNA13
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' disposing is False on the finalizer path, where managed components must not be
            ' touched. Finally still runs the base Dispose if releasing the components throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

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
    Friend WithEvents CmdInv As System.Windows.Forms.Button
    Friend WithEvents SumKg As System.Windows.Forms.TextBox

#Region "Declare Variables"

    Dim NoInv As String = "إخراج"
    ''' <summary>
    ''' MVAT is taken off the DG2 total line when Audit is unchecked and is also written as its own
    ''' DG2 line.
    ''' </summary>
    Dim MVAT As Double

    Dim DS As New DataSet

    Dim CPay As Integer = 0


    Dim Id_Number As New ListBox
    Dim Ok As Boolean
    Dim Send As Boolean
    Dim dano As Boolean

    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    ''' <summary>
    ''' MSolM takes the value of Users_SolM when the form instance is constructed.
    ''' </summary>
    Dim MSolM As Double = Users_SolM
    Dim SFind As String
    Dim PayE As String
    Dim CodeR As String
    Dim Maden As Double
    Dim Daen As Double
    Dim Betwen As Double
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' NumRec, NumCode and NCustomer are spliced unquoted into SQL Where clauses, so they must hold
    ''' plain numbers. NumQ selects the ACC_D row that is updated when posting.
    ''' </summary>
    Dim NumRec As Integer
    Dim NumCode As Integer
    Dim NCustomer As Integer
    Dim NumQ As Integer
    Dim LRMoney As New ListBox            'مصفوفة العملات لحفظ قيمة العملة المستبدلة
    Dim LSolM As New ListBox            'مصفوفة العملات لحفظ قيمة العملة الاجمالي
    Dim LastCol As Integer
    Dim LastRow As Integer
    ''' <summary>
    ''' CmdXls writes the fields i and j, and CmdQty's multiplier is the field j. Handlers that
    ''' declare a local i hide this field.
    ''' </summary>
    Dim i As Integer
    Dim j As Integer
    ''' <summary>
    ''' NumB and ACC_D_NumB are filled by Read_NumB_Stock_F and Read_NumB_ACC_D, then written to
    ''' Stock_F and ACC_D.
    ''' </summary>
    Dim NumB As Integer
    Dim ACC_D_NumB As Integer

#End Region

    ''' <summary>
    ''' Field initializers such as MSolM run before InitializeComponent builds the designer
    ''' controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
