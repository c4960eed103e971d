''' <summary>Profits by salesman (menu B53, the Arabic FrmBAE53): the invoices of the period summed per salesman, shown by FrmBAA51.</summary>
Public Class FrmBAA53
    Inherits FrmBAA51

    Public Sub New()
        MyBase.New()
        NumList = 15 : FTable = "Stock_F" : SGroupBy = "[SalesMan]" : FTitle = "الأرباح حسب المندوبين"
        T2Field = "Daen" : T2Text = "إجمالي المقبوضات : "
    End Sub
End Class
