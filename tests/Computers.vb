Imports System.Xml
Imports System.Xml.Linq

''' <summary>
''' WMI computer files for the WMI stand-in, written into the current folder's "wmi" folder, with
''' event times relative to now.
''' </summary>
Module Computers

    ''' <summary>A WMI datetime hours before now, with this machine's offset from UTC.</summary>
    Public Function WmiTime(hours As Double) As String
        Dim time As Date = Now.AddHours(-hours)
        Dim offset As Integer = CInt(TimeZoneInfo.Local.GetUtcOffset(time).TotalMinutes)
        Return Format(time, "yyyyMMddHHmmss") & ".000000" & If(offset < 0, "-", "+") & Format(Math.Abs(offset), "000")
    End Function

    Public Function LogEvent(logfile As String, eventType As Integer, code As Integer, source As String, hours As Double, ParamArray lines() As String) As XElement
        Dim type As String = {"", "Fehler", "Warnung", "Informationen", "Überwachung erfolgreich", "Überwachung gescheitert"}(eventType)
        Return <Win32_NTLogEvent><Logfile><%= logfile %></Logfile><RecordNumber><%= code %></RecordNumber>
                   <EventCode><%= code %></EventCode><SourceName><%= source %></SourceName>
                   <EventType><%= eventType %></EventType><Type><%= type %></Type><Category>0</Category>
                   <ComputerName>srv1</ComputerName><User></User><Message><%= String.Join(vbCrLf, lines) %></Message>
                   <TimeWritten><%= WmiTime(hours) %></TimeWritten></Win32_NTLogEvent>
    End Function

    ''' <summary>Writes wmi/name.xml; line breaks in the messages stay CR LF, as WMI gives them.</summary>
    Public Sub SaveComputer(name As String, ParamArray instances() As XElement)
        IO.Directory.CreateDirectory("wmi")
        Using writer = XmlWriter.Create(IO.Path.Combine("wmi", name & ".xml"), New XmlWriterSettings With {.NewLineHandling = NewLineHandling.Entitize})
            Call <wmi><%= instances %></wmi>.Save(writer)
        End Using
    End Sub

    Public Function OperatingSystem() As XElement
        Return <Win32_OperatingSystem><Caption>Microsoft Windows Server 2019 Standard</Caption>
                   <ServicePackMajorVersion>0</ServicePackMajorVersion><OSArchitecture>64-Bit</OSArchitecture>
                   <LastBootUpTime>20261201063000.000000+060</LastBootUpTime></Win32_OperatingSystem>
    End Function

End Module
