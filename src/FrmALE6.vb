''' <summary>The English item search.</summary>
Public Class FrmALE6
    Inherits FrmALA6

    Public Sub New()
        Arabic = False
        ' Seven captions, one for each field in SFields, ending with the SSelect mark column.
        SCaptions = {"Code", "Name", "Group", "Size", "Color", "Qty", "#"}
        SHeader = "Find a Product" : SCount = "Products : "
    End Sub

    Protected Overrides Function New_Card() As Form
        Return New FrmANE6
    End Function
End Class
