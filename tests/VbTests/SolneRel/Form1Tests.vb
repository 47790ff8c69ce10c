Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32.TaskScheduler

''' <summary>
''' The main window: its settings saved and loaded again, the mail check, back up now and the
''' scheduled tasks; the connection, FTP and mail tests, language, maintenance now and the tray.
''' The window is built but not shown (but for the tray); its handlers are called as the events would.
''' </summary>
Public Class Form1Tests

    ''' <summary>
    ''' Call_ runs a private instance method by name in place of the event, with the arguments the
    ''' handler expects. MethodInfo.Invoke wraps any exception the method throws in a
    ''' TargetInvocationException.
    ''' </summary>
    Private Shared Function Call_(ByVal F As Form1, ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Return GetType(Form1).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, Args)
    End Function

    ''' <summary>
    ''' The values are turned into strings in the same order as the expected array, so Booleans come
    ''' out as "True"/"False" and decimals in current-culture form, such as "12.5".
    ''' </summary>
    Private Shared Function Shown(ByVal F As Form1) As String()
        Return {F.ComboBoxInstance.Text, F.CheckBox1.Checked, F.NUD_TOUT.Value, F.CheckBoxSysDB.Checked,
                String.Join(",", F.CheckedListBoxDB.CheckedItems.Cast(Of String)), F.CheckBoxOwnDir.Checked, F.TextBoxDir.Text,
                String.Join(",", F.LBPATHS.Items.Cast(Of String)), F.RadioButton3.Checked, F.TB_FTPServer.Text, F.TB_FTPName.Text,
                F.LabelFTP.Text, F.RBFTP3.Checked, F.UD_FTPPORT.Value, F.UD_FTPRESPONSETIMEOUT.Value, F.RB_EE2.Checked, F.RB_EM0.Checked,
                F.TB_smtp_server.Text, F.UD_smtp_port.Value, F.CheckBox_ssl.Checked, F.NumericUpDown_Aufbewahrung.Value,
                F.nud_IndexProz_min.Value, F.nud_IndexProz_max.Value, F.TextBoxTaskvor.Text, F.TextBoxTasknachArg.Text,
                F.NumericUpDownTaskvor.Value, F.CheckBoxAES.Checked, F.CheckBoxZIP.Checked}
    End Function

    <Fact>
    Public Sub SavedSettingsComeBackIntoANewWindow()
        Dim Work As String = Fresh()
        Dim Db As String = NewDatabase(1)
        ' READCONN runs before LadenDBopt, so the window loads from this test's fresh settings.
        READCONN()
        Dim F As New Form1
        Call_(F, "LadenDBopt")
        F.ComboBoxInstance.Text = Server
        F.CheckBox1.Checked = False
        F.TextBox1.Text = Env("SQLSTANDIN_USER") : F.TextBox2.Text = Env("SQLSTANDIN_PASSWORD")
        ' The first save stores the server and login. After it, the database list must hold Db,
        ' otherwise IndexOf gives -1 and SetItemChecked throws.
        Call_(F, "SichernDBopt")
        F.CheckedListBoxDB.SetItemChecked(F.CheckedListBoxDB.Items.IndexOf(Db), True)
        F.NUD_TOUT.Value = 5 : F.CheckBoxSysDB.Checked = True : F.CheckBoxOwnDir.Checked = False
        F.TextBoxDir.Text = Path.Combine(Work, "backup")
        ' ZPATHS is set on DB_CONN rather than through a control, and is expected back in LBPATHS.
        DB_CONN.ZPATHS = {Work}
        F.RadioButton3.Checked = True : F.TB_FTPServer.Text = "127.0.0.1:2121" : F.TB_FTPName.Text = "ftpuser"
        F.LabelFTP.Text = "/sich/" : F.RBFTP3.Checked = True : F.UD_FTPPORT.Value = 2222 : F.UD_FTPRESPONSETIMEOUT.Value = 7
        F.RB_EE2.Checked = True : F.RB_EM0.Checked = True : F.TB_smtp_server.Text = "mail.example.org" : F.UD_smtp_port.Value = 587
        F.CheckBox_ssl.Checked = True : F.NumericUpDown_Aufbewahrung.Value = 14 : F.nud_IndexProz_min.Value = 12.5D : F.nud_IndexProz_max.Value = 40
        F.TextBoxTaskvor.Text = "/bin/true" : F.TextBoxTasknachArg.Text = "-v" : F.NumericUpDownTaskvor.Value = 3
        F.CheckBoxAES.Checked = True : F.CheckBoxZIP.Checked = True

        Call_(F, "SichernDBopt")
        ' Clearing DB_CONN and reading again makes the second window show only what was saved, not
        ' what is still in memory.
        DB_CONN = New DB_CONN_STRUCTURE
        READCONN()
        Dim G As New Form1
        Call_(G, "LadenDBopt")

        Assert.Equal({Server, "False", "5", "True", Db, "False", Path.Combine(Work, "backup"), Work, "True", "127.0.0.1:2121", "ftpuser",
                      "/sich/", "True", "2222", "7", "True", "True", "mail.example.org", "587", "True", "14", "12.5", "40", "/bin/true", "-v",
                      "3", "True", "True"}, Shown(G))
        F.Dispose() : G.Dispose()
    End Sub

    ''' <summary>A port on this machine that answers, within the SMTP port field's range.</summary>
    Private Shared Function OpenPort() As TcpListener
        ' Ports are tried from 10000 upward, and a SocketException means the port is taken, so the
        ' next one is tried. If all are taken the result is Nothing, and the caller fails on
        ' LocalEndpoint.
        For P As Integer = 10000 To 11999
            Try
                Dim L As New TcpListener(IPAddress.Loopback, P)
                L.Start()
                Return L
            Catch ex As SocketException
            End Try
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Each row plants one fault. Message is the resource key of the check expected to fail first,
    ''' or Nothing where all checks must pass, including "off" with a blank server.
    ''' </summary>
    <Theory>
    <InlineData("", "isMail_Server")>
    <InlineData("sender", "isMail_Absender")>
    <InlineData("recipients", "isMail_Empfänger_da")>
    <InlineData("recipient2", "isMail_Empfänger2Check")>
    <InlineData("closed", "isMail_Portcheck")>
    <InlineData("ok", Nothing)>
    <InlineData("off", Nothing)>
    Public Sub MailCheckNamesTheFirstWrongField(ByVal Fault As String, ByVal Message As String)
        Fresh()
        Dim L As TcpListener = OpenPort()
        Dim F As New Form1
        F.RB_EM1.Checked = True
        ' Checking RB_EM0 unchecks RB_EM1 in the same group, which turns mail off.
        If Fault = "off" Then F.RB_EM0.Checked = True
        ' The server is blank both for the empty fault and for "off".
        F.TB_smtp_server.Text = If(Fault = "" Or Fault = "off", "", "127.0.0.1")
        F.UD_smtp_port.Value = CType(L.LocalEndpoint, IPEndPoint).Port
        F.TB_smtp_absender.Text = If(Fault = "sender", "backup@", "backup@example.org")
        F.TB_smtp_empfaenger1.Text = If(Fault = "recipients", "", "admin@example.org")
        F.TB_smtp_empfaenger2.Text = If(Fault = "recipient2", "admin example.org", "")
        ' Only the "closed" case stops the listener before the check; the other cases keep the
        ' port answering until the check is done.
        If Fault = "closed" Then L.Stop()

        Dim Valid As Boolean
        ' WithDialogs collects the texts of the dialogs raised during the call.
        Dim Texts As List(Of String) = WithDialogs(Sub() Valid = CBool(Call_(F, "IsValidMAIL", True)))

        L.Stop()
        F.Dispose()
        If Message Is Nothing Then
            Assert.Empty(Texts)
            Assert.True(Valid)
        Else
            Assert.False(Valid)
            ' Single requires exactly one dialog. Its text must begin with the field's message,
            ' filled with server and port, and end with the not-saved notice.
            Assert.StartsWith(GetResstring(Message, "127.0.0.1", F.UD_smtp_port.Value.ToString), Texts.Single())
            Assert.EndsWith(GetResstring("isMail_notsave"), Texts.Single())
        End If
    End Sub

    <Fact>
    Public Sub BackUpNowWritesAGsbFileOfEachDatabase()
        Dim Work As String = Fresh()
        Dim Db As String = NewDatabase(1, 2)
        List("DATABASES", Db)
        ' ZIP and AES are switched on so the header flags can be checked.
        Opt("ZIP", "1") : Opt("AES", "1")
        READCONN()
        Dim F As New Form1
        Call_(F, "LadenDBopt")

        WithDialogs(Sub() Call_(F, "MenuItem_SaveDB_Click", F.MenuItem_SaveDB, EventArgs.Empty))

        F.Dispose()
        ' The backup must land as exactly one .gsb file under backup, then the server, then the
        ' database name.
        Dim H As GSBFILEHEADER = ReadGSBHEADER(Files(Path.Combine(Work, "backup", Server, Db), "*.gsb").Single())
        Assert.Equal(Db, H.DBNAME)
        Assert.True(H.FULL And H.ISZIPPED And H.ISAES)
    End Sub

    <Fact>
    Public Sub BackUpNowListsADatabaseWhoseUploadFailsOnlyAsFailed()
        Fresh()
        Dim Db As String = NewDatabase(1)
        List("DATABASES", Db)
        ' Port 0 lets the system pick a free port. Stopping the listener leaves that port closed,
        ' so the FTP upload cannot connect.
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        DbOpt("BACKUPMODE", "ftp") : DbOpt("FTP_SSL", "2") : DbOpt("FTP_SERVER", "127.0.0.1:" & CType(Listener.LocalEndpoint, IPEndPoint).Port)
        Listener.Stop()
        READCONN()
        Dim F As New Form1
        Call_(F, "LadenDBopt")

        ' The last dialog is the summary report.
        Dim Report As String = WithDialogs(Sub() Call_(F, "MenuItem_SaveDB_Click", F.MenuItem_SaveDB, EventArgs.Empty)).Last()

        F.Dispose()
        ' The report is split at the error heading, and Db must appear only in the part after it.
        Dim Parts() As String = Report.Split({GetResstring("db_backup_error")}, StringSplitOptions.None)
        Assert.DoesNotContain(Db, Parts(0))
        Assert.Contains(Db, Parts(1))
    End Sub

    <Fact>
    Public Sub TaskOfTheDiffButtonRunsTheProgramWithDiffUntilDeleted()
        Fresh()
        Environment.SetEnvironmentVariable("TASKSCHEDULER_DIR", NewDir())
        Dim F As New Form1

        ' One handler serves these buttons, and the sender selects the task, here the diff one.
        ' The second lambda answers the task dialog with OK.
        WithDialogs(Sub() Call_(F, "Button_Gesamt_Edit_Click", F.Button_Diff_Edit, EventArgs.Empty),
                    Sub(L) L.DialogResult = DialogResult.OK)
        Dim A As ExecAction
        Using TS As New TaskService
            Dim T = TS.GetTask(PNAME & "_diff")
            A = CType(T.Definition.Actions(0), ExecAction)
            Assert.Equal(GetResstring("Task_comment_diff", PNAME), T.Definition.RegistrationInfo.Description)
        End Using
        ' The deletion is likewise chosen by the sender; the assertions below show this item
        ' removes the diff task.
        Call_(F, "Button_Gesamt_Delete_Click", F.ToolStripMenuItem7, EventArgs.Empty)

        Assert.Equal("diff", A.Arguments)
        ' Once the task is gone, the grid's first row shows the "no differential backup" text.
        Assert.Equal(GetResstring("keineDifferentielleSicherung"), F.GV_Diff.Rows(0).Cells(1).Value)
        Using TS As New TaskService
            Assert.Null(TS.GetTask(PNAME & "_diff"))
        End Using
        F.Dispose()
    End Sub

    <Fact>
    Public Sub ConnectionTestRefusesAWrongLoginAndAcceptsTheRightOne()
        Fresh()
        Dim F As New Form1
        F.ComboBoxInstance.Text = Server : F.CheckBox1.Checked = False
        ' A wrong user with the right password must be refused.
        F.TextBox1.Text = "nobody" : F.TextBox2.Text = Env("SQLSTANDIN_PASSWORD")
        Dim Texts As List(Of String) = WithDialogs(Sub() Call_(F, "Button1_Click", F.Button1, EventArgs.Empty))
        F.TextBox1.Text = Env("SQLSTANDIN_USER")
        Texts.AddRange(WithDialogs(Sub() Call_(F, "Button1_Click", F.Button1, EventArgs.Empty)))

        F.Dispose()
        ' Exactly two dialogs are expected, failure then success, each naming the server.
        Assert.Equal({GetResstring("Test_conn_false", Server), GetResstring("Test_conn_true", Server)}, Texts)
    End Sub

    <Fact>
    Public Sub FtpLoginListsTheFolderAndTheWriteTestPasses()
        Fresh()
        ' A random folder name keeps runs apart on the shared FTP root.
        Dim Folder As String = "ftp" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Directory.CreateDirectory(Path.Combine(Env("FTP_ROOT"), Folder, "sub"))
        File.WriteAllText(Path.Combine(Env("FTP_ROOT"), Folder, "a.txt"), "a")
        Dim F As New Form1
        F.RBFTP1.Checked = True : F.TB_FTPServer.Text = "127.0.0.1:" & Env("FTP_PORT") : F.LabelFTP.Text = "/" & Folder & "/"
        F.TB_FTPName.Text = Env("FTP_USER") : F.TB_FTPPW.Text = Env("FTP_PASSWORD")

        Dim Texts As List(Of String) = WithDialogs(Sub() Call_(F, "B_FTPTest_Click", F.B_FTPTest, EventArgs.Empty))
        ' Each item is written as text and image index: ".." has 0, the subfolder 1, and the file
        ' -1.
        Dim Listed As String() = F.LVFTP.Items.Cast(Of ListViewItem).Select(Function(I) I.Text & ":" & I.ImageIndex).ToArray()
        Texts.AddRange(WithDialogs(Sub() Call_(F, "B_FTPTestWrite_Click", F.B_FTPTestWrite, EventArgs.Empty)))

        F.Dispose()
        Assert.Equal({"..:0", "sub:1", "a.txt:-1"}, Listed)
        Assert.Equal({GetResstring("Test_ftp_write_true", F.TB_FTPServer.Text)}, Texts)
        ' The write test's upload into the chosen folder is checked through the FTP server's log.
        Assert.Contains("STOR " & Path.Combine(Env("FTP_ROOT"), Folder, "DBSAVEtest.txt") & " completed=1", File.ReadAllText(Path.Combine(Env("PEERS_DIR"), "ftp.log")))
    End Sub

    <Fact>
    Public Sub FtpDownloadOfAMissingFileFailsAndLeavesNoFile()
        Dim Local As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".tmp")
        Dim FTPC As New ftpclient("127.0.0.1:" & Env("FTP_PORT"), Env("FTP_USER"), Env("FTP_PASSWORD"))

        ' The failed download must not leave a local file behind.
        Assert.IsType(Of Net.WebException)(Record.Exception(Sub() FTPC.download("/" & Guid.NewGuid().ToString("N") & ".gsb", Local, True)))
        Assert.False(File.Exists(Local))
    End Sub

    <Fact>
    Public Sub TestMailReachesTheSmtpServer()
        Fresh()
        Dim F As New Form1
        F.TB_smtp_server.Text = "127.0.0.1" : F.UD_smtp_port.Value = CInt(Env("SMTP_PORT"))
        F.TB_smtp_absender.Text = "backup@example.org" : F.TB_smtp_empfaenger1.Text = "admin@example.org"

        Dim Texts As List(Of String) = WithDialogs(Sub() Call_(F, "Button2_Click", F.Button2, EventArgs.Empty))

        F.Dispose()
        ' The success dialog's text is also the mail body, and exactly one delivered mail must
        ' carry it.
        Dim Body As String = GetResstring("Mail_test_erfolg_body", PNAME, SystemInformation.ComputerName.Trim)
        Assert.Equal({Body}, Texts)
        Assert.Single(Mails(Body))
    End Sub

    <Fact>
    Public Sub LanguageMenuSwitchesTheCaptionsAndTheSavedLanguage()
        Fresh()
        READCONN()
        Dim F As New Form1
        Call_(F, "LadenDBopt")

        ' One handler serves both language items, and the English item as sender switches to
        ' English.
        Call_(F, "ToolStripMenuItem_Deutsch_Click", F.ToolStripMenuItem_English, EventArgs.Empty)
        Dim English As String = F.GroupBox7.Text
        WithDialogs(Sub() Call_(F, "ToolStripButtonSave_Click", F.ToolStripButtonSave, EventArgs.Empty))
        ' The saved language is read straight from the registry after saving.
        Dim Saved As String = RegNet.REG_GetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "LANG", "", False)
        Call_(F, "ToolStripMenuItem_Deutsch_Click", F.ToolStripMenuItem_Deutsch, EventArgs.Empty)

        F.Dispose()
        Assert.Equal({"FTP- settings", "1", "FTP- Einstellungen", "0"}, {English, Saved, F.GroupBox7.Text, CStr(M_CCollection.Lang)})
    End Sub

    <Fact>
    Public Sub MaintenanceNowRebuildsAFragmentedIndex()
        Fresh()
        Dim A As String = NewDatabase(1)
        List("DATABASES", A)
        Sql("USE [" & A & "]" & vbLf & "CREATE INDEX ix ON dbo.T (v)")
        Dim DbFile As String = Path.Combine(Env("SQLSTANDIN_DATA"), A & ".db")
        ' The stored value for ix is raised from 0 to 42.5 in the data file; maintenance must
        ' rebuild the index and bring it back to 0.
        File.WriteAllText(DbFile, File.ReadAllText(DbFile).Replace("[ix] 0", "[ix] 42.5"))
        READCONN()
        Dim F As New Form1

        Dim Texts As List(Of String) = WithDialogs(Sub() Call_(F, "MenuItem_Wartung_Click", F.MenuItem_Wartung, EventArgs.Empty))

        F.Dispose()
        ' Carriage returns are removed, so the check holds for either line ending.
        Assert.Contains("[ix] 0" & vbLf, File.ReadAllText(DbFile).Replace(vbCr, ""))
        Assert.Contains("REBUILD", Texts.Single())
    End Sub

    <Fact>
    Public Sub ClosingHidesTheWindowToTheTrayUntilTheUserExits()
        Fresh()
        Opt("SHOWSN", "0")
        READCONN()
        Dim F As New Form1
        F.Show()
        ' DoEvents lets the window finish showing before Close is called.
        Application.DoEvents()

        F.Close()
        ' Close must only hide the window, not dispose it.
        Dim Hidden As Boolean = Not F.Visible And Not F.IsDisposed
        Call_(F, "MenuItem_show_Click", F.MenuItem_show, EventArgs.Empty)
        Dim ShownAgain As Boolean = F.Visible
        ' The exit question is answered Yes, and it is the only dialog expected.
        Dim Texts As List(Of String) = WithDialogs(Sub() Call_(F, "MenuItem_end_Click", F.MenuItem_end, EventArgs.Empty), Answer:=DialogResult.Yes)

        Assert.Equal({True, True, True, False}, {Hidden, ShownAgain, F.IsDisposed, F.NotifyIcon1.Visible})
        Assert.Equal({GetResstring("endAbfrage", MNAME)}, Texts)
    End Sub

    <Fact>
    Public Sub ExtraPathsDialogTicksASavedFolderAndKeepsItOnOk()
        Fresh()
        Dim B As String = Path.Combine(NewDir(), "a", "b")
        Directory.CreateDirectory(Path.Combine(B, "c"))
        Dim F As New FormPATHS
        ' The saved folder is set before Show, so the tree can tick it while loading.
        F.ZPATHSTMP = {B}
        F.Show()
        Application.DoEvents()

        Dim Node As TreeNode = F.KTV.Nodes.Cast(Of TreeNode).First(Function(N) N.Text = Path.GetPathRoot(B))
        ' Skip(1) drops the part before the first separator, which the root node already stands
        ' for: empty on Unix, the drive on Windows.
        For Each Part As String In B.Split(Path.DirectorySeparatorChar).Skip(1)
            Node = Node.Nodes.Cast(Of TreeNode).First(Function(N) N.Text = Part)
        Next
        Dim Ticked As CheckState = CType(Node.Tag, CustomTreeView.CustomNodeState).Ccheckstate
        F.OK_Button.PerformClick()

        Assert.Equal(CheckState.Checked, Ticked)
        ' OK must keep the saved list unchanged.
        Assert.Equal({B}, F.ZPATHSTMP)
        F.Dispose()
    End Sub
End Class
