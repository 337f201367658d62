Imports System.Data.OleDb

Module DatabaseHelpers
    Public Function GetDataTable(xsql As String) As DataTable
        'SQL an die DB senden (es wird ein .DT zurueck gegeben)

        h_db_open()

        Dim cmd As New OleDbCommand
        cmd.Connection = v_db
        cmd.CommandText = xsql

        Dim da As New OleDbDataAdapter
        da.SelectCommand = cmd

        Dim ds As New DataSet
        ' Only the first result table is returned. The connection is opened and closed for each
        ' call.
        da.Fill(ds)

        GetDataTable = ds.Tables(0)
        h_db_close()
    End Function

    Public Sub h_db_open()
        'DB oeffnen
        On Error Resume Next
        ' An already open connection is closed and opened again, so every call starts a fresh
        ' open.
        If v_db.State = ConnectionState.Open Then
            v_db.Close()
            v_db.Open()
        Else
            v_db.Open()
        End If

        ' DoEvents lets the status label repaint before the caller continues.
        If Err.Number > 0 Then
            MainForm.Status_fehler.Text = "Auf die Datenbank '" & v_db_name & "' kann nicht zugegriffen werden"
            Application.DoEvents()
        End If
    End Sub

    Public Sub h_db_close()
        'DB schliessen
        On Error Resume Next
        If v_db.State = ConnectionState.Closed Then
            Exit Sub
        End If
        v_db.Close()
    End Sub

    Public Function db_connect(xtyp As Byte, xuser As String, xpwd As String) As Boolean
        'Es wird getestet ob zu der uebergebenen Datenbank connected werden kann.
        'xtyp => 1=Access, 2=SQL-Server

        Dim db_string As String
        Select Case xtyp
            Case 1
                ' Type 1 uses Jet for an Access file. Type 2 uses SQLOLEDB with Windows
                ' authentication. Any other type leaves the connection string empty.
                db_string = "Provider=Microsoft.Jet.OLEDB.4.0;Data source=" & v_db_name
            Case 2
                db_string = "Provider=SQLOLEDB;Data Source=" & v_db_name & ";Integrated Security=SSPI"
        End Select

        v_db.ConnectionString = db_string

        ' h_db_open does not throw, so the state of the connection tells whether it opened.
        Try
            h_db_open()
            db_connect = v_db.State = ConnectionState.Open
        Catch ex As Exception
            db_connect = False
        Finally
            h_db_close()
        End Try
    End Function

    Public Function h_get_db_wert_double(xsql As String) As Double
        'Einen wert ueber einen Select abgreifen

        h_db_open()

        Dim cmd As New OleDbCommand
        cmd.CommandText = xsql
        cmd.Connection = v_db

        ' DBNull gives 0.
        If IsDBNull(cmd.ExecuteScalar) Then
            h_get_db_wert_double = 0
        Else
            h_get_db_wert_double = cmd.ExecuteScalar
        End If

        h_db_close()
    End Function

    Public Function h_get_db_wert_string(xsql As String) As String
        'Einen wert ueber einen Select abgreifen

        h_db_open()

        Dim cmd As New OleDbCommand
        cmd.CommandText = xsql
        cmd.Connection = v_db

        ' DBNull gives "", and other values are trimmed.
        If IsDBNull(cmd.ExecuteScalar) Then
            h_get_db_wert_string = ""
        Else
            h_get_db_wert_string = Trim(cmd.ExecuteScalar)
        End If

        h_db_close()
    End Function

    Public Function GetNullableValue(dt As DataTable, xrow As Integer, xcolumn As String, xnullvalue As Object) As Object
        'Null in einem DataTable abfangen u. bei Null-Werten auf ein Wert x setzen

        Try
            If IsDBNull(dt.Rows(xrow)(xcolumn)) Then
                GetNullableValue = xnullvalue
            Else
                GetNullableValue = dt.Rows(xrow)(xcolumn)
            End If

        Catch ex As Exception
            ' A bad row index or column gives Nothing, which is distinct from xnullvalue.
            GetNullableValue = Nothing
        End Try
    End Function

    Public Function h_db_execute_sql(xsql As String) As Integer
        'Neue Datensaetze mit Insert einfuegen und alte loeschen
        'Rueckgabe von 0 oder 1 (Datensätze geaendert bzw. aktualisiert)

        h_db_open()

        Dim cmd As New OleDbCommand
        cmd.Connection = v_db
        cmd.CommandText = xsql

        Try
            ' Returns the number of affected rows. A failed statement returns 0 and leaves its
            ' reason in error_description.
            h_db_execute_sql = cmd.ExecuteNonQuery()

        Catch ex As Exception
            error_description = ex.Message
        End Try

        h_db_close()
    End Function

    Public Function h_get_db_wert_date(xsql As String) As Date
        'Einen wert ueber einen Select abgreifen

        h_db_open()

        Dim cmd As New OleDbCommand
        cmd.CommandText = xsql
        cmd.Connection = v_db

        ' DBNull leaves the result at Date.MinValue.
        If Not IsDBNull(cmd.ExecuteScalar) Then
            h_get_db_wert_date = cmd.ExecuteScalar
        End If

        h_db_close()
    End Function

End Module
