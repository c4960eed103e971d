' Handles the form's toolbar buttons, which all work on the grid DG and on form-level state such
' as DS, NumRec and Caption2_List. The field button reruns a setup dialog and rebuilds the grid
' headers, and refresh sorts and compacts the grid. Print writes amount-in-words text into the
' Save table, loads the related tables into DS and hands them to the report printer. New may save
' the current record before resetting the card, and Save calls S_Save(True).
Partial Public Class FrmSNA5
    Inherits System.Windows.Forms.Form

    Private Sub CmdFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFields.Click
        ' T_NumRec is set before the modal dialog opens, and the grid is rebuilt only if PassGo is
        ' True once it closes.
        T_NumRec = 5
        FrmFixedA.ShowDialog(Me)
        If PassGo = True Then
            Get_Fields()
            DG_Size()
            For I = 0 To 17
                DG.Columns(I).HeaderText = Caption2_List.Items(I)
            Next I
            ' With Users_Check(11) False, columns 5 to 9 are relabelled in a new order: 5 takes
            ' item 6, 6 takes 7, 7 takes 5, 8 takes 9 and 9 takes 8.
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
        DG.Sort(Me.DG.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For I = 0 To DG.RowCount - 1
            ' Row 0 is always tested because each RemoveAt shifts the rest up, so this relies on
            ' the sort having placed blank column-3 rows first; Resume Next ignores any failure.
            If DG(3, 0).Value = "" Or DG(3, 0).Value Is Nothing Then
                DG.Rows.RemoveAt(0)
            Else : Exit For
            End If
        Next I
        DG.RowCount += 50
        SumNumbers()
    End Sub

    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error GoTo ErrHandler
        Dim BD As String = ""
        Dim Bu1 As String = ""
        Dim Bu2 As String = ""
        Dim Bu3 As String = ""
        Dim Bu4 As String = ""
        Dim Bu5 As String = ""
        Dim Bu6 As String = ""
        Dim Bu7 As String = ""
        ' BD and Bu1 to Bu7 start empty, and whatever they hold after NumberToWords becomes Text01
        ' to Text08 of the single Save row.
        Call NumberToWords(SolNet.Text, Total.Text, SMoney.Text, BD, Bu1, Bu2, Bu3, Bu4, Bu5, Bu6, Bu7)
        ' Delete OLD VALUES
        Call Data_Delete("Save", "")
        ' Insert VALUES INTO Save TABLE
        Call Data_Insert("Save", "[CodeA], [FDate], [TDate], [SMoney], [AMoney], [SName], [Stock], SGroup , [Text01], [Text02], [Text03], [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10]", "'', '" & Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '', '', '', '', '', '" & BD & "', '" & Bu1 & "', '" & Bu2 & "', '" & Bu3 & "', '" & Bu4 & "', '" & Bu5 & "', '" & Bu6 & "', '" & Bu7 & "', '', ''")
        Call Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumCode, "ACC_A", DS)
        Call Read_To_DataSet("SELECT * FROM ACC_B Where [Number] = " & NCustomer, "ACC_B", DS)
        Call Read_To_DataSet("SELECT * FROM Stock_A", "Stock_A", DS)
        Call Read_To_DataSet("SELECT * FROM Stock_F_G Where [Number] = " & NumRec, "Stock_F_G", DS)
        Call Read_To_DataSet("SELECT * FROM [Save]", "Save", DS)
        Call ClassReportA.Print_Crystal(DS, 65, True)
        ' Clear DS
        DS.Clear()
        Exit Sub
' An error also clears DS, so no half-loaded tables carry over to the next print.
ErrHandler:
        DS.Clear()
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            ' T_NumRec holds the answer: 2 (Cancel) leaves before the wait cursor is set, 6 (Yes)
            ' saves first, and 7 (No) resets without saving.
            T_NumRec = MsgBox(LMessage(18), CType(MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, MsgBoxStyle), STitle)
            If T_NumRec = 2 Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = 6 Then Call S_Save(False)
        End If
        If Ok = True Then
            New_Edit(17) = True
            NumRec = 0 : Fill_Card(Not Users_Check(24))
            NumInv.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Call S_Save(True)
    End Sub

End Class
