' Runs one backup pass over up to four configured SQL Server instances and returns a report text,
' with an error code in the ByRef Fehler. All settings come from the shared DB_CONN object, and
' the module flag aktiv keeps a second call from starting while a pass is still running. For each
' server, the database list is optionally extended with system databases. Each database is then
' saved one at a time, either by a T-SQL BACKUP DATABASE command or by Remote_Backup, and the file
' is zipped, encrypted and given a GSBFILEHEADER. In FTP mode the finished file is uploaded over
' SFTP or FTPS and the local copy is deleted. In file mode it is built in a staging folder and
' then moved into the backup path. Pre-tasks, post-tasks, file backups, event-log entries and
' admin mails run around this core.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.IO
Imports SolneRel.AES
Imports Tamir.SharpSsh

#End Region

Partial Module M_Backup_Dienst

    ''' <summary>
    ''' Dienst Kontext
    ''' </summary>
    ''' <param name="FULL">Full Backup oder Diff Backup</param>
    ''' <returns>ErrorString</returns>
    Public Function Backup_Dienst(ByVal FULL As Boolean, ByRef Fehler As Integer) As String
        ' AutoID to AutoID_3 hold the id returned by GetNewID_Dienst, or by its _1, _2 or _3
        ' variant, for the current database of servers 0 to 3. The value goes into the file name,
        ' the file header and, on full runs, the registry. Each is reset to -1 before the id is
        ' fetched. If an earlier step for that database throws, -1 is the value that remains.
        Dim AutoID As Integer
        Dim AutoID_1 As Integer
        Dim AutoID_2 As Integer
        Dim AutoID_3 As Integer

        Dim DBCon As SqlConnection
        Dim _FTPS As ftpclient
        Dim DBCmd As SqlCommand
        Dim _BACKUPMODE As String

        Dim DATABASES() As String
        Dim DATABASES_1() As String
        Dim DATABASES_2() As String
        Dim DATABASES_3() As String

        ' buenc gathers the names of databases whose backup went through, and _backupadde gathers
        ' the names of those that failed. Both are joined with line breaks and end up in the
        ' report. A non-empty _backupadde also makes Fehler 1 at the end.
        Dim buenc As String
        Dim _backupadde As String
        Dim _File As String
        Dim _StartDate As Date
        Dim ErrStr As String
        Dim _FileHeader As GSBFILEHEADER

        Dim i As Integer
        ' The returned text is assembled from these parts in a fixed order: _TaskVorText, _Result,
        ' _FTPFiles, _InfoText and _TaskNachText. Each separator line break is added only when the
        ' part after it, or before it for _TaskVorText, is not empty.
        Dim _Result As String = ""
        Dim _TaskVorText As String = ""
        Dim _TaskNachText As String = ""
        Dim _InfoText As String = ""
        ' _FTPFiles concatenates whatever each FTPS upload call returns, one entry per line. Any
        ' non-empty content counts as a failed run when Fehler is set near the end, and it is
        ' appended to the returned text after _Result.
        Dim _FTPFiles As String = ""
        ' Fehler ends as 0 when nothing failed. It becomes 1 when a database failed, an FTPS
        ' upload returned text or a server is flagged NoConnection, and 5 when the outer block
        ' threw. The return values of TaskVor_Dienst, saveFiles_Dienst or saveFiles_DienstFTP, and
        ' TaskNach_Dienst are added to it at the points where those calls are made.
        Fehler = 0
        _backupadde = ""
        ErrStr = ""
        buenc = ""
        ' These are local copies of the four database lists, one per configured server. System
        ' databases are appended further down with ReDim, and ReDim Preserve allocates a new
        ' array, so the arrays held by DB_CONN are not extended. Because of that, repeated runs do
        ' not keep adding master, model and msdb to the configured lists.
        DATABASES = DB_CONN.DATABASES
        DATABASES_1 = DB_CONN.DATABASES_1
        DATABASES_2 = DB_CONN.DATABASES_2
        DATABASES_3 = DB_CONN.DATABASES_3

        ' These are the working folders per server: one for the primary server and one each for
        ' servers 1 to 3. Their base depends on the backup mode chosen further down: a temporary
        ' folder in FTP mode, the backup path in file mode.
        Dim _TempDirectory As String
        Dim _TempDirectory_1 As String
        Dim _TempDirectory_2 As String
        Dim _TempDirectory_3 As String

        ' _ZipDirectory is the staging folder used in file mode: backups are written under
        ' Z_ServerDirSource\PNAME first and moved to the backup path only after post-processing.
        ' Both folder levels are created here because Path.Combine does not create anything, and
        ' BACKUP DATABASE fails when the target folder does not exist.
        Dim _ZipDirectory As String = Z_ServerDirSource
        If Not Directory.Exists(_ZipDirectory) Then Directory.CreateDirectory(_ZipDirectory)
        _ZipDirectory = Path.Combine(_ZipDirectory, PNAME)

        If Not Directory.Exists(_ZipDirectory) Then Directory.CreateDirectory(_ZipDirectory)
        Dim _Pre As String = ""
        ' Anmeldefehler is set per server from IsRemoteServerF. While it is True, every database
        ' of that server is saved through Remote_Backup instead of a direct BACKUP DATABASE
        ' command on the connection.
        Dim Anmeldefehler As Boolean = False
        ' blub holds the message of the last Remote_Backup call for the current server. A
        ' non-empty value ends that server's database loop at its next pass. It is cleared before
        ' each server starts, so one server's failure does not stop the next.
        Dim blub As String = ""
        _StartDate = Date.Now
        Dim _FTPDir As String = ""
        Dim _FTPDir_1 As String = ""
        Dim _FTPDir_2 As String = ""
        Dim _FTPDir_3 As String = ""
        ' The function result is set to an empty string up front, so the path where aktiv is
        ' already set and the whole body is skipped still returns a defined value.
        Backup_Dienst = ""

        ' aktiv guards against overlapping runs. When a previous call has not yet cleared it, this
        ' call does nothing and returns the empty string with Fehler 0. Otherwise it is set before
        ' any work starts and cleared only at the very end of the Else branch.
        If aktiv Then
        Else
            aktiv = True
            Try
                ' The configured pre-task runs before any backup, and its return value is added to
                ' Fehler. _TaskVorText is passed to the call and leads the returned report when it
                ' is not empty. Any exception from the task is swallowed, so the backups still
                ' run.
                If DB_CONN.TaskVor IsNot Nothing And DB_CONN.TaskVor <> "" Then
                    Fehler = TaskVor_Dienst(_TaskVorText) + Fehler
                End If
            Catch ex As Exception

            End Try


            ' The mode is normalised once to lower case without surrounding spaces. The later
            ' comparisons against "ftp" and "both" depend on that. In "both" mode the value is
            ' replaced by "ftp" or "file" before any path is built.
            _BACKUPMODE = DB_CONN.BACKUPMODE.ToLower.Trim
            Dim _ZipFile As String

            'check if FTP is available in "both" Mode
            If _BACKUPMODE.ToLower.Trim = "both" Then
                ' In "both" mode the FTP target is probed first. When IS_FTP_WRITE_Dienst reports
                ' success, the whole run goes to FTP; otherwise the run falls back to file mode.
                ' Only the local _BACKUPMODE is changed here, so the next run probes again.
                If IS_FTP_WRITE_Dienst(M_Dbfunction.DB_CONN) Then
                    _BACKUPMODE = "ftp"
                Else
                    _BACKUPMODE = "file"
                    ' The fallback to file mode is reported. RB_EE values 1 and 2 both write the
                    ' warning to the event log, and RB_EM values 1 and 2 both mail it. Any
                    ' exception while reporting is swallowed, so the backup still proceeds in file
                    ' mode.
                    Try
                        '1 Write Into Eventlog
                        Select Case DB_CONN.RB_EE
                            Case 0 'Nichts
                            Case 1, 2
                                WriteProt(PNAME, GetResstring("FTP_nicht_erreichbar"), EventLogEntryType.Warning)
                        End Select

                        '2 Send an Mail to the Admin
                        Select Case DB_CONN.RB_EM
                            Case 0
                                'Nichts senden
                            Case 1, 2
                                ' Each notification builds its own SmtpClient with a 60000 ms (one
                                ' minute) timeout. The port is assigned only when it differs from
                                ' 25, which is the client's default anyway. Credentials are
                                ' attached only when a user name is configured, so an empty user
                                ' sends without authentication.
                                Dim SMTPCLIENT1 As New System.Net.Mail.SmtpClient()
                                SMTPCLIENT1.Timeout = 60000
                                SMTPCLIENT1.EnableSsl = DB_CONN.smtp_ssl
                                SMTPCLIENT1.Host = DB_CONN.smtp_server.Trim
                                If DB_CONN.smtp_port <> 25 Then
                                    SMTPCLIENT1.Port = DB_CONN.smtp_port
                                End If
                                Dim SMCred As Net.NetworkCredential
                                If DB_CONN.smtp_user.Trim <> "" Then
                                    SMCred = New Net.NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                                    SMTPCLIENT1.Credentials = SMCred
                                End If

                                Dim MMessage1 As System.Net.Mail.MailMessage
                                MMessage1 = New Net.Mail.MailMessage()
                                ' The sender and up to two recipients come from DB_CONN, and an
                                ' empty recipient field is skipped. MailAddress throws on a
                                ' malformed address, and Send throws when no recipient is left.
                                ' The surrounding Catch swallows both, so a bad mail setup only
                                ' means no mail is sent.
                                MMessage1.From = New Net.Mail.MailAddress(DB_CONN.smtp_absender.Trim)
                                If DB_CONN.smtp_empfaenger1.Trim <> "" Then
                                    MMessage1.To.Add(New Net.Mail.MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                                End If
                                If DB_CONN.smtp_empfaenger2.Trim <> "" Then
                                    MMessage1.To.Add(New Net.Mail.MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                                End If
                                ' The subject is PNAME followed by the resource text MailSubject,
                                ' which receives the machine name as an argument. The body opens
                                ' with the Mail_nodirectanswer text and a blank line before the
                                ' actual message.
                                MMessage1.Subject = PNAME & GetResstring("MailSubject", SystemInformation.ComputerName.Trim())
                                MMessage1.IsBodyHtml = False
                                MMessage1.BodyEncoding = System.Text.Encoding.UTF8

                                MMessage1.Body = GetResstring("Mail_nodirectanswer") & vbCrLf & vbCrLf
                                MMessage1.Body += GetResstring("FTP_nicht_erreichbar")
                                SMTPCLIENT1.Send(MMessage1)
                        End Select
                    Catch ex As Exception

                    End Try
                End If
            End If

            Try
                ' This chooses where local files are written. In FTP mode they are temporary and
                ' live under Z_ServerDirSource\PNAME\<server>; otherwise they go straight under
                ' BACKUPPATH\<server>. A backslash in a server name becomes @, so an instance such
                ' as HOST\SQLEXPRESS maps to the single folder HOST@SQLEXPRESS rather than two
                ' nested folders.
                If _BACKUPMODE.ToLower.Trim = "ftp" Then
                    _TempDirectory = Z_ServerDirSource
                    _TempDirectory = Path.Combine(_TempDirectory, PNAME)
                    ' _TempDirectory still holds the shared base here. It is overwritten with the
                    ' primary server's own folder only on the last of these lines, so the three
                    ' secondary folders have to be derived before that assignment.
                    _TempDirectory_1 = Path.Combine(_TempDirectory, DB_CONN.ServerName_1.Trim.Replace("\", "@"))
                    _TempDirectory_2 = Path.Combine(_TempDirectory, DB_CONN.ServerName_2.Trim.Replace("\", "@"))
                    _TempDirectory_3 = Path.Combine(_TempDirectory, DB_CONN.ServerName_3.Trim.Replace("\", "@"))
                    _TempDirectory = Path.Combine(_TempDirectory, DB_CONN.ServerName.Trim.Replace("\", "@"))
                Else
                    'Standard Backup
                    _TempDirectory = Path.Combine(DB_CONN.BACKUPPATH, DB_CONN.ServerName.Trim.Replace("\", "@"))
                    _TempDirectory_1 = Path.Combine(DB_CONN.BACKUPPATH, DB_CONN.ServerName_1.Trim.Replace("\", "@"))
                    _TempDirectory_2 = Path.Combine(DB_CONN.BACKUPPATH, DB_CONN.ServerName_2.Trim.Replace("\", "@"))
                    _TempDirectory_3 = Path.Combine(DB_CONN.BACKUPPATH, DB_CONN.ServerName_3.Trim.Replace("\", "@"))
                End If


                ' Write into Eventlog
                Try
                    ' The start of the run is announced here. For the event log, only RB_EE 1
                    ' writes this information entry, because 2 is marked as errors only. For mail,
                    ' only RB_EM 2 sends the notice, while 1 sends nothing at this point. The text
                    ' names all servers from GetAllServerName and adds " via FTP" in FTP mode.
                    Select Case DB_CONN.RB_EE
                        Case 0 'Nichts
                        Case 1 'Ja
                            WriteProt(PNAME, """" & GetAllServerName() _
                                                  & """" & GetResstring("backup_start_backup", CStr(IIf(_BACKUPMODE.ToLower.Trim = "ftp", " via FTP", ""))), EventLogEntryType.Information)
                        Case 2 'Nur Fehler
                    End Select

                    ' Send an Mail to the Admin
                    Select Case DB_CONN.RB_EM
                        Case 0
                            'Nichts senden
                        Case 1
                        Case 2
                            ' This start mail is built the same way as the fallback mail above: a
                            ' one-minute timeout, the port only when it is not 25, credentials
                            ' only with a user name, and up to two recipients. Any failure is
                            ' swallowed by the enclosing Catch.
                            Dim SMTPCLIENT1 As New System.Net.Mail.SmtpClient()
                            SMTPCLIENT1.Timeout = 60000
                            SMTPCLIENT1.EnableSsl = DB_CONN.smtp_ssl
                            SMTPCLIENT1.Host = DB_CONN.smtp_server.Trim
                            If DB_CONN.smtp_port <> 25 Then
                                SMTPCLIENT1.Port = DB_CONN.smtp_port
                            End If
                            Dim SMCred As Net.NetworkCredential
                            If DB_CONN.smtp_user.Trim <> "" Then
                                SMCred = New Net.NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                                SMTPCLIENT1.Credentials = SMCred
                            End If

                            Dim MMessage1 As System.Net.Mail.MailMessage
                            MMessage1 = New Net.Mail.MailMessage()
                            MMessage1.From = New Net.Mail.MailAddress(DB_CONN.smtp_absender.Trim)
                            If DB_CONN.smtp_empfaenger1.Trim <> "" Then
                                MMessage1.To.Add(New Net.Mail.MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                            End If
                            If DB_CONN.smtp_empfaenger2.Trim <> "" Then
                                MMessage1.To.Add(New Net.Mail.MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                            End If
                            MMessage1.Subject = PNAME & GetResstring("MailSubject", SystemInformation.ComputerName.Trim())
                            MMessage1.IsBodyHtml = False
                            MMessage1.BodyEncoding = System.Text.Encoding.UTF8

                            MMessage1.Body = GetResstring("Mail_nodirectanswer") & vbCrLf & vbCrLf

                            MMessage1.Body += """" & GetAllServerName() _
                                              & """" & GetResstring("backup_start_backup", CStr(IIf(_BACKUPMODE.ToLower.Trim = "ftp", " via FTP", "")))
                            SMTPCLIENT1.Send(MMessage1)
                    End Select
                Catch ex As Exception

                End Try

                ' When system databases are wanted for a reachable primary server, they are
                ' appended to the end of its list. A full run adds master, model and msdb. A
                ' differential run adds only model and msdb, because SQL Server supports only full
                ' backups of master.
                If DB_CONN.ServerName.Trim <> "" Then
                    If DB_CONN.BackupSysDB = True AndAlso Not DB_CONN.NoConnection Then
                        'Backup SysDBs oder nicht
                        If FULL Then
                            ' With no list yet, ReDim (2) makes three slots, filled from the top
                            ' down: master at 2, model at 1, msdb at 0. With an existing list of
                            ' two names (upper bound 1), ReDim Preserve to upper bound 4 keeps
                            ' them at 0 and 1 and puts msdb at 2, model at 3 and master at 4.
                            If DATABASES Is Nothing Then
                                ReDim DATABASES(2)
                            Else
                                ReDim Preserve DATABASES(DATABASES.GetUpperBound(0) + 3)
                            End If
                            DATABASES(DATABASES.GetUpperBound(0)) = "master"
                            DATABASES(DATABASES.GetUpperBound(0) - 1) = "model"
                            DATABASES(DATABASES.GetUpperBound(0) - 2) = "msdb"
                        Else
                            ' In the differential case, a missing list becomes two slots with msdb
                            ' at 0 and model at 1. An existing list of two names grows to upper
                            ' bound 3 and receives msdb at 2 and model at 3.
                            If DATABASES Is Nothing Then
                                ReDim DATABASES(1)
                            Else
                                ReDim Preserve DATABASES(DATABASES.GetUpperBound(0) + 2)
                            End If
                            DATABASES(DATABASES.GetUpperBound(0)) = "model"
                            DATABASES(DATABASES.GetUpperBound(0) - 1) = "msdb"
                        End If
                    End If
                End If
                ' Server 1 gets the same extension, controlled by its own ServerName_1,
                ' BackupSysDB_1 and NoConnection_1. A server flagged as unreachable therefore gets
                ' no system databases added to its list.
                If DB_CONN.ServerName_1.Trim <> "" Then
                    If DB_CONN.BackupSysDB_1 = True AndAlso Not DB_CONN.NoConnection_1 Then
                        'Backup SysDBs oder nicht
                        If FULL Then
                            If DATABASES_1 Is Nothing Then
                                ReDim DATABASES_1(2)
                            Else
                                ReDim Preserve DATABASES_1(DATABASES_1.GetUpperBound(0) + 3)
                            End If
                            DATABASES_1(DATABASES_1.GetUpperBound(0)) = "master"
                            DATABASES_1(DATABASES_1.GetUpperBound(0) - 1) = "model"
                            DATABASES_1(DATABASES_1.GetUpperBound(0) - 2) = "msdb"
                        Else
                            If DATABASES_1 Is Nothing Then
                                ReDim DATABASES_1(1)
                            Else
                                ReDim Preserve DATABASES_1(DATABASES_1.GetUpperBound(0) + 2)
                            End If
                            DATABASES_1(DATABASES_1.GetUpperBound(0)) = "model"
                            DATABASES_1(DATABASES_1.GetUpperBound(0) - 1) = "msdb"
                        End If
                    End If

                End If

                ' Server 2 follows the same rule. The names are appended to DATABASES_2 only, so
                ' each server's list is extended independently.
                If DB_CONN.ServerName_2.Trim <> "" Then
                    If DB_CONN.BackupSysDB_2 = True AndAlso Not DB_CONN.NoConnection_2 Then
                        'Backup SysDBs oder nicht
                        If FULL Then
                            If DATABASES_2 Is Nothing Then
                                ReDim DATABASES_2(2)
                            Else
                                ReDim Preserve DATABASES_2(DATABASES_2.GetUpperBound(0) + 3)
                            End If
                            DATABASES_2(DATABASES_2.GetUpperBound(0)) = "master"
                            DATABASES_2(DATABASES_2.GetUpperBound(0) - 1) = "model"
                            DATABASES_2(DATABASES_2.GetUpperBound(0) - 2) = "msdb"
                        Else
                            If DATABASES_2 Is Nothing Then
                                ReDim DATABASES_2(1)
                            Else
                                ReDim Preserve DATABASES_2(DATABASES_2.GetUpperBound(0) + 2)
                            End If
                            DATABASES_2(DATABASES_2.GetUpperBound(0)) = "model"
                            DATABASES_2(DATABASES_2.GetUpperBound(0) - 1) = "msdb"
                        End If
                    End If


                End If

                ' Server 3 likewise. An empty ServerName_3 skips the extension completely, leaving
                ' DATABASES_3 as it came from DB_CONN.
                If DB_CONN.ServerName_3.Trim <> "" Then
                    If DB_CONN.BackupSysDB_3 = True AndAlso Not DB_CONN.NoConnection_3 Then
                        'Backup SysDBs oder nicht
                        If FULL Then

                            If DATABASES_3 Is Nothing Then
                                ReDim DATABASES_3(2)
                            Else
                                ReDim Preserve DATABASES_3(DATABASES_3.GetUpperBound(0) + 3)
                            End If
                            DATABASES_3(DATABASES_3.GetUpperBound(0)) = "master"
                            DATABASES_3(DATABASES_3.GetUpperBound(0) - 1) = "model"
                            DATABASES_3(DATABASES_3.GetUpperBound(0) - 2) = "msdb"
                        Else
                            If DATABASES_3 Is Nothing Then
                                ReDim DATABASES_3(1)
                            Else
                                ReDim Preserve DATABASES_3(DATABASES_3.GetUpperBound(0) + 2)
                            End If
                            DATABASES_3(DATABASES_3.GetUpperBound(0)) = "model"
                            DATABASES_3(DATABASES_3.GetUpperBound(0) - 1) = "msdb"
                        End If
                    End If
                End If


                ' Remote folders are FTP_DIR plus the server folder name, with a slash added only
                ' when FTP_DIR does not already end in one. FTP_DIR "/backup" and server
                ' "HOST\SQL" give "/backup/HOST@SQL", and "/backup/" gives the same result.
                If _BACKUPMODE.ToLower.Trim = "ftp" Then
                    _FTPDir = DB_CONN.FTP_DIR & CStr(IIf(DB_CONN.FTP_DIR.Trim.EndsWith("/"), "", "/")).Trim & DB_CONN.ServerName.Trim.Replace("\", "@")
                    _FTPDir_1 = DB_CONN.FTP_DIR & CStr(IIf(DB_CONN.FTP_DIR.Trim.EndsWith("/"), "", "/")).Trim & DB_CONN.ServerName_1.Trim.Replace("\", "@")
                    _FTPDir_2 = DB_CONN.FTP_DIR & CStr(IIf(DB_CONN.FTP_DIR.Trim.EndsWith("/"), "", "/")).Trim & DB_CONN.ServerName_2.Trim.Replace("\", "@")
                    _FTPDir_3 = DB_CONN.FTP_DIR & CStr(IIf(DB_CONN.FTP_DIR.Trim.EndsWith("/"), "", "/")).Trim & DB_CONN.ServerName_3.Trim.Replace("\", "@")

                    ' Run-wide retention applies only to full runs with Aufbewahrung above 0. With
                    ' BackupOwnDir, the clean-up call targets the ZusatzDir folder below the base
                    ' path; otherwise it targets the base path itself. FTP mode calls
                    ' DelOlderGSA_DienstFTP with the remote path, and file mode calls
                    ' DelOlderGSA_Dienst with BACKUPPATH.
                    If DB_CONN.Aufbewahrung > 0 And FULL Then
                        If DB_CONN.BackupOwnDir Then

                            _FTPDir = _FTPDir & CStr(IIf(_FTPDir.Trim.EndsWith("/"), "", "/")).Trim & "GSA"
                            _FTPDir_1 = _FTPDir_1 & CStr(IIf(_FTPDir_1.Trim.EndsWith("/"), "", "/")).Trim & "GSA"
                            _FTPDir_2 = _FTPDir_2 & CStr(IIf(_FTPDir_2.Trim.EndsWith("/"), "", "/")).Trim & "GSA"
                            _FTPDir_3 = _FTPDir_3 & CStr(IIf(_FTPDir_3.Trim.EndsWith("/"), "", "/")).Trim & "GSA"
                            DelOlderGSA_DienstFTP(DB_CONN.FTP_DIR & CStr(IIf(DB_CONN.FTP_DIR.Trim.EndsWith("/"), "", "/")).Trim & "ZusatzDir")
                        Else
                            DelOlderGSA_DienstFTP(DB_CONN.FTP_DIR)
                        End If
                    End If
                Else
                    If DB_CONN.Aufbewahrung > 0 And FULL Then
                        If DB_CONN.BackupOwnDir Then
                            DelOlderGSA_Dienst(Path.Combine(DB_CONN.BACKUPPATH, "ZusatzDir"))
                        Else
                            DelOlderGSA_Dienst(DB_CONN.BACKUPPATH)
                        End If
                    End If
                End If

                ' The GUID string has 36 characters. Keeping the first 34 and wrapping them in
                ' braces gives a 36-character value shaped like
                ' {xxxxxxxx-xxxx-xxxx-xxxx-xxxxxxxxxx}. It is created once per run and handed to
                ' every Remote_Backup call of all four servers.
                _Pre = "{" & Guid.NewGuid().ToString.Substring(0, 34) & "}"

                ' ErrStr collects connection errors, Remote_Backup messages and caught exceptions,
                ' joined with line breaks.
                If DB_CONN.ServerName.Trim <> "" Then
                    ' A configured server flagged NoConnection gets its backup_con_err message
                    ' here. The same flag later forces Fehler to 1 and adds the error block to the
                    ' report.
                    If DB_CONN.NoConnection Then
                        ErrStr &= CStr(IIf(ErrStr = "", "", vbCrLf)) & GetResstring("backup_con_err", DB_CONN.ServerName)
                    End If
                End If
                ' IsRemoteServerF takes the server index: 0 for the primary server and 1 to 3 for
                ' the others. Its result decides, for every database of that server, between
                ' BACKUP DATABASE on the connection and Remote_Backup.
                Anmeldefehler = IsRemoteServerF(0) 'Is Remoteserver

                blub = ""
                ' Only a server with a database list gets a connection and a loop. One SqlCommand
                ' is reused for every database of the server, with its text and parameters
                ' replaced before each execution.
                If DATABASES IsNot Nothing Then
                    DBCon = GETCONN()
                    ' Jetzt Backup des ersten Servers
                    DBCmd = New SqlCommand
                    DBCmd.CommandText = ""
                    DBCmd.CommandType = CommandType.Text
                    DBCmd.CommandTimeout = DB_CONN.TimeOut
                    DBCmd.Connection = DBCon
                    ' Each database is handled inside its own Try. An exception records the name
                    ' in _backupadde and the message in ErrStr, and the loop moves on to the next
                    ' database. A non-empty blub from Remote_Backup ends the loop at the top of
                    ' the next pass instead.
                    For i = 0 To DATABASES.GetUpperBound(0)
                        Try
                            If blub <> "" Then Exit For
                            If _BACKUPMODE.ToLower.Trim = "ftp" Then
                                ' _FTPDir is rebuilt from FTP_DIR and the server name at the start
                                ' of each database. With BackupOwnDir the previous pass appended
                                ' that database's name to it, so without this reset the names
                                ' would pile up.
                                _FTPDir = DB_CONN.FTP_DIR & CStr(IIf(DB_CONN.FTP_DIR.Trim.EndsWith("/"), "", "/")).Trim & DB_CONN.ServerName.Trim.Replace("\", "@")
                                ' FTP_MODE 2 is marked as SFTP, and any other value goes through
                                ' the FTPS client. For SFTP, a fresh SFTP_Class is created,
                                ' connected and used to make sure the server folder and, with
                                ' BackupOwnDir, the database subfolder exist. It is closed again
                                ' in Finally.
                                If DB_CONN.FTP_MODE = 2 Then
                                    'SFTP
                                    Dim _SFTPS As SFTP_Class
                                    _SFTPS = New SFTP_Class(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER, DB_CONN.FTP_PW)
                                    Try
                                        If _SFTPS.Connected = False Then
                                            _SFTPS.Connect()
                                        End If
                                        If Not _SFTPS.DirExist(_FTPDir) Then
                                            _SFTPS.Mkdir(_FTPDir)
                                        End If

                                        If DB_CONN.BackupOwnDir Then
                                            _FTPDir = _FTPDir & CStr(IIf(_FTPDir.Trim.EndsWith("/"), "", "/")).Trim & DATABASES(i).Trim
                                            If Not _SFTPS.DirExist(_FTPDir) Then
                                                _SFTPS.Mkdir(_FTPDir)
                                            End If
                                        End If
                                    Finally
                                        ' Only a connected client is closed. If Connect itself
                                        ' threw, the exception passes on to the per-database Catch
                                        ' once this Finally has run.
                                        If _SFTPS IsNot Nothing Then
                                            If _SFTPS.Connected Then
                                                _SFTPS.Close()
                                                _SFTPS = Nothing
                                            End If
                                        End If
                                    End Try

                                Else
                                    'FTPS
                                    _FTPS = GETFTPS(_FTPS)
                                    ' GETFTPS is called again before each FTPS operation, and its
                                    ' result replaces _FTPS, which is Nothing before the first
                                    ' call. FtpFileExists is used for folder paths too, and a
                                    ' missing folder is created.
                                    If Not _FTPS.FtpFileExists(_FTPDir) Then
                                        _FTPS = GETFTPS(_FTPS)
                                        _FTPS.FtpCreateDirectory(_FTPDir)
                                    End If

                                    ' With BackupOwnDir, each database gets its own remote
                                    ' subfolder named after it. It is created on first use, so
                                    ' files of different databases stay apart.
                                    If DB_CONN.BackupOwnDir Then
                                        _FTPDir = _FTPDir & CStr(IIf(_FTPDir.Trim.EndsWith("/"), "", "/")).Trim & DATABASES(i).Trim

                                        _FTPS = GETFTPS(_FTPS)
                                        If Not _FTPS.FtpFileExists(_FTPDir) Then
                                            _FTPS = GETFTPS(_FTPS)
                                            _FTPS.FtpCreateDirectory(_FTPDir)
                                        End If
                                    End If
                                End If

                                AutoID = -1 'Initialise wit Error
                                ' With BackupOwnDir, the local temporary file also sits in a
                                ' per-database subfolder, mirroring the remote layout. Without it,
                                ' all files of the server share the server folder.
                                If DB_CONN.BackupOwnDir Then
                                    _File = Path.Combine(_TempDirectory, DATABASES(i).Trim)

                                    ' Per-database retention for full runs is called with the
                                    ' remote folder and the database name. This happens before the
                                    ' new id is fetched and before the new backup is written.
                                    If DB_CONN.Aufbewahrung > 0 And FULL Then
                                        DelOlderFullBackups_DienstFTP(_FTPDir, DATABASES(i).Trim)
                                    End If

                                    If Not Directory.Exists(_File) Then Directory.CreateDirectory(_File)
                                    If FULL Then
                                        ' The new id is requested for the remote folder and
                                        ' database name. The file name is
                                        ' <db>__FULL__<id>__<time>__.gsb, or DIFF for
                                        ' differentials. For database Sales and id 12 that is
                                        ' Sales__FULL__12__ followed by the time as yyyy-MM-dd
                                        ' HH-mm-ss and __.gsb. Hyphens stand in for colons, which
                                        ' Windows file names do not allow.
                                        AutoID = GetNewID_Dienst(_FTPDir, DATABASES(i).Trim, True)
                                        _File = Path.Combine(_File, DATABASES(i).Trim & "__" & "FULL" & "__" & AutoID.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    Else
                                        AutoID = GetNewID_Dienst(_FTPDir, DATABASES(i).Trim, False)
                                        _File = Path.Combine(_File, DATABASES(i).Trim & "__" & "DIFF" & "__" & AutoID.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    End If
                                Else
                                    'Backwardscompability
                                    If DB_CONN.Aufbewahrung > 0 And FULL Then
                                        DelOlderFullBackups_DienstFTP(_FTPDir, DATABASES(i).Trim)
                                    End If

                                    If Not Directory.Exists(_TempDirectory) Then Directory.CreateDirectory(_TempDirectory)
                                    If FULL Then
                                        AutoID = GetNewID_Dienst(_FTPDir, DATABASES(i).Trim, True)
                                        _File = Path.Combine(_TempDirectory, DATABASES(i).Trim & "__" & "FULL" & "__" & AutoID.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    Else
                                        AutoID = GetNewID_Dienst(_FTPDir, DATABASES(i).Trim, False)
                                        _File = Path.Combine(_TempDirectory, DATABASES(i).Trim & "__" & "DIFF" & "__" & AutoID.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    End If
                                End If
                                ' When the server is not handled remotely, SQL Server itself
                                ' writes the file, so _File must be a path that the SQL Server
                                ' service can reach and write to. FORMAT is used for full backups
                                ' and DIFFERENTIAL for differential ones.
                                If Not Anmeldefehler Then
                                    'local
                                    DBCmd.CommandText = "BACKUP DATABASE @DBName TO DISK = @BackupFile WITH " & CStr(IIf(FULL = True, " FORMAT", " DIFFERENTIAL"))
                                    ' Parameters are cleared first because the same command object
                                    ' carried the previous database's values. Database name and
                                    ' file path go in as parameters rather than being pasted into
                                    ' the statement text.
                                    DBCmd.Parameters.Clear()
                                    DBCmd.Parameters.AddWithValue("@DBName", DATABASES(i).Trim)
                                    DBCmd.Parameters.AddWithValue("@BackupFile", _File)
                                    DBCmd.CommandTimeout = DB_CONN.TimeOut
                                    ' CommandTimeout is in seconds and comes from the server's own
                                    ' TimeOut setting. A failing backup throws into the
                                    ' per-database Catch, so the rest of this database's steps are
                                    ' skipped.
                                    DBCmd.ExecuteNonQuery()
                                Else
                                    'ist Remote Backup
                                    blub = Remote_Backup(_File, DATABASES(i).Trim, DBCon, 1, _Pre, False, FULL)
                                    ' Remote_Backup receives the target file, the database, the
                                    ' open connection, 1 for the primary server (2 to 4 for the
                                    ' others), the run's _Pre and the FULL flag. A non-empty
                                    ' return is treated as an error message: it goes into ErrStr,
                                    ' and the database name goes into _backupadde.
                                    If blub <> "" Then
                                        ErrStr &= CStr(IIf(ErrStr = "", "", vbCrLf)) & blub
                                        _backupadde = IIf(_backupadde = "", DATABASES(i).Trim, _backupadde & vbCrLf & DATABASES(i).Trim)
                                    End If
                                End If

                                ' Post-processing runs only when the backup step returned no
                                ' message. In FTP mode the name is counted in buenc at this point,
                                ' before zipping and uploading. A later failure in those steps
                                ' therefore lists the database in both buenc and _backupadde.
                                If blub = "" Then
                                    buenc = IIf(buenc = "", DATABASES(i).Trim, buenc & vbCrLf & DATABASES(i).Trim)
                                    ' The order is ZipDBFile, then EncryptFile, then
                                    ' WriteFileWithHeader. Compression therefore works on the raw
                                    ' backup rather than on encrypted data, and the header is
                                    ' written last to the finished file. ISZIPPED and ISAES record
                                    ' which of the first two steps ran.
                                    If DB_CONN.ZIP Then ZipDBFile(_File)

                                    If DB_CONN.AES Then EncryptFile(_File)

                                    _FileHeader = New GSBFILEHEADER
                                    _FileHeader.AUTOMODE_ID = AutoID
                                    _FileHeader.FULL = FULL
                                    ' CREATEDATE is taken when the header is built, after zipping
                                    ' and encrypting, so it can be later than the time in the file
                                    ' name. SERVER and Serverversion come from the open
                                    ' connection, not from the configured server name.
                                    _FileHeader.CREATEDATE = Now
                                    _FileHeader.DBNAME = DATABASES(i).Trim
                                    _FileHeader.ISAES = DB_CONN.AES
                                    _FileHeader.ISZIPPED = DB_CONN.ZIP
                                    _FileHeader.SERVER = DBCon.DataSource.Trim
                                    _FileHeader.Serverversion = DBCon.ServerVersion
                                    WriteFileWithHeader(_File, _FileHeader)

                                    ' The upload keeps the local file name under the remote
                                    ' folder. For SFTP, a separate SFTP_Class instance opens and
                                    ' closes its own connection for this single Put.
                                    If DB_CONN.FTP_MODE = 2 Then
                                        'SFTP
                                        Dim _SFTPS As SFTP_Class
                                        _SFTPS = New SFTP_Class(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER, DB_CONN.FTP_PW)
                                        Try
                                            If _SFTPS.Connected = False Then
                                                _SFTPS.Connect()
                                            End If
                                            _SFTPS.Put(_File, _FTPDir & CStr(IIf(_FTPDir.Trim.EndsWith("/"), "", "/")).Trim & Path.GetFileName(_File))
                                        Finally
                                            If _SFTPS IsNot Nothing Then
                                                If _SFTPS.Connected Then
                                                    _SFTPS.Close()
                                                    _SFTPS = Nothing
                                                End If
                                            End If
                                        End Try
                                    Else
                                        'FTPS
                                        _FTPS = GETFTPS(_FTPS)
                                        ' The FTPS upload result is appended to _FTPFiles. Any
                                        ' text returned here later sets Fehler to 1 and is
                                        ' appended to the returned report after _Result.
                                        _FTPFiles &= CStr(IIf(_FTPFiles = "", "", vbCrLf)) & _FTPS.upload(_File, _FTPDir & CStr(IIf(_FTPDir.Trim.EndsWith("/"), "", "/")).Trim & Path.GetFileName(_File))
                                    End If
                                End If

                                'Dann muss File gelöscht werden
                                If File.Exists(_File) Then File.Delete(_File)
                            Else

                                ' In file mode with BackupOwnDir, the final file goes to a
                                ' per-database folder under BACKUPPATH\<server>, and both
                                ' retention and id lookup use that local folder. Without
                                ' BackupOwnDir, the whole server shares one folder and the
                                ' database name alone tells the files apart.
                                AutoID = -1 'Initialise wit Error
                                If DB_CONN.BackupOwnDir Then
                                    _File = Path.Combine(_TempDirectory, DATABASES(i).Trim)
                                    ' Per-database retention is called with the local folder and
                                    ' the database name. It runs only on full runs with
                                    ' Aufbewahrung above 0, before the new id is fetched.
                                    If DB_CONN.Aufbewahrung > 0 And FULL Then
                                        DelOlderFullBackups_Dienst(_File, DATABASES(i).Trim)
                                    End If
                                    If Not Directory.Exists(_File) Then Directory.CreateDirectory(_File)
                                    If FULL Then
                                        AutoID = GetNewID_Dienst(_File, DATABASES(i).Trim, True)
                                        _File = Path.Combine(_File, DATABASES(i).Trim & "__" & "FULL" & "__" & AutoID.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    Else
                                        AutoID = GetNewID_Dienst(_File, DATABASES(i).Trim, False)
                                        _File = Path.Combine(_File, DATABASES(i).Trim & "__" & "DIFF" & "__" & AutoID.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    End If
                                Else
                                    'Backwardscompability
                                    If DB_CONN.Aufbewahrung > 0 And FULL Then
                                        DelOlderFullBackups_Dienst(_TempDirectory, DATABASES(i).Trim)
                                    End If
                                    If Not Directory.Exists(_TempDirectory) Then Directory.CreateDirectory(_TempDirectory)
                                    If FULL Then
                                        AutoID = GetNewID_Dienst(_TempDirectory, DATABASES(i).Trim, True)
                                        _File = Path.Combine(_TempDirectory, DATABASES(i).Trim & "__" & "FULL" & "__" & AutoID.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    Else
                                        AutoID = GetNewID_Dienst(_TempDirectory, DATABASES(i).Trim, False)
                                        _File = Path.Combine(_TempDirectory, DATABASES(i).Trim & "__" & "DIFF" & "__" & AutoID.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    End If
                                End If
                                ' SQL Server writes to a staging path with the same file name in
                                ' _ZipDirectory. The file reaches _File only after zipping,
                                ' encryption and header writing.
                                _ZipFile = Path.Combine(_ZipDirectory, Path.GetFileName(_File))
                                ' A local backup writes to the staging path, and so does
                                ' Remote_Backup. The BACKUP statement and parameters are the same
                                ' as in FTP mode; only the target path differs.
                                If Not Anmeldefehler Then
                                    'local
                                    DBCmd.CommandText = "BACKUP DATABASE @DBName TO DISK = @BackupFile WITH " & CStr(IIf(FULL = True, " FORMAT", " DIFFERENTIAL"))
                                    DBCmd.Parameters.Clear()
                                    DBCmd.Parameters.AddWithValue("@DBName", DATABASES(i).Trim)
                                    DBCmd.Parameters.AddWithValue("@BackupFile", _ZipFile)
                                    DBCmd.CommandTimeout = DB_CONN.TimeOut
                                    DBCmd.ExecuteNonQuery()
                                Else
                                    ' The remote case reports errors the same way as in FTP mode:
                                    ' the message goes to ErrStr, the name goes to _backupadde,
                                    ' and the loop for this server stops at its next pass.
                                    blub = Remote_Backup(_ZipFile, DATABASES(i).Trim, DBCon, 1, _Pre, False, FULL) 'Remotebackup
                                    If blub <> "" Then
                                        ErrStr &= CStr(IIf(ErrStr = "", "", vbCrLf)) & blub
                                        _backupadde = IIf(_backupadde = "", DATABASES(i).Trim, _backupadde & vbCrLf & DATABASES(i).Trim)
                                    End If
                                End If

                                ' The staging file is processed in place: first zip, then encrypt,
                                ' then header. It is moved only afterwards.
                                If blub = "" Then

                                    'Zippen
                                    If DB_CONN.ZIP Then ZipDBFile(_ZipFile)

                                    If DB_CONN.AES Then EncryptFile(_ZipFile)
                                    _FileHeader = New GSBFILEHEADER
                                    _FileHeader.AUTOMODE_ID = AutoID
                                    _FileHeader.FULL = FULL
                                    _FileHeader.CREATEDATE = Now
                                    _FileHeader.DBNAME = DATABASES(i).Trim
                                    _FileHeader.ISAES = DB_CONN.AES
                                    _FileHeader.ISZIPPED = DB_CONN.ZIP
                                    _FileHeader.SERVER = DBCon.DataSource.Trim
                                    _FileHeader.Serverversion = DBCon.ServerVersion
                                    WriteFileWithHeader(_ZipFile, _FileHeader)
                                    ' File.Move throws when a file with the target name already
                                    ' exists, and the per-database Catch then records this
                                    ' database as failed. The name is added to buenc only after
                                    ' the move succeeded.
                                    File.Move(_ZipFile, _File)
                                    buenc = IIf(buenc = "", DATABASES(i).Trim, buenc & vbCrLf & DATABASES(i).Trim)

                                End If
                                ' A leftover staging file is removed, for example when
                                ' Remote_Backup reported an error. After a successful move the
                                ' staging path no longer exists, so nothing is deleted.
                                If (File.Exists(_ZipFile)) Then File.Delete(_ZipFile)
                            End If

                        Catch ex As Exception
                            ' Any exception for one database is recorded as a failure for that
                            ' name, with its message. The loop then continues with the next
                            ' database.
                            _backupadde = IIf(_backupadde = "", DATABASES(i).Trim, _backupadde & vbCrLf & DATABASES(i).Trim)
                            ErrStr &= CStr(IIf(ErrStr = "", "", vbCrLf)) & ex.Message.Trim
                        End Try

                        'Um bei Resetbackup berücksichtigt zu werden, um gelöschten DBs eine neue ID zu geben
                        If FULL Then
                            Try
                                ' On full runs this runs after every database, including failed
                                ' ones, storing AutoID as text under a value named after the
                                ' upper-case database name. A database that failed before its id
                                ' was fetched therefore stores -1.
                                RegNet.REG_SetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "BAIDS", (DATABASES(i).Trim).ToUpper, AutoID.ToString.Trim, False)
                            Catch ex As Exception
                                ' A failed registry write is reported like the other errors: RB_EE
                                ' 1 or 2 logs it as an Error, and RB_EM 1 or 2 mails it. Any
                                ' exception while reporting is swallowed, so the database loop
                                ' goes on.
                                Try
                                    Select Case DB_CONN.RB_EE
                                        Case 0
                                        Case 1, 2
                                            WriteProt(PNAME, ex.Message.Trim, EventLogEntryType.Error)
                                    End Select

                                    ' Send an Mail to the Admin
                                    Select Case DB_CONN.RB_EM
                                        Case 0
                                            'Nichts senden
                                        Case 1, 2
                                            Dim SMTPCLIENT1 As New System.Net.Mail.SmtpClient()
                                            SMTPCLIENT1.Timeout = 60000
                                            SMTPCLIENT1.EnableSsl = DB_CONN.smtp_ssl
                                            SMTPCLIENT1.Host = DB_CONN.smtp_server.Trim
                                            If DB_CONN.smtp_port <> 25 Then
                                                SMTPCLIENT1.Port = DB_CONN.smtp_port
                                            End If
                                            Dim SMCred As Net.NetworkCredential
                                            If DB_CONN.smtp_user.Trim <> "" Then
                                                SMCred = New Net.NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                                                SMTPCLIENT1.Credentials = SMCred
                                            End If

                                            Dim MMessage1 As System.Net.Mail.MailMessage
                                            MMessage1 = New Net.Mail.MailMessage()
                                            MMessage1.From = New Net.Mail.MailAddress(DB_CONN.smtp_absender.Trim)
                                            If DB_CONN.smtp_empfaenger1.Trim <> "" Then
                                                MMessage1.To.Add(New Net.Mail.MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                                            End If
                                            If DB_CONN.smtp_empfaenger2.Trim <> "" Then
                                                MMessage1.To.Add(New Net.Mail.MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                                            End If
                                            MMessage1.Subject = PNAME & GetResstring("MailSubject", SystemInformation.ComputerName.Trim())
                                            MMessage1.IsBodyHtml = False
                                            MMessage1.BodyEncoding = System.Text.Encoding.UTF8

                                            MMessage1.Body = GetResstring("Mail_nodirectanswer") & vbCrLf & vbCrLf

                                            ' The mail body carries PNAME, a dash and the registry
                                            ' exception message after the standard opening text.
                                            ' The subject is built as in the other mails.
                                            MMessage1.Body += PNAME & "- " & ex.Message.Trim
                                            SMTPCLIENT1.Send(MMessage1)
                                    End Select
                                Catch

                                End Try
                            End Try
                        End If

                    Next i

                End If


                ' The command reference is dropped and the connection closed before the next
                ' server is handled. Each later block opens its own connection through GETCONN_1,
                ' GETCONN_2 or GETCONN_3.
                If DBCmd IsNot Nothing Then DBCmd = Nothing
                CLOSECONN(DBCon)


                ' Server 1 repeats the primary server's steps with its own names: ServerName_1,
                ' NoConnection_1, TimeOut_1, GetNewID_Dienst_1, _TempDirectory_1 and _FTPDir_1. It
                ' passes index 1 to IsRemoteServerF and 2 to Remote_Backup, and uses registry key
                ' BAIDS_1. A change to one server block has to be repeated in the other three.
                If DB_CONN.ServerName_1.Trim <> "" Then
                    If DB_CONN.NoConnection_1 Then
                        ErrStr &= CStr(IIf(ErrStr = "", "", vbCrLf)) & GetResstring("backup_con_err", DB_CONN.ServerName_1)
                    End If
                End If
                Anmeldefehler = IsRemoteServerF(1) 'Is Remoteserver

                ' blub is cleared so that a Remote_Backup error on the primary server does not
                ' stop server 1's loop.
                blub = ""
                If DATABASES_1 IsNot Nothing Then
                    DBCon = GETCONN_1()
                    DBCmd = New SqlCommand
                    DBCmd.CommandText = ""
                    DBCmd.CommandType = CommandType.Text
                    ' Server 1's command timeout comes from TimeOut_1 and is set again before each
                    ' execution below.
                    DBCmd.CommandTimeout = DB_CONN.TimeOut_1
                    DBCmd.Connection = DBCon
                    For i = 0 To DATABASES_1.GetUpperBound(0)

                        Try
                            If blub <> "" Then
                                Exit For
                            End If
                            If _BACKUPMODE.ToLower.Trim = "ftp" Then
                                ' _FTPDir_1 is reset for every database for the same reason as on
                                ' the primary server: the BackupOwnDir branch appends the database
                                ' name to it.
                                _FTPDir_1 = DB_CONN.FTP_DIR & CStr(IIf(DB_CONN.FTP_DIR.Trim.EndsWith("/"), "", "/")).Trim & DB_CONN.ServerName_1.Trim.Replace("\", "@")
                                If DB_CONN.FTP_MODE = 2 Then
                                    'SFTP
                                    Dim _SFTPS As SFTP_Class
                                    _SFTPS = New SFTP_Class(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER, DB_CONN.FTP_PW)
                                    Try
                                        If _SFTPS.Connected = False Then
                                            _SFTPS.Connect()
                                        End If
                                        If Not _SFTPS.DirExist(_FTPDir_1) Then
                                            _SFTPS.Mkdir(_FTPDir_1)
                                        End If

                                        If DB_CONN.BackupOwnDir Then
                                            _FTPDir_1 = _FTPDir_1 & CStr(IIf(_FTPDir_1.Trim.EndsWith("/"), "", "/")).Trim & DATABASES_1(i).Trim
                                            If Not _SFTPS.DirExist(_FTPDir_1) Then
                                                _SFTPS.Mkdir(_FTPDir_1)
                                            End If
                                        End If
                                    Finally
                                        If _SFTPS IsNot Nothing Then
                                            If _SFTPS.Connected Then
                                                _SFTPS.Close()
                                                _SFTPS = Nothing
                                            End If
                                        End If
                                    End Try

                                Else
                                    'FTPS
                                    _FTPS = GETFTPS(_FTPS)
                                    If Not _FTPS.FtpFileExists(_FTPDir_1) Then
                                        _FTPS = GETFTPS(_FTPS)
                                        _FTPS.FtpCreateDirectory(_FTPDir_1)
                                    End If

                                    If DB_CONN.BackupOwnDir Then
                                        _FTPDir_1 = _FTPDir_1 & CStr(IIf(_FTPDir_1.Trim.EndsWith("/"), "", "/")).Trim & DATABASES_1(i).Trim

                                        _FTPS = GETFTPS(_FTPS)
                                        If Not _FTPS.FtpFileExists(_FTPDir_1) Then
                                            _FTPS = GETFTPS(_FTPS)
                                            _FTPS.FtpCreateDirectory(_FTPDir_1)
                                        End If
                                    End If
                                End If
                                ' From here on, server 1 builds its files like the primary server.
                                ' Ids come from GetNewID_Dienst_1, so server 1 has its own
                                ' numbering.
                                AutoID_1 = -1 'Initialise wit Error
                                If DB_CONN.BackupOwnDir Then
                                    _File = Path.Combine(_TempDirectory_1, DATABASES_1(i).Trim)

                                    If DB_CONN.Aufbewahrung > 0 And FULL Then
                                        DelOlderFullBackups_DienstFTP(_FTPDir_1, DATABASES_1(i).Trim)
                                    End If

                                    If Not Directory.Exists(_File) Then Directory.CreateDirectory(_File)
                                    If FULL Then
                                        AutoID_1 = GetNewID_Dienst_1(_FTPDir_1, DATABASES_1(i).Trim, True)
                                        _File = Path.Combine(_File, DATABASES_1(i).Trim & "__" & "FULL" & "__" & AutoID_1.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    Else
                                        AutoID_1 = GetNewID_Dienst_1(_FTPDir_1, DATABASES_1(i).Trim, False)
                                        _File = Path.Combine(_File, DATABASES_1(i).Trim & "__" & "DIFF" & "__" & AutoID_1.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    End If
                                Else
                                    'Backwardscompability
                                    If DB_CONN.Aufbewahrung > 0 And FULL Then
                                        DelOlderFullBackups_DienstFTP(_FTPDir_1, DATABASES_1(i).Trim)
                                    End If

                                    If Not Directory.Exists(_TempDirectory_1) Then Directory.CreateDirectory(_TempDirectory_1)
                                    If FULL Then
                                        AutoID_1 = GetNewID_Dienst_1(_FTPDir_1, DATABASES_1(i).Trim, True)
                                        _File = Path.Combine(_TempDirectory_1, DATABASES_1(i).Trim & "__" & "FULL" & "__" & AutoID_1.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    Else
                                        AutoID_1 = GetNewID_Dienst_1(_FTPDir_1, DATABASES_1(i).Trim, False)
                                        _File = Path.Combine(_TempDirectory_1, DATABASES_1(i).Trim & "__" & "DIFF" & "__" & AutoID_1.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    End If
                                End If
                                If Not Anmeldefehler Then
                                    'local
                                    DBCmd.CommandText = "BACKUP DATABASE @DBName TO DISK = @BackupFile WITH " & CStr(IIf(FULL = True, " FORMAT", " DIFFERENTIAL"))
                                    DBCmd.Parameters.Clear()
                                    DBCmd.Parameters.AddWithValue("@DBName", DATABASES_1(i).Trim)
                                    DBCmd.Parameters.AddWithValue("@BackupFile", _File)
                                    DBCmd.CommandTimeout = DB_CONN.TimeOut_1
                                    DBCmd.ExecuteNonQuery()
                                Else
                                    ' The value 2 tells Remote_Backup that this is the second
                                    ' server; the primary server passes 1.
                                    blub = Remote_Backup(_File, DATABASES_1(i).Trim, DBCon, 2, _Pre, False, FULL)
                                    If blub <> "" Then
                                        ErrStr &= CStr(IIf(ErrStr = "", "", vbCrLf)) & blub
                                        _backupadde = IIf(_backupadde = "", DATABASES_1(i).Trim, _backupadde & vbCrLf & DATABASES_1(i).Trim)
                                    End If
                                End If

                                If blub = "" Then
                                    ' As on the primary server, the database is counted as done
                                    ' before zipping, encryption and upload.
                                    buenc = IIf(buenc = "", DATABASES_1(i).Trim, buenc & vbCrLf & DATABASES_1(i).Trim)
                                    If DB_CONN.ZIP Then ZipDBFile(_File)

                                    If DB_CONN.AES Then EncryptFile(_File)

                                    _FileHeader = New GSBFILEHEADER
                                    _FileHeader.AUTOMODE_ID = AutoID_1
                                    _FileHeader.FULL = FULL
                                    _FileHeader.CREATEDATE = Now
                                    _FileHeader.DBNAME = DATABASES_1(i).Trim
                                    _FileHeader.ISAES = DB_CONN.AES
                                    _FileHeader.ISZIPPED = DB_CONN.ZIP
                                    _FileHeader.SERVER = DBCon.DataSource.Trim
                                    _FileHeader.Serverversion = DBCon.ServerVersion
                                    WriteFileWithHeader(_File, _FileHeader)

                                    If DB_CONN.FTP_MODE = 2 Then
                                        'SFTP
                                        Dim _SFTPS As SFTP_Class
                                        _SFTPS = New SFTP_Class(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER, DB_CONN.FTP_PW)
                                        Try
                                            If _SFTPS.Connected = False Then
                                                _SFTPS.Connect()
                                            End If
                                            _SFTPS.Put(_File, _FTPDir_1 & CStr(IIf(_FTPDir_1.Trim.EndsWith("/"), "", "/")).Trim & Path.GetFileName(_File))
                                        Finally
                                            If _SFTPS IsNot Nothing Then
                                                If _SFTPS.Connected Then
                                                    _SFTPS.Close()
                                                    _SFTPS = Nothing
                                                End If
                                            End If
                                        End Try
                                    Else
                                        'FTPS
                                        _FTPS = GETFTPS(_FTPS)
                                        _FTPFiles &= CStr(IIf(_FTPFiles = "", "", vbCrLf)) & _FTPS.upload(_File, _FTPDir_1 & CStr(IIf(_FTPDir_1.Trim.EndsWith("/"), "", "/")).Trim & Path.GetFileName(_File))
                                    End If
                                End If

                                'Dann muss File gelöscht werden
                                If File.Exists(_File) Then File.Delete(_File)
                            Else

                                AutoID_1 = -1 'Initialise wit Error
                                If DB_CONN.BackupOwnDir Then
                                    _File = Path.Combine(_TempDirectory_1, DATABASES_1(i).Trim)
                                    If DB_CONN.Aufbewahrung > 0 And FULL Then
                                        DelOlderFullBackups_Dienst(_File, DATABASES_1(i).Trim)
                                    End If
                                    If Not Directory.Exists(_File) Then Directory.CreateDirectory(_File)
                                    If FULL Then
                                        AutoID_1 = GetNewID_Dienst_1(_File, DATABASES_1(i).Trim, True)
                                        _File = Path.Combine(_File, DATABASES_1(i).Trim & "__" & "FULL" & "__" & AutoID_1.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    Else
                                        AutoID_1 = GetNewID_Dienst_1(_File, DATABASES_1(i).Trim, False)
                                        _File = Path.Combine(_File, DATABASES_1(i).Trim & "__" & "DIFF" & "__" & AutoID_1.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    End If
                                Else
                                    'Backwardscompability
                                    If DB_CONN.Aufbewahrung > 0 And FULL Then
                                        DelOlderFullBackups_Dienst(_TempDirectory_1, DATABASES_1(i).Trim)
                                    End If
                                    If Not Directory.Exists(_TempDirectory_1) Then Directory.CreateDirectory(_TempDirectory_1)
                                    If FULL Then
                                        AutoID_1 = GetNewID_Dienst_1(_TempDirectory_1, DATABASES_1(i).Trim, True)
                                        _File = Path.Combine(_TempDirectory_1, DATABASES_1(i).Trim & "__" & "FULL" & "__" & AutoID_1.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    Else
                                        AutoID_1 = GetNewID_Dienst_1(_TempDirectory_1, DATABASES_1(i).Trim, False)
                                        _File = Path.Combine(_TempDirectory_1, DATABASES_1(i).Trim & "__" & "DIFF" & "__" & AutoID_1.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    End If
                                End If

                                ' The staging file for server 1 shares _ZipDirectory with all
                                ' other servers. Only the file name distinguishes them, which
                                ' contains the database name, id and time.
                                _ZipFile = Path.Combine(_ZipDirectory, Path.GetFileName(_File))
                                If Not Anmeldefehler Then
                                    'local
                                    DBCmd.CommandText = "BACKUP DATABASE @DBName TO DISK = @BackupFile WITH " & CStr(IIf(FULL = True, " FORMAT", " DIFFERENTIAL"))
                                    DBCmd.Parameters.Clear()
                                    DBCmd.Parameters.AddWithValue("@DBName", DATABASES_1(i).Trim)
                                    DBCmd.Parameters.AddWithValue("@BackupFile", _ZipFile)
                                    DBCmd.CommandTimeout = DB_CONN.TimeOut_1
                                    DBCmd.ExecuteNonQuery()
                                Else
                                    ' The remote file-mode backup of server 1 also passes 2 and
                                    ' writes to the staging path.
                                    blub = Remote_Backup(_ZipFile, DATABASES_1(i).Trim, DBCon, 2, _Pre, False, FULL) 'Remotebackup
                                    If blub <> "" Then
                                        ErrStr &= CStr(IIf(ErrStr = "", "", vbCrLf)) & blub
                                        _backupadde = IIf(_backupadde = "", DATABASES_1(i).Trim, _backupadde & vbCrLf & DATABASES_1(i).Trim)
                                    End If
                                End If

                                If blub = "" Then
                                    'Zippen
                                    If DB_CONN.ZIP Then ZipDBFile(_ZipFile)

                                    If DB_CONN.AES Then EncryptFile(_ZipFile)
                                    _FileHeader = New GSBFILEHEADER
                                    _FileHeader.AUTOMODE_ID = AutoID_1
                                    _FileHeader.FULL = FULL
                                    _FileHeader.CREATEDATE = Now
                                    _FileHeader.DBNAME = DATABASES_1(i).Trim
                                    _FileHeader.ISAES = DB_CONN.AES
                                    _FileHeader.ISZIPPED = DB_CONN.ZIP
                                    _FileHeader.SERVER = DBCon.DataSource.Trim
                                    _FileHeader.Serverversion = DBCon.ServerVersion
                                    WriteFileWithHeader(_ZipFile, _FileHeader)
                                    ' The move into _TempDirectory_1 throws if the target name
                                    ' already exists. That case is recorded as a failure for this
                                    ' database.
                                    File.Move(_ZipFile, _File)
                                    buenc = IIf(buenc = "", DATABASES_1(i).Trim, buenc & vbCrLf & DATABASES_1(i).Trim)
                                End If
                                If (File.Exists(_ZipFile)) Then File.Delete(_ZipFile)
                            End If

                        Catch ex As Exception
                            ' An exception for a server 1 database adds its name to _backupadde
                            ' and its message to ErrStr, and the loop continues.
                            _backupadde = IIf(_backupadde = "", DATABASES_1(i).Trim, _backupadde & vbCrLf & DATABASES_1(i).Trim)
                            ErrStr &= CStr(IIf(ErrStr = "", "", vbCrLf)) & ex.Message.Trim

                        End Try


                        'Um bei Resetbackup berücksichtigt zu werden, um gelöschten DBs eine neue ID zu geben
                        If FULL Then
                            Try
                                ' Full-run ids of server 1 go to their own registry key, BAIDS_1,
                                ' so databases with the same name on different servers are stored
                                ' under different keys.
                                RegNet.REG_SetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "BAIDS_1", (DATABASES_1(i).Trim).ToUpper, AutoID_1.ToString.Trim, False)
                            Catch ex As Exception
                                Try
                                    Select Case DB_CONN.RB_EE
                                        Case 0
                                        Case 1, 2
                                            WriteProt(PNAME, ex.Message.Trim, EventLogEntryType.Error)
                                    End Select

                                    ' Send an Mail to the Admin
                                    Select Case DB_CONN.RB_EM
                                        Case 0
                                            'Nichts senden
                                        Case 1, 2
                                            Dim SMTPCLIENT1 As New System.Net.Mail.SmtpClient()
                                            SMTPCLIENT1.Timeout = 60000
                                            SMTPCLIENT1.EnableSsl = DB_CONN.smtp_ssl
                                            SMTPCLIENT1.Host = DB_CONN.smtp_server.Trim
                                            If DB_CONN.smtp_port <> 25 Then
                                                SMTPCLIENT1.Port = DB_CONN.smtp_port
                                            End If
                                            Dim SMCred As Net.NetworkCredential
                                            If DB_CONN.smtp_user.Trim <> "" Then
                                                SMCred = New Net.NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                                                SMTPCLIENT1.Credentials = SMCred
                                            End If

                                            Dim MMessage1 As System.Net.Mail.MailMessage
                                            MMessage1 = New Net.Mail.MailMessage()
                                            MMessage1.From = New Net.Mail.MailAddress(DB_CONN.smtp_absender.Trim)
                                            If DB_CONN.smtp_empfaenger1.Trim <> "" Then
                                                MMessage1.To.Add(New Net.Mail.MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                                            End If
                                            If DB_CONN.smtp_empfaenger2.Trim <> "" Then
                                                MMessage1.To.Add(New Net.Mail.MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                                            End If
                                            MMessage1.Subject = PNAME & GetResstring("MailSubject", SystemInformation.ComputerName.Trim())
                                            MMessage1.IsBodyHtml = False
                                            MMessage1.BodyEncoding = System.Text.Encoding.UTF8

                                            MMessage1.Body = GetResstring("Mail_nodirectanswer") & vbCrLf & vbCrLf

                                            MMessage1.Body += PNAME & "- " & ex.Message.Trim
                                            SMTPCLIENT1.Send(MMessage1)

                                    End Select
                                Catch

                                End Try
                            End Try

                        End If
                    Next i


                End If


                ' This closes server 1's connection before server 2 is handled.
                If DBCmd IsNot Nothing Then DBCmd = Nothing
                CLOSECONN(DBCon)

                ' Server 2 repeats the same sequence with ServerName_2, NoConnection_2, TimeOut_2,
                ' GetNewID_Dienst_2 and registry key BAIDS_2. It passes index 2 to IsRemoteServerF
                ' and 3 to Remote_Backup.
                If DB_CONN.ServerName_2.Trim <> "" Then
                    If DB_CONN.NoConnection_2 Then
                        ErrStr &= CStr(IIf(ErrStr = "", "", vbCrLf)) & GetResstring("backup_con_err", DB_CONN.ServerName_2)
                    End If
                End If
                Anmeldefehler = IsRemoteServerF(2) 'Is Remoteserver

                ' blub is cleared so that a Remote_Backup error on server 1 does not block server
                ' 2.
                blub = ""
                If DATABASES_2 IsNot Nothing Then
                    DBCon = GETCONN_2()
                    DBCmd = New SqlCommand
                    DBCmd.CommandText = ""
                    DBCmd.CommandType = CommandType.Text
                    ' Server 2's timeout setting applies to every BACKUP command of this block.
                    DBCmd.CommandTimeout = DB_CONN.TimeOut_2
                    DBCmd.Connection = DBCon
                    For i = 0 To DATABASES_2.GetUpperBound(0)

                        Try
                            If blub <> "" Then
                                Exit For
                            End If
                            If _BACKUPMODE.ToLower.Trim = "ftp" Then
                                ' _FTPDir_2 is rebuilt per database from FTP_DIR and ServerName_2,
                                ' with a backslash turned into @.
                                _FTPDir_2 = DB_CONN.FTP_DIR & CStr(IIf(DB_CONN.FTP_DIR.Trim.EndsWith("/"), "", "/")).Trim & DB_CONN.ServerName_2.Trim.Replace("\", "@")
                                If DB_CONN.FTP_MODE = 2 Then
                                    'SFTP
                                    Dim _SFTPS As SFTP_Class
                                    _SFTPS = New SFTP_Class(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER, DB_CONN.FTP_PW)
                                    Try
                                        If _SFTPS.Connected = False Then
                                            _SFTPS.Connect()
                                        End If
                                        If Not _SFTPS.DirExist(_FTPDir_2) Then
                                            _SFTPS.Mkdir(_FTPDir_2)
                                        End If

                                        If DB_CONN.BackupOwnDir Then
                                            _FTPDir_2 = _FTPDir_2 & CStr(IIf(_FTPDir_2.Trim.EndsWith("/"), "", "/")).Trim & DATABASES_2(i).Trim
                                            If Not _SFTPS.DirExist(_FTPDir_2) Then
                                                _SFTPS.Mkdir(_FTPDir_2)
                                            End If
                                        End If
                                    Finally
                                        If _SFTPS IsNot Nothing Then
                                            If _SFTPS.Connected Then
                                                _SFTPS.Close()
                                                _SFTPS = Nothing
                                            End If
                                        End If
                                    End Try

                                Else
                                    'FTPS
                                    _FTPS = GETFTPS(_FTPS)
                                    If Not _FTPS.FtpFileExists(_FTPDir_2) Then
                                        _FTPS = GETFTPS(_FTPS)
                                        _FTPS.FtpCreateDirectory(_FTPDir_2)
                                    End If

                                    If DB_CONN.BackupOwnDir Then
                                        _FTPDir_2 = _FTPDir_2 & CStr(IIf(_FTPDir_2.Trim.EndsWith("/"), "", "/")).Trim & DATABASES_2(i).Trim

                                        _FTPS = GETFTPS(_FTPS)
                                        If Not _FTPS.FtpFileExists(_FTPDir_2) Then
                                            _FTPS = GETFTPS(_FTPS)
                                            _FTPS.FtpCreateDirectory(_FTPDir_2)
                                        End If
                                    End If
                                End If
                                ' File naming, retention and id lookup follow the primary server,
                                ' using _TempDirectory_2 and GetNewID_Dienst_2.
                                AutoID_2 = -1 'Initialise wit Error
                                If DB_CONN.BackupOwnDir Then
                                    _File = Path.Combine(_TempDirectory_2, DATABASES_2(i).Trim)

                                    If DB_CONN.Aufbewahrung > 0 And FULL Then
                                        DelOlderFullBackups_DienstFTP(_FTPDir_2, DATABASES_2(i).Trim)
                                    End If
                                    If Not Directory.Exists(_File) Then Directory.CreateDirectory(_File)
                                    If FULL Then
                                        AutoID_2 = GetNewID_Dienst_2(_FTPDir_2, DATABASES_2(i).Trim, True)
                                        _File = Path.Combine(_File, DATABASES_2(i).Trim & "__" & "FULL" & "__" & AutoID_2.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    Else
                                        AutoID_2 = GetNewID_Dienst_2(_FTPDir_2, DATABASES_2(i).Trim, False)
                                        _File = Path.Combine(_File, DATABASES_2(i).Trim & "__" & "DIFF" & "__" & AutoID_2.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    End If
                                Else

                                    'Backwardscompability
                                    If DB_CONN.Aufbewahrung > 0 And FULL Then
                                        DelOlderFullBackups_DienstFTP(_FTPDir_2, DATABASES_2(i).Trim)
                                    End If
                                    If Not Directory.Exists(_TempDirectory_2) Then Directory.CreateDirectory(_TempDirectory_2)
                                    If FULL Then
                                        AutoID_2 = GetNewID_Dienst_2(_FTPDir_2, DATABASES_2(i).Trim, True)
                                        _File = Path.Combine(_TempDirectory_2, DATABASES_2(i).Trim & "__" & "FULL" & "__" & AutoID_2.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    Else
                                        AutoID_2 = GetNewID_Dienst_2(_FTPDir_2, DATABASES_2(i).Trim, False)
                                        _File = Path.Combine(_TempDirectory_2, DATABASES_2(i).Trim & "__" & "DIFF" & "__" & AutoID_2.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    End If
                                End If
                                If Not Anmeldefehler Then
                                    'local
                                    DBCmd.CommandText = "BACKUP DATABASE @DBName TO DISK = @BackupFile WITH " & CStr(IIf(FULL = True, " FORMAT", " DIFFERENTIAL"))
                                    DBCmd.Parameters.Clear()
                                    DBCmd.Parameters.AddWithValue("@DBName", DATABASES_2(i).Trim)
                                    DBCmd.Parameters.AddWithValue("@BackupFile", _File)
                                    DBCmd.CommandTimeout = DB_CONN.TimeOut_2
                                    DBCmd.ExecuteNonQuery()
                                Else
                                    ' The value 3 identifies server 2 to Remote_Backup; the
                                    ' message handling is the same as for the other servers.
                                    blub = Remote_Backup(_File, DATABASES_2(i).Trim, DBCon, 3, _Pre, False, FULL)
                                    If blub <> "" Then
                                        ErrStr &= CStr(IIf(ErrStr = "", "", vbCrLf)) & blub
                                        _backupadde = IIf(_backupadde = "", DATABASES_2(i).Trim, _backupadde & vbCrLf & DATABASES_2(i).Trim)
                                    End If
                                End If

                                ' Success handling for server 2: the name is counted, the file is
                                ' zipped, encrypted and given a header with AutoID_2, then
                                ' uploaded.
                                If blub = "" Then
                                    buenc = IIf(buenc = "", DATABASES_2(i).Trim, buenc & vbCrLf & DATABASES_2(i).Trim)
                                    If DB_CONN.ZIP Then ZipDBFile(_File)

                                    If DB_CONN.AES Then EncryptFile(_File)

                                    _FileHeader = New GSBFILEHEADER
                                    _FileHeader.AUTOMODE_ID = AutoID_2
                                    _FileHeader.FULL = FULL
                                    _FileHeader.CREATEDATE = Now
                                    _FileHeader.DBNAME = DATABASES_2(i).Trim
                                    _FileHeader.ISAES = DB_CONN.AES
                                    _FileHeader.ISZIPPED = DB_CONN.ZIP
                                    _FileHeader.SERVER = DBCon.DataSource.Trim
                                    _FileHeader.Serverversion = DBCon.ServerVersion
                                    WriteFileWithHeader(_File, _FileHeader)

                                    If DB_CONN.FTP_MODE = 2 Then
                                        'SFTP
                                        Dim _SFTPS As SFTP_Class
                                        _SFTPS = New SFTP_Class(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER, DB_CONN.FTP_PW)
                                        Try
                                            If _SFTPS.Connected = False Then
                                                _SFTPS.Connect()
                                            End If
                                            _SFTPS.Put(_File, _FTPDir_2 & CStr(IIf(_FTPDir_2.Trim.EndsWith("/"), "", "/")).Trim & Path.GetFileName(_File))
                                        Finally
                                            If _SFTPS IsNot Nothing Then
                                                If _SFTPS.Connected Then
                                                    _SFTPS.Close()
                                                    _SFTPS = Nothing
                                                End If
                                            End If
                                        End Try
                                    Else
                                        'FTPS
                                        _FTPS = GETFTPS(_FTPS)
                                        _FTPFiles &= CStr(IIf(_FTPFiles = "", "", vbCrLf)) & _FTPS.upload(_File, _FTPDir_2 & CStr(IIf(_FTPDir_2.Trim.EndsWith("/"), "", "/")).Trim & Path.GetFileName(_File))

                                    End If
                                End If

                                'Dann muss File gelöscht werden
                                If File.Exists(_File) Then File.Delete(_File)
                            Else

                                AutoID_2 = -1 'Initialise wit Error
                                If DB_CONN.BackupOwnDir Then
                                    _File = Path.Combine(_TempDirectory_2, DATABASES_2(i).Trim)
                                    If DB_CONN.Aufbewahrung > 0 And FULL Then
                                        DelOlderFullBackups_Dienst(_File, DATABASES_2(i).Trim)
                                    End If
                                    If Not Directory.Exists(_File) Then Directory.CreateDirectory(_File)
                                    If FULL Then
                                        AutoID_2 = GetNewID_Dienst_2(_File, DATABASES_2(i).Trim, True)
                                        _File = Path.Combine(_File, DATABASES_2(i).Trim & "__" & "FULL" & "__" & AutoID_2.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    Else
                                        AutoID_2 = GetNewID_Dienst_2(_File, DATABASES_2(i).Trim, False)
                                        _File = Path.Combine(_File, DATABASES_2(i).Trim & "__" & "DIFF" & "__" & AutoID_2.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    End If
                                Else
                                    'Backwardscompability
                                    If DB_CONN.Aufbewahrung > 0 And FULL Then
                                        DelOlderFullBackups_Dienst(_TempDirectory_2, DATABASES_2(i).Trim)
                                    End If
                                    If Not Directory.Exists(_TempDirectory_2) Then Directory.CreateDirectory(_TempDirectory_2)
                                    If FULL Then
                                        AutoID_2 = GetNewID_Dienst_2(_TempDirectory_2, DATABASES_2(i).Trim, True)
                                        _File = Path.Combine(_TempDirectory_2, DATABASES_2(i).Trim & "__" & "FULL" & "__" & AutoID_2.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    Else
                                        AutoID_2 = GetNewID_Dienst_2(_TempDirectory_2, DATABASES_2(i).Trim, False)
                                        _File = Path.Combine(_TempDirectory_2, DATABASES_2(i).Trim & "__" & "DIFF" & "__" & AutoID_2.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    End If
                                End If

                                ' In file mode, server 2 also stages its backup in _ZipDirectory
                                ' before moving it into _TempDirectory_2.
                                _ZipFile = Path.Combine(_ZipDirectory, Path.GetFileName(_File))
                                If Not Anmeldefehler Then
                                    'local
                                    DBCmd.CommandText = "BACKUP DATABASE @DBName TO DISK = @BackupFile WITH " & CStr(IIf(FULL = True, " FORMAT", " DIFFERENTIAL"))
                                    DBCmd.Parameters.Clear()
                                    DBCmd.Parameters.AddWithValue("@DBName", DATABASES_2(i).Trim)
                                    DBCmd.Parameters.AddWithValue("@BackupFile", _ZipFile)
                                    DBCmd.CommandTimeout = DB_CONN.TimeOut_2
                                    DBCmd.ExecuteNonQuery()
                                Else
                                    ' The remote file-mode backup of server 2 passes 3 and writes
                                    ' to the staging path.
                                    blub = Remote_Backup(_ZipFile, DATABASES_2(i).Trim, DBCon, 3, _Pre, False, FULL)
                                    If blub <> "" Then
                                        ErrStr &= CStr(IIf(ErrStr = "", "", vbCrLf)) & blub
                                        _backupadde = IIf(_backupadde = "", DATABASES_2(i).Trim, _backupadde & vbCrLf & DATABASES_2(i).Trim)
                                    End If
                                End If

                                If blub = "" Then
                                    'Zippen
                                    If DB_CONN.ZIP Then ZipDBFile(_ZipFile)

                                    If DB_CONN.AES Then EncryptFile(_ZipFile)

                                    _FileHeader = New GSBFILEHEADER
                                    _FileHeader.AUTOMODE_ID = AutoID_2
                                    _FileHeader.FULL = FULL
                                    _FileHeader.CREATEDATE = Now
                                    _FileHeader.DBNAME = DATABASES_2(i).Trim
                                    _FileHeader.ISAES = DB_CONN.AES
                                    _FileHeader.ISZIPPED = DB_CONN.ZIP
                                    _FileHeader.SERVER = DBCon.DataSource.Trim
                                    _FileHeader.Serverversion = DBCon.ServerVersion
                                    WriteFileWithHeader(_ZipFile, _FileHeader)

                                    ' After the move succeeds, the database name is added to
                                    ' buenc. A failed move leaves it out and records the error
                                    ' through the Catch.
                                    File.Move(_ZipFile, _File)
                                    buenc = IIf(buenc = "", DATABASES_2(i).Trim, buenc & vbCrLf & DATABASES_2(i).Trim)
                                End If

                                If (File.Exists(_ZipFile)) Then File.Delete(_ZipFile)
                            End If


                        Catch ex As Exception
                            ' A failure for a server 2 database is recorded, and the loop
                            ' continues with the next name.
                            _backupadde = IIf(_backupadde = "", DATABASES_2(i).Trim, _backupadde & vbCrLf & DATABASES_2(i).Trim)
                            ErrStr &= CStr(IIf(ErrStr = "", "", vbCrLf)) & ex.Message.Trim
                        End Try

                        'Um bei Resetbackup berücksichtigt zu werden, um gelöschten DBs eine neue ID zu geben
                        If FULL Then
                            Try
                                ' Full-run ids of server 2 are stored under BAIDS_2, keyed by the
                                ' upper-case database name.
                                RegNet.REG_SetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "BAIDS_2", (DATABASES_2(i).Trim).ToUpper, AutoID_2.ToString.Trim, False)
                            Catch ex As Exception
                                Try
                                    Select Case DB_CONN.RB_EE
                                        Case 0
                                        Case 1, 2
                                            WriteProt(PNAME, ex.Message.Trim, EventLogEntryType.Error)
                                    End Select

                                    ' Send an Mail to the Admin
                                    Select Case DB_CONN.RB_EM
                                        Case 0
                                            'Nichts senden
                                        Case 1, 2
                                            Dim SMTPCLIENT1 As New System.Net.Mail.SmtpClient()
                                            SMTPCLIENT1.Timeout = 60000
                                            SMTPCLIENT1.EnableSsl = DB_CONN.smtp_ssl
                                            SMTPCLIENT1.Host = DB_CONN.smtp_server.Trim
                                            If DB_CONN.smtp_port <> 25 Then
                                                SMTPCLIENT1.Port = DB_CONN.smtp_port
                                            End If
                                            Dim SMCred As Net.NetworkCredential
                                            If DB_CONN.smtp_user.Trim <> "" Then
                                                SMCred = New Net.NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                                                SMTPCLIENT1.Credentials = SMCred
                                            End If

                                            Dim MMessage1 As System.Net.Mail.MailMessage
                                            MMessage1 = New Net.Mail.MailMessage()
                                            MMessage1.From = New Net.Mail.MailAddress(DB_CONN.smtp_absender.Trim)
                                            If DB_CONN.smtp_empfaenger1.Trim <> "" Then
                                                MMessage1.To.Add(New Net.Mail.MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                                            End If
                                            If DB_CONN.smtp_empfaenger2.Trim <> "" Then
                                                MMessage1.To.Add(New Net.Mail.MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                                            End If
                                            MMessage1.Subject = PNAME & GetResstring("MailSubject", SystemInformation.ComputerName.Trim())
                                            MMessage1.IsBodyHtml = False
                                            MMessage1.BodyEncoding = System.Text.Encoding.UTF8

                                            MMessage1.Body = GetResstring("Mail_nodirectanswer") & vbCrLf & vbCrLf

                                            MMessage1.Body += PNAME & "- " & ex.Message.Trim
                                            SMTPCLIENT1.Send(MMessage1)

                                    End Select

                                Catch

                                End Try


                            End Try
                        End If

                    Next i

                End If

                ' This closes server 2's connection before server 3 is handled.
                If DBCmd IsNot Nothing Then DBCmd = Nothing
                CLOSECONN(DBCon)


                ' Server 3 is the last block. It uses ServerName_3, NoConnection_3, TimeOut_3,
                ' GetNewID_Dienst_3 and BAIDS_3, with index 3 for IsRemoteServerF and 4 for
                ' Remote_Backup.
                If DB_CONN.ServerName_3.Trim <> "" Then
                    If DB_CONN.NoConnection_3 Then
                        ErrStr &= CStr(IIf(ErrStr = "", "", vbCrLf)) & GetResstring("backup_con_err", DB_CONN.ServerName_3)
                    End If
                End If
                ' Server 3's own remote check decides between BACKUP DATABASE and Remote_Backup
                ' for all of its databases.
                Anmeldefehler = IsRemoteServerF(3) 'Is Remoteserver

                ' blub is cleared so that a Remote_Backup error on server 2 does not stop server
                ' 3.
                blub = ""
                If DATABASES_3 IsNot Nothing Then

                    DBCon = GETCONN_3()
                    DBCmd = New SqlCommand
                    DBCmd.CommandText = ""
                    DBCmd.CommandType = CommandType.Text
                    DBCmd.CommandTimeout = DB_CONN.TimeOut_3
                    DBCmd.Connection = DBCon
                    ' Each of server 3's databases is handled in its own Try, just as on the other
                    ' servers.
                    For i = 0 To DATABASES_3.GetUpperBound(0)

                        Try
                            If blub <> "" Then
                                Exit For
                            End If
                            If _BACKUPMODE.ToLower.Trim = "ftp" Then
                                ' _FTPDir_3 is rebuilt for each database so that a BackupOwnDir
                                ' suffix from the previous database is not carried over.
                                _FTPDir_3 = DB_CONN.FTP_DIR & CStr(IIf(DB_CONN.FTP_DIR.Trim.EndsWith("/"), "", "/")).Trim & DB_CONN.ServerName_3.Trim.Replace("\", "@")
                                If DB_CONN.FTP_MODE = 2 Then
                                    'SFTP
                                    Dim _SFTPS As SFTP_Class
                                    _SFTPS = New SFTP_Class(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER, DB_CONN.FTP_PW)
                                    Try
                                        If _SFTPS.Connected = False Then
                                            _SFTPS.Connect()
                                        End If
                                        If Not _SFTPS.DirExist(_FTPDir_3) Then
                                            _SFTPS.Mkdir(_FTPDir_3)
                                        End If

                                        If DB_CONN.BackupOwnDir Then
                                            _FTPDir_3 = _FTPDir_3 & CStr(IIf(_FTPDir_3.Trim.EndsWith("/"), "", "/")).Trim & DATABASES_3(i).Trim
                                            If Not _SFTPS.DirExist(_FTPDir_3) Then
                                                _SFTPS.Mkdir(_FTPDir_3)
                                            End If
                                        End If
                                    Finally
                                        If _SFTPS IsNot Nothing Then
                                            If _SFTPS.Connected Then
                                                _SFTPS.Close()
                                                _SFTPS = Nothing
                                            End If
                                        End If
                                    End Try

                                Else
                                    'FTPS
                                    _FTPS = GETFTPS(_FTPS)
                                    If Not _FTPS.FtpFileExists(_FTPDir_3) Then
                                        _FTPS = GETFTPS(_FTPS)
                                        _FTPS.FtpCreateDirectory(_FTPDir_3)
                                    End If

                                    If DB_CONN.BackupOwnDir Then
                                        _FTPDir_3 = _FTPDir_3 & CStr(IIf(_FTPDir_3.Trim.EndsWith("/"), "", "/")).Trim & DATABASES_3(i).Trim

                                        _FTPS = GETFTPS(_FTPS)
                                        If Not _FTPS.FtpFileExists(_FTPDir_3) Then
                                            _FTPS = GETFTPS(_FTPS)
                                            _FTPS.FtpCreateDirectory(_FTPDir_3)
                                        End If
                                    End If

                                End If
                                ' Ids for server 3 come from GetNewID_Dienst_3, called with the
                                ' remote folder in FTP mode.
                                AutoID_3 = -1 'Initialise wit Error
                                If DB_CONN.BackupOwnDir Then
                                    _File = Path.Combine(_TempDirectory_3, DATABASES_3(i).Trim)

                                    If DB_CONN.Aufbewahrung > 0 And FULL Then
                                        DelOlderFullBackups_DienstFTP(_FTPDir_3, DATABASES_3(i).Trim)
                                    End If

                                    If Not Directory.Exists(_File) Then Directory.CreateDirectory(_File)
                                    If FULL Then
                                        AutoID_3 = GetNewID_Dienst_3(_FTPDir_3, DATABASES_3(i).Trim, True)
                                        _File = Path.Combine(_File, DATABASES_3(i).Trim & "__" & "FULL" & "__" & AutoID_3.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    Else
                                        AutoID_3 = GetNewID_Dienst_3(_FTPDir_3, DATABASES_3(i).Trim, False)
                                        _File = Path.Combine(_File, DATABASES_3(i).Trim & "__" & "DIFF" & "__" & AutoID_3.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    End If
                                Else
                                    'Backwardscompability
                                    If DB_CONN.Aufbewahrung > 0 And FULL Then
                                        DelOlderFullBackups_DienstFTP(_FTPDir_3, DATABASES_3(i).Trim)
                                    End If
                                    If Not Directory.Exists(_TempDirectory_3) Then Directory.CreateDirectory(_TempDirectory_3)
                                    If FULL Then
                                        AutoID_3 = GetNewID_Dienst_3(_FTPDir_3, DATABASES_3(i).Trim, True)
                                        _File = Path.Combine(_TempDirectory_3, DATABASES_3(i).Trim & "__" & "FULL" & "__" & AutoID_3.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    Else
                                        AutoID_3 = GetNewID_Dienst_3(_FTPDir_3, DATABASES_3(i).Trim, False)
                                        _File = Path.Combine(_TempDirectory_3, DATABASES_3(i).Trim & "__" & "DIFF" & "__" & AutoID_3.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    End If
                                End If
                                If Not Anmeldefehler Then
                                    'local
                                    DBCmd.CommandText = "BACKUP DATABASE @DBName TO DISK = @BackupFile WITH " & CStr(IIf(FULL = True, " FORMAT", " DIFFERENTIAL"))
                                    DBCmd.Parameters.Clear()
                                    DBCmd.Parameters.AddWithValue("@DBName", DATABASES_3(i).Trim)
                                    DBCmd.Parameters.AddWithValue("@BackupFile", _File)
                                    DBCmd.CommandTimeout = DB_CONN.TimeOut_3
                                    DBCmd.ExecuteNonQuery()
                                Else
                                    ' The value 4 identifies server 3 to Remote_Backup.
                                    blub = Remote_Backup(_File, DATABASES_3(i).Trim, DBCon, 4, _Pre, False, FULL)
                                    If blub <> "" Then
                                        ErrStr &= CStr(IIf(ErrStr = "", "", vbCrLf)) & blub
                                        _backupadde = IIf(_backupadde = "", DATABASES_3(i).Trim, _backupadde & vbCrLf & DATABASES_3(i).Trim)
                                    End If
                                End If

                                ' Server 3's success handling matches the others: the name is
                                ' counted, then the file is zipped, encrypted, given a header with
                                ' AutoID_3 and uploaded.
                                If blub = "" Then
                                    buenc = IIf(buenc = "", DATABASES_3(i).Trim, buenc & vbCrLf & DATABASES_3(i).Trim)
                                    If DB_CONN.ZIP Then ZipDBFile(_File)

                                    If DB_CONN.AES Then EncryptFile(_File)

                                    _FileHeader = New GSBFILEHEADER
                                    _FileHeader.AUTOMODE_ID = AutoID_3
                                    _FileHeader.FULL = FULL
                                    _FileHeader.CREATEDATE = Now
                                    _FileHeader.DBNAME = DATABASES_3(i).Trim
                                    _FileHeader.ISAES = DB_CONN.AES
                                    _FileHeader.ISZIPPED = DB_CONN.ZIP
                                    _FileHeader.SERVER = DBCon.DataSource.Trim
                                    _FileHeader.Serverversion = DBCon.ServerVersion
                                    WriteFileWithHeader(_File, _FileHeader)

                                    If DB_CONN.FTP_MODE = 2 Then
                                        'SFTP
                                        Dim _SFTPS As SFTP_Class
                                        _SFTPS = New SFTP_Class(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER, DB_CONN.FTP_PW)
                                        Try
                                            If _SFTPS.Connected = False Then
                                                _SFTPS.Connect()
                                            End If
                                            _SFTPS.Put(_File, _FTPDir_3 & CStr(IIf(_FTPDir_3.Trim.EndsWith("/"), "", "/")).Trim & Path.GetFileName(_File))
                                        Finally
                                            If _SFTPS IsNot Nothing Then
                                                If _SFTPS.Connected Then
                                                    _SFTPS.Close()
                                                    _SFTPS = Nothing
                                                End If
                                            End If
                                        End Try
                                    Else
                                        'FTPS
                                        _FTPS = GETFTPS(_FTPS)
                                        _FTPFiles &= CStr(IIf(_FTPFiles = "", "", vbCrLf)) & _FTPS.upload(_File, _FTPDir_3 & CStr(IIf(_FTPDir_3.Trim.EndsWith("/"), "", "/")).Trim & Path.GetFileName(_File))
                                    End If
                                End If

                                'Dann muss File gelöscht werden
                                If File.Exists(_File) Then File.Delete(_File)
                            Else

                                AutoID_3 = -1 'Initialise wit Error
                                If DB_CONN.BackupOwnDir Then
                                    _File = Path.Combine(_TempDirectory_3, DATABASES_3(i).Trim)
                                    If DB_CONN.Aufbewahrung > 0 And FULL Then
                                        DelOlderFullBackups_Dienst(_File, DATABASES_3(i).Trim)
                                    End If
                                    If Not Directory.Exists(_File) Then Directory.CreateDirectory(_File)
                                    If FULL Then
                                        AutoID_3 = GetNewID_Dienst_3(_File, DATABASES_3(i).Trim, True)
                                        _File = Path.Combine(_File, DATABASES_3(i).Trim & "__" & "FULL" & "__" & AutoID_3.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    Else
                                        AutoID_3 = GetNewID_Dienst_3(_File, DATABASES_3(i).Trim, False)
                                        _File = Path.Combine(_File, DATABASES_3(i).Trim & "__" & "DIFF" & "__" & AutoID_3.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    End If
                                Else 'Backwardscompability
                                    If DB_CONN.Aufbewahrung > 0 And FULL Then
                                        DelOlderFullBackups_Dienst(_TempDirectory_3, DATABASES_3(i).Trim)
                                    End If
                                    If Not Directory.Exists(_TempDirectory_3) Then Directory.CreateDirectory(_TempDirectory_3)
                                    If FULL Then
                                        AutoID_3 = GetNewID_Dienst_3(_TempDirectory_3, DATABASES_3(i).Trim, True)
                                        _File = Path.Combine(_TempDirectory_3, DATABASES_3(i).Trim & "__" & "FULL" & "__" & AutoID_3.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    Else
                                        AutoID_3 = GetNewID_Dienst_3(_TempDirectory_3, DATABASES_3(i).Trim, False)
                                        _File = Path.Combine(_TempDirectory_3, DATABASES_3(i).Trim & "__" & "DIFF" & "__" & AutoID_3.ToString.Trim & "__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    End If
                                End If

                                ' The staging path for server 3 sits in the shared _ZipDirectory
                                ' with the final file name.
                                _ZipFile = Path.Combine(_ZipDirectory, Path.GetFileName(_File))
                                If Not Anmeldefehler Then
                                    'local
                                    DBCmd.CommandText = "BACKUP DATABASE @DBName TO DISK = @BackupFile WITH " & CStr(IIf(FULL = True, " FORMAT", " DIFFERENTIAL"))
                                    DBCmd.Parameters.Clear()
                                    DBCmd.Parameters.AddWithValue("@DBName", DATABASES_3(i).Trim)
                                    DBCmd.Parameters.AddWithValue("@BackupFile", _ZipFile)
                                    DBCmd.CommandTimeout = DB_CONN.TimeOut_3
                                    DBCmd.ExecuteNonQuery()
                                Else
                                    ' The remote file-mode backup of server 3 passes 4 and writes
                                    ' to the staging path.
                                    blub = Remote_Backup(_ZipFile, DATABASES_3(i).Trim, DBCon, 4, _Pre, False, FULL)
                                    If blub <> "" Then
                                        ErrStr &= CStr(IIf(ErrStr = "", "", vbCrLf)) & blub
                                        _backupadde = IIf(_backupadde = "", DATABASES_3(i).Trim, _backupadde & vbCrLf & DATABASES_3(i).Trim)
                                    End If
                                End If

                                If blub = "" Then
                                    'Zippen
                                    If DB_CONN.ZIP Then ZipDBFile(_ZipFile)

                                    If DB_CONN.AES Then EncryptFile(_ZipFile)

                                    _FileHeader = New GSBFILEHEADER
                                    _FileHeader.AUTOMODE_ID = AutoID_3
                                    _FileHeader.FULL = FULL
                                    _FileHeader.CREATEDATE = Now
                                    _FileHeader.DBNAME = DATABASES_3(i).Trim
                                    _FileHeader.ISAES = DB_CONN.AES
                                    _FileHeader.ISZIPPED = DB_CONN.ZIP
                                    _FileHeader.SERVER = DBCon.DataSource.Trim
                                    _FileHeader.Serverversion = DBCon.ServerVersion
                                    WriteFileWithHeader(_ZipFile, _FileHeader)

                                    ' Moving the finished file into _TempDirectory_3 is the last
                                    ' step for a successful server 3 database.
                                    File.Move(_ZipFile, _File)
                                    buenc = IIf(buenc = "", DATABASES_3(i).Trim, buenc & vbCrLf & DATABASES_3(i).Trim)
                                End If

                                If (File.Exists(_ZipFile)) Then File.Delete(_ZipFile)
                            End If

                        Catch ex As Exception
                            ' A failure for a server 3 database is recorded, and the loop
                            ' continues.
                            _backupadde = IIf(_backupadde = "", DATABASES_3(i).Trim, _backupadde & vbCrLf & DATABASES_3(i).Trim)
                            ErrStr &= CStr(IIf(ErrStr = "", "", vbCrLf)) & ex.Message.Trim
                        End Try

                        'Um bei Resetbackup berücksichtigt zu werden, um gelöschten DBs eine neue ID zu geben
                        If FULL Then
                            Try
                                ' Full-run ids of server 3 are stored under BAIDS_3.
                                RegNet.REG_SetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "BAIDS_3", DATABASES_3(i).Trim.ToUpper, AutoID_3.ToString.Trim, False)
                            Catch ex As Exception
                                Try
                                    Select Case DB_CONN.RB_EE
                                        Case 0
                                        Case 1, 2
                                            WriteProt(PNAME, ex.Message.Trim, EventLogEntryType.Error)
                                    End Select

                                    ' Send an Mail to the Admin
                                    Select Case DB_CONN.RB_EM
                                        Case 0
                                            'Nichts senden
                                        Case 1, 2
                                            Dim SMTPCLIENT1 As New System.Net.Mail.SmtpClient()
                                            SMTPCLIENT1.Timeout = 60000
                                            SMTPCLIENT1.EnableSsl = DB_CONN.smtp_ssl
                                            SMTPCLIENT1.Host = DB_CONN.smtp_server.Trim
                                            If DB_CONN.smtp_port <> 25 Then
                                                SMTPCLIENT1.Port = DB_CONN.smtp_port
                                            End If
                                            Dim SMCred As Net.NetworkCredential
                                            If DB_CONN.smtp_user.Trim <> "" Then
                                                SMCred = New Net.NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                                                SMTPCLIENT1.Credentials = SMCred
                                            End If

                                            Dim MMessage1 As System.Net.Mail.MailMessage
                                            MMessage1 = New Net.Mail.MailMessage()
                                            MMessage1.From = New Net.Mail.MailAddress(DB_CONN.smtp_absender.Trim)
                                            If DB_CONN.smtp_empfaenger1.Trim <> "" Then
                                                MMessage1.To.Add(New Net.Mail.MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                                            End If
                                            If DB_CONN.smtp_empfaenger2.Trim <> "" Then
                                                MMessage1.To.Add(New Net.Mail.MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                                            End If
                                            MMessage1.Subject = PNAME & GetResstring("MailSubject", SystemInformation.ComputerName.Trim())
                                            MMessage1.IsBodyHtml = False
                                            MMessage1.BodyEncoding = System.Text.Encoding.UTF8

                                            MMessage1.Body = GetResstring("Mail_nodirectanswer") & vbCrLf & vbCrLf

                                            MMessage1.Body += PNAME & "- " & ex.Message.Trim
                                            SMTPCLIENT1.Send(MMessage1)
                                    End Select
                                Catch

                                End Try

                            End Try
                        End If
                    Next i

                End If

                ' This closes the last server's connection. After this point, only the report and
                ' the file tasks remain.
                If DBCmd IsNot Nothing Then DBCmd = Nothing
                CLOSECONN(DBCon)

                ' Fehler becomes 1 when any database failed, any FTPS upload returned text, or any
                ' server is flagged NoConnection. It is assigned rather than added, so in that
                ' case an amount added earlier by TaskVor_Dienst is replaced by 1.
                If _backupadde <> "" Or _FTPFiles <> "" Or DB_CONN.NoConnection Or DB_CONN.NoConnection_1 Or DB_CONN.NoConnection_2 Or DB_CONN.NoConnection_3 Then
                    'Fehlerhaftes Backup
                    Fehler = 1
                End If

                ' The report always starts with db_backup_yes, the successful names in buenc and
                ' the full or differential label. The error block, with the failed names and
                ' ErrStr, is added only for failed databases or unreachable servers. FTPS upload
                ' messages are not part of _Result; they are appended separately at the end.
                If _backupadde <> "" Or DB_CONN.NoConnection Or DB_CONN.NoConnection_1 Or DB_CONN.NoConnection_2 Or DB_CONN.NoConnection_3 Then
                    _Result = GetResstring("db_backup_yes", GetAllServerName(), CStr(IIf(_BACKUPMODE.ToLower.Trim = "ftp", " via FTP", ""))) & vbCrLf & vbCrLf & buenc & vbCrLf & vbCrLf & CStr(IIf(FULL = True, GetResstring("db_backup_option_auto_full"), GetResstring("db_backup_option_auto_diff"))) & vbCrLf & vbCrLf & GetResstring("db_backup_error") & vbCrLf & vbCrLf & CStr(IIf(_backupadde = "", "", _backupadde & vbCrLf)) & ErrStr
                Else
                    _Result = GetResstring("db_backup_yes", GetAllServerName(), CStr(IIf(_BACKUPMODE.ToLower.Trim = "ftp", " via FTP", ""))) & vbCrLf & vbCrLf & buenc & vbCrLf & vbCrLf & CStr(IIf(FULL = True, GetResstring("db_backup_option_auto_full"), GetResstring("db_backup_option_auto_diff")))
                End If

            Catch ex As Exception
                ' An exception outside the per-database handlers replaces the whole report with
                ' db_backup_error1 and Err.Description. It also sets Fehler to 5, overwriting
                ' whatever value it held.
                _Result = GetResstring("db_backup_error1") & vbCrLf & vbCrLf & Err.Description
                Fehler = 5
                ' The catch path drops the command and closes whichever connection DBCon held when
                ' the exception occurred.
                If DBCmd IsNot Nothing Then DBCmd = Nothing
                CLOSECONN(DBCon)
            End Try

            ' File and folder backups run only on full runs and only when PATHS or ZPATHS is set.
            ' They follow the same FTP or file mode as the databases, receive _Result, and add
            ' their return value to Fehler. Exceptions are swallowed.
            If FULL Then
                Try
                    If DB_CONN.PATHS IsNot Nothing Or DB_CONN.ZPATHS IsNot Nothing Then
                        If _BACKUPMODE.ToLower.Trim = "ftp" Then
                            Fehler = saveFiles_DienstFTP(_Result) + Fehler
                        Else
                            Fehler = saveFiles_Dienst(_Result) + Fehler
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If

            Try
                ' The post-task runs last, after databases and files, even when the backup failed.
                ' Its return value is added to Fehler and any exception is ignored.
                If DB_CONN.TaskNach IsNot Nothing And DB_CONN.TaskNach <> "" Then
                    Fehler = TaskNach_Dienst(_TaskNachText) + Fehler
                End If
            Catch ex As Exception

            End Try

            ' With no pre-task text, a report R, upload messages U and a post-task text T, the
            ' result is R, a line break, U, a blank line and T. An empty part brings no separator
            ' with it.
            Backup_Dienst = _TaskVorText & CStr(IIf(_TaskVorText = "", "", vbCrLf & vbCrLf)) & _Result & CStr(IIf(_FTPFiles = "", "", vbCrLf & _FTPFiles)) & CStr(IIf(_InfoText = "", "", vbCrLf & vbCrLf & _InfoText)) & CStr(IIf(_TaskNachText = "", "", vbCrLf & vbCrLf & _TaskNachText))

            ' Clearing aktiv allows the next call to start a new run.
            aktiv = False
        End If

    End Function

End Module
