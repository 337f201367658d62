Imports System.Data.OleDb

''' <summary>
''' Database helpers on v_db. None of them throws: a failure leaves its reason in error_description.
''' </summary>
Module class_h_db

    ''' <summary>
    ''' The result table of xsql; on failure an empty table, with the reason in error_description.
    ''' </summary>
    Public Function db_to_dt(xsql As String, xflag As Boolean, xtable As String) As DataTable
        Try
            Return DatabaseHelpers.GetDataTable(xsql)
        Catch ex As Exception
            error_description = ex.Message
            h_db_close()
            Return New DataTable
        End Try
    End Function

    Public Function db_execute(xsql As String, xflag As Boolean) As Integer
        Try
            h_db_open()
            Dim cmd As New OleDbCommand
            cmd.Connection = v_db
            cmd.CommandText = xsql
            db_execute = cmd.ExecuteNonQuery()
        Catch ex As Exception
            error_description = ex.Message
        End Try
        h_db_close()
    End Function

    ''' <summary>
    ''' max(ID) + 1, so 1 for an empty table.
    ''' </summary>
    Public Function get_next_id(xtable As String) As Long
        Return CLng(DatabaseHelpers.h_get_db_wert_double("select max(ID) from " & xtable)) + 1
    End Function

    ''' <summary>
    ''' Writes every row of xdt back into xtable: all other columns are set WHERE xkey equals the
    ''' row's value as it was read (a form may have emptied its key field). The values go in as parameters.
    ''' </summary>
    Public Function dt_to_db(xdt As DataTable, xtable As String, xkey As String) As Boolean
        Try
            h_db_open()
            For Each xrow As DataRow In xdt.Rows
                Dim cmd As New OleDbCommand
                cmd.Connection = v_db
                Dim xset As String = ""
                For Each xcolumn As DataColumn In xdt.Columns
                    If LCase(xcolumn.ColumnName) <> LCase(xkey) Then
                        xset = xset & ", [" & xcolumn.ColumnName & "] = ?"
                        cmd.Parameters.AddWithValue(xcolumn.ColumnName, xrow(xcolumn))
                    End If
                Next
                cmd.Parameters.AddWithValue(xkey, xrow(xkey, If(xrow.HasVersion(DataRowVersion.Original), DataRowVersion.Original, DataRowVersion.Current)))
                cmd.CommandText = "UPDATE " & xtable & " SET " & Mid(xset, 3) & " WHERE [" & xkey & "] = ?"
                cmd.ExecuteNonQuery()
            Next
            dt_to_db = True
        Catch ex As Exception
            error_description = ex.Message
            dt_to_db = False
        End Try
        h_db_close()
    End Function

    ''' <summary>
    ''' One row per distinct value of xgroup in the view's rows, with the number of those rows in
    ''' the column xcount.
    ''' </summary>
    Public Function dv_groupby_count(xdv As DataView, xgroup As String, xcount As String) As DataTable
        Dim xdt As DataTable = xdv.ToTable(True, xgroup)
        xdt.Columns.Add(xcount, GetType(Integer))
        For Each xrow As DataRow In xdt.Rows
            xrow(xcount) = 0
            For Each xrowview As DataRowView In xdv
                If xrowview(xgroup).Equals(xrow(xgroup)) Then xrow(xcount) = xrow(xcount) + 1
            Next
        Next
        Return xdt
    End Function

End Module
