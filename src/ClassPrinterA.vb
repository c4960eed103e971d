Imports System.Drawing.Printing

''' <summary>
''' Prints a list's grid as it is shown: Header above, the visible columns with their captions and
''' rows, Footer below the last row, over as many pages as it takes. The print preview comes
''' first (drawn here: it needs no printer); its button prints. Arabic (xLang = 0) runs right to left.
''' </summary>
Public Class ClassPrinterA
    Private Shared Grid As DataGridView
    Private Shared NextRow As Integer

    Public Shared Sub Print_DataGridView(ByVal DG As DataGridView)
        Using Preview As New Form, Doc As PrintDocument = Document(DG)
            Preview.Text = Header : Preview.WindowState = FormWindowState.Maximized : Preview.ShowInTaskbar = False
            Dim Sheets As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.Gray}
            For Each Page As Bitmap In Pages(DG)
                Sheets.Controls.Add(New PictureBox With {.Image = Page, .SizeMode = PictureBoxSizeMode.AutoSize})
            Next
            Dim Print_Button As New Button With {.Text = If(xLang = 0, "طباعة", "Print"), .Dock = DockStyle.Top}
            AddHandler Print_Button.Click, Sub() Print(Doc)
            Preview.Controls.AddRange({Sheets, Print_Button})
            Preview.ShowDialog()
        End Using
    End Sub

    ''' <summary>The pages of DG drawn as A4 sheets at 100 dots an inch, for the preview.</summary>
    Friend Shared Function Pages(ByVal DG As DataGridView) As List(Of Bitmap)
        Grid = DG : NextRow = 0
        Pages = New List(Of Bitmap)
        Do
            Dim Sheet As New Bitmap(827, 1169)
            Sheet.SetResolution(100, 100)
            Dim E As PrintPageEventArgs
            Using G As Graphics = Graphics.FromImage(Sheet)
                G.Clear(Color.White)
                E = New PrintPageEventArgs(G, New Rectangle(50, 50, 727, 1069), New Rectangle(0, 0, 827, 1169), Nothing)
                Print_Page(Nothing, E)
            End Using
            Pages.Add(Sheet)
            If Not E.HasMorePages Then Exit Do
        Loop
    End Function

    Private Shared Sub Print(ByVal Doc As PrintDocument)
        Try
            Using Dlg As New PrintDialog With {.Document = Doc, .UseEXDialog = True}
                If Dlg.ShowDialog() = DialogResult.OK Then Doc.Print()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, STitle)
        End Try
    End Sub

    ''' <summary>The document that prints DG.</summary>
    Private Shared Function Document(ByVal DG As DataGridView) As PrintDocument
        Dim Doc As New PrintDocument With {.DocumentName = Header}
        AddHandler Doc.BeginPrint, Sub()
                                       Grid = DG : NextRow = 0
                                   End Sub
        AddHandler Doc.PrintPage, AddressOf Print_Page
        Return Doc
    End Function

    ''' <summary>One page: the heading and captions, then rows from NextRow while they fit; the footer on the last page.</summary>
    Private Shared Sub Print_Page(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim Cols As List(Of DataGridViewColumn) = Grid.Columns.Cast(Of DataGridViewColumn).Where(Function(C) C.Visible).OrderBy(Function(C) C.DisplayIndex).ToList
        Dim Bounds As Rectangle = e.MarginBounds
        Dim Scale As Single = Math.Min(1.0!, Bounds.Width / Math.Max(1, Cols.Sum(Function(C) C.Width)))
        Dim Fnt As Font = Grid.Font, Bold As New Font(Grid.Font, FontStyle.Bold)
        Dim H As Single = Fnt.GetHeight(e.Graphics) + 4
        Dim Fmt As New StringFormat With {.Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
        If xLang = 0 Then Fmt.FormatFlags = Fmt.FormatFlags Or StringFormatFlags.DirectionRightToLeft
        Dim Y As Single = Bounds.Top
        e.Graphics.DrawString(Header, Bold, Brushes.Black, New RectangleF(Bounds.Left, Y, Bounds.Width, H), New StringFormat With {.Alignment = StringAlignment.Center})
        Y += H * 1.5!
        Dim Last As Integer = Grid.Rows.Count - If(Grid.NewRowIndex >= 0, 1, 0)
        Dim Cells = Cols.Select(Function(C) C.HeaderText).ToList
        Dim CellFont As Font = Bold
        Do
            ' Arabic puts the first column at the right edge.
            Dim X As Single = If(xLang = 0, Bounds.Right, Bounds.Left)
            For i As Integer = 0 To Cols.Count - 1
                Dim W As Single = Cols(i).Width * Scale
                If xLang = 0 Then X -= W
                Dim Cell As New RectangleF(X, Y, W, H)
                e.Graphics.DrawRectangle(Pens.Gray, Cell.X, Cell.Y, Cell.Width, Cell.Height)
                e.Graphics.DrawString(Cells(i), CellFont, Brushes.Black, RectangleF.Inflate(Cell, -2, -2), Fmt)
                If xLang <> 0 Then X += W
            Next
            Y += H
            If NextRow >= Last OrElse Y + H * 2 > Bounds.Bottom Then Exit Do
            Dim R As DataGridViewRow = Grid.Rows(NextRow)
            Cells = Cols.Select(Function(C) Convert.ToString(R.Cells(C.Index).FormattedValue)).ToList
            NextRow += 1 : CellFont = Fnt
        Loop
        e.HasMorePages = NextRow < Last
        If Not e.HasMorePages Then e.Graphics.DrawString(Footer, Bold, Brushes.Black, New RectangleF(Bounds.Left, Y + H / 2, Bounds.Width, H), New StringFormat With {.Alignment = StringAlignment.Center})
    End Sub
End Class

''' <summary>The English ClassPrinterA: the same print, left to right by the interface language.</summary>
Public Class ClassPrinterE
    Inherits ClassPrinterA
End Class
