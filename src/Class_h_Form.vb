''' <summary>
''' Moves one row of a table into a form's controls and back. A control belongs to the column of
''' its name (case ignored); the ";"-listed names in xnot are left out. On failure the functions
''' return False with the reason in xerror, shown in a message box titled xcaption unless xflag.
''' </summary>
Module Class_h_Form

    Public Function dt_load(xform As Form, xdt As DataTable, xrow As Integer, xnot As String, xflag As Boolean, xcaption As String, ByRef xerror As String) As Boolean
        Try
            Dim xdr As DataRow = xdt.Rows(Math.Max(xrow, 0))
            For Each xcolumn As DataColumn In xdt.Columns
                Dim xcontrol As Control = dt_control(xform, xcolumn, xnot)
                If TypeOf xcontrol Is CheckBox Then
                    CType(xcontrol, CheckBox).Checked = Not IsDBNull(xdr(xcolumn)) AndAlso xdr(xcolumn)
                ElseIf TypeOf xcontrol Is TextBox Then
                    xcontrol.Text = xdr(xcolumn).ToString
                End If
            Next
            Return True
        Catch ex As Exception
            Return dt_error(ex, xflag, xcaption, xerror)
        End Try
    End Function

    Public Function dt_save(xform As Form, xdt As DataTable, xrow As Integer, xnot As String, xflag As Boolean, xcaption As String, ByRef xerror As String) As Boolean
        Try
            Dim xdr As DataRow = xdt.Rows(Math.Max(xrow, 0))
            For Each xcolumn As DataColumn In xdt.Columns
                Dim xcontrol As Control = dt_control(xform, xcolumn, xnot)
                If TypeOf xcontrol Is CheckBox Then
                    xdr(xcolumn) = CType(xcontrol, CheckBox).Checked
                ElseIf TypeOf xcontrol Is TextBox AndAlso xcontrol.Text = "" Then
                    xdr(xcolumn) = DBNull.Value
                ElseIf TypeOf xcontrol Is TextBox Then
                    xdr(xcolumn) = Convert.ChangeType(xcontrol.Text, xcolumn.DataType)
                End If
            Next
            Return True
        Catch ex As Exception
            Return dt_error(ex, xflag, xcaption, xerror)
        End Try
    End Function

    Private Function dt_control(xform As Form, xcolumn As DataColumn, xnot As String) As Control
        If InStr(";" & LCase(xnot) & ";", ";" & LCase(xcolumn.ColumnName) & ";") > 0 Then Return Nothing
        Return control_get_by_name(xform, xcolumn.ColumnName)
    End Function

    Private Function dt_error(ex As Exception, xflag As Boolean, xcaption As String, ByRef xerror As String) As Boolean
        xerror = ex.Message
        If Not xflag Then MsgBox(xerror, MsgBoxStyle.Critical, xcaption)
        Return False
    End Function

End Module
