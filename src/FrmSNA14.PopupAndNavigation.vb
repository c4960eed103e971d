' Handles the voucher form's small interactions: a key filter for numeric fields, a right-click
' menu that opens related account or item forms, report printing, and record navigation.
' FillDataSetAndView loads into Id_Number the Stock_F numbers the user may browse. The Move
' buttons then select an entry, copy it into NumRec and reload the card through Fill_Card. The
' popup and child forms receive their context through shared variables set just before they are
' shown.
Partial Public Class FrmSNA14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lets through only backspace (8), minus (45), dot (46) and digits 0–9. Every other key is
    ''' swallowed for all the amount fields listed.
    ''' </summary>
    Private Sub SolM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolM.KeyPress, SolD.KeyPress, SolH.KeyPress, SolOther.KeyPress, Discount.KeyPress, PayTime.KeyPress
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Right-clicking the customer label opens the popup with only the account entries visible.
    ''' T_NumRec and tCode pass the customer to the form chosen next. Nothing happens when no
    ''' customer is set.
    ''' </summary>
    Private Sub Label11_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label11.MouseDown
        If NumCode = 0 Then Exit Sub
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            EditAC.Visible = True : MoveAC.Visible = True
            Edit_E.Visible = False : Move_E.Visible = False
            ToolStripMenuItem1.Visible = False : ToolStripSeparator12.Visible = True
            ToolStripMenuItem2.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = NumCode : tCode = SCode.Text
        End If
    End Sub

    ''' <summary>
    ''' New_Edit(0), Is_Save(0) and GSearch(0) are reset before FrmANA1 opens. Users_Check(10)
    ''' chooses a modeless window, otherwise a modal dialog.
    ''' </summary>
    Private Sub EditAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditAC.Click
        On Error Resume Next
        Dim FRM As New FrmANA1

        New_Edit(0) = Users_CheckL(2)

        Is_Save(0) = False : GSearch(0) = ""
        If Users_Check(10) = True Then
            FRM.Show(Me)
        Else
            FRM.ShowDialog(Me)
        End If
    End Sub

    Private Sub MoveAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        Dim FRM As New FrmIAA1
        If Users_Check(10) = True Then
            FRM.Show(Me)
        Else
            FRM.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Uses slots 3 and 1 of the shared arrays for FrmANA6, with New_Edit(3) taken from permission
    ''' 12.
    ''' </summary>
    Private Sub Edit_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        Dim FRM As New FrmANA6

        Is_Save(3) = False : GSearch(1) = "" : New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) = True Then
            FRM.Show(Me)
        Else
            FRM.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' tMensure and tColor are emptied before FrmBAA44 opens.
    ''' </summary>
    Private Sub Move_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Move_E.Click
        Dim FRM As New FrmBAA44
        tMensure = "" : tColor = ""
        If Users_Check(10) = True Then
            FRM.Show(Me)
        Else
            FRM.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Only a stored voucher prints. It loads the header and its journal lines with nonzero
    ''' amounts, ordered by date and number, for report 55.
    ''' </summary>
    Private Sub Label21_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label21.Click
        On Error Resume Next
        If NumRec = 0 Then Exit Sub
        Read_To_DataSet("SELECT * FROM Stock_F Where [Number] = " & NumRec, "Stock_F", DS)
        Read_To_DataSet("SELECT * FROM ACC_D_E Where [Type] = 0 And [NumDoc] = " & NumRec & " And (E_Maden + E_Daen) <> 0 Order By E_Date, [Number]", "ACC_D_E", DS)
        ClassReportA.Print_Crystal(DS, 55, True)
        DS.Clear()
    End Sub

    Private Sub Label40_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label40.Click
        If NumRec = 0 Then Exit Sub
        Dim FRM As New FrmSEA3
        ' The voucher number and date are passed through tNumInv and F_Date, with CardG_SP set,
        ' and the form opens modally.
        tNumInv = NumRec : F_Date = SDate.Value : CardG_SP = True : FRM.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' With no stored voucher, the navigation panel is hidden and the grid is moved to top 179 and
    ''' grown by 25. Otherwise the query is built once into GSearch(3) for this NoInv, narrowed by
    ''' permissions 56–58.
    ''' </summary>
    Private Sub FillDataSetAndView()
        On Error Resume Next
        Dim I, NR As Integer
        If NumRec = 0 Then
            FlowLayoutPanel1.Visible = False : DG.Top = 179 : DG.Height = DG.Height + 25 : Exit Sub
        End If
        Id_Number.Sorted = False
        If GSearch(3) = "" Then
            GSearch(3) = "SELECT Number FROM Stock_F Where NoInv = '" & Replace(NoInv, "'", "''") & "'"
            ' The boolean literal differs by engine: SQL Server gets 'False' as a string, other
            ' engines get a bare False.
            If Users_CheckL(56) = False And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = 'False'"
            If Users_CheckL(56) = False And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = False"
            If Users_CheckL(57) = False And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = 'False'"
            If Users_CheckL(57) = False And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = False"
            If Users_CheckL(58) = False And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = 'True'"
            If Users_CheckL(58) = False And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = True"
            GSearch(3) = GSearch(3) & " Order By Date, NumB"
        End If
        Read_To_DataSet(GSearch(3), "Stock_F", DS)
        ' NR keeps the list index of the current NumRec, so the list opens on the voucher being
        ' shown.
        For I = 0 To DS.Tables("Stock_F").Rows.Count - 1
            Id_Number.Items.Add(DS.Tables("Stock_F").Rows(I)("Number").ToString)
            If NumRec = DS.Tables("Stock_F").Rows(I)("Number").ToString Then
                NR = I
            End If
        Next I
        DS.Clear()
        Id_Number.SelectedIndex = NR
    End Sub

    Private Sub ShowPosition()
        ' Shows a one-based position, for example "3  Of  10".
        SFindText.Text = CStr(Id_Number.SelectedIndex + 1) & "  Of  " & CStr(Id_Number.Items.Count)
    End Sub

    Private Sub MoveFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveFirst.Click
        If Id_Number.Items.Count = 0 Then Exit Sub
        Id_Number.SelectedIndex = 0
        ShowPosition()
        ' The selected number becomes NumRec, and Fill_Card(True) reloads the form from it.
        NumRec = Id_Number.Text
        Call Fill_Card(True)
    End Sub

    Private Sub MovePrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovePrevious.Click
        If Id_Number.SelectedIndex > 0 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex - 1
            ShowPosition()
            NumRec = Id_Number.Text
            Call Fill_Card(True)
        End If
    End Sub

    Private Sub MoveNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveNext.Click
        ' The list is moved only while a later entry exists, so the last entry stays selected.
        If Id_Number.SelectedIndex < Id_Number.Items.Count - 1 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex + 1
            ShowPosition()
            NumRec = Id_Number.Text
            Call Fill_Card(True)
        End If
    End Sub

    Private Sub MoveLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveLast.Click
        Id_Number.SelectedIndex = Id_Number.Items.Count - 1
        ShowPosition()
        NumRec = Id_Number.Text
        Call Fill_Card(True)
    End Sub
End Class
