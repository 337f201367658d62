<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Einstellungen_eventlog_suppress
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

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Einstellungen_eventlog_suppress))
        Me.eventcode = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.active = New System.Windows.Forms.CheckBox()
        Me.ID = New System.Windows.Forms.TextBox()
        Me.Sourcename = New System.Windows.Forms.TextBox()
        Me.Server_text = New System.Windows.Forms.Label()
        Me.status = New System.Windows.Forms.Label()
        Me.delete_btn = New System.Windows.Forms.Button()
        Me.save_btn = New System.Windows.Forms.Button()
        Me.Message = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Timer_status_ausblenden = New System.Windows.Forms.Timer(Me.components)
        Me.suppress_time = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.suppress_server = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'eventcode
        '
        Me.eventcode.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.eventcode.Location = New System.Drawing.Point(550, 76)
        Me.eventcode.Name = "eventcode"
        Me.eventcode.Size = New System.Drawing.Size(65, 23)
        Me.eventcode.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(547, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 18)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = "Event ID"
        '
        'active
        '
        Me.active.AutoSize = True
        Me.active.Cursor = System.Windows.Forms.Cursors.Hand
        Me.active.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.active.Location = New System.Drawing.Point(12, 12)
        Me.active.Name = "active"
        Me.active.Size = New System.Drawing.Size(59, 17)
        Me.active.TabIndex = 0
        Me.active.Text = "aktiv"
        Me.active.UseVisualStyleBackColor = True
        '
        'ID
        '
        Me.ID.Location = New System.Drawing.Point(6, 15)
        Me.ID.Name = "ID"
        Me.ID.Size = New System.Drawing.Size(19, 20)
        Me.ID.TabIndex = 45
        Me.ID.Visible = False
        '
        'Sourcename
        '
        Me.Sourcename.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Sourcename.Location = New System.Drawing.Point(12, 76)
        Me.Sourcename.Name = "Sourcename"
        Me.Sourcename.Size = New System.Drawing.Size(522, 23)
        Me.Sourcename.TabIndex = 1
        '
        'Server_text
        '
        Me.Server_text.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Server_text.Location = New System.Drawing.Point(12, 55)
        Me.Server_text.Name = "Server_text"
        Me.Server_text.Size = New System.Drawing.Size(56, 18)
        Me.Server_text.TabIndex = 44
        Me.Server_text.Text = "Source"
        '
        'status
        '
        Me.status.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.status.ForeColor = System.Drawing.Color.Red
        Me.status.Location = New System.Drawing.Point(230, 291)
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(380, 46)
        Me.status.TabIndex = 43
        Me.status.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'delete_btn
        '
        Me.delete_btn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.delete_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.delete_btn.Image = My.Resources.Resources.delete2
        Me.delete_btn.Location = New System.Drawing.Point(174, 291)
        Me.delete_btn.Name = "delete_btn"
        Me.delete_btn.Size = New System.Drawing.Size(50, 47)
        Me.delete_btn.TabIndex = 5
        Me.delete_btn.TabStop = False
        Me.delete_btn.UseVisualStyleBackColor = True
        '
        'save_btn
        '
        Me.save_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.save_btn.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.save_btn.Image = My.Resources.Resources.disk_blue
        Me.save_btn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.save_btn.Location = New System.Drawing.Point(12, 291)
        Me.save_btn.Name = "save_btn"
        Me.save_btn.Padding = New System.Windows.Forms.Padding(12, 0, 12, 0)
        Me.save_btn.Size = New System.Drawing.Size(156, 47)
        Me.save_btn.TabIndex = 4
        Me.save_btn.Text = "Speichern"
        Me.save_btn.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.save_btn.UseVisualStyleBackColor = True
        '
        'Message
        '
        Me.Message.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Message.Location = New System.Drawing.Point(12, 134)
        Me.Message.Name = "Message"
        Me.Message.Size = New System.Drawing.Size(603, 23)
        Me.Message.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(15, 113)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(278, 18)
        Me.Label2.TabIndex = 50
        Me.Label2.Text = "Message ('*' als Platzhalter)"
        '
        'Timer_status_ausblenden
        '
        '
        'suppress_time
        '
        Me.suppress_time.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.suppress_time.Location = New System.Drawing.Point(12, 184)
        Me.suppress_time.Name = "suppress_time"
        Me.suppress_time.Size = New System.Drawing.Size(194, 23)
        Me.suppress_time.TabIndex = 51
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(15, 163)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(412, 18)
        Me.Label3.TabIndex = 52
        Me.Label3.Text = "nur in der Zeit (hh:mm-hh:mm)"
        '
        'suppress_server
        '
        Me.suppress_server.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.suppress_server.Location = New System.Drawing.Point(12, 240)
        Me.suppress_server.Name = "suppress_server"
        Me.suppress_server.Size = New System.Drawing.Size(603, 23)
        Me.suppress_server.TabIndex = 53
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(15, 219)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(412, 18)
        Me.Label4.TabIndex = 54
        Me.Label4.Text = "nur bei folgenden Servernamen, mit ; trennen"
        '
        'Einstellungen_eventlog_suppress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(622, 346)
        Me.Controls.Add(Me.suppress_server)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.suppress_time)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Message)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.eventcode)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.active)
        Me.Controls.Add(Me.ID)
        Me.Controls.Add(Me.delete_btn)
        Me.Controls.Add(Me.Sourcename)
        Me.Controls.Add(Me.Server_text)
        Me.Controls.Add(Me.status)
        Me.Controls.Add(Me.save_btn)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Einstellungen_eventlog_suppress"
        Me.ShowInTaskbar = False
        Me.Text = "Einstellungen_eventlog_suppress"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents eventcode As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents active As CheckBox
    Friend WithEvents ID As TextBox
    Friend WithEvents delete_btn As Button
    Friend WithEvents Sourcename As TextBox
    Friend WithEvents Server_text As Label
    Friend WithEvents status As Label
    Friend WithEvents save_btn As Button
    Friend WithEvents Message As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Timer_status_ausblenden As Timer
    Friend WithEvents suppress_time As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents suppress_server As TextBox
    Friend WithEvents Label4 As Label
End Class
