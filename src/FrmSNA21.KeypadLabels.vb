' Runs the sale grid and the side labels of the point-of-sale form. Each cell formatting pass
' refreshes the summary labels from the current row. A right-click on a grid row or on Label5
' opens PopMnu with a different set of items visible and stores T_NumRec and tCode for the forms
' those items open. Key filters keep apostrophes out of text boxes and non-numeric characters out
' of amount boxes. The label click handlers open FrmKey or FrmCalc to edit one field. The customer
' label also looks the typed text up in ACC_A to load the customer number, discount, sale price
' and salesman.
Partial Public Class FrmSNA21
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every cell formatting pass, so it reapplies the row colours and rewrites every
    ''' summary label from the current row, not from the cell being formatted; Val turns blank or
    ''' non-numeric cells into 0.
    ''' </summary>
    Private Sub DG1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting
        DG1.DefaultCellStyle.BackColor = System.Drawing.Color.PowderBlue
        DG1.AlternatingRowsDefaultCellStyle.BackColor = System.Drawing.Color.White
        ' The quantity comes from column 8 when Users_Check(11) is set and from column 7
        ' otherwise; Users_CheckL(16) appends the column 17 value after it.
        If Users_Check(11) = True Then
            If Users_CheckL(16) = True Then BQty.Text = "الكمية : " & Val(DG1.Item(8, DG1.CurrentRow.Index).Value) & "   -   من أصل : " & Val(DG1.Item(17, DG1.CurrentRow.Index).Value) Else BQty.Text = "الكمية : " & Val(DG1.Item(8, DG1.CurrentRow.Index).Value)
        Else
            If Users_CheckL(16) = True Then BQty.Text = "الكمية : " & Val(DG1.Item(7, DG1.CurrentRow.Index).Value) & "   -   من أصل : " & Val(DG1.Item(17, DG1.CurrentRow.Index).Value) Else BQty.Text = "الكمية : " & Val(DG1.Item(7, DG1.CurrentRow.Index).Value)
        End If
        BStock.Text = "المستودع : " & DG1.Item(0, DG1.CurrentRow.Index).Value
        BGroup.Text = "المجموعة : " & DG1.Item(1, DG1.CurrentRow.Index).Value
        BName.Text = "إسم المادة : " & DG1.Item(3, DG1.CurrentRow.Index).Value
        ' A non-empty column 16 is appended after the item name with a dash separator.
        If DG1.Item(16, DG1.CurrentRow.Index).Value <> "" Then
            BName.Text = BName.Text & " - " & DG1.Item(16, DG1.CurrentRow.Index).Value
        End If
        ' Unit price and total are shown as stored in columns 12 and 13 and are not recomputed
        ' here.
        BUPrice.Text = "السعر الإفرادي : " & Val(DG1.Item(12, DG1.CurrentRow.Index).Value)
        BTotal.Text = "القيمة الإجمالية : " & Val(DG1.Item(13, DG1.CurrentRow.Index).Value)
    End Sub
    ''' <summary>
    ''' A right-click on a row with a code shows the item entries Edit_E and Move_E and hides the
    ''' account entries. It resolves the code in column 2 to its Stock_A Number in T_NumRec, and
    ''' sets tCode and tGroup from columns 2 and 1.
    ''' </summary>
    Private Sub DG1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG1.MouseDown
        ' Errors are skipped here, so a failed lookup leaves T_NumRec at 0.
        On Error Resume Next
        ' The right-click first moves the current cell to the clicked cell, so every later
        ' CurrentRow read uses the row under the pointer; a click outside the cells, with a
        ' negative index, keeps the previous current cell.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim hit As System.Windows.Forms.DataGridView.HitTestInfo = DG1.HitTest(e.X, e.Y)
            If hit.RowIndex >= 0 And hit.ColumnIndex >= 0 Then DG1.CurrentCell = DG1.Item(hit.ColumnIndex, hit.RowIndex)
        End If
        ' Empty grids and rows with a blank code stop here, so no menu appears and T_NumRec keeps
        ' its last value.
        If DG1.RowCount = 0 Then Exit Sub
        If DG1.Item(2, DG1.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ToolStripMenuItem2.Visible = True
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = False
            Edit_E.Visible = True
            Move_E.Visible = True
            EditAC.Visible = False
            MoveAC.Visible = False
            PopMnu.Show(System.Windows.Forms.Control.MousePosition.X, System.Windows.Forms.Control.MousePosition.Y)
            ' Reset so that the previous row's number never carries over to this row.
            T_NumRec = 0
            ' 0 is SQL Server, 1 is Access and 2 is MySQL. Any other value leaves T_NumRec at 0.
            If DatabaseType = DBType.SqlServer Then
                'Using SQL Server Database
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DG1.Item(2, DG1.CurrentRow.Index).Value & "", "'", "''") & "'"
                GDR = GSQLCmd.ExecuteReader
                ' Only the first returned row is read, so if several Stock_A rows share the code,
                ' the first Number wins.
                GDR.Read()
                If GDR.HasRows = True Then
                    T_NumRec = GDR.Item("Number")
                End If
                GDR.Close()
            Else
                If DatabaseType = DBType.Access Then
                    'Using Access Database
                    AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DG1.Item(2, DG1.CurrentRow.Index).Value & "", "'", "''") & "'"
                    AccessDR = AccessCmd.ExecuteReader
                    AccessDR.Read()
                    If AccessDR.HasRows = True Then
                        T_NumRec = AccessDR.Item("Number")
                    End If
                    AccessDR.Close()
                Else
                    ' The MySQL branch also doubles backslashes, because MySQL treats them as
                    ' escapes inside quoted strings; the other branches double only apostrophes.
                    If DatabaseType = DBType.MySQL Then
                        'Using MySQL Database
                        MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = '" & Replace(Replace(DG1.Item(2, DG1.CurrentRow.Index).Value & "", "\", "\\"), "'", "''") & "'"
                        MyDR = MySQLCmd.ExecuteReader
                        MyDR.Read()
                        If MyDR.HasRows = True Then
                            T_NumRec = MyDR.Item("Number")
                        End If
                        MyDR.Close()
                    End If
                End If
            End If
            tCode = DG1.Item(2, DG1.CurrentRow.Index).Value
            tGroup = DG1.Item(1, DG1.CurrentRow.Index).Value
        End If
    End Sub

    ''' <summary>
    ''' Discards the apostrophe key in all of these boxes; every other character is typed normally.
    ''' </summary>
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Customer.KeyPress, SName.KeyPress, Text1.KeyPress, BSerial.KeyPress, BBarCode.KeyPress, BCode.KeyPress, SalesMan.KeyPress, NumInv.KeyPress, ACombo1.KeyPress, RMoney.KeyPress, Note.KeyPress
        If CStr(e.KeyChar) = "'" Then e.Handled = True
    End Sub
    Private Sub SolM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MVAT.KeyPress, SolOther.KeyPress, SolH.KeyPress
        ' Lets through only backspace (8), minus (45), period (46) and the digits 48 to 57. Their
        ' order is not checked, so Val reads what it can: typing 1-2 gives 1.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then e.Handled = False Else e.Handled = True
    End Sub
    ''' <summary>
    ''' Does nothing until NumCode is non-zero. A right-click shows the account entries EditAC and
    ''' MoveAC instead of the item entries, and passes NumCode and SCode on through T_NumRec and
    ''' tCode.
    ''' </summary>
    Private Sub Label5_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label5.MouseDown
        If NumCode = 0 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            EditAC.Visible = True
            MoveAC.Visible = True
            Edit_E.Visible = False
            Move_E.Visible = False
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = True
            ToolStripMenuItem2.Visible = False
            PopMnu.Show(System.Windows.Forms.Control.MousePosition.X, System.Windows.Forms.Control.MousePosition.Y)
            T_NumRec = NumCode
            tCode = SCode
        End If
    End Sub
    ''' <summary>
    ''' Sets New_Edit(1), Is_Save(1) and GSearch(2) before FrmANA2 opens; Users_Check(10) chooses a
    ''' modeless Show over a modal ShowDialog, here and in the other menu handlers.
    ''' </summary>
    Private Sub EditAC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditAC.Click
        On Error Resume Next
        Dim z As New FrmANA2
        New_Edit(1) = Users_EmpChk(12)
        Is_Save(1) = False : GSearch(2) = ""
        If Users_Check(10) = True Then z.Show(Me) Else z.ShowDialog(Me)
    End Sub
    Private Sub MoveAC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        Dim z As New FrmIAA2
        If Users_Check(10) = True Then z.Show(Me) Else z.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Same pattern as EditAC_Click, using slot 3 of New_Edit and Is_Save, GSearch(1) and
    ''' Users_CheckL(12).
    ''' </summary>
    Private Sub Edit_E_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        Dim z As New FrmANA6
        Is_Save(3) = False : GSearch(1) = ""
        New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) = True Then z.Show(Me) Else z.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Clears tMensure and tColor before FrmBAA44 opens; PrintPageHandler1 prints these same two
    ''' shared values.
    ''' </summary>
    Private Sub Move_E_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Move_E.Click
        Dim z As New FrmBAA44
        tMensure = "" : tColor = ""
        If Users_Check(10) = True Then z.Show(Me) Else z.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Needs a saved invoice, meaning a non-zero NumRec, and passes its number and date through
    ''' tNumInv and F_Date with CardG_SP set before FrmSEA3 opens modally.
    ''' </summary>
    Private Sub Label40_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label40.Click
        If NumRec = 0 Then Exit Sub
        Dim z As New FrmSEA3
        tNumInv = NumRec : F_Date = SDate.Value : CardG_SP = True : z.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Edits the salesman through the FrmKey keypad, capped at 50 characters; any result other than
    ''' OK keeps the old text.
    ''' </summary>
    Private Sub Label18_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label18.Click
        On Error Resume Next
        Dim W As New FrmKey
        W.Text1.MaxLength = 50
        W.Text1.Text = SalesMan.Text
        If W.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then SalesMan.Text = W.Text1.Text
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Same keypad pattern for Note, with a 255-character cap.
    ''' </summary>
    Private Sub Label17_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label17.Click
        On Error Resume Next
        Dim W As New FrmKey
        W.Text1.MaxLength = 255
        W.Text1.Text = Note.Text
        If W.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Note.Text = W.Text1.Text
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' In FrmCalc, Label2 carries the sign ('-' or empty) and a non-empty Label1 makes the entry a
    ''' percentage of Total. Text1 holds the magnitude, and the sign is applied again on return.
    ''' </summary>
    Private Sub Label20_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label20.Click
        On Error Resume Next
        Dim z As New FrmCalc
        If Val(SolH.Text) < 0 Then z.Label2.Text = "-" Else z.Label2.Text = ""
        z.Label1.Text = ""
        z.Text1.Text = SolH.Text
        If z.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If z.Label1.Text = "" Then
                ' A fixed amount clears Discount so that only SolH holds the value, while a
                ' percentage keeps the signed rate in Discount.
                Discount = 0
                If z.Label2.Text = "" Then SolH.Text = Val(z.Text1.Text) Else SolH.Text = -Val(z.Text1.Text)
            Else
                If z.Label2.Text = "" Then Discount = Val(z.Text1.Text) Else Discount = -Val(z.Text1.Text)
                ' A zero percentage sets SolH to 0. Example: Total 250 and 10% give 25,
                ' rounded to Users_Digits places.
                If Discount <> 0 Then SolH.Text = Math.Round(Val(Total.Text) * Discount / 100, Users_Digits) Else SolH.Text = 0
            End If
        End If
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' Same FrmCalc flow for MVAT: Total 200 at 5% gives 10, negated when Label2 holds '-'. Unlike
    ''' SolH, no rate is kept in Discount.
    ''' </summary>
    Private Sub Label12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label12.Click
        On Error Resume Next
        Dim z As New FrmCalc
        If Val(MVAT.Text) < 0 Then z.Label2.Text = "-" Else z.Label2.Text = ""
        z.Label1.Text = ""
        z.Text1.Text = MVAT.Text
        If z.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If z.Label1.Text = "" Then
                If z.Label2.Text = "" Then MVAT.Text = Val(z.Text1.Text) Else MVAT.Text = -Val(z.Text1.Text)
            Else
                If z.Label2.Text = "" Then MVAT.Text = Math.Round(Val(Total.Text) * Val(z.Text1.Text) / 100, Users_Digits) Else MVAT.Text = -Math.Round(Val(Total.Text) * Val(z.Text1.Text) / 100, Users_Digits)
            End If
        End If
        z.Dispose()
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' SolOther takes only a plain signed amount; a percentage marker from FrmCalc is ignored and
    ''' Text1 is used as an amount.
    ''' </summary>
    Private Sub Label7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label7.Click
        On Error Resume Next
        Dim z As New FrmCalc
        If Val(SolOther.Text) < 0 Then z.Label2.Text = "-" Else z.Label2.Text = ""
        z.Label1.Text = ""
        z.Text1.Text = SolOther.Text
        If z.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If z.Label2.Text = "" Then SolOther.Text = Val(z.Text1.Text) Else SolOther.Text = -Val(z.Text1.Text)
        End If
        z.Dispose()
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' Searches ACC_A for the typed text as either Code or Nationality, among rows with Mos = 1;
    ''' the first match fills CCode, NCustomer, the name, Discount and TSale.
    ''' </summary>
    Private Sub Label8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label8.Click
        On Error Resume Next
        Dim W As New FrmKey
        W.Text1.MaxLength = 255
        W.Text1.Text = Customer.Text
        If W.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Cleared first so that a failed lookup leaves no stale customer, discount or sale price,
            ' with the typed text still shown.
            If NCustomer <> 0 Then Discount = 0 : TSale.Text = Users_SalePrice
            NCustomer = 0 : CCode = ""
            Customer.Text = W.Text1.Text
            If W.Text1.Text <> "" Then
                Dim ACC_A As New DataSet
                Read_To_DataSet("SELECT * FROM [ACC_A] Where ([Code] = '" & Replace(W.Text1.Text, "'", "''") & "' Or [Nationality] = '" & Replace(W.Text1.Text, "'", "''") & "') And [Mos] = 1", "ACC_A", ACC_A)
                If ACC_A.Tables("ACC_A").Rows.Count > 0 Then
                    CCode = ACC_A.Tables("ACC_A").Rows(0).Item("Code").ToString
                    NCustomer = ACC_A.Tables("ACC_A").Rows(0).Item("Number").ToString
                    Customer.Text = ACC_A.Tables("ACC_A").Rows(0).Item("Name").ToString
                    ' Discount is zeroed before the assignment, so a failed conversion under On
                    ' Error Resume Next leaves 0 rather than an earlier value.
                    Discount = 0 : Discount = ACC_A.Tables("ACC_A").Rows(0).Item("Discount").ToString
                    TSale.Text = ACC_A.Tables("ACC_A").Rows(0).Item("TSale").ToString
                    ' SalesMan is replaced only when the account has a non-empty KindR.
                    If ACC_A.Tables("ACC_A").Rows(0).Item("KindR").ToString <> "" Then SalesMan.Text = ACC_A.Tables("ACC_A").Rows(0).Item("KindR").ToString
                End If
                ACC_A.Clear()
            End If
        End If
        W.Dispose()
        BBarCode.Focus()
    End Sub

End Class
