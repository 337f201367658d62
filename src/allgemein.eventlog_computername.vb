' Pulls a computer, address or account name out of the German text of a Windows event log message,
' choosing which labels to search by the numeric event code. One function runs a fixed chain of
' stages, each reading a fresh copy of the message and returning at once when it finds a value
' that is neither empty nor "-". Some results are joined with xpc or a network address. If no
' stage finds anything, the fallback is "none", or "none->" plus xpc for code 4625.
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
    ''' Each stage cuts the text just after its label and takes the value up to the next space or
    ''' colon. A value at the very end of the message, with no space after it, is not found. Each
    ''' stage has its own Try, so an exception only skips that stage and the next one still runs.
    ''' </summary>
    Public Function einlesen_eventlog_security_computername(xmessage As String, xeventcode As Integer, xpc As String) As String
        Dim Message As String
        Dim Suchstring As String
        Dim Computername As String
        Dim Suchposition As Integer

        Try

            Message = xmessage
            Suchstring = "Kontoname:"
            Computername = ""
            Suchposition = 0

            ' For code 2 the value runs from "connection from" up to the first colon. For example,
            ' "connection from host1:1234" gives "host1".
            If xeventcode = 2 Then
                Suchstring = "connection from"
                Try
                    Suchposition = InStr(Message, Suchstring)
                    If Suchposition > 0 Then
                        Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                        Suchposition = InStr(Message, ":")
                        If Suchposition > 0 Then
                            Computername = Trim(Left(Message, Suchposition - 1))
                        End If
                    End If
                    If Computername <> "" Then
                        Return Computername
                    End If
                Catch ex As Exception
                    Computername = ""
                End Try
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Message = xmessage
            If xeventcode = 6273 Then
                Suchstring = "Clientanzeigenname:"
                Try
                    Suchposition = InStr(Message, Suchstring)
                    If Suchposition > 0 Then
                        Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                        ' Everything up to the next colon, without the next field's label, the
                        ' last word before that colon, is returned, trimmed.
                        Suchposition = InStr(Message, ":")
                        If Suchposition > 0 Then
                            Computername = Trim(Left(Message, Suchposition - 1))
                            ' Trace: "Clientanzeigenname: PC01 Clientadresse: x" becomes "PC01
                            ' Clientadresse" before the colon. The last space is at position 5, so
                            ' Left(…, 5) gives "PC01 ", which is trimmed to "PC01". If the text
                            ' holds no space, it is kept whole.
                            If InStrRev(Computername, " ") > 0 Then Computername = Trim(Left(Computername, InStrRev(Computername, " ")))
                        End If
                    End If
                    If Computername <> "" Then
                        Return Computername
                    End If

                Catch ex As Exception
                    Computername = ""
                End Try
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            Suchstring = "Clientadresse:"
            Message = xmessage
            ' Only codes 4768 and 4769 read "Clientadresse:". The result is tagged with xpc, so
            ' "Clientadresse: abc Port" gives "abc->" plus xpc.
            Select Case xeventcode
                Case 4768, 4769
                    Try
                        Suchposition = InStr(Message, Suchstring)
                        If Suchposition > 0 Then
                            Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                            Suchposition = InStr(Message, " ")
                            If Suchposition > 0 Then
                                ' Left keeps the space at Suchposition, which Trim then removes.
                                Computername = Trim(Left(Message, Suchposition))
                            End If
                        End If

                        ' A "-" in the message stands for an empty field, so it is treated as
                        ' nothing found and the chain goes on.
                        If Trim(Computername) = "-" Then Computername = ""
                        If Computername <> "" Then
                            Computername = Computername & "->" & xpc
                            Return Computername
                        End If

                    Catch ex As Exception
                        Computername = ""
                    End Try

            End Select

            Suchstring = "Arbeitsstationsname:"
            Message = xmessage
            Try
                ' For 4625 the last "Arbeitsstationsname:" in the message is used. For all other
                ' codes the first one is used.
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
                        Computername = Trim(Left(Message, Suchposition))
                        If Trim(Computername) = "-" Then Computername = ""
                    End If

                    If Computername <> "" Then
                        ' For 4625 the first word after "Quellnetzwerkadresse:" is added in
                        ' parentheses, so "WS1" with "abc" becomes "WS1 (abc)". If that field is
                        ' missing or "-", the name is returned alone.
                        If xeventcode = 4625 Then
                            Dim Netzwerkadresse As String
                            Suchstring = "Quellnetzwerkadresse:"
                            Message = xmessage
                            Suchposition = InStr(Message, Suchstring)
                            If Suchposition > 0 Then
                                Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                                Suchposition = InStr(Message, " ")
                                If Suchposition > 0 Then
                                    Netzwerkadresse = Trim(Left(Message, Suchposition))
                                    If Trim(Netzwerkadresse) = "-" Then Netzwerkadresse = ""

                                    If Netzwerkadresse <> "" Then
                                        Computername = Computername & " (" & Netzwerkadresse & ")"
                                    End If
                                End If
                            End If
                        End If

                    End If
                End If
                If Trim(Computername) = "-" Then Computername = ""
                If Computername <> "" Then
                    Return Computername
                End If

            Catch ex As Exception
                Computername = ""
            End Try


            ' "Arbeitsstation:" does not occur inside "Arbeitsstationsname:", which has an "s"
            ' before the colon, so this stage finds a different label. Its two branches differ
            ' only in InStrRev for 4625 against InStr for other codes.
            Suchstring = "Arbeitsstation:"
            Message = xmessage
            Try
                Select Case xeventcode
                    Case 4625
                        Suchposition = InStrRev(Message, Suchstring)
                        If Suchposition > 0 Then
                            Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                            Suchposition = InStr(Message, " ")
                            If Suchposition > 0 Then
                                Computername = Trim(Left(Message, Suchposition))
                            End If
                        End If
                        If Trim(Computername) = "-" Then Computername = ""
                        If Computername <> "" Then
                            Return Computername
                        End If

                    Case Else
                        Suchposition = InStr(Message, Suchstring)
                        If Suchposition > 0 Then
                            Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                            Suchposition = InStr(Message, " ")
                            If Suchposition > 0 Then
                                Computername = Trim(Left(Message, Suchposition))
                            End If
                        End If

                        If Trim(Computername) = "-" Then Computername = ""
                        If Computername <> "" Then
                            Return Computername
                        End If

                End Select

            Catch ex As Exception
                Computername = ""
            End Try


            Suchstring = "Kontoname:"
            Message = xmessage
            Try
                Select Case xeventcode
                    ' For 5061 and 4673 the value after "Kontodomäne:" is read in place of
                    ' "Kontoname:".
                    Case 5061, 4673
                        Suchstring = "Kontodomäne:"
                        Suchposition = InStr(Message, Suchstring)

                    Case 4674
                        ' For 4674 the message is ignored and a one-field text is built from xpc,
                        ' so the result is xpc's first word. The trailing " tmp" makes sure a
                        ' space follows, so the space search succeeds.
                        Message = " Kontoname: " & xpc & " tmp"
                        Suchposition = InStr(Message, Suchstring)

                    Case 4625
                        Suchposition = InStrRev(Message, Suchstring)

                    Case Else
                        Suchposition = InStr(Message, Suchstring)
                End Select

                If Suchposition > 0 Then
                    Message = Trim(Mid(Message, Suchposition + Len(Suchstring)))
                    Suchposition = InStr(Message, " ")
                    If Suchposition > 0 Then
                        Computername = Trim(Left(Message, Suchposition))
                    End If
                End If

                ' If the account name field is blank, the next word is the following label itself.
                ' For example, "Kontoname: Kontodomäne: X" would give "Kontodomäne:", so that
                ' result is dropped.
                If Trim(Computername) = "Kontodomäne:" Then Computername = ""
                If Trim(Computername) = "-" Then Computername = ""
                If Computername <> "" Then
                    Return Computername
                End If

            Catch ex As Exception
                Computername = ""
            End Try


            '##################################

            Computername = "none"
            If xeventcode = 4625 Then
                Computername = "none->" & xpc
            End If
            Return Computername

        Catch ex As Exception
            ' Only errors outside the stage-level Try blocks reach this point. After logging, the
            ' function ends without a Return, so it gives Nothing instead of "none".
            h_write_log_text(" einlesen_eventlog_security_computername(): " & Err.Description)
        End Try
    End Function


#End Region

End Module
