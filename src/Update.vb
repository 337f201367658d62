''' <summary>
''' Keeps the database schema in step with the program. update_prüfen reads the stored version
''' number from einstellungen and compares it with the constant 17. A database newer than that stops
''' the application. An older one is passed to update_tables. That method jumps to the label for the
''' stored version and falls through every later label. Each block changes the schema and then
''' writes the next version number, so a database at version 9 runs blocks 9 through 16 and ends at
''' 17.
''' </summary>
Module Update
    Public Sub update_prüfen()
        Dim xversion As Integer
        Dim programversion As Integer

        ' The value is read as a double and converted with CInt, so the comparisons below work on
        ' whole version numbers.
        xversion = CInt(DatabaseHelpers.h_get_db_wert_double("select version from einstellungen"))
        ' The schema version that update_tables brings a database up to.
        programversion = 17

        ' The database is newer than this program. The message (German for an old program version
        ' having been started) is shown, then the application is told to exit. DoEvents lets
        ' pending messages be processed after that request. Equal versions fall through both
        ' branches and nothing happens.
        If xversion > programversion Then
            MsgBox("Es wurde eine alte Programmversion aufgerufen!", MsgBoxStyle.Critical, "")
            Application.Exit()
            Application.DoEvents()
        ElseIf xversion < programversion Then
            ' Only the stored version is passed; update_tables takes the target from its own label
            ' sequence, not from programversion.
            update_tables(xversion)
        End If

    End Sub

    ''' <summary>
    ''' xversion is the stored schema version, and every block from that one to the end is applied
    ''' in order.
    ''' </summary>
    Public Sub update_tables(ByVal xversion As Integer)

        Dim newversion As Integer

        ' A stored version of 0 is handled as 14, so only blocks 14 to 16 run. They create
        ' SID_replace, add LoggedOnUser and create GUID_replace, leaving the stored version at 17.
        If xversion = 0 Then
            xversion = 14
        End If

        ' Each value from 1 to 16 jumps to its label. Any other value, for example 17 or a
        ' negative number, exits without changing anything.
        Select Case xversion

            Case 1
                GoTo Version1
            Case 2
                GoTo Version2
            Case 3
                GoTo Version3
            Case 4
                GoTo Version4
            Case 5
                GoTo Version5
            Case 6
                GoTo Version6
            Case 7
                GoTo Version7
            Case 8
                GoTo Version8
            Case 9
                GoTo Version9
            Case 10
                GoTo Version10
            Case 11
                GoTo Version11
            Case 12
                GoTo Version12
            Case 13
                GoTo Version13
            Case 14
                GoTo Version14
            Case 15
                GoTo Version15
            Case 16
                GoTo Version16
            Case Else
                Exit Sub

        End Select

' The labels have no Exit between them, so control falls through into every later block. Entering
' at Version1 runs all sixteen.
Version1:
        newversion = 2
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE eventlog_suppress ADD COLUMN message VARCHAR(250)")
        ' Every block ends by writing its target version. Some blocks take it from newversion and
        ' others use a literal, but each writes one more than its label number.
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET einstellungen.Version = " & newversion)
Version2:
        newversion = 3
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE einstellungen ADD COLUMN SMTP_user VARCHAR(50)")
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE einstellungen ADD COLUMN SMTP_pwd VARCHAR(50)")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET einstellungen.Version = " & newversion)
Version3:
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE server ADD COLUMN active bit")
        ' Existing rows are set to active right after the column is added, so entries stored
        ' before this version stay enabled.
        DatabaseHelpers.h_db_execute_sql("UPDATE server SET active = true")
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE server_laufwerke ADD COLUMN active bit")
        DatabaseHelpers.h_db_execute_sql("UPDATE server_laufwerke SET active = true")
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE eventlog_suppress ADD COLUMN active bit")
        DatabaseHelpers.h_db_execute_sql("UPDATE eventlog_suppress SET active = true")
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE einstellungen ADD COLUMN SMTP_Server_Port INT")
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE einstellungen ADD COLUMN SMTP_SSL bit")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET SMTP_SSL = false")
        ' Existing settings get SSL off and port 25 as their starting values.
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET SMTP_Server_Port = 25")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET einstellungen.Version = 4")
Version4:
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE server ADD COLUMN ID AUTOINCREMENT")
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE server_laufwerke ADD COLUMN ID AUTOINCREMENT")
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE eventlog_suppress ADD COLUMN ID AUTOINCREMENT")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET einstellungen.Version = 5")
Version5:
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE server_laufwerke ADD COLUMN server VARCHAR(50)")
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE server_laufwerke ADD COLUMN drive VARCHAR(50)")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET einstellungen.Version = 6")
Version6:
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE server ADD Logfile_all bit")
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE server ADD Logfile_system bit")
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE server ADD Logfile_application bit")
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE server ADD Logfile_security bit")
        ' Only Logfile_all is set for existing servers; the system, application and security flags
        ' are left unset.
        DatabaseHelpers.h_db_execute_sql("UPDATE server SET logfile_all = true")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET einstellungen.Version = 7")
Version7:
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE einstellungen ADD AuditFailureIsError bit")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET AuditFailureIsError = false")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET einstellungen.Version = 8")
Version8:
        newversion = 9
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE einstellungen ADD Mail_Subject VARCHAR(100)")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET einstellungen.Version = 9")
Version9:
        newversion = 10
        ' This block changes the type of the existing sourcename column to VARCHAR(200) instead of
        ' adding a column.
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE eventlog_suppress ALTER sourcename VARCHAR(200)")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET einstellungen.Version = 10")
Version10:
        newversion = 11
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE eventlog_suppress ADD COLUMN suppress_time VARCHAR(250)")
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE eventlog_suppress ADD COLUMN suppress_server VARCHAR(250)")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET einstellungen.Version = 11")
Version11:
        newversion = 12
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE einstellungen ADD COLUMN mail_rows_max INT")
        ' Existing settings start with a limit of 500 for mail_rows_max.
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET mail_rows_max = 500")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET einstellungen.Version = " & newversion)
Version12:
        newversion = 13
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE einstellungen ADD COLUMN File_create bit")
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE einstellungen ADD COLUMN File_create_only bit")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET File_create = false")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET File_create_only = false")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET einstellungen.Version =" & newversion)
Version13:
        newversion = 14
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE einstellungen ADD Audit_AD bit")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET Audit_AD = false")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET einstellungen.Version = " & newversion)
Version14:
        newversion = 15
        DatabaseHelpers.h_db_execute_sql("CREATE TABLE SID_replace (ID INT IDENTITY, SID nvarchar(250), Username nvarchar(250)) ")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET einstellungen.Version = " & newversion)
Version15:
        newversion = 16
        DatabaseHelpers.h_db_execute_sql("ALTER TABLE einstellungen ADD LoggedOnUser bit")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET LoggedOnUser = false")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET einstellungen.Version = " & newversion)
Version16:
        newversion = 17
        ' This last block writes 17, which equals programversion, so the next call to
        ' update_prüfen makes no changes.
        DatabaseHelpers.h_db_execute_sql("CREATE TABLE GUID_replace (ID INT IDENTITY, GUID_Text nvarchar(250), Value_Text nvarchar(250)) ")
        DatabaseHelpers.h_db_execute_sql("UPDATE einstellungen SET einstellungen.Version = " & newversion)

    End Sub

End Module
