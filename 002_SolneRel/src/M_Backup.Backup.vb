Imports System.Data.SqlClient
Imports System.IO
Imports System.Net

Imports System.Configuration.Install
Imports Ionic.Zip
Imports System.Threading
Imports Microsoft.Win32.TaskScheduler
Imports System.Text

Partial Module M_Backup
    ''' <summary>
    ''' Module-level flag, shared by every caller of Backup in the process. It becomes True right
    ''' after the entry check and is cleared by the last statement of Backup. That statement runs
    ''' after the result message box on both the normal and the fatal path, and until then any
    ''' further call leaves at the entry check.
    ''' </summary>
    Private mWorkerIsRunning As Boolean

    ''' <summary>
    ''' Runs the pre task, one manual full backup of every configured database on up to four server
    ''' slots, the file backup and the post task, then reports by event log, mail and message box.
    ''' Each slot has its own set of names. DATABASES goes with ServerName, workdir,
    ''' remotbackupname, TimeOut, GETCONN, IsRemoteServerF(0) and Remote_Backup slot 1. DATABASES_1
    ''' goes with ServerName_1, exdir, bkbackupname, TimeOut_1, GETCONN_1, IsRemoteServerF(1) and
    ''' slot 2. DATABASES_2 goes with ServerName_2, workdir1, bkbackupname2, TimeOut_2, GETCONN_2,
    ''' IsRemoteServerF(2) and slot 3. DATABASES_3 goes with ServerName_3, workdir2, bkbackupname3,
    ''' TimeOut_3, GETCONN_3, IsRemoteServerF(3) and slot 4. The variable suffixes do not line up
    ''' with the server suffixes, so check this table when editing a region.
    ''' </summary>
    Sub Backup(ByRef f As Form1)
        ' A call that arrives while a run is in progress returns at once, with no message. The
        ' flag is cleared only at the very end. A nested call, such as one reached through the
        ' messages pumped by Application.DoEvents further down, is therefore turned away.
        If mWorkerIsRunning = True Then
            Exit Sub
        End If

        ' The check above and this assignment use a plain field with no lock. The guard therefore
        ' turns away calls that reach Backup on the same thread after this line has run, such as
        ' one arriving through the message pump.
        mWorkerIsRunning = True

        ' DUSR counts problems. Task and file-save results are added to it, and one more is added
        ' if any database or connection failed. The total then picks the severity of the event log
        ' entry and of the message box.
        Dim DUSR As Integer = 0
        ' Number of database names across the four lists after the system databases are added. It
        ' becomes the overall bar's Maximum and the second number in the status text, so with 9
        ' names the label counts from 0 of 9 up to 9 of 9.
        Dim backupcounter As Integer = 0

        ' Severity of the result event log entry, chosen from DUSR near the end. The fatal path
        ' writes its own entry with EventLogEntryType.Error and does not read this variable.
        Dim etype As EventLogEntryType
        ' A new header object is created for each finished file, so every field is set again for
        ' every database.
        Dim FileHeader As M_FileHeader.GSBFILEHEADER
        ' Loop index reused by all four server loops. Each For starts it again at 0.
        Dim counter As Integer

        ' Each mail (the start notice, the result and the fatal notice) gets a new message and a
        ' new client assigned to these two variables, so no recipient or body text carries over
        ' from one mail to the next.
        Dim msg As Mail.MailMessage
        Dim MailClient As Mail.SmtpClient

        ' Every path assigns the icon before the final message box. The severity Select sets it on
        ' the normal path, and the Catch sets MessageBoxIcon.Error on the fatal path.
        Dim icon As MessageBoxIcon

        ' These locals refer to the same control objects as the form's fields. Setting a property
        ' through either name changes the one control shown on f, which is why later lines can mix
        ' both forms.
        Dim ToolStripProgressBar1 As ToolStripProgressBar = f.ToolStripProgressBar1
        Dim ToolStripProgressBar2 As ToolStripProgressBar = f.ToolStripProgressBar2
        Dim ToolStripStatusLabel1 As ToolStripLabel = f.ToolStripStatusLabel1
        Dim ToolStripStatusLabel2 As ToolStripLabel = f.ToolStripStatusLabel2
        ' Text of the final message box. On the normal path it is built from the same parts as the
        ' event log entry; on the fatal path it holds only the error text.
        Dim respons As String = ""
        ' Pre-task text. When not empty, it opens the event log entry, the result mail and the
        ' message box, followed by a blank line.
        Dim LogMessage_vor As String = ""
        ' Post-task text. When not empty, it closes every report after a blank line and follows
        ' the file backup text.
        Dim LogMessage As String = ""
        ' File backup text. It is placed after the upload messages and before the post-task text,
        ' with a blank line in front when not empty.
        Dim LogMessage_files As String = ""
        ' Return texts of the FTP uploads, joined by line breaks. The SFTP path adds nothing here.
        Dim LogMessage_ft As String = ""
        ' Starts as Nothing. VB's = treats Nothing as equal to "", so the first database name goes
        ' in without a leading line break.
        Dim LogMessage_ok As String
        ' Names of failed databases, one per line in the order they failed. Remote errors and
        ' exceptions both add to this list.
        Dim LogMessage_al As String = ""
        ' Detail lines for the error section: connection errors of unreachable servers,
        ' Remote_Backup error texts and exception messages. They appear in the order they occurred
        ' across all four servers, and a line break is added only between entries.
        Dim LogMessage_di As String = ""
        ' Error section of the report. It stays empty unless a database failed or a connection
        ' flag is set. When filled, it starts with two line breaks so it stands apart from the
        ' db_backup_option text.
        Dim LogMessage_ok1 As String = ""
        ' These locals start as references to the configured arrays. ReDim and ReDim Preserve
        ' below assign new arrays to the locals, so the system databases are added for this run
        ' only. DB_CONN's lists do not grow from one run to the next.
        Dim DB_NAMES() As String = DB_CONN.DATABASES
        ' Example: DATABASES_1 holding {X} and BackupSysDB_1 set give DB_NAMES_1 {X, msdb, model,
        ' master} for this run, while DATABASES_1 still holds {X} afterwards.
        Dim DB_NAMES_1() As String = DB_CONN.DATABASES_1
        Dim DB_NAMES_2() As String = DB_CONN.DATABASES_2
        Dim DB_NAMES_3() As String = DB_CONN.DATABASES_3

        ' One connection variable serves all four servers. Each region assigns it from its own
        ' GETCONN function only when that slot has a list, and hands it to CLOSECONN after its
        ' loop.
        Dim ConnS50QL As SqlConnection
        ' A new command is created per server and bound to that server's connection. It is set
        ' back to Nothing after each loop.
        Dim Comm50nd As SqlCommand
        ' Starts as Nothing, so the first GETFTPS call receives Nothing. The returned client is
        ' then kept across databases and servers and passed back in on each later call.
        Dim ftp As ftpclient
        ' Work folders of the second, third and fourth slots. The summary table shows which server
        ' each one belongs to.
        Dim exdir As String
        Dim workdir1 As String
        Dim workdir2 As String
        ' Starts at the configured base folder and is extended below to <base>\<PNAME>\<first
        ' server>.
        Dim workdir As String = Z_ServerDirSource
        ' First holds the per-database folder when BackupOwnDir is set, then the full work file
        ' path. That same path is handed to BACKUP or Remote_Backup, compression, encryption,
        ' header writing and the upload.
        Dim fname As String
        ' Rebuilt from FTP_DIR for every database and extended by the database name when
        ' BackupOwnDir is set. A previous database's subfolder therefore never carries over into
        ' the next path.
        Dim ftp_basepath As String = ""
        ' Stays empty until just before the first server loop. Every Remote_Backup call of this
        ' run then receives the same value.
        Dim backupguid As String = ""
        ' True when the current slot's server is handled through Remote_Backup instead of a BACKUP
        ' statement on the connection. It is set again before each slot.
        Dim isremote As Boolean = False
        ' Local-mode targets under BACKUPPATH for the four slots. They are assigned only in the
        ' local branch of the path block below.
        Dim remotbackupname As String
        Dim bkbackupname As String
        Dim bkbackupname2 As String
        Dim bkbackupname3 As String
        ' Empty while the current server's remote backups succeed. The first error text stops that
        ' server's remaining databases.
        Dim remoterror As String = ""
        ' An exception that escapes the inner handlers ends the whole run in the Catch at the end,
        ' which logs and mails a fatal error and sets DUSR to 5. Examples are an exception from
        ' GETCONN or from CLOSECONN between the loops.
        Try
            ' NotifyIcon.Text throws when the text is longer than 63 characters, and the computer
            ' name makes the length vary. A failure here only loses the status text and must not
            ' stop the backup.
            Try
                ' Any mode other than "ftp" or "both", after trimming and lower-casing, is handled
                ' as local storage. "both" takes the same path as "ftp" throughout this routine.
                If DB_CONN.BACKUPMODE.ToLower.Trim = "ftp" Or DB_CONN.BACKUPMODE.ToLower.Trim = "both" Then
                    ' The NotifyIcon text is set before the status label. When the computer name
                    ' makes it too long, the exception also skips the label assignment on the next
                    ' line.
                    f.NotifyIcon1.Text = GetResstring("backup_entry_ftp", New String() {System.Windows.Forms.SystemInformation.ComputerName.Trim})
                    ToolStripStatusLabel1.Text = GetResstring("backup_entry_ftp", New String() {System.Windows.Forms.SystemInformation.ComputerName.Trim})
                Else
                    f.NotifyIcon1.Text = GetResstring("backup_entry", New String() {System.Windows.Forms.SystemInformation.ComputerName.Trim})
                    ToolStripStatusLabel1.Text = GetResstring("backup_entry", New String() {System.Windows.Forms.SystemInformation.ComputerName.Trim})
                End If


                ' The running icon stays until the display is reset at the end, on either the
                ' normal or the fatal path.
                f.NotifyIcon1.Icon = My.Resources.servicerunning
                ' Update repaints invalidated areas at once, so the new status shows before the
                ' long synchronous steps that follow.
                f.Update()

            Catch ex As Exception

            End Try

            ' Start notices are best effort. A failure in WriteProt or in sending the start mail
            ' is swallowed here, and the backups still run.
            Try
                ' RB_EE 0 writes no event log entries. RB_EE 1 logs the start here and always logs
                ' the result. RB_EE 2 skips the start entry and logs the result only when DUSR is
                ' above zero.
                Select Case DB_CONN.RB_EE
                    ' No start entry is written for 0.
                    Case 0

                    Case 1
                        ' The server list is wrapped in double quotes. The mode suffix is the only
                        ' argument passed to backup_start_backup: " via FTP" for ftp or both, and
                        ' an empty string otherwise.
                        WriteProt(PNAME, """" + GetAllServerName() + """" + GetResstring("backup_start_backup", New String() {IIf(DB_CONN.BACKUPMODE.ToLower.Trim = "ftp" Or DB_CONN.BACKUPMODE.ToLower.Trim = "both", " via FTP", "")}), EventLogEntryType.Information)
                    Case 2

                End Select
                ' RB_EM uses the opposite numbering from RB_EE. A value of 2 mails the start here
                ' and always mails the result. A value of 1 mails the result only when DUSR is
                ' above zero. Other values send nothing except on a fatal error.
                Select Case DB_CONN.RB_EM

                    Case 2
                        MailClient = New Mail.SmtpClient
                        ' Timeout is in milliseconds, so each Send may block for up to 60 seconds.
                        MailClient.Timeout = 60000
                        ' SSL comes straight from the configuration. The same client setup is
                        ' repeated for the result mail and the fatal mail.
                        MailClient.EnableSsl = DB_CONN.smtp_ssl
                        ' The host name is trimmed, so stray spaces in the stored setting do not
                        ' reach the SMTP client.
                        MailClient.Host = DB_CONN.smtp_server.Trim

                        ' Port is set only for a value other than 25; 25 leaves the client's
                        ' configured port in place.
                        If DB_CONN.smtp_port <> 25 Then
                            MailClient.Port = DB_CONN.smtp_port
                        End If
                        ' An empty user name sends without credentials. The password is read only
                        ' when a user is given.
                        If Not DB_CONN.smtp_user.Trim = "" Then
                            ' User name and password are trimmed, so leading or trailing spaces in
                            ' the stored password are not sent.
                            Dim SMTPUserInfo As New System.Net.NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                            MailClient.Credentials = SMTPUserInfo
                        End If
                        msg = New Mail.MailMessage
                        ' MailAddress throws on an empty or malformed sender, which ends the start
                        ' notice at this point. The backup itself still runs.
                        msg.From = New Mail.MailAddress(DB_CONN.smtp_absender.Trim)
                        ' Both recipients are optional. With neither set, Send fails and the
                        ' surrounding Catch drops the start notice without affecting the backup.
                        If Not DB_CONN.smtp_empfaenger1.Trim = "" Then
                            msg.To.Add(New Mail.MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                        End If

                        If Not DB_CONN.smtp_empfaenger2.Trim = "" Then
                            msg.To.Add(New Mail.MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                        End If
                        ' The subject is PNAME followed by the MailSubject text, filled with the
                        ' computer name. The result and fatal mails use the same subject.
                        msg.Subject = PNAME & GetResstring("MailSubject", New String() {System.Windows.Forms.SystemInformation.ComputerName.Trim})

                        ' The body is plain text in UTF-8, so non-ASCII database and server names
                        ' arrive intact.
                        msg.IsBodyHtml = False
                        msg.BodyEncoding = System.Text.Encoding.UTF8
                        ' Every mail body starts with the Mail_nodirectanswer text and a blank
                        ' line.
                        msg.Body = GetResstring("Mail_nodirectanswer") & vbCrLf & vbCrLf
                        ' The start mail carries only the server names and the mode, no results.
                        msg.Body = msg.Body & """" & GetAllServerName() & """" & GetResstring("backup_start_backup", New String() {IIf(DB_CONN.BACKUPMODE.ToLower.Trim = "ftp" Or DB_CONN.BACKUPMODE.ToLower.Trim = "both", " via FTP", "")})
                        ' Send runs synchronously on the calling thread. The backups start only
                        ' after Send returns or throws, which can take up to the 60-second
                        ' timeout.
                        MailClient.Send(msg)

                End Select
            Catch ex As Exception

            End Try
            ' Both branches build the same four work folders; only the local branch also sets the
            ' four targets under BACKUPPATH. Example: base D:\Work with ServerName SQL01 and
            ' ServerName_1 SQL02\B gives workdir D:\Work\<PNAME>\SQL01 and exdir
            ' D:\Work\<PNAME>\SQL02@B.
            If DB_CONN.BACKUPMODE.ToLower.Trim = "ftp" Or DB_CONN.BACKUPMODE.ToLower.Trim = "both" Then
                ' Work folders are <Z_ServerDirSource>\<PNAME>\<server>. A backslash in the server
                ' name is replaced by "@", so a named instance stays one folder level:
                ' "SQL01\INST" becomes "SQL01@INST".
                workdir = Path.Combine(workdir, PNAME)
                ' With an empty ServerName_1, Path.Combine returns its first argument unchanged.
                ' exdir is then the <base>\<PNAME> folder itself, and the same holds for the other
                ' slots.
                exdir = Path.Combine(workdir, DB_CONN.ServerName_1.Trim.Replace("\", "@"))
                workdir1 = Path.Combine(workdir, DB_CONN.ServerName_2.Trim.Replace("\", "@"))
                workdir2 = Path.Combine(workdir, DB_CONN.ServerName_3.Trim.Replace("\", "@"))
                ' workdir is narrowed to the first server only after exdir, workdir1 and workdir2
                ' have been built from the shared <base>\<PNAME> folder. Moving this assignment up
                ' would nest the other three servers' folders inside the first server's folder.
                workdir = Path.Combine(workdir, DB_CONN.ServerName.Trim.Replace("\", "@"))
            Else
                ' Same work folder layout as in the FTP branch, so SQL Server writes to the same
                ' place in both modes.
                workdir = Path.Combine(workdir, PNAME)
                exdir = Path.Combine(workdir, DB_CONN.ServerName_1.Trim.Replace("\", "@"))
                workdir1 = Path.Combine(workdir, DB_CONN.ServerName_2.Trim.Replace("\", "@"))
                workdir2 = Path.Combine(workdir, DB_CONN.ServerName_3.Trim.Replace("\", "@"))
                ' Must stay after the three lines above for the same reason as in the FTP branch:
                ' they combine with workdir while it still ends at PNAME.
                workdir = Path.Combine(workdir, DB_CONN.ServerName.Trim.Replace("\", "@"))
                ' These are the final targets for local mode, <BACKUPPATH>\<server>. They are
                ' assigned only in this branch and read only in the local branch of each loop,
                ' which tests the same mode.
                remotbackupname = Path.Combine(DB_CONN.BACKUPPATH, DB_CONN.ServerName.Trim.Replace("\", "@"))
                ' The targets for the second to fourth slots follow the same pattern. For example,
                ' BACKUPPATH E:\Bak with ServerName_1 SQL02\B gives E:\Bak\SQL02@B.
                bkbackupname = Path.Combine(DB_CONN.BACKUPPATH, DB_CONN.ServerName_1.Trim.Replace("\", "@"))
                bkbackupname2 = Path.Combine(DB_CONN.BACKUPPATH, DB_CONN.ServerName_2.Trim.Replace("\", "@"))
                bkbackupname3 = Path.Combine(DB_CONN.BACKUPPATH, DB_CONN.ServerName_3.Trim.Replace("\", "@"))
            End If

            ' Pre-task failures, including exceptions, do not stop the database backups.
            Try
                ' And evaluates both sides. That works here because VB's = compares Nothing as
                ' equal to "" instead of throwing. TaskVor's return adds to DUSR, and
                ' LogMessage_vor, passed in here, later heads every report. An exception is
                ' swallowed so the backups still run.
                If Not DB_CONN.TaskVor Is Nothing And Not DB_CONN.TaskVor = "" Then
                    ' Adding TaskVor's return lets a non-zero pre-task result raise the final
                    ' severity. The bands are in the mapping near the end.
                    DUSR = TaskVor(LogMessage_vor, f) + DUSR

                End If
            Catch

            End Try

            ' System databases are added only for a named, reachable server with BackupSysDB set.
            ' There is no check for names already in the list, so a user entry "master" is backed
            ' up twice.
            If Not DB_CONN.ServerName.Trim = "" AndAlso DB_CONN.NoConnection = False Then
                If DB_CONN.BackupSysDB Then
                    ' With no user databases, a three-slot array is created; otherwise the list
                    ' grows by three. Example: {A, B} has upper bound 1, grows to upper bound 4,
                    ' and ends as {A, B, msdb, model, master}, which is also the backup order.
                    If DB_NAMES Is Nothing Then
                        ' Upper bound 2 gives exactly the three slots that the next three lines
                        ' fill.
                        ReDim DB_NAMES(2)
                    Else
                        ' An empty array with upper bound -1 grows to upper bound 2 here, the same
                        ' result as the Nothing case.
                        ReDim Preserve DB_NAMES(DB_NAMES.GetUpperBound(0) + 3)
                    End If
                    ' Filled from the end, so the three assignments land exactly in the slots that
                    ' ReDim Preserve added and no user entry is overwritten.
                    DB_NAMES(DB_NAMES.GetUpperBound(0)) = "master"
                    DB_NAMES(DB_NAMES.GetUpperBound(0) - 1) = "model"
                    DB_NAMES(DB_NAMES.GetUpperBound(0) - 2) = "msdb"
                End If


            End If
            ' Same system-database rule for the second slot, ServerName_1 with DATABASES_1.
            If Not DB_CONN.ServerName_1.Trim = "" AndAlso DB_CONN.NoConnection_1 = False Then
                If DB_CONN.BackupSysDB_1 Then
                    ' As for the first slot, a missing list becomes the three system databases
                    ' alone.
                    If DB_NAMES_1 Is Nothing Then
                        ReDim DB_NAMES_1(2)

                    Else
                        ' Growing by three keeps the user entries of DATABASES_1 at their indexes
                        ' ahead of the system databases.
                        ReDim Preserve DB_NAMES_1(DB_NAMES_1.GetUpperBound(0) + 3)

                    End If
                    ' Same fill from the end as for the first slot, giving the order msdb, model,
                    ' master after the user databases.
                    DB_NAMES_1(DB_NAMES_1.GetUpperBound(0)) = "master"
                    DB_NAMES_1(DB_NAMES_1.GetUpperBound(0) - 1) = "model"
                    DB_NAMES_1(DB_NAMES_1.GetUpperBound(0) - 2) = "msdb"
                End If


            End If
            ' Same system-database rule for the third slot, ServerName_2 with DATABASES_2.
            If Not DB_CONN.ServerName_2.Trim = "" AndAlso DB_CONN.NoConnection_2 = False Then
                If DB_CONN.BackupSysDB_2 Then
                    ' A missing DATABASES_2 list becomes exactly the three system databases.
                    If DB_NAMES_2 Is Nothing Then
                        ReDim DB_NAMES_2(2)

                    Else
                        ReDim Preserve DB_NAMES_2(DB_NAMES_2.GetUpperBound(0) + 3)

                    End If
                    DB_NAMES_2(DB_NAMES_2.GetUpperBound(0)) = "master"
                    DB_NAMES_2(DB_NAMES_2.GetUpperBound(0) - 1) = "model"
                    DB_NAMES_2(DB_NAMES_2.GetUpperBound(0) - 2) = "msdb"
                End If


            End If
            ' Same system-database rule for the fourth slot, ServerName_3 with DATABASES_3.
            If Not DB_CONN.ServerName_3.Trim = "" AndAlso DB_CONN.NoConnection_3 = False Then
                If DB_CONN.BackupSysDB_3 Then
                    ' A missing DATABASES_3 list becomes exactly the three system databases.
                    If DB_NAMES_3 Is Nothing Then
                        ReDim DB_NAMES_3(2)

                    Else
                        ReDim Preserve DB_NAMES_3(DB_NAMES_3.GetUpperBound(0) + 3)

                    End If
                    DB_NAMES_3(DB_NAMES_3.GetUpperBound(0)) = "master"
                    DB_NAMES_3(DB_NAMES_3.GetUpperBound(0) - 1) = "model"
                    DB_NAMES_3(DB_NAMES_3.GetUpperBound(0) - 2) = "msdb"
                End If


            End If
            ' GetUpperBound + 1 is the element count. The total covers all four slots, including
            ' the added system databases, and becomes the overall bar's maximum. Example: 2 user
            ' databases plus 3 system databases on the first server and 4 on the second give 9.
            If Not DB_NAMES Is Nothing Then backupcounter = backupcounter + DB_NAMES.GetUpperBound(0) + 1
            If Not DB_NAMES_1 Is Nothing Then backupcounter = backupcounter + DB_NAMES_1.GetUpperBound(0) + 1
            If Not DB_NAMES_2 Is Nothing Then backupcounter = backupcounter + DB_NAMES_2.GetUpperBound(0) + 1
            If Not DB_NAMES_3 Is Nothing Then backupcounter = backupcounter + DB_NAMES_3.GetUpperBound(0) + 1

            ' With nothing to back up, the overall bar and its label stay hidden and the loops
            ' below do not run.
            If backupcounter > 0 Then

                ' Step 1 makes each PerformStep after a database advance the bar by one, whether
                ' that database succeeded or failed.
                ToolStripProgressBar1.Minimum = 0
                ToolStripProgressBar1.Maximum = backupcounter
                ToolStripProgressBar1.Step = 1
                ' Value starts at 0, which the status text below shows as 0 of the total.
                ToolStripProgressBar1.Value = 0
                ToolStripProgressBar1.Visible = True
                ' Lang 0 selects the German text; any other value selects the English text.
                f.ToolStripStatusLabel3.Text = IIf(Lang = 0, "Gesamtfortschritt: Datenbank ", "Completed: database backup ") & ToolStripProgressBar1.Value.ToString.Trim & IIf(Lang = 0, " von ", " of ") & backupcounter.ToString.Trim & IIf(Lang = 0, " wurde gesichert", " is done")

                ' The overall label and the second strip are shown only when there is at least one
                ' database. They are hidden again when the display is reset at the end.
                f.ToolStripStatusLabel3.Visible = True
                f.StatusStrip2.Visible = True
                f.Update()
            End If

            ' One marker per run, passed to every Remote_Backup call on all four servers. The
            ' default GUID text is 36 characters. The first 34 are kept and braces are added, so
            ' the value is always 36 characters long.
            backupguid = "{" & System.Guid.NewGuid.ToString.Substring(0, 34) & "}"
            ' An unreachable named server is only reported here. Its list gets no system databases
            ' from the step above.
            If Not DB_CONN.ServerName.Trim = "" AndAlso DB_CONN.NoConnection Then
                ' The untrimmed ServerName is passed to backup_con_err, while folder names use the
                ' trimmed value. IIf puts a line break in front only when LogMessage_di already
                ' holds text.
                LogMessage_di = LogMessage_di & IIf(LogMessage_di = "", "", vbCrLf) & GetResstring("backup_con_err", New String() {DB_CONN.ServerName})
            End If
            ' IsRemoteServerF takes the 0-based slot, while Remote_Backup takes 1-based slot
            ' numbers: 1 here, and 2, 3 and 4 in the regions below. Keep both numbers in step when
            ' copying a region.
            isremote = IsRemoteServerF(0)
            ' Reset for each server, so a remote failure on one server stops only that server's
            ' remaining databases.
            remoterror = ""
            ' Entering this block depends only on the list existing. NoConnection blocks just the
            ' system databases and adds the message above, so a user list for an unreachable
            ' server still enters this block and calls GETCONN.
            If Not DB_NAMES Is Nothing Then

                ' One connection and one command per server, reused for every database;
                ' CommandText is replaced on each pass.
                ConnS50QL = GETCONN()
                ' CommandText starts empty and is replaced before each ExecuteNonQuery. The
                ' command is used only on the BACKUP statement path, since Remote_Backup receives
                ' the connection itself.
                Comm50nd = New SqlCommand
                Comm50nd.CommandText = ""
                Comm50nd.CommandType = CommandType.Text
                Comm50nd.Connection = ConnS50QL

                ' GetUpperBound(0) is the last index, so a list of 5 names runs counter from 0 to
                ' 4.
                For counter = 0 To DB_NAMES.GetUpperBound(0)
                    ' All steps for one database sit inside this Try, from folder creation through
                    ' upload or move. A failure in any of them marks only that database as failed.
                    Try
                        ' This check runs at the top of each pass. After Remote_Backup returns an
                        ' error, the failed database has already been logged and the rest of this
                        ' server's list is skipped. An exception, by contrast, goes to the Catch
                        ' below and the loop carries on with the next database.
                        If remoterror <> "" Then Exit For
                        ' The database name is trimmed for display, folder and file names, and the
                        ' BACKUP statement. A configured " Sales " is therefore handled as Sales
                        ' throughout.
                        ToolStripStatusLabel1.Text = GetResstring("db_backup_running", New String() {DB_NAMES(counter).Trim})
                        f.Update()
                        ' The mode is read again for each database. The test matches the one in
                        ' the path block, so the branch taken here always has the folders that
                        ' block built.
                        If DB_CONN.BACKUPMODE.ToLower.Trim = "ftp" Or DB_CONN.BACKUPMODE.ToLower.Trim = "both" Then
                            ' With BackupOwnDir the work file goes into <server folder>\<db>.
                            ' Without it the file lies directly in the server folder.
                            If DB_CONN.BackupOwnDir Then
                                ' fname briefly holds the folder path, so the folder can be
                                ' created before the file name is appended below.
                                fname = System.IO.Path.Combine(workdir, DB_NAMES(counter).Trim)
                                ' CreateDirectory also creates missing parents, so the PNAME and
                                ' server levels need no separate step.
                                If Not Directory.Exists(fname) Then

                                    Directory.CreateDirectory(fname)

                                End If

                                ' The name pattern is <db>__FULL__MANUELL__yyyy-MM-dd
                                ' HH-mm-ss__.gsb. Hyphens replace the colons in the time, since
                                ' Windows file names cannot hold colons. The name has one-second
                                ' resolution, and WITH FORMAT overwrites an existing file of the
                                ' same name.
                                fname = System.IO.Path.Combine(fname, DB_NAMES(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                            Else
                                ' Flat layout: the server's work folder is created on first use
                                ' and holds the files of all its databases side by side.
                                If Not Directory.Exists(workdir) Then
                                    Directory.CreateDirectory(workdir)

                                End If
                                fname = System.IO.Path.Combine(workdir, DB_NAMES(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                            End If
                            ' When isremote is False, the BACKUP statement runs on this
                            ' connection. Otherwise Remote_Backup does the work and reports errors
                            ' as text instead of throwing.
                            If isremote = False Then
                                ' The database name is bracket-quoted with ] doubled, and the path
                                ' is a Unicode literal with ' doubled. Database a]b becomes
                                ' [a]]b], and a path containing x'y becomes N'...x''y...'. SQL
                                ' Server itself opens this path, so it must be valid on the
                                ' server's machine and writable by its service account.
                                Comm50nd.CommandText = "BACKUP DATABASE [" & DB_NAMES(counter).Trim.Replace("]", "]]") & "] TO DISK = N'" & fname.Replace("'", "''") & "' WITH FORMAT"
                                ' CommandTimeout is in seconds, and each slot has its own value. A
                                ' value of 0 means no limit.
                                Comm50nd.CommandTimeout = DB_CONN.TimeOut
                                ' ExecuteNonQuery blocks until SQL Server finishes writing the
                                ' file or the command times out. A timeout or any SQL error goes
                                ' to this database's Catch, and the upload is skipped.
                                Comm50nd.ExecuteNonQuery()

                            Else
                                ' Remote_Backup returns an empty string on success and error text
                                ' otherwise. The text goes to the detail log and the database to
                                ' the failure list.
                                remoterror = Remote_Backup(fname, DB_NAMES(counter).Trim, ConnS50QL, 1, backupguid, True, True)
                                If remoterror <> "" Then
                                    LogMessage_di = LogMessage_di & IIf(LogMessage_di = "", "", vbCrLf) & remoterror
                                    LogMessage_al = IIf(LogMessage_al = "", DB_NAMES(counter).Trim, LogMessage_al & vbCrLf & DB_NAMES(counter).Trim)
                                End If
                            End If
                            ' On the BACKUP statement path remoterror is still empty here, since
                            ' only Remote_Backup sets it. A failed statement has already left
                            ' through the Catch.
                            If remoterror = "" Then
                                ' The remote folder is FTP_DIR, then a slash unless FTP_DIR
                                ' already ends with one, then the server folder. For example,
                                ' "/backup" with server "SQL01\INST" gives "/backup/SQL01@INST".
                                ' IIf returns Object, so the .Trim here relies on late binding,
                                ' which needs Option Strict Off.
                                ftp_basepath = DB_CONN.FTP_DIR & IIf(DB_CONN.FTP_DIR.Trim.EndsWith("/"), "", "/").Trim & DB_CONN.ServerName.Trim.Replace("\", "@")
                                ' FTP_MODE 2 uploads by SFTP through SFTP_Class. Any other value
                                ' uses the FTP client from GETFTPS.
                                If DB_CONN.FTP_MODE = 2 Then

                                    ' A new SFTP session is opened for each database and closed
                                    ' after its upload.
                                    sshCp = New SFTP_Class(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER, DB_CONN.FTP_PW)

                                    ' Connect is called only when the new session reports that it
                                    ' is not yet connected.
                                    If sshCp.Connected = False Then
                                        sshCp.Connect()
                                    End If
                                    ' Only this one path is tested and created; the folders above
                                    ' it, including FTP_DIR, are not checked here.
                                    If sshCp.DirExist(ftp_basepath) = False Then
                                        sshCp.Mkdir(ftp_basepath)
                                    End If
                                    ' With BackupOwnDir the upload goes one level deeper, into
                                    ' <FTP_DIR>/<server>/<db>, matching the local work layout.
                                    If DB_CONN.BackupOwnDir Then
                                        ftp_basepath = ftp_basepath & IIf(ftp_basepath.Trim.EndsWith("/"), "", "/").Trim & DB_NAMES(counter).Trim
                                        If sshCp.DirExist(ftp_basepath) = False Then
                                            sshCp.Mkdir(ftp_basepath)
                                        End If
                                    End If
                                    ' The order is fixed: compress, then encrypt, then add the
                                    ' header. Later steps read fname again, so ZipDBFile and
                                    ' EncryptFile with an empty target must leave their output at
                                    ' that same path.
                                    If DB_CONN.ZIP = True Then
                                        ' Compression runs on the file SQL Server or Remote_Backup
                                        ' left at fname. The size read for the encryption bar
                                        ' below is therefore the compressed size.
                                        AES.ZipDBFile(fname)
                                    End If
                                    If DB_CONN.AES = True Then
                                        ' The status switches to the encryption text before the
                                        ' file bar is prepared. The label then names the step in
                                        ' progress while EncryptFile runs.
                                        ToolStripStatusLabel1.Text = GetResstring("db_backup_AES_encrypt", New String() {DB_NAMES(counter).Trim})
                                        Try
                                            ' ToolStripProgressBar2.Maximum is an Integer. Any
                                            ' failure while preparing the bar, such as a size
                                            ' beyond that range, is ignored so encryption still
                                            ' runs.
                                            ToolStripProgressBar2.Minimum = 0
                                            ' The size is read after compression, so the bar
                                            ' reflects the file actually being encrypted.
                                            ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                            ToolStripProgressBar2.Step = 1
                                            ToolStripProgressBar2.Value = 0
                                            ToolStripProgressBar2.Visible = True
                                            ' The label starts at 0 bytes of the size text from
                                            ' GetFileSizeStr. Lang picks the German or English
                                            ' joining words, as in the overall label.
                                            ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                            ToolStripStatusLabel2.Visible = True
                                            f.Update()
                                        Catch
                                        End Try

                                        AES.EncryptFile(fname, "", f)
                                    End If

                                    ' A fresh header for every file, so no field from the previous
                                    ' database carries over. ISAES and ISZIPPED copy the same
                                    ' settings that drove the steps above, which keeps the header
                                    ' in step with the file. FULL matches the __FULL__ in the
                                    ' name.
                                    FileHeader = New M_FileHeader.GSBFILEHEADER
                                    ' Every header written by this manual backup carries -1 here,
                                    ' in all four slots and both modes.
                                    FileHeader.AUTOMODE_ID = -1
                                    FileHeader.FULL = True
                                    ' CREATEDATE is taken after the backup and any compression and
                                    ' encryption, so it can be later than the time in the file
                                    ' name.
                                    FileHeader.CREATEDATE = Now
                                    FileHeader.DBNAME = DB_NAMES(counter).Trim
                                    FileHeader.ISAES = DB_CONN.AES
                                    FileHeader.ISZIPPED = DB_CONN.ZIP
                                    ' SERVER is the connection's DataSource, the server name from
                                    ' its connection string. ServerVersion can only be read while
                                    ' the connection is open.
                                    FileHeader.SERVER = ConnS50QL.DataSource.Trim
                                    FileHeader.Serverversion = ConnS50QL.ServerVersion

                                    ' The header is written after compression and encryption, so
                                    ' neither step ever processes it.
                                    WriteFileWithHeader(fname, FileHeader)

                                    ' The status moves to the upload text only after the header
                                    ' has been written, so the label follows the step in progress.
                                    ToolStripStatusLabel1.Text = GetResstring("db_backup_FTP_Upload", New String() {DB_NAMES(counter).Trim})

                                    f.Update()
                                    Try
                                        ToolStripProgressBar2.Minimum = 0
                                        ' Read again after encryption and the header, so the bar
                                        ' reflects the file actually sent.
                                        ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                        ToolStripProgressBar2.Step = 1
                                        ToolStripProgressBar2.Value = 0
                                        ToolStripProgressBar2.Visible = True
                                        ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                        ToolStripStatusLabel2.Visible = True
                                        f.Update()

                                    Catch
                                    End Try
                                    ' The remote file name is built again from the database name
                                    ' and a fresh Now, not taken from fname. Its time can
                                    ' therefore be later than the one in the work file's name, for
                                    ' example after a long encryption.
                                    sshCp.Put(fname, ftp_basepath & IIf(ftp_basepath.Trim.EndsWith("/"), "", "/").Trim & DB_NAMES(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    ' The local work file is removed only after Put returns. If
                                    ' Put throws, the file stays in the work folder and the error
                                    ' is caught for this database.
                                    If File.Exists(fname) = True Then File.Delete(fname)
                                    ' sshCp is not declared in Backup, so the session would
                                    ' outlive this pass. It is closed and cleared here only while
                                    ' it is still connected, so a later Catch does not touch this
                                    ' session.
                                    If Not sshCp Is Nothing Then
                                        If sshCp.Connected Then
                                            sshCp.Close()
                                            If Not sshCp Is Nothing Then
                                                sshCp = Nothing
                                            End If
                                        End If
                                    End If
                                    Try
                                        ' Setting Value to Maximum marks the upload as finished on
                                        ' the file bar. A failure is ignored, as in the bar setup
                                        ' above.
                                        ToolStripProgressBar2.Value = ToolStripProgressBar2.Maximum

                                        f.Update()
                                    Catch
                                    End Try
                                Else
                                    ' GETFTPS is passed the current client, and its result
                                    ' replaces that client before each FTP call.
                                    ftp = GETFTPS(ftp)
                                    ' Each call on the FTP client is preceded by GETFTPS, which is
                                    ' handed the current client. FtpFileExists is asked about the
                                    ' folder path, and the folder is created when the call returns
                                    ' False.
                                    If Not ftp.FtpFileExists(ftp_basepath) Then
                                        ftp = GETFTPS(ftp)
                                        ftp.FtpCreateDirectory(ftp_basepath)
                                    End If
                                    If DB_CONN.BackupOwnDir Then
                                        ' Same per-database subfolder rule as on the SFTP path, so
                                        ' both protocols produce the same remote layout.
                                        ftp_basepath = ftp_basepath & IIf(ftp_basepath.Trim.EndsWith("/"), "", "/").Trim & DB_NAMES(counter).Trim
                                        ftp = GETFTPS(ftp)
                                        If Not ftp.FtpFileExists(ftp_basepath) Then
                                            ftp = GETFTPS(ftp)
                                            ftp.FtpCreateDirectory(ftp_basepath)
                                        End If
                                    End If
                                    ' The client obtained here, before compression and encryption,
                                    ' is the one whose upload call later sends the file.
                                    ftp = GETFTPS(ftp)
                                    If DB_CONN.ZIP = True Then
                                        AES.ZipDBFile(fname)
                                    End If
                                    If DB_CONN.AES = True Then
                                        ToolStripStatusLabel1.Text = GetResstring("db_backup_AES_encrypt", New String() {DB_NAMES(counter).Trim})

                                        Try
                                            ToolStripProgressBar2.Minimum = 0
                                            ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                            ToolStripProgressBar2.Step = 1
                                            ToolStripProgressBar2.Value = 0
                                            ToolStripProgressBar2.Visible = True
                                            ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                            ToolStripStatusLabel2.Visible = True
                                            f.Update()
                                        Catch
                                        End Try

                                        AES.EncryptFile(fname, "", f)
                                    End If

                                    FileHeader = New M_FileHeader.GSBFILEHEADER
                                    FileHeader.AUTOMODE_ID = -1
                                    FileHeader.FULL = True
                                    FileHeader.CREATEDATE = Now
                                    FileHeader.DBNAME = DB_NAMES(counter).Trim
                                    FileHeader.ISAES = DB_CONN.AES
                                    FileHeader.ISZIPPED = DB_CONN.ZIP
                                    FileHeader.SERVER = ConnS50QL.DataSource.Trim
                                    FileHeader.Serverversion = ConnS50QL.ServerVersion

                                    WriteFileWithHeader(fname, FileHeader)

                                    ToolStripStatusLabel1.Text = GetResstring("db_backup_FTP_Upload", New String() {DB_NAMES(counter).Trim})

                                    f.Update()
                                    ' Whatever upload returns is collected here. At the end, any
                                    ' non-empty LogMessage_ft adds one to DUSR and is listed in
                                    ' the report.
                                    LogMessage_ft = LogMessage_ft & IIf(LogMessage_ft = "", "", vbCrLf) & ftp.upload(fname, ftp_basepath & IIf(ftp_basepath.Trim.EndsWith("/"), "", "/").Trim & DB_NAMES(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    ' Removed only after upload returns. In FTP mode no copy is
                                    ' kept in the work folder.
                                    If File.Exists(fname) = True Then File.Delete(fname)
                                End If
                                ' Added once upload returns, whatever text it gave back; that text
                                ' is reported separately through LogMessage_ft. On the SFTP path
                                ' an exception from Put skips this line, and the database is
                                ' listed as failed instead. Example: after A and B succeed, the
                                ' list reads A, line break, B.
                                LogMessage_ok = IIf(LogMessage_ok = "", DB_NAMES(counter).Trim, LogMessage_ok & vbCrLf & DB_NAMES(counter).Trim)

                            End If


                        Else

                            ' In local mode SQL Server writes into the work folder first. The file
                            ' is then compressed there and either encrypted into the target under
                            ' BACKUPPATH or moved there.
                            If Not Directory.Exists(remotbackupname) Then
                                ' CreateDirectory also creates any missing parent folders under
                                ' BACKUPPATH.
                                Directory.CreateDirectory(remotbackupname)

                            End If
                            ' The work layout matches FTP mode, so SQL Server writes into
                            ' <base>\<PNAME>\<server> even when the kept copy goes under
                            ' BACKUPPATH.
                            If DB_CONN.BackupOwnDir Then
                                fname = System.IO.Path.Combine(workdir, DB_NAMES(counter).Trim)
                                If Not Directory.Exists(fname) Then

                                    Directory.CreateDirectory(fname)

                                End If

                                fname = System.IO.Path.Combine(fname, DB_NAMES(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                            Else
                                If Not Directory.Exists(workdir) Then
                                    Directory.CreateDirectory(workdir)

                                End If
                                fname = System.IO.Path.Combine(workdir, DB_NAMES(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                            End If
                            ' Same quoting and per-slot TimeOut as on the FTP path.
                            If Not isremote Then
                                Comm50nd.CommandText = "BACKUP DATABASE [" & DB_NAMES(counter).Trim.Replace("]", "]]") & "] TO DISK = N'" & fname.Replace("'", "''") & "' WITH FORMAT"
                                Comm50nd.CommandTimeout = DB_CONN.TimeOut
                                Comm50nd.ExecuteNonQuery()

                            Else
                                ' On an error the work file is neither moved nor encrypted into
                                ' BACKUPPATH. The rest of this server's list is skipped at the top
                                ' of the next pass.
                                remoterror = Remote_Backup(fname, DB_NAMES(counter).Trim, ConnS50QL, 1, backupguid, True, True)
                                If remoterror <> "" Then
                                    LogMessage_di = LogMessage_di & IIf(LogMessage_di = "", "", vbCrLf) & remoterror
                                    LogMessage_al = IIf(LogMessage_al = "", DB_NAMES(counter).Trim, LogMessage_al & vbCrLf & DB_NAMES(counter).Trim)
                                End If

                            End If

                            ' Moving or encrypting into BACKUPPATH runs only when Remote_Backup
                            ' reported no error. On the BACKUP statement path remoterror is always
                            ' empty here.
                            If remoterror = "" Then
                                If DB_CONN.BackupOwnDir Then
                                    ' With BackupOwnDir the target gets a per-database subfolder,
                                    ' matching the layout of the work folder.
                                    If Not Directory.Exists(System.IO.Path.Combine(remotbackupname, DB_NAMES(counter).Trim)) Then
                                        ' Creates <BACKUPPATH>\<server>\<db> on first use. Later
                                        ' runs find the folder and reuse it.
                                        Directory.CreateDirectory(System.IO.Path.Combine(remotbackupname, DB_NAMES(counter).Trim))
                                    End If
                                    ' Compression happens in the work folder before the file is
                                    ' moved or encrypted into the target, so the target receives
                                    ' the file after compression.
                                    If DB_CONN.ZIP = True Then
                                        AES.ZipDBFile(fname)
                                    End If
                                    ' The status returns to the running text after compression. It
                                    ' switches to the encryption text below when AES is on.
                                    ToolStripStatusLabel1.Text = GetResstring("db_backup_running", New String() {DB_NAMES(counter).Trim})

                                    f.Update()
                                    If DB_CONN.AES = True Then
                                        ToolStripStatusLabel1.Text = GetResstring("db_backup_AES_encrypt", New String() {DB_NAMES(counter).Trim})
                                        Try
                                            ToolStripProgressBar2.Minimum = 0
                                            ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                            ToolStripProgressBar2.Step = 1
                                            ToolStripProgressBar2.Value = 0
                                            ToolStripProgressBar2.Visible = True
                                            ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                            ToolStripStatusLabel2.Visible = True
                                            f.Update()
                                        Catch
                                        End Try

                                        ' With encryption, EncryptFile writes the target file;
                                        ' without it, the work file is moved. Either way the
                                        ' header is then written on the target path, not on fname.
                                        AES.EncryptFile(fname, System.IO.Path.Combine(System.IO.Path.Combine(remotbackupname, DB_NAMES(counter).Trim), System.IO.Path.GetFileName(fname)), f)


                                    Else
                                        ' File.Move throws if the target already exists, for
                                        ' example after a second manual run within the same
                                        ' second. The Catch below then lists this database as
                                        ' failed.
                                        File.Move(fname, System.IO.Path.Combine(System.IO.Path.Combine(remotbackupname, DB_NAMES(counter).Trim), System.IO.Path.GetFileName(fname)))

                                    End If

                                    FileHeader = New M_FileHeader.GSBFILEHEADER
                                    FileHeader.AUTOMODE_ID = -1
                                    FileHeader.FULL = True
                                    FileHeader.CREATEDATE = Now
                                    FileHeader.DBNAME = DB_NAMES(counter).Trim
                                    FileHeader.ISAES = DB_CONN.AES
                                    FileHeader.ISZIPPED = DB_CONN.ZIP
                                    FileHeader.SERVER = ConnS50QL.DataSource.Trim
                                    FileHeader.Serverversion = ConnS50QL.ServerVersion

                                    ' The header goes onto the file under BACKUPPATH, the copy
                                    ' that is kept, and not onto the work file.
                                    WriteFileWithHeader(System.IO.Path.Combine(System.IO.Path.Combine(remotbackupname, DB_NAMES(counter).Trim), System.IO.Path.GetFileName(fname)), FileHeader)

                                Else
                                    If DB_CONN.ZIP = True Then
                                        AES.ZipDBFile(fname)
                                    End If

                                    ToolStripStatusLabel1.Text = GetResstring("db_backup_running", New String() {DB_NAMES(counter).Trim})

                                    f.Update()
                                    If DB_CONN.AES = True Then
                                        ToolStripStatusLabel1.Text = GetResstring("db_backup_AES_encrypt", New String() {DB_NAMES(counter).Trim})
                                        Try
                                            ToolStripProgressBar2.Minimum = 0
                                            ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                            ToolStripProgressBar2.Step = 1
                                            ToolStripProgressBar2.Value = 0
                                            ToolStripProgressBar2.Visible = True
                                            ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                            ToolStripStatusLabel2.Visible = True
                                            f.Update()
                                        Catch
                                        End Try

                                        ' The encrypted file is written under the work file's own
                                        ' name, directly inside remotbackupname.
                                        AES.EncryptFile(fname, System.IO.Path.Combine(remotbackupname, System.IO.Path.GetFileName(fname)), f)

                                    Else
                                        ' Same collision rule as the per-database move: an
                                        ' existing target file makes File.Move throw, and the
                                        ' database is listed as failed.
                                        File.Move(fname, System.IO.Path.Combine(remotbackupname, System.IO.Path.GetFileName(fname)))
                                    End If

                                    FileHeader = New M_FileHeader.GSBFILEHEADER
                                    FileHeader.AUTOMODE_ID = -1
                                    FileHeader.FULL = True
                                    FileHeader.CREATEDATE = Now
                                    FileHeader.DBNAME = DB_NAMES(counter).Trim
                                    FileHeader.ISAES = DB_CONN.AES
                                    FileHeader.ISZIPPED = DB_CONN.ZIP
                                    FileHeader.SERVER = ConnS50QL.DataSource.Trim
                                    FileHeader.Serverversion = ConnS50QL.ServerVersion

                                    ' The header is written on the flat target, the same path the
                                    ' encryption or the move wrote.
                                    WriteFileWithHeader(System.IO.Path.Combine(remotbackupname, System.IO.Path.GetFileName(fname)), FileHeader)

                                End If
                                ' In local mode a database is listed as done only after its file
                                ' has reached the target.
                                LogMessage_ok = IIf(LogMessage_ok = "", DB_NAMES(counter).Trim, LogMessage_ok & vbCrLf & DB_NAMES(counter).Trim)
                            End If


                        End If


                    Catch ex As Exception

                        ' Any exception fails only this database, and the loop continues with the
                        ' next one.
                        LogMessage_al = IIf(LogMessage_al = "", DB_NAMES(counter).Trim, LogMessage_al & vbCrLf & DB_NAMES(counter).Trim)
                        ' The exception text is trimmed and appended to the detail lines. The
                        ' database name went to the failure list on the line above.
                        LogMessage_di = LogMessage_di & IIf(LogMessage_di = "", "", vbCrLf) & ex.Message.Trim
                        Try
                            ' AndAlso keeps Connected from being read when sshCp is Nothing.
                            ' Closing here ends a session left open by a failed SFTP step, so the
                            ' next database starts with a new one.
                            If Not sshCp Is Nothing AndAlso sshCp.Connected Then
                                sshCp.Close()
                                sshCp = Nothing
                            End If
                        Catch
                        End Try


                    End Try
                    ' Stepped once per attempted database, whether or not it succeeded.
                    ToolStripProgressBar1.PerformStep()
                    ' The overall label is rebuilt after every database. With 9 databases in
                    ' total, the third pass shows 3 of 9.
                    f.ToolStripStatusLabel3.Text = IIf(Lang = 0, "Gesamtfortschritt: Datenbank ", "Completed: database backup ") & ToolStripProgressBar1.Value.ToString.Trim & IIf(Lang = 0, " von ", " of ") & backupcounter.ToString.Trim & IIf(Lang = 0, " wurde gesichert", " is done")
                    f.Update()
                Next

            End If
            ' Cleared so that a later slot without a list, and the fatal Catch, see Nothing
            ' instead of this server's command.
            If Not Comm50nd Is Nothing Then
                Comm50nd = Nothing
            End If
            ' Runs even when this server had no list, so CLOSECONN can be handed Nothing or the
            ' connection of an earlier server.
            CLOSECONN(ConnS50QL)
#Region "Server1"
            ' Second slot: ServerName_1 with DATABASES_1, exdir, bkbackupname, TimeOut_1 and
            ' Remote_Backup slot 2.
            If Not DB_CONN.ServerName_1.Trim = "" AndAlso DB_CONN.NoConnection_1 Then
                ' Same connection error message as for the first slot, here with the untrimmed
                ' ServerName_1.
                LogMessage_di = LogMessage_di & IIf(LogMessage_di = "", "", vbCrLf) & GetResstring("backup_con_err", New String() {DB_CONN.ServerName_1})
            End If

            ' 0-based slot here; Remote_Backup below gets 2 for the same server.
            isremote = IsRemoteServerF(1)
            ' Reset so that a remote error on the first server does not stop this server's list.
            remoterror = ""
            If Not DB_NAMES_1 Is Nothing Then

                ' From here the variable holds ServerName_1's connection. The first server's
                ' connection was handed to CLOSECONN just above.
                ConnS50QL = GETCONN_1()
                Comm50nd = New SqlCommand
                Comm50nd.CommandText = ""
                Comm50nd.CommandType = CommandType.Text
                Comm50nd.Connection = ConnS50QL
                ' Same per-database steps as in the first server's loop, with exdir, bkbackupname
                ' and TimeOut_1 in place of workdir, remotbackupname and TimeOut.
                For counter = 0 To DB_NAMES_1.GetUpperBound(0)
                    Try
                        ' A remote failure stops the rest of this server's list only; exceptions
                        ' move on to the next database.
                        If remoterror <> "" Then Exit For
                        ToolStripStatusLabel1.Text = GetResstring("db_backup_running", New String() {DB_NAMES_1(counter).Trim})
                        f.Update()
                        If DB_CONN.BACKUPMODE.ToLower.Trim = "ftp" Or DB_CONN.BACKUPMODE.ToLower.Trim = "both" Then
                            If DB_CONN.BackupOwnDir Then

                                ' exdir is the work folder of ServerName_1.
                                fname = System.IO.Path.Combine(exdir, DB_NAMES_1(counter).Trim)
                                If Not Directory.Exists(fname) Then

                                    Directory.CreateDirectory(fname)

                                End If

                                fname = System.IO.Path.Combine(fname, DB_NAMES_1(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                            Else

                                If Not Directory.Exists(exdir) Then

                                    Directory.CreateDirectory(exdir)

                                End If

                                fname = System.IO.Path.Combine(exdir, DB_NAMES_1(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                            End If
                            If isremote = False Then
                                ' Same quoting rules as for the first server: ] doubled in the
                                ' name, ' doubled in the path.
                                Comm50nd.CommandText = "BACKUP DATABASE [" & DB_NAMES_1(counter).Trim.Replace("]", "]]") & "] TO DISK = N'" & fname.Replace("'", "''") & "' WITH FORMAT"
                                ' TimeOut_1 applies to this slot only; the first slot's TimeOut is
                                ' not used here.
                                Comm50nd.CommandTimeout = DB_CONN.TimeOut_1
                                Comm50nd.ExecuteNonQuery()

                            Else
                                ' Slot 2 is ServerName_1.
                                remoterror = Remote_Backup(fname, DB_NAMES_1(counter).Trim, ConnS50QL, 2, backupguid, True, True)
                                If remoterror <> "" Then
                                    LogMessage_di = LogMessage_di & IIf(LogMessage_di = "", "", vbCrLf) & remoterror
                                    LogMessage_al = IIf(LogMessage_al = "", DB_NAMES_1(counter).Trim, LogMessage_al & vbCrLf & DB_NAMES_1(counter).Trim)
                                End If
                            End If
                            If remoterror = "" Then
                                ' Unlike the first server's loop, this region shows the upload
                                ' text before the remote folders are prepared, and again after the
                                ' header is written.
                                ToolStripStatusLabel1.Text = GetResstring("db_backup_FTP_Upload", New String() {DB_NAMES_1(counter).Trim})
                                f.Update()
                                ' The remote folder is named after ServerName_1, using the same
                                ' "@" substitution as the local folder.
                                ftp_basepath = DB_CONN.FTP_DIR & IIf(DB_CONN.FTP_DIR.Trim.EndsWith("/"), "", "/").Trim & DB_CONN.ServerName_1.Trim.Replace("\", "@")
                                ' FTP_MODE, FTP_SERVER and the credentials are shared by all four
                                ' slots. Only the remote folder name differs per server.
                                If DB_CONN.FTP_MODE = 2 Then

                                    ' A new SFTP session is opened for each database, as for the
                                    ' first server, and it is closed after Put below.
                                    sshCp = New SFTP_Class(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER, DB_CONN.FTP_PW)

                                    If sshCp.Connected = False Then
                                        sshCp.Connect()
                                    End If
                                    If sshCp.DirExist(ftp_basepath) = False Then
                                        sshCp.Mkdir(ftp_basepath)
                                    End If
                                    If DB_CONN.BackupOwnDir Then
                                        ftp_basepath = ftp_basepath & IIf(ftp_basepath.Trim.EndsWith("/"), "", "/").Trim & DB_NAMES_1(counter).Trim
                                        If sshCp.DirExist(ftp_basepath) = False Then
                                            sshCp.Mkdir(ftp_basepath)
                                        End If
                                    End If
                                    ' Compress, encrypt, then write the header; later steps read
                                    ' fname again.
                                    If DB_CONN.ZIP = True Then
                                        AES.ZipDBFile(fname)
                                    End If
                                    If DB_CONN.AES = True Then
                                        ToolStripStatusLabel1.Text = GetResstring("db_backup_AES_encrypt", New String() {DB_NAMES_1(counter).Trim})
                                        Try
                                            ToolStripProgressBar2.Minimum = 0
                                            ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                            ToolStripProgressBar2.Step = 1
                                            ToolStripProgressBar2.Value = 0
                                            ToolStripProgressBar2.Visible = True
                                            ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                            ToolStripStatusLabel2.Visible = True
                                            f.Update()
                                        Catch
                                        End Try

                                        AES.EncryptFile(fname, "", f)
                                    End If

                                    FileHeader = New M_FileHeader.GSBFILEHEADER
                                    FileHeader.AUTOMODE_ID = -1
                                    FileHeader.FULL = True
                                    FileHeader.CREATEDATE = Now
                                    FileHeader.DBNAME = DB_NAMES_1(counter).Trim
                                    FileHeader.ISAES = DB_CONN.AES
                                    FileHeader.ISZIPPED = DB_CONN.ZIP
                                    FileHeader.SERVER = ConnS50QL.DataSource.Trim
                                    FileHeader.Serverversion = ConnS50QL.ServerVersion

                                    WriteFileWithHeader(fname, FileHeader)

                                    ToolStripStatusLabel1.Text = GetResstring("db_backup_FTP_Upload", New String() {DB_NAMES_1(counter).Trim})

                                    f.Update()
                                    Try
                                        ToolStripProgressBar2.Minimum = 0
                                        ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                        ToolStripProgressBar2.Step = 1
                                        ToolStripProgressBar2.Value = 0
                                        ToolStripProgressBar2.Visible = True
                                        ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                        ToolStripStatusLabel2.Visible = True
                                        f.Update()
                                    Catch
                                    End Try
                                    ' Same fresh-Now naming as for the first server. The remote
                                    ' path is <FTP_DIR>/<ServerName_1 with @>, then /<db> with
                                    ' BackupOwnDir, then the file name.
                                    sshCp.Put(fname, ftp_basepath & IIf(ftp_basepath.Trim.EndsWith("/"), "", "/").Trim & DB_NAMES_1(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    ' The work file in exdir is deleted only after Put returns. An
                                    ' exception from Put leaves it there.
                                    If File.Exists(fname) = True Then File.Delete(fname)
                                    If Not sshCp Is Nothing Then
                                        If sshCp.Connected Then
                                            sshCp.Close()
                                            If Not sshCp Is Nothing Then
                                                sshCp = Nothing
                                            End If
                                        End If
                                    End If


                                Else

                                    ' Same GETFTPS handoff as for the first server: the client
                                    ' returned here is passed back in on the next call.
                                    ftp = GETFTPS(ftp)
                                    If Not ftp.FtpFileExists(ftp_basepath) Then
                                        ftp = GETFTPS(ftp)
                                        ftp.FtpCreateDirectory(ftp_basepath)
                                    End If
                                    If DB_CONN.BackupOwnDir Then
                                        ftp_basepath = ftp_basepath & IIf(ftp_basepath.Trim.EndsWith("/"), "", "/").Trim & DB_NAMES_1(counter).Trim
                                        ftp = GETFTPS(ftp)
                                        If Not ftp.FtpFileExists(ftp_basepath) Then
                                            ftp = GETFTPS(ftp)
                                            ftp.FtpCreateDirectory(ftp_basepath)
                                        End If
                                    End If
                                    ftp = GETFTPS(ftp)
                                    If DB_CONN.ZIP = True Then
                                        AES.ZipDBFile(fname)
                                    End If
                                    If DB_CONN.AES = True Then
                                        ToolStripStatusLabel1.Text = GetResstring("db_backup_AES_encrypt", New String() {DB_NAMES_1(counter).Trim})
                                        Try
                                            ToolStripProgressBar2.Minimum = 0
                                            ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                            ToolStripProgressBar2.Step = 1
                                            ToolStripProgressBar2.Value = 0
                                            ToolStripProgressBar2.Visible = True
                                            ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                            ToolStripStatusLabel2.Visible = True
                                            f.Update()
                                        Catch
                                        End Try
                                        AES.EncryptFile(fname, "", f)
                                    End If

                                    FileHeader = New M_FileHeader.GSBFILEHEADER
                                    FileHeader.AUTOMODE_ID = -1
                                    FileHeader.FULL = True
                                    FileHeader.CREATEDATE = Now
                                    FileHeader.DBNAME = DB_NAMES_1(counter).Trim
                                    FileHeader.ISAES = DB_CONN.AES
                                    FileHeader.ISZIPPED = DB_CONN.ZIP
                                    FileHeader.SERVER = ConnS50QL.DataSource.Trim
                                    FileHeader.Serverversion = ConnS50QL.ServerVersion

                                    WriteFileWithHeader(fname, FileHeader)

                                    ToolStripStatusLabel1.Text = GetResstring("db_backup_FTP_Upload", New String() {DB_NAMES_1(counter).Trim})

                                    f.Update()
                                    ' This server's upload texts are joined to those of earlier
                                    ' servers with a line break, in one list without server
                                    ' headings.
                                    LogMessage_ft = LogMessage_ft & IIf(LogMessage_ft = "", "", vbCrLf) & ftp.upload(fname, ftp_basepath & IIf(ftp_basepath.Trim.EndsWith("/"), "", "/").Trim & DB_NAMES_1(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    If File.Exists(fname) = True Then File.Delete(fname)
                                End If
                                ' Listed as done after the upload returns, in the same list as the
                                ' other servers' databases. The report therefore shows all
                                ' successes together.
                                LogMessage_ok = IIf(LogMessage_ok = "", DB_NAMES_1(counter).Trim, LogMessage_ok & vbCrLf & DB_NAMES_1(counter).Trim)

                            End If

                        Else
                            ' bkbackupname is the local target of ServerName_1.
                            If Not Directory.Exists(bkbackupname) Then
                                ' <BACKUPPATH>\<ServerName_1 with @> is created before the first
                                ' database of this slot is written.
                                Directory.CreateDirectory(bkbackupname)

                            End If
                            If DB_CONN.BackupOwnDir Then

                                ' The work file first lands in exdir, the same work folder as in
                                ' FTP mode.
                                fname = System.IO.Path.Combine(exdir, DB_NAMES_1(counter).Trim)
                                If Not Directory.Exists(fname) Then

                                    Directory.CreateDirectory(fname)

                                End If

                                fname = System.IO.Path.Combine(fname, DB_NAMES_1(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                            Else

                                If Not Directory.Exists(exdir) Then

                                    Directory.CreateDirectory(exdir)

                                End If

                                fname = System.IO.Path.Combine(exdir, DB_NAMES_1(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                            End If
                            ' Local mode uses the same BACKUP statement and TimeOut_1 as the FTP
                            ' branch of this region.
                            If Not isremote Then

                                Comm50nd.CommandText = "BACKUP DATABASE [" & DB_NAMES_1(counter).Trim.Replace("]", "]]") & "] TO DISK = N'" & fname.Replace("'", "''") & "' WITH FORMAT"
                                Comm50nd.CommandTimeout = DB_CONN.TimeOut_1
                                Comm50nd.ExecuteNonQuery()

                            Else
                                ' Slot 2 again, as in the FTP branch of this region. The run's
                                ' shared backupguid is passed as for every other slot.
                                remoterror = Remote_Backup(fname, DB_NAMES_1(counter).Trim, ConnS50QL, 2, backupguid, True, True)
                                If remoterror <> "" Then
                                    LogMessage_di = LogMessage_di & IIf(LogMessage_di = "", "", vbCrLf) & remoterror
                                    LogMessage_al = IIf(LogMessage_al = "", DB_NAMES_1(counter).Trim, LogMessage_al & vbCrLf & DB_NAMES_1(counter).Trim)
                                End If
                            End If

                            If remoterror = "" Then
                                If DB_CONN.BackupOwnDir Then
                                    ' Per-database subfolder in the target, as for the first
                                    ' server.
                                    If Not Directory.Exists(System.IO.Path.Combine(bkbackupname, DB_NAMES_1(counter).Trim)) Then
                                        Directory.CreateDirectory(System.IO.Path.Combine(bkbackupname, DB_NAMES_1(counter).Trim))
                                    End If
                                    ' Here the running text is shown before compression; in the
                                    ' first server's loop it follows compression.
                                    ToolStripStatusLabel1.Text = GetResstring("db_backup_running", New String() {DB_NAMES_1(counter).Trim})

                                    f.Update()
                                    If DB_CONN.ZIP = True Then
                                        AES.ZipDBFile(fname)
                                    End If
                                    If DB_CONN.AES = True Then
                                        ToolStripStatusLabel1.Text = GetResstring("db_backup_AES_encrypt", New String() {DB_NAMES_1(counter).Trim})
                                        Try
                                            ToolStripProgressBar2.Minimum = 0
                                            ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                            ToolStripProgressBar2.Step = 1
                                            ToolStripProgressBar2.Value = 0
                                            ToolStripProgressBar2.Visible = True
                                            ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                            ToolStripStatusLabel2.Visible = True
                                            f.Update()
                                        Catch
                                        End Try

                                        ' The target lies inside bkbackupname's per-database
                                        ' folder and keeps the work file's own name.
                                        AES.EncryptFile(fname, System.IO.Path.Combine(System.IO.Path.Combine(bkbackupname, DB_NAMES_1(counter).Trim), System.IO.Path.GetFileName(fname)), f)


                                    Else
                                        ' Same collision rule as for the first server: an existing
                                        ' file of the same name makes File.Move throw, and the
                                        ' database is listed as failed.
                                        File.Move(fname, System.IO.Path.Combine(System.IO.Path.Combine(bkbackupname, DB_NAMES_1(counter).Trim), System.IO.Path.GetFileName(fname)))

                                    End If

                                    FileHeader = New M_FileHeader.GSBFILEHEADER
                                    FileHeader.AUTOMODE_ID = -1
                                    FileHeader.FULL = True
                                    FileHeader.CREATEDATE = Now
                                    FileHeader.DBNAME = DB_NAMES_1(counter).Trim
                                    FileHeader.ISAES = DB_CONN.AES
                                    FileHeader.ISZIPPED = DB_CONN.ZIP
                                    FileHeader.SERVER = ConnS50QL.DataSource.Trim
                                    FileHeader.Serverversion = ConnS50QL.ServerVersion

                                    ' The header is written on the moved or encrypted file under
                                    ' bkbackupname.
                                    WriteFileWithHeader(System.IO.Path.Combine(System.IO.Path.Combine(bkbackupname, DB_NAMES_1(counter).Trim), System.IO.Path.GetFileName(fname)), FileHeader)

                                Else
                                    ToolStripStatusLabel1.Text = GetResstring("db_backup_running", New String() {DB_NAMES_1(counter).Trim})

                                    f.Update()
                                    If DB_CONN.ZIP = True Then
                                        AES.ZipDBFile(fname)
                                    End If
                                    If DB_CONN.AES = True Then
                                        ToolStripStatusLabel1.Text = GetResstring("db_backup_AES_encrypt", New String() {DB_NAMES_1(counter).Trim})
                                        ' An extra Update shows the encryption text before the
                                        ' file bar is prepared.
                                        f.Update()


                                        Try
                                            ToolStripProgressBar2.Minimum = 0
                                            ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                            ToolStripProgressBar2.Step = 1
                                            ToolStripProgressBar2.Value = 0
                                            ToolStripProgressBar2.Visible = True
                                            ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                            ToolStripStatusLabel2.Visible = True
                                            f.Update()
                                        Catch
                                        End Try

                                        ' Flat target directly under bkbackupname, under the work
                                        ' file's own name.
                                        AES.EncryptFile(fname, System.IO.Path.Combine(bkbackupname, System.IO.Path.GetFileName(fname)), f)


                                    Else
                                        ' File.Move throws if the target already exists, and the
                                        ' database is then listed as failed.
                                        File.Move(fname, System.IO.Path.Combine(bkbackupname, System.IO.Path.GetFileName(fname)))

                                    End If

                                    FileHeader = New M_FileHeader.GSBFILEHEADER
                                    FileHeader.AUTOMODE_ID = -1
                                    FileHeader.FULL = True
                                    FileHeader.CREATEDATE = Now
                                    FileHeader.DBNAME = DB_NAMES_1(counter).Trim
                                    FileHeader.ISAES = DB_CONN.AES
                                    FileHeader.ISZIPPED = DB_CONN.ZIP
                                    FileHeader.SERVER = ConnS50QL.DataSource.Trim
                                    FileHeader.Serverversion = ConnS50QL.ServerVersion

                                    ' Header on the flat target under bkbackupname.
                                    WriteFileWithHeader(System.IO.Path.Combine(bkbackupname, System.IO.Path.GetFileName(fname)), FileHeader)


                                End If
                                ' Listed as done only after the file and its header are under
                                ' bkbackupname. A failure in the header step goes to the Catch
                                ' instead.
                                LogMessage_ok = IIf(LogMessage_ok = "", DB_NAMES_1(counter).Trim, LogMessage_ok & vbCrLf & DB_NAMES_1(counter).Trim)
                            End If



                        End If


                    Catch ex As Exception
                        ' Failure handling matches the first server: the name goes to the failure
                        ' list, the message to the details, and the loop continues with the next
                        ' database.
                        LogMessage_al = IIf(LogMessage_al = "", DB_NAMES_1(counter).Trim, LogMessage_al & vbCrLf & DB_NAMES_1(counter).Trim)
                        LogMessage_di = LogMessage_di & IIf(LogMessage_di = "", "", vbCrLf) & ex.Message.Trim
                        Try
                            If Not sshCp Is Nothing AndAlso sshCp.Connected Then
                                sshCp.Close()
                                sshCp = Nothing
                            End If
                        Catch
                        End Try


                    End Try
                    ' The overall bar continues from the earlier servers' count, since Value is
                    ' not reset between servers.
                    ToolStripProgressBar1.PerformStep()
                    f.ToolStripStatusLabel3.Text = IIf(Lang = 0, "Gesamtfortschritt: Datenbank ", "Completed: database backup ") & ToolStripProgressBar1.Value.ToString.Trim & IIf(Lang = 0, " von ", " of ") & backupcounter.ToString.Trim & IIf(Lang = 0, " wurde gesichert", " is done")
                    f.Update()

                Next

            End If
            If Not Comm50nd Is Nothing Then
                Comm50nd = Nothing
            End If
            ' Runs even when DB_NAMES_1 is Nothing. ConnS50QL then still holds the previous
            ' connection or Nothing.
            CLOSECONN(ConnS50QL)
#End Region
#Region "Server2"
            ' Third slot: ServerName_2 with DATABASES_2, workdir1, bkbackupname2, TimeOut_2 and
            ' Remote_Backup slot 3.
            If Not DB_CONN.ServerName_2.Trim = "" AndAlso DB_CONN.NoConnection_2 Then
                ' Connection error message for the third slot, with the untrimmed ServerName_2.
                LogMessage_di = LogMessage_di & IIf(LogMessage_di = "", "", vbCrLf) & GetResstring("backup_con_err", New String() {DB_CONN.ServerName_2})
            End If
            ' 0-based slot here; Remote_Backup below gets 3 for the same server.
            isremote = IsRemoteServerF(2)
            ' Reset so that errors from earlier servers do not stop this list.
            remoterror = ""
            If Not DB_NAMES_2 Is Nothing Then

                ' From here the variable holds ServerName_2's connection.
                ConnS50QL = GETCONN_2()
                Comm50nd = New SqlCommand
                Comm50nd.CommandText = ""
                Comm50nd.CommandType = CommandType.Text
                Comm50nd.Connection = ConnS50QL
                ' Same per-database steps with workdir1, bkbackupname2, TimeOut_2 and
                ' Remote_Backup slot 3.
                For counter = 0 To DB_NAMES_2.GetUpperBound(0)
                    Try
                        If remoterror <> "" Then Exit For
                        ToolStripStatusLabel1.Text = GetResstring("db_backup_running", New String() {DB_NAMES_2(counter).Trim})
                        f.Update()
                        If DB_CONN.BACKUPMODE.ToLower.Trim = "ftp" Or DB_CONN.BACKUPMODE.ToLower.Trim = "both" Then
                            If DB_CONN.BackupOwnDir Then

                                ' workdir1 is the work folder of ServerName_2, not of
                                ' ServerName_1.
                                fname = System.IO.Path.Combine(workdir1, DB_NAMES_2(counter).Trim)
                                If Not Directory.Exists(fname) Then

                                    Directory.CreateDirectory(fname)

                                End If

                                fname = System.IO.Path.Combine(fname, DB_NAMES_2(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                            Else
                                If Not Directory.Exists(workdir1) Then

                                    Directory.CreateDirectory(workdir1)

                                End If

                                fname = System.IO.Path.Combine(workdir1, DB_NAMES_2(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                            End If
                            If isremote = False Then
                                ' Same quoting rules as for the first server.
                                Comm50nd.CommandText = "BACKUP DATABASE [" & DB_NAMES_2(counter).Trim.Replace("]", "]]") & "] TO DISK = N'" & fname.Replace("'", "''") & "' WITH FORMAT"
                                ' TimeOut_2 applies to the third slot only.
                                Comm50nd.CommandTimeout = DB_CONN.TimeOut_2
                                Comm50nd.ExecuteNonQuery()


                            Else
                                ' Slot 3 is ServerName_2.
                                remoterror = Remote_Backup(fname, DB_NAMES_2(counter).Trim, ConnS50QL, 3, backupguid, True, True)
                                If remoterror <> "" Then
                                    LogMessage_di = LogMessage_di & IIf(LogMessage_di = "", "", vbCrLf) & remoterror
                                    LogMessage_al = IIf(LogMessage_al = "", DB_NAMES_2(counter).Trim, LogMessage_al & vbCrLf & DB_NAMES_2(counter).Trim)
                                End If


                            End If
                            If remoterror = "" Then
                                ' As in the second slot's region, the upload text appears before
                                ' the remote folder work.
                                ToolStripStatusLabel1.Text = GetResstring("db_backup_FTP_Upload", New String() {DB_NAMES_2(counter).Trim})
                                f.Update()
                                ' The remote folder is named after ServerName_2.
                                ftp_basepath = DB_CONN.FTP_DIR & IIf(DB_CONN.FTP_DIR.Trim.EndsWith("/"), "", "/").Trim & DB_CONN.ServerName_2.Trim.Replace("\", "@")
                                If DB_CONN.FTP_MODE = 2 Then

                                    ' New SFTP session per database for ServerName_2, with the
                                    ' shared FTP settings.
                                    sshCp = New SFTP_Class(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER, DB_CONN.FTP_PW)
                                    If sshCp.Connected = False Then
                                        sshCp.Connect()
                                    End If
                                    If sshCp.DirExist(ftp_basepath) = False Then
                                        sshCp.Mkdir(ftp_basepath)
                                    End If
                                    If DB_CONN.BackupOwnDir Then
                                        ftp_basepath = ftp_basepath & IIf(ftp_basepath.Trim.EndsWith("/"), "", "/").Trim & DB_NAMES_2(counter).Trim
                                        If sshCp.DirExist(ftp_basepath) = False Then
                                            sshCp.Mkdir(ftp_basepath)
                                        End If
                                    End If
                                    If DB_CONN.ZIP = True Then
                                        AES.ZipDBFile(fname)
                                    End If
                                    If DB_CONN.AES = True Then
                                        ToolStripStatusLabel1.Text = GetResstring("db_backup_AES_encrypt", New String() {DB_NAMES_2(counter).Trim})
                                        Try
                                            ToolStripProgressBar2.Minimum = 0
                                            ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                            ToolStripProgressBar2.Step = 1
                                            ToolStripProgressBar2.Value = 0
                                            ToolStripProgressBar2.Visible = True
                                            ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                            ToolStripStatusLabel2.Visible = True
                                            f.Update()
                                        Catch
                                        End Try

                                        AES.EncryptFile(fname, "", f)
                                    End If

                                    FileHeader = New M_FileHeader.GSBFILEHEADER
                                    FileHeader.AUTOMODE_ID = -1
                                    FileHeader.FULL = True
                                    FileHeader.CREATEDATE = Now
                                    FileHeader.DBNAME = DB_NAMES_2(counter).Trim
                                    FileHeader.ISAES = DB_CONN.AES
                                    FileHeader.ISZIPPED = DB_CONN.ZIP
                                    FileHeader.SERVER = ConnS50QL.DataSource.Trim
                                    FileHeader.Serverversion = ConnS50QL.ServerVersion

                                    WriteFileWithHeader(fname, FileHeader)

                                    ToolStripStatusLabel1.Text = GetResstring("db_backup_FTP_Upload", New String() {DB_NAMES_2(counter).Trim})

                                    f.Update()
                                    Try
                                        ToolStripProgressBar2.Minimum = 0
                                        ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                        ToolStripProgressBar2.Step = 1
                                        ToolStripProgressBar2.Value = 0
                                        ToolStripProgressBar2.Visible = True
                                        ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                        ToolStripStatusLabel2.Visible = True
                                        f.Update()
                                    Catch
                                    End Try
                                    ' The remote path is built as for the other slots, under the
                                    ' folder named after ServerName_2, with a fresh Now in the
                                    ' file name.
                                    sshCp.Put(fname, ftp_basepath & IIf(ftp_basepath.Trim.EndsWith("/"), "", "/").Trim & DB_NAMES_2(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    ' The work file in workdir1 is deleted only after Put returns.
                                    If File.Exists(fname) = True Then File.Delete(fname)
                                    If Not sshCp Is Nothing Then
                                        If sshCp.Connected Then
                                            sshCp.Close()
                                            If Not sshCp Is Nothing Then
                                                sshCp = Nothing
                                            End If
                                        End If
                                    End If


                                Else
                                    ' The client from GETFTPS is passed back in before the folder
                                    ' check and each later FTP call.
                                    ftp = GETFTPS(ftp)
                                    If Not ftp.FtpFileExists(ftp_basepath) Then
                                        ftp = GETFTPS(ftp)
                                        ftp.FtpCreateDirectory(ftp_basepath)
                                    End If
                                    If DB_CONN.BackupOwnDir Then
                                        ftp_basepath = ftp_basepath & IIf(ftp_basepath.Trim.EndsWith("/"), "", "/").Trim & DB_NAMES_2(counter).Trim
                                        ftp = GETFTPS(ftp)
                                        If Not ftp.FtpFileExists(ftp_basepath) Then
                                            ftp = GETFTPS(ftp)
                                            ftp.FtpCreateDirectory(ftp_basepath)
                                        End If
                                    End If
                                    ftp = GETFTPS(ftp)
                                    If DB_CONN.ZIP = True Then
                                        AES.ZipDBFile(fname)
                                    End If
                                    If DB_CONN.AES = True Then
                                        ToolStripStatusLabel1.Text = GetResstring("db_backup_AES_encrypt", New String() {DB_NAMES_2(counter).Trim})

                                        Try
                                            ToolStripProgressBar2.Minimum = 0
                                            ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                            ToolStripProgressBar2.Step = 1
                                            ToolStripProgressBar2.Value = 0
                                            ToolStripProgressBar2.Visible = True
                                            ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                            ToolStripStatusLabel2.Visible = True
                                            f.Update()
                                        Catch
                                        End Try
                                        AES.EncryptFile(fname, "", f)
                                    End If

                                    FileHeader = New M_FileHeader.GSBFILEHEADER
                                    FileHeader.AUTOMODE_ID = -1
                                    FileHeader.FULL = True
                                    FileHeader.CREATEDATE = Now
                                    FileHeader.DBNAME = DB_NAMES_2(counter).Trim
                                    FileHeader.ISAES = DB_CONN.AES
                                    FileHeader.ISZIPPED = DB_CONN.ZIP
                                    FileHeader.SERVER = ConnS50QL.DataSource.Trim
                                    FileHeader.Serverversion = ConnS50QL.ServerVersion

                                    WriteFileWithHeader(fname, FileHeader)

                                    ToolStripStatusLabel1.Text = GetResstring("db_backup_FTP_Upload", New String() {DB_NAMES_2(counter).Trim})

                                    f.Update()
                                    ' Upload text for ServerName_2 joins the same LogMessage_ft
                                    ' list as the other servers.
                                    LogMessage_ft = LogMessage_ft & IIf(LogMessage_ft = "", "", vbCrLf) & ftp.upload(fname, ftp_basepath & IIf(ftp_basepath.Trim.EndsWith("/"), "", "/").Trim & DB_NAMES_2(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    If File.Exists(fname) = True Then File.Delete(fname)
                                End If
                                ' Listed as done after the upload returns, in the shared success
                                ' list.
                                LogMessage_ok = IIf(LogMessage_ok = "", DB_NAMES_2(counter).Trim, LogMessage_ok & vbCrLf & DB_NAMES_2(counter).Trim)
                            End If

                        Else
                            ' bkbackupname2 is the local target of ServerName_2.
                            If Not Directory.Exists(bkbackupname2) Then
                                ' <BACKUPPATH>\<ServerName_2 with @> is created before the first
                                ' database of this slot is written.
                                Directory.CreateDirectory(bkbackupname2)

                            End If
                            If DB_CONN.BackupOwnDir Then

                                ' The work file is first written under workdir1, as in FTP mode.
                                fname = System.IO.Path.Combine(workdir1, DB_NAMES_2(counter).Trim)
                                If Not Directory.Exists(fname) Then

                                    Directory.CreateDirectory(fname)

                                End If

                                fname = System.IO.Path.Combine(fname, DB_NAMES_2(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                            Else
                                If Not Directory.Exists(workdir1) Then

                                    Directory.CreateDirectory(workdir1)

                                End If

                                fname = System.IO.Path.Combine(workdir1, DB_NAMES_2(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                            End If
                            If isremote = False Then
                                Comm50nd.CommandText = "BACKUP DATABASE [" & DB_NAMES_2(counter).Trim.Replace("]", "]]") & "] TO DISK = N'" & fname.Replace("'", "''") & "' WITH FORMAT"
                                Comm50nd.CommandTimeout = DB_CONN.TimeOut_2
                                Comm50nd.ExecuteNonQuery()


                            Else
                                ' Slot 3 with the run's shared backupguid.
                                remoterror = Remote_Backup(fname, DB_NAMES_2(counter).Trim, ConnS50QL, 3, backupguid, True, True)
                                If remoterror <> "" Then
                                    LogMessage_di = LogMessage_di & IIf(LogMessage_di = "", "", vbCrLf) & remoterror
                                    LogMessage_al = IIf(LogMessage_al = "", DB_NAMES_2(counter).Trim, LogMessage_al & vbCrLf & DB_NAMES_2(counter).Trim)
                                End If


                            End If
                            If remoterror = "" Then

                                If DB_CONN.BackupOwnDir Then
                                    ' Per-database subfolder in the target, as for the first
                                    ' server.
                                    If Not Directory.Exists(System.IO.Path.Combine(bkbackupname2, DB_NAMES_2(counter).Trim)) Then
                                        ' Creates <bkbackupname2>\<db> on first use.
                                        Directory.CreateDirectory(System.IO.Path.Combine(bkbackupname2, DB_NAMES_2(counter).Trim))
                                    End If
                                    ' The running text is shown before compression, as in the
                                    ' second slot's region.
                                    ToolStripStatusLabel1.Text = GetResstring("db_backup_running", New String() {DB_NAMES_2(counter).Trim})

                                    f.Update()
                                    If DB_CONN.ZIP = True Then
                                        AES.ZipDBFile(fname)
                                    End If
                                    If DB_CONN.AES = True Then
                                        ToolStripStatusLabel1.Text = GetResstring("db_backup_AES_encrypt", New String() {DB_NAMES_2(counter).Trim})
                                        Try
                                            ToolStripProgressBar2.Minimum = 0
                                            ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                            ToolStripProgressBar2.Step = 1
                                            ToolStripProgressBar2.Value = 0
                                            ToolStripProgressBar2.Visible = True
                                            ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                            ToolStripStatusLabel2.Visible = True
                                            f.Update()
                                        Catch
                                        End Try

                                        ' Encrypted output goes to the per-database folder under
                                        ' bkbackupname2, keeping the work file's name.
                                        AES.EncryptFile(fname, System.IO.Path.Combine(System.IO.Path.Combine(bkbackupname2, DB_NAMES_2(counter).Trim), System.IO.Path.GetFileName(fname)), f)


                                    Else
                                        ' Moves the work file into the per-database folder under
                                        ' bkbackupname2. An existing file of the same name makes
                                        ' this throw.
                                        File.Move(fname, System.IO.Path.Combine(System.IO.Path.Combine(bkbackupname2, DB_NAMES_2(counter).Trim), System.IO.Path.GetFileName(fname)))

                                    End If

                                    FileHeader = New M_FileHeader.GSBFILEHEADER
                                    FileHeader.AUTOMODE_ID = -1
                                    FileHeader.FULL = True
                                    FileHeader.CREATEDATE = Now
                                    FileHeader.DBNAME = DB_NAMES_2(counter).Trim
                                    FileHeader.ISAES = DB_CONN.AES
                                    FileHeader.ISZIPPED = DB_CONN.ZIP
                                    FileHeader.SERVER = ConnS50QL.DataSource.Trim
                                    FileHeader.Serverversion = ConnS50QL.ServerVersion

                                    ' Header on the kept file in bkbackupname2's per-database
                                    ' folder.
                                    WriteFileWithHeader(System.IO.Path.Combine(System.IO.Path.Combine(bkbackupname2, DB_NAMES_2(counter).Trim), System.IO.Path.GetFileName(fname)), FileHeader)

                                Else
                                    ' The running text comes before compression here, unlike the
                                    ' first server's flat branch.
                                    ToolStripStatusLabel1.Text = GetResstring("db_backup_running", New String() {DB_NAMES_2(counter).Trim})

                                    f.Update()
                                    If DB_CONN.ZIP = True Then
                                        AES.ZipDBFile(fname)
                                    End If
                                    If DB_CONN.AES = True Then
                                        ToolStripStatusLabel1.Text = GetResstring("db_backup_AES_encrypt", New String() {DB_NAMES_2(counter).Trim})
                                        ' An extra Update shows the encryption text before the
                                        ' file bar is prepared, as in the second slot.
                                        f.Update()
                                        Try
                                            ToolStripProgressBar2.Minimum = 0
                                            ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                            ToolStripProgressBar2.Step = 1
                                            ToolStripProgressBar2.Value = 0
                                            ToolStripProgressBar2.Visible = True
                                            ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                            ToolStripStatusLabel2.Visible = True
                                            f.Update()
                                        Catch
                                        End Try

                                        ' Flat encrypted target directly under bkbackupname2.
                                        AES.EncryptFile(fname, System.IO.Path.Combine(bkbackupname2, System.IO.Path.GetFileName(fname)), f)


                                    Else
                                        ' File.Move throws if the target already exists, and the
                                        ' database is then listed as failed.
                                        File.Move(fname, System.IO.Path.Combine(bkbackupname2, System.IO.Path.GetFileName(fname)))

                                    End If

                                    FileHeader = New M_FileHeader.GSBFILEHEADER
                                    FileHeader.AUTOMODE_ID = -1
                                    FileHeader.FULL = True
                                    FileHeader.CREATEDATE = Now
                                    FileHeader.DBNAME = DB_NAMES_2(counter).Trim
                                    FileHeader.ISAES = DB_CONN.AES
                                    FileHeader.ISZIPPED = DB_CONN.ZIP
                                    FileHeader.SERVER = ConnS50QL.DataSource.Trim
                                    FileHeader.Serverversion = ConnS50QL.ServerVersion

                                    ' Header on the flat target under bkbackupname2.
                                    WriteFileWithHeader(System.IO.Path.Combine(bkbackupname2, System.IO.Path.GetFileName(fname)), FileHeader)


                                End If
                                ' Listed as done once the file and its header are under
                                ' bkbackupname2.
                                LogMessage_ok = IIf(LogMessage_ok = "", DB_NAMES_2(counter).Trim, LogMessage_ok & vbCrLf & DB_NAMES_2(counter).Trim)
                            End If


                        End If


                    Catch ex As Exception
                        ' Same failure handling as the earlier slots: the database is listed, the
                        ' message is kept, and the loop moves on.
                        LogMessage_al = IIf(LogMessage_al = "", DB_NAMES_2(counter).Trim, LogMessage_al & vbCrLf & DB_NAMES_2(counter).Trim)
                        LogMessage_di = LogMessage_di & IIf(LogMessage_di = "", "", vbCrLf) & ex.Message.Trim
                        Try
                            If Not sshCp Is Nothing AndAlso sshCp.Connected Then
                                sshCp.Close()
                                sshCp = Nothing
                            End If
                        Catch
                        End Try


                    End Try
                    ' The bar continues from the first two servers' count.
                    ToolStripProgressBar1.PerformStep()
                    f.ToolStripStatusLabel3.Text = IIf(Lang = 0, "Gesamtfortschritt: Datenbank ", "Completed: database backup ") & ToolStripProgressBar1.Value.ToString.Trim & IIf(Lang = 0, " von ", " of ") & backupcounter.ToString.Trim & IIf(Lang = 0, " wurde gesichert", " is done")
                    f.Update()
                Next

            End If
            If Not Comm50nd Is Nothing Then
                Comm50nd = Nothing
            End If
            ' Runs even when DB_NAMES_2 is Nothing, with whatever connection the variable last
            ' held.
            CLOSECONN(ConnS50QL)
#End Region
#Region "Server3"
            ' Fourth slot: ServerName_3 with DATABASES_3, workdir2, bkbackupname3, TimeOut_3 and
            ' Remote_Backup slot 4.
            If Not DB_CONN.ServerName_3.Trim = "" AndAlso DB_CONN.NoConnection_3 Then
                ' Connection error message for the fourth slot, with the untrimmed ServerName_3.
                LogMessage_di = LogMessage_di & IIf(LogMessage_di = "", "", vbCrLf) & GetResstring("backup_con_err", New String() {DB_CONN.ServerName_3})
            End If
            ' 0-based slot here; Remote_Backup below gets 4 for the same server.
            isremote = IsRemoteServerF(3)
            ' Reset so that errors from earlier servers do not stop this list.
            remoterror = ""
            If Not DB_NAMES_3 Is Nothing Then

                ' From here the variable holds ServerName_3's connection.
                ConnS50QL = GETCONN_3()
                Comm50nd = New SqlCommand
                Comm50nd.CommandText = ""
                Comm50nd.CommandType = CommandType.Text
                Comm50nd.Connection = ConnS50QL
                ' Same per-database steps with workdir2, bkbackupname3, TimeOut_3 and
                ' Remote_Backup slot 4.
                For counter = 0 To DB_NAMES_3.GetUpperBound(0)
                    Try
                        If remoterror <> "" Then Exit For
                        ToolStripStatusLabel1.Text = GetResstring("db_backup_running", New String() {DB_NAMES_3(counter).Trim})
                        f.Update()
                        If DB_CONN.BACKUPMODE.ToLower.Trim = "ftp" Or DB_CONN.BACKUPMODE.ToLower.Trim = "both" Then
                            If DB_CONN.BackupOwnDir Then

                                ' workdir2 is the work folder of ServerName_3.
                                fname = System.IO.Path.Combine(workdir2, DB_NAMES_3(counter).Trim)
                                If Not Directory.Exists(fname) Then

                                    Directory.CreateDirectory(fname)

                                End If

                                fname = System.IO.Path.Combine(fname, DB_NAMES_3(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                            Else
                                If Not Directory.Exists(workdir2) Then

                                    Directory.CreateDirectory(workdir2)

                                End If

                                fname = System.IO.Path.Combine(workdir2, DB_NAMES_3(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                            End If
                            If isremote = False Then
                                ' Same quoting rules as for the first server.
                                Comm50nd.CommandText = "BACKUP DATABASE [" & DB_NAMES_3(counter).Trim.Replace("]", "]]") & "] TO DISK = N'" & fname.Replace("'", "''") & "' WITH FORMAT"
                                ' TimeOut_3 applies to the fourth slot only.
                                Comm50nd.CommandTimeout = DB_CONN.TimeOut_3
                                Comm50nd.ExecuteNonQuery()


                            Else
                                ' Slot 4 is ServerName_3.
                                remoterror = Remote_Backup(fname, DB_NAMES_3(counter).Trim, ConnS50QL, 4, backupguid, True, True)
                                If remoterror <> "" Then
                                    LogMessage_di = LogMessage_di & IIf(LogMessage_di = "", "", vbCrLf) & remoterror
                                    LogMessage_al = IIf(LogMessage_al = "", DB_NAMES_3(counter).Trim, LogMessage_al & vbCrLf & DB_NAMES_3(counter).Trim)
                                End If


                            End If
                            If remoterror = "" Then
                                ' Upload text shown before the remote folder work, as in the
                                ' second and third slots.
                                ToolStripStatusLabel1.Text = GetResstring("db_backup_FTP_Upload", New String() {DB_NAMES_3(counter).Trim})
                                f.Update()
                                ' The remote folder is named after ServerName_3.
                                ftp_basepath = DB_CONN.FTP_DIR & IIf(DB_CONN.FTP_DIR.Trim.EndsWith("/"), "", "/").Trim & DB_CONN.ServerName_3.Trim.Replace("\", "@")
                                If DB_CONN.FTP_MODE = 2 Then

                                    ' New SFTP session per database for ServerName_3.
                                    sshCp = New SFTP_Class(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER, DB_CONN.FTP_PW)
                                    If sshCp.Connected = False Then
                                        sshCp.Connect()
                                    End If
                                    If sshCp.DirExist(ftp_basepath) = False Then
                                        sshCp.Mkdir(ftp_basepath)
                                    End If
                                    If DB_CONN.BackupOwnDir Then
                                        ftp_basepath = ftp_basepath & IIf(ftp_basepath.Trim.EndsWith("/"), "", "/").Trim & DB_NAMES_3(counter).Trim
                                        If sshCp.DirExist(ftp_basepath) = False Then
                                            sshCp.Mkdir(ftp_basepath)
                                        End If
                                    End If
                                    If DB_CONN.ZIP = True Then
                                        AES.ZipDBFile(fname)
                                    End If
                                    If DB_CONN.AES = True Then
                                        ToolStripStatusLabel1.Text = GetResstring("db_backup_AES_encrypt", New String() {DB_NAMES_3(counter).Trim})

                                        Try
                                            ToolStripProgressBar2.Minimum = 0
                                            ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                            ToolStripProgressBar2.Step = 1
                                            ToolStripProgressBar2.Value = 0
                                            ToolStripProgressBar2.Visible = True
                                            ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                            ToolStripStatusLabel2.Visible = True
                                            f.Update()
                                        Catch
                                        End Try

                                        AES.EncryptFile(fname, "", f)
                                    End If

                                    FileHeader = New M_FileHeader.GSBFILEHEADER
                                    FileHeader.AUTOMODE_ID = -1
                                    FileHeader.FULL = True
                                    FileHeader.CREATEDATE = Now
                                    FileHeader.DBNAME = DB_NAMES_3(counter).Trim
                                    FileHeader.ISAES = DB_CONN.AES
                                    FileHeader.ISZIPPED = DB_CONN.ZIP
                                    FileHeader.SERVER = ConnS50QL.DataSource.Trim
                                    FileHeader.Serverversion = ConnS50QL.ServerVersion

                                    WriteFileWithHeader(fname, FileHeader)

                                    ToolStripStatusLabel1.Text = GetResstring("db_backup_FTP_Upload", New String() {DB_NAMES_3(counter).Trim})

                                    f.Update()
                                    Try
                                        ToolStripProgressBar2.Minimum = 0
                                        ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                        ToolStripProgressBar2.Step = 1
                                        ToolStripProgressBar2.Value = 0
                                        ToolStripProgressBar2.Visible = True
                                        ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                        ToolStripStatusLabel2.Visible = True
                                        f.Update()
                                    Catch
                                    End Try
                                    ' The remote path uses the folder named after ServerName_3,
                                    ' with a fresh Now in the file name.
                                    sshCp.Put(fname, ftp_basepath & IIf(ftp_basepath.Trim.EndsWith("/"), "", "/").Trim & DB_NAMES_3(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    ' The work file in workdir2 is deleted only after Put returns.
                                    If File.Exists(fname) = True Then File.Delete(fname)
                                    If Not sshCp Is Nothing Then
                                        If sshCp.Connected Then
                                            sshCp.Close()
                                            If Not sshCp Is Nothing Then
                                                sshCp = Nothing
                                            End If
                                        End If
                                    End If


                                Else
                                    ' Same GETFTPS handoff as for the other slots.
                                    ftp = GETFTPS(ftp)
                                    If Not ftp.FtpFileExists(ftp_basepath) Then
                                        ftp = GETFTPS(ftp)
                                        ftp.FtpCreateDirectory(ftp_basepath)
                                    End If
                                    If DB_CONN.BackupOwnDir Then
                                        ftp_basepath = ftp_basepath & IIf(ftp_basepath.Trim.EndsWith("/"), "", "/").Trim & DB_NAMES_3(counter).Trim
                                        ftp = GETFTPS(ftp)
                                        If Not ftp.FtpFileExists(ftp_basepath) Then
                                            ftp = GETFTPS(ftp)
                                            ftp.FtpCreateDirectory(ftp_basepath)
                                        End If
                                    End If
                                    ftp = GETFTPS(ftp)
                                    If DB_CONN.ZIP = True Then
                                        AES.ZipDBFile(fname)
                                    End If
                                    If DB_CONN.AES = True Then
                                        ToolStripStatusLabel1.Text = GetResstring("db_backup_AES_encrypt", New String() {DB_NAMES_3(counter).Trim})

                                        Try
                                            ToolStripProgressBar2.Minimum = 0
                                            ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                            ToolStripProgressBar2.Step = 1
                                            ToolStripProgressBar2.Value = 0
                                            ToolStripProgressBar2.Visible = True
                                            ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                            ToolStripStatusLabel2.Visible = True
                                            f.Update()
                                        Catch
                                        End Try
                                        AES.EncryptFile(fname, "", f)
                                    End If

                                    FileHeader = New M_FileHeader.GSBFILEHEADER
                                    FileHeader.AUTOMODE_ID = -1
                                    FileHeader.FULL = True
                                    FileHeader.CREATEDATE = Now
                                    FileHeader.DBNAME = DB_NAMES_3(counter).Trim
                                    FileHeader.ISAES = DB_CONN.AES
                                    FileHeader.ISZIPPED = DB_CONN.ZIP
                                    FileHeader.SERVER = ConnS50QL.DataSource.Trim
                                    FileHeader.Serverversion = ConnS50QL.ServerVersion

                                    WriteFileWithHeader(fname, FileHeader)

                                    ToolStripStatusLabel1.Text = GetResstring("db_backup_FTP_Upload", New String() {DB_NAMES_3(counter).Trim})

                                    f.Update()
                                    ' Upload text for ServerName_3 joins the shared LogMessage_ft
                                    ' list.
                                    LogMessage_ft = LogMessage_ft & IIf(LogMessage_ft = "", "", vbCrLf) & ftp.upload(fname, ftp_basepath & IIf(ftp_basepath.Trim.EndsWith("/"), "", "/").Trim & DB_NAMES_3(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                                    If File.Exists(fname) = True Then File.Delete(fname)
                                End If
                                ' Listed as done after the upload returns.
                                LogMessage_ok = IIf(LogMessage_ok = "", DB_NAMES_3(counter).Trim, LogMessage_ok & vbCrLf & DB_NAMES_3(counter).Trim)

                            End If
                        Else


                            ' bkbackupname3 is the local target of ServerName_3.
                            If Not Directory.Exists(bkbackupname3) Then
                                ' <BACKUPPATH>\<ServerName_3 with @> is created before the first
                                ' database of this slot is written.
                                Directory.CreateDirectory(bkbackupname3)

                            End If
                            If DB_CONN.BackupOwnDir Then

                                ' The work file is first written under workdir2.
                                fname = System.IO.Path.Combine(workdir2, DB_NAMES_3(counter).Trim)
                                If Not Directory.Exists(fname) Then

                                    Directory.CreateDirectory(fname)

                                End If

                                fname = System.IO.Path.Combine(fname, DB_NAMES_3(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                            Else
                                If Not Directory.Exists(workdir2) Then

                                    Directory.CreateDirectory(workdir2)

                                End If

                                fname = System.IO.Path.Combine(workdir2, DB_NAMES_3(counter).Trim & "__FULL__MANUELL__" & Now.ToString("yyyy-MM-dd HH-mm-ss") & "__.gsb")
                            End If
                            If isremote = False Then
                                Comm50nd.CommandText = "BACKUP DATABASE [" & DB_NAMES_3(counter).Trim.Replace("]", "]]") & "] TO DISK = N'" & fname.Replace("'", "''") & "' WITH FORMAT"
                                ' TimeOut_3 for the BACKUP statement in local mode.
                                Comm50nd.CommandTimeout = DB_CONN.TimeOut_3
                                Comm50nd.ExecuteNonQuery()


                            Else
                                ' Slot 4 with the run's shared backupguid.
                                remoterror = Remote_Backup(fname, DB_NAMES_3(counter).Trim, ConnS50QL, 4, backupguid, True, True)
                                If remoterror <> "" Then
                                    LogMessage_di = LogMessage_di & IIf(LogMessage_di = "", "", vbCrLf) & remoterror
                                    LogMessage_al = IIf(LogMessage_al = "", DB_NAMES_3(counter).Trim, LogMessage_al & vbCrLf & DB_NAMES_3(counter).Trim)
                                End If


                            End If
                            If remoterror = "" Then

                                If DB_CONN.BackupOwnDir Then
                                    ' Per-database subfolder in the target, as for the first
                                    ' server.
                                    If Not Directory.Exists(System.IO.Path.Combine(bkbackupname3, DB_NAMES_3(counter).Trim)) Then
                                        ' Creates <bkbackupname3>\<db> on first use.
                                        Directory.CreateDirectory(System.IO.Path.Combine(bkbackupname3, DB_NAMES_3(counter).Trim))
                                    End If
                                    ' The running text is shown before compression, as in the
                                    ' second and third slots.
                                    ToolStripStatusLabel1.Text = GetResstring("db_backup_running", New String() {DB_NAMES_3(counter).Trim})

                                    f.Update()
                                    If DB_CONN.ZIP = True Then
                                        AES.ZipDBFile(fname)
                                    End If
                                    If DB_CONN.AES = True Then
                                        ToolStripStatusLabel1.Text = GetResstring("db_backup_AES_encrypt", New String() {DB_NAMES_3(counter).Trim})
                                        Try
                                            ToolStripProgressBar2.Minimum = 0
                                            ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                            ToolStripProgressBar2.Step = 1
                                            ToolStripProgressBar2.Value = 0
                                            ToolStripProgressBar2.Visible = True
                                            ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                            ToolStripStatusLabel2.Visible = True
                                            f.Update()
                                        Catch
                                        End Try

                                        ' Encrypted output goes to the per-database folder under
                                        ' bkbackupname3.
                                        AES.EncryptFile(fname, System.IO.Path.Combine(System.IO.Path.Combine(bkbackupname3, DB_NAMES_3(counter).Trim), System.IO.Path.GetFileName(fname)), f)


                                    Else
                                        ' Moves the work file into bkbackupname3's per-database
                                        ' folder. An existing file of the same name makes this
                                        ' throw.
                                        File.Move(fname, System.IO.Path.Combine(System.IO.Path.Combine(bkbackupname3, DB_NAMES_3(counter).Trim), System.IO.Path.GetFileName(fname)))

                                    End If

                                    FileHeader = New M_FileHeader.GSBFILEHEADER
                                    FileHeader.AUTOMODE_ID = -1
                                    FileHeader.FULL = True
                                    FileHeader.CREATEDATE = Now
                                    FileHeader.DBNAME = DB_NAMES_3(counter).Trim
                                    FileHeader.ISAES = DB_CONN.AES
                                    FileHeader.ISZIPPED = DB_CONN.ZIP
                                    FileHeader.SERVER = ConnS50QL.DataSource.Trim
                                    FileHeader.Serverversion = ConnS50QL.ServerVersion

                                    ' Header on the kept file in bkbackupname3's per-database
                                    ' folder.
                                    WriteFileWithHeader(System.IO.Path.Combine(System.IO.Path.Combine(bkbackupname3, DB_NAMES_3(counter).Trim), System.IO.Path.GetFileName(fname)), FileHeader)

                                Else
                                    ' The running text comes before compression in this flat
                                    ' branch.
                                    ToolStripStatusLabel1.Text = GetResstring("db_backup_running", New String() {DB_NAMES_3(counter).Trim})

                                    f.Update()
                                    If DB_CONN.ZIP = True Then
                                        AES.ZipDBFile(fname)
                                    End If
                                    If DB_CONN.AES = True Then
                                        ToolStripStatusLabel1.Text = GetResstring("db_backup_AES_encrypt", New String() {DB_NAMES_3(counter).Trim})
                                        ' An extra Update shows the encryption text before the bar
                                        ' setup.
                                        f.Update()
                                        Try
                                            ToolStripProgressBar2.Minimum = 0
                                            ToolStripProgressBar2.Maximum = GetFileSize(fname)
                                            ToolStripProgressBar2.Step = 1
                                            ToolStripProgressBar2.Value = 0
                                            ToolStripProgressBar2.Visible = True
                                            ToolStripStatusLabel2.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fname) & IIf(Lang = 0, " abgeschlossen", " done")

                                            ToolStripStatusLabel2.Visible = True
                                            f.Update()
                                        Catch
                                        End Try

                                        ' Flat encrypted target directly under bkbackupname3.
                                        AES.EncryptFile(fname, System.IO.Path.Combine(bkbackupname3, System.IO.Path.GetFileName(fname)), f)


                                    Else
                                        ' File.Move throws if the target already exists, and the
                                        ' database is then listed as failed.
                                        File.Move(fname, System.IO.Path.Combine(bkbackupname3, System.IO.Path.GetFileName(fname)))

                                    End If

                                    FileHeader = New M_FileHeader.GSBFILEHEADER
                                    FileHeader.AUTOMODE_ID = -1
                                    FileHeader.FULL = True
                                    FileHeader.CREATEDATE = Now
                                    FileHeader.DBNAME = DB_NAMES_3(counter).Trim
                                    FileHeader.ISAES = DB_CONN.AES
                                    FileHeader.ISZIPPED = DB_CONN.ZIP
                                    FileHeader.SERVER = ConnS50QL.DataSource.Trim
                                    FileHeader.Serverversion = ConnS50QL.ServerVersion

                                    ' Header on the flat target under bkbackupname3.
                                    WriteFileWithHeader(System.IO.Path.Combine(bkbackupname3, System.IO.Path.GetFileName(fname)), FileHeader)


                                End If
                                ' Listed as done once the file and its header are under
                                ' bkbackupname3.
                                LogMessage_ok = IIf(LogMessage_ok = "", DB_NAMES_3(counter).Trim, LogMessage_ok & vbCrLf & DB_NAMES_3(counter).Trim)
                            End If



                        End If


                    Catch ex As Exception
                        ' Same failure handling as the other slots.
                        LogMessage_al = IIf(LogMessage_al = "", DB_NAMES_3(counter).Trim, LogMessage_al & vbCrLf & DB_NAMES_3(counter).Trim)
                        LogMessage_di = LogMessage_di & IIf(LogMessage_di = "", "", vbCrLf) & ex.Message.Trim
                        Try
                            If Not sshCp Is Nothing AndAlso sshCp.Connected Then
                                sshCp.Close()
                                sshCp = Nothing
                            End If
                        Catch
                        End Try


                    End Try
                    ' The last server's steps bring the bar to backupcounter when every list ran
                    ' to its end. A remote error that exits a loop early leaves the bar below the
                    ' total.
                    ToolStripProgressBar1.PerformStep()
                    f.ToolStripStatusLabel3.Text = IIf(Lang = 0, "Gesamtfortschritt: Datenbank ", "Completed: database backup ") & ToolStripProgressBar1.Value.ToString.Trim & IIf(Lang = 0, " von ", " of ") & backupcounter.ToString.Trim & IIf(Lang = 0, " wurde gesichert", " is done")
                    f.Update()
                Next

            End If
            If Not Comm50nd Is Nothing Then
                Comm50nd = Nothing
            End If
            ' After this the variable is not reassigned, so the fatal Catch would pass CLOSECONN
            ' the last connection assigned.
            CLOSECONN(ConnS50QL)
#End Region
            ' The file backup runs after all four servers, whatever their outcome. Its text goes
            ' to LogMessage_files for the report.
            Try
                ' Runs when either PATHS or ZPATHS is set. Application.DoEvents pumps pending
                ' messages so the new status text shows. Any nested call to Backup is turned away
                ' by the running flag.
                If Not (DB_CONN.PATHS Is Nothing) Or Not (DB_CONN.ZPATHS Is Nothing) Then
                    ' f.ToolStripStatusLabel1 is the same control as the local alias used in the
                    ' loops.
                    f.ToolStripStatusLabel1.Text = GetResstring("db_backup_path")
                    Application.DoEvents()
                    ' saveFiles's return adds to DUSR. An exception in the file backup is
                    ' swallowed, so the post task and the reports still run.
                    DUSR = saveFiles(LogMessage_files, f) + DUSR

                End If
            Catch

            End Try

            ' Post-task failures, including exceptions, do not stop the reports or the message
            ' box.
            Try
                ' The post task runs after the file backup even when database backups failed. Its
                ' return adds to DUSR, and LogMessage, passed in here, is placed last in every
                ' report.
                If Not DB_CONN.TaskNach Is Nothing And Not DB_CONN.TaskNach = "" Then
                    DUSR = TaskNach(LogMessage, f) + DUSR

                End If
            Catch

            End Try

            ' All database and connection failures together add exactly one to DUSR, however many
            ' databases failed. Example: three failed databases plus a post task returning 1 give
            ' DUSR 2, which is a warning.
            If LogMessage_al <> "" Or LogMessage_ft <> "" Or DB_CONN.NoConnection Or DB_CONN.NoConnection_1 Or DB_CONN.NoConnection_2 Or DB_CONN.NoConnection_3 Then
                ' With no failures, and with tasks and file save returning 0, DUSR stays 0 and the
                ' report is an information entry.
                DUSR = DUSR + 1

            End If
            ' The error section lists the failed databases, then the detail text. Upload messages
            ' from LogMessage_ft are appended separately after it.
            If LogMessage_al <> "" Or DB_CONN.NoConnection Or DB_CONN.NoConnection_1 Or DB_CONN.NoConnection_2 Or DB_CONN.NoConnection_3 Then
                ' Example: failures A and B with details e1 and e2 give two line breaks, the
                ' db_backup_error heading, two line breaks, then A, B, e1 and e2 on separate
                ' lines. With only a connection flag set, the names part is left out, and the
                ' section holds the heading and the connection messages.
                LogMessage_ok1 = vbCrLf & vbCrLf & GetResstring("db_backup_error") & vbCrLf & vbCrLf & IIf(LogMessage_al = "", "", LogMessage_al & vbCrLf) & LogMessage_di
            End If
            ' DUSR 0 is information, 1 to 4 is a warning, and 5 or more is an error. A negative
            ' total falls into Case Else and counts as a warning. The fatal path sets 5 so that it
            ' lands in the error band.
            Select Case DUSR
                ' Example: one failed upload alone gives DUSR 1, a warning. TaskVor returning 3,
                ' TaskNach returning 1 and any failure together give 5, an error.
                Case Is > 4
                    etype = EventLogEntryType.Error
                    icon = MessageBoxIcon.Error
                Case 0
                    etype = EventLogEntryType.Information
                    icon = MessageBoxIcon.Information
                Case Else
                    etype = EventLogEntryType.Warning
                    icon = MessageBoxIcon.Warning
            End Select

            Try
                Select Case DB_CONN.RB_EE
                    Case 0

                    ' RB_EE values other than 0, 1 and 2 write no result entry.
                    Case 1, 2
                        ' The result is written for RB_EE 1 always, and for RB_EE 2 only when DUSR
                        ' is above zero.
                        If DUSR > 0 Or DB_CONN.RB_EE = 1 Then
                            ' The event log text, the mail body and respons share one layout;
                            ' change all three together.
                            WriteProt(PNAME, LogMessage_vor & IIf(LogMessage_vor = "", "", vbCrLf & vbCrLf) & GetResstring("db_backup_yes", New String() {GetAllServerName(), IIf(DB_CONN.BACKUPMODE.ToLower.Trim = "ftp" Or DB_CONN.BACKUPMODE.ToLower.Trim = "both", " via FTP", "")}) & vbCrLf & vbCrLf & LogMessage_ok & vbCrLf & vbCrLf & GetResstring("db_backup_option") & LogMessage_ok1 & IIf(LogMessage_ft = "", "", vbCrLf & LogMessage_ft) & IIf(LogMessage_files = "", "", vbCrLf & vbCrLf & LogMessage_files) & IIf(LogMessage = "", "", vbCrLf & vbCrLf & LogMessage), etype)
                        End If
                End Select
                Select Case DB_CONN.RB_EM

                    ' RB_EM values other than 1 and 2 send no result mail.
                    Case 1, 2
                        ' The result is mailed for RB_EM 2 always, and for RB_EM 1 only when DUSR
                        ' is above zero.
                        If DUSR > 0 Or DB_CONN.RB_EM = 2 Then
                            ' Same client setup as the start mail: 60-second timeout, SSL from the
                            ' configuration, port only when not 25, credentials only with a user
                            ' name.
                            MailClient = New Mail.SmtpClient
                            MailClient.Timeout = 60000
                            MailClient.EnableSsl = DB_CONN.smtp_ssl
                            MailClient.Host = DB_CONN.smtp_server.Trim

                            If DB_CONN.smtp_port <> 25 Then
                                MailClient.Port = DB_CONN.smtp_port
                            End If
                            If Not DB_CONN.smtp_user.Trim = "" Then
                                Dim SMTPUserInfo As New System.Net.NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                                MailClient.Credentials = SMTPUserInfo
                            End If
                            msg = New Mail.MailMessage
                            ' An empty or malformed sender makes MailAddress throw. The Catch then
                            ' drops the mail, and the message box is still shown.
                            msg.From = New Mail.MailAddress(DB_CONN.smtp_absender.Trim)
                            If Not DB_CONN.smtp_empfaenger1.Trim = "" Then
                                msg.To.Add(New Mail.MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                            End If

                            If Not DB_CONN.smtp_empfaenger2.Trim = "" Then
                                msg.To.Add(New Mail.MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                            End If
                            msg.Subject = PNAME & GetResstring("MailSubject", New String() {System.Windows.Forms.SystemInformation.ComputerName.Trim})

                            msg.IsBodyHtml = False
                            msg.BodyEncoding = System.Text.Encoding.UTF8
                            msg.Body = GetResstring("Mail_nodirectanswer") & vbCrLf & vbCrLf
                            ' Order of parts: pre-task text, db_backup_yes with the server list
                            ' and mode, the successful names, db_backup_option, the error section,
                            ' then upload texts, file text and post-task text.
                            msg.Body = msg.Body & LogMessage_vor & IIf(LogMessage_vor = "", "", vbCrLf & vbCrLf) & GetResstring("db_backup_yes", New String() {GetAllServerName(), IIf(DB_CONN.BACKUPMODE.ToLower.Trim = "ftp" Or DB_CONN.BACKUPMODE.ToLower.Trim = "both", " via FTP", "")}) & vbCrLf & vbCrLf & LogMessage_ok & vbCrLf & vbCrLf & GetResstring("db_backup_option") & LogMessage_ok1 & IIf(LogMessage_ft = "", "", vbCrLf & LogMessage_ft) & IIf(LogMessage_files = "", "", vbCrLf & vbCrLf & LogMessage_files) & IIf(LogMessage = "", "", vbCrLf & vbCrLf & LogMessage)

                            ' Send blocks until the server accepts the mail, the timeout expires
                            ' or it throws. The message box appears only afterwards.
                            MailClient.Send(msg)
                        End If


                End Select

            Catch

            End Try
            ' Built outside the Try above, so the message box shows the result even when logging
            ' or mailing failed.
            respons = LogMessage_vor & IIf(LogMessage_vor = "", "", vbCrLf & vbCrLf) & GetResstring("db_backup_yes", New String() {GetAllServerName(), IIf(DB_CONN.BACKUPMODE.ToLower.Trim = "ftp" Or DB_CONN.BACKUPMODE.ToLower.Trim = "both", " via FTP", "")}) & vbCrLf & vbCrLf & LogMessage_ok & vbCrLf & vbCrLf & GetResstring("db_backup_option") & LogMessage_ok1 & IIf(LogMessage_ft = "", "", vbCrLf & LogMessage_ft) & IIf(LogMessage_files = "", "", vbCrLf & vbCrLf & LogMessage_files) & IIf(LogMessage = "", "", vbCrLf & vbCrLf & LogMessage)
            ' Resetting the display is wrapped so that a NotifyIcon text failure cannot stop the
            ' message box.
            Try
                ' Status_Text is filled with MNAME and the computer name. The fatal path uses the
                ' same idle text.
                ToolStripStatusLabel1.Text = GetResstring("Status_Text", New String() {MNAME, System.Windows.Forms.SystemInformation.ComputerName.Trim})
                ' The file label, both bars, the overall label and the second strip are hidden,
                ' returning the form to its idle look.
                ToolStripStatusLabel2.Visible = False
                ToolStripProgressBar1.Visible = False
                ToolStripProgressBar2.Visible = False
                f.NotifyIcon1.Text = GetResstring("Status_Text", New String() {MNAME, System.Windows.Forms.SystemInformation.ComputerName.Trim})
                ' The idle icon replaces the running one set at the start.
                f.NotifyIcon1.Icon = My.Resources.service
                f.ToolStripStatusLabel3.Visible = False
                f.StatusStrip2.Visible = False
                f.Update()
            Catch

            End Try
        Catch ex As Exception
            ' Wrapped for the same 63-character NotifyIcon limit. A failure while resetting the
            ' display must not keep the fatal error from being logged, mailed and shown.
            Try
                ' The error text with the exception message goes to the status label first.
                ToolStripStatusLabel1.Text = GetResstring("db_backup_error1") & " " & ex.Message.Trim
                ToolStripStatusLabel2.Visible = False
                ToolStripProgressBar1.Visible = False
                ToolStripProgressBar2.Visible = False
                f.NotifyIcon1.Text = GetResstring("Status_Text", New String() {MNAME, System.Windows.Forms.SystemInformation.ComputerName.Trim})
                f.ToolStripStatusLabel1.Text = GetResstring("Status_Text", New String() {MNAME, System.Windows.Forms.SystemInformation.ComputerName.Trim})
                f.NotifyIcon1.Icon = My.Resources.service
                f.ToolStripStatusLabel3.Visible = False
                f.StatusStrip2.Visible = False
                f.Update()
            Catch

            End Try
            ' The fatal text replaces any partial report, so databases finished before the
            ' exception are not listed in the box.
            respons = GetResstring("db_backup_error1") & " " & vbCrLf & ex.Message.Trim
            ' 5 puts this outcome in the error band of the severity mapping.
            DUSR = 5
            ' Set directly because the severity Select on the normal path is not reached.
            icon = MessageBoxIcon.Error
            If Not Comm50nd Is Nothing Then
                Comm50nd = Nothing
            End If
            ' CLOSECONN receives whatever connection the variable last held: that of the server
            ' being processed, an earlier server's, or Nothing.
            CLOSECONN(ConnS50QL)
            ' Fatal log and mail share one Try, so a failure in either still leads to the message
            ' box below.
            Try
                ' On a fatal error, RB_EE 1 and 2 both log and RB_EM 1 and 2 both mail, whatever
                ' DUSR is.
                Select Case DB_CONN.RB_EE
                    Case 0

                    Case 1, 2
                        ' The fatal entry uses EventLogEntryType.Error and holds only the
                        ' db_backup_error1 text and the exception message.
                        WriteProt(PNAME, GetResstring("db_backup_error1") & " " & vbCrLf & ex.Message.Trim, EventLogEntryType.Error)
                End Select
                Select Case DB_CONN.RB_EM

                    ' Fatal mail for both RB_EM 1 and 2, with the same setup as the other mails.
                    Case 1, 2
                        MailClient = New Mail.SmtpClient
                        MailClient.Timeout = 60000
                        MailClient.EnableSsl = DB_CONN.smtp_ssl
                        MailClient.Host = DB_CONN.smtp_server.Trim

                        If DB_CONN.smtp_port <> 25 Then
                            MailClient.Port = DB_CONN.smtp_port
                        End If
                        If Not DB_CONN.smtp_user.Trim = "" Then
                            Dim SMTPUserInfo As New System.Net.NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                            MailClient.Credentials = SMTPUserInfo
                        End If
                        msg = New Mail.MailMessage
                        ' An invalid sender throws here, and the Catch drops the fatal mail. The
                        ' message box still shows the error.
                        msg.From = New Mail.MailAddress(DB_CONN.smtp_absender.Trim)
                        If Not DB_CONN.smtp_empfaenger1.Trim = "" Then
                            msg.To.Add(New Mail.MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                        End If

                        If Not DB_CONN.smtp_empfaenger2.Trim = "" Then
                            msg.To.Add(New Mail.MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                        End If
                        msg.Subject = PNAME & GetResstring("MailSubject", New String() {System.Windows.Forms.SystemInformation.ComputerName.Trim})

                        msg.IsBodyHtml = False
                        msg.BodyEncoding = System.Text.Encoding.UTF8
                        msg.Body = GetResstring("Mail_nodirectanswer") & vbCrLf & vbCrLf
                        ' The body holds only the no-reply notice, the error heading and the
                        ' exception message, with no partial results.
                        msg.Body = msg.Body & GetResstring("db_backup_error1") & " " & vbCrLf & ex.Message.Trim
                        ' As with the other mails, Send blocks the thread until it returns or the
                        ' 60-second timeout ends it.
                        MailClient.Send(msg)
                End Select
            Catch

            End Try
        End Try

        ' Shown on every path, success or fatal. The running flag is cleared only after this call
        ' returns.
        MyMessagebox.Show(respons, PNAME, MessageBoxButtons.OK, icon, MessageBoxDefaultButton.Button1)
        mWorkerIsRunning = False
    End Sub

End Module
