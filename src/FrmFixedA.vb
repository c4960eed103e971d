''' <summary>
''' The columns of grid T_NumRec (its rows of the List table): each one's caption and width in the
''' Arabic interface (FrmFixedE: the English one); a width of 0 hides the column. PassGo tells the
''' list whether they were saved, so that it reads them again.
''' </summary>
Public Class FrmFixedA
    Inherits Form
    Protected Lang As String = ""
    Friend DG As New DataGridView
    Friend OK_Button As New Button, Cancel_Button As New Button
    Private Fields As New DataSet

    Public Sub New()
        Me.New("أعمدة الجدول", "موافق", "إلغاء", RightToLeft.Yes)
    End Sub

    Protected Sub New(ByVal Title As String, ByVal OkText As String, ByVal CancelText As String, ByVal RTL As RightToLeft)
        Text = Title : RightToLeft = RTL : RightToLeftLayout = (RTL = RightToLeft.Yes)
        StartPosition = FormStartPosition.CenterParent : ShowInTaskbar = False : MinimizeBox = False
        ClientSize = New Size(420, 400)
        Dim Bottom As New Panel With {.Dock = DockStyle.Bottom, .Height = 44}
        OK_Button.Text = OkText : OK_Button.Bounds = New Rectangle(120, 8, 80, 28)
        Cancel_Button.Text = CancelText : Cancel_Button.Bounds = New Rectangle(220, 8, 80, 28)
        Cancel_Button.DialogResult = DialogResult.Cancel : CancelButton = Cancel_Button
        AddHandler OK_Button.Click, AddressOf OK_Click
        Bottom.Controls.AddRange({OK_Button, Cancel_Button})
        DG.Dock = DockStyle.Fill : DG.AllowUserToAddRows = False : DG.AllowUserToDeleteRows = False
        Controls.AddRange({DG, Bottom})
    End Sub

    ' The list is read each time the form is shown: the menu handlers show one instance again and again.
    Private Sub Me_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Exit Sub
        PassGo = False
        DG.DataSource = Nothing
        Read_To_DataSet("SELECT [Id], [Field_Name], [" & Lang & "Field_Caption2], [" & Lang & "Field_Width] FROM [List] WHERE [Table_Number] = " & T_NumRec & " ORDER BY [Serial_Number]", "List", Fields)
        DG.DataSource = Fields.Tables("List")
        DG.Columns(0).Visible = False
        DG.Columns(1).ReadOnly = True
    End Sub

    Private Sub OK_Click(ByVal sender As Object, ByVal e As EventArgs)
        DG.EndEdit()
        For Each Row As DataRow In Fields.Tables("List").Rows
            Data_Execute("UPDATE [List] SET [" & Lang & "Field_Caption2] = @P0, [" & Lang & "Field_Width] = @P1 WHERE [Id] = @P2", Row(2).ToString, CInt(Val(Row(3).ToString)), Row(0))
        Next
        PassGo = True
        DialogResult = DialogResult.OK
    End Sub
End Class

''' <summary>The English FrmFixedA: the captions and widths of the English interface.</summary>
Public Class FrmFixedE
    Inherits FrmFixedA

    Public Sub New()
        MyBase.New("Table Columns", "OK", "Cancel", RightToLeft.No)
        Lang = "Def_"
    End Sub
End Class
