''' <summary>The English items list, whose card is FrmANE6.</summary>
Public Class FrmAAE6
    Inherits FrmAAA6

    Public Sub New()
        Arabic = False : GridNum = 103
        SHeader = "Products Table" : SCount = "Products : "
    End Sub

    Protected Overrides Function New_Card() As Form
        tGroup = SGroup.Text
        Return New FrmANE6
    End Function
End Class
