''' <summary>
''' About the program (menu Z3): the program's name, version, the open database and the signed-in
''' user, in the interface language. One form serves both languages.
''' </summary>
Public Class FrmAbout
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As New Label With {.AutoSize = False, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
    Friend WithEvents CmdOk As New Button With {.Dock = DockStyle.Bottom, .Height = 30, .DialogResult = DialogResult.OK}

    Public Sub New()
        Me.ClientSize = New Size(420, 200)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False : Me.MinimizeBox = False : Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Controls.Add(Label1) : Me.Controls.Add(CmdOk)
        Me.AcceptButton = CmdOk : Me.CancelButton = CmdOk
    End Sub

    Private Sub FrmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.RightToLeft = IIf(xLang = 0, RightToLeft.Yes, RightToLeft.No)
        Me.Text = IIf(xLang = 0, "حول البرنامج", "About Program")
        CmdOk.Text = IIf(xLang = 0, "موافق", "OK")
        Label1.Text = LMessage(0) & vbCrLf & vbCrLf & IIf(xLang = 0, "الإصدار : ", "Version : ") & Application.ProductVersion & vbCrLf &
            IIf(xLang = 0, "قاعدة البيانات : ", "Database : ") & NameData & vbCrLf & IIf(xLang = 0, "المستخدم : ", "User : ") & Users_UserName
    End Sub
End Class
