''' <summary>
''' Lists the movements of one store that FrmBAE46 copied into the temporary tables; FrmBNE45 shows
''' them, with this form's grid, report and title.
''' </summary>
Public Class FrmBNE46
    Inherits FrmBNE45

    Public Sub New()
        MyBase.New()
        NumList = 131 : NumReport = 168 : FTitle = "Warehouse Statement" : NameI.Text = "Store : "
    End Sub
End Class
