-- Schema of ServerStatus.mdb at version 17, with its one settings row. The build makes the database
-- from this file beside the program when there is none yet. Text compares and sorts without regard to
-- case, as in Jet.
CREATE TABLE einstellungen (version INT, SMTP_Server VARCHAR(100) COLLATE NOCASE, SMTP_Server_Port INT, SMTP_SSL bit,
  SMTP_from VARCHAR(250) COLLATE NOCASE, SMTP_to VARCHAR(250) COLLATE NOCASE, SMTP_cc VARCHAR(250) COLLATE NOCASE, SMTP_user VARCHAR(50) COLLATE NOCASE, SMTP_pwd VARCHAR(50) COLLATE NOCASE,
  AuditFailureIsError bit, Mail_Subject VARCHAR(100) COLLATE NOCASE, mail_rows_max INT, File_create bit, File_create_only bit,
  Audit_AD bit, LoggedOnUser bit);
CREATE TABLE server (ID INT, server_name VARCHAR(50) COLLATE NOCASE, active bit, Logfile_all bit, Logfile_system bit,
  Logfile_application bit, Logfile_security bit);
CREATE TABLE server_laufwerke (ID INT, UNC_Pfad VARCHAR(250) COLLATE NOCASE, server VARCHAR(50) COLLATE NOCASE, drive VARCHAR(50) COLLATE NOCASE,
  free_space_GB DOUBLE, active bit);
CREATE TABLE eventlog_suppress (ID INT, sourcename VARCHAR(200) COLLATE NOCASE, eventcode INT, message VARCHAR(250) COLLATE NOCASE, active bit,
  suppress_time VARCHAR(250) COLLATE NOCASE, suppress_server VARCHAR(250) COLLATE NOCASE);
CREATE TABLE SID_replace (ID INT, SID nvarchar(250) COLLATE NOCASE, Username nvarchar(250) COLLATE NOCASE);
CREATE TABLE GUID_replace (ID INT, GUID_Text nvarchar(250) COLLATE NOCASE, Value_Text nvarchar(250) COLLATE NOCASE);
INSERT INTO einstellungen (version, SMTP_Server_Port, SMTP_SSL, AuditFailureIsError, mail_rows_max, File_create,
  File_create_only, Audit_AD, LoggedOnUser) VALUES (17, 25, false, false, 500, false, false, false, false);
