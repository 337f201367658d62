' Holds the program's shared state and its startup chain as module-level fields: data tables for
' servers, drives, settings, suppression rules and collected events, the database connection
' details, and one instance of each window. main calls start_01, which looks for the .mdb and
' optional .ini files beside the program. start_01 then calls start_03, which reads the settings
' and loads the server, drive and suppression tables. start_04 lays out the in-memory event
' tables, and start_10 opens the main window. A failing step shows its error in the status line
' and still calls start_10. The suppress_* functions turn active suppression rows into a DataTable
' filter expression that leaves out matching events.
Partial Module allgemein
    Public dt_server As DataTable
    Public dt_server_laufwerke As New DataTable
    Public dt_einstellungen As DataTable
    ''' <summary>
    ''' Suppression rules, filled by dt_eventlog_suppress_create in start_03. suppress_filter and
    ''' its helpers read the columns sourcename, eventcode, message, active, suppress_server,
    ''' suppress_time and id from it.
    ''' </summary>
    Public dt_eventlog_suppress As DataTable
    Public dt_eventlog As New DataTable
    Public dt_SID_replace As New DataTable
    Public dt_GUID_replace As New DataTable
    Public dt_eventlog_AD As New DataTable
    Public dt_LoggedOnUser As New DataTable
    ''' <summary>
    ''' Semicolon-separated event IDs. start_01 makes sure the text ends with ";" so that every ID,
    ''' including the last, is followed by a separator.
    ''' </summary>
    Public vAudit_AD_EventsIDs As String = "4728;4732;4746;4729;4733;4747;4725;4722;4764;4735;4726;4738;4720;4723;4724;5136;5137;5138;5139;5141"
    ''' <summary>
    ''' One connection object shared by the whole module. v_db_server, v_db_name and v_db_typ
    ''' describe which database it points to.
    ''' </summary>
    Public v_db As New System.Data.OleDb.OleDbConnection
    Public v_db_server As String
    Public v_db_name As String
    Public v_db_typ As Integer
    Public v_db_user As String = ""
    Public v_db_pwd As String = ""
    Public vlog_eventlog As Boolean
    Public vlog_file As Boolean
    Public vlog_table As Boolean
    Public vlog_file_name As String
    Public vini_datei As String = ""
    ''' <summary>
    ''' Set only in start_01, when the .ini file has debug=1. start_10 reads it to decide whether to
    ''' show the debug button.
    ''' </summary>
    Public vdebug_modus As String = False

    Public f_einstellungen As New einstellungen
    Public f_einstellungen_server As New Einstellungen_server
    Public f_einstellungen_server_laufwerke As New Einstellungen_server_laufwerke
    Public f_einstellungen_eventlog_suppress As New Einstellungen_eventlog_suppress
    Public f_Einstellungen_server_laufwerke_list As New Einstellungen_server_laufwerke_list
    Public f_debug_message As New Debug_message

    Public vversion As String
    Public vstart_time_akt As Integer = 0
    Public vProgramm_abbruch_tick As Integer = 0
    Public voffset_schatten As Integer

    Public vcaption As String
    ''' <summary>
    ''' Set by start_03 whenever the settings table or any of the three rule tables cannot be
    ''' loaded. The window still opens in that case.
    ''' </summary>
    Public v_db_zugriff_fehler As Boolean = False

    ''' <summary>
    ''' The single main window. Every startup path ends by passing it to Application.Run in
    ''' start_10.
    ''' </summary>
    Public MainForm As New Form1

    <STAThread>
    Public Sub main()

        start_01()
    End Sub
    ''' <summary>
    ''' Runs first at startup and sets the version label. It has two early exits: if the .mdb is
    ''' missing or the connection fails, it reports the error and opens the window without any
    ''' database. Otherwise it reads the optional debug flag and continues with start_03.
    ''' </summary>
    Public Sub start_01()
        vversion = "0.36"
        ' From here on, a runtime error moves on to the next statement instead of stopping.
        ' Err.Number is reset by hand at the points where the code wants to start from a clean
        ' error state.
        On Error Resume Next
        Dim cServerStatus As New Class_ServerStatus

        MainForm.Text = "ServerStatus"
        MainForm.Label_version.Text = vversion

        Application.EnableVisualStyles()
        Err.Number = 0
        v_db_name = ""
        v_db_typ = 1


        ' Adds the closing separator when the list does not already end with one. For example,
        ' "4720;4722" becomes "4720;4722;".
        If Right(vAudit_AD_EventsIDs, 1) <> ";" Then
            vAudit_AD_EventsIDs = vAudit_AD_EventsIDs & ";"
        End If

        Dim xprogramm_path As String = MiscHelpers.h_current_dir

        v_db_name = xprogramm_path & Class_h.programm_datei & ".mdb"

        If Not MiscHelpers.h_existiert_datei(v_db_name) Then
            MainForm.Cursor = Cursors.Default
            MainForm.Status_fehler.Text = "Die Datei '" & xprogramm_path & Class_h.programm_datei & ".mdb' wurde nicht gefunden."
            v_db_name = ""
            ' Each early exit follows the same steps: cServerStatus.start, then start_10 to open
            ' the window, then Exit Sub. Application.Run blocks until the window closes, so Exit
            ' Sub only runs after that.
            cServerStatus.start()
            Application.DoEvents()

            start_10()
            Exit Sub

        Else
            ' Connects using the database type set above (1) and empty user and password
            ' arguments. On failure, the reason comes from Class_h.error_description.
            If Not DatabaseHelpers.db_connect(v_db_typ, "", "") Then
                MainForm.Cursor = Cursors.Default
                MainForm.Status_fehler.Text = "Auf die Datenbank '" & v_db_name & "' kann nicht zugegriffen werden (" & Class_h.error_description & ")."

                Application.DoEvents()
                ' The name is cleared after the failure, so later code sees no database name even
                ' though the file exists.
                v_db_name = ""

                cServerStatus.start()
                start_10()
                Exit Sub
            End If

        End If

        vini_datei = xprogramm_path & Class_h.programm_datei & ".ini"

        If Not MiscHelpers.h_existiert_datei(vini_datei) Then
        Else
            ' Only the "debug" key is read. Any value other than exactly "1", including an empty
            ' result, leaves debug mode off.
            Dim xdebug_modus As String = MiscHelpers.h_ini_einlesen(vini_datei, "debug")

            If xdebug_modus = "1" Then
                vdebug_modus = True
                Err.Number = 0
            End If

        End If

        ' Reached only when the database file exists and the connection succeeded. The .ini file
        ' is optional at this point.
        start_03()

        Exit Sub


    End Sub
    ''' <summary>
    ''' Builds the suppression part of a filter expression. Each active rule adds " AND not ( ...
    ''' )", so the result is meant to be appended after an existing condition. With no rule rows it
    ''' returns a single space. When there are rows but none qualify, it returns an empty string.
    ''' </summary>
    Public Function suppress_filter() As String
        Dim cServerStatus As New Class_ServerStatus

        If dt_eventlog_suppress.Rows.Count = 0 Then
            Return " "
        End If

        Dim xrtn As String = ""

        Dim xdr As DataRow


        ' Example: two active rules, one for source "Disk" and one for event code 7, give " AND
        ' not ( Sourcename = 'Disk'  ) AND not ( Eventcode = '7'  )". Each rule's own conditions
        ' are joined by suppress_filter_sqlwhere.
        For i = 0 To dt_eventlog_suppress.Rows.Count - 1
            xdr = dt_eventlog_suppress.Rows(i)

            ' A rule whose source, event code and message are all empty is skipped. This also
            ' guarantees that suppress_filter_sqlwhere always has at least one " AND "-terminated
            ' condition to trim.
            If IsDBNull(xdr("sourcename")) And IsDBNull(xdr("eventcode")) And IsDBNull(xdr("message")) Then
            Else

                Try

                    ' Inactive rules add nothing. If an error occurs while reading or building one
                    ' rule, it is shown and logged, and the loop carries on with the next row.
                    If xdr("active") = True Then

                        xrtn = xrtn & " AND not ("
                        xrtn = xrtn & suppress_filter_sqlwhere(xdr)
                        xrtn = xrtn & " )"

                    End If

                Catch ex As Exception
                    cServerStatus.status_fehler_show(Err.Description, True)
                    MiscHelpers.h_write_log_text("suppress_filter(): " & Err.Description)
                End Try

            End If

        Next

        Return xrtn
    End Function
    ''' <summary>
    ''' Joins one rule's non-empty fields into a single condition. Each piece ends in " AND ". After
    ''' the optional time window is added, the last four characters ("AND ") are cut off, which
    ''' leaves a trailing space. Single quotes in values are doubled, so the value stays inside its
    ''' quoted literal.
    ''' </summary>
    Public Function suppress_filter_sqlwhere(dr As DataRow) As String
        Dim cServerStatus As New Class_ServerStatus

        Dim xrtn As String = ""

        Try


            If Not IsDBNull(dr("sourcename")) Then
                xrtn = xrtn & " Sourcename = '" & Replace(dr("sourcename"), "'", "''") & "' AND "
            End If

            If Not IsDBNull(dr("eventcode")) Then
                xrtn = xrtn & " Eventcode = '" & Replace(dr("eventcode"), "'", "''") & "' AND "
            End If

            If Not IsDBNull(dr("Message")) Then
                ' The message match is a "contains" test, and "*" in the rule works as a wildcard. A
                ' DataView LIKE takes "%" only at the start and the end, so each piece gets its own
                ' test. Example: "disk*full" becomes Message Like '%disk%' AND Message Like '%full%'.
                For Each xteil As String In Split(dr("Message"), "*")
                    xrtn = xrtn & " Message Like '%" & Replace(xteil, "'", "''") & "%' AND "
                Next
            End If

            ' Example: "SRV1;SRV2" gets a trailing ";" and splits into "SRV1", "SRV2" and "". The
            ' loop stops before the last, empty element, which gives "'SRV1','SRV2',". Cutting the
            ' final comma then gives computername in ('SRV1','SRV2').
            If Not IsDBNull(dr("suppress_server")) Then
                Dim xvalue As String = dr("suppress_server")

                If Right(xvalue, 1) <> ";" Then
                    xvalue = xvalue & ";"
                End If

                Dim xin_teil As String = ""

                Dim xServer() As String = Split(xvalue, ";")

                For i = 0 To UBound(xServer) - 1

                    xin_teil = xin_teil & "'" & Replace(xServer(i), "'", "''") & "',"

                Next

                xin_teil = Left(xin_teil, Len(xin_teil) - 1)

                xrtn = xrtn & " computername in (" & xin_teil & ") AND "

            End If

            ' Returns either an empty string or a complete condition ending in " AND ", so it fits
            ' the same trimming step as the other pieces. An invalid time only drops the time
            ' limit; the rest of the rule still applies.
            xrtn = xrtn & suppress_filter_suppress_time_sqlwhere(dr)

            xrtn = Left(xrtn, Len(xrtn) - 4)

            Return xrtn
        Catch ex As Exception
            cServerStatus.status_fehler_show(Err.Description, True)
            MiscHelpers.h_write_log_text("suppress_filter_sqlwhere(): " & Err.Description)
        End Try

    End Function
    ''' <summary>
    ''' Turns a rule's suppress_time text into a time window that matches events written inside
    ''' those hours today or yesterday. An invalid time text is logged with the rule's id and gives
    ''' an empty string, as do runtime errors.
    ''' </summary>
    Public Function suppress_filter_suppress_time_sqlwhere(dr As DataRow) As String
        Dim cServerStatus As New Class_ServerStatus

        Dim xrtn As String = ""
        Dim xid As Long = 0

        Try

            ' The id is read first, so that both the validation log line and the error log line
            ' can name the rule.
            xid = dr("id")

            If Not IsDBNull(dr("suppress_time")) Then
                Dim xvalue As String = dr("suppress_time")
                Dim xvon As String = ""
                Dim xbis As String = ""
                Dim xerror_message As String = ""

                If Not suppress_time_check(xvalue, xvon, xbis, xerror_message) Then
                    MiscHelpers.h_write_log_text("suppress_time_check(" & "ID=" & xid & "): " & xerror_message)
                    Return ""
                End If

                Dim xheute As Date = Today
                ' Yesterday is taken from Now, while today is taken from Today. Only the date part
                ' goes into the text below, so the time of day of Now does not matter.
                Dim xgestern As Date = DateAdd(DateInterval.Day, -1, Now)

                ' The date text is built as MM/dd/yyyy with fixed separators and goes into #...#,
                ' the filter's date literal, so it does not depend on the regional date format.
                Dim xheute_text As String = Format(xheute, "MM") & "/" & Format(xheute, "dd") & "/" & Year(xheute)
                Dim xgestern_text As String = Format(xgestern, "MM") & "/" & Format(xgestern, "dd") & "/" & Year(xgestern)


                ' Example: the window 22:00-23:30 gives two ranges, one on today's date and one on
                ' yesterday's. Both bounds are exclusive, so an event written exactly at 22:00:00
                ' does not match. suppress_time_check rejects an end before the start, so a window
                ' never crosses midnight.
                xrtn = xrtn & " ((timewritten > #" & xheute_text & " " & xvon & "# AND timewritten < #" & xheute_text & " " & xbis & "#) OR "
                xrtn = xrtn & "(timewritten > #" & xgestern_text & " " & xvon & "# AND timewritten < #" & xgestern_text & " " & xbis & "#)) AND "

            End If

        Catch ex As Exception
            cServerStatus.status_fehler_show(Err.Description, True)
            MiscHelpers.h_write_log_text("suppress_filter_suppress_time_sqlwhere(" & "ID=" & xid & "): " & Err.Description)
            xrtn = ""
        End Try

        Return xrtn
    End Function
    ''' <summary>
    ''' Checks text in the form "HH:MM[:SS]-HH:MM[:SS]". On success it returns the start and end as
    ''' "H:M:00" in xvon and xbis. Seconds are accepted but dropped, so "07:55:00-16:02:34" gives
    ''' "07:55:00" and "16:02:00". On failure it returns False and puts a German message in
    ''' xerror_message.
    ''' </summary>
    Public Function suppress_time_check(xtext As String, ByRef xvon As String, ByRef xbis As String, ByRef xerror_message As String) As Boolean

        Dim xrtn As Boolean = False

        '07:55:00-16:02:34

        If InStr(xtext, "-") = 0 Then
            xerror_message = "Ungültiger Zeitraum (enthält keinen Bindestrich)"
            Return False
        End If

        ' A "-" is appended first, so a valid range splits into exactly three parts. For
        ' "08:00-17:00-" the last part is empty, and UBound is 2. Any other count is rejected
        ' below.
        If Right(xtext, 1) <> "-" Then
            xtext = xtext & "-"
        End If

        Dim xZeit() As String = Split(xtext, "-")
        If UBound(xZeit) <> 2 Then
            xerror_message = "Ungültiger Zeitraum (enthält mehr als einen Bindestrich)"
            Return False
        End If

        xvon = Trim(xZeit(0))
        xbis = Trim(xZeit(1))

        If InStr(xvon, ":") = 0 Then
            xerror_message = "Ungültiger Zeitraum ('von' enthält keinen Doppelpunkt)"
            Return False
        End If

        If InStr(xbis, ":") = 0 Then
            xerror_message = "Ungültiger Zeitraum ('bis' enthält keinen Doppelpunkt)"
            Return False
        End If

        ' The digits left after removing colons must be numeric. The separate checks on each part
        ' below then catch parts that are empty or not numbers.
        If Not IsNumeric(Replace(xvon, ":", "")) Then
            xerror_message = "Ungültiger Zeitraum ('von' enthält ungültige Zeichen)"
            Return False
        End If

        If Not IsNumeric(Replace(xbis, ":", "")) Then
            xerror_message = "Ungültiger Zeitraum ('bis' enthält ungültige Zeichen)"
            Return False
        End If

        Dim xvon_teil() As String = Split(xvon, ":")

        If Not IsNumeric(xvon_teil(0)) Then
            xerror_message = "Ungültiger Zeitraum ('von' enthält ungültige Zeichen)"
            Return False
        End If

        ' The string part is compared with a number, so it is converted to a number for the range
        ' check. Hours 0–23 and minutes 0–59 pass; negative values are not checked here.
        If xvon_teil(0) > 23 Then
            xerror_message = "Ungültiger Zeitraum (Stunde (von) nicht zw. 0-24)"
            Return False
        End If

        If Not IsNumeric(xvon_teil(1)) Then
            xerror_message = "Ungültiger Zeitraum ('von' enthält ungültige Zeichen)"
            Return False
        End If

        If xvon_teil(1) > 59 Then
            xerror_message = "Ungültiger Zeitraum (Minute (von) nicht zw. 0-59)"
            Return False
        End If

        ' Rebuilt from hour and minute only. A value like "7:5" stays unpadded and becomes
        ' "7:5:00".
        xvon = xvon_teil(0) & ":" & xvon_teil(1) & ":00"


        Dim xbis_teil() As String = Split(xbis, ":")

        If Not IsNumeric(xbis_teil(0)) Then
            xerror_message = "Ungültiger Zeitraum ('bis' enthält ungültige Zeichen)"
            Return False
        End If

        If xbis_teil(0) > 23 Then
            xerror_message = "Ungültiger Zeitraum (Stunde (bis) nicht zw. 0-24)"
            Return False
        End If

        If Not IsNumeric(xbis_teil(1)) Then
            xerror_message = "Ungültiger Zeitraum ('bis' enthält ungültige Zeichen)"
            Return False
        End If

        If xbis_teil(1) > 59 Then
            xerror_message = "Ungültiger Zeitraum (Minute (bis) nicht zw. 0-59)"
            Return False
        End If

        xbis = xbis_teil(0) & ":" & xbis_teil(1) & ":00"

        ' Compares hours first, then minutes when the hours are equal. An end equal to the start,
        ' such as 08:00-08:00, is accepted.
        If CDbl(xbis_teil(0)) < CDbl(xvon_teil(0)) Then
            xerror_message = "Ungültiger Zeitraum (bis-Zeitpunkt vor von-Zeitpunkt)"
            Return False
        End If

        If CDbl(xbis_teil(0)) = CDbl(xvon_teil(0)) AndAlso CDbl(xbis_teil(1)) < CDbl(xvon_teil(1)) Then
            xerror_message = "Ungültiger Zeitraum (bis-Zeitpunkt vor von-Zeitpunkt)"
            Return False
        End If


        Return True

    End Function
    ''' <summary>
    ''' Reads the settings, hands the stored version to Update.update_tables, and then loads the
    ''' server, drive and suppression tables in that order. If any step fails, it flags
    ''' v_db_zugriff_fehler, opens the window and stops. start_04 only runs when everything loaded.
    ''' </summary>
    Public Sub start_03()
        Dim cServerStatus As New Class_ServerStatus

        Try
            dt_einstellungen = class_h_db.db_to_dt("select * from einstellungen", False, "")

            ' Expects at least one row in "einstellungen": without it (or without the table) this
            ' throws, and the window shows the error. update_tables may change the tables, so the
            ' settings are read a second time below to see the migrated state.
            Update.update_tables(dt_einstellungen.Rows(0)("version"))
        Catch ex As Exception
            v_db_zugriff_fehler = True
            MainForm.Status_fehler.Text = "Auf die Tabelle 'einstellungen' kann nicht zugegriffen werden (" & Err.Description & ")."
            Application.DoEvents()
            v_db_name = ""
            cServerStatus.start()
            start_10()
            Exit Sub
        End Try


        Try
            dt_einstellungen = class_h_db.db_to_dt("select * from einstellungen", False, "")

        Catch ex As Exception
            v_db_zugriff_fehler = True
            MainForm.Status_fehler.Text = "Auf die Tabelle 'einstellungen' kann nicht zugegriffen werden (" & Err.Description & ")."
            Application.DoEvents()
            v_db_name = ""
            cServerStatus.start()

            start_10()
            Exit Sub
        End Try

        ' Each of the three loaders reports only True or False. The error text for these cases is
        ' expected to be set by the loader, since only the access flag is set here.
        If Not cServerStatus.dt_server_create() Then
            v_db_zugriff_fehler = True
            Application.DoEvents()
            cServerStatus.start()
            start_10()
            Exit Sub
        End If

        If Not cServerStatus.dt_server_laufwerke_create() Then
            v_db_zugriff_fehler = True
            Application.DoEvents()
            cServerStatus.start()

            start_10()
            Exit Sub
        End If

        If Not cServerStatus.dt_eventlog_suppress_create() Then
            v_db_zugriff_fehler = True
            Application.DoEvents()
            cServerStatus.start()

            start_10()
            Exit Sub
        End If

        start_04()

    End Sub
    ''' <summary>
    ''' Defines the columns of the three in-memory tables: event log, AD events and logged-on users.
    ''' It then loads the SID and GUID replacement tables and opens the window. It must run only
    ''' once, because adding the same column name to a table twice throws.
    ''' </summary>
    Public Sub start_04()

        dt_eventlog.TableName = "Eventlog"

        Dim xColumn_Record As New DataColumn

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "recordnumber"
        xColumn_Record.DataType = System.Type.GetType("System.Int32")
        dt_eventlog.Columns.Add(xColumn_Record)


        Dim xColumn_Category As DataColumn = New DataColumn("category")
        xColumn_Category.DataType = System.Type.GetType("System.String")
        dt_eventlog.Columns.Add(xColumn_Category)


        Dim xColumn_Message As New DataColumn("message", System.Type.GetType("System.String"))
        dt_eventlog.Columns.Add(xColumn_Message)

        ' The filters built by suppress_filter refer to columns defined here: sourcename,
        ' eventcode, message, computername and Timewritten. Renaming any of them breaks those
        ' expressions.
        Dim xColumn_Timewritten As New DataColumn("Timewritten", System.Type.GetType("System.DateTime"))
        dt_eventlog.Columns.Add(xColumn_Timewritten)

        Dim xColumn_CompName As New DataColumn("computername", System.Type.GetType("System.String"))
        dt_eventlog.Columns.Add(xColumn_CompName)

        Dim xColumn_sourcename As New DataColumn("sourcename", System.Type.GetType("System.String"))
        dt_eventlog.Columns.Add(xColumn_sourcename)

        Dim xColumn_eventcode As New DataColumn("eventcode", System.Type.GetType("System.Int32"))
        dt_eventlog.Columns.Add(xColumn_eventcode)

        Dim xColumn_Type_Text As New DataColumn("type", System.Type.GetType("System.String"))
        dt_eventlog.Columns.Add(xColumn_Type_Text)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "EventType"
        xColumn_Record.DataType = System.Type.GetType("System.Int32")
        dt_eventlog.Columns.Add(xColumn_Record)


        Dim xColumn_user As New DataColumn("user", System.Type.GetType("System.String"))
        dt_eventlog.Columns.Add(xColumn_user)


        Dim xColumn_logfile As New DataColumn("Logfile", System.Type.GetType("System.String"))
        dt_eventlog.Columns.Add(xColumn_logfile)

        ' A Boolean column with no default. Rows hold DBNull here until a value is set.
        Dim xColumn_Suppressed As New DataColumn("Suppressed", System.Type.GetType("System.Boolean"))
        dt_eventlog.Columns.Add(xColumn_Suppressed)


        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "sec_Computername"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "sec_Username"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "sec_Domainname"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "sec_Errorcode"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog.Columns.Add(xColumn_Record)


        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "sec_Type"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog.Columns.Add(xColumn_Record)

        '------------------------------------------------------------------------------------------------------------

        dt_eventlog_AD.TableName = "AD"

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "recordnumber"
        xColumn_Record.DataType = System.Type.GetType("System.Int32")
        dt_eventlog_AD.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "category"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog_AD.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "user"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog_AD.Columns.Add(xColumn_Record)


        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "computername"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog_AD.Columns.Add(xColumn_Record)


        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "sourcename"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog_AD.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "EventType"
        xColumn_Record.DataType = System.Type.GetType("System.Int32")
        dt_eventlog_AD.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "type"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog_AD.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "eventcode"
        xColumn_Record.DataType = System.Type.GetType("System.Int32")
        dt_eventlog_AD.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "eventcode_Text"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog_AD.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "Logfile"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog_AD.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "Suppressed"
        xColumn_Record.DataType = System.Type.GetType("System.Boolean")
        dt_eventlog_AD.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "Message"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog_AD.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "AD_Message"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog_AD.Columns.Add(xColumn_Record)


        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "Timewritten"
        xColumn_Record.DataType = System.Type.GetType("System.DateTime")
        dt_eventlog_AD.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "AD_Computername"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog_AD.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "AD_Username"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog_AD.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "AD_Subject_Username"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog_AD.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "AD_Groupname"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog_AD.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "AD_Domainname"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog_AD.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "AD_Errorcode"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_eventlog_AD.Columns.Add(xColumn_Record)

        ' One row per user session found. ID numbers the rows automatically as they are added.
        dt_LoggedOnUser.TableName = "LoggedOnUser"

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "ID"
        xColumn_Record.DataType = System.Type.GetType("System.Int32")
        xColumn_Record.AutoIncrement = True
        dt_LoggedOnUser.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "Computer"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_LoggedOnUser.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "Username"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_LoggedOnUser.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "LogonType"
        xColumn_Record.DataType = System.Type.GetType("System.String")
        dt_LoggedOnUser.Columns.Add(xColumn_Record)

        xColumn_Record = New DataColumn
        xColumn_Record.ColumnName = "Zeitpunkt"
        xColumn_Record.DataType = System.Type.GetType("System.DateTime")
        dt_LoggedOnUser.Columns.Add(xColumn_Record)

        ' These two loads have no error handling. A missing table here throws out of start_04, and
        ' in that case start_10 is not reached through this path.
        dt_SID_replace = class_h_db.db_to_dt("select * from SID_replace", False, "")
        dt_GUID_replace = class_h_db.db_to_dt("select * from GUID_replace", False, "")

        start_10()

    End Sub
    ''' <summary>
    ''' The last step of every startup path. Application.Run starts the message loop and does not
    ''' return until the main window is closed.
    ''' </summary>
    Public Sub start_10()

        If vdebug_modus Then
            MainForm.debug_btn.Visible = True
        End If

        Application.Run(MainForm)
    End Sub

    ''' <summary>
    ''' Sends a plain mail to a fixed recipient through the mail application's COM object, which is
    ''' created by ProgID and used late-bound. It has no error handling, so if the object cannot be
    ''' created or sending fails, the exception goes to the caller.
    ''' </summary>
    Public Sub send_mail_outlook(xsubject As String, xbody As String)
        Dim xMailEmpfaenger As String = "monitoring@mail.example"
        Dim xOutlook As Object = CreateObject("outlook.application").createitem(0)

        xOutlook.bodyformat = 2
        xOutlook.recipients.add(xMailEmpfaenger)
        xOutlook.subject = xsubject
        xOutlook.body = xbody

        ' The item is sent right away. Setting the variable to Nothing afterwards only drops this
        ' reference to the COM object.
        xOutlook.send()
        xOutlook = Nothing

    End Sub
End Module
