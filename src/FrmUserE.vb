''' <summary>The English FrmUserA.</summary>
Public Class FrmUserE
    Inherits FrmUserA

    ''' <summary>
    ''' Runs after MyBase.New, so the base controls exist and can be relabelled in English.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.RightToLeft = Windows.Forms.RightToLeft.No
        Me.Text = "Users"
        OK_Button.Text = "OK"
        Cancel_Button.Text = "Cancel"
    End Sub

End Class
