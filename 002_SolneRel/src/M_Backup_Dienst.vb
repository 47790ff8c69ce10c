' Runs one scheduled job (full backup, differential backup or maintenance), chosen by a text
' selector, and reports its outcome. A module-level flag keeps a second call from starting while a
' job is still running. Before the job runs, the code checks LIZ and then tests whether the
' registry can be written. Afterwards, the returned message text and the I_Size severity decide
' what happens next: whether an event log entry is written, whether a mail goes out over SMTP
' (each controlled by a DB_CONN setting), and what value is stored under ERRMSG\STATE. Every
' reporting step sits inside its own Try, so a failed report never escapes the method.
Imports System.Data.odbc
Imports ComponentFactory.Krypton.Toolkit
Imports System.Net
Partial Module M_Backup_Dienst
#Region "Functions"

    ' ---------------- Benötigte Funktionen
    Private Aufgaben, bl_Full, bl_Diff, aktiv As Boolean

    ''' <summary>
    ''' Ausführen der gewünnschten Funktionen
    ''' </summary>
    ''' <param name="xyz">Was? full=>Backup; diff=>Backup Diff; wartung=>Wartung</param>
    ''' <remarks></remarks>
    Public Sub ScheduledFunctions(ByVal xyz As String)
        ' Aufgaben works as a re-entrancy guard. When it is already set, the call returns at once
        ' and reports nothing.
        If Aufgaben Then
            Return
        End If
        Aufgaben = True
        ' I_Size starts at 0 and is handed to the job routine. Its value after the call is read as
        ' a severity: above 4 means error, 0 means OK, and any other value means warning. An empty
        ' fehler means there is nothing to report.
        Dim I_Size = 0
        Dim fehler = ""

        ' When LIZ is -1, no job runs. Instead the error_LIZ text goes out by mail and to the
        ' event log, each only when its setting is 1 or 2. Each channel has its own Try, so a mail
        ' failure still lets the event entry be written.
        If LIZ = -1 Then
            fehler = GetResString("error_LIZ")
            Try
                Select Case DB_CONN.RB_EM
                    Case 1, 2 'Bei Fehler
                        'Hier wird im Fehlerfall eine Email versendet.
                        Dim Sendmail As Mail.MailMessage
                        Dim Sendsmtp As New System.Net.Mail.SmtpClient
                        Sendsmtp.Timeout = 60000 ' 60 Sekunden
                        Sendsmtp.EnableSsl = DB_CONN.smtp_ssl
                        Sendsmtp.Host = DB_CONN.smtp_server.Trim
                        ' Port 25 leaves the client's default port in place; any other value
                        ' overrides it.
                        If DB_CONN.smtp_port <> 25 Then Sendsmtp.Port = DB_CONN.smtp_port 'If Standardport use standard
                        ' Credentials are attached only when a user name is configured. With a
                        ' blank user name, the mail is sent without authentication.
                        If Not DB_CONN.smtp_user.Trim = "" Then
                            ' Für SMTP-Relay
                            Dim AuthInfo As New System.Net.NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                            Sendsmtp.Credentials = AuthInfo
                        End If

                        Sendmail = New Mail.MailMessage
                        Sendmail.From = New Mail.MailAddress(DB_CONN.smtp_absender.Trim)
                        ' Each recipient is added only when its address is not blank, so the
                        ' message carries zero, one or two recipients.
                        If DB_CONN.smtp_empfaenger1.Trim <> "" Then Sendmail.To.Add(New Mail.MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                        If DB_CONN.smtp_empfaenger2.Trim <> "" Then Sendmail.To.Add(New Mail.MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                        ' The subject is PNAME followed by the MailSubject resource text,
                        ' formatted with this machine's name.
                        Sendmail.Subject = PNAME & GetResString("MailSubject", System.Windows.Forms.SystemInformation.ComputerName.Trim)
                        Sendmail.IsBodyHtml = False
                        Sendmail.BodyEncoding = System.Text.Encoding.UTF8
                        Sendmail.Body = GetResString("Mail_nodirectanswer") & vbCrLf & vbCrLf
                        Sendmail.Body &= fehler
                        Sendsmtp.Send(Sendmail)
                End Select
            Catch
            End Try

            Try
                Select Case DB_CONN.RB_EE
                    Case 1, 2 'Bei Fehler
                        'Hier wird im Fehlerfall ein Event geloggt.
                        WriteProt(PNAME, fehler, EventLogEntryType.Error)
                End Select
            Catch
            End Try
            Exit Sub
        End If
        'Reset Fehler
        fehler = ""
        'Prüfung ob der Dienst überhaupt Einträge in die Registry schreiben kann
        Try
            ' This block probes whether the registry can be written. A new GUID is written to
            ' OPTIONEN\REGTEST and read back. Because the value is new on every run, a value left
            ' over from an earlier run cannot pass the check.
            Dim uuid As Guid = Guid.NewGuid
            Dim buffer As String = uuid.ToString.Trim
            RegNet.REG_SetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "REGTEST", buffer, False)
            ' The comparison ignores case and surrounding spaces. On a mismatch, error_reg_rights
            ' is reported, the guard is cleared and the job is not run.
            If CStr(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "REGTEST", "", False, "")).ToLower.Trim <> buffer.ToLower.Trim Then
                'Serverrechte für den Dienst vorhanden?
                Try
                    Select Case DB_CONN.RB_EE
                        Case 1, 2 'Bei Fehler
                            'Hier wird im Fehlerfall ein Event geloggt.
                            WriteProt(PNAME, GetResString("error_reg_rights", PNAME), EventLogEntryType.Error)
                    End Select

                    Select Case DB_CONN.RB_EM
                        Case 1, 2 'Bei Fehler
                            'Hier wird im Fehlerfall eine Email versendet.
                            Dim Sendmail As Mail.MailMessage
                            Dim Sendsmtp As New System.Net.Mail.SmtpClient
                            Sendsmtp.Timeout = 60000 ' 60 Sekunden
                            Sendsmtp.EnableSsl = DB_CONN.smtp_ssl
                            Sendsmtp.Host = DB_CONN.smtp_server.Trim
                            If DB_CONN.smtp_port <> 25 Then Sendsmtp.Port = DB_CONN.smtp_port 'If Standardport use standard
                            If Not DB_CONN.smtp_user.Trim = "" Then
                                ' Für SMTP-Relay
                                Dim AuthInfo As New System.Net.NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                                Sendsmtp.Credentials = AuthInfo
                            End If

                            Sendmail = New Mail.MailMessage
                            Sendmail.From = New Mail.MailAddress(DB_CONN.smtp_absender.Trim)
                            If DB_CONN.smtp_empfaenger1.Trim <> "" Then Sendmail.To.Add(New Mail.MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                            If DB_CONN.smtp_empfaenger2.Trim <> "" Then Sendmail.To.Add(New Mail.MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                            Sendmail.Subject = PNAME & GetResString("MailSubject", System.Windows.Forms.SystemInformation.ComputerName.Trim)
                            Sendmail.IsBodyHtml = False
                            Sendmail.BodyEncoding = System.Text.Encoding.UTF8
                            Sendmail.Body = GetResString("Mail_nodirectanswer") & vbCrLf & vbCrLf
                            Sendmail.Body &= GetResString("error_reg_rights", PNAME)
                            Sendsmtp.Send(Sendmail)
                    End Select
                Catch
                End Try

                Aufgaben = False
                Exit Sub
            End If

            ' The selector is trimmed and lowercased, so " FULL " matches "full". An unknown
            ' selector runs nothing and leaves fehler empty, so the only effect is that the guard
            ' is cleared.
            Dim do_what As String = xyz.ToLower.Trim
            Select Case do_what
                Case "full" '"Full"
                    ' The same routine handles both backup kinds; True selects full and False
                    ' selects differential.
                    fehler = Backup_Dienst(True, I_Size)
                Case "diff" '"Diff"
                    fehler = Backup_Dienst(False, I_Size)
                Case "wartung" '"Wartung"
                    fehler = Wartung_Dienst(I_Size)
            End Select

            If fehler <> "" Then
                Try
                    Select Case DB_CONN.RB_EE
                        ' Setting 1 logs every reported text, including the I_Size 0 case as
                        ' Information. Setting 2 skips the 0 case and logs only warnings and
                        ' errors. For example, I_Size 3 gives a Warning under either setting, and
                        ' I_Size 7 gives an Error.
                        Case 1 'Nur bei Fehler
                            'Hier wird im Fehlerfall ein Event geloggt.
                            Select Case I_Size
                                Case Is > 4
                                    WriteProt(PNAME, fehler, EventLogEntryType.Error)
                                Case 0
                                    WriteProt(PNAME, fehler, EventLogEntryType.Information)
                                Case Else
                                    WriteProt(PNAME, fehler, EventLogEntryType.Warning)
                            End Select
                        Case 2 'Nur bei Fehler und Warnung
                            Select Case I_Size
                                Case Is > 4
                                    WriteProt(PNAME, fehler, EventLogEntryType.Error)
                                Case 0
                                    'Ok
                                Case Else
                                    WriteProt(PNAME, fehler, EventLogEntryType.Warning)
                            End Select
                    End Select

                    Select Case DB_CONN.RB_EM
                        Case 1, 2 'Bei Fehler
                            'Hier wird im Fehlerfall eine Email versendet.
                            If I_Size <> 0 Or DB_CONN.RB_EM = 2 Then

                                Dim Sendmail As Mail.MailMessage
                                Dim Sendsmtp As New System.Net.Mail.SmtpClient
                                Sendsmtp.Timeout = 60000 ' 60 Sekunden
                                Sendsmtp.EnableSsl = DB_CONN.smtp_ssl
                                Sendsmtp.Host = DB_CONN.smtp_server.Trim
                                If DB_CONN.smtp_port <> 25 Then Sendsmtp.Port = DB_CONN.smtp_port 'If Standardport use standard
                                If Not DB_CONN.smtp_user.Trim = "" Then
                                    ' Für SMTP-Relay
                                    Dim AuthInfo As New System.Net.NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                                    Sendsmtp.Credentials = AuthInfo
                                End If

                                Sendmail = New Mail.MailMessage
                                Sendmail.From = New Mail.MailAddress(DB_CONN.smtp_absender.Trim)
                                If DB_CONN.smtp_empfaenger1.Trim <> "" Then Sendmail.To.Add(New Mail.MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                                If DB_CONN.smtp_empfaenger2.Trim <> "" Then Sendmail.To.Add(New Mail.MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                                Sendmail.Subject = PNAME & GetResString("MailSubject", System.Windows.Forms.SystemInformation.ComputerName.Trim)
                                Sendmail.IsBodyHtml = False
                                Sendmail.BodyEncoding = System.Text.Encoding.UTF8
                                Sendmail.Body = GetResString("Mail_nodirectanswer") & vbCrLf & vbCrLf
                                Sendmail.Body &= fehler
                                Sendsmtp.Send(Sendmail)
                            End If
                    End Select
                Catch
                End Try
            End If

            ' ERRMSG\STATE records severity: 2 for an error and 1 for a warning. An I_Size of 0
            ' leaves the stored value untouched.
            If fehler <> "" Then
                Try
                    'Damit ich das Fehlerproblem lösen kann, hier neue Abfrage
                    Select Case I_Size
                        Case Is > 4
                            RegNet.REG_SetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "ERRMSG", "STATE", "2", False)
                        Case 0
                            'nix
                        Case Else
                            ' A warning writes 1 only when the stored value is 1 or lower, so a
                            ' stored 2 is never lowered. For example, a stored 2 followed by
                            ' I_Size 3 stays 2. A missing value is read through the default "0". A
                            ' non-numeric value makes CInt throw; that is caught here and the
                            ' stored value is left as it is.
                            If CInt(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "ERRMSG", "STATE", "0", False, "")) <= 1 Then
                                RegNet.REG_SetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "ERRMSG", "STATE", "1", False)
                            End If
                    End Select
                Catch
                End Try
            End If
            ' Clearing the guard here allows the next scheduled call to run.
            Aufgaben = False

        Catch ex As Exception
            ' This path handles an exception from the registry probe or from the job routine. It
            ' is reported as the error_task_auto text followed by the exception message.
            Try
                Select Case DB_CONN.RB_EE
                    Case 1, 2 'Bei Fehler
                        'Hier wird im Fehlerfall ein Event geloggt.
                        WriteProt(PNAME, GetResString("error_task_auto") & " " & ex.Message, EventLogEntryType.Error)
                End Select

                Select Case DB_CONN.RB_EM
                    Case 1, 2 'Bei Fehler
                        'Hier wird im Fehlerfall eine Email versendet.
                        Dim Sendmail As Mail.MailMessage
                        Dim Sendsmtp As New System.Net.Mail.SmtpClient
                        Sendsmtp.Timeout = 60000 ' 60 Sekunden
                        Sendsmtp.EnableSsl = DB_CONN.smtp_ssl
                        Sendsmtp.Host = DB_CONN.smtp_server.Trim
                        If DB_CONN.smtp_port <> 25 Then Sendsmtp.Port = DB_CONN.smtp_port 'If Standardport use standard
                        If Not DB_CONN.smtp_user.Trim = "" Then
                            ' Für SMTP-Relay
                            Dim AuthInfo As New System.Net.NetworkCredential(DB_CONN.smtp_user.Trim, DB_CONN.smtp_pw.Trim)
                            Sendsmtp.Credentials = AuthInfo
                        End If

                        Sendmail = New Mail.MailMessage
                        Sendmail.From = New Mail.MailAddress(DB_CONN.smtp_absender.Trim)
                        If DB_CONN.smtp_empfaenger1.Trim <> "" Then Sendmail.To.Add(New Mail.MailAddress(DB_CONN.smtp_empfaenger1.Trim))
                        If DB_CONN.smtp_empfaenger2.Trim <> "" Then Sendmail.To.Add(New Mail.MailAddress(DB_CONN.smtp_empfaenger2.Trim))
                        Sendmail.Subject = PNAME & GetResString("MailSubject", System.Windows.Forms.SystemInformation.ComputerName.Trim)
                        Sendmail.IsBodyHtml = False
                        Sendmail.BodyEncoding = System.Text.Encoding.UTF8
                        Sendmail.Body = GetResString("Mail_nodirectanswer") & vbCrLf & vbCrLf
                        Sendmail.Body &= GetResString("error_task_auto") & " " & ex.Message
                        ' Send has its own Try, so a mail failure does not skip the STATE update
                        ' below.
                        Try
                            Sendsmtp.Send(Sendmail)
                        Catch
                        End Try
                End Select

                Try
                    ' Unlike the warning path, this writes 2 without first reading the stored
                    ' value.
                    RegNet.REG_SetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "ERRMSG", "STATE", "2", False)
                Catch
                End Try
            Catch
            End Try
            ' The guard is cleared after the catch handling, so the next call is not blocked by
            ' the earlier exception.
            Aufgaben = False
        End Try
    End Sub

#End Region

End Module
