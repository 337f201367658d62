<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Einstellungen_server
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Einstellungen_server))
        Me.status = New System.Windows.Forms.Label()
        Me.Server_name = New System.Windows.Forms.TextBox()
        Me.Server_text = New System.Windows.Forms.Label()
        Me.ID = New System.Windows.Forms.TextBox()
        Me.Timer_status_ausblenden = New System.Windows.Forms.Timer(Me.components)
        Me.active = New System.Windows.Forms.CheckBox()
        Me.delete_btn = New System.Windows.Forms.Button()
        Me.save_btn = New System.Windows.Forms.Button()
        Me.wmi_test_btn = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.logfile_security = New System.Windows.Forms.CheckBox()
        Me.logfile_application = New System.Windows.Forms.CheckBox()
        Me.logfile_system = New System.Windows.Forms.CheckBox()
        Me.logfile_all = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'status
        '
        Me.status.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.status.ForeColor = System.Drawing.Color.Red
        Me.status.Location = New System.Drawing.Point(232, 168)
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(383, 46)
        Me.status.TabIndex = 18
        Me.status.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Server_name
        '
        Me.Server_name.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Server_name.Location = New System.Drawing.Point(73, 46)
        Me.Server_name.Name = "Server_name"
        Me.Server_name.Size = New System.Drawing.Size(154, 23)
        Me.Server_name.TabIndex = 1
        '
        'Server_text
        '
        Me.Server_text.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Server_text.Location = New System.Drawing.Point(11, 51)
        Me.Server_text.Name = "Server_text"
        Me.Server_text.Size = New System.Drawing.Size(56, 18)
        Me.Server_text.TabIndex = 20
        Me.Server_text.Text = "Server"
        '
        'ID
        '
        Me.ID.Location = New System.Drawing.Point(8, 2)
        Me.ID.Name = "ID"
        Me.ID.Size = New System.Drawing.Size(19, 21)
        Me.ID.TabIndex = 34
        Me.ID.Visible = False
        '
        'Timer_status_ausblenden
        '
        '
        'active
        '
        Me.active.AutoSize = True
        Me.active.Cursor = System.Windows.Forms.Cursors.Hand
        Me.active.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.active.Location = New System.Drawing.Point(14, 12)
        Me.active.Name = "active"
        Me.active.Size = New System.Drawing.Size(59, 17)
        Me.active.TabIndex = 0
        Me.active.Text = "aktiv"
        Me.active.UseVisualStyleBackColor = True
        '
        'delete_btn
        '
        Me.delete_btn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.delete_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.delete_btn.Image = My.Resources.Resources.delete2
        Me.delete_btn.Location = New System.Drawing.Point(176, 168)
        Me.delete_btn.Name = "delete_btn"
        Me.delete_btn.Size = New System.Drawing.Size(50, 46)
        Me.delete_btn.TabIndex = 9
        Me.delete_btn.TabStop = False
        Me.delete_btn.UseVisualStyleBackColor = True
        '
        'save_btn
        '
        Me.save_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.save_btn.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.save_btn.Image = My.Resources.Resources.disk_blue
        Me.save_btn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.save_btn.Location = New System.Drawing.Point(14, 168)
        Me.save_btn.Name = "save_btn"
        Me.save_btn.Padding = New System.Windows.Forms.Padding(12, 0, 12, 0)
        Me.save_btn.Size = New System.Drawing.Size(156, 47)
        Me.save_btn.TabIndex = 8
        Me.save_btn.Text = "Speichern"
        Me.save_btn.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.save_btn.UseVisualStyleBackColor = True
        '
        'wmi_test_btn
        '
        Me.wmi_test_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.wmi_test_btn.Image = My.Resources.Resources.about
        Me.wmi_test_btn.Location = New System.Drawing.Point(325, 42)
        Me.wmi_test_btn.Name = "wmi_test_btn"
        Me.wmi_test_btn.Size = New System.Drawing.Size(46, 27)
        Me.wmi_test_btn.TabIndex = 2
        Me.wmi_test_btn.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(251, 47)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 18)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "WMI Test"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.logfile_security)
        Me.GroupBox1.Controls.Add(Me.logfile_application)
        Me.GroupBox1.Controls.Add(Me.logfile_system)
        Me.GroupBox1.Controls.Add(Me.logfile_all)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 92)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(601, 63)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Eventlogs"
        '
        'logfile_security
        '
        Me.logfile_security.AutoSize = True
        Me.logfile_security.Cursor = System.Windows.Forms.Cursors.Hand
        Me.logfile_security.Location = New System.Drawing.Point(464, 28)
        Me.logfile_security.Name = "logfile_security"
        Me.logfile_security.Size = New System.Drawing.Size(73, 17)
        Me.logfile_security.TabIndex = 7
        Me.logfile_security.Text = "Security"
        Me.logfile_security.UseVisualStyleBackColor = True
        '
        'logfile_application
        '
        Me.logfile_application.AutoSize = True
        Me.logfile_application.Cursor = System.Windows.Forms.Cursors.Hand
        Me.logfile_application.Location = New System.Drawing.Point(314, 28)
        Me.logfile_application.Name = "logfile_application"
        Me.logfile_application.Size = New System.Drawing.Size(88, 17)
        Me.logfile_application.TabIndex = 6
        Me.logfile_application.Text = "Application"
        Me.logfile_application.UseVisualStyleBackColor = True
        '
        'logfile_system
        '
        Me.logfile_system.AutoSize = True
        Me.logfile_system.Cursor = System.Windows.Forms.Cursors.Hand
        Me.logfile_system.Location = New System.Drawing.Point(164, 28)
        Me.logfile_system.Name = "logfile_system"
        Me.logfile_system.Size = New System.Drawing.Size(69, 17)
        Me.logfile_system.TabIndex = 5
        Me.logfile_system.Text = "System"
        Me.logfile_system.UseVisualStyleBackColor = True
        '
        'logfile_all
        '
        Me.logfile_all.AutoSize = True
        Me.logfile_all.Checked = True
        Me.logfile_all.CheckState = System.Windows.Forms.CheckState.Checked
        Me.logfile_all.Cursor = System.Windows.Forms.Cursors.Hand
        Me.logfile_all.Location = New System.Drawing.Point(14, 28)
        Me.logfile_all.Name = "logfile_all"
        Me.logfile_all.Size = New System.Drawing.Size(47, 17)
        Me.logfile_all.TabIndex = 4
        Me.logfile_all.Text = "Alle"
        Me.logfile_all.UseVisualStyleBackColor = True
        '
        'Einstellungen_server
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(627, 227)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.wmi_test_btn)
        Me.Controls.Add(Me.active)
        Me.Controls.Add(Me.ID)
        Me.Controls.Add(Me.delete_btn)
        Me.Controls.Add(Me.Server_name)
        Me.Controls.Add(Me.Server_text)
        Me.Controls.Add(Me.status)
        Me.Controls.Add(Me.save_btn)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Einstellungen_server"
        Me.ShowInTaskbar = False
        Me.Text = "Einstellungen_backup"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents status As System.Windows.Forms.Label
    Friend WithEvents save_btn As System.Windows.Forms.Button
    Friend WithEvents Server_name As System.Windows.Forms.TextBox
    Friend WithEvents Server_text As System.Windows.Forms.Label
    Friend WithEvents delete_btn As System.Windows.Forms.Button
    Friend WithEvents ID As System.Windows.Forms.TextBox
    Friend WithEvents Timer_status_ausblenden As System.Windows.Forms.Timer
    Friend WithEvents active As System.Windows.Forms.CheckBox
    Friend WithEvents wmi_test_btn As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents logfile_security As System.Windows.Forms.CheckBox
    Friend WithEvents logfile_application As System.Windows.Forms.CheckBox
    Friend WithEvents logfile_system As System.Windows.Forms.CheckBox
    Friend WithEvents logfile_all As System.Windows.Forms.CheckBox
End Class
