Imports System.Xml.Linq

''' <summary>The server, drive and suppress rule dialogs of the settings window.</summary>
Public Class DialogTests

    ''' <summary>
    ''' Each test starts from one row in each of the three tables: server srv1, the UNC drive
    ''' \\nas\daten and the suppress rule for source Disk, code 11. The WMI file of srv1 gives the
    ''' operating system and three logical disks: C: and D: with DriveType 3, and E: with DriveType
    ''' 5.
    ''' </summary>
    Private Sub Prepare()
        NewFolder()
        Sql("INSERT INTO server VALUES (1, 'srv1', 1, 1, 0, 0, 0);" &
            "INSERT INTO server_laufwerke VALUES (1, '\\nas\daten', NULL, NULL, 5, 1);" &
            "INSERT INTO eventlog_suppress VALUES (1, 'Disk', 11, NULL, 1, NULL, NULL)")
        SaveComputer("srv1", OperatingSystem(),
            <Win32_LogicalDisk><DeviceID>C:</DeviceID><DriveType>3</DriveType></Win32_LogicalDisk>,
            <Win32_LogicalDisk><DeviceID>D:</DeviceID><DriveType>3</DriveType></Win32_LogicalDisk>,
            <Win32_LogicalDisk><DeviceID>E:</DeviceID><DriveType>5</DriveType></Win32_LogicalDisk>)
    End Sub

    ''' <summary>
    ''' The index of the first row whose cell in the column has this text. First throws when no row
    ''' matches, so a missing row fails the test here.
    ''' </summary>
    Private Shared Function Row(grid As DataGridView, column As String, value As String) As Integer
        Return grid.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(column).Value.ToString() = value).Index
    End Function

    ''' <summary>
    ''' The selected row's cell. The tests use it to check which row the grid selects after a save;
    ''' with nothing selected, index 0 throws.
    ''' </summary>
    Private Shared Function Selected(grid As DataGridView, column As String) As String
        Return grid.SelectedRows(0).Cells(column).Value.ToString()
    End Function

    <Fact>
    Public Sub Server_dialog_adds_edits_and_deletes_entries()
        Prepare()
        Dim log As New List(Of String)
        StartAndClose(Sub()
                          OpenSettings("TabPage1")
                          Dim grid = f_einstellungen.server_datagridview
                          f_einstellungen.server_new_btn.PerformClick()
                          With f_einstellungen_server
                              ' A new entry is titled "Neuer Eintrag" and has the name compared
                              ' with computer(). It starts active with all event logs, and while
                              ' all logs are on, the single-log box is disabled: "Neuer Eintrag
                              ' True True True False".
                              log.Add(.Text & " " & (.Server_name.Text = computer()) & " " & .active.Checked & " " & .logfile_all.Checked & " " & .logfile_system.Enabled)
                              .Server_name.Text = "srv2"
                              .save_btn.PerformClick()
                          End With
                          ' After the save, the grid selects the row just added.
                          log.Add(Selected(grid, "Server"))
                          ' Clicking column 0 of the srv2 row opens the dialog as "Eintrag
                          ' bearbeiten" with that entry's name.
                          ClickCell(grid, 0, Row(grid, "Server", "srv2"))
                          With f_einstellungen_server
                              log.Add(.Text & " " & .Server_name.Text)
                              ' Unticking "all logs" enables the single logs. The edited entry
                              ' needs at least one of them, as the second case of the theory below
                              ' shows.
                              Tick(.logfile_all, False)
                              log.Add(.logfile_system.Enabled.ToString())
                              .logfile_system.Checked = True
                              .save_btn.PerformClick()
                          End With
                          ClickCell(grid, 0, Row(grid, "Server", "srv1"))
                          ' The function Answer returns gives the text of the question asked; here
                          ' that is the delete question.
                          Dim question = Answer("Yes")
                          f_einstellungen_server.delete_btn.PerformClick()
                          ' After srv1 is deleted, the grid's row count is 1.
                          log.Add(question() & " " & grid.Rows.Count)
                      End Sub)

        Assert.Equal({"Neuer Eintrag True True True False", "srv2", "Eintrag bearbeiten srv2", "True", "Soll der Eintrag gelöscht werden? 1"}, log)
        ' A second start reads the tables again, so the single row in dt_server shows that both
        ' the delete and the edited logfile flags reached the database.
        StartAndClose()
        Dim server As DataRow = dt_server.Rows.Cast(Of DataRow).Single()
        Assert.Equal({"srv2", "False", "True"}, {server("server_name").ToString(), server("logfile_all").ToString(), server("logfile_system").ToString()})
    End Sub

    ''' <summary>
    ''' Three refusals: an empty name; a name with no event log chosen; and a name that differs from
    ''' srv1 only in case, so the duplicate check ignores case.
    ''' </summary>
    <Theory>
    <InlineData("", True, "Es wurde kein Server eingegeben.")>
    <InlineData("neu", False, "Es wurde kein Eventlog gewählt.")>
    <InlineData("SRV1", True, "Es gibt bereits einen Eintrag mit dem Servernamen 'SRV1'.")>
    Public Sub Server_dialog_does_not_save_without_name_or_event_log_or_with_a_taken_name(name As String, all As Boolean, message As String)
        Prepare()
        Dim status As String = ""
        StartAndClose(Sub()
                          OpenSettings("TabPage1")
                          f_einstellungen.server_new_btn.PerformClick()
                          With f_einstellungen_server
                              .Server_name.Text = name
                              .logfile_all.Checked = all
                              .save_btn.PerformClick()
                              status = .status.Text
                          End With
                      End Sub)

        Assert.Equal(message, status)
        ' The count of 1 is Prepare's row, so a refused save writes nothing.
        Assert.Equal(1, Sql("select * from server").Rows.Count)
    End Sub

    <Theory>
    <InlineData("srv1", "No", "WMI-Zugriff OK." & vbCrLf & "Microsoft Windows Server 2019 Standard Service Pack 0")>
    <InlineData("srv1", "Yes", "WMI-Zugriff OK (Eventlog)." & vbCrLf & "Microsoft Windows Server 2019 Standard Service Pack 0")>
    <InlineData("srv9", "", "WMI-Zugriff Fehler (Der RPC-Server ist nicht verfügbar. (srv9)).")>
    Public Sub Server_dialog_tests_WMI_access(name As String, eventlog As String, message As String)
        Prepare()
        Dim status As String = ""
        StartAndClose(Sub()
                          OpenSettings("TabPage1")
                          f_einstellungen.server_new_btn.PerformClick()
                          f_einstellungen_server.Server_name.Text = name
                          ' No reply is set for srv9: its expected status is only the failed
                          ' connection.
                          If eventlog <> "" Then Answer(eventlog)
                          f_einstellungen_server.wmi_test_btn.PerformClick()
                          status = f_einstellungen_server.status.Text
                      End Sub)

        Assert.Equal(message, status)
    End Sub

    <Fact>
    Public Sub Drive_dialog_picks_a_drive_from_the_list_and_saves_drives_and_UNC_paths()
        Prepare()
        Dim log As New List(Of String)
        StartAndClose(Sub()
                          OpenSettings("TabPage3")
                          Dim grid = f_einstellungen.server_laufwerke_DataGridView
                          f_einstellungen.Button1.PerformClick()
                          With f_einstellungen_server_laufwerke
                              ' A new drive entry starts on the drive option, with the UNC path
                              ' disabled.
                              log.Add(.laufwerk_rb.Checked & " " & .UNC_Pfad.Enabled)
                              .Server.Text = "srv1"
                              .laufwerk_btn.PerformClick()
                              Dim list = f_Einstellungen_server_laufwerke_list
                              ' Only srv1's disks with DriveType 3 are listed, C: and D:; E: with
                              ' DriveType 5 is left out.
                              log.Add(String.Join(",", list.Laufwerk_cbo.Items.Cast(Of DataRowView).Select(Function(r) r("Laufwerk"))))
                              ' Index 1 picks D:. Taking it over fills the Drive box and hides the
                              ' list, which the log records as "D: False".
                              list.Laufwerk_cbo.SelectedIndex = 1
                              list.uebernehmen_btn.PerformClick()
                              log.Add(.Drive.Text & " " & list.Visible)
                              ' A save that fails is retried on the row it made.
                              .free_space_GB.Text = "viel"
                              Answer("OK")
                              .save_btn.PerformClick()
                              .free_space_GB.Text = "20,5"
                              .save_btn.PerformClick()
                          End With
                          log.Add(Selected(grid, "Drive"))
                          ClickCell(grid, 0, Row(grid, "Drive", "D:"))
                          With f_einstellungen_server_laufwerke
                              ' Reopening the D: row shows the server and the free space as they
                              ' were saved.
                              log.Add(.Text & " " & .Server.Text & " " & .free_space_GB.Text)
                              Tick(.unc_rb, True)
                              ' The UNC option enables the path and disables the server.
                              log.Add(.UNC_Pfad.Enabled & " " & .Server.Enabled)
                              .UNC_Pfad.Text = "\\nas\sicherung"
                              .save_btn.PerformClick()
                          End With
                          ' DataGridViewTextBoxColumn2 is the grid's UNC path column; the edited
                          ' row is selected with its new path.
                          log.Add(Selected(grid, "DataGridViewTextBoxColumn2"))
                          ClickCell(grid, 0, Row(grid, "DataGridViewTextBoxColumn2", "\\nas\daten"))
                          Answer("Yes")
                          ' This deletes Prepare's \\nas\daten, so only the edited entry remains.
                          f_einstellungen_server_laufwerke.delete_btn.PerformClick()
                      End Sub)

        Assert.Equal({"True False", "C:,D:", "D: False", "D:", "Eintrag bearbeiten srv1 20,5", "True False", "\\nas\sicherung"}, log)
        StartAndClose()
        Dim drive As DataRow = dt_server_laufwerke.Rows.Cast(Of DataRow).Single()
        ' The D: entry was changed into a UNC entry: its server and drive are empty, and the free
        ' space is kept as "20,5".
        Assert.Equal({"\\nas\sicherung", "", "", "20,5"}, {drive("UNC_Pfad").ToString(), drive("server").ToString(), drive("drive").ToString(), drive("free_space_GB").ToString()})
        Assert.Equal(1, Sql("select * from server_laufwerke").Rows.Count)
    End Sub

    ''' <summary>
    ''' Cases: UNC chosen without a path; a drive without a server; "C" and "C1", since a drive must
    ''' look like "C:"; no free space; and \\NAS\Daten, which matches Prepare's \\nas\daten apart
    ''' from case.
    ''' </summary>
    <Theory>
    <InlineData(True, "", "", "", "5", "Es wurde kein UNC-Pfad (\\servername\freigabe$) eingegeben.")>
    <InlineData(False, "", "", "C:", "5", "Es wurde kein Server eingegeben.")>
    <InlineData(False, "", "srv1", "C", "5", "Das eingegebene Laufwerk ist ungültig (gültig zB C:).")>
    <InlineData(False, "", "srv1", "C1", "5", "Das eingegebene Laufwerk ist ungültig (gültig zB C:).")>
    <InlineData(False, "", "srv1", "C:", "", "Es wurde kein Wert für den freien Speicherplatz eingegeben.")>
    <InlineData(True, "\\NAS\Daten", "", "", "5", "Es gibt bereits einen Eintrag mit dem UNC-Pfad '\\NAS\Daten'.")>
    Public Sub Drive_dialog_does_not_save_an_incomplete_or_taken_entry(unc As Boolean, path As String, server As String, drive As String, free As String, message As String)
        Prepare()
        Dim status As String = ""
        StartAndClose(Sub()
                          OpenSettings("TabPage3")
                          f_einstellungen.Button1.PerformClick()
                          With f_einstellungen_server_laufwerke
                              .unc_rb.Checked = unc
                              .UNC_Pfad.Text = path
                              .Server.Text = server
                              .Drive.Text = drive
                              .free_space_GB.Text = free
                              .save_btn.PerformClick()
                              status = .status.Text
                          End With
                      End Sub)

        Assert.Equal(message, status)
        Assert.Equal(1, Sql("select * from server_laufwerke").Rows.Count)
    End Sub

    <Fact>
    Public Sub Suppress_rule_dialog_adds_edits_and_deletes_rules()
        Prepare()
        Dim log As New List(Of String)
        StartAndClose(Sub()
                          OpenSettings("TabPage4")
                          Dim grid = f_einstellungen.Eventlog_supress_DataGridView
                          f_einstellungen.Button2.PerformClick()
                          With f_einstellungen_eventlog_suppress
                              ' A new rule starts active.
                              log.Add(.Text & " " & .active.Checked)
                              .eventcode.Text = "4738"
                              .Message.Text = "Anzeigename*Test"
                              .suppress_time.Text = "08:00-17:30"
                              ' This rule has a message but no source and is still saved, as the
                              ' empty sourcename at the end shows. The first case of the theory
                              ' below, with neither a source nor a message, is refused.
                              .save_btn.PerformClick()
                          End With
                          log.Add(Selected(grid, "Code"))
                          ClickCell(grid, 0, Row(grid, "Code", "4738"))
                          With f_einstellungen_eventlog_suppress
                              log.Add(.Text & " " & .Message.Text)
                              .suppress_server.Text = "srv1;srv2"
                              .save_btn.PerformClick()
                          End With
                          ClickCell(grid, 0, Row(grid, "Code", "11"))
                          ' Saving rule 11 unchanged still leaves that row selected.
                          f_einstellungen_eventlog_suppress.save_btn.PerformClick()
                          log.Add(Selected(grid, "Code"))
                          ClickCell(grid, 0, Row(grid, "Code", "11"))
                          Answer("Yes")
                          ' Deleting rule 11 leaves only rule 4738, which the reload below checks.
                          f_einstellungen_eventlog_suppress.delete_btn.PerformClick()
                      End Sub)

        Assert.Equal({"Neuer Eintrag True", "4738", "Eintrag bearbeiten Anzeigename*Test", "11"}, log)
        StartAndClose()
        Dim rule As DataRow = dt_eventlog_suppress.Rows.Cast(Of DataRow).Single()
        ' The edit kept the time window and added the server list "srv1;srv2".
        Assert.Equal({"", "4738", "08:00-17:30", "srv1;srv2"}, {rule("sourcename").ToString(), rule("eventcode").ToString(), rule("suppress_time").ToString(), rule("suppress_server").ToString()})
    End Sub

    ''' <summary>
    ''' Cases: no source; a code that is not a number; a window whose end is before its start
    ''' (16:00-07:00 does not wrap past midnight); no hyphen; no colon in the start time; and hour
    ''' 25.
    ''' </summary>
    <Theory>
    <InlineData("", "1000", "", "Es wurde keine Source eingegeben.")>
    <InlineData("Disk", "7a", "", "EventID ist nicht numerisch.")>
    <InlineData("Disk", "7", "16:00-07:00", "Ungültiger Zeitraum (bis-Zeitpunkt vor von-Zeitpunkt)")>
    <InlineData("Disk", "7", "16:00", "Ungültiger Zeitraum (enthält keinen Bindestrich)")>
    <InlineData("Disk", "7", "8-9", "Ungültiger Zeitraum ('von' enthält keinen Doppelpunkt)")>
    <InlineData("Disk", "7", "25:00-26:00", "Ungültiger Zeitraum (Stunde (von) nicht zw. 0-24)")>
    Public Sub Suppress_rule_dialog_does_not_save_an_invalid_rule(source As String, code As String, time As String, message As String)
        Prepare()
        Dim status As String = ""
        StartAndClose(Sub()
                          OpenSettings("TabPage4")
                          f_einstellungen.Button2.PerformClick()
                          With f_einstellungen_eventlog_suppress
                              .Sourcename.Text = source
                              .eventcode.Text = code
                              .suppress_time.Text = time
                              .save_btn.PerformClick()
                              status = .status.Text
                          End With
                      End Sub)

        Assert.Equal(message, status)
        ' Only Prepare's rule is in the table, so a refused rule writes nothing.
        Assert.Equal(1, Sql("select * from eventlog_suppress").Rows.Count)
    End Sub

End Class
