''' <summary>The private shortcuts list (ACC_X: one text each) and its card.</summary>
Public Class FrmCAA5
    Inherits FrmListBase

    Public Sub New()
        ' CodeField is empty because the table has no code column, and Note is both the name field
        ' and the only listed field.
        STableName = "ACC_X" : CodeField = "" : NameField = "Note" : NCard = 6
        R_Edit = 148 : R_New = 149 : R_Del = 150 : R_Print = 147
        SFields = "[Note]" : SCaptions = {"الاختصار"}
        SHeader = "الإختصارات الخاصة" : SCount = "عدد الاختصارات : "
    End Sub

    Protected Overrides Function New_Card() As Form
        ' SCaptions is passed unchanged because its one entry matches the single Note field.
        Return New FrmCardBase(Arabic, STableName, SHeader, NCard, R_New, {"Note"}, SCaptions, {}, {"Note"}, {})
    End Function
End Class
