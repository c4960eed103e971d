' Stand-in for the Crystal Reports runtime (CrystalDecisions.*), which can't be had here.
' Replaces CrystalDecisions.CrystalReports.Engine.ReportDocument, the export option classes of
' CrystalDecisions.Shared and the CrystalDecisions.Windows.Forms.CrystalReportViewer control.
' The .rpt layouts are not read: a report is the DataSet given to SetDataSource. The viewer shows
' its tables in grids; printing and export write the tables as tab-separated text.
Namespace Global.CrystalDecisions.Shared
    Public Enum ExportDestinationType
        DiskFile
    End Enum
    Public Enum ExportFormatType
        PortableDocFormat
    End Enum
    Public Class DiskFileDestinationOptions
        Public Property DiskFileName As String
    End Class
    Public Class ExportOptions
        Public Property DestinationOptions As Object
        Public Property ExportDestinationType As ExportDestinationType
        Public Property ExportFormatType As ExportFormatType
    End Class
End Namespace

Namespace Global.CrystalDecisions.CrystalReports.Engine
    Public Class ReportDocument
        Inherits Global.System.ComponentModel.Component
        Public ReadOnly Property ExportOptions As New CrystalDecisions.Shared.ExportOptions
        Friend Property DataSource As DataSet

        ''' <summary>The layout is not read, so a missing .rpt file is no error.</summary>
        Public Sub Load(ByVal Path As String)
        End Sub

        ''' <summary>Lets the data go.</summary>
        Public Sub Close()
            DataSource = Nothing
        End Sub

        ''' <summary>Keeps a copy of the data, so that a caller that clears its DataSet afterwards clears nothing here.</summary>
        Public Sub SetDataSource(ByVal Data As DataSet)
            DataSource = Data.Copy()
        End Sub

        ''' <summary>Writes the report's text to the DiskFileName of the export options, whatever the format.</summary>
        Public Sub Export()
            Dim Disk As CrystalDecisions.Shared.DiskFileDestinationOptions = ExportOptions.DestinationOptions
            Global.System.IO.File.WriteAllText(Disk.DiskFileName, ToText(), Global.System.Text.Encoding.UTF8)
        End Sub

        ''' <summary>Each table: its name, a line of column names, then one tab-separated line a row.</summary>
        Friend Function ToText() As String
            Dim S As New Global.System.Text.StringBuilder
            If DataSource Is Nothing Then Return ""
            For Each T As DataTable In DataSource.Tables
                S.AppendLine("[" & T.TableName & "]")
                S.AppendLine(String.Join(vbTab, T.Columns.Cast(Of DataColumn).Select(Function(C) C.ColumnName)))
                For Each R As DataRow In T.Rows
                    S.AppendLine(String.Join(vbTab, R.ItemArray))
                Next
                S.AppendLine()
            Next
            Return S.ToString
        End Function
    End Class
End Namespace

Namespace Global.CrystalDecisions.Windows.Forms
    Public Enum ToolPanelViewType
        None
    End Enum

    ''' <summary>Shows each table of the report's DataSet on its own tab, in a read-only grid.</summary>
    Public Class CrystalReportViewer
        Inherits Global.System.Windows.Forms.UserControl
        Private ReadOnly Tabs As New Global.System.Windows.Forms.TabControl With {.Dock = Global.System.Windows.Forms.DockStyle.Fill}
        Private Report As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Private Lines() As String, NextLine As Integer
        Public Property ActiveViewIndex As Integer
        Public Property ShowGroupTreeButton As Boolean
        Public Property ShowParameterPanelButton As Boolean
        Public Property ShowRefreshButton As Boolean
        Public Property ToolPanelView As ToolPanelViewType

        Public Sub New()
            Controls.Add(Tabs)
        End Sub

        Public Property ReportSource As Object
            Get
                Return Report
            End Get
            Set(ByVal Value As Object)
                Report = Value
                Tabs.TabPages.Clear()
                If Report Is Nothing OrElse Report.DataSource Is Nothing Then Return
                For Each T As DataTable In Report.DataSource.Tables
                    Dim Page As New Global.System.Windows.Forms.TabPage(T.TableName)
                    Page.Controls.Add(New Global.System.Windows.Forms.DataGridView With {.Dock = Global.System.Windows.Forms.DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .DataSource = T})
                    Tabs.TabPages.Add(Page)
                Next
            End Set
        End Property

        ''' <summary>Sets the grids' font to Percent of its normal size.</summary>
        Public Sub Zoom(ByVal Percent As Integer)
            Tabs.Font = New Global.System.Drawing.Font(Font.FontFamily, Font.Size * Percent / 100)
        End Sub

        ''' <summary>Asks for a printer, then prints the report's text there, page after page.</summary>
        Public Sub PrintReport()
            Using Doc As New Global.System.Drawing.Printing.PrintDocument, Dlg As New Global.System.Windows.Forms.PrintDialog With {.Document = Doc, .UseEXDialog = True}
                If Dlg.ShowDialog() <> Global.System.Windows.Forms.DialogResult.OK Then Return
                Lines = Report.ToText().Split({vbCrLf, vbLf}, StringSplitOptions.None) : NextLine = 0
                AddHandler Doc.PrintPage, AddressOf PrintPage
                Doc.Print()
            End Using
        End Sub

        Private Sub PrintPage(ByVal sender As Object, ByVal e As Global.System.Drawing.Printing.PrintPageEventArgs)
            Dim Y As Single = e.MarginBounds.Top
            While NextLine < Lines.Length AndAlso Y + Font.Height <= e.MarginBounds.Bottom
                e.Graphics.DrawString(Lines(NextLine), Font, Global.System.Drawing.Brushes.Black, e.MarginBounds.Left, Y)
                Y += Font.GetHeight(e.Graphics) : NextLine += 1
            End While
            e.HasMorePages = NextLine < Lines.Length
        End Sub
    End Class
End Namespace
