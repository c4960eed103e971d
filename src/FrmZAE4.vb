''' <summary>The English phone book (menu Z4): FrmZAA4 with English texts.</summary>
Public Class FrmZAE4
    Inherits FrmZAA4

    Public Sub New()
        MyBase.New()
        English = True
        Me.RightToLeft = RightToLeft.No
        Me.RightToLeftLayout = False
    End Sub
End Class
