' Collects a license key, checks it with CheckLic and, if accepted, appends it to a numbered list
' of keys under the OPTIONEN registry key. The OK handler reads the counter SN_NR, stores the key
' as SN_<counter+1>, advances the counter and clears SHOWSN in both the registry and DB_CONN, then
' closes with OK. A rejected key shows a warning and leaves the dialog open. Loading sets
' language-dependent texts and the clickable part of the link label, and F1 opens a help topic.
Imports System.Windows.Forms
Public Class DialogKey
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim lanz As Integer = 0
        ' A missing SN_NR falls back to "0", so the first accepted key lands in SN_1; with SN_NR =
        ' "2" the next key goes to SN_3 and SN_NR becomes "3".
        lanz = CInt(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "SN_NR", "0", False, ""))

        DB_CONN.SN = MaskedTextBox1.Text.Trim

        ' Only -1 rejects the key; 0 and every other result take the same storing path.
        Select Case CheckLic(DB_CONN.SN)
            Case -1
                MyMessagebox.Show(GetResstring("LIZ_ERROR"), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

                ' On rejection SN_0 is overwritten with a fixed value, and the dialog stays open
                ' for another try.
                RegNet.REG_SetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "SN_0", "XXXX-XXXX-XXXX-XXXX-XXXX", False)
            Case 0 'Neuer Schlüssel
                RegNet.REG_SetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "SN_" & CStr(lanz + 1).Trim, DB_CONN.SN, False)
                RegNet.REG_SetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "SN_NR", CStr(lanz + 1).Trim, False)
                RegNet.REG_SetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "SHOWSN", "0", False)
                DB_CONN.SHOWSN = False

                Me.DialogResult = DialogResult.OK
                Me.Close()
            Case Else 'Neuer Schlüssel

                RegNet.REG_SetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "SN_" & CStr(lanz + 1).Trim, DB_CONN.SN, False)
                RegNet.REG_SetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "SN_NR", CStr(lanz + 1).Trim, False)
                RegNet.REG_SetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "SHOWSN", "0", False)
                DB_CONN.SHOWSN = False

                Me.DialogResult = DialogResult.OK

                Me.Close()


        End Select

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' Without a Tag nothing opens, and any failure to start the process is ignored.
            If CType(sender, System.Windows.Forms.LinkLabel).Tag Is Nothing = True Then Exit Sub
            System.Diagnostics.Process.Start(CType(sender, System.Windows.Forms.LinkLabel).Tag.ToString.Trim)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DialogKey_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Key presses with Alt, Ctrl or Shift are passed on untouched.
        If e.Alt = True Or e.Control = True Or e.Shift = True Then
            e.Handled = False
        Else
            If e.KeyCode = Keys.F1 Then
                Dim selstr As String = ""
                Try

                    Help.ShowHelp(Me, Helpfile, HelpNavigator.TopicId, "3")
                    e.Handled = True
                Catch ex As Exception
                End Try
            Else
                e.Handled = False
            End If
        End If
    End Sub

    Private Sub DialogKey_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            HelpProvider1.HelpNamespace = Helpfile
            SetLanguage(Me)

            setDesignload(Me)

            Select Case Lang
                Case 0
                    Me.Text = "Freischaltcode eingeben"
                Case 1
                    Me.Text = "Confirm License key"
            End Select
            Label2.Text = GetResstring("LIZ_TEXT")
            If Lang = 0 Then
                LinkLabel1.Tag = "http://www.maker.example"
                LinkLabel1.Text = "Freischaltcode erhalten unter http://www.maker.example"
                ' The link area starts after the 30-character prefix "Freischaltcode erhalten
                ' unter " and covers the 24 characters of the address.
                CType(Me.LinkLabel1, System.Windows.Forms.LinkLabel).LinkArea = New System.Windows.Forms.LinkArea(30, 24)
            Else
                LinkLabel1.Tag = "http://www.maker.example"
                LinkLabel1.Text = "Get License key at http://www.maker.example"
                ' In English the prefix "Get License key at " is 19 characters long, so the same
                ' 24-character address starts there.
                CType(Me.LinkLabel1, System.Windows.Forms.LinkLabel).LinkArea = New System.Windows.Forms.LinkArea(19, 24)

            End If
            ' When the CT version has a rejected key, the link target, label and title switch to
            ' CT-specific texts.
            If CTVersion = True And CheckLic(DB_CONN.SN) = -1 Then
                LinkLabel1.Tag = "http://www.maker.example/produkte/dbsave/ctversion.aspx"
                Label2.Text = GetResstring("LIZ_TEXT_CT")
                Me.Text = GetResstring("LIZ_TEXT_FORM_CT")
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DialogKey_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try

            ' Resets the wait cursor for the whole application once the dialog is visible.
            Application.UseWaitCursor = False
        Catch ex As Exception
        End Try
    End Sub


End Class
