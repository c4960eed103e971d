' Declares the data holders and the designer-built controls of a Windows Forms window, plus the
' constructor and disposal that every designer form needs. The fields hold a DataSet, a record
' counter, a fixed array of fifteen numbers and an extra ListBox. They live as long as the form,
' so each method of the class can share them. Creation runs InitializeComponent first. Dispose
' releases the designer's component container before handing off to the base Form.
Imports Microsoft.VisualBasic
Imports System.Threading.Thread
Imports System.Data
Imports System.Data.SqlClient
Imports ADODB
Imports System.Management
Imports System.Security.Cryptography
Imports SALES.BasicFunctions
Imports SALES.PublicClass
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmCNA1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created with the form and kept for its whole lifetime, so tables loaded into it stay
    ''' reachable from any method of the class.
    ''' </summary>
    Dim tDS As New DataSet()
    ''' <summary>
    ''' Each new form instance starts this counter at zero.
    ''' </summary>
    Dim NumRec As Long = 0
    ''' <summary>
    ''' The VB bound is the upper index, so this holds fifteen Long values, indexes 0 through 14,
    ''' all zero at start.
    ''' </summary>
    Dim ListNum(14) As Long
    ''' <summary>
    ''' Created in code with each form instance rather than declared among the designer controls
    ''' below.
    ''' </summary>
    Dim List_Id As New ListBox

    ''' <summary>
    ''' InitializeComponent must run before any of the WithEvents controls below are read, or they
    ''' are still Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block ensures the base Form is disposed even if releasing the components
        ' throws.
        Try
            ' When disposing is False the call comes from finalization, so managed components are
            ' only released on explicit disposal. The container may be Nothing if no designer
            ' component required one.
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
    ''' WithEvents lets Handles clauses bind event handlers to these controls. Friend makes them
    ''' reachable from other code in the same assembly.
    ''' </summary>
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_MaxChar As System.Windows.Forms.TextBox
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_Pole As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Name1 As System.Windows.Forms.TextBox
    Friend WithEvents Text06 As System.Windows.Forms.TextBox
    Friend WithEvents Name11 As System.Windows.Forms.TextBox
    Friend WithEvents Name13 As System.Windows.Forms.TextBox
    Friend WithEvents Name12 As System.Windows.Forms.TextBox
    Friend WithEvents Name10 As System.Windows.Forms.TextBox
    Friend WithEvents Name9 As System.Windows.Forms.TextBox
    Friend WithEvents Name8 As System.Windows.Forms.TextBox
    Friend WithEvents Name7 As System.Windows.Forms.TextBox
    Friend WithEvents Name14 As System.Windows.Forms.TextBox
    Friend WithEvents Name4 As System.Windows.Forms.TextBox
    Friend WithEvents txtUsers_ACC_T_VAT As System.Windows.Forms.TextBox
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Check5 As System.Windows.Forms.CheckBox
    Friend WithEvents txtUsers_ACC_T_Part As System.Windows.Forms.TextBox
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents Name2 As System.Windows.Forms.TextBox
    Friend WithEvents Code2 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtUsers_ACC_T_ACC_A As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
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
    ''' <summary>
    ''' These two options exclude each other when they share a parent container: checking one clears
    ''' the other.
    ''' </summary>
    Friend WithEvents txtUsers_ACC_T_Scale_Type2 As System.Windows.Forms.RadioButton
    Friend WithEvents txtUsers_ACC_T_Scale_Type1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label34 As System.Windows.Forms.Label
    ''' <summary>
    ''' Unlike BarCode1 through BarCode6, this entry is a ComboBox, so it can offer a list of values
    ''' instead of free text only.
    ''' </summary>
    Friend WithEvents txtUsers_ACC_T_BarCode7 As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Name3 As System.Windows.Forms.TextBox
    Friend WithEvents Code3 As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label

End Class
