Imports System.IO
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Windows.Forms.ListView
Imports ComponentFactory.Krypton.Toolkit
Imports System.Data.SqlClient
Imports System.Data.SqlClient.SqlConnectionStringBuilder
Imports Ionic.Zip
Imports System.DirectoryServices
Imports System.Web.HttpUtility
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits KryptonForm

    ''' <summary>
    ''' Writes every option in this window to the registry, then reloads the connections and
    ''' refreshes all four database lists.
    ''' </summary>
    Private Sub SichernDBopt()
        ' Errors from here on do not stop the method, so the later settings are still written and
        ' the display still reloads even if an earlier write fails.
        On Error Resume Next
        ' When the mail check fails, the method returns before anything is written, and no setting
        ' from this window is saved.
        If IsValidMAIL(True) = False Then Exit Sub

        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "LANG", Lang.ToString.Trim, False)

        ' The file type captions are rewritten only when the language changed in this session, and
        ' the flag is cleared at the end of the method. LANG is written first and does not depend
        ' on this flag.
        If ÄnderungLang Then
            Select Case Lang
                Case Language.Deutsch
                    REG_SetValue(RegLoc.HKEY_CLASSESROOT, "GSB Datei", "", String.Concat("Datenbankbackup von ", PNAME), False)
                    REG_SetValue(RegLoc.HKEY_CLASSESROOT, "GSB Datei\Shell\open", "", String.Concat(PNAME, " &Datenbank aus dieser Datei wiederherstellen..."), False)
                    REG_SetValue(RegLoc.HKEY_CLASSESROOT, "GSB Datei\Shell\openother", "", String.Concat(PNAME, " Datenbank aus dieser Datei wiederherstellen (&Import)..."), False)
                    REG_SetValue(RegLoc.HKEY_CLASSESROOT, "GSB Datei\Shell\change", "", String.Concat(PNAME, " Datei in SQL Server konformes Backup File wandeln..."), False)
                    REG_SetValue(RegLoc.HKEY_CLASSESROOT, "GSB Datei\Shell\decrypt", "", String.Concat(PNAME, " Datei entschlüsseln (für Import auf anderem Server)..."), False)
                Case Language.English
                    REG_SetValue(RegLoc.HKEY_CLASSESROOT, "GSB Datei", "", String.Concat("Database backup file of ", PNAME), False)
                    REG_SetValue(RegLoc.HKEY_CLASSESROOT, "GSB Datei\Shell\open", "", String.Concat(PNAME, " &Restore database from this file..."), False)
                    REG_SetValue(RegLoc.HKEY_CLASSESROOT, "GSB Datei\Shell\openother", "", String.Concat(PNAME, " Restore database from this file (&Import)..."), False)
                    REG_SetValue(RegLoc.HKEY_CLASSESROOT, "GSB Datei\Shell\change", "", String.Concat(PNAME, " Convert file to an SQL Server compatible backup file ..."), False)
                    REG_SetValue(RegLoc.HKEY_CLASSESROOT, "GSB Datei\Shell\decrypt", "", String.Concat(PNAME, " Decrypt file (for import on different server)..."), False)
            End Select
        End If


        ' The first connection uses unsuffixed value names, and the other three use the same names
        ' with "_1" to "_3". All four blocks must keep the same set of names.
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "ConnectMode", IIf(CheckBox1.Checked, "1", "0"), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "SNAME", ComboBoxInstance.Text.Trim, False)
        ' The last argument is True only for the login name and password here, and below for the
        ' FTP and SMTP passwords.
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "UID", TextBox1.Text.Trim, True)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "UPW", TextBox2.Text.Trim, True)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupSysDB", IIf(CheckBoxSysDB.Checked, "1", "0"), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupAllDB", IIf(CheckBoxAllDB.Checked, "1", "0"), False)
        ' The control holds minutes and the stored value is seconds; for example, 5 is stored as
        ' "300".
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "TIMEOUT", (Convert.ToInt32(NUD_TOUT.Value) * 60).ToString, False)
        ' The key is deleted and rebuilt so that databases unchecked since the last save
        ' disappear. Each checked name becomes one value set to "1", so names that are equal after
        ' trimming end up as a single entry.
        REG_DELKey(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst, "DATABASES")
        For Each item As String In CheckedListBoxDB.CheckedItems
            REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DATABASES", item.Trim, "1", False)
        Next
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "SPORT", Convert.ToInt32(NUD_PORT.Value).ToString, False)
        ' With no instance name the connection is always stored as not remote, whatever the
        ' checkbox shows.
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "IsRemote", IIf(ComboBoxInstance.Text.Trim = "", "0", IIf(CBRemote.Checked, "1", "0")), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "HOSTIP", L_IP.Text.Trim, False)

        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "ConnectMode_1", IIf(CheckBox1_1.Checked, "1", "0"), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "SNAME_1", ComboBoxInstance_1.Text.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "UID_1", TextBox1_1.Text.Trim, True)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "UPW_1", TextBox2_1.Text.Trim, True)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupSysDB_1", IIf(CheckBoxSysDB_1.Checked, "1", "0"), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupAllDB_1", IIf(CheckBoxAllDB_1.Checked, "1", "0"), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "TIMEOUT_1", (Convert.ToInt32(NUD_TOUT_1.Value) * 60).ToString, False)
        REG_DELKey(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst, "DATABASES_1")
        ' For the extra connections the list is deleted whether or not an instance is set, so
        ' clearing the instance name also clears its saved databases.
        If ComboBoxInstance_1.Text.Trim <> "" Then
            For Each item As String In CheckedListBoxDB_1.CheckedItems
                REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DATABASES_1", item.Trim, "1", False)
            Next
        End If
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "SPORT_1", Convert.ToInt32(NUD_PORT_1.Value).ToString, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "IsRemote_1", IIf(ComboBoxInstance_1.Text.Trim = "", "0", IIf(CBRemote_1.Checked, "1", "0")), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "HOSTIP_1", L_IP_1.Text.Trim, False)

        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "ConnectMode_2", IIf(CheckBox1_2.Checked, "1", "0"), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "SNAME_2", ComboBoxInstance_2.Text.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "UID_2", TextBox1_2.Text.Trim, True)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "UPW_2", TextBox2_2.Text.Trim, True)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupSysDB_2", IIf(CheckBoxSysDB_2.Checked, "1", "0"), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupAllDB_2", IIf(CheckBoxAllDB_2.Checked, "1", "0"), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "TIMEOUT_2", (Convert.ToInt32(NUD_TOUT_2.Value) * 60).ToString, False)
        REG_DELKey(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst, "DATABASES_2")
        If ComboBoxInstance_2.Text.Trim <> "" Then
            For Each item As String In CheckedListBoxDB_2.CheckedItems
                REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DATABASES_2", item.Trim, "1", False)
            Next
        End If
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "SPORT_2", Convert.ToInt32(NUD_PORT_2.Value).ToString, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "IsRemote_2", IIf(ComboBoxInstance_2.Text.Trim = "", "0", IIf(CBRemote_2.Checked, "1", "0")), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "HOSTIP_2", L_IP_2.Text.Trim, False)

        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "ConnectMode_3", IIf(CheckBox1_3.Checked, "1", "0"), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "SNAME_3", ComboBoxInstance_3.Text.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "UID_3", TextBox1_3.Text.Trim, True)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "UPW_3", TextBox2_3.Text.Trim, True)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupSysDB_3", IIf(CheckBoxSysDB_3.Checked, "1", "0"), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupAllDB_3", IIf(CheckBoxAllDB_3.Checked, "1", "0"), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "TIMEOUT_3", (Convert.ToInt32(NUD_TOUT_3.Value) * 60).ToString, False)
        REG_DELKey(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst, "DATABASES_3")
        If ComboBoxInstance_3.Text.Trim <> "" Then
            For Each item As String In CheckedListBoxDB_3.CheckedItems
                REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DATABASES_3", item.Trim, "1", False)
            Next
        End If
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "SPORT_3", Convert.ToInt32(NUD_PORT_3.Value).ToString, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "IsRemote_3", IIf(ComboBoxInstance_3.Text.Trim = "", "0", IIf(CBRemote_3.Checked, "1", "0")), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "HOSTIP_3", L_IP_3.Text.Trim, False)

        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupOwnDir", IIf(CheckBoxOwnDir.Checked, "1", "0"), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BACKUPPATH", TextBoxDir.Text.Trim, False)

        ' The paths come from DB_CONN.ZPATHS rather than from a control. When that list is
        ' Nothing, the key stays deleted and empty.
        REG_DELKey(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst, "ZPATHS")
        If DB_CONN.ZPATHS IsNot Nothing Then
            For Each item As String In DB_CONN.ZPATHS
                REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "ZPATHS", item.Trim, "1", False)
            Next
        End If
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TempDir", TextBoxTemp.Text.Trim, False)
        ' Only the branch for the checked mode writes the FTP settings. In file mode the FTP
        ' values already stored are left unchanged.
        If RadioButton1.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "BACKUPMODE", "file", False)
        If RadioButton2.Checked Then
            REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "BACKUPMODE", "ftp", False)
            REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_SERVER", TB_FTPServer.Text.Trim, False)
            REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_USER", TB_FTPName.Text.Trim, False)
            REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_PW", TB_FTPPW.Text.Trim, True)
            REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_DIR", LabelFTP.Text.Trim, False)
            ' If none of the three buttons is checked, FTP_SSL keeps its previous value.
            If RBFTP1.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_SSL", "0", False)
            If RBFTP2.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_SSL", "1", False)
            If RBFTP3.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_SSL", "2", False)
            REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_PORT", UD_FTPPORT.Value.ToString.Trim, False)
            REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_RESPONSETIMEOUT", UD_FTPRESPONSETIMEOUT.Value.ToString.Trim, False)
        End If
        If RadioButton3.Checked Then
            REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "BACKUPMODE", "both", False)
            REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_SERVER", TB_FTPServer.Text.Trim, False)
            REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_USER", TB_FTPName.Text.Trim, False)
            REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_PW", TB_FTPPW.Text.Trim, True)
            REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_DIR", LabelFTP.Text.Trim, False)
            If RBFTP1.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_SSL", "0", False)
            If RBFTP2.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_SSL", "1", False)
            If RBFTP3.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_SSL", "2", False)
            REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_RESPONSETIMEOUT", UD_FTPRESPONSETIMEOUT.Value.ToString.Trim, False)
        End If

        ' RB_EE and RB_EM are passed as integers, unlike the "0"/"1" strings used for the checkbox
        ' settings. If no button in a group is checked, the old value stays.
        If RB_EE0.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "RB_EE", 0, False)
        If RB_EE1.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "RB_EE", 1, False)
        If RB_EE2.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "RB_EE", 2, False)

        If RB_EM0.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "RB_EM", 0, False)
        If RB_EM1.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "RB_EM", 1, False)
        If RB_EM2.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "RB_EM", 2, False)

        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_server", TB_smtp_server.Text.Trim, False)
        ' The port is passed as an integer, not as text.
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_port", Convert.ToInt32(UD_smtp_port.Value), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_absender", TB_smtp_absender.Text.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_empfaenger1", TB_smtp_empfaenger1.Text.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_empfaenger2", TB_smtp_empfaenger2.Text.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_user", TB_smtp_user.Text.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_pw", TB_smtp_pw.Text.Trim, True)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_ssl", IIf(CheckBox_ssl.Checked, "1", "0"), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "Aufbewahrung", NumericUpDown_Aufbewahrung.Value.ToString.Trim, False)
        ' The "00.0" format gives one decimal and at least two integer digits, and the comma is
        ' replaced so the stored text always uses a dot; for example 5.5 under German culture
        ' gives "05,5", which is stored as "05.5".
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "IndexProz_min", nud_IndexProz_min.Value.ToString("00.0").Replace(",", ".").Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "IndexProz_max", nud_IndexProz_max.Value.ToString("00.0").Replace(",", ".").Trim, False)


        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TaskVor", TextBoxTaskvor.Text.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TaskNach", TextBoxTasknach.Text.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TaskVorArg", TextBoxTaskvorArg.Text.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TaskNachArg", TextBoxTasknachArg.Text.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TaskVorWait", NumericUpDownTaskvor.Value.ToString.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TaskNachWait", NumericUpDownTasknach.Value.ToString.Trim, False)

        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "AES", IIf(CheckBoxAES.Checked, "1", "0"), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "ZIP", IIf(CheckBoxZIP.Checked, "1", "0"), False)

        ' Reloading happens after every write so the connection data and the database lists are
        ' built from the values just stored.
        READCONN()

        FillDatabases()
        FillDatabases_1()
        FillDatabases_2()
        FillDatabases_3()
        Darstellen()
        ' The change flags are reset last, after the reload, so the window reflects the state that
        ' was saved.
        SubÄnderung(False)
        SubÄnderungDB(False)
        SubÄnderungDB_1(False)
        SubÄnderungDB_2(False)
        SubÄnderungDB_3(False)
        ÄnderungLang = False
    End Sub

End Class
