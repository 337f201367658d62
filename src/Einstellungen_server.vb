' Edits one row of the "server" table. Saving checks the server name and the eventlog choice,
' refuses a name that another row already uses, and writes the form's values back through dt_save
' and dt_to_db. Deleting removes the row whose ID the form holds. Both paths report through
' Class_einstellungen.status_show, refresh the server grid and close the form. A test button opens
' a WMI scope to the named server, reads its operating system caption and can also query today's
' System eventlog entries, while a timer tick handler fades the status label's text toward white.
' The database and WMI helpers report failures through the shared error_description, which is
' cleared before each of those calls.
Imports System.Management

Public Class Einstellungen_server
    ''' <summary>
    ''' The checks run in a fixed order: the control exists, the name is not blank, an eventlog is
    ''' chosen, and the name is unique. Each failure shows a message and returns before any row is
    ''' created or changed.
    ''' </summary>
    Private Sub save_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles save_btn.Click
        Dim call_status As String
        Dim cEinstellungen As New Class_einstellungen
        Dim my_control As Control

        ' Shows an empty, non-error status before any check runs.
        cEinstellungen.status_show(Me, "", False)

        Try
            Dim control_name As String = "Server_name"
            my_control = Class_h_form_controls.control_get_by_name(Me, control_name)

            If IsNothing(my_control) = True Then
                call_status = "Das Feld '" & control_name & "' wurde nicht gefunden."
                cEinstellungen.status_show(Me, call_status, True)
                Exit Sub
            End If

            ' textbox_nz falls back to "" here, so a blank field stops the save.
            If Class_h_form_controls.textbox_nz(my_control, "") = "" Then
                call_status = "Es wurde kein Server eingegeben."
                cEinstellungen.status_show(Me, call_status, True)
                my_control.Focus()
                Exit Sub
            End If

            ' Passes if "all" is checked or at least one of application, security and system is
            ' checked. For example, with only security checked the save goes on. On failure the
            ' focus goes to the server name field.
            If logfile_all.Checked = False _
                AndAlso (logfile_application.Checked = False _
                And logfile_security.Checked = False _
                And logfile_system.Checked = False) Then

                call_status = "Es wurde kein Eventlog gewählt."
                cEinstellungen.status_show(Me, call_status, True)
                my_control.Focus()
                Exit Sub
            End If

            Dim id_akt As Long = 0
            If Len(ID.Text) > 0 Then
                ' An empty ID means a new entry and stays 0. Non-numeric text makes CInt throw,
                ' which the Catch at the end turns into a status message.
                id_akt = CInt(ID.Text)
            End If

            Dim tabname As String = "server"
            Dim my_datatable As New DataTable

            'Test ob übername
            error_description = ""
            ' Looks for another row with the same name, leaving out the row being edited. For a
            ' new entry id_akt is 0, so every stored row counts. Single quotes are doubled so that
            ' a name containing one stays inside the SQL literal.
            my_datatable = db_to_dt("select * from " & tabname & " where server_name = '" & Replace(Server_name.Text, "'", "''") & "' AND id <>" & id_akt, False, "")
            ' db_to_dt reports a failure only by filling error_description, which was cleared just
            ' above, so any text here comes from this query.
            If error_description <> "" Then
                call_status = "Beim Zugriff auf die Tabelle '" & tabname & "' ist ein Fehler aufgetreten (" & error_description & ")."
                cEinstellungen.status_show(Me, call_status, True)
                Exit Sub
            End If
            If my_datatable.Rows.Count > 0 Then
                call_status = "Es gibt bereits einen Eintrag mit dem Servernamen '" & Server_name.Text & "'."
                cEinstellungen.status_show(Me, call_status, True)
                Server_name.Focus()
                Exit Sub
            End If


            ' A new entry first gets a row holding only its ID. The row is then read back, so new
            ' and edited entries go through the same dt_save and dt_to_db steps. The ID goes into
            ' the form, so a save that fails below is retried on this row, not on another new one.
            If id_akt = 0 Then
                'Erstelle neue ID
                id_akt = get_next_id(tabname)

                'Neuen DS anlegen
                Dim sqltext = "INSERT INTO " & tabname & " (ID) VALUES (" & id_akt & ")"
                error_description = ""
                ' db_execute signals failure only through error_description. In that case the
                ' form's ID is not set, so the next attempt starts a new entry again.
                db_execute(sqltext, False)
                If error_description <> "" Then
                    cEinstellungen.status_show(Me, error_description, True)
                    Exit Sub
                End If
                ID.Text = id_akt
            End If

            'Satz zu id lesen
            my_datatable = db_to_dt("select * from " & tabname & " where id =" & id_akt, False, "")

            ' error_description is not cleared before this read. Every earlier step returned if it
            ' held text, so text here comes from the steps since then.
            If error_description <> "" Then
                call_status = "Beim Laden des Eintrags ist ein Fehler aufgetreten (" & error_description & ")."
                cEinstellungen.status_show(Me, call_status, True)
                Exit Sub
            End If

            'Satz aus Formular übernehmen
            Dim no_save_fields As String
            Dim error_string As String = ""

            ' The three field names are joined with semicolons into the one string that dt_save
            ' takes as its no-save field list.
            no_save_fields = "Typ;" _
                                            & "WindowsAuthentication;" _
                                            & "Port"

            ' When dt_save returns False, its message in error_string is shown and the row is not
            ' written to the database.
            If Class_h_Form.dt_save(Me, my_datatable, -1, no_save_fields, False, "Speichern", error_string) = False Then
                cEinstellungen.status_show(Me, error_string, True)
                Exit Sub
            End If

            'Angepassten Datensatz in DB speichern
            If dt_to_db(my_datatable, tabname, "ID") = False Then
                ' dt_to_db returns only True or False, so the reason comes from error_description.
                cEinstellungen.status_show(Me, error_description, True)
                Exit Sub
            End If

            'MEldung ausgeben wenn alles abgespeichert ist
            cEinstellungen.status_show(Me, "Eintrag wurde gespeichert.", False)
            cEinstellungen.status_ausblenden(Me, 1)
            ' The grid is redrawn with the saved ID before the form closes.
            cEinstellungen.server_datagridview_view(id_akt)
            Me.Close()

        Catch ex As Exception
            ' Any unexpected exception, including a failed CInt above, ends up here as a red
            ' status message.
            call_status = Err.Description
            cEinstellungen.status_show(Me, call_status, True)
        End Try
    End Sub

    ''' <summary>
    ''' Each tick sets the interval to 15 and raises R, G and B of the status text by 5. Starting
    ''' from black (0,0,0), the 50th tick reaches 250, and the 51st reaches 255 on all channels,
    ''' which stops the timer and clears the text.
    ''' </summary>
    Private Sub Timer_status_ausblenden_Tick(sender As System.Object, e As System.EventArgs) Handles Timer_status_ausblenden.Tick
        Try
            Timer_status_ausblenden.Interval = 15
            Dim red_akt As Integer = status.ForeColor.R
            Dim green_akt As Integer = status.ForeColor.G
            Dim blue_akt As Integer = status.ForeColor.B

            blue_akt = blue_akt + 5
            red_akt = red_akt + 5
            green_akt = green_akt + 5

            ' Stops only when all three channels reach 255. A channel that gets there first is
            ' clamped at 255 in the Else branch while the others keep rising. For example, red
            ' text (200,0,0) holds R at 255 after 11 ticks and fades on until G and B catch up.
            If blue_akt >= 255 And green_akt >= 255 And red_akt >= 255 Then
                Timer_status_ausblenden.Enabled = False
                status.Text = ""
                ' Lets the cleared label repaint at once instead of waiting for the tick handler
                ' to return.
                Application.DoEvents()
                Exit Sub
            Else
                If blue_akt > 255 Then blue_akt = 255
                If red_akt > 255 Then red_akt = 255
                If green_akt > 255 Then green_akt = 255

                status.ForeColor = Color.FromArgb(0, red_akt, green_akt, blue_akt)
            End If

            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub delete_btn_Click(sender As System.Object, e As System.EventArgs) Handles delete_btn.Click
        Dim cEinstellungen As New Class_einstellungen

        ' DefaultButton2 makes No the default, so pressing Enter cancels the delete.
        If MsgBox("Soll der Eintrag gelöscht werden?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Eintrag löschen") = MsgBoxResult.No Then Exit Sub

        Dim tabname As String = "server"

        Try
            Dim id_akt As Long = 0
            If Len(ID.Text) > 0 Then
                id_akt = CInt(ID.Text)
            End If

            error_description = ""
            ' With an empty ID field, id_akt stays 0 and the statement targets id 0.
            Dim sqltext As String = "delete * from " & tabname & " where id = " & id_akt
            db_execute(sqltext, False)

            If error_description <> "" Then
                cEinstellungen.status_show(Me, error_description, True)
                Exit Sub
            End If

            cEinstellungen.status_show(Me, "Eintrag wurde gelöscht.", False)
            cEinstellungen.status_ausblenden(Me, 1)
            ' The grid is refreshed with 0 instead of the deleted ID.
            cEinstellungen.server_datagridview_view(0)
            Me.Close()

        Catch ex As Exception
            cEinstellungen.status_show(Me, Err.Description, True)
        End Try
    End Sub

    ''' <summary>
    ''' Redraws two dark gray separator lines at y=37 and y=155, each 900 pixels wide, on every
    ''' paint. The pen is disposed after each repaint.
    ''' </summary>
    Private Sub Einstellungen_server_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim Linien_farbe As New System.Drawing.Pen(Color.DarkGray, 1)
        Dim elements_zeichnen As Graphics = e.Graphics

        elements_zeichnen.DrawLine(Linien_farbe, 0, 37, 900, 37)
        elements_zeichnen.DrawLine(Linien_farbe, 0, 155, 900, 155)
        Linien_farbe.Dispose()
    End Sub

    ''' <summary>
    ''' Uses the same name checks as saving, then tests WMI in two stages: an operating system
    ''' query, then an optional eventlog query. Each way out resets the cursor to the default.
    ''' </summary>
    Private Sub wmi_test_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles wmi_test_btn.Click
        Dim call_status As String
        Dim servername As String
        Dim my_control As Control
        Dim my_string As String = ""
        Dim cEinstellungen As New Class_einstellungen

        cEinstellungen.status_show(Me, "", False)

        Try
            Dim control_name As String = "Server_name"
            my_control = Class_h_form_controls.control_get_by_name(Me, control_name)

            If IsNothing(my_control) = True Then
                my_string = "Das Feld '" & control_name & "' wurde nicht gefunden."
                cEinstellungen.status_show(Me, my_string, True)
                Exit Sub
            End If

            servername = Class_h_form_controls.textbox_nz(my_control, "")

            If servername = "" Then
                my_string = "Es wurde kein Server eingegeben."
                cEinstellungen.status_show(Me, my_string, True)
                my_control.Focus()
                Exit Sub
            End If

            ' DoEvents lets the wait cursor appear before the WMI calls block the UI thread.
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()

            'WMI-Verbindung testen
            error_description = ""
            Dim my_mos As System.Management.ManagementObjectSearcher
            Dim scope As System.Management.ManagementScope
            Dim moCollection As System.Management.ManagementObjectCollection
            Dim mo As System.Management.ManagementObject

            ' A Nothing result means the connection failed. The reason is read from
            ' error_description, cleared just above.
            scope = wmi_connect(servername)

            If IsNothing(scope) = True Then
                call_status = "WMI-Zugriff Fehler (" & error_description & ")."
                cEinstellungen.status_show(Me, call_status, True)
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            my_mos = New ManagementObjectSearcher(scope.Path.ToString, "select * from Win32_OperatingSystem")
            moCollection = my_mos.Get()

            ' Builds the caption plus the service pack major version when that value is not
            ' DBNull. The status shows the result for the last object. The inner Try keeps one
            ' unreadable object from ending the loop.
            For Each mo In moCollection
                my_string = mo.GetPropertyValue("caption")
                Try
                    If IsDBNull(mo.GetPropertyValue("ServicePackMajorVersion")) = False Then
                        my_string = my_string & " Service Pack " & mo.GetPropertyValue("ServicePackMajorVersion")
                    End If

                    cEinstellungen.status_show(Me, "WMI-Zugriff OK." & vbCrLf & my_string, False)
                Catch ex As Exception
                End Try
            Next

            Me.Cursor = Cursors.Default
            ' Answering No fades the status after 3 and ends the test. Yes goes on to query the
            ' System eventlog.
            If MsgBox("Soll auch der Eventlog-Zugriff getestet werden?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "WMI Zugriff") = MsgBoxResult.No Then
                cEinstellungen.status_ausblenden(Me, 3)
                Exit Sub
            End If

            'Test Event-Druzgriff
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()
            Try
                ' Converts today's date to WMI date format, so the query asks only for System log
                ' entries written after it.
                Dim my_time As String = MiscHelpers.date_to_wmidate(Today(), True)

                my_mos = New ManagementObjectSearcher(scope.Path.ToString, "Select * from Win32_NTLogEvent Where logfile ='system' AND Timewritten > '" & my_time & "'")
                moCollection = my_mos.Get()

                ' Reading Count walks the result, so an eventlog access error is raised inside
                ' this Try. The number itself is not used.
                Dim retval As Integer = moCollection.Count

                Me.Cursor = Cursors.Default
                cEinstellungen.status_show(Me, "WMI-Zugriff OK (Eventlog)." & vbCrLf & my_string, False)
                cEinstellungen.status_ausblenden(Me, 3)
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                cEinstellungen.status_show(Me, "WMI-Zugriff Fehler (Eventlog)." & vbCrLf & Err.Description, True)
            End Try

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            cEinstellungen.status_show(Me, Err.Description, True)
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub logfile_all_CheckedChanged(sender As Object, e As EventArgs) Handles logfile_all.CheckedChanged
        ' Acts only while the checkbox has focus, so changes made in code while it is unfocused do
        ' not call server_view.
        If logfile_all.Focused = True Then
            Dim cEinstellungen As New Class_einstellungen
            cEinstellungen.server_view()
        End If
    End Sub
End Class
