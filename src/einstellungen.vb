''' <summary>
''' Settings form that checks and saves the SMTP and mail settings, sends a test mail, and opens
''' editors for servers, server drives and suppressed event log entries. Saving checks the fields in
''' a fixed order and stops at the first failure. It then has Class_h_Form.dt_save fill
''' allgemein.dt_einstellungen from allgemein.f_einstellungen, and has class_h_db.dt_to_db write
''' that table to the "einstellungen" table. Each status message fades out through
''' Timer_status_ausblenden, which lightens the status label's colour step by step and then clears
''' it. Grid clicks pass the row's ID and the row index plus one to Class_einstellungen, while the
''' "new" buttons pass 0 and 0.
''' </summary>
Public Class einstellungen

    Private Sub save_btn_Click(sender As Object, e As EventArgs) Handles save_btn.Click

        status.Text = ""

        Dim wert As String
        Dim ctl As Control
        Dim s As String
        Dim strmsg As String
        Dim mail_testmodus As Boolean = False
        Dim mailaddress As String = ""

        Dim cEinstellungen As New Class_einstellungen

        ' An empty sender field leaves mailaddress as "", so the suffix test below fails and the
        ' full SMTP checks run.
        If Len(SMTP_from.Text) > 0 Then mailaddress = SMTP_from.Text

        ' Right takes the last 14 characters, the length of the test domain suffix. A sender
        ' ending in it switches on test mode, which skips the SMTP field checks because
        ' Mail_test_btn_Click then uses fixed server data.
        If Microsoft.VisualBasic.Right(mailaddress, 14) = "@maker.example" Then
            mail_testmodus = True
        End If


        Try
            'SMTP
            '=====================================================================================================
            If Not mail_testmodus Then

                If 1 = 1 Then

                    s = "SMTP_Server"
                    ctl = Class_h_form_controls.control_get_by_name(Me, s)
                    If IsNothing(ctl) Then
                        strmsg = "Das Feld '" & s & "' wurde nicht gefunden."
                        cEinstellungen.status_show(Me, strmsg, True)
                        ctl.Focus()
                        Exit Sub
                    Else
                        ' textbox_nz returns the given default when the box has no value, so an
                        ' empty server field gives "" here and is rejected.
                        wert = Class_h_form_controls.textbox_nz(ctl, "")
                        If wert = "" Then
                            strmsg = "Es wurde kein SMTP-Server eingegeben."
                            cEinstellungen.status_show(Me, strmsg, True)
                            ctl.Focus()
                            Exit Sub
                        End If
                    End If

                    s = "SMTP_Server_Port"
                    ctl = Class_h_form_controls.control_get_by_name(Me, s)
                    If IsNothing(ctl) Then
                        strmsg = "Das Feld '" & s & "' wurde nicht gefunden."
                        cEinstellungen.status_show(Me, strmsg, True)
                        ctl.Focus()
                        Exit Sub
                    Else
                        ' An empty port field defaults to "25" and so passes. CType throws on text
                        ' that is not a whole number or does not fit an Integer, and the Catch
                        ' turns this into the port message.
                        wert = Class_h_form_controls.textbox_nz(ctl, "25")
                        Try
                            Dim i As Integer = CType(wert, Integer)
                        Catch ex As Exception
                            strmsg = "Das Port ist ungültig."
                            cEinstellungen.status_show(Me, strmsg, True)
                            ctl.Focus()
                            Exit Sub
                        End Try
                    End If


                    ' These lookups have no IsNothing check, unlike the server and port fields
                    ' above.
                    ctl = Class_h_form_controls.control_get_by_name(Me, "SMTP_from")
                    wert = Class_h_form_controls.textbox_nz(ctl, "")
                    If wert = "" Then
                        strmsg = "Es wurde kein Absender (SMTP from) eingegeben."
                        cEinstellungen.status_show(Me, strmsg, True)
                        ctl.Focus()
                        Exit Sub
                    End If

                    ctl = Class_h_form_controls.control_get_by_name(Me, "SMTP_to")
                    wert = Class_h_form_controls.textbox_nz(ctl, "")
                    If wert = "" Then
                        strmsg = "Es wurde kein Empfänger (SMTP to) eingegeben."
                        cEinstellungen.status_show(Me, strmsg, True)
                        ctl.Focus()
                        Exit Sub
                    End If

                End If

            End If


            ' This check runs in test mode too.
            s = "mail_rows_max"
            ctl = Class_h_form_controls.control_get_by_name(Me, s)
            If IsNothing(ctl) Then
                strmsg = "Das Feld '" & s & "' wurde nicht gefunden."
                cEinstellungen.status_show(Me, strmsg, True)
                ctl.Focus()
                Exit Sub
            Else
                ' An empty value is allowed and skips the conversion, so only non-numeric or
                ' overflowing text, for example "12a" or "99999999999", gives the error.
                wert = Class_h_form_controls.textbox_nz(ctl, "")
                Try
                    If wert <> "" Then
                        Dim i As Integer = CType(wert, Integer)
                    End If
                Catch ex As Exception
                    strmsg = "Die maximale Anzahl der Events ist ungültig."
                    cEinstellungen.status_show(Me, strmsg, True)
                    ctl.Focus()
                    Exit Sub
                End Try
            End If



            ' Passed to dt_save, and shown as the status text when dt_save returns False.
            Dim insert_set_where As String = ""


            ' The data table is filled from the settings form first and then written to the
            ' database with "version" as the key column, so a failure in the first step stops
            ' before any write.
            If Not Class_h_Form.dt_save(allgemein.f_einstellungen, allgemein.dt_einstellungen, -1, "version", False, "Einstellungen", insert_set_where) Then
                cEinstellungen.status_show(Me, insert_set_where, True)
                Exit Sub
            End If

            If Not class_h_db.dt_to_db(allgemein.dt_einstellungen, "einstellungen", "version") Then
                cEinstellungen.status_show(Me, Class_h.error_description, True)
                Exit Sub
            End If

            cEinstellungen.status_show(Me, "Einstellungen wurden gespeichert.", False)
            ' The success message is shown without the error flag and then handed to
            ' status_ausblenden with the value 4.
            cEinstellungen.status_ausblenden(Me, 4)


        Catch ex As Exception
            ' Err.Description holds the message of the exception just caught, so any unexpected
            ' error from the save chain ends up in the status label.
            strmsg = Err.Description
            cEinstellungen.status_show(Me, strmsg, True)
        End Try

    End Sub

    Private Sub Timer_status_ausblenden_Tick(sender As Object, e As EventArgs) Handles Timer_status_ausblenden.Tick
        Try
            ' Each tick sets a 15 ms interval, so after the first tick the fade runs in short
            ' steps.
            Timer_status_ausblenden.Interval = 15
            Dim rot As Integer = status.ForeColor.R
            Dim gelb As Integer = status.ForeColor.G
            Dim blau As Integer = status.ForeColor.B


            ' Each channel rises by 5 per tick, moving the colour toward white. From black, 51
            ' ticks reach 255 on every channel.
            blau = blau + 5
            rot = rot + 5
            gelb = gelb + 5

            ' The timer stops and the text is cleared only when all three channels reach 255. With
            ' (250, 100, 100) the next tick gives (255, 105, 105): red is capped and the fade goes
            ' on.
            If blau >= 255 And gelb >= 255 And rot >= 255 Then
                Timer_status_ausblenden.Enabled = False
                status.Text = ""
                Application.DoEvents()
            Else
                ' The clamp is needed because Color.FromArgb throws for values over 255. For
                ' example, 252 plus 5 gives 257.
                If blau > 255 Then blau = 255
                If rot > 255 Then rot = 255
                If gelb > 255 Then gelb = 255

                ' Any exception from reading or setting the colour is caught below and ignored, so
                ' the tick just does nothing.
                status.ForeColor = Color.FromArgb(0, rot, gelb, blau)
                Application.DoEvents()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub server_datagridview_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles server_datagridview.CellContentClick
        Try
            Dim cEinstellungen As New Class_einstellungen
            Dim zeile As Integer
            ' A click on the header row gives RowIndex -1. The Item lookup then throws, and the
            ' empty Catch ignores the click.
            zeile = e.RowIndex

            ' This grid takes the ID from the column named "ID", while the other two grids read
            ' column index 1.
            Dim ID As Long = Me.server_datagridview.Item("ID", zeile).Value
            ' The row index is passed one-based, so the first data row gives 1. 0 is left for the
            ' new entry from server_new_btn_Click.
            cEinstellungen.server_bearbeiten(ID, zeile + 1)
        Catch ex As Exception
        End Try
    End Sub



    Private Sub server_datagridview_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) Handles server_datagridview.CellMouseEnter
        ' The hand cursor depends on the column name "bearbeiten". The other two grids check
        ' column index 0 instead. The row header (index -1) has no name and gets "".
        Dim spaltename As String = New Class_Allgemein().gridview_get_columname(Me.server_datagridview, e.ColumnIndex)

        If spaltename = "bearbeiten" Then
            Me.server_datagridview.Cursor = Cursors.Hand
            Application.DoEvents()
        Else
            Me.server_datagridview.Cursor = Cursors.Default
            Application.DoEvents()
        End If
    End Sub

    Private Sub Mail_test_btn_Click(sender As Object, e As EventArgs) Handles Mail_test_btn.Click

        Dim wert As String
        Dim ctl As Control
        Dim s As String
        Dim strmsg As String

        Dim mail_server As String = ""
        Dim port As Integer = 0
        ' The SSL setting comes from the check box unless test mode overrides it below.
        Dim ssl As Boolean = SMTP_SSL.Checked

        Dim smtp_user As String = ""
        Dim smtp_pwd As String = ""

        Dim mail_from As String = ""
        Dim mail_to As String = ""
        Dim mail_cc As String = ""
        Dim smtp_betreff As String = ""

        Dim cEinstellungen As New Class_einstellungen
        ' An empty message is shown first, so a message from an earlier action is replaced before
        ' the test starts.
        cEinstellungen.status_show(Me, "", True)


        Try
            ' Errors while reading the fields are ignored here. The required fields are read and
            ' checked again in the non-test branch below.
            ctl = Class_h_form_controls.control_get_by_name(Me, "SMTP_from")
            wert = Class_h_form_controls.textbox_nz(ctl, "")
            mail_from = wert
            ctl = Class_h_form_controls.control_get_by_name(Me, "SMTP_to")
            wert = Class_h_form_controls.textbox_nz(ctl, "")
            mail_to = wert

            ctl = Class_h_form_controls.control_get_by_name(Me, "SMTP_cc")
            wert = Class_h_form_controls.textbox_nz(ctl, "")
            mail_cc = wert

            ctl = Class_h_form_controls.control_get_by_name(Me, "Mail_Subject")
            wert = Class_h_form_controls.textbox_nz(ctl, "Server Status")
            ' The subject prefix ends in ": ", so with the default subject the mail is titled
            ' "Server Status: Test".
            smtp_betreff = wert & ": "

        Catch ex As Exception

        End Try


        Try

            Dim mail_testmodus As Boolean = False
            ' This uses the same 14-character suffix test as save_btn_Click, applied to the sender
            ' just read.
            If Microsoft.VisualBasic.Right(mail_from, 14) = "@maker.example" Then
                mail_testmodus = True
            End If



            'SMTP
            '=====================================================================================================
            If mail_testmodus Then
                ' In test mode the fixed test recipient must appear in To or CC, otherwise nothing
                ' is sent. The test mail then goes to that recipient alone.
                If InStr(mail_to, "recipient@maker.example") = 0 And InStr(mail_cc, "recipient@maker.example") = 0 Then
                    cEinstellungen.status_show(Me, "Ungültiger Empfänger", True)
                    Exit Sub
                End If
                ' The user's recipients are checked above but not used. The test mail goes only to
                ' the fixed address, with no CC.
                mail_to = "recipient@maker.example"
                mail_cc = ""

                ' Test mode uses a fixed server, port 587, SSL and fixed credentials, ignoring the
                ' form's SMTP fields.
                mail_server = "smtp.world4you.com"
                port = 587
                ssl = True
                smtp_user = "status@maker.example"
                smtp_pwd = "SMTP_PASSWORD_PLACEHOLDER"
            Else


                s = "SMTP_Server"
                ctl = Class_h_form_controls.control_get_by_name(Me, s)
                wert = Class_h_form_controls.textbox_nz(ctl, "")
                If wert = "" Then
                    strmsg = "Es wurde kein SMTP-Server eingegeben."
                    cEinstellungen.status_show(Me, strmsg, True)
                    ctl.Focus()
                    Exit Sub
                Else
                    mail_server = wert
                End If

                ctl = Class_h_form_controls.control_get_by_name(Me, "SMTP_Server_Port")
                ' An empty port again means 25, so a test can run without a port entered.
                wert = Class_h_form_controls.textbox_nz(ctl, "25")
                Try
                    port = CType(wert, Integer)
                Catch ex As Exception
                    strmsg = "Das Port ist ungültig."
                    cEinstellungen.status_show(Me, strmsg, True)
                    ctl.Focus()
                    Exit Sub
                End Try

                ctl = Class_h_form_controls.control_get_by_name(Me, "SMTP_User")
                ' User and password may be empty. They are passed to eMail_send as they are.
                smtp_user = Class_h_form_controls.textbox_nz(ctl, "")

                ctl = Class_h_form_controls.control_get_by_name(Me, "SMTP_pwd")
                smtp_pwd = Class_h_form_controls.textbox_nz(ctl, "")

                ctl = Class_h_form_controls.control_get_by_name(Me, "SMTP_from")
                wert = Class_h_form_controls.textbox_nz(ctl, "")
                If wert = "" Then
                    strmsg = "Es wurde kein Absender (SMTP from) eingegeben."
                    cEinstellungen.status_show(Me, strmsg, True)
                    ctl.Focus()
                    Exit Sub
                Else
                    mail_from = wert
                End If

                ctl = Class_h_form_controls.control_get_by_name(Me, "SMTP_to")
                wert = Class_h_form_controls.textbox_nz(ctl, "")
                If wert = "" Then
                    strmsg = "Es wurde kein Empfänger (SMTP to) eingegeben."
                    cEinstellungen.status_show(Me, strmsg, True)
                    ctl.Focus()
                    Exit Sub
                Else
                    mail_to = wert
                End If

                ctl = Class_h_form_controls.control_get_by_name(Me, "SMTP_cc")
                wert = Class_h_form_controls.textbox_nz(ctl, "")
                ' mail_cc was already read from this field above, so this only repeats that value
                ' when it is non-empty.
                If wert <> "" Then
                    mail_cc = wert
                End If

            End If


            strmsg = ""
            ' The shared error text is cleared first, so a failure shows only the message set by
            ' this eMail_send call.
            Class_h.error_description = ""
            If Not Class_h_internet.eMail_send(mail_from, "", mail_to, mail_cc, "", smtp_betreff & "Test", False, "Test von ServerStatus.exe", "", False, mail_server, CStr(port), ssl, smtp_user, smtp_pwd, "", "") Then
                strmsg = Class_h.error_description
                cEinstellungen.status_show(Me, strmsg, True)
                Exit Sub
            End If

            cEinstellungen.status_show(Me, "Testmail wurde versendet.", False)
            ' The test success message gets 2 where the save message gets 4.
            cEinstellungen.status_ausblenden(Me, 2)
        Catch ex As Exception
            cEinstellungen.status_show(Me, Err.Description, True)
        End Try
    End Sub

    Private Sub SMTP_Server_Port_KeyPress(sender As Object, e As KeyPressEventArgs) Handles SMTP_Server_Port.KeyPress

        Select Case e.KeyChar
            ' Only digits and Backspace get through, so the port box cannot be typed into with
            ' letters. Pasted text is not filtered here, which is why saving still converts and
            ' checks the value.
            Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0", Convert.ToChar(CInt(Keys.Back))
            Case Else
                e.Handled = True
        End Select

    End Sub


    Private Sub server_new_btn_Click(sender As Object, e As EventArgs) Handles server_new_btn.Click
        Dim cEinstellungen As New Class_einstellungen
        ' ID 0 and row 0 are the pair used for a new server. Clicks on existing rows always pass a
        ' row of 1 or more.
        cEinstellungen.server_bearbeiten(0, 0)
    End Sub

    Private Sub server_laufwerke_DataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles server_laufwerke_DataGridView.CellContentClick
        Try
            Dim cEinstellungen As New Class_einstellungen
            Dim zeile As Integer
            zeile = e.RowIndex

            ' Column index 1 holds the ID in this grid. A header click gives row -1, and the
            ' resulting exception is ignored.
            Dim ID As Long = Me.server_laufwerke_DataGridView(1, zeile).Value
            cEinstellungen.server_laufwerke_bearbeiten(ID, zeile + 1)
        Catch ex As Exception
        End Try
    End Sub




    Private Sub server_laufwerke_DataGridView_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) Handles server_laufwerke_DataGridView.CellMouseEnter
        ' Only column 0 shows the hand cursor, matching the clickable column by position rather
        ' than by name.
        Select Case e.ColumnIndex

            Case 0
                Me.server_laufwerke_DataGridView.Cursor = Cursors.Hand
                Application.DoEvents()
            Case Else
                Me.server_laufwerke_DataGridView.Cursor = Cursors.Default
                Application.DoEvents()
        End Select

    End Sub

    Private Sub Eventlog_supress_DataGridView_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) Handles Eventlog_supress_DataGridView.CellMouseEnter
        ' The same column-0 rule as the drives grid.
        Select Case e.ColumnIndex

            Case 0
                Me.Eventlog_supress_DataGridView.Cursor = Cursors.Hand
                Application.DoEvents()
            Case Else
                Me.Eventlog_supress_DataGridView.Cursor = Cursors.Default
                Application.DoEvents()
        End Select

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim cEinstellungen As New Class_einstellungen
        ' This opens a new suppressed event log entry, using the same 0, 0 pair as the other "new"
        ' buttons.
        cEinstellungen.eventlog_suppress_bearbeiten(0, 0)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim cEinstellungen As New Class_einstellungen
        ' This opens a new server drive entry with ID 0 and row 0.
        cEinstellungen.server_laufwerke_bearbeiten(0, 0)
    End Sub

    Private Sub Eventlog_supress_DataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles Eventlog_supress_DataGridView.CellContentClick
        Try
            Dim cEinstellungen As New Class_einstellungen
            Dim zeile As Integer
            zeile = e.RowIndex

            ' The ID is read from column index 1, and the row is passed one-based, as with the
            ' drives grid.
            Dim ID As Long = Me.Eventlog_supress_DataGridView(1, zeile).Value
            cEinstellungen.eventlog_suppress_bearbeiten(ID, zeile + 1)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub AuditFailureIsError_CheckedChanged(sender As Object, e As EventArgs) Handles AuditFailureIsError.CheckedChanged
        Try
            ' The Focused check limits the write to changes the user makes on the box itself.
            ' Setting Checked from code while the box lacks focus writes nothing.
            If Me.AuditFailureIsError.Focused Then
                ' The in-memory settings row is updated too, so a later save does not write back
                ' the old value.
                allgemein.dt_einstellungen.Rows(0).Item("AuditFailureIsError") = Me.AuditFailureIsError.Checked()

                Dim sql As String
                If Me.AuditFailureIsError.Checked Then
                    ' The UPDATE has no WHERE clause, so it sets the flag on every row of the
                    ' einstellungen table.
                    sql = "UPDATE einstellungen SET AuditFailureIsError = true"
                Else
                    sql = "UPDATE einstellungen SET AuditFailureIsError = false"
                End If
                ' This writes immediately, without waiting for the save button. A failure is shown.
                error_description = ""
                DatabaseHelpers.h_db_execute_sql(sql)
                If error_description <> "" Then Call New Class_einstellungen().status_show(Me, error_description, True)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mail_rows_max_KeyPress(sender As Object, e As KeyPressEventArgs) Handles mail_rows_max.KeyPress
        Select Case e.KeyChar
            ' This uses the same digit and Backspace filter as the port box. An empty field is
            ' still allowed, because saving skips the conversion when the value is "".
            Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0", Convert.ToChar(CInt(Keys.Back))
            Case Else
                e.Handled = True
        End Select
    End Sub
End Class
