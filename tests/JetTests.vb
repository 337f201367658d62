''' <summary>The Jet SQL that the program sends, through its own database helpers.</summary>
Public Class JetTests

    ''' <summary>
    ''' Points the program's helpers at the same file that Sql() fills, with type 1 and an empty
    ''' user and password, so the test and the program see one database.
    ''' </summary>
    Private Sub Connect()
        v_db_name = "ServerStatus.mdb"
        DatabaseHelpers.db_connect(1, "", "")
    End Sub

    <Fact>
    Public Sub Jet_delete_star_and_qualified_set_column_run_on_the_database()
        NewFolder()
        ' Two rows are seeded through SQLite before the program connects, so the delete has one
        ' row to remove and one to keep.
        Sql("INSERT INTO server (ID, server_name) VALUES (1, 'a'); INSERT INTO server (ID, server_name) VALUES (2, 'b')")
        Connect()

        ' Cleared first because success is judged below by error_description still being empty
        ' after both Jet-style statements.
        error_description = ""
        class_h_db.db_execute("delete * from server where id = 1", False)
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET einstellungen.Version = 5")

        Assert.Equal("", error_description)
        Assert.Equal({"b"}, Sql("select server_name from server").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()))
        Assert.Equal(5, CInt(Sql("select version from einstellungen").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub Database_errors_come_back_in_error_description_with_an_empty_table()
        NewFolder()
        Connect()
        error_description = ""
        ' A query on a missing table does not throw: it returns a table with no rows and leaves a
        ' message that names the table.
        Dim dt As DataTable = class_h_db.db_to_dt("select * from nosuchtable", False, "")
        Assert.Contains("nosuchtable", error_description)
        Assert.Equal(0, dt.Rows.Count)
    End Sub

    <Theory>
    <InlineData(1, "missing.mdb")>
    <InlineData(2, "ServerStatus.mdb")>
    Public Sub Database_that_cannot_be_opened_reports_it(typ As Byte, file As String)
        NewFolder()
        ' Cleared so the assertion on the status text sees only this failed connect's message.
        MainForm.Status_fehler.Text = ""
        v_db_name = file
        ' Both cases fail: type 1 with a file that does not exist, and type 2 with the file the
        ' schema created.
        Assert.False(DatabaseHelpers.db_connect(typ, "", ""))
        error_description = ""
        ' Even without a connection, the query yields an empty table and sets error_description.
        Dim dt As DataTable = class_h_db.db_to_dt("select * from server", False, "")

        Assert.Equal(0, dt.Rows.Count)
        Assert.NotEqual("", error_description)
        Assert.Equal("Auf die Datenbank '" & file & "' kann nicht zugegriffen werden", MainForm.Status_fehler.Text)
    End Sub

End Class
