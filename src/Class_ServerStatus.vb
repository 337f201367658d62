''' <summary>
''' Drives MainForm's status labels and start/cancel button, and builds the in-memory tables that a
''' run works from. dt_server_create loads the active servers and their drive entries and appends
''' columns the queries do not supply. The other *_create functions load further tables the same
''' way. Each loader reports failure through status_fehler_show and returns False. Errors from
''' db_to_dt are detected through the shared error_description variable, which each loader clears
''' before the call and reads afterwards. The remaining functions turn WMI dates, logon type codes,
''' SIDs and GUIDs into readable text.
''' </summary>
Public Class Class_ServerStatus
    Sub status_ausblenden(xsekunden As Integer)

        ' Converts seconds to the millisecond Interval the timer expects, so 1 becomes 1000.
        MainForm.Timer_status_ausblenden.Interval = xsekunden * 1000
        MainForm.Timer_status_ausblenden.Enabled = True

    End Sub

    Public Sub status_show(xtext As String, xerror As Boolean)

        ' Red marks an error and navy a normal message; status_fehler_show uses the same colour
        ' scheme for its own label.
        If xerror Then
            MainForm.Status.ForeColor = Color.Red
        Else
            MainForm.Status.ForeColor = Color.Navy
        End If
        MainForm.Status.Text = xtext
        ' DoEvents lets the form repaint, so the new text appears even when the caller goes on
        ' with long blocking work on the UI thread.
        Application.DoEvents()
    End Sub

    Public Sub status_fehler_show(xtext As String, xerror As Boolean)

        If xerror Then
            MainForm.Status_fehler.ForeColor = Color.Red
        Else
            MainForm.Status_fehler.ForeColor = Color.Navy
        End If
        ' Errors go to the separate Status_fehler label, so they are not overwritten by ordinary
        ' progress text in Status.
        MainForm.Status_fehler.Text = xtext
        Application.DoEvents()
    End Sub

    Public Function replace_cr_tab(xtext As String) As String

        Dim xstr As String
        xstr = xtext

        Try
            xstr = Replace(xstr, "%", "")
            xstr = Replace(xstr, vbTab, "")
            ' CRLF pairs become one space before lone CRs are removed; in the reverse order each
            ' pair would lose its CR and leave a bare LF. For example, "a" & vbCrLf & "b" gives "a
            ' b" here. Lone LF characters are kept.
            xstr = Replace(xstr, vbCrLf, " ")
            xstr = Replace(xstr, vbCr, "")
            replace_cr_tab = xstr
        Catch ex As Exception
            ' On any failure the untouched input is returned instead of a partly cleaned string.
            replace_cr_tab = xtext
        End Try

    End Function

    Sub start()

        ' Cleared on every call, so a Timer_Abbruch scheduled earlier cannot fire after a new
        ' start or stop.
        MainForm.Timer_Abbruch.Enabled = False

        Dim Tip As New ToolTip()

        ' Timer_Run being enabled is the running flag, so the same button both starts and cancels
        ' a run.
        If MainForm.Timer_Run.Enabled = True Then
            status_show("", False)
            MainForm.Timer_Run.Enabled = False
            vstart_time_akt = 0
            MainForm.Button1.Text = "ServerStatus"
            MainForm.Button1.Padding = New Padding(15, 0, 15, 0)
            Tip.SetToolTip(MainForm.Button1, "ServerStatus starten")
            MainForm.Button1.Image = My.Resources.ResourceManager.GetObject("workstation1")

            ' Without a database name, or after a database access error, the start button is
            ' disabled and Timer_Abbruch is armed for 5000 ms, leaving only the settings button
            ' usable.
            If v_db_name = "" Or v_db_zugriff_fehler = True Then
                MainForm.einstellungen_btn.Enabled = True
                MainForm.Button1.Enabled = False
                MainForm.Timer_Abbruch.Interval = 5000
                MainForm.Timer_Abbruch.Enabled = True
            Else
                status_show("ServerStatus wurde abgebrochen", False)
                ' The cancel notice is cleared through Timer_status_ausblenden after one second.
                status_ausblenden(1)
                MainForm.einstellungen_btn.Enabled = True
            End If

        Else
            ' Settings stay locked while a run is active; both stop branches above enable them
            ' again.
            MainForm.einstellungen_btn.Enabled = False
            MainForm.Timer_Run.Enabled = True
            MainForm.Button1.Text = "Abbrechen"
            MainForm.Button1.Image = My.Resources.ResourceManager.GetObject("forbidden")
            MainForm.Button1.Padding = New Padding(30, 0, 30, 0)
            Tip.SetToolTip(MainForm.Button1, "Abbrechen")
        End If

    End Sub

    Function dt_server_create() As Boolean

        Dim xdc As DataColumn
        dt_server_create = False

        Try
            ' db_to_dt reports errors through error_description rather than by throwing, so the
            ' variable is cleared first to avoid acting on an older message.
            error_description = ""
            dt_server = db_to_dt("select * from server where active=true order by server_name", False, "")

            If error_description <> "" Then
                status_fehler_show("Beim Zugriff auf die Tabelle 'server' ist ein Fehler aufgetreten (" & error_description & ").", True)
                Exit Function
            End If

            ' An empty server list counts as a failure, just like a query error.
            If dt_server.Rows.Count = 0 Then
                status_fehler_show("In den Einstellungen sind keine (aktiven) Einträge definiert.", True)
                Exit Function
            End If

            ' These columns do not come from the database; every row starts with DBNull in them.
            xdc = New DataColumn
            xdc.ColumnName = "nicht_erreicht"
            xdc.DataType = System.Type.GetType("System.Boolean")
            dt_server.Columns.Add(xdc)

            xdc = New DataColumn
            xdc.ColumnName = "Betriebsystem"
            xdc.DataType = System.Type.GetType("System.String")
            dt_server.Columns.Add(xdc)

            xdc = New DataColumn
            xdc.ColumnName = "DomainRole"
            xdc.DataType = System.Type.GetType("System.String")
            dt_server.Columns.Add(xdc)


            xdc = New DataColumn
            xdc.ColumnName = "läuft_seit"
            xdc.DataType = System.Type.GetType("System.String")
            dt_server.Columns.Add(xdc)


            ' The drive table is loaded here through DatabaseHelpers.GetDataTable, not db_to_dt,
            ' so error_description is not consulted for it. dt_server_laufwerke_create runs the
            ' same query separately and replaces this table.
            dt_server_laufwerke = DatabaseHelpers.GetDataTable("select * from server_laufwerke where active=true order by server, drive, unc_pfad")

            xdc = New DataColumn
            xdc.ColumnName = "size"
            xdc.DataType = System.Type.GetType("System.Double")
            dt_server_laufwerke.Columns.Add(xdc)

            xdc = New DataColumn
            xdc.ColumnName = "free_space"
            xdc.DataType = System.Type.GetType("System.Double")
            dt_server_laufwerke.Columns.Add(xdc)

            xdc = New DataColumn
            xdc.ColumnName = "nicht_erreicht"
            xdc.DataType = System.Type.GetType("System.Boolean")
            dt_server_laufwerke.Columns.Add(xdc)

            xdc = New DataColumn
            xdc.ColumnName = "prozent"
            xdc.DataType = System.Type.GetType("System.Double")
            dt_server_laufwerke.Columns.Add(xdc)

            ' Architektur is added to dt_server, not to the drive table.
            xdc = New DataColumn
            xdc.ColumnName = "Architektur"
            xdc.DataType = System.Type.GetType("System.String")
            dt_server.Columns.Add(xdc)


            Return True

        Catch ex As Exception
            ' Inside this Catch, Err().Description carries the message of the caught exception.
            status_fehler_show("Beim Zugriff auf die Tabelle 'Server' ist ein Fehler aufgetreten (" & Err().Description & ").", True)
        End Try

    End Function

    Function dt_server_laufwerke_create() As Boolean

        Dim xdc As DataColumn
        dt_server_laufwerke_create = False

        Try
            error_description = ""
            ' This reloads and replaces dt_server_laufwerke entirely, so it is built with the same
            ' four added columns as in dt_server_create.
            dt_server_laufwerke = db_to_dt("select * from server_laufwerke where active=true order by server, drive, unc_pfad", False, "")

            If error_description <> "" Then
                status_fehler_show("Beim Zugriff auf die Tabelle 'server_laufwerke' ist ein Fehler aufgetreten (" & error_description & ").", True)
                Exit Function
            End If

            If dt_server.Rows.Count = 0 Then
                status_fehler_show("In den Einstellungen (Laufwerke) sind keine (aktiven) Einträge definiert.", True)
                Exit Function
            End If

            xdc = New DataColumn
            xdc.ColumnName = "size"
            xdc.DataType = System.Type.GetType("System.Double")
            dt_server_laufwerke.Columns.Add(xdc)

            xdc = New DataColumn
            xdc.ColumnName = "free_space"
            xdc.DataType = System.Type.GetType("System.Double")
            dt_server_laufwerke.Columns.Add(xdc)

            xdc = New DataColumn
            xdc.ColumnName = "nicht_erreicht"
            xdc.DataType = System.Type.GetType("System.Boolean")
            dt_server_laufwerke.Columns.Add(xdc)

            xdc = New DataColumn
            xdc.ColumnName = "prozent"
            xdc.DataType = System.Type.GetType("System.Double")
            dt_server_laufwerke.Columns.Add(xdc)

            Return True

        Catch ex As Exception
            status_fehler_show("Beim Zugriff auf die Tabelle 'Server_Laufwerke' ist ein Fehler aufgetreten (" & Err().Description & ").", True)
        End Try

    End Function

    Function dt_eventlog_suppress_create() As Boolean

        dt_eventlog_suppress_create = False

        Try
            error_description = ""
            dt_eventlog_suppress = db_to_dt("select * from eventlog_suppress where active=true order by sourcename", False, "")

            If error_description <> "" Then
                status_fehler_show("Beim Zugriff auf die Tabelle 'eventlog_suppress' ist ein Fehler aufgetreten (" & error_description & ").", True)
                Exit Function
            End If

            If dt_server.Rows.Count = 0 Then
                status_fehler_show("In den Einstellungen (Laufwerke) sind keine (aktiven) Einträge definiert.", True)
                Exit Function
            End If

            ' anz is an Int32 column that is set to 0 in every row below.
            Dim xdc As New DataColumn("anz")
            xdc.DataType = System.Type.GetType("System.Int32")
            dt_eventlog_suppress.Columns.Add(xdc)

            For xi = 0 To dt_eventlog_suppress.Rows.Count - 1
                dt_eventlog_suppress.Rows(xi)("anz") = 0
            Next

            ' AcceptChanges marks the zero-filled rows as Unchanged, so these starting values do
            ' not appear as pending edits in the row state or in GetChanges.
            dt_eventlog_suppress.AcceptChanges()

            Return True

        Catch ex As Exception
            status_fehler_show("Beim Zugriff auf die Tabelle 'eventlog_suppress' ist ein Fehler aufgetreten (" & Err().Description & ").", True)
        End Try

    End Function

    Public Function wmidate_to_date(xwmidate As String) As Date
        ' Reads the fixed-width WMI datetime layout: characters 1–4 are the year, 5–6 the month,
        ' 7–8 the day and 9–14 the hours, minutes and seconds. Fractional seconds and the UTC
        ' offset that follow are dropped. CDate parses the rebuilt text under the current culture
        ' and throws on input it cannot read.
        wmidate_to_date = CDate(Mid(xwmidate, 1, 4) & "/" & Mid(xwmidate, 5, 2) & "/" & Mid(xwmidate, 7, 2) & " " & Mid(xwmidate, 9, 2) & ":" & Mid(xwmidate, 11, 2) & ":" & Mid(xwmidate, 13, 2))
    End Function

    Function logontype_to_text(xlogintype As Integer) As String

        ' Codes are Windows logon types; 1, and any code not listed, give an empty string.
        Select Case xlogintype
            Case 0
                logontype_to_text = "System"
            Case 2
                logontype_to_text = "Interactive"
            Case 3
                logontype_to_text = "Network"
            Case 4
                logontype_to_text = "Batch"
            Case 5
                logontype_to_text = "Service"
            Case 6
                logontype_to_text = "Proxy"
            Case 7
                logontype_to_text = "Unlock"
            Case 8
                logontype_to_text = "NetworkCleartext"
            Case 9
                logontype_to_text = "NewCredentials"
            Case 10
                logontype_to_text = "RemoteInteractive"
            Case 11
                logontype_to_text = "CachedInteractive"
            Case 12
                logontype_to_text = "CachedRemoteInteractive"
            Case 13
                logontype_to_text = "CachedUnlock"
            Case Else
                logontype_to_text = ""
        End Select

    End Function

    Function SID_replace(xSID As String, xlike As Boolean) As String

        SID_replace = ""

        Dim xview As New DataView
        Try

            With xview
                .Table = dt_SID_replace
                ' With xlike set, any SID containing xSID matches, and when several rows match,
                ' the first row of the view is used.
                If xlike = True Then
                    ' xSID is inserted into the filter text as is, so a value that makes the
                    ' expression invalid throws and ends in the Catch, which returns xSID.
                    .RowFilter = "SID LIKE '%" & xSID & "%'"
                Else
                    .RowFilter = "SID='" & xSID & "'"
                End If
            End With

            If xview.Count > 0 Then
                SID_replace = xview(0).Item("username")
            Else
                ' No match returns the input unchanged, so the caller can display it either way.
                SID_replace = xSID
            End If


        Catch ex As Exception
            SID_replace = xSID
        End Try

    End Function

    Function GUID_replace(xGUID As String, xlike As Boolean) As String

        GUID_replace = ""

        Dim xview As New DataView
        Try

            With xview
                .Table = dt_GUID_replace
                ' Same lookup as SID_replace, matching on GUID_text and returning Value_Text, with
                ' the input returned on no match or on any exception.
                If xlike = True Then
                    .RowFilter = "GUID_text LIKE '%" & xGUID & "%'"
                Else
                    .RowFilter = "GUID_text='" & xGUID & "'"
                End If
            End With

            If xview.Count > 0 Then
                GUID_replace = xview(0).Item("Value_Text")
            Else
                GUID_replace = xGUID
            End If


        Catch ex As Exception
            GUID_replace = xGUID
        End Try

    End Function

End Class
