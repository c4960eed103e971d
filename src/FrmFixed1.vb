Imports System.Data.OleDb

''' <summary>
''' The toolbar's buttons from the Tools table of DataBase.Mdb: each one's caption and width in the
''' Arabic interface (FrmFixed2: the English one); a width of 0 hides the button.
''' </summary>
Public Class FrmFixed1

    ' The Tools columns of the interface language: Tool_* for Arabic, Def_Tool_* for English.
    Protected Lang As String = ""
    Private Tools As New DataTable

    Private Sub FrmFixed1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = FrmMain.ToolStrip1.Text
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Using Adapter As New OleDbDataAdapter("Select [Tool_Name], [" & Lang & "Tool_Caption2], [" & Lang & "Tool_Width] From [Tools] Order By [Serial_Number]", Cn)
            Adapter.Fill(Tools)
        End Using
        Cn.Close()
        DG.DataSource = Tools
        DG.AllowUserToAddRows = False
        DG.AllowUserToDeleteRows = False
        DG.Columns(0).ReadOnly = True
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        DG.EndEdit()
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Cmd.Connection = Cn
        Cmd.CommandText = "Update [Tools] Set [" & Lang & "Tool_Caption2] = ?, [" & Lang & "Tool_Width] = ? Where [Tool_Name] = ?"
        For Each Row As DataRow In Tools.Rows
            Cmd.Parameters.Clear()
            Cmd.Parameters.AddWithValue("@Caption", Row(1).ToString)
            Cmd.Parameters.AddWithValue("@Width", CInt(Val(Row(2).ToString)))
            Cmd.Parameters.AddWithValue("@Name", Row(0).ToString)
            Cmd.ExecuteNonQuery()
        Next
        Cmd.Parameters.Clear()
        Cn.Close()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
