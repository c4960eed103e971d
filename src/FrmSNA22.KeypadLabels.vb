' Click handlers that open small entry dialogs, copy the result back onto the sale form and return
' focus to BBarCode. Label1 and Label2 use FrmCalc, which carries the digits in Text1 and a minus
' sign in Label2. For MVAT only, Label1 switches FrmCalc into a percentage mode. Label8 looks up a
' customer from typed text, and a double click on GroupBox1 rebuilds the group controls after
' FrmZNA1 closes. Each dialog is shown modally and then disposed.
Partial Public Class FrmSNA22
    Inherits System.Windows.Forms.Form

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        On Error Resume Next
        Dim OBJECT1 As New FrmCalc
        ' The sign travels apart from the digits: a negative MVAT sets Label2 to "-", and on
        ' return that sign is applied again to Val of Text1.
        If Val(MVAT.Text) < 0 Then OBJECT1.Label2.Text = "-" Else OBJECT1.Label2.Text = ""
        OBJECT1.Label1.Text = ""
        OBJECT1.Text1.Text = MVAT.Text
        If OBJECT1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If OBJECT1.Label1.Text = "" Then
                If OBJECT1.Label2.Text = "" Then
                    MVAT.Text = Val(OBJECT1.Text1.Text)
                Else
                    MVAT.Text = -Val(OBJECT1.Text1.Text)
                End If
            Else
                ' A non-empty Label1 means the entry is a percentage of Total; e.g. Total 200 with
                ' 15 entered gives 200*15/100 = 30, rounded to Users_Digits.
                If OBJECT1.Label2.Text = "" Then
                    MVAT.Text = Math.Round(((Val(Total.Text) * Val(OBJECT1.Text1.Text)) / 100), Users_Digits)
                Else
                    MVAT.Text = -Math.Round(((Val(Total.Text) * Val(OBJECT1.Text1.Text)) / 100), Users_Digits)
                End If
            End If
        End If
        OBJECT1.Dispose()
        BBarCode.Focus()
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        On Error Resume Next
        Dim OBJECT1 As New FrmCalc
        If Val(SolOther.Text) < 0 Then OBJECT1.Label2.Text = "-" Else OBJECT1.Label2.Text = ""
        OBJECT1.Label1.Text = ""
        OBJECT1.Text1.Text = SolOther.Text
        If OBJECT1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If OBJECT1.Label2.Text = "" Then
                SolOther.Text = Val(OBJECT1.Text1.Text)
            Else
                SolOther.Text = -Val(OBJECT1.Text1.Text)
            End If
        End If
        OBJECT1.Dispose()
        BBarCode.Focus()
    End Sub

    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click
        On Error Resume Next
        Dim OBJECT1 As New FrmKey
        OBJECT1.Text1.MaxLength = 255
        OBJECT1.Text1.Text = Customer.Text
        If OBJECT1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Reset before the lookup so that a failed search leaves no earlier customer code,
            ' number, discount or sale price attached. The typed text stays in Customer.
            If NCustomer <> 0 Then Discount = 0 : TSale.Text = Users_SalePrice
            NCustomer = 0
            CCode = ""
            Customer.Text = OBJECT1.Text1.Text
            If OBJECT1.Text1.Text <> "" Then
                Dim DSNT As New DataSet
                ' The typed text is matched against either Code or Nationality, but only among
                ' rows with Mos = 1. Quotes are doubled so the text stays inside the SQL literal,
                ' and only the first matching row is used.
                Call Read_To_DataSet("SELECT * FROM [ACC_A] Where ([Code] = '" & OBJECT1.Text1.Text.Replace("'", "''") & "' Or [Nationality] = '" & OBJECT1.Text1.Text.Replace("'", "''") & "') And [Mos] = 1", "ACC_A", DSNT)
                If DSNT.Tables("ACC_A").Rows.Count > 0 Then
                    CCode = DSNT.Tables("ACC_A").Rows(0).Item("Code").ToString
                    NCustomer = DSNT.Tables("ACC_A").Rows(0).Item("Number").ToString
                    Customer.Text = DSNT.Tables("ACC_A").Rows(0).Item("Name").ToString
                    ' Discount is zeroed first so it stays 0 if converting the stored value fails
                    ' under On Error Resume Next.
                    Discount = 0 : Discount = DSNT.Tables("ACC_A").Rows(0).Item("Discount").ToString
                    TSale.Text = DSNT.Tables("ACC_A").Rows(0).Item("TSale").ToString
                    ' SalesMan keeps its current text when the customer has no KindR value.
                    If DSNT.Tables("ACC_A").Rows(0).Item("KindR").ToString <> "" Then SalesMan.Text = DSNT.Tables("ACC_A").Rows(0).Item("KindR").ToString
                End If
                DSNT.Clear()
            End If
        End If
        OBJECT1.Dispose()
        BBarCode.Focus()
    End Sub

    Private Sub GroupBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox1.MouseDoubleClick
        Dim F As New FrmZNA1
        F.ShowDialog(Me)
        F.Dispose()
        ' Every group control is disposed and the list emptied before Read_Groups refills it, so
        ' the new set is not added beside the old one.
        For x As Integer = 0 To GroupList.Count - 1
            GroupList(x).Dispose()
        Next
        GroupList.Clear()
        Call Read_Groups()
    End Sub

End Class
