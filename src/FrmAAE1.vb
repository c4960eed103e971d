''' <summary>The English suppliers list, whose card is FrmANE1.</summary>
Public Class FrmAAE1
    Inherits FrmAAA1

    Public Sub New()
        Arabic = False : GridNum = 101
        SHeader = "Suppliers Table" : SCount = "Suppliers : "
    End Sub

    Protected Overrides Function New_Card() As Form
        Return New FrmANE1
    End Function
End Class
