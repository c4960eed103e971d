' Lets the sales form's VAT, other-amount and customer fields be edited through modal keypad
' dialogs, and re-reads the item groups after a group dialog closes. The FrmCalc round trip uses
' two of that dialog's labels as flags: Label2 holding "-" makes the returned number negative, and
' a non-empty Label1 turns the VAT entry into a percentage of Total. The customer handler takes
' text from FrmKey and looks it up in ACC_A. It then resets or loads the shared customer state
' (NCustomer, CCode, Discount, TSale). Every handler except the group one returns focus to
' BBarCode afterwards.
Partial Public Class FrmSNE22
    Inherits System.Windows.Forms.Form

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        On Error Resume Next
        Dim frm As New FrmCalc
        ' The dialog's sign flag is seeded from the current value, so a negative VAT reopens with
        ' "-" set and the typed digits stay positive.
        If Val(MVAT.Text) < 0 Then
            frm.Label2.Text = "-"
        Else
            frm.Label2.Text = ""
        End If
        frm.Label1.Text = ""
        frm.Text1.Text = MVAT.Text
        If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' An empty Label1 on return means the number is the VAT amount itself; otherwise it is
            ' a rate applied to Total.
            If frm.Label1.Text = "" Then
                If frm.Label2.Text = "" Then
                    MVAT.Text = Val(frm.Text1.Text)
                Else
                    MVAT.Text = -Val(frm.Text1.Text)
                End If
            Else
                If frm.Label2.Text = "" Then
                    ' Example: Total 200 and an entry of 15 give 200 * 15 / 100 = 30, rounded to
                    ' Users_Digits places.
                    MVAT.Text = Math.Round(Val(Total.Text) * Val(frm.Text1.Text) / 100, Users_Digits)
                Else
                    MVAT.Text = -Math.Round(Val(Total.Text) * Val(frm.Text1.Text) / 100, Users_Digits)
                End If
            End If
        End If
        frm.Dispose()
        BBarCode.Focus()
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        On Error Resume Next
        Dim frm As New FrmCalc
        If Val(SolOther.Text) < 0 Then
            frm.Label2.Text = "-"
        Else
            frm.Label2.Text = ""
        End If
        frm.Label1.Text = ""
        frm.Text1.Text = SolOther.Text
        If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If frm.Label2.Text = "" Then
                SolOther.Text = Val(frm.Text1.Text)
            Else
                SolOther.Text = -Val(frm.Text1.Text)
            End If
        End If
        frm.Dispose()
        BBarCode.Focus()
    End Sub

    Private Sub GroupBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox1.MouseDoubleClick
        Dim A As New FrmZNE1
        A.ShowDialog(Me)
        A.Dispose()
        ' The existing group controls are disposed and the list is emptied before Read_Groups
        ' rebuilds it, so edits made in FrmZNE1 show without leaving stale controls behind.
        For J As Integer = 0 To GroupList.Count - 1
            GroupList(J).Dispose()
        Next
        GroupList.Clear()
        Read_Groups()
    End Sub

    Private Sub Label8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label8.Click
        On Error Resume Next
        Dim frm As New FrmKey
        Dim xx As New DataSet
        frm.Text1.MaxLength = 255
        frm.Text1.Text = Customer.Text
        If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Cleared before the lookup so an empty entry or an unmatched one leaves no previous
            ' customer's code, number, discount or sale price behind.
            If NCustomer <> 0 Then Discount = 0 : TSale.Text = Users_SalePriceE
            NCustomer = 0
            CCode = ""
            Customer.Text = frm.Text1.Text
            If frm.Text1.Text = "" Then
            Else
                ' A match on either Code or Nationality counts, only among rows with Mos = 1;
                ' single quotes in the entry are doubled so they stay inside the SQL literal.
                Read_To_DataSet("SELECT * FROM [ACC_A] Where ([Code] = '" & Replace(frm.Text1.Text, "'", "''") & "' Or [Nationality] = '" & Replace(frm.Text1.Text, "'", "''") & "') And [Mos] = 1", "ACC_A", xx)
                ' When several accounts match, only the first returned row is used; when none
                ' match, the typed text stays as the customer name with number 0 and no code.
                If xx.Tables("ACC_A").Rows.Count > 0 Then
                    CCode = xx.Tables("ACC_A").Rows(0)("Code").ToString
                    NCustomer = xx.Tables("ACC_A").Rows(0)("Number").ToString
                    Customer.Text = xx.Tables("ACC_A").Rows(0)("Name").ToString
                    Discount = 0 : Discount = xx.Tables("ACC_A").Rows(0)("Discount").ToString
                    TSale.Text = xx.Tables("ACC_A").Rows(0)("TSale").ToString
                    ' The salesman is replaced only when the account has a KindR value, so an
                    ' empty one keeps the current salesman.
                    If xx.Tables("ACC_A").Rows(0)("KindR").ToString <> "" Then
                        SalesMan.Text = xx.Tables("ACC_A").Rows(0)("KindR").ToString
                    End If
                End If
                xx.Clear()
            End If
        End If
        frm.Dispose()
        BBarCode.Focus()
    End Sub

End Class
