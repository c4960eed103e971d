' Handles the sale form's item grid, its right-click menu, input filtering and the keypad and
' calculator popups that fill header fields. Grid formatting copies the current row into the
' summary labels. A right-click on a grid row or on Label5 chooses which menu entries show and
' stores the target in the shared T_NumRec and tCode values. The four menu handlers set shared
' flags and then open their forms modeless or modal, depending on Users_Check(10). Keypad and
' calculator popups start from a field's value, write back only on OK, and focus then returns to
' BBarCode.
Partial Public Class FrmSNE21
    Inherits System.Windows.Forms.Form



    Private Sub DG1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting
        ' Runs for every cell painted, so the colours are set again and the labels below are
        ' rebuilt from whichever row is current, not from the cell being formatted.
        DG1.DefaultCellStyle.BackColor = Color.PowderBlue
        DG1.AlternatingRowsDefaultCellStyle.BackColor = Color.White
        ' Users_Check(11) picks the quantity column, 8 or 7, and Users_CheckL(16) adds the value
        ' from column 17 after it. Val turns blank or non-numeric cells into 0, so a quantity of
        ' "abc" shows "Qty : 0".
        If Users_Check(11) = True Then
            If Users_CheckL(16) Then BQty.Text = "Qty : " & Val(DG1.Item(8, DG1.CurrentRow.Index).Value) & "   -   From : " & Val(DG1.Item(17, DG1.CurrentRow.Index).Value) Else BQty.Text = "Qty : " & Val(DG1.Item(8, DG1.CurrentRow.Index).Value)
        Else
            If Users_CheckL(16) Then BQty.Text = "Qty : " & Val(DG1.Item(7, DG1.CurrentRow.Index).Value) & "   -   From : " & Val(DG1.Item(17, DG1.CurrentRow.Index).Value) Else BQty.Text = "Qty : " & Val(DG1.Item(7, DG1.CurrentRow.Index).Value)
        End If
        BStock.Text = "Warehouse : " & DG1.Item(0, DG1.CurrentRow.Index).Value
        BGroup.Text = "Group : " & DG1.Item(1, DG1.CurrentRow.Index).Value
        BName.Text = "Product Name : " & DG1.Item(3, DG1.CurrentRow.Index).Value
        ' Column 16 is added to the product name only when it has text, giving for example
        ' "Product Name : Tea - Green".
        If DG1.Item(16, DG1.CurrentRow.Index).Value <> "" Then BName.Text = BName.Text & " - " & DG1.Item(16, DG1.CurrentRow.Index).Value
        BUPrice.Text = "Unit Price : " & Val(DG1.Item(12, DG1.CurrentRow.Index).Value)
        BTotal.Text = "Total Amount : " & Val(DG1.Item(13, DG1.CurrentRow.Index).Value)
    End Sub
    Private Sub DG1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG1.MouseDown
        On Error Resume Next
        ' A right-click first moves the current cell to the cell under the pointer, so the lookup
        ' below uses the clicked row. A header hit has index -1 and leaves the selection as it
        ' was.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim hit As System.Windows.Forms.DataGridView.HitTestInfo = DG1.HitTest(e.X, e.Y)
            If hit.RowIndex >= 0 And hit.ColumnIndex >= 0 Then DG1.CurrentCell = DG1.Item(hit.ColumnIndex, hit.RowIndex)
        End If
        ' An empty grid, or a row with no code in column 2, ends here, so blank rows never open
        ' the menu.
        If DG1.RowCount = 0 Then Exit Sub
        If DG1.Item(2, DG1.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Item mode shows the item entries Edit_E and Move_E and hides the account entries
            ' EditAC and MoveAC. Label5_MouseDown does the reverse.
            ToolStripMenuItem2.Visible = True
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = False
            Edit_E.Visible = True
            Move_E.Visible = True
            EditAC.Visible = False
            MoveAC.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' Reset before the lookup so it never keeps the number from an earlier click.
            T_NumRec = 0

            If DatabaseType = DBType.SqlServer Then
                ' Each engine has its own command object. The code is quoted by doubling single
                ' quotes, so O'Brien becomes O''Brien inside the literal.
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DG1.Item(2, DG1.CurrentRow.Index).Value & "", "'", "''") & "'"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' If no stock row matches the code, T_NumRec stays 0.
                If GDR.HasRows Then
                    T_NumRec = GDR.Item("Number")
                End If
                GDR.Close()

            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DG1.Item(2, DG1.CurrentRow.Index).Value & "", "'", "''") & "'"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows Then
                    T_NumRec = AccessDR.Item("Number")
                End If
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                ' MySQL also treats backslash as an escape inside string literals, so backslashes
                ' are doubled first and quotes second: a\b'c becomes a\\b''c.
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = '" & Replace(Replace(DG1.Item(2, DG1.CurrentRow.Index).Value & "", "\", "\\"), "'", "''") & "'"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then
                    T_NumRec = MyDR.Item("Number")
                End If
                MyDR.Close()
            End If

            ' The clicked row's code and group stay in these shared fields after the handler
            ' returns.
            tCode = DG1.Item(2, DG1.CurrentRow.Index).Value
            tGroup = DG1.Item(1, DG1.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, ACombo1.KeyPress, NumInv.KeyPress, SName.KeyPress, RMoney.KeyPress, Customer.KeyPress, BBarCode.KeyPress, BSerial.KeyPress, BCode.KeyPress, SalesMan.KeyPress, Note.KeyPress
        ' Chr(39), the single quote, is thrown away in every text box listed, so none of them can
        ' hold it.
        If e.KeyChar = Chr(39) Then e.Handled = True
    End Sub
    Private Sub SolM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolOther.KeyPress, SolH.KeyPress, MVAT.KeyPress
        ' Only backspace (8), minus (45), period (46) and the digits 0–9 get through. Position
        ' isn't checked, and a later Val stops at the first misplaced sign, so "1-2" reads as 1.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub Label5_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label5.MouseDown
        ' With NumCode at 0 there is no account to act on, and no menu opens.
        If NumCode = 0 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Account mode shows the opposite entries from the grid's right-click, plus the
            ' separator. T_NumRec and tCode then point at the account, not at a grid item.
            EditAC.Visible = True
            MoveAC.Visible = True
            Edit_E.Visible = False
            Move_E.Visible = False
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = True
            ToolStripMenuItem2.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = NumCode
            tCode = SCode
        End If
    End Sub
    Private Sub EditAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditAC.Click
        On Error Resume Next
        ' The shared flags are written before Users_Check(10) chooses between a modeless Show and
        ' a modal ShowDialog.
        Dim frm As New FrmANE2
        New_Edit(1) = Users_EmpChk(12)

        Is_Save(1) = False
        GSearch(2) = ""
        If Users_Check(10) Then
            frm.Show(Me)
        Else
            frm.ShowDialog(Me)
        End If
    End Sub
    Private Sub MoveAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        Dim frm As New FrmIAE2
        If Users_Check(10) Then
            frm.Show(Me)
        Else
            frm.ShowDialog(Me)
        End If
    End Sub
    Private Sub Edit_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        ' Follows the EditAC_Click pattern but uses slots 3 and 1, and New_Edit(3) comes from
        ' Users_CheckL instead of Users_EmpChk.
        Dim frm As New FrmANE6
        Is_Save(3) = False
        GSearch(1) = ""

        New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) Then
            frm.Show(Me)
        Else
            frm.ShowDialog(Me)
        End If
    End Sub
    Private Sub Move_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Move_E.Click
        Dim frm As New FrmBAE44
        ' Both are cleared before the form opens. PrintPageHandler1 prints them in the receipt's
        ' Ref and Rec boxes.
        tMensure = ""
        tColor = ""
        If Users_Check(10) Then
            frm.Show(Me)
        Else
            frm.ShowDialog(Me)
        End If
    End Sub


    Private Sub Label40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label40.Click
        ' Runs only for a nonzero NumRec, which the payment buttons reset to 0 after a successful
        ' save. The invoice number and sale date are passed through shared fields.
        If NumRec <> 0 Then
            Dim frm As New FrmSEE3
            tNumInv = NumRec
            F_Date = SDate.Value
            CardG_SP = True
            frm.ShowDialog(Me)
        End If
    End Sub

    Private Sub Label18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label18.Click
        On Error Resume Next
        Dim TF As New FrmKey
        ' The keypad starts with the current salesman and allows at most 50 characters. Cancel
        ' leaves SalesMan unchanged, and focus returns to the barcode box in either case.
        TF.Text1.MaxLength = 50
        TF.Text1.Text = SalesMan.Text
        If TF.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SalesMan.Text = TF.Text1.Text
        End If
        BBarCode.Focus()
    End Sub

    Private Sub Label17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label17.Click
        On Error Resume Next
        Dim TF As New FrmKey
        ' Same keypad flow for the note, with a 255-character limit.
        TF.Text1.MaxLength = 255
        TF.Text1.Text = Note.Text
        If TF.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Note.Text = TF.Text1.Text
        End If
        BBarCode.Focus()
    End Sub

    Private Sub Label20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label20.Click
        On Error Resume Next
        Dim FClac As New FrmCalc
        ' The sign goes to the calculator separately in Label2, "-" for a negative value, and
        ' Label1 starts empty. After OK, an empty Label1 means a plain amount and anything else
        ' means a percentage of Total.
        If Val(SolH.Text) < 0 Then FClac.Label2.Text = "-" Else FClac.Label2.Text = ""
        FClac.Label1.Text = ""
        FClac.Text1.Text = SolH.Text
        If FClac.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If FClac.Label1.Text = "" Then
                ' A plain amount drops any stored rate, and SolH takes the signed value, so 15
                ' with Label2 "-" gives -15.
                Discount = 0
                If FClac.Label2.Text = "" Then
                    SolH.Text = Val(FClac.Text1.Text)
                Else
                    SolH.Text = -Val(FClac.Text1.Text)
                End If
            Else
                If FClac.Label2.Text = "" Then
                    Discount = Val(FClac.Text1.Text)
                Else
                    Discount = -Val(FClac.Text1.Text)
                End If
                ' A percentage keeps its rate in Discount. With Total 250, rate 10 and
                ' Users_Digits 2, SolH becomes 25. A rate of 0 sets SolH to 0. A plain
                ' amount resets Discount to 0.
                If Discount <> 0 Then
                    SolH.Text = Math.Round(Val(Total.Text) * Discount / 100, Users_Digits)
                Else
                    SolH.Text = 0
                End If

            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub Label12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label12.Click
        On Error Resume Next
        Dim FClac As New FrmCalc
        ' Same calculator flow for VAT, but a percentage becomes an amount at once and no rate is
        ' kept. Total 200 at 5 gives MVAT 10, or -10 when Label2 is "-".
        If Val(MVAT.Text) < 0 Then FClac.Label2.Text = "-" Else FClac.Label2.Text = ""
        FClac.Label1.Text = ""
        FClac.Text1.Text = MVAT.Text
        If FClac.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If FClac.Label1.Text = "" Then
                If FClac.Label2.Text = "" Then
                    MVAT.Text = Val(FClac.Text1.Text)
                Else
                    MVAT.Text = -Val(FClac.Text1.Text)
                End If
            Else
                If FClac.Label2.Text = "" Then
                    MVAT.Text = Math.Round(Val(Total.Text) * Val(FClac.Text1.Text) / 100, Users_Digits)
                Else
                    MVAT.Text = -Math.Round(Val(Total.Text) * Val(FClac.Text1.Text) / 100, Users_Digits)
                End If
            End If

        End If
        FClac.Dispose()
        BBarCode.Focus()
    End Sub

    Private Sub Label7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label7.Click
        On Error Resume Next
        Dim FClac As New FrmCalc
        If Val(SolOther.Text) < 0 Then FClac.Label2.Text = "-" Else FClac.Label2.Text = ""
        FClac.Label1.Text = ""
        FClac.Text1.Text = SolOther.Text
        If FClac.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Other charges take only an amount. Label1 is ignored, so a percentage entry is used
            ' as its bare number.
            If FClac.Label2.Text = "" Then
                SolOther.Text = Val(FClac.Text1.Text)
            Else
                SolOther.Text = -Val(FClac.Text1.Text)
            End If
        End If
        FClac.Dispose()
        BBarCode.Focus()
    End Sub

    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click
        On Error Resume Next
        Dim TF As New FrmKey
        TF.Text1.MaxLength = 255
        TF.Text1.Text = Customer.Text
        If TF.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The customer link is cleared before the lookup. An unmatched entry then stays as
            ' plain text in Customer with no code, number, discount or sale price.
            If NCustomer <> 0 Then Discount = 0 : TSale.Text = Users_SalePriceE
            NCustomer = 0
            CCode = ""
            Customer.Text = TF.Text1.Text
            ' An empty entry stops after the link is cleared, leaving Customer blank.
            If TF.Text1.Text <> "" Then
                Dim SetI As New DataSet
                ' The entry is matched against either Code or Nationality, and only rows with Mos
                ' = 1 count. When several rows match, only the first is used.
                Dim SKey As String = Replace(TF.Text1.Text, "'", "''")
                Read_To_DataSet("SELECT * FROM [ACC_A] Where ([Code] = '" & SKey & "' Or [Nationality] = '" & SKey & "') And [Mos] = 1", "ACC_A", SetI)
                If SetI.Tables("ACC_A").Rows.Count > 0 Then
                    CCode = SetI.Tables("ACC_A").Rows(0).Item("Code").ToString
                    NCustomer = SetI.Tables("ACC_A").Rows(0).Item("Number").ToString
                    Customer.Text = SetI.Tables("ACC_A").Rows(0).Item("Name").ToString
                    ' Discount is zeroed before the assignment, so under On Error Resume Next a
                    ' value that fails to convert leaves 0, not the previous customer's rate.
                    Discount = 0 : Discount = SetI.Tables("ACC_A").Rows(0).Item("Discount").ToString
                    TSale.Text = SetI.Tables("ACC_A").Rows(0).Item("TSale").ToString
                    ' KindR replaces SalesMan only when it has text, so a typed salesman stays for
                    ' a customer without one.
                    If SetI.Tables("ACC_A").Rows(0).Item("KindR").ToString <> "" Then SalesMan.Text = SetI.Tables("ACC_A").Rows(0).Item("KindR").ToString
                End If
                SetI.Clear()
            End If
        End If
        TF.Dispose()
        BBarCode.Focus()
    End Sub
End Class
