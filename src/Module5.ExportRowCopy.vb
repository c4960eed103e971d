' Copies one row of an in-memory DataSet table, chosen by table name and row index, into a new
' record of a shared recordset, matching columns by name and storing every value as text. Rows
' from ACC_E and Stock_G go to TDataRc1, and rows from Stock_D go to TDataRc2. DS must already
' hold the source tables, and both recordsets must be open for adding before either method is
' called. Each method opens a record with AddNew and fills its fields while errors are ignored, so
' one bad column doesn't stop the rest. It then saves with Update once error trapping is back on.
Partial Module Module5
    Private Sub Add_To_Temp1(ByVal X As Integer, ByVal S As String)
        ' Errors are ignored from here up to the restore below. A missing column in the source row
        ' or the target record skips only that assignment. An out-of-range X or a missing table
        ' works the same way, leaving the affected fields unset.
        On Error Resume Next
        ' There is no guard before this call, unlike Add_To_Temp2. A table name other than the two
        ' cases still adds a record here, and that record is saved below with no fields set.
        TDataRc1.AddNew()
        Select Case S
            Case "ACC_E"
                ' ToString turns every value into text, so DBNull arrives as an empty string and
                ' dates and numbers take their culture-formatted string form. The target fields
                ' must accept those strings.
                TDataRc1.Fields("Number").Value = DS.Tables(S).Rows(X)("Number").ToString
                TDataRc1.Fields("Num").Value = DS.Tables(S).Rows(X)("Num").ToString
                TDataRc1.Fields("Money").Value = DS.Tables(S).Rows(X)("Money").ToString
                TDataRc1.Fields("RMoney").Value = DS.Tables(S).Rows(X)("RMoney").ToString
                TDataRc1.Fields("SolM").Value = DS.Tables(S).Rows(X)("SolM").ToString
                TDataRc1.Fields("NumCode").Value = DS.Tables(S).Rows(X)("NumCode").ToString
                TDataRc1.Fields("Code").Value = DS.Tables(S).Rows(X)("Code").ToString
                TDataRc1.Fields("Name").Value = DS.Tables(S).Rows(X)("Name").ToString
                TDataRc1.Fields("Maden").Value = DS.Tables(S).Rows(X)("Maden").ToString
                TDataRc1.Fields("Daen").Value = DS.Tables(S).Rows(X)("Daen").ToString
                TDataRc1.Fields("Note").Value = DS.Tables(S).Rows(X)("Note").ToString
                TDataRc1.Fields("Abeer").Value = DS.Tables(S).Rows(X)("Abeer").ToString
                TDataRc1.Fields("SNumInv").Value = DS.Tables(S).Rows(X)("SNumInv").ToString
                TDataRc1.Fields("NumInv").Value = DS.Tables(S).Rows(X)("NumInv").ToString
                TDataRc1.Fields("SNumDoc").Value = DS.Tables(S).Rows(X)("SNumDoc").ToString
                TDataRc1.Fields("NumDoc").Value = DS.Tables(S).Rows(X)("NumDoc").ToString
                TDataRc1.Fields("Type").Value = DS.Tables(S).Rows(X)("Type").ToString
                TDataRc1.Fields("NCustomer").Value = DS.Tables(S).Rows(X)("NCustomer").ToString
                TDataRc1.Fields("CCode").Value = DS.Tables(S).Rows(X)("CCode").ToString
                TDataRc1.Fields("Customer").Value = DS.Tables(S).Rows(X)("Customer").ToString
                TDataRc1.Fields("Date").Value = DS.Tables(S).Rows(X)("Date").ToString
            ' This branch copies 24 same-named columns, against 21 for ACC_E. The two tables share
            ' Number, Num, NumCode, Code, Name, Note and Type, but the values go to the same
            ' TDataRc1, so its record has to carry the fields of both layouts.
            Case "Stock_G"
                TDataRc1.Fields("Number").Value = DS.Tables(S).Rows(X)("Number").ToString
                TDataRc1.Fields("Num").Value = DS.Tables(S).Rows(X)("Num").ToString
                TDataRc1.Fields("Stock").Value = DS.Tables(S).Rows(X)("Stock").ToString
                TDataRc1.Fields("SGroup").Value = DS.Tables(S).Rows(X)("SGroup").ToString
                TDataRc1.Fields("NumCode").Value = DS.Tables(S).Rows(X)("NumCode").ToString
                TDataRc1.Fields("Code").Value = DS.Tables(S).Rows(X)("Code").ToString
                TDataRc1.Fields("Name").Value = DS.Tables(S).Rows(X)("Name").ToString
                TDataRc1.Fields("Serial").Value = DS.Tables(S).Rows(X)("Serial").ToString
                TDataRc1.Fields("BarCode").Value = DS.Tables(S).Rows(X)("BarCode").ToString
                TDataRc1.Fields("Note").Value = DS.Tables(S).Rows(X)("Note").ToString
                TDataRc1.Fields("Mensure").Value = DS.Tables(S).Rows(X)("Mensure").ToString
                TDataRc1.Fields("Color").Value = DS.Tables(S).Rows(X)("Color").ToString
                TDataRc1.Fields("Date1").Value = DS.Tables(S).Rows(X)("Date1").ToString
                TDataRc1.Fields("Date2").Value = DS.Tables(S).Rows(X)("Date2").ToString
                TDataRc1.Fields("Type").Value = DS.Tables(S).Rows(X)("Type").ToString
                TDataRc1.Fields("TypeE").Value = DS.Tables(S).Rows(X)("TypeE").ToString
                TDataRc1.Fields("Discount").Value = DS.Tables(S).Rows(X)("Discount").ToString
                TDataRc1.Fields("VAT").Value = DS.Tables(S).Rows(X)("VAT").ToString
                TDataRc1.Fields("Qty").Value = DS.Tables(S).Rows(X)("Qty").ToString
                TDataRc1.Fields("UPrice").Value = DS.Tables(S).Rows(X)("UPrice").ToString
                TDataRc1.Fields("Total").Value = DS.Tables(S).Rows(X)("Total").ToString
                TDataRc1.Fields("TVAT").Value = DS.Tables(S).Rows(X)("TVAT").ToString
                TDataRc1.Fields("SolRet").Value = DS.Tables(S).Rows(X)("SolRet").ToString
                TDataRc1.Fields("Gather").Value = DS.Tables(S).Rows(X)("Gather").ToString
        End Select
        ' Runs even after failed assignments, so a partly filled row can be saved. A row that can't
        ' be saved rises to the caller, which stops the copy and says so.
        On Error GoTo 0
        TDataRc1.Update()
    End Sub
    Private Sub Add_To_Temp2(ByVal X As Integer, ByVal S As String)
        On Error Resume Next
        ' OrElse stops at the first true test, so DS.Tables(S) is indexed only after Contains has
        ' confirmed the table exists. Rows are indexed only when X is between 0 and Rows.Count -
        ' 1. For example, with 5 rows, X = 5 exits here, and no empty record is added.
        If S <> "Stock_D" OrElse Not DS.Tables.Contains(S) OrElse X < 0 OrElse X >= DS.Tables(S).Rows.Count Then Exit Sub
        TDataRc2.AddNew()
        Select Case S
            Case "Stock_D"
                ' The guard above already limits S to Stock_D, so this branch always runs. It
                ' copies eight columns by name, each as text.
                TDataRc2.Fields("Number").Value = DS.Tables(S).Rows(X)("Number").ToString
                TDataRc2.Fields("CodeA").Value = DS.Tables(S).Rows(X)("CodeA").ToString
                TDataRc2.Fields("CodeB").Value = DS.Tables(S).Rows(X)("CodeB").ToString
                TDataRc2.Fields("Date").Value = DS.Tables(S).Rows(X)("Date").ToString
                TDataRc2.Fields("UPrice").Value = DS.Tables(S).Rows(X)("UPrice").ToString
                TDataRc2.Fields("Money").Value = DS.Tables(S).Rows(X)("Money").ToString
                TDataRc2.Fields("SolM").Value = DS.Tables(S).Rows(X)("SolM").ToString
                TDataRc2.Fields("Type").Value = DS.Tables(S).Rows(X)("Type").ToString
        End Select
        ' Runs even when some field assignments above were skipped. A row that can't be saved rises
        ' to the caller, which stops the copy and says so.
        On Error GoTo 0
        TDataRc2.Update()
    End Sub
End Module
