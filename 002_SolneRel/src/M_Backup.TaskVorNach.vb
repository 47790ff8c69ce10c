' Runs the user-configured programs before and after a backup and shows file-transfer progress on
' the main form. TaskVor and TaskNach each start their program, wait up to the configured number
' of minutes, append a localized result line to the shared report string F, and return 0 on
' success or 1 on a timeout or error. The progress handler writes transfer counts into Form1's
' second progress bar and status label.
Partial Module M_Backup
    Private Enum MUTART
        Monitor
        FileOperation
        Task
    End Enum
    Private Function TaskVor(ByRef F As String, ByRef f1 As Form1) As Integer
        TaskVor = 0

        Try
            'Task Vorher
            f1.ToolStripStatusLabel1.Text = GetResstring("db_task_running", {DB_CONN.TaskVor.Trim})
            ' Lets the form repaint the status text before WaitForExit blocks the UI thread.
            Application.DoEvents()
            Using pro As New Process()
                pro.StartInfo.FileName = DB_CONN.TaskVor.Trim
                pro.StartInfo.Arguments = DB_CONN.TaskVorArg.Trim
                pro.StartInfo.Verb = "runas"
                pro.Start()
                ' The configured wait is in minutes, so a value of 5 becomes 300000 milliseconds.
                If pro.WaitForExit(DB_CONN.TaskVorWait * 1000 * 60) = True Then
                    F &= GetResstring("db_taskvor_yes", {pro.StartInfo.FileName})
                Else
                    F &= GetResstring("db_taskvor_no", {pro.StartInfo.FileName, DB_CONN.TaskVorWait.ToString.Trim})
                    TaskVor = 1
                    If pro.HasExited = False Then
                        ' CloseMainWindow returns False when the process has no main window or the
                        ' close request cannot be sent, and only then is the process killed.
                        If pro.CloseMainWindow = False Then
                            pro.Kill()
                        End If
                    End If
                End If
            End Using
        Catch ex As Exception
            ' Err.Description holds the caught exception's message, so start failures also end up
            ' in the report and return 1.
            F &= GetResstring("db_taskvor_error") & vbNewLine & Err.Description
            TaskVor = 1
        End Try
         
    End Function
    Private Function TaskNach(ByRef F As String, ByRef f1 As Form1) As Integer
        TaskNach = 0
        Try
            'Task Nachher
            f1.ToolStripStatusLabel1.Text = GetResstring("db_task_running", {DB_CONN.TaskNach.Trim})
            Application.DoEvents()
            Using pro As New Process()
                pro.StartInfo.FileName = DB_CONN.TaskNach.Trim
                pro.StartInfo.Arguments = DB_CONN.TaskNachArg.Trim
                pro.Start()
                ' Same timeout handling as TaskVor, but this start sets no "runas" verb.
                If pro.WaitForExit(DB_CONN.TaskNachWait * 1000 * 60) = True Then
                    F &= GetResstring("db_tasknach_yes", {pro.StartInfo.FileName})
                Else
                    F &= GetResstring("db_tasknach_no", {pro.StartInfo.FileName, DB_CONN.TaskNachWait.ToString.Trim})
                    TaskNach = 1
                    If pro.HasExited = False Then
                        If pro.CloseMainWindow = False Then
                            pro.Kill()
                        End If
                    End If
                End If
            End Using
        Catch ex As Exception
            F &= GetResstring("db_tasknach_error") & vbNewLine & Err.Description
            TaskNach = 1
        End Try

    End Function
    Private Sub sshCp_OnTransferProgress(ByVal src As String, ByVal dst As String, ByVal transferredBytes As Integer, ByVal totalBytes As Integer, ByVal message As String) Handles sshCp.OnTransferProgress
        Try
            ' Form1 is looked up by name among the open forms; if it is not open, the exception is
            ' swallowed and nothing is updated.
            Dim ToolStripProgressBar2 As ToolStripProgressBar = CType(Application.OpenForms("Form1"), Form1).ToolStripProgressBar2
            Dim ToolStripStatusLabel2 As ToolStripLabel = CType(Application.OpenForms("Form1"), Form1).ToolStripStatusLabel2

            ' The value must lie within the progress bar's Minimum and Maximum, otherwise the
            ' exception skips the label update.
            ToolStripProgressBar2.Value = transferredBytes
            ' Lang 0 selects German wording, any other value English.
            ToolStripStatusLabel2.Text = GetFileSizeStrFromBytes(transferredBytes) & CStr(IIf(Lang = 0, " von ", " of ")) & GetFileSizeStrFromBytes(totalBytes) & CStr(IIf(Lang = 0, " abgeschlossen", " done"))
            CType(Application.OpenForms("Form1"), Form1).Update()
        Catch ex As Exception

        End Try
    End Sub
End Module
