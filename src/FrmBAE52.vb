''' <summary>Profits by customer (menu B52): the invoices of the period summed per account, shown by FrmBAE51.</summary>
Public Class FrmBAE52
    Inherits FrmBAE51

    Public Sub New()
        MyBase.New()
        NumList = 136 : FTable = "Stock_F" : SGroupBy = "[Code], [Name]" : FTitle = "Customers & Profits"
        T2Field = "Daen" : T2Text = "Payments Total : "
    End Sub
End Class
