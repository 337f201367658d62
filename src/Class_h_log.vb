Module Class_h_log
    ''' <summary>
    ''' Writes one entry to each target whose flag is set: the Windows event log (as an error or
    ''' information) and the program's error.log. There is no log table in the database, so xtable
    ''' has no target.
    ''' </summary>
    Public Sub write_log(xeventlog As Boolean, xfile As Boolean, xtable As Boolean, xerror As Boolean, xfunction As String, xinfo As String, xmessage As String)
        Dim xtext As String = xfunction & ", " & xinfo & ": " & xmessage
        Try
            If xeventlog Then EventLog.WriteEntry(programm_datei(), xtext, If(xerror, EventLogEntryType.Error, EventLogEntryType.Information))
        Catch ex As Exception
        End Try
        If xfile Then MiscHelpers.h_write_log_text(xtext)
    End Sub
End Module
