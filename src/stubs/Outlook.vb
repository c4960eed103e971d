Imports System.Net.Mail

''' <summary>
''' Stand-in for Microsoft Outlook's Outlook.Application, made by CreateObject("Outlook.Application")
''' (FrmOutlookA/E when the general constants choose Outlook). Only CreateItem(0), a mail item with
''' To, CC, Subject, Body, Attachments.Add and Send. Send does not reach a server: it writes the
''' message with its attachments as an .eml file into the folder Outlook beside the program, from
''' the machine's user at localhost (Outlook would send from its own account).
''' </summary>
Namespace Global.Outlook

    <System.Runtime.InteropServices.ProgId("Outlook.Application")>
    Public Class Application

        ''' <summary>Type 0 (olMailItem) is the only one there is.</summary>
        Public Function CreateItem(ByVal ItemType As Integer) As MailItem
            If ItemType <> 0 Then Throw New ArgumentException("Only olMailItem (0) is made here.")
            Return New MailItem
        End Function

    End Class

    Public Class MailItem
        ' Recipients are separated by ";" as Outlook writes them.
        Public [To] As String = "", CC As String = "", Subject As String = "", Body As String = ""
        Public ReadOnly Attachments As New Attachments

        Public Sub Send()
            Dim Folder As String = IO.Path.Combine(Global.System.Windows.Forms.Application.StartupPath, "Outlook")
            IO.Directory.CreateDirectory(Folder)
            Using Msg As New MailMessage With {.From = New MailAddress(Environment.UserName & "@localhost"), .Subject = Subject, .Body = Body}
                If Trim([To]) <> "" Then Msg.To.Add([To].Replace(";", ","))
                If Trim(CC) <> "" Then Msg.CC.Add(CC.Replace(";", ","))
                For Each F As String In Attachments.Files : Msg.Attachments.Add(New Attachment(F)) : Next
                Using Smtp As New SmtpClient With {.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory, .PickupDirectoryLocation = Folder}
                    Smtp.Send(Msg)
                End Using
            End Using
        End Sub
    End Class

    Public Class Attachments
        Friend ReadOnly Files As New List(Of String)

        Public Sub Add(ByVal Source As String)
            Files.Add(Source)
        End Sub
    End Class

End Namespace
