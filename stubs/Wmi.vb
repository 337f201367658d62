' Stand-in for WMI on the monitored computers: the System.Management types, the "winmgmts:" monikers
' of GetObject and WbemScripting.SWbemDateTime. Each computer is one XML file, <name>.xml, a DataSet
' whose tables are WMI classes (Win32_OperatingSystem, Win32_NTLogEvent, ..., StdRegProv for the
' registry values), in the folder named by the environment variable SERVERSTATUS_WMI (default: the
' folder "wmi" in the current folder). "." and "localhost" are this machine's file. A computer
' without a file cannot be reached. Queries are evaluated for real on the file's tables.
Imports System.Dynamic
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Global.System.Management

    Public Enum ImpersonationLevel
        Impersonate = 3
    End Enum

    Public Enum AuthenticationLevel
        None = 1
        Connect = 2
    End Enum

    Public Class ConnectionOptions
        Public Property Impersonation As ImpersonationLevel
        Public Property Authentication As AuthenticationLevel
    End Class

    Public Class ManagementPath
        Private ReadOnly text As String
        Friend Sub New(xtext As String)
            text = xtext
        End Sub
        Public Overrides Function ToString() As String
            Return text
        End Function
    End Class

    Public Class ManagementScope
        Public ReadOnly Property Path As ManagementPath

        Public Sub New(xpath As String, options As ConnectionOptions)
            Path = New ManagementPath(xpath)
        End Sub

        Public Sub Connect()
            WmiStore.Open(Path.ToString())
        End Sub
    End Class

    Public Class ManagementObjectSearcher
        Private ReadOnly scope As String
        Private ReadOnly query As String

        Public Sub New(xscope As String, xquery As String)
            scope = xscope
            query = xquery
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Return New ManagementObjectCollection(WmiStore.Open(scope).Query(query))
        End Function
    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable

        Private ReadOnly rows As List(Of DataRow)

        Friend Sub New(xrows As List(Of DataRow))
            rows = xrows
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return rows.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return rows.Select(Function(r) New ManagementObject(r)).GetEnumerator()
        End Function
    End Class

    Public Class ManagementObject
        Private ReadOnly row As DataRow

        Friend Sub New(xrow As DataRow)
            row = xrow
        End Sub

        Public Function GetPropertyValue(xname As String) As Object
            Return WmiStore.PropertyValue(row, xname)
        End Function
    End Class

    ''' <summary>One computer's file: its tables, queried with WQL.</summary>
    Friend Class WmiStore
        Friend ReadOnly data As New DataSet
        Friend ReadOnly file As String

        ''' <summary>"\\srv\root\cimv2", "\\srv", "\\.\root\default:StdRegProv" -> the file of srv.</summary>
        Friend Shared Function Open(xpath As String) As WmiStore
            Dim computer As String = xpath.TrimStart("\"c).Split("\"c)(0)
            If computer = "." OrElse computer.Equals("localhost", StringComparison.OrdinalIgnoreCase) Then computer = Environment.MachineName
            Dim folder As String = If(Environment.GetEnvironmentVariable("SERVERSTATUS_WMI"), "wmi")
            If IO.Directory.Exists(folder) Then
                For Each candidate As String In IO.Directory.GetFiles(folder, "*.xml")
                    If IO.Path.GetFileNameWithoutExtension(candidate).Equals(computer, StringComparison.OrdinalIgnoreCase) Then Return New WmiStore(candidate)
                Next
            End If
            Throw New COMException("Der RPC-Server ist nicht verfügbar. (" & computer & ")", &H800706BA)
        End Function

        Private Sub New(xfile As String)
            file = xfile
            data.ReadXml(xfile)
        End Sub

        Friend Shared Function PropertyValue(row As DataRow, xname As String) As Object
            If Not row.Table.Columns.Contains(xname) Then Throw New ManagementException("Nicht gefunden: " & xname)
            Return row(xname)
        End Function

        ''' <summary>
        ''' "select * from CLASS [where ...]" or "Associators of {Win32_LogonSession.LogonId=N} Where
        ''' AssocClass=Win32_LoggedOnUser ..." (the Win32_LoggedOnUser rows of that LogonId).
        ''' </summary>
        Friend Function Query(wql As String) As List(Of DataRow)
            Dim assoc As Match = Regex.Match(wql, "^\s*Associators\s+of\s+\{\w+\.LogonId=""?(\w+)""?\}\s+Where\s+AssocClass\s*=\s*(\w+)", RegexOptions.IgnoreCase)
            If assoc.Success Then Return Rows(assoc.Groups(2).Value, "LogonId = '" & assoc.Groups(1).Value & "'")
            Dim sel As Match = Regex.Match(wql, "^\s*select\s+\*\s+from\s+(\w+)(?:\s+where\s+(.*))?$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not sel.Success Then Throw New ManagementException("Ungültige Abfrage: " & wql)
            Return Rows(sel.Groups(1).Value, Filter(sel.Groups(2).Value))
        End Function

        Private Function Rows(xclass As String, xfilter As String) As List(Of DataRow)
            If Not data.Tables.Contains(xclass) Then Return New List(Of DataRow)
            Return data.Tables(xclass).Select(xfilter).ToList()
        End Function

        ''' <summary>
        ''' WQL condition -> DataTable.Select condition. The file's values are text, so numbers and
        ''' true/false are compared as text too; WQL's \\ and \' escapes become DataTable's quoting.
        ''' </summary>
        Private Shared Function Filter(wql As String) As String
            Dim result As New StringBuilder
            Dim i As Integer = 0
            While i < wql.Length
                Dim c As Char = wql(i)
                If c = "'"c OrElse c = """"c Then
                    Dim literal As New StringBuilder
                    i += 1
                    While i < wql.Length AndAlso wql(i) <> c
                        If wql(i) = "\"c AndAlso i + 1 < wql.Length Then i += 1
                        literal.Append(wql(i))
                        i += 1
                    End While
                    result.Append("'" & literal.ToString().Replace("'", "''") & "'")
                    i += 1
                Else
                    Dim word As Match = Regex.Match(wql.Substring(i), "^(\d+|true\b|false\b|\w+)", RegexOptions.IgnoreCase)
                    If word.Success AndAlso (Char.IsDigit(c) OrElse word.Value.Equals("true", StringComparison.OrdinalIgnoreCase) OrElse word.Value.Equals("false", StringComparison.OrdinalIgnoreCase)) Then
                        result.Append("'" & word.Value & "'")
                    ElseIf word.Success Then
                        result.Append(word.Value)
                    Else
                        result.Append(c)
                    End If
                    i += Math.Max(word.Length, 1)
                End If
            End While
            Return result.ToString()
        End Function
    End Class

    Public Class ManagementException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace

Namespace WbemScripting

    ''' <summary>SWbemServices of a "winmgmts:" moniker.</summary>
    Public Class SWbemServices
        Private ReadOnly store As Management.WmiStore

        Friend Sub New(xstore As Management.WmiStore)
            store = xstore
        End Sub

        ' The program reads the result's Count and goes through it with For Each, as a list allows.
        Public Function ExecQuery(wql As String) As List(Of SWbemObject)
            Return store.Query(wql).Select(Function(r) New SWbemObject(store, r)).ToList()
        End Function
    End Class

    ''' <summary>
    ''' One WMI object for late binding: objItem.Eventcode reads a property (Mono's binder asks
    ''' TryInvokeMember for it); objItem.SetDefaultPrinter() makes this printer the only default and
    ''' writes the computer's file.
    ''' </summary>
    Public Class SWbemObject
        Inherits DynamicObject

        Private ReadOnly store As Management.WmiStore
        Private ReadOnly row As DataRow

        Friend Sub New(xstore As Management.WmiStore, xrow As DataRow)
            store = xstore
            row = xrow
        End Sub

        Public Overrides Function TryGetMember(binder As GetMemberBinder, ByRef result As Object) As Boolean
            result = Management.WmiStore.PropertyValue(row, binder.Name)
            Return True
        End Function

        Public Overrides Function TryInvokeMember(binder As InvokeMemberBinder, args() As Object, ByRef result As Object) As Boolean
            If binder.Name.Equals("SetDefaultPrinter", StringComparison.OrdinalIgnoreCase) Then
                For Each printer As DataRow In row.Table.Rows
                    printer("Default") = If(printer Is row, "true", "false")
                Next
                store.data.WriteXml(store.file)
                result = 0
            Else
                result = Management.WmiStore.PropertyValue(row, binder.Name)
            End If
            Return True
        End Function
    End Class

    ''' <summary>StdRegProv: the registry values are rows (key, name, value) of table StdRegProv.</summary>
    Public Class StdRegProv
        Private ReadOnly store As Management.WmiStore

        Friend Sub New(xstore As Management.WmiStore)
            store = xstore
        End Sub

        Public Function GetStringValue(hive As Long, key As String, name As String, ByRef value As String) As Integer
            Dim found = store.Query("select * from StdRegProv where key = '" & key.Replace("\", "\\") & "' and name = '" & name & "'")
            If found.Count = 0 Then Return 1
            value = found(0)("value").ToString()
            Return 0
        End Function
    End Class

    ''' <summary>A WMI datetime (yyyyMMddHHmmss.ffffff+UUU, UUU = minutes from UTC) as local time.</summary>
    <ProgId("WbemScripting.SWbemDateTime")>
    Public Class SWbemDateTime
        Public Property Value As String

        Public Function GetVarDate() As Date
            Dim time As Date = Date.ParseExact(Value.Substring(0, 14), "yyyyMMddHHmmss", CultureInfo.InvariantCulture)
            Dim offset As Integer = CInt(Value.Substring(21))
            Return Date.SpecifyKind(time.AddMinutes(-offset), DateTimeKind.Utc).ToLocalTime()
        End Function
    End Class

End Namespace

Public Module WmiMoniker
    ''' <summary>
    ''' GetObject("winmgmts:{...}!\\srv\root\cimv2") -> SWbemServices of srv; "...:StdRegProv" -> its
    ''' registry provider. Other paths go to Interaction.GetObject.
    ''' </summary>
    Public Function GetObject(xpath As String) As Object
        If Not xpath.StartsWith("winmgmts:", StringComparison.OrdinalIgnoreCase) Then Return Interaction.GetObject(xpath)
        Dim target As String = xpath.Substring(xpath.IndexOf("!"c) + 1)
        Dim store = Global.System.Management.WmiStore.Open(target)
        If target.EndsWith(":StdRegProv", StringComparison.OrdinalIgnoreCase) Then Return New WbemScripting.StdRegProv(store)
        Return New WbemScripting.SWbemServices(store)
    End Function
End Module
