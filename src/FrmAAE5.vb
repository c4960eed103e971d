''' <summary>The English stores list.</summary>
Public Class FrmAAE5
    Inherits FrmAAA5

    Public Sub New()
        ' There is no New_Card override; FrmAAA5's card reads Arabic, so it comes out English.
        Arabic = False
        SCaptions = {"Store Code", "Store Name"}
        SHeader = "Warehouses List" : SCount = "Warehouses : "
    End Sub
End Class
