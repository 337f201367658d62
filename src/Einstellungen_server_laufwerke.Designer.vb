<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Einstellungen_server_laufwerke
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Einstellungen_server_laufwerke))
        Me.status = New System.Windows.Forms.Label()
        Me.UNC_Pfad = New System.Windows.Forms.TextBox()
        Me.ID = New System.Windows.Forms.TextBox()
        Me.Timer_status_ausblenden = New System.Windows.Forms.Timer(Me.components)
        Me.active = New System.Windows.Forms.CheckBox()
        Me.free_space_GB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.delete_btn = New System.Windows.Forms.Button()
        Me.save_btn = New System.Windows.Forms.Button()
        Me.Typ = New System.Windows.Forms.GroupBox()
        Me.laufwerk_btn = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Drive = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Server = New System.Windows.Forms.TextBox()
        Me.laufwerk_rb = New System.Windows.Forms.RadioButton()
        Me.unc_rb = New System.Windows.Forms.RadioButton()
        Me.Typ.SuspendLayout()
        Me.SuspendLayout()
        '
        'status
        '
        Me.status.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.status.ForeColor = System.Drawing.Color.Red
        Me.status.Location = New System.Drawing.Point(232, 222)
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(374, 46)
        Me.status.TabIndex = 18
        Me.status.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'UNC_Pfad
        '
        Me.UNC_Pfad.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UNC_Pfad.Location = New System.Drawing.Point(107, 16)
        Me.UNC_Pfad.Name = "UNC_Pfad"
        Me.UNC_Pfad.Size = New System.Drawing.Size(132, 23)
        Me.UNC_Pfad.TabIndex = 3
        '
        'ID
        '
        Me.ID.Location = New System.Drawing.Point(8, 2)
        Me.ID.Name = "ID"
        Me.ID.Size = New System.Drawing.Size(19, 21)
        Me.ID.TabIndex = 34
        Me.ID.Visible = False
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
        'free_space_GB
        '
        Me.free_space_GB.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.free_space_GB.Location = New System.Drawing.Point(148, 171)
        Me.free_space_GB.Name = "free_space_GB"
        Me.free_space_GB.Size = New System.Drawing.Size(46, 23)
        Me.free_space_GB.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 176)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(129, 18)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "freier Speicher (GB)"
        '
        'delete_btn
        '
        Me.delete_btn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.delete_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.delete_btn.Image = My.Resources.Resources.delete2
        Me.delete_btn.Location = New System.Drawing.Point(174, 221)
        Me.delete_btn.Name = "delete_btn"
        Me.delete_btn.Size = New System.Drawing.Size(50, 47)
        Me.delete_btn.TabIndex = 10
        Me.delete_btn.TabStop = False
        Me.delete_btn.UseVisualStyleBackColor = True
        '
        'save_btn
        '
        Me.save_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.save_btn.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.save_btn.Image = My.Resources.Resources.disk_blue
        Me.save_btn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.save_btn.Location = New System.Drawing.Point(12, 222)
        Me.save_btn.Name = "save_btn"
        Me.save_btn.Padding = New System.Windows.Forms.Padding(12, 0, 12, 0)
        Me.save_btn.Size = New System.Drawing.Size(156, 47)
        Me.save_btn.TabIndex = 9
        Me.save_btn.Text = "Speichern"
        Me.save_btn.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.save_btn.UseVisualStyleBackColor = True
        '
        'Typ
        '
        Me.Typ.Controls.Add(Me.laufwerk_btn)
        Me.Typ.Controls.Add(Me.Label3)
        Me.Typ.Controls.Add(Me.Drive)
        Me.Typ.Controls.Add(Me.Label2)
        Me.Typ.Controls.Add(Me.Server)
        Me.Typ.Controls.Add(Me.laufwerk_rb)
        Me.Typ.Controls.Add(Me.unc_rb)
        Me.Typ.Controls.Add(Me.UNC_Pfad)
        Me.Typ.Location = New System.Drawing.Point(16, 35)
        Me.Typ.Name = "Typ"
        Me.Typ.Size = New System.Drawing.Size(590, 121)
        Me.Typ.TabIndex = 1
        Me.Typ.TabStop = False
        '
        'laufwerk_btn
        '
        Me.laufwerk_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.laufwerk_btn.Image = My.Resources.Resources.document_view
        Me.laufwerk_btn.Location = New System.Drawing.Point(245, 78)
        Me.laufwerk_btn.Name = "laufwerk_btn"
        Me.laufwerk_btn.Size = New System.Drawing.Size(35, 23)
        Me.laufwerk_btn.TabIndex = 6
        Me.laufwerk_btn.TabStop = False
        Me.laufwerk_btn.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(287, 63)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Laufwerk"
        '
        'Drive
        '
        Me.Drive.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Drive.Location = New System.Drawing.Point(288, 79)
        Me.Drive.Name = "Drive"
        Me.Drive.Size = New System.Drawing.Size(58, 23)
        Me.Drive.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(106, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(91, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Server"
        '
        'Server
        '
        Me.Server.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Server.Location = New System.Drawing.Point(107, 79)
        Me.Server.Name = "Server"
        Me.Server.Size = New System.Drawing.Size(132, 23)
        Me.Server.TabIndex = 5
        '
        'laufwerk_rb
        '
        Me.laufwerk_rb.AutoSize = True
        Me.laufwerk_rb.Cursor = System.Windows.Forms.Cursors.Hand
        Me.laufwerk_rb.Location = New System.Drawing.Point(13, 61)
        Me.laufwerk_rb.Name = "laufwerk_rb"
        Me.laufwerk_rb.Size = New System.Drawing.Size(77, 17)
        Me.laufwerk_rb.TabIndex = 4
        Me.laufwerk_rb.TabStop = True
        Me.laufwerk_rb.Text = "Laufwerk"
        Me.laufwerk_rb.UseVisualStyleBackColor = True
        '
        'unc_rb
        '
        Me.unc_rb.AutoSize = True
        Me.unc_rb.Cursor = System.Windows.Forms.Cursors.Hand
        Me.unc_rb.Location = New System.Drawing.Point(13, 19)
        Me.unc_rb.Name = "unc_rb"
        Me.unc_rb.Size = New System.Drawing.Size(80, 17)
        Me.unc_rb.TabIndex = 2
        Me.unc_rb.TabStop = True
        Me.unc_rb.Text = "UNC-Pfad"
        Me.unc_rb.UseVisualStyleBackColor = True
        '
        'Einstellungen_server_laufwerke
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(627, 281)
        Me.Controls.Add(Me.Typ)
        Me.Controls.Add(Me.free_space_GB)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.active)
        Me.Controls.Add(Me.ID)
        Me.Controls.Add(Me.delete_btn)
        Me.Controls.Add(Me.status)
        Me.Controls.Add(Me.save_btn)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Einstellungen_server_laufwerke"
        Me.ShowInTaskbar = False
        Me.Text = "Einstellungen_backup"
        Me.Typ.ResumeLayout(False)
        Me.Typ.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents status As Label
    Friend WithEvents save_btn As Button
    Friend WithEvents UNC_Pfad As TextBox
    Friend WithEvents delete_btn As Button
    Friend WithEvents ID As TextBox
    Friend WithEvents Timer_status_ausblenden As Timer
    Friend WithEvents active As CheckBox
    Friend WithEvents free_space_GB As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Typ As GroupBox
    Friend WithEvents laufwerk_rb As RadioButton
    Friend WithEvents unc_rb As RadioButton
    Friend WithEvents laufwerk_btn As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents Drive As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Server As TextBox
End Class
