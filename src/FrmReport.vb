''' <summary>
''' Sets the report viewer to 100 percent zoom whenever the form loads.
''' </summary>
Public Class FrmReport

    Private Sub FrmReport_Load(sender As Object, e As EventArgs) Handles Me.Load
        CrystalReportViewer1.Zoom(100)
    End Sub

End Class
