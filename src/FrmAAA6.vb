''' <summary>The items list (Stock_A), whose card is FrmANA6; a new card starts in the group searched for.</summary>
Public Class FrmAAA6
    Inherits FrmListBase

    Public Sub New()
        ' HasGroup and NSearch = 1 let the list be searched by group, and SWhereFix appends SSP(1)
        ' to every query.
        STableName = "Stock_A" : NameField = "NameA" : HasGroup = True : SWhereFix = SSP(1) : GridNum = 3 : NSearch = 1 : NCard = 3
        R_Edit = 12 : R_New = 13 : R_Del = 14 : R_Print = 15
        SHeader = "قائمة بطاقات المواد" : SCount = "عدد المواد : "
        UsedIn = {"Stock_G.Code", "Stock_C.Code"} : UsedKey = "Code"
    End Sub

    Protected Overrides Function New_Card() As Form
        ' Fill_Card seeds SGroup from tGroup, so setting it here makes a new card start in the
        ' group being searched and get a code within it.
        tGroup = SGroup.Text
        Return New FrmANA6
    End Function

    Protected Overrides Sub Delete_Row(ByVal N As Integer, ByVal Row As DataRowView)
        MyBase.Delete_Row(N, Row)
        ' Stock_B and Stock_C rows are removed by the record Number N, while Stock_D rows go by
        ' the item's Code.
        Data_Execute("DELETE FROM [Stock_B] WHERE [Number] = @P0", N)
        Data_Execute("DELETE FROM [Stock_C] WHERE [Number] = @P0", N)
        Data_Execute("DELETE FROM [Stock_D] WHERE [CodeB] = @P0", Row("Code").ToString)
    End Sub
End Class
