'Replaces Chilkat's MailMan and Email here (no registry serves Chilkat): only what the program
'calls, handing on to System.Net.Mail.
Imports System.Net
Imports System.Net.Mail

Public Class MailMan

    Public Property SmtpHost As String
    Public Property SmtpPort As Integer = 25
    Public Property SmtpUsername As String
    Public Property SmtpPassword As String
    Public Property SmtpAuthMethod As String
    Public Property SmtpSsl As Boolean

    'sends the email; a From without an address is sent as the name of the SMTP user's address
    Public Function SendEmail(ByVal oEmail As Email) As Boolean
        Dim oMessage As New MailMessage
        If oEmail.From.Contains("@") Then
            oMessage.From = New MailAddress(oEmail.From)
        Else
            oMessage.From = New MailAddress(SmtpUsername, oEmail.From)
        End If
        For Each oTo As MailAddress In oEmail.ToList
            oMessage.To.Add(oTo)
        Next
        oMessage.Subject = oEmail.Subject
        oMessage.Body = oEmail.Body

        Using oClient As New SmtpClient(SmtpHost, SmtpPort)
            oClient.EnableSsl = SmtpSsl
            If SmtpAuthMethod <> "NONE" AndAlso Not String.IsNullOrEmpty(SmtpUsername) Then
                oClient.Credentials = New NetworkCredential(SmtpUsername, SmtpPassword)
            End If
            oClient.Send(oMessage)
        End Using
        Return True
    End Function

End Class

Public Class Email

    Friend ToList As New List(Of MailAddress)

    Public Property From As String = ""
    Public Property Subject As String
    Public Property Body As String

    Public Function AddTo(ByVal sName As String, ByVal sAddress As String) As Boolean
        ToList.Add(New MailAddress(sAddress, sName))
        Return True
    End Function

End Class
