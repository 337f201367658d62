Partial Module allgemein

    Sub create_mail()

        ' Starts as False and is only ever set to True further down; it decides the subject suffix
        ' and is passed to send_mail_smtp.
        Dim errors As Boolean
        Dim datarow As DataRow
        Dim cServerStatus As New Class_ServerStatus
        Dim dv_temp As New DataView
        Dim server As String

        Try

            ' Reloads the shared settings table; every switch below reads row 0. With no rows, the
            ' guarded reads fall back to False, but the unguarded Audit_AD read further down
            ' throws into the outer handler and the report is abandoned.
            dt_einstellungen = class_h_db.db_to_dt("select * from einstellungen", True, "")

            Dim treat_audit_as_errors As Boolean = False
            Try
                ' A DBNull or missing column makes the comparison throw, and the Catch turns that
                ' into False, so audit failures count as errors only when the column is explicitly
                ' True.
                If dt_einstellungen.Rows(0).Item("AuditFailureIsError") = True Then
                    treat_audit_as_errors = True
                End If
            Catch ex As Exception
                treat_audit_as_errors = False
            End Try


            Dim mail_file_create As Boolean
            Try
                ' CType on DBNull throws InvalidCastException, so an empty setting means no file
                ' is written.
                mail_file_create = CType(dt_einstellungen.Rows(0).Item("File_create"), Boolean)
            Catch ex As Exception
                mail_file_create = False
            End Try


            Dim mail_file_create_only As Boolean
            Try
                ' When True, the report is written to a file and the mail step at the end is
                ' skipped; it also triggers file creation on its own, without File_create.
                mail_file_create_only = CType(dt_einstellungen.Rows(0).Item("File_create_only"), Boolean)
            Catch ex As Exception
                mail_file_create_only = False
            End Try


            ' ######## MAIL (HTML) ########

            Dim mail_subject As String = DatabaseHelpers.GetNullableValue(dt_einstellungen, 0, "Mail_subject", "Server Status")
            ' The value 2000 is passed as the fallback; the result caps how many detail rows each
            ' of the error, warning and audit lists may print.
            Dim mail_rows_max As Long = CType(DatabaseHelpers.GetNullableValue(dt_einstellungen, 0, "mail_rows_max", 2000), Long)

            Dim mail_subject_info As String
            Dim mail_html As String

            ' The CSS classes defined here carry the meaning of each line: h2 and normal spans
            ' mark plain entries, h3 and the *_rot spans mark problems, and u/u_u mark the
            ' suppression list.
            mail_html = "<html><head><title>Server Status</title>"
            mail_html = mail_html & "<style type='text/css'>"

            mail_html = mail_html & "h1 { font-family:Verdana; font-size:9pt; font-weight:bold; color:black; } "
            mail_html = mail_html & "h2 { font-family:Verdana; font-size:9pt; font-weight:normal; color:black; } "
            mail_html = mail_html & "h3 { font-family:Verdana; font-size:9pt; font-weight:normal; color:#000080; } "
            mail_html = mail_html & "h4 { font-family:Verdana; font-size:7pt; font-weight:normal; color:#000080; } "
            mail_html = mail_html & "h5 { font-family:Verdana; font-size:7pt; font-weight:bold; color:#000080; } "
            mail_html = mail_html & "h6 { font-family:Verdana; font-size:9pt; font-weight:normal; color:#000080; } "
            mail_html = mail_html & "h7 { font-family:Verdana; font-size:7pt; font-weight:normal; color:#000080; } "

            mail_html = mail_html & "span.fett_rot { font-family:Verdana; font-size:9pt; font-weight:bold; color:red; } "
            mail_html = mail_html & "span.normal_rot { font-family:Verdana; font-size:9pt; font-weight:normal; color:red; } "
            mail_html = mail_html & "span.klein_rot { font-family:Verdana; font-size:7pt; font-weight:normal; color:red; } "

            mail_html = mail_html & "span.fett { font-family:Verdana; font-size:9pt; font-weight:bold; color:#000080; } "
            mail_html = mail_html & "span.normal { font-family:Verdana; font-size:9pt; font-weight:normal; color:#000080; } "
            mail_html = mail_html & "span.klein { font-family:Verdana; font-size:7pt; font-weight:normal; color:#000080; } "
            mail_html = mail_html & "span.small { font-family:Verdana; font-size:7pt; font-weight:normal; color:#000080; } "
            mail_html = mail_html & "a.small_blue { font-family:Verdana; font-size:7pt; font-weight:normal; color:#000080; } "

            mail_html = mail_html & "span.u_u { font-family:Verdana; font-size:7pt; font-weight:bold; color:CornflowerBlue; } "
            mail_html = mail_html & "span.u { font-family:Verdana; font-size:7pt; font-weight:normal; color:CornflowerBlue; } "


            mail_html = mail_html & "</style></head><body style=""font-family:Verdana; font-size:8pt; font-weight:normal; color:black; &"">"

            mail_html = mail_html & "<h1>SERVER</h1>"


            ' dt_server must already be filled by the caller; each row gives one heading line, and
            ' an unreachable server sets errors.
            For intZeile = 0 To dt_server.Rows.Count - 1
                datarow = dt_server.Rows(intZeile)

                server = datarow("server_name").ToString


                ' LCase makes the match case-insensitive, so "LocalHost" is also replaced by the
                ' real machine name for the report.
                Select Case LCase(server)
                    Case "localhost"
                        server = Class_h_environment.computer()
                End Select

                Dim architektur As String = ""
                ' Architektur is optional; when it is present it is added as ", value" inside the
                ' parentheses, and when it is null nothing is added.
                If Not IsDBNull(datarow("Architektur")) Then
                    architektur = ", " & datarow("Architektur")
                End If

                ' This comparison throws on DBNull, which would end the whole report through the
                ' outer handler.
                If datarow("nicht_erreicht") = True Then
                    mail_html = mail_html & "<h3>" & System.Net.WebUtility.HtmlEncode(server) & " nicht erreicht (WMI) </h3>"
                    errors = True
                Else
                    ' HtmlEncode covers the whole parenthesized text, so characters like "<" in OS
                    ' or domain-role strings cannot break the markup.
                    mail_html = mail_html & "<h2>" & System.Net.WebUtility.HtmlEncode(server & " ( " & datarow("betriebsystem") & architektur & ", " & datarow("DomainRole") & ", läuft seit " & datarow("läuft_seit") & " )") & "</h2>"
                End If


            Next

            ' Yesterday relative to the moment of the run; the "0:00 Uhr" in the label refers to
            ' the start of that day, whatever window the caller used to collect the events.
            Dim datum_gestern As DateTime = DateAdd(DateInterval.Day, -1, Now)
            ' The pattern "d.M.yyyy" drops leading zeros from day and month.
            Dim datum_gestern_str As String = Format(datum_gestern, "d.M.yyyy")
            Dim seit_gestern As String = "(seit " & MiscHelpers.h_wochentag(CType(datum_gestern, String), 1) & ", " & datum_gestern_str & " 0:00 Uhr )"

            mail_html = mail_html & "<br><h1>LAUFWERKE</h1>"

            ' -----------------
            '   LAUFWERKE
            ' -----------------
            Dim dv_temp3 As New DataView
            dv_temp3.Table = dt_server_laufwerke
            ' Sorting by server, then drive, then UNC path keeps each server's drives together in
            ' the mail.
            dv_temp3.Sort = "server, drive, UNC_Pfad"

            For intZeile = 0 To dv_temp3.Count - 1

                Dim text As String

                ' The label is chosen in this order: a UNC path wins; otherwise drive letter plus
                ' server, with "unbekanntes Laufwerk" or "unbekannter Server" used for missing
                ' parts.
                If IsDBNull(dv_temp3(intZeile).Item("unc_pfad")) Then
                    If Not IsDBNull(dv_temp3(intZeile).Item("drive")) Then
                        text = dv_temp3(intZeile).Item("drive") & " "
                    Else
                        text = "unbekanntes Laufwerk "
                    End If
                    If Not IsDBNull(dv_temp3(intZeile).Item("server")) Then
                        text = text & "(" & dv_temp3(intZeile).Item("server") & ")"
                    Else
                        text = text & "(unbekannter Server)"
                    End If
                Else
                    text = dv_temp3(intZeile).Item("unc_pfad")
                End If

                If dv_temp3(intZeile).Item("nicht_erreicht") = True Then
                    mail_html = mail_html & "<h3>" & text & " nicht erreicht </h3>"
                    errors = True
                Else

                    ' Sizes are printed as stored with a "GB" suffix, so the columns must already
                    ' hold gigabytes. Example: size 100 and free 12.5 give "100.00GB / 12.50GB
                    ' (12.5%) frei".
                    Dim size As Double = dv_temp3(intZeile).Item("size")
                    Dim size_gb As String = Format(size, "0.00")
                    Dim free_space As Double = dv_temp3(intZeile).Item("free_space")
                    Dim free_space_gb As String = Format(free_space, "0.00")

                    ' Percentage of free space to one decimal: 12.5 / 100 * 100 = 12.5, shown as
                    ' "12.5".
                    Dim free_space_percent As String = Format(free_space / size * 100, "0.0")

                    Dim grenze As Double

                    ' free_space_gb is the per-drive minimum; a null threshold becomes 0, so that
                    ' drive is never flagged for low space.
                    If IsDBNull(dv_temp3(intZeile).Item("free_space_gb")) Then
                        grenze = 0
                    Else
                        grenze = dv_temp3(intZeile).Item("free_space_gb")
                    End If

                    ' Strictly below the threshold counts as a problem. Example: threshold 20 and
                    ' 12.5 free give an h3 line and set errors, while exactly 20 free stays h2.
                    If free_space < grenze Then
                        mail_html = mail_html & "<h3>" & text & "    " & size_gb & "GB / " & free_space_gb & "GB (" & free_space_percent & "%) frei  " & "</h3>"
                        errors = True
                    Else
                        mail_html = mail_html & "<h2>" & text & "    " & size_gb & "GB / " & free_space_gb & "GB (" & free_space_percent & "%) frei  </h2>"

                    End If

                End If

            Next


            Dim vsql_group As String = "Eventcode"      ' grouping column for dv_groupby_count
            Dim vsql_total As String = "Anz"            ' count column (count of grouped rows) for dv_groupby_count

            ' anz, anz_not_suppressed and anz_suppressed are reused by each summary below and are
            ' overwritten before each use.
            Dim anz As Long = 0
            Dim anz_not_suppressed As Long = 0
            Dim anz_suppressed As Long = 0

            Dim vwhere As String = ""
            Dim s_vwhere As String = ""
            Dim beschreibung As String = ""

            ' -----------------
            '   AD
            ' -----------------

            Dim ad_event_ids() As String
            Dim dv_AD_temp As DataView

            ' Unlike the settings read above, this read is not wrapped, so DBNull or a missing
            ' Audit_AD column ends the report through the outer handler.
            If dt_einstellungen.Rows(0).Item("Audit_AD") = True Then

                mail_html = mail_html & "<br><h1>AD " & seit_gestern & "</h1>"

                ' vAudit_AD_EventsIDs is a module-level ";"-separated list of event codes.
                ad_event_ids = Split(vAudit_AD_EventsIDs, ";")

                ' The loop stops at UBound - 1, so the piece after the last ";" is never queried;
                ' with "4720;4726;" exactly the two codes are checked.
                For z = 0 To UBound(ad_event_ids) - 1

                    Try
                        dv_AD_temp = New DataView
                        dv_AD_temp.Table = dt_eventlog_AD
                        ' The code goes into the filter unquoted and so is compared as a number; a
                        ' non-numeric piece makes the filter throw, which the handler below logs
                        ' before the next code is tried.
                        dv_AD_temp.RowFilter = "EventCode = " & ad_event_ids(z)
                        anz = dv_AD_temp.Count

                        ' Codes with no rows at all produce no output line.
                        If dv_AD_temp.Count > 0 Then
                            Try
                                dv_AD_temp = New DataView
                                dv_AD_temp.Table = dt_eventlog_AD
                                ' A second view over the same code keeps only unsuppressed rows.
                                ' Example: 7 matches, 2 of them suppressed, print "7 (2
                                ' underdrückt)" in the heading, and only the 5 unsuppressed
                                ' messages are listed below.
                                dv_AD_temp.RowFilter = "(EventCode = " & ad_event_ids(z) & ") AND suppressed=false"
                                anz_not_suppressed = dv_AD_temp.Count
                                anz_suppressed = anz - anz_not_suppressed
                                beschreibung = ""

                                mail_html = mail_html & "<span Class=""normal"">" & anz
                                If anz_suppressed > 0 Then
                                    mail_html = mail_html & " (" & anz_suppressed & " underdrückt)"
                                End If
                                ' The heading shows the total count, including suppressed rows,
                                ' followed by the text einlesen_AD_EventID_text returns for the
                                ' code.
                                mail_html = mail_html & "  Event: " & ad_event_ids(z) & " - " & einlesen_AD_EventID_text(ad_event_ids(z)) & "<br></span>"
                                For j = 0 To dv_AD_temp.Count - 1
                                    ' Each message is HTML-encoded and gets its own line in the
                                    ' small-font block.
                                    beschreibung = beschreibung & System.Net.WebUtility.HtmlEncode(dv_AD_temp(j).Item("AD_Message").ToString) & "<br>"
                                Next

                                mail_html = mail_html & "<span Class=""klein"">" & beschreibung & "<br><br></span>"

                            Catch ex As Exception
                                Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "create_mail()", "AD (not suppressed)", Err.Description)
                            End Try
                        End If

                    Catch ex As Exception
                        Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "create_mail()", "AD (not suppressed)", Err.Description)
                    End Try

                Next z

                ' unterdrückte
                For intZeile = 0 To dt_eventlog_suppress.Rows.Count - 1
                    ' The first suppression pass, run only when Audit_AD is on: for every active
                    ' rule it counts rows with EventType above 4 and adds them to the rule's anz.
                    datarow = dt_eventlog_suppress.Rows(intZeile)
                    Try
                        If datarow("active") = True Then
                            s_vwhere = "(EventType > 4  ) "

                            ' A rule with sourcename, eventcode and message all null has no
                            ' criteria and is skipped rather than matching everything.
                            If Not (IsDBNull(datarow("sourcename")) And _
                                IsDBNull(datarow("eventcode")) And _
                                IsDBNull(datarow("message"))) Then

                                ' The rule's own filter from suppress_filter_sqlwhere is added to
                                ' the type restriction, as in the other passes.
                                s_vwhere = s_vwhere & " AND " & suppress_filter_sqlwhere(datarow)

                                ' A rule whose filter text is invalid is skipped silently here and
                                ' keeps its previous anz.
                                Try
                                    dv_temp = New DataView
                                    dv_temp.Table = dt_eventlog
                                    dv_temp.RowFilter = s_vwhere
                                    If dv_temp.Count > 0 Then
                                        ' anz adds up over all passes in this call, so a row
                                        ' matched by several passes adds to the same rule more
                                        ' than once.
                                        dt_eventlog_suppress.Rows(intZeile).Item("anz") = dt_eventlog_suppress.Rows(intZeile).Item("anz") + dv_temp.Count
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    Catch ex As Exception
                        ' A failure on one rule is shown and logged, and the loop moves on to the
                        ' next rule.
                        cServerStatus.status_fehler_show(Err.Description, True)
                        MiscHelpers.h_write_log_text(" create_mail(), list suppressed: " & Err.Description)
                    End Try
                Next

            End If


            ' -----------------
            '   LOGGED ON USERS
            ' -----------------
            If dt_einstellungen.Rows(0).Item("LoggedOnUser") = True Then

                mail_html = mail_html & "<br><h1>Anmeldungen " & seit_gestern & "</h1>"

                Try

                    Dim dv_temp4 As New DataView
                    ' No filter is applied: every row in dt_LoggedOnUser is listed, in table
                    ' order.
                    dv_temp4.Table = dt_LoggedOnUser

                    anz = dv_temp4.Count

                    If dv_temp4.Count > 0 Then

                        Try

                            For i = 0 To dv_temp4.Count - 1

                                Dim text As String = ""

                                text = text & dv_temp4(i).Item("Computer") & " - "
                                text = text & dv_temp4(i).Item("Username") & " ("
                                text = text & dv_temp4(i).Item("LogonType") & "), "
                                ' Hour is not padded and the minute is padded to two digits, so
                                ' 7:05 prints as "7:05".
                                text = text & Hour(dv_temp4(i).Item("Zeitpunkt")) & ":" & Format(Minute(dv_temp4(i).Item("Zeitpunkt")), "00")

                                ' The whole line, including computer, user name and logon type, is
                                ' encoded before it goes into the span.
                                mail_html = mail_html & "<span Class=""klein"">" & System.Net.WebUtility.HtmlEncode(text) & "<br><br></span>"

                            Next

                        Catch ex As Exception
                            Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "create_mail()", "LoggedOnUser", Err.Description)
                        End Try

                    End If


                Catch ex As Exception
                    Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "create_mail()", "AD (not suppressed)", Err.Description)
                End Try
            End If


            ' -----------------
            '   EVENTLOGS (mit eventcode)
            ' -----------------

            mail_html = mail_html & "<br><h1>SECURITY " & seit_gestern & "</h1>"

            Try

                ' Zusammenfassung
                dv_temp = New DataView
                dv_temp.Table = dt_eventlog
                ' Only EventType 5 rows feed this section, and suppression rules are not applied
                ' here, so suppressed audit failures still appear in this breakdown.
                dv_temp.RowFilter = "EventType = 5"

                Dim dt_temp As New DataTable
                ' dv_groupby_count yields one row per distinct Eventcode with its row count in the
                ' Anz column, which is how each code becomes one entry below.
                dt_temp = class_h_db.dv_groupby_count(dv_temp, vsql_group, vsql_total)


                ' Details
                Dim dv_temp5 As New DataView
                dv_temp5.Table = dt_temp
                ' Sorted by code, so the breakdown lists codes in ascending order.
                dv_temp5.Sort = vsql_group
                Dim eventcode As Integer = 0

                If dv_temp5.Count > 0 Then
                    For eventcode_i = 0 To dv_temp5.Count - 1
                        Try
                            ' The grouped code is assigned to an Integer; a value that cannot
                            ' convert throws, and the handler below logs it and moves on to the
                            ' next code.
                            eventcode = dv_temp5(eventcode_i).Item(vsql_group)
                            ' First the overall entry for the code, with both the second and third
                            ' arguments empty; the Select below then adds narrower entries for
                            ' three codes.
                            mail_html = mail_html & create_mail_security(eventcode, "", "")

                            Select Case eventcode

                                ' For 4625 it adds one entry per listed status value (second
                                ' argument) and then one per logon type 2–5 and 7–11 (third
                                ' argument); logon type 6 is not requested.
                                Case 4625
                                    mail_html = mail_html & create_mail_security(4625, "0xC0000064", "")  ' - unbekannter User-Name (intruder attempt?)
                                    mail_html = mail_html & create_mail_security(4625, "0xC000006A", "")  ' - Benutzername richtig aber das Kennwort falsch (forgotten password? intruder attempt?)
                                    mail_html = mail_html & create_mail_security(4625, "0xC000006D", "")  ' - Bad User Name or Password (forgotten password? intruder attempt?)


                                    mail_html = mail_html & create_mail_security(4625, "", "2")  ' - Interactive Logon
                                    mail_html = mail_html & create_mail_security(4625, "", "3")  ' - Network Logon
                                    mail_html = mail_html & create_mail_security(4625, "", "4")  ' - Batch Logon
                                    mail_html = mail_html & create_mail_security(4625, "", "5")  ' - Service Logon
                                    mail_html = mail_html & create_mail_security(4625, "", "7")
                                    mail_html = mail_html & create_mail_security(4625, "", "8")
                                    mail_html = mail_html & create_mail_security(4625, "", "9")
                                    mail_html = mail_html & create_mail_security(4625, "", "10")
                                    mail_html = mail_html & create_mail_security(4625, "", "11")

                                Case 4768
                                    mail_html = mail_html & create_mail_security(4768, "06x", "")  ' - User not found

                                Case 4776
                                    mail_html = mail_html & create_mail_security(4776, "0xC0000064", "")  ' - unbekannter User-Name (intruder attempt?)

                            End Select

                        Catch ex As Exception
                            Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "create_mail()", "Security Zusammenfassung Eventcode", Err.Description)
                        End Try
                    Next
                End If

            Catch ex As Exception
                Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "create_mail()", "Security Zusammenfassung", Err.Description)
            End Try


            ' -----------------
            '   EVENTLOGS
            ' -----------------

            mail_html = mail_html & "<br><h1>EVENTLOGS " & seit_gestern & "</h1>"

            ' ---- Adaptec Storage Manager ----

            Try


                Dim dv_temp8 As New DataView
                dv_temp8.Table = dt_eventlog
                ' Types are matched by both the German and the English names, and this source
                ' always counts as an error, with no suppression applied.
                dv_temp8.RowFilter = "(Type = 'Warnung' Or Type = 'Warning' or Type = 'Fehler' Or Type = 'Errors' or Type = 'error') AND Sourcename ='Adaptec Storage Manager Agent'"
                dv_temp8.Sort = "computername ,Timewritten"

                If dv_temp8.Count > 0 Then
                    errors = True
                    ' Whenever at least one matching row exists, this block is added and errors is
                    ' set.
                    mail_html = mail_html & "<span class=""fett_rot"">" & "Adaptec Storage Manager" & "</span><br>"

                    For i = 0 To dv_temp8.Count - 1
                        ' Rows are sorted by computer and then by time, with the header line and
                        ' the message encoded separately.
                        mail_html = mail_html & "<span class=""normal_rot"">" & System.Net.WebUtility.HtmlEncode(dv_temp8(i).Item("computername").ToString & " " & dv_temp8(i).Item("logfile").ToString & " " & dv_temp8(i).Item("Timewritten").ToString & " " & dv_temp8(i).Item("sourcename").ToString & " " & dv_temp8(i).Item("eventcode").ToString & " " & dv_temp8(i).Item("category").ToString) & "</span><br>"
                        mail_html = mail_html & "<span class=""klein_rot"">" & System.Net.WebUtility.HtmlEncode(dv_temp8(i).Item("message").ToString) & "</span><br>"
                    Next

                    mail_html = mail_html & "<br><br>"

                End If

            Catch ex As Exception
                ' Fehler beim Einlesen
            End Try

            ' ---- summary errors ----

            vwhere = "EventType = 1"

            dv_temp = New DataView
            dv_temp.Table = dt_eventlog
            ' The total count of EventType 1 rows, before any suppression.
            dv_temp.RowFilter = vwhere
            anz = dv_temp.Count

            dv_temp = New DataView
            dv_temp.Table = dt_eventlog
            s_vwhere = "(" & vwhere & ") " & suppress_filter()
            ' suppress_filter() is appended directly after the parenthesized condition, so its
            ' text must read as a continuation of that condition. Example: 10 errors, 3 of them
            ' suppressed, give anz 10 and anz_not_suppressed 7, which prints "7 Fehler (3
            ' unterdrückt)".
            dv_temp.RowFilter = "(" & vwhere & ") " & suppress_filter()
            anz_not_suppressed = dv_temp.Count

            anz_suppressed = anz - anz_not_suppressed

            ' Even a single unsuppressed error sets errors; zero gives the plain h2 line.
            Select Case anz_not_suppressed
                Case 0
                    mail_html = mail_html & "<h2>keine Fehler (" & anz_suppressed & " unterdrückt)</h2>"
                Case 1
                    mail_html = mail_html & "<h3>1 Fehler (" & anz_suppressed & " unterdrückt)</h3>"
                    errors = True
                Case Else
                    mail_html = mail_html & "<h3>" & anz_not_suppressed & " Fehler (" & anz_suppressed & " unterdrückt)</h3>"
                    errors = True
            End Select

            ' unterdrückte

            For intZeile = 0 To dt_eventlog_suppress.Rows.Count - 1
                datarow = dt_eventlog_suppress.Rows(intZeile)
                s_vwhere = "(Type = 'Fehler' Or Type = 'Errors' or Type = 'error')  "

                ' mindestens 1 Suppress-Kriterium ist gesetzt
                If Not (IsDBNull(datarow("sourcename")) And _
                    IsDBNull(datarow("eventcode")) And _
                    IsDBNull(datarow("message"))) Then

                    ' suppress_filter_sqlwhere turns the rule's non-null criteria into the rest of
                    ' the filter after "AND".
                    s_vwhere = s_vwhere & " AND " & suppress_filter_sqlwhere(datarow)

                    Try
                        dv_temp = New DataView
                        dv_temp.Table = dt_eventlog
                        dv_temp.RowFilter = s_vwhere
                        If dv_temp.Count > 0 Then
                            dt_eventlog_suppress.Rows(intZeile).Item("anz") = dt_eventlog_suppress.Rows(intZeile).Item("anz") + dv_temp.Count
                        End If
                    Catch ex As Exception

                    End Try
                End If


            Next

            ' ---- summary warnings ----

            dv_temp = New DataView
            dv_temp.Table = dt_eventlog
            ' The warning summary works the same way as the error summary, but no branch sets
            ' errors, so warnings alone never produce a "FEHLER" subject.
            dv_temp.RowFilter = "EventType = 2"
            anz = dv_temp.Count

            dv_temp = New DataView
            dv_temp.Table = dt_eventlog
            dv_temp.RowFilter = "EventType = 2 " & suppress_filter()
            anz_not_suppressed = dv_temp.Count

            anz_suppressed = anz - anz_not_suppressed

            Select Case anz_not_suppressed
                Case 0
                    mail_html = mail_html & "<h2>keine Warnungen (" & anz_suppressed & " unterdrückt)</h2>"
                Case 1
                    mail_html = mail_html & "<h3>1 Warnung (" & anz_suppressed & " unterdrückt)</h3>"
                Case Else
                    ' dv_temp still holds the suppress-filtered view here, so this is the same
                    ' number as anz_not_suppressed.
                    mail_html = mail_html & "<h3>" & dv_temp.Count & " Warnungen (" & anz_suppressed & " unterdrückt)</h3>"
            End Select

            ' unterdrückte

            For intZeile = 0 To dt_eventlog_suppress.Rows.Count - 1
                datarow = dt_eventlog_suppress.Rows(intZeile)

                ' mindestens 1 Suppress-Kriterium ist gesetzt
                If Not (IsDBNull(datarow("sourcename")) And _
                    IsDBNull(datarow("eventcode")) And _
                    IsDBNull(datarow("message"))) Then

                    s_vwhere = "(Type = 'Warnung' Or Type = 'Warning')  "
                    If Not IsDBNull(datarow("sourcename")) Then
                        s_vwhere = s_vwhere & " AND Sourcename = '" & Replace(datarow("sourcename").ToString, "'", "''") & "'"
                    End If
                    If Not IsDBNull(datarow("eventcode")) Then
                        ' The event code is compared as a quoted string here, unlike the numeric
                        ' comparison in the AD section.
                        s_vwhere = s_vwhere & " AND Eventcode = '" & Replace(datarow("eventcode").ToString, "'", "''") & "'"
                    End If
                    If Not IsDBNull(datarow("message")) Then
                        ' Single quotes are doubled so the text stays one RowFilter literal. The
                        ' message is a substring match; as in suppress_filter_sqlwhere, each
                        ' "*"-separated piece gets its own LIKE, which takes "%" only at its ends.
                        For Each xteil As String In Split(datarow("message").ToString, "*")
                            s_vwhere = s_vwhere & " AND Message like '%" & Replace(xteil, "'", "''") & "%'"
                        Next
                    End If
                    Try
                        dv_temp = New DataView
                        dv_temp.Table = dt_eventlog
                        dv_temp.RowFilter = s_vwhere
                        If dv_temp.Count > 0 Then
                            dt_eventlog_suppress.Rows(intZeile).Item("anz") = dt_eventlog_suppress.Rows(intZeile).Item("anz") + dv_temp.Count
                        End If
                    Catch ex As Exception

                    End Try
                End If

            Next


            ' ---- summary informations ----

            dv_temp = New DataView
            dv_temp.Table = dt_eventlog
            ' Information entries are only counted; suppression is not applied, and they never set
            ' errors.
            dv_temp.RowFilter = "EventType = 3"
            Select Case dv_temp.Count
                Case 0
                    mail_html = mail_html & "<h2>keine Informationseinträge</h2>"
                Case 1
                    mail_html = mail_html & "<h2>1 Informationseinträge</h2>"
                Case Else
                    mail_html = mail_html & "<h2>" & dv_temp.Count & " Informationseinträge</h2>"
            End Select


            ' ---- summary Audit failure ----

            vwhere = "EventType = 5"

            dv_temp = New DataView
            dv_temp.Table = dt_eventlog
            dv_temp.RowFilter = vwhere
            anz = dv_temp.Count

            dv_temp = New DataView
            dv_temp.Table = dt_eventlog
            ' The audit summary mirrors the error summary, except that errors is set only when
            ' AuditFailureIsError was True.
            s_vwhere = "(" & vwhere & ") " & suppress_filter()
            dv_temp.RowFilter = "(" & vwhere & ") " & suppress_filter()
            anz_not_suppressed = dv_temp.Count

            anz_suppressed = anz - anz_not_suppressed

            Select Case anz_not_suppressed
                Case 0
                    mail_html = mail_html & "<h2>keine Audit-Fehler (" & anz_suppressed & " unterdrückt)</h2>"
                Case 1
                    mail_html = mail_html & "<h3>1 Audit-Fehler (" & anz_suppressed & " unterdrückt)</h3>"
                    If treat_audit_as_errors Then
                        errors = True
                    End If
                Case Else
                    mail_html = mail_html & "<h3>" & anz_not_suppressed & " Audit-Fehler (" & anz_suppressed & " unterdrückt)</h3>"
                    If treat_audit_as_errors Then
                        errors = True
                    End If
            End Select

            ' unterdrückte
            For intZeile = 0 To dt_eventlog_suppress.Rows.Count - 1
                datarow = dt_eventlog_suppress.Rows(intZeile)
                Try
                    If datarow("active") = True Then
                        ' The audit pass checks active and matches both error types and EventType
                        ' 5, so rows of an error type matched in the error pass above are added to
                        ' the same rule's anz again.
                        s_vwhere = "(Type = 'Fehler' Or Type = 'Errors' or Type = 'error' OR EventType = 5 ) "

                        If Not (IsDBNull(datarow("sourcename")) And _
                            IsDBNull(datarow("eventcode")) And _
                            IsDBNull(datarow("message"))) Then

                            s_vwhere = s_vwhere & " AND " & suppress_filter_sqlwhere(datarow)

                            Try
                                dv_temp = New DataView
                                dv_temp.Table = dt_eventlog
                                dv_temp.RowFilter = s_vwhere
                                If dv_temp.Count > 0 Then
                                    dt_eventlog_suppress.Rows(intZeile).Item("anz") = dt_eventlog_suppress.Rows(intZeile).Item("anz") + dv_temp.Count
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Catch ex As Exception
                    cServerStatus.status_fehler_show(Err.Description, True)
                    MiscHelpers.h_write_log_text(" create_mail(), list suppressed: " & Err.Description)
                End Try
            Next

            ' ---- Eventlog-Einträge ---- 

            dv_temp = New DataView
            dv_temp.Table = dt_eventlog
            ' Detail lists show only unsuppressed rows, sorted by computer and then time.
            dv_temp.RowFilter = "(EventType = 1) " & suppress_filter()
            dv_temp.Sort = "computername ,Timewritten"

            If dv_temp.Count > 0 Then

                ' The heading says when the list is cut. Example: 2500 rows with mail_rows_max
                ' 2000 print "ersten 2000 Events", and the loop leaves at index 2000, after rows
                ' 0–1999.
                If dv_temp.Count > mail_rows_max Then
                    mail_html = mail_html & "<h5>Fehler (ersten " & mail_rows_max & " Events)</h5>"
                Else
                    mail_html = mail_html & "<h5>Fehler</h5>"
                End If

                Dim intLoop As Integer

                For intLoop = 0 To dv_temp.Count - 1

                    ' An equality check against the cap; with mail_rows_max 0 no rows are printed,
                    ' though the heading is still added.
                    If intLoop = mail_rows_max Then
                        Exit For
                    End If

                    mail_html = mail_html & "<h3>" & System.Net.WebUtility.HtmlEncode(dv_temp(intLoop).Item("computername").ToString & " " & dv_temp(intLoop).Item("logfile").ToString & " " & dv_temp(intLoop).Item("Timewritten").ToString & " " & dv_temp(intLoop).Item("sourcename").ToString & " " & dv_temp(intLoop).Item("eventcode").ToString & " " & dv_temp(intLoop).Item("category").ToString) & "</h3>"
                    mail_html = mail_html & "<h4>" & System.Net.WebUtility.HtmlEncode(dv_temp(intLoop).Item("message").ToString) & "</h4>"

                Next

            End If

            dv_temp = New DataView
            dv_temp.Table = dt_eventlog
            ' Warnings are selected by the Type text, not EventType 2, which the summary used.
            dv_temp.RowFilter = "(Type = 'Warnung' Or Type = 'Warning') " & suppress_filter()
            dv_temp.Sort = "computername ,Timewritten"

            If dv_temp.Count > 0 Then
                If dv_temp.Count > mail_rows_max Then
                    mail_html = mail_html & "<h5>Warnungen (ersten " & mail_rows_max & " Events)</h5>"
                Else
                    mail_html = mail_html & "<h5>Warnungen</h5><br>"
                End If

                Dim intLoop As Integer

                For intLoop = 0 To dv_temp.Count - 1

                    If intLoop = mail_rows_max Then
                        Exit For
                    End If

                    mail_html = mail_html & "<h3>" & System.Net.WebUtility.HtmlEncode(dv_temp(intLoop).Item("computername").ToString & " " & dv_temp(intLoop).Item("logfile").ToString & " " & dv_temp(intLoop).Item("Timewritten").ToString & " " & dv_temp(intLoop).Item("sourcename").ToString & " " & dv_temp(intLoop).Item("eventcode").ToString & " " & dv_temp(intLoop).Item("category").ToString) & "</h3>"
                    mail_html = mail_html & "<h4>" & System.Net.WebUtility.HtmlEncode(dv_temp(intLoop).Item("message").ToString) & "</h4>"

                Next
            End If


            dv_temp = New DataView
            dv_temp.Table = dt_eventlog
            ' Audit-failure details respect suppression, unlike the security breakdown above.
            dv_temp.RowFilter = "(EventType = 5) " & suppress_filter()
            dv_temp.Sort = "computername ,Timewritten"
            If dv_temp.Count > 0 Then
                If dv_temp.Count > mail_rows_max Then
                    mail_html = mail_html & "<h5>Audit Failure (ersten " & mail_rows_max & " Events)</h5>"
                Else
                    mail_html = mail_html & "<h5>Audit Failure</h5>"
                End If
                Dim intLoop As Integer

                For intLoop = 0 To dv_temp.Count - 1
                    If intLoop = mail_rows_max Then
                        Exit For
                    End If

                    mail_html = mail_html & "<h3>" & System.Net.WebUtility.HtmlEncode(dv_temp(intLoop).Item("computername").ToString & " " & dv_temp(intLoop).Item("logfile").ToString & " " & dv_temp(intLoop).Item("Timewritten").ToString & " " & dv_temp(intLoop).Item("sourcename").ToString & " " & dv_temp(intLoop).Item("eventcode").ToString & " " & dv_temp(intLoop).Item("category").ToString) & "</h3>"
                    mail_html = mail_html & "<h4>" & System.Net.WebUtility.HtmlEncode(dv_temp(intLoop).Item("message").ToString) & "</h4>"
                Next
            End If


            ' Lists every rule, active or not, with the hit total all the passes above added to
            ' its anz.
            mail_html = mail_html & "<span Class =""u_u"">unterdrückte Einträge</span><br><br>"

            If dt_eventlog_suppress.Rows.Count = 0 Then
                mail_html = mail_html & "<span Class =""u"">keine</span><br>"
            Else

                For intZeile = 0 To dt_eventlog_suppress.Rows.Count - 1
                    datarow = dt_eventlog_suppress.Rows(intZeile)

                    ' mail_subject_info is used here as scratch space for each rule's description
                    ' and is overwritten with the real subject suffix further down.
                    mail_subject_info = ""

                    If Not IsDBNull(datarow("sourcename")) Then
                        mail_subject_info = mail_subject_info & datarow("sourcename").ToString & " "
                    End If

                    If Not IsDBNull(datarow("eventcode")) Then
                        mail_subject_info = mail_subject_info & datarow("eventcode").ToString & " "
                    End If

                    If Not IsDBNull(datarow("message")) Then
                        mail_subject_info = mail_subject_info & "'" & datarow("message").ToString & "' "
                    End If

                    ' Rules with at least one hit use the navy "small" class, and rules with none
                    ' use the lighter "u" class.
                    If dt_eventlog_suppress.Rows(intZeile).Item("anz") > 0 Then
                        mail_html = mail_html & "<span class=""small"">" & System.Net.WebUtility.HtmlEncode(mail_subject_info) & " (" & dt_eventlog_suppress.Rows(intZeile).Item("anz").ToString & ")</span><br>"
                    Else
                        mail_html = mail_html & "<span class=""u"">" & System.Net.WebUtility.HtmlEncode(mail_subject_info) & " (" & dt_eventlog_suppress.Rows(intZeile).Item("anz").ToString & ")</span><br>"
                    End If

                Next
            End If

            Dim objNetwork As Object

            ' A late-bound WScript.Network COM object supplies the machine name for the footer; if
            ' it cannot be created, the outer handler ends the report before any file or mail is
            ' produced.
            objNetwork = CreateObject("WScript.Network")

            mail_html = mail_html & "<h5>Version " & vversion & ", gestartet von " & objNetwork.Computername & " - " & MiscHelpers.h_current_dir() & " </h5><br>"


            mail_html = mail_html & "</body></html>"


            ' create file
            If mail_file_create Or mail_file_create_only Then

                Dim file_name As String = ""

                Try

                    ' Spaces in the subject become underscores and a second-precision timestamp is
                    ' appended. Example: subject "Server Status" gives
                    ' "Server_Status_<yyyyMMddHHmmss>.html" in the current directory.
                    file_name = MiscHelpers.h_current_dir() & Replace(mail_subject, " ", "_") & "_" & Format(Now, "yyyyMMddHHmmss") & ".html"

                    Try
                        ' FileMode.Create replaces an existing file with the same name, which is
                        ' possible when two runs fall in the same second.
                        Dim fsLog As New System.IO.FileStream(file_name, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.Write)
                        ' Encoding.Default writes in the system's default code page, not
                        ' necessarily UTF-8.
                        Dim strLog As New System.IO.StreamWriter(fsLog, System.Text.Encoding.Default)

                        strLog.Write(mail_html)
                        strLog.Close()
                        fsLog.Close()

                    Catch EX As Exception
                        cServerStatus.status_fehler_show(EX.Message, True)
                        MiscHelpers.h_write_log_text(" create_mail(): " & EX.Message & " / " & file_name)
                    End Try
                Catch EX As Exception
                    cServerStatus.status_fehler_show(EX.Message, True)
                    MiscHelpers.h_write_log_text(" create_mail(): " & EX.Message & " / " & file_name)
                End Try
            End If


            ' The subject becomes, for example, "Server Status: FEHLER" when any check above set
            ' errors, and "Server Status: OK" otherwise.
            mail_subject = mail_subject & ": "
            If errors Then
                mail_subject_info = mail_subject & "FEHLER"
            Else
                mail_subject_info = mail_subject & "OK"
            End If

            ' create mail
            If Not mail_file_create_only Then
                ' Four empty strings and True are passed as they stand; when send_mail_smtp
                ' returns False, the text in Class_h.error_description is shown as an error.
                If Not send_mail_smtp("", "", "", "", mail_subject_info, True, mail_html, errors) Then
                    cServerStatus.status_fehler_show(Class_h.error_description, True)
                End If
            End If
        Catch EX As Exception
            ' Any exception not handled by an inner Catch ends here: it is shown, logged, and no
            ' later step of the report runs.
            cServerStatus.status_fehler_show(Err.Description, True)
            MiscHelpers.h_write_log_text(" create_mail(): " & Err.Description)
        End Try

    End Sub

End Module
