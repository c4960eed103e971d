''' <summary>The item groups list (Stock_W), whose card is FrmANA4.</summary>
Public Class FrmAAA4
    Inherits FrmListBase

    Public Sub New()
        ' Unlike the supplier and item lists, no SWhereFix, GridNum or UsedKey is set.
        STableName = "Stock_W" : NCard = 7
        R_Edit = 136 : R_New = 137 : R_Del = 138 : R_Print = 135
        ' One caption per column, code first; FrmAAE4 replaces them with English.
        SCaptions = {"رمز المجموعة", "اسم المجموعة"}
        SHeader = "بطاقات المجموعات" : SCount = "عدد المجموعات : "
        UsedIn = {"Stock_A.SGroup"}
    End Sub

    Protected Overrides Function New_Card() As Form
        Return New FrmANA4
    End Function
End Class
