' Partial form class holding the designer's setup and the form's shared state. The constructor
' builds the controls through InitializeComponent, and Dispose releases the designer's component
' container before the base form.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNE5
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components stays Nothing when the designer added no component that needs disposing.
            ' With disposing False, no managed objects are touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The Finally block makes the base form dispose even if components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private NoInv As String = "Draft Order"
    Dim MVAT As Double

    Dim DS As New DataSet
    Dim Ok As Boolean, dano As Boolean, SFind As String, CodeR As String, Id_Number As New System.Windows.Forms.ListBox, Width_List As New System.Windows.Forms.ListBox, Field_List As New System.Windows.Forms.ListBox, Caption1_List As New System.Windows.Forms.ListBox, Caption2_List As New System.Windows.Forms.ListBox
    ''' <summary>
    ''' MSolM takes Users_SolM's value when the form is constructed, so later changes to Users_SolM
    ''' do not reach it.
    ''' </summary>
    Dim MSolM As Double = Users_SolM, bDoNotEdit As Boolean = False
    Dim NumRec As Integer, NumCode As Integer, NCustomer As Integer, LastCol As Integer, LastRow As Integer, i As Integer, j As Integer, NumB As Integer
    Dim LRMoney As New System.Windows.Forms.ListBox
    Dim LSolM As New System.Windows.Forms.ListBox
End Class
