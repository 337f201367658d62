' Fills one row of dt_server with what a remote Windows machine reports over WMI: whether it is
' reachable, the OS name with its release and service pack, the architecture, the last boot time
' and the domain role. If the first dt_einstellungen row enables LoggedOnUser, it also adds rows
' for recent logon sessions to dt_LoggedOnUser. The order of steps is wmi_connect, then a registry
' read through StdRegProv, then Win32_OperatingSystem, Win32_ComputerSystem and
' Win32_LogonSession. Errors go to MiscHelpers.h_write_log_text.
Imports System.Security.AccessControl
Imports Microsoft.Win32
Imports System.IO
Imports System.Reflection
Imports System.Management
Partial Module allgemein


#Region "Server einlesen"
    ''' <summary>
    ''' xrow must be a valid index into dt_server.Rows, because the row is fetched before the Try
    ''' and a bad index throws to the caller.
    ''' </summary>
    Public Sub einlesen_server(xpc As String, xrow As Integer)
        Dim dr As DataRow = dt_server.Rows(xrow)
        Try

            Dim LaufZeitStr As String
            Dim scope As ManagementScope = wmi_connect(xpc)

            ' A null scope from wmi_connect marks the row unreachable, and the If below then skips
            ' every query.
            If IsNothing(scope) Then
                dr.Item("nicht_erreicht") = True
            Else
                dr.Item("nicht_erreicht") = False
            End If

            If dr.Item("nicht_erreicht") = False Then
                Dim betriebssystem_ver As String = ""
                ' Reads the release name from the remote registry through WMI; any failure is
                ' swallowed and leaves betriebssystem_ver empty, so the caption is shown without a
                ' version.
                Try
                    Dim objReg As Object = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & xpc & "\root\default:StdRegProv")
                    Dim strValue As String = ""
                    Dim strKeyPath As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion"
                    Dim strValueName As String = "DisplayVersion"
                    objReg.GetStringValue(RegistryHive.LocalMachine, strKeyPath, strValueName, strValue)
                    ' When DisplayVersion is empty or blank, ReleaseId from the same key is tried
                    ' instead.
                    If Trim(strValue) = "" Then
                        strValue = ""
                        strKeyPath = "SOFTWARE\Microsoft\Windows NT\CurrentVersion"
                        strValueName = "ReleaseId"
                        objReg.GetStringValue(RegistryHive.LocalMachine, strKeyPath, strValueName, strValue)
                    End If
                    betriebssystem_ver = strValue
                Catch ex As Exception

                End Try


                Dim searcher As New ManagementObjectSearcher(scope.Path.ToString, "select * from Win32_OperatingSystem")
                Dim collection As ManagementObjectCollection = searcher.Get
                Dim item As ManagementObject
                ' Each instance overwrites betriebsystem, so the last one returned wins; for
                ' example, caption "X" with version "V" gives "X V".
                For Each item In collection

                    dr.Item("betriebsystem") = item.GetPropertyValue("caption")
                    If betriebssystem_ver <> "" Then
                        dr.Item("betriebsystem") = dr.Item("betriebsystem") & " " & betriebssystem_ver
                    End If

                    Try
                        ' Adds " Service Pack n" only when the value is present and not "0", so a
                        ' major version of 1 gives "X V Service Pack 1".
                        If IsDBNull(item.GetPropertyValue("ServicePackMajorVersion")) = False Then
                            If item.GetPropertyValue("ServicePackMajorVersion") <> "0" Then
                                dr.Item("betriebsystem") = dr.Item("betriebsystem") & " Service Pack " & item.GetPropertyValue("ServicePackMajorVersion")
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                    Try

                        dr.Item("Architektur") = item.GetPropertyValue("OSArchitecture")

                    Catch ex As Exception

                    End Try

                    ' LastBootUpTime is a WMI datetime string laid out as yyyymmddHHMMSS; Mid is
                    ' 1-based, so characters 7-8, 5-6, 1-4, 9-10 and 11-12 become "dd.MM.yyyy
                    ' HH:mm", and seconds and offset are dropped. This block has no own Try, so an
                    ' error here reaches the outer Catch and marks the row unreachable.
                    LaufZeitStr = ""
                    LaufZeitStr = LaufZeitStr & Mid(item.GetPropertyValue("LastBootUpTime"), 7, 2) & "."
                    LaufZeitStr = LaufZeitStr & Mid(item.GetPropertyValue("LastBootUpTime"), 5, 2) & "."
                    LaufZeitStr = LaufZeitStr & Mid(item.GetPropertyValue("LastBootUpTime"), 1, 4) & " "
                    LaufZeitStr = LaufZeitStr & Mid(item.GetPropertyValue("LastBootUpTime"), 9, 2) & ":"
                    LaufZeitStr = LaufZeitStr & Mid(item.GetPropertyValue("LastBootUpTime"), 11, 2)


                    dr.Item("läuft_seit") = LaufZeitStr

                Next

                searcher = New ManagementObjectSearcher(scope.Path.ToString, "select * from Win32_ComputerSystem")
                collection = searcher.Get

                For Each item In collection
                    ' Domain is read first so the role texts can name it; if reading it fails, the
                    ' text shows "Domain ''".
                    Dim domain As String = ""
                    Try
                        domain = item.GetPropertyValue("Domain")
                    Catch ex As Exception

                    End Try

                    Try

                        Dim role = item.GetPropertyValue("DomainRole")

                        ' Roles 4 and 5 both give a DC text; any other value leaves the existing
                        ' DomainRole unchanged.
                        If role = 0 Then
                            dr.Item("DomainRole") = "Workstation (Workgroup)"
                        ElseIf role = 1 Then
                            dr.Item("DomainRole") = "Workstation (Domain '" & domain & "')"
                        ElseIf role = 2 Then
                            dr.Item("DomainRole") = "Server (Workgroup)"
                        ElseIf role = 3 Then
                            dr.Item("DomainRole") = "Member Server (Domain '" & domain & "')"
                        ElseIf role = 4 Then
                            dr.Item("DomainRole") = "DC (Domain '" & domain & "')"
                        ElseIf role = 5 Then
                            dr.Item("DomainRole") = "DC (Domain '" & domain & "')"

                        End If
                    Catch ex As Exception

                    End Try

                Next

                Dim cServerStatus As New Class_ServerStatus
                Dim last_data As String = ""
                Dim imNewSet As Boolean = False
                Dim newUser As String = ""
                ' Date.Today has no time part, so the cutoff is midnight at the start of
                ' yesterday; only sessions that started after it are stored.
                Dim gestern As Date = DateAdd(DateInterval.Day, -1, Date.Today)
                gestern.AddHours(-gestern.Hour)
                gestern.AddMinutes(-gestern.Minute)
                gestern.AddSeconds(-gestern.Second)


                Try
                    ' The whole logon section runs only when the LoggedOnUser setting in the first
                    ' settings row is True.
                    If dt_einstellungen.Rows(0).Item("LoggedOnUser") = True Then
                        searcher = New ManagementObjectSearcher(scope.Path.ToString, "select *  from Win32_LogonSession")

                        collection = searcher.Get


                        For Each item In collection



                            ' Each session's logon type and WMI start time are turned into text
                            ' and a Date by Class_ServerStatus helpers before users are looked up.
                            Dim logonID = item.GetPropertyValue("LogonId")
                            Dim LogonText As String = cServerStatus.logontype_to_text(item.GetPropertyValue("LogonType"))
                            Dim Startzeit As Date = cServerStatus.wmidate_to_date(item.GetPropertyValue("StartTime"))
                            Dim Zeitpunkt = Format(Startzeit, "dd.MM.yyyy HH:mm:ss")

                            Dim count As Integer = 0
                            imNewSet = False
                            Try
                                ' Lists the accounts linked to this session through
                                ' Win32_LoggedOnUser; an error stops the loop, and count keeps the
                                ' number already read.
                                Dim benutzer = New ManagementObjectSearcher(scope.Path.ToString, "Associators of {Win32_LogonSession.LogonId=" & logonID & "} " _
                                          & "Where AssocClass=Win32_LoggedOnUser Role=Dependent").Get


                                For Each wert In benutzer

                                    If IsDBNull(wert.GetPropertyValue("Name")) Then
                                        newUser = "unknown"
                                    Else
                                        newUser = wert.GetPropertyValue("Name")
                                    End If
                                    Dim next_data As String = newUser & " (" & LogonText & "), Logon: " & Zeitpunkt & vbNewLine
                                    ' last_data is declared outside the session loop, so a line
                                    ' equal to the previous one does not set imNewSet; only
                                    ' repeats in a row are suppressed, and newUser ends as the
                                    ' last account read.
                                    If next_data <> last_data Then
                                        imNewSet = True

                                    End If

                                    last_data = next_data



                                    count += 1

                                Next
                            Catch ex As Exception
                            End Try

                            ' A session with no linked account is named by its LogonId, unless its
                            ' type text is "Service"; then imNewSet stays False from the reset
                            ' above, and no row is added.
                            If count = 0 Then


                                If LogonText <> "Service" Then

                                    Dim next_data As String = "LogonID" & item.GetPropertyValue("LogonId") & " (" & LogonText & "), Logon: " & Zeitpunkt & vbNewLine
                                    newUser = "LogonID " & item.GetPropertyValue("LogonId")
                                    If next_data <> last_data Then
                                        imNewSet = True


                                    End If

                                    last_data = next_data
                                End If
                            End If

                            ' A row is added only for a changed entry whose start time is after
                            ' the cutoff.
                            If imNewSet = True Then
                                If Startzeit > gestern Then
                                    Dim drU As DataRow

                                    drU = dt_LoggedOnUser.NewRow

                                    drU.Item("Username") = newUser
                                    drU.Item("computer") = xpc
                                    drU.Item("LogonType") = LogonText
                                    drU.Item("Zeitpunkt") = Startzeit

                                    dt_LoggedOnUser.Rows.Add(drU)
                                End If
                            End If
                        Next
                    End If
                Catch ex As Exception
                    ' A failure here is logged and leaves the sub without marking the server
                    ' unreachable, so the columns written above keep their values.
                    MiscHelpers.h_write_log_text("einlesen_server (" & xpc & "), LoggedOnUser: " & Err.Description)
                    Exit Sub
                End Try


            End If
        Catch ex As Exception
            ' Any other failure marks the server unreachable, even if the scope was obtained, and
            ' columns already set keep their values.
            dr.Item("nicht_erreicht") = True

            MiscHelpers.h_write_log_text(" einlesen_server(" & xpc & "): " & Err.Description)
        End Try
    End Sub

#End Region

End Module
