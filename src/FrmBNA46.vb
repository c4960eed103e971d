''' <summary>
''' Lists the movements of one store that FrmBAA46 copied into the temporary tables; FrmBNA45 shows
''' them, with this form's grid, report and title.
''' </summary>
Public Class FrmBNA46
    Inherits FrmBNA45

    Public Sub New()
        MyBase.New()
        NumList = 31 : NumReport = 68 : FTitle = "حركة مستودع محدد" : NameI.Text = "المستودع : "
    End Sub
End Class
