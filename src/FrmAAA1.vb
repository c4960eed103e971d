''' <summary>The suppliers list (ACC_A rows of Mos = 2), whose card is FrmANA1.</summary>
Public Class FrmAAA1
    Inherits FrmListBase

    Public Sub New()
        ' SWhereFix narrows the ACC_A rows to Mos = 2, the suppliers, before SSP(0) is appended.
        STableName = "ACC_A" : SWhereFix = " And [Mos] = 2" & SSP(0) : GridNum = 1 : NSearch = 0 : NCard = 0
        R_Edit = 2 : R_New = 3 : R_Del = 4 : R_Print = 5
        SHeader = "قائمة بطاقات الموردين" : SCount = "عدد الموردين : "
        UsedIn = {"ACC_D_E.CodeD", "ACC_D_E.E_Code", "ACC_A.CodeR"} : UsedKey = "Code"
    End Sub

    Protected Overrides Function New_Card() As Form
        Return New FrmANA1
    End Function

    Protected Overrides Sub Delete_Row(ByVal N As Integer, ByVal Row As DataRowView)
        MyBase.Delete_Row(N, Row)
        ' After the base delete, the Stock_D rows whose CodeA matches this supplier's code are
        ' removed too.
        Data_Execute("DELETE FROM [Stock_D] WHERE [CodeA] = @P0", Row("Code").ToString)
    End Sub
End Class
