''' <summary>
''' Lists the fixed disks of a server; the chosen one goes into the drive dialog's Drive field.
''' </summary>
Public Class Einstellungen_server_laufwerke_list
    Private Sub uebernehmen_btn_Click(sender As Object, e As EventArgs) Handles uebernehmen_btn.Click
        f_einstellungen_server_laufwerke.Drive.Text = Laufwerk_cbo.SelectedValue
        Me.Close()
    End Sub
End Class
