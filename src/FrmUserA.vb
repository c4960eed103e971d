''' <summary>
''' The users of the open database: List1 holds their names and List_Id their numbers at the same
''' index. Opened with Tag 1 it signs the chosen user in with the password typed in PassWord.
''' </summary>
Public Class FrmUserA

    Private Sub FrmUserA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim DSU As New DataSet
        Read_To_DataSet("SELECT [Number], [UserName] FROM [Users] ORDER BY [Number]", "Users", DSU)
        For Each Row As DataRow In DSU.Tables("Users").Rows
            List1.Items.Add(Row("UserName").ToString)
            List_Id.Items.Add(Row("Number"))
        Next
        If List1.Items.Count > 0 Then List1.SelectedIndex = 0
        PassWord.Visible = Val(Me.Tag & "") = 1
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click, List1.DoubleClick
        If List1.SelectedIndex < 0 Then Exit Sub
        If PassWord.Visible AndAlso Not Users_Login(List1.Text, PassWord.Text) Then
            MsgBox(LMessage(7), MsgBoxStyle.Critical, STitle)
            PassWord.SelectAll() : PassWord.Focus()
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
