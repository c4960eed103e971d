Partial Public Module MdlConnection

    ' The item lines that F5 copies and F6 pastes between grids, and the date the period dialog
    ' (OptionsA/E) counts its months and weeks from.
    Public CardG_Code, CardG_Name, CardG_Mensure, CardG_Color, CardG_Note, CardG_Type As String
    Public CardG_Qty, CardG_UPrice, CardG_Total As Double
    Public CardG_Date1 As Date = Now.Date

    Public Function Days_In_Month(ByVal D As Date) As Integer
        Return Date.DaysInMonth(D.Year, D.Month)
    End Function

    ''' <summary>The rows of SQL on the open database, with Values bound in order to its marks @P0, @P1 ...</summary>
    Public Function Read_Table(ByVal SQL As String, ByVal ParamArray Values() As Object) As DataTable
        Close_Net()
        Dim C As IDbCommand
        If DatabaseType = DBType.SqlServer Then
            C = GSQLConnection.CreateCommand
        ElseIf DatabaseType = DBType.Access Then
            C = AccessConnection.CreateCommand
        Else
            C = MySQLConnection.CreateCommand : SQL = Replace_MySql(SQL)
        End If
        C.CommandText = SQL
        For i As Integer = 0 To Values.Length - 1
            Dim P As IDbDataParameter = C.CreateParameter
            P.ParameterName = "@P" & i : P.Value = Values(i)
            C.Parameters.Add(P)
        Next
        Dim T As New DataTable
        Using R As IDataReader = C.ExecuteReader
            T.Load(R)
        End Using
        Return T
    End Function

End Module
