Imports System.Net.Mail

Module Class_h_internet
    ''' <summary>
    ''' Sends one mail through the given SMTP server. xto, xcc and xbcc take several addresses
    ''' separated by ";"; empty optional values are left out. False with the reason in
    ''' Class_h.error_description when the mail could not be sent.
    ''' </summary>
    Public Function eMail_send(xfrom As String, xfrom_name As String, xto As String, xcc As String, xbcc As String, xsubject As String, xhtml As Boolean, xbody As String, xattachment As String, ximportance As Boolean, xserver As String, xport As String, xssl As Boolean, xuser As String, xpwd As String, xdomain As String, xreply_to As String) As Boolean
        Try
            Dim xmail As New MailMessage
            xmail.From = New MailAddress(xfrom, xfrom_name)
            Dim xlists() As MailAddressCollection = {xmail.To, xmail.CC, xmail.Bcc}
            Dim xaddresses() As String = {xto, xcc, xbcc}
            For i As Integer = 0 To 2
                For Each xaddress As String In Split(xaddresses(i), ";")
                    If Trim(xaddress) <> "" Then xlists(i).Add(Trim(xaddress))
                Next
            Next
            If xreply_to <> "" Then xmail.ReplyToList.Add(xreply_to)
            If xattachment <> "" Then xmail.Attachments.Add(New Attachment(xattachment))
            If ximportance Then xmail.Priority = MailPriority.High
            xmail.Subject = xsubject
            xmail.IsBodyHtml = xhtml
            xmail.Body = xbody

            Dim xsmtp As New SmtpClient(xserver, CInt(xport))
            xsmtp.EnableSsl = xssl
            If xuser <> "" Then xsmtp.Credentials = New Net.NetworkCredential(xuser, xpwd, xdomain)
            xsmtp.Send(xmail)
            xmail.Dispose()
            Return True
        Catch ex As Exception
            ' The inner exception carries the server's or the socket's answer.
            Class_h.error_description = If(IsNothing(ex.InnerException), ex.Message, ex.InnerException.Message)
            Return False
        End Try
    End Function
End Module
