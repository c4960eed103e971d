''' <summary>The English barcode of the item card.</summary>
Public Class FrmAME6
    Inherits FrmAMA6

    Public Sub New()
        Arabic = False
    End Sub
End Class
