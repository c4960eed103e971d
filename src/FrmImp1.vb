''' <summary>
''' Backs up the open database to the file in the box, or restores it from there (MenuF5): a MySQL
''' database as SQL statements, an Access file as a compacted copy, SQL Server by SMO. The box
''' starts at BackUp\(database)_(ddMMyyyy).BAK beside the program, as the daily backup names it.
''' </summary>
Public Class FrmImp1
    Inherits Form
    ''' <summary>
    ''' File_Box holds the one path that both BackUp_Click and Restore_Click act on; VisibleChanged
    ''' resets it and Browse_Click replaces it.
    ''' </summary>
    Friend File_Box As New TextBox, Browse_Button As New Button, BackUp_Button As New Button, Restore_Button As New Button, Close_Button As New Button

    Public Sub New()
        StartPosition = FormStartPosition.CenterParent : ShowInTaskbar = False
        FormBorderStyle = FormBorderStyle.FixedDialog : MaximizeBox = False : MinimizeBox = False
        ClientSize = New Size(400, 95)
        File_Box.Bounds = New Rectangle(10, 15, 340, 24)
        Browse_Button.Text = "..." : Browse_Button.Bounds = New Rectangle(355, 14, 35, 26)
        BackUp_Button.Bounds = New Rectangle(30, 55, 100, 28)
        Restore_Button.Bounds = New Rectangle(150, 55, 100, 28)
        Close_Button.Bounds = New Rectangle(270, 55, 100, 28)
        Close_Button.DialogResult = DialogResult.Cancel : CancelButton = Close_Button
        AddHandler Browse_Button.Click, AddressOf Browse_Click
        AddHandler BackUp_Button.Click, AddressOf BackUp_Click
        AddHandler Restore_Button.Click, AddressOf Restore_Click
        Controls.AddRange({File_Box, BackUp_Button, Restore_Button, Close_Button, Browse_Button})
    End Sub

    ''' <summary>
    ''' MenuF5 shows the same FrmImp1 instance each time, so the title, direction, captions and path
    ''' are set whenever the form becomes visible rather than in New. This lets a language change
    ''' between showings take effect.
    ''' </summary>
    Private Sub Me_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Exit Sub
        ' The menu caption writes a literal ampersand as "&&"; a form title shows the text as it
        ' is, so the pair becomes one ampersand.
        Text = FrmMain.MenuF5.Text.Replace("&&", "&")
        RightToLeft = If(xLang = 0, RightToLeft.Yes, RightToLeft.No) : RightToLeftLayout = (xLang = 0)
        BackUp_Button.Text = If(xLang = 0, "نسخ احتياطي", "BackUp")
        Restore_Button.Text = If(xLang = 0, "استعادة", "Restore")
        Close_Button.Text = If(xLang = 0, "إغلاق", "Close")
        ' A path picked with Browse is lost at the next showing. For a database named Shop the box
        ' ends in BackUp\Shop_ followed by day, month and four-digit year, then .BAK.
        File_Box.Text = Application.StartupPath & "\BackUp\" & NameData & "_" & Format(Now, "ddMMyyyy") & ".BAK"
    End Sub

    Private Sub Browse_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' CheckFileExists is False so an open dialog can also name a backup file that does not
        ' exist yet; the second filter entry shows every file.
        Using Dlg As New OpenFileDialog With {.Filter = "BackUp (*.BAK)|*.BAK|*.*|*.*", .CheckFileExists = False, .FileName = File_Box.Text}
            If Dlg.ShowDialog(Me) = DialogResult.OK Then File_Box.Text = Dlg.FileName
        End Using
    End Sub

    ' Database_BackUp writes over no file: the user is asked first, then the old copy goes.
    Private Sub BackUp_Click(ByVal sender As Object, ByVal e As EventArgs)
        If MsgBox(LMessage(15), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) <> MsgBoxResult.Yes Then Exit Sub
        Cursor = Cursors.WaitCursor
        ' CreateDirectory does nothing when the folder already exists, so the first backup into
        ' BackUp\ needs no extra step.
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(File_Box.Text))
        If IO.File.Exists(File_Box.Text) Then IO.File.Delete(File_Box.Text)
        ' Database_BackUp returns True on failure; the success message shows only when it returns
        ' False.
        Dim Failed As Boolean = Database_BackUp(File_Box.Text)
        Cursor = Cursors.Default
        If Not Failed Then MsgBox(LMessage(9), MsgBoxStyle.Information, STitle)
    End Sub

    Private Sub Restore_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The file must exist before the user is asked to confirm, so a missing backup stops here
        ' with message 14.
        If Not IO.File.Exists(File_Box.Text) Then MsgBox(LMessage(14), MsgBoxStyle.Exclamation, STitle) : Exit Sub
        If MsgBox(LMessage(22), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) <> MsgBoxResult.Yes Then Exit Sub
        Cursor = Cursors.WaitCursor
        Dim Failed As Boolean = Database_Restore(File_Box.Text)
        Cursor = Cursors.Default
        If Not Failed Then MsgBox(LMessage(10), MsgBoxStyle.Information, STitle)
    End Sub
End Class
