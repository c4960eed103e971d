' Builds and prints a card report for the stock item numbered NumRec, and opens two related
' dialogs. CmdPrint_Click reads the item, its component rows and its grouped receipt history into
' the shared DataSet DS. It copies them, together with the on-screen grids DG1 and DG3, into
' freshly emptied tables of Report\Report.mdb, then reloads those tables into DataReportSet and
' passes it to ClassReportE.Print_Crystal. The two bar buttons store the current code, name and
' record number in shared variables and then open FrmAME6 modally; they differ only in the Tag
' they set. The Excel button hands grid DG2 to ExpExcelE.
Partial Public Class FrmANE6
    Inherits System.Windows.Forms.Form

    Private Sub CmdBar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBar1.Click
        ' With On Error Resume Next a failing statement is skipped and the next one runs, so the
        ' dialog still opens even if one of the copies below fails.
        On Error Resume Next
        Dim FRM As New FrmAME6
        ' The shared values are written before ShowDialog, which blocks until FrmAME6 closes, so
        ' they hold this form's current item for the whole time the dialog is open.
        tCode = SCode.Text
        tName = NameA.Text
        T_NumRec = NumRec
        ' Tag 0 here and Tag 1 in CmdBar2_Click is the only difference between the two bar
        ' buttons.
        FRM.Tag = 0
        FRM.ShowDialog(Me)
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
        ' explicitly here.
        FRM.Dispose()
    End Sub

    Private Sub CmdBar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBar2.Click
        On Error Resume Next
        Dim FRM As New FrmAME6
        tCode = SCode.Text
        tName = NameA.Text
        T_NumRec = NumRec
        FRM.Tag = 1
        FRM.ShowDialog(Me)
        FRM.Dispose()
    End Sub

    Private Sub CmdXls1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls1.Click
        ' The grid is assigned before ShowDialog so it is already in place while the modal form
        ' runs.
        ExpExcelE.DG = DG2
        ExpExcelE.ShowDialog(Me)
    End Sub

    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        ' Errors anywhere below are skipped line by line. For example, if Stock_A returns no row,
        ' each Rows(0) assignment fails and is skipped, and the record is saved with only Number
        ' set.
        On Error Resume Next
        Dim RecA As New ADODB.Recordset

        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumRec, "Stock_A", DS)
        ' Component rows whose NumCode is 0 are left out of the card.
        Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & NumRec & " And [NumCode] <> 0", "Stock_C", DS)
        ' The two queries differ only in their extra columns. This branch selects and groups by
        ' [Type] but has no SSerial; the other sums SerialIn as SSerial but has no Type.
        If Users_Check(11) = True Then
            ' Rows are restricted to one of three NoInv values and then grouped. For example, two
            ' matching rows with equal stock, group, code, dates and type and Qty 5 and 3 become
            ' one row with SQty 8.
            Read_To_DataSet("SELECT [Stock], [SGroup], [G_Code], [G_Name], [Mensure], [Color]," _
                    & " [Date1], [Date2], [Type], Sum([Qty]) AS SQty" _
                    & " FROM [Stock_F_G] Where G_Code = '" & SCode.Text.Replace("'", "''") & "' And ([NoInv] = 'مشتريات'" _
                    & " OR [NoInv] = 'إدخال' OR [NoInv] = 'إدخال أمانات') Group By" _
                    & " [Stock], [SGroup], [G_Code], [G_Name], [Mensure], [Color], [Date1], [Date2], [Type] Order By [Date1]", "Stock_F_G", DS)
        Else
            Read_To_DataSet("SELECT [Stock], [SGroup], [G_Code], [G_Name], [Mensure], [Color]," _
                    & " [Date1], [Date2], Sum([SerialIn]) AS SSerial, Sum([Qty]) AS SQty" _
                    & " FROM [Stock_F_G] Where G_Code = '" & SCode.Text.Replace("'", "''") & "' And ([NoInv] = 'مشتريات'" _
                    & " OR [NoInv] = 'إدخال' OR [NoInv] = 'إدخال أمانات') Group By" _
                    & " [Stock], [SGroup], [G_Code], [G_Name], [Mensure], [Color], [Date1], [Date2]" _
                    & " Order By [Date1]", "Stock_F_G", DS)
        End If

        ' State 1 is ADO's open state, so a connection left open from an earlier print is closed
        ' before it is reopened.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
        ' All six report tables are emptied first, so the report shows only the item being printed
        ' now.
        dbTemp.Execute("Delete * From [Stock_A]")
        dbTemp.Execute("Delete * From [Stock_C]")
        dbTemp.Execute("Delete * From [Stock_G]")
        dbTemp.Execute("Delete * From [CardB1]")
        dbTemp.Execute("Delete * From [CardB2]")
        dbTemp.Execute("Delete * From [Constants]")

        Open_Rec(dbTemp, RecA, "Select * From [Stock_A]")
        RecA.AddNew()
        RecA.Fields("Number").Value = NumRec
        ' ToString turns a DBNull value into an empty string rather than failing.
        RecA.Fields("Code").Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
        RecA.Fields("NameA").Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
        RecA.Fields("NoPec").Value = DS.Tables("Stock_A").Rows(0).Item("NoPec").ToString
        RecA.Fields("SGroup").Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
        RecA.Fields("Quality").Value = DS.Tables("Stock_A").Rows(0).Item("Quality").ToString
        RecA.Fields("Mensure").Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
        RecA.Fields("Color").Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
        RecA.Fields("Type1").Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
        RecA.Fields("Type2").Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
        RecA.Fields("Serial1").Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
        RecA.Fields("Serial2").Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
        RecA.Fields("NumType").Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
        RecA.Fields("DefType").Value = DS.Tables("Stock_A").Rows(0).Item("DefType").ToString
        RecA.Fields("Money").Value = DS.Tables("Stock_A").Rows(0).Item("Money").ToString
        RecA.Fields("RMoney").Value = DS.Tables("Stock_A").Rows(0).Item("RMoney").ToString
        RecA.Fields("Sale01").Value = DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString
        RecA.Fields("Sale02").Value = DS.Tables("Stock_A").Rows(0).Item("Sale02").ToString
        RecA.Fields("Sale03").Value = DS.Tables("Stock_A").Rows(0).Item("Sale03").ToString
        RecA.Fields("Sale04").Value = DS.Tables("Stock_A").Rows(0).Item("Sale04").ToString
        RecA.Fields("Sale05").Value = DS.Tables("Stock_A").Rows(0).Item("Sale05").ToString
        RecA.Fields("Sale06").Value = DS.Tables("Stock_A").Rows(0).Item("Sale06").ToString
        RecA.Fields("Sale11").Value = DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString
        RecA.Fields("Sale12").Value = DS.Tables("Stock_A").Rows(0).Item("Sale12").ToString
        RecA.Fields("Sale13").Value = DS.Tables("Stock_A").Rows(0).Item("Sale13").ToString
        RecA.Fields("Sale14").Value = DS.Tables("Stock_A").Rows(0).Item("Sale14").ToString
        RecA.Fields("Sale15").Value = DS.Tables("Stock_A").Rows(0).Item("Sale15").ToString
        RecA.Fields("Sale16").Value = DS.Tables("Stock_A").Rows(0).Item("Sale16").ToString
        RecA.Update()

        Open_Rec(dbTemp, RecA, "Select * From [Stock_C]")
        ' One temporary row is written for each component row read at the top of this method.
        For i = 0 To DS.Tables("Stock_C").Rows.Count - 1
            RecA.AddNew()
            RecA.Fields("Number").Value = NumRec
            RecA.Fields("NumCode").Value = DS.Tables("Stock_C").Rows(i).Item("NumCode").ToString
            RecA.Fields("Code").Value = DS.Tables("Stock_C").Rows(i).Item("Code").ToString
            RecA.Fields("Name").Value = DS.Tables("Stock_C").Rows(i).Item("Name").ToString
            RecA.Fields("Mensure").Value = DS.Tables("Stock_C").Rows(i).Item("Mensure").ToString
            RecA.Fields("Color").Value = DS.Tables("Stock_C").Rows(i).Item("Color").ToString
            RecA.Fields("Type").Value = DS.Tables("Stock_C").Rows(i).Item("Type").ToString
            RecA.Fields("Qty").Value = DS.Tables("Stock_C").Rows(i).Item("Qty").ToString
            ' Of all the component fields, only TPrice is passed through To_English before it is
            ' stored.
            RecA.Fields("TPrice").Value = To_English(DS.Tables("Stock_C").Rows(i).Item("TPrice").ToString)
            RecA.Fields("UPrice").Value = DS.Tables("Stock_C").Rows(i).Item("UPrice").ToString
            RecA.Fields("Total").Value = DS.Tables("Stock_C").Rows(i).Item("Total").ToString
            RecA.Update()
        Next

        Open_Rec(dbTemp, RecA, "Select * From [Stock_G]")
        For i = 0 To DS.Tables("Stock_F_G").Rows.Count - 1
            RecA.AddNew()
            ' Num is a 1-based sequence. Because the query sorts by Date1, Num follows date order.
            RecA.Fields("Num").Value = i + 1
            RecA.Fields("Number").Value = NumRec
            RecA.Fields("Stock").Value = DS.Tables("Stock_F_G").Rows(i).Item("Stock").ToString
            RecA.Fields("SGroup").Value = DS.Tables("Stock_F_G").Rows(i).Item("SGroup").ToString
            RecA.Fields("Code").Value = DS.Tables("Stock_F_G").Rows(i).Item("G_Code").ToString
            RecA.Fields("Name").Value = DS.Tables("Stock_F_G").Rows(i).Item("G_Name").ToString
            RecA.Fields("Mensure").Value = DS.Tables("Stock_F_G").Rows(i).Item("Mensure").ToString
            RecA.Fields("Color").Value = DS.Tables("Stock_F_G").Rows(i).Item("Color").ToString
            RecA.Fields("Date1").Value = DS.Tables("Stock_F_G").Rows(i).Item("Date1").ToString
            RecA.Fields("Date2").Value = DS.Tables("Stock_F_G").Rows(i).Item("Date2").ToString
            RecA.Fields("Qty").Value = DS.Tables("Stock_F_G").Rows(i).Item("SQty").ToString
            ' Depending on the branch above, only one of Type and SSerial exists in DS. The
            ' assignment that reads the missing column raises an error, which is skipped, so that
            ' field stays unset.
            RecA.Fields("Type").Value = DS.Tables("Stock_F_G").Rows(i).Item("Type").ToString
            RecA.Fields("Serial").Value = DS.Tables("Stock_F_G").Rows(i).Item("SSerial").ToString
            RecA.Update()
        Next

        Open_Rec(dbTemp, RecA, "Select * From [CardB1]")
        For i = 0 To DG1.RowCount - 1
            RecA.AddNew()
            RecA.Fields("Num").Value = i + 1
            RecA.Fields("Number").Value = NumRec
            RecA.Fields("Stock").Value = DG1.Item(0, i).Value
            ' With NumType 1 only the odd columns are used, and cell 12 gives "12 " followed by
            ' Type1's text. Otherwise each pair is joined, for example 12 and 3 give "12 <Type1> &
            ' 3 <Type2>". Val turns empty or non-numeric cells into 0.
            If Val(NumType.Text) = 1 Then
                RecA.Fields("FNum").Value = Val(DG1.Item(1, i).Value) & " " & Type1.Text
                RecA.Fields("NumIn").Value = Val(DG1.Item(3, i).Value) & " " & Type1.Text
                RecA.Fields("NumOut").Value = Val(DG1.Item(5, i).Value) & " " & Type1.Text
                RecA.Fields("NumNow").Value = Val(DG1.Item(7, i).Value) & " " & Type1.Text
            Else
                RecA.Fields("FNum").Value = Val(DG1.Item(1, i).Value) & " " & Type1.Text & " & " _
                    & Val(DG1.Item(2, i).Value) & " " & Type2.Text
                RecA.Fields("NumIn").Value = Val(DG1.Item(3, i).Value) & " " & Type1.Text & " & " _
                    & Val(DG1.Item(4, i).Value) & " " & Type2.Text
                RecA.Fields("NumOut").Value = Val(DG1.Item(5, i).Value) & " " & Type1.Text & " & " _
                    & Val(DG1.Item(6, i).Value) & " " & Type2.Text
                RecA.Fields("NumNow").Value = Val(DG1.Item(7, i).Value) & " " & Type1.Text & " & " _
                        & Val(DG1.Item(8, i).Value) & " " & Type2.Text
            End If
            RecA.Update()
        Next

        Open_Rec(dbTemp, RecA, "Select * From [CardB2]")
        ' The DG3 matrix is flattened into one row per cell. NumX and NumY are the 1-based row and
        ' column, and Mensure and Color come from the row and column headers. A grid with 2 rows
        ' and 3 columns yields 6 records.
        For i = 0 To DG3.RowCount - 1
            For J = 0 To DG3.ColumnCount - 1
                RecA.AddNew()
                RecA.Fields("NumX").Value = i + 1
                RecA.Fields("NumY").Value = J + 1
                RecA.Fields("Stock").Value = Stock.Text
                RecA.Fields("Number").Value = NumRec
                RecA.Fields("Mensure").Value = DG3.Rows(i).HeaderCell.Value
                RecA.Fields("Color").Value = DG3.Columns(J).HeaderText
                RecA.Fields("NumNow").Value = DG3.Item(J, i).Value
                ' If none of the four options is checked, Type is left unset.
                If Option1.Checked = True Then
                    RecA.Fields("Type").Value = "Opening Qty"
                ElseIf Option2.Checked = True Then
                    RecA.Fields("Type").Value = "Qty In"
                ElseIf Option3.Checked = True Then
                    RecA.Fields("Type").Value = "Qty Out"
                ElseIf Option4.Checked = True Then
                    RecA.Fields("Type").Value = "Qty Now"
                End If
                RecA.Update()
            Next
        Next

        ' A single record holds the user titles and the Digits setting, keyed by the same Number.
        Open_Rec(dbTemp, RecA, "Select * From [Constants]")
        RecA.AddNew()
        RecA.Fields("Number").Value = NumRec
        RecA.Fields("Title1").Value = Users_Title1
        RecA.Fields("Title2").Value = Users_Title2
        RecA.Fields("Title3").Value = Users_Title3
        RecA.Fields("Digits").Value = Users_Digits
        RecA.Update()

        RecA.Close()
        dbTemp.Close()

        ' DS is cleared only after every copy loop has finished reading from it.
        DS.Clear()
        ReportCon.Open()

        ' A new adapter is created for each table, and each one fills a table of the same name in
        ' DataReportSet.
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_A]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Stock_A")
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_C]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Stock_C")
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_G]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Stock_G")
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [CardB1]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "CardB1")
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [CardB2]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "CardB2")

        ReportCon.Close()

        ClassReportE.Print_Crystal(DataReportSet, 152, False)
        ' Fill adds rows to tables that already exist, so clearing DataReportSet keeps the next
        ' print from picking up this item's rows again.
        DataReportSet.Clear()
    End Sub

End Class
