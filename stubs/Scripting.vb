' Stand-ins for the Windows Script Host COM classes that the program creates by ProgId
' (Scripting.FileSystemObject, WScript.Network), answered from this machine's file system.
' A Windows path is read the way Mono reads it: backslashes become slashes, \\srv\share -> /srv/share.
Imports System.Runtime.InteropServices

Namespace Scripting

    <ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject

        Friend Shared Function LocalPath(xpath As String) As String
            xpath = xpath.Replace("\", "/")
            If xpath.StartsWith("//") Then xpath = xpath.Substring(1)
            Return xpath
        End Function

        Public Function FileExists(xpath As String) As Boolean
            Return IO.File.Exists(LocalPath(xpath))
        End Function

        Public Function FolderExists(xpath As String) As Boolean
            Return IO.Directory.Exists(LocalPath(xpath))
        End Function

        ' iomode 1 = for reading; format 0 = ANSI.
        Public Function OpenTextFile(xpath As String, iomode As Integer, format As Integer) As TextStream
            ' iomode and format are ignored here: the file is always opened for reading with the
            ' system's default encoding, whereas the real FileSystemObject opens for writing with
            ' iomode 2 or for appending with 8, and reads Unicode with format -1.
            Return New TextStream(New IO.StreamReader(LocalPath(xpath), Text.Encoding.Default))
        End Function

        ' "\\srv\share\dir" -> "\\srv\share", "C:\dir" -> "C:".
        Public Function GetDriveName(xpath As String) As String
            If xpath.StartsWith("\\") Then
                Dim parts() As String = xpath.Substring(2).Split("\"c)
                If parts.Length < 2 Then Return ""
                Return "\\" & parts(0) & "\" & parts(1)
            End If
            If xpath.Length >= 2 AndAlso xpath(1) = ":"c Then Return xpath.Substring(0, 2)
            Return ""
        End Function

        ' The file system that holds the folder: the mount point with the longest matching root.
        Public Function GetDrive(xdrive As String) As Drive
            Dim folder As String = IO.Path.GetFullPath(LocalPath(xdrive)).TrimEnd("/"c) & "/"
            If Not IO.Directory.Exists(folder) Then Throw New IO.DirectoryNotFoundException("Das Laufwerk '" & xdrive & "' wurde nicht gefunden.")
            Dim best As IO.DriveInfo = Nothing
            Dim bestRoot As String = ""
            For Each drive In IO.DriveInfo.GetDrives()
                Dim root As String = drive.RootDirectory.FullName.TrimEnd("/"c) & "/"
                If folder.StartsWith(root) AndAlso root.Length > bestRoot.Length Then
                    best = drive
                    bestRoot = root
                End If
            Next
            Return New Drive(best)
        End Function
    End Class

    ' The two figures of a Scripting.Drive that the program reads.
    Public Class Drive
        Private ReadOnly info As IO.DriveInfo
        Friend Sub New(xdrive As IO.DriveInfo)
            info = xdrive
        End Sub
        Public ReadOnly Property FreeSpace As Double
            Get
                Return info.AvailableFreeSpace
            End Get
        End Property
        Public ReadOnly Property TotalSize As Double
            Get
                Return info.TotalSize
            End Get
        End Property
    End Class

    Public Class TextStream
        Private ReadOnly reader As IO.StreamReader
        Friend Sub New(xreader As IO.StreamReader)
            reader = xreader
        End Sub
        Public ReadOnly Property AtEndOfStream As Boolean
            Get
                If reader.Peek() >= 0 Then Return False
                ' Reaching the end disposes the reader here, while a real TextStream stays open
                ' until Close.
                reader.Dispose()
                Return True
            End Get
        End Property
        Public Function ReadLine() As String
            Return reader.ReadLine()
        End Function
        Public Sub Close()
            reader.Dispose()
        End Sub
    End Class

End Namespace

Namespace WScript
    <ProgId("WScript.Network")>
    Public Class Network
        Public ReadOnly Property ComputerName As String
            Get
                Return Environment.MachineName
            End Get
        End Property
    End Class
End Namespace
