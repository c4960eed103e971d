' Builds a filtered query over ACC_D_E entries, loads it into a shared dataset with all of
' Stock_F, and passes the dataset to a Crystal report printer. The OK handler clears the dataset
' after printing or on error, so each run starts empty.
Imports System
Imports System.Data
Imports System.Data.SqlClient

Imports System.Windows.Forms
Public Class FrmQAA4
    Dim DS As New DataSet
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        On Error GoTo ErrHandler
        Dim str As String = ""
        ' Access delimits dates with #, while SQL Server and MySQL use quotes.
        If DatabaseType = DBType.SqlServer Then
            str = " Where E_Date Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            str = " Where E_Date Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            str = " Where E_Date Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If

        ' Keeps rows with Code 2 or a nonzero NumDoc, and only if debit plus credit is nonzero.
        str = str + " And (Code = 2 Or NumDoc <> 0) And (E_Maden + E_Daen) <> 0"
        ' Any MOfPay text other than the three matched values adds no payment filter. The "
        ' Cheques" match includes the leading space.
        If MOfPay.Text = "Cash" Then
            str = str + " And (SNumInv = 'Cash' Or (SNumInv = 'فواتير مواد' And E_Note Like 'دفعة نقدية%') Or " + _
            "(SNumInv = 'Invoices' And (E_Note Like 'Cash Payment%' Or E_Note Like 'Payment For%')))"
        ElseIf MOfPay.Text = "Bank" Then
            str = str + " And (SNumInv = 'Bank' Or (SNumInv = 'فواتير مواد' And E_Note Like 'دفعة بنك%') Or " + _
            "(SNumInv = 'Invoices' And E_Note Like 'Bank Payment%'))"
        ElseIf MOfPay.Text = " Cheques" Then
            str = str + " And SNumInv = ' Cheques'"
        End If
        ' Rows are ordered by date, then by NumB.
        Read_To_DataSet("SELECT * FROM [ACC_D_E]" & str & " Order By E_Date, NumB", "ACC_D_E", DS)
        Read_To_DataSet("SELECT * FROM Stock_F", "Stock_F", DS)

        ClassReportA.Print_Crystal(DS, 7, True)
        DS.Clear()
        Exit Sub
ErrHandler:
        ' Clearing here keeps a failed run's rows out of the next report.
        DS.Clear()
        MessageBox.Show(Err.Description)

    End Sub

    Private Sub FrmQAA4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both dates default to today, which gives a single-day range.
        FDate.Value = Now.Date : TDate.Value = Now.Date
        CmdOk.Enabled = Users_CheckL(158)
    End Sub

End Class
