' Declares the controls of a Windows Forms form, including text boxes, labels, a button, a check
' box, radio buttons, a combo box and a group box, along with a few per-instance data fields. The
' constructor calls InitializeComponent, and Dispose releases the components container before
' letting the base form finish its own cleanup.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmCNE1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each control field below stays Nothing until something assigns it, so the constructor calls
    ''' InitializeComponent before any other code can use the form.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the container throws.
        Try
            ' When disposing is False, other managed objects are left alone; components is also
            ' skipped when it is Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these fields, and re-assigning one moves those
    ''' handlers to the new control; Friend exposes the field to the whole assembly.
    ''' </summary>
    Friend WithEvents txtUsers_ACC_T_WelcomeText As System.Windows.Forms.TextBox
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_ComPort As System.Windows.Forms.TextBox
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_MaxChar As System.Windows.Forms.TextBox
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Name12 As System.Windows.Forms.TextBox
    Friend WithEvents Name10 As System.Windows.Forms.TextBox
    Friend WithEvents Name9 As System.Windows.Forms.TextBox
    Friend WithEvents Name8 As System.Windows.Forms.TextBox
    Friend WithEvents Name7 As System.Windows.Forms.TextBox
    Friend WithEvents Name2 As System.Windows.Forms.TextBox
    Friend WithEvents Name14 As System.Windows.Forms.TextBox
    Friend WithEvents Name4 As System.Windows.Forms.TextBox
    Friend WithEvents Text06 As System.Windows.Forms.TextBox
    Friend WithEvents Name11 As System.Windows.Forms.TextBox
    Friend WithEvents Name13 As System.Windows.Forms.TextBox
    Friend WithEvents Name1 As System.Windows.Forms.TextBox
    Friend WithEvents txtUsers_ACC_T_VAT As System.Windows.Forms.TextBox
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Check5 As System.Windows.Forms.CheckBox
    Friend WithEvents txtUsers_ACC_T_Part As System.Windows.Forms.TextBox
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_ACC_A As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' BarCode7 is a ComboBox, while BarCode1 to BarCode6 are TextBoxes, but all of them expose a
    ''' Text property.
    ''' </summary>
    Friend WithEvents txtUsers_ACC_T_BarCode7 As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_BarCode6 As System.Windows.Forms.TextBox
    Friend WithEvents txtUsers_ACC_T_BarCode5 As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_BarCode4 As System.Windows.Forms.TextBox
    Friend WithEvents txtUsers_ACC_T_BarCode3 As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_BarCode2 As System.Windows.Forms.TextBox
    Friend WithEvents txtUsers_ACC_T_BarCode1 As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_Scale_Type2 As System.Windows.Forms.RadioButton
    Friend WithEvents txtUsers_ACC_T_Scale_Type1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Name3 As System.Windows.Forms.TextBox
    Friend WithEvents Code3 As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label

    ''' <summary>
    ''' Each form instance gets its own new, empty DataSet.
    ''' </summary>
    Dim tDS As New DataSet
    Dim NumRec As Long = 0
    ''' <summary>
    ''' A VB array bound of 14 gives 15 elements, indexed 0 through 14.
    ''' </summary>
    Dim ListNum(14) As Long
    ''' <summary>
    ''' This ListBox is created with New when the form is constructed. It is declared without
    ''' WithEvents, so its events can only be handled through AddHandler.
    ''' </summary>
    Dim List_Id As New ListBox
End Class
