#Region "Imports"
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Text
Imports Microsoft.Win32
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
#End Region


Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form


End Class
