''' <summary>The databases of the server that the open database is on (FrmCLServer for the current settings).</summary>
Public Class FrmLServer
    Inherits FrmCLServer

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        SType = DatabaseType
        tSrvrConnectionString = SrvrConnectionString
        MyBase.OnLoad(e)
    End Sub

End Class
