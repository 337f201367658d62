' Pulls single fields out of the German-language text of event log messages by locating fixed
' labels with InStr and cutting out the text between them. Most functions narrow the text in three
' steps. They find a section label, sometimes chosen by the event code, and drop everything before
' it. They then find the field label inside that section and take the text up to the next label.
' The username, SID and DN readers pass their result through Class_ServerStatus helpers, and the
' username reader falls back to the SID reader when the name is "-". Each function catches its own
' exceptions and returns "none" or an empty string instead of throwing.
Partial Module allgemein

    ''' <summary>
    ''' Returns the "Kontoname:" value of a section picked by the event code: "Neues Konto:" for
    ''' 4720, "Zielkonto:" for the listed account codes, "Mitglied:" otherwise. Example for 4722
    ''' with "Zielkonto: Sicherheits-ID: S Kontoname: anna Kontodomäne: X": the section cut leaves
    ''' "Sicherheits-ID: S Kontoname: anna Kontodomäne: X", the name cut leaves "anna Kontodomäne:
    ''' X", and Left up to position 5 then Trim gives "anna".
    ''' </summary>
    Public Function einlesen_eventlog_AD_username(xmessage As String, xeventcode As Integer) As String
        Dim Message As String = xmessage
        Dim Suchstring As String = "Mitglied:"
        Dim UserName As String = ""
        Dim Suchposition As Integer = 0
        Try
            Select Case xeventcode
                Case 4720
                    Suchstring = "Neues Konto:"
                Case 4622, 4722, 4723, 4724, 4725, 4726, 4738
                    Suchstring = "Zielkonto:"
                Case Else
                    Suchstring = "Mitglied:"
            End Select
            ' InStr is 1-based and returns 0 when the label is absent; each missed label leaves
            ' UserName empty rather than raising.
            Suchposition = InStr(Message, Suchstring)
            If Suchposition > 0 Then
                ' Mid from the position just after the label drops the label itself, and Trim
                ' removes the leading blank so the next search starts at real text.
                Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                ' All three branches pick the same label, so every code reads "Kontoname:";
                ' searching only the trimmed text skips any occurrence that comes before the
                ' section label.
                Select Case xeventcode
                    Case 4720
                        Suchstring = "Kontoname:"
                    Case 4738
                        Suchstring = "Kontoname:"
                    Case Else
                        Suchstring = "Kontoname:"
                End Select
                Suchposition = InStr(Message, Suchstring)
                If Suchposition > 0 Then
                    Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                    Select Case xeventcode
                        Case 4720
                            Suchstring = "Kontodomäne:"
                        Case 4622, 4722, 4723, 4724, 4725, 4726, 4738
                            Suchstring = "Kontodomäne:"
                        Case Else
                            ' The leading space makes this end label match only where a blank
                            ' precedes "Gruppe:".
                            Suchstring = " Gruppe:"
                    End Select
                    Suchposition = InStr(Message, Suchstring)
                    If Suchposition > 0 Then
                        ' Left up to Suchposition - 1 keeps only the text before the end label.
                        UserName = Trim(Left(Message, Suchposition - 1))
                    End If
                End If
            End If

            ' A name of "-" is replaced by the section's security ID from
            ' einlesen_eventlog_AD_SID, which has already passed it through SID_replace once
            ' before the call below.
            If UserName = "-" Then
                UserName = einlesen_eventlog_AD_SID(xmessage, xeventcode)
            End If
            ' Runs on every path, including an empty name when a label was missing; if the helper
            ' throws, the Catch returns "none".
            Dim cServerStatus As New Class_ServerStatus
            UserName = cServerStatus.SID_replace(UserName, False)

            einlesen_eventlog_AD_username = UserName
        Catch ex As Exception
            ' Any exception, whether from the string calls or from Class_ServerStatus, yields the
            ' literal "none".
            einlesen_eventlog_AD_username = "none"
        End Try
    End Function

    ''' <summary>
    ''' Returns the "Sicherheits-ID:" value of the target section, ending at the next "Kontoname:".
    ''' The sections are those of einlesen_eventlog_AD_username: 4720 looks under "Neues Konto:",
    ''' the account codes under "Zielkonto:", every other code under "Mitglied:".
    ''' </summary>
    Public Function einlesen_eventlog_AD_SID(xmessage As String, xeventcode As Integer) As String
        Dim Message As String = xmessage
        Dim Suchstring As String = "Mitglied:"
        Dim SID As String = ""
        Dim Suchposition As Integer = 0
        Try
            Select Case xeventcode
                Case 4720
                    Suchstring = "Neues Konto:"
                Case 4622, 4722, 4723, 4724, 4725, 4726, 4738
                    Suchstring = "Zielkonto:"
                Case Else
                    Suchstring = "Mitglied:"
            End Select
            Suchposition = InStr(Message, Suchstring)
            If Suchposition > 0 Then
                Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                Select Case xeventcode
                    ' A Select Case with only Case Else always picks the same label, so the event
                    ' code matters only for the section choice above.
                    Case Else
                        Suchstring = "Sicherheits-ID:"
                End Select
                Suchposition = InStr(Message, Suchstring)
                If Suchposition > 0 Then
                    Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                    Select Case xeventcode
                        Case Else
                            Suchstring = "Kontoname:"
                    End Select
                    Suchposition = InStr(Message, Suchstring)
                    If Suchposition > 0 Then
                        SID = Trim(Left(Message, Suchposition - 1))
                    End If
                End If
            End If

            ' Unlike the username reader, the value goes to SID_replace with True; an empty SID
            ' from a missed label is passed along as well.
            Dim cServerStatus As New Class_ServerStatus
            SID = cServerStatus.SID_replace(SID, True)

            einlesen_eventlog_AD_SID = SID
        Catch ex As Exception
            einlesen_eventlog_AD_SID = "none"
        End Try
    End Function

    ''' <summary>
    ''' Reads the "DN:" value under "Objekt:", ending at "GUID:", then hands it to GUID_replace;
    ''' every Select Case here has only Case Else, so the event code never changes a label.
    ''' </summary>
    Public Function einlesen_eventlog_AD_DN(xmessage As String, xeventcode As Integer) As String
        Dim Message As String = xmessage
        Dim Suchstring As String = "Objekt:"
        Dim DN As String = ""
        Dim Suchposition As Integer = 0
        Try
            Select Case xeventcode
                Case Else
                    Suchstring = "Objekt:"
            End Select
            Suchposition = InStr(Message, Suchstring)
            If Suchposition > 0 Then
                Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                Select Case xeventcode
                    Case Else
                        Suchstring = "DN:"
                End Select
                Suchposition = InStr(Message, Suchstring)
                If Suchposition > 0 Then
                    Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                    Select Case xeventcode
                        Case Else
                            Suchstring = "GUID:"
                    End Select
                    Suchposition = InStr(Message, Suchstring)
                    If Suchposition > 0 Then
                        DN = Trim(Left(Message, Suchposition - 1))
                    End If
                End If
            End If

            Dim cServerStatus As New Class_ServerStatus
            DN = cServerStatus.GUID_replace(DN, True)

            einlesen_eventlog_AD_DN = DN
        Catch ex As Exception
            einlesen_eventlog_AD_DN = "none"
        End Try
    End Function

    ''' <summary>
    ''' Reads the "Klasse:" value under "Objekt:", ending at "Attribut:" for 5136 and at "Vorgang:"
    ''' for every other code. Unlike the username, SID and DN readers, the result is returned
    ''' without a Class_ServerStatus call.
    ''' </summary>
    Public Function einlesen_eventlog_AD_Class(xmessage As String, xeventcode As Integer) As String
        Dim Message As String = xmessage
        Dim Suchstring As String = "Objekt:"
        Dim Classname As String = ""
        Dim Suchposition As Integer = 0
        Try
            Select Case xeventcode
                Case Else
                    Suchstring = "Objekt:"
            End Select
            Suchposition = InStr(Message, Suchstring)
            If Suchposition > 0 Then
                Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                Select Case xeventcode
                    Case Else
                        Suchstring = "Klasse:"
                End Select
                Suchposition = InStr(Message, Suchstring)
                If Suchposition > 0 Then
                    Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                    Select Case xeventcode
                        Case 5136
                            Suchstring = "Attribut:"
                        Case Else
                            Suchstring = "Vorgang:"
                    End Select
                    Suchposition = InStr(Message, Suchstring)
                    If Suchposition > 0 Then
                        Classname = Trim(Left(Message, Suchposition - 1))
                    End If
                End If
            End If

            einlesen_eventlog_AD_Class = Classname
        Catch ex As Exception
            einlesen_eventlog_AD_Class = "none"
        End Try
    End Function


    ''' <summary>
    ''' Reads the text between "Attribut:" and "Vorgang:" after the first "Klasse:"; the "Objekt:"
    ''' start value is overwritten before use, so no "Objekt:" label is needed.
    ''' </summary>
    Public Function einlesen_eventlog_AD_DS_Attribute(xmessage As String, xeventcode As Integer) As String
        Dim Message As String = xmessage
        Dim Suchstring As String = "Objekt:"
        Dim Attribute As String = ""
        Dim Suchposition As Integer = 0
        Try
            Select Case xeventcode
                Case Else
                    Suchstring = "Klasse:"
            End Select
            Suchposition = InStr(Message, Suchstring)
            If Suchposition > 0 Then
                Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                Select Case xeventcode
                    Case Else
                        Suchstring = "Attribut:"
                End Select
                Suchposition = InStr(Message, Suchstring)
                If Suchposition > 0 Then
                    Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                    Select Case xeventcode
                        Case Else
                            Suchstring = "Vorgang:"
                    End Select
                    Suchposition = InStr(Message, Suchstring)
                    If Suchposition > 0 Then
                        Attribute = Trim(Left(Message, Suchposition - 1))
                    End If
                End If
            End If

            einlesen_eventlog_AD_DS_Attribute = Attribute
        Catch ex As Exception
            einlesen_eventlog_AD_DS_Attribute = "none"
        End Try
    End Function

    ''' <summary>
    ''' Walks a fixed list of attribute labels in order and returns the first whose value is not
    ''' "-", as the label, a colon, a space and the value. For example, "Anzeigename: Anna" comes
    ''' back when "SAM-Kontoname:" shows "-" and "Anzeigename:" shows Anna. It returns "" when
    ''' "Geänderte Attribute:" or any label in the chain is missing.
    ''' </summary>
    Public Function einlesen_eventlog_AD_Attribut(xmessage As String, xeventcode As Integer) As String
        Dim Message As String = xmessage
        Dim Suchstring As String = "Geänderte Attribute:"
        ' The list order must match the order of the labels in the message, because each search
        ' runs only on the text left after the previous label; a label listed out of order is not
        ' found and the function returns "".
        Dim Value_allow As String = "SAM-Kontoname;Anzeigename;Benutzerprinzipalname;Stammverzeichnis;Stammlaufwerk;Skriptpfad;Profilpfad;Benutzerarbeitsstationen;Letzte Kennwortänderung;Konto gültig bis;Primäre Gruppen - ID;Darf delegieren an;Alter Benutzerkontensteuerungswert;Neuer Benutzerkontensteuerungswert;Benutzerkontensteuerung;Benutzerparameter;SID-Verlauf;Anmeldezeiten;"
        Dim Value_allow_array() As String = Split(Value_allow, ";")
        Dim Attribute As String = ""
        Dim Suchposition As Integer = 0
        ' The trailing semicolon makes Split produce an empty last element, index 18 after the 18
        ' names. UBound - 1 therefore gives 17, the index of "Anmeldezeiten", and the loop never
        ' searches for a bare ":".
        Dim Anz As Integer = UBound(Value_allow_array) - 1
        Try
            Suchposition = InStr(Message, Suchstring)
            If Suchposition = 0 Then
                einlesen_eventlog_AD_Attribut = ""
                Exit Function
            End If
            Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
        Catch ex As Exception
        End Try

        ' An exception in the first block is swallowed and the loop then runs on the full message.
        Try
            For i As Integer = 0 To Anz
                Select Case xeventcode
                    Case Else
                        Suchstring = Value_allow_array(i) & ":"
                End Select
                ' One missing label ends the whole walk with "", even if later labels would have
                ' values.
                Suchposition = InStr(Message, Suchstring)
                If Suchposition = 0 Then
                    einlesen_eventlog_AD_Attribut = ""
                    Exit Function
                End If
                Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                Select Case xeventcode
                    Case Else
                        ' The last name has no successor in the list, so its value ends at
                        ' "Weitere Informationen:".
                        If i = Anz Then
                            Suchstring = "Weitere Informationen:"
                        Else
                            Suchstring = Value_allow_array(i + 1) & ":"
                        End If

                End Select
                ' Message is advanced only past label i, not past label i + 1, because the next
                ' iteration searches for that label itself.
                Suchposition = InStr(Message, Suchstring)
                If Suchposition = 0 Then
                    einlesen_eventlog_AD_Attribut = ""
                    Exit Function
                End If
                ' Message still starts at the current value, so Left up to the next label isolates
                ' it; tabs and line breaks inside a multi-line value are removed, not turned into
                ' spaces.
                Dim value As String = Left(Message, Suchposition - 1)
                value = Trim(value)
                value = Replace(value, vbTab, "")
                value = Replace(value, vbCrLf, "")
                value = Replace(value, vbCr, "")
                ' Values of "-" are skipped and the loop moves on to the next label.
                If value <> "-" Then
                    einlesen_eventlog_AD_Attribut = Value_allow_array(i) & ": " & value
                    Exit Function
                End If
            Next
        Catch ex As Exception
            einlesen_eventlog_AD_Attribut = ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the "Kontoname:" value under "Antragsteller:", ending at "Kontodomäne:", with no
    ''' SID_replace call; a missed label gives "" rather than "none".
    ''' </summary>
    Public Function einlesen_eventlog_AD_Subject_username(xmessage As String, xeventcode As Integer) As String
        Dim Message As String = xmessage
        Dim Suchstring As String = "Antragsteller:"
        Dim UserName As String = ""
        Dim Suchposition As Integer = 0
        Try

            Suchstring = "Antragsteller:"

            Suchposition = InStr(Message, Suchstring)
            If Suchposition > 0 Then
                Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))

                Suchstring = "Kontoname:"

                Suchposition = InStr(Message, Suchstring)
                If Suchposition > 0 Then
                    Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                    Suchstring = "Kontodomäne:"
                    Suchposition = InStr(Message, Suchstring)
                    If Suchposition > 0 Then
                        UserName = Trim(Left(Message, Suchposition - 1))
                    End If
                End If
            End If

            einlesen_eventlog_AD_Subject_username = UserName
        Catch ex As Exception
            einlesen_eventlog_AD_Subject_username = "none"
        End Try
    End Function

    ''' <summary>
    ''' Returns the text between "Gruppenname:" and "Gruppendomäne:" after the first "Gruppe:";
    ''' "Gruppenname:" does not contain "Gruppe:", so the section search cannot stop on the name
    ''' label.
    ''' </summary>
    Public Function einlesen_eventlog_AD_groupname(xmessage As String, xeventcode As Integer) As String
        Dim Message As String = xmessage
        Dim Suchstring As String = "Gruppe:"
        Dim groupName As String = ""
        Dim Suchposition As Integer = 0
        Try

            Suchstring = "Gruppe:"

            Suchposition = InStr(Message, Suchstring)
            If Suchposition > 0 Then
                Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))

                Suchstring = "Gruppenname:"

                Suchposition = InStr(Message, Suchstring)
                If Suchposition > 0 Then
                    Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                    Suchstring = "Gruppendomäne:"
                    Suchposition = InStr(Message, Suchstring)
                    If Suchposition > 0 Then
                        groupName = Trim(Left(Message, Suchposition - 1))
                    End If
                End If
            End If


            einlesen_eventlog_AD_groupname = groupName
        Catch ex As Exception
            einlesen_eventlog_AD_groupname = "none"
        End Try
    End Function


    ''' <summary>
    ''' Unlike the AD readers, this takes only the first blank-delimited word after the label, so a
    ''' name with spaces is cut short, apart from the "Lokaler Dienst" case handled below.
    ''' </summary>
    Public Function einlesen_eventlog_security_username(xmessage As String, xeventcode As Integer) As String
        Dim Message As String = xmessage
        Dim Suchstring As String = "Kontoname:"
        Dim UserName As String = ""
        Dim Suchposition As Integer = 0
        Try

            ' Code 2 never sets Suchposition, so it returns "none" whether or not the message
            ' contains "connection from ". Code 4625 takes the last "Kontoname:" via InStrRev,
            ' 4776 reads "Anmeldekonto:", and other codes read the first "Kontoname:".
            Select Case xeventcode
                Case 2
                    If InStr(xmessage, "connection from ") > 0 Then
                        einlesen_eventlog_security_username = "none"
                        Exit Function
                    End If
                Case 4625
                    Suchposition = InStrRev(Message, Suchstring)
                Case 4776
                    Suchstring = "Anmeldekonto:"
                    Suchposition = InStr(Message, Suchstring)
                Case Else
                    Suchposition = InStr(Message, Suchstring)
            End Select

            If Suchposition > 0 Then
                Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                ' The first blank ends the name; if the value is the last text with no blank after
                ' it, UserName stays empty and becomes "none".
                Suchposition = InStr(Message, " ")
                If Suchposition > 0 Then
                    UserName = Trim(Left(Message, Suchposition))
                    ' For "Lokaler Dienst Kontodomäne: ..." the blank is at 8, so Left(Message,
                    ' 15) is "Lokaler Dienst " and trims to the full two-word name. The first word
                    ' after "Prozessname:" is then appended in parentheses.
                    If UserName = "Lokaler" Then
                        If Trim(Left(Message, Suchposition + 7)) = "Lokaler Dienst" Then
                            UserName = "Lokaler Dienst"
                            Suchstring = "Prozessname:"
                            Suchposition = InStr(Message, Suchstring)
                            Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                            Suchposition = InStr(Message, " ")
                            If Suchposition > 0 Then
                                UserName = UserName & " (" & Trim(Left(Message, Suchposition)) & ")"
                            End If
                        End If
                    End If
                End If
            End If

            ' An empty account value leaves the next label as the first word, so "Kontodomäne:"
            ' and "-" both count as no name, and every empty result becomes "none".
            If Trim(UserName) = "Kontodomäne:" Then
                UserName = ""
            End If
            If Trim(UserName) = "-" Then
                UserName = ""
            End If
            If Trim(UserName) = "" Then
                UserName = "none"
            End If
            einlesen_eventlog_security_username = UserName
        Catch ex As Exception
            einlesen_eventlog_security_username = "none"
        End Try
    End Function

    ''' <summary>
    ''' Returns the first blank-delimited word after "Kontodomäne:", using the last occurrence for
    ''' 4625 as the username reader does. It returns "" rather than "none" on failure and keeps "-"
    ''' as it is.
    ''' </summary>
    Public Function einlesen_eventlog_security_domainname(xmessage As String, xeventcode As Integer) As String
        Dim Message As String = xmessage
        Dim Suchstring As String = "Kontodomäne:"
        Dim DomainName As String = ""
        Dim Suchposition As Integer = 0
        Try

            Select Case xeventcode
                Case 4625
                    Suchposition = InStrRev(Message, Suchstring)
                Case Else
                    Suchposition = InStr(Message, Suchstring)
            End Select

            If Suchposition > 0 Then
                Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                Suchposition = InStr(Message, " ")
                If Suchposition > 0 Then
                    DomainName = Trim(Left(Message, Suchposition))
                End If
            End If

            einlesen_eventlog_security_domainname = DomainName
        Catch ex As Exception
            einlesen_eventlog_security_domainname = ""
        End Try
    End Function

End Module
