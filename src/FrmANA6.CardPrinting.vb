' Prints a stock item's card and opens its related dialogs from button clicks. The print handler
' fills DS with the item header, its nonzero component lines and its grouped receipt rows. It
' empties the local Report.mdb tables, then copies those rows, the DG1 and DG3 grid contents and
' the user title settings into them. It reads five of those tables back through ReportCon into
' DataReportSet and passes that set to ClassReportA.Print_Crystal. DS and DataReportSet are
' cleared afterwards, so each print starts from empty tables.
Imports System.Data.OleDb
Partial Public Class FrmANA6
    Inherits System.Windows.Forms.Form

    Private Sub CmdBar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBar1.Click
        ' With On Error Resume Next, a failing statement is skipped, so Dispose still runs even if
        ' ShowDialog raises.
        On Error Resume Next
        Dim Frm As New FrmAMA6
        ' The current code, name and record number are stored in the shared variables tCode, tName
        ' and T_NumRec before the dialog opens, so they match the record on screen.
        tCode = SCode.Text
        tName = NameA.Text
        T_NumRec = NumRec
        ' This handler differs from CmdBar2_Click only in this Tag value, 0 here and 1 there.
        Frm.Tag = 0
        Frm.ShowDialog(Me)
        Frm.Dispose()
    End Sub
    Private Sub CmdBar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBar2.Click
        On Error Resume Next
        Dim Frm As New FrmAMA6
        tCode = SCode.Text
        tName = NameA.Text
        T_NumRec = NumRec
        Frm.Tag = 1
        Frm.ShowDialog(Me)
        Frm.Dispose()
    End Sub
    Private Sub CmdXls1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls1.Click
        ' DG2 is assigned before ShowDialog so the export dialog works on this form's grid.
        ExpExcelA.DG = DG2
        ExpExcelA.ShowDialog(Me)
    End Sub
    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        ' Under Resume Next, any failing step below is skipped and the rest still runs, so a
        ' partial card can still be printed.
        On Error Resume Next
        Dim Rs_Temp As New ADODB.Recordset
        ' NumRec is concatenated without quotes, so it is treated as a numeric key.
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumRec, "Stock_A", DS)
        ' Component rows with NumCode 0 are left out of the card.
        Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & NumRec & " And [NumCode] <> 0", "Stock_C", DS)
        ' The two receipt queries differ only in grouping: one adds [Type] to the select and
        ' group-by, the other instead sums SerialIn into SSerial. Both keep only the three NoInv
        ' receipt kinds and sort by Date1.
        If Users_Check(11) Then
            ' Single quotes in SCode are doubled so the code can sit inside the SQL string
            ' literal.
            Read_To_DataSet("SELECT [Stock], [SGroup], [G_Code], [G_Name], [Mensure], [Color], [Date1], [Date2], [Type], Sum([Qty]) AS SQty FROM [Stock_F_G]" &
                            " Where G_Code = '" & SCode.Text.Replace("'", "''") & "' And ([NoInv] = 'مشتريات' OR [NoInv] = 'إدخال' OR [NoInv] = 'إدخال أمانات')" &
                            " Group By [Stock], [SGroup], [G_Code], [G_Name], [Mensure], [Color], [Date1], [Date2], [Type] Order By [Date1]", "Stock_F_G", DS)
        Else
            Read_To_DataSet("SELECT [Stock], [SGroup], [G_Code], [G_Name], [Mensure], [Color], [Date1], [Date2], Sum([SerialIn]) AS SSerial, Sum([Qty]) AS SQty FROM [Stock_F_G]" &
                            " Where G_Code = '" & SCode.Text.Replace("'", "''") & "' And ([NoInv] = 'مشتريات' OR [NoInv] = 'إدخال' OR [NoInv] = 'إدخال أمانات')" &
                            " Group By [Stock], [SGroup], [G_Code], [G_Name], [Mensure], [Color], [Date1], [Date2] Order By [Date1]", "Stock_F_G", DS)
        End If

        ' State 1 is ADO's open state, so an open connection is closed before Open is called again
        ' on it.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
        ' All six report tables are emptied, so the report holds only the card being printed now.
        dbTemp.Execute("Delete * From [Stock_A]")
        dbTemp.Execute("Delete * From [Stock_C]")
        dbTemp.Execute("Delete * From [Stock_G]")
        dbTemp.Execute("Delete * From [CardB1]")
        dbTemp.Execute("Delete * From [CardB2]")
        dbTemp.Execute("Delete * From [Constants]")

        ' The header is built from row 0 only. If DS.Tables("Stock_A") has no row, each read fails
        ' and is skipped, which leaves an added row with only Number set.
        Open_Rec(dbTemp, Rs_Temp, "Select * From [Stock_A]")
        Rs_Temp.AddNew()
        Rs_Temp.Fields("Number").Value = NumRec
        ' ToString turns DBNull into an empty string, so null columns are stored as empty text.
        Rs_Temp.Fields("Code").Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
        Rs_Temp.Fields("NameA").Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
        Rs_Temp.Fields("NoPec").Value = DS.Tables("Stock_A").Rows(0).Item("NoPec").ToString
        Rs_Temp.Fields("SGroup").Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
        Rs_Temp.Fields("Quality").Value = DS.Tables("Stock_A").Rows(0).Item("Quality").ToString
        Rs_Temp.Fields("Mensure").Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
        Rs_Temp.Fields("Color").Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
        Rs_Temp.Fields("Type1").Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
        Rs_Temp.Fields("Type2").Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
        Rs_Temp.Fields("Serial1").Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
        Rs_Temp.Fields("Serial2").Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
        Rs_Temp.Fields("NumType").Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
        Rs_Temp.Fields("DefType").Value = DS.Tables("Stock_A").Rows(0).Item("DefType").ToString
        Rs_Temp.Fields("Money").Value = DS.Tables("Stock_A").Rows(0).Item("Money").ToString
        Rs_Temp.Fields("RMoney").Value = DS.Tables("Stock_A").Rows(0).Item("RMoney").ToString
        Rs_Temp.Fields("Sale01").Value = DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString
        Rs_Temp.Fields("Sale02").Value = DS.Tables("Stock_A").Rows(0).Item("Sale02").ToString
        Rs_Temp.Fields("Sale03").Value = DS.Tables("Stock_A").Rows(0).Item("Sale03").ToString
        Rs_Temp.Fields("Sale04").Value = DS.Tables("Stock_A").Rows(0).Item("Sale04").ToString
        Rs_Temp.Fields("Sale05").Value = DS.Tables("Stock_A").Rows(0).Item("Sale05").ToString
        Rs_Temp.Fields("Sale06").Value = DS.Tables("Stock_A").Rows(0).Item("Sale06").ToString
        Rs_Temp.Fields("Sale11").Value = DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString
        Rs_Temp.Fields("Sale12").Value = DS.Tables("Stock_A").Rows(0).Item("Sale12").ToString
        Rs_Temp.Fields("Sale13").Value = DS.Tables("Stock_A").Rows(0).Item("Sale13").ToString
        Rs_Temp.Fields("Sale14").Value = DS.Tables("Stock_A").Rows(0).Item("Sale14").ToString
        Rs_Temp.Fields("Sale15").Value = DS.Tables("Stock_A").Rows(0).Item("Sale15").ToString
        Rs_Temp.Fields("Sale16").Value = DS.Tables("Stock_A").Rows(0).Item("Sale16").ToString
        Rs_Temp.Update()

        ' Each component line becomes one row tagged with the same Number.
        Open_Rec(dbTemp, Rs_Temp, "Select * From [Stock_C]")
        For I As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
            Rs_Temp.AddNew()
            Rs_Temp.Fields("Number").Value = NumRec
            Rs_Temp.Fields("NumCode").Value = DS.Tables("Stock_C").Rows(I).Item("NumCode").ToString
            Rs_Temp.Fields("Code").Value = DS.Tables("Stock_C").Rows(I).Item("Code").ToString
            Rs_Temp.Fields("Name").Value = DS.Tables("Stock_C").Rows(I).Item("Name").ToString
            Rs_Temp.Fields("Mensure").Value = DS.Tables("Stock_C").Rows(I).Item("Mensure").ToString
            Rs_Temp.Fields("Color").Value = DS.Tables("Stock_C").Rows(I).Item("Color").ToString
            Rs_Temp.Fields("Type").Value = DS.Tables("Stock_C").Rows(I).Item("Type").ToString
            Rs_Temp.Fields("Qty").Value = DS.Tables("Stock_C").Rows(I).Item("Qty").ToString
            Rs_Temp.Fields("TPrice").Value = DS.Tables("Stock_C").Rows(I).Item("TPrice").ToString
            Rs_Temp.Fields("UPrice").Value = DS.Tables("Stock_C").Rows(I).Item("UPrice").ToString
            Rs_Temp.Fields("Total").Value = DS.Tables("Stock_C").Rows(I).Item("Total").ToString
            Rs_Temp.Update()
        Next

        Open_Rec(dbTemp, Rs_Temp, "Select * From [Stock_G]")
        ' Num numbers the rows 1, 2, 3 in the Date1 order of the query. Only one of the two query
        ' shapes has Type and only one has SSerial. Reading the missing column raises an error
        ' that Resume Next skips, so that field is left unset.
        For I As Integer = 0 To DS.Tables("Stock_F_G").Rows.Count - 1
            Rs_Temp.AddNew()
            Rs_Temp.Fields("Num").Value = I + 1
            Rs_Temp.Fields("Number").Value = NumRec
            Rs_Temp.Fields("Stock").Value = DS.Tables("Stock_F_G").Rows(I).Item("Stock").ToString
            Rs_Temp.Fields("SGroup").Value = DS.Tables("Stock_F_G").Rows(I).Item("SGroup").ToString
            Rs_Temp.Fields("Code").Value = DS.Tables("Stock_F_G").Rows(I).Item("G_Code").ToString
            Rs_Temp.Fields("Name").Value = DS.Tables("Stock_F_G").Rows(I).Item("G_Name").ToString
            Rs_Temp.Fields("Mensure").Value = DS.Tables("Stock_F_G").Rows(I).Item("Mensure").ToString
            Rs_Temp.Fields("Color").Value = DS.Tables("Stock_F_G").Rows(I).Item("Color").ToString
            Rs_Temp.Fields("Date1").Value = DS.Tables("Stock_F_G").Rows(I).Item("Date1").ToString
            Rs_Temp.Fields("Date2").Value = DS.Tables("Stock_F_G").Rows(I).Item("Date2").ToString
            Rs_Temp.Fields("Qty").Value = DS.Tables("Stock_F_G").Rows(I).Item("SQty").ToString
            Rs_Temp.Fields("Type").Value = DS.Tables("Stock_F_G").Rows(I).Item("Type").ToString
            Rs_Temp.Fields("Serial").Value = DS.Tables("Stock_F_G").Rows(I).Item("SSerial").ToString
            Rs_Temp.Update()
        Next

        Open_Rec(dbTemp, Rs_Temp, "Select * From [CardB1]")
        ' Each DG1 row becomes one line, numbered from 1, with its stock name taken from column 0.
        For I As Integer = 0 To DG1.RowCount - 1
            Rs_Temp.AddNew()
            Rs_Temp.Fields("Num").Value = I + 1
            Rs_Temp.Fields("Number").Value = NumRec
            Rs_Temp.Fields("Stock").Value = DG1(0, I).Value
            ' When NumType is not 1, the amounts use two units. Column pairs 1/2, 3/4, 5/6 and 7/8
            ' hold the first and second unit amounts for FNum, NumIn, NumOut and NumNow. For
            ' example, 5 and 2 with units box and piece give "5 box و 2 piece". Val reads empty or
            ' non-numeric cells as 0.
            If Val(NumType.Text) <> 1 Then
                Rs_Temp.Fields("FNum").Value = Val(DG1(1, I).Value) & " " & Type1.Text & " و " & Val(DG1(2, I).Value) & " " & Type2.Text
                Rs_Temp.Fields("NumIn").Value = Val(DG1(3, I).Value) & " " & Type1.Text & " و " & Val(DG1(4, I).Value) & " " & Type2.Text
                Rs_Temp.Fields("NumOut").Value = Val(DG1(5, I).Value) & " " & Type1.Text & " و " & Val(DG1(6, I).Value) & " " & Type2.Text
                Rs_Temp.Fields("NumNow").Value = Val(DG1(7, I).Value) & " " & Type1.Text & " و " & Val(DG1(8, I).Value) & " " & Type2.Text
            Else
                ' With a single unit, only the first column of each pair is used.
                Rs_Temp.Fields("FNum").Value = Val(DG1(1, I).Value) & " " & Type1.Text
                Rs_Temp.Fields("NumIn").Value = Val(DG1(3, I).Value) & " " & Type1.Text
                Rs_Temp.Fields("NumOut").Value = Val(DG1(5, I).Value) & " " & Type1.Text
                Rs_Temp.Fields("NumNow").Value = Val(DG1(7, I).Value) & " " & Type1.Text
            End If
            Rs_Temp.Update()
        Next

        Open_Rec(dbTemp, Rs_Temp, "Select * From [CardB2]")
        ' One row is written per DG3 cell, so a grid of 3 rows by 4 columns gives 12 rows. NumX
        ' and NumY are the 1-based row and column positions.
        For I As Integer = 0 To DG3.RowCount - 1
            For J As Integer = 0 To DG3.ColumnCount - 1
                Rs_Temp.AddNew()
                Rs_Temp.Fields("NumX").Value = I + 1
                Rs_Temp.Fields("NumY").Value = J + 1
                Rs_Temp.Fields("Stock").Value = Stock.Text
                Rs_Temp.Fields("Number").Value = NumRec
                ' The size comes from the row header and the colour from the column header. The
                ' DG3 indexer takes the column first, then the row.
                Rs_Temp.Fields("Mensure").Value = DG3.Rows(I).HeaderCell.Value
                Rs_Temp.Fields("Color").Value = DG3.Columns(J).HeaderText
                Rs_Temp.Fields("NumNow").Value = DG3(J, I).Value
                ' The Type caption follows whichever option button is checked. If none is checked,
                ' Type is left unset.
                If Option1.Checked Then
                    Rs_Temp.Fields("Type").Value = "كمية أول المدة"
                ElseIf Option2.Checked Then
                    Rs_Temp.Fields("Type").Value = "الكمية الموردة"
                ElseIf Option3.Checked Then
                    Rs_Temp.Fields("Type").Value = "الكمية المصروفة"
                ElseIf Option4.Checked Then
                    Rs_Temp.Fields("Type").Value = "الكمية المتبقية"
                End If
                Rs_Temp.Update()
            Next
        Next

        ' A single row carries the title lines and the Digits setting for the report.
        Open_Rec(dbTemp, Rs_Temp, "Select * From [Constants]")
        Rs_Temp.AddNew()
        Rs_Temp.Fields("Number").Value = NumRec
        Rs_Temp.Fields("Title1").Value = Users_Title1
        Rs_Temp.Fields("Title2").Value = Users_Title2
        Rs_Temp.Fields("Title3").Value = Users_Title3
        Rs_Temp.Fields("Digits").Value = Users_Digits
        Rs_Temp.Update()

        Rs_Temp.Close()
        dbTemp.Close()
        ' DS is cleared once its rows are copied, so the next print does not see these tables.
        DS.Clear()
        ' The five filled tables are read back into DataReportSet; the Constants table is not
        ' loaded here.
        ReportCon.Open()
        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [Stock_A]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Stock_A")
        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [Stock_C]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Stock_C")
        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [Stock_G]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Stock_G")
        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [CardB1]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "CardB1")
        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [CardB2]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "CardB2")
        ReportCon.Close()
        ClassReportA.Print_Crystal(DataReportSet, 52, False)
        ' Fill adds rows to tables that already exist, so DataReportSet is cleared to keep rows
        ' from one print out of the next.
        DataReportSet.Clear()

    End Sub
End Class
