Module Class_h_form_controls
    ''' <summary>
    ''' The control named xname anywhere on xform (inside tabs and group boxes too), case ignored;
    ''' Nothing if there is none.
    ''' </summary>
    Public Function control_get_by_name(xform As Control, xname As String) As Control
        For Each xcontrol As Control In xform.Controls
            If LCase(xcontrol.Name) = LCase(xname) Then Return xcontrol
            Dim xinner As Control = control_get_by_name(xcontrol, xname)
            If Not IsNothing(xinner) Then Return xinner
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The control's text, or xdefault when it is empty.
    ''' </summary>
    Public Function textbox_nz(xcontrol As Control, xdefault As String) As String
        If xcontrol.Text = "" Then Return xdefault
        Return xcontrol.Text
    End Function
End Module
