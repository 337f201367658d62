' Sends mail through an SMTP server whose settings come from the first row of the settings table,
' and gathers monitoring data for the servers and drives held in the module's tables. einlesen
' drives the collection in a fixed order. It first calls einlesen_server for each named server,
' then einlesen_server_laufwerke for each drive row to fill in free and total space. Last, it
' calls the event log readers selected by each server's flags and the global Audit_AD setting.
' Drive sizes come from the file system for UNC paths and otherwise through WMI, where wmi_connect
' supplies the connected scope. Failures are not thrown: they are reported through
' Class_h.error_description, the log file and the MainForm status labels.
Partial Module allgemein

    ''' <summary>
    ''' Returns True only after Send succeeds. Empty To, Cc and From arguments fall back to the
    ''' matching columns of the settings row. Any exception yields False, with its message in
    ''' Class_h.error_description and in the log.
    ''' </summary>
    Public Function send_mail_smtp(xfrom As String, xto As String, xcc As String, xbcc As String, xsubject As String, xhtml As Boolean, xbody As String, ximportance As Boolean) As Boolean
        'sendet ein Mail über einen SMTP-Server
        Dim dt As New DataTable
        send_mail_smtp = False

        Try
            ' Only row 0 of the settings is used below, so with no settings row the later lookups
            ' raise and the mail is not sent.
            dt = class_h_db.db_to_dt("Select * from einstellungen", False, "")

            Dim SmtpMail As New System.Net.Mail.SmtpClient
            Dim Mail1 As New System.Net.Mail.MailMessage
            Dim xsmtp_server = ""
            ' 25 stays in effect when the settings row supplies no usable port.
            Dim xport As Integer = 25
            Dim xuser As String = ""
            Dim xpwd As String = ""
            Dim xssl As Boolean = False
            ' xto_t holds the not yet processed rest of the To list, while xto is cut down to one
            ' address at a time.
            Dim xto_t As String = xto

            'Test, ob mehrere Empfänger vorhanden sind
            Dim Xpos As Integer = 0
            Dim x As Integer

            'wenn xto nicht übergeben wurde, dann taking dbTo
            If xto = "" Then xto = DatabaseHelpers.GetNullableValue(dt, 0, "SMTP_to", "")
            xto_t = xto

            If xto <> "" Then

                'Testen, ob mehr als 1 Mail-Adreesse übergeben wurde
                Xpos = InStr(xto, ";")
                If Xpos = 0 Then
                    Mail1.To.Add(Trim(xto))

                Else
                    'es sind mehrer Empfänger in xto
                    xto = Left(xto, Xpos - 1)
                    Mail1.To.Add(Trim(xto))


                    'Die restlichen Adressen 
                    xto_t = Mid(xto_t, Xpos + 1)

                    For x = 1 To 5
                        Xpos = InStr(xto_t, ";")
                        If Xpos = 0 Then
                            ' Xpos is 0 here, so Mid starts at position 1 and takes the whole
                            ' remainder. An empty remainder, as after a trailing semicolon, is
                            ' skipped.
                            xto = Mid(xto_t, Xpos + 1)
                            If Trim(xto) <> "" Then Mail1.To.Add(Trim(xto))

                            Exit For
                        End If


                        xto = Left(xto_t, Xpos - 1)
                        Mail1.To.Add(Trim(xto))
                        xto_t = Mid(xto_t, Xpos + 1)


                    Next
                End If

            End If


            If xcc = "" Then
                ' A Cc from the settings row is used only when the caller passed none.
                If Not IsDBNull(dt.Rows(0)("SMTP_cc")) Then xcc = dt.Rows(0)("SMTP_cc")
            End If


            If xcc <> "" Then
                If InStr(xcc, ";") = 0 Then

                    Mail1.CC.Add(Trim(xcc))
                Else
                    ' The appended semicolon makes Split end with an empty element, which the loop
                    ' skips by stopping at UBound - 1. Example: "a;b" becomes "a;b;", splits into
                    ' "a", "b" and "", and adds a and b. Unlike To, the Cc list has no count
                    ' limit.
                    If Right(xcc, 1) <> ";" Then xcc = xcc & ";"
                    Dim xcc_teil() As String

                    xcc_teil = Split(xcc, ";")

                    For x = 0 To UBound(xcc_teil) - 1
                        Mail1.CC.Add(Trim(xcc_teil(x)))
                    Next
                End If
            End If


            'nur, wenn nicht übergeben, absender eintragen.
            If xfrom = "" Then xfrom = DatabaseHelpers.GetNullableValue(dt, 0, "SMTP_from", "")

            ' A sender address ending in this domain goes out only when the admin address is found
            ' among all To recipients or in Cc, and then uses fixed server settings on port 587 with
            ' SSL instead of the settings row.
            If Right(xfrom, 15) = "@sender.example" Then
                ' The test sees the recipients after the settings defaults were applied. Leaving
                ' here returns False without writing a log entry.
                If InStr(Mail1.To.ToString, "admin@recipient.example") = 0 And InStr(xcc, "admin@recipient.example") = 0 Then
                    Class_h.error_description = "Fehler beim Versenden des Mails: Ungültiger Empfänger"
                    Exit Function
                End If
                xsmtp_server = "smtp.world4you.com"
                xport = 587
                xssl = True
                xuser = "status@sender.example"
                xpwd = "<SMTP_PASSWORD>"
            Else

                ' Any other sender takes server, port, SSL and credentials from the settings row.
                xsmtp_server = DatabaseHelpers.GetNullableValue(dt, 0, "SMTP_Server", "")
                Try
                    ' A port value that cannot be converted falls back to 25.
                    xport = DatabaseHelpers.GetNullableValue(dt, 0, "SMTP_Server_Port", 25)
                Catch ex As Exception
                    xport = 25
                End Try


                If DatabaseHelpers.GetNullableValue(dt, 0, "SMTP_SSL", False) = True Then
                    xssl = True
                End If

                If Not IsDBNull(dt.Rows(0)("SMTP_user")) Then xuser = dt.Rows(0)("SMTP_user")
                If Not IsDBNull(dt.Rows(0)("SMTP_pwd")) Then xpwd = dt.Rows(0)("SMTP_pwd")
            End If

            SmtpMail.Host = xsmtp_server
            SmtpMail.Port = xport


            'nur, wenn user/pwd angegeben, muss man sich anmelden. Ansonsten genügt der send().
            If xuser <> "" And xpwd <> "" Then
                Dim SuserInfo As System.Net.NetworkCredential = New System.Net.NetworkCredential(xuser, xpwd)
                SmtpMail.UseDefaultCredentials = False
                SmtpMail.Credentials = SuserInfo
            End If


            SmtpMail.EnableSsl = xssl

            ' The sender is set only after the server choice. An empty or malformed sender makes
            ' the MailAddress constructor throw, which lands in the Catch below.
            Mail1.From = New System.Net.Mail.MailAddress(xfrom)


            'Empfänger in Blindkopie hinzufügen
            If xbcc <> "" Then Mail1.Bcc.Add(xbcc)

            'Wichtigkeit
            If ximportance = True Then Mail1.Priority = System.Net.Mail.MailPriority.High Else Mail1.Priority = System.Net.Mail.MailPriority.Low


            Mail1.Subject = xsubject

            'Ob als Text oder HTML
            Mail1.IsBodyHtml = xhtml

            'body
            Mail1.Body = xbody

            ' Send is the only network step; everything before it only builds the client and the
            ' message.
            SmtpMail.Send(Mail1)


            send_mail_smtp = True


        Catch ex As Exception
            Dim xmessage As String
            ' The inner exception's message is preferred over the outer one. The log entry carries
            ' the prefix create_mail().
            If Not IsNothing(ex.InnerException) Then
                xmessage = ex.InnerException.Message
            ElseIf Not IsNothing(ex.Message) Then
                xmessage = ex.Message
            Else
                xmessage = Err.Description
            End If
            Class_h.error_description = xmessage

            MiscHelpers.h_write_log_text(" create_mail(): " & xmessage)
            send_mail_smtp = False
        End Try

    End Function

    ''' <summary>
    ''' A failure in any pass stops all remaining passes and shows Err.Description in Status_fehler.
    ''' </summary>
    Public Sub einlesen()
        'liest alle pfade, servernamen etc. in eine tabelle ein.
        Try


            Dim row As Integer
            Dim dt_row As DataRow

            For row = 0 To dt_server.Rows.Count - 1

                dt_row = dt_server.Rows(row)

                'Prüfen, ob der aktuelle pfad erreichbar ist
                If IsDBNull(dt_row("server_name")) = False Then
                    ' The row index is passed on so the callee can write its results into the same
                    ' row of dt_server.
                    einlesen_server(dt_row("server_name"), row)
                End If

            Next


            For row = 0 To dt_server_laufwerke.Rows.Count - 1

                dt_row = dt_server_laufwerke.Rows(row)

                ' xUNC stays empty when the row has no UNC path. That makes
                ' einlesen_server_laufwerke query the row's server through WMI instead.
                Dim xUNC As String = ""
                Dim xinfo As String
                If IsDBNull(dt_row("unc_pfad")) = False Then
                    xUNC = dt_row("unc_pfad")
                    xinfo = dt_row("unc_pfad")
                Else
                    xinfo = dt_row("drive") & " " & dt_row("server")
                End If

                MainForm.Status.Text = "freier Laufwerkspeicher " & "(" & xinfo & ")" & " ..."
                ' DoEvents lets the form repaint the status text during the long-running loop.
                Application.DoEvents()

                einlesen_server_laufwerke(xUNC, row)

            Next

            'jetzt muss der Errorlog gelesen werden
            For row_server As Integer = 0 To dt_server.Rows.Count - 1
                dt_row = dt_server.Rows(row_server)
                MainForm.Status.Text = "Eventlogs" & " (" & dt_row("server_name") & ")" & " ..."
                Application.DoEvents()

                If IsDBNull(dt_row("server_name")) = False Then

                    ' logfile_all overrides the three separate flags. Security is read through its
                    ' own reader in both branches.
                    If dt_server.Rows(row_server)("logfile_all") = True Then
                        'alle eventlogs einlesen
                        einlesen_eventlog(dt_row("server_name"), row_server, "all")

                        einlesen_eventlog_security(dt_row("server_name"), row_server, "Security")

                    Else
                        'nur die gesetzlten eventlogs einlesen.
                        If dt_server.Rows(row_server)("logfile_system") = True Then
                            MainForm.Status.Text = "Eventlog 'System'" & " (" & dt_row("server_name") & ")" & " ..."
                            Application.DoEvents()

                            einlesen_eventlog(dt_row("server_name"), row_server, "System")
                        End If
                        If dt_server.Rows(row_server)("logfile_application") = True Then
                            MainForm.Status.Text = "Eventlog 'Application'" & " (" & dt_row("server_name") & ")" & " ..."
                            Application.DoEvents()

                            einlesen_eventlog(dt_row("server_name"), row_server, "Application")
                        End If
                        If dt_server.Rows(row_server)("logfile_security") = True Then
                            MainForm.Status.Text = "Eventlog 'Security'" & " (" & dt_row("server_name") & ")" & " ..."
                            Application.DoEvents()

                            einlesen_eventlog_security(dt_row("server_name"), row_server, "Security")
                        End If

                    End If

                    ' Audit_AD is a single global setting from dt_einstellungen, yet it is checked
                    ' for each server and applied to every server with a name.
                    If dt_einstellungen.Rows(0)("Audit_AD") = True Then
                        MainForm.Status.Text = "Eventlog 'Security/AD'" & " (" & dt_row("server_name") & ")" & " ..."
                        Application.DoEvents()

                        einlesen_eventlog_AD(dt_row("server_name"), row_server, "Security")
                    End If
                End If
            Next
        Catch ex As Exception
            MainForm.Status_fehler.Text = "Function  einlesen(): " & Err.Description
            Application.DoEvents()
        End Try
    End Sub

    ''' <summary>
    ''' Sizes are stored in GiB by dividing the byte counts by 1073741824 (1024^3). For example,
    ''' 536870912000 bytes become 500. nicht_erreicht records whether the figures could be read.
    ''' </summary>
    Public Sub einlesen_server_laufwerke(xUNC As String, xrow As Integer)
        Dim fso As Object = CreateObject("Scripting.FileSystemObject")
        Dim F_Drive
        Dim row As DataRow = dt_server_laufwerke.Rows(xrow)

        If xUNC <> "" Then
            Try
                ' For a UNC path, GetDriveName returns the server and share part, and GetDrive
                ' resolves that share.
                F_Drive = fso.GetDrive(fso.GetDriveName(xUNC))

                row("free_space") = F_Drive.FreeSpace / 1073741824
                row("size") = F_Drive.TotalSize / 1073741824
                row("nicht_erreicht") = False

            Catch ex As Exception
                row("nicht_erreicht") = True

            End Try
        Else
            ' Cleared so that any text left afterwards comes from this call's wmi_connect.
            Class_h.error_description = ""
            Dim scope As System.Management.ManagementScope = wmi_connect(row("server"))
            ' Set to True before the query and reset to False only when WMI returns a matching
            ' disk. A failed connection, an unknown drive or an error therefore all leave it True.
            row("nicht_erreicht") = True
            If Not IsNothing(scope) Then
                Try
                    ' Backslashes and single quotes in the drive value are escaped so that it fits
                    ' inside the quoted WQL literal.
                    Dim searcher As New System.Management.ManagementObjectSearcher(scope.Path.ToString(), "select *  from Win32_LogicalDisk where DeviceID = '" & Replace(Replace(row("drive").ToString(), "\", "\\"), "'", "\'") & "'")

                    Dim m As System.Management.ManagementObject
                    For Each m In searcher.Get()
                        row("free_space") = m.GetPropertyValue("Freespace") / 1073741824
                        row("size") = m.GetPropertyValue("Size") / 1073741824
                        row("nicht_erreicht") = False

                    Next

                Catch ex As Exception
                    row("nicht_erreicht") = True
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns a scope already connected to root\cimv2 on the given machine, or Nothing after
    ''' logging the error and storing it in Class_h.error_description. The first attempt uses no
    ''' authentication.
    ''' </summary>
    Public Function wmi_connect(xpc As String) As System.Management.ManagementScope
        Try
            Dim oConn As New System.Management.ConnectionOptions()
            ' Impersonate makes the remote calls run under the identity of the calling process.
            oConn.Impersonation = System.Management.ImpersonationLevel.Impersonate
            oConn.Authentication = System.Management.AuthenticationLevel.None

            Try
                Try
                    Dim OScope As New System.Management.ManagementScope("\\" & xpc & "\root\cimv2", oConn)
                    OScope.Connect()
                    Return OScope
                Catch ex As Exception
                    Try
                        ' The same options are reused with Connect-level authentication as a
                        ' second attempt. If that fails too, the error goes on to the Catch below,
                        ' which logs it and returns Nothing with the reason in error_description.
                        oConn.Authentication = System.Management.AuthenticationLevel.Connect
                        Dim OScope As New System.Management.ManagementScope("\\" & xpc & "\root\cimv2", oConn)
                        OScope.Connect()
                        Return OScope
                    Catch ex1 As Exception
                        Throw
                    End Try
                End Try
            Catch ex2 As Exception
                Class_h.error_description = Err.Description
                MiscHelpers.h_write_log_text(" wmi_connect(" & xpc & "): " & Err.Description)
                Return Nothing
            End Try
        Catch ex3 As Exception
            Class_h.error_description = Err.Description
            MiscHelpers.h_write_log_text(" wmi_connect(" & xpc & "): " & Err.Description)
            Return Nothing
        End Try


    End Function

End Module
