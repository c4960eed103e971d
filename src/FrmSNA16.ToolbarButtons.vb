' Toolbar commands of the FrmSNA16 entry form that work on the grid DG. They apply a bulk discount
' that rewrites each row's amounts, import rows from the FrmExcelA dialog, export through
' ExpExcelA, reload header captions after FrmFixedA, and tidy rows after sorting. They also print
' through a one-row Save table and a Crystal report, and start or save a record. Handlers that
' change grid values call SumNumbers afterwards. They share the form-level fields i, j, DS, NumRec
' and Ok.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.SqlClient


Imports System.Data.OleDb

Partial Public Class FrmSNA16
    Inherits System.Windows.Forms.Form


    Private Sub CmdCDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCDiscount.Click
        On Error Resume Next
        If MsgBox(LMessage(22), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            ' Under On Error Resume Next a failing statement is skipped and the loop goes on. For
            ' each row, column 12 loses Discount percent, and column 13 becomes column 8 (column 9
            ' when Users_Check(11) is False) times column 12. Column 13 then loses column 10
            ' percent, and column 14 becomes column 11 percent of column 13. Example: 100 with
            ' Discount 10 gives 90, times 3 gives 270, less 5 percent gives 256.5, and at 10
            ' percent column 14 is 25.65.
            For i As Integer = 0 To DG.RowCount - 1

                DG.Item(12, i).Value = Math.Round(Val(DG.Item(12, i).Value) - Val(DG.Item(12, i).Value) * Val(Discount.Text) / 100, Users_Digits)
                If Users_Check(11) = True Then
                    DG.Item(13, i).Value = Math.Round(Val(DG.Item(8, i).Value) * Val(DG.Item(12, i).Value), Users_Digits)
                Else
                    DG.Item(13, i).Value = Math.Round(Val(DG.Item(9, i).Value) * Val(DG.Item(12, i).Value), Users_Digits)

                End If
                DG.Item(13, i).Value = Math.Round(Val(DG.Item(13, i).Value) - Val(DG.Item(13, i).Value) * Val(DG.Item(10, i).Value) / 100, Users_Digits)
                DG.Item(14, i).Value = Math.Round(Val(DG.Item(13, i).Value) * Val(DG.Item(11, i).Value) / 100, Users_Digits)
            Next
            ' With Discount back at 0, a second press leaves the rows unchanged.
            Discount.Text = 0
            SolH.Text = 0
            SumNumbers()
        End If

    End Sub

    Private Sub CmdXls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls.Click
        On Error Resume Next
        Dim tDG As New FrmExcelA
        If tDG.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then

            Me.Cursor = Cursors.WaitCursor
            ' Imported rows go after the current row in their source order; on an empty grid they
            ' fill from index 0.
            If DG.RowCount = 0 Then
                i = 0
            Else
                i = DG.CurrentRow.Index
            End If
            For k As Integer = 0 To tDG.DG.RowCount - 1
                If DG.RowCount = 0 Then
                    DG.Rows.Insert(0)
                Else
                    i = i + 1
                    DG.Rows.Insert(i)
                End If

                ' j counts source columns while h counts DG columns and skips hidden ones: with DG
                ' columns 0 and 1 hidden, source column 0 lands in column 2.
                j = 0
                For h As Integer = 0 To DG.ColumnCount - 1
                    If DG.Columns(h).Visible Then
                        DG.Item(h, i).Value = tDG.DG.Item(j, k).Value.ToString
                        j = j + 1
                    End If

                Next
                Application.DoEvents()
            Next
            SumNumbers()
            Me.Cursor = Cursors.Default

        End If
        tDG.Dispose()
    End Sub
    Private Sub CmdXls1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls1.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    Private Sub CmdFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFields.Click
        T_NumRec = 5
        FrmFixedA.ShowDialog(Me)
        If PassGo = True Then

            Get_Fields()
            DG_Size()
            For k As Integer = 0 To 17
                DG.Columns(k).HeaderText = Caption2_List.Items(k)
            Next
            ' When Users_Check(11) is False, headers 5 to 9 are rotated: column 5 shows item 6,
            ' column 6 shows item 7, column 7 shows item 5, and columns 8 and 9 swap items 9 and
            ' 8. Caption2_List needs at least 18 items for the loop above.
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
        ' After the ascending sort, rows are removed from the top while the first row's column 3
        ' is empty, stopping at the first filled one. Then 50 blank rows are appended.
        DG.Sort(DG.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For k As Integer = 0 To DG.RowCount - 1
            If DG.Item(3, 0).Value = "" Or DG.Item(3, 0).Value Is Nothing Then
                DG.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next
        DG.RowCount = DG.RowCount + 50
        SumNumbers()

    End Sub

    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error Resume Next
        Dim J1, J2, J3, J4, J5, J6, J7, J8 As String
        J1 = "" : J2 = "" : J3 = "" : J4 = "" : J5 = "" : J6 = "" : J7 = "" : J8 = ""
        ' J1 to J8 start empty; whatever they hold after NumberToWords returns goes into Text01 to
        ' Text08 of the Save row the report reads.
        NumberToWords(SolNet.Text, Total.Text, SMoney.Text, J1, J2, J3, J4, J5, J6, J7, J8)

        Data_Delete("Save", "")
        Data_Insert("Save", "[CodeA], [FDate], [TDate], [SMoney], [AMoney], [SName], [Stock], SGroup , [Text01], [Text02], [Text03], [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10]", "'', '" & Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '', '', '', '', '', '" & SqlText(J1) & "', '" & SqlText(J2) & "', '" & SqlText(J3) & "', '" & SqlText(J4) & "', '" & SqlText(J5) & "', '" & SqlText(J6) & "', '" & SqlText(J7) & "', '" & SqlText(J8) & "', '', ''")
        Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumCode, "ACC_A", DS)
        Read_To_DataSet("SELECT * FROM Stock_A", "Stock_A", DS)
        Read_To_DataSet("SELECT * FROM Stock_F_G Where [Number] = " & NumRec, "Stock_F_G", DS)

        Read_To_DataSet("SELECT * FROM [Save]", "Save", DS)
        ClassReportA.Print_Crystal(DS, 91, True)
        DS.Clear()
    End Sub


    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        If CmdSave.Enabled = True And Users_Check(0) = True Then

            ' MsgBoxResult 2 is Cancel and aborts, and 6 is Yes and saves with S_Save(False). No
            ' falls through and resets without saving.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If T_NumRec = 2 Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = 6 Then S_Save(False)
        End If
        If Ok = True Then
            New_Edit(4) = True
            NumRec = 0
            Fill_Card(Not Users_Check(24))

            NumInv.Focus()
        End If

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save(True)
    End Sub

    ''' <summary>
    ''' Doubles single quotes so text can sit inside a quoted SQL literal, e.g. it's becomes it''s;
    ''' Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function


End Class
