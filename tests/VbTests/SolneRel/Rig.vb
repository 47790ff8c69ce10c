Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Microsoft.Win32

''' <summary>
''' Set-up shared by the SolneRel tests: registry and event log in temp stores (Mono reads
''' MONO_REGISTRY_PATH and MONO_EVENTLOG_TYPE), the names Sub Main sets, settings written with
''' REG_SetValue as the window writes them, the SQL Server stand-in (SQLSTANDIN_PORT) and the
''' peers of tests/peers.sh (FTP_PORT, FTPS_PORT, SFTP_PORT, SMTP_PORT ...).
''' </summary>
Friend Module Rig
    Friend ReadOnly Server As String = "127.0.0.1," & Environment.GetEnvironmentVariable("SQLSTANDIN_PORT")

    Friend Function Env(ByVal Name As String) As String
        Return Environment.GetEnvironmentVariable(Name)
    End Function

    Friend Function NewDir() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "solnerel-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>
    ''' Empties the settings and points the temp and backup folders into a new work folder, which
    ''' it returns. Slot 1 is the stand-in with a SQL login.
    ''' </summary>
    Friend Function Fresh() As String
        If Env("MONO_REGISTRY_PATH") Is Nothing Then Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", NewDir())
        If Env("MONO_EVENTLOG_TYPE") Is Nothing Then Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & NewDir())
        Dim Info As New AssemblyAttributeInfo
        PNAME = Info.Product.Trim : CNAME = Info.Company.Trim
        Keyfirst = "Software\" & CNAME & "\" & PNAME & "\"
        Registry.LocalMachine.DeleteSubKeyTree(Keyfirst, False)
        Dim Work As String = NewDir()
        Directory.CreateDirectory(Path.Combine(Work, "tmp"))
        Opt("TempDir", Path.Combine(Work, "tmp"))
        Opt("BACKUPPATH", Path.Combine(Work, "backup"))
        Opt("BackupOwnDir", "1")
        DbOpt("SNAME", Server)
        DbOpt("ConnectMode", "0")
        DbOpt("UID", Env("SQLSTANDIN_USER"), True)
        DbOpt("UPW", Env("SQLSTANDIN_PASSWORD"), True)
        DbOpt("RB_EE", 2)
        DbOpt("RB_EM", 0)
        Return Work
    End Function

    ''' <summary>A scheduled run as Sub Main starts it; LIZ 1 stands for a licensed install (without a key READCONN gives -1).</summary>
    Friend Sub Run(ByVal Mode As String)
        READCONN()
        LIZ = 1
        M_Backup_Dienst.ScheduledFunctions(Mode)
    End Sub

    Friend Function Files(ByVal Folder As String, ByVal Pattern As String) As String()
        If Not Directory.Exists(Folder) Then Return New String() {}
        Return Directory.GetFiles(Folder, Pattern)
    End Function

    Friend Sub Opt(ByVal Name As String, ByVal Value As Object)
        RegNet.REG_SetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", Name, Value, False)
    End Sub

    Friend Sub DbOpt(ByVal Name As String, ByVal Value As Object, Optional ByVal Codiere As Boolean = False)
        RegNet.REG_SetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", Name, Value, Codiere)
    End Sub

    ''' <summary>Value names under a key, as the window saves the database and path lists.</summary>
    Friend Sub List(ByVal Key As String, ByVal ParamArray Names() As String)
        For Each N As String In Names
            RegNet.REG_SetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & Key, N, "1", False)
        Next
    End Sub

    Friend Sub MailTo(ByVal Level As Integer)
        DbOpt("RB_EM", Level)
        DbOpt("smtp_server", "127.0.0.1")
        DbOpt("smtp_port", Env("SMTP_PORT"))
        DbOpt("smtp_absender", "backup@example.org")
        DbOpt("smtp_empfaenger1", "admin@example.org")
    End Sub

    ''' <summary>The bodies of the mails the SMTP peer received that mention Text.</summary>
    Friend Function Mails(ByVal Text As String) As List(Of String)
        Dim Result As New List(Of String)
        For Each F As String In Directory.GetFiles(Path.Combine(Env("SMTP_MAILDIR"), "new"))
            Dim Raw As String = File.ReadAllText(F).Replace(vbCr, "")
            Dim Body As String = Raw.Substring(Raw.IndexOf(vbLf & vbLf) + 2)
            If Raw.Contains("Content-Transfer-Encoding: base64") Then Body = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(Body.Replace(vbLf, "")))
            If Body.Contains(Text) Then Result.Add(Body)
        Next
        Return Result
    End Function

    ''' <summary>The program's event log entries that mention Text.</summary>
    Friend Function Events(ByVal Text As String) As List(Of EventLogEntry)
        Dim Result As New List(Of EventLogEntry)
        For Each E As EventLogEntry In New EventLog("Application").Entries
            If E.Source = PNAME AndAlso E.Message.Contains(Text) Then Result.Add(E)
        Next
        Return Result
    End Function

    Friend Function State() As String
        Return CStr(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "ERRMSG", "STATE", "", False))
    End Function

    Private ReadOnly Login As String = "Data Source=" & Server & ";User ID=" & Env("SQLSTANDIN_USER") & ";Password=" & Env("SQLSTANDIN_PASSWORD")

    ''' <summary>Runs batches on the stand-in; Values are its parameters @p0, @p1, ...</summary>
    Friend Function Sql(ByVal Text As String, ByVal ParamArray Values() As Object) As Object
        Using C As New SqlConnection(Login)
            C.Open()
            Dim Cmd As New SqlCommand(Text, C)
            For i As Integer = 0 To Values.Length - 1
                Cmd.Parameters.AddWithValue("@p" & i, Values(i))
            Next
            Return Cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>A new database with table T holding the given values.</summary>
    Friend Function NewDatabase(ByVal ParamArray Values() As Integer) As String
        Dim Name As String = "db" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Sql("CREATE DATABASE [" & Name & "]")
        Sql("CREATE TABLE [" & Name & "].dbo.T (v int)")
        For Each V As Integer In Values
            Sql("INSERT INTO [" & Name & "].dbo.T VALUES (@p0)", V)
        Next
        Return Name
    End Function

    Friend Function Rows(ByVal Db As String) As String
        Dim Values As New List(Of String)
        Using C As New SqlConnection(Login)
            C.Open()
            Using R As SqlDataReader = New SqlCommand("SELECT v FROM [" & Db & "].dbo.T ORDER BY v", C).ExecuteReader()
                While R.Read()
                    Values.Add(CStr(R(0)))
                End While
            End Using
        End Using
        Return String.Join(",", Values)
    End Function

    ''' <summary>
    ''' Runs Action while the program's dialogs come up on this thread: each message box is
    ''' answered with Answer (OK) after its text is kept; every other window is given to OnForm, once.
    ''' </summary>
    Friend Function WithDialogs(ByVal Action As Action, Optional ByVal OnForm As Action(Of Form) = Nothing, Optional ByVal Answer As DialogResult = DialogResult.OK) As List(Of String)
        Dim Texts As New List(Of String)
        Dim Seen As New HashSet(Of Form)
        Dim Handler As EventHandler =
            Sub(s, e)
                For Each F As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If Not F.Visible OrElse Seen.Contains(F) Then Continue For
                    Seen.Add(F)
                    If TypeOf F Is FormMsg Then
                        Texts.Add(DirectCast(F, FormMsg).M_Text)
                        F.DialogResult = Answer
                    ElseIf OnForm IsNot Nothing Then
                        OnForm(F)
                    End If
                Next
            End Sub
        AddHandler Application.Idle, Handler
        Try
            Action()
        Finally
            RemoveHandler Application.Idle, Handler
        End Try
        Return Texts
    End Function
End Module
