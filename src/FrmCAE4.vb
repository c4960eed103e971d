''' <summary>The English currencies list.</summary>
Public Class FrmCAE4
    Inherits FrmCAA4

    Public Sub New()
        ' Only the language and texts change here. The table, fields and report numbers come from
        ' the FrmCAA4 constructor, which runs first.
        Arabic = False
        SCaptions = {"Symbol", "Currency", "Rate", "Part Name", "Parts"}
        SHeader = "Currencies List" : SCount = "Currencies : "
    End Sub
End Class
