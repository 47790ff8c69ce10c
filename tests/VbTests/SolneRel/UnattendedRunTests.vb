''' <summary>
''' The scheduled runs "full", "diff" and "wartung" (M_Backup_Dienst.ScheduledFunctions) against the
''' SQL Server stand-in and the peers of tests/peers.sh.
''' </summary>
Public Class UnattendedRunTests

    <Fact>
    Public Sub FullAndDiffRunsWriteZippedEncryptedBackupsOfEachDatabase()
        Dim Work As String = Fresh()
        Dim A As String = NewDatabase(1, 2), B As String = NewDatabase(3)
        ' Each listed database gets its own folder and its own pair of files.
        List("DATABASES", A, B)
        Opt("ZIP", "1") : Opt("AES", "1")
        Dim Extra As String = Path.Combine(Work, "extra.txt")
        File.WriteAllText(Extra, "extra")
        ' The listed extra files are zipped into ZusatzDir as one ZD_ archive per run.
        List("ZPATHS", Extra)
        ' Each command appends one line. Two runs that call the before task and the after task in
        ' that order therefore leave vor, nach, vor, nach.
        Opt("TaskVor", "/bin/sh") : Opt("TaskVorArg", "-c ""echo vor >> " & Work & "/tasks""")
        Opt("TaskNach", "/bin/sh") : Opt("TaskNachArg", "-c ""echo nach >> " & Work & "/tasks""")

        Run("full")
        Sql("INSERT INTO [" & A & "].dbo.T VALUES (4)")
        Run("diff")

        For Each Db As String In {A, B}
            Dim Folder As String = Path.Combine(Work, "backup", Server, Db)
            ' Names follow the pattern <db>__FULL__<number>__<timestamp>__.gsb. Fresh leaves BAIDS
            ' empty, so the first full gets number 1.
            Dim Full As GSBFILEHEADER = ReadGSBHEADER(Assert.Single(Files(Folder, Db & "__FULL__1__*__.gsb")))
            Dim Diff As GSBFILEHEADER = ReadGSBHEADER(Assert.Single(Files(Folder, Db & "__DIFF__1__*__.gsb")))
            Assert.True(Full.IS_GSB And Full.FULL And Full.ISAES And Full.ISZIPPED)
            Assert.Equal(Db, Full.DBNAME)
            Assert.Equal(1, Full.AUTOMODE_ID)
            Assert.True(Diff.IS_GSB And Not Diff.FULL)
            ' BAIDS keeps the last full's number under the upper-case database name.
            Assert.Equal("1", RegNet.REG_GetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "BAIDS", Db.ToUpper, ""))
        Next
        Assert.Single(Files(Path.Combine(Work, "backup", "ZusatzDir"), "ZD_*.zip"))
        Assert.Equal({"vor", "nach", "vor", "nach"}, File.ReadAllLines(Path.Combine(Work, "tasks")))
        ' An empty STATE means the run recorded no error; the wrong-login test expects "1".
        Assert.Equal("", State())
    End Sub

    <Theory>
    <InlineData("backup")>
    <InlineData("back__up")>
    Public Sub FullRunPrunesFullBackupsOlderThanTheRetentionWithTheirDiffs(ByVal BackupFolder As String)
        Dim Work As String = Fresh()
        Dim A As String = NewDatabase(1)
        List("DATABASES", A)
        ' With retention 3, the set stamped 5 days ago falls outside it and the set stamped 1 day
        ' ago stays inside.
        Opt("Aufbewahrung", "3") : Opt("BACKUPPATH", Path.Combine(Work, BackupFolder))
        Dim Folder As String = Path.Combine(Work, BackupFolder, Server, A)
        Dim Extras As String = Path.Combine(Work, BackupFolder, "ZusatzDir")
        Directory.CreateDirectory(Folder) : Directory.CreateDirectory(Extras)
        Dim Old As String = Now.AddDays(-5).ToString("yyyy-MM-dd HH-mm-ss"), Young As String = Now.AddDays(-1).ToString("yyyy-MM-dd HH-mm-ss")
        For Each Name As String In {A & "__FULL__1__" & Old, A & "__DIFF__1__" & Old, A & "__FULL__2__" & Young, A & "__DIFF__2__" & Young}
            File.WriteAllText(Path.Combine(Folder, Name & "__.gsb"), "")
        Next
        File.WriteAllText(Path.Combine(Extras, "ZD_" & Old & ".zip"), "")
        File.WriteAllText(Path.Combine(Extras, "ZD_" & Young & ".zip"), "")
        ' BAIDS at 2 makes the new full number 3.
        RegNet.REG_SetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "BAIDS", A.ToUpper, "2", False)

        Run("full")

        ' The old full goes together with the diff that shares its number 1.
        Assert.Empty(Files(Folder, A & "__*__1__*"))
        Assert.Single(Files(Folder, A & "__FULL__2__*"))
        Assert.Single(Files(Folder, A & "__DIFF__2__*"))
        Assert.Single(Files(Folder, A & "__FULL__3__*"))
        ' The ZusatzDir archives follow the same retention, so only the young one is left.
        Assert.Equal({"ZD_" & Young & ".zip"}, Files(Extras, "ZD_*").Select(AddressOf Path.GetFileName))
    End Sub

    <Fact>
    Public Sub FullRunUploadsToTheFtpsServer()
        Dim Work As String = Fresh()
        Dim A As String = NewDatabase(1)
        List("DATABASES", A)
        DbOpt("BACKUPMODE", "ftp") : DbOpt("FTP_SSL", "1")
        DbOpt("FTP_SERVER", "127.0.0.1:" & Env("FTPS_PORT")) : DbOpt("FTP_USER", Env("FTP_USER")) : DbOpt("FTP_PW", Env("FTP_PASSWORD"), True)

        Run("full")

        Assert.True(ReadGSBHEADER(Assert.Single(Files(Path.Combine(Env("FTP_ROOT"), Server, A), A & "__FULL__1__*__.gsb"))).IS_GSB)
        ' No local copy is left in the temp folder after the upload.
        Assert.Empty(Files(Path.Combine(Work, "tmp", PNAME, Server, A), "*"))
        Assert.Equal("", State())
    End Sub

    <Fact>
    Public Sub FullRunUploadsOverSftp()
        Dim Work As String = Fresh()
        Dim A As String = NewDatabase(1)
        List("DATABASES", A)
        ' FTP_SSL 2 selects SFTP, where FTPS used 1; FTP_DIR is the remote root the upload goes
        ' into.
        DbOpt("BACKUPMODE", "ftp") : DbOpt("FTP_SSL", "2") : DbOpt("FTP_DIR", Env("SFTP_ROOT"))
        DbOpt("FTP_SERVER", "127.0.0.1:" & Env("SFTP_PORT")) : DbOpt("FTP_USER", Env("SFTP_USER")) : DbOpt("FTP_PW", Env("SFTP_PASSWORD"), True)

        Run("full")

        Assert.True(ReadGSBHEADER(Assert.Single(Files(Path.Combine(Env("SFTP_ROOT"), Server, A), A & "__FULL__1__*__.gsb"))).IS_GSB)
        Assert.Equal("", State())
    End Sub

    <Fact>
    Public Sub BothModeFallsBackToTheFolderWhenTheFtpWriteTestFails()
        Dim Work As String = Fresh()
        Dim A As String = NewDatabase(1)
        List("DATABASES", A)
        Dim Listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Listener.Start()
        Dim Closed As Integer = DirectCast(Listener.LocalEndpoint, Net.IPEndPoint).Port
        ' Opening port 0 yields a free port; stopping the listener leaves nothing there, so
        ' connecting fails.
        Listener.Stop()
        DbOpt("BACKUPMODE", "both") : DbOpt("FTP_SSL", "1") : DbOpt("FTP_SERVER", "127.0.0.1:" & Closed) : DbOpt("FTP_USER", "nobody")

        Run("full")

        ' The file still lands in the local backup folder.
        Assert.Single(Files(Path.Combine(Work, "backup", Server, A), A & "__FULL__1__*__.gsb"))
    End Sub

    <Fact>
    Public Sub RunWithAWrongSqlLoginReportsTheErrorByMailAndState()
        Fresh()
        Dim A As String = NewDatabase(1)
        List("DATABASES", A)
        ' ConnectMode 1 replaces Fresh's 0, which makes the login fail.
        DbOpt("ConnectMode", "1")
        MailTo(1)

        Run("full")

        Assert.Equal("1", State())
        ' The error mail names the server.
        Assert.Single(Mails(Server))
    End Sub

    <Fact>
    Public Sub WartungReorganizesAndRebuildsTheFragmentedIndexes()
        Fresh()
        Dim A As String = NewDatabase(1)
        List("DATABASES", A)
        ' RB_EE changes from Fresh's 2 to 1, and the maintenance report is read back from the
        ' event log.
        DbOpt("RB_EE", 1)
        Sql("USE [" & A & "]" & vbLf & "CREATE INDEX ix_low ON dbo.T (v)")
        Sql("USE [" & A & "]" & vbLf & "CREATE INDEX ix_high ON dbo.T (v)")
        Sql("USE [" & A & "]" & vbLf & "CREATE INDEX ix_none ON dbo.T (v)")
        Dim DbFile As String = Path.Combine(Env("SQLSTANDIN_DATA"), A & ".db")
        ' The fragmentation figures are patched into the data file: 5, 12.5 and 45 fall into three
        ' bands, one untouched, one reorganized and one rebuilt.
        File.WriteAllText(DbFile, File.ReadAllText(DbFile).Replace("[ix_low] 0", "[ix_low] 12.5").Replace("[ix_high] 0", "[ix_high] 45").Replace("[ix_none] 0", "[ix_none] 5"))

        Run("wartung")

        Dim Report As String = Assert.Single(Events("DB: " & A)).Message
        Assert.Contains("[ix_low]", Report) : Assert.Contains("REORGANIZE", Report)
        Assert.Contains("[ix_high]", Report) : Assert.Contains("REBUILD", Report)
        Assert.DoesNotContain("ix_none", Report)
        ' After maintenance, ix_low reads 0 again.
        Assert.Contains("[ix_low] 0" & vbLf, File.ReadAllText(DbFile).Replace(vbCr, ""))
        Assert.Equal("", State())
    End Sub

End Class
