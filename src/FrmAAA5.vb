''' <summary>The stores list (Stock_V) and its card.</summary>
Public Class FrmAAA5
    Inherits FrmListBase

    Public Sub New()
        STableName = "Stock_V" : NCard = 8
        R_Edit = 132 : R_New = 133 : R_Del = 134 : R_Print = 131
        SCaptions = {"رمز المستودع", "اسم المستودع"}
        SHeader = "بطاقات المستودعات" : SCount = "عدد المستودعات : "
        UsedIn = {"Stock_B.Stock", "Stock_G.Stock"}
    End Sub

    Protected Overrides Function New_Card() As Form
        ' The card is built in code from FrmCardBase rather than a class of its own. Arabic is
        ' read when New_Card runs, so FrmAAE5's setting picks the English captions. IIf evaluates
        ' both caption arrays and returns the chosen one as Object.
        Return New FrmCardBase(Arabic, STableName, SHeader, NCard, R_New, {"Name", "Code", "Note"}, IIf(Arabic, {"اسم المستودع", "رمز المستودع", "ملاحظات"}, {"Store Name", "Store Code", "Note"}),
                               {}, {"Name", "Code"}, {"Stock_B.Stock", "Stock_G.Stock", "Constants.Stock"})
    End Function
End Class
