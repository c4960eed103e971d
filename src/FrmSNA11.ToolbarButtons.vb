' Toolbar handlers that bulk-edit DG rows: they scale counts, fold Discount into prices, import
' rows and drop rows with an empty column 3. They also relabel columns, print, start a new record
' and save. Each handler that changes amounts ends with SumNumbers so the totals follow the rows.
' CmdNew_Click relies on the Ok left by S_Save to decide whether to clear the form.
Imports System.Data.SqlClient
Partial Public Class FrmSNA11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Multiplies the count of every row that has a non-zero count by the typed factor; a zero or
    ''' non-numeric answer gives 0 from Val and nothing changes.
    ''' </summary>
    Private Sub CmdQty_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdQty.Click
        On Error Resume Next
        Dim R As Integer
        If DG.RowCount > 0 Then
            j = Val(InputBox(LMessage(23), STitle, "1"))
            If j <> 0 Then
                With DG
                    For R = 0 To .RowCount - 1
                        ' In this layout column 8 is scaled. With a price in 12, column 13 is
                        ' rebuilt with the column 10 percentage off, and column 14 as the add-on
                        ' rate. For example, factor 2 on 3 gives 6, × 10 = 60, and 5% off gives
                        ' 57. Without a price, 12 is back-solved from 13.
                        If Val(.Item(8, R).Value) <> 0 And Users_Check(11) = True Then
                            .Item(8, R).Value = Val(.Item(8, R).Value) * j
                            If Val(.Item(12, R).Value) <> 0 Then
                                .Item(13, R).Value = Val(.Item(8, R).Value) * Val(.Item(12, R).Value)
                                .Item(13, R).Value = Math.Round(Val(.Item(13, R).Value) - ((Val(.Item(13, R).Value) * Val(.Item(10, R).Value)) / 100), Users_Digits)
                                .Item(14, R).Value = Math.Round(Val(.Item(13, R).Value) * Val(.Item(11, R).Value) / 100, Users_Digits)
                            Else
                                If Val(.Item(8, R).Value) <> 0 Then
                                    .Item(12, R).Value = Math.Round(Val(.Item(13, R).Value) / Val(.Item(8, R).Value), Users_Digits)
                                End If
                            End If
                            If Users_Check(19) = True Then
                                ' Add_Free_Item runs once for each scaled row, not once per click.
                                Add_Free_Item(NumRec, DG, SCode.Text)
                            End If
                        ElseIf Val(.Item(7, R).Value) <> 0 And Users_Check(11) = False Then
                            .Item(7, R).Value = Val(.Item(7, R).Value) * j
                            .Item(9, R).Value = Math.Round(Val(.Item(7, R).Value) * Val(.Item(8, R).Value), Users_Digits)
                            If Val(.Item(12, R).Value) <> 0 Then
                                .Item(13, R).Value = Val(.Item(9, R).Value) * Val(.Item(12, R).Value)
                                .Item(13, R).Value = Math.Round(Val(.Item(13, R).Value) - ((Val(.Item(13, R).Value) * Val(.Item(10, R).Value)) / 100), Users_Digits)
                                .Item(14, R).Value = Math.Round(Val(.Item(13, R).Value) * Val(.Item(11, R).Value) / 100, Users_Digits)
                            Else
                                If Val(.Item(9, R).Value) <> 0 Then
                                    .Item(12, R).Value = Math.Round(Val(.Item(13, R).Value) / Val(.Item(9, R).Value), Users_Digits)
                                End If
                            End If
                            If Users_Check(19) = True Then
                                Add_Free_Item11(NumRec, DG, SCode.Text)
                            End If
                        End If
                    Next
                    Call SumNumbers(1, False)
                    Call SumNumbers(2, False)
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Folds the invoice Discount percentage into each row price, for example 200 at 10% gives 180,
    ''' and then rebuilds 13 and 14.
    ''' </summary>
    Private Sub CmdCDiscount_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdCDiscount.Click
        On Error Resume Next
        If MsgBox(LMessage(22), vbQuestion + vbYesNo, STitle) = vbYes Then
            Dim R As Integer
            With DG
                For R = 0 To .RowCount - 1
                    .Item(12, R).Value = Math.Round(Val(.Item(12, R).Value) - ((Val(.Item(12, R).Value) * Val(Discount.Text)) / 100), Users_Digits)
                    If Users_Check(11) = True Then
                        .Item(13, R).Value = Math.Round(Val(.Item(8, R).Value) * Val(.Item(12, R).Value), Users_Digits)
                    Else
                        .Item(13, R).Value = Math.Round(Val(.Item(9, R).Value) * Val(.Item(12, R).Value), Users_Digits)
                    End If
                    .Item(13, R).Value = Math.Round(Val(.Item(13, R).Value) - ((Val(.Item(13, R).Value) * Val(.Item(10, R).Value)) / 100), Users_Digits)
                    .Item(14, R).Value = Math.Round(Val(.Item(13, R).Value) * Val(.Item(11, R).Value) / 100, Users_Digits)
                Next
                ' Discount and SolH are zeroed so that SumNumbers does not take the discount off a
                ' second time.
                Discount.Text = 0
                SolH.Text = 0
                Call SumNumbers(1, False)
                Call SumNumbers(2, False)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Inserts the rows of FrmExcelA's grid after the current row, or from row 0 when DG is empty.
    ''' Source columns 0, 1, 2 and so on go into DG's visible columns from left to right. Hidden
    ''' columns are skipped without using up a source column.
    ''' </summary>
    Private Sub CmdXls_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdXls.Click
        On Error Resume Next
        Dim R As Integer
        Dim K As Integer
        Dim FRM As New FrmExcelA
        If FRM.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then
            Me.Cursor = Cursors.WaitCursor

            If DG.RowCount = 0 Then
                Me.i = 0
            Else
                Me.i = DG.CurrentRow.Index
            End If

            For R = 0 To FRM.DG.RowCount - 1

                ' When DG started empty, the first row goes to index 0 and later rows go to 1, 2
                ' and so on, because RowCount is then non-zero.
                If DG.RowCount = 0 Then
                    DG.Rows.Insert(0)
                Else
                    Me.i = Me.i + 1
                    DG.Rows.Insert(Me.i)
                End If
                Me.j = 0

                For K = 0 To DG.ColumnCount - 1
                    If DG.Columns(K).Visible = True Then
                        DG.Item(K, Me.i).Value = FRM.DG.Item(Me.j, R).Value.ToString
                        Me.j = Me.j + 1
                    End If
                Next
                Application.DoEvents()

            Next
            Call SumNumbers(1, False)
            Call SumNumbers(2, False)
            Me.Cursor = Cursors.Default
        End If
        ' The dialog is disposed whether or not the import ran.
        FRM.Dispose()
    End Sub

    Private Sub CmdXls1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdXls1.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Sets T_NumRec to 5 before showing FrmFixedA. When PassGo comes back True, fields and sizes
    ''' are reloaded and headers 0–17 are taken in order from Caption2_List.
    ''' </summary>
    Private Sub CmdFields_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdFields.Click
        Dim R As Integer
        T_NumRec = 5
        FrmFixedA.ShowDialog(Me)
        If PassGo = True Then
            Call Get_Fields()
            Call DG_Size()
            For R = 0 To 17
                DG.Columns(R).HeaderText = Caption2_List.Items(R)
            Next
            ' In this layout columns 8 and 9 swap captions, and columns 5, 6 and 7 take captions
            ' 6, 7 and 5.
            If Users_Check(11) = False Then
                DG.Columns(5).HeaderText = Caption2_List.Items(6)
                DG.Columns(6).HeaderText = Caption2_List.Items(7)
                DG.Columns(7).HeaderText = Caption2_List.Items(5)
                DG.Columns(8).HeaderText = Caption2_List.Items(9)
                DG.Columns(9).HeaderText = Caption2_List.Items(8)
            End If
        End If
    End Sub

    Private Sub CmdRef_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdRef.Click
        On Error Resume Next
        Dim R As Integer
        ' After sorting by column 3, rows are removed from the top while column 3 there is empty
        ' or Nothing; the first filled row stops the loop. 50 blank rows are then added, and only
        ' the Index 1 totals are refreshed.
        DG.Sort(DG.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For R = 0 To DG.RowCount - 1
            If DG.Item(3, 0).Value = "" Or DG.Item(3, 0).Value Is Nothing Then
                DG.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next
        DG.RowCount += 50
        Call SumNumbers(1, False)
    End Sub

    Private Sub CmdPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdPrint.Click
        On Error Resume Next

        Dim N11 As String = ""
        Dim N12 As String = ""
        Dim N13 As String = ""
        Dim N21 As String = ""
        Dim N22 As String = ""
        Dim N23 As String = ""
        Dim N31 As String = ""
        Dim N32 As String = ""

        ' NumberToWords fills the eight N strings from SolNet, Total and SMoney. They are written
        ' into Save with quotes doubled for the SQL literal.
        Call NumberToWords(Me.SolNet.Text, Me.Total.Text, Me.SMoney.Text, N11, N12, N13, N21, N22, N23, N31, N32)

        Data_Delete("Save", "")
        Data_Insert("Save", _
                    "[CodeA], [FDate], [TDate], [SMoney], [AMoney], [SName], [Stock], SGroup , [Text01], [Text02], [Text03], [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10]", _
                    "'', '" & Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '', '', '', '', '', '" & _
                    Replace(N11, "'", "''") & "', '" & Replace(N12, "'", "''") & "', '" & Replace(N13, "'", "''") & "', '" & _
                    Replace(N21, "'", "''") & "', '" & Replace(N22, "'", "''") & "', '" & Replace(N23, "'", "''") & "', '" & _
                    Replace(N31, "'", "''") & "', '" & Replace(N32, "'", "''") & "', '', ''")

        ' DS is filled with the account, customer, stock, this record's Stock_F_G rows and Save,
        ' passed to Print_Crystal with 54, then cleared for the next print.
        Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumCode, "ACC_A", DS)

        Read_To_DataSet("SELECT * FROM ACC_B Where [Number] = " & NCustomer, "ACC_B", DS)

        Read_To_DataSet("SELECT * FROM Stock_A", "Stock_A", DS)
        Read_To_DataSet("SELECT * FROM Stock_F_G Where [Number] = " & NumRec, "Stock_F_G", DS)
        Read_To_DataSet("SELECT * FROM [Save]", "Save", DS)

        Call ClassReportA.Print_Crystal(DS, 54, True)
        DS.Clear()
    End Sub

    Private Sub CmdNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdNew.Click

        Ok = True
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            ' vbAbortRetryIgnore + vbOKCancel gives the Yes/No/Cancel style. Cancel stops, Yes
            ' saves with S_Save(False), and No goes on without saving.
            T_NumRec = MsgBox(LMessage(18), vbQuestion + vbAbortRetryIgnore + vbOKCancel, STitle)
            If T_NumRec = DialogResult.Cancel Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = DialogResult.Yes Then
                Call S_Save(False)
            End If
        End If
        ' Ok is set to True on entry, so only a save that fails its checks keeps the current
        ' invoice on screen.
        If Ok = True Then
            ' NumRec is 0 for a new record, and Majed turns printing off in that state.
            New_Edit(9) = True : NumRec = 0
            ' Fill_Card gets True exactly when Users_Check(24) is False.
            Call Fill_Card(Users_Check(24) = False)
            NumInv.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdSave.Click
        S_Save(True)
    End Sub

    Private Sub CmdBillPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdBillPrint.Click
        On Error Resume Next
        Dim App As New System.Drawing.Printing.PrintDocument
        ' SolPay and Balance reach PrintPageHandler2 through tColor and tMensure. The document
        ' prints to the printer named in Users_Text01.
        tColor = SolPay.Text
        tMensure = Balance.Text
        App.PrinterSettings.PrinterName = Users_Text01
        AddHandler App.PrintPage, AddressOf PrintPageHandler2
        App.Print()
        ' Detaching the handler after Print means a fresh document is built on each click with
        ' exactly one handler.
        RemoveHandler App.PrintPage, AddressOf PrintPageHandler2
    End Sub

End Class
