''' <summary>
''' Small helpers for the program folder, SQL literals for dates and numbers, INI lookups, an
''' append-only error log, file and folder checks, and conversion between Date and WMI datetime
''' text. The date-literal type code uses the same 1 = Access, 2 = SQL Server split as db_connect.
''' h_write_log_text builds its path on h_current_dir, so that function's trailing backslash
''' matters. Several routines use On Error Resume Next or an empty Catch, so failures show up as
''' empty or default results instead of exceptions.
''' </summary>
Module MiscHelpers
    Public Function h_current_dir() As String
        On Error Resume Next
        Dim p As String
        p = Application.ExecutablePath

        ' Keeps everything up to and including the last backslash, so "C:\app\prog.exe" gives
        ' "C:\app\"; a path without any backslash gives "".
        h_current_dir = Left(p, InStrRev(p, "\"))
    End Function

    Public Function h_wochentag(xdatum As String, xdarstellung As Byte) As String
        ' Weekday counts from Sunday = 1 by default, and CDate parses the text with the current
        ' culture. Only xdarstellung 1 sets a result; any other value returns Nothing.
        Select Case Weekday(CDate(xdatum))
            Case 1 'So
                Select Case xdarstellung
                    Case 1
                        h_wochentag = "So"
                End Select
            Case 2 'Mo
                Select Case xdarstellung
                    Case 1
                        h_wochentag = "Mo"
                End Select
            Case 3 'Di
                Select Case xdarstellung
                    Case 1
                        h_wochentag = "Di"
                End Select
            Case 4 'Mi
                Select Case xdarstellung
                    Case 1
                        h_wochentag = "Mi"
                End Select
            Case 5 'Do
                Select Case xdarstellung
                    Case 1
                        h_wochentag = "Do"
                End Select
            Case 6 'Fr
                Select Case xdarstellung
                    Case 1
                        h_wochentag = "Fr"
                End Select
            Case 7 'Sa
                Select Case xdarstellung
                    Case 1
                        h_wochentag = "Sa"
                End Select
        End Select
    End Function

    Public Function h_sql_datum(xdate As Date, xtyp As Byte, xnull_uhr As Boolean) As String
        ' Any xtyp other than 1 or 2 returns Nothing.
        Select Case xtyp
            Case 1 'Access
                Select Case xnull_uhr
                    Case False
                        ' Access takes month-first literals between # signs: day 5 of month 3 at
                        ' 14:07:09 becomes #03/05/yyyy 14:07:09#.
                        h_sql_datum = "#" & Format(xdate, "MM") & "/" & Format(xdate, "dd") & "/" & Format(xdate, "yyyy") & " " & Format(xdate, "HH") & ":" & Format(xdate, "mm") & ":" & Format(xdate, "ss") & "#"
                    Case Else
                        h_sql_datum = "#" & Format(xdate, "MM") & "/" & Format(xdate, "dd") & "/" & Format(xdate, "yyyy") & " 00:00:00#"
                End Select
            Case 2 'sql
                Select Case xnull_uhr
                    Case False
                        ' SQL Server gets a day-first literal in quotes, so the same moment
                        ' becomes '05-03-yyyy 14:07:09'.
                        h_sql_datum = "'" & Format(xdate, "dd") & "-" & Format(xdate, "MM") & "-" & Format(xdate, "yyyy") & " " & Format(xdate, "HH") & ":" & Format(xdate, "mm") & ":" & Format(xdate, "ss") & "'"
                    Case Else
                        h_sql_datum = "'" & Format(xdate, "dd") & "-" & Format(xdate, "MM") & "-" & Format(xdate, "yyyy") & " 00:00:00'"
                End Select
        End Select
    End Function

    Public Function h_sql_zahl(xzahl As Double, xkommastellen As Byte) As String
        Dim kst As String

        ' Only 0 to 3 decimal places have a pattern here.
        Select Case xkommastellen
            Case 0
                kst = "0"
            Case 1
                kst = "0.0"
            Case 2
                kst = "0.00"
            Case 3
                kst = "0.000"
        End Select

        ' With a comma as the culture's decimal separator, 1234.5 at 2 places formats as "1234,50"
        ' and ends as "1234.50" for SQL.
        h_sql_zahl = Replace(Replace(Format(xzahl, kst), ".", ""), ",", ".")
    End Function

    Public Function h_ini_einlesen(xdatei As String, xeintrag As String) As String
        'Aus der gewaehlten Konfigurationsdatei (INI-Datei) einen Wert extrahieren
        'auch in VB2008!!!
        'Konfigurationsdatei muss ANSI-kodiert sein!!

        'Datei: Konfigurationsdatei
        'Eintrag: Gewuenschter Konfigurationswert

        On Error Resume Next
        Dim x_file As Object
        Dim foImp As Object
        Dim x_line As String

        x_file = CreateObject("Scripting.FileSystemObject")
        If x_file.FileExists(xdatei) = False Then
            h_ini_einlesen = ""
            Exit Function
        End If

        ' Mode 1 opens for reading and format 0 reads ANSI text, matching the required file
        ' encoding.
        foImp = x_file.OpenTextFile(xdatei, 1, 0)

        Do While foImp.AtEndOfStream = False
            x_line = foImp.ReadLine
            ' The first line that starts with the key wins; this is a plain prefix test that
            ' ignores INI sections.
            If Left(x_line, Len(xeintrag)) = xeintrag Then
                x_line = Mid(x_line, Len(xeintrag) + 1) ' Gleichheitszeichen finden
                x_line = Trim(x_line)
                ' With key "Server", the line "Server = db01" leaves " = db01", then "= db01", and
                ' finally "db01"; a line without "=" returns its remainder as it stands.
                If Left(x_line, 1) = "=" Then
                    x_line = Mid(x_line, 2)
                End If
                x_line = Trim(x_line)
                h_ini_einlesen = x_line
                foImp.Close()
                Exit Function ' Beenden, weil Eintrag gefunden
            End If
        Loop
        foImp.Close()
        h_ini_einlesen = "" '//falls nicht gefunden
    End Function

    ''' <summary>
    ''' Any failure while opening or writing is swallowed, so logging cannot raise an error to the
    ''' caller.
    ''' </summary>
    Public Sub h_write_log_text(xmessage As String)
        'Ereignisse in Logdatei schreiben
        Try
            ' Relies on the trailing backslash from h_current_dir to place error.log beside the
            ' executable.
            Dim filename As String = h_current_dir() & "error.log"

            ' Ensures a space between timestamp and message, giving lines shaped "yyyyMMdd
            ' HH:mm:ss message".
            If Not Left(xmessage, 1) = " " Then
                xmessage = " " & xmessage
            End If

            ' Append creates the file when it is missing, and FileShare.Write lets other writers
            ' hold it open at the same time.
            Dim fs As New System.IO.FileStream(filename, IO.FileMode.Append, IO.FileAccess.Write, IO.FileShare.Write)
            Dim temp As New IO.StreamWriter(fs, System.Text.Encoding.Default)

            temp.WriteLine(Format(Now, "yyyyMMdd HH:mm:ss") & xmessage)

            temp.Close()
            fs.Close()
        Catch ex As Exception

        End Try
    End Sub

    Public Function h_existiert_datei(xdatei As String) As Boolean
        'Eine Datei auf existens testen - auch in VB2008
        '1 parameter => Pfad und Name der Datei

        On Error Resume Next
        Dim fso As Object

        ' Late-bound Scripting.FileSystemObject; the result is True only when it reports the file
        ' as present.
        fso = CreateObject("Scripting.FileSystemObject")
        If fso.FileExists(xdatei) Then
            h_existiert_datei = True
        Else
            h_existiert_datei = False
        End If
    End Function

    Public Function h_existiert_ordner(xordner As String) As Boolean
        'Einen Ordner auf existens testen - auch in VB2008
        '1 parameter => Pfad zum Ordner

        On Error Resume Next
        Dim fso As Object

        fso = CreateObject("Scripting.FileSystemObject")
        If fso.FolderExists(xordner) Then
            h_existiert_ordner = True
        Else
            h_existiert_ordner = False
        End If
    End Function

    Public Function date_to_wmidate(xdate As Date, xnull_uhr As Boolean) As String
        'Normales Windows Datum zu WMI-Abfrage String
        'Das Datum wird mit Uhrzeit zurueckgegeben, wenn
        'zusaetzlich das Flag null_uhr = true, so wird parallel die Uhrzeit genullt

        Dim buf As String
        ' Builds the WMI datetime layout yyyyMMddHHmmss.ffffff with a signed minute offset; the
        ' microseconds are always zero.
        buf = DatePart(DateInterval.Year, xdate)
        buf = buf & Format(DatePart(DateInterval.Month, xdate), "00")
        buf = buf & Format(DatePart(DateInterval.Day, xdate), "00")

        ' With xnull_uhr the time becomes 000000, midnight of the same day, while the offset below
        ' is still taken for the full xdate.
        If xnull_uhr = True Then
            buf = buf & "000000"
        Else
            buf = buf & Format(DatePart(DateInterval.Hour, xdate), "00")
            buf = buf & Format(DatePart(DateInterval.Minute, xdate), "00")
            buf = buf & Format(DatePart(DateInterval.Second, xdate), "00")
        End If
        buf = buf & ".000000"
        ' The offset is the local time zone's minutes from UTC at that date, so in German summer
        ' time the result has the shape yyyyMMddHHmmss.000000+120.
        buf = buf & Format(TimeZoneInfo.Local.GetUtcOffset(xdate).TotalMinutes, "+000;-000")

        date_to_wmidate = buf
    End Function

    ''' <summary>
    ''' Reads only the first 14 characters, so the fraction and UTC offset are dropped and the clock
    ''' time is kept as written; the "yyyy/MM/dd HH:mm:ss" text is converted to Date under the
    ''' current culture.
    ''' </summary>
    Public Function wmidate_to_date(xwmidate As String) As Date
        'WMI-Abfrage String zu Normales Windows Datum
        wmidate_to_date = Mid(xwmidate, 1, 4) & "/" & Mid(xwmidate, 5, 2) & "/" & Mid(xwmidate, 7, 2) & " " & Mid(xwmidate, 9, 2) & ":" & Mid(xwmidate, 11, 2) & ":" & Mid(xwmidate, 13, 2)
    End Function


End Module
