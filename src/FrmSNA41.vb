' Designer half of the form: it releases the designer's component container on disposal, builds
' the controls in the constructor, and declares the private state the rest of the form works with,
' including a search string, a DataSet, status flags, four helper list boxes and row and column
' trackers.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNA41
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form dispose even when releasing the component
        ' container throws.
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

    Private SFind As String
    Private DS As New DataSet
    Private CPay As Integer = 0
    Private Ok As Boolean
    Private Send As Boolean
    Private dano As Boolean
    Private Width_List As New ListBox
    Private Field_List As New ListBox
    Private Caption1_List As New ListBox
    Private Caption2_List As New ListBox
    Private bDoNotEdit As Boolean = False
    Private LastCol As Integer
    Private LastRow As Integer
    Private i, j As Integer
    Private NumB As Integer
    Private NumRec As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
