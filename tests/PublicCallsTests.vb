Imports System.Xml.Linq

''' <summary>The debug form, and the public calls that no other part of the program makes.</summary>
Public Class PublicCallsTests

    <Fact>
    Public Sub Outlook_mail_is_filed_with_recipient_subject_and_body()
        NewFolder(withDatabase:=False)
        ' The recipient is not an argument, yet the filed text starts with a fixed To line. Header
        ' lines are joined by line feeds, and a blank line separates them from the body.
        send_mail_outlook("Server Status: OK", "<h1>SERVER</h1>")

        ' Single() fails the test unless exactly one file appears in the outlook folder under the
        ' new current folder.
        Dim mail As String = IO.File.ReadAllText(IO.Directory.GetFiles("outlook").Single())
        Assert.Equal("To: monitoring@mail.example" & vbLf & "Subject: Server Status: OK" & vbLf & vbLf & "<h1>SERVER</h1>", mail)
    End Sub

    <Fact>
    Public Sub Printers_of_this_machine_are_listed_and_the_default_one_changes()
        NewFolder(withDatabase:=False)
        ' The printer entries are saved under this machine's own name, and the first one is marked
        ' default. The second name holds backslashes and single quotes, which each call must pass
        ' through unchanged.
        SaveComputer(Environment.MachineName,
            <Win32_Printer><Name>Drucker 1</Name><Default>true</Default></Win32_Printer>,
            <Win32_Printer><Name>\\srv\Drucker 'Labor'</Name><Default>false</Default></Win32_Printer>)

        Assert.Equal({"Drucker 1", "\\srv\Drucker 'Labor'"}, Class_h_print.printer_list().Rows.Cast(Of DataRow).Select(Function(r) r("Drucker").ToString()))
        Assert.Equal("Drucker 1", Class_h_print.printer_get_default())
        Class_h_print.printer_set_default("\\srv\Drucker 'Labor'")
        Assert.Equal("\\srv\Drucker 'Labor'", Class_h_print.printer_get_default())
        ' An unknown printer name leaves the default as it was.
        Class_h_print.printer_set_default("fehlt")
        Assert.Equal("\\srv\Drucker 'Labor'", Class_h_print.printer_get_default())
        ' The height is the width over the limit times the 13-point line height, with one line at
        ' least: 300/100*13 = 39 and 250/100*13 = 32.5, while 80 gives 13 rather than 10.4.
        Assert.Equal({39, 32.5, 13}, {Class_h_print.textbox_height(New Drawing.SizeF(300, 13), 100), Class_h_print.textbox_height(New Drawing.SizeF(250, 13), 100), Class_h_print.textbox_height(New Drawing.SizeF(80, 13), 100)})
    End Sub

    <Fact>
    Public Sub Start_brings_a_database_of_version_1_to_version_17()
        NewFolder(withDatabase:=False)
        ' A version-1 database: no ID columns, only the first mail fields, and one row in each of
        ' the other tables.
        Sql("CREATE TABLE einstellungen (version INT, SMTP_Server VARCHAR(100), SMTP_from VARCHAR(250), SMTP_to VARCHAR(250), SMTP_cc VARCHAR(250));" &
            "CREATE TABLE server (server_name VARCHAR(50)); CREATE TABLE server_laufwerke (UNC_Pfad VARCHAR(250), free_space_GB DOUBLE);" &
            "CREATE TABLE eventlog_suppress (sourcename VARCHAR(100), eventcode INT);" &
            "INSERT INTO einstellungen VALUES (1, NULL, NULL, NULL, NULL); INSERT INTO server VALUES ('srv1'); INSERT INTO server VALUES ('srv2');" &
            "INSERT INTO server_laufwerke VALUES ('\\nas\daten', 5); INSERT INTO eventlog_suppress VALUES ('Disk', 11)")
        StartAndClose()

        ' The upgrade numbers the existing servers 1 and 2 in stored order and sets both flag
        ' columns to True.
        Assert.Equal({"1 srv1 True True", "2 srv2 True True"}, dt_server.Rows.Cast(Of DataRow).Select(Function(r) r("ID") & " " & r("server_name") & " " & r("active") & " " & r("Logfile_all")))
        Assert.Equal(1, dt_server_laufwerke.Rows.Count)
        Assert.Equal(1, dt_eventlog_suppress.Rows.Count)
        Dim settings As DataRow = dt_einstellungen.Rows(0)
        ' The new settings columns arrive with defaults: port 25, 500 mail rows, and every switch
        ' False.
        Assert.Equal({"17", "25", "False", "500", "False", "False", "False", "False", "False"},
                     {"version", "SMTP_Server_Port", "SMTP_SSL", "mail_rows_max", "AuditFailureIsError", "File_create", "File_create_only", "Audit_AD", "LoggedOnUser"}.Select(Function(c) settings(c).ToString()))
        Assert.True(dt_einstellungen.Columns.Contains("SMTP_user") And dt_einstellungen.Columns.Contains("Mail_Subject"))
        Assert.True(dt_eventlog_suppress.Columns.Contains("message") And dt_eventlog_suppress.Columns.Contains("suppress_time"))
        ' Both replace tables must exist, since a count on a missing table would fail, and both
        ' must be empty; the sum of the two counts is a Long 0.
        Assert.Equal(0L, Sql("select count(*) from SID_replace").Rows(0)(0) + Sql("select count(*) from GUID_replace").Rows(0)(0))
    End Sub

    <Theory>
    <InlineData(2, 17)>
    <InlineData(3, 17)>
    Public Sub Update_check_brings_an_older_database_up_to_date(stored As Integer, after As Integer)
        NewFolder()
        ' The first start brings the new database to 17. The version is then lowered directly in
        ' the file, and update_prüfen must raise it again.
        StartAndClose()
        Sql("UPDATE einstellungen SET version = " & stored)
        Update.update_prüfen()

        Assert.Equal(after, CInt(Sql("select version from einstellungen").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub Debug_form_shows_the_fields_of_a_pasted_4625_message()
        NewFolder()
        ' One active server and the debug=1 ini entry let the start run on and show the debug
        ' button.
        Sql("INSERT INTO server VALUES (1, 'srv1', 1, 1, 0, 0, 0)")
        IO.File.WriteAllText("ServerStatus.ini", "debug=1")
        Dim shown As Func(Of String) = Nothing
        StartAndClose(Sub()
                          MainForm.debug_btn.PerformClick()
                          ' As the report shows it: tabs and line breaks are gone.
                          f_debug_message.message.Text = "Fehler beim Anmelden eines Kontos.  Antragsteller: Kontoname:- Kontodomäne:-  Anmeldetyp:3  Konto, für das die Anmeldung fehlgeschlagen ist: " &
                                                         "Kontoname:hacker Kontodomäne:FIRMA  Fehlerinformationen: Status:0xC000006D  Netzwerkinformationen: Arbeitsstationsname:PC01 Quellnetzwerkadresse:- "
                          f_debug_message.Eventcode.Text = "4625"
                          ' Answer is set up before the click, and the function it returns is read
                          ' only after the window has closed.
                          shown = Answer("OK")
                          f_debug_message.Button1.PerformClick()
                      End Sub)

        ' The failed account's name and domain are taken, not the requester's dashes. The output
        ' order is user, domain, computer, status code and logon type.
        Assert.Equal("Username: hacker" & vbNewLine & "Domainname: FIRMA" & vbNewLine & "Computername: PC01" & vbNewLine & "Errorcode: 0xC000006D" & vbNewLine & "Type: 3", shown())
    End Sub

    <Fact>
    Public Sub Security_event_computer_ends_where_the_next_field_begins()
        ' For 4768 the client address runs up to the next field name and gets an arrow and the
        ' server name appended. For 6273 the display name, spaces included, ends at the next field
        ' and gets no server suffix.
        Assert.Equal("::ffff:10.0.0.5->srv1", einlesen_eventlog_security_computername("Kontoname: mmuster Netzwerkinformationen: Clientadresse: ::ffff:10.0.0.5 Clientport: 49152", 4768, "srv1"))
        Assert.Equal("VPN Server", einlesen_eventlog_security_computername("Client: Clientanzeigenname: VPN Server Client-IP-Adresse: 10.0.0.1", 6273, "srv1"))
    End Sub

    <Fact>
    Public Sub Helpers_give_what_their_comments_say()
        NewFolder()
        Dim day As New Date(2026, 3, 4, 5, 6, 7)
        ' Type 1 gives a #month/day/year# literal and type 2 a quoted day-month-year string; True
        ' drops the time to midnight.
        Assert.Equal({"#03/04/2026 05:06:07#", "#03/04/2026 00:00:00#", "'04-03-2026 05:06:07'", "'04-03-2026 00:00:00'"},
                     {MiscHelpers.h_sql_datum(day, 1, False), MiscHelpers.h_sql_datum(day, 1, True), MiscHelpers.h_sql_datum(day, 2, False), MiscHelpers.h_sql_datum(day, 2, True)})
        ' From character 21 on, a WMI date holds only the UTC offset, so only the time-zone part
        ' is compared and not the moment itself.
        Assert.Equal(WmiTime(0).Substring(21), MiscHelpers.date_to_wmidate(Now, False).Substring(21))
        ' Numbers get a decimal point and exactly the given number of decimals; 1234.5 with 0
        ' decimals rounds to 1235.
        Assert.Equal({"1234.50", "1235", "0.125"}, {MiscHelpers.h_sql_zahl(1234.5, 2), MiscHelpers.h_sql_zahl(1234.5, 0), MiscHelpers.h_sql_zahl(0.125, 3)})
        IO.Directory.CreateDirectory("daten")
        Assert.Equal({True, False}, {MiscHelpers.h_existiert_ordner("daten"), MiscHelpers.h_existiert_ordner("fehlt")})

        Sql("UPDATE einstellungen SET SMTP_Server = '  mail.firma.example '")
        v_db_name = "ServerStatus.mdb"
        DatabaseHelpers.db_connect(1, "", "")
        ' Strings come back trimmed and NULL as an empty string; a NULL date becomes
        ' Date.MinValue.
        Assert.Equal("mail.firma.example", DatabaseHelpers.h_get_db_wert_string("select SMTP_Server from einstellungen"))
        Assert.Equal("", DatabaseHelpers.h_get_db_wert_string("select SMTP_cc from einstellungen"))
        Assert.Equal(New Date(2026, 12, 15, 10, 30, 0), DatabaseHelpers.h_get_db_wert_date("select '2026-12-15 10:30:00'"))
        Assert.Equal(Date.MinValue, DatabaseHelpers.h_get_db_wert_date("select NULL"))

        Dim grid As New DataGridView
        grid.Columns.Add("ID", "ID")
        Dim allgemein As New Class_Allgemein
        ' A column index the grid does not have yields an empty name instead of an exception.
        Assert.Equal({"ID", ""}, {allgemein.gridview_get_columname(grid, 0), allgemein.gridview_get_columname(grid, 1)})
    End Sub

End Class
