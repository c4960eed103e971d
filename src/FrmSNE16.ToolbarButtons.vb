' Toolbar button handlers for the FrmSNE16 form, all working on the DG grid and the form-level
' fields declared in the other part of the class. The discount button rescales every line's price
' and recomputes its derived columns. The Excel buttons move rows in and out through dialog forms.
' The refresh button sorts the grid and trims blank rows. The print button writes a one-row Save
' table, loads four tables into DS and passes them to ClassReportE. New optionally saves through
' S_Save before resetting the record with NumRec = 0. The handlers share the class fields i, j,
' DS, NumRec, NumCode and Ok, so values left in them carry over between clicks.
Option Explicit On
Imports ADODB
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource

Imports System.Data
Imports System.Math

Imports MySql.Data.MySqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common

Partial Public Class FrmSNE16
    Inherits System.Windows.Forms.Form

    Private Sub CmdCDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCDiscount.Click
        On Error Resume Next

        ' Worked example: price 200 with Discount 10 gives 180; quantity 3 gives 540; a line
        ' discount of 5 gives 513; a column 11 rate of 14 gives 71.82 in column 14. Each step is
        ' rounded to Users_Digits.
        If MsgBox(LMessage(22), vbQuestion + vbYesNo, STitle) = vbYes Then
            For i As Integer = 0 To DG.RowCount - 1
                DG.Item(12, i).Value = Math.Round(Val(DG.Item(12, i).Value) - Val(DG.Item(12, i).Value) * Val(Discount.Text) / 100, Users_Digits)
                ' Quantity comes from column 8 when Users_Check(11) is True and from column 9
                ' otherwise, the same switch CmdFields uses when it relabels columns 5 to 9.
                If Users_Check(11) = True Then
                    DG.Item(13, i).Value = Math.Round(Val(DG.Item(8, i).Value) * Val(DG.Item(12, i).Value), Users_Digits)
                Else
                    DG.Item(13, i).Value = Math.Round(Val(DG.Item(9, i).Value) * Val(DG.Item(12, i).Value), Users_Digits)
                End If
                DG.Item(13, i).Value = Math.Round(Val(DG.Item(13, i).Value) - Val(DG.Item(13, i).Value) * Val(DG.Item(10, i).Value) / 100, Users_Digits)
                DG.Item(14, i).Value = Math.Round(Val(DG.Item(13, i).Value) * Val(DG.Item(11, i).Value) / 100, Users_Digits)
            Next
            ' Both totals fields are zeroed once the discount is folded into each line, so it is
            ' not applied a second time, and SumNumbers then rebuilds the totals from the new line
            ' values.
            Discount.Text = 0 : SolH.Text = 0
            SumNumbers()
        End If
    End Sub

    Private Sub CmdXls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls.Click
        On Error Resume Next
        Dim Frm As New FrmExcelE

        If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then
            Cursor = Cursors.WaitCursor
            ' i is the class field, not a local, and marks the last inserted row. With current row
            ' 4, three imported rows land at 5, 6 and 7 in order.
            If DG.RowCount = 0 Then
                i = 0
            Else
                i = DG.CurrentRow.Index
            End If
            For x As Integer = 0 To Frm.DG.RowCount - 1
                ' Only the first row of an empty grid goes to index 0; after that insert RowCount
                ' is 1, so later rows take the else branch and go to 1, 2 and so on.
                If DG.RowCount = 0 Then
                    DG.Rows.Insert(0)
                Else
                    i = i + 1
                    DG.Rows.Insert(i)
                End If
                ' j counts visible target columns only, so source column j fills the j-th visible
                ' column. If columns 0 and 1 are hidden, source column 0 lands in column 2.
                j = 0
                For j1 As Integer = 0 To DG.ColumnCount - 1
                    If DG.Columns(j1).Visible = True Then
                        DG.Item(j1, i).Value = Frm.DG.Item(j, x).Value.ToString
                        j = j + 1
                    End If
                Next
                ' Yields to the message loop after each imported row so the form keeps repainting
                ' during long imports.
                Application.DoEvents()
            Next
            SumNumbers()
            Cursor = Cursors.Default
        End If
        Frm.Dispose()
    End Sub

    Private Sub CmdXls1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls1.Click
        ' The dialog receives a reference to this form's grid before it is shown modally.
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    Private Sub CmdFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFields.Click
        ' T_NumRec is set to 105 just before FrmFixedE opens, and PassGo is read after it closes
        ' to decide whether to rebuild the grid layout.
        T_NumRec = 105
        FrmFixedE.ShowDialog(Me)
        If PassGo = True Then
            Get_Fields()
            DG_Size()
            ' Caption2_List must hold at least 18 items, because headers 0 through 17 are read by
            ' index.
            For I As Integer = 0 To 17
                DG.Columns(I).HeaderText = Caption2_List.Items(I)
            Next
            ' When Users_Check(11) is False, headers 5 to 9 are permuted: column 5 takes caption
            ' 6, column 6 takes 7, column 7 takes 5, and columns 8 and 9 swap captions 9 and 8.
            If Users_Check(11) = False Then
                DG.Columns(5).HeaderText = Caption2_List.Items(6)
                DG.Columns(6).HeaderText = Caption2_List.Items(7)
                DG.Columns(7).HeaderText = Caption2_List.Items(5)
                DG.Columns(8).HeaderText = Caption2_List.Items(9)
                DG.Columns(9).HeaderText = Caption2_List.Items(8)
            End If
        End If
    End Sub

    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next
        ' Blank codes in column 3 sort to the top in ascending order, so the loop below only needs
        ' to delete row 0 until the first non-blank code reaches the top.
        DG.Sort(DG.Columns(3), System.ComponentModel.ListSortDirection.Ascending)

        For I As Integer = 0 To DG.RowCount - 1
            If DG.Item(3, 0).Value = "" Or DG.Item(3, 0).Value Is Nothing Then
                DG.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next
        ' Fifty empty rows are appended after trimming so there is room for new entries.
        DG.RowCount = DG.RowCount + 50

        SumNumbers()
    End Sub

    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error Resume Next
        Dim Line1, Line2, Line3, Line4, Line5, Line6, Line7, Line8 As String

        Line1 = "" : Line2 = "" : Line3 = "" : Line4 = "" : Line5 = "" : Line6 = "" : Line7 = "" : Line8 = ""

        ' The eight Line variables start empty and are passed to NumberToWords together with the
        ' SolNet, Total and SMoney texts before they are written below.
        NumberToWords(SolNet.Text, Total.Text, SMoney.Text, Line1, Line2, Line3, Line4, Line5, Line6, Line7, Line8)

        ' The Save table is emptied first so the report reads exactly one row. Text01 to Text08
        ' hold the lines, passed through SqlText; FDate and TDate both hold today's date in S_Date
        ' format.
        Data_Delete("Save", "")
        Data_Insert("Save", "[CodeA], [FDate], [TDate], [SMoney], [AMoney], [SName], [Stock], SGroup , [Text01], [Text02], [Text03], [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10]", _
                           "'', '" & Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '', '', '', '', '', '" & SqlText(Line1) & "', '" & SqlText(Line2) & "', '" & SqlText(Line3) & "', '" & SqlText(Line4) & "', '" & SqlText(Line5) & "', '" & SqlText(Line6) & "', '" & SqlText(Line7) & "', '" & SqlText(Line8) & "', '" & "" & "', ''")

        Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumCode, "ACC_A", DS)
        Read_To_DataSet("SELECT * FROM Stock_A", "Stock_A", DS)
        Read_To_DataSet("SELECT * FROM Stock_F_G Where [Number] = " & NumRec, "Stock_F_G", DS)
        Read_To_DataSet("SELECT * FROM [Save]", "Save", DS)
        ClassReportE.Print_Crystal(DS, 191, True)
        ' DataSet.Clear removes the rows but keeps the table definitions, so the next print
        ' refills DS from empty.
        DS.Clear()
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Ok is set True before S_Save(False) may run and is checked afterwards, so the record is
        ' reset only if Ok is still True at that point.
        Ok = True

        If CmdSave.Enabled = True And Users_Check(0) = True Then
            ' T_NumRec is reused to hold the Yes/No/Cancel answer. Cancel leaves before the cursor
            ' changes; No skips saving but still resets the form.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            If T_NumRec = vbCancel Then Exit Sub

            Cursor = Cursors.WaitCursor

            If T_NumRec = vbYes Then
                S_Save(False)
            End If
        End If

        If Ok = True Then
            New_Edit(4) = True
            ' NumRec = 0 marks the form as holding no stored record, and CmdPrint's Stock_F_G
            ' query uses this value.
            NumRec = 0
            Fill_Card(Not Users_Check(24))
            NumInv.Focus()
        End If
        Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save(True)
    End Sub

    Private Function SqlText(ByVal Value As String) As String
        ' Nothing becomes an empty string; otherwise each apostrophe is doubled so the text stays
        ' inside a single-quoted SQL literal, for example it's becomes it''s.
        If Value Is Nothing Then Return ""
        Return Value.Replace("'", "''")
    End Function


End Class
