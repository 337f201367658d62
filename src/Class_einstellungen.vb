''' <summary>
''' Drives a settings dialog, its three grids and three edit dialogs: one for servers, one for
''' drives (server_laufwerke) and one for eventlog suppression rules. einstellungen_öffnen loads the
''' settings row into the shared dt_einstellungen, binds it to a new form through dt_load, fills the
''' three grids and shows the form only if every step succeeded. Each edit method closes the
''' previous instance held in a shared form variable, builds a new one next to the settings form,
''' and then either loads a row by id or presets defaults. The *_view methods then enable controls
''' to match the checkboxes or radio buttons. Database failures are detected through the shared
''' error_description, which is cleared before every db_to_dt call.
''' </summary>
Public Class Class_einstellungen
    ''' <summary>
    ''' When logfile_all is checked, the three single-log checkboxes are disabled; otherwise they
    ''' are enabled. Any exception, such as the form variable being unset, is swallowed.
    ''' </summary>
    Sub server_view()
        Try
            With f_einstellungen_server
                If .logfile_all.Checked Then
                    .logfile_system.Enabled = False
                    .logfile_security.Enabled = False
                    .logfile_application.Enabled = False
                Else
                    .logfile_system.Enabled = True
                    .logfile_security.Enabled = True
                    .logfile_application.Enabled = True
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' An xid of 0 means a new entry, because Nothing compared with a Long is 0; any other value
    ''' loads the row with that id.
    ''' </summary>
    Sub server_bearbeiten(xid As Long, xzeile As Integer)
        Dim ToolTips As New ToolTip()
        Dim tablename As String = "server"
        ' Closing the previous instance first keeps a single edit form per shared variable; if it
        ' cannot be closed, the exception is ignored.
        Try
            f_einstellungen_server.Close()
        Catch ex As Exception
        End Try
        f_einstellungen_server = New Einstellungen_server()
        With f_einstellungen_server
            ' Positions the form 80 pixels below and 10 to the right of f_einstellungen, so
            ' einstellungen_öffnen must already have created that form.
            .Top = f_einstellungen.Top + 80
            .Left = f_einstellungen.Left + 10

            ToolTips.SetToolTip(.save_btn, "Speichern")
            ToolTips.SetToolTip(.delete_btn, "Eintrag löschen")
            ToolTips.SetToolTip(.Server_name, "Servername")
            ToolTips.SetToolTip(.logfile_all, "Alle Eventlogs")
            ToolTips.SetToolTip(.logfile_system, "System Eventlog")
            ToolTips.SetToolTip(.logfile_security, "Security Eventlog")
            ToolTips.SetToolTip(.logfile_application, "Application Eventlog")
            ToolTips.SetToolTip(.wmi_test_btn, "WMI-Zugriff testen")

        End With
        Dim dt As New DataTable
        If xid <> Nothing Then
            ' Clearing the shared error text first means a message left over from an earlier query
            ' cannot be read as a failure of this one.
            error_description = ""
            dt = db_to_dt("select * from " & tablename & " where id =" & xid, False, "")
            If error_description <> "" Then
                MsgBox("Beim Laden des Eintrags ist ein Fehler aufgetreten (" & error_description & ").", MsgBoxStyle.Critical, vcaption)
                Return
            End If
            Dim ret_err As String = ""
            ' The same semicolon-separated column list is passed to dt_load, with row argument -1,
            ' by all three edit methods.
            Dim dt_not_load As String = "Typ;WindowsAuthentication;Port"
            Dim ret = dt_load(f_einstellungen_server, dt, -1, dt_not_load, False, "Eintrag bearbeiten", ret_err)
            ' On failure the method returns before Show, so the newly created form stays hidden.
            If Not ret Then Return
            With f_einstellungen_server
                .Text = "Eintrag bearbeiten"
                .delete_btn.Visible = True
            End With
        Else
            With f_einstellungen_server
                .Text = "Neuer Eintrag"
                ' New servers start with the name returned by computer(), marked active, with all
                ' eventlogs selected.
                .Server_name.Text = computer()
                .delete_btn.Visible = False
                ' The status label is moved to x = 174 and widened to 430 only for new entries,
                ' where delete_btn is hidden.
                .status.Left = 174
                .status.Width = 430
                .active.Checked = True
                .logfile_all.Checked = True
            End With
        End If
        ' Runs after the values are set so that the enabled state of the log checkboxes matches
        ' the loaded or preset logfile_all value.
        server_view()
        f_einstellungen_server.Show()

    End Sub

    ''' <summary>
    ''' The UNC and drive modes are mutually exclusive: the UNC radio enables only UNC_Pfad, and the
    ''' other mode enables Server, Drive and laufwerk_btn instead.
    ''' </summary>
    Sub server_laufwerke_view()
        Try
            With f_einstellungen_server_laufwerke
                If .unc_rb.Checked Then
                    .UNC_Pfad.Enabled = True
                    .Server.Enabled = False
                    .Drive.Enabled = False
                    .laufwerk_btn.Enabled = False
                Else
                    .UNC_Pfad.Enabled = False
                    .Server.Enabled = True
                    .Drive.Enabled = True
                    .laufwerk_btn.Enabled = True
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub
    Sub server_laufwerke_bearbeiten(xid As Long, xzeile As Integer)
        Dim ToolTips As New ToolTip()
        Dim tablename As String = "server_laufwerke"
        Try
            f_einstellungen_server_laufwerke.Close()
        Catch ex As Exception
        End Try
        f_einstellungen_server_laufwerke = New Einstellungen_server_laufwerke()
        With f_einstellungen_server_laufwerke
            .Top = f_einstellungen.Top + 80
            .Left = f_einstellungen.Left + 10

            ToolTips.SetToolTip(.save_btn, "Speichern")
            ToolTips.SetToolTip(.delete_btn, "Eintrag löschen")
            ToolTips.SetToolTip(.UNC_Pfad, "UNC-Pfad (zB \\server\c$)")
            ToolTips.SetToolTip(.free_space_GB, "freier Speicherplatz in GB")

        End With
        Dim dt As New DataTable
        If xid <> Nothing Then
            error_description = ""
            dt = db_to_dt("select * from " & tablename & " where id =" & xid, False, "")
            If error_description <> "" Then
                MsgBox("Beim Laden des Eintrags ist ein Fehler aufgetreten (" & error_description & ").", MsgBoxStyle.Critical, vcaption)
                Return
            End If
            Dim ret_err As String = ""
            Dim dt_not_load As String = "Typ;WindowsAuthentication;Port"
            Dim ret = dt_load(f_einstellungen_server_laufwerke, dt, -1, dt_not_load, False, "Eintrag bearbeiten", ret_err)
            If Not ret Then Return
            With f_einstellungen_server_laufwerke
                .Text = "Eintrag bearbeiten"
                .delete_btn.Visible = True
                ' The mode is derived from the loaded data: an empty UNC_Pfad selects drive mode,
                ' while a value such as \\server\c$ selects UNC mode.
                If Len(.UNC_Pfad.Text) = 0 Then
                    .laufwerk_rb.Checked = True
                Else
                    .unc_rb.Checked = True
                End If
            End With
        Else
            With f_einstellungen_server_laufwerke
                .Text = "Neuer Eintrag"
                .delete_btn.Visible = False
                .status.Left = 174
                .status.Width = 430
                .active.Checked = True
                ' New drive entries default to drive mode, and server_laufwerke_view below enables
                ' the matching controls.
                .laufwerk_rb.Checked = True
            End With
        End If
        server_laufwerke_view()
        f_einstellungen_server_laufwerke.Show()

    End Sub
    ''' <summary>
    ''' Follows the same load-or-preset sequence as the other edit methods, but it has no view step,
    ''' so no controls are enabled or disabled after loading.
    ''' </summary>
    Sub eventlog_suppress_bearbeiten(xid As Long, xzeile As Integer)
        Dim ToolTips As New ToolTip()
        Dim tablename As String = "eventlog_suppress"
        Try
            f_einstellungen_eventlog_suppress.Close()
        Catch ex As Exception
        End Try
        f_einstellungen_eventlog_suppress = New Einstellungen_eventlog_suppress()
        With f_einstellungen_eventlog_suppress
            .Top = f_einstellungen.Top + 80
            .Left = f_einstellungen.Left + 10

            ToolTips.SetToolTip(.save_btn, "Speichern")
            ToolTips.SetToolTip(.delete_btn, "Eintrag löschen")
            ToolTips.SetToolTip(.Sourcename, "Source (Eventlog)")
            ToolTips.SetToolTip(.eventcode, "Event ID (Eventlog)")
            ToolTips.SetToolTip(.Message, "Message (Eventlog)")

        End With
        Dim dt As New DataTable
        If xid <> Nothing Then
            error_description = ""
            dt = db_to_dt("select * from " & tablename & " where id =" & xid, False, "")
            If error_description <> "" Then
                MsgBox("Beim Laden des Eintrags ist ein Fehler aufgetreten (" & error_description & ").", MsgBoxStyle.Critical, vcaption)
                Return
            End If
            Dim ret_err As String = ""
            Dim dt_not_load As String = "Typ;WindowsAuthentication;Port"
            Dim ret = dt_load(f_einstellungen_eventlog_suppress, dt, -1, dt_not_load, False, "Eintrag bearbeiten", ret_err)
            If Not ret Then Return
            With f_einstellungen_eventlog_suppress
                .Text = "Eintrag bearbeiten"
                .delete_btn.Visible = True
            End With
        Else
            With f_einstellungen_eventlog_suppress
                .Text = "Neuer Eintrag"
                .status.Left = 174
                .status.Width = 430
                .delete_btn.Visible = False
                .active.Checked = True
            End With
        End If
        f_einstellungen_eventlog_suppress.Show()

    End Sub

    Sub einstellungen_öffnen()
        Dim cServerStatus As New Class_ServerStatus()
        ' Without a database name nothing is loaded and no form is opened.
        If v_db_name = "" Then Return
        ' Calling status_fehler_show with an empty text clears any earlier error before the new
        ' load.
        cServerStatus.status_fehler_show("", True)
        error_description = ""
        dt_einstellungen = db_to_dt("select * from einstellungen", True, "")
        If error_description <> "" Then
            cServerStatus.status_fehler_show(error_description, True)
            Return
        End If
        ' Timer_Abbruch on the main form is stopped only after the settings row loaded without
        ' error.
        MainForm.Timer_Abbruch.Enabled = False

        Dim ToolTips As New ToolTip()
        Try
            f_einstellungen.Close()
        Catch ex As Exception
        End Try

        f_einstellungen = New einstellungen()
        ToolTips.SetToolTip(f_einstellungen.SMTP_Server, "SMTP Server")
        ToolTips.SetToolTip(f_einstellungen.SMTP_Server_Port, "Port (25)")
        ToolTips.SetToolTip(f_einstellungen.SMTP_SSL, "SSL Verschlüsselung")
        ToolTips.SetToolTip(f_einstellungen.save_btn, "Speichern")
        ToolTips.SetToolTip(f_einstellungen.Mail_test_btn, "Testmail senden")
        ' The tooltip embeds the current value of vAudit_AD_EventsIDs, so it reflects that value
        ' when the form is built.
        ToolTips.SetToolTip(f_einstellungen.Audit_AD, "AD Events (" & vAudit_AD_EventsIDs & ")")
        ToolTips.SetToolTip(f_einstellungen.smtp_user, "Benutzername (SMTP Server)")
        ToolTips.SetToolTip(f_einstellungen.smtp_pwd, "Kennwort (SMTP Server)")
        ToolTips.SetToolTip(f_einstellungen.SMTP_from, "eMail Adresse (Sender)")
        ToolTips.SetToolTip(f_einstellungen.SMTP_to, "eMail Empfänger (mehrere Empfänger mit ; trennen")
        ToolTips.SetToolTip(f_einstellungen.SMTP_cc, "eMail Empfänger CC (mehrere Empfänger mit ; trennen")
        ToolTips.SetToolTip(f_einstellungen.server_new_btn, "Eintrag hinzufügen")
        ToolTips.SetToolTip(f_einstellungen.AuditFailureIsError, "Audit Failure (Security Eventlog) als Fehler werten")
        ToolTips.SetToolTip(f_einstellungen.File_Create, "Datei erstellen")
        ToolTips.SetToolTip(f_einstellungen.File_Create_only, "kein Mail senden, nur Datei erstellen")
        ToolTips.SetToolTip(f_einstellungen.LoggedOnUser, "Anmeldungen (LoggedOnUser) auflisten")

        Dim ret_err As String = ""
        ' Here the column-list argument to dt_load is "version" rather than the list the edit
        ' dialogs use.
        Dim ret = dt_load(f_einstellungen, dt_einstellungen, -1, "version", False, "Einstellungen", ret_err)
        If Not ret Then : Return : End If
        ' The grids are filled in order: drives, servers, then suppression rules. The first one
        ' that returns False stops the method before Show, leaving the created settings form
        ' hidden.
        If Not server_laufwerke_datagridview_view(0) Then : Return : End If
        If Not server_datagridview_view(0) Then : Return : End If
        If Not eventlog_supress_datagridview_view(0) Then : Return : End If
        f_einstellungen.Show()

    End Sub

    ''' <summary>
    ''' Returns False only when the query reports an error; exceptions during grid setup are
    ''' swallowed and the result is still True. A nonzero xid selects the row with that ID, and 0
    ''' selects none.
    ''' </summary>
    Function server_datagridview_view(ByVal xid As Long) As Boolean
        server_datagridview_view = False
        Dim cServerStatus As New Class_ServerStatus()
        Try


            Dim dt As New DataTable
            error_description = ""
            dt = db_to_dt("select * from server order by server_name", True, "")
            If error_description <> "" Then
                cServerStatus.status_fehler_show("Beim Laden der Einstellungen (Server) ist ein Fehler aufgetreten (" & error_description & ").", True)
                Return False
            End If
            With f_einstellungen.server_datagridview
                ' With AutoGenerateColumns off, only the columns already defined on the grid are
                ' shown, bound to the table by their DataPropertyName.
                .AutoGenerateColumns = False
                .DataSource = dt

                .MultiSelect = False
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect

                .ReadOnly = True
                .AllowDrop = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False

                .RowHeadersVisible = False
                .ColumnHeadersVisible = True
                .AllowUserToResizeRows = False

                .BorderStyle = BorderStyle.None
                .GridColor = Color.LightSteelBlue
                .BackgroundColor = Color.White
                .ForeColor = Color.Black


                .DefaultCellStyle.SelectionForeColor = Color.Black
                .DefaultCellStyle.SelectionBackColor = Color.LightSteelBlue
                .ColumnHeadersDefaultCellStyle.Font = New Font("Verdana", 10, FontStyle.Regular, GraphicsUnit.Pixel)

                ' An exception from this block, for example when the grid has no column of that
                ' name, is swallowed so the rest of the setup continues.
                Try
                    Dim column As DataGridViewColumn
                    column = .Columns("HeaderDescription")
                    column.Width = 0
                    column.Visible = False
                Catch ex As Exception
                End Try

                ' The first row whose ID cell converts to xid is selected and the scan stops; with
                ' xid = 7 and IDs 3, 7, 9, row 1 is selected. Rows whose cell cannot be converted
                ' by CInt are skipped through the inner catch.
                If xid <> Nothing Then
                    Dim i As Integer
                    For i = 0 To .Rows.Count - 1
                        Try
                            If CInt(.Item("ID", i).Value) = xid Then
                                .Rows(i).Selected = True
                                Exit For
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If
            End With
        Catch ex As Exception
        End Try
        ' This line is reached both after a normal run and after an exception in the outer try, so
        ' only a query error yields False.
        server_datagridview_view = True
    End Function
    ''' <summary>
    ''' Works like server_datagridview_view, with rules sorted by sourcename, then eventcode, then
    ''' message, and errors reported under the Eventlog supress label.
    ''' </summary>
    Function eventlog_supress_datagridview_view(ByVal xid As Long) As Boolean
        eventlog_supress_datagridview_view = False
        Dim cServerStatus As New Class_ServerStatus()
        Try


            Dim dt As New DataTable
            error_description = ""
            dt = db_to_dt("select * from eventlog_suppress order by sourcename, eventcode, message", True, "")
            If error_description <> "" Then
                cServerStatus.status_fehler_show("Beim Laden der Einstellungen (Eventlog supress) ist ein Fehler aufgetreten (" & error_description & ").", True)
                Return False
            End If
            With f_einstellungen.Eventlog_supress_DataGridView
                .AutoGenerateColumns = False
                .DataSource = dt

                .MultiSelect = False
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect

                .ReadOnly = True
                .AllowDrop = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False

                .RowHeadersVisible = False
                .ColumnHeadersVisible = True
                .AllowUserToResizeRows = False

                .BorderStyle = BorderStyle.None
                .GridColor = Color.LightSteelBlue
                .BackgroundColor = Color.White
                .ForeColor = Color.Black


                .DefaultCellStyle.SelectionForeColor = Color.Black
                .DefaultCellStyle.SelectionBackColor = Color.LightSteelBlue
                .ColumnHeadersDefaultCellStyle.Font = New Font("Verdana", 10, FontStyle.Regular, GraphicsUnit.Pixel)

                Try
                    Dim column As DataGridViewColumn
                    column = .Columns("HeaderDescription")
                    column.Width = 0
                    column.Visible = False
                Catch ex As Exception
                End Try

                If xid <> Nothing Then
                    Dim i As Integer
                    For i = 0 To .Rows.Count - 1
                        Try
                            If CInt(.Item("ID", i).Value) = xid Then
                                .Rows(i).Selected = True
                                Exit For
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If
            End With
        Catch ex As Exception
        End Try
        eventlog_supress_datagridview_view = True
    End Function
    ''' <summary>
    ''' Works like server_datagridview_view, with drives sorted by unc_pfad, then server, then
    ''' drive.
    ''' </summary>
    Function server_laufwerke_datagridview_view(ByVal xid As Long) As Boolean
        server_laufwerke_datagridview_view = False
        Dim cServerStatus As New Class_ServerStatus()
        Try


            Dim dt As New DataTable
            error_description = ""
            dt = db_to_dt("select * from server_laufwerke order by unc_pfad, server, drive", True, "")
            If error_description <> "" Then
                cServerStatus.status_fehler_show("Beim Laden der Einstellungen (Laufwerke) ist ein Fehler aufgetreten (" & error_description & ").", True)
                Return False
            End If
            With f_einstellungen.server_laufwerke_DataGridView
                .AutoGenerateColumns = False
                .DataSource = dt

                .MultiSelect = False
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect

                .ReadOnly = True
                .AllowDrop = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False

                .RowHeadersVisible = False
                .ColumnHeadersVisible = True
                .AllowUserToResizeRows = False

                .BorderStyle = BorderStyle.None
                .GridColor = Color.LightSteelBlue
                .BackgroundColor = Color.White
                .ForeColor = Color.Black


                .DefaultCellStyle.SelectionForeColor = Color.Black
                .DefaultCellStyle.SelectionBackColor = Color.LightSteelBlue
                .ColumnHeadersDefaultCellStyle.Font = New Font("Verdana", 10, FontStyle.Regular, GraphicsUnit.Pixel)

                Try
                    Dim column As DataGridViewColumn
                    column = .Columns("HeaderDescription")
                    column.Width = 0
                    column.Visible = False
                Catch ex As Exception
                End Try

                If xid <> Nothing Then
                    Dim i As Integer
                    For i = 0 To .Rows.Count - 1
                        Try
                            If CInt(.Item("ID", i).Value) = xid Then
                                .Rows(i).Selected = True
                                Exit For
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If
            End With
        Catch ex As Exception
        End Try
        server_laufwerke_datagridview_view = True
    End Function
    ''' <summary>
    ''' Starts the hide timer of the form named by f1, matched case-insensitively against four known
    ''' names; other names do nothing. The timer is reached through the shared form variables rather
    ''' than through f1.
    ''' </summary>
    Sub status_ausblenden(ByVal f1 As Form, xsekunden As Integer)
        Try
            Dim v_control = control_get_by_name(f1, "Timer_status_ausblenden")
            Select Case LCase(f1.Name)
                Case "einstellungen"
                    With f_einstellungen
                        ' Seconds become milliseconds, so 3 gives 3000; Timer.Interval rejects
                        ' values below 1, so xsekunden = 0 throws and the catch swallows it.
                        .Timer_status_ausblenden.Interval = xsekunden * 1000
                        .Timer_status_ausblenden.Enabled = True
                    End With
                Case "einstellungen_server"
                    With f_einstellungen_server
                        .Timer_status_ausblenden.Interval = xsekunden * 1000
                        .Timer_status_ausblenden.Enabled = True
                    End With
                Case "einstellungen_server_laufwerke"

                    With f_einstellungen_server_laufwerke
                        .Timer_status_ausblenden.Interval = xsekunden * 1000
                        .Timer_status_ausblenden.Enabled = True
                    End With
                Case "einstellungen_eventlog_suppress"
                    With f_einstellungen_eventlog_suppress
                        .Timer_status_ausblenden.Interval = xsekunden * 1000
                        .Timer_status_ausblenden.Enabled = True
                    End With
            End Select
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Writes xtext into f1's control named status, in red for errors and navy otherwise; any
    ''' exception, for example from the lookup, is swallowed.
    ''' </summary>
    Sub status_show(ByVal f1 As Form, ByVal xtext As String, xerror As Boolean)
        Try
            Dim v_control = control_get_by_name(f1, "status")

            If xerror Then
                v_control.ForeColor = Color.Red
            Else
                v_control.ForeColor = Color.Navy
            End If
            v_control.Text = xtext
            ' DoEvents lets the form repaint the new text at once, even while a longer operation
            ' keeps running on the UI thread.
            Application.DoEvents()
        Catch ex As Exception
        End Try


    End Sub

End Class
