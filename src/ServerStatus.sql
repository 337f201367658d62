-- Schema of ServerStatus.mdb at version 17, with its one settings row. The build makes the database
-- from this file beside the program when there is none yet.
CREATE TABLE einstellungen (version INT, SMTP_Server VARCHAR(100), SMTP_Server_Port INT, SMTP_SSL bit,
  SMTP_from VARCHAR(250), SMTP_to VARCHAR(250), SMTP_cc VARCHAR(250), SMTP_user VARCHAR(50), SMTP_pwd VARCHAR(50),
  AuditFailureIsError bit, Mail_Subject VARCHAR(100), mail_rows_max INT, File_create bit, File_create_only bit,
  Audit_AD bit, LoggedOnUser bit);
CREATE TABLE server (ID INT, server_name VARCHAR(50), active bit, Logfile_all bit, Logfile_system bit,
  Logfile_application bit, Logfile_security bit);
CREATE TABLE server_laufwerke (ID INT, UNC_Pfad VARCHAR(250), server VARCHAR(50), drive VARCHAR(50),
  free_space_GB DOUBLE, active bit);
CREATE TABLE eventlog_suppress (ID INT, sourcename VARCHAR(200), eventcode INT, message VARCHAR(250), active bit,
  suppress_time VARCHAR(250), suppress_server VARCHAR(250));
CREATE TABLE SID_replace (ID INT, SID nvarchar(250), Username nvarchar(250));
CREATE TABLE GUID_replace (ID INT, GUID_Text nvarchar(250), Value_Text nvarchar(250));
INSERT INTO einstellungen (version, SMTP_Server_Port, SMTP_SSL, AuditFailureIsError, mail_rows_max, File_create,
  File_create_only, Audit_AD, LoggedOnUser) VALUES (17, 25, false, false, 500, false, false, false, false);
