Module Class_h_environment
    ''' <summary>
    ''' The name of this machine.
    ''' </summary>
    Public Function computer() As String
        Return Environment.MachineName
    End Function
End Module
