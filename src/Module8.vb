' Writes recalculated stock figures for one item back to two tables. It first updates the Stock_A
' row matched by Code alone. It then updates the Stock_B row matched by Code, Stock, Mensure and
' Color, plus Pay unless Exporter is True. Most values come from module-level variables filled
' elsewhere, but Stock_B also copies purchase and sale columns from the first row of the Stock_A
' table held in the shared DataSet. Each statement is passed to Data_UpDate as table name, column
' assignment list and where clause.
Imports MySql.Data.MySqlClient
Imports CrystalDecisions.CrystalReports.Engine
Partial Module Module8
    ''' <summary>
    ''' DS is bound when the module is initialised, so it refers to whichever DataSet object
    ''' Stock_DS held then, and its Stock_A table must already hold the item's row before
    ''' UpDate_Stock_A_B runs.
    ''' </summary>
    Dim DS As DataSet = Stock_DS

    Private Sub UpDate_Stock_A_B(ByVal BCode As String, ByVal BPay As String, ByVal Stock As String, ByVal Mensure As String, ByVal SColor As String)
        ' Any runtime error stops the routine and is passed to the caller, so Stock_B is not
        ' written after a failed step.
        On Error GoTo 0

        Dim UpDate_Data As String = "Stock_A"
        ' Each value is inserted as its text form without quotes. Both tables share the Pur,
        ' PurF12/PurF22 and LSale/OSale/WSale/ASale variables, but each takes its own SolRet,
        ' count and Rased values.
        Dim UpDate_SubWhere As String = "[SolRet] = " & Stock_A_SolRet & ", [FNum1] = " & Stock_A_FNum1 & ", " & _
        "[FNum2] = " & Stock_A_FNum2 & ", [NumIn1] = " & Stock_A_NumIn1 & ", " & _
        "[NumIn2] = " & Stock_A_NumIn2 & ", [NumOut1] = " & Stock_A_NumOut1 & ", " & _
        "[NumOut2] = " & Stock_A_NumOut2 & ", [NumNow1] = " & Stock_A_NumNow1 & ", " & _
        "[NumNow2] = " & Stock_A_NumNow2 & ", [UFNum1] = " & Stock_A_UFNum1 & ", " & _
        "[UFNum2] = " & Stock_A_UFNum2 & ", [UNumIn1] = " & Stock_A_UNumIn1 & ", " & _
        "[UNumIn2] = " & Stock_A_UNumIn2 & ", [UNumOut1] = " & Stock_A_UNumOut1 & ", " & _
        "[UNumOut2] = " & Stock_A_UNumOut2 & ", [UNumNow1] = " & Stock_A_UNumNow1 & ", " & _
        "[UNumNow2] = " & Stock_A_UNumNow2 & ", [Pur01] = " & Pur01 & "" & _
        ", [Pur02] = " & Pur02 & ", [Pur03] = " & Pur03 & ", [Pur04] = " & Pur04 & ", " & _
        "[Pur05] = " & Pur05 & ", [Pur06] = " & Pur06 & "" & _
        ", [Pur11] = " & Pur11 & ", [Pur12] = " & Pur12 & ", [Pur13] = " & Pur13 & ", " & _
        "[Pur14] = " & Pur14 & ", [Pur15] = " & Pur15 & ", [Pur16] = " & Pur16 & "" & _
        ", [PurF12] = " & PurF12 & ", [PurF22] = " & PurF22 & "" & _
        ", [LSale1] = " & LSale1 & ", [OSale1] = " & OSale1 & ", [WSale1] = " & WSale1 & ", " & _
        "[ASale1] = " & ASale1 & ", [LSale2] = " & LSale2 & ", [OSale2] = " & OSale2 & ", " & _
        "[WSale2] = " & WSale2 & ", [ASale2] = " & ASale2 & "" & _
        ", [Rased1] = " & Stock_A_Rased1 & ", [Rased2] = " & Stock_A_Rased2
        ' Single quotes in the code are doubled so the value stays inside its literal, so O'K
        ' becomes 'O''K'.
        Dim UpDate_Where As String = " Where [Code] = '" & Replace(BCode, "'", "''") & "'"
        Call Data_UpDate(UpDate_Data, UpDate_SubWhere, UpDate_Where)

        ' P closes the quoted Color value at the end of the Stock_B where clause. With Exporter
        ' True it is just the closing quote, so Pay is not matched.
        Dim P As String = "'"
        If Exporter = False Then
            ' With Exporter False it closes Color and opens a Pay test whose own closing quote
            ' ends the string. For Color Red and BPay Cash the clause ends "[Color] = 'Red' And
            ' [Pay] = 'Cash'".
            P = "' And [Pay] = '" & Replace(BPay, "'", "''") & "'"
        End If

        UpDate_Data = "Stock_B"
        ' PurF11, PurF21 and Sale01 to Sale16 come from row 0 of the cached Stock_A table, not
        ' from variables. If that table has no rows, Rows(0) throws, and Stock_A has already been
        ' written while Stock_B is left unchanged.
        UpDate_SubWhere = "[SolRet] = " & Stock_B_SolRet & "" & _
        ", [PurF11] = " & DS.Tables("Stock_A").Rows(0)("PurF11").ToString & "" & _
        ", [PurF21] = " & DS.Tables("Stock_A").Rows(0)("PurF21").ToString & "" & _
        ", [Sale01] = " & DS.Tables("Stock_A").Rows(0)("Sale01").ToString & "" & _
        ", [Sale02] = " & DS.Tables("Stock_A").Rows(0)("Sale02").ToString & "" & _
        ", [Sale03] = " & DS.Tables("Stock_A").Rows(0)("Sale03").ToString & "" & _
        ", [Sale04] = " & DS.Tables("Stock_A").Rows(0)("Sale04").ToString & "" & _
        ", [Sale05] = " & DS.Tables("Stock_A").Rows(0)("Sale05").ToString & "" & _
        ", [Sale06] = " & DS.Tables("Stock_A").Rows(0)("Sale06").ToString & "" & _
        ", [Sale11] = " & DS.Tables("Stock_A").Rows(0)("Sale11").ToString & "" & _
        ", [Sale12] = " & DS.Tables("Stock_A").Rows(0)("Sale12").ToString & "" & _
        ", [Sale13] = " & DS.Tables("Stock_A").Rows(0)("Sale13").ToString & "" & _
        ", [Sale14] = " & DS.Tables("Stock_A").Rows(0)("Sale14").ToString & "" & _
        ", [Sale15] = " & DS.Tables("Stock_A").Rows(0)("Sale15").ToString & "" & _
        ", [Sale16] = " & DS.Tables("Stock_A").Rows(0)("Sale16").ToString & "" & _
        ", [FNum1] = " & Stock_B_FNum1 & ", " & _
        "[FNum2] = " & Stock_B_FNum2 & ", [NumIn1] = " & Stock_B_NumIn1 & ", " & _
        "[NumIn2] = " & Stock_B_NumIn2 & ", [NumOut1] = " & Stock_B_NumOut1 & ", " & _
        "[NumOut2] = " & Stock_B_NumOut2 & ", [NumNow1] = " & Stock_B_NumNow1 & ", " & _
        "[NumNow2] = " & Stock_B_NumNow2 & ", [UFNum1] = " & Stock_B_UFNum1 & ", " & _
        "[UFNum2] = " & Stock_B_UFNum2 & ", [UNumIn1] = " & Stock_B_UNumIn1 & ", " & _
        "[UNumIn2] = " & Stock_B_UNumIn2 & ", [UNumOut1] = " & Stock_B_UNumOut1 & ", " & _
        "[UNumOut2] = " & Stock_B_UNumOut2 & ", [UNumNow1] = " & Stock_B_UNumNow1 & ", " & _
        "[UNumNow2] = " & Stock_B_UNumNow2 & ", [Pur01] = " & Pur01 & "" & _
        ", [Pur02] = " & Pur02 & ", [Pur03] = " & Pur03 & ", [Pur04] = " & Pur04 & ", " & _
        "[Pur05] = " & Pur05 & ", [Pur06] = " & Pur06 & "" & _
        ", [Pur11] = " & Pur11 & ", [Pur12] = " & Pur12 & ", [Pur13] = " & Pur13 & ", " & _
        "[Pur14] = " & Pur14 & ", [Pur15] = " & Pur15 & ", [Pur16] = " & Pur16 & "" & _
        ", [PurF12] = " & PurF12 & ", [PurF22] = " & PurF22 & "" & _
        ", [LSale1] = " & LSale1 & ", [OSale1] = " & OSale1 & ", [WSale1] = " & WSale1 & ", " & _
        "[ASale1] = " & ASale1 & ", [LSale2] = " & LSale2 & ", [OSale2] = " & OSale2 & ", " & _
        "[WSale2] = " & WSale2 & ", [ASale2] = " & ASale2 & "" & _
        ", [Rased1] = " & Stock_B_Rased1 & ", [Rased2] = " & Stock_B_Rased2
        ' Stock_B is narrowed by Stock, Mensure and Color as well as Code, each escaped the same
        ' way as the code.
        UpDate_Where = " Where [Code] = '" & Replace(BCode, "'", "''") & "' And [Stock] = '" & Replace(Stock, "'", "''") & "' " & _
        "And [Mensure] = '" & Replace(Mensure, "'", "''") & "' And [Color] = '" & Replace(SColor, "'", "''") & P
        ' Runs only after the Stock_A update returns, so on success both rows carry the same
        ' purchase and sale-price values for this code.
        Call Data_UpDate(UpDate_Data, UpDate_SubWhere, UpDate_Where)

    End Sub

End Module
