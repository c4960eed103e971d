''' <summary>
''' The currencies of a saved statement and the rates it was posted at (its Stock_D rows): an
''' invoice's (CardG_SP True, number tNumInv in NumInv) or a voucher's (number in UPrice).
''' FrmSEA3 is Arabic, FrmSEE3 English.
''' </summary>
Public Class FrmSEA3
    Inherits Form
    Protected DG As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}

    Public Sub New()
        Width = 420 : Height = 260 : StartPosition = FormStartPosition.CenterParent
        Controls.Add(DG)
    End Sub

    Protected Overridable ReadOnly Property Heads() As String()
        Get
            Return New String() {"العملة", "الرمز", "سعر الصرف", "التاريخ"}
        End Get
    End Property

    Private Sub FrmSEA3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = Heads(0) & " : " & Format(F_Date, "d")
        DG.DataSource = Stock_Query("SELECT [Money], [Type], [SolM], [Date] FROM [Stock_D] WHERE " & If(CardG_SP, "[NumInv] = @P0 AND [CodeB] = ''", "[UPrice] = @P0 AND [CodeA] = ''"), tNumInv)
        For i As Integer = 0 To DG.ColumnCount - 1
            DG.Columns(i).HeaderText = Heads(i)
        Next
    End Sub
End Class

Public Class FrmSEE3
    Inherits FrmSEA3
    Protected Overrides ReadOnly Property Heads() As String()
        Get
            Return New String() {"Currency", "Symbol", "Rate", "Date"}
        End Get
    End Property
End Class

''' <summary>
''' The pictures of the items of assembly voucher T_NumRec (Stock_A FileName in the pictures
''' folder Users_Text04), each under its name. FrmSEA4 is Arabic, FrmSEE4 English.
''' </summary>
Public Class FrmSEA4
    Inherits Form
    Protected NameField As String = "NameA"
    Private ReadOnly Board As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True}

    Public Sub New()
        Width = 700 : Height = 500 : StartPosition = FormStartPosition.CenterParent
        Controls.Add(Board)
    End Sub

    Private Sub FrmSEA4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = If(NameField = "NameA", "قائمة الصور", "Photos Table")
        For Each R As DataRow In Stock_Query("SELECT DISTINCT [Stock_A].[" & NameField & "], [Stock_A].[FileName] FROM [Stock_G], [Stock_A] WHERE [Stock_G].[Code] = [Stock_A].[Code] AND [Stock_G].[Number] = @P0", T_NumRec).Rows
            Dim Pic As New PictureBox With {.Width = 150, .Height = 150, .SizeMode = PictureBoxSizeMode.Zoom, .BorderStyle = BorderStyle.FixedSingle}
            Dim FileName As String = Users_Text04 & R("FileName").ToString
            If R("FileName").ToString <> "" AndAlso IO.File.Exists(FileName) Then Pic.Image = Image.FromFile(FileName)
            Dim Cell As New Panel With {.Width = 156, .Height = 180}
            Cell.Controls.Add(Pic) : Cell.Controls.Add(New Label With {.Text = R(0).ToString, .Dock = DockStyle.Bottom})
            Board.Controls.Add(Cell)
        Next
    End Sub
End Class

Public Class FrmSEE4
    Inherits FrmSEA4
    Public Sub New()
        NameField = "NameE"
    End Sub
End Class
