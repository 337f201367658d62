''' <summary>
''' A dialog that edits one row of the eventlog_suppress table, with the row key held in the ID text
''' box. Delete removes that row, and save checks the eventcode, Sourcename and suppress_time
''' fields. Save then inserts a bare row with the next ID when ID is empty, loads the row into a
''' DataTable, copies form values in with dt_save and writes it back with dt_to_db. Both paths clear
''' the shared error_description before each database call and read it afterwards, report through
''' status_show, refresh the settings grid and close the form. The timer fades the status text, and
''' key filtering and two painted separator lines complete the form.
''' </summary>
Public Class Einstellungen_eventlog_suppress
    Private Sub delete_btn_Click(sender As Object, e As EventArgs) Handles delete_btn.Click
        Dim cEinstellungen As New Class_einstellungen
        ' DefaultButton2 makes No the default, so pressing Enter by accident does not delete.
        If MsgBox("Soll der Eintrag gelöscht werden?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "Eintrag löschen") = vbNo Then Exit Sub
        Dim tblname = "eventlog_suppress"
        Try

            Dim rec_id As Long
            rec_id = 0
            ' An empty ID leaves rec_id at 0, so the delete targets id 0; non-numeric text makes
            ' CInt throw, which lands in the Catch below.
            If Len(ID.Text) > 0 Then rec_id = CInt(ID.Text)

            ' Cleared so that any text found after db_execute can only come from this delete.
            error_description = ""
            'Löschen
            db_execute("delete * from " & tblname & " where id = " & rec_id, False)
            If error_description <> "" Then
                cEinstellungen.status_show(Me, error_description, True)
                Exit Sub
            Else
                cEinstellungen.status_show(Me, "Eintrag wurde gelöscht.", False)
                Call cEinstellungen.status_ausblenden(Me, 1)
                ' Save passes the saved ID here, while delete has no row left and passes 0.
                cEinstellungen.eventlog_supress_datagridview_view(0)
                Me.Close()
            End If
        Catch ex As Exception
            cEinstellungen.status_show(Me, Err.Description, True)
        End Try
    End Sub
    ''' <summary>
    ''' Every failed check shows its message, puts focus on the offending field where there is one,
    ''' and stops before anything is written.
    ''' </summary>
    Private Sub save_btn_Click(sender As Object, e As EventArgs) Handles save_btn.Click

        Dim cEinstellungen As New Class_einstellungen
        Dim feldname As String
        Dim feldinhalt As String
        Dim description As String
        Dim ctl As Control
        cEinstellungen.status_show(Me, "", False)

        Try

            feldname = "eventcode"
            ctl = control_get_by_name(Me, feldname)

            If IsNothing(ctl) Then
                description = "Das Feld '" & feldname & "' wurde nicht gefunden."
                cEinstellungen.status_show(Me, description, True)
                Exit Sub
            Else
                ' The event code is read here only to decide whether an empty source is allowed.
                Dim eventcode As String = textbox_nz(ctl, "")

                feldname = "Sourcename"
                ctl = control_get_by_name(Me, feldname)

                If IsNothing(ctl) Then
                    description = "Das Feld '" & feldname & "' wurde nicht gefunden."
                    cEinstellungen.status_show(Me, description, True)
                    Exit Sub
                Else
                    feldinhalt = textbox_nz(ctl, "")
                End If


                If feldinhalt = "" Then
                    ' The source may stay empty only when the event ID appears in
                    ' vAudit_AD_EventsIDs. The ";" on both sides match whole IDs only, so "47"
                    ' does not count for "4720".
                    If Not (eventcode <> "" And InStr(";" & vAudit_AD_EventsIDs, ";" & eventcode & ";") > 0) Then
                        description = "Es wurde keine Source eingegeben."
                        cEinstellungen.status_show(Me, description, True)
                        ' Focus goes to the Sourcename box, which ctl still points to.
                        ctl.Focus()
                        Exit Sub
                    End If
                End If
            End If

            feldname = "eventcode"
            ctl = control_get_by_name(Me, feldname)

            If IsNothing(ctl) Then
                description = "Das Feld '" & feldname & "' wurde nicht gefunden."
                cEinstellungen.status_show(Me, description, True)
                Exit Sub
            Else
                feldinhalt = textbox_nz(ctl, "")
            End If

            ' An empty event code passes; any other text must be numeric, for example "4720"
            ' passes and "47c" fails.
            If feldinhalt <> "" Then
                If Not IsNumeric(feldinhalt) Then
                    description = "EventID ist nicht numerisch."
                    cEinstellungen.status_show(Me, description, True)
                    ctl.Focus()
                    Exit Sub
                End If
            End If


            Dim von As String = ""
            Dim bis As String = ""
            description = ""
            feldname = "suppress_time"
            ctl = control_get_by_name(Me, feldname)

            If IsNothing(ctl) Then
                description = "Das Feld '" & feldname & "' wurde nicht gefunden."
                cEinstellungen.status_show(Me, description, True)
                Exit Sub
            Else
                feldinhalt = textbox_nz(ctl, "")
            End If

            ' A blank or whitespace-only time skips the check entirely; on failure the message
            ' comes from the description filled in by suppress_time_check.
            If Trim(feldinhalt) <> "" Then
                If Not suppress_time_check(feldinhalt, von, bis, description) Then
                    cEinstellungen.status_show(Me, description, True)
                    ctl.Focus()
                    Exit Sub
                End If
            End If

            Dim rec_id As Long
            rec_id = 0
            If Len(ID.Text) > 0 Then rec_id = CInt(ID.Text)

            Dim tblname = "eventlog_suppress"
            Dim dt As New DataTable

            error_description = ""
            'Neuen Datensatz anlegen, wenn ID = 0
            ' The new ID goes into the form, so a save that fails below is retried on this row.
            If rec_id = 0 Then
                ' Only the ID column is written here; the remaining fields are filled by the
                ' update further down.
                rec_id = get_next_id(tblname)
                Dim sqlins = "INSERT INTO " & tblname & " (ID) VALUES (" & rec_id & ")"
                error_description = ""
                db_execute(sqlins, False)
                If error_description <> "" Then
                    cEinstellungen.status_show(Me, error_description, True)
                    Exit Sub
                End If
                ID.Text = rec_id
            End If


            'Eintrag aus der Datenbank holen.
            dt = db_to_dt("select * from " & tblname & " where id =" & rec_id, False, "")

            ' error_description was cleared before the insert and the load, so any text here comes
            ' from loading the row.
            If error_description <> "" Then
                description = "Beim Laden des Eintrags ist ein Fehler aufgetreten (" & error_description & ")."
                cEinstellungen.status_show(Me, description, True)
                Exit Sub
            End If

            'In dt die einzugebenden Felder übernehmen
            Dim felder = "Typ;WindowsAuthentication;Port"
            Dim errortext = ""
            ' On failure the message comes from errortext rather than error_description.
            If Not dt_save(Me, dt, -1, felder, False, "Speichern", errortext) Then
                cEinstellungen.status_show(Me, errortext, True)
                Exit Sub
            End If

            'DataTable in die Datenbank speichern. 
            'Hier muss darauf geachtet werden, dass der Primärekey für die Bedingung ausgelassen wird.
            If Not dt_to_db(dt, tblname, "ID") Then
                cEinstellungen.status_show(Me, error_description, True)
                Exit Sub
            End If

            cEinstellungen.status_show(Me, "Eintrag wurde gespeichert.", False)
            Call cEinstellungen.status_ausblenden(Me, 1)

            ' Passing rec_id lets the grid refresh with the saved row.
            cEinstellungen.eventlog_supress_datagridview_view(rec_id)

            Me.Close()
        Catch ex As Exception
            description = Err.Description
            cEinstellungen.status_show(Me, description, True)
        End Try
    End Sub

    Private Sub Timer_status_ausblenden_Tick(sender As Object, e As EventArgs) Handles Timer_status_ausblenden.Tick
        Try
            ' Only the first tick runs at the interval the timer was started with; after that,
            ' ticks come every 15 ms.
            Timer_status_ausblenden.Interval = 15

            Dim R As Integer = status.ForeColor.R
            Dim G As Integer = status.ForeColor.G
            Dim B As Integer = status.ForeColor.B


            ' Each tick moves every colour channel 5 steps toward white. Starting from black, all
            ' three reach 255 after 51 ticks, roughly 0.77 s at 15 ms.
            B += 5
            R += 5
            G += 5
            If B >= 255 And G >= 255 And R >= 255 Then
                Timer_status_ausblenden.Enabled = False
                status.Text = ""
                'Status wieder sichtbar machen (wird bei showdialog benötigt)
                Application.DoEvents()
                Exit Sub
            Else
                ' Clamping matters only when channels start unequal. For example, red at 252
                ' becomes 257 while blue is still 200, so red is held at 255.
                If B > 255 Then B = 255
                If R > 255 Then R = 255
                If G > 255 Then G = 255
                status.ForeColor = Color.FromArgb(0, R, G, B)
            End If
            ' DoEvents lets the label repaint while the form runs modally.
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub eventcode_KeyPress(sender As Object, e As KeyPressEventArgs) Handles eventcode.KeyPress
        Dim key As Char = e.KeyChar

        ' Digits, "c", Backspace and Tab pass; every other key is swallowed. Pasted text bypasses
        ' this filter, which is why save still checks that the code is numeric.
        If (key <> "1"c AndAlso key <> "2"c AndAlso key <> "3"c AndAlso key <> "4"c AndAlso key <> "5"c AndAlso key <> "6"c AndAlso key <> "7"c AndAlso key <> "8"c AndAlso key <> "9"c AndAlso key <> "0"c AndAlso key <> "c"c AndAlso key <> Convert.ToChar(Keys.Back) AndAlso key <> Convert.ToChar(Keys.Tab)) Then
            e.Handled = True
        End If
    End Sub

    Private Sub Einstellungen_eventlog_suppress_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Dim myPen As New Pen(Drawing.Color.DarkGray, 1)
        Dim formGraphics As Graphics = e.Graphics()

        ' Separator lines at y 275 and y 35, 900 pixels wide, redrawn on each repaint; the pen is
        ' disposed straight after drawing.
        formGraphics.DrawLine(myPen, 0, 275, 900, 275)
        formGraphics.DrawLine(myPen, 0, 35, 900, 35)
        myPen.Dispose()
    End Sub
End Class
