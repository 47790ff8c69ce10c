''' <summary>
''' Dialog for choosing the IP address, preferably a fixed one, that goes with one of the configured
''' servers. Before showing it, the caller sets Rserver (0 to 3) to pick which server name is used,
''' and may set ThisIP. Loading fills the combo box with ThisIP followed by the local host's valid
''' addresses. It then preselects ThisIP, or else the first local address that shares its first
''' three dot-separated parts with an address of that server. OK accepts the typed text, asking for
''' confirmation when it is not a valid IP.
''' </summary>
Public Class FormIP
    Public Rserver As Integer
    Public ThisIP As String
    Private Sub FormIP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Only a bare F1 (key code 112) opens help; any modifier or other key is left unhandled
        ' for normal processing.
        If e.Alt Or e.Control Or e.Shift Or e.KeyCode <> 112 Then
            e.Handled = False
            Exit Sub
        End If
        Dim strTxt As String = ""
        Try
            Call Help.ShowHelp(Me, SolneRel.M_Dbfunction.Helpfile, HelpNavigator.TopicId, "6")
            e.Handled = True
        Catch ex As Exception
        End Try
    End Sub
    Private Sub FormIP_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strIP As String = ""
        Dim strTIP As String = ""
        Select Case Rserver
            Case 0
                ' Keeps the host part before any backslash, so "srv01\SQLEXPRESS" becomes "srv01";
                ' an Rserver outside 0 to 3 leaves strTIP empty.
                strTIP = M_Dbfunction.DB_CONN.ServerName.Trim.Split("\".ToCharArray)(0).Trim
            Case 1
                strTIP = M_Dbfunction.DB_CONN.ServerName_1.Trim.Split("\".ToCharArray)(0).Trim
            Case 2
                strTIP = M_Dbfunction.DB_CONN.ServerName_2.Trim.Split("\".ToCharArray)(0).Trim
            Case 3
                strTIP = M_Dbfunction.DB_CONN.ServerName_3.Trim.Split("\".ToCharArray)(0).Trim
        End Select


        ' Any failure, such as a server name that does not resolve, silently ends loading with the
        ' entries added so far; only a non-empty ThisIP is selected.
        Try
            Call M_CCollection.SetLanguage(Me)

            Call M_Design.setDesignload(Me)
            Me.Text = M_CCollection.GetResstring("FORMIP_TEXT", PNAME)
            KryptonComboBox1.Items.Clear()
            If ThisIP <> "" Then
                KryptonComboBox1.Items.Add(ThisIP)
                KryptonComboBox1.SelectedItem = ThisIP
            End If
            For Each ipAddress As System.Net.IPAddress In System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName())
                If M_RemoteBackup.IsValidIP(ipAddress.ToString.Trim) Then
                    ' ThisIP was added first, so an equal local address is skipped to avoid a
                    ' duplicate entry.
                    If ThisIP <> ipAddress.ToString.Trim Then KryptonComboBox1.Items.Add(ipAddress.ToString.Trim)
                End If
            Next
            For Each ipAddress As System.Net.IPAddress In System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName())
                If M_RemoteBackup.IsValidIP(ipAddress.ToString.Trim) Then
                    For Each ipAddressT As System.Net.IPAddress In System.Net.Dns.GetHostAddresses(strTIP)
                        If M_RemoteBackup.IsValidIP(ipAddressT.ToString.Trim) Then
                            If ipAddress.ToString.Split(".".ToCharArray)(0) & "." & ipAddress.ToString.Split(".".ToCharArray)(1) & "." & ipAddress.ToString.Split(".".ToCharArray)(2) = _
                            ipAddressT.ToString.Split(".".ToCharArray)(0) & "." & ipAddressT.ToString.Split(".".ToCharArray)(1) & "." & ipAddressT.ToString.Split(".".ToCharArray)(2) Then
                                strIP = ipAddress.ToString
                                Exit For
                            End If
                        End If
                    Next
                    ' The inner Exit For only leaves the server loop; this line ends the outer
                    ' loop too, so the first matching local address wins.
                    If strIP <> "" Then Exit For
                End If
            Next
            ' An explicit ThisIP takes precedence over the address found by the subnet match.
            If ThisIP <> "" Then
                KryptonComboBox1.SelectedItem = ThisIP
            ElseIf strIP <> "" Then
                KryptonComboBox1.SelectedItem = strIP
            End If
        Catch
        End Try
    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim strFrage As String = ""

        ' Text that is not a valid IP, such as a host name, is still accepted, but only after a
        ' Yes in the German (Lang 0) or English confirmation; any other answer keeps the dialog
        ' open.
        If M_RemoteBackup.IsValidIP(KryptonComboBox1.Text) = False Then
            If M_CCollection.Lang = 0 Then
                strFrage = "Vorzugsweise sollte hier eine feste IP angegeben werden, ein Hostname ist aber auch möglich." & vbNewLine & _
                           "Möchten Sie die Einstellungen trotzdem verwenden?"
            Else
                strFrage = "Preferably a static IP should address be specified here, a host name is also possible." & vbNewLine & _
                           "Would you still use the settings?"
            End If
            If MyMessagebox.Show(strFrage, PNAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) <> DialogResult.Yes Then Exit Sub
        End If

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
   
End Class
