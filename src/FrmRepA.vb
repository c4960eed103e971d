''' <summary>
''' The choices of report SType (its layout Report\SType.rpt): show it, print it, save it as PDF
''' or send it by e-mail, with or without the heading (Check39 of the user's constants, read by the
''' layout). Each button closes the dialog with OK; Cancel leaves the report.
''' </summary>
Public Class FrmRepA
    Inherits Form
    Friend Buttons(4) As Button
    Friend Header_Check As New CheckBox
    Private Chosen As Integer

    Public ReadOnly Property Report_File As String
    Public ReadOnly Property Report_Name As String
    Public ReadOnly Property Preview_Header As Boolean
        Get
            Return Header_Check.Checked
        End Get
    End Property
    Public ReadOnly Property Print_To_Printer As Boolean
        Get
            Return Chosen = 1
        End Get
    End Property
    Public ReadOnly Property Save_To_PDF As Boolean
        Get
            Return Chosen = 2
        End Get
    End Property
    Public ReadOnly Property Send_Email As Boolean
        Get
            Return Chosen = 3
        End Get
    End Property

    Public Sub New(ByVal SType As Byte)
        Me.New(SType, "تقرير", {"معاينة", "طباعة", "حفظ PDF", "إرسال بالإيميل", "إلغاء"}, "طباعة الترويسة", RightToLeft.Yes)
    End Sub

    Protected Sub New(ByVal SType As Byte, ByVal Title As String, ByVal Texts() As String, ByVal HeaderText As String, ByVal RTL As RightToLeft)
        Report_File = SType & ".rpt"
        Report_Name = Title & " " & SType
        Text = Report_Name : RightToLeft = RTL : RightToLeftLayout = (RTL = RightToLeft.Yes)
        FormBorderStyle = FormBorderStyle.FixedDialog : MaximizeBox = False : MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent : ShowInTaskbar = False
        ClientSize = New Size(240, 200)
        For i As Integer = 0 To 4
            Buttons(i) = New Button With {.Text = Texts(i), .Tag = i, .Bounds = New Rectangle(30, 10 + i * 30 + If(i = 4, 34, 0), 180, 26)}
            AddHandler Buttons(i).Click, AddressOf Choose
            Controls.Add(Buttons(i))
        Next
        Header_Check.Text = HeaderText : Header_Check.Checked = Users_Check(39)
        Header_Check.Bounds = New Rectangle(30, 130, 180, 24)
        Controls.Add(Header_Check)
        CancelButton = Buttons(4)
    End Sub

    Private Sub Choose(ByVal sender As Object, ByVal e As EventArgs)
        Chosen = sender.Tag
        DialogResult = If(Chosen = 4, DialogResult.Cancel, DialogResult.OK)
    End Sub
End Class

''' <summary>The English FrmRepA.</summary>
Public Class FrmRepE
    Inherits FrmRepA

    Public Sub New(ByVal SType As Byte)
        MyBase.New(SType, "Report", {"Preview", "Print", "Save As PDF", "Send By E-mail", "Cancel"}, "Print The Heading", RightToLeft.No)
    End Sub
End Class
