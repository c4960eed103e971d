Imports MiniExcelLibs

''' <summary>
''' Writes grid DG (set before ShowDialog) to the spreadsheet file named in the box: its visible
''' columns in the order shown, under their captions, one sheet row a grid row.
''' </summary>
Public Class ExpExcelA
    Inherits Form
    ''' <summary>
    ''' Export_Click reads DG only when the button is pressed, so it has to be set before the dialog
    ''' is shown.
    ''' </summary>
    Public DG As DataGridView
    Friend File_Box As New TextBox, Browse_Button As New Button, Export_Button As New Button, Cancel_Button As New Button
    ''' <summary>
    ''' Shown after a successful save; ExpExcelE replaces it once the base constructor has run.
    ''' </summary>
    Protected Done_Text As String = "تم التصدير بنجاح"

    Public Sub New()
        ' The parameterless form is the Arabic, right-to-left dialog; ExpExcelE passes English
        ' texts and RightToLeft.No to the protected constructor instead.
        Me.New("تصدير إلى Excel", "تصدير", "إلغاء", RightToLeft.Yes)
    End Sub

    Protected Sub New(ByVal Title As String, ByVal ExportText As String, ByVal CancelText As String, ByVal RTL As RightToLeft)
        ' RightToLeftLayout is on only for RightToLeft.Yes, and then the fixed bounds below are
        ' mirrored, so the browse button at x 315 shows at the left edge.
        Text = Title : RightToLeft = RTL : RightToLeftLayout = (RTL = RightToLeft.Yes)
        FormBorderStyle = FormBorderStyle.FixedDialog : MaximizeBox = False : MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent : ShowInTaskbar = False
        ClientSize = New Size(360, 95)
        File_Box.Bounds = New Rectangle(10, 15, 300, 24)
        Browse_Button.Text = "..." : Browse_Button.Bounds = New Rectangle(315, 14, 35, 26)
        Export_Button.Text = ExportText : Export_Button.Bounds = New Rectangle(90, 55, 80, 28)
        Cancel_Button.Text = CancelText : Cancel_Button.Bounds = New Rectangle(190, 55, 80, 28)
        ' The button's DialogResult closes the modal dialog with Cancel, and CancelButton lets
        ' Escape press it too.
        Cancel_Button.DialogResult = DialogResult.Cancel : CancelButton = Cancel_Button
        AddHandler Browse_Button.Click, AddressOf Browse_Click
        AddHandler Export_Button.Click, AddressOf Export_Click
        Controls.AddRange({File_Box, Export_Button, Cancel_Button, Browse_Button})
        ' The box starts at Excel.xlsx in the user's Documents folder, so Export works without
        ' browsing.
        File_Box.Text = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Excel.xlsx")
    End Sub

    Private Sub Browse_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' FileName seeds the dialog with the current path; cancelling leaves the box unchanged.
        Using Dlg As New SaveFileDialog With {.Filter = "Excel (*.xlsx)|*.xlsx", .FileName = File_Box.Text}
            If Dlg.ShowDialog(Me) = DialogResult.OK Then File_Box.Text = Dlg.FileName
        End Using
    End Sub

    Private Sub Export_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Cursor = Cursors.WaitCursor
            ' overwriteFile True replaces an existing file of that name instead of failing on it.
            MiniExcel.SaveAs(File_Box.Text, Grid_Table(DG), excelType:=ExcelType.XLSX, overwriteFile:=True)
            Cursor = Cursors.Default
            MsgBox(Done_Text, MsgBoxStyle.Information, STitle)
            ' Setting DialogResult closes the modal form; after a failure it stays open so the
            ' path can be changed and tried again.
            DialogResult = DialogResult.OK
        Catch ex As Exception
            ' The cursor is reset here as well, since a throwing SaveAs skips the reset on the
            ' success path.
            Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Critical, STitle)
        End Try
    End Sub

    ''' <summary>The visible columns of Grid as shown; a caption used twice gets a space more.</summary>
    Friend Shared Function Grid_Table(ByVal Grid As DataGridView) As DataTable
        Dim T As New DataTable
        ' Ordering by DisplayIndex gives the on-screen column order, which can differ from the
        ' order of the Columns collection after the user drags columns.
        Dim Cols = Grid.Columns.Cast(Of DataGridViewColumn).Where(Function(C) C.Visible).OrderBy(Function(C) C.DisplayIndex).ToList
        For Each C As DataGridViewColumn In Cols
            Dim Name As String = C.HeaderText
            ' DataTable column names must be unique, so a repeated caption grows by one space per
            ' repeat: "Qty", "Qty", "Qty" become "Qty", "Qty " and "Qty  ".
            While T.Columns.Contains(Name) : Name &= " " : End While
            ' Typed as Object so each cell value goes to the sheet with its own type, not as text.
            T.Columns.Add(Name, GetType(Object))
        Next
        For Each R As DataGridViewRow In Grid.Rows
            ' Raw Value is written, not FormattedValue, and the grid's blank new-entry row is
            ' skipped.
            If Not R.IsNewRow Then T.Rows.Add(Cols.Select(Function(C) R.Cells(C.Index).Value).ToArray)
        Next
        Return T
    End Function
End Class

''' <summary>The English ExpExcelA.</summary>
Public Class ExpExcelE
    Inherits ExpExcelA

    Public Sub New()
        MyBase.New("Export To Excel", "Export", "Cancel", RightToLeft.No)
        ' Assigned after MyBase.New, so it overrides the Arabic default set by the field
        ' initializer.
        Done_Text = "Exported ..."
    End Sub
End Class
