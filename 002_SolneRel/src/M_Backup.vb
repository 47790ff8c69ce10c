Imports Microsoft.Win32
Imports System.IO
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports Microsoft.Win32.TaskScheduler
Imports System.Text
Imports System.Threading.Thread
Imports Microsoft.VisualBasic.FileIO
Imports System.ComponentModel
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports Tamir.SharpSsh
Imports System.Net.Sockets
Imports System.Security.Cryptography




Partial Module M_Backup

    ''' <summary>
    ''' Main sets this to True for the "hide" argument and to False when there are no arguments, in
    ''' both cases just before Form1 runs.
    ''' </summary>
    Public HideForm As Boolean = False
    Private WithEvents sshCp As SFTP_Class


    Private justHadByteUpdate As Boolean = False
    Public Stream As NetworkStream

    ''' <summary>
    ''' Returns True only when DB_CONN.SN, upper-cased and trimmed, equals the fixed pattern below,
    ''' so the match ignores letter case and surrounding spaces.
    ''' </summary>
    Public Function ToOften() As Boolean
        Dim too As Boolean = False

        Select Case DB_CONN.SN.ToUpper.Trim
            Case "XXXX-XXXX-XXXX-XXXX-XXXX"
                too = True
            Case Else
                too = False
        End Select

        Return too


    End Function

    ''' <summary>
    ''' Main first reads the assembly's product, title and company attributes into PNAME, MNAME and
    ''' CNAME. It then runs setDesignGlobal and READCONN before looking at any argument, so DB_CONN
    ''' is already loaded when ToOften reads the serial. After that, only the first command-line
    ''' argument picks the mode: a hidden or visible UI instance, a scheduled run, or a file
    ''' command.
    ''' </summary>
    Public Sub Main()

        Dim InfoProvider As AssemblyAttributeInfo
        Dim Args As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Application.CommandLineArgs

        Dim M As Mutex
        InfoProvider = New AssemblyAttributeInfo
        PNAME = InfoProvider.Product.Trim
        MNAME = InfoProvider.Title.Trim
        CNAME = InfoProvider.Company.Trim
        ' Registry base path built from the assembly attributes, for example company "C" and
        ' product "P" give "Software\C\P\".
        Keyfirst = "Software\" & CNAME & "\" & PNAME & "\"

        Try
            setDesignGlobal()

            ' This must run before the argument switch because ToOften reads DB_CONN.SN.
            Call READCONN()

            If Not InfoProvider Is Nothing Then
                InfoProvider = Nothing


            End If




            If Args.Count > 0 Then

                Select Case Args.Item(0).Trim.ToLower
                    Case "hide"

                        ' The Monitor mutex allows only one UI instance; a second instance, hidden
                        ' or visible, exits without showing a form.
                        If CanMutexNeu(M, MUTART.Monitor) Then

                            HideForm = True


                            Application.Run(New Form1())
                            ' Application.Run blocks until Form1 closes, so the Monitor mutex
                            ' stays owned for the form's whole lifetime.
                            ReleaseMutexDBS(M)
                        Else
                            Application.Exit()
                            Exit Sub

                        End If
                    ' Scheduled modes are passed trimmed and lower-cased to
                    ' M_Backup_Dienst.ScheduledFunctions, and no mutex is taken on this path.
                    Case "full", "diff", "wartung"

                        If ToOften() Then
                            Call ReleaseMutexDBS(M)
                            Application.Exit()
                        End If
                        Call M_Backup_Dienst.ScheduledFunctions(Args.Item(0).Trim.ToLower)
                        Exit Sub
                    ' Any other first argument is taken as a file path, with the verb in the
                    ' second argument, and the whole collection goes to FILECOMMAND.
                    Case Else

                        If ToOften() Then
                            Call ReleaseMutexDBS(M)
                            Application.Exit()

                        End If
                        Call FILECOMMAND(Args, False)

                        Exit Sub


                End Select

            Else
                If CanMutexNeu(M, MUTART.Monitor) Then

                    HideForm = False
                    Application.Run(New Form1())
                    ReleaseMutexDBS(M)
                Else
                    Application.Exit()
                    Exit Sub

                End If


            End If

        Catch ex As Exception

            ' Err.GetException returns the exception of the current Catch, so the message shown is
            ' the one from ex.
            Dim F As Exception
            F = Err.GetException
            MyMessagebox.Show(F.Message, PNAME, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try

    End Sub
    ''' <summary>
    ''' Joins the primary server name and up to three extra ones with ", ", skipping blank entries:
    ''' ServerName "A", _1 "", _2 "B", _3 "" gives "A, B". Any exception, such as a name that is
    ''' Nothing, returns "".
    ''' </summary>
    Public Function GetAllServerName() As String
        Try
            Return DB_CONN.ServerName.Trim & IIf(DB_CONN.ServerName_1.Trim() = "", "", ", " & DB_CONN.ServerName_1.Trim()) & IIf(DB_CONN.ServerName_2.Trim() = "", "", ", " & DB_CONN.ServerName_2.Trim()) & IIf(DB_CONN.ServerName_3.Trim() = "", "", ", " & DB_CONN.ServerName_3.Trim())

        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Creates a named mutex and requests initial ownership; createdNew is written into the
    ''' function result. True therefore means this process created the mutex and owns it, and False
    ''' means the name already existed. Monitor and FileOperation use different names (the
    ''' FileOperation name adds "-App"), so a file-command instance and the UI instance do not block
    ''' each other. An exception leaves the result False.
    ''' </summary>
    Private Function CanMutexNeu(ByRef M As Mutex, ByVal MutArtS As MUTART) As Boolean
        Dim SHOWNmuart As String = ""
        CanMutexNeu = False
        Try
            Select Case MutArtS
                Case MUTART.Monitor
                    SHOWNmuart = "{11C88806-65D9-4df2-9AEA-B6A77A91B672}"
                Case MUTART.FileOperation
                    SHOWNmuart = "{11C88806-65D9-4df2-9AEA-B6A77A91B672-" & "App" & "}"
                Case MUTART.Task

                Case Else

            End Select

            M = New Mutex(True, SHOWNmuart, CanMutexNeu)
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Releases ownership and then clears the reference; errors, such as releasing a mutex this
    ''' thread does not own, are swallowed.
    ''' </summary>
    Private Sub ReleaseMutexDBS(ByRef M As Mutex)
        Try
            M.ReleaseMutex()
        Catch ex As Exception

        End Try
        Try
            If Not M Is Nothing Then
                M = Nothing
            End If
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Only probes: OpenExisting succeeds when some process currently has a mutex with that name,
    ''' and the handle is closed at once, so nothing stays held. Any failure to open gives False.
    ''' </summary>
    Private Function IsMutexExist(ByVal MutArtS As MUTART) As Boolean
        Dim M As Mutex
        Dim SHOWNmuart As String = ""
        IsMutexExist = False

        Select Case MutArtS
            Case MUTART.Monitor
                SHOWNmuart = "{11C88806-65D9-4df2-9AEA-B6A77A91B672}"
            Case MUTART.FileOperation
                SHOWNmuart = "{11C88806-65D9-4df2-9AEA-B6A77A91B672-" & "App" & "}"
            Case MUTART.Task

            Case Else

        End Select
        Try
            M = Mutex.OpenExisting(SHOWNmuart)
            IsMutexExist = True
            M.Close()
        Catch
            IsMutexExist = False
        End Try

        Try
            If Not M Is Nothing Then
                M = Nothing
            End If
        Catch

        End Try
    End Function
    ''' <summary>
    ''' Kill, then wait up to 8000 ms for exit, then Close the handle; each step has its own Try so
    ''' a failure, for example a process that has already exited, does not skip the later steps.
    ''' </summary>
    Private Sub Kill_PROZ(ByRef P As System.Diagnostics.Process)


        Try
            P.Kill()
        Catch ex As Exception

        End Try

        Try
            P.WaitForExit(8000)
        Catch ex As Exception

        End Try


        Try
            P.Close()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' If another process holds the FileOperation mutex, same-named processes showing the Form2 or
    ''' Form3 window are killed so the new request replaces them. This process then takes the mutex
    ''' itself and dispatches on the verb for .gsb files.
    ''' </summary>
    Public Sub FILECOMMAND(ByVal args As System.Collections.ObjectModel.ReadOnlyCollection(Of String), ByVal FirstStart As Boolean)

        Dim M As Mutex

        If IsMutexExist(MUTART.FileOperation) Then
            Dim p As System.Diagnostics.Process()
            Dim i As System.Diagnostics.Process
            Dim s As String
            p = System.Diagnostics.Process.GetProcessesByName(PNAME)

            If Not p Is Nothing Then
                For Each i In p
                    ' Skips the current process, which has the same process name as its siblings.
                    If Not i.Id = System.Diagnostics.Process.GetCurrentProcess.Id Then
                        s = i.MainWindowTitle.Trim.ToLower
                        ' Window titles are compared case-insensitively as PNAME followed directly
                        ' by the form name, checked in both German and English because the other
                        ' instance may run in either language.
                        If s = PNAME.Trim.ToLower & M_CCollection.GetResstringByLang(M_CCollection.LANGUAGE.de_DE, "form2_name").ToLower OrElse s = PNAME.Trim.ToLower() & M_CCollection.GetResstringByLang(M_CCollection.LANGUAGE.en_EN, "form2_name").ToLower Then
                            Call Kill_PROZ(i)
                        ElseIf s = PNAME.Trim.ToLower & M_CCollection.GetResstringByLang(M_CCollection.LANGUAGE.de_DE, "form3_name").ToLower OrElse s = PNAME.Trim.ToLower() & M_CCollection.GetResstringByLang(M_CCollection.LANGUAGE.en_EN, "form3_name").ToLower Then
                            Call Kill_PROZ(i)
                        End If


                    End If
                Next

            End If
        End If


        Try
            ' When the name is still owned elsewhere, createdNew is False and the request is
            ' dropped without a message.
            If CanMutexNeu(M, MUTART.FileOperation) Then
                Dim s1 As String

                ' args(0) is the file path and args(1) the verb; only the extension ".gsb" is
                ' handled, in any letter case.
                s1 = Path.GetExtension(args.Item(0).Trim).ToLower.Trim
                If s1 = ".gsb" Then
                    Select Case args.Item(1).Trim.ToLower

                        Case "open"
                            Dim F As Form2
                            F = New Form2
                            F.RestoreFile = args.Item(0).Trim
                            ' Application.Run blocks while the restore form is open, so the
                            ' FileOperation mutex stays owned for that time.
                            Application.Run(F)
                        Case "openother"
                            Dim F As Form3
                            F = New Form3
                            F.RestoreFile = args.Item(0).Trim
                            Application.Run(F)
                        Case "change"
                            Call ChangeGSBFILE(args.Item(0).Trim)

                        Case "showinfo"
                            Call ShowInfoGSBFILE(args.Item(0).Trim)


                        Case "decrypt"
                            Call DecryptGSBFILE(args.Item(0).Trim)

                        Case Else

                    End Select

                End If


            End If
            Call ReleaseMutexDBS(M)
        Catch ex As Exception
            Dim F As Exception
            F = Err.GetException
            MyMessagebox.Show(F.Message, PNAME, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try

    End Sub
    ''' <summary>
    ''' Works on a copy in Z_ServerDirSource named by a new GUID plus ".tmp", so the source file is
    ''' never changed. The header is read and stripped, the payload is decrypted with key G.SNN, and
    ''' the header is written back with ISAES cleared. The result is then moved next to the source
    ''' as "&lt;name&gt;_export.gsb", so D:\b\x.gsb gives D:\b\x_export.gsb.
    ''' </summary>
    Private Sub DecryptGSBFILE(ByVal FileN As String)
        Dim DBvac As String = ""
        Dim DBMainFile As String = ""


        Try

            Dim N As Guid
            N = Guid.NewGuid()
            DBvac = Path.Combine(Z_ServerDirSource, N.ToString() & ".tmp")
            DBMainFile = Path.Combine(Path.GetDirectoryName(FileN), Path.GetFileNameWithoutExtension(FileN) & "_export" & ".gsb")

            Dim G As GSBFILEHEADER
            File.Copy(FileN, DBvac)
            G = ReadGSBHEADER(DBvac)
            If G.IS_GSB = True Then
                ' Only encrypted GSB files are converted; unencrypted or unrecognized files get
                ' the db_file_encrypt_not message.
                If G.ISAES = True Then


                    ' The header is removed before decryption and restored afterwards, so only the
                    ' payload goes through AES.DecryptFile and the result carries a header that
                    ' says it is not encrypted.
                    Call WriteFileLessHeader(DBvac)
                    Call AES.DecryptFile(DBvac, G.SNN)
                    G.ISAES = False
                    Call WriteFileWithHeader(DBvac, G)
                    ' An existing export is deleted first because File.Move throws when the target
                    ' already exists.
                    If File.Exists(DBMainFile) Then
                        File.Delete(DBMainFile)
                    End If
                    File.Move(DBvac, DBMainFile)
                    If File.Exists(DBvac) Then
                        Try
                            File.Delete(DBvac)
                        Catch

                        End Try

                    End If
                    MyMessagebox.Show(GetResstring("db_file_encrypt", {Path.GetFileName(FileN), Path.GetFileName(DBMainFile)}), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Else
                    MyMessagebox.Show(GetResstring("db_file_encrypt_not", {Path.GetFileName(FileN)}), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If
            Else

                MyMessagebox.Show(GetResstring("db_file_encrypt_not", {Path.GetFileName(FileN)}), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If


            ' Removes the temporary copy on the paths that did not move it away.
            If File.Exists(DBvac) Then
                Try
                    File.Delete(DBvac)
                Catch

                End Try

            End If


        Catch ex As Exception
            ' Any failure shows the error message and removes the temporary copy if it is still
            ' there.
            MyMessagebox.Show(GetResstring("db_file_encrypt_error", {Path.GetFileName(FileN)}), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            If File.Exists(DBvac) Then
                Try
                    File.Delete(DBvac)
                Catch

                End Try

            End If

        End Try

    End Sub

    ''' <summary>
    ''' Reads the header straight from the given file, without a copy, and builds the text in German
    ''' when M_CCollection.Lang is de_DE and in English otherwise. AUTOMODE_ID -1 is shown as a
    ''' manual backup; any other value is shown as automatic with that ID. A failed read lands in
    ''' the Catch and shows the "not valid" text.
    ''' </summary>
    Private Sub ShowInfoGSBFILE(ByVal File As String)
        Dim G As GSBFILEHEADER
        Dim sGSB As String = ""

        Try

            G = ReadGSBHEADER(File)
            If M_CCollection.Lang = M_CCollection.LANGUAGE.de_DE Then


                If G.IS_GSB Then
                    sGSB &= "Backup von Datenbank: " & Chr(34) & G.DBNAME & Chr(34) & " auf Server: " & Chr(34) & G.SERVER & Chr(34)
                    sGSB &= vbCrLf & "MS SQL Server Version: " & G.Serverversion
                    sGSB &= vbCrLf & vbCrLf & "erstellt am: " & G.CREATEDATE.ToString("dd.MM.yyyy") & " um: " & G.CREATEDATE.ToString("HH:mm") & " Uhr"
                    sGSB &= vbCrLf & "erstellt mit " & PNAME & " Version: " & G.GSBVERSION.ToString(3)
                    If G.AUTOMODE_ID = -1 Then
                        sGSB &= vbCrLf & vbCrLf & "Backupmode: " & Chr(34) & IIf(G.FULL, "Komplett", "Differentiell") & "/manuell" & Chr(34)
                    Else
                        sGSB &= vbCrLf & vbCrLf & "Backupmode: " & Chr(34) & IIf(G.FULL, "Komplett", "Differentiell") & "/automatisch" & Chr(34) & " ID: " & G.AUTOMODE_ID.ToString
                    End If

                    sGSB &= vbCrLf & vbCrLf & "Verschlüsselt: " & IIf(G.ISAES, "Ja", "Nein")
                    sGSB &= vbCrLf & "Komprimiert: " & IIf(G.ISZIPPED, "Ja", "Nein")
                    MyMessagebox.Show(sGSB, PNAME & " Datei Info", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Else
                    sGSB = "Kein gültiges " & PNAME & "- Backupfile"
                    MyMessagebox.Show(sGSB, PNAME & " Datei Info", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

                End If

            Else 'English


                If G.IS_GSB Then
                    sGSB &= "Backup of database: " & Chr(34) & G.DBNAME & Chr(34) & " on server: " & Chr(34) & G.SERVER & Chr(34)
                    sGSB &= vbCrLf & "MS SQL Server Version: " & G.Serverversion
                    ' "HH:mm tt" prints a 24-hour time followed by the culture's AM/PM designator,
                    ' for example "14:30 PM" under an English culture.
                    sGSB &= vbCrLf & vbCrLf & "build on: " & G.CREATEDATE.ToString("dd.MM.yyyy") & " at: " & G.CREATEDATE.ToString("HH:mm tt")
                    sGSB &= vbCrLf & "build with " & PNAME & " version: " & G.GSBVERSION.ToString(3)
                    If G.AUTOMODE_ID = -1 Then
                        sGSB &= vbCrLf & vbCrLf & "Backupmode: " & Chr(34) & IIf(G.FULL, "complete", "differential") & "/manual" & Chr(34)
                    Else
                        sGSB &= vbCrLf & vbCrLf & "Backupmode: " & Chr(34) & IIf(G.FULL, "complete", "differential") & "/automode" & Chr(34) & " ID: " & G.AUTOMODE_ID.ToString

                    End If

                    sGSB &= vbCrLf & vbCrLf & "Encrypted: " & IIf(G.ISAES, "Yes", "No")
                    sGSB &= vbCrLf & "Zipped: " & IIf(G.ISZIPPED, "Yes", "No")

                    MyMessagebox.Show(sGSB, PNAME & " File Info", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Else
                    sGSB = "This is not a valide " & PNAME & "- Backupfile"
                    MyMessagebox.Show(sGSB, PNAME & " File Info", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

                End If

            End If


        Catch

            If M_CCollection.Lang = M_CCollection.LANGUAGE.de_DE Then
                sGSB = "Kein gültiges " & PNAME & "- Backupfile"
                MyMessagebox.Show(sGSB, PNAME & " Datei Info", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

            Else
                sGSB = "This is not a valide " & PNAME & "- Backupfile"
                MyMessagebox.Show(sGSB, PNAME & " File Info", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

            End If
        End Try

    End Sub

    ''' <summary>
    ''' Turns a .gsb file into a plain .bak file next to it, overwriting any existing one, by way of
    ''' a GUID-named temporary copy. For a recognized header, the header is stripped and the payload
    ''' is decrypted and unzipped as the flags require. An unrecognized file is copied to .bak
    ''' unchanged.
    ''' </summary>
    Private Sub ChangeGSBFILE(ByVal FileN As String)
        Dim DBvac As String = ""


        Try

            Dim N As Guid
            N = Guid.NewGuid()
            DBvac = Path.Combine(Z_ServerDirSource, N.ToString() & ".tmp")


            Dim G As GSBFILEHEADER
            File.Copy(FileN, DBvac)
            G = ReadGSBHEADER(DBvac)
            If G.IS_GSB = True Then
                Call WriteFileLessHeader(DBvac)
                ' Decryption runs before unzipping, so UnZipDBFile receives the decrypted payload.
                If G.ISAES Then
                    Call AES.DecryptFile(DBvac, G.SNN)
                End If
                If G.ISZIPPED Then
                    Call AES.UnZipDBFile(DBvac)
                End If

            End If
            File.Copy(DBvac, Path.Combine(Path.GetDirectoryName(FileN), Path.GetFileNameWithoutExtension(FileN) & ".bak"), True)

            If File.Exists(DBvac) Then
                Try
                    File.Delete(DBvac)
                Catch

                End Try
            End If

            MyMessagebox.Show(GetResstring("db_file_changed", {Path.GetFileName(FileN), Path.GetFileNameWithoutExtension(FileN) & ".bak"}), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception

            MyMessagebox.Show(GetResstring("db_file_changed_not", {Path.GetFileName(FileN)}), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            If File.Exists(DBvac) Then
                Try
                    File.Delete(DBvac)
                Catch

                End Try

            End If

        End Try

    End Sub

    ''' <summary>
    ''' Walks the embedded license resources lic0 to licN, where N is the licCount resource string
    ''' converted implicitly; the upper bound is inclusive, so licCount+1 entries are checked. Each
    ''' entry is deserialized and its HASH is compared with CreateHash of the trimmed, upper-cased
    ''' serial. The first match returns LIZCOUNT and sets LIZENZNEHMER. No match, or any error such
    ''' as a missing resource, returns -1.
    ''' </summary>
    Public Function CheckLic(ByVal SN As String) As Integer
        Dim LIC As LIZ_S.DBSAVELIZ_S.Serializer.LIZS

        CheckLic = -1

        Try

            ' Cleared first so a failed check leaves no licensee from an earlier call.
            LIZENZNEHMER = ""
            For x As Integer = 0 To My.Resources.lic.ResourceManager.GetString("licCount")

                If CreateHash(SN.ToUpper.Trim) = CType(LIZ_S.DBSAVELIZ_S.Serializer.DeSerializeObject(My.Resources.lic.ResourceManager.GetObject("lic" & x.ToString.Trim)), LIZ_S.DBSAVELIZ_S.Serializer.LIZS).HASH Then
                    LIC = CType(LIZ_S.DBSAVELIZ_S.Serializer.DeSerializeObject(My.Resources.lic.ResourceManager.GetObject("lic" & x.ToString.Trim)), LIZ_S.DBSAVELIZ_S.Serializer.LIZS)
                    CheckLic = LIC.LIZCOUNT
                    ' The licensee is read in its own Try, so a failure here keeps the count
                    ' already assigned.
                    Try
                        LIC = CType(LIZ_S.DBSAVELIZ_S.Serializer.DeSerializeObject(My.Resources.lic.ResourceManager.GetObject("lic" & x.ToString.Trim)), LIZ_S.DBSAVELIZ_S.Serializer.LIZS)
                        LIZENZNEHMER = LIC.LIZENZNEHMER.Trim
                    Catch

                    End Try
                    Exit For
                End If
            Next

        Catch ex As Exception
            CheckLic = -1
        End Try
    End Function
    ''' <summary>
    ''' MD5 of the serial's bytes in Encoding.Default, the system ANSI code page, turned back into a
    ''' string with the same encoding rather than hex. The resulting 16-character text therefore
    ''' depends on the machine's code page.
    ''' </summary>
    Private Function CreateHash(ByVal SecretInformation As String) As String
        Dim hash() As Byte
        Dim objCrypto As New MD5CryptoServiceProvider

        hash = objCrypto.ComputeHash(Encoding.Default.GetBytes(SecretInformation))

        CreateHash = Encoding.Default.GetString(hash)
    End Function


    ''' <summary>
    ''' Directory.CreateDirectory also creates missing parent folders; the Exists check only returns
    ''' early.
    ''' </summary>
    Public Sub CreateDir(ByVal Folder As String)

        If Directory.Exists(Folder) Then Exit Sub
        Directory.CreateDirectory(Folder)
    End Sub

    ''' <summary>
    ''' Opens a folder browser rooted at the Desktop and preselects VorgabePfad when it is not
    ''' empty. Returns the chosen path, or String.Empty when the dialog is not confirmed with OK.
    ''' </summary>
    Public Function GetFolderName(Optional ByVal VorgabePfad As String = "") As String
        Dim strResult As String = String.Empty
        Dim objFolderBrowserDlg As New FolderBrowserDialog
        objFolderBrowserDlg.RootFolder = Environment.SpecialFolder.Desktop
        If VorgabePfad <> "" Then objFolderBrowserDlg.SelectedPath = VorgabePfad
        objFolderBrowserDlg.Description = GetResstring("Verzeichnis_auswählen")

        If objFolderBrowserDlg.ShowDialog = DialogResult.OK Then
            strResult = objFolderBrowserDlg.SelectedPath
        End If

        Return strResult
    End Function


End Module
