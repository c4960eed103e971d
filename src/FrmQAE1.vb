''' <summary>The English receipts list (menu Q1): FrmQAA1 with English texts and the FrmQNE1 card.</summary>
Public Class FrmQAE1
    Inherits FrmQAA1

    Public Sub New()
        MyBase.New()
        English = True
        Me.RightToLeft = RightToLeft.No
        Me.RightToLeftLayout = False
        ' Each label to the left of its box, as FrmQAE2 mirrors FrmQAA2.
        For Each C As Control In GroupBox1.Controls
            C.Left = GroupBox1.Width - C.Right
        Next
    End Sub

    Protected Overrides Function New_Card() As Form
        Return New FrmQNE1
    End Function
End Class
