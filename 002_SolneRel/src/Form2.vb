' Restores a SQL Server database from .gsb backup files, either one file picked by hand or a chain
' of FULL and DIFF files listed from a local folder or an FTP or SFTP folder. Choosing one of up
' to four server slots fills ComboBox1 through FillDBList, and choosing a database fills LV1 with
' backups sorted by SFILE. LV1_ItemCheck keeps the checked rows a consistent chain.
' ButtonRestore_Click fetches each file, removes its header, applies AES.DecryptFile and
' AES.UnZipDBFile as the header flags say, then runs RESTORE batches or
' M_RemoteBackup.Remote_Restore. FillCombo and the order of slot checks and database selection tie
' these handlers together.
Imports System.Windows.Forms
Imports LIZ_S
Imports SolneRel.M_Dbfunction

Imports Tamir.SharpSsh
Imports System.Data.SqlClient

Imports System.Net.Mail
Imports System.Net
Imports System.Text
Imports System.IO
Imports SolneRel.M_FileHeader

Public Class Form2
    ''' <summary>
    ''' Path of a backup file, set by the caller before the form loads. When it is not empty,
    ''' Form2_Load shows it in LabelFile and inspects a copy of it to preselect the server slot and
    ''' the database the file belongs to.
    ''' </summary>
    Public RestoreFile As String = ""
    ''' <summary>
    ''' True while Form2_Load changes the Checked state of RB, RB_1, RB_2 and RB_3 in code.
    ''' RB_CheckedChanged then returns early instead of reloading ComboBox1 and clearing LV1 between
    ''' those steps.
    ''' </summary>
    Private FillCombo As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' ComboBox1_SelectedIndexChanged has no Handles clause, so this AddHandler is its only
        ' wiring. Without it, choosing a database would never list backups in LV1.
        AddHandler ComboBox1.SelectedIndexChanged, AddressOf ComboBox1_SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Returns True when the first non-blank ServerName in the backup's header equals ServerName,
    ''' after trimming and lower-casing both. The header is read by SQL Server through RESTORE
    ''' HEADERONLY on the connection for slot Server (1 to 4). Any exception yields False, including
    ''' the one raised when an unknown slot leaves no connection. Form2_Load uses this for files
    ''' without a GSB header.
    ''' </summary>
    Private Function IsServername(ByVal BackupFile As String, ByVal ServerName As String, ByVal Server As Integer) As Boolean
        Dim ssqlconn As SqlConnection
        Dim sqlc As SqlCommand
        Dim sDr As SqlDataReader
        Dim buname As String
        Dim result As Boolean = False
        buname = ""
        Try
            Select Case Server
                Case 1
                    ssqlconn = GETCONN()
                Case 2
                    ssqlconn = GETCONN_1()
                Case 3
                    ssqlconn = GETCONN_2()
                Case 4
                    ssqlconn = GETCONN_3()
                Case Else
            End Select
            sqlc = New SqlCommand()
            ' Single quotes in the path are doubled so it stays inside the T-SQL string literal.
            ' The SQL Server instance opens the path itself, so the file must be reachable from
            ' the server's side.
            sqlc.CommandText = "RESTORE HEADERONLY FROM DISK= '" & BackupFile.Replace("'", "''") & "'"
            sqlc.CommandType = CommandType.Text
            sqlc.Connection = ssqlconn
            sDr = sqlc.ExecuteReader()
            ' HEADERONLY returns one row per backup set in the file. The loop stops at the first
            ' row with a non-blank ServerName, which is stored already trimmed and lower-cased.
            If sDr.HasRows Then
                While sDr.Read
                    buname = CStr(auslesenparam(sDr("ServerName"), DbType.String, "")).ToLower.Trim
                    If Not buname = "" Then Exit While
                End While
            End If
            If Not sDr.IsClosed Then
                sDr.Close()
            End If
            CLOSECONN(ssqlconn)

            If Not sqlc Is Nothing Then sqlc = Nothing
            If Not ssqlconn Is Nothing Then ssqlconn = Nothing

            ' A blank header name never counts as a match, whatever ServerName holds.
            If buname = "" Then
                result = False
            ElseIf buname.ToLower.Trim = ServerName.ToLower.Trim Then
                result = True
            Else
                result = False
            End If

        Catch ex As Exception
            CLOSECONN(ssqlconn)
            If Not sqlc Is Nothing Then sqlc = Nothing
            If Not ssqlconn Is Nothing Then ssqlconn = Nothing
            result = False
        End Try
        Return result
    End Function

    Private Sub Form2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Only F1 pressed without Alt, Ctrl or Shift is consumed. It opens topic "11" of
        ' SolneRel.M_Dbfunction.Helpfile, and a failure to show the help is ignored. Every other
        ' key passes through with Handled False.
        If (e.Alt = True) Or (e.Control = True) Or (e.Shift = True) Then
            e.Handled = False
        Else
            If e.KeyCode = Keys.F1 Then
                Dim buname As String = ""
                Try
                    Help.ShowHelp(Me, SolneRel.M_Dbfunction.Helpfile, HelpNavigator.TopicId, "11")
                    e.Handled = True
                Catch ex As Exception
                End Try
            Else
                e.Handled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets title and language, fills the four server slots, checks the first configured one and
    ''' loads its databases. With a RestoreFile it then looks for the slot and database that file
    ''' belongs to.
    ''' </summary>
    Private Sub Form2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim servbutton As Integer = -1
        Dim gsfile As String = ""
        Try
            Me.Text = PNAME.Trim & GetResstring("form2_name")
            SetLanguage(Me)
            setDesignload(Me)
            ' Temporary copy used only to inspect RestoreFile. The GUID name cannot clash with
            ' other files in Z_ServerDirSource. The Finally block deletes it on every exit path.
            gsfile = IO.Path.Combine(Z_ServerDirSource, Guid.NewGuid.ToString & ".tmp")


            StatusBar1.Text = GetResstring("Ready")
            ' Each slot mirrors one configured server. A blank name disables the slot and labels
            ' it "not available" in German (Lang 0) or English (Lang 1); other Lang values leave
            ' its Text unchanged.
            If DB_CONN.ServerName.Trim = "" Then
                Select Case Lang
                    Case 0
                        RB.Text = "nicht vorhanden"
                    Case 1
                        RB.Text = "not available"
                End Select
                RB.Enabled = False
            Else
                RB.Text = DB_CONN.ServerName.Trim
                RB.Enabled = True
            End If
            If DB_CONN.ServerName_1.Trim = "" Then
                Select Case Lang
                    Case 0
                        RB_1.Text = "nicht vorhanden"
                    Case 1
                        RB_1.Text = "not available"
                End Select
                RB_1.Enabled = False
            Else
                RB_1.Text = DB_CONN.ServerName_1.Trim
                RB_1.Enabled = True
            End If
            If DB_CONN.ServerName_2.Trim = "" Then
                Select Case Lang
                    Case 0
                        RB_2.Text = "nicht vorhanden"
                    Case 1
                        RB_2.Text = "not available"
                End Select
                RB_2.Enabled = False
            Else
                RB_2.Text = DB_CONN.ServerName_2.Trim
                RB_2.Enabled = True
            End If
            If DB_CONN.ServerName_3.Trim = "" Then
                Select Case Lang
                    Case 0
                        RB_3.Text = "nicht vorhanden"
                    Case 1
                        RB_3.Text = "not available"
                End Select
                RB_3.Enabled = False
            Else
                RB_3.Text = DB_CONN.ServerName_3.Trim
                RB_3.Enabled = True
            End If


            ' All slots are unchecked first so at most one ends up checked below. FillCombo is
            ' still False here, so each change of Checked also raises RB_CheckedChanged, which
            ' reloads ComboBox1 for the currently checked slot.
            RB.Checked = False
            RB_1.Checked = False
            RB_2.Checked = False
            RB_3.Checked = False

            ' The first enabled slot in the order RB, RB_1, RB_2, RB_3 becomes the default.
            ' servbutton stays -1 when no server is configured, and FillDBList(-1) then only
            ' empties ComboBox1.
            If RB.Enabled And servbutton = -1 Then RB.Checked = True : servbutton = 1
            If RB_1.Enabled And servbutton = -1 Then RB_1.Checked = True : servbutton = 2
            If RB_2.Enabled And servbutton = -1 Then RB_2.Checked = True : servbutton = 3
            If RB_3.Enabled And servbutton = -1 Then RB_3.Checked = True : servbutton = 4

            FillDBList(servbutton)

            ' With a RestoreFile, the slots are cleared again under FillCombo = True so the
            ' matching below can check one without triggering reloads. If no slot matches, the
            ' form ends with no slot checked.
            If RestoreFile <> "" Then
                RB.Checked = False
                RB_1.Checked = False
                RB_2.Checked = False
                RB_3.Checked = False
                FillCombo = True
                Dim intcombox As Integer = -1

                LabelFile.Text = RestoreFile
                ' RestoreFile is copied before anything is altered, because WriteFileLessHeader,
                ' DecryptFile and UnZipDBFile take a path and rework that file, and the original
                ' must stay untouched.
                IO.File.Copy(RestoreFile, gsfile)
                Dim hFile As M_FileHeader.GSBFILEHEADER = M_FileHeader.ReadGSBHEADER(gsfile)
                If hFile.IS_GSB Then
                    M_FileHeader.WriteFileLessHeader(gsfile)
                    If hFile.ISAES Then AES.DecryptFile(gsfile, hFile.SNN)
                    If hFile.ISZIPPED Then AES.UnZipDBFile(gsfile)
                End If
                ' Slot 1 is tried first. With a GSB header, the header's SERVER field is compared;
                ' otherwise SQL Server reads the backup header through IsServername. The database
                ' name is the part of the file name before the first "__", e.g.
                ' "Sales__FULL__3__x.gsb" gives "Sales". That name must also appear in the slot's
                ' database list for a match.
                If (DB_CONN.ServerName.Trim <> "") Then
                    If hFile.IS_GSB Then
                        If DB_CONN.ServerName.ToLower.Trim = hFile.SERVER.ToLower.Trim Then
                            FillDBList(1)
                            intcombox = ComboBox1.Items.IndexOf(IO.Path.GetFileNameWithoutExtension(RestoreFile).Split(New String() {"__"}, StringSplitOptions.None)(0).Trim)
                            If intcombox > -1 Then
                                ' RB must be checked before SelectedIndex is set. Setting the
                                ' index raises ComboBox1_SelectedIndexChanged, which takes the
                                ' server from the checked slot and lists its backups in LV1.
                                RB.Checked = True
                                ComboBox1.SelectedIndex = intcombox
                                Try
                                    If IO.File.Exists(gsfile) Then IO.File.Delete(gsfile)
                                Catch ex As Exception
                                End Try
                                ' FillCombo is reset before leaving so later clicks on the slots
                                ' reload the list again. Exit Sub still runs the Finally cleanup
                                ' of gsfile.
                                FillCombo = False
                                Exit Sub
                            End If
                        End If
                    Else
                        If IsServername(gsfile, DB_CONN.ServerName, 1) Then
                            FillDBList(1)
                            intcombox = ComboBox1.Items.IndexOf(IO.Path.GetFileNameWithoutExtension(RestoreFile).Split(New String() {"__"}, StringSplitOptions.None)(0).Trim)
                            If intcombox > -1 Then
                                RB.Checked = True
                                ComboBox1.SelectedIndex = intcombox
                                Try
                                    If IO.File.Exists(gsfile) Then IO.File.Delete(gsfile)
                                Catch ex As Exception
                                End Try
                                FillCombo = False
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                'SERVER_1'
                If hFile.IS_GSB Then
                    ' Slot 2 repeats the slot 1 matching. In the header-less branch, IsServername
                    ' is only called when ServerName_1 is configured.
                    If DB_CONN.ServerName_1.ToLower.Trim = hFile.SERVER.ToLower.Trim Then
                        FillDBList(2)
                        intcombox = ComboBox1.Items.IndexOf(IO.Path.GetFileNameWithoutExtension(RestoreFile).Split(New String() {"__"}, StringSplitOptions.None)(0).Trim)
                        If intcombox > -1 Then
                            RB_1.Checked = True
                            ComboBox1.SelectedIndex = intcombox
                            Try
                                If IO.File.Exists(gsfile) Then IO.File.Delete(gsfile)
                            Catch ex As Exception
                            End Try
                            FillCombo = False
                            Exit Sub
                        End If
                    End If
                Else
                    If DB_CONN.ServerName_1.Trim <> "" Then
                        If IsServername(gsfile, DB_CONN.ServerName_1, 2) Then
                            FillDBList(2)
                            intcombox = ComboBox1.Items.IndexOf(IO.Path.GetFileNameWithoutExtension(RestoreFile).Split(New String() {"__"}, StringSplitOptions.None)(0).Trim)
                            If intcombox > -1 Then
                                RB_1.Checked = True
                                ComboBox1.SelectedIndex = intcombox
                                Try
                                    If IO.File.Exists(gsfile) Then IO.File.Delete(gsfile)
                                Catch ex As Exception
                                End Try
                                FillCombo = False
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                'SERVER_2'
                If hFile.IS_GSB Then
                    ' Slots 3 and 4 repeat the same matching. The first slot in order whose server
                    ' and database list both match wins, so a file matching several slots selects
                    ' the lowest one.
                    If DB_CONN.ServerName_2.ToLower.Trim = hFile.SERVER.ToLower.Trim Then
                        FillDBList(3)
                        intcombox = ComboBox1.Items.IndexOf(IO.Path.GetFileNameWithoutExtension(RestoreFile).Split(New String() {"__"}, StringSplitOptions.None)(0).Trim)
                        If intcombox > -1 Then
                            RB_2.Checked = True
                            ComboBox1.SelectedIndex = intcombox
                            Try
                                If IO.File.Exists(gsfile) Then IO.File.Delete(gsfile)
                            Catch ex As Exception
                            End Try
                            FillCombo = False
                            Exit Sub
                        End If
                    End If
                Else
                    If DB_CONN.ServerName_2.Trim <> "" Then
                        If IsServername(gsfile, DB_CONN.ServerName_2, 3) Then
                            FillDBList(3)
                            intcombox = ComboBox1.Items.IndexOf(IO.Path.GetFileNameWithoutExtension(RestoreFile).Split(New String() {"__"}, StringSplitOptions.None)(0).Trim)
                            If intcombox > -1 Then
                                RB_2.Checked = True
                                ComboBox1.SelectedIndex = intcombox
                                Try
                                    If IO.File.Exists(gsfile) Then IO.File.Delete(gsfile)
                                Catch ex As Exception
                                End Try
                                FillCombo = False
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                'SERVER_3'
                If hFile.IS_GSB Then
                    If DB_CONN.ServerName_3.ToLower.Trim = hFile.SERVER.ToLower.Trim Then
                        FillDBList(4)
                        intcombox = ComboBox1.Items.IndexOf(IO.Path.GetFileNameWithoutExtension(RestoreFile).Split(New String() {"__"}, StringSplitOptions.None)(0).Trim)
                        If intcombox > -1 Then
                            RB_3.Checked = True
                            ComboBox1.SelectedIndex = intcombox
                            Try
                                If IO.File.Exists(gsfile) Then IO.File.Delete(gsfile)
                            Catch ex As Exception
                            End Try
                            FillCombo = False
                            Exit Sub
                        End If
                    End If
                Else
                    If DB_CONN.ServerName_3.Trim <> "" Then
                        If IsServername(gsfile, DB_CONN.ServerName_3, 4) Then
                            FillDBList(4)
                            intcombox = ComboBox1.Items.IndexOf(IO.Path.GetFileNameWithoutExtension(RestoreFile).Split(New String() {"__"}, StringSplitOptions.None)(0).Trim)
                            If intcombox > -1 Then
                                RB_3.Checked = True
                                ComboBox1.SelectedIndex = intcombox
                                Try
                                    If IO.File.Exists(gsfile) Then IO.File.Delete(gsfile)
                                Catch ex As Exception
                                End Try
                                FillCombo = False
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If
            ' Reached when no RestoreFile was given or when no slot matched it.
            FillCombo = False
        Catch ex As Exception
            ' Any exception while loading, such as a failing copy or decryption, silently ends the
            ' load. The controls keep whatever state they had reached.
            FillCombo = False
        Finally
            Try
                ' gsfile is non-empty once its path has been built, so this also removes the copy
                ' after an early Exit Sub or an exception.
                If gsfile <> "" AndAlso IO.File.Exists(gsfile) Then IO.File.Delete(gsfile)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Restores the database selected in ComboBox1 on the checked slot. With nothing checked in
    ''' LV1, it restores the single file shown in LabelFile. Otherwise it processes the checked LV1
    ''' rows, which must contain exactly one full backup, fetching each from FTP, SFTP or the local
    ''' folder. Local servers get RESTORE batches on the slot's connection; remote ones go through
    ''' Remote_Restore, whose returned text decides the outcome.
    ''' </summary>
    Private Sub ButtonRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRestore.Click


        Dim ssqlconn As SqlConnection
        Dim Lflag As Boolean

        Dim hFile As M_FileHeader.GSBFILEHEADER
        Dim _local_remote_file As String = ""

        Dim SqlC As SqlCommand

        Dim _numberfiles As Integer = 0
        ' _SharedDir starts as the configured FTP root. It is extended below by the server folder
        ' and, with BackupOwnDir, by the database folder.
        Dim _SharedDir As String = DB_CONN.FTP_DIR
        Dim zksession As String = ""

        Dim _remote_file As String = ""
        Dim FTPC As ftpclient

        Dim _error As String = ""
        Dim _ERRORSTRING As String = ""

        Dim SMTPClient As SmtpClient
        Dim SFTP As SFTP_Class
        Dim lItem As ListViewItem
        Dim lmessage As MailMessage

        Dim _zdfile As String = ""
        Dim _isremoteserver As Boolean = False
        Dim _countrecovery As Integer = 0
        Dim _recovery As String = ""
        Dim _lastbackfile As Boolean = False
        Dim _serverint As Integer = -1


        Try
            '#########################################
            'NEU_PRÜFEN
            If LV1.CheckedItems.Count < 1 Then
                ' In single-file mode, a database must be selected, and the chosen path must exist
                ' and end in .gsb (compared case-insensitively). Each failed check stops before
                ' any notification is sent.
                If ComboBox1.SelectedItem Is Nothing Then
                    MyMessagebox.Show(GetResstring("RESTORE_SELECTATFIRST"), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                Lflag = True
                Cursor.Current = Cursors.WaitCursor

                'PRÜFEN ob Datei gültig ist
                If Not IO.File.Exists(LabelFile.Text) Then
                    MyMessagebox.Show(GetResstring("RESTORE_SELECTGUELTIG"), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                If Not IO.Path.GetExtension(LabelFile.Text).Trim.ToLower = ".gsb" Then
                    MyMessagebox.Show(GetResstring("RESTORE_SELECTGUELTIG"), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                Cursor.Current = Cursors.WaitCursor
                Application.DoEvents()
            End If
            ' A begin notice goes to the event log only when RB_EE is 1, and by mail only when
            ' RB_EM is 2. Any failure to log or send is swallowed, so it never stops the restore.
            Try
                Select Case DB_CONN.RB_EE
                    Case 0
                    Case 1
                        WriteProt(PNAME, GetResstring("RESTORE_BEGIN", New String() {CStr(ComboBox1.Text).Trim}), EventLogEntryType.Information)
                    Case 2
                End Select


                Select Case DB_CONN.RB_EM
                    Case 0
                    Case 1
                    Case 2
                        SMTPClient = New SmtpClient
                        ' SmtpClient.Timeout is in milliseconds, and Send runs synchronously, so
                        ' the form waits up to 60 seconds per mail. The port is only set when it
                        ' differs from 25; otherwise the client's default stays.
                        SMTPClient.Timeout = 60000
                        SMTPClient.EnableSsl = DB_CONN.smtp_ssl
                        SMTPClient.Host = DB_CONN.smtp_server.Trim
                        If Not DB_CONN.smtp_port = 25 Then SMTPClient.Port = DB_CONN.smtp_port
                        ' Credentials are attached only when a user name is configured. Either
                        ' recipient may be blank and is then skipped.
                        If DB_CONN.smtp_user.Trim <> "" Then
                            Dim SMTPUSERINFO As New NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                            SMTPClient.Credentials = SMTPUSERINFO
                        End If
                        lmessage = New MailMessage
                        lmessage.From = New MailAddress(DB_CONN.smtp_absender.Trim)
                        If DB_CONN.smtp_empfaenger1.Trim <> "" Then lmessage.To.Add(New MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                        If DB_CONN.smtp_empfaenger2.Trim <> "" Then lmessage.To.Add(New MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                        lmessage.Subject = PNAME & GetResstring("MailSubject", New String() {SystemInformation.ComputerName.Trim})
                        lmessage.IsBodyHtml = False
                        lmessage.BodyEncoding = System.Text.Encoding.UTF8
                        lmessage.Body = GetResstring("Mail_nodirectanswer") & vbNewLine & vbNewLine
                        lmessage.Body &= GetResstring("RESTORE_BEGIN", New String() {CStr(ComboBox1.Text).Trim})
                        SMTPClient.Send(lmessage)
                End Select
            Catch ex2 As Exception
            End Try

            StatusBar1.Text = GetResstring("RESTORE_BEGIN", New String() {CStr(ComboBox1.Text).Trim})
            Cursor.Current = Cursors.WaitCursor
            Application.DoEvents()


            'SERVER_0'
            If RB.Checked And _serverint = -1 Then _serverint = 1
            If RB_1.Checked And _serverint = -1 Then _serverint = 2
            If RB_2.Checked And _serverint = -1 Then _serverint = 3
            If RB_3.Checked And _serverint = -1 Then _serverint = 4

            ' _serverint is 1 to 4 for the first checked slot, or -1 when none is checked. The
            ' remote folder gets the server name with backslashes replaced by @, e.g. FTP_DIR
            ' "/backup" with server "HOST\INST" gives "/backup/HOST@INST". A slash is inserted
            ' only when FTP_DIR lacks a trailing one.
            Select Case _serverint
                Case 1
                    _SharedDir &= CStr(IIf(_SharedDir.Trim.EndsWith("/"), "", "/")).Trim & DB_CONN.ServerName.Trim.Replace("\", "@")
                Case 2
                    _SharedDir &= CStr(IIf(_SharedDir.Trim.EndsWith("/"), "", "/")).Trim & DB_CONN.ServerName_1.Trim.Replace("\", "@")
                Case 3
                    _SharedDir &= CStr(IIf(_SharedDir.Trim.EndsWith("/"), "", "/")).Trim & DB_CONN.ServerName_2.Trim.Replace("\", "@")
                Case 4
                    _SharedDir &= CStr(IIf(_SharedDir.Trim.EndsWith("/"), "", "/")).Trim & DB_CONN.ServerName_3.Trim.Replace("\", "@")
                Case Else
                    _error = "Datenbank konnte nicht zugeordnet werden."
            End Select

            ' A non-empty _error means no slot was checked, and the restore stops here before any
            ' file is copied. The failure is logged when RB_EE is 1 or 2 and mailed when RB_EM is
            ' 1 or 2, then shown to the user.
            If Not _error = "" Then
                Try
                    Select Case DB_CONN.RB_EE
                        Case 0
                        Case 1, 2
                            WriteProt(PNAME, GetResstring("RESTORE_FALSE", New String() {CStr(ComboBox1.Text).Trim}) & vbNewLine & _error, EventLogEntryType.Warning)
                    End Select


                    Select Case DB_CONN.RB_EM
                        Case 0
                        Case 1, 2
                            SMTPClient = New SmtpClient
                            SMTPClient.Timeout = 60000
                            SMTPClient.EnableSsl = DB_CONN.smtp_ssl
                            SMTPClient.Host = DB_CONN.smtp_server.Trim
                            If Not DB_CONN.smtp_port = 25 Then SMTPClient.Port = DB_CONN.smtp_port
                            If DB_CONN.smtp_user.Trim <> "" Then
                                Dim SMTPUSERINFO As New NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                                SMTPClient.Credentials = SMTPUSERINFO
                            End If
                            lmessage = New MailMessage
                            lmessage.From = New MailAddress(DB_CONN.smtp_absender.Trim)
                            If DB_CONN.smtp_empfaenger1.Trim <> "" Then lmessage.To.Add(New MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                            If DB_CONN.smtp_empfaenger2.Trim <> "" Then lmessage.To.Add(New MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                            lmessage.Subject = PNAME & GetResstring("MailSubject", New String() {SystemInformation.ComputerName.Trim})
                            lmessage.IsBodyHtml = False
                            lmessage.BodyEncoding = System.Text.Encoding.UTF8
                            lmessage.Body = GetResstring("Mail_nodirectanswer") & vbNewLine & vbNewLine
                            lmessage.Body &= GetResstring("RESTORE_FALSE", New String() {CStr(ComboBox1.Text).Trim}) & vbNewLine & _error
                            SMTPClient.Send(lmessage)
                    End Select
                Catch ex2 As Exception
                End Try
                Cursor.Current = Cursors.Default
                StatusBar1.Text = GetResstring("RESTORE_FALSE", New String() {CStr(ComboBox1.Text).Trim})
                MyMessagebox.Show(GetResstring("RESTORE_FALSE", New String() {CStr(ComboBox1.Text).Trim}) & vbNewLine & vbNewLine & _error, PNAME, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            If DB_CONN.BackupOwnDir Then
                ' With BackupOwnDir, each database has its own subfolder. The database name is
                ' added as one more level, matching the folder that ComboBox1_SelectedIndexChanged
                ' lists.
                _SharedDir &= CStr(IIf(_SharedDir.Trim.EndsWith("/"), "", "/")).Trim & CStr(ComboBox1.Text).Trim
            End If

            ' zksession mirrors the remote layout under Z_ServerDirSource\PNAME\<server>[\<db>].
            ' It is only created in ftp or both mode, and below it serves to remove a same-named
            ' file before an SFTP download.
            zksession = Z_ServerDirSource
            zksession = IO.Path.Combine(zksession, PNAME)
            Select Case _serverint
                Case 1
                    zksession = IO.Path.Combine(zksession, DB_CONN.ServerName.Trim.Replace("\", "@"))
                Case 2
                    zksession = IO.Path.Combine(zksession, DB_CONN.ServerName_1.Trim.Replace("\", "@"))
                Case 3
                    zksession = IO.Path.Combine(zksession, DB_CONN.ServerName_2.Trim.Replace("\", "@"))
                Case 4
                    zksession = IO.Path.Combine(zksession, DB_CONN.ServerName_3.Trim.Replace("\", "@"))
            End Select

            If DB_CONN.BackupOwnDir Then zksession = IO.Path.Combine(zksession, CStr(ComboBox1.Text).Trim)


            If DB_CONN.BACKUPMODE.ToLower.Trim = "ftp" Or DB_CONN.BACKUPMODE.ToLower.Trim = "both" Then
                If Not Directory.Exists(zksession) Then
                    Directory.CreateDirectory(zksession)
                End If
            End If

            ' The connection for the chosen slot is used by every RESTORE batch and is passed to
            ' Remote_Restore. It is closed after the loop, or in the Catch block.
            Select Case _serverint
                Case 1
                    ssqlconn = GETCONN()
                Case 2
                    ssqlconn = GETCONN_1()
                Case 3
                    ssqlconn = GETCONN_2()
                Case 4
                    ssqlconn = GETCONN_3()
                Case Else
            End Select


            ' IsRemoteServerF takes a zero-based slot index, hence _serverint - 1 (slot 1 becomes
            ' 0).
            _isremoteserver = M_RemoteBackup.IsRemoteServerF(_serverint - 1)

            ' A GUID in its default string form has 36 characters. Its first 34 wrapped in braces
            ' give a 36-character token, created once so that all Remote_Restore calls of this
            ' restore share it.
            _zdfile = "{" & Guid.NewGuid.ToString.Substring(0, 34) & "}"


            If LV1.CheckedItems.Count < 1 Then
                ' Single-file mode copies LabelFile.Text to a GUID-named temp file, so removing
                ' the header, decrypting and unzipping never touch the picked file.
                _local_remote_file = IO.Path.Combine(Z_ServerDirSource, Guid.NewGuid.ToString & ".tmp")
                File.Copy(LabelFile.Text, _local_remote_file)
                hFile = M_FileHeader.ReadGSBHEADER(_local_remote_file)
                If hFile.IS_GSB Then
                    M_FileHeader.WriteFileLessHeader(_local_remote_file)
                    If hFile.ISAES Then AES.DecryptFile(_local_remote_file, hFile.SNN)
                    If hFile.ISZIPPED Then AES.UnZipDBFile(_local_remote_file)
                End If
                '#########################################
                'NEU RESTORE
                If Not _isremoteserver Then
                    ' One batch switches to master and forces single-user mode WITH ROLLBACK
                    ' IMMEDIATE, so other sessions cannot hold the database. It then restores the
                    ' file and returns to multi-user mode. Brackets in the name are doubled for
                    ' the quoted identifier and quotes in the path for the literal. CheckBox1
                    ' chooses RECOVERY or NORECOVERY.
                    SqlC = New SqlCommand
                    SqlC.CommandText = "USE [MASTER]" & vbNewLine & _
        "ALTER DATABASE [" & CStr(ComboBox1.Text).Trim.Replace("]", "]]") & "] SET SINGLE_USER WITH ROLLBACK IMMEDIATE" & vbNewLine & _
        "RESTORE DATABASE [" & CStr(ComboBox1.Text).Trim.Replace("]", "]]") & "] FROM DISK =N'" & _local_remote_file.Replace("'", "''") & "' WITH " & CStr(IIf(CheckBox1.Checked, "RECOVERY", "NORECOVERY")) & vbNewLine & _
        "ALTER DATABASE [" & CStr(ComboBox1.Text).Trim.Replace("]", "]]") & "] SET MULTI_USER"
                    ' Each slot has its own command timeout in DB_CONN. ExecuteNonQuery throws on
                    ' a timeout or SQL error, which ends in the outer Catch.
                    Select Case _serverint
                        Case 1
                            SqlC.CommandTimeout = DB_CONN.TimeOut
                        Case 2
                            SqlC.CommandTimeout = DB_CONN.TimeOut_1
                        Case 3
                            SqlC.CommandTimeout = DB_CONN.TimeOut_2
                        Case 4
                            SqlC.CommandTimeout = DB_CONN.TimeOut_3
                    End Select
                    SqlC.CommandType = System.Data.CommandType.Text
                    SqlC.Connection = ssqlconn
                    SqlC.ExecuteNonQuery()
                Else
                    ' For a remote server, the prepared temp file goes to Remote_Restore with
                    ' CheckBox1.Checked in the position where the list mode passes _lastbackfile.
                    ' A non-empty return is treated as the error text.
                    _ERRORSTRING = M_RemoteBackup.Remote_Restore(_local_remote_file, CStr(ComboBox1.Text).Trim, ssqlconn, _serverint, _zdfile, True, True, CheckBox1.Checked, "")
                End If
                Try
                    ' The temp file is removed after the restore, and a failure to delete it is
                    ' ignored.
                    If IO.File.Exists(_local_remote_file) Then IO.File.Delete(_local_remote_file)
                Catch
                End Try
            Else

                For Each lItem In LV1.CheckedItems
                    ' ImageIndex 0 marks FULL rows; ComboBox1_SelectedIndexChanged sets 1 for DIFF
                    ' rows. Exactly one checked FULL row is required, and zero or several stop
                    ' before anything is restored.
                    If lItem.ImageIndex = 0 Then
                        _numberfiles += 1
                    End If
                Next
                Select Case _numberfiles
                    Case 0
                        Cursor.Current = Cursors.Default
                        MyMessagebox.Show(GetResstring("RESTORE_MIN1"), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    Case 1
                    Case Else
                        Cursor.Current = Cursors.Default
                        MyMessagebox.Show(GetResstring("RESTORE_MAX1"), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        Exit Sub
                End Select


                For Each lItem In LV1.CheckedItems
                    ' Only the last checked row gets RECOVERY. Example with three checked rows:
                    ' the first batch sets single-user and restores WITH NORECOVERY, the second
                    ' only restores WITH NORECOVERY, and the third restores WITH RECOVERY and sets
                    ' multi-user. With one row, all three parts share one batch.
                    _countrecovery += 1
                    If _countrecovery = LV1.CheckedItems.Count Then
                        _recovery = "RECOVERY"
                        _lastbackfile = True
                    Else
                        _recovery = "NORECOVERY"
                        _lastbackfile = False
                    End If
                    ' Each file gets its own GUID temp name, so the files of one chain never
                    ' overwrite each other.
                    _local_remote_file = IO.Path.Combine(Z_ServerDirSource, Guid.NewGuid.ToString & ".tmp")

                    If DB_CONN.BACKUPMODE.ToLower.Trim = "ftp" Or DB_CONN.BACKUPMODE.ToLower.Trim = "both" Then
                        ' In remote modes the Tag holds the file name without extension, so the
                        ' remote path is rebuilt from it. e.g. Tag "Sales__FULL__3__x" under
                        ' "/backup/HOST@INST" gives "/backup/HOST@INST/Sales__FULL__3__x.gsb".
                        _remote_file = _SharedDir & CStr(IIf(_SharedDir.Trim.EndsWith("/"), "", "/")).Trim & CStr(lItem.Tag).Trim & ".gsb"
                        'FTP-DOWNLOAD
                        If DB_CONN.FTP_MODE = 2 Then

                            ' FTP_MODE 2 opens a new SFTP_Class connection for each file and
                            ' closes it after the download. The file is fetched only when
                            ' FileExist reports it.
                            SFTP = New SFTP_Class(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER, DB_CONN.FTP_PW)

                            If Not SFTP.Connected Then SFTP.Connect()
                            Application.DoEvents()
                            If SFTP.FileExist(_remote_file) Then
                                Application.DoEvents()
                                StatusBar1.Text = GetResstring("RESTORE_FTPDL_BEGIN", New String() {CStr(lItem.Tag).Trim & ".gsb"})
                                Application.DoEvents()
                                ' A same-named file in zksession is deleted first. The download
                                ' itself writes to the GUID temp path.
                                If System.IO.File.Exists(IO.Path.Combine(zksession, CStr(lItem.Tag).Trim & ".gsb")) Then System.IO.File.Delete(IO.Path.Combine(zksession, CStr(lItem.Tag).Trim & ".gsb"))

                                SFTP.Get(_remote_file, _local_remote_file)
                                hFile = M_FileHeader.ReadGSBHEADER(_local_remote_file)
                                If hFile.IS_GSB Then
                                    M_FileHeader.WriteFileLessHeader(_local_remote_file)
                                    If hFile.ISAES Then AES.DecryptFile(_local_remote_file, hFile.SNN)
                                    If hFile.ISZIPPED Then AES.UnZipDBFile(_local_remote_file)
                                End If
                                Application.DoEvents()
                            End If
                            If Not SFTP Is Nothing Then
                                If SFTP.Connected Then SFTP.Close() : If Not SFTP Is Nothing Then SFTP = Nothing
                            End If
                        Else
                            ' Any other FTP_MODE uses ftpclient obtained through GETFTPS. The
                            ' download runs only when FtpFileExists reports the remote file.
                            FTPC = GETFTPS(FTPC)
                            Application.DoEvents()
                            If FTPC.FtpFileExists(_remote_file) Then
                                Application.DoEvents()
                                FTPC = GETFTPS(FTPC)
                                StatusBar1.Text = GetResstring("RESTORE_FTPDL_BEGIN", New String() {CStr(lItem.Tag).Trim & ".gsb"})
                                Application.DoEvents()
                                FTPC.download(_remote_file, _local_remote_file, True)
                                hFile = M_FileHeader.ReadGSBHEADER(_local_remote_file)
                                If hFile.IS_GSB Then
                                    M_FileHeader.WriteFileLessHeader(_local_remote_file)
                                    If hFile.ISAES Then AES.DecryptFile(_local_remote_file, hFile.SNN)
                                    If hFile.ISZIPPED Then AES.UnZipDBFile(_local_remote_file)
                                End If
                                Application.DoEvents()
                            End If
                        End If

                        StatusBar1.Text = GetResstring("RESTORE_RUNNING", New String() {CStr(lItem.Tag).Trim & ".gsb"})
                        Application.DoEvents()

                        'NEU RESTORE
                        If _isremoteserver Then
                            ' Remote servers receive _lastbackfile, which is True only for the
                            ' final checked row.
                            _ERRORSTRING = M_RemoteBackup.Remote_Restore(_local_remote_file, CStr(ComboBox1.Text).Trim, ssqlconn, _serverint, _zdfile, True, True, _lastbackfile, "")
                        Else
                            SqlC = New SqlCommand
                            SqlC.CommandText = ""
                            ' The single-user preamble goes only into the first batch and the
                            ' multi-user suffix only into the last, so the database stays
                            ' exclusive through the whole chain.
                            If _countrecovery = 1 Then SqlC.CommandText = "USE [MASTER]" & vbNewLine & _
                            "ALTER DATABASE [" & CStr(ComboBox1.Text).Trim.Replace("]", "]]") & "] SET SINGLE_USER WITH ROLLBACK IMMEDIATE" & vbNewLine
                            SqlC.CommandText &= "RESTORE DATABASE [" & CStr(ComboBox1.Text).Trim.Replace("]", "]]") & "] FROM DISK =N'" & _local_remote_file.Replace("'", "''") & "' WITH " & _recovery
                            If _countrecovery = LV1.CheckedItems.Count Then SqlC.CommandText &= vbNewLine & _
                            "ALTER DATABASE [" & CStr(ComboBox1.Text).Trim.Replace("]", "]]") & "] SET MULTI_USER"
                            Select Case _serverint
                                Case 1
                                    SqlC.CommandTimeout = DB_CONN.TimeOut
                                Case 2
                                    SqlC.CommandTimeout = DB_CONN.TimeOut_1
                                Case 3
                                    SqlC.CommandTimeout = DB_CONN.TimeOut_2
                                Case 4
                                    SqlC.CommandTimeout = DB_CONN.TimeOut_3
                            End Select
                            SqlC.CommandType = System.Data.CommandType.Text
                            SqlC.Connection = ssqlconn
                            SqlC.ExecuteNonQuery()
                        End If
                        Try
                            If IO.File.Exists(_local_remote_file) Then IO.File.Delete(_local_remote_file)
                        Catch
                        End Try
                        Application.DoEvents()
                    Else
                        ' In file mode the Tag holds the full path that DirSearch found. That file
                        ' is copied straight to the temp path before its header is handled.
                        File.Copy(lItem.Tag.ToString.Trim, _local_remote_file)
                        hFile = M_FileHeader.ReadGSBHEADER(_local_remote_file)
                        If hFile.IS_GSB Then
                            M_FileHeader.WriteFileLessHeader(_local_remote_file)
                            If hFile.ISAES Then AES.DecryptFile(_local_remote_file, hFile.SNN)
                            If hFile.ISZIPPED Then AES.UnZipDBFile(_local_remote_file)
                        End If

                        StatusBar1.Text = GetResstring("RESTORE_RUNNING", New String() {IO.Path.GetFileName(lItem.Tag.ToString.Trim)})
                        Application.DoEvents()

                        'NEU RESTORE
                        If _isremoteserver Then
                            _ERRORSTRING = M_RemoteBackup.Remote_Restore(_local_remote_file, CStr(ComboBox1.Text).Trim, ssqlconn, _serverint, _zdfile, True, True, _lastbackfile, "")
                        Else
                            SqlC = New SqlCommand
                            SqlC.CommandText = ""
                            If _countrecovery = 1 Then SqlC.CommandText = "USE [MASTER]" & vbNewLine & _
                            "ALTER DATABASE [" & CStr(ComboBox1.Text).Trim.Replace("]", "]]") & "] SET SINGLE_USER WITH ROLLBACK IMMEDIATE" & vbNewLine
                            SqlC.CommandText &= "RESTORE DATABASE [" & CStr(ComboBox1.Text).Trim.Replace("]", "]]") & "] FROM DISK =N'" & _local_remote_file.Replace("'", "''") & "' WITH " & _recovery
                            If _countrecovery = LV1.CheckedItems.Count Then SqlC.CommandText &= vbNewLine & _
                            "ALTER DATABASE [" & CStr(ComboBox1.Text).Trim.Replace("]", "]]") & "] SET MULTI_USER"

                            Select Case _serverint
                                Case 1
                                    SqlC.CommandTimeout = DB_CONN.TimeOut
                                Case 2
                                    SqlC.CommandTimeout = DB_CONN.TimeOut_1
                                Case 3
                                    SqlC.CommandTimeout = DB_CONN.TimeOut_2
                                Case 4
                                    SqlC.CommandTimeout = DB_CONN.TimeOut_3
                            End Select
                            SqlC.CommandType = System.Data.CommandType.Text
                            SqlC.Connection = ssqlconn
                            SqlC.ExecuteNonQuery()
                        End If
                        Try
                            If IO.File.Exists(_local_remote_file) Then IO.File.Delete(_local_remote_file)
                        Catch
                        End Try
                        Application.DoEvents()
                    End If

                Next
            End If
            ' The connection is closed once all files are processed. An exception earlier skips
            ' this step, and the Catch block closes it instead.
            If ssqlconn.State <> ConnectionState.Closed Then
                ssqlconn.Close()
            End If
            If Not ssqlconn Is Nothing Then ssqlconn = Nothing

            Try
                ' Success is reported when no Remote_Restore call left an error text; local
                ' failures never get here because ExecuteNonQuery throws. Success is logged when
                ' RB_EE is 1 and mailed when RB_EM is 2.
                If _ERRORSTRING = "" Then
                    Select Case DB_CONN.RB_EE
                        Case 0
                        Case 1
                            WriteProt(PNAME, GetResstring("RESTORE_TRUE", New String() {CStr(ComboBox1.Text).Trim}), EventLogEntryType.Information)
                        Case 2
                    End Select
                    Select Case DB_CONN.RB_EM
                        Case 0
                        Case 1
                        Case 2
                            SMTPClient = New SmtpClient
                            SMTPClient.Timeout = 60000
                            SMTPClient.EnableSsl = DB_CONN.smtp_ssl
                            SMTPClient.Host = DB_CONN.smtp_server.Trim
                            If Not DB_CONN.smtp_port = 25 Then SMTPClient.Port = DB_CONN.smtp_port
                            If DB_CONN.smtp_user.Trim <> "" Then
                                Dim SMTPUSERINFO As New NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                                SMTPClient.Credentials = SMTPUSERINFO
                            End If
                            lmessage = New MailMessage
                            lmessage.From = New MailAddress(DB_CONN.smtp_absender.Trim)
                            If DB_CONN.smtp_empfaenger1.Trim <> "" Then lmessage.To.Add(New MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                            If DB_CONN.smtp_empfaenger2.Trim <> "" Then lmessage.To.Add(New MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                            lmessage.Subject = PNAME & GetResstring("MailSubject", New String() {SystemInformation.ComputerName.Trim})
                            lmessage.IsBodyHtml = False
                            lmessage.BodyEncoding = System.Text.Encoding.UTF8
                            lmessage.Body = GetResstring("Mail_nodirectanswer") & vbNewLine & vbNewLine
                            lmessage.Body &= GetResstring("RESTORE_TRUE", New String() {CStr(ComboBox1.Text).Trim})
                            SMTPClient.Send(lmessage)
                    End Select
                End If
                ' GoTo skips the failure reporting when the restore succeeded. Otherwise the
                ' failure is logged as Error and mailed when RB_EE or RB_EM is 1 or 2.
                If _ERRORSTRING = "" Then GoTo nexterror
                Select Case DB_CONN.RB_EE
                    Case 0
                    Case 1, 2
                        WriteProt(PNAME, GetResstring("RESTORE_FALSE", New String() {CStr(ComboBox1.Text).Trim}) & _ERRORSTRING, EventLogEntryType.Error)
                End Select
                Select Case DB_CONN.RB_EM
                    Case 0
                    Case 1, 2
                        SMTPClient = New SmtpClient
                        SMTPClient.Timeout = 60000
                        SMTPClient.EnableSsl = DB_CONN.smtp_ssl
                        SMTPClient.Host = DB_CONN.smtp_server.Trim
                        If Not DB_CONN.smtp_port = 25 Then SMTPClient.Port = DB_CONN.smtp_port
                        If DB_CONN.smtp_user.Trim <> "" Then
                            Dim SMTPUSERINFO As New NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                            SMTPClient.Credentials = SMTPUSERINFO
                        End If
                        lmessage = New MailMessage
                        lmessage.From = New MailAddress(DB_CONN.smtp_absender.Trim)
                        If DB_CONN.smtp_empfaenger1.Trim <> "" Then lmessage.To.Add(New MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                        If DB_CONN.smtp_empfaenger2.Trim <> "" Then lmessage.To.Add(New MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                        lmessage.Subject = PNAME & GetResstring("MailSubject", New String() {SystemInformation.ComputerName.Trim})
                        lmessage.IsBodyHtml = False
                        lmessage.BodyEncoding = System.Text.Encoding.UTF8
                        lmessage.Body = GetResstring("Mail_nodirectanswer") & vbNewLine & vbNewLine
                        lmessage.Body &= GetResstring("RESTORE_FALSE", New String() {CStr(ComboBox1.Text).Trim}) & _ERRORSTRING
                        SMTPClient.Send(lmessage)
                End Select
            Catch
            End Try
nexterror:
            Cursor.Current = Cursors.Default
            ' The final status text and message box depend only on _ERRORSTRING.
            If _ERRORSTRING = "" Then
                StatusBar1.Text = GetResstring("RESTORE_TRUE", New String() {CStr(ComboBox1.Text).Trim})
                MyMessagebox.Show(GetResstring("RESTORE_TRUE", New String() {CStr(ComboBox1.Text).Trim}), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                StatusBar1.Text = GetResstring("RESTORE_FALSE", New String() {CStr(ComboBox1.Text).Trim})
                MyMessagebox.Show(GetResstring("RESTORE_FALSE", New String() {CStr(ComboBox1.Text).Trim}) & vbNewLine & vbNewLine & _ERRORSTRING, PNAME, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End If
        Catch er As Exception
            ' Any exception in the restore path lands here. The failure is logged as Warning and
            ' mailed when the settings are 1 or 2. The current temp file is deleted even if the
            ' notification itself fails.
            Try
                Select Case DB_CONN.RB_EE
                    Case 0
                    Case 1, 2
                        WriteProt(PNAME, GetResstring("RESTORE_FALSE", New String() {CStr(ComboBox1.Text).Trim}) & vbNewLine & er.Message.Trim, EventLogEntryType.Warning)
                End Select
                Select Case DB_CONN.RB_EM
                    Case 0
                    Case 1, 2
                        SMTPClient = New SmtpClient
                        SMTPClient.Timeout = 60000
                        SMTPClient.EnableSsl = DB_CONN.smtp_ssl
                        SMTPClient.Host = DB_CONN.smtp_server.Trim
                        If Not DB_CONN.smtp_port = 25 Then SMTPClient.Port = DB_CONN.smtp_port
                        If DB_CONN.smtp_user.Trim <> "" Then
                            Dim SMTPUSERINFO As New NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                            SMTPClient.Credentials = SMTPUSERINFO
                        End If
                        lmessage = New MailMessage
                        lmessage.From = New MailAddress(DB_CONN.smtp_absender.Trim)
                        If DB_CONN.smtp_empfaenger1.Trim <> "" Then lmessage.To.Add(New MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                        If DB_CONN.smtp_empfaenger2.Trim <> "" Then lmessage.To.Add(New MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                        lmessage.Subject = PNAME & GetResstring("MailSubject", New String() {SystemInformation.ComputerName.Trim})
                        lmessage.IsBodyHtml = False
                        lmessage.BodyEncoding = System.Text.Encoding.UTF8
                        lmessage.Body = GetResstring("Mail_nodirectanswer") & vbNewLine & vbNewLine
                        lmessage.Body &= GetResstring("RESTORE_FALSE", New String() {CStr(ComboBox1.Text).Trim}) & vbNewLine & er.Message.Trim
                        SMTPClient.Send(lmessage)
                End Select
                Try
                    If File.Exists(_local_remote_file) Then File.Delete(_local_remote_file)
                Catch
                End Try
            Catch
                Try
                    If File.Exists(_local_remote_file) Then File.Delete(_local_remote_file)
                Catch
                End Try
            End Try
            Cursor.Current = Cursors.Default
            StatusBar1.Text = GetResstring("RESTORE_FALSE", New String() {CStr(ComboBox1.Text).Trim})
            MyMessagebox.Show(GetResstring("RESTORE_FALSE", New String() {CStr(ComboBox1.Text).Trim}) & vbNewLine & vbNewLine & Err.Description, PNAME, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            If Not SqlC Is Nothing Then SqlC = Nothing
            ' The exception may have come mid-download with SFTP still open, so it is closed here;
            ' errors while closing are ignored.
            Try
                If Not SFTP Is Nothing Then
                    If SFTP.Connected Then SFTP.Close()
                    SFTP = Nothing
                End If
            Catch
            End Try
            Try
                If Not ssqlconn Is Nothing Then ssqlconn.Close()
            Catch
            End Try
            If Not ssqlconn Is Nothing Then ssqlconn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Fills ComboBox1 with every database of slot Server (1 to 4) except tempdb. The names are
    ''' read through the ADO.NET "DataBases" schema collection and its database_name column. Items
    ''' are cleared first, so an unknown slot or a missing connection leaves the list empty. Errors
    ''' are shown in a message box.
    ''' </summary>
    Private Sub FillDBList(ByVal Server As Integer)
        Dim ssqlconn As SqlConnection
        Dim DBL As DataTable
        Try
            ComboBox1.Items.Clear()
            Select Case Server
                Case 1
                    ssqlconn = GETCONN()
                Case 2
                    ssqlconn = GETCONN_1()
                Case 3
                    ssqlconn = GETCONN_2()
                Case 4
                    ssqlconn = GETCONN_3()
                Case Else
                    Exit Sub
            End Select
            If ssqlconn Is Nothing Then Exit Sub
            DBL = ssqlconn.GetSchema("DataBases") ' get the table of all the databases
            For Each DBLRow As DataRow In DBL.Rows
                ' The name is trimmed and lower-cased before comparing, so tempdb is excluded
                ' whatever its casing.
                Select Case DBLRow("database_name").ToString.Trim.ToLower
                    Case "tempdb"
                    Case Else
                        ComboBox1.Items.Add(DBLRow("database_name"))
                End Select
            Next
            CLOSECONN(ssqlconn)
        Catch ex As Exception
            MyMessagebox.Show(Err.Description, "", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            CLOSECONN(ssqlconn)
            If Not DBL Is Nothing Then DBL = Nothing
        End Try

    End Sub

    Private Sub ButtonEsc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEsc.Click
        ' On Error Resume Next ignores any exception raised while the form closes.
        On Error Resume Next
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lets the user pick a .gsb file, starting in DB_CONN.BACKUPPATH. The path goes to LabelFile
    ''' for single-file restore. The database whose name equals the part of the file name before the
    ''' first "__" is then selected, which also relists LV1 through ComboBox1_SelectedIndexChanged.
    ''' </summary>
    Private Sub ButtonPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPath.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            OpenFileDialog1.InitialDirectory = DB_CONN.BACKUPPATH
            OpenFileDialog1.DefaultExt = CStr("gsb")
            OpenFileDialog1.Filter = PNAME & "-SQLExpress/MSDE Backup (*.gsb)|*.gsb"
            OpenFileDialog1.Title = GetResstring("DIALOG_FILE_TITEL")

            OpenFileDialog1.CheckFileExists = True
            OpenFileDialog1.CheckPathExists = True
            Cursor.Current = Cursors.Default
            ' Cancelling the dialog leaves LabelFile and the database selection as they were.
            If (OpenFileDialog1.ShowDialog(Me) <> Windows.Forms.DialogResult.OK) Then
                Exit Sub
            End If
            Cursor.Current = Cursors.WaitCursor
            LabelFile.Text = OpenFileDialog1.FileName.Trim
            Try
                ComboBox1.SelectedIndex = Me.GetComboIndex(IO.Path.GetFileNameWithoutExtension(LabelFile.Text).Split(New String() {"__"}, StringSplitOptions.None)(0).Trim, ComboBox1)
            Catch ex As Exception

            End Try
        Catch ex2 As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the index of the first item of c whose text equals Text, ignoring case and
    ''' surrounding spaces. It returns -1 when nothing matches or an item cannot be read as a
    ''' string. Items.IndexOf in Form2_Load, by contrast, needs an exact match.
    ''' </summary>
    Private Function GetComboIndex(ByVal Text As String, ByRef c As ComponentFactory.Krypton.Toolkit.KryptonComboBox) As Integer
        Try
            Dim python2 As Integer = -1
            For Each _string As Object In c.Items
                If CStr(_string).ToLower.Trim = Text.ToLower.Trim Then
                    python2 = c.Items.IndexOf(_string)
                    Exit For
                End If
            Next
            Return (python2)
        Catch ex As Exception
            Return (-1)
        End Try
    End Function
    ''' <summary>
    ''' Lists the backups of the chosen database in LV1, from the backup folder in file mode or from
    ''' the FTP or SFTP folder in ftp and both mode, ordered by SFILE: each full backup before its
    ''' differentials. Full rows are named by their ID, differential rows "SUB_" plus that ID.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Names As New List(Of String)
        Dim Files As New List(Of SFILE)
        Dim Server As String = ""
        Dim SDir As String
        ' Remote is True in "ftp" and "both" modes. It decides where names are listed from and
        ' what each row's Tag holds; ButtonRestore_Click reads the Tag back under the same test.
        Dim Remote As Boolean = DB_CONN.BACKUPMODE.ToLower.Trim = "ftp" Or DB_CONN.BACKUPMODE.ToLower.Trim = "both"
        Try
            LV1.Items.Clear()
            If ComboBox1.SelectedItem Is Nothing Then Exit Sub
            ' The checks run from RB_3 up to RB, so RB wins when several slots are checked,
            ' matching the RB-first order elsewhere. With no usable slot, Server stays blank and
            ' LV1 stays empty.
            If RB_3.Checked Then Server = DB_CONN.ServerName_3
            If RB_2.Checked Then Server = DB_CONN.ServerName_2
            If RB_1.Checked Then Server = DB_CONN.ServerName_1
            If RB.Checked Then Server = DB_CONN.ServerName
            If Server.Trim = "" Then Exit Sub
            Dim DBName As String = CStr(ComboBox1.SelectedItem).Trim
            Cursor.Current = Cursors.WaitCursor
            If Remote Then
                ' The remote folder follows the layout ButtonRestore_Click builds. e.g. FTP_DIR
                ' "/backup", server "HOST\INST" and database "Sales" with BackupOwnDir give
                ' "/backup/HOST@INST/Sales".
                SDir = DB_CONN.FTP_DIR & CStr(IIf(DB_CONN.FTP_DIR.Trim.EndsWith("/"), "", "/")).Trim & Server.Trim.Replace("\", "@")
                If DB_CONN.BackupOwnDir Then SDir &= "/" & DBName
                If DB_CONN.FTP_MODE = 2 Then
                    Dim SFTP As New SFTP_Class(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER, DB_CONN.FTP_PW)
                    SFTP.Connect()
                    For Each F As String In SFTP.GetFileList(SDir)
                        ' Each SFTP entry is split on "::". Only entries whose second part is "f"
                        ' are kept, and the first part becomes the name.
                        If F.Split(New String() {"::"}, StringSplitOptions.None)(1).Trim.ToLower = "f" Then Names.Add(F.Split(New String() {"::"}, StringSplitOptions.None)(0).Trim)
                    Next
                    SFTP.Close()
                Else
                    Dim FTPC As ftpclient = Nothing
                    FTPC = GETFTPS(FTPC)
                    ' For plain FTP, only entries with File set are kept. A Nothing listing leaves
                    ' Names empty.
                    Dim FD() As ftpclient.FTPDetaill = FTPC.directoryListDetail(SDir)
                    If FD IsNot Nothing Then
                        For Each D As ftpclient.FTPDetaill In FD
                            If D.File Then Names.Add(D.NameOnly)
                        Next
                    End If
                End If
            Else
                ' File mode searches the server's backup folder, narrowed to the database folder
                ' with BackupOwnDir, including all subfolders. Names then hold full paths.
                SDir = IO.Path.Combine(DB_CONN.BACKUPPATH, Server.Trim.Replace("\", "@"))
                If DB_CONN.BackupOwnDir Then SDir = IO.Path.Combine(SDir, DBName)
                Dim FL() As String = DirSearch(SDir, "*.gsb")
                If FL IsNot Nothing Then Names.AddRange(FL)
            End If
            ' Names look like <db>__FULL|DIFF__<id>__<yyyy-MM-dd HH-mm-ss>__.gsb.
            For Each N As String In Names
                ' Example: "Sales__DIFF__3__<stamp>__.gsb" splits into "Sales", "DIFF", "3", the
                ' timestamp and an empty last part. Names are skipped when they belong to another
                ' database or another kind, or have a non-numeric id or an unparsable timestamp.
                Dim P() As String = IO.Path.GetFileNameWithoutExtension(N).Split(New String() {"__"}, StringSplitOptions.None)
                Dim D As Date
                If P.Length > 3 AndAlso P(0).Trim.ToLower = DBName.ToLower AndAlso (P(1).ToUpper = "FULL" Or P(1).ToUpper = "DIFF") AndAlso IsNumeric(P(2)) AndAlso
                    Date.TryParseExact(P(3).Trim, "yyyy-MM-dd HH-mm-ss", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, D) Then
                    Files.Add(New SFILE(CInt(P(2)), P(1).ToUpper = "DIFF", D, N))
                End If
            Next
            ' SFILE.CompareTo groups rows by id, puts the FULL row before its DIFF rows and orders
            ' the DIFF rows by time. ButtonRestore_Click gives RECOVERY to the last checked row,
            ' so this order decides which file finishes the restore.
            Files.Sort()
            For Each S As SFILE In Files
                Dim L As ListViewItem = LV1.Items.Add(IO.Path.GetFileName(S.File))
                ' LV1_ItemCheck parses this "dd.MM.yyyy HH:mm:ss" text back by fixed character
                ' positions, so both places must change together.
                Dim DS As String = S.Datum.ToString("dd.MM.yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
                ' FULL rows are named by their id and DIFF rows by "SUB_" plus the id;
                ' LV1_ItemCheck pairs rows by this name. ImageIndex 0 or 1 marks the kind, and
                ' ButtonRestore_Click counts it.
                L.Name = CStr(IIf(S.Neben, "SUB_", "")) & S.Nr.ToString
                L.ImageIndex = CInt(IIf(S.Neben, 1, 0))
                L.SubItems.Add(S.Nr.ToString)
                ' Column 2 holds the FULL date and column 3 the DIFF date, so exactly one of them
                ' is filled per row.
                L.SubItems.Add(CStr(IIf(S.Neben, "", DS)))
                L.SubItems.Add(CStr(IIf(S.Neben, DS, "")))
                ' In remote modes the Tag is the name without extension, and ButtonRestore_Click
                ' adds the folder and ".gsb" again. In file mode it is the full local path.
                L.Tag = IIf(Remote, IO.Path.GetFileNameWithoutExtension(S.File), S.File)
            Next
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MyMessagebox.Show(Err.Description, "", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Collects every file matching Pattern (default "*.*") in sDir and its subfolders at any depth
    ''' into the Static arrList, which persists across recursive calls. A top-level call resets the
    ''' list and adds sDir's own files. Each level adds its subfolders' files, then recurses with
    ''' FirstDummy True, so no folder's files are added twice. e.g. a.gsb, sub\b.gsb, sub\deep\c.gsb
    ''' give a, b, c. Returns Nothing when nothing matches or the top-level call fails.
    ''' </summary>
    Public Function DirSearch(ByVal sDir As String, Optional ByVal Pattern As String = "", Optional ByVal FirstDummy As Boolean = False) As String()
        Static arrList() As String
        If Not FirstDummy Then
            arrList = Nothing
        End If
        Dim d As String
        Try
            Dim f As String

            If Not FirstDummy Then
                ' Liste der Dateien
                For Each f In Directory.GetFiles(sDir, IIf(Pattern = "", "*.*", Pattern))
                    If arrList Is Nothing Then
                        ' The array grows by one slot per file and keeps the earlier entries.
                        ReDim arrList(0)
                    Else
                        ReDim Preserve arrList(UBound(arrList) + 1)
                    End If
                    arrList.SetValue(f, UBound(arrList))
                Next
            End If

            For Each d In Directory.GetDirectories(sDir)
                For Each f In Directory.GetFiles(d, IIf(Pattern = "", "*.*", Pattern))
                    If arrList Is Nothing Then
                        ReDim arrList(0)
                    Else
                        ReDim Preserve arrList(UBound(arrList) + 1)
                    End If
                    arrList.SetValue(f, UBound(arrList))
                Next
                ' The return value is ignored, because the recursive call adds its files to the
                ' shared static array directly.
                DirSearch(d, IIf(Pattern = "", "*.*", Pattern), True)
            Next

            Return arrList
        Catch ex As Exception
            Return (Nothing)
        End Try
    End Function


    ''' <summary>
    ''' One parsed backup name. Nr is the numeric id, Neben is True for DIFF, Datum is the
    ''' timestamp, and File is the name or path as listed.
    ''' </summary>
    Public Structure SFILE : Implements IComparable
        Public Nr As Integer
        Public Neben As Boolean
        Public Datum As DateTime
        Public File As String

        Public Sub New(ByVal Nr As Integer, ByVal Neben As Boolean, ByVal Datum As DateTime, ByVal File As String)
            Me.Nr = Nr
            Me.Neben = Neben
            Me.Datum = Datum
            Me.File = File
        End Sub

        ''' <summary>
        ''' Each CompareTo call yields -1, 0 or 1, and the weights let the id decide first, then the
        ''' kind (FULL before DIFF), then the time. Example: id 3 FULL against id 3 DIFF gives -100
        ''' plus or minus 1, so FULL sorts first. Id 2 against id 3 stays at or below -9899 whatever
        ''' follows. Comparing with anything but an SFILE throws.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            If Not TypeOf obj Is SFILE Then Throw New _
            ArgumentException("Objekt-Vergleich ist fehlgeschlagen.")

            Dim c As Integer
            Dim tmp As SFILE

            tmp = CType(obj, SFILE)

            c = 10000 * Me.Nr.CompareTo(tmp.Nr)
            c += 100 * Me.Neben.CompareTo(tmp.Neben)
            c += Me.Datum.CompareTo(tmp.Datum)

            Return c
        End Function
    End Structure

    ''' <summary>
    ''' Runs before LV1 applies the new check state. Checking a row unchecks every other row, then
    ''' checks the rows of the same chain. For a FULL row that means the FULL rows with its name.
    ''' For a DIFF row it means its FULL row plus every DIFF row of that id dated no later than the
    ''' clicked one. CheckBox1, ButtonPath and LabelFile stay disabled while rows are checked,
    ''' because the list restore ignores them.
    ''' </summary>
    Private Sub LV1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LV1.ItemCheck
        ' Setting Checked on other rows raises ItemCheck again, and this Static flag makes those
        ' nested calls return at once. It is cleared on every exit path, including the Catch
        ' block.
        Static inCheck As Boolean
        Dim lDate1 As Date
        Dim lDate3 As Date
        Dim lItem As ListViewItem
        Try
            If inCheck Then Exit Sub
            inCheck = True

            If e.NewValue = CheckState.Checked Then
                '  Den Akt. Wert aus der Klm2 lesen
                lDate1 = New Date(1900, 1, 1)
                ' The clicked row's date comes from column 2 (FULL) or column 3 (DIFF). It is
                ' parsed by position: day at 0, month at 3, year at 6, hour at 11, minute at 14,
                ' second at 17. The value set above stays as a marker when both columns are blank.
                If CStr(CType(sender, ListView).Items(e.Index).SubItems(2).Text).Trim <> "" Then
                    lDate1 = New Date(CStr(CType(sender, ListView).Items(e.Index).SubItems(2).Text).Trim.Substring(6, 4), CStr(CType(sender, ListView).Items(e.Index).SubItems(2).Text).Trim.Substring(3, 2), CStr(CType(sender, ListView).Items(e.Index).SubItems(2).Text).Trim.Substring(0, 2), CStr(CType(sender, ListView).Items(e.Index).SubItems(2).Text).Trim.Substring(11, 2), CStr(CType(sender, ListView).Items(e.Index).SubItems(2).Text).Trim.Substring(14, 2), CStr(CType(sender, ListView).Items(e.Index).SubItems(2).Text).Trim.Substring(17, 2))
                ElseIf Not CStr(CType(sender, ListView).Items(e.Index).SubItems(3).Text.Trim) = "" Then
                    lDate1 = New Date(CStr(CType(sender, ListView).Items(e.Index).SubItems(3).Text).Trim.Substring(6, 4), CStr(CType(sender, ListView).Items(e.Index).SubItems(3).Text).Trim.Substring(3, 2), CStr(CType(sender, ListView).Items(e.Index).SubItems(3).Text).Trim.Substring(0, 2), CStr(CType(sender, ListView).Items(e.Index).SubItems(3).Text).Trim.Substring(11, 2), CStr(CType(sender, ListView).Items(e.Index).SubItems(3).Text).Trim.Substring(14, 2), CStr(CType(sender, ListView).Items(e.Index).SubItems(3).Text).Trim.Substring(17, 2))
                End If

                ' A row without any date only updates the enabled state. CheckedItems.Count does
                ' not yet include the pending change.
                If lDate1 = New Date(1900, 1, 1) Then
                    ' Gibt kein aktuelles Datum.
                    If CType(sender, ListView).CheckedItems.Count = 0 Then
                        CheckBox1.Enabled = True
                        ButtonPath.Enabled = True
                        LabelFile.Enabled = True
                    Else
                        CheckBox1.Enabled = False
                        ButtonPath.Enabled = False
                        LabelFile.Enabled = False
                    End If

                    inCheck = False

                    Exit Sub
                End If
                For Each lItem In CType(sender, ListView).Items
                    If Not lItem.Index = e.Index Then
                        lItem.Checked = False
                    End If

                    ' The rows that match are the clicked row itself, rows sharing its name, and,
                    ' for a clicked DIFF row such as "SUB_5", the FULL row "5". DIFF rows of other
                    ' ids never match.
                    If lItem.Name = CType(sender, ListView).Items(e.Index).Name Or "SUB_" & lItem.Name = CType(sender, ListView).Items(e.Index).Name Then
                        lDate3 = New Date(2222, 1, 1)

                        If Not CStr(lItem.SubItems(2).Text) = "" Then
                            lItem.Checked = True

                        ElseIf Not CStr(CType(sender, ListView).Items(e.Index).SubItems(3).Text.Trim) = "" Then
                            ' Aktuelles Datum aus der Sub lesen.
                            lDate3 = New Date(CStr(lItem.SubItems(3).Text.Trim).Substring(6, 4), CStr(lItem.SubItems(3).Text.Trim).Substring(3, 2), CStr(lItem.SubItems(3).Text.Trim).Substring(0, 2), CStr(lItem.SubItems(3).Text.Trim).Substring(11, 2), CStr(lItem.SubItems(3).Text.Trim).Substring(14, 2), CStr(lItem.SubItems(3).Text.Trim).Substring(17, 2))

                            ' Only DIFF rows no later than the clicked one join the chain, so the
                            ' restore stops at the chosen point and later DIFF rows stay
                            ' unchecked.
                            If lDate3 <= lDate1 Then lItem.Checked = True
                        End If
                    End If
                Next

                ' The enabled state follows the count of checked rows as it stands before the
                ' pending change is applied.
                If CType(sender, ListView).CheckedItems.Count = 0 Then
                    CheckBox1.Enabled = True
                    ButtonPath.Enabled = True
                    LabelFile.Enabled = True
                Else
                    CheckBox1.Enabled = False
                    ButtonPath.Enabled = False
                    LabelFile.Enabled = False
                End If

                inCheck = False
                Exit Sub
            Else
                ' When a row is unchecked, the single-file controls come back if nothing was
                ' checked or if this row is the only checked one. Other rows of the chain stay
                ' checked.
                If CType(sender, ListView).CheckedItems.Count = 0 Or _
                  (e.CurrentValue = CheckState.Checked And CType(sender, ListView).CheckedItems.Count = 1 And e.NewValue = CheckState.Unchecked) Then
                    CheckBox1.Enabled = True
                    ButtonPath.Enabled = True
                    LabelFile.Enabled = True
                Else
                    CheckBox1.Enabled = False
                    ButtonPath.Enabled = False
                    LabelFile.Enabled = False
                End If

                inCheck = False
            End If
        Catch
            ' On any error the single-file controls are re-enabled and the guard is cleared, so
            ' later clicks still run.
            CheckBox1.Enabled = True
            ButtonPath.Enabled = True
            LabelFile.Enabled = True
            inCheck = False
        End Try
    End Sub

    ''' <summary>
    ''' Fires both for the slot that loses the check and for the one that gains it. Unless
    ''' Form2_Load has set FillCombo, each call reloads ComboBox1 for the first checked slot and
    ''' clears LV1.
    ''' </summary>
    Private Sub RB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB.CheckedChanged, RB_1.CheckedChanged, RB_2.CheckedChanged, RB_3.CheckedChanged
        Try
            If FillCombo Then Exit Sub
            Dim servbutton As Integer = -1
            If RB.Checked And servbutton = -1 Then servbutton = 1
            If RB_1.Checked And servbutton = -1 Then servbutton = 2
            If RB_2.Checked And servbutton = -1 Then servbutton = 3
            If RB_3.Checked And servbutton = -1 Then servbutton = 4

            ' With no slot checked, servbutton is -1, so FillDBList only empties ComboBox1.
            FillDBList(servbutton)
            LV1.Items.Clear()
        Catch ex As Exception

        End Try
    End Sub
End Class
