<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Debug_message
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
        Me.message = New System.Windows.Forms.TextBox()
        Me.Eventcode = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ComputerTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'message
        '
        Me.message.Location = New System.Drawing.Point(14, 18)
        Me.message.Multiline = True
        Me.message.Name = "message"
        Me.message.Size = New System.Drawing.Size(1023, 325)
        Me.message.TabIndex = 0
        '
        'Eventcode
        '
        Me.Eventcode.Location = New System.Drawing.Point(70, 368)
        Me.Eventcode.Name = "Eventcode"
        Me.Eventcode.Size = New System.Drawing.Size(59, 20)
        Me.Eventcode.TabIndex = 1
        Me.Eventcode.Text = "4625"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(157, 368)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(177, 93)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ComputerTextBox
        '
        Me.ComputerTextBox.Location = New System.Drawing.Point(70, 407)
        Me.ComputerTextBox.Name = "ComputerTextBox"
        Me.ComputerTextBox.Size = New System.Drawing.Size(59, 20)
        Me.ComputerTextBox.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(17, 368)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 21)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "EventID"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(17, 406)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 21)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "PC"
        '
        'Debug_message
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1082, 556)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComputerTextBox)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Eventcode)
        Me.Controls.Add(Me.message)
        Me.Name = "Debug_message"
        Me.Text = "Debug_message"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents message As System.Windows.Forms.TextBox
    Friend WithEvents Eventcode As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ComputerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
