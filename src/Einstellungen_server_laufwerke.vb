' Validates and saves one server_laufwerke entry, which is addressed either by a UNC path or by a
' server name plus drive letter, and also deletes entries and lists a server's disks. Saving
' checks the form fields, rejects a UNC path already used by another row, and inserts an ID-only
' row for new entries. It then loads the row, lets dt_save copy the form values into it, clears
' the columns of the unused mode and writes it back with dt_to_db. The database helpers report
' failures through the shared error_description, which the code empties before most calls and
' treats as an error when non-empty. Status texts go through Class_einstellungen, and the timer
' fades them out.
Imports System.ComponentModel
''' <summary>
''' This dialog edits one row of server_laufwerke. The hidden ID box holds that row's ID, and an
''' empty box means a new entry.
''' </summary>
Public Class Einstellungen_server_laufwerke

    ''' <summary>
    ''' Stops at the first failing check: it shows a message, focuses the offending field and jumps
    ''' to Exit_, so nothing is written. Fields are found by name through control_get_by_name, so a
    ''' renamed control produces the "not found" message instead of a crash.
    ''' </summary>
    Private Sub save_btn_Click(sender As Object, e As EventArgs) Handles save_btn.Click
        Dim txt As String
        Dim f As Control
        Dim cEinstellungen As New Class_einstellungen

        ' Clears any earlier message so that only the result of this attempt stays visible.
        cEinstellungen.status_show(Me, "", False)

        Try
            Dim eigenschaft_name As String
            ' The radio button decides which fields are required: UNC mode needs only UNC_Pfad,
            ' drive mode needs both server and Drive.
            If unc_rb.Checked = True Then
                eigenschaft_name = "UNC_Pfad"
                f = control_get_by_name(Me, eigenschaft_name)
                If IsNothing(f) Then
                    txt = "Das Feld '" & eigenschaft_name & "' wurde nicht gefunden."
                    cEinstellungen.status_show(Me, txt, True)

                    GoTo Exit_
                End If
                txt = textbox_nz(f, "")
                If txt = "" Then
                    txt = "Es wurde kein UNC-Pfad (\\servername\freigabe$) eingegeben."
                    cEinstellungen.status_show(Me, txt, True)
                    f.Focus()

                    GoTo Exit_
                End If
            Else
                eigenschaft_name = "server"
                f = control_get_by_name(Me, eigenschaft_name)
                If IsNothing(f) Then
                    txt = "Das Feld '" & eigenschaft_name & "' wurde nicht gefunden."
                    cEinstellungen.status_show(Me, txt, True)

                    GoTo Exit_
                End If
                txt = textbox_nz(f, "")
                If txt = "" Then
                    txt = "Es wurde kein Server eingegeben."
                    cEinstellungen.status_show(Me, txt, True)
                    f.Focus()

                    GoTo Exit_
                End If

                eigenschaft_name = "Drive"
                f = control_get_by_name(Me, eigenschaft_name)
                If IsNothing(f) Then
                    txt = "Das Feld '" & eigenschaft_name & "' wurde nicht gefunden."
                    cEinstellungen.status_show(Me, txt, True)

                    GoTo Exit_
                End If
                txt = textbox_nz(f, "")
                If txt = "" Then
                    txt = "Es wurde kein Laufwerk eingegeben."
                    cEinstellungen.status_show(Me, txt, True)
                    f.Focus()

                    GoTo Exit_
                End If
                ' Only the length and the final colon are checked. For example, "D:" passes, "D:\"
                ' fails here with length 3, and "DE" passes the length test but fails the colon
                ' test below.
                If Len(txt) <> 2 Then
                    txt = "Das eingegebene Laufwerk ist ungültig (gültig zB C:)."
                    cEinstellungen.status_show(Me, txt, True)
                    f.Focus()

                    GoTo Exit_
                End If
                If Microsoft.VisualBasic.Right(txt, 1) <> ":" Then
                    txt = "Das eingegebene Laufwerk ist ungültig (gültig zB C:)."
                    cEinstellungen.status_show(Me, txt, True)
                    f.Focus()

                    GoTo Exit_
                End If
            End If

            ' Required in both modes; the KeyPress handler below limits what can be typed into it.
            eigenschaft_name = "free_space_GB"
            f = control_get_by_name(Me, eigenschaft_name)
            If IsNothing(f) Then
                txt = "Das Feld '" & eigenschaft_name & "' wurde nicht gefunden."
                cEinstellungen.status_show(Me, txt, True)

                GoTo Exit_
            End If
            txt = textbox_nz(f, "")
            If txt = "" Then
                txt = "Es wurde kein Wert für den freien Speicherplatz eingegeben."
                cEinstellungen.status_show(Me, txt, True)
                f.Focus()

                GoTo Exit_
            End If

            ' An ID of 0 marks a new entry. A non-numeric ID box makes CInt throw, which ends in
            ' the Catch block.
            Dim id_server_laufwerke As Long = 0
            If Len(ID.Text) > 0 Then
                id_server_laufwerke = CInt(ID.Text)
            End If

            'unc_pfad schon vorhanden?
            Dim tabelle_server_laufwerke As String = "server_laufwerke"
            Dim t As DataTable = New DataTable
            error_description = ""
            ' Excluding the row's own ID lets an unchanged entry be saved again without being
            ' reported as its own duplicate. For a new entry the ID is 0, so every existing row is
            ' compared. Apostrophes are doubled so the path stays inside the SQL string literal.
            t = db_to_dt("select * from " & tabelle_server_laufwerke & " where UNC_Pfad = '" & Replace(UNC_Pfad.Text, "'", "''") & "' AND id <>" & id_server_laufwerke, False, "")
            If error_description <> "" Then
                txt = "Beim Zugriff auf die Tabelle '" & tabelle_server_laufwerke & "' ist ein Fehler aufgetreten (" & error_description & ")."
                cEinstellungen.status_show(Me, txt, True)

                GoTo Exit_
            End If
            If t.Rows.Count > 0 Then
                txt = "Es gibt bereits einen Eintrag mit dem UNC-Pfad '" & UNC_Pfad.Text & "'."
                cEinstellungen.status_show(Me, txt, True)
                UNC_Pfad.Focus()

                GoTo Exit_
            End If


            'neu anlegen
            If id_server_laufwerke = 0 Then
                ' A new entry first gets a row holding only its ID. After that, new and existing
                ' entries take the same load-change-save path. The ID goes into the ID box, so a
                ' save that fails below is retried on this row, not on another new one.
                id_server_laufwerke = get_next_id(tabelle_server_laufwerke)
                Dim sql As String = "INSERT INTO " & tabelle_server_laufwerke & " (ID) VALUES (" & id_server_laufwerke & ")"
                error_description = ""
                db_execute(sql, False)
                If error_description <> "" Then
                    cEinstellungen.status_show(Me, error_description, True)

                    GoTo Exit_
                End If
                ID.Text = id_server_laufwerke
            End If

            'zugriffsdaten ändern
            t = db_to_dt("select * from " & tabelle_server_laufwerke & " where id =" & id_server_laufwerke, False, "")
            ' For a new entry the row found here is the ID-only row just inserted, so the query
            ' returns exactly the row to be filled.
            If error_description <> "" Then
                txt = "Beim Laden des Eintrags ist ein Fehler aufgetreten (" & error_description & ")."
                cEinstellungen.status_show(Me, txt, True)

                GoTo Exit_
            End If

            'verfügbare eigenschaften aufzählen, die verändert wurden
            Dim change_eigenschaft As String = "Typ;WindowsAuthentication;Port"
            Dim msg As String = ""
            If dt_save(Me, t, -1, change_eigenschaft, False, "Speichern", msg) = False Then
                cEinstellungen.status_show(Me, msg, True)

                GoTo Exit_
            End If

            ' Empties the columns of the mode not in use, so a stored row keeps only one kind of
            ' address even if it was switched between modes.
            If unc_rb.Checked Then
                t.Rows(0).Item("server") = DBNull.Value
                t.Rows(0).Item("drive") = DBNull.Value
            Else
                t.Rows(0).Item("unc_pfad") = DBNull.Value
            End If

            ' Writes the changed table back, keyed on the ID column. On failure the text dt_to_db
            ' leaves in error_description is shown.
            If dt_to_db(t, tabelle_server_laufwerke, "ID") = False Then
                cEinstellungen.status_show(Me, error_description, True)

                GoTo Exit_
            End If

            cEinstellungen.status_show(Me, "Eintrag wurde gespeichert.", False)
            cEinstellungen.status_ausblenden(Me, 1)

            'laufwerkstabelle neu laden
            cEinstellungen.server_laufwerke_datagridview_view(id_server_laufwerke)

            ' The grid is refreshed with this entry's ID before the dialog closes.
            Me.Close()

        Catch ex As Exception
            ' Err.Description carries the message of the caught exception, so unexpected errors
            ' appear in the status line instead of a dialog.
            txt = Err.Description
            cEinstellungen.status_show(Me, txt, True)
        End Try

Exit_:
    End Sub

    ''' <summary>
    ''' Each tick raises all three colour channels by 5 every 15 ms. From black, that takes 51 ticks
    ''' (5 × 51 = 255) before the timer stops and the text is cleared, roughly 0.8 seconds.
    ''' </summary>
    Private Sub Timer_status_ausblenden_Tick(sender As Object, e As EventArgs) Handles Timer_status_ausblenden.Tick
        'die Anzeige langsam ausblenden
        Try
            Timer_status_ausblenden.Interval = 15
            Dim farb_r As Integer = status.ForeColor.R
            Dim farb_g As Integer = status.ForeColor.G
            Dim farb_b As Integer = status.ForeColor.B
            farb_b = farb_b + 5
            farb_r = farb_r + 5
            farb_g = farb_g + 5
            ' Stops only once every channel has reached 255. The caps below hold a channel that
            ' started lighter at 255 while the others catch up.
            If farb_b >= 255 And farb_g >= 255 And farb_r >= 255 Then
                Timer_status_ausblenden.Enabled = False
                status.Text = ""
                Application.DoEvents()
                GoTo Exit_
            End If
            If farb_b > 255 Then farb_b = 255
            If farb_r > 255 Then farb_r = 255
            If farb_g > 255 Then farb_g = 255
            status.ForeColor = Color.FromArgb(0, farb_r, farb_g, farb_b)
            Application.DoEvents()

        Catch ex As Exception

        End Try
Exit_:
    End Sub

    ''' <summary>
    ''' The confirmation defaults to No, so pressing Enter does not delete. An empty ID box leads to
    ''' a delete on ID 0.
    ''' </summary>
    Private Sub delete_btn_Click(sender As Object, e As EventArgs) Handles delete_btn.Click
        Dim cEinstellungen As New Class_einstellungen
        If MsgBox("Soll der Eintrag gelöscht werden?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Eintrag löschen") = MsgBoxResult.No Then GoTo Exit_

        Dim tabelle_server_laufwerke As String = "server_laufwerke"
        Try
            Dim id_server_laufwerke As Long = 0
            If Len(ID.Text) > 0 Then
                id_server_laufwerke = CInt(ID.Text)
            End If
            error_description = ""
            db_execute("delete * from " & tabelle_server_laufwerke & " where id = " & id_server_laufwerke, False)
            If error_description <> "" Then
                cEinstellungen.status_show(Me, error_description, True)

                GoTo Exit_
            End If

            cEinstellungen.status_show(Me, "Eintrag wurde gelöscht.", False)
            cEinstellungen.status_ausblenden(Me, 1)

            'laufwerkstabelle neu laden
            cEinstellungen.server_laufwerke_datagridview_view(0)

            Me.Close()

        Catch ex As Exception
            cEinstellungen.status_show(Me, Err.Description, True)
        End Try
Exit_:
    End Sub

    Private Sub Einstellungen_server_laufwerke_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Dim pen As New Pen(Color.DarkGray, 1)
        ' Draws a one-pixel grey separator across the form at y = 208 each time it is painted. The
        ' pen is disposed right away because a new one is made on every paint.
        e.Graphics.DrawLine(pen, 0, 208, 900, 208)
        pen.Dispose()

    End Sub

    Private Sub free_space_GB_KeyPress(sender As Object, e As KeyPressEventArgs) Handles free_space_GB.KeyPress
        Select Case e.KeyChar
            ' Typed characters are limited to digits, both decimal separators and Backspace. Any
            ' other key is swallowed by setting Handled.
            Case "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "0"c, ","c, "."c, Convert.ToChar(Keys.Back)
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Connects to the entered server over WMI and offers its drive letters in a separate list
    ''' form, from which one can be picked for the Drive field.
    ''' </summary>
    Private Sub laufwerk_btn_Click(sender As Object, e As EventArgs) Handles laufwerk_btn.Click
        Dim txt As String = ""
        Dim f As Control
        Dim cEinstellungen As New Class_einstellungen
        cEinstellungen.status_show(Me, "", False)

        Try
            'eingegebenen server testen
            Dim eigenschaft_name As String = "Server"
            f = control_get_by_name(Me, eigenschaft_name)
            If IsNothing(f) Then
                txt = "Das Feld '" & eigenschaft_name & "' wurde nicht gefunden."
                cEinstellungen.status_show(Me, txt, True)

                GoTo Exit_
            End If
            Dim servername As String = textbox_nz(f, "")
            If servername = "" Then
                txt = "Es wurde kein Server eingegeben."
                cEinstellungen.status_show(Me, txt, True)
                f.Focus()

                GoTo Exit_
            End If

            'am server die laufwerke ermittlen
            error_description = ""
            ' wmi_connect returns Nothing on failure and leaves the reason in error_description,
            ' which is why that variable is emptied first.
            Dim scope As Management.ManagementScope = wmi_connect(servername)
            If IsNothing(scope) Then
                cEinstellungen.status_show(Me, "WMI-Zugriff Fehler (" & error_description & ").", True)
                GoTo Exit_
            End If

            Dim dt As DataTable = New DataTable
            dt.TableName = "Laufwerke"
            Dim column As DataColumn

            column = New DataColumn()
            column.ColumnName = "ID"
            column.DataType = System.Type.GetType("System.Int32")
            column.AutoIncrement = True
            dt.Columns.Add(column)

            column = New DataColumn()
            column.ColumnName = "Laufwerk"
            column.DataType = System.Type.GetType("System.String")
            dt.Columns.Add(column)

            'lw  ermitteln
            Try
                ' In Win32_LogicalDisk, DriveType 3 selects local fixed disks, so network,
                ' removable and optical drives are left out. DeviceID has the "C:" form that the
                ' save check expects.
                Dim moSearch As System.Management.ManagementObjectSearcher = New System.Management.ManagementObjectSearcher(scope.Path.ToString(), "select *  from Win32_LogicalDisk where DriveType = 3")
                Dim moCollection As Management.ManagementObjectCollection = moSearch.Get()

                For Each mo As Management.ManagementObject In moCollection
                    Dim row As DataRow = dt.NewRow
                    row.Item("Laufwerk") = mo.GetPropertyValue("DeviceID")
                    dt.Rows.Add(row)
                Next
            Catch ex As Exception
                cEinstellungen.status_show(Me, "WMI-Zugriff Fehler." & vbNewLine & Err.Description, True)
                GoTo Exit_
            End Try

            'falls bereits geöffnet - schliessen
            Try
                ' Closes a list left open from an earlier click. Errors are ignored, for example
                ' when no list has been opened yet or it was already closed.
                f_Einstellungen_server_laufwerke_list.Close()
            Catch ex As Exception

            End Try

            f_Einstellungen_server_laufwerke_list = New Einstellungen_server_laufwerke_list

            ' The drive letter serves as both the displayed text and the value of each combo
            ' entry. The ID column is only an auto-increment row number.
            With f_Einstellungen_server_laufwerke_list.Laufwerk_cbo
                .DataSource = dt
                .ValueMember = "Laufwerk"
                .DisplayMember = "Laufwerk"
            End With

            ' Places the list 200 pixels right of and below this dialog's top-left corner so that
            ' it opens over it.
            f_Einstellungen_server_laufwerke_list.Top = Me.Top + 200
            f_Einstellungen_server_laufwerke_list.Left = Me.Left + 200

            Application.UseWaitCursor = False
            f_Einstellungen_server_laufwerke_list.Show()

        Catch ex As Exception
            cEinstellungen.status_show(Me, Err.Description, True)

        End Try

Exit_:
    End Sub

    Private Sub unc_rb_CheckedChanged(sender As Object, e As EventArgs) Handles unc_rb.CheckedChanged
        Dim cEinstellungen As New Class_einstellungen
        ' Acting only when the radio button has focus limits the reaction to user clicks. Checked
        ' changes made by code while the form is being filled do not rerun server_laufwerke_view.
        If Not unc_rb.Focused Then GoTo Exit_

        cEinstellungen.server_laufwerke_view()

Exit_:
    End Sub

    Private Sub laufwerk_rb_CheckedChanged(sender As Object, e As EventArgs) Handles laufwerk_rb.CheckedChanged
        Dim cEinstellungen As New Class_einstellungen
        ' Same focus check as for the UNC button, so server_laufwerke_view runs once per user
        ' click rather than for both buttons of the pair.
        If Not laufwerk_rb.Focused Then GoTo Exit_

        cEinstellungen.server_laufwerke_view()

Exit_:
    End Sub
End Class
