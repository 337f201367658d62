<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Einstellungen_server_laufwerke_list
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Laufwerk_cbo = New System.Windows.Forms.ComboBox()
        Me.uebernehmen_btn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Laufwerk_cbo
        '
        Me.Laufwerk_cbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Laufwerk_cbo.Location = New System.Drawing.Point(12, 14)
        Me.Laufwerk_cbo.Name = "Laufwerk_cbo"
        Me.Laufwerk_cbo.Size = New System.Drawing.Size(120, 21)
        Me.Laufwerk_cbo.TabIndex = 0
        '
        'uebernehmen_btn
        '
        Me.uebernehmen_btn.Location = New System.Drawing.Point(140, 12)
        Me.uebernehmen_btn.Name = "uebernehmen_btn"
        Me.uebernehmen_btn.Size = New System.Drawing.Size(100, 25)
        Me.uebernehmen_btn.TabIndex = 1
        Me.uebernehmen_btn.Text = "Übernehmen"
        '
        'Einstellungen_server_laufwerke_list
        '
        Me.ClientSize = New System.Drawing.Size(254, 50)
        Me.Controls.Add(Me.Laufwerk_cbo)
        Me.Controls.Add(Me.uebernehmen_btn)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Einstellungen_server_laufwerke_list"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Laufwerke"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Laufwerk_cbo As System.Windows.Forms.ComboBox
    Friend WithEvents uebernehmen_btn As System.Windows.Forms.Button
End Class
