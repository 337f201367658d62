''' <summary>The start, with and without its database.</summary>
Public Class StartTests

    <Fact>
    Public Sub Start_with_database_loads_settings_servers_drives_and_rules_and_counts_down()
        NewFolder()
        ' srv1 is active and alt is not; the drive and the suppress rule each have one row.
        Sql("INSERT INTO server VALUES (1, 'srv1', 1, 1, 0, 0, 0); INSERT INTO server VALUES (2, 'alt', 0, 1, 0, 0, 0);" &
            "INSERT INTO server_laufwerke VALUES (1, NULL, 'srv1', 'C:', 10, 1);" &
            "INSERT INTO eventlog_suppress VALUES (1, 'Quelle', 7, NULL, 1, NULL, NULL)")
        Dim running As Boolean
        ' The timer state is read when the window shows, before it is closed.
        StartAndClose(Sub() running = MainForm.Timer_Run.Enabled)

        Assert.True(running)
        Assert.Equal("", MainForm.Status_fehler.Text)
        Assert.Equal(17, CInt(dt_einstellungen.Rows(0)("version")))
        ' Only the active server is loaded.
        Assert.Equal({"srv1"}, dt_server.Rows.Cast(Of DataRow).Select(Function(r) r("server_name").ToString()))
        Assert.Equal(1, dt_server_laufwerke.Rows.Count)
        ' Each loaded rule starts with a match count of 0.
        Assert.Equal(0, CInt(dt_eventlog_suppress.Rows(0)("anz")))
        Assert.True(dt_eventlog.Columns.Contains("sec_Username"))
    End Sub

    <Theory>
    <InlineData(False, "Die Datei 'ServerStatus.mdb' wurde nicht gefunden.")>
    <InlineData(True, "Auf die Tabelle 'einstellungen' kann nicht zugegriffen werden (There is no row at position 0.).")>
    Public Sub Start_without_database_or_settings_row_shows_the_error_and_closes_by_itself(withDatabase As Boolean, message As String)
        ' The start fails at once without the file or with the settings table emptied. The message
        ' names the file or the table, and for the table it adds the row error.
        NewFolder(withDatabase)
        If withDatabase Then Sql("DELETE FROM einstellungen")
        ' The abort tick counter is global, so its value before the start is recorded; it must
        ' rise by exactly one.
        Dim ticks As Integer = vProgramm_abbruch_tick
        ' This calls Start, not StartAndClose, because after the error the window closes by
        ' itself.
        Start()

        Assert.Equal(message, MainForm.Status_fehler.Text)
        Assert.False(MainForm.Timer_Run.Enabled)
        Assert.False(MainForm.Button1.Enabled)
        Assert.Equal(ticks + 1, vProgramm_abbruch_tick)
    End Sub

    <Fact>
    Public Sub Start_without_active_server_stops_the_run_and_leaves_the_settings_open()
        NewFolder()
        ' The only server is inactive.
        Sql("INSERT INTO server VALUES (1, 'srv1', 0, 1, 0, 0, 0)")
        StartAndClose()

        Assert.Equal("In den Einstellungen sind keine (aktiven) Einträge definiert.", MainForm.Status_fehler.Text)
        Assert.False(MainForm.Timer_Run.Enabled)
        Assert.True(MainForm.einstellungen_btn.Enabled)
    End Sub

    <Theory>
    <InlineData("debug=1", True)>
    <InlineData("debug = 1", True)>
    <InlineData("debug=0", False)>
    Public Sub Debug_button_shows_only_with_debug_1_in_the_ini_file(ini As String, shown As Boolean)
        NewFolder()
        Sql("INSERT INTO server VALUES (1, 'srv1', 1, 1, 0, 0, 0)")
        ' The ini has a section header. Spaces around the equals sign are accepted, and only the
        ' value 1 shows the button.
        IO.File.WriteAllText("ServerStatus.ini", "[ServerStatus]" & vbCrLf & ini & vbCrLf)
        Dim visible As Boolean
        StartAndClose(Sub() visible = MainForm.debug_btn.Visible)

        Assert.Equal(shown, visible)
    End Sub

End Class
