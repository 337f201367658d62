''' <summary>
''' Debug form that passes a pasted event message, its event code and an optional computer name to
''' the einlesen_eventlog_security_* functions. It then shows their five results in one message box.
''' </summary>
Public Class Debug_message

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim xevent As Integer
        Dim xPC As String = ""

        Try
            ' A non-numeric or empty event code becomes 0.
            xevent = CInt(Eventcode.Text)
        Catch ex As Exception
            xevent = 0
        End Try
        Try
            If Len(ComputerTextBox.Text) > 0 Then
                ' An empty computer box passes "" to einlesen_eventlog_security_computername.
                xPC = ComputerTextBox.Text
            End If
        Catch ex As Exception
            xPC = ""
        End Try

        Dim xmessage As String = message.Text

        MsgBox("Username: " & einlesen_eventlog_security_username(xmessage, xevent) &
            vbNewLine & "Domainname: " & einlesen_eventlog_security_domainname(xmessage, xevent) &
            vbNewLine & "Computername: " & einlesen_eventlog_security_computername(xmessage, xevent, xPC) &
            vbNewLine & "Errorcode: " & einlesen_eventlog_security_errorcode(xmessage, xevent) &
            vbNewLine & "Type: " & einlesen_eventlog_security_type(xmessage, xevent))

    End Sub
End Class
