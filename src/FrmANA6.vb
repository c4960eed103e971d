' Holds the control fields and form-wide state of a Windows Forms form, declared as one part of a
' partial class. The constructor calls InitializeComponent, and the WithEvents control fields are
' meant to be set up there. The datasets, list boxes and scalar fields declared here are visible
' to every member of the class and keep their values between calls.
Imports System.Data.SqlClient
Imports System.Math
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmANA6
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Friend WithEvents MoveFirst As System.Windows.Forms.Button
    Friend WithEvents LColor As System.Windows.Forms.Label
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents Label85 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents CmdXls1 As System.Windows.Forms.Button
    Friend WithEvents CmdBar2 As System.Windows.Forms.Button
    Friend WithEvents CmdBar1 As System.Windows.Forms.Button
    Friend WithEvents Label87 As System.Windows.Forms.Label
    Friend WithEvents GCode As System.Windows.Forms.TextBox
    Friend WithEvents Label86 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents DG4 As System.Windows.Forms.DataGridView
    Friend WithEvents Text4 As System.Windows.Forms.TextBox
    Friend WithEvents ACombo4 As System.Windows.Forms.ComboBox

    Dim DS As New DataSet
    Dim DS1 As New DataSet, DS2 As New DataSet
    Dim Style As String = ""
    Dim NumRec As Integer, NumG As Integer
    ''' <summary>
    ''' Built by its field initializer, so this ListBox exists before InitializeComponent runs in
    ''' the constructor.
    ''' </summary>
    Dim Id_Number As New ListBox        '' Record no
    Dim Ok As Boolean
    Dim Oky1 As Boolean, Oky2 As Boolean
    ''' <summary>
    ''' Starts as False, so nothing is blocked from editing until other code sets it.
    ''' </summary>
    Dim bDoNotEdit As Boolean = False
    Dim LastCol As Integer, LastRow As Integer, i As Integer
    Dim LGroup As String, LType1 As String, LType2 As String, FileName As String
    Dim LCode As String, LNameA As String
    Dim LRased1 As Double, LPurF12 As Double, LPurF22 As Double
    Dim LRMoney As New ListBox
    Dim LSolM As New ListBox

    ''' <summary>
    ''' Field initializers such as the datasets and list boxes run before InitializeComponent is
    ''' called.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
