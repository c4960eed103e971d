' Shared members of the statements (menu I): the running stock figures of one item (Stock_A) and
' of its store line (Stock_B) that Module4 and Module8 read, change and write back; the line
' buffers of copy and paste (Module7); scale barcodes of the points of sale.
' OpenCashdrawer is a stand-in for the cash drawer device: it opens nothing and does nothing.
Partial Public Module MdlConnection

    Public Stock_A_FNum1, Stock_A_FNum2, Stock_A_NumIn1, Stock_A_NumIn2, Stock_A_NumOut1, Stock_A_NumOut2, Stock_A_NumNow1, Stock_A_NumNow2 As Double
    Public Stock_A_UFNum1, Stock_A_UFNum2, Stock_A_UNumIn1, Stock_A_UNumIn2, Stock_A_UNumOut1, Stock_A_UNumOut2, Stock_A_UNumNow1, Stock_A_UNumNow2 As Double
    Public Stock_A_Rased1, Stock_A_Rased2, Stock_A_SolRet As Double
    Public Stock_B_FNum1, Stock_B_FNum2, Stock_B_NumIn1, Stock_B_NumIn2, Stock_B_NumOut1, Stock_B_NumOut2, Stock_B_NumNow1, Stock_B_NumNow2 As Double
    Public Stock_B_UFNum1, Stock_B_UFNum2, Stock_B_UNumIn1, Stock_B_UNumIn2, Stock_B_UNumOut1, Stock_B_UNumOut2, Stock_B_UNumNow1, Stock_B_UNumNow2 As Double
    Public Stock_B_Rased1, Stock_B_Rased2, Stock_B_SolRet As Double
    Public Pur01, Pur02, Pur03, Pur04, Pur05, Pur06, Pur11, Pur12, Pur13, Pur14, Pur15, Pur16, PurF12, PurF22 As Double
    Public LSale1, OSale1, WSale1, ASale1, LSale2, OSale2, WSale2, ASale2 As Double

    Public CardG_Stock, CardG_Group, CardG_Money, CardG_RMoney, CardG_Stock1, CardG_Kg, CardG_Date2 As String
    Public CardG_Daen, CardG_Maden, CardG_SolM, CardG_NumNow As Double
    Public CardG_SP As Boolean

    ''' <summary>Module4 and Module8 read the item's Stock_A row into this DataSet before Read_Stock_A.</summary>
    Friend Stock_DS As New DataSet
    Private ReadOnly Stock_Counts() As String = Split("FNum1 FNum2 NumIn1 NumIn2 NumOut1 NumOut2 NumNow1 NumNow2 UFNum1 UFNum2 UNumIn1 UNumIn2 UNumOut1 UNumOut2 UNumNow1 UNumNow2 Rased1 Rased2 SolRet")
    Private ReadOnly Stock_Prices() As String = Split("Pur01 Pur02 Pur03 Pur04 Pur05 Pur06 Pur11 Pur12 Pur13 Pur14 Pur15 Pur16 PurF12 PurF22 LSale1 OSale1 WSale1 ASale1 LSale2 OSale2 WSale2 ASale2")

    ''' <summary>Sets the fields Prefix &amp; Name from the row's columns Name (0 where the row or value is missing).</summary>
    Private Sub Set_Stock_Fields(ByVal Prefix As String, ByVal Names() As String, ByVal Row As DataRow)
        For Each F As String In Names
            GetType(MdlConnection).GetField(Prefix & F).SetValue(Nothing, If(Row Is Nothing, 0.0, Val(Row(F).ToString)))
        Next
    End Sub

    ''' <summary>Loads the item's totals and prices from the first Stock_A row of Stock_DS.</summary>
    Public Sub Read_Stock_A()
        Dim Row As DataRow = Stock_DS.Tables("Stock_A").Rows(0)
        Set_Stock_Fields("Stock_A_", Stock_Counts, Row)
        Set_Stock_Fields("", Stock_Prices, Row)
    End Sub

    ''' <summary>
    ''' Loads the item's line in one store, unit and colour (and payment kind, unless Exporter) into
    ''' the Stock_B_ totals, adding an empty line first when the item has none there yet.
    ''' </summary>
    Public Sub Open_Stock_B(ByVal Number As Long, ByVal BCode As String, ByVal BPay As String, ByVal Stock As String, ByVal Mensure As String, ByVal SColor As String)
        Dim SQL As String = "SELECT * FROM [Stock_B] WHERE [Code] = @P0 AND [Stock] = @P1 AND [Mensure] = @P2 AND [Color] = @P3"
        Dim T As DataTable = Stock_Query(SQL & If(Exporter, "", " AND [Pay] = @P4"), BCode, Stock, Mensure, SColor, BPay)
        If T.Rows.Count = 0 Then
            Data_Execute("INSERT INTO [Stock_B] ([Number], [Code], [Pay], [Stock], [Mensure], [Color]) VALUES (@P0, @P1, @P2, @P3, @P4, @P5)", Number, BCode, BPay, Stock, Mensure, SColor)
        End If
        Set_Stock_Fields("Stock_B_", Stock_Counts, If(T.Rows.Count = 0, Nothing, T.Rows(0)))
    End Sub

    ''' <summary>The rows of SQL on the open database, with Values bound to @P0, @P1 ...</summary>
    Friend Function Stock_Query(ByVal SQL As String, ByVal ParamArray Values() As Object) As DataTable
        Close_Net()
        Dim C As IDbCommand
        If DatabaseType = DBType.SqlServer Then
            C = GSQLConnection.CreateCommand
        ElseIf DatabaseType = DBType.Access Then
            C = AccessConnection.CreateCommand
        Else
            C = MySQLConnection.CreateCommand
        End If
        C.CommandText = Net_SQL(SQL)
        For i As Integer = 0 To Values.Length - 1
            If InStr(SQL, "@P" & i) = 0 Then Continue For
            Dim P As IDbDataParameter = C.CreateParameter
            P.ParameterName = "@P" & i : P.Value = Values(i)
            C.Parameters.Add(P)
        Next
        Dim T As New DataTable
        Using R As IDataReader = C.ExecuteReader()
            T.Load(R)
        End Using
        Return T
    End Function

    ''' <summary>The serial after S: its last run of digits counted up one, keeping its width ("SN09" gives "SN10"); "" when S ends in no digit.</summary>
    Public Function Ins_Num(ByVal S As String) As String
        Dim i As Integer = Len(S)
        While i > 0 AndAlso Char.IsDigit(S(i - 1))
            i -= 1
        End While
        If i = Len(S) Then Return ""
        Dim D As String = Mid(S, i + 1)
        Return Left(S, i) & (CDec(D) + 1).ToString(New String("0"c, Len(D)))
    End Function

    ''' <summary>
    ''' A scale label (its first BarCode2 digits equal to BarCode1) gives the item's barcode (BarCode4
    ''' digits from BarCode3) and sets Is_Scale with the weight or price (BarCode6 digits from
    ''' BarCode5, BarCode7 of them decimals) in BarCode_Kg or BarCode_Price, by the scale type.
    ''' Any other code comes back as it is.
    ''' </summary>
    Public Function Check_Scale_BarCode(ByVal Code As String) As String
        Is_Scale = False
        If Users_ACC_T_BarCode2 <= 0 Or Len(Code) < Users_ACC_T_BarCode5 + Users_ACC_T_BarCode6 - 1 Or Not IsNumeric(Left(Code, Users_ACC_T_BarCode2)) Then Return Code
        If Val(Left(Code, Users_ACC_T_BarCode2)) <> Users_ACC_T_BarCode1 Then Return Code
        Dim Value As Double = Val(Mid(Code, Users_ACC_T_BarCode5, Users_ACC_T_BarCode6)) / 10 ^ Users_ACC_T_BarCode7
        Is_Scale = True
        BarCode_Kg = If(Users_ACC_T_Scale_Type = 0, Trim(Str(Value)), "0")
        BarCode_Price = If(Users_ACC_T_Scale_Type = 0, "0", Trim(Str(Value)))
        Return Mid(Code, Users_ACC_T_BarCode3, Users_ACC_T_BarCode4)
    End Function

    ''' <summary>Stand-in for the cash drawer device: there is none here, so nothing is sent.</summary>
    Public Sub OpenCashdrawer()
    End Sub

End Module
