Partial Public Module MdlConnection

    ''' <summary>
    ''' The select expression of a computed column of report grid TableNumber (List table; the
    ''' English grids are the Arabic ones plus 100), the same that FrmFilterA/E filter on; "" for a
    ''' stored column. Users_Check(33) multiplies amounts by SolM instead of dividing; Access takes
    ''' IIf where the others take CASE.
    ''' </summary>
    Public Function Report_Field(ByVal TableNumber As Integer, ByVal Field As String) As String
        Dim M As String = IIf(Users_Check(33), " * [SolM]", " / [SolM]")
        Dim Ret As String = SIf("[NoInv] = 'مر.مبيعات' Or [NoInv] = 'مر.إخراج'", "-1", "1")
        Dim F0 As String = "[NoInv] = 'أول المدة'", F1 As String = "[NoInv] <> 'أول المدة' And "
        Select Case TableNumber Mod 100
            Case 15, 36
                If Field = "Maden" Then Return "Sum([SolNet] * " & Ret & M & ")"
                If Field = "Daen" Then Return "Sum([SolPay] * " & Ret & M & ")"
                If Field = "SSolRet" Then Return "Sum([SolRet]" & M & ")"
            Case 35
                If Field = "SQty" Then Return "Sum([QtyOut] - [QtyIn])"
                If Field = "Maden" Then Return "Sum([GG_Total]" & M & ")"
                If Field = "SSolRet" Then Return "Sum([G_SolRet]" & M & ")"
            Case 27, 28
                If Field = "SQtyIn" Then Return "Sum([QtyIn])"
                If Field = "SQtyOut" Then Return "Sum([QtyOut])"
                If Field = "STVAT" Then Return "Sum([TVAT])"
                If Field = "SGG_Total" Then Return "Sum([GG_Total])"
                If Field = "SG_SolRet" Then Return "Sum([G_SolRet])"
            Case 32, 33, 34, 40
                Select Case Field
                    Case "QtyNow" : Return "Sum([QtyIn] - [QtyOut])"
                    Case "SG_SolRet" : Return "Sum([G_SolRet]" & M & ")"
                    Case "Fqty" : Return "Sum(" & SIf(F0, "[QtyIn]", "0") & ")"
                    Case "SQtyIn" : Return "Sum(" & SIf(F1 & "[QtyOut] = 0", "[QtyIn]", "0") & ")"
                    Case "SQtyOut" : Return "Sum(" & SIf(F1 & "[QtyIn] = 0", "[QtyOut]", "0") & ")"
                    Case "SFQty" : Return "Sum(" & SIf(F0, "[GG_Total]" & M, "0") & ")"
                    Case "SumIn1" : Return "Sum(" & SIf(F1 & "[QtyOut] = 0", "[GG_Total]" & M, "0") & ")"
                    Case "SumIn2" : Return "Sum(" & SIf(F1 & "[CodeInv] <> 7 And [QtyIn] = 0", "([GG_Total]" & M & ") - ([G_SolRet]" & M & ")", "0") & ")"
                    Case "SumIn3" : Return "Sum(" & SIf(F0, "[GG_Total]" & M, "0") & " + " & SIf(F1 & "[CodeInv] <> 7 And [QtyOut] = 0", "[GG_Total]" & M, "0") & " - " & SIf(F1 & "[CodeInv] <> 7 And [QtyIn] = 0", "([GG_Total]" & M & ") - ([G_SolRet]" & M & ")", "0") & ")"
                    Case "SumOut" : Return "Sum(" & SIf(F1 & "[CodeInv] <> 7 And [QtyIn] = 0", "[GG_Total]" & M, "0") & ")"
                    Case "Cnumber" : Return "Count([Number])"
                End Select
            Case 38
                If Field = "Balance" Then Return "([SolNet] - [SolPay])"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' A column of the select list of grid TableNumber: its expression AS its name, a name with its
    ''' table (ACC_K.FDate, grid 4) as it stands, else [name].
    ''' </summary>
    Public Function Report_Column(ByVal TableNumber As Integer, ByVal Field As String) As String
        Dim X As String = Report_Field(TableNumber, Field)
        If X <> "" Then Return X & " AS [" & Field & "]"
        Return IIf(InStr(Field, ".") > 0, Field, "[" & Field & "]")
    End Function

    Private Function SIf(ByVal Cond As String, ByVal A As String, ByVal B As String) As String
        If DatabaseType = DBType.Access Then Return "IIf(" & Cond & ", " & A & ", " & B & ")"
        Return "(CASE WHEN " & Cond & " THEN " & A & " ELSE " & B & " END)"
    End Function

End Module
