Option Strict Off
Option Explicit On
Imports System.Drawing.Printing
Imports System.Management
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Runtime.CompilerServices

Partial Module allgemein

#Region "        allgemeine funktionen für agent und masterserver"
    ''' <summary>
    ''' Tries the label lookups in a fixed order and returns the first non-empty value, with "-"
    ''' counting as empty. Each lookup catches its own errors, so a failure moves on to the next
    ''' one.
    ''' </summary>
    Public Function einlesen_eventlog_security_computername(xmessage As String, xeventcode As Integer, xpc As String) As String
        Dim w_result As String
        Dim ymessage As String
        Dim y_suchen As String
        Dim x_wert As String
        Dim zähler As Integer

        Try

            w_result = ""
            ymessage = xmessage
            y_suchen = "Kontoname:"
            x_wert = ""
            zähler = 0

            If xeventcode = 2 Then
                y_suchen = "connection from"
                Try
                    zähler = InStr(ymessage, y_suchen)
                    If zähler > 0 Then
                        ymessage = Trim(Mid(ymessage, zähler + Len(y_suchen)))
                        zähler = InStr(ymessage, ":")
                        If zähler > 0 Then
                            x_wert = Trim(Left(ymessage, zähler - 1))
                        End If
                    End If
                    If x_wert <> "" Then
                        w_result = x_wert
                        Return w_result
                    End If
                Catch ex As Exception
                    x_wert = ""
                End Try
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ymessage = xmessage
            If xeventcode = 6273 Then
                y_suchen = "Clientanzeigenname:"
                Try
                    zähler = InStr(ymessage, y_suchen)
                    If zähler > 0 Then
                        ymessage = Trim(Mid(ymessage, zähler + Len(y_suchen)))
                        ' Everything up to the next colon, without the next field's label, the
                        ' last word before that colon, is returned, trimmed.
                        zähler = InStr(ymessage, ":")
                        If zähler > 0 Then
                            x_wert = Trim(Left(ymessage, zähler - 1))
                            If InStrRev(x_wert, " ") > 0 Then x_wert = Trim(Left(x_wert, InStrRev(x_wert, " ")))
                        End If
                    End If
                    If x_wert <> "" Then
                        w_result = x_wert
                        Return w_result
                    End If

                Catch ex As Exception
                    x_wert = ""
                End Try
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            y_suchen = "Clientadresse:"
            ymessage = xmessage
            Select Case xeventcode
                Case 4768, 4769
                    Try
                        zähler = InStr(ymessage, y_suchen)
                        If zähler > 0 Then
                            ymessage = Trim(Mid(ymessage, zähler + Len(y_suchen)))
                            zähler = InStr(ymessage, " ")
                            If zähler > 0 Then
                                ' Left keeps the space at zähler, which Trim then removes.
                                x_wert = Trim(Left(ymessage, zähler))
                            End If
                        End If

                        If Trim(x_wert) = "-" Then x_wert = ""
                        If x_wert <> "" Then
                            x_wert = x_wert & "->" & xpc
                            w_result = x_wert
                            Return w_result
                        End If

                    Catch ex As Exception
                        x_wert = ""
                    End Try

            End Select

            y_suchen = "Arbeitsstationsname:"
            ymessage = xmessage
            Try
                Select Case xeventcode
                    Case 4625
                        ' For 4625 the last occurrence of the label is used, not the first.
                        zähler = InStrRev(ymessage, y_suchen)
                    Case Else
                        zähler = InStr(ymessage, y_suchen)
                End Select
                If zähler > 0 Then
                    ymessage = Trim(Mid(ymessage, zähler + Len(y_suchen)))
                    ' The value ends at the first space after the label. If no space follows it,
                    ' nothing is taken.
                    zähler = InStr(ymessage, " ")
                    If zähler > 0 Then
                        x_wert = Trim(Left(ymessage, zähler))
                        If Trim(x_wert) = "-" Then x_wert = ""
                    End If

                    If x_wert <> "" Then
                        If xeventcode = 4625 Then
                            Dim xk_name As String
                            y_suchen = "Quellnetzwerkadresse:"
                            ymessage = xmessage
                            zähler = InStr(ymessage, y_suchen)
                            If zähler > 0 Then
                                ymessage = Trim(Mid(ymessage, zähler + Len(y_suchen)))
                                zähler = InStr(ymessage, " ")
                                If zähler > 0 Then
                                    xk_name = Trim(Left(ymessage, zähler))
                                    If Trim(xk_name) = "-" Then xk_name = ""

                                    If xk_name <> "" Then
                                        x_wert = x_wert & " (" & xk_name & ")"
                                    End If
                                End If
                            End If
                        End If

                    End If
                End If
                If Trim(x_wert) = "-" Then x_wert = ""
                If x_wert <> "" Then
                    w_result = x_wert
                    Return w_result
                End If

            Catch ex As Exception
                x_wert = ""
            End Try


            ' "Arbeitsstationsname:" does not contain "Arbeitsstation:", so this is a separate
            ' label. It is tried only after the name lookup found nothing.
            y_suchen = "Arbeitsstation:"
            ymessage = xmessage
            Try
                Select Case xeventcode
                    Case 4625
                        zähler = InStrRev(ymessage, y_suchen)
                        If zähler > 0 Then
                            ymessage = Trim(Mid(ymessage, zähler + Len(y_suchen)))
                            zähler = InStr(ymessage, " ")
                            If zähler > 0 Then
                                x_wert = Trim(Left(ymessage, zähler))
                            End If
                        End If
                        If Trim(x_wert) = "-" Then x_wert = ""
                        If x_wert <> "" Then
                            w_result = x_wert
                            Return w_result
                        End If

                    Case Else
                        zähler = InStr(ymessage, y_suchen)
                        If zähler > 0 Then
                            ymessage = Trim(Mid(ymessage, zähler + Len(y_suchen)))
                            zähler = InStr(ymessage, " ")
                            If zähler > 0 Then
                                x_wert = Trim(Left(ymessage, zähler))
                            End If
                        End If

                        If Trim(x_wert) = "-" Then x_wert = ""
                        If x_wert <> "" Then
                            w_result = x_wert
                            Return w_result
                        End If

                End Select

            Catch ex As Exception
                x_wert = ""
            End Try


            y_suchen = "Kontoname:"
            ymessage = xmessage
            Try
                Select Case xeventcode
                    Case 5061, 4673
                        ' For 5061 and 4673 the domain label is read instead of the account name.
                        y_suchen = "Kontodomäne:"
                        zähler = InStr(ymessage, y_suchen)

                    Case 4674
                        ' 4674 ignores the message and parses a built string, so the result is the
                        ' first word of xpc. The trailing " tmp" supplies the space the cut needs.
                        ' Example: xpc "SRV1" gives "SRV1". An empty xpc leaves only "tmp", which
                        ' has no space, so this lookup finds nothing.
                        ymessage = " Kontoname: " & xpc & " tmp"
                        zähler = InStr(ymessage, y_suchen)

                    Case 4625
                        zähler = InStrRev(ymessage, y_suchen)

                    Case Else
                        zähler = InStr(ymessage, y_suchen)
                End Select

                If zähler > 0 Then
                    ymessage = Trim(Mid(ymessage, zähler + Len(y_suchen)))
                    zähler = InStr(ymessage, " ")
                    If zähler > 0 Then
                        x_wert = Trim(Left(ymessage, zähler))
                    End If
                End If

                ' When the account name is blank, the next label becomes the first word after it,
                ' so that label is dropped rather than returned.
                If Trim(x_wert) = "Kontodomäne:" Then x_wert = ""
                If Trim(x_wert) = "-" Then x_wert = ""
                If x_wert <> "" Then
                    w_result = x_wert
                    Return w_result
                End If

            Catch ex As Exception
                x_wert = ""
            End Try


            '##################################

            x_wert = "none"
            ' When nothing is found, 4625 still reports xpc as "none->" & xpc. All other events
            ' return "none".
            If xeventcode = 4625 Then
                x_wert = "none->" & xpc
            End If
            w_result = x_wert

            Return w_result

        Catch ex As Exception
            ' After a logged error the function ends without a Return, so it returns Nothing, not
            ' "none".
            h_write_log_text(" einlesen_eventlog_security_computername(): " & Err.Description)
        End Try
    End Function


#End Region

End Module
