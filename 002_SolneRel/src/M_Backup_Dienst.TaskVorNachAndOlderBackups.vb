' Runs the configured external programs before and after a backup and deletes backup files whose
' retention period has passed, either in a local folder or on an FTP or SFTP server. The two task
' functions append a localized result message to the caller's string and return 1 on timeout or
' error, otherwise 0. Each cleanup routine lists files and reads a type tag and a date from each
' file name. It deletes a file once that date plus DB_CONN.Aufbewahrung days is not later than the
' current time. FTP_MODE 2 uses SFTP_Class and any other mode uses the ftpclient from GETFTPS;
' errors on one file are swallowed so the loop continues.
Imports System.IO
Partial Module M_Backup_Dienst
    ''' <summary>
    ''' Starts DB_CONN.TaskVor with its trimmed arguments and waits at most TaskVorWait minutes. F
    ''' is ByRef, so the appended message reaches the caller. The function result is only set to 1
    ''' on timeout or exception, so a process that exits in time yields the Integer default 0; the
    ''' exit code itself is ignored.
    ''' </summary>
    Private Function TaskVor_Dienst(ByRef F As String) As Integer
        Try
            Using UpdateProcess As New Process()
                Dim startInfo As New ProcessStartInfo()
                startInfo.FileName = DB_CONN.TaskVor.Trim
                startInfo.Arguments = DB_CONN.TaskVorArg.Trim
                UpdateProcess.StartInfo = startInfo
                UpdateProcess.Start()
                ' Minutes are converted to milliseconds, e.g. TaskVorWait 5 gives 300000 ms; with
                ' 0 the call only checks whether the process has already exited.
                If UpdateProcess.WaitForExit(DB_CONN.TaskVorWait * 60000) Then
                    F &= GetResstring("db_taskvor_yes", {UpdateProcess.StartInfo.FileName})
                Else
                    F &= GetResstring("db_taskvor_no", {UpdateProcess.StartInfo.FileName, DB_CONN.TaskVorWait.ToString.Trim})
                    TaskVor_Dienst = 1
                    ' HasExited is checked again because the process may end just after the wait
                    ' times out. CloseMainWindow returns False when there is no main window to
                    ' close, and only then is the process killed.
                    If Not UpdateProcess.HasExited Then
                        If Not UpdateProcess.CloseMainWindow Then
                            UpdateProcess.Kill()
                        End If
                    End If
                End If
            End Using
        Catch ex As Exception
            ' Entering the Catch fills the VB Err object, so Err.Description carries the exception
            ' message shown to the caller.
            F &= GetResstring("db_taskvor_error") & vbNewLine & Err.Description
            TaskVor_Dienst = 1
        End Try
    End Function
    ''' <summary>
    ''' Same flow as TaskVor_Dienst, but it uses the TaskNach settings and its own message keys: 0
    ''' when the program exits in time, 1 on timeout or error.
    ''' </summary>
    Private Function TaskNach_Dienst(ByRef F As String) As Integer
        Try
            Using UpdateProcess As New Process()
                Dim startInfo As New ProcessStartInfo()
                startInfo.FileName = DB_CONN.TaskNach.Trim
                startInfo.Arguments = DB_CONN.TaskNachArg.Trim
                UpdateProcess.StartInfo = startInfo
                UpdateProcess.Start()
                If UpdateProcess.WaitForExit(DB_CONN.TaskNachWait * 60000) Then
                    F &= GetResstring("db_tasknach_yes", {UpdateProcess.StartInfo.FileName})
                Else
                    F &= GetResstring("db_tasknach_no", {UpdateProcess.StartInfo.FileName, DB_CONN.TaskNachWait.ToString.Trim})
                    TaskNach_Dienst = 1
                    If Not UpdateProcess.HasExited Then
                        If Not UpdateProcess.CloseMainWindow Then
                            UpdateProcess.Kill()
                        End If
                    End If
                End If
            End Using
        Catch ex As Exception
            F &= "Fehler beim Ausführen des Tasks nach der Sicherung: " & vbNewLine & Err.Description
            TaskNach_Dienst = 1
        End Try
    End Function

    ''' <summary>
    ''' Deletes remote archives whose names start with "ZD_", after their retention period. The
    ''' listing is first collected into F, and the dates are checked only in a second pass.
    ''' </summary>
    Private Sub DelOlderGSA_DienstFTP(ByVal Path As String)
        Dim ft() As ftpclient.FTPDetaill
        Dim flist As ArrayList
        Dim I As Integer
        ' The current time is read once, so every file in this run is compared against the same
        ' instant.
        Dim ici As DateTime = DateTime.Now
        Dim F As FTP_F()
        Dim sf As SFTP_Class = Nothing
        Try
            ' In mode 2 the listing entries are strings of the form "name::type"; every other mode
            ' reads structured entries from ftpclient.
            If DB_CONN.FTP_MODE = 2 Then
                sf = New SFTP_Class(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER, DB_CONN.FTP_PW)
                If Not sf.Connected Then
                    sf.Connect()
                End If
                flist = sf.GetFileList(Path)

                For Each file As String In flist
                    ' The name must not be empty or a "." or ".." directory entry. The type part
                    ' must be "f", so directories are never collected. An entry without "::"
                    ' throws at index 1 and ends the listing through the outer Catch.
                    If file.Split({"::"}, StringSplitOptions.None)(0).Trim <> "" Then
                        If file.Split({"::"}, StringSplitOptions.None)(0).Trim <> "." And file.Split({"::"}, StringSplitOptions.None)(0).Trim <> ".." Then
                            If file.Split({"::"}, StringSplitOptions.None)(1).Trim.ToLower = "f" Then
                                ' The array stays Nothing until the first file and then grows by
                                ' one slot per file, which is why the later loop checks it for
                                ' Nothing.
                                If F Is Nothing Then ReDim F(0) Else ReDim Preserve F(F.GetUpperBound(0) + 1)
                                With F(F.GetUpperBound(0))
                                    ' Replace removes ".zip" anywhere in the name, not only at the
                                    ' end.
                                    .NAMEWITHOUTEXT = file.Split({"::"}, StringSplitOptions.None)(0).Trim.Replace(".zip", "")
                                    .NAME = file.Split({"::"}, StringSplitOptions.None)(0).Trim
                                    ' A slash is added only when Path lacks one, e.g. "/backup"
                                    ' and "a.zip" give "/backup/a.zip".
                                    .PATH = Path & IIf(Path.EndsWith("/"), "", "/") & file.Split({"::"}, StringSplitOptions.None)(0).Trim
                                End With
                            End If
                        End If
                    End If
                Next
                If Not F Is Nothing Then
                    For I = 0 To F.GetUpperBound(0)
                        Try
                            With F(I)
                                Dim ci As String = F(I).NAMEWITHOUTEXT
                                ' Part 0 split on "_" must equal "ZD" in any case. The first 10
                                ' characters of part 1 are read by CCDATE as the backup date. With
                                ' Aufbewahrung 7, a file is deleted once its date plus 7 days is
                                ' at or before ici. Because And evaluates both sides, the date is
                                ' parsed even for non-ZD names. A name without "_" or with a bad
                                ' date throws and is skipped by the inner Catch.
                                If (CCDATE(Left(ci.Split({"_"}, StringSplitOptions.None)(1).Trim, 10))).AddDays(DB_CONN.Aufbewahrung) <= ici And ci.Split({"_"}, StringSplitOptions.None)(0).Trim.ToUpper = "ZD" Then
                                    ' The existence check skips files already gone since the
                                    ' listing was taken.
                                    If sf.FileExist(F(I).PATH) Then sf.FileDelete(F(I).PATH)
                                End If
                            End With
                        Catch ex As Exception

                        End Try
                    Next
                End If
                ' The connection is closed here on success. The outer Catch repeats this, so it is
                ' also closed when listing or connecting fails partway.
                If Not sf Is Nothing Then
                    If sf.Connected Then
                        sf.Close()
                        If Not sf Is Nothing Then sf = Nothing
                    End If
                End If
            Else
                ' GETFTPS is called with Nothing to obtain the client, and its detailed listing
                ' supplies ready-made name fields.
                Dim fs As ftpclient = Nothing
                fs = GETFTPS(fs)
                ft = fs.directoryListDetail(Path)
                For Each ftp As ftpclient.FTPDetaill In ft
                    ' Only entries flagged as files are kept. The full Name is stored as PATH and
                    ' later passed to FtpDelete.
                    If ftp.File Then
                        If F Is Nothing Then ReDim F(0) Else ReDim Preserve F(F.GetUpperBound(0) + 1)
                        F(F.GetUpperBound(0)).NAMEWITHOUTEXT = ftp.NAMEWITHOUTEXT
                        F(F.GetUpperBound(0)).NAME = ftp.NameOnly
                        F(F.GetUpperBound(0)).PATH = ftp.Name

                    End If
                Next
                If Not F Is Nothing Then
                    For I = 0 To F.GetUpperBound(0)
                        Try
                            With F(I)
                                Dim ci As String = F(I).NAMEWITHOUTEXT
                                ' Same "ZD" and date rule as the SFTP branch. The client is
                                ' fetched again through GETFTPS before each deletion.
                                If (CCDATE(Left(ci.Split({"_"}, StringSplitOptions.None)(1).Trim, 10))).AddDays(DB_CONN.Aufbewahrung) <= ici And ci.Split({"_"}, StringSplitOptions.None)(0).Trim.ToUpper = "ZD" Then
                                    fs = GETFTPS(fs)
                                    fs.FtpDelete(F(I).PATH)
                                End If
                            End With
                        Catch ex As Exception

                        End Try
                    Next
                End If
            End If
        Catch ex As Exception
            If Not sf Is Nothing Then
                If sf.Connected Then
                    sf.Close()
                    If Not sf Is Nothing Then sf = Nothing
                End If
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Local counterpart of the "ZD_" cleanup. Directory.GetFiles lists only the top level of Path,
    ''' so subfolders are untouched. Any extension is removed before parsing. A missing or
    ''' unreadable folder is swallowed by the outer Catch.
    ''' </summary>
    Private Sub DelOlderGSA_Dienst(ByVal Path As String)
        Dim I As Integer
        Dim ici As DateTime = DateTime.Now
        Dim filename As String
        Try
            Dim FLIST() As String = Directory.GetFiles(Path)
            If Not FLIST Is Nothing Then
                For I = 0 To FLIST.GetUpperBound(0)
                    Try
                        filename = FLIST(I)
                        Dim fname As String = System.IO.Path.GetFileNameWithoutExtension(FLIST(I))
                        ' Same rule as the FTP version: part 0 "ZD" and part 1 holding the date in
                        ' its first 10 characters, plus Aufbewahrung days compared with ici.
                        If (CCDATE(Left(fname.Split({"_"}, StringSplitOptions.None)(1).Trim, 10))).AddDays(DB_CONN.Aufbewahrung) <= ici And fname.Split({"_"}, StringSplitOptions.None)(0).Trim.ToUpper = "ZD" Then
                            File.Delete(filename)
                        End If
                    Catch ex As Exception

                    End Try
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Deletes expired full backups of one database on the FTP or SFTP server. Names are split on a
    ''' double underscore into database, type, id and date. For each matching full backup,
    ''' DelSameIDBackups_DienstFTP is called with its id before the full file itself is removed.
    ''' </summary>
    Private Sub DelOlderFullBackups_DienstFTP(ByVal Path As String, ByVal DBNAME As String)
        Dim ft() As ftpclient.FTPDetaill
        Dim flist As ArrayList
        Dim I As Integer
        Dim ici As DateTime = DateTime.Now
        Dim F As FTP_F()
        Dim id As Integer
        Dim sf As SFTP_Class = Nothing
        Try
            If DB_CONN.FTP_MODE = 2 Then
                sf = New SFTP_Class(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER, DB_CONN.FTP_PW)
                If Not sf.Connected Then
                    sf.Connect()
                End If
                flist = sf.GetFileList(Path)

                For Each file As String In flist
                    If file.Split({"::"}, StringSplitOptions.None)(0).Trim <> "" Then
                        If file.Split({"::"}, StringSplitOptions.None)(0).Trim <> "." And file.Split({"::"}, StringSplitOptions.None)(0).Trim <> ".." Then
                            If file.Split({"::"}, StringSplitOptions.None)(1).Trim.ToLower = "f" Then
                                If F Is Nothing Then ReDim F(0) Else ReDim Preserve F(F.GetUpperBound(0) + 1)
                                ' In SFTP mode ".gsb" is removed from the name before the parts
                                ' are read.
                                F(F.GetUpperBound(0)).NAMEWITHOUTEXT = file.Split({"::"}, StringSplitOptions.None)(0).Trim.Replace(".gsb", "")
                                F(F.GetUpperBound(0)).NAME = file.Split({"::"}, StringSplitOptions.None)(0).Trim
                                F(F.GetUpperBound(0)).PATH = Path & IIf(Path.EndsWith("/"), "", "/") & file.Split({"::"}, StringSplitOptions.None)(0).Trim

                            End If
                        End If
                    End If
                Next
                If F IsNot Nothing Then
                    For I = 0 To F.GetUpperBound(0)
                        Try
                            With F(I)
                                ' The database name is compared trimmed and case-insensitive, e.g.
                                ' DBNAME "Sales" matches "sales__FULL__12__…". The id part is then
                                ' 12, and the first 10 characters of part 3 are the date.
                                If DBNAME.Trim.ToLower = F(I).NAMEWITHOUTEXT.Split({"__"}, StringSplitOptions.None)(0).Trim.ToLower Then
                                    If (CCDATE(Left(F(I).NAMEWITHOUTEXT.Split({"__"}, StringSplitOptions.None)(3).Trim, 10))).AddDays(DB_CONN.Aufbewahrung) <= ici And F(I).NAMEWITHOUTEXT.Split({"__"}, StringSplitOptions.None)(1).Trim.ToUpper = "FULL" Then
                                        Try
                                            ' The id part is converted implicitly to Integer. If
                                            ' it is not numeric, the conversion throws into the
                                            ' inner Catch and skips only the call for same-id
                                            ' files. The full backup below is still deleted.
                                            id = F(I).NAMEWITHOUTEXT.Split({"__"}, StringSplitOptions.None)(2).Trim
                                            ' Files that share this id are cleaned up first. If
                                            ' that fails, the full backup is still deleted.
                                            DelSameIDBackups_DienstFTP(Path, DBNAME, id)
                                        Catch ex As Exception

                                        End Try
                                        If sf.FileExist(F(I).PATH) Then sf.FileDelete(F(I).PATH)
                                    End If
                                End If
                            End With
                        Catch ex As Exception

                        End Try
                    Next
                End If
                If Not sf Is Nothing Then
                    If sf.Connected Then
                        sf.Close()
                        If Not sf Is Nothing Then sf = Nothing
                    End If
                End If
            Else
                Dim fs As ftpclient = Nothing
                fs = GETFTPS(fs)
                ft = fs.directoryListDetail(Path)
                For Each ftp As ftpclient.FTPDetaill In ft
                    If ftp.File Then
                        If F Is Nothing Then ReDim F(0) Else ReDim Preserve F(F.GetUpperBound(0) + 1)
                        F(F.GetUpperBound(0)).NAMEWITHOUTEXT = ftp.NAMEWITHOUTEXT
                        F(F.GetUpperBound(0)).NAME = ftp.NameOnly
                        F(F.GetUpperBound(0)).PATH = ftp.Name

                    End If
                Next

                If Not F Is Nothing Then
                    For I = 0 To F.GetUpperBound(0)
                        Try
                            With F(I)
                                If DBNAME.Trim.ToLower = F(I).NAMEWITHOUTEXT.Split({"__"}, StringSplitOptions.None)(0).Trim.ToLower Then
                                    ' Same database, "FULL" and date rule as the SFTP branch,
                                    ' applied to names from the ftpclient listing.
                                    If (CCDATE(Left(F(I).NAMEWITHOUTEXT.Split({"__"}, StringSplitOptions.None)(3).Trim, 10))).AddDays(DB_CONN.Aufbewahrung) <= ici And F(I).NAMEWITHOUTEXT.Split({"__"}, StringSplitOptions.None)(1).Trim.ToUpper = "FULL" Then
                                        Try
                                            id = F(I).NAMEWITHOUTEXT.Split({"__"}, StringSplitOptions.None)(2).Trim
                                            DelSameIDBackups_DienstFTP(Path, DBNAME, id)
                                        Catch ex As Exception

                                        End Try
                                        fs = GETFTPS(fs)
                                        fs.FtpDelete(F(I).PATH)
                                    End If
                                End If
                            End With
                        Catch ex As Exception

                        End Try
                    Next
                End If
            End If
        Catch ex As Exception
            If Not sf Is Nothing Then
                If sf.Connected Then
                    sf.Close()
                    If Not sf Is Nothing Then sf = Nothing
                End If
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Local counterpart of the full-backup cleanup. It lists the top level of Path, handles the
    ''' same-id files through DelSameIDBackups_Dienst, and then deletes the full file. A failure on
    ''' one file only skips that file.
    ''' </summary>
    Private Sub DelOlderFullBackups_Dienst(ByVal Path As String, ByVal DBNAME As String)
        Dim I As Integer
        Dim ici As DateTime = DateTime.Now
        Dim filename As String
        Dim MyID As Integer
        Try
            Dim FLIST() As String = Directory.GetFiles(Path)
            If Not FLIST Is Nothing Then
                For I = 0 To FLIST.GetUpperBound(0)
                    Try
                        filename = FLIST(I)
                        If DBNAME.Trim.ToLower = System.IO.Path.GetFileNameWithoutExtension(FLIST(I)).Split({"__"}, StringSplitOptions.None)(0).Trim.ToLower Then
                            ' Parts 1 to 3 are split from the bare file name without extension.
                            ' Left(…, 10) keeps only the date of part 3.
                            If (CCDATE(Left(System.IO.Path.GetFileNameWithoutExtension(FLIST(I)).Split({"__"}, StringSplitOptions.None)(3).Trim, 10))).AddDays(DB_CONN.Aufbewahrung) <= ici And System.IO.Path.GetFileNameWithoutExtension(FLIST(I)).Split({"__"}, StringSplitOptions.None)(1).Trim.ToUpper = "FULL" Then
                                Try
                                    ' A non-numeric id throws here and skips only the same-id
                                    ' cleanup, not the deletion of the full backup.
                                    MyID = System.IO.Path.GetFileNameWithoutExtension(FLIST(I)).Split({"__"}, StringSplitOptions.None)(2).Trim
                                    DelSameIDBackups_Dienst(Path, DBNAME, MyID)
                                Catch ex As Exception

                                End Try
                                ' The full backup is deleted last, after the files that share its
                                ' id were handled.
                                File.Delete(filename)
                            End If
                        End If
                    Catch ex As Exception
                    End Try

                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
End Module
