Imports System.Net.Mail

''' <summary>
''' Asks (Label1) whether to send file sFilename to sTo, then sends it as the general constants
''' say (ACC_T rows 14 and 15): by Outlook, or by GMail from FromEmail@gmail.com with FromPassword.
''' For a try, the variable SALES_SMTP=host:port sends through that server instead, without SSL.
''' </summary>
Public Class FrmOutlookA
    Inherits Form
    ''' <summary>
    ''' The caller fills these before showing the form. An empty sCC or sFilename leaves out the
    ''' copy address or the attachment on both sending paths.
    ''' </summary>
    Public sTo, sCC, sSubject, sBody, sFilename As String
    Public Label1 As New Label
    Friend Yes_Button As New Button, No_Button As New Button
    Protected Sent_Text As String = "تم إرسال الإيميل بنجاح"

    Public Sub New()
        Me.New("نعم", "لا", RightToLeft.Yes)
    End Sub

    Protected Sub New(ByVal YesText As String, ByVal NoText As String, ByVal RTL As RightToLeft)
        ' RightToLeftLayout mirrors the layout only for RightToLeft.Yes, so FrmOutlookE, which
        ' passes RightToLeft.No, keeps left-to-right placement.
        Text = STitle : RightToLeft = RTL : RightToLeftLayout = (RTL = RightToLeft.Yes)
        FormBorderStyle = FormBorderStyle.FixedDialog : MaximizeBox = False : MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent : ShowInTaskbar = False
        ClientSize = New Size(360, 110)
        Label1.Bounds = New Rectangle(10, 10, 340, 50) : Label1.TextAlign = ContentAlignment.MiddleCenter
        Yes_Button.Text = YesText : Yes_Button.Bounds = New Rectangle(90, 70, 80, 28)
        No_Button.Text = NoText : No_Button.Bounds = New Rectangle(190, 70, 80, 28)
        ' Only No_Button has a DialogResult, so No or Escape closes the form at once. Yes leaves
        ' it open until Yes_Click sets DialogResult.Yes after a send succeeds.
        No_Button.DialogResult = DialogResult.No : CancelButton = No_Button
        AddHandler Yes_Button.Click, AddressOf Yes_Click
        Controls.AddRange({Label1, Yes_Button, No_Button})
    End Sub

    Private Sub Yes_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Cursor = Cursors.WaitCursor
            Send_Mail()
            Cursor = Cursors.Default
            MsgBox(Sent_Text, MsgBoxStyle.Information, STitle)
            DialogResult = DialogResult.Yes
        Catch ex As Exception
            Cursor = Cursors.Default
            ' DialogResult stays unset here, so after an error the dialog stays open and Yes can
            ' be pressed again.
            MsgBox(ex.Message, MsgBoxStyle.Critical, STitle)
        End Try
    End Sub

    Private Sub Send_Mail()
        If Users_ACC_T_EmailType = "Outlook" Then
            Dim Item As Object = CreateObject("Outlook.Application").CreateItem(0)
            Item.To = sTo : Item.CC = sCC : Item.Subject = sSubject : Item.Body = sBody
            If sFilename <> "" Then Item.Attachments.Add(sFilename)
            Item.Send()
            Exit Sub
        End If
        ' Appending ":" makes Split return at least two parts. Unset gives {"", ""} and the GMail
        ' path, "myhost:25" gives host myhost and port 25, and "myhost" alone gives port Val("") =
        ' 0.
        Dim Server() As String = Split(Environ("SALES_SMTP") & ":", ":")
        Dim From As String = Users_ACC_T_FromEmail & "@gmail.com"
        Using Msg As New MailMessage(From, sTo, sSubject, sBody), Smtp As New SmtpClient("smtp.gmail.com", 587)
            If sCC <> "" Then Msg.CC.Add(sCC)
            If sFilename <> "" Then Msg.Attachments.Add(New Attachment(sFilename))
            Smtp.EnableSsl = True
            Smtp.Credentials = New Net.NetworkCredential(From, Users_ACC_T_FromPassword)
            ' This single-line If makes all three statements conditional. Without SALES_SMTP the
            ' GMail host, port 587 and SSL stay as set above, and the same credentials go to any
            ' other server.
            If Server(0) <> "" Then Smtp.Host = Server(0) : Smtp.Port = Val(Server(1)) : Smtp.EnableSsl = False
            Smtp.Send(Msg)
        End Using
    End Sub
End Class

''' <summary>The English FrmOutlookA.</summary>
Public Class FrmOutlookE
    Inherits FrmOutlookA

    Public Sub New()
        MyBase.New("Yes", "No", RightToLeft.No)
        ' Sent_Text is set after the base constructor runs and is read only in Yes_Click, so the
        ' English text is in place before any send.
        Sent_Text = "The e-mail has been sent"
    End Sub
End Class
