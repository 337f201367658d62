' Stand-in for the Microsoft Jet OLE DB provider (System.Data.OleDb), which Mono does not implement.
' "Provider=Microsoft.Jet.OLEDB.4.0;Data source=F" opens the file F, a SQLite database, through
' Mono.Data.Sqlite, and the Jet SQL that the program sends is turned into SQLite's. Other providers
' (SQLOLEDB) have no engine here: Open fails with a message saying so.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Public Property ConnectionString As String = ""
        Friend sqlite As SqliteConnection

        Public ReadOnly Property State As ConnectionState
            Get
                If sqlite Is Nothing Then Return ConnectionState.Closed
                Return sqlite.State
            End Get
        End Property

        Public Sub Open()
            Dim provider As String = Regex.Match(ConnectionString, "Provider=([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value
            Dim file As String = Regex.Match(ConnectionString, "Data source=([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value
            If Not provider.Equals("Microsoft.Jet.OLEDB.4.0", StringComparison.OrdinalIgnoreCase) Then
                Throw New InvalidOperationException("Der Provider '" & provider & "' ist auf diesem Rechner nicht verfügbar.")
            End If
            ' Jet opens existing files only; SQLite would create a new, empty one.
            If Not IO.File.Exists(file) Then
                Throw New IO.FileNotFoundException("Die Datei '" & file & "' wurde nicht gefunden.", file)
            End If
            sqlite = New SqliteConnection("Data Source=" & file)
            sqlite.Open()
        End Sub

        Public Sub Close()
            If sqlite IsNot Nothing Then sqlite.Dispose()
            sqlite = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                Close()
            Catch ex As Exception
            End Try
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Friend values As New List(Of Object)

        ' OLE DB parameters are positional ("?"): the name only documents the value.
        Public Sub AddWithValue(name As String, value As Object)
            values.Add(value)
        End Sub
    End Class

    Public Class OleDbCommand
        Public Property Connection As OleDbConnection
        Public Property CommandText As String = ""
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Function ExecuteScalar() As Object
            Using cmd = ToSqlite(CommandText)
                Dim value = cmd.ExecuteScalar()
                If value Is Nothing Then Return DBNull.Value
                Return value
            End Using
        End Function

        Public Function ExecuteNonQuery() As Integer
            ' ALTER TABLE t ALTER col VARCHAR(n): SQLite keeps no lengths, so there is nothing to change.
            If Regex.IsMatch(CommandText, "^\s*ALTER\s+TABLE\s+\w+\s+ALTER\s", RegexOptions.IgnoreCase) Then Return 0
            ' ADD COLUMN x AUTOINCREMENT: an integer column, numbered for the rows already there.
            Dim auto As Match = Regex.Match(CommandText, "^\s*ALTER\s+TABLE\s+(\w+)\s+ADD\s+(?:COLUMN\s+)?(\w+)\s+AUTOINCREMENT\s*$", RegexOptions.IgnoreCase)
            If auto.Success Then
                Using cmd = ToSqlite("ALTER TABLE " & auto.Groups(1).Value & " ADD COLUMN " & auto.Groups(2).Value & " INTEGER")
                    cmd.ExecuteNonQuery()
                End Using
                Using cmd = ToSqlite("UPDATE " & auto.Groups(1).Value & " SET " & auto.Groups(2).Value & " = rowid")
                    Return cmd.ExecuteNonQuery()
                End Using
            End If
            Using cmd = ToSqlite(CommandText)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Friend Function ToSqlite(sql As String) As SqliteCommand
            If Connection Is Nothing OrElse Connection.sqlite Is Nothing Then
                Throw New InvalidOperationException("Die Verbindung zur Datenbank ist nicht geöffnet.")
            End If
            ' Jet's "delete * from t" and a table-qualified column in SET.
            sql = Regex.Replace(sql, "^\s*delete\s+\*\s+from\s", "DELETE FROM ", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "\bSET\s+\w+\.(\w+\s*=)", "SET $1", RegexOptions.IgnoreCase)
            Dim cmd As New SqliteCommand(sql, Connection.sqlite)
            For Each value In Parameters.values
                cmd.Parameters.Add(New SqliteParameter With {.Value = value})
            Next
            Return cmd
        End Function
    End Class

    Public Class OleDbDataAdapter
        Public Property SelectCommand As OleDbCommand

        Public Function Fill(ds As DataSet) As Integer
            Using da As New SqliteDataAdapter(SelectCommand.ToSqlite(SelectCommand.CommandText))
                Return da.Fill(ds)
            End Using
        End Function
    End Class

End Namespace
