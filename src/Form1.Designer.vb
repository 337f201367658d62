<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label_version = New System.Windows.Forms.Label()
        Me.Status = New System.Windows.Forms.Label()
        Me.Status_fehler = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.einstellungen_btn = New System.Windows.Forms.Button()
        Me.debug_btn = New System.Windows.Forms.Button()
        Me.Timer_Run = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_Abbruch = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_status_ausblenden = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Label_version
        '
        Me.Label_version.Location = New System.Drawing.Point(400, 12)
        Me.Label_version.Name = "Label_version"
        Me.Label_version.Size = New System.Drawing.Size(60, 16)
        Me.Label_version.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Status
        '
        Me.Status.ForeColor = System.Drawing.Color.Navy
        Me.Status.Location = New System.Drawing.Point(20, 40)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(440, 20)
        '
        'Status_fehler
        '
        Me.Status_fehler.ForeColor = System.Drawing.Color.Red
        Me.Status_fehler.Location = New System.Drawing.Point(20, 66)
        Me.Status_fehler.Name = "Status_fehler"
        Me.Status_fehler.Size = New System.Drawing.Size(440, 48)
        '
        'Button1
        '
        Me.Button1.Image = Global.ServerStatus.My.Resources.Resources.forbidden
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(20, 124)
        Me.Button1.Name = "Button1"
        Me.Button1.Padding = New System.Windows.Forms.Padding(30, 0, 30, 0)
        Me.Button1.Size = New System.Drawing.Size(180, 32)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Abbrechen"
        '
        'einstellungen_btn
        '
        Me.einstellungen_btn.Enabled = False
        Me.einstellungen_btn.Location = New System.Drawing.Point(210, 124)
        Me.einstellungen_btn.Name = "einstellungen_btn"
        Me.einstellungen_btn.Size = New System.Drawing.Size(130, 32)
        Me.einstellungen_btn.TabIndex = 1
        Me.einstellungen_btn.Text = "Einstellungen"
        '
        'debug_btn
        '
        Me.debug_btn.Location = New System.Drawing.Point(350, 124)
        Me.debug_btn.Name = "debug_btn"
        Me.debug_btn.Size = New System.Drawing.Size(110, 32)
        Me.debug_btn.TabIndex = 2
        Me.debug_btn.Text = "Debug"
        Me.debug_btn.Visible = False
        '
        'Timer_Run
        '
        Me.Timer_Run.Enabled = True
        Me.Timer_Run.Interval = 1000
        '
        'Form1
        '
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(480, 176)
        Me.Controls.Add(Me.Label_version)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.Status_fehler)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.einstellungen_btn)
        Me.Controls.Add(Me.debug_btn)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ServerStatus"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label_version As System.Windows.Forms.Label
    Friend WithEvents Status As System.Windows.Forms.Label
    Friend WithEvents Status_fehler As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents einstellungen_btn As System.Windows.Forms.Button
    Friend WithEvents debug_btn As System.Windows.Forms.Button
    Friend WithEvents Timer_Run As System.Windows.Forms.Timer
    Friend WithEvents Timer_Abbruch As System.Windows.Forms.Timer
    Friend WithEvents Timer_status_ausblenden As System.Windows.Forms.Timer
End Class
