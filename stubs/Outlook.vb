' Stand-in for Outlook (a host program, not rebuilt): outlook.application's mail item files each sent
' mail, with its recipients, subject and body, as a text file in the folder named by the environment
' variable SERVERSTATUS_OUTLOOK (default: the folder "outlook" in the current folder).
Imports System.Runtime.InteropServices

Namespace Outlook

    <ProgId("outlook.application")>
    Public Class Application
        Public Function CreateItem(itemType As Integer) As MailItem
            Return New MailItem
        End Function
    End Class

    Public Class MailItem
        Public Property BodyFormat As Integer
        Public Property Subject As String = ""
        Public Property Body As String = ""
        Public ReadOnly Property Recipients As New Recipients

        Public Sub Send()
            Dim folder As String = If(Environment.GetEnvironmentVariable("SERVERSTATUS_OUTLOOK"), "outlook")
            IO.Directory.CreateDirectory(folder)
            Dim file As String = IO.Path.Combine(folder, Format(Now, "yyyyMMddHHmmssfff") & "_" & Guid.NewGuid().ToString("N") & ".txt")
            IO.File.WriteAllText(file, "To: " & String.Join("; ", Recipients.names) & vbLf & "Subject: " & Subject & vbLf & vbLf & Body)
        End Sub
    End Class

    Public Class Recipients
        Friend ReadOnly names As New List(Of String)
        Public Sub Add(name As String)
            names.Add(name)
        End Sub
    End Class

End Namespace
