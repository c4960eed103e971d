' Toolbar handlers for a sales-return invoice form. They edit the line-item grid DG in place, then
' call SumNumbers(1/2) to refresh totals. They also import rows from and export them to
' spreadsheets, print the invoice and a bill, and post the invoice through CmdInv. The handlers
' share form-level state such as NumRec, NumCode, DS, Ok and the loop counters i and j, so each
' one sets these before use. Which grid columns hold quantity depends on Users_Check(11).
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.OleDb
Imports System.Drawing.Printing

Partial Public Class FrmSNA15
    Inherits System.Windows.Forms.Form

#Region "Opening Code"
#End Region

#Region "Quantity"  'change the qty
    Private Sub CmdQty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdQty.Click
        ' Any failing statement is skipped and the next runs, so a bad cell leaves that row partly
        ' recalculated rather than stopping the loop.
        On Error Resume Next

        If DG.RowCount > 0 Then
            ' A blank or non-numeric reply gives 0, and then nothing changes.
            j = Val(InputBox(LMessage(23), STitle, "1"))
            If j <> 0 Then
                With DG

                    For i = 0 To .RowCount - 1
                        ' When Users_Check(11) is True, column 8 is the quantity. Example with
                        ' multiplier 2 on qty 3, price 10, discount 5%, tax 10%: qty 6, sum 60
                        ' minus 3 = 57, tax 5.7.
                        If Val(.Item(8, i).Value) <> 0 And Users_Check(11) = True Then
                            .Item(8, i).Value = Val(.Item(8, i).Value) * j
                            If Val(.Item(12, i).Value) <> 0 Then   'Price
                                .Item(13, i).Value = Val(.Item(8, i).Value) * Val(.Item(12, i).Value)  'Sum
                                .Item(13, i).Value = Val(.Item(13, i).Value) - (Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100)  'Sum
                                .Item(14, i).Value = Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100  'Tax
                            Else
                                If Val(.Item(8, i).Value) <> 0 Then
                                    .Item(12, i).Value = Val(.Item(13, i).Value) / Val(.Item(8, i).Value)  'Price
                                End If
                            End If
                        Else
                            ' When Users_Check(11) is False, column 7 is scaled and column 9
                            ' becomes column 7 times column 8; columns 9 and 12 then drive the
                            ' sum. A row with zero in its quantity column is left unchanged in
                            ' either mode.
                            If Val(.Item(7, i).Value) <> 0 And Users_Check(11) = False Then
                                .Item(7, i).Value = Val(.Item(7, i).Value) * j
                                .Item(9, i).Value = Val(.Item(7, i).Value) * Val(.Item(8, i).Value)

                                If Val(.Item(12, i).Value) <> 0 Then   'Price
                                    .Item(13, i).Value = Val(.Item(9, i).Value) * Val(.Item(12, i).Value)  'Sum
                                    .Item(13, i).Value = Val(.Item(13, i).Value) - (Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100)  'Sum
                                    .Item(14, i).Value = Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100  'Tax
                                Else
                                    If Val(.Item(9, i).Value) <> 0 Then
                                        .Item(12, i).Value = Val(.Item(13, i).Value) / Val(.Item(9, i).Value)  'Price
                                    End If
                                End If

                            End If
                        End If
                    Next
                    ' Totals are recomputed only once, after every row has been updated.
                    SumNumbers(1, False)
                    SumNumbers(2, False)
                End With
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Applies the header percentage in Discount to every row's price, then recomputes each row's
    ''' sum and tax the same way as the quantity handler.
    ''' </summary>
    Private Sub CmdCDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCDiscount.Click
        On Error Resume Next

        If MsgBox(LMessage(22), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            With DG

                For i = 0 To .RowCount - 1
                    ' Example: price 100 with Discount 10 becomes 90.
                    .Item(12, i).Value = Val(.Item(12, i).Value) - (Val(.Item(12, i).Value) * Val(Discount.Text) / 100)  'Price

                    If Users_Check(11) = True Then
                        .Item(13, i).Value = Val(.Item(8, i).Value) * Val(.Item(12, i).Value)
                    Else
                        .Item(13, i).Value = Val(.Item(9, i).Value) * Val(.Item(12, i).Value)
                    End If

                    .Item(13, i).Value = Val(.Item(13, i).Value) - (Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100)  'Sum
                    .Item(14, i).Value = Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100  'Tax

                Next
                ' Both fields are reset so the same percentage is not applied again on top of the
                ' already reduced prices.
                Discount.Text = 0 : SolH.Text = 0
                SumNumbers(1, False) : SumNumbers(2, False)
            End With
        End If

    End Sub

#Region "Excel"

    Private Sub CmdXls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls.Click
        On Error Resume Next

        Dim CExcel As New FrmExcelA

        If CExcel.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then
            Me.Cursor = Cursors.WaitCursor

            ' i becomes the insertion point: imported rows go just below the current row, or at
            ' the top of an empty grid.
            If DG.RowCount = 0 Then
                i = 0
            Else
                i = DG.CurrentRow.Index
            End If

            For l As Integer = 0 To CExcel.DG.RowCount - 1
                ' Only the first row into an empty grid goes to index 0. After that RowCount is
                ' above zero, so i advances, keeping the imported rows in their order.
                If DG.RowCount = 0 Then
                    DG.Rows.Insert(0)
                Else
                    i += 1
                    DG.Rows.Insert(i)
                End If

                j = 0

                ' Visible columns of DG are filled in order from columns 0, 1, 2… of the imported
                ' grid, so the import's column order must match the visible layout.
                For k As Integer = 0 To DG.ColumnCount - 1
                    If DG.Columns(k).Visible = True Then
                        DG.Item(k, i).Value = CExcel.DG.Item(j, l).Value.ToString
                        j += 1
                    End If
                Next

                ' Keeps the form responsive during long imports.
                Application.DoEvents()

            Next

            SumNumbers(1, False) : SumNumbers(2, False) : Me.Cursor = Cursors.Default

        End If
        ' The dialog is disposed whether or not rows were imported.
        CExcel.Dispose()
    End Sub

    Private Sub CmdXls1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls1.Click
        ' The export dialog gets the live grid rather than a copy of its rows.
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

#End Region

#Region "Fields"

    Private Sub CmdFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFields.Click
        T_NumRec = 5
        FrmFixedA.ShowDialog(Me)

        ' PassGo is read after the dialog closes to decide whether the field layout is reloaded.
        If PassGo = True Then
            Get_Fields()

            DG_Size()

            With DG
                ' Captions 0 to 17 in Caption2_List map one-to-one onto the first 18 columns.
                For i As Integer = 0 To 17
                    .Columns(i).HeaderText = Caption2_List.Items(i)
                Next

                ' In the mode where column 7 is the quantity, the captions of columns 5 to 9 are
                ' swapped around to match that layout.
                If Users_Check(11) = False Then
                    .Columns(5).HeaderText = Caption2_List.Items(6) : .Columns(6).HeaderText = Caption2_List.Items(7)
                    .Columns(7).HeaderText = Caption2_List.Items(5) : .Columns(8).HeaderText = Caption2_List.Items(9) : .Columns(9).HeaderText = Caption2_List.Items(8)
                End If
            End With
        End If
    End Sub

#End Region

#Region "Refresh Row"
    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next

        ' After sorting on column 3, rows with an empty or missing value there come first. The
        ' loop then removes them from the top until it reaches the first filled row.
        DG.Sort(DG.Columns(3), System.ComponentModel.ListSortDirection.Ascending)

        For i = 0 To DG.RowCount - 1
            If DG.Item(3, 0).Value = "" Or DG.Item(3, 0).Value Is Nothing Then
                DG.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next

        ' Fifty blank rows are appended to give room for new entries.
        DG.RowCount += 50
        SumNumbers(1, False)
    End Sub
#End Region

#Region "Print"
    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error Resume Next

        Dim A1 As String = "" : Dim A2 As String = ""
        Dim A3 As String = "" : Dim A4 As String = ""
        Dim A5 As String = "" : Dim A6 As String = ""
        Dim A7 As String = "" : Dim A8 As String = ""

        ' Fills A1 to A8 with text forms of the amounts, for printing on the report.
        NumberToWords(SolNet.Text, Total.Text, SMoney.Text, A1, A2, A3, A4, A5, A6, A7, A8)


        ' The Save table is emptied first, so it holds exactly one row for this print.
        Data_Delete("Save", "")

        ' Quotes are doubled so text containing apostrophes stays inside its SQL literal.
        Data_Insert("Save", "[CodeA], [FDate], [TDate], [SMoney], [AMoney], [SName], [Stock], SGroup , [Text01], [Text02], [Text03], [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10]", _
                    "'', '" & Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '', '', '', '', '', '" & Replace(A1, "'", "''") & "', '" & Replace(A2, "'", "''") & "', '" & Replace(A3, "'", "''") & "', '" & Replace(A4, "'", "''") & "', '" & Replace(A5, "'", "''") & "', '" & Replace(A6, "'", "''") & "', '" & Replace(A7, "'", "''") & "', '" & Replace(A8, "'", "''") & "', '', ''")

        ' The report reads from these tables in DS, filtered to the current account, customer and
        ' invoice.
        Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumCode, "ACC_A", DS)
        Read_To_DataSet("SELECT * FROM ACC_B Where [Number] = " & NCustomer, "ACC_B", DS)
        Read_To_DataSet("SELECT * FROM Stock_A", "Stock_A", DS)
        Read_To_DataSet("SELECT * FROM Stock_F_G Where [Number] = " & NumRec, "Stock_F_G", DS)
        Read_To_DataSet("SELECT * FROM [Save]", "Save", DS)

        ' DS is cleared afterwards so the next print or posting does not see these rows.
        ClassReportA.Print_Crystal(DS, 63, True) : DS.Clear()

    End Sub
#End Region

#Region "New"
    'New Invoice
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click

        ' Ok starts True so a new card opens when no save is attempted. S_Save can set it False,
        ' which blocks the new card.
        Ok = True
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            ' T_NumRec is reused here to hold the Yes/No/Cancel answer.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            ' Cancel leaves before the wait cursor is set, so nothing is changed.
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = MsgBoxResult.Yes Then S_Save(False)
        End If

        If Ok = True Then
            ' NumRec 0 marks the card as a new, unsaved invoice.
            New_Edit(19) = True : NumRec = 0 : Fill_Card(Not (Users_Check(24))) : NumInv.Focus()
        End If

        Me.Cursor = Cursors.Default
    End Sub
#End Region

#Region "Save"
    'Save
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save(True)
    End Sub
#End Region

#Region "invoicing"

    ''' <summary>
    ''' Posts the invoice, but only while its Stock_F record has CodeInv 2. Posting sets CodeInv to
    ''' 0, so a second click only disables the buttons.
    ''' </summary>
    Private Sub CmdInv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInv.Click
        On Error Resume Next

        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)

        If DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString = 2 Then
            DS.Clear()
            SumNumbers(1, False) : SumNumbers(2, True)

            ' Posting needs a customer, so a zero NumCode stops it and moves focus to the customer
            ' code.
            If NumCode = 0 Then
                MsgBox("لا تستطيع التخزين والترحيل دون إدخال الزبون", MsgBoxStyle.Exclamation, STitle)
                Ok = False : SCode.Focus()
                Exit Sub
            End If

            If MsgBox(LMessage(22), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) <> MsgBoxResult.Yes Then
                Exit Sub
            End If

            Dim N As String = "" : Dim N1 As String = ""
            Open_Net()

            SDate.Value = Now.Date

            ' Gets the next document number into NumB and its text form into N, which is then
            ' written to the journal and records.
            Read_NumB_Stock_F("0", NumB, N)
            SumNumbers(1, True) : SumNumbers(2, True)

            With DG2
                If Audit.Checked = False Then
                    ' Row 0 carries the total plus other charges. VAT is taken out unless Audit is
                    ' checked. Example: total 1000, other 50, VAT 150 gives 900 unchecked, or 1050
                    ' checked.
                    .Item(0, 0).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text) - MVAT, Users_Digits)
                Else
                    .Item(0, 0).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
                End If
                .Item(2, 0).Value = Users_Code8 : .Item(3, 0).Value = Users_Name8
                .Item(4, 0).Value = "فاتورة مرتجع مبيعات" : .Item(4, 1).Value = "فاتورة مرتجع مبيعات" : .Item(4, 2).Value = "حسم عن فاتورة مرتجع مبيعات"
                .Item(4, 3).Value = "حسم عن فاتورة مرتجع مبيعات" : .Item(4, 4).Value = "دفعة نقدية عن فاتورة مرتجع مبيعات" : .Item(5, 5).Value = N
                .Item(4, 5).Value = "دفعة نقدية عن فاتورة مرتجع مبيعات"

                ' Row 6 carries the VAT amount on its own.
                .Item(0, 6).Value = MVAT : .Item(1, 6).Value = "" : .Item(4, 6).Value = "ضريبة القيمة المضافة عن فاتورة مرتجع مبيعات"
            End With

            ' SS_Save reports failure through Ok. On failure the connection is closed and nothing
            ' below runs, so the records are not updated.
            Ok = True : SS_Save() : If Not Ok Then Close_Net() : Exit Sub

            CmdInv.Enabled = False : CmdSave.Enabled = False : New_Edit(19) = False

            Read_NumB_ACC_D("مر.مبيعات", ACC_D_NumB, N1)

            ' The journal entry and the stock record both receive the new numbers and the
            ' return-sales labels. Setting CodeInv to 0 marks the invoice as posted.
            Data_UpDate("ACC_D", "[NumB] = " & ACC_D_NumB & ", [Code] = 5, [NumRec] = '" & N & "', [NoInv] = 'مر.مبيعات', [NoInvE] = 'Returned Sales'", " Where [Number] = " & NumQ)
            Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 0, [NumInv] = '" & N & "', [NumOrder] = '" & Replace(NumOrder.Text, "'", "''") & "', [NoInv] = 'مر.مبيعات', [NoInvE] = 'Returned Sales'", " Where [Number] = " & NumRec)

            ' The stock location is updated only when one is configured.
            If OptionsA.SStock <> "" Then Data_UpDate("Stock_G", "[Stock] = '" & Replace(OptionsA.SStock, "'", "''") & "'", " Where [Number] = " & NumRec)

            Data_UpDate("ACC_E", "[NumCode] = " & NumCode & ", [Code] = '" & Replace(SCode.Text, "'", "''") & "', [Name] = '" & Replace(SName.Text, "'", "''") & "', [SNumDoc] = '" & N & "'", " Where [NumDoc] = " & NumRec)


            ' T_NumRec keeps the posted record number for use after this form closes.
            T_NumRec = NumRec : GSearch(3) = ""

            Close_Net()
            Me.Cursor = Cursors.Default

            ' Users_Check(10) is saved in Ok and switched off while FrmSNA12 is shown, then
            ' restored.
            Ok = Users_Check(10) : Users_Check(10) = False : New_Edit(10) = Users_CheckL(62)

            Dim F As New FrmSNA12
            F.ShowDialog(Me)
            Users_Check(10) = Ok

            Me.Close()

        Else
            DS.Clear() : CmdInv.Enabled = False : CmdSave.Enabled = False : New_Edit(19) = False
        End If
    End Sub
#End Region

#Region "Print Bill"
    Private Sub CmdBillPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBillPrint.Click
        On Error Resume Next

        Dim PDoc__2 As New System.Drawing.Printing.PrintDocument
        ' tColor and tMensure pass the paid amount and balance to PrintPageHandler2.
        tColor = SolPay.Text : tMensure = Balance.Text

        PDoc__2.PrinterSettings.PrinterName = Users_Text01

        ' The page handler is attached only for this one print and removed after it, so repeated
        ' clicks do not stack handlers.
        AddHandler PDoc__2.PrintPage, AddressOf PrintPageHandler2
        PDoc__2.Print()
        RemoveHandler PDoc__2.PrintPage, AddressOf PrintPageHandler2

    End Sub
#End Region

End Class
