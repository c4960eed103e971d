' Fills two parallel lists with the Number and UserName of each row in the Users table, using
' whichever of three database connections DatabaseType selects; any other DatabaseType leaves both
' lists empty.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports ADODB

Partial Public Class FrmCNA1
    Inherits System.Windows.Forms.Form

#Region "Methods"
    Private Sub Read_Users()

        ' Errors are skipped and execution continues with the next statement, so the lists can end
        ' up partly filled.
        On Error Resume Next

        ' Both lists are cleared together so that index i in List_Id holds the Number for the name
        ' at index i in Users_List.
        Users_List.Items.Clear()
        List_Id.Items.Clear()

        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM Users"
            GDR = GSQLCmd.ExecuteReader
            ' The Nothing and IsClosed checks end the loop quietly when no open reader is
            ' available.
            Do While GDR IsNot Nothing AndAlso Not GDR.IsClosed AndAlso GDR.Read
                List_Id.Items.Add(GDR.Item("Number"))
                Users_List.Items.Add(GDR.Item("UserName"))
            Loop
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM Users"
            AccessDR = AccessCmd.ExecuteReader
            Do While AccessDR IsNot Nothing AndAlso Not AccessDR.IsClosed AndAlso AccessDR.Read
                List_Id.Items.Add(AccessDR.Item("Number"))
                Users_List.Items.Add(AccessDR.Item("UserName"))
            Loop
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM Users"
            MyDR = MySQLCmd.ExecuteReader
            Do While MyDR IsNot Nothing AndAlso Not MyDR.IsClosed AndAlso MyDR.Read
                List_Id.Items.Add(MyDR.Item("Number"))
                Users_List.Items.Add(MyDR.Item("UserName"))
            Loop
            MyDR.Close()
        End If

    End Sub
#End Region

End Class
