' Writes one stock item's running quantities, purchase prices and sale prices back to two tables:
' first Stock_A by item code, then Stock_B by code, stock, measure, color and, when Exporter is
' False, pay. Values come from module-level variables shared with the rest of the module. Stock_B
' also takes PurF11, PurF21 and Sale01 to Sale16 from the first row of the Stock_A table in DS, so
' that table must be loaded before the call. For each table, Data_UpDate is passed the table name,
' an assignment list and a Where clause.
Imports System.Data.SqlClient

Partial Module Module4
    ''' <summary>
    ''' BCode selects rows in both tables. Stock, Mensure and SColor narrow only Stock_B, and BPay
    ''' is used only when Exporter is False.
    ''' </summary>
    Private Sub UpDate_Stock_A_B(ByVal BCode As String, ByVal BPay As String, ByVal Stock As String, ByVal Mensure As String, ByVal SColor As String)

        ' Any runtime error stops the routine and is passed to the caller, so Stock_B is not
        ' written after a failed step.
        On Error GoTo 0
        Dim SSQL As String
        Dim SExporter As String
        ' Values are joined in without quotes, so each variable's string form must be a numeric
        ' literal the database accepts. The Pur, PurF, LSale, OSale, WSale and ASale fields are
        ' shared with the Stock_B list below, and only the Stock_A_ fields differ.
        SSQL = "[SolRet] = " & Stock_A_SolRet & ", " & _
               "[FNum1] = " & Stock_A_FNum1 & ", [FNum2] = " & Stock_A_FNum2 & ", " & _
               "[NumIn1] = " & Stock_A_NumIn1 & ", [NumIn2] = " & Stock_A_NumIn2 & ", " & _
               "[NumOut1] = " & Stock_A_NumOut1 & ", [NumOut2] = " & Stock_A_NumOut2 & ", " & _
               "[NumNow1] = " & Stock_A_NumNow1 & ", [NumNow2] = " & Stock_A_NumNow2 & ", " & _
               "[UFNum1] = " & Stock_A_UFNum1 & ", [UFNum2] = " & Stock_A_UFNum2 & ", " & _
               "[UNumIn1] = " & Stock_A_UNumIn1 & ", [UNumIn2] = " & Stock_A_UNumIn2 & ", " & _
               "[UNumOut1] = " & Stock_A_UNumOut1 & ", [UNumOut2] = " & Stock_A_UNumOut2 & ", " & _
               "[UNumNow1] = " & Stock_A_UNumNow1 & ", [UNumNow2] = " & Stock_A_UNumNow2 & ", " & _
               "[Pur01] = " & Pur01 & ", [Pur02] = " & Pur02 & ", " & _
               "[Pur03] = " & Pur03 & ", [Pur04] = " & Pur04 & ", " & _
               "[Pur05] = " & Pur05 & ", [Pur06] = " & Pur06 & ", " & _
               "[Pur11] = " & Pur11 & ", [Pur12] = " & Pur12 & ", " & _
               "[Pur13] = " & Pur13 & ", [Pur14] = " & Pur14 & ", " & _
               "[Pur15] = " & Pur15 & ", [Pur16] = " & Pur16 & ", " & _
               "[PurF12] = " & PurF12 & ", [PurF22] = " & PurF22 & ", " & _
               "[LSale1] = " & LSale1 & ", [OSale1] = " & OSale1 & ", " & _
               "[WSale1] = " & WSale1 & ", [ASale1] = " & ASale1 & ", " & _
               "[LSale2] = " & LSale2 & ", [OSale2] = " & OSale2 & ", " & _
               "[WSale2] = " & WSale2 & ", [ASale2] = " & ASale2 & ", " & _
               "[Rased1] = " & Stock_A_Rased1 & ", [Rased2] = " & Stock_A_Rased2
        ' Doubling single quotes keeps the literal closed, so a code of A'1 is sent as 'A''1'.
        Data_UpDate("Stock_A", SSQL, " Where [Code] = '" & Replace(BCode, "'", "''") & "'")
        ' SExporter supplies the quote that closes the Color literal in the Stock_B Where clause.
        ' When Exporter is True, nothing follows it, so every Pay value for that key is updated.
        SExporter = "'"
        If Exporter = False Then
            ' For example, a BPay of Cash gives "' And [Pay] = 'Cash'" after the color value.
            SExporter = "' And [Pay] = '" & Replace(BPay, "'", "''") & "'"
        End If
        ' Rows(0) throws if the DS Stock_A table is empty. Stock_A has already been written at
        ' that point, so the error leaves the two tables out of step.
        SSQL = "[SolRet] = " & Stock_B_SolRet & ", " & _
               "[PurF11] = " & DS.Tables("Stock_A").Rows(0).Item("PurF11").ToString & ", [PurF21] = " & DS.Tables("Stock_A").Rows(0).Item("PurF21").ToString & ", " & _
               "[Sale01] = " & DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString & ", [Sale02] = " & DS.Tables("Stock_A").Rows(0).Item("Sale02").ToString & ", [Sale03] = " & DS.Tables("Stock_A").Rows(0).Item("Sale03").ToString & ", [Sale04] = " & DS.Tables("Stock_A").Rows(0).Item("Sale04").ToString & ", [Sale05] = " & DS.Tables("Stock_A").Rows(0).Item("Sale05").ToString & ", " & _
               "[Sale06] = " & DS.Tables("Stock_A").Rows(0).Item("Sale06").ToString & ", [Sale11] = " & DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString & ", [Sale12] = " & DS.Tables("Stock_A").Rows(0).Item("Sale12").ToString & ", [Sale13] = " & DS.Tables("Stock_A").Rows(0).Item("Sale13").ToString & ", [Sale14] = " & DS.Tables("Stock_A").Rows(0).Item("Sale14").ToString & ", [Sale15] = " & DS.Tables("Stock_A").Rows(0).Item("Sale15").ToString & ", " & _
               "[Sale16] = " & DS.Tables("Stock_A").Rows(0).Item("Sale16").ToString & ", " & _
               "[FNum1] = " & Stock_B_FNum1 & ", [FNum2] = " & Stock_B_FNum2 & ", " & _
               "[NumIn1] = " & Stock_B_NumIn1 & ", [NumIn2] = " & Stock_B_NumIn2 & ", " & _
               "[NumOut1] = " & Stock_B_NumOut1 & ", [NumOut2] = " & Stock_B_NumOut2 & ", " & _
               "[NumNow1] = " & Stock_B_NumNow1 & ", [NumNow2] = " & Stock_B_NumNow2 & ", " & _
               "[UFNum1] = " & Stock_B_UFNum1 & ", [UFNum2] = " & Stock_B_UFNum2 & ", " & _
               "[UNumIn1] = " & Stock_B_UNumIn1 & ", [UNumIn2] = " & Stock_B_UNumIn2 & ", " & _
               "[UNumOut1] = " & Stock_B_UNumOut1 & ", [UNumOut2] = " & Stock_B_UNumOut2 & ", " & _
               "[UNumNow1] = " & Stock_B_UNumNow1 & ", [UNumNow2] = " & Stock_B_UNumNow2 & ", " & _
               "[Pur01] = " & Pur01 & ", [Pur02] = " & Pur02 & ", " & _
               "[Pur03] = " & Pur03 & ", [Pur04] = " & Pur04 & ", " & _
               "[Pur05] = " & Pur05 & ", [Pur06] = " & Pur06 & ", " & _
               "[Pur11] = " & Pur11 & ", [Pur12] = " & Pur12 & ", " & _
               "[Pur13] = " & Pur13 & ", [Pur14] = " & Pur14 & ", " & _
               "[Pur15] = " & Pur15 & ", [Pur16] = " & Pur16 & ", " & _
               "[PurF12] = " & PurF12 & ", [PurF22] = " & PurF22 & ", " & _
               "[LSale1] = " & LSale1 & ", [OSale1] = " & OSale1 & ", " & _
               "[WSale1] = " & WSale1 & ", [ASale1] = " & ASale1 & ", " & _
               "[LSale2] = " & LSale2 & ", [OSale2] = " & OSale2 & ", " & _
               "[WSale2] = " & WSale2 & ", [ASale2] = " & ASale2 & ", " & _
               "[Rased1] = " & Stock_B_Rased1 & ", [Rased2] = " & Stock_B_Rased2
        ' Stock_B rows need all four escaped keys to match. SExporter is added last because it
        ' ends the Color string that is opened just before it.
        Data_UpDate("Stock_B", SSQL, " Where [Code] = '" & Replace(BCode, "'", "''") & "' And [Stock] = '" & Replace(Stock, "'", "''") & "' And [Mensure] = '" & Replace(Mensure, "'", "''") & "' And [Color] = '" & Replace(SColor, "'", "''") & SExporter)

    End Sub
 
End Module
