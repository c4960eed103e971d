Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient

''' <summary>
''' Shared members of the payment forms (menu Q) and services (menu Z): amounts in words and a
''' read that takes its values as parameters.
''' </summary>
Partial Public Module MdlConnection

    ''' <summary>
    ''' Fills table TableName of DSet with the rows of SQL, Values bound in order to its marks @P0,
    ''' @P1 ... (the rows it held are replaced).
    ''' </summary>
    Public Sub Read_To_DataSet_P(ByVal SQL As String, ByVal TableName As String, ByRef DSet As DataSet, ByVal ParamArray Values() As Object)
        If DSet.Tables.Contains(TableName) Then DSet.Tables(TableName).Clear()
        Close_Net()
        Dim Adapter As Common.DbDataAdapter, C As IDbCommand
        If DatabaseType = DBType.SqlServer Then
            C = New SqlCommand(SQL, GSQLConnection) : Adapter = New SqlDataAdapter(C)
        ElseIf DatabaseType = DBType.Access Then
            C = New OleDbCommand(SQL, AccessConnection) : Adapter = New OleDbDataAdapter With {.SelectCommand = C}
        Else
            C = New MySqlCommand(Replace_MySql(SQL), MySQLConnection) : Adapter = New MySqlDataAdapter(C)
        End If
        For i As Integer = 0 To Values.Length - 1
            Dim P As IDbDataParameter = C.CreateParameter
            P.ParameterName = "@P" & i : P.Value = Values(i)
            C.Parameters.Add(P)
        Next
        Adapter.Fill(DSet, TableName)
    End Sub

    ''' <summary>
    ''' A whole amount in Arabic words, e.g. 1250 gives "ألف و مائتان و خمسون". Male True counts a
    ''' masculine noun (دينار), False a feminine one (ليرة) for one and two. The amount is rounded,
    ''' as a fraction counted in parts comes as 0.57 × 100 = 56.99...
    ''' </summary>
    Public Function NumberToArWord(ByVal Number As Double, ByVal Male As Boolean) As String
        Dim N As Long = Math.Round(Math.Abs(Number))
        If N = 0 Then Return "صفر"
        Dim Names(,) As String = {{"مليار", "ملياران", "مليارات"}, {"مليون", "مليونان", "ملايين"}, {"ألف", "ألفان", "آلاف"}}
        Dim Scale() As Long = {1000000000, 1000000, 1000}
        Dim S As String = ""
        For K As Integer = 0 To 2
            Dim G As Long = N \ Scale(K)
            N = N Mod Scale(K)
            If G = 0 Then Continue For
            Dim W As String
            If G = 1 Then
                W = Names(K, 0)
            ElseIf G = 2 Then
                W = Names(K, 1)
            ElseIf G <= 10 Then
                W = Ar_Hundreds(G, True) & " " & Names(K, 2)
            Else
                W = Ar_Hundreds(G, True) & " " & Names(K, 0)
            End If
            S &= If(S = "", "", " و ") & W
        Next
        If N > 0 Then S &= If(S = "", "", " و ") & Ar_Hundreds(N, Male)
        Return S
    End Function

    ''' <summary>Arabic words of 1 to 999.</summary>
    Private Function Ar_Hundreds(ByVal N As Long, ByVal Male As Boolean) As String
        Dim Ones() As String = {"", "واحد", "اثنان", "ثلاثة", "أربعة", "خمسة", "ستة", "سبعة", "ثمانية", "تسعة", "عشرة", "أحد عشر", "اثنا عشر", "ثلاثة عشر", "أربعة عشر", "خمسة عشر", "ستة عشر", "سبعة عشر", "ثمانية عشر", "تسعة عشر"}
        Dim Tens() As String = {"", "", "عشرون", "ثلاثون", "أربعون", "خمسون", "ستون", "سبعون", "ثمانون", "تسعون"}
        Dim Hundreds() As String = {"", "مائة", "مائتان", "ثلاثمائة", "أربعمائة", "خمسمائة", "ستمائة", "سبعمائة", "ثمانمائة", "تسعمائة"}
        If Not Male Then Ones(1) = "واحدة" : Ones(2) = "اثنتان"
        Dim S As String = Hundreds(N \ 100)
        Dim R As Long = N Mod 100
        Dim W As String = ""
        If R < 20 Then
            W = Ones(R)
        ElseIf R Mod 10 = 0 Then
            W = Tens(R \ 10)
        Else
            W = Ones(R Mod 10) & " و " & Tens(R \ 10)
        End If
        If W <> "" Then S &= If(S = "", "", " و ") & W
        Return S
    End Function

    ''' <summary>
    ''' A whole amount in English words, e.g. 1250 gives "One Thousand Two Hundred Fifty" with Title
    ''' True (each word capitalised) or "one thousand two hundred fifty" with False. Rounded as in
    ''' NumberToArWord.
    ''' </summary>
    Public Function NumberToEnWord(ByVal Number As Double, ByVal Title As Boolean) As String
        Dim N As Long = Math.Round(Math.Abs(Number))
        Dim Ones() As String = {"zero", "one", "two", "three", "four", "five", "six", "seven", "eight", "nine", "ten", "eleven", "twelve", "thirteen", "fourteen", "fifteen", "sixteen", "seventeen", "eighteen", "nineteen"}
        Dim Tens() As String = {"", "", "twenty", "thirty", "forty", "fifty", "sixty", "seventy", "eighty", "ninety"}
        Dim Names() As String = {"billion", "million", "thousand", ""}
        Dim Scale() As Long = {1000000000, 1000000, 1000, 1}
        Dim S As String = If(N = 0, Ones(0), "")
        For K As Integer = 0 To 3
            Dim G As Long = N \ Scale(K)
            N = N Mod Scale(K)
            If G = 0 Then Continue For
            Dim W As String = If(G >= 100, Ones(G \ 100) & " hundred", "")
            G = G Mod 100
            If G > 0 Then W &= If(W = "", "", " ") & If(G < 20, Ones(G), Tens(G \ 10) & If(G Mod 10 = 0, "", "-" & Ones(G Mod 10)))
            S &= If(S = "", "", " ") & W & If(Names(K) = "", "", " " & Names(K))
        Next
        If Title Then S = StrConv(S, VbStrConv.ProperCase)
        Return S
    End Function

End Module
