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
                    ' Each write sets the unnamed default value, passed as "", of a key under
                    ' HKEY_CLASSESROOT. The first goes on "GSB Datei" itself and the others on its
                    ' Shell\open, openother, change and decrypt subkeys, whose default value is
                    ' the menu text shown for that verb. The & in the text marks the access-key
                    ' letter.
                    REG_SetValue(RegLoc.HKEY_CLASSESROOT, "GSB Datei", "", String.Concat("Datenbankbackup von ", PNAME), False)
                    REG_SetValue(RegLoc.HKEY_CLASSESROOT, "GSB Datei\Shell\open", "", String.Concat(PNAME, " &Datenbank aus dieser Datei wiederherstellen..."), False)
                    REG_SetValue(RegLoc.HKEY_CLASSESROOT, "GSB Datei\Shell\openother", "", String.Concat(PNAME, " Datenbank aus dieser Datei wiederherstellen (&Import)..."), False)
                    REG_SetValue(RegLoc.HKEY_CLASSESROOT, "GSB Datei\Shell\change", "", String.Concat(PNAME, " Datei in SQL Server konformes Backup File wandeln..."), False)
                    REG_SetValue(RegLoc.HKEY_CLASSESROOT, "GSB Datei\Shell\decrypt", "", String.Concat(PNAME, " Datei entschlüsseln (für Import auf anderem Server)..."), False)
                Case Language.English
                    ' These are the same five keys, in the same order, as in the German branch. A
                    ' verb added to one branch needs a caption in the other branch too, or it
                    ' keeps whatever text it had.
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
        ' Text.Trim takes whatever is typed in the combo, not only a picked entry. Below, this
        ' trimmed name decides whether IsRemote can be "1".
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "SNAME", ComboBoxInstance.Text.Trim, False)
        ' The last argument is True only for the login name and password here, and below for the
        ' FTP and SMTP passwords.
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "UID", TextBox1.Text.Trim, True)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "UPW", TextBox2.Text.Trim, True)
        ' BackupSysDB and BackupAllDB go to OPTIONEN, not DBOPTIONEN, and so do their _1 to _3
        ' counterparts. Any reader must use the same key for each value, because the split does
        ' not follow the tabs.
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupSysDB", IIf(CheckBoxSysDB.Checked, "1", "0"), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupAllDB", IIf(CheckBoxAllDB.Checked, "1", "0"), False)
        ' The control holds minutes and the stored value is seconds; for example, 5 is stored as
        ' "300".
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "TIMEOUT", (Convert.ToInt32(NUD_TOUT.Value) * 60).ToString, False)
        ' The key is deleted and rebuilt so that databases unchecked since the last save
        ' disappear. Each checked name becomes one value set to "1", so names that are equal after
        ' trimming end up as a single entry.
        REG_DELKey(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst, "DATABASES")
        ' CheckedItems holds the strings that FillList added, so each item casts to String. For
        ' this first connection the loop runs even when the instance name is empty, unlike for the
        ' three extra connections.
        For Each item As String In CheckedListBoxDB.CheckedItems
            REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DATABASES", item.Trim, "1", False)
        Next
        ' The rounded NumericUpDown value is stored as decimal text, and LadenDBopt puts
        ' DB_CONN.SPORT back into the same control.
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "SPORT", Convert.ToInt32(NUD_PORT.Value).ToString, False)
        ' With no instance name the connection is always stored as not remote, whatever the
        ' checkbox shows.
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "IsRemote", IIf(ComboBoxInstance.Text.Trim = "", "0", IIf(CBRemote.Checked, "1", "0")), False)
        ' HOSTIP is read from the label L_IP rather than from an input box. LadenDBopt writes
        ' DB_CONN.HOSTIP back into that label.
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "HOSTIP", L_IP.Text.Trim, False)

        ' From here the second connection repeats the first block with the _1 value names and the
        ' _1 controls. Renaming a value in one block means renaming it in all four blocks and in
        ' every place that reads them.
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

        ' Third connection, suffix _2, with the same order and rules as the _1 block.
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

        ' Fourth connection, suffix _3, with the same order and rules as the _1 block.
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

        ' BackupOwnDir and BACKUPPATH are both written whatever the checkbox state. A typed path
        ' therefore survives turning the option off and on again.
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupOwnDir", IIf(CheckBoxOwnDir.Checked, "1", "0"), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BACKUPPATH", TextBoxDir.Text.Trim, False)

        ' The paths come from DB_CONN.ZPATHS rather than from a control. When that list is
        ' Nothing, the key stays deleted and empty.
        REG_DELKey(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst, "ZPATHS")
        ' Paths that are equal after trimming collapse into one value name. LadenDBopt fills
        ' LBPATHS from this same array, but LBPATHS is not read here, so edits made in that list
        ' reach the registry only through DB_CONN.ZPATHS.
        If DB_CONN.ZPATHS IsNot Nothing Then
            For Each item As String In DB_CONN.ZPATHS
                REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "ZPATHS", item.Trim, "1", False)
            Next
        End If
        ' LadenDBopt fills TextBoxTemp from Z_ServerDirSource and not from DB_CONN. What the box
        ' shows after a reload therefore depends on that variable matching TempDir.
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TempDir", TextBoxTemp.Text.Trim, False)
        ' Only the branch for the checked mode writes the FTP settings. In file mode the FTP
        ' values already stored are left unchanged.
        If RadioButton1.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "BACKUPMODE", "file", False)
        ' The ftp branch and the both branch write the same eight FTP values and differ only in
        ' the BACKUPMODE text, so they must be kept identical. With no mode button checked,
        ' BACKUPMODE is not written at all.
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
            ' FTP_PORT and FTP_RESPONSETIMEOUT are stored as the text of the decimal Value, while
            ' smtp_port below is passed as an integer.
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
            REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_PORT", UD_FTPPORT.Value.ToString.Trim, False)
            REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_RESPONSETIMEOUT", UD_FTPRESPONSETIMEOUT.Value.ToString.Trim, False)
        End If

        ' RB_EE and RB_EM are passed as integers, unlike the "0"/"1" strings used for the checkbox
        ' settings. If no button in a group is checked, the old value stays.
        If RB_EE0.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "RB_EE", 0, False)
        If RB_EE1.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "RB_EE", 1, False)
        If RB_EE2.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "RB_EE", 2, False)

        ' RB_EM also controls IsValidMAIL. Only RB_EM1 or RB_EM2 makes a save validate the mail
        ' fields, and that check ran before any write in this method.
        If RB_EM0.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "RB_EM", 0, False)
        If RB_EM1.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "RB_EM", 1, False)
        If RB_EM2.Checked Then REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "RB_EM", 2, False)

        ' The SMTP fields are written in every mail mode, including RB_EM0, so they are kept while
        ' notification is switched off.
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_server", TB_smtp_server.Text.Trim, False)
        ' The port is passed as an integer, not as text.
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_port", Convert.ToInt32(UD_smtp_port.Value), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_absender", TB_smtp_absender.Text.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_empfaenger1", TB_smtp_empfaenger1.Text.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_empfaenger2", TB_smtp_empfaenger2.Text.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_user", TB_smtp_user.Text.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_pw", TB_smtp_pw.Text.Trim, True)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_ssl", IIf(CheckBox_ssl.Checked, "1", "0"), False)
        ' Aufbewahrung goes to OPTIONEN, while the rest of this group goes to DBOPTIONEN.
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "Aufbewahrung", NumericUpDown_Aufbewahrung.Value.ToString.Trim, False)
        ' The "00.0" format gives one decimal and at least two integer digits, and the comma is
        ' replaced so the stored text always uses a dot; for example 5.5 under German culture
        ' gives "05,5", which is stored as "05.5".
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "IndexProz_min", nud_IndexProz_min.Value.ToString("00.0").Replace(",", ".").Trim, False)
        ' The maximum uses the same format as the minimum. For example, 30 is stored as "30.0" and
        ' 100 as "100.0", because "00" only sets a minimum number of integer digits.
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "IndexProz_max", nud_IndexProz_max.Value.ToString("00.0").Replace(",", ".").Trim, False)


        ' The pre and post task settings form matching triples: command, arguments and wait. Each
        ' value is stored as typed, only trimmed.
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TaskVor", TextBoxTaskvor.Text.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TaskNach", TextBoxTasknach.Text.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TaskVorArg", TextBoxTaskvorArg.Text.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TaskNachArg", TextBoxTasknachArg.Text.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TaskVorWait", NumericUpDownTaskvor.Value.ToString.Trim, False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TaskNachWait", NumericUpDownTasknach.Value.ToString.Trim, False)

        ' AES and ZIP are independent 0/1 flags, and both are written in every backup mode.
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "AES", IIf(CheckBoxAES.Checked, "1", "0"), False)
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "ZIP", IIf(CheckBoxZIP.Checked, "1", "0"), False)

        ' Reloading happens after every write so the connection data and the database lists are
        ' built from the values just stored.
        READCONN()

        ' Each Fill call asks its server for the current list again and checks the names now held
        ' in DB_CONN. A server that returns no list leaves the saved names shown, all of them
        ' checked.
        FillDatabases()
        FillDatabases_1()
        FillDatabases_2()
        FillDatabases_3()
        ' Darstellen re-applies tab visibility and the enabled states after the lists are
        ' refilled.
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

    ''' <summary>
    ''' The mirror of SichernDBopt: fills every option of this window from DB_CONN as READCONN read
    ''' it, then the database lists, and clears the change flags.
    ''' </summary>
    Private Sub LadenDBopt()
        ' As in SichernDBopt, a value that does not fit its control is skipped and the rest load.
        On Error Resume Next
        ' Setting each control fires Option_Changed, and for some controls also
        ' Darstellen_Changed, which set change flags. That is why the flags are cleared at the
        ' very end of this method.
        CheckBox1.Checked = DB_CONN.ISec
        ComboBoxInstance.Text = DB_CONN.ServerName
        TextBox1.Text = DB_CONN.UID
        TextBox2.Text = DB_CONN.PW
        CheckBoxSysDB.Checked = DB_CONN.BackupSysDB
        CheckBoxAllDB.Checked = DB_CONN.BackupallDB
        ' Integer division turns the stored seconds back into minutes: 300 gives 5, but 90 gives
        ' 1, so loading and then saving stores 60. A value outside the control's range raises an
        ' error, which is skipped, and the control keeps its old value.
        NUD_TOUT.Value = DB_CONN.TimeOut \ 60
        NUD_PORT.Value = DB_CONN.SPORT
        CBRemote.Checked = DB_CONN.IsRemote
        L_IP.Text = DB_CONN.HOSTIP

        ' The second to fourth connections load the same way, from the _1 to _3 fields of DB_CONN.
        CheckBox1_1.Checked = DB_CONN.ISec_1
        ComboBoxInstance_1.Text = DB_CONN.ServerName_1
        TextBox1_1.Text = DB_CONN.UID_1
        TextBox2_1.Text = DB_CONN.PW_1
        CheckBoxSysDB_1.Checked = DB_CONN.BackupSysDB_1
        CheckBoxAllDB_1.Checked = DB_CONN.BackupallDB_1
        NUD_TOUT_1.Value = DB_CONN.TimeOut_1 \ 60
        NUD_PORT_1.Value = DB_CONN.SPORT_1
        CBRemote_1.Checked = DB_CONN.IsRemote_1
        L_IP_1.Text = DB_CONN.HOSTIP_1

        CheckBox1_2.Checked = DB_CONN.ISec_2
        ComboBoxInstance_2.Text = DB_CONN.ServerName_2
        TextBox1_2.Text = DB_CONN.UID_2
        TextBox2_2.Text = DB_CONN.PW_2
        CheckBoxSysDB_2.Checked = DB_CONN.BackupSysDB_2
        CheckBoxAllDB_2.Checked = DB_CONN.BackupallDB_2
        NUD_TOUT_2.Value = DB_CONN.TimeOut_2 \ 60
        NUD_PORT_2.Value = DB_CONN.SPORT_2
        CBRemote_2.Checked = DB_CONN.IsRemote_2
        L_IP_2.Text = DB_CONN.HOSTIP_2

        CheckBox1_3.Checked = DB_CONN.ISec_3
        ComboBoxInstance_3.Text = DB_CONN.ServerName_3
        TextBox1_3.Text = DB_CONN.UID_3
        TextBox2_3.Text = DB_CONN.PW_3
        CheckBoxSysDB_3.Checked = DB_CONN.BackupSysDB_3
        CheckBoxAllDB_3.Checked = DB_CONN.BackupallDB_3
        NUD_TOUT_3.Value = DB_CONN.TimeOut_3 \ 60
        NUD_PORT_3.Value = DB_CONN.SPORT_3
        CBRemote_3.Checked = DB_CONN.IsRemote_3
        L_IP_3.Text = DB_CONN.HOSTIP_3

        CheckBoxOwnDir.Checked = DB_CONN.BackupOwnDir
        TextBoxDir.Text = DB_CONN.BACKUPPATH
        LBPATHS.Items.Clear()
        ' The list is cleared first so that repeated loads do not add the paths twice. A Nothing
        ' array leaves the list empty.
        If DB_CONN.ZPATHS IsNot Nothing Then LBPATHS.Items.AddRange(DB_CONN.ZPATHS)
        ' This is the only value in the method not taken from DB_CONN.
        TextBoxTemp.Text = Z_ServerDirSource
        ' Each button is set from its own comparison. When BACKUPMODE matches none of the three
        ' texts, all three end up unchecked. Darstellen then shows both GroupBox3 and GroupBox7,
        ' and SichernDBopt writes no BACKUPMODE.
        RadioButton1.Checked = DB_CONN.BACKUPMODE = "file"
        RadioButton2.Checked = DB_CONN.BACKUPMODE = "ftp"
        RadioButton3.Checked = DB_CONN.BACKUPMODE = "both"
        TB_FTPServer.Text = DB_CONN.FTP_SERVER
        TB_FTPName.Text = DB_CONN.FTP_USER
        TB_FTPPW.Text = DB_CONN.FTP_PW
        LabelFTP.Text = DB_CONN.FTP_DIR
        ' FTP_MODE uses the same 0/1/2 numbering that SichernDBopt writes as FTP_SSL.
        RBFTP1.Checked = DB_CONN.FTP_MODE = 0
        RBFTP2.Checked = DB_CONN.FTP_MODE = 1
        RBFTP3.Checked = DB_CONN.FTP_MODE = 2
        UD_FTPPORT.Value = DB_CONN.FTP_PORT
        UD_FTPRESPONSETIMEOUT.Value = DB_CONN.FTP_RESPONSETIMEOUT

        ' RB_EE and RB_EM follow the same pattern as the FTP buttons. A value other than 0, 1 or 2
        ' leaves every button of the group unchecked, so the next save keeps the stored value.
        RB_EE0.Checked = DB_CONN.RB_EE = 0
        RB_EE1.Checked = DB_CONN.RB_EE = 1
        RB_EE2.Checked = DB_CONN.RB_EE = 2
        RB_EM0.Checked = DB_CONN.RB_EM = 0
        RB_EM1.Checked = DB_CONN.RB_EM = 1
        RB_EM2.Checked = DB_CONN.RB_EM = 2
        TB_smtp_server.Text = DB_CONN.smtp_server
        UD_smtp_port.Value = DB_CONN.smtp_port
        TB_smtp_absender.Text = DB_CONN.smtp_absender
        TB_smtp_empfaenger1.Text = DB_CONN.smtp_empfaenger1
        TB_smtp_empfaenger2.Text = DB_CONN.smtp_empfaenger2
        TB_smtp_user.Text = DB_CONN.smtp_user
        TB_smtp_pw.Text = DB_CONN.smtp_pw
        CheckBox_ssl.Checked = DB_CONN.smtp_ssl
        NumericUpDown_Aufbewahrung.Value = DB_CONN.Aufbewahrung
        nud_IndexProz_min.Value = DB_CONN.IndexProz_min
        nud_IndexProz_max.Value = DB_CONN.IndexProz_max

        TextBoxTaskvor.Text = DB_CONN.TaskVor
        TextBoxTasknach.Text = DB_CONN.TaskNach
        TextBoxTaskvorArg.Text = DB_CONN.TaskVorArg
        TextBoxTasknachArg.Text = DB_CONN.TaskNachArg
        NumericUpDownTaskvor.Value = DB_CONN.TaskVorWait
        NumericUpDownTasknach.Value = DB_CONN.TaskNachWait
        CheckBoxAES.Checked = DB_CONN.AES
        CheckBoxZIP.Checked = DB_CONN.ZIP

        ' This is the same closing sequence as in SichernDBopt but without READCONN, so DB_CONN is
        ' used as it stands.
        FillDatabases()
        FillDatabases_1()
        FillDatabases_2()
        FillDatabases_3()
        Darstellen()
        SubÄnderung(False)
        SubÄnderungDB(False)
        SubÄnderungDB_1(False)
        SubÄnderungDB_2(False)
        SubÄnderungDB_3(False)
        ÄnderungLang = False
    End Sub

    ''' <summary>
    ''' Checks the mail fields before they are saved (Speichern True) or a test mail is sent, and
    ''' names the first wrong one. Saving without mail notification needs no mail fields.
    ''' </summary>
    Private Function IsValidMAIL(ByVal Speichern As Boolean) As Boolean
        ' Fehler stays empty while every check passes. The first failing test sets it, and the
        ' ElseIf chain skips all later tests.
        Dim Fehler As String = ""
        ' When saving with RB_EM0 or with no mail button checked, nothing is validated. A test
        ' send (Speichern False) always runs every check.
        If Speichern And Not (RB_EM1.Checked Or RB_EM2.Checked) Then Return True

        If TB_smtp_server.Text.Trim = "" Then
            Fehler = GetResstring("isMail_Server")
        ElseIf UD_smtp_port.Text.Trim = "" Then
            Fehler = GetResstring("isMail_Port")
        ElseIf Not IsEmail(TB_smtp_absender.Text) Then
            Fehler = GetResstring("isMail_Absender")
        ElseIf TB_smtp_empfaenger1.Text.Trim = "" And TB_smtp_empfaenger2.Text.Trim = "" Then
            Fehler = GetResstring("isMail_Empfänger_da")
        ElseIf IsNotEmail(TB_smtp_empfaenger1.Text) Then
            Fehler = GetResstring("isMail_Empfänger1Check")
        ElseIf IsNotEmail(TB_smtp_empfaenger2.Text) Then
            Fehler = GetResstring("isMail_Empfänger2Check")
        ElseIf Not ISPortOpen(Convert.ToInt32(UD_smtp_port.Value), TB_smtp_server.Text.Trim) Then
            Fehler = GetResstring("isMail_Portcheck", TB_smtp_server.Text.Trim, UD_smtp_port.Value.ToString)
        End If
        If Fehler = "" Then Return True
        ' The second line tells the user whether the save or the send was stopped; the caller gets
        ' False in both cases.
        MyMessagebox.Show(Fehler & vbCrLf & vbCrLf & GetResstring(IIf(Speichern, "isMail_notsave", "isMail_notsend")), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        Return False
    End Function

    ''' <summary>
    ''' Lists the server's user databases and checks the saved ones; when the server gives no list,
    ''' the saved ones are listed.
    ''' </summary>
    Private Sub FillDatabases()
        FillList(CheckedListBoxDB, GetAllDatabases(), DB_CONN.DATABASES)
    End Sub
    ''' <summary>
    ''' The three extra connections use the same pattern, each with its own list, server query and
    ''' saved names.
    ''' </summary>
    Private Sub FillDatabases_1()
        FillList(CheckedListBoxDB_1, GetAllDatabases_1(), DB_CONN.DATABASES_1)
    End Sub
    Private Sub FillDatabases_2()
        FillList(CheckedListBoxDB_2, GetAllDatabases_2(), DB_CONN.DATABASES_2)
    End Sub
    Private Sub FillDatabases_3()
        FillList(CheckedListBoxDB_3, GetAllDatabases_3(), DB_CONN.DATABASES_3)
    End Sub
    Private Sub FillList(ByVal L As KryptonCheckedListBox, ByVal Alle() As String, ByVal Gesichert() As String)
        L.Items.Clear()
        ' When the server list is Nothing, the saved names become the list, and each one then
        ' matches itself and shows as checked. For example, saved {"Sales", "HR"} with no server
        ' list gives both entries, checked. An empty but non-Nothing server list leaves the box
        ' empty.
        If Alle Is Nothing Then Alle = Gesichert
        If Alle Is Nothing Then Exit Sub
        For Each s As String In Alle
            ' Matching trims and lowercases both sides, so server "Sales " against saved "SALES"
            ' is checked. Saved names missing from a server list are not shown, and because
            ' SichernDBopt stores only checked items, the next save drops them.
            L.Items.Add(s, Gesichert IsNot Nothing AndAlso Array.Exists(Gesichert, Function(x) x.Trim.ToLower = s.Trim.ToLower))
        Next
    End Sub

    ''' <summary>
    ''' Shows only the server tabs that the licence allows (LIZ, as READCONN trims the slots) and sets
    ''' which fields are usable and which destination settings are visible.
    ''' </summary>
    Private Sub Darstellen()
        ' The order of this array ties each extra tab to its connection: TabPage7 to _1, TabPage6
        ' to _2 and TabPage8 to _3. Option_Changed uses the same mapping.
        Dim TP() As TabPage = {TabPage7, TabPage6, TabPage8}
        ' LIZ is clamped to 1 to 4 slots: 0 or 1 gives 1, 3 gives 3, and 7 gives 4.
        Dim Slots As Integer = IIf(LIZ < 2, 1, IIf(LIZ > 3, 4, LIZ))
        For i As Integer = 0 To 2
            ' Tab i is kept when i + 1 < Slots. With Slots = 3, i = 0 and i = 1 stay (TabPage7 and
            ' TabPage6) and i = 2 is removed. The kept tabs are therefore always a leading run of
            ' the array.
            If i + 1 >= Slots Then
                Me.TAB.TabPages.Remove(TP(i))
            ElseIf Not Me.TAB.TabPages.Contains(TP(i)) Then
                ' Because the kept tabs form a leading run and the loop counts upward, inserting
                ' at i + 1 places each tab after the page at index 0 and the tabs before it. The
                ' Contains test prevents inserting a page twice.
                Me.TAB.TabPages.Insert(i + 1, TP(i))
            End If
        Next
        ' A checked CheckBox1 disables the login box, and the password box always follows the
        ' login box's state; the same holds for the other three connections.
        TextBox1.Enabled = Not CheckBox1.Checked : TextBox2.Enabled = TextBox1.Enabled
        TextBox1_1.Enabled = Not CheckBox1_1.Checked : TextBox2_1.Enabled = TextBox1_1.Enabled
        TextBox1_2.Enabled = Not CheckBox1_2.Checked : TextBox2_2.Enabled = TextBox1_2.Enabled
        TextBox1_3.Enabled = Not CheckBox1_3.Checked : TextBox2_3.Enabled = TextBox1_3.Enabled
        CheckedListBoxDB.Enabled = Not CheckBoxAllDB.Checked
        CheckedListBoxDB_1.Enabled = Not CheckBoxAllDB_1.Checked
        CheckedListBoxDB_2.Enabled = Not CheckBoxAllDB_2.Checked
        CheckedListBoxDB_3.Enabled = Not CheckBoxAllDB_3.Checked
        ' The port box and the BIP button are usable only while the connection's CBRemote box is
        ' checked.
        NUD_PORT.Enabled = CBRemote.Checked : BIP.Enabled = CBRemote.Checked
        NUD_PORT_1.Enabled = CBRemote_1.Checked : BIP_1.Enabled = CBRemote_1.Checked
        NUD_PORT_2.Enabled = CBRemote_2.Checked : BIP_2.Enabled = CBRemote_2.Checked
        NUD_PORT_3.Enabled = CBRemote_3.Checked : BIP_3.Enabled = CBRemote_3.Checked
        ' In ftp-only mode GroupBox3 is hidden, in file-only mode GroupBox7 is hidden, and in both
        ' mode both groups are visible.
        GroupBox3.Visible = Not RadioButton2.Checked
        GroupBox7.Visible = Not RadioButton1.Checked
    End Sub

    ''' <summary>
    ''' Each setter only stores its flag. SpeichernAbfrage reads all of them together with
    ''' ÄnderungLang.
    ''' </summary>
    Private Sub SubÄnderung(ByVal b As Boolean)
        Änderung = b
    End Sub
    Private Sub SubÄnderungDB(ByVal b As Boolean)
        ÄnderungDB = b
    End Sub
    Private Sub SubÄnderungDB_1(ByVal b As Boolean)
        ÄnderungDB_1 = b
    End Sub
    Private Sub SubÄnderungDB_2(ByVal b As Boolean)
        ÄnderungDB_2 = b
    End Sub
    Private Sub SubÄnderungDB_3(ByVal b As Boolean)
        ÄnderungDB_3 = b
    End Sub

    ''' <summary>
    ''' Asks to save unsaved changes before the window is left. False when the user cancels or the
    ''' save was refused.
    ''' </summary>
    Private Function SpeichernAbfrage() As Boolean
        ' With no flag set there is nothing to save, so leaving is allowed without a prompt.
        If Not (Änderung Or ÄnderungLang Or ÄnderungDB Or ÄnderungDB_1 Or ÄnderungDB_2 Or ÄnderungDB_3) Then Return True
        ' Yes saves and then reports whether the save went through, No leaves without saving, and
        ' Cancel or any other result falls through to False, which keeps the window open.
        Select Case MyMessagebox.Show(GetResstring("SpeichernAbfrage"), PNAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            Case DialogResult.Yes
                SichernDBopt()
                ' SichernDBopt clears the flags only when it saved.
                Return Not Änderung
            Case DialogResult.No
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Any option changed: those on a server tab set that server's flag, all others the general one.
    ''' </summary>
    Private Sub Option_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        ComboBoxInstance.SelectedIndexChanged, ComboBoxInstance_1.SelectedIndexChanged, ComboBoxInstance_2.SelectedIndexChanged, ComboBoxInstance_3.SelectedIndexChanged, _
        ComboBoxInstance.TextChanged, ComboBoxInstance_1.TextChanged, ComboBoxInstance_2.TextChanged, ComboBoxInstance_3.TextChanged, _
        TextBox1.TextChanged, TextBox1_1.TextChanged, TextBox1_2.TextChanged, TextBox1_3.TextChanged, _
        TextBox2.TextChanged, TextBox2_1.TextChanged, TextBox2_2.TextChanged, TextBox2_3.TextChanged, _
        CheckBox1.CheckedChanged, CheckBox1_1.CheckedChanged, CheckBox1_2.CheckedChanged, CheckBox1_3.CheckedChanged, _
        NUD_TOUT.ValueChanged, NUD_TOUT_1.ValueChanged, NUD_TOUT_2.ValueChanged, NUD_TOUT_3.ValueChanged, _
        NUD_PORT.ValueChanged, NUD_PORT_1.ValueChanged, NUD_PORT_2.ValueChanged, NUD_PORT_3.ValueChanged, _
        CBRemote.CheckedChanged, CBRemote_1.CheckedChanged, CBRemote_2.CheckedChanged, CBRemote_3.CheckedChanged, _
        L_IP.TextChanged, L_IP_1.TextChanged, L_IP_2.TextChanged, L_IP_3.TextChanged, _
        CheckBoxAllDB.CheckedChanged, CheckBoxAllDB_1.CheckedChanged, CheckBoxAllDB_2.CheckedChanged, CheckBoxAllDB_3.CheckedChanged, _
        CheckBoxSysDB.CheckedChanged, CheckBoxSysDB_1.CheckedChanged, CheckBoxSysDB_2.CheckedChanged, CheckBoxSysDB_3.CheckedChanged, _
        CheckedListBoxDB.ItemCheck, CheckedListBoxDB_1.ItemCheck, CheckedListBoxDB_2.ItemCheck, CheckedListBoxDB_3.ItemCheck, _
        RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged, _
        CheckBoxOwnDir.CheckedChanged, CheckBoxAES.CheckedChanged, CheckBoxZIP.CheckedChanged, TextBoxDir.TextChanged, TextBoxTemp.TextChanged, _
        RBFTP1.CheckedChanged, RBFTP2.CheckedChanged, RBFTP3.CheckedChanged, TB_FTPServer.TextChanged, TB_FTPName.TextChanged, TB_FTPPW.TextChanged, _
        LabelFTP.TextChanged, UD_FTPPORT.ValueChanged, UD_FTPRESPONSETIMEOUT.ValueChanged, _
        RB_EE0.CheckedChanged, RB_EE1.CheckedChanged, RB_EE2.CheckedChanged, RB_EM0.CheckedChanged, RB_EM1.CheckedChanged, RB_EM2.CheckedChanged, _
        TB_smtp_server.TextChanged, UD_smtp_port.ValueChanged, CheckBox_ssl.CheckedChanged, TB_smtp_user.TextChanged, TB_smtp_pw.TextChanged, _
        TB_smtp_absender.TextChanged, TB_smtp_empfaenger1.TextChanged, TB_smtp_empfaenger2.TextChanged, _
        NumericUpDown_Aufbewahrung.ValueChanged, nud_IndexProz_min.ValueChanged, nud_IndexProz_max.ValueChanged, _
        TextBoxTaskvor.TextChanged, TextBoxTasknach.TextChanged, TextBoxTaskvorArg.TextChanged, TextBoxTasknachArg.TextChanged, _
        NumericUpDownTaskvor.ValueChanged, NumericUpDownTasknach.ValueChanged
        ' sender is converted to Control, and its parents are walked up to the nearest TabPage. A
        ' control outside every tab ends with Nothing and sets the general flag.
        Dim C As Control = sender
        Do Until C Is Nothing OrElse TypeOf C Is TabPage
            C = C.Parent
        Loop
        ' The mapping follows the nearest TabPage only; for example, a control whose closest
        ' TabPage is TabPage6 sets ÄnderungDB_2.
        If C Is TabPage2 Then
            SubÄnderungDB(True)
        ElseIf C Is TabPage7 Then
            SubÄnderungDB_1(True)
        ElseIf C Is TabPage6 Then
            SubÄnderungDB_2(True)
        ElseIf C Is TabPage8 Then
            SubÄnderungDB_3(True)
        Else
            SubÄnderung(True)
        End If
    End Sub

    ''' <summary>
    ''' Every event listed here also reaches Option_Changed. Both handlers run: one marks the change
    ''' and this one refreshes visibility and the enabled states.
    ''' </summary>
    Private Sub Darstellen_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        CheckBox1.CheckedChanged, CheckBox1_1.CheckedChanged, CheckBox1_2.CheckedChanged, CheckBox1_3.CheckedChanged, _
        CheckBoxAllDB.CheckedChanged, CheckBoxAllDB_1.CheckedChanged, CheckBoxAllDB_2.CheckedChanged, CheckBoxAllDB_3.CheckedChanged, _
        CBRemote.CheckedChanged, CBRemote_1.CheckedChanged, CBRemote_2.CheckedChanged, CBRemote_3.CheckedChanged, _
        RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged
        Darstellen()
    End Sub

    ''' <summary>
    ''' Backing up all user databases checks every listed one; unchecking clears them.
    ''' </summary>
    Private Sub CheckBoxAllDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxAllDB.Click, CheckBoxAllDB_1.Click, CheckBoxAllDB_2.Click, CheckBoxAllDB_3.Click
        ' L lists the boxes in the same order as the checkbox array below, so index n pairs each
        ' checkbox with its own list.
        Dim L() As KryptonCheckedListBox = {CheckedListBoxDB, CheckedListBoxDB_1, CheckedListBoxDB_2, CheckedListBoxDB_3}
        ' n is always 0 to 3, because only these four checkboxes are wired to this handler.
        Dim n As Integer = Array.IndexOf(New Object() {CheckBoxAllDB, CheckBoxAllDB_1, CheckBoxAllDB_2, CheckBoxAllDB_3}, sender)
        For i As Integer = 0 To L(n).Items.Count - 1
            ' Every listed item takes the checkbox's new state, whatever its own state was. While
            ' the box is checked, Darstellen also disables the list.
            L(n).SetItemChecked(i, CType(sender, KryptonCheckBox).Checked)
        Next
    End Sub

End Class
