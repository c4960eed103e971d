' Holds the designer part of FrmSNA5: Dispose releases the component container, and the fields
' declared here are the state that the toolbar handlers share, such as DS, which each print fills
' and clears, NumRec, NumCode and NCustomer, which key its queries, and the Ok flag read after an
' optional save.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNA5
    Inherits System.Windows.Forms.Form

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

    Dim NoInv As String = "طلب بيع"
    Dim MVAT As Double
    Dim DS As New DataSet()
    Dim Ok As Boolean
    Dim dano As Boolean
    Dim SFind As String
    Dim CodeR As String
    ''' <summary>
    ''' These ListBox objects serve as in-memory lists; Caption2_List supplies the grid headers by
    ''' index.
    ''' </summary>
    Dim Id_Number As New ListBox
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    Dim MSolM As Double = Users_SolM
    Dim bDoNotEdit As Boolean = False
    Dim NumRec As Integer
    Dim NumCode As Integer
    Dim NCustomer As Integer
    Dim LRMoney As New ListBox
    Dim LSolM As New ListBox
    Dim LastCol As Integer
    Dim LastRow As Integer
    Dim i As Integer
    Dim j As Integer
    Dim NumB As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
