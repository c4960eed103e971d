Imports MiniExcelLibs

''' <summary>
''' Shows the first sheet of a spreadsheet file in DG (its first row gives the captions); Import
''' closes with Yes, and the statement then takes DG's rows into its own grid.
''' </summary>
Public Class FrmExcelA
    Inherits Form
    ''' <summary>
    ''' Public so the caller can read the rows after the dialog returns Yes.
    ''' </summary>
    Public DG As New DataGridView
    Friend File_Box As New TextBox, Browse_Button As New Button, Open_Button As New Button, Yes_Button As New Button, Cancel_Button As New Button

    Public Sub New()
        Me.New("استيراد من Excel", "عرض", "استيراد", "إلغاء", RightToLeft.Yes)
    End Sub

    ''' <summary>
    ''' The shared layout. The parameterless constructors pass the language texts and direction.
    ''' </summary>
    Protected Sub New(ByVal Title As String, ByVal OpenText As String, ByVal YesText As String, ByVal CancelText As String, ByVal RTL As RightToLeft)
        Text = Title : RightToLeft = RTL : RightToLeftLayout = (RTL = RightToLeft.Yes)
        StartPosition = FormStartPosition.CenterParent : ShowInTaskbar = False : MinimizeBox = False
        ClientSize = New Size(640, 420)
        Dim Top As New Panel With {.Dock = DockStyle.Top, .Height = 44}
        File_Box.Bounds = New Rectangle(10, 10, 300, 24)
        Browse_Button.Text = "..." : Browse_Button.Bounds = New Rectangle(315, 9, 35, 26)
        Open_Button.Text = OpenText : Open_Button.Bounds = New Rectangle(360, 9, 80, 26)
        Yes_Button.Text = YesText : Yes_Button.Bounds = New Rectangle(450, 9, 80, 26)
        Cancel_Button.Text = CancelText : Cancel_Button.Bounds = New Rectangle(540, 9, 80, 26)
        ' Yes and Cancel close the dialog through DialogResult alone, and Escape maps to Cancel.
        ' Yes closes even when no file has been shown.
        Yes_Button.DialogResult = DialogResult.Yes : Cancel_Button.DialogResult = DialogResult.Cancel : CancelButton = Cancel_Button
        AddHandler Browse_Button.Click, AddressOf Browse_Click
        AddHandler Open_Button.Click, AddressOf Open_Click
        Top.Controls.AddRange({File_Box, Open_Button, Yes_Button, Cancel_Button, Browse_Button})
        ' With no new-row line, DG's rows are only the file's data.
        DG.Dock = DockStyle.Fill : DG.AllowUserToAddRows = False
        ' DG is added before Top, so Top docks first and Fill takes the space below it.
        Controls.AddRange({DG, Top})
    End Sub

    Private Sub Browse_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using Dlg As New OpenFileDialog With {.Filter = "Excel (*.xlsx)|*.xlsx"}
            If Dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            File_Box.Text = Dlg.FileName
        End Using
        ' A cancelled dialog exits above and leaves both the path and the grid unchanged.
        Open_Click(sender, e)
    End Sub

    Private Sub Open_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' useHeaderRow makes the first row's cells the column names. On failure the message is
            ' shown and the grid keeps what it had.
            DG.DataSource = MiniExcel.QueryAsDataTable(File_Box.Text, useHeaderRow:=True)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, STitle)
        End Try
    End Sub
End Class

''' <summary>The English FrmExcelA.</summary>
Public Class FrmExcelE
    Inherits FrmExcelA

    Public Sub New()
        MyBase.New("Import From Excel", "Open", "Import", "Cancel", RightToLeft.No)
    End Sub
End Class
