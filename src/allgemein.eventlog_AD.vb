' Reads account, group and directory-object audit events from the last day of a server's Security
' event log over WMI, adds one row per event to dt_eventlog_AD and marks the server row as
' reached. einlesen_eventlog_AD builds the WMI query from the semicolon-separated ID list
' vAudit_AD_EventsIDs. For each event it fills the row, adds a readable text from
' einlesen_AD_EventID_text, pulls user, group and object details out of the message with the
' einlesen_eventlog_AD_* helpers, and composes a short AD_Message for that event code.
' einlesen_eventlog_AD_suppressed then checks the row against the patterns in
' dt_eventlog_suppress. Errors are written with h_write_log_text instead of being raised. The two
' einlesen_eventlog_security_* functions take the token after a German label in a message text.
Partial Module allgemein

    ' Form object refers to starting form 
    Public Sub einlesen_eventlog_AD(ByVal xpc As String, ByVal xrow As Integer, ByVal xlogfile As String)

        ' cServerStatus is only used to clean each message with replace_cr_tab before it is stored
        ' and parsed.
        Dim cServerStatus As New Class_ServerStatus
        Dim dr1 As DataRow
        Dim colItems As Object 'SWbemObjectSet'
        Dim objWmiService As Object    'SWbemObjectEx = GetObject()
        Dim xStartDate As String

        ' The server row is picked by xrow. Its nicht_erreicht flag is cleared only after the
        ' event query has run, so an early exit on a connection or query failure leaves the flag
        ' unchanged.
        Dim dr_server As DataRow = dt_server.Rows(xrow)

        Try
            ' The window starts exactly one day before now, converted to a WMI datetime string by
            ' date_to_wmidate, so each run asks for events written in the last 24 hours.
            xStartDate = date_to_wmidate(DateAdd(DateInterval.Day, -1, Now()), True)

            Err.Number = 0
            Dim EventCodeArray() As String = Split(vAudit_AD_EventsIDs, ";")
            ' UBound is the index of the last element after splitting, not the element count.
            Dim uEventCodeArray As Integer = UBound(EventCodeArray)

            Try
                ' The (Security) privilege in the moniker is what WMI needs to read the Security
                ' log. If the connection fails, the error is logged and the sub returns without
                ' reading anything.
                objWmiService = GetObject("winmgmts:{impersonationLevel=impersonate,(Security)}!\\" + xpc)
            Catch ex As Exception
                h_write_log_text("einlesen_eventlog_AD(" & xpc & "), WMI Getobject " & xpc & ": " & Err.Description)
                Exit Sub
            End Try

            Dim EventcodeWhere As String
            EventcodeWhere = ""
            ' The loop stops one element before UBound. With the list "4720;4722;" the split gives
            ' "4720", "4722" and an empty last element, so indices 0 and 1 are added.
            For i As Integer = 0 To uEventCodeArray - 1
                EventcodeWhere = EventcodeWhere & " EventCode = " & EventCodeArray(i) & " OR "
            Next
            ' Left drops the trailing " OR " (4 characters). For "4720;4722;" the result is " AND
            ' ( EventCode = 4720 OR  EventCode = 4722)". If no ID was added, the length is
            ' negative and Left raises, so the outer handler logs it and nothing is read.
            EventcodeWhere = " AND (" & Left(EventcodeWhere, Len(EventcodeWhere) - 4) & ")"

            MainForm.Status.Text = "Eventlog 'AD' (" & dr_server("server_name") & ") ..."
            ' DoEvents lets the status label repaint before the blocking WMI query runs.
            Application.DoEvents()
            Try
                ' Timewritten is compared against the WMI datetime string built above, and the
                ' Logfile condition limits the query to the Security log.
                colItems = objWmiService.ExecQuery _
                    ("Select * FROM Win32_NTLogEvent Where Timewritten > '" & xStartDate & "' AND Logfile = 'Security' " & EventcodeWhere)
            Catch ex As Exception
                h_write_log_text("einlesen_eventlog_AD(" & xpc & "), WMI Win32_NTLogEvent: " & Err.Description)
                Exit Sub
            End Try

            ' colItems is late bound, so Count is converted explicitly. An empty result skips the
            ' loop but still reaches the nicht_erreicht reset below.
            If CInt(colItems.Count) > 0 Then
                For Each objItem In colItems


                    dr1 = dt_eventlog_AD.NewRow
                    dr1("recordnumber") = objItem.recordnumber

                    Dim message As String
                    message = objItem.message
                    ' The cleaned message is stored and also passed to every extraction helper and
                    ' to the suppression check, so all of them see the same text.
                    message = cServerStatus.replace_cr_tab(message)
                    dr1("message") = message
                    dr1("computername") = objItem.computername
                    dr1("eventcode") = objItem.Eventcode
                    dr1("eventcode_Text") = einlesen_AD_EventID_text(objItem.Eventcode)
                    dr1("sourcename") = objItem.sourcename
                    ' Every row gets type "error", whatever the event's own EventType says.
                    dr1("type") = "error"

                    dr1("EventType") = objItem.EventType
                    dr1("user") = objItem.user
                    dr1("Logfile") = objItem.Logfile

                    ' This value is replaced just below when SWbemDateTime can convert the WMI
                    ' timestamp. If it cannot, the catch falls back to wmidate_to_date again.
                    dr1("Timewritten") = wmidate_to_date(objItem.timewritten)

                    Try
                        Dim objTime As Object

                        objTime = CreateObject("WbemScripting.SWbemDateTime")

                        objTime.Value = objItem.timewritten

                        dr1("Timewritten") = objTime.GetVarDate
                    Catch ex As Exception
                        dr1("Timewritten") = wmidate_to_date(objItem.timewritten)
                    End Try

                    ' This block covers only the detail fields. If it fails, the row is still
                    ' added at the end of the loop with whatever was filled in so far.
                    Try


                        ' Detaillierung der einzelnen Einträge

                        Dim xeventcode As Integer
                        xeventcode = dr1("eventcode")
                        Dim AD_username As String
                        Dim AD_Subject_username As String
                        Dim AD_groupname As String
                        AD_username = ""
                        AD_Subject_username = ""
                        AD_groupname = ""

                        ' Each extraction has its own handler, so one failing parse does not lose
                        ' the others. An empty result leaves the column unset.
                        Try
                            AD_username = einlesen_eventlog_AD_username(message, xeventcode)
                            If AD_username <> "" Then dr1("AD_username") = AD_username
                        Catch ex As Exception
                            h_write_log_text(" einlesen_eventlog_AD(" & xpc & "), ermitteln Username: " & Err.Description)
                        End Try
                        Try
                            AD_Subject_username = einlesen_eventlog_AD_Subject_username(message, xeventcode)
                            If AD_Subject_username <> "" Then dr1("AD_Subject_username") = AD_Subject_username
                        Catch ex As Exception
                            h_write_log_text(" einlesen_eventlog_AD(" & xpc & "), ermitteln Username: " & Err.Description)
                        End Try
                        Try
                            AD_groupname = einlesen_eventlog_AD_groupname(message, xeventcode)
                            If AD_groupname <> "" Then dr1("AD_groupname") = AD_groupname
                        Catch ex As Exception
                            h_write_log_text(" einlesen_eventlog_AD(" & xpc & "), ermitteln Groupname: " & Err.Description)
                        End Try
                        ' Most messages end with "(subject, H:MM)". The hour is not padded and the
                        ' minute is, so 09:05 shows as 9:05. Event codes not listed here get no
                        ' AD_Message.
                        Select Case xeventcode
                            Case 4720 ' Benutzer wurde erstellt
                                dr1("AD_Message") = AD_username & " (" & AD_Subject_username & ", " & Hour(dr1("Timewritten")) & ":" & Format(Minute(dr1("Timewritten")), "00") & ")"
                            ' Group additions read "user -> group (subject, time)", for example
                            ' "u1 -> g1 (s1, 14:07)".
                            Case 4728, 4732, 4746
                                ' 4728 Benutzer/Computer wurde zu einer Sicherheitsbezogenen globalen Gruppe hinzugefügt.
                                ' 4732 Benutzer/Computer wurde zu einer Sicherheitsbezogenen lokalen Gruppe hinzugefügt.
                                ' 4746 Benutzer/Computer wurde zu einer Sicherheitsbezogenen lokalen Gruppe (Verteiler) hinzugefügt. 
                                dr1("AD_Message") = AD_username & " -> " & AD_groupname & " (" & AD_Subject_username & ", " & Hour(dr1("Timewritten")) & ":" & Format(Minute(dr1("Timewritten")), "00") & ")"
                            ' Removals use "<-" in the same layout, for example "u1 <- g1 (s1,
                            ' 14:07)".
                            Case 4729, 4733, 4747
                                ' 4729 Benutzer/Computer wurde aus einer Sicherheitsbezogenen globalen Gruppe entfernt.
                                ' 4733 Benutzer/Computer wurde aus einer Sicherheitsbezogenen lokalen Gruppe entfernt.
                                ' 4747 Benutzer/Computer wurde aus einer Sicherheitsbezogenen lokalen Gruppe (Verteiler) entfernt.
                                dr1("AD_Message") = AD_username & " <- " & AD_groupname & " (" & AD_Subject_username & ", " & Hour(dr1("Timewritten")) & ":" & Format(Minute(dr1("Timewritten")), "00") & ")"
                            Case 4722, 4725
                                dr1("AD_Message") = AD_username & " (" & AD_Subject_username & ", " & Hour(dr1("Timewritten")) & ":" & Format(Minute(dr1("Timewritten")), "00") & ")"
                            ' Group changes name only the group, because these events have no
                            ' target user to show.
                            Case 4735, 4764 ' Gruppe wurde verändert
                                dr1("AD_Message") = AD_groupname & " (" & AD_Subject_username & ", " & Hour(dr1("Timewritten")) & ":" & Format(Minute(dr1("Timewritten")), "00") & ")"
                            Case 4723, 4724, 4726
                                dr1("AD_Message") = AD_username & " (" & AD_Subject_username & ", " & Hour(dr1("Timewritten")) & ":" & Format(Minute(dr1("Timewritten")), "00") & ")"
                            Case 4738 ' Benutzer (Attribute) wurde geändert
                                Dim AD_Attribut As String
                                AD_Attribut = ""
                                Try
                                    ' A failing attribute parse is logged and leaves AD_Attribut
                                    ' empty, which selects the shorter message below.
                                    AD_Attribut = einlesen_eventlog_AD_Attribut(message, xeventcode)
                                Catch ex As Exception
                                    h_write_log_text("einlesen_eventlog_AD_Attribut(" & xpc & "), ermitteln Attribute: " & Err.Description)

                                End Try
                                ' The changed attributes are appended after " - " only when the
                                ' parser found some.
                                If AD_Attribut <> "" Then
                                    dr1("AD_Message") = AD_username & " (" & AD_Subject_username & ", " & Hour(dr1("Timewritten")) & ":" & Format(Minute(dr1("Timewritten")), "00") & ")" & " - " & AD_Attribut
                                Else
                                    dr1("AD_Message") = AD_username & " (" & AD_Subject_username & ", " & Hour(dr1("Timewritten")) & ":" & Format(Minute(dr1("Timewritten")), "00") & ")"
                                End If
                            Case 5136, 5137, 5138, 5139, 5141
                                Dim AD_Objektname As String
                                AD_Objektname = ""
                                Try
                                    ' For the directory-object events, the object name, its class
                                    ' and the changed attribute are read separately. Each one
                                    ' falls back to an empty string on failure.
                                    AD_Objektname = einlesen_eventlog_AD_DN(message, xeventcode)
                                Catch ex As Exception
                                    h_write_log_text("einlesen_eventlog_AD_DN(" & xpc & "), ermitteln Objektname: " & Err.Description)
                                End Try
                                Dim AD_Object_class As String
                                AD_Object_class = ""
                                Try
                                    AD_Object_class = einlesen_eventlog_AD_Class(message, xeventcode)
                                Catch ex As Exception
                                    h_write_log_text("einlesen_eventlog_AD_class(" & xpc & "), ermitteln Klasse: " & Err.Description)
                                End Try
                                Dim AD_DS_Attribute As String
                                AD_DS_Attribute = ""
                                Try
                                    AD_DS_Attribute = einlesen_eventlog_AD_DS_Attribute(message, xeventcode)
                                    AD_DS_Attribute = Trim(AD_DS_Attribute)
                                    ' The leading space is added only when there is an attribute.
                                    ' For "description" the part becomes " description", and for
                                    ' an empty result nothing is added, so no double space
                                    ' appears.
                                    If AD_DS_Attribute <> "" Then AD_DS_Attribute = " " & Trim(AD_DS_Attribute)
                                Catch ex As Exception
                                    h_write_log_text("einlesen_eventlog_AD_DS_Attribute(" & xpc & "), ermitteln DS Attribute: " & Err.Description)
                                End Try
                                ' Trim drops the leading space when the class is empty. Class
                                ' "user", name "CN=x" and attribute "description" give "user
                                ' 'CN=x' description (s1, 14:30)".
                                dr1("AD_Message") = Trim(AD_Object_class & " '" & AD_Objektname & "'" & AD_DS_Attribute & " (" & AD_Subject_username & ", " & Hour(dr1("Timewritten")) & ":" & Format(Minute(dr1("Timewritten")), "00") & ")")
                        End Select

                        Try
                            ' suppressed is always written as an explicit True or False. The
                            ' function itself returns False when its own lookups fail.
                            If einlesen_eventlog_AD_suppressed(dr1) = True Then
                                dr1("suppressed") = True
                            Else
                                dr1("suppressed") = False
                            End If
                        Catch ex As Exception
                            h_write_log_text("einlesen_eventlog_AD(" & xpc & "), ermitteln suppressed: " & Err.Description)

                        End Try

                    Catch ex As Exception
                        h_write_log_text("einlesen_eventlog_AD(" & xpc & "), ermitteln AD_Message: " & Err.Description)
                    End Try

                    ' The row is added after every detail step, whether those steps succeeded or
                    ' not.
                    dt_eventlog_AD.Rows.Add(dr1)
                Next
            End If

            ' The server counts as reached only once the query has returned, even when it found no
            ' events.
            dr_server("nicht_erreicht") = False

        Catch ex As Exception
            h_write_log_text(" einlesen_eventlog_AD(" & xpc & "): " & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Decides whether an event row should be hidden. It compares the row's message with each
    ''' non-empty message pattern stored in dt_eventlog_suppress for the same event code. The first
    ''' match returns True. An error at any step is logged and returns False.
    ''' </summary>
    Public Function einlesen_eventlog_AD_suppressed(ByVal dr1 As DataRow) As Boolean
        einlesen_eventlog_AD_suppressed = False

        Try
            Dim xeventcode As Integer
            xeventcode = 0
            Try
                ' An unreadable or non-numeric event code cannot be matched against the
                ' suppression list, so the row is treated as not suppressed.
                xeventcode = dr1("eventcode")
            Catch ex As Exception
                einlesen_eventlog_AD_suppressed = False
                h_write_log_text(" einlesen_eventlog_AD_suppressed (Ermitteln Eventcode): " & Err.Description)
                Exit Function
            End Try

            Dim dv As New DataView
            ' Ggf. Anzeige unterdrücken, wenn Benutzer(+PC) Account
            Try
                dv.Table = dt_eventlog_suppress
                ' The event code is an Integer, so it is put into the filter without quotes, for
                ' example "eventcode = 4738".
                dv.RowFilter = "eventcode = " & xeventcode
            Catch ex As Exception
                einlesen_eventlog_AD_suppressed = False
                h_write_log_text(" einlesen_eventlog_AD_suppressed (dv rowfilter): " & Err.Description)
                Exit Function
            End Try

            Try

                If dv.Count > 0 Then
                    For idv As Integer = 0 To dv.Count - 1
                        Dim xmessage As String
                        xmessage = ""
                        Try
                            xmessage = dv.Item(idv)("message").ToString
                        Catch ex As Exception
                            einlesen_eventlog_AD_suppressed = False
                            h_write_log_text(" einlesen_eventlog_AD_suppressed (dv(Message)): " & Err.Description)
                            Exit Function
                        End Try

                        ' Empty patterns are skipped, so a suppression row without a message never
                        ' hides anything.
                        If xmessage <> "" Then
                            ' The row's message here is the text already cleaned by replace_cr_tab
                            ' in the caller.
                            If Class_h.instr_array(dr1("message"), xmessage, "*", True) = True Then
                                einlesen_eventlog_AD_suppressed = True
                                Exit Function
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                einlesen_eventlog_AD_suppressed = False
                h_write_log_text(" einlesen_eventlog_AD_suppressed (Instr): " & Err.Description)
                Exit Function
            End Try

        Catch ex As Exception
            einlesen_eventlog_AD_suppressed = False
            h_write_log_text(" einlesen_eventlog_AD_suppressed: " & Err.Description)
        End Try

    End Function
    ''' <summary>
    ''' Maps an event ID to a short German display text. IDs not handled here return an empty
    ''' string.
    ''' </summary>
    Public Function einlesen_AD_EventID_text(ByVal xeventid As Long) As String
        einlesen_AD_EventID_text = ""

        Select Case xeventid
            Case 4720
                einlesen_AD_EventID_text = "Benutzer wurde erstellt"
            Case 4722 ' Benutzer/Computer wurde aktiviert
                einlesen_AD_EventID_text = "Benutzer/Computer wurde aktiviert"
            Case 4723 ' Kennwort geändert
                einlesen_AD_EventID_text = "Kennwort geändert"
            Case 4724 ' Kennwort rückgesetzt
                einlesen_AD_EventID_text = "Kennwort rückgesetzt"
            Case 4725 ' Benutzer/Computer wurde deaktiviert
                einlesen_AD_EventID_text = "Benutzer/Computer wurde deaktiviert"
            Case 4726 ' Benutzer wurde gelöscht
                einlesen_AD_EventID_text = "Benutzer wurde gelöscht"
            Case 4738 ' Benutzeränderung
                einlesen_AD_EventID_text = "Benutzer (Attribute) wurde geändert"
            Case 4728 ' Benutzer/Computer wurde zu einer Sicherheitsbezogenen globalen Gruppe hinzugefügt.
                einlesen_AD_EventID_text = "Benutzer/Computer zu Gruppe hinzugefügt (global)"
            Case 4732 ' Benutzer/Computer wurde zu einer Sicherheitsbezogenen lokalen Gruppe hinzugefügt.
                einlesen_AD_EventID_text = "Benutzer/Computer zu Gruppe hinzugefügt (local)"
            Case 4746 ' Benutzer/Computer wurde zu einer Sicherheitsbezogenen lokalen Gruppe (Verteiler) hinzugefügt. 
                einlesen_AD_EventID_text = "Benutzer zu Gruppe hinzugefügt (Verteilerliste)"
            Case 4729 ' Benutzer/Computer wurde aus einer Sicherheitsbezogenen globalen Gruppe entfernt.
                einlesen_AD_EventID_text = "Benutzer aus Gruppe entfernt (global)"
            Case 4733 ' Benutzer/Computer wurde aus einer Sicherheitsbezogenen lokalen Gruppe entfernt.
                einlesen_AD_EventID_text = "Benutzer aus Gruppe entfernt (local)"
            Case 4747 ' Benutzer/Computer wurde aus einer Sicherheitsbezogenen lokalen Gruppe (Verteiler) entfernt.
                einlesen_AD_EventID_text = "Benutzer aus Gruppe entfernt (Verteilerliste)"
            Case 4735 ' Sicherheitsbezogene lokale Gruppe geändert
                einlesen_AD_EventID_text = "Gruppe wurde geändert"
            Case 4764
                einlesen_AD_EventID_text = "Gruppentyp geändert"
            ' The outer range includes 5140, which the inner Select does not match, so 5140 also
            ' returns an empty string.
            Case 5136 To 5141 ' AD Domänencontroller
                Select Case xeventid
                    Case 5136
                        einlesen_AD_EventID_text = "Objekt geändert"
                    Case 5137
                        einlesen_AD_EventID_text = "Objekt erstellt"
                    Case 5138
                        einlesen_AD_EventID_text = "Objekt wiederhergestellt"
                    Case 5139
                        einlesen_AD_EventID_text = "Objekt verschoben"
                    Case 5141
                        einlesen_AD_EventID_text = "Objekt gelöscht"
                End Select
        End Select
    End Function
    ''' <summary>
    ''' Returns the token after the label "Anmeldetyp:" in a message, or an empty string if the
    ''' label or a following space is missing, or if any error occurs.
    ''' </summary>
    Public Function einlesen_eventlog_security_type(ByVal xmessage As String, ByVal xeventcode As Integer) As String

        Dim Message As String
        Message = xmessage
        Dim Suchstring As String
        Suchstring = "Anmeldetyp:"
        Dim Anmeldetyp As String
        Anmeldetyp = ""
        Dim Suchposition As Integer
        Suchposition = 0

        Try

            ' Every event code selects the same label here.
            Select Case xeventcode

                Case Else
                    Suchstring = "Anmeldetyp:"
            End Select


            Suchposition = InStr(Message, Suchstring)
            If Suchposition > 0 Then
                ' Mid keeps everything after the label. For "Anmeldetyp:3 Konto" this leaves "3
                ' Konto".
                Message = Mid(Message, Suchposition + Len(Suchstring))
                Suchposition = InStr(Message, " ")

                If Suchposition > 0 Then

                    ' Left keeps the text up to and including the first space ("3 "), and Trim
                    ' reduces it to "3".
                    Anmeldetyp = Trim(Left(Message, Suchposition))
                End If
            End If

            einlesen_eventlog_security_type = Anmeldetyp

        Catch ex As Exception
            einlesen_eventlog_security_type = ""
        End Try


    End Function
    ''' <summary>
    ''' Returns the token after an error label in a message. Unlike einlesen_eventlog_security_type,
    ''' when no space follows the label it returns the whole trimmed rest instead of an empty
    ''' string.
    ''' </summary>
    Public Function einlesen_eventlog_security_errorcode(ByVal xmessage As String, ByVal xeventcode As Integer) As String
        Dim Message As String
        Message = xmessage
        Dim Suchstring As String
        Suchstring = "Fehlercode:"
        Dim Fehlercode As String
        Fehlercode = ""
        Dim Suchposition As Integer
        Suchposition = 0

        Try

            Select Case xeventcode
                ' Event 4625 carries its code after "Status:". Every other event uses
                ' "Fehlercode:".
                Case 4625
                    Suchstring = "Status:"
                Case Else
                    Suchstring = "Fehlercode:"
            End Select


            Suchposition = InStr(Message, Suchstring)
            If Suchposition > 0 Then
                Message = Mid(Message, Suchposition + Len(Suchstring))
                Suchposition = InStr(Message, " ")

                If Suchposition > 0 Then

                    ' For "Status:0x1 weiter" the text after the label is "0x1 weiter", and the
                    ' result is "0x1".
                    Fehlercode = Trim(Left(Message, Suchposition))
                Else
                    ' When the code is the last token of the message, such as "Fehlercode:0x1", no
                    ' space follows, so the whole rest is returned trimmed.
                    Fehlercode = Trim(Message)
                End If
            End If

            einlesen_eventlog_security_errorcode = Fehlercode

        Catch ex As Exception
            einlesen_eventlog_security_errorcode = ""
        End Try

    End Function

End Module
