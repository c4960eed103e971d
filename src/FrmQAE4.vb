''' <summary>
''' Builds a date-range and payment-method filter from the form's controls, loads the matching
''' ACC_D_E rows and all of Stock_F into the shared DataSet, then prints them as report 107. DS is
''' cleared after each run, so every click starts empty.
''' </summary>
Public Class FrmQAE4
    Dim DS As New DataSet

    Private Sub CmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    Private Sub CmdOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdOk.Click
        ' A failing read or print stops the report and is shown; DS is still cleared.
        On Error GoTo ErrHandler
        Dim W1 As String = ""
        ' Access puts dates between # marks, SQL Server and MySQL between quotes, and MySQL gets
        ' year-first order.
        If DatabaseType = DBType.SqlServer Then
            W1 = " Where E_Date Between '" & Format(FDate.Value, "M/d/yyyy") & "' And '" & Format(TDate.Value, "M/d/yyyy") & "'"
        ElseIf DatabaseType = DBType.Access Then
            W1 = " Where E_Date Between #" & Format(FDate.Value, "M/d/yyyy") & "# And #" & Format(TDate.Value, "M/d/yyyy") & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            W1 = " Where E_Date Between '" & Format(FDate.Value, "yyyy-M-d") & "' And '" & Format(TDate.Value, "yyyy-M-d") & "'"
        End If
        ' Keeps only rows with a nonzero debit-plus-credit total and either Code 2 or a nonzero
        ' NumDoc.
        W1 = W1 & " And (Code = 2 Or NumDoc <> 0) And (E_Maden + E_Daen) <> 0"

        ' Cash and Bank also take invoice-group rows whose note starts with the matching payment
        ' text. Cheques is matched with its leading space. Any other choice adds no payment
        ' filter.
        If MOfPay.Text = "Cash" Then
            W1 = W1 & " And (SNumInv = 'Cash' Or (SNumInv = 'فواتير مواد' And E_Note Like 'دفعة نقدية%') Or (SNumInv = 'Invoices' And (E_Note Like 'Cash Payment%' Or E_Note Like 'Payment For%')))"
        ElseIf MOfPay.Text = "Bank" Then
            W1 = W1 & " And (SNumInv = 'Bank' Or (SNumInv = 'فواتير مواد' And E_Note Like 'دفعة بنك%') Or (SNumInv = 'Invoices' And E_Note Like 'Bank Payment%'))"
        ElseIf MOfPay.Text = " Cheques" Then
            W1 = W1 & " And SNumInv = ' Cheques'"
        End If

        Read_To_DataSet("SELECT * FROM [ACC_D_E]" & W1 & " Order By E_Date, NumB", "ACC_D_E", DS)
        Read_To_DataSet("SELECT * FROM Stock_F", "Stock_F", DS)
        Call ClassReportE.Print_Crystal(DS, 107, True)
        DS.Clear()
        Exit Sub
ErrHandler:
        DS.Clear()
        MessageBox.Show(Err.Description)
    End Sub
    Private Sub FrmQAE4_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        FDate.Value = Now.Date
        TDate.Value = Now.Date


        ' Permission 158 decides whether OK can run the report.
        CmdOk.Enabled = Users_CheckL(158)

    End Sub
End Class
