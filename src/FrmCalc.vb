''' <summary>
''' The amount pad of the points of sale (discount, VAT, other costs). The caller puts the amount
''' in Text1, the sign in Label2 ("-" or "") and the mode in Label1 ("" an amount, "%" a
''' percentage), and reads them back when the pad closes with OK.
''' </summary>
Public Class FrmCalc
    Inherits Form
    Friend Text1 As New TextBox With {.Dock = DockStyle.Top, .TextAlign = HorizontalAlignment.Right}
    Friend Label1 As New Label With {.Dock = DockStyle.Left, .Width = 40, .TextAlign = ContentAlignment.MiddleCenter}
    Friend Label2 As New Label With {.Dock = DockStyle.Left, .Width = 40, .TextAlign = ContentAlignment.MiddleCenter}

    Public Sub New()
        Text = "" : Width = 260 : Height = 320 : KeyPreview = True
        FormBorderStyle = FormBorderStyle.FixedDialog : StartPosition = FormStartPosition.CenterParent
        Dim Pad As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 3}
        For Each K As String In New String() {"OK", "C", "%", "7", "8", "9", "4", "5", "6", "1", "2", "3", "0", ".", "-"}
            Dim Btn As New Button With {.Text = K, .Dock = DockStyle.Fill, .Height = 40}
            AddHandler Btn.Click, AddressOf Key_Click
            Pad.Controls.Add(Btn)
        Next
        Dim Top As New Panel With {.Dock = DockStyle.Top, .Height = 24}
        Top.Controls.Add(Text1) : Top.Controls.Add(Label1) : Top.Controls.Add(Label2)
        Controls.Add(Pad) : Controls.Add(Top)
    End Sub

    Private Sub Key_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Select Case sender.Text
            Case "C" : Text1.Text = ""
            Case "-" : Label2.Text = If(Label2.Text = "", "-", "")
            Case "%" : Label1.Text = If(Label1.Text = "", "%", "")
            Case "OK" : DialogResult = DialogResult.OK
            Case "." : If InStr(Text1.Text, ".") = 0 Then Text1.Text &= "."
            Case Else : Text1.Text &= sender.Text
        End Select
    End Sub

    Private Sub FrmCalc_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The caller's amount may carry its sign; the sign is shown in Label2 only.
        Dim V As Double = Math.Abs(Val(Text1.Text))
        Text1.Text = If(V = 0, "", Trim(Str(V)))
    End Sub

    Private Sub FrmCalc_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Then DialogResult = DialogResult.OK
        If e.KeyCode = Keys.Escape Then DialogResult = DialogResult.Cancel
    End Sub
End Class
