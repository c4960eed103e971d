''' <summary>The currencies list (ACC_Y: name, symbol, rate, name and count of its parts) and its card.</summary>
Public Class FrmCAA4
    Inherits FrmListBase

    Public Sub New()
        ' CodeField is the symbol column and NameField the currency name. UsedIn names the
        ' table.column pairs that hold a currency, matched on the Money field (UsedKey). It lists
        ' four tables, while the card below is given twelve.
        STableName = "ACC_Y" : CodeField = "RMoney" : NameField = "Money" : NCard = 5
        R_Edit = 140 : R_New = 141 : R_Del = 142 : R_Print = 139
        SFields = "[RMoney], [Money], [SolM], [PMoney], [SolO]"
        SCaptions = {"الرمز", "العملة", "سعر الصرف", "اسم الجزء", "عدد الأجزاء"}
        SHeader = "قائمة العملات" : SCount = "عدد العملات : "
        UsedIn = {"ACC_A.Money", "Stock_A.Money", "Stock_F.Money", "ACC_D.Money"} : UsedKey = "Money"
    End Sub

    Protected Overrides Function New_Card() As Form
        ' Fields and captions are reordered together so that each caption stays beside its column.
        ' Money takes SCaptions(1) and RMoney takes SCaptions(0), swapping the first two entries
        ' of the SFields order.
        Return New FrmCardBase(Arabic, STableName, SHeader, NCard, R_New, {"Money", "RMoney", "SolM", "PMoney", "SolO"}, {SCaptions(1), SCaptions(0), SCaptions(2), SCaptions(3), SCaptions(4)},
                               {"SolM", "SolO"}, {"Money", "RMoney"}, {"ACC_A.Money", "ACC_B.Money", "ACC_D.Money", "ACC_E.Money", "ACC_K.Money", "ACC_S.Money", "Constants.Money", "Emp_C.Money", "Stock_A.Money", "Stock_D.Money", "Stock_F.Money", "Stock_L.Money"})
    End Function
End Class
