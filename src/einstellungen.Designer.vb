<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class einstellungen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(einstellungen))
        Me.SMTP_Server = New System.Windows.Forms.TextBox()
        Me.SMTP_Server_text = New System.Windows.Forms.Label()
        Me.SMTP_from_text = New System.Windows.Forms.Label()
        Me.SMTP_from = New System.Windows.Forms.TextBox()
        Me.SMTP_cc_text = New System.Windows.Forms.Label()
        Me.SMTP_cc = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SMTP_to = New System.Windows.Forms.TextBox()
        Me.mail_user_text = New System.Windows.Forms.Label()
        Me.smtp_user = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.smtp_pwd = New System.Windows.Forms.TextBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.server_new_btn = New System.Windows.Forms.Button()
        Me.server_datagridview = New System.Windows.Forms.DataGridView()
        Me.bearbeiten = New System.Windows.Forms.DataGridViewImageColumn()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Server = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.logfile_all = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.logfile_System = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.logfile_Application = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.logfile_Security = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Aktiv = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.server_laufwerke_DataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewImageColumn2 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Server1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Drive = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Free_space_GB = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewCheckBoxColumn1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.AuditFailureIsError = New System.Windows.Forms.CheckBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Eventlog_supress_DataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewImageColumn3 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Code = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Message = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewCheckBoxColumn2 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.LoggedOnUser = New System.Windows.Forms.CheckBox()
        Me.Audit_AD = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.File_Create_only = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.File_Create = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.mail_rows_max = New System.Windows.Forms.TextBox()
        Me.Mail_Subject = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.SMTP_SSL = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SMTP_Server_Port = New System.Windows.Forms.TextBox()
        Me.status = New System.Windows.Forms.Label()
        Me.Mail_test_btn = New System.Windows.Forms.Button()
        Me.save_btn = New System.Windows.Forms.Button()
        Me.Timer_status_ausblenden = New System.Windows.Forms.Timer(Me.components)
        Me.DataGridViewImageColumn1 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewImageColumn4 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.server_datagridview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.server_laufwerke_DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        CType(Me.Eventlog_supress_DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SMTP_Server
        '
        Me.SMTP_Server.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMTP_Server.Location = New System.Drawing.Point(14, 42)
        Me.SMTP_Server.Name = "SMTP_Server"
        Me.SMTP_Server.Size = New System.Drawing.Size(176, 23)
        Me.SMTP_Server.TabIndex = 1
        '
        'SMTP_Server_text
        '
        Me.SMTP_Server_text.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMTP_Server_text.Location = New System.Drawing.Point(14, 21)
        Me.SMTP_Server_text.Name = "SMTP_Server_text"
        Me.SMTP_Server_text.Size = New System.Drawing.Size(176, 21)
        Me.SMTP_Server_text.TabIndex = 2
        Me.SMTP_Server_text.Text = "SMTP Server"
        '
        'SMTP_from_text
        '
        Me.SMTP_from_text.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMTP_from_text.Location = New System.Drawing.Point(14, 76)
        Me.SMTP_from_text.Name = "SMTP_from_text"
        Me.SMTP_from_text.Size = New System.Drawing.Size(176, 21)
        Me.SMTP_from_text.TabIndex = 4
        Me.SMTP_from_text.Text = "From (eMail-Adresse)"
        '
        'SMTP_from
        '
        Me.SMTP_from.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMTP_from.Location = New System.Drawing.Point(14, 97)
        Me.SMTP_from.Name = "SMTP_from"
        Me.SMTP_from.Size = New System.Drawing.Size(325, 23)
        Me.SMTP_from.TabIndex = 6
        '
        'SMTP_cc_text
        '
        Me.SMTP_cc_text.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMTP_cc_text.Location = New System.Drawing.Point(14, 138)
        Me.SMTP_cc_text.Name = "SMTP_cc_text"
        Me.SMTP_cc_text.Size = New System.Drawing.Size(518, 21)
        Me.SMTP_cc_text.TabIndex = 6
        Me.SMTP_cc_text.Text = "CC (optional, eMail-Adressen mit ; trennen)"
        '
        'SMTP_cc
        '
        Me.SMTP_cc.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMTP_cc.Location = New System.Drawing.Point(14, 159)
        Me.SMTP_cc.Name = "SMTP_cc"
        Me.SMTP_cc.Size = New System.Drawing.Size(669, 23)
        Me.SMTP_cc.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(356, 76)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(176, 21)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "To (eMail-Adresse)"
        '
        'SMTP_to
        '
        Me.SMTP_to.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMTP_to.Location = New System.Drawing.Point(356, 97)
        Me.SMTP_to.Name = "SMTP_to"
        Me.SMTP_to.Size = New System.Drawing.Size(325, 23)
        Me.SMTP_to.TabIndex = 7
        '
        'mail_user_text
        '
        Me.mail_user_text.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mail_user_text.Location = New System.Drawing.Point(303, 21)
        Me.mail_user_text.Name = "mail_user_text"
        Me.mail_user_text.Size = New System.Drawing.Size(207, 21)
        Me.mail_user_text.TabIndex = 10
        Me.mail_user_text.Text = "User (SMTP Server)"
        '
        'smtp_user
        '
        Me.smtp_user.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.smtp_user.Location = New System.Drawing.Point(303, 42)
        Me.smtp_user.Name = "smtp_user"
        Me.smtp_user.Size = New System.Drawing.Size(223, 23)
        Me.smtp_user.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(535, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(157, 21)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Password (SMTP Server)"
        '
        'smtp_pwd
        '
        Me.smtp_pwd.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.smtp_pwd.Location = New System.Drawing.Point(535, 42)
        Me.smtp_pwd.Name = "smtp_pwd"
        Me.smtp_pwd.Size = New System.Drawing.Size(146, 23)
        Me.smtp_pwd.TabIndex = 5
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(10, 10)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(725, 437)
        Me.TabControl1.TabIndex = 15
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.server_new_btn)
        Me.TabPage1.Controls.Add(Me.server_datagridview)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(717, 408)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Server"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'server_new_btn
        '
        Me.server_new_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.server_new_btn.Image = Global.ServerStatus.My.Resources.Resources.document_add
        Me.server_new_btn.Location = New System.Drawing.Point(16, 13)
        Me.server_new_btn.Name = "server_new_btn"
        Me.server_new_btn.Size = New System.Drawing.Size(35, 25)
        Me.server_new_btn.TabIndex = 1
        Me.server_new_btn.UseVisualStyleBackColor = True
        '
        'server_datagridview
        '
        Me.server_datagridview.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.server_datagridview.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.bearbeiten, Me.ID, Me.Server, Me.logfile_all, Me.logfile_System, Me.logfile_Application, Me.logfile_Security, Me.Aktiv})
        Me.server_datagridview.Location = New System.Drawing.Point(16, 37)
        Me.server_datagridview.Name = "server_datagridview"
        Me.server_datagridview.Size = New System.Drawing.Size(684, 354)
        Me.server_datagridview.TabIndex = 0
        '
        'bearbeiten
        '
        Me.bearbeiten.FillWeight = 20.0!
        Me.bearbeiten.Frozen = True
        Me.bearbeiten.HeaderText = ""
        Me.bearbeiten.Image = Global.ServerStatus.My.Resources.Resources.document_edit
        Me.bearbeiten.Name = "bearbeiten"
        Me.bearbeiten.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.bearbeiten.ToolTipText = "Eintrag bearbeiten"
        Me.bearbeiten.Width = 25
        '
        'ID
        '
        Me.ID.DataPropertyName = "ID"
        Me.ID.HeaderText = "ID"
        Me.ID.Name = "ID"
        Me.ID.Visible = False
        '
        'Server
        '
        Me.Server.DataPropertyName = "Server_name"
        Me.Server.HeaderText = "Server"
        Me.Server.Name = "Server"
        Me.Server.Width = 160
        '
        'logfile_all
        '
        Me.logfile_all.DataPropertyName = "logfile_all"
        Me.logfile_all.HeaderText = "All"
        Me.logfile_all.Name = "logfile_all"
        Me.logfile_all.Width = 70
        '
        'logfile_System
        '
        Me.logfile_System.DataPropertyName = "logfile_System"
        Me.logfile_System.HeaderText = "System"
        Me.logfile_System.Name = "logfile_System"
        Me.logfile_System.Width = 70
        '
        'logfile_Application
        '
        Me.logfile_Application.DataPropertyName = "logfile_Application"
        Me.logfile_Application.HeaderText = "Application"
        Me.logfile_Application.Name = "logfile_Application"
        Me.logfile_Application.Width = 70
        '
        'logfile_Security
        '
        Me.logfile_Security.DataPropertyName = "logfile_Security"
        Me.logfile_Security.HeaderText = "Security"
        Me.logfile_Security.Name = "logfile_Security"
        Me.logfile_Security.Width = 70
        '
        'Aktiv
        '
        Me.Aktiv.DataPropertyName = "active"
        Me.Aktiv.HeaderText = "Aktiv"
        Me.Aktiv.Name = "Aktiv"
        Me.Aktiv.Width = 50
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Button1)
        Me.TabPage3.Controls.Add(Me.server_laufwerke_DataGridView)
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(717, 408)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Laufwerke"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.Image = Global.ServerStatus.My.Resources.Resources.document_add
        Me.Button1.Location = New System.Drawing.Point(16, 13)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(35, 25)
        Me.Button1.TabIndex = 3
        Me.Button1.UseVisualStyleBackColor = True
        '
        'server_laufwerke_DataGridView
        '
        Me.server_laufwerke_DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.server_laufwerke_DataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewImageColumn2, Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.Server1, Me.Drive, Me.Free_space_GB, Me.DataGridViewCheckBoxColumn1})
        Me.server_laufwerke_DataGridView.Location = New System.Drawing.Point(16, 37)
        Me.server_laufwerke_DataGridView.Name = "server_laufwerke_DataGridView"
        Me.server_laufwerke_DataGridView.Size = New System.Drawing.Size(684, 353)
        Me.server_laufwerke_DataGridView.TabIndex = 2
        '
        'DataGridViewImageColumn2
        '
        Me.DataGridViewImageColumn2.FillWeight = 20.0!
        Me.DataGridViewImageColumn2.Frozen = True
        Me.DataGridViewImageColumn2.HeaderText = ""
        Me.DataGridViewImageColumn2.Image = Global.ServerStatus.My.Resources.Resources.document_edit
        Me.DataGridViewImageColumn2.Name = "DataGridViewImageColumn2"
        Me.DataGridViewImageColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewImageColumn2.ToolTipText = "Eintrag bearbeiten"
        Me.DataGridViewImageColumn2.Width = 25
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "ID"
        Me.DataGridViewTextBoxColumn1.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn1.Name = "ID"
        Me.DataGridViewTextBoxColumn1.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "UNC_Pfad"
        Me.DataGridViewTextBoxColumn2.HeaderText = "UNC"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 160
        '
        'Server1
        '
        Me.Server1.DataPropertyName = "Server"
        Me.Server1.HeaderText = "Server"
        Me.Server1.Name = "Server1"
        '
        'Drive
        '
        Me.Drive.DataPropertyName = "Drive"
        Me.Drive.HeaderText = "Drive"
        Me.Drive.Name = "Drive"
        Me.Drive.Width = 50
        '
        'Free_space_GB
        '
        Me.Free_space_GB.DataPropertyName = "free_space_GB"
        Me.Free_space_GB.HeaderText = "GB"
        Me.Free_space_GB.Name = "Free_space_GB"
        Me.Free_space_GB.ToolTipText = "freier Speicher"
        '
        'DataGridViewCheckBoxColumn1
        '
        Me.DataGridViewCheckBoxColumn1.DataPropertyName = "active"
        Me.DataGridViewCheckBoxColumn1.HeaderText = "Aktiv"
        Me.DataGridViewCheckBoxColumn1.Name = "DataGridViewCheckBoxColumn1"
        Me.DataGridViewCheckBoxColumn1.Width = 50
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.AuditFailureIsError)
        Me.TabPage4.Controls.Add(Me.Button2)
        Me.TabPage4.Controls.Add(Me.Eventlog_supress_DataGridView)
        Me.TabPage4.Location = New System.Drawing.Point(4, 25)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(717, 408)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Suppress"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'AuditFailureIsError
        '
        Me.AuditFailureIsError.AutoSize = True
        Me.AuditFailureIsError.Cursor = System.Windows.Forms.Cursors.Hand
        Me.AuditFailureIsError.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AuditFailureIsError.Location = New System.Drawing.Point(16, 385)
        Me.AuditFailureIsError.Name = "AuditFailureIsError"
        Me.AuditFailureIsError.Size = New System.Drawing.Size(312, 17)
        Me.AuditFailureIsError.TabIndex = 41
        Me.AuditFailureIsError.Text = "Audit Failure (Security Eventlog) als Fehler werten"
        Me.AuditFailureIsError.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button2.Image = Global.ServerStatus.My.Resources.Resources.document_add
        Me.Button2.Location = New System.Drawing.Point(16, 13)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(35, 25)
        Me.Button2.TabIndex = 3
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Eventlog_supress_DataGridView
        '
        Me.Eventlog_supress_DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Eventlog_supress_DataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewImageColumn3, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.Code, Me.Message, Me.DataGridViewCheckBoxColumn2})
        Me.Eventlog_supress_DataGridView.Location = New System.Drawing.Point(16, 37)
        Me.Eventlog_supress_DataGridView.Name = "Eventlog_supress_DataGridView"
        Me.Eventlog_supress_DataGridView.Size = New System.Drawing.Size(686, 330)
        Me.Eventlog_supress_DataGridView.TabIndex = 2
        '
        'DataGridViewImageColumn3
        '
        Me.DataGridViewImageColumn3.FillWeight = 20.0!
        Me.DataGridViewImageColumn3.Frozen = True
        Me.DataGridViewImageColumn3.HeaderText = ""
        Me.DataGridViewImageColumn3.Image = Global.ServerStatus.My.Resources.Resources.document_edit
        Me.DataGridViewImageColumn3.Name = "DataGridViewImageColumn3"
        Me.DataGridViewImageColumn3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewImageColumn3.ToolTipText = "Eintrag bearbeiten"
        Me.DataGridViewImageColumn3.Width = 25
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "ID"
        Me.DataGridViewTextBoxColumn3.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn3.Name = "ID"
        Me.DataGridViewTextBoxColumn3.Visible = False
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.DataPropertyName = "Sourcename"
        Me.DataGridViewTextBoxColumn4.HeaderText = "Source"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 160
        '
        'Code
        '
        Me.Code.DataPropertyName = "eventcode"
        Me.Code.HeaderText = "Code"
        Me.Code.Name = "Code"
        '
        'Message
        '
        Me.Message.DataPropertyName = "Message"
        Me.Message.HeaderText = "Message"
        Me.Message.Name = "Message"
        Me.Message.Width = 330
        '
        'DataGridViewCheckBoxColumn2
        '
        Me.DataGridViewCheckBoxColumn2.DataPropertyName = "active"
        Me.DataGridViewCheckBoxColumn2.HeaderText = "Aktiv"
        Me.DataGridViewCheckBoxColumn2.Name = "DataGridViewCheckBoxColumn2"
        Me.DataGridViewCheckBoxColumn2.Width = 50
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.LoggedOnUser)
        Me.TabPage2.Controls.Add(Me.Audit_AD)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.File_Create_only)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.File_Create)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.mail_rows_max)
        Me.TabPage2.Controls.Add(Me.Mail_Subject)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.SMTP_SSL)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.SMTP_Server_Port)
        Me.TabPage2.Controls.Add(Me.status)
        Me.TabPage2.Controls.Add(Me.SMTP_Server)
        Me.TabPage2.Controls.Add(Me.SMTP_Server_text)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.SMTP_from)
        Me.TabPage2.Controls.Add(Me.smtp_pwd)
        Me.TabPage2.Controls.Add(Me.SMTP_from_text)
        Me.TabPage2.Controls.Add(Me.mail_user_text)
        Me.TabPage2.Controls.Add(Me.SMTP_cc)
        Me.TabPage2.Controls.Add(Me.smtp_user)
        Me.TabPage2.Controls.Add(Me.SMTP_cc_text)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.SMTP_to)
        Me.TabPage2.Controls.Add(Me.Mail_test_btn)
        Me.TabPage2.Controls.Add(Me.save_btn)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(717, 408)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "eMail, div."
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'LoggedOnUser
        '
        Me.LoggedOnUser.AutoSize = True
        Me.LoggedOnUser.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LoggedOnUser.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LoggedOnUser.Location = New System.Drawing.Point(14, 306)
        Me.LoggedOnUser.Name = "LoggedOnUser"
        Me.LoggedOnUser.Size = New System.Drawing.Size(156, 17)
        Me.LoggedOnUser.TabIndex = 28
        Me.LoggedOnUser.Text = "Anmeldungen auflisten"
        Me.LoggedOnUser.UseVisualStyleBackColor = True
        '
        'Audit_AD
        '
        Me.Audit_AD.AutoSize = True
        Me.Audit_AD.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Audit_AD.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Audit_AD.Location = New System.Drawing.Point(283, 306)
        Me.Audit_AD.Name = "Audit_AD"
        Me.Audit_AD.Size = New System.Drawing.Size(243, 17)
        Me.Audit_AD.TabIndex = 29
        Me.Audit_AD.Text = "AD (Active Directory) Events auflisten"
        Me.Audit_AD.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(517, 265)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(197, 21)
        Me.Label9.TabIndex = 29
        Me.Label9.Text = "kein Mail, nur Datei erstellen"
        '
        'File_Create_only
        '
        Me.File_Create_only.AutoSize = True
        Me.File_Create_only.Cursor = System.Windows.Forms.Cursors.Hand
        Me.File_Create_only.Location = New System.Drawing.Point(496, 265)
        Me.File_Create_only.Name = "File_Create_only"
        Me.File_Create_only.Size = New System.Drawing.Size(15, 14)
        Me.File_Create_only.TabIndex = 27
        Me.File_Create_only.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(388, 265)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(103, 21)
        Me.Label8.TabIndex = 27
        Me.Label8.Text = "Datei erstellen"
        '
        'File_Create
        '
        Me.File_Create.AutoSize = True
        Me.File_Create.Cursor = System.Windows.Forms.Cursors.Hand
        Me.File_Create.Location = New System.Drawing.Point(367, 265)
        Me.File_Create.Name = "File_Create"
        Me.File_Create.Size = New System.Drawing.Size(15, 14)
        Me.File_Create.TabIndex = 26
        Me.File_Create.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(70, 265)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(178, 21)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "max. Anzahl Events auflisten"
        '
        'mail_rows_max
        '
        Me.mail_rows_max.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mail_rows_max.Location = New System.Drawing.Point(14, 260)
        Me.mail_rows_max.Name = "mail_rows_max"
        Me.mail_rows_max.Size = New System.Drawing.Size(50, 23)
        Me.mail_rows_max.TabIndex = 24
        '
        'Mail_Subject
        '
        Me.Mail_Subject.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Mail_Subject.Location = New System.Drawing.Point(14, 212)
        Me.Mail_Subject.Name = "Mail_Subject"
        Me.Mail_Subject.Size = New System.Drawing.Size(477, 23)
        Me.Mail_Subject.TabIndex = 23
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(14, 190)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(279, 21)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "Subject (eMail Betreff, optional)"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(526, 218)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(103, 21)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "Testmail senden"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SMTP_SSL
        '
        Me.SMTP_SSL.AutoSize = True
        Me.SMTP_SSL.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SMTP_SSL.Location = New System.Drawing.Point(262, 47)
        Me.SMTP_SSL.Name = "SMTP_SSL"
        Me.SMTP_SSL.Size = New System.Drawing.Size(15, 14)
        Me.SMTP_SSL.TabIndex = 3
        Me.SMTP_SSL.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(257, 21)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(36, 21)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "SSL"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(206, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 21)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Port"
        '
        'SMTP_Server_Port
        '
        Me.SMTP_Server_Port.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMTP_Server_Port.Location = New System.Drawing.Point(206, 42)
        Me.SMTP_Server_Port.Name = "SMTP_Server_Port"
        Me.SMTP_Server_Port.Size = New System.Drawing.Size(36, 23)
        Me.SMTP_Server_Port.TabIndex = 2
        '
        'status
        '
        Me.status.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.status.ForeColor = System.Drawing.Color.Red
        Me.status.Location = New System.Drawing.Point(167, 346)
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(514, 46)
        Me.status.TabIndex = 16
        Me.status.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Mail_test_btn
        '
        Me.Mail_test_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Mail_test_btn.Image = Global.ServerStatus.My.Resources.Resources.mail
        Me.Mail_test_btn.Location = New System.Drawing.Point(635, 212)
        Me.Mail_test_btn.Name = "Mail_test_btn"
        Me.Mail_test_btn.Size = New System.Drawing.Size(46, 27)
        Me.Mail_test_btn.TabIndex = 9
        Me.Mail_test_btn.UseVisualStyleBackColor = True
        '
        'save_btn
        '
        Me.save_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.save_btn.Image = Global.ServerStatus.My.Resources.Resources.disk_blue
        Me.save_btn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.save_btn.Location = New System.Drawing.Point(14, 346)
        Me.save_btn.Name = "save_btn"
        Me.save_btn.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.save_btn.Size = New System.Drawing.Size(130, 47)
        Me.save_btn.TabIndex = 10
        Me.save_btn.Text = "Speichern"
        Me.save_btn.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.save_btn.UseVisualStyleBackColor = True
        '
        'Timer_status_ausblenden
        '
        '
        'DataGridViewImageColumn1
        '
        Me.DataGridViewImageColumn1.FillWeight = 20.0!
        Me.DataGridViewImageColumn1.Frozen = True
        Me.DataGridViewImageColumn1.HeaderText = ""
        Me.DataGridViewImageColumn1.Name = "DataGridViewImageColumn1"
        Me.DataGridViewImageColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewImageColumn1.ToolTipText = "Eintrag bearbeiten"
        Me.DataGridViewImageColumn1.Width = 25
        '
        'DataGridViewImageColumn4
        '
        Me.DataGridViewImageColumn4.FillWeight = 20.0!
        Me.DataGridViewImageColumn4.Frozen = True
        Me.DataGridViewImageColumn4.HeaderText = ""
        Me.DataGridViewImageColumn4.Image = Global.ServerStatus.My.Resources.Resources.document_edit
        Me.DataGridViewImageColumn4.Name = "DataGridViewImageColumn4"
        Me.DataGridViewImageColumn4.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewImageColumn4.ToolTipText = "Eintrag bearbeiten"
        Me.DataGridViewImageColumn4.Width = 25
        '
        'einstellungen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(744, 459)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "einstellungen"
        Me.ShowInTaskbar = False
        Me.Text = "Einstellungen"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.server_datagridview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        CType(Me.server_laufwerke_DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        CType(Me.Eventlog_supress_DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SMTP_Server As TextBox
    Friend WithEvents SMTP_Server_text As Label
    Friend WithEvents SMTP_from_text As Label
    Friend WithEvents SMTP_from As TextBox
    Friend WithEvents SMTP_cc_text As Label
    Friend WithEvents SMTP_cc As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents SMTP_to As TextBox
    Friend WithEvents mail_user_text As Label
    Friend WithEvents smtp_user As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents smtp_pwd As TextBox
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents save_btn As Button
    Friend WithEvents status As Label
    Friend WithEvents Timer_status_ausblenden As Timer
    Friend WithEvents server_datagridview As DataGridView
    Friend WithEvents server_new_btn As Button
    Friend WithEvents DataGridViewImageColumn1 As DataGridViewImageColumn
    Friend WithEvents Label3 As Label
    Friend WithEvents SMTP_Server_Port As TextBox
    Friend WithEvents SMTP_SSL As CheckBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Mail_test_btn As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents Button1 As Button
    Friend WithEvents server_laufwerke_DataGridView As DataGridView
    Friend WithEvents Button2 As Button
    Friend WithEvents Eventlog_supress_DataGridView As DataGridView
    Friend WithEvents DataGridViewImageColumn3 As DataGridViewImageColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents Code As DataGridViewTextBoxColumn
    Friend WithEvents Message As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewCheckBoxColumn2 As DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewImageColumn4 As DataGridViewImageColumn
    Friend WithEvents DataGridViewImageColumn2 As DataGridViewImageColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents Server1 As DataGridViewTextBoxColumn
    Friend WithEvents Drive As DataGridViewTextBoxColumn
    Friend WithEvents Free_space_GB As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewCheckBoxColumn1 As DataGridViewCheckBoxColumn
    Friend WithEvents bearbeiten As DataGridViewImageColumn
    Friend WithEvents ID As DataGridViewTextBoxColumn
    Friend WithEvents Server As DataGridViewTextBoxColumn
    Friend WithEvents logfile_all As DataGridViewCheckBoxColumn
    Friend WithEvents logfile_System As DataGridViewCheckBoxColumn
    Friend WithEvents logfile_Application As DataGridViewCheckBoxColumn
    Friend WithEvents logfile_Security As DataGridViewCheckBoxColumn
    Friend WithEvents Aktiv As DataGridViewCheckBoxColumn
    Friend WithEvents AuditFailureIsError As CheckBox
    Friend WithEvents Mail_Subject As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents mail_rows_max As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents File_Create_only As CheckBox
    Friend WithEvents Label8 As Label
    Friend WithEvents File_Create As CheckBox
    Friend WithEvents Audit_AD As CheckBox
    Friend WithEvents LoggedOnUser As CheckBox
End Class
