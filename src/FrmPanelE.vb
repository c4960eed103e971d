''' <summary>The English FrmPanelA.</summary>
Public Class FrmPanelE
    Inherits FrmPanelA

    Public Sub New()
        ' English texts read left to right, so the form's right-to-left layout is turned off and
        ' the two buttons get English captions.
        MyBase.New()
        Me.RightToLeft = Windows.Forms.RightToLeft.No
        OK_Button.Text = "OK"
        Cancel_Button.Text = "Cancel"
    End Sub

End Class
