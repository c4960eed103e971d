' Event handlers for the main form that open secondary forms chosen by xLang, where 0 picks one
' variant of each form and any other value picks the other. The language menu flips the stored
' Lang value in the local Access database, then calls View_By_Lang and Read_Tools and rebuilds the
' window title. Hovering over Panel1 or Label1 pauses Timer2 until the pointer leaves.
' Double-clicking the panel does nothing until DataName is set; after that it shows a panel dialog
' and records Panel_Open.
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When Users_Check(10) is True the form opens modeless beside this one; otherwise it blocks as
    ''' a modal dialog.
    ''' </summary>
    Private Sub MenuZ8_Click(sender As Object, e As EventArgs) Handles MenuZ8.Click

        If xLang = 0 Then
            Dim Tausiyah As New FrmZAA8
            If Users_Check(10) = True Then
                Tausiyah.Show(Me)
            Else
                Tausiyah.ShowDialog(Me)
            End If

        Else
            Dim Tausiyah As New FrmZAE8
            If Users_Check(10) = True Then
                Tausiyah.Show(Me)
            Else
                Tausiyah.ShowDialog(Me)
            End If
        End If

    End Sub

    Private Sub MenuZ9_Click(sender As Object, e As EventArgs) Handles MenuZ9.Click

        If xLang = 0 Then
            Dim Tausiyah As New FrmZAA9
            If Users_Check(10) = True Then
                Tausiyah.Show(Me)
            Else
                Tausiyah.ShowDialog(Me)
            End If

        Else
            Dim Tausiyah As New FrmZAE9
            If Users_Check(10) = True Then
                Tausiyah.Show(Me)
            Else
                Tausiyah.ShowDialog(Me)
            End If
        End If

    End Sub

    Private Sub Panel1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles Panel1.MouseDoubleClick, Label1.MouseDoubleClick

        If DataName = "" Then
        ElseIf xLang = 0 Then

            Dim frm As New FrmPanelA
            frm.ShowDialog(Me)
            ' Set only after the modal dialog has closed.
            Panel_Open = True

        Else
            Dim frm As New FrmPanelE
            frm.ShowDialog(Me)
            Panel_Open = True
        End If

    End Sub

    Private Sub Panel1_MouseEnter(sender As Object, e As EventArgs) Handles Panel1.MouseEnter
        Timer2.Stop()
    End Sub

    Private Sub Panel1_MouseLeave(sender As Object, e As EventArgs) Handles Panel1.MouseLeave
        Timer2.Start()
    End Sub

    Private Sub Label1_MouseEnter(sender As Object, e As EventArgs) Handles Label1.MouseEnter
        Timer2.Stop()
    End Sub

    Private Sub Label1_MouseLeave(sender As Object, e As EventArgs) Handles Label1.MouseLeave
        Timer2.Start()
    End Sub

    Private Sub xLangMenu_Click(sender As Object, e As EventArgs) Handles xLangMenu.Click
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        If xLang = 0 Then
            ' Writes the opposite of the current xLang, so 0 becomes 1 and anything else becomes
            ' 0; with no Where clause every row of the table changes.
            Cmd.CommandText = "Update [ConnectionToServer] Set [Lang] = 1"
        Else
            Cmd.CommandText = "Update [ConnectionToServer] Set [Lang] = 0"
        End If
        Cmd.Connection = Cn
        Try
            Cmd.ExecuteNonQuery()
        Finally
            ' Closes the connection even if the update throws.
            Cn.Close()
        End Try

        View_By_Lang()
        Read_Tools()
        If DataName = "" Then
            Me.Text = LMessage(0)
        Else
            Me.Text = LMessage(0) & " < " & Users_UserName & " > - " & NameData
        End If

    End Sub

    Private Sub ToolStrip1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ToolStrip1.MouseDoubleClick

        If xLang = 0 Then
            FrmFixed1.ShowDialog()
        Else
            FrmFixed2.ShowDialog()
        End If
        Read_Tools()
    End Sub

End Class
