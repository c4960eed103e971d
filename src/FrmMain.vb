' Partial form class that holds the form's disposal logic, the WithEvents control fields and the
' data-access state the rest of the form works with. The constructor runs InitializeComponent,
' which assigns the control fields; until then they are Nothing. A DataSet, one data adapter per
' provider (SQL Server, OLE DB, MySQL), a start date and two Boolean flags are created with the
' form and shared by its instance members.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form is still disposed even if disposing the
        ' component container throws.
        Try
            ' When disposing is False the call comes from the finalizer, so the managed container
            ' is left alone; components can also be Nothing if the form was never given a
            ' container.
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
    ''' WithEvents lets methods with a Handles clause on these fields attach automatically when a
    ''' control is assigned, and move to the new object if the field is reassigned.
    ''' </summary>
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents ToolI2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolI13 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolI14 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolI5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolE6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents xLangMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuI11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuF8 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This list box comes from the VB6 compatibility library rather than standard Windows Forms.
    ''' </summary>
    Friend WithEvents FileListBox1 As Microsoft.VisualBasic.Compatibility.VB6.FileListBox
    Friend WithEvents ToolA3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolE3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolE4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolE5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuZ8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuZ9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem27 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem39 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuB63 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuB64 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem40 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuB65 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuB66 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuA21 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuA22 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuA23 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuA31 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuA32 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuA33 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuA34 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuA6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuA7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuI12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuI13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuI14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuI42 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuB31 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuB32 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuB33 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuB7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolI11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuI15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuF9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuI16 As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' One DataSet per form instance, created with the form, so tables filled into it stay until
    ''' the form is disposed or they are cleared.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Captured once when the form is created, with the time cut off: a form opened at 14:30 gets
    ''' midnight of that day, and the value does not change if the form stays open past midnight.
    ''' </summary>
    Private SDate As Date = Now.Date
    ''' <summary>
    ''' Starts as True, while Panel_Open below starts as False.
    ''' </summary>
    Dim Def_Open As Boolean = True
    ''' <summary>
    ''' Each adapter is created with no commands or connection; the SQL Server, OLE DB and MySQL
    ''' adapters must have them set before they can fill or update DS.
    ''' </summary>
    Dim Adapt As New SqlDataAdapter
    Dim AAdapt As New OleDbDataAdapter
    Dim MAdapt As New MySqlDataAdapter
    Dim Panel_Open As Boolean = False

    ''' <summary>
    ''' Controls declared above are only usable after InitializeComponent has run, so code added
    ''' here must come after that call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
