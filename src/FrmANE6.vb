' Declares the controls and form-level state of a Windows Forms window, as a partial class marked
' as designer-generated; the constructor runs InitializeComponent so the WithEvents control fields
' are set before other code uses them.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmANE6
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MoveLast As System.Windows.Forms.Button
    Friend WithEvents LColor As System.Windows.Forms.Label
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents Label85 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents CmdXls1 As System.Windows.Forms.Button
    Friend WithEvents CmdBar1 As System.Windows.Forms.Button
    Friend WithEvents CmdBar2 As System.Windows.Forms.Button
    Friend WithEvents Label87 As System.Windows.Forms.Label
    Friend WithEvents GCode As System.Windows.Forms.TextBox
    Friend WithEvents Label86 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents DG4 As System.Windows.Forms.DataGridView
    Friend WithEvents Text4 As System.Windows.Forms.TextBox
    Friend WithEvents ACombo4 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' All three DataSets are created along with the form, so they are not Nothing before other
    ''' code fills them.
    ''' </summary>
    Private DS As New DataSet, DS1 As New DataSet, DS2 As New DataSet
    Private Style As String = "", NumRec As Integer
    Private NumG As Integer

    Dim Id_Number As New ListBox

    Dim Ok As Boolean
    Dim Oky1 As Boolean
    Dim Oky2 As Boolean
    Dim bDoNotEdit As Boolean = False
    Dim LastCol As Integer
    Dim LastRow As Integer
    Dim i As Integer

    Dim LGroup As String
    Dim LType1 As String
    Dim LType2 As String
    Dim FileName As String
    Dim LCode As String
    Dim LNameA As String
    ''' <summary>
    ''' In Visual Basic .NET the single As Double applies to all three names, so each is a Double
    ''' starting at 0.
    ''' </summary>
    Dim LRased1, LPurF12, LPurF22 As Double

    Dim LRMoney As New ListBox

    Dim LSolM As New ListBox

    ''' <summary>
    ''' The controls declared above stay Nothing until InitializeComponent runs, so it must be the
    ''' first call here.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
