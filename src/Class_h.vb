''' <summary>
''' General helpers: the error channel that the database helpers and the mail senders fill, the
''' program's name and the pattern search of the AD suppress rules.
''' </summary>
Module Class_h
    ' The reason of the last failure. Callers clear it before a call and read it after.
    Public error_description As String = ""

    Public Function programm_datei() As String
        Return "ServerStatus"
    End Function

    ''' <summary>
    ''' True when every piece of xpattern, split at xseparator, occurs in xtext, in that order when
    ''' xflag is True (as LIKE '%a%b%'), anywhere otherwise. Case is ignored, as in LIKE.
    ''' </summary>
    Public Function instr_array(xtext As String, xpattern As String, xseparator As String, xflag As Boolean) As Boolean
        Dim xpos As Integer = 1
        For Each xteil As String In Split(xpattern, xseparator)
            If Not xflag Then xpos = 1
            If xteil <> "" Then
                xpos = InStr(xpos, xtext, xteil, CompareMethod.Text)
                If xpos = 0 Then Return False
                xpos = xpos + Len(xteil)
            End If
        Next
        Return True
    End Function
End Module
