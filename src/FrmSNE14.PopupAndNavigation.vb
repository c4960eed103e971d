' Handles the numeric-only key filter, the right-click popup menu that opens related forms,
' printing a document's payment movements, and record-to-record navigation for this form.
' Navigation goes through the hidden list Id_Number. FillDataSetAndView fills it with the record
' numbers that share the current NoInv. Each Move button changes its selection, copies the
' selected number into NumRec and reloads the screen through Fill_Card(True). The popup handlers
' set shared values such as New_Edit, Is_Save and GSearch before opening the target form.
Imports ADODB
Partial Public Class FrmSNE14
    Inherits System.Windows.Forms.Form

#Region " الاعمال الكودنك  "

    ''' <summary>
    ''' Allows only backspace (8), minus (45), the decimal point (46) and the digits 0–9 (48–57);
    ''' any other key is swallowed. VB's And binds tighter than Or, so the digit range test groups
    ''' correctly.
    ''' </summary>
    Private Sub SolM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolM.KeyPress, PayTime.KeyPress, Discount.KeyPress, SolH.KeyPress, SolOther.KeyPress, SolD.KeyPress
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

#End Region

#Region " PopupMenu "
    ''' <summary>
    ''' Does nothing until a party code is loaded (NumCode not 0).
    ''' </summary>
    Private Sub Label11_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label11.MouseDown
        If NumCode = 0 Then Return
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' In this menu the account items are shown and the item-level Edit_E/Move_E entries
            ' are hidden.
            EditAC.Visible = True : MoveAC.Visible = True
            Edit_E.Visible = False : Move_E.Visible = False
            ToolStripMenuItem1.Visible = False : ToolStripSeparator12.Visible = True
            ToolStripMenuItem2.Visible = False
            Me.PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' Records the current party's number and code in shared variables.
            T_NumRec = NumCode : tCode = SCode.Text
        End If
    End Sub

    Private Sub EditAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditAC.Click
        On Error Resume Next
        Dim frm As New FrmANE1
        ' Sets up the shared slot 0 state before the edit form is opened: the edit permission
        ' comes from Users_CheckL(2), the saved flag is cleared and the search text is emptied.
        New_Edit(0) = Users_CheckL(2) : Is_Save(0) = False : GSearch(0) = ""
        ' When Users_Check(10) is set, the form opens modeless so this form stays usable;
        ' otherwise it blocks as a dialog. The other popup handlers follow the same rule.
        If Users_Check(10) Then
            frm.Show(Me)
        Else
            frm.ShowDialog(Me)
        End If
    End Sub

    Private Sub MoveAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        Dim frm As New FrmIAE1
        If Users_Check(10) Then
            frm.Show(Me)
        Else
            frm.ShowDialog(Me)
        End If
    End Sub
    Private Sub Edit_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        ' Same pattern as EditAC_Click, but uses slot 3 of Is_Save/New_Edit and slot 1 of GSearch,
        ' with permission Users_CheckL(12).
        Dim frm As New FrmANE6 : Is_Save(3) = False
        GSearch(1) = "" : New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) Then
            frm.Show(Me)
        Else
            frm.ShowDialog(Me)
        End If
    End Sub

    Private Sub Move_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Move_E.Click
        Dim frm As New FrmBAE44
        ' Clears tMensure and tColor before the form opens.
        tMensure = "" : tColor = ""
        If Users_Check(10) Then
            frm.Show(Me)
        Else
            frm.ShowDialog(Me)
        End If
    End Sub
#End Region

#Region " حركة المدفوعات   "
    Private Sub Label21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label21.Click
        On Error Resume Next
        If NumRec = 0 Then Exit Sub
        ' Loads the document header and its accounting lines into DS, then prints report 155 from
        ' them. Only lines of Type 0 for this document with a non-zero debit+credit are loaded, in
        ' date then number order. DS.Clear afterwards empties every table so the next read starts
        ' clean.
        Read_To_DataSet("SELECT * FROM Stock_F Where [Number] = " & NumRec, "Stock_F", DS)

        Read_To_DataSet("SELECT * FROM ACC_D_E Where [Type] = 0 And [NumDoc] = " & NumRec & " And (E_Maden + E_Daen) <> 0 Order By E_Date, [Number]", "ACC_D_E", DS)
        Print_Crystal(DS, 155, True)
        DS.Clear()
    End Sub
