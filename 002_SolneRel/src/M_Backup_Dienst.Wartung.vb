Imports System.Data.SqlClient
Imports System.Net.Mail

Partial Module M_Backup_Dienst

#Region "Wartung"

    ''' <summary>
    ''' Runs index maintenance on all configured databases and returns a report text. Fehler
    ''' receives the status code (0, 1 or 5) set at the end.
    ''' </summary>
    Public Function Wartung_Dienst(ByRef Fehler As Integer) As String
        ' Re-entry guard: a call that arrives while a run is active does no work and returns an
        ' empty string with Fehler = 0. The flag is cleared only at the very end of the function.
        Static isStarted As Boolean
        ' isStarted is a Static local, so its value lives as long as the process and is shared by
        ' every call to this function. The flag is cleared only by the last statement of the
        ' function. Any early exit added below this point must also reset it, or every later call
        ' would return an empty string with Fehler 0 and do no maintenance.
        If isStarted Then
            Wartung_Dienst = ""
            Fehler = 0
            Exit Function
        Else
            ' The flag is set before any logging, mailing or database work starts. A call that
            ' comes in while the start mail is still being sent, or while an ALTER INDEX is still
            ' running, is therefore already turned away by the test above.
            isStarted = True
        End If
        ' Rvalue gets its text only in the status block at the end, where one of four cases picks
        ' the no-need text, the success report, the error report or both joined. Until then it
        ' stays empty.
        Dim Rvalue As String = ""
        ' Fehler is reset so that a caller never sees a value left over from an earlier call.
        Fehler = 0
        ' Abfrage is rebuilt for each database by an assignment that starts with the USE line, so
        ' no SQL text from one database carries into the next batch.
        Dim Abfrage As String = ""
        ' Msg gathers the success lines of every database of all four groups, in processing order.
        ' An empty Msg at the end means that not a single ALTER INDEX command succeeded.
        Dim Msg As String = ""
        ' MsgFehler is the failure counterpart of Msg. It collects both per-command failures and
        ' whole-database listing errors, and the final status code depends on which of the two
        ' texts is empty.
        Dim MsgFehler As String
        ' MessageString holds only the one formatted report line for the current row. It is
        ' overwritten for each row and then appended to Msg or MsgFehler.
        Dim MessageString As String
        ' t is the single loop index for all four For loops. Each For statement sets it back to 0,
        ' so it never carries a position from one group into the next.
        Dim t As Integer, DBName As String
        Dim erfolg As Integer = 0
        Dim Fehler1 As Integer = 0

        DBName = ""
        MessageString = ""
        MsgFehler = ""

        ' The four arrays belong to the four connections GETCONN to GETCONN_3 and are processed
        ' one after another in the blocks below.
        Dim konv_databases() As String = DB_CONN.DATABASES
        ' Each group is checked on its own. A Nothing array skips only that group's block, and the
        ' other groups still run in the fixed order 0, 1, 2, 3, which is also the order of their
        ' databases in the report.
        Dim konv_databases_1() As String = DB_CONN.DATABASES_1
        Dim konv_databases_2() As String = DB_CONN.DATABASES_2
        Dim konv_databases_3() As String = DB_CONN.DATABASES_3

        ' Log and mail failures are swallowed by the empty Catch below, so the index maintenance
        ' still runs.
        Try
            ' Only RB_EE = 1 writes the start entry to the log; 0 and 2 do nothing here.
            Select Case DB_CONN.RB_EE
                ' Select Case matches exactly one value, and there is no Case Else, so any RB_EE
                ' other than 1 also writes nothing here.
                Case 0
                Case 1
                    ' The log text is the server names from M_Backup.GetAllServerName wrapped in
                    ' literal double quotes, followed by the text looked up under
                    ' backup_start_wartung. The mail body below repeats the same wording.
                    WriteProt(pname, """" & M_Backup.GetAllServerName() & """" & GetResstring("backup_start_wartung"), EventLogEntryType.Information)
                Case 2
            End Select

            ' Only RB_EM = 2 sends the start mail.
            Select Case DB_CONN.RB_EM
                ' Any RB_EM other than 2 skips the start mail, because this Select Case has no
                ' other Case and no Case Else.
                Case 2
                    ' Because of Using, the SmtpClient is disposed at End Using even when Send
                    ' throws, before control reaches the empty Catch.
                    Using mySmtpClient As New SmtpClient
                        ' Timeout is in milliseconds, so the send waits at most 60 seconds.
                        mySmtpClient.Timeout = 60000
                        ' The host name is trimmed so that spaces around a configured server name
                        ' do not end up in the name the client connects to.
                        mySmtpClient.EnableSsl = DB_CONN.smtp_ssl
                        mySmtpClient.Host = DB_CONN.smtp_server.Trim
                        ' Port 25 is the SmtpClient default, so the port is set only when it differs.
                        If DB_CONN.smtp_port <> 25 Then
                            mySmtpClient.Port = DB_CONN.smtp_port
                        End If
                        ' Credentials are attached only when a user name is set. Otherwise the client
                        ' sends without authentication.
                        If DB_CONN.smtp_user.Trim <> "" Then
                            Dim SMTP_USER As System.Net.NetworkCredential
                            ' Both the user name and the password are trimmed, so leading or
                            ' trailing spaces stored with the password are removed before
                            ' authentication.
                            SMTP_USER = New System.Net.NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                            mySmtpClient.Credentials = SMTP_USER
                        End If

                        Using myMail As New MailMessage()
                            ' An empty or malformed sender address makes MailAddress throw, which also
                            ' skips the mail without a message.
                            myMail.From = New MailAddress(DB_CONN.smtp_absender.Trim)
                            ' Empty recipient fields are skipped. If both are empty, Send throws because
                            ' the message has no recipient, and the exception ends in the empty Catch.
                            If DB_CONN.smtp_empfaenger1.Trim <> "" Then
                                ' At most two recipients go into To. Each is trimmed and must
                                ' parse as an address, otherwise MailAddress throws and the whole
                                ' start mail is skipped.
                                myMail.To.Add(New MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                            End If
                            If DB_CONN.smtp_empfaenger2.Trim <> "" Then
                                myMail.To.Add(New MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                            End If
                            ' The subject is pname followed by the resource text for MailSubject,
                            ' which receives the trimmed machine name as its argument.
                            myMail.Subject = pname & GetResstring("MailSubject", SystemInformation.ComputerName.Trim)
                            myMail.IsBodyHtml = False
                            ' The body is sent as plain text in UTF-8, so non-ASCII characters in
                            ' the resource texts or server names reach the recipient unchanged.
                            myMail.BodyEncoding = System.Text.Encoding.UTF8
                            ' The body starts with the Mail_nodirectanswer text and a blank line,
                            ' then carries the same quoted server list and start text as the log
                            ' entry.
                            myMail.Body = GetResstring("Mail_nodirectanswer") & vbNewLine & vbNewLine
                            myMail.Body = myMail.Body & """" & M_Backup.GetAllServerName & """" & GetResstring("backup_start_wartung")

                            ' Send is synchronous, so the index maintenance below starts only
                            ' after the mail has gone out or the send has failed.
                            mySmtpClient.Send(myMail)
                        End Using
                    End Using
            End Select

        Catch ex As Exception

        End Try

        ' MyConn is the long-lived connection of one group. Each of the four blocks assigns it
        ' from its own factory, runs all listing batches of that group on it, and closes it at the
        ' end of the block.
        Dim MyConn As SqlConnection
        ' tmpconn is the short-lived connection for one ALTER INDEX command. It is assigned and
        ' closed inside the row loop of each block.
        Dim tmpconn As SqlConnection

        ' reader and Rst2 are shared by all four blocks. Each database gets a new command and
        ' reader, and the previous ones are only unreferenced.
        Dim reader As SqlDataReader
        Dim Rst2 As SqlCommand

        ' A Nothing array skips this whole group without opening a connection.
        If Not konv_databases Is Nothing Then
            ' No Open call follows, and ExecuteReader needs an open connection, so GETCONN must
            ' return a connection that is already open. The call sits outside the per-database Try
            ' blocks, so a failure here does not become a line in MsgFehler.
            MyConn = GETCONN()
            ' An empty array gives an upper bound of -1, so the loop does not run. The connection
            ' is still opened and closed.
            For t = 0 To konv_databases.GetUpperBound(0)
                ' The Try spans building the batch, running it, and the whole row loop. Any
                ' failure while listing one database ends work only for that database, and the For
                ' loop continues with the next index t.
                Try
                    ' *** Index Defrag *****************************************************************************

                    Abfrage = "USE [" & konv_databases(t).Trim.Replace("]", "]]") & "]"

                    ' SET NOCOUNT ON stops the "rows affected" messages from the temp table
                    ' inserts from being sent back with the batch.
                    Abfrage = Abfrage & vbNewLine & "SET NOCOUNT ON;"
                    ' These variables live for the whole batch. The cursor loop below overwrites
                    ' them for each fetched row rather than declaring new ones.
                    Abfrage = Abfrage & vbNewLine & "DECLARE @objectid int;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @indexid int;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @partitioncount bigint;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @schemaname nvarchar(130);"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @objectname nvarchar(130);"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @indexname nvarchar(130); "
                    Abfrage = Abfrage & vbNewLine & "DECLARE @partitionnum bigint;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @partitions bigint;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @frag float;"
                    ' @command has the same nvarchar(4000) width as the icomm column, so the ALTER
                    ' INDEX text fits the temp table column it is inserted into.
                    Abfrage = Abfrage & vbNewLine & "DECLARE @command nvarchar(4000); "

                    Abfrage = Abfrage & vbNewLine & "--DROP TABLE #work_to_do;"
                    ' CURSOR_STATUS for a global cursor returns -3 when no such cursor exists, and
                    ' -1 or higher when it exists, open or closed. MyConn keeps one session for
                    ' all databases of a group. A batch that stopped between DECLARE and
                    ' DEALLOCATE would leave partitions behind, and without this step the next
                    ' DECLARE partitions would fail.
                    Abfrage = Abfrage & vbNewLine & "IF CURSOR_STATUS('global', 'partitions') >= -1 DEALLOCATE partitions;"
                    ' Temp tables belong to the session, which MyConn keeps across databases.
                    ' Tables left by a batch that stopped before its DROP lines are removed here;
                    ' without these checks the CREATE TABLE and SELECT INTO below would fail
                    ' because the names already exist.
                    Abfrage = Abfrage & vbNewLine & "IF OBJECT_ID('tempdb..#work_to_do') IS NOT NULL DROP TABLE #work_to_do;"
                    Abfrage = Abfrage & vbNewLine & "IF OBJECT_ID('tempdb..#MyTempTable') IS NOT NULL DROP TABLE #MyTempTable;"
                    ' #MyTempTable collects one row per partition to process: icomm holds the
                    ' ALTER INDEX text, iname and itab the bracketed names, itodo REBUILD or
                    ' REORGANIZE, and ifrag the fragmentation percent. The VB loop reads these
                    ' columns by name.
                    Abfrage = Abfrage & vbNewLine & "CREATE TABLE #MyTempTable (icomm nvarchar(4000),iname nvarchar(130),itab nvarchar(130),itodo nvarchar(10),ifrag float)"
                    Abfrage = Abfrage & vbNewLine & "-- Conditionally select tables and indexes from the sys.dm_db_index_physical_stats function and convert object and index IDs to names."
                    ' The aliased columns form #work_to_do in the order objectid, indexid,
                    ' partitionnum, frag. The FETCH INTO list below relies on exactly this order.
                    Abfrage = Abfrage & vbNewLine & "SELECT object_id AS objectid,index_id AS indexid,partition_number AS partitionnum,avg_fragmentation_in_percent AS frag"
                    Abfrage = Abfrage & vbNewLine & "INTO #work_to_do"
                    ' DB_ID() makes the scan cover the database selected by the USE line.
                    ' 'LIMITED' is the cheapest scan mode of this function.
                    Abfrage = Abfrage & vbNewLine & "FROM sys.dm_db_index_physical_stats (DB_ID(), NULL, NULL , NULL, 'LIMITED')"
                    ' The threshold is written into the SQL text with format "00.0", which uses
                    ' the current culture's decimal separator. The comma is replaced because T-SQL
                    ' only accepts a point: 7.5 under a German culture gives "07,5", which becomes
                    ' "07.5". Values are rounded to one decimal, so 12.34 becomes "12.3". index_id
                    ' > 0 leaves out heaps, which have no index to alter.
                    Abfrage = Abfrage & vbNewLine & "WHERE avg_fragmentation_in_percent >= " & DB_CONN.IndexProz_min.ToString("00.0").Trim.Replace(",", ".") & " AND index_id > 0;"
                    Abfrage = Abfrage & vbNewLine & "-- Declare the cursor for the list of partitions to be processed."
                    ' SELECT * ties the cursor's column order to #work_to_do. Adding or reordering
                    ' columns in the SELECT INTO above therefore needs the same change in the
                    ' FETCH INTO list.
                    Abfrage = Abfrage & vbNewLine & "DECLARE partitions CURSOR FOR SELECT * FROM #work_to_do;"
                    Abfrage = Abfrage & vbNewLine & "-- Open the cursor."
                    Abfrage = Abfrage & vbNewLine & "OPEN partitions;"
                    Abfrage = Abfrage & vbNewLine & "-- Loop through the partitions."
                    ' The loop condition is always true, so the BREAK after FETCH is the loop's
                    ' only exit.
                    Abfrage = Abfrage & vbNewLine & "While (1 = 1)"
                    Abfrage = Abfrage & vbNewLine & "BEGIN;"
                    Abfrage = Abfrage & vbNewLine & "FETCH NEXT"
                    Abfrage = Abfrage & vbNewLine & "FROM partitions"
                    Abfrage = Abfrage & vbNewLine & "INTO @objectid, @indexid, @partitionnum, @frag;"
                    ' The loop ends when FETCH reports no further row (status -1) or a missing row
                    ' (status -2).
                    Abfrage = Abfrage & vbNewLine & "IF @@FETCH_STATUS < 0 BREAK;"
                    ' QUOTENAME brackets the names so that the ALTER INDEX text stays valid for
                    ' names with spaces or special characters.
                    Abfrage = Abfrage & vbNewLine & "SELECT @objectname = QUOTENAME(o.name), @schemaname = QUOTENAME(s.name)"
                    ' Joining sys.schemas supplies the schema name. The generated command
                    ' therefore names the table as schema.table and does not depend on the
                    ' session's default schema.
                    Abfrage = Abfrage & vbNewLine & "FROM sys.objects AS o"
                    Abfrage = Abfrage & vbNewLine & "JOIN sys.schemas as s ON s.schema_id = o.schema_id"
                    ' Filtering on @objectid picks the table the fetched index belongs to, and one
                    ' SELECT sets both the object name and the schema name.
                    Abfrage = Abfrage & vbNewLine & "WHERE o.object_id = @objectid;"
                    ' The index name is looked up by object id and index id together, since an
                    ' index_id identifies an index only within its own table.
                    Abfrage = Abfrage & vbNewLine & "SELECT @indexname = QUOTENAME(name)"
                    Abfrage = Abfrage & vbNewLine & "FROM sys.indexes"
                    Abfrage = Abfrage & vbNewLine & "WHERE  object_id = @objectid AND index_id = @indexid;"
                    ' The partition count decides whether the command gets a PARTITION clause.
                    ' sys.dm_db_index_physical_stats returns one row per partition, so a
                    ' partitioned index can produce several commands, one for each partition at or
                    ' above the minimum.
                    Abfrage = Abfrage & vbNewLine & "SELECT @partitioncount = count (*)"
                    Abfrage = Abfrage & vbNewLine & "FROM sys.partitions"
                    Abfrage = Abfrage & vbNewLine & "WHERE object_id = @objectid AND index_id = @indexid;"
                    Abfrage = Abfrage & vbNewLine & "-- 30 is an arbitrary decision point at which to switch between reorganizing and rebuilding."
                    ' IndexProz_max, not a fixed 30, splits the two actions: fragmentation below
                    ' it gives REORGANIZE, at or above it gives REBUILD. The two IF conditions are
                    ' exact complements, so exactly one of them sets @command. With min 10 and max
                    ' 30, a value of 12.0 is reorganized, 30.0 is rebuilt, and 8.0 is never
                    ' listed.
                    Abfrage = Abfrage & vbNewLine & "IF @frag < " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    Abfrage = Abfrage & vbNewLine & "SET @command = N'ALTER INDEX ' + @indexname + N' ON ' + @schemaname + N'.' + @objectname + N' REORGANIZE';"
                    ' When IndexProz_min is at or above IndexProz_max, every listed index is also
                    ' at or above the maximum, so every row becomes a REBUILD. For example, min 40
                    ' and max 30 never produce a REORGANIZE.
                    Abfrage = Abfrage & vbNewLine & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    ' SORT_IN_TEMPDB = ON puts the intermediate sort of the rebuild in tempdb
                    ' rather than in the user database.
                    Abfrage = Abfrage & vbNewLine & "SET @command = N'ALTER INDEX ' + @indexname + N' ON ' + @schemaname + N'.' + @objectname + N' REBUILD';"
                    ' Only an index spread over more than one partition gets a PARTITION clause;
                    ' with a single partition the whole index is processed.
                    Abfrage = Abfrage & vbNewLine & "IF @partitioncount > 1"
                    ' Example of a full command: partition 3 of index [IX] on [dbo].[T], with 4
                    ' partitions, 45.0 percent fragmentation and a maximum of 30, becomes ALTER
                    ' INDEX [IX] ON [dbo].[T] REBUILD PARTITION=3 WITH (SORT_IN_TEMPDB = ON). At
                    ' 15.0 percent it becomes ALTER INDEX [IX] ON [dbo].[T] REORGANIZE
                    ' PARTITION=3.
                    Abfrage = Abfrage & vbNewLine & "SET @command = @command + N' PARTITION=' + CAST(@partitionnum AS nvarchar(10));"
                    Abfrage = Abfrage & vbNewLine & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    Abfrage = Abfrage & vbNewLine & "SET @command = @command + N' WITH (SORT_IN_TEMPDB = ON)';"
                    ' This test must use the same threshold as the two SET lines above so that the
                    ' itodo label matches the command stored in icomm.
                    Abfrage = Abfrage & vbNewLine & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    ' The label written to itodo is the one the report shows. The ifrag column
                    ' gets the fragmentation value that chose the action.
                    Abfrage = Abfrage & vbNewLine & "INSERT INTO #MyTempTable VALUES (@command,@indexname,@objectname,N'REBUILD',@frag);"
                    ' In T-SQL, IF and Else each govern exactly the one statement that follows.
                    ' This Else pairs with the IF two lines up, so no BEGIN and END are needed.
                    Abfrage = Abfrage & vbNewLine & "Else"
                    Abfrage = Abfrage & vbNewLine & "INSERT INTO #MyTempTable VALUES (@command,@indexname,@objectname,N'REORGANIZE',@frag);"
                    ' This END closes the BEGIN of the WHILE loop. Everything from FETCH to here
                    ' runs once per row of #work_to_do.
                    Abfrage = Abfrage & vbNewLine & "END;"
                    Abfrage = Abfrage & vbNewLine & "-- Close and deallocate the cursor."
                    ' The cursor is closed and deallocated before the result SELECT, so the name
                    ' partitions is free for the next database's batch on the same connection.
                    Abfrage = Abfrage & vbNewLine & "CLOSE partitions;"
                    Abfrage = Abfrage & vbNewLine & "DEALLOCATE partitions;"
                    ' The batch only lists the commands and alters nothing itself. This SELECT is
                    ' the result set the reader sees. The commands then run one by one from the
                    ' client, so each one can fail on its own without stopping the rest.
                    Abfrage = Abfrage & vbNewLine & "select * FROM #MyTempTable"
                    Abfrage = Abfrage & vbNewLine & "-- Drop the temporary table."
                    ' If the batch stops before reaching these drops, the IF OBJECT_ID checks at
                    ' the top of the next batch on MyConn remove the leftover tables.
                    Abfrage = Abfrage & vbNewLine & "DROP TABLE #work_to_do;"
                    Abfrage = Abfrage & vbNewLine & "DROP TABLE #MyTempTable;"

                    ' A new SqlCommand is created for each database; the previous one is not
                    ' reused.
                    Rst2 = New SqlCommand
                    Rst2.CommandText = Abfrage
                    Rst2.CommandType = CommandType.Text
                    ' The listing runs on MyConn, whose session keeps the database chosen by the
                    ' USE line for the rest of the batch.
                    Rst2.Connection = MyConn
                    ' CommandTimeout is in seconds and covers the whole listing batch, including
                    ' the fragmentation scan. Each ALTER INDEX command below gets the same limit.
                    Rst2.CommandTimeout = DB_CONN.TimeOut
                    ' With SET NOCOUNT ON and no other statement returning rows to the client, the
                    ' reader's result set is the final select of #MyTempTable. Its columns are
                    ' therefore icomm, iname, itab, itodo and ifrag.
                    reader = Rst2.ExecuteReader()
                    ' HasRows is False when no index of this database reached IndexProz_min. Such
                    ' a database adds nothing to Msg or MsgFehler and so does not appear in the
                    ' report at all.
                    If reader.HasRows Then
                        ' intj and intk count successes and failures for the current database.
                        ' They are reset for each database, so each report gets one "DB:" header
                        ' line before that database's first entry.
                        Dim intj As Integer = 0
                        ' intk is the failure-side flag for MsgFehler and is used exactly like
                        ' intj is for Msg.
                        Dim intk As Integer = 0
                        ' Each row is one command for one index or one index partition. Rows are
                        ' handled in the order the final SELECT returns them, which has no ORDER
                        ' BY.
                        While reader.Read()
                            Try
                                ' A second connection is opened for each command because MyConn
                                ' still has the listing reader open. A connection without multiple
                                ' active result sets cannot run another command while a reader is
                                ' open on it.
                                tmpconn = GETCONN()
                                Dim cmd1 = New SqlCommand
                                ' A new connection starts in its login's default database, so the
                                ' USE prefix is needed for the stored schema and table names to
                                ' resolve in the database being maintained. A "]" in the name is
                                ' doubled to keep the bracketed identifier intact, so "a]b"
                                ' becomes "[a]]b]".
                                cmd1.CommandText = "USE [" & konv_databases(t).Trim.Replace("]", "]]") & "]" & vbNewLine &
                                    CStr(auslesenparam(reader("icomm"), DbType.String, "")).Trim
                                cmd1.CommandType = CommandType.Text
                                cmd1.Connection = tmpconn
                                ' The ALTER INDEX gets the same timeout as the listing batch, so a
                                ' single long rebuild can use up the whole limit on its own.
                                cmd1.CommandTimeout = DB_CONN.TimeOut
                                ' ExecuteNonQuery blocks until the ALTER INDEX ends or the timeout
                                ' expires. A timeout or any SQL error throws into the Catch below,
                                ' so the row is reported as not done and the loop moves on.
                                cmd1.ExecuteNonQuery()
                                If Not Rst2 Is Nothing Then
                                    ' Clearing Rst2 only drops this variable's reference to the
                                    ' listing command. The reader variable still refers to the
                                    ' open reader, which the While loop keeps reading on MyConn.
                                    Rst2 = Nothing
                                End If
                                ' The connection for this command is closed before the report line
                                ' is written. The Catch closes it too, so the per-row connection
                                ' is closed on both paths.
                                CLOSECONN(tmpconn)
                                ' The "DB:" header goes into Msg only after a command for this
                                ' database succeeded. A database whose commands all failed
                                ' therefore appears only in MsgFehler.
                                If intj = 0 Then
                                    ' Example: if Msg already holds lines for database A and the
                                    ' first success in database B follows, Msg gains a line break
                                    ' and "DB: B". For the very first success of the run, Msg
                                    ' becomes just "DB: B".
                                    Msg = IIf(Msg = "", "DB: " & konv_databases(t).Trim, Msg & vbNewLine & "DB: " & konv_databases(t).Trim)
                                End If
                                ' intj is only ever compared with 0, so it works as a "header
                                ' written" flag for Msg; its count is not used elsewhere.
                                intj += 1

                                ' ifrag is formatted with "00.00", so 7.456 gives "07.46" with the
                                ' culture's decimal separator.
                                MessageString = GetResstring("db_wartung_index",
                                                                  CStr(auslesenparam(reader("iname"), DbType.String, "")).Trim,
                                                                  CStr(auslesenparam(reader("itab"), DbType.String, "")).Trim,
                                                                  CDbl(auslesenparam(reader("ifrag"), DbType.Double, 0)).ToString("00.00"),
                                                                  CStr(auslesenparam(reader("itodo"), DbType.String, "")).Trim)
                                ' The four values passed to GetResstring are, in order, the index
                                ' name, the table name, the fragmentation and the action label,
                                ' all taken from the current row. Appending with a line break
                                ' gives one report line per index.
                                Msg = IIf(Msg = "", MessageString, Msg & vbNewLine & MessageString)


                            Catch e As Exception

                                ' A failed command does not stop the loop. It is reported with the
                                ' "db_wartung_index_not" text, and the next row is processed.
                                If intk = 0 Then
                                    ' Inside this Catch the reader is still on the row whose
                                    ' command failed, so the failure line names that index. The
                                    ' header is built the same way as in Msg, with a line break
                                    ' only when MsgFehler already has text.
                                    MsgFehler = IIf(MsgFehler = "", "DB: " & konv_databases(t).Trim, MsgFehler & vbNewLine & "DB: " & konv_databases(t).Trim)
                                End If
                                intk += 1
                                MessageString = GetResstring("db_wartung_index_not",
                                                                  CStr(auslesenparam(reader("iname"), DbType.String, "")).Trim,
                                                                  CStr(auslesenparam(reader("itab"), DbType.String, "")).Trim,
                                                                  CDbl(auslesenparam(reader("ifrag"), DbType.Double, 0)).ToString("00.00"),
                                                                  CStr(auslesenparam(reader("itodo"), DbType.String, "")).Trim)

                                ' The failure line does not include the exception message. Only
                                ' the whole-database Catch below records e.Message, so a failed
                                ' ALTER INDEX shows which index failed but not why.
                                MsgFehler = IIf(MsgFehler = "", MessageString, MsgFehler & vbNewLine & MessageString)

                                If Not Rst2 Is Nothing Then
                                    Rst2 = Nothing
                                End If
                                CLOSECONN(tmpconn)
                            End Try

                        End While
                    End If
                    ' The next database's batch runs on the same MyConn, so the listing reader has
                    ' to be closed here before the For loop moves on.
                    If Not reader.IsClosed Then
                        reader.Close()
                    End If


                    If Not Rst2 Is Nothing Then
                        Rst2 = Nothing
                    End If

                Catch e As Exception
                    ' An error while listing, such as a database that cannot be opened, ends work
                    ' on this database and moves on to the next one. The database and the error
                    ' go into the error report.
                    MsgFehler = IIf(MsgFehler = "", "DB: " & konv_databases(t).Trim & " - " & e.Message, MsgFehler & vbNewLine & "DB: " & konv_databases(t).Trim & " - " & e.Message)
                    If Not Rst2 Is Nothing Then
                        Rst2 = Nothing
                    End If
                End Try
            Next
            If Not Rst2 Is Nothing Then
                Rst2 = Nothing
            End If
            ' CLOSECONN runs once per group, after all of its databases, so the same connection
            ' served every listing batch of the group.
            CLOSECONN(MyConn)
        End If


        ' Same as the block above, for DATABASES_1 with GETCONN_1 and TimeOut_1. The four blocks
        ' are otherwise identical, so any change to the SQL or the reporting must be made in all
        ' four.
        If Not konv_databases_1 Is Nothing Then
            ' Second group: GETCONN_1 must also return an open connection, because the listing
            ' batch runs on it without an Open call, just as in the first block.
            MyConn = GETCONN_1()
            For t = 0 To konv_databases_1.GetUpperBound(0)
                Try
                    ' *** Index Defrag *****************************************************************************

                    Abfrage = "USE [" & konv_databases_1(t).Trim.Replace("]", "]]") & "]"

                    Abfrage = Abfrage & vbNewLine & "SET NOCOUNT ON;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @objectid int;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @indexid int;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @partitioncount bigint;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @schemaname nvarchar(130);"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @objectname nvarchar(130);"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @indexname nvarchar(130); "
                    Abfrage = Abfrage & vbNewLine & "DECLARE @partitionnum bigint;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @partitions bigint;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @frag float;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @command nvarchar(4000); "

                    Abfrage = Abfrage & vbNewLine & "--DROP TABLE #work_to_do;"
                    Abfrage = Abfrage & vbNewLine & "IF CURSOR_STATUS('global', 'partitions') >= -1 DEALLOCATE partitions;"
                    Abfrage = Abfrage & vbNewLine & "IF OBJECT_ID('tempdb..#work_to_do') IS NOT NULL DROP TABLE #work_to_do;"
                    Abfrage = Abfrage & vbNewLine & "IF OBJECT_ID('tempdb..#MyTempTable') IS NOT NULL DROP TABLE #MyTempTable;"
                    Abfrage = Abfrage & vbNewLine & "CREATE TABLE #MyTempTable (icomm nvarchar(4000),iname nvarchar(130),itab nvarchar(130),itodo nvarchar(10),ifrag float)"
                    Abfrage = Abfrage & vbNewLine & "-- Conditionally select tables and indexes from the sys.dm_db_index_physical_stats function and convert object and index IDs to names."
                    Abfrage = Abfrage & vbNewLine & "SELECT object_id AS objectid,index_id AS indexid,partition_number AS partitionnum,avg_fragmentation_in_percent AS frag"
                    Abfrage = Abfrage & vbNewLine & "INTO #work_to_do"
                    Abfrage = Abfrage & vbNewLine & "FROM sys.dm_db_index_physical_stats (DB_ID(), NULL, NULL , NULL, 'LIMITED')"
                    Abfrage = Abfrage & vbNewLine & "WHERE avg_fragmentation_in_percent >= " & DB_CONN.IndexProz_min.ToString("00.0").Trim.Replace(",", ".") & " AND index_id > 0;"
                    Abfrage = Abfrage & vbNewLine & "-- Declare the cursor for the list of partitions to be processed."
                    Abfrage = Abfrage & vbNewLine & "DECLARE partitions CURSOR FOR SELECT * FROM #work_to_do;"
                    Abfrage = Abfrage & vbNewLine & "-- Open the cursor."
                    Abfrage = Abfrage & vbNewLine & "OPEN partitions;"
                    Abfrage = Abfrage & vbNewLine & "-- Loop through the partitions."
                    Abfrage = Abfrage & vbNewLine & "While (1 = 1)"
                    Abfrage = Abfrage & vbNewLine & "BEGIN;"
                    Abfrage = Abfrage & vbNewLine & "FETCH NEXT"
                    Abfrage = Abfrage & vbNewLine & "FROM partitions"
                    Abfrage = Abfrage & vbNewLine & "INTO @objectid, @indexid, @partitionnum, @frag;"
                    Abfrage = Abfrage & vbNewLine & "IF @@FETCH_STATUS < 0 BREAK;"
                    Abfrage = Abfrage & vbNewLine & "SELECT @objectname = QUOTENAME(o.name), @schemaname = QUOTENAME(s.name)"
                    Abfrage = Abfrage & vbNewLine & "FROM sys.objects AS o"
                    Abfrage = Abfrage & vbNewLine & "JOIN sys.schemas as s ON s.schema_id = o.schema_id"
                    Abfrage = Abfrage & vbNewLine & "WHERE o.object_id = @objectid;"
                    Abfrage = Abfrage & vbNewLine & "SELECT @indexname = QUOTENAME(name)"
                    Abfrage = Abfrage & vbNewLine & "FROM sys.indexes"
                    Abfrage = Abfrage & vbNewLine & "WHERE  object_id = @objectid AND index_id = @indexid;"
                    Abfrage = Abfrage & vbNewLine & "SELECT @partitioncount = count (*)"
                    Abfrage = Abfrage & vbNewLine & "FROM sys.partitions"
                    Abfrage = Abfrage & vbNewLine & "WHERE object_id = @objectid AND index_id = @indexid;"
                    Abfrage = Abfrage & vbNewLine & "-- 30 is an arbitrary decision point at which to switch between reorganizing and rebuilding."
                    Abfrage = Abfrage & vbNewLine & "IF @frag < " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    Abfrage = Abfrage & vbNewLine & "SET @command = N'ALTER INDEX ' + @indexname + N' ON ' + @schemaname + N'.' + @objectname + N' REORGANIZE';"
                    Abfrage = Abfrage & vbNewLine & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    Abfrage = Abfrage & vbNewLine & "SET @command = N'ALTER INDEX ' + @indexname + N' ON ' + @schemaname + N'.' + @objectname + N' REBUILD';"
                    Abfrage = Abfrage & vbNewLine & "IF @partitioncount > 1"
                    Abfrage = Abfrage & vbNewLine & "SET @command = @command + N' PARTITION=' + CAST(@partitionnum AS nvarchar(10));"
                    Abfrage = Abfrage & vbNewLine & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    Abfrage = Abfrage & vbNewLine & "SET @command = @command + N' WITH (SORT_IN_TEMPDB = ON)';"
                    Abfrage = Abfrage & vbNewLine & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    Abfrage = Abfrage & vbNewLine & "INSERT INTO #MyTempTable VALUES (@command,@indexname,@objectname,N'REBUILD',@frag);"
                    Abfrage = Abfrage & vbNewLine & "Else"
                    Abfrage = Abfrage & vbNewLine & "INSERT INTO #MyTempTable VALUES (@command,@indexname,@objectname,N'REORGANIZE',@frag);"
                    Abfrage = Abfrage & vbNewLine & "END;"
                    Abfrage = Abfrage & vbNewLine & "-- Close and deallocate the cursor."
                    Abfrage = Abfrage & vbNewLine & "CLOSE partitions;"
                    Abfrage = Abfrage & vbNewLine & "DEALLOCATE partitions;"
                    Abfrage = Abfrage & vbNewLine & "select * FROM #MyTempTable"
                    Abfrage = Abfrage & vbNewLine & "-- Drop the temporary table."
                    Abfrage = Abfrage & vbNewLine & "DROP TABLE #work_to_do;"
                    Abfrage = Abfrage & vbNewLine & "DROP TABLE #MyTempTable;"

                    Rst2 = New SqlCommand
                    Rst2.CommandText = Abfrage
                    Rst2.CommandType = CommandType.Text
                    Rst2.Connection = MyConn
                    ' TimeOut_1 bounds both this group's listing batch and each of its ALTER INDEX
                    ' commands, independent of the TimeOut used by the first group.
                    Rst2.CommandTimeout = DB_CONN.TimeOut_1
                    reader = Rst2.ExecuteReader()
                    If reader.HasRows Then
                        Dim intj As Integer = 0
                        Dim intk As Integer = 0
                        While reader.Read()
                            Try
                                ' Per-command connections for this group come from GETCONN_1, the
                                ' same factory that opened MyConn for this group.
                                tmpconn = GETCONN_1()
                                Dim cmd1 = New SqlCommand
                                cmd1.CommandText = "USE [" & konv_databases_1(t).Trim.Replace("]", "]]") & "]" & vbNewLine &
                                    CStr(auslesenparam(reader("icomm"), DbType.String, "")).Trim
                                cmd1.CommandType = CommandType.Text
                                cmd1.Connection = tmpconn
                                cmd1.CommandTimeout = DB_CONN.TimeOut_1
                                cmd1.ExecuteNonQuery()
                                If Not Rst2 Is Nothing Then
                                    Rst2 = Nothing
                                End If
                                CLOSECONN(tmpconn)
                                If intj = 0 Then
                                    Msg = IIf(Msg = "", "DB: " & konv_databases_1(t).Trim, Msg & vbNewLine & "DB: " & konv_databases_1(t).Trim)
                                End If
                                intj += 1


                                MessageString = GetResstring("db_wartung_index",
                 CStr(auslesenparam(reader("iname"), DbType.String, "")).Trim,
                 CStr(auslesenparam(reader("itab"), DbType.String, "")).Trim,
                 CDbl(auslesenparam(reader("ifrag"), DbType.Double, 0)).ToString("00.00"),
                 CStr(auslesenparam(reader("itodo"), DbType.String, "")).Trim)
                                Msg = IIf(Msg = "", MessageString, Msg & vbNewLine & MessageString)

                            Catch e As Exception


                                If intk = 0 Then
                                    MsgFehler = IIf(MsgFehler = "", "DB: " & konv_databases_1(t).Trim, MsgFehler & vbNewLine & "DB: " & konv_databases_1(t).Trim)
                                End If
                                intk += 1
                                MessageString = GetResstring("db_wartung_index_not",
                    CStr(auslesenparam(reader("iname"), DbType.String, "")).Trim,
                    CStr(auslesenparam(reader("itab"), DbType.String, "")).Trim,
                    CDbl(auslesenparam(reader("ifrag"), DbType.Double, 0)).ToString("00.00"),
                    CStr(auslesenparam(reader("itodo"), DbType.String, "")).Trim)

                                MsgFehler = IIf(MsgFehler = "", MessageString, MsgFehler & vbNewLine & MessageString)
                                If Not Rst2 Is Nothing Then
                                    Rst2 = Nothing
                                End If
                                CLOSECONN(tmpconn)
                            End Try

                        End While
                    End If
                    If Not reader.IsClosed Then
                        reader.Close()
                    End If


                    If Not Rst2 Is Nothing Then
                        Rst2 = Nothing
                    End If

                Catch e As Exception
                    MsgFehler = IIf(MsgFehler = "", "DB: " & konv_databases_1(t).Trim & " - " & e.Message, MsgFehler & vbNewLine & "DB: " & konv_databases_1(t).Trim & " - " & e.Message)
                    If Not Rst2 Is Nothing Then
                        Rst2 = Nothing
                    End If
                End Try
            Next
            If Not Rst2 Is Nothing Then
                Rst2 = Nothing
            End If
            CLOSECONN(MyConn)
        End If


        ' Same pattern for DATABASES_2 with GETCONN_2 and TimeOut_2.
        If Not konv_databases_2 Is Nothing Then
            ' Third group: as in the groups before it, the listing batch and the per-command
            ' connections both come from GETCONN_2, and both use TimeOut_2.
            MyConn = GETCONN_2()
            For t = 0 To konv_databases_2.GetUpperBound(0)
                Try
                    ' *** Index Defrag *****************************************************************************

                    Abfrage = "USE [" & konv_databases_2(t).Trim.Replace("]", "]]") & "]"

                    Abfrage = Abfrage & vbNewLine & "SET NOCOUNT ON;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @objectid int;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @indexid int;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @partitioncount bigint;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @schemaname nvarchar(130);"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @objectname nvarchar(130);"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @indexname nvarchar(130); "
                    Abfrage = Abfrage & vbNewLine & "DECLARE @partitionnum bigint;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @partitions bigint;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @frag float;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @command nvarchar(4000); "

                    Abfrage = Abfrage & vbNewLine & "--DROP TABLE #work_to_do;"
                    Abfrage = Abfrage & vbNewLine & "IF CURSOR_STATUS('global', 'partitions') >= -1 DEALLOCATE partitions;"
                    Abfrage = Abfrage & vbNewLine & "IF OBJECT_ID('tempdb..#work_to_do') IS NOT NULL DROP TABLE #work_to_do;"
                    Abfrage = Abfrage & vbNewLine & "IF OBJECT_ID('tempdb..#MyTempTable') IS NOT NULL DROP TABLE #MyTempTable;"
                    Abfrage = Abfrage & vbNewLine & "CREATE TABLE #MyTempTable (icomm nvarchar(4000),iname nvarchar(130),itab nvarchar(130),itodo nvarchar(10),ifrag float)"
                    Abfrage = Abfrage & vbNewLine & "-- Conditionally select tables and indexes from the sys.dm_db_index_physical_stats function and convert object and index IDs to names."
                    Abfrage = Abfrage & vbNewLine & "SELECT object_id AS objectid,index_id AS indexid,partition_number AS partitionnum,avg_fragmentation_in_percent AS frag"
                    Abfrage = Abfrage & vbNewLine & "INTO #work_to_do"
                    Abfrage = Abfrage & vbNewLine & "FROM sys.dm_db_index_physical_stats (DB_ID(), NULL, NULL , NULL, 'LIMITED')"
                    Abfrage = Abfrage & vbNewLine & "WHERE avg_fragmentation_in_percent >= " & DB_CONN.IndexProz_min.ToString("00.0").Trim.Replace(",", ".") & " AND index_id > 0;"
                    Abfrage = Abfrage & vbNewLine & "-- Declare the cursor for the list of partitions to be processed."
                    Abfrage = Abfrage & vbNewLine & "DECLARE partitions CURSOR FOR SELECT * FROM #work_to_do;"
                    Abfrage = Abfrage & vbNewLine & "-- Open the cursor."
                    Abfrage = Abfrage & vbNewLine & "OPEN partitions;"
                    Abfrage = Abfrage & vbNewLine & "-- Loop through the partitions."
                    Abfrage = Abfrage & vbNewLine & "While (1 = 1)"
                    Abfrage = Abfrage & vbNewLine & "BEGIN;"
                    Abfrage = Abfrage & vbNewLine & "FETCH NEXT"
                    Abfrage = Abfrage & vbNewLine & "FROM partitions"
                    Abfrage = Abfrage & vbNewLine & "INTO @objectid, @indexid, @partitionnum, @frag;"
                    Abfrage = Abfrage & vbNewLine & "IF @@FETCH_STATUS < 0 BREAK;"
                    Abfrage = Abfrage & vbNewLine & "SELECT @objectname = QUOTENAME(o.name), @schemaname = QUOTENAME(s.name)"
                    Abfrage = Abfrage & vbNewLine & "FROM sys.objects AS o"
                    Abfrage = Abfrage & vbNewLine & "JOIN sys.schemas as s ON s.schema_id = o.schema_id"
                    Abfrage = Abfrage & vbNewLine & "WHERE o.object_id = @objectid;"
                    Abfrage = Abfrage & vbNewLine & "SELECT @indexname = QUOTENAME(name)"
                    Abfrage = Abfrage & vbNewLine & "FROM sys.indexes"
                    Abfrage = Abfrage & vbNewLine & "WHERE  object_id = @objectid AND index_id = @indexid;"
                    Abfrage = Abfrage & vbNewLine & "SELECT @partitioncount = count (*)"
                    Abfrage = Abfrage & vbNewLine & "FROM sys.partitions"
                    Abfrage = Abfrage & vbNewLine & "WHERE object_id = @objectid AND index_id = @indexid;"
                    Abfrage = Abfrage & vbNewLine & "-- 30 is an arbitrary decision point at which to switch between reorganizing and rebuilding."
                    Abfrage = Abfrage & vbNewLine & "IF @frag < " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    Abfrage = Abfrage & vbNewLine & "SET @command = N'ALTER INDEX ' + @indexname + N' ON ' + @schemaname + N'.' + @objectname + N' REORGANIZE';"
                    Abfrage = Abfrage & vbNewLine & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    Abfrage = Abfrage & vbNewLine & "SET @command = N'ALTER INDEX ' + @indexname + N' ON ' + @schemaname + N'.' + @objectname + N' REBUILD';"
                    Abfrage = Abfrage & vbNewLine & "IF @partitioncount > 1"
                    Abfrage = Abfrage & vbNewLine & "SET @command = @command + N' PARTITION=' + CAST(@partitionnum AS nvarchar(10));"
                    Abfrage = Abfrage & vbNewLine & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    Abfrage = Abfrage & vbNewLine & "SET @command = @command + N' WITH (SORT_IN_TEMPDB = ON)';"
                    Abfrage = Abfrage & vbNewLine & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    Abfrage = Abfrage & vbNewLine & "INSERT INTO #MyTempTable VALUES (@command,@indexname,@objectname,N'REBUILD',@frag);"
                    Abfrage = Abfrage & vbNewLine & "Else"
                    Abfrage = Abfrage & vbNewLine & "INSERT INTO #MyTempTable VALUES (@command,@indexname,@objectname,N'REORGANIZE',@frag);"
                    Abfrage = Abfrage & vbNewLine & "END;"
                    Abfrage = Abfrage & vbNewLine & "-- Close and deallocate the cursor."
                    Abfrage = Abfrage & vbNewLine & "CLOSE partitions;"
                    Abfrage = Abfrage & vbNewLine & "DEALLOCATE partitions;"
                    Abfrage = Abfrage & vbNewLine & "select * FROM #MyTempTable"
                    Abfrage = Abfrage & vbNewLine & "-- Drop the temporary table."
                    Abfrage = Abfrage & vbNewLine & "DROP TABLE #work_to_do;"
                    Abfrage = Abfrage & vbNewLine & "DROP TABLE #MyTempTable;"

                    Rst2 = New SqlCommand
                    Rst2.CommandText = Abfrage
                    Rst2.CommandType = CommandType.Text
                    Rst2.Connection = MyConn
                    Rst2.CommandTimeout = DB_CONN.TimeOut_2
                    reader = Rst2.ExecuteReader()
                    If reader.HasRows Then
                        Dim intj As Integer = 0
                        Dim intk As Integer = 0
                        While reader.Read()
                            Try
                                tmpconn = GETCONN_2()
                                Dim cmd1 = New SqlCommand
                                cmd1.CommandText = "USE [" & konv_databases_2(t).Trim.Replace("]", "]]") & "]" & vbNewLine &
                                    CStr(auslesenparam(reader("icomm"), DbType.String, "")).Trim
                                cmd1.CommandType = CommandType.Text
                                cmd1.Connection = tmpconn
                                cmd1.CommandTimeout = DB_CONN.TimeOut_2
                                cmd1.ExecuteNonQuery()
                                If Not Rst2 Is Nothing Then
                                    Rst2 = Nothing
                                End If
                                CLOSECONN(tmpconn)
                                If intj = 0 Then
                                    Msg = IIf(Msg = "", "DB: " & konv_databases_2(t).Trim, Msg & vbNewLine & "DB: " & konv_databases_2(t).Trim)
                                End If
                                intj += 1


                                MessageString = GetResstring("db_wartung_index",
                    CStr(auslesenparam(reader("iname"), DbType.String, "")).Trim,
                    CStr(auslesenparam(reader("itab"), DbType.String, "")).Trim,
                    CDbl(auslesenparam(reader("ifrag"), DbType.Double, 0)).ToString("00.00"),
                    CStr(auslesenparam(reader("itodo"), DbType.String, "")).Trim)
                                Msg = IIf(Msg = "", MessageString, Msg & vbNewLine & MessageString)

                            Catch e As Exception


                                If intk = 0 Then
                                    MsgFehler = IIf(MsgFehler = "", "DB: " & konv_databases_2(t).Trim, MsgFehler & vbNewLine & "DB: " & konv_databases_2(t).Trim)
                                End If
                                intk += 1

                                MessageString = GetResstring("db_wartung_index_not",
                    CStr(auslesenparam(reader("iname"), DbType.String, "")).Trim,
                    CStr(auslesenparam(reader("itab"), DbType.String, "")).Trim,
                    CDbl(auslesenparam(reader("ifrag"), DbType.Double, 0)).ToString("00.00"),
                    CStr(auslesenparam(reader("itodo"), DbType.String, "")).Trim)

                                MsgFehler = IIf(MsgFehler = "", MessageString, MsgFehler & vbNewLine & MessageString)

                                If Not Rst2 Is Nothing Then
                                    Rst2 = Nothing
                                End If
                                CLOSECONN(tmpconn)
                            End Try

                        End While
                    End If
                    If Not reader.IsClosed Then
                        reader.Close()
                    End If


                    If Not Rst2 Is Nothing Then
                        Rst2 = Nothing
                    End If

                Catch e As Exception
                    MsgFehler = IIf(MsgFehler = "", "DB: " & konv_databases_2(t).Trim & " - " & e.Message, MsgFehler & vbNewLine & "DB: " & konv_databases_2(t).Trim & " - " & e.Message)
                    If Not Rst2 Is Nothing Then
                        Rst2 = Nothing
                    End If
                End Try
            Next
            If Not Rst2 Is Nothing Then
                Rst2 = Nothing
            End If
            CLOSECONN(MyConn)
        End If


        ' Same pattern for DATABASES_3 with GETCONN_3 and TimeOut_3.
        If Not konv_databases_3 Is Nothing Then
            ' Fourth and last group, with GETCONN_3 and TimeOut_3. After it, the texts collected
            ' from all groups are turned into the result.
            MyConn = GETCONN_3()
            For t = 0 To konv_databases_3.GetUpperBound(0)
                Try
                    ' *** Index Defrag *****************************************************************************

                    Abfrage = "USE [" & konv_databases_3(t).Trim.Replace("]", "]]") & "]"

                    Abfrage = Abfrage & vbNewLine & "SET NOCOUNT ON;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @objectid int;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @indexid int;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @partitioncount bigint;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @schemaname nvarchar(130);"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @objectname nvarchar(130);"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @indexname nvarchar(130); "
                    Abfrage = Abfrage & vbNewLine & "DECLARE @partitionnum bigint;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @partitions bigint;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @frag float;"
                    Abfrage = Abfrage & vbNewLine & "DECLARE @command nvarchar(4000); "

                    Abfrage = Abfrage & vbNewLine & "--DROP TABLE #work_to_do;"
                    Abfrage = Abfrage & vbNewLine & "IF CURSOR_STATUS('global', 'partitions') >= -1 DEALLOCATE partitions;"
                    Abfrage = Abfrage & vbNewLine & "IF OBJECT_ID('tempdb..#work_to_do') IS NOT NULL DROP TABLE #work_to_do;"
                    Abfrage = Abfrage & vbNewLine & "IF OBJECT_ID('tempdb..#MyTempTable') IS NOT NULL DROP TABLE #MyTempTable;"
                    Abfrage = Abfrage & vbNewLine & "CREATE TABLE #MyTempTable (icomm nvarchar(4000),iname nvarchar(130),itab nvarchar(130),itodo nvarchar(10),ifrag float)"
                    Abfrage = Abfrage & vbNewLine & "-- Conditionally select tables and indexes from the sys.dm_db_index_physical_stats function and convert object and index IDs to names."
                    Abfrage = Abfrage & vbNewLine & "SELECT object_id AS objectid,index_id AS indexid,partition_number AS partitionnum,avg_fragmentation_in_percent AS frag"
                    Abfrage = Abfrage & vbNewLine & "INTO #work_to_do"
                    Abfrage = Abfrage & vbNewLine & "FROM sys.dm_db_index_physical_stats (DB_ID(), NULL, NULL , NULL, 'LIMITED')"
                    Abfrage = Abfrage & vbNewLine & "WHERE avg_fragmentation_in_percent >= " & DB_CONN.IndexProz_min.ToString("00.0").Trim.Replace(",", ".") & " AND index_id > 0;"
                    Abfrage = Abfrage & vbNewLine & "-- Declare the cursor for the list of partitions to be processed."
                    Abfrage = Abfrage & vbNewLine & "DECLARE partitions CURSOR FOR SELECT * FROM #work_to_do;"
                    Abfrage = Abfrage & vbNewLine & "-- Open the cursor."
                    Abfrage = Abfrage & vbNewLine & "OPEN partitions;"
                    Abfrage = Abfrage & vbNewLine & "-- Loop through the partitions."
                    Abfrage = Abfrage & vbNewLine & "While (1 = 1)"
                    Abfrage = Abfrage & vbNewLine & "BEGIN;"
                    Abfrage = Abfrage & vbNewLine & "FETCH NEXT"
                    Abfrage = Abfrage & vbNewLine & "FROM partitions"
                    Abfrage = Abfrage & vbNewLine & "INTO @objectid, @indexid, @partitionnum, @frag;"
                    Abfrage = Abfrage & vbNewLine & "IF @@FETCH_STATUS < 0 BREAK;"
                    Abfrage = Abfrage & vbNewLine & "SELECT @objectname = QUOTENAME(o.name), @schemaname = QUOTENAME(s.name)"
                    Abfrage = Abfrage & vbNewLine & "FROM sys.objects AS o"
                    Abfrage = Abfrage & vbNewLine & "JOIN sys.schemas as s ON s.schema_id = o.schema_id"
                    Abfrage = Abfrage & vbNewLine & "WHERE o.object_id = @objectid;"
                    Abfrage = Abfrage & vbNewLine & "SELECT @indexname = QUOTENAME(name)"
                    Abfrage = Abfrage & vbNewLine & "FROM sys.indexes"
                    Abfrage = Abfrage & vbNewLine & "WHERE  object_id = @objectid AND index_id = @indexid;"
                    Abfrage = Abfrage & vbNewLine & "SELECT @partitioncount = count (*)"
                    Abfrage = Abfrage & vbNewLine & "FROM sys.partitions"
                    Abfrage = Abfrage & vbNewLine & "WHERE object_id = @objectid AND index_id = @indexid;"
                    Abfrage = Abfrage & vbNewLine & "-- 30 is an arbitrary decision point at which to switch between reorganizing and rebuilding."
                    Abfrage = Abfrage & vbNewLine & "IF @frag < " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    Abfrage = Abfrage & vbNewLine & "SET @command = N'ALTER INDEX ' + @indexname + N' ON ' + @schemaname + N'.' + @objectname + N' REORGANIZE';"
                    Abfrage = Abfrage & vbNewLine & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    Abfrage = Abfrage & vbNewLine & "SET @command = N'ALTER INDEX ' + @indexname + N' ON ' + @schemaname + N'.' + @objectname + N' REBUILD';"
                    Abfrage = Abfrage & vbNewLine & "IF @partitioncount > 1"
                    Abfrage = Abfrage & vbNewLine & "SET @command = @command + N' PARTITION=' + CAST(@partitionnum AS nvarchar(10));"
                    Abfrage = Abfrage & vbNewLine & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    Abfrage = Abfrage & vbNewLine & "SET @command = @command + N' WITH (SORT_IN_TEMPDB = ON)';"
                    Abfrage = Abfrage & vbNewLine & "IF @frag >= " & DB_CONN.IndexProz_max.ToString("00.0").Trim.Replace(",", ".")
                    Abfrage = Abfrage & vbNewLine & "INSERT INTO #MyTempTable VALUES (@command,@indexname,@objectname,N'REBUILD',@frag);"
                    Abfrage = Abfrage & vbNewLine & "Else"
                    Abfrage = Abfrage & vbNewLine & "INSERT INTO #MyTempTable VALUES (@command,@indexname,@objectname,N'REORGANIZE',@frag);"
                    Abfrage = Abfrage & vbNewLine & "END;"
                    Abfrage = Abfrage & vbNewLine & "-- Close and deallocate the cursor."
                    Abfrage = Abfrage & vbNewLine & "CLOSE partitions;"
                    Abfrage = Abfrage & vbNewLine & "DEALLOCATE partitions;"
                    Abfrage = Abfrage & vbNewLine & "select * FROM #MyTempTable"
                    Abfrage = Abfrage & vbNewLine & "-- Drop the temporary table."
                    Abfrage = Abfrage & vbNewLine & "DROP TABLE #work_to_do;"
                    Abfrage = Abfrage & vbNewLine & "DROP TABLE #MyTempTable;"
                    Rst2 = New SqlCommand
                    Rst2.CommandText = Abfrage
                    Rst2.CommandType = CommandType.Text
                    Rst2.Connection = MyConn
                    Rst2.CommandTimeout = DB_CONN.TimeOut_3
                    reader = Rst2.ExecuteReader()
                    If reader.HasRows Then
                        Dim intj As Integer = 0
                        Dim intk As Integer = 0
                        While reader.Read()
                            Try
                                tmpconn = GETCONN_3()
                                Dim cmd1 = New SqlCommand
                                cmd1.CommandText = "USE [" & konv_databases_3(t).Trim.Replace("]", "]]") & "]" & vbNewLine &
                                    CStr(auslesenparam(reader("icomm"), DbType.String, "")).Trim
                                cmd1.CommandType = CommandType.Text
                                cmd1.Connection = tmpconn
                                cmd1.CommandTimeout = DB_CONN.TimeOut_3
                                cmd1.ExecuteNonQuery()
                                If Not Rst2 Is Nothing Then
                                    Rst2 = Nothing
                                End If
                                CLOSECONN(tmpconn)
                                If intj = 0 Then
                                    Msg = IIf(Msg = "", "DB: " & konv_databases_3(t).Trim, Msg & vbNewLine & "DB: " & konv_databases_3(t).Trim)
                                End If
                                intj += 1

                                MessageString = GetResstring("db_wartung_index",
                    CStr(auslesenparam(reader("iname"), DbType.String, "")).Trim,
                    CStr(auslesenparam(reader("itab"), DbType.String, "")).Trim,
                    CDbl(auslesenparam(reader("ifrag"), DbType.Double, 0)).ToString("00.00"),
                    CStr(auslesenparam(reader("itodo"), DbType.String, "")).Trim)
                                Msg = IIf(Msg = "", MessageString, Msg & vbNewLine & MessageString)

                            Catch e As Exception


                                If intk = 0 Then
                                    MsgFehler = IIf(MsgFehler = "", "DB: " & konv_databases_3(t).Trim, MsgFehler & vbNewLine & "DB: " & konv_databases_3(t).Trim)
                                End If
                                intk += 1

                                MessageString = GetResstring("db_wartung_index_not",
                    CStr(auslesenparam(reader("iname"), DbType.String, "")).Trim,
                    CStr(auslesenparam(reader("itab"), DbType.String, "")).Trim,
                    CDbl(auslesenparam(reader("ifrag"), DbType.Double, 0)).ToString("00.00"),
                    CStr(auslesenparam(reader("itodo"), DbType.String, "")).Trim)

                                MsgFehler = IIf(MsgFehler = "", MessageString, MsgFehler & vbNewLine & MessageString)

                                If Not Rst2 Is Nothing Then
                                    Rst2 = Nothing
                                End If
                                CLOSECONN(tmpconn)
                            End Try

                        End While
                    End If
                    If Not reader.IsClosed Then
                        reader.Close()
                    End If


                    If Not Rst2 Is Nothing Then
                        Rst2 = Nothing
                    End If

                Catch e As Exception
                    MsgFehler = IIf(MsgFehler = "", "DB: " & konv_databases_3(t).Trim & " - " & e.Message, MsgFehler & vbNewLine & "DB: " & konv_databases_3(t).Trim & " - " & e.Message)
                    If Not Rst2 Is Nothing Then
                        Rst2 = Nothing
                    End If
                End Try
            Next
            If Not Rst2 Is Nothing Then
                Rst2 = Nothing
            End If
            ' This closes the last group's connection; only the report is built after it.
            CLOSECONN(MyConn)
        End If

        ' The Try covers only building the report. Errors from the database work have already been
        ' turned into lines of Msg and MsgFehler.
        Try

            ' Status codes: 0 when nothing needed work or every command succeeded, 1 when some
            ' commands succeeded and some failed, and 5 when every command failed.
            If Msg = "" And MsgFehler = "" Then
                Fehler = 0
                ' The no-need text is built from two resource pieces with the server names between
                ' them, without the quotes used in the start log entry.
                Rvalue = GetResstring("db_wartung_keinbedarf1") & M_Backup.GetAllServerName() & GetResstring("db_wartung_keinbedarf2")
            ElseIf MsgFehler = "" Then
                Fehler = 0
                ' Example: Msg holding "DB: A" and two index lines, with MsgFehler empty, returns
                ' Msg unchanged and Fehler 0.
                Rvalue = Msg
            ElseIf Msg = "" Then
                ' Fehler 5 also covers a run whose only failures were whole-database listing
                ' errors, since those lines go only into MsgFehler as well.
                Fehler = 5
                Rvalue = MsgFehler
            Else
                Fehler = 1
                ' Msg cannot be empty in this branch, so the IIf always inserts a blank line. The
                ' result is "DB: A" with its lines, an empty line, then "DB: B" with its failures,
                ' and Fehler is 1.
                Rvalue = Msg & IIf(Msg = "", "", vbNewLine & vbNewLine) & MsgFehler
            End If

            Wartung_Dienst = Rvalue

        Catch ex As Exception
            ' If building the report fails, the exception text becomes the result and Fehler is
            ' set to 5.
            Wartung_Dienst = ex.Message.Trim
            Fehler = 5
        End Try
        ' Both the normal path and the Catch above reach this statement, so the guard is released
        ' after every run that gets this far, and the next call can do work again.
        isStarted = False
    End Function

#End Region

End Module
