' Removes differential backups that share an ID, reads backup IDs from per-database registry
' counters, and zips the configured extra files and folders into a timestamped archive. That
' archive either stays in the local backup folder or is uploaded by SFTP or FTP. The local and
' remote delete routines split backup names of the form dbname__DIFF__id and remove each match,
' ignoring errors file by file. The four ID functions differ only in the registry key they read.
' Both file-saving functions append status text to the caller's ByRef message and return 0 on
' success or 5 on error.
Imports SolneRel.ftpclient
Imports System.Runtime.InteropServices
Imports Ionic.Zip
Imports LIZ_S
Imports Tamir.SharpSsh
Imports System.ComponentModel


Partial Module M_Backup_Dienst


#Region "Private Methods"
    ''' <summary>
    ''' Deletes remote differential backups of DBNAME whose ID equals ID. It first collects the file
    ''' entries of Path, then tests each name, so a bad name only skips that entry.
    ''' </summary>
    Private Sub DelSameIDBackups_DienstFTP(ByVal Path As String, ByVal DBNAME As String, ByVal ID As Integer)
        Dim DC As Date = Now
        Dim FTPE As ftpclient = Nothing
        Dim FTPEs As SFTP_Class = Nothing
        Try
            ' FTP_MODE 2 uses the SFTP class; any other value uses the plain FTP client returned
            ' by GETFTPS.
            If DB_CONN.FTP_MODE = 2 Then
                FTPEs = New SFTP_Class(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER, DB_CONN.FTP_PW)
                If FTPEs.Connected = False Then FTPEs.Connect()
                ' Each listing entry is a string "name::type". The part before "::" is the file
                ' name and the part after it is a type flag.
                Dim ALFNAMES As ArrayList = FTPEs.GetFileList(Path)
                Dim FN As String

                Dim FTP_Fs As FTP_F() = Nothing
                For Each FN In ALFNAMES
                    ' An entry without "::" makes index 1 throw, and the outer Catch then ends the
                    ' whole method, so nothing is deleted.
                    If FN.Split(New String() {"::"}, StringSplitOptions.None)(0).Trim <> "" Then
                        ' Empty names and the "." and ".." directory entries are skipped.
                        If FN.Split(New String() {"::"}, StringSplitOptions.None)(0).Trim <> "." And FN.Split(New String() {"::"}, StringSplitOptions.None)(0).Trim <> ".." Then
                            ' Only entries whose type flag is "f" (case-insensitive) are collected
                            ' as files.
                            If FN.Split(New String() {"::"}, StringSplitOptions.None)(1).Trim.ToLower = "f" Then
                                If FTP_Fs Is Nothing Then
                                    ' The array grows by one slot per file, and the new entry is
                                    ' always written at the upper bound.
                                    ReDim FTP_Fs(0)
                                Else
                                    ReDim Preserve FTP_Fs(FTP_Fs.GetUpperBound(0) + 1)
                                End If
                                ' Replace removes ".gsb" wherever it occurs in the name, not just
                                ' at the end.
                                FTP_Fs(FTP_Fs.GetUpperBound(0)).NAMEWITHOUTEXT = FN.Split(New String() {"::"}, StringSplitOptions.None)(0).Trim.Replace(".gsb", "")
                                FTP_Fs(FTP_Fs.GetUpperBound(0)).NAME = FN.Split(New String() {"::"}, StringSplitOptions.None)(0).Trim
                                ' Joins the folder and the name with exactly one slash, e.g.
                                ' "/bak" and "x.gsb" give "/bak/x.gsb".
                                FTP_Fs(FTP_Fs.GetUpperBound(0)).PATH = Path & CStr(IIf(Path.EndsWith("/"), "", "/")) & FN.Split(New String() {"::"}, StringSplitOptions.None)(0).Trim
                            End If
                        End If
                    End If
                Next
                If FTP_Fs IsNot Nothing Then
                    For c As Integer = 0 To FTP_Fs.GetUpperBound(0)
                        Try
                            Dim FO As FTP_F = FTP_Fs(c)
                            ' Example: DBNAME "Kunden" and ID 3 match "kunden__DIFF__3.gsb", whose
                            ' parts are "kunden", "DIFF" and "3". The name part is compared
                            ' case-insensitively.
                            If DBNAME.Trim.ToLower = FO.NAMEWITHOUTEXT.Split(New String() {"__"}, StringSplitOptions.None)(0).Trim.ToLower Then
                                ' And evaluates both sides, so the third part is always parsed. A
                                ' name with fewer than three "__" parts, or a non-numeric third
                                ' part, throws and is skipped by the Catch below.
                                If FO.NAMEWITHOUTEXT.Split(New String() {"__"}, StringSplitOptions.None)(1).Trim.ToUpper = "DIFF" And ID = CInt(FO.NAMEWITHOUTEXT.Split(New String() {"__"}, StringSplitOptions.None)(2).Trim) Then

                                    Try
                                        ' Existence is checked first, and a failed delete is
                                        ' ignored so the loop goes on with the next file.
                                        If FTPEs.FileExist(FO.PATH) = True Then FTPEs.FileDelete(FO.PATH)
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If

                ' The SFTP session is closed only when it is still connected.
                If FTPEs IsNot Nothing Then
                    If FTPEs.Connected = True Then
                        FTPEs.Close()
                        If FTPEs IsNot Nothing Then FTPEs = Nothing
                    End If
                End If

            Else
                ' GETFTPS is given the current client (Nothing here) and returns the one to use.
                FTPE = M_Dbfunction.GETFTPS(FTPE)
                Dim FS() As FTPDetaill = FTPE.directoryListDetail(Path)

                Dim FTP_Fs As FTP_F() = Nothing
                For Each FI As FTPDetaill In FS
                    ' Only entries flagged as files are kept. FI.Name is stored as PATH and later
                    ' passed to FtpDelete.
                    If FI.File = True Then
                        If FTP_Fs Is Nothing Then
                            ReDim FTP_Fs(0)
                        Else
                            ReDim Preserve FTP_Fs(FTP_Fs.GetUpperBound(0) + 1)
                        End If
                        FTP_Fs(FTP_Fs.GetUpperBound(0)).NAMEWITHOUTEXT = FI.NAMEWITHOUTEXT
                        FTP_Fs(FTP_Fs.GetUpperBound(0)).NAME = FI.NameOnly
                        FTP_Fs(FTP_Fs.GetUpperBound(0)).PATH = FI.Name
                    End If
                Next


                If FTP_Fs IsNot Nothing Then
                    For c As Integer = 0 To FTP_Fs.GetUpperBound(0)
                        Try
                            Dim FO As FTP_F = FTP_Fs(c)
                            If DBNAME.Trim.ToLower = FO.NAMEWITHOUTEXT.Split(New String() {"__"}, StringSplitOptions.None)(0).Trim.ToLower Then
                                If FO.NAMEWITHOUTEXT.Split(New String() {"__"}, StringSplitOptions.None)(1).Trim.ToUpper = "DIFF" And ID = CInt(FO.NAMEWITHOUTEXT.Split(New String() {"__"}, StringSplitOptions.None)(2).Trim) Then


                                    Try
                                        FTPE.FtpDelete(FO.PATH)
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If
            End If
        Catch ex As Exception
            ' On any error the SFTP session, if open, is closed before returning.
            If FTPEs IsNot Nothing Then
                If FTPEs.Connected = True Then
                    FTPEs.Close()
                    If FTPEs IsNot Nothing Then FTPEs = Nothing
                End If
            End If
        End Try
    End Sub


    ''' <summary>
    ''' One remote file found by the listing: full path for deletion, bare name, and name without
    ''' extension for the "__" matching.
    ''' </summary>
    Friend Structure FTP_F
        Friend PATH As String
        Friend NAME As String
        Friend NAMEWITHOUTEXT As String
    End Structure

    ''' <summary>
    ''' Local version of the remote delete: same DBNAME__DIFF__ID matching rule, applied to the
    ''' files in Path.
    ''' </summary>
    Private Sub DelSameIDBackups_Dienst(ByVal Path As String, ByVal DBNAME As String, ByVal ID As Integer)
        Dim DC As Date = Now
        Try
            ' GetFiles throws if Path does not exist. The outer Catch then ends the method and
            ' nothing is deleted.
            Dim FS() As String = IO.Directory.GetFiles(Path)
            If FS IsNot Nothing Then
                For c As Integer = 0 To FS.GetUpperBound(0)
                    Try
                        Dim F As String = FS(c)
                        ' GetFileNameWithoutExtension strips only the last extension, whatever it
                        ' is, so "kunden__DIFF__3.gsb" yields "kunden__DIFF__3".
                        If DBNAME.Trim.ToLower = IO.Path.GetFileNameWithoutExtension(F).Split(New String() {"__"}, StringSplitOptions.None)(0).Trim.ToLower Then
                            ' As in the FTP variant, a name with too few parts or a non-numeric ID
                            ' throws and is skipped by the inner Catch.
                            If IO.Path.GetFileNameWithoutExtension(F).Split(New String() {"__"}, StringSplitOptions.None)(1).Trim.ToUpper = "DIFF" And ID = CInt(IO.Path.GetFileNameWithoutExtension(F).Split(New String() {"__"}, StringSplitOptions.None)(2).Trim) Then

                                Try
                                    IO.File.Delete(F)
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads the backup counter for DBNAME (trimmed, upper case) from HKLM under KEYFIRST &amp;
    ''' "BAIDS". Path is not used.
    ''' </summary>
    Private Function GetNewID_Dienst(ByVal Path As String, ByVal DBNAME As String, ByVal FULL As Boolean) As Integer
        Dim ID As Integer = 1
        If FULL = True Then
            Try
                ' A full backup gets the stored value plus one. Example: stored "4" gives 5; a
                ' missing value defaults to "0" and gives 1.
                ID = CInt(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, KEYFIRST & "BAIDS", DBNAME.Trim.ToUpper, "0")) + 1
            Catch ex As Exception
            End Try
        Else
            Try
                ' A non-full backup gets the stored value unchanged, default "1". Example: stored
                ' "4" gives 4. If the read or CInt fails, ID stays 1.
                ID = CInt(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, KEYFIRST & "BAIDS", DBNAME.Trim.ToUpper, "1"))
            Catch ex As Exception
            End Try
        End If



        Return ID
    End Function

    ''' <summary>
    ''' Same rule as GetNewID_Dienst, but with its own counter under "BAIDS_1", so the values never
    ''' mix with the other counters.
    ''' </summary>
    Private Function GetNewID_Dienst_1(ByVal Path As String, ByVal DBNAME As String, ByVal FULL As Boolean) As Integer
        Dim ID As Integer = 1
        If FULL = True Then
            Try
                ID = CInt(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, KEYFIRST & "BAIDS_1", DBNAME.Trim.ToUpper, "0")) + 1
            Catch ex As Exception
            End Try
        Else
            Try
                ID = CInt(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, KEYFIRST & "BAIDS_1", DBNAME.Trim.ToUpper, "1"))
            Catch ex As Exception
            End Try
        End If
        Return ID
    End Function

    ''' <summary>
    ''' Same rule with a separate counter under "BAIDS_2".
    ''' </summary>
    Private Function GetNewID_Dienst_2(ByVal Path As String, ByVal DBNAME As String, ByVal FULL As Boolean) As Integer
        Dim ID As Integer = 1
        If FULL = True Then
            Try
                ID = CInt(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, KEYFIRST & "BAIDS_2", DBNAME.Trim.ToUpper, "0")) + 1
            Catch ex As Exception
            End Try
        Else
            Try
                ID = CInt(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, KEYFIRST & "BAIDS_2", DBNAME.Trim.ToUpper, "1"))
            Catch ex As Exception
            End Try
        End If
        Return ID
    End Function

    ''' <summary>
    ''' Same rule with a separate counter under "BAIDS_3".
    ''' </summary>
    Private Function GetNewID_Dienst_3(ByVal Path As String, ByVal DBNAME As String, ByVal FULL As Boolean) As Integer
        Dim ID As Integer = 1
        If FULL = True Then
            Try
                ID = CInt(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, KEYFIRST & "BAIDS_3", DBNAME.Trim.ToUpper, "0")) + 1
            Catch ex As Exception
            End Try
        Else
            Try
                ID = CInt(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, KEYFIRST & "BAIDS_3", DBNAME.Trim.ToUpper, "1"))
            Catch ex As Exception
            End Try
        End If
        Return ID
    End Function
    ''' <summary>
    ''' Zips the extra paths in DB_CONN.ZPATHS into a staging folder, uploads the zip, then deletes
    ''' the local copy. Status text is appended to F, and the function returns 5 on any error.
    ''' </summary>
    Private Function saveFiles_DienstFTP(ByRef F As String) As Integer
        Dim FTPE As ftpclient = Nothing
        Dim ZPathW As String
        Dim Reto As Integer = 0
        ZPathW = ""
        Dim ZPath As String = ""
        Dim FTP_W_DIR As String = ""
        Dim Z_Server_Save_Path As String = Z_ServerDirSource
        ' The staging folder is Z_ServerDirSource\PNAME, plus \ZusatzDir when BackupOwnDir is set.
        ' It is created if missing.
        Z_Server_Save_Path = IO.Path.Combine(Z_Server_Save_Path, PNAME)
        If DB_CONN.BackupOwnDir = True Then
            Z_Server_Save_Path = IO.Path.Combine(Z_Server_Save_Path, "ZusatzDir")
        End If
        If IO.Directory.Exists(Z_Server_Save_Path) = False Then IO.Directory.CreateDirectory(Z_Server_Save_Path)
        ' The name has one-second resolution, e.g. "ZD_2000-01-31 14-05-09.zip".
        ZPath = IO.Path.Combine(Z_Server_Save_Path, "ZD_" & Now.ToString("yyyy-MM-dd HH-mm-ss") & ".zip")

        Try
            If DB_CONN.ZPATHS IsNot Nothing Then
                Try
                    Using Archive As New Ionic.Zip.ZipFile
                        ' Zip64 is used only when the archive's size or entry count needs it.
                        Archive.UseZip64WhenSaving = Ionic.Zip.Zip64Option.AsNecessary
                        For Each ZP As String In DB_CONN.ZPATHS
                            Dim di As New System.IO.DirectoryInfo(ZP)
                            ' A path whose attributes carry the Directory flag is added as a
                            ' folder. Anything else is added as a single file.
                            If (di.Attributes And System.IO.FileAttributes.Directory) <> 0 Then
                                ' The second argument sets the folder inside the archive, so each
                                ' folder's contents are stored under its full source path.
                                Archive.AddDirectory(ZP.Trim, ZP)
                            Else
                                ' A single file is stored inside the archive under a folder named
                                ' after its parent directory.
                                Archive.AddFile(ZP.Trim, System.IO.Path.GetDirectoryName(ZP))
                            End If
                        Next
                        Archive.Save(ZPath)
                        Archive.Dispose()
                    End Using
                Catch ex As Exception
                    ' A zip failure records the error and sets 5 but does not stop the upload. If
                    ' the upload then succeeds, F holds both the error and the success text, and
                    ' the return value is still 5.
                    F &= CStr(IIf(F = "", "", vbCrLf)) & GetResstring("db_savefiles_error1", " via FTP") & vbCrLf & Err.Description
                    Reto = 5
                End Try
                For Each ZP As String In DB_CONN.ZPATHS
                    ' Builds the newline-separated list of source paths that is shown in the
                    ' success message.
                    ZPathW = CStr(IIf(ZPathW = "", ZP.Trim, ZPathW & vbCrLf & ZP.Trim))
                Next
            End If
            If DB_CONN.FTP_MODE = 2 Then
                Dim FTPEs As New SFTP_Class(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER, DB_CONN.FTP_PW)
                Try
                    If FTPEs.Connected = False Then FTPEs.Connect()
                    FTP_W_DIR = DB_CONN.FTP_DIR
                    If FTPEs.DirExist(FTP_W_DIR) = False Then
                        FTPEs.Mkdir(FTP_W_DIR)
                    End If
                    If DB_CONN.BackupOwnDir = True Then
                        ' Appends "ZusatzDir" to the remote folder with exactly one slash between
                        ' them, then creates it if it is missing.
                        FTP_W_DIR &= CStr(IIf(FTP_W_DIR.Trim.EndsWith("/"), "", "/")).Trim & "ZusatzDir"
                        If FTPEs.DirExist(FTP_W_DIR) = False Then
                            FTPEs.Mkdir(FTP_W_DIR)
                        End If
                    End If
                    ' The remote file keeps the local zip's file name.
                    FTPEs.Put(ZPath, FTP_W_DIR & CStr(IIf(FTP_W_DIR.Trim.EndsWith("/"), "", "/")).Trim & IO.Path.GetFileName(ZPath))
                Finally
                    If FTPEs IsNot Nothing Then
                        If FTPEs.Connected = True Then
                            FTPEs.Close()
                            If FTPEs IsNot Nothing Then FTPEs = Nothing
                        End If
                    End If
                End Try
            Else
                FTP_W_DIR = DB_CONN.FTP_DIR
                ' A client is requested from GETFTPS again before each FTP operation, passing the
                ' previous one in.
                FTPE = M_Dbfunction.GETFTPS(FTPE)
                ' FtpFileExists is used on the folder path to decide whether FtpCreateDirectory is
                ' needed.
                If FTPE.FtpFileExists(FTP_W_DIR) = False Then
                    FTPE = M_Dbfunction.GETFTPS(FTPE)
                    FTPE.FtpCreateDirectory(FTP_W_DIR)
                End If
                If DB_CONN.BackupOwnDir = True Then
                    FTP_W_DIR &= CStr(IIf(FTP_W_DIR.Trim.EndsWith("/"), "", "/")).Trim & "ZusatzDir"
                    FTPE = M_Dbfunction.GETFTPS(FTPE)
                    If FTPE.FtpFileExists(FTP_W_DIR) = False Then
                        FTPE = M_Dbfunction.GETFTPS(FTPE)
                        FTPE.FtpCreateDirectory(FTP_W_DIR)
                    End If
                End If
                FTPE = M_Dbfunction.GETFTPS(FTPE)
                FTPE.upload(ZPath, FTP_W_DIR & CStr(IIf(FTP_W_DIR.Trim.EndsWith("/"), "", "/")).Trim & IO.Path.GetFileName(ZPath))
            End If
            ' The local zip is removed only after the upload returned without an exception. On
            ' failure the Catch is reached first and the zip is left in place.
            If IO.File.Exists(ZPath) = True Then IO.File.Delete(ZPath)
            F &= CStr(IIf(F = "", "", vbCrLf)) & GetResstring("db_savefiles_yes", " via FTP") & vbCrLf & ZPathW
        Catch ex As Exception
            F &= CStr(IIf(F = "", "", vbCrLf)) & GetResstring("db_savefiles_error1", " via FTP") & vbCrLf & Err.Description
            Reto = 5
        End Try
        Return Reto
    End Function

    ''' <summary>
    ''' Local counterpart of saveFiles_DienstFTP. The zip is written into BACKUPPATH (or its
    ''' ZusatzDir subfolder) and kept there.
    ''' </summary>
    Private Function saveFiles_Dienst(ByRef F As String) As Integer
        Dim ZPath As String
        Dim ZPathW As String
        Dim Reto As Integer = 0
        ZPathW = ""
        ZPath = ""

        Dim ZP_PATH As String = M_Dbfunction.DB_CONN.BACKUPPATH
        If DB_CONN.BackupOwnDir = True Then
            ZP_PATH = IO.Path.Combine(ZP_PATH, "ZusatzDir")
        End If
        If IO.Directory.Exists(ZP_PATH) = False Then IO.Directory.CreateDirectory(ZP_PATH)
        ZPath = IO.Path.Combine(ZP_PATH, "ZD_" & Now.ToString("yyyy-MM-dd HH-mm-ss") & ".zip")

        Try
            If DB_CONN.ZPATHS IsNot Nothing Then
                Try
                    Using Archive As New Ionic.Zip.ZipFile
                        Archive.UseZip64WhenSaving = Ionic.Zip.Zip64Option.AsNecessary
                        For Each ZP As String In DB_CONN.ZPATHS
                            Dim di As New System.IO.DirectoryInfo(ZP)
                            If (di.Attributes And System.IO.FileAttributes.Directory) <> 0 Then
                                Archive.AddDirectory(ZP.Trim, ZP)
                            Else
                                Archive.AddFile(ZP.Trim, System.IO.Path.GetDirectoryName(ZP))
                            End If
                        Next
                        Archive.Save(ZPath)
                        Archive.Dispose()
                    End Using
                Catch ex As Exception
                    ' As in the FTP variant, a zip error sets 5, and the success message below is
                    ' still appended afterwards.
                    F &= CStr(IIf(F = "", "", vbCrLf)) & GetResstring("db_savefiles_error") & vbCrLf & Err.Description
                    Reto = 5
                End Try

                For Each ZP As String In DB_CONN.ZPATHS
                    ZPathW = CStr(IIf(ZPathW = "", ZP.Trim, ZPathW & vbCrLf & ZP.Trim))
                Next
            End If

            ' Unlike the FTP variant, a blank line separates the message from the path list.
            F &= CStr(IIf(F = "", "", vbCrLf)) & GetResstring("db_savefiles_yes", "") & vbCrLf & vbCrLf & ZPathW
        Catch ex As Exception
            F &= CStr(IIf(F = "", "", vbCrLf)) & GetResstring("db_savefiles_error") & vbCrLf & Err.Description
            Reto = 5
        End Try
        Return Reto
    End Function
#End Region



End Module
