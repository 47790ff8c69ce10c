' Restores a SQL Server database from a .gsb backup file onto one of up to four configured server
' connections. Form3_Load labels and enables the four server radio buttons, checks the first
' available one and shows its default data folder through GetDBDir. ButtonPath_Click and
' ButtonDir_Click let the user pick the backup file and the target folder. ButtonRestore_Click
' checks the input, asks before overwriting, works out the target folder, unpacks a temporary copy
' of the backup and restores it, either directly with MOVE clauses from GetDBList or through
' Remote_Restore. A server number 1 to 4 is shared by all methods and maps to GETCONN to
' GETCONN_3, TimeOut to TimeOut_3 and IsRemoteServerF index 0 to 3.
Option Strict On
Option Explicit On
Imports System.IO
Imports System.Net
Imports System.Net.Mail
Imports System.Data.SqlClient

Public Class Form3
    ''' <summary>
    ''' Read only in Form3_Load, so it must be set before the form loads; a non-empty path fills in
    ''' the backup file and derives the database name from it.
    ''' </summary>
    Public RestoreFile As String = ""


    ''' <summary>
    ''' Opens help topic "12" from M_Dbfunction.Helpfile when F1 is pressed with no modifier key.
    ''' </summary>
    Private Sub Form3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Any modifier or any other key is left unhandled so normal key processing goes on; only a
        ' plain F1 reaches the Select below.
        If e.Alt Or e.Control Or e.Shift Or e.KeyCode <> Keys.F1 Then
            e.Handled = False
            Exit Sub
        End If

        Select Case e.KeyCode
            Case Keys.F1
                Dim KeyWord As String = ""
                Try
                    ' A failure to open the help file is swallowed, so the key then stays
                    ' unhandled.
                    Help.ShowHelp(Me, M_Dbfunction.Helpfile, HelpNavigator.TopicId, "12")
                    e.Handled = True
                Catch ex As Exception
                End Try

        End Select
    End Sub


    ''' <summary>
    ''' Sets language and design, then labels the four server radio buttons from DB_CONN, checks the
    ''' first enabled one and fills the target folder and the database name.
    ''' </summary>
    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With On Error Resume Next, a failing step such as GetDBDir or the file name split is
        ' skipped and the form still opens.
        On Error Resume Next
        Dim RadioButtonToCheck As Integer = -1

        M_CCollection.SetLanguage(Me)

        M_Design.setDesignload(Me)


        StatusBar1.Text = M_CCollection.GetResstring("Ready")
        Me.Text = PNAME.Trim & M_CCollection.GetResstring("form3_name")
        ' Each of the four server slots follows the same rule: an empty trimmed name disables its
        ' button and shows a text chosen by M_CCollection.Lang (0 German, 1 English); otherwise
        ' the button shows the server name.
        If M_Dbfunction.DB_CONN.ServerName.Trim = "" Then
            Select Case M_CCollection.Lang
                Case 0
                    RB.Text = "nicht vorhanden"
                Case 1
                    RB.Text = "not available"
            End Select
            RB.Enabled = False
        Else
            RB.Text = M_Dbfunction.DB_CONN.ServerName.Trim
            RB.Enabled = True
        End If

        If M_Dbfunction.DB_CONN.ServerName_1.Trim = "" Then
            Select Case M_CCollection.Lang
                Case 0
                    RB_1.Text = "nicht vorhanden"
                Case 1
                    RB_1.Text = "not available"
            End Select
            RB_1.Enabled = False
        Else
            RB_1.Text = M_Dbfunction.DB_CONN.ServerName_1.Trim
            RB_1.Enabled = True
        End If

        If M_Dbfunction.DB_CONN.ServerName_2.Trim = "" Then
            Select Case M_CCollection.Lang
                Case 0
                    RB_2.Text = "nicht vorhanden"
                Case 1
                    RB_2.Text = "not available"
            End Select
            RB_2.Enabled = False
        Else
            RB_2.Text = M_Dbfunction.DB_CONN.ServerName_2.Trim
            RB_2.Enabled = True
        End If

        If M_Dbfunction.DB_CONN.ServerName_3.Trim = "" Then
            Select Case M_CCollection.Lang
                Case 0
                    RB_3.Text = "nicht vorhanden"
                Case 1
                    RB_3.Text = "not available"
            End Select
            RB_3.Enabled = False
        Else
            RB_3.Text = M_Dbfunction.DB_CONN.ServerName_3.Trim
            RB_3.Enabled = True
        End If


        ' All buttons are cleared first so that the loop below can check exactly one. Setting
        ' Checked raises RB_CheckedChanged, which also calls GetDBDir.
        RB.Checked = False
        RB_1.Checked = False
        RB_2.Checked = False
        RB_3.Checked = False

        ' RadioButtonToCheck keeps the first enabled button in the order RB, RB_1, RB_2, RB_3 and
        ' its server number 1 to 4; later tests fail once it is no longer -1. Example: only RB_1
        ' and RB_3 configured gives RB_1 checked and number 2.
        If RB.Enabled = True And RadioButtonToCheck = -1 Then
            RB.Checked = True
            RadioButtonToCheck = 1
        End If
        If RB_1.Enabled = True And RadioButtonToCheck = -1 Then
            RB_1.Checked = True
            RadioButtonToCheck = 2
        End If
        If RB_2.Enabled = True And RadioButtonToCheck = -1 Then
            RB_2.Checked = True
            RadioButtonToCheck = 3
        End If
        If RB_3.Enabled = True And RadioButtonToCheck = -1 Then
            RB_3.Checked = True
            RadioButtonToCheck = 4
        End If
        ' With no configured server the number stays -1, which matches no case in GetDBDir.
        LabelDir.Text = GetDBDir(RadioButtonToCheck)
        ' An empty lookup result falls back to whatever path the folder dialog holds.
        If LabelDir.Text = "" Then
            LabelDir.Text = Me.FolderBrowserDialog1.SelectedPath
        End If

        ' The database name is the file name up to the first "__". Example: "Sales__FULL__1.gsb"
        ' gives "Sales"; a name without "__" is used whole.
        If RestoreFile <> "" Then
            TextBox1.Text = Path.GetFileNameWithoutExtension(RestoreFile).Split(New String() {"__"}, StringSplitOptions.None)(0).Trim
            LabelFile.Text = RestoreFile
        End If

    End Sub


    ''' <summary>
    ''' Returns the default data folder of server 1 to 4, or "" when nothing can be read. It first
    ''' reads the instance's DefaultData registry value through xp_instance_regread; if that fails
    ''' it takes the folder of the master database's file instead.
    ''' </summary>
    Private Function GetDBDir(ByVal Server As Integer) As String
        Dim Conn As SqlConnection
        Dim Result As String
        Dim DBDIR As String = ""
        Dim Command As SqlCommand
        Dim sqlstr As String = ""

        Try

            ' Server number and connection must agree with the timeout chosen below; a number
            ' outside 1 to 4 matches no case and leaves Conn unset.
            Select Case Server
                Case 1
                    Conn = M_Dbfunction.GETCONN
                Case 2
                    Conn = M_Dbfunction.GETCONN_1
                Case 3
                    Conn = M_Dbfunction.GETCONN_2
                Case 4
                    Conn = M_Dbfunction.GETCONN_3
            End Select

            Command = New SqlCommand

            ' The value comes back through the OUTPUT parameter and is returned by the final
            ' SELECT, so ExecuteScalar sees it as the single result.
            sqlstr = "DECLARE @Param1 nvarchar(1024)" & vbNewLine
            sqlstr += "EXEC master.dbo.xp_instance_regread N'HKEY_LOCAL_MACHINE',N'Software\Microsoft\MSSQLServer\MSSQLServer',N'DefaultData',@Param1 OUTPUT" & vbNewLine
            sqlstr += "SELECT @Param1"

            Command.CommandText = sqlstr
            Command.CommandType = CommandType.Text
            Command.Connection = Conn
            ' Each server has its own configured command timeout, picked by the same number as the
            ' connection.
            Select Case Server
                Case 1
                    Command.CommandTimeout = M_Dbfunction.DB_CONN.TimeOut
                Case 2
                    Command.CommandTimeout = M_Dbfunction.DB_CONN.TimeOut_1
                Case 3
                    Command.CommandTimeout = M_Dbfunction.DB_CONN.TimeOut_2
                Case 4
                    Command.CommandTimeout = M_Dbfunction.DB_CONN.TimeOut_3
            End Select

            ' Both the query and the CStr conversion sit inside this Try, so a failure of either
            ' leads to the fallback query.
            Try
                DBDIR = CStr(Command.ExecuteScalar)
            Catch ex As Exception
                Try
                    ' Fallback: the file name of the master database, matched trimmed and
                    ' lower-case, taken from sysdatabases.
                    Command.CommandText = "SELECT TOP 1 [filename] FROM [master].[dbo].[sysdatabases] WHERE LOWER(RTRIM(LTRIM([name]))) ='master'"
                    DBDIR = CStr(Command.ExecuteScalar)
                    If DBDIR <> "" Then
                        ' Only the folder is kept. Example: "D:\SQL\DATA\master.mdf" gives
                        ' "D:\SQL\DATA". An empty result is left as "".
                        DBDIR = Path.GetDirectoryName(DBDIR)
                    End If
                Catch ex1 As Exception

                End Try


            End Try

            ' The connection is closed on both the normal and the error path so each call leaves
            ' no open connection behind.
            Call M_Dbfunction.CLOSECONN(Conn)
            If Not Command Is Nothing Then
                Command = Nothing
            End If

            If Not Conn Is Nothing Then
                Conn = Nothing
            End If

            Result = DBDIR

        Catch ex As Exception

            Call M_Dbfunction.CLOSECONN(Conn)
            If Not Command Is Nothing Then
                Command = Nothing
            End If

            If Not Conn Is Nothing Then
                Conn = Nothing
            End If

            ' Any error outside the inner lookups gives "", which Form3_Load then replaces with
            ' the folder dialog path.
            Result = ""
        Finally

        End Try
        Return Result

    End Function


    ''' <summary>
    ''' Builds the MOVE part of the RESTORE statement by reading the backup's file list with RESTORE
    ''' FILELISTONLY, and places every data and log file in LabelDir under names derived from
    ''' NewFilename. Returns "" when no connection qualifies or on any error.
    ''' </summary>
    Private Function GetDBList(ByVal File As String, ByVal NewFilename As String, ByVal Server As Integer) As String
        Dim Conn As SqlConnection
        Dim ReturnValue As String
        Dim Result As String = ""


        ' Any error jumps to Fehler, which shows the message and returns "", so the restore then
        ' runs without MOVE clauses.
        On Error GoTo Fehler

        ' The file list is read on the chosen instance when IsRemoteServerF reports it as not
        ' remote, otherwise on the first configured instance, checked in order 0 to 3, that
        ' IsRemoteServerF reports as not remote. If none qualifies, the function returns "" and
        ' the restore runs without MOVE clauses.
        Select Case Server
            Case 1
                If IsRemoteServerF(0) = False Then Conn = M_Dbfunction.GETCONN
            Case 2
                If IsRemoteServerF(1) = False Then Conn = M_Dbfunction.GETCONN_1
            Case 3
                If IsRemoteServerF(2) = False Then Conn = M_Dbfunction.GETCONN_2
            Case 4
                If IsRemoteServerF(3) = False Then Conn = M_Dbfunction.GETCONN_3
        End Select
        If IsRemoteServerF(0) = False Then
            If M_Dbfunction.DB_CONN.ServerName.Trim <> "" Then
                If Conn Is Nothing Then
                    Conn = M_Dbfunction.GETCONN
                End If
            End If
        End If
        If IsRemoteServerF(1) = False Then
            If M_Dbfunction.DB_CONN.ServerName_1.Trim <> "" Then
                If Conn Is Nothing Then
                    Conn = M_Dbfunction.GETCONN_1
                End If
            End If
        End If
        If IsRemoteServerF(2) = False Then
            If M_Dbfunction.DB_CONN.ServerName_2.Trim <> "" Then
                If Conn Is Nothing Then
                    Conn = M_Dbfunction.GETCONN_2
                End If
            End If
        End If
        If IsRemoteServerF(3) = False Then
            If M_Dbfunction.DB_CONN.ServerName_3.Trim <> "" Then
                If Conn Is Nothing Then
                    Conn = M_Dbfunction.GETCONN_3
                End If
            End If
        End If

        ' Nothing was assigned when neither the chosen nor any configured server passed
        ' IsRemoteServerF.
        If Conn Is Nothing Then
            Return ""
        End If

        Dim Reader As SqlDataReader
        Dim Cmd As New SqlCommand()
        ' Single quotes in the path are doubled so the path stays inside the N'...' literal; the
        ' server reads this path itself.
        Cmd.CommandText = "RESTORE FILELISTONLY FROM DISK = N'" & File.Replace("'", "''") & "'"
        Cmd.CommandType = CommandType.Text
        Cmd.Connection = Conn

        ' Each row describes one file in the backup; its Type column is "D" for data and "L" for
        ' log, compared lower-case and trimmed, and rows of other types add no clause.
        Reader = Cmd.ExecuteReader()
        Dim DataCount As Integer = 0
        Dim LogCount As Integer = 0
        Dim MoveName As String = ""

        Do While Reader.Read

            ' Type goes through M_Dbfunction.auslesen before the conversion to a string.
            Dim FileType As String = CStr(M_Dbfunction.auslesen(Reader("Type"))).ToLower.Trim

            If FileType = "d" Then
                ' Example: LogicalName "Sales", folder "D:\Data" and NewFilename "Sales2" give
                ' MOVE 'Sales' TO N'D:\Data\Sales2.mdf'. Later rows are appended after ", ", and
                ' each further file of the same type gets a numbered suffix such as "_2".
                DataCount += 1
                MoveName = NewFilename & CStr(IIf(DataCount = 1, "", "_" & DataCount)) & ".mdf"
                Result = CStr(IIf(Result = "", "MOVE '" & CStr(M_Dbfunction.auslesen(Reader("LogicalName"))).Trim.Replace("'", "''") & "' TO N'" & Path.Combine(LabelDir.Text.Trim, MoveName).Replace("'", "''") & "'", Result & ", MOVE '" & CStr(M_Dbfunction.auslesen(Reader("LogicalName"))).Trim.Replace("'", "''") & "' TO N'" & Path.Combine(LabelDir.Text.Trim, MoveName).Replace("'", "''") & "'"))
            ElseIf FileType = "l" Then
                LogCount += 1
                MoveName = NewFilename & "_LOG" & CStr(IIf(LogCount = 1, "", "_" & LogCount)) & ".ldf"
                Result = CStr(IIf(Result = "", "MOVE '" & CStr(M_Dbfunction.auslesen(Reader("LogicalName"))).Trim.Replace("'", "''") & "' TO N'" & Path.Combine(LabelDir.Text.Trim, MoveName).Replace("'", "''") & "'", Result & ", MOVE '" & CStr(M_Dbfunction.auslesen(Reader("LogicalName"))).Trim.Replace("'", "''") & "' TO N'" & Path.Combine(LabelDir.Text.Trim, MoveName).Replace("'", "''") & "'"))
            End If
        Loop

        ' The list gets a leading ", " so it can follow "WITH RECOVERY, REPLACE" directly.
        ' Example: one data file "Sales", one log "Sales_log", NewFilename "Sales2" and folder
        ' "D:\Data" give ", MOVE 'Sales' TO N'D:\Data\Sales2.mdf', MOVE 'Sales_log' TO
        ' N'D:\Data\Sales2_LOG.ldf'".
        Result = CStr(IIf(Result = "", "", ", " & Result))

        ' The reader is closed before the connection, and the connection is closed directly here
        ' rather than through CLOSECONN.
        If Not Reader.IsClosed Then
            Reader.Close()
        End If

        If Conn.State <> ConnectionState.Closed Then
            Call Conn.Close()
        End If

        If Not Cmd Is Nothing Then
            Cmd = Nothing
        End If


        If Not Conn Is Nothing Then
            Conn = Nothing
        End If

        Return Result


' Reached only through On Error; the normal path returns above.
Fehler:
        ReturnValue = ""

        If Not Reader Is Nothing Then
            Reader = Nothing
        End If

        If Conn.State <> ConnectionState.Closed Then
            Conn.Close()
        End If

        If Not Cmd Is Nothing Then
            Cmd = Nothing
        End If

        ' The error text is shown to the user, but the caller still goes on with the restore using
        ' the empty result.
        MyMessagebox.Show(Err.Description, "", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        Return ReturnValue

    End Function


    ''' <summary>
    ''' True only when a database with the name in TextBox1 exists on the chosen instance, compared
    ''' trimmed and case-insensitively. No connection gives False, and the overwrite prompt is
    ''' then skipped. Any other error is passed on to the caller.
    ''' </summary>
    Private Function IsDB(ByVal Server As Integer) As Boolean
        Dim Conn As SqlConnection
        Dim DBTable As DataTable
        Dim SearchDB As String
        Dim DataRow As DataRow
        Dim Found As Boolean = False

        Try

            Select Case Server
                Case 1
                    Conn = M_Dbfunction.GETCONN
                Case 2
                    Conn = M_Dbfunction.GETCONN_1
                Case 3
                    Conn = M_Dbfunction.GETCONN_2
                Case 4
                    Conn = M_Dbfunction.GETCONN_3
            End Select

            ' No connection means Found stays False and the function returns it without querying.
            If Conn Is Nothing Then
                Exit Function
            End If

            ' The "DataBases" schema collection lists every database on the instance with its name
            ' in the database_name column.
            DBTable = Conn.GetSchema("DataBases")

            For Each DataRow In DBTable.Rows
                SearchDB = DataRow("database_name").ToString.Trim.ToLower
                If SearchDB = Me.TextBox1.Text.Trim.ToLower Then
                    Found = True
                    Exit For
                End If
            Next

            Call M_Dbfunction.CLOSECONN(Conn)

        Catch ex As Exception

            Call M_Dbfunction.CLOSECONN(Conn)
            If Not DBTable Is Nothing Then
                DBTable = Nothing
            End If
            Found = False
            ' The connection is closed before the error is passed on, so ButtonRestore_Click's
            ' outer Catch reports it.
            Throw

        Finally

        End Try

        Return Found

    End Function

    ''' <summary>
    ''' Checks the chosen file and name, asks before overwriting, settles the target folder,
    ''' announces the start, unpacks a temporary copy of the backup, restores it locally or
    ''' remotely, reports the result by event log, mail and message box, and removes the temporary
    ''' copy.
    ''' </summary>
    Private Sub ButtonRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRestore.Click
        Dim Conn As SqlConnection
        Dim ConnFile As SqlConnection
        Dim DBTable As DataTable
        Dim Command As SqlCommand
        Dim ExistingDBName As String = ""
        Dim SearchDB As String
        Dim SearchDBDIR As String = ""
        Dim resultText As String = ""
        Dim GSBHEADER As GSBFILEHEADER
        Dim OK As Boolean
        Dim IsRemoteServer As Boolean = False
        Dim MailMessage As MailMessage
        Dim DataRow As DataRow
        Dim RedID As Integer = -1
        ' The temporary copy goes into Z_ServerDirSource under a new GUID name with ".tmp", so
        ' each restore gets a fresh file and never touches the chosen backup itself.
        Dim B_DBDirLast As String = Z_ServerDirSource
        Dim FullFileName As String = Path.Combine(B_DBDirLast, System.Guid.NewGuid.ToString & ".tmp")
        Dim Kennwort As String = ""

        ' RedID takes the first checked server in the order RB to RB_3 as 1 to 4; it stays -1 when
        ' no button is checked.
        If RB.Checked = True And RedID = -1 Then
            RedID = 1
        End If
        If RB_1.Checked = True And RedID = -1 Then
            RedID = 2
        End If
        If RB_2.Checked = True And RedID = -1 Then
            RedID = 3
        End If
        If RB_3.Checked = True And RedID = -1 Then
            RedID = 4
        End If

        ' A 36-character value: the first 34 characters of a new GUID string inside braces, made
        ' fresh for each click and passed only to Remote_Restore.
        Kennwort = "{" & System.Guid.NewGuid.ToString.Substring(0, 34) & "}"

        Try

            ' The checks run in this order and each one ends the click with a message: empty name,
            ' missing file, extension other than ".gsb", and a file name without "__full__".
            If Me.TextBox1.Text.Trim = "" Then
                MyMessagebox.Show(M_CCollection.GetResstring("RESTORE_SELECTATFIRST1"), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            OK = True

            If Not File.Exists(LabelFile.Text) Then
                MyMessagebox.Show(M_CCollection.GetResstring("RESTORE_SELECTGUELTIG"), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            If Path.GetExtension(LabelFile.Text).Trim.ToLower <> ".gsb" Then
                MyMessagebox.Show(M_CCollection.GetResstring("RESTORE_SELECTGUELTIG"), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            ' InStr is 1-based and returns 0 when the text is absent, so below 1 means not found.
            ' Example: "Sales__DIFF__1" is rejected, while "Sales__Full__1" passes because the
            ' name is lowered first.
            If InStr(Path.GetFileNameWithoutExtension(LabelFile.Text).Trim.ToLower, "__full__") < 1 Then
                MyMessagebox.Show(M_CCollection.GetResstring("RESTORE_ONLYFULL"), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            ' Any error from IsDB leaves through the outer Catch and is reported as a failed
            ' restore.
            If IsDB(RedID) = True Then
                Dim MResult As DialogResult
                ' The default button is No, so pressing Enter does not overwrite the existing
                ' database.
                MResult = MyMessagebox.Show(M_CCollection.GetResstring("RESTORE_ÜBERSCHREIBEN", Me.TextBox1.Text.Trim), PNAME, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
                If MResult = Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If

                ' holen des orig. Datendateien Directory
                Try

                    ' The connection is opened again here because IsDB closed its own.
                    Select Case RedID
                        Case 1
                            Conn = M_Dbfunction.GETCONN
                        Case 2
                            Conn = M_Dbfunction.GETCONN_1
                        Case 3
                            Conn = M_Dbfunction.GETCONN_2
                        Case 4
                            Conn = M_Dbfunction.GETCONN_3
                    End Select
                    ' IsRemoteServerF counts from 0, so RedID 1 to 4 becomes 0 to 3.
                    IsRemoteServer = IsRemoteServerF(RedID - 1)

                    If Conn Is Nothing Then
                        Exit Sub
                    End If

                    DBTable = Conn.GetSchema("DataBases")

                    ' The stored spelling of the existing name is kept so DB_ID below finds it
                    ' even when the typed name differs in case.
                    For Each DataRow In DBTable.Rows
                        SearchDB = DataRow("database_name").ToString.Trim.ToLower
                        If SearchDB = Me.TextBox1.Text.Trim.ToLower Then
                            ExistingDBName = DataRow("database_name").ToString.Trim
                            Exit For
                        End If
                    Next

                    If ExistingDBName <> "" Then
                        Command = New SqlCommand
                        ' TOP 1 takes one file of the existing database; its folder is offered as
                        ' the target folder.
                        Command.CommandText = "SELECT TOP 1 physical_name AS CurrentLocation FROM sys.master_files WHERE database_id = DB_ID(N'" & ExistingDBName.Replace("'", "''") & "')"
                        Command.CommandType = CommandType.Text
                        Select Case RedID
                            Case 1
                                Command.CommandTimeout = M_Dbfunction.DB_CONN.TimeOut
                            Case 2
                                Command.CommandTimeout = M_Dbfunction.DB_CONN.TimeOut_1
                            Case 3
                                Command.CommandTimeout = M_Dbfunction.DB_CONN.TimeOut_2
                            Case 4
                                Command.CommandTimeout = M_Dbfunction.DB_CONN.TimeOut_3
                        End Select

                        Command.Connection = Conn
                        SearchDBDIR = CStr(Command.ExecuteScalar)
                        ' Example: "D:\Data\Sales.mdf" gives "D:\Data".
                        SearchDBDIR = Path.GetDirectoryName(SearchDBDIR)
                    End If

                    Call M_Dbfunction.CLOSECONN(Conn)
                    If Not DBTable Is Nothing Then
                        DBTable = Nothing
                    End If
                    If Not Command Is Nothing Then
                        Command = Nothing
                    End If
                Catch
                    Call M_Dbfunction.CLOSECONN(Conn)
                    If Not DBTable Is Nothing Then
                        DBTable = Nothing
                    End If
                    If Not Command Is Nothing Then
                        Command = Nothing
                    End If
                    ' Any lookup error only clears the folder; the restore goes on with the checks
                    ' below.
                    SearchDBDIR = ""
                End Try


                ' A folder already in LabelDir wins; the existing database's folder is offered
                ' only when LabelDir is empty, and with no folder at all the restore stops.
                If LabelDir.Text = "" Then
                    If SearchDBDIR = "" Then
                        MyMessagebox.Show(M_CCollection.GetResstring("RESTORE_DESTDIR"), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                    ' Declining the existing folder ends the click without restoring.
                    MResult = MyMessagebox.Show(M_CCollection.GetResstring("RESTORE_ÜBERSCHREIBEN1", SearchDBDIR.Trim), PNAME, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
                    If MResult = Windows.Forms.DialogResult.Yes Then
                        LabelDir.Text = SearchDBDIR
                    Else
                        Exit Sub
                    End If
                End If

            Else

                ' For a new database the master database's folder is offered, and again only when
                ' LabelDir is empty.
                If LabelDir.Text = "" Then
                    SearchDBDIR = ""
                    ' holen des orig. Datendateien Directory
                    Try
                        Select Case RedID
                            Case 1
                                Conn = M_Dbfunction.GETCONN
                            Case 2
                                Conn = M_Dbfunction.GETCONN_1
                            Case 3
                                Conn = M_Dbfunction.GETCONN_2
                            Case 4
                                Conn = M_Dbfunction.GETCONN_3
                        End Select

                        IsRemoteServer = IsRemoteServerF(RedID - 1)

                        If Conn Is Nothing Then
                            Exit Sub
                        End If

                        Command = New SqlCommand
                        ' master always exists on the instance, so its file gives a folder
                        ' whenever the query runs.
                        Command.CommandText = "SELECT TOP 1 physical_name AS CurrentLocation FROM sys.master_files WHERE database_id = DB_ID(N'master')"
                        Command.CommandType = CommandType.Text
                        Select Case RedID
                            Case 1
                                Command.CommandTimeout = M_Dbfunction.DB_CONN.TimeOut
                            Case 2
                                Command.CommandTimeout = M_Dbfunction.DB_CONN.TimeOut_1
                            Case 3
                                Command.CommandTimeout = M_Dbfunction.DB_CONN.TimeOut_2
                            Case 4
                                Command.CommandTimeout = M_Dbfunction.DB_CONN.TimeOut_3
                        End Select

                        Command.Connection = Conn
                        SearchDBDIR = CStr(Command.ExecuteScalar)
                        SearchDBDIR = Path.GetDirectoryName(SearchDBDIR)

                        Call M_Dbfunction.CLOSECONN(Conn)

                        If Not Command Is Nothing Then
                            Command = Nothing
                        End If
                    Catch
                        Call M_Dbfunction.CLOSECONN(Conn)
                        If Not Command Is Nothing Then
                            Command = Nothing
                        End If
                        SearchDBDIR = ""
                    End Try
                    ' When the lookup failed there is no prompt and the restore goes on with
                    ' LabelDir as it is.
                    If SearchDBDIR <> "" Then
                        Dim MResult As DialogResult
                        MResult = MyMessagebox.Show(M_CCollection.GetResstring("RESTORE_ÜBERSCHREIBEN2") & vbCrLf & M_CCollection.GetResstring("RESTORE_ÜBERSCHREIBEN1", SearchDBDIR.Trim), PNAME, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
                        If MResult = Windows.Forms.DialogResult.Yes Then
                            LabelDir.Text = SearchDBDIR
                        Else
                            Exit Sub
                        End If
                    End If

                End If

            End If


            ' The wait cursor stays until the result is shown below or the outer Catch resets it.
            Cursor.Current = Cursors.WaitCursor

            Try
                ' RB_EE chooses event log entries: only value 1 writes the start entry here.
                Select Case DB_CONN.RB_EE
                    Case 0
                    Case 1
                        WriteProt(PNAME, M_CCollection.GetResstring("RESTORE_BEGIN", Me.TextBox1.Text.Trim), EventLogEntryType.Information)
                    Case 2
                End Select

                ' Email Parameter einlesen
                Select Case DB_CONN.RB_EM
                    Case 0

                    Case 1

                    Case 2
                        ' Send Mail to default recipient
                        Dim client As New SmtpClient
                        ' Only RB_EM value 2 sends a start mail. The 60000 ms timeout is 60
                        ' seconds, and the port is set only when it differs from 25, the client's
                        ' default. Any mail error is swallowed by the Catch below, so it never
                        ' stops the restore.
                        client.Timeout = 60000
                        client.EnableSsl = M_Dbfunction.DB_CONN.smtp_ssl
                        client.Host = M_Dbfunction.DB_CONN.smtp_server.Trim  'SMTP SERVER HERE
                        If M_Dbfunction.DB_CONN.smtp_port <> 25 Then
                            client.Port = M_Dbfunction.DB_CONN.smtp_port
                        End If

                        If M_Dbfunction.DB_CONN.smtp_user.Trim <> "" Then
                            Dim mailAuth As New Net.NetworkCredential(M_Dbfunction.DB_CONN.smtp_user.Trim, M_Dbfunction.DB_CONN.smtp_pw.Trim)   'USERNAME/PASSWORD HERE
                            client.Credentials = mailAuth
                        End If

                        MailMessage = New MailMessage

                        MailMessage.From = New MailAddress(M_Dbfunction.DB_CONN.smtp_absender.Trim) 'FROM ADDRESS HERE
                        If M_Dbfunction.DB_CONN.smtp_empfaenger1.Trim <> "" Then
                            MailMessage.To.Add(New MailAddress(M_Dbfunction.DB_CONN.smtp_empfaenger1.Trim)) 'TO ADDRESS HERE
                        End If
                        If M_Dbfunction.DB_CONN.smtp_empfaenger2.Trim <> "" Then
                            MailMessage.To.Add(New MailAddress(M_Dbfunction.DB_CONN.smtp_empfaenger2.Trim)) 'TO ADDRESS HERE
                        End If
                        MailMessage.Subject = PNAME & M_CCollection.GetResstring("MailSubject", System.Windows.Forms.SystemInformation.ComputerName.Trim())
                        MailMessage.IsBodyHtml = False
                        MailMessage.BodyEncoding = System.Text.Encoding.UTF8
                        MailMessage.Body = M_CCollection.GetResstring("Mail_nodirectanswer") & vbNewLine & vbNewLine
                        MailMessage.Body += M_CCollection.GetResstring("RESTORE_BEGIN", Me.TextBox1.Text.Trim)
                        ' Recipients 1 and 2 are added only when set.
                        client.Send(MailMessage)
                End Select
            Catch

            End Try


            ' Suche Backupdatei

            StatusBar1.Text = M_CCollection.GetResstring("RESTORE_RUNNING", Me.TextBox1.Text.Trim)

            ' ConnFile is a separate connection used for the restore itself.
            Select Case RedID
                Case 1
                    ConnFile = M_Dbfunction.GETCONN
                Case 2
                    ConnFile = M_Dbfunction.GETCONN_1
                Case 3
                    ConnFile = M_Dbfunction.GETCONN_2
                Case 4
                    ConnFile = M_Dbfunction.GETCONN_3
            End Select


            ' Chooses between the direct RESTORE command and Remote_Restore below.
            IsRemoteServer = IsRemoteServerF(RedID - 1)

            ' The original backup is copied first so all unpacking happens on the temporary file.
            File.Copy(LabelFile.Text, FullFileName)
            ' The header tells whether the file is a .gsb container and whether it is encrypted,
            ' zipped or both; without IS_GSB the copy is restored as it is.
            GSBHEADER = ReadGSBHEADER(FullFileName)
            If GSBHEADER.IS_GSB Then
                ' WriteFileLessHeader, DecryptFile and UnZipDBFile run in this order on the same
                ' temporary path, and each works on the file the step before left there.
                ' DecryptFile takes GSBHEADER.SNN as its key.
                Call WriteFileLessHeader(FullFileName)
                If GSBHEADER.ISAES Then
                    Call AES.DecryptFile(FullFileName, GSBHEADER.SNN)
                End If
                If GSBHEADER.ISZIPPED Then
                    Call AES.UnZipDBFile(FullFileName)
                End If
            End If


            ' For a local server the server reads the temporary file directly. resultText stays ""
            ' on this path, so a failure here comes as an exception to the outer Catch.
            If IsRemoteServer = False Then
                Command = New SqlCommand
                ' "]" in the name is doubled to keep it inside the brackets, "'" in the path is
                ' doubled, and GetDBList adds the MOVE clauses after REPLACE. Example: name
                ' "Sales" gives RESTORE DATABASE [Sales] FROM DISK =N'...tmp' WITH RECOVERY,
                ' REPLACE followed by the MOVE list.
                Command.CommandText = "RESTORE DATABASE [" & Me.TextBox1.Text.Trim.Replace("]", "]]") & "] FROM DISK =N'" & FullFileName.Replace("'", "''") & "' WITH RECOVERY, REPLACE " & GetDBList(FullFileName, Me.TextBox1.Text.Trim, RedID)
                Command.CommandType = CommandType.Text

                Select Case RedID
                    Case 1
                        Command.CommandTimeout = M_Dbfunction.DB_CONN.TimeOut
                    Case 2
                        Command.CommandTimeout = M_Dbfunction.DB_CONN.TimeOut_1
                    Case 3
                        Command.CommandTimeout = M_Dbfunction.DB_CONN.TimeOut_2
                    Case 4
                        Command.CommandTimeout = M_Dbfunction.DB_CONN.TimeOut_3
                End Select


                Command.Connection = ConnFile
                ' REPLACE overwrites an existing database of that name without any further check
                ' by the server.
                Command.ExecuteNonQuery()
                If Not ConnFile.State = ConnectionState.Closed Then
                    ConnFile.Close()
                End If
                If Not Command Is Nothing Then
                    Command = Nothing
                End If

                If Not ConnFile Is Nothing Then
                    ConnFile = Nothing
                End If

            Else
                ' For a remote server Remote_Restore gets the file, name, connection, server
                ' number, the value from Kennwort and the full WITH clause; a non-empty return is
                ' treated as the error text.
                resultText = Remote_Restore(FullFileName, Me.TextBox1.Text.Trim, ConnFile, RedID, Kennwort, True, True, True, " WITH RECOVERY, REPLACE " & GetDBList(FullFileName, Me.TextBox1.Text.Trim, RedID))

            End If

            Try
                ' An empty resultText counts as success: event entry for RB_EE 1 and mail for
                ' RB_EM 2.
                If resultText = "" Then
                    Select Case DB_CONN.RB_EE
                        Case 0
                        Case 1
                            WriteProt(PNAME, M_CCollection.GetResstring("RESTORE_TRUE", Me.TextBox1.Text.Trim), EventLogEntryType.Information)
                        Case 2
                    End Select
                    ' Email Parameter einlesen
                    Select Case DB_CONN.RB_EM
                        Case 0

                        Case 1

                        Case 2
                            ' Send Mail to default recipient
                            Dim client As New SmtpClient
                            client.Timeout = 60000
                            client.EnableSsl = M_Dbfunction.DB_CONN.smtp_ssl
                            client.Host = M_Dbfunction.DB_CONN.smtp_server.Trim  'SMTP SERVER HERE
                            If M_Dbfunction.DB_CONN.smtp_port <> 25 Then
                                client.Port = M_Dbfunction.DB_CONN.smtp_port
                            End If

                            If M_Dbfunction.DB_CONN.smtp_user.Trim <> "" Then
                                Dim mailAuth As New Net.NetworkCredential(M_Dbfunction.DB_CONN.smtp_user.Trim, M_Dbfunction.DB_CONN.smtp_pw.Trim)   'USERNAME/PASSWORD HERE
                                client.Credentials = mailAuth
                            End If

                            MailMessage = New MailMessage

                            MailMessage.From = New MailAddress(M_Dbfunction.DB_CONN.smtp_absender.Trim) 'FROM ADDRESS HERE
                            If M_Dbfunction.DB_CONN.smtp_empfaenger1.Trim <> "" Then
                                MailMessage.To.Add(New MailAddress(M_Dbfunction.DB_CONN.smtp_empfaenger1.Trim)) 'TO ADDRESS HERE
                            End If
                            If M_Dbfunction.DB_CONN.smtp_empfaenger2.Trim <> "" Then
                                MailMessage.To.Add(New MailAddress(M_Dbfunction.DB_CONN.smtp_empfaenger2.Trim)) 'TO ADDRESS HERE
                            End If
                            MailMessage.Subject = PNAME & M_CCollection.GetResstring("MailSubject", System.Windows.Forms.SystemInformation.ComputerName.Trim())
                            MailMessage.IsBodyHtml = False
                            MailMessage.BodyEncoding = System.Text.Encoding.UTF8
                            MailMessage.Body = M_CCollection.GetResstring("Mail_nodirectanswer") & vbNewLine & vbNewLine
                            MailMessage.Body += M_CCollection.GetResstring("RESTORE_TRUE", Me.TextBox1.Text.Trim)
                            client.Send(MailMessage)
                    End Select
                Else
                    ' On a reported failure both settings 1 and 2 log an error and send mail, so
                    ' failures are reported more widely than successes.
                    Select Case DB_CONN.RB_EE
                        Case 0
                        Case 1, 2
                            WriteProt(PNAME, M_CCollection.GetResstring("RESTORE_FALSE", Me.TextBox1.Text.Trim) & resultText, EventLogEntryType.Error)

                    End Select
                    ' Email Parameter einlesen
                    Select Case DB_CONN.RB_EM
                        Case 0

                        Case 1, 2
                            ' Send Mail to default recipient
                            Dim client As New SmtpClient
                            client.Timeout = 60000
                            client.EnableSsl = M_Dbfunction.DB_CONN.smtp_ssl
                            client.Host = M_Dbfunction.DB_CONN.smtp_server.Trim  'SMTP SERVER HERE
                            If M_Dbfunction.DB_CONN.smtp_port <> 25 Then
                                client.Port = M_Dbfunction.DB_CONN.smtp_port
                            End If

                            If M_Dbfunction.DB_CONN.smtp_user.Trim <> "" Then
                                Dim mailAuth As New Net.NetworkCredential(M_Dbfunction.DB_CONN.smtp_user.Trim, M_Dbfunction.DB_CONN.smtp_pw.Trim)   'USERNAME/PASSWORD HERE
                                client.Credentials = mailAuth
                            End If

                            MailMessage = New MailMessage

                            MailMessage.From = New MailAddress(M_Dbfunction.DB_CONN.smtp_absender.Trim) 'FROM ADDRESS HERE
                            If M_Dbfunction.DB_CONN.smtp_empfaenger1.Trim <> "" Then
                                MailMessage.To.Add(New MailAddress(M_Dbfunction.DB_CONN.smtp_empfaenger1.Trim)) 'TO ADDRESS HERE
                            End If
                            If M_Dbfunction.DB_CONN.smtp_empfaenger2.Trim <> "" Then
                                MailMessage.To.Add(New MailAddress(M_Dbfunction.DB_CONN.smtp_empfaenger2.Trim)) 'TO ADDRESS HERE
                            End If
                            MailMessage.Subject = PNAME & M_CCollection.GetResstring("MailSubject", System.Windows.Forms.SystemInformation.ComputerName.Trim())
                            MailMessage.IsBodyHtml = False
                            MailMessage.BodyEncoding = System.Text.Encoding.UTF8
                            MailMessage.Body = M_CCollection.GetResstring("Mail_nodirectanswer") & vbNewLine & vbNewLine
                            MailMessage.Body += M_CCollection.GetResstring("RESTORE_FALSE", Me.TextBox1.Text.Trim) & resultText
                            client.Send(MailMessage)

                    End Select
                End If
            Catch

            End Try

            ' The message box comes after logging and mail, so it reflects the same resultText.
            Cursor.Current = Cursors.Default
            If resultText = "" Then
                StatusBar1.Text = M_CCollection.GetResstring("RESTORE_TRUE", Me.TextBox1.Text.Trim)
                MyMessagebox.Show(M_CCollection.GetResstring("RESTORE_TRUE", Me.TextBox1.Text.Trim), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                StatusBar1.Text = M_CCollection.GetResstring("RESTORE_FALSE", Me.TextBox1.Text.Trim)
                MyMessagebox.Show(M_CCollection.GetResstring("RESTORE_FALSE", Me.TextBox1.Text.Trim) & resultText, PNAME, MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
            End If

            Try
                ' The temporary copy is removed here on the normal path; the Catch and the final
                ' Try below remove it on the other paths as well.
                If File.Exists(FullFileName) Then
                    File.Delete(FullFileName)
                End If
            Catch

            End Try

        Catch ex As Exception

            Try

                ' A thrown error counts as failure: RB_EE 1 or 2 writes a warning and RB_EM 1 or 2
                ' sends mail with the exception text.
                Select Case DB_CONN.RB_EE
                    Case 0
                    Case 1
                        WriteProt(PNAME, M_CCollection.GetResstring("RESTORE_FALSE", Me.TextBox1.Text.Trim) & vbCrLf & vbCrLf & ex.Message.Trim, EventLogEntryType.Warning)
                    Case 2
                        WriteProt(PNAME, M_CCollection.GetResstring("RESTORE_FALSE", Me.TextBox1.Text.Trim) & vbCrLf & vbCrLf & ex.Message.Trim, EventLogEntryType.Warning)
                End Select
                ' Email Parameter einlesen
                Select Case DB_CONN.RB_EM
                    Case 0

                    Case 1
                        ' Send Mail to default recipient
                        Dim client As New SmtpClient
                        client.Timeout = 60000
                        client.EnableSsl = M_Dbfunction.DB_CONN.smtp_ssl
                        client.Host = M_Dbfunction.DB_CONN.smtp_server.Trim  'SMTP SERVER HERE
                        If M_Dbfunction.DB_CONN.smtp_port <> 25 Then
                            client.Port = M_Dbfunction.DB_CONN.smtp_port
                        End If

                        If M_Dbfunction.DB_CONN.smtp_user.Trim <> "" Then
                            Dim mailAuth As New Net.NetworkCredential(M_Dbfunction.DB_CONN.smtp_user.Trim, M_Dbfunction.DB_CONN.smtp_pw.Trim)   'USERNAME/PASSWORD HERE
                            client.Credentials = mailAuth
                        End If

                        MailMessage = New MailMessage

                        MailMessage.From = New MailAddress(M_Dbfunction.DB_CONN.smtp_absender.Trim) 'FROM ADDRESS HERE
                        If M_Dbfunction.DB_CONN.smtp_empfaenger1.Trim <> "" Then
                            MailMessage.To.Add(New MailAddress(M_Dbfunction.DB_CONN.smtp_empfaenger1.Trim)) 'TO ADDRESS HERE
                        End If
                        If M_Dbfunction.DB_CONN.smtp_empfaenger2.Trim <> "" Then
                            MailMessage.To.Add(New MailAddress(M_Dbfunction.DB_CONN.smtp_empfaenger2.Trim)) 'TO ADDRESS HERE
                        End If
                        MailMessage.Subject = PNAME & M_CCollection.GetResstring("MailSubject", System.Windows.Forms.SystemInformation.ComputerName.Trim())
                        MailMessage.IsBodyHtml = False
                        MailMessage.BodyEncoding = System.Text.Encoding.UTF8
                        MailMessage.Body = M_CCollection.GetResstring("Mail_nodirectanswer") & vbNewLine & vbNewLine
                        MailMessage.Body += M_CCollection.GetResstring("RESTORE_FALSE", Me.TextBox1.Text.Trim) & vbNewLine & vbNewLine & ex.Message.Trim
                        client.Send(MailMessage)
                    Case 2
                        ' Send Mail to default recipient
                        Dim client As New SmtpClient
                        client.Timeout = 60000
                        client.EnableSsl = M_Dbfunction.DB_CONN.smtp_ssl
                        client.Host = M_Dbfunction.DB_CONN.smtp_server.Trim  'SMTP SERVER HERE
                        If M_Dbfunction.DB_CONN.smtp_port <> 25 Then
                            client.Port = M_Dbfunction.DB_CONN.smtp_port
                        End If

                        If M_Dbfunction.DB_CONN.smtp_user.Trim <> "" Then
                            Dim mailAuth As New Net.NetworkCredential(M_Dbfunction.DB_CONN.smtp_user.Trim, M_Dbfunction.DB_CONN.smtp_pw.Trim)   'USERNAME/PASSWORD HERE
                            client.Credentials = mailAuth
                        End If

                        MailMessage = New MailMessage

                        MailMessage.From = New MailAddress(M_Dbfunction.DB_CONN.smtp_absender.Trim) 'FROM ADDRESS HERE
                        If M_Dbfunction.DB_CONN.smtp_empfaenger1.Trim <> "" Then
                            MailMessage.To.Add(New MailAddress(M_Dbfunction.DB_CONN.smtp_empfaenger1.Trim)) 'TO ADDRESS HERE
                        End If
                        If M_Dbfunction.DB_CONN.smtp_empfaenger2.Trim <> "" Then
                            MailMessage.To.Add(New MailAddress(M_Dbfunction.DB_CONN.smtp_empfaenger2.Trim)) 'TO ADDRESS HERE
                        End If
                        MailMessage.Subject = PNAME & M_CCollection.GetResstring("MailSubject", System.Windows.Forms.SystemInformation.ComputerName.Trim())
                        MailMessage.IsBodyHtml = False
                        MailMessage.BodyEncoding = System.Text.Encoding.UTF8
                        MailMessage.Body = M_CCollection.GetResstring("Mail_nodirectanswer") & vbNewLine & vbNewLine
                        MailMessage.Body += M_CCollection.GetResstring("RESTORE_FALSE", Me.TextBox1.Text.Trim) & vbNewLine & vbNewLine & ex.Message.Trim
                        client.Send(MailMessage)

                End Select
            Catch

            End Try

            Cursor.Current = Cursors.Default
            StatusBar1.Text = M_CCollection.GetResstring("RESTORE_FALSE", Me.TextBox1.Text.Trim)
            ' Err.Description holds the same error as ex, so the box shows what was logged and
            ' mailed.
            MyMessagebox.Show(M_CCollection.GetResstring("RESTORE_FALSE", Me.TextBox1.Text.Trim) & vbNewLine & vbNewLine & Err.Description.Trim, PNAME, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' ConnFile may still be unset when the error came before it was assigned, hence the
            ' Nothing test.
            If Not ConnFile Is Nothing AndAlso Not ConnFile.State = ConnectionState.Closed Then
                ConnFile.Close()
            End If
            If Not Command Is Nothing Then
                Command = Nothing
            End If

            If Not ConnFile Is Nothing Then
                ConnFile = Nothing
            End If


            Try
                If File.Exists(FullFileName) Then
                    File.Delete(FullFileName)
                End If
            Catch
            End Try

        End Try

        ' Runs after both the normal path and the Catch, including the early Exit Sub returns,
        ' where the temporary file was never made and File.Exists is False.
        Try
            If File.Exists(FullFileName) Then
                File.Delete(FullFileName)
            End If
        Catch

        End Try

    End Sub

    Private Sub ButtonEsc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEsc.Click

        ' Errors while closing are ignored.
        On Error Resume Next

        Me.Close()
    End Sub


    ''' <summary>
    ''' Opens a file dialog for .gsb backups in the configured backup folder and derives the
    ''' database name from the chosen file.
    ''' </summary>
    Private Sub ButtonPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPath.Click
        Try
            Cursor.Current = Cursors.WaitCursor

            ' CheckFileExists and CheckPathExists let the dialog accept only an existing file.
            OpenFileDialog1.InitialDirectory = M_Dbfunction.DB_CONN.BACKUPPATH
            OpenFileDialog1.DefaultExt = "gsb"
            OpenFileDialog1.Filter = PNAME & "-SQLExpress/MSDE Backup (*.gsb)|*.gsb"
            OpenFileDialog1.Title = M_CCollection.GetResstring("DIALOG_FILE_TITEL")

            OpenFileDialog1.CheckFileExists = True
            OpenFileDialog1.CheckPathExists = True

            Cursor.Current = Cursors.Default

            ' Cancel leaves both LabelFile and the database name unchanged.
            If OpenFileDialog1.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            Cursor.Current = Cursors.WaitCursor

            Me.LabelFile.Text = OpenFileDialog1.FileName.Trim
            Try
                ' Same rule as in Form3_Load: the name is the part before the first "__". Example:
                ' "Shop__FULL__7.gsb" gives "Shop".
                TextBox1.Text = Path.GetFileNameWithoutExtension(LabelFile.Text).Split(New String() {"__"}, StringSplitOptions.None)(0).Trim
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Lets the user pick the target folder for the restored files, starting at the current one;
    ''' anything but OK keeps it.
    ''' </summary>
    Private Sub ButtonDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDir.Click
        On Error Resume Next

        FolderBrowserDialog1.SelectedPath = LabelDir.Text
        Dim result As DialogResult = Me.FolderBrowserDialog1.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            LabelDir.Text = FolderBrowserDialog1.SelectedPath
        End If

    End Sub

    ''' <summary>
    ''' Handles all four server buttons; on each change the target folder is read again from the
    ''' checked server, so a folder picked with ButtonDir is replaced whenever the server changes.
    ''' </summary>
    Private Sub RB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_3.CheckedChanged, RB_2.CheckedChanged, RB_1.CheckedChanged, RB.CheckedChanged
        Dim RadioButtonToCheck As Integer = -1
        Try
            ' Same first-checked rule and numbering 1 to 4 as in ButtonRestore_Click and
            ' Form3_Load.
            If RB.Checked = True And RadioButtonToCheck = -1 Then
                RadioButtonToCheck = 1
            End If
            If RB_1.Checked = True And RadioButtonToCheck = -1 Then
                RadioButtonToCheck = 2
            End If
            If RB_2.Checked = True And RadioButtonToCheck = -1 Then
                RadioButtonToCheck = 3
            End If
            If RB_3.Checked = True And RadioButtonToCheck = -1 Then
                RadioButtonToCheck = 4
            End If
            ' While no button is checked the number stays -1, which matches no case in GetDBDir;
            ' errors are swallowed by the Catch below.
            LabelDir.Text = GetDBDir(RadioButtonToCheck)
        Catch ex As Exception

        End Try
    End Sub
End Class
