Imports netDumbster.smtp

''' <summary>The status run, from the main window's countdown to the report file and mail.</summary>
Public Class StatusRunTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own class instance and so its own SMTP server on a free port; Dispose
    ''' stops it after the test.
    ''' </summary>
    Private ReadOnly mailServer As Configuration = Configuration.Configure().WithRandomPort()
    Private ReadOnly smtp As SimpleSmtpServer = mailServer.Build()

    Public Sub Dispose() Implements IDisposable.Dispose
        smtp.Stop()
    End Sub

    Private Sub Settings(Optional fileCreate As Integer = 1, Optional fileOnly As Integer = 0)
        ' Mail goes to the local server, and the two recipients, separated by a semicolon, reach
        ' the To header as a comma list. Audit_AD and LoggedOnUser are switched on, and the two
        ' file switches come from the caller.
        Sql("UPDATE einstellungen SET SMTP_Server = '127.0.0.1', SMTP_Server_Port = " & mailServer.Port &
            ", SMTP_from = 'status@firma.example', SMTP_to = 'admin@firma.example; it@firma.example', Mail_Subject = 'Server Status'" &
            ", File_create = " & fileCreate & ", File_create_only = " & fileOnly & ", Audit_AD = 1, LoggedOnUser = 1")
    End Sub

    Private Function Report() As String
        ' Single() requires exactly one report file in the current folder.
        Return IO.File.ReadAllText(IO.Directory.GetFiles(".", "Server_Status_*.html").Single())
    End Function

    ''' <summary>
    ''' A failed-logon message with tabs and line breaks. The requester's name is a dash, and the
    ''' failed account is hacker from FIRMA, at workstation PC01 with a source address.
    ''' </summary>
    Private Shared ReadOnly Failed4625() As String = {"Fehler beim Anmelden eines Kontos.", "", "Antragsteller:",
        vbTab & "Sicherheits-ID:" & vbTab & "S-1-0-0", vbTab & "Kontoname:" & vbTab & "-", vbTab & "Kontodomäne:" & vbTab & "-", "",
        "Anmeldetyp:" & vbTab & "3", "", "Konto, für das die Anmeldung fehlgeschlagen ist:",
        vbTab & "Sicherheits-ID:" & vbTab & "S-1-0-0", vbTab & "Kontoname:" & vbTab & "hacker", vbTab & "Kontodomäne:" & vbTab & "FIRMA", "",
        "Fehlerinformationen:", vbTab & "Status:" & vbTab & "0xC000006D", vbTab & "Unterstatus:" & vbTab & "0xC0000064", "",
        "Netzwerkinformationen:", vbTab & "Arbeitsstationsname:" & vbTab & "PC01", vbTab & "Quellnetzwerkadresse:" & vbTab & "10.0.0.5", vbTab & "Quellport:" & vbTab & "0"}

    Private Shared Function Subject(name As String) As String()
        ' The requester block of an account-change message; its name appears in brackets after the
        ' change in the report, as in "(admin, ".
        Return {"Antragsteller:", vbTab & "Sicherheits-ID:" & vbTab & "S-1-5-21-1", vbTab & "Kontoname:" & vbTab & name, vbTab & "Kontodomäne:" & vbTab & "FIRMA"}
    End Function

    ''' <summary>srv1: a reachable server with events of every kind; srv2 has no file.</summary>
    Private Sub Prepare()
        NewFolder()
        Settings()
        ' Disk C: has 214748364800 bytes with 53687091200 free, which the report shows as 200,00GB
        ' / 50,00GB (25,0%). Logon session 999 of type 10 is joined to the logged-on user through
        ' the same id and appears as RemoteInteractive.
        SaveComputer("srv1", OperatingSystem(),
            <Win32_ComputerSystem><Domain>firma.local</Domain><DomainRole>3</DomainRole></Win32_ComputerSystem>,
            <StdRegProv><key>SOFTWARE\Microsoft\Windows NT\CurrentVersion</key><name>DisplayVersion</name><value>1809</value></StdRegProv>,
            <Win32_LogicalDisk><DeviceID>C:</DeviceID><DriveType>3</DriveType><FreeSpace>53687091200</FreeSpace><Size>214748364800</Size></Win32_LogicalDisk>,
            <Win32_LogonSession><LogonId>999</LogonId><LogonType>10</LogonType><StartTime><%= WmiTime(1) %></StartTime></Win32_LogonSession>,
            <Win32_LoggedOnUser><LogonId>999</LogonId><Name>mmuster</Name></Win32_LoggedOnUser>,
            LogEvent("System", 1, 7, "Disk", 2, "Fehler auf Gerät \Device\Harddisk0."),
            LogEvent("System", 1, 11, "Disk", 2, "Controllerfehler auf \Device\Harddisk1."),
            LogEvent("System", 1, 7, "Disk", 60, "Fehler von vorgestern."),
            LogEvent("System", 2, 36, "W32Time", 3, "Die Zeit wurde nicht synchronisiert."),
            LogEvent("System", 2, 4227, "Tcpip", 3, "TCP/IP hat keine Ports mehr frei."),
            LogEvent("Application", 1, 1000, "Application Error", 4, "Name der fehlerhaften Anwendung: app.exe"),
            LogEvent("Application", 3, 1, "Info", 4, "Dienst gestartet."),
            LogEvent("Security", 5, 4625, "Microsoft-Windows-Security-Auditing", 5, Failed4625),
            LogEvent("Security", 5, 4625, "Microsoft-Windows-Security-Auditing", 6, Failed4625),
            LogEvent("Security", 5, 4776, "Microsoft-Windows-Security-Auditing", 6, "Der Computer hat versucht, die Anmeldeinformationen für ein Konto zu überprüfen.", "",
                     "Anmeldekonto:" & vbTab & "admin", "Quellarbeitsstation:" & vbTab & "PC02", "Fehlercode:" & vbTab & "0xC0000064"),
            LogEvent("Security", 4, 4720, "Microsoft-Windows-Security-Auditing", 5, Subject("admin").Concat({"", "Neues Konto:", vbTab & "Sicherheits-ID:" & vbTab & "S-1-5-21-9", vbTab & "Kontoname:" & vbTab & "neu", vbTab & "Kontodomäne:" & vbTab & "FIRMA"}).ToArray()),
            LogEvent("Security", 4, 4728, "Microsoft-Windows-Security-Auditing", 5, Subject("admin").Concat({"", "Mitglied:", vbTab & "Sicherheits-ID:" & vbTab & "S-1-5-21-9", vbTab & "Kontoname:" & vbTab & "CN=neu,DC=firma", "", "Gruppe:", vbTab & "Sicherheits-ID:" & vbTab & "S-1-5-21-512", vbTab & "Gruppenname:" & vbTab & "Domänen-Admins", vbTab & "Gruppendomäne:" & vbTab & "FIRMA"}).ToArray()),
            LogEvent("Security", 4, 4738, "Microsoft-Windows-Security-Auditing", 5, Subject("admin").Concat({"", "Zielkonto:", vbTab & "Sicherheits-ID:" & vbTab & "S-1-5-21-9", vbTab & "Kontoname:" & vbTab & "neu", vbTab & "Kontodomäne:" & vbTab & "FIRMA", "", "Geänderte Attribute:", vbTab & "SAM-Kontoname:" & vbTab & "-", vbTab & "Anzeigename:" & vbTab & "Test Konto", vbTab & "Benutzerprinzipalname:" & vbTab & "-"}).ToArray()),
            LogEvent("Security", 4, 5136, "Microsoft-Windows-Security-Auditing", 5, Subject("admin").Concat({"", "Objekt:", vbTab & "DN:" & vbTab & "CN=neu,DC=firma", vbTab & "GUID:" & vbTab & "{1}", vbTab & "Klasse:" & vbTab & "user", "", "Attribut:", vbTab & "LDAP-Anzeigename:" & vbTab & "description", "", "Vorgang:", vbTab & "Typ:" & vbTab & "Wert hinzugefügt"}).ToArray()))
        ' The share's full path gets a leading backslash and has its slashes turned into
        ' backslashes, so /tmp/... becomes \\tmp\..., the UNC form the report prints.
        Dim share As String = IO.Directory.CreateDirectory("share").FullName
        ' Rule 1 hides the Disk 11 error, rule 2 every W32Time warning all day, and rule 3
        ' Application Error only on the listed servers, which include srv1. Rule 4 hides the 4738
        ' change whose message matches the wildcard, and rule 5 the Tcpip warning by its text.
        ' Drive 3 points to a share that does not exist.
        Sql("INSERT INTO server VALUES (1, 'srv1', 1, 1, 0, 0, 0); INSERT INTO server VALUES (2, 'srv2', 1, 1, 0, 0, 0);" &
            "INSERT INTO server_laufwerke VALUES (1, NULL, 'srv1', 'C:', 100, 1);" &
            "INSERT INTO server_laufwerke VALUES (2, '\" & share.Replace("/", "\") & "', NULL, NULL, 0, 1);" &
            "INSERT INTO server_laufwerke VALUES (3, '\\nas\fehlt', NULL, NULL, 0, 1);" &
            "INSERT INTO eventlog_suppress VALUES (1, 'Disk', 11, NULL, 1, NULL, NULL);" &
            "INSERT INTO eventlog_suppress VALUES (2, 'W32Time', NULL, NULL, 1, '00:00-23:59', NULL);" &
            "INSERT INTO eventlog_suppress VALUES (3, 'Application Error', NULL, NULL, 1, NULL, 'srv9;srv1');" &
            "INSERT INTO eventlog_suppress VALUES (4, NULL, 4738, 'Anzeigename*Test', 1, NULL, NULL);" &
            "INSERT INTO eventlog_suppress VALUES (5, NULL, NULL, 'Ports*frei', 1, NULL, NULL)")
    End Sub

    <Fact>
    Public Sub Status_run_counts_down_reads_all_servers_files_and_mails_the_report_and_closes()
        Prepare()
        Dim countdown As String = ""
        ' This calls Start, not StartAndClose, because the run counts down, mails and closes the
        ' window itself; each timer tick records the status text.
        Start(Sub() AddHandler MainForm.Timer_Run.Tick, Sub() countdown &= MainForm.Status.Text & "|")

        Assert.StartsWith("ServerStatus startet in 4 Sekunden ...|ServerStatus startet in 3 Sekunden ...|", countdown)
        Dim html As String = Report()
        Assert.Equal(1, smtp.ReceivedEmailCount)
        ' The subject reads FEHLER because an unsuppressed error remains.
        Assert.Equal("Server Status: FEHLER", smtp.ReceivedEmail(0).Headers("Subject"))
        Assert.Equal("admin@firma.example, it@firma.example", smtp.ReceivedEmail(0).Headers("To"))
        Assert.Contains("srv1 ( Microsoft Windows Server 2019 Standard 1809, 64-Bit, Member Server (Domain", html)
        ' srv2 has no saved computer data, so it is reported as not reached.
        Assert.Contains("<h3>srv2 nicht erreicht (WMI) </h3>", html)
        Assert.Contains("<h3>C: (srv1)    200,00GB / 50,00GB (25,0%) frei  </h3>", html)
        Assert.Contains("<h3>\\nas\fehlt nicht erreicht </h3>", html)
        ' The local share's sizes depend on the machine, so a pattern is matched instead of fixed
        ' numbers.
        Assert.Matches("<h2>\\\\tmp\\[^<]*\\share    [0-9,]+GB / [0-9,]+GB \([0-9,]+%\) frei  </h2>", html)
        ' The report text is HTML-encoded: ä becomes &#228;, quotes become &#39; and the arrow
        ' becomes -&gt;.
        Assert.Contains("1  Event: 4720 - Benutzer wurde erstellt<br></span><span Class=""klein"">neu (admin, ", html)
        Assert.Contains("CN=neu,DC=firma -&gt; Dom&#228;nen-Admins (admin, ", html)
        ' The 4738 change is counted but hidden by rule 4, so its detail line is empty.
        Assert.Contains("1 (1 underdrückt)  Event: 4738 - Benutzer (Attribute) wurde geändert<br></span><span Class=""klein""><br>", html)
        Assert.Contains("user &#39;CN=neu,DC=firma&#39; LDAP-Anzeigename:description (admin, ", html)
        Assert.Contains("srv1 - mmuster (RemoteInteractive), ", html)
        ' The two identical failed logons are grouped into one line, with the user and the
        ' workstation plus address each counted twice.
        Assert.Contains("2 an account failed to log on (Event: 4625, Code: all)<br></span><span class=""klein"">User: hacker (2)<br></span><span class=""klein"">Computer: PC01 (10.0.0.5) (2)", html)
        Assert.Contains("1 attempted to validate the credentials for an account (Event: 4776, Code: 0xC0000064 - user logon with misspelled or unknown user account)", html)
        ' One error is left, the Disk 7 event given 2, while Disk 11 and Application Error are
        ' suppressed. By these counts, the Disk 7 event given 60 is neither listed nor suppressed.
        Assert.Contains("<h3>1 Fehler (2 unterdrückt)</h3>", html)
        ' Both warnings are suppressed: W32Time by its time window and Tcpip by its text.
        Assert.Contains("<h2>keine Warnungen (2 unterdrückt)</h2>", html)
        Assert.Contains("<h2>1 Informationseinträge</h2>", html)
        ' These are the two 4625 failures and the 4776 failure; no rule covers them.
        Assert.Contains("<h3>3 Audit-Fehler (0 unterdrückt)</h3>", html)
        ' A rule's number adds up its matches over the AD, error, warning and audit passes.
        ' The AD pass counts audit failures only.
        Assert.Contains("<span class=""small"">Disk 11  (2)</span>", html)
        Assert.Contains("<span class=""small"">W32Time  (1)</span>", html)
        Assert.Contains("<span class=""small"">Application Error  (2)</span>", html)
        ' The 4738 that rule 4 hides is not an audit failure, so the rule's total stays 0 despite
        ' the hidden line above.
        Assert.Contains("<span class=""u"">4738 &#39;Anzeigename*Test&#39;  (0)</span>", html)
        Assert.Contains("<span class=""small"">&#39;Ports*frei&#39;  (1)</span>", html)
    End Sub

    <Theory>
    <InlineData(0, 0, False, True)>
    <InlineData(1, 0, True, True)>
    <InlineData(0, 1, True, False)>
    Public Sub Report_goes_to_file_and_mail_as_the_settings_say_and_reads_OK_when_nothing_is_wrong(fileCreate As Integer, fileOnly As Integer, file As Boolean, mail As Boolean)
        ' (0,0) mails without a file, (1,0) does both, and (0,1) writes only the file:
        ' File_create_only alone creates the file.
        NewFolder()
        Settings(fileCreate, fileOnly)
        SaveComputer("srv1", OperatingSystem(), LogEvent("Application", 3, 1, "Info", 1, "Dienst gestartet."))
        Sql("INSERT INTO server VALUES (1, 'srv1', 1, 0, 0, 1, 0)")
        ' The window is closed before the countdown runs out, and the read and mail steps are then
        ' called directly.
        StartAndClose()
        einlesen()
        create_mail()

        Assert.Equal(file, IO.Directory.GetFiles(".", "Server_Status_*.html").Length = 1)
        Assert.Equal(If(mail, 1, 0), smtp.ReceivedEmailCount)
        ' With only an information event nothing is wrong, so the subject reads OK.
        If mail Then Assert.Equal("Server Status: OK", smtp.ReceivedEmail(0).Headers("Subject"))
    End Sub

    <Fact>
    Public Sub Button1_cancels_the_countdown_and_starts_it_again()
        NewFolder()
        Sql("INSERT INTO server VALUES (1, 'srv1', 1, 1, 0, 0, 0)")
        Dim states As New List(Of String)
        StartAndClose(Sub()
                          For i As Integer = 1 To 2
                              ' The first click cancels: the timer stops, settings become usable
                              ' and the caption returns to ServerStatus. The second click restarts
                              ' the countdown and disables settings, while the status text still
                              ' reads cancelled.
                              MainForm.Button1.PerformClick()
                              states.Add(MainForm.Timer_Run.Enabled & " " & MainForm.einstellungen_btn.Enabled & " " & MainForm.Button1.Text & " " & MainForm.Status.Text)
                          Next
                      End Sub)

        Assert.Equal({"False True ServerStatus ServerStatus wurde abgebrochen", "True False Abbrechen ServerStatus wurde abgebrochen"}, states)
    End Sub

End Class
