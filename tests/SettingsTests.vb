''' <summary>The settings window, opened from the main window.</summary>
Public Class SettingsTests

    Private Sub Prepare()
        NewFolder()
        ' Two servers, one drive and one suppress rule fill the grids, and the mail fields are set
        ' so the save checks pass.
        Sql("INSERT INTO server VALUES (1, 'srv1', 1, 1, 0, 0, 0); INSERT INTO server VALUES (2, 'alpha', 0, 0, 1, 0, 0);" &
            "INSERT INTO server_laufwerke VALUES (1, NULL, 'srv1', 'C:', 10, 1);" &
            "INSERT INTO eventlog_suppress VALUES (1, 'Disk', 11, NULL, 1, NULL, NULL);" &
            "UPDATE einstellungen SET SMTP_Server = 'mail.firma.example', SMTP_from = 'status@firma.example', SMTP_to = 'admin@firma.example', Mail_Subject = 'Status'")
    End Sub

    <Fact>
    Public Sub Settings_window_opens_filled_and_saves_the_mail_settings()
        Prepare()
        ' The values are captured inside the Shown handler, because the window closes right after
        ' it and the assertions run later.
        Dim servers As String = "", drives As Integer, rules As Integer, server As String = "", status As String = "", cursors As String = ""
        StartAndClose(Sub()
                          OpenSettings()
                          With f_einstellungen
                              ' The mouse over the edit column, then over the row header: Windows Forms
                              ' raises CellMouseEnter with column -1 there (Mono's grid does not).
                              Try
                                  For Each column In {0, -1}
                                      ' The private handler is called by reflection, first for the
                                      ' edit column and then for the row header, and the grid's
                                      ' cursor is collected after each call.
                                      GetType(einstellungen).GetMethod("server_datagridview_CellMouseEnter", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f_einstellungen, {.server_datagridview, New DataGridViewCellEventArgs(column, 0)})
                                      cursors &= .server_datagridview.Cursor.ToString() & " "
                                  Next
                              Catch ex As Exception
                                  ' If a call throws, the handler's own message replaces the
                                  ' cursor list, so the failing assertion shows it.
                                  cursors = ex.InnerException.Message
                              End Try
                              ' The grid lists every server, including the inactive alpha, sorted
                              ' by name: alpha comes before srv1 although srv1 has ID 1.
                              servers = String.Join(",", .server_datagridview.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Server").Value))
                              drives = .server_laufwerke_DataGridView.Rows.Count
                              rules = .Eventlog_supress_DataGridView.Rows.Count
                              server = .SMTP_Server.Text
                              .SMTP_Server_Port.Text = "587"
                              .SMTP_SSL.Checked = True
                              ' An empty maximum is accepted and saved as an empty value, unlike
                              ' text that is not a number.
                              .mail_rows_max.Text = ""
                              .save_btn.PerformClick()
                              status = .status.Text
                          End With
                      End Sub)

        Assert.Equal("alpha,srv1", servers)
        Assert.Equal("[Cursor:Hand] [Cursor:Default] ", cursors)
        Assert.Equal(1, drives)
        Assert.Equal(1, rules)
        Assert.Equal("mail.firma.example", server)
        Assert.Equal("Einstellungen wurden gespeichert.", status)
        Dim row As DataRow = Sql("select * from einstellungen").Rows(0)
        ' The saved row keeps the server name and version and takes the new port, the SSL flag and
        ' the empty maximum.
        Assert.Equal({"587", "True", "", "mail.firma.example", "17"}, {row("SMTP_Server_Port").ToString(), row("SMTP_SSL").ToString(), row("mail_rows_max").ToString(), row("SMTP_Server").ToString(), row("version").ToString()})
    End Sub

    <Theory>
    <InlineData("SMTP_Server", "", "Es wurde kein SMTP-Server eingegeben.")>
    <InlineData("SMTP_Server_Port", "25x", "Das Port ist ungültig.")>
    <InlineData("SMTP_from", "", "Es wurde kein Absender (SMTP from) eingegeben.")>
    <InlineData("SMTP_to", "", "Es wurde kein Empfänger (SMTP to) eingegeben.")>
    <InlineData("mail_rows_max", "viele", "Die maximale Anzahl der Events ist ungültig.")>
    Public Sub Settings_are_not_saved_with_a_missing_or_invalid_field(field As String, value As String, message As String)
        Prepare()
        Dim status As String = ""
        StartAndClose(Sub()
                          OpenSettings()
                          ' The control is found under the same name as its database column; only
                          ' that one field is made empty or invalid.
                          control_get_by_name(f_einstellungen, field).Text = value
                          ' SMTP_cc is given a value only so the test can prove afterwards that
                          ' nothing was written: the column must still be NULL.
                          f_einstellungen.SMTP_cc.Text = "cc@firma.example"
                          f_einstellungen.save_btn.PerformClick()
                          status = f_einstellungen.status.Text
                      End Sub)

        Assert.Equal(message, status)
        Assert.True(IsDBNull(Sql("select SMTP_cc from einstellungen").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub Test_mail_goes_to_the_entered_server_or_tells_why_not()
        Prepare()
        ' A local SMTP server on a free port receives the test mail.
        Dim config = netDumbster.smtp.Configuration.Configure().WithRandomPort()
        Dim smtp = config.Build()
        Dim sent As String = "", failed As String = ""
        StartAndClose(Sub()
                          OpenSettings()
                          f_einstellungen.SMTP_Server.Text = "127.0.0.1"
                          f_einstellungen.SMTP_Server_Port.Text = config.Port.ToString()
                          f_einstellungen.Mail_test_btn.PerformClick()
                          sent = f_einstellungen.status.Text
                          ' With the server stopped, the second test mail must fail and put a
                          ' different, non-empty text into the status.
                          smtp.Stop()
                          f_einstellungen.Mail_test_btn.PerformClick()
                          failed = f_einstellungen.status.Text
                      End Sub)

        Assert.Equal("Testmail wurde versendet.", sent)
        ' The subject is the Mail_Subject set in Prepare, 'Status', followed by ': Test'.
        Assert.Equal("Status: Test", smtp.ReceivedEmail(0).Headers("Subject"))
        Assert.NotEqual("", failed)
        Assert.NotEqual(sent, failed)
    End Sub

    <Fact>
    Public Sub Audit_failure_as_error_is_written_at_once()
        Prepare()
        StartAndClose(Sub()
                          OpenSettings("TabPage4")
                          ' The box is ticked without pressing save. The value read from the file
                          ' after the window closes shows that it was stored at once.
                          Tick(f_einstellungen.AuditFailureIsError, True)
                      End Sub)

        Assert.True(Sql("select AuditFailureIsError from einstellungen").Rows(0)(0))
    End Sub

End Class
