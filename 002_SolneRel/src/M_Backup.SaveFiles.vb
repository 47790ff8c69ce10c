' Builds a timestamped zip archive of the configured extra paths, optionally uploads it over SFTP
' or FTP, and reports progress and the outcome through the main form's status strip. saveFiles
' picks the output folder from the backup mode and adds each path to a ZipFile. AddProgressHandler
' and SaveProgressHandler are hooked to that archive; they look up the open "Form1" and drive its
' second progress bar and labels while entries are added and written. The finished archive goes to
' SFTP_Class when FTP_MODE is 2, or otherwise to the ftpclient returned by GETFTPS, and the local
' copy is then deleted. The size helpers format byte counts for the status text.
Imports System.IO
Imports System.Net.Sockets
Imports Ionic.Zip

Partial Module M_Backup
    ''' <summary>
    ''' Appends its messages to the caller's F, separated by CrLf, and returns 0 on success or 5
    ''' once any exception is caught. An error while building the archive sets 5 but does not stop
    ''' the upload steps that follow.
    ''' </summary>
    Public Function saveFiles(ByRef F As String, ByRef f1 As Form1) As Integer
        Dim tmppath As String
        Dim ftpcon As ftpclient
        Dim PB1 As ToolStripProgressBar = f1.ToolStripProgressBar1
        Dim PB2 As ToolStripProgressBar = f1.ToolStripProgressBar2
        Dim sx As Integer
        Dim TZ1_LBL As ToolStripLabel = f1.ToolStripStatusLabel1
        Dim TZ2_LBL As ToolStripLabel = f1.ToolStripStatusLabel2
        Dim TZ3_LBL As ToolStripLabel = f1.ToolStripStatusLabel3

        sx = 0
        Dim AllFiles As String = ""
        Dim fnamex As String = ""
        Dim locpath As String = ""
        Dim ftppath As String = ""
        ' In "ftp" and "both" modes the archive is staged under Z_ServerDirSource\PNAME so it can
        ' be uploaded. Other modes write it straight to BACKUPPATH. The mode test ignores case and
        ' surrounding spaces.
        If DB_CONN.BACKUPMODE.ToLower.Trim = "ftp" Or DB_CONN.BACKUPMODE.ToLower.Trim = "both" Then
            locpath = M_Functions.Z_ServerDirSource
            locpath = Path.Combine(locpath, PNAME)
        Else
            locpath = DB_CONN.BACKUPPATH
        End If
        ' The same "ZusatzDir" subfolder is created again on the remote side further down when
        ' BackupOwnDir is set.
        If DB_CONN.BackupOwnDir Then
            locpath = Path.Combine(locpath, "ZusatzDir")
        End If
        ' CreateDirectory builds any missing parent folders, so the staging chain does not have to
        ' exist beforehand.
        If Not Directory.Exists(locpath) Then Directory.CreateDirectory(locpath)

        'Backup
        fnamex = locpath
        Dim FileWork As String = "ZD_"
        ' The timestamp uses hyphens instead of colons so the name is valid on Windows. It has
        ' one-second resolution, so two runs within the same second produce the same file name.
        fnamex = Path.Combine(fnamex, FileWork + Now().ToString("yyyy-MM-dd HH-mm-ss") + ".zip")

        Try
            ' When ZPATHS is Nothing, both archiving and the path list are skipped, so AllFiles
            ' stays empty in the final message.
            If Not IsNothing(DB_CONN.ZPATHS) Then
                ' PB1 still holds the values left by the database backup phase, so this label
                ' reports how far that phase got.
                TZ3_LBL.Text = IIf(Lang = 0, "Gesamtfortschritt: Datenbank ",
                                           "Completed: database backup ") &
                                           PB1.Value.ToString.Trim &
                                           IIf(Lang = 0, " von ",
                                           " of ") & PB1.Maximum.ToString.Trim &
                                           IIf(Lang = 0, " wurde gesichert, Zusätzlicher Pfad wird gesichert...",
                                           " is done, additional path backup is running...")

                f1.Update()
                Try
                    ' Do the wrok
                    Dim MyZip = New ZipFile()
                    ' Both handlers are attached before any AddDirectory, AddFile or Save call, so
                    ' they receive every add and write event. Neither receives the form; each
                    ' looks it up by name.
                    AddHandler MyZip.AddProgress, New EventHandler(Of AddProgressEventArgs)(AddressOf AddProgressHandler)
                    AddHandler MyZip.SaveProgress, New EventHandler(Of SaveProgressEventArgs)(AddressOf SaveProgressHandler)

                    PB2.Minimum = 0
                    ' PB2's maximum is the file count from NumberOfFiles. AddProgressHandler
                    ' clamps its value to this maximum.
                    PB2.Maximum = NumberOfFiles(DB_CONN.ZPATHS)
                    PB2.Step = 1
                    PB2.Value = 0
                    PB2.Visible = True
                    TZ2_LBL.Text = IIf(Lang = 0, "Datei ", "File ") & "0" & IIf(Lang = 0, " von ", " of ") &
                                            PB2.Maximum.ToString.Trim & IIf(Lang = 0, " wurde dem Archiv hinzugefügt",
                                            " added to archive")

                    TZ2_LBL.Visible = True
                    f1.Update()

                    'Pathe bei Databanks
                    MyZip.UseZip64WhenSaving = Zip64Option.AsNecessary
                    ' Directories are added with the untrimmed path as their folder inside the
                    ' archive. Single files go under their parent directory's path. Entries
                    ' therefore keep their original folder layout in the zip.
                    For Each PA As String In DB_CONN.ZPATHS
                        TZ1_LBL.Text = M_CCollection.GetResstring("db_backup_GSA", PA.Trim)
                        f1.Update()

                        ' Do the wrok
                        'Save file to Zip
                        Dim attr As System.IO.FileAttributes
                        ' DirectoryInfo.Attributes reads the attributes of whatever the path
                        ' names, so a plain file shows the Directory bit as clear and takes the
                        ' AddFile branch.
                        Dim objDirInfo As New DirectoryInfo(PA)
                        attr = objDirInfo.Attributes
                        If (attr And FileAttributes.Directory) <> 0 Then
                            MyZip.AddDirectory(PA.Trim, PA)
                        Else
                            MyZip.AddFile(PA.Trim, Path.GetDirectoryName(PA))
                        End If

                    Next

                    ' Dispose runs in Finally, so the archive is released even when Save throws.
                    ' The exception then falls to the catch below.
                    Try
                        MyZip.Save(fnamex)
                    Finally
                        MyZip.Dispose()
                    End Try

                Catch ex As Exception
                    ' A failure here is recorded and sx becomes 5, but execution continues into
                    ' the path list and the upload.
                    F =
                        F & IIf(F = "", "", vbCrLf) & M_CCollection.GetResstring("db_savefiles_error") & " " & vbCrLf & Err.Description
                    sx = 5
                End Try

                ' Lists each trimmed path on its own line for the success message, whether or not
                ' the archive was saved.
                For Each tmppath In DB_CONN.ZPATHS
                    AllFiles = IIf(AllFiles = "", tmppath.Trim, AllFiles & vbCrLf & tmppath.Trim)
                Next
            End If
            ' Uploads only in the same two modes that chose the staging folder above.
            If DB_CONN.BACKUPMODE.ToLower.Trim = "ftp" Or DB_CONN.BACKUPMODE.ToLower.Trim = "both" Then
                f1.ToolStripStatusLabel1.Text = M_CCollection.GetResstring("db_backup_FTP_Upload",
                                                                           IO.Path.GetFileName(fnamex).Trim)

                Application.DoEvents()
                ftppath = DB_CONN.FTP_DIR

                ' FTP_MODE 2 selects SFTP. Any other value uses the ftpclient branch.
                If DB_CONN.FTP_MODE = 2 Then

                    ' sshCp is held at module level, so the outer catch can close the session if
                    ' anything below throws.
                    sshCp = New SFTP_Class(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER, DB_CONN.FTP_PW)
                    If Not sshCp.Connected Then
                        sshCp.Connect()
                    End If
                    If Not sshCp.DirExist(ftppath) Then
                        sshCp.Mkdir(ftppath)
                    End If
                    If DB_CONN.BackupOwnDir Then
                        ' A "/" is added only when it is missing. Both "/bak" and "/bak/" become
                        ' "/bak/ZusatzDir".
                        ftppath = ftppath & IIf(ftppath.Trim.EndsWith("/"), "", "/").Trim & "ZusatzDir"
                        If Not sshCp.DirExist(ftppath) Then
                            sshCp.Mkdir(ftppath)
                        End If
                    End If

                    TZ1_LBL.Text = M_CCollection.GetResstring("db_backup_FTP_Upload",
                                                                           IO.Path.GetFileName(fnamex))
                    f1.Update()
                    Try
                        PB2.Minimum = 0
                        ' ToolStripProgressBar.Maximum is an Integer, so an archive larger than
                        ' Integer.MaxValue bytes would overflow here. The empty catch keeps such a
                        ' UI error from stopping the upload.
                        PB2.Maximum = GetFileSize(fnamex)
                        PB2.Step = 1
                        PB2.Value = 0
                        PB2.Visible = True
                        TZ2_LBL.Text = " 0 bytes " & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(fnamex) &
                                                   IIf(Lang = 0, " abgeschlossen", " done")
                        TZ2_LBL.Visible = True
                        f1.Update()
                    Catch
                    End Try
                    ' The remote name is the target folder joined with the local file name, using
                    ' the same slash rule as above.
                    sshCp.Put(fnamex, ftppath & IIf(ftppath.Trim.EndsWith("/"), "", "/").Trim & Path.GetFileName(fnamex).Trim)

                    'Del File
                    'Del File
                    If File.Exists(fnamex) Then File.Delete(fnamex)
                    ' Closes the session and clears sshCp, so the next call builds a new
                    ' SFTP_Class.
                    If Not sshCp Is Nothing AndAlso sshCp.Connected Then
                        sshCp.Close()
                        If Not sshCp Is Nothing Then
                            sshCp = Nothing
                        End If

                    End If
                    Try
                        ' Marks the bar complete once Put has returned.
                        PB2.Value = PB2.Maximum
                        f1.Update()
                    Catch
                    End Try
                Else

                    ' Every FTP operation is preceded by GETFTPS, and the client it returns
                    ' replaces ftpcon. FtpFileExists is called on the directory path to decide
                    ' whether to create it.
                    ftpcon = GETFTPS(ftpcon)

                    If Not ftpcon.FtpFileExists(ftppath) Then
                        ftpcon = GETFTPS(ftpcon)
                        ftpcon.FtpCreateDirectory(ftppath)
                    End If

                    If DB_CONN.BackupOwnDir Then

                        ftppath = ftppath & IIf(ftppath.Trim.EndsWith("/"), "", "/").Trim & "ZusatzDir"
                        ftpcon = GETFTPS(ftpcon)
                        If Not ftpcon.FtpFileExists(ftppath) Then
                            ftpcon = GETFTPS(ftpcon)
                            ftpcon.FtpCreateDirectory(ftppath)
                        End If
                    End If
                    ftpcon = GETFTPS(ftpcon)
                    TZ1_LBL.Text = M_CCollection.GetResstring("db_backup_FTP_Upload",
                                                                 IO.Path.GetFileName(fnamex).Trim)
                    f1.Update()
                    ftpcon.upload(fnamex,
                                          ftppath & IIf(ftppath.Trim.EndsWith("/"), "", "/").Trim & Path.GetFileName(fnamex).Trim)


                    ' In upload modes the local archive is removed after a successful upload. In
                    ' local mode it stays as the backup.
                    If File.Exists(fnamex) Then File.Delete(fnamex)
                End If
            End If
            ' " via FTP" is inserted into the resource text for the "ftp" and "both" modes,
            ' followed by a blank line and the path list.
            F = F & IIf(F = "", "", vbCrLf) & M_CCollection.GetResstring("db_savefiles_yes",
                                                                         IIf(
                                                                             DB_CONN.BACKUPMODE.ToLower.Trim = "ftp" Or
                                                                             DB_CONN.BACKUPMODE.ToLower.Trim = "both",
                                                                             " via FTP", "")) & vbCrLf & vbCrLf & AllFiles
        Catch ex As Exception
            ' Close is wrapped in its own Try, so a failing close does not replace the error being
            ' reported. The bar and label are hidden because no completion event may arrive.
            If Not sshCp Is Nothing AndAlso sshCp.Connected Then
                Try
                    sshCp.Close()
                Catch
                End Try
                sshCp = Nothing
            End If
            PB2.Visible = False
            TZ2_LBL.Visible = False
            f1.Update()
            F = F & IIf(F = "", "", vbCrLf) & M_CCollection.GetResstring("db_savefiles_error1",
                                                                         IIf(DB_CONN.BACKUPMODE.ToLower.Trim = "ftp" Or
                                                                             DB_CONN.BACKUPMODE.ToLower.Trim = "both",
                                                                             " via FTP", "")) & vbCrLf & vbCrLf & Err.Description
            sx = 5
        End Try
        Return sx
    End Function
    ''' <summary>
    ''' Handles Save events from the archive built in saveFiles. Any exception is swallowed, so a UI
    ''' problem never aborts the zip write.
    ''' </summary>
    Public Sub SaveProgressHandler(ByVal sender As Object, ByVal e As Ionic.Zip.SaveProgressEventArgs)
        Try
            Select Case e.EventType
                Case ZipProgressEventType.Saving_Started
                    Dim f1 As Form1 = Application.OpenForms("Form1")
                    Dim PB2 As ToolStripProgressBar = f1.ToolStripProgressBar2
                    Dim TZ2_LBL As ToolStripLabel = f1.ToolStripStatusLabel2
                    Dim TZ1_LBL As ToolStripLabel = f1.ToolStripStatusLabel1
                    TZ1_LBL.Text = "Zip-" & IIf(Lang = 0, "Datei: ", "file: ") & Chr(34) &
                                  Path.GetFileName(e.ArchiveName.Trim) & Chr(34) &
                                  IIf(Lang = 0, " wird geschrieben, bitte warten...",
                                         " is building, please wait...")
                    PB2.Minimum = 0
                    ' A Maximum of 0 acts as a marker: the first AfterWriteEntry event sees it and
                    ' sets the real total.
                    PB2.Maximum = 0
                    PB2.Value = 0
                    PB2.Visible = True

                    TZ2_LBL.Text = IIf(Lang = 0, "Datei ", "File ") & "0" & IIf(Lang = 0, " von ", " of ") &
                                      e.EntriesTotal.ToString & IIf(Lang = 0, " wurden geschrieben",
                                      " was written to archive")

                    TZ2_LBL.Visible = True
                    f1.Update()
                Case ZipProgressEventType.Saving_AfterWriteEntry
                    Dim f1 As Form1 = Application.OpenForms("Form1")
                    Dim PB2 As ToolStripProgressBar = f1.ToolStripProgressBar2
                    Dim TZ2_LBL As ToolStripLabel = f1.ToolStripStatusLabel2
                    TZ2_LBL.Text = IIf(Lang = 0, "Datei ", "File ") & e.EntriesSaved.ToString &
                                          IIf(Lang = 0, " von ", " of ") &
                                          e.EntriesTotal.ToString & IIf(Lang = 0, " wurden geschrieben",
                                          " was written to archive")

                    ' With EntriesTotal 12, the first written entry sets Maximum to 12 and Value
                    ' to 1. Later entries skip this block and only move Value.
                    If PB2.Maximum = 0 Then
                        PB2.Minimum = 0
                        PB2.Maximum = e.EntriesTotal
                        PB2.Step = 1
                        PB2.Value = e.EntriesSaved
                        PB2.Visible = True

                        TZ2_LBL.Text = IIf(Lang = 0, "Datei ", "File ") & e.EntriesSaved.ToString &
                                          IIf(Lang = 0, " von ", " of ") &
                                          e.EntriesTotal.ToString & IIf(Lang = 0, " wurden geschrieben",
                                          " was written to archive")
                        TZ2_LBL.Visible = True
                        f1.Update()
                    End If
                    TZ2_LBL.Text = IIf(Lang = 0, "Datei ", "File ") & e.EntriesSaved.ToString &
                                          IIf(Lang = 0, " von ", " of ") &
                                          e.EntriesTotal.ToString & IIf(Lang = 0, " wurden geschrieben",
                                          " was written to archive")

                    PB2.Value = e.EntriesSaved
                    f1.Update()
                ' Hides the bar and label once the archive file is fully written.
                Case ZipProgressEventType.Saving_Completed
                    Dim f1 As Form1 = Application.OpenForms("Form1")
                    Dim PB2 As ToolStripProgressBar = f1.ToolStripProgressBar2
                    Dim TZ2_LBL As ToolStripLabel = f1.ToolStripStatusLabel2
                    PB2.Visible = False
                    TZ2_LBL.Visible = False
                    f1.Update()
                Case ZipProgressEventType.Saving_BeforeWriteEntry
            End Select
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only Adding_AfterAddEntry updates the UI. It shows the running entry count against the file
    ''' count that saveFiles placed in PB2.Maximum. Exceptions are swallowed.
    ''' </summary>
    Private Sub AddProgressHandler(ByVal sender As Object, ByVal e As Ionic.Zip.AddProgressEventArgs)
        Try
            Select Case e.EventType

                Case ZipProgressEventType.Adding_Started

                Case ZipProgressEventType.Adding_AfterAddEntry
                    Dim f1 As Form1 = Application.OpenForms("Form1")
                    Dim PB2 As ToolStripProgressBar = f1.ToolStripProgressBar2
                    Dim TZ2_LBL As ToolStripLabel = f1.ToolStripStatusLabel2
                    TZ2_LBL.Text = IIf(Lang = 0, "Datei ", "File ") & e.EntriesTotal.ToString &
                                          IIf(Lang = 0, " von ", " of ") &
                                          PB2.Maximum.ToString.Trim & IIf(Lang = 0,
                                          " wurde dem Archiv hinzugefügt",
                                          " added to archive")

                    ' The entry count can exceed the file count from NumberOfFiles, which counts
                    ' files only. Setting Value above Maximum throws, and the clamp prevents that.
                    PB2.Value = Math.Min(e.EntriesTotal, PB2.Maximum)
                    ' Pumps window messages so the form repaints while a long AddDirectory call is
                    ' still running.
                    Application.DoEvents()
                    f1.Update()
                    Application.DoEvents()

                Case ZipProgressEventType.Adding_Completed

            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Counts every file under each directory recursively and counts a file path as 1; folders
    ''' themselves are not counted. A folder with 3 files plus a subfolder with 2, plus one single
    ''' file, gives 6. Nothing gives 0.
    ''' </summary>
    Private Function NumberOfFiles(Paths() As String) As Long
        Dim RestFilesArray As Long = 0
        Dim attr As System.IO.FileAttributes
        Dim objDirInfo As DirectoryInfo
        If Not IsNothing(Paths) Then
            For Each P As String In Paths
                objDirInfo = New DirectoryInfo(P)
                attr = objDirInfo.Attributes
                If (attr And FileAttributes.Directory) <> 0 Then
                    RestFilesArray = RestFilesArray + Directory.GetFiles(P, "*", SearchOption.AllDirectories).Count
                Else
                    RestFilesArray = RestFilesArray + 1
                End If
            Next
        End If
        Return RestFilesArray
    End Function

    ''' <summary>
    ''' Converts with 1024-based bands. For example, 1536 bytes gives 1.50 KB and 5,242,880 bytes
    ''' gives 5.00 MB. A missing file falls into the first band and returns "0 Bytes". The decimal
    ''' separator follows the current culture.
    ''' </summary>
    Public Function GetFileSizeStr(ByVal path As String) As String
        Dim filex As FileInfo
        Dim filexLength As Single
        Try
            filex = New FileInfo(path)
            If Not filex.Exists Then
                filexLength = 0
            Else
                filexLength = filex.Length
            End If

            Select Case filexLength

                Case 0 To 1023
                    Return (filexLength & " Bytes")
                Case 1024 To 1048575
                    Return (Format((filexLength / 1024), "###0.00") & " KB")
                Case 1048576 To 1073741823
                    Return (Format((filexLength / 1048576.0), "###0.00") & " MB")
                Case Is > 1073741823
                    Return (Format((filexLength / 1073741824.0), "###0.00") & " GB")
            End Select
            Return "0 bytes"
        Catch ex As Exception
            Return "0 bytes"
        End Try

    End Function
    ''' <summary>
    ''' Uses the same bands as GetFileSizeStr but takes a Long. Negative counts match no Case and
    ''' return "0 bytes".
    ''' </summary>
    Public Function GetFileSizeStrFromBytes(ByVal Bytes As Long) As String
        Try
            Select Case Bytes

                Case 0 To 1023
                    Return (Bytes & " Bytes")
                Case 1024 To 1048575
                    Return (Format((Bytes / 1024), "###0.00") & " KB")
                Case 1048576 To 1073741823
                    Return (Format((Bytes / 1048576), "###0.00") & " MB")
                Case Is > 1073741823
                    Return (Format((Bytes / 1073741824), "###0.00") & " GB")
            End Select
            Return "0 bytes"
        Catch ex As Exception
            Return "0 bytes"
        End Try
    End Function
    ''' <summary>
    ''' Returns 0 both for a missing file and on any error. The SFTP branch uses this value as the
    ''' progress bar maximum.
    ''' </summary>
    Public Function GetFileSize(ByVal path As String) As Long
        Try
            Dim filex As New FileInfo(path)
            Dim filexLength As Long
            If Not filex.Exists Then
                filexLength = 0
            Else
                filexLength = filex.Length
            End If
            Return filexLength
        Catch ex As Exception
            Return 0
        End Try

    End Function
    ''' <summary>
    ''' BinaryReader.ReadString expects length-prefixed strings, so the sender must write in that
    ''' format. The loop polls DataAvailable repeatedly and has no exit condition.
    ''' </summary>
    Private Sub ReceiveData()
        Dim reader As New BinaryReader(Stream)
        While True
            If (Stream.DataAvailable) Then
                Console.WriteLine("RECEIVED: " + reader.ReadString)
            End If
        End While
    End Sub

End Module
