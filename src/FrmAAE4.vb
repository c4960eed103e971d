''' <summary>The English item groups list, whose card is FrmANE4.</summary>
Public Class FrmAAE4
    Inherits FrmAAA4

    Public Sub New()
        Arabic = False
        SCaptions = {"Group Code", "Group Name"}
        SHeader = "Groups List" : SCount = "Groups : "
    End Sub

    Protected Overrides Function New_Card() As Form
        Return New FrmANE4
    End Function
End Class
