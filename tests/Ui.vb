Imports System.Reflection

''' <summary>Works the program's windows as a user does.</summary>
Module Ui

    ''' <summary>Cancels the countdown, opens the settings window with its button and goes to a tab.</summary>
    Public Sub OpenSettings(Optional tab As String = "TabPage2")
        MainForm.Button1.PerformClick()
        MainForm.einstellungen_btn.PerformClick()
        f_einstellungen.TabControl1.SelectedTab = control_get_by_name(f_einstellungen, tab)
        Application.DoEvents()
    End Sub

    ''' <summary>A click on a grid cell, as the mouse gives it.</summary>
    Public Sub ClickCell(grid As DataGridView, column As Integer, row As Integer)
        GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, {New DataGridViewCellEventArgs(column, row)})
        Application.DoEvents()
    End Sub

    ''' <summary>Ticks a check box or radio button that has the focus, as a click does.</summary>
    Public Sub Tick(box As Control, value As Boolean)
        box.FindForm().Activate()
        box.Focus()
        Application.DoEvents()
        CallByName(box, "Checked", CallType.Let, value)
    End Sub

    ''' <summary>
    ''' Answers the next message box with the button of that text; the function returned gives its
    ''' message, or its title where the message is not to be had.
    ''' </summary>
    Public Function Answer(button As String) As Func(Of String)
        Dim question As String = ""
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each box As Form In Application.OpenForms
                                       For Each control As Control In box.Controls
                                           If TypeOf control Is Button AndAlso control.Text = button Then
                                               timer.Stop()
                                               Dim text = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                               question = If(text Is Nothing, box.Text, CStr(text.GetValue(box)))
                                               CType(control, Button).PerformClick()
                                               Return
                                           End If
                                       Next
                                   Next
                               End Sub
        timer.Start()
        Return Function() question
    End Function

End Module
