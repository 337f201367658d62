''' <summary>
''' The main window. Timer_Run is on from the start: it counts down, then reads all servers and
''' sends the report, and Timer_Abbruch closes the window. Button1 cancels or restarts the run.
''' </summary>
Public Class Form1
    ' Seconds counted down before the run starts.
    Private Const vstart_time As Integer = 5

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim cServerStatus As New Class_ServerStatus
        cServerStatus.start()
    End Sub

    Private Sub einstellungen_btn_Click(sender As Object, e As EventArgs) Handles einstellungen_btn.Click
        Dim cEinstellungen As New Class_einstellungen
        cEinstellungen.einstellungen_öffnen()
    End Sub

    Private Sub debug_btn_Click(sender As Object, e As EventArgs) Handles debug_btn.Click
        f_debug_message.Show()
    End Sub

    Private Sub Timer_Run_Tick(sender As Object, e As EventArgs) Handles Timer_Run.Tick
        Dim cServerStatus As New Class_ServerStatus
        vstart_time_akt = vstart_time_akt + 1
        If vstart_time_akt < vstart_time Then
            cServerStatus.status_show("ServerStatus startet in " & (vstart_time - vstart_time_akt) & " Sekunden ...", False)
            Exit Sub
        End If

        Timer_Run.Enabled = False
        Button1.Enabled = False
        einlesen()
        cServerStatus.status_show("Mail wird erstellt ...", False)
        create_mail()
        cServerStatus.status_show("ServerStatus ist fertig.", False)
        Timer_Abbruch.Interval = 5000
        Timer_Abbruch.Enabled = True
    End Sub

    Private Sub Timer_Abbruch_Tick(sender As Object, e As EventArgs) Handles Timer_Abbruch.Tick
        Timer_Abbruch.Enabled = False
        vProgramm_abbruch_tick = vProgramm_abbruch_tick + 1
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fades the status text as the dialogs do: 5 more red, green and blue each tick, until white.
    ''' </summary>
    Private Sub Timer_status_ausblenden_Tick(sender As Object, e As EventArgs) Handles Timer_status_ausblenden.Tick
        Timer_status_ausblenden.Interval = 15
        Dim R As Integer = Math.Min(Status.ForeColor.R + 5, 255)
        Dim G As Integer = Math.Min(Status.ForeColor.G + 5, 255)
        Dim B As Integer = Math.Min(Status.ForeColor.B + 5, 255)
        If R = 255 And G = 255 And B = 255 Then
            Timer_status_ausblenden.Enabled = False
            Status.Text = ""
        Else
            Status.ForeColor = Color.FromArgb(R, G, B)
        End If
    End Sub

    Private Sub Form1_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Dim cAllgemein As New Class_Allgemein
        cAllgemein.form_rounded_corners(Me, 10, e)
    End Sub
End Class
