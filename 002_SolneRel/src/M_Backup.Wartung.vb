' Runs SQL Server index maintenance over four lists of databases and reports the outcome through
' the event log, e-mail and a message box. Wartung handles DB_CONN.DATABASES, DATABASES_1,
' DATABASES_2 and DATABASES_3 in that order, each with its own connection getter and command
' timeout. For every database, one T-SQL batch measures index fragmentation and returns a list of
' ALTER INDEX commands, and each command then runs on a second connection. Successes collect in
' sBody and failures in FehlerDB across all four lists, and these two texts alone decide the event
' type, the mail and the message box. The module-level flag wartung_running keeps a second call
' from starting while a pass is under way.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Net.Mail
Imports Microsoft.Win32.TaskScheduler
Imports System.Environment
Imports System.Data.SqlTypes
Imports System.Security.Cryptography.X509Certificates

Partial Module M_Backup

    ''' <summary>
    ''' Set on entry and cleared as the last statement of Wartung. Application.DoEvents inside the
    ''' loops lets UI events run in the middle of a pass, so an event that calls Wartung again finds
    ''' this flag set and returns instead of starting a nested pass.
    ''' </summary>
    Dim wartung_running As Boolean
    ''' <summary>
    ''' Only f.ToolStripStatusLabel1 is used from the form, to show which database is being
    ''' processed. All results are side effects: ALTER INDEX statements on the servers, event-log
    ''' entries written through WriteProt, optional mails and one final message box.
    ''' </summary>
    Public Sub Wartung(ByRef f As Form1)
        ' A call made while a pass is running does nothing at all: no maintenance, no log entry,
        ' no mail.
        If wartung_running = True Then Exit Sub
        wartung_running = True
        '----------------------WARTUNG
        Dim DBS() As String = DB_CONN.DATABASES
        ' Each list is processed only when it is not Nothing. An empty array has upper bound -1,
        ' so its For loop runs zero times, although its connection is still opened and closed.
        Dim DBS_1() As String = DB_CONN.DATABASES_1
        Dim DBS_2() As String = DB_CONN.DATABASES_2
        Dim DBS_3() As String = DB_CONN.DATABASES_3
        ' Conn carries the analysis batch and its open reader for the current list. Conn_1 is
        ' opened anew for every single ALTER INDEX command and closed right after it.
        Dim Conn, Conn_1 As SqlClient.SqlConnection
        Dim Comm, Comm_1 As SqlClient.SqlCommand
        Dim dataread As SqlClient.SqlDataReader
        ' sy holds the analysis batch text, which is rebuilt from scratch for every database.
        Dim sy As String = ""
        Dim cz As Integer = 0
        ' A and P count successful and failed index commands within one database. They are reset
        ' per database and serve only to add a "DB: name" header before that database's first
        ' entry in sBody or FehlerDB.
        Dim A As Integer = 0
        Dim P As Integer = 0
        Dim sMessage As String = ""
        Dim sSubject As String = ""
        ' Collects failure lines from all four lists: per-command failures under a DB header, and
        ' whole-database failures followed by the exception message.
        Dim FehlerDB As String = ""
        ' sBody starts as Nothing. VB's = operator treats Nothing as equal to "", so every sBody =
        ' "" test below is True until the first text is appended.
        Dim sBody As String
        Dim errtext As String = ""
        Dim ret As String = ""
        Dim i As Integer
        ' Derived at the end from which of sBody and FehlerDB have text. It sets the event-log
        ' level, decides whether mail is sent when RB_EM is 1, and chooses the message box icon.
        Dim EREIGNIS_typ As Diagnostics.EventLogEntryType
        Dim mailm As MailMessage
        Dim SMTPMAIL As SmtpClient
        ' Start notification. Any exception here, from mail settings or from sending, is absorbed
        ' by the empty Catch, so the maintenance itself still runs.
        Try
            ' RB_EE selects event-log output: 0 writes nothing, 1 writes every outcome including
            ' this start entry, and 2 writes only Warning and Error outcomes in the final block.
            If DB_CONN.RB_EE = 0 Then
                'nichts tun
            ElseIf DB_CONN.RB_EE = 1 Then
                ' Chr(34) wraps the text returned by GetAllServerName in double quotes ahead of
                ' the backup_start_wartung resource text.
                WriteProt(PNAME, Chr(34) & GetAllServerName() & Chr(34) & GetResstring("backup_start_wartung"), Diagnostics.EventLogEntryType.Information)
            ElseIf DB_CONN.RB_EE = 2 Then
                'nur Fehler
            End If
            ' RB_EM selects mail. A start mail goes out only at level 2; level 1 mails only
            ' non-Information outcomes at the end, and level 0 never mails.
            Select Case DB_CONN.RB_EM
                Case 0
                    'nichts tun
                Case 1
                    'nichts tun
                Case 2
                    SMTPMAIL = New SmtpClient
                    ' Timeout is in milliseconds, so one send can block this thread, and with it
                    ' the window, for up to 60 seconds.
                    SMTPMAIL.Timeout = 60000
                    SMTPMAIL.EnableSsl = DB_CONN.smtp_ssl
                    SMTPMAIL.Host = DB_CONN.smtp_server.Trim
                    ' SmtpClient already defaults to port 25, so the port is assigned only when
                    ' another value is configured.
                    If DB_CONN.smtp_port <> 25 Then
                        SMTPMAIL.Port = DB_CONN.smtp_port
                    End If
                    ' Credentials are attached only when a user name is configured; otherwise the
                    ' client sends without authentication.
                    If DB_CONN.smtp_user.Trim <> "" Then
                        Dim basicAuthenticationInfo As New System.Net.NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                        SMTPMAIL.Credentials = basicAuthenticationInfo
                    End If
                    mailm = New MailMessage
                    mailm.From = New Net.Mail.MailAddress(DB_CONN.smtp_absender.Trim)
                    ' Up to two recipients are added, each only when non-blank. If both are blank
                    ' the message has no recipient, Send raises an exception, and the empty Catch
                    ' swallows it.
                    If DB_CONN.smtp_empfaenger1.Trim <> "" Then
                        mailm.To.Add(New Net.Mail.MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                    End If
                    If DB_CONN.smtp_empfaenger2.Trim <> "" Then
                        mailm.To.Add(New Net.Mail.MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                    End If
                    ' The subject is PNAME followed by the MailSubject resource text, formatted
                    ' with this machine's name.
                    mailm.Subject = PNAME & GetResstring("MailSubject", System.Windows.Forms.SystemInformation.ComputerName.Trim)
                    mailm.IsBodyHtml = False
                    mailm.BodyEncoding = System.Text.Encoding.UTF8
                    ' The body opens with the Mail_nodirectanswer text and a blank line, followed
                    ' by the same start text that level 1 writes to the event log.
                    mailm.Body = GetResstring("Mail_nodirectanswer") & vbCrLf & vbCrLf
                    mailm.Body = mailm.Body & PNAME & " " & Chr(34) & GetAllServerName() & Chr(34) & GetResstring("backup_start_wartung")
                    SMTPMAIL.Send(mailm)
                    mailm.Dispose()
                    SMTPMAIL.Dispose()
            End Select
        Catch
        End Try

        ' First list: DB_CONN.DATABASES through GETCONN with DB_CONN.TimeOut. One connection
        ' serves every database of the list, because each batch begins with USE to switch to its
        ' target database.
        If DBS IsNot Nothing Then
            Conn = GETCONN()
            ' Failures for one database are caught inside the iteration, so the loop always
            ' continues with the next name.
            For i = 0 To DBS.GetUpperBound(0)
                Try
                    ' Setting the status text and then calling DoEvents repaints the label and
                    ' keeps the window responsive while long statements run on this same thread.
                    f.ToolStripStatusLabel1.Text = GetResstring("db_wartung_running", DBS(i).Trim)
                    Application.DoEvents()
                    ' Square brackets quote the database name, and a closing bracket inside the
                    ' name is doubled so the identifier stays whole; for example, a]b becomes
                    ' [a]]b].
                    sy = "USE [" & DBS(i).Trim.Replace("]", "]]") & "]"
                    ' NOCOUNT suppresses the "rows affected" messages of the SELECT INTO and the
                    ' INSERT statements inside the loop.
                    sy &= vbCrLf & "SET NOCOUNT ON;"
                    sy &= vbCrLf & "DECLARE @objectid int;"
                    sy &= vbCrLf & "DECLARE @indexid int;"
                    sy &= vbCrLf & "DECLARE @partitioncount bigint;"
                    sy &= vbCrLf & "DECLARE @schemaname nvarchar(130);"
                    sy &= vbCrLf & "DECLARE @objectname nvarchar(130);"
                    sy &= vbCrLf & "DECLARE @indexname nvarchar(130); "
                    sy &= vbCrLf & "DECLARE @partitionnum bigint;"
                    sy &= vbCrLf & "DECLARE @partitions bigint;"
                    sy &= vbCrLf & "DECLARE @frag float;"
                    sy &= vbCrLf & "DECLARE @command nvarchar(4000); "
                    sy &= vbCrLf & "--DROP TABLE #work_to_do;"
                    ' CURSOR_STATUS returns -3 for a cursor that does not exist and -1 or higher
                    ' for one that does. A cursor named partitions left on this session, for
                    ' example by a batch aborted on timeout, is therefore removed before DECLARE
                    ' would fail on the duplicate name.
                    sy &= vbCrLf & "IF CURSOR_STATUS('global', 'partitions') >= -1 DEALLOCATE partitions;"
                    ' Temporary tables live as long as the session, so leftovers from an earlier
                    ' aborted batch on the reused connection are dropped first; otherwise SELECT
                    ' INTO and CREATE TABLE would fail.
                    sy &= vbCrLf & "IF OBJECT_ID('tempdb..#work_to_do') IS NOT NULL DROP TABLE #work_to_do;"
                    sy &= vbCrLf & "IF OBJECT_ID('tempdb..#MyTempTable') IS NOT NULL DROP TABLE #MyTempTable;"
                    ' #MyTempTable gets one row per index partition: the finished command text,
                    ' index name, object name, the action label and the fragmentation percent. The
                    ' client later reads these columns by the names icomm, iname, itab, itodo and
                    ' ifrag.
                    sy &= vbCrLf & "CREATE TABLE #MyTempTable (icomm nvarchar(4000),iname nvarchar(130),itab nvarchar(130),itodo nvarchar(10),ifrag float)"
                    sy &= vbCrLf & "-- Conditionally select tables and indexes from the sys.dm_db_index_physical_stats function and convert object and index IDs to names."
                    sy &= vbCrLf & "SELECT object_id AS objectid,index_id AS indexid,partition_number AS partitionnum,avg_fragmentation_in_percent AS frag"
                    sy &= vbCrLf & "INTO #work_to_do"
                    ' DB_ID() resolves to the database selected by USE. 'LIMITED' is the fastest
                    ' scan mode of sys.dm_db_index_physical_stats and still reports
                    ' avg_fragmentation_in_percent.
                    sy &= vbCrLf & "FROM sys.dm_db_index_physical_stats (DB_ID(), NULL, NULL , NULL, 'LIMITED')"
                    ' index_id > 0 leaves out heaps. IndexProz_min is formatted as 00.0 and any
                    ' comma is turned into a dot, so a decimal-comma culture still yields a valid
                    ' T-SQL literal: 7.5 becomes 07.5, and 12.34 rounds to 12.3.
                    sy &= vbCrLf & "WHERE avg_fragmentation_in_percent >= " & DB_CONN.IndexProz_min.ToString("00.0").Trim.Replace(",", ".") & " AND index_id > 0;"
                    sy &= vbCrLf & "-- Declare the cursor for the list of partitions to be processed."
                    ' The cursor has a fixed name, which the CURSOR_STATUS check at the top of the
                    ' batch matches; it yields one row per index partition that passed the
                    ' threshold.
                    sy &= vbCrLf & "DECLARE partitions CURSOR FOR SELECT * FROM #work_to_do;"
                    sy &= vbCrLf & "-- Open the cursor."
                    sy &= vbCrLf & "OPEN partitions;"
                    sy &= vbCrLf & "-- Loop through the partitions."
                    ' An endless loop, left only by BREAK once FETCH NEXT reports no further row
                    ' through a negative @@FETCH_STATUS.
                    sy &= vbCrLf & "While (1 = 1)"
                    sy &= vbCrLf & "BEGIN;"
                    sy &= vbCrLf & "FETCH NEXT"
                    sy &= vbCrLf & "FROM partitions"
                    sy &= vbCrLf & "INTO @objectid, @indexid, @partitionnum, @frag;"
                    sy &= vbCrLf & "IF @@FETCH_STATUS < 0 BREAK;"
                    ' QUOTENAME wraps schema, table and index names in brackets, so names with
                    ' spaces or special characters work inside the dynamically built ALTER INDEX
                    ' text.
                    sy &= vbCrLf & "SELECT @objectname = QUOTENAME(o.name), @schemaname = QUOTENAME(s.name)"
                    sy &= vbCrLf & "FROM sys.objects AS o"
                    sy &= vbCrLf & "JOIN sys.schemas as s ON s.schema_id = o.schema_id"
                    sy &= vbCrLf & "WHERE o.object_id = @objectid;"
                    sy &= vbCrLf & "SELECT @indexname = QUOTENAME(name)"
                    sy &= vbCrLf & "FROM sys.indexes"
                    sy &= vbCrLf & "WHERE  object_id = @objectid AND index_id = @indexid;"
                    ' The partition count of this index decides whether the command must target a
                    ' single partition. Because the cursor yields one row per partition, a
                    ' partitioned index produces one command per fragmented partition.
                    sy &= vbCrLf & "SELECT @partitioncount = count (*)"
                    sy &= vbCrLf & "FROM sys.partitions"
                    sy &= vbCrLf & "WHERE object_id = @objectid AND index_id = @indexid;"
                    sy &= vbCrLf & "-- 30 is an arbitrary decision point at which to switch between reorganizing and rebuilding."
                    ' The action is split at IndexProz_max: below it REORGANIZE, at or above it
                    ' REBUILD. With min 10 and max 30, an index at 8 percent is not listed, 15
                    ' percent gives REORGANIZE and 45 percent gives REBUILD.
                    sy &= vbCrLf & "IF @frag < " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    sy &= vbCrLf & "SET @command = N'ALTER INDEX ' + @indexname + N' ON ' + @schemaname + N'.' + @objectname + N' REORGANIZE';"
                    sy &= vbCrLf & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    sy &= vbCrLf & "SET @command = N'ALTER INDEX ' + @indexname + N' ON ' + @schemaname + N'.' + @objectname + N' REBUILD';"
                    ' PARTITION=n is appended before any WITH clause, matching the T-SQL order;
                    ' for example, ALTER INDEX [IX] ON [dbo].[T] REBUILD PARTITION=3 WITH
                    ' (SORT_IN_TEMPDB = ON).
                    sy &= vbCrLf & "IF @partitioncount > 1"
                    sy &= vbCrLf & "SET @command = @command + N' PARTITION=' + CAST(@partitionnum AS nvarchar(10));"
                    ' SORT_IN_TEMPDB is added only to rebuilds, because REORGANIZE does not accept
                    ' that option.
                    sy &= vbCrLf & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    sy &= vbCrLf & "SET @command = @command + N' WITH (SORT_IN_TEMPDB = ON)';"
                    ' The itodo label uses the same comparison as the command choice, so the label
                    ' and the command text always name the same action.
                    sy &= vbCrLf & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    sy &= vbCrLf & "INSERT INTO #MyTempTable VALUES (@command,@indexname,@objectname,N'REBUILD',@frag);"
                    sy &= vbCrLf & "Else"
                    sy &= vbCrLf & "INSERT INTO #MyTempTable VALUES (@command,@indexname,@objectname,N'REORGANIZE',@frag);"
                    sy &= vbCrLf & "END;"
                    sy &= vbCrLf & "-- Close and deallocate the cursor."
                    sy &= vbCrLf & "CLOSE partitions;"
                    sy &= vbCrLf & "DEALLOCATE partitions;"
                    ' This SELECT is the only result set of the batch; the reader below walks its
                    ' rows, one per planned command.
                    sy &= vbCrLf & "select * FROM #MyTempTable"
                    sy &= vbCrLf & "-- Drop the temporary table."
                    sy &= vbCrLf & "DROP TABLE #work_to_do;"
                    sy &= vbCrLf & "DROP TABLE #MyTempTable;"
                    ' The analysis batch, including the physical-stats scan over the whole
                    ' database, has to finish within DB_CONN.TimeOut seconds.
                    Comm = New SqlClient.SqlCommand
                    Comm.CommandText = sy
                    Comm.CommandType = CommandType.Text
                    Comm.Connection = Conn
                    Comm.CommandTimeout = DB_CONN.TimeOut
                    dataread = Comm.ExecuteReader
                    ' HasRows is False when no index reached IndexProz_min. Such a database then
                    ' adds nothing to sBody or FehlerDB and gets no header.
                    If dataread.HasRows Then
                        A = 0
                        P = 0
                        While dataread.Read
                            Try
                                ' Conn still holds the open reader, so each command runs on its
                                ' own connection from GETCONN. That connection starts outside the
                                ' target database, so USE is prefixed again.
                                Conn_1 = GETCONN()
                                Comm_1 = New SqlClient.SqlCommand
                                ' icomm is read through auslesenparam with an empty-string
                                ' fallback argument and trimmed before it is appended after the
                                ' USE line.
                                Comm_1.CommandText = "USE [" & DBS(i).Trim.Replace("]", "]]") & "]" & vbCrLf & CStr(auslesenparam(dataread("icomm"), DbType.String, "")).Trim
                                Comm_1.CommandType = CommandType.Text
                                Comm_1.Connection = Conn_1
                                Comm_1.CommandTimeout = DB_CONN.TimeOut
                                ' Runs one REORGANIZE or REBUILD. Any failure raises here and goes
                                ' to the Catch, which records the index in FehlerDB and moves on
                                ' to the next row of the reader.
                                Comm_1.ExecuteNonQuery()
                                If Comm IsNot Nothing Then
                                    Comm = Nothing
                                End If
                                ' The command connection is closed after every statement, so the
                                ' next index gets a fresh connection from GETCONN.
                                CLOSECONN(Conn_1)
                                ' On the first success in this database a "DB: name" header is
                                ' appended, so sBody reads as a header followed by one line per
                                ' index, for example "DB: Sales" and then two index lines.
                                If A = 0 Then
                                    sBody = CStr(IIf(sBody = "", "DB: " & DBS(i).Trim, sBody & vbCrLf & "DB: " & DBS(i).Trim))
                                End If
                                A += 1
                                ' db_wartung_index is filled with index name, table name,
                                ' fragmentation in 00.00 format (7.456 becomes 07.46) and the
                                ' action label REBUILD or REORGANIZE.
                                sMessage = GetResstring("db_wartung_index", CStr(auslesenparam(dataread("iname"), DbType.String, "")).Trim, CStr(auslesenparam(dataread("itab"), DbType.String, "")).Trim, CDbl(auslesenparam(dataread("ifrag"), DbType.Double, 0)).ToString("00.00"), CStr(auslesenparam(dataread("itodo"), DbType.String, "")).Trim)
                                sBody = CStr(IIf(sBody = "", sMessage, sBody & vbCrLf & sMessage))
                            Catch ex As Exception
                                ' Mirrors the success path: the first failure in a database adds
                                ' the header to FehlerDB, followed by one db_wartung_index_not
                                ' line per failed index.
                                If P = 0 Then
                                    FehlerDB = CStr(IIf(FehlerDB = "", "DB: " & DBS(i).Trim, FehlerDB & vbCrLf & "DB: " & DBS(i).Trim))
                                End If
                                P += 1
                                sMessage = GetResstring("db_wartung_index_not", CStr(auslesenparam(dataread("iname"), DbType.String, "")).Trim, CStr(auslesenparam(dataread("itab"), DbType.String, "")).Trim, CDbl(auslesenparam(dataread("ifrag"), DbType.Double, 0)).ToString("00.00"), CStr(auslesenparam(dataread("itodo"), DbType.String, "")).Trim)
                                FehlerDB = CStr(IIf(FehlerDB = "", sMessage, FehlerDB & vbCrLf & sMessage))
                                If Comm IsNot Nothing Then
                                    Comm = Nothing
                                End If
                                ' Conn_1 is closed on failure as well, before the next row opens a
                                ' new one.
                                CLOSECONN(Conn_1)
                            End Try
                        End While
                    End If
                    ' Closing the reader frees Conn for the batch of the next database in this
                    ' list.
                    If Not dataread.IsClosed Then
                        dataread.Close()
                    End If
                    If Comm IsNot Nothing Then
                        Comm = Nothing
                    End If
                Catch ex As Exception
                    ' Failures of the batch itself, such as a missing database, a timeout or a
                    ' reader error, are recorded as the database name plus ex.Message, with no
                    ' separate header line.
                    FehlerDB = CStr(IIf(FehlerDB = "", "DB: " & DBS(i).Trim & " - " & ex.Message, FehlerDB & vbCrLf & "DB: " & DBS(i).Trim & " - " & ex.Message))
                    If Comm IsNot Nothing Then
                        Comm = Nothing
                    End If
                End Try
            Next
            If Comm IsNot Nothing Then
                Comm = Nothing
            End If
            ' Conn is closed once per list, after all of its databases.
            CLOSECONN(Conn)
        End If

        ' Second list: DB_CONN.DATABASES_1 with connections from GETCONN_1 and timeout TimeOut_1.
        ' The batch and the recording are the same as for the first list, and the texts keep
        ' accumulating in the shared sBody and FehlerDB.
        If DBS_1 IsNot Nothing Then
            Conn = GETCONN_1()
            ' A and P are reset per database that returns rows, so each database of this list gets
            ' its own header, whatever the previous list recorded.
            For i = 0 To DBS_1.GetUpperBound(0)
                Try
                    f.ToolStripStatusLabel1.Text = GetResstring("db_wartung_running", DBS_1(i).Trim)
                    Application.DoEvents()
                    ' Without this USE prefix, the batch would run in whatever database the
                    ' GETCONN_1 connection opens in.
                    sy = "USE [" & DBS_1(i).Trim.Replace("]", "]]") & "]"
                    sy &= vbCrLf & "SET NOCOUNT ON;"
                    sy &= vbCrLf & "DECLARE @objectid int;"
                    sy &= vbCrLf & "DECLARE @indexid int;"
                    sy &= vbCrLf & "DECLARE @partitioncount bigint;"
                    sy &= vbCrLf & "DECLARE @schemaname nvarchar(130);"
                    sy &= vbCrLf & "DECLARE @objectname nvarchar(130);"
                    sy &= vbCrLf & "DECLARE @indexname nvarchar(130); "
                    sy &= vbCrLf & "DECLARE @partitionnum bigint;"
                    sy &= vbCrLf & "DECLARE @partitions bigint;"
                    sy &= vbCrLf & "DECLARE @frag float;"
                    sy &= vbCrLf & "DECLARE @command nvarchar(4000); "
                    sy &= vbCrLf & "--DROP TABLE #work_to_do;"
                    sy &= vbCrLf & "IF CURSOR_STATUS('global', 'partitions') >= -1 DEALLOCATE partitions;"
                    sy &= vbCrLf & "IF OBJECT_ID('tempdb..#work_to_do') IS NOT NULL DROP TABLE #work_to_do;"
                    sy &= vbCrLf & "IF OBJECT_ID('tempdb..#MyTempTable') IS NOT NULL DROP TABLE #MyTempTable;"
                    sy &= vbCrLf & "CREATE TABLE #MyTempTable (icomm nvarchar(4000),iname nvarchar(130),itab nvarchar(130),itodo nvarchar(10),ifrag float)"
                    sy &= vbCrLf & "-- Conditionally select tables and indexes from the sys.dm_db_index_physical_stats function and convert object and index IDs to names."
                    sy &= vbCrLf & "SELECT object_id AS objectid,index_id AS indexid,partition_number AS partitionnum,avg_fragmentation_in_percent AS frag"
                    sy &= vbCrLf & "INTO #work_to_do"
                    sy &= vbCrLf & "FROM sys.dm_db_index_physical_stats (DB_ID(), NULL, NULL , NULL, 'LIMITED')"
                    ' A threshold of 5 formats as 05.0; under a decimal-comma culture ToString
                    ' yields 05,0, and the Replace turns it back into 05.0.
                    sy &= vbCrLf & "WHERE avg_fragmentation_in_percent >= " & DB_CONN.IndexProz_min.ToString("00.0").Trim.Replace(",", ".") & " AND index_id > 0;"
                    sy &= vbCrLf & "-- Declare the cursor for the list of partitions to be processed."
                    sy &= vbCrLf & "DECLARE partitions CURSOR FOR SELECT * FROM #work_to_do;"
                    sy &= vbCrLf & "-- Open the cursor."
                    sy &= vbCrLf & "OPEN partitions;"
                    sy &= vbCrLf & "-- Loop through the partitions."
                    sy &= vbCrLf & "While (1 = 1)"
                    sy &= vbCrLf & "BEGIN;"
                    sy &= vbCrLf & "FETCH NEXT"
                    sy &= vbCrLf & "FROM partitions"
                    sy &= vbCrLf & "INTO @objectid, @indexid, @partitionnum, @frag;"
                    sy &= vbCrLf & "IF @@FETCH_STATUS < 0 BREAK;"
                    sy &= vbCrLf & "SELECT @objectname = QUOTENAME(o.name), @schemaname = QUOTENAME(s.name)"
                    sy &= vbCrLf & "FROM sys.objects AS o"
                    sy &= vbCrLf & "JOIN sys.schemas as s ON s.schema_id = o.schema_id"
                    sy &= vbCrLf & "WHERE o.object_id = @objectid;"
                    sy &= vbCrLf & "SELECT @indexname = QUOTENAME(name)"
                    sy &= vbCrLf & "FROM sys.indexes"
                    sy &= vbCrLf & "WHERE  object_id = @objectid AND index_id = @indexid;"
                    sy &= vbCrLf & "SELECT @partitioncount = count (*)"
                    sy &= vbCrLf & "FROM sys.partitions"
                    sy &= vbCrLf & "WHERE object_id = @objectid AND index_id = @indexid;"
                    sy &= vbCrLf & "-- 30 is an arbitrary decision point at which to switch between reorganizing and rebuilding."
                    ' The same IndexProz_max literal appears at four places and comes from one
                    ' value, so the REORGANIZE and REBUILD branches never overlap or leave a gap.
                    sy &= vbCrLf & "IF @frag < " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    sy &= vbCrLf & "SET @command = N'ALTER INDEX ' + @indexname + N' ON ' + @schemaname + N'.' + @objectname + N' REORGANIZE';"
                    sy &= vbCrLf & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    sy &= vbCrLf & "SET @command = N'ALTER INDEX ' + @indexname + N' ON ' + @schemaname + N'.' + @objectname + N' REBUILD';"
                    sy &= vbCrLf & "IF @partitioncount > 1"
                    sy &= vbCrLf & "SET @command = @command + N' PARTITION=' + CAST(@partitionnum AS nvarchar(10));"
                    sy &= vbCrLf & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    sy &= vbCrLf & "SET @command = @command + N' WITH (SORT_IN_TEMPDB = ON)';"
                    sy &= vbCrLf & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    sy &= vbCrLf & "INSERT INTO #MyTempTable VALUES (@command,@indexname,@objectname,N'REBUILD',@frag);"
                    sy &= vbCrLf & "Else"
                    sy &= vbCrLf & "INSERT INTO #MyTempTable VALUES (@command,@indexname,@objectname,N'REORGANIZE',@frag);"
                    sy &= vbCrLf & "END;"
                    sy &= vbCrLf & "-- Close and deallocate the cursor."
                    sy &= vbCrLf & "CLOSE partitions;"
                    sy &= vbCrLf & "DEALLOCATE partitions;"
                    sy &= vbCrLf & "select * FROM #MyTempTable"
                    sy &= vbCrLf & "-- Drop the temporary table."
                    sy &= vbCrLf & "DROP TABLE #work_to_do;"
                    sy &= vbCrLf & "DROP TABLE #MyTempTable;"
                    Comm = New SqlClient.SqlCommand
                    Comm.CommandText = sy
                    Comm.CommandType = CommandType.Text
                    Comm.Connection = Conn
                    ' TimeOut_1 applies to the analysis batch and, below, to every ALTER INDEX
                    ' command of this list.
                    Comm.CommandTimeout = DB_CONN.TimeOut_1
                    dataread = Comm.ExecuteReader
                    If dataread.HasRows Then
                        A = 0
                        P = 0
                        While dataread.Read
                            Try
                                ' GETCONN_1 again, so the index commands reach the same source
                                ' that the analysis batch ran against on Conn.
                                Conn_1 = GETCONN_1()
                                Comm_1 = New SqlClient.SqlCommand
                                Comm_1.CommandText = "USE [" & DBS_1(i).Trim.Replace("]", "]]") & "]" & vbCrLf & CStr(auslesenparam(dataread("icomm"), DbType.String, "")).Trim
                                Comm_1.CommandType = CommandType.Text
                                Comm_1.Connection = Conn_1
                                Comm_1.CommandTimeout = DB_CONN.TimeOut_1
                                Comm_1.ExecuteNonQuery()
                                If Comm IsNot Nothing Then
                                    Comm = Nothing
                                End If
                                CLOSECONN(Conn_1)
                                If A = 0 Then
                                    ' The header holds only the database name, so equal names in
                                    ' two lists appear as two separate DB sections in sBody.
                                    sBody = CStr(IIf(sBody = "", "DB: " & DBS_1(i).Trim, sBody & vbCrLf & "DB: " & DBS_1(i).Trim))
                                End If
                                A += 1
                                sMessage = GetResstring("db_wartung_index", CStr(auslesenparam(dataread("iname"), DbType.String, "")).Trim, CStr(auslesenparam(dataread("itab"), DbType.String, "")).Trim, CDbl(auslesenparam(dataread("ifrag"), DbType.Double, 0)).ToString("00.00"), CStr(auslesenparam(dataread("itodo"), DbType.String, "")).Trim)
                                sBody = CStr(IIf(sBody = "", sMessage, sBody & vbCrLf & sMessage))
                            Catch ex As Exception
                                If P = 0 Then
                                    FehlerDB = CStr(IIf(FehlerDB = "", "DB: " & DBS_1(i).Trim, FehlerDB & vbCrLf & "DB: " & DBS_1(i).Trim))
                                End If
                                P += 1
                                sMessage = GetResstring("db_wartung_index_not", CStr(auslesenparam(dataread("iname"), DbType.String, "")).Trim, CStr(auslesenparam(dataread("itab"), DbType.String, "")).Trim, CDbl(auslesenparam(dataread("ifrag"), DbType.Double, 0)).ToString("00.00"), CStr(auslesenparam(dataread("itodo"), DbType.String, "")).Trim)
                                FehlerDB = CStr(IIf(FehlerDB = "", sMessage, FehlerDB & vbCrLf & sMessage))
                                If Comm IsNot Nothing Then
                                    Comm = Nothing
                                End If
                                CLOSECONN(Conn_1)
                            End Try
                        End While
                    End If
                    If Not dataread.IsClosed Then
                        dataread.Close()
                    End If
                    If Comm IsNot Nothing Then
                        Comm = Nothing
                    End If
                Catch ex As Exception
                    ' A whole-database failure in this list; processing continues with the next
                    ' name in DATABASES_1.
                    FehlerDB = CStr(IIf(FehlerDB = "", "DB: " & DBS_1(i).Trim & " - " & ex.Message, FehlerDB & vbCrLf & "DB: " & DBS_1(i).Trim & " - " & ex.Message))
                    If Comm IsNot Nothing Then
                        Comm = Nothing
                    End If
                End Try
            Next
            If Comm IsNot Nothing Then
                Comm = Nothing
            End If
            ' Closes this list's analysis connection before the third list opens its own.
            CLOSECONN(Conn)
        End If

        ' Third list: DB_CONN.DATABASES_2 with GETCONN_2 and TimeOut_2, processed exactly like the
        ' lists before it.
        If DBS_2 IsNot Nothing Then
            Conn = GETCONN_2()
            For i = 0 To DBS_2.GetUpperBound(0)
                Try
                    ' The label shows the current name before the long batch starts, and keeps it
                    ' until the next database or the final message box.
                    f.ToolStripStatusLabel1.Text = GetResstring("db_wartung_running", DBS_2(i).Trim)
                    Application.DoEvents()
                    sy = "USE [" & DBS_2(i).Trim.Replace("]", "]]") & "]"
                    sy &= vbCrLf & "SET NOCOUNT ON;"
                    sy &= vbCrLf & "DECLARE @objectid int;"
                    sy &= vbCrLf & "DECLARE @indexid int;"
                    sy &= vbCrLf & "DECLARE @partitioncount bigint;"
                    sy &= vbCrLf & "DECLARE @schemaname nvarchar(130);"
                    sy &= vbCrLf & "DECLARE @objectname nvarchar(130);"
                    sy &= vbCrLf & "DECLARE @indexname nvarchar(130); "
                    sy &= vbCrLf & "DECLARE @partitionnum bigint;"
                    sy &= vbCrLf & "DECLARE @partitions bigint;"
                    sy &= vbCrLf & "DECLARE @frag float;"
                    sy &= vbCrLf & "DECLARE @command nvarchar(4000); "
                    sy &= vbCrLf & "--DROP TABLE #work_to_do;"
                    sy &= vbCrLf & "IF CURSOR_STATUS('global', 'partitions') >= -1 DEALLOCATE partitions;"
                    sy &= vbCrLf & "IF OBJECT_ID('tempdb..#work_to_do') IS NOT NULL DROP TABLE #work_to_do;"
                    sy &= vbCrLf & "IF OBJECT_ID('tempdb..#MyTempTable') IS NOT NULL DROP TABLE #MyTempTable;"
                    sy &= vbCrLf & "CREATE TABLE #MyTempTable (icomm nvarchar(4000),iname nvarchar(130),itab nvarchar(130),itodo nvarchar(10),ifrag float)"
                    sy &= vbCrLf & "-- Conditionally select tables and indexes from the sys.dm_db_index_physical_stats function and convert object and index IDs to names."
                    sy &= vbCrLf & "SELECT object_id AS objectid,index_id AS indexid,partition_number AS partitionnum,avg_fragmentation_in_percent AS frag"
                    sy &= vbCrLf & "INTO #work_to_do"
                    sy &= vbCrLf & "FROM sys.dm_db_index_physical_stats (DB_ID(), NULL, NULL , NULL, 'LIMITED')"
                    ' Indexes below IndexProz_min never reach the cursor; lowering that value
                    ' widens the set of indexes touched in every database of every list.
                    sy &= vbCrLf & "WHERE avg_fragmentation_in_percent >= " & DB_CONN.IndexProz_min.ToString("00.0").Trim.Replace(",", ".") & " AND index_id > 0;"
                    sy &= vbCrLf & "-- Declare the cursor for the list of partitions to be processed."
                    sy &= vbCrLf & "DECLARE partitions CURSOR FOR SELECT * FROM #work_to_do;"
                    sy &= vbCrLf & "-- Open the cursor."
                    sy &= vbCrLf & "OPEN partitions;"
                    sy &= vbCrLf & "-- Loop through the partitions."
                    sy &= vbCrLf & "While (1 = 1)"
                    sy &= vbCrLf & "BEGIN;"
                    sy &= vbCrLf & "FETCH NEXT"
                    sy &= vbCrLf & "FROM partitions"
                    sy &= vbCrLf & "INTO @objectid, @indexid, @partitionnum, @frag;"
                    sy &= vbCrLf & "IF @@FETCH_STATUS < 0 BREAK;"
                    sy &= vbCrLf & "SELECT @objectname = QUOTENAME(o.name), @schemaname = QUOTENAME(s.name)"
                    sy &= vbCrLf & "FROM sys.objects AS o"
                    sy &= vbCrLf & "JOIN sys.schemas as s ON s.schema_id = o.schema_id"
                    sy &= vbCrLf & "WHERE o.object_id = @objectid;"
                    sy &= vbCrLf & "SELECT @indexname = QUOTENAME(name)"
                    sy &= vbCrLf & "FROM sys.indexes"
                    sy &= vbCrLf & "WHERE  object_id = @objectid AND index_id = @indexid;"
                    sy &= vbCrLf & "SELECT @partitioncount = count (*)"
                    sy &= vbCrLf & "FROM sys.partitions"
                    sy &= vbCrLf & "WHERE object_id = @objectid AND index_id = @indexid;"
                    sy &= vbCrLf & "-- 30 is an arbitrary decision point at which to switch between reorganizing and rebuilding."
                    sy &= vbCrLf & "IF @frag < " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    sy &= vbCrLf & "SET @command = N'ALTER INDEX ' + @indexname + N' ON ' + @schemaname + N'.' + @objectname + N' REORGANIZE';"
                    sy &= vbCrLf & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    sy &= vbCrLf & "SET @command = N'ALTER INDEX ' + @indexname + N' ON ' + @schemaname + N'.' + @objectname + N' REBUILD';"
                    sy &= vbCrLf & "IF @partitioncount > 1"
                    sy &= vbCrLf & "SET @command = @command + N' PARTITION=' + CAST(@partitionnum AS nvarchar(10));"
                    sy &= vbCrLf & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    sy &= vbCrLf & "SET @command = @command + N' WITH (SORT_IN_TEMPDB = ON)';"
                    sy &= vbCrLf & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    sy &= vbCrLf & "INSERT INTO #MyTempTable VALUES (@command,@indexname,@objectname,N'REBUILD',@frag);"
                    sy &= vbCrLf & "Else"
                    sy &= vbCrLf & "INSERT INTO #MyTempTable VALUES (@command,@indexname,@objectname,N'REORGANIZE',@frag);"
                    sy &= vbCrLf & "END;"
                    sy &= vbCrLf & "-- Close and deallocate the cursor."
                    sy &= vbCrLf & "CLOSE partitions;"
                    sy &= vbCrLf & "DEALLOCATE partitions;"
                    sy &= vbCrLf & "select * FROM #MyTempTable"
                    sy &= vbCrLf & "-- Drop the temporary table."
                    sy &= vbCrLf & "DROP TABLE #work_to_do;"
                    sy &= vbCrLf & "DROP TABLE #MyTempTable;"
                    Comm = New SqlClient.SqlCommand
                    Comm.CommandText = sy
                    Comm.CommandType = CommandType.Text
                    Comm.Connection = Conn
                    ' TimeOut_2 sets the command timeout in seconds for both the analysis and the
                    ' index commands of this list.
                    Comm.CommandTimeout = DB_CONN.TimeOut_2
                    dataread = Comm.ExecuteReader
                    If dataread.HasRows Then
                        A = 0
                        P = 0
                        While dataread.Read
                            Try
                                ' GETCONN_2 supplies the per-command connection for this list,
                                ' matching the source of Conn.
                                Conn_1 = GETCONN_2()
                                Comm_1 = New SqlClient.SqlCommand
                                Comm_1.CommandText = "USE [" & DBS_2(i).Trim.Replace("]", "]]") & "]" & vbCrLf & CStr(auslesenparam(dataread("icomm"), DbType.String, "")).Trim
                                Comm_1.CommandType = CommandType.Text
                                Comm_1.Connection = Conn_1
                                Comm_1.CommandTimeout = DB_CONN.TimeOut_2
                                Comm_1.ExecuteNonQuery()
                                If Comm IsNot Nothing Then
                                    Comm = Nothing
                                End If
                                CLOSECONN(Conn_1)
                                If A = 0 Then
                                    sBody = CStr(IIf(sBody = "", "DB: " & DBS_2(i).Trim, sBody & vbCrLf & "DB: " & DBS_2(i).Trim))
                                End If
                                A += 1
                                sMessage = GetResstring("db_wartung_index", CStr(auslesenparam(dataread("iname"), DbType.String, "")).Trim, CStr(auslesenparam(dataread("itab"), DbType.String, "")).Trim, CDbl(auslesenparam(dataread("ifrag"), DbType.Double, 0)).ToString("00.00"), CStr(auslesenparam(dataread("itodo"), DbType.String, "")).Trim)
                                sBody = CStr(IIf(sBody = "", sMessage, sBody & vbCrLf & sMessage))
                            Catch ex As Exception
                                If P = 0 Then
                                    FehlerDB = CStr(IIf(FehlerDB = "", "DB: " & DBS_2(i).Trim, FehlerDB & vbCrLf & "DB: " & DBS_2(i).Trim))
                                End If
                                P += 1
                                sMessage = GetResstring("db_wartung_index_not", CStr(auslesenparam(dataread("iname"), DbType.String, "")).Trim, CStr(auslesenparam(dataread("itab"), DbType.String, "")).Trim, CDbl(auslesenparam(dataread("ifrag"), DbType.Double, 0)).ToString("00.00"), CStr(auslesenparam(dataread("itodo"), DbType.String, "")).Trim)
                                FehlerDB = CStr(IIf(FehlerDB = "", sMessage, FehlerDB & vbCrLf & sMessage))
                                If Comm IsNot Nothing Then
                                    Comm = Nothing
                                End If
                                CLOSECONN(Conn_1)
                            End Try
                        End While
                    End If
                    If Not dataread.IsClosed Then
                        dataread.Close()
                    End If
                    If Comm IsNot Nothing Then
                        Comm = Nothing
                    End If
                Catch ex As Exception
                    ' A whole-database failure in DATABASES_2, recorded with its exception
                    ' message; the loop goes on with the next name.
                    FehlerDB = CStr(IIf(FehlerDB = "", "DB: " & DBS_2(i).Trim & " - " & ex.Message, FehlerDB & vbCrLf & "DB: " & DBS_2(i).Trim & " - " & ex.Message))
                    If Comm IsNot Nothing Then
                        Comm = Nothing
                    End If
                End Try
            Next
            If Comm IsNot Nothing Then
                Comm = Nothing
            End If
            CLOSECONN(Conn)
        End If

        ' Fourth and last list: DB_CONN.DATABASES_3 with GETCONN_3 and TimeOut_3. After it, sBody
        ' and FehlerDB hold the complete outcome of the run.
        If DBS_3 IsNot Nothing Then
            Conn = GETCONN_3()
            For i = 0 To DBS_3.GetUpperBound(0)
                Try
                    f.ToolStripStatusLabel1.Text = GetResstring("db_wartung_running", DBS_3(i).Trim)
                    Application.DoEvents()
                    sy = "USE [" & DBS_3(i).Trim.Replace("]", "]]") & "]"
                    sy &= vbCrLf & "SET NOCOUNT ON;"
                    sy &= vbCrLf & "DECLARE @objectid int;"
                    sy &= vbCrLf & "DECLARE @indexid int;"
                    sy &= vbCrLf & "DECLARE @partitioncount bigint;"
                    sy &= vbCrLf & "DECLARE @schemaname nvarchar(130);"
                    sy &= vbCrLf & "DECLARE @objectname nvarchar(130);"
                    sy &= vbCrLf & "DECLARE @indexname nvarchar(130); "
                    sy &= vbCrLf & "DECLARE @partitionnum bigint;"
                    sy &= vbCrLf & "DECLARE @partitions bigint;"
                    sy &= vbCrLf & "DECLARE @frag float;"
                    sy &= vbCrLf & "DECLARE @command nvarchar(4000); "
                    sy &= vbCrLf & "--DROP TABLE #work_to_do;"
                    ' Conn is shared by all databases of this list, so a batch aborted mid-loop on
                    ' the previous database would otherwise leave its cursor and temporary tables
                    ' in the way of this one.
                    sy &= vbCrLf & "IF CURSOR_STATUS('global', 'partitions') >= -1 DEALLOCATE partitions;"
                    sy &= vbCrLf & "IF OBJECT_ID('tempdb..#work_to_do') IS NOT NULL DROP TABLE #work_to_do;"
                    sy &= vbCrLf & "IF OBJECT_ID('tempdb..#MyTempTable') IS NOT NULL DROP TABLE #MyTempTable;"
                    sy &= vbCrLf & "CREATE TABLE #MyTempTable (icomm nvarchar(4000),iname nvarchar(130),itab nvarchar(130),itodo nvarchar(10),ifrag float)"
                    sy &= vbCrLf & "-- Conditionally select tables and indexes from the sys.dm_db_index_physical_stats function and convert object and index IDs to names."
                    sy &= vbCrLf & "SELECT object_id AS objectid,index_id AS indexid,partition_number AS partitionnum,avg_fragmentation_in_percent AS frag"
                    sy &= vbCrLf & "INTO #work_to_do"
                    sy &= vbCrLf & "FROM sys.dm_db_index_physical_stats (DB_ID(), NULL, NULL , NULL, 'LIMITED')"
                    sy &= vbCrLf & "WHERE avg_fragmentation_in_percent >= " & DB_CONN.IndexProz_min.ToString("00.0").Trim.Replace(",", ".") & " AND index_id > 0;"
                    sy &= vbCrLf & "-- Declare the cursor for the list of partitions to be processed."
                    sy &= vbCrLf & "DECLARE partitions CURSOR FOR SELECT * FROM #work_to_do;"
                    sy &= vbCrLf & "-- Open the cursor."
                    sy &= vbCrLf & "OPEN partitions;"
                    sy &= vbCrLf & "-- Loop through the partitions."
                    sy &= vbCrLf & "While (1 = 1)"
                    sy &= vbCrLf & "BEGIN;"
                    sy &= vbCrLf & "FETCH NEXT"
                    sy &= vbCrLf & "FROM partitions"
                    sy &= vbCrLf & "INTO @objectid, @indexid, @partitionnum, @frag;"
                    sy &= vbCrLf & "IF @@FETCH_STATUS < 0 BREAK;"
                    sy &= vbCrLf & "SELECT @objectname = QUOTENAME(o.name), @schemaname = QUOTENAME(s.name)"
                    sy &= vbCrLf & "FROM sys.objects AS o"
                    sy &= vbCrLf & "JOIN sys.schemas as s ON s.schema_id = o.schema_id"
                    sy &= vbCrLf & "WHERE o.object_id = @objectid;"
                    sy &= vbCrLf & "SELECT @indexname = QUOTENAME(name)"
                    sy &= vbCrLf & "FROM sys.indexes"
                    sy &= vbCrLf & "WHERE  object_id = @objectid AND index_id = @indexid;"
                    sy &= vbCrLf & "SELECT @partitioncount = count (*)"
                    sy &= vbCrLf & "FROM sys.partitions"
                    sy &= vbCrLf & "WHERE object_id = @objectid AND index_id = @indexid;"
                    sy &= vbCrLf & "-- 30 is an arbitrary decision point at which to switch between reorganizing and rebuilding."
                    sy &= vbCrLf & "IF @frag < " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    sy &= vbCrLf & "SET @command = N'ALTER INDEX ' + @indexname + N' ON ' + @schemaname + N'.' + @objectname + N' REORGANIZE';"
                    sy &= vbCrLf & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    sy &= vbCrLf & "SET @command = N'ALTER INDEX ' + @indexname + N' ON ' + @schemaname + N'.' + @objectname + N' REBUILD';"
                    sy &= vbCrLf & "IF @partitioncount > 1"
                    sy &= vbCrLf & "SET @command = @command + N' PARTITION=' + CAST(@partitionnum AS nvarchar(10));"
                    sy &= vbCrLf & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    sy &= vbCrLf & "SET @command = @command + N' WITH (SORT_IN_TEMPDB = ON)';"
                    sy &= vbCrLf & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    sy &= vbCrLf & "INSERT INTO #MyTempTable VALUES (@command,@indexname,@objectname,N'REBUILD',@frag);"
                    sy &= vbCrLf & "Else"
                    sy &= vbCrLf & "INSERT INTO #MyTempTable VALUES (@command,@indexname,@objectname,N'REORGANIZE',@frag);"
                    sy &= vbCrLf & "END;"
                    sy &= vbCrLf & "-- Close and deallocate the cursor."
                    sy &= vbCrLf & "CLOSE partitions;"
                    sy &= vbCrLf & "DEALLOCATE partitions;"
                    sy &= vbCrLf & "select * FROM #MyTempTable"
                    sy &= vbCrLf & "-- Drop the temporary table."
                    sy &= vbCrLf & "DROP TABLE #work_to_do;"
                    sy &= vbCrLf & "DROP TABLE #MyTempTable;"
                    Comm = New SqlClient.SqlCommand
                    Comm.CommandText = sy
                    Comm.CommandType = CommandType.Text
                    Comm.Connection = Conn
                    ' TimeOut_3 bounds the analysis batch for databases of this list.
                    Comm.CommandTimeout = DB_CONN.TimeOut_3
                    dataread = Comm.ExecuteReader
                    If dataread.HasRows Then
                        A = 0
                        P = 0
                        While dataread.Read
                            Try
                                ' GETCONN_3 provides the fresh connection for each index command
                                ' of this list.
                                Conn_1 = GETCONN_3()
                                Comm_1 = New SqlClient.SqlCommand
                                Comm_1.CommandText = "USE [" & DBS_3(i).Trim.Replace("]", "]]") & "]" & vbCrLf & CStr(auslesenparam(dataread("icomm"), DbType.String, "")).Trim
                                Comm_1.CommandType = CommandType.Text
                                Comm_1.Connection = Conn_1
                                Comm_1.CommandTimeout = DB_CONN.TimeOut_3
                                Comm_1.ExecuteNonQuery()
                                If Comm IsNot Nothing Then
                                    Comm = Nothing
                                End If
                                CLOSECONN(Conn_1)
                                If A = 0 Then
                                    sBody = CStr(IIf(sBody = "", "DB: " & DBS_3(i).Trim, sBody & vbCrLf & "DB: " & DBS_3(i).Trim))
                                End If
                                A += 1
                                sMessage = GetResstring("db_wartung_index", CStr(auslesenparam(dataread("iname"), DbType.String, "")).Trim, CStr(auslesenparam(dataread("itab"), DbType.String, "")).Trim, CDbl(auslesenparam(dataread("ifrag"), DbType.Double, 0)).ToString("00.00"), CStr(auslesenparam(dataread("itodo"), DbType.String, "")).Trim)
                                sBody = CStr(IIf(sBody = "", sMessage, sBody & vbCrLf & sMessage))
                            Catch ex As Exception
                                If P = 0 Then
                                    FehlerDB = CStr(IIf(FehlerDB = "", "DB: " & DBS_3(i).Trim, FehlerDB & vbCrLf & "DB: " & DBS_3(i).Trim))
                                End If
                                P += 1
                                sMessage = GetResstring("db_wartung_index_not", CStr(auslesenparam(dataread("iname"), DbType.String, "")).Trim, CStr(auslesenparam(dataread("itab"), DbType.String, "")).Trim, CDbl(auslesenparam(dataread("ifrag"), DbType.Double, 0)).ToString("00.00"), CStr(auslesenparam(dataread("itodo"), DbType.String, "")).Trim)
                                ' The failure line keeps the same fields as a success line, so a
                                ' reader can see which index and which action failed.
                                FehlerDB = CStr(IIf(FehlerDB = "", sMessage, FehlerDB & vbCrLf & sMessage))
                                If Comm IsNot Nothing Then
                                    Comm = Nothing
                                End If
                                CLOSECONN(Conn_1)
                            End Try
                        End While
                    End If
                    If Not dataread.IsClosed Then
                        dataread.Close()
                    End If
                    If Comm IsNot Nothing Then
                        Comm = Nothing
                    End If
                Catch ex As Exception
                    ' A whole-database failure in DATABASES_3, appended with the exception
                    ' message.
                    FehlerDB = CStr(IIf(FehlerDB = "", "DB: " & DBS_3(i).Trim & " - " & ex.Message, FehlerDB & vbCrLf & "DB: " & DBS_3(i).Trim & " - " & ex.Message))
                    If Comm IsNot Nothing Then
                        Comm = Nothing
                    End If
                End Try
            Next
            If Comm IsNot Nothing Then
                Comm = Nothing
            End If
            ' The last analysis connection is closed; everything after this point only reports.
            CLOSECONN(Conn)
        End If

        ' Reporting. The outcome is classified by which of sBody and FehlerDB have text, and any
        ' exception while logging or mailing is absorbed by the empty Catch, so the message box
        ' still appears.
        Try
            ' Neither text has content when no index reached the minimum threshold on any server.
            If sBody = "" And FehlerDB = "" Then
                ' With no work done, level 1 logs a "no need" Information entry, while level 2
                ' writes nothing because nothing failed.
                Select Case DB_CONN.RB_EE
                    Case 0
                        'nichts tun
                    Case 1
                        WriteProt(PNAME, GetResstring("db_wartung_keinbedarf1") & GetAllServerName() & GetResstring("db_wartung_keinbedarf2"), Diagnostics.EventLogEntryType.Information)
                    Case 2
                        'nur Fehler
                End Select
                ' Only RB_EM level 2 mails the "no need" result; level 1 stays silent because
                ' nothing failed.
                Select Case DB_CONN.RB_EM
                    Case 0
                        'nichts tun
                    Case 1
                        'nichts tun
                    Case 2
                        SMTPMAIL = New SmtpClient
                        SMTPMAIL.Timeout = 60000
                        SMTPMAIL.EnableSsl = DB_CONN.smtp_ssl
                        SMTPMAIL.Host = DB_CONN.smtp_server.Trim
                        If DB_CONN.smtp_port <> 25 Then
                            SMTPMAIL.Port = DB_CONN.smtp_port
                        End If
                        If DB_CONN.smtp_user.Trim <> "" Then
                            Dim basicAuthenticationInfo As New System.Net.NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                            SMTPMAIL.Credentials = basicAuthenticationInfo
                        End If
                        mailm = New MailMessage
                        mailm.From = New Net.Mail.MailAddress(DB_CONN.smtp_absender.Trim)
                        If DB_CONN.smtp_empfaenger1.Trim <> "" Then
                            mailm.To.Add(New Net.Mail.MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                        End If
                        If DB_CONN.smtp_empfaenger2.Trim <> "" Then
                            mailm.To.Add(New Net.Mail.MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                        End If
                        mailm.Subject = PNAME & GetResstring("MailSubject", System.Windows.Forms.SystemInformation.ComputerName.Trim)
                        mailm.IsBodyHtml = False
                        mailm.BodyEncoding = System.Text.Encoding.UTF8
                        mailm.Body = GetResstring("Mail_nodirectanswer") & vbCrLf & vbCrLf
                        ' The body carries the same keinbedarf text as the log entry, framed by
                        ' PNAME and the server names.
                        mailm.Body = mailm.Body & PNAME & " - " & GetResstring("db_wartung_keinbedarf1") & GetAllServerName() & GetResstring("db_wartung_keinbedarf2")
                        SMTPMAIL.Send(mailm)
                End Select
            Else
                ' Classification: only successes give Information, only failures give Error, and
                ' both give Warning; for example, three rebuilt indexes plus one failed index
                ' produce Warning.
                If FehlerDB = "" Then
                    EREIGNIS_typ = Diagnostics.EventLogEntryType.Information
                ElseIf sBody = "" Then
                    EREIGNIS_typ = Diagnostics.EventLogEntryType.Error
                Else
                    EREIGNIS_typ = Diagnostics.EventLogEntryType.Warning
                End If
                Select Case DB_CONN.RB_EE
                    Case 0
                        'nichts tun
                    Case 1
                        ' Successes come first, then the failures; a blank line is inserted
                        ' whenever sBody has text.
                        WriteProt(PNAME, sBody & CStr(IIf(sBody = "", "", vbCrLf & vbCrLf)) & FehlerDB, EREIGNIS_typ)
                    Case 2
                        'nur Fehler
                        If EREIGNIS_typ <> Diagnostics.EventLogEntryType.Information Then
                            ' At level 2 the same text is written only for Warning and Error
                            ' outcomes.
                            WriteProt(PNAME, sBody & CStr(IIf(sBody = "", "", vbCrLf & vbCrLf)) & FehlerDB, EREIGNIS_typ)
                        End If
                End Select
                Select Case DB_CONN.RB_EM
                    Case 0
                        'nichts tun
                    Case 1, 2
                        ' Sends when the outcome is Warning or Error, or for any outcome when
                        ' RB_EM is 2, so level 1 mails only problems.
                        If Not (EREIGNIS_typ = Diagnostics.EventLogEntryType.Information) Or DB_CONN.RB_EM = 2 Then
                            SMTPMAIL = New SmtpClient
                            SMTPMAIL.Timeout = 60000
                            SMTPMAIL.EnableSsl = DB_CONN.smtp_ssl
                            SMTPMAIL.Host = DB_CONN.smtp_server.Trim
                            If DB_CONN.smtp_port <> 25 Then
                                SMTPMAIL.Port = DB_CONN.smtp_port
                            End If
                            If DB_CONN.smtp_user.Trim <> "" Then
                                Dim basicAuthenticationInfo As New System.Net.NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                                SMTPMAIL.Credentials = basicAuthenticationInfo
                            End If
                            mailm = New MailMessage
                            mailm.From = New Net.Mail.MailAddress(DB_CONN.smtp_absender.Trim)
                            If DB_CONN.smtp_empfaenger1.Trim <> "" Then
                                mailm.To.Add(New Net.Mail.MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                            End If
                            If DB_CONN.smtp_empfaenger2.Trim <> "" Then
                                mailm.To.Add(New Net.Mail.MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                            End If
                            mailm.Subject = PNAME & GetResstring("MailSubject", System.Windows.Forms.SystemInformation.ComputerName.Trim)
                            mailm.IsBodyHtml = False
                            mailm.BodyEncoding = System.Text.Encoding.UTF8
                            mailm.Body = GetResstring("Mail_nodirectanswer") & vbCrLf & vbCrLf
                            ' The mail body repeats the combined log text after the
                            ' Mail_nodirectanswer line and PNAME.
                            mailm.Body = mailm.Body & PNAME & " - " & sBody & CStr(IIf(sBody = "", "", vbCrLf & vbCrLf)) & FehlerDB
                            SMTPMAIL.Send(mailm)
                        End If
                End Select
            End If
        Catch
        End Try

        ' The final message box mirrors the event classification: Information icon for no work or
        ' only successes, Error for only failures, and Warning for a mix.
        Try
            If sBody = "" And FehlerDB = "" Then
                MyMessagebox.Show(GetResstring("db_wartung_keinbedarf1") & GetAllServerName() & GetResstring("db_wartung_keinbedarf2"), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            ElseIf FehlerDB = "" Then
                MyMessagebox.Show(sBody, PNAME, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            ElseIf sBody = "" Then
                MyMessagebox.Show(FehlerDB, PNAME, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Else
                ' Both texts have content here, so the IIf always inserts the blank line between
                ' them.
                MyMessagebox.Show(sBody & CStr(IIf(sBody = "", "", vbCrLf & vbCrLf)) & FehlerDB, PNAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
        End Try
        ' Clearing the flag as the last statement lets a later call start a new pass.
        wartung_running = False
    End Sub
End Module
