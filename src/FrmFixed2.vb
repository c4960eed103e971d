''' <summary>The English FrmFixed1: the captions and widths of the English interface.</summary>
Public Class FrmFixed2
    Inherits FrmFixed1

    Public Sub New()
        MyBase.New()
        Lang = "Def_"
        Me.RightToLeft = Windows.Forms.RightToLeft.No
        OK_Button.Text = "OK"
        Cancel_Button.Text = "Cancel"
    End Sub

End Class
