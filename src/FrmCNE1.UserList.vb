' Fills the parallel Users_List and List_Id lists from the Users table through whichever of three
' connections DatabaseType selects, adding each row's UserName and Number so both lists share
' indices.
Partial Public Class FrmCNE1
    Inherits System.Windows.Forms.Form

    Private Sub Read_Users()
        ' Because errors are resumed, a failing statement never halts the sub, and the Err.Number
        ' checks below rely on this.
        On Error Resume Next
        Users_List.Items.Clear()
        List_Id.Items.Clear()
        ' Any other DatabaseType leaves both lists empty.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM Users"
            ' Err is cleared just before the query so that the loop check sees only errors from
            ' this read.
            Err.Clear()
            GDR = GSQLCmd.ExecuteReader
            Do While GDR.Read
                ' Once any statement in the loop has set an error, reading stops for the rest of
                ' the rows.
                If Err.Number <> 0 Then Exit Do
                List_Id.Items.Add(GDR("Number"))
                Users_List.Items.Add(GDR("UserName"))
            Loop
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM Users"
            Err.Clear()
            AccessDR = AccessCmd.ExecuteReader
            Do While AccessDR.Read
                If Err.Number <> 0 Then Exit Do
                List_Id.Items.Add(AccessDR("Number"))
                Users_List.Items.Add(AccessDR("UserName"))
            Loop
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM Users"
            Err.Clear()
            MyDR = MySQLCmd.ExecuteReader
            Do While MyDR.Read
                If Err.Number <> 0 Then Exit Do
                List_Id.Items.Add(MyDR("Number"))
                Users_List.Items.Add(MyDR("UserName"))
            Loop
            MyDR.Close()
        End If
    End Sub

End Class
