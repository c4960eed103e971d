' Builds the form, disposes its designer components and declares the form-level state that the
' toolbar handlers share: the search text, the Ok, Send and dano flags, unshown ListBox instances
' used as lists, such as the Caption2_List source of column headers, and the shared counters.
Imports VB = Microsoft.VisualBasic
Imports CrystalDecisions.CrystalReports.Engine

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNE41
    Inherits System.Windows.Forms.Form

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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Dim SFind As String
    Dim DS As New DataSet
    Dim CPay As Integer = 0
    ''' <summary>
    ''' Ok carries the outcome of the last save or search between handlers, and dano must be True
    ''' for SumNumbers to run.
    ''' </summary>
    Dim Ok, Send, dano As Boolean
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    Dim bDoNotEdit As Boolean = False
    Dim LastCol, LastRow As Integer
    Dim i, j, NumB, NumRec As Integer
End Class
