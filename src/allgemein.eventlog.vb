' Reads Windows event log entries from remote machines over WMI into the shared table dt_eventlog,
' and summarises the security entries as HTML for a mail. einlesen_eventlog reads the last day of
' one named log, or of every log except Security. einlesen_eventlog_security reads the last day of
' Security audit failures (EventType 5) through a scripting moniker that requests the Security
' privilege. Both readers parse security messages with the einlesen_eventlog_security_* helpers
' into sec_ columns and update the nicht_erreicht flag of the matching dt_server row.
' create_mail_security only filters rows already in dt_eventlog, so the readers must run first.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports System.Management
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Partial Module allgemein




#Region "Logging"

#End Region


#Region "Sonstiges"
#End Region


#Region "Datentabellen"

#End Region


    ''' <summary>
    ''' Builds one HTML block for one event code, with an optional error code and logon type, from
    ''' rows already loaded into dt_eventlog. The block has a heading with the match count, then the
    ''' most frequent user names and computer names. It returns an empty string when nothing
    ''' matches, which lets callers skip the section.
    ''' </summary>
    Public Function create_mail_security(ByVal xeventcode As Integer, ByVal xerrorcode As String, ByVal xtype As String) As String
        Dim tmp_text As String = ""
        Dim tmp As String = ""
        Dim tmp_filter As String

        Try 'Datenfilter
            ' The filter is a DataView RowFilter expression, not SQL. The integer event code is
            ' inserted as is, while the text arguments have single quotes doubled so that they
            ' stay inside the quoted literal.
            tmp_filter = "EventType = 5"
            tmp_filter &= " AND Eventcode=" & xeventcode
            ' An event code without a case leaves the label empty, so the heading starts at
            ' "Event: ..." and has no opening parenthesis. The check before the DataView then adds
            ' no closing one.
            Select Case xeventcode
                Case 2
                    tmp = "Mail Gateway: connection refused, endpoint blocked ("
                Case 4625
                    tmp = "an account failed to log on ("
                Case 4653
                    tmp = "an IPsec main mode negotiation failed ("
                Case 4662
                    tmp = "AD: operation was performed on an object ("
                Case 4673
                    tmp = "a privileged service was called ("
                Case 4674
                    tmp = "operation was attempted on a privileged object ("
                Case 4768
                    tmp = "kerberos authentication ticket (TGT) was requested ("
                Case 4769
                    tmp = "kerberos service ticket (TGT) was requested ("
                Case 4771
                    tmp = "kerberos pre-authentication failed ("
                Case 4776
                    tmp = "attempted to validate the credentials for an account ("
                Case 5061
                    tmp = "cryptographic operation ("
                Case 6273
                    tmp = "network policy server denied access to a user ("
            End Select
            tmp &= "Event: " & xeventcode
            ' An empty error code means no Sec_Errorcode condition, so every error code for the
            ' event is counted. A code without a case is still filtered on and shown, only without
            ' a description.
            If xerrorcode = "" Then
                tmp &= ", Code: all"
            Else
                tmp_filter &= " AND  Sec_Errorcode = '" & Replace(xerrorcode, "'", "''") & "'"
                tmp &= ", Code: " & xerrorcode
                Select Case xerrorcode
                    Case "0xC000005E" 'Event 6273 
                        tmp &= " - currently no logon servers available to service the logon request"
                    Case "0xC0000064" 'Event 4776, 529
                        tmp &= " - user logon with misspelled or unknown user account"
                    Case "0xC000006A" 'Event 4776, 4771, 529
                        tmp &= " - user logon with misspelled or bad password"
                    Case "0xC000006D" 'Event 4625, 4776
                        tmp &= " - this is either due to a bad username or authentication information"
                    Case "0xC000006E" 'Event 4776
                        tmp &= " - Unknown user name or bad password"
                    Case "0xC0000071" 'Event 4776, 4625, 4771
                        tmp &= " - User logon with expired password"
                    Case "0xC0000072" 'Event 4776, 4625
                        tmp &= " - User logon to account disabled by administrator"
                    Case "0xC0000133" 'Event 4776, 4625, 4771
                        tmp &= " - Clocks between DC and other computer too far out of sync"
                    Case "0xC0000234" 'Event 4776, 4625, 4771
                        tmp &= " - User logon with account locked"
                    Case "0x6" 'Event 4625
                        tmp &= " - The username doesn’t exist"
                End Select
            End If
            ' An empty logon type adds no condition and no text. A type value without a case still
            ' filters but adds no label. For example, 4625 with "0xC000006A" and "3" gives the
            ' heading "an account failed to log on (Event: 4625, Code: 0xC000006A - user logon
            ' with misspelled or bad password, Logon type: Network)".
            If xtype <> "" Then
                tmp_filter &= " AND  Sec_Type = '" & Replace(xtype, "'", "''") & "'"
                Select Case xtype
                    Case "2"
                        tmp &= ", Logon type: Interactive"
                    Case "3"
                        tmp &= ", Logon type: Network"
                    Case "4"
                        tmp &= ", Logon type: Batch"
                    Case "5"
                        tmp &= ", Logon type: Service"
                    Case "7"
                        tmp &= ", Logon type: Unlock workstation"
                    Case "8"
                        tmp &= ", Logon type: NetworkCleartext"
                    Case "9"
                        tmp &= ", Logon type: NewCredentials" '= RunAs using alternate credentials
                    Case "10"
                        tmp &= ", Logon type: Interactive (RemoteDesktop)"
                    Case "11"
                        tmp &= ", Logon type: CachedInteractive"
                End Select
            End If

            ' Closes the parenthesis opened by an event label, so an unlabelled event code gets no
            ' stray ")".
            If InStr(tmp, "(") > 0 Then tmp &= ")"

            Dim dvgroup As DataView
            dvgroup = New DataView
            dvgroup.Table = dt_eventlog
            dvgroup.RowFilter = tmp_filter

            ' The early exit happens before any HTML is produced, so a caller never receives an
            ' empty heading with a zero count.
            If dvgroup.Count() = 0 Then
                create_mail_security = ""
                Exit Function 'Wenn keine Einträge, immer ""
            End If

            ' The number in front of the heading is the count of rows that passed the filter.
            tmp_text &= "<span Class=""normal"">" & dvgroup.Count() & " " & tmp & "<br></span>"
            Dim tmp_feldname As String = ""
            Dim tmp_feldname2 As String = "Anz"
            Dim tmp_bezeichner As String = ""
            ' Pass 1 groups the filtered rows by sec_username, and pass 2 groups them by
            ' sec_Computername. Each pass writes one "User:" or "Computer:" line.
            For fi As Integer = 1 To 2
                Try
                    Dim vdt As New DataTable
                    Select Case fi
                        Case 1
                            tmp_feldname = "sec_username"
                            tmp_bezeichner = "User: "
                        Case 2
                            tmp_feldname = "sec_Computername"
                            tmp_bezeichner = "Computer: "
                    End Select

                    ' The grouped table is read through the field column and the count column
                    ' "Anz", so it must carry both names. Sorting on Anz descending puts the most
                    ' frequent value first.
                    vdt = class_h_db.dv_groupby_count(dvgroup, tmp_feldname, tmp_feldname2)
                    Dim dv_user As DataView = New DataView
                    dv_user.Table = vdt
                    dv_user.Sort = tmp_feldname2 & " DESC"
                    tmp = ""
                    If dv_user.Count > 0 Then
                        For index As Integer = 0 To dv_user.Count - 1
                            ' Each entry reads "name (count), ". With rows such as alice 12 and
                            ' bob 3, the text becomes "alice (12), bob (3), " before the trim
                            ' below.
                            tmp &= dv_user(index).Item(tmp_feldname) & " (" & dv_user(index).Item(tmp_feldname2) & "), "
                            ' Stopping at index 14 caps each line at 15 entries, so the mail stays
                            ' short when many accounts are involved.
                            If index = 14 Then Exit For
                        Next
                        ' Removes the trailing ", " left by the last entry. This only runs when at
                        ' least one entry was added, so Len is at least 2.
                        tmp = Left(tmp, Len(tmp) - 2)
                    End If
                    If tmp <> "" Then
                        tmp_text &= "<span class=""klein"">" & tmp_bezeichner & tmp & "<br></span>"
                    End If
                Catch ex As Exception
                    ' A failure in one grouping pass is logged with the field name, and the loop
                    ' moves on. The heading and the other line are still returned.
                    Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "create_mail_security()", tmp_feldname, Err.Description)
                End Try
            Next
            tmp_text &= "<br>"

            create_mail_security = tmp_text
        Catch ex As Exception

            ' On an unexpected error the caller receives the error text in place of HTML, not an
            ' empty string.
            create_mail_security = "Function create_mail_security():" & Err.Description
        End Try
    End Function
    ''' <summary>
    ''' Loads the last day of event log entries from machine xpc into dt_eventlog through the
    ''' System.Management API. xrow selects the dt_server row whose nicht_erreicht flag records
    ''' whether the machine could be read.
    ''' </summary>
    Public Sub einlesen_eventlog(ByVal xpc As String, ByVal xrow As Integer, ByVal xlogfile As String)
        Dim tmp_row As DataRow
        tmp_row = dt_server.Rows(xrow)
        Try
            ' A Nothing scope from wmi_connect marks the machine as not reached, and the query
            ' block below is then skipped.
            Dim scope As ManagementScope = wmi_connect(xpc)
            If IsNothing(scope) Then
                tmp_row.Item("nicht_erreicht") = True
            Else
                tmp_row.Item("nicht_erreicht") = False
            End If

            If tmp_row.Item("nicht_erreicht") = False Then

                ' The cutoff is now minus one day, converted to WMI datetime text so that WQL can
                ' compare it with Timewritten.
                Dim tmp_timewritten As String = MiscHelpers.date_to_wmidate(DateAdd(DateInterval.Day, -1, Now), True)
                Dim tmp_wmifilter As String = "Select * from Win32_NTLogEvent Where Timewritten > '" & tmp_timewritten & "'"
                Select Case xlogfile
                    Case "all"
                        ' "all" leaves out the Security log, which einlesen_eventlog_security
                        ' reads with the extra privilege it needs.
                        tmp_wmifilter &= " AND Logfile <> 'Security'"
                    Case Else
                        ' Backslashes and single quotes are escaped for the WQL string literal,
                        ' backslash first, so the escape characters added for quotes are not
                        ' doubled again.
                        tmp_wmifilter &= " AND Logfile='" & Replace(Replace(xlogfile, "\", "\\"), "'", "\'") & "'"
                End Select

                Dim searcher As New ManagementObjectSearcher(scope.Path.ToString(), tmp_wmifilter)
                Dim queryCollection As ManagementObjectCollection = searcher.Get()
                ' Counting the collection already runs the query. An empty result adds no rows but
                ' still counts as reached.
                Dim ilen As Integer = queryCollection.Count()
                Dim tmp_message As String = ""
                Dim cServerStatus As New Class_ServerStatus

                If ilen > 0 Then

                    For Each item As ManagementObject In queryCollection
                        Dim dbrow As DataRow = dt_eventlog.NewRow
                        tmp_message = ""
                        dbrow.Item("recordnumber") = item.GetPropertyValue("recordnumber")
                        dbrow.Item("category") = item.GetPropertyValue("category")
                        ' Percent signs are removed from the message before it is stored and
                        ' before it is parsed.
                        tmp_message = Replace(item.GetPropertyValue("message"), "%", "")
                        dbrow.Item("message") = tmp_message
                        dbrow.Item("computername") = item.GetPropertyValue("computername")
                        dbrow.Item("eventcode") = item.GetPropertyValue("Eventcode")
                        dbrow.Item("sourcename") = item.GetPropertyValue("sourcename")
                        dbrow.Item("type") = item.GetPropertyValue("type")
                        dbrow.Item("EventType") = item.GetPropertyValue("EventType")
                        dbrow.Item("user") = item.GetPropertyValue("user")
                        dbrow.Item("Logfile") = item.GetPropertyValue("Logfile")
                        ' Timewritten is first set through the helper conversion. The
                        ' SWbemDateTime COM object then overwrites it with its own date, and if
                        ' that object cannot be created or fails, the catch falls back to the
                        ' helper value.
                        dbrow.Item("Timewritten") = MiscHelpers.wmidate_to_date(item.GetPropertyValue("timewritten"))
                        Try
                            Dim objtimewritten = CreateObject("WbemScripting.SWbemDateTime")
                            objtimewritten.Value = item.GetPropertyValue("timewritten")
                            dbrow.Item("Timewritten") = objtimewritten.GetVarDate
                        Catch ex As Exception
                            dbrow.Item("Timewritten") = MiscHelpers.wmidate_to_date(item.GetPropertyValue("timewritten"))
                        End Try

                        Try
                            ' Only EventType 5 rows get the sec_ columns. Their message has line
                            ' breaks and tabs normalised by replace_cr_tab before parsing, but the
                            ' stored message column keeps the unnormalised text.
                            If dbrow.Item("EventType") = 5 Then
                                tmp_message = cServerStatus.replace_cr_tab(tmp_message)
                                Dim tmp_val As String = ""
                                Dim tmp_eventcode As Integer = dbrow.Item("eventcode")
                                Try
                                    ' Each field is extracted in its own Try, so one unparsable
                                    ' field leaves the other sec_ columns filled. An empty result
                                    ' leaves the column unset.
                                    tmp_val = einlesen_eventlog_security_username(tmp_message, tmp_eventcode)
                                    If tmp_val <> "" Then dbrow.Item("sec_username") = tmp_val
                                Catch ex As Exception
                                    MiscHelpers.h_write_log_text(" einlesen_eventlog(" & xpc & "), ermitteln Username: " & Err.Description)
                                End Try
                                Try
                                    tmp_val = einlesen_eventlog_security_domainname(tmp_message, tmp_eventcode)
                                    If tmp_val <> "" Then dbrow.Item("sec_domainname") = tmp_val
                                Catch ex As Exception
                                    MiscHelpers.h_write_log_text(" einlesen_eventlog(" & xpc & "), ermitteln Domainname: " & Err.Description)
                                End Try
                                Try
                                    tmp_val = einlesen_eventlog_security_computername(tmp_message, tmp_eventcode, xpc)
                                    If tmp_val <> "" Then dbrow.Item("sec_computername") = tmp_val
                                Catch ex As Exception
                                    MiscHelpers.h_write_log_text(" einlesen_eventlog(" & xpc & "), ermitteln Computername: " & Err.Description)
                                End Try
                                Try
                                    tmp_val = einlesen_eventlog_security_errorcode(tmp_message, tmp_eventcode)
                                    If tmp_val <> "" Then dbrow.Item("sec_errorcode") = tmp_val
                                Catch ex As Exception
                                    MiscHelpers.h_write_log_text(" einlesen_eventlog(" & xpc & "), ermitteln Errorcode: " & Err.Description)
                                End Try
                                Try
                                    tmp_val = einlesen_eventlog_security_type(tmp_message, tmp_eventcode)
                                    If tmp_val <> "" Then dbrow.Item("sec_Type") = tmp_val
                                Catch ex As Exception
                                    MiscHelpers.h_write_log_text(" einlesen_eventlog(" & xpc & "), ermitteln Type: " & Err.Description)
                                End Try
                            End If
                        Catch ex As Exception
                            MiscHelpers.h_write_log_text(" einlesen_eventlog_security(" & xpc & "), ermitteln Eventcode: " & Err.Description)
                        End Try

                        ' The row is added even when parsing failed, so every read event appears
                        ' in dt_eventlog whether or not its sec_ columns are filled.
                        dt_eventlog.Rows.Add(dbrow)


                    Next
                End If

                tmp_row.Item("nicht_erreicht") = False
            End If
        Catch ex As Exception
            ' Any failure while connecting or querying marks the machine as not reached and writes
            ' a log line with the machine name.
            tmp_row.Item("nicht_erreicht") = True
            MiscHelpers.h_write_log_text(" einlesen_eventlog(" & xpc & "): " & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the last day of Security log audit failures (EventType 5) from machine xpc into
    ''' dt_eventlog. It uses late-bound scripting objects, because the moniker can request the
    ''' Security privilege needed to read that log.
    ''' </summary>
    Public Sub einlesen_eventlog_security(ByVal xpc As String, ByVal xrow As Integer, ByVal xlogfile As String)
        Dim cServerStatus As New Class_ServerStatus
        Dim tmp_row As DataRow
        tmp_row = dt_server.Rows(xrow)
        Try
            Dim tmp_timewritten As String = MiscHelpers.date_to_wmidate(DateAdd(DateInterval.Day, -1, Now), True)
            Dim tmp_wmifilter As String
            ' The query fixes Logfile = 'Security' and EventType = 5 on the server side, so only
            ' audit failures from the last day are returned.
            tmp_wmifilter = "Select * FROM Win32_NTLogEvent Where Timewritten > '" & tmp_timewritten & "' AND Logfile = 'Security' AND EventType = 5"

            Dim tmp_eventlog As String
            Err.Number = 0
            ' The moniker asks for impersonation and the (Security) privilege. Without that
            ' privilege the Security log cannot be read, and the call raises the exception handled
            ' at the end.
            Dim colLoggedEvents As Object = GetObject("winmgmts:{impersonationLevel=impersonate,(Security)}!\\" & xpc).ExecQuery(tmp_wmifilter)
            If colLoggedEvents.Count > 0 Then
                ' objEvent is late bound, so its property names are resolved at run time. A
                ' misspelt property fails only when a row is read.
                For Each objEvent In colLoggedEvents
                    Dim dbrow As DataRow = dt_eventlog.NewRow
                    dbrow.Item("recordnumber") = objEvent.recordnumber
                    dbrow.Item("category") = objEvent.category
                    tmp_eventlog = objEvent.message
                    ' Unlike einlesen_eventlog, the normalised message is also the value stored in
                    ' the message column, and the same text is passed to the parsers.
                    tmp_eventlog = cServerStatus.replace_cr_tab(tmp_eventlog)
                    dbrow.Item("message") = tmp_eventlog
                    dbrow.Item("computername") = objEvent.computername
                    dbrow.Item("eventcode") = objEvent.Eventcode
                    dbrow.Item("sourcename") = objEvent.sourcename
                    ' Every row from this method gets the type "error" instead of the event's own
                    ' type value.
                    dbrow.Item("type") = "error"
                    dbrow.Item("EventType") = objEvent.EventType
                    dbrow.Item("user") = objEvent.user
                    dbrow.Item("Logfile") = objEvent.Logfile
                    ' Same two-step timestamp conversion as in einlesen_eventlog, with the
                    ' SWbemDateTime result taking precedence when it works.
                    dbrow.Item("Timewritten") = MiscHelpers.wmidate_to_date(objEvent.timewritten)
                    Try
                        Dim objtimewritten = CreateObject("WbemScripting.SWbemDateTime")
                        objtimewritten.Value = objEvent.timewritten
                        dbrow.Item("Timewritten") = objtimewritten.GetVarDate
                    Catch ex As Exception
                        dbrow.Item("Timewritten") = MiscHelpers.wmidate_to_date(objEvent.timewritten)
                    End Try

                    Try
                        Dim tmp_val As String = ""
                        ' All rows here are EventType 5, so parsing runs for each one without a
                        ' type check, each field inside its own Try.
                        Dim tmp_eventcode As Integer = dbrow.Item("eventcode")
                        Try
                            tmp_val = einlesen_eventlog_security_username(tmp_eventlog, tmp_eventcode)
                            If tmp_val <> "" Then dbrow.Item("sec_username") = tmp_val
                        Catch ex As Exception
                            MiscHelpers.h_write_log_text(" einlesen_eventlog_security(" & xpc & "), ermitteln Username: " & Err.Description)
                        End Try
                        Try
                            tmp_val = einlesen_eventlog_security_domainname(tmp_eventlog, tmp_eventcode)
                            If tmp_val <> "" Then dbrow.Item("sec_domainname") = tmp_val
                        Catch ex As Exception
                            MiscHelpers.h_write_log_text(" einlesen_eventlog_security(" & xpc & "), ermitteln Domainname: " & Err.Description)
                        End Try
                        Try
                            tmp_val = einlesen_eventlog_security_computername(tmp_eventlog, tmp_eventcode, xpc)
                            If tmp_val <> "" Then dbrow.Item("sec_computername") = tmp_val
                        Catch ex As Exception
                            MiscHelpers.h_write_log_text(" einlesen_eventlog_security(" & xpc & "), ermitteln Computername: " & Err.Description)
                        End Try
                        Try
                            tmp_val = einlesen_eventlog_security_errorcode(tmp_eventlog, tmp_eventcode)
                            If tmp_val <> "" Then dbrow.Item("sec_errorcode") = tmp_val
                        Catch ex As Exception
                            MiscHelpers.h_write_log_text(" einlesen_eventlog_security(" & xpc & "), ermitteln Errorcode: " & Err.Description)
                        End Try
                        Try
                            tmp_val = einlesen_eventlog_security_type(tmp_eventlog, tmp_eventcode)
                            If tmp_val <> "" Then dbrow.Item("sec_Type") = tmp_val
                        Catch ex As Exception
                            MiscHelpers.h_write_log_text(" einlesen_eventlog_security(" & xpc & "), ermitteln Type: " & Err.Description)
                        End Try
                    Catch ex As Exception
                        MiscHelpers.h_write_log_text(" einlesen_eventlog_security(" & xpc & "), ermitteln Eventcode: " & Err.Description)
                    End Try

                    dt_eventlog.Rows.Add(dbrow)
                Next
            End If
            ' The machine counts as reached once the query has run, even with zero results. When
            ' an exception occurs, only a log line is written, and nicht_erreicht keeps the value
            ' it had before.
            tmp_row.Item("nicht_erreicht") = False

        Catch ex As Exception
            MiscHelpers.h_write_log_text(" einlesen_eventlog_security(" & xpc & "): " & Err.Description)
        End Try
    End Sub

End Module