#End Region

#Region " Fill  "
    Private Sub Label40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label40.Click
        If NumRec = 0 Then Exit Sub
        Dim MF As New FrmSEE3
        ' Passes the current record number and document date to FrmSEE3 through shared variables
        ' before showing it modally.
        tNumInv = NumRec
        F_Date = SDate.Value : CardG_SP = True
        MF.ShowDialog(Me)
    End Sub

    Private Sub FillDataSetAndView()
        On Error Resume Next
        Dim K As Integer = 0
        ' With no saved record there is nothing to navigate. The navigation panel is hidden and
        ' the grid moves up to 179, growing by 25 to fill the space.
        If NumRec = 0 Then
            FlowLayoutPanel1.Visible = False : DG.Top = 179 : DG.Height = DG.Height + 25
            Exit Sub
        End If
        ' Unsorted, so items keep the query's Date, NumB order and the index matches the record
        ' sequence.
        Id_Number.Sorted = False
        ' The query is built only when GSearch(3) is empty; otherwise the stored text is reused as
        ' is.
        If GSearch(3) = "" Then
            ' Quotes in NoInv are doubled so the value stays a single SQL string literal.
            GSearch(3) = "SELECT Number FROM Stock_F Where NoInvE = '" & Replace(NoInv, "'", "''") & "'"
            ' Boolean columns are compared with the text 'False'/'True' on SQL Server and with
            ' bare boolean literals on other databases.
            If Not Users_CheckL(56) And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = 'False'"
            If Not Users_CheckL(56) And Not DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = False"
            If Not Users_CheckL(57) And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = 'False'"
            If Not Users_CheckL(57) And Not DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = False"
            If Not Users_CheckL(58) And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = 'True'"
            If Not Users_CheckL(58) And Not DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = True"
            GSearch(3) = GSearch(3) & " Order By Date, NumB"
        End If
        Read_To_DataSet(GSearch(3), "Stock_F", DS)
        For I As Integer = 0 To DS.Tables("Stock_F").Rows.Count - 1
            Id_Number.Items.Add(DS.Tables("Stock_F").Rows(I)("Number").ToString)
            ' Remembers which row holds the current record; K stays 0, the first item, when it is
            ' not found.
            If NumRec = DS.Tables("Stock_F").Rows(I)("Number").ToString Then : K = I : End If
        Next
        DS.Clear()
        Id_Number.SelectedIndex = K
    End Sub

    Private Sub ShowPosition()
        ' SelectedIndex is zero-based, so index 2 of 5 items shows "3  Of  5".
        SFindText.Text = Id_Number.SelectedIndex + 1 & "  Of  " & Id_Number.Items.Count
    End Sub

    Private Sub MoveFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveFirst.Click
        If Id_Number.Items.Count = 0 Then Exit Sub
        Id_Number.SelectedIndex = 0 : ShowPosition()
        ' Each move copies the chosen number into NumRec and reloads the record through
        ' Fill_Card(True).
        NumRec = Id_Number.Text : Fill_Card(True)
    End Sub

    Private Sub MovePrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovePrevious.Click
        ' Moves only when not already on the first item; MoveNext likewise stops at the last.
        If Id_Number.SelectedIndex > 0 Then
            Id_Number.SelectedIndex -= 1 : ShowPosition()
            NumRec = Id_Number.Text : Fill_Card(True)
        End If
    End Sub

    Private Sub MoveNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveNext.Click
        If Id_Number.SelectedIndex < Id_Number.Items.Count - 1 Then
            Id_Number.SelectedIndex += 1 : ShowPosition()
            NumRec = Id_Number.Text : Fill_Card(True)
        End If
    End Sub

    Private Sub MoveLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveLast.Click
        Id_Number.SelectedIndex = Id_Number.Items.Count - 1 : ShowPosition()
        NumRec = Id_Number.Text : Fill_Card(True)
    End Sub
#End Region
End Class
