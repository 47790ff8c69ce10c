Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32.TaskScheduler
Imports SolneRel

''' <summary>
''' The main window: its settings saved and loaded again, the mail check, back up now and the
''' scheduled tasks. The window is built but not shown; its handlers are called as the events would.
''' </summary>
Public Class Form1Tests

    Private Shared Function Call_(ByVal F As Form1, ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Return GetType(Form1).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, Args)
    End Function

    Private Shared Function Shown(ByVal F As Form1) As String()
        Return {F.ComboBoxInstance.Text, F.CheckBox1.Checked, F.NUD_TOUT.Value, F.CheckBoxSysDB.Checked,
                String.Join(",", F.CheckedListBoxDB.CheckedItems.Cast(Of String)), F.CheckBoxOwnDir.Checked, F.TextBoxDir.Text,
                String.Join(",", F.LBPATHS.Items.Cast(Of String)), F.RadioButton3.Checked, F.TB_FTPServer.Text, F.TB_FTPName.Text,
                F.LabelFTP.Text, F.RBFTP3.Checked, F.UD_FTPRESPONSETIMEOUT.Value, F.RB_EE2.Checked, F.RB_EM0.Checked,
                F.TB_smtp_server.Text, F.UD_smtp_port.Value, F.CheckBox_ssl.Checked, F.NumericUpDown_Aufbewahrung.Value,
                F.nud_IndexProz_min.Value, F.nud_IndexProz_max.Value, F.TextBoxTaskvor.Text, F.TextBoxTasknachArg.Text,
                F.NumericUpDownTaskvor.Value, F.CheckBoxAES.Checked, F.CheckBoxZIP.Checked}
    End Function

    <Fact>
    Public Sub SavedSettingsComeBackIntoANewWindow()
        Dim Work As String = Fresh()
        Dim Db As String = NewDatabase(1)
        READCONN()
        Dim F As New Form1
        Call_(F, "LadenDBopt")
        F.ComboBoxInstance.Text = Server
        F.CheckBox1.Checked = False
        F.TextBox1.Text = Env("SQLSTANDIN_USER") : F.TextBox2.Text = Env("SQLSTANDIN_PASSWORD")
        Call_(F, "SichernDBopt")
        F.CheckedListBoxDB.SetItemChecked(F.CheckedListBoxDB.Items.IndexOf(Db), True)
        F.NUD_TOUT.Value = 5 : F.CheckBoxSysDB.Checked = True : F.CheckBoxOwnDir.Checked = False
        F.TextBoxDir.Text = Path.Combine(Work, "backup")
        DB_CONN.ZPATHS = {Work}
        F.RadioButton3.Checked = True : F.TB_FTPServer.Text = "127.0.0.1:2121" : F.TB_FTPName.Text = "ftpuser"
        F.LabelFTP.Text = "/sich/" : F.RBFTP3.Checked = True : F.UD_FTPRESPONSETIMEOUT.Value = 7
        F.RB_EE2.Checked = True : F.RB_EM0.Checked = True : F.TB_smtp_server.Text = "mail.example.org" : F.UD_smtp_port.Value = 587
        F.CheckBox_ssl.Checked = True : F.NumericUpDown_Aufbewahrung.Value = 14 : F.nud_IndexProz_min.Value = 12.5D : F.nud_IndexProz_max.Value = 40
        F.TextBoxTaskvor.Text = "/bin/true" : F.TextBoxTasknachArg.Text = "-v" : F.NumericUpDownTaskvor.Value = 3
        F.CheckBoxAES.Checked = True : F.CheckBoxZIP.Checked = True

        Call_(F, "SichernDBopt")
        DB_CONN = New DB_CONN_STRUCTURE
        READCONN()
        Dim G As New Form1
        Call_(G, "LadenDBopt")

        Assert.Equal({Server, "False", "5", "True", Db, "False", Path.Combine(Work, "backup"), Work, "True", "127.0.0.1:2121", "ftpuser",
                      "/sich/", "True", "7", "True", "True", "mail.example.org", "587", "True", "14", "12.5", "40", "/bin/true", "-v",
                      "3", "True", "True"}, Shown(G))
        F.Dispose() : G.Dispose()
    End Sub

    ''' <summary>A port on this machine that answers, within the SMTP port field's range.</summary>
    Private Shared Function OpenPort() As TcpListener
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
        If Fault = "off" Then F.RB_EM0.Checked = True
        F.TB_smtp_server.Text = If(Fault = "" Or Fault = "off", "", "127.0.0.1")
        F.UD_smtp_port.Value = CType(L.LocalEndpoint, IPEndPoint).Port
        F.TB_smtp_absender.Text = If(Fault = "sender", "backup@", "backup@example.org")
        F.TB_smtp_empfaenger1.Text = If(Fault = "recipients", "", "admin@example.org")
        F.TB_smtp_empfaenger2.Text = If(Fault = "recipient2", "admin example.org", "")
        If Fault = "closed" Then L.Stop()

        Dim Valid As Boolean
        Dim Texts As List(Of String) = WithDialogs(Sub() Valid = CBool(Call_(F, "IsValidMAIL", True)))

        L.Stop()
        F.Dispose()
        If Message Is Nothing Then
            Assert.Empty(Texts)
            Assert.True(Valid)
        Else
            Assert.False(Valid)
            Assert.StartsWith(GetResstring(Message, "127.0.0.1", F.UD_smtp_port.Value.ToString), Texts.Single())
            Assert.EndsWith(GetResstring("isMail_notsave"), Texts.Single())
        End If
    End Sub

    <Fact>
    Public Sub BackUpNowWritesAGsbFileOfEachDatabase()
        Dim Work As String = Fresh()
        Dim Db As String = NewDatabase(1, 2)
        List("DATABASES", Db)
        Opt("ZIP", "1") : Opt("AES", "1")
        READCONN()
        Dim F As New Form1
        Call_(F, "LadenDBopt")

        WithDialogs(Sub() Call_(F, "MenuItem_SaveDB_Click", F.MenuItem_SaveDB, EventArgs.Empty))

        F.Dispose()
        Dim H As GSBFILEHEADER = ReadGSBHEADER(Files(Path.Combine(Work, "backup", Server, Db), "*.gsb").Single())
        Assert.Equal(Db, H.DBNAME)
        Assert.True(H.FULL And H.ISZIPPED And H.ISAES)
    End Sub

    <Fact>
    Public Sub TaskOfTheDiffButtonRunsTheProgramWithDiffUntilDeleted()
        Fresh()
        Environment.SetEnvironmentVariable("TASKSCHEDULER_DIR", NewDir())
        Dim F As New Form1

        WithDialogs(Sub() Call_(F, "Button_Gesamt_Edit_Click", F.Button_Diff_Edit, EventArgs.Empty),
                    Sub(L) L.DialogResult = DialogResult.OK)
        Dim A As ExecAction
        Using TS As New TaskService
            Dim T = TS.GetTask(PNAME & "_diff")
            A = CType(T.Definition.Actions(0), ExecAction)
            Assert.Equal(GetResstring("Task_comment_diff", PNAME), T.Definition.RegistrationInfo.Description)
        End Using
        Call_(F, "Button_Gesamt_Delete_Click", F.ToolStripMenuItem7, EventArgs.Empty)

        Assert.Equal("diff", A.Arguments)
        Assert.Equal(GetResstring("keineDifferentielleSicherung"), F.GV_Diff.Rows(0).Cells(1).Value)
        Using TS As New TaskService
            Assert.Null(TS.GetTask(PNAME & "_diff"))
        End Using
        F.Dispose()
    End Sub
End Class
