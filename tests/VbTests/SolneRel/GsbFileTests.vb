Imports System.Collections.ObjectModel
Imports System.Windows.Forms

''' <summary>
''' The .gsb file commands of FILECOMMAND (open, openother, change, showinfo, decrypt) on files the
''' scheduled runs wrote, and the file header round trip.
''' </summary>
Public Class GsbFileTests

    ''' <summary>A full backup of Db (rows 1, 2) and a diff after adding 3, zipped and encrypted.</summary>
    Private Shared Function Backups(ByVal Work As String, ByVal Db As String) As String()
        ' Fresh deletes the whole settings key tree first, so Db is the only database the run
        ' backs up. Zipping and AES are both on, so the full and the diff carry both flags in
        ' their headers.
        List("DATABASES", Db)
        Opt("ZIP", "1") : Opt("AES", "1")
        Run("full")
        ' Row 3 exists only in the diff. A later restore shows "1,2" when it used the full alone
        ' and "1,2,3" when it applied the diff as well.
        Sql("INSERT INTO [" & Db & "].dbo.T VALUES (3)")
        Run("diff")
        ' BackupOwnDir, set by Fresh, puts the files under backup, then the server, then the
        ' database. Single fails when a run wrote no file or more than one of a kind, so index 0
        ' is always the full and index 1 the diff.
        Dim Folder As String = Path.Combine(Work, "backup", Server, Db)
        Return {Files(Folder, "*__FULL__*").Single(), Files(Folder, "*__DIFF__*").Single()}
    End Function

    ''' <summary>
    ''' FILECOMMAND as the file association starts it. Each start is a process of its own, whose
    ''' named mutex ends with it; here the one the last call dropped is collected first.
    ''' </summary>
    Private Shared Function Command(ByVal File As String, ByVal Verb As String, Optional ByVal OnForm As Action(Of Form) = Nothing) As List(Of String)
        ' Tests that call Command twice, such as the decrypt test, need the previous call's mutex
        ' finalized before the next FILECOMMAND starts.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        ' The file comes first and the verb second, as on the command line. WithDialogs returns
        ' the texts of the message boxes, which is what the showinfo test reads.
        Return WithDialogs(Sub() FILECOMMAND(New ReadOnlyCollection(Of String)({File, Verb}), False), OnForm)
    End Function

    <Fact>
    Public Sub HeaderWrittenBeforeTheDataReadsBackAndComesOffAgain()
        Dim Work As String = Fresh()
        Z_ServerDirSource = Path.Combine(Work, "tmp")
        Dim Data(9999) As Byte
        ' The fixed seed gives the same 10000 bytes on every run, so a failure repeats.
        Call New Random(1).NextBytes(Data)
        Dim F As String = Path.Combine(Work, "x.gsb")
        File.WriteAllBytes(F, Data)
        Dim H As New GSBFILEHEADER With {.DBNAME = "Sales", .SERVER = "host\inst", .Serverversion = "15.00.2000", .AUTOMODE_ID = 7,
                                          .FULL = True, .ISZIPPED = True, .CREATEDATE = New Date(2024, 5, 6, 7, 8, 9)}

        Assert.True(WriteFileWithHeader(F, H))
        Dim R As GSBFILEHEADER = ReadGSBHEADER(F)
        Assert.True(R.IS_GSB)
        Assert.Equal({"Sales", "host\inst", "15.00.2000"}, {R.DBNAME, R.SERVER, R.Serverversion})
        ' CInt(True) is -1, so multiplying by -1 maps each flag to 1 or 0. ISAES was never set on
        ' H, so 0 is expected.
        Assert.Equal({7, 1, 0, 1}, {R.AUTOMODE_ID, CInt(R.FULL) * -1, CInt(R.ISAES) * -1, CInt(R.ISZIPPED) * -1})
        Assert.Equal(H.CREATEDATE, R.CREATEDATE)
        ' Taking the header off must give back the original bytes exactly, with nothing trimmed or
        ' padded.
        Assert.True(WriteFileLessHeader(F))
        Assert.Equal(Data, File.ReadAllBytes(F))
    End Sub

    <Fact>
    Public Sub ChangeWritesTheSqlServerBackupBesideTheFile()
        Dim Work As String = Fresh()
        Dim Db As String = NewDatabase(1, 2)
        Dim Full As String = Backups(Work, Db)(0)

        ' "change" leaves a SQL Server backup with the same name but the extension .bak.
        Command(Full, "change")

        Dim Bak As String = Path.ChangeExtension(Full, ".bak")
        Dim Copy As String = "c" & Db
        ' MOVE takes the logical names Db and Db_log and puts the copy's data and log files in
        ' Work, so they don't collide with Db's own files. Sql passes the five values as @p0 to
        ' @p4.
        Sql("RESTORE DATABASE [" & Copy & "] FROM DISK = @p0 WITH MOVE @p1 TO @p2, MOVE @p3 TO @p4", Bak, Db, Path.Combine(Work, Copy & ".mdf"), Db & "_log", Path.Combine(Work, Copy & ".ldf"))
        Assert.Equal("1,2", Rows(Copy))
    End Sub

    <Fact>
    Public Sub DecryptWritesAnExportThatIsNoLongerEncrypted()
        Dim Work As String = Fresh()
        Dim Full As String = Backups(Work, NewDatabase(1, 2))(0)

        Command(Full, "decrypt")

        ' The export keeps the source folder and adds "_export" before the extension.
        Dim Export As String = Path.Combine(Path.GetDirectoryName(Full), Path.GetFileNameWithoutExtension(Full) & "_export.gsb")
        Dim H As GSBFILEHEADER = ReadGSBHEADER(Export)
        Assert.True(H.IS_GSB And H.ISZIPPED And Not H.ISAES)
        Command(Full, "change")
        Command(Export, "change")
        ' Identical .bak output from both files shows that decrypt changed only the encryption and
        ' not the data.
        Assert.Equal(File.ReadAllBytes(Path.ChangeExtension(Full, ".bak")), File.ReadAllBytes(Path.ChangeExtension(Export, ".bak")))
    End Sub

    <Fact>
    Public Sub ShowInfoTellsTheHeaderOrThatTheFileIsNoBackup()
        Dim Work As String = Fresh()
        Dim Db As String = NewDatabase(1)
        Dim Full As String = Backups(Work, Db)(0)
        Dim Other As String = Path.Combine(Work, "other.gsb")
        ' The start of a ZIP archive (a text file would make the header reader allocate its first four bytes' worth).
        File.WriteAllBytes(Other, New Byte() {&H50, &H4B, 3, 4, 20, 0, 0, 0, 8, 0})

        ' Each showinfo call must raise exactly one message box, otherwise Single fails.
        Dim Good As String = Command(Full, "showinfo").Single()
        Dim Bad As String = Command(Other, "showinfo").Single()

        Assert.Contains("""" & Db & """", Good)
        Assert.Contains("""" & Server & """", Good)
        Assert.Equal("Kein gültiges " & PNAME & "- Backupfile", Bad)
    End Sub

    <Fact>
    Public Sub OpenRestoresTheFileIntoItsDatabase()
        Dim Work As String = Fresh()
        Dim Db As String = NewDatabase(1, 2)
        Dim Full As String = Backups(Work, Db)(0)
        ' The table is emptied so any rows found afterwards can only come from the restore.
        Sql("DELETE FROM [" & Db & "].dbo.T")

        ' BeginInvoke posts the click to the form's message queue instead of running it inside the
        ' Idle handler that WithDialogs uses. The form is closed after the restore.
        Command(Full, "open", Sub(F) F.BeginInvoke(Sub()
                                                       DirectCast(F, Form2).ButtonRestore.PerformClick()
                                                       F.Close()
                                                   End Sub))

        Assert.Equal("1,2", Rows(Db))
    End Sub

    <Fact>
    Public Sub OpenListsTheBackupsOfTheDatabaseAndRestoresAFullWithItsDiff()
        Dim Work As String = Fresh()
        Dim Db As String = NewDatabase(1, 2)
        Dim Diff As String = Backups(Work, Db)(1)
        Sql("DELETE FROM [" & Db & "].dbo.T")
        Dim Listed As New List(Of String)

        Command(Diff, "open", Sub(F) F.BeginInvoke(Sub()
                                                       Dim F2 As Form2 = DirectCast(F, Form2)
                                                       For Each I As ListViewItem In F2.LV1.Items
                                                           Listed.Add(I.Text)
                                                       Next
                                                       ' Item 0 is the full and item 1 the diff. Checking
                                                       ' the diff makes the restore bring back row 3 on top
                                                       ' of rows 1 and 2.
                                                       F2.LV1.Items(1).Checked = True
                                                       F2.ButtonRestore.PerformClick()
                                                       F.Close()
                                                   End Sub))

        Assert.Equal(2, Listed.Count)
        ' The full listed for the diff carries the same number 1 in its name.
        Assert.Contains("__FULL__1__", Listed(0))
        Assert.Equal(Path.GetFileName(Diff), Listed(1))
        Assert.Equal("1,2,3", Rows(Db))
    End Sub

    <Fact>
    Public Sub OpenOtherImportsTheFullBackupUnderANewName()
        Dim Work As String = Fresh()
        Dim Db As String = NewDatabase(1, 2)
        Dim Full As String = Backups(Work, Db)(0)
        Dim Copy As String = "i" & Db

        Command(Full, "openother", Sub(F) F.BeginInvoke(Sub()
                                                            Dim F3 As Form3 = DirectCast(F, Form3)
                                                            ' The new name and the folder for its files are
                                                            ' filled in the way a user would type them.
                                                            F3.TextBox1.Text = Copy
                                                            F3.LabelDir.Text = Work
                                                            F3.ButtonRestore.PerformClick()
                                                            F.Close()
                                                        End Sub))

        Assert.Equal("1,2", Rows(Copy))
        ' The original database is untouched. It keeps row 3 from the diff that Backups wrote.
        Assert.Equal("1,2,3", Rows(Db))
    End Sub

End Class
