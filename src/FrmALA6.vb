''' <summary>
''' The item search that the statements, reports and the item card open with F4: seeded from tCode,
''' tName and tGroup, it closes with OK on the row taken (column 1 its code) or with Yes on the rows
''' marked in SSelect.
''' </summary>
Public Class FrmALA6
    Inherits FrmListBase

    Public Sub New()
        STableName = "Stock_A" : NameField = "NameA" : HasGroup = True : IsSearch = True : SWhereFix = SSP(1) : NCard = 3
        R_Edit = 12 : R_New = 13
        SFields = "[Code], [NameA], [SGroup], [Mensure], [Color], [NumNow1], [SSelect]"
        SCaptions = {"الرمز", "اسم المادة", "المجموعة", "القياس", "اللون", "الكمية", "#"}
        SHeader = "البحث عن مادة" : SCount = "عدد المواد : "
    End Sub

    Protected Overrides Function New_Card() As Form
        Return New FrmANA6
    End Function
End Class
