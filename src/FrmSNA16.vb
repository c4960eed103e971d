' Designer half of the FrmSNA16 form. It declares the controls the toolbar handlers use, such as
' the Discount and SolH boxes, the command buttons and the grid columns. It also holds the
' form-level state those handlers share: the DataSet DS that printing fills and clears, the record
' numbers NumRec and NumCode used in queries, the Caption2_List header captions, and the counters
' i and j kept across calls. The constructor calls InitializeComponent after the field
' initializers have run.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNA16
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is disposed only when disposing is True, while the base Dispose in Finally
        ' runs even if that throws.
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

    Friend WithEvents Pay As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TPay As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Customer As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Discount As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents SolH As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents SalesMan As System.Windows.Forms.ComboBox
    Friend WithEvents CmdCDiscount As System.Windows.Forms.Button
    Friend WithEvents CmdNew As System.Windows.Forms.Button
    Friend WithEvents SolNet As System.Windows.Forms.Label
    Friend WithEvents CmdRef As System.Windows.Forms.Button
    Friend WithEvents SumLines As System.Windows.Forms.TextBox
    Friend WithEvents DGStock As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGGroup As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGBarCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGSerial As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGMensure As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGColor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGQty As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGDiscount As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGVAT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGUPrice As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGTotal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGMVAT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGNote As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGDate1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGDate2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents PayTime As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents MoveLast As System.Windows.Forms.Button
    Friend WithEvents MoveNext As System.Windows.Forms.Button
    Friend WithEvents SFindText As System.Windows.Forms.TextBox
    Friend WithEvents MovePrevious As System.Windows.Forms.Button
    Friend WithEvents MoveFirst As System.Windows.Forms.Button
    Friend WithEvents SumKg As System.Windows.Forms.TextBox

    Dim NoInv As String = "طلب شراء"
    Dim MVAT As Double
    Dim SFind As String
    ''' <summary>
    ''' One DataSet shared by the handlers; CmdPrint loads ACC_A, Stock_A, Stock_F_G and Save into
    ''' it and clears it after printing.
    ''' </summary>
    Dim DS As DataSet = New DataSet
    ''' <summary>
    ''' CmdNew sets Ok to True before the optional save, and Ok must still be True afterwards for
    ''' the new-record reset to run.
    ''' </summary>
    Private Ok, dano As Boolean
    Dim Id_Number As New ListBox, Width_List As New ListBox
    ''' <summary>
    ''' NumRec is the current record's Number, 0 for a new one as CmdNew sets it, and goes unquoted
    ''' into the Stock_F_G query; NumCode likewise selects the ACC_A row.
    ''' </summary>
    Dim Field_List As New ListBox, NumRec As Integer, NumCode As Integer
    ''' <summary>
    ''' Caption2_List is read by index 0 to 17 for the grid headers, so it must hold at least 18
    ''' items when CmdFields runs.
    ''' </summary>
    Dim Caption1_List As New ListBox, Caption2_List As New ListBox
    ''' <summary>
    ''' Copied from MdlConnection.Users_SolM once, when the form is constructed; later changes to
    ''' Users_SolM do not reach this field.
    ''' </summary>
    Dim MSolM As Double = MdlConnection.Users_SolM
    Private bDoNotEdit As Boolean = False
    ''' <summary>
    ''' i and j are form-level, so CmdXls's row and column counters overwrite whatever another
    ''' handler left in them.
    ''' </summary>
    Dim LastCol As Integer, LastRow As Integer, i As Integer, j As Integer, NumB As Integer
    Dim LRMoney As New ListBox
    Dim LSolM As New ListBox

    ''' <summary>
    ''' The field initializers above have already run when InitializeComponent is called here.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
