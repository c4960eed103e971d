''' <summary>The English private shortcuts list.</summary>
Public Class FrmCAE5
    Inherits FrmCAA5

    Public Sub New()
        Arabic = False
        SCaptions = {"Shortcut"}
        SHeader = "Abbreviation Special List" : SCount = "Shortcuts : "
    End Sub
End Class
