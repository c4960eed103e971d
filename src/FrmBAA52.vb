''' <summary>Profits by customer (menu B52): the invoices of the period summed per account, shown by FrmBAA51.</summary>
Public Class FrmBAA52
    Inherits FrmBAA51

    Public Sub New()
        MyBase.New()
        NumList = 36 : FTable = "Stock_F" : SGroupBy = "[Code], [Name]" : FTitle = "الأرباح حسب العملاء"
        T2Field = "Daen" : T2Text = "إجمالي المقبوضات : "
    End Sub
End Class
