' Handles the toolbar buttons for the order grid. These set the column captions, tidy blank rows,
' print the order through a report, start a new order with an offer to save first, and save. New
' and Save both go through S_Save, which reports its result in the shared Ok flag. Printing first
' rewrites the one-row Save table with the amount in words, then loads it into DS with the related
' tables.
Imports System.Data.OleDb

Partial Public Class FrmSNE5
    Inherits System.Windows.Forms.Form

    Private Sub CmdFields_Click(sender As System.Object, e As System.EventArgs) Handles CmdFields.Click
        ' T_NumRec passes 105 to FrmFixedE. PassGo is checked after the dialog closes.
        T_NumRec = 105
        FrmFixedE.ShowDialog(Me)
        If PassGo Then
            Get_Fields()
            DG_Size()
            For X As Integer = 0 To 17
                DG.Columns(X).HeaderText = Caption2_List.Items(X)
            Next
            ' Without Users_Check(11), captions for columns 5 to 9 are reordered so the headers
            ' match the second column layout used by SS_Save.
            If Not Users_Check(11) Then
                DG.Columns(5).HeaderText = Caption2_List.Items(6)
                DG.Columns(6).HeaderText = Caption2_List.Items(7)
                DG.Columns(7).HeaderText = Caption2_List.Items(5)
                DG.Columns(8).HeaderText = Caption2_List.Items(9)
                DG.Columns(9).HeaderText = Caption2_List.Items(8)
            End If
        End If
    End Sub

    Private Sub CmdRef_Click(sender As System.Object, e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next
        ' Sorting by name brings empty names to the top, so removing row 0 until a named row
        ' appears clears every blank row.
        DG.Sort(DG.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For X As Integer = 0 To DG.RowCount - 1
            If DG.Item(3, 0).Value = "" Or DG.Item(3, 0).Value Is Nothing Then
                DG.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next
        ' Fifty blank rows are added back for entry, and the totals are recomputed.
        DG.RowCount += 50
        SumNumbers()
    End Sub

    Private Sub CmdPrint_Click(sender As System.Object, e As System.EventArgs) Handles CmdPrint.Click

        On Error GoTo ErrHandler

        Dim S1 As String = ""
        Dim S2 As String = ""
        Dim S3 As String = ""
        Dim S4 As String = ""
        Dim S5 As String = ""
        Dim S6 As String = ""
        Dim S7 As String = ""
        Dim S8 As String = ""

        NumberToWords(SolNet.Text, Total.Text, SMoney.Text, S1, S2, S3, S4, S5, S6, S7, S8)

        ' Save is emptied first so the report reads exactly one row of words text.
        Data_Delete("Save", "")

        Data_Insert("Save", "[CodeA], [FDate], [TDate], [SMoney], [AMoney], [SName], [Stock], SGroup , [Text01], [Text02], [Text03]," &
                    " [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10]",
                    "'', '" & Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '', '', '', '', '', '" & QuoteText(S1) & "', '" & QuoteText(S2) &
                    "', '" & QuoteText(S3) & "', '" & QuoteText(S4) & "', '" & QuoteText(S5) & "', '" & QuoteText(S6) & "', '" & QuoteText(S7) & "', '" & QuoteText(S8) & "', '', ''")

        Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumCode, "ACC_A", DS)

        Read_To_DataSet("SELECT * FROM ACC_B Where [Number] = " & NCustomer, "ACC_B", DS)

        Read_To_DataSet("SELECT * FROM Stock_A", "Stock_A", DS)

        Read_To_DataSet("SELECT * FROM Stock_F_G Where [Number] = " & NumRec, "Stock_F_G", DS)

        Read_To_DataSet("SELECT * FROM [Save]", "Save", DS)

        ' DS is cleared after printing and also in the error handler, so tables from one print do
        ' not carry into the next.
        ClassReportE.Print_Crystal(DS, 165, True)
        DS.Clear()
        Exit Sub
ErrHandler:
        DS.Clear()
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub

    Private Sub CmdNew_Click(sender As System.Object, e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        If CmdSave.Enabled And Users_Check(0) Then
            ' vbOKCancel (1) plus vbAbortRetryIgnore (2) adds up to 3, the Yes/No/Cancel button
            ' set. That is why the answer is compared with vbCancel and vbYes.
            T_NumRec = MsgBox(LMessage(18), vbOKCancel + vbQuestion +
                        vbAbortRetryIgnore + vbDefaultButton1, STitle)
            If T_NumRec = vbCancel Then Exit Sub
            Cursor = Cursors.WaitCursor
            ' No skips the save and keeps Ok True. A failed save sets Ok False, so the new card is
            ' not opened.
            If T_NumRec = vbYes Then S_Save(False)
        End If
        If Ok Then
            New_Edit(17) = True
            NumRec = 0
            Fill_Card(Not Users_Check(24))
            NumInv.Focus()
        End If
        Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(sender As System.Object, e As System.EventArgs) Handles CmdSave.Click
        S_Save(True)
    End Sub

    ''' <summary>
    ''' Same quote doubling as SqlText, for String values. Nothing gives an empty string.
    ''' </summary>
    Private Shared Function QuoteText(Value As String) As String
        If Value Is Nothing Then Return ""
        Return Value.Replace("'", "''")
    End Function

End Class
